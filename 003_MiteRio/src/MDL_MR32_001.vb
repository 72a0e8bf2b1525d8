Option Explicit On

Imports System.Data.SqlClient

''' <summary>
''' 得意先履歴照会（MR32）のデータ取得
''' </summary>
Module MDL_MR32_001

    ''' <summary>
    ''' 得意先の変更履歴を読む。
    ''' "Main"：追加・変更前・削除の行（古い順）、"Sub"：変更後の行（CNTER が変更前の行の NEW_CNTER）。
    ''' どちらも MR32_TOKSK_LOG の全列に、入力担当者名 INP_NM、営業担当者名 EIG_TNT_NM、相殺仕入先略名 SIRSK_RM を付ける。
    ''' </summary>
    ''' <param name="PI_Cd">得意先コード</param>
    ''' <param name="PO_Ds">結果（前の表は捨てる）</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0：正常、15：履歴なし、-255：エラー</returns>
    Public Function GetData(ByVal PI_Cd As String, ByRef PO_Ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        ' FncVal starts as the error code, so leaving the Try early through Exit Try returns an
        ' error with no further assignment.
        Dim FncVal As Integer = Com01Def.FNC_NG
        Try
            PO_ErrMsg = ""
            ' A new DataSet replaces whatever the caller passed in, so tables from an earlier call
            ' never survive.
            PO_Ds = New DataSet
            Dim sql As String = "SELECT L.*, ISNULL(T1.TAN_NM, '') AS INP_NM, ISNULL(T2.TAN_NM, '') AS EIG_TNT_NM, ISNULL(SI.SIRSK_RM, '') AS SIRSK_RM " &
                                "FROM MR32_TOKSK_LOG AS L " &
                                "LEFT JOIN M29_TANTO AS T1 ON T1.TAN_CD = L.INPMAN AND T1.KAISYA_CD = L.KAISYA_CD " &
                                "LEFT JOIN M29_TANTO AS T2 ON T2.TAN_CD = L.EIG_TNT_CD AND T2.KAISYA_CD = L.KAISYA_CD " &
                                "LEFT JOIN M42_SIRSK AS SI ON SI.SIRSK_CD = L.SOUSAI_SIRSK_CD AND SI.KAISYA_CD = L.KAISYA_CD " &
                                "WHERE L.TOKSK_CD = @CD AND L.KAISYA_CD = @KAISYA_CD AND "
            '変更前・変更後は変更時の直前の更新日時を持つため、同じ日時は区分・カウンタの順
            Dim order As String = " ORDER BY L.MNT_YMD, L.LOG_FL, L.NEW_CNTER"
            ' Two passes run the same query with opposite LOG_FL filters: "Main" takes every row
            ' except UpdAfter rows, and "Sub" takes only UpdAfter rows, each into a table of that
            ' name.
            For Each tbl As String() In {New String() {"Main", "L.LOG_FL <> @LOG_FL"}, New String() {"Sub", "L.LOG_FL = @LOG_FL"}}
                Dim result As Com01Def.Com01Err = gcnnMain.ExecuteAdapter(sql & tbl(1) & order, PO_Ds, tbl(0),
                                                                          New SqlParameter("@CD", PI_Cd), New SqlParameter("@KAISYA_CD", gstrKaiCd),
                                                                          New SqlParameter("@LOG_FL", CInt(MstDef.defLogFl.UpdAfter)))
                ' A negative result ends the Try at once, so a failed "Main" pass also skips
                ' "Sub", and the caller gets the error code.
                If result < 0 Then
                    PO_ErrMsg = "得意先履歴の読み込みに失敗しました。" & vbCrLf & gcnnMain.ErrMsg
                    Exit Try
                End If
            Next
            ' Only "Main" decides the result: with no rows there it is FNC_INV, even when "Sub"
            ' has rows.
            FncVal = If(PO_Ds.Tables("Main").Rows.Count = 0, Com01Def.FNC_INV, Com01Def.FNC_OK)
        Catch ex As Exception
            ' Frame 0 is GetData itself, so the message names this module and this method.
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStack.GetMethod.ReflectedType.ToString & vbCrLf & objStack.GetMethod.Name
            FncVal = Com01Def.FNC_NG
        End Try
        Return FncVal
    End Function

End Module

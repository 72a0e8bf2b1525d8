Imports System.Data.SqlClient

''' <summary>伝区（伝票区分）・課税区分・品種の一覧と、その中の位置の検索</summary>
Public Module FK07

    ''' <summary>伝区の一覧の 1 件（伝区マスタ C06_DENKU）</summary>
    Public Structure gtypDenkuLst
        ''' <summary>
        ''' Codes and names are stored trimmed, and FK07_GetDenkuIdx compares them against a trimmed
        ''' key.
        ''' </summary>
        Public DENKU_CD As String
        Public DENKU_RM As String
        ''' <summary>数量の符号（1 / -1）</summary>
        Public SUR_FUGO As Integer
        ''' <summary>単価の符号（1 / -1）</summary>
        Public TANKA_FUGO As Integer
        ''' <summary>在庫の符号</summary>
        Public ZAIK_FUGO As Integer
        Public TANKA_UPD_FL As Integer
        Public GENKAKE_FL As Integer
    End Structure

    ''' <summary>課税区分の一覧の 1 件</summary>
    Public Structure gtypKazeiLst
        Public KAZEI_CD As String
        Public KAZEI_RM As String
        Public ZEIRIT_KBN As FKDef.genmZeiRitKbn
    End Structure

    ''' <summary>品種の一覧の 1 件</summary>
    Public Structure gtypHinsyuLst
        Public HIN_SYU_CD As String
        Public HIN_SYU_RM As String
        Public HIN_SYU_BNR As Integer
    End Structure

    ''' <summary>
    ''' 種別 PI_Kind（伝区コードの先頭の文字：売上 "5"、振替 "A" など）の伝区を、PI_Where（C06 の列の条件、空なら
    ''' なし）で絞って PO_List と コンボ PO_Combo（表示：略名、キー：伝区コード）に入れる。PI_DefType・PI_Flg は
    ''' 一覧を変えない。0、伝区がなければ 15、エラーは -255（PO_ErrMsg）。
    ''' </summary>
    Public Function FK07_SetDenkuLst(ByVal PI_Kind As String, ByRef PO_List As List(Of gtypDenkuLst), ByRef PO_Combo As Ctl_GcColorCombo,
                                     ByRef PO_ErrMsg As String, ByVal PI_DefType As Integer, ByVal PI_Where As String, ByVal PI_Flg As Boolean) As Integer
        PO_ErrMsg = ""
        Try
            ' LEFT(DENKU_CD, 1) compares only the first character, so PI_Kind must be one
            ' character. For example, "5" selects codes such as "501"; a longer kind never matches
            ' and the result is 15.
            Dim sql As String = "SELECT C06.* FROM C06_DENKU AS C06 WHERE C06.KAISYA_CD = @KAISYA_CD AND LEFT(C06.DENKU_CD, 1) = @KIND"
            ' PI_Where is added as SQL text after AND, so it must be a complete condition that may
            ' refer to the alias C06; a value of only spaces adds nothing.
            If If(PI_Where, "").Trim() <> "" Then sql &= " AND " & PI_Where
            Dim ds As New DataSet
            ' ORDER BY is appended after the optional condition, so the list and the combo are
            ' both in code order.
            Dim ret As Com01Def.Com01Err = FK01.gcnnMain.ExecuteAdapter(sql & " ORDER BY C06.DENKU_CD", ds, "",
                New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd), New SqlParameter("@KIND", If(PI_Kind, "")))
            If ret < 0 Then
                PO_ErrMsg = "伝区マスタの読込みに失敗しました" & vbCrLf & FK01.gcnnMain.ErrMsg
                Return -255
            End If
            ' PO_List is replaced only after a successful read; if the query fails, the caller's
            ' list is left as it was. PO_Combo may be Nothing, and then only the list is filled.
            PO_List = New List(Of gtypDenkuLst)
            If PO_Combo IsNot Nothing Then PO_Combo.Items.Clear()
            For Each row As DataRow In ds.Tables(0).Rows
                ' CInt fails on a NULL sign or flag column; the Catch then returns -255, and the
                ' rows added before that failure stay in PO_List.
                Dim d As New gtypDenkuLst With {
                    .DENKU_CD = row("DENKU_CD").ToString().Trim(), .DENKU_RM = row("DENKU_RM").ToString().Trim(),
                    .SUR_FUGO = CInt(row("SUR_FUGO")), .TANKA_FUGO = CInt(row("TANKA_FUGO")), .ZAIK_FUGO = CInt(row("ZAIK_FUGO")),
                    .TANKA_UPD_FL = CInt(row("TANKA_UPD_FL")), .GENKAKE_FL = CInt(row("GENKAKE_FL"))}
                PO_List.Add(d)
                ' Items go into the list and the combo in the same order, so a combo SelectedIndex
                ' is also the index into PO_List.
                If PO_Combo IsNot Nothing Then PO_Combo.AddList(d.DENKU_RM, d.DENKU_CD)
            Next
            ' With no rows, the list and the combo are both left empty and 15 is returned.
            Return If(PO_List.Count = 0, 15, 0)
        Catch ex As Exception
            PO_ErrMsg = ex.Message
            Return -255
        End Try
    End Function

    ''' <summary>伝区コード PI_Cd の一覧の中の位置（なければ -1）</summary>
    Public Function FK07_GetDenkuIdx(ByRef PI_List As List(Of gtypDenkuLst), ByVal PI_Cd As String) As Integer
        ' The key is trimmed and Nothing becomes "". FindIndex returns the first entry with that
        ' code, or -1.
        Return PI_List.FindIndex(Function(d) d.DENKU_CD = If(PI_Cd, "").Trim())
    End Function

    ''' <summary>課税区分コード PI_Cd の一覧の中の位置（なければ -1）</summary>
    Public Function FK07_GetKazeiIdx(ByRef PI_List As List(Of gtypKazeiLst), ByVal PI_Cd As String) As Integer
        ' Matches only when the list entries are stored trimmed, because only the key is trimmed
        ' here.
        Return PI_List.FindIndex(Function(k) k.KAZEI_CD = If(PI_Cd, "").Trim())
    End Function

    ''' <summary>品種コード PI_Cd の一覧の中の位置（なければ -1）</summary>
    Public Function FK07_GetHinsyuIdx(ByRef PI_List As List(Of gtypHinsyuLst), ByVal PI_Cd As String) As Integer
        ' Uses the same rule as the other index searches: the key is trimmed, Nothing becomes "",
        ' and the first match or -1 is returned.
        Return PI_List.FindIndex(Function(h) h.HIN_SYU_CD = If(PI_Cd, "").Trim())
    End Function

End Module

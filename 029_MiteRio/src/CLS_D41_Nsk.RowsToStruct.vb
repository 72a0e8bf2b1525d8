' Copies the columns of joined DataRows into a header structure and its list of detail items, and
' writes a list of such headers back by sending each one to an insert, update or delete routine.
' SetToStructHd fills the header fields and runs Initialize, so it has to run before the detail
' rows for that header are added. SetToStructBd then appends one detail per row and tracks the
' highest MEI_SEQ. WriteFromList can wrap all the writes in one transaction on m_Com01. It commits
' only after every header succeeds and otherwise rolls back in Finally.
Option Explicit On

Partial Public Class CLS_D41_Nsk

    '=== 20210701
#Region "入出庫データをヘッダと明細にセットする"
    ''' <summary>
    ''' Every column is converted with no null check, so a DBNull value in any column makes CStr,
    ''' CInt or CDate throw. The query feeding this method must supply non-null values for all of
    ''' these columns. Text fields are trimmed.
    ''' </summary>
    Private Sub SetToStructHd(ByRef PI_dr As DataRow, ByRef PO_Struct As gtypNskHd)
        PO_Struct.Initialize()

        '----- ヘッダ項目
        PO_Struct.KAISYA_CD = CStr(PI_dr.Item("KAISYA_CD")).Trim
        PO_Struct.DATA_NO = CInt(PI_dr.Item("DATA_NO"))
        PO_Struct.SETL_YMD = CStr(PI_dr.Item("SETL_YMD")).Trim
        PO_Struct.MON_SIMYMD = CStr(PI_dr.Item("MON_SIMYMD")).Trim
        PO_Struct.DEN_YMD = CStr(PI_dr.Item("DEN_YMD")).Trim
        PO_Struct.OUT_YMD = CStr(PI_dr.Item("OUT_YMD")).Trim
        PO_Struct.IN_YMD = CStr(PI_dr.Item("IN_YMD")).Trim
        PO_Struct.DEN_NO = CInt(PI_dr.Item("DEN_NO"))
        PO_Struct.DENKU_CD = CStr(PI_dr.Item("DENKU_CD")).Trim
        PO_Struct.NYUSOUKO_CD = CStr(PI_dr.Item("NYUSOUKO_CD")).Trim
        PO_Struct.SYUSOUKO_CD = CStr(PI_dr.Item("SYUSOUKO_CD")).Trim
        PO_Struct.IDOSOUKO_CD = CStr(PI_dr.Item("IDOSOUKO_CD")).Trim
        PO_Struct.TAN_CD = CStr(PI_dr.Item("TAN_CD")).Trim
        PO_Struct.BUKA_CD = CStr(PI_dr.Item("BUKA_CD")).Trim
        PO_Struct.JIGYOU_CD = CStr(PI_dr.Item("JIGYOU_CD")).Trim
        PO_Struct.TEKI_CD = CStr(PI_dr.Item("TEKI_CD")).Trim
        PO_Struct.TEKI_NM1 = CStr(PI_dr.Item("TEKI_NM1")).Trim
        PO_Struct.TEKI_NM2 = CStr(PI_dr.Item("TEKI_NM2")).Trim
        PO_Struct.SYOUNIN = CInt(PI_dr.Item("SYOUNIN"))
        PO_Struct.CHECK_FL = CInt(PI_dr.Item("CHECK_FL"))
        PO_Struct.DENH_FL = CInt(PI_dr.Item("DENH_FL"))
        PO_Struct.IMPORT_FL = CInt(PI_dr.Item("IMPORT_FL"))
        ' The invariant format info keeps "/" and ":" as separators whatever the current culture
        ' is. HH gives a 24-hour clock, so an afternoon time of 3:05:09 is stored as "15:05:09".
        PO_Struct.TRK_YMD = CDate(PI_dr.Item("TRK_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        PO_Struct.MNT_YMD = CDate(PI_dr.Item("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        PO_Struct.CHG_YMD = CDate(PI_dr.Item("CHG_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        PO_Struct.INPMAN = CStr(PI_dr.Item("INPMAN")).Trim
        PO_Struct.CNTER = CInt(PI_dr.Item("CNTER"))

        ' These columns come from the same row as the header fields. If a column name is not in
        ' the row's table, Item throws ArgumentException.
        PO_Struct.DENKU_RM = CStr(PI_dr.Item("DENKU_RM")).Trim
        PO_Struct.NYUSOUKO_RM = CStr(PI_dr.Item("NYUSOUKO_RM")).Trim
        PO_Struct.NYUSOUKO_JIGYOU_CD = CStr(PI_dr.Item("NYUSOUKO_JIGYOU_CD")).Trim
        PO_Struct.NYUSOUKO_MAIL = CStr(PI_dr.Item("NYUSOUKO_MAIL")).Trim
        PO_Struct.SYUSOUKO_RM = CStr(PI_dr.Item("SYUSOUKO_RM")).Trim
        PO_Struct.SYUSOUKO_JIGYOU_CD = CStr(PI_dr.Item("SYUSOUKO_JIGYOU_CD")).Trim
        PO_Struct.SYUSOUKO_MAIL = CStr(PI_dr.Item("SYUSOUKO_MAIL")).Trim
        PO_Struct.IDOSOUKO_RM = CStr(PI_dr.Item("IDOSOUKO_RM")).Trim
        PO_Struct.TAN_RM = CStr(PI_dr.Item("TAN_RM")).Trim
        PO_Struct.JIGYOU_RM = CStr(PI_dr.Item("JIGYOU_RM")).Trim
        PO_Struct.INPMAN_RM = CStr(PI_dr.Item("INPMAN_RM")).Trim

    End Sub
    ''' <summary>
    ''' Runs once per DataRow. Each call adds a single detail to PO_Struct.Bd, so the header is
    ''' passed ByRef to keep both the added item and the updated Max_MEI_SEQ. Detail columns whose
    ''' names clash with header columns are read under a "Bd_" prefix.
    ''' </summary>
    Private Sub SetToStructBd(ByRef PI_dr As DataRow, ByRef PO_Struct As gtypNskHd)
        Dim Wrk_Bd As New gtypNskBd

        Wrk_Bd.Initialize()
        '----- 明細項目
        Wrk_Bd.MEI_SEQ = CInt(PI_dr.Item("MEI_SEQ"))
        Wrk_Bd.LINE_NO = CInt(PI_dr.Item("LINE_NO"))
        ' The detail's own DENKU_CD is read from Bd_DENKU_CD, which keeps it separate from the
        ' header's DENKU_CD in the same row.
        Wrk_Bd.DENKU_CD = CStr(PI_dr.Item("Bd_DENKU_CD")).Trim

        '----- 受入明細
        Wrk_Bd.JDATA_NO = CInt(PI_dr.Item("JDATA_NO"))
        Wrk_Bd.JYU_NO = CStr(PI_dr.Item("JYU_NO")).Trim
        Wrk_Bd.JMEI_SEQ = CInt(PI_dr.Item("JMEI_SEQ"))
        Wrk_Bd.JLINE_NO = CInt(PI_dr.Item("JLINE_NO"))

        '----- 品名情報
        Wrk_Bd.HIN_CD = CStr(PI_dr.Item("HIN_CD")).Trim
        Wrk_Bd.LOT_RENBAN = CInt(PI_dr.Item("LOT_RENBAN"))
        Wrk_Bd.LOT_NO = CStr(PI_dr.Item("LOT_NO")).Trim


        '----- LOT情報
        Wrk_Bd.SELL_BY_YMD = CStr(PI_dr.Item("SELL_BY_YMD")).Trim

        ' HIN_NM1, KIKAKU, BIKOU, BIKOU2 and LOT_IN_YMD are not trimmed, unlike their neighbours,
        ' so any padding in these columns is kept.
        Wrk_Bd.HIN_NM1 = CStr(PI_dr.Item("HIN_NM1"))
        Wrk_Bd.KIKAKU = CStr(PI_dr.Item("KIKAKU"))
        Wrk_Bd.HIN_SYU_CD = CStr(PI_dr.Item("HIN_SYU_CD")).Trim
        Wrk_Bd.BIKOU = CStr(PI_dr.Item("BIKOU"))
        Wrk_Bd.BIKOU2 = CStr(PI_dr.Item("BIKOU2"))
        Wrk_Bd.KAZEI_CD = CStr(PI_dr.Item("KAZEI_CD")).Trim
        ' CType to an enum does no range check. An integer that matches no defined member is still
        ' stored as it is.
        Wrk_Bd.TANKA_FL = CType(CInt(PI_dr.Item("TANKA_FL")), FKDef.genmTankaFl)


        ' Quantities and amounts are kept as Decimal, so fractional values survive the conversion.
        ' CInt is used only for sequence numbers, flags and counters.
        Wrk_Bd.IRI_SUR = CDec(PI_dr.Item("IRI_SUR"))
        Wrk_Bd.CASE_SUR = CDec(PI_dr.Item("CASE_SUR"))
        Wrk_Bd.TANI_JUR = CDec(PI_dr.Item("TANI_JUR"))
        Wrk_Bd.SUR = CDec(PI_dr.Item("SUR"))
        Wrk_Bd.TANI_NM = CStr(PI_dr.Item("TANI_NM")).Trim
        Wrk_Bd.JUR = CDec(PI_dr.Item("JUR"))

        Wrk_Bd.TANKA = CDec(PI_dr.Item("TANKA"))
        Wrk_Bd.TANKA_JUR = CDec(PI_dr.Item("TANKA_JUR"))
        Wrk_Bd.KIN = CDec(PI_dr.Item("KIN"))
        Wrk_Bd.ZEIOFF = CDec(PI_dr.Item("ZEIOFF"))
        Wrk_Bd.ZEI = CDec(PI_dr.Item("ZEI"))
        Wrk_Bd.CHECK_MK = CInt(PI_dr.Item("CHECK_MK"))

        Wrk_Bd.TRK_YMD = CDate(PI_dr.Item("Bd_TRK_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        Wrk_Bd.MNT_YMD = CDate(PI_dr.Item("Bd_MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        Wrk_Bd.CHG_YMD = CDate(PI_dr.Item("Bd_CHG_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        Wrk_Bd.INPMAN = CStr(PI_dr.Item("Bd_INPMAN")).Trim
        Wrk_Bd.CNTER = CInt(PI_dr.Item("Bd_CNTER"))

        ' Counters and the lot date come from the row just like the other fields. A null in any of
        ' them throws before the item is added.
        Wrk_Bd.LotUriCnt = CInt(PI_dr.Item("LotUriCnt"))
        Wrk_Bd.LotNskCnt = CInt(PI_dr.Item("LotNskCnt"))
        Wrk_Bd.LotPrdCnt = CInt(PI_dr.Item("LotPrdCnt"))
        Wrk_Bd.LOT_IN_YMD = CStr(PI_dr.Item("LOT_IN_YMD"))
        Wrk_Bd.DENKU_RM = CStr(PI_dr.Item("Bd_DENKU_RM")).Trim
        Wrk_Bd.HIN_SYU_RM = CStr(PI_dr.Item("HIN_SYU_RM")).Trim
        Wrk_Bd.HIN_SYU_BNR = CType(CInt(PI_dr.Item("HIN_SYU_BNR")), FKDef.genmHinSyuBnr)

        Wrk_Bd.Hin_JIGYOU_CD = CStr(PI_dr.Item("Hin_JIGYOU_CD")).Trim
        Wrk_Bd.Hin_LOT_FL = CType(CInt(PI_dr.Item("Hin_LOT_FL")), FKDef.genmLotFl)
        Wrk_Bd.Hin_HGEN_TNK_NUKI = CDec(PI_dr.Item("Hin_HGEN_TNK_NUKI"))
        Wrk_Bd.Hin_ZAIKO_TNK_NUKI = CDec(PI_dr.Item("Hin_ZAIKO_TNK_NUKI"))
        Wrk_Bd.Hin_TANI_JUR = CDec(PI_dr.Item("Hin_TANI_JUR"))

        Wrk_Bd.Hin_JUR_TANI_NM = CStr(PI_dr.Item("Hin_JUR_TANI_NM")).Trim
        Wrk_Bd.Hin_HIRI_SUR = CDec(PI_dr.Item("Hin_HIRI_SUR"))
        Wrk_Bd.Hin_ZAIKO_YOUHI = CType(CInt(PI_dr.Item("Hin_ZAIKO_YOUHI")), FKDef.genmZaikoYouhi)
        Wrk_Bd.Hin_GENKA_HOU = CType(CInt(PI_dr.Item("Hin_GENKA_HOU")), FKDef.genmGenkaHou)
        Wrk_Bd.Hin_TANA_HOU = CType(CInt(PI_dr.Item("Hin_TANA_HOU")), FKDef.genmTanaHou)
        Wrk_Bd.Hin_KNG_HSU_FL = CType(CInt(PI_dr.Item("Hin_KNG_HSU_FL")), FKDef.genmKngHsuFl)
        ' Keeps the largest MEI_SEQ seen so far. For rows with MEI_SEQ 1, 3 and 2, the value
        ' becomes 3 at the second row and stays 3.
        If PO_Struct.Max_MEI_SEQ < Wrk_Bd.MEI_SEQ Then
            PO_Struct.Max_MEI_SEQ = Wrk_Bd.MEI_SEQ
        End If
        ' Items are appended, so Bd follows the order in which the rows are passed in.
        PO_Struct.Bd.Add(Wrk_Bd)

    End Sub
#End Region

    '-------------------------------------------------------------------------------
    '   入出庫データ出力（リスト使用）
    '-------------------------------------------------------------------------------
    Public Function WriteFromList(ByRef PI_HdList As List(Of gtypNskHd), _
                                  ByVal PI_MntYmd As String, _
                                  ByVal PI_CanCommit As Boolean, _
                                  ByRef PO_ErrMsg As String, _
                                  ByRef PO_SaiWrnMsg As String _
                                 ) As Integer
        ' Stays -255 whenever the code leaves through Exit Try or the Catch block. Only the
        ' explicit Return statements give any other value.
        WriteFromList = -255
        Dim WrkSts As Integer
        ' True only while a transaction this method began is still open. Finally uses it to decide
        ' whether to roll back.
        Dim WrkTranAt As Boolean = False
        Dim intCnt As Integer

        Try
            '------------------------
            '   データチェック
            '------------------------
            PO_ErrMsg = ""
            ' A Nothing or empty list returns 0 before any transaction starts. PO_ErrMsg has
            ' already been cleared at this point.
            If PI_HdList Is Nothing Then
                Return 0
            End If
            If PI_HdList.Count = 0 Then
                Return 0
            End If

            '------------------------
            '   トランザクション開始
            '------------------------
            If PI_CanCommit = True Then
                ' If BeginTrans fails, WrkTranAt stays False, so Finally does no rollback and the
                ' caller gets -255.
                If m_Com01.BeginTrans() <> 0 Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                WrkTranAt = True
            End If

            '------------------------
            '   データ出力処理
            '------------------------
            For intCnt = 0 To (PI_HdList.Count - 1)
                ' There is no Case Else, so a header whose KousinSiji is none of Add, Upd or Del
                ' is skipped without error.
                Select Case PI_HdList(intCnt).KousinSiji
                    Case enmKouSiji.Add
                        '----- 入出庫データの新規登録
                        WrkSts = InsertOneDenpyo(PI_HdList(intCnt), PI_MntYmd, False, PO_ErrMsg, "", PO_SaiWrnMsg)
                        ' Any nonzero insert status stops the loop. The caller gets -255 rather
                        ' than that status, and if this method opened the transaction, the headers
                        ' already written are rolled back.
                        If WrkSts <> 0 Then
                            Exit Try
                        End If
                    Case enmKouSiji.Upd
                        '----- 入出庫データの更新
                        WrkSts = UpdateOneDenpyo(PI_HdList(intCnt), PI_MntYmd, False, PO_ErrMsg)
                        ' -150 and -100 are passed back unchanged. Finally still runs, so if a
                        ' transaction is open it is rolled back. For example, if the second of
                        ' three headers returns -100, the first header's changes are undone and
                        ' the caller receives -100.
                        If WrkSts = -150 Or _
                           WrkSts = -100 Then
                            Return WrkSts
                        ElseIf WrkSts <> 0 Then
                            Exit Try
                        End If
                    Case enmKouSiji.Del
                        '----- 入出庫データの削除
                        WrkSts = DeleteOneDenpyo(PI_HdList(intCnt), PI_MntYmd, False, PO_ErrMsg)
                        ' Deletes follow the same status rules as updates: -150 and -100 are
                        ' returned as they are, and any other nonzero status becomes -255.
                        If WrkSts = -150 Or _
                           WrkSts = -100 Then
                            Return WrkSts
                        ElseIf WrkSts <> 0 Then
                            Exit Try
                        End If
                End Select
            Next

            '------------------------
            '   トランザクション終了
            '------------------------
            If PI_CanCommit = True Then
                ' Commit happens only after every header has succeeded. Clearing the flag stops
                ' Finally from rolling back work that is already committed.
                m_Com01.Commit()
                WrkTranAt = False
            End If

            ' Also returned when PI_CanCommit is False. In that case no commit is done here.
            Return 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message ends with the class type
            ' and the method name. The exception is not rethrown, and the result stays -255.
            Dim st As New System.Diagnostics.StackTrace
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)

            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & _
                        sf.GetMethod.ReflectedType.ToString & vbNewLine & _
                        sf.GetMethod.Name

        Finally
            ' Rolls back only a transaction this method opened. When PI_CanCommit is False, the
            ' caller's transaction is left alone.
            If PI_CanCommit = True Then
                If WrkTranAt = True Then
                    m_Com01.RollBack()
                    WrkTranAt = False
                End If
            End If
        End Try

    End Function

End Class

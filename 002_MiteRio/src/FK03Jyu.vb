' Lets other screens pick order headers through the FRM_FK03_JYU dialog, and reads order headers
' straight from the database. ShowSansyo keeps one dialog instance in m_SansyoForm across calls.
' Before each display it resets the shared m_SansyoInfo, then shows the form modally, then reads
' IsSelected and SelLst back from m_SansyoInfo. EndSansyo closes and drops that instance, so the
' next ShowSansyo builds a new one. GetOneDenpyoWithLog and GetDenpyoLstWithLog both use
' MakeSqlRead to query the current header table together with the history rows whose LOG_FL is 4,
' and copy each DataRow into a gtypFK03Jyu through SetToStruct.
Option Strict On
Option Explicit On

Public Module FK03Jyu

    '   モジュール内定数
    Private Const C_MODULE_NAME As String = "FK03Jyu"       'このモジュールの名称

    '------------------------------------------------------------------------------------------------------------
    '   モジュール内パブリック変数
    '------------------------------------------------------------------------------------------------------------
    Public m_SansyoForm As FRM_FK03_JYU                 '   FRM_FK03_JYUフォームオブジェクト
    ''' <summary>
    ''' This structure field is updated in place. ShowSansyo calls Initialize on it before each
    ''' display and reads it after ShowDialog returns, and EndSansyo sets its LetFormClose. Nothing
    ''' in this module sets IsSelected to True, so a selection only appears here if it is written
    ''' while the dialog is open.
    ''' </summary>
    Public m_SansyoInfo As gtypFK03JyuInfo              '   FRM_FK03_JYUフォームより戻される値

    ''' <summary>
    ''' Shows the order picker modally. Returns FNC_OK when something was picked, 100 when nothing
    ''' was, and -255 on abort or exception. The form is kept between calls, and the initial
    ''' conditions take effect only when the form is first created.
    ''' </summary>
    Public Function ShowSansyo(ByRef PI_OwnerForm As Form, ByRef PO_SelLst As List(Of gtypFK03Jyu),
                               Optional ByVal PI_InitialCond_SyukkaFl As genmFK03InitialCond_SyukkaFl = genmFK03InitialCond_SyukkaFl.Any,
                               Optional ByVal PI_CanMultiSelect As Boolean = False,
                               Optional ByVal PI_CanUseDenpyoHyouji As Boolean = False,
                               Optional ByVal PI_InitialCond_LogData As genmFK03JyuInitialCond_LogData = genmFK03JyuInitialCond_LogData.OutOfUse) As Integer

        Dim WW_ErrMsg As String = ""
        ' Starts at -255 so that any exit before a result is decided reports failure and also
        ' triggers the disposal step in Finally. That includes the Abort return and an exception.
        Dim WW_RetVal As Integer = -255

        Try
            WW_ErrMsg = ""

            '   呼出し元に返す値領域を初期化
            PO_SelLst.Clear()

            '   FRM_FK03_JYUフォームより戻される値領域を初期化
            m_SansyoInfo.Initialize()

            '------------------------------------------------------------------------------------------------------------
            '   ＦＲＭ＿ＦＫ０３呼び出し
            '------------------------------------------------------------------------------------------------------------
            If (m_SansyoForm Is Nothing) Then
                Dim WW_INI As gtypFK03JyuInitialCond
                WW_INI.Default_SyukkaFl = PI_InitialCond_SyukkaFl
                WW_INI.CanMultiSelect = PI_CanMultiSelect
                WW_INI.CanUseDenpyoHyouji = PI_CanUseDenpyoHyouji
                WW_INI.Default_LogData = PI_InitialCond_LogData

                m_SansyoForm = New FRM_FK03_JYU(WW_INI)
                ' An Abort result right after construction is treated as a failed start. Returning
                ' -255 from inside Try still runs Finally, which disposes the form and sets
                ' m_SansyoForm to Nothing, so the next call tries to construct it again.
                If m_SansyoForm.DialogResult = DialogResult.Abort Then
                    Return WW_RetVal
                End If
            End If

            '   フォームの表示
            '   　ここでモーダル表示（ShowDialog）している関係でこのモジュールのプロシージャも
            '　　ここで停止している。停止している間に他のプログラムが動作開始する場合があり、
            '   フォームのDisposeを行っても影響が出ないとは言いきれない。
            '   その対策として、フォームの表示後、フォームのDisposeはClosedイベントで行っている
            m_SansyoForm.ShowDialog(PI_OwnerForm)

            ' ShowDialog blocks until the form closes, so by here m_SansyoInfo holds whatever was
            ' stored during the display. On a selection, the caller's ByRef variable is pointed at
            ' the SelLst list object itself. The next ShowSansyo first clears whatever list the
            ' caller passes in, which may be this same object, and only then gives m_SansyoInfo a
            ' new list.
            If (m_SansyoInfo.IsSelected) Then
                PO_SelLst = m_SansyoInfo.SelLst

                WW_RetVal = FNC_OK
            Else
                ' 100 separates "closed without a selection" from failure. The caller's list is
                ' empty here because it was cleared on entry.
                WW_RetVal = 100
            End If

        Catch ex As Exception
            ' A StackTrace created here has this method at frame 0, so the message names this
            ' module's type and ShowSansyo, not the place the exception was thrown. Nothing is
            ' shown yet; Finally displays the text after its disposal step.
            Dim WW_Trace As New StackTrace
            Dim WW_Frame As StackFrame = WW_Trace.GetFrame(0)
            WW_ErrMsg = ex.Message + vbNewLine + vbNewLine +
               WW_Frame.GetMethod.ReflectedType.ToString + vbNewLine + WW_Frame.GetMethod.Name
        Finally
            ' Only a negative result tears the form down; after a normal close the instance stays
            ' in m_SansyoForm for reuse. The inner Try also absorbs the error from calling Dispose
            ' when no form was ever created, e.g. when PO_SelLst is Nothing and Clear throws
            ' before construction.
            If (WW_RetVal < 0) Then
                Try
                    '   フォームのDispose処理
                    m_SansyoForm.Dispose()
                    m_SansyoForm = Nothing
                Catch ex As Exception
                    '   例外が発生する時は既にDispose処理がされているので何もしない
                End Try
            End If
            ' The message box titled with C_MODULE_NAME is raised only after cleanup. The Abort
            ' return leaves WW_ErrMsg empty, so it shows nothing.
            If (WW_ErrMsg <> "") Then
                MessageBox.Show(WW_ErrMsg, C_MODULE_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ' Reached only on paths that did not Return from inside the Try.
        ShowSansyo = WW_RetVal
    End Function

    ''' <summary>
    ''' Closes the kept dialog and forgets it, so the next ShowSansyo constructs a fresh form with
    ''' the arguments given then. LetFormClose is set before Close, so the flag is already True
    ''' while the close runs. The reference is cleared whether or not the form was visible. With no
    ''' form, or on a second call in a row, the If skips everything, and any exception is swallowed.
    ''' </summary>
    Public Sub EndSansyo()
        Try
            '   呼出し元に返す値領域を初期化
            If (m_SansyoForm IsNot Nothing) Then
                '   フォームのDispose処理は、非表示の場合は呼出し元のプロセスで行なうが、
                '   表示状態の場合はフォームのクローズ時に行なう。
                m_SansyoInfo.LetFormClose = True
                m_SansyoForm.Close()

                m_SansyoForm = Nothing
            End If

        Catch ex As Exception
            '   無視
        End Try
    End Sub

    ''' <summary>
    ''' Loads a single order header by data number from the current and history tables. Returns
    ''' FNC_OK on success, 15 on Inv, and -255 with PO_ErrMsg set on any other failure.
    ''' </summary>
    Public Function GetOneDenpyoWithLog(ByVal PI_DataNo As Integer, ByRef PO_Struct As gtypFK03Jyu, ByRef PO_ErrMsg As String) As Integer
        Dim WW_Sql As String
        Dim WW_Ds As DataSet = Nothing
        Dim WW_ErrCode As Com01Def.Com01Err

        ' Every Exit Function below, except the Inv branch, leaves this -255 in place as the
        ' result.
        GetOneDenpyoWithLog = -255
        Try
            PO_ErrMsg = ""

            '------------------------------------------------------------------------------------
            '   スキーマ取得
            '------------------------------------------------------------------------------------
            WW_Sql = MakeSqlRead(PI_DataNo, "")
            WW_Ds = New DataSet
            ' ExecuteAdapter fills WW_Ds and returns a Com01Err; any nonzero value is handled as
            ' an error below.
            WW_ErrCode = gcnnMain.ExecuteAdapter(WW_Sql, WW_Ds, "")

            If WW_ErrCode <> 0 Then
                ' Inv is split off as 15 with PO_ErrMsg left empty, so the caller can tell it
                ' apart from an ordinary read failure, which gets -255 and the fixed message.
                If WW_ErrCode = Com01Def.Com01Err.Inv Then
                    '   2020/07/31
                    '   データベースに不整合あり
                    '   おそらく、受注データ(D06_JYU_HD)に、移行データ特有の受注履歴データ(DR06_JYU_HD_LOG)の
                    '   データ(LOG_FL=4)があり、データの連番が重複している状態である
                    '   このままでは処理を継続できないので、終了する
                    GetOneDenpyoWithLog = 15
                    Exit Function
                End If

                PO_ErrMsg = "受注データ、受注履歴データの読み込みに失敗しました。"
                Exit Function
            End If

            ' PI_DataNo filters both halves of the union, so a row from each table can match. Only
            ' the first row in MakeSqlRead's order is kept. With no match, Rows(0) throws and the
            ' Catch turns it into -255 with the exception text. Passing 0 drops the data-number
            ' filter, so the first of all the company's headers is returned.
            SetToStruct(WW_Ds.Tables(0).Rows(0), PO_Struct)

            GetOneDenpyoWithLog = FNC_OK
        Catch ex As Exception
            ' As in ShowSansyo, frame 0 is this method, so the text names GetOneDenpyoWithLog.
            ' Here nothing is displayed; the text only goes back through PO_ErrMsg.
            Dim WW_Trace As New StackTrace
            Dim WW_Frame As StackFrame = WW_Trace.GetFrame(0)
            PO_ErrMsg = ex.Message + vbNewLine + vbNewLine +
               WW_Frame.GetMethod.ReflectedType.ToString + vbNewLine + WW_Frame.GetMethod.Name
        Finally
            Try
                ' Runs on every path, including the early exits. Its own exceptions are ignored so
                ' that a disposal problem cannot replace the result already chosen.
                If (WW_Ds IsNot Nothing) Then
                    WW_Ds.Dispose()
                    WW_Ds = Nothing
                End If
            Catch ex As Exception
                '   無視
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Loads every current and history header for one order number, in the query's sort order. No
    ''' matching row gives an empty list with FNC_OK. A Nothing list returns -255 without touching
    ''' it.
    ''' </summary>
    Public Function GetDenpyoLstWithLog(ByVal PI_JyuNo As String, ByRef PO_DataList As List(Of gtypFK03Jyu), ByRef PO_ErrMsg As String) As Integer
        Dim WW_Sql As String
        Dim WW_Ds As DataSet = Nothing
        Dim WW_ErrCode As Com01Def.Com01Err

        Dim i As Integer
        ' One structure variable is reused for every row. gtypFK03Jyu is a value type, so List.Add
        ' stores a copy and later rows do not overwrite earlier entries.
        Dim WW_Struct As New gtypFK03Jyu

        GetDenpyoLstWithLog = -255
        Try
            PO_ErrMsg = ""

            '------------------------------------------------------------------------------------
            '   チェック
            '------------------------------------------------------------------------------------
            If PO_DataList Is Nothing Then
                PO_ErrMsg = "受注データを設定するリストがNothingです"
                Exit Function
            End If

            '   初期化
            PO_DataList.Clear()

            '------------------------------------------------------------------------------------
            '   スキーマ取得
            '------------------------------------------------------------------------------------
            WW_Sql = MakeSqlRead(0, PI_JyuNo)
            WW_Ds = New DataSet
            WW_ErrCode = gcnnMain.ExecuteAdapter(WW_Sql, WW_Ds, "")

            ' Same error mapping as GetOneDenpyoWithLog: 15 with no message for Inv, and -255 with
            ' the fixed message otherwise. The list was cleared before the query, so it stays
            ' empty in both cases.
            If WW_ErrCode <> 0 Then
                If WW_ErrCode = Com01Def.Com01Err.Inv Then
                    '   2020/07/31
                    '   データベースに不整合あり
                    '   おそらく、受注データ(D06_JYU_HD)に、移行データ特有の受注履歴データ(DR06_JYU_HD_LOG)の
                    '   データ(LOG_FL=4)があり、データの連番が重複している状態である
                    '   このままでは処理を継続できないので、終了する
                    GetDenpyoLstWithLog = 15
                    Exit Function
                End If

                PO_ErrMsg = "受注データ、受注履歴データの読み込みに失敗しました。"
                Exit Function
            End If

            With WW_Ds.Tables(0)
                ' Rows are added in MakeSqlRead's ORDER BY. Current and LOG_FL 4 history rows for
                ' the same order number are therefore interleaved by date, not grouped by table.
                ' Zero rows gives an empty list with FNC_OK. If SetToStruct throws partway, the
                ' rows added so far stay in the list and the result is -255.
                For i = 0 To .Rows.Count - 1
                    SetToStruct(.Rows(i), WW_Struct)
                    PO_DataList.Add(WW_Struct)
                Next
            End With

            GetDenpyoLstWithLog = FNC_OK
        Catch ex As Exception
            Dim WW_Trace As New StackTrace
            Dim WW_Frame As StackFrame = WW_Trace.GetFrame(0)
            PO_ErrMsg = ex.Message + vbNewLine + vbNewLine +
               WW_Frame.GetMethod.ReflectedType.ToString + vbNewLine + WW_Frame.GetMethod.Name
        Finally
            Try
                If (WW_Ds IsNot Nothing) Then
                    WW_Ds.Dispose()
                    WW_Ds = Nothing
                End If
            Catch ex As Exception
                '   無視
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Builds one SELECT text: current headers with LOG_FL fixed to 0, UNION ALL history headers
    ''' whose LOG_FL is 4, wrapped as JHA so one ORDER BY covers both. UNION ALL matches columns by
    ''' position, so both halves list the same columns in the same order. A new column must go into
    ''' both halves and into SetToStruct. A zero PI_DataNo or an empty PI_JyuNo leaves out that
    ''' filter; with both left out, every header for the company code in gstrKaiCd is returned.
    ''' </summary>
    Private Function MakeSqlRead(ByVal PI_DataNo As Integer, ByVal PI_JyuNo As String) As String
        Dim sb As New System.Text.StringBuilder
        sb.Length = 0

        sb.AppendLine("SELECT ")
        sb.AppendLine(" JHA.* ")
        sb.AppendLine("FROM ")
        sb.AppendLine(" (")

        sb.AppendLine("(")
        sb.AppendLine("SELECT ")
        sb.AppendLine(" JH.KAISYA_CD, ")
        sb.AppendLine(" JH.JDATA_NO, ")
        sb.AppendLine(" JH.JYU_NO, ")
        sb.AppendLine(" JH.SETL_YMD, ")
        sb.AppendLine(" JH.DEN_YMD, ")
        sb.AppendLine(" JH.NOUKI_YMD, ")
        sb.AppendLine(" JH.TIKU_CD, ")
        sb.AppendLine(" JH.TOKSK_TNO, ")
        sb.AppendLine(" JH.TOKSK_CD, ")
        sb.AppendLine(" JH.TOKSK_NM1, ")
        sb.AppendLine(" JH.TOKSK_NM2, ")
        sb.AppendLine(" JH.GOTANTOU, ")
        sb.AppendLine(" JH.GENKAKE_FL, ")
        sb.AppendLine(" JH.TAX_PROC_FL, ")
        sb.AppendLine(" JH.TAN_CD, ")
        sb.AppendLine(" JH.BUKA_CD, ")
        sb.AppendLine(" JH.JIGYOU_CD, ")
        sb.AppendLine(" JH.KENMEI, ")
        sb.AppendLine(" JH.NOUNYU_CD, ")
        sb.AppendLine(" JH.NOUNYU_NM1, ")
        sb.AppendLine(" JH.NOUNYU_NM2, ")
        sb.AppendLine(" JH.POST_NO, ")
        sb.AppendLine(" JH.ADR1, ")
        sb.AppendLine(" JH.ADR2, ")
        sb.AppendLine(" JH.TELNO, ")
        sb.AppendLine(" JH.FAXNO, ")
        sb.AppendLine(" JH.TEKI_CD, ")
        sb.AppendLine(" JH.TEKI_NM1, ")
        sb.AppendLine(" JH.TEKI_NM2, ")
        sb.AppendLine(" JH.MEMO, ")
        sb.AppendLine(" JH.CHECK_FL, ")
        sb.AppendLine(" JH.DEN_FL, ")
        sb.AppendLine(" JH.TRK_YMD, ")
        sb.AppendLine(" JH.MNT_YMD, ")
        sb.AppendLine(" JH.CHG_YMD, ")
        sb.AppendLine(" JH.INPMAN, ")
        sb.AppendLine(" JH.CNTER, ")
        ' Current rows get a constant 0 so that both halves have a LOG_FL column; SetToStruct
        ' casts it to genmLogKbn.
        sb.AppendLine(" 0 AS LOG_FL, ")
        ' The LEFT JOINs keep headers whose code has no master row, and ISNULL turns the missing
        ' name into an empty string. SetToStruct relies on this, because it casts these four names
        ' to String with no null check.
        sb.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ")
        sb.AppendLine(" ISNULL(TK.TOKSK_RM, '') AS TOKSK_RM, ")
        sb.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
        sb.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM ")
        sb.AppendLine("FROM ")
        sb.AppendLine(" D06_JYU_HD AS JH ")
        sb.AppendLine(" LEFT JOIN M27_TIKU AS TI ON ")
        sb.AppendLine("  (JH.KAISYA_CD = TI.KAISYA_CD AND ")
        sb.AppendLine("   JH.TIKU_CD = TI.TIKU_CD) ")
        sb.AppendLine(" LEFT JOIN M32_TOKSK AS TK ON ")
        sb.AppendLine("  (JH.KAISYA_CD = TK.KAISYA_CD AND ")
        sb.AppendLine("   JH.TOKSK_CD = TK.TOKSK_CD) ")
        sb.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ")
        sb.AppendLine("  (JH.KAISYA_CD = TN.KAISYA_CD AND ")
        sb.AppendLine("   JH.TAN_CD = TN.TAN_CD) ")
        sb.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ")
        sb.AppendLine("  (JH.KAISYA_CD = JG.KAISYA_CD AND ")
        sb.AppendLine("   JH.JIGYOU_CD = JG.JIGYOU_CD) ")
        sb.AppendLine("WHERE ")
        ' Each optional condition ends in AND, and the KAISYA_CD condition appended last closes
        ' the WHERE. No dangling AND remains, whichever filters are present.
        If PI_DataNo <> 0 Then
            sb.AppendLine(" JH.JDATA_NO = " & PI_DataNo & " AND ")
        End If
        If PI_JyuNo <> "" Then
            ' The order number is trimmed and left-padded with spaces to 9 characters before
            ' comparison; e.g. " 123 " becomes six spaces followed by "123". A value longer than 9
            ' characters after trimming is not shortened, since PadLeft never truncates.
            sb.AppendLine(" JH.JYU_NO = '" & Com06_ForSql(PI_JyuNo.Trim.PadLeft(9), False) & "' AND ")
        End If
        sb.AppendLine(" JH.KAISYA_CD = '" & gstrKaiCd & "' ")
        sb.AppendLine(")")

        sb.AppendLine(" UNION ALL ")

        sb.AppendLine("(")
        sb.AppendLine("SELECT ")
        sb.AppendLine(" JHL.KAISYA_CD, ")
        sb.AppendLine(" JHL.JDATA_NO, ")
        sb.AppendLine(" JHL.JYU_NO, ")
        sb.AppendLine(" JHL.SETL_YMD, ")
        sb.AppendLine(" JHL.DEN_YMD, ")
        sb.AppendLine(" JHL.NOUKI_YMD, ")
        sb.AppendLine(" JHL.TIKU_CD, ")
        sb.AppendLine(" JHL.TOKSK_TNO, ")
        sb.AppendLine(" JHL.TOKSK_CD, ")
        sb.AppendLine(" JHL.TOKSK_NM1, ")
        sb.AppendLine(" JHL.TOKSK_NM2, ")
        sb.AppendLine(" JHL.GOTANTOU, ")
        sb.AppendLine(" JHL.GENKAKE_FL, ")
        sb.AppendLine(" JHL.TAX_PROC_FL, ")
        sb.AppendLine(" JHL.TAN_CD, ")
        sb.AppendLine(" JHL.BUKA_CD, ")
        sb.AppendLine(" JHL.JIGYOU_CD, ")
        sb.AppendLine(" JHL.KENMEI, ")
        sb.AppendLine(" JHL.NOUNYU_CD, ")
        sb.AppendLine(" JHL.NOUNYU_NM1, ")
        sb.AppendLine(" JHL.NOUNYU_NM2, ")
        sb.AppendLine(" JHL.POST_NO, ")
        sb.AppendLine(" JHL.ADR1, ")
        sb.AppendLine(" JHL.ADR2, ")
        sb.AppendLine(" JHL.TELNO, ")
        sb.AppendLine(" JHL.FAXNO, ")
        sb.AppendLine(" JHL.TEKI_CD, ")
        sb.AppendLine(" JHL.TEKI_NM1, ")
        sb.AppendLine(" JHL.TEKI_NM2, ")
        sb.AppendLine(" JHL.MEMO, ")
        sb.AppendLine(" JHL.CHECK_FL, ")
        sb.AppendLine(" JHL.DEN_FL, ")
        sb.AppendLine(" JHL.TRK_YMD, ")
        sb.AppendLine(" JHL.MNT_YMD, ")
        sb.AppendLine(" JHL.CHG_YMD, ")
        sb.AppendLine(" JHL.INPMAN, ")
        sb.AppendLine(" JHL.CNTER, ")
        sb.AppendLine(" JHL.LOG_FL, ")
        sb.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ")
        sb.AppendLine(" ISNULL(TK.TOKSK_RM, '') AS TOKSK_RM, ")
        sb.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
        sb.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM ")
        sb.AppendLine("FROM ")
        sb.AppendLine(" DR06_JYU_HD_LOG AS JHL ")
        sb.AppendLine(" LEFT JOIN M27_TIKU AS TI ON ")
        sb.AppendLine("  (JHL.KAISYA_CD = TI.KAISYA_CD AND ")
        sb.AppendLine("   JHL.TIKU_CD = TI.TIKU_CD) ")
        sb.AppendLine(" LEFT JOIN M32_TOKSK AS TK ON ")
        sb.AppendLine("  (JHL.KAISYA_CD = TK.KAISYA_CD AND ")
        sb.AppendLine("   JHL.TOKSK_CD = TK.TOKSK_CD) ")
        sb.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ")
        sb.AppendLine("  (JHL.KAISYA_CD = TN.KAISYA_CD AND ")
        sb.AppendLine("   JHL.TAN_CD = TN.TAN_CD) ")
        sb.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ")
        sb.AppendLine("  (JHL.KAISYA_CD = JG.KAISYA_CD AND ")
        sb.AppendLine("   JHL.JIGYOU_CD = JG.JIGYOU_CD) ")
        sb.AppendLine("WHERE ")
        If PI_DataNo <> 0 Then
            sb.AppendLine(" JHL.JDATA_NO = " & PI_DataNo & " AND ")
        End If
        If PI_JyuNo <> "" Then
            sb.AppendLine(" JHL.JYU_NO = '" & Com06_ForSql(PI_JyuNo.Trim.PadLeft(9), False) & "' AND ")
        End If
        ' Only history rows with LOG_FL 4 take part; other history kinds never appear in these
        ' results.
        sb.AppendLine(" JHL.LOG_FL = " & 4 & " AND ")
        sb.AppendLine(" JHL.KAISYA_CD = '" & gstrKaiCd & "' ")
        sb.AppendLine(")")

        sb.AppendLine(" ) AS JHA ")
        sb.AppendLine("ORDER BY ")
        ' Newest DEN_YMD first, ties broken by the higher JDATA_NO and then the later MNT_YMD.
        ' GetOneDenpyoWithLog keeps the first row of this order.
        sb.AppendLine(" JHA.DEN_YMD DESC, JHA.JDATA_NO DESC, JHA.MNT_YMD DESC ")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Resets PO_Struct and then copies one row into it, so no field keeps a value from a previous
    ''' row. Every column named here must exist in the row. Apart from the ISNULL-wrapped names,
    ''' each must be non-null, because CType from DBNull throws. String values are trimmed, which
    ''' removes the trailing padding of fixed-length CHAR columns.
    ''' </summary>
    Public Sub SetToStruct(ByRef PI_dr As DataRow, ByRef PO_Struct As gtypFK03Jyu)

        '------------------------------------------------------------------------------------
        '   初期化
        '------------------------------------------------------------------------------------
        PO_Struct.Initialize()

        '------------------------------------------------------------------------------------
        '   項目設定
        '------------------------------------------------------------------------------------
        With PI_dr
            PO_Struct.KAISYA_CD = CType(.Item("KAISYA_CD"), String).Trim
            PO_Struct.JDATA_NO = CType(.Item("JDATA_NO"), Integer)
            PO_Struct.JYU_NO = CType(.Item("JYU_NO"), String).Trim
            PO_Struct.SETL_YMD = CType(.Item("SETL_YMD"), String).Trim
            PO_Struct.DEN_YMD = CType(.Item("DEN_YMD"), String).Trim
            PO_Struct.NOUKI_YMD = CType(.Item("NOUKI_YMD"), String).Trim
            PO_Struct.TIKU_CD = CType(.Item("TIKU_CD"), String).Trim
            PO_Struct.TOKSK_TNO = CType(.Item("TOKSK_TNO"), String).Trim
            PO_Struct.TOKSK_CD = CType(.Item("TOKSK_CD"), String).Trim
            PO_Struct.TOKSK_NM1 = CType(.Item("TOKSK_NM1"), String).Trim
            PO_Struct.TOKSK_NM2 = CType(.Item("TOKSK_NM2"), String).Trim
            PO_Struct.GOTANTOU = CType(.Item("GOTANTOU"), String).Trim
            PO_Struct.GENKAKE_FL = CType(.Item("GENKAKE_FL"), genmGenKakeFl)
            PO_Struct.TAX_PROC_FL = CType(.Item("TAX_PROC_FL"), genmTaxProcFl)
            PO_Struct.TAN_CD = CType(.Item("TAN_CD"), String).Trim
            PO_Struct.BUKA_CD = CType(.Item("BUKA_CD"), String).Trim
            PO_Struct.JIGYOU_CD = CType(.Item("JIGYOU_CD"), String).Trim
            PO_Struct.KENMEI = CType(.Item("KENMEI"), String).Trim
            PO_Struct.NOUNYU_CD = CType(.Item("NOUNYU_CD"), String).Trim
            PO_Struct.NOUNYU_NM1 = CType(.Item("NOUNYU_NM1"), String).Trim
            PO_Struct.NOUNYU_NM2 = CType(.Item("NOUNYU_NM2"), String).Trim
            PO_Struct.POST_NO = CType(.Item("POST_NO"), String).Trim
            PO_Struct.ADR1 = CType(.Item("ADR1"), String).Trim
            PO_Struct.ADR2 = CType(.Item("ADR2"), String).Trim
            PO_Struct.TELNO = CType(.Item("TELNO"), String).Trim
            PO_Struct.FAXNO = CType(.Item("FAXNO"), String).Trim
            PO_Struct.TEKI_CD = CType(.Item("TEKI_CD"), String).Trim
            PO_Struct.TEKI_NM1 = CType(.Item("TEKI_NM1"), String).Trim
            PO_Struct.TEKI_NM2 = CType(.Item("TEKI_NM2"), String).Trim
            PO_Struct.MEMO = CType(.Item("MEMO"), String).Trim
            PO_Struct.CHECK_FL = CType(.Item("CHECK_FL"), Integer)
            PO_Struct.DEN_FL = CType(.Item("DEN_FL"), Integer)
            ' The three timestamps become text with the invariant culture. The result always has
            ' the shape yyyy/MM/dd HH:mm:ss, with literal "/" and ":" and a 24-hour clock,
            ' whatever the machine's regional settings.
            PO_Struct.TRK_YMD = CDate(.Item("TRK_YMD")).ToString("yyyy/MM/dd HH:mm:ss",
                 System.Globalization.DateTimeFormatInfo.InvariantInfo)
            PO_Struct.MNT_YMD = CDate(.Item("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss",
                 System.Globalization.DateTimeFormatInfo.InvariantInfo)
            PO_Struct.CHG_YMD = CDate(.Item("CHG_YMD")).ToString("yyyy/MM/dd HH:mm:ss",
                 System.Globalization.DateTimeFormatInfo.InvariantInfo)
            PO_Struct.INPMAN = CType(.Item("INPMAN"), String).Trim
            PO_Struct.CNTER = CType(.Item("CNTER"), Integer)

            ' Holds 0 for current rows and 4 for history rows, following the constants in
            ' MakeSqlRead.
            PO_Struct.LOG_FL = CType(.Item("LOG_FL"), genmLogKbn)

            PO_Struct.TIKU_NM = CType(.Item("TIKU_NM"), String).Trim
            PO_Struct.TOKSK_RM = CType(.Item("TOKSK_RM"), String).Trim
            PO_Struct.TAN_RM = CType(.Item("TAN_RM"), String).Trim
            PO_Struct.JIGYOU_RM = CType(.Item("JIGYOU_RM"), String).Trim
        End With
    End Sub

    '============================================================================================================
    '   内部定数定義
    '============================================================================================================
    '   内部定数定義
    '------------------------------------------------------------------------------------------------------------
    Public Enum genmFK03InitialCond_SyukkaFl
        ''' <summary>
        ''' Reaches the form only as Default_SyukkaFl. ShowSansyo defaults it to Any, which is -1.
        ''' </summary>
        Mi = 0
        All = 1
        Any = -1
    End Enum

    Public Enum genmFK03JyuInitialCond_LogData
        ''' <summary>
        ''' ShowSansyo defaults to OutOfUse.
        ''' </summary>
        OutOfUse = 0                    '   'D06_JYU_HD'のみ
        Include = 1                     '   'D06_JYU_HD'と'DR06_JYU_HD_LOG'
        Declude = 2                     '   'DR06_JYU_HD_LOG'のみ(未実装)
    End Enum

    ''' <summary>
    ''' Filled from ShowSansyo's optional arguments and handed to the FRM_FK03_JYU constructor.
    ''' </summary>
    Public Structure gtypFK03JyuInitialCond
        Dim Default_SyukkaFl As genmFK03InitialCond_SyukkaFl    '   初期の出荷完了フラグ
        Dim CanMultiSelect As Boolean                           '   複数選択可、不可
        Dim CanUseDenpyoHyouji As Boolean                       '   伝票表示可、不可
        Dim Default_LogData As genmFK03JyuInitialCond_LogData   '   初期の履歴データ対象
    End Structure

    '------------------------------------------------------------------------------------------------------------
    '   VB6での引継ぎ領域対応構造体
    '------------------------------------------------------------------------------------------------------------

    '   受注データ情報
    Public Structure gtypFK03Jyu
        Dim KAISYA_CD As String         '   (VARCHAR, 3)    　'会社コード
        Dim JDATA_NO As Integer         '   (INT)
        Dim JYU_NO As String            '   (VARCHAR, 9)
        Dim SETL_YMD As String          '   (SMALLINT)
        Dim DEN_YMD As String           '   (DATETIME)
        Dim NOUKI_YMD As String         '   (DATETIME)
        Dim TIKU_CD As String    ' (VARCHAR, 3)
        Dim TOKSK_TNO As String  '      (VARCHAR, 8)
        Dim TOKSK_CD As String   '      (CHAR, 7)
        Dim TOKSK_NM1 As String         '   (VARCHAR, 60)
        Dim TOKSK_NM2 As String         '   (VARCHAR, 60)
        Dim GOTANTOU As String          '   (VARCHAR, 25)
        Dim GENKAKE_FL As genmGenKakeFl ' (int)
        Dim TAX_PROC_FL As genmTaxProcFl '         (int)
        Dim TAN_CD As String     '      (CHAR, 4)
        Dim BUKA_CD As String    '      (CHAR, 4)
        Dim JIGYOU_CD As String  '      (VARCHAR, 7)
        Dim KENMEI As String            '   (VARCHAR, 60)
        Dim NOUNYU_CD As String  '      (CHAR, 7)
        Dim NOUNYU_NM1 As String        '   (VARCHAR, 60)
        Dim NOUNYU_NM2 As String        '   (VARCHAR, 60)
        Dim POST_NO As String    '      (VARCHAR, 8)
        Dim ADR1 As String              '   (VARCHAR, 100)
        Dim ADR2 As String              '   (VARCHAR, 100)
        Dim TELNO As String      '      (VARCHAR, 15)
        Dim FAXNO As String      '      (VARCHAR, 28)
        Dim TEKI_CD As String    '      (CHAR, 7)
        Dim TEKI_NM1 As String          '   (VARCHAR, 60)
        Dim TEKI_NM2 As String          '   (VARCHAR, 60)
        Dim MEMO As String      '      (VARCHAR, 100)
        Dim CHECK_FL As Integer      '     (SMALLINT)
        Dim DEN_FL As Integer         '   (SMALLINT)
        Dim TRK_YMD As String      '       (DATETIME)
        Dim MNT_YMD As String      '       (DATETIME)
        Dim CHG_YMD As String      '       (DATETIME)
        Dim INPMAN As String      '      (VARCHAR, 10)
        Dim CNTER As Integer      '     (SMALLINT)

        Dim LOG_FL As genmLogKbn

        Dim TIKU_NM As String     '        (VARCHAR, 50)
        Dim TOKSK_RM As String     '       (VARCHAR, 20)
        Dim TAN_RM As String       '     (VARCHAR, 20)
        Dim JIGYOU_RM As String    '       (VARCHAR, 20)

        ''' <summary>
        ''' A new structure holds Nothing strings until this runs. It sets strings to empty, numbers
        ''' to 0 and the two flags to Kake and SeiqSoto. CNTER starts at -1, so an initialized value
        ''' differs from a row read with a counter of 0. SetToStruct calls this before filling every
        ''' field.
        ''' </summary>
        Public Sub Initialize()
            KAISYA_CD = ""          '   (VARCHAR, 3)    　'会社コード
            JDATA_NO = 0            '   (INT)
            JYU_NO = ""             '   (VARCHAR, 9)
            SETL_YMD = ""           '   (SMALLINT)
            DEN_YMD = ""            '   (DATETIME)
            NOUKI_YMD = ""          '   (DATETIME)
            TIKU_CD = ""            ' (VARCHAR, 3)
            TOKSK_TNO = ""          '      (VARCHAR, 8)
            TOKSK_CD = ""           '      (CHAR, 7)
            TOKSK_NM1 = ""          '   (VARCHAR, 60)
            TOKSK_NM2 = ""          '   (VARCHAR, 60)
            GOTANTOU = ""           '   (VARCHAR, 25)
            GENKAKE_FL = FKDef.genmGenKakeFl.Kake    ' (int)
            TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto  '         (int)
            TAN_CD = ""             '      (CHAR, 4)
            BUKA_CD = ""            '      (CHAR, 4)
            JIGYOU_CD = ""          '      (VARCHAR, 7)
            KENMEI = ""             '   (VARCHAR, 60)
            NOUNYU_CD = ""          '      (CHAR, 7)
            NOUNYU_NM1 = ""         '   (VARCHAR, 60)
            NOUNYU_NM2 = ""         '   (VARCHAR, 60)
            POST_NO = ""            '      (VARCHAR, 8)
            ADR1 = ""               '   (VARCHAR, 100)
            ADR2 = ""               '   (VARCHAR, 100)
            TELNO = ""              '      (VARCHAR, 15)
            FAXNO = ""              '      (VARCHAR, 28)
            TEKI_CD = ""            '      (CHAR, 7)
            TEKI_NM1 = ""           '   (VARCHAR, 60)
            TEKI_NM2 = ""           '   (VARCHAR, 60)
            MEMO = ""               '      (VARCHAR, 100)
            CHECK_FL = 0            '     (SMALLINT)
            DEN_FL = 0              '   (SMALLINT)
            TRK_YMD = ""            '       (DATETIME)
            MNT_YMD = ""            '       (DATETIME)
            CHG_YMD = ""            '       (DATETIME)
            INPMAN = ""             '      (VARCHAR, 10)
            CNTER = -1              '     (SMALLINT)

            LOG_FL = CType(0, genmLogKbn)

            TIKU_NM = ""        '        (VARCHAR, 50)
            TOKSK_RM = ""       '       (VARCHAR, 20)
            TAN_RM = ""         '     (VARCHAR, 20)
            JIGYOU_RM = ""      '       (VARCHAR, 20)
        End Sub
    End Structure

    '   参照結果情報
    Public Structure gtypFK03JyuInfo
        Dim SelLst As List(Of gtypFK03Jyu)
        Dim IsSelected As Boolean
        ''' <summary>
        ''' In this module, only EndSansyo sets this to True, just before it closes the form.
        ''' Initialize resets it to False at the start of each ShowSansyo.
        ''' </summary>
        Dim LetFormClose As Boolean

        ''' <summary>
        ''' Gives SelLst a new list instead of clearing the old one, so a list returned by an
        ''' earlier ShowSansyo is not emptied by this call. The Clear after New has nothing to
        ''' remove.
        ''' </summary>
        Public Sub Initialize()
            SelLst = New List(Of gtypFK03Jyu)
            SelLst.Clear()
            IsSelected = False
            LetFormClose = False
        End Sub
    End Structure

End Module

' Provides the purchase slip lookup: a modal form for picking slips, plus routines that read slip
' headers from the current table and its log table into a flat structure. ShowSansyo creates the
' form once, keeps it in m_SansyoForm and reuses it on later calls. The form hands its result back
' through the shared m_SansyoInfo, which ShowSansyo resets before each display and reads
' afterwards. EndSansyo closes and releases the kept form. GetOneDenpyoWithLog and
' GetDenpyoLstWithLog both build their query with MakeSqlRead, run it on FK01.gcnnMain and copy
' each returned row with SetToStruct.
Option Strict On
Option Explicit On

''' <summary>
''' All members are shared module state, so at most one lookup form exists at a time and every
''' caller in the process sees the same m_SansyoForm and m_SansyoInfo.
''' </summary>
Public Module FK03Sir
#Region " 仕入伝票参照 構造体型定義 "
    ''' <summary>
    ''' 仕入伝票参照 検索情報
    ''' </summary>
    Public Structure gtypFK03SirInfo

        ''' <summary>
        ''' Rows chosen in the form. ShowSansyo hands this same list object to the caller rather
        ''' than a copy.
        ''' </summary>
        Public SelLst As List(Of gtypFK03Sir)
        ''' <summary>
        ''' Set to True by the form when the user confirms a choice. ShowSansyo treats any other
        ''' outcome as a cancel.
        ''' </summary>
        Public IsSelected As Boolean
        Public LetFormClose As Boolean  '内部処理でフォームを閉じるときTrue

        ''' <summary>
        ''' Allocates a fresh list instead of only clearing the old one. A list handed to an earlier
        ''' caller through PO_SelLst is therefore not emptied by the next lookup.
        ''' </summary>
        Public Sub Initialize()
            Me.SelLst = New List(Of gtypFK03Sir)
            Me.SelLst.Clear()
            Me.IsSelected = False
            Me.LetFormClose = False
        End Sub
    End Structure
#End Region

#Region " 仕入伝票参照 モジュール内定数 "
    ''' <summary>
    ''' Used as the caption of the error message box in ShowSansyo.
    ''' </summary>
    Private Const C_MODULE_NAME As String = "FK03Sir"
#End Region

#Region " 仕入伝票参照 モジュール内変数 "
    'フォーム
    Public m_SansyoForm As FRM_FK03_SIR

    'フォーム制御用共有変数
    Public m_SansyoInfo As gtypFK03SirInfo

#End Region

#Region " ShowSansyo(参照フォーム表示または再表示) "
    ''' <summary>
    ''' 仕入伝票参照フォーム表示または再表示
    ''' </summary>
    Public Function ShowSansyo(ByRef PI_OwnerForm As Form _
                                     , ByRef PO_SelLst As List(Of gtypFK03Sir) _
                                     , Optional ByVal PI_InitialCond_SirDenType As Integer = FK03Sir.genmFK03SirDenTypeBit.Any _
                                     , Optional ByVal PI_InitialCond_HaifuZumiJogai As Integer = 0 _
                                     , Optional ByVal PI_InitialCond_KeijoFl As genmFK03InitialCond_KeijoFl = genmFK03InitialCond_KeijoFl.Any _
                                     , Optional ByVal PI_CanMultiSelect As Boolean = False _
                                     , Optional ByVal PI_CanUseDenpyoHyouji As Boolean = False _
                                     , Optional ByVal PI_InitialCond_LogData As genmFK03SirInitialCond_LogData = genmFK03SirInitialCond_LogData.OutOfUse _
                                     ) As Integer
        ' Stays empty unless an exception is caught. The Finally block only shows a message box
        ' when it is non-empty.
        Dim strErrMsg As String = ""
        ' -255 marks failure. It survives when the constructor aborts or an exception occurs, and
        ' the Finally block uses any negative value to dispose the form. The other possible
        ' results are 0 (selected) and 100 (cancelled).
        Dim intRtn As Integer = -255
        Try
            ' The caller's list is cleared first, so on cancel or error it comes back empty. A
            ' Nothing list throws here and ends up as a -255 return with a message.
            strErrMsg = ""

            'OUTパラメーター初期化
            PO_SelLst.Clear()

            '共有変数初期化
            m_SansyoInfo.Initialize()

            ' The initial conditions are only applied when the form is first created. On later
            ' calls the kept form is shown again as it is, and the new optional arguments have no
            ' effect until EndSansyo or an error has released it.
            If m_SansyoForm Is Nothing Then
                Dim typSansyoInitialCond As FK03Sir.gtypFK03SirInitialCond
                typSansyoInitialCond.Default_SirDenType = PI_InitialCond_SirDenType
                typSansyoInitialCond.Default_HaifuZumiJogai = PI_InitialCond_HaifuZumiJogai
                typSansyoInitialCond.Default_KeijoFl = PI_InitialCond_KeijoFl
                typSansyoInitialCond.CanMultiSelect = PI_CanMultiSelect
                typSansyoInitialCond.CanUseDenpyoHyouji = PI_CanUseDenpyoHyouji
                typSansyoInitialCond.Default_LogData = PI_InitialCond_LogData
                ' The constructor receives all initial conditions in one structure. It signals a
                ' failed start by leaving DialogResult at Abort.
                m_SansyoForm = New FRM_FK03_SIR(typSansyoInitialCond)
                ' Leaving the Try with intRtn still -255 makes the Finally block dispose the
                ' half-built form and clear m_SansyoForm.
                If m_SansyoForm.DialogResult = DialogResult.Abort Then Exit Try
            End If

            '仕入伝票参照フォーム表示
            m_SansyoForm.ShowDialog(PI_OwnerForm)

            '正常終了かどうかは m_SansyoInfo.IsSelected で返却する
            If m_SansyoInfo.IsSelected Then     '正常終了 
                '仕入伝票参照 選択データを戻す
                PO_SelLst = m_SansyoInfo.SelLst
                ' Success is decided only by IsSelected, which the form sets, not by the dialog's
                ' own DialogResult.
                intRtn = 0
            Else
                ' A closed form without a selection is reported as 100, distinct from the negative
                ' error code. The form is kept for reuse in this case.
                intRtn = 100              'キャンセル
            End If

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is the current method, so the message ends with this
            ' module's type name and "ShowSansyo" after the exception text.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & ControlChars.CrLf & ControlChars.CrLf & sf.GetMethod.ReflectedType.ToString & ControlChars.CrLf & sf.GetMethod.Name

        Finally
            'エラーならフォームをアンロードする
            If intRtn < 0 Then
                ' Dispose sits in its own Try because m_SansyoForm can still be Nothing here, for
                ' example when PO_SelLst was Nothing. Any exception from it is discarded.
                Try
                    m_SansyoForm.Dispose()
                    m_SansyoForm = Nothing
                Catch ex2 As Exception
                End Try
            End If

            'メッセージの表示
            If strErrMsg <> "" Then
                ' The error is reported to the user here and the caller only receives -255, with
                ' no message text.
                MessageBox.Show(strErrMsg, C_MODULE_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
        Return intRtn
    End Function

#End Region

#Region " EndSansyo(仕入伝票参照 終了処理) "
    ''' <summary>
    ''' 仕入伝票参照終了処理
    ''' </summary>
    Public Sub EndSansyo()
        ' Any exception during closing is swallowed, so this routine never fails toward its
        ' caller.
        Try
            ''終了処理
            If Not (m_SansyoForm Is Nothing) Then

                'フォームアンロードさせる
                m_SansyoInfo.LetFormClose = True
                ' The flag is set before Close because Close raises the form's closing events
                ' synchronously, and they must already see LetFormClose as True. Clearing
                ' m_SansyoForm afterwards makes the next ShowSansyo build a new form with fresh
                ' initial conditions.
                m_SansyoForm.Close()
                '仕入伝票参照 画面破棄
                m_SansyoForm = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " 仕入伝票を１件読む メイン(下位から呼び出し） "
    ''' <summary>仕入伝票を１件読む（ログ付）</summary>
    ''' <param name="PI_DataNo">入力！データ№</param>
    ''' <param name="PO_Struct">出力！読み込んだ仕入伝票データ</param>
    ''' <param name="PO_ErrMsg">出力！エラーメッセージ</param>
    Public Function GetOneDenpyoWithLog(ByVal PI_DataNo As Integer, ByRef PO_Struct As FK03Sir.gtypFK03Sir, ByRef PO_ErrMsg As String) As Integer

        ' Results: 0 when a row was copied, 15 when ExecuteAdapter reports Com01Err.Inv (with
        ' PO_ErrMsg left empty), and -255 with a message for any other failure or exception.
        Dim intRtn As Integer = -255
        Dim stat As Com01Def.Com01Err

        Dim strSql As String
        Dim dsRead As DataSet = Nothing

        Try
            PO_ErrMsg = ""

            ' Passing 0 as the slip number restricts the query to the data number alone.
            strSql = MakeSqlRead(PI_DataNo, 0)

            dsRead = New DataSet
            stat = FK01.gcnnMain.ExecuteAdapter(strSql, dsRead, "")
            ' Any non-zero status counts as a failure. Only Inv gets its own code, so callers can
            ' tell it apart from other read errors.
            If stat <> 0 Then
                If stat = Com01Def.Com01Err.Inv Then
                    intRtn = 15
                Else
                    PO_ErrMsg = "仕入データ、仕入履歴データの読み込みに失敗しました。"
                End If
                Exit Try
            End If

            '該当データが読めた
            SetToStruct(PI_dr:=dsRead.Tables(0).Rows(0), PO_Struct:=PO_Struct)

            ' Only the first row of the result is copied. Because MakeSqlRead sorts by DEN_YMD,
            ' DATA_NO and MNT_YMD all descending, that is the row with the latest slip date and,
            ' among equal ones, the latest maintenance time, whether it comes from the current or
            ' the log table. An empty result makes Rows(0) throw, which ends as -255 with the
            ' exception text in PO_ErrMsg.
            intRtn = 0

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf & ControlChars.CrLf & sf.GetMethod.ReflectedType.ToString & ControlChars.CrLf & sf.GetMethod.Name

        Finally
            ' The DataSet is disposed on every path, including the early Exit Try on a failed
            ' read.
            Try
                If dsRead IsNot Nothing Then
                    dsRead.Dispose()
                    dsRead = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

        Return intRtn
    End Function
#End Region

#Region " 仕入伝票を指定伝票№で読む メイン(下位から呼び出し） "
    ''' <summary>指定伝票№の仕入伝票をリストに読む（ログ付）</summary>
    ''' <param name="PO_DataList">出力！読み込んだ仕入伝票データ</param>
    ''' <param name="PO_ErrMsg">出力！エラーメッセージ</param>
    Public Function GetDenpyoLstWithLog(ByVal PI_DenNo As Integer, ByRef PO_DataList As List(Of FK03Sir.gtypFK03Sir), ByRef PO_ErrMsg As String) As Integer

        ' Return codes match GetOneDenpyoWithLog: 0 on success, even with zero rows, 15 for
        ' Com01Err.Inv, and -255 otherwise.
        Dim intRtn As Integer = -255
        Dim stat As Com01Def.Com01Err

        Dim strSql As String
        Dim dsRead As DataSet = Nothing
        ' One structure is reused for every row. Structures are value types, so each Add stores
        ' its own copy and later rows do not overwrite earlier entries.
        Dim typDataOne As gtypFK03Sir = New FK03Sir.gtypFK03Sir

        Try
            PO_ErrMsg = ""

            ' The list must be created by the caller. A Nothing list is reported through PO_ErrMsg
            ' with -255 instead of being replaced.
            If PO_DataList Is Nothing Then
                PO_ErrMsg = "仕入データを設定するリストがNothingです"
                Exit Try
            End If

            ' Cleared before the read, so a failed read leaves the list empty rather than holding
            ' results of an earlier call.
            PO_DataList.Clear()

            ' Passing 0 as the data number selects every current and log row that carries this
            ' slip number.
            strSql = MakeSqlRead(0, PI_DenNo)

            dsRead = New DataSet
            stat = FK01.gcnnMain.ExecuteAdapter(strSql, dsRead, "")
            If stat <> 0 Then
                If stat = Com01Def.Com01Err.Inv Then
                    intRtn = 15
                Else
                    PO_ErrMsg = "仕入データ、仕入履歴データの読み込みに失敗しました。"
                End If
                Exit Try
            End If

            '該当データが読めた
            With dsRead.Tables(0)
                ' Rows are appended in query order, newest slip date first, so one slip number can
                ' yield its current row followed by its log rows.
                For intCnt As Integer = 0 To .Rows.Count - 1
                    ' SetToStruct re-initialises the structure each time, so no field from the
                    ' previous row carries over.
                    SetToStruct(PI_dr:=.Rows(intCnt), PO_Struct:=typDataOne)
                    PO_DataList.Add(typDataOne)
                Next
            End With

            intRtn = 0

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf & ControlChars.CrLf & sf.GetMethod.ReflectedType.ToString & ControlChars.CrLf & sf.GetMethod.Name

        Finally
            Try
                If dsRead IsNot Nothing Then
                    dsRead.Dispose()
                    dsRead = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

        Return intRtn
    End Function
#End Region

#Region " 読み込みのためのSQL文を作る "
    ''' <summary>仕入伝票を読むためのSQL文を作る</summary>
    ''' <param name="PI_DataNo">データNo</param>
    ''' <param name="PI_DenNo">伝票番号</param>
    ''' <remarks>データ№と伝票番号は、どちらかが０以外、両方が０以外の指定も可。ログデータも抽出される</remarks>
    Private Function MakeSqlRead(ByVal PI_DataNo As Integer, ByVal PI_DenNo As Integer) As String
        ' Both halves of the UNION ALL must list the same columns in the same order and with
        ' compatible types. A column added to one SELECT has to be added at the same position in
        ' the other and read in SetToStruct.
        Dim sbSql As New System.Text.StringBuilder

        '実際の読み込みのためのSQL文を作る
        sbSql.Length = 0
        ' The outer SELECT wraps the union as derived table SHA only so that one ORDER BY can sort
        ' current and log rows together.
        sbSql.AppendLine("SELECT ")
        sbSql.AppendLine(" SHA.* ")
        sbSql.AppendLine("FROM ")
        sbSql.AppendLine(" (")
        '当日データ
        sbSql.AppendLine("(")
        ' First half: rows from the current header table D31_SIR_HD.
        sbSql.AppendLine("SELECT ")
        sbSql.AppendLine(" SH.KAISYA_CD, ")
        sbSql.AppendLine(" SH.DATA_NO, ")
        sbSql.AppendLine(" SH.SETL_YMD, ")
        sbSql.AppendLine(" SH.MON_SIMYMD, ")
        sbSql.AppendLine(" SH.DEN_YMD, ")
        sbSql.AppendLine(" SH.HAIT_YMD, ")
        sbSql.AppendLine(" SH.TIKU_CD, ")
        sbSql.AppendLine(" SH.DEN_NO, ")
        sbSql.AppendLine(" SH.SIHSK_CD, ")
        sbSql.AppendLine(" SH.SIRSK_CD, ")
        sbSql.AppendLine(" SH.SIRSK_NM1, ")
        sbSql.AppendLine(" SH.SIRSK_NM2, ")
        sbSql.AppendLine(" SH.GOTANTOU, ")
        sbSql.AppendLine(" SH.GENKAKE_FL, ")
        sbSql.AppendLine(" SH.TAX_PROC_FL, ")
        sbSql.AppendLine(" SH.JDATA_NO, ")
        sbSql.AppendLine(" SH.JYU_NO, ")
        sbSql.AppendLine(" SH.HDATA_NO, ")
        sbSql.AppendLine(" SH.HTU_NO, ")
        sbSql.AppendLine(" SH.TAN_CD, ")
        sbSql.AppendLine(" SH.BUKA_CD, ")
        sbSql.AppendLine(" SH.JIGYOU_CD, ")
        sbSql.AppendLine(" SH.PROJ_CD, ")
        sbSql.AppendLine(" SH.KENMEI, ")
        sbSql.AppendLine(" SH.CHOKUSO_CD, ")
        sbSql.AppendLine(" SH.CHOKUSO_NM1, ")
        sbSql.AppendLine(" SH.CHOKUSO_NM2, ")
        sbSql.AppendLine(" SH.POST_NO, ")
        sbSql.AppendLine(" SH.ADR1, ")
        sbSql.AppendLine(" SH.ADR2, ")
        sbSql.AppendLine(" SH.ADR3, ")
        sbSql.AppendLine(" SH.ADR4, ")
        sbSql.AppendLine(" SH.TELNO, ")
        sbSql.AppendLine(" SH.FAXNO, ")
        sbSql.AppendLine(" SH.SIME_YMD, ")
        sbSql.AppendLine(" SH.KEIJO_FL, ")
        sbSql.AppendLine(" SH.TEKI_CD, ")
        sbSql.AppendLine(" SH.TEKI_NM1, ")
        sbSql.AppendLine(" SH.TEKI_NM2, ")
        sbSql.AppendLine(" SH.SIR_DEN_TYPE_FL, ")
        sbSql.AppendLine(" SH.SIR_DATA_NO, ")
        sbSql.AppendLine(" SH.SIR_DEN_NO, ")
        sbSql.AppendLine(" SH.HAIFU_SUMI_FL, ")
        sbSql.AppendLine(" SH.MEMO, ")
        sbSql.AppendLine(" SH.CHECK_FL, ")
        sbSql.AppendLine(" SH.DEN_FL, ")
        sbSql.AppendLine(" SH.TENSO_FL, ")
        sbSql.AppendLine(" SH.SIH_FL, ")
        sbSql.AppendLine(" SH.TRK_YMD, ")
        sbSql.AppendLine(" SH.MNT_YMD, ")
        sbSql.AppendLine(" SH.CHG_YMD, ")
        sbSql.AppendLine(" SH.INPMAN, ")
        sbSql.AppendLine(" SH.CNTER, ")
        ' Current rows carry a constant LOG_FL of 0, matching the value Initialize gives LOG_FL,
        ' so callers can tell them from log rows.
        sbSql.AppendLine(" 0 AS LOG_FL, ")
        ' LEFT JOINs keep a slip even when its master row is missing. ISNULL then turns the
        ' missing name into an empty string instead of NULL.
        sbSql.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ")
        sbSql.AppendLine(" ISNULL(SR.SIRSK_RM, '') AS SIRSK_RM, ")
        sbSql.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
        sbSql.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM ")
        sbSql.AppendLine("FROM ")
        sbSql.AppendLine(" D31_SIR_HD AS SH ")
        sbSql.AppendLine(" LEFT JOIN M27_TIKU AS TI ON ")
        sbSql.AppendLine("  (SH.KAISYA_CD = TI.KAISYA_CD AND ")
        sbSql.AppendLine("   SH.TIKU_CD = TI.TIKU_CD) ")
        sbSql.AppendLine(" LEFT JOIN M42_SIRSK AS SR ON ")
        sbSql.AppendLine("  (SH.KAISYA_CD = SR.KAISYA_CD AND ")
        sbSql.AppendLine("   SH.SIRSK_CD = SR.SIRSK_CD) ")
        sbSql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ")
        sbSql.AppendLine("  (SH.KAISYA_CD = TN.KAISYA_CD AND ")
        sbSql.AppendLine("   SH.TAN_CD = TN.TAN_CD) ")
        sbSql.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ")
        sbSql.AppendLine("  (SH.KAISYA_CD = JG.KAISYA_CD AND ")
        sbSql.AppendLine("   SH.JIGYOU_CD = JG.JIGYOU_CD) ")
        sbSql.AppendLine("WHERE ")
        ' Each non-zero key adds one condition ending in AND, and the company condition always
        ' closes the clause. With PI_DataNo 0 and PI_DenNo 123 the clause reads "SH.DEN_NO = 123
        ' AND SH.KAISYA_CD = '…'". With both keys 0 only the company filter remains and every slip
        ' of the company is returned.
        If PI_DataNo <> 0 Then sbSql.AppendLine(" SH.DATA_NO = " & PI_DataNo & " AND ")
        If PI_DenNo <> 0 Then sbSql.AppendLine(" SH.DEN_NO = " & PI_DenNo & " AND ")
        ' Single quotes in the company code are doubled so the value stays inside the SQL string
        ' literal. The numeric keys above are concatenated directly since they are Integers.
        sbSql.AppendLine(" SH.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")
        sbSql.AppendLine(")")
        ' UNION ALL keeps duplicates, so a slip present in both tables appears once per source
        ' row.
        sbSql.AppendLine(" UNION ALL ")
        '前日以前データ
        sbSql.AppendLine("(")
        ' Second half: rows from the log table DR31_SIR_HD_LOG, with the same key conditions as
        ' the first half.
        sbSql.AppendLine("SELECT ")
        sbSql.AppendLine(" SHL.KAISYA_CD, ")
        sbSql.AppendLine(" SHL.DATA_NO, ")
        sbSql.AppendLine(" SHL.SETL_YMD, ")
        sbSql.AppendLine(" SHL.MON_SIMYMD, ")
        sbSql.AppendLine(" SHL.DEN_YMD, ")
        sbSql.AppendLine(" SHL.HAIT_YMD, ")
        sbSql.AppendLine(" SHL.TIKU_CD, ")
        sbSql.AppendLine(" SHL.DEN_NO, ")
        sbSql.AppendLine(" SHL.SIHSK_CD, ")
        sbSql.AppendLine(" SHL.SIRSK_CD, ")
        sbSql.AppendLine(" SHL.SIRSK_NM1, ")
        sbSql.AppendLine(" SHL.SIRSK_NM2, ")
        sbSql.AppendLine(" SHL.GOTANTOU, ")
        sbSql.AppendLine(" SHL.GENKAKE_FL, ")
        sbSql.AppendLine(" SHL.TAX_PROC_FL, ")
        sbSql.AppendLine(" SHL.JDATA_NO, ")
        sbSql.AppendLine(" SHL.JYU_NO, ")
        sbSql.AppendLine(" SHL.HDATA_NO, ")
        sbSql.AppendLine(" SHL.HTU_NO, ")
        sbSql.AppendLine(" SHL.TAN_CD, ")
        sbSql.AppendLine(" SHL.BUKA_CD, ")
        sbSql.AppendLine(" SHL.JIGYOU_CD, ")
        sbSql.AppendLine(" SHL.PROJ_CD, ")
        sbSql.AppendLine(" SHL.KENMEI, ")
        sbSql.AppendLine(" SHL.CHOKUSO_CD, ")
        sbSql.AppendLine(" SHL.CHOKUSO_NM1, ")
        sbSql.AppendLine(" SHL.CHOKUSO_NM2, ")
        sbSql.AppendLine(" SHL.POST_NO, ")
        sbSql.AppendLine(" SHL.ADR1, ")
        sbSql.AppendLine(" SHL.ADR2, ")
        sbSql.AppendLine(" SHL.ADR3, ")
        sbSql.AppendLine(" SHL.ADR4, ")
        sbSql.AppendLine(" SHL.TELNO, ")
        sbSql.AppendLine(" SHL.FAXNO, ")
        sbSql.AppendLine(" SHL.SIME_YMD, ")
        sbSql.AppendLine(" SHL.KEIJO_FL, ")
        sbSql.AppendLine(" SHL.TEKI_CD, ")
        sbSql.AppendLine(" SHL.TEKI_NM1, ")
        sbSql.AppendLine(" SHL.TEKI_NM2, ")
        sbSql.AppendLine(" SHL.SIR_DEN_TYPE_FL, ")
        sbSql.AppendLine(" SHL.SIR_DATA_NO, ")
        sbSql.AppendLine(" SHL.SIR_DEN_NO, ")
        sbSql.AppendLine(" SHL.HAIFU_SUMI_FL, ")
        sbSql.AppendLine(" SHL.MEMO, ")
        sbSql.AppendLine(" SHL.CHECK_FL, ")
        sbSql.AppendLine(" SHL.DEN_FL, ")
        sbSql.AppendLine(" SHL.TENSO_FL, ")
        sbSql.AppendLine(" SHL.SIH_FL, ")
        sbSql.AppendLine(" SHL.TRK_YMD, ")
        sbSql.AppendLine(" SHL.MNT_YMD, ")
        sbSql.AppendLine(" SHL.CHG_YMD, ")
        sbSql.AppendLine(" SHL.INPMAN, ")
        sbSql.AppendLine(" SHL.CNTER, ")
        ' Log rows pass their stored LOG_FL through, which the condition below fixes at 4.
        sbSql.AppendLine(" SHL.LOG_FL, ")
        sbSql.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ")
        sbSql.AppendLine(" ISNULL(SR.SIRSK_RM, '') AS SIRSK_RM, ")
        sbSql.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
        sbSql.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM ")
        sbSql.AppendLine("FROM ")
        sbSql.AppendLine(" DR31_SIR_HD_LOG AS SHL ")
        sbSql.AppendLine(" LEFT JOIN M27_TIKU AS TI ON ")
        sbSql.AppendLine("  (SHL.KAISYA_CD = TI.KAISYA_CD AND ")
        sbSql.AppendLine("   SHL.TIKU_CD = TI.TIKU_CD) ")
        sbSql.AppendLine(" LEFT JOIN M42_SIRSK AS SR ON ")
        sbSql.AppendLine("  (SHL.KAISYA_CD = SR.KAISYA_CD AND ")
        sbSql.AppendLine("   SHL.SIRSK_CD = SR.SIRSK_CD) ")
        sbSql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ")
        sbSql.AppendLine("  (SHL.KAISYA_CD = TN.KAISYA_CD AND ")
        sbSql.AppendLine("   SHL.TAN_CD = TN.TAN_CD) ")
        sbSql.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ")
        sbSql.AppendLine("  (SHL.KAISYA_CD = JG.KAISYA_CD AND ")
        sbSql.AppendLine("   SHL.JIGYOU_CD = JG.JIGYOU_CD) ")
        sbSql.AppendLine("WHERE ")
        If PI_DataNo <> 0 Then sbSql.AppendLine(" SHL.DATA_NO = " & PI_DataNo & " AND ")
        If PI_DenNo <> 0 Then sbSql.AppendLine(" SHL.DEN_NO = " & PI_DenNo & " AND ")
        ' Only log rows whose LOG_FL is 4 are included. Rows with any other value in the log table
        ' never reach the result.
        sbSql.AppendLine(" SHL.LOG_FL = " & 4 & " AND ")
        sbSql.AppendLine(" SHL.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")
        sbSql.AppendLine(")")
        ' The alias SHA is what the outer SELECT and ORDER BY refer to.
        sbSql.AppendLine(" ) AS SHA ")
        sbSql.AppendLine("ORDER BY ")
        ' DEN_YMD DESC puts the latest slip date first. DATA_NO DESC and MNT_YMD DESC break ties,
        ' so for one data number the most recently maintained version comes first.
        ' GetOneDenpyoWithLog relies on this order.
        sbSql.AppendLine(" SHA.DEN_YMD DESC, SHA.DATA_NO DESC, SHA.MNT_YMD DESC ")

        Return sbSql.ToString
    End Function
#End Region

#Region " 読み込んだデータを構造体に移す "
    ''' <summary>
    ''' フィールドに格納されている値を構造体に読み込み
    ''' </summary>
    ''' <param name="PI_dr">入力！仕入伝票ヘッダーデータ</param>
    ''' <param name="PO_Struct">出力！仕入伝票構造体</param>
    Public Sub SetToStruct(ByRef PI_dr As DataRow, ByRef PO_Struct As FK03Sir.gtypFK03Sir)

        'まず一括初期化
        PO_Struct.Initialize()

        '次に読み込み
        PO_Struct.KAISYA_CD = PI_dr.Item("KAISYA_CD").ToString.Trim
        ' CInt throws on a NULL column, unlike the string fields, where ToString of DBNull gives
        ' an empty string. Callers catch such exceptions and report them as read errors.
        PO_Struct.DATA_NO = CInt(PI_dr.Item("DATA_NO"))
        PO_Struct.SETL_YMD = PI_dr.Item("SETL_YMD").ToString.Trim
        PO_Struct.MON_SIMYMD = PI_dr.Item("MON_SIMYMD").ToString.Trim
        PO_Struct.DEN_YMD = PI_dr.Item("DEN_YMD").ToString.Trim
        PO_Struct.HAIT_YMD = PI_dr.Item("HAIT_YMD").ToString.Trim
        PO_Struct.TIKU_CD = PI_dr.Item("TIKU_CD").ToString.Trim
        PO_Struct.DEN_NO = CInt(PI_dr.Item("DEN_NO"))
        PO_Struct.SIHSK_CD = PI_dr.Item("SIHSK_CD").ToString.Trim
        PO_Struct.SIRSK_CD = PI_dr.Item("SIRSK_CD").ToString.Trim
        PO_Struct.SIRSK_NM1 = PI_dr.Item("SIRSK_NM1").ToString.Trim
        PO_Struct.SIRSK_NM2 = PI_dr.Item("SIRSK_NM2").ToString.Trim
        PO_Struct.GOTANTOU = PI_dr.Item("GOTANTOU").ToString.Trim
        ' Flag columns are read as integers and cast to their enums without a range check, so an
        ' undefined stored value is kept as is.
        PO_Struct.GENKAKE_FL = CType(CInt(PI_dr.Item("GENKAKE_FL")), FKDef.genmGenKakeFl)
        PO_Struct.TAX_PROC_FL = CType(CInt(PI_dr.Item("TAX_PROC_FL")), FKDef.genmTaxProcFl)
        PO_Struct.JDATA_NO = CInt(PI_dr.Item("JDATA_NO"))
        PO_Struct.JYU_NO = PI_dr.Item("JYU_NO").ToString.Trim
        PO_Struct.HDATA_NO = CInt(PI_dr.Item("HDATA_NO"))
        PO_Struct.HTU_NO = PI_dr.Item("HTU_NO").ToString.Trim
        PO_Struct.TAN_CD = PI_dr.Item("TAN_CD").ToString.Trim
        PO_Struct.BUKA_CD = PI_dr.Item("BUKA_CD").ToString.Trim
        PO_Struct.JIGYOU_CD = PI_dr.Item("JIGYOU_CD").ToString.Trim
        PO_Struct.PROJ_CD = PI_dr.Item("PROJ_CD").ToString.Trim
        PO_Struct.KENMEI = PI_dr.Item("KENMEI").ToString.Trim
        PO_Struct.CHOKUSO_CD = PI_dr.Item("CHOKUSO_CD").ToString.Trim
        PO_Struct.CHOKUSO_NM1 = PI_dr.Item("CHOKUSO_NM1").ToString.Trim
        PO_Struct.CHOKUSO_NM2 = PI_dr.Item("CHOKUSO_NM2").ToString.Trim
        PO_Struct.POST_NO = PI_dr.Item("POST_NO").ToString.Trim
        PO_Struct.ADR1 = PI_dr.Item("ADR1").ToString.Trim
        PO_Struct.ADR2 = PI_dr.Item("ADR2").ToString.Trim
        PO_Struct.ADR3 = PI_dr.Item("ADR3").ToString.Trim
        PO_Struct.ADR4 = PI_dr.Item("ADR4").ToString.Trim
        PO_Struct.TELNO = PI_dr.Item("TELNO").ToString.Trim
        PO_Struct.FAXNO = PI_dr.Item("FAXNO").ToString.Trim
        PO_Struct.SIME_YMD = PI_dr.Item("SIME_YMD").ToString.Trim
        PO_Struct.KEIJO_FL = CType(CInt(PI_dr.Item("KEIJO_FL")), FKDef.genmKeijoFl)
        PO_Struct.TEKI_CD = PI_dr.Item("TEKI_CD").ToString.Trim
        PO_Struct.TEKI_NM1 = PI_dr.Item("TEKI_NM1").ToString.Trim
        PO_Struct.TEKI_NM2 = PI_dr.Item("TEKI_NM2").ToString.Trim
        PO_Struct.SIR_DEN_TYPE_FL = CType(CInt(PI_dr.Item("SIR_DEN_TYPE_FL")), FKDef.genmSirDenTypeFl)
        PO_Struct.SIR_DATA_NO = CInt(PI_dr.Item("SIR_DATA_NO"))
        PO_Struct.SIR_DEN_NO = CInt(PI_dr.Item("SIR_DEN_NO"))
        PO_Struct.HAIFU_SUMI_FL = CInt(PI_dr.Item("HAIFU_SUMI_FL"))
        PO_Struct.MEMO = PI_dr.Item("MEMO").ToString.Trim
        PO_Struct.CHECK_FL = CInt(PI_dr.Item("CHECK_FL"))
        PO_Struct.DEN_FL = CInt(PI_dr.Item("DEN_FL"))
        PO_Struct.TENSO_FL = CType(CInt(PI_dr.Item("TENSO_FL")), FKDef.genmTensoFl)
        PO_Struct.SIH_FL = CInt(PI_dr.Item("SIH_FL"))
        ' Timestamps are stored as text in a fixed "yyyy/MM/dd HH:mm:ss" form. The invariant
        ' culture keeps the separators independent of the machine's regional settings.
        PO_Struct.TRK_YMD = CDate(PI_dr.Item("TRK_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        PO_Struct.MNT_YMD = CDate(PI_dr.Item("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        PO_Struct.CHG_YMD = CDate(PI_dr.Item("CHG_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        PO_Struct.INPMAN = PI_dr.Item("INPMAN").ToString.Trim
        PO_Struct.CNTER = CInt(PI_dr.Item("CNTER"))
        ' This is 0 for rows from the current table and 4 for rows from the log table, as set by
        ' MakeSqlRead.
        PO_Struct.LOG_FL = CType(CInt(PI_dr.Item("LOG_FL")), FKDef.genmLogKbn)
        PO_Struct.TIKU_NM = PI_dr.Item("TIKU_NM").ToString.Trim
        PO_Struct.SIRSK_RM = PI_dr.Item("SIRSK_RM").ToString.Trim
        PO_Struct.TAN_RM = PI_dr.Item("TAN_RM").ToString.Trim
        PO_Struct.JIGYOU_RM = PI_dr.Item("JIGYOU_RM").ToString.Trim
    End Sub
#End Region

#Region " 仕入伝票参照 構造体型定義 "
    ''' <summary>
    ''' 仕入伝票参照 イニシャルコンディション
    ''' </summary>
    Public Structure gtypFK03SirInitialCond
        ''' <summary>
        ''' Bit combination of genmFK03SirDenTypeBit. The default Any (3) selects both slip types.
        ''' </summary>
        Public Default_SirDenType As Integer
        ''' <summary>
        ''' Bit combination of genmFK03HaifuZumiJogaiBit. The default 0 sets no bit.
        ''' </summary>
        Public Default_HaifuZumiJogai As Integer
        ''' <summary>
        ''' Mi or Sumi restricts the initial search, and Any (-1) leaves it open.
        ''' </summary>
        Public Default_KeijoFl As genmFK03InitialCond_KeijoFl
        ''' <summary>
        ''' When False the form is expected to return at most one row in SelLst.
        ''' </summary>
        Public CanMultiSelect As Boolean
        Public CanUseDenpyoHyouji As Boolean
        ''' <summary>
        ''' OutOfUse (0) is the default chosen by ShowSansyo.
        ''' </summary>
        Public Default_LogData As FK03Sir.genmFK03SirInitialCond_LogData
    End Structure

    ''' <summary>
    ''' 仕入伝票参照 表示項目後利用用 構造体
    ''' </summary>
    Public Structure gtypFK03Sir
        Public KAISYA_CD As String
        Public DATA_NO As Integer
        Public SETL_YMD As String
        Public MON_SIMYMD As String
        Public DEN_YMD As String
        Public HAIT_YMD As String
        Public TIKU_CD As String
        Public DEN_NO As Integer
        Public SIHSK_CD As String
        Public SIRSK_CD As String
        Public SIRSK_NM1 As String
        Public SIRSK_NM2 As String
        Public GOTANTOU As String
        Public GENKAKE_FL As FKDef.genmGenKakeFl
        Public TAX_PROC_FL As FKDef.genmTaxProcFl
        Public JDATA_NO As Integer
        Public JYU_NO As String
        Public HDATA_NO As Integer
        Public HTU_NO As String
        Public TAN_CD As String
        Public BUKA_CD As String
        Public JIGYOU_CD As String
        Public PROJ_CD As String
        Public KENMEI As String
        Public CHOKUSO_CD As String
        Public CHOKUSO_NM1 As String
        Public CHOKUSO_NM2 As String
        Public POST_NO As String
        Public ADR1 As String
        Public ADR2 As String
        Public ADR3 As String
        Public ADR4 As String
        Public TELNO As String
        Public FAXNO As String
        Public SIME_YMD As String
        Public KEIJO_FL As FKDef.genmKeijoFl
        Public TEKI_CD As String
        Public TEKI_NM1 As String
        Public TEKI_NM2 As String
        Public SIR_DEN_TYPE_FL As FKDef.genmSirDenTypeFl
        Public SIR_DATA_NO As Integer
        Public SIR_DEN_NO As Integer
        Public HAIFU_SUMI_FL As Integer
        Public MEMO As String
        Public CHECK_FL As Integer
        Public DEN_FL As Integer
        Public TENSO_FL As FKDef.genmTensoFl
        Public SIH_FL As Integer
        Public TRK_YMD As String
        Public MNT_YMD As String
        Public CHG_YMD As String
        Public INPMAN As String
        Public CNTER As Integer
        Public LOG_FL As FKDef.genmLogKbn
        Public TIKU_NM As String
        Public SIRSK_RM As String
        Public TAN_RM As String
        Public JIGYOU_RM As String

        ''' <summary>
        ''' SetToStruct calls this before every row so that all fields start from known values.
        ''' Strings become empty and numbers 0, with the exceptions noted below.
        ''' </summary>
        Public Sub Initialize()
            Me.KAISYA_CD = ""
            Me.DATA_NO = 0
            Me.SETL_YMD = ""
            Me.MON_SIMYMD = ""
            Me.DEN_YMD = ""
            Me.HAIT_YMD = ""
            Me.TIKU_CD = ""
            Me.DEN_NO = 0
            Me.SIHSK_CD = ""
            Me.SIRSK_CD = ""
            Me.SIRSK_NM1 = ""
            Me.SIRSK_NM2 = ""
            Me.GOTANTOU = ""
            ' Enum fields start at a named member instead of a raw 0.
            Me.GENKAKE_FL = FKDef.genmGenKakeFl.Kake
            Me.TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto
            Me.JDATA_NO = 0
            Me.JYU_NO = ""
            Me.HDATA_NO = 0
            Me.HTU_NO = ""
            Me.TAN_CD = ""
            Me.BUKA_CD = ""
            Me.JIGYOU_CD = ""
            Me.PROJ_CD = ""
            Me.KENMEI = ""
            Me.CHOKUSO_CD = ""
            Me.CHOKUSO_NM1 = ""
            Me.CHOKUSO_NM2 = ""
            Me.POST_NO = ""
            Me.ADR1 = ""
            Me.ADR2 = ""
            Me.ADR3 = ""
            Me.ADR4 = ""
            Me.TELNO = ""
            Me.FAXNO = ""
            Me.SIME_YMD = ""
            Me.KEIJO_FL = FKDef.genmKeijoFl.Mi
            Me.TEKI_CD = ""
            Me.TEKI_NM1 = ""
            Me.TEKI_NM2 = ""
            Me.SIR_DEN_TYPE_FL = FKDef.genmSirDenTypeFl.Normal
            Me.SIR_DATA_NO = 0
            Me.SIR_DEN_NO = 0
            Me.HAIFU_SUMI_FL = 0
            Me.MEMO = ""
            Me.MEMO = ""
            Me.CHECK_FL = 0
            Me.DEN_FL = 0
            Me.TENSO_FL = FKDef.genmTensoFl.Mi
            Me.SIH_FL = 0
            Me.TRK_YMD = ""
            Me.MNT_YMD = ""
            Me.CHG_YMD = ""
            Me.INPMAN = ""
            ' CNTER starts at -1, not 0, so a structure that was never filled from a row can be
            ' told apart from one read with a counter of 0.
            Me.CNTER = -1
            ' 0 is the same value MakeSqlRead gives rows from the current table.
            Me.LOG_FL = CType(0, FKDef.genmLogKbn)
            Me.TIKU_NM = ""
            Me.SIRSK_RM = ""
            Me.TAN_RM = ""
            Me.JIGYOU_RM = ""
        End Sub
    End Structure
#End Region

#Region " 仕入伝票参照 enumイニシャルコンディション設定項目一覧 "
    ''' <summary>
    ''' Any is -1 rather than a combination of bits, so this is a plain choice among three values
    ''' and not a bit field.
    ''' </summary>
    Public Enum genmFK03InitialCond_KeijoFl As Integer
        Mi = 0
        Sumi = 1
        Any = -1
    End Enum

    ''' <summary>
    ''' Plain three-way choice passed through to the form.
    ''' </summary>
    Public Enum genmFK03SirInitialCond_LogData As Integer
        OutOfUse = 0
        Include = 1
        Declude = 2
    End Enum
#End Region

#Region " 仕入伝票参照 制御用enum(ビットフィールド） "
    ''' <summary>
    ''' Normal and ImportCost are separate bits, so both can be set together.
    ''' </summary>
    Public Enum genmFK03SirDenTypeBit As Integer
        Normal = 1
        ImportCost = 2
        ''' <summary>
        ''' Any is 1 Or 2 = 3, meaning both slip types selected.
        ''' </summary>
        Any = Normal Or ImportCost
        ''' <summary>
        ''' Lock is &amp;H80 = 128, clear of the type bits. Combining it gives, for example, Normal
        ''' Or Lock = 129, and masking with Any recovers the type part 1.
        ''' </summary>
        Lock = &H80
    End Enum

    ''' <summary>
    ''' Three separate bits: Checked = 1, Lock = 128 and Hide = 256. Any of them can be combined
    ''' with Or, so Checked Or Hide is 257.
    ''' </summary>
    Public Enum genmFK03HaifuZumiJogaiBit As Integer
        Checked = 1 << 0
        Lock = 1 << 7
        Hide = 1 << 8
    End Enum

#End Region

End Module

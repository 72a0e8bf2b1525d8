' Runs the search and display of the product profit and loss list on this form. btnSearch_Click
' disables the form, checks the inputs with FncErrCheck, clears the spread sheets and opens a
' progress dialog. It then calls GetSonekiItiranData, which copies the inputs into m_Joken and
' fills _dataSet, and after that one of four display routines chosen by m_Joken.Reyout and
' m_Joken.NyuSyu. SubChangeMode sets the panel and function-key button states and records the mode
' in m_mode. The functions preset their result to -255, overwrite it only on recognized paths, and
' show their own errors in a message box from Finally.
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win

Partial Public Class ProductProfitListForm
    Inherits FRM_COM01_001

    ''' <summary>
    ''' Names under which SetSpdDefine registers named styles on spdMain; any code that applies a
    ''' style must use the same string.
    ''' </summary>
    Private Const C_STYLENAME_TEXT As String = "styText"
    Private Const C_STYLENAME_TEXT_RIGHT As String = "styTextRight"
    Private Const C_STYLENAME_CURRENCY As String = "styCurrency"
    ''' <summary>
    ''' stySur and styJur are the quantity and weight number styles; their decimal places come from
    ''' gKetaSUR_SYOSU_DISP and gKetaJUR_SYOSU_DISP.
    ''' </summary>
    Private Const C_STYLENAME_SUR As String = "stySur"
    Private Const C_STYLENAME_JUR As String = "styJur"

    ''' <summary>フォームの入力チェック</summary>
    Private Function FncErrCheck() As Integer

        Const THIS_METHOD_NAME As String = "FncErrCheck"

        Dim ErrMsg As String

        ' Preset to failure, so every path except the final Else, including the exception path,
        ' returns -255.
        FncErrCheck = -255

        ErrMsg = ""

        Try

            '***********************************************************
            '期間Fromチェック
            '***********************************************************
            If Trim(txtKikanFr.Text) = "" Then
                ' The checks form one ElseIf chain, so only the first failing check is reported,
                ' and focus moves to the control that caused it.
                Me.ActiveControl = txtKikanFr
                ErrMsg = "期間を指定してください"

                '***********************************************************
                '期間Toチェック
                '***********************************************************
            ElseIf Trim(txtKikanTo.Text) = "" Then
                Me.ActiveControl = txtKikanTo
                ErrMsg = "期間を指定してください"

                '***********************************************************
                '期間To大小チェック
                '***********************************************************
            ElseIf Trim(txtKikanFr.Text) <> "" And Trim(txtKikanTo.Text) <> "" AndAlso txtKikanFr.Text > txtKikanTo.Text Then
                ' The values are compared as raw strings, not as numbers or dates, so the order
                ' only holds when both sides have the same length and format.
                Me.ActiveControl = txtKikanTo
                ErrMsg = "期間の範囲指定が不正です"

                '***********************************************************
                '商品コードToチェック
                '***********************************************************
            ElseIf Trim(txtHinCdFr.Text) <> "" And Trim(txtHinCdTo.Text) <> "" AndAlso txtHinCdFr.Text > txtHinCdTo.Text Then
                ' This check runs only when both ends are given, so a product range with one blank
                ' end passes. As strings '9' > '10' is true, so a range from 9 to 10 is rejected.
                Me.ActiveControl = txtHinCdFr
                ErrMsg = "商品の範囲指定が不正です"

            Else
                ' Exit Function skips the warning below; Finally still runs, but ErrMsg is empty,
                ' so nothing is shown.
                FncErrCheck = 0

                Exit Function
            End If

            ' btnSearch_Click disables the form and sets the wait cursor before calling this
            ' check, so both are restored here before the warning is shown.
            Me.Enabled = True
            Cursor = Cursors.Default
            MessageBox.Show(ErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Cleared so the Finally block does not show the same warning a second time.
            ErrMsg = ""

            Exit Function

        Catch ex As Exception
            ' The message carries the exception text plus the type and method name of the current
            ' frame; Finally shows it and the result stays -255.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Function

    ''' <summary>
    ''' 損益一覧データを取得します。
    ''' </summary>
    Private Function GetSonekiItiranData() As Integer

        Const THIS_METHOD_NAME As String = "GetSonekiItiranData"

        Dim iRtn As Integer
        Dim sMsg As String

        '戻り値初期化
        GetSonekiItiranData = -255
        sMsg = ""

        Try

            Dim sKikanFrZen As String
            Dim sDate As Date

            ' The period-start text goes through the Com06 helpers to become a Date, and one day
            ' is subtracted to give the day before the period. A start on the first of a month
            ' therefore yields the last day of the previous month.
            sDate = Com06.Com06_ToDate(Com06.Com06_99toDD(txtKikanFr.Text), Com06.DATESTR_TYPE.YMD)
            sDate = DateAdd(DateInterval.Day, -1, sDate)
            ' The invariant culture keeps the yyyyMMdd digits Gregorian whatever the user's
            ' regional settings are.
            sKikanFrZen = sDate.ToString("yyyyMMdd", System.Globalization.DateTimeFormatInfo.InvariantInfo)

            ' HinBnrNo is the combo index plus one, so the first entry (index 0) gives HinBnrNo 1.
            m_Joken.Tyohyo = ReportTypeCombo.SelectedIndex
            m_Joken.HinBnrNo = m_Joken.Tyohyo + 1
            m_Joken.KikanFrZen = sKikanFrZen

            ' The trimmed texts are stored here, while FncErrCheck compared the untrimmed Text
            ' values.
            m_Joken.KikanFr = Trim(txtKikanFr.Text)
            m_Joken.KikanTo = Trim(txtKikanTo.Text)
            m_Joken.HinCdFr = Trim(txtHinCdFr.Text)
            m_Joken.HinCdTo = Trim(txtHinCdTo.Text)

            '*** データ取得 ***************************************************

            'データ取得
            iRtn = BuildWorkTables(sMsg)
            ' A non-zero result aborts; any message BuildWorkTables put in sMsg is shown by the
            ' Finally block.
            If iRtn <> 0 Then Exit Try

            m_frmSyori.SetBarValue(1, 0, 0)

            ' The previous result set is disposed before a new empty DataSet is handed to the
            ' loaders, so repeated searches do not keep old tables.
            If _dataSet IsNot Nothing Then
                _dataSet.Dispose()
                _dataSet = Nothing
            End If
            _dataSet = New DataSet

            ' Bnr1 to Bnr6 go to GetData_Bnr and Hin to GetData_Hin. Any other Tyohyo leaves iRtn
            ' at the zero from BuildWorkTables, so the method continues with an empty DataSet.
            Select Case m_Joken.Tyohyo
                Case PrintTargetKind.Bnr1, PrintTargetKind.Bnr2, PrintTargetKind.Bnr3, PrintTargetKind.Bnr4, PrintTargetKind.Bnr5, PrintTargetKind.Bnr6
                    iRtn = GetData_Bnr(_dataSet, sMsg)
                Case PrintTargetKind.Hin
                    iRtn = GetData_Hin(_dataSet, sMsg)
            End Select

            ' Only a negative loader result aborts; zero and positive results go on.
            If iRtn < 0 Then Exit Try

            m_frmSyori.CountUp(1)
            ' DoEvents lets the progress dialog process a pending cancel click before
            ' CancelClicked is read; cancellation is checked only at this one point.
            System.Windows.Forms.Application.DoEvents()
            If m_frmSyori.CancelClicked = True Then
                ' A cancel leaves the result at -255 and shows this text as a warning.
                sMsg = "処理を中止しました。"
                Exit Try
            End If

            '正常終了
            GetSonekiItiranData = 0
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            sMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If sMsg <> "" Then
                ' Only a message exactly equal to this text gets the information icon; any other
                ' text gets the warning icon.
                If sMsg = "該当するデータはありませんでした" Then
                    MessageBox.Show(sMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(sMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If

        End Try
    End Function

    ''' <summary>
    ''' フォームの状態を切り替えます
    ''' </summary>
    ''' <param name="PI_Mode">モード</param>
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)

        Const PROCEDURE_NAME As String = "SubChangeMode"

        Dim sMsg As String

        sMsg = ""

        Try
            Select Case PI_Mode
                '*****************************
                Case MyMode.InitErr
                    ' After an initialization error the input panel is hidden and F5 to F11 are
                    ' all set out of use.
                    pnl1.Visible = False

                    '処理ボタン状態設定
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                    '*****************************
                Case MyMode.Init
                    ' The initial state shows the panel, keeps F5 to F11 out of use and puts focus
                    ' on the report-type combo.
                    pnl1.Visible = True

                    '処理ボタン状態設定
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                    '初期表示位置へフォーカスセット
                    Me.ActiveControl = ReportTypeCombo

                    '*****************************
                Case MyMode.Hyoji
                    '再表示

                    '処理ボタン状態設定
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    ' F10 and F11 become usable only in the Hyoji state, which btnSearch_Click
                    ' sets after a successful display.
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)

                    '*****************************
                Case Else
                    ' The unknown mode value is put into the message, which the Finally block
                    ' shows.
                    sMsg = "入力パラメータが不正です。" & vbCrLf &
                        "PI_Mode = " & PI_Mode & _
                        "  SubChangeModeプロシージャ"
            End Select

            'フォームの状態を保持
            m_mode = PI_Mode

            ' Exit Sub still runs Finally, which stays silent when sMsg is empty.
            Exit Sub

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            sMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If sMsg <> "" Then
                MessageBox.Show(sMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub

    ''' <summary>起動PGリストからプログラムIDが一致するHWNDデータを取得します。</summary>
    ''' <param name="PI_PgId">プログラムID</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常終了 0以外:エラーあり</returns>
    Private Function ReadPgHandle(ByVal PI_PgId As String, ByRef PO_ErrMsg As String) As Integer

        ' Returns 0 when the query succeeds, 15 when ExecuteAdapter returns Com01Err.Inv, and -255
        ' on a blank id, a negative result or an exception.
        Const PROCEDURE_NAME As String = "ReadPgHandle"

        Dim rtn As Com01Def.Com01Err
        Dim sSQL As String
        Dim Ds As DataSet = Nothing

        '戻り値初期化
        ReadPgHandle = -255

        Try
            PO_ErrMsg = ""
            ' The id is trimmed before the blank check, so an id of only spaces is rejected.
            PI_PgId = Trim(PI_PgId)

            'エラーメッセージ初期化
            PO_ErrMsg = ""

            'パラメータチェック
            If PI_PgId = "" Then
                PO_ErrMsg = "プログラムIDが指定されていません。"
                Exit Try
            End If

            'SQL文生成
            sSQL = ""
            sSQL += "SELECT HWND FROM C14_ACTIVE_PG "
            sSQL += " WHERE"
            sSQL += "   HWND <> 0 AND "
            ' Each value is wrapped in single quotes with any embedded quote doubled, so an
            ' apostrophe stays inside the SQL literal. Rows are limited to a non-zero HWND for
            ' this program id, terminal and company.
            sSQL += "   PG_ID = '" & Replace(PI_PgId, "'", "''") & "' AND "
            sSQL += "   TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND "
            sSQL += "   KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' "

            '起動PGテーブルから該当レコードを取得
            Ds = New DataSet
            ' ExecuteAdapter fills Ds with the query result.
            rtn = gcnnMain.ExecuteAdapter(sSQL, Ds, "")

            If rtn < 0 Then
                PO_ErrMsg = "起動PGテーブルの読み込みに失敗しました。"
                Exit Try
            ElseIf rtn = Com01Def.Com01Err.Inv Then
                ReadPgHandle = 15
                Exit Try
            End If

            'リターンコード設定
            ReadPgHandle = 0

            Exit Try

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If PO_ErrMsg <> "" Then
                ' Unlike the other methods, this one uses the exclamation icon.
                MessageBox.Show(PO_ErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Function

    ''' <summary>
    ''' スプレッドの各種設定を行います。（帳票毎に行ってください）
    ''' </summary>
    Private Function SetSpdDefine() As Integer

        Const PROCEDURE_NAME As String = "SetSpdDefine"

        Dim sMsg As String

        SetSpdDefine = -255
        sMsg = ""

        Try

            '表示タブ位置
            spdMain.TabStripPlacement = TabStripPlacement.Bottom

            'フォーカスインデケーターの設定
            SpdComm.SetFocusIndicator(spdMain)

            '入力マップの設定
            SpdComm.ChangeInputmap(spdMain)

            '参照形式をR1C1に設定
            spdMain.Sheets(0).ReferenceStyle = ReferenceStyle.R1C1
            ' Only sheets 0 and 1 receive these reference, operation-mode and row-header settings
            ' here.
            spdMain.Sheets(1).ReferenceStyle = ReferenceStyle.R1C1

            '操作モードを標準操作モードに設定
            spdMain.Sheets(0).OperationMode = OperationMode.Normal
            spdMain.Sheets(1).OperationMode = OperationMode.Normal

            '行ヘッダーを非表示
            spdMain.Sheets(0).RowHeader.Visible = False
            spdMain.Sheets(1).RowHeader.Visible = False

            'テキストスタイル
            If SpdComm.AddNamedStyle_Text(spdMain, C_STYLENAME_TEXT, sMsg,
             255, True, CellHorizontalAlignment.Left, CellVerticalAlignment.Center) <> 0 Then
                ' Styles are registered in order. A non-zero return stops at that style, leaves
                ' the result at -255 and skips the rest, and the message SpdComm placed in sMsg is
                ' shown by Finally.
                Exit Try
            End If

            'テキストスタイル（右寄せ）
            If SpdComm.AddNamedStyle_Text(spdMain, C_STYLENAME_TEXT_RIGHT, sMsg,
             255, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center) <> 0 Then
                Exit Try
            End If

            '通貨スタイル（数量） 小数桁数はシステムマスタ月計数試算にて指定
            If SpdComm.AddNamedStyle_Currency(spdMain, C_STYLENAME_SUR, gKetaSUR_SYOSU_DISP,
             -9999999.0, 9999999.0, True, sMsg, True, True, True,
             CellHorizontalAlignment.Right, CellVerticalAlignment.Center, LeadingZero.No) <> 0 Then
                Exit Try
            End If

            '通貨スタイル（重量） 小数桁数はシステムマスタ月計数試算にて指定
            If SpdComm.AddNamedStyle_Currency(spdMain, C_STYLENAME_JUR, gKetaJUR_SYOSU_DISP,
             -9999999.0, 9999999.0, True, sMsg, True, True, True,
             CellHorizontalAlignment.Right, CellVerticalAlignment.Center, LeadingZero.No) <> 0 Then
                Exit Try
            End If

            '通貨スタイル（金額 14桁）
            If SpdComm.AddNamedStyle_Currency(spdMain, C_STYLENAME_CURRENCY, 0,
             -99999999999999.0, 99999999999999.0, True, sMsg, True, True, True,
             CellHorizontalAlignment.Right, CellVerticalAlignment.Center, LeadingZero.No) <> 0 Then
                Exit Try
            End If

            '正常終了
            SetSpdDefine = 0

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            sMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If sMsg <> "" Then
                MessageBox.Show(sMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Opens the FRM_LZ21_002 dialog modally and reruns the search only when it closes with OK.
    ''' </summary>
    Private Sub btnSyosai_Click(sender As System.Object, e As System.EventArgs) Handles btnSyosai.Click

        Const THIS_METHOD_NAME As String = "btnSyosai_Click"

        Dim sMsg As String

        Dim mfrm As FRM_LZ21_002 = Nothing

        'メッセージボックス表示内容
        sMsg = ""

        Try

            mfrm = New FRM_LZ21_002()

            ' Any result other than OK exits; Finally still disposes the dialog.
            If mfrm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            ' The search handler is called directly with Nothing for sender and e, and its body
            ' does not read them.
            btnSearch_Click(Nothing, Nothing)

            Exit Sub

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            sMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
            ' The form and cursor are restored here before Finally shows the error.
            Me.Enabled = True
            Cursor = Cursors.Default
        Finally

            If sMsg <> "" Then
                MessageBox.Show(sMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            If mfrm IsNot Nothing Then
                mfrm.Dispose()
                mfrm = Nothing
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Only this handler sets the Hyoji mode, and only after a successful display. Its Finally
    ''' block restores the form and cursor on every exit, including the early Exit Sub paths.
    ''' </summary>
    Private Sub btnSearch_Click(sender As System.Object, e As System.EventArgs) Handles btnSearch.Click

        Const THIS_METHOD_NAME As String = "btnSearch_Click"

        Dim sMsg As String

        Dim iRtn As Integer

        'メッセージボックス表示内容
        sMsg = ""

        Try
            ' The form stays disabled with a wait cursor during the search.
            Me.Enabled = False
            Cursor = Cursors.WaitCursor

            '入力チェック
            If FncErrCheck() < 0 Then
                'エラーのため処理終了
                Exit Sub
            End If

            ' The spread is hidden while its sheets are rebuilt and shown again only after a
            ' successful display.
            spdMain.Visible = False

            ' The four base sheets are emptied, and every sheet from index 4 onward is removed.
            spdMain.Sheets(0).RowCount = 0
            spdMain.Sheets(1).RowCount = 0
            spdMain.Sheets(2).RowCount = 0
            spdMain.Sheets(3).RowCount = 0

            ' The loop bound is evaluated once, and each pass removes whichever sheet is now at
            ' index 4. With 7 sheets, i runs from 4 to 6, giving three removals and leaving sheets
            ' 0 to 3.
            For i As Integer = 4 To spdMain.Sheets.Count - 1
                spdMain.Sheets.RemoveAt(4)
            Next i

            'フォームクラスのインスタンス
            m_frmSyori = New FRM_COM09_001(Me, True, New String() {"データ取得中", "データ表示中"})
            m_frmSyori.SetBarValue(1, 0, 0)

            ' A negative result exits; GetSonekiItiranData has already shown its own message.
            iRtn = GetSonekiItiranData()
            If iRtn < 0 Then
                Exit Sub

            End If

            ' Reyout 0 selects the Keiri routines and any other value selects the Eigyo routines;
            ' NyuSyu picks the _NyuSyu variant of each.
            Select Case m_Joken.Reyout
                Case 0
                    If m_Joken.NyuSyu = True Then
                        iRtn = ShowDataKeiri_NyuSyu()
                    Else
                        iRtn = ShowDataKeiri()
                    End If
                Case Else
                    If m_Joken.NyuSyu = True Then
                        iRtn = ShowDataEigyo_NyuSyu()
                    Else
                        iRtn = ShowDataEigyo()
                    End If
            End Select

            If iRtn < 0 Then
                Exit Sub
            End If

            '先頭シート　表示
            If spdMain.Sheets.Count > 4 Then
                ' When the display added sheets beyond the base four, the first added sheet is
                ' shown. Selecting cell (0,1) scrolls it to the top left, and (0,0) then becomes
                ' the active cell.
                spdMain.ActiveSheet = spdMain.Sheets(4)
                spdMain.ActiveSheet.SetActiveCell(0, 1)
                spdMain.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left)
                spdMain.ActiveSheet.SetActiveCell(0, 0)
                spdMain.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
            ElseIf m_Joken.Reyout = 0 Then
                If m_Joken.NyuSyu = True Then
                    spdMain.Sheets(2).Visible = True
                    spdMain.ActiveSheetIndex = 2
                Else
                    spdMain.Sheets(0).Visible = True
                    spdMain.ActiveSheetIndex = 0
                End If
            Else
                If m_Joken.NyuSyu = True Then
                    spdMain.Sheets(3).Visible = True
                    spdMain.ActiveSheetIndex = 3
                Else
                    spdMain.Sheets(1).Visible = True
                    spdMain.ActiveSheetIndex = 1
                End If
            End If

            spdMain.Visible = True

            ' Passes this form's handle to FK01_FncToTopGamen, closes the progress dialog and
            ' clears the field, so Finally does not close it a second time.
            FK01.FK01_FncToTopGamen(Me.Handle, sMsg)
            m_frmSyori.Close()
            m_frmSyori = Nothing

            Me.Enabled = True
            Cursor = Cursors.Default
            SubChangeMode(MyMode.Hyoji)

            Exit Sub

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            sMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            ' The nested Try keeps a failure while closing the progress dialog from blocking the
            ' restore of the form and the error message.
            Try
                If m_frmSyori IsNot Nothing Then
                    FK01.FK01_FncToTopGamen(Me.Handle, "")
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception

            End Try

            Me.Enabled = True
            Cursor = Cursors.Default

            If sMsg <> "" Then
                MessageBox.Show(sMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub

End Class

' Shows the change history stored for the code entered or looked up in txtCd, one record at a
' time. ShowData asks MDL_MR32_001.GetData to fill m_ds, keeps its Main and Sub tables in fields,
' and calls MoveRecord to display the last Main row. The Prev and After buttons call MoveRecord
' again to step m_rowIdx through those same rows. Each display fills a spreadsheet whose rows are
' defined at design time, where a hidden column names the data column for each row, and highlights
' values that differ from the after-image or from the neighbouring record. Window bounds and three
' column widths are written to an ini file on closing and read back on load.
Imports FarPoint.Win.Spread
Imports System.Globalization

Partial Public Class FRM_MR32_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' Name under which SetSpdDefine registers the left-aligned text cell style on spd1.
    ''' </summary>
    Private Const C_STYLENAME_TEXT As String = "styText"
    ''' <summary>
    ''' Name under which SetSpdDefine registers the right-aligned numeric style, with range 0 to
    ''' 999999999 and no decimals.
    ''' </summary>
    Private Const C_STYLENAME_INTEGER As String = "styNum"

    ''' <summary>
    ''' Filled by MDL_MR32_001.GetData in ShowData; ShowData then reads its tables named "Main" and
    ''' "Sub".
    ''' </summary>
    Private m_ds As New DataSet
    ''' <summary>
    ''' Index into m_dtMain of the record on screen. MoveRecord sets it, and it must stay between 0
    ''' and m_dtMain.Rows.Count - 1.
    ''' </summary>
    Private m_rowIdx As Integer
    ''' <summary>
    ''' History rows that are stepped through. Each row carries LOG_FL, NEW_CNTER and the field
    ''' columns named in the hidden FieldNm column.
    ''' </summary>
    Private m_dtMain As DataTable
    ''' <summary>
    ''' After-image rows, looked up by CNTER when a Main row's LOG_FL is UpdBefore.
    ''' </summary>
    Private m_dtSub As DataTable

    ''' <summary>
    ''' Records the last mode passed to SubChangeMode, including a value that SubChangeMode
    ''' rejected.
    ''' </summary>
    Private m_mode As MyMode


#Region "メニュー制御Enum"
    ''' <summary>
    '''  画面　制御モード
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum MyMode
        ''' <summary>
        ''' Set after a failed list start in FncShowItiran: hides the main panel and disables F5 to
        ''' F11.
        ''' </summary>
        InitErr = 0
        ''' <summary>
        ''' Input state: the header panel is shown, the spreadsheet is hidden and focus goes to
        ''' txtCd.
        ''' </summary>
        Init = 1
        ''' <summary>
        ''' Set by MoveRecord after a record is drawn. It only makes the spreadsheet visible.
        ''' </summary>
        Show = 2
    End Enum

    Private Enum enmCol
        ''' <summary>
        ''' Hidden column whose text is the DataRow column name read for that sheet row.
        ''' </summary>
        FieldNm = 0
        ''' <summary>
        ''' Hidden column whose text SetSpdDefine copies into the row header, so the label still
        ''' shows after the column is hidden.
        ''' </summary>
        FieldKm = 1
        ''' <summary>
        ''' Values of the displayed Main row. Its header label changes with the record's LOG_FL.
        ''' </summary>
        MainVal = 2
        ''' <summary>
        ''' After-image values from m_dtSub. The column is visible only for update records.
        ''' </summary>
        AftVal = 3
        ''' <summary>
        ''' Read-only description column, painted with the locked back colour.
        ''' </summary>
        Setumei = 4
    End Enum

    ''' <summary>
    ''' Navigation targets for MoveRecord. EndRec has no Case of its own and is handled by
    ''' MoveRecord's Case Else.
    ''' </summary>
    Private Enum enmRec
        TopRec = 0
        EndRec = 1
        PrevRec = 2
        NextRec = 3
    End Enum
#End Region

#Region "画面初期処理、終了処理、描画関連"

    '******************************************
    '*  初期処理
    '******************************************
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Stays empty unless an exception occurs. SetSpdDefine reports its own errors, so a
        ' failure there exits without a second message.
        Dim w_ErrMsg As String = ""

        Try
            Me.Text = lblFrmTitle.Text

            ' Sends the footer and title panels back so that docked controls fill the space that
            ' remains.
            pnlFoot.SendToBack()
            pnlTitle.SendToBack()
            pnl1.Dock = DockStyle.Fill
            spd1.Dock = DockStyle.Fill

            ' SetSpdDefine returns 0 on success and -255 on failure. A nonzero value converts to
            ' True, so a failed sheet setup skips the header initialisation below.
            If SetSpdDefine() Then
                Exit Try
            End If

            txtCd.Text = ""
            lblLogFl.Text = ""
            lblInpman.Text = ""
            txtUpdTime.Text = ""
            ' Placeholder in the same layout as MoveRecord's counter text: current/total, each
            ' padded to three characters.
            lblCounter.Text = "  0/  0"
            btnAfter.Enabled = False
            btnPrev.Enabled = False

            ' Assumes the designer sheet already has at least one row. Row 0 of the value column
            ' becomes the active cell.
            spd1_Sheet1.SetActiveCell(0, enmCol.MainVal)
            spd1.ShowActiveCell((VerticalPosition.Nearest), (HorizontalPosition.Nearest))
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            w_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            If w_ErrMsg <> "" Then
                MessageBox.Show(w_ErrMsg, "得意先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Abort lets the code that shows the form detect a failed construction.
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try

    End Sub

    Private Sub FRM_MR32_001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim w_ret As Integer
        Dim w_ErrMsg As String = ""
        Dim w_winState As String = ""

        Try
            'アクティブページ設定
            w_ret = FK01_UpdateActivePG(FK01.gstrPgID, Me.Handle, w_ErrMsg)
            ' A negative result from FK01_UpdateActivePG leaves the Try before the layout restore
            ' and before SubChangeMode(Init), so the form keeps its designer state.
            If (w_ret < 0) Then Exit Try

            'GrapeCity用のショートカットキーを使う場合はこの1行を追加。shortcutに関わるすべてのコントロール(セキュリティエラー解消)にかけてよい。
            SetShortcuts(Me, GcShortcut1, New String() {"txtCd"}, True)

            '前回の画面サイズ、並び位置を復元。但し前回が最小化のときは通常表示で出す（前回の幅・高さで）

            If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", w_winState) = 0 And w_winState <> "" Then
                ' FormClosing saves the state with CType to String, which gives the enum's number,
                ' and CStr on the enum gives the same text. For example, a saved "2" matches
                ' Maximized.
                If w_winState = CStr(FormWindowState.Maximized) Then
                    '最大化のときは最大化して表示
                    Me.WindowState = FormWindowState.Maximized
                ElseIf w_winState = CStr(FormWindowState.Minimized) Then
                    '最小化で終わったときは通常で表示（前回の高さ、幅で）
                Else
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", w_winState) = 0 And w_winState <> "" Then
                        ' CInt throws on non-numeric text. The exception is caught below, the
                        ' error is shown, and the rest of the restore is skipped, including
                        ' SubChangeMode(Init).
                        Me.Width = CInt(w_winState)
                    End If
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", w_winState) = 0 And w_winState <> "" Then
                        Me.Height = CInt(w_winState)
                    End If
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", w_winState) = 0 And w_winState <> "" Then
                        Me.Top = CInt(w_winState)
                    End If
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", w_winState) = 0 And w_winState <> "" Then
                        Me.Left = CInt(w_winState)
                    End If
                End If

                'フォームが閉じた時点での各列の幅を読み込み、表示に反映
                If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthMain", w_winState) = 0 And w_winState <> "" Then
                    spd1_Sheet1.Columns(enmCol.MainVal).Width = CInt(w_winState)
                End If
                If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthSub", w_winState) = 0 And w_winState <> "" Then
                    spd1_Sheet1.Columns(enmCol.AftVal).Width = CInt(w_winState)
                End If
                If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthSetumei", w_winState) = 0 And w_winState <> "" Then
                    spd1_Sheet1.Columns(enmCol.Setumei).Width = CInt(w_winState)
                End If
            End If

            ' Switches to input mode only after the layout restore has succeeded.
            SubChangeMode(MyMode.Init)

        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            w_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            If w_ErrMsg <> "" Then
                MessageBox.Show(w_ErrMsg, "得意先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' *************************************************************************************************
    '''  <summary>   フォームが閉じられる時にイベントを発生します．</summary>
    ''' *************************************************************************************************
    Private Sub FRM_MR32_001_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including from the Maximized state, where Width and Height hold the
        ' maximized size. Load ignores those values when it restores Maximized.
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", CType(Me.WindowState, String))
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", CType(Me.Width, String))
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", CType(Me.Height, String))
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", CType(Me.Top, String))
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", CType(Me.Left, String))

        ' Writes back the three column widths that Load reads, using the same key names.
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthMain", CType(spd1_Sheet1.Columns(enmCol.MainVal).Width, String))
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthSub", CType(spd1_Sheet1.Columns(enmCol.AftVal).Width, String))
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthSetumei", CType(spd1_Sheet1.Columns(enmCol.Setumei).Width, String))
    End Sub

    ''' **************************************************************************************
    ''' <summary>   キーダウンイベント(Form)</summary>
    ''' **************************************************************************************
    Private Sub FRM_MR32_001_KeyDown(sender As System.Object, e As KeyEventArgs) Handles Me.KeyDown

        'ドロップダウンの時は処理を抜ける
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) Then
            ' Leaves key handling to an open dropdown.
            Return
        End If
        ' While a load has the form disabled, keys are ignored.
        If Me.Enabled = False Then Return

        Select Case e.KeyCode
            Case Keys.Enter 'Enter
                ' Throws if no control is active. Any exception in this handler is not caught
                ' here.
                Dim w_ctlNm As String = Me.ActiveControl.Name
                Select Case w_ctlNm
                    Case ""
                End Select
        End Select

    End Sub
    ''' **************************************************************************************
    '''  <summary>    スプレッドの初期表示の設定を行ないます。 </summary>
    ''' **************************************************************************************
    Private Function SetSpdDefine() As Integer

        Dim PS_ErrMsg As String = ""
        ' Stays -255 unless every step succeeds. The GoTo path and the Catch path both return this
        ' value.
        SetSpdDefine = -255

        Try

            spd1.TabStripPolicy = TabStripPolicy.Always
            Call SpdComm.SetFocusIndicator(spd1)
            Call SpdComm.ChangeInputmap(spd1)
            spd1.SelectionBlockOptions = SelectionBlockOptions.None
            ' R1C1 reference style. Selection is limited to one cell at a time below.
            spd1.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
            spd1.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Floating

            With spd1.ActiveSheet.Models.Selection
                .SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
                .SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Cell
            End With

            spd1.ActiveSheet.OperationMode = FarPoint.Win.Spread.OperationMode.Normal

            'FpSpread列スタイル定義 テキスト
            If SpdComm.AddNamedStyle_Text(spd1, C_STYLENAME_TEXT, PS_ErrMsg, 255, True, CellHorizontalAlignment.Left, CellVerticalAlignment.Center) <> 0 Then GoTo SetSpdDefine_Error
            'FpSpread列スタイル定義 金額
            If SpdComm.AddNamedStyle_Currency(spd1, C_STYLENAME_INTEGER, 0, 0, 999999999, True, PS_ErrMsg, True, True, True,
                                           CellHorizontalAlignment.Right, CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.Yes) _
                                           <> 0 Then GoTo SetSpdDefine_Error

            'スプレッドの初期表示の設定
            With spd1_Sheet1
                ' The sheet rows are fixed at design time. Each row header gets the text of column
                ' 1 (FieldKm), which is then hidden.
                For lngRow As Integer = 0 To .RowCount - 1
                    .RowHeader.Cells(lngRow, 0).Text = .Cells(lngRow, 1).Text
                Next
            End With

            ' Both name columns stay in the sheet after hiding: MoveRecord reads FieldNm text to
            ' choose the DataRow column for each row.
            spd1_Sheet1.Columns(enmCol.FieldNm).Visible = False
            spd1_Sheet1.Columns(enmCol.FieldKm).Visible = False
            spd1_Sheet1.Columns(enmCol.Setumei).BackColor = CtlDef.lockedBackColor

            SetSpdDefine = 0
            ' Exit Function inside Try still runs the Finally block, which shows nothing on
            ' success because PS_ErrMsg is empty.
            Exit Function

SetSpdDefine_Error:
            Exit Function

        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            PS_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            If PS_ErrMsg <> "" Then
                MessageBox.Show(PS_ErrMsg, "得意先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Exit Function

    End Function


    ''' **************************************************************************************
    '''  <summary>  制御モード設定処理                                                          
    ''' </summary>
    ''' **************************************************************************************
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)

        Dim PS_ErrMsg As String = ""

        Try

            ' Each mode sets only the controls it lists, so any control not touched keeps its
            ' state from the previous mode.
            Select Case PI_Mode
                Case MyMode.InitErr
                    pnl1.Visible = False

                    ' InitErr and Init both put function keys F5 to F11 out of use.
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                Case MyMode.Init
                    pnl1.Visible = True
                    pnlHd.Visible = True
                    spd1.Visible = False

                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                    ' Focus goes to the code box so the user can type a code straight away.
                    Me.ActiveControl = txtCd

                Case MyMode.Show
                    ' Show only reveals the sheet. Buttons and labels have already been set by
                    ' MoveRecord.
                    spd1.Visible = True
                Case Else
                    ' An unknown value only produces a message, and m_mode is still assigned
                    ' below.
                    PS_ErrMsg = "入力パラメータが不正です。PI_Mode = " & PI_Mode
            End Select

            m_mode = PI_Mode

        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            PS_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            If PS_ErrMsg <> "" Then
                MessageBox.Show(PS_ErrMsg, "得意先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    '**********************************************
    '-　一覧表示
    '**********************************************
    Private Function FncShowItiran() As Integer

        Dim msgErr As String = ""
        ' Returns 0 once the background work has started. Re-enabling the form on success is left
        ' to whatever handles bgWorkerHyoji's completion.
        FncShowItiran = -255

        Try
            '表示作業前
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Ani_ProgressRev1.StartDsp()
            ' Clears every sheet row, including the design-time field rows that MoveRecord fills.
            spd1_Sheet1.RowCount = 0


            ' RunWorkerAsync throws if the worker is already busy. That case lands in the Catch,
            ' which restores the form and switches to InitErr.
            bgWorkerHyoji.RunWorkerAsync()
            FncShowItiran = 0
            Exit Function

        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            msgErr = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()
        Finally
            If msgErr <> "" Then
                MessageBox.Show(msgErr, "得意先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' A failed start hides the panel and disables the function keys.
                SubChangeMode(MyMode.InitErr)
            End If
        End Try

    End Function

#End Region

#Region "ボタン押下処理"
    ''' **************************************************************************************
    '''  <summary>   F5ボタン押下処理</summary>
    ''' **************************************************************************************
    Protected Overrides Sub SubF5Syori()
    End Sub
    ''' **************************************************************************************
    '''  <summary>    F6ボタン押下処理 </summary>
    ''' **************************************************************************************
    Protected Overrides Sub SubF6Syori()

        Dim msgErr As String = ""

        Try

        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            msgErr = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            ' The Finally block re-enables the form and stops the progress animation even though
            ' the Try body is empty.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()
            If msgErr <> "" Then
                MessageBox.Show(msgErr, "得意先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub
    ''' **************************************************************************************
    '''  <summary>    F7ボタン押下処理  </summary>
    ''' **************************************************************************************
    Protected Overrides Sub SubF7Syori()
    End Sub
    ''' **************************************************************************************
    '''  <summary>   F8ボタン押下処理</summary>
    ''' **************************************************************************************
    Protected Overrides Sub SubF8Syori()
    End Sub
    ''' **************************************************************************************
    '''  <summary>    F9ボタン押下処理 </summary>
    ''' **************************************************************************************
    Protected Overrides Sub SubF9Syori()
    End Sub
    ''' **************************************************************************************
    '''  <summary>    F10ボタン押下処理 </summary>
    ''' **************************************************************************************
    Protected Overrides Sub SubF10Syori()
    End Sub
    ''' **************************************************************************************
    '''  <summary>    F11ボタン押下処理 </summary>
    ''' **************************************************************************************
    Protected Overrides Sub SubF11Syori()
    End Sub

#End Region

#Region "表示関連"

    Private Sub btnHyoji_Click(sender As Object, e As EventArgs) Handles btnHyoji.Click

        Dim w_ErrMsg As String = ""

        Try
            ' With a code present, the history is loaded. With no code, the lookup opens as if
            ' Space had been pressed in txtCd.
            If txtCd.Text <> "" Then
                ShowData()
            Else
                txtCd.ShowSansyo(New KeyEventArgs(Keys.Space))
            End If
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            w_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            ' Restores the form in all cases, even though ShowData's own Finally has already done
            ' the same.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()

            If w_ErrMsg <> "" Then
                MessageBox.Show(w_ErrMsg, "得意先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    '**********************************************
    '-　履歴データ表示
    '**********************************************
    Private Sub ShowData()

        Dim msgErr As String = ""

        Try
            ' A negative result leaves the Try with the message set by GetData, which the Finally
            ' block shows. The previous record display stays on screen.
            If MDL_MR32_001.GetData(txtCd.Text, m_ds, msgErr) < 0 Then Exit Try

            ' No history: clears the header fields, disables navigation, hides the sheet and
            ' returns focus to the code box. Exit Sub still runs the Finally block.
            If m_ds.Tables(0).Rows.Count = 0 Then
                lblLogFl.Text = ""
                lblInpman.Text = ""
                txtUpdTime.Text = ""
                lblCounter.Text = "  0 /   0"
                btnAfter.Enabled = False
                btnPrev.Enabled = False
                spd1.Visible = False
                MessageBox.Show("変更履歴はありませんでした", "得意先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.ActiveControl = txtCd
                txtCd.SelectAll()
                Exit Sub
            End If

            ' Kept in fields so that later Prev and After clicks can page through them without
            ' reloading.
            m_dtMain = m_ds.Tables("Main")
            m_dtSub = m_ds.Tables("Sub")

            ' Starts at the last Main row, whatever order GetData returned the rows in.
            MoveRecord(enmRec.EndRec)

        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            msgErr = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()

            If msgErr <> "" Then
                MessageBox.Show(msgErr, "得意先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    Private Sub MoveRecord(PI_iti As enmRec)

        Dim msgErr As String = ""

        Try
            Select Case PI_iti
                Case enmRec.PrevRec
                    ' At the first row, Prev only disables its button and exits. Because the exit
                    ' comes from inside the Try, the Finally block still moves focus.
                    If m_rowIdx <> 0 Then
                        m_rowIdx -= 1
                    Else
                        btnPrev.Enabled = False
                        Exit Sub
                    End If
                Case enmRec.NextRec
                    ' At the last row, Next only disables its button and exits. The counter and
                    ' the display stay unchanged.
                    If m_rowIdx <> m_dtMain.Rows.Count - 1 Then
                        m_rowIdx += 1
                    Else
                        btnAfter.Enabled = False
                        Exit Sub
                    End If
                Case enmRec.TopRec
                    If m_dtMain.Rows.Count <> 0 Then
                        m_rowIdx = 0
                    Else
                        Exit Sub
                    End If
                ' Handles EndRec. An empty m_dtMain leaves m_rowIdx and the display unchanged.
                Case Else
                    If m_dtMain.Rows.Count <> 0 Then
                        m_rowIdx = m_dtMain.Rows.Count - 1
                    Else
                        Exit Sub
                    End If
            End Select

            Dim w_dr As DataRow
            w_dr = m_dtMain.Rows(m_rowIdx)

            ' LOG_FL chooses the label, its colour and whether the after-value column is shown. A
            ' value outside these three cases leaves all of them as the previous record set them.
            Select Case CType(w_dr("LOG_FL"), defLogFl)
                Case defLogFl.Add
                    lblLogFl.Text = "新規"
                    lblLogFl.ForeColor = Color.Blue
                    spd1_Sheet1.Columns(enmCol.AftVal).Visible = False
                    spd1_Sheet1.Columns(enmCol.MainVal).Label = "新規登録"
                Case defLogFl.UpdBefore
                    lblLogFl.Text = "変更"
                    lblLogFl.ForeColor = Color.Green
                    spd1_Sheet1.Columns(enmCol.AftVal).Visible = True
                    spd1_Sheet1.Columns(enmCol.MainVal).Label = "変更前"
                Case defLogFl.Del
                    lblLogFl.Text = "削除"
                    lblLogFl.ForeColor = Color.Red
                    spd1_Sheet1.Columns(enmCol.AftVal).Visible = False
                    spd1_Sheet1.Columns(enmCol.MainVal).Label = "削除内容"
            End Select

            Dim w_drAftMain As DataRow
            w_drAftMain = Nothing
            ' This test reads the label text that was set just above, so the strings here must
            ' match the ones in the Select.
            If lblLogFl.Text = "変更" Then
                ' The after-image of an update is the Sub row whose CNTER equals this row's
                ' NEW_CNTER. For example, a Main row with NEW_CNTER 57 pairs with the Sub row
                ' where CNTER = 57. Only the first match is used.
                Dim drAry() As DataRow = m_dtSub.Select("CNTER = " & CType(w_dr("NEW_CNTER"), Integer))
                If drAry.Length > 0 Then
                    w_drAftMain = drAry(0)
                End If
            End If

            Dim w_drAft As DataRow
            w_drAft = Nothing
            ' For update and delete records after the first, the comparison baseline is the
            ' preceding Main row. If that row is itself an update, its after-image from m_dtSub is
            ' used when one is found, so the baseline is the state that update produced.
            If m_rowIdx <> 0 Then
                If (lblLogFl.Text = "変更") Or (lblLogFl.Text = "削除") Then
                    w_drAft = m_dtMain.Rows(m_rowIdx - 1)
                    Select Case CType(w_drAft("LOG_FL"), defLogFl)
                        Case defLogFl.UpdBefore
                            Dim drAry() As DataRow = m_dtSub.Select("CNTER = " & CType(w_drAft("NEW_CNTER"), Integer))
                            If drAry.Length > 0 Then
                                w_drAft = drAry(0)
                            End If
                    End Select
                End If
            End If

            ' Each sheet row reads the DataRow column named in its hidden FieldNm cell. A name
            ' that does not exist in the table throws ArgumentException, which is caught below.
            For r As Integer = 0 To spd1_Sheet1.RowCount - 1
                Dim w_index As String = spd1_Sheet1.Cells(r, enmCol.FieldNm).Text
                spd1_Sheet1.Cells(r, enmCol.MainVal).Text = w_dr(w_index).ToString
                Select Case w_index
                    Case "EIG_TNT_CD"
                        ' The two code fields are shown as "code (name)" using a companion column.
                        ' Highlighting further down still compares only the raw code values.
                        spd1_Sheet1.Cells(r, enmCol.MainVal).Text = w_dr(w_index).ToString & " (" & w_dr("EIG_TNT_NM").ToString & ")"
                    Case "SOUSAI_SIRSK_CD"
                        spd1_Sheet1.Cells(r, enmCol.MainVal).Text = w_dr(w_index).ToString & " (" & w_dr("SIRSK_RM").ToString & ")"
                    Case Else
                        spd1_Sheet1.Cells(r, enmCol.MainVal).Text = w_dr(w_index).ToString
                End Select

                ' After-values and their highlighting are written only when a Sub row was found.
                ' Otherwise those cells keep their earlier text and colours.
                If Not (w_drAftMain Is Nothing) Then
                    Select Case w_index
                        Case "EIG_TNT_CD"
                            spd1_Sheet1.Cells(r, enmCol.AftVal).Text = w_drAftMain(w_index).ToString & " (" & w_drAftMain("EIG_TNT_NM").ToString & ")"
                        Case "SOUSAI_SIRSK_CD"
                            spd1_Sheet1.Cells(r, enmCol.AftVal).Text = w_drAftMain(w_index).ToString & " (" & w_drAftMain("SIRSK_RM").ToString & ")"
                        Case Else
                            spd1_Sheet1.Cells(r, enmCol.AftVal).Text = w_drAftMain(w_index).ToString
                    End Select
                    ' Changed fields are shown in red on misty rose. Unchanged fields are reset to
                    ' black on white, which clears highlighting left by a previous record.
                    If w_dr(w_index).ToString <> w_drAftMain(w_index).ToString Then
                        spd1_Sheet1.Cells(r, enmCol.AftVal).BackColor = Color.MistyRose
                        spd1_Sheet1.Cells(r, enmCol.AftVal).ForeColor = Color.Red
                    Else
                        spd1_Sheet1.Cells(r, enmCol.AftVal).BackColor = Color.White
                        spd1_Sheet1.Cells(r, enmCol.AftVal).ForeColor = Color.Black
                    End If
                End If
                ' Main values that differ from the baseline row are marked blue on light cyan.
                ' Without a baseline, as for new records or row 0, every cell is reset to black on
                ' white.
                If (Not (w_drAft Is Nothing)) Then
                    If w_dr(w_index).ToString <> w_drAft(w_index).ToString Then
                        spd1_Sheet1.Cells(r, enmCol.MainVal).BackColor = Color.LightCyan
                        spd1_Sheet1.Cells(r, enmCol.MainVal).ForeColor = Color.Blue
                    Else
                        spd1_Sheet1.Cells(r, enmCol.MainVal).BackColor = Color.White
                        spd1_Sheet1.Cells(r, enmCol.MainVal).ForeColor = Color.Black
                    End If
                Else
                    spd1_Sheet1.Cells(r, enmCol.MainVal).BackColor = Color.White
                    spd1_Sheet1.Cells(r, enmCol.MainVal).ForeColor = Color.Black
                End If
            Next

            ' Each number is right-aligned to a width of three. For example, row index 4 of 12
            ' rows gives "  5/ 12".
            lblCounter.Text = String.Format("{0,3}", m_rowIdx + 1) & "/" & String.Format("{0,3}", m_dtMain.Rows.Count)

            ' For an update with a matching Sub row, the operator and timestamp are read from
            ' that Sub row, not from the Main row.
            If CType(w_dr("LOG_FL"), Integer) = defLogFl.UpdBefore AndAlso w_drAftMain IsNot Nothing Then
                lblInpman.Text = w_drAftMain("INP_NM").ToString
                ' InvariantInfo keeps "/" and ":" as literal separators whatever the machine
                ' culture is. A DBNull MNT_YMD makes the cast throw, and the exception is caught
                ' below.
                txtUpdTime.Text = CType(w_drAftMain("MNT_YMD"), DateTime).ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
            Else
                lblInpman.Text = w_dr("INP_NM").ToString
                txtUpdTime.Text = CType(w_dr("MNT_YMD"), DateTime).ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
            End If

            ' Sets the navigation buttons for the new position. A single row disables both.
            If m_rowIdx = 0 Then
                btnPrev.Enabled = False
            Else
                btnPrev.Enabled = True
            End If
            If m_rowIdx = m_dtMain.Rows.Count - 1 Then
                btnAfter.Enabled = False
            Else
                btnAfter.Enabled = True
            End If

            ' Called last so the sheet appears only after every cell and label has been filled.
            SubChangeMode(MyMode.Show)

        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            msgErr = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            If msgErr <> "" Then
                MessageBox.Show(msgErr, "得意先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ' Runs on every exit path, including the early exits at the list ends, so focus goes
            ' to the sheet whenever it is showing and to the code box otherwise.
            If spd1.Visible Then
                Me.ActiveControl = spd1
            Else
                Me.ActiveControl = txtCd
                txtCd.SelectAll()
            End If
        End Try

    End Sub

    Private Sub txtCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCd.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Marks Enter as handled so it is not processed further as an ordinary key.
            e.Handled = True
            If txtCd.Text = "" Then
                Exit Sub
            End If
            ShowData()
        End If
    End Sub

    ''' <summary>
    ''' Reads txtCd.Text rather than the Cd argument. An empty box loads nothing.
    ''' </summary>
    Private Sub txtCd_SansyoSelected(ByRef sender As Object, Cd As String) Handles txtCd.SansyoSelected
        If txtCd.Text = "" Then
            Exit Sub
        End If
        ShowData()
    End Sub

#End Region

#Region "左右ボタン"
    '**********************************************
    '-　後
    '**********************************************
    Private Sub btnAfter_Click(sender As Object, e As EventArgs) Handles btnAfter.Click
        ' MoveRecord handles the end of the list itself by disabling this button.
        MoveRecord(enmRec.NextRec)
    End Sub

    '**********************************************
    '-　前
    '**********************************************
    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        ' At index 0, MoveRecord disables this button and keeps the current record.
        MoveRecord(enmRec.PrevRec)
    End Sub

#End Region

    Private Sub txtCd_TextChanged(sender As Object, e As EventArgs) Handles txtCd.TextChanged

    End Sub

End Class

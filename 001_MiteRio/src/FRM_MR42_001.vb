''' <summary>
''' A form that shows, one entry at a time, the change history recorded for a code typed into txtCd.
''' ShowData asks MDL_MR42_001.GetData to fill m_ds, keeps its "Main" and "Sub" tables in fields,
''' and opens the last Main row through MoveRecord. MoveRecord is the single place that moves
''' m_rowIdx, redraws the grid, fills the header labels and enables the previous and next buttons,
''' so every way of navigating passes through it. Each grid row carries a field name in hidden
''' column 0, and MoveRecord uses it to look up values in the current row, in its after-change Sub
''' row and in the previous entry, then colours the cells that differ. Window size, position and
''' three column widths are read from the program's ini file on Load and written back on FormClosing
''' under the same keys.
''' </summary>
Public Class FRM_MR42_001

#Region "定数"
    ''' <summary> スタイル名の定義用 </summary>
    Private Const C_STYLENAME_TEXT As String = "styText"
    ''' <summary>
    ''' Both style names are registered with the spread in SetSpdDefine and must stay distinct so
    ''' that the text and numeric styles do not replace each other.
    ''' </summary>
    Private Const C_STYLENAME_INTEGER As String = "styNum"
#End Region

#Region "変数"
    ''' <summary>
    ''' Filled again by GetData on every ShowData call, then read through m_dtMain and m_dtSub.
    ''' </summary>
    Dim m_ds As New DataSet
    ''' <summary>
    ''' Index of the displayed row in m_dtMain; MoveRecord keeps it between 0 and Rows.Count - 1 and
    ''' reads Rows(m_rowIdx - 1) for the previous entry.
    ''' </summary>
    Dim m_rowIdx As Integer
    Dim m_dtMain As DataTable
    ''' <summary>
    ''' After-change rows, looked up by MoveRecord with a CNTER filter built from a Main row's
    ''' NEW_CNTER.
    ''' </summary>
    Dim m_dtSub As DataTable
    ''' <summary>
    ''' Set at the end of SubChangeMode, including the Case Else path that only reports an error.
    ''' </summary>
    Dim m_mode As MyMode
#End Region

#Region "列挙体"
    ''' <summary>
    ''' 画面状態
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum MyMode
        InitErr              '初期表示エラー
        Init                 'コード入力
        Show                 '画面表示
    End Enum

    ''' <summary>
    ''' Column indexes of spd1_Sheet1; FieldNm holds the field name used as the data key, FieldKm
    ''' the caption copied to the row header, and both are hidden in SetSpdDefine.
    ''' </summary>
    Private Enum enmCol
        FieldNm = 0
        FieldKm = 1
        MainVal = 2
        AftVal = 3
        Setumei = 4
    End Enum

    ''' <summary>
    ''' Targets for MoveRecord; EndRec has no Case of its own there and falls into Case Else.
    ''' </summary>
    Private Enum enmRec
        TopRec       '先頭レコード
        EndRec       '最終レコード
        PrevRec      '前のレコード
        NextRec      '次のレコード
    End Enum
#End Region

#Region " フォーム共通処理 "


    ''' <summary>
    ''' 初期表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Stays empty unless this constructor's own Catch runs, so a failure already reported
        ' inside SetSpdDefine does not raise a second message box here.
        Dim errMsg As String = ""

        'FRM_COM01_001専用
        Try
            ' 追加の初期化処理はこの行より下に追加してください
            Me.Text = Me.lblFrmTitle.Text
            ' Pushing both panels to the back of the z-order makes the docked header and footer
            ' panels claim their edges before pnl1 fills what space is left.
            pnlFoot.SendToBack()
            pnlTitle.SendToBack()

            Me.pnl1.Dock = DockStyle.Fill
            Me.spd1.Dock = DockStyle.Fill

            'スプレッド設定
            If SetSpdDefine() <> 0 Then Exit Sub

            ' Reached only when SetSpdDefine returned 0; on failure the constructor exits and
            ' these fields keep their designer values.
            Me.txtCd.Text = ""
            Me.lblLogFl.Text = ""
            Me.lblInpman.Text = ""
            Me.txtUpdTime.Text = ""
            ' Three-wide right-aligned counters, matching the width MoveRecord later produces with
            ' "{0,3}".
            Me.lblCounter.Text = "  0/  0"
            btnAfter.Enabled = False
            btnPrev.Enabled = False

            ' Starts with the first row's main value cell active, and scrolls it into view.
            spd1_Sheet1.SetActiveCell(0, enmCol.MainVal)
            spd1.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Bottom, FarPoint.Win.Spread.HorizontalPosition.Right)

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            errMsg = ex.Message & vbCrLf & vbCrLf _
                   & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                   & objStack.GetMethod.Name
        Finally
            If errMsg <> "" Then
                MessageBox.Show(errMsg, "仕入先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Abort lets a caller that opens this form as a dialog see that setup failed.
                Me.DialogResult = Windows.Forms.DialogResult.Abort ''アボート
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 画面Open
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FRM_MR42_001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim errMsg As String = ""
        Dim wkstring As String = ""

        Try
            'アクティブ業務モジュール更新　FKのFRMすべてに必要
            '  但し、メニュー(FRM_FK01_005)は除く
            If FK01.FK01_UpdateActivePG(FK01.gstrPgID, Me.Handle, errMsg) < 0 Then
                Exit Sub
            End If

            ''処理対象となるコントロールをセット
            'Enterキーをタブキーに置き換え
            CtlDef.SetShortcuts(Me, GcShortcut1, {"txtCd"}, True)

            ''保存した設定値を読み込む
            'フォーム
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", wkstring) = 0 And wkstring <> "" Then
                ' A maximized window is only re-maximized; the saved size and position are not
                ' applied, so the saved normal bounds are not used for it.
                If wkstring = CStr(FormWindowState.Maximized) Then
                    Me.WindowState = FormWindowState.Maximized
                ElseIf wkstring <> CStr(FormWindowState.Minimized) Then
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", wkstring) = 0 And wkstring <> "" Then
                        Me.Width = CInt(wkstring)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", wkstring) = 0 And wkstring <> "" Then
                        Me.Height = CInt(wkstring)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", wkstring) = 0 And wkstring <> "" Then
                        Me.Top = CInt(wkstring)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", wkstring) = 0 And wkstring <> "" Then
                        Me.Left = CInt(wkstring)
                    End If
                End If
                'メイングリッド
                If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthMain", wkstring) = 0 And wkstring <> "" Then
                    spd1_Sheet1.Columns(enmCol.MainVal).Width = CInt(wkstring)
                End If
                If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthSub", wkstring) = 0 And wkstring <> "" Then
                    spd1_Sheet1.Columns(enmCol.AftVal).Width = CInt(wkstring)
                End If
                If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthSetumei", wkstring) = 0 And wkstring <> "" Then
                    spd1_Sheet1.Columns(enmCol.Setumei).Width = CInt(wkstring)
                End If

            End If
            ' Puts the form in code-entry mode: grid hidden, function keys F5 to F11 out of use,
            ' focus on txtCd.
            SubChangeMode(MyMode.Init)   '画面モード変更   

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            errMsg = ex.Message & vbCrLf & vbCrLf _
                   & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                   & objStack.GetMethod.Name
        Finally
            If errMsg <> "" Then
                MessageBox.Show(errMsg, "仕入先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 画面クローズ時
    ''' </summary>
    ''' <remarks> </remarks>
    Private Sub FRM_MR42_001_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ''保存したい情報を書き込む
        'フォーム
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", CInt(Me.WindowState))
        ' Bounds are saved even when the form is maximized or minimized; Load reads them back only
        ' when the saved state is neither.
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", Me.Width)
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", Me.Height)
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", Me.Top)
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", Me.Left)
        'メイングリッド
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthMain", CStr(spd1_Sheet1.Columns(enmCol.MainVal).Width))
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthSub", CStr(spd1_Sheet1.Columns(enmCol.AftVal).Width))
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "ColWidthSetumei", CStr(spd1_Sheet1.Columns(enmCol.Setumei).Width))
    End Sub

    ''' <summary>
    ''' キー操作定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FRM_MR42_001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Keys pressed while a custom drop-down is open, or while the form is disabled during
        ' loading, are left alone.
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) = True Then Exit Sub
        If Me.Enabled = False Then Exit Sub

        Select Case e.KeyCode
            ''全てのコントロール 
            Case System.Windows.Forms.Keys.Enter
                Select Case Me.ActiveControl.Name
                End Select
        End Select

    End Sub

#End Region

#Region " 自分で作成したサブルーチン "


    ''' <summary>
    ''' 画面項目定義
    ''' </summary>
    ''' <returns>0:正常、0以外:エラー</returns>
    ''' <remarks></remarks>
    Private Function SetSpdDefine() As Integer
        Dim errMsg As String = ""
        ' Stays -255 unless every step below succeeds; the constructor treats any non-zero value
        ' as failure.
        Dim retValue As Integer = -255

        Try
            'スプレッドの外観決定
            spd1.TabStripPolicy = FarPoint.Win.Spread.TabStripPolicy.Always
            SpdComm.SetFocusIndicator(spd1)                     'フォーカス枠
            SpdComm.ChangeInputmap(spd1)                        'フォーカス制御

            '選択をアクティブセルのみに変更
            spd1.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.None

            'セルの選択単位と選択方法を設定する
            spd1.ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
            'ツールチップ表示
            spd1.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Floating
            '   セルの選択単位：１セル
            With spd1.ActiveSheet.Models.Selection
                .SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
                .SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Cell
            End With

            'スプレッドの編集不可・選択可
            spd1.ActiveSheet.OperationMode = FarPoint.Win.Spread.OperationMode.Normal

            'セルタイプを設定
            '   テキスト
            If SpdComm.AddNamedStyle_Text(spd1, C_STYLENAME_TEXT, errMsg, 255, True, _
                                          FarPoint.Win.Spread.CellHorizontalAlignment.Left, FarPoint.Win.Spread.CellVerticalAlignment.Center) <> 0 Then Exit Try
            '   数字
            If SpdComm.AddNamedStyle_Currency(spd1, C_STYLENAME_INTEGER, 0, 0, 999999999, True, _
                                              errMsg, True, True, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, _
                                              FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.Yes) _
                                              <> 0 Then Exit Try


            'ヘッダーに項目名を設定
            With spd1_Sheet1
                ' Copies each row's caption from column 1 into the row header, so the caption
                ' stays visible after column 1 is hidden.
                For iRow As Integer = 0 To .RowCount - 1
                    .RowHeader.Cells(iRow, 0).Text = .Cells(iRow, 1).Text
                Next
            End With
            ' Column 0 still holds the field names MoveRecord reads through Cells(iRow, 0).Text;
            ' hiding it does not remove them.
            spd1_Sheet1.Columns(0).Visible = False
            spd1_Sheet1.Columns(1).Visible = False
            ' Marks the description column with the locked background colour.
            spd1_Sheet1.Columns(enmCol.Setumei).BackColor = CtlDef.lockedBackColor

            retValue = 0

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            errMsg = ex.Message & vbCrLf & vbCrLf _
                   & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                   & objStack.GetMethod.Name
        Finally
            If errMsg <> "" Then
                MessageBox.Show(errMsg, "仕入先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return retValue
    End Function

    ''' <summary>
    ''' 画面状態に応じて、コントロールのプロパティを設定します。
    ''' </summary>
    ''' <param name="PI_Mode">画面状態</param>
    ''' <remarks></remarks>
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)
        Dim errMsg As String = ""


        Try
            ' Each mode sets only the controls it lists, so Show relies on Init having already set
            ' the panels and buttons.
            Select Case PI_Mode
                Case MyMode.InitErr

                    ' After an error the whole data panel is hidden and F5 to F11 are put out of
                    ' use.
                    Me.pnl1.Visible = False
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.OutOfUse)

                Case MyMode.Init

                    Me.pnl1.Visible = True
                    Me.pnlHd.Visible = True
                    ' The grid stays hidden until MoveRecord has filled it and switches to Show.
                    Me.spd1.Visible = False

                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    Me.ActiveControl = txtCd

                ' Only reveals the grid; labels, buttons and focus are handled by MoveRecord.
                Case MyMode.Show
                    Me.spd1.Visible = True
                Case Else
                    ' An unknown mode only builds a message; m_mode is still set to it below.
                    errMsg = "入力パラメータが不正です。PI_Mode = " & PI_Mode
            End Select

            Me.m_mode = PI_Mode

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            errMsg = ex.Message & vbCrLf & vbCrLf _
                   & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                   & objStack.GetMethod.Name
        Finally
            If errMsg <> "" Then
                MessageBox.Show(errMsg, "仕入先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' 一覧を表示する。
    ''' </summary>
    ''' <returns>0：終了、0以外：エラー</returns>
    ''' <remarks></remarks>
    Private Function FncShowItiran() As Integer

        Dim errMsg As String = ""
        ' Returns 0 once the background work has been started, not when it has finished.
        Dim retValue As Integer = -255


        Try
            ' The form stays disabled with the wait cursor and progress display after this method
            ' returns; only the Catch below undoes them here.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            'プログレスバー表示
            Ani_ProgressRev1.StartDsp()

            ' Removes every grid row, so MoveRecord's loop over RowCount has nothing to fill until
            ' rows are added again.
            spd1_Sheet1.RowCount = 0

            '一覧を表示する処理の実行
            bgWorkerHyoji.RunWorkerAsync()

            retValue = 0

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            errMsg = ex.Message & vbCrLf & vbCrLf _
                   & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                   & objStack.GetMethod.Name
            ' Restores the form when starting the work fails, then Finally switches the screen to
            ' InitErr.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()
        Finally
            If errMsg <> "" Then
                MessageBox.Show(errMsg, "仕入先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                SubChangeMode(MyMode.InitErr)
            End If
        End Try

        Return retValue
    End Function

    ''' <summary>
    ''' F5:制御
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF5Syori()

    End Sub

    ''' <summary>
    ''' F6:制御
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF6Syori()

        Dim errMsg As String = ""

        Try

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            errMsg = ex.Message & vbCrLf & vbCrLf _
                   & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                   & objStack.GetMethod.Name
        Finally
            ' Finally re-enables the form, restores the cursor and ends the progress display,
            ' which undoes what FncShowItiran sets.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            'プログレスバー消去
            Ani_ProgressRev1.EndDsp()
            If errMsg <> "" Then
                MessageBox.Show(errMsg, "仕入先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' F7:制御
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF7Syori()

    End Sub

    ''' <summary>
    ''' F8:制御
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF8Syori()

    End Sub

    ''' <summary>
    ''' F9:制御
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF9Syori()
    End Sub

    ''' <summary>
    ''' F10:制御
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF10Syori()

    End Sub

    ''' <summary>
    ''' F11:制御
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF11Syori()
    End Sub

    ''' <summary>
    ''' [表示]ボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnHyoji_Click(sender As System.Object, e As System.EventArgs) Handles btnHyoji.Click
        Dim errMsg As String = ""

        Try
            ' An empty code opens the lookup on txtCd, as though Space had been pressed; a chosen
            ' code then comes back through txtCd_SansyoSelected, which loads the data.
            If txtCd.Text <> "" Then
                ShowData()
            Else
                txtCd.ShowSansyo(New KeyEventArgs(Keys.Space))
            End If

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            errMsg = ex.Message & vbCrLf & vbCrLf _
                   & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                   & objStack.GetMethod.Name
        Finally
            ' Whatever path ran, the form is left enabled with the normal cursor and the progress
            ' display ended.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            'プログレスバー消去
            Ani_ProgressRev1.EndDsp()
            If errMsg <> "" Then
                MessageBox.Show(errMsg, "仕入先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the history for the code in txtCd and shows its last entry, or clears the header and
    ''' hides the grid when nothing is found.
    ''' </summary>
    Private Sub ShowData()
        Dim errMsg As String = ""

        Try
            ' A negative result leaves at once, and Finally shows any message GetData put into
            ' errMsg.
            If MDL_MR42_001.GetData(txtCd.Text, m_ds, errMsg) < 0 Then Exit Sub
            ' An empty first table counts as no history: the labels are cleared, both buttons
            ' disabled and focus returned to the code with its text selected, so the next code can
            ' be typed over it.
            If m_ds.Tables(0).Rows.Count = 0 Then
                Me.lblLogFl.Text = ""
                Me.lblInpman.Text = ""
                Me.txtUpdTime.Text = ""
                lblCounter.Text = "  0 /   0"
                Me.btnAfter.Enabled = False
                Me.btnPrev.Enabled = False
                Me.spd1.Visible = False
                MessageBox.Show("変更履歴はありませんでした", "仕入先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Information)

                'コード入力
                Me.ActiveControl = txtCd
                txtCd.SelectAll()
                Exit Sub
            End If

            ' The two tables are kept in fields so that the previous and next buttons can navigate
            ' without fetching the data again.
            m_dtMain = m_ds.Tables("Main")
            m_dtSub = m_ds.Tables("Sub")
            ' Every load opens at the last row of Main, with the next button disabled.
            MoveRecord(enmRec.EndRec)


        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            errMsg = ex.Message & vbCrLf & vbCrLf _
                   & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                   & objStack.GetMethod.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            'プログレスバー消去
            Ani_ProgressRev1.EndDsp()
            If errMsg <> "" Then
                MessageBox.Show(errMsg, "仕入先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Moves m_rowIdx as PI_iti asks and redraws everything for that row; when the move is not
    ''' possible it exits before redrawing, so the screen keeps showing the same entry.
    ''' </summary>
    Private Sub MoveRecord(ByVal PI_iti As enmRec)
        Dim errMsg As String = ""

        Try
            Select Case PI_iti
                Case enmRec.PrevRec
                    '前のレコード
                    If m_rowIdx <> 0 Then
                        m_rowIdx -= 1
                    Else
                        btnPrev.Enabled = False
                        Exit Sub
                    End If
                Case enmRec.NextRec
                    '次のレコード
                    If m_rowIdx <> m_dtMain.Rows.Count - 1 Then
                        m_rowIdx += 1
                    Else
                        btnAfter.Enabled = False
                        Exit Sub
                    End If
                Case enmRec.TopRec
                    '先頭
                    If m_dtMain.Rows.Count <> 0 Then
                        m_rowIdx = 0
                    Else
                        Exit Sub
                    End If

                Case Else
                    '末尾
                    If m_dtMain.Rows.Count <> 0 Then
                        m_rowIdx = m_dtMain.Rows.Count - 1
                    Else
                        Exit Sub
                    End If
            End Select

            Dim drMain As DataRow = m_dtMain.Rows(m_rowIdx)

            ' LOG_FL chooses the caption, colour and column layout. The later steps branch on
            ' lblLogFl.Text rather than on LOG_FL, so any other value keeps the label and columns
            ' left by the entry shown before.
            Select Case CType(drMain.Item("LOG_FL"), MstDef.defLogFl)
                Case MstDef.defLogFl.Add
                    Me.lblLogFl.Text = "新規"
                    Me.lblLogFl.ForeColor = Color.Blue
                    ' New and deleted entries have no after-change values, so only the main column
                    ' is shown, captioned for what it holds.
                    spd1_Sheet1.Columns(enmCol.AftVal).Visible = False
                    spd1_Sheet1.Columns(enmCol.MainVal).Label = "新規登録"
                Case MstDef.defLogFl.UpdBefore
                    Me.lblLogFl.Text = "変更"
                    Me.lblLogFl.ForeColor = Color.Green
                    spd1_Sheet1.Columns(enmCol.AftVal).Visible = True
                    spd1_Sheet1.Columns(enmCol.MainVal).Label = "変更前"
                Case MstDef.defLogFl.Del
                    Me.lblLogFl.Text = "削除"
                    Me.lblLogFl.ForeColor = Color.Red
                    spd1_Sheet1.Columns(enmCol.AftVal).Visible = False
                    spd1_Sheet1.Columns(enmCol.MainVal).Label = "削除内容"
            End Select

            Dim drSubAft As DataRow = Nothing
            'サブがある場合の処理
            If lblLogFl.Text = "変更" Then
                ' The after-change row is the Sub row whose CNTER equals this row's NEW_CNTER; for
                ' example NEW_CNTER 17 gives the filter "CNTER = 17" and the first match is used.
                ' With no match drSubAft stays Nothing and the after column is not refilled.
                Dim dr() = m_dtSub.Select("CNTER = " & CInt(drMain.Item("NEW_CNTER")))
                If dr.Length > 0 Then
                    drSubAft = dr(0)
                End If
            End If

            Dim drMainBef As DataRow = Nothing
            '変更の場合と削除の場合、1つ前のレコードの内容を取得する
            If m_rowIdx <> 0 AndAlso
               (lblLogFl.Text = "変更" Or lblLogFl.Text = "削除") Then
                ' For a change or a delete that is not the first entry, the previous Main row is
                ' the baseline for highlighting. When that previous entry was itself a change, it
                ' is replaced by its after-change Sub row, so values are compared with what the
                ' earlier change set them to.
                drMainBef = m_dtMain.Rows(m_rowIdx - 1)
                Dim iLF As MstDef.defLogFl = CType(drMainBef.Item("LOG_FL"), MstDef.defLogFl)
                Select Case iLF
                    Case MstDef.defLogFl.Add
                        'なにもしない
                    Case MstDef.defLogFl.UpdBefore
                        '１つ前のAFTER情報をとりだす
                        Dim dr() = m_dtSub.Select("CNTER = " & CInt(drMainBef.Item("NEW_CNTER")))
                        If dr.Length > 0 Then
                            drMainBef = dr(0)
                        End If
                    Case MstDef.defLogFl.Del
                        'なにもしない
                End Select
            End If

            'データ表示
            For iRow As Integer = 0 To spd1_Sheet1.RowCount - 1
                ' The hidden field name keys every lookup, so each name in column 0 must be a
                ' column of Main, and of Sub when an after row exists; a missing name throws and
                ' ends the redraw through the Catch.
                Dim fldNm As String = spd1_Sheet1.Cells(iRow, 0).Text

                'メイン
                spd1_Sheet1.Cells(iRow, enmCol.MainVal).Text = drMain.Item(fldNm).ToString
                ' Two code fields are shown with a related name in parentheses, for example a code
                ' 123 appears as "123 (name)". The highlighting below compares only the raw field
                ' values, not this combined text.
                Select Case fldNm
                    Case "EIG_TNT_CD"
                        spd1_Sheet1.Cells(iRow, enmCol.MainVal).Text = drMain.Item(fldNm).ToString & " (" & drMain.Item("EIG_TNT_NM").ToString & ")"
                    Case "SOUSAI_TOKSK_CD"
                        spd1_Sheet1.Cells(iRow, enmCol.MainVal).Text = drMain.Item(fldNm).ToString & " (" & drMain.Item("TOKSK_RM").ToString & ")"
                    Case Else
                        spd1_Sheet1.Cells(iRow, enmCol.MainVal).Text = drMain.Item(fldNm).ToString
                End Select
                '1. サブありの場合（変更後）

                If Not drSubAft Is Nothing Then
                    Select Case fldNm
                        Case "EIG_TNT_CD"
                            spd1_Sheet1.Cells(iRow, enmCol.AftVal).Text = drSubAft.Item(fldNm).ToString & " (" & drSubAft.Item("EIG_TNT_NM").ToString & ")"
                        Case "SOUSAI_TOKSK_CD"
                            spd1_Sheet1.Cells(iRow, enmCol.AftVal).Text = drSubAft.Item(fldNm).ToString & " (" & drSubAft.Item("TOKSK_RM").ToString & ")"
                        Case Else
                            spd1_Sheet1.Cells(iRow, enmCol.AftVal).Text = drSubAft.Item(fldNm).ToString
                    End Select

                    ' メインと異なるフィールドは、変更後を赤系で表示
                    If drMain.Item(fldNm).ToString <> drSubAft.Item(fldNm).ToString Then
                        With spd1_Sheet1.Cells(iRow, enmCol.AftVal)
                            .BackColor = Color.MistyRose
                            .ForeColor = Color.Red
                        End With
                    Else
                        With spd1_Sheet1.Cells(iRow, enmCol.AftVal)
                            .BackColor = Color.White
                            .ForeColor = Color.Black
                        End With
                    End If

                End If


                '2.１つ前のレコードの内容と違っている場合（変更前）
                If Not drMainBef Is Nothing Then
                    ' Main cells whose value differs from the baseline entry turn blue on light
                    ' cyan; every other case resets them to white and black, so colours from the
                    ' last entry are never left behind.
                    If drMain.Item(fldNm).ToString <> drMainBef.Item(fldNm).ToString Then
                        With spd1_Sheet1.Cells(iRow, enmCol.MainVal)
                            .BackColor = Color.LightCyan
                            .ForeColor = Color.Blue
                        End With
                    Else
                        With spd1_Sheet1.Cells(iRow, enmCol.MainVal)
                            .BackColor = Color.White
                            .ForeColor = Color.Black
                        End With
                    End If
                Else
                    '１つ前がない場合はデフォルトカラー
                    With spd1_Sheet1.Cells(iRow, enmCol.MainVal)
                        .BackColor = Color.White
                        .ForeColor = Color.Black
                    End With
                End If

            Next

            ' Current position and total, each padded to three characters; the fifth of twelve
            ' rows gives "  5/ 12".
            Me.lblCounter.Text = String.Format("{0,3}", m_rowIdx + 1) & "/" & String.Format("{0,3}", m_dtMain.Rows.Count)

            ' For a change with a matching after-change row, the operator and time come from that
            ' row, because it records who made the change and when.
            If CInt(drMain.Item("LOG_FL")) = MstDef.defLogFl.UpdBefore AndAlso drSubAft IsNot Nothing Then
                ''変更のときは変更後の情報
                Me.lblInpman.Text = drSubAft.Item("INP_NM").ToString
                ' The invariant culture keeps "/" and ":" as separators on any machine; CDate
                ' throws on a null MNT_YMD, and the Catch then reports it.
                Me.txtUpdTime.Text = CDate(drSubAft.Item("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Else
                Me.lblInpman.Text = drMain.Item("INP_NM").ToString
                Me.txtUpdTime.Text = CDate(drMain.Item("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            End If
            ' Each button's state is worked out again from the new index, so reaching either end
            ' disables the matching button straight away.
            If m_rowIdx = 0 Then
                Me.btnPrev.Enabled = False
            Else
                Me.btnPrev.Enabled = True
            End If

            If m_rowIdx = m_dtMain.Rows.Count - 1 Then
                Me.btnAfter.Enabled = False
            Else
                Me.btnAfter.Enabled = True
            End If

            ' The grid becomes visible only after a redraw that did not throw, and the Finally
            ' below uses that visibility to choose where focus goes.
            SubChangeMode(MyMode.Show)   '画面モード変更  

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            errMsg = ex.Message & vbCrLf & vbCrLf _
                   & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                   & objStack.GetMethod.Name
        Finally
            If errMsg <> "" Then
                MessageBox.Show(errMsg, "仕入先履歴照会", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ' After a successful redraw focus moves to the grid; otherwise it goes back to the
            ' code with its text selected.
            If Me.spd1.Visible = True Then
                ActiveControl = spd1
            Else
                'コード入力へ
                Me.ActiveControl = txtCd
                txtCd.SelectAll()
            End If
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Enter with a code loads the history directly; Handled stops the key from being processed any
    ''' further.
    ''' </summary>
    Private Sub txtCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCd.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.Handled = True
            ' Enter on an empty code does nothing here.
            If txtCd.Text <> "" Then
                ShowData()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when a code is picked in the lookup, including one opened from btnHyoji_Click.
    ''' </summary>
    Private Sub txtCd_SansyoSelected(ByRef sender As Object, Cd As String) Handles txtCd.SansyoSelected
        If txtCd.Text <> "" Then
            ShowData()
        End If
    End Sub

    ''' <summary>
    ''' One step toward the end of Main; MoveRecord disables this button once the last row is
    ''' reached.
    ''' </summary>
    Private Sub btnAfter_Click(sender As System.Object, e As System.EventArgs) Handles btnAfter.Click
        MoveRecord(enmRec.NextRec)
    End Sub

    ''' <summary>
    ''' One step toward the start of Main; MoveRecord disables this button at index 0.
    ''' </summary>
    Private Sub btnPrev_Click(sender As System.Object, e As System.EventArgs) Handles btnPrev.Click
        MoveRecord(enmRec.PrevRec)
    End Sub

End Class

' Drives the form's two views: the spreadsheet list panel (pnl1 with spdMaster) and the
' single-record panel (pnlKobetu). It switches between them and, through SubChangeMode, sets which
' function-key buttons F5–F11 can be used in each mode; SubChangeMode also records the mode in
' m_mode. List editing works by laying one floating editor control over the active cell. EnterCell
' and ShowEditor choose and place it, LeaveCell hides it, and scroll and resize events call
' ResizeEditor to keep it over the cell. The fields m_curRow, m_curCol, m_curEditor and
' m_SpdMouseDownFlg carry this state from one event handler to the next.
Imports FarPoint.Win.Spread
Imports GrapeCity.Win.Editors

Partial Public Class FRM_M42_001
    Inherits MiteRio.FRM_COM01_001


    ''' <summary>
    ''' Sets the edit state of column 95 for each row from PI_FirstRow to PI_LastRow inclusive,
    ''' based on columns 41 and 93. Returns 0 on success. On an exception it returns -255 and puts
    ''' the message in PO_ErrMsg. If PI_FirstRow is greater than PI_LastRow, nothing changes and 0
    ''' is returned.
    ''' </summary>
    Private Function SetSpdCellLock_ByLine_FBTesu(ByVal PI_FirstRow As Integer, ByVal PI_LastRow As Integer, ByRef PO_ErrMsg As String) As Integer
        Dim RtnVal As Integer = -255
        Dim i As Integer
        Dim Catch_err As Exception
        Dim st As StackTrace
        Dim sf As StackFrame
        ' Each Point holds the column in X and the row in Y, so later calls read .Y as the row and
        ' .X as the column.
        Dim UnLockCells As New List(Of Point)
        Dim LockCells As New List(Of Point)

        Try
            PO_ErrMsg = ""

            ' The rows are sorted into two lists first and the cell states are applied afterwards,
            ' so no cell is changed while the rows are still being read.
            For i = PI_FirstRow To PI_LastRow

                ' Only rows whose column 41 converts to 1 are touched. An empty cell converts to
                ' 0, so such rows are skipped and keep their current state.
                If CType(spdMaster.ActiveSheet.Cells(i, 41).Value, Integer) = 1 Then
                    ' An empty column 93 also converts to 0, so that row goes into the first list.
                    ' For example, a row with 41 = 1 and 93 empty lands in UnLockCells.
                    If CType(spdMaster.ActiveSheet.Cells(i, 93).Value, Integer) = 0 Then
                        UnLockCells.Add(New Point(95, i))
                    Else
                        LockCells.Add(New Point(95, i))
                    End If
                End If

            Next i

            Dim spd As FpSpread
            Dim sv As SheetView

            For i = 0 To UnLockCells.Count - 1
                spd = spdMaster
                sv = spd.ActiveSheet
                ' Cells collected in UnLockCells get UnEditable_Skip.
                SpdComm.SetCellState(sv, UnLockCells(i).Y, UnLockCells(i).X, SpdComm.genmCellState.UnEditable_Skip)
                spd.ActiveSheet = sv
            Next i
            For i = 0 To LockCells.Count - 1
                spd = spdMaster
                sv = spd.ActiveSheet
                ' Cells collected in LockCells get Editable_NoSkip.
                SpdComm.SetCellState(sv, LockCells(i).Y, LockCells(i).X, SpdComm.genmCellState.Editable_NoSkip)
                spd.ActiveSheet = sv
            Next i

            RtnVal = 0
        Catch ex As Exception
            Catch_err = ex
            ' Frame 0 of a StackTrace built here is the current method, so the message names this
            ' method's declaring type and name.
            st = New StackTrace()
            sf = st.GetFrame(0)

            PO_ErrMsg = Catch_err.Message & vbNewLine & vbNewLine _
                        & sf.GetMethod.ReflectedType.ToString & vbNewLine _
                        & sf.GetMethod.Name
        End Try

        Return RtnVal

    End Function

    ''' <summary>
    ''' モードに対して、ボタンの使用可否を設定する
    ''' </summary>
    ''' <param name="PI_Mode"></param>
    Private Sub SubChangeMode(PI_Mode As MyMode)

        Dim ErrMsg As String = ""

        Try

            ' Each case sets F5–F11 for one screen mode. Buttons tied to permissions depend on the
            ' m_kengenHyj, m_kengenAdd, m_kengenEdt and m_kengenDel flags.
            Select Case PI_Mode
                ' Error state: both panels are hidden and every function button from F5 to F11 is
                ' disabled.
                Case MyMode.InitErr
                    pnlKobetu.Visible = False
                    pnl1.Visible = False
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                Case MyMode.ItiranInit
                    ' In the list mode the F8 button is labelled as the switch to the
                    ' single-record view.
                    btnF8.Text = "個別表示"
                    If m_kengenHyj = True Then
                        btnHyoji.Enabled = True
                    Else
                        btnHyoji.Enabled = False
                    End If
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    If m_kengenHyj = True Then
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    End If
                    If m_kengenAdd = True Then
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)
                    End If

                Case MyMode.ItiranChanged
                    ' Only ever enables F5, and only if it is currently disabled and at least one
                    ' of the add, edit or delete flags is set. Every other button keeps the state
                    ' an earlier mode gave it.
                    If btnF5.Enabled = False Then
                        If m_kengenAdd = True Or m_kengenEdt = True Or m_kengenDel = True Then
                            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse)
                        Else
                            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                        End If
                    End If

                Case MyMode.KobetuInit
                    ' In the single-record mode the F8 button is labelled as the switch back to
                    ' the list.
                    btnF8.Text = "一覧表示"
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    If m_kengenHyj = True Then
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    End If
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                Case MyMode.KobetuAdd
                    If m_kengenAdd = True Then
                        SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    End If
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    If m_kengenHyj = True Then
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    End If
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                Case MyMode.KobetuEdit
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.CanUse)
                    If m_kengenDel = True Then
                        SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    End If
                    If m_kengenHyj = True Then
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    End If
                    If m_kengenAdd = True Then
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)
                    End If

                Case MyMode.KobetuEditChanged
                    ' Like ItiranChanged, this case can only turn F5 on, here only when the edit
                    ' flag is set. It never disables the button.
                    If btnF5.Enabled = False Then
                        If m_kengenEdt = True Then
                            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse)
                        End If
                    End If

                Case Else
                    ' An unknown mode only produces a message. Below, m_mode is still set to the
                    ' value that was passed in.
                    ErrMsg = "入力パラメータが不正です。" & vbNewLine _
                                & "PI_Mode = " & CType(PI_Mode, Integer) & "  SubChangeModeプロシージャ"
            End Select

            m_mode = PI_Mode

        Catch ex As Exception
            Dim Catch_err As Exception = ex
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)

            ErrMsg = Catch_err.Message & vbNewLine & vbNewLine _
                        & sf.GetMethod.ReflectedType.ToString & vbNewLine _
                        & sf.GetMethod.Name

        Finally
            ' The message box is shown from Finally, so both the invalid-mode text and a caught
            ' exception reach the user.
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Sub


    ''' <summary>
    ''' 一覧パネル表示
    ''' </summary>
    Private Function ShowItiranPanel() As Integer

        Dim ErrMsg As String = ""
        Dim RtnVal As Integer = -255

        Try

            ' The target is set before anything else, so handlers that run during the rebuild
            ' below already see the list view as current.
            m_curTaisyo = enmTaisyo.Itiran

            ' All buttons are disabled while the list is rebuilt. If anything fails before
            ' ItiranInit at the end, they stay disabled.
            SubChangeMode(MyMode.InitErr)

            spdMaster.ActiveSheetIndex = 0
            radSearchNm.Checked = True
            txtJoken.Text = ""
            lblCurrentName.Text = ""

            ' Every inline editor is hidden, so no editor is left floating over the grid once the
            ' rows are cleared.
            txtItiranMstCd.Visible = False
            txtItiranCd.Visible = False
            txtItiranStr.Visible = False
            cboItiranCombo.Visible = False
            txtItiranDate.Visible = False
            txtItiranKm.Visible = False
            txtItiranNum.Visible = False
            cboItiranKeisyoNm.Visible = False
            txtItiranYayoiHjo.Visible = False
            txtItiranBugyoTorisk.Visible = False
            txtItiranDaijinHjo.Visible = False

            spdMaster.ActiveSheet.RowCount = 0

            If SpdAddRow() < 0 Then
                ' When no row could be added, Exit Try skips the rest. RtnVal stays at -255, the
                ' buttons stay in the InitErr state, and this method shows no message.
                Exit Try
            End If

            ' Putting the active cell on column 4 with Top/Left scrolls the grid back to its
            ' top-left corner. Activating column 1 with Nearest then leaves the view where it is.
            spdMaster.ActiveSheet.SetActiveCell(0, 4)
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)
            spdMaster.ActiveSheet.SetActiveCell(0, 1)
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)

            ' With -1, the first real cell entered always counts as a new row, so its name and
            ' description get refreshed.
            m_curRow = -1

            pnl1.Visible = True
            ' The visible panel is docked to fill the form and the hidden one is undocked, so only
            ' one panel takes up the client area.
            pnl1.Dock = DockStyle.Fill
            pnlKobetu.Visible = False
            pnlKobetu.Dock = DockStyle.None

            Me.ActiveControl = txtJoken


            ' Runs last, so the buttons are enabled only after the panel is fully set up.
            SubChangeMode(MyMode.ItiranInit)

            RtnVal = 0

        Catch ex As Exception
            Dim Catch_err As Exception = ex
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)

            ErrMsg = Catch_err.Message & vbNewLine & vbNewLine _
                        & sf.GetMethod.ReflectedType.ToString & vbNewLine _
                        & sf.GetMethod.Name

            ' Any exception puts the form back into the all-disabled error state.
            SubChangeMode(MyMode.InitErr)
        Finally

            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return RtnVal

    End Function


    ' 個別パネル表示
    ''' <summary>
    ''' 個別パネル表示
    ''' </summary>
    ''' <param name="PI_Cd"></param>
    Private Function ShowKobetuPanel(PI_Cd As String) As Integer

        Dim ErrMsg As String = ""
        Dim RtnVal As Integer = -255

        Try

            ' Leading and trailing spaces are removed, so a code made only of blanks is treated as
            ' empty below.
            PI_Cd = Trim(PI_Cd)      ' 先頭空白対応 2020/11/12
            m_curTaisyo = enmTaisyo.Kobetu

            KobetuInitContorl()

            ' Uses the GrapeCity IME helper so the reading typed into txtNm1 is written to txtKm
            ' as hiragana.
            ImeComp.SetReadingStringOutput(txtNm1, New GrapeCity.Win.Editors.ReadingStringOutput(txtKm, GrapeCity.Win.Editors.ReadingStringOutputMode.Hiragana))

            pnl1.Visible = False
            pnl1.Dock = DockStyle.None

            pnlKobetu.Visible = True
            pnlKobetu.Dock = DockStyle.Fill

            SubChangeMode(MyMode.KobetuInit)

            Me.ActiveControl = txtCd

            SubChangeMode(MyMode.KobetuInit)

            ' With a code given, it is placed in txtCd and focus moves on to the next tab stop, as
            ' if the user had typed the code and tabbed out. With no code, the focus stays on the
            ' empty txtCd.
            If PI_Cd <> "" Then
                txtCd.Text = PI_Cd
                Me.SelectNextControl(txtCd, True, True, True, True)

            End If

            RtnVal = 0

        Catch ex As Exception
            Dim Catch_err As Exception = ex
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)

            ErrMsg = Catch_err.Message & vbNewLine & vbNewLine _
                        & sf.GetMethod.ReflectedType.ToString & vbNewLine _
                        & sf.GetMethod.Name

            ' On failure the form drops into the error mode with both panels hidden, and -255 is
            ' returned.
            SubChangeMode(MyMode.InitErr)


        Finally

            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return RtnVal

    End Function


    ''' <summary>
    ''' 一覧・個別表示ボタン押下時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnHyoji_Click(sender As Object, e As EventArgs) Handles btnHyoji.Click

        FncShowItiran()

    End Sub

    ''' <summary>
    ''' 一覧のコードテキストダブルクリック時の処理。個別パネルを表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtItiranCd_DoubleClick(sender As Object, e As EventArgs) Handles txtItiranCd.DoubleClick

        SubF8Syori()

    End Sub


    ''' <summary>
    ''' スプレットダブルクリック時の処理。ボーダー部の場合はコードテキストと同じ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles spdMaster.CellDoubleClick

        ' Only a double-click on column 2 opens the record. Double-clicks on other columns are
        ' ignored.
        If e.Column = 2 Then
            SubF8Syori()
        End If

    End Sub

    ''' <summary>
    ''' セルボタン押下時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_ButtonClicked(sender As Object, e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles spdMaster.ButtonClicked

        ' After a cell button is pressed, the row is recoloured and the list moves to the changed
        ' mode, which can enable F5.
        SetLineBackColor(e.Row)
        SubChangeMode(MyMode.ItiranChanged)

    End Sub

    ''' <summary>
    ''' 列幅が変わった時の処理。編集可能セルがある場合はサイズ再設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_ColumnWidthChanged(sender As Object, e As FarPoint.Win.Spread.ColumnWidthChangedEventArgs) Handles spdMaster.ColumnWidthChanged

        ResizeEditor()

    End Sub

    ''' <summary>
    ''' 行の高さが変わった時の処理。編集可能セルがある場合はサイズ再設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_RowHeightChanged(sender As Object, e As FarPoint.Win.Spread.RowHeightChangedEventArgs) Handles spdMaster.RowHeightChanged

        ResizeEditor()

    End Sub

    ''' <summary>
    ''' スプレットにフォーカスが来た時の処理１
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_Enter(sender As Object, e As EventArgs) Handles spdMaster.Enter

        ' m_SpdMouseDownFlg is true when a mouse press caused the focus to arrive. Focus is moved
        ' on to the floating editor only when it arrived some other way, such as by keyboard, and
        ' the editor is visible and enabled.
        If m_SpdMouseDownFlg = False Then
            If m_curEditor IsNot Nothing Then
                If m_curEditor.Visible = True Then
                    If m_curEditor.Enabled = True Then
                        Me.ActiveControl = m_curEditor
                    End If
                End If
            End If
        End If
        ' The flag is cleared after each use, so one mouse press affects only the next focus or
        ' cell entry.
        m_SpdMouseDownFlg = False

        ShowSetumei(m_curRow, m_curCol)

    End Sub

    ''' <summary>
    '''  セルをカレントしたときの処理（セル参照）２
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_EnterCell(sender As Object, e As FarPoint.Win.Spread.EnterCellEventArgs) Handles spdMaster.EnterCell

        m_SpdMouseDownFlg = False

        ' ShowEditor already sets m_curRow for any in-bounds cell. The check below therefore
        ' normally fires only when ShowEditor returned before updating it.
        ShowEditor(e.Row, e.Column)

        If m_curRow <> e.Row Then
            SetCurrentName(e.Row)
        End If

    End Sub

    ''' <summary>
    ''' スプレット上のキー押下時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_KeyDown(sender As Object, e As KeyEventArgs) Handles spdMaster.KeyDown

        FncItiranKeyDown(sender, e)

    End Sub

    ''' <summary>
    '''  セルをカレントしなくなったときの処理（セル参照）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles spdMaster.LeaveCell

        ' The editor is hidden whenever the active cell is left. EnterCell then calls ShowEditor
        ' for the new cell.
        HideEditor(True)

    End Sub

    ''' <summary>
    '''  スクロールで表示列が変わった時の処理（セル参照）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_LeftChange(sender As Object, e As FarPoint.Win.Spread.LeftChangeEventArgs) Handles spdMaster.LeftChange

        If m_curEditor IsNot Nothing Then
            ' Frozen columns do not move during horizontal scrolling, so the editor is moved only
            ' when the current column is past the frozen ones.
            If m_curCol >= spdMaster.ActiveSheet.FrozenColumnCount Then
                ResizeEditor()
            End If
        End If

    End Sub

    ''' <summary>
    ''' スプレットをクリックしたときのフラグ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_MouseDown(sender As Object, e As MouseEventArgs) Handles spdMaster.MouseDown

        m_SpdMouseDownFlg = True

    End Sub

    ''' <summary>
    '''  スクロールで表示行が変わった時の処理（セル参照）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub spdMaster_TopChange(sender As Object, e As FarPoint.Win.Spread.TopChangeEventArgs) Handles spdMaster.TopChange

        If m_curEditor IsNot Nothing Then
            ' The same rule applies vertically: an editor on a frozen row stays where it is during
            ' vertical scrolling.
            If m_curRow >= spdMaster.ActiveSheet.FrozenRowCount Then
                ResizeEditor()
            End If
        End If

    End Sub

    ''' <summary>
    ''' エディットコントロール表示
    ''' </summary>
    ''' <param name="PI_Row"></param>
    ''' <param name="PI_Col"></param>
    Private Sub ShowEditor(ByVal PI_Row As Integer, ByVal PI_Col As Integer)

        Dim ErrMsg As String = ""

        Try

            ' 枠外の場合は終了
            If PI_Row < 0 Or spdMaster.ActiveSheet.RowCount <= PI_Row Or
                    PI_Col < 0 Or spdMaster.ActiveSheet.ColumnCount <= PI_Col Then
                Exit Sub
            End If

            ' 行が変わったらカレント名称を表示
            If m_curRow <> PI_Row Then
                SetCurrentName(PI_Row)
            End If

            ' セルが変わった場合は説明表示テーブルを参照する
            If m_curCol <> PI_Col Or m_curRow <> PI_Row Then
                m_curCol = PI_Col
                m_curRow = PI_Row
                ShowSetumei(PI_Row, PI_Col)
            End If

            ' The old editor is released only after the bounds check. From here on, any early exit
            ' leaves m_curEditor empty, so Finally gives focus to the grid.
            m_curEditor = Nothing

            spdMaster.ActiveSheet.SetActiveCell(PI_Row, PI_Col)
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)

            ' An empty m_trkCol cell marks a new row, which needs the add permission. Existing
            ' rows need the edit permission, and their m_cdCol code cell is never given an editor.
            If spdMaster.ActiveSheet.Cells(PI_Row, m_trkCol).Text = "" Then
                If m_kengenAdd = False Then Exit Sub
            Else
                If m_kengenEdt = False Then Exit Sub
                If PI_Col = m_cdCol Then Exit Sub
            End If

            ' エディタセット
            Me.SetEditor()
            ' SetEditor may leave no editor for this cell. In that case the cell stays read-only
            ' and focus goes back to the grid.
            If m_curEditor Is Nothing Then Exit Sub

            ' 値設定
            If TypeOf m_curEditor Is GcComboBox Then

            ElseIf TypeOf m_curEditor Is GcNumber Then
                CType(m_curEditor, GcNumber).Value = CDec(spdMaster.ActiveSheet.Cells(PI_Row, PI_Col).Value)

            Else
                m_curEditor.Text = spdMaster.ActiveSheet.Cells(PI_Row, PI_Col).Text

            End If


            ' This editor is always given the cell's display text, whatever branch above handled
            ' its type.
            If m_curEditor.Name = "cboItiranKeisyoNm" Then
                m_curEditor.Text = spdMaster.ActiveSheet.Cells(PI_Row, PI_Col).Text
            End If

            ' The editor is inset by 2 pixels on each side. For a cell at Left 100, Top 50, 80×24,
            ' that gives an editor at 102,52 sized 76×20.
            Dim Wrc As Rectangle = SpdComm.GetCellRectangle(spdMaster, spdMaster.ActiveSheet, PI_Row, PI_Col)
            m_curEditor.Top = Wrc.Top + 2
            m_curEditor.Left = Wrc.Left + 2
            m_curEditor.Width = Wrc.Width - 4
            m_curEditor.Height = Wrc.Height - 4

            m_curEditor.BringToFront()
            ' The editor is shown before it becomes ActiveControl, so focus lands on a visible
            ' control.
            m_curEditor.Show() ' 訳あり：表示しないとカーソルが飛んでしまう
            Me.ActiveControl = m_curEditor

        Catch ex As Exception
            Dim Catch_err As Exception = ex
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)

            ErrMsg = Catch_err.Message & vbNewLine & vbNewLine _
                     & sf.GetMethod.ReflectedType.ToString & vbNewLine _
                     & sf.GetMethod.Name

        Finally
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If m_curEditor IsNot Nothing Then
                Me.ActiveControl = m_curEditor
            Else
                Me.ActiveControl = spdMaster
            End If
        End Try

    End Sub

    ''' <summary>
    ''' エディットコントロールの位置、大きさを再設定する
    ''' </summary>
    Private Sub ResizeEditor()

        ' Recomputes the current cell's rectangle after a scroll or a column or row size change,
        ' and moves the editor to match.
        Dim Wrc As Rectangle = SpdComm.GetCellRectangle(spdMaster, spdMaster.ActiveSheet, m_curRow, m_curCol)

        ' A cell whose rectangle sits at or beyond the left or top edge is treated as out of view,
        ' and the editor is hidden.
        If Wrc.Left <= 0 Or Wrc.Top <= 0 Then
            HideEditor(True)
            Exit Sub
        End If

        ' When no editor is present, for example after it was hidden while scrolled away,
        ' ShowEditor rebuilds it for the current cell instead of just moving it.
        If m_curEditor Is Nothing Then
            ShowEditor(m_curRow, m_curCol)
            Exit Sub
        End If

        ' Uses the same 2-pixel inset as ShowEditor, so a moved editor lines up with a newly shown
        ' one.
        m_curEditor.Top = Wrc.Top + 2
        m_curEditor.Left = Wrc.Left + 2
        m_curEditor.Width = Wrc.Width - 4
        m_curEditor.Height = Wrc.Height - 4

    End Sub

End Class

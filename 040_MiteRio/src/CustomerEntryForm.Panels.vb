' Switches a form between a list view (the spreadsheet grid in pnl1) and a detail view
' (_detailPanel), and sets the F5–F11 function keys from the current mode and the m_kengen*
' permission flags. In list view, one floating editor control is laid over the active grid cell.
' Entering a cell calls ShowEditor, which chooses the editor, copies the cell value into it and
' places it. Scrolling and resizing call ResizeEditor, which moves the editor or hides it. The
' grid events share m_curRow, m_curCol, m_curEditor and m_SpdMouseDownFlg, and each routine
' reports exceptions in one exclamation dialog.
Imports GrapeCity.Win.Editors

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

    ''' <summary>
    ''' 画面モードを切り替える
    ''' </summary>
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)
        ' wkErr gathers any error text, and the Finally block shows it only when it is non-empty.
        ' An invalid mode and a caught exception are therefore reported through the same dialog.
        Dim wkErr As String = ""
        Try
            Select Case PI_Mode
                ' Hides both panels and turns off every function key from F5 to F11.
                ' ShowItiranPanel applies this as a neutral reset before rebuilding the grid, and
                ' both panel routines apply it again on failure.
                Case MyMode.InitErr
                    _detailPanel.Visible = False
                    pnl1.Visible = False
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                ' F6 and F8 are usable, and F5, F7 and F9 are off. F10 and the display button
                ' follow m_kengenHyj, and F11 follows m_kengenAdd. F8's caption is set to the
                ' label that leads to the detail view.
                Case MyMode.ItiranInit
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

                ' This only turns F5 on after a list edit, and only when F5 is still disabled. It
                ' becomes usable if any of the add, edit or delete flags is set. The other keys
                ' keep the states set by ItiranInit.
                Case MyMode.ItiranChanged
                    If btnF5.Enabled = False Then
                        If m_kengenAdd Or m_kengenEdt Or m_kengenDel Then
                            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse)
                        Else
                            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                        End If
                    End If

                ' Only F8, which returns to the list, and the permission-dependent F10 are usable.
                ' Save, delete and add stay off.
                Case MyMode.KobetuInit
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

                ' F5 follows the add permission. F9 (delete) and F11 stay off, and F6 and F8 are
                ' usable.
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

                ' F5 stays off here and is turned on later by KobetuEditChanged. F9 follows
                ' m_kengenDel, F10 follows m_kengenHyj, and F11 follows m_kengenAdd.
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
                    If m_kengenAdd Then
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)
                    End If

                ' Works like ItiranChanged but checks only the edit permission. Without that
                ' permission, F5 is left as it is rather than being explicitly disabled.
                Case MyMode.KobetuEditChanged
                    If btnF5.Enabled = False Then
                        If m_kengenEdt = True Then
                            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse)
                        End If
                    End If

                ' An undefined mode value is not an exception; it becomes a message that the
                ' Finally block shows.
                Case Else
                    wkErr = "入力パラメータが不正です。PI_Mode = " & PI_Mode
            End Select

            ' Stored only after the button states for the requested mode have been applied.
            m_mode = PI_Mode

        Catch ex As Exception
            ' Frame 0 is the currently running method, so the message ends with this class and
            ' method name.
            Dim objError As StackFrame = New StackTrace().GetFrame(0)
            wkErr = ex.Message & vbCrLf & vbCrLf & _
                objError.GetMethod().ReflectedType.ToString & vbCrLf & _
                objError.GetMethod().Name
        Finally
            If wkErr <> "" Then
                MessageBox.Show(wkErr, "得意先登録", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 一覧状態にする
    ''' </summary>
    Private Function ShowItiranPanel() As Integer
        Dim wkErr As String = ""
        ' The return value stays -255 unless every step completes, and 0 means success. If
        ' SpdAddRow fails, the function returns -255 without a message of its own, and the form is
        ' left in the InitErr state set below.
        ShowItiranPanel = -255
        Try
            m_curTaisyo = enmTaisyo.Itiran

            ' Turns every function key off first, so none of them can be used while the list is
            ' being rebuilt.
            SubChangeMode(MyMode.InitErr)

            ' Sheet 0 is the list sheet.
            spdMaster.ActiveSheetIndex = 0 '一覧

            radSearchNm.Checked = True
            txtJoken.Text = ""
            Me.lblCurrentName.Text = ""

            ' Every floating cell editor is hidden, because one left visible from an earlier cell
            ' would stay drawn over the cleared grid.
            txtItiranMstCd.Visible = False
            txtItiranCd.Visible = False
            txtItiranStr.Visible = False
            cboItiranCombo.Visible = False
            txtItiranDate.Visible = False
            txtItiranKm.Visible = False
            txtItiranNum.Visible = False
            cboItiranKeisyoNm.Visible = False
            cboItiranNyukinGrpKbn.Visible = False
            txtItiranYayoiHjo.Visible = False
            txtItiranBugyoTorisk.Visible = False
            '【M07】 ADD START
            txtItiranDaijinHjo.Visible = False
            '【M07】 ADD END

            '20150714 CHG START
            spdMaster.ActiveSheet.RowCount = 0
            ' The rows were cleared just above, and SpdAddRow fills the grid again; a negative
            ' result aborts the reset.
            If SpdAddRow() < 0 Then
                Exit Function
            End If
            '20150714 CHG END

            spdMaster.ActiveSheet.SetActiveCell(0, 4)
            ' The first call positions the view on row 0, column 4, at the top-left. The second
            ' makes row 0, column 1 the active cell and scrolls only as far as needed to show it.
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)

            spdMaster.ActiveSheet.SetActiveCell(0, 1)
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)

            ' -1 means no current row, so the next ShowEditor or EnterCell treats any row as a
            ' change and calls SetCurrentName.
            m_curRow = -1

            ' Swapping Dock as well as Visible lets the shown panel fill the form while the hidden
            ' one takes no layout space.
            pnl1.Dock = DockStyle.Fill
            pnl1.Visible = True
            _detailPanel.Visible = False
            _detailPanel.Dock = DockStyle.None
            Me.ActiveControl = txtJoken

            ' ItiranInit is applied last, after the list panel is visible, to replace the all-off
            ' state from InitErr.
            SubChangeMode(MyMode.ItiranInit)

            ShowItiranPanel = 0
        Catch ex As Exception
            Dim objError As StackFrame = New StackTrace().GetFrame(0)
            wkErr = ex.Message & vbCrLf & vbCrLf & _
                objError.GetMethod().ReflectedType.ToString & vbCrLf & _
                objError.GetMethod().Name
            ' On failure, every function key is left off so that nothing runs on a half-built
            ' screen.
            SubChangeMode(MyMode.InitErr)
        Finally
            If wkErr <> "" Then
                MessageBox.Show(wkErr, "得意先登録", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Function

    ''' <summary>
    ''' 個別状態にする
    ''' </summary>
    Private Function ShowKobetuPanel(ByVal PI_Cd As String) As Integer
        Dim wkErr As String = ""
        ' Returns 0 on success and -255 otherwise, the same convention as ShowItiranPanel.
        ShowKobetuPanel = -255
        Try
            ' After trimming, a code made only of spaces counts as empty, and an empty code opens
            ' a blank detail view.
            PI_Cd = Trim(PI_Cd)

            m_curTaisyo = enmTaisyo.Detail

            KobetuInitContorl()
            ' The GrapeCity ImeComp component writes the IME reading of text typed into txtNm1 to
            ' _kanaNameText as katakana.
            ImeComp.SetReadingStringOutput(Me.txtNm1, New ReadingStringOutput(Me._kanaNameText, ReadingStringOutputMode.Katakana))

            pnl1.Visible = False
            pnl1.Dock = DockStyle.None
            _detailPanel.Dock = DockStyle.Fill
            _detailPanel.Visible = True
            Me.ActiveControl = txtCd

            ' Buttons are set to the detail-initial state before any code is filled in.
            SubChangeMode(MyMode.KobetuInit)
            ' With a code given, it is put into txtCd and focus moves forward as if the user had
            ' tabbed out of the field.
            If PI_Cd <> "" Then
                txtCd.Text = PI_Cd
                Me.SelectNextControl(txtCd, True, True, True, True)
            End If

            ShowKobetuPanel = 0

        Catch ex As Exception
            Dim objError As StackFrame = New StackTrace().GetFrame(0)
            wkErr = ex.Message & vbCrLf & vbCrLf & _
                objError.GetMethod().ReflectedType.ToString & vbCrLf & _
                objError.GetMethod().Name
            SubChangeMode(MyMode.InitErr)
        Finally
            If wkErr <> "" Then
                MessageBox.Show(wkErr, "得意先登録", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Function

    ''' <summary>
    ''' The display button reloads the list through FncShowItiran.
    ''' </summary>
    Private Sub btnHyoji_Click(sender As Object, e As EventArgs) Handles btnHyoji.Click
        FncShowItiran()
    End Sub

    ''' <summary>
    ''' Double-clicking the floating code editor, or grid column 2, runs the F8 processing just as
    ''' the key would.
    ''' </summary>
    Private Sub txtItiranCd_DoubleClick(sender As Object, e As EventArgs) Handles txtItiranCd.DoubleClick
        SubF8Syori()
    End Sub

    Private Sub spdMaster_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles spdMaster.CellDoubleClick
        If e.Column = 2 Then
            SubF8Syori()
        End If
    End Sub

    Private Sub spdMaster_ButtonClicked(sender As Object, e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles spdMaster.ButtonClicked
        With spdMaster.ActiveSheet

            ' Buttons in column 61 mark the row as changed by writing "1" into column m_chgCol and
            ' colouring the row header. Buttons in other columns recolour the line through
            ' SetLineBackColor.
            If .ActiveColumnIndex = 61 Then
                .Cells(spdMaster.ActiveSheet.ActiveRowIndex, m_chgCol).Value = "1"
                .RowHeader.Rows(m_curRow).BackColor = FK01.gcolorChangeRow
            Else
                SetLineBackColor(e.Row)
            End If

        End With

        ' Any button click counts as a list edit and can make F5 usable.
        SubChangeMode(MyMode.ItiranChanged)

    End Sub

    ''' <summary>
    ''' Column width and row height changes alter the cell rectangle, so the editor is fitted again.
    ''' </summary>
    Private Sub spdMaster_ColumnWidthChanged(sender As Object, e As FarPoint.Win.Spread.ColumnWidthChangedEventArgs) Handles spdMaster.ColumnWidthChanged
        ResizeEditor()
    End Sub

    Private Sub spdMaster_RowHeightChanged(sender As Object, e As FarPoint.Win.Spread.RowHeightChangedEventArgs) Handles spdMaster.RowHeightChanged
        ResizeEditor()
    End Sub

    Private Sub spdMaster_Enter(sender As Object, e As EventArgs) Handles spdMaster.Enter
        ' When the grid gains focus by keyboard, with no MouseDown just before, focus goes
        ' straight to the visible, enabled editor. After a mouse press the grid keeps focus so
        ' that the click can choose a cell.
        If m_SpdMouseDownFlg = False AndAlso _
        m_curEditor IsNot Nothing AndAlso _
        m_curEditor.Visible = True AndAlso _
        m_curEditor.Enabled = True Then
            Me.ActiveControl = m_curEditor
        End If

        ' The flag is cleared so that it affects only this one focus entry.
        m_SpdMouseDownFlg = False

        ShowSetumei(m_curRow, m_curCol)

    End Sub

    Private Sub spdMaster_EnterCell(sender As Object, e As FarPoint.Win.Spread.EnterCellEventArgs) Handles spdMaster.EnterCell
        m_SpdMouseDownFlg = False

        ' ShowEditor updates m_curRow and calls SetCurrentName itself. This check therefore fires
        ' only when ShowEditor returned before changing m_curRow, for example when the row is out
        ' of range.
        ShowEditor(e.Row, e.Column)
        If m_curRow <> e.Row Then
            SetCurrentName(e.Row)
        End If

    End Sub

    Private Sub spdMaster_KeyDown(sender As Object, e As KeyEventArgs) Handles spdMaster.KeyDown
        FncItiranKeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' Leaving a cell hides the editor before EnterCell shows one for the next cell.
    ''' </summary>
    Private Sub spdMaster_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles spdMaster.LeaveCell
        m_SpdMouseDownFlg = False

        HideEditor(True)
    End Sub

    Private Sub spdMaster_LeftChange(sender As Object, e As FarPoint.Win.Spread.LeftChangeEventArgs) Handles spdMaster.LeftChange
        ' Frozen columns do not move when the grid scrolls sideways, so the editor is fitted again
        ' only when the current column can scroll.
        If m_curEditor IsNot Nothing AndAlso _
            m_curCol >= spdMaster.ActiveSheet.FrozenColumnCount Then
            ResizeEditor()
        End If
    End Sub

    Private Sub spdMaster_MouseDown(sender As Object, e As MouseEventArgs) Handles spdMaster.MouseDown
        ' This flag is read by spdMaster_Enter, and EnterCell and LeaveCell also clear it.
        m_SpdMouseDownFlg = True

    End Sub

    Private Sub spdMaster_TopChange(sender As Object, e As FarPoint.Win.Spread.TopChangeEventArgs) Handles spdMaster.TopChange
        ' This is the vertical counterpart of LeftChange: editors over frozen rows stay where they
        ' are.
        If m_curEditor IsNot Nothing AndAlso _
            m_curRow >= spdMaster.ActiveSheet.FrozenRowCount Then
            ResizeEditor()
        End If
    End Sub

    Private Sub ShowEditor(ByVal PI_Row As Integer, ByVal PI_Col As Integer)

        Dim wkErr As String = ""
        Try
            ' Rejects cells outside the sheet; for example, with a RowCount of 10, a PI_Row of 10
            ' exits here.
            If PI_Row < 0 Or spdMaster.ActiveSheet.RowCount <= PI_Row Or _
               PI_Col < 0 Or spdMaster.ActiveSheet.ColumnCount <= PI_Col Then
                Exit Sub
            End If

            If m_curRow <> PI_Row Then
                SetCurrentName(PI_Row)
            End If

            ' The description text is refreshed only when the cell actually changes.
            If m_curCol = PI_Col And m_curRow = PI_Row Then
            Else
                m_curCol = PI_Col
                m_curRow = PI_Row

                ShowSetumei(PI_Row, PI_Col)
            End If

            ' Clearing the editor before the permission checks means any early exit leaves it as
            ' Nothing, and the Finally block then focuses the grid.
            m_curEditor = Nothing

            spdMaster.ActiveSheet.SetActiveCell(PI_Row, PI_Col)
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)

            ' A row with an empty m_trkCol cell counts as new and needs add permission. An
            ' existing row needs edit permission, and its m_cdCol column never gets an editor. For
            ' example, an existing row clicked in the code column keeps focus on the grid.
            If spdMaster.ActiveSheet.Cells(PI_Row, m_trkCol).Text = "" Then
                If m_kengenAdd = False Then Exit Sub
            Else
                If m_kengenEdt = False Then Exit Sub
                If PI_Col = m_cdCol Then Exit Sub
            End If

            ' SetEditor chooses m_curEditor for the current cell; Nothing means the column has no
            ' editor.
            SetEditor()
            If m_curEditor Is Nothing Then Exit Sub

            ' Number editors receive CDec of the cell Value, and a Value of Nothing becomes 0.
            ' Date editors receive the text without slashes, so text in the yyyy/MM/dd pattern is
            ' passed as digits only.
            If TypeOf m_curEditor Is GcComboBox = False Then
                If TypeOf m_curEditor Is GcNumber Then
                    CType(m_curEditor, GcNumber).Value = CDec(spdMaster.ActiveSheet.Cells(PI_Row, PI_Col).Value)
                ElseIf TypeOf m_curEditor Is GcDateTime Then
                    CType(m_curEditor, GcDateTime).Text = Replace(spdMaster.ActiveSheet.Cells(PI_Row, PI_Col).Text, "/", "")
                Else
                    m_curEditor.Text = spdMaster.ActiveSheet.Cells(PI_Row, PI_Col).Text
                End If
            End If
            ' Combo boxes are skipped by the general copy above, so these two take the cell's
            ' display text here.
            If m_curEditor Is cboItiranKeisyoNm OrElse _
                m_curEditor Is cboItiranNyukinGrpKbn Then
                m_curEditor.Text = spdMaster.ActiveSheet.Cells(PI_Row, PI_Col).Text
            End If

            ' The editor is inset 2 pixels on each side. A 100×20 cell at (50,30) gives an editor
            ' at (52,32) sized 96×16.
            Dim wkRect As Rectangle = SpdComm.GetCellRectangle(spdMaster, spdMaster.ActiveSheet, PI_Row, PI_Col)

            m_curEditor.Top = wkRect.Top + 2
            m_curEditor.Left = wkRect.Left + 2
            m_curEditor.Width = wkRect.Width - 4
            m_curEditor.Height = wkRect.Height - 4

            m_curEditor.BringToFront()

            m_curEditor.Show()

            Me.ActiveControl = m_curEditor

        Catch ex As Exception
            Dim objError As StackFrame = New StackTrace().GetFrame(0)
            wkErr = ex.Message & vbCrLf & vbCrLf & _
                objError.GetMethod().ReflectedType.ToString & vbCrLf & _
                objError.GetMethod().Name
        Finally
            If wkErr <> "" Then
                MessageBox.Show(wkErr, "得意先登録", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ' Runs even after an exception or early exit, so focus always lands on the editor or
            ' on the grid.
            If m_curEditor IsNot Nothing Then
                Me.ActiveControl = m_curEditor
            Else
                Me.ActiveControl = spdMaster
            End If
        End Try
    End Sub

    Private Sub ResizeEditor()

        ' A rectangle with Left or Top at 0 or below is treated as a cell that is not on screen,
        ' and the editor is hidden.
        Dim wkRect As Rectangle = SpdComm.GetCellRectangle(spdMaster, spdMaster.ActiveSheet, m_curRow, m_curCol)
        If wkRect.Left <= 0 Or wkRect.Top <= 0 Then
            HideEditor(True)
        Else
            If m_curEditor Is Nothing Then
                ' When the cell is visible but no editor exists, ShowEditor rebuilds one.
                ' Otherwise the current editor is moved with the same 2-pixel inset that
                ' ShowEditor uses.
                ShowEditor(m_curRow, m_curCol)
            Else
                m_curEditor.Top = wkRect.Top + 2
                m_curEditor.Left = wkRect.Left + 2
                m_curEditor.Width = wkRect.Width - 4
                m_curEditor.Height = wkRect.Height - 4
            End If
        End If

    End Sub

End Class

' Runs a form that switches between a list panel, built around the spdMaster grid, and a per-item
' panel, and keeps the F5–F11 buttons in step with the current mode and the permission flags.
' ShowItiranPanel and ShowKobetuPanel swap the two panels' docking and visibility, then call
' SubChangeMode, which sets each button and records the mode in m_mode. Grid events share
' m_curRow, m_curCol, m_curEditor and m_SpdMouseDownFlg to float one editor control over the
' active cell through ShowEditor, ResizeEditor and HideEditor. When the option checked inside
' SetSpdCellLock_ByVal is on, that function recalculates which of columns 31–38 can be edited in a
' row; clicking the cell buttons in columns 31 and 35 calls it again for that row.
Partial Public Class FRM_M52_001

    Inherits FRM_COM01_001

#Region "列挙体"
    '処理対象(一覧/個別)

    '今編集中の行
    '今編集中の列
    '今編集中のエディタ
    '変更した行の文字色を変えたい
    '新規か保留にしたときセットする列(COM03_変更列)


#End Region

#Region "デザイナーのコントロール定義 ※要修正"

#End Region 'デザイナーのコントロール定義

#Region "個別メソッド⇒(display_itiran_main)で使用 "
    ''' <summary>
    '''トランID　非表示分の ：　行背景色をセット　処理
    ''' </summary>
    ''' <param name="PI_FirstRow">　⇒処理する開始位置（行index） 初期：0</param>
    ''' <param name="PI_LastRow">　⇒処理する終了位置（行index）</param>
    ''' <param name="PO_ErrMsg">　⇒エラーメッセージ</param>
    ''' <returns>　⇒ 0:OK,  -255:NG</returns>
    ''' <remarks></remarks>
    Private Function SetSpdCellLock_ByVal(ByVal PI_FirstRow As Integer,
                                      ByVal PI_LastRow As Integer,
                                      ByRef PO_ErrMsg As String) As Integer

        ' Start at the NG code so that an exception, which skips the assignment of 0 at the end,
        ' leaves -255 for the caller.
        SetSpdCellLock_ByVal = -255 'リターン値初期化

        Try
            ' Cleared first so that on success the caller gets an empty message and not one from
            ' an earlier call.
            PO_ErrMsg = "" 'エラーメッセージ初期化

            '取得した行数分、（スプレッドセルを）処理を繰り返す
            For wRow As Integer = PI_FirstRow To PI_LastRow
                ' The row range is inclusive, so a first row greater than the last row does
                ' nothing and still returns 0, as does a run where the option is not Ari. Per row,
                ' a positive number in column 1 makes column 31 uneditable and locked. Column 31's
                ' value then decides whether columns 32–35 are editable and whether column 35 is
                ' unlocked. Column 35's value then decides whether 36–38 are editable. For
                ' example, a row with column 31 True and column 35 False ends with 32–35 editable
                ' and 36–38 skipped.
                If FK01.gunyMIHARAI_OPTION = FKDef.genmMiharaiOption.Ari Then   '未払対応オプションがある場合

                    ' 20131003 ADD ST 金額増減により色を変更する処理を追加
                    '仕入先単価変更の操作性改善対応'
                    '金額増減　半角'フラグ'印(トランフラグP_FJ01) ⇒(SPDセル1 ⇒TRKID(非表示項目))
                    If CInt(spdMaster.ActiveSheet.Cells(wRow, 1).Value) > 0 Then
                        '金額増減項目の背景色をデフォルト色に統一
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 31, SpdComm.genmCellState.UnEditable_Skip)
                        'Visible = false'セル実体のロック
                        spdMaster.ActiveSheet.Cells(wRow, 31).Locked = True
                    End If
                    ' 20131003 ADD ED

                    '金額増減　F⇒'有効　単価' / '数量不足' / '仮換算数量''無効　空白'
                    If CBool(spdMaster.ActiveSheet.Cells(wRow, 31).Value) = True Then

                        '有効　青文字（単価）
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 32, SpdComm.genmCellState.Editable_NoSkip)

                        '有効　青文字（数量不足）
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 33, SpdComm.genmCellState.Editable_NoSkip)

                        '有効　青文字（検収数量）
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 34, SpdComm.genmCellState.Editable_NoSkip)

                        '有効　青文字（在庫数量）
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 35, SpdComm.genmCellState.Editable_NoSkip)

                        'Visible = false'セル実体のロック
                        spdMaster.ActiveSheet.Cells(wRow, 35).Locked = False

                    Else
                        'シートのロック（金額増減F/単価）
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 32, SpdComm.genmCellState.UnEditable_Skip)

                        'シートのロック（金額増減F/数量不足）
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 33, SpdComm.genmCellState.UnEditable_Skip)

                        'シートのロック（金額増減F/検収数量）
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 34, SpdComm.genmCellState.UnEditable_Skip)

                        'シートのロック（金額増減F/数字不足）
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 35, SpdComm.genmCellState.UnEditable_Skip)

                        'Visible = false'セル実体のロック
                        spdMaster.ActiveSheet.Cells(wRow, 35).Locked = True

                    End If
                    '実体のロック'仮換算数量'
                    If CBool(spdMaster.ActiveSheet.Cells(wRow, 35).Value) = True Then

                        'Visible = false'有効　青文字
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 36, SpdComm.genmCellState.Editable_NoSkip)

                        '有効　青文字
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 37, SpdComm.genmCellState.Editable_NoSkip)

                        '有効　青文字
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 38, SpdComm.genmCellState.Editable_NoSkip)

                    Else
                        'Visible = false'無効　空白⇒ロック
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 36, SpdComm.genmCellState.UnEditable_Skip)

                        '無効　空白⇒ロック
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 37, SpdComm.genmCellState.UnEditable_Skip)

                        '無効　空白⇒ロック
                        SpdComm.SetCellState(spdMaster.ActiveSheet, wRow, 38, SpdComm.genmCellState.UnEditable_Skip)
                    End If
                    ' 20131001 ADD ED
                End If
            Next wRow

            ' Reached only if every row was processed without an exception.
            SetSpdCellLock_ByVal = 0 'リターン値設定

        Catch ex As Exception
            ' Frame 0 of a new stack trace is this method, so the message ends with the class and
            ' method name. The return value stays -255.
            Dim st As New System.Diagnostics.StackTrace()
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & _
                       st.GetFrame(0).GetMethod.Name
        End Try
    End Function

    ''' <summary>
    ''' Sets the enabled state of the function-key buttons for the given mode from the permission
    ''' flags m_kengenHyj, m_kengenAdd, m_kengenEdt and m_kengenDel. Errors are shown in a message
    ''' box in Finally and not passed back to the caller.
    ''' </summary>
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)
        Const PROCNAME As String = "SubChangeMode"
        Const PARAMS As String = ""

        Dim strErrMsg As String = ""
        Try
            Select Case PI_Mode
                ' Error state: both panels are hidden and every button from F5 to F11 is put out
                ' of use.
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
                ' List start: F8 is relabelled to switch to the per-item view. F6 and F8 are
                ' usable, F5, F7 and F9 are off until something changes, F10 and btnHyoji follow
                ' the view permission, and F11 follows the add permission.
                Case MyMode.ItiranInit
                    btnF8.Text = "個別表示"
                    If m_kengenHyj Then
                        btnHyoji.Enabled = True
                    Else
                        btnHyoji.Enabled = False
                    End If

                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    If m_kengenHyj Then
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    End If
                    If m_kengenAdd Then
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)
                    End If
                Case MyMode.ItiranChanged
                    ' Acts only while F5 is disabled, so repeated change events leave an already
                    ' enabled F5 alone. It is enabled if the user holds any of the add, edit or
                    ' delete permissions.
                    If btnF5.Enabled = False Then
                        If m_kengenAdd Or m_kengenEdt Or m_kengenDel Then
                            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse)
                        Else
                            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                        End If
                    End If
                ' Per-item start: F8 is relabelled to go back to the list. Apart from F10, which
                ' follows the view permission, only F8 is usable until a code is entered.
                Case MyMode.KobetuInit
                    btnF8.Text = "一覧表示"

                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    If m_kengenHyj Then
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    End If
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)
                Case MyMode.KobetuAdd
                    ' Adding a new item: F5 is usable only with the add permission.
                    If m_kengenAdd Then
                        SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    End If
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    If m_kengenHyj Then
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    End If
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)
                ' Editing an existing item: F9 follows the delete permission and F11 the add
                ' permission. F5 stays off until KobetuEditChanged.
                Case MyMode.KobetuEdit
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.CanUse)
                    If m_kengenDel Then
                        SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    End If
                    If m_kengenHyj Then
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    End If
                    If m_kengenAdd Then
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)
                    Else
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)
                    End If
                Case MyMode.KobetuEditChanged
                    ' Enables F5 once after an edit, and only with the edit permission. Nothing
                    ' here disables it.
                    If btnF5.Enabled = False Then
                        If m_kengenEdt Then _
                            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse)
                    End If
                Case Else
                    ' Any other value is reported through the message box in Finally.
                    strErrMsg = "入力パラメータが不正です。" & vbCrLf & "PI_Mode = " & CType(PI_Mode, Integer) & "  " & PROCNAME & "プロシージャ"
            End Select
            m_mode = PI_Mode
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            strErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & _
                       st.GetFrame(0).GetMethod.Name
        Finally
            ' Every path that collected a message shows it here, including the exception path.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds and shows the list panel. Returns 0 on success and -255 otherwise. InitErr is
    ''' applied first so the buttons stay out of use while the grid is reset. ItiranInit is applied
    ''' only after the panel is visible and focus is set.
    ''' </summary>
    Private Function ShowItiranPanel() As Integer
        Const PROCNAME As String = "ShowItiranPanel"
        Const PARAMS As String = ""

        Dim strErrMsg As String = ""
        ShowItiranPanel = -255
        Try
            m_curTaisyo = enmTaisyo.Itiran
            SubChangeMode(MyMode.InitErr)
            spdMaster.ActiveSheetIndex = 0
            radSearchNm.Checked = True
            txtJoken.Text = ""
            lblCurrentName.Text = ""
            ' Every floating list editor is hidden so that none stays over the emptied grid.
            txtItiranMstCd.Visible = False
            txtItiranCd.Visible = False
            txtItiranStr.Visible = False
            cboItiranCombo.Visible = False
            cboItiranTaniNm.Visible = False

            '20130828 自由コード項目追加 START
            txtItiranBugyoKmk.Visible = False
            txtItiranBugyoHjo.Visible = False
            txtItiranYayoiHjo.Visible = False
            txtItiranDaijinKmk.Visible = False
            txtItiranDaijinHjo.Visible = False
            '20130828 自由コード項目追加 END

            Me.spdMaster.ActiveSheet.RowCount = 0
            ' If the row cannot be added, the function returns -255 with no message, and the
            ' buttons stay in the InitErr state set above.
            If SpdAddRow() < 0 Then Exit Function

            ' The first pair places cell (0,5) at the top-left of the view. The second moves the
            ' active cell to (0,2) and scrolls only as far as needed to show it.
            Me.spdMaster.ActiveSheet.SetActiveCell(0, 5)
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, _
                                    FarPoint.Win.Spread.HorizontalPosition.Left)
            Me.spdMaster.ActiveSheet.SetActiveCell(0, 2)
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, _
                                    FarPoint.Win.Spread.HorizontalPosition.Nearest)

            ' -1 matches no row, so the next ShowEditor sees a row change and calls
            ' SetCurrentName.
            m_curRow = -1
            ' The list panel takes the fill docking and the per-item panel gives it up, so only
            ' one panel occupies the client area.
            pnl1.Dock = DockStyle.Fill
            pnl1.Visible = True
            pnlKobetu.Visible = False
            pnlKobetu.Dock = DockStyle.None

            ' Focus goes to the search text box before the buttons are enabled.
            Me.ActiveControl = txtJoken
            SubChangeMode(MyMode.ItiranInit)
            ShowItiranPanel = 0
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            strErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & _
                       st.GetFrame(0).GetMethod.Name
            ' On failure the form falls back to the error state so no function key stays usable.
            SubChangeMode(MyMode.InitErr)
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Shows the per-item panel. If a code is passed, it is trimmed, placed in txtCd, and focus
    ''' moves on as if the user had tabbed out of that box. Returns 0 on success and -255 on
    ''' failure.
    ''' </summary>
    Private Function ShowKobetuPanel(ByVal PI_Cd As String) As Integer
        Const PROCNAME As String = "ShowKobetuPanel"
        Const PARAMS As String = ""

        Dim strErrMsg As String = ""
        ShowKobetuPanel = -255
        Try
            ' Trimming first means a code of only spaces counts as empty and is not entered below.
            PI_Cd = Trim(PI_Cd)

            m_curTaisyo = enmTaisyo.Kobetu

            KobetuInitContorl()

            ' Sets txtNm1 to write its IME reading into txtKm in katakana.
            ImeComp.SetReadingStringOutput(txtNm1, _
                                          New GrapeCity.Win.Editors.ReadingStringOutput(txtKm, _
                                          GrapeCity.Win.Editors.ReadingStringOutputMode.Katakana))

            pnl1.Visible = False
            pnl1.Dock = DockStyle.None
            pnlKobetu.Dock = DockStyle.Fill
            pnlKobetu.Visible = True
            Me.ActiveControl = txtCd
            ' KobetuInit is applied before the code is filled in, so the buttons are in their
            ' initial state when focus leaves txtCd.
            SubChangeMode(MyMode.KobetuInit)
            If PI_Cd <> "" Then
                txtCd.Text = PI_Cd
                Me.SelectNextControl(txtCd, True, True, True, True)
            End If
            ShowKobetuPanel = 0
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            strErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & _
                       st.GetFrame(0).GetMethod.Name
            SubChangeMode(MyMode.InitErr)
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Function
#End Region

#Region "デザイナー上で更新したコントロール(Friend WithEvents)のイベント"
    ''' <summary>
    ''' btnHyoji Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnHyoji_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHyoji.Click
        ' The display button hands off to FncShowItiran.
        FncShowItiran()
    End Sub

    Private Sub txtItiranCd_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtItiranCd.DoubleClick
        ' Double-clicking the list code box runs the same handling as the F8 key.
        SubF8Syori()
    End Sub
#Region "spdMaster関連"
    Private Sub spdMaster_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles spdMaster.CellDoubleClick
        ' Only a double-click on column 3 runs the F8 handling. Other columns ignore it.
        If e.Column = 3 Then
            SubF8Syori()
        End If
    End Sub
    Private Sub spdMaster_ButtonClicked(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles spdMaster.ButtonClicked
        Const PROCNAME As String = "spdMaster_ButtonClicked"
        Const PARAMS As String = ""

        Dim strErrMsg As String = ""

        ' Column 2 colours the row and marks the list as changed. Columns 31 and 35 first
        ' recalculate the cell locks for the clicked row only, then mark the row header and write
        ' "1" into the change column. If the recalculation fails, the message is shown and the row
        ' is not marked as changed.
        Select Case e.Column
            Case 2
                SetLineBackColor(e.Row)
                SubChangeMode(MyMode.ItiranChanged)
            Case 31, 35 '金額増減/仮換算数量
                If SetSpdCellLock_ByVal(e.Row, e.Row, strErrMsg) < 0 Then
                    MessageBox.Show(strErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                spdMaster.ActiveSheet.RowHeader.Rows(e.Row).BackColor = FK01.gcolorChangeRow
                spdMaster.ActiveSheet.Cells(e.Row, m_chgCol).Value = "1"
                SubChangeMode(MyMode.ItiranChanged)
        End Select


    End Sub

    Private Sub spdMaster_ColumnWidthChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ColumnWidthChangedEventArgs) Handles spdMaster.ColumnWidthChanged
        ' The floating editor is repositioned whenever the grid's geometry changes.
        ResizeEditor()
    End Sub

    Private Sub spdMaster_RowHeightChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.RowHeightChangedEventArgs) Handles spdMaster.RowHeightChanged
        ResizeEditor()
    End Sub

    Private Sub spdMaster_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles spdMaster.Enter
        ' When the grid gets focus from the keyboard and not from a mouse press, focus is handed
        ' to the visible, enabled editor. The flag is then cleared for the next entry.
        If m_SpdMouseDownFlg = False Then
            If Not m_curEditor Is Nothing Then
                If m_curEditor.Visible = True AndAlso m_curEditor.Enabled = True Then
                    Me.ActiveControl = m_curEditor
                End If
            End If
        End If
        m_SpdMouseDownFlg = False
        ShowSetumei(m_curRow, m_curCol)
    End Sub

    Private Sub spdMaster_EnterCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EnterCellEventArgs) Handles spdMaster.EnterCell
        ' ShowEditor updates m_curRow for an in-range cell, so the check below matters only when
        ' it returned before doing so.
        m_SpdMouseDownFlg = False
        ShowEditor(e.Row, e.Column)
        If m_curRow <> e.Row Then SetCurrentName(e.Row)
    End Sub

    Private Sub spdMaster_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles spdMaster.KeyDown
        FncItiranKeyDown(sender, e)
    End Sub

    Private Sub spdMaster_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles spdMaster.LeaveCell
        m_SpdMouseDownFlg = False
        ' Leaving a cell hides the editor before EnterCell shows one for the next cell.
        HideEditor(True)
    End Sub

    Private Sub spdMaster_LeftChange(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeftChangeEventArgs) Handles spdMaster.LeftChange
        ' Frozen columns do not move on horizontal scroll, so the editor is repositioned only when
        ' the current column is a scrolling one.
        If Not m_curEditor Is Nothing AndAlso
            m_curCol >= spdMaster.ActiveSheet.FrozenColumnCount Then

            ResizeEditor()
        End If
    End Sub

    Private Sub spdMaster_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles spdMaster.MouseDown
        ' Recorded so the Enter handler leaves focus with the grid when the user clicked it.
        m_SpdMouseDownFlg = True
    End Sub

    Private Sub spdMaster_TopChange(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.TopChangeEventArgs) Handles spdMaster.TopChange
        ' Same rule as for columns: frozen rows do not move on vertical scroll.
        If Not m_curEditor Is Nothing AndAlso
            m_curRow >= spdMaster.ActiveSheet.FrozenRowCount Then

            ResizeEditor()
        End If
    End Sub

    ''' <summary>
    ''' Moves the current position to the given cell and, if the user's permissions allow it, shows
    ''' an editor over that cell loaded with the cell's value. Coordinates out of range are ignored.
    ''' </summary>
    Private Sub ShowEditor(ByVal PI_Row As Integer, ByVal PI_Col As Integer)
        Dim strErrMsg As String = ""
        Try
            If PI_Row < 0 Or PI_Row >= spdMaster.ActiveSheet.RowCount Or
                PI_Col < 0 Or PI_Col >= spdMaster.ActiveSheet.ColumnCount Then

                Exit Sub
            End If

            If m_curRow <> PI_Row Then
                SetCurrentName(PI_Row)
            End If

            ' m_curRow and m_curCol change only on a real move, so the explanation text is not
            ' redrawn when the same cell is re-entered.
            If m_curCol <> PI_Col Or m_curRow <> PI_Row Then
                m_curCol = PI_Col
                m_curRow = PI_Row
                ShowSetumei(PI_Row, PI_Col)
            End If

            ' Cleared before the permission checks so that, when no editor applies, Finally
            ' returns focus to the grid.
            m_curEditor = Nothing

            spdMaster.ActiveSheet.SetActiveCell(PI_Row, PI_Col)
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, _
                                    FarPoint.Win.Spread.HorizontalPosition.Nearest)

            ' An empty value in the m_trkCol column marks a new row, which needs the add
            ' permission. An existing row needs the edit permission, and its code column is never
            ' edited.
            If spdMaster.ActiveSheet.Cells(PI_Row, m_trkCol).Text = "" Then
                If m_kengenAdd = False Then Exit Sub
            Else
                If m_kengenEdt = False Then Exit Sub

                If PI_Col = m_cdCol Then Exit Sub
            End If

            ' SetEditor chooses m_curEditor for the current cell. It may leave it Nothing, in
            ' which case the cell is shown without an editor.
            SetEditor()

            If m_curEditor Is Nothing Then Exit Sub

            ' Numeric editors get the cell value converted to Decimal. Other non-combo editors get
            ' the cell's text. Combo boxes are not loaded here, except for cboItiranTaniNm below.
            If TypeOf m_curEditor Is GrapeCity.Win.Editors.GcComboBox = False Then
                If TypeOf m_curEditor Is GrapeCity.Win.Editors.GcNumber Then
                    CType(m_curEditor, GrapeCity.Win.Editors.GcNumber).Value = CDec(spdMaster.ActiveSheet.Cells(PI_Row, PI_Col).Value)
                Else
                    m_curEditor.Text = spdMaster.ActiveSheet.Cells(PI_Row, PI_Col).Text
                End If
            End If

            If m_curEditor.Name = "cboItiranTaniNm" Then
                m_curEditor.Text = spdMaster.ActiveSheet.Cells(PI_Row, PI_Col).Text
            End If

            ' The editor is inset 2 pixels on every side. For example, a cell at (100,40) of size
            ' 80×20 gives an editor at (102,42) of size 76×16.
            Dim wRect As Rectangle = SpdComm.GetCellRectangle(spdMaster, spdMaster.ActiveSheet, PI_Row, PI_Col)


            m_curEditor.Top = wRect.Top + 2
            m_curEditor.Left = wRect.Left + 2
            m_curEditor.Width = wRect.Width - 4
            m_curEditor.Height = wRect.Height - 4
            m_curEditor.BringToFront()
            m_curEditor.Show()
            Me.ActiveControl = m_curEditor
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            strErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & _
                       st.GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            ' Runs even after the early Exit Sub paths, so focus always ends on either the editor
            ' or the grid.
            If Not m_curEditor Is Nothing Then
                Me.ActiveControl = m_curEditor
            Else
                Me.ActiveControl = spdMaster
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the editor over the current cell after a scroll or resize. A cell rectangle whose left
    ''' or top is zero or less hides the editor. If no editor is current, ShowEditor is rerun for
    ''' the cell, which repeats the permission checks and reloads the value. Otherwise the existing
    ''' editor is moved with the same 2-pixel inset used in ShowEditor.
    ''' </summary>
    Private Sub ResizeEditor()
        Dim wRect As Rectangle = SpdComm.GetCellRectangle(spdMaster, spdMaster.ActiveSheet, m_curRow, m_curCol)

        If wRect.Left <= 0 Or wRect.Top <= 0 Then
            HideEditor(True)
        Else
            If m_curEditor Is Nothing Then
                ShowEditor(m_curRow, m_curCol)
            Else
                m_curEditor.Top = wRect.Top + 2
                m_curEditor.Left = wRect.Left + 2
                m_curEditor.Width = wRect.Width - 4
                m_curEditor.Height = wRect.Height - 4
            End If
        End If
    End Sub
#End Region
#End Region

End Class

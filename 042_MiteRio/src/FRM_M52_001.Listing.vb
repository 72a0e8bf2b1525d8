' Adds grid-editing behaviour to the product registration form, in which a floating editor control
' is laid over one cell of spdMaster at a time. SetItiranCboList fills the shared combo editor for
' the cell being edited and records that cell in m_curRow/m_curCol. The editors' key events pass
' through FncItiranKeyDown, which commits the edit and moves the editor to a neighbouring cell.
' FncShowItiran locks the form, clears the grid and starts bgWorkerHyoji; its DoWork handler turns
' the search controls into conditions on MDL_M52_Main.m_clsHin.m_Joken and loads rows into
' m_hinData through GetHin.
Imports GrapeCity.Win.Editors
Imports FarPoint.Win.Spread

Partial Public Class FRM_M52_001
    Inherits MiteRio.FRM_COM01_001

#Region "定数・ENUM定義"

    ''' <summary>
    ''' Builds the item list for the shared combo editor from the column being edited, then selects
    ''' the entry matching the text in the column just left of it (PI_Col - 1). Columns with no case
    ''' here, and those whose list field is Nothing, leave the combo empty.
    ''' </summary>
    Private Sub SetItiranCboList(ByVal PI_Row As Integer, ByVal PI_Col As Integer)
        '指定されたカラムで設定されているコンボボックスデータ内容と選択状況を設定
        Dim strErr As String = ""
        Dim i As Integer
        Dim listItem As List(Of MstDef.gtypValList) = Nothing

        Try

            ' The cell is stored before anything that can fail, so FncItiranKeyDown and
            ' txtItiranMstCd_SansyoSelected still see the cell being edited even when filling the
            ' list throws.
            m_curCol = PI_Col
            m_curRow = PI_Row

            'コンボボックス初期化
            cboItiranCombo.Items.Clear()

            ' Column 10 copies its entries, text and tag, from the cboJigyou combo. Every other
            ' listed column points listItem at a prepared value list, which is added below.
            Select Case m_curCol
                Case 10
                    For i = 0 To cboJigyou.Items.Count - 1
                        ' The item's Tag becomes the value, so selecting an entry stores the same
                        ' code that cboJigyou holds.
                        cboItiranCombo.AddList(cboJigyou.Items(i).Text, cboJigyou.Items(i).Tag)
                    Next

                Case 12         '在庫要否
                    listItem = m_listZaikoYouhi

                Case 16
                    listItem = m_listLotFl

                Case 18
                    listItem = m_listJurHissuFl

                Case 40
                    listItem = m_listKazeiUri

                Case 42
                    listItem = m_listKazeiSir

                Case 49
                    listItem = m_listKngHsuFl

                Case 51
                    listItem = m_listKakerituYouhi

                Case 53
                    listItem = m_listTanaHou

                Case 55
                    listItem = m_listGenkaHou

                Case 57
                    listItem = m_listTankaFl

                Case 98
                    listItem = m_listSiyoKbn

            End Select

            'データ表示
            If Not listItem Is Nothing Then

                ' The cost-method and inventory-method lists depend on column 15 of the same row.
                ' When that cell is 1 (lot), only the lot cost entry is offered; otherwise every entry
                ' except the lot cost one is offered, as in the detail view. An empty cell converts to 0 and takes the
                ' second branch, and a non-numeric value throws into the handler below.
                If m_curCol = 55 Then
                    '原価方法でリスト要素数分、データセット
                    If CInt(spdMaster.ActiveSheet.Cells(PI_Row, 15).Value) = 1 Then

                        ' Example: when column 15 holds 1, only entries whose value equals
                        ' genmGenkaHou.Lot are added, so the user cannot pick a non-lot cost
                        ' method for a lot product.
                        For i = 0 To listItem.Count - 1
                            'ロット商品の場合、ﾛｯﾄ原価を表示
                            If CInt(listItem.Item(i).value) = FKDef.genmGenkaHou.Lot Then
                                cboItiranCombo.AddList(listItem.Item(i).nm, listItem.Item(i).value)
                            End If
                        Next

                    Else

                        ' This is the complement of the loop above: every entry except
                        ' genmGenkaHou.Lot is added, so a non-lot product cannot take the lot cost
                        ' method.
                        For i = 0 To listItem.Count - 1
                            'ロット商品でない場合、ﾛｯﾄ原価以外を表示
                            If CInt(listItem.Item(i).value) <> FKDef.genmGenkaHou.Lot Then
                                cboItiranCombo.AddList(listItem.Item(i).nm, listItem.Item(i).value)
                            End If
                        Next

                    End If

                ElseIf m_curCol = 53 Then
                    '棚卸方法でリスト要素数分、データセット
                    If CInt(spdMaster.ActiveSheet.Cells(PI_Row, 15).Value) = 1 Then

                        ' Same column-15 rule as the cost-method case, but the inventory-method
                        ' list is filtered on genmTanaHou.Lot.
                        For i = 0 To listItem.Count - 1
                            'ロット商品の場合、ﾛｯﾄ原価を表示
                            If CInt(listItem.Item(i).value) = FKDef.genmTanaHou.Lot Then
                                cboItiranCombo.AddList(listItem.Item(i).nm, listItem.Item(i).value)
                            End If
                        Next

                    Else

                        ' A non-lot product is offered every inventory method except the lot one.
                        For i = 0 To listItem.Count - 1
                            'ロット商品でない場合、ﾛｯﾄ原価以外を表示
                            If CInt(listItem.Item(i).value) <> FKDef.genmTanaHou.Lot Then
                                cboItiranCombo.AddList(listItem.Item(i).nm, listItem.Item(i).value)
                            End If
                        Next

                    End If
                Else

                    'リスト要素数分、データセット
                    For i = 0 To listItem.Count - 1
                        ' Columns with no lot rule get their whole list in its stored order.
                        cboItiranCombo.AddList(listItem.Item(i).nm, listItem.Item(i).value)
                    Next
                End If

            End If

            '表示されている値をコンボの中から検索して選択（なければ未選択）
            FK04.FK04_GetComboSelectIndex(cboItiranCombo, spdMaster.ActiveSheet.Cells(PI_Row, PI_Col - 1).Text, True, 0, 0)

        Catch ex As Exception

            'エラー時は終了
            Dim stFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            ' Frame 0 of a fresh StackTrace is this method, so the message names this class and
            ' method after the exception text.
            strErr = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod().ReflectedType.ToString() & vbCrLf + stFrame.GetMethod().Name

        Finally
            If strErr <> "" Then
                ' The message is shown in Finally only when the Catch filled strErr, so a normal
                ' run shows nothing.
                MessageBox.Show(strErr, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>キー情報を一覧に渡す</summary>
    Private Sub txtJigyouCd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtItiranMstCd.KeyDown, txtItiranStr.KeyDown, txtItiranCd.KeyDown, txtItiranNum.KeyDown, txtItiranNum.KeyDownArrow, txtItiranDate.KeyDown, cboItiranCombo.KeyDown, cboItiranTaniNm.KeyDown, txtItiranDaijinHjo.KeyDown, txtItiranDaijinKmk.KeyDown, txtItiranYayoiHjo.KeyDown, txtItiranBugyoHjo.KeyDown, txtItiranBugyoKmk.KeyDown

        ' The Boolean result is discarded; the caller sees the outcome only through e.Handled,
        ' which FncItiranKeyDown sets before it moves the editor.
        FncItiranKeyDown(sender, e)

    End Sub

    ''' <summary>アイテムにキー情報を渡す
    ''' e.Handled = True
    ''' でキーイベントは処理されたことになり、コントロールに渡されない
    ''' </summary>
    ''' <returns>押されたキーが処理されたのか判定
    ''' </returns>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Only the in-grid editors, whose names start with txtItiran or cboItiran, get special Tab
        ' handling; focus on any other control keeps the default dialog-key behaviour.
        If Mid$(Me.ActiveControl.Name, 1, 9) = "txtItiran" _
        Or Mid$(Me.ActiveControl.Name, 1, 9) = "cboItiran" Then

            ' Only a plain Tab matches; Shift+Tab arrives as Tab combined with Shift, so it goes
            ' to the base handler.
            If keyData = Keys.Tab Then
                ' Focus moves to the next tab stop after spdMaster (forward, tab stops only,
                ' nested controls included, wrapping), so Tab leaves the grid instead of stepping
                ' through cells.
                Me.SelectNextControl(spdMaster, True, True, True, True)
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If

        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If

        ' Returning True marks the Tab as consumed, so the base class does not move focus a second
        ' time.
        Return True

    End Function


    ''' <summary>一覧のコンボの選択時にもキー処理する（CtlComboEx）</summary>
    Private Function FncItiranKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean

        ' Any Exit Try below skips straight to Finally with strErr empty, so no message appears
        ' and the method returns e.Handled as False, leaving the key to the editor control.
        Dim strErr As String = ""
        Dim intNxtSpdRow As Integer  '移動先の行番号
        Dim intNxtSpdCol As Integer  '移動先の列番号

        Try

            ' While a combo list is dropped down, the arrow keys and Enter belong to the list, so
            ' the grid does no navigation.
            If CtlDef.GetCustomControlIsDroppedDown(sender) Then
                'コンボがドロップダウン中はキー処理なし
                Exit Try
            End If

            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Enter
                    ' Every case acts only on the bare key; a key held with Ctrl, Alt or Shift is
                    ' left to the control.
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        e.Handled = True
                        '編集中の文字列・数値を確定させる
                        HideEditor(True)
                        ' SubSearchNextCell works out the cell after (m_curRow, m_curCol) and
                        ' returns it through the two ByRef variables, which ShowEditor then opens.
                        SpdComm.SubSearchNextCell(spdMaster.ActiveSheet, m_curRow, m_curCol, intNxtSpdRow, intNxtSpdCol)  '移動する次の場所を調べる
                        ShowEditor(intNxtSpdRow, intNxtSpdCol)
                    End If
                Case System.Windows.Forms.Keys.Up
                    If e.Control = False And e.Alt = False And e.Shift = False Then

                        ' On the first row Up is not handled, so the editor stays where it is.
                        If m_curRow = 0 Then
                            Exit Try
                        End If
                        e.Handled = True
                        '編集中の文字列・数値を確定させる
                        HideEditor(True)

                        intNxtSpdRow = m_curRow - 1
                        intNxtSpdCol = m_curCol
                        ShowEditor(intNxtSpdRow, intNxtSpdCol)
                    End If
                Case System.Windows.Forms.Keys.Down
                    If e.Control = False And e.Alt = False And e.Shift = False Then

                        ' On the last row Down is not handled; RowCount - 1 is the last index.
                        If m_curRow = spdMaster.ActiveSheet.RowCount - 1 Then
                            Exit Try
                        End If
                        e.Handled = True
                        '編集中の文字列・数値を確定させる
                        HideEditor(True)

                        intNxtSpdRow = m_curRow + 1
                        intNxtSpdCol = m_curCol
                        ShowEditor(intNxtSpdRow, intNxtSpdCol)
                    End If
                Case System.Windows.Forms.Keys.Left
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        If m_curCol = 0 Then
                            Exit Try
                        End If
                        ' Text and number editors move left only when the caret is at position 0
                        ' with no selection, so Left still moves the caret inside the text. Other
                        ' senders, such as the combos, move at once.
                        If TypeOf (sender) Is GrapeCity.Win.Editors.GcTextBox Then
                            Dim ctl As GrapeCity.Win.Editors.GcTextBox = CType(sender, GrapeCity.Win.Editors.GcTextBox)
                            If ctl.SelectionStart = 0 And ctl.SelectionLength = 0 Then
                            Else
                                Exit Try
                            End If
                        ElseIf TypeOf (sender) Is GrapeCity.Win.Editors.GcNumber Then
                            Dim ctl As GrapeCity.Win.Editors.GcNumber = CType(sender, GrapeCity.Win.Editors.GcNumber)
                            If ctl.SelectionStart = 0 And ctl.SelectionLength = 0 Then
                            Else
                                Exit Try
                            End If
                        End If
                        e.Handled = True
                        '編集中の文字列・数値を確定させる
                        HideEditor(True)

                        intNxtSpdRow = m_curRow
                        intNxtSpdCol = m_curCol
                        ' Scans left for the nearest visible column. If none is found the target
                        ' stays the current column, and ShowEditor reopens the same cell.
                        For intNX As Integer = m_curCol - 1 To 0 Step -1
                            If spdMaster.ActiveSheet.Columns(intNX).Visible = True Then
                                intNxtSpdCol = intNX
                                Exit For
                            End If
                        Next

                        ShowEditor(intNxtSpdRow, intNxtSpdCol)
                    End If
                Case System.Windows.Forms.Keys.Right
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        ' In the last column Right is not handled, so it stays with the control.
                        If m_curCol = spdMaster.ActiveSheet.ColumnCount - 1 Then
                            Exit Try
                        End If

                        If TypeOf (sender) Is GrapeCity.Win.Editors.GcTextBox Then
                            Dim ctl As GrapeCity.Win.Editors.GcTextBox = CType(sender, GrapeCity.Win.Editors.GcTextBox)
                            ' Example: with the text "ABCDE", Right with the caret at 3 only moves
                            ' the caret, but with the caret at 5 (the length) and nothing selected
                            ' it moves to the next cell.
                            If ctl.SelectionStart = ctl.Text.Length And ctl.SelectionLength = 0 Then
                            Else
                                Exit Try
                            End If

                        ElseIf TypeOf (sender) Is GrapeCity.Win.Editors.GcNumber Then
                            Dim ctl As GrapeCity.Win.Editors.GcNumber = CType(sender, GrapeCity.Win.Editors.GcNumber)
                            If ctl.SelectionStart = ctl.Text.Length And ctl.SelectionLength = 0 Then
                            Else
                                Exit Try
                            End If
                        End If

                        e.Handled = True
                        '編集中の文字列・数値を確定させる
                        HideEditor(True)

                        intNxtSpdRow = m_curRow
                        intNxtSpdCol = m_curCol
                        ' Hidden columns are skipped. Scanning stops at the first visible column
                        ' to the right; if there is none the editor reopens in place.
                        For intNX As Integer = m_curCol + 1 To spdMaster.ActiveSheet.Columns.Count - 1
                            If spdMaster.ActiveSheet.Columns(intNX).Visible = True Then
                                intNxtSpdCol = intNX
                                Exit For
                            End If
                        Next

                        ShowEditor(intNxtSpdRow, intNxtSpdCol)

                    End If
                Case System.Windows.Forms.Keys.Home
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        ' Home follows the same caret-at-start rule as Left before it leaves the
                        ' editor.
                        If m_curCol = 0 Then
                            Exit Try
                        End If
                        If TypeOf (sender) Is GrapeCity.Win.Editors.GcTextBox Then
                            Dim ctl As GrapeCity.Win.Editors.GcTextBox = CType(sender, GrapeCity.Win.Editors.GcTextBox)
                            If ctl.SelectionStart = 0 And ctl.SelectionLength = 0 Then
                            Else
                                Exit Try
                            End If
                        ElseIf TypeOf (sender) Is GrapeCity.Win.Editors.GcNumber Then
                            Dim ctl As GrapeCity.Win.Editors.GcNumber = CType(sender, GrapeCity.Win.Editors.GcNumber)
                            If ctl.SelectionStart = 0 And ctl.SelectionLength = 0 Then
                            Else
                                Exit Try
                            End If
                        End If
                        e.Handled = True
                        '編集中の文字列・数値を確定させる
                        HideEditor(True)

                        intNxtSpdRow = m_curRow
                        ' Home always jumps to column 2 of the same row, without a visibility
                        ' check.
                        intNxtSpdCol = 2
                        ShowEditor(intNxtSpdRow, intNxtSpdCol)
                    End If
                Case System.Windows.Forms.Keys.End
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        ' End follows the same caret-at-end rule as Right.
                        If m_curCol = spdMaster.ActiveSheet.ColumnCount - 1 Then
                            Exit Try
                        End If
                        If TypeOf (sender) Is GrapeCity.Win.Editors.GcTextBox Then
                            Dim ctl As GrapeCity.Win.Editors.GcTextBox = CType(sender, GrapeCity.Win.Editors.GcTextBox)
                            If ctl.SelectionStart = ctl.Text.Length And ctl.SelectionLength = 0 Then
                            Else
                                Exit Try
                            End If
                        ElseIf TypeOf (sender) Is GrapeCity.Win.Editors.GcNumber Then
                            Dim ctl As GrapeCity.Win.Editors.GcNumber = CType(sender, GrapeCity.Win.Editors.GcNumber)
                            If ctl.SelectionStart = ctl.Text.Length And ctl.SelectionLength = 0 Then
                            Else
                                Exit Try
                            End If
                        End If
                        e.Handled = True
                        '編集中の文字列・数値を確定させる
                        HideEditor(True)

                        intNxtSpdRow = m_curRow
                        ' End always jumps to column 103 of the same row.
                        intNxtSpdCol = 103
                        ShowEditor(intNxtSpdRow, intNxtSpdCol)
                    End If
            End Select


        Catch ex As Exception

            'エラー時は終了
            Dim stFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            ' Same error format as the other handlers: the exception text, then this class and
            ' method from stack frame 0.
            strErr = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod().ReflectedType.ToString() & vbCrLf + stFrame.GetMethod().Name

        Finally
            If strErr <> "" Then
                MessageBox.Show(strErr, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ' True only when a navigation branch ran; the caller can tell whether the key was
        ' consumed.
        Return e.Handled

    End Function

    ''' <summary>
    ''' After a pick through the reference button, the name that txtItiranMstCd exposes as m_Rm is
    ''' written into the grid at a place chosen by the column being edited.
    ''' </summary>
    Private Sub txtItiranMstCd_SansyoSelected(ByRef sender As Object, ByVal Cd As String) Handles txtItiranMstCd.SansyoSelected
        '参照ボタン経由でマスタ選択時の処理

        Dim vSheet = Me.spdMaster.ActiveSheet

        ' For columns 13, 58 and 60 the name goes into the column to the right (14, 59, 61),
        ' beside the code. For the odd columns 19 to 29 it replaces the text of the edited cell.
        ' Any other column writes nothing.
        Select Case m_curCol
            Case 13
                vSheet.Cells(m_curRow, 14).Text = txtItiranMstCd.m_Rm
            Case 19, 21, 23, 25, 27, 29
                vSheet.Cells(m_curRow, m_curCol).Text = txtItiranMstCd.m_Rm
            Case 58
                vSheet.Cells(m_curRow, 59).Text = txtItiranMstCd.m_Rm
            Case 60
                vSheet.Cells(m_curRow, 61).Text = txtItiranMstCd.m_Rm
            Case Else

        End Select

        ' This only releases the local reference; the sheet itself is untouched.
        vSheet = Nothing

    End Sub


    ''' <summary>表示開始</summary>
    Private Function FncShowItiran() As Integer
        ' iRtn stays -255 when the user keeps unsaved edits or an exception occurs; it becomes 0
        ' only after the worker has been started.
        Dim strErr As String = ""
        Dim iRtn As Integer = -255

        Try

            '編集されているデータがある場合確認します。
            If btnF5.Enabled = True Then
                ' An enabled btnF5 means there are unsaved edits. Answering No (the default
                ' button) reopens the editor on the active cell and returns -255 without
                ' reloading.
                If MessageBox.Show("入力内容は登録されていません。破棄してもよろしいですか？", "商品登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    '編集中にする
                    ShowEditor(spdMaster.ActiveSheet.ActiveRowIndex, spdMaster.ActiveSheet.ActiveColumnIndex)
                    Exit Try
                End If
            End If

            'エディタをクリア
            HideEditor(True)

            '「こんな条件設定できます」表示エリアをクリア
            lblSetumei.Text = ""

            '画面を操作できない状態にする
            Me.Enabled = False
            ' The form stays disabled, with the wait cursor and animation running, after this
            ' method returns 0. Only the Catch below restores them here.
            Me.Cursor = Cursors.WaitCursor

            'アニメーション開始
            Ani_ProgressRev1.StartDsp()

            '★一覧をクリア
            spdMaster.ActiveSheet.RowCount = 0
            ' The rows were cleared before the worker starts, so the grid is empty while data
            ' loads. RunWorkerAsync throws if the worker is already busy, which lands in the
            ' Catch.
            bgWorkerHyoji.RunWorkerAsync()

            iRtn = 0

        Catch ex As Exception
            'エラー
            Dim stFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            ' Besides building the message, the Catch re-enables the form, restores the cursor and
            ' stops the animation started above.
            strErr = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod().ReflectedType.ToString() & vbCrLf + stFrame.GetMethod().Name
            '画面を操作できる状態に戻す
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            'アニメーション終了
            Ani_ProgressRev1.EndDsp()
        Finally
            If strErr <> "" Then
                MessageBox.Show(strErr, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' After a failure the form switches to MyMode.InitErr once the message has been
                ' closed.
                SubChangeMode(MyMode.InitErr)
            End If
        End Try

        ' 0 means loading was started; -255 means it was cancelled or failed.
        Return iRtn

    End Function

    ''' <summary>
    ''' データ取得スレッド
    ''' </summary>
    Private Sub bgWorkerHyoji_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkerHyoji.DoWork

        ' Runs on the worker thread; strErr collects either an exception message or the text left
        ' in it by GetHin.
        Dim strErr As String = ""

        Try

            ' The result starts at the failure code -255 and becomes 0 only after GetHin succeeds,
            ' so any early exit reports failure.
            e.Result = -255

            ' All conditions are written into the shared m_Joken object that GetHin reads, after
            ' Initialize has reset it.
            With MDL_M52_Main.m_clsHin.m_Joken

                .Initialize()
                ' Setting All first means that when neither usage box is ticked, the branch below
                ' changes nothing and every usage class is searched.
                .SiyoKbn = MstDef.defFindSiyoKbn.All
                .HinBnrCd1 = txtFindHinBnrCd1.Text
                .HinBnrCd2 = txtFindHinBnrCd2.Text
                .HinBnrCd3 = txtFindHinBnrCd3.Text
                .HinBnrCd4 = txtFindHinBnrCd4.Text
                .HinBnrCd5 = txtFindHinBnrCd5.Text
                .HinBnrCd6 = txtFindHinBnrCd6.Text
                .SirskCd = txtFindSirskCd.Text
                .SoukoCd = txtFindSoukoCd.Text

                ' Both boxes ticked selects All and one box selects its value. With neither
                ' ticked, ZaikoYouhi keeps whatever Initialize left.
                If chkFindZaikoYou.Checked = True And chkFindZaikoHi.Checked = True Then
                    .ZaikoYouhi = CLS_M52_Hin.enmFindZaikoYouhi.All
                ElseIf chkFindZaikoYou.Checked Then
                    .ZaikoYouhi = CLS_M52_Hin.enmFindZaikoYouhi.Need
                ElseIf chkFindZaikoHi.Checked Then
                    .ZaikoYouhi = CLS_M52_Hin.enmFindZaikoYouhi.NotNeed
                End If

                If chkFindKoseiIppan.Checked Then
                    ' The two composition checkboxes add separate values, so ticking both adds 1
                    ' and 2 (a start of 0 gives 3).
                    .KouseiFl += 1
                End If

                If chkFindKoseiKansei.Checked Then
                    .KouseiFl += 2
                End If

                If chkFindSiyoOn.Checked = True And chkFindSiyoOff.Checked = True Then
                    .SiyoKbn = MstDef.defFindSiyoKbn.All
                ElseIf chkFindSiyoOn.Checked Then
                    .SiyoKbn = MstDef.defFindSiyoKbn.SiyoOn
                ElseIf chkFindSiyoOff.Checked Then
                    .SiyoKbn = MstDef.defFindSiyoKbn.SiyoOff
                End If

                ' Lot-type filter: both ticked gives All, one ticked gives its value, and neither
                ' leaves the value from Initialize.
                If chkFindLotFl_Normal.Checked And chkFindLotFl_Lot.Checked Then
                    .LotFl = CLS_M52_Hin.enmFindLotFl.All
                ElseIf chkFindLotFl_Normal.Checked Then
                    .LotFl = CLS_M52_Hin.enmFindLotFl.Normal
                ElseIf chkFindLotFl_Lot.Checked Then
                    .LotFl = CLS_M52_Hin.enmFindLotFl.Lot
                End If

                ' An item whose tag is blank or only spaces applies no business filter. A missing
                ' selection or tag throws and is reported through the Catch.
                If CType(cboItiranJigyou.SelectedItem.Tag, String).Trim() <> "" Then
                    .JigyouCd = CStr(cboItiranJigyou.SelectedItem.Tag)
                End If

                Dim strJoken As String = Trim(txtJoken.Text)
                ' The trimmed text is written back to txtJoken on the UI thread through Invoke,
                ' and the text read on the next line is that trimmed value.
                Me.Invoke(New MethodInvoker(Sub() txtJoken.Text = strJoken))
                ' Non-empty text becomes a pattern on one field only: code when radSearchCd is
                ' checked, the Km field when radSearchKm is checked, and name otherwise.
                If txtJoken.Text <> "" Then
                    If radSearchCd.Checked Then
                        .Cd_Like = txtJoken.Text
                    ElseIf radSearchKm.Checked Then
                        .Km_Like = txtJoken.Text
                    Else
                        .Nm_Like = txtJoken.Text
                    End If

                End If

            End With


            ' GetHin fills m_hinData from the conditions above. A negative return stops here with
            ' e.Result still -255.
            If MDL_M52_Main.m_clsHin.GetHin(m_hinData, strErr) < 0 Then
                Exit Try
            End If


            '戻り
            e.Result = 0

        Catch ex As Exception

            'エラー時は終了
            Dim stFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            ' The message is built the same way as in the UI handlers, from stack frame 0 of this
            ' worker method.
            strErr = ex.Message & vbCrLf & vbCrLf & stFrame.GetMethod().ReflectedType.ToString() & vbCrLf + stFrame.GetMethod().Name

        Finally
            If strErr <> "" Then
                ' The message box is shown from inside DoWork, before the worker finishes.
                MessageBox.Show(strErr, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' データ取得スレッドステータス通知
    ''' </summary>
    Private Sub bgWorkerHyoji_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorkerHyoji.ProgressChanged

    End Sub


#End Region

End Class

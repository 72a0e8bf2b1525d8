' Manages the supplier list screen's status hints, the in-grid editor controls and the background
' list fetch. When a function-key button or search control gets focus, a matching help line is
' written to lblSetumei. SetItiranCboList stores the edited cell in m_curRow/m_curCol and fills
' cboItiranCombo for that column. FncItiranKeyDown, SansyoSelected and the combo selection all
' read that stored cell position. Key presses in the editor controls either stay inside the
' control or close the editor and reopen it at a neighbouring cell of spdMaster. FncShowItiran
' disables the form and starts bgWorkerHyoji, whose DoWork builds the filter in
' MDL_M42_Main.m_clsSirsk.m_Joken and calls GetSirsk to fill m_sirskData.
Partial Public Class FRM_M42_001
    Inherits MiteRio.FRM_COM01_001

    '------------------------------------------------------------------------------------------------------------------------
    '   グローバル変数宣言
    '------------------------------------------------------------------------------------------------------------------------


    '------------------------------------------------------------------------------------------------------------------------
    '   名　称: btnF5_Enter         ***画面固有***
    '   返り値:  なし
    '   引き数: (In)    sender          イベントソース
    '   　　:   (In)    e               イベント引き数
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub btnF5_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnF5.Enter, btnF6.Enter, btnF7.Enter, btnF8.Enter,
                                                    btnF9.Enter, btnF10.Enter, btnF11.Enter, btnF12.Enter, btnHyoji.Enter, txtJoken.Enter,
                                                    cboItiranJigyou.Enter, radSearchCd.Enter, radSearchNm.Enter, radSearchKm.Enter

        ' The sender's control name picks the hint text, so the Case labels must match the names
        ' of the controls in the Handles list exactly; a renamed control falls to Case Else and
        ' clears the hint.
        Dim strCtlName As String

        strCtlName = CType(sender, Control).Name
        Select Case strCtlName

            Case "btnF5"
                Me.lblSetumei.Text = "【登録】入力内容を保存します"
            Case "btnF6"
                Me.lblSetumei.Text = "【取消】入力内容を破棄して初期表示に戻ります"
            Case "btnF7"
                ' btnF7 has no hint, so focusing it clears any text left in the label by the
                ' previously focused control.
                Me.lblSetumei.Text = ""
            Case "btnF8"
                ' The hint is built from btnF8's caption at the moment it gets focus, so it
                ' follows whatever the button currently shows: a caption X yields 【X】表示方法をXに変更します.
                Me.lblSetumei.Text = "【" & Me.btnF8.Text & "】表示方法を" & Me.btnF8.Text & "に変更します"
            Case "btnF9"
                Me.lblSetumei.Text = "【削除】表示中の仕入先を削除します"
            Case "btnF10"
                Me.lblSetumei.Text = "【印刷、出力】仕入先の印刷、エクセル出力、テキスト出力します"
            Case "btnF11"
                Me.lblSetumei.Text = "【複写】現在選択中の仕入先を新規仕入先に複写します"
            Case "btnF12"
                Me.lblSetumei.Text = "【終了】入力/変更内容を破棄してこの画面を終了します"

            Case "cboItiranJigyou"
                Me.lblSetumei.Text = "【事業所】指定した事業所で絞り込みます"
            Case "radSearchCd"
                Me.lblSetumei.Text = "【コード】コードを指定して絞り込みます。あいまい検索します"
            Case "radSearchNm"
                Me.lblSetumei.Text = "【名称】名称を指定して絞り込みます。名称１と２をあいまい検索します"
            Case "radSearchKm"
                Me.lblSetumei.Text = "【カナ】カナを指定して絞り込みます。あいまい検索します"
            Case "txtJoken"
                Me.lblSetumei.Text = "【絞込条件】絞り込む文字を入力してください"

            Case "btnHyoji"
                Me.lblSetumei.Text = "【表示】クリックすると指定した条件で一覧表示します"

            Case Else
                Me.lblSetumei.Text = ""

        End Select

    End Sub


    ''' <summary>
    ''' Stores the target cell first, because FncItiranKeyDown and txtItiranMstCd_SansyoSelected
    ''' later read m_curRow/m_curCol as the cell being edited. PI_Col must be at least 1, since the
    ''' cell at PI_Col - 1 is read to preselect an entry.
    ''' </summary>
    Private Sub SetItiranCboList(ByVal PI_Row As Integer, ByVal PI_Col As Integer)
        'アクティブな行列位置により、一覧のコンボボックスの中身を設定する
        Dim sErrMsg As String = ""
        Dim intRow As Integer
        Dim arrList As List(Of MstDef.gtypValList) = Nothing
        Try
            'シートの列位置によってコンボボックスの中身を作る
            Me.m_curCol = PI_Col
            Me.m_curRow = PI_Row
            ' Items are cleared on every call so entries from the previous column never mix with
            ' the new list; a column with no Case here leaves the combo empty.
            Me.cboItiranCombo.Items.Clear()
            Select Case Me.m_curCol
                ' Column 24 copies text and Tag from each cboJigyou item instead of using a shared
                ' list, so arrList stays Nothing and the loop below is skipped.
                Case 24                    '事業所
                    For intRow = 0 To Me.cboJigyou.Items.Count - 1
                        Me.cboItiranCombo.AddList(CStr(Me.cboJigyou.Items(intRow).Text), Me.cboJigyou.Items(intRow).Tag)
                    Next intRow
                Case 68                    '手数料負担
                    arrList = MDL_M42_Main.m_listTesuuryoFl
                Case 38                    '仕入先種別
                    arrList = m_listSirskSyubetu
                ' Column 45 gets exactly two entries: the active cell's current text as value "0"
                ' and the fixed entry "変更、確認" as value "1".
                Case 45                    '支払条件：支払
                    cboItiranCombo.AddList(spdMaster.ActiveSheet.ActiveCell.Text, "0")
                    cboItiranCombo.AddList("変更、確認", "1")
                Case 58                    '消費税計算区分
                    arrList = m_listTaxProcFl
                Case 60                    '消費税計算方式
                    arrList = m_listTaxHsuFl
                Case 62                    '税区分計算方式
                    arrList = m_listKngHsuFL
                Case 64                    '対象取消区分
                    arrList = m_listTkaSyurui
                Case 42
                    arrList = m_listSihSiyoKbn

                Case 78
                    '使用区分
                    arrList = m_listSiyoKbn

                Case 80
                    arrList = m_listFbFl

                Case 89
                    arrList = m_listFbKozaSyu

                Case 92
                    arrList = m_listFbTakoFl

                Case 94
                    '手数料フラグ
                    arrList = m_listFbTesuryoFl

                Case 97
                    arrList = m_listFbFuriHouFl

            End Select
            ' Only the columns that assigned a shared list reach this loop, adding each entry's nm
            ' as the text and value as the value, in list order.
            If arrList IsNot Nothing Then
                For intRow = 0 To arrList.Count - 1
                    cboItiranCombo.AddList(arrList(intRow).nm, arrList(intRow).value)
                Next
            End If
            ' コンボボックスでもとの値がセットされていればリストのその行をカレントにしてセット
            FK04.FK04_GetComboSelectIndex(cboItiranCombo, Me.spdMaster.ActiveSheet.Cells(PI_Row, PI_Col - 1).Text, True, 0, 0)

        Catch ex As Exception
            ' GetFrame(0) of a fresh stack trace is this method, so the message names this class
            ' and method. The Finally block shows it only when a message was set.
            Dim thismethod As System.Reflection.MethodBase = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod
            sErrMsg = ex.Message & vbCrLf & vbCrLf & thismethod.ReflectedType.ToString & vbCrLf & thismethod.Name
        Finally
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Every in-list editor, including the numeric box's KeyDownArrow event, shares the same
    ''' navigation logic. The Boolean result is ignored; the effect is carried by e.Handled.
    ''' </summary>
    Private Sub txtJigyouCd_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtItiranMstCd.KeyDown,
                                                                                                              txtItiranStr.KeyDown,
                                                                                                              txtItiranCd.KeyDown,
                                                                                                              txtItiranNum.KeyDown, txtItiranNum.KeyDownArrow,
                                                                                                              txtItiranDate.KeyDown,
                                                                                                              cboItiranCombo.KeyDown,
                                                                                                              cboItiranKeisyoNm.KeyDown,
                                                                                                              txtItiranYayoiHjo.KeyDown,
                                                                                                              txtItiranBugyoTorisk.KeyDown,
                                                                                                              txtItiranDaijinHjo.KeyDown

        '一覧のカーソルを制御する
        FncItiranKeyDown(sender, e)
    End Sub


    ''' <summary>
    ''' Applies only while focus is on a control whose name starts with txtItiran or cboItiran.
    ''' keyData equals Keys.Tab only with no modifier, so Shift+Tab goes to the base handling.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        '一覧でのTabキー制御
        If Mid(Me.ActiveControl.Name, 1, 9) = "txtItiran" Or Mid(Me.ActiveControl.Name, 1, 9) = "cboItiran" Then
            If keyData = Keys.Tab Then  'Tabのみここで判断する
                ' Moves focus forward to the next tab stop after spdMaster (nested controls
                ' included, wrapping at the end), and returns True so the default Tab handling
                ' does not run as well.
                Me.SelectNextControl(Me.spdMaster, True, True, True, True)
                Return True
            Else
                Return (MyBase.ProcessDialogKey(keyData))
            End If
        Else
            Return (MyBase.ProcessDialogKey(keyData))
        End If
    End Function


    ''' <summary>
    ''' Each handled key follows the same order: set e.Handled, close the editor with
    ''' HideEditor(True), work out the next cell, then ShowEditor there. Any key held with Ctrl, Alt
    ''' or Shift is left to the control.
    ''' </summary>
    Private Function FncItiranKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        'エディットモードでのカーソル制御
        Dim strErrMsg As String = ""
        Dim intNextRow As Integer
        Dim intNextCol As Integer

        Try
            ' While the sender's drop-down list is open, every key is left to the list, so arrows
            ' move within it instead of moving between cells.
            If CtlDef.GetCustomControlIsDroppedDown(sender) = True Then Exit Try
            Select Case e.KeyCode
                Case Keys.Enter
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        e.Handled = True
                        HideEditor(True)        '一覧入力終了
                        ' The next cell is worked out by SpdComm.SubSearchNextCell from the stored
                        ' current position into intNextRow/intNextCol before the editor is
                        ' reopened there.
                        SpdComm.SubSearchNextCell(spdMaster.ActiveSheet, m_curRow, m_curCol, intNextRow, intNextCol)
                        ShowEditor(intNextRow, intNextCol)
                    End If

                Case Keys.Up
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        ' At the first row Up is not handled, so the editor stays open and the key
                        ' reaches the control.
                        If m_curRow = 0 Then Exit Try
                        e.Handled = True
                        HideEditor(True)        '一覧入力終了
                        intNextRow = m_curRow - 1
                        intNextCol = m_curCol
                        ShowEditor(intNextRow, intNextCol)
                    End If

                Case Keys.Down
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        ' At the last row Down is likewise left to the control.
                        If m_curRow = spdMaster.ActiveSheet.RowCount - 1 Then Exit Try
                        e.Handled = True
                        HideEditor(True)        '一覧入力終了
                        intNextRow = m_curRow + 1
                        intNextCol = m_curCol
                        ShowEditor(intNextRow, intNextCol)
                    End If

                Case Keys.Left
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        If m_curCol = 0 Then Exit Try
                        ' For text and numeric boxes, Left leaves the cell only when the caret is
                        ' at position 0 with nothing selected; otherwise the key moves the caret
                        ' within the text. Any other sender type leaves the cell at once.
                        If TypeOf sender Is GrapeCity.Win.Editors.GcTextBox Then
                            With CType(sender, GrapeCity.Win.Editors.GcTextBox)
                                If .SelectionStart = 0 And .SelectionLength = 0 Then
                                    '一つ左の非表示列は見ない･･･とりあえずテスト
                                Else
                                    Exit Try
                                End If
                            End With
                        ElseIf TypeOf sender Is GrapeCity.Win.Editors.GcNumber Then
                            With CType(sender, GrapeCity.Win.Editors.GcNumber)
                                If .SelectionStart = 0 And .SelectionLength = 0 Then
                                Else
                                    Exit Try
                                End If
                            End With
                        End If
                        e.Handled = True
                        HideEditor(True)        '一覧入力終了
                        intNextRow = m_curRow
                        intNextCol = m_curCol
                        ' Searches leftwards for the nearest visible column, e.g. from column 5
                        ' with 3 and 4 hidden it lands on 2. If no visible column is found,
                        ' intNextCol keeps m_curCol and the editor reopens in the same cell.
                        For intTmp = m_curCol - 1 To 0 Step -1
                            If spdMaster.ActiveSheet.Columns(intTmp).Visible = True Then
                                intNextCol = intTmp
                                Exit For
                            End If
                        Next intTmp
                        ShowEditor(intNextRow, intNextCol)
                    End If

                Case Keys.Right
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        If m_curCol = Me.spdMaster.ActiveSheet.ColumnCount - 1 Then Exit Try
                        If TypeOf sender Is GrapeCity.Win.Editors.GcTextBox Then
                            With CType(sender, GrapeCity.Win.Editors.GcTextBox)
                                ' Right leaves the cell only when the caret sits after the last
                                ' character (SelectionStart equals Text.Length) with no selection.
                                If .SelectionStart = .Text.Length And .SelectionLength = 0 Then
                                Else
                                    Exit Try
                                End If
                            End With
                        ElseIf TypeOf sender Is GrapeCity.Win.Editors.GcNumber Then
                            With CType(sender, GrapeCity.Win.Editors.GcNumber)
                                If .SelectionStart = .Text.Length And .SelectionLength = 0 Then
                                    '一つ右の非表示列は見ない･･･とりあえずテスト
                                Else
                                    Exit Try
                                End If
                            End With
                        End If
                        e.Handled = True
                        HideEditor(True)        '一覧入力終了
                        intNextRow = m_curRow
                        intNextCol = m_curCol
                        ' Searches rightwards for the nearest visible column; if none is visible,
                        ' the editor reopens in the current cell.
                        For intTmp = m_curCol + 1 To spdMaster.ActiveSheet.Columns.Count - 1
                            If spdMaster.ActiveSheet.Columns(intTmp).Visible = True Then
                                intNextCol = intTmp
                                Exit For
                            End If
                        Next intTmp
                        ShowEditor(intNextRow, intNextCol)
                    End If

                Case Keys.Home
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        If m_curCol = 0 Then Exit Try
                        If TypeOf sender Is GrapeCity.Win.Editors.GcTextBox Then
                            With CType(sender, GrapeCity.Win.Editors.GcTextBox)
                                If .SelectionStart = 0 And .SelectionLength = 0 Then
                                Else
                                    Exit Try
                                End If
                            End With
                        ElseIf TypeOf sender Is GrapeCity.Win.Editors.GcNumber Then
                            With CType(sender, GrapeCity.Win.Editors.GcNumber)
                                If .SelectionStart = 0 And .SelectionLength = 0 Then
                                Else
                                    Exit Try
                                End If
                            End With
                        End If
                        e.Handled = True
                        HideEditor(True)        '一覧入力終了
                        intNextRow = m_curRow
                        ' Home always jumps to column 1 of the same row, without checking that
                        ' column's visibility.
                        intNextCol = 1
                        ShowEditor(intNextRow, intNextCol)
                    End If

                Case Keys.End
                    If e.Control = False And e.Alt = False And e.Shift = False Then
                        If m_curCol = Me.spdMaster.ActiveSheet.ColumnCount - 1 Then Exit Try
                        If TypeOf sender Is GrapeCity.Win.Editors.GcTextBox Then
                            With CType(sender, GrapeCity.Win.Editors.GcTextBox)
                                If .SelectionStart = .Text.Length And .SelectionLength = 0 Then
                                Else
                                    Exit Try
                                End If
                            End With
                        ElseIf TypeOf sender Is GrapeCity.Win.Editors.GcNumber Then
                            With CType(sender, GrapeCity.Win.Editors.GcNumber)
                                If .SelectionStart = .Text.Length And .SelectionLength = 0 Then
                                Else
                                    Exit Try
                                End If
                            End With
                        End If
                        e.Handled = True
                        HideEditor(True)        '一覧入力終了
                        intNextRow = m_curRow
                        ' End always jumps to column 102 of the same row, again without a
                        ' visibility check.
                        intNextCol = 102
                        ShowEditor(intNextRow, intNextCol)
                    End If

            End Select

        Catch ex As Exception
            Dim thismethod As System.Reflection.MethodBase = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod
            strErrMsg = ex.Message & vbCrLf & vbCrLf & thismethod.ReflectedType.ToString & vbCrLf & thismethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ' Returns False whenever the key was left to the control, including when an exception was
        ' raised before e.Handled was set.
        Return e.Handled
    End Function


    ''' <summary>
    ''' After a lookup selection, writes the looked-up name into the column just right of the code
    ''' column being edited, e.g. a code in column 25 puts m_Rm into column 26. Column 70 uses m_Nm1
    ''' instead, and any column not listed writes nothing.
    ''' </summary>
    Private Sub txtItiranMstCd_SansyoSelected(ByRef sender As Object, ByVal Cd As String) Handles txtItiranMstCd.SansyoSelected
        Dim commSpd As FarPoint.Win.Spread.SheetView = spdMaster.ActiveSheet
        Select Case Me.m_curCol
            Case 35
                commSpd.Cells(m_curRow, 36).Text = txtItiranMstCd.m_Rm
            Case 25
                commSpd.Cells(m_curRow, 26).Text = txtItiranMstCd.m_Rm
            Case 27
                commSpd.Cells(m_curRow, 28).Text = txtItiranMstCd.m_Rm
            Case 29
                commSpd.Cells(m_curRow, 30).Text = txtItiranMstCd.m_Rm
            Case 31
                commSpd.Cells(m_curRow, 32).Text = txtItiranMstCd.m_Rm
            Case 33
                commSpd.Cells(m_curRow, 34).Text = txtItiranMstCd.m_Rm
            Case 39
                commSpd.Cells(m_curRow, 40).Text = txtItiranMstCd.m_Rm

            Case 70
                commSpd.Cells(m_curRow, 71).Text = txtItiranMstCd.m_Nm1

            Case 72
                commSpd.Cells(m_curRow, 73).Text = txtItiranMstCd.m_Rm

        End Select
        ' Only drops this method's local reference; the sheet itself is untouched.
        commSpd = Nothing
    End Sub


    ''' <summary>
    ''' Returns 0 once the background fetch has been started and -255 in every other case, including
    ''' when the user keeps the unsaved input.
    ''' </summary>
    Private Function FncShowItiran() As Integer
        'グリッドを表示（データ取得）
        Dim sErrMsg As String = ""
        Dim intRtn As Integer = -255

        Try
            ' An enabled btnF5 is taken as a sign of unsaved input. Button2 (No) is the default
            ' answer, so pressing Enter keeps the input.
            If Me.btnF5.Enabled = True Then
                If MessageBox.Show("入力内容は登録されていません。破棄してもよろしいですか？",
                                    "仕入先登録",
                                    MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Question,
                                    MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                    ' On No, the editor is reopened at the sheet's active cell and no fetch is
                    ' started.
                    ShowEditor(Me.spdMaster.ActiveSheet.ActiveRowIndex, Me.spdMaster.ActiveSheet.ActiveColumnIndex)
                    Exit Try
                End If
            End If

            HideEditor(True)    '一覧入力終了
            Me.lblSetumei.Text = ""
            ' The form stays disabled with the wait cursor after this method returns; only the
            ' Catch path below restores them here.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Me.Ani_ProgressRev1.StartDsp()      'Ｐｒｏｇｒ表示
            Me.spdMaster.ActiveSheet.RowCount = 0   'M42_002からの戻り時に表示が残っていて、
            Me.lblCurrentName.Text = ""             '再表示時に最後のレコードだけ残るので０クリアしておく
            ' If RunWorkerAsync throws (a BackgroundWorker that is already busy does), the Catch
            ' restores the form, and Finally then shows the message and switches to
            ' MyMode.InitErr.
            Me.bgWorkerHyoji.RunWorkerAsync()           '一覧データ取得
            intRtn = 0

        Catch ex As Exception
            Dim thismethod As System.Reflection.MethodBase = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod
            sErrMsg = ex.Message & vbCrLf & vbCrLf & thismethod.ReflectedType.ToString & vbCrLf & thismethod.Name
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Me.Ani_ProgressRev1.EndDsp()              'Ｐｒｏｇｒ表示終了
        Finally
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                SubChangeMode(MyMode.InitErr)
            End If
        End Try

        Return intRtn

    End Function


    ''' <summary>
    ''' Runs on the BackgroundWorker's thread. e.Result is preset to -255 so an exception before
    ''' GetSirsk finishes leaves the error value as the result.
    ''' </summary>
    Private Sub bgWorkerHyoji_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkerHyoji.DoWork
        'データの絞込み
        Dim sErrMsg As String = ""
        Dim intRtn As Integer

        Try
            e.Result = -255  'エラー
            intRtn = -255

            '絞り込み条件
            With MDL_M42_Main.m_clsSirsk.m_Joken
                ' Initialize resets the condition object before the flags are added, because the
                ' bit sums below use += and would otherwise add onto the previous search's values.
                .Initialize()
                'ボタン、チェックボックス系の処理
                If chkFindSimeTuki.Checked = True Then
                    ' SimeType is a bit sum of the closing-type checkboxes, 1, 2 and 4, e.g. the
                    ' first and third checked gives 1 + 4 = 5.
                    .SimeType += 1
                End If
                If chkFindSimeSyu.Checked = True Then
                    .SimeType += 2
                End If
                If chkFindSimeTudo.Checked = True Then
                    .SimeType += 4
                End If
                If chkFindTaxProcSoto.Checked = True Then
                    ' TaxProcKbn sums 2, 4, 1 and 16 for the four tax-processing checkboxes, e.g.
                    ' 外 and なし checked gives 2 + 16 = 18. Each flag is a distinct bit, so every
                    ' combination gives a distinct sum.
                    .TaxProcKbn += 2
                End If
                If chkFindTaxProcUti.Checked = True Then
                    .TaxProcKbn += 4
                End If
                If chkFindTaxProcIkkatu.Checked = True Then
                    .TaxProcKbn += 1
                End If
                If chkFindTaxProcNasi.Checked = True Then
                    .TaxProcKbn += 16
                End If
                .SihskCd = Me.txtFindSihskCd.Text
                .SimeYmd_Any = Me.txtFindSimebi.Text
                .Adr_Like = Me.txtFindAdr.Text.Trim
                .SirskBnrCd1 = Me.txtFindSirskBnrCd1.Text
                .SirskBnrCd2 = Me.txtFindSirskBnrCd2.Text
                .SirskBnrCd3 = Me.txtFindSirskBnrCd3.Text
                .SirskBnrCd4 = Me.txtFindSirskBnrCd4.Text
                .SirskBnrCd5 = Me.txtFindSirskBnrCd5.Text
                .TikuCd = Me.txtFindTikuCd.Text
                ' The office filter is set only when the selected item's Tag, trimmed, is not
                ' empty, so an entry with a blank Tag leaves JigyouCd as Initialize set it.
                If CType(cboItiranJigyou.SelectedItem.Tag, String).Trim <> "" Then
                    .JigyouCd = CType(Me.cboItiranJigyou.SelectedItem.Tag, String)
                End If
                Dim strJoken As String = Trim(Me.txtJoken.Text)
                ' The trimmed text is written back through Invoke so the control is updated on the
                ' UI thread; Invoke waits for completion, so the read below already sees the
                ' trimmed value.
                Me.Invoke(New MethodInvoker(Sub() Me.txtJoken.Text = strJoken))
                ' Only one of the three Like conditions is set, and the name search is used
                ' whenever neither the code nor the kana option is checked.
                If Me.txtJoken.Text <> "" Then
                    If Me.radSearchCd.Checked = True Then
                        .Cd_Like = Me.txtJoken.Text
                    ElseIf Me.radSearchKm.Checked = True Then
                        .Km_Like = Me.txtJoken.Text
                    Else
                        .Nm_Like = Me.txtJoken.Text
                    End If
                End If

            End With

            ' GetSirsk fills m_sirskData from the prepared conditions; its return code becomes
            ' e.Result, replacing the preset -255.
            intRtn = MDL_M42_Main.m_clsSirsk.GetSirsk(Me.m_sirskData, sErrMsg)
            e.Result = intRtn

        Catch ex As Exception
            Dim thismethod As System.Reflection.MethodBase = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod
            sErrMsg = ex.Message & vbCrLf & vbCrLf & thismethod.ReflectedType.ToString & vbCrLf & thismethod.Name
        Finally
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Progress reports are ignored; the progress animation is started by FncShowItiran through
    ''' Ani_ProgressRev1 instead.
    ''' </summary>
    Private Sub bgWorkerHyoji_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorkerHyoji.ProgressChanged
        '機能なし

    End Sub


End Class

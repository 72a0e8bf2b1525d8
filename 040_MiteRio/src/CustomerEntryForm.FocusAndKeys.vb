' Provides the customer entry form's help text and keyboard handling for the editors that float
' over the spdMaster grid. When a detail field, function button or search control gets focus, the
' matching description is put into lblSetumei, either through ShowSetumei with a per-control
' number or as literal text. SetItiranCboList records the cell being edited in m_curRow and
' m_curCol and fills the shared grid combo for that column. FncItiranKeyDown reads m_curRow and
' m_curCol to close the editor with HideEditor and reopen it on a neighbouring cell with
' ShowEditor, and the reference-selected handler writes a looked-up name into the cell beside
' m_curCol. Those two fields must therefore point at the cell being edited before key or lookup
' handling runs.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Data.SqlClient
Imports FarPoint.Win.Spread.Model
Imports GrapeCity.Win.Editors

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

#Region "フォーカス取得時"
    ''' <summary>
    ''' Shared Enter handler for the detail input controls. The matching control's help is shown in
    ''' lblSetumei, and the two name boxes are also hooked to the IME.
    ''' </summary>
    Private Sub txtCd_Enter(sender As Object, e As EventArgs) Handles txtCd.Enter, txtNm1.Enter, txtNm2.Enter,
        _kanaNameText.Enter, txtRm.Enter,
        txtPostNo.Enter, txtAdr1.Enter, txtAdr2.Enter, txtTelno.Enter, _faxText.Enter, txtMail.Enter, txtUrl.Enter,
        txtBikou.Enter,
        txtTokskKbn1.Enter, txtTokskKbn2.Enter, txtTokskKbn3.Enter, txtTokskKbn4.Enter, txtTokskKbn5.Enter,
        txtTokskBnrCd1.Enter,
        txtEigTntCd.Enter,
        cboTokskSyubetu.Enter,
        txtTikuCd.Enter,
        BillingCustomerCodeBox.Enter,
        cboTaxProcFl.Enter, _taxRoundingCombo.Enter, cboGenkakeFl.Enter,
        txtIraininNm.Enter,
        txtJidoBankCd.Enter, txtJidoBankNm.Enter, txtJidoSitenCd.Enter, txtJidoSitenNm.Enter,
        txtJidoKozaNo.Enter, txtJidoMeigi.Enter,
        cboKeisyoNm.Enter, txtBikou2.Enter, txtBikou3.Enter, _usageTypeCombo.Enter, _businessCombo.Enter,
        txtTokskBnrCd2.Enter, txtTokskBnrCd3.Enter, txtTokskBnrCd4.Enter, txtTokskBnrCd5.Enter, ParentCheck.Enter,
        cboNyukinGrpKbn.Enter, txtYsn_t_day.Enter, txtYsn_t_gak.Enter, txtYsn_r_day.Enter, txtYsn_r_gak.Enter,
        radSimeTuki.Enter, radSimeSyu.Enter, radSimeTudo.Enter, cboSimeYmd1.Enter, cboSimeYmd2.Enter, cboSimeYmd3.Enter,
        PerInvoiceCollectionCodeBox.Enter, txtKaisyuCd1.Enter, txtKaisyuCd2.Enter, txtKaisyuCd3.Enter,
        txtChuketKaisyuCd.Enter, txtHonketKaisyuCd.Enter, cboChuketM.Enter, cboChuketD.Enter, cboHonketM.Enter, cboHonketD.Enter,
        _amountRoundingCombo.Enter, cboTkaSyurui.Enter, txtTkaKakeRate.Enter, txtGotantou.Enter,
        _invoicePrintCombo.Enter, cboSokudenFl.Enter, _sealPrintCombo.Enter, txtUnsouCd.Enter, txtSoufuCd.Enter,
        cboTesuuryoFl.Enter, txtTegataSite.Enter, BankAccountCodeBox.Enter, txtSousaiSirskCd.Enter,
        AutoDebitRequiredCheck.Enter, radJidoHikiKozaFl_KozaCd.Enter, radJidoHikiKozaFl_Toksk.Enter,
        radJidoKozaSyu_Toza.Enter, radJidoKozaSyu_Futu.Enter,
        YayoiSubsidiaryText.Enter, txtBugyoTorisk.Enter, TreasurySubsidiaryText.Enter
        ' Select Case True tests each Case as a Boolean in order and runs only the first one that
        ' is True. Each "sender Is" compares object references, so a control matches only through
        ' its own variable, never by name or text.
        Select Case True
            Case sender Is txtCd : ShowSetumei(enmTaisyo.Detail, 2)

            Case sender Is txtNm1 : ShowSetumei(enmTaisyo.Detail, 3)
                ' Each time txtNm1 gets focus, _kanaNameText is made the target for the IME
                ' reading string. Readings typed into the name then land in the kana field.
                ImeComp.SetReadingStringOutput(txtNm1, New ReadingStringOutput(_kanaNameText))
            Case sender Is txtNm2 : ShowSetumei(enmTaisyo.Detail, 4)
                ' txtNm2 points at the same _kanaNameText as txtNm1, so both name lines feed a
                ' single kana field.
                ImeComp.SetReadingStringOutput(txtNm2, New ReadingStringOutput(_kanaNameText))

            Case sender Is cboKeisyoNm : ShowSetumei(enmTaisyo.Detail, 5)
            Case sender Is txtRm : ShowSetumei(enmTaisyo.Detail, 6)
            Case sender Is _kanaNameText : ShowSetumei(enmTaisyo.Detail, 7)

            Case sender Is txtPostNo : ShowSetumei(enmTaisyo.Detail, 8)
            Case sender Is txtAdr1 : ShowSetumei(enmTaisyo.Detail, 9)
            Case sender Is txtAdr2 : ShowSetumei(enmTaisyo.Detail, 10)
            Case sender Is txtTelno : ShowSetumei(enmTaisyo.Detail, 11)
            Case sender Is _faxText : ShowSetumei(enmTaisyo.Detail, 12)
            Case sender Is txtMail : ShowSetumei(enmTaisyo.Detail, 13)
            Case sender Is txtUrl : ShowSetumei(enmTaisyo.Detail, 14)

            Case sender Is txtBikou : ShowSetumei(enmTaisyo.Detail, 15)
            Case sender Is txtBikou2 : ShowSetumei(enmTaisyo.Detail, 16)
            Case sender Is txtBikou3 : ShowSetumei(enmTaisyo.Detail, 17)
            Case sender Is _usageTypeCombo : ShowSetumei(enmTaisyo.Detail, 110)
            ' All five class code boxes share help number 86, so any wording change applies to all
            ' of them.
            Case sender Is txtTokskKbn1,
                 sender Is txtTokskKbn2,
                 sender Is txtTokskKbn3,
                 sender Is txtTokskKbn4,
                 sender Is txtTokskKbn5 : ShowSetumei(enmTaisyo.Detail, 86)
            Case sender Is _businessCombo : ShowSetumei(enmTaisyo.Detail, 21)
            ' All five classification code boxes share help number 91.
            Case sender Is txtTokskBnrCd1,
                 sender Is txtTokskBnrCd2,
                 sender Is txtTokskBnrCd3,
                 sender Is txtTokskBnrCd4,
                 sender Is txtTokskBnrCd5 : ShowSetumei(enmTaisyo.Detail, 91)
            Case sender Is txtEigTntCd : ShowSetumei(enmTaisyo.Detail, 18)
            Case sender Is cboTokskSyubetu : ShowSetumei(enmTaisyo.Detail, 52)
            Case sender Is txtTikuCd : ShowSetumei(enmTaisyo.Detail, 101)
            ' The parent-billing check box uses literal text here instead of a ShowSetumei number.
            Case sender Is ParentCheck : lblSetumei.Text = "【請求先として使用】この得意先を請求先としても使用する" _
                & "場合はチェックをONにしてください。別の得意先を請求先にする場合はその得意先コードを右に指定して下" _
                & "さい。"

            Case sender Is BillingCustomerCodeBox : ShowSetumei(enmTaisyo.Detail, 24)
            Case sender Is cboNyukinGrpKbn : ShowSetumei(enmTaisyo.Detail, 25)
            Case sender Is txtYsn_t_day : ShowSetumei(enmTaisyo.Detail, 45)
            Case sender Is txtYsn_t_gak : ShowSetumei(enmTaisyo.Detail, 46)
            Case sender Is txtYsn_r_day : ShowSetumei(enmTaisyo.Detail, 47)
            Case sender Is txtYsn_r_gak : ShowSetumei(enmTaisyo.Detail, 48)

            ' All three closing-form radio buttons show the same literal text.
            Case sender Is radSimeTuki, sender Is radSimeSyu, sender Is radSimeTudo
                lblSetumei.Text = "【締切形式】締切形式を選択してください。請求先依存の項目です。請求先として使用する" _
                & "得意先のみ設定できます。"

            ' The closing-day help depends on which closing-form radio button is checked. Only the
            ' monthly and weekly forms have text here; when neither is checked, lblSetumei is not
            ' assigned and keeps its earlier text.
            Case sender Is cboSimeYmd1, sender Is cboSimeYmd2, sender Is cboSimeYmd3
                If radSimeTuki.Checked = True Then
                    lblSetumei.Text = "【締日】リストから選択してください。末日は99です。締日１は必須入力です。請求先依" _
                    & "存の項目です。請求先として使用する得意先のみ設定できます。"

                ElseIf radSimeSyu.Checked = True Then
                    ' In the weekly form the day values 91 to 97 stand for Monday to Sunday, as
                    ' the label text states.
                    lblSetumei.Text = "【締日】リストから選択してください。91=月曜、92=火曜、93=水曜、94=木曜、95=金曜、" _
                    & "96=土曜、97=日曜です。請求先依存の項目です。請求先として使用する得意先のみ設定できます。"

                End If


            ' The text ends with the code box's m_Rm as the current setting. This relies on
            ' DirectCast, so sender has to be a Ctl_GcCdBox here.
            Case sender Is PerInvoiceCollectionCodeBox
                lblSetumei.Text = "【回収方法】回収方法を選択してください。請求先依存の項目です。請求先として使用する" _
                    & "得意先のみ設定できます。" _
                    & "[現在の設定]" & DirectCast(sender, Ctl_GcCdBox).m_Rm

            ' Five collection code boxes share one text, and each appends its own m_Rm read
            ' through DirectCast.
            Case sender Is txtKaisyuCd1, sender Is txtKaisyuCd2, sender Is txtKaisyuCd3, sender Is txtChuketKaisyuCd, sender Is txtHonketKaisyuCd
                lblSetumei.Text = "【回収方法】締めに対応する回収方法を選択してください。請求先依存の項目です。請求先と" _
                    & "して使用する得意先のみ設定できます。[現在の設定]" & DirectCast(sender, Ctl_GcCdBox).m_Rm

            ' The month and day combos of each settlement date share one text per date.
            Case sender Is cboChuketM, sender Is cboChuketD
                lblSetumei.Text = "【中間決算日】通常の締日と別に締切を行う場合は中間決算日を指定してください。末日は99で" _
                    & "す。請求先依存の項目です。請求先として使用する得意先のみ設定できます。"

            Case sender Is cboHonketM, sender Is cboHonketD
                lblSetumei.Text = "【本決算日】通常の締日と別に締切を行う場合は本決算日を指定してください。末日は99です。" _
                    & "請求先依存の項目です。請求先として使用する得意先のみ設定できます。"

            Case sender Is cboTaxProcFl : ShowSetumei(enmTaisyo.Detail, 73)
            Case sender Is _taxRoundingCombo : ShowSetumei(enmTaisyo.Detail, 75)
            Case sender Is _amountRoundingCombo : ShowSetumei(enmTaisyo.Detail, 77)
            Case sender Is cboTkaSyurui : ShowSetumei(enmTaisyo.Detail, 79)
            Case sender Is txtTkaKakeRate : ShowSetumei(enmTaisyo.Detail, 80)
            Case sender Is txtGotantou : ShowSetumei(enmTaisyo.Detail, 81)
            Case sender Is _invoicePrintCombo : ShowSetumei(enmTaisyo.Detail, 83)
            Case sender Is cboSokudenFl : ShowSetumei(enmTaisyo.Detail, 85)
            Case sender Is _sealPrintCombo : ShowSetumei(enmTaisyo.Detail, 50)
            Case sender Is txtUnsouCd : ShowSetumei(enmTaisyo.Detail, 103)
            Case sender Is txtSoufuCd : ShowSetumei(enmTaisyo.Detail, 105)
            Case sender Is cboTesuuryoFl : ShowSetumei(enmTaisyo.Detail, 54)
            Case sender Is txtTegataSite : ShowSetumei(enmTaisyo.Detail, 55)
            Case sender Is BankAccountCodeBox : ShowSetumei(enmTaisyo.Detail, 56)
            Case sender Is txtSousaiSirskCd : ShowSetumei(enmTaisyo.Detail, 58)
            Case sender Is txtIraininNm : ShowSetumei(enmTaisyo.Detail, 60)
            Case sender Is AutoDebitRequiredCheck : ShowSetumei(enmTaisyo.Detail, 61)
            Case sender Is radJidoHikiKozaFl_KozaCd,
                 sender Is radJidoHikiKozaFl_Toksk : ShowSetumei(enmTaisyo.Detail, 62)

            Case sender Is txtJidoBankCd : ShowSetumei(enmTaisyo.Detail, 64)
            Case sender Is txtJidoBankNm : ShowSetumei(enmTaisyo.Detail, 65)
            Case sender Is txtJidoSitenCd : ShowSetumei(enmTaisyo.Detail, 66)
            Case sender Is txtJidoSitenNm : ShowSetumei(enmTaisyo.Detail, 67)
            Case sender Is radJidoKozaSyu_Toza, sender Is radJidoKozaSyu_Futu : ShowSetumei(enmTaisyo.Detail, 69)
            Case sender Is txtJidoKozaNo : ShowSetumei(enmTaisyo.Detail, 70)
            Case sender Is txtJidoMeigi : ShowSetumei(enmTaisyo.Detail, 71)

            Case sender Is YayoiSubsidiaryText : ShowSetumei(enmTaisyo.Detail, 107)
            Case sender Is txtBugyoTorisk : ShowSetumei(enmTaisyo.Detail, 108)
            Case sender Is TreasurySubsidiaryText : ShowSetumei(enmTaisyo.Detail, 109)

            ' Any handled control with no Case above reaches this branch and clears the label.
            ' cboGenkakeFl is one: it is in the Handles list but has no Case of its own.
            Case Else
                lblSetumei.Text = ""
        End Select
    End Sub

#End Region


#Region "フォーカス取得時"

    ''' <summary>
    ''' Help for the function keys and the list search controls. These are matched by the control's
    ''' Name string, unlike the detail handler, so renaming a control sends it to Case Else and its
    ''' help becomes empty.
    ''' </summary>
    Private Sub btnF5_Enter(sender As Object, e As EventArgs) Handles btnF5.Enter, btnF6.Enter, btnF7.Enter, btnF8.Enter,
        btnF9.Enter, btnF10.Enter, btnF11.Enter, btnF12.Enter,
        btnHyoji.Enter, txtJoken.Enter, cboItiranJigyou.Enter, radSearchCd.Enter, radSearchNm.Enter, radSearchKm.Enter

        ' The CType to Control works because every handled sender is a Windows Forms control.
        Select Case CType(sender, Control).Name
            Case "btnF5" : lblSetumei.Text = "【登録】入力内容を保存します"
            Case "btnF6" : lblSetumei.Text = "【取消】入力内容を破棄して初期表示に戻ります"
            Case "btnF7" : lblSetumei.Text = ""
            ' The F8 text is built from btnF8's current caption, so the help follows whatever
            ' display mode the button currently offers.
            Case "btnF8" : lblSetumei.Text = "【" & btnF8.Text & "】表示方法を" & btnF8.Text & "に変更します"
            Case "btnF9" : lblSetumei.Text = "【削除】表示中の得意先を削除します"
            Case "btnF10" : lblSetumei.Text = "【印刷、出力】得意先の印刷、エクセル出力、テキスト出力します"
            Case "btnF11" : lblSetumei.Text = "【複写】現在選択中の得意先を新規得意先に複写します"
            Case "btnF12" : lblSetumei.Text = "【終了】入力/変更内容を破棄してこの画面を終了します"
            Case "cboItiranJigyou" : lblSetumei.Text = "【事業所】指定した事業所で絞り込みます"
            Case "radSearchCd" : lblSetumei.Text = "【コード】コードを指定して絞り込みます。あいまい検索します"
            Case "radSearchNm" : lblSetumei.Text = "【名称】名称を指定して絞り込みます。名称１と２をあいまい検索します"
            Case "radSearchKm" : lblSetumei.Text = "【カナ】カナを指定して絞り込みます。あいまい検索します"
            Case "txtJoken" : lblSetumei.Text = "【絞込条件】絞り込む文字を入力してください"
            Case "btnHyoji" : lblSetumei.Text = "【表示】クリックすると指定した条件で一覧表示します"
            Case Else : lblSetumei.Text = ""
        End Select
    End Sub

#End Region


#Region " SpreadのComboBoxでのデータ選択実現"
    ''' <summary>
    ''' Prepares the shared cboItiranCombo for the grid cell at PI_Row, PI_Col. It records the cell
    ''' as current, rebuilds the item list for that column, and preselects the item that matches the
    ''' text in the column to its left.
    ''' </summary>
    Private Sub SetItiranCboList(ByVal PI_Row As Integer, ByVal PI_Col As Integer)
        Dim strMsg As String = ""
        Dim intCnt As Integer

        Try
            Dim tmpList As List(Of MstDef.gtypValList) = Nothing

            ' The current cell is stored before anything else, so the key navigation and lookup
            ' handlers use this cell even if filling the list fails later.
            m_curCol = PI_Col
            m_curRow = PI_Row

            ' Items are cleared first. A column with no Case below is left with an empty list.
            cboItiranCombo.Items.Clear()

            Select Case m_curCol
                Case 21                                    ''事業所 業務区分
                    ' Column 21 copies each item of _businessCombo, including its Text and Tag, so
                    ' the grid list matches the detail combo.
                    For intCnt = 0 To _businessCombo.Items.Count - 1
                        cboItiranCombo.AddList(_businessCombo.Items(intCnt).Text, _businessCombo.Items(intCnt).Tag)
                    Next

                Case 54                                    ''手数料
                    tmpList = m_listTesuuryoFl

                Case 83                                    ''納品書印刷
                    tmpList = m_listNhnPrnFl

                Case 85                                    ''即日売上/請求
                    tmpList = m_listSokudenFl

                Case 50                                    ''請求書印刷区分
                    tmpList = m_listSekPrnFl


                Case 52    ''得意先種別  
                    tmpList = m_listTokskSyubetu


                Case 27                                    '請求先
                    ' Column 27 offers exactly two items: the active cell's current text with
                    ' value "0", and a change/confirm entry with value "1".
                    cboItiranCombo.AddList(spdMaster.ActiveSheet.ActiveCell.Text, "0")
                    cboItiranCombo.AddList("変更、確認", "1")

                Case 73                                    ''外税内税
                    tmpList = m_listTaxProcFl


                Case 75                                    '端数処理
                    tmpList = m_listTaxHsuFl

                Case 77                                    '金額端数処理
                    tmpList = m_listKngHsuFl

                Case 79                                    ''単価種類区分
                    tmpList = m_listTkaSyurui


                Case 23                                    ''一覧・請求先使用区分
                    tmpList = m_listSeqSiyoKbn

                Case 111                                    '一覧・使用区分
                    tmpList = m_listSiyoKbn

                Case 63                                    '自動引落区分
                    tmpList = m_listJidoHikiKozaFl

                Case 69                                    '一覧・自動引落
                    tmpList = m_listJidoKozaSyu

            End Select

            ' tmpList stays Nothing for columns 21, 27 and any column not listed. Only the columns
            ' that picked a master list are filled here, with each entry's nm as text and value as
            ' value.
            If tmpList IsNot Nothing Then
                For intCnt = 0 To tmpList.Count - 1
                    cboItiranCombo.AddList(tmpList(intCnt).nm, tmpList(intCnt).value)
                Next
            End If

            ' The item to select is looked up from the text of the cell in the same row one column
            ' to the left. For example, editing column 54 reads column 53.
            FK04_GetComboSelectIndex(cboItiranCombo,
                                     spdMaster.ActiveSheet.Cells(PI_Row, PI_Col - 1).Text, True, 0, 0)

        Catch ex As Exception
            ' A new StackTrace's frame 0 is the method that built it, so the message names this
            ' class and SetItiranCboList itself.
            Dim st As New StackTrace()                                 ' 呼び出し元関数の取得
            strMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString _
                & vbCrLf & st.GetFrame(0).GetMethod.Name

        Finally
            ' strMsg is set only in Catch, so the dialog appears only after an exception.
            If strMsg <> "" Then MessageBox.Show(strMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try

    End Sub

#End Region


#Region " Spread内でのキー押下時、Editor表示状態"

    ''' <summary>
    ''' Routes KeyDown from every in-grid editor, plus txtItiranNum's KeyDownArrow, to
    ''' FncItiranKeyDown. Its Boolean result is not used here; the effect comes through e.Handled.
    ''' </summary>
    Private Sub txtJigyouCd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs
                            ) Handles txtItiranCd.KeyDown,
                                      txtItiranNum.KeyDown, txtItiranNum.KeyDownArrow, txtItiranDate.KeyDown,
                                      txtItiranMstCd.KeyDown,
                                      txtItiranStr.KeyDown,
                                      cboItiranCombo.KeyDown,
                                      cboItiranKeisyoNm.KeyDown, cboItiranNyukinGrpKbn.KeyDown,
                                      txtItiranYayoiHjo.KeyDown, txtItiranBugyoTorisk.KeyDown, txtItiranDaijinHjo.KeyDown
        FncItiranKeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' When the active control's name starts with txtItiran or cboItiran (first nine characters),
    ''' Tab moves focus to the control after spdMaster in tab order, and returning True consumes the
    ''' key. All other keys and controls get the base behaviour.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(keyData As System.Windows.Forms.Keys) As Boolean
        If (Mid(Me.ActiveControl.Name, 1, 9) = "txtItiran") Or (Mid(Me.ActiveControl.Name, 1, 9) = "cboItiran") Then
            If keyData = Keys.Tab Then
                Me.SelectNextControl(spdMaster, True, True, True, True)
                Return True
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function


    ''' <summary>
    ''' Moves the grid editor for Enter, Up, Down, Left, Right, Home and End pressed without Ctrl,
    ''' Alt or Shift. Each move sets e.Handled, closes the current editor, works out the target from
    ''' m_curRow and m_curCol, and opens the editor there. It returns e.Handled, which is True only
    ''' when a move took place.
    ''' </summary>
    Private Function FncItiranKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        Dim strMsg As String = ""

        Try
            ' While the editor's drop-down is open, nothing is handled here and the key goes to
            ' the list. Exit Try still runs Finally, but strMsg is empty, so no message is shown.
            If CtlDef.GetCustomControlIsDroppedDown(sender) = True Then Exit Try

            Dim intRow, intCol As Integer

            Select Case e.KeyCode
                Case Keys.Enter
                    If e.Control = False AndAlso e.Alt = False AndAlso e.Shift = False Then
                        e.Handled = True
                        ' The open editor is closed before the target cell is looked up and
                        ' reopened, so only one editor is shown at a time.
                        HideEditor(True)
                        ' Enter lets SpdComm.SubSearchNextCell choose the next cell from the
                        ' current one. The intRow and intCol passed to it are then given to
                        ' ShowEditor.
                        SpdComm.SubSearchNextCell(spdMaster.ActiveSheet, m_curRow, m_curCol, intRow, intCol)
                        ShowEditor(intRow, intCol)
                    End If

                Case Keys.Up
                    If e.Control = False AndAlso e.Alt = False AndAlso e.Shift = False Then
                        ' On the first row Up does nothing, and e.Handled stays False so the
                        ' editor processes the key itself.
                        If m_curRow = 0 Then Exit Try
                        e.Handled = True
                        HideEditor(True)
                        intRow = m_curRow - 1
                        intCol = m_curCol
                        ShowEditor(intRow, intCol)
                    End If

                Case Keys.Down
                    If e.Control = False AndAlso e.Alt = False AndAlso e.Shift = False Then
                        ' On the last row Down does nothing.
                        If m_curRow = spdMaster.ActiveSheet.RowCount - 1 Then Exit Try
                        e.Handled = True
                        HideEditor(True)
                        intRow = m_curRow + 1
                        intCol = m_curCol
                        ShowEditor(intRow, intCol)
                    End If

                Case Keys.Left
                    If e.Control = False AndAlso e.Alt = False AndAlso e.Shift = False Then
                        ' Left leaves the cell only when a text, number or date editor has its
                        ' caret at position 0 with no selection. For text "ABC" with the caret at
                        ' 2, the key just moves the caret. Other editor types, such as the combos,
                        ' skip this check and always move.
                        If m_curCol = 0 Then Exit Try
                        If TypeOf (sender) Is GcTextBox Then
                            With CType(sender, GcTextBox)
                                If .SelectionStart <> 0 Or .SelectionLength <> 0 Then Exit Try
                            End With
                        ElseIf TypeOf (sender) Is GcNumber Then
                            With CType(sender, GcNumber)
                                If .SelectionStart <> 0 Or .SelectionLength <> 0 Then Exit Try
                            End With
                        ElseIf TypeOf (sender) Is GcDateTime Then
                            With CType(sender, GcDateTime)
                                If .SelectionStart <> 0 Or .SelectionLength <> 0 Then Exit Try
                            End With
                        End If

                        e.Handled = True
                        HideEditor(True)

                        intRow = m_curRow
                        intCol = m_curCol

                        ' Scans leftward for the nearest visible column. From column 10 with
                        ' column 9 hidden, the editor opens at column 8. If no visible column is
                        ' found, intCol keeps m_curCol and the same cell is reopened.
                        For intCnt As Integer = m_curCol - 1 To 0 Step -1
                            If spdMaster.ActiveSheet.Columns.Item(intCnt).Visible = True Then
                                intCol = intCnt
                                Exit For
                            End If
                        Next

                        ShowEditor(intRow, intCol)
                    End If

                Case Keys.Right
                    If e.Control = False AndAlso e.Alt = False AndAlso e.Shift = False Then

                        ' Right leaves the cell only when the caret is at the end of the text with
                        ' no selection, mirroring Left. For "ABC" that means SelectionStart = 3.
                        If m_curCol = spdMaster.ActiveSheet.ColumnCount - 1 Then Exit Try
                        If TypeOf (sender) Is GcTextBox Then
                            With CType(sender, GcTextBox)
                                If .SelectionStart <> .Text.Length Or .SelectionLength <> 0 Then Exit Try
                            End With
                        ElseIf TypeOf (sender) Is GcNumber Then
                            With CType(sender, GcNumber)
                                If .SelectionStart <> .Text.Length Or .SelectionLength <> 0 Then Exit Try
                            End With
                        ElseIf TypeOf (sender) Is GcDateTime Then
                            With CType(sender, GcDateTime)
                                If .SelectionStart <> .Text.Length Or .SelectionLength <> 0 Then Exit Try
                            End With
                        End If

                        e.Handled = True
                        HideEditor(True)

                        intRow = m_curRow
                        intCol = m_curCol

                        ' Scans rightward for the nearest visible column, up to the last column.
                        ' If none is visible, the editor reopens on the current column.
                        For intCnt As Integer = m_curCol + 1 To spdMaster.ActiveSheet.Columns.Count - 1
                            If spdMaster.ActiveSheet.Columns.Item(intCnt).Visible = True Then
                                intCol = intCnt
                                Exit For
                            End If
                        Next

                        ShowEditor(intRow, intCol)

                    End If

                Case Keys.Home
                    If e.Control = False AndAlso e.Alt = False AndAlso e.Shift = False Then
                        If m_curCol = 0 Then Exit Try
                        If TypeOf (sender) Is GcTextBox Then
                            With CType(sender, GcTextBox)
                                If .SelectionStart <> 0 Or .SelectionLength <> 0 Then Exit Try
                            End With
                        ElseIf TypeOf (sender) Is GcNumber Then
                            With CType(sender, GcNumber)
                                If .SelectionStart <> 0 Or .SelectionLength <> 0 Then Exit Try
                            End With
                        ElseIf TypeOf (sender) Is GcDateTime Then
                            With CType(sender, GcDateTime)
                                If .SelectionStart <> 0 Or .SelectionLength <> 0 Then Exit Try
                            End With
                        End If

                        e.Handled = True
                        HideEditor(True)
                        intRow = m_curRow
                        ' Home always jumps to column 1 of the current row, without checking
                        ' visibility. When already in column 1, it reopens the same cell.
                        intCol = 1
                        ShowEditor(intRow, intCol)
                    End If

                Case Keys.End
                    If e.Control = False AndAlso e.Alt = False AndAlso e.Shift = False Then
                        ' End is refused only in the last column. Otherwise, with the caret at the
                        ' end, it jumps to the fixed column below.
                        If m_curCol = spdMaster.ActiveSheet.ColumnCount - 1 Then Exit Try
                        If TypeOf (sender) Is GcTextBox Then
                            With CType(sender, GcTextBox)
                                If .SelectionStart <> .Text.Length Or .SelectionLength <> 0 Then Exit Try
                            End With
                        ElseIf TypeOf (sender) Is GcNumber Then
                            With CType(sender, GcNumber)
                                If .SelectionStart <> .Text.Length Or .SelectionLength <> 0 Then Exit Try
                            End With
                        ElseIf TypeOf (sender) Is GcDateTime Then
                            With CType(sender, GcDateTime)
                                If .SelectionStart <> .Text.Length Or .SelectionLength <> 0 Then Exit Try
                            End With
                        End If

                        e.Handled = True
                        HideEditor(True)
                        intRow = m_curRow
                        ' End always targets column 118 of the current row, whatever the sheet's
                        ' column count or visibility. For example, from column 50 the editor
                        ' reopens at (m_curRow, 118).
                        intCol = 118
                        ShowEditor(intRow, intCol)
                    End If

            End Select

        Catch ex As Exception
            ' Same error reporting as SetItiranCboList; the message names FncItiranKeyDown.
            Dim st As New StackTrace()                                 ' 呼び出し元関数の取得
            strMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString _
                & vbCrLf & st.GetFrame(0).GetMethod.Name

        Finally
            If strMsg <> "" Then MessageBox.Show(strMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try

        ' e.Handled is read after Finally, so an exception or an early Exit Try returns whatever
        ' value it already had.
        Return e.Handled
    End Function
#End Region


#Region "参照選択時処理"

    ''' <summary>
    ''' After a reference lookup in txtItiranMstCd, writes the looked-up name into the cell just
    ''' right of the code column m_curCol. Column N goes to N+1; for example, column 18 writes m_Rm
    ''' into column 19. Any column not listed is left unchanged.
    ''' </summary>
    Private Sub txtItiranMstCd_SansyoSelected(ByRef sender As Object, ByVal Cd As String) Handles txtItiranMstCd.SansyoSelected

        With spdMaster.ActiveSheet
            Select Case m_curCol
                Case 18    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)
                    .Cells.Item(m_curRow, 19).Text = Me.txtItiranMstCd.m_Rm

                Case 91    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)
                    .Cells.Item(m_curRow, 92).Text = Me.txtItiranMstCd.m_Rm

                Case 93    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)
                    .Cells.Item(m_curRow, 94).Text = Me.txtItiranMstCd.m_Rm

                Case 95    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)
                    .Cells.Item(m_curRow, 96).Text = Me.txtItiranMstCd.m_Rm

                Case 97    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)
                    .Cells.Item(m_curRow, 98).Text = Me.txtItiranMstCd.m_Rm

                Case 99    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)
                    .Cells.Item(m_curRow, 100).Text = Me.txtItiranMstCd.m_Rm

                Case 101    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)
                    .Cells.Item(m_curRow, 102).Text = Me.txtItiranMstCd.m_Rm

                Case 103    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)
                    .Cells.Item(m_curRow, 104).Text = Me.txtItiranMstCd.m_Rm

                Case 105    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)
                    .Cells.Item(m_curRow, 106).Text = Me.txtItiranMstCd.m_Rm

                ' Column 56 differs from the others: column 57 receives m_Nm1, the account name,
                ' rather than m_Rm.
                Case 56    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)

                    ''口座名取得
                    .Cells.Item(m_curRow, 57).Text = Me.txtItiranMstCd.m_Nm1

                Case 58    ''一覧内参照ボタン選択時の値設定(名称を戻す場合)
                    .Cells.Item(m_curRow, 59).Text = Me.txtItiranMstCd.m_Rm

            End Select
        End With
    End Sub

#End Region

End Class

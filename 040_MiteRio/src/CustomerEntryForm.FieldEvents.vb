' Handles the field-level events of the customer entry form: Enter-key navigation, validating and
' loading a customer code, switching the search box between modes, and tracking edits. Leaving
' txtCd runs txtCd_Validated, which checks the code through m_clsToksk and then either opens the
' detail body for a new record or fills every detail control from m_clsToksk.myData, ending with a
' SubChangeMode call. Once a record is loaded, lblMode reads "修正", and txtCd_ModifiedChanged
' relies on that text to switch to the changed state on the first edit. The KeyDown handlers share
' one pattern: Enter moves focus onward when the box is filled and calls ShowSansyo with an F4 key
' event when it is empty.
Imports System.Data.SqlClient

Imports FarPoint.Win.Spread

Imports GrapeCity.Win.Editors

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

#Region "コントロールをリストア・クリアする"
    ''' <summary>
    ''' コントロールをリストア・クリアする
    ''' </summary>
    ''' <param name="PI_Container"></param>
    ''' <remarks></remarks>
    Private Sub InitContainer(ByRef PI_Container As Control)

        ' Stays empty unless an exception occurs; the Finally block shows a message only when it
        ' holds text, so a normal run shows nothing.
        Dim lstrMsg As String = ""
        Try

            ' Walks only the direct children of the container; nested controls are reached only
            ' through the Panel and GroupBox branch below.
            For Each C_Control As Control In PI_Container.Controls

                ' Select Case True runs the first branch whose TypeOf test matches, so each
                ' control is reset by exactly one branch, and any other control type is left
                ' unchanged.
                Select Case True

                    Case TypeOf C_Control Is GcTextBox
                        ' Each editor is emptied, made editable and put back in the tab order, so
                        ' a field locked during an earlier record becomes usable again.
                        CType(C_Control, GrapeCity.Win.Editors.GcTextBox).Text = ""
                        CType(C_Control, GrapeCity.Win.Editors.GcTextBox).ReadOnly = False
                        CType(C_Control, GrapeCity.Win.Editors.GcTextBox).TabStop = True

                    Case TypeOf C_Control Is GcNumber
                        CType(C_Control, GrapeCity.Win.Editors.GcNumber).Value = 0
                        CType(C_Control, GrapeCity.Win.Editors.GcNumber).ReadOnly = False
                        CType(C_Control, GrapeCity.Win.Editors.GcNumber).TabStop = True

                    Case TypeOf C_Control Is GcDateTime
                        CType(C_Control, GrapeCity.Win.Editors.GcDateTime).Text = ""
                        CType(C_Control, GrapeCity.Win.Editors.GcDateTime).ReadOnly = False
                        CType(C_Control, GrapeCity.Win.Editors.GcDateTime).TabStop = True

                    Case TypeOf C_Control Is GcComboBox

                        ' A combo with items goes back to its first entry, and an empty combo is
                        ' set to -1 (no selection) because index 0 would be out of range.
                        If CType(C_Control, GrapeCity.Win.Editors.GcComboBox).Items.Count > 0 Then
                            CType(C_Control, GrapeCity.Win.Editors.GcComboBox).SelectedIndex = 0
                        Else
                            CType(C_Control, GrapeCity.Win.Editors.GcComboBox).SelectedIndex = -1
                        End If

                        CType(C_Control, GrapeCity.Win.Editors.GcComboBox).ReadOnly = False
                        CType(C_Control, GrapeCity.Win.Editors.GcComboBox).TabStop = True

                    Case TypeOf C_Control Is Panel, TypeOf C_Control Is GroupBox

                        ' Recursion clears fields grouped inside panels and group boxes; other
                        ' container types, such as tab pages, are not descended into.
                        InitContainer(C_Control)

                End Select
            Next

        Catch ex As Exception
            ' GetFrame(0) is the frame of this method, so the message names the class and method
            ' where the exception was caught. An exception stops the loop, so later controls keep
            ' their old values.
            Dim trace As New StackTrace
            Dim frame As StackFrame
            frame = trace.GetFrame(0)
            lstrMsg = ex.Message & vbCrLf & vbCrLf & frame.GetMethod.ReflectedType.ToString & vbCrLf & frame.GetMethod.Name
        Finally
            If lstrMsg <> "" Then
                MessageBox.Show(lstrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub
#End Region

#Region "応答先コード　KEYDOWN"
    ''' <summary>
    '''応答先コード　KEYDOWN
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtEigTntCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtEigTntCd.KeyDown, BillingCustomerCodeBox.KeyDown

        ' Handles both txtEigTntCd and BillingCustomerCodeBox. The cast to Ctl_GcCdBox below
        ' requires every control listed in Handles to be of that type.
        If e.KeyCode = Keys.Enter Then
            ' A filled box moves focus to the next tab stop (forward, tab-stop controls only,
            ' nested, wrapping). An empty box calls ShowSansyo with F4 so the user can pick a code
            ' instead.
            If CType(sender, Control).Text <> "" Then
                SelectNextControl(CType(sender, Control), True, True, True, True)
            Else
                CType(sender, Ctl_GcCdBox).ShowSansyo(New KeyEventArgs(Keys.F4))
            End If
        End If
    End Sub
#End Region

#Region "回収条件コード　KEYDOWN"
    ''' <summary>
    '''回収条件コード　KEYDOWN
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKaisyuCd1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtKaisyuCd1.KeyDown, txtKaisyuCd2.KeyDown, txtKaisyuCd3.KeyDown, txtChuketKaisyuCd.KeyDown, txtHonketKaisyuCd.KeyDown, PerInvoiceCollectionCodeBox.KeyDown
        ' Stays False unless a branch below decides that an empty box should call ShowSansyo. When
        ' it is False, Enter simply moves focus on.
        Dim lblnF4 As Boolean = False
        If e.KeyCode = Keys.Enter Then
            ' Only the first matching Case runs. An empty PerInvoiceCollectionCodeBox matches the
            ' first Case. A filled one matches no Case, so lblnF4 stays False and focus moves on.
            Select Case True
                Case CType(sender, Control).Text = "" And sender Is PerInvoiceCollectionCodeBox
                    lblnF4 = True
                Case sender Is txtKaisyuCd1
                    ' For the first code box, only an editable cboSimeYmd1 is required, and its
                    ' selected index is not checked.
                    If CType(sender, Control).Text = "" And cboSimeYmd1.ReadOnly = False Then
                        lblnF4 = True
                    End If

                Case sender Is txtKaisyuCd2
                    ' Boxes 2 and 3 also require their combo to be off index 0. Example:
                    ' txtKaisyuCd2 empty, cboSimeYmd2 editable with SelectedIndex 0 gives lblnF4
                    ' False, so Enter moves on instead of calling ShowSansyo.
                    If CType(sender, Control).Text = "" And cboSimeYmd2.ReadOnly = False And cboSimeYmd2.SelectedIndex <> 0 Then
                        lblnF4 = True
                    End If
                Case sender Is txtKaisyuCd3
                    If CType(sender, Control).Text = "" And cboSimeYmd3.ReadOnly = False And cboSimeYmd3.SelectedIndex <> 0 Then
                        lblnF4 = True
                    End If
                Case sender Is txtChuketKaisyuCd
                    ' The txtChuketKaisyuCd and txtHonketKaisyuCd boxes call ShowSansyo only when
                    ' their month combo shows text. With a blank month, Enter on the empty code
                    ' box just moves on.
                    If CType(sender, Control).Text = "" And cboChuketM.Text <> "" Then
                        lblnF4 = True
                    End If
                Case sender Is txtHonketKaisyuCd
                    If CType(sender, Control).Text = "" And cboHonketM.Text <> "" Then
                        lblnF4 = True
                    End If
            End Select
            If lblnF4 = True Then
                CType(sender, Ctl_GcCdBox).ShowSansyo(New KeyEventArgs(Keys.F4))
            Else
                SelectNextControl(CType(sender, Control), True, True, True, True)
            End If

        End If

    End Sub
#End Region

#Region "得意先コード　KEYDOWN"
    ''' <summary>
    '''得意先コード　KEYDOWN
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCd.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Same Enter rule as the other code boxes, applied directly to txtCd. Moving focus
            ' away raises Validated, which performs the lookup.
            If txtCd.Text <> "" Then
                SelectNextControl(txtCd, True, True, True, True)
            Else
                txtCd.ShowSansyo(New KeyEventArgs(Keys.F4))
            End If
        End If

    End Sub
#End Region

#Region "得意先コード　validated"
    ''' <summary>
    '''得意先コード　validated
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtCd_Validated(sender As Object, e As EventArgs) Handles txtCd.Validated

        ' If a called method leaves text in this variable, the Finally block shows it.
        Dim lstrMsg As String = ""

        Dim lint_Ret As Integer
        Try

            ' An empty code does nothing, so the user can leave the box blank without a lookup.
            If txtCd.Text = "" Then
                Exit Sub
            End If
            ' txtCd becomes read-only after a record is opened or created. Validating it again
            ' then only sends focus to txtNm1 and skips the lookup.
            If txtCd.ReadOnly = True Then
                ActiveControl = txtNm1
                Exit Sub
            End If

            ' Disables the form and shows the wait cursor during the database checks. The Finally
            ' block restores both on every exit path, including each Exit Sub inside the Try.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            If txtCd.ReadOnly = True Then
                Exit Sub
            End If

            ' The first check compares the typed code against stored codes for case differences. A
            ' return of -100 leads to the message below. Other negative values end the handler
            ' without a message of its own.
            lint_Ret = m_clsToksk.CheckCd_Lower(txtCd.Text, lstrMsg)

            Select Case lint_Ret
                Case -100
                    '小文字大文字チェック
                    MessageBox.Show("大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません", "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Clears the rejected code and keeps focus on txtCd so a different code can be
                    ' entered.
                    txtCd.Text = ""
                    ActiveControl = txtCd
                    Exit Sub
                Case Is < 0
                    Exit Sub

            End Select

            '個別検索
            lint_Ret = m_clsToksk.GetOneToksk(Me.txtCd.Text, lstrMsg, MstDef.defFindSiyoKbn.All)

            ' A negative return loads nothing. A return of 15 leads to the new-record path. Any
            ' other value is treated as an existing record and loaded into the form.
            Select Case lint_Ret
                Case Is < 0
                    '異常終了
                Case 15
                    ' Without add permission the code is cleared and focus returns to txtCd, so no
                    ' new record can be started.
                    If m_kengenAdd = False Then
                        '追加権限無し
                        MessageBox.Show("追加権限がないので新しい得意先は登録できません", "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        txtCd.Text = ""
                        ActiveControl = txtCd
                        Exit Sub
                    End If
                    ' This exact code is rejected before the form is switched to add mode. Unlike
                    ' the permission case above, the text is not cleared.
                    If txtCd.Text = "99999999999999" Then
                        MessageBox.Show("99999999999999 はシステムで使用するため登録できません", "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    lblMode.Visible = True
                    ' Locks the code so the new record's key cannot change while the details are
                    ' entered.
                    txtCd.ReadOnly = True
                    txtCd.TabStop = False

                    pnlKobetuBody.Enabled = True

                    ' The form is re-enabled here, before focus is set, so that focus can land on
                    ' txtNm1 while the handler is still running.
                    Me.Enabled = True
                    Me.Cursor = Cursors.Default
                    pnlKobetuBody.Visible = True    '軽く見せる(都度の表示はここ)
                    ActiveControl = txtNm1
                    ' A new customer starts out with its own code as the billing customer code.
                    BillingCustomerCodeBox.Text = txtCd.Text
                    Call SubChangeMode(MyMode.KobetuAdd)

                Case Else
                    ' Without display permission nothing is loaded: the code is cleared and the
                    ' user stays on txtCd.
                    If m_kengenHyj = False Then
                        MessageBox.Show("権限が無いので表示できません", "得意先登録",
                                              MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtCd.Text = ""
                        ActiveControl = txtCd
                        Exit Sub
                    End If

                    ' Missing edit permission only shows a notice. The record is still loaded and
                    ' shown.
                    If m_kengenEdt = False Then
                        MessageBox.Show("修正権限がないので修正後の登録はできません", "得意先登録",
                                              MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If


                    pnlKobetuBody.Visible = True    '軽く見せる(都度の表示はここ)
                    ' The ModifiedChanged handler below checks for this exact label text. Only
                    ' after this point do edits switch the screen to the changed state.
                    lblMode.Text = "修正"
                    lblMode.BackColor = FK01.gcolorModeEdt
                    lblMode.Visible = True


                    ' Every detail control below is filled from this record, which m_clsToksk
                    ' holds after GetOneToksk.
                    Dim tData As CLS_M32_Toksk.gtypToksk = m_clsToksk.myData


                    ' Locks the key of the loaded record, which also makes the check at the top of
                    ' this handler skip later lookups.
                    txtCd.ReadOnly = True
                    txtCd.TabStop = False
                    txtNm1.Text = Trim(tData.NM1)
                    txtNm2.Text = Trim(tData.NM2)
                    txtKeisyoNm.Text = Trim(tData.KEISYO_NM)
                    cboKeisyoNm.Text = Trim(tData.KEISYO_NM)
                    txtRm.Text = Trim(tData.RM)
                    _kanaNameText.Text = Trim(tData.KM)
                    txtPostNo.Text = Trim(tData.POST_NO)
                    txtAdr1.Text = Trim(tData.ADR1)
                    txtAdr2.Text = Trim(tData.ADR2)
                    txtTelno.Text = Trim(tData.TELNO)
                    _faxText.Text = Trim(tData.FAXNO)
                    txtMail.Text = Trim(tData.MAIL)
                    txtUrl.Text = Trim(tData.URL)
                    txtBikou.Text = Trim(tData.BIKOU)
                    txtBikou2.Text = Trim(tData.BIKOU2)
                    txtBikou3.Text = Trim(tData.BIKOU3)

                    ' Combo positions are set by passing the stored value as a string to
                    ' FK04.FK04_GetComboSelectIndex, together with the fixed arguments True, 0 and
                    ' 0 (or 0 and 1 for the closing-day and month/day combos).
                    FK04.FK04_GetComboSelectIndex(_usageTypeCombo, CStr(tData.SIYO_KBN), True, 0, 0)

                    txtTokskKbn1.Text = Trim(tData.TOKSK_KBN1)
                    txtTokskKbn2.Text = Trim(tData.TOKSK_KBN2)
                    txtTokskKbn3.Text = Trim(tData.TOKSK_KBN3)
                    txtTokskKbn4.Text = Trim(tData.TOKSK_KBN4)
                    txtTokskKbn5.Text = Trim(tData.TOKSK_KBN5)


                    FK04.FK04_GetComboSelectIndex(_businessCombo, tData.JIGYOU_CD, True, 0, 0)

                    txtTokskBnrCd1.Text = Trim(tData.TOKSK_BNR_CD1)
                    lblTokskBnrNm1.Text = Trim(tData.TOKSK_BNR_NM1)
                    txtTokskBnrCd2.Text = Trim(tData.TOKSK_BNR_CD2)
                    lblTokskBnrNm2.Text = Trim(tData.TOKSK_BNR_NM2)
                    txtTokskBnrCd3.Text = Trim(tData.TOKSK_BNR_CD3)
                    lblTokskBnrNm3.Text = Trim(tData.TOKSK_BNR_NM3)
                    txtTokskBnrCd4.Text = Trim(tData.TOKSK_BNR_CD4)
                    lblTokskBnrNm4.Text = Trim(tData.TOKSK_BNR_NM4)
                    txtTokskBnrCd5.Text = Trim(tData.TOKSK_BNR_CD5)
                    lblTokskBnrNm5.Text = Trim(tData.TOKSK_BNR_NM5)
                    txtEigTntCd.Text = Trim(tData.EIG_TNT_CD)
                    lblTanRm.Text = Trim(tData.EIG_TNT_RM)

                    ' The stored number is used directly as the list position, so the order of the
                    ' combo's items has to match the stored values.
                    cboTokskSyubetu.SelectedIndex = tData.TOKSK_SYUBETU
                    txtTikuCd.Text = Trim(tData.TIKU_CD)
                    lblTikuRm.Text = Trim(tData.TIKU_NM)

                    ' Only the value equal to FKDef.genmOyaFl.Oya ticks ParentCheck. Any other
                    ' value leaves it unticked.
                    If tData.OYA_FL = FKDef.genmOyaFl.Oya Then
                        ParentCheck.Checked = True
                    Else
                        ParentCheck.Checked = False
                    End If

                    BillingCustomerCodeBox.Text = Trim(tData.SEQSK_CD)
                    lblSeqskRm.Text = Trim(tData.SEQSK_RM)

                    cboNyukinGrpKbn.Text = Trim(tData.NYUKIN_GRP_KBN)


                    ' Three-way choice: 0 selects radSimeTuki, the FKDef.genmSimeType.Syu value
                    ' selects radSimeSyu, and any other value selects radSimeTudo.
                    If tData.SIME_TYPE = 0 Then
                        radSimeTuki.Checked = True
                    ElseIf tData.SIME_TYPE = FKDef.genmSimeType.Syu Then
                        radSimeSyu.Checked = True
                    Else
                        radSimeTudo.Checked = True
                    End If

                    ' Code boxes receive the stored code in Text and its stored name in m_Rm, so
                    ' the name appears without a second lookup.
                    PerInvoiceCollectionCodeBox.Text = tData.KAISYU_CD_TUDO
                    PerInvoiceCollectionCodeBox.m_Rm = tData.KAISYU_NM_TUDO

                    FK04.FK04_GetComboSelectIndex(cboSimeYmd1, CStr(tData.SIME_YMD1), True, 0, 1)
                    txtKaisyuCd1.Text = tData.KAISYU_CD1
                    txtKaisyuCd1.m_Rm = tData.KAISYU_NM1

                    FK04.FK04_GetComboSelectIndex(cboSimeYmd2, CStr(tData.SIME_YMD2), True, 0, 1)
                    txtKaisyuCd2.Text = tData.KAISYU_CD2
                    txtKaisyuCd2.m_Rm = tData.KAISYU_NM2
                    FK04.FK04_GetComboSelectIndex(cboSimeYmd3, CStr(tData.SIME_YMD3), True, 0, 1)
                    txtKaisyuCd3.Text = tData.KAISYU_CD3
                    txtKaisyuCd3.m_Rm = tData.KAISYU_NM3

                    ' The stored value is split into its first two and last two characters for the
                    ' month and day combos. For "0315" this gives "03" and "15". A value shorter
                    ' than four characters, such as "3", gives "3" to both.
                    FK04.FK04_GetComboSelectIndex(cboChuketM, Strings.Left(tData.CHUKET_MD, 2), True, 0, 1)
                    FK04.FK04_GetComboSelectIndex(cboChuketD, Strings.Right(tData.CHUKET_MD, 2), True, 0, 1)
                    txtChuketKaisyuCd.Text = tData.CHUKET_KAISYU_CD
                    txtChuketKaisyuCd.m_Rm = tData.CHUKET_KAISYU_NM

                    FK04.FK04_GetComboSelectIndex(cboHonketM, Strings.Left(tData.HONKET_MD, 2), True, 0, 1)
                    FK04.FK04_GetComboSelectIndex(cboHonketD, Strings.Right(tData.HONKET_MD, 2), True, 0, 1)
                    txtHonketKaisyuCd.Text = tData.HONKET_KAISYU_CD
                    txtHonketKaisyuCd.m_Rm = tData.HONKET_KAISYU_NM

                    txtYsn_t_day.Text = Trim(tData.YSN_T_DAY)
                    txtYsn_t_gak.Value = tData.YSN_T_GAK
                    txtYsn_r_day.Text = Trim(tData.YSN_R_DAY)
                    txtYsn_r_gak.Value = tData.YSN_R_GAK


                    ' Both labels are built from stored dates by helper functions, and the first
                    ' one also uses SEIQ_FL.
                    lblSeiqSim.Text = CreateSeiqSimString(tData.SEIQ_SIM_YMD, tData.SEIQ_FL)
                    lblSeiqKakutei.Text = CreateSeiqKakuteiString(tData.SEIQ_KAKUTEI_YMD)
                    FK04.FK04_GetComboSelectIndex(cboTaxProcFl, CStr(tData.TAX_PROC_FL), True, 0, 0)
                    FK04.FK04_GetComboSelectIndex(_taxRoundingCombo, CStr(tData.TAX_HSU_FL), True, 0, 0)
                    FK04.FK04_GetComboSelectIndex(_amountRoundingCombo, CStr(tData.KNG_HSU_FL), True, 0, 0)
                    FK04.FK04_GetComboSelectIndex(cboTkaSyurui, CStr(tData.TKA_SYURUI), True, 0, 0)
                    txtTkaKakeRate.Value = CDec(tData.TKA_KAKE_RATE)
                    txtGotantou.Text = Trim(tData.GOTANTOU)
                    FK04.FK04_GetComboSelectIndex(_invoicePrintCombo, CStr(tData.NHN_PRN_FL), True, 0, 0)
                    FK04.FK04_GetComboSelectIndex(cboSokudenFl, CStr(tData.SOKUDEN_FL), True, 0, 0)
                    FK04.FK04_GetComboSelectIndex(_sealPrintCombo, CStr(tData.SEK_PRN_FL), True, 0, 0)
                    txtUnsouCd.Text = Trim(tData.UNSOU_CD)
                    lblUnsouRm.Text = Trim(tData.UNSOU_NM)
                    txtSoufuCd.Text = Trim(tData.SOUFU_CD)
                    lblSoufuRm.Text = Trim(tData.SOUFU_RM)
                    FK04.FK04_GetComboSelectIndex(cboTesuuryoFl, CStr(tData.TESUURYO_FL), True, 0, 0)
                    txtTegataSite.Value = CDec(tData.TEGATA_SITE)
                    BankAccountCodeBox.Text = Trim(tData.KOZA_CD)
                    lblKozaNm.Text = Trim(tData.KOZA_NM)
                    txtSousaiSirskCd.Text = Trim(tData.SOUSAI_SIRSK_CD)
                    lblSousaiSirskRm.Text = Trim(tData.SOUSAI_SIRSK_RM)
                    txtIraininNm.Text = Trim(tData.IRAININ_NM)

                    ' The box is ticked only when the stored value is exactly 1.
                    AutoDebitRequiredCheck.Checked = (tData.JIDO_HIKI_YOUHI = 1)
                    ' A stored 0 selects the account-code radio button, and any other value
                    ' selects the customer radio button.
                    If tData.JIDO_HIKI_KOZA_FL = 0 Then
                        radJidoHikiKozaFl_KozaCd.Checked = True
                    Else
                        radJidoHikiKozaFl_Toksk.Checked = True
                    End If
                    txtJidoBankCd.Text = Trim(tData.JIDO_BANK_CD)
                    txtJidoBankNm.Text = Trim(tData.JIDO_BANK_NM)
                    txtJidoSitenCd.Text = Trim(tData.JIDO_SITEN_CD)
                    txtJidoSitenNm.Text = Trim(tData.JIDO_SITEN_NM)
                    ' Only the FKDef.genmKozaSyu.Futu value selects radJidoKozaSyu_Futu. Every
                    ' other value selects radJidoKozaSyu_Toza.
                    If tData.JIDO_KOZA_SYU = FKDef.genmKozaSyu.Futu Then
                        radJidoKozaSyu_Futu.Checked = True
                    Else
                        radJidoKozaSyu_Toza.Checked = True
                    End If
                    txtJidoKozaNo.Text = Trim(tData.JIDO_KOZA_NO)
                    txtJidoMeigi.Text = Trim(tData.JIDO_MEIGI)
                    YayoiSubsidiaryText.Text = tData.YAYOI_HJO
                    TreasurySubsidiaryText.Text = Trim(tData.DAIJIN_HJO)

                    txtBugyoTorisk.Text = Trim(tData.BUGYO_TORISK)
                    lblMntYmd.Text = tData.MNT_YMD
                    lblInpman.Text = tData.INPMAN
                    ' The counter is shown with a suffix, so a stored 3 displays as "3回".
                    lblCnter.Text = CStr(tData.CNTER) & "回"


                    tData = Nothing


                    ' Runs after every control has been filled, so it sees the values just loaded.
                    Call Me.InitKobetuModified()

                    Me.Enabled = True
                    Me.Cursor = Cursors.Default
                    pnlKobetuBody.Visible = True    '軽く見せる(都度の表示はここ)
                    ActiveControl = txtNm1
                    ' The edit mode is set last, after the fields and focus are in place.
                    Call SubChangeMode(MyMode.KobetuEdit)

            End Select

        Catch ex As Exception
            ' Reports the exception with this method's class and name. The message is shown in the
            ' Finally block, which also re-enables the form.
            Dim trace As New StackTrace
            Dim frame As StackFrame
            frame = trace.GetFrame(0)
            lstrMsg = ex.Message & vbCrLf & vbCrLf & frame.GetMethod.ReflectedType.ToString & vbCrLf & frame.GetMethod.Name
        Finally
            If lstrMsg <> "" Then
                MessageBox.Show(lstrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Me.Enabled = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub
#End Region

#Region "名称１ validated"
    ''' <summary>
    '''名称１ validated
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKobetuNm1_Validated(sender As Object, e As EventArgs) Handles txtNm1.Validated

        ' A blank txtRm (after trimming) takes the first name as a default. A value the user
        ' already typed there is kept.
        If Trim(txtRm.Text) = "" Then
            txtRm.Text = txtNm1.Text
        End If

        ' In add mode every change to the name overwrites YayoiSubsidiaryText. In edit mode the
        ' loaded value is kept.
        If m_mode = MyMode.KobetuAdd Then
            YayoiSubsidiaryText.Text = txtNm1.Text
        End If
    End Sub
#End Region

#Region "得意先コード 参照選択時"
    ''' <summary>
    ''' 得意先コード 参照選択時
    ''' </summary>
    ''' <param name="sender">呼び出し元コントロールオブジェクト</param>
    ''' <param name="Cd">選択されたコード</param>
    ''' <remarks></remarks>
    Private Sub txtCd_SansyoSelected(ByRef sender As Object, ByVal Cd As String) Handles txtCd.SansyoSelected
        'マスタ参照画面から呼ばれた場合は、コードを確定し次の項目に移行する
        Me.SelectNextControl(CType(sender, Control), True, True, True, True)
    End Sub
#End Region

    ''' <summary>
    ''' Each search radio button clears the condition box and copies the IME mode and input format
    ''' of the matching field (code, name or kana). This makes the search text follow the same input
    ''' rules as that field.
    ''' </summary>
    Private Sub radSearchCd_CheckedChanged(sender As Object, e As EventArgs) Handles radSearchCd.CheckedChanged

        If radSearchCd.Checked = True Then
            txtJoken.Text = ""
            txtJoken.ImeMode = txtCd.ImeMode
            txtJoken.Format = txtCd.Format

        End If
    End Sub

    Private Sub radSearchNm_CheckedChanged(sender As Object, e As EventArgs) Handles radSearchNm.CheckedChanged

        If radSearchNm.Checked = True Then
            txtJoken.Text = ""
            txtJoken.ImeMode = txtNm1.ImeMode
            txtJoken.Format = txtNm1.Format
        End If
    End Sub

    Private Sub radSearchKm_CheckedChanged(sender As Object, e As EventArgs) Handles radSearchKm.CheckedChanged

        If radSearchKm.Checked = True Then
            txtJoken.Text = ""
            txtJoken.ImeMode = _kanaNameText.ImeMode
            txtJoken.Format = _kanaNameText.Format

        End If
    End Sub
    Private Sub btnUrl_Click(sender As Object, e As EventArgs) Handles btnUrl.Click
        ' A non-blank URL is passed to Process.Start, which hands it to the shell's associated
        ' handler, typically the default browser.
        If Trim(txtUrl.Text) <> "" Then
            System.Diagnostics.Process.Start(txtUrl.Text)
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnMail.Click
        ' Adding "mailto:" makes the shell open the default mail client addressed to this mail
        ' address.
        If Trim(txtMail.Text) <> "" Then
            System.Diagnostics.Process.Start("mailto:" & txtMail.Text)
        End If
    End Sub

    Private Sub btnYoteiKakunin_Click(sender As Object, e As EventArgs) Handles btnYoteiKakunin.Click

        ' The dialog needs a billing customer code, so an empty box stops here with an error
        ' message.
        If BillingCustomerCodeBox.Text = "" Then
            MessageBox.Show("請求先コードを指定してください", "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' The dialog opens modally for the current billing code. It is disposed explicitly because
        ' a form shown with ShowDialog is not disposed when it closes.
        Dim frmK As New FRM_FK17(True, BillingCustomerCodeBox.Text, True)
        Call frmK.ShowDialog(Me)
        Call frmK.Dispose()
        frmK = Nothing

    End Sub

    ''' <summary>
    ''' An edit in any input control of the detail body switches the screen to the changed state.
    ''' </summary>
    Private Sub txtCd_ModifiedChanged(sender As Object, e As EventArgs) Handles txtIraininNm.ModifiedChanged,
                                                                                txtJidoBankCd.ModifiedChanged,
                                                                                txtJidoBankNm.ModifiedChanged,
                                                                                txtJidoSitenCd.ModifiedChanged,
                                                                                txtJidoSitenNm.ModifiedChanged,
                                                                                txtJidoKozaNo.ModifiedChanged,
                                                                                txtJidoMeigi.ModifiedChanged,
                                                                                _taxRoundingCombo.ModifiedChanged,
                                                                                cboGenkakeFl.ModifiedChanged,
                                                                                cboTaxProcFl.ModifiedChanged,
                                                                                BillingCustomerCodeBox.ModifiedChanged,
                                                                                txtTokskKbn1.ModifiedChanged,
                                                                                txtTokskKbn2.ModifiedChanged,
                                                                                txtTokskKbn3.ModifiedChanged,
                                                                                txtTokskKbn4.ModifiedChanged,
                                                                                txtTokskKbn5.ModifiedChanged,
                                                                                cboTokskSyubetu.ModifiedChanged,
                                                                                txtTokskBnrCd1.ModifiedChanged,
                                                                                txtBikou.ModifiedChanged,
                                                                                txtTikuCd.ModifiedChanged,
                                                                                txtEigTntCd.ModifiedChanged,
                                                                                txtMail.ModifiedChanged,
                                                                                txtUrl.ModifiedChanged,
                                                                                txtNm2.ModifiedChanged,
                                                                                _kanaNameText.ModifiedChanged,
                                                                                txtRm.ModifiedChanged,
                                                                                txtPostNo.ModifiedChanged,
                                                                                txtAdr1.ModifiedChanged,
                                                                                txtAdr2.ModifiedChanged,
                                                                                txtTelno.ModifiedChanged,
                                                                                _faxText.ModifiedChanged,
                                                                                txtNm1.ModifiedChanged,
                                                                                cboKeisyoNm.ModifiedChanged, txtBikou2.ModifiedChanged, txtBikou3.ModifiedChanged,
                                                                                _usageTypeCombo.ModifiedChanged, _businessCombo.ModifiedChanged,
                                                                                txtTokskBnrCd2.ModifiedChanged, txtTokskBnrCd3.ModifiedChanged,
                                                                                txtTokskBnrCd4.ModifiedChanged, txtTokskBnrCd5.ModifiedChanged,
                                                                                cboNyukinGrpKbn.ModifiedChanged, txtYsn_t_day.ModifiedChanged, txtYsn_t_gak.ModifiedChanged,
                                                                                txtYsn_r_day.ModifiedChanged, txtYsn_r_gak.ModifiedChanged,
                                                                                cboSimeYmd1.ModifiedChanged, cboSimeYmd2.ModifiedChanged, cboSimeYmd3.ModifiedChanged,
                                                                                PerInvoiceCollectionCodeBox.ModifiedChanged, txtKaisyuCd1.ModifiedChanged,
                                                                                txtKaisyuCd2.ModifiedChanged, txtKaisyuCd3.ModifiedChanged,
                                                                                txtChuketKaisyuCd.ModifiedChanged, txtHonketKaisyuCd.ModifiedChanged,
                                                                                cboChuketM.ModifiedChanged, cboChuketD.ModifiedChanged,
                                                                                cboHonketM.ModifiedChanged, cboHonketD.ModifiedChanged,
                                                                                _amountRoundingCombo.ModifiedChanged, cboTkaSyurui.ModifiedChanged,
                                                                                txtTkaKakeRate.ModifiedChanged, txtGotantou.ModifiedChanged,
                                                                                _invoicePrintCombo.ModifiedChanged, cboSokudenFl.ModifiedChanged,
                                                                                _sealPrintCombo.ModifiedChanged, txtUnsouCd.ModifiedChanged, txtSoufuCd.ModifiedChanged,
                                                                                cboTesuuryoFl.ModifiedChanged, txtTegataSite.ModifiedChanged,
                                                                                BankAccountCodeBox.ModifiedChanged, txtSousaiSirskCd.ModifiedChanged,
                                                                                YayoiSubsidiaryText.ModifiedChanged, txtBugyoTorisk.ModifiedChanged,
                                                                                TreasurySubsidiaryText.ModifiedChanged
        ' Change tracking applies only after a record has been loaded for editing, which sets this
        ' label text. In add mode, edits do not change the mode here.
        If lblMode.Text = "修正" Then

            ' Each editor type is cast separately to read its Modified flag, so the mode changes
            ' only when the control reports a user edit, not on every ModifiedChanged event.
            Select Case True

                Case TypeOf sender Is GcTextBox
                    If CType(sender, GcTextBox).Modified = True Then
                        Call SubChangeMode(MyMode.KobetuEditChanged)
                    End If

                Case TypeOf sender Is GcNumber
                    If CType(sender, GcNumber).Modified = True Then
                        Call SubChangeMode(MyMode.KobetuEditChanged)
                    End If

                Case TypeOf sender Is GcDateTime
                    If CType(sender, GcDateTime).Modified = True Then
                        Call SubChangeMode(MyMode.KobetuEditChanged)
                    End If

                Case TypeOf sender Is GcComboBox
                    If CType(sender, GcComboBox).Modified = True Then
                        Call SubChangeMode(MyMode.KobetuEditChanged)
                    End If

                ' For a CheckBox sender there is no Modified flag to test, so any event switches
                ' the mode.
                Case TypeOf sender Is CheckBox
                    Call SubChangeMode(MyMode.KobetuEditChanged)

            End Select

        End If

    End Sub


End Class

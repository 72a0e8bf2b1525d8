' Handles the events of the supplier registration form: moving focus or opening a reference list
' when Enter is pressed, loading a code into the detail panel, tracking edits, launching helper
' windows and finishing the background update. A code typed in txtCd is confirmed on Validated. It
' is first checked for a duplicate that differs only in letter case, then looked up with
' GetOneSirsk. The result either opens an empty add screen or fills every field from
' m_clsSirsk.myData for editing. lblMode.Text reading "修正" is the shared state that decides
' whether later field changes switch the screen into the edited-and-changed mode through
' SubChangeMode. Saving runs KousinSirsk on bgWorkerKousin, and the completion handler redisplays
' the list or detail panel.
Partial Public Class FRM_M42_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' [Enter]キー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKaisyuCd1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles txtKaisyuCd1.KeyDown _
           , txtKaisyuCd2.KeyDown _
           , txtKaisyuCd3.KeyDown _
           , txtKaisyuCdTudo.KeyDown

        ' True means Enter opens the reference list through a simulated F4 press. False means
        ' focus moves to the next control.
        Dim bSansyo As Boolean = False

        If e.KeyCode = Keys.Enter Then

            ' Select Case True runs only the first case whose condition holds. A txtKaisyuCdTudo
            ' that is not empty matches none of the cases, so bSansyo stays False and Enter just
            ' moves on.
            Select Case True
                Case CType(sender, Control).Text = "" _
                    And CType(sender, Control) Is txtKaisyuCdTudo

                    bSansyo = True
                ' For txtKaisyuCd1, the list opens only when the box is empty and cboSimeYmd1 is
                ' editable. Boxes 2 and 3 also require their combo to be off index 0. For example,
                ' an empty txtKaisyuCd2 with cboSimeYmd2 at index 0 moves focus instead of opening
                ' the list.
                Case CType(sender, Control) Is txtKaisyuCd1
                    If CType(sender, Control).Text = "" _
                        And cboSimeYmd1.ReadOnly = False Then

                        bSansyo = True
                    End If
                Case CType(sender, Control) Is txtKaisyuCd2
                    If CType(sender, Control).Text = "" _
                        And cboSimeYmd2.ReadOnly = False _
                        And cboSimeYmd2.SelectedIndex <> 0 Then

                        '支払サイトが000日の場合は入力できないため未入力でもTabキーで移動する
                        bSansyo = True
                    End If
                Case CType(sender, Control) Is txtKaisyuCd3
                    If CType(sender, Control).Text = "" _
                        And cboSimeYmd3.ReadOnly = False _
                        And cboSimeYmd3.SelectedIndex <> 0 Then

                        '支払サイトが000日の場合は入力できないため未入力でもTabキーで移動する
                        bSansyo = True
                    End If
            End Select

            If bSansyo = True Then
                ' The cast needs each of the four handled boxes to be a Ctl_GcCdBox, or it throws
                ' InvalidCastException.
                CType(sender, Ctl_GcCdBox).ShowSansyo(New KeyEventArgs(Keys.F4))
            Else
                ' Arguments are forward, tab-stop controls only, nested containers included, and
                ' wrap around at the end.
                Me.SelectNextControl(sender, True, True, True, True)
            End If
        End If

    End Sub


    ''' <summary>
    ''' [Enter]キー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtCd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles txtCd.KeyDown

        ' With a code present, leaving the box raises txtCd.Validated, which looks the code up.
        ' With the box empty, the reference list opens instead so a code can be picked.
        If e.KeyCode = Keys.Enter Then
            '入力されていればタブアウト
            If txtCd.Text <> "" Then
                Me.SelectNextControl(txtCd, True, True, True, True)

                '参照ボタン表示
            Else
                txtCd.ShowSansyo(New KeyEventArgs(Keys.F4))

            End If
        End If

    End Sub

    ''' <summary>
    ''' コード確定処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtCd_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtCd.Validated

        ' Passed to the lookup calls. Any text it holds when the Finally block runs is shown in a
        ' message box.
        Dim msg As String = ""

        Try
            ' Every Exit Sub inside this Try still runs the Finally block, so the form is
            ' re-enabled and the cursor reset on each path.
            If txtCd.Text = "" Then
                Exit Sub
            Else
                ' txtCd is set read-only once a code has been loaded or accepted for adding. A
                ' read-only box therefore means the code is already fixed, and focus simply goes
                ' on to txtNm1.
                If txtCd.ReadOnly Then
                    Me.ActiveControl = txtNm1
                    Exit Sub
                Else
                    ' The form stays disabled under a wait cursor while the lookups run. The
                    ' Finally block undoes both.
                    Me.Enabled = False
                    Me.Cursor = Cursors.WaitCursor
                End If
            End If

            '大文字小文字違いの同じコードが登録済みかチェックする
            Dim nRet As Integer = m_clsSirsk.CheckCd_Lower(txtCd.Text, msg)

            ' -100 is the case-only duplicate: the code is refused and txtCd is cleared for new
            ' input. Any other negative result stops here without changing the fields.
            If nRet < 0 Then
                If nRet = -100 Then
                    MessageBox.Show("大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません" _
                                        , "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtCd.Text = ""
                    Me.ActiveControl = txtCd
                End If
                Exit Sub
            End If

            ' A result of 15 leads to add mode, any other non-negative result to edit mode, and a
            ' negative result stops without changes.
            nRet = m_clsSirsk.GetOneSirsk(txtCd.Text, msg, MstDef.defFindSiyoKbn.All)
            If nRet < 0 Then
                '検索エラーの場合
                Exit Sub

            ElseIf nRet = 15 Then
                ' Without add permission, the add branch shows only the warning. txtCd stays
                ' editable and the panel is not opened.
                If m_kengenAdd = False Then
                    MessageBox.Show("追加権限がないので新しい仕入先は登録できません" _
                                        , "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' The all-nines code is reserved and refused. txtCd keeps its text and stays
                    ' editable.
                    If txtCd.Text = "99999999999999" Then
                        MessageBox.Show("99999999999999 はシステムで使用するため登録できません" _
                                            , "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    Else
                        lblMode.Visible = True
                        ' Locking txtCd here makes any later Validated on it take the read-only
                        ' shortcut above.
                        txtCd.ReadOnly = True
                        pnlKobetuBody.Enabled = True
                        Me.Enabled = True
                        Me.Cursor = Cursors.Default
                        pnlKobetuBody.Visible = True
                        Me.ActiveControl = txtNm1
                        ' A new supplier starts with its own code in txtSihskCd.
                        txtSihskCd.Text = txtCd.Text

                        Call SubChangeMode(MyMode.KobetuAdd)
                    End If
                End If

            Else

                '権限チェック
                If m_kengenHyj = False Then
                    ' Without view permission nothing is loaded. The code is cleared and focus
                    ' stays in txtCd.
                    MessageBox.Show("権限が無いので表示できません" _
                                    , "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtCd.Text = ""
                    Me.ActiveControl = txtCd
                    Exit Sub

                ElseIf m_kengenEdt = False Then
                    ' Missing edit permission only produces a notice, and the record is still
                    ' loaded and shown below.
                    MessageBox.Show("修正権限がないので修正後の登録はできません" _
                                    , "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                pnlKobetuBody.Visible = True
                ' The mode label now reads "修正" before the fields are filled, so change handlers
                ' that test this text are already active during the loading below.
                lblMode.Text = "修正"
                lblMode.BackColor = gcolorModeEdt
                lblMode.Visible = True

                ' The loaded record is read from m_clsSirsk.myData, which the GetOneSirsk call
                ' above filled.
                Dim typData As CLS_M42_Sirsk.gtypSirsk
                typData = m_clsSirsk.myData

                txtCd.ReadOnly = True

                With typData
                    txtNm1.Text = Trim(.NM1)
                    txtNm2.Text = Trim(.NM2)
                    txtKeisyoNm.Text = Trim(.KEISYO_NM)
                    cboKeisyoNm.Text = Trim(.KEISYO_NM)
                    txtRm.Text = Trim(.RM)
                    txtKm.Text = Trim(.KM)
                    txtPostNo.Text = Trim(.POST_NO)
                    txtAdr1.Text = Trim(.ADR1)
                    txtAdr2.Text = Trim(.ADR2)
                    txtTelno.Text = Trim(.TELNO)
                    txtFaxno.Text = Trim(.FAXNO)
                    txtMail.Text = Trim(.MAIL)
                    txtUrl.Text = Trim(.URL)
                    txtBikou.Text = Trim(.BIKOU)
                    txtBikou2.Text = Trim(.BIKOU2)
                    txtBikou3.Text = Trim(.BIKOU3)

                    FK04.FK04_GetComboSelectIndex(cboSiyoKbn, .SIYO_KBN)

                    txtSirskKbn1.Text = Trim(.SIRSK_KBN1)
                    txtSirskKbn2.Text = Trim(.SIRSK_KBN2)
                    txtSirskKbn3.Text = Trim(.SIRSK_KBN3)
                    txtSirskKbn4.Text = Trim(.SIRSK_KBN4)
                    txtSirskKbn5.Text = Trim(.SIRSK_KBN5)

                    FK04.FK04_GetComboSelectIndex(cboJigyou, .JIGYOU_CD)

                    txtSirskBnrCd1.Text = Trim(.SIRSK_BNR_CD1)
                    lblSirskBnrNm1.Text = Trim(.SIRSK_BNR_NM1)
                    txtSirskBnrCd2.Text = Trim(.SIRSK_BNR_CD2)
                    lblSirskBnrNm2.Text = Trim(.SIRSK_BNR_NM2)
                    txtSirskBnrCd3.Text = Trim(.SIRSK_BNR_CD3)
                    lblSirskBnrNm3.Text = Trim(.SIRSK_BNR_NM3)
                    txtSirskBnrCd4.Text = Trim(.SIRSK_BNR_CD4)
                    lblSirskBnrNm4.Text = Trim(.SIRSK_BNR_NM4)
                    txtSirskBnrCd5.Text = Trim(.SIRSK_BNR_CD5)
                    lblSirskBnrNm5.Text = Trim(.SIRSK_BNR_NM5)

                    txtEigTntCd.Text = Trim(.EIG_TNT_CD)
                    lblTanRm.Text = Trim(.EIG_TNT_RM)
                    ' The stored value is used directly as the item index, so the combo's item
                    ' order must match the stored codes.
                    cboSirskSyubetu.SelectedIndex = .SIRSK_SYUBETU


                    txtTikuCd.Text = Trim(.TIKU_CD)
                    lblTikuRm.Text = Trim(.TIKU_NM)

                    ' The check box is set only for the Oya flag value. Any other stored value
                    ' clears it.
                    If .OYA_FL = FKDef.genmOyaFl.Oya Then
                        chkOyaFl.Checked = True
                    Else
                        chkOyaFl.Checked = False
                    End If

                    txtSihskCd.Text = Trim(.SIHSK_CD)
                    lblSihskRm.Text = Trim(.SIHSK_RM)

                    '締め日区分
                    If .SIME_TYPE = FKDef.genmSimeType.Tuki Then
                        radSimeTuki.Checked = True
                    ElseIf .SIME_TYPE = FKDef.genmSimeType.Syu Then
                        radSimeSyu.Checked = True
                    Else
                        radSimeTudo.Checked = True
                    End If

                    '回収先コード随時
                    txtKaisyuCdTudo.Text = .KAISYU_CD_TUDO
                    txtKaisyuCdTudo.m_Rm = .KAISYU_NM_TUDO

                    '締め日１
                    FK04.FK04_GetComboSelectIndex(cboSimeYmd1, .SIME_YMD1, True, 0, 1)

                    txtKaisyuCd1.Text = .KAISYU_CD1
                    txtKaisyuCd1.m_Rm = .KAISYU_NM1

                    '締め日２
                    FK04.FK04_GetComboSelectIndex(cboSimeYmd2, .SIME_YMD2, True, 0, 1)

                    txtKaisyuCd2.Text = .KAISYU_CD2
                    txtKaisyuCd2.m_Rm = .KAISYU_NM2

                    '締め日３
                    FK04.FK04_GetComboSelectIndex(cboSimeYmd3, .SIME_YMD3, True, 0, 1)

                    txtKaisyuCd3.Text = .KAISYU_CD3
                    txtKaisyuCd3.m_Rm = .KAISYU_NM3

                    '請求書締め日
                    lblShaSim.Text = CreateSeiqSimString(.SHA_SIM_YMD, .SHA_FL)

                    FK04.FK04_GetComboSelectIndex(cboTaxProcFl, .TAX_PROC_FL)
                    FK04.FK04_GetComboSelectIndex(cboTaxHsuFl, .TAX_HSU_FL)
                    FK04.FK04_GetComboSelectIndex(cboKngHsuFl, .KNG_HSU_FL)
                    FK04.FK04_GetComboSelectIndex(cboTkaSyurui, .TKA_SYURUI)

                    txtTkaKakeRate.Value = .TKA_KAKE_RATE

                    txtGotantou.Text = Trim(.GOTANTOU)

                    FK04.FK04_GetComboSelectIndex(cboTesuuryoFl, .TESUURYO_FL)

                    txtTegataSite.Value = .TEGATA_SITE

                    txtKozaCd.Text = Trim(.KOZA_CD)
                    lblKozaNm.Text = Trim(.KOZA_NM)

                    txtSousaiTokskCd.Text = Trim(.SOUSAI_TOKSK_CD)
                    lblSousaiTokskRm.Text = Trim(.SOUSAI_TOKSK_RM)

                    txtYayoiHjo.Text = .YAYOI_HJO
                    txtDaijinHjo.Text = Trim(.DAIJIN_HJO)
                    txtBugyoTorisk.Text = Trim(.BUGYO_TORISK)

                    If .FB_FL = FKDef.genmFbFl.Suru Then
                        chkFbFl.Checked = True
                    Else
                        chkFbFl.Checked = False
                    End If

                    txtFbBankCd.Text = Trim(.FB_BANK_CD)
                    txtFbBankNm.Text = Trim(.FB_BANK_NM)
                    txtFbBankkn.Text = Trim(.FB_BANK_KN)
                    txtFbSitenCd.Text = Trim(.FB_SITEN_CD)
                    txtFbSitenNm.Text = Trim(.FB_SITEN_NM)
                    txtFbSitenKn.Text = Trim(.FB_SITEN_KN)
                    txtFbKozaNo.Text = Trim(.FB_KOZA_NO)

                    FK04.FK04_GetComboSelectIndex(cboFbKozaSyu, .FB_KOZA_SYU)

                    txtFbKozaKn.Text = Trim(.FB_KOZA_KN)

                    FK04.FK04_GetComboSelectIndex(cboFbTakoFl, .FB_TAKO_FL)
                    FK04.FK04_GetComboSelectIndex(cboFbTesuryoFl, .FB_TESURYO_FL)

                    txtFbTesuryo.Value = .FB_TESURYO

                    FK04.FK04_GetComboSelectIndex(cboFbFuriHouFl, .FB_FURI_HOU_FL)

                    lblMntYmd.Text = .MNT_YMD
                    lblInpman.Text = .INPMAN
                    ' The counter is shown with "回" appended, for example 3 becomes "3回".
                    lblCnter.Text = .CNTER & "回"
                End With

                typData = Nothing

                ' Runs only after all fields are filled and before the final mode switch.
                Call InitKobetuModified()

                Me.Enabled = True
                Me.Cursor = Cursors.Default


                pnlKobetuBody.Visible = True
                Me.ActiveControl = txtNm1

                ' Setting the radio buttons while loading can raise their CheckedChanged events
                ' with lblMode already reading "修正". This call comes last, so KobetuEdit is the
                ' mode left in place after loading.
                Call SubChangeMode(MyMode.KobetuEdit)
            End If

        Catch ex As Exception
            ' A new StackTrace's frame 0 is this method itself, so the message names this form
            ' type and txtCd_Validated along with the exception text.
            Dim strFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            msg = ex.Message & vbNewLine & vbNewLine &
                  strFrame.GetMethod.ReflectedType.ToString & vbNewLine &
                  strFrame.GetMethod.Name

        Finally
            If msg <> "" Then
                MessageBox.Show(msg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Me.Enabled = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' 名称1 Validateイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKobetuNm1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtNm1.Validated
        ' A blank txtRm is filled from name 1. One already filled is kept.
        If Trim(txtRm.Text) = "" Then
            txtRm.Text = txtNm1.Text
        End If
        ' Only in add mode is txtYayoiHjo overwritten with name 1, and again on every later
        ' validation of txtNm1.
        If m_mode = MyMode.KobetuAdd Then
            txtYayoiHjo.Text = txtNm1.Text
        End If
    End Sub
    Private Sub txtCd_SansyoSelected(ByRef sender As Object, ByVal Cd As String) Handles txtCd.SansyoSelected
        ' Moving focus on after a pick from the reference list raises txtCd.Validated, so the
        ' picked code is looked up just as a typed one would be.
        Call Me.SelectNextControl(sender, True, True, True, True)
    End Sub

    Private Sub radSearchCd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radSearchCd.CheckedChanged
        ' Each search option clears txtJoken and copies the IME mode and format of the field it
        ' searches. Search input is then entered under the same rules as that field.
        If radSearchCd.Checked = True Then
            txtJoken.Text = ""
            txtJoken.ImeMode = txtCd.ImeMode
            txtJoken.Format = txtCd.Format
        End If

    End Sub
    Private Sub radSearchNm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radSearchNm.CheckedChanged

        If radSearchNm.Checked = True Then
            txtJoken.Text = ""
            txtJoken.ImeMode = txtNm1.ImeMode
            txtJoken.Format = txtNm1.Format

        End If

    End Sub
    Private Sub radSearchKm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radSearchKm.CheckedChanged

        If radSearchKm.Checked = True Then
            txtJoken.Text = ""
            txtJoken.ImeMode = txtKm.ImeMode
            txtJoken.Format = txtKm.Format

        End If

    End Sub

    ''' <summary>
    ''' ボタンイベント
    ''' </summary>
    ''' <param name="sender">コントロール</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnUrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnUrl.Click

        Try
            ' Process.Start with a non-empty URL opens it with the shell's default handler. Any
            ' launch failure is caught and nothing is shown.
            If Trim(Me.txtUrl.Text) <> "" Then
                System.Diagnostics.Process.Start(Me.txtUrl.Text)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' ボタンイベント
    ''' </summary>
    ''' <param name="sender">コントロール</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnMail.Click

        Try
            If Trim(Me.txtMail.Text) <> "" Then
                ' The "mailto:" prefix makes the shell open the default mail program addressed to
                ' txtMail.
                System.Diagnostics.Process.Start("mailto:" & Me.txtMail.Text)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' 保守予定再確認
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnYoteiKakunin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnYoteiKakunin.Click
        ' The dialog works on txtSihskCd, so an empty code stops here with a message.
        If Me.txtSihskCd.Text = "" Then
            MessageBox.Show("支払先コードを指定してください", "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return
        End If

        Dim dlg As New FRM_FK17(False, Me.txtSihskCd.Text, True)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly after it returns.
        dlg.ShowDialog(Me)
        dlg.Dispose()

    End Sub
    ''' <summary>
    ''' パネル
    ''' テキストボックスの値変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtCd_ModifiedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtNm1.ModifiedChanged _
           , txtNm2.ModifiedChanged _
           , txtRm.ModifiedChanged _
           , txtKm.ModifiedChanged _
           , txtPostNo.ModifiedChanged _
           , txtAdr1.ModifiedChanged _
           , txtAdr2.ModifiedChanged _
           , txtAdr3.ModifiedChanged _
           , txtAdr4.ModifiedChanged _
           , txtTelno.ModifiedChanged _
           , txtFaxno.ModifiedChanged _
           , txtMail.ModifiedChanged _
           , txtUrl.ModifiedChanged _
           , txtBikou.ModifiedChanged _
           , txtBikou2.ModifiedChanged _
           , txtBikou3.ModifiedChanged _
           , txtSirskKbn1.ModifiedChanged _
           , txtSirskKbn2.ModifiedChanged _
           , txtSirskKbn3.ModifiedChanged _
           , txtSirskKbn4.ModifiedChanged _
           , txtSirskKbn5.ModifiedChanged _
           , txtSirskBnrCd1.ModifiedChanged _
           , txtSirskBnrCd2.ModifiedChanged _
           , txtSirskBnrCd3.ModifiedChanged _
           , txtSirskBnrCd4.ModifiedChanged _
           , txtSirskBnrCd5.ModifiedChanged _
           , txtEigTntCd.ModifiedChanged _
           , txtTikuCd.ModifiedChanged _
           , txtSihskCd.ModifiedChanged _
           , cboSimeYmd1.ModifiedChanged _
           , txtKaisyuCd1.ModifiedChanged _
           , cboSimeYmd2.ModifiedChanged _
           , txtKaisyuCd2.ModifiedChanged _
           , cboSimeYmd3.ModifiedChanged _
           , txtKaisyuCd3.ModifiedChanged _
           , cboTaxHsuFl.ModifiedChanged _
           , cboKngHsuFl.ModifiedChanged _
           , txtGotantou.ModifiedChanged _
           , cboTesuuryoFl.ModifiedChanged _
           , txtTegataSite.ModifiedChanged _
           , txtKozaCd.ModifiedChanged _
           , txtSousaiTokskCd.ModifiedChanged _
           , txtYayoiHjo.ModifiedChanged _
           , txtDaijinHjo.ModifiedChanged _
           , txtBugyoTorisk.ModifiedChanged _
           , cboKeisyoNm.ModifiedChanged _
           , txtKaisyuCdTudo.ModifiedChanged _
           , cboTaxProcFl.ModifiedChanged _
           , cboTkaSyurui.ModifiedChanged _
           , txtTkaKakeRate.ModifiedChanged _
           , cboGenkakeFl.ModifiedChanged _
           , txtTukaCd.ModifiedChanged _
           , cboSiyoKbn.ModifiedChanged _
           , txtFbBankCd.ModifiedChanged _
           , txtFbBankNm.ModifiedChanged _
           , txtFbBankkn.ModifiedChanged _
           , txtFbSitenCd.ModifiedChanged _
           , txtFbSitenNm.ModifiedChanged _
           , txtFbSitenKn.ModifiedChanged _
           , txtFbKozaNo.ModifiedChanged _
           , txtFbKozaKn.ModifiedChanged _
           , cboFbKozaSyu.ModifiedChanged _
           , cboFbTakoFl.ModifiedChanged _
           , cboFbTesuryoFl.ModifiedChanged _
           , txtFbTesuryo.ModifiedChanged _
           , cboFbFuriHouFl.ModifiedChanged _
           , cboChuPrnFl.ModifiedChanged _
           , cboJigyou.ModifiedChanged

        ' Changes count only while the mode label reads "修正". In add mode, or before a record is
        ' loaded, this handler does nothing.
        If lblMode.Text = "修正" Then
            Select Case True
                ' ModifiedChanged fires when the flag turns on or off, so the mode switches only
                ' when Modified is True. Senders of a type not listed here are ignored.
                Case TypeOf sender Is GrapeCity.Win.Editors.GcTextBox
                    If CType(sender, GrapeCity.Win.Editors.GcTextBox).Modified = True Then
                        Call SubChangeMode(MyMode.KobetuEditChanged)
                    End If
                Case TypeOf sender Is GrapeCity.Win.Editors.GcNumber
                    If CType(sender, GrapeCity.Win.Editors.GcNumber).Modified = True Then
                        Call SubChangeMode(MyMode.KobetuEditChanged)
                    End If
                Case TypeOf sender Is GrapeCity.Win.Editors.GcDateTime
                    If CType(sender, GrapeCity.Win.Editors.GcDateTime).Modified = True Then
                        Call SubChangeMode(MyMode.KobetuEditChanged)
                    End If
                Case TypeOf sender Is GrapeCity.Win.Editors.GcComboBox
                    If CType(sender, GrapeCity.Win.Editors.GcComboBox).Modified = True Then
                        Call SubChangeMode(MyMode.KobetuEditChanged)
                    End If
                ' For a check box no Modified flag is tested, and any change event switches the
                ' mode.
                Case TypeOf sender Is CheckBox
                    Call SubChangeMode(MyMode.KobetuEditChanged)
            End Select
        End If

    End Sub
    ''' <summary>
    ''' 国内/国外通貨/使用不使用
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub radSiyoOn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles radSimeTuki.CheckedChanged _
           , radSimeSyu.CheckedChanged _
           , radSimeTudo.CheckedChanged _
           , radGaikoku_No.CheckedChanged

        '国内時
        If CType(sender, Ctl_ColorRadio) Is radGaikoku_No Then
            ' Checking radGaikoku_No fixes the currency to JPY and takes txtTukaCd out of editing
            ' and the tab order. Unchecking it makes the box editable again but leaves its text as
            ' is.
            If CType(sender, Ctl_ColorRadio).Checked Then
                Me.txtTukaCd.Text = "JPY"
                Me.txtTukaCd.ReadOnly = True
                Me.txtTukaCd.TabStop = False
            Else
                Me.txtTukaCd.ReadOnly = False
                Me.txtTukaCd.TabStop = True
            End If
        End If

        ' A radio switch raises CheckedChanged on both the button turned off and the one turned
        ' on, so in edit mode this call can run twice for one click.
        If lblMode.Text = "修正" Then
            Call SubChangeMode(MyMode.KobetuEditChanged)
        End If

    End Sub
    ''' <summary>
    ''' 個別画面更新を別スレッドで処理する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub bgWorkerKousin_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
    Handles bgWorkerKousin.DoWork

        ' e.Result starts at -255. If KousinSirsk throws, the exception is passed on, so e.Error
        ' is set and RunWorkerCompleted reports it instead of reading e.Result.
        '非同期処理結果の初期値を設定
        e.Result = -255
        ' Overwritten by KousinSirsk's return value, which runs here on the worker thread rather
        ' than the UI thread.
        Dim nRet As Integer = -255

        '更新処理
        nRet = KousinSirsk()

        '更新処理成否を結果として保存
        e.Result = nRet

    End Sub
    Private Sub bgWorkerKousin_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
    Handles bgWorkerKousin.ProgressChanged

    End Sub
    ''' <summary>
    ''' メインスレッドからの完了時呼び出しメソッド
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub bgWorkerKousin_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
    Handles bgWorkerKousin.RunWorkerCompleted

        ' Collects the message shown by the Finally block, from the update error or from an
        ' exception in this handler.
        Dim msg As String = ""

        Try
            ' An exception from the update or a result of -255 counts as failure here. Any other
            ' value, negative ones included, redisplays the list or detail panel.
            If e.Error IsNot Nothing Then
                ' On an update exception, the FK01 call runs first and msg is then replaced by the
                ' exception message, so only that text is shown.
                FK01.FK01_FncToTopGamenEx(Me.Handle, msg)
                msg = e.Error.Message
            ElseIf CInt(e.Result) = -255 Then
                FK01.FK01_FncToTopGamenEx(Me.Handle, msg)
            Else
                ' m_curTaisyo selects which panel is refreshed: the list when it is Itiran,
                ' otherwise the detail panel with an empty code.
                If m_curTaisyo = enmTaisyo.Itiran Then
                    '一覧画面再表示
                    ShowItiranPanel()
                Else
                    '個別画面再表示
                    ShowKobetuPanel("")
                End If
            End If

        Catch ex As Exception
            Dim strFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            msg = ex.Message & vbNewLine & vbNewLine &
                  strFrame.GetMethod.ReflectedType.ToString & vbNewLine &
                  strFrame.GetMethod.Name

        Finally
            ' Runs after success and failure alike, re-enabling the form, resetting the cursor and
            ' calling EndDsp on Ani_ProgressRev1 before any message is shown.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Call Ani_ProgressRev1.EndDsp()

            If msg <> "" Then
                MessageBox.Show(msg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

End Class

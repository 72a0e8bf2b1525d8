' Drives the individual-entry pane of FRM_M52_001: it resets the pane, looks up the code typed in
' txtCd, and fills the pane for adding a new record or editing a loaded one. KobetuInitContorl
' puts every field back to its default and sets lblMode.Text to "新規". txtCd_Validated calls
' m_clsHin to check and fetch the code, then chooses add or edit mode through SubChangeMode.
' lblMode.Text is the state that the change handlers share: they switch to
' MyMode.KobetuEditChanged only while it reads "修正". The lot radio handler also limits which items
' cboGenkaHou and cboTanaHou show, so the order in which radios and combos are set matters.
Option Strict Off
Option Explicit On

Partial Public Class FRM_M52_001
    Inherits FRM_COM01_001

#Region " フォーム内変数 "

#End Region

#Region " 個別登録ﾍﾟｲﾝ"

    ''' <summary>
    ''' 個別画面のｸﾘｱ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub KobetuInitContorl()

        ' The mode text is set before any field is touched. Both change handlers act only on "修正",
        ' so the resets below cannot push the form into KobetuEditChanged.
        Me.lblMode.Text = "新規"
        Me.lblMode.BackColor = gcolorModeNew
        Me.lblMode.Visible = False

        Me.pnlKobetuBody.Visible = False

        ' A generic pass first blanks text boxes, zeroes numbers and selects the first combo item.
        ' The explicit assignments that follow then override this with the real defaults.
        ClearControlOnContainer(pnlKobetuBody)

        Me.txtCd.Text = ""
        Me.txtCd.ReadOnly = False

        Me.radSiyoOn.Checked = True

        Me.lblKouseiNm.Text = "関係なし"

        ' The business-unit combo is reset only under the LoginJigyou setting. Under any other
        ' setting it keeps whatever selection it already had.
        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
            Call FK04_GetComboSelectIndex(cboJigyou, "", True, 0, 0)
        End If

        ' Selects the entry of m_listZaikoYouhi whose value is "1", not simply index 1.
        Me.cboZaikoYouhi.SelectedIndex = MstDef.GetValListIdx(m_listZaikoYouhi, CStr(1))

        Me.lblSoukoRm.Text = ""

        Me.radLotFl_Normal.Checked = True
        Me.radJurHissuFl_NotNeed.Checked = True

        Me.txtHinBnrCd1.Text = "" : Me.lblHinBnrNm1.Text = ""
        Me.txtHinBnrCd2.Text = "" : Me.lblHinBnrNm2.Text = ""
        Me.txtHinBnrCd3.Text = "" : Me.lblHinBnrNm3.Text = ""
        Me.txtHinBnrCd4.Text = "" : Me.lblHinBnrNm4.Text = ""
        Me.txtHinBnrCd5.Text = "" : Me.lblHinBnrNm5.Text = ""
        Me.txtHinBnrCd6.Text = "" : Me.lblHinBnrNm6.Text = ""

        ' The expense checkbox and the account panel appear only when gunyMIHARAI_OPTION is Ari
        ' and gunyKAIKEI_SOFT is one of the three listed values. Otherwise both stay hidden.
        If gunyMIHARAI_OPTION = genmMiharaiOption.Ari AndAlso _
            (gunyKAIKEI_SOFT = genmKaikeiSoft.Yayoi OrElse gunyKAIKEI_SOFT = genmKaikeiSoft.Bugyo_i OrElse gunyKAIKEI_SOFT = genmKaikeiSoft.Daijin) Then

            Me.lblSyokeihiTitle.Visible = True
            Me.chkSyokeihiFl.Visible = True
            Me.chkSyokeihiFl.Enabled = True
            Me.chkSyokeihiFl.BackColor = Color.Transparent
            Me.chkSyokeihiFl.Checked = False
            ' The handler is called directly because Checked may already have been False.
            ' Assigning the same value to a CheckBox raises no CheckedChanged, so the dependent
            ' controls would not otherwise be synced to the unchecked state.
            Me.chkSyokeihiFl_CheckedChanged(Nothing, Nothing)


            Me.pnlKobetu4_Kamoku.Visible = True
            Select Case gunyKAIKEI_SOFT
                Case genmKaikeiSoft.Yayoi
                    Me.txtBugyoKariKmk.Visible = False : Me.txtBugyoKariHjo.Visible = False
                    Me.txtDaijinKariKmk.Visible = False : Me.txtDaijinKariHjo.Visible = False
                    Me.txtYayoiKariKmk.Visible = True : Me.txtYayoiKariHjo.Visible = True
                    ' The shown pair is moved to the Top of the txtBugyo pair, so whichever pair
                    ' is visible sits in the same slot.
                    Me.txtYayoiKariKmk.Top = Me.txtBugyoKariKmk.Top : Me.txtYayoiKariHjo.Top = Me.txtBugyoKariHjo.Top
                Case genmKaikeiSoft.Daijin
                    Me.txtBugyoKariKmk.Visible = False : Me.txtBugyoKariHjo.Visible = False
                    Me.txtYayoiKariKmk.Visible = False : Me.txtYayoiKariHjo.Visible = False
                    Me.txtDaijinKariKmk.Visible = True : Me.txtDaijinKariHjo.Visible = True
                    Me.txtDaijinKariKmk.Top = Me.txtBugyoKariKmk.Top : Me.txtDaijinKariHjo.Top = Me.txtBugyoKariHjo.Top
                Case genmKaikeiSoft.Bugyo_i
                    Me.txtBugyoKariKmk.Visible = True : Me.txtBugyoKariHjo.Visible = True
                    Me.txtYayoiKariKmk.Visible = False : Me.txtYayoiKariHjo.Visible = False
                    Me.txtDaijinKariKmk.Visible = False : Me.txtDaijinKariHjo.Visible = False
                Case Else
                    Me.pnlKobetu4_Kamoku.Visible = False
            End Select

        Else

            Me.lblSyokeihiTitle.Visible = False
            Me.chkSyokeihiFl.Visible = False
            Me.pnlKobetu4_Kamoku.Visible = False

        End If

        ' Tax and valuation combos go back to the system-wide defaults held in the gunyKAZEI_* and
        ' gunyTANA_HOU/gunyGENKA_HOU globals.
        Call FK04_GetComboSelectIndex(cboKazeiUricd, gunyKAZEI_URI_CD, True, 0, 0)
        Call FK04_GetComboSelectIndex(cboKazeiSircd, gunyKAZEI_SIR_CD, True, 0, 0)

        Call FK04_GetComboSelectIndex(cboTanaHou, CStr(gunyTANA_HOU), True, 0, 0)
        Call FK04_GetComboSelectIndex(cboGenkaHou, CStr(gunyGENKA_HOU), True, 0, 0)

        Me.cboKakerituYouhi.SelectedIndex = MstDef.GetValListIdx(m_listKakerituYouhi, CStr(1))

        Me.lblTokskRm.Text = "" : Me.lblSirskRm.Text = ""

        ' The counter label shows a count followed by "回". A new record starts at "0回".
        Me.lblMntYmd.Text = "" : Me.lblInpman.Text = "" : Me.lblCnter.Text = "0回"

        ' The case-price labels and boxes are only ever hidden here, never made visible again.
        ' When case use is Ari, they keep their designer visibility.
        If gunyUSE_IRISU_CASE <> genmKyokaKbn.Ari Then
            lblCaseTanka.Visible = False
            lblCaseNuki.Visible = False : lblCaseKomi.Visible = False
            txtHgenCaseTnkNuki.Visible = False : txtHuriCaseTnkNuki.Visible = False : txtHuriCaseTnkKomi.Visible = False
            txtHsirCaseTnkNuki.Visible = False : txtHsirCaseTnkKomi.Visible = False : txtZaikoCaseTnkNuki.Visible = False
        End If

        'ﾎﾞﾀﾝ変更ﾓｰﾄﾞ初期化
        InitKobetuModified()

    End Sub

    ''' <summary>
    '''  指定コンテナに含まれるコントロール値を全てクリアする
    ''' </summary>
    ''' <param name="PI_Container"></param>
    ''' <remarks>Pane,GroupBoxの中に入力項目があるケースに対応するために追加 2015/5/29</remarks>
    Private Sub ClearControlOnContainer(ByRef PI_Container As Control)

        ' Only Panel and GroupBox containers are walked. Nested ones are handled by recursion, so
        ' fields at any depth get cleared. Any other control passed in is left untouched.
        If TypeOf PI_Container Is Panel OrElse _
            TypeOf PI_Container Is GroupBox Then
            For Each tmp As Control In PI_Container.Controls
                ' Only GcTextBox, GcNumber and GcComboBox are reset. Radio buttons, checkboxes,
                ' labels and GcDateTime keep their values, which is why KobetuInitContorl sets
                ' those one by one.
                If TypeOf tmp Is GrapeCity.Win.Editors.GcTextBox Then
                    DirectCast(tmp, GrapeCity.Win.Editors.GcTextBox).Text = ""
                ElseIf TypeOf tmp Is GrapeCity.Win.Editors.GcNumber Then
                    DirectCast(tmp, GrapeCity.Win.Editors.GcNumber).Value = 0
                ElseIf TypeOf tmp Is GrapeCity.Win.Editors.GcComboBox Then
                    ' An empty combo is skipped, because setting SelectedIndex 0 on a list with no
                    ' items would be out of range.
                    If DirectCast(tmp, GrapeCity.Win.Editors.GcComboBox).Items.Count > 0 Then DirectCast(tmp, GrapeCity.Win.Editors.GcComboBox).SelectedIndex = 0
                ElseIf TypeOf tmp Is Panel OrElse _
                    TypeOf tmp Is GroupBox Then
                    ClearControlOnContainer(tmp)
                End If

            Next
        End If
    End Sub

#End Region

#Region " ｺﾝﾄﾛｰﾙｲﾍﾞﾝﾄ "

    ''' <summary>
    '''  Cd EnterKey
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtCd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles txtCd.KeyDown

        ' Keys other than Enter are not handled here and pass through as usual.
        If e.KeyCode = Keys.Enter Then
            ' With a code present, Enter moves focus forward. Leaving txtCd raises
            ' txtCd_Validated, which does the lookup.
            If txtCd.Text <> "" Then
                '↓Enter時の動作変更->F2キー扱い

                Me.SelectNextControl(txtCd, True, True, True, True)
                Exit Sub
            Else
                '↓Enter時の動作変更->F4キー扱い

                txtCd.ShowSansyo(New KeyEventArgs(Keys.F4))
                Exit Sub
            End If

        End If

    End Sub

    ''' <summary>
    '''  Cd validation
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtCd_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles txtCd.Validated

        ' msg serves as an out parameter of the m_clsHin calls and holds the exception text. The
        ' Finally block shows it whenever it is not empty, whichever path exits.
        Dim msg As String = ""

        Try
            '商品情報コードの取得

            If txtCd.Text = "" Then Exit Sub

            '個別画面の場合は編集モードの時チェックは行わない
            If txtCd.ReadOnly = True Then
                Me.ActiveControl = txtNm1
                Exit Sub
            End If

            ' The form is disabled while the lookup runs. The Finally block re-enables it and
            ' restores the cursor on every exit, including the early Exit Sub paths.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            Dim result2 As Integer = m_clsHin.CheckCd_Lower(txtCd.Text, msg)
            ' On a negative result the method stops. -100 gets its own message and clears the
            ' code; any other negative relies on msg being shown by the Finally block.
            If result2 < 0 Then
                If result2 = -100 Then
                    MessageBox.Show("大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません", "商品登録", _
                                       MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtCd.Text = ""
                    Me.ActiveControl = txtCd
                End If
                Exit Sub
            End If

            ' Codes equal to any of the four FK01 system codes are rejected before the database
            ' lookup.
            If txtCd.Text = FK01.gunyZEI_CD OrElse txtCd.Text = FK01.gunyNEBIKI_CD _
                OrElse txtCd.Text = FK01.gunyHIN_CD_KANZEI OrElse txtCd.Text = FK01.gunyHIN_CD_SYOKEIHI Then
                MessageBox.Show("指定されたコードはシステムで使用するため、登録できません", "商品登録", _
                                   MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtCd.Text = ""
                Me.ActiveControl = txtCd
                Exit Sub
            End If

            'データを取得
            With m_clsHin
                .m_Joken.Initialize()
                ' Cd1 and Cd2 both get the entered code, so the query covers that single code.
                .m_Joken.Cd1 = txtCd.Text
                .m_Joken.Cd2 = txtCd.Text
                Dim result As Integer = .GetHin(m_hinData, msg)
                ' A negative result exits, and any message GetHin put into msg is shown by the
                ' Finally block.
                If result < 0 Then Exit Sub
                Dim SyoriSts As Integer = result

                '起動モードと存在ﾁｪｯｸ結果で画面モードを切り分ける
                Select Case SyoriSts
                    ' A result of exactly 15 leads to add mode. Every other non-negative result is
                    ' treated as a found record and loads m_hinData(0) for editing.
                    Case 15
                        '新規追加モード
                        If m_kengenAdd = False Then
                            MessageBox.Show("追加権限がないので新しい商品は登録できません", "商品登録", _
                                               MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            txtCd.Text = ""
                            Me.ActiveControl = txtCd
                            Exit Sub
                        End If
                        ' lblMode keeps the "新規" text from KobetuInitContorl, so edits made in add
                        ' mode never fire KobetuEditChanged.
                        Me.lblMode.Visible = True
                        txtCd.ReadOnly = True
                        Me.pnlKobetuBody.Enabled = True
                        Me.Enabled = True
                        Me.Cursor = Cursors.Default
                        Me.pnlKobetuBody.Visible = True
                        Me.ActiveControl = txtNm1
                        SubChangeMode(MyMode.KobetuAdd)

                    Case Else
                        '修正モード

                        If m_kengenHyj = False Then
                            MessageBox.Show("権限が無いので表示できません", "商品登録", _
                                               MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtCd.Text = ""
                            Me.ActiveControl = txtCd
                            Exit Sub
                        End If

                        If m_kengenEdt = False Then
                            'チェックメッセージのみ表示
                            MessageBox.Show("修正権限がないので修正後の登録はできません", "商品登録", _
                                               MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                        Me.pnlKobetuBody.Visible = True
                        ' "修正" is set before the fields are filled. Handlers may therefore fire
                        ' KobetuEditChanged during loading, but the SubChangeMode(KobetuEdit) call
                        ' at the end wins.
                        Me.lblMode.Text = "修正"
                        Me.lblMode.BackColor = gcolorModeEdt
                        Me.lblMode.Visible = True
                        ' Only the first element of m_hinData is used.
                        Dim HinData As CLS_M52_Hin.gtypHin = m_hinData(0)
                        txtCd.ReadOnly = True

                        txtNm1.Text = Trim(HinData.NM1)
                        txtNm2.Text = Trim(HinData.NM2)
                        txtKm.Text = Trim(HinData.KM)
                        txtRm.Text = Trim(HinData.RM)

                        ' The unit combos are set through Text, not through an index lookup, so a
                        ' stored name that is not in the list still shows.
                        cboTaniNm.Text = Trim(HinData.TANI_NM)

                        If HinData.SIYO_KBN = genmSiyoKbn.SiyoOn Then
                            radSiyoOn.Checked = True
                        Else
                            radSiyoOff.Checked = True
                        End If

                        ' A KOUSEI_FL outside the three cases leaves the label at the "関係なし" text
                        ' set by KobetuInitContorl.
                        Select Case HinData.KOUSEI_FL
                            Case genmKouseiFl.KanseiHin
                                lblKouseiNm.Text = "完成品"
                            Case genmKouseiFl.SetHin
                                lblKouseiNm.Text = "セット品"
                            Case genmKouseiFl.Nasi
                                lblKouseiNm.Text = "関係なし"
                        End Select

                        Call FK04_GetComboSelectIndex(cboJigyou, HinData.JIGYOU_CD, True, 0, 0)

                        Call FK04_GetComboSelectIndex(cboZaikoYouhi, CStr(HinData.ZAIKO_YOUHI), True, 0, 0)

                        txtSoukoCd.Text = HinData.SOUKO_CD
                        lblSoukoRm.Text = HinData.SOUKO_RM

                        If HinData.LOT_FL = genmLotFl.Lot Then
                            Me.radLotFl_Lot.Checked = True
                        Else
                            Me.radLotFl_Normal.Checked = True
                        End If

                        If HinData.JUR_HISSU_FL = genmJurHissuFl.Need Then
                            Me.radJurHissuFl_Need.Checked = True
                        Else
                            Me.radJurHissuFl_NotNeed.Checked = True
                        End If

                        txtHinBnrCd1.Text = HinData.HIN_BNR_CD1 : lblHinBnrNm1.Text = HinData.HIN_BNR_NM1
                        txtHinBnrCd2.Text = HinData.HIN_BNR_CD2 : lblHinBnrNm2.Text = HinData.HIN_BNR_NM2
                        txtHinBnrCd3.Text = HinData.HIN_BNR_CD3 : lblHinBnrNm3.Text = HinData.HIN_BNR_NM3
                        txtHinBnrCd4.Text = HinData.HIN_BNR_CD4 : lblHinBnrNm4.Text = HinData.HIN_BNR_NM4
                        txtHinBnrCd5.Text = HinData.HIN_BNR_CD5 : lblHinBnrNm5.Text = HinData.HIN_BNR_NM5
                        txtHinBnrCd6.Text = HinData.HIN_BNR_CD6 : lblHinBnrNm6.Text = HinData.HIN_BNR_NM6

                        ' These fields load whenever the option is Ari, even when gunyKAIKEI_SOFT
                        ' hid the checkbox and panel in KobetuInitContorl.
                        If gunyMIHARAI_OPTION = genmMiharaiOption.Ari Then

                            If HinData.SYOKEIHI_FL = genmSyokeihiFl.Syokeihi Then
                                Me.chkSyokeihiFl.Checked = True
                            Else
                                Me.chkSyokeihiFl.Checked = False
                            End If

                            ' The checkbox handlers are called explicitly so dependent controls
                            ' follow the loaded values even when Checked did not change.
                            Me.chkSyokeihiFl_CheckedChanged(Nothing, Nothing)

                            txtBugyoKariKmk.Text = HinData.BUGYO_KARI_KMK : txtYayoiKariKmk.Text = HinData.YAYOI_KARI_KMK
                            txtDaijinKariKmk.Text = HinData.DAIJIN_KARI_KMK
                            If HinData.BUGYO_KARI_HJO_FL = genmKariHjoFl.Need Then
                                Me.chkKariHjoFl.Checked = True
                            Else
                                Me.chkKariHjoFl.Checked = False
                            End If

                            Me.chkKariHjoFl_CheckedChanged(Nothing, Nothing)

                            txtBugyoKariHjo.Text = HinData.BUGYO_KARI_HJO : txtYayoiKariHjo.Text = HinData.YAYOI_KARI_HJO
                            txtDaijinKariHjo.Text = HinData.DAIJIN_KARI_HJO

                            '２０１４／２／１１　追加
                            If HinData.denCount > 0 Then
                                Me.chkSyokeihiFl.Enabled = False
                                Me.chkSyokeihiFl.BackColor = CtlDef.lockedBackColor
                            End If

                        End If

                        Call FK04_GetComboSelectIndex(cboKazeiUricd, HinData.KAZEI_URICD, True, 0, 0)
                        Call FK04_GetComboSelectIndex(cboKazeiSircd, HinData.KAZEI_SIRCD, True, 0, 0)

                        txtHinKbn1.Text = HinData.HIN_KBN1 : txtHinKbn2.Text = HinData.HIN_KBN2 : txtHinKbn3.Text = HinData.HIN_KBN3
                        txtHinKbn4.Text = HinData.HIN_KBN4 : txtHinKbn5.Text = HinData.HIN_KBN5

                        txtTaniJur.Value = HinData.TANI_JUR
                        cboJurTaniNm.Text = Trim(HinData.JUR_TANI_NM)

                        txtHiriSur.Value = HinData.HIRI_SUR
                        cboCaseTaniNm.Text = Trim(HinData.CASE_TANI_NM)

                        txtHatuLotto.Value = HinData.HATU_LOTTO

                        ' Each stored numeric code is turned into a string so
                        ' FK04_GetComboSelectIndex can match it against the combo entries.
                        Call FK04_GetComboSelectIndex(cboKngHsuFl, CStr(HinData.KNG_HSU_FL), True, 0, 0)
                        Call FK04_GetComboSelectIndex(cboKakerituYouhi, CStr(HinData.KAKERITU_YOUHI), True, 0, 0)
                        Call FK04_GetComboSelectIndex(cboTanaHou, CStr(HinData.TANA_HOU), True, 0, 0)
                        Call FK04_GetComboSelectIndex(cboGenkaHou, CStr(HinData.GENKA_HOU), True, 0, 0)

                        Call FK04_GetComboSelectIndex(cboTankaFl, CStr(HinData.TANKA_FL), True, 0, 0)

                        txtTokskCd.Text = HinData.TOKSK_CD : lblTokskRm.Text = HinData.TOKSK_RM
                        txtSirskCd.Text = HinData.SIRSK_CD : lblSirskRm.Text = HinData.SIRSK_RM

                        txtBikou.Text = HinData.BIKOU
                        txtBikou2.Text = HinData.BIKOU2
                        txtBikou3.Text = HinData.BIKOU3

                        txtHgenTnkNuki.Value = HinData.HGEN_TNK_NUKI : txtHgenCaseTnkNuki.Value = HinData.HGEN_CASE_TNK_NUKI : txtJurHgenTnkNuki.Value = HinData.HGEN_JUR_TNK_NUKI
                        txtHuriTnkNuki.Value = HinData.HURI_TNK_NUKI : txtHuriTnkKomi.Value = HinData.HURI_TNK_KOMI
                        txtHuriCaseTnkNuki.Value = HinData.HURI_CASE_TNK_NUKI : txtHuriCaseTnkKomi.Value = HinData.HURI_CASE_TNK_KOMI
                        txtJurHuriTnkNuki.Value = HinData.HURI_JUR_TNK_NUKI : txtJurHuriTnkKomi.Value = HinData.HURI_JUR_TNK_KOMI
                        txtUriTnk1_Nuki.Value = HinData.URI_TNK1_NUKI : txtUriTnk1_Komi.Value = HinData.URI_TNK1_KOMI
                        txtUriTnk2_Nuki.Value = HinData.URI_TNK2_NUKI : txtUriTnk2_Komi.Value = HinData.URI_TNK2_KOMI
                        txtUriTnk3_Nuki.Value = HinData.URI_TNK3_NUKI : txtUriTnk3_Komi.Value = HinData.URI_TNK3_KOMI
                        txtUriTnk4_Nuki.Value = HinData.URI_TNK4_NUKI : txtUriTnk4_Komi.Value = HinData.URI_TNK4_KOMI
                        txtJurUriTnk1_Nuki.Value = HinData.URI_JUR_TNK1_NUKI : txtJurUriTnk1_Komi.Value = HinData.URI_JUR_TNK1_KOMI
                        txtJurUriTnk2_Nuki.Value = HinData.URI_JUR_TNK2_NUKI : txtJurUriTnk2_Komi.Value = HinData.URI_JUR_TNK2_KOMI
                        txtJurUriTnk3_Nuki.Value = HinData.URI_JUR_TNK3_NUKI : txtJurUriTnk3_Komi.Value = HinData.URI_JUR_TNK3_KOMI
                        txtJurUriTnk4_Nuki.Value = HinData.URI_JUR_TNK4_NUKI : txtJurUriTnk4_Komi.Value = HinData.URI_JUR_TNK4_KOMI
                        txtHsirTnkNuki.Value = HinData.HSIR_TNK_NUKI : txtHsirTnkKomi.Value = HinData.HSIR_TNK_KOMI

                        txtZaikoTnkNuki.Value = HinData.ZAIKO_TNK_NUKI

                        lblMntYmd.Text = HinData.MNT_YMD
                        lblInpman.Text = HinData.INPMAN
                        ' The counter is shown as the stored count followed by "回".
                        lblCnter.Text = HinData.CNTER & "回"

                        HinData = Nothing

                        'ボタン変更ﾓｰﾄﾞ初期化
                        InitKobetuModified()

                        ' The form is re-enabled here as well as in Finally, so focus can be moved
                        ' to txtNm1 before the mode change.
                        Me.Enabled = True
                        Me.Cursor = Cursors.Default

                        Me.ActiveControl = txtNm1
                        SubChangeMode(MyMode.KobetuEdit)

                End Select

            End With


        Catch ex As Exception
            ' Frame 0 is this method. The message combines the exception text with the declaring
            ' type and the method name, and the Finally block shows it.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            msg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & _
            st.GetMethod().Name
        Finally
            ' This single display point covers the messages from the m_clsHin calls and from
            ' exceptions.
            If msg <> "" Then MessageBox.Show(msg, "商品登録", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Enabled = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    '''  Name validation
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKobetuNm1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles txtNm1.Validated

        ' The remark field is filled from the name only when it is blank after trimming. A remark
        ' the user has entered is never overwritten.
        If Trim(Me.txtRm.Text) = "" Then Me.txtRm.Text = Me.txtNm1.Text

    End Sub

    Private Sub txtCd_SansyoSelected(ByRef sender As Object, ByVal Cd As String) _
            Handles txtCd.SansyoSelected

        ' Moving focus on from the lookup control makes its Validated handler run, so a picked
        ' code is processed like one typed and confirmed with Enter.
        Me.SelectNextControl(CType(sender, Control), True, True, True, True)

    End Sub

    Private Sub radSearchCd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radSearchCd.CheckedChanged

        ' CheckedChanged also fires for the radio being unchecked. Checking Checked makes only the
        ' newly selected search field apply its IME mode and format.
        If radSearchCd.Checked Then
            ' The condition text is cleared so a value typed under the previous field's format
            ' does not carry over.
            txtJoken.Text = ""
            txtJoken.ImeMode = txtCd.ImeMode
            txtJoken.Format = txtCd.Format
        End If

    End Sub

    Private Sub radSearchNm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radSearchNm.CheckedChanged

        If radSearchNm.Checked Then
            ' Same switch for name search, copying the input settings of txtNm1.
            txtJoken.Text = ""
            txtJoken.ImeMode = txtNm1.ImeMode
            txtJoken.Format = txtNm1.Format
        End If

    End Sub

    Private Sub radSearchKm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radSearchKm.CheckedChanged

        If radSearchKm.Checked Then
            ' Same switch for the txtKm search, copying its input settings.
            txtJoken.Text = ""
            txtJoken.ImeMode = txtKm.ImeMode
            txtJoken.Format = txtKm.Format
        End If

    End Sub

    ''' <summary>
    ''' Despite its name, this handler does not handle txtCd. It serves the listed pane controls, so
    ''' a control added to the pane must be added here to mark the record as changed.
    ''' </summary>
    Private Sub txtCd_ModifiedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles txtNm1.ModifiedChanged _
            , txtKm.ModifiedChanged _
            , txtRm.ModifiedChanged _
            , txtNm2.ModifiedChanged _
            , txtSoukoCd.ModifiedChanged _
            , txtHinBnrCd1.ModifiedChanged _
            , txtHinKbn5.ModifiedChanged _
            , txtHinKbn4.ModifiedChanged _
            , txtHinKbn3.ModifiedChanged _
            , txtHinKbn2.ModifiedChanged _
            , txtHinKbn1.ModifiedChanged _
            , txtLeadTime.ModifiedChanged _
            , txtHiriSur.ModifiedChanged _
            , cboKazeiUricd.ModifiedChanged _
            , cboHinSyuCdJyu.ModifiedChanged _
            , cboHinSyuCdSir.ModifiedChanged _
            , cboHinSyuCdHtu.ModifiedChanged _
            , cboKazeiSircd.ModifiedChanged _
            , cboHinSyuCdUri.ModifiedChanged _
            , cboKngHsuFl.ModifiedChanged _
            , cboHinSyuCdNsk.ModifiedChanged _
            , cboKakerituYouhi.ModifiedChanged _
            , cboZaikoYouhi.ModifiedChanged _
            , cboTanaHou.ModifiedChanged _
            , cboTankaFl.ModifiedChanged _
            , cboGenkaHou.ModifiedChanged _
            , txtHgenTnkNuki.ModifiedChanged _
            , txtHsirCaseTnkKomi.ModifiedChanged _
            , txtHsirTnkKomi.ModifiedChanged _
            , txtUriTnk4_Komi.ModifiedChanged _
            , txtUriTnk3_Komi.ModifiedChanged _
            , txtUriTnk2_Komi.ModifiedChanged _
            , txtUriTnk1_Komi.ModifiedChanged _
            , txtHuriCaseTnkKomi.ModifiedChanged _
            , txtHuriTnkKomi.ModifiedChanged _
            , txtHsirTnkNuki.ModifiedChanged _
            , txtUriTnk4_Nuki.ModifiedChanged _
            , txtUriTnk3_Nuki.ModifiedChanged _
            , txtUriTnk2_Nuki.ModifiedChanged _
            , txtUriTnk1_Nuki.ModifiedChanged _
            , txtHuriCaseTnkNuki.ModifiedChanged _
            , txtHuriTnkNuki.ModifiedChanged _
            , txtHgenCaseTnkNuki.ModifiedChanged _
            , txtSirskCd.ModifiedChanged _
            , txtTokskCd.ModifiedChanged _
            , txtTaniJur.ModifiedChanged _
            , cboJigyou.ModifiedChanged _
            , cboTaniNm.ModifiedChanged _
            , cboJurTaniNm.ModifiedChanged _
            , txtHatuLotto.ModifiedChanged _
            , txtHinBnrCd3.ModifiedChanged _
            , txtHinBnrCd2.ModifiedChanged _
            , cboHinSyuCdPrd.ModifiedChanged _
            , txtHinBnrCd6.ModifiedChanged _
            , txtHinBnrCd5.ModifiedChanged _
            , txtHinBnrCd4.ModifiedChanged _
            , txtBikou.ModifiedChanged _
            , txtTukaCd.ModifiedChanged _
            , txtZaikoCaseTnkNuki.ModifiedChanged _
            , txtZaikoTnkNuki.ModifiedChanged _
            , cboCaseTaniNm.ModifiedChanged _
            , txtJurUriTnk4_Komi.ModifiedChanged _
            , txtJurUriTnk3_Komi.ModifiedChanged _
            , txtJurUriTnk2_Komi.ModifiedChanged _
            , txtJurUriTnk1_Komi.ModifiedChanged _
            , txtJurUriTnk4_Nuki.ModifiedChanged _
            , txtJurUriTnk3_Nuki.ModifiedChanged _
            , txtJurUriTnk2_Nuki.ModifiedChanged _
            , txtJurUriTnk1_Nuki.ModifiedChanged _
            , txtJurHsirTnkKomi.ModifiedChanged _
            , txtJurHuriTnkKomi.ModifiedChanged _
            , txtJurHsirTnkNuki.ModifiedChanged _
            , txtJurHuriTnkNuki.ModifiedChanged _
            , txtJurHgenTnkNuki.ModifiedChanged _
            , txtBugyoKariHjo.ModifiedChanged _
            , txtYayoiKariHjo.ModifiedChanged _
            , txtBugyoKariKmk.ModifiedChanged _
            , txtYayoiKariKmk.ModifiedChanged _
            , txtDaijinKariKmk.ModifiedChanged _
            , txtDaijinKariHjo.ModifiedChanged _
            , txtBikou3.ModifiedChanged _
            , txtBikou2.ModifiedChanged

        ' Only edit mode reacts. In add mode, changes never switch the mode.
        If lblMode.Text = "修正" Then
            If TypeOf sender Is GrapeCity.Win.Editors.GcTextBox Then
                ' Only a change that leaves the control marked Modified counts. A ModifiedChanged
                ' caused by the flag being reset leaves the mode alone.
                If DirectCast(sender, GrapeCity.Win.Editors.GcTextBox).Modified Then SubChangeMode(MyMode.KobetuEditChanged)
            ElseIf TypeOf sender Is GrapeCity.Win.Editors.GcNumber Then
                If DirectCast(sender, GrapeCity.Win.Editors.GcNumber).Modified Then SubChangeMode(MyMode.KobetuEditChanged)
            ElseIf TypeOf sender Is GrapeCity.Win.Editors.GcDateTime Then
                If DirectCast(sender, GrapeCity.Win.Editors.GcDateTime).Modified Then SubChangeMode(MyMode.KobetuEditChanged)
            ElseIf TypeOf sender Is GrapeCity.Win.Editors.GcComboBox Then
                If DirectCast(sender, GrapeCity.Win.Editors.GcComboBox).Modified Then SubChangeMode(MyMode.KobetuEditChanged)
            End If
        End If

    End Sub

    'コンボボックスに乱れが発生するため下記のラジオボタン選択イベントにコンボボックスの制御を追加
    Private Sub radSiyoOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        radSiyoOn.CheckedChanged _
        , radSiyoOff.CheckedChanged _
        , radLotFl_Normal.CheckedChanged _
        , radLotFl_Lot.CheckedChanged _
        , radJurHissuFl_NotNeed.CheckedChanged _
        , radJurHissuFl_Need.CheckedChanged

        ' Any toggle of these radios in edit mode marks the record as changed. Both the unchecked
        ' and the checked radio raise the event, but this is harmless because the call is the
        ' same.
        If lblMode.Text = "修正" Then
            SubChangeMode(MyMode.KobetuEditChanged)
        End If

        ' The sender and Checked tests make the combo rebuild run once per switch, for the radio
        ' that became checked.
        If sender Is Me.radLotFl_Lot And radLotFl_Lot.Checked = True Then
            ' ロットあり
            With Me.cboGenkaHou
                For i As Integer = 0 To .Items.Count - 1
                    ' With lots on, both combos are limited to the single item whose Tag is 21,
                    ' and that item is selected.
                    If CInt(.Items(i).Tag) = 21 Then
                        .SelectedIndex = i
                        .Items(i).Visible = True
                    Else
                        .Items(i).Visible = False
                    End If
                Next
            End With
            With Me.cboTanaHou
                For i As Integer = 0 To .Items.Count - 1
                    If CInt(.Items(i).Tag) = 21 Then
                        .SelectedIndex = i
                        .Items(i).Visible = True
                    Else
                        .Items(i).Visible = False
                    End If
                Next
            End With

            ' Panel8 and its title show only for lot items.
            Me.lblLotUriGenTitle.Visible = True
            Me.Panel8.Visible = True
        ElseIf sender Is Me.radLotFl_Normal And radLotFl_Normal.Checked = True Then
            ' ロットなし
            With Me.cboGenkaHou
                For i As Integer = 0 To .Items.Count - 1
                    ' With lots off, the Tag 21 item is hidden and every other item is shown. The
                    ' item whose Tag matches the global default (gunyGENKA_HOU here) is selected.
                    If CInt(.Items(i).Tag) = 21 Then
                        .Items(i).Visible = False
                    Else
                        If CInt(.Items(i).Tag) = gunyGENKA_HOU Then .SelectedIndex = i
                        .Items(i).Visible = True
                    End If
                Next
                ' If no item matched and nothing was selected before, the first item is chosen so
                ' the combo never stays empty.
                If .SelectedIndex = -1 Then .SelectedIndex = 0
            End With
            With Me.cboTanaHou
                For i As Integer = 0 To .Items.Count - 1
                    If CInt(.Items(i).Tag) = 21 Then
                        .Items(i).Visible = False
                    Else
                        ' The same rule applies to cboTanaHou, using gunyTANA_HOU as the default.
                        If CInt(.Items(i).Tag) = gunyTANA_HOU Then .SelectedIndex = i
                        .Items(i).Visible = True
                    End If
                Next
                If .SelectedIndex = -1 Then .SelectedIndex = 0
            End With

            Me.lblLotUriGenTitle.Visible = False
            Me.Panel8.Visible = False
            ' Turning lots off always resets radJurHissuFl to NotNeed. During a record load, the
            ' JUR_HISSU_FL radio is set afterward and replaces this.
            Me.radJurHissuFl_NotNeed.Checked = True
        End If
    End Sub
#End Region

End Class

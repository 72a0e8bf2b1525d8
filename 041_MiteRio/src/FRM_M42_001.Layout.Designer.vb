Partial Public Class FRM_M42_001
    Inherits MiteRio.FRM_COM01_001

    ''' <summary>InitControl が次のコントロールに付けるタブ順</summary>
    Private m_DesignTabIndex As Integer

    ''' <summary>
    ''' 画面の部品を作って並べる。一覧（pnl1：絞込条件 pnlItiranHead と一覧 pnlItiran、一覧の上に重ねて出す
    ''' 入力部品 txtItiran*・cboItiran*）と個別（pnlKobetu：コード欄 Panel2 と項目 pnlKobetuBody）、説明欄 pnlSetumei。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()

        Me.ImeComp = New GrapeCity.Win.Editors.GcIme(Me.components)
        Me.GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(Me.components)
        Me.bgWorkerHyoji = New System.ComponentModel.BackgroundWorker()
        Me.bgWorkerKousin = New System.ComponentModel.BackgroundWorker()
        Me.Ani_ProgressRev1 = New Ani_ProgressRev()
        Me.SpinButton1 = New GrapeCity.Win.Editors.SpinButton()
        Me.SpinButton2 = New GrapeCity.Win.Editors.SpinButton()
        Me.DropDownButton1 = New GrapeCity.Win.Editors.DropDownButton()

        '一覧
        Me.pnlItiranHead = New Panel()
        Me.pnlItiranJoken = New Panel()
        Me.Panel3 = New Panel()
        Me.grpJokenSyosai = New GroupBox()
        Me.Panel1 = New Panel()
        Me.Panel4 = New Panel()
        Me.Panel5 = New Panel()
        Me.pnlItiran = New Panel()
        Me.spdMaster = New FarPoint.Win.Spread.FpSpread()
        Me.spdMaster_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.btnHyoji = New Button()
        Me.btnJokenSyosai = New Button()
        Me.txtJoken = New Ctl_GcColorText(Me.components)
        Me.cboItiranJigyou = New Ctl_GcColorCombo(Me.components)
        Me.radSearchCd = New Ctl_ColorRadio()
        Me.radSearchNm = New Ctl_ColorRadio()
        Me.radSearchKm = New Ctl_ColorRadio()
        Me.lblCurrentName = New Label()
        Me.chkFindSimeTuki = New Ctl_ColorCheck()
        Me.chkFindSimeSyu = New Ctl_ColorCheck()
        Me.chkFindSimeTudo = New Ctl_ColorCheck()
        Me.chkFindTaxProcIkkatu = New Ctl_ColorCheck()
        Me.chkFindTaxProcSoto = New Ctl_ColorCheck()
        Me.chkFindTaxProcUti = New Ctl_ColorCheck()
        Me.chkFindTaxProcNasi = New Ctl_ColorCheck()
        Me.chkFindGakikokuUti = New Ctl_ColorCheck()
        Me.chkFindGakikokuSoto = New Ctl_ColorCheck()
        Me.txtFindSihskCd = New Ctl_GcCdBox(Me.components)
        Me.txtFindSimebi = New Ctl_GcColorText(Me.components)
        Me.txtFindAdr = New Ctl_GcColorText(Me.components)
        Me.txtFindSirskBnrCd1 = New Ctl_GcCdBox(Me.components)
        Me.txtFindSirskBnrCd2 = New Ctl_GcCdBox(Me.components)
        Me.txtFindSirskBnrCd3 = New Ctl_GcCdBox(Me.components)
        Me.txtFindSirskBnrCd4 = New Ctl_GcCdBox(Me.components)
        Me.txtFindSirskBnrCd5 = New Ctl_GcCdBox(Me.components)
        Me.txtFindTikuCd = New Ctl_GcCdBox(Me.components)
        Me.lblItiranHinBnr1 = New Label()
        Me.lblItiranHinBnr2 = New Label()
        Me.lblItiranHinBnr3 = New Label()
        Me.lblItiranHinBnr4 = New Label()
        Me.lblItiranHinBnr5 = New Label()
        Me.txtItiranCd = New Ctl_GcColorText(Me.components)
        Me.txtItiranStr = New Ctl_GcColorText(Me.components)
        Me.txtItiranKm = New Ctl_GcColorText(Me.components)
        Me.txtItiranMstCd = New Ctl_GcCdBox(Me.components)
        Me.txtItiranNum = New Ctl_GcColorNum(Me.components)
        Me.txtItiranDate = New Ctl_GcColorDate(Me.components)
        Me.cboItiranCombo = New Ctl_GcColorCombo(Me.components)
        Me.cboItiranKeisyoNm = New Ctl_GcColorCombo(Me.components)
        Me.txtItiranYayoiHjo = New Ctl_GcColorText(Me.components)
        Me.txtItiranBugyoTorisk = New Ctl_GcColorText(Me.components)
        Me.txtItiranDaijinHjo = New Ctl_GcColorText(Me.components)

        '個別
        Me.pnlKobetu = New Panel()
        Me.Panel2 = New Panel()
        Me.pnlKobetuBody = New Panel()
        Me.Panel6 = New Panel()
        Me.Panel7 = New Panel()
        Me.Panel8 = New Panel()
        Me.Panel9 = New Panel()
        Me.Panel11 = New Panel()
        Me.pnlSime = New Panel()
        Me.pnlGaikoku = New Panel()
        Me.pnlKobetu_Kaikei = New Panel()
        Me.pnlKobetu_Fb = New Panel()
        Me.txtCd = New Ctl_GcCdBox(Me.components)
        Me.lblMode = New Label()
        Me.lblMntYmd = New Label()
        Me.lblInpman = New Label()
        Me.lblCnter = New Label()
        Me.txtNm1 = New Ctl_GcColorText(Me.components)
        Me.txtNm2 = New Ctl_GcColorText(Me.components)
        Me.cboKeisyoNm = New Ctl_GcColorCombo(Me.components)
        Me.txtKeisyoNm = New Ctl_GcColorText(Me.components)
        Me.txtRm = New Ctl_GcColorText(Me.components)
        Me.txtKm = New Ctl_GcColorText(Me.components)
        Me.txtPostNo = New Ctl_GcColorText(Me.components)
        Me.txtAdr1 = New Ctl_GcColorText(Me.components)
        Me.txtAdr2 = New Ctl_GcColorText(Me.components)
        Me.txtAdr3 = New Ctl_GcColorText(Me.components)
        Me.txtAdr4 = New Ctl_GcColorText(Me.components)
        Me.txtTelno = New Ctl_GcColorText(Me.components)
        Me.txtFaxno = New Ctl_GcColorText(Me.components)
        Me.txtMail = New Ctl_GcColorText(Me.components)
        Me.btnMail = New Button()
        Me.txtUrl = New Ctl_GcColorText(Me.components)
        Me.btnUrl = New Button()
        Me.txtBikou = New Ctl_GcColorText(Me.components)
        Me.txtBikou2 = New Ctl_GcColorText(Me.components)
        Me.txtBikou3 = New Ctl_GcColorText(Me.components)
        Me.cboSiyoKbn = New Ctl_GcColorCombo(Me.components)
        Me.lblSirskKbn1 = New Label()
        Me.lblSirskKbn2 = New Label()
        Me.lblSirskKbn3 = New Label()
        Me.lblSirskKbn4 = New Label()
        Me.lblSirskKbn5 = New Label()
        Me.txtSirskKbn1 = New Ctl_GcColorText(Me.components)
        Me.txtSirskKbn2 = New Ctl_GcColorText(Me.components)
        Me.txtSirskKbn3 = New Ctl_GcColorText(Me.components)
        Me.txtSirskKbn4 = New Ctl_GcColorText(Me.components)
        Me.txtSirskKbn5 = New Ctl_GcColorText(Me.components)
        Me.cboJigyou = New Ctl_GcColorCombo(Me.components)
        Me.txtSirskBnrCd1 = New Ctl_GcCdBox(Me.components)
        Me.txtSirskBnrCd2 = New Ctl_GcCdBox(Me.components)
        Me.txtSirskBnrCd3 = New Ctl_GcCdBox(Me.components)
        Me.txtSirskBnrCd4 = New Ctl_GcCdBox(Me.components)
        Me.txtSirskBnrCd5 = New Ctl_GcCdBox(Me.components)
        Me.lblSirskBnrNm1 = New Label()
        Me.lblSirskBnrNm2 = New Label()
        Me.lblSirskBnrNm3 = New Label()
        Me.lblSirskBnrNm4 = New Label()
        Me.lblSirskBnrNm5 = New Label()
        Me.txtEigTntCd = New Ctl_GcCdBox(Me.components)
        Me.lblTanRm = New Label()
        Me.cboSirskSyubetu = New Ctl_GcColorCombo(Me.components)
        Me.txtTikuCd = New Ctl_GcCdBox(Me.components)
        Me.lblTikuRm = New Label()
        Me.chkOyaFl = New Ctl_ColorCheck()
        Me.txtSihskCd = New Ctl_GcCdBox(Me.components)
        Me.lblSihskRm = New Label()
        Me.radSimeTuki = New Ctl_ColorRadio()
        Me.radSimeSyu = New Ctl_ColorRadio()
        Me.radSimeTudo = New Ctl_ColorRadio()
        Me.cboSimeYmd1 = New Ctl_GcColorCombo(Me.components)
        Me.cboSimeYmd2 = New Ctl_GcColorCombo(Me.components)
        Me.cboSimeYmd3 = New Ctl_GcColorCombo(Me.components)
        Me.txtKaisyuCd1 = New Ctl_GcCdBox(Me.components)
        Me.txtKaisyuCd2 = New Ctl_GcCdBox(Me.components)
        Me.txtKaisyuCd3 = New Ctl_GcCdBox(Me.components)
        Me.lblKaisyuTudo = New Label()
        Me.txtKaisyuCdTudo = New Ctl_GcCdBox(Me.components)
        Me.btnYoteiKakunin = New Button()
        Me.lblShaSim = New Label()
        Me.txtSousaiTokskCd = New Ctl_GcCdBox(Me.components)
        Me.lblSousaiTokskRm = New Label()
        Me.cboTaxProcFl = New Ctl_GcColorCombo(Me.components)
        Me.cboTaxHsuFl = New Ctl_GcColorCombo(Me.components)
        Me.cboKngHsuFl = New Ctl_GcColorCombo(Me.components)
        Me.cboTkaSyurui = New Ctl_GcColorCombo(Me.components)
        Me.txtTkaKakeRate = New Ctl_GcColorNum(Me.components)
        Me.txtGotantou = New Ctl_GcColorText(Me.components)
        Me.cboTesuuryoFl = New Ctl_GcColorCombo(Me.components)
        Me.txtTegataSite = New Ctl_GcColorNum(Me.components)
        Me.txtKozaCd = New Ctl_GcCdBox(Me.components)
        Me.lblKozaNm = New Label()
        Me.cboGenkakeFl = New Ctl_GcColorCombo(Me.components)
        Me.cboChuPrnFl = New Ctl_GcColorCombo(Me.components)
        Me.radGaikoku_No = New Ctl_ColorRadio()
        Me.radGaikoku_Yes = New Ctl_ColorRadio()
        Me.txtTukaCd = New Ctl_GcCdBox(Me.components)
        Me.lblYayoiHjo = New Label()
        Me.txtYayoiHjo = New Ctl_GcColorText(Me.components)
        Me.lblBugyoTorisk = New Label()
        Me.txtBugyoTorisk = New Ctl_GcColorText(Me.components)
        Me.lblDaijinHjo = New Label()
        Me.txtDaijinHjo = New Ctl_GcColorText(Me.components)
        Me.lblFbfl = New Label()
        Me.chkFbFl = New Ctl_ColorCheck()
        Me.lblFbBankCd = New Label()
        Me.txtFbBankCd = New Ctl_GcColorText(Me.components)
        Me.lblFbBankNm = New Label()
        Me.txtFbBankNm = New Ctl_GcColorText(Me.components)
        Me.lblFbBankkn = New Label()
        Me.txtFbBankkn = New Ctl_GcColorText(Me.components)
        Me.lblFbSitenCd = New Label()
        Me.txtFbSitenCd = New Ctl_GcColorText(Me.components)
        Me.lblFbSitenNm = New Label()
        Me.txtFbSitenNm = New Ctl_GcColorText(Me.components)
        Me.lblFbSitenKn = New Label()
        Me.txtFbSitenKn = New Ctl_GcColorText(Me.components)
        Me.lblFbKozaNo = New Label()
        Me.txtFbKozaNo = New Ctl_GcColorText(Me.components)
        Me.lblFbKozaSyu = New Label()
        Me.cboFbKozaSyu = New Ctl_GcColorCombo(Me.components)
        Me.lblFbKozaKn = New Label()
        Me.txtFbKozaKn = New Ctl_GcColorText(Me.components)
        Me.cboFbTakoFl = New Ctl_GcColorCombo(Me.components)
        Me.lblFbTesuryoFl = New Label()
        Me.cboFbTesuryoFl = New Ctl_GcColorCombo(Me.components)
        Me.lblFbTesuryo = New Label()
        Me.txtFbTesuryo = New Ctl_GcColorNum(Me.components)
        Me.lblFbFuriHouFl = New Label()
        Me.cboFbFuriHouFl = New Ctl_GcColorCombo(Me.components)

        '説明欄
        Me.pnlSetumei = New Panel()
        Me.lblSetumei = New Label()

        '見出し（Label1～Label80）
        Me.Label1 = New Label() : Me.Label2 = New Label() : Me.Label3 = New Label() : Me.Label4 = New Label()
        Me.Label5 = New Label() : Me.Label6 = New Label() : Me.Label7 = New Label() : Me.Label8 = New Label()
        Me.Label9 = New Label() : Me.Label10 = New Label() : Me.Label11 = New Label() : Me.Label12 = New Label()
        Me.Label13 = New Label() : Me.Label14 = New Label() : Me.Label15 = New Label() : Me.Label17 = New Label()
        Me.Label18 = New Label() : Me.Label19 = New Label() : Me.Label20 = New Label() : Me.Label21 = New Label()
        Me.Label22 = New Label() : Me.Label23 = New Label() : Me.Label24 = New Label() : Me.Label25 = New Label()
        Me.Label26 = New Label() : Me.Label27 = New Label() : Me.Label28 = New Label() : Me.Label29 = New Label()
        Me.Label30 = New Label() : Me.Label31 = New Label() : Me.Label32 = New Label() : Me.Label33 = New Label()
        Me.Label34 = New Label() : Me.Label35 = New Label() : Me.Label36 = New Label() : Me.Label37 = New Label()
        Me.Label38 = New Label() : Me.Label39 = New Label() : Me.Label40 = New Label() : Me.Label41 = New Label()
        Me.Label42 = New Label() : Me.Label43 = New Label() : Me.Label44 = New Label() : Me.Label45 = New Label()
        Me.Label46 = New Label() : Me.Label47 = New Label() : Me.Label48 = New Label() : Me.Label49 = New Label()
        Me.Label50 = New Label() : Me.Label51 = New Label() : Me.Label52 = New Label() : Me.Label59 = New Label()
        Me.Label62 = New Label() : Me.Label63 = New Label() : Me.Label65 = New Label() : Me.Label67 = New Label()
        Me.Label68 = New Label() : Me.Label69 = New Label() : Me.Label70 = New Label() : Me.Label71 = New Label()
        Me.Label72 = New Label() : Me.Label73 = New Label() : Me.Label77 = New Label() : Me.Label80 = New Label()

        CType(Me.spdMaster, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spdMaster_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl1.SuspendLayout()
        Me.pnlKobetu.SuspendLayout()
        Me.SuspendLayout()

        '
        'タイトル・ボタン（基本画面）
        '
        Me.lblFrmTitle.Text = "仕入先登録"
        Me.Ani_ProgressRev1.Name = "Ani_ProgressRev1"
        Me.Ani_ProgressRev1.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.Ani_ProgressRev1.Location = New Point(950, 8)
        Me.Ani_ProgressRev1.Size = New Size(90, 20)
        Me.Ani_ProgressRev1.Visible = False
        Me.pnlTitle.Controls.Add(Me.Ani_ProgressRev1)
        Me.btnF8.Text = "個別表示"
        Me.btnF10.Text = "印刷、出力"

        '
        '一覧：絞込条件（pnlItiranJoken は詳細条件 grpJokenSyosai を開いた高さ。閉じるのは画面の初期処理）
        '
        m_DesignTabIndex = 0
        Me.pnl1.Dock = DockStyle.Fill
        Me.pnl1.Controls.Add(Me.pnlItiran)
        Me.pnl1.Controls.Add(Me.pnlItiranHead)
        Me.pnlItiranHead.Name = "pnlItiranHead"
        Me.pnlItiranHead.Dock = DockStyle.Top
        Me.pnlItiranHead.Height = 218
        Me.pnlItiranHead.TabIndex = 0
        Me.pnlItiranJoken.Name = "pnlItiranJoken"
        Me.pnlItiranJoken.Dock = DockStyle.Top
        Me.pnlItiranJoken.Height = 194
        Me.pnlItiranJoken.TabIndex = 0
        Me.pnlItiranHead.Controls.Add(Me.pnlItiranJoken)
        InitLabel(Me.Label17, Me.pnlItiranJoken, "Label17", "絞込条件", 6, 6, 70)
        InitControl(Me.Panel3, Me.pnlItiranJoken, "Panel3", 80, 4, 206, 25)
        InitControl(Me.radSearchCd, Me.Panel3, "radSearchCd", 2, 2, 70, 21)
        Me.radSearchCd.Text = "コード"
        InitControl(Me.radSearchNm, Me.Panel3, "radSearchNm", 74, 2, 64, 21)
        Me.radSearchNm.Text = "名称"
        InitControl(Me.radSearchKm, Me.Panel3, "radSearchKm", 140, 2, 64, 21)
        Me.radSearchKm.Text = "カナ"
        InitControl(Me.txtJoken, Me.pnlItiranJoken, "txtJoken", 290, 6, 210)
        InitLabel(Me.Label19, Me.pnlItiranJoken, "Label19", "事業所", 506, 6, 60)
        InitControl(Me.cboItiranJigyou, Me.pnlItiranJoken, "cboItiranJigyou", 570, 6, 160)
        Me.cboItiranJigyou.DropDownStyle = ComboBoxStyle.DropDownList
        InitControl(Me.btnHyoji, Me.pnlItiranJoken, "btnHyoji", 740, 4, 90, 26)
        Me.btnHyoji.Text = "表示(F1)"
        InitControl(Me.btnJokenSyosai, Me.pnlItiranJoken, "btnJokenSyosai", 836, 4, 90, 26)
        Me.btnJokenSyosai.Text = "詳細条件"

        InitControl(Me.grpJokenSyosai, Me.pnlItiranJoken, "grpJokenSyosai", 6, 34, 960, 156)
        Me.grpJokenSyosai.Text = "詳細条件"
        InitLabel(Me.Label26, Me.grpJokenSyosai, "Label26", "締切形式", 10, 24, 80)
        InitControl(Me.Panel4, Me.grpJokenSyosai, "Panel4", 94, 22, 240, 25)
        InitCheck(Me.chkFindSimeTuki, Me.Panel4, "chkFindSimeTuki", "月締", 2, 60)
        InitCheck(Me.chkFindSimeSyu, Me.Panel4, "chkFindSimeSyu", "週締", 64, 60)
        InitCheck(Me.chkFindSimeTudo, Me.Panel4, "chkFindSimeTudo", "都度支払", 126, 90)
        InitLabel(Me.Label62, Me.grpJokenSyosai, "Label62", "税処理区分", 344, 24, 80)
        InitControl(Me.Panel5, Me.grpJokenSyosai, "Panel5", 428, 22, 440, 25)
        InitCheck(Me.chkFindTaxProcIkkatu, Me.Panel5, "chkFindTaxProcIkkatu", "支払時外税", 2, 100)
        InitCheck(Me.chkFindTaxProcSoto, Me.Panel5, "chkFindTaxProcSoto", "伝票毎外税", 110, 100)
        InitCheck(Me.chkFindTaxProcUti, Me.Panel5, "chkFindTaxProcUti", "伝票毎内税", 218, 100)
        InitCheck(Me.chkFindTaxProcNasi, Me.Panel5, "chkFindTaxProcNasi", "税計算なし", 326, 100)
        InitLabel(Me.Label63, Me.grpJokenSyosai, "Label63", "国内/海外", 10, 50, 80)
        InitControl(Me.Panel1, Me.grpJokenSyosai, "Panel1", 94, 48, 240, 25)
        InitCheck(Me.chkFindGakikokuUti, Me.Panel1, "chkFindGakikokuUti", "国内", 2, 60)
        InitCheck(Me.chkFindGakikokuSoto, Me.Panel1, "chkFindGakikokuSoto", "海外", 64, 60)
        InitLabel(Me.Label67, Me.grpJokenSyosai, "Label67", "支払先", 344, 50, 80)
        InitCdBox(Me.txtFindSihskCd, Me.grpJokenSyosai, "txtFindSihskCd", 428, 50, 110, Ctl_GcCdBox.CdBoxMstType.Sihsk)
        InitLabel(Me.Label68, Me.grpJokenSyosai, "Label68", "締日", 548, 50, 50)
        InitControl(Me.txtFindSimebi, Me.grpJokenSyosai, "txtFindSimebi", 602, 50, 40)
        Me.txtFindSimebi.Format = "9"
        Me.txtFindSimebi.MaxLength = 2
        Me.txtFindSimebi.ImeMode = ImeMode.Disable
        InitLabel(Me.Label69, Me.grpJokenSyosai, "Label69", "住所", 652, 50, 50)
        InitControl(Me.txtFindAdr, Me.grpJokenSyosai, "txtFindAdr", 706, 50, 240)
        Me.txtFindAdr.ImeMode = ImeMode.Hiragana
        InitLabel(Me.lblItiranHinBnr1, Me.grpJokenSyosai, "lblItiranHinBnr1", "仕入先分類１", 10, 76, 80)
        InitCdBox(Me.txtFindSirskBnrCd1, Me.grpJokenSyosai, "txtFindSirskBnrCd1", 94, 76, 90, Ctl_GcCdBox.CdBoxMstType.SirskBnr1)
        InitLabel(Me.lblItiranHinBnr2, Me.grpJokenSyosai, "lblItiranHinBnr2", "仕入先分類２", 194, 76, 80)
        InitCdBox(Me.txtFindSirskBnrCd2, Me.grpJokenSyosai, "txtFindSirskBnrCd2", 278, 76, 90, Ctl_GcCdBox.CdBoxMstType.SirskBnr2)
        InitLabel(Me.lblItiranHinBnr3, Me.grpJokenSyosai, "lblItiranHinBnr3", "仕入先分類３", 378, 76, 80)
        InitCdBox(Me.txtFindSirskBnrCd3, Me.grpJokenSyosai, "txtFindSirskBnrCd3", 462, 76, 90, Ctl_GcCdBox.CdBoxMstType.SirskBnr3)
        InitLabel(Me.lblItiranHinBnr4, Me.grpJokenSyosai, "lblItiranHinBnr4", "仕入先分類４", 10, 102, 80)
        InitCdBox(Me.txtFindSirskBnrCd4, Me.grpJokenSyosai, "txtFindSirskBnrCd4", 94, 102, 90, Ctl_GcCdBox.CdBoxMstType.SirskBnr4)
        InitLabel(Me.lblItiranHinBnr5, Me.grpJokenSyosai, "lblItiranHinBnr5", "仕入先分類５", 194, 102, 80)
        InitCdBox(Me.txtFindSirskBnrCd5, Me.grpJokenSyosai, "txtFindSirskBnrCd5", 278, 102, 90, Ctl_GcCdBox.CdBoxMstType.SirskBnr5)
        InitLabel(Me.Label70, Me.grpJokenSyosai, "Label70", "地区", 378, 102, 80)
        InitCdBox(Me.txtFindTikuCd, Me.grpJokenSyosai, "txtFindTikuCd", 462, 102, 90, Ctl_GcCdBox.CdBoxMstType.Tiku)
        InitLabel(Me.Label72, Me.grpJokenSyosai, "Label72", "締日：1～27、99＝末日、91～97＝月曜～日曜", 10, 128, 400)
        Me.Label72.BackColor = Color.Transparent

        InitLabel(Me.Label25, Me.pnlItiranHead, "Label25", "選択中", 6, 196, 60)
        Me.Label25.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        InitLabel(Me.lblCurrentName, Me.pnlItiranHead, "lblCurrentName", "", 70, 196, 600)
        Me.lblCurrentName.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.lblCurrentName.BackColor = Color.Transparent
        InitLabel(Me.Label3, Me.pnlItiranHead, "Label3", "コードをダブルクリックすると個別表示します", 680, 196, 290)
        Me.Label3.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.Label3.BackColor = Color.Transparent

        '
        '一覧：スプレッドと重ねて出す入力部品（位置は ShowEditor がセルに合わせる）
        '
        Me.pnlItiran.Name = "pnlItiran"
        Me.pnlItiran.Dock = DockStyle.Fill
        Me.pnlItiran.TabIndex = 1
        Me.spdMaster.Name = "spdMaster"
        Me.spdMaster.Dock = DockStyle.Fill
        Me.spdMaster.BorderStyle = BorderStyle.FixedSingle
        Me.spdMaster.TabIndex = 0
        Me.spdMaster.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdMaster_Sheet1})
        Me.spdMaster_Sheet1.SheetName = "仕入先"
        Me.spdMaster_Sheet1.ColumnCount = 103
        Me.spdMaster_Sheet1.Columns(1).Label = "削除"
        Me.spdMaster_Sheet1.FrozenColumnCount = 4
        Me.spdMaster_Sheet1.Rows.Default.Height = 22.0!
        m_DesignTabIndex = 1
        For Each ed As Control In New Control() {Me.txtItiranCd, Me.txtItiranStr, Me.txtItiranKm, Me.txtItiranMstCd, Me.txtItiranNum,
                                                  Me.txtItiranDate, Me.cboItiranCombo, Me.cboItiranKeisyoNm, Me.txtItiranYayoiHjo,
                                                  Me.txtItiranBugyoTorisk, Me.txtItiranDaijinHjo}
            InitControl(ed, Me.pnlItiran, "", 0, 0, 100)
            ed.Visible = False
        Next
        Me.txtItiranCd.Name = "txtItiranCd"
        Me.txtItiranStr.Name = "txtItiranStr"
        Me.txtItiranKm.Name = "txtItiranKm"
        Me.txtItiranMstCd.Name = "txtItiranMstCd"
        Me.txtItiranNum.Name = "txtItiranNum"
        Me.txtItiranDate.Name = "txtItiranDate"
        Me.cboItiranCombo.Name = "cboItiranCombo"
        Me.cboItiranKeisyoNm.Name = "cboItiranKeisyoNm"
        Me.txtItiranYayoiHjo.Name = "txtItiranYayoiHjo"
        Me.txtItiranBugyoTorisk.Name = "txtItiranBugyoTorisk"
        Me.txtItiranDaijinHjo.Name = "txtItiranDaijinHjo"
        Me.cboItiranCombo.DropDownStyle = ComboBoxStyle.DropDownList
        Me.txtItiranMstCd.orgNeedValidCheck = False
        Me.txtItiranNum.orgDisableArrowKeys = True
        Me.txtItiranBugyoTorisk.Format = "9"
        Me.txtItiranDaijinHjo.Format = "9"
        Me.pnlItiran.Controls.Add(Me.spdMaster)

        '
        '個別：コード欄
        '
        Me.pnlKobetu.Name = "pnlKobetu"
        Me.pnlKobetu.Dock = DockStyle.Fill
        Me.pnlKobetu.Visible = False
        Me.pnlKobetu.Controls.Add(Me.pnlKobetuBody)
        Me.pnlKobetu.Controls.Add(Me.Panel2)
        m_DesignTabIndex = 0
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Dock = DockStyle.Top
        Me.Panel2.Height = 36
        Me.Panel2.TabIndex = 0
        InitLabel(Me.Label1, Me.Panel2, "Label1", "仕入先ｺｰﾄﾞ", 8, 8, 90)
        InitCdBox(Me.txtCd, Me.Panel2, "txtCd", 102, 8, 150, Ctl_GcCdBox.CdBoxMstType.Sirsk)
        Me.txtCd.orgNeedValidCheck = False
        Me.txtCd.MaxLength = 14
        Me.txtCd.Format = "Aa9@"
        Me.txtCd.ImeMode = ImeMode.Disable
        InitLabel(Me.lblMode, Me.Panel2, "lblMode", "新規", 262, 8, 50)
        Me.lblMode.TextAlign = ContentAlignment.MiddleCenter
        InitLabel(Me.Label2, Me.Panel2, "Label2", "更新日時", 520, 8, 70)
        InitValueLabel(Me.lblMntYmd, Me.Panel2, "lblMntYmd", 594, 8, 150)
        InitLabel(Me.Label18, Me.Panel2, "Label18", "入力担当", 754, 8, 70)
        InitValueLabel(Me.lblInpman, Me.Panel2, "lblInpman", 828, 8, 60)
        InitLabel(Me.Label24, Me.Panel2, "Label24", "更新回数", 898, 8, 70)
        InitValueLabel(Me.lblCnter, Me.Panel2, "lblCnter", 972, 8, 50)
        Me.lblCnter.TextAlign = ContentAlignment.MiddleRight

        '
        '個別：項目（基本 Panel6、区分・分類 Panel7、支払先・締切 Panel8、取引条件 Panel9、帳簿ソフト、FB）
        '
        Me.pnlKobetuBody.Name = "pnlKobetuBody"
        Me.pnlKobetuBody.Dock = DockStyle.Fill
        Me.pnlKobetuBody.AutoScroll = True
        Me.pnlKobetuBody.TabIndex = 1
        m_DesignTabIndex = 0
        InitPanel(Me.Panel6, Me.pnlKobetuBody, "Panel6", 4, 4, 340, 430)
        InitLabel(Me.Label4, Me.Panel6, "Label4", "名称１", 4, 4)
        InitControl(Me.txtNm1, Me.Panel6, "txtNm1", 98, 4, 236)
        Me.txtNm1.ImeMode = ImeMode.Hiragana
        InitLabel(Me.Label5, Me.Panel6, "Label5", "名称２", 4, 30)
        InitControl(Me.txtNm2, Me.Panel6, "txtNm2", 98, 30, 236)
        Me.txtNm2.ImeMode = ImeMode.Hiragana
        InitLabel(Me.Label6, Me.Panel6, "Label6", "敬称", 4, 56)
        InitControl(Me.cboKeisyoNm, Me.Panel6, "cboKeisyoNm", 98, 56, 90)
        Me.cboKeisyoNm.ImeMode = ImeMode.Hiragana
        InitControl(Me.txtKeisyoNm, Me.Panel6, "txtKeisyoNm", 196, 56, 60)
        Me.txtKeisyoNm.Visible = False
        InitLabel(Me.Label7, Me.Panel6, "Label7", "略名", 4, 82)
        InitControl(Me.txtRm, Me.Panel6, "txtRm", 98, 82, 170)
        Me.txtRm.ImeMode = ImeMode.Hiragana
        InitLabel(Me.Label8, Me.Panel6, "Label8", "カナ", 4, 108)
        InitControl(Me.txtKm, Me.Panel6, "txtKm", 98, 108, 236)
        Me.txtKm.ImeMode = ImeMode.Katakana
        InitLabel(Me.Label9, Me.Panel6, "Label9", "郵便番号", 4, 134)
        InitControl(Me.txtPostNo, Me.Panel6, "txtPostNo", 98, 134, 90)
        Me.txtPostNo.Format = "9@"
        Me.txtPostNo.ImeMode = ImeMode.Disable
        InitLabel(Me.Label10, Me.Panel6, "Label10", "住所１", 4, 160)
        InitControl(Me.txtAdr1, Me.Panel6, "txtAdr1", 98, 160, 236)
        Me.txtAdr1.ImeMode = ImeMode.Hiragana
        InitLabel(Me.Label11, Me.Panel6, "Label11", "住所２", 4, 186)
        InitControl(Me.txtAdr2, Me.Panel6, "txtAdr2", 98, 186, 236)
        Me.txtAdr2.ImeMode = ImeMode.Hiragana
        InitControl(Me.txtAdr3, Me.Panel6, "txtAdr3", 98, 186, 236)
        Me.txtAdr3.Visible = False
        InitControl(Me.txtAdr4, Me.Panel6, "txtAdr4", 98, 186, 236)
        Me.txtAdr4.Visible = False
        InitLabel(Me.Label12, Me.Panel6, "Label12", "電話番号", 4, 212)
        InitControl(Me.txtTelno, Me.Panel6, "txtTelno", 98, 212, 150)
        Me.txtTelno.Format = "9@"
        Me.txtTelno.ImeMode = ImeMode.Disable
        InitLabel(Me.Label13, Me.Panel6, "Label13", "FAX", 4, 238)
        InitControl(Me.txtFaxno, Me.Panel6, "txtFaxno", 98, 238, 150)
        Me.txtFaxno.Format = "9@"
        Me.txtFaxno.ImeMode = ImeMode.Disable
        InitLabel(Me.Label14, Me.Panel6, "Label14", "メール", 4, 264)
        InitControl(Me.txtMail, Me.Panel6, "txtMail", 98, 264, 186)
        Me.txtMail.Format = "Aa9@"
        Me.txtMail.ImeMode = ImeMode.Disable
        InitControl(Me.btnMail, Me.Panel6, "btnMail", 288, 263, 46, 23)
        Me.btnMail.Text = "送信"
        InitLabel(Me.Label15, Me.Panel6, "Label15", "URL", 4, 290)
        InitControl(Me.txtUrl, Me.Panel6, "txtUrl", 98, 290, 186)
        Me.txtUrl.Format = "Aa9@"
        Me.txtUrl.ImeMode = ImeMode.Disable
        InitControl(Me.btnUrl, Me.Panel6, "btnUrl", 288, 289, 46, 23)
        Me.btnUrl.Text = "開く"
        InitLabel(Me.Label20, Me.Panel6, "Label20", "備考", 4, 316)
        InitControl(Me.txtBikou, Me.Panel6, "txtBikou", 98, 316, 236)
        Me.txtBikou.ImeMode = ImeMode.Hiragana
        InitLabel(Me.Label21, Me.Panel6, "Label21", "備考２", 4, 342)
        InitControl(Me.txtBikou2, Me.Panel6, "txtBikou2", 98, 342, 236)
        Me.txtBikou2.ImeMode = ImeMode.Hiragana
        InitLabel(Me.Label22, Me.Panel6, "Label22", "備考３", 4, 368)
        InitControl(Me.txtBikou3, Me.Panel6, "txtBikou3", 98, 368, 236)
        Me.txtBikou3.ImeMode = ImeMode.Hiragana
        InitLabel(Me.Label23, Me.Panel6, "Label23", "使用区分", 4, 394)
        InitControl(Me.cboSiyoKbn, Me.Panel6, "cboSiyoKbn", 98, 394, 120)
        Me.cboSiyoKbn.DropDownStyle = ComboBoxStyle.DropDownList

        InitPanel(Me.Panel7, Me.pnlKobetuBody, "Panel7", 348, 4, 340, 370)
        Dim kbnLbls() As Label = {Me.lblSirskKbn1, Me.lblSirskKbn2, Me.lblSirskKbn3, Me.lblSirskKbn4, Me.lblSirskKbn5}
        Dim kbnTxts() As Ctl_GcColorText = {Me.txtSirskKbn1, Me.txtSirskKbn2, Me.txtSirskKbn3, Me.txtSirskKbn4, Me.txtSirskKbn5}
        For ii As Integer = 0 To 4
            InitLabel(kbnLbls(ii), Me.Panel7, "lblSirskKbn" & CStr(ii + 1), "仕入先区分" & CStr(ii + 1), 4, 4 + 26 * ii)
            InitControl(kbnTxts(ii), Me.Panel7, "txtSirskKbn" & CStr(ii + 1), 98, 4 + 26 * ii, 30)
            kbnTxts(ii).MaxLength = 1
            kbnTxts(ii).Format = "H"
            kbnTxts(ii).ImeMode = ImeMode.Disable
        Next
        InitLabel(Me.Label27, Me.Panel7, "Label27", "事業所", 4, 134)
        InitControl(Me.cboJigyou, Me.Panel7, "cboJigyou", 98, 134, 160)
        Me.cboJigyou.DropDownStyle = ComboBoxStyle.DropDownList
        Dim bnrHdr() As Label = {Me.Label28, Me.Label29, Me.Label30, Me.Label31, Me.Label33}
        Dim bnrHdrNm() As String = {"Label28", "Label29", "Label30", "Label31", "Label33"}
        Dim bnrCds() As Ctl_GcCdBox = {Me.txtSirskBnrCd1, Me.txtSirskBnrCd2, Me.txtSirskBnrCd3, Me.txtSirskBnrCd4, Me.txtSirskBnrCd5}
        Dim bnrNms() As Label = {Me.lblSirskBnrNm1, Me.lblSirskBnrNm2, Me.lblSirskBnrNm3, Me.lblSirskBnrNm4, Me.lblSirskBnrNm5}
        For ii As Integer = 0 To 4
            InitLabel(bnrHdr(ii), Me.Panel7, bnrHdrNm(ii), "仕入先分類" & StrConv(CStr(ii + 1), VbStrConv.Wide), 4, 160 + 26 * ii)
            InitCdBox(bnrCds(ii), Me.Panel7, "txtSirskBnrCd" & CStr(ii + 1), 98, 160 + 26 * ii, 80, Ctl_GcCdBox.CdBoxMstType.SirskBnr1 + ii)
            InitValueLabel(bnrNms(ii), Me.Panel7, "lblSirskBnrNm" & CStr(ii + 1), 182, 160 + 26 * ii, 152)
            bnrCds(ii).orgLabelRm = bnrNms(ii)
        Next
        InitLabel(Me.Label34, Me.Panel7, "Label34", "営業担当", 4, 290)
        InitCdBox(Me.txtEigTntCd, Me.Panel7, "txtEigTntCd", 98, 290, 80, Ctl_GcCdBox.CdBoxMstType.Tanto)
        InitValueLabel(Me.lblTanRm, Me.Panel7, "lblTanRm", 182, 290, 152)
        Me.txtEigTntCd.orgLabelRm = Me.lblTanRm
        InitLabel(Me.Label35, Me.Panel7, "Label35", "仕入先種別", 4, 316)
        InitControl(Me.cboSirskSyubetu, Me.Panel7, "cboSirskSyubetu", 98, 316, 130)
        Me.cboSirskSyubetu.DropDownStyle = ComboBoxStyle.DropDownList
        InitLabel(Me.Label36, Me.Panel7, "Label36", "地区", 4, 342)
        InitCdBox(Me.txtTikuCd, Me.Panel7, "txtTikuCd", 98, 342, 80, Ctl_GcCdBox.CdBoxMstType.Tiku)
        InitValueLabel(Me.lblTikuRm, Me.Panel7, "lblTikuRm", 182, 342, 152)
        Me.txtTikuCd.orgLabelRm = Me.lblTikuRm

        InitPanel(Me.Panel8, Me.pnlKobetuBody, "Panel8", 692, 4, 340, 290)
        InitCheck(Me.chkOyaFl, Me.Panel8, "chkOyaFl", "支払先として使用", 4, 180)
        Me.chkOyaFl.Top = 4
        InitLabel(Me.Label37, Me.Panel8, "Label37", "支払先", 4, 30)
        InitCdBox(Me.txtSihskCd, Me.Panel8, "txtSihskCd", 98, 30, 100, Ctl_GcCdBox.CdBoxMstType.Sihsk)
        InitValueLabel(Me.lblSihskRm, Me.Panel8, "lblSihskRm", 202, 30, 132)
        Me.txtSihskCd.orgLabelRm = Me.lblSihskRm
        InitLabel(Me.Label38, Me.Panel8, "Label38", "締切形式", 4, 56)
        InitControl(Me.pnlSime, Me.Panel8, "pnlSime", 98, 54, 236, 25)
        InitControl(Me.radSimeTuki, Me.pnlSime, "radSimeTuki", 4, 2, 60, 21)
        Me.radSimeTuki.Text = "月締"
        InitControl(Me.radSimeSyu, Me.pnlSime, "radSimeSyu", 70, 2, 60, 21)
        Me.radSimeSyu.Text = "週締"
        InitControl(Me.radSimeTudo, Me.pnlSime, "radSimeTudo", 136, 2, 90, 21)
        Me.radSimeTudo.Text = "都度支払"
        InitLabel(Me.Label46, Me.Panel8, "Label46", "締日", 98, 82, 70)
        InitLabel(Me.Label47, Me.Panel8, "Label47", "決済方法", 172, 82, 100)
        Dim simeHdr() As Label = {Me.Label39, Me.Label40, Me.Label41}
        Dim simeCbo() As Ctl_GcColorCombo = {Me.cboSimeYmd1, Me.cboSimeYmd2, Me.cboSimeYmd3}
        Dim kaisyu() As Ctl_GcCdBox = {Me.txtKaisyuCd1, Me.txtKaisyuCd2, Me.txtKaisyuCd3}
        For ii As Integer = 0 To 2
            InitLabel(simeHdr(ii), Me.Panel8, "Label" & CStr(39 + ii), "締日" & StrConv(CStr(ii + 1), VbStrConv.Wide), 4, 108 + 26 * ii)
            InitControl(simeCbo(ii), Me.Panel8, "cboSimeYmd" & CStr(ii + 1), 98, 108 + 26 * ii, 70)
            simeCbo(ii).DropDownStyle = ComboBoxStyle.DropDownList
            InitCdBox(kaisyu(ii), Me.Panel8, "txtKaisyuCd" & CStr(ii + 1), 172, 108 + 26 * ii, 100, Ctl_GcCdBox.CdBoxMstType.Kaisyu)
        Next
        InitLabel(Me.lblKaisyuTudo, Me.Panel8, "lblKaisyuTudo", "決済方法", 4, 186)
        InitCdBox(Me.txtKaisyuCdTudo, Me.Panel8, "txtKaisyuCdTudo", 98, 186, 100, Ctl_GcCdBox.CdBoxMstType.Kaisyu)
        InitControl(Me.btnYoteiKakunin, Me.Panel8, "btnYoteiKakunin", 234, 184, 100, 25)
        Me.btnYoteiKakunin.Text = "予定確認"
        InitValueLabel(Me.lblShaSim, Me.Panel8, "lblShaSim", 98, 212, 236)
        InitLabel(Me.Label80, Me.Panel8, "Label80", "相殺得意先", 4, 238)
        InitCdBox(Me.txtSousaiTokskCd, Me.Panel8, "txtSousaiTokskCd", 98, 238, 100, Ctl_GcCdBox.CdBoxMstType.Toksk)
        InitValueLabel(Me.lblSousaiTokskRm, Me.Panel8, "lblSousaiTokskRm", 202, 238, 132)
        Me.txtSousaiTokskCd.orgLabelRm = Me.lblSousaiTokskRm

        InitPanel(Me.Panel9, Me.pnlKobetuBody, "Panel9", 348, 378, 340, 246)
        InitLabel(Me.Label42, Me.Panel9, "Label42", "税処理区分", 4, 4)
        InitControl(Me.cboTaxProcFl, Me.Panel9, "cboTaxProcFl", 98, 4, 150)
        Me.cboTaxProcFl.DropDownStyle = ComboBoxStyle.DropDownList
        InitLabel(Me.Label43, Me.Panel9, "Label43", "税端数区分", 4, 30)
        InitControl(Me.cboTaxHsuFl, Me.Panel9, "cboTaxHsuFl", 98, 30, 110)
        Me.cboTaxHsuFl.DropDownStyle = ComboBoxStyle.DropDownList
        InitLabel(Me.Label45, Me.Panel9, "Label45", "金額端数区分", 4, 56)
        InitControl(Me.cboKngHsuFl, Me.Panel9, "cboKngHsuFl", 98, 56, 110)
        Me.cboKngHsuFl.DropDownStyle = ComboBoxStyle.DropDownList
        InitLabel(Me.Label49, Me.Panel9, "Label49", "単価種類", 4, 82)
        InitControl(Me.cboTkaSyurui, Me.Panel9, "cboTkaSyurui", 98, 82, 150)
        Me.cboTkaSyurui.DropDownStyle = ComboBoxStyle.DropDownList
        InitLabel(Me.Label50, Me.Panel9, "Label50", "単価掛率", 4, 108)
        InitNum(Me.txtTkaKakeRate, Me.Panel9, "txtTkaKakeRate", 98, 108, 70, 3, 1D, 999D)
        Me.txtTkaKakeRate.SideButtons.Add(Me.SpinButton2)
        InitLabel(Me.Label51, Me.Panel9, "Label51", "%", 172, 108, 20)
        Me.Label51.BackColor = Color.Transparent
        InitLabel(Me.Label59, Me.Panel9, "Label59", "ご担当者", 4, 134)
        InitControl(Me.txtGotantou, Me.Panel9, "txtGotantou", 98, 134, 236)
        Me.txtGotantou.ImeMode = ImeMode.Hiragana
        InitLabel(Me.Label71, Me.Panel9, "Label71", "手数料負担", 4, 160)
        InitControl(Me.cboTesuuryoFl, Me.Panel9, "cboTesuuryoFl", 98, 160, 90)
        Me.cboTesuuryoFl.DropDownStyle = ComboBoxStyle.DropDownList
        InitLabel(Me.Label73, Me.Panel9, "Label73", "手形サイト", 4, 186)
        InitNum(Me.txtTegataSite, Me.Panel9, "txtTegataSite", 98, 186, 70, 3, 0D, 999D)
        Me.txtTegataSite.SideButtons.Add(Me.SpinButton1)
        InitLabel(Me.Label77, Me.Panel9, "Label77", "日", 172, 186, 20)
        Me.Label77.BackColor = Color.Transparent
        InitLabel(Me.Label32, Me.Panel9, "Label32", "取引口座", 4, 212)
        InitCdBox(Me.txtKozaCd, Me.Panel9, "txtKozaCd", 98, 212, 80, Ctl_GcCdBox.CdBoxMstType.Koza)
        InitValueLabel(Me.lblKozaNm, Me.Panel9, "lblKozaNm", 182, 212, 152)
        Me.txtKozaCd.orgLabelNm1 = Me.lblKozaNm

        '帳簿ソフトの補助コード（使う帳簿ソフトのものだけを出すのは画面の初期処理）
        InitPanel(Me.pnlKobetu_Kaikei, Me.pnlKobetuBody, "pnlKobetu_Kaikei", 4, 438, 340, 86)
        InitLabel(Me.lblYayoiHjo, Me.pnlKobetu_Kaikei, "lblYayoiHjo", "弥生補助", 4, 4)
        InitControl(Me.txtYayoiHjo, Me.pnlKobetu_Kaikei, "txtYayoiHjo", 98, 4, 236)
        Me.txtYayoiHjo.ImeMode = ImeMode.Hiragana
        InitLabel(Me.lblBugyoTorisk, Me.pnlKobetu_Kaikei, "lblBugyoTorisk", "奉行取引先", 4, 30)
        InitControl(Me.txtBugyoTorisk, Me.pnlKobetu_Kaikei, "txtBugyoTorisk", 98, 30, 120)
        Me.txtBugyoTorisk.Format = "9"
        Me.txtBugyoTorisk.ImeMode = ImeMode.Disable
        InitLabel(Me.lblDaijinHjo, Me.pnlKobetu_Kaikei, "lblDaijinHjo", "大蔵大臣補助", 4, 56)
        InitControl(Me.txtDaijinHjo, Me.pnlKobetu_Kaikei, "txtDaijinHjo", 98, 56, 60)
        Me.txtDaijinHjo.Format = "9"
        Me.txtDaijinHjo.ImeMode = ImeMode.Disable

        '登録しない項目（現掛区分・注文書印刷・国内/海外と通貨）は出さない
        InitPanel(Me.Panel11, Me.pnlKobetuBody, "Panel11", 4, 528, 340, 86)
        Me.Panel11.Visible = False
        InitLabel(Me.Label44, Me.Panel11, "Label44", "現掛区分", 4, 4)
        InitControl(Me.cboGenkakeFl, Me.Panel11, "cboGenkakeFl", 98, 4, 110)
        InitLabel(Me.Label65, Me.Panel11, "Label65", "注文書印刷", 4, 30)
        InitControl(Me.cboChuPrnFl, Me.Panel11, "cboChuPrnFl", 98, 30, 110)
        InitControl(Me.pnlGaikoku, Me.Panel11, "pnlGaikoku", 4, 56, 330, 25)
        InitControl(Me.radGaikoku_No, Me.pnlGaikoku, "radGaikoku_No", 0, 2, 60, 21)
        Me.radGaikoku_No.Text = "国内"
        InitControl(Me.radGaikoku_Yes, Me.pnlGaikoku, "radGaikoku_Yes", 64, 2, 60, 21)
        Me.radGaikoku_Yes.Text = "海外"
        InitLabel(Me.Label52, Me.pnlGaikoku, "Label52", "通貨", 130, 2, 50)
        InitCdBox(Me.txtTukaCd, Me.pnlGaikoku, "txtTukaCd", 184, 2, 60, Ctl_GcCdBox.CdBoxMstType.Sirsk)
        Me.txtTukaCd.orgNeedValidCheck = False
        Me.txtTukaCd.orgNeedKeyDownSansyo = False

        'FB（総合振込）
        InitPanel(Me.pnlKobetu_Fb, Me.pnlKobetuBody, "pnlKobetu_Fb", 692, 298, 340, 368)
        InitLabel(Me.lblFbfl, Me.pnlKobetu_Fb, "lblFbfl", "FB作成区分", 4, 4, 120)
        InitCheck(Me.chkFbFl, Me.pnlKobetu_Fb, "chkFbFl", "FBデータを作成する", 128, 180)
        Me.chkFbFl.Top = 4
        InitLabel(Me.lblFbBankCd, Me.pnlKobetu_Fb, "lblFbBankCd", "FB取引銀行番号", 4, 30, 120)
        InitControl(Me.txtFbBankCd, Me.pnlKobetu_Fb, "txtFbBankCd", 128, 30, 50)
        InitLabel(Me.lblFbBankNm, Me.pnlKobetu_Fb, "lblFbBankNm", "FB銀行名", 4, 56, 120)
        InitControl(Me.txtFbBankNm, Me.pnlKobetu_Fb, "txtFbBankNm", 128, 56, 206)
        InitLabel(Me.lblFbBankkn, Me.pnlKobetu_Fb, "lblFbBankkn", "FB銀行カナ", 4, 82, 120)
        InitControl(Me.txtFbBankkn, Me.pnlKobetu_Fb, "txtFbBankkn", 128, 82, 206)
        InitLabel(Me.lblFbSitenCd, Me.pnlKobetu_Fb, "lblFbSitenCd", "FB銀行支店番号", 4, 108, 120)
        InitControl(Me.txtFbSitenCd, Me.pnlKobetu_Fb, "txtFbSitenCd", 128, 108, 40)
        InitLabel(Me.lblFbSitenNm, Me.pnlKobetu_Fb, "lblFbSitenNm", "FB銀行支店名", 4, 134, 120)
        InitControl(Me.txtFbSitenNm, Me.pnlKobetu_Fb, "txtFbSitenNm", 128, 134, 206)
        InitLabel(Me.lblFbSitenKn, Me.pnlKobetu_Fb, "lblFbSitenKn", "FB銀行支店カナ", 4, 160, 120)
        InitControl(Me.txtFbSitenKn, Me.pnlKobetu_Fb, "txtFbSitenKn", 128, 160, 206)
        InitLabel(Me.lblFbKozaNo, Me.pnlKobetu_Fb, "lblFbKozaNo", "FB口座番号", 4, 186, 120)
        InitControl(Me.txtFbKozaNo, Me.pnlKobetu_Fb, "txtFbKozaNo", 128, 186, 80)
        InitLabel(Me.lblFbKozaSyu, Me.pnlKobetu_Fb, "lblFbKozaSyu", "FB口座種別", 4, 212, 120)
        InitControl(Me.cboFbKozaSyu, Me.pnlKobetu_Fb, "cboFbKozaSyu", 128, 212, 80)
        InitLabel(Me.lblFbKozaKn, Me.pnlKobetu_Fb, "lblFbKozaKn", "FB口座名義カナ", 4, 238, 120)
        InitControl(Me.txtFbKozaKn, Me.pnlKobetu_Fb, "txtFbKozaKn", 128, 238, 206)
        InitLabel(Me.Label48, Me.pnlKobetu_Fb, "Label48", "自社口座との関係", 4, 264, 120)
        InitControl(Me.cboFbTakoFl, Me.pnlKobetu_Fb, "cboFbTakoFl", 128, 264, 100)
        InitLabel(Me.lblFbTesuryoFl, Me.pnlKobetu_Fb, "lblFbTesuryoFl", "FB手数料計算区分", 4, 290, 120)
        InitControl(Me.cboFbTesuryoFl, Me.pnlKobetu_Fb, "cboFbTesuryoFl", 128, 290, 80)
        InitLabel(Me.lblFbTesuryo, Me.pnlKobetu_Fb, "lblFbTesuryo", "FB手数料", 4, 316, 120)
        InitNum(Me.txtFbTesuryo, Me.pnlKobetu_Fb, "txtFbTesuryo", 128, 316, 80, 5, 0D, 99999D)
        Me.txtFbTesuryo.SideButtons.Add(Me.DropDownButton1)
        InitLabel(Me.lblFbFuriHouFl, Me.pnlKobetu_Fb, "lblFbFuriHouFl", "FB振込方法", 4, 342, 120)
        InitControl(Me.cboFbFuriHouFl, Me.pnlKobetu_Fb, "cboFbFuriHouFl", 128, 342, 80)
        ' InitContainer は子の順に欄を初期化する。手数料負担区分（Panel9）の変更処理が FB 手数料計算区分を読むので、FB を先にする
        Me.pnlKobetuBody.Controls.SetChildIndex(Me.pnlKobetu_Fb, 0)
        For Each cbo As Ctl_GcColorCombo In New Ctl_GcColorCombo() {Me.cboFbKozaSyu, Me.cboFbTakoFl, Me.cboFbTesuryoFl, Me.cboFbFuriHouFl}
            cbo.DropDownStyle = ComboBoxStyle.DropDownList
        Next
        For Each txt As Ctl_GcColorText In New Ctl_GcColorText() {Me.txtFbBankCd, Me.txtFbSitenCd, Me.txtFbKozaNo}
            txt.Format = "9"
            txt.ImeMode = ImeMode.Disable
        Next
        For Each txt As Ctl_GcColorText In New Ctl_GcColorText() {Me.txtFbBankkn, Me.txtFbSitenKn, Me.txtFbKozaKn}
            txt.Format = "AK9@"
            txt.ImeMode = ImeMode.KatakanaHalf
        Next

        '
        '説明欄
        '
        Me.pnlSetumei.Name = "pnlSetumei"
        Me.pnlSetumei.Dock = DockStyle.Bottom
        Me.pnlSetumei.Height = 26
        Me.pnlSetumei.BorderStyle = BorderStyle.FixedSingle
        Me.pnlSetumei.Controls.Add(Me.lblSetumei)
        Me.lblSetumei.Name = "lblSetumei"
        Me.lblSetumei.TextAlign = ContentAlignment.MiddleLeft
        Me.lblSetumei.ForeColor = Color.Navy

        '
        'FRM_M42_001
        '
        Me.AutoScaleMode = AutoScaleMode.None
        Me.ClientSize = New Size(1060, 840)
        Me.Controls.Add(Me.pnlKobetu)
        Me.Controls.Add(Me.pnlSetumei)
        Me.KeyPreview = True
        Me.Name = "FRM_M42_001"
        Me.Text = "仕入先登録"
        CType(Me.spdMaster_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spdMaster, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlKobetu.ResumeLayout(False)
        Me.pnl1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>コントロールの名前・位置・大きさ・タブ順を決めて PI_Parent に入れる</summary>
    Private Sub InitControl(ByVal PI_Ctl As Control, ByVal PI_Parent As Control, ByVal PI_Name As String,
                            ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer, Optional ByVal PI_H As Integer = 21)
        PI_Ctl.Name = PI_Name
        PI_Ctl.Location = New Point(PI_X, PI_Y)
        PI_Ctl.Size = New Size(PI_W, PI_H)
        PI_Ctl.TabIndex = m_DesignTabIndex
        m_DesignTabIndex += 1
        PI_Parent.Controls.Add(PI_Ctl)
    End Sub

    ''' <summary>項目名の見出し</summary>
    Private Sub InitLabel(ByVal PI_Lbl As Label, ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_Text As String,
                          ByVal PI_X As Integer, ByVal PI_Y As Integer, Optional ByVal PI_W As Integer = 90)
        InitControl(PI_Lbl, PI_Parent, PI_Name, PI_X, PI_Y, PI_W)
        PI_Lbl.Text = PI_Text
        PI_Lbl.TextAlign = ContentAlignment.MiddleLeft
        PI_Lbl.BackColor = Color.FromArgb(214, 226, 242)
    End Sub

    ''' <summary>読み込んだ値（名称・日時など）を出すラベル</summary>
    Private Sub InitValueLabel(ByVal PI_Lbl As Label, ByVal PI_Parent As Control, ByVal PI_Name As String,
                               ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer)
        InitControl(PI_Lbl, PI_Parent, PI_Name, PI_X, PI_Y, PI_W)
        PI_Lbl.TextAlign = ContentAlignment.MiddleLeft
        PI_Lbl.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub InitCheck(ByVal PI_Chk As Ctl_ColorCheck, ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_Text As String,
                          ByVal PI_X As Integer, ByVal PI_W As Integer)
        InitControl(PI_Chk, PI_Parent, PI_Name, PI_X, 2, PI_W)
        PI_Chk.Text = PI_Text
    End Sub

    ''' <summary>マスタのコード欄（PI_Mst のマスタで調べ、F4 で参照画面を開く）</summary>
    Private Sub InitCdBox(ByVal PI_Box As Ctl_GcCdBox, ByVal PI_Parent As Control, ByVal PI_Name As String,
                          ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer, ByVal PI_Mst As Ctl_GcCdBox.CdBoxMstType)
        InitControl(PI_Box, PI_Parent, PI_Name, PI_X, PI_Y, PI_W)
        PI_Box.orgTargetMaster = PI_Mst
        PI_Box.ImeMode = ImeMode.Disable
    End Sub

    ''' <summary>整数 PI_Keta 桁、PI_Min～PI_Max の数値欄（範囲外は入る前の値に戻す）</summary>
    Private Sub InitNum(ByVal PI_Num As Ctl_GcColorNum, ByVal PI_Parent As Control, ByVal PI_Name As String,
                        ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer,
                        ByVal PI_Keta As Integer, ByVal PI_Min As Decimal, ByVal PI_Max As Decimal)
        InitControl(PI_Num, PI_Parent, PI_Name, PI_X, PI_Y, PI_W)
        PI_Num.SetInputFields(PI_Keta, 0, "")
        PI_Num.orgMinValue = PI_Min
        PI_Num.orgMaxValue = PI_Max
        PI_Num.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Restore
    End Sub

    ''' <summary>項目をまとめる枠</summary>
    Private Sub InitPanel(ByVal PI_Pnl As Panel, ByVal PI_Parent As Control, ByVal PI_Name As String,
                          ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer, ByVal PI_H As Integer)
        InitControl(PI_Pnl, PI_Parent, PI_Name, PI_X, PI_Y, PI_W, PI_H)
        PI_Pnl.BorderStyle = BorderStyle.FixedSingle
    End Sub

End Class

Imports GrapeCity.Win.Editors

Partial Class FRM_M52_001
    Inherits MiteRio.FRM_COM01_001

    ' 行の高さ（項目名と入力欄を一行ずつ並べる）
    Private Const ROW_H As Integer = 24

    ''' <summary>
    ''' 画面のコントロールを作って並べる。
    ''' 一覧（pnl1）：条件（pnlItiranHead）と一覧（pnlItiran：spdMaster と、セルに重ねる入力欄）。
    ''' 個別（pnlKobetu）：コード（Panel2）と項目（pnlKobetuBody の pnlKobetu1～8）。
    ''' 説明（pnlSetumei）は画面の下、ファンクションキーの上。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()

        CreateControls()

        Me.SuspendLayout()

        '----------------------------------------------------------------- 画面
        Me.lblFrmTitle.Text = "商品登録"
        Me.btnF7.Text = ""
        Me.btnF10.Text = "印刷、出力"
        Place(Me.pnlTitle, Me.Ani_ProgressRev1, "Ani_ProgressRev1", 160, 10, 80, 16)
        Me.Ani_ProgressRev1.Visible = False

        '説明
        Me.pnlSetumei.Name = "pnlSetumei"
        Me.pnlSetumei.Dock = DockStyle.Bottom
        Me.pnlSetumei.Height = 26
        Me.pnlSetumei.BorderStyle = BorderStyle.FixedSingle
        Me.lblSetumei.Name = "lblSetumei"
        Me.lblSetumei.Dock = DockStyle.Fill
        Me.lblSetumei.TextAlign = ContentAlignment.MiddleLeft
        Me.lblSetumei.ForeColor = Color.Navy
        Me.pnlSetumei.Controls.Add(Me.lblSetumei)

        LayoutItiran()
        LayoutKobetu()

        Me.Controls.Add(Me.pnlKobetu)
        Me.Controls.Add(Me.pnlSetumei)

        Me.Name = "FRM_M52_001"
        Me.Text = "商品登録"
        Me.ClientSize = New Size(1180, 770)
        Me.KeyPreview = True
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>宣言されたコントロールとコンポーネントを作る</summary>
    Private Sub CreateControls()
        Me.ImeComp = New GcIme(Me.components)
        Me.GcShortcut1 = New GcShortcut(Me.components)
        Me.bgWorkerHyoji = New System.ComponentModel.BackgroundWorker()
        Me.bgWorkerKousin = New System.ComponentModel.BackgroundWorker()
        Me.Ani_ProgressRev1 = New Ani_ProgressRev()

        Me.pnlSetumei = New Panel() : Me.lblSetumei = New Label()
        Me.pnlItiran = New Panel() : Me.pnlItiranHead = New Panel() : Me.pnlItiranJoken = New Panel()
        Me.pnlKobetu = New Panel() : Me.pnlKobetuBody = New Panel()
        Me.pnlKobetu1 = New Panel() : Me.pnlKobetu2 = New Panel() : Me.pnlKobetu3 = New Panel()
        Me.pnlKobetu4_Kamoku = New Panel() : Me.pnlKobetu5 = New Panel() : Me.pnlKobetu6 = New Panel()
        Me.pnlKobetu7 = New Panel() : Me.pnlKobetu8 = New Panel()
        Me.Panel1 = New Panel() : Me.Panel2 = New Panel() : Me.Panel3 = New Panel()
        Me.Panel4 = New Panel() : Me.Panel5 = New Panel() : Me.Panel6 = New Panel()
        Me.Panel7 = New Panel() : Me.Panel8 = New Panel() : Me.Panel9 = New Panel()
        Me.grpJokenSyosai = New GroupBox()
        Me.btnHyoji = New Button() : Me.btnJokenSyosai = New Button() : Me.btnSoukoTouroku = New Button()

        Me.spdMaster = New FarPoint.Win.Spread.FpSpread()
        Me.spdMaster_Sheet1 = New FarPoint.Win.Spread.SheetView()

        '一覧の条件
        Me.cboItiranJigyou = New Ctl_GcColorCombo()
        Me.radSearchCd = New Ctl_ColorRadio() : Me.radSearchNm = New Ctl_ColorRadio() : Me.radSearchKm = New Ctl_ColorRadio()
        Me.txtJoken = New Ctl_GcColorText()
        Me.txtFindHinBnrCd1 = New Ctl_GcCdBox() : Me.txtFindHinBnrCd2 = New Ctl_GcCdBox() : Me.txtFindHinBnrCd3 = New Ctl_GcCdBox()
        Me.txtFindHinBnrCd4 = New Ctl_GcCdBox() : Me.txtFindHinBnrCd5 = New Ctl_GcCdBox() : Me.txtFindHinBnrCd6 = New Ctl_GcCdBox()
        Me.txtFindSirskCd = New Ctl_GcCdBox() : Me.txtFindSoukoCd = New Ctl_GcCdBox() : Me.txtFindTukaCd = New Ctl_GcCdBox()
        Me.chkFindZaikoYou = New Ctl_ColorCheck() : Me.chkFindZaikoHi = New Ctl_ColorCheck()
        Me.chkFindKoseiIppan = New Ctl_ColorCheck() : Me.chkFindKoseiKansei = New Ctl_ColorCheck()
        Me.chkFindSiyoOn = New Ctl_ColorCheck() : Me.chkFindSiyoOff = New Ctl_ColorCheck()
        Me.chkFindLotFl_Normal = New Ctl_ColorCheck() : Me.chkFindLotFl_Lot = New Ctl_ColorCheck()

        '一覧のセルに重ねる入力欄
        Me.txtItiranCd = New Ctl_GcColorText() : Me.txtItiranStr = New Ctl_GcColorText() : Me.txtItiranKm = New Ctl_GcColorText()
        Me.txtItiranMstCd = New Ctl_GcCdBox() : Me.txtItiranNum = New Ctl_GcColorNum() : Me.txtItiranDate = New Ctl_GcColorDate()
        Me.cboItiranCombo = New Ctl_GcColorCombo() : Me.cboItiranTaniNm = New Ctl_GcColorCombo()
        Me.txtItiranBugyoKmk = New Ctl_GcColorText() : Me.txtItiranBugyoHjo = New Ctl_GcColorText()
        Me.txtItiranYayoiHjo = New Ctl_GcColorText()
        Me.txtItiranDaijinKmk = New Ctl_GcColorText() : Me.txtItiranDaijinHjo = New Ctl_GcColorText()

        '個別
        Me.txtCd = New Ctl_GcCdBox()
        Me.txtNm1 = New Ctl_GcColorText() : Me.txtNm2 = New Ctl_GcColorText() : Me.txtKm = New Ctl_GcColorText()
        Me.txtRm = New Ctl_GcColorText() : Me.txtTaniNm = New Ctl_GcColorText()
        Me.cboTaniNm = New Ctl_GcColorCombo() : Me.cboJigyou = New Ctl_GcColorCombo()
        Me.radSiyoOn = New Ctl_ColorRadio() : Me.radSiyoOff = New Ctl_ColorRadio()
        Me.cboZaikoYouhi = New Ctl_GcColorCombo() : Me.txtSoukoCd = New Ctl_GcCdBox()
        Me.radLotFl_Normal = New Ctl_ColorRadio() : Me.radLotFl_Lot = New Ctl_ColorRadio()
        Me.radJurHissuFl_NotNeed = New Ctl_ColorRadio() : Me.radJurHissuFl_Need = New Ctl_ColorRadio()
        Me.txtHatuLotto = New Ctl_GcColorNum() : Me.txtLeadTime = New Ctl_GcColorNum()
        Me.txtBikou = New Ctl_GcColorText() : Me.txtBikou2 = New Ctl_GcColorText() : Me.txtBikou3 = New Ctl_GcColorText()
        Me.txtHinBnrCd1 = New Ctl_GcCdBox() : Me.txtHinBnrCd2 = New Ctl_GcCdBox() : Me.txtHinBnrCd3 = New Ctl_GcCdBox()
        Me.txtHinBnrCd4 = New Ctl_GcCdBox() : Me.txtHinBnrCd5 = New Ctl_GcCdBox() : Me.txtHinBnrCd6 = New Ctl_GcCdBox()
        Me.txtHinKbn1 = New Ctl_GcColorText() : Me.txtHinKbn2 = New Ctl_GcColorText() : Me.txtHinKbn3 = New Ctl_GcColorText()
        Me.txtHinKbn4 = New Ctl_GcColorText() : Me.txtHinKbn5 = New Ctl_GcColorText()
        Me.chkSyokeihiFl = New Ctl_ColorCheck() : Me.chkKariHjoFl = New Ctl_ColorCheck()
        Me.txtBugyoKariKmk = New Ctl_GcColorText() : Me.txtYayoiKariKmk = New Ctl_GcColorText() : Me.txtDaijinKariKmk = New Ctl_GcColorText()
        Me.txtBugyoKariHjo = New Ctl_GcColorText() : Me.txtYayoiKariHjo = New Ctl_GcColorText() : Me.txtDaijinKariHjo = New Ctl_GcColorText()
        Me.cboKazeiUricd = New Ctl_GcColorCombo() : Me.cboKazeiSircd = New Ctl_GcColorCombo() : Me.cboKngHsuFl = New Ctl_GcColorCombo()
        Me.cboKakerituYouhi = New Ctl_GcColorCombo() : Me.cboTanaHou = New Ctl_GcColorCombo() : Me.cboGenkaHou = New Ctl_GcColorCombo()
        Me.cboTankaFl = New Ctl_GcColorCombo()
        Me.cboHinSyuCdJyu = New Ctl_GcColorCombo() : Me.cboHinSyuCdSir = New Ctl_GcColorCombo() : Me.cboHinSyuCdHtu = New Ctl_GcColorCombo()
        Me.cboHinSyuCdUri = New Ctl_GcColorCombo() : Me.cboHinSyuCdNsk = New Ctl_GcColorCombo() : Me.cboHinSyuCdPrd = New Ctl_GcColorCombo()
        Me.txtTokskCd = New Ctl_GcCdBox() : Me.txtSirskCd = New Ctl_GcCdBox() : Me.txtTukaCd = New Ctl_GcCdBox()
        Me.txtTaniJur = New Ctl_GcColorNum() : Me.cboJurTaniNm = New Ctl_GcColorCombo()
        Me.txtHiriSur = New Ctl_GcColorNum() : Me.cboCaseTaniNm = New Ctl_GcColorCombo()

        '単価
        Me.txtHgenTnkNuki = New Ctl_GcColorNum() : Me.txtHgenCaseTnkNuki = New Ctl_GcColorNum() : Me.txtJurHgenTnkNuki = New Ctl_GcColorNum()
        Me.txtHuriTnkNuki = New Ctl_GcColorNum() : Me.txtHuriTnkKomi = New Ctl_GcColorNum()
        Me.txtHuriCaseTnkNuki = New Ctl_GcColorNum() : Me.txtHuriCaseTnkKomi = New Ctl_GcColorNum()
        Me.txtJurHuriTnkNuki = New Ctl_GcColorNum() : Me.txtJurHuriTnkKomi = New Ctl_GcColorNum()
        Me.txtUriTnk1_Nuki = New Ctl_GcColorNum() : Me.txtUriTnk1_Komi = New Ctl_GcColorNum()
        Me.txtUriTnk2_Nuki = New Ctl_GcColorNum() : Me.txtUriTnk2_Komi = New Ctl_GcColorNum()
        Me.txtUriTnk3_Nuki = New Ctl_GcColorNum() : Me.txtUriTnk3_Komi = New Ctl_GcColorNum()
        Me.txtUriTnk4_Nuki = New Ctl_GcColorNum() : Me.txtUriTnk4_Komi = New Ctl_GcColorNum()
        Me.txtJurUriTnk1_Nuki = New Ctl_GcColorNum() : Me.txtJurUriTnk1_Komi = New Ctl_GcColorNum()
        Me.txtJurUriTnk2_Nuki = New Ctl_GcColorNum() : Me.txtJurUriTnk2_Komi = New Ctl_GcColorNum()
        Me.txtJurUriTnk3_Nuki = New Ctl_GcColorNum() : Me.txtJurUriTnk3_Komi = New Ctl_GcColorNum()
        Me.txtJurUriTnk4_Nuki = New Ctl_GcColorNum() : Me.txtJurUriTnk4_Komi = New Ctl_GcColorNum()
        Me.txtHsirTnkNuki = New Ctl_GcColorNum() : Me.txtHsirTnkKomi = New Ctl_GcColorNum()
        Me.txtHsirCaseTnkNuki = New Ctl_GcColorNum() : Me.txtHsirCaseTnkKomi = New Ctl_GcColorNum()
        Me.txtJurHsirTnkNuki = New Ctl_GcColorNum() : Me.txtJurHsirTnkKomi = New Ctl_GcColorNum()
        Me.txtZaikoTnkNuki = New Ctl_GcColorNum() : Me.txtZaikoCaseTnkNuki = New Ctl_GcColorNum()

        '表示だけの項目
        Me.lblMode = New Label() : Me.lblKikakuTitle = New Label() : Me.lblKouseiNm = New Label()
        Me.lblSoukoRm = New Label() : Me.lblLotUriGenTitle = New Label()
        Me.lblMntYmd = New Label() : Me.lblInpman = New Label() : Me.lblCnter = New Label()
        Me.lblHinBnrNm1 = New Label() : Me.lblHinBnrNm2 = New Label() : Me.lblHinBnrNm3 = New Label()
        Me.lblHinBnrNm4 = New Label() : Me.lblHinBnrNm5 = New Label() : Me.lblHinBnrNm6 = New Label()
        Me.lblHinKbn1 = New Label() : Me.lblHinKbn2 = New Label() : Me.lblHinKbn3 = New Label()
        Me.lblHinKbn4 = New Label() : Me.lblHinKbn5 = New Label()
        Me.lblSyokeihiTitle = New Label() : Me.lblTankaFl = New Label()
        Me.lblTokskRm = New Label() : Me.lblSirskRm = New Label()
        Me.lblCaseTanka = New Label() : Me.lblCaseNuki = New Label() : Me.lblCaseKomi = New Label() : Me.lblJurTanka = New Label()
        Me.lblCurrentName = New Label()
        Me.lblItiranHinBnr1 = New Label() : Me.lblItiranHinBnr2 = New Label() : Me.lblItiranHinBnr3 = New Label()
        Me.lblItiranHinBnr4 = New Label() : Me.lblItiranHinBnr5 = New Label() : Me.lblItiranHinBnr6 = New Label()
        Me.Label1 = New Label() : Me.Label2 = New Label() : Me.Label3 = New Label() : Me.Label4 = New Label()
        Me.Label5 = New Label() : Me.Label6 = New Label() : Me.Label7 = New Label() : Me.Label8 = New Label()
        Me.Label9 = New Label() : Me.Label10 = New Label() : Me.Label11 = New Label() : Me.Label12 = New Label()
        Me.Label13 = New Label() : Me.Label14 = New Label() : Me.Label15 = New Label() : Me.Label16 = New Label()
        Me.Label17 = New Label() : Me.Label18 = New Label() : Me.Label19 = New Label() : Me.Label20 = New Label()
        Me.Label21 = New Label() : Me.Label22 = New Label() : Me.Label23 = New Label() : Me.Label24 = New Label()
        Me.Label25 = New Label() : Me.Label26 = New Label() : Me.Label27 = New Label() : Me.Label28 = New Label()
        Me.Label29 = New Label() : Me.Label30 = New Label() : Me.Label31 = New Label() : Me.Label32 = New Label()
        Me.Label33 = New Label() : Me.Label34 = New Label() : Me.Label35 = New Label() : Me.Label36 = New Label()
        Me.Label37 = New Label() : Me.Label38 = New Label() : Me.Label39 = New Label() : Me.Label40 = New Label()
        Me.Label41 = New Label() : Me.Label43 = New Label() : Me.Label44 = New Label() : Me.Label45 = New Label()
        Me.Label47 = New Label() : Me.Label48 = New Label() : Me.Label49 = New Label() : Me.Label50 = New Label()
        Me.Label51 = New Label() : Me.Label52 = New Label() : Me.Label53 = New Label() : Me.Label54 = New Label()
        Me.Label55 = New Label() : Me.Label56 = New Label() : Me.Label57 = New Label() : Me.Label58 = New Label()
        Me.Label59 = New Label() : Me.Label60 = New Label() : Me.Label61 = New Label() : Me.Label62 = New Label()
        Me.Label63 = New Label() : Me.Label67 = New Label() : Me.Label68 = New Label() : Me.Label69 = New Label()
        Me.Label70 = New Label() : Me.Label71 = New Label() : Me.Label72 = New Label() : Me.Label73 = New Label()

        'コンボのドロップダウンボタンと、数値のスピンボタン
        Me.DropDownButton1 = New DropDownButton() : Me.DropDownButton2 = New DropDownButton() : Me.DropDownButton3 = New DropDownButton()
        Me.DropDownButton4 = New DropDownButton() : Me.DropDownButton5 = New DropDownButton() : Me.DropDownButton6 = New DropDownButton()
        Me.DropDownButton7 = New DropDownButton() : Me.DropDownButton9 = New DropDownButton() : Me.DropDownButton10 = New DropDownButton()
        Me.DropDownButton11 = New DropDownButton() : Me.DropDownButton12 = New DropDownButton() : Me.DropDownButton13 = New DropDownButton()
        Me.DropDownButton14 = New DropDownButton() : Me.DropDownButton15 = New DropDownButton() : Me.DropDownButton17 = New DropDownButton()
        Me.DropDownButton18 = New DropDownButton() : Me.DropDownButton19 = New DropDownButton() : Me.DropDownButton20 = New DropDownButton()
        Me.DropDownButton21 = New DropDownButton() : Me.DropDownButton36 = New DropDownButton() : Me.DropDownButton37 = New DropDownButton()
        Me.DropDownButton22 = New DropDownButton() : Me.DropDownButton23 = New DropDownButton() : Me.DropDownButton24 = New DropDownButton()
        Me.DropDownButton25 = New DropDownButton() : Me.DropDownButton26 = New DropDownButton() : Me.DropDownButton27 = New DropDownButton()
        Me.DropDownButton28 = New DropDownButton() : Me.DropDownButton29 = New DropDownButton() : Me.DropDownButton30 = New DropDownButton()
        Me.DropDownButton31 = New DropDownButton() : Me.DropDownButton32 = New DropDownButton() : Me.DropDownButton33 = New DropDownButton()
        Me.DropDownButton35 = New DropDownButton()
        Me.SpinButton2 = New SpinButton() : Me.SpinButton3 = New SpinButton() : Me.SpinButton4 = New SpinButton()
    End Sub

#Region "一覧"
    Private Sub LayoutItiran()
        '条件（詳細条件を開いた高さ。コンストラクタが閉じる）
        Me.grpJokenSyosai.Name = "grpJokenSyosai"
        Me.grpJokenSyosai.Text = "詳細条件"
        Me.grpJokenSyosai.Location = New Point(102, 34)
        Me.grpJokenSyosai.Size = New Size(900, 148)
        Dim g As GroupBox = Me.grpJokenSyosai
        Dim bnrLbl() As Label = {lblItiranHinBnr1, lblItiranHinBnr2, lblItiranHinBnr3, lblItiranHinBnr4, lblItiranHinBnr5, lblItiranHinBnr6}
        Dim bnrTxt() As Ctl_GcCdBox = {txtFindHinBnrCd1, txtFindHinBnrCd2, txtFindHinBnrCd3, txtFindHinBnrCd4, txtFindHinBnrCd5, txtFindHinBnrCd6}
        For i As Integer = 0 To 5
            Dim x As Integer = 8 + (i Mod 3) * 292
            Dim y As Integer = 24 + (i \ 3) * ROW_H
            Caption(g, bnrLbl(i), "lblItiranHinBnr" & (i + 1), "", x, y, 90)
            Place(g, bnrTxt(i), "txtFindHinBnrCd" & (i + 1), x + 92, y, 100, 20)
            CdBox(bnrTxt(i), Ctl_GcCdBox.CdBoxMstType.HinBnr1 + i, Nothing)
        Next
        Caption(g, Label62, "Label62", "仕入先", 8, 72, 90)
        Place(g, txtFindSirskCd, "txtFindSirskCd", 100, 72, 100, 20)
        CdBox(txtFindSirskCd, Ctl_GcCdBox.CdBoxMstType.Sirsk, Nothing)
        Caption(g, Label63, "Label63", "倉庫", 300, 72, 90)
        Place(g, txtFindSoukoCd, "txtFindSoukoCd", 392, 72, 100, 20)
        CdBox(txtFindSoukoCd, Ctl_GcCdBox.CdBoxMstType.Souko, Nothing)
        '通貨（画面では使わない）
        Caption(g, Label44, "Label44", "通貨", 592, 72, 90)
        Place(g, txtFindTukaCd, "txtFindTukaCd", 684, 72, 100, 20)
        NotUsed(Label44, txtFindTukaCd)
        CheckPair(g, Label26, "Label26", "在庫管理", Panel4, "Panel4", 8, 96, chkFindZaikoYou, "chkFindZaikoYou", "必要", chkFindZaikoHi, "chkFindZaikoHi", "不要")
        CheckPair(g, Label68, "Label68", "構成区分", Panel5, "Panel5", 300, 96, chkFindKoseiIppan, "chkFindKoseiIppan", "一般", chkFindKoseiKansei, "chkFindKoseiKansei", "完成品")
        CheckPair(g, Label56, "Label56", "使用区分", Panel6, "Panel6", 8, 120, chkFindSiyoOn, "chkFindSiyoOn", "使用する", chkFindSiyoOff, "chkFindSiyoOff", "使用しない")
        CheckPair(g, Label55, "Label55", "ﾛｯﾄ区分", Panel9, "Panel9", 300, 120, chkFindLotFl_Normal, "chkFindLotFl_Normal", "通常", chkFindLotFl_Lot, "chkFindLotFl_Lot", "ﾛｯﾄ")

        Dim j As Panel = Me.pnlItiranJoken
        j.Name = "pnlItiranJoken"
        j.Dock = DockStyle.Top
        j.Height = 188
        Caption(j, Label19, "Label19", "事業所", 6, 6, 60)
        Place(j, cboItiranJigyou, "cboItiranJigyou", 68, 6, 150, 20)
        Combo(cboItiranJigyou, DropDownButton1, "DropDownButton1", ComboBoxStyle.DropDownList)
        Caption(j, Label3, "Label3", "検索方法", 230, 6, 70)
        Place(j, Panel3, "Panel3", 302, 4, 230, 24)
        Place(Panel3, radSearchCd, "radSearchCd", 2, 2, 70, 20) : radSearchCd.Text = "ｺｰﾄﾞ"
        Place(Panel3, radSearchNm, "radSearchNm", 76, 2, 70, 20) : radSearchNm.Text = "名称"
        Place(Panel3, radSearchKm, "radSearchKm", 150, 2, 70, 20) : radSearchKm.Text = "カナ"
        Caption(j, Label17, "Label17", "絞込条件", 544, 6, 70)
        Place(j, txtJoken, "txtJoken", 616, 6, 240, 20)
        TextLimit(txtJoken, 40, ImeMode.Hiragana)
        Place(j, btnHyoji, "btnHyoji", 866, 3, 90, 26) : btnHyoji.Text = "表示(F1)"
        Place(j, btnJokenSyosai, "btnJokenSyosai", 6, 34, 90, 22) : btnJokenSyosai.Text = "詳細条件"
        Place(j, grpJokenSyosai, "grpJokenSyosai", 102, 34, 900, 148)

        Me.pnlItiranHead.Name = "pnlItiranHead"
        Me.pnlItiranHead.Dock = DockStyle.Top
        Me.pnlItiranHead.Height = j.Height + 24
        Me.lblCurrentName.Name = "lblCurrentName"
        Me.lblCurrentName.Dock = DockStyle.Bottom
        Me.lblCurrentName.Height = 24
        Me.lblCurrentName.TextAlign = ContentAlignment.MiddleLeft
        Me.lblCurrentName.ForeColor = Color.Navy
        Me.pnlItiranHead.Controls.Add(Me.pnlItiranJoken)
        Me.pnlItiranHead.Controls.Add(Me.lblCurrentName)

        '一覧（セルの入力欄は spdMaster の上に重ねて出す）
        Me.pnlItiran.Name = "pnlItiran"
        Me.pnlItiran.Dock = DockStyle.Fill
        Me.spdMaster.BeginInit()
        Me.spdMaster_Sheet1.SheetName = "商品"
        Me.spdMaster.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdMaster_Sheet1})
        Me.spdMaster_Sheet1.ColumnCount = 104
        Me.spdMaster_Sheet1.Columns(2).Label = "削除"
        Me.spdMaster_Sheet1.Columns(2).Width = 40
        Place(Me.pnlItiran, Me.spdMaster, "spdMaster", 0, 0, 800, 400)
        Me.spdMaster.Dock = DockStyle.Fill
        Me.spdMaster.EndInit()
        Place(pnlItiran, txtItiranCd, "txtItiranCd", 0, 0, 100, 20)
        TextLimit(txtItiranCd, 14, ImeMode.Disable)
        Place(pnlItiran, txtItiranStr, "txtItiranStr", 0, 0, 100, 20)
        txtItiranStr.MaxLengthUnit = LengthUnit.Byte
        Place(pnlItiran, txtItiranKm, "txtItiranKm", 0, 0, 100, 20)
        Place(pnlItiran, txtItiranMstCd, "txtItiranMstCd", 0, 0, 100, 20)
        CdBox(txtItiranMstCd, Ctl_GcCdBox.CdBoxMstType.Souko, Nothing)
        Place(pnlItiran, txtItiranNum, "txtItiranNum", 0, 0, 100, 20)
        Number(txtItiranNum, Nothing)
        txtItiranNum.orgDisableArrowKeys = True
        Place(pnlItiran, txtItiranDate, "txtItiranDate", 0, 0, 100, 20)
        Place(pnlItiran, cboItiranCombo, "cboItiranCombo", 0, 0, 100, 20)
        Combo(cboItiranCombo, DropDownButton2, "DropDownButton2", ComboBoxStyle.DropDownList)
        Place(pnlItiran, cboItiranTaniNm, "cboItiranTaniNm", 0, 0, 100, 20)
        Combo(cboItiranTaniNm, DropDownButton3, "DropDownButton3", ComboBoxStyle.DropDown)
        cboItiranTaniNm.MaxLength = 4
        Place(pnlItiran, txtItiranBugyoKmk, "txtItiranBugyoKmk", 0, 0, 100, 20)
        Place(pnlItiran, txtItiranBugyoHjo, "txtItiranBugyoHjo", 0, 0, 100, 20)
        Place(pnlItiran, txtItiranYayoiHjo, "txtItiranYayoiHjo", 0, 0, 100, 20)
        Place(pnlItiran, txtItiranDaijinKmk, "txtItiranDaijinKmk", 0, 0, 100, 20)
        Place(pnlItiran, txtItiranDaijinHjo, "txtItiranDaijinHjo", 0, 0, 100, 20)
        For Each ctl As Control In pnlItiran.Controls
            If ctl IsNot spdMaster Then ctl.Visible = False
        Next

        Me.pnl1.Controls.Add(Me.pnlItiran)
        Me.pnl1.Controls.Add(Me.pnlItiranHead)
    End Sub
#End Region

#Region "個別"
    Private Sub LayoutKobetu()
        Me.pnlKobetu.Name = "pnlKobetu"
        Me.pnlKobetu.Location = New Point(0, 34)
        Me.pnlKobetu.Size = New Size(1180, 660)
        Me.pnlKobetu.Visible = False

        'コード
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New Size(1180, 36)
        Me.Panel2.Dock = DockStyle.Top
        Caption(Panel2, Label1, "Label1", "ｺｰﾄﾞ", 8, 8, 60)
        Place(Panel2, txtCd, "txtCd", 70, 8, 140, 20)
        CdBox(txtCd, Ctl_GcCdBox.CdBoxMstType.Hin, Nothing)
        txtCd.MaxLength = 14
        txtCd.MaxLengthUnit = LengthUnit.Byte
        '新しいコードは商品マスタにないので、離れるときに調べて色を変えない
        txtCd.orgNeedValidCheck = False
        Place(Panel2, lblMode, "lblMode", 220, 7, 60, 22)
        lblMode.TextAlign = ContentAlignment.MiddleCenter
        lblMode.BorderStyle = BorderStyle.FixedSingle
        Place(Panel2, btnSoukoTouroku, "btnSoukoTouroku", 1060, 5, 100, 26)
        btnSoukoTouroku.Text = "倉庫登録"
        btnSoukoTouroku.Anchor = AnchorStyles.Top Or AnchorStyles.Right

        Me.pnlKobetuBody.Name = "pnlKobetuBody"
        Me.pnlKobetuBody.Dock = DockStyle.Fill
        Me.pnlKobetuBody.AutoScroll = True

        '基本
        Dim p As Panel = Box(pnlKobetu1, "pnlKobetu1", 4, 4, 384, 8)
        Item(p, 0, Label2, "Label2", "品名", txtNm1, "txtNm1", 250)
        Item(p, 1, lblKikakuTitle, "lblKikakuTitle", "規格", txtNm2, "txtNm2", 250)
        Item(p, 2, Label4, "Label4", "カナ", txtKm, "txtKm", 250)
        Item(p, 3, Label6, "Label6", "略名", txtRm, "txtRm", 250)
        TextLimit(txtNm1, 40, ImeMode.Hiragana) : TextLimit(txtNm2, 20, ImeMode.Hiragana)
        TextLimit(txtKm, 40, ImeMode.Katakana) : TextLimit(txtRm, 20, ImeMode.Hiragana)
        Item(p, 4, Label7, "Label7", "単位", cboTaniNm, "cboTaniNm", 100)
        Combo(cboTaniNm, DropDownButton4, "DropDownButton4", ComboBoxStyle.DropDown)
        cboTaniNm.MaxLength = 4
        '単位の入力を整える作業用（画面には出さない）
        Place(p, txtTaniNm, "txtTaniNm", 230, 4 + 4 * ROW_H, 60, 20)
        TextLimit(txtTaniNm, 4, ImeMode.Hiragana)
        txtTaniNm.Visible = False
        Item(p, 5, Label9, "Label9", "事業所", cboJigyou, "cboJigyou", 200)
        Combo(cboJigyou, DropDownButton5, "DropDownButton5", ComboBoxStyle.DropDownList)
        Item(p, 6, Label14, "Label14", "使用区分", Panel1, "Panel1", 250)
        Radios(Panel1, radSiyoOn, "radSiyoOn", "使用する", radSiyoOff, "radSiyoOff", "使用しない")
        Item(p, 7, Label49, "Label49", "完成品/ｾｯﾄ品", lblKouseiNm, "lblKouseiNm", 120)

        '在庫
        p = Box(pnlKobetu2, "pnlKobetu2", 4, 212, 384, 5)
        Item(p, 0, Label5, "Label5", "在庫管理", cboZaikoYouhi, "cboZaikoYouhi", 100)
        Combo(cboZaikoYouhi, DropDownButton6, "DropDownButton6", ComboBoxStyle.DropDownList)
        Item(p, 1, Label12, "Label12", "倉庫", txtSoukoCd, "txtSoukoCd", 90)
        Place(p, lblSoukoRm, "lblSoukoRm", 214, 4 + ROW_H, 160, 20)
        CdBox(txtSoukoCd, Ctl_GcCdBox.CdBoxMstType.Souko, lblSoukoRm)
        Item(p, 2, Label51, "Label51", "ﾛｯﾄ区分", Panel7, "Panel7", 250)
        Radios(Panel7, radLotFl_Normal, "radLotFl_Normal", "通常", radLotFl_Lot, "radLotFl_Lot", "ﾛｯﾄ")
        Item(p, 3, lblLotUriGenTitle, "lblLotUriGenTitle", "売上原単価", Panel8, "Panel8", 250)
        Radios(Panel8, radJurHissuFl_NotNeed, "radJurHissuFl_NotNeed", "数量単価", radJurHissuFl_Need, "radJurHissuFl_Need", "重量単価")
        Item(p, 4, Label37, "Label37", "発注ﾛｯﾄ", txtHatuLotto, "txtHatuLotto", 110)
        Number(txtHatuLotto, SpinButton4, "SpinButton4")
        'リードタイム（画面では使わない）
        Caption(p, Label16, "Label16", "ﾘｰﾄﾞﾀｲﾑ", 236, 4 + 4 * ROW_H, 60)
        Place(p, txtLeadTime, "txtLeadTime", 300, 4 + 4 * ROW_H, 70, 20)
        Number(txtLeadTime, Nothing)
        NotUsed(Label16, txtLeadTime)

        '分類、商品区分、諸経費
        p = Box(pnlKobetu3, "pnlKobetu3", 392, 4, 384, 12)
        Dim bnrLbl() As Label = {Label13, Label22, Label27, Label28, Label36, Label43}
        Dim bnrLblNm() As String = {"Label13", "Label22", "Label27", "Label28", "Label36", "Label43"}
        Dim bnrTxt() As Ctl_GcCdBox = {txtHinBnrCd1, txtHinBnrCd2, txtHinBnrCd3, txtHinBnrCd4, txtHinBnrCd5, txtHinBnrCd6}
        Dim bnrNm() As Label = {lblHinBnrNm1, lblHinBnrNm2, lblHinBnrNm3, lblHinBnrNm4, lblHinBnrNm5, lblHinBnrNm6}
        For i As Integer = 0 To 5
            Item(p, i, bnrLbl(i), bnrLblNm(i), "商品分類" & StrConv(CStr(i + 1), VbStrConv.Wide), bnrTxt(i), "txtHinBnrCd" & (i + 1), 90)
            Place(p, bnrNm(i), "lblHinBnrNm" & (i + 1), 214, 4 + i * ROW_H, 160, 20)
            CdBox(bnrTxt(i), Ctl_GcCdBox.CdBoxMstType.HinBnr1 + i, bnrNm(i))
        Next
        Dim kbnLbl() As Label = {lblHinKbn1, lblHinKbn2, lblHinKbn3, lblHinKbn4, lblHinKbn5}
        Dim kbnTxt() As Ctl_GcColorText = {txtHinKbn1, txtHinKbn2, txtHinKbn3, txtHinKbn4, txtHinKbn5}
        For i As Integer = 0 To 4
            Item(p, 6 + i, kbnLbl(i), "lblHinKbn" & (i + 1), "", kbnTxt(i), "txtHinKbn" & (i + 1), 40)
            TextLimit(kbnTxt(i), 1, ImeMode.Disable)
        Next
        Item(p, 11, lblSyokeihiTitle, "lblSyokeihiTitle", "諸経費区分", chkSyokeihiFl, "chkSyokeihiFl", 100)
        chkSyokeihiFl.Text = "諸経費"

        '借方科目（未払オプションで会計ソフトを使うとき）
        p = Box(pnlKobetu4_Kamoku, "pnlKobetu4_Kamoku", 392, 308, 384, 2)
        Item(p, 0, Label53, "Label53", "借方科目", txtBugyoKariKmk, "txtBugyoKariKmk", 200)
        Place(p, txtYayoiKariKmk, "txtYayoiKariKmk", 120, 4, 200, 20)
        Place(p, txtDaijinKariKmk, "txtDaijinKariKmk", 120, 4, 200, 20)
        Caption(p, Label61, "Label61", "補助科目", 6, 4 + ROW_H, 70)
        Place(p, chkKariHjoFl, "chkKariHjoFl", 76, 4 + ROW_H, 44, 20) : chkKariHjoFl.Text = "使用"
        Place(p, txtBugyoKariHjo, "txtBugyoKariHjo", 120, 4 + ROW_H, 200, 20)
        Place(p, txtYayoiKariHjo, "txtYayoiKariHjo", 120, 4 + ROW_H, 200, 20)
        Place(p, txtDaijinKariHjo, "txtDaijinKariHjo", 120, 4 + ROW_H, 200, 20)

        '区分
        p = Box(pnlKobetu5, "pnlKobetu5", 780, 4, 396, 7)
        Item(p, 0, Label18, "Label18", "課税区分(売上)", cboKazeiUricd, "cboKazeiUricd", 160)
        Combo(cboKazeiUricd, DropDownButton7, "DropDownButton7", ComboBoxStyle.DropDownList)
        Item(p, 1, Label21, "Label21", "課税区分(仕入)", cboKazeiSircd, "cboKazeiSircd", 160)
        Combo(cboKazeiSircd, DropDownButton9, "DropDownButton9", ComboBoxStyle.DropDownList)
        Item(p, 2, Label24, "Label24", "金額端数区分", cboKngHsuFl, "cboKngHsuFl", 120)
        Combo(cboKngHsuFl, DropDownButton10, "DropDownButton10", ComboBoxStyle.DropDownList)
        Item(p, 3, Label10, "Label10", "掛率使用要否", cboKakerituYouhi, "cboKakerituYouhi", 120)
        Combo(cboKakerituYouhi, DropDownButton11, "DropDownButton11", ComboBoxStyle.DropDownList)
        Item(p, 4, Label23, "Label23", "棚卸評価法", cboTanaHou, "cboTanaHou", 160)
        Combo(cboTanaHou, DropDownButton12, "DropDownButton12", ComboBoxStyle.DropDownList)
        Item(p, 5, Label33, "Label33", "売上原価計算法", cboGenkaHou, "cboGenkaHou", 160)
        Combo(cboGenkaHou, DropDownButton13, "DropDownButton13", ComboBoxStyle.DropDownList)
        Item(p, 6, lblTankaFl, "lblTankaFl", "売上単価区分", cboTankaFl, "cboTankaFl", 120)
        Combo(cboTankaFl, DropDownButton14, "DropDownButton14", ComboBoxStyle.DropDownList)
        '品種（画面では使わない）
        Dim syuLbl() As Label = {Label30, Label29, Label50, Label31, Label32, Label47}
        Dim syuCbo() As Ctl_GcColorCombo = {cboHinSyuCdJyu, cboHinSyuCdSir, cboHinSyuCdHtu, cboHinSyuCdUri, cboHinSyuCdNsk, cboHinSyuCdPrd}
        Dim syuNm() As String = {"Jyu", "Sir", "Htu", "Uri", "Nsk", "Prd"}
        Dim syuBtn() As DropDownButton = {DropDownButton15, DropDownButton17, DropDownButton18, DropDownButton19, DropDownButton20, DropDownButton21}
        Dim syuBtnNm() As String = {"DropDownButton15", "DropDownButton17", "DropDownButton18", "DropDownButton19", "DropDownButton20", "DropDownButton21"}
        Dim syuLblNm() As String = {"Label30", "Label29", "Label50", "Label31", "Label32", "Label47"}
        For i As Integer = 0 To 5
            Item(p, 7 + i, syuLbl(i), syuLblNm(i), "品種", syuCbo(i), "cboHinSyuCd" & syuNm(i), 160)
            Combo(syuCbo(i), syuBtn(i), syuBtnNm(i), ComboBoxStyle.DropDownList)
            NotUsed(syuLbl(i), syuCbo(i))
        Next

        '得意先、仕入先、重量と入数
        p = Box(pnlKobetu6, "pnlKobetu6", 780, 188, 396, 4)
        Item(p, 0, Label34, "Label34", "得意先", txtTokskCd, "txtTokskCd", 90)
        Place(p, lblTokskRm, "lblTokskRm", 214, 4, 176, 20)
        CdBox(txtTokskCd, Ctl_GcCdBox.CdBoxMstType.Toksk, lblTokskRm)
        Item(p, 1, Label25, "Label25", "仕入先", txtSirskCd, "txtSirskCd", 90)
        Place(p, lblSirskRm, "lblSirskRm", 214, 4 + ROW_H, 176, 20)
        CdBox(txtSirskCd, Ctl_GcCdBox.CdBoxMstType.Sirsk, lblSirskRm)
        Item(p, 2, Label20, "Label20", "単位重量", txtTaniJur, "txtTaniJur", 110)
        Number(txtTaniJur, SpinButton3, "SpinButton3")
        Caption(p, Label35, "Label35", "重量単位", 240, 4 + 2 * ROW_H, 66)
        Place(p, cboJurTaniNm, "cboJurTaniNm", 308, 4 + 2 * ROW_H, 80, 20)
        Combo(cboJurTaniNm, DropDownButton36, "DropDownButton36", ComboBoxStyle.DropDown)
        Item(p, 3, Label15, "Label15", "標準入数", txtHiriSur, "txtHiriSur", 110)
        Number(txtHiriSur, SpinButton2, "SpinButton2")
        Caption(p, Label38, "Label38", "ｹｰｽ単位", 240, 4 + 3 * ROW_H, 66)
        Place(p, cboCaseTaniNm, "cboCaseTaniNm", 308, 4 + 3 * ROW_H, 80, 20)
        Combo(cboCaseTaniNm, DropDownButton37, "DropDownButton37", ComboBoxStyle.DropDown)
        '通貨（画面では使わない）
        Item(p, 4, Label41, "Label41", "通貨", txtTukaCd, "txtTukaCd", 60)
        NotUsed(Label41, txtTukaCd)

        '備考、更新
        p = Box(pnlKobetu8, "pnlKobetu8", 4, 348, 384, 5)
        Item(p, 0, Label52, "Label52", "備考", txtBikou, "txtBikou", 250)
        Item(p, 1, Label39, "Label39", "備考2", txtBikou2, "txtBikou2", 250)
        Item(p, 2, Label40, "Label40", "備考3", txtBikou3, "txtBikou3", 250)
        TextLimit(txtBikou, 100, ImeMode.Hiragana) : TextLimit(txtBikou2, 100, ImeMode.Hiragana) : TextLimit(txtBikou3, 100, ImeMode.Hiragana)
        Item(p, 3, Label54, "Label54", "更新日時", lblMntYmd, "lblMntYmd", 160)
        Item(p, 4, Label48, "Label48", "入力担当者", lblInpman, "lblInpman", 100)
        Place(p, lblCnter, "lblCnter", 230, 4 + 4 * ROW_H, 80, 20)

        '単価（重量単価、数量単価、ケース単価の順に入力する）
        p = Box(pnlKobetu7, "pnlKobetu7", 392, 368, 784, 10)
        Place(p, lblJurTanka, "lblJurTanka", 122, 4, 212, 20) : lblJurTanka.Text = "重量単価"
        Place(p, Label45, "Label45", 338, 4, 212, 20) : Label45.Text = "単価"
        Place(p, lblCaseTanka, "lblCaseTanka", 554, 4, 212, 20) : lblCaseTanka.Text = "ケース単価"
        Dim heads() As Label = {Label59, Label60, Label11, Label8, lblCaseNuki, lblCaseKomi}
        Dim headNm() As String = {"Label59", "Label60", "Label11", "Label8", "lblCaseNuki", "lblCaseKomi"}
        For i As Integer = 0 To 5
            Place(p, heads(i), headNm(i), 122 + i * 108, 4 + ROW_H, 104, 20)
            heads(i).Text = If(i Mod 2 = 0, "抜", "込")
        Next
        For Each head As Label In New Label() {lblJurTanka, Label45, lblCaseTanka, Label59, Label60, Label11, Label8, lblCaseNuki, lblCaseKomi}
            head.TextAlign = ContentAlignment.MiddleCenter
            head.BackColor = Color.Lavender
        Next
        Dim kinds() As Label = {Label72, Label71, Label70, Label69, Label67, Label73, Label58, Label57}
        Dim kindNm() As String = {"Label72", "Label71", "Label70", "Label69", "Label67", "Label73", "Label58", "Label57"}
        Dim kindText() As String = {"標準原価単価", "標準売上単価", "売上単価１", "売上単価２", "売上単価３", "売上単価４", "標準仕入単価", "在庫単価"}
        For r As Integer = 0 To 7
            Caption(p, kinds(r), kindNm(r), kindText(r), 6, PriceY(r), 112)
        Next
        '重量単価
        Price(p, 0, 0, txtJurHgenTnkNuki, "txtJurHgenTnkNuki")
        Price(p, 1, 0, txtJurHuriTnkNuki, "txtJurHuriTnkNuki") : Price(p, 1, 1, txtJurHuriTnkKomi, "txtJurHuriTnkKomi")
        Price(p, 2, 0, txtJurUriTnk1_Nuki, "txtJurUriTnk1_Nuki") : Price(p, 2, 1, txtJurUriTnk1_Komi, "txtJurUriTnk1_Komi")
        Price(p, 3, 0, txtJurUriTnk2_Nuki, "txtJurUriTnk2_Nuki") : Price(p, 3, 1, txtJurUriTnk2_Komi, "txtJurUriTnk2_Komi")
        Price(p, 4, 0, txtJurUriTnk3_Nuki, "txtJurUriTnk3_Nuki") : Price(p, 4, 1, txtJurUriTnk3_Komi, "txtJurUriTnk3_Komi")
        Price(p, 5, 0, txtJurUriTnk4_Nuki, "txtJurUriTnk4_Nuki") : Price(p, 5, 1, txtJurUriTnk4_Komi, "txtJurUriTnk4_Komi")
        Price(p, 6, 0, txtJurHsirTnkNuki, "txtJurHsirTnkNuki") : Price(p, 6, 1, txtJurHsirTnkKomi, "txtJurHsirTnkKomi")
        '単価
        Price(p, 0, 2, txtHgenTnkNuki, "txtHgenTnkNuki")
        Price(p, 1, 2, txtHuriTnkNuki, "txtHuriTnkNuki") : Price(p, 1, 3, txtHuriTnkKomi, "txtHuriTnkKomi")
        Price(p, 2, 2, txtUriTnk1_Nuki, "txtUriTnk1_Nuki") : Price(p, 2, 3, txtUriTnk1_Komi, "txtUriTnk1_Komi")
        Price(p, 3, 2, txtUriTnk2_Nuki, "txtUriTnk2_Nuki") : Price(p, 3, 3, txtUriTnk2_Komi, "txtUriTnk2_Komi")
        Price(p, 4, 2, txtUriTnk3_Nuki, "txtUriTnk3_Nuki") : Price(p, 4, 3, txtUriTnk3_Komi, "txtUriTnk3_Komi")
        Price(p, 5, 2, txtUriTnk4_Nuki, "txtUriTnk4_Nuki") : Price(p, 5, 3, txtUriTnk4_Komi, "txtUriTnk4_Komi")
        Price(p, 6, 2, txtHsirTnkNuki, "txtHsirTnkNuki") : Price(p, 6, 3, txtHsirTnkKomi, "txtHsirTnkKomi")
        Price(p, 7, 2, txtZaikoTnkNuki, "txtZaikoTnkNuki")
        'ケース単価
        Price(p, 0, 4, txtHgenCaseTnkNuki, "txtHgenCaseTnkNuki")
        Price(p, 1, 4, txtHuriCaseTnkNuki, "txtHuriCaseTnkNuki") : Price(p, 1, 5, txtHuriCaseTnkKomi, "txtHuriCaseTnkKomi")
        Price(p, 6, 4, txtHsirCaseTnkNuki, "txtHsirCaseTnkNuki") : Price(p, 6, 5, txtHsirCaseTnkKomi, "txtHsirCaseTnkKomi")
        Price(p, 7, 4, txtZaikoCaseTnkNuki, "txtZaikoCaseTnkNuki")

        ' 単価の計算機用ボタン（スタンドインの数値入力にはドロップダウンがないので付けない）
        Dim spare() As DropDownButton = {DropDownButton22, DropDownButton23, DropDownButton24, DropDownButton25, DropDownButton26,
                                         DropDownButton27, DropDownButton28, DropDownButton29, DropDownButton30, DropDownButton31,
                                         DropDownButton32, DropDownButton33, DropDownButton35}
        Dim spareNm() As Integer = {22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 35}
        For i As Integer = 0 To spare.Length - 1
            spare(i).Name = "DropDownButton" & spareNm(i)
            Me.components.Add(spare(i))
        Next

        Me.pnlKobetu.Controls.Add(Me.pnlKobetuBody)
        Me.pnlKobetu.Controls.Add(Me.Panel2)
        Me.Panel2.TabIndex = 0
        Me.pnlKobetuBody.TabIndex = 1
    End Sub
#End Region

#Region "並べ方"
    ''' <summary>名前、位置、大きさを決めて親に入れる（タブ順は入れた順）</summary>
    Private Sub Place(ByVal PI_Parent As Control, ByVal PI_Ctl As Control, ByVal PI_Name As String,
                      ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer, ByVal PI_H As Integer)
        PI_Ctl.Name = PI_Name
        PI_Ctl.Location = New Point(PI_X, PI_Y)
        PI_Ctl.Size = New Size(PI_W, PI_H)
        PI_Ctl.TabIndex = PI_Parent.Controls.Count
        PI_Parent.Controls.Add(PI_Ctl)
    End Sub

    ''' <summary>項目名のラベル</summary>
    Private Sub Caption(ByVal PI_Parent As Control, ByVal PI_Lbl As Label, ByVal PI_Name As String, ByVal PI_Text As String,
                        ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer)
        Place(PI_Parent, PI_Lbl, PI_Name, PI_X, PI_Y, PI_W, 20)
        PI_Lbl.Text = PI_Text
        PI_Lbl.TextAlign = ContentAlignment.MiddleLeft
    End Sub

    ''' <summary>項目のまとまり（枠のあるパネル、PI_Rows 行分の高さ）</summary>
    Private Function Box(ByVal PI_Pnl As Panel, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                         ByVal PI_W As Integer, ByVal PI_Rows As Integer) As Panel
        Place(Me.pnlKobetuBody, PI_Pnl, PI_Name, PI_X, PI_Y, PI_W, 8 + PI_Rows * ROW_H)
        PI_Pnl.BorderStyle = BorderStyle.FixedSingle
        Return PI_Pnl
    End Function

    ''' <summary>一行：左に項目名、右に入力欄</summary>
    Private Sub Item(ByVal PI_Parent As Control, ByVal PI_Row As Integer, ByVal PI_Lbl As Label, ByVal PI_LblName As String,
                     ByVal PI_Text As String, ByVal PI_Ctl As Control, ByVal PI_Name As String, ByVal PI_W As Integer)
        Dim y As Integer = 4 + PI_Row * ROW_H
        Caption(PI_Parent, PI_Lbl, PI_LblName, PI_Text, 6, y, 110)
        Place(PI_Parent, PI_Ctl, PI_Name, 120, y, PI_W, If(TypeOf PI_Ctl Is Panel, 22, 20))
    End Sub

    Private Function PriceY(ByVal PI_Row As Integer) As Integer
        Return 4 + (PI_Row + 2) * ROW_H
    End Function

    ''' <summary>単価表の一欄（PI_Col：0～1 重量、2～3 数量、4～5 ケース。偶数は抜、奇数は込）</summary>
    Private Sub Price(ByVal PI_Parent As Control, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Num As Ctl_GcColorNum, ByVal PI_Name As String)
        Place(PI_Parent, PI_Num, PI_Name, 122 + PI_Col * 108, PriceY(PI_Row), 104, 20)
        Number(PI_Num, Nothing)
    End Sub

    ''' <summary>コード入力欄：調べるマスタと名称のラベル</summary>
    Private Sub CdBox(ByVal PI_Box As Ctl_GcCdBox, ByVal PI_Mst As Ctl_GcCdBox.CdBoxMstType, ByVal PI_Rm As Label)
        PI_Box.orgTargetMaster = PI_Mst
        PI_Box.orgLabelRm = PI_Rm
        PI_Box.Format = "Aa9#"
        PI_Box.AllowSpace = AllowSpace.None
        PI_Box.ImeMode = ImeMode.Disable
    End Sub

    Private Sub TextLimit(ByVal PI_Txt As GcTextBox, ByVal PI_MaxLength As Integer, ByVal PI_Ime As ImeMode)
        PI_Txt.MaxLength = PI_MaxLength
        PI_Txt.MaxLengthUnit = LengthUnit.Byte
        PI_Txt.ImeMode = PI_Ime
        If PI_Ime = ImeMode.Disable Then PI_Txt.Format = "Aa9#"
    End Sub

    ''' <summary>コンボ：宣言されたドロップダウンボタンを付ける</summary>
    Private Sub Combo(ByVal PI_Cbo As Ctl_GcColorCombo, ByVal PI_Btn As DropDownButton, ByVal PI_BtnName As String, ByVal PI_Style As ComboBoxStyle)
        PI_Btn.Name = PI_BtnName
        PI_Cbo.SideButtons.Clear()
        PI_Cbo.SideButtons.Add(PI_Btn)
        PI_Cbo.DropDownStyle = PI_Style
    End Sub

    ''' <summary>数値：右寄せ、スピンボタン（あれば）</summary>
    Private Sub Number(ByVal PI_Num As Ctl_GcColorNum, ByVal PI_Spin As SpinButton, Optional ByVal PI_SpinName As String = "")
        PI_Num.ContentAlignment = ContentAlignment.MiddleRight
        PI_Num.ImeMode = ImeMode.Disable
        If PI_Spin IsNot Nothing Then
            PI_Spin.Name = PI_SpinName
            PI_Num.SideButtons.Add(PI_Spin)
        End If
    End Sub

    ''' <summary>二つの選択肢のラジオボタン</summary>
    Private Sub Radios(ByVal PI_Pnl As Panel, ByVal PI_Rad1 As RadioButton, ByVal PI_Name1 As String, ByVal PI_Text1 As String,
                       ByVal PI_Rad2 As RadioButton, ByVal PI_Name2 As String, ByVal PI_Text2 As String)
        Place(PI_Pnl, PI_Rad1, PI_Name1, 0, 1, 110, 20) : PI_Rad1.Text = PI_Text1
        Place(PI_Pnl, PI_Rad2, PI_Name2, 116, 1, 110, 20) : PI_Rad2.Text = PI_Text2
    End Sub

    ''' <summary>詳細条件の一行：項目名と、二つのチェックボックスを入れたパネル</summary>
    Private Sub CheckPair(ByVal PI_Parent As Control, ByVal PI_Lbl As Label, ByVal PI_LblName As String, ByVal PI_Text As String,
                          ByVal PI_Pnl As Panel, ByVal PI_PnlName As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                          ByVal PI_Chk1 As CheckBox, ByVal PI_Name1 As String, ByVal PI_Text1 As String,
                          ByVal PI_Chk2 As CheckBox, ByVal PI_Name2 As String, ByVal PI_Text2 As String)
        Caption(PI_Parent, PI_Lbl, PI_LblName, PI_Text, PI_X, PI_Y, 90)
        Place(PI_Parent, PI_Pnl, PI_PnlName, PI_X + 92, PI_Y - 1, 200, 22)
        Place(PI_Pnl, PI_Chk1, PI_Name1, 0, 1, 96, 20) : PI_Chk1.Text = PI_Text1
        Place(PI_Pnl, PI_Chk2, PI_Name2, 100, 1, 96, 20) : PI_Chk2.Text = PI_Text2
    End Sub

    ''' <summary>画面のコードが読み書きしない項目は出さない</summary>
    Private Sub NotUsed(ByVal PI_Lbl As Label, ByVal PI_Ctl As Control)
        PI_Lbl.Visible = False
        PI_Ctl.Visible = False
    End Sub
#End Region

End Class

Imports GrapeCity.Win.Editors

''' <summary>
''' 得意先登録の画面部品の配置。一覧（pnl1：検索条件とスプレッド、セルに重ねるエディター）と
''' 個別（_detailPanel：コードと、基本・区分分類・請求・取引条件・振込振替の各欄）、説明の行（pnlSetumei）。
''' </summary>
Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

    ''' <summary>入力欄の行の間隔</summary>
    Private Const C_ROW As Integer = 25

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        Me.pnlTitle.SuspendLayout()
        Me.pnl1.SuspendLayout()

        Me.ImeComp = New GcIme(Me.components)
        Me.GcShortcut1 = New GcShortcut(Me.components)
        Me.bgWorkerHyoji = New System.ComponentModel.BackgroundWorker()
        Me.bgWorkerKousin = New System.ComponentModel.BackgroundWorker()

        '処理中の表示（タイトルの右上）
        Me.Ani_ProgressRev1 = New Ani_ProgressRev()
        Me.Ani_ProgressRev1.Name = "Ani_ProgressRev1"
        Me.Ani_ProgressRev1.Location = New Point(Me.pnlTitle.Width - 110, 10)
        Me.Ani_ProgressRev1.Size = New Size(100, 14)
        Me.Ani_ProgressRev1.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.Ani_ProgressRev1.Visible = False
        Me.pnlTitle.Controls.Add(Me.Ani_ProgressRev1)

        '説明の行
        Me.pnlSetumei = NewPanel(Me, "pnlSetumei", 0, 0, 1240, 36, 3, False)
        Me.pnlSetumei.Dock = DockStyle.Bottom
        Me.lblSetumei = New Label()
        Me.lblSetumei.Name = "lblSetumei"
        Me.lblSetumei.BackColor = Color.LightYellow
        Me.lblSetumei.BorderStyle = BorderStyle.FixedSingle
        Me.lblSetumei.TextAlign = ContentAlignment.MiddleLeft
        Me.pnlSetumei.Controls.Add(Me.lblSetumei)

        InitItiran()
        InitKobetu()

        '
        'ファンクションキー
        '
        Me.btnF5.Text = "登録"
        Me.btnF6.Text = "取消"
        Me.btnF7.Text = ""
        Me.btnF8.Text = "個別表示"
        Me.btnF9.Text = "削除"
        Me.btnF10.Text = "印刷、出力"
        Me.btnF11.Text = "複写"
        Me.btnF12.Text = "終了"
        '
        'CustomerEntryForm（画面の設定は旧名 FRM_M32_001 の節に保存する）
        '
        Me.lblFrmTitle.Text = "得意先登録"
        Me.ClientSize = New Size(1240, 820)
        Me.KeyPreview = True
        Me.Name = "FRM_M32_001"
        Me.Text = "得意先登録"
        Me.pnl1.ResumeLayout(False)
        Me.pnlTitle.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

#Region "一覧"
    ''' <summary>一覧（pnl1）：検索条件、現在の得意先、スプレッドとセルのエディター</summary>
    Private Sub InitItiran()
        Me.pnlItiranHead = NewPanel(Nothing, "pnlItiranHead", 0, 0, 1240, 172, 0, False)
        Me.pnlItiranJoken = NewPanel(Nothing, "pnlItiranJoken", 0, 0, 1240, 148, 0, False)
        Me.pnlItiran = NewPanel(Nothing, "pnlItiran", 0, 172, 1240, 400, 1, False)

        '検索条件
        Me.Label17 = NewTitle(Me.pnlItiranJoken, "Label17", "検索", 4, 4, 40)
        Me.Panel3 = NewPanel(Me.pnlItiranJoken, "Panel3", 46, 2, 210, 24, 0, False)
        Me.radSearchCd = NewRadio(Me.Panel3, "radSearchCd", "コード", 0, 64, 0)
        Me.radSearchNm = NewRadio(Me.Panel3, "radSearchNm", "名称", 66, 64, 1)
        Me.radSearchKm = NewRadio(Me.Panel3, "radSearchKm", "カナ", 132, 64, 2)
        Me.Label19 = NewTitle(Me.pnlItiranJoken, "Label19", "絞込条件", 262, 4, 64)
        Me.txtJoken = New Ctl_GcColorText(Me.components)
        Place(Me.pnlItiranJoken, Me.txtJoken, "txtJoken", 328, 2, 220, 1)
        Me.Label3 = NewTitle(Me.pnlItiranJoken, "Label3", "事業所", 558, 4, 50)
        Me.cboItiranJigyou = NewCombo(Me.pnlItiranJoken, "cboItiranJigyou", 610, 2, 140, 2, True)
        Me.btnHyoji = NewButton(Me.pnlItiranJoken, "btnHyoji", "表示", 760, 1, 90, 3)
        Me.btnJokenSyosai = NewButton(Me.pnlItiranJoken, "btnJokenSyosai", "詳細条件", 856, 1, 90, 4)

        '詳細条件（btnJokenSyosai で開閉する）
        Me.grpJokenSyosai = New GroupBox()
        Me.grpJokenSyosai.Name = "grpJokenSyosai"
        Me.grpJokenSyosai.Text = "詳細条件"
        Me.grpJokenSyosai.Location = New Point(4, 32)
        Me.grpJokenSyosai.Size = New Size(1230, 112)
        Me.grpJokenSyosai.TabIndex = 5
        Me.pnlItiranJoken.Controls.Add(Me.grpJokenSyosai)
        Dim y As Integer = 20
        Me.Label26 = NewTitle(Me.grpJokenSyosai, "Label26", "締切形式", 8, y + 2, 70)
        Me.Panel4 = NewPanel(Me.grpJokenSyosai, "Panel4", 80, y, 240, 24, 0, False)
        Me.chkFindSimeTuki = NewCheck(Me.Panel4, "chkFindSimeTuki", "月締", 0, 60, 0)
        Me.chkFindSimeSyu = NewCheck(Me.Panel4, "chkFindSimeSyu", "週締", 64, 60, 1)
        Me.chkFindSimeTudo = NewCheck(Me.Panel4, "chkFindSimeTudo", "都度請求", 128, 90, 2)
        Me.Label67 = NewTitle(Me.grpJokenSyosai, "Label67", "締日", 330, y + 2, 36)
        Me.txtFindSimebi = New Ctl_GcColorText(Me.components)
        Place(Me.grpJokenSyosai, Me.txtFindSimebi, "txtFindSimebi", 368, y, 40, 1)
        Me.txtFindSimebi.Format = "9"
        Me.txtFindSimebi.MaxLength = 2
        Me.Label70 = NewTitle(Me.grpJokenSyosai, "Label70", "請求先", 420, y + 2, 50)
        Me.txtFindSeqskCd = NewCdBox(Me.grpJokenSyosai, "txtFindSeqskCd", Ctl_GcCdBox.CdBoxMstType.Seqsk, Nothing, 472, y, 110, 2)
        Me.Label62 = NewTitle(Me.grpJokenSyosai, "Label62", "住所", 594, y + 2, 36)
        Me.txtFindAdr = New Ctl_GcColorText(Me.components)
        Place(Me.grpJokenSyosai, Me.txtFindAdr, "txtFindAdr", 632, y, 240, 3)
        Me.Label72 = NewTitle(Me.grpJokenSyosai, "Label72", "を含む", 876, y + 2, 50)
        y += 28
        Me.Label68 = NewTitle(Me.grpJokenSyosai, "Label68", "税処理区分", 8, y + 2, 70)
        Me.Panel5 = NewPanel(Me.grpJokenSyosai, "Panel5", 80, y, 420, 24, 4, False)
        Me.chkFindTaxProcIkkatu = NewCheck(Me.Panel5, "chkFindTaxProcIkkatu", "請求時外税", 0, 100, 0)
        Me.chkFindTaxProcSoto = NewCheck(Me.Panel5, "chkFindTaxProcSoto", "伝票毎外税", 104, 100, 1)
        Me.chkFindTaxProcUti = NewCheck(Me.Panel5, "chkFindTaxProcUti", "伝票毎内税", 208, 100, 2)
        Me.chkFindTaxProcNasi = NewCheck(Me.Panel5, "chkFindTaxProcNasi", "税計算なし", 312, 100, 3)
        Me.Label69 = NewTitle(Me.grpJokenSyosai, "Label69", "国内・海外", 510, y + 2, 76)
        Me.Panel1 = NewPanel(Me.grpJokenSyosai, "Panel1", 588, y, 130, 24, 5, False)
        Me.chkFindGakikokuUti = NewCheck(Me.Panel1, "chkFindGakikokuUti", "国内", 0, 60, 0)
        Me.chkFindGakikokuSoto = NewCheck(Me.Panel1, "chkFindGakikokuSoto", "海外", 64, 60, 1)
        Me.Label63 = NewTitle(Me.grpJokenSyosai, "Label63", "地区", 730, y + 2, 36)
        Me.txtFindTikuCd = NewCdBox(Me.grpJokenSyosai, "txtFindTikuCd", Ctl_GcCdBox.CdBoxMstType.Tiku, Nothing, 768, y, 70, 6)
        y += 28
        Me.lblItiranHinBnr1 = NewTitle(Me.grpJokenSyosai, "lblItiranHinBnr1", "得意先分類１", 8, y + 2, 86)
        Me.txtFindTokskBnrCd1 = NewCdBox(Me.grpJokenSyosai, "txtFindTokskBnrCd1", Ctl_GcCdBox.CdBoxMstType.TokskBnr1, Nothing, 96, y, 70, 7)
        Me.lblItiranHinBnr2 = NewTitle(Me.grpJokenSyosai, "lblItiranHinBnr2", "得意先分類２", 180, y + 2, 86)
        Me.txtFindTokskBnrCd2 = NewCdBox(Me.grpJokenSyosai, "txtFindTokskBnrCd2", Ctl_GcCdBox.CdBoxMstType.TokskBnr2, Nothing, 268, y, 70, 8)
        Me.lblItiranHinBnr3 = NewTitle(Me.grpJokenSyosai, "lblItiranHinBnr3", "得意先分類３", 352, y + 2, 86)
        Me.txtFindTokskBnrCd3 = NewCdBox(Me.grpJokenSyosai, "txtFindTokskBnrCd3", Ctl_GcCdBox.CdBoxMstType.TokskBnr3, Nothing, 440, y, 70, 9)
        Me.lblItiranHinBnr4 = NewTitle(Me.grpJokenSyosai, "lblItiranHinBnr4", "得意先分類４", 524, y + 2, 86)
        Me.txtFindTokskBnrCd4 = NewCdBox(Me.grpJokenSyosai, "txtFindTokskBnrCd4", Ctl_GcCdBox.CdBoxMstType.TokskBnr4, Nothing, 612, y, 70, 10)
        Me.lblItiranHinBnr5 = NewTitle(Me.grpJokenSyosai, "lblItiranHinBnr5", "得意先分類５", 696, y + 2, 86)
        Me.txtFindTokskBnrCd5 = NewCdBox(Me.grpJokenSyosai, "txtFindTokskBnrCd5", Ctl_GcCdBox.CdBoxMstType.TokskBnr5, Nothing, 784, y, 70, 11)

        '現在の行の得意先
        Me.lblCurrentName = New Label()
        Me.lblCurrentName.Name = "lblCurrentName"
        Me.lblCurrentName.Dock = DockStyle.Fill
        Me.lblCurrentName.TextAlign = ContentAlignment.MiddleLeft
        Me.lblCurrentName.ForeColor = Color.Navy
        Me.pnlItiranHead.Controls.Add(Me.lblCurrentName)
        Me.pnlItiranJoken.Dock = DockStyle.Top
        Me.pnlItiranHead.Controls.Add(Me.pnlItiranJoken)
        Me.pnlItiranHead.Dock = DockStyle.Top

        'スプレッドと、セルに重ねるエディター（使うときだけセルの位置に出す）
        Me.spdMaster = New FarPoint.Win.Spread.FpSpread()
        Me.spdMaster_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.spdMaster.Name = "spdMaster"
        Me.spdMaster.TabIndex = 0
        Me.spdMaster.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdMaster_Sheet1})
        Me.spdMaster_Sheet1.SheetName = "一覧"
        Me.txtItiranCd = NewEditor(New Ctl_GcColorText(Me.components), "txtItiranCd")
        Me.txtItiranStr = NewEditor(New Ctl_GcColorText(Me.components), "txtItiranStr")
        Me.txtItiranKm = NewEditor(New Ctl_GcColorText(Me.components), "txtItiranKm")
        Me.txtItiranYayoiHjo = NewEditor(New Ctl_GcColorText(Me.components), "txtItiranYayoiHjo")
        Me.txtItiranBugyoTorisk = NewEditor(New Ctl_GcColorText(Me.components), "txtItiranBugyoTorisk")
        Me.txtItiranDaijinHjo = NewEditor(New Ctl_GcColorText(Me.components), "txtItiranDaijinHjo")
        Me.txtItiranNum = NewEditor(New Ctl_GcColorNum(Me.components), "txtItiranNum")
        Me.txtItiranNum.SetDisplayFields(0, ",")
        Me.txtItiranDate = NewEditor(New Ctl_GcColorDate(Me.components), "txtItiranDate")
        Me.txtItiranYmd = NewEditor(New Ctl_GcColorDate(Me.components), "txtItiranYmd")
        Me.txtItiranMstCd = NewEditor(New Ctl_GcCdBox(Me.components), "txtItiranMstCd")
        Me.txtItiranMstCd.Format = gusrEditerCharSet_MstCd.Format
        Me.txtItiranMstCd.ImeMode = gusrEditerCharSet_MstCd.ImeMode
        Me.cboItiranCombo = NewEditor(New Ctl_GcColorCombo(Me.components), "cboItiranCombo")
        Me.cboItiranCombo.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboItiranKeisyoNm = NewEditor(New Ctl_GcColorCombo(Me.components), "cboItiranKeisyoNm")
        Me.cboItiranNyukinGrpKbn = NewEditor(New Ctl_GcColorCombo(Me.components), "cboItiranNyukinGrpKbn")
        Me.txtItiranYayoiHjo.MaxLength = 24
        Me.cboItiranKeisyoNm.MaxLength = 4
        Me.spdMaster.Dock = DockStyle.Fill
        Me.pnlItiran.Controls.Add(Me.spdMaster)

        Me.pnl1.Controls.Add(Me.pnlItiran)
        Me.pnl1.Controls.Add(Me.pnlItiranHead)
    End Sub

    ''' <summary>セルのエディター：スプレッドの上に重ね、使うときだけ表示する</summary>
    Private Function NewEditor(Of T As Control)(ByVal PI_Ctl As T, ByVal PI_Name As String) As T
        PI_Ctl.Name = PI_Name
        PI_Ctl.Visible = False
        PI_Ctl.TabStop = False
        Me.pnlItiran.Controls.Add(PI_Ctl)
        Return PI_Ctl
    End Function
#End Region

#Region "個別"
    ''' <summary>個別（_detailPanel）：コードの行と、コード入力後に出す本体 pnlKobetuBody</summary>
    Private Sub InitKobetu()
        Me._detailPanel = NewPanel(Me, "_detailPanel", 0, 34, 1240, 708, 2, False)
        Me.pnlKobetuBody = NewPanel(Nothing, "pnlKobetuBody", 0, 32, 1240, 676, 1, False)
        Me.pnlKobetuBody.AutoScroll = True
        Me.Panel2 = NewPanel(Nothing, "Panel2", 0, 0, 1240, 32, 0, False)

        'コード、モード、更新情報
        Me.Label1 = NewTitle(Me.Panel2, "Label1", "得意先ｺｰﾄﾞ", 6, 8, 80)
        Me.txtCd = NewCdBox(Me.Panel2, "txtCd", Ctl_GcCdBox.CdBoxMstType.Toksk, Nothing, 90, 5, 140, 0)
        Me.txtCd.orgNeedValidCheck = False
        Me.txtCd.MaxLength = 14
        Me.lblMode = NewValueLabel(Me.Panel2, "lblMode", 240, 5, 50)
        Me.lblMode.TextAlign = ContentAlignment.MiddleCenter
        Me.Label18 = NewTitle(Me.Panel2, "Label18", "更新日時", 700, 8, 64)
        Me.lblMntYmd = NewValueLabel(Me.Panel2, "lblMntYmd", 766, 5, 150)
        Me.Label24 = NewTitle(Me.Panel2, "Label24", "入力担当者", 926, 8, 76)
        Me.lblInpman = NewValueLabel(Me.Panel2, "lblInpman", 1004, 5, 60)
        Me.Label25 = NewTitle(Me.Panel2, "Label25", "更新回数", 1074, 8, 64)
        Me.lblCnter = NewValueLabel(Me.Panel2, "lblCnter", 1140, 5, 80)
        Me.lblCnter.TextAlign = ContentAlignment.MiddleRight

        InitKobetuKihon()
        InitKobetuBunrui()
        InitKobetuSeikyu()
        InitKobetuTorihiki()
        InitKobetuFurikae()

        Me.pnlKobetuBody.Dock = DockStyle.Fill
        Me._detailPanel.Controls.Add(Me.pnlKobetuBody)
        Me.Panel2.Dock = DockStyle.Top
        Me._detailPanel.Controls.Add(Me.Panel2)
    End Sub

    ''' <summary>基本情報（Panel6）：名称、住所、連絡先、備考</summary>
    Private Sub InitKobetuKihon()
        Dim p As Panel = NewPanel(Me.pnlKobetuBody, "Panel6", 4, 4, 610, 350, 0, True)
        Me.Panel6 = p
        Me.Label89 = NewHeading(p, "Label89", "基本情報")
        Dim y As Integer = 22
        Me.Label2 = NewTitle(p, "Label2", "名称１", 6, y + 3, 72)
        Me.txtNm1 = NewText(p, "txtNm1", 80, y, 400, 0)
        y += C_ROW
        Me.Label4 = NewTitle(p, "Label4", "名称２", 6, y + 3, 72)
        Me.txtNm2 = NewText(p, "txtNm2", 80, y, 400, 1)
        y += C_ROW
        Me.Label6 = NewTitle(p, "Label6", "略名", 6, y + 3, 72)
        Me.txtRm = NewText(p, "txtRm", 80, y, 200, 2)
        Me.Label5 = NewTitle(p, "Label5", "敬称", 300, y + 3, 40)
        Me.cboKeisyoNm = NewCombo(p, "cboKeisyoNm", 342, y, 100, 3, False)
        '敬称の入力欄は cboKeisyoNm。txtKeisyoNm は桁数と確定した値を持つだけ
        Me.txtKeisyoNm = NewText(p, "txtKeisyoNm", 450, y, 80, 4)
        Me.txtKeisyoNm.Visible = False
        y += C_ROW
        Me.Label7 = NewTitle(p, "Label7", "カナ", 6, y + 3, 72)
        Me._kanaNameText = NewText(p, "_kanaNameText", 80, y, 400, 5)
        y += C_ROW
        Me.Label8 = NewTitle(p, "Label8", "郵便番号", 6, y + 3, 72)
        Me.txtPostNo = NewText(p, "txtPostNo", 80, y, 90, 6)
        Me.txtPostNo.Format = "9#"
        y += C_ROW
        Me.Label9 = NewTitle(p, "Label9", "住所１", 6, y + 3, 72)
        Me.txtAdr1 = NewText(p, "txtAdr1", 80, y, 400, 7)
        '住所３・４は使わない
        Me.txtAdr3 = NewText(p, "txtAdr3", 484, y, 100, 8)
        Me.txtAdr3.Visible = False
        y += C_ROW
        Me.Label10 = NewTitle(p, "Label10", "住所２", 6, y + 3, 72)
        Me.txtAdr2 = NewText(p, "txtAdr2", 80, y, 400, 9)
        Me.txtAdr4 = NewText(p, "txtAdr4", 484, y, 100, 10)
        Me.txtAdr4.Visible = False
        y += C_ROW
        Me.Label11 = NewTitle(p, "Label11", "電話番号", 6, y + 3, 72)
        Me.txtTelno = NewText(p, "txtTelno", 80, y, 150, 11)
        Me.txtTelno.Format = "9#"
        Me.Label12 = NewTitle(p, "Label12", "FAX", 250, y + 3, 40)
        Me._faxText = NewText(p, "_faxText", 292, y, 150, 12)
        Me._faxText.Format = "9#"
        y += C_ROW
        Me.Label13 = NewTitle(p, "Label13", "メール", 6, y + 3, 72)
        Me.txtMail = NewText(p, "txtMail", 80, y, 400, 13)
        Me.txtMail.ImeMode = ImeMode.Disable
        Me.btnMail = NewButton(p, "btnMail", "送信", 484, y - 1, 60, 14)
        Me.btnMail.TabStop = False
        y += C_ROW
        Me.Label14 = NewTitle(p, "Label14", "URL", 6, y + 3, 72)
        Me.txtUrl = NewText(p, "txtUrl", 80, y, 400, 15)
        Me.txtUrl.ImeMode = ImeMode.Disable
        Me.btnUrl = NewButton(p, "btnUrl", "開く", 484, y - 1, 60, 16)
        Me.btnUrl.TabStop = False
        y += C_ROW
        Me.Label16 = NewTitle(p, "Label16", "備考１", 6, y + 3, 72)
        Me.txtBikou = NewText(p, "txtBikou", 80, y, 520, 17)
        y += C_ROW
        Me.Label76 = NewTitle(p, "Label76", "備考２", 6, y + 3, 72)
        Me.txtBikou2 = NewText(p, "txtBikou2", 80, y, 520, 18)
        y += C_ROW
        Me.Label81 = NewTitle(p, "Label81", "備考３", 6, y + 3, 72)
        Me.txtBikou3 = NewText(p, "txtBikou3", 80, y, 520, 19)
    End Sub

    ''' <summary>区分・分類（Panel10）：事業所、使用区分、担当、地区、種別、得意先区分、得意先分類</summary>
    Private Sub InitKobetuBunrui()
        Dim p As Panel = NewPanel(Me.pnlKobetuBody, "Panel10", 4, 358, 610, 252, 1, True)
        Me.Panel10 = p
        Me.Label93 = NewHeading(p, "Label93", "区分・分類")
        Dim y As Integer = 22
        Me.Label20 = NewTitle(p, "Label20", "事業所", 6, y + 3, 90)
        Me._businessCombo = NewCombo(p, "_businessCombo", 98, y, 140, 0, True)
        Me.Label27 = NewTitle(p, "Label27", "使用区分", 300, y + 3, 70)
        Me._usageTypeCombo = NewCombo(p, "_usageTypeCombo", 372, y, 120, 1, True)
        y += C_ROW
        Me.Label21 = NewTitle(p, "Label21", "営業担当", 6, y + 3, 90)
        Me.lblTanRm = NewValueLabel(p, "lblTanRm", 172, y, 120)
        Me.txtEigTntCd = NewCdBox(p, "txtEigTntCd", Ctl_GcCdBox.CdBoxMstType.Tanto, Me.lblTanRm, 98, y, 70, 2)
        Me.Label22 = NewTitle(p, "Label22", "地区", 300, y + 3, 70)
        Me.lblTikuRm = NewValueLabel(p, "lblTikuRm", 446, y, 150)
        Me.txtTikuCd = NewCdBox(p, "txtTikuCd", Ctl_GcCdBox.CdBoxMstType.Tiku, Me.lblTikuRm, 372, y, 70, 3)
        y += C_ROW
        Me.Label23 = NewTitle(p, "Label23", "得意先種別", 6, y + 3, 90)
        Me.cboTokskSyubetu = NewCombo(p, "cboTokskSyubetu", 98, y, 140, 4, True)
        y += C_ROW
        '得意先区分１～５（見出しは運用設定の名称）
        Dim kbnLbl() As Label = New Label(4) {}
        Dim kbnTxt() As Ctl_GcColorText = New Ctl_GcColorText(4) {}
        For i As Integer = 0 To 4
            kbnLbl(i) = NewTitle(p, "lblTokskKbn" & (i + 1), "得意先区分" & (i + 1), 6 + i * 120, y + 3, 80)
            kbnTxt(i) = NewText(p, "txtTokskKbn" & (i + 1), 88 + i * 120, y, 28, 5 + i)
            kbnTxt(i).MaxLength = 1
        Next
        Me.lblTokskKbn1 = kbnLbl(0) : Me.lblTokskKbn2 = kbnLbl(1) : Me.lblTokskKbn3 = kbnLbl(2) : Me.lblTokskKbn4 = kbnLbl(3) : Me.lblTokskKbn5 = kbnLbl(4)
        Me.txtTokskKbn1 = kbnTxt(0) : Me.txtTokskKbn2 = kbnTxt(1) : Me.txtTokskKbn3 = kbnTxt(2) : Me.txtTokskKbn4 = kbnTxt(3) : Me.txtTokskKbn5 = kbnTxt(4)
        y += C_ROW
        '得意先分類１～５
        Me.Label28 = NewTitle(p, "Label28", "得意先分類１", 6, y + 3, 90)
        Me.lblTokskBnrNm1 = NewValueLabel(p, "lblTokskBnrNm1", 172, y, 250)
        Me.txtTokskBnrCd1 = NewCdBox(p, "txtTokskBnrCd1", Ctl_GcCdBox.CdBoxMstType.TokskBnr1, Me.lblTokskBnrNm1, 98, y, 70, 10)
        y += C_ROW
        Me.Label29 = NewTitle(p, "Label29", "得意先分類２", 6, y + 3, 90)
        Me.lblTokskBnrNm2 = NewValueLabel(p, "lblTokskBnrNm2", 172, y, 250)
        Me.txtTokskBnrCd2 = NewCdBox(p, "txtTokskBnrCd2", Ctl_GcCdBox.CdBoxMstType.TokskBnr2, Me.lblTokskBnrNm2, 98, y, 70, 11)
        y += C_ROW
        Me.Label30 = NewTitle(p, "Label30", "得意先分類３", 6, y + 3, 90)
        Me.lblTokskBnrNm3 = NewValueLabel(p, "lblTokskBnrNm3", 172, y, 250)
        Me.txtTokskBnrCd3 = NewCdBox(p, "txtTokskBnrCd3", Ctl_GcCdBox.CdBoxMstType.TokskBnr3, Me.lblTokskBnrNm3, 98, y, 70, 12)
        y += C_ROW
        Me.Label31 = NewTitle(p, "Label31", "得意先分類４", 6, y + 3, 90)
        Me.lblTokskBnrNm4 = NewValueLabel(p, "lblTokskBnrNm4", 172, y, 250)
        Me.txtTokskBnrCd4 = NewCdBox(p, "txtTokskBnrCd4", Ctl_GcCdBox.CdBoxMstType.TokskBnr4, Me.lblTokskBnrNm4, 98, y, 70, 13)
        y += C_ROW
        Me.Label32 = NewTitle(p, "Label32", "得意先分類５", 6, y + 3, 90)
        Me.lblTokskBnrNm5 = NewValueLabel(p, "lblTokskBnrNm5", 172, y, 250)
        Me.txtTokskBnrCd5 = NewCdBox(p, "txtTokskBnrCd5", Ctl_GcCdBox.CdBoxMstType.TokskBnr5, Me.lblTokskBnrNm5, 98, y, 70, 14)
    End Sub

    ''' <summary>請求（Panel8）：請求先、入金グループ、締切形式と締日・回収方法、与信、請求の状況、予定確認</summary>
    Private Sub InitKobetuSeikyu()
        Dim p As Panel = NewPanel(Me.pnlKobetuBody, "Panel8", 618, 4, 330, 472, 2, True)
        Me.Panel8 = p
        Me.Label90 = NewHeading(p, "Label90", "請求")
        Dim y As Integer = 22
        Me.ParentCheck = NewCheck(p, "ParentCheck", "請求先として使用", 6, 160, 0)
        Me.ParentCheck.Top = y
        y += C_ROW
        Me.Label33 = NewTitle(p, "Label33", "請求先", 6, y + 3, 90)
        Me.BillingCustomerCodeBox = NewCdBox(p, "BillingCustomerCodeBox", Ctl_GcCdBox.CdBoxMstType.Seqsk, Nothing, 98, y, 120, 1)
        Me.BillingCustomerCodeBox.orgNeedValidCheck = False
        y += C_ROW
        Me.lblSeqskRm = NewValueLabel(p, "lblSeqskRm", 98, y, 220)
        Me.BillingCustomerCodeBox.orgLabelRm = Me.lblSeqskRm
        y += C_ROW
        Me.Label75 = NewTitle(p, "Label75", "入金ｸﾞﾙｰﾌﾟ", 6, y + 3, 90)
        Me.cboNyukinGrpKbn = NewCombo(p, "cboNyukinGrpKbn", 98, y, 130, 2, False)
        y += C_ROW
        Me.Label34 = NewTitle(p, "Label34", "締切形式", 6, y + 3, 90)
        Me.pnlSime = NewPanel(p, "pnlSime", 98, y, 226, 24, 3, False)
        Me.radSimeTuki = NewRadio(Me.pnlSime, "radSimeTuki", "月締", 0, 60, 0)
        Me.radSimeSyu = NewRadio(Me.pnlSime, "radSimeSyu", "週締", 62, 60, 1)
        Me.radSimeTudo = NewRadio(Me.pnlSime, "radSimeTudo", "都度請求", 124, 100, 2)
        y += C_ROW
        Me.lblKaisyuTudo = NewTitle(p, "lblKaisyuTudo", "回収方法", 6, y + 3, 90)
        Me.PerInvoiceCollectionCodeBox = NewCdBox(p, "PerInvoiceCollectionCodeBox", Ctl_GcCdBox.CdBoxMstType.Kaisyu, Nothing, 98, y, 70, 4)
        y += C_ROW
        Me.Label35 = NewTitle(p, "Label35", "締日１", 6, y + 3, 90)
        Me.cboSimeYmd1 = NewCombo(p, "cboSimeYmd1", 98, y, 56, 5, True)
        Me.Label36 = NewTitle(p, "Label36", "回収方法", 166, y + 3, 64)
        Me.txtKaisyuCd1 = NewCdBox(p, "txtKaisyuCd1", Ctl_GcCdBox.CdBoxMstType.Kaisyu, Nothing, 232, y, 70, 6)
        y += C_ROW
        Me.Label37 = NewTitle(p, "Label37", "締日２", 6, y + 3, 90)
        Me.cboSimeYmd2 = NewCombo(p, "cboSimeYmd2", 98, y, 56, 7, True)
        Me.Label38 = NewTitle(p, "Label38", "回収方法", 166, y + 3, 64)
        Me.txtKaisyuCd2 = NewCdBox(p, "txtKaisyuCd2", Ctl_GcCdBox.CdBoxMstType.Kaisyu, Nothing, 232, y, 70, 8)
        y += C_ROW
        Me.Label39 = NewTitle(p, "Label39", "締日３", 6, y + 3, 90)
        Me.cboSimeYmd3 = NewCombo(p, "cboSimeYmd3", 98, y, 56, 9, True)
        Me.Label40 = NewTitle(p, "Label40", "回収方法", 166, y + 3, 64)
        Me.txtKaisyuCd3 = NewCdBox(p, "txtKaisyuCd3", Ctl_GcCdBox.CdBoxMstType.Kaisyu, Nothing, 232, y, 70, 10)
        y += C_ROW
        '中間決算・本決算の月日（先頭は空白の行）
        Me.Label41 = NewTitle(p, "Label41", "中間決算", 6, y + 3, 60)
        Me.cboChuketM = NewMonthDayCombo(p, "cboChuketM", 66, y, 12, 11)
        Me.Label42 = NewTitle(p, "Label42", "月", 116, y + 3, 16)
        Me.cboChuketD = NewMonthDayCombo(p, "cboChuketD", 132, y, 27, 12)
        Me.Label43 = NewTitle(p, "Label43", "日", 182, y + 3, 16)
        Me.Label44 = NewTitle(p, "Label44", "回収", 198, y + 3, 34)
        Me.txtChuketKaisyuCd = NewCdBox(p, "txtChuketKaisyuCd", Ctl_GcCdBox.CdBoxMstType.Kaisyu, Nothing, 232, y, 70, 13)
        y += C_ROW
        Me.Label45 = NewTitle(p, "Label45", "本決算", 6, y + 3, 60)
        Me.cboHonketM = NewMonthDayCombo(p, "cboHonketM", 66, y, 12, 14)
        Me.Label46 = NewTitle(p, "Label46", "月", 116, y + 3, 16)
        Me.cboHonketD = NewMonthDayCombo(p, "cboHonketD", 132, y, 27, 15)
        Me.Label47 = NewTitle(p, "Label47", "日", 182, y + 3, 16)
        Me.Label48 = NewTitle(p, "Label48", "回収", 198, y + 3, 34)
        Me.txtHonketKaisyuCd = NewCdBox(p, "txtHonketKaisyuCd", Ctl_GcCdBox.CdBoxMstType.Kaisyu, Nothing, 232, y, 70, 16)
        y += C_ROW
        '与信
        Me.DropDownButton7 = New DropDownButton()
        Me.DropDownButton8 = New DropDownButton()
        Me.Label49 = NewTitle(p, "Label49", "与信常備終了日", 6, y + 3, 110)
        Me.txtYsn_t_day = New Ctl_GcColorDate(Me.components)
        Place(p, Me.txtYsn_t_day, "txtYsn_t_day", 118, y, 120, 17)
        Me.txtYsn_t_day.SideButtons.Add(Me.DropDownButton7)
        y += C_ROW
        Me.Label50 = NewTitle(p, "Label50", "与信常備限度額", 6, y + 3, 110)
        Me.txtYsn_t_gak = NewNum(p, "txtYsn_t_gak", 118, y, 130, 18, 0, 9999999999D)
        y += C_ROW
        Me.Label51 = NewTitle(p, "Label51", "与信臨時終了日", 6, y + 3, 110)
        Me.txtYsn_r_day = New Ctl_GcColorDate(Me.components)
        Place(p, Me.txtYsn_r_day, "txtYsn_r_day", 118, y, 120, 19)
        Me.txtYsn_r_day.SideButtons.Add(Me.DropDownButton8)
        y += C_ROW
        Me.Label52 = NewTitle(p, "Label52", "与信臨時限度額", 6, y + 3, 110)
        Me.txtYsn_r_gak = NewNum(p, "txtYsn_r_gak", 118, y, 130, 20, 0, 9999999999D)
        y += C_ROW
        '請求の状況と予定確認
        Me.lblSeiqSim = NewValueLabel(p, "lblSeiqSim", 6, y, 316)
        y += C_ROW
        Me.lblSeiqKakutei = NewValueLabel(p, "lblSeiqKakutei", 6, y, 316)
        y += C_ROW
        Me.btnYoteiKakunin = NewButton(p, "btnYoteiKakunin", "予定確認", 6, y, 100, 21)
    End Sub

    ''' <summary>取引条件（Panel9）：税、単価、帳票、運送・送付、手数料・手形、口座、相殺、会計ソフトの補助</summary>
    Private Sub InitKobetuTorihiki()
        Dim p As Panel = NewPanel(Me.pnlKobetuBody, "Panel9", 952, 4, 284, 472, 3, True)
        Me.Panel9 = p
        Me.Label91 = NewHeading(p, "Label91", "取引条件")
        Dim y As Integer = 22
        Me.Label53 = NewTitle(p, "Label53", "税処理区分", 6, y + 3, 88)
        Me.cboTaxProcFl = NewCombo(p, "cboTaxProcFl", 96, y, 150, 0, True)
        y += C_ROW
        Me.Label54 = NewTitle(p, "Label54", "税端数区分", 6, y + 3, 88)
        Me._taxRoundingCombo = NewCombo(p, "_taxRoundingCombo", 96, y, 100, 1, True)
        y += C_ROW
        Me.Label55 = NewTitle(p, "Label55", "金額端数区分", 6, y + 3, 88)
        Me._amountRoundingCombo = NewCombo(p, "_amountRoundingCombo", 96, y, 100, 2, True)
        y += C_ROW
        Me.Label56 = NewTitle(p, "Label56", "単価種類", 6, y + 3, 88)
        Me.cboTkaSyurui = NewCombo(p, "cboTkaSyurui", 96, y, 130, 3, True)
        y += C_ROW
        Me.Label57 = NewTitle(p, "Label57", "単価掛率", 6, y + 3, 88)
        Me.txtTkaKakeRate = NewNum(p, "txtTkaKakeRate", 96, y, 60, 4, 0, 999D)
        Me.Label58 = NewTitle(p, "Label58", "％", 160, y + 3, 20)
        y += C_ROW
        Me.Label59 = NewTitle(p, "Label59", "ご担当者", 6, y + 3, 88)
        Me.txtGotantou = NewText(p, "txtGotantou", 96, y, 180, 5)
        y += C_ROW
        Me.Label60 = NewTitle(p, "Label60", "納品書種類", 6, y + 3, 88)
        Me._invoicePrintCombo = NewCombo(p, "_invoicePrintCombo", 96, y, 130, 6, True)
        y += C_ROW
        Me.Label61 = NewTitle(p, "Label61", "即時発行区分", 6, y + 3, 88)
        Me.cboSokudenFl = NewCombo(p, "cboSokudenFl", 96, y, 130, 7, True)
        y += C_ROW
        Me.Label64 = NewTitle(p, "Label64", "請求書種類", 6, y + 3, 88)
        Me._sealPrintCombo = NewCombo(p, "_sealPrintCombo", 96, y, 130, 8, True)
        '見積書・外貨受注書・現掛区分の欄は使わない
        Me.Label65 = NewTitle(p, "Label65", "見積書", 6, y + 3, 88)
        Me.Label65.Visible = False
        Me.cboMitPrnFl = NewCombo(p, "cboMitPrnFl", 230, y, 40, 9, True)
        Me.cboMitPrnFl.Visible = False
        Me.Label66 = NewTitle(p, "Label66", "外貨受注書", 6, y + 3, 88)
        Me.Label66.Visible = False
        Me.cboGaiJyuPrnFl = NewCombo(p, "cboGaiJyuPrnFl", 230, y, 40, 10, True)
        Me.cboGaiJyuPrnFl.Visible = False
        Me.Label71 = NewTitle(p, "Label71", "現掛区分", 6, y + 3, 88)
        Me.Label71.Visible = False
        Me.cboGenkakeFl = NewCombo(p, "cboGenkakeFl", 230, y, 40, 11, True)
        Me.cboGenkakeFl.Visible = False
        y += C_ROW
        Me.lblUnsou = NewTitle(p, "lblUnsou", "運送会社", 6, y + 3, 88)
        Me.lblUnsouRm = NewValueLabel(p, "lblUnsouRm", 160, y, 116)
        Me.txtUnsouCd = NewCdBox(p, "txtUnsouCd", Ctl_GcCdBox.CdBoxMstType.Unsou, Me.lblUnsouRm, 96, y, 60, 12)
        y += C_ROW
        Me.lblSoufu = NewTitle(p, "lblSoufu", "送付元", 6, y + 3, 88)
        Me.lblSoufuRm = NewValueLabel(p, "lblSoufuRm", 160, y, 116)
        Me.txtSoufuCd = NewCdBox(p, "txtSoufuCd", Ctl_GcCdBox.CdBoxMstType.Soufu, Me.lblSoufuRm, 96, y, 60, 13)
        y += C_ROW
        Me.Label73 = NewTitle(p, "Label73", "手数料負担区分", 6, y + 3, 88)
        Me.cboTesuuryoFl = NewCombo(p, "cboTesuuryoFl", 96, y, 80, 14, True)
        y += C_ROW
        Me.Label74 = NewTitle(p, "Label74", "手形ｻｲﾄ", 6, y + 3, 88)
        Me.txtTegataSite = NewNum(p, "txtTegataSite", 96, y, 50, 15, 0, 999D)
        Me.Label77 = NewTitle(p, "Label77", "日", 150, y + 3, 20)
        y += C_ROW
        Me.Label78 = NewTitle(p, "Label78", "取引口座", 6, y + 3, 88)
        Me.lblKozaNm = NewValueLabel(p, "lblKozaNm", 160, y, 116)
        Me.BankAccountCodeBox = NewCdBox(p, "BankAccountCodeBox", Ctl_GcCdBox.CdBoxMstType.Koza, Nothing, 96, y, 60, 16)
        Me.BankAccountCodeBox.orgLabelNm1 = Me.lblKozaNm
        y += C_ROW
        Me.Label79 = NewTitle(p, "Label79", "相殺仕入先", 6, y + 3, 88)
        Me.lblSousaiSirskRm = NewValueLabel(p, "lblSousaiSirskRm", 180, y, 96)
        Me.txtSousaiSirskCd = NewCdBox(p, "txtSousaiSirskCd", Ctl_GcCdBox.CdBoxMstType.Sirsk, Me.lblSousaiSirskRm, 96, y, 80, 17)
        y += C_ROW
        '会計ソフトの補助（使う会計ソフトのものだけ表示する）
        Me._yayoiSlipLabel = NewTitle(p, "_yayoiSlipLabel", "弥生補助", 6, y + 3, 88)
        Me.YayoiSubsidiaryText = NewText(p, "YayoiSubsidiaryText", 96, y, 180, 18)
        y += C_ROW
        Me.lblBugyoTorisk = NewTitle(p, "lblBugyoTorisk", "奉行取引先", 6, y + 3, 88)
        Me.txtBugyoTorisk = NewText(p, "txtBugyoTorisk", 96, y, 130, 19)
        Me.txtBugyoTorisk.Format = "9"
        y += C_ROW
        Me.lblDaijinHjo = NewTitle(p, "lblDaijinHjo", "大蔵大臣補助", 6, y + 3, 88)
        Me.TreasurySubsidiaryText = NewText(p, "TreasurySubsidiaryText", 96, y, 60, 20)
        Me.TreasurySubsidiaryText.Format = "9"
        y += C_ROW
        '国内・海外と通貨の欄は使わない
        Me.Label80 = NewTitle(p, "Label80", "国内・海外", 6, y + 3, 88)
        Me.Label80.Visible = False
        Me.pnlGaikoku = NewPanel(p, "pnlGaikoku", 96, y, 130, 24, 21, False)
        Me.pnlGaikoku.Visible = False
        Me.radGaikoku_No = NewRadio(Me.pnlGaikoku, "radGaikoku_No", "国内", 0, 60, 0)
        Me.radGaikoku_Yes = NewRadio(Me.pnlGaikoku, "radGaikoku_Yes", "海外", 62, 60, 1)
        Me.Label94 = NewTitle(p, "Label94", "通貨", 6, y + 3, 88)
        Me.Label94.Visible = False
        Me.txtTukaCd = New Ctl_GcCdBox(Me.components)
        Place(p, Me.txtTukaCd, "txtTukaCd", 230, y, 46, 22)
        Me.txtTukaCd.orgNeedValidCheck = False
        Me.txtTukaCd.orgNeedKeyDownSansyo = False
        Me.txtTukaCd.Visible = False
    End Sub

    ''' <summary>振込・振替依頼（Panel11）：振込依頼人名と、FB 振替依頼の引落口座（pnlFurikae）</summary>
    Private Sub InitKobetuFurikae()
        Dim p As Panel = NewPanel(Me.pnlKobetuBody, "Panel11", 618, 480, 618, 190, 4, True)
        Me.Panel11 = p
        Me.Label92 = NewHeading(p, "Label92", "振込・振替依頼")
        Me.lblTitle_IraininNm = NewTitle(p, "lblTitle_IraininNm", "振込依頼人名", 6, 25, 100)
        Me.txtIraininNm = NewText(p, "txtIraininNm", 108, 22, 330, 0)
        Me.txtIraininNm.Format = "Aa9#@K"

        Me.pnlFurikae = NewPanel(p, "pnlFurikae", 0, 48, 614, 138, 1, False)
        Dim f As Panel = Me.pnlFurikae
        Dim y As Integer = 2
        Me.AutoDebitRequiredCheck = NewCheck(f, "AutoDebitRequiredCheck", "FB振替依頼", 6, 110, 0)
        Me.AutoDebitRequiredCheck.Top = y
        Me.Label82 = NewTitle(f, "Label82", "引落口座指定", 130, y + 3, 90)
        Me.pnlJidoHikiKozaFl = NewPanel(f, "pnlJidoHikiKozaFl", 222, y, 260, 24, 1, False)
        Me.radJidoHikiKozaFl_KozaCd = NewRadio(Me.pnlJidoHikiKozaFl, "radJidoHikiKozaFl_KozaCd", "取引口座を使用", 0, 128, 0)
        Me.radJidoHikiKozaFl_Toksk = NewRadio(Me.pnlJidoHikiKozaFl, "radJidoHikiKozaFl_Toksk", "得意先で設定", 130, 128, 1)
        y += C_ROW
        Me.Label83 = NewTitle(f, "Label83", "引落銀行", 6, y + 3, 90)
        Me.txtJidoBankCd = NewText(f, "txtJidoBankCd", 98, y, 50, 2)
        Me.txtJidoBankCd.Format = "9"
        Me.txtJidoBankNm = NewText(f, "txtJidoBankNm", 152, y, 160, 3)
        Me.txtJidoBankNm.Format = "Aa9#@K"
        Me.Label85 = NewTitle(f, "Label85", "引落支店", 322, y + 3, 66)
        Me.txtJidoSitenCd = NewText(f, "txtJidoSitenCd", 390, y, 40, 4)
        Me.txtJidoSitenCd.Format = "9"
        Me.txtJidoSitenNm = NewText(f, "txtJidoSitenNm", 434, y, 160, 5)
        Me.txtJidoSitenNm.Format = "Aa9#@K"
        y += C_ROW
        Me.Label86 = NewTitle(f, "Label86", "口座種別", 6, y + 3, 90)
        Me.pnlJidoKozaSyu = NewPanel(f, "pnlJidoKozaSyu", 98, y, 130, 24, 6, False)
        Me.radJidoKozaSyu_Futu = NewRadio(Me.pnlJidoKozaSyu, "radJidoKozaSyu_Futu", "普通", 0, 60, 0)
        Me.radJidoKozaSyu_Toza = NewRadio(Me.pnlJidoKozaSyu, "radJidoKozaSyu_Toza", "当座", 62, 60, 1)
        Me.Label87 = NewTitle(f, "Label87", "口座番号", 322, y + 3, 66)
        Me.txtJidoKozaNo = NewText(f, "txtJidoKozaNo", 390, y, 80, 7)
        Me.txtJidoKozaNo.Format = "9"
        y += C_ROW
        Me.Label88 = NewTitle(f, "Label88", "口座名義", 6, y + 3, 90)
        Me.txtJidoMeigi = NewText(f, "txtJidoMeigi", 98, y, 300, 8)
        Me.txtJidoMeigi.Format = "Aa9#@K"
        y += C_ROW
        Me.Label84 = NewTitle(f, "Label84", "（銀行ｺｰﾄﾞ4桁、支店ｺｰﾄﾞ3桁、口座番号7桁、名称と名義は半角）", 98, y + 3, 500)
    End Sub

    ''' <summary>月（1～12）または日（1～27、末日 99）の 2 桁のコンボ。先頭は空白（指定なし）</summary>
    Private Function NewMonthDayCombo(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                                      ByVal PI_Max As Integer, ByVal PI_TabIndex As Integer) As Ctl_GcColorCombo
        Dim cbo As Ctl_GcColorCombo = NewCombo(PI_Parent, PI_Name, PI_X, PI_Y, 48, PI_TabIndex, True)
        cbo.AddList("  ", "  ")
        For i As Integer = 1 To PI_Max
            cbo.AddList(i.ToString("00"), i.ToString("00"))
        Next
        If PI_Max <> 12 Then cbo.AddList("99", "99")
        Return cbo
    End Function
#End Region

#Region "部品の配置"
    Private Shared Sub Place(ByVal PI_Parent As Control, ByVal PI_Ctl As Control, ByVal PI_Name As String,
                             ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Width As Integer, ByVal PI_TabIndex As Integer)
        PI_Ctl.Name = PI_Name
        PI_Ctl.Location = New Point(PI_X, PI_Y)
        PI_Ctl.Size = New Size(PI_Width, 22)
        PI_Ctl.TabIndex = PI_TabIndex
        PI_Parent.Controls.Add(PI_Ctl)
    End Sub

    Private Function NewText(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                             ByVal PI_Width As Integer, ByVal PI_TabIndex As Integer) As Ctl_GcColorText
        Dim txt As New Ctl_GcColorText(Me.components)
        Place(PI_Parent, txt, PI_Name, PI_X, PI_Y, PI_Width, PI_TabIndex)
        Return txt
    End Function

    ''' <summary>数値の欄：PI_Min～PI_Max の整数、3 桁区切りで表示</summary>
    Private Function NewNum(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                            ByVal PI_Width As Integer, ByVal PI_TabIndex As Integer, ByVal PI_Min As Decimal, ByVal PI_Max As Decimal) As Ctl_GcColorNum
        Dim num As New Ctl_GcColorNum(Me.components)
        Place(PI_Parent, num, PI_Name, PI_X, PI_Y, PI_Width, PI_TabIndex)
        num.orgMinValue = PI_Min
        num.orgMaxValue = PI_Max
        num.SetInputFields(PI_Max.ToString("0").Length, 0, "")
        num.SetDisplayFields(0, ",")
        num.orgInvalidValueAction = ValueProcessOption.Error
        num.ContentAlignment = ContentAlignment.MiddleRight
        Return num
    End Function

    ''' <summary>コンボ。PI_List が True なら一覧から選ぶだけ</summary>
    Private Function NewCombo(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                              ByVal PI_Width As Integer, ByVal PI_TabIndex As Integer, ByVal PI_List As Boolean) As Ctl_GcColorCombo
        Dim cbo As New Ctl_GcColorCombo(Me.components)
        Place(PI_Parent, cbo, PI_Name, PI_X, PI_Y, PI_Width, PI_TabIndex)
        If PI_List Then cbo.DropDownStyle = ComboBoxStyle.DropDownList
        Return cbo
    End Function

    ''' <summary>マスタのコードの欄（名称を PI_Label に出す）</summary>
    Private Function NewCdBox(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_Mst As Ctl_GcCdBox.CdBoxMstType, ByVal PI_Label As Label,
                              ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Width As Integer, ByVal PI_TabIndex As Integer) As Ctl_GcCdBox
        Dim cd As New Ctl_GcCdBox(Me.components)
        Place(PI_Parent, cd, PI_Name, PI_X, PI_Y, PI_Width, PI_TabIndex)
        cd.orgTargetMaster = PI_Mst
        cd.orgLabelRm = PI_Label
        cd.Format = gusrEditerCharSet_MstCd.Format
        cd.ImeMode = gusrEditerCharSet_MstCd.ImeMode
        Return cd
    End Function

    Private Shared Function NewCheck(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_Text As String, ByVal PI_X As Integer,
                                     ByVal PI_Width As Integer, ByVal PI_TabIndex As Integer) As Ctl_ColorCheck
        Dim chk As New Ctl_ColorCheck()
        Place(PI_Parent, chk, PI_Name, PI_X, 1, PI_Width, PI_TabIndex)
        chk.Text = PI_Text
        Return chk
    End Function

    Private Shared Function NewRadio(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_Text As String, ByVal PI_X As Integer,
                                     ByVal PI_Width As Integer, ByVal PI_TabIndex As Integer) As Ctl_ColorRadio
        Dim rad As New Ctl_ColorRadio()
        Place(PI_Parent, rad, PI_Name, PI_X, 1, PI_Width, PI_TabIndex)
        rad.Text = PI_Text
        Return rad
    End Function

    Private Shared Function NewButton(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_Text As String, ByVal PI_X As Integer,
                                      ByVal PI_Y As Integer, ByVal PI_Width As Integer, ByVal PI_TabIndex As Integer) As Button
        Dim btn As New Button()
        Place(PI_Parent, btn, PI_Name, PI_X, PI_Y, PI_Width, PI_TabIndex)
        btn.Height = 24
        btn.Text = PI_Text
        btn.UseVisualStyleBackColor = True
        Return btn
    End Function

    ''' <summary>項目名</summary>
    Private Shared Function NewTitle(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_Text As String,
                                     ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Width As Integer) As Label
        Dim lbl As New Label()
        lbl.Name = PI_Name
        lbl.Text = PI_Text
        lbl.Location = New Point(PI_X, PI_Y)
        lbl.Size = New Size(PI_Width, 18)
        PI_Parent.Controls.Add(lbl)
        Return lbl
    End Function

    ''' <summary>欄の見出し（左上）</summary>
    Private Shared Function NewHeading(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_Text As String) As Label
        Dim lbl As Label = NewTitle(PI_Parent, PI_Name, PI_Text, 2, 2, PI_Parent.Width - 6)
        lbl.BackColor = Color.LightSteelBlue
        lbl.ForeColor = Color.Navy
        Return lbl
    End Function

    ''' <summary>表示だけの値（枠付き）</summary>
    Private Shared Function NewValueLabel(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                                          ByVal PI_Width As Integer) As Label
        Dim lbl As New Label()
        lbl.Name = PI_Name
        lbl.BorderStyle = BorderStyle.FixedSingle
        lbl.TextAlign = ContentAlignment.MiddleLeft
        lbl.Location = New Point(PI_X, PI_Y)
        lbl.Size = New Size(PI_Width, 22)
        PI_Parent.Controls.Add(lbl)
        Return lbl
    End Function

    ''' <summary>パネル（PI_Parent が Nothing なら置かない）</summary>
    Private Shared Function NewPanel(ByVal PI_Parent As Control, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                                     ByVal PI_Width As Integer, ByVal PI_Height As Integer, ByVal PI_TabIndex As Integer, ByVal PI_Border As Boolean) As Panel
        Dim pnl As New Panel()
        pnl.Name = PI_Name
        pnl.Location = New Point(PI_X, PI_Y)
        pnl.Size = New Size(PI_Width, PI_Height)
        pnl.TabIndex = PI_TabIndex
        If PI_Border Then pnl.BorderStyle = BorderStyle.FixedSingle
        If PI_Parent IsNot Nothing Then PI_Parent.Controls.Add(pnl)
        Return pnl
    End Function
#End Region

End Class

/*
 * Builds the LU06 condition dialog in code: five tab pages, output and printer rows below them,
 * and OK/Cancel buttons. InitializeComponent creates each control through small factory helpers
 * and places it with Row, which draws a caption label at a given point and lines the controls up
 * to its right. Tab order comes from the counter m_TabIdx, which InitializeComponent and Row raise
 * in creation order, so moving a Row call changes the tab order. Editors made by Txt, Cd, Num, Ymd
 * and Cbo are registered in components, which Dispose releases.
 */
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using MstType = MiteRio.Ctl_GcCdBox.CdBoxMstType;

namespace MiteRio
{
    /// <summary>
    /// 受注明細表　条件指定の画面：並び替え・集計、出力項目、受注条件、明細条件、分類条件のタブと、改ページ・
    /// デザインシート・プリンタ、OK・キャンセル。
    /// </summary>
    public partial class FRM_LU06_002
    {
        /// <summary>
        /// Created at field initialization so it already exists when InitializeComponent and the
        /// helpers pass it to editor constructors.
        /// </summary>
        private System.ComponentModel.IContainer components = new System.ComponentModel.Container();
        internal GrapeCity.Win.Editors.GcShortcut GcShortcut1;
        internal TabControl tab1;
        internal Button btnOk, btnCancel;

        // 並び替え・集計
        internal Ctl_GcColorCombo cboKey1, cboKey2, cboKey3;
        internal Ctl_ColorCheck chkGokeiOn1, chkGokeiOn2, chkGokeiOn3, chkSouGokeiOn, chkMeisaiMemoOn, chkZeiKomi;
        internal Label lblSyukeiType, lblLineCount;
        internal Ctl_ColorRadio radNouhinAll, radNouhinZan, radNouhinSumi;

        // 出力項目
        internal FpSpread spdOutputItem;
        internal Panel pnlKoumokuGoukei;
        internal Label lblKoumokuGoukei;

        // 受注条件
        internal Ctl_GcColorText txtJyuNoFr, txtJyuNoTo, txtGotantou, txtTokskTno, txtKenmei, txtTekiyou, txtMemo;
        internal Ctl_GcColorCombo cboJigyou;
        internal Ctl_GcCdBox txtBukaCd, txtTanCd, txtTokskCd, txtNounyuCd, txtTikuCd, txtInpman;
        internal Ctl_ColorRadio radTorihikiAll, radTorihikiKake, radTorihikiCash, radTorihikiMae;
        internal Ctl_GcColorDate txtChgYmdFr, txtChgYmdTo;

        // 明細条件
        internal Ctl_GcColorCombo cboDenkuRm, cboHinSyuRm, cboKazeiRm;
        internal Ctl_GcCdBox txtSoukoCd, txtHinCdFr, txtHinCdTo, txtSirskCd;
        internal Ctl_GcColorText txtHinmei, txtKikaku, txtLotNoFr, txtLotNoTo, txtLotRenbanFr, txtLotRenbanTo, txtBikou;
        internal Ctl_GcColorNum txtIriSurFr, txtIriSurTo, txtCaseSurFr, txtCaseSurTo, txtJurFr, txtJurTo, txtSurFr, txtSurTo, txtTankaFr, txtTankaTo, txtKinFr, txtKinTo;
        internal Ctl_GcColorDate txtSellbyYmdFr, txtSellByYmdTo;
        internal Ctl_ColorRadio radMarkAll, radMarkAri, radMarkNasi;

        // 分類条件
        internal Ctl_GcColorText txtTokskKbn1, txtTokskKbn2, txtTokskKbn3, txtTokskKbn4, txtTokskKbn5, txtTokSime;
        internal Ctl_GcCdBox txtTokBnrCd1, txtTokBnrCd2, txtTokBnrCd3, txtTokBnrCd4, txtTokBnrCd5, txtTokBukaCd, txtTokTanCd;
        internal Ctl_GcColorCombo cboTokJigyou;
        internal Ctl_ColorCheck chkLotFl_Normal, chkLotFl_Lot;
        internal Ctl_GcColorText txtHinKbn1, txtHinKbn2, txtHinKbn3, txtHinKbn4, txtHinKbn5;
        internal Ctl_GcCdBox txtHinBnrCd1, txtHinBnrCd2, txtHinBnrCd3, txtHinBnrCd4, txtHinBnrCd5, txtHinBnrCd6;

        // 出力
        internal Ctl_ColorCheck chkKaiPage;
        internal Ctl_GcColorText txtDesignSheetNm;
        internal Ctl_GcColorCombo cboPrinter;

        /// <summary>
        /// Background colour of every caption label that Row creates.
        /// </summary>
        private static readonly Color C_TITLE_COLOR = Color.FromArgb(153, 221, 187);
        private static readonly Color C_BUTTON_COLOR = Color.FromArgb(51, 153, 153);
        /// <summary>
        /// Next TabIndex to hand out. It starts at 0 and rises by one for tab1, spdOutputItem, each
        /// control given to Row, and each button.
        /// </summary>
        private int m_TabIdx;

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Releases the editors and GcShortcut1 that were created with components; this
                // runs only on an explicit dispose, not from the finalizer.
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Controls must be created in this order because m_TabIdx gives the tab order.
        /// pnlKoumokuGoukei is added to pgItem before spdOutputItem, so it sits in front of the
        /// spread when it is made visible. The bottom rows use the form itself as the parent.
        /// </summary>
        private void InitializeComponent()
        {
            GcShortcut1 = new GrapeCity.Win.Editors.GcShortcut(components);
            SuspendLayout();
            tab1 = new TabControl { Name = "tab1", Location = new Point(8, 8), Size = new Size(784, 450), TabIndex = m_TabIdx++ };
            TabPage pgSort = Page("並び替え・集計"), pgItem = Page("出力項目"), pgJyu = Page("受注条件"), pgMei = Page("明細条件"), pgBnr = Page("分類条件");

            // 並び替え・集計
            Row(pgSort, "並べ替え１", 12, 12, cboKey1 = Cbo("cboKey1", 160), chkGokeiOn1 = Chk("chkGokeiOn1", "小計"));
            Row(pgSort, "並べ替え２", 12, 40, cboKey2 = Cbo("cboKey2", 160), chkGokeiOn2 = Chk("chkGokeiOn2", "小計"));
            Row(pgSort, "並べ替え３", 12, 68, cboKey3 = Cbo("cboKey3", 160), chkGokeiOn3 = Chk("chkGokeiOn3", "小計"));
            Row(pgSort, "総合計", 12, 96, chkSouGokeiOn = Chk("chkSouGokeiOn", "出力する"));
            Row(pgSort, "集計", 12, 132, lblSyukeiType = new Label { Name = "lblSyukeiType", Size = new Size(100, 21), TextAlign = ContentAlignment.MiddleLeft });
            Row(pgSort, "形式", 12, 160, lblLineCount = new Label { Name = "lblLineCount", Size = new Size(100, 21), TextAlign = ContentAlignment.MiddleLeft });
            Row(pgSort, "明細", 12, 188, chkMeisaiMemoOn = Chk("chkMeisaiMemoOn", "明細メモを出力する"), chkZeiKomi = Chk("chkZeiKomi", "税込"));
            Row(pgSort, "納品状況", 12, 224, Grp("pnlNouhin", radNouhinAll = Rad("radNouhinAll", "全て"),
                radNouhinZan = Rad("radNouhinZan", "受注残"), radNouhinSumi = Rad("radNouhinSumi", "売上済み")));

            // 出力項目（合計表では項目合計の表示で覆う）
            spdOutputItem = new FpSpread { Name = "spdOutputItem", Dock = DockStyle.Fill, TabIndex = m_TabIdx++ };
            spdOutputItem.Sheets.Add(new SheetView { SheetName = "１行形式", RowCount = 1, ColumnCount = 0 });
            spdOutputItem.Sheets.Add(new SheetView { SheetName = "２行形式", RowCount = 2, ColumnCount = 0 });
            lblKoumokuGoukei = new Label { Name = "lblKoumokuGoukei", Text = "合計表は項目ごとの合計を出力します", TextAlign = ContentAlignment.MiddleCenter };
            pnlKoumokuGoukei = new Panel { Name = "pnlKoumokuGoukei", Visible = false };
            pnlKoumokuGoukei.Controls.Add(lblKoumokuGoukei);
            pgItem.Controls.Add(pnlKoumokuGoukei);
            pgItem.Controls.Add(spdOutputItem);

            // 受注条件
            Row(pgJyu, "受注No", 12, 12, txtJyuNoFr = Txt("txtJyuNoFr", 90), Kara(), txtJyuNoTo = Txt("txtJyuNoTo", 90));
            Row(pgJyu, "事業所", 12, 38, cboJigyou = Cbo("cboJigyou", 160));
            Row(pgJyu, "部課", 12, 64, txtBukaCd = Cd("txtBukaCd", MstType.Buka));
            Row(pgJyu, "担当者", 12, 90, txtTanCd = Cd("txtTanCd", MstType.Tanto));
            Row(pgJyu, "得意先", 12, 116, txtTokskCd = Cd("txtTokskCd", MstType.Toksk));
            Row(pgJyu, "納入先", 12, 142, txtNounyuCd = Cd("txtNounyuCd", MstType.Nounyu));
            Row(pgJyu, "地区", 12, 168, txtTikuCd = Cd("txtTikuCd", MstType.Tiku));
            Row(pgJyu, "入力者", 12, 194, txtInpman = Cd("txtInpman", MstType.Tanto));
            Row(pgJyu, "更新日", 12, 220, txtChgYmdFr = Ymd("txtChgYmdFr"), Kara(), txtChgYmdTo = Ymd("txtChgYmdTo"));
            Row(pgJyu, "取引", 12, 246, Grp("pnlTorihiki", radTorihikiAll = Rad("radTorihikiAll", "全て"), radTorihikiKake = Rad("radTorihikiKake", "掛"),
                radTorihikiCash = Rad("radTorihikiCash", "現金"), radTorihikiMae = Rad("radTorihikiMae", "前受")));
            Row(pgJyu, "御担当", 400, 12, txtGotantou = Txt("txtGotantou", 200), Fukumu());
            Row(pgJyu, "注文No", 400, 38, txtTokskTno = Txt("txtTokskTno", 200), Fukumu());
            Row(pgJyu, "件名", 400, 64, txtKenmei = Txt("txtKenmei", 200), Fukumu());
            Row(pgJyu, "摘要", 400, 90, txtTekiyou = Txt("txtTekiyou", 200), Fukumu());
            Row(pgJyu, "メモ", 400, 116, txtMemo = Txt("txtMemo", 200), Fukumu());

            // 明細条件
            Row(pgMei, "伝区", 12, 12, cboDenkuRm = Cbo("cboDenkuRm", 140));
            Row(pgMei, "倉庫", 12, 38, txtSoukoCd = Cd("txtSoukoCd", MstType.Souko));
            Row(pgMei, "商品", 12, 64, txtHinCdFr = Cd("txtHinCdFr", MstType.Hin));
            Row(pgMei, "～", 12, 90, txtHinCdTo = Cd("txtHinCdTo", MstType.Hin));
            Row(pgMei, "品名", 12, 116, txtHinmei = Txt("txtHinmei", 200), Fukumu());
            Row(pgMei, FK01.gstrKIKAKU_TITLE, 12, 142, txtKikaku = Txt("txtKikaku", 200), Fukumu());
            Row(pgMei, "品種", 12, 168, cboHinSyuRm = Cbo("cboHinSyuRm", 140));
            Row(pgMei, "課税", 12, 194, cboKazeiRm = Cbo("cboKazeiRm", 140));
            Row(pgMei, "仕入先", 12, 220, txtSirskCd = Cd("txtSirskCd", MstType.Sirsk));
            Row(pgMei, "備考", 12, 246, txtBikou = Txt("txtBikou", 200), Fukumu());
            Row(pgMei, "マーク", 12, 272, Grp("pnlMark", radMarkAll = Rad("radMarkAll", "全て"), radMarkAri = Rad("radMarkAri", "あり"), radMarkNasi = Rad("radMarkNasi", "なし")));
            Row(pgMei, "入数", 420, 12, txtIriSurFr = Num("txtIriSurFr"), Kara(), txtIriSurTo = Num("txtIriSurTo"));
            Row(pgMei, "ケース数", 420, 38, txtCaseSurFr = Num("txtCaseSurFr"), Kara(), txtCaseSurTo = Num("txtCaseSurTo"));
            Row(pgMei, "重量", 420, 64, txtJurFr = Num("txtJurFr"), Kara(), txtJurTo = Num("txtJurTo"));
            Row(pgMei, "数量", 420, 90, txtSurFr = Num("txtSurFr"), Kara(), txtSurTo = Num("txtSurTo"));
            Row(pgMei, "単価", 420, 116, txtTankaFr = Num("txtTankaFr"), Kara(), txtTankaTo = Num("txtTankaTo"));
            Row(pgMei, "金額", 420, 142, txtKinFr = Num("txtKinFr"), Kara(), txtKinTo = Num("txtKinTo"));
            Row(pgMei, "LotNo", 420, 168, txtLotNoFr = Txt("txtLotNoFr", 90), Kara(), txtLotNoTo = Txt("txtLotNoTo", 90));
            Row(pgMei, "Lot連番", 420, 194, txtLotRenbanFr = Txt("txtLotRenbanFr", 90), Kara(), txtLotRenbanTo = Txt("txtLotRenbanTo", 90));
            Row(pgMei, "賞味期限", 420, 220, txtSellbyYmdFr = Ymd("txtSellbyYmdFr"), Kara(), txtSellByYmdTo = Ymd("txtSellByYmdTo"));
            txtLotRenbanFr.Format = "9";
            txtLotRenbanTo.Format = "9";

            // 分類条件（見出しは運用設定の名称）
            Row(pgBnr, FK01.gstrTOKSK_KBN1, 12, 12, txtTokskKbn1 = Txt("txtTokskKbn1", 60));
            Row(pgBnr, FK01.gstrTOKSK_KBN2, 12, 38, txtTokskKbn2 = Txt("txtTokskKbn2", 60));
            Row(pgBnr, FK01.gstrTOKSK_KBN3, 12, 64, txtTokskKbn3 = Txt("txtTokskKbn3", 60));
            Row(pgBnr, FK01.gstrTOKSK_KBN4, 12, 90, txtTokskKbn4 = Txt("txtTokskKbn4", 60));
            Row(pgBnr, FK01.gstrTOKSK_KBN5, 12, 116, txtTokskKbn5 = Txt("txtTokskKbn5", 60));
            Row(pgBnr, "得意先分類１", 12, 142, txtTokBnrCd1 = Cd("txtTokBnrCd1", MstType.TokskBnr1));
            Row(pgBnr, "得意先分類２", 12, 168, txtTokBnrCd2 = Cd("txtTokBnrCd2", MstType.TokskBnr2));
            Row(pgBnr, "得意先分類３", 12, 194, txtTokBnrCd3 = Cd("txtTokBnrCd3", MstType.TokskBnr3));
            Row(pgBnr, "得意先分類４", 12, 220, txtTokBnrCd4 = Cd("txtTokBnrCd4", MstType.TokskBnr4));
            Row(pgBnr, "得意先分類５", 12, 246, txtTokBnrCd5 = Cd("txtTokBnrCd5", MstType.TokskBnr5));
            Row(pgBnr, "締日", 12, 272, txtTokSime = Txt("txtTokSime", 40));
            Row(pgBnr, "得意先事業所", 12, 298, cboTokJigyou = Cbo("cboTokJigyou", 160));
            Row(pgBnr, "得意先部課", 12, 324, txtTokBukaCd = Cd("txtTokBukaCd", MstType.Buka));
            Row(pgBnr, "得意先担当者", 12, 350, txtTokTanCd = Cd("txtTokTanCd", MstType.Tanto));
            Row(pgBnr, "ロット管理", 12, 376, chkLotFl_Normal = Chk("chkLotFl_Normal", "通常品"), chkLotFl_Lot = Chk("chkLotFl_Lot", "ロット品"));
            Row(pgBnr, FK01.gstrHIN_KBN1, 400, 12, txtHinKbn1 = Txt("txtHinKbn1", 60));
            Row(pgBnr, FK01.gstrHIN_KBN2, 400, 38, txtHinKbn2 = Txt("txtHinKbn2", 60));
            Row(pgBnr, FK01.gstrHIN_KBN3, 400, 64, txtHinKbn3 = Txt("txtHinKbn3", 60));
            Row(pgBnr, FK01.gstrHIN_KBN4, 400, 90, txtHinKbn4 = Txt("txtHinKbn4", 60));
            Row(pgBnr, FK01.gstrHIN_KBN5, 400, 116, txtHinKbn5 = Txt("txtHinKbn5", 60));
            Row(pgBnr, FK01.gstrHIN_BNR1, 400, 142, txtHinBnrCd1 = Cd("txtHinBnrCd1", MstType.HinBnr1));
            Row(pgBnr, FK01.gstrHIN_BNR2, 400, 168, txtHinBnrCd2 = Cd("txtHinBnrCd2", MstType.HinBnr2));
            Row(pgBnr, FK01.gstrHIN_BNR3, 400, 194, txtHinBnrCd3 = Cd("txtHinBnrCd3", MstType.HinBnr3));
            Row(pgBnr, FK01.gstrHIN_BNR4, 400, 220, txtHinBnrCd4 = Cd("txtHinBnrCd4", MstType.HinBnr4));
            Row(pgBnr, FK01.gstrHIN_BNR5, 400, 246, txtHinBnrCd5 = Cd("txtHinBnrCd5", MstType.HinBnr5));
            Row(pgBnr, FK01.gstrHIN_BNR6, 400, 272, txtHinBnrCd6 = Cd("txtHinBnrCd6", MstType.HinBnr6));

            tab1.TabPages.AddRange(new TabPage[] { pgSort, pgItem, pgJyu, pgMei, pgBnr });
            Controls.Add(tab1);

            // 出力とボタン
            Row(this, "改ページ", 8, 468, chkKaiPage = Chk("chkKaiPage", "並べ替え１で改ページする"));
            Row(this, "デザインシート", 8, 494, txtDesignSheetNm = Txt("txtDesignSheetNm", 200));
            Row(this, "プリンタ", 8, 520, cboPrinter = Cbo("cboPrinter", 300));
            btnOk = new Button { Name = "btnOk", Text = "OK(F5)", Location = new Point(584, 516), Size = new Size(100, 30), TabIndex = m_TabIdx++, BackColor = C_BUTTON_COLOR, ForeColor = Color.White, UseVisualStyleBackColor = false };
            btnCancel = new Button { Name = "btnCancel", Text = "ｷｬﾝｾﾙ(Esc)", Location = new Point(690, 516), Size = new Size(100, 30), TabIndex = m_TabIdx++, BackColor = C_BUTTON_COLOR, ForeColor = Color.White, UseVisualStyleBackColor = false };
            btnOk.Click += btnOk_Click;
            btnCancel.Click += btnCancel_Click;
            Controls.Add(btnOk);
            Controls.Add(btnCancel);

            AutoScaleMode = AutoScaleMode.None;
            BackColor = Color.FromArgb(240, 245, 240);
            ClientSize = new Size(800, 556);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            KeyPreview = true;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "FRM_LU06_002";
            StartPosition = FormStartPosition.CenterParent;
            Text = "受注明細表　条件指定";
            KeyDown += FRM_LU06_002_KeyDown;
            ResumeLayout(false);
        }

        /// <summary>
        /// Uses the same background colour as the form, so the pages blend with it.
        /// </summary>
        private static TabPage Page(string PI_Text)
        {
            return new TabPage { Text = PI_Text, BackColor = Color.FromArgb(240, 245, 240) };
        }

        /// <summary>
        /// １行：見出しと、その右に並べるコントロール。コードの欄の右にはその名称のラベルを置く。
        /// </summary>
        private void Row(Control PI_Parent, string PI_Caption, int PI_X, int PI_Y, params Control[] PI_Ctls)
        {
            // The caption is always 100 wide, and the controls start 2px to its right.
            PI_Parent.Controls.Add(new Label { Text = PI_Caption, Location = new Point(PI_X, PI_Y), Size = new Size(100, 21), BackColor = C_TITLE_COLOR, TextAlign = ContentAlignment.MiddleCenter });
            // Example: Row(pgJyu, "受注No", 12, 12, 90-wide box, 20-wide "～", 90-wide box) places
            // the boxes at x=114 and x=232 and the "～" at x=208, each gap being 4px.
            int left = PI_X + 102;
            foreach (Control ctl in PI_Ctls)
            {
                ctl.Location = new Point(left, PI_Y);
                // Gives each control the next tab index, so controls are reached left to right.
                ctl.TabIndex = m_TabIdx++;
                PI_Parent.Controls.Add(ctl);
                left += ctl.Width + 4;
                if (ctl is Ctl_GcCdBox)
                {
                    // The name label is "lbl" plus the control name without its first three
                    // characters, for example txtBukaCd gives lblBukaCd. It is 150 wide, and
                    // AutoEllipsis cuts long text.
                    Label nm = new Label { Name = "lbl" + ctl.Name.Substring(3), Location = new Point(left, PI_Y + 3), Size = new Size(150, 18), AutoEllipsis = true };
                    ((Ctl_GcCdBox)ctl).orgLabelRm = nm;
                    PI_Parent.Controls.Add(nm);
                    left += nm.Width + 4;
                }
            }
        }

        private Ctl_GcColorText Txt(string PI_Name, int PI_Width)
        {
            return new Ctl_GcColorText(components) { Name = PI_Name, Size = new Size(PI_Width, 21) };
        }

        private Ctl_GcCdBox Cd(string PI_Name, MstType PI_Mst)
        {
            // Every code box is 90 wide and is tagged with the master type given by the caller.
            return new Ctl_GcCdBox(components) { Name = PI_Name, Size = new Size(90, 21), orgTargetMaster = PI_Mst };
        }

        private Ctl_GcColorNum Num(string PI_Name)
        {
            // AllowDeleteToNull lets the value be cleared to null instead of a number.
            return new Ctl_GcColorNum(components) { Name = PI_Name, Size = new Size(100, 21), AllowDeleteToNull = true };
        }

        private Ctl_GcColorDate Ymd(string PI_Name)
        {
            // orgInvalidValueAction is set to ValueProcessOption.Clear for every date field built
            // here.
            return new Ctl_GcColorDate(components) { Name = PI_Name, Size = new Size(100, 21), orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Clear };
        }

        private Ctl_GcColorCombo Cbo(string PI_Name, int PI_Width)
        {
            // DropDownList allows only listed items to be chosen, with no free text.
            Ctl_GcColorCombo cbo = new Ctl_GcColorCombo(components) { Name = PI_Name, Size = new Size(PI_Width, 21), DropDownStyle = ComboBoxStyle.DropDownList };
            // Hides the list's header row.
            cbo.ListHeaderPane.Visible = false;
            return cbo;
        }

        private static Ctl_ColorCheck Chk(string PI_Name, string PI_Text)
        {
            // AutoSize makes the width follow the text.
            return new Ctl_ColorCheck { Name = PI_Name, Text = PI_Text, AutoSize = true };
        }

        private static Ctl_ColorRadio Rad(string PI_Name, string PI_Text)
        {
            return new Ctl_ColorRadio { Name = PI_Name, Text = PI_Text, Size = new Size(86, 20) };
        }

        /// <summary>ラジオボタンの組（横に並べる）</summary>
        private static Panel Grp(string PI_Name, params Ctl_ColorRadio[] PI_Rads)
        {
            // Each radio gets a 90px slot (86 wide plus a 4px gap). Example: the four trade radios
            // give a panel 360 wide, with radios at x=0, 90, 180 and 270.
            Panel pnl = new Panel { Name = PI_Name, Size = new Size(90 * PI_Rads.Length, 21) };
            for (int i = 0; i < PI_Rads.Length; i++)
            {
                PI_Rads[i].Location = new Point(90 * i, 1);
                // Tab order restarts at 0 inside the panel; the panel's own index comes from Row.
                PI_Rads[i].TabIndex = i;
                pnl.Controls.Add(PI_Rads[i]);
            }
            return pnl;
        }

        private static Label Kara()
        {
            return new Label { Text = "～", Size = new Size(20, 21), TextAlign = ContentAlignment.MiddleCenter };
        }

        private static Label Fukumu()
        {
            return new Label { Text = "を含む", Size = new Size(50, 21), TextAlign = ContentAlignment.MiddleLeft };
        }
    }
}

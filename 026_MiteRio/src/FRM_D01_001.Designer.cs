using System.Drawing;
using System.Windows.Forms;
using static MiteRio.CtlLayout;

namespace MiteRio
{
    public partial class FRM_D01_001
    {
        // 伝票指定
        internal Panel pnlKey;
        internal Ctl_GcColorText txtMitNo;
        internal Label lblJyuRelayFl;
        internal Ctl_GcColorText txtTokskCd;
        internal Ctl_GcColorText txtTokskNm1;
        internal Ctl_GcColorText txtTokskNm2;
        internal Ctl_GcColorCombo cboTaxProcFl;
        // 基本情報
        internal Panel pnlHd;
        internal Ctl_GcColorDate txtDenYmd;
        internal Panel pnlMitState;
        internal Ctl_ColorRadio radMitState_Mit;
        internal Ctl_ColorRadio radMitState_Kari;
        internal Ctl_ColorRadio radMitState_Situ;
        internal Ctl_GcColorText txtJyuKakudo;
        internal Ctl_GcColorText txtTanCd;
        internal Label lblTanRm;
        internal Ctl_GcColorText txtTikuCd;
        internal Label lblTikuNm;
        internal Ctl_GcColorText txtGotantou;
        internal Ctl_GcColorText txtNounyuCd;
        internal Ctl_GcColorText txtNounyuNm1;
        internal Ctl_GcColorText txtNounyuNm2;
        internal Ctl_GcColorText txtPostNo;
        internal Ctl_GcColorText txtAdr1;
        internal Ctl_GcColorText txtAdr2;
        internal Ctl_GcColorText txtTelNo;
        internal Ctl_GcColorText txtFaxNo;
        internal Ctl_GcColorText txtKenmei;
        internal Ctl_GcColorText txtNounyuKigenCd;
        internal Ctl_GcColorText txtNounyuKigenNm;
        internal Ctl_GcColorText txtTorihikiCd;
        internal Ctl_GcColorText txtTorihikiNm;
        internal Ctl_GcColorText txtNounyuBasyoCd;
        internal Ctl_GcColorText txtNounyuBasyoNm;
        internal Ctl_GcColorText txtYukoKigenCd;
        internal Ctl_GcColorText txtYukoKigenNm;
        internal Ctl_GcColorText txtTekiCd;
        internal Ctl_GcColorText txtTekiNm1;
        internal Ctl_GcColorText txtTekiNm2;
        internal Button btnMemo;
        internal Label lblSetumei;
        // 明細
        internal Panel pnlBd;
        internal FarPoint.Win.Spread.FpSpread spd1;
        internal FarPoint.Win.Spread.SheetView spd1_Main;
        internal Ctl_GcColorText txtEditorStr_Cd;
        internal Ctl_GcColorText txtEditorStr_Nm;
        internal Ctl_GcColorNum txtEditorNum;
        internal Ctl_GcColorCombo cboEditor_Denku;
        internal Ctl_GcColorCombo cboEditor_Bikou;
        internal ContextMenuStrip mnuSpd;
        internal ToolStripMenuItem mnuRowIns;
        internal ToolStripMenuItem mnuMultiRowIns;
        internal ToolStripMenuItem mnuRowUp;
        internal ToolStripMenuItem mnuRowDown;
        internal ToolStripMenuItem mnuAllRowDel;
        internal GrapeCity.Win.Editors.GcShortcut GcShortcut1;
        // 合計・即時発行
        internal Panel pnlTotal;
        internal Ctl_GcColorNum txtNebiki;
        internal Ctl_GcColorNum txtZeiSum;
        internal Ctl_ColorCheck chkSokuden_Mit;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.ClientSize = new Size(1240, 800);
            this.pnlKey = new Panel();
            this.txtMitNo = new Ctl_GcColorText(this.components);
            this.lblJyuRelayFl = new Label();
            this.txtTokskCd = new Ctl_GcColorText(this.components);
            this.txtTokskNm1 = new Ctl_GcColorText(this.components);
            this.txtTokskNm2 = new Ctl_GcColorText(this.components);
            this.cboTaxProcFl = new Ctl_GcColorCombo(this.components);
            this.pnlHd = new Panel();
            this.txtDenYmd = new Ctl_GcColorDate(this.components);
            this.pnlMitState = new Panel();
            this.radMitState_Mit = new Ctl_ColorRadio();
            this.radMitState_Kari = new Ctl_ColorRadio();
            this.radMitState_Situ = new Ctl_ColorRadio();
            this.txtJyuKakudo = new Ctl_GcColorText(this.components);
            this.txtTanCd = new Ctl_GcColorText(this.components);
            this.lblTanRm = new Label();
            this.txtTikuCd = new Ctl_GcColorText(this.components);
            this.lblTikuNm = new Label();
            this.txtGotantou = new Ctl_GcColorText(this.components);
            this.txtNounyuCd = new Ctl_GcColorText(this.components);
            this.txtNounyuNm1 = new Ctl_GcColorText(this.components);
            this.txtNounyuNm2 = new Ctl_GcColorText(this.components);
            this.txtPostNo = new Ctl_GcColorText(this.components);
            this.txtAdr1 = new Ctl_GcColorText(this.components);
            this.txtAdr2 = new Ctl_GcColorText(this.components);
            this.txtTelNo = new Ctl_GcColorText(this.components);
            this.txtFaxNo = new Ctl_GcColorText(this.components);
            this.txtKenmei = new Ctl_GcColorText(this.components);
            this.txtNounyuKigenCd = new Ctl_GcColorText(this.components);
            this.txtNounyuKigenNm = new Ctl_GcColorText(this.components);
            this.txtTorihikiCd = new Ctl_GcColorText(this.components);
            this.txtTorihikiNm = new Ctl_GcColorText(this.components);
            this.txtNounyuBasyoCd = new Ctl_GcColorText(this.components);
            this.txtNounyuBasyoNm = new Ctl_GcColorText(this.components);
            this.txtYukoKigenCd = new Ctl_GcColorText(this.components);
            this.txtYukoKigenNm = new Ctl_GcColorText(this.components);
            this.txtTekiCd = new Ctl_GcColorText(this.components);
            this.txtTekiNm1 = new Ctl_GcColorText(this.components);
            this.txtTekiNm2 = new Ctl_GcColorText(this.components);
            this.btnMemo = new Button();
            this.lblSetumei = new Label();
            this.pnlBd = new Panel();
            this.spd1 = new FarPoint.Win.Spread.FpSpread();
            this.spd1_Main = new FarPoint.Win.Spread.SheetView();
            this.txtEditorStr_Cd = new Ctl_GcColorText(this.components);
            this.txtEditorStr_Nm = new Ctl_GcColorText(this.components);
            this.txtEditorNum = new Ctl_GcColorNum(this.components);
            this.cboEditor_Denku = new Ctl_GcColorCombo(this.components);
            this.cboEditor_Bikou = new Ctl_GcColorCombo(this.components);
            this.mnuSpd = new ContextMenuStrip(this.components);
            this.mnuRowIns = new ToolStripMenuItem();
            this.mnuMultiRowIns = new ToolStripMenuItem();
            this.mnuRowUp = new ToolStripMenuItem();
            this.mnuRowDown = new ToolStripMenuItem();
            this.mnuAllRowDel = new ToolStripMenuItem();
            this.GcShortcut1 = new GrapeCity.Win.Editors.GcShortcut(this.components);
            this.pnlTotal = new Panel();
            this.txtNebiki = new Ctl_GcColorNum(this.components);
            this.txtZeiSum = new Ctl_GcColorNum(this.components);
            this.chkSokuden_Mit = new Ctl_ColorCheck();
            this.pnl1.SuspendLayout();
            this.SuspendLayout();
            //
            // pnlKey（伝票指定）
            //
            this.pnlKey.BorderStyle = BorderStyle.FixedSingle;
            this.pnlKey.Location = new Point(0, 0);
            this.pnlKey.Name = "pnlKey";
            this.pnlKey.Size = new Size(1216, 34);
            this.pnlKey.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.pnlKey.TabIndex = 0;
            AddTitle(this.pnlKey, "見積No", 4, 6, 56);
            Place(this.pnlKey, this.txtMitNo, "txtMitNo", 62, 4, 96, 0);
            PlaceLabel(this.pnlKey, this.lblJyuRelayFl, "lblJyuRelayFl", 162, 4, 90);
            this.lblJyuRelayFl.Text = "受注リレー済";
            this.lblJyuRelayFl.Visible = false;
            AddTitle(this.pnlKey, "得意先", 260, 6, 50);
            Place(this.pnlKey, this.txtTokskCd, "txtTokskCd", 312, 4, 110, 1);
            Place(this.pnlKey, this.txtTokskNm1, "txtTokskNm1", 426, 4, 260, 2);
            Place(this.pnlKey, this.txtTokskNm2, "txtTokskNm2", 690, 4, 250, 3);
            AddTitle(this.pnlKey, "税処理区分", 960, 6, 80);
            Place(this.pnlKey, this.cboTaxProcFl, "cboTaxProcFl", 1042, 4, 160, 4);
            this.cboTaxProcFl.DropDownStyle = ComboBoxStyle.DropDownList;
            //
            // pnlHd（基本情報）
            //
            this.pnlHd.BorderStyle = BorderStyle.FixedSingle;
            this.pnlHd.Location = new Point(0, 38);
            this.pnlHd.Name = "pnlHd";
            this.pnlHd.Size = new Size(1216, 184);
            this.pnlHd.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.pnlHd.TabIndex = 1;
            AddTitle(this.pnlHd, "見積日", 6, 6, 50);
            Place(this.pnlHd, this.txtDenYmd, "txtDenYmd", 88, 4, 100, 0);
            AddTitle(this.pnlHd, "状況", 200, 6, 36);
            this.pnlMitState.Location = new Point(238, 2);
            this.pnlMitState.Name = "pnlMitState";
            this.pnlMitState.Size = new Size(220, 24);
            this.pnlMitState.TabIndex = 1;
            PlaceRadio(this.pnlMitState, this.radMitState_Mit, "radMitState_Mit", "見積", 0, 68);
            PlaceRadio(this.pnlMitState, this.radMitState_Kari, "radMitState_Kari", "仮見積", 1, 68);
            PlaceRadio(this.pnlMitState, this.radMitState_Situ, "radMitState_Situ", "失注", 2, 68);
            this.pnlHd.Controls.Add(this.pnlMitState);
            AddTitle(this.pnlHd, "受注確度", 470, 6, 64);
            Place(this.pnlHd, this.txtJyuKakudo, "txtJyuKakudo", 536, 4, 80, 2);
            AddTitle(this.pnlHd, "担当者", 6, 32, 50);
            Place(this.pnlHd, this.txtTanCd, "txtTanCd", 88, 30, 60, 3);
            PlaceLabel(this.pnlHd, this.lblTanRm, "lblTanRm", 152, 30, 120);
            AddTitle(this.pnlHd, "地区", 282, 32, 36);
            Place(this.pnlHd, this.txtTikuCd, "txtTikuCd", 320, 30, 60, 4);
            PlaceLabel(this.pnlHd, this.lblTikuNm, "lblTikuNm", 384, 30, 120);
            AddTitle(this.pnlHd, "ご担当者名", 514, 32, 80);
            Place(this.pnlHd, this.txtGotantou, "txtGotantou", 596, 30, 220, 5);
            AddTitle(this.pnlHd, "納入先", 6, 58, 50);
            Place(this.pnlHd, this.txtNounyuCd, "txtNounyuCd", 88, 56, 110, 6);
            Place(this.pnlHd, this.txtNounyuNm1, "txtNounyuNm1", 202, 56, 260, 7);
            Place(this.pnlHd, this.txtNounyuNm2, "txtNounyuNm2", 466, 56, 260, 8);
            AddTitle(this.pnlHd, "住所", 6, 84, 50);
            Place(this.pnlHd, this.txtPostNo, "txtPostNo", 88, 82, 80, 9);
            Place(this.pnlHd, this.txtAdr1, "txtAdr1", 172, 82, 290, 10);
            Place(this.pnlHd, this.txtAdr2, "txtAdr2", 466, 82, 260, 11);
            AddTitle(this.pnlHd, "TEL FAX", 736, 84, 56);
            Place(this.pnlHd, this.txtTelNo, "txtTelNo", 794, 82, 120, 12);
            Place(this.pnlHd, this.txtFaxNo, "txtFaxNo", 918, 82, 120, 13);
            AddTitle(this.pnlHd, "件名", 6, 110, 50);
            Place(this.pnlHd, this.txtKenmei, "txtKenmei", 88, 108, 374, 14);
            AddTitle(this.pnlHd, "納入期限", 472, 110, 64);
            Place(this.pnlHd, this.txtNounyuKigenCd, "txtNounyuKigenCd", 538, 108, 60, 15);
            Place(this.pnlHd, this.txtNounyuKigenNm, "txtNounyuKigenNm", 602, 108, 200, 16);
            AddTitle(this.pnlHd, "取引方法", 812, 110, 64);
            Place(this.pnlHd, this.txtTorihikiCd, "txtTorihikiCd", 878, 108, 60, 17);
            Place(this.pnlHd, this.txtTorihikiNm, "txtTorihikiNm", 942, 108, 200, 18);
            AddTitle(this.pnlHd, "納入場所", 472, 136, 64);
            Place(this.pnlHd, this.txtNounyuBasyoCd, "txtNounyuBasyoCd", 538, 134, 60, 19);
            Place(this.pnlHd, this.txtNounyuBasyoNm, "txtNounyuBasyoNm", 602, 134, 200, 20);
            AddTitle(this.pnlHd, "有効期限", 812, 136, 64);
            Place(this.pnlHd, this.txtYukoKigenCd, "txtYukoKigenCd", 878, 134, 60, 21);
            Place(this.pnlHd, this.txtYukoKigenNm, "txtYukoKigenNm", 942, 134, 200, 22);
            AddTitle(this.pnlHd, "摘要", 6, 162, 50);
            Place(this.pnlHd, this.txtTekiCd, "txtTekiCd", 88, 160, 70, 23);
            Place(this.pnlHd, this.txtTekiNm1, "txtTekiNm1", 162, 160, 300, 24);
            Place(this.pnlHd, this.txtTekiNm2, "txtTekiNm2", 466, 160, 260, 25);
            this.btnMemo.Location = new Point(1100, 4);
            this.btnMemo.Name = "btnMemo";
            this.btnMemo.Size = new Size(100, 24);
            this.btnMemo.TabIndex = 26;
            this.btnMemo.Text = "メモ";
            this.pnlHd.Controls.Add(this.btnMemo);
            //
            // lblSetumei（項目の説明）
            //
            PlaceLabel(this.pnl1, this.lblSetumei, "lblSetumei", 0, 226, 1216);
            this.lblSetumei.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.lblSetumei.BackColor = Color.LightYellow;
            this.lblSetumei.Size = new Size(1216, 36);
            //
            // pnlBd（明細：スプレッドと、その上に出すセルのエディタ）
            //
            this.pnlBd.Location = new Point(0, 266);
            this.pnlBd.Name = "pnlBd";
            this.pnlBd.Size = new Size(1216, 404);
            this.pnlBd.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.pnlBd.TabIndex = 2;
            PlaceEditor(this.pnlBd, this.txtEditorStr_Cd, "txtEditorStr_Cd");
            PlaceEditor(this.pnlBd, this.txtEditorStr_Nm, "txtEditorStr_Nm");
            PlaceEditor(this.pnlBd, this.txtEditorNum, "txtEditorNum");
            this.txtEditorNum.orgMinValue = -99999999999m;
            this.txtEditorNum.orgMaxValue = 99999999999m;
            this.txtEditorNum.SetInputFields(11, 4, "");
            this.txtEditorNum.SetDisplayFields(4, ",");
            PlaceEditor(this.pnlBd, this.cboEditor_Denku, "cboEditor_Denku");
            this.cboEditor_Denku.DropDownStyle = ComboBoxStyle.DropDownList;
            PlaceEditor(this.pnlBd, this.cboEditor_Bikou, "cboEditor_Bikou");
            this.cboEditor_Bikou.DropDownStyle = ComboBoxStyle.DropDown;
            this.spd1.Dock = DockStyle.Fill;
            this.spd1.Name = "spd1";
            this.spd1.TabIndex = 0;
            this.spd1.ContextMenuStrip = this.mnuSpd;
            this.spd1.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] { this.spd1_Main });
            this.spd1_Main.SheetName = "Main";
            this.spd1_Main.ColumnHeader.RowCount = 2;
            this.spd1_Main.ColumnCount = 16;
            this.spd1_Main.RowHeader.Columns[0].Width = 32;
            this.spd1_Main.ColumnHeader.Cells[0, 0, 1, 15].Text = " ";
            this.spd1_Main.ColumnHeader.Cells[0, 0].RowSpan = 2;
            this.spd1_Main.ColumnHeader.Cells[0, 1].RowSpan = 2;
            SetHeader(this.spd1_Main, 0, 0, "削除", 34);
            SetHeader(this.spd1_Main, 0, 1, "失注", 34);
            SetHeader(this.spd1_Main, 0, 2, "伝区", 90);
            SetHeader(this.spd1_Main, 1, 2, "受注済", 90);
            SetHeader(this.spd1_Main, 0, 3, "商品コード", 110);
            SetHeader(this.spd1_Main, 1, 3, "品名", 0);
            SetHeader(this.spd1_Main, 0, 4, "型番・規格", 160);
            SetHeader(this.spd1_Main, 0, 5, "単価区分", 70);
            SetHeader(this.spd1_Main, 1, 5, " ", 0);
            SetHeader(this.spd1_Main, 0, 6, "入数", 70);
            SetHeader(this.spd1_Main, 1, 6, "ケース数", 0);
            SetHeader(this.spd1_Main, 1, 7, "ケース単位", 60);
            SetHeader(this.spd1_Main, 0, 8, "見積重量", 90);
            SetHeader(this.spd1_Main, 1, 8, "見積数量", 0);
            SetHeader(this.spd1_Main, 0, 9, "重量単位", 60);
            SetHeader(this.spd1_Main, 1, 9, "単位", 0);
            SetHeader(this.spd1_Main, 0, 10, "見積原単価", 90);
            SetHeader(this.spd1_Main, 1, 10, "見積単価", 0);
            SetHeader(this.spd1_Main, 0, 11, "見積原価", 100);
            SetHeader(this.spd1_Main, 1, 11, "見積金額", 0);
            SetHeader(this.spd1_Main, 0, 12, "備考１", 160);
            SetHeader(this.spd1_Main, 1, 12, "備考２", 0);
            SetHeader(this.spd1_Main, 0, 13, "ﾏｰｸ", 40);
            SetHeader(this.spd1_Main, 1, 13, "課税区分", 0);
            SetHeader(this.spd1_Main, 0, 14, "仕入先", 100);
            SetHeader(this.spd1_Main, 1, 14, "仕入先名", 0);
            SetHeader(this.spd1_Main, 0, 15, "倉庫", 90);
            SetHeader(this.spd1_Main, 1, 15, "倉庫名", 0);
            this.pnlBd.Controls.Add(this.spd1);
            //
            // mnuSpd（行の挿入・移動・削除）
            //
            this.mnuSpd.Items.AddRange(new ToolStripItem[] { this.mnuRowIns, this.mnuMultiRowIns, this.mnuRowUp, this.mnuRowDown, this.mnuAllRowDel });
            this.mnuSpd.Name = "mnuSpd";
            this.mnuRowIns.Name = "mnuRowIns";
            this.mnuRowIns.Text = "行の挿入(Ctrl+I)";
            this.mnuMultiRowIns.Name = "mnuMultiRowIns";
            this.mnuMultiRowIns.Text = "複数行の挿入(Ctrl+A)";
            this.mnuRowUp.Name = "mnuRowUp";
            this.mnuRowUp.Text = "行を上に移動(Ctrl+U)";
            this.mnuRowDown.Name = "mnuRowDown";
            this.mnuRowDown.Text = "行を下に移動(Ctrl+D)";
            this.mnuAllRowDel.Name = "mnuAllRowDel";
            this.mnuAllRowDel.Text = "全行削除(Ctrl+L)";
            //
            // pnlTotal（値引き・税・見積書の即時発行）
            //
            this.pnlTotal.BorderStyle = BorderStyle.FixedSingle;
            this.pnlTotal.Location = new Point(0, 674);
            this.pnlTotal.Name = "pnlTotal";
            this.pnlTotal.Size = new Size(1216, 34);
            this.pnlTotal.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.pnlTotal.TabIndex = 3;
            this.chkSokuden_Mit.Location = new Point(6, 6);
            this.chkSokuden_Mit.Name = "chkSokuden_Mit";
            this.chkSokuden_Mit.Size = new Size(90, 22);
            this.chkSokuden_Mit.TabIndex = 2;
            this.chkSokuden_Mit.TabStop = false;
            this.chkSokuden_Mit.Text = "見積書";
            this.pnlTotal.Controls.Add(this.chkSokuden_Mit);
            AddTitle(this.pnlTotal, "値引き", 832, 8, 50);
            Place(this.pnlTotal, this.txtNebiki, "txtNebiki", 884, 5, 120, 0);
            this.txtNebiki.orgMinValue = -99999999999m;
            this.txtNebiki.orgMaxValue = 99999999999m;
            this.txtNebiki.SetInputFields(11, 0, "");
            this.txtNebiki.SetDisplayFields(0, ",");
            this.txtNebiki.ValueSign = GrapeCity.Win.Editors.ValueSignControl.Negative;
            AddTitle(this.pnlTotal, "外税計", 1014, 8, 56);
            Place(this.pnlTotal, this.txtZeiSum, "txtZeiSum", 1072, 5, 130, 1);
            this.txtZeiSum.orgMinValue = -99999999999m;
            this.txtZeiSum.orgMaxValue = 99999999999m;
            this.txtZeiSum.SetInputFields(11, 0, "");
            this.txtZeiSum.SetDisplayFields(0, ",");
            //
            // pnl1
            //
            this.pnl1.Controls.Add(this.pnlKey);
            this.pnl1.Controls.Add(this.pnlHd);
            this.pnl1.Controls.Add(this.pnlBd);
            this.pnl1.Controls.Add(this.pnlTotal);
            //
            // ファンクションキー
            //
            this.btnF5.Text = "更新";
            this.btnF6.Text = "取消";
            this.btnF7.Text = "新規";
            this.btnF8.Text = "修正";
            this.btnF9.Text = "削除";
            this.btnF10.Text = "複写";
            this.btnF11.Text = "明細拡大";
            this.btnF12.Text = "終了";
            //
            // FRM_D01_001
            //
            this.lblFrmTitle.Text = C_GAMEN_NAME;
            this.Name = "FRM_D01_001";
            this.Text = C_GAMEN_NAME;
            this.pnl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}

using System.Drawing;
using System.Windows.Forms;
using static MiteRio.CtlLayout;

namespace MiteRio
{
    public partial class FRM_D11_001
    {
        private System.ComponentModel.IContainer components;

        // 伝票指定
        internal Panel pnlKey;
        internal Ctl_GcColorText txtDenNo;
        internal Ctl_GcColorText txtJyuNo;
        internal Ctl_GcColorText txtTokskCd;
        internal Ctl_GcColorText txtTokskNm1;
        internal Ctl_GcColorText txtTokskNm2;
        internal Ctl_GcColorCombo cboTaxProcFl;
        // 基本情報
        internal Panel pnlHd;
        internal Ctl_ColorCheck chkKeijoFl;
        internal Ctl_GcColorDate txtDenYmd;
        internal Ctl_GcColorDate txtSimeYmd;
        internal Ctl_GcColorDate txtHaitYmd;
        internal Panel pnlGenkakeFl;
        internal Ctl_ColorRadio radGenkakeFl_Kake;
        internal Ctl_ColorRadio radGenkakeFl_Cash;
        internal Ctl_ColorRadio radGenkakeFl_Mae;
        internal Ctl_GcColorText txtTanCd;
        internal Label lblTanRm;
        internal Label lblJigyouRm;
        internal Ctl_GcColorText txtGotantou;
        internal Ctl_GcColorText txtTikuCd;
        internal Label lblTikuNm;
        internal Ctl_GcColorText txtNounyuCd;
        internal Ctl_GcColorText txtNounyuNm1;
        internal Ctl_GcColorText txtNounyuNm2;
        internal Ctl_GcColorText txtPostNo;
        internal Ctl_GcColorText txtAdr1;
        internal Ctl_GcColorText txtAdr2;
        internal Ctl_GcColorText txtTelNo;
        internal Ctl_GcColorText txtFaxNo;
        internal Ctl_GcColorText txtTokskTno;
        internal Ctl_GcColorText txtKenmei;
        internal Ctl_GcColorText txtTekiCd;
        internal Ctl_GcColorText txtTekiNm1;
        internal Ctl_GcColorText txtTekiNm2;
        internal Button btnMemo;
        internal Label lblMemo;
        internal Label lblSetumei;
        // 明細
        internal Panel pnlBd;
        internal FarPoint.Win.Spread.FpSpread spd1;
        internal FarPoint.Win.Spread.SheetView spd1_Main;
        internal Ctl_GcColorText txtEditorStr_Cd;
        internal Ctl_GcColorText txtEditorStr_Nm;
        internal Ctl_GcColorNum txtEditorNum;
        internal Ctl_GcColorCombo cboEditor_Denku;
        internal Ctl_GcColorCombo cboEditor_Kazei;
        internal Ctl_GcColorCombo cboEditor_Bikou;
        internal ContextMenuStrip mnuSpd;
        internal ToolStripMenuItem mnuRowIns;
        internal ToolStripMenuItem mnuRowUp;
        internal ToolStripMenuItem mnuRowDown;
        // 合計
        internal Panel pnlTotal;
        internal Ctl_GcColorNum txtNebiki;
        internal Label lblZeiSum_Title;
        internal Ctl_GcColorNum txtZeiSum;
        internal Label lblGokeiKin;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            // 大きさを先に決める（本体 pnl1 はフォームに合わせて 1216 x 712 になり、その中に置く）
            this.ClientSize = new Size(1240, 800);
            this.pnlKey = new Panel();
            this.txtDenNo = new Ctl_GcColorText(this.components);
            this.txtJyuNo = new Ctl_GcColorText(this.components);
            this.txtTokskCd = new Ctl_GcColorText(this.components);
            this.txtTokskNm1 = new Ctl_GcColorText(this.components);
            this.txtTokskNm2 = new Ctl_GcColorText(this.components);
            this.cboTaxProcFl = new Ctl_GcColorCombo(this.components);
            this.pnlHd = new Panel();
            this.chkKeijoFl = new Ctl_ColorCheck();
            this.txtDenYmd = new Ctl_GcColorDate(this.components);
            this.txtSimeYmd = new Ctl_GcColorDate(this.components);
            this.txtHaitYmd = new Ctl_GcColorDate(this.components);
            this.pnlGenkakeFl = new Panel();
            this.radGenkakeFl_Kake = new Ctl_ColorRadio();
            this.radGenkakeFl_Cash = new Ctl_ColorRadio();
            this.radGenkakeFl_Mae = new Ctl_ColorRadio();
            this.txtTanCd = new Ctl_GcColorText(this.components);
            this.lblTanRm = new Label();
            this.lblJigyouRm = new Label();
            this.txtGotantou = new Ctl_GcColorText(this.components);
            this.txtTikuCd = new Ctl_GcColorText(this.components);
            this.lblTikuNm = new Label();
            this.txtNounyuCd = new Ctl_GcColorText(this.components);
            this.txtNounyuNm1 = new Ctl_GcColorText(this.components);
            this.txtNounyuNm2 = new Ctl_GcColorText(this.components);
            this.txtPostNo = new Ctl_GcColorText(this.components);
            this.txtAdr1 = new Ctl_GcColorText(this.components);
            this.txtAdr2 = new Ctl_GcColorText(this.components);
            this.txtTelNo = new Ctl_GcColorText(this.components);
            this.txtFaxNo = new Ctl_GcColorText(this.components);
            this.txtTokskTno = new Ctl_GcColorText(this.components);
            this.txtKenmei = new Ctl_GcColorText(this.components);
            this.txtTekiCd = new Ctl_GcColorText(this.components);
            this.txtTekiNm1 = new Ctl_GcColorText(this.components);
            this.txtTekiNm2 = new Ctl_GcColorText(this.components);
            this.btnMemo = new Button();
            this.lblMemo = new Label();
            this.lblSetumei = new Label();
            this.pnlBd = new Panel();
            this.spd1 = new FarPoint.Win.Spread.FpSpread();
            this.spd1_Main = new FarPoint.Win.Spread.SheetView();
            this.txtEditorStr_Cd = new Ctl_GcColorText(this.components);
            this.txtEditorStr_Nm = new Ctl_GcColorText(this.components);
            this.txtEditorNum = new Ctl_GcColorNum(this.components);
            this.cboEditor_Denku = new Ctl_GcColorCombo(this.components);
            this.cboEditor_Kazei = new Ctl_GcColorCombo(this.components);
            this.cboEditor_Bikou = new Ctl_GcColorCombo(this.components);
            this.mnuSpd = new ContextMenuStrip(this.components);
            this.mnuRowIns = new ToolStripMenuItem();
            this.mnuRowUp = new ToolStripMenuItem();
            this.mnuRowDown = new ToolStripMenuItem();
            this.pnlTotal = new Panel();
            this.txtNebiki = new Ctl_GcColorNum(this.components);
            this.lblZeiSum_Title = new Label();
            this.txtZeiSum = new Ctl_GcColorNum(this.components);
            this.lblGokeiKin = new Label();
            this.pnl1.SuspendLayout();
            this.pnlKey.SuspendLayout();
            this.pnlHd.SuspendLayout();
            this.pnlGenkakeFl.SuspendLayout();
            this.pnlBd.SuspendLayout();
            this.pnlTotal.SuspendLayout();
            this.mnuSpd.SuspendLayout();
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
            AddTitle(this.pnlKey, "伝票No", 4, 6, 56);
            Place(this.pnlKey, this.txtDenNo, "txtDenNo", 62, 4, 96, 0);
            AddTitle(this.pnlKey, "受注No", 166, 6, 56);
            Place(this.pnlKey, this.txtJyuNo, "txtJyuNo", 224, 4, 96, 1);
            AddTitle(this.pnlKey, "得意先", 330, 6, 50);
            Place(this.pnlKey, this.txtTokskCd, "txtTokskCd", 382, 4, 110, 2);
            Place(this.pnlKey, this.txtTokskNm1, "txtTokskNm1", 496, 4, 250, 3);
            Place(this.pnlKey, this.txtTokskNm2, "txtTokskNm2", 750, 4, 200, 4);
            AddTitle(this.pnlKey, "税処理区分", 960, 6, 80);
            Place(this.pnlKey, this.cboTaxProcFl, "cboTaxProcFl", 1042, 4, 160, 5);
            this.cboTaxProcFl.DropDownStyle = ComboBoxStyle.DropDownList;
            //
            // pnlHd（基本情報）
            //
            this.pnlHd.BorderStyle = BorderStyle.FixedSingle;
            this.pnlHd.Location = new Point(0, 38);
            this.pnlHd.Name = "pnlHd";
            this.pnlHd.Size = new Size(1216, 132);
            this.pnlHd.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.pnlHd.TabIndex = 1;
            this.chkKeijoFl.Location = new Point(6, 4);
            this.chkKeijoFl.Name = "chkKeijoFl";
            this.chkKeijoFl.Size = new Size(90, 22);
            this.chkKeijoFl.TabIndex = 0;
            this.chkKeijoFl.Text = "売上計上";
            this.pnlHd.Controls.Add(this.chkKeijoFl);
            AddTitle(this.pnlHd, "売上日", 104, 6, 50);
            Place(this.pnlHd, this.txtDenYmd, "txtDenYmd", 156, 4, 100, 1);
            AddTitle(this.pnlHd, "請求締日", 266, 6, 64);
            Place(this.pnlHd, this.txtSimeYmd, "txtSimeYmd", 332, 4, 130, 2);
            AddTitle(this.pnlHd, "出庫日", 472, 6, 50);
            Place(this.pnlHd, this.txtHaitYmd, "txtHaitYmd", 524, 4, 100, 3);
            AddTitle(this.pnlHd, "現掛区分", 636, 6, 64);
            this.pnlGenkakeFl.Location = new Point(702, 2);
            this.pnlGenkakeFl.Name = "pnlGenkakeFl";
            this.pnlGenkakeFl.Size = new Size(200, 24);
            this.pnlGenkakeFl.TabIndex = 4;
            PlaceRadio(this.pnlGenkakeFl, this.radGenkakeFl_Kake, "radGenkakeFl_Kake", "掛", 0, 60);
            PlaceRadio(this.pnlGenkakeFl, this.radGenkakeFl_Cash, "radGenkakeFl_Cash", "現金", 1, 60);
            PlaceRadio(this.pnlGenkakeFl, this.radGenkakeFl_Mae, "radGenkakeFl_Mae", "前受", 2, 60);
            this.pnlHd.Controls.Add(this.pnlGenkakeFl);
            AddTitle(this.pnlHd, "担当者", 6, 32, 50);
            Place(this.pnlHd, this.txtTanCd, "txtTanCd", 58, 30, 60, 5);
            PlaceLabel(this.pnlHd, this.lblTanRm, "lblTanRm", 122, 30, 100);
            AddTitle(this.pnlHd, "事業所", 230, 32, 50);
            PlaceLabel(this.pnlHd, this.lblJigyouRm, "lblJigyouRm", 282, 30, 100);
            AddTitle(this.pnlHd, "ご担当者名", 392, 32, 80);
            Place(this.pnlHd, this.txtGotantou, "txtGotantou", 474, 30, 200, 6);
            AddTitle(this.pnlHd, "地区", 684, 32, 36);
            Place(this.pnlHd, this.txtTikuCd, "txtTikuCd", 722, 30, 60, 7);
            PlaceLabel(this.pnlHd, this.lblTikuNm, "lblTikuNm", 786, 30, 120);
            AddTitle(this.pnlHd, "納入先", 6, 58, 50);
            Place(this.pnlHd, this.txtNounyuCd, "txtNounyuCd", 58, 56, 110, 8);
            Place(this.pnlHd, this.txtNounyuNm1, "txtNounyuNm1", 172, 56, 250, 9);
            Place(this.pnlHd, this.txtNounyuNm2, "txtNounyuNm2", 426, 56, 250, 10);
            AddTitle(this.pnlHd, "住所", 6, 84, 50);
            Place(this.pnlHd, this.txtPostNo, "txtPostNo", 58, 82, 80, 11);
            Place(this.pnlHd, this.txtAdr1, "txtAdr1", 142, 82, 280, 12);
            Place(this.pnlHd, this.txtAdr2, "txtAdr2", 426, 82, 250, 13);
            AddTitle(this.pnlHd, "TEL FAX", 684, 84, 56);
            Place(this.pnlHd, this.txtTelNo, "txtTelNo", 742, 82, 120, 14);
            Place(this.pnlHd, this.txtFaxNo, "txtFaxNo", 866, 82, 120, 15);
            AddTitle(this.pnlHd, "先方注文No", 6, 110, 80);
            Place(this.pnlHd, this.txtTokskTno, "txtTokskTno", 88, 108, 160, 16);
            AddTitle(this.pnlHd, "件名", 256, 110, 36);
            Place(this.pnlHd, this.txtKenmei, "txtKenmei", 294, 108, 260, 17);
            AddTitle(this.pnlHd, "摘要", 562, 110, 36);
            Place(this.pnlHd, this.txtTekiCd, "txtTekiCd", 600, 108, 70, 18);
            Place(this.pnlHd, this.txtTekiNm1, "txtTekiNm1", 674, 108, 160, 19);
            Place(this.pnlHd, this.txtTekiNm2, "txtTekiNm2", 838, 108, 160, 20);
            this.btnMemo.Location = new Point(1010, 4);
            this.btnMemo.Name = "btnMemo";
            this.btnMemo.Size = new Size(80, 24);
            this.btnMemo.TabIndex = 21;
            this.btnMemo.Text = "メモ 無";
            this.pnlHd.Controls.Add(this.btnMemo);
            PlaceLabel(this.pnlHd, this.lblMemo, "lblMemo", 1010, 30, 196);
            this.lblMemo.Size = new Size(196, 96);
            //
            // lblSetumei（項目の説明）
            //
            PlaceLabel(this.pnl1, this.lblSetumei, "lblSetumei", 0, 174, 1216);
            this.lblSetumei.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.lblSetumei.BackColor = Color.LightYellow;
            this.lblSetumei.Size = new Size(1216, 36);
            //
            // pnlBd（明細：スプレッドと、その上に出すセルのエディタ）
            //
            this.pnlBd.Location = new Point(0, 214);
            this.pnlBd.Name = "pnlBd";
            this.pnlBd.Size = new Size(1216, 456);
            this.pnlBd.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.pnlBd.TabIndex = 2;
            PlaceEditor(this.pnlBd, this.txtEditorStr_Cd, "txtEditorStr_Cd");
            PlaceEditor(this.pnlBd, this.txtEditorStr_Nm, "txtEditorStr_Nm");
            PlaceEditor(this.pnlBd, this.txtEditorNum, "txtEditorNum");
            this.txtEditorNum.orgMinValue = -9999999999m;
            this.txtEditorNum.orgMaxValue = 9999999999m;
            this.txtEditorNum.SetInputFields(10, 4, "");
            this.txtEditorNum.SetDisplayFields(4, ",");
            PlaceEditor(this.pnlBd, this.cboEditor_Denku, "cboEditor_Denku");
            this.cboEditor_Denku.DropDownStyle = ComboBoxStyle.DropDownList;
            PlaceEditor(this.pnlBd, this.cboEditor_Kazei, "cboEditor_Kazei");
            this.cboEditor_Kazei.DropDownStyle = ComboBoxStyle.DropDownList;
            PlaceEditor(this.pnlBd, this.cboEditor_Bikou, "cboEditor_Bikou");
            this.cboEditor_Bikou.DropDownStyle = ComboBoxStyle.DropDown;
            this.spd1.Dock = DockStyle.Fill;
            this.spd1.Name = "spd1";
            this.spd1.TabIndex = 0;
            this.spd1.ContextMenuStrip = this.mnuSpd;
            this.spd1.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] { this.spd1_Main });
            this.spd1_Main.SheetName = "Main";
            this.pnlBd.Controls.Add(this.spd1);
            //
            // mnuSpd（行の挿入・移動）
            //
            this.mnuSpd.Items.AddRange(new ToolStripItem[] { this.mnuRowIns, this.mnuRowUp, this.mnuRowDown });
            this.mnuSpd.Name = "mnuSpd";
            this.mnuRowIns.Name = "mnuRowIns";
            this.mnuRowIns.Text = "行の挿入(Ctrl+I)";
            this.mnuRowUp.Name = "mnuRowUp";
            this.mnuRowUp.Text = "行を上に移動(Ctrl+U)";
            this.mnuRowDown.Name = "mnuRowDown";
            this.mnuRowDown.Text = "行を下に移動(Ctrl+D)";
            //
            // pnlTotal（値引き・税・合計）
            //
            this.pnlTotal.BorderStyle = BorderStyle.FixedSingle;
            this.pnlTotal.Location = new Point(0, 674);
            this.pnlTotal.Name = "pnlTotal";
            this.pnlTotal.Size = new Size(1216, 34);
            this.pnlTotal.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.pnlTotal.TabIndex = 3;
            AddTitle(this.pnlTotal, "値引き", 640, 8, 50);
            Place(this.pnlTotal, this.txtNebiki, "txtNebiki", 692, 5, 130, 0);
            this.txtNebiki.orgMinValue = -99999999999m;
            this.txtNebiki.orgMaxValue = 99999999999m;
            this.txtNebiki.SetInputFields(11, 0, "");
            this.txtNebiki.SetDisplayFields(0, ",");
            this.txtNebiki.ValueSign = GrapeCity.Win.Editors.ValueSignControl.Negative;
            PlaceLabel(this.pnlTotal, this.lblZeiSum_Title, "lblZeiSum_Title", 832, 8, 56);
            this.lblZeiSum_Title.BorderStyle = BorderStyle.None;
            this.lblZeiSum_Title.Text = "外税計";
            Place(this.pnlTotal, this.txtZeiSum, "txtZeiSum", 890, 5, 130, 1);
            this.txtZeiSum.orgMinValue = -99999999999m;
            this.txtZeiSum.orgMaxValue = 99999999999m;
            this.txtZeiSum.SetInputFields(11, 0, "");
            this.txtZeiSum.SetDisplayFields(0, ",");
            this.txtZeiSum.SideButtons.Add(new GrapeCity.Win.Editors.DropDownButton());
            AddTitle(this.pnlTotal, "合計金額", 1030, 8, 64);
            PlaceLabel(this.pnlTotal, this.lblGokeiKin, "lblGokeiKin", 1096, 5, 112);
            this.lblGokeiKin.TextAlign = ContentAlignment.MiddleRight;
            this.lblGokeiKin.BackColor = FK01.gcolorGokeiBack;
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
            // FRM_D11_001
            //
            this.lblFrmTitle.Text = "売上入力";
            this.Name = "FRM_D11_001";
            this.Text = "売上入力";
            this.pnlKey.ResumeLayout(false);
            this.pnlHd.ResumeLayout(false);
            this.pnlGenkakeFl.ResumeLayout(false);
            this.pnlBd.ResumeLayout(false);
            this.pnlTotal.ResumeLayout(false);
            this.mnuSpd.ResumeLayout(false);
            this.pnl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}

using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;

namespace MiteRio
{
    public partial class FRM_LU41_001
    {
        // 出力条件
        internal Panel Panel1;
        internal Label Label1;
        internal Label Label2;
        internal Label Label3;
        internal Label Label4;
        internal Label Label5;
        internal Label Label6;
        internal Label Label7;
        internal Ctl_GcColorCombo cboTyohyo;
        internal Ctl_GcColorCombo cboSyukei;
        internal Ctl_GcColorDate txtKikanFr;
        internal Ctl_GcColorDate txtKikanTo;
        internal Label lblYmdHani;
        internal Ctl_ColorRadio radUri;
        internal Ctl_ColorRadio radAra;
        internal Ctl_ColorRadio radSur;
        internal Ctl_ColorCheck chkKoumokuUri;
        internal Ctl_ColorCheck chkKoumokuAra;
        internal Button btnSearch;
        internal Button btnSyosai;
        // 結果（順位表のときはグラフも）
        internal FarPoint.Win.Spread.FpSpread spdMain;
        internal FarPoint.Win.Spread.SheetView spdMain_Sheet1;
        internal FarPoint.Win.Spread.SheetView spdMain_Sheet2;
        internal Panel pnlChart;
        internal Chart chrtMain;
        internal Chart chrtShare;
        internal GrapeCity.Win.Editors.GcShortcut GcShortcut1;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            Color title = Color.FromArgb(153, 221, 187);
            Color button = Color.FromArgb(51, 153, 153);
            this.Panel1 = new Panel();
            this.Label1 = new Label();
            this.Label2 = new Label();
            this.Label3 = new Label();
            this.Label4 = new Label();
            this.Label5 = new Label();
            this.Label6 = new Label();
            this.Label7 = new Label();
            this.cboTyohyo = new Ctl_GcColorCombo(this.components);
            this.cboSyukei = new Ctl_GcColorCombo(this.components);
            this.txtKikanFr = new Ctl_GcColorDate(this.components);
            this.txtKikanTo = new Ctl_GcColorDate(this.components);
            this.lblYmdHani = new Label();
            this.radUri = new Ctl_ColorRadio();
            this.radAra = new Ctl_ColorRadio();
            this.radSur = new Ctl_ColorRadio();
            this.chkKoumokuUri = new Ctl_ColorCheck();
            this.chkKoumokuAra = new Ctl_ColorCheck();
            this.btnSearch = new Button();
            this.btnSyosai = new Button();
            this.spdMain = new FarPoint.Win.Spread.FpSpread();
            this.spdMain_Sheet1 = new FarPoint.Win.Spread.SheetView();
            this.spdMain_Sheet2 = new FarPoint.Win.Spread.SheetView();
            this.pnlChart = new Panel();
            this.chrtMain = new Chart();
            this.chrtShare = new Chart();
            this.GcShortcut1 = new GrapeCity.Win.Editors.GcShortcut(this.components);
            this.pnl1.SuspendLayout();
            this.Panel1.SuspendLayout();
            this.pnlChart.SuspendLayout();
            this.SuspendLayout();

            this.btnF5.Text = "";
            this.btnF6.Text = "";
            this.btnF7.Text = "";
            this.btnF8.Text = "";
            this.btnF9.Text = "";
            this.btnF10.Text = "エクセル";
            this.btnF11.Text = "";
            this.lblFrmTitle.Text = "売上分析表";

            // pnl1：条件（上）、結果の表（中）、グラフ（下）
            this.pnl1.Controls.Add(this.spdMain);
            this.pnl1.Controls.Add(this.pnlChart);
            this.pnl1.Controls.Add(this.Panel1);
            this.pnl1.Dock = DockStyle.Fill;

            this.Panel1.Dock = DockStyle.Top;
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new Size(788, 128);
            this.Panel1.TabIndex = 0;
            this.Panel1.Controls.AddRange(new Control[] {
                this.Label1, this.Label3, this.cboTyohyo, this.Label4, this.cboSyukei, this.Label2, this.txtKikanFr, this.Label6,
                this.txtKikanTo, this.lblYmdHani, this.Label7, this.radUri, this.radAra, this.radSur, this.chkKoumokuUri,
                this.chkKoumokuAra, this.Label5, this.btnSearch, this.btnSyosai });

            SetLabel(this.Label1, "Label1", "出力条件", new Point(12, 6), Color.Empty);
            this.Label1.AutoSize = true;
            SetLabel(this.Label3, "Label3", "帳票種別", new Point(37, 25), title);
            SetLabel(this.Label4, "Label4", "集計対象", new Point(37, 47), title);
            SetLabel(this.Label2, "Label2", "期間", new Point(277, 25), title);
            SetLabel(this.Label7, "Label7", "項目", new Point(277, 69), title);
            SetLabel(this.Label6, "Label6", "～", new Point(468, 25), Color.Empty);
            this.Label6.Size = new Size(21, 19);

            this.cboTyohyo.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboTyohyo.Location = new Point(114, 25);
            this.cboTyohyo.Name = "cboTyohyo";
            this.cboTyohyo.Size = new Size(123, 19);
            this.cboTyohyo.TabIndex = 0;
            this.cboTyohyo.SelectedIndexChanged += new System.EventHandler(this.cboTyohyo_SelectedIndexChanged);

            this.cboSyukei.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboSyukei.Location = new Point(114, 47);
            this.cboSyukei.Name = "cboSyukei";
            this.cboSyukei.Size = new Size(123, 19);
            this.cboSyukei.TabIndex = 1;

            this.txtKikanFr.Location = new Point(354, 25);
            this.txtKikanFr.Name = "txtKikanFr";
            this.txtKikanFr.Size = new Size(112, 19);
            this.txtKikanFr.TabIndex = 2;
            this.txtKikanFr.KeyDown += new KeyEventHandler(this.txtDate_KeyDown);

            this.txtKikanTo.Location = new Point(491, 25);
            this.txtKikanTo.Name = "txtKikanTo";
            this.txtKikanTo.Size = new Size(112, 19);
            this.txtKikanTo.TabIndex = 3;
            this.txtKikanTo.KeyDown += new KeyEventHandler(this.txtDate_KeyDown);

            this.lblYmdHani.Location = new Point(613, 13);
            this.lblYmdHani.Name = "lblYmdHani";
            this.lblYmdHani.Size = new Size(177, 31);
            this.lblYmdHani.Text = "(指定可能範囲:\r\nyyyy/mm/dd～yyyy/mm/dd)";

            SetCheck(this.radUri, "radUri", "売上金額", new Point(360, 70), 4);
            SetCheck(this.radAra, "radAra", "粗利金額", new Point(450, 70), 5);
            SetCheck(this.radSur, "radSur", "売上数量", new Point(540, 70), 6);
            SetCheck(this.chkKoumokuUri, "chkKoumokuUri", "売上金額", new Point(360, 70), 7);
            SetCheck(this.chkKoumokuAra, "chkKoumokuAra", "粗利金額", new Point(450, 70), 8);

            SetLabel(this.Label5, "Label5", "税抜金額で出力します", new Point(611, 50), Color.Empty);
            this.Label5.AutoSize = true;

            SetButton(this.btnSearch, "btnSearch", "集計(F1)", new Point(571, 94), button, 9);
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            SetButton(this.btnSyosai, "btnSyosai", "詳細設定(&S)", new Point(677, 94), button, 10);
            this.btnSyosai.Click += new System.EventHandler(this.btnSyosai_Click);

            // spdMain：シート 1 は順位表、シート 2 は推移表のひな形（結果はその写しに出す）
            this.spdMain.Dock = DockStyle.Fill;
            this.spdMain.Name = "spdMain";
            this.spdMain.TabIndex = 1;
            this.spdMain.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] { this.spdMain_Sheet1, this.spdMain_Sheet2 });
            this.spdMain_Sheet1.SheetName = "順位表";
            this.spdMain_Sheet1.ColumnCount = 10;
            this.spdMain_Sheet1.RowCount = 0;
            string[] juniCols = { "順位", "得意先コード", "得意先略名", "規格・型番名称", "売上金額", "構成比", "累計比", "伸率", "前年", "粗利金額" };
            int[] juniWidth = { 45, 110, 155, 155, 101, 60, 60, 60, 101, 101 };
            for (int i = 0; i < juniCols.Length; i++)
            {
                this.spdMain_Sheet1.ColumnHeader.Cells[0, i].Value = juniCols[i];
                this.spdMain_Sheet1.Columns[i].Width = juniWidth[i];
            }
            this.spdMain_Sheet1.FrozenColumnCount = 3;
            this.spdMain_Sheet2.SheetName = "推移表";
            this.spdMain_Sheet2.ColumnCount = 7;
            this.spdMain_Sheet2.RowCount = 0;
            string[] suiiCols = { "数値0フラグ", "分類コード", "得意先コード", "略名", "区分", "項目", "9999年99月" };
            int[] suiiWidth = { 44, 46, 110, 160, 70, 70, 117 };
            for (int i = 0; i < suiiCols.Length; i++)
            {
                this.spdMain_Sheet2.ColumnHeader.Cells[0, i].Value = suiiCols[i];
                this.spdMain_Sheet2.Columns[i].Width = suiiWidth[i];
            }
            this.spdMain_Sheet2.FrozenColumnCount = 6;
            this.spdMain_Sheet2.Visible = false;

            // pnlChart：順位のグラフ（左）と構成比の円グラフ（右）
            this.pnlChart.Controls.Add(this.chrtMain);
            this.pnlChart.Controls.Add(this.chrtShare);
            this.pnlChart.Dock = DockStyle.Bottom;
            this.pnlChart.Name = "pnlChart";
            this.pnlChart.Size = new Size(788, 240);
            this.pnlChart.Visible = false;
            SetChart(this.chrtMain, "chrtMain", DockStyle.Fill, true);
            SetChart(this.chrtShare, "chrtShare", DockStyle.Right, false);
            this.chrtShare.Width = 330;

            this.AutoScaleDimensions = new SizeF(7F, 13F);
            this.ClientSize = new Size(792, 566);
            this.Name = "FRM_LU41_001";
            this.StartPosition = FormStartPosition.Manual;
            this.Load += new System.EventHandler(this.FRM_LU41_001_Load);
            this.FormClosing += new FormClosingEventHandler(this.FRM_LU41_001_FormClosing);
            this.KeyDown += new KeyEventHandler(this.FRM_LU41_001_KeyDown);
            this.Panel1.ResumeLayout(false);
            this.Panel1.PerformLayout();
            this.pnlChart.ResumeLayout(false);
            this.pnl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private static void SetLabel(Label PI_Lbl, string PI_Name, string PI_Text, Point PI_At, Color PI_Back)
        {
            PI_Lbl.Name = PI_Name;
            PI_Lbl.Text = PI_Text;
            PI_Lbl.Location = PI_At;
            PI_Lbl.Size = new Size(77, 19);
            PI_Lbl.TextAlign = ContentAlignment.MiddleCenter;
            if (PI_Back != Color.Empty)
            {
                PI_Lbl.BackColor = PI_Back;
            }
        }

        private static void SetCheck(ButtonBase PI_Ctl, string PI_Name, string PI_Text, Point PI_At, int PI_Tab)
        {
            PI_Ctl.Name = PI_Name;
            PI_Ctl.Text = PI_Text;
            PI_Ctl.Location = PI_At;
            PI_Ctl.Size = new Size(86, 17);
            PI_Ctl.TabIndex = PI_Tab;
        }

        private static void SetButton(Button PI_Btn, string PI_Name, string PI_Text, Point PI_At, Color PI_Back, int PI_Tab)
        {
            PI_Btn.Name = PI_Name;
            PI_Btn.Text = PI_Text;
            PI_Btn.Location = PI_At;
            PI_Btn.Size = new Size(100, 27);
            PI_Btn.BackColor = PI_Back;
            PI_Btn.ForeColor = Color.White;
            PI_Btn.UseVisualStyleBackColor = false;
            PI_Btn.TabIndex = PI_Tab;
        }

        private void SetChart(Chart PI_Chart, string PI_Name, DockStyle PI_Dock, bool PI_Legend)
        {
            PI_Chart.Name = PI_Name;
            PI_Chart.Dock = PI_Dock;
            PI_Chart.ChartAreas.Add(new ChartArea("ChartArea1"));
            PI_Chart.Legends.Add(new Legend("Legend1") { Enabled = PI_Legend, Docking = Docking.Top });
            PI_Chart.GetToolTipText += new System.EventHandler<ToolTipEventArgs>(this.Chart1_GetToolTipText);
        }
    }
}

using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    public partial class FRM_LZ01_001
    {
        internal Panel pnlJoken;
        internal Label lblYmd;
        internal Ctl_GcColorDate txtYmdFr;
        internal Label lblYmdKara;
        internal Ctl_GcColorDate txtYmdTo;
        internal Label lblSouko;
        internal Ctl_GcColorText txtSoukoCd;
        internal Label lblHin;
        internal Ctl_GcColorText txtHinCdFr;
        internal Label lblHinKara;
        internal Ctl_GcColorText txtHinCdTo;
        internal Label lblKey;
        internal Ctl_GcColorCombo cboKey1;
        internal Ctl_GcColorCombo cboKey2;
        internal Ctl_GcColorCombo cboKey3;
        internal Ctl_ColorCheck chkKaiPage;
        internal Ctl_ColorCheck chkPreview;
        internal Button btnSearch;
        internal FarPoint.Win.Spread.FpSpread spdMain;
        internal FarPoint.Win.Spread.SheetView spdMain_Sheet1;

        private void InitializeComponent()
        {
            pnlJoken = new Panel();
            lblYmd = new Label();
            txtYmdFr = new Ctl_GcColorDate(components);
            lblYmdKara = new Label();
            txtYmdTo = new Ctl_GcColorDate(components);
            lblSouko = new Label();
            txtSoukoCd = new Ctl_GcColorText(components);
            lblHin = new Label();
            txtHinCdFr = new Ctl_GcColorText(components);
            lblHinKara = new Label();
            txtHinCdTo = new Ctl_GcColorText(components);
            lblKey = new Label();
            cboKey1 = new Ctl_GcColorCombo(components);
            cboKey2 = new Ctl_GcColorCombo(components);
            cboKey3 = new Ctl_GcColorCombo(components);
            chkKaiPage = new Ctl_ColorCheck();
            chkPreview = new Ctl_ColorCheck();
            btnSearch = new Button();
            spdMain = new FarPoint.Win.Spread.FpSpread();
            spdMain_Sheet1 = new FarPoint.Win.Spread.SheetView();
            XlsxReport1 = new AdvanceSoftware.VBReport8.CellReport(components);
            XlsxReport1.Error += XlsxReport1_Error;
            pnlFoot.SuspendLayout();
            pnlTitle.SuspendLayout();
            pnl1.SuspendLayout();
            pnlJoken.SuspendLayout();
            SuspendLayout();
            //
            // ファンクションキー
            //
            btnF5.Text = "";
            btnF6.Text = "";
            btnF7.Text = "";
            btnF8.Text = "";
            btnF9.Text = "";
            btnF10.Text = "印刷";
            btnF11.Text = "";
            lblFrmTitle.Text = "入出庫明細表";
            //
            // pnl1：条件（上）と集計の一覧
            //
            pnl1.Controls.Add(spdMain);
            pnl1.Controls.Add(pnlJoken);
            pnl1.Dock = DockStyle.Fill;
            //
            // pnlJoken：入出庫日、倉庫、商品、並べ替え、改ページ、プレビュー、検索
            //
            pnlJoken.Controls.AddRange(new Control[] { lblYmd, txtYmdFr, lblYmdKara, txtYmdTo, lblSouko, txtSoukoCd, lblHin, txtHinCdFr,
                lblHinKara, txtHinCdTo, lblKey, cboKey1, cboKey2, cboKey3, chkKaiPage, chkPreview, btnSearch });
            pnlJoken.Dock = DockStyle.Top;
            pnlJoken.Name = "pnlJoken";
            pnlJoken.Size = new Size(900, 64);
            InitLabel(lblYmd, "lblYmd", "入出庫日", 8, 6);
            InitBox(txtYmdFr, "txtYmdFr", 90, 6, 100, 0);
            InitKara(lblYmdKara, "lblYmdKara", 194, 9);
            InitBox(txtYmdTo, "txtYmdTo", 216, 6, 100, 1);
            InitLabel(lblSouko, "lblSouko", "倉庫", 330, 6);
            InitBox(txtSoukoCd, "txtSoukoCd", 412, 6, 80, 2);
            InitLabel(lblHin, "lblHin", "商品", 506, 6);
            InitBox(txtHinCdFr, "txtHinCdFr", 588, 6, 110, 3);
            InitKara(lblHinKara, "lblHinKara", 702, 9);
            InitBox(txtHinCdTo, "txtHinCdTo", 724, 6, 110, 4);
            InitLabel(lblKey, "lblKey", "並べ替え", 8, 34);
            InitBox(cboKey1, "cboKey1", 90, 34, 120, 5);
            InitBox(cboKey2, "cboKey2", 214, 34, 120, 6);
            InitBox(cboKey3, "cboKey3", 338, 34, 120, 7);
            foreach (Ctl_GcColorCombo cbo in new[] { cboKey1, cboKey2, cboKey3 })
            {
                cbo.DropDownStyle = ComboBoxStyle.DropDownList;
                cbo.ListHeaderPane.Visible = false;
            }
            chkKaiPage.AutoSize = true;
            chkKaiPage.Location = new Point(470, 36);
            chkKaiPage.Name = "chkKaiPage";
            chkKaiPage.TabIndex = 8;
            chkKaiPage.Text = "並べ替え1改ページ";
            chkPreview.AutoSize = true;
            chkPreview.Location = new Point(620, 36);
            chkPreview.Name = "chkPreview";
            chkPreview.TabIndex = 9;
            chkPreview.Text = "プレビュー";
            btnSearch.Location = new Point(740, 32);
            btnSearch.Name = "btnSearch";
            btnSearch.Size = new Size(100, 26);
            btnSearch.TabIndex = 10;
            btnSearch.Text = "検索(F1)";
            btnSearch.UseVisualStyleBackColor = true;
            btnSearch.Click += btnSearch_Click;
            //
            // spdMain：並べ替えごとの入庫・出庫の数量と金額
            //
            spdMain.Dock = DockStyle.Fill;
            spdMain.Name = "spdMain";
            spdMain.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] { spdMain_Sheet1 });
            spdMain_Sheet1.SheetName = "入出庫明細表";
            spdMain_Sheet1.RowCount = 0;
            spdMain_Sheet1.ColumnCount = 0;
            spdMain_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly;
            //
            // FRM_LZ01_001
            //
            AutoScaleMode = AutoScaleMode.None;
            ClientSize = new Size(900, 600);
            Name = "FRM_LZ01_001";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "入出庫明細表";
            Load += FRM_LZ01_001_Load;
            FormClosing += FRM_LZ01_001_FormClosing;
            KeyDown += FRM_LZ01_001_KeyDown;
            pnlFoot.ResumeLayout(false);
            pnlTitle.ResumeLayout(false);
            pnlTitle.PerformLayout();
            pnlJoken.ResumeLayout(false);
            pnlJoken.PerformLayout();
            pnl1.ResumeLayout(false);
            ResumeLayout(false);
        }

        private static void InitLabel(Label PO_Lbl, string PI_Name, string PI_Text, int PI_X, int PI_Y)
        {
            PO_Lbl.BackColor = Color.FromArgb(153, 221, 187);
            PO_Lbl.Location = new Point(PI_X, PI_Y);
            PO_Lbl.Name = PI_Name;
            PO_Lbl.Size = new Size(80, 21);
            PO_Lbl.Text = PI_Text;
            PO_Lbl.TextAlign = ContentAlignment.MiddleCenter;
        }

        private static void InitKara(Label PO_Lbl, string PI_Name, int PI_X, int PI_Y)
        {
            PO_Lbl.AutoSize = true;
            PO_Lbl.Location = new Point(PI_X, PI_Y);
            PO_Lbl.Name = PI_Name;
            PO_Lbl.Text = "～";
        }

        private static void InitBox(Control PO_Box, string PI_Name, int PI_X, int PI_Y, int PI_W, int PI_TabIndex)
        {
            PO_Box.Location = new Point(PI_X, PI_Y);
            PO_Box.Name = PI_Name;
            PO_Box.Size = new Size(PI_W, 21);
            PO_Box.TabIndex = PI_TabIndex;
        }
    }
}

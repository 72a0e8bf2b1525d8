namespace MiteRio
{
	partial class FRM_LU10_001
	{
		private void InitializeComponent()
		{
			this.pnlJoken1 = new System.Windows.Forms.Panel();
			this.lblJigyou_Title = new System.Windows.Forms.Label();
			this.cboJigyou = new Ctl_GcColorCombo(this.components);
			this.pnlSimeType = new System.Windows.Forms.Panel();
			this.lblSimeYmd_Title = new System.Windows.Forms.Label();
			this.txtSimeYmd = new Ctl_GcColorDate(this.components);
			this.lblKariSimeYmd_Title = new System.Windows.Forms.Label();
			this.txtKariSimeYmd = new Ctl_GcColorDate(this.components);
			this.btnSearch = new System.Windows.Forms.Button();
			this.spd1 = new FarPoint.Win.Spread.FpSpread();
			this.spd1_Main = new FarPoint.Win.Spread.SheetView();
			this.pnlTitle.SuspendLayout();
			this.pnl1.SuspendLayout();
			this.pnlJoken1.SuspendLayout();
			this.pnlSimeType.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.spd1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.spd1_Main)).BeginInit();
			this.SuspendLayout();
			//
			// lblFrmTitle
			//
			this.lblFrmTitle.Text = "請求締切処理";
			//
			// btnF5
			//
			this.btnF5.Text = "実行";
			this.btnF6.Text = "";
			this.btnF7.Text = "";
			this.btnF8.Text = "";
			this.btnF9.Text = "";
			this.btnF10.Text = "";
			this.btnF11.Text = "";
			//
			// pnl1
			//
			this.pnl1.Anchor = System.Windows.Forms.AnchorStyles.None;
			this.pnl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnl1.Controls.Add(this.spd1);
			this.pnl1.Controls.Add(this.pnlJoken1);
			//
			// pnlJoken1
			//
			this.pnlJoken1.Controls.Add(this.lblJigyou_Title);
			this.pnlJoken1.Controls.Add(this.cboJigyou);
			this.pnlJoken1.Controls.Add(this.pnlSimeType);
			this.pnlJoken1.Controls.Add(this.btnSearch);
			this.pnlJoken1.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlJoken1.Name = "pnlJoken1";
			this.pnlJoken1.Size = new System.Drawing.Size(792, 56);
			this.pnlJoken1.TabIndex = 0;
			//
			// lblJigyou_Title
			//
			this.lblJigyou_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblJigyou_Title.Location = new System.Drawing.Point(4, 4);
			this.lblJigyou_Title.Name = "lblJigyou_Title";
			this.lblJigyou_Title.Size = new System.Drawing.Size(70, 19);
			this.lblJigyou_Title.Text = "事業所";
			this.lblJigyou_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			// cboJigyou
			//
			this.cboJigyou.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboJigyou.Location = new System.Drawing.Point(74, 4);
			this.cboJigyou.Name = "cboJigyou";
			this.cboJigyou.Size = new System.Drawing.Size(150, 19);
			this.cboJigyou.TabIndex = 0;
			//
			// pnlSimeType
			//
			this.pnlSimeType.Controls.Add(this.lblSimeYmd_Title);
			this.pnlSimeType.Controls.Add(this.txtSimeYmd);
			this.pnlSimeType.Controls.Add(this.lblKariSimeYmd_Title);
			this.pnlSimeType.Controls.Add(this.txtKariSimeYmd);
			this.pnlSimeType.Location = new System.Drawing.Point(240, 0);
			this.pnlSimeType.Name = "pnlSimeType";
			this.pnlSimeType.Size = new System.Drawing.Size(200, 52);
			this.pnlSimeType.TabIndex = 1;
			//
			// lblSimeYmd_Title
			//
			this.lblSimeYmd_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblSimeYmd_Title.Location = new System.Drawing.Point(0, 4);
			this.lblSimeYmd_Title.Name = "lblSimeYmd_Title";
			this.lblSimeYmd_Title.Size = new System.Drawing.Size(70, 19);
			this.lblSimeYmd_Title.Text = "締日";
			this.lblSimeYmd_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			// txtSimeYmd
			//
			this.txtSimeYmd.Location = new System.Drawing.Point(70, 4);
			this.txtSimeYmd.Name = "txtSimeYmd";
			this.txtSimeYmd.Size = new System.Drawing.Size(111, 19);
			this.txtSimeYmd.TabIndex = 0;
			//
			// lblKariSimeYmd_Title
			//
			this.lblKariSimeYmd_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblKariSimeYmd_Title.Location = new System.Drawing.Point(0, 28);
			this.lblKariSimeYmd_Title.Name = "lblKariSimeYmd_Title";
			this.lblKariSimeYmd_Title.Size = new System.Drawing.Size(70, 19);
			this.lblKariSimeYmd_Title.Text = "仮締日";
			this.lblKariSimeYmd_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			// txtKariSimeYmd
			//
			this.txtKariSimeYmd.Location = new System.Drawing.Point(70, 28);
			this.txtKariSimeYmd.Name = "txtKariSimeYmd";
			this.txtKariSimeYmd.Size = new System.Drawing.Size(111, 19);
			this.txtKariSimeYmd.TabIndex = 1;
			//
			// btnSearch
			//
			this.btnSearch.Location = new System.Drawing.Point(460, 4);
			this.btnSearch.Name = "btnSearch";
			this.btnSearch.Size = new System.Drawing.Size(90, 43);
			this.btnSearch.TabIndex = 2;
			this.btnSearch.Text = "検索(F1)";
			this.btnSearch.UseVisualStyleBackColor = true;
			this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
			//
			// spd1
			//
			this.spd1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.spd1.Name = "spd1";
			this.spd1.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] { this.spd1_Main });
			this.spd1.TabIndex = 1;
			//
			// spd1_Main
			//
			this.spd1_Main.SheetName = "Main";
			//
			// FRM_LU10_001
			//
			this.ClientSize = new System.Drawing.Size(792, 520);
			this.MinimumSize = new System.Drawing.Size(800, 400);
			this.Name = "FRM_LU10_001";
			this.Text = "請求締切処理";
			this.Controls.SetChildIndex(this.pnl1, 0);
			this.Load += new System.EventHandler(this.FRM_LU10_001_Load);
			this.pnlTitle.ResumeLayout(false);
			this.pnlTitle.PerformLayout();
			this.pnl1.ResumeLayout(false);
			this.pnlJoken1.ResumeLayout(false);
			this.pnlSimeType.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.spd1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.spd1_Main)).EndInit();
			this.ResumeLayout(false);
		}

		private System.Windows.Forms.Panel pnlJoken1;
		private System.Windows.Forms.Label lblJigyou_Title;
		private Ctl_GcColorCombo cboJigyou;
		private System.Windows.Forms.Panel pnlSimeType;
		private System.Windows.Forms.Label lblSimeYmd_Title;
		private Ctl_GcColorDate txtSimeYmd;
		private System.Windows.Forms.Label lblKariSimeYmd_Title;
		private Ctl_GcColorDate txtKariSimeYmd;
		private System.Windows.Forms.Button btnSearch;
		private FarPoint.Win.Spread.FpSpread spd1;
		private FarPoint.Win.Spread.SheetView spd1_Main;
	}
}

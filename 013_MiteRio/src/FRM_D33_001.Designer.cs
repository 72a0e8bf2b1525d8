namespace MiteRio
{
    public partial class FRM_D33_001 : FRM_COM01_001
    {
        #region " Windows フォーム デザイナで生成されたコード "

        //この呼び出しは、Windows フォーム デザイナで必要です。
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType1 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType2 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType3 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType4 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType5 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType6 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.NumberCellType NumberCellType1 = new FarPoint.Win.Spread.CellType.NumberCellType();
            FarPoint.Win.Spread.CellType.NumberCellType NumberCellType2 = new FarPoint.Win.Spread.CellType.NumberCellType();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType7 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType8 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType9 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType10 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType TextCellType11 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.NumberCellType NumberCellType3 = new FarPoint.Win.Spread.CellType.NumberCellType();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FRM_D33_001));
            this.Ani_ProgressRev1 = new MiteRio.Ani_ProgressRev();
            this.grpKey = new System.Windows.Forms.GroupBox();
            this.pnlKey = new System.Windows.Forms.Panel();
            this.lblZeiKbn = new System.Windows.Forms.Label();
            this.txtSirskNm2 = new MiteRio.Ctl_GcColorText(this.components);
            this.txtSirskNm1 = new MiteRio.Ctl_GcColorText(this.components);
            this.txtSirskCd = new MiteRio.Ctl_GcColorText(this.components);
            this.DropDownButton4 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblZeiKbn_Title = new System.Windows.Forms.Label();
            this.lblSirsk_Title = new System.Windows.Forms.Label();
            this.txtDenNo = new MiteRio.Ctl_GcColorText(this.components);
            this.DropDownButton1 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblDenNo_Title = new System.Windows.Forms.Label();
            this.grpHd = new System.Windows.Forms.GroupBox();
            this.pnlHd = new System.Windows.Forms.Panel();
            this.pnlHdLine_4 = new System.Windows.Forms.Panel();
            this.cboKazei3 = new MiteRio.Ctl_GcColorCombo(this.components);
            this.txtZei3 = new MiteRio.Ctl_GcColorNum(this.components);
            this.DropDownButton10 = new GrapeCity.Win.Editors.DropDownButton();
            this.cboKazei2 = new MiteRio.Ctl_GcColorCombo(this.components);
            this.cboKazei = new MiteRio.Ctl_GcColorCombo(this.components);
            this.txtZei2 = new MiteRio.Ctl_GcColorNum(this.components);
            this.DropDownButton8 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblZei_Title = new System.Windows.Forms.Label();
            this.txtZei = new MiteRio.Ctl_GcColorNum(this.components);
            this.DropDownButton7 = new GrapeCity.Win.Editors.DropDownButton();
            this.txtSirDenNo = new MiteRio.Ctl_GcColorText(this.components);
            this.DropDownButton5 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblSirDenNo_Title = new System.Windows.Forms.Label();
            this.btnSaihaifu = new System.Windows.Forms.Button();
            this.lblKeihiGokei_Title = new System.Windows.Forms.Label();
            this.lblKeihiGokei = new System.Windows.Forms.Label();
            this.lblKeihi_Title = new System.Windows.Forms.Label();
            this.txtKeihi = new MiteRio.Ctl_GcColorNum(this.components);
            this.lblKanzei_Title = new System.Windows.Forms.Label();
            this.txtKanzei = new MiteRio.Ctl_GcColorNum(this.components);
            this.pnlHdLine_3 = new System.Windows.Forms.Panel();
            this.lblMemo = new System.Windows.Forms.Label();
            this.btnMemo = new System.Windows.Forms.Button();
            this.txtTekiNm2 = new MiteRio.Ctl_GcColorText(this.components);
            this.txtTekiNm1 = new MiteRio.Ctl_GcColorText(this.components);
            this.txtTekiCd = new MiteRio.Ctl_GcColorText(this.components);
            this.DropDownButton6 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblTekiyou_Title = new System.Windows.Forms.Label();
            this.pnlHdLine_2 = new System.Windows.Forms.Panel();
            this.lblJigyouRm = new System.Windows.Forms.Label();
            this.lblJigyou_Title = new System.Windows.Forms.Label();
            this.txtTanCd = new MiteRio.Ctl_GcColorText(this.components);
            this.DropDownButton11 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblTanRm = new System.Windows.Forms.Label();
            this.lblTanto_Title = new System.Windows.Forms.Label();
            this.pnlHdLine_1 = new System.Windows.Forms.Panel();
            this.pnlGenkakeFl = new System.Windows.Forms.Panel();
            this.radGenkakeFl_Mae = new MiteRio.Ctl_ColorRadio();
            this.radGenkakeFl_Cash = new MiteRio.Ctl_ColorRadio();
            this.radGenkakeFl_Kake = new MiteRio.Ctl_ColorRadio();
            this.lblGenkakeFl_Title = new System.Windows.Forms.Label();
            this.chkKeijoFl = new MiteRio.Ctl_ColorCheck();
            this.txtSimeYmd = new MiteRio.Ctl_GcColorDate(this.components);
            this.lblSimeYmd_Title = new System.Windows.Forms.Label();
            this.txtDenYmd = new MiteRio.Ctl_GcColorDate(this.components);
            this.lblDenYmd_Title = new System.Windows.Forms.Label();
            this.pnlSetumei = new System.Windows.Forms.Panel();
            this.lblSetumei = new System.Windows.Forms.Label();
            this.grpBd = new System.Windows.Forms.GroupBox();
            this.pnlBd_Spd = new System.Windows.Forms.Panel();
            this.txtEditorNum = new MiteRio.Ctl_GcColorNum(this.components);
            this.DropDownButton9 = new GrapeCity.Win.Editors.DropDownButton();
            this.spd1 = new FarPoint.Win.Spread.FpSpread();
            this.spd1_Main = new FarPoint.Win.Spread.SheetView();
            this.pnlBd_Total = new System.Windows.Forms.Panel();
            this.lblHaifuGokei_Keihi = new System.Windows.Forms.Label();
            this.lblHaifuGokei_Kanzei = new System.Windows.Forms.Label();
            this.lblHaifuGap_Keihi = new System.Windows.Forms.Label();
            this.lblHaifuGap_Title = new System.Windows.Forms.Label();
            this.lblHaifuGap_Kanzei = new System.Windows.Forms.Label();
            this.lblHaifuGokei_Title = new System.Windows.Forms.Label();
            this.bgwKousin = new System.ComponentModel.BackgroundWorker();
            this.lblMode = new System.Windows.Forms.Label();
            this.bgwKick_WithWait = new System.ComponentModel.BackgroundWorker();
            this.GcShortcut1 = new GrapeCity.Win.Editors.GcShortcut(this.components);
            this.bgwKick_NoWait = new System.ComponentModel.BackgroundWorker();
            this.lblDenpyoInfo = new System.Windows.Forms.Label();
            this.pnlFoot.SuspendLayout();
            this.pnlTitle.SuspendLayout();
            this.pnl1.SuspendLayout();
            this.grpKey.SuspendLayout();
            this.pnlKey.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtSirskNm2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSirskNm1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSirskCd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDenNo)).BeginInit();
            this.grpHd.SuspendLayout();
            this.pnlHd.SuspendLayout();
            this.pnlHdLine_4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cboKazei3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZei3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboKazei2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboKazei)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZei2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZei)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSirDenNo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtKeihi)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtKanzei)).BeginInit();
            this.pnlHdLine_3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtTekiNm2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTekiNm1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTekiCd)).BeginInit();
            this.pnlHdLine_2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtTanCd)).BeginInit();
            this.pnlHdLine_1.SuspendLayout();
            this.pnlGenkakeFl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtSimeYmd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDenYmd)).BeginInit();
            this.pnlSetumei.SuspendLayout();
            this.grpBd.SuspendLayout();
            this.pnlBd_Spd.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtEditorNum)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.spd1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.spd1_Main)).BeginInit();
            this.pnlBd_Total.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlFoot
            // 
            this.pnlFoot.Controls.Add(this.lblDenpyoInfo);
            this.pnlFoot.Location = new System.Drawing.Point(0, 551);
            this.pnlFoot.Size = new System.Drawing.Size(1192, 42);
            this.pnlFoot.TabIndex = 3;
            this.pnlFoot.Controls.SetChildIndex(this.lblF6, 0);
            this.pnlFoot.Controls.SetChildIndex(this.lblF7, 0);
            this.pnlFoot.Controls.SetChildIndex(this.lblF8, 0);
            this.pnlFoot.Controls.SetChildIndex(this.lblF9, 0);
            this.pnlFoot.Controls.SetChildIndex(this.lblF10, 0);
            this.pnlFoot.Controls.SetChildIndex(this.lblF11, 0);
            this.pnlFoot.Controls.SetChildIndex(this.lblF12, 0);
            this.pnlFoot.Controls.SetChildIndex(this.lblF5, 0);
            this.pnlFoot.Controls.SetChildIndex(this.btnF9, 0);
            this.pnlFoot.Controls.SetChildIndex(this.btnF10, 0);
            this.pnlFoot.Controls.SetChildIndex(this.btnF8, 0);
            this.pnlFoot.Controls.SetChildIndex(this.btnF11, 0);
            this.pnlFoot.Controls.SetChildIndex(this.btnF7, 0);
            this.pnlFoot.Controls.SetChildIndex(this.btnF12, 0);
            this.pnlFoot.Controls.SetChildIndex(this.btnF6, 0);
            this.pnlFoot.Controls.SetChildIndex(this.btnF5, 0);
            this.pnlFoot.Controls.SetChildIndex(this.lblDenpyoInfo, 0);
            // 
            // btnF5
            // 
            this.btnF5.Text = "更新";
            // 
            // btnF11
            // 
            this.btnF11.Text = "";
            // 
            // btnF8
            // 
            this.btnF8.Text = "修正";
            // 
            // btnF10
            // 
            this.btnF10.Text = "";
            // 
            // pnlTitle
            // 
            this.pnlTitle.Controls.Add(this.lblMode);
            this.pnlTitle.Controls.Add(this.Ani_ProgressRev1);
            this.pnlTitle.Size = new System.Drawing.Size(1192, 34);
            this.pnlTitle.TabIndex = 0;
            this.pnlTitle.Controls.SetChildIndex(this.Ani_ProgressRev1, 0);
            this.pnlTitle.Controls.SetChildIndex(this.lblFrmTitle, 0);
            this.pnlTitle.Controls.SetChildIndex(this.lblMode, 0);
            // 
            // lblFrmTitle
            // 
            this.lblFrmTitle.TabIndex = 0;
            this.lblFrmTitle.Text = C_GAMEN_NAME;
            // 
            // pnl1
            // 
            this.pnl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnl1.Controls.Add(this.grpBd);
            this.pnl1.Controls.Add(this.grpHd);
            this.pnl1.Controls.Add(this.grpKey);
            this.pnl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnl1.Location = new System.Drawing.Point(0, 34);
            this.pnl1.Size = new System.Drawing.Size(1192, 490);
            this.pnl1.TabIndex = 1;
            // 
            // Ani_ProgressRev1
            // 
            this.Ani_ProgressRev1.BackColor = System.Drawing.Color.Transparent;
            this.Ani_ProgressRev1.Font = new System.Drawing.Font("ＭＳ ゴシック", 9.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.Ani_ProgressRev1.Location = new System.Drawing.Point(457, 3);
            this.Ani_ProgressRev1.Name = "Ani_ProgressRev1";
            this.Ani_ProgressRev1.Size = new System.Drawing.Size(80, 10);
            this.Ani_ProgressRev1.StepInterval = 100;
            this.Ani_ProgressRev1.TabIndex = 1;
            this.Ani_ProgressRev1.TopDotColor = System.Drawing.Color.OrangeRed;
            this.Ani_ProgressRev1.Visible = false;
            // 
            // grpKey
            // 
            this.grpKey.BackColor = System.Drawing.Color.Transparent;
            this.grpKey.Controls.Add(this.pnlKey);
            this.grpKey.Dock = System.Windows.Forms.DockStyle.Top;
            this.grpKey.Location = new System.Drawing.Point(0, 0);
            this.grpKey.Name = "grpKey";
            this.grpKey.Size = new System.Drawing.Size(1190, 64);
            this.grpKey.TabIndex = 1;
            this.grpKey.TabStop = false;
            this.grpKey.Text = "伝票指定";
            // 
            // pnlKey
            // 
            this.pnlKey.Controls.Add(this.lblZeiKbn);
            this.pnlKey.Controls.Add(this.txtSirskNm2);
            this.pnlKey.Controls.Add(this.txtSirskNm1);
            this.pnlKey.Controls.Add(this.txtSirskCd);
            this.pnlKey.Controls.Add(this.lblZeiKbn_Title);
            this.pnlKey.Controls.Add(this.lblSirsk_Title);
            this.pnlKey.Controls.Add(this.txtDenNo);
            this.pnlKey.Controls.Add(this.lblDenNo_Title);
            this.pnlKey.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlKey.Location = new System.Drawing.Point(3, 16);
            this.pnlKey.Name = "pnlKey";
            this.pnlKey.Size = new System.Drawing.Size(1184, 45);
            this.pnlKey.TabIndex = 0;
            // 
            // lblZeiKbn
            // 
            this.lblZeiKbn.BackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.lblZeiKbn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblZeiKbn.ForeColor = System.Drawing.Color.Black;
            this.lblZeiKbn.Location = new System.Drawing.Point(613, 1);
            this.lblZeiKbn.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
            this.lblZeiKbn.Name = "lblZeiKbn";
            this.lblZeiKbn.Size = new System.Drawing.Size(101, 19);
            this.lblZeiKbn.TabIndex = 9;
            this.lblZeiKbn.Text = "伝票毎外税";
            this.lblZeiKbn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // txtSirskNm2
            // 
            this.txtSirskNm2.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtSirskNm2.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtSirskNm2.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtSirskNm2.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtSirskNm2.DisabledForeColor = System.Drawing.Color.Black;
            this.txtSirskNm2.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtSirskNm2.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtSirskNm2.HighlightText = true;
            this.txtSirskNm2.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtSirskNm2.Location = new System.Drawing.Point(523, 22);
            this.txtSirskNm2.MaxLength = 40;
            this.txtSirskNm2.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtSirskNm2.Name = "txtSirskNm2";
            this.txtSirskNm2.Size = new System.Drawing.Size(290, 19);
            this.txtSirskNm2.TabIndex = 7;
            this.txtSirskNm2.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
            // 
            // txtSirskNm1
            // 
            this.txtSirskNm1.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtSirskNm1.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtSirskNm1.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtSirskNm1.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtSirskNm1.DisabledForeColor = System.Drawing.Color.Black;
            this.txtSirskNm1.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtSirskNm1.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtSirskNm1.HighlightText = true;
            this.txtSirskNm1.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtSirskNm1.Location = new System.Drawing.Point(228, 22);
            this.txtSirskNm1.MaxLength = 40;
            this.txtSirskNm1.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtSirskNm1.Name = "txtSirskNm1";
            this.txtSirskNm1.Size = new System.Drawing.Size(292, 19);
            this.txtSirskNm1.TabIndex = 6;
            this.txtSirskNm1.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
            // 
            // txtSirskCd
            // 
            this.txtSirskCd.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtSirskCd.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtSirskCd.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
            this.txtSirskCd.BackColor = System.Drawing.Color.White;
            this.txtSirskCd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtSirskCd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtSirskCd.DisabledForeColor = System.Drawing.Color.Black;
            this.txtSirskCd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtSirskCd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtSirskCd.ForeColor = System.Drawing.Color.Black;
            this.txtSirskCd.Format = "Aa9";
            this.txtSirskCd.HighlightText = true;
            this.txtSirskCd.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtSirskCd.Location = new System.Drawing.Point(91, 22);
            this.txtSirskCd.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.txtSirskCd.MaxLength = 14;
            this.txtSirskCd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtSirskCd.Name = "txtSirskCd";
            this.txtSirskCd.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton4 });
            this.txtSirskCd.Size = new System.Drawing.Size(136, 19);
            this.txtSirskCd.TabIndex = 5;
            this.txtSirskCd.Text = "XXXXQXXXXQXXXX";
            this.DropDownButton4.Name = "DropDownButton4";
            // 
            // lblZeiKbn_Title
            // 
            this.lblZeiKbn_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblZeiKbn_Title.ForeColor = System.Drawing.Color.Black;
            this.lblZeiKbn_Title.Location = new System.Drawing.Point(523, 1);
            this.lblZeiKbn_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblZeiKbn_Title.Name = "lblZeiKbn_Title";
            this.lblZeiKbn_Title.Size = new System.Drawing.Size(90, 19);
            this.lblZeiKbn_Title.TabIndex = 8;
            this.lblZeiKbn_Title.Text = "税処理区分";
            this.lblZeiKbn_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblSirsk_Title
            // 
            this.lblSirsk_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblSirsk_Title.ForeColor = System.Drawing.Color.Black;
            this.lblSirsk_Title.Location = new System.Drawing.Point(0, 22);
            this.lblSirsk_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblSirsk_Title.Name = "lblSirsk_Title";
            this.lblSirsk_Title.Size = new System.Drawing.Size(90, 19);
            this.lblSirsk_Title.TabIndex = 4;
            this.lblSirsk_Title.Text = "仕入先";
            this.lblSirsk_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtDenNo
            // 
            this.txtDenNo.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtDenNo.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtDenNo.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
            this.txtDenNo.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtDenNo.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtDenNo.DisabledForeColor = System.Drawing.Color.Black;
            this.txtDenNo.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtDenNo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtDenNo.Format = "9";
            this.txtDenNo.HighlightText = true;
            this.txtDenNo.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtDenNo.Location = new System.Drawing.Point(91, 1);
            this.txtDenNo.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.txtDenNo.MaxLength = 9;
            this.txtDenNo.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtDenNo.Name = "txtDenNo";
            this.txtDenNo.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton1 });
            this.txtDenNo.Size = new System.Drawing.Size(101, 19);
            this.txtDenNo.TabIndex = 1;
            this.txtDenNo.Text = "999999999";
            this.DropDownButton1.Name = "DropDownButton1";
            // 
            // lblDenNo_Title
            // 
            this.lblDenNo_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblDenNo_Title.ForeColor = System.Drawing.Color.Black;
            this.lblDenNo_Title.Location = new System.Drawing.Point(0, 1);
            this.lblDenNo_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblDenNo_Title.Name = "lblDenNo_Title";
            this.lblDenNo_Title.Size = new System.Drawing.Size(90, 19);
            this.lblDenNo_Title.TabIndex = 0;
            this.lblDenNo_Title.Text = "伝票No";
            this.lblDenNo_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // grpHd
            // 
            this.grpHd.BackColor = System.Drawing.Color.Transparent;
            this.grpHd.Controls.Add(this.pnlHd);
            this.grpHd.Dock = System.Windows.Forms.DockStyle.Top;
            this.grpHd.Location = new System.Drawing.Point(0, 64);
            this.grpHd.Name = "grpHd";
            this.grpHd.Size = new System.Drawing.Size(1190, 152);
            this.grpHd.TabIndex = 2;
            this.grpHd.TabStop = false;
            this.grpHd.Text = "基本情報";
            // 
            // pnlHd
            // 
            this.pnlHd.AutoScroll = true;
            this.pnlHd.Controls.Add(this.pnlHdLine_4);
            this.pnlHd.Controls.Add(this.pnlHdLine_3);
            this.pnlHd.Controls.Add(this.pnlHdLine_2);
            this.pnlHd.Controls.Add(this.pnlHdLine_1);
            this.pnlHd.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlHd.Location = new System.Drawing.Point(3, 16);
            this.pnlHd.Name = "pnlHd";
            this.pnlHd.Size = new System.Drawing.Size(1184, 133);
            this.pnlHd.TabIndex = 0;
            // 
            // pnlHdLine_4
            // 
            this.pnlHdLine_4.Controls.Add(this.cboKazei3);
            this.pnlHdLine_4.Controls.Add(this.txtZei3);
            this.pnlHdLine_4.Controls.Add(this.cboKazei2);
            this.pnlHdLine_4.Controls.Add(this.cboKazei);
            this.pnlHdLine_4.Controls.Add(this.txtZei2);
            this.pnlHdLine_4.Controls.Add(this.lblZei_Title);
            this.pnlHdLine_4.Controls.Add(this.txtZei);
            this.pnlHdLine_4.Controls.Add(this.txtSirDenNo);
            this.pnlHdLine_4.Controls.Add(this.lblSirDenNo_Title);
            this.pnlHdLine_4.Controls.Add(this.btnSaihaifu);
            this.pnlHdLine_4.Controls.Add(this.lblKeihiGokei_Title);
            this.pnlHdLine_4.Controls.Add(this.lblKeihiGokei);
            this.pnlHdLine_4.Controls.Add(this.lblKeihi_Title);
            this.pnlHdLine_4.Controls.Add(this.txtKeihi);
            this.pnlHdLine_4.Controls.Add(this.lblKanzei_Title);
            this.pnlHdLine_4.Controls.Add(this.txtKanzei);
            this.pnlHdLine_4.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlHdLine_4.Location = new System.Drawing.Point(0, 63);
            this.pnlHdLine_4.Name = "pnlHdLine_4";
            this.pnlHdLine_4.Size = new System.Drawing.Size(1184, 63);
            this.pnlHdLine_4.TabIndex = 3;
            // 
            // cboKazei3
            // 
            this.cboKazei3.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboKazei3.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboKazei3.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.cboKazei3.DisabledForeColor = System.Drawing.Color.Black;
            this.cboKazei3.DropDown.AllowResize = false;
            this.cboKazei3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboKazei3.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.cboKazei3.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.cboKazei3.ListDisabledItemStyle.BackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.cboKazei3.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
            this.cboKazei3.ListHeaderPane.Visible = false;
            this.cboKazei3.Location = new System.Drawing.Point(789, 42);
            this.cboKazei3.Name = "cboKazei3";
            this.cboKazei3.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboKazei3.Size = new System.Drawing.Size(55, 19);
            this.cboKazei3.Spin.Wrap = false;
            this.cboKazei3.TabIndex = 15;
            // 
            // txtZei3
            // 
            this.txtZei3.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtZei3.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtZei3.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtZei3.DisabledForeColor = System.Drawing.Color.Black;
            this.txtZei3.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtZei3.HighlightText = true;
            this.txtZei3.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtZei3.Location = new System.Drawing.Point(685, 42);
            this.txtZei3.Name = "txtZei3";
            this.txtZei3.orgDisableArrowKeys = false;
            this.txtZei3.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Allow;
            this.txtZei3.orgMaxValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            0});
            this.txtZei3.orgMinValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            -2147483648});
            this.txtZei3.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton10 });
            this.txtZei3.Size = new System.Drawing.Size(105, 19);
            this.txtZei3.TabIndex = 14;
            this.txtZei3.Value = new decimal(new int[] {
            999999999,
            0,
            0,
            0});
            this.DropDownButton10.Name = "DropDownButton10";
            // 
            // cboKazei2
            // 
            this.cboKazei2.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboKazei2.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboKazei2.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.cboKazei2.DisabledForeColor = System.Drawing.Color.Black;
            this.cboKazei2.DropDown.AllowResize = false;
            this.cboKazei2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboKazei2.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.cboKazei2.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.cboKazei2.ListDisabledItemStyle.BackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.cboKazei2.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
            this.cboKazei2.ListHeaderPane.Visible = false;
            this.cboKazei2.Location = new System.Drawing.Point(789, 21);
            this.cboKazei2.Name = "cboKazei2";
            this.cboKazei2.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboKazei2.Size = new System.Drawing.Size(55, 19);
            this.cboKazei2.Spin.Wrap = false;
            this.cboKazei2.TabIndex = 13;
            // 
            // cboKazei
            // 
            this.cboKazei.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.cboKazei.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboKazei.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.cboKazei.DisabledForeColor = System.Drawing.Color.Black;
            this.cboKazei.DropDown.AllowResize = false;
            this.cboKazei.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboKazei.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.cboKazei.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.cboKazei.ListDisabledItemStyle.BackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.cboKazei.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
            this.cboKazei.ListHeaderPane.Visible = false;
            this.cboKazei.Location = new System.Drawing.Point(789, 0);
            this.cboKazei.Name = "cboKazei";
            this.cboKazei.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboKazei.Size = new System.Drawing.Size(55, 19);
            this.cboKazei.Spin.Wrap = false;
            this.cboKazei.TabIndex = 11;
            // 
            // txtZei2
            // 
            this.txtZei2.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtZei2.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtZei2.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtZei2.DisabledForeColor = System.Drawing.Color.Black;
            this.txtZei2.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtZei2.HighlightText = true;
            this.txtZei2.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtZei2.Location = new System.Drawing.Point(685, 21);
            this.txtZei2.Name = "txtZei2";
            this.txtZei2.orgDisableArrowKeys = false;
            this.txtZei2.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Allow;
            this.txtZei2.orgMaxValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            0});
            this.txtZei2.orgMinValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            -2147483648});
            this.txtZei2.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton8 });
            this.txtZei2.Size = new System.Drawing.Size(105, 19);
            this.txtZei2.TabIndex = 12;
            this.txtZei2.Value = new decimal(new int[] {
            999999999,
            0,
            0,
            0});
            this.DropDownButton8.Name = "DropDownButton8";
            // 
            // lblZei_Title
            // 
            this.lblZei_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblZei_Title.ForeColor = System.Drawing.Color.Black;
            this.lblZei_Title.Location = new System.Drawing.Point(615, 0);
            this.lblZei_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblZei_Title.Name = "lblZei_Title";
            this.lblZei_Title.Size = new System.Drawing.Size(70, 61);
            this.lblZei_Title.TabIndex = 9;
            this.lblZei_Title.Text = C_SIR_DENPYOUZEI_HINMEI;
            this.lblZei_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtZei
            // 
            this.txtZei.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtZei.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtZei.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtZei.DisabledForeColor = System.Drawing.Color.Black;
            this.txtZei.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtZei.HighlightText = true;
            this.txtZei.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtZei.Location = new System.Drawing.Point(685, 0);
            this.txtZei.Name = "txtZei";
            this.txtZei.orgDisableArrowKeys = false;
            this.txtZei.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Allow;
            this.txtZei.orgMaxValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            0});
            this.txtZei.orgMinValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            -2147483648});
            this.txtZei.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton7 });
            this.txtZei.Size = new System.Drawing.Size(105, 19);
            this.txtZei.TabIndex = 10;
            this.txtZei.Value = new decimal(new int[] {
            999999999,
            0,
            0,
            0});
            this.DropDownButton7.Name = "DropDownButton7";
            // 
            // txtSirDenNo
            // 
            this.txtSirDenNo.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtSirDenNo.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtSirDenNo.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
            this.txtSirDenNo.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtSirDenNo.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtSirDenNo.DisabledForeColor = System.Drawing.Color.Black;
            this.txtSirDenNo.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtSirDenNo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtSirDenNo.Format = "9";
            this.txtSirDenNo.HighlightText = true;
            this.txtSirDenNo.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtSirDenNo.Location = new System.Drawing.Point(91, 1);
            this.txtSirDenNo.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.txtSirDenNo.MaxLength = 9;
            this.txtSirDenNo.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtSirDenNo.Name = "txtSirDenNo";
            this.txtSirDenNo.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton5 });
            this.txtSirDenNo.Size = new System.Drawing.Size(101, 19);
            this.txtSirDenNo.TabIndex = 1;
            this.txtSirDenNo.Text = "999999999";
            this.DropDownButton5.Name = "DropDownButton5";
            // 
            // lblSirDenNo_Title
            // 
            this.lblSirDenNo_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblSirDenNo_Title.ForeColor = System.Drawing.Color.Black;
            this.lblSirDenNo_Title.Location = new System.Drawing.Point(0, 1);
            this.lblSirDenNo_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblSirDenNo_Title.Name = "lblSirDenNo_Title";
            this.lblSirDenNo_Title.Size = new System.Drawing.Size(90, 19);
            this.lblSirDenNo_Title.TabIndex = 0;
            this.lblSirDenNo_Title.Text = "仕入伝票No";
            this.lblSirDenNo_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // btnSaihaifu
            // 
            this.btnSaihaifu.BackColor = System.Drawing.Color.FromArgb(51, 153, 153);
            this.btnSaihaifu.ForeColor = System.Drawing.Color.White;
            this.btnSaihaifu.Location = new System.Drawing.Point(492, 2);
            this.btnSaihaifu.Name = "btnSaihaifu";
            this.btnSaihaifu.Size = new System.Drawing.Size(94, 61);
            this.btnSaihaifu.TabIndex = 8;
            this.btnSaihaifu.Text = "再配賦";
            this.btnSaihaifu.UseVisualStyleBackColor = false;
            // 
            // lblKeihiGokei_Title
            // 
            this.lblKeihiGokei_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblKeihiGokei_Title.ForeColor = System.Drawing.Color.Black;
            this.lblKeihiGokei_Title.Location = new System.Drawing.Point(278, 42);
            this.lblKeihiGokei_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblKeihiGokei_Title.Name = "lblKeihiGokei_Title";
            this.lblKeihiGokei_Title.Size = new System.Drawing.Size(90, 19);
            this.lblKeihiGokei_Title.TabIndex = 6;
            this.lblKeihiGokei_Title.Text = "合計";
            this.lblKeihiGokei_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblKeihiGokei
            // 
            this.lblKeihiGokei.BackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.lblKeihiGokei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblKeihiGokei.ForeColor = System.Drawing.Color.Black;
            this.lblKeihiGokei.Location = new System.Drawing.Point(369, 42);
            this.lblKeihiGokei.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
            this.lblKeihiGokei.Name = "lblKeihiGokei";
            this.lblKeihiGokei.Size = new System.Drawing.Size(120, 19);
            this.lblKeihiGokei.TabIndex = 7;
            this.lblKeihiGokei.Text = "99,999,999,999";
            this.lblKeihiGokei.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblKeihi_Title
            // 
            this.lblKeihi_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblKeihi_Title.ForeColor = System.Drawing.Color.Black;
            this.lblKeihi_Title.Location = new System.Drawing.Point(278, 21);
            this.lblKeihi_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblKeihi_Title.Name = "lblKeihi_Title";
            this.lblKeihi_Title.Size = new System.Drawing.Size(90, 19);
            this.lblKeihi_Title.TabIndex = 4;
            this.lblKeihi_Title.Text = "諸経費";
            this.lblKeihi_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtKeihi
            // 
            this.txtKeihi.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtKeihi.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtKeihi.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtKeihi.DisabledForeColor = System.Drawing.Color.Black;
            this.txtKeihi.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtKeihi.HighlightText = true;
            this.txtKeihi.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtKeihi.Location = new System.Drawing.Point(369, 21);
            this.txtKeihi.Name = "txtKeihi";
            this.txtKeihi.orgDisableArrowKeys = false;
            this.txtKeihi.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Allow;
            this.txtKeihi.orgMaxValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            0});
            this.txtKeihi.orgMinValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            -2147483648});
            this.txtKeihi.Size = new System.Drawing.Size(120, 19);
            this.txtKeihi.TabIndex = 5;
            this.txtKeihi.Value = new decimal(new int[] {
            1215752191,
            23,
            0,
            0});
            // 
            // lblKanzei_Title
            // 
            this.lblKanzei_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblKanzei_Title.ForeColor = System.Drawing.Color.Black;
            this.lblKanzei_Title.Location = new System.Drawing.Point(278, 0);
            this.lblKanzei_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblKanzei_Title.Name = "lblKanzei_Title";
            this.lblKanzei_Title.Size = new System.Drawing.Size(90, 19);
            this.lblKanzei_Title.TabIndex = 2;
            this.lblKanzei_Title.Text = "関税";
            this.lblKanzei_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtKanzei
            // 
            this.txtKanzei.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtKanzei.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtKanzei.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtKanzei.DisabledForeColor = System.Drawing.Color.Black;
            this.txtKanzei.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtKanzei.HighlightText = true;
            this.txtKanzei.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtKanzei.Location = new System.Drawing.Point(369, 0);
            this.txtKanzei.Name = "txtKanzei";
            this.txtKanzei.orgDisableArrowKeys = false;
            this.txtKanzei.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Allow;
            this.txtKanzei.orgMaxValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            0});
            this.txtKanzei.orgMinValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            -2147483648});
            this.txtKanzei.Size = new System.Drawing.Size(120, 19);
            this.txtKanzei.TabIndex = 3;
            this.txtKanzei.Value = new decimal(new int[] {
            1215752191,
            23,
            0,
            0});
            // 
            // pnlHdLine_3
            // 
            this.pnlHdLine_3.Controls.Add(this.lblMemo);
            this.pnlHdLine_3.Controls.Add(this.btnMemo);
            this.pnlHdLine_3.Controls.Add(this.txtTekiNm2);
            this.pnlHdLine_3.Controls.Add(this.txtTekiNm1);
            this.pnlHdLine_3.Controls.Add(this.txtTekiCd);
            this.pnlHdLine_3.Controls.Add(this.lblTekiyou_Title);
            this.pnlHdLine_3.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlHdLine_3.Location = new System.Drawing.Point(0, 42);
            this.pnlHdLine_3.Name = "pnlHdLine_3";
            this.pnlHdLine_3.Size = new System.Drawing.Size(1184, 21);
            this.pnlHdLine_3.TabIndex = 2;
            // 
            // lblMemo
            // 
            this.lblMemo.AutoSize = true;
            this.lblMemo.ForeColor = System.Drawing.Color.Blue;
            this.lblMemo.Location = new System.Drawing.Point(710, 4);
            this.lblMemo.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblMemo.Name = "lblMemo";
            this.lblMemo.Size = new System.Drawing.Size(77, 13);
            this.lblMemo.TabIndex = 18;
            this.lblMemo.Text = "ＫＫＫＫＱ";
            this.lblMemo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // btnMemo
            // 
            this.btnMemo.BackColor = System.Drawing.Color.FromArgb(51, 153, 153);
            this.btnMemo.ForeColor = System.Drawing.Color.White;
            this.btnMemo.Location = new System.Drawing.Point(613, 0);
            this.btnMemo.Name = "btnMemo";
            this.btnMemo.Size = new System.Drawing.Size(94, 21);
            this.btnMemo.TabIndex = 6;
            this.btnMemo.Text = "メモ 有";
            this.btnMemo.UseVisualStyleBackColor = false;
            // 
            // txtTekiNm2
            // 
            this.txtTekiNm2.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtTekiNm2.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtTekiNm2.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtTekiNm2.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtTekiNm2.DisabledForeColor = System.Drawing.Color.Black;
            this.txtTekiNm2.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtTekiNm2.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtTekiNm2.HighlightText = true;
            this.txtTekiNm2.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtTekiNm2.Location = new System.Drawing.Point(369, 1);
            this.txtTekiNm2.MaxLength = 20;
            this.txtTekiNm2.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtTekiNm2.Name = "txtTekiNm2";
            this.txtTekiNm2.Size = new System.Drawing.Size(163, 19);
            this.txtTekiNm2.TabIndex = 3;
            this.txtTekiNm2.Text = "ＫＫＫＫＱＫＫＫＫＱ";
            // 
            // txtTekiNm1
            // 
            this.txtTekiNm1.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtTekiNm1.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtTekiNm1.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtTekiNm1.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtTekiNm1.DisabledForeColor = System.Drawing.Color.Black;
            this.txtTekiNm1.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtTekiNm1.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtTekiNm1.HighlightText = true;
            this.txtTekiNm1.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtTekiNm1.Location = new System.Drawing.Point(194, 1);
            this.txtTekiNm1.MaxLength = 20;
            this.txtTekiNm1.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtTekiNm1.Name = "txtTekiNm1";
            this.txtTekiNm1.Size = new System.Drawing.Size(174, 19);
            this.txtTekiNm1.TabIndex = 2;
            this.txtTekiNm1.Text = "ＫＫＫＫＱＫＫＫＫＱ";
            // 
            // txtTekiCd
            // 
            this.txtTekiCd.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtTekiCd.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtTekiCd.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
            this.txtTekiCd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtTekiCd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtTekiCd.DisabledForeColor = System.Drawing.Color.Black;
            this.txtTekiCd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtTekiCd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtTekiCd.Format = "Aa9";
            this.txtTekiCd.HighlightText = true;
            this.txtTekiCd.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtTekiCd.Location = new System.Drawing.Point(91, 1);
            this.txtTekiCd.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.txtTekiCd.MaxLength = 7;
            this.txtTekiCd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtTekiCd.Name = "txtTekiCd";
            this.txtTekiCd.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton6 });
            this.txtTekiCd.Size = new System.Drawing.Size(101, 19);
            this.txtTekiCd.TabIndex = 1;
            this.txtTekiCd.Text = "XXXXQXX";
            this.DropDownButton6.Name = "DropDownButton6";
            // 
            // lblTekiyou_Title
            // 
            this.lblTekiyou_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblTekiyou_Title.ForeColor = System.Drawing.Color.Black;
            this.lblTekiyou_Title.Location = new System.Drawing.Point(0, 1);
            this.lblTekiyou_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblTekiyou_Title.Name = "lblTekiyou_Title";
            this.lblTekiyou_Title.Size = new System.Drawing.Size(90, 19);
            this.lblTekiyou_Title.TabIndex = 0;
            this.lblTekiyou_Title.Text = "摘要";
            this.lblTekiyou_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnlHdLine_2
            // 
            this.pnlHdLine_2.Controls.Add(this.lblJigyouRm);
            this.pnlHdLine_2.Controls.Add(this.lblJigyou_Title);
            this.pnlHdLine_2.Controls.Add(this.txtTanCd);
            this.pnlHdLine_2.Controls.Add(this.lblTanRm);
            this.pnlHdLine_2.Controls.Add(this.lblTanto_Title);
            this.pnlHdLine_2.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlHdLine_2.Location = new System.Drawing.Point(0, 21);
            this.pnlHdLine_2.Name = "pnlHdLine_2";
            this.pnlHdLine_2.Size = new System.Drawing.Size(1184, 21);
            this.pnlHdLine_2.TabIndex = 1;
            // 
            // lblJigyouRm
            // 
            this.lblJigyouRm.AutoSize = true;
            this.lblJigyouRm.ForeColor = System.Drawing.Color.Black;
            this.lblJigyouRm.Location = new System.Drawing.Point(368, 4);
            this.lblJigyouRm.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblJigyouRm.Name = "lblJigyouRm";
            this.lblJigyouRm.Size = new System.Drawing.Size(77, 13);
            this.lblJigyouRm.TabIndex = 4;
            this.lblJigyouRm.Text = "ＫＫＫＫＱ";
            this.lblJigyouRm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblJigyou_Title
            // 
            this.lblJigyou_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblJigyou_Title.ForeColor = System.Drawing.Color.Black;
            this.lblJigyou_Title.Location = new System.Drawing.Point(278, 1);
            this.lblJigyou_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblJigyou_Title.Name = "lblJigyou_Title";
            this.lblJigyou_Title.Size = new System.Drawing.Size(90, 19);
            this.lblJigyou_Title.TabIndex = 3;
            this.lblJigyou_Title.Text = "事業所";
            this.lblJigyou_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtTanCd
            // 
            this.txtTanCd.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtTanCd.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut;
            this.txtTanCd.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
            this.txtTanCd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtTanCd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtTanCd.DisabledForeColor = System.Drawing.Color.Black;
            this.txtTanCd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtTanCd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtTanCd.Format = "Aa9";
            this.txtTanCd.HighlightText = true;
            this.txtTanCd.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtTanCd.Location = new System.Drawing.Point(91, 1);
            this.txtTanCd.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.txtTanCd.MaxLength = 4;
            this.txtTanCd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtTanCd.Name = "txtTanCd";
            this.txtTanCd.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton11 });
            this.txtTanCd.Size = new System.Drawing.Size(66, 19);
            this.txtTanCd.TabIndex = 1;
            this.txtTanCd.Text = "XXXX";
            this.DropDownButton11.Name = "DropDownButton11";
            // 
            // lblTanRm
            // 
            this.lblTanRm.AutoSize = true;
            this.lblTanRm.ForeColor = System.Drawing.Color.Black;
            this.lblTanRm.Location = new System.Drawing.Point(157, 4);
            this.lblTanRm.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblTanRm.Name = "lblTanRm";
            this.lblTanRm.Size = new System.Drawing.Size(77, 13);
            this.lblTanRm.TabIndex = 2;
            this.lblTanRm.Text = "ＫＫＫＫＱ";
            this.lblTanRm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblTanto_Title
            // 
            this.lblTanto_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblTanto_Title.ForeColor = System.Drawing.Color.Black;
            this.lblTanto_Title.Location = new System.Drawing.Point(0, 1);
            this.lblTanto_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblTanto_Title.Name = "lblTanto_Title";
            this.lblTanto_Title.Size = new System.Drawing.Size(90, 19);
            this.lblTanto_Title.TabIndex = 0;
            this.lblTanto_Title.Text = "担当者";
            this.lblTanto_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnlHdLine_1
            // 
            this.pnlHdLine_1.Controls.Add(this.pnlGenkakeFl);
            this.pnlHdLine_1.Controls.Add(this.lblGenkakeFl_Title);
            this.pnlHdLine_1.Controls.Add(this.chkKeijoFl);
            this.pnlHdLine_1.Controls.Add(this.txtSimeYmd);
            this.pnlHdLine_1.Controls.Add(this.lblSimeYmd_Title);
            this.pnlHdLine_1.Controls.Add(this.txtDenYmd);
            this.pnlHdLine_1.Controls.Add(this.lblDenYmd_Title);
            this.pnlHdLine_1.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlHdLine_1.Location = new System.Drawing.Point(0, 0);
            this.pnlHdLine_1.Name = "pnlHdLine_1";
            this.pnlHdLine_1.Size = new System.Drawing.Size(1184, 21);
            this.pnlHdLine_1.TabIndex = 0;
            // 
            // pnlGenkakeFl
            // 
            this.pnlGenkakeFl.BackColor = System.Drawing.Color.Transparent;
            this.pnlGenkakeFl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlGenkakeFl.Controls.Add(this.radGenkakeFl_Mae);
            this.pnlGenkakeFl.Controls.Add(this.radGenkakeFl_Cash);
            this.pnlGenkakeFl.Controls.Add(this.radGenkakeFl_Kake);
            this.pnlGenkakeFl.Location = new System.Drawing.Point(705, 1);
            this.pnlGenkakeFl.Name = "pnlGenkakeFl";
            this.pnlGenkakeFl.Size = new System.Drawing.Size(170, 19);
            this.pnlGenkakeFl.TabIndex = 5;
            this.pnlGenkakeFl.Visible = false;
            // 
            // radGenkakeFl_Mae
            // 
            this.radGenkakeFl_Mae.AutoSize = true;
            this.radGenkakeFl_Mae.Location = new System.Drawing.Point(523, 1);
            this.radGenkakeFl_Mae.Name = "radGenkakeFl_Mae";
            this.radGenkakeFl_Mae.Size = new System.Drawing.Size(53, 17);
            this.radGenkakeFl_Mae.TabIndex = 2;
            this.radGenkakeFl_Mae.Text = "前払";
            this.radGenkakeFl_Mae.UseVisualStyleBackColor = true;
            // 
            // radGenkakeFl_Cash
            // 
            this.radGenkakeFl_Cash.AutoSize = true;
            this.radGenkakeFl_Cash.Location = new System.Drawing.Point(50, 0);
            this.radGenkakeFl_Cash.Name = "radGenkakeFl_Cash";
            this.radGenkakeFl_Cash.Size = new System.Drawing.Size(53, 17);
            this.radGenkakeFl_Cash.TabIndex = 1;
            this.radGenkakeFl_Cash.Text = "現金";
            this.radGenkakeFl_Cash.UseVisualStyleBackColor = true;
            // 
            // radGenkakeFl_Kake
            // 
            this.radGenkakeFl_Kake.AutoSize = true;
            this.radGenkakeFl_Kake.Checked = true;
            this.radGenkakeFl_Kake.Location = new System.Drawing.Point(4, 0);
            this.radGenkakeFl_Kake.Name = "radGenkakeFl_Kake";
            this.radGenkakeFl_Kake.Size = new System.Drawing.Size(39, 17);
            this.radGenkakeFl_Kake.TabIndex = 0;
            this.radGenkakeFl_Kake.TabStop = true;
            this.radGenkakeFl_Kake.Text = "掛";
            this.radGenkakeFl_Kake.UseVisualStyleBackColor = true;
            // 
            // lblGenkakeFl_Title
            // 
            this.lblGenkakeFl_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblGenkakeFl_Title.ForeColor = System.Drawing.Color.Black;
            this.lblGenkakeFl_Title.Location = new System.Drawing.Point(615, 1);
            this.lblGenkakeFl_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblGenkakeFl_Title.Name = "lblGenkakeFl_Title";
            this.lblGenkakeFl_Title.Size = new System.Drawing.Size(90, 19);
            this.lblGenkakeFl_Title.TabIndex = 4;
            this.lblGenkakeFl_Title.Text = "現掛区分";
            this.lblGenkakeFl_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblGenkakeFl_Title.Visible = false;
            // 
            // chkKeijoFl
            // 
            this.chkKeijoFl.Location = new System.Drawing.Point(222, 3);
            this.chkKeijoFl.Name = "chkKeijoFl";
            this.chkKeijoFl.Size = new System.Drawing.Size(55, 17);
            this.chkKeijoFl.TabIndex = 1;
            this.chkKeijoFl.Text = "計上";
            this.chkKeijoFl.UseVisualStyleBackColor = true;
            // 
            // txtSimeYmd
            // 
            this.txtSimeYmd.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtSimeYmd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtSimeYmd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtSimeYmd.DisabledForeColor = System.Drawing.Color.Black;
            this.txtSimeYmd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtSimeYmd.HighlightText = GrapeCity.Win.Editors.HighlightText.All;
            this.txtSimeYmd.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtSimeYmd.Location = new System.Drawing.Point(369, 1);
            this.txtSimeYmd.Name = "txtSimeYmd";
            this.txtSimeYmd.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Allow;
            this.txtSimeYmd.orgMaxValue = "9999/12/31";
            this.txtSimeYmd.orgMinValue = "0001/01/01";
            this.txtSimeYmd.PromptChar = ' ';
            this.txtSimeYmd.Size = new System.Drawing.Size(120, 19);
            this.txtSimeYmd.TabIndex = 5;
            this.txtSimeYmd.Value = new System.DateTime(2010, 6, 11, 12, 0, 0, 0);
            // 
            // lblSimeYmd_Title
            // 
            this.lblSimeYmd_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblSimeYmd_Title.ForeColor = System.Drawing.Color.Black;
            this.lblSimeYmd_Title.Location = new System.Drawing.Point(278, 1);
            this.lblSimeYmd_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblSimeYmd_Title.Name = "lblSimeYmd_Title";
            this.lblSimeYmd_Title.Size = new System.Drawing.Size(90, 19);
            this.lblSimeYmd_Title.TabIndex = 4;
            this.lblSimeYmd_Title.Text = "支払締日";
            this.lblSimeYmd_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtDenYmd
            // 
            this.txtDenYmd.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtDenYmd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtDenYmd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtDenYmd.DisabledForeColor = System.Drawing.Color.Black;
            this.txtDenYmd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtDenYmd.HighlightText = GrapeCity.Win.Editors.HighlightText.All;
            this.txtDenYmd.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtDenYmd.Location = new System.Drawing.Point(91, 1);
            this.txtDenYmd.Name = "txtDenYmd";
            this.txtDenYmd.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Allow;
            this.txtDenYmd.orgMaxValue = "9999/12/31";
            this.txtDenYmd.orgMinValue = "0001/01/01";
            this.txtDenYmd.PromptChar = ' ';
            this.txtDenYmd.Size = new System.Drawing.Size(120, 19);
            this.txtDenYmd.TabIndex = 3;
            this.txtDenYmd.Value = new System.DateTime(2010, 6, 11, 12, 0, 0, 0);
            // 
            // lblDenYmd_Title
            // 
            this.lblDenYmd_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblDenYmd_Title.ForeColor = System.Drawing.Color.Black;
            this.lblDenYmd_Title.Location = new System.Drawing.Point(0, 1);
            this.lblDenYmd_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblDenYmd_Title.Name = "lblDenYmd_Title";
            this.lblDenYmd_Title.Size = new System.Drawing.Size(90, 19);
            this.lblDenYmd_Title.TabIndex = 2;
            this.lblDenYmd_Title.Text = "仕入日";
            this.lblDenYmd_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnlSetumei
            // 
            this.pnlSetumei.BackColor = System.Drawing.Color.Transparent;
            this.pnlSetumei.Controls.Add(this.lblSetumei);
            this.pnlSetumei.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlSetumei.Location = new System.Drawing.Point(0, 524);
            this.pnlSetumei.Name = "pnlSetumei";
            this.pnlSetumei.Size = new System.Drawing.Size(1192, 27);
            this.pnlSetumei.TabIndex = 2;
            // 
            // lblSetumei
            // 
            this.lblSetumei.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblSetumei.Location = new System.Drawing.Point(0, 0);
            this.lblSetumei.Name = "lblSetumei";
            this.lblSetumei.Size = new System.Drawing.Size(1192, 27);
            this.lblSetumei.TabIndex = 22;
            this.lblSetumei.Text = "項目説明文";
            this.lblSetumei.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // grpBd
            // 
            this.grpBd.BackColor = System.Drawing.Color.Transparent;
            this.grpBd.Controls.Add(this.pnlBd_Spd);
            this.grpBd.Controls.Add(this.pnlBd_Total);
            this.grpBd.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grpBd.Location = new System.Drawing.Point(0, 216);
            this.grpBd.Name = "grpBd";
            this.grpBd.Size = new System.Drawing.Size(1190, 272);
            this.grpBd.TabIndex = 3;
            this.grpBd.TabStop = false;
            this.grpBd.Text = "明細情報";
            // 
            // pnlBd_Spd
            // 
            this.pnlBd_Spd.Controls.Add(this.txtEditorNum);
            this.pnlBd_Spd.Controls.Add(this.spd1);
            this.pnlBd_Spd.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlBd_Spd.Location = new System.Drawing.Point(3, 16);
            this.pnlBd_Spd.Name = "pnlBd_Spd";
            this.pnlBd_Spd.Size = new System.Drawing.Size(1184, 213);
            this.pnlBd_Spd.TabIndex = 0;
            // 
            // txtEditorNum
            // 
            this.txtEditorNum.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut;
            this.txtEditorNum.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtEditorNum.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtEditorNum.DisabledBackColor = System.Drawing.Color.PaleGreen;
            this.txtEditorNum.DisabledForeColor = System.Drawing.Color.Black;
            this.txtEditorNum.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup;
            this.txtEditorNum.HighlightText = true;
            this.txtEditorNum.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtEditorNum.Location = new System.Drawing.Point(345, 75);
            this.txtEditorNum.Name = "txtEditorNum";
            this.txtEditorNum.orgDisableArrowKeys = true;
            this.txtEditorNum.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Allow;
            this.txtEditorNum.orgMaxValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            0});
            this.txtEditorNum.orgMinValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            -2147483648});
            this.txtEditorNum.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton9 });
            this.txtEditorNum.Size = new System.Drawing.Size(109, 19);
            this.txtEditorNum.Spin.AllowSpin = false;
            this.txtEditorNum.Spin.SpinOnKeys = false;
            this.txtEditorNum.Spin.Wrap = false;
            this.txtEditorNum.TabIndex = 1;
            this.txtEditorNum.Value = new decimal(new int[] {
            999999999,
            0,
            0,
            0});
            this.txtEditorNum.Visible = false;
            this.DropDownButton9.Name = "DropDownButton9";
            // 
            // spd1
            // 
            this.spd1.AccessibleDescription = "spd1, Main, Row 0, Column 0";
            this.spd1.AllowUserZoom = false;
            this.spd1.AutoClipboard = false;
            this.spd1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.spd1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.spd1.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.spd1.Location = new System.Drawing.Point(0, 0);
            this.spd1.Name = "spd1";
            this.spd1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.spd1.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.None;
            this.spd1.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] {
            this.spd1_Main});
            this.spd1.Size = new System.Drawing.Size(1184, 213);
            this.spd1.TabIndex = 99;
            this.spd1.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spd1.SetViewportLeftColumn(0, 0, 3);
            this.spd1.SetActiveViewport(0, 0, -1);
            // 
            // spd1_Main
            // 
            this.spd1_Main.Reset();
            this.spd1_Main.SheetName = "Main";
            // Formulas and custom names must be loaded with R1C1 reference style
            this.spd1_Main.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1;
            this.spd1_Main.ColumnCount = 51;
            this.spd1_Main.RowCount = 47;
            this.spd1_Main.ActiveSkin = new FarPoint.Win.Spread.SheetSkin("FKMultiLineSkin", System.Drawing.SystemColors.AppWorkspace, System.Drawing.Color.White, System.Drawing.Color.Black, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187))))), System.Drawing.Color.Empty, System.Drawing.Color.Black, System.Drawing.Color.Empty, System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(51)))), ((int)(((byte)(51))))), System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, false, false, false, false, false, true, false, true, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault");
            this.spd1_Main.Cells.Get(0, 0).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 0).CellType = TextCellType1;
            this.spd1_Main.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
            this.spd1_Main.Cells.Get(0, 0).Locked = true;
            this.spd1_Main.Cells.Get(0, 0).Value = "ＫＫＫ";
            this.spd1_Main.Cells.Get(0, 1).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 1).CellType = TextCellType2;
            this.spd1_Main.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
            this.spd1_Main.Cells.Get(0, 1).Value = "XXXXQXXXXQXXXX";
            this.spd1_Main.Cells.Get(0, 2).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 2).CellType = TextCellType3;
            this.spd1_Main.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
            this.spd1_Main.Cells.Get(0, 2).Value = "ＫＫＫＫＱＫＫＫＫＱ";
            this.spd1_Main.Cells.Get(0, 3).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 3).CellType = TextCellType4;
            this.spd1_Main.Cells.Get(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
            this.spd1_Main.Cells.Get(0, 3).Value = "ＫＫＫＫＱＫＫＫＫＱ";
            this.spd1_Main.Cells.Get(0, 4).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 4).CellType = TextCellType5;
            this.spd1_Main.Cells.Get(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left;
            this.spd1_Main.Cells.Get(0, 4).Value = "XXXXXXXXXQXX";
            this.spd1_Main.Cells.Get(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.Cells.Get(0, 5).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 5).CellType = TextCellType6;
            this.spd1_Main.Cells.Get(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Cells.Get(0, 5).Value = "9999999999";
            this.spd1_Main.Cells.Get(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            NumberCellType1.DecimalPlaces = 0;
            NumberCellType1.MaximumValue = 99999999999.99D;
            NumberCellType1.MinimumValue = -99999999999.99D;
            NumberCellType1.ShowSeparator = true;
            this.spd1_Main.Cells.Get(0, 6).CellType = NumberCellType1;
            this.spd1_Main.Cells.Get(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Cells.Get(0, 6).Value = 99999999999D;
            NumberCellType2.DecimalPlaces = 0;
            NumberCellType2.MaximumValue = 99999999999.99D;
            NumberCellType2.MinimumValue = -99999999999.99D;
            NumberCellType2.ShowSeparator = true;
            this.spd1_Main.Cells.Get(0, 7).CellType = NumberCellType2;
            this.spd1_Main.Cells.Get(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Cells.Get(0, 7).Value = 99999999999D;
            this.spd1_Main.Cells.Get(0, 8).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 8).CellType = TextCellType7;
            this.spd1_Main.Cells.Get(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Cells.Get(0, 8).Value = "9,999,999.9999";
            this.spd1_Main.Cells.Get(0, 9).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 9).CellType = TextCellType8;
            this.spd1_Main.Cells.Get(0, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Cells.Get(0, 9).Value = "9,999,999.9999";
            this.spd1_Main.Cells.Get(0, 10).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 10).CellType = TextCellType9;
            this.spd1_Main.Cells.Get(0, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Cells.Get(0, 10).Value = "9,999,999.9999";
            this.spd1_Main.Cells.Get(0, 11).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 11).CellType = TextCellType10;
            this.spd1_Main.Cells.Get(0, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Cells.Get(0, 11).Value = "9,999,999.9999";
            this.spd1_Main.Cells.Get(0, 12).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            this.spd1_Main.Cells.Get(0, 12).CellType = TextCellType11;
            this.spd1_Main.Cells.Get(0, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Cells.Get(0, 12).Value = "9,999,999.9999";
            this.spd1_Main.Cells.Get(0, 13).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
            NumberCellType3.DecimalPlaces = 0;
            NumberCellType3.MaximumValue = 99999999999.99D;
            NumberCellType3.MinimumValue = -99999999999.99D;
            NumberCellType3.ShowSeparator = true;
            this.spd1_Main.Cells.Get(0, 13).CellType = NumberCellType3;
            this.spd1_Main.Cells.Get(0, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Cells.Get(0, 13).Value = 99999999999D;
            this.spd1_Main.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spd1_Main.ColumnFooter.DefaultStyle.BackColor = System.Drawing.Color.Empty;
            this.spd1_Main.ColumnFooter.DefaultStyle.ForeColor = System.Drawing.Color.Empty;
            this.spd1_Main.ColumnFooter.DefaultStyle.Locked = false;
            this.spd1_Main.ColumnFooter.DefaultStyle.Parent = "HeaderDefault";
            this.spd1_Main.ColumnFooter.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spd1_Main.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spd1_Main.ColumnFooterSheetCornerStyle.BackColor = System.Drawing.Color.Empty;
            this.spd1_Main.ColumnFooterSheetCornerStyle.ForeColor = System.Drawing.Color.Empty;
            this.spd1_Main.ColumnFooterSheetCornerStyle.Locked = false;
            this.spd1_Main.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault";
            this.spd1_Main.ColumnFooterSheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 0).Value = "伝区";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 1).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spd1_Main.ColumnHeader.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 1).Value = "商品コード";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 2).Value = "品名";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 3).Value = "型番・規格";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 4).Value = "LOTNo";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 5).Value = "LOT連番";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 6).Value = "配賦(関税)";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 7).Value = "配賦(諸経費)";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 8).Value = "配賦済(関税)";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 9).Value = "配賦済(諸経費)";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 10).Value = "仕入重量";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 11).Value = "仕入数量";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 12).Value = "仕入単価";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.ColumnHeader.Cells.Get(0, 13).Value = "仕入金額";
            this.spd1_Main.ColumnHeader.Cells.Get(0, 13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spd1_Main.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spd1_Main.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.spd1_Main.ColumnHeader.DefaultStyle.Locked = false;
            this.spd1_Main.ColumnHeader.DefaultStyle.Parent = "HeaderDefault";
            this.spd1_Main.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spd1_Main.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spd1_Main.ColumnHeader.Rows.Get(0).Height = 21F;
            this.spd1_Main.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Columns.Get(0).Label = "伝区";
            this.spd1_Main.Columns.Get(0).Locked = false;
            this.spd1_Main.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.Columns.Get(0).Width = 50F;
            this.spd1_Main.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.Columns.Get(1).Label = "商品コード";
            this.spd1_Main.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.Columns.Get(1).Width = 105F;
            this.spd1_Main.Columns.Get(2).Label = "品名";
            this.spd1_Main.Columns.Get(2).Width = 150F;
            this.spd1_Main.Columns.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.Columns.Get(3).Label = "型番・規格";
            this.spd1_Main.Columns.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.Columns.Get(3).Width = 150F;
            this.spd1_Main.Columns.Get(4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.Columns.Get(4).Label = "LOTNo";
            this.spd1_Main.Columns.Get(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.Columns.Get(4).Width = 85F;
            this.spd1_Main.Columns.Get(5).Label = "LOT連番";
            this.spd1_Main.Columns.Get(5).Width = 90F;
            this.spd1_Main.Columns.Get(6).Label = "配賦(関税)";
            this.spd1_Main.Columns.Get(6).Width = 120F;
            this.spd1_Main.Columns.Get(7).Label = "配賦(諸経費)";
            this.spd1_Main.Columns.Get(7).Width = 120F;
            this.spd1_Main.Columns.Get(8).Label = "配賦済(関税)";
            this.spd1_Main.Columns.Get(8).Width = 120F;
            this.spd1_Main.Columns.Get(9).Label = "配賦済(諸経費)";
            this.spd1_Main.Columns.Get(9).Width = 120F;
            this.spd1_Main.Columns.Get(10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.Columns.Get(10).Label = "仕入重量";
            this.spd1_Main.Columns.Get(10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.Columns.Get(10).Width = 107F;
            this.spd1_Main.Columns.Get(11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
            this.spd1_Main.Columns.Get(11).Label = "仕入数量";
            this.spd1_Main.Columns.Get(11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.Columns.Get(11).Width = 107F;
            this.spd1_Main.Columns.Get(12).Label = "仕入単価";
            this.spd1_Main.Columns.Get(12).Width = 107F;
            this.spd1_Main.Columns.Get(13).Label = "仕入金額";
            this.spd1_Main.Columns.Get(13).Width = 100F;
            this.spd1_Main.DefaultStyle.BackColor = System.Drawing.Color.White;
            this.spd1_Main.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.spd1_Main.DefaultStyle.Locked = false;
            this.spd1_Main.DefaultStyle.Parent = "DataAreaDefault";
            this.spd1_Main.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.Empty;
            this.spd1_Main.FilterBar.DefaultStyle.ForeColor = System.Drawing.Color.Empty;
            this.spd1_Main.FilterBar.DefaultStyle.Locked = false;
            this.spd1_Main.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced";
            this.spd1_Main.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spd1_Main.FilterBarHeaderStyle.BackColor = System.Drawing.Color.Empty;
            this.spd1_Main.FilterBarHeaderStyle.ForeColor = System.Drawing.Color.Empty;
            this.spd1_Main.FilterBarHeaderStyle.Locked = false;
            this.spd1_Main.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced";
            this.spd1_Main.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spd1_Main.FrozenColumnCount = 3;
            this.spd1_Main.Protect = true;
            this.spd1_Main.RowHeader.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.RowHeader.Columns.Default.Resizable = false;
            this.spd1_Main.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spd1_Main.RowHeader.Columns.Get(0).Width = 36F;
            this.spd1_Main.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spd1_Main.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.spd1_Main.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
            this.spd1_Main.RowHeader.DefaultStyle.Locked = false;
            this.spd1_Main.RowHeader.DefaultStyle.Parent = "HeaderDefault";
            this.spd1_Main.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spd1_Main.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spd1_Main.Rows.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
            this.spd1_Main.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single;
            this.spd1_Main.SheetCornerStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spd1_Main.SheetCornerStyle.ForeColor = System.Drawing.Color.Black;
            this.spd1_Main.SheetCornerStyle.Locked = false;
            this.spd1_Main.SheetCornerStyle.Parent = "HeaderDefault";
            this.spd1_Main.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            // 
            // pnlBd_Total
            // 
            this.pnlBd_Total.BackColor = System.Drawing.Color.Transparent;
            this.pnlBd_Total.Controls.Add(this.lblHaifuGokei_Keihi);
            this.pnlBd_Total.Controls.Add(this.lblHaifuGokei_Kanzei);
            this.pnlBd_Total.Controls.Add(this.lblHaifuGap_Keihi);
            this.pnlBd_Total.Controls.Add(this.lblHaifuGap_Title);
            this.pnlBd_Total.Controls.Add(this.lblHaifuGap_Kanzei);
            this.pnlBd_Total.Controls.Add(this.lblHaifuGokei_Title);
            this.pnlBd_Total.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlBd_Total.Location = new System.Drawing.Point(3, 229);
            this.pnlBd_Total.Name = "pnlBd_Total";
            this.pnlBd_Total.Size = new System.Drawing.Size(1184, 40);
            this.pnlBd_Total.TabIndex = 1;
            // 
            // lblHaifuGokei_Keihi
            // 
            this.lblHaifuGokei_Keihi.BackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.lblHaifuGokei_Keihi.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblHaifuGokei_Keihi.ForeColor = System.Drawing.Color.Black;
            this.lblHaifuGokei_Keihi.Location = new System.Drawing.Point(776, 1);
            this.lblHaifuGokei_Keihi.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
            this.lblHaifuGokei_Keihi.Name = "lblHaifuGokei_Keihi";
            this.lblHaifuGokei_Keihi.Size = new System.Drawing.Size(110, 19);
            this.lblHaifuGokei_Keihi.TabIndex = 15;
            this.lblHaifuGokei_Keihi.Text = "999,999,999";
            this.lblHaifuGokei_Keihi.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblHaifuGokei_Kanzei
            // 
            this.lblHaifuGokei_Kanzei.BackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.lblHaifuGokei_Kanzei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblHaifuGokei_Kanzei.ForeColor = System.Drawing.Color.Black;
            this.lblHaifuGokei_Kanzei.Location = new System.Drawing.Point(665, 1);
            this.lblHaifuGokei_Kanzei.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
            this.lblHaifuGokei_Kanzei.Name = "lblHaifuGokei_Kanzei";
            this.lblHaifuGokei_Kanzei.Size = new System.Drawing.Size(110, 19);
            this.lblHaifuGokei_Kanzei.TabIndex = 15;
            this.lblHaifuGokei_Kanzei.Text = "999,999,999";
            this.lblHaifuGokei_Kanzei.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblHaifuGap_Keihi
            // 
            this.lblHaifuGap_Keihi.BackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.lblHaifuGap_Keihi.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblHaifuGap_Keihi.ForeColor = System.Drawing.Color.Black;
            this.lblHaifuGap_Keihi.Location = new System.Drawing.Point(776, 20);
            this.lblHaifuGap_Keihi.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
            this.lblHaifuGap_Keihi.Name = "lblHaifuGap_Keihi";
            this.lblHaifuGap_Keihi.Size = new System.Drawing.Size(110, 19);
            this.lblHaifuGap_Keihi.TabIndex = 11;
            this.lblHaifuGap_Keihi.Text = "999,999,999";
            this.lblHaifuGap_Keihi.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblHaifuGap_Title
            // 
            this.lblHaifuGap_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblHaifuGap_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblHaifuGap_Title.ForeColor = System.Drawing.Color.Black;
            this.lblHaifuGap_Title.Location = new System.Drawing.Point(575, 20);
            this.lblHaifuGap_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
            this.lblHaifuGap_Title.Name = "lblHaifuGap_Title";
            this.lblHaifuGap_Title.Size = new System.Drawing.Size(90, 19);
            this.lblHaifuGap_Title.TabIndex = 14;
            this.lblHaifuGap_Title.Text = "差額";
            this.lblHaifuGap_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblHaifuGap_Kanzei
            // 
            this.lblHaifuGap_Kanzei.BackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.lblHaifuGap_Kanzei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblHaifuGap_Kanzei.ForeColor = System.Drawing.Color.Black;
            this.lblHaifuGap_Kanzei.Location = new System.Drawing.Point(665, 20);
            this.lblHaifuGap_Kanzei.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
            this.lblHaifuGap_Kanzei.Name = "lblHaifuGap_Kanzei";
            this.lblHaifuGap_Kanzei.Size = new System.Drawing.Size(110, 19);
            this.lblHaifuGap_Kanzei.TabIndex = 11;
            this.lblHaifuGap_Kanzei.Text = "999,999,999";
            this.lblHaifuGap_Kanzei.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lblHaifuGokei_Title
            // 
            this.lblHaifuGokei_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblHaifuGokei_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblHaifuGokei_Title.ForeColor = System.Drawing.Color.Black;
            this.lblHaifuGokei_Title.Location = new System.Drawing.Point(575, 1);
            this.lblHaifuGokei_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
            this.lblHaifuGokei_Title.Name = "lblHaifuGokei_Title";
            this.lblHaifuGokei_Title.Size = new System.Drawing.Size(90, 19);
            this.lblHaifuGokei_Title.TabIndex = 10;
            this.lblHaifuGokei_Title.Text = "配賦合計";
            this.lblHaifuGokei_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblMode
            // 
            this.lblMode.BackColor = System.Drawing.Color.MediumSeaGreen;
            this.lblMode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblMode.ForeColor = System.Drawing.Color.White;
            this.lblMode.Location = new System.Drawing.Point(457, 15);
            this.lblMode.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblMode.Name = "lblMode";
            this.lblMode.Size = new System.Drawing.Size(80, 19);
            this.lblMode.TabIndex = 3;
            this.lblMode.Text = "新規伝票";
            this.lblMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblDenpyoInfo
            // 
            this.lblDenpyoInfo.ForeColor = System.Drawing.Color.Black;
            this.lblDenpyoInfo.Location = new System.Drawing.Point(789, 3);
            this.lblDenpyoInfo.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblDenpyoInfo.Name = "lblDenpyoInfo";
            this.lblDenpyoInfo.Size = new System.Drawing.Size(295, 37);
            this.lblDenpyoInfo.TabIndex = 64;
            this.lblDenpyoInfo.Text = "登録日時:9999/99/99 99:99:99\r\n入力担当者：";
            this.lblDenpyoInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // FRM_D33_001
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 13F);
            this.ClientSize = new System.Drawing.Size(1192, 593);
            this.Controls.Add(this.pnlSetumei);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(600, 560);
            this.Name = "FRM_D33_001";
            this.Text = C_GAMEN_NAME;
            this.Controls.SetChildIndex(this.pnlTitle, 0);
            this.Controls.SetChildIndex(this.pnlFoot, 0);
            this.Controls.SetChildIndex(this.pnlSetumei, 0);
            this.Controls.SetChildIndex(this.pnl1, 0);
            this.pnlFoot.ResumeLayout(false);
            this.pnlTitle.ResumeLayout(false);
            this.pnlTitle.PerformLayout();
            this.pnl1.ResumeLayout(false);
            this.grpKey.ResumeLayout(false);
            this.pnlKey.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtSirskNm2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSirskNm1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSirskCd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDenNo)).EndInit();
            this.grpHd.ResumeLayout(false);
            this.pnlHd.ResumeLayout(false);
            this.pnlHdLine_4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.cboKazei3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZei3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboKazei2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboKazei)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZei2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZei)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtSirDenNo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtKeihi)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtKanzei)).EndInit();
            this.pnlHdLine_3.ResumeLayout(false);
            this.pnlHdLine_3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtTekiNm2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTekiNm1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTekiCd)).EndInit();
            this.pnlHdLine_2.ResumeLayout(false);
            this.pnlHdLine_2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtTanCd)).EndInit();
            this.pnlHdLine_1.ResumeLayout(false);
            this.pnlGenkakeFl.ResumeLayout(false);
            this.pnlGenkakeFl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtSimeYmd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDenYmd)).EndInit();
            this.pnlSetumei.ResumeLayout(false);
            this.grpBd.ResumeLayout(false);
            this.pnlBd_Spd.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtEditorNum)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.spd1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.spd1_Main)).EndInit();
            this.pnlBd_Total.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        // コントロール
        internal Ani_ProgressRev Ani_ProgressRev1;
        internal System.Windows.Forms.GroupBox grpKey;
        internal System.Windows.Forms.Panel pnlKey;
        internal System.Windows.Forms.Label lblZeiKbn;
        internal Ctl_GcColorText txtSirskNm2;
        internal Ctl_GcColorText txtSirskNm1;
        internal Ctl_GcColorText txtSirskCd;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton4;
        internal System.Windows.Forms.Label lblZeiKbn_Title;
        internal System.Windows.Forms.Label lblSirsk_Title;
        internal Ctl_GcColorText txtDenNo;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton1;
        internal System.Windows.Forms.Label lblDenNo_Title;
        internal System.Windows.Forms.GroupBox grpHd;
        internal System.Windows.Forms.Panel pnlHd;
        internal System.Windows.Forms.Panel pnlHdLine_4;
        internal Ctl_GcColorCombo cboKazei3;
        internal Ctl_GcColorNum txtZei3;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton10;
        internal Ctl_GcColorCombo cboKazei2;
        internal Ctl_GcColorCombo cboKazei;
        internal Ctl_GcColorNum txtZei2;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton8;
        internal System.Windows.Forms.Label lblZei_Title;
        internal Ctl_GcColorNum txtZei;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton7;
        internal Ctl_GcColorText txtSirDenNo;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton5;
        internal System.Windows.Forms.Label lblSirDenNo_Title;
        internal System.Windows.Forms.Button btnSaihaifu;
        internal System.Windows.Forms.Label lblKeihiGokei_Title;
        internal System.Windows.Forms.Label lblKeihiGokei;
        internal System.Windows.Forms.Label lblKeihi_Title;
        internal Ctl_GcColorNum txtKeihi;
        internal System.Windows.Forms.Label lblKanzei_Title;
        internal Ctl_GcColorNum txtKanzei;
        internal System.Windows.Forms.Panel pnlHdLine_3;
        internal System.Windows.Forms.Label lblMemo;
        internal System.Windows.Forms.Button btnMemo;
        internal Ctl_GcColorText txtTekiNm2;
        internal Ctl_GcColorText txtTekiNm1;
        internal Ctl_GcColorText txtTekiCd;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton6;
        internal System.Windows.Forms.Label lblTekiyou_Title;
        internal System.Windows.Forms.Panel pnlHdLine_2;
        internal System.Windows.Forms.Label lblJigyouRm;
        internal System.Windows.Forms.Label lblJigyou_Title;
        internal Ctl_GcColorText txtTanCd;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton11;
        internal System.Windows.Forms.Label lblTanRm;
        internal System.Windows.Forms.Label lblTanto_Title;
        internal System.Windows.Forms.Panel pnlHdLine_1;
        internal System.Windows.Forms.Panel pnlGenkakeFl;
        internal Ctl_ColorRadio radGenkakeFl_Mae;
        internal Ctl_ColorRadio radGenkakeFl_Cash;
        internal Ctl_ColorRadio radGenkakeFl_Kake;
        internal System.Windows.Forms.Label lblGenkakeFl_Title;
        internal Ctl_ColorCheck chkKeijoFl;
        internal Ctl_GcColorDate txtSimeYmd;
        internal System.Windows.Forms.Label lblSimeYmd_Title;
        internal Ctl_GcColorDate txtDenYmd;
        internal System.Windows.Forms.Label lblDenYmd_Title;
        internal System.Windows.Forms.Panel pnlSetumei;
        internal System.Windows.Forms.Label lblSetumei;
        internal System.Windows.Forms.GroupBox grpBd;
        internal System.Windows.Forms.Panel pnlBd_Spd;
        internal Ctl_GcColorNum txtEditorNum;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton9;
        internal FarPoint.Win.Spread.FpSpread spd1;
        internal FarPoint.Win.Spread.SheetView spd1_Main;
        internal System.Windows.Forms.Panel pnlBd_Total;
        internal System.Windows.Forms.Label lblHaifuGokei_Keihi;
        internal System.Windows.Forms.Label lblHaifuGokei_Kanzei;
        internal System.Windows.Forms.Label lblHaifuGap_Keihi;
        internal System.Windows.Forms.Label lblHaifuGap_Title;
        internal System.Windows.Forms.Label lblHaifuGap_Kanzei;
        internal System.Windows.Forms.Label lblHaifuGokei_Title;
        internal System.ComponentModel.BackgroundWorker bgwKousin;
        internal System.Windows.Forms.Label lblMode;
        internal System.ComponentModel.BackgroundWorker bgwKick_WithWait;
        internal GrapeCity.Win.Editors.GcShortcut GcShortcut1;
        internal System.ComponentModel.BackgroundWorker bgwKick_NoWait;
        internal System.Windows.Forms.Label lblDenpyoInfo;
    }
}

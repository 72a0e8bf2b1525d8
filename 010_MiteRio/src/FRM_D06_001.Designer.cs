using Microsoft.VisualBasic;
using System;
using System.Diagnostics;
using GrapeCity.Win.Editors;
using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
	public partial class FRM_D06_001 : FRM_COM01_001
	{
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            FarPoint.Win.Spread.CellType.CheckBoxCellType checkBoxCellType1 = new FarPoint.Win.Spread.CellType.CheckBoxCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType1 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType2 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType3 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType4 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType5 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType6 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType7 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType8 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType9 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType10 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType11 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.NumberCellType numberCellType1 = new FarPoint.Win.Spread.CellType.NumberCellType();
            FarPoint.Win.Spread.CellType.NumberCellType numberCellType2 = new FarPoint.Win.Spread.CellType.NumberCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType12 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.CheckBoxCellType checkBoxCellType2 = new FarPoint.Win.Spread.CellType.CheckBoxCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType13 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType14 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType15 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType16 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType17 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType18 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType19 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType20 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType21 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType22 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType23 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.NumberCellType numberCellType3 = new FarPoint.Win.Spread.CellType.NumberCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType24 = new FarPoint.Win.Spread.CellType.TextCellType();
            FarPoint.Win.Spread.CellType.TextCellType textCellType25 = new FarPoint.Win.Spread.CellType.TextCellType();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FRM_D06_001));
            this.Ani_ProgressRev1 = new Ani_ProgressRev();
            this.grpKey = new System.Windows.Forms.GroupBox();
            this.pnlKey = new System.Windows.Forms.Panel();
            this.lblDenpyoSyu = new System.Windows.Forms.Label();
            this.txtTokskNm2 = new Ctl_GcColorText(this.components);
            this.txtTokskNm1 = new Ctl_GcColorText(this.components);
            this.cboTaxProcFl = new Ctl_GcColorCombo(this.components);
            this.txtTokskCd = new Ctl_GcColorText(this.components);
            this.DropDownButton3 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblZeiKbn_Title = new System.Windows.Forms.Label();
            this.lblToksk_Title = new System.Windows.Forms.Label();
            this.txtMitNo = new Ctl_GcColorText(this.components);
            this.DropDownButton11 = new GrapeCity.Win.Editors.DropDownButton();
            this.txtJyuNo = new Ctl_GcColorText(this.components);
            this.DropDownButton1 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblMitNo_Title = new System.Windows.Forms.Label();
            this.lblDenNo_Title = new System.Windows.Forms.Label();
            this.grpHd = new System.Windows.Forms.GroupBox();
            this.pnlHd = new System.Windows.Forms.Panel();
            this.pnlHdLine_7 = new System.Windows.Forms.Panel();
            this.pnlHdLine_6 = new System.Windows.Forms.Panel();
            this.txtTekiNm2 = new Ctl_GcColorText(this.components);
            this.lblMemo = new System.Windows.Forms.Label();
            this.txtTekiNm1 = new Ctl_GcColorText(this.components);
            this.lblTekiyou_Title = new System.Windows.Forms.Label();
            this.btnMemo = new System.Windows.Forms.Button();
            this.txtTekiCd = new Ctl_GcColorText(this.components);
            this.DropDownButton6 = new GrapeCity.Win.Editors.DropDownButton();
            this.pnlHdLine_5 = new System.Windows.Forms.Panel();
            this.lblTokskTno_Title = new System.Windows.Forms.Label();
            this.txtTokskTno = new Ctl_GcColorText(this.components);
            this.txtKenmei = new Ctl_GcColorText(this.components);
            this.lblKenmei_Title = new System.Windows.Forms.Label();
            this.pnlHdLine_4 = new System.Windows.Forms.Panel();
            this.txtFaxNo = new Ctl_GcColorText(this.components);
            this.txtTelNo = new Ctl_GcColorText(this.components);
            this.lblTelFaxNo_Title = new System.Windows.Forms.Label();
            this.txtPostNo = new Ctl_GcColorText(this.components);
            this.txtAdr2 = new Ctl_GcColorText(this.components);
            this.txtAdr1 = new Ctl_GcColorText(this.components);
            this.lblAdr_Title = new System.Windows.Forms.Label();
            this.pnlHdLine_3 = new System.Windows.Forms.Panel();
            this.txtNounyuNm2 = new Ctl_GcColorText(this.components);
            this.txtNounyuNm1 = new Ctl_GcColorText(this.components);
            this.txtNounyuCd = new Ctl_GcColorText(this.components);
            this.DropDownButton5 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblNounyu_Title = new System.Windows.Forms.Label();
            this.pnlHdLine_2 = new System.Windows.Forms.Panel();
            this.lblGotantou_Sama = new System.Windows.Forms.Label();
            this.lblJigyouRm = new System.Windows.Forms.Label();
            this.txtGotantou = new Ctl_GcColorText(this.components);
            this.lblJigyou_Title = new System.Windows.Forms.Label();
            this.lblGotantou_Title = new System.Windows.Forms.Label();
            this.txtTanCd = new Ctl_GcColorText(this.components);
            this.DropDownButton4 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblTanRm = new System.Windows.Forms.Label();
            this.lblTanto_Title = new System.Windows.Forms.Label();
            this.pnlHdLine_1 = new System.Windows.Forms.Panel();
            this.lblTikuNm = new System.Windows.Forms.Label();
            this.txtNoukiYmd = new Ctl_GcColorDate(this.components);
            this.txtTikuCd = new Ctl_GcCdBox(this.components);
            this.lblGenkakeFl_Title = new System.Windows.Forms.Label();
            this.lblTiku_Title = new System.Windows.Forms.Label();
            this.lblHaitYmd = new System.Windows.Forms.Label();
            this.pnlGenkakeFl = new System.Windows.Forms.Panel();
            this.radGenkakeFl_Mae = new Ctl_ColorRadio();
            this.radGenkakeFl_Cash = new Ctl_ColorRadio();
            this.radGenkakeFl_Kake = new Ctl_ColorRadio();
            this.txtDenYmd = new Ctl_GcColorDate(this.components);
            this.lblDenYmd_Title = new System.Windows.Forms.Label();
            this.pnlSetumei = new System.Windows.Forms.Panel();
            this.lblSetumei = new System.Windows.Forms.Label();
            this.grpBd = new System.Windows.Forms.GroupBox();
            this.pnlBd_Spd = new System.Windows.Forms.Panel();
            this.cboEditor_Syukka = new Ctl_GcColorCombo(this.components);
            this.cboEditor_TankaFl = new Ctl_GcColorCombo(this.components);
            this.cboEditor_Bikou = new Ctl_GcColorCombo(this.components);
            this.cboEditor_Kazei = new Ctl_GcColorCombo(this.components);
            this.txtEditorStr_Cd = new Ctl_GcColorText(this.components);
            this.DropDownButton7 = new GrapeCity.Win.Editors.DropDownButton();
            this.cboEditor_Tani = new Ctl_GcColorCombo(this.components);
            this.cboEditor_Hinsyu = new Ctl_GcColorCombo(this.components);
            this.cboEditor_Denku = new Ctl_GcColorCombo(this.components);
            this.txtEditorYmd = new Ctl_GcColorDate(this.components);
            this.txtEditorNum = new Ctl_GcColorNum(this.components);
            this.DropDownButton9 = new GrapeCity.Win.Editors.DropDownButton();
            this.txtEditorStr_Nm = new Ctl_GcColorText(this.components);
            this.DropDownButton8 = new GrapeCity.Win.Editors.DropDownButton();
            this.spd1 = new FarPoint.Win.Spread.FpSpread();
            this.spd1_Main = new FarPoint.Win.Spread.SheetView();
            this.pnlBd_Total = new System.Windows.Forms.Panel();
            this.lblZeiOffGokeiKin = new System.Windows.Forms.Label();
            this.lblZeiOffGokeiKin_Title = new System.Windows.Forms.Label();
            this.txtNebiki = new Ctl_GcColorNum(this.components);
            this.DropDownButton2 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblNebiki_Title = new System.Windows.Forms.Label();
            this.txtZeiSum = new Ctl_GcColorNum(this.components);
            this.DropDownButton10 = new GrapeCity.Win.Editors.DropDownButton();
            this.lblGokeiKin = new System.Windows.Forms.Label();
            this.lblGokeiKin_Title = new System.Windows.Forms.Label();
            this.lblZeiSum_Title = new System.Windows.Forms.Label();
            this.lblInpKinSum = new System.Windows.Forms.Label();
            this.lblInpKinSum_Title = new System.Windows.Forms.Label();
            this.lblArariRitu = new System.Windows.Forms.Label();
            this.lblArariRitu_Title = new System.Windows.Forms.Label();
            this.lblArariGak = new System.Windows.Forms.Label();
            this.lblArariGak_Title = new System.Windows.Forms.Label();
            this.bgwKousin = new System.ComponentModel.BackgroundWorker();
            this.lblMode = new System.Windows.Forms.Label();
            this.mnuSpd = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuRowIns = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuRowUp = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuRowDown = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuHint = new System.Windows.Forms.ToolStripMenuItem();
            this.bgwKick_WithWait = new System.ComponentModel.BackgroundWorker();
            this.GcShortcut1 = new GrapeCity.Win.Editors.GcShortcut(this.components);
            this.bgwKick_NoWait = new System.ComponentModel.BackgroundWorker();
            this.pnlSokuden = new System.Windows.Forms.Panel();
            this.chkSokuden_SyuLst = new Ctl_ColorCheck();
            this.lblDenpyoInfo = new System.Windows.Forms.Label();
            this.pnlFoot.SuspendLayout();
            this.pnlTitle.SuspendLayout();
            this.pnl1.SuspendLayout();
            this.grpKey.SuspendLayout();
            this.pnlKey.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtTokskNm2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTokskNm1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboTaxProcFl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTokskCd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtMitNo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtJyuNo)).BeginInit();
            this.grpHd.SuspendLayout();
            this.pnlHd.SuspendLayout();
            this.pnlHdLine_6.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtTekiNm2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTekiNm1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTekiCd)).BeginInit();
            this.pnlHdLine_5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtTokskTno)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtKenmei)).BeginInit();
            this.pnlHdLine_4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtFaxNo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTelNo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPostNo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtAdr2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtAdr1)).BeginInit();
            this.pnlHdLine_3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtNounyuNm2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtNounyuNm1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtNounyuCd)).BeginInit();
            this.pnlHdLine_2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtGotantou)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTanCd)).BeginInit();
            this.pnlHdLine_1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtNoukiYmd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTikuCd)).BeginInit();
            this.pnlGenkakeFl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtDenYmd)).BeginInit();
            this.pnlSetumei.SuspendLayout();
            this.grpBd.SuspendLayout();
            this.pnlBd_Spd.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cboEditor_Syukka)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboEditor_TankaFl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboEditor_Bikou)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboEditor_Kazei)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtEditorStr_Cd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboEditor_Tani)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboEditor_Hinsyu)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboEditor_Denku)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtEditorYmd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtEditorNum)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtEditorStr_Nm)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.spd1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.spd1_Main)).BeginInit();
            this.pnlBd_Total.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtNebiki)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtZeiSum)).BeginInit();
            this.mnuSpd.SuspendLayout();
            this.pnlSokuden.SuspendLayout();
            this.SuspendLayout();
            //
            //pnlFoot
            //
            this.pnlFoot.Controls.Add(this.lblDenpyoInfo);
            this.pnlFoot.Location = new System.Drawing.Point(0, 551);
            this.pnlFoot.Size = new System.Drawing.Size(1284, 42);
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
            //btnF5
            //
            this.btnF5.Text = "更新";
            //
            //btnF11
            //
            this.btnF11.Text = "明細拡大";
            //
            //btnF8
            //
            this.btnF8.Text = "修正";
            //
            //btnF10
            //
            this.btnF10.Text = "複写";
            //
            //pnlTitle
            //
            this.pnlTitle.Controls.Add(this.lblMode);
            this.pnlTitle.Controls.Add(this.Ani_ProgressRev1);
            this.pnlTitle.Size = new System.Drawing.Size(1284, 34);
            this.pnlTitle.TabIndex = 0;
            this.pnlTitle.Controls.SetChildIndex(this.Ani_ProgressRev1, 0);
            this.pnlTitle.Controls.SetChildIndex(this.lblFrmTitle, 0);
            this.pnlTitle.Controls.SetChildIndex(this.lblMode, 0);
            //
            //lblFrmTitle
            //
            this.lblFrmTitle.TabIndex = 0;
            this.lblFrmTitle.Text = C_GAMEN_NAME;
            //
            //pnl1
            //
            this.pnl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnl1.Controls.Add(this.grpBd);
            this.pnl1.Controls.Add(this.grpHd);
            this.pnl1.Controls.Add(this.grpKey);
            this.pnl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnl1.Location = new System.Drawing.Point(0, 34);
            this.pnl1.Size = new System.Drawing.Size(1284, 469);
            this.pnl1.TabIndex = 1;
            //
            //Ani_ProgressRev1
            //
            this.Ani_ProgressRev1.BackColor = System.Drawing.Color.Transparent;
            this.Ani_ProgressRev1.Font = new System.Drawing.Font("ＭＳ ゴシック", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.Ani_ProgressRev1.Location = new System.Drawing.Point(457, 3);
            this.Ani_ProgressRev1.Name = "Ani_ProgressRev1";
            this.Ani_ProgressRev1.Size = new System.Drawing.Size(80, 10);
            this.Ani_ProgressRev1.StepInterval = 100;
            this.Ani_ProgressRev1.TabIndex = 1;
            this.Ani_ProgressRev1.TopDotColor = System.Drawing.Color.OrangeRed;
            this.Ani_ProgressRev1.Visible = false;
            //
            //grpKey
            //
            this.grpKey.BackColor = System.Drawing.Color.Transparent;
            this.grpKey.Controls.Add(this.pnlKey);
            this.grpKey.Dock = System.Windows.Forms.DockStyle.Top;
            this.grpKey.Location = new System.Drawing.Point(0, 0);
            this.grpKey.Name = "grpKey";
            this.grpKey.Size = new System.Drawing.Size(1282, 64);
            this.grpKey.TabIndex = 1;
            this.grpKey.TabStop = false;
            this.grpKey.Text = "伝票指定";
            //
            //pnlKey
            //
            this.pnlKey.Controls.Add(this.lblDenpyoSyu);
            this.pnlKey.Controls.Add(this.txtTokskNm2);
            this.pnlKey.Controls.Add(this.txtTokskNm1);
            this.pnlKey.Controls.Add(this.cboTaxProcFl);
            this.pnlKey.Controls.Add(this.txtTokskCd);
            this.pnlKey.Controls.Add(this.lblZeiKbn_Title);
            this.pnlKey.Controls.Add(this.lblToksk_Title);
            this.pnlKey.Controls.Add(this.txtMitNo);
            this.pnlKey.Controls.Add(this.txtJyuNo);
            this.pnlKey.Controls.Add(this.lblMitNo_Title);
            this.pnlKey.Controls.Add(this.lblDenNo_Title);
            this.pnlKey.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlKey.Location = new System.Drawing.Point(3, 16);
            this.pnlKey.Name = "pnlKey";
            this.pnlKey.Size = new System.Drawing.Size(1276, 45);
            this.pnlKey.TabIndex = 0;
            //
            //lblDenpyoSyu
            //
            this.lblDenpyoSyu.AutoEllipsis = true;
            this.lblDenpyoSyu.AutoSize = true;
            this.lblDenpyoSyu.ForeColor = System.Drawing.Color.Blue;
            this.lblDenpyoSyu.Location = new System.Drawing.Point(836, 4);
            this.lblDenpyoSyu.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblDenpyoSyu.MaximumSize = new System.Drawing.Size(430, 17);
            this.lblDenpyoSyu.Name = "lblDenpyoSyu";
            this.lblDenpyoSyu.Size = new System.Drawing.Size(77, 13);
            this.lblDenpyoSyu.TabIndex = 24;
            this.lblDenpyoSyu.Text = "インポート";
            this.lblDenpyoSyu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //txtTokskNm2
            //
            this.txtTokskNm2.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtTokskNm2.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
            this.txtTokskNm2.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtTokskNm2.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtTokskNm2.DisabledForeColor = System.Drawing.Color.Black;
            this.txtTokskNm2.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtTokskNm2.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtTokskNm2.HighlightText = true;
            this.txtTokskNm2.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtTokskNm2.Location = new System.Drawing.Point(523, 22);
            this.txtTokskNm2.MaxLength = 40;
            this.txtTokskNm2.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtTokskNm2.Name = "txtTokskNm2";
            this.txtTokskNm2.Size = new System.Drawing.Size(290, 19);
            this.txtTokskNm2.TabIndex = 7;
            this.txtTokskNm2.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
            //
            //txtTokskNm1
            //
            this.txtTokskNm1.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtTokskNm1.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
            this.txtTokskNm1.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtTokskNm1.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtTokskNm1.DisabledForeColor = System.Drawing.Color.Black;
            this.txtTokskNm1.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtTokskNm1.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtTokskNm1.HighlightText = true;
            this.txtTokskNm1.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtTokskNm1.Location = new System.Drawing.Point(228, 22);
            this.txtTokskNm1.MaxLength = 40;
            this.txtTokskNm1.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtTokskNm1.Name = "txtTokskNm1";
            this.txtTokskNm1.Size = new System.Drawing.Size(292, 19);
            this.txtTokskNm1.TabIndex = 6;
            this.txtTokskNm1.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
            //
            //cboTaxProcFl
            //
            this.cboTaxProcFl.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.cboTaxProcFl.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboTaxProcFl.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.cboTaxProcFl.DisabledForeColor = System.Drawing.Color.Black;
            this.cboTaxProcFl.DropDown.AllowResize = false;
            this.cboTaxProcFl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboTaxProcFl.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboTaxProcFl.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.cboTaxProcFl.ListDisabledItemStyle.BackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.cboTaxProcFl.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
            this.cboTaxProcFl.ListHeaderPane.Visible = false;
            this.cboTaxProcFl.Location = new System.Drawing.Point(613, 1);
            this.cboTaxProcFl.Name = "cboTaxProcFl";
            this.cboTaxProcFl.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboTaxProcFl.Size = new System.Drawing.Size(125, 19);
            this.cboTaxProcFl.Spin.Wrap = false;
            this.cboTaxProcFl.TabIndex = 9;
            //
            //txtTokskCd
            //
            this.txtTokskCd.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtTokskCd.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtTokskCd.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
			this.txtTokskCd.BackColor = System.Drawing.Color.White;
			this.txtTokskCd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtTokskCd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtTokskCd.DisabledForeColor = System.Drawing.Color.Black;
			this.txtTokskCd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtTokskCd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtTokskCd.ForeColor = System.Drawing.Color.Black;
			this.txtTokskCd.Format = "Aa9";
			this.txtTokskCd.HighlightText = true;
			this.txtTokskCd.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.txtTokskCd.Location = new System.Drawing.Point(91, 22);
			this.txtTokskCd.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.txtTokskCd.MaxLength = 14;
			this.txtTokskCd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtTokskCd.Name = "txtTokskCd";
			this.txtTokskCd.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton3 });
			this.txtTokskCd.Size = new System.Drawing.Size(136, 19);
			this.txtTokskCd.TabIndex = 5;
			this.txtTokskCd.Text = "XXXXQXXXXQXXXX";
			//
			//DropDownButton3
			//
			this.DropDownButton3.Name = "DropDownButton3";
			//
			//lblZeiKbn_Title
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
			//lblToksk_Title
			//
			this.lblToksk_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblToksk_Title.ForeColor = System.Drawing.Color.Black;
			this.lblToksk_Title.Location = new System.Drawing.Point(0, 22);
			this.lblToksk_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblToksk_Title.Name = "lblToksk_Title";
			this.lblToksk_Title.Size = new System.Drawing.Size(90, 19);
			this.lblToksk_Title.TabIndex = 4;
			this.lblToksk_Title.Text = "得意先";
			this.lblToksk_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//txtMitNo
			//
			this.txtMitNo.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtMitNo.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtMitNo.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
			this.txtMitNo.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
			this.txtMitNo.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtMitNo.DisabledForeColor = System.Drawing.Color.Black;
			this.txtMitNo.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtMitNo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtMitNo.Format = "Aa9";
			this.txtMitNo.HighlightText = true;
			this.txtMitNo.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.txtMitNo.Location = new System.Drawing.Point(340, 1);
			this.txtMitNo.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.txtMitNo.MaxLength = 9;
			this.txtMitNo.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtMitNo.Name = "txtMitNo";
			this.txtMitNo.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton11 });
			this.txtMitNo.Size = new System.Drawing.Size(101, 19);
			this.txtMitNo.TabIndex = 2;
			this.txtMitNo.Text = "999999999";
			//
			//DropDownButton11
			//
			this.DropDownButton11.Name = "DropDownButton11";
			//
			//txtJyuNo
			//
			this.txtJyuNo.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtJyuNo.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtJyuNo.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
			this.txtJyuNo.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
			this.txtJyuNo.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtJyuNo.DisabledForeColor = System.Drawing.Color.Black;
			this.txtJyuNo.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtJyuNo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtJyuNo.Format = "Aa9";
			this.txtJyuNo.HighlightText = true;
			this.txtJyuNo.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.txtJyuNo.Location = new System.Drawing.Point(91, 1);
			this.txtJyuNo.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.txtJyuNo.MaxLength = 9;
			this.txtJyuNo.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtJyuNo.Name = "txtJyuNo";
			this.txtJyuNo.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton1 });
			this.txtJyuNo.Size = new System.Drawing.Size(101, 19);
			this.txtJyuNo.TabIndex = 1;
			this.txtJyuNo.Text = "999999999";
			//
			//DropDownButton1
			//
			this.DropDownButton1.Name = "DropDownButton1";
			//
			//lblMitNo_Title
			//
			this.lblMitNo_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblMitNo_Title.ForeColor = System.Drawing.Color.Black;
			this.lblMitNo_Title.Location = new System.Drawing.Point(249, 1);
			this.lblMitNo_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblMitNo_Title.Name = "lblMitNo_Title";
			this.lblMitNo_Title.Size = new System.Drawing.Size(90, 19);
			this.lblMitNo_Title.TabIndex = 0;
			this.lblMitNo_Title.Text = "見積No";
			this.lblMitNo_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblDenNo_Title
			//
			this.lblDenNo_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblDenNo_Title.ForeColor = System.Drawing.Color.Black;
			this.lblDenNo_Title.Location = new System.Drawing.Point(0, 1);
			this.lblDenNo_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblDenNo_Title.Name = "lblDenNo_Title";
			this.lblDenNo_Title.Size = new System.Drawing.Size(90, 19);
			this.lblDenNo_Title.TabIndex = 0;
			this.lblDenNo_Title.Text = "受注No";
			this.lblDenNo_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.grpHd.BackColor = System.Drawing.Color.Transparent;
			this.grpHd.Controls.Add(this.pnlHd);
			this.grpHd.Dock = System.Windows.Forms.DockStyle.Top;
			this.grpHd.Location = new System.Drawing.Point(0, 64);
			this.grpHd.Name = "grpHd";
			this.grpHd.Size = new System.Drawing.Size(1282, 179);
			this.grpHd.TabIndex = 2;
			this.grpHd.TabStop = false;
			this.grpHd.Text = "基本情報";
			//
			//pnlHd
			//
			this.pnlHd.AutoScroll = true;
			this.pnlHd.Controls.Add(this.pnlHdLine_7);
			this.pnlHd.Controls.Add(this.pnlHdLine_6);
			this.pnlHd.Controls.Add(this.pnlHdLine_5);
			this.pnlHd.Controls.Add(this.pnlHdLine_4);
			this.pnlHd.Controls.Add(this.pnlHdLine_3);
			this.pnlHd.Controls.Add(this.pnlHdLine_2);
			this.pnlHd.Controls.Add(this.pnlHdLine_1);
			this.pnlHd.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnlHd.Location = new System.Drawing.Point(3, 16);
			this.pnlHd.Name = "pnlHd";
			this.pnlHd.Size = new System.Drawing.Size(1276, 160);
			this.pnlHd.TabIndex = 0;
			//
			//pnlHdLine_7
			//
			this.pnlHdLine_7.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlHdLine_7.Location = new System.Drawing.Point(0, 126);
			this.pnlHdLine_7.Name = "pnlHdLine_7";
			this.pnlHdLine_7.Size = new System.Drawing.Size(1276, 21);
			this.pnlHdLine_7.TabIndex = 6;
			//
			//pnlHdLine_6
			//
			this.pnlHdLine_6.Controls.Add(this.txtTekiNm2);
			this.pnlHdLine_6.Controls.Add(this.lblMemo);
			this.pnlHdLine_6.Controls.Add(this.txtTekiNm1);
			this.pnlHdLine_6.Controls.Add(this.lblTekiyou_Title);
			this.pnlHdLine_6.Controls.Add(this.btnMemo);
			this.pnlHdLine_6.Controls.Add(this.txtTekiCd);
			this.pnlHdLine_6.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlHdLine_6.Location = new System.Drawing.Point(0, 105);
			this.pnlHdLine_6.Name = "pnlHdLine_6";
			this.pnlHdLine_6.Size = new System.Drawing.Size(1276, 21);
			this.pnlHdLine_6.TabIndex = 5;
			//
			//txtTekiNm2
			//
			this.txtTekiNm2.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtTekiNm2.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtTekiNm2.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtTekiNm2.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtTekiNm2.DisabledForeColor = System.Drawing.Color.Black;
			this.txtTekiNm2.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtTekiNm2.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtTekiNm2.HighlightText = true;
			this.txtTekiNm2.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
			this.txtTekiNm2.Location = new System.Drawing.Point(357, 1);
			this.txtTekiNm2.MaxLength = 40;
			this.txtTekiNm2.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtTekiNm2.Name = "txtTekiNm2";
			this.txtTekiNm2.Size = new System.Drawing.Size(163, 19);
			this.txtTekiNm2.TabIndex = 3;
			this.txtTekiNm2.Text = "ＫＫＫＫＱＫＫＫＫＱ";
			//
			//lblMemo
			//
			this.lblMemo.AutoSize = true;
			this.lblMemo.ForeColor = System.Drawing.Color.Blue;
			this.lblMemo.Location = new System.Drawing.Point(620, 4);
			this.lblMemo.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblMemo.Name = "lblMemo";
			this.lblMemo.Size = new System.Drawing.Size(77, 13);
			this.lblMemo.TabIndex = 16;
			this.lblMemo.Text = "ＫＫＫＫＱ";
			this.lblMemo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//txtTekiNm1
			//
			this.txtTekiNm1.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtTekiNm1.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtTekiNm1.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtTekiNm1.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtTekiNm1.DisabledForeColor = System.Drawing.Color.Black;
			this.txtTekiNm1.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtTekiNm1.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtTekiNm1.HighlightText = true;
			this.txtTekiNm1.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
			this.txtTekiNm1.Location = new System.Drawing.Point(194, 1);
			this.txtTekiNm1.MaxLength = 40;
			this.txtTekiNm1.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtTekiNm1.Name = "txtTekiNm1";
			this.txtTekiNm1.Size = new System.Drawing.Size(159, 19);
			this.txtTekiNm1.TabIndex = 2;
			this.txtTekiNm1.Text = "ＫＫＫＫＱＫＫＫＫＱ";
			//
			//lblTekiyou_Title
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
			//btnMemo
			//
			this.btnMemo.BackColor = System.Drawing.Color.FromArgb(51, 153, 153);
			this.btnMemo.ForeColor = System.Drawing.Color.White;
			this.btnMemo.Location = new System.Drawing.Point(523, 0);
			this.btnMemo.Name = "btnMemo";
			this.btnMemo.Size = new System.Drawing.Size(94, 21);
			this.btnMemo.TabIndex = 6;
			this.btnMemo.Text = "メモ 有";
			this.btnMemo.UseVisualStyleBackColor = false;
			//
			//txtTekiCd
			//
			this.txtTekiCd.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtTekiCd.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtTekiCd.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
			this.txtTekiCd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtTekiCd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtTekiCd.DisabledForeColor = System.Drawing.Color.Black;
			this.txtTekiCd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtTekiCd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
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
			//
			//DropDownButton6
			//
			this.DropDownButton6.Name = "DropDownButton6";
			//
			//pnlHdLine_5
			//
			this.pnlHdLine_5.Controls.Add(this.lblTokskTno_Title);
			this.pnlHdLine_5.Controls.Add(this.txtTokskTno);
			this.pnlHdLine_5.Controls.Add(this.txtKenmei);
			this.pnlHdLine_5.Controls.Add(this.lblKenmei_Title);
			this.pnlHdLine_5.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlHdLine_5.Location = new System.Drawing.Point(0, 84);
			this.pnlHdLine_5.Name = "pnlHdLine_5";
			this.pnlHdLine_5.Size = new System.Drawing.Size(1276, 21);
			this.pnlHdLine_5.TabIndex = 4;
			//
			//lblTokskTno_Title
			//
			this.lblTokskTno_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblTokskTno_Title.ForeColor = System.Drawing.Color.Black;
			this.lblTokskTno_Title.Location = new System.Drawing.Point(523, 1);
			this.lblTokskTno_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblTokskTno_Title.Name = "lblTokskTno_Title";
			this.lblTokskTno_Title.Size = new System.Drawing.Size(90, 19);
			this.lblTokskTno_Title.TabIndex = 3;
			this.lblTokskTno_Title.Text = "先方注文No";
			this.lblTokskTno_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//txtTokskTno
			//
			this.txtTokskTno.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtTokskTno.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtTokskTno.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
			this.txtTokskTno.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtTokskTno.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtTokskTno.DisabledForeColor = System.Drawing.Color.Black;
			this.txtTokskTno.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtTokskTno.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtTokskTno.HighlightText = true;
			this.txtTokskTno.ImeMode = System.Windows.Forms.ImeMode.Off;
			this.txtTokskTno.Location = new System.Drawing.Point(613, 1);
			this.txtTokskTno.MaxLength = 60;
			this.txtTokskTno.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtTokskTno.Name = "txtTokskTno";
			this.txtTokskTno.Size = new System.Drawing.Size(175, 19);
			this.txtTokskTno.TabIndex = 7;
			this.txtTokskTno.Text = "XXXXQXXXXQXXXXQXXXXQXXXXQXXXXQXXXXQXXXXQXXXXQXXXXQXXXXQXXXXQ";
			//
			//txtKenmei
			//
			this.txtKenmei.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtKenmei.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
            this.txtKenmei.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtKenmei.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtKenmei.DisabledForeColor = System.Drawing.Color.Black;
            this.txtKenmei.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtKenmei.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtKenmei.HighlightText = true;
            this.txtKenmei.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtKenmei.Location = new System.Drawing.Point(91, 1);
            this.txtKenmei.MaxLength = 40;
            this.txtKenmei.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtKenmei.Name = "txtKenmei";
            this.txtKenmei.Size = new System.Drawing.Size(290, 19);
            this.txtKenmei.TabIndex = 6;
            this.txtKenmei.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
            //
            //lblKenmei_Title
            //
            this.lblKenmei_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblKenmei_Title.ForeColor = System.Drawing.Color.Black;
            this.lblKenmei_Title.Location = new System.Drawing.Point(0, 1);
            this.lblKenmei_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblKenmei_Title.Name = "lblKenmei_Title";
            this.lblKenmei_Title.Size = new System.Drawing.Size(90, 19);
            this.lblKenmei_Title.TabIndex = 5;
            this.lblKenmei_Title.Text = "件名";
            this.lblKenmei_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //pnlHdLine_4
            //
            this.pnlHdLine_4.Controls.Add(this.txtFaxNo);
            this.pnlHdLine_4.Controls.Add(this.txtTelNo);
            this.pnlHdLine_4.Controls.Add(this.lblTelFaxNo_Title);
            this.pnlHdLine_4.Controls.Add(this.txtPostNo);
            this.pnlHdLine_4.Controls.Add(this.txtAdr2);
            this.pnlHdLine_4.Controls.Add(this.txtAdr1);
            this.pnlHdLine_4.Controls.Add(this.lblAdr_Title);
            this.pnlHdLine_4.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlHdLine_4.Location = new System.Drawing.Point(0, 63);
            this.pnlHdLine_4.Name = "pnlHdLine_4";
            this.pnlHdLine_4.Size = new System.Drawing.Size(1276, 21);
            this.pnlHdLine_4.TabIndex = 3;
            //
            //txtFaxNo
            //
            this.txtFaxNo.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtFaxNo.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtFaxNo.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
			this.txtFaxNo.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtFaxNo.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtFaxNo.DisabledForeColor = System.Drawing.Color.Black;
			this.txtFaxNo.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtFaxNo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtFaxNo.HighlightText = true;
			this.txtFaxNo.ImeMode = System.Windows.Forms.ImeMode.Off;
			this.txtFaxNo.Location = new System.Drawing.Point(995, 1);
			this.txtFaxNo.MaxLength = 15;
			this.txtFaxNo.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtFaxNo.Name = "txtFaxNo";
			this.txtFaxNo.Size = new System.Drawing.Size(115, 19);
			this.txtFaxNo.TabIndex = 6;
			this.txtFaxNo.Text = "XXXXQXXXXQXXXXQ";
			//
			//txtTelNo
			//
			this.txtTelNo.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtTelNo.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtTelNo.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
			this.txtTelNo.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtTelNo.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtTelNo.DisabledForeColor = System.Drawing.Color.Black;
			this.txtTelNo.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtTelNo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtTelNo.HighlightText = true;
			this.txtTelNo.ImeMode = System.Windows.Forms.ImeMode.Off;
			this.txtTelNo.Location = new System.Drawing.Point(880, 1);
			this.txtTelNo.MaxLength = 15;
			this.txtTelNo.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtTelNo.Name = "txtTelNo";
			this.txtTelNo.Size = new System.Drawing.Size(115, 19);
			this.txtTelNo.TabIndex = 5;
			this.txtTelNo.Text = "XXXXQXXXXQXXXXQ";
			//
			//lblTelFaxNo_Title
			//
			this.lblTelFaxNo_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblTelFaxNo_Title.ForeColor = System.Drawing.Color.Black;
			this.lblTelFaxNo_Title.Location = new System.Drawing.Point(789, 1);
			this.lblTelFaxNo_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblTelFaxNo_Title.Name = "lblTelFaxNo_Title";
			this.lblTelFaxNo_Title.Size = new System.Drawing.Size(90, 19);
			this.lblTelFaxNo_Title.TabIndex = 4;
			this.lblTelFaxNo_Title.Text = "TEL FAX";
			this.lblTelFaxNo_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//txtPostNo
			//
			this.txtPostNo.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtPostNo.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtPostNo.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
			this.txtPostNo.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtPostNo.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtPostNo.DisabledForeColor = System.Drawing.Color.Black;
			this.txtPostNo.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtPostNo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtPostNo.HighlightText = true;
			this.txtPostNo.ImeMode = System.Windows.Forms.ImeMode.Off;
			this.txtPostNo.Location = new System.Drawing.Point(91, 1);
			this.txtPostNo.MaxLength = 8;
			this.txtPostNo.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtPostNo.Name = "txtPostNo";
			this.txtPostNo.Size = new System.Drawing.Size(101, 19);
			this.txtPostNo.TabIndex = 1;
			this.txtPostNo.Text = "XXXXQXXX";
			//
			//txtAdr2
			//
			this.txtAdr2.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtAdr2.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
            this.txtAdr2.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtAdr2.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtAdr2.DisabledForeColor = System.Drawing.Color.Black;
            this.txtAdr2.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtAdr2.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtAdr2.HighlightText = true;
            this.txtAdr2.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtAdr2.Location = new System.Drawing.Point(523, 1);
            this.txtAdr2.MaxLength = 40;
            this.txtAdr2.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtAdr2.Name = "txtAdr2";
            this.txtAdr2.Size = new System.Drawing.Size(265, 19);
            this.txtAdr2.TabIndex = 3;
            this.txtAdr2.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
            //
            //txtAdr1
            //
            this.txtAdr1.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtAdr1.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
            this.txtAdr1.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtAdr1.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtAdr1.DisabledForeColor = System.Drawing.Color.Black;
            this.txtAdr1.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtAdr1.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtAdr1.HighlightText = true;
            this.txtAdr1.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtAdr1.Location = new System.Drawing.Point(194, 1);
            this.txtAdr1.MaxLength = 40;
            this.txtAdr1.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtAdr1.Name = "txtAdr1";
            this.txtAdr1.Size = new System.Drawing.Size(326, 19);
            this.txtAdr1.TabIndex = 2;
            this.txtAdr1.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
            //
            //lblAdr_Title
            //
            this.lblAdr_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblAdr_Title.ForeColor = System.Drawing.Color.Black;
            this.lblAdr_Title.Location = new System.Drawing.Point(0, 1);
            this.lblAdr_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblAdr_Title.Name = "lblAdr_Title";
            this.lblAdr_Title.Size = new System.Drawing.Size(90, 19);
            this.lblAdr_Title.TabIndex = 0;
            this.lblAdr_Title.Text = "住所";
            this.lblAdr_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //pnlHdLine_3
            //
            this.pnlHdLine_3.Controls.Add(this.txtNounyuNm2);
            this.pnlHdLine_3.Controls.Add(this.txtNounyuNm1);
            this.pnlHdLine_3.Controls.Add(this.txtNounyuCd);
            this.pnlHdLine_3.Controls.Add(this.lblNounyu_Title);
            this.pnlHdLine_3.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlHdLine_3.Location = new System.Drawing.Point(0, 42);
            this.pnlHdLine_3.Name = "pnlHdLine_3";
            this.pnlHdLine_3.Size = new System.Drawing.Size(1276, 21);
            this.pnlHdLine_3.TabIndex = 2;
            //
            //txtNounyuNm2
            //
            this.txtNounyuNm2.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtNounyuNm2.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
            this.txtNounyuNm2.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtNounyuNm2.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtNounyuNm2.DisabledForeColor = System.Drawing.Color.Black;
            this.txtNounyuNm2.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtNounyuNm2.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtNounyuNm2.HighlightText = true;
            this.txtNounyuNm2.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtNounyuNm2.Location = new System.Drawing.Point(523, 1);
            this.txtNounyuNm2.MaxLength = 40;
            this.txtNounyuNm2.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtNounyuNm2.Name = "txtNounyuNm2";
            this.txtNounyuNm2.Size = new System.Drawing.Size(265, 19);
            this.txtNounyuNm2.TabIndex = 3;
            this.txtNounyuNm2.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
            //
            //txtNounyuNm1
            //
            this.txtNounyuNm1.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtNounyuNm1.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
            this.txtNounyuNm1.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtNounyuNm1.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtNounyuNm1.DisabledForeColor = System.Drawing.Color.Black;
            this.txtNounyuNm1.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtNounyuNm1.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtNounyuNm1.HighlightText = true;
            this.txtNounyuNm1.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
            this.txtNounyuNm1.Location = new System.Drawing.Point(194, 1);
            this.txtNounyuNm1.MaxLength = 40;
            this.txtNounyuNm1.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtNounyuNm1.Name = "txtNounyuNm1";
            this.txtNounyuNm1.Size = new System.Drawing.Size(326, 19);
            this.txtNounyuNm1.TabIndex = 2;
            this.txtNounyuNm1.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
            //
            //txtNounyuCd
            //
            this.txtNounyuCd.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtNounyuCd.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtNounyuCd.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
			this.txtNounyuCd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtNounyuCd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtNounyuCd.DisabledForeColor = System.Drawing.Color.Black;
			this.txtNounyuCd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtNounyuCd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtNounyuCd.Format = "Aa9";
			this.txtNounyuCd.HighlightText = true;
			this.txtNounyuCd.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.txtNounyuCd.Location = new System.Drawing.Point(91, 1);
			this.txtNounyuCd.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.txtNounyuCd.MaxLength = 14;
			this.txtNounyuCd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtNounyuCd.Name = "txtNounyuCd";
			this.txtNounyuCd.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton5 });
			this.txtNounyuCd.Size = new System.Drawing.Size(101, 19);
			this.txtNounyuCd.TabIndex = 1;
			this.txtNounyuCd.Text = "XXXXQXXXXQXXXX";
			//
			//DropDownButton5
			//
			this.DropDownButton5.Name = "DropDownButton5";
			//
			//lblNounyu_Title
			//
			this.lblNounyu_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblNounyu_Title.ForeColor = System.Drawing.Color.Black;
			this.lblNounyu_Title.Location = new System.Drawing.Point(0, 1);
			this.lblNounyu_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblNounyu_Title.Name = "lblNounyu_Title";
			this.lblNounyu_Title.Size = new System.Drawing.Size(90, 19);
			this.lblNounyu_Title.TabIndex = 0;
			this.lblNounyu_Title.Text = "納入先";
			this.lblNounyu_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//pnlHdLine_2
			//
			this.pnlHdLine_2.Controls.Add(this.lblGotantou_Sama);
			this.pnlHdLine_2.Controls.Add(this.lblJigyouRm);
			this.pnlHdLine_2.Controls.Add(this.txtGotantou);
			this.pnlHdLine_2.Controls.Add(this.lblJigyou_Title);
			this.pnlHdLine_2.Controls.Add(this.lblGotantou_Title);
			this.pnlHdLine_2.Controls.Add(this.txtTanCd);
			this.pnlHdLine_2.Controls.Add(this.lblTanRm);
			this.pnlHdLine_2.Controls.Add(this.lblTanto_Title);
			this.pnlHdLine_2.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlHdLine_2.Location = new System.Drawing.Point(0, 21);
			this.pnlHdLine_2.Name = "pnlHdLine_2";
			this.pnlHdLine_2.Size = new System.Drawing.Size(1276, 21);
			this.pnlHdLine_2.TabIndex = 1;
			//
			//lblGotantou_Sama
			//
			this.lblGotantou_Sama.BackColor = System.Drawing.Color.Transparent;
			this.lblGotantou_Sama.ForeColor = System.Drawing.Color.Black;
			this.lblGotantou_Sama.Location = new System.Drawing.Point(836, 1);
			this.lblGotantou_Sama.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblGotantou_Sama.Name = "lblGotantou_Sama";
			this.lblGotantou_Sama.Size = new System.Drawing.Size(20, 19);
			this.lblGotantou_Sama.TabIndex = 8;
			this.lblGotantou_Sama.Text = "様";
			this.lblGotantou_Sama.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//lblJigyouRm
			//
			this.lblJigyouRm.AutoSize = true;
			this.lblJigyouRm.ForeColor = System.Drawing.Color.Black;
			this.lblJigyouRm.Location = new System.Drawing.Point(342, 4);
			this.lblJigyouRm.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblJigyouRm.Name = "lblJigyouRm";
			this.lblJigyouRm.Size = new System.Drawing.Size(77, 13);
			this.lblJigyouRm.TabIndex = 4;
			this.lblJigyouRm.Text = "ＫＫＫＫＱ";
			this.lblJigyouRm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//txtGotantou
			//
			this.txtGotantou.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtGotantou.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtGotantou.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtGotantou.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtGotantou.DisabledForeColor = System.Drawing.Color.Black;
			this.txtGotantou.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtGotantou.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtGotantou.HighlightText = true;
			this.txtGotantou.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
			this.txtGotantou.Location = new System.Drawing.Point(613, 1);
			this.txtGotantou.MaxLength = 100;
			this.txtGotantou.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtGotantou.Name = "txtGotantou";
			this.txtGotantou.Size = new System.Drawing.Size(220, 19);
			this.txtGotantou.TabIndex = 7;
			this.txtGotantou.Text = "ＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱＫＫＫＫＫＫＫＫＫＱ";
			//
			//lblJigyou_Title
			//
			this.lblJigyou_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblJigyou_Title.ForeColor = System.Drawing.Color.Black;
			this.lblJigyou_Title.Location = new System.Drawing.Point(249, 1);
			this.lblJigyou_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblJigyou_Title.Name = "lblJigyou_Title";
			this.lblJigyou_Title.Size = new System.Drawing.Size(90, 19);
			this.lblJigyou_Title.TabIndex = 3;
			this.lblJigyou_Title.Text = "事業所";
			this.lblJigyou_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblGotantou_Title
			//
			this.lblGotantou_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblGotantou_Title.ForeColor = System.Drawing.Color.Black;
			this.lblGotantou_Title.Location = new System.Drawing.Point(523, 1);
			this.lblGotantou_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblGotantou_Title.Name = "lblGotantou_Title";
			this.lblGotantou_Title.Size = new System.Drawing.Size(90, 19);
			this.lblGotantou_Title.TabIndex = 6;
			this.lblGotantou_Title.Text = "ご担当者名";
			this.lblGotantou_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//txtTanCd
			//
			this.txtTanCd.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtTanCd.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
            this.txtTanCd.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
            this.txtTanCd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtTanCd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtTanCd.DisabledForeColor = System.Drawing.Color.Black;
            this.txtTanCd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtTanCd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtTanCd.Format = "Aa9";
            this.txtTanCd.HighlightText = true;
            this.txtTanCd.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtTanCd.Location = new System.Drawing.Point(91, 1);
            this.txtTanCd.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.txtTanCd.MaxLength = 4;
            this.txtTanCd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtTanCd.Name = "txtTanCd";
            this.txtTanCd.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton4 });
            this.txtTanCd.Size = new System.Drawing.Size(66, 19);
            this.txtTanCd.TabIndex = 1;
            this.txtTanCd.Text = "XXXX";
            //
            //DropDownButton4
            //
            this.DropDownButton4.Name = "DropDownButton4";
            //
            //lblTanRm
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
            //lblTanto_Title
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
            //pnlHdLine_1
            //
            this.pnlHdLine_1.Controls.Add(this.lblTikuNm);
            this.pnlHdLine_1.Controls.Add(this.txtNoukiYmd);
            this.pnlHdLine_1.Controls.Add(this.txtTikuCd);
            this.pnlHdLine_1.Controls.Add(this.lblGenkakeFl_Title);
            this.pnlHdLine_1.Controls.Add(this.lblTiku_Title);
            this.pnlHdLine_1.Controls.Add(this.lblHaitYmd);
            this.pnlHdLine_1.Controls.Add(this.pnlGenkakeFl);
            this.pnlHdLine_1.Controls.Add(this.txtDenYmd);
            this.pnlHdLine_1.Controls.Add(this.lblDenYmd_Title);
            this.pnlHdLine_1.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlHdLine_1.Location = new System.Drawing.Point(0, 0);
            this.pnlHdLine_1.Name = "pnlHdLine_1";
            this.pnlHdLine_1.Size = new System.Drawing.Size(1276, 21);
            this.pnlHdLine_1.TabIndex = 0;
            //
            //lblTikuNm
            //
            this.lblTikuNm.AutoSize = true;
            this.lblTikuNm.ForeColor = System.Drawing.Color.Black;
            this.lblTikuNm.Location = new System.Drawing.Point(695, 4);
            this.lblTikuNm.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblTikuNm.Name = "lblTikuNm";
            this.lblTikuNm.Size = new System.Drawing.Size(77, 13);
            this.lblTikuNm.TabIndex = 2;
            this.lblTikuNm.Text = "ＫＫＫＫＱ";
            this.lblTikuNm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //txtNoukiYmd
            //
            this.txtNoukiYmd.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtNoukiYmd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtNoukiYmd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtNoukiYmd.DisabledForeColor = System.Drawing.Color.Black;
            this.txtNoukiYmd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtNoukiYmd.HighlightText = GrapeCity.Win.Editors.HighlightText.All;
            this.txtNoukiYmd.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtNoukiYmd.Location = new System.Drawing.Point(340, 1);
            this.txtNoukiYmd.Name = "txtNoukiYmd";
            this.txtNoukiYmd.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.SetMin;
            this.txtNoukiYmd.orgMaxValue = "9999/12/31";
            this.txtNoukiYmd.orgMinValue = "0001/01/01";
            this.txtNoukiYmd.PromptChar = ' ';
            this.txtNoukiYmd.Size = new System.Drawing.Size(120, 19);
            this.txtNoukiYmd.TabIndex = 1;
			this.txtNoukiYmd.Value = new System.DateTime(2010, 6, 11, 12, 0, 0, 0);
			//
			//txtTikuCd
			//
			this.txtTikuCd.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtTikuCd.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
            this.txtTikuCd.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
            this.txtTikuCd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtTikuCd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtTikuCd.DisabledForeColor = System.Drawing.Color.Black;
            this.txtTikuCd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtTikuCd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtTikuCd.Format = "Aa9#";
            this.txtTikuCd.HighlightText = true;
            this.txtTikuCd.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtTikuCd.Location = new System.Drawing.Point(613, 1);
            this.txtTikuCd.MaxLength = 4;
            this.txtTikuCd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtTikuCd.Name = "txtTikuCd";
            this.txtTikuCd.orgInvalidCdClear = true;
            this.txtTikuCd.orgLabelNm1 = null;
            this.txtTikuCd.orgLabelNm2 = null;
            this.txtTikuCd.orgLabelRm = this.lblTikuNm;
            this.txtTikuCd.orgNeedKeyDownSansyo = true;
            this.txtTikuCd.orgNeedValidCheck = true;
            this.txtTikuCd.orgNeedZaikoYou = false;
            this.txtTikuCd.orgSiyoFlg = FK02.FK02Siyokbn.SiyoOn;
            this.txtTikuCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Tiku;
            this.txtTikuCd.Size = new System.Drawing.Size(75, 19);
            this.txtTikuCd.TabIndex = 2;
            this.txtTikuCd.Text = "XXXX";
            //
            //lblGenkakeFl_Title
            //
            this.lblGenkakeFl_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblGenkakeFl_Title.ForeColor = System.Drawing.Color.Black;
            this.lblGenkakeFl_Title.Location = new System.Drawing.Point(789, 1);
            this.lblGenkakeFl_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblGenkakeFl_Title.Name = "lblGenkakeFl_Title";
            this.lblGenkakeFl_Title.Size = new System.Drawing.Size(90, 19);
            this.lblGenkakeFl_Title.TabIndex = 4;
            this.lblGenkakeFl_Title.Text = "現掛区分";
            this.lblGenkakeFl_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //lblTiku_Title
            //
            this.lblTiku_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblTiku_Title.ForeColor = System.Drawing.Color.Black;
            this.lblTiku_Title.Location = new System.Drawing.Point(523, 1);
            this.lblTiku_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblTiku_Title.Name = "lblTiku_Title";
            this.lblTiku_Title.Size = new System.Drawing.Size(90, 19);
            this.lblTiku_Title.TabIndex = 0;
            this.lblTiku_Title.Text = "地区";
            this.lblTiku_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //lblHaitYmd
            //
            this.lblHaitYmd.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
            this.lblHaitYmd.ForeColor = System.Drawing.Color.Black;
            this.lblHaitYmd.Location = new System.Drawing.Point(249, 1);
            this.lblHaitYmd.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
            this.lblHaitYmd.Name = "lblHaitYmd";
            this.lblHaitYmd.Size = new System.Drawing.Size(90, 19);
            this.lblHaitYmd.TabIndex = 6;
            this.lblHaitYmd.Text = "納期";
            this.lblHaitYmd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            //pnlGenkakeFl
            //
            this.pnlGenkakeFl.BackColor = System.Drawing.Color.Transparent;
            this.pnlGenkakeFl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlGenkakeFl.Controls.Add(this.radGenkakeFl_Mae);
            this.pnlGenkakeFl.Controls.Add(this.radGenkakeFl_Cash);
            this.pnlGenkakeFl.Controls.Add(this.radGenkakeFl_Kake);
            this.pnlGenkakeFl.Location = new System.Drawing.Point(880, 1);
            this.pnlGenkakeFl.Name = "pnlGenkakeFl";
            this.pnlGenkakeFl.Size = new System.Drawing.Size(170, 19);
            this.pnlGenkakeFl.TabIndex = 5;
            //
            //radGenkakeFl_Mae
            //
            this.radGenkakeFl_Mae.AutoSize = true;
            this.radGenkakeFl_Mae.Location = new System.Drawing.Point(110, 0);
            this.radGenkakeFl_Mae.Name = "radGenkakeFl_Mae";
            this.radGenkakeFl_Mae.Size = new System.Drawing.Size(53, 17);
            this.radGenkakeFl_Mae.TabIndex = 2;
            this.radGenkakeFl_Mae.Text = "前受";
            this.radGenkakeFl_Mae.UseVisualStyleBackColor = true;
            //
            //radGenkakeFl_Cash
            //
            this.radGenkakeFl_Cash.AutoSize = true;
            this.radGenkakeFl_Cash.Location = new System.Drawing.Point(50, 0);
            this.radGenkakeFl_Cash.Name = "radGenkakeFl_Cash";
            this.radGenkakeFl_Cash.Size = new System.Drawing.Size(53, 17);
            this.radGenkakeFl_Cash.TabIndex = 1;
            this.radGenkakeFl_Cash.Text = "現金";
            this.radGenkakeFl_Cash.UseVisualStyleBackColor = true;
            //
            //radGenkakeFl_Kake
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
            //txtDenYmd
            //
            this.txtDenYmd.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
            this.txtDenYmd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtDenYmd.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
            this.txtDenYmd.DisabledForeColor = System.Drawing.Color.Black;
            this.txtDenYmd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtDenYmd.HighlightText = GrapeCity.Win.Editors.HighlightText.All;
            this.txtDenYmd.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtDenYmd.Location = new System.Drawing.Point(91, 1);
            this.txtDenYmd.Name = "txtDenYmd";
            this.txtDenYmd.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.SetMin;
            this.txtDenYmd.orgMaxValue = "9999/12/31";
            this.txtDenYmd.orgMinValue = "0001/01/01";
            this.txtDenYmd.PromptChar = ' ';
            this.txtDenYmd.Size = new System.Drawing.Size(120, 19);
            this.txtDenYmd.TabIndex = 0;
			this.txtDenYmd.Value = new System.DateTime(2010, 6, 11, 12, 0, 0, 0);
			//
			//lblDenYmd_Title
			//
			this.lblDenYmd_Title.BackColor = System.Drawing.Color.FromArgb(153, 221, 187);
			this.lblDenYmd_Title.ForeColor = System.Drawing.Color.Black;
			this.lblDenYmd_Title.Location = new System.Drawing.Point(0, 1);
			this.lblDenYmd_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblDenYmd_Title.Name = "lblDenYmd_Title";
			this.lblDenYmd_Title.Size = new System.Drawing.Size(90, 19);
			this.lblDenYmd_Title.TabIndex = 2;
			this.lblDenYmd_Title.Text = "受注日";
			this.lblDenYmd_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//pnlSetumei
			//
			this.pnlSetumei.BackColor = System.Drawing.Color.Transparent;
			this.pnlSetumei.Controls.Add(this.lblSetumei);
			this.pnlSetumei.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.pnlSetumei.Location = new System.Drawing.Point(0, 503);
			this.pnlSetumei.Name = "pnlSetumei";
			this.pnlSetumei.Size = new System.Drawing.Size(1284, 27);
			this.pnlSetumei.TabIndex = 2;
			//
			//lblSetumei
			//
			this.lblSetumei.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lblSetumei.Location = new System.Drawing.Point(0, 0);
			this.lblSetumei.Name = "lblSetumei";
			this.lblSetumei.Size = new System.Drawing.Size(1284, 27);
			this.lblSetumei.TabIndex = 22;
			this.lblSetumei.Text = "項目説明文";
			this.lblSetumei.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.grpBd.BackColor = System.Drawing.Color.Transparent;
			this.grpBd.Controls.Add(this.pnlBd_Spd);
			this.grpBd.Controls.Add(this.pnlBd_Total);
			this.grpBd.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grpBd.Location = new System.Drawing.Point(0, 243);
			this.grpBd.Name = "grpBd";
			this.grpBd.Size = new System.Drawing.Size(1282, 224);
			this.grpBd.TabIndex = 3;
			this.grpBd.TabStop = false;
			this.grpBd.Text = "明細情報";
			//
			//pnlBd_Spd
			//
			this.pnlBd_Spd.Controls.Add(this.cboEditor_Syukka);
			this.pnlBd_Spd.Controls.Add(this.cboEditor_TankaFl);
			this.pnlBd_Spd.Controls.Add(this.cboEditor_Bikou);
			this.pnlBd_Spd.Controls.Add(this.cboEditor_Kazei);
			this.pnlBd_Spd.Controls.Add(this.txtEditorStr_Cd);
			this.pnlBd_Spd.Controls.Add(this.cboEditor_Tani);
			this.pnlBd_Spd.Controls.Add(this.cboEditor_Hinsyu);
			this.pnlBd_Spd.Controls.Add(this.cboEditor_Denku);
			this.pnlBd_Spd.Controls.Add(this.txtEditorYmd);
			this.pnlBd_Spd.Controls.Add(this.txtEditorNum);
			this.pnlBd_Spd.Controls.Add(this.txtEditorStr_Nm);
			this.pnlBd_Spd.Controls.Add(this.spd1);
			this.pnlBd_Spd.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnlBd_Spd.Location = new System.Drawing.Point(3, 16);
			this.pnlBd_Spd.Name = "pnlBd_Spd";
			this.pnlBd_Spd.Size = new System.Drawing.Size(1276, 165);
			this.pnlBd_Spd.TabIndex = 0;
			//
			//cboEditor_Syukka
			//
			this.cboEditor_Syukka.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.cboEditor_Syukka.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.cboEditor_Syukka.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.cboEditor_Syukka.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Syukka.DisabledForeColor = System.Drawing.Color.Black;
			this.cboEditor_Syukka.DropDown.AllowResize = false;
			this.cboEditor_Syukka.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboEditor_Syukka.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.cboEditor_Syukka.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.cboEditor_Syukka.ListDisabledItemStyle.BackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Syukka.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
			this.cboEditor_Syukka.ListHeaderPane.Visible = false;
			this.cboEditor_Syukka.Location = new System.Drawing.Point(885, 115);
			this.cboEditor_Syukka.Name = "cboEditor_Syukka";
			this.cboEditor_Syukka.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
			this.cboEditor_Syukka.Size = new System.Drawing.Size(58, 19);
			this.cboEditor_Syukka.Spin.AllowSpin = false;
			this.cboEditor_Syukka.TabIndex = 102;
			this.cboEditor_Syukka.Visible = false;
			//
			//cboEditor_TankaFl
			//
			this.cboEditor_TankaFl.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.cboEditor_TankaFl.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.cboEditor_TankaFl.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.cboEditor_TankaFl.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_TankaFl.DisabledForeColor = System.Drawing.Color.Black;
			this.cboEditor_TankaFl.DropDown.AllowResize = false;
			this.cboEditor_TankaFl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboEditor_TankaFl.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.cboEditor_TankaFl.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.cboEditor_TankaFl.ListDisabledItemStyle.BackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_TankaFl.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
			this.cboEditor_TankaFl.ListHeaderPane.Visible = false;
			this.cboEditor_TankaFl.Location = new System.Drawing.Point(973, 91);
			this.cboEditor_TankaFl.Name = "cboEditor_TankaFl";
			this.cboEditor_TankaFl.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
			this.cboEditor_TankaFl.Size = new System.Drawing.Size(58, 19);
			this.cboEditor_TankaFl.Spin.AllowSpin = false;
			this.cboEditor_TankaFl.Spin.SpinOnKeys = false;
			this.cboEditor_TankaFl.Spin.Wrap = false;
			this.cboEditor_TankaFl.TabIndex = 101;
			this.cboEditor_TankaFl.Visible = false;
			//
			//cboEditor_Bikou
			//
			this.cboEditor_Bikou.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.cboEditor_Bikou.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.cboEditor_Bikou.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.cboEditor_Bikou.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Bikou.DisabledForeColor = System.Drawing.Color.Black;
			this.cboEditor_Bikou.DropDown.AllowResize = false;
			this.cboEditor_Bikou.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.cboEditor_Bikou.HighlightText = true;
			this.cboEditor_Bikou.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
			this.cboEditor_Bikou.ListDisabledItemStyle.BackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Bikou.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
			this.cboEditor_Bikou.ListHeaderPane.Visible = false;
			this.cboEditor_Bikou.Location = new System.Drawing.Point(533, 115);
			this.cboEditor_Bikou.Name = "cboEditor_Bikou";
			this.cboEditor_Bikou.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
			this.cboEditor_Bikou.Size = new System.Drawing.Size(306, 19);
			this.cboEditor_Bikou.Spin.AllowSpin = false;
			this.cboEditor_Bikou.TabIndex = 100;
			this.cboEditor_Bikou.Text = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
			this.cboEditor_Bikou.Visible = false;
			//
			//cboEditor_Kazei
			//
			this.cboEditor_Kazei.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.cboEditor_Kazei.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.cboEditor_Kazei.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.cboEditor_Kazei.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Kazei.DisabledForeColor = System.Drawing.Color.Black;
			this.cboEditor_Kazei.DropDown.AllowResize = false;
			this.cboEditor_Kazei.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboEditor_Kazei.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.cboEditor_Kazei.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.cboEditor_Kazei.ListDisabledItemStyle.BackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Kazei.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
			this.cboEditor_Kazei.ListHeaderPane.Visible = false;
			this.cboEditor_Kazei.Location = new System.Drawing.Point(845, 90);
			this.cboEditor_Kazei.Name = "cboEditor_Kazei";
			this.cboEditor_Kazei.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
			this.cboEditor_Kazei.Size = new System.Drawing.Size(58, 19);
			this.cboEditor_Kazei.Spin.AllowSpin = false;
			this.cboEditor_Kazei.Spin.SpinOnKeys = false;
			this.cboEditor_Kazei.Spin.Wrap = false;
			this.cboEditor_Kazei.TabIndex = 9;
			this.cboEditor_Kazei.Visible = false;
			//
			//txtEditorStr_Cd
			//
			this.txtEditorStr_Cd.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtEditorStr_Cd.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtEditorStr_Cd.AllowSpace = ((GrapeCity.Win.Editors.AllowSpace)(GrapeCity.Win.Editors.AllowSpace.None));
			this.txtEditorStr_Cd.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.txtEditorStr_Cd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtEditorStr_Cd.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.txtEditorStr_Cd.DisabledForeColor = System.Drawing.Color.Black;
			this.txtEditorStr_Cd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtEditorStr_Cd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtEditorStr_Cd.Format = "Aa9";
			this.txtEditorStr_Cd.HighlightText = true;
			this.txtEditorStr_Cd.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.txtEditorStr_Cd.Location = new System.Drawing.Point(160, 90);
			this.txtEditorStr_Cd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtEditorStr_Cd.Name = "txtEditorStr_Cd";
			this.txtEditorStr_Cd.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton7 });
			this.txtEditorStr_Cd.Size = new System.Drawing.Size(61, 19);
			this.txtEditorStr_Cd.TabIndex = 1;
			this.txtEditorStr_Cd.Text = "XXXXQ";
			this.txtEditorStr_Cd.Visible = false;
			//
			//DropDownButton7
			//
			this.DropDownButton7.Name = "DropDownButton7";
			//
			//cboEditor_Tani
			//
			this.cboEditor_Tani.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.cboEditor_Tani.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.cboEditor_Tani.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.cboEditor_Tani.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Tani.DisabledForeColor = System.Drawing.Color.Black;
			this.cboEditor_Tani.DropDown.AllowResize = false;
			this.cboEditor_Tani.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.cboEditor_Tani.HighlightText = true;
			this.cboEditor_Tani.ImeMode = System.Windows.Forms.ImeMode.Hiragana;
			this.cboEditor_Tani.ListDisabledItemStyle.BackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Tani.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
			this.cboEditor_Tani.ListHeaderPane.Visible = false;
			this.cboEditor_Tani.Location = new System.Drawing.Point(789, 90);
			this.cboEditor_Tani.Name = "cboEditor_Tani";
			this.cboEditor_Tani.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
			this.cboEditor_Tani.Size = new System.Drawing.Size(50, 19);
			this.cboEditor_Tani.Spin.AllowSpin = false;
			this.cboEditor_Tani.TabIndex = 8;
			this.cboEditor_Tani.Text = "ＫＫ";
			this.cboEditor_Tani.Visible = false;
			//
			//cboEditor_Hinsyu
			//
			this.cboEditor_Hinsyu.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.cboEditor_Hinsyu.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.cboEditor_Hinsyu.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.cboEditor_Hinsyu.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Hinsyu.DisabledForeColor = System.Drawing.Color.Black;
			this.cboEditor_Hinsyu.DropDown.AllowResize = false;
			this.cboEditor_Hinsyu.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboEditor_Hinsyu.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.cboEditor_Hinsyu.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.cboEditor_Hinsyu.ListDisabledItemStyle.BackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Hinsyu.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
			this.cboEditor_Hinsyu.ListHeaderPane.Visible = false;
			this.cboEditor_Hinsyu.Location = new System.Drawing.Point(725, 90);
			this.cboEditor_Hinsyu.Name = "cboEditor_Hinsyu";
			this.cboEditor_Hinsyu.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
			this.cboEditor_Hinsyu.Size = new System.Drawing.Size(58, 19);
			this.cboEditor_Hinsyu.Spin.AllowSpin = false;
			this.cboEditor_Hinsyu.TabIndex = 7;
			this.cboEditor_Hinsyu.Visible = false;
			//
			//cboEditor_Denku
			//
			this.cboEditor_Denku.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.cboEditor_Denku.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.cboEditor_Denku.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.cboEditor_Denku.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Denku.DisabledForeColor = System.Drawing.Color.Black;
			this.cboEditor_Denku.DropDown.AllowResize = false;
			this.cboEditor_Denku.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboEditor_Denku.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.cboEditor_Denku.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.cboEditor_Denku.ListDisabledItemStyle.BackColor = System.Drawing.Color.PaleGreen;
			this.cboEditor_Denku.ListDisabledItemStyle.ForeColor = System.Drawing.Color.Black;
			this.cboEditor_Denku.ListHeaderPane.Visible = false;
			this.cboEditor_Denku.Location = new System.Drawing.Point(587, 90);
			this.cboEditor_Denku.Name = "cboEditor_Denku";
			this.cboEditor_Denku.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
			this.cboEditor_Denku.Size = new System.Drawing.Size(58, 19);
			this.cboEditor_Denku.Spin.AllowSpin = false;
			this.cboEditor_Denku.TabIndex = 5;
			this.cboEditor_Denku.Visible = false;
			//
			//txtEditorYmd
			//
			this.txtEditorYmd.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtEditorYmd.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.txtEditorYmd.ContentAlignment = System.Drawing.ContentAlignment.MiddleCenter;
			this.txtEditorYmd.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.txtEditorYmd.DisabledForeColor = System.Drawing.Color.Black;
			this.txtEditorYmd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtEditorYmd.HighlightText = GrapeCity.Win.Editors.HighlightText.All;
			this.txtEditorYmd.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.txtEditorYmd.Location = new System.Drawing.Point(471, 90);
			this.txtEditorYmd.Name = "txtEditorYmd";
			this.txtEditorYmd.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.SetMin;
			this.txtEditorYmd.orgMaxValue = "9999/12/31";
			this.txtEditorYmd.orgMinValue = "0001/01/01";
			this.txtEditorYmd.PromptChar = ' ';
			this.txtEditorYmd.Size = new System.Drawing.Size(97, 19);
			this.txtEditorYmd.Spin.AllowSpin = false;
			this.txtEditorYmd.TabIndex = 4;
			this.txtEditorYmd.Value = new System.DateTime(2010, 6, 11, 12, 0, 0, 0);
			this.txtEditorYmd.Visible = false;
			//
			//txtEditorNum
			//
			this.txtEditorNum.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtEditorNum.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.txtEditorNum.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
			this.txtEditorNum.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.txtEditorNum.DisabledForeColor = System.Drawing.Color.Black;
			this.txtEditorNum.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtEditorNum.HighlightText = true;
			this.txtEditorNum.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.txtEditorNum.Location = new System.Drawing.Point(345, 90);
			this.txtEditorNum.Name = "txtEditorNum";
			this.txtEditorNum.orgDisableArrowKeys = true;
			this.txtEditorNum.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.SetMin;
			this.txtEditorNum.orgMaxValue = new decimal(new int[] { -1, -1, -1, 0 });
			this.txtEditorNum.orgMinValue = new decimal(new int[] { -1, -1, -1, -2147483648 });
			this.txtEditorNum.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton9 });
			this.txtEditorNum.Size = new System.Drawing.Size(109, 19);
			this.txtEditorNum.Spin.AllowSpin = false;
			this.txtEditorNum.TabIndex = 3;
			this.txtEditorNum.Value = new decimal(new int[] { 999999999, 0, 0, 0 });
			this.txtEditorNum.Visible = false;
			//
			//DropDownButton9
			//
			this.DropDownButton9.Name = "DropDownButton9";
			//
			//txtEditorStr_Nm
			//
			this.txtEditorStr_Nm.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtEditorStr_Nm.AcceptsTabChar = ((GrapeCity.Win.Editors.TabCharMode)(GrapeCity.Win.Editors.TabCharMode.Cut));
			this.txtEditorStr_Nm.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.txtEditorStr_Nm.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
			this.txtEditorStr_Nm.DisabledBackColor = System.Drawing.Color.PaleGreen;
			this.txtEditorStr_Nm.DisabledForeColor = System.Drawing.Color.Black;
			this.txtEditorStr_Nm.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
			this.txtEditorStr_Nm.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtEditorStr_Nm.HighlightText = true;
			this.txtEditorStr_Nm.Location = new System.Drawing.Point(235, 90);
			this.txtEditorStr_Nm.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
			this.txtEditorStr_Nm.Name = "txtEditorStr_Nm";
			this.txtEditorStr_Nm.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton8 });
			this.txtEditorStr_Nm.Size = new System.Drawing.Size(101, 19);
			this.txtEditorStr_Nm.TabIndex = 2;
			this.txtEditorStr_Nm.Text = "ＫＫＫＫＱ";
			this.txtEditorStr_Nm.Visible = false;
			//
			//DropDownButton8
			//
			this.DropDownButton8.Name = "DropDownButton8";
			//
			//spd1
			//
			this.spd1.AccessibleDescription = "spd1, Main, Row 0, Column 0";
			this.spd1.AllowUserZoom = false;
			this.spd1.AutoClipboard = false;
			this.spd1.BackColor = System.Drawing.Color.LightSkyBlue;
			this.spd1.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.spd1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.spd1.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.spd1.Location = new System.Drawing.Point(0, 0);
			this.spd1.Name = "spd1";
			this.spd1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.spd1.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.None;
			this.spd1.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] {
            this.spd1_Main});
			this.spd1.Size = new System.Drawing.Size(1276, 165);
			this.spd1.TabIndex = 99;
			this.spd1.VisualStyles = FarPoint.Win.VisualStyles.On;
			this.spd1.SetViewportLeftColumn(0, 0, 4);
			this.spd1.SetActiveViewport(0, 0, -1);
			//
			//spd1_Main
			//
			this.spd1_Main.Reset();
			this.spd1_Main.SheetName = "Main";
			this.spd1_Main.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1;
			this.spd1_Main.ColumnCount = 55;
			this.spd1_Main.ColumnHeader.RowCount = 2;
			this.spd1_Main.RowCount = 48;
			this.spd1_Main.ActiveSkin = new FarPoint.Win.Spread.SheetSkin("FKMultiLineSkin", System.Drawing.SystemColors.AppWorkspace, System.Drawing.Color.White, System.Drawing.Color.Black, System.Drawing.Color.LightGray, FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187))))), System.Drawing.Color.Empty, System.Drawing.Color.Black, System.Drawing.Color.Empty, System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(51)))), ((int)(((byte)(51))))), System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, false, false, false, false, false, true, false, true, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault");
			this.spd1_Main.Cells.Get(0, 0).CellType = checkBoxCellType1;
			this.spd1_Main.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Cells.Get(0, 0).RowSpan = 2;
			this.spd1_Main.Cells.Get(0, 0).Value = false;
			this.spd1_Main.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Cells.Get(0, 1).CellType = textCellType1;
			this.spd1_Main.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(0, 1).Locked = true;
			this.spd1_Main.Cells.Get(0, 1).Value = "ＫＫＫ ▼";
			this.spd1_Main.Cells.Get(0, 2).CellType = textCellType2;
			this.spd1_Main.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(0, 2).Value = "XXXXQXXXXQXXXX ▼";
			this.spd1_Main.Cells.Get(0, 3).CellType = textCellType3;
			this.spd1_Main.Cells.Get(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(0, 3).Value = "ＫＫＫＫＱＫＫＫＫＱ";
			this.spd1_Main.Cells.Get(0, 4).CellType = textCellType4;
			this.spd1_Main.Cells.Get(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(0, 4).Value = "XXXXXXXXXQXXXX ▼";
			this.spd1_Main.Cells.Get(0, 5).CellType = textCellType5;
			this.spd1_Main.Cells.Get(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left;
			this.spd1_Main.Cells.Get(0, 5).Value = "XXXXXXXXXQXX";
			this.spd1_Main.Cells.Get(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Cells.Get(0, 6).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.spd1_Main.Cells.Get(0, 6).CellType = textCellType6;
			this.spd1_Main.Cells.Get(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Cells.Get(0, 6).Value = "YYYY/MM/DD ▼";
			this.spd1_Main.Cells.Get(0, 7).CellType = textCellType7;
			this.spd1_Main.Cells.Get(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(0, 7).Value = "ＫＫＫＫＫ ▼";
			this.spd1_Main.Cells.Get(0, 8).CellType = textCellType8;
			this.spd1_Main.Cells.Get(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Cells.Get(0, 8).Value = "9,999,999.9999";
			this.spd1_Main.Cells.Get(0, 9).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.spd1_Main.Cells.Get(0, 9).CellType = textCellType9;
			this.spd1_Main.Cells.Get(0, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(0, 10).CellType = textCellType10;
			this.spd1_Main.Cells.Get(0, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Cells.Get(0, 10).Value = "9,999,999.9999";
			this.spd1_Main.Cells.Get(0, 11).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.spd1_Main.Cells.Get(0, 11).CellType = textCellType11;
			this.spd1_Main.Cells.Get(0, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(0, 11).Value = "ＫＫ";
			numberCellType1.DecimalPlaces = 4;
			numberCellType1.ShowSeparator = true;
			this.spd1_Main.Cells.Get(0, 12).CellType = numberCellType1;
			this.spd1_Main.Cells.Get(0, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Cells.Get(0, 12).Value = 9.9999999999E+06;
			numberCellType2.DecimalPlaces = 0;
			numberCellType2.ShowSeparator = true;
			this.spd1_Main.Cells.Get(0, 13).CellType = numberCellType2;
			this.spd1_Main.Cells.Get(0, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Cells.Get(0, 13).Value = 999999999;
			this.spd1_Main.Cells.Get(0, 14).CellType = textCellType12;
			this.spd1_Main.Cells.Get(0, 14).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(0, 14).Value = "ＫＫＫＫＱＫＫＫＫＱ▼";
			this.spd1_Main.Cells.Get(0, 15).Value = "XXXXXXXXXQXXXX▼";
			this.spd1_Main.Cells.Get(0, 16).CellType = checkBoxCellType2;
			this.spd1_Main.Cells.Get(0, 16).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Cells.Get(0, 16).Value = false;
			this.spd1_Main.Cells.Get(0, 16).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Cells.Get(1, 1).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.spd1_Main.Cells.Get(1, 1).CellType = textCellType13;
			this.spd1_Main.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Cells.Get(1, 1).Locked = true;
			this.spd1_Main.Cells.Get(1, 1).Value = "ＫＫ";
			this.spd1_Main.Cells.Get(1, 2).CellType = textCellType14;
			this.spd1_Main.Cells.Get(1, 2).ColumnSpan = 2;
			this.spd1_Main.Cells.Get(1, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(1, 2).Value = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ";
			this.spd1_Main.Cells.Get(1, 4).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.spd1_Main.Cells.Get(1, 4).CellType = textCellType15;
			this.spd1_Main.Cells.Get(1, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left;
			this.spd1_Main.Cells.Get(1, 4).Locked = true;
			this.spd1_Main.Cells.Get(1, 4).Value = "ＫＫＫＫＫ";
			this.spd1_Main.Cells.Get(1, 5).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.spd1_Main.Cells.Get(1, 5).CellType = textCellType16;
			this.spd1_Main.Cells.Get(1, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Cells.Get(1, 5).Value = "9999999999";
			this.spd1_Main.Cells.Get(1, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Cells.Get(1, 6).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.spd1_Main.Cells.Get(1, 6).CellType = textCellType17;
			this.spd1_Main.Cells.Get(1, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Cells.Get(1, 6).Value = "YYYY/MM/DD ▼";
			this.spd1_Main.Cells.Get(1, 7).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.spd1_Main.Cells.Get(1, 7).CellType = textCellType18;
			this.spd1_Main.Cells.Get(1, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left;
			this.spd1_Main.Cells.Get(1, 7).Value = "ＫＫＫＫＫ";
			this.spd1_Main.Cells.Get(1, 8).CellType = textCellType19;
			this.spd1_Main.Cells.Get(1, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Cells.Get(1, 8).Value = "9,999,999.9999";
			this.spd1_Main.Cells.Get(1, 9).CellType = textCellType20;
			this.spd1_Main.Cells.Get(1, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(1, 9).Value = "ＫＫ ▼";
			this.spd1_Main.Cells.Get(1, 10).CellType = textCellType21;
			this.spd1_Main.Cells.Get(1, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Cells.Get(1, 10).Value = "9,999,999.9999";
			this.spd1_Main.Cells.Get(1, 11).CellType = textCellType22;
			this.spd1_Main.Cells.Get(1, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(1, 11).Value = "ＫＫ ▼";
			this.spd1_Main.Cells.Get(1, 12).CellType = textCellType23;
			this.spd1_Main.Cells.Get(1, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Cells.Get(1, 12).Value = "9,999,999.9999 ▼";
			numberCellType3.DecimalPlaces = 0;
			numberCellType3.MaximumValue = 99999999999.99;
			numberCellType3.MinimumValue = -99999999999.99;
			numberCellType3.ShowSeparator = true;
			this.spd1_Main.Cells.Get(1, 13).CellType = numberCellType3;
			this.spd1_Main.Cells.Get(1, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Cells.Get(1, 13).Value = 9.9999999999E+10;
			this.spd1_Main.Cells.Get(1, 14).CellType = textCellType24;
			this.spd1_Main.Cells.Get(1, 14).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(1, 14).Value = "ＫＫＫＫＱＫＫＫＫＱ";
			this.spd1_Main.Cells.Get(1, 15).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.spd1_Main.Cells.Get(1, 15).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left;
			this.spd1_Main.Cells.Get(1, 15).Value = "ＫＫＫＫＱＫＫＫＫＱ";
			this.spd1_Main.Cells.Get(1, 15).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Cells.Get(1, 16).CellType = textCellType25;
			this.spd1_Main.Cells.Get(1, 16).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General;
			this.spd1_Main.Cells.Get(1, 16).Value = "ＫＫ ▼";
			this.spd1_Main.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
			this.spd1_Main.ColumnFooter.DefaultStyle.BackColor = System.Drawing.Color.Empty;
			this.spd1_Main.ColumnFooter.DefaultStyle.ForeColor = System.Drawing.Color.Empty;
			this.spd1_Main.ColumnFooter.DefaultStyle.Locked = false;
			this.spd1_Main.ColumnFooter.DefaultStyle.Parent = "HeaderDefault";
			this.spd1_Main.ColumnFooter.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
			this.spd1_Main.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
			this.spd1_Main.ColumnFooterSheetCornerStyle.BackColor = System.Drawing.Color.Empty;
			this.spd1_Main.ColumnFooterSheetCornerStyle.ForeColor = System.Drawing.Color.Empty;
			this.spd1_Main.ColumnFooterSheetCornerStyle.Locked = false;
			this.spd1_Main.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault";
			this.spd1_Main.ColumnFooterSheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 0).RowSpan = 2;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 0).Value = "削除";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 1).Value = "伝区";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 2).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.spd1_Main.ColumnHeader.Cells.Get(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 2).Value = "商品コード";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 3).Value = "型番・規格";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 4).Value = "倉庫ｺｰﾄﾞ";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 5).Value = "LOTNo";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 6).Value = "明細納期";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 7).Value = "単価区分";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 8).Value = "入数";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 9).Value = "";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 10).Value = "受注重量";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 11).Value = "重単";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 12).Value = "受注原単価";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 13).Value = "受注原価";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 14).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 14).Value = "備考１";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 14).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 15).Value = "仕入先ｺｰﾄﾞ";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 16).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 16).Value = "ﾏｰｸ";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 16).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(0, 17).Value = "J明細";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 18).Value = "倉事業";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 19).Value = "税率";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 20).Value = "税抜金額";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 21).Value = "税抜原価";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 22).Value = "出荷区分";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 23).Value = "商事業所";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 24).Value = "重量必須";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 25).Value = "標準入数";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 26).Value = "原計算法";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 27).Value = "償予数";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 28).Value = "最終仕入";
			this.spd1_Main.ColumnHeader.Cells.Get(0, 30).Value = "同時発注No";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 1).Value = "出荷";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 2).ColumnSpan = 2;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 2).Value = "品名";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 4).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.spd1_Main.ColumnHeader.Cells.Get(1, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 4).Value = "倉庫略名";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 5).Value = "LOT連番";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 6).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.spd1_Main.ColumnHeader.Cells.Get(1, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 6).Value = "賞味期限";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 7).BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.spd1_Main.ColumnHeader.Cells.Get(1, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 7).Value = " ";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 8).Value = C_TANKAFL_NM_CASE;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 9).Value = "ｹｰｽ単位";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 10).Value = "受注数量";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 11).Value = "単位";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 12).Value = "受注単価";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 13).Value = "受注金額";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 14).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 14).Value = "備考２";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 14).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 15).Value = "仕入先略名";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 16).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 16).Value = "税区分";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 16).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.ColumnHeader.Cells.Get(1, 17).Value = "伝区";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 18).Value = "課税CD";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 19).Value = "税率区分";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 20).Value = "明細税";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 21).Value = "原価税";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 22).Value = "出荷件数";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 23).Value = "LOT区分";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 24).Value = "単位重量";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 25).Value = "在管要否";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 26).Value = "予数管要";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 27).Value = "標準原価";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 28).Value = "倉移平均";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 29).Value = "LOT原価";
			this.spd1_Main.ColumnHeader.Cells.Get(1, 30).Value = " ";
			this.spd1_Main.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.On;
			this.spd1_Main.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.spd1_Main.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black;
			this.spd1_Main.ColumnHeader.DefaultStyle.Locked = false;
			this.spd1_Main.ColumnHeader.DefaultStyle.Parent = "HeaderDefault";
			this.spd1_Main.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.On;
			this.spd1_Main.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.On;
			this.spd1_Main.ColumnHeader.Rows.Get(0).Height = 21F;
			this.spd1_Main.ColumnHeader.Rows.Get(1).Height = 21F;
			this.spd1_Main.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Columns.Get(0).Width = 30F;
			this.spd1_Main.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Columns.Get(1).Label = "出荷";
			this.spd1_Main.Columns.Get(1).Locked = false;
			this.spd1_Main.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Columns.Get(1).Width = 70F;
			this.spd1_Main.Columns.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.Columns.Get(2).Label = "品名";
			this.spd1_Main.Columns.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Columns.Get(2).Width = 140F;
			this.spd1_Main.Columns.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Columns.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Columns.Get(3).Width = 150F;
			this.spd1_Main.Columns.Get(4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Columns.Get(4).Label = "倉庫略名";
			this.spd1_Main.Columns.Get(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Columns.Get(4).Width = 85F;
			this.spd1_Main.Columns.Get(5).Label = "LOT連番";
			this.spd1_Main.Columns.Get(5).Width = 90F;
			this.spd1_Main.Columns.Get(6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Columns.Get(6).Label = "賞味期限";
			this.spd1_Main.Columns.Get(6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Columns.Get(6).Width = 94F;
			this.spd1_Main.Columns.Get(7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Columns.Get(7).Label = " ";
			this.spd1_Main.Columns.Get(7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Columns.Get(7).Width = 70F;
			this.spd1_Main.Columns.Get(8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Columns.Get(8).Label = global::MiteRio.FRM_D06_001.C_TANKAFL_NM_CASE;
			this.spd1_Main.Columns.Get(8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Columns.Get(9).Label = "ｹｰｽ単位";
			this.spd1_Main.Columns.Get(9).Width = 65F;
			this.spd1_Main.Columns.Get(10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center;
			this.spd1_Main.Columns.Get(10).Label = "受注数量";
			this.spd1_Main.Columns.Get(10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Columns.Get(10).Width = 100F;
			this.spd1_Main.Columns.Get(11).Label = "単位";
			this.spd1_Main.Columns.Get(11).Width = 55F;
			this.spd1_Main.Columns.Get(12).Label = "受注単価";
			this.spd1_Main.Columns.Get(12).Width = 110F;
			this.spd1_Main.Columns.Get(13).Label = "受注金額";
			this.spd1_Main.Columns.Get(13).Width = 100F;
			this.spd1_Main.Columns.Get(14).Label = "備考２";
			this.spd1_Main.Columns.Get(14).Width = 160F;
			this.spd1_Main.Columns.Get(15).Label = "仕入先略名";
			this.spd1_Main.Columns.Get(15).Width = 148F;
			this.spd1_Main.Columns.Get(16).Label = "税区分";
			this.spd1_Main.Columns.Get(16).Width = 64F;
			this.spd1_Main.Columns.Get(30).Label = " ";
			this.spd1_Main.Columns.Get(30).Width = 87F;
			this.spd1_Main.DefaultStyle.BackColor = System.Drawing.Color.White;
			this.spd1_Main.DefaultStyle.ForeColor = System.Drawing.Color.Black;
			this.spd1_Main.DefaultStyle.Locked = false;
			this.spd1_Main.DefaultStyle.Parent = "DataAreaDefault";
			this.spd1_Main.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.Empty;
			this.spd1_Main.FilterBar.DefaultStyle.ForeColor = System.Drawing.Color.Empty;
			this.spd1_Main.FilterBar.DefaultStyle.Locked = false;
			this.spd1_Main.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced";
			this.spd1_Main.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
			this.spd1_Main.FilterBarHeaderStyle.BackColor = System.Drawing.Color.Empty;
			this.spd1_Main.FilterBarHeaderStyle.ForeColor = System.Drawing.Color.Empty;
			this.spd1_Main.FilterBarHeaderStyle.Locked = false;
			this.spd1_Main.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced";
			this.spd1_Main.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
			this.spd1_Main.FrozenColumnCount = 4;
			this.spd1_Main.Protect = true;
			this.spd1_Main.RowHeader.Cells.Get(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.RowHeader.Cells.Get(0, 0).RowSpan = 2;
			this.spd1_Main.RowHeader.Columns.Default.Resizable = false;
			this.spd1_Main.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.On;
			this.spd1_Main.RowHeader.Columns.Get(0).Width = 36F;
			this.spd1_Main.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.spd1_Main.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black;
			this.spd1_Main.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right;
			this.spd1_Main.RowHeader.DefaultStyle.Locked = false;
			this.spd1_Main.RowHeader.DefaultStyle.Parent = "HeaderDefault";
			this.spd1_Main.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.On;
			this.spd1_Main.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.On;
			this.spd1_Main.Rows.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.Rows.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center;
			this.spd1_Main.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single;
			this.spd1_Main.SheetCornerStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.spd1_Main.SheetCornerStyle.ForeColor = System.Drawing.Color.Black;
			this.spd1_Main.SheetCornerStyle.Locked = false;
			this.spd1_Main.SheetCornerStyle.Parent = "HeaderDefault";
			this.spd1_Main.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.On;
			this.pnlBd_Total.BackColor = System.Drawing.Color.Transparent;
			//
			//pnlBd_Total
			//
			this.pnlBd_Total.Controls.Add(this.lblZeiOffGokeiKin);
			this.pnlBd_Total.Controls.Add(this.lblZeiOffGokeiKin_Title);
			this.pnlBd_Total.Controls.Add(this.txtNebiki);
			this.pnlBd_Total.Controls.Add(this.lblNebiki_Title);
			this.pnlBd_Total.Controls.Add(this.txtZeiSum);
			this.pnlBd_Total.Controls.Add(this.lblGokeiKin);
			this.pnlBd_Total.Controls.Add(this.lblGokeiKin_Title);
			this.pnlBd_Total.Controls.Add(this.lblZeiSum_Title);
			this.pnlBd_Total.Controls.Add(this.lblInpKinSum);
			this.pnlBd_Total.Controls.Add(this.lblInpKinSum_Title);
			this.pnlBd_Total.Controls.Add(this.lblArariRitu);
			this.pnlBd_Total.Controls.Add(this.lblArariRitu_Title);
			this.pnlBd_Total.Controls.Add(this.lblArariGak);
			this.pnlBd_Total.Controls.Add(this.lblArariGak_Title);
			this.pnlBd_Total.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.pnlBd_Total.Location = new System.Drawing.Point(3, 181);
			this.pnlBd_Total.Name = "pnlBd_Total";
			this.pnlBd_Total.Size = new System.Drawing.Size(1276, 40);
			this.pnlBd_Total.TabIndex = 1;
			//
			//lblZeiOffGokeiKin
			//
			this.lblZeiOffGokeiKin.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.lblZeiOffGokeiKin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblZeiOffGokeiKin.ForeColor = System.Drawing.Color.Black;
			this.lblZeiOffGokeiKin.Location = new System.Drawing.Point(717, 20);
			this.lblZeiOffGokeiKin.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
			this.lblZeiOffGokeiKin.Name = "lblZeiOffGokeiKin";
			this.lblZeiOffGokeiKin.Size = new System.Drawing.Size(110, 19);
			this.lblZeiOffGokeiKin.TabIndex = 18;
			this.lblZeiOffGokeiKin.Text = "999,999,999";
			this.lblZeiOffGokeiKin.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//lblZeiOffGokeiKin_Title
			//
			this.lblZeiOffGokeiKin_Title.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.lblZeiOffGokeiKin_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblZeiOffGokeiKin_Title.ForeColor = System.Drawing.Color.Black;
			this.lblZeiOffGokeiKin_Title.Location = new System.Drawing.Point(717, 1);
			this.lblZeiOffGokeiKin_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
			this.lblZeiOffGokeiKin_Title.Name = "lblZeiOffGokeiKin_Title";
			this.lblZeiOffGokeiKin_Title.Size = new System.Drawing.Size(110, 19);
			this.lblZeiOffGokeiKin_Title.TabIndex = 17;
			this.lblZeiOffGokeiKin_Title.Text = "税抜合計";
			this.lblZeiOffGokeiKin_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//txtNebiki
			//
			this.txtNebiki.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtNebiki.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
			this.txtNebiki.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtNebiki.DisabledForeColor = System.Drawing.Color.Black;
			this.txtNebiki.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtNebiki.HighlightText = true;
			this.txtNebiki.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.txtNebiki.Location = new System.Drawing.Point(606, 20);
			this.txtNebiki.Name = "txtNebiki";
			this.txtNebiki.orgDisableArrowKeys = false;
			this.txtNebiki.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.SetMin;
			this.txtNebiki.orgMaxValue = new decimal(new int[] { -1, -1, -1, 0 });
			this.txtNebiki.orgMinValue = new decimal(new int[] { -1, -1, -1, -2147483648 });
			this.txtNebiki.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton2 });
			this.txtNebiki.Size = new System.Drawing.Size(110, 19);
			this.txtNebiki.Spin.Wrap = false;
			this.txtNebiki.TabIndex = 13;
			this.txtNebiki.Value = new decimal(new int[] { 99999999, 0, 0, 0 });
			//
			//DropDownButton2
			//
			this.DropDownButton2.Name = "DropDownButton2";
			//
			//lblNebiki_Title
			//
			this.lblNebiki_Title.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.lblNebiki_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblNebiki_Title.ForeColor = System.Drawing.Color.Black;
			this.lblNebiki_Title.Location = new System.Drawing.Point(606, 1);
			this.lblNebiki_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
			this.lblNebiki_Title.Name = "lblNebiki_Title";
			this.lblNebiki_Title.Size = new System.Drawing.Size(110, 19);
			this.lblNebiki_Title.TabIndex = 16;
			this.lblNebiki_Title.Text = "値引き";
			this.lblNebiki_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//txtZeiSum
			//
			this.txtZeiSum.AcceptsCrLf = ((GrapeCity.Win.Editors.CrLfMode)(GrapeCity.Win.Editors.CrLfMode.Cut));
			this.txtZeiSum.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
			this.txtZeiSum.DisabledBackColor = System.Drawing.Color.FromArgb(219, 255, 150);
			this.txtZeiSum.DisabledForeColor = System.Drawing.Color.Black;
			this.txtZeiSum.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
			this.txtZeiSum.HighlightText = true;
			this.txtZeiSum.ImeMode = System.Windows.Forms.ImeMode.Disable;
			this.txtZeiSum.Location = new System.Drawing.Point(828, 20);
			this.txtZeiSum.Name = "txtZeiSum";
			this.txtZeiSum.orgDisableArrowKeys = false;
			this.txtZeiSum.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.SetMin;
			this.txtZeiSum.orgMaxValue = new decimal(new int[] { -1, -1, -1, 0 });
			this.txtZeiSum.orgMinValue = new decimal(new int[] { -1, -1, -1, -2147483648 });
			this.txtZeiSum.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] { this.DropDownButton10 });
			this.txtZeiSum.Size = new System.Drawing.Size(110, 19);
			this.txtZeiSum.Spin.Wrap = false;
			this.txtZeiSum.TabIndex = 14;
			this.txtZeiSum.Value = new decimal(new int[] { 99999999, 0, 0, 0 });
			//
			//DropDownButton10
			//
			this.DropDownButton10.Name = "DropDownButton10";
			//
			//lblGokeiKin
			//
			this.lblGokeiKin.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.lblGokeiKin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblGokeiKin.ForeColor = System.Drawing.Color.Black;
			this.lblGokeiKin.Location = new System.Drawing.Point(939, 20);
			this.lblGokeiKin.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
			this.lblGokeiKin.Name = "lblGokeiKin";
			this.lblGokeiKin.Size = new System.Drawing.Size(110, 19);
			this.lblGokeiKin.TabIndex = 15;
			this.lblGokeiKin.Text = "999,999,999";
			this.lblGokeiKin.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//lblGokeiKin_Title
			//
			this.lblGokeiKin_Title.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.lblGokeiKin_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblGokeiKin_Title.ForeColor = System.Drawing.Color.Black;
			this.lblGokeiKin_Title.Location = new System.Drawing.Point(939, 1);
			this.lblGokeiKin_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
			this.lblGokeiKin_Title.Name = "lblGokeiKin_Title";
			this.lblGokeiKin_Title.Size = new System.Drawing.Size(110, 19);
			this.lblGokeiKin_Title.TabIndex = 14;
			this.lblGokeiKin_Title.Text = "合計金額";
			this.lblGokeiKin_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblZeiSum_Title
			//
			this.lblZeiSum_Title.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.lblZeiSum_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblZeiSum_Title.ForeColor = System.Drawing.Color.Black;
			this.lblZeiSum_Title.Location = new System.Drawing.Point(828, 1);
			this.lblZeiSum_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
			this.lblZeiSum_Title.Name = "lblZeiSum_Title";
			this.lblZeiSum_Title.Size = new System.Drawing.Size(110, 19);
			this.lblZeiSum_Title.TabIndex = 12;
			this.lblZeiSum_Title.Text = "外税計";
			this.lblZeiSum_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblInpKinSum
			//
			this.lblInpKinSum.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.lblInpKinSum.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblInpKinSum.ForeColor = System.Drawing.Color.Black;
			this.lblInpKinSum.Location = new System.Drawing.Point(495, 20);
			this.lblInpKinSum.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
			this.lblInpKinSum.Name = "lblInpKinSum";
			this.lblInpKinSum.Size = new System.Drawing.Size(110, 19);
			this.lblInpKinSum.TabIndex = 11;
			this.lblInpKinSum.Text = "999,999,999";
			this.lblInpKinSum.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//lblInpKinSum_Title
			//
			this.lblInpKinSum_Title.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.lblInpKinSum_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblInpKinSum_Title.ForeColor = System.Drawing.Color.Black;
			this.lblInpKinSum_Title.Location = new System.Drawing.Point(495, 1);
			this.lblInpKinSum_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
			this.lblInpKinSum_Title.Name = "lblInpKinSum_Title";
			this.lblInpKinSum_Title.Size = new System.Drawing.Size(110, 19);
			this.lblInpKinSum_Title.TabIndex = 10;
			this.lblInpKinSum_Title.Text = "金額計";
			this.lblInpKinSum_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblArariRitu
			//
			this.lblArariRitu.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.lblArariRitu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblArariRitu.ForeColor = System.Drawing.Color.Black;
			this.lblArariRitu.Location = new System.Drawing.Point(430, 20);
			this.lblArariRitu.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
			this.lblArariRitu.Name = "lblArariRitu";
			this.lblArariRitu.Size = new System.Drawing.Size(40, 19);
			this.lblArariRitu.TabIndex = 9;
			this.lblArariRitu.Text = "999%";
			this.lblArariRitu.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//lblArariRitu_Title
			//
			this.lblArariRitu_Title.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.lblArariRitu_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblArariRitu_Title.ForeColor = System.Drawing.Color.Black;
			this.lblArariRitu_Title.Location = new System.Drawing.Point(430, 1);
			this.lblArariRitu_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
			this.lblArariRitu_Title.Name = "lblArariRitu_Title";
			this.lblArariRitu_Title.Size = new System.Drawing.Size(40, 19);
			this.lblArariRitu_Title.TabIndex = 8;
			this.lblArariRitu_Title.Text = "率";
			this.lblArariRitu_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblArariGak
			//
			this.lblArariGak.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(219)))), ((int)(((byte)(255)))), ((int)(((byte)(150)))));
			this.lblArariGak.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblArariGak.ForeColor = System.Drawing.Color.Black;
			this.lblArariGak.Location = new System.Drawing.Point(320, 20);
			this.lblArariGak.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
			this.lblArariGak.Name = "lblArariGak";
			this.lblArariGak.Size = new System.Drawing.Size(110, 19);
			this.lblArariGak.TabIndex = 7;
			this.lblArariGak.Text = "999,999,999";
			this.lblArariGak.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			//
			//lblArariGak_Title
			//
			this.lblArariGak_Title.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
			this.lblArariGak_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblArariGak_Title.ForeColor = System.Drawing.Color.Black;
			this.lblArariGak_Title.Location = new System.Drawing.Point(320, 1);
			this.lblArariGak_Title.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
			this.lblArariGak_Title.Name = "lblArariGak_Title";
			this.lblArariGak_Title.Size = new System.Drawing.Size(110, 19);
			this.lblArariGak_Title.TabIndex = 6;
			this.lblArariGak_Title.Text = "粗利";
			this.lblArariGak_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//lblMode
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
			//mnuSpd
			//
			this.mnuSpd.Font = new System.Drawing.Font("メイリオ", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.mnuSpd.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuRowIns,
            this.mnuRowUp,
            this.mnuRowDown,
            this.ToolStripSeparator1,
            this.mnuHint});
			this.mnuSpd.Name = "ContextMenuStrip1";
			this.mnuSpd.Size = new System.Drawing.Size(149, 98);
			//
			//mnuRowIns
			//
			this.mnuRowIns.Name = "mnuRowIns";
			this.mnuRowIns.Size = new System.Drawing.Size(148, 22);
			this.mnuRowIns.Text = "行の挿入";
			this.mnuRowIns.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//mnuRowUp
			//
			this.mnuRowUp.Name = "mnuRowUp";
			this.mnuRowUp.Size = new System.Drawing.Size(148, 22);
			this.mnuRowUp.Text = "行を上に移動";
			this.mnuRowUp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//mnuRowDown
			//
			this.mnuRowDown.Name = "mnuRowDown";
			this.mnuRowDown.Size = new System.Drawing.Size(148, 22);
			this.mnuRowDown.Text = "行を下に移動";
			this.mnuRowDown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//ToolStripSeparator1
			//
			this.ToolStripSeparator1.Name = "ToolStripSeparator1";
			this.ToolStripSeparator1.Size = new System.Drawing.Size(145, 6);
			//
			//mnuHint
			//
			this.mnuHint.Name = "mnuHint";
			this.mnuHint.Size = new System.Drawing.Size(148, 22);
			this.mnuHint.Text = "入力ヒント";
			this.mnuHint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.pnlSokuden.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pnlSokuden.Controls.Add(this.chkSokuden_SyuLst);
			this.pnlSokuden.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.pnlSokuden.Location = new System.Drawing.Point(0, 530);
			this.pnlSokuden.Name = "pnlSokuden";
			this.pnlSokuden.Size = new System.Drawing.Size(1284, 21);
			this.pnlSokuden.TabIndex = 3;
			//
			//chkSokuden_SyuLst
			//
			this.chkSokuden_SyuLst.AutoSize = true;
			this.chkSokuden_SyuLst.Location = new System.Drawing.Point(10, 2);
			this.chkSokuden_SyuLst.Name = "chkSokuden_SyuLst";
			this.chkSokuden_SyuLst.Size = new System.Drawing.Size(96, 17);
			this.chkSokuden_SyuLst.TabIndex = 0;
			this.chkSokuden_SyuLst.TabStop = false;
			this.chkSokuden_SyuLst.Text = "出荷指示書";
			this.chkSokuden_SyuLst.UseVisualStyleBackColor = true;
			//
			//lblDenpyoInfo
			//
			this.lblDenpyoInfo.ForeColor = System.Drawing.Color.Black;
			this.lblDenpyoInfo.Location = new System.Drawing.Point(789, 3);
			this.lblDenpyoInfo.Margin = new System.Windows.Forms.Padding(0, 1, 0, 1);
			this.lblDenpyoInfo.Name = "lblDenpyoInfo";
			this.lblDenpyoInfo.Size = new System.Drawing.Size(295, 37);
			this.lblDenpyoInfo.TabIndex = 61;
			this.lblDenpyoInfo.Text = "登録日時:9999/99/99 99:99:99\r\n入力担当者：";
			this.lblDenpyoInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//FRM_D06_001
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 13F);
			this.ClientSize = new System.Drawing.Size(1284, 593);
			this.Controls.Add(this.pnlSetumei);
			this.Controls.Add(this.pnlSokuden);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MinimumSize = new System.Drawing.Size(600, 560);
			this.Name = "FRM_D06_001";
			this.Text = "受注入力";
			this.Controls.SetChildIndex(this.pnlTitle, 0);
			this.Controls.SetChildIndex(this.pnlFoot, 0);
			this.Controls.SetChildIndex(this.pnlSokuden, 0);
			this.Controls.SetChildIndex(this.pnlSetumei, 0);
			this.Controls.SetChildIndex(this.pnl1, 0);
			this.pnlFoot.ResumeLayout(false);
			this.pnlTitle.ResumeLayout(false);
			this.pnlTitle.PerformLayout();
			this.pnl1.ResumeLayout(false);
			this.grpKey.ResumeLayout(false);
			this.pnlKey.ResumeLayout(false);
			this.pnlKey.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtTokskNm2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtTokskNm1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cboTaxProcFl)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtTokskCd)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtMitNo)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtJyuNo)).EndInit();
			this.grpHd.ResumeLayout(false);
			this.pnlHd.ResumeLayout(false);
			this.pnlHdLine_6.ResumeLayout(false);
			this.pnlHdLine_6.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtTekiNm2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtTekiNm1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtTekiCd)).EndInit();
			this.pnlHdLine_5.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.txtTokskTno)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtKenmei)).EndInit();
			this.pnlHdLine_4.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.txtFaxNo)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtTelNo)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtPostNo)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtAdr2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtAdr1)).EndInit();
			this.pnlHdLine_3.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.txtNounyuNm2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtNounyuNm1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtNounyuCd)).EndInit();
			this.pnlHdLine_2.ResumeLayout(false);
			this.pnlHdLine_2.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtGotantou)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtTanCd)).EndInit();
			this.pnlHdLine_1.ResumeLayout(false);
			this.pnlHdLine_1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtNoukiYmd)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtTikuCd)).EndInit();
			this.pnlGenkakeFl.ResumeLayout(false);
			this.pnlGenkakeFl.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtDenYmd)).EndInit();
			this.pnlSetumei.ResumeLayout(false);
			this.grpBd.ResumeLayout(false);
			this.pnlBd_Spd.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.cboEditor_Syukka)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cboEditor_TankaFl)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cboEditor_Bikou)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cboEditor_Kazei)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtEditorStr_Cd)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cboEditor_Tani)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cboEditor_Hinsyu)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cboEditor_Denku)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtEditorYmd)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtEditorNum)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtEditorStr_Nm)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.spd1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.spd1_Main)).EndInit();
			this.pnlBd_Total.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.txtNebiki)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtZeiSum)).EndInit();
			this.mnuSpd.ResumeLayout(false);
			this.pnlSokuden.ResumeLayout(false);
			this.pnlSokuden.PerformLayout();
			this.ResumeLayout(false);
			
		}
		
	}
	
}

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    public partial class FRM_C15_001 : FRM_COM01_001
    {

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            GrapeCity.Win.Editors.ListItem listItem1 = new GrapeCity.Win.Editors.ListItem();
            GrapeCity.Win.Editors.SubItem subItem1 = new GrapeCity.Win.Editors.SubItem();
            GrapeCity.Win.Editors.ListItem listItem2 = new GrapeCity.Win.Editors.ListItem();
            GrapeCity.Win.Editors.SubItem subItem2 = new GrapeCity.Win.Editors.SubItem();
            GrapeCity.Win.Editors.ListItem listItem3 = new GrapeCity.Win.Editors.ListItem();
            GrapeCity.Win.Editors.SubItem subItem3 = new GrapeCity.Win.Editors.SubItem();
            GrapeCity.Win.Editors.ListItem listItem4 = new GrapeCity.Win.Editors.ListItem();
            GrapeCity.Win.Editors.SubItem subItem4 = new GrapeCity.Win.Editors.SubItem();
            GrapeCity.Win.Editors.ListItem listItem5 = new GrapeCity.Win.Editors.ListItem();
            GrapeCity.Win.Editors.SubItem subItem5 = new GrapeCity.Win.Editors.SubItem();
            GrapeCity.Win.Editors.ListItem listItem6 = new GrapeCity.Win.Editors.ListItem();
            GrapeCity.Win.Editors.SubItem subItem6 = new GrapeCity.Win.Editors.SubItem();
            GrapeCity.Win.Editors.ListItem listItem7 = new GrapeCity.Win.Editors.ListItem();
            GrapeCity.Win.Editors.SubItem subItem7 = new GrapeCity.Win.Editors.SubItem();
            GrapeCity.Win.Editors.ListItem listItem8 = new GrapeCity.Win.Editors.ListItem();
            GrapeCity.Win.Editors.SubItem subItem8 = new GrapeCity.Win.Editors.SubItem();
            GrapeCity.Win.Editors.ListItem listItem9 = new GrapeCity.Win.Editors.ListItem();
            GrapeCity.Win.Editors.SubItem subItem9 = new GrapeCity.Win.Editors.SubItem();
            GrapeCity.Win.Editors.ListItem listItem10 = new GrapeCity.Win.Editors.ListItem();
            GrapeCity.Win.Editors.SubItem subItem10 = new GrapeCity.Win.Editors.SubItem();
            this.bgWorkerHyoji = new System.ComponentModel.BackgroundWorker();
            this.Ani_ProgressRev1 = new MiteRio.Ani_ProgressRev();
            this.bgWorkerKousin = new System.ComponentModel.BackgroundWorker();
            this.pnlSentaku = new System.Windows.Forms.Panel();
            this.RadioButton3 = new System.Windows.Forms.RadioButton();
            this.RadioButton2 = new System.Windows.Forms.RadioButton();
            this.FpSpread1 = new FarPoint.Win.Spread.FpSpread();
            this.SheetView1 = new FarPoint.Win.Spread.SheetView();
            this.RadioButton1 = new System.Windows.Forms.RadioButton();
            this.txtDummy = new Ctl_GcColorText(this.components);
            this.spdMain = new FarPoint.Win.Spread.FpSpread();
            this.spdMain_Sheet1 = new FarPoint.Win.Spread.SheetView();
            this.txtItiranDate = new Ctl_GcColorDate(this.components);
            this.cboItiranCombo = new Ctl_GcColorCombo(this.components);
            this.txtItiranStr = new Ctl_GcColorText(this.components);
            this.txtItiranNum = new Ctl_GcColorNum(this.components);
            this.pnlDefault = new System.Windows.Forms.Panel();
            this.txtItiranPass = new Ctl_GcColorText(this.components);
            this.txtItiranMstCd = new Ctl_GcCdBox(this.components);
            this.pnlKaikei = new System.Windows.Forms.Panel();
            this.grpBugyo = new System.Windows.Forms.GroupBox();
            this.pnlBugyo21 = new System.Windows.Forms.Panel();
            this.lblTitleBUGYO_21_WAREKI_HOSEI = new System.Windows.Forms.Label();
            this.lblBUGYO_21_WAREKI_HOSEI = new System.Windows.Forms.Label();
            this.txtBUGYO_21_WAREKI_HOSEI = new Ctl_GcColorNum(this.components);
            this.SpinButton1 = new GrapeCity.Win.Editors.SpinButton();
            this.pnlBugyoI = new System.Windows.Forms.Panel();
            this.lblTitleBUGYO_I_KETA_KMK_CD = new System.Windows.Forms.Label();
            this.txtBUGYO_I_KETA_DENNO = new Ctl_GcColorNum(this.components);
            this.SpinButton6 = new GrapeCity.Win.Editors.SpinButton();
            this.lblBUGYO_I_KETA_DENNO = new System.Windows.Forms.Label();
            this.lblBUGYO_I_KETA_KMK_CD = new System.Windows.Forms.Label();
            this.lblTitleBUGYO_I_KETA_DENNO = new System.Windows.Forms.Label();
            this.txtBUGYO_I_KETA_KMK_CD = new Ctl_GcColorNum(this.components);
            this.SpinButton2 = new GrapeCity.Win.Editors.SpinButton();
            this.txtBUGYO_I_KETA_TORSK_CD = new Ctl_GcColorNum(this.components);
            this.SpinButton5 = new GrapeCity.Win.Editors.SpinButton();
            this.lblTitleBUGYO_I_KETA_HJO_CD = new System.Windows.Forms.Label();
            this.lblBUGYO_I_KETA_TORSK_CD = new System.Windows.Forms.Label();
            this.lblBUGYO_I_KETA_HJO_CD = new System.Windows.Forms.Label();
            this.lblTitleBUGYO_I_KETA_TORSK_CD = new System.Windows.Forms.Label();
            this.txtBUGYO_I_KETA_HJO_CD = new Ctl_GcColorNum(this.components);
            this.SpinButton3 = new GrapeCity.Win.Editors.SpinButton();
            this.txtBUGYO_I_KETA_BMN_CD = new Ctl_GcColorNum(this.components);
            this.SpinButton4 = new GrapeCity.Win.Editors.SpinButton();
            this.lblTitleBUGYO_I_KETA_BMN_CD = new System.Windows.Forms.Label();
            this.lblBUGYO_I_KETA_BMN_CD = new System.Windows.Forms.Label();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.lblTitleKAIKEI_SOFT = new System.Windows.Forms.Label();
            this.cboKAIKEI_SOFT = new Ctl_GcColorCombo(this.components);
            this.lblTitleTENKIKYOKA_KBN = new System.Windows.Forms.Label();
            this.lblKAIKEI_SOFT = new System.Windows.Forms.Label();
            this.lblTitleAKAKUROTENKI_KBN = new System.Windows.Forms.Label();
            this.lblSIWAKE_BMN = new System.Windows.Forms.Label();
            this.cboTENKIKYOKA_KBN = new Ctl_GcColorCombo(this.components);
            this.lblAKAKUROTENKI_KBN = new System.Windows.Forms.Label();
            this.lblTitleSIWAKE_BMN = new System.Windows.Forms.Label();
            this.lblTENKIKYOKA_KBN = new System.Windows.Forms.Label();
            this.cboAKAKUROTENKI_KBN = new Ctl_GcColorCombo(this.components);
            this.cboSIWAKE_BMN = new Ctl_GcColorCombo(this.components);
            this.pnlHyoji = new System.Windows.Forms.Panel();
            this.lblFAQ_Url = new System.Windows.Forms.LinkLabel();
            this.txtFAQ_UserId = new Ctl_GcColorText(this.components);
            this.txtFAQ_VerNo = new Ctl_GcColorText(this.components);
            this.Label3 = new System.Windows.Forms.Label();
            this.lblTitleFAQ_UserId = new System.Windows.Forms.Label();
            this.Label4 = new System.Windows.Forms.Label();
            this.lblTitleFAQ_VerNo = new System.Windows.Forms.Label();
            this.cboFB_HIKI_NYUKIN_OPTION = new Ctl_GcColorCombo(this.components);
            this.cboMIHARAI_OPTION = new Ctl_GcColorCombo(this.components);
            this.lblFB_HIKI_NYUKIN_OPTION = new System.Windows.Forms.Label();
            this.lblMIHARAI_OPTION = new System.Windows.Forms.Label();
            this.lblTitleFB_HIKI_NYUKIN_OPTION = new System.Windows.Forms.Label();
            this.lblTitleMIHARAI_OPTION = new System.Windows.Forms.Label();
            this.spdHyoji = new FarPoint.Win.Spread.FpSpread();
            this.spdHyoji_Sheet1 = new FarPoint.Win.Spread.SheetView();
            this.bgWorkerBugyo = new System.ComponentModel.BackgroundWorker();
            this.bgWorkerYayoi = new System.ComponentModel.BackgroundWorker();
            this.GcShortcut1 = new GrapeCity.Win.Editors.GcShortcut(this.components);
            this.pnlSetumei = new System.Windows.Forms.Panel();
            this.lblSetumei = new System.Windows.Forms.Label();
            this.bgWorkerDaijin = new System.ComponentModel.BackgroundWorker();
            this.pnlFoot.SuspendLayout();
            this.pnlTitle.SuspendLayout();
            this.pnl1.SuspendLayout();
            this.pnlSentaku.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FpSpread1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SheetView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDummy)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.spdMain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.spdMain_Sheet1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtItiranDate)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboItiranCombo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtItiranStr)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtItiranNum)).BeginInit();
            this.pnlDefault.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtItiranPass)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtItiranMstCd)).BeginInit();
            this.pnlKaikei.SuspendLayout();
            this.grpBugyo.SuspendLayout();
            this.pnlBugyo21.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_21_WAREKI_HOSEI)).BeginInit();
            this.pnlBugyoI.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_DENNO)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_KMK_CD)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_TORSK_CD)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_HJO_CD)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_BMN_CD)).BeginInit();
            this.Panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cboKAIKEI_SOFT)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboTENKIKYOKA_KBN)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboAKAKUROTENKI_KBN)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboSIWAKE_BMN)).BeginInit();
            this.pnlHyoji.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtFAQ_UserId)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFAQ_VerNo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboFB_HIKI_NYUKIN_OPTION)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboMIHARAI_OPTION)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.spdHyoji)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.spdHyoji_Sheet1)).BeginInit();
            this.pnlSetumei.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnF5
            // 
            this.btnF5.TabIndex = 8;
            this.btnF5.Text = "更新";
            // 
            // btnF6
            // 
            this.btnF6.TabIndex = 9;
            // 
            // btnF12
            // 
            this.btnF12.TabIndex = 15;
            // 
            // btnF7
            // 
            this.btnF7.TabIndex = 10;
            this.btnF7.Text = "";
            // 
            // btnF11
            // 
            this.btnF11.TabIndex = 14;
            this.btnF11.Text = "";
            // 
            // btnF8
            // 
            this.btnF8.TabIndex = 11;
            this.btnF8.Text = "";
            // 
            // btnF10
            // 
            this.btnF10.TabIndex = 13;
            this.btnF10.Text = "";
            // 
            // btnF9
            // 
            this.btnF9.TabIndex = 12;
            this.btnF9.Text = "";
            // 
            // pnlTitle
            // 
            this.pnlTitle.Controls.Add(this.Ani_ProgressRev1);
            this.pnlTitle.Controls.SetChildIndex(this.Ani_ProgressRev1, 0);
            this.pnlTitle.Controls.SetChildIndex(this.lblFrmTitle, 0);
            this.lblFrmTitle.Text = "運用設定";
            // 
            // pnl1
            // 
            this.pnl1.Controls.Add(this.pnlHyoji);
            this.pnl1.Controls.Add(this.pnlDefault);
            this.pnl1.Controls.Add(this.pnlKaikei);
            this.pnl1.Controls.Add(this.pnlSetumei);
            this.pnl1.Controls.Add(this.pnlSentaku);
            this.pnl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnl1.Location = new System.Drawing.Point(0, 34);
            this.pnl1.Size = new System.Drawing.Size(792, 490);
            // 
            // Ani_ProgressRev1
            // 
            this.Ani_ProgressRev1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.Ani_ProgressRev1.BackColor = System.Drawing.Color.Transparent;
            this.Ani_ProgressRev1.Font = new System.Drawing.Font("ＭＳ ゴシック", 9.0f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.Ani_ProgressRev1.Location = new System.Drawing.Point(680, 12);
            this.Ani_ProgressRev1.Name = "Ani_ProgressRev1";
            this.Ani_ProgressRev1.Size = new System.Drawing.Size(100, 15);
            this.Ani_ProgressRev1.StepInterval = 100;
            this.Ani_ProgressRev1.TabIndex = 9;
            this.Ani_ProgressRev1.TopDotColor = System.Drawing.Color.OrangeRed;
            this.Ani_ProgressRev1.Visible = false;
            // 
            // pnlSentaku
            // 
            this.pnlSentaku.Controls.Add(this.RadioButton3);
            this.pnlSentaku.Controls.Add(this.RadioButton2);
            this.pnlSentaku.Controls.Add(this.FpSpread1);
            this.pnlSentaku.Controls.Add(this.RadioButton1);
            this.pnlSentaku.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlSentaku.Location = new System.Drawing.Point(0, 0);
            this.pnlSentaku.Name = "pnlSentaku";
            this.pnlSentaku.Size = new System.Drawing.Size(788, 41);
            this.pnlSentaku.TabIndex = 2;
            // 
            // RadioButton3
            // 
            this.RadioButton3.Appearance = System.Windows.Forms.Appearance.Button;
            this.RadioButton3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(51)))), ((int)(((byte)(153)))), ((int)(((byte)(153)))));
            this.RadioButton3.ForeColor = System.Drawing.Color.White;
            this.RadioButton3.Location = new System.Drawing.Point(313, 6);
            this.RadioButton3.Name = "RadioButton3";
            this.RadioButton3.Size = new System.Drawing.Size(117, 30);
            this.RadioButton3.TabIndex = 18;
            this.RadioButton3.TabStop = true;
            this.RadioButton3.Text = "オプション";
            this.RadioButton3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.RadioButton3.UseVisualStyleBackColor = false;
            this.RadioButton3.Visible = false;
            // 
            // RadioButton2
            // 
            this.RadioButton2.Appearance = System.Windows.Forms.Appearance.Button;
            this.RadioButton2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(51)))), ((int)(((byte)(153)))), ((int)(((byte)(153)))));
            this.RadioButton2.ForeColor = System.Drawing.Color.White;
            this.RadioButton2.Location = new System.Drawing.Point(189, 6);
            this.RadioButton2.Name = "RadioButton2";
            this.RadioButton2.Size = new System.Drawing.Size(117, 30);
            this.RadioButton2.TabIndex = 18;
            this.RadioButton2.TabStop = true;
            this.RadioButton2.Text = "会計連動";
            this.RadioButton2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.RadioButton2.UseVisualStyleBackColor = false;
            // 
            // FpSpread1
            // 
            this.FpSpread1.AccessibleDescription = "spdMain, Sheet1, Row 0, Column 0, ";
            this.FpSpread1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(240)))), ((int)(((byte)(245)))), ((int)(((byte)(240)))));
            this.FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.FpSpread1.Location = new System.Drawing.Point(164, 202);
            this.FpSpread1.Name = "FpSpread1";
            this.FpSpread1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.FpSpread1.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] {
            this.SheetView1});
            this.FpSpread1.Size = new System.Drawing.Size(737, 344);
            this.FpSpread1.TabIndex = 6;
            this.FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.FpSpread1.SetViewportLeftColumn(0, 0, 1);
            this.FpSpread1.SetViewportTopRow(0, 0, 31);
            // 
            // SheetView1
            // 
            this.SheetView1.Reset();
            this.SheetView1.SheetName = "Sheet1";
            // Formulas and custom names must be loaded with R1C1 reference style
            this.SheetView1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1;
            this.SheetView1.RowCount = 65;
            this.SheetView1.ActiveSkin = new FarPoint.Win.Spread.SheetSkin("FKCommonSkin", System.Drawing.SystemColors.AppWorkspace, System.Drawing.Color.White, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(153)))), ((int)(((byte)(153))))), FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187))))), System.Drawing.Color.Empty, System.Drawing.Color.Black, System.Drawing.Color.Empty, System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(51)))), ((int)(((byte)(51))))), System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, false, false, false, false, false, true, false, true, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault");
            this.SheetView1.Cells.Get(0, 0).Value = "KAISI_YMD";
            this.SheetView1.Cells.Get(1, 0).Value = "KESSAN_MD";
            this.SheetView1.Cells.Get(2, 0).Value = "INP_KNS_YMD";
            this.SheetView1.Cells.Get(3, 0).Value = "INP_LIM_YMD";
            this.SheetView1.Cells.Get(4, 0).Value = "ZEI_SANSYUTU";
            this.SheetView1.Cells.Get(5, 0).Value = "ZEI_KEISAN";
            this.SheetView1.Cells.Get(6, 0).Value = "ZEI_CD";
            this.SheetView1.Cells.Get(7, 0).Value = "TAX_LAST_LINE_NO";
            this.SheetView1.Cells.Get(8, 0).Value = "KAZEI_URI_CD";
            this.SheetView1.Cells.Get(9, 0).Value = "KAZEI_SIR_CD";
            this.SheetView1.Cells.Get(10, 0).Value = "HIKAZEI_URI_CD";
            this.SheetView1.Cells.Get(11, 0).Value = "HIKAZEI_SIR_CD";
            this.SheetView1.Cells.Get(12, 0).Value = "INP_TAN_KBN";
            this.SheetView1.Cells.Get(13, 0).Value = "YUKOUZAIKO_KBN";
            this.SheetView1.Cells.Get(14, 0).Value = "TOKHIN_TANKA_KBN";
            this.SheetView1.Cells.Get(15, 0).Value = "SIRHIN_TANKA_KBN";
            this.SheetView1.Cells.Get(16, 0).Value = "USE_SOUKO";
            this.SheetView1.Cells.Get(17, 0).Value = "USE_IRISU_CASE";
            this.SheetView1.Cells.Get(18, 0).Value = "USE_KENMEI";
            this.SheetView1.Cells.Get(19, 0).Value = "RIREKI_KBN";
            this.SheetView1.Cells.Get(20, 0).Value = "TANA_SUR_KBN";
            this.SheetView1.Cells.Get(21, 0).Value = "TANA_HOU";
            this.SheetView1.Cells.Get(22, 0).Value = "GENKA_HOU";
            this.SheetView1.Cells.Get(23, 0).Value = "ZAIKO_KJN";
            this.SheetView1.Cells.Get(24, 0).Value = "SEIQKYOKA_KBN";
            this.SheetView1.Cells.Get(25, 0).Value = "SIHAKYOKA_KBN";
            this.SheetView1.Cells.Get(26, 0).Value = "TANAKYOKA_KBN";
            this.SheetView1.Cells.Get(27, 0).Value = "ZANDAKA_DISP_KBN";
            this.SheetView1.Cells.Get(28, 0).Value = "KNSK_INIT_JIGYOU";
            this.SheetView1.Cells.Get(29, 0).Value = "KNSK_INIT_URI_NOUNYU";
            this.SheetView1.Cells.Get(30, 0).Value = "KNSK_INIT_URI_HIN";
            this.SheetView1.Cells.Get(31, 0).Value = "KNSK_INIT_SIR_CHOKUSO";
            this.SheetView1.Cells.Get(32, 0).Value = "KNSK_INIT_SIR_HIN";
            this.SheetView1.Cells.Get(33, 0).Value = "DLT_LOG_YMD";
            this.SheetView1.Cells.Get(34, 0).Value = "DLT_SETL_YMD";
            this.SheetView1.Cells.Get(35, 0).Value = "SEIQ_SIM_YMD";
            this.SheetView1.Cells.Get(36, 0).Value = "SHA_SIM_YMD";
            this.SheetView1.Cells.Get(37, 0).Value = "TANKA_SYOSU_DISP";
            this.SheetView1.Cells.Get(38, 0).Value = "SUR_SYOSU_DISP";
            this.SheetView1.Cells.Get(39, 0).Value = "JUR_SYOSU_DISP";
            this.SheetView1.Cells.Get(40, 0).Value = "NAGASA_SYOSU_DISP";
            this.SheetView1.Cells.Get(41, 0).Value = "TANKA_SYOSU_CALC";
            this.SheetView1.Cells.Get(42, 0).Value = "SUR_SYOSU_CALC";
            this.SheetView1.Cells.Get(43, 0).Value = "JUR_SYOSU_CALC";
            this.SheetView1.Cells.Get(44, 0).Value = "NAGASA_SYOSU_CALC";
            this.SheetView1.Cells.Get(45, 0).Value = "JUR_YUKO_CALC";
            this.SheetView1.Cells.Get(46, 0).Value = "HINMST_TANKA_SYOSU_DISP";
            this.SheetView1.Cells.Get(47, 0).Value = "HINMST_SUR_SYOSU_DISP";
            this.SheetView1.Cells.Get(48, 0).Value = "HINMST_JUR_SYOSU_DISP";
            this.SheetView1.Cells.Get(49, 0).Value = "HINMST_NAGASA_SYOSU_DISP";
            this.SheetView1.Cells.Get(50, 0).Value = "TOKSK_KBN1";
            this.SheetView1.Cells.Get(51, 0).Value = "TOKSK_KBN2";
            this.SheetView1.Cells.Get(52, 0).Value = "TOKSK_KBN3";
            this.SheetView1.Cells.Get(53, 0).Value = "TOKSK_KBN4";
            this.SheetView1.Cells.Get(54, 0).Value = "TOKSK_KBN5";
            this.SheetView1.Cells.Get(55, 0).Value = "SIRSK_KBN1";
            this.SheetView1.Cells.Get(56, 0).Value = "SIRSK_KBN2";
            this.SheetView1.Cells.Get(57, 0).Value = "SIRSK_KBN3";
            this.SheetView1.Cells.Get(58, 0).Value = "SIRSK_KBN4";
            this.SheetView1.Cells.Get(59, 0).Value = "SIRSK_KBN5";
            this.SheetView1.Cells.Get(60, 0).Value = "HIN_KBN1";
            this.SheetView1.Cells.Get(61, 0).Value = "HIN_KBN2";
            this.SheetView1.Cells.Get(62, 0).Value = "HIN_KBN3";
            this.SheetView1.Cells.Get(63, 0).Value = "HIN_KBN4";
            this.SheetView1.Cells.Get(64, 0).Value = "HIN_KBN5";
            this.SheetView1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.SheetView1.ColumnFooter.DefaultStyle.BackColor = System.Drawing.Color.Empty;
            this.SheetView1.ColumnFooter.DefaultStyle.ForeColor = System.Drawing.Color.Empty;
            this.SheetView1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault";
            this.SheetView1.ColumnFooter.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.SheetView1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.SheetView1.ColumnFooterSheetCornerStyle.BackColor = System.Drawing.Color.Empty;
            this.SheetView1.ColumnFooterSheetCornerStyle.ForeColor = System.Drawing.Color.Empty;
            this.SheetView1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault";
            this.SheetView1.ColumnFooterSheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.SheetView1.ColumnHeader.Cells.Get(0, 0).Value = "運用設定キー";
            this.SheetView1.ColumnHeader.Cells.Get(0, 1).Value = "項目名";
            this.SheetView1.ColumnHeader.Cells.Get(0, 2).Value = "設定値（非表示）";
            this.SheetView1.ColumnHeader.Cells.Get(0, 3).Value = "設定値";
            this.SheetView1.ColumnHeader.Cells.Get(0, 4).Value = "変更後の設定値（非表示）";
            this.SheetView1.ColumnHeader.Cells.Get(0, 5).Value = "説明";
            this.SheetView1.ColumnHeader.Cells.Get(0, 6).Value = "変更可否";
            this.SheetView1.ColumnHeader.Cells.Get(0, 7).Value = "設定画面表示可否";
            this.SheetView1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.SheetView1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.SheetView1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault";
            this.SheetView1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.ColumnHeader.Rows.Get(0).Height = 19.0f;
            this.SheetView1.Columns.Get(0).Label = "運用設定キー";
            this.SheetView1.Columns.Get(0).Width = 214.0f;
            this.SheetView1.Columns.Get(1).Label = "項目名";
            this.SheetView1.Columns.Get(1).Width = 232.0f;
            this.SheetView1.Columns.Get(3).Label = "設定値";
            this.SheetView1.Columns.Get(3).Width = 175.0f;
            this.SheetView1.Columns.Get(5).Label = "説明";
            this.SheetView1.Columns.Get(5).Width = 643.0f;
            this.SheetView1.DefaultStyle.BackColor = System.Drawing.Color.White;
            this.SheetView1.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.SheetView1.DefaultStyle.Parent = "DataAreaDefault";
            this.SheetView1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.Empty;
            this.SheetView1.FilterBar.DefaultStyle.ForeColor = System.Drawing.Color.Empty;
            this.SheetView1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced";
            this.SheetView1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.SheetView1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.Empty;
            this.SheetView1.FilterBarHeaderStyle.ForeColor = System.Drawing.Color.Empty;
            this.SheetView1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced";
            this.SheetView1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.SheetView1.RowHeader.Columns.Default.Resizable = false;
            this.SheetView1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.SheetView1.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.SheetView1.RowHeader.DefaultStyle.Parent = "HeaderDefault";
            this.SheetView1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.SheetCornerStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.SheetView1.SheetCornerStyle.ForeColor = System.Drawing.Color.Black;
            this.SheetView1.SheetCornerStyle.Parent = "HeaderDefault";
            this.SheetView1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.SheetView1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1;
            // 
            // RadioButton1
            // 
            this.RadioButton1.Appearance = System.Windows.Forms.Appearance.Button;
            this.RadioButton1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(51)))), ((int)(((byte)(153)))), ((int)(((byte)(153)))));
            this.RadioButton1.ForeColor = System.Drawing.Color.White;
            this.RadioButton1.Location = new System.Drawing.Point(15, 6);
            this.RadioButton1.Name = "RadioButton1";
            this.RadioButton1.Size = new System.Drawing.Size(168, 30);
            this.RadioButton1.TabIndex = 18;
            this.RadioButton1.TabStop = true;
            this.RadioButton1.Text = "導入設定・規定値設定";
            this.RadioButton1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.RadioButton1.UseVisualStyleBackColor = false;
            // 
            // txtDummy
            // 
            this.txtDummy.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtDummy.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Disable;
            this.txtDummy.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtDummy.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtDummy.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtDummy.HighlightText = true;
            this.txtDummy.Location = new System.Drawing.Point(414, 4);
            this.txtDummy.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtDummy.Name = "txtDummy";
            this.txtDummy.Size = new System.Drawing.Size(120, 20);
            this.txtDummy.TabIndex = 3;
            this.txtDummy.Text = "ダミー";
            this.txtDummy.Visible = false;
            // 
            // spdMain
            // 
            this.spdMain.AccessibleDescription = "spdMain, Sheet1, Row 0, Column 0";
            this.spdMain.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(240)))), ((int)(((byte)(245)))), ((int)(((byte)(240)))));
            this.spdMain.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.spdMain.Location = new System.Drawing.Point(3, 114);
            this.spdMain.Name = "spdMain";
            this.spdMain.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.spdMain.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] {
            this.spdMain_Sheet1});
            this.spdMain.Size = new System.Drawing.Size(737, 344);
            this.spdMain.TabIndex = 6;
            this.spdMain.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never;
            // 
            // spdMain_Sheet1
            // 
            this.spdMain_Sheet1.Reset();
            this.spdMain_Sheet1.SheetName = "Sheet1";
            // Formulas and custom names must be loaded with R1C1 reference style
            this.spdMain_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1;
            this.spdMain_Sheet1.RowCount = 81;
            this.spdMain_Sheet1.ActiveSkin = new FarPoint.Win.Spread.SheetSkin("FKCommonSkin", System.Drawing.SystemColors.AppWorkspace, System.Drawing.Color.White, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(153)))), ((int)(((byte)(153))))), FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187))))), System.Drawing.Color.Empty, System.Drawing.Color.Black, System.Drawing.Color.Empty, System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(51)))), ((int)(((byte)(51))))), System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, false, false, false, false, false, true, false, true, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault");
            this.spdMain_Sheet1.Cells.Get(0, 0).Value = "KAISI_YMD";
            this.spdMain_Sheet1.Cells.Get(1, 0).Value = "KESSAN_MD";
            this.spdMain_Sheet1.Cells.Get(2, 0).Value = "INP_MIN_YMD";
            this.spdMain_Sheet1.Cells.Get(3, 0).Value = "INP_MAX_YMD";
            this.spdMain_Sheet1.Cells.Get(4, 0).Value = "INP_MIN_YMD_JYUHTU";
            this.spdMain_Sheet1.Cells.Get(5, 0).Value = "INP_MAX_YMD_JYUHTU";
            this.spdMain_Sheet1.Cells.Get(6, 0).Value = "ZEI_SANSYUTU";
            this.spdMain_Sheet1.Cells.Get(7, 0).Value = "ZEI_KEISAN";
            this.spdMain_Sheet1.Cells.Get(8, 0).Value = "TAX_LAST_LINE_NO";
            this.spdMain_Sheet1.Cells.Get(9, 0).Value = "KAZEI_URI_CD";
            this.spdMain_Sheet1.Cells.Get(10, 0).Value = "KAZEI_SIR_CD";
            this.spdMain_Sheet1.Cells.Get(11, 0).Value = "HIKZI_URI_CD";
            this.spdMain_Sheet1.Cells.Get(12, 0).Value = "HIKZI_SIR_CD";
            this.spdMain_Sheet1.Cells.Get(13, 0).Value = "INP_TAN_KBN";
            this.spdMain_Sheet1.Cells.Get(14, 0).Value = "MST_SEARCH_TOP";
            this.spdMain_Sheet1.Cells.Get(15, 0).Value = "DEN_SEARCH_TOP";
            this.spdMain_Sheet1.Cells.Get(16, 0).Value = "YUKOUZAIKO_KBN";
            this.spdMain_Sheet1.Cells.Get(17, 0).Value = "TOKHIN_TANKA_KBN";
            this.spdMain_Sheet1.Cells.Get(18, 0).Value = "SIRHIN_TANKA_KBN";
            this.spdMain_Sheet1.Cells.Get(19, 0).Value = "USE_SOUKO";
            this.spdMain_Sheet1.Cells.Get(20, 0).Value = "USE_IRISU_CASE";
            this.spdMain_Sheet1.Cells.Get(21, 0).Value = "USE_KENMEI";
            this.spdMain_Sheet1.Cells.Get(22, 0).Value = "CHECK_GENKAWARE";
            this.spdMain_Sheet1.Cells.Get(23, 0).Value = "CHECK_ZAIKO";
            this.spdMain_Sheet1.Cells.Get(24, 0).Value = "CHECK_YOSINGAKU";
            this.spdMain_Sheet1.Cells.Get(25, 0).Value = "JYU_YOSHIN_CHECK";
            this.spdMain_Sheet1.Cells.Get(26, 0).Value = "USE_RELAY_SOUKO_HENKO";
            this.spdMain_Sheet1.Cells.Get(27, 0).Value = "USE_NYUKN_KESI";
            this.spdMain_Sheet1.Cells.Get(28, 0).Value = "USE_SHA_KESI";
            this.spdMain_Sheet1.Cells.Get(29, 0).Value = "JYU_PRIORITY_YUKOZAIKO";
            this.spdMain_Sheet1.Cells.Get(30, 0).Value = "URI_PRIORITY_YUKOZAIKO";
            this.spdMain_Sheet1.Cells.Get(31, 0).Value = "TANA_SUR_KBN";
            this.spdMain_Sheet1.Cells.Get(32, 0).Value = "TANA_HOU";
            this.spdMain_Sheet1.Cells.Get(33, 0).Value = "CALC_LAST_SIR_TNK";
            this.spdMain_Sheet1.Cells.Get(34, 0).Value = "GENKA_HOU";
            this.spdMain_Sheet1.Cells.Get(35, 0).Value = "ZAIKO_KJN";
            this.spdMain_Sheet1.Cells.Get(36, 0).Value = "SIHAKYOKA_KBN";
            this.spdMain_Sheet1.Cells.Get(37, 0).Value = "KNSK_INIT_JIGYOU";
            this.spdMain_Sheet1.Cells.Get(38, 0).Value = "KNSK_INIT_URI_NOUNYU";
            this.spdMain_Sheet1.Cells.Get(39, 0).Value = "KNSK_INIT_URI_HIN";
            this.spdMain_Sheet1.Cells.Get(40, 0).Value = "KNSK_INIT_SIR_CHOKUSO";
            this.spdMain_Sheet1.Cells.Get(41, 0).Value = "KNSK_INIT_SIR_HIN";
            this.spdMain_Sheet1.Cells.Get(42, 0).Value = "DENPYO_KENSAKU_INIT_ON";
            this.spdMain_Sheet1.Cells.Get(43, 0).Value = "PRD_KAISO_COUNT";
            this.spdMain_Sheet1.Cells.Get(44, 0).Value = "FB_NYUKIN_FORMAT";
            this.spdMain_Sheet1.Cells.Get(45, 0).Value = "FB_NYUKIN_SEARCH_SEQSK";
            this.spdMain_Sheet1.Cells.Get(46, 0).Value = "FB_NYUKIN_TESURYO_AUTO";
            this.spdMain_Sheet1.Cells.Get(47, 0).Value = "FB_NYUKIN_TESURYO_MIN";
            this.spdMain_Sheet1.Cells.Get(48, 0).Value = "FB_NYUKIN_TESURYO_MAX";
            this.spdMain_Sheet1.Cells.Get(49, 0).Value = "TANKA_SYOSU_DISP";
            this.spdMain_Sheet1.Cells.Get(50, 0).Value = "SUR_SYOSU_DISP";
            this.spdMain_Sheet1.Cells.Get(51, 0).Value = "JUR_SYOSU_DISP";
            this.spdMain_Sheet1.Cells.Get(52, 0).Value = "KIKAKU_TITLE";
            this.spdMain_Sheet1.Cells.Get(53, 0).Value = "MAIL_PASSWORD";
            this.spdMain_Sheet1.Cells.Get(54, 0).Value = "PORT";
            this.spdMain_Sheet1.Cells.Get(55, 0).Value = "SMTP_SERVER";
            this.spdMain_Sheet1.Cells.Get(56, 0).Value = "USERNM";
            this.spdMain_Sheet1.Cells.Get(57, 0).Value = "MAILADD";
            this.spdMain_Sheet1.Cells.Get(58, 0).Value = "SUBJECT";
            this.spdMain_Sheet1.Cells.Get(59, 0).Value = "NISSU_LOT_DISP";
            this.spdMain_Sheet1.Cells.Get(60, 0).Value = "TOKSK_KBN1";
            this.spdMain_Sheet1.Cells.Get(61, 0).Value = "TOKSK_KBN2";
            this.spdMain_Sheet1.Cells.Get(62, 0).Value = "TOKSK_KBN3";
            this.spdMain_Sheet1.Cells.Get(63, 0).Value = "TOKSK_KBN4";
            this.spdMain_Sheet1.Cells.Get(64, 0).Value = "TOKSK_KBN5";
            this.spdMain_Sheet1.Cells.Get(65, 0).Value = "SIRSK_KBN1";
            this.spdMain_Sheet1.Cells.Get(66, 0).Value = "SIRSK_KBN2";
            this.spdMain_Sheet1.Cells.Get(67, 0).Value = "SIRSK_KBN3";
            this.spdMain_Sheet1.Cells.Get(68, 0).Value = "SIRSK_KBN4";
            this.spdMain_Sheet1.Cells.Get(69, 0).Value = "SIRSK_KBN5";
            this.spdMain_Sheet1.Cells.Get(70, 0).Value = "HIN_KBN1";
            this.spdMain_Sheet1.Cells.Get(71, 0).Value = "HIN_KBN2";
            this.spdMain_Sheet1.Cells.Get(72, 0).Value = "HIN_KBN3";
            this.spdMain_Sheet1.Cells.Get(73, 0).Value = "HIN_KBN4";
            this.spdMain_Sheet1.Cells.Get(74, 0).Value = "HIN_KBN5";
            this.spdMain_Sheet1.Cells.Get(75, 0).Value = "HIN_BNR1";
            this.spdMain_Sheet1.Cells.Get(76, 0).Value = "HIN_BNR2";
            this.spdMain_Sheet1.Cells.Get(77, 0).Value = "HIN_BNR3";
            this.spdMain_Sheet1.Cells.Get(78, 0).Value = "HIN_BNR4";
            this.spdMain_Sheet1.Cells.Get(79, 0).Value = "HIN_BNR5";
            this.spdMain_Sheet1.Cells.Get(80, 0).Value = "HIN_BNR6";
            this.spdMain_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.ColumnFooter.DefaultStyle.BackColor = System.Drawing.Color.Empty;
            this.spdMain_Sheet1.ColumnFooter.DefaultStyle.ForeColor = System.Drawing.Color.Empty;
            this.spdMain_Sheet1.ColumnFooter.DefaultStyle.Locked = false;
            this.spdMain_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault";
            this.spdMain_Sheet1.ColumnFooter.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.ColumnFooterSheetCornerStyle.BackColor = System.Drawing.Color.Empty;
            this.spdMain_Sheet1.ColumnFooterSheetCornerStyle.ForeColor = System.Drawing.Color.Empty;
            this.spdMain_Sheet1.ColumnFooterSheetCornerStyle.Locked = false;
            this.spdMain_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault";
            this.spdMain_Sheet1.ColumnFooterSheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "運用設定キー";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "項目名";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "設定値（非表示）";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "設定値";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "変更後の設定値（非表示）";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 5).Value = "説明";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 6).Value = "変更可否";
            this.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 7).Value = "設定画面表示可否";
            this.spdMain_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdMain_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.spdMain_Sheet1.ColumnHeader.DefaultStyle.Locked = false;
            this.spdMain_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault";
            this.spdMain_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.ColumnHeader.Rows.Get(0).Height = 19.0f;
            this.spdMain_Sheet1.Columns.Get(0).Label = "運用設定キー";
            this.spdMain_Sheet1.Columns.Get(0).Width = 214.0f;
            this.spdMain_Sheet1.Columns.Get(1).Label = "項目名";
            this.spdMain_Sheet1.Columns.Get(1).Width = 276.0f;
            this.spdMain_Sheet1.Columns.Get(3).Label = "設定値";
            this.spdMain_Sheet1.Columns.Get(3).Width = 355.0f;
            this.spdMain_Sheet1.Columns.Get(5).Label = "説明";
            this.spdMain_Sheet1.Columns.Get(5).Width = 643.0f;
            this.spdMain_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White;
            this.spdMain_Sheet1.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.spdMain_Sheet1.DefaultStyle.Locked = false;
            this.spdMain_Sheet1.DefaultStyle.Parent = "DataAreaDefault";
            this.spdMain_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.Empty;
            this.spdMain_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.Color.Empty;
            this.spdMain_Sheet1.FilterBar.DefaultStyle.Locked = false;
            this.spdMain_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced";
            this.spdMain_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.Empty;
            this.spdMain_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.Color.Empty;
            this.spdMain_Sheet1.FilterBarHeaderStyle.Locked = false;
            this.spdMain_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced";
            this.spdMain_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdMain_Sheet1.Protect = true;
            this.spdMain_Sheet1.RowHeader.Cells.Get(24, 0).Value = "22";
            this.spdMain_Sheet1.RowHeader.Columns.Default.Resizable = false;
            this.spdMain_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdMain_Sheet1.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.spdMain_Sheet1.RowHeader.DefaultStyle.Locked = false;
            this.spdMain_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault";
            this.spdMain_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdMain_Sheet1.SheetCornerStyle.ForeColor = System.Drawing.Color.Black;
            this.spdMain_Sheet1.SheetCornerStyle.Locked = false;
            this.spdMain_Sheet1.SheetCornerStyle.Parent = "HeaderDefault";
            this.spdMain_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdMain_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1;
            // 
            // txtItiranDate
            // 
            this.txtItiranDate.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtItiranDate.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtItiranDate.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtItiranDate.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtItiranDate.HighlightText = GrapeCity.Win.Editors.HighlightText.All;
            this.txtItiranDate.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtItiranDate.Location = new System.Drawing.Point(25, 3);
            this.txtItiranDate.Name = "txtItiranDate";
            this.txtItiranDate.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Clear;
            this.txtItiranDate.orgMaxValue = "9999/12/31";
            this.txtItiranDate.orgMinValue = "0001/01/01";
            this.txtItiranDate.PromptChar = ' ';
            this.GcShortcut1.SetShortcuts(this.txtItiranDate, new GrapeCity.Win.Editors.ShortcutCollection(new System.Windows.Forms.Keys[] {
            System.Windows.Forms.Keys.Space}, new object[] {
            this.txtItiranDate}, new string[] {
            "SwitchDropDown"}));
            this.txtItiranDate.Size = new System.Drawing.Size(107, 21);
            this.txtItiranDate.Spin.AllowSpin = false;
            this.txtItiranDate.Spin.SpinOnKeys = false;
            this.txtItiranDate.TabIndex = 0;
            this.txtItiranDate.Value = new System.DateTime(2010, 6, 23, 15, 59, 45, 0);
            // 
            // cboItiranCombo
            // 
            this.cboItiranCombo.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.cboItiranCombo.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.cboItiranCombo.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboItiranCombo.DropDown.AllowResize = false;
            this.cboItiranCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboItiranCombo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboItiranCombo.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.cboItiranCombo.ListHeaderPane.Visible = false;
            this.cboItiranCombo.Location = new System.Drawing.Point(138, 4);
            this.cboItiranCombo.Name = "cboItiranCombo";
            this.cboItiranCombo.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.GcShortcut1.SetShortcuts(this.cboItiranCombo, new GrapeCity.Win.Editors.ShortcutCollection(new System.Windows.Forms.Keys[] {
            System.Windows.Forms.Keys.Space}, new object[] {
            this.cboItiranCombo}, new string[] {
            "SwitchDropDown"}));
            this.cboItiranCombo.Size = new System.Drawing.Size(120, 20);
            this.cboItiranCombo.Spin.AllowSpin = false;
            this.cboItiranCombo.Spin.SpinOnKeys = false;
            this.cboItiranCombo.TabIndex = 1;
            // 
            // txtItiranStr
            // 
            this.txtItiranStr.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtItiranStr.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Disable;
            this.txtItiranStr.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtItiranStr.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtItiranStr.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtItiranStr.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtItiranStr.HighlightText = true;
            this.txtItiranStr.Location = new System.Drawing.Point(270, 4);
            this.txtItiranStr.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtItiranStr.Name = "txtItiranStr";
            this.txtItiranStr.Size = new System.Drawing.Size(120, 20);
            this.txtItiranStr.TabIndex = 2;
            // 
            // txtItiranNum
            // 
            this.txtItiranNum.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtItiranNum.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtItiranNum.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtItiranNum.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtItiranNum.HighlightText = true;
            this.txtItiranNum.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtItiranNum.Location = new System.Drawing.Point(25, 30);
            this.txtItiranNum.Name = "txtItiranNum";
            this.txtItiranNum.orgDisableArrowKeys = false;
            this.txtItiranNum.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Clear;
            this.txtItiranNum.orgMaxValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            0});
            this.txtItiranNum.orgMinValue = new decimal(new int[] {
            -1,
            -1,
            -1,
            -2147483648});
            this.txtItiranNum.Size = new System.Drawing.Size(120, 20);
            this.txtItiranNum.Spin.AllowSpin = false;
            this.txtItiranNum.Spin.SpinOnKeys = false;
            this.txtItiranNum.TabIndex = 4;
            // 
            // pnlDefault
            // 
            this.pnlDefault.Controls.Add(this.txtItiranPass);
            this.pnlDefault.Controls.Add(this.txtItiranMstCd);
            this.pnlDefault.Controls.Add(this.spdMain);
            this.pnlDefault.Controls.Add(this.txtDummy);
            this.pnlDefault.Controls.Add(this.txtItiranDate);
            this.pnlDefault.Controls.Add(this.txtItiranNum);
            this.pnlDefault.Controls.Add(this.cboItiranCombo);
            this.pnlDefault.Controls.Add(this.txtItiranStr);
            this.pnlDefault.Location = new System.Drawing.Point(5, 166);
            this.pnlDefault.Name = "pnlDefault";
            this.pnlDefault.Size = new System.Drawing.Size(586, 172);
            this.pnlDefault.TabIndex = 20;
            // 
            // txtItiranPass
            // 
            this.txtItiranPass.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtItiranPass.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Disable;
            this.txtItiranPass.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
            this.txtItiranPass.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtItiranPass.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtItiranPass.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtItiranPass.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtItiranPass.Format = "Aa9";
            this.txtItiranPass.HighlightText = true;
            this.txtItiranPass.Location = new System.Drawing.Point(171, 30);
            this.txtItiranPass.MaxLength = 20;
            this.txtItiranPass.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtItiranPass.Name = "txtItiranPass";
            this.txtItiranPass.Size = new System.Drawing.Size(75, 15);
            this.txtItiranPass.TabIndex = 7;
            this.txtItiranPass.Visible = false;
            // 
            // txtItiranMstCd
            // 
            this.txtItiranMstCd.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtItiranMstCd.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Disable;
            this.txtItiranMstCd.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
            this.txtItiranMstCd.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtItiranMstCd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtItiranMstCd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtItiranMstCd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtItiranMstCd.Format = "Aa9#";
            this.txtItiranMstCd.HighlightText = true;
            this.txtItiranMstCd.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.txtItiranMstCd.Location = new System.Drawing.Point(34, 61);
            this.txtItiranMstCd.MaxLength = 14;
            this.txtItiranMstCd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtItiranMstCd.Name = "txtItiranMstCd";
            this.txtItiranMstCd.orgInvalidCdClear = false;
            this.txtItiranMstCd.orgLabelNm1 = null;
            this.txtItiranMstCd.orgLabelNm2 = null;
            this.txtItiranMstCd.orgLabelRm = null;
            this.txtItiranMstCd.orgNeedKeyDownSansyo = true;
            this.txtItiranMstCd.orgNeedValidCheck = true;
            this.txtItiranMstCd.orgNeedZaikoYou = false;
            this.txtItiranMstCd.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll;
            this.txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Hin;
            this.txtItiranMstCd.Size = new System.Drawing.Size(120, 20);
            this.txtItiranMstCd.TabIndex = 5;
            // 
            // pnlKaikei
            // 
            this.pnlKaikei.AutoScroll = true;
            this.pnlKaikei.Controls.Add(this.grpBugyo);
            this.pnlKaikei.Controls.Add(this.Panel1);
            this.pnlKaikei.Location = new System.Drawing.Point(427, 47);
            this.pnlKaikei.Name = "pnlKaikei";
            this.pnlKaikei.Size = new System.Drawing.Size(700, 440);
            this.pnlKaikei.TabIndex = 21;
            // 
            // grpBugyo
            // 
            this.grpBugyo.Controls.Add(this.pnlBugyo21);
            this.grpBugyo.Controls.Add(this.pnlBugyoI);
            this.grpBugyo.Dock = System.Windows.Forms.DockStyle.Top;
            this.grpBugyo.Location = new System.Drawing.Point(0, 149);
            this.grpBugyo.Name = "grpBugyo";
            this.grpBugyo.Size = new System.Drawing.Size(700, 286);
            this.grpBugyo.TabIndex = 1;
            this.grpBugyo.TabStop = false;
            this.grpBugyo.Text = "奉行設定";
            // 
            // pnlBugyo21
            // 
            this.pnlBugyo21.Controls.Add(this.lblTitleBUGYO_21_WAREKI_HOSEI);
            this.pnlBugyo21.Controls.Add(this.lblBUGYO_21_WAREKI_HOSEI);
            this.pnlBugyo21.Controls.Add(this.txtBUGYO_21_WAREKI_HOSEI);
            this.pnlBugyo21.Location = new System.Drawing.Point(276, 141);
            this.pnlBugyo21.Name = "pnlBugyo21";
            this.pnlBugyo21.Size = new System.Drawing.Size(290, 49);
            this.pnlBugyo21.TabIndex = 6;
            // 
            // lblTitleBUGYO_21_WAREKI_HOSEI
            // 
            this.lblTitleBUGYO_21_WAREKI_HOSEI.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_21_WAREKI_HOSEI.Location = new System.Drawing.Point(10, 15);
            this.lblTitleBUGYO_21_WAREKI_HOSEI.Name = "lblTitleBUGYO_21_WAREKI_HOSEI";
            this.lblTitleBUGYO_21_WAREKI_HOSEI.Size = new System.Drawing.Size(132, 19);
            this.lblTitleBUGYO_21_WAREKI_HOSEI.TabIndex = 5;
            this.lblTitleBUGYO_21_WAREKI_HOSEI.Text = "和暦補正値";
            this.lblTitleBUGYO_21_WAREKI_HOSEI.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblBUGYO_21_WAREKI_HOSEI
            // 
            this.lblBUGYO_21_WAREKI_HOSEI.AutoSize = true;
            this.lblBUGYO_21_WAREKI_HOSEI.Location = new System.Drawing.Point(231, 18);
            this.lblBUGYO_21_WAREKI_HOSEI.Name = "lblBUGYO_21_WAREKI_HOSEI";
            this.lblBUGYO_21_WAREKI_HOSEI.Size = new System.Drawing.Size(35, 13);
            this.lblBUGYO_21_WAREKI_HOSEI.TabIndex = 6;
            this.lblBUGYO_21_WAREKI_HOSEI.Text = "説明";
            // 
            // txtBUGYO_21_WAREKI_HOSEI
            // 
            this.txtBUGYO_21_WAREKI_HOSEI.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtBUGYO_21_WAREKI_HOSEI.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_21_WAREKI_HOSEI.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_21_WAREKI_HOSEI.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_21_WAREKI_HOSEI.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_21_WAREKI_HOSEI.HighlightText = true;
            this.txtBUGYO_21_WAREKI_HOSEI.Location = new System.Drawing.Point(141, 15);
            this.txtBUGYO_21_WAREKI_HOSEI.Name = "txtBUGYO_21_WAREKI_HOSEI";
            this.txtBUGYO_21_WAREKI_HOSEI.orgDisableArrowKeys = false;
            this.txtBUGYO_21_WAREKI_HOSEI.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Clear;
            this.txtBUGYO_21_WAREKI_HOSEI.orgMaxValue = new decimal(new int[] {
            9999,
            0,
            0,
            0});
            this.txtBUGYO_21_WAREKI_HOSEI.orgMinValue = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_21_WAREKI_HOSEI, new GrapeCity.Win.Editors.ShortcutCollection(new System.Windows.Forms.Keys[] {
            System.Windows.Forms.Keys.F2,
            System.Windows.Forms.Keys.Subtract,
            System.Windows.Forms.Keys.OemMinus,
            System.Windows.Forms.Keys.LButton | System.Windows.Forms.Keys.MButton | System.Windows.Forms.Keys.Back | System.Windows.Forms.Keys.Control}, new object[] {
            this.txtBUGYO_21_WAREKI_HOSEI,
            this.txtBUGYO_21_WAREKI_HOSEI,
            this.txtBUGYO_21_WAREKI_HOSEI,
            this.txtBUGYO_21_WAREKI_HOSEI}, new string[] {
            "SetZero",
            "SwitchSign",
            "SwitchSign",
            "ApplyRecommendedValue"}));
            this.txtBUGYO_21_WAREKI_HOSEI.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] {
            this.SpinButton1});
            this.txtBUGYO_21_WAREKI_HOSEI.Size = new System.Drawing.Size(84, 19);
            this.txtBUGYO_21_WAREKI_HOSEI.TabIndex = 7;
            this.txtBUGYO_21_WAREKI_HOSEI.Value = new decimal(new int[] {
            2000,
            0,
            0,
            0});
            // 
            // SpinButton1
            // 
            this.SpinButton1.Name = "SpinButton1";
            // 
            // pnlBugyoI
            // 
            this.pnlBugyoI.Controls.Add(this.lblTitleBUGYO_I_KETA_KMK_CD);
            this.pnlBugyoI.Controls.Add(this.txtBUGYO_I_KETA_DENNO);
            this.pnlBugyoI.Controls.Add(this.lblBUGYO_I_KETA_DENNO);
            this.pnlBugyoI.Controls.Add(this.lblBUGYO_I_KETA_KMK_CD);
            this.pnlBugyoI.Controls.Add(this.lblTitleBUGYO_I_KETA_DENNO);
            this.pnlBugyoI.Controls.Add(this.txtBUGYO_I_KETA_KMK_CD);
            this.pnlBugyoI.Controls.Add(this.txtBUGYO_I_KETA_TORSK_CD);
            this.pnlBugyoI.Controls.Add(this.lblTitleBUGYO_I_KETA_HJO_CD);
            this.pnlBugyoI.Controls.Add(this.lblBUGYO_I_KETA_TORSK_CD);
            this.pnlBugyoI.Controls.Add(this.lblBUGYO_I_KETA_HJO_CD);
            this.pnlBugyoI.Controls.Add(this.lblTitleBUGYO_I_KETA_TORSK_CD);
            this.pnlBugyoI.Controls.Add(this.txtBUGYO_I_KETA_HJO_CD);
            this.pnlBugyoI.Controls.Add(this.txtBUGYO_I_KETA_BMN_CD);
            this.pnlBugyoI.Controls.Add(this.lblTitleBUGYO_I_KETA_BMN_CD);
            this.pnlBugyoI.Controls.Add(this.lblBUGYO_I_KETA_BMN_CD);
            this.pnlBugyoI.Location = new System.Drawing.Point(134, 190);
            this.pnlBugyoI.Name = "pnlBugyoI";
            this.pnlBugyoI.Size = new System.Drawing.Size(678, 126);
            this.pnlBugyoI.TabIndex = 7;
            // 
            // lblTitleBUGYO_I_KETA_KMK_CD
            // 
            this.lblTitleBUGYO_I_KETA_KMK_CD.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_I_KETA_KMK_CD.Location = new System.Drawing.Point(10, 4);
            this.lblTitleBUGYO_I_KETA_KMK_CD.Name = "lblTitleBUGYO_I_KETA_KMK_CD";
            this.lblTitleBUGYO_I_KETA_KMK_CD.Size = new System.Drawing.Size(157, 19);
            this.lblTitleBUGYO_I_KETA_KMK_CD.TabIndex = 8;
            this.lblTitleBUGYO_I_KETA_KMK_CD.Text = "勘定科目コード桁数";
            this.lblTitleBUGYO_I_KETA_KMK_CD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtBUGYO_I_KETA_DENNO
            // 
            this.txtBUGYO_I_KETA_DENNO.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtBUGYO_I_KETA_DENNO.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_I_KETA_DENNO.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_I_KETA_DENNO.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_I_KETA_DENNO.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_I_KETA_DENNO.HighlightText = true;
            this.txtBUGYO_I_KETA_DENNO.Location = new System.Drawing.Point(167, 95);
            this.txtBUGYO_I_KETA_DENNO.Name = "txtBUGYO_I_KETA_DENNO";
            this.txtBUGYO_I_KETA_DENNO.orgDisableArrowKeys = false;
            this.txtBUGYO_I_KETA_DENNO.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Clear;
            this.txtBUGYO_I_KETA_DENNO.orgMaxValue = new decimal(new int[] {
            15,
            0,
            0,
            0});
            this.txtBUGYO_I_KETA_DENNO.orgMinValue = new decimal(new int[] {
            6,
            0,
            0,
            0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_I_KETA_DENNO, new GrapeCity.Win.Editors.ShortcutCollection(new System.Windows.Forms.Keys[] {
            System.Windows.Forms.Keys.F2,
            System.Windows.Forms.Keys.Subtract,
            System.Windows.Forms.Keys.OemMinus,
            System.Windows.Forms.Keys.LButton | System.Windows.Forms.Keys.MButton | System.Windows.Forms.Keys.Back | System.Windows.Forms.Keys.Control}, new object[] {
            this.txtBUGYO_I_KETA_DENNO,
            this.txtBUGYO_I_KETA_DENNO,
            this.txtBUGYO_I_KETA_DENNO,
            this.txtBUGYO_I_KETA_DENNO}, new string[] {
            "SetZero",
            "SwitchSign",
            "SwitchSign",
            "ApplyRecommendedValue"}));
            this.txtBUGYO_I_KETA_DENNO.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] {
            this.SpinButton6});
            this.txtBUGYO_I_KETA_DENNO.Size = new System.Drawing.Size(84, 19);
            this.txtBUGYO_I_KETA_DENNO.TabIndex = 22;
            this.txtBUGYO_I_KETA_DENNO.Value = new decimal(new int[] {
            2000,
            0,
            0,
            0});
            // 
            // SpinButton6
            // 
            this.SpinButton6.Name = "SpinButton6";
            // 
            // lblBUGYO_I_KETA_DENNO
            // 
            this.lblBUGYO_I_KETA_DENNO.AutoSize = true;
            this.lblBUGYO_I_KETA_DENNO.Location = new System.Drawing.Point(257, 98);
            this.lblBUGYO_I_KETA_DENNO.Name = "lblBUGYO_I_KETA_DENNO";
            this.lblBUGYO_I_KETA_DENNO.Size = new System.Drawing.Size(35, 13);
            this.lblBUGYO_I_KETA_DENNO.TabIndex = 21;
            this.lblBUGYO_I_KETA_DENNO.Text = "説明";
            // 
            // lblBUGYO_I_KETA_KMK_CD
            // 
            this.lblBUGYO_I_KETA_KMK_CD.AutoSize = true;
            this.lblBUGYO_I_KETA_KMK_CD.Location = new System.Drawing.Point(257, 7);
            this.lblBUGYO_I_KETA_KMK_CD.Name = "lblBUGYO_I_KETA_KMK_CD";
            this.lblBUGYO_I_KETA_KMK_CD.Size = new System.Drawing.Size(35, 13);
            this.lblBUGYO_I_KETA_KMK_CD.TabIndex = 9;
            this.lblBUGYO_I_KETA_KMK_CD.Text = "説明";
            // 
            // lblTitleBUGYO_I_KETA_DENNO
            // 
            this.lblTitleBUGYO_I_KETA_DENNO.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_I_KETA_DENNO.Location = new System.Drawing.Point(10, 95);
            this.lblTitleBUGYO_I_KETA_DENNO.Name = "lblTitleBUGYO_I_KETA_DENNO";
            this.lblTitleBUGYO_I_KETA_DENNO.Size = new System.Drawing.Size(157, 19);
            this.lblTitleBUGYO_I_KETA_DENNO.TabIndex = 20;
            this.lblTitleBUGYO_I_KETA_DENNO.Text = "伝票No桁数";
            this.lblTitleBUGYO_I_KETA_DENNO.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtBUGYO_I_KETA_KMK_CD
            // 
            this.txtBUGYO_I_KETA_KMK_CD.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtBUGYO_I_KETA_KMK_CD.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_I_KETA_KMK_CD.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_I_KETA_KMK_CD.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_I_KETA_KMK_CD.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_I_KETA_KMK_CD.HighlightText = true;
            this.txtBUGYO_I_KETA_KMK_CD.Location = new System.Drawing.Point(167, 4);
            this.txtBUGYO_I_KETA_KMK_CD.Name = "txtBUGYO_I_KETA_KMK_CD";
            this.txtBUGYO_I_KETA_KMK_CD.orgDisableArrowKeys = false;
            this.txtBUGYO_I_KETA_KMK_CD.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Clear;
            this.txtBUGYO_I_KETA_KMK_CD.orgMaxValue = new decimal(new int[] {
            4,
            0,
            0,
            0});
            this.txtBUGYO_I_KETA_KMK_CD.orgMinValue = new decimal(new int[] {
            3,
            0,
            0,
            0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_I_KETA_KMK_CD, new GrapeCity.Win.Editors.ShortcutCollection(new System.Windows.Forms.Keys[] {
            System.Windows.Forms.Keys.F2,
            System.Windows.Forms.Keys.Subtract,
            System.Windows.Forms.Keys.OemMinus,
            System.Windows.Forms.Keys.LButton | System.Windows.Forms.Keys.MButton | System.Windows.Forms.Keys.Back | System.Windows.Forms.Keys.Control}, new object[] {
            this.txtBUGYO_I_KETA_KMK_CD,
            this.txtBUGYO_I_KETA_KMK_CD,
            this.txtBUGYO_I_KETA_KMK_CD,
            this.txtBUGYO_I_KETA_KMK_CD}, new string[] {
            "SetZero",
            "SwitchSign",
            "SwitchSign",
            "ApplyRecommendedValue"}));
            this.txtBUGYO_I_KETA_KMK_CD.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] {
            this.SpinButton2});
            this.txtBUGYO_I_KETA_KMK_CD.Size = new System.Drawing.Size(84, 19);
            this.txtBUGYO_I_KETA_KMK_CD.TabIndex = 10;
            this.txtBUGYO_I_KETA_KMK_CD.Value = new decimal(new int[] {
            2000,
            0,
            0,
            0});
            // 
            // SpinButton2
            // 
            this.SpinButton2.Name = "SpinButton2";
            // 
            // txtBUGYO_I_KETA_TORSK_CD
            // 
            this.txtBUGYO_I_KETA_TORSK_CD.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtBUGYO_I_KETA_TORSK_CD.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_I_KETA_TORSK_CD.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_I_KETA_TORSK_CD.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_I_KETA_TORSK_CD.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_I_KETA_TORSK_CD.HighlightText = true;
            this.txtBUGYO_I_KETA_TORSK_CD.Location = new System.Drawing.Point(167, 72);
            this.txtBUGYO_I_KETA_TORSK_CD.Name = "txtBUGYO_I_KETA_TORSK_CD";
            this.txtBUGYO_I_KETA_TORSK_CD.orgDisableArrowKeys = false;
            this.txtBUGYO_I_KETA_TORSK_CD.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Clear;
            this.txtBUGYO_I_KETA_TORSK_CD.orgMaxValue = new decimal(new int[] {
            13,
            0,
            0,
            0});
            this.txtBUGYO_I_KETA_TORSK_CD.orgMinValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_I_KETA_TORSK_CD, new GrapeCity.Win.Editors.ShortcutCollection(new System.Windows.Forms.Keys[] {
            System.Windows.Forms.Keys.F2,
            System.Windows.Forms.Keys.Subtract,
            System.Windows.Forms.Keys.OemMinus,
            System.Windows.Forms.Keys.LButton | System.Windows.Forms.Keys.MButton | System.Windows.Forms.Keys.Back | System.Windows.Forms.Keys.Control}, new object[] {
            this.txtBUGYO_I_KETA_TORSK_CD,
            this.txtBUGYO_I_KETA_TORSK_CD,
            this.txtBUGYO_I_KETA_TORSK_CD,
            this.txtBUGYO_I_KETA_TORSK_CD}, new string[] {
            "SetZero",
            "SwitchSign",
            "SwitchSign",
            "ApplyRecommendedValue"}));
            this.txtBUGYO_I_KETA_TORSK_CD.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] {
            this.SpinButton5});
            this.txtBUGYO_I_KETA_TORSK_CD.Size = new System.Drawing.Size(84, 19);
            this.txtBUGYO_I_KETA_TORSK_CD.TabIndex = 19;
            this.txtBUGYO_I_KETA_TORSK_CD.Value = new decimal(new int[] {
            2000,
            0,
            0,
            0});
            // 
            // SpinButton5
            // 
            this.SpinButton5.Name = "SpinButton5";
            // 
            // lblTitleBUGYO_I_KETA_HJO_CD
            // 
            this.lblTitleBUGYO_I_KETA_HJO_CD.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_I_KETA_HJO_CD.Location = new System.Drawing.Point(10, 26);
            this.lblTitleBUGYO_I_KETA_HJO_CD.Name = "lblTitleBUGYO_I_KETA_HJO_CD";
            this.lblTitleBUGYO_I_KETA_HJO_CD.Size = new System.Drawing.Size(157, 19);
            this.lblTitleBUGYO_I_KETA_HJO_CD.TabIndex = 11;
            this.lblTitleBUGYO_I_KETA_HJO_CD.Text = "補助科目コード桁数";
            this.lblTitleBUGYO_I_KETA_HJO_CD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblBUGYO_I_KETA_TORSK_CD
            // 
            this.lblBUGYO_I_KETA_TORSK_CD.AutoSize = true;
            this.lblBUGYO_I_KETA_TORSK_CD.Location = new System.Drawing.Point(257, 75);
            this.lblBUGYO_I_KETA_TORSK_CD.Name = "lblBUGYO_I_KETA_TORSK_CD";
            this.lblBUGYO_I_KETA_TORSK_CD.Size = new System.Drawing.Size(35, 13);
            this.lblBUGYO_I_KETA_TORSK_CD.TabIndex = 18;
            this.lblBUGYO_I_KETA_TORSK_CD.Text = "説明";
            // 
            // lblBUGYO_I_KETA_HJO_CD
            // 
            this.lblBUGYO_I_KETA_HJO_CD.AutoSize = true;
            this.lblBUGYO_I_KETA_HJO_CD.Location = new System.Drawing.Point(257, 29);
            this.lblBUGYO_I_KETA_HJO_CD.Name = "lblBUGYO_I_KETA_HJO_CD";
            this.lblBUGYO_I_KETA_HJO_CD.Size = new System.Drawing.Size(35, 13);
            this.lblBUGYO_I_KETA_HJO_CD.TabIndex = 12;
            this.lblBUGYO_I_KETA_HJO_CD.Text = "説明";
            // 
            // lblTitleBUGYO_I_KETA_TORSK_CD
            // 
            this.lblTitleBUGYO_I_KETA_TORSK_CD.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_I_KETA_TORSK_CD.Location = new System.Drawing.Point(10, 72);
            this.lblTitleBUGYO_I_KETA_TORSK_CD.Name = "lblTitleBUGYO_I_KETA_TORSK_CD";
            this.lblTitleBUGYO_I_KETA_TORSK_CD.Size = new System.Drawing.Size(157, 19);
            this.lblTitleBUGYO_I_KETA_TORSK_CD.TabIndex = 17;
            this.lblTitleBUGYO_I_KETA_TORSK_CD.Text = "取引先コード桁数";
            this.lblTitleBUGYO_I_KETA_TORSK_CD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtBUGYO_I_KETA_HJO_CD
            // 
            this.txtBUGYO_I_KETA_HJO_CD.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtBUGYO_I_KETA_HJO_CD.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_I_KETA_HJO_CD.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_I_KETA_HJO_CD.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_I_KETA_HJO_CD.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_I_KETA_HJO_CD.HighlightText = true;
            this.txtBUGYO_I_KETA_HJO_CD.Location = new System.Drawing.Point(167, 26);
            this.txtBUGYO_I_KETA_HJO_CD.Name = "txtBUGYO_I_KETA_HJO_CD";
            this.txtBUGYO_I_KETA_HJO_CD.orgDisableArrowKeys = false;
            this.txtBUGYO_I_KETA_HJO_CD.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Clear;
            this.txtBUGYO_I_KETA_HJO_CD.orgMaxValue = new decimal(new int[] {
            4,
            0,
            0,
            0});
            this.txtBUGYO_I_KETA_HJO_CD.orgMinValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_I_KETA_HJO_CD, new GrapeCity.Win.Editors.ShortcutCollection(new System.Windows.Forms.Keys[] {
            System.Windows.Forms.Keys.F2,
            System.Windows.Forms.Keys.Subtract,
            System.Windows.Forms.Keys.OemMinus,
            System.Windows.Forms.Keys.LButton | System.Windows.Forms.Keys.MButton | System.Windows.Forms.Keys.Back | System.Windows.Forms.Keys.Control}, new object[] {
            this.txtBUGYO_I_KETA_HJO_CD,
            this.txtBUGYO_I_KETA_HJO_CD,
            this.txtBUGYO_I_KETA_HJO_CD,
            this.txtBUGYO_I_KETA_HJO_CD}, new string[] {
            "SetZero",
            "SwitchSign",
            "SwitchSign",
            "ApplyRecommendedValue"}));
            this.txtBUGYO_I_KETA_HJO_CD.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] {
            this.SpinButton3});
            this.txtBUGYO_I_KETA_HJO_CD.Size = new System.Drawing.Size(84, 19);
            this.txtBUGYO_I_KETA_HJO_CD.TabIndex = 13;
            this.txtBUGYO_I_KETA_HJO_CD.Value = new decimal(new int[] {
            2000,
            0,
            0,
            0});
            // 
            // SpinButton3
            // 
            this.SpinButton3.Name = "SpinButton3";
            // 
            // txtBUGYO_I_KETA_BMN_CD
            // 
            this.txtBUGYO_I_KETA_BMN_CD.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtBUGYO_I_KETA_BMN_CD.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
            this.txtBUGYO_I_KETA_BMN_CD.Fields.IntegerPart.GroupSeparator = '\0';
            this.txtBUGYO_I_KETA_BMN_CD.Fields.IntegerPart.MinDigits = 1;
            this.txtBUGYO_I_KETA_BMN_CD.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtBUGYO_I_KETA_BMN_CD.HighlightText = true;
            this.txtBUGYO_I_KETA_BMN_CD.Location = new System.Drawing.Point(167, 49);
            this.txtBUGYO_I_KETA_BMN_CD.Name = "txtBUGYO_I_KETA_BMN_CD";
            this.txtBUGYO_I_KETA_BMN_CD.orgDisableArrowKeys = false;
            this.txtBUGYO_I_KETA_BMN_CD.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Clear;
            this.txtBUGYO_I_KETA_BMN_CD.orgMaxValue = new decimal(new int[] {
            4,
            0,
            0,
            0});
            this.txtBUGYO_I_KETA_BMN_CD.orgMinValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.GcShortcut1.SetShortcuts(this.txtBUGYO_I_KETA_BMN_CD, new GrapeCity.Win.Editors.ShortcutCollection(new System.Windows.Forms.Keys[] {
            System.Windows.Forms.Keys.F2,
            System.Windows.Forms.Keys.Subtract,
            System.Windows.Forms.Keys.OemMinus,
            System.Windows.Forms.Keys.LButton | System.Windows.Forms.Keys.MButton | System.Windows.Forms.Keys.Back | System.Windows.Forms.Keys.Control}, new object[] {
            this.txtBUGYO_I_KETA_BMN_CD,
            this.txtBUGYO_I_KETA_BMN_CD,
            this.txtBUGYO_I_KETA_BMN_CD,
            this.txtBUGYO_I_KETA_BMN_CD}, new string[] {
            "SetZero",
            "SwitchSign",
            "SwitchSign",
            "ApplyRecommendedValue"}));
            this.txtBUGYO_I_KETA_BMN_CD.SideButtons.AddRange(new GrapeCity.Win.Editors.SideButtonBase[] {
            this.SpinButton4});
            this.txtBUGYO_I_KETA_BMN_CD.Size = new System.Drawing.Size(84, 19);
            this.txtBUGYO_I_KETA_BMN_CD.TabIndex = 16;
            this.txtBUGYO_I_KETA_BMN_CD.Value = new decimal(new int[] {
            2000,
            0,
            0,
            0});
            // 
            // SpinButton4
            // 
            this.SpinButton4.Name = "SpinButton4";
            // 
            // lblTitleBUGYO_I_KETA_BMN_CD
            // 
            this.lblTitleBUGYO_I_KETA_BMN_CD.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleBUGYO_I_KETA_BMN_CD.Location = new System.Drawing.Point(10, 49);
            this.lblTitleBUGYO_I_KETA_BMN_CD.Name = "lblTitleBUGYO_I_KETA_BMN_CD";
            this.lblTitleBUGYO_I_KETA_BMN_CD.Size = new System.Drawing.Size(157, 19);
            this.lblTitleBUGYO_I_KETA_BMN_CD.TabIndex = 14;
            this.lblTitleBUGYO_I_KETA_BMN_CD.Text = "部門コード桁数";
            this.lblTitleBUGYO_I_KETA_BMN_CD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblBUGYO_I_KETA_BMN_CD
            // 
            this.lblBUGYO_I_KETA_BMN_CD.AutoSize = true;
            this.lblBUGYO_I_KETA_BMN_CD.Location = new System.Drawing.Point(257, 52);
            this.lblBUGYO_I_KETA_BMN_CD.Name = "lblBUGYO_I_KETA_BMN_CD";
            this.lblBUGYO_I_KETA_BMN_CD.Size = new System.Drawing.Size(35, 13);
            this.lblBUGYO_I_KETA_BMN_CD.TabIndex = 15;
            this.lblBUGYO_I_KETA_BMN_CD.Text = "説明";
            // 
            // Panel1
            // 
            this.Panel1.Controls.Add(this.lblTitleKAIKEI_SOFT);
            this.Panel1.Controls.Add(this.cboKAIKEI_SOFT);
            this.Panel1.Controls.Add(this.lblTitleTENKIKYOKA_KBN);
            this.Panel1.Controls.Add(this.lblKAIKEI_SOFT);
            this.Panel1.Controls.Add(this.lblTitleAKAKUROTENKI_KBN);
            this.Panel1.Controls.Add(this.lblSIWAKE_BMN);
            this.Panel1.Controls.Add(this.cboTENKIKYOKA_KBN);
            this.Panel1.Controls.Add(this.lblAKAKUROTENKI_KBN);
            this.Panel1.Controls.Add(this.lblTitleSIWAKE_BMN);
            this.Panel1.Controls.Add(this.lblTENKIKYOKA_KBN);
            this.Panel1.Controls.Add(this.cboAKAKUROTENKI_KBN);
            this.Panel1.Controls.Add(this.cboSIWAKE_BMN);
            this.Panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.Panel1.Location = new System.Drawing.Point(0, 0);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(700, 149);
            this.Panel1.TabIndex = 0;
            // 
            // lblTitleKAIKEI_SOFT
            // 
            this.lblTitleKAIKEI_SOFT.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleKAIKEI_SOFT.Location = new System.Drawing.Point(15, 20);
            this.lblTitleKAIKEI_SOFT.Name = "lblTitleKAIKEI_SOFT";
            this.lblTitleKAIKEI_SOFT.Size = new System.Drawing.Size(132, 19);
            this.lblTitleKAIKEI_SOFT.TabIndex = 1;
            this.lblTitleKAIKEI_SOFT.Text = "連動会計ソフト";
            this.lblTitleKAIKEI_SOFT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // cboKAIKEI_SOFT
            // 
            this.cboKAIKEI_SOFT.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.cboKAIKEI_SOFT.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboKAIKEI_SOFT.DropDown.AllowResize = false;
            this.cboKAIKEI_SOFT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboKAIKEI_SOFT.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboKAIKEI_SOFT.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.cboKAIKEI_SOFT.ListHeaderPane.Visible = false;
            this.cboKAIKEI_SOFT.Location = new System.Drawing.Point(147, 20);
            this.cboKAIKEI_SOFT.Name = "cboKAIKEI_SOFT";
            this.cboKAIKEI_SOFT.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboKAIKEI_SOFT.Size = new System.Drawing.Size(120, 19);
            this.cboKAIKEI_SOFT.TabIndex = 0;
            // 
            // lblTitleTENKIKYOKA_KBN
            // 
            this.lblTitleTENKIKYOKA_KBN.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleTENKIKYOKA_KBN.Location = new System.Drawing.Point(15, 110);
            this.lblTitleTENKIKYOKA_KBN.Name = "lblTitleTENKIKYOKA_KBN";
            this.lblTitleTENKIKYOKA_KBN.Size = new System.Drawing.Size(132, 19);
            this.lblTitleTENKIKYOKA_KBN.TabIndex = 1;
            this.lblTitleTENKIKYOKA_KBN.Text = "転記済修正";
            this.lblTitleTENKIKYOKA_KBN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblKAIKEI_SOFT
            // 
            this.lblKAIKEI_SOFT.AutoSize = true;
            this.lblKAIKEI_SOFT.Location = new System.Drawing.Point(273, 23);
            this.lblKAIKEI_SOFT.Name = "lblKAIKEI_SOFT";
            this.lblKAIKEI_SOFT.Size = new System.Drawing.Size(35, 13);
            this.lblKAIKEI_SOFT.TabIndex = 1;
            this.lblKAIKEI_SOFT.Text = "説明";
            // 
            // lblTitleAKAKUROTENKI_KBN
            // 
            this.lblTitleAKAKUROTENKI_KBN.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleAKAKUROTENKI_KBN.Location = new System.Drawing.Point(15, 80);
            this.lblTitleAKAKUROTENKI_KBN.Name = "lblTitleAKAKUROTENKI_KBN";
            this.lblTitleAKAKUROTENKI_KBN.Size = new System.Drawing.Size(132, 19);
            this.lblTitleAKAKUROTENKI_KBN.TabIndex = 1;
            this.lblTitleAKAKUROTENKI_KBN.Text = "赤黒転記する";
            this.lblTitleAKAKUROTENKI_KBN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblSIWAKE_BMN
            // 
            this.lblSIWAKE_BMN.AutoSize = true;
            this.lblSIWAKE_BMN.Location = new System.Drawing.Point(273, 53);
            this.lblSIWAKE_BMN.Name = "lblSIWAKE_BMN";
            this.lblSIWAKE_BMN.Size = new System.Drawing.Size(35, 13);
            this.lblSIWAKE_BMN.TabIndex = 1;
            this.lblSIWAKE_BMN.Text = "説明";
            // 
            // cboTENKIKYOKA_KBN
            // 
            this.cboTENKIKYOKA_KBN.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.cboTENKIKYOKA_KBN.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboTENKIKYOKA_KBN.DropDown.AllowResize = false;
            this.cboTENKIKYOKA_KBN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboTENKIKYOKA_KBN.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboTENKIKYOKA_KBN.ImeMode = System.Windows.Forms.ImeMode.Disable;
            subItem1.Value = "しない";
            listItem1.SubItems.AddRange(new GrapeCity.Win.Editors.SubItem[] {
            subItem1});
            listItem1.Tag = "0";
            subItem2.Value = "する";
            listItem2.SubItems.AddRange(new GrapeCity.Win.Editors.SubItem[] {
            subItem2});
            listItem2.Tag = "1";
            this.cboTENKIKYOKA_KBN.Items.AddRange(new GrapeCity.Win.Editors.ListItem[] {
            listItem1,
            listItem2});
            this.cboTENKIKYOKA_KBN.ListHeaderPane.Visible = false;
            this.cboTENKIKYOKA_KBN.Location = new System.Drawing.Point(147, 110);
            this.cboTENKIKYOKA_KBN.Name = "cboTENKIKYOKA_KBN";
            this.cboTENKIKYOKA_KBN.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboTENKIKYOKA_KBN.Size = new System.Drawing.Size(120, 19);
            this.cboTENKIKYOKA_KBN.TabIndex = 3;
            // 
            // lblAKAKUROTENKI_KBN
            // 
            this.lblAKAKUROTENKI_KBN.AutoSize = true;
            this.lblAKAKUROTENKI_KBN.Location = new System.Drawing.Point(273, 83);
            this.lblAKAKUROTENKI_KBN.Name = "lblAKAKUROTENKI_KBN";
            this.lblAKAKUROTENKI_KBN.Size = new System.Drawing.Size(35, 13);
            this.lblAKAKUROTENKI_KBN.TabIndex = 1;
            this.lblAKAKUROTENKI_KBN.Text = "説明";
            // 
            // lblTitleSIWAKE_BMN
            // 
            this.lblTitleSIWAKE_BMN.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleSIWAKE_BMN.Location = new System.Drawing.Point(15, 50);
            this.lblTitleSIWAKE_BMN.Name = "lblTitleSIWAKE_BMN";
            this.lblTitleSIWAKE_BMN.Size = new System.Drawing.Size(132, 19);
            this.lblTitleSIWAKE_BMN.TabIndex = 1;
            this.lblTitleSIWAKE_BMN.Text = "仕訳部門使用";
            this.lblTitleSIWAKE_BMN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblTENKIKYOKA_KBN
            // 
            this.lblTENKIKYOKA_KBN.AutoSize = true;
            this.lblTENKIKYOKA_KBN.Location = new System.Drawing.Point(273, 113);
            this.lblTENKIKYOKA_KBN.Name = "lblTENKIKYOKA_KBN";
            this.lblTENKIKYOKA_KBN.Size = new System.Drawing.Size(35, 13);
            this.lblTENKIKYOKA_KBN.TabIndex = 1;
            this.lblTENKIKYOKA_KBN.Text = "説明";
            // 
            // cboAKAKUROTENKI_KBN
            // 
            this.cboAKAKUROTENKI_KBN.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.cboAKAKUROTENKI_KBN.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboAKAKUROTENKI_KBN.DropDown.AllowResize = false;
            this.cboAKAKUROTENKI_KBN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboAKAKUROTENKI_KBN.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboAKAKUROTENKI_KBN.ImeMode = System.Windows.Forms.ImeMode.Disable;
            subItem3.Value = "しない";
            listItem3.SubItems.AddRange(new GrapeCity.Win.Editors.SubItem[] {
            subItem3});
            listItem3.Tag = "0";
            subItem4.Value = "する";
            listItem4.SubItems.AddRange(new GrapeCity.Win.Editors.SubItem[] {
            subItem4});
            listItem4.Tag = "1";
            this.cboAKAKUROTENKI_KBN.Items.AddRange(new GrapeCity.Win.Editors.ListItem[] {
            listItem3,
            listItem4});
            this.cboAKAKUROTENKI_KBN.ListHeaderPane.Visible = false;
            this.cboAKAKUROTENKI_KBN.Location = new System.Drawing.Point(147, 80);
            this.cboAKAKUROTENKI_KBN.Name = "cboAKAKUROTENKI_KBN";
            this.cboAKAKUROTENKI_KBN.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboAKAKUROTENKI_KBN.Size = new System.Drawing.Size(120, 19);
            this.cboAKAKUROTENKI_KBN.TabIndex = 2;
            // 
            // cboSIWAKE_BMN
            // 
            this.cboSIWAKE_BMN.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.cboSIWAKE_BMN.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboSIWAKE_BMN.DropDown.AllowResize = false;
            this.cboSIWAKE_BMN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboSIWAKE_BMN.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboSIWAKE_BMN.ImeMode = System.Windows.Forms.ImeMode.Disable;
            subItem5.Value = "しない";
            listItem5.SubItems.AddRange(new GrapeCity.Win.Editors.SubItem[] {
            subItem5});
            listItem5.Tag = "0";
            subItem6.Value = "する";
            listItem6.SubItems.AddRange(new GrapeCity.Win.Editors.SubItem[] {
            subItem6});
            listItem6.Tag = "1";
            this.cboSIWAKE_BMN.Items.AddRange(new GrapeCity.Win.Editors.ListItem[] {
            listItem5,
            listItem6});
            this.cboSIWAKE_BMN.ListHeaderPane.Visible = false;
            this.cboSIWAKE_BMN.Location = new System.Drawing.Point(147, 50);
            this.cboSIWAKE_BMN.Name = "cboSIWAKE_BMN";
            this.cboSIWAKE_BMN.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboSIWAKE_BMN.Size = new System.Drawing.Size(120, 19);
            this.cboSIWAKE_BMN.TabIndex = 1;
            // 
            // pnlHyoji
            // 
            this.pnlHyoji.Controls.Add(this.lblFAQ_Url);
            this.pnlHyoji.Controls.Add(this.txtFAQ_UserId);
            this.pnlHyoji.Controls.Add(this.txtFAQ_VerNo);
            this.pnlHyoji.Controls.Add(this.Label3);
            this.pnlHyoji.Controls.Add(this.lblTitleFAQ_UserId);
            this.pnlHyoji.Controls.Add(this.Label4);
            this.pnlHyoji.Controls.Add(this.lblTitleFAQ_VerNo);
            this.pnlHyoji.Controls.Add(this.cboFB_HIKI_NYUKIN_OPTION);
            this.pnlHyoji.Controls.Add(this.cboMIHARAI_OPTION);
            this.pnlHyoji.Controls.Add(this.lblFB_HIKI_NYUKIN_OPTION);
            this.pnlHyoji.Controls.Add(this.lblMIHARAI_OPTION);
            this.pnlHyoji.Controls.Add(this.lblTitleFB_HIKI_NYUKIN_OPTION);
            this.pnlHyoji.Controls.Add(this.lblTitleMIHARAI_OPTION);
            this.pnlHyoji.Controls.Add(this.spdHyoji);
            this.pnlHyoji.Location = new System.Drawing.Point(61, 50);
            this.pnlHyoji.Name = "pnlHyoji";
            this.pnlHyoji.Size = new System.Drawing.Size(425, 241);
            this.pnlHyoji.TabIndex = 22;
            // 
            // lblFAQ_Url
            // 
            this.lblFAQ_Url.AutoSize = true;
            this.lblFAQ_Url.Location = new System.Drawing.Point(226, 179);
            this.lblFAQ_Url.Name = "lblFAQ_Url";
            this.lblFAQ_Url.Size = new System.Drawing.Size(77, 13);
            this.lblFAQ_Url.TabIndex = 24;
            this.lblFAQ_Url.TabStop = true;
            this.lblFAQ_Url.Text = "LinkLabel1";
            // 
            // txtFAQ_UserId
            // 
            this.txtFAQ_UserId.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtFAQ_UserId.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Disable;
            this.txtFAQ_UserId.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
            this.txtFAQ_UserId.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtFAQ_UserId.DropDown.AllowDrop = false;
            this.txtFAQ_UserId.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtFAQ_UserId.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtFAQ_UserId.Format = "H";
            this.txtFAQ_UserId.HighlightText = true;
            this.txtFAQ_UserId.Location = new System.Drawing.Point(221, 152);
            this.txtFAQ_UserId.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtFAQ_UserId.Name = "txtFAQ_UserId";
            this.txtFAQ_UserId.Size = new System.Drawing.Size(71, 19);
            this.txtFAQ_UserId.TabIndex = 22;
            // 
            // txtFAQ_VerNo
            // 
            this.txtFAQ_VerNo.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.txtFAQ_VerNo.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Disable;
            this.txtFAQ_VerNo.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
            this.txtFAQ_VerNo.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.txtFAQ_VerNo.DropDown.AllowDrop = false;
            this.txtFAQ_VerNo.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd;
            this.txtFAQ_VerNo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.txtFAQ_VerNo.Format = "9";
            this.txtFAQ_VerNo.HighlightText = true;
            this.txtFAQ_VerNo.Location = new System.Drawing.Point(221, 129);
            this.txtFAQ_VerNo.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte;
            this.txtFAQ_VerNo.Name = "txtFAQ_VerNo";
            this.GcShortcut1.SetShortcuts(this.txtFAQ_VerNo, new GrapeCity.Win.Editors.ShortcutCollection(new System.Windows.Forms.Keys[] {
            System.Windows.Forms.Keys.F2}, new object[] {
            this.txtFAQ_VerNo}, new string[] {
            "ShortcutClear"}));
            this.txtFAQ_VerNo.Size = new System.Drawing.Size(71, 19);
            this.txtFAQ_VerNo.TabIndex = 18;
            // 
            // Label3
            // 
            this.Label3.AutoSize = true;
            this.Label3.Location = new System.Drawing.Point(34, 114);
            this.Label3.Name = "Label3";
            this.Label3.Size = new System.Drawing.Size(28, 13);
            this.Label3.TabIndex = 23;
            this.Label3.Text = "FAQ";
            // 
            // lblTitleFAQ_UserId
            // 
            this.lblTitleFAQ_UserId.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleFAQ_UserId.Location = new System.Drawing.Point(34, 152);
            this.lblTitleFAQ_UserId.Name = "lblTitleFAQ_UserId";
            this.lblTitleFAQ_UserId.Size = new System.Drawing.Size(186, 19);
            this.lblTitleFAQ_UserId.TabIndex = 19;
            this.lblTitleFAQ_UserId.Text = "ユーザID";
            this.lblTitleFAQ_UserId.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // Label4
            // 
            this.Label4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.Label4.Location = new System.Drawing.Point(34, 176);
            this.Label4.Name = "Label4";
            this.Label4.Size = new System.Drawing.Size(186, 19);
            this.Label4.TabIndex = 20;
            this.Label4.Text = "顧客別FAQサーチURL";
            this.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblTitleFAQ_VerNo
            // 
            this.lblTitleFAQ_VerNo.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleFAQ_VerNo.Location = new System.Drawing.Point(34, 129);
            this.lblTitleFAQ_VerNo.Name = "lblTitleFAQ_VerNo";
            this.lblTitleFAQ_VerNo.Size = new System.Drawing.Size(186, 19);
            this.lblTitleFAQ_VerNo.TabIndex = 21;
            this.lblTitleFAQ_VerNo.Text = "バージョンNo";
            this.lblTitleFAQ_VerNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // cboFB_HIKI_NYUKIN_OPTION
            // 
            this.cboFB_HIKI_NYUKIN_OPTION.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.cboFB_HIKI_NYUKIN_OPTION.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboFB_HIKI_NYUKIN_OPTION.DropDown.AllowResize = false;
            this.cboFB_HIKI_NYUKIN_OPTION.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboFB_HIKI_NYUKIN_OPTION.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboFB_HIKI_NYUKIN_OPTION.ImeMode = System.Windows.Forms.ImeMode.Disable;
            subItem7.Value = "しない";
            listItem7.SubItems.AddRange(new GrapeCity.Win.Editors.SubItem[] {
            subItem7});
            listItem7.Tag = "0";
            subItem8.Value = "する";
            listItem8.SubItems.AddRange(new GrapeCity.Win.Editors.SubItem[] {
            subItem8});
            listItem8.Tag = "1";
            this.cboFB_HIKI_NYUKIN_OPTION.Items.AddRange(new GrapeCity.Win.Editors.ListItem[] {
            listItem7,
            listItem8});
            this.cboFB_HIKI_NYUKIN_OPTION.ListHeaderPane.Visible = false;
            this.cboFB_HIKI_NYUKIN_OPTION.Location = new System.Drawing.Point(221, 74);
            this.cboFB_HIKI_NYUKIN_OPTION.Name = "cboFB_HIKI_NYUKIN_OPTION";
            this.cboFB_HIKI_NYUKIN_OPTION.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboFB_HIKI_NYUKIN_OPTION.Size = new System.Drawing.Size(120, 19);
            this.cboFB_HIKI_NYUKIN_OPTION.TabIndex = 10;
            // 
            // cboMIHARAI_OPTION
            // 
            this.cboMIHARAI_OPTION.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Disable;
            this.cboMIHARAI_OPTION.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft;
            this.cboMIHARAI_OPTION.DropDown.AllowResize = false;
            this.cboMIHARAI_OPTION.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboMIHARAI_OPTION.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Flat;
            this.cboMIHARAI_OPTION.ImeMode = System.Windows.Forms.ImeMode.Disable;
            subItem9.Value = "しない";
            listItem9.SubItems.AddRange(new GrapeCity.Win.Editors.SubItem[] {
            subItem9});
            listItem9.Tag = "0";
            subItem10.Value = "する";
            listItem10.SubItems.AddRange(new GrapeCity.Win.Editors.SubItem[] {
            subItem10});
            listItem10.Tag = "1";
            this.cboMIHARAI_OPTION.Items.AddRange(new GrapeCity.Win.Editors.ListItem[] {
            listItem9,
            listItem10});
            this.cboMIHARAI_OPTION.ListHeaderPane.Visible = false;
            this.cboMIHARAI_OPTION.Location = new System.Drawing.Point(221, 52);
            this.cboMIHARAI_OPTION.Name = "cboMIHARAI_OPTION";
            this.cboMIHARAI_OPTION.Padding = new System.Windows.Forms.Padding(1, 0, 1, 1);
            this.cboMIHARAI_OPTION.Size = new System.Drawing.Size(120, 19);
            this.cboMIHARAI_OPTION.TabIndex = 10;
            // 
            // lblFB_HIKI_NYUKIN_OPTION
            // 
            this.lblFB_HIKI_NYUKIN_OPTION.AutoSize = true;
            this.lblFB_HIKI_NYUKIN_OPTION.Location = new System.Drawing.Point(347, 77);
            this.lblFB_HIKI_NYUKIN_OPTION.Name = "lblFB_HIKI_NYUKIN_OPTION";
            this.lblFB_HIKI_NYUKIN_OPTION.Size = new System.Drawing.Size(35, 13);
            this.lblFB_HIKI_NYUKIN_OPTION.TabIndex = 14;
            this.lblFB_HIKI_NYUKIN_OPTION.Text = "説明";
            // 
            // lblMIHARAI_OPTION
            // 
            this.lblMIHARAI_OPTION.AutoSize = true;
            this.lblMIHARAI_OPTION.Location = new System.Drawing.Point(347, 55);
            this.lblMIHARAI_OPTION.Name = "lblMIHARAI_OPTION";
            this.lblMIHARAI_OPTION.Size = new System.Drawing.Size(35, 13);
            this.lblMIHARAI_OPTION.TabIndex = 14;
            this.lblMIHARAI_OPTION.Text = "説明";
            // 
            // lblTitleFB_HIKI_NYUKIN_OPTION
            // 
            this.lblTitleFB_HIKI_NYUKIN_OPTION.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleFB_HIKI_NYUKIN_OPTION.Location = new System.Drawing.Point(34, 74);
            this.lblTitleFB_HIKI_NYUKIN_OPTION.Name = "lblTitleFB_HIKI_NYUKIN_OPTION";
            this.lblTitleFB_HIKI_NYUKIN_OPTION.Size = new System.Drawing.Size(186, 19);
            this.lblTitleFB_HIKI_NYUKIN_OPTION.TabIndex = 17;
            this.lblTitleFB_HIKI_NYUKIN_OPTION.Text = "FB引落・入金オプション";
            this.lblTitleFB_HIKI_NYUKIN_OPTION.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblTitleMIHARAI_OPTION
            // 
            this.lblTitleMIHARAI_OPTION.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.lblTitleMIHARAI_OPTION.Location = new System.Drawing.Point(34, 52);
            this.lblTitleMIHARAI_OPTION.Name = "lblTitleMIHARAI_OPTION";
            this.lblTitleMIHARAI_OPTION.Size = new System.Drawing.Size(186, 19);
            this.lblTitleMIHARAI_OPTION.TabIndex = 17;
            this.lblTitleMIHARAI_OPTION.Text = "未払金オプション";
            this.lblTitleMIHARAI_OPTION.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // spdHyoji
            // 
            this.spdHyoji.AccessibleDescription = "FpSpread2, Sheet1, Row 0, Column 0, SEIQ_SIM_YMD";
            this.spdHyoji.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(240)))), ((int)(((byte)(245)))), ((int)(((byte)(240)))));
            this.spdHyoji.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.spdHyoji.Location = new System.Drawing.Point(30, 226);
            this.spdHyoji.Name = "spdHyoji";
            this.spdHyoji.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.spdHyoji.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] {
            this.spdHyoji_Sheet1});
            this.spdHyoji.Size = new System.Drawing.Size(737, 344);
            this.spdHyoji.TabIndex = 0;
            this.spdHyoji.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never;
            this.spdHyoji.Visible = false;
            // 
            // spdHyoji_Sheet1
            // 
            this.spdHyoji_Sheet1.Reset();
            this.spdHyoji_Sheet1.SheetName = "Sheet1";
            // Formulas and custom names must be loaded with R1C1 reference style
            this.spdHyoji_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1;
            this.spdHyoji_Sheet1.RowCount = 4;
            this.spdHyoji_Sheet1.ActiveSkin = new FarPoint.Win.Spread.SheetSkin("FKCommonSkin", System.Drawing.SystemColors.AppWorkspace, System.Drawing.Color.White, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(153)))), ((int)(((byte)(153))))), FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187))))), System.Drawing.Color.Empty, System.Drawing.Color.Black, System.Drawing.Color.Empty, System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(51)))), ((int)(((byte)(51))))), System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, false, false, false, false, false, true, false, true, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault");
            this.spdHyoji_Sheet1.Cells.Get(0, 0).Value = "SEIQ_SIM_YMD";
            this.spdHyoji_Sheet1.Cells.Get(1, 0).Value = "SHA_SIM_YMD";
            this.spdHyoji_Sheet1.Cells.Get(2, 0).Value = "DLT_LOG_YMD";
            this.spdHyoji_Sheet1.Cells.Get(3, 0).Value = "DLT_SETL_YMD";
            this.spdHyoji_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.ColumnFooter.DefaultStyle.BackColor = System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.ColumnFooter.DefaultStyle.ForeColor = System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.ColumnFooter.DefaultStyle.Locked = false;
            this.spdHyoji_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault";
            this.spdHyoji_Sheet1.ColumnFooter.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.ColumnFooterSheetCornerStyle.BackColor = System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.ColumnFooterSheetCornerStyle.ForeColor = System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.ColumnFooterSheetCornerStyle.Locked = false;
            this.spdHyoji_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault";
            this.spdHyoji_Sheet1.ColumnFooterSheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "運用設定キー";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "項目名";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "設定値（非表示）";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "設定値";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "変更後の設定値（非表示）";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 5).Value = "説明";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 6).Value = "変更可否";
            this.spdHyoji_Sheet1.ColumnHeader.Cells.Get(0, 7).Value = "設定画面表示可否";
            this.spdHyoji_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdHyoji_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.spdHyoji_Sheet1.ColumnHeader.DefaultStyle.Locked = false;
            this.spdHyoji_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault";
            this.spdHyoji_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.ColumnHeader.Rows.Get(0).Height = 19.0f;
            this.spdHyoji_Sheet1.Columns.Get(0).Label = "運用設定キー";
            this.spdHyoji_Sheet1.Columns.Get(0).Width = 214.0f;
            this.spdHyoji_Sheet1.Columns.Get(1).Label = "項目名";
            this.spdHyoji_Sheet1.Columns.Get(1).Width = 232.0f;
            this.spdHyoji_Sheet1.Columns.Get(3).Label = "設定値";
            this.spdHyoji_Sheet1.Columns.Get(3).Width = 175.0f;
            this.spdHyoji_Sheet1.Columns.Get(5).Label = "説明";
            this.spdHyoji_Sheet1.Columns.Get(5).Width = 643.0f;
            this.spdHyoji_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White;
            this.spdHyoji_Sheet1.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.spdHyoji_Sheet1.DefaultStyle.Locked = false;
            this.spdHyoji_Sheet1.DefaultStyle.Parent = "DataAreaDefault";
            this.spdHyoji_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.FilterBar.DefaultStyle.Locked = false;
            this.spdHyoji_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced";
            this.spdHyoji_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.Color.Empty;
            this.spdHyoji_Sheet1.FilterBarHeaderStyle.Locked = false;
            this.spdHyoji_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced";
            this.spdHyoji_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Off;
            this.spdHyoji_Sheet1.Protect = true;
            this.spdHyoji_Sheet1.RowHeader.Columns.Default.Resizable = false;
            this.spdHyoji_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdHyoji_Sheet1.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black;
            this.spdHyoji_Sheet1.RowHeader.DefaultStyle.Locked = false;
            this.spdHyoji_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault";
            this.spdHyoji_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(153)))), ((int)(((byte)(221)))), ((int)(((byte)(187)))));
            this.spdHyoji_Sheet1.SheetCornerStyle.ForeColor = System.Drawing.Color.Black;
            this.spdHyoji_Sheet1.SheetCornerStyle.Locked = false;
            this.spdHyoji_Sheet1.SheetCornerStyle.Parent = "HeaderDefault";
            this.spdHyoji_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.VisualStyles = FarPoint.Win.VisualStyles.Auto;
            this.spdHyoji_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1;
            // 
            // pnlSetumei
            // 
            this.pnlSetumei.Controls.Add(this.lblSetumei);
            this.pnlSetumei.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlSetumei.Location = new System.Drawing.Point(0, 458);
            this.pnlSetumei.Name = "pnlSetumei";
            this.pnlSetumei.Size = new System.Drawing.Size(788, 28);
            this.pnlSetumei.TabIndex = 24;
            // 
            // lblSetumei
            // 
            this.lblSetumei.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblSetumei.Font = new System.Drawing.Font("ＭＳ ゴシック", 9.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.lblSetumei.Location = new System.Drawing.Point(0, 0);
            this.lblSetumei.Name = "lblSetumei";
            this.lblSetumei.Size = new System.Drawing.Size(788, 28);
            this.lblSetumei.TabIndex = 47;
            this.lblSetumei.Text = "項目説明文";
            this.lblSetumei.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // FRM_C15_001
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7.0f, 13.0f);
            this.ClientSize = new System.Drawing.Size(792, 566);
            this.Name = "FRM_C15_001";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.pnlFoot.ResumeLayout(false);
            this.pnlTitle.ResumeLayout(false);
            this.pnlTitle.PerformLayout();
            this.pnl1.ResumeLayout(false);
            this.pnlSentaku.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.FpSpread1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SheetView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtDummy)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.spdMain)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.spdMain_Sheet1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtItiranDate)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboItiranCombo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtItiranStr)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtItiranNum)).EndInit();
            this.pnlDefault.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.txtItiranPass)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtItiranMstCd)).EndInit();
            this.pnlKaikei.ResumeLayout(false);
            this.grpBugyo.ResumeLayout(false);
            this.pnlBugyo21.ResumeLayout(false);
            this.pnlBugyo21.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_21_WAREKI_HOSEI)).EndInit();
            this.pnlBugyoI.ResumeLayout(false);
            this.pnlBugyoI.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_DENNO)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_KMK_CD)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_TORSK_CD)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_HJO_CD)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtBUGYO_I_KETA_BMN_CD)).EndInit();
            this.Panel1.ResumeLayout(false);
            this.Panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cboKAIKEI_SOFT)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboTENKIKYOKA_KBN)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboAKAKUROTENKI_KBN)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboSIWAKE_BMN)).EndInit();
            this.pnlHyoji.ResumeLayout(false);
            this.pnlHyoji.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtFAQ_UserId)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtFAQ_VerNo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboFB_HIKI_NYUKIN_OPTION)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboMIHARAI_OPTION)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.spdHyoji)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.spdHyoji_Sheet1)).EndInit();
            this.pnlSetumei.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}

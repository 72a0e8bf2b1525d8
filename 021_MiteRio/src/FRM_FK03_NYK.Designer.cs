using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    partial class FRM_FK03_NYK
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private static readonly Color TitleColor = Color.FromArgb(153, 221, 187);
        private static readonly Color ButtonColor = Color.FromArgb(51, 153, 153);

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(FRM_FK03_NYK));
            var cellTypeChgYmd = new FarPoint.Win.Spread.CellType.DateTimeCellType();
            var cellTypeKin = new FarPoint.Win.Spread.CellType.CurrencyCellType();
            this.pnlFoot = new Panel();
            this.btnAll = new Button();
            this.btnNone = new Button();
            this.btnSelect = new Button();
            this.btnCancel = new Button();
            this.pnl1 = new Panel();
            this.grpKekka = new GroupBox();
            this.spd1 = new FarPoint.Win.Spread.FpSpread();
            this.spd1_Main = new FarPoint.Win.Spread.SheetView();
            this.btnSyousai = new Button();
            this.grpJoken2 = new GroupBox();
            this.pnlJoken2 = new Panel();
            this.grpJoken1 = new GroupBox();
            this.pnlJoken1 = new Panel();
            this.txtDenYmd_Fr = new Ctl_GcColorDate(this.components);
            this.txtDenYmd_To = new Ctl_GcColorDate(this.components);
            this.txtDenNo_Fr = new Ctl_GcColorText(this.components);
            this.txtDenNo_To = new Ctl_GcColorText(this.components);
            this.txtTokskCd = new Ctl_GcCdBox(this.components);
            this.lblTokskRm = new Label();
            this.txtLastChgYmd_Fr = new Ctl_GcColorDate(this.components);
            this.lblLogData_Title = new Label();
            this.pnlLogData = new Panel();
            this.radLogData_Include = new Ctl_ColorRadio();
            this.radLogData_Declude = new Ctl_ColorRadio();
            this.btnSearch = new Button();
            this.pnlSortField = new Panel();
            this.radSortField_DenYmd = new Ctl_ColorRadio();
            this.radSortField_DenNo = new Ctl_ColorRadio();
            this.radSortField_ChgYmd = new Ctl_ColorRadio();
            this.pnlSortOrder = new Panel();
            this.radSortOrder_Desc = new Ctl_ColorRadio();
            this.radSortOrder_Asc = new Ctl_ColorRadio();
            this.lblSrsrchTop = new Label();
            this.btnJokenInit = new Button();
            this.cboJigyou = new Ctl_GcColorCombo(this.components);
            this.txtBukaCd = new Ctl_GcCdBox(this.components);
            this.lblBukaRm = new Label();
            this.txtTanCd = new Ctl_GcCdBox(this.components);
            this.lblTanRm = new Label();
            this.txtInpmanCd = new Ctl_GcCdBox(this.components);
            this.lblInpmanRm = new Label();
            this.txtTekiNm_Like = new Ctl_GcColorText(this.components);
            this.txtBikou_Like = new Ctl_GcColorText(this.components);
            this.cboDenku = new Ctl_GcColorCombo(this.components);
            this.cboKoza = new Ctl_GcColorCombo(this.components);
            this.txtTegNo = new Ctl_GcColorText(this.components);
            this.txtTegYmd = new Ctl_GcColorDate(this.components);
            this.pnlCheckMk = new Panel();
            this.radCheckMk_Any = new Ctl_ColorRadio();
            this.radCheckMk_On = new Ctl_ColorRadio();
            this.radCheckMk_Off = new Ctl_ColorRadio();
            this.GcShortcut1 = new GrapeCity.Win.Editors.GcShortcut(this.components);
            this.pnlFoot.SuspendLayout();
            this.pnl1.SuspendLayout();
            this.grpKekka.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.spd1).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.spd1_Main).BeginInit();
            this.grpJoken2.SuspendLayout();
            this.pnlJoken2.SuspendLayout();
            this.grpJoken1.SuspendLayout();
            this.pnlJoken1.SuspendLayout();
            this.SuspendLayout();
            //
            // pnlFoot: 全選択・全解除（複数選択のとき）、選択、キャンセル
            //
            this.pnlFoot.Controls.AddRange(new Control[] { this.btnAll, this.btnNone, this.btnSelect, this.btnCancel });
            this.pnlFoot.Dock = DockStyle.Bottom;
            this.pnlFoot.Location = new Point(0, 529);
            this.pnlFoot.Name = "pnlFoot";
            this.pnlFoot.Size = new Size(792, 34);
            this.pnlFoot.TabIndex = 2;
            FuncButton(this.btnAll, "btnAll", "全選択(Alt+A)", 3, 3, 117, 27, 0);
            FuncButton(this.btnNone, "btnNone", "全解除(Alt+C)", 126, 3, 117, 27, 1);
            FuncButton(this.btnSelect, "btnSelect", "選択(F5)", 549, 3, 117, 27, 2);
            FuncButton(this.btnCancel, "btnCancel", "ｷｬﾝｾﾙ(Esc)", 672, 3, 117, 27, 3);
            this.btnSelect.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnCancel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            //
            // pnl1: 検索条件、詳細条件、検索結果
            //
            this.pnl1.Controls.Add(this.grpKekka);
            this.pnl1.Controls.Add(this.btnSyousai);
            this.pnl1.Controls.Add(this.grpJoken2);
            this.pnl1.Controls.Add(this.grpJoken1);
            this.pnl1.Dock = DockStyle.Fill;
            this.pnl1.Name = "pnl1";
            this.pnl1.Size = new Size(792, 529);
            this.pnl1.TabIndex = 1;
            //
            // grpJoken1: 検索条件
            //
            this.grpJoken1.Controls.Add(this.pnlJoken1);
            this.grpJoken1.Dock = DockStyle.Top;
            this.grpJoken1.Name = "grpJoken1";
            this.grpJoken1.Size = new Size(792, 162);
            this.grpJoken1.TabIndex = 0;
            this.grpJoken1.TabStop = false;
            this.grpJoken1.Text = "検索条件";
            this.pnlJoken1.Dock = DockStyle.Fill;
            this.pnlJoken1.Location = new Point(3, 16);
            this.pnlJoken1.Name = "pnlJoken1";
            this.pnlJoken1.Size = new Size(786, 143);
            this.pnlJoken1.TabIndex = 0;
            TitleLabel(this.pnlJoken1, "伝票日付", 6, 4);
            DateBox(this.txtDenYmd_Fr, "txtDenYmd_Fr", 86, 4, 1);
            TildeLabel(this.pnlJoken1, 185, 4);
            DateBox(this.txtDenYmd_To, "txtDenYmd_To", 206, 4, 2);
            TitleLabel(this.pnlJoken1, "伝票No", 6, 28);
            NoBox(this.txtDenNo_Fr, "txtDenNo_Fr", 86, 28, 3);
            TildeLabel(this.pnlJoken1, 185, 28);
            NoBox(this.txtDenNo_To, "txtDenNo_To", 206, 28, 4);
            TitleLabel(this.pnlJoken1, "得意先", 6, 52);
            CdBox(this.txtTokskCd, "txtTokskCd", Ctl_GcCdBox.CdBoxMstType.Toksk, this.lblTokskRm, 86, 52, 70, 5);
            RmLabel(this.lblTokskRm, "lblTokskRm", 160, 52, 200);
            TitleLabel(this.pnlJoken1, "最終更新日", 6, 76);
            DateBox(this.txtLastChgYmd_Fr, "txtLastChgYmd_Fr", 86, 76, 6);
            TextLabel(this.pnlJoken1, "以降", 185, 76);
            this.lblLogData_Title.BackColor = TitleColor;
            this.lblLogData_Title.Location = new Point(250, 76);
            this.lblLogData_Title.Name = "lblLogData_Title";
            this.lblLogData_Title.Size = new Size(80, 19);
            this.lblLogData_Title.Text = "削除伝票";
            this.lblLogData_Title.TextAlign = ContentAlignment.MiddleCenter;
            RadioPanel(this.pnlLogData, "pnlLogData", 330, 76, 170, 9);
            Radio(this.pnlLogData, this.radLogData_Include, "radLogData_Include", "含める", 4, 0, 76, 0);
            Radio(this.pnlLogData, this.radLogData_Declude, "radLogData_Declude", "含めない", 84, 0, 82, 1);
            this.pnlJoken1.Controls.AddRange(new Control[] { this.txtDenYmd_Fr, this.txtDenYmd_To, this.txtDenNo_Fr, this.txtDenNo_To,
                this.txtTokskCd, this.lblTokskRm, this.txtLastChgYmd_Fr, this.lblLogData_Title, this.pnlLogData,
                this.btnSearch, this.pnlSortField, this.pnlSortOrder, this.lblSrsrchTop, this.btnJokenInit });
            FuncButton(this.btnSearch, "btnSearch", "検索(F1)", 648, 2, 135, 26, 12);
            this.btnSearch.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            RadioPanel(this.pnlSortField, "pnlSortField", 578, 32, 205, 10);
            this.pnlSortField.Height = 42;
            this.pnlSortField.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            Radio(this.pnlSortField, this.radSortField_DenYmd, "radSortField_DenYmd", "伝票日付・伝票No順", 4, 0, 190, 0);
            Radio(this.pnlSortField, this.radSortField_DenNo, "radSortField_DenNo", "伝票No順", 4, 20, 90, 1);
            Radio(this.pnlSortField, this.radSortField_ChgYmd, "radSortField_ChgYmd", "更新日付順", 96, 20, 104, 2);
            RadioPanel(this.pnlSortOrder, "pnlSortOrder", 578, 76, 205, 11);
            this.pnlSortOrder.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            Radio(this.pnlSortOrder, this.radSortOrder_Desc, "radSortOrder_Desc", "降順", 4, 0, 90, 0);
            Radio(this.pnlSortOrder, this.radSortOrder_Asc, "radSortOrder_Asc", "昇順", 96, 0, 90, 1);
            this.lblSrsrchTop.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.lblSrsrchTop.Location = new Point(578, 99);
            this.lblSrsrchTop.Name = "lblSrsrchTop";
            this.lblSrsrchTop.Size = new Size(205, 16);
            FuncButton(this.btnJokenInit, "btnJokenInit", "条件初期化(&I)", 648, 119, 135, 22, 13);
            this.btnJokenInit.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            //
            // btnSyousai: 詳細条件の表示・非表示
            //
            FuncButton(this.btnSyousai, "btnSyousai", "＋(F8)", 80, 160, 61, 22, 2);
            //
            // grpJoken2: 詳細条件
            //
            this.grpJoken2.Controls.Add(this.pnlJoken2);
            this.grpJoken2.Dock = DockStyle.Top;
            this.grpJoken2.Location = new Point(0, 162);
            this.grpJoken2.Name = "grpJoken2";
            this.grpJoken2.Size = new Size(792, 156);
            this.grpJoken2.TabIndex = 3;
            this.grpJoken2.TabStop = false;
            this.grpJoken2.Text = "詳細条件";
            this.pnlJoken2.Dock = DockStyle.Fill;
            this.pnlJoken2.Location = new Point(3, 16);
            this.pnlJoken2.Name = "pnlJoken2";
            this.pnlJoken2.Size = new Size(786, 137);
            this.pnlJoken2.TabIndex = 0;
            Panel line;
            line = JokenLine(6, new Control[] { this.pnlCheckMk });
            TitleLabel(line, "チェック", 6, 1);
            RadioPanel(this.pnlCheckMk, "pnlCheckMk", 86, 1, 200, 1);
            Radio(this.pnlCheckMk, this.radCheckMk_Any, "radCheckMk_Any", "すべて", 4, 0, 66, 0);
            Radio(this.pnlCheckMk, this.radCheckMk_On, "radCheckMk_On", "あり", 72, 0, 60, 1);
            Radio(this.pnlCheckMk, this.radCheckMk_Off, "radCheckMk_Off", "なし", 134, 0, 60, 2);
            line = JokenLine(5, new Control[] { this.txtTegNo, this.txtTegYmd });
            TitleLabel(line, "手形No", 6, 1);
            TextBox(this.txtTegNo, "txtTegNo", 86, 1, 160, 20, 1);
            TitleLabel(line, "手形期日", 300, 1);
            DateBox(this.txtTegYmd, "txtTegYmd", 380, 1, 2);
            line = JokenLine(4, new Control[] { this.cboDenku, this.cboKoza });
            TitleLabel(line, "入金区分", 6, 1);
            Combo(this.cboDenku, "cboDenku", 86, 1, 1);
            TitleLabel(line, "口座", 300, 1);
            Combo(this.cboKoza, "cboKoza", 380, 1, 2);
            line = JokenLine(3, new Control[] { this.txtTekiNm_Like, this.txtBikou_Like });
            TitleLabel(line, "摘要", 6, 1);
            TextBox(this.txtTekiNm_Like, "txtTekiNm_Like", 86, 1, 160, 60, 1);
            TextLabel(line, "を含む", 250, 1);
            TitleLabel(line, "備考", 300, 1);
            TextBox(this.txtBikou_Like, "txtBikou_Like", 380, 1, 160, 60, 2);
            TextLabel(line, "を含む", 544, 1);
            line = JokenLine(2, new Control[] { this.txtTanCd, this.lblTanRm, this.txtInpmanCd, this.lblInpmanRm });
            TitleLabel(line, "担当者", 6, 1);
            CdBox(this.txtTanCd, "txtTanCd", Ctl_GcCdBox.CdBoxMstType.Tanto, this.lblTanRm, 86, 1, 54, 1);
            RmLabel(this.lblTanRm, "lblTanRm", 144, 1, 150);
            TitleLabel(line, "入力者", 300, 1);
            CdBox(this.txtInpmanCd, "txtInpmanCd", Ctl_GcCdBox.CdBoxMstType.Tanto, this.lblInpmanRm, 380, 1, 54, 2);
            RmLabel(this.lblInpmanRm, "lblInpmanRm", 438, 1, 150);
            line = JokenLine(1, new Control[] { this.cboJigyou, this.txtBukaCd, this.lblBukaRm });
            TitleLabel(line, "事業所", 6, 1);
            Combo(this.cboJigyou, "cboJigyou", 86, 1, 1);
            TitleLabel(line, "部課", 300, 1);
            CdBox(this.txtBukaCd, "txtBukaCd", Ctl_GcCdBox.CdBoxMstType.Buka, this.lblBukaRm, 380, 1, 54, 2);
            RmLabel(this.lblBukaRm, "lblBukaRm", 438, 1, 150);
            //
            // grpKekka: 検索結果
            //
            this.grpKekka.Controls.Add(this.spd1);
            this.grpKekka.Dock = DockStyle.Fill;
            this.grpKekka.Location = new Point(0, 318);
            this.grpKekka.Name = "grpKekka";
            this.grpKekka.Size = new Size(792, 211);
            this.grpKekka.TabIndex = 4;
            this.grpKekka.TabStop = false;
            this.grpKekka.Text = "検索結果";
            this.spd1.Dock = DockStyle.Fill;
            this.spd1.Location = new Point(3, 16);
            this.spd1.Name = "spd1";
            this.spd1.Size = new Size(786, 192);
            this.spd1.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] { this.spd1_Main });
            this.spd1.TabIndex = 0;
            this.spd1_Main.SheetName = "Main";
            this.spd1_Main.ColumnCount = 9;
            this.spd1_Main.RowCount = 0;
            this.spd1_Main.ColumnHeader.DefaultStyle.BackColor = TitleColor;
            this.spd1_Main.RowHeader.DefaultStyle.BackColor = TitleColor;
            this.spd1_Main.Rows.Default.Height = 20;
            this.spd1_Main.FrozenColumnCount = 2;
            SpdColumn(0, "削除", 45, FarPoint.Win.Spread.CellHorizontalAlignment.Center);
            SpdColumn(1, "伝票No", 80, FarPoint.Win.Spread.CellHorizontalAlignment.Right);
            SpdColumn(2, "伝票日付", 90, FarPoint.Win.Spread.CellHorizontalAlignment.Center);
            SpdColumn(3, "得意先ｺｰﾄﾞ", 90, FarPoint.Win.Spread.CellHorizontalAlignment.Left);
            SpdColumn(4, "得意先名", 180, FarPoint.Win.Spread.CellHorizontalAlignment.Left);
            SpdColumn(5, "入金額", 100, FarPoint.Win.Spread.CellHorizontalAlignment.Right);
            SpdColumn(6, "担当者略名", 85, FarPoint.Win.Spread.CellHorizontalAlignment.Left);
            SpdColumn(7, "入力者略名", 85, FarPoint.Win.Spread.CellHorizontalAlignment.Left);
            SpdColumn(8, "最終更新日時", 140, FarPoint.Win.Spread.CellHorizontalAlignment.Center);
            cellTypeKin.DecimalPlaces = 0;
            cellTypeKin.ShowCurrencySymbol = false;
            cellTypeKin.ShowSeparator = true;
            this.spd1_Main.Columns.Get(5).CellType = cellTypeKin;
            cellTypeChgYmd.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined;
            cellTypeChgYmd.UserDefinedFormat = "yyyy/MM/dd HH:mm:ss";
            this.spd1_Main.Columns.Get(8).CellType = cellTypeChgYmd;
            this.spd1.CellDoubleClick += new FarPoint.Win.Spread.CellClickEventHandler(this.spd1_CellDoubleClick);
            this.spd1.KeyDown += new KeyEventHandler(this.spd1_KeyDown);
            //
            // events
            //
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            this.btnSyousai.Click += new System.EventHandler(this.btnSyousai_Click);
            this.btnJokenInit.Click += new System.EventHandler(this.btnJokenInit_Click);
            this.btnAll.Click += new System.EventHandler(this.btnAll_Click);
            this.btnNone.Click += new System.EventHandler(this.btnNone_Click);
            this.btnSelect.Click += new System.EventHandler(this.btnSelect_Click);
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            this.txtInpmanCd.KeyDown += new KeyEventHandler(this.txtInpmanCd_KeyDown);
            this.cboJigyou.KeyDown += new KeyEventHandler(this.cboUnEditableFirstBlank_KeyDown);
            this.cboDenku.KeyDown += new KeyEventHandler(this.cboUnEditableFirstBlank_KeyDown);
            this.cboKoza.KeyDown += new KeyEventHandler(this.cboUnEditableFirstBlank_KeyDown);
            //
            // FRM_FK03_NYK
            //
            this.AutoScaleDimensions = new SizeF(7F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.FromArgb(240, 245, 240);
            this.ClientSize = new Size(792, 563);
            this.Controls.Add(this.pnl1);
            this.Controls.Add(this.pnlFoot);
            this.Font = new Font("ＭＳ ゴシック", 9.75F, FontStyle.Regular, GraphicsUnit.Point, 128);
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.KeyPreview = true;
            this.MinimizeBox = false;
            this.MinimumSize = new Size(800, 490);
            this.Name = "FRM_FK03_NYK";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.Manual;
            this.Text = C_GAMEN_NAME;
            this.Load += new System.EventHandler(this.FRM_FK03_NYK_Load);
            this.KeyDown += new KeyEventHandler(this.FRM_FK03_NYK_KeyDown);
            this.FormClosing += new FormClosingEventHandler(this.FRM_FK03_NYK_FormClosing);
            this.Disposed += new System.EventHandler(this.FRM_FK03_NYK_Disposed);
            this.pnlFoot.ResumeLayout(false);
            this.pnl1.ResumeLayout(false);
            this.grpKekka.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this.spd1).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.spd1_Main).EndInit();
            this.grpJoken2.ResumeLayout(false);
            this.pnlJoken2.ResumeLayout(false);
            this.grpJoken1.ResumeLayout(false);
            this.pnlJoken1.ResumeLayout(false);
            this.pnlJoken1.PerformLayout();
            this.ResumeLayout(false);
        }

        private static void TitleLabel(Control PI_Parent, string PI_Text, int PI_X, int PI_Y)
        {
            PI_Parent.Controls.Add(new Label { BackColor = TitleColor, Location = new Point(PI_X, PI_Y), Size = new Size(80, 19), Text = PI_Text, TextAlign = ContentAlignment.MiddleCenter });
        }

        private static void TextLabel(Control PI_Parent, string PI_Text, int PI_X, int PI_Y)
        {
            PI_Parent.Controls.Add(new Label { AutoSize = true, Location = new Point(PI_X, PI_Y + 3), Text = PI_Text });
        }

        private static void TildeLabel(Control PI_Parent, int PI_X, int PI_Y)
        {
            TextLabel(PI_Parent, "～", PI_X, PI_Y);
        }

        private static void RmLabel(Label PI_Lbl, string PI_Name, int PI_X, int PI_Y, int PI_W)
        {
            PI_Lbl.Location = new Point(PI_X, PI_Y);
            PI_Lbl.Name = PI_Name;
            PI_Lbl.Size = new Size(PI_W, 19);
            PI_Lbl.TextAlign = ContentAlignment.MiddleLeft;
        }

        private static void FuncButton(Button PI_Btn, string PI_Name, string PI_Text, int PI_X, int PI_Y, int PI_W, int PI_H, int PI_Tab)
        {
            PI_Btn.BackColor = ButtonColor;
            PI_Btn.ForeColor = Color.White;
            PI_Btn.UseVisualStyleBackColor = false;
            PI_Btn.Location = new Point(PI_X, PI_Y);
            PI_Btn.Name = PI_Name;
            PI_Btn.Size = new Size(PI_W, PI_H);
            PI_Btn.TabIndex = PI_Tab;
            PI_Btn.Text = PI_Text;
        }

        private static void DateBox(Ctl_GcColorDate PI_Ctl, string PI_Name, int PI_X, int PI_Y, int PI_Tab)
        {
            PI_Ctl.Location = new Point(PI_X, PI_Y);
            PI_Ctl.Name = PI_Name;
            PI_Ctl.Size = new Size(95, 19);
            PI_Ctl.TabIndex = PI_Tab;
            PI_Ctl.HighlightText = GrapeCity.Win.Editors.HighlightText.All;
            PI_Ctl.ImeMode = ImeMode.Disable;
            PI_Ctl.orgMinValue = "1901/01/01";
            PI_Ctl.orgMaxValue = "2999/12/31";
            PI_Ctl.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.SelectResetText;
        }

        private static void NoBox(Ctl_GcColorText PI_Ctl, string PI_Name, int PI_X, int PI_Y, int PI_Tab)
        {
            TextBox(PI_Ctl, PI_Name, PI_X, PI_Y, 95, 9, PI_Tab);
            PI_Ctl.Format = "9";
            PI_Ctl.ImeMode = ImeMode.Disable;
        }

        private static void TextBox(Ctl_GcColorText PI_Ctl, string PI_Name, int PI_X, int PI_Y, int PI_W, int PI_Max, int PI_Tab)
        {
            PI_Ctl.Location = new Point(PI_X, PI_Y);
            PI_Ctl.MaxLength = PI_Max;
            PI_Ctl.Name = PI_Name;
            PI_Ctl.Size = new Size(PI_W, 19);
            PI_Ctl.TabIndex = PI_Tab;
        }

        private static void Combo(Ctl_GcColorCombo PI_Ctl, string PI_Name, int PI_X, int PI_Y, int PI_Tab)
        {
            PI_Ctl.DropDownStyle = ComboBoxStyle.DropDownList;
            PI_Ctl.Location = new Point(PI_X, PI_Y);
            PI_Ctl.Name = PI_Name;
            PI_Ctl.Size = new Size(150, 19);
            PI_Ctl.TabIndex = PI_Tab;
        }

        private static void CdBox(Ctl_GcCdBox PI_Ctl, string PI_Name, Ctl_GcCdBox.CdBoxMstType PI_Mst, Label PI_Rm, int PI_X, int PI_Y, int PI_W, int PI_Tab)
        {
            PI_Ctl.Location = new Point(PI_X, PI_Y);
            PI_Ctl.Name = PI_Name;
            PI_Ctl.Size = new Size(PI_W, 19);
            PI_Ctl.TabIndex = PI_Tab;
            PI_Ctl.ImeMode = ImeMode.Disable;
            PI_Ctl.orgTargetMaster = PI_Mst;
            PI_Ctl.orgLabelRm = PI_Rm;
            PI_Ctl.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll;
            PI_Ctl.orgNeedKeyDownSansyo = true;
            PI_Ctl.orgNeedValidCheck = true;
            PI_Ctl.orgInvalidCdClear = true;
        }

        private static void RadioPanel(Panel PI_Pnl, string PI_Name, int PI_X, int PI_Y, int PI_W, int PI_Tab)
        {
            PI_Pnl.BorderStyle = BorderStyle.FixedSingle;
            PI_Pnl.Location = new Point(PI_X, PI_Y);
            PI_Pnl.Name = PI_Name;
            PI_Pnl.Size = new Size(PI_W, 21);
            PI_Pnl.TabIndex = PI_Tab;
        }

        private static void Radio(Panel PI_Pnl, Ctl_ColorRadio PI_Rad, string PI_Name, string PI_Text, int PI_X, int PI_Y, int PI_W, int PI_Tab)
        {
            PI_Rad.Location = new Point(PI_X, PI_Y);
            PI_Rad.Name = PI_Name;
            PI_Rad.Size = new Size(PI_W, 19);
            PI_Rad.TabIndex = PI_Tab;
            PI_Rad.Text = PI_Text;
            PI_Pnl.Controls.Add(PI_Rad);
        }

        /// <summary>Line PI_No (1 at the top) of the detail conditions, docked in reverse so it lands in its place.</summary>
        private Panel JokenLine(int PI_No, Control[] PI_Ctls)
        {
            var pnl = new Panel { Dock = DockStyle.Top, Location = new Point(0, (PI_No - 1) * 22), Name = "pnlJoken2Line_" + PI_No, Size = new Size(786, 22), TabIndex = PI_No - 1 };
            pnl.Controls.AddRange(PI_Ctls);
            this.pnlJoken2.Controls.Add(pnl);
            return pnl;
        }

        private void SpdColumn(int PI_Col, string PI_Label, int PI_Width, FarPoint.Win.Spread.CellHorizontalAlignment PI_Align)
        {
            this.spd1_Main.ColumnHeader.Cells.Get(0, PI_Col).Value = PI_Label;
            this.spd1_Main.Columns.Get(PI_Col).Width = PI_Width;
            this.spd1_Main.Columns.Get(PI_Col).HorizontalAlignment = PI_Align;
            this.spd1_Main.Columns.Get(PI_Col).Locked = true;
        }

        private Panel pnlFoot;
        private Button btnAll;
        private Button btnNone;
        private Button btnSelect;
        private Button btnCancel;
        private Panel pnl1;
        private GroupBox grpKekka;
        private FarPoint.Win.Spread.FpSpread spd1;
        private FarPoint.Win.Spread.SheetView spd1_Main;
        private Button btnSyousai;
        private GroupBox grpJoken2;
        private Panel pnlJoken2;
        private GroupBox grpJoken1;
        private Panel pnlJoken1;
        private Ctl_GcColorDate txtDenYmd_Fr;
        private Ctl_GcColorDate txtDenYmd_To;
        private Ctl_GcColorText txtDenNo_Fr;
        private Ctl_GcColorText txtDenNo_To;
        private Ctl_GcCdBox txtTokskCd;
        private Label lblTokskRm;
        private Ctl_GcColorDate txtLastChgYmd_Fr;
        private Label lblLogData_Title;
        private Panel pnlLogData;
        private Ctl_ColorRadio radLogData_Include;
        private Ctl_ColorRadio radLogData_Declude;
        private Button btnSearch;
        private Panel pnlSortField;
        private Ctl_ColorRadio radSortField_DenYmd;
        private Ctl_ColorRadio radSortField_DenNo;
        private Ctl_ColorRadio radSortField_ChgYmd;
        private Panel pnlSortOrder;
        private Ctl_ColorRadio radSortOrder_Desc;
        private Ctl_ColorRadio radSortOrder_Asc;
        private Label lblSrsrchTop;
        private Button btnJokenInit;
        private Ctl_GcColorCombo cboJigyou;
        private Ctl_GcCdBox txtBukaCd;
        private Label lblBukaRm;
        private Ctl_GcCdBox txtTanCd;
        private Label lblTanRm;
        private Ctl_GcCdBox txtInpmanCd;
        private Label lblInpmanRm;
        private Ctl_GcColorText txtTekiNm_Like;
        private Ctl_GcColorText txtBikou_Like;
        private Ctl_GcColorCombo cboDenku;
        private Ctl_GcColorCombo cboKoza;
        private Ctl_GcColorText txtTegNo;
        private Ctl_GcColorDate txtTegYmd;
        private Panel pnlCheckMk;
        private Ctl_ColorRadio radCheckMk_Any;
        private Ctl_ColorRadio radCheckMk_On;
        private Ctl_ColorRadio radCheckMk_Off;
        private GrapeCity.Win.Editors.GcShortcut GcShortcut1;
    }
}

using System.Drawing;
using System.Windows.Forms;
using static MiteRio.CtlLayout;

namespace MiteRio
{
    public partial class FRM_D61_001
    {
        // 伝票指定
        internal GroupBox grpKey;
        internal Panel pnlKey;
        internal Ctl_GcColorText txtDenNo;
        internal Ctl_GcColorText txtJyuNo;
        internal Ctl_GcColorText txtKanseihinCd;
        internal Label lblKanseihinNm;
        // 基本情報（振替先）
        internal GroupBox grpHd;
        internal Panel pnlHd;
        internal Ctl_GcColorDate txtDenYmd;
        internal Ctl_GcColorText txtTanCd;
        internal Label lblTanRm;
        internal Label lblJigyouRm;
        internal Ctl_GcColorDate txtStartYmd;
        internal Ctl_GcColorDate txtEndYmd;
        internal Label lblSouko_Title;
        internal Ctl_GcColorText txtSoukoRm;
        internal Ctl_GcColorText txtLotNo;
        internal Label lblLotRenban;
        internal Ctl_GcColorDate txtSellByYmd;
        internal Ctl_GcColorNum txtSur;
        internal Ctl_GcColorNum txtJur;
        internal Label lblJurTani;
        internal Ctl_GcColorCombo cboTaniNm;
        internal Label lblKikaku_Title;
        internal Ctl_GcColorText txtKikaku;
        internal Ctl_GcColorNum txtTanka;
        internal Label lblKin;
        internal Ctl_GcColorText txtBikou;
        internal Ctl_GcColorText txtJyuNo_Hd;
        internal Label lblJLineNo_Hd;
        internal Label lblNoukiYmd;
        internal Label lblJyuSur;
        internal Label lblJyuTanka;
        internal Label lblJyuKin;
        internal Ctl_GcColorText txtMemo;
        internal Label lblSetumei;
        // 明細（振替元）
        internal Panel pnlBd;
        internal FarPoint.Win.Spread.FpSpread spd1;
        internal FarPoint.Win.Spread.SheetView spd1_Main;
        internal Ctl_GcColorDate txtEditorYmd;
        internal Ctl_GcColorCombo cboEditor_Denku;
        internal Ctl_GcColorCombo cboEditor_Bikou;
        internal GrapeCity.Win.Editors.GcShortcut GcShortcut1;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.ClientSize = new Size(1240, 800);
            this.grpKey = new GroupBox();
            this.pnlKey = new Panel();
            this.txtDenNo = new Ctl_GcColorText(this.components);
            this.txtJyuNo = new Ctl_GcColorText(this.components);
            this.txtKanseihinCd = new Ctl_GcColorText(this.components);
            this.lblKanseihinNm = new Label();
            this.grpHd = new GroupBox();
            this.pnlHd = new Panel();
            this.txtDenYmd = new Ctl_GcColorDate(this.components);
            this.txtTanCd = new Ctl_GcColorText(this.components);
            this.lblTanRm = new Label();
            this.lblJigyouRm = new Label();
            this.txtStartYmd = new Ctl_GcColorDate(this.components);
            this.txtEndYmd = new Ctl_GcColorDate(this.components);
            this.lblSouko_Title = new Label();
            this.txtSoukoRm = new Ctl_GcColorText(this.components);
            this.txtLotNo = new Ctl_GcColorText(this.components);
            this.lblLotRenban = new Label();
            this.txtSellByYmd = new Ctl_GcColorDate(this.components);
            this.txtSur = new Ctl_GcColorNum(this.components);
            this.txtJur = new Ctl_GcColorNum(this.components);
            this.lblJurTani = new Label();
            this.cboTaniNm = new Ctl_GcColorCombo(this.components);
            this.lblKikaku_Title = new Label();
            this.txtKikaku = new Ctl_GcColorText(this.components);
            this.txtTanka = new Ctl_GcColorNum(this.components);
            this.lblKin = new Label();
            this.txtBikou = new Ctl_GcColorText(this.components);
            this.txtJyuNo_Hd = new Ctl_GcColorText(this.components);
            this.lblJLineNo_Hd = new Label();
            this.lblNoukiYmd = new Label();
            this.lblJyuSur = new Label();
            this.lblJyuTanka = new Label();
            this.lblJyuKin = new Label();
            this.txtMemo = new Ctl_GcColorText(this.components);
            this.lblSetumei = new Label();
            this.pnlBd = new Panel();
            this.spd1 = new FarPoint.Win.Spread.FpSpread();
            this.spd1_Main = new FarPoint.Win.Spread.SheetView();
            this.txtEditorYmd = new Ctl_GcColorDate(this.components);
            this.cboEditor_Denku = new Ctl_GcColorCombo(this.components);
            this.cboEditor_Bikou = new Ctl_GcColorCombo(this.components);
            this.GcShortcut1 = new GrapeCity.Win.Editors.GcShortcut(this.components);
            this.pnl1.SuspendLayout();
            this.SuspendLayout();
            //
            // grpKey・pnlKey（伝票指定）
            //
            this.grpKey.Text = "伝票指定";
            this.grpKey.Name = "grpKey";
            this.grpKey.Dock = DockStyle.Top;
            this.grpKey.Height = 56;
            this.grpKey.Controls.Add(this.pnlKey);
            this.pnlKey.Name = "pnlKey";
            this.pnlKey.Dock = DockStyle.Fill;
            this.pnlKey.TabIndex = 0;
            AddTitle(this.pnlKey, "伝票No", 4, 8, 56);
            Place(this.pnlKey, this.txtDenNo, "txtDenNo", 62, 6, 96, 0);
            AddTitle(this.pnlKey, "受注No", 170, 8, 56);
            Place(this.pnlKey, this.txtJyuNo, "txtJyuNo", 228, 6, 96, 1);
            AddTitle(this.pnlKey, "振替先商品", 336, 8, 80);
            Place(this.pnlKey, this.txtKanseihinCd, "txtKanseihinCd", 418, 6, 120, 2);
            PlaceLabel(this.pnlKey, this.lblKanseihinNm, "lblKanseihinNm", 542, 6, 360);
            //
            // grpHd・pnlHd（基本情報：振替先）
            //
            this.grpHd.Text = "基本情報";
            this.grpHd.Name = "grpHd";
            this.grpHd.Dock = DockStyle.Top;
            this.grpHd.Height = 232;
            this.grpHd.Controls.Add(this.pnlHd);
            this.pnlHd.Name = "pnlHd";
            this.pnlHd.Dock = DockStyle.Fill;
            this.pnlHd.TabIndex = 1;
            AddTitle(this.pnlHd, "伝票日付", 4, 6, 64);
            Place(this.pnlHd, this.txtDenYmd, "txtDenYmd", 70, 4, 100, 0);
            AddTitle(this.pnlHd, "担当者", 182, 6, 50);
            Place(this.pnlHd, this.txtTanCd, "txtTanCd", 234, 4, 60, 1);
            PlaceLabel(this.pnlHd, this.lblTanRm, "lblTanRm", 298, 4, 110);
            AddTitle(this.pnlHd, "事業所", 418, 6, 50);
            PlaceLabel(this.pnlHd, this.lblJigyouRm, "lblJigyouRm", 470, 4, 110);
            AddTitle(this.pnlHd, "出庫日", 592, 6, 50);
            Place(this.pnlHd, this.txtStartYmd, "txtStartYmd", 644, 4, 100, 2);
            AddTitle(this.pnlHd, "入庫日", 756, 6, 50);
            Place(this.pnlHd, this.txtEndYmd, "txtEndYmd", 808, 4, 100, 3);
            this.lblSouko_Title.Location = new Point(4, 32);
            this.lblSouko_Title.Size = new Size(64, 18);
            this.lblSouko_Title.Name = "lblSouko_Title";
            this.lblSouko_Title.Text = "倉庫";
            this.pnlHd.Controls.Add(this.lblSouko_Title);
            Place(this.pnlHd, this.txtSoukoRm, "txtSoukoRm", 70, 30, 140, 4);
            AddTitle(this.pnlHd, "LOTNo", 222, 32, 50);
            Place(this.pnlHd, this.txtLotNo, "txtLotNo", 274, 30, 130, 5);
            AddTitle(this.pnlHd, "LOT連番", 414, 32, 56);
            PlaceLabel(this.pnlHd, this.lblLotRenban, "lblLotRenban", 472, 30, 80);
            AddTitle(this.pnlHd, "賞味期限", 564, 32, 64);
            Place(this.pnlHd, this.txtSellByYmd, "txtSellByYmd", 630, 30, 100, 6);
            AddTitle(this.pnlHd, "数量", 4, 58, 64);
            Place(this.pnlHd, this.txtSur, "txtSur", 70, 56, 120, 7);
            AddTitle(this.pnlHd, "重量", 202, 58, 40);
            Place(this.pnlHd, this.txtJur, "txtJur", 244, 56, 120, 8);
            PlaceLabel(this.pnlHd, this.lblJurTani, "lblJurTani", 368, 56, 50);
            AddTitle(this.pnlHd, "単位", 430, 58, 40);
            Place(this.pnlHd, this.cboTaniNm, "cboTaniNm", 472, 56, 80, 9);
            this.cboTaniNm.DropDownStyle = ComboBoxStyle.DropDown;
            this.lblKikaku_Title.Location = new Point(564, 58);
            this.lblKikaku_Title.Size = new Size(64, 18);
            this.lblKikaku_Title.Name = "lblKikaku_Title";
            this.pnlHd.Controls.Add(this.lblKikaku_Title);
            Place(this.pnlHd, this.txtKikaku, "txtKikaku", 630, 56, 200, 10);
            AddTitle(this.pnlHd, "受入単価", 4, 84, 64);
            Place(this.pnlHd, this.txtTanka, "txtTanka", 70, 82, 120, 11);
            AddTitle(this.pnlHd, "受入金額", 202, 84, 64);
            PlaceLabel(this.pnlHd, this.lblKin, "lblKin", 268, 82, 120);
            this.lblKin.TextAlign = ContentAlignment.MiddleRight;
            AddTitle(this.pnlHd, "備考", 400, 84, 40);
            Place(this.pnlHd, this.txtBikou, "txtBikou", 442, 82, 300, 12);
            AddTitle(this.pnlHd, "受注No", 4, 110, 64);
            Place(this.pnlHd, this.txtJyuNo_Hd, "txtJyuNo_Hd", 70, 108, 100, 13);
            this.txtJyuNo_Hd.ReadOnly = true;
            this.txtJyuNo_Hd.TabStop = false;
            AddTitle(this.pnlHd, "行No", 182, 110, 40);
            PlaceLabel(this.pnlHd, this.lblJLineNo_Hd, "lblJLineNo_Hd", 224, 108, 50);
            AddTitle(this.pnlHd, "納期", 284, 110, 40);
            PlaceLabel(this.pnlHd, this.lblNoukiYmd, "lblNoukiYmd", 326, 108, 90);
            AddTitle(this.pnlHd, "受注数量", 428, 110, 64);
            PlaceLabel(this.pnlHd, this.lblJyuSur, "lblJyuSur", 494, 108, 100);
            AddTitle(this.pnlHd, "受注単価", 606, 110, 64);
            PlaceLabel(this.pnlHd, this.lblJyuTanka, "lblJyuTanka", 672, 108, 100);
            AddTitle(this.pnlHd, "受注金額", 784, 110, 64);
            PlaceLabel(this.pnlHd, this.lblJyuKin, "lblJyuKin", 850, 108, 120);
            foreach (Label lbl in new Label[] { this.lblJLineNo_Hd, this.lblJyuSur, this.lblJyuTanka, this.lblJyuKin })
            {
                lbl.TextAlign = ContentAlignment.MiddleRight;
            }
            AddTitle(this.pnlHd, "メモ", 4, 136, 64);
            Place(this.pnlHd, this.txtMemo, "txtMemo", 70, 134, 700, 14);
            this.txtMemo.Multiline = true;
            this.txtMemo.Height = 66;
            //
            // lblSetumei（項目の説明）
            //
            this.lblSetumei.Name = "lblSetumei";
            this.lblSetumei.Dock = DockStyle.Bottom;
            this.lblSetumei.Height = 32;
            this.lblSetumei.BorderStyle = BorderStyle.FixedSingle;
            this.lblSetumei.BackColor = Color.LightYellow;
            this.lblSetumei.TextAlign = ContentAlignment.MiddleLeft;
            //
            // pnlBd（明細：振替元）
            //
            this.pnlBd.Name = "pnlBd";
            this.pnlBd.Dock = DockStyle.Fill;
            this.pnlBd.TabIndex = 2;
            PlaceEditor(this.pnlBd, this.txtEditorYmd, "txtEditorYmd");
            PlaceEditor(this.pnlBd, this.cboEditor_Denku, "cboEditor_Denku");
            this.cboEditor_Denku.DropDownStyle = ComboBoxStyle.DropDownList;
            PlaceEditor(this.pnlBd, this.cboEditor_Bikou, "cboEditor_Bikou");
            this.spd1.Dock = DockStyle.Fill;
            this.spd1.Name = "spd1";
            this.spd1.TabIndex = 0;
            this.spd1.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] { this.spd1_Main });
            this.spd1_Main.SheetName = "Main";
            this.spd1_Main.ColumnHeader.RowCount = 2;
            this.spd1_Main.ColumnCount = 14;
            this.spd1_Main.RowHeader.Columns[0].Width = 32;
            this.spd1_Main.ColumnHeader.Cells[0, 0, 1, 13].Text = " ";
            this.spd1_Main.ColumnHeader.Cells[0, 0].RowSpan = 2;
            SetHeader(this.spd1_Main, 0, 0, "削除", 34);
            SetHeader(this.spd1_Main, 0, 1, "伝区", 80);
            SetHeader(this.spd1_Main, 0, 2, "振替元商品コード", 120);
            SetHeader(this.spd1_Main, 1, 2, "品名", 0);
            SetHeader(this.spd1_Main, 0, 3, "規格", 140);
            SetHeader(this.spd1_Main, 0, 4, "倉庫", 80);
            SetHeader(this.spd1_Main, 1, 4, "倉庫名", 0);
            SetHeader(this.spd1_Main, 0, 5, "LOTNo", 100);
            SetHeader(this.spd1_Main, 1, 5, "LOT連番", 0);
            SetHeader(this.spd1_Main, 1, 6, "賞味期限", 90);
            SetHeader(this.spd1_Main, 0, 7, "構成数量", 90);
            SetHeader(this.spd1_Main, 1, 7, "所要数量", 0);
            SetHeader(this.spd1_Main, 1, 8, "単位", 50);
            SetHeader(this.spd1_Main, 0, 9, "構成重量", 90);
            SetHeader(this.spd1_Main, 1, 9, "所要重量", 0);
            SetHeader(this.spd1_Main, 1, 10, "払出単価", 100);
            SetHeader(this.spd1_Main, 1, 11, "払出金額", 110);
            SetHeader(this.spd1_Main, 0, 12, "備考１", 160);
            SetHeader(this.spd1_Main, 1, 12, "備考２", 0);
            SetHeader(this.spd1_Main, 0, 13, "ﾏｰｸ", 40);
            this.pnlBd.Controls.Add(this.spd1);
            //
            // pnl1（上から伝票指定・基本情報・明細・説明）
            //
            this.pnl1.Controls.Add(this.pnlBd);
            this.pnl1.Controls.Add(this.lblSetumei);
            this.pnl1.Controls.Add(this.grpHd);
            this.pnl1.Controls.Add(this.grpKey);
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
            // FRM_D61_001
            //
            this.lblFrmTitle.Text = C_GAMEN_NAME;
            this.Name = "FRM_D61_001";
            this.Text = C_GAMEN_NAME;
            this.pnl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}

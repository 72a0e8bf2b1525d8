using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    public partial class FRM_D51_001
    {
        // 棚卸条件
        internal GroupBox grpHd;
        internal Panel pnlHd;
        internal Ctl_GcColorDate txtDenYmd;
        internal Ctl_GcColorText txtSoukoCd;
        internal Ctl_GcColorText txtHinBnrCd;
        internal Ctl_GcColorText txtHinCd_Fr;
        internal Ctl_GcColorText txtHinCd_To;
        internal Ctl_ColorCheck chkJogaiTyoboSurZero;
        internal Button btnHyoji;
        // 明細
        internal Panel pnlBd;
        internal FarPoint.Win.Spread.FpSpread spd1;
        internal FarPoint.Win.Spread.SheetView spd1_Main;
        internal Ctl_GcColorNum txtEditorNum;
        internal Ctl_GcColorText txtEditorStr;
        internal System.ComponentModel.BackgroundWorker bgwKousin;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.ClientSize = new Size(1120, 640);
            this.grpHd = new GroupBox();
            this.pnlHd = new Panel();
            this.txtDenYmd = new Ctl_GcColorDate(this.components);
            this.txtSoukoCd = new Ctl_GcColorText(this.components);
            this.txtHinBnrCd = new Ctl_GcColorText(this.components);
            this.txtHinCd_Fr = new Ctl_GcColorText(this.components);
            this.txtHinCd_To = new Ctl_GcColorText(this.components);
            this.chkJogaiTyoboSurZero = new Ctl_ColorCheck();
            this.btnHyoji = new Button();
            this.pnlBd = new Panel();
            this.spd1 = new FarPoint.Win.Spread.FpSpread();
            this.spd1_Main = new FarPoint.Win.Spread.SheetView();
            this.txtEditorNum = new Ctl_GcColorNum(this.components);
            this.txtEditorStr = new Ctl_GcColorText(this.components);
            this.bgwKousin = new System.ComponentModel.BackgroundWorker();
            this.pnl1.SuspendLayout();
            this.SuspendLayout();
            //
            // grpHd・pnlHd（棚卸条件）
            //
            this.grpHd.Text = "棚卸条件";
            this.grpHd.Name = "grpHd";
            this.grpHd.Dock = DockStyle.Top;
            this.grpHd.Height = 84;
            this.grpHd.Controls.Add(this.pnlHd);
            this.pnlHd.Name = "pnlHd";
            this.pnlHd.Dock = DockStyle.Fill;
            CtlLayout.AddTitle(this.pnlHd, "棚卸日", 4, 8, 70);
            CtlLayout.Place(this.pnlHd, this.txtDenYmd, "txtDenYmd", 76, 6, 110, 0);
            CtlLayout.AddTitle(this.pnlHd, "倉庫", 200, 8, 50);
            CtlLayout.Place(this.pnlHd, this.txtSoukoCd, "txtSoukoCd", 252, 6, 100, 1);
            CtlLayout.AddTitle(this.pnlHd, "商品分類", 366, 8, 70);
            CtlLayout.Place(this.pnlHd, this.txtHinBnrCd, "txtHinBnrCd", 438, 6, 100, 2);
            CtlLayout.AddTitle(this.pnlHd, "商品コード", 4, 36, 70);
            CtlLayout.Place(this.pnlHd, this.txtHinCd_Fr, "txtHinCd_Fr", 76, 34, 140, 3);
            CtlLayout.AddTitle(this.pnlHd, "～", 222, 36, 20);
            CtlLayout.Place(this.pnlHd, this.txtHinCd_To, "txtHinCd_To", 246, 34, 140, 4);
            CtlLayout.Place(this.pnlHd, this.chkJogaiTyoboSurZero, "chkJogaiTyoboSurZero", 400, 34, 160, 5);
            this.chkJogaiTyoboSurZero.Text = "帳簿数ゼロを除く";
            CtlLayout.Place(this.pnlHd, this.btnHyoji, "btnHyoji", 580, 20, 90, 6);
            this.btnHyoji.Height = 36;
            this.btnHyoji.Text = "表示";
            this.txtDenYmd.DisplayFields.Clear();
            this.txtDenYmd.DisplayFields.AddRange("yyyy/MM/dd");
            foreach (Ctl_GcColorText txt in new[] { this.txtSoukoCd, this.txtHinBnrCd, this.txtHinCd_Fr, this.txtHinCd_To })
            {
                txt.Format = "Aa9";
                txt.ImeMode = ImeMode.Disable;
            }
            //
            // pnlBd（明細：商品ごとの帳簿数と棚卸数）
            //
            this.pnlBd.Name = "pnlBd";
            this.pnlBd.Dock = DockStyle.Fill;
            this.pnlBd.TabIndex = 1;
            CtlLayout.PlaceEditor(this.pnlBd, this.txtEditorNum, "txtEditorNum");
            CtlLayout.PlaceEditor(this.pnlBd, this.txtEditorStr, "txtEditorStr");
            this.txtEditorNum.orgDisableArrowKeys = true;
            this.txtEditorStr.ImeMode = ImeMode.Hiragana;
            this.spd1.Dock = DockStyle.Fill;
            this.spd1.Name = "spd1";
            this.spd1.TabIndex = 0;
            this.spd1.Sheets.AddRange(new FarPoint.Win.Spread.SheetView[] { this.spd1_Main });
            this.spd1_Main.SheetName = "Main";
            this.spd1_Main.ColumnCount = 10;
            this.spd1_Main.RowCount = 0;
            this.spd1_Main.RowHeader.Columns[0].Width = 40;
            this.spd1_Main.FrozenColumnCount = 5;
            CtlLayout.SetHeader(this.spd1_Main, 0, 0, "商品コード", 110);
            CtlLayout.SetHeader(this.spd1_Main, 0, 1, "品名", 180);
            CtlLayout.SetHeader(this.spd1_Main, 0, 2, "規格", 120);
            CtlLayout.SetHeader(this.spd1_Main, 0, 3, "単位", 50);
            CtlLayout.SetHeader(this.spd1_Main, 0, 4, "帳簿数", 90);
            CtlLayout.SetHeader(this.spd1_Main, 0, 5, "棚卸数", 90);
            CtlLayout.SetHeader(this.spd1_Main, 0, 6, "差数", 90);
            CtlLayout.SetHeader(this.spd1_Main, 0, 7, "棚卸方法", 80);
            CtlLayout.SetHeader(this.spd1_Main, 0, 8, "備考", 150);
            CtlLayout.SetHeader(this.spd1_Main, 0, 9, "棚替", 40);
            this.pnlBd.Controls.Add(this.spd1);
            //
            // pnl1（上から棚卸条件・明細）
            //
            this.pnl1.Controls.Add(this.pnlBd);
            this.pnl1.Controls.Add(this.grpHd);
            //
            // ファンクションキー
            //
            this.btnF5.Text = "更新";
            this.btnF6.Text = "";
            this.btnF7.Text = "";
            this.btnF8.Text = "";
            this.btnF9.Text = "";
            this.btnF10.Text = "";
            this.btnF11.Text = "";
            this.btnF12.Text = "終了";
            //
            // FRM_D51_001
            //
            this.lblFrmTitle.Text = C_GAMEN_NAME;
            this.Name = "FRM_D51_001";
            this.Text = C_GAMEN_NAME;
            this.pnl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}

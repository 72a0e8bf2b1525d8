/*
 * Loads one order slip by order number through CLS_D06_Jyu.GetOneDenpyo and lists its detail lines
 * that are not fully shipped in a Spread grid. Because some lines are skipped, m_BdIdx maps each
 * grid row back to its index in SelJyu.Bd. Search runs on Load when a number was passed in, and
 * again from 検索. Double-click, Enter or 選択 stores the mapped index in SelIdx and closes with OK,
 * so the caller reads SelJyu.Bd[SelIdx].
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio
{
    /// <summary>
    /// 受注明細検索：受注Noの受注伝票の、まだ全量出荷していない明細を一覧にし、選んだ明細（SelJyu.Bd[SelIdx]）を返す。
    /// </summary>
    public partial class FRM_D11_003 : Form
    {
        private const string C_GAMEN_NAME = "受注明細検索";

        /// <summary>
        /// Supplied by the caller and used only to read the slip.
        /// </summary>
        private readonly CLS_D06_Jyu m_clsJyu;
        /// <summary>一覧の行ごとの SelJyu.Bd の番号</summary>
        private readonly List<int> m_BdIdx = new List<int>();

        /// <summary>読み込んだ受注伝票と、選んだ明細の番号</summary>
        public CLS_D06_Jyu.gtypJyuHd SelJyu;
        /// <summary>
        /// Stays -1 until a row is chosen.
        /// </summary>
        public int SelIdx = -1;

        public FRM_D11_003(CLS_D06_Jyu PI_ClsJyu, string PI_JyuNo)
        {
            m_clsJyu = PI_ClsJyu;
            InitializeComponent();
            string[] titles = { "行", "伝区", "商品コード", "品名", "数量", "出荷済", "残数量", "単価", "金額" };
            int[] widths = { 40, 80, 110, 200, 70, 70, 70, 80, 90 };
            spd1_Main.OperationMode = OperationMode.RowMode;
            spd1_Main.ColumnCount = titles.Length;
            spd1_Main.RowCount = 0;
            for (int c = 0; c < titles.Length; c++)
            {
                spd1_Main.ColumnHeader.Cells[0, c].Text = titles[c];
                spd1_Main.Columns[c].Width = widths[c];
            }
            txtJyuNo.Text = PI_JyuNo ?? "";
            // When no order number is passed in, the grid stays empty until the user searches.
            this.Load += (s, e) => { if (txtJyuNo.Text.Trim() != "") Search(); };
        }

        /// <summary>受注Noの受注伝票を読み、出荷の残っている明細を表示する</summary>
        private void Search()
        {
            string msg = "";
            // The slip, the index map and the grid are reset together, so a failed search leaves
            // no stale rows and row numbers stay aligned with m_BdIdx.
            SelJyu = new CLS_D06_Jyu.gtypJyuHd();
            m_BdIdx.Clear();
            spd1_Main.RowCount = 0;
            int ret = m_clsJyu.GetOneDenpyo(txtJyuNo.Text.Trim(), ref SelJyu, ref msg);
            // A return of 15 gets its own message. Any other message set by GetOneDenpyo is shown
            // as is.
            if (ret == 15)
            {
                msg = "指定された受注Noの受注伝票がありません。";
            }
            if (msg != "")
            {
                MessageBox.Show(msg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            lblToksk.Text = SelJyu.TOKSK_CD + "  " + SelJyu.TOKSK_NM1;
            for (int i = 0; i < SelJyu.Bd.Count; i++)
            {
                CLS_D06_Jyu.gtypJyuBd bd = SelJyu.Bd[i];
                // Lines at or past FK01.gunyTAX_LAST_LINE_NO are skipped, as are lines whose
                // SYUKKA_FL is All.
                if (bd.LINE_NO >= FK01.gunyTAX_LAST_LINE_NO || bd.SYUKKA_FL == FKDef.genmSyukkaFl.All)
                {
                    continue;
                }
                int r = spd1_Main.RowCount;
                spd1_Main.RowCount = r + 1;
                // Values must follow the column titles. Remaining is SUR minus SyukkaSur, so 10
                // ordered with 4 shipped shows 6.
                object[] v = { bd.LINE_NO, bd.DENKU_RM, bd.HIN_CD, bd.HIN_NM1, bd.SUR.ToString(FK01.gstrFmtSurSyosuDisp),
                               bd.SyukkaSur.ToString(FK01.gstrFmtSurSyosuDisp), (bd.SUR - bd.SyukkaSur).ToString(FK01.gstrFmtSurSyosuDisp),
                               bd.TANKA.ToString(FK01.gstrFmtTankaSyosuDisp), bd.KIN.ToString("#,##0") };
                for (int c = 0; c < v.Length; c++)
                {
                    spd1_Main.Cells[r, c].Text = Convert.ToString(v[c]);
                }
                // If Bd[0] was skipped, grid row 0 maps to 1.
                m_BdIdx.Add(i);
            }
            if (m_BdIdx.Count > 0)
            {
                spd1_Main.SetActiveCell(0, 0);
                spd1.Focus();
            }
        }

        private void SelectData()
        {
            int r = spd1_Main.ActiveRowIndex;
            // With no rows, or an active row outside the list, nothing happens and the dialog
            // stays open.
            if (r < 0 || r >= m_BdIdx.Count)
            {
                return;
            }
            SelIdx = m_BdIdx[r];
            this.DialogResult = DialogResult.OK;
        }

        #region "画面の部品"

        internal Ctl_GcColorText txtJyuNo;
        internal Button btnSearch;
        internal Label lblToksk;
        internal FpSpread spd1;
        internal SheetView spd1_Main;
        internal Button btnSelect;
        internal Button btnCancel;

        private void InitializeComponent()
        {
            Panel pnlTop = new Panel();
            Panel pnlFoot = new Panel();
            Label lblJyuNo = new Label();
            this.txtJyuNo = new Ctl_GcColorText();
            this.btnSearch = new Button();
            this.lblToksk = new Label();
            this.spd1 = new FpSpread();
            this.spd1_Main = new SheetView();
            this.btnSelect = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            pnlTop.Dock = DockStyle.Top;
            pnlTop.Height = 36;
            lblJyuNo.Location = new Point(8, 10);
            lblJyuNo.Size = new Size(56, 18);
            lblJyuNo.Text = "受注No";
            this.txtJyuNo.Location = new Point(66, 7);
            this.txtJyuNo.Size = new Size(100, 22);
            this.txtJyuNo.Name = "txtJyuNo";
            this.btnSearch.Location = new Point(172, 5);
            this.btnSearch.Size = new Size(70, 26);
            this.btnSearch.Text = "検索";
            this.btnSearch.Click += (s, e) => Search();
            this.lblToksk.BorderStyle = BorderStyle.FixedSingle;
            this.lblToksk.Location = new Point(252, 7);
            this.lblToksk.Size = new Size(360, 22);
            pnlTop.Controls.AddRange(new Control[] { lblJyuNo, this.txtJyuNo, this.btnSearch, this.lblToksk });
            this.spd1.Dock = DockStyle.Fill;
            this.spd1.Name = "spd1";
            this.spd1.Sheets.AddRange(new SheetView[] { this.spd1_Main });
            this.spd1_Main.SheetName = "受注明細";
            this.spd1.CellDoubleClick += (s, e) => SelectData();
            this.spd1.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) { e.Handled = true; SelectData(); } };
            pnlFoot.Dock = DockStyle.Bottom;
            pnlFoot.Height = 40;
            this.btnSelect.Location = new Point(636, 6);
            this.btnSelect.Size = new Size(100, 28);
            this.btnSelect.Text = "選択";
            this.btnSelect.Click += (s, e) => SelectData();
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(742, 6);
            this.btnCancel.Size = new Size(100, 28);
            this.btnCancel.Text = "閉じる";
            pnlFoot.Controls.AddRange(new Control[] { this.btnSelect, this.btnCancel });
            this.Controls.Add(this.spd1);
            this.Controls.Add(pnlFoot);
            this.Controls.Add(pnlTop);
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(850, 360);
            this.Font = new Font("ＭＳ ゴシック", 9.75F);
            this.MinimizeBox = false;
            this.Name = "FRM_D11_003";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "受注明細検索";
            this.ResumeLayout(false);
        }

        #endregion
    }
}

/*
 * Runs the stock in/out detail list screen. The constructor sets defaults: the preview flag from
 * the ini file, the current month and the sort combos. A search, from the button or F1, checks the
 * screen into the shared MDL_LZ01_Main.m_Joken, fetches totals through MDL_LZ01_001.GetGokeiData
 * into m_ds, shows them, and only then enables F10. F10 chooses a printer and has PrintData write
 * m_ds to the Excel template page by page. It then previews or prints directly, and restores the
 * default printer whatever happens. Print reads m_ds and m_Joken as the last successful search
 * left them.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Globalization;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio
{
    /// <summary>
    /// 入出庫明細表 メイン画面：入出庫日・倉庫・商品と並べ替えを指定して検索（F1）し、並べ替えごとの入庫・出庫の
    /// 数量と金額（計・会社計の行つき）を一覧に出す。印刷（F10）はプレビューまたは直接。
    /// </summary>
    public partial class FRM_LZ01_001
    {
        /// <summary>デザイン（テンプレートのシート）、明細の先頭行、1 ページの行数</summary>
        private const string C_XLS_SHEET_NM = "入出庫明細表";
        /// <summary>
        /// A page break comes once 6 + m_xlsOutRowCount passes 60: at 54 rows the sum is 60 and no
        /// break follows; at 55 it is 61 and KaiPageGoukei starts a new page.
        /// </summary>
        private const int C_DSN_START_ROW = 6;
        /// <summary>
        /// Also passed to Page.Repeat for each page.
        /// </summary>
        private const int C_DSN_PAGEROW = 60;

        /// <summary>
        /// Set only by a search that returned rows; every search nulls it first.
        /// </summary>
        private DataSet m_ds;
        /// <summary>
        /// Built from the program ID and name; PrintData checks that it exists in
        /// FK01.gstrXlsDirNm.
        /// </summary>
        private string m_ExcelTemplateNm;
        /// <summary>
        /// Built in PrintData before the first PrintHeader writes it to each page.
        /// </summary>
        private string m_prtJoken = "";
        /// <summary>次の行の前に改ページする（並べ替え１改ページで並べ替え１が変わった）</summary>
        private bool m_MustKaiPage;

        public FRM_LZ01_001()
        {
            InitializeComponent();
            string retMsg = "";
            try
            {
                Text = lblFrmTitle.Text;
                // Clears the shared conditions before any search fills them.
                MDL_LZ01_Main.m_Joken.Initialize();
                string iniPara = "";
                // Preview stays checked unless the ini read succeeds and the value is exactly "0",
                // so a missing key means preview; FormClosing writes "1" or "0" back.
                chkPreview.Checked = !(Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Name, "Preview", ref iniPara) == 0 && iniPara == "0");
                m_ExcelTemplateNm = "FkHb_ListFmt" + FK01.gstrPgID + "_" + FK01.gstrPgNm + ".xlsx";
                // 入出庫日は今月
                txtYmdFr.Text = DateTime.Now.ToString("yyyyMM", CultureInfo.InvariantCulture) + "01";
                // Takes the yyyyMM part of the start date just set and puts 99 as the day before
                // Com06_99toDD.
                txtYmdTo.Text = Com06.Com06_99toDD(txtYmdFr.Text.Substring(0, 6) + "99");
                MDL_LZ01_001.SetSortCombo(cboKey1, cboKey2, cboKey3);
                cboKey2.SelectedIndex = 2;
            }
            catch (Exception ex)
            {
                retMsg = ErrText(ex);
            }
            finally
            {
                if (retMsg != "")
                {
                    MessageBox.Show(retMsg, MDL_LZ01_Main.C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    // On a setup error the message is shown and DialogResult is set to Abort.
                    DialogResult = DialogResult.Abort;
                }
            }
        }

        private void FRM_LZ01_001_Load(object sender, EventArgs e)
        {
            string retMsg = "";
            // If registering the active program fails, pnl1 is disabled so its controls are out of
            // reach, but the form stays open.
            if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, Handle, ref retMsg) < 0)
            {
                MessageBox.Show(retMsg, MDL_LZ01_Main.C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                pnl1.Enabled = false;
            }
            // Every button in SyoriBtnIdxCom starts out of use; only a successful search turns F10
            // on.
            foreach (SyoriBtnIdxCom idx in Enum.GetValues(typeof(SyoriBtnIdxCom)))
            {
                SyoriBtnChg(idx, SyoriBtnState.OutOfUse);
            }
        }

        private void FRM_LZ01_001_FormClosing(object sender, FormClosingEventArgs e)
        {
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Name, "Preview", chkPreview.Checked ? "1" : "0");
        }

        /// <summary>F1：検索</summary>
        private void FRM_LZ01_001_KeyDown(object sender, KeyEventArgs e)
        {
            // Enabled is false while a search or print runs, so F1 cannot start a second one; F1
            // is also left to the control when its drop-down is open.
            if (e.KeyCode == Keys.F1 && Enabled && !CtlDef.GetCustomControlIsDroppedDown(ActiveControl))
            {
                e.Handled = true;
                btnSearch_Click(null, null);
            }
        }

        /// <summary>検索：条件を m_Joken に入れて集計し、一覧に出す</summary>
        private void btnSearch_Click(object sender, EventArgs e)
        {
            string retMsg = "";
            try
            {
                // The grid, m_ds and F10 are cleared before validation, so a failed or empty
                // search leaves nothing to print.
                Enabled = false;
                Cursor = Cursors.WaitCursor;
                spdMain_Sheet1.RowCount = 0;
                spdMain_Sheet1.ColumnCount = 0;
                m_ds = null;
                SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse);
                // A return inside try still runs finally, which closes the progress form,
                // re-enables the screen and shows retMsg.
                if (ReadJoken(ref retMsg) < 0) return;

                Form owner = this;
                // Kept in the shared m_frmSyori so CloseSyori can close it from finally.
                MDL_LZ01_Main.m_frmSyori = new FRM_COM09_001(ref owner, true, "データ取得中");
                MDL_LZ01_Main.m_frmSyori.SetBarValue(1, 0, 0);
                DataSet ds = new DataSet();
                if (MDL_LZ01_001.GetGokeiData(ref ds, ref retMsg) < 0) return;
                // With no rows, m_ds stays null and F10 stays out of use.
                if (ds.Tables[0].Rows.Count == 0)
                {
                    retMsg = "該当するデータがありません";
                    return;
                }
                m_ds = ds;
                ShowList();
                SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse);
            }
            catch (Exception ex)
            {
                retMsg = ErrText(ex);
            }
            finally
            {
                CloseSyori();
                Enabled = true;
                Cursor = Cursors.Default;
                if (retMsg != "") MessageBox.Show(retMsg, MDL_LZ01_Main.C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>画面の条件を m_Joken に入れる。入力の誤りは -255（PO_ErrMsg）。</summary>
        private int ReadJoken(ref string PO_ErrMsg)
        {
            // Index 0 is a blank filler so Key[1] to Key[3] match the three combos.
            string[] keys = { "", KeyOf(cboKey1), KeyOf(cboKey2), KeyOf(cboKey3) };
            if (keys[2] == "" && keys[3] != "")
            {
                PO_ErrMsg = "並べ替え３を指定する場合は並べ替え２を指定してください";
                return -255;
            }
            // Trace: key1 and key2 both blank count as a duplicate; key3 is compared only when
            // set.
            if (keys[1] == keys[2] || (keys[3] != "" && (keys[3] == keys[1] || keys[3] == keys[2])))
            {
                PO_ErrMsg = "並べ替えが重複しています";
                return -255;
            }
            // Dates are compared as text, which orders equal-length year-month-day digit strings
            // correctly; a blank end skips the check.
            if (txtYmdFr.Text != "" && txtYmdTo.Text != "" && string.CompareOrdinal(txtYmdFr.Text, txtYmdTo.Text) > 0)
            {
                PO_ErrMsg = "入出庫日の範囲指定が不正です";
                return -255;
            }
            MDL_LZ01_Main.m_Joken.YmdFr = txtYmdFr.Text;
            MDL_LZ01_Main.m_Joken.YmdTo = txtYmdTo.Text;
            MDL_LZ01_Main.m_Joken.SoukoCd = txtSoukoCd.Text.Trim();
            MDL_LZ01_Main.m_Joken.HinCdFr = txtHinCdFr.Text.Trim();
            MDL_LZ01_Main.m_Joken.HinCdTo = txtHinCdTo.Text.Trim();
            MDL_LZ01_Main.m_Joken.Key = keys;
            MDL_LZ01_Main.m_Joken.KaiPage = chkKaiPage.Checked;
            return 0;
        }

        private static string KeyOf(Ctl_GcColorCombo PI_Cbo)
        {
            // With no selection the key is "", meaning that sort level is unused.
            return PI_Cbo.SelectedItem == null ? "" : Convert.ToString(PI_Cbo.SelectedItem.Tag);
        }

        /// <summary>一覧：使う並べ替えのコードと名称、入庫数量・金額、出庫数量・金額。計と会社計の行は色を変える。</summary>
        private void ShowList()
        {
            SheetView sv = spdMain_Sheet1;
            DataTable dt = m_ds.Tables[0];
            var cols = new System.Collections.Generic.List<string[]>();
            // Unused sort levels add no columns; with key1 and key2 set there are 4 key columns
            // plus 4 figures, 8 in all.
            for (int i = 1; i <= 3; i++)
            {
                if (MDL_LZ01_Main.m_Joken.Key[i] == "") continue;
                cols.Add(new[] { "KEY" + i + "_CD", MDL_LZ01_Main.m_Joken.Key[i] });
                cols.Add(new[] { "KEY" + i + "_NM", "名称" });
            }
            cols.Add(new[] { "SUR_NYU", "入庫数量" });
            cols.Add(new[] { "TARGET_KIN_NYU", "入庫金額" });
            cols.Add(new[] { "SUR_SYU", "出庫数量" });
            cols.Add(new[] { "TARGET_KIN_SYU", "出庫金額" });
            sv.ColumnCount = cols.Count;
            sv.RowCount = dt.Rows.Count;
            for (int c = 0; c < cols.Count; c++)
            {
                // Key columns are shown as text; the rest are formatted numbers aligned right.
                bool isNum = !cols[c][0].StartsWith("KEY");
                sv.ColumnHeader.Cells[0, c].Value = cols[c][1];
                sv.Columns[c].Width = cols[c][0].EndsWith("_NM") ? 160 : 110;
                for (int r = 0; r < dt.Rows.Count; r++)
                {
                    object v = dt.Rows[r][cols[c][0]];
                    sv.Cells[r, c].Value = !isNum ? Convert.ToString(v)
                        : Convert.ToDecimal(v).ToString(cols[c][0].StartsWith("SUR") ? FK01.gstrFmtSurSyosuDisp : "#,##0");
                    sv.Cells[r, c].HorizontalAlignment = isNum ? CellHorizontalAlignment.Right : CellHorizontalAlignment.Left;
                }
            }
            for (int r = 0; r < dt.Rows.Count; r++)
            {
                // Rows flagged KEY_KEI_FL = 1 and the last row, the company total, get the total
                // colour.
                if (Convert.ToInt32(dt.Rows[r]["KEY_KEI_FL"]) == 1 || r == dt.Rows.Count - 1) sv.Rows[r].BackColor = FK01.gcolorGokeiBack;
            }
        }

        /// <summary>F10 印刷：一覧の集計を帳票に書き、プレビューまたは直接印刷する</summary>
        protected override void SubF10Syori()
        {
            string retMsg = "";
            try
            {
                Enabled = false;
                Cursor = Cursors.WaitCursor;
                string selectPrinter = "", defPrinter = "";
                bool found = false;
                Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Name, "ZenkaiPrinterName", ref selectPrinter);
                string usePrinter = Com02.Com02_CheckWanPrinter(selectPrinter, ref defPrinter, ref found);
                // Without the saved printer the default is used; a blank one stops only direct
                // printing, not preview.
                if (usePrinter == "")
                {
                    usePrinter = defPrinter;
                    if (!chkPreview.Checked && usePrinter == "")
                    {
                        retMsg = "使えるプリンタがありませんでした。印刷を中止します\r\nプリンタを設定してください";
                        return;
                    }
                }
                FK01.FK01_SetDefaultPrinter(usePrinter);
                if (PrintData(ref retMsg) < 0) return;
                // The preview form is disposed when the block ends, after either showing or direct
                // printing.
                using (FRM_COM01_Preview frmPreview = new FRM_COM01_Preview(MDL_LZ01_Main.C_MSGBOX_TITLE, FK01.gstrMyTmpDirNm + "\\" + MDL_LZ01_Main.C_MSGBOX_TITLE, usePrinter))
                {
                    frmPreview.SetDocument(XlsxReport1.GetDocument(MDL_LZ01_Main.C_MSGBOX_TITLE));
                    if (chkPreview.Checked)
                    {
                        frmPreview.ShowDialog(this);
                    }
                    else
                    {
                        frmPreview.PrintDirect();
                    }
                }
            }
            catch (Exception ex)
            {
                retMsg = ErrText(ex);
            }
            finally
            {
                // The default printer is restored on every exit, including an early return and an
                // exception.
                FK01.FK01_SetDefaultPrinter(FK01.gstrDefaultPrinterNm);
                CloseSyori();
                Enabled = true;
                Cursor = Cursors.Default;
                if (retMsg != "") MessageBox.Show(retMsg, MDL_LZ01_Main.C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>集計の行を PrintRowGoukei でデザインシートに書く。並べ替え１・２は変わった行に書く。</summary>
        private int PrintData(ref string PO_ErrMsg)
        {
            if (Com05.Com05_CheckFileExist(FK01.gstrXlsDirNm + "\\" + m_ExcelTemplateNm, false) != 0)
            {
                PO_ErrMsg = "デザインファイルがありません\r\n(" + FK01.gstrXlsDirNm + "\\" + m_ExcelTemplateNm + ")";
                return -255;
            }
            MDL_LZ01_001.Joken jk = MDL_LZ01_Main.m_Joken;
            m_prtJoken = "入出庫日: " + Com06.Com06_DayFmt(jk.YmdFr) + "～" + Com06.Com06_DayFmt(jk.YmdTo)
                + (jk.SoukoCd == "" ? "" : "　倉庫: " + jk.SoukoCd)
                + (jk.HinCdFr == "" && jk.HinCdTo == "" ? "" : "　商品: " + jk.HinCdFr + "～" + jk.HinCdTo);
            Form owner = this;
            MDL_LZ01_Main.m_frmSyori = new FRM_COM09_001(ref owner, true, "データ出力中");
            DataTable dt = m_ds.Tables[0];
            int ret = -255;
            try
            {
                XlsxReport1.FileName = FK01.gstrXlsDirNm + "\\" + m_ExcelTemplateNm;
                XlsxReport1.Report.Start(MDL_LZ01_Main.C_MSGBOX_TITLE);
                XlsxReport1.Report.File();
                XlsxReport1.Page.Start(C_XLS_SHEET_NM, "1");
                XlsxReport1.Page.Repeat(1, C_DSN_PAGEROW);
                PrintHeader();
                // The row counter and break flag are reset for each print run.
                m_xlsOutRowCount = 0;
                m_MustKaiPage = false;
                for (int i = 0; i < dt.Rows.Count; i++)
                {
                    DataRow row = dt.Rows[i];
                    // Trace with KEY1_CD/KEY2_CD rows A/x, A/y, B/y: key1 is true, false, true,
                    // and key2 is true, true, true, because a key1 change forces key2.
                    bool key1 = i == 0 || Convert.ToString(row["KEY1_CD"]) != Convert.ToString(dt.Rows[i - 1]["KEY1_CD"]);
                    bool key2 = key1 || Convert.ToString(row["KEY2_CD"]) != Convert.ToString(dt.Rows[i - 1]["KEY2_CD"]);
                    // 会社計の行は改ページしない
                    m_MustKaiPage = jk.KaiPage && key1 && i > 0 && i < dt.Rows.Count - 1;
                    if (PrintRowGoukei(ref row, key1, key2) < 0) return ret;
                    MDL_LZ01_Main.m_frmSyori.SetBarValue(dt.Rows.Count, 0, i + 1);
                    // Lets the progress form handle a cancel click between rows.
                    Application.DoEvents();
                    if (MDL_LZ01_Main.m_frmSyori.CancelClicked)
                    {
                        PO_ErrMsg = "処理を中止しました。";
                        return ret;
                    }
                }
                XlsxReport1.Page.End();
                XlsxReport1.Report.End();
                CloseSyori();
                // ret becomes 0 only after every row was written and the report ended.
                ret = 0;
            }
            catch (Exception ex)
            {
                PO_ErrMsg = ErrText(ex);
            }
            finally
            {
                try
                {
                    // Ends the page and report on every exit, including cancel and error, ignoring
                    // any exception from ending them.
                    XlsxReport1.Page.End();
                    XlsxReport1.Report.End();
                }
                catch (Exception)
                {
                }
            }
            return ret;
        }

        /// <summary>
        /// 改ページ：並べ替え１改ページで並べ替え１が変わるとき（m_MustKaiPage）か、次の行がページに入らないとき。
        /// 改ページしたら見出しを書いて True。
        /// </summary>
        private bool KaiPageGoukei()
        {
            // A break is needed either when the sort-1 flag is set or when the page is full.
            if (!m_MustKaiPage && C_DSN_START_ROW + m_xlsOutRowCount <= C_DSN_PAGEROW) return false;
            XlsxReport1.Page.Next(true);
            XlsxReport1.Page.Repeat(1, C_DSN_PAGEROW);
            PrintHeader();
            m_xlsOutRowCount = 0;
            m_MustKaiPage = false;
            return true;
        }

        /// <summary>ページの見出し：会社、条件、作成日、並べ替えの項目名</summary>
        private void PrintHeader()
        {
            XlsxReport1.Cell("**会社略名").Value = FK01.gstrKaiRyk;
            XlsxReport1.Cell("**条件").Value = m_prtJoken;
            XlsxReport1.Cell("**作成日").Value = DateTime.Now.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture) + "作成";
            // Entry 0 is unused; the full-width digits build the template's cell names for sort
            // levels 1 to 3.
            string[] no = { "", "１", "２", "３" };
            for (int i = 1; i <= 3; i++)
            {
                XlsxReport1.Cell("**並べ替え" + no[i] + "タイトル").Value = MDL_LZ01_Main.m_Joken.Key[i];
            }
        }

        private void CloseSyori()
        {
            // Nothing to close if no progress form is open.
            if (MDL_LZ01_Main.m_frmSyori == null) return;
            try
            {
                string msg = "";
                IntPtr hwnd = Handle;
                // Brings this screen to the top before the progress form closes.
                FK01.FK01_FncToTopGamen(ref hwnd, ref msg);
                MDL_LZ01_Main.m_frmSyori.Close();
            }
            catch (Exception)
            {
            }
            // Cleared even if closing threw, so a later call does not try again.
            MDL_LZ01_Main.m_frmSyori = null;
        }

        private static string ErrText(Exception ex)
        {
            // Frame 1 is the caller of ErrText, so the message names the method that caught the
            // exception, such as btnSearch_Click.
            var m = new StackTrace().GetFrame(1).GetMethod();
            return ex.Message + "\r\n\r\n" + m.ReflectedType + "\r\n" + m.Name;
        }
    }
}

/*
 * Drives the sales-analysis screen: the constructor restores the window, loads the saved
 * conditions and the selectable period, and fills the combos. F1 or the search button checks the
 * inputs, copies them into the shared MDL_LU41_Main.m_Joken, reads a DataSet through MDL_LU41_001
 * and shows it. A ranking result goes to sheet 0 with a chart. A trend result is laid out on
 * copies of template sheet 1, one per result table, added from index 2. m_ds holds the last
 * result, and F10 takes the report kind and file name from m_Joken, not from the current inputs. A
 * progress form in MDL_LU41_Main.m_frmSyori spans the read and display, and SubChangeMode enables
 * F10 only while a result is shown.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using GrapeCity.Win.Editors;

namespace MiteRio
{
    /// <summary>
    /// 売上分析表の画面：条件、集計（F1）、表示（順位表はグラフも）、詳細設定、エクセル出力（F10）、設定の保存。
    /// シート 0 は順位表、シート 1 は推移表のひな形で、推移表の結果はその写しを 2 枚目以降に出す。
    /// </summary>
    public partial class FRM_LU41_001
    {
        // Spreadスタイル名
        private const string C_STYLENAME_TEXT = "styText";              // 左寄せ文字列
        /// <summary>
        /// Right-aligned text style, used for the ranking ratio columns and for every month, total
        /// and average cell in the trend sheets, since those values are written as text.
        /// </summary>
        private const string C_STYLENAME_TEXT_RIGHT = "styTextRight";   // 右寄せ文字列
        /// <summary>
        /// Currency style with no decimals, used for the rank and for amount columns.
        /// </summary>
        private const string C_STYLENAME_CURRENCY = "styCurrency";      // カレンシー
        /// <summary>
        /// Quantity style with FK01.gKetaSUR_SYOSU_DISP decimals, chosen for the selected and
        /// previous-year columns only when the ranking item is quantity.
        /// </summary>
        private const string C_STYLENAME_SUR = "stySur";                // 数量スタイル

        /// <summary>
        /// Width given to each month column and to the total and average columns that ShowData_Suii
        /// adds.
        /// </summary>
        private const int C_COLWIDTH_GATUDO = 117;                      // 月度

        // ワークテキストファイル名
        private const string C_WK_TXTFILE_NM = "\\wk_売上分析表.txt";

        // EXCELマクロ名
        private const string C_LST_MACRO_NM_JUNI = "gSubLU41Juni_MakeExcel";     // マクロ名(順位表用)
        /// <summary>
        /// Macro run by SubF10Syori for a trend result; the ranking macro above is used when
        /// m_Joken.Tyohyo is Juni.
        /// </summary>
        private const string C_LST_MACRO_NM_SUII = "gSubLU41Suii_MakeExcel";     // マクロ名(推移表用)

        /// <summary>
        /// Caption of every message box on this screen.
        /// </summary>
        private const string C_TITLE = "売上分析表";

        // 処理モード（画面の状態）
        private enum MyMode { InitErr = 0, Init = 1, Hyoji = 2 }

        // 順位表項目列挙
        private enum enmCol_Juni { Juni, GrpCd, GrpRm, Kikaku, KoumokuSel, KouseiHi, RuikeiHi, Nobiritu, Zennen, KoumokuHojo }

        // 推移表項目列挙
        private enum enmCol_Suii { ZeroFl, BnrCd, Cd, Rm, UriAraNm, KoumokuNm, Tuki_01 }

        // 集計対象の見出し（MDL_LU41_001.SyukeiTaisyo の順）
        private static readonly string[] C_SYUKEI_NM = { "得意先", "請求先", "商品", "商品分類１", "担当者", "部課", "事業所" };

        /// <summary>
        /// Mode most recently set by SubChangeMode.
        /// </summary>
        private MyMode m_mode;
        /// <summary>
        /// Result of the last read. ReadData disposes and replaces it on each search, and the
        /// zero-result check in Syukei and both ShowData methods read from it.
        /// </summary>
        private DataSet m_ds;                   // 結果取得データセット
        /// <summary>
        /// Built in the constructor from the program ID and name; SubF10Syori looks for this
        /// workbook in FK01.gstrXlsDirNm.
        /// </summary>
        public string m_ExcelTemplateNm;

        /// <summary>
        /// A failed step stops setup. A message left in strMSGTITLE is shown in finally, and
        /// DialogResult is set to Abort. SetSpdDefine shows its own message and leaves strMSGTITLE
        /// empty, so its failure is not reported twice.
        /// </summary>
        public FRM_LU41_001()
        {
            InitializeComponent();

            string strMSGTITLE = "";
            string strWork = "";
            try
            {
                this.Text = lblFrmTitle.Text;
                // pnl1 stays hidden until SubChangeMode shows it in Init or Hyoji mode.
                pnl1.Visible = false;
                pnl1.Dock = DockStyle.Fill;

                // ウィンドウ状態復帰（最大化はそのまま、通常は大きさと位置）
                if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "WindowState", ref strWork) == 0 && strWork != "")
                {
                    // The INI holds the enum number as text. Maximized is restored as is. A saved
                    // Minimized state restores nothing, so the form keeps its designer size. Any
                    // other value restores width, height, top and left.
                    if (strWork == ((int)FormWindowState.Maximized).ToString())
                    {
                        this.WindowState = FormWindowState.Maximized;
                    }
                    else if (strWork != ((int)FormWindowState.Minimized).ToString())
                    {
                        // int.Parse throws on a non-numeric value, and the catch below turns that
                        // into the startup error message.
                        if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "GamenWidth", ref strWork) == 0 && strWork != "") this.Width = int.Parse(strWork);
                        if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "GamenHeight", ref strWork) == 0 && strWork != "") this.Height = int.Parse(strWork);
                        if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "GamenTop", ref strWork) == 0 && strWork != "") this.Top = int.Parse(strWork);
                        if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "GamenLeft", ref strWork) == 0 && strWork != "") this.Left = int.Parse(strWork);
                    }
                }

                // 帳票テンプレート名
                m_ExcelTemplateNm = "FkHb_ListFmt" + FK01.gstrPgID + "_" + FK01.gstrPgNm + ".xlsm";

                // 初期化、前回値の読込み
                MDL_LU41_Main.m_Joken.Initialize();
                // Both calls come before the check boxes at the end of the constructor, which take
                // their state from m_Joken.SubJokenSuii.
                ReadIni();

                pnl1.SendToBack();
                pnlFoot.SendToBack();
                pnlTitle.SendToBack();

                // The grid stays hidden until a search succeeds; btnSearch_Click reads its
                // visibility to decide whether to fall back to Init mode.
                spdMain.Visible = false;
                if (SetSpdDefine() != 0)
                {
                    return;
                }

                // 指定できる期間（最初の期の期首～今期末）と、今月度の始まり～今月末
                DataSet dsHanb = new DataSet();
                if (FK01.FK01_GetHanbInfoAll(ref dsHanb, ref strMSGTITLE) != 0)
                {
                    return;
                }
                // The code treats the last row as the earliest period and the first row as the
                // latest. The selectable range therefore runs from the last row's FROM_YMD to the
                // first row's TO_YMD.
                DataTable hanb = dsHanb.Tables[0];
                string strFrYmd = Slash((string)hanb.Rows[hanb.Rows.Count - 1]["FROM_YMD"]);
                string strToYmd = Slash((string)hanb.Rows[0]["TO_YMD"]);
                lblYmdHani.Text = "(指定可能範囲:\r\n" + strFrYmd + "～" + strToYmd + ")";

                string strKessanYmd = "";
                FK01.gtypHanbInfo typHanbInfo = new FK01.gtypHanbInfo();
                // The default start is the beginning of the current period: today's date gives the
                // settlement date, and that period's FROM_YMD is taken.
                if (FK01.FK01_CalcKessanYmd(DateTime.Now.ToString("yyyyMMdd", CultureInfo.InvariantCulture), ref strKessanYmd) != 0)
                {
                    strMSGTITLE = "決算年月日の取得に失敗しました";
                    return;
                }
                if (FK01.FK01_GetHanbInfo(strKessanYmd, ref typHanbInfo, ref strMSGTITLE) != 0)
                {
                    return;
                }
                txtKikanFr.Text = typHanbInfo.FROM_YMD;
                // The end defaults to the current month, passed to Com06_99toDD with 99 as the day
                // part.
                txtKikanTo.Text = Com06.Com06_99toDD(DateTime.Now.ToString("yyyyMM", CultureInfo.InvariantCulture) + "99");
                // Both date boxes get the same limits, in the slash form produced by Slash.
                txtKikanFr.orgMaxValue = strToYmd;
                txtKikanFr.orgMinValue = strFrYmd;
                txtKikanTo.orgMaxValue = strToYmd;
                txtKikanTo.orgMinValue = strFrYmd;

                // 並びは MDL_LU41_001 の TyohyoSyu・SyukeiTaisyo と同じ
                cboTyohyo.Items.Clear();
                // Items go in enum order so that SelectedIndex can be cast straight to TyohyoSyu
                // and SyukeiTaisyo. Index 0 is the ranking report and 1 the trend report, which
                // FncErrCheck and cboTyohyo_SelectedIndexChanged rely on.
                cboTyohyo.AddList("順位表", MDL_LU41_001.TyohyoSyu.Juni);
                cboTyohyo.AddList("推移表", MDL_LU41_001.TyohyoSyu.Suii);
                cboSyukei.Items.Clear();
                for (int i = 0; i < C_SYUKEI_NM.Length; i++)
                {
                    cboSyukei.AddList(C_SYUKEI_NM[i], i);
                }
                // The ranking item always starts at sales amount, while the trend check boxes come
                // from the loaded conditions.
                radUri.Checked = true;
                chkKoumokuUri.Checked = MDL_LU41_Main.m_Joken.SubJokenSuii.KoumokuUri;
                chkKoumokuAra.Checked = MDL_LU41_Main.m_Joken.SubJokenSuii.KoumokuAra;
                cboTyohyo.SelectedIndex = 0;
                cboSyukei.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                strMSGTITLE = ErrText(ex);
            }
            finally
            {
                if (strMSGTITLE != "")
                {
                    MessageBox.Show(strMSGTITLE, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.DialogResult = DialogResult.Abort;
                }
            }
        }

        /// <summary>
        /// Inserts slashes into an eight-character yyyyMMdd string, giving yyyy/MM/dd. Nothing is
        /// validated, and a string shorter than eight characters throws in Substring.
        /// </summary>
        private static string Slash(string PI_Ymd)
        {
            return PI_Ymd.Substring(0, 4) + "/" + PI_Ymd.Substring(4, 2) + "/" + PI_Ymd.Substring(6, 2);
        }

        /// <summary>
        /// Frame 0 of the new stack trace is ErrText itself, so frame 1 is the method whose catch
        /// block called it. The exception message is followed by that method's type and name, which
        /// locates the failure without a full trace.
        /// </summary>
        private static string ErrText(Exception ex)
        {
            StackFrame st = new StackTrace().GetFrame(1);
            return ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
        }

        /// <summary>
        /// Registers this program as the active one and sets up the shortcuts. A negative result
        /// stops here; any message is shown, and the screen drops to InitErr, which hides pnl1.
        /// </summary>
        private void FRM_LU41_001_Load(object sender, EventArgs e)
        {
            string strMSGTITLE = "";
            try
            {
                if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, this.Handle, ref strMSGTITLE) < 0)
                {
                    return;
                }
                Form frm = this;
                // SetShortcuts takes ref parameters, hence the local copy of this.
                CtlDef.SetShortcuts(ref frm, ref GcShortcut1, null, true);
                SubChangeMode(MyMode.Init);
            }
            catch (Exception ex)
            {
                strMSGTITLE = ErrText(ex);
            }
            finally
            {
                if (strMSGTITLE != "")
                {
                    MessageBox.Show(strMSGTITLE, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    SubChangeMode(MyMode.InitErr);
                }
            }
        }

        /// <summary>
        /// Position and size are saved whatever the window state; the constructor decides from the
        /// saved WindowState which of them to apply. WriteIni then stores the conditions.
        /// </summary>
        private void FRM_LU41_001_FormClosing(object sender, FormClosingEventArgs e)
        {
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "WindowState", ((int)this.WindowState).ToString());
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "GamenWidth", this.Width.ToString());
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "GamenHeight", this.Height.ToString());
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "GamenTop", this.Top.ToString());
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "GamenLeft", this.Left.ToString());
            WriteIni();
        }

        /// <summary>
        /// F1 runs the search. It is ignored while a dropdown is open, so the key stays with the
        /// dropdown. It is also ignored while the form is disabled, as btnSearch_Click and
        /// SubF10Syori keep it during their work, so a second search can't start.
        /// </summary>
        private void FRM_LU41_001_KeyDown(object sender, KeyEventArgs e)
        {
            if (CtlDef.GetCustomControlIsDroppedDown(this.ActiveControl) || !this.Enabled)
            {
                return;
            }
            if (e.KeyCode == Keys.F1)
            {
                e.Handled = true;
                btnSearch_Click(null, null);
            }
        }

        /// <summary>
        /// Enter in a date box moves focus to the next tab stop, wrapping at the end, unless the
        /// box's dropdown is open.
        /// </summary>
        private void txtDate_KeyDown(object sender, KeyEventArgs e)
        {
            if (CtlDef.GetCustomControlIsDroppedDown(this.ActiveControl) || e.KeyCode != Keys.Enter)
            {
                return;
            }
            e.Handled = true;
            this.SelectNextControl((Control)sender, true, true, true, true);
        }

        /// <summary>順位表・推移表のシートを整え、スタイルを登録する。0、または -255。</summary>
        private int SetSpdDefine()
        {
            string strMSGTITLE = "";
            int intRtn = -255;
            try
            {
                spdMain.TabStripPlacement = TabStripPlacement.Bottom;
                SpdComm.SetFocusIndicator(spdMain);
                SpdComm.ChangeInputmap(spdMain);
                // Only sheets 0 and 1 exist at this point; the ranking sheet and the trend
                // template both get normal operation and no row header.
                for (int i = 0; i <= 1; i++)
                {
                    spdMain.Sheets[i].OperationMode = OperationMode.Normal;
                    spdMain.Sheets[i].RowHeader.Visible = false;
                }
                FpSpread spd = spdMain;
                // Each registration can fail. The early return leaves intRtn at -255, and finally
                // still shows the message the helper put in strMSGTITLE.
                if (SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT, ref strMSGTITLE, 255, true, CellHorizontalAlignment.Left, CellVerticalAlignment.Center) != 0) return intRtn;
                if (SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT_RIGHT, ref strMSGTITLE, 255, true, CellHorizontalAlignment.Right, CellVerticalAlignment.Center) != 0) return intRtn;
                // Both numeric styles accept values of up to 14 digits either way; the currency
                // one shows no decimals, the quantity one FK01.gKetaSUR_SYOSU_DISP decimals.
                if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_CURRENCY, 0, -99999999999999.0, 99999999999999.0, true, ref strMSGTITLE, true, true, true, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.UseRegional) != 0) return intRtn;
                if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_SUR, FK01.gKetaSUR_SYOSU_DISP, -99999999999999.0, 99999999999999.0, true, ref strMSGTITLE, true, true, true, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.UseRegional) != 0) return intRtn;
                intRtn = 0;
            }
            catch (Exception ex)
            {
                strMSGTITLE = ErrText(ex);
            }
            finally
            {
                if (strMSGTITLE != "")
                {
                    MessageBox.Show(strMSGTITLE, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            return intRtn;
        }

        /// <summary>詳細設定（FRM_LU41_002）。OK なら集計をやり直す。</summary>
        private void btnSyosai_Click(object sender, EventArgs e)
        {
            string strMSGTITLE = "";
            FRM_LU41_002 frmDetail = null;
            try
            {
                // The combos are copied into the shared conditions before the dialog opens, so
                // m_Joken carries the report kind and target now selected. The casts depend on the
                // combo items being in enum order.
                MDL_LU41_Main.m_Joken.Tyohyo = (MDL_LU41_001.TyohyoSyu)cboTyohyo.SelectedIndex;
                MDL_LU41_Main.m_Joken.Syukei = (MDL_LU41_001.SyukeiTaisyo)cboSyukei.SelectedIndex;
                frmDetail = new FRM_LU41_002();
                // Cancel leaves the current result on screen; OK reruns the search with the screen
                // inputs.
                if (frmDetail.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                // The search recopies the period, report kind, target and items from the screen
                // into m_Joken before reading.
                btnSearch_Click(null, null);
            }
            catch (Exception ex)
            {
                strMSGTITLE = ErrText(ex);
                this.Enabled = true;
                this.Cursor = Cursors.Default;
            }
            finally
            {
                if (strMSGTITLE != "")
                {
                    MessageBox.Show(strMSGTITLE, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                // The dialog is disposed whether it returned OK, was cancelled or threw.
                if (frmDetail != null)
                {
                    frmDetail.Dispose();
                }
            }
        }

        /// <summary>集計（F1）：入力チェック、順位表または推移表のデータ取得と表示</summary>
        private void btnSearch_Click(object sender, EventArgs e)
        {
            string strMSGTITLE = "";
            try
            {
                // The form stays disabled for the whole search, which also blocks F1 re-entry
                // through FRM_LU41_001_KeyDown. FncErrCheck re-enables it itself before showing a
                // validation message.
                this.Enabled = false;
                this.Cursor = Cursors.WaitCursor;
                if (FncErrCheck() < 0)
                {
                    return;
                }
                // The previous result is hidden first. If the new search fails, the grid stays
                // hidden, and finally returns the screen to Init mode.
                spdMain.Visible = false;
                pnlChart.Visible = false;
                // The return code is not read here; finally judges success by spdMain.Visible.
                Syukei(cboTyohyo.SelectedIndex == (int)MDL_LU41_001.TyohyoSyu.Juni, ref strMSGTITLE);
            }
            catch (Exception ex)
            {
                strMSGTITLE = ErrText(ex);
            }
            finally
            {
                try
                {
                    // Syukei closes the progress form only on success, so after any failure it is
                    // still open here. It is closed and the reference cleared, and errors from
                    // closing are swallowed so the form is still re-enabled.
                    if (MDL_LU41_Main.m_frmSyori != null)
                    {
                        IntPtr h = this.Handle;
                        string dummy = "";
                        FK01.FK01_FncToTopGamen(ref h, ref dummy);
                        MDL_LU41_Main.m_frmSyori.Close();
                        MDL_LU41_Main.m_frmSyori = null;
                    }
                }
                catch (Exception)
                {
                }
                this.Enabled = true;
                this.Cursor = Cursors.Default;
                if (strMSGTITLE != "")
                {
                    MessageBox.Show(strMSGTITLE, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                if (!spdMain.Visible)
                {
                    SubChangeMode(MyMode.Init);
                }
            }
        }

        /// <summary>処理中画面を出してデータを取得し表示する。0、失敗は -255（処理中画面は呼出元が閉じる）。</summary>
        private int Syukei(bool PI_Juni, ref string PO_ErrMsg)
        {
            // The progress form shows the three step labels. It is kept in
            // MDL_LU41_Main.m_frmSyori so that btnSearch_Click can close it when this method
            // returns early.
            Form frmOwner = this;
            MDL_LU41_Main.m_frmSyori = new FRM_COM09_001(ref frmOwner, true, new string[] { "データ取得中", "データ集計中", "データ表示中" });
            MDL_LU41_Main.m_frmSyori.SetBarValue(1, 0, 0);

            // The read and display methods show their own messages and return a negative value,
            // leaving PO_ErrMsg empty, so btnSearch_Click adds no second message.
            if ((PI_Juni ? GetJuniData() : GetSuiiData()) < 0)
            {
                return -255;
            }
            // Only a single empty table counts as no result; with several tables, empty ones
            // become header-only sheets in ShowData_Suii.
            if (m_ds.Tables.Count == 1 && m_ds.Tables[0].Rows.Count == 0)
            {
                PO_ErrMsg = "集計結果は０件でした。";
                return -255;
            }
            if ((PI_Juni ? ShowData_Juni() : ShowData_Suii()) < 0)
            {
                return -255;
            }
            spdMain.Visible = true;
            MDL_LU41_Main.m_frmSyori.CountUp(2);
            // DoEvents lets a click on the progress form's cancel button be processed before
            // CancelClicked is read.
            Application.DoEvents();
            if (MDL_LU41_Main.m_frmSyori.CancelClicked)
            {
                PO_ErrMsg = "処理を中止しました。";
                return -255;
            }
            // Focus starts at the top-left cell of whichever sheet is active: sheet 0 for a
            // ranking, the first result sheet for a trend.
            spdMain.ActiveSheet.SetActiveCell(0, 0);
            IntPtr h = this.Handle;
            // Brings this screen to the front before the progress form is closed.
            FK01.FK01_FncToTopGamen(ref h, ref PO_ErrMsg);
            MDL_LU41_Main.m_frmSyori.Close();
            MDL_LU41_Main.m_frmSyori = null;
            return 0;
        }

        /// <summary>入力チェック。誤りはその項目にフォーカスを移してメッセージを出し -255。</summary>
        private int FncErrCheck()
        {
            // The checks run in order and only the first failure is reported; at records the
            // control that gets focus.
            string msg = "";
            Control at = null;
            // Blank checks use trimmed text, while the order check below compares the raw texts.
            if (txtKikanFr.Text.Trim() == "")
            {
                at = txtKikanFr;
                msg = "期間を指定してください";
            }
            else if (txtKikanTo.Text.Trim() == "")
            {
                at = txtKikanTo;
                msg = "期間を指定してください";
            }
            else if (string.CompareOrdinal(txtKikanFr.Text, txtKikanTo.Text) > 0)
            {
                // An ordinal comparison orders the texts as dates as long as both hold digits in
                // the same fixed-width layout. A start after the end is rejected, and equal values
                // pass.
                at = txtKikanTo;
                msg = "期間の範囲指定が不正です";
            }
            else if (cboTyohyo.SelectedIndex == 1 && txtKikanTo.Number > txtKikanFr.Number + 20000000000)
            {
                // The span limit compares the controls' Number values with a fixed margin. It
                // applies only to index 1, the trend report, as does the item check below.
                at = txtKikanTo;
                msg = "期間の範囲は２年以内を指定してください";
            }
            else if (cboTyohyo.SelectedIndex == 1 && !chkKoumokuUri.Checked && !chkKoumokuAra.Checked)
            {
                // At least one trend item must be checked. ShowData_Suii groups rows in steps of 5
                // per checked item, so it needs a step above zero.
                at = chkKoumokuUri;
                msg = "項目を選択してください";
            }
            if (msg == "")
            {
                return 0;
            }
            // Focus moves to the faulty field, and the form is re-enabled before the message
            // because btnSearch_Click disabled it; the caller's finally re-enables it again.
            this.ActiveControl = at;
            this.Enabled = true;
            this.Cursor = Cursors.Default;
            MessageBox.Show(msg, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return -255;
        }

        /// <summary>画面の入力を条件に写し（前年は 1 年前の同じ日付）、順位表のデータを読む。</summary>
        private int GetJuniData()
        {
            string strMSGTITLE = "";
            // Radio precedence is Ara, then Sur, otherwise Uri.
            MDL_LU41_Main.m_Joken.Tyohyo = MDL_LU41_001.TyohyoSyu.Juni;
            MDL_LU41_Main.m_Joken.KikanFr = txtKikanFr.Text.Trim();
            MDL_LU41_Main.m_Joken.KikanTo = txtKikanTo.Text.Trim();
            MDL_LU41_Main.m_Joken.Syukei = (MDL_LU41_001.SyukeiTaisyo)cboSyukei.SelectedIndex;
            MDL_LU41_Main.m_Joken.SubJokenJuni.Koumoku = radAra.Checked ? MDL_LU41_001.JuniKoumoku.Ara : radSur.Checked ? MDL_LU41_001.JuniKoumoku.Sur : MDL_LU41_001.JuniKoumoku.Uri;
            // The previous-year range is the same days one year earlier through DateTime.AddYears,
            // which moves a leap day to the last day of February.
            MDL_LU41_Main.m_Joken.SubJokenJuni.KikanFr_Zen = ZenYmd(MDL_LU41_Main.m_Joken.KikanFr);
            MDL_LU41_Main.m_Joken.SubJokenJuni.KikanTo_Zen = ZenYmd(MDL_LU41_Main.m_Joken.KikanTo);
            // The reader is passed as the GetData delegate, so ReadData swaps the dataset and
            // reports errors the same way for both reports.
            return ReadData(MDL_LU41_001.GetData_Juni);
        }

        /// <summary>
        /// Parses exactly yyyyMMdd. Any other text throws FormatException, which is caught in
        /// btnSearch_Click.
        /// </summary>
        private static string ZenYmd(string PI_Ymd)
        {
            return DateTime.ParseExact(PI_Ymd, "yyyyMMdd", CultureInfo.InvariantCulture).AddYears(-1).ToString("yyyyMMdd", CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Shared by MDL_LU41_001.GetData_Juni and GetData_Suii: fill the DataSet and return a
        /// negative value with a message on failure.
        /// </summary>
        private delegate int GetData(ref DataSet PO_Ds, ref string PO_ErrMsg);

        /// <summary>
        /// Disposes the previous result and hands the reader a fresh DataSet. On failure, m_ds
        /// stays as that new set and the reader's message is shown here.
        /// </summary>
        private int ReadData(GetData PI_Get)
        {
            string strMSGTITLE = "";
            if (m_ds != null)
            {
                m_ds.Dispose();
            }
            m_ds = new DataSet();
            if (PI_Get(ref m_ds, ref strMSGTITLE) < 0)
            {
                MessageBox.Show(strMSGTITLE, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return -255;
            }
            return 0;
        }

        /// <summary>
        /// 推移表の条件：月度ごとの月次締日・決算年月日・前年の締日・期首からの月数（最大 25 か月）を求め、データを読む。
        /// </summary>
        private int GetSuiiData()
        {
            string strMSGTITLE = "";
            try
            {
                // Edits are made through jk and assigned back to m_Joken just before the read.
                MDL_LU41_001.Joken jk = MDL_LU41_Main.m_Joken;
                jk.Tyohyo = MDL_LU41_001.TyohyoSyu.Suii;
                // In trend mode the date boxes hold yyyyMM, so 01 is appended to give a parseable
                // first day of each month.
                jk.KikanFr = txtKikanFr.Text.Trim() + "01";
                jk.KikanTo = txtKikanTo.Text.Trim() + "01";
                jk.Syukei = (MDL_LU41_001.SyukeiTaisyo)cboSyukei.SelectedIndex;
                jk.SubJokenSuii.KoumokuUri = chkKoumokuUri.Checked;
                jk.SubJokenSuii.KoumokuAra = chkKoumokuAra.Checked;
                // All four lists are cleared and refilled in step, so index i refers to the same
                // month in each.
                jk.SubJokenSuii.monSimYmd.Clear();
                jk.SubJokenSuii.setlYmd.Clear();
                jk.SubJokenSuii.zenSimYmd.Clear();
                jk.SubJokenSuii.keikaTukisu.Clear();
                DateTime dtWork = DateTime.ParseExact(jk.KikanFr, "yyyyMMdd", CultureInfo.InvariantCulture);
                // Walks month by month from the start, at most 25 times. Example: a start month
                // and an end two months later add three entries, the loop breaking once ymd
                // reaches KikanTo; a longer span stops at 25 entries.
                for (int i = 1; i <= 25; i++)
                {
                    string ymd = dtWork.ToString("yyyyMMdd", CultureInfo.InvariantCulture), sim = "", setl = "";
                    // Each month's closing date and settlement date come from FK01. A failure
                    // message set here is shown by the finally block.
                    if (FK01.FK01_CalcMonSimYmd(ymd, ref sim) < 0)
                    {
                        strMSGTITLE = "月次締切日の算出に失敗しました";
                        return -255;
                    }
                    if (FK01.FK01_CalcKessanYmd(ymd, ref setl) < 0)
                    {
                        strMSGTITLE = "決算年月日の算出に失敗しました";
                        return -255;
                    }
                    jk.SubJokenSuii.monSimYmd.Add(sim);
                    jk.SubJokenSuii.setlYmd.Add(setl);
                    // 前年は年の数字だけを 1 つ引く（0229 もそのまま）
                    jk.SubJokenSuii.zenSimYmd.Add((int.Parse(sim.Substring(0, 4)) - 1).ToString("0000") + sim.Substring(4));
                    // The check comes after the append, so the end month is included. Both ymd and
                    // KikanTo end in 01, so they compare equal in the end month.
                    if (string.CompareOrdinal(ymd, jk.KikanTo) >= 0)
                    {
                        break;
                    }
                    dtWork = dtWork.AddMonths(1);
                }

                // 期首からの月数：その月度の締日が、決算期の何番目の月次締日か
                DataSet dsHanb = new DataSet();
                if (FK01.FK01_GetHanbInfoAll(ref dsHanb, ref strMSGTITLE) < 0)
                {
                    return -255;
                }
                DataTable hanb = dsHanb.Tables[0];
                // SETL_YMD becomes the primary key so Rows.Find can look up each settlement date;
                // duplicate SETL_YMD values make this assignment throw.
                hanb.PrimaryKey = new[] { hanb.Columns["SETL_YMD"] };
                for (int i = 0; i < jk.SubJokenSuii.monSimYmd.Count; i++)
                {
                    DataRow dr = hanb.Rows.Find(jk.SubJokenSuii.setlYmd[i]);
                    int keika = 0;
                    // keika becomes the position j, from 1 to 12, of the first MON_SIMYMD_j equal
                    // to the month's closing date; a match in MON_SIMYMD_4 gives 4. A missing
                    // period row or no match leaves 0 and stops the search.
                    for (int j = 1; dr != null && j <= 12 && keika == 0; j++)
                    {
                        if (jk.SubJokenSuii.monSimYmd[i] == (string)dr["MON_SIMYMD_" + j]) keika = j;
                    }
                    if (keika == 0)
                    {
                        strMSGTITLE = "経過月数の設定に失敗しました";
                        return -255;
                    }
                    jk.SubJokenSuii.keikaTukisu.Add(keika);
                }
                MDL_LU41_Main.m_Joken = jk;
                return ReadData(MDL_LU41_001.GetData_Suii);
            }
            catch (Exception ex)
            {
                strMSGTITLE = ErrText(ex);
                return -255;
            }
            finally
            {
                if (strMSGTITLE != "")
                {
                    MessageBox.Show(strMSGTITLE, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>順位表をシート 0 に出し（最後の行は合計で固定）、グラフを描く。</summary>
        private int ShowData_Juni()
        {
            string strMSGTITLE = "";
            try
            {
                // Only sheet 0 is shown, with no tabs. Trend sheets from an earlier search, at
                // index 2 and up, are removed, while template sheet 1 is kept.
                spdMain.TabStripPolicy = TabStripPolicy.Never;
                spdMain.Sheets[0].Visible = true;
                spdMain.ActiveSheetIndex = 0;
                spdMain.Sheets[1].Visible = false;
                for (int i = spdMain.Sheets.Count - 1; i >= 2; i--)
                {
                    spdMain.Sheets.RemoveAt(i);
                }
                SheetView sh = spdMain.ActiveSheet;
                // Rows are cleared, then added back one per data row.
                sh.RowCount = 0;
                string nm = C_SYUKEI_NM[(int)MDL_LU41_Main.m_Joken.Syukei];
                sh.ColumnHeader.Cells[0, (int)enmCol_Juni.GrpCd].Text = nm + "コード";
                sh.ColumnHeader.Cells[0, (int)enmCol_Juni.GrpRm].Text = nm + "略名";
                sh.ColumnHeader.Cells[0, (int)enmCol_Juni.Kikaku].Text = FK01.gstrKIKAKU_TITLE;
                // The spec column, headed by FK01.gstrKIKAKU_TITLE, is shown only when the target
                // is Hin.
                sh.Columns[(int)enmCol_Juni.Kikaku].Visible = MDL_LU41_Main.m_Joken.Syukei == MDL_LU41_001.SyukeiTaisyo.Hin;
                // For a quantity ranking, the selected and previous-year columns take the quantity
                // style; the auxiliary column is always an amount.
                bool sur = MDL_LU41_Main.m_Joken.SubJokenJuni.Koumoku == MDL_LU41_001.JuniKoumoku.Sur;
                switch (MDL_LU41_Main.m_Joken.SubJokenJuni.Koumoku)
                {
                    case MDL_LU41_001.JuniKoumoku.Uri:
                        sh.ColumnHeader.Cells[0, (int)enmCol_Juni.KoumokuSel].Text = "売上金額";
                        sh.ColumnHeader.Cells[0, (int)enmCol_Juni.KoumokuHojo].Text = "粗利金額";
                        break;
                    case MDL_LU41_001.JuniKoumoku.Ara:
                        sh.ColumnHeader.Cells[0, (int)enmCol_Juni.KoumokuSel].Text = "粗利金額";
                        sh.ColumnHeader.Cells[0, (int)enmCol_Juni.KoumokuHojo].Text = "売上金額";
                        break;
                    default:
                        sh.ColumnHeader.Cells[0, (int)enmCol_Juni.KoumokuSel].Text = "売上数量";
                        sh.ColumnHeader.Cells[0, (int)enmCol_Juni.KoumokuHojo].Text = "売上金額";
                        break;
                }
                DataTable dt = m_ds.Tables[0];
                for (int i = 0; i < dt.Rows.Count; i++)
                {
                    sh.AddRows(sh.RowCount, 1);
                    int r = sh.RowCount - 1;
                    sh.Cells[r, (int)enmCol_Juni.Juni].StyleName = C_STYLENAME_CURRENCY;
                    // Style ranges are inclusive: the code through spec columns get left text, and
                    // the three ratio columns get right-aligned text since their values are
                    // written as text.
                    sh.Cells[r, (int)enmCol_Juni.GrpCd, r, (int)enmCol_Juni.Kikaku].StyleName = C_STYLENAME_TEXT;
                    sh.Cells[r, (int)enmCol_Juni.KouseiHi, r, (int)enmCol_Juni.Nobiritu].StyleName = C_STYLENAME_TEXT_RIGHT;
                    sh.Cells[r, (int)enmCol_Juni.KoumokuSel].StyleName = sur ? C_STYLENAME_SUR : C_STYLENAME_CURRENCY;
                    sh.Cells[r, (int)enmCol_Juni.Zennen].StyleName = sur ? C_STYLENAME_SUR : C_STYLENAME_CURRENCY;
                    sh.Cells[r, (int)enmCol_Juni.KoumokuHojo].StyleName = C_STYLENAME_CURRENCY;
                    // A DBNull rank becomes a blank cell rather than zero.
                    sh.Cells[r, (int)enmCol_Juni.Juni].Value = dt.Rows[i]["JUNI"] is DBNull ? null : dt.Rows[i]["JUNI"];
                    sh.Cells[r, (int)enmCol_Juni.GrpCd].Text = dt.Rows[i]["GRP_CD"].ToString();
                    sh.Cells[r, (int)enmCol_Juni.GrpRm].Text = dt.Rows[i]["GRP_RM"].ToString();
                    sh.Cells[r, (int)enmCol_Juni.Kikaku].Text = dt.Rows[i]["KIKAKU"].ToString();
                    sh.Cells[r, (int)enmCol_Juni.KoumokuSel].Value = dt.Rows[i]["KOUMOKU_SEL"];
                    sh.Cells[r, (int)enmCol_Juni.KouseiHi].Text = dt.Rows[i]["KOUSEIHI"].ToString();
                    sh.Cells[r, (int)enmCol_Juni.RuikeiHi].Text = dt.Rows[i]["RUIKEIHI"].ToString();
                    sh.Cells[r, (int)enmCol_Juni.Nobiritu].Text = dt.Rows[i]["NOBIRITU"].ToString();
                    sh.Cells[r, (int)enmCol_Juni.Zennen].Value = dt.Rows[i]["KOUMOKU_ZEN"];
                    sh.Cells[r, (int)enmCol_Juni.KoumokuHojo].Value = dt.Rows[i]["KOUMOKU_HOJO"];
                }
                // The last data row is taken as the total: it stays frozen at the bottom while
                // scrolling and gets the total colors. With one empty table Syukei stops earlier,
                // so there is at least one row here.
                sh.FrozenTrailingRowCount = 1;
                sh.Cells[sh.RowCount - 1, 0, sh.RowCount - 1, sh.ColumnCount - 1].BackColor = FK01.gcolorGokeiBack;
                sh.Cells[sh.RowCount - 1, 0, sh.RowCount - 1, sh.ColumnCount - 1].ForeColor = FK01.gcolorGokeiFore;

                // グラフ（表の合計・0 件の行はグラフの元から除かれる）
                if (SetChartJuni(ref strMSGTITLE) < 0)
                {
                    // A chart failure leaves its message in strMSGTITLE, and finally shows it.
                    return -255;
                }
                pnlChart.Visible = true;
                SubChangeMode(MyMode.Hyoji);
                return 0;
            }
            catch (Exception ex)
            {
                strMSGTITLE = ErrText(ex);
                return -255;
            }
            finally
            {
                if (strMSGTITLE != "")
                {
                    MessageBox.Show(strMSGTITLE, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>推移表：結果の表ごとにひな形（シート 1）の写しを作って出す。コードごとの行をまとめ、最後のブロック（合計）を固定する。</summary>
        private int ShowData_Suii()
        {
            string strMSGTITLE = "";
            try
            {
                // Tabs appear only when there is more than one result table.
                spdMain.TabStripPolicy = m_ds.Tables.Count == 1 ? TabStripPolicy.Never : TabStripPolicy.Always;
                spdMain.ActiveSheetIndex = 1;
                spdMain.Sheets[0].Visible = false;
                for (int i = spdMain.Sheets.Count - 1; i >= 2; i--)
                {
                    spdMain.Sheets.RemoveAt(i);
                }
                MDL_LU41_001.typJokenSuii su = MDL_LU41_Main.m_Joken.SubJokenSuii;
                // span is the number of rows per code, 5 per checked item, so 5 or 10. It comes
                // from m_Joken, so it matches the data that was read rather than the current check
                // boxes.
                int span = (su.KoumokuUri ? 5 : 0) + (su.KoumokuAra ? 5 : 0);
                string nm = C_SYUKEI_NM[(int)MDL_LU41_Main.m_Joken.Syukei];
                foreach (DataTable dt in m_ds.Tables)
                {
                    // Each result table gets its own sheet, made by serializing template sheet 1
                    // to XML and loading it back, so the template keeps its layout for the next
                    // search.
                    SheetView sh = (SheetView)FarPoint.Win.Serializer.LoadObjectXml(typeof(SheetView), FarPoint.Win.Serializer.GetObjectXml(spdMain.Sheets[1], "CopySheet"), "CopySheet");
                    if (sh == null)
                    {
                        strMSGTITLE = "シートのコピーに失敗しました";
                        return -255;
                    }
                    // The table name becomes the sheet name after passing through
                    // SpdComm.CheckSameSheetNm against the sheets already in spdMain.
                    sh.SheetName = SpdComm.CheckSameSheetNm(spdMain, dt.TableName, false, 0);
                    sh.Visible = true;
                    spdMain.Sheets.Add(sh);
                    spdMain.ActiveSheet = sh;
                    sh.RowCount = 0;
                    // ZeroFl and BnrCd stay in the sheet but are hidden.
                    sh.Columns[(int)enmCol_Suii.ZeroFl].Visible = false;
                    sh.Columns[(int)enmCol_Suii.BnrCd].Visible = false;
                    sh.ColumnHeader.Cells[0, (int)enmCol_Suii.Cd].Text = nm + "コード";
                    sh.ColumnHeader.Cells[0, (int)enmCol_Suii.Rm].Text = nm + "略名";
                    // Inserts Count + 1 columns at Tuki_01 for the months, total and average.
                    // Example: with 3 months, the month headers go to columns 6 to 8, the total to
                    // 9 and the average to 10.
                    sh.Columns.Add((int)enmCol_Suii.Tuki_01, su.monSimYmd.Count - 1 + 2);
                    int col = (int)enmCol_Suii.Tuki_01;
                    for (int i = 0; i < su.monSimYmd.Count; i++, col++)
                    {
                        sh.Columns[col].Width = C_COLWIDTH_GATUDO;
                        sh.ColumnHeader.Cells[0, col].Text = su.monSimYmd[i].Substring(0, 4) + "年" + su.monSimYmd[i].Substring(4, 2) + "月度";
                    }
                    sh.Columns[col].Width = C_COLWIDTH_GATUDO;
                    sh.ColumnHeader.Cells[0, col].Text = "合計";
                    sh.Columns[col + 1].Width = C_COLWIDTH_GATUDO;
                    sh.ColumnHeader.Cells[0, col + 1].Text = "月平均";

                    foreach (DataRow row in dt.Rows)
                    {
                        // Each data row fills code, name, item labels and one cell per month from
                        // TUKI_1 upward; the last two columns get GOUKEI and HEIKIN.
                        sh.AddRows(sh.RowCount, 1);
                        int r = sh.RowCount - 1;
                        sh.Cells[r, (int)enmCol_Suii.Cd, r, (int)enmCol_Suii.KoumokuNm].StyleName = C_STYLENAME_TEXT;
                        sh.Cells[r, (int)enmCol_Suii.Tuki_01, r, sh.ColumnCount - 1].StyleName = C_STYLENAME_TEXT_RIGHT;
                        sh.Cells[r, (int)enmCol_Suii.Cd].Text = row["CD"].ToString();
                        sh.Cells[r, (int)enmCol_Suii.Rm].Text = row["RM"].ToString();
                        sh.Cells[r, (int)enmCol_Suii.UriAraNm].Text = row["URI_ARA_NM"].ToString();
                        sh.Cells[r, (int)enmCol_Suii.KoumokuNm].Text = row["KOUMOKU_NM"].ToString();
                        for (int i = 0; i < su.monSimYmd.Count; i++)
                        {
                            sh.Cells[r, (int)enmCol_Suii.Tuki_01 + i].Text = row["TUKI_" + (i + 1)].ToString();
                        }
                        sh.Cells[r, sh.ColumnCount - 2].Text = row["GOUKEI"].ToString();
                        sh.Cells[r, sh.ColumnCount - 1].Text = row["HEIKIN"].ToString();
                    }
                    // An empty table keeps its header-only sheet and skips the grouping, whose
                    // total block would index rows that don't exist.
                    if (sh.RowCount == 0)
                    {
                        continue;
                    }
                    // コードごとに白と水色を交互に、コード・名称はまとめ、区分（売上・粗利）は 5 行ずつまとめる
                    for (int i = 0; i < sh.RowCount; i += span)
                    {
                        // Blocks of span rows alternate colors by block number, and code and name
                        // are merged over each block. Example with both items checked: span is 10,
                        // rows 0 to 9 are white and rows 10 to 19 light blue.
                        sh.Cells[i, 0, i + span - 1, sh.ColumnCount - 1].BackColor = (i / span) % 2 == 0 ? Color.White : FK01.gcolorLightBlue;
                        sh.Cells[i, (int)enmCol_Suii.Cd].RowSpan = span;
                        sh.Cells[i, (int)enmCol_Suii.Rm].RowSpan = span;
                    }
                    // The sales/profit label is merged in 5-row groups, one group per item within
                    // each block.
                    for (int i = 0; i < sh.RowCount; i += 5)
                    {
                        sh.Cells[i, (int)enmCol_Suii.UriAraNm].RowSpan = 5;
                    }
                    // The last block is the total: its span rows are frozen at the bottom and get
                    // the total colors.
                    sh.FrozenTrailingRowCount = span;
                    sh.Cells[sh.RowCount - span, 0, sh.RowCount - 1, sh.ColumnCount - 1].BackColor = FK01.gcolorGokeiBack;
                    sh.Cells[sh.RowCount - span, 0, sh.RowCount - 1, sh.ColumnCount - 1].ForeColor = FK01.gcolorGokeiFore;
                }
                // Index 2 is the first result sheet, since 0 and 1 are the ranking sheet and the
                // template.
                spdMain.ActiveSheetIndex = 2;
                SubChangeMode(MyMode.Hyoji);
                return 0;
            }
            catch (Exception ex)
            {
                strMSGTITLE = ErrText(ex);
                return -255;
            }
            finally
            {
                if (strMSGTITLE != "")
                {
                    MessageBox.Show(strMSGTITLE, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>モードごとのパネルの表示とファンクションキー。表示中だけ F10（エクセル）が使える。</summary>
        private void SubChangeMode(MyMode PI_Mode)
        {
            // pnl1 is hidden only after a startup error.
            pnl1.Visible = PI_Mode != MyMode.InitErr;
            // F5 to F9 and F11 are never usable on this screen.
            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F10, PI_Mode == MyMode.Hyoji ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse);
            if (PI_Mode == MyMode.Hyoji)
            {
                spdMain.Visible = true;
                this.ActiveControl = spdMain;
            }
            m_mode = PI_Mode;
        }

        /// <summary>順位表は日付（yyyyMMdd）と順位の項目、推移表は年月度（yyyyMM）と出す項目</summary>
        private void cboTyohyo_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Index 0 is the ranking report.
            bool juni = cboTyohyo.SelectedIndex == 0;
            foreach (Ctl_GcColorDate d in new[] { txtKikanFr, txtKikanTo })
            {
                // Ranking picks full dates from a month calendar; trend picks months from a year
                // calendar, and the display adds 月度.
                d.DropDownCalendar.CalendarType = juni ? CalendarType.MonthView : CalendarType.YearView;
                d.Fields.Clear();
                // This changes what the date boxes' Text holds: GetJuniData uses it as is, and
                // GetSuiiData appends 01.
                d.Fields.AddRange(juni ? "yyyMMdd" : "yyyMM");
                d.DisplayFields.Clear();
                d.DisplayFields.AddRange(juni ? "yyyy/MM/dd" : "yyyy年MM月度");
            }
            // Ranking uses one radio item; trend uses check boxes, either or both of which may be
            // on.
            radUri.Visible = juni;
            radAra.Visible = juni;
            radSur.Visible = juni;
            chkKoumokuUri.Visible = !juni;
            chkKoumokuAra.Visible = !juni;
        }

        /// <summary>F10 エクセル：保存先を選ばせ、表示中のデータからワークテキストを作り、テンプレートのマクロで作成する。</summary>
        protected override void SubF10Syori()
        {
            string strMSGTITLE = "";
            try
            {
                this.Enabled = false;
                this.Cursor = Cursors.WaitCursor;
                // The template must exist before the user is asked for a save path.
                string template = FK01.gstrXlsDirNm + "\\" + m_ExcelTemplateNm;
                if (Com05.Com05_CheckFileExist(template, false) != 0)
                {
                    strMSGTITLE = "デザインファイルがありません\r\n(" + template + ")";
                    return;
                }
                // The report kind comes from the last search's conditions, not the combo, so the
                // export follows what is on screen even if the combo changed afterwards.
                bool juni = MDL_LU41_Main.m_Joken.Tyohyo == MDL_LU41_001.TyohyoSyu.Juni;
                string strSaveFilePath;
                using (SaveFileDialog sfd = new SaveFileDialog())
                {
                    // ファイル名は最後に集計した条件から
                    sfd.FileName = C_SYUKEI_NM[(int)MDL_LU41_Main.m_Joken.Syukei] + "別売上" + (juni ? "順位表" : "推移表");
                    sfd.InitialDirectory = FK01.gstrMyTmpDirNm;
                    sfd.Filter = "エクセルファイル(*.xlsx)|*.xlsx|すべてのファイル(*.*)|*.*";
                    sfd.FilterIndex = 1;
                    sfd.Title = "保存先のファイルを指定してください";
                    if (sfd.ShowDialog() != DialogResult.OK)
                    {
                        return;
                    }
                    strSaveFilePath = sfd.FileName;
                }
                // An existing file at the chosen path is deleted first. File.Delete does nothing
                // when no file exists, and a delete that throws ends the export with a message.
                try
                {
                    System.IO.File.Delete(strSaveFilePath);
                }
                catch (Exception ex)
                {
                    strMSGTITLE = "既存ファイルの削除に失敗しました\r\n" + ex.Message;
                    return;
                }
                // The work text goes to the temp directory; the constant starts with a backslash
                // to join the path.
                string strWkTextPath = FK01.gstrMyTmpDirNm + C_WK_TXTFILE_NM;
                int ret = juni ? MakeExcelWkTxt_Juni(ref strWkTextPath, ref strSaveFilePath, ref strMSGTITLE)
                               : MakeExcelWkTxt_Suii(ref strWkTextPath, ref strSaveFilePath, ref strMSGTITLE);
                if (ret < 0)
                {
                    return;
                }
                // This screen is brought to the front before the macro runs.
                IntPtr h = this.Handle;
                string dummy = "";
                FK01.FK01_FncToTopGamen(ref h, ref dummy);
                // The work text path goes to the macro as its argument along with the save path;
                // any error text comes back in strMSGTITLE for finally to show.
                Com08.COM08_RunMacro(FK01.gstrXlsDirNm, m_ExcelTemplateNm, juni ? C_LST_MACRO_NM_JUNI : C_LST_MACRO_NM_SUII, strSaveFilePath, ref strMSGTITLE, new string[] { strWkTextPath });
            }
            catch (Exception ex)
            {
                strMSGTITLE = ErrText(ex);
            }
            finally
            {
                // The form is re-enabled on every exit, including a cancelled dialog or a missing
                // template.
                this.Enabled = true;
                this.Cursor = Cursors.Default;
                if (strMSGTITLE != "")
                {
                    MessageBox.Show(strMSGTITLE, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }
    }
}

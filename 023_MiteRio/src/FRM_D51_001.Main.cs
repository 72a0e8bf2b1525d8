/*
 * Shows the book stock of one warehouse's items as of a stocktaking date, takes the counted
 * quantities, and registers their differences as one stocktaking slip. The constructor checks the
 * user's rights, registers the grid styles and hooks up the events. SubDataSearch fills m_Meisai
 * and the grid and records the warehouse and date it used. A single overlay editor (ShowEditor,
 * HideEditor, CellUpdateFromEditor) edits the count and remark cells. For an update, the grid is
 * read back into m_Meisai, checked, and turned into m_NskNew's header and lines; bgwKousin_DoWork
 * registers it on a worker thread, and SubAfterKousinBtn reports the result.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    /// <summary>
    /// 棚卸入力：倉庫の商品の帳簿数を表示し（表示）、入力した棚卸数との差を棚卸の入出庫伝票（伝区 713）として登録する（F5）。
    /// 定数と型、フォームの開始、表示、明細のセルのエディタ、更新と裏での登録。
    /// </summary>
    public partial class FRM_D51_001
    {
        #region "定数・型"

        /// <summary>
        /// Used as the caption of every message box here and, in InitializeComponent, as the window
        /// title.
        /// </summary>
        private const string C_GAMEN_NAME = "棚卸入力";
        /// <summary>棚卸の伝区</summary>
        private const string C_DENKU_TANA = "713";

        /// <summary>
        /// Named styles registered on spd1 by the constructor; SetSpdInfo gives each grid field one
        /// of them: plain text, a quantity style, or a checkbox.
        /// </summary>
        private const string C_STYLENAME_TEXT = "TEXT";
        private const string C_STYLENAME_SUR = "SUR";
        private const string C_STYLENAME_CHK = "CHK";

        /// <summary>明細 1 件：商品の帳簿数と棚卸数、評価に使う商品マスタ・倉庫別商品・倉庫商品累計の値</summary>
        private struct typMeisai
        {
            public string HIN_CD;
            public string HIN_NM1;
            public string KIKAKU;
            public string TANI_NM;
            /// <summary>
            /// TYOUBO_SUR is the book quantity. TANA_SUR, GAP_SUR, BIKOU and CHECK_MK are read back
            /// from grid fields 5, 6, 8 and 9 by ReadSpdToMeisaiList.
            /// </summary>
            public decimal TYOUBO_SUR;
            public decimal TANA_SUR;
            public decimal GAP_SUR;
            public string TANA_HOU_NM;
            public string BIKOU;
            public bool CHECK_MK;
            /// <summary>
            /// The Hin_ values come from the item master. The Shm_ and Shr_ values feed
            /// CalcSoukoAvgTnk when an item is priced by the warehouse moving average.
            /// </summary>
            public string HIN_SYU_CD;
            public decimal Hin_HGEN_TNK_NUKI;
            public decimal Hin_TANI_JUR;
            public decimal Hin_HIRI_SUR;
            public FKDef.genmTanaHou Hin_TANA_HOU;
            public FKDef.genmKngHsuFl Hin_KNG_HSU_FL;
            public string Shm_ST_KAZN_YMD;
            public decimal Shm_ST_KAZN_SUR;
            public decimal Shm_ST_KAZN_KIN_NUKI;
            public decimal Shr_RUIKEI_SUR;
            public decimal Shr_RUIKEI_ZEIOFF;

            public void Initialize()
            {
                // Assigning a new value resets every field to its default (zero, false or null);
                // the string fields are then set to empty instead of null.
                this = new typMeisai();
                HIN_CD = ""; HIN_NM1 = ""; KIKAKU = ""; TANI_NM = ""; TANA_HOU_NM = ""; BIKOU = ""; HIN_SYU_CD = ""; Shm_ST_KAZN_YMD = "";
            }
        }

        private struct typGamenKyoka
        {
            /// <summary>
            /// Set from the user's add right in the constructor; SubDataSearch turns on F5 only
            /// when it is true.
            /// </summary>
            public bool EditValue;
        }

        private enum bgKousinType
        {
            /// <summary>
            /// The only task, and the only case bgwKousin_DoWork handles.
            /// </summary>
            DataInsert
        }

        private enum bgKousinResult
        {
            Ok,
            Err
        }

        /// <summary>裏で行う更新の指示と結果</summary>
        private struct typBgKousinInfo
        {
            public bgKousinType TaskType;
            /// <summary>
            /// MntYmd is passed to InsertOneDenpyo. DenNoMsg and SaiWrnMsg are returned by that
            /// call and shown after a successful insert.
            /// </summary>
            public string MntYmd;
            public bgKousinResult Result;
            public string ErrMsg;
            public string DenNoMsg;
            public string SaiWrnMsg;
            /// <summary>
            /// Where SubAfterKousinBtn puts the cursor after a failure: a grid cell if both indexes
            /// are set, otherwise FocusCtl.
            /// </summary>
            public int FocusRow;
            public int FocusCol;
            public Control FocusCtl;

            public void Initialize()
            {
                // Result starts as Err, so only an explicit success changes it.
                TaskType = bgKousinType.DataInsert;
                MntYmd = "";
                Result = bgKousinResult.Err;
                ErrMsg = "";
                DenNoMsg = "";
                SaiWrnMsg = "";
                FocusRow = -1;
                FocusCol = -1;
                FocusCtl = null;
            }
        }

        /// <summary>更新の後に続けて起動する処理（この画面にはない）</summary>
        private struct typBgKick
        {
            public void Initialize()
            {
            }
        }

        #endregion

        #region "変数"

        /// <summary>
        /// Entry i belongs to grid row i * DanSuu; SetSpdInfo sets DanSuu to 1, so entry i is row
        /// i.
        /// </summary>
        private List<typMeisai> m_Meisai = new List<typMeisai>();
        private SpdComm2.gtypSpdInfo m_SpdInfo;
        private typGamenKyoka m_GamenKyoka;
        private typBgKousinInfo m_BgKousin;
        private typBgKick m_BgKick;
        /// <summary>
        /// The overlay editor that is showing, or null when none is. m_curRow and m_curCol keep the
        /// last cell ShowEditor was given, even after the editor is hidden.
        /// </summary>
        private Control m_curEditor;
        private int m_curRow = -1;
        private int m_curCol = -1;

        private CLS_D41_Nsk m_clsNsk;
        /// <summary>登録する棚卸の伝票</summary>
        private CLS_D41_Nsk.gtypNskHd m_NskNew;
        /// <summary>表示したときの倉庫と棚卸日（明細の帳簿数はこの条件のもの）</summary>
        private string m_sHyojiSoukoCd = "";
        private string m_sHyojiDenYmd = "";

        #endregion

        #region "フォーム"

        public FRM_D51_001()
        {
            InitializeComponent();

            string strErrMsg = "";
            try
            {
                int kengen = 0;
                // When the rights lookup fails, strErrMsg holds its message. The finally block
                // then shows it and aborts the form, because finally also runs on an early return.
                if (FK01.FK01_GetKengen(FK01.gstrPgID, FK01.gstrInpMan, ref kengen, ref strErrMsg) != 0)
                {
                    return;
                }
                if (!FK01.FK01_Kengen_CanUse(kengen))
                {
                    strErrMsg = "この画面を使用する権限がありません。";
                    return;
                }
                m_GamenKyoka.EditValue = FK01.FK01_Kengen_CanAdd(kengen);
                // Created only after the rights checks pass; on an early return it stays null.
                m_clsNsk = new CLS_D41_Nsk(ref FK01.gcnnMain);
                m_NskNew.Initialize();

                // The style helpers take the spread by ref, so a local copy is passed and then
                // assigned back at 520.
                FpSpread spd = spd1;
                if (SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT, ref strErrMsg) != 0) return;
                // Quantities may range from -9999999 to 9999999, with FK01.gKetaSUR_SYOSU_DISP
                // decimals shown; negatives are needed for the difference column.
                if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_SUR, FK01.gKetaSUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref strErrMsg) != 0) return;
                if (SpdComm.AddNamedStyle_CheckBox(ref spd, C_STYLENAME_CHK, ref strErrMsg, true) != 0) return;
                spd1 = spd;
                SetSpdInfo();

                txtDenYmd.Value = DateTime.Today;
                // Clearing Modified means today's default date does not count as a user edit.
                txtDenYmd.Modified = false;
                // F5 to F11 all start unusable; SubDataSearch enables F5 after a successful
                // display.
                foreach (SyoriBtnIdxCom idx in new[] { SyoriBtnIdxCom.F5, SyoriBtnIdxCom.F6, SyoriBtnIdxCom.F7, SyoriBtnIdxCom.F8, SyoriBtnIdxCom.F9, SyoriBtnIdxCom.F10, SyoriBtnIdxCom.F11 })
                {
                    SyoriBtnChg(idx, SyoriBtnState.OutOfUse);
                }

                btnHyoji.Click += (s, e) => SubDataSearch();
                spd1.EnterCell += spd1_EnterCell;
                foreach (Control c in new Control[] { txtEditorNum, txtEditorStr })
                {
                    c.KeyDown += Editor_KeyDown;
                    // Leaving an editor writes its value to the cell, with no next focus target.
                    c.Validated += (s, e) => CellUpdateFromEditor(null);
                }
                spd1.KeyDown += Editor_KeyDown;
                bgwKousin.DoWork += bgwKousin_DoWork;
                bgwKousin.RunWorkerCompleted += (s, e) => SubAfterKousinBtn();
                this.Shown += (s, e) => { string msg = ""; if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, this.Handle, ref msg) < 0) MessageBox.Show(msg, C_GAMEN_NAME); };
            }
            catch (Exception ex)
            {
                // Frame 0 is this constructor, so the message names this class and method.
                StackFrame sf = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.DialogResult = DialogResult.Abort;
                }
            }
        }

        /// <summary>
        /// 明細の項目（1 件 1 行、項目 n は列 n）：商品コード、品名、規格、単位、帳簿数、棚卸数（入力）、差数、棚卸方法、
        /// 備考・棚替（差数のあるときだけ入力）
        /// </summary>
        private void SetSpdInfo()
        {
            // One row per item, 10 fields on 10 columns, and field n sits in column n.
            m_SpdInfo.DanSuu = 1;
            m_SpdInfo.FldCnt_Dsp = 10;
            m_SpdInfo.FldCnt_All = 10;
            m_SpdInfo.ColCnt_Dsp = 10;
            m_SpdInfo.ColCnt_All = 10;
            m_SpdInfo.Fld = new SpdComm2.gtypSpdFldInfo[m_SpdInfo.FldCnt_All];
            m_SpdInfo.BlankCellStyleNm = C_STYLENAME_TEXT;
            for (int i = 0; i < m_SpdInfo.FldCnt_All; i++)
            {
                ref SpdComm2.gtypSpdFldInfo fld = ref m_SpdInfo.Fld[i];
                fld.Initialize();
                fld.Nm = i.ToString();
                fld.Retu = i;
                // Every field except 5 (count), 8 (remark) and 9 (recount check) is marked IsSkip.
                fld.IsSkip = i != 5 && i != 8 && i != 9;
                // Fields 4 to 6 (book, count, difference) get the quantity style, field 9 the
                // checkbox, and all others text.
                fld.CellStyleNm = i == 4 || i == 5 || i == 6 ? C_STYLENAME_SUR : i == 9 ? C_STYLENAME_CHK : C_STYLENAME_TEXT;
                fld.ValueAsNewRow = i == 9 ? (object)false : null;
            }
        }

        #endregion

        #region "表示"

        /// <summary>表示：条件の倉庫の商品の帳簿数を明細に出す</summary>
        private void SubDataSearch()
        {
            string strMsg = "";
            Control focusCtl = null;
            try
            {
                // No update is written, because the rows the editor belongs to are about to be
                // cleared.
                HideEditor(false);
                spd1_Main.RowCount = 0;
                m_Meisai.Clear();
                // F5 stays off until this display succeeds, so a failed display cannot leave an
                // old list registrable.
                SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse);
                if (txtDenYmd.Value == null)
                {
                    focusCtl = txtDenYmd;
                    strMsg = "棚卸日を入力して下さい。";
                    return;
                }
                if (txtSoukoCd.Text.Trim() == "")
                {
                    focusCtl = txtSoukoCd;
                    strMsg = "倉庫を入力して下さい。";
                    return;
                }
                // GetMeisaiData fills m_Meisai; when it fails, focus goes back to the warehouse.
                if (GetMeisaiData(ref strMsg) != 0)
                {
                    focusCtl = txtSoukoCd;
                    return;
                }
                if (SetSpdFromList(m_Meisai, ref strMsg) != 0)
                {
                    return;
                }
                // These recorded values are what ErrCheck_2 compares against and what
                // ReadHdControlsToStruct puts into the slip.
                m_sHyojiSoukoCd = txtSoukoCd.Text.Trim();
                m_sHyojiDenYmd = txtDenYmd.Text;
                // Example: a user without the add right, or a warehouse with no items, leaves F5
                // off.
                if (m_GamenKyoka.EditValue && m_Meisai.Count > 0)
                {
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse);
                }
                // If an editor was left showing it gets the focus; if m_curEditor is null, the
                // finally block moves no focus.
                focusCtl = m_curEditor;
            }
            catch (Exception ex)
            {
                StackFrame sf = new StackTrace().GetFrame(0);
                strMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                if (strMsg != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                if (focusCtl != null)
                {
                    focusCtl.Focus();
                }
            }
        }

        #endregion

        #region "明細のセルのエディタ"

        /// <summary>
        /// セル (PI_Row, PI_Col) の棚卸数・備考の欄にエディタを重ねて値を入れる（入力できないセル、棚替のチェックには出さない）。
        /// PI_SetFocus でフォーカスを移し、PI_SelectAll で文字を選択する。
        /// </summary>
        private void ShowEditor(int PI_Row, int PI_Col, bool PI_SetFocus, bool PI_SelectAll)
        {
            HideEditor(false);
            int fld = -1, dan = -1;
            // Maps the grid cell to its field and to the row within the item (dan).
            SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref fld, ref dan);
            // These are stored even when no editor is shown, so Editor_KeyDown on the grid itself
            // moves on from this cell.
            m_curRow = PI_Row;
            m_curCol = PI_Col;
            SheetView sht = spd1_Main;
            // Only fields 5 and 8, on an existing editable row, get an editor. Any other cell,
            // including the check in field 9, is left to the spread.
            if ((fld != 5 && fld != 8) || PI_Row >= sht.RowCount || !SpdComm.GetCellState_Editable(ref sht, PI_Row, PI_Col))
            {
                if (PI_SetFocus && !spd1.Focused)
                {
                    spd1.Focus();
                }
                return;
            }
            if (fld == 5)
            {
                txtEditorNum.SetDisplayFields(FK01.gKetaSUR_SYOSU_DISP, ",");
                txtEditorNum.Value = SpdComm.GetCellValue_Decimal(ref sht, PI_Row, PI_Col);
                m_curEditor = txtEditorNum;
            }
            else
            {
                txtEditorStr.Text = SpdComm.GetCellValue_String(ref sht, PI_Row, PI_Col);
                m_curEditor = txtEditorStr;
            }
            ((GrapeCity.Win.Editors.EditBase)m_curEditor).Modified = false;
            Rectangle rect = spd1.GetCellRectangle(0, 0, PI_Row, PI_Col);
            // The cell rectangle is shifted by spd1's position, with a minimum size of 60 by 20;
            // for example, a 40x18 cell gets a 60x20 editor.
            m_curEditor.Bounds = new Rectangle(spd1.Left + rect.Left, spd1.Top + rect.Top, Math.Max(rect.Width, 60), Math.Max(rect.Height, 20));
            m_curEditor.Visible = true;
            m_curEditor.BringToFront();
            if (PI_SetFocus)
            {
                m_curEditor.Focus();
                if (PI_SelectAll)
                {
                    ((TextBox)m_curEditor).SelectAll();
                }
            }
        }

        /// <summary>エディタを隠す。PI_Update なら先にエディタの値をセルに書き戻す。</summary>
        private void HideEditor(bool PI_Update)
        {
            if (m_curEditor == null)
            {
                return;
            }
            if (PI_Update)
            {
                CellUpdateFromEditor(null);
            }
            // Clearing m_curEditor before hiding makes any CellUpdateFromEditor call that follows,
            // such as from the Validated handler, return at its null check.
            Control editor = m_curEditor;
            m_curEditor = null;
            editor.Visible = false;
        }

        /// <summary>エディタの値を今のセルに書く。棚卸数なら差数を計算し直す（PI_NewFocusCtl は次にフォーカスを受けるもの）。</summary>
        private void CellUpdateFromEditor(Control PI_NewFocusCtl)
        {
            // Returns when there is no editor or its value is unchanged, so simply moving through
            // cells writes nothing.
            if (m_curEditor == null || !((GrapeCity.Win.Editors.EditBase)m_curEditor).Modified)
            {
                return;
            }
            SheetView sht = spd1_Main;
            bool chg = false;
            if (m_curEditor == txtEditorNum)
            {
                // An emptied number is written as 0. Because sht was passed by ref, it is assigned
                // back on the next line.
                SpdComm.SetCellValue_Decimal(ref sht, m_curRow, m_curCol, txtEditorNum.Value ?? 0m, ref chg);
                spd1_Main = sht;
                txtEditorNum.Modified = false;
                // m_curRow - m_curRow % DanSuu is the first row of the item; with DanSuu 1 that is
                // m_curRow, and with DanSuu 2 row 5 would give 4.
                SpdInput_On_TanaSur(m_curRow - m_curRow % m_SpdInfo.DanSuu);
            }
            else
            {
                SpdComm.SetCellValue_String(ref sht, m_curRow, m_curCol, txtEditorStr.Text, ref chg);
                spd1_Main = sht;
                txtEditorStr.Modified = false;
            }
        }

        /// <summary>エディタ・スプレッド（棚替のチェック）の Enter：次の入力できるセルへ。上下の矢印：上下の明細の同じ項目へ。</summary>
        private void Editor_KeyDown(object sender, KeyEventArgs e)
        {
            SpdComm2.SearchDirection dir;
            // Keys pressed with Shift, Ctrl or Alt are left to the control.
            if (e.Modifiers != Keys.None)
            {
                return;
            }
            switch (e.KeyCode)
            {
                case Keys.Return: dir = SpdComm2.SearchDirection.NextEditableNoSkip; break;
                case Keys.Up: dir = SpdComm2.SearchDirection.Up; break;
                case Keys.Down: dir = SpdComm2.SearchDirection.Down; break;
                default: return;
            }
            e.Handled = true;
            e.SuppressKeyPress = true;
            int row = m_curRow, col = m_curCol;
            // The value is written back before searching, and m_curRow and m_curCol survive
            // HideEditor, so the search starts from the cell just left.
            HideEditor(true);
            SheetView sht = spd1_Main;
            SpdComm2.SearchNextCell(ref m_SpdInfo, ref sht, m_curRow, m_curCol, dir, ref row, ref col);
            spd1_Main.SetActiveCell(row, col);
            ShowEditor(row, col, true, true);
        }

        /// <summary>セルに移った（クリック・キー）：エディタを出す（棚替のチェックはスプレッドに任せる）</summary>
        private void spd1_EnterCell(object sender, EnterCellEventArgs e)
        {
            // Entering the cell the editor is already on does nothing, so the editor is not
            // rebuilt and its selection is kept.
            if (m_curEditor != null && m_curRow == e.Row && m_curCol == e.Column)
            {
                return;
            }
            HideEditor(true);
            // Clicking shows the editor without selecting its text, unlike Enter and the arrow
            // keys.
            ShowEditor(e.Row, e.Column, true, false);
        }

        #endregion

        #region "更新"

        /// <summary>F5 更新</summary>
        protected override void SubF5Syori()
        {
            SubDataInsert();
        }

        /// <summary>明細の棚卸数・差数・備考・棚替を明細の一覧に読む。0、または -255（PO_ErrMsg）。</summary>
        private int ReadSpdToMeisaiList(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            SheetView sht = spd1_Main;
            // Stops at the shorter of the list and the grid, so the two can never be read out of
            // step.
            for (int i = 0; i < m_Meisai.Count && i * m_SpdInfo.DanSuu < sht.RowCount; i++)
            {
                int row = i * m_SpdInfo.DanSuu;
                typMeisai m = m_Meisai[i];
                m.TANA_SUR = SpdComm.GetCellValue_Decimal(ref sht, row + m_SpdInfo.Fld[5].Dan, m_SpdInfo.Fld[5].Retu);
                m.GAP_SUR = SpdComm.GetCellValue_Decimal(ref sht, row + m_SpdInfo.Fld[6].Dan, m_SpdInfo.Fld[6].Retu);
                m.BIKOU = SpdComm.GetCellValue_String(ref sht, row + m_SpdInfo.Fld[8].Dan, m_SpdInfo.Fld[8].Retu);
                // An empty check cell counts as unchecked.
                m.CHECK_MK = Convert.ToBoolean(sht.Cells[row + m_SpdInfo.Fld[9].Dan, m_SpdInfo.Fld[9].Retu].Value ?? false);
                m_Meisai[i] = m;
            }
            return 0;
        }

        /// <summary>
        /// 更新のチェック：表示した倉庫と棚卸日のままであること、差数のある明細があること。0、またはエラー（PO_ErrMsg、
        /// PO_FocusCtl か PO_ErrRow・PO_ErrCol に直す場所）。
        /// </summary>
        private int ErrCheck_2(ref Control PO_FocusCtl, ref int PO_ErrRow, ref int PO_ErrCol, ref string PO_ErrMsg)
        {
            PO_FocusCtl = null;
            PO_ErrRow = -1;
            PO_ErrCol = -1;
            PO_ErrMsg = "";
            // Example: if the warehouse is changed after 表示, the book quantities no longer match,
            // so the focus goes to 表示.
            if (txtSoukoCd.Text.Trim() != m_sHyojiSoukoCd || txtDenYmd.Text != m_sHyojiDenYmd)
            {
                PO_FocusCtl = btnHyoji;
                PO_ErrMsg = "倉庫か棚卸日が表示したときと変わっています。もう一度表示して下さい。";
                return -1;
            }
            // Depends on GAP_SUR having been read from the grid by ReadSpdToMeisaiList first.
            if (!m_Meisai.Exists(m => m.GAP_SUR != 0m))
            {
                // Points at the count cell of the first item.
                PO_ErrRow = m_SpdInfo.Fld[5].Dan;
                PO_ErrCol = m_SpdInfo.Fld[5].Retu;
                PO_ErrMsg = "帳簿数と棚卸数に差のある明細がありません。";
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// 棚卸の伝票のヘッダ：棚卸日（決算日・在庫月）、伝区 713、出庫倉庫に表示した倉庫、ログオンの担当者とその部課・事業所。
        /// 0、または -255（PO_ErrMsg）。
        /// </summary>
        private int ReadHdControlsToStruct(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            m_NskNew.Initialize();
            m_NskNew.KAISYA_CD = FK01.gstrKaiCd;
            // A result of -100 means the date is older than the earliest registered fiscal period.
            // Other failures return -255 without setting a message here.
            int ret = FK01.FK01_CalcKessanYmd(txtDenYmd.Text, ref m_NskNew.SETL_YMD);
            if (ret != 0)
            {
                if (ret == -100)
                {
                    PO_ErrMsg = "登録されている販売年度情報の最古の決算期より古い日付を" + "\r\n" + "棚卸日に入力することはできません。";
                }
                return -255;
            }
            FK01.FK01_CalcMonSimYmd(txtDenYmd.Text, ref m_NskNew.MON_SIMYMD);
            m_NskNew.DEN_YMD = txtDenYmd.Text;
            m_NskNew.OUT_YMD = txtDenYmd.Text;
            m_NskNew.DENKU_CD = C_DENKU_TANA;
            // Uses the warehouse that was displayed; ErrCheck_2 has already made sure it equals
            // the current input.
            m_NskNew.SYUSOUKO_CD = m_sHyojiSoukoCd;
            m_NskNew.TAN_CD = FK01.gstrInpMan;
            // The department and office are filled only when the staff lookup succeeds; otherwise
            // they keep the values from Initialize.
            if (FK02.FK02_Search_Tanto(FK01.gstrInpMan, false, FK02.FK02Siyokbn.SiyoAll, "", "") == 0)
            {
                m_NskNew.BUKA_CD = FK02.gusrFK02_Tanto.BUKA_CD;
                m_NskNew.JIGYOU_CD = FK02.gusrFK02_Tanto.JIGYOU_CD;
            }
            m_NskNew.INPMAN = FK01.gstrInpMan;
            m_NskNew.KousinSiji = CLS_D41_Nsk.enmKouSiji.Add;
            return 0;
        }

        /// <summary>
        /// 棚卸の伝票の明細：差数のある商品ごとに、数量は棚卸数と帳簿数の差（帳簿数を棚卸数にする）、単価は商品の棚卸方法で
        /// （最終仕入単価、倉庫の移動平均単価、ほかは標準原価）、金額はその積を商品の端数処理で丸めたもの。0、または -255。
        /// </summary>
        private int MakeBdList(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            // Cleared first so that a repeated update does not add the lines twice.
            m_NskNew.Bd.Clear();
            foreach (typMeisai m in m_Meisai)
            {
                if (m.GAP_SUR == 0m)
                {
                    continue;
                }
                // The standard cost is the price unless the item's stock method picks another one.
                decimal tanka = m.Hin_HGEN_TNK_NUKI;
                switch (m.Hin_TANA_HOU)
                {
                    case FKDef.genmTanaHou.LastSir:
                        // The last purchase price is looked up as of the displayed stocktaking
                        // date.
                        if (GetLastSirTnk(m.HIN_CD, FKDef.genmTaxProcFl.DenSoto, 0, FKDef.genmTankaFl.parSur, m_sHyojiDenYmd, ref tanka, ref PO_ErrMsg) != 0) return -255;
                        break;
                    case FKDef.genmTanaHou.SoukoMovingAvg:
                        if (CalcSoukoAvgTnk(FKDef.genmTankaFl.parSur, m.Hin_HIRI_SUR, m.Shm_ST_KAZN_SUR, m.Shm_ST_KAZN_KIN_NUKI, m.Shr_RUIKEI_SUR, m.Shr_RUIKEI_ZEIOFF, ref tanka, ref PO_ErrMsg) != 0) return -255;
                        break;
                }
                CLS_D41_Nsk.gtypNskBd bd = new CLS_D41_Nsk.gtypNskBd();
                bd.Initialize();
                // Only lines with a difference are included, so MEI_SEQ and LINE_NO run 1, 2, 3
                // without gaps.
                bd.MEI_SEQ = m_NskNew.Bd.Count + 1;
                bd.LINE_NO = bd.MEI_SEQ;
                bd.DENKU_CD = C_DENKU_TANA;
                bd.HIN_CD = m.HIN_CD;
                bd.HIN_NM1 = m.HIN_NM1;
                bd.KIKAKU = m.KIKAKU;
                bd.HIN_SYU_CD = m.HIN_SYU_CD;
                bd.TANI_NM = m.TANI_NM;
                bd.TANI_JUR = m.Hin_TANI_JUR;
                // Example: book 10 and count 7 give SUR -3. With TANI_JUR 12, JUR is -36. With a
                // price of 150, KIN is -450, rounded to 0 decimals by the item's rounding flag.
                bd.SUR = m.TANA_SUR - m.TYOUBO_SUR;
                bd.JUR = bd.SUR * m.Hin_TANI_JUR;
                bd.TANKA = tanka;
                bd.KIN = Conversions.ToDecimal(Com07.COM07_RoundDecimal(bd.SUR * tanka, 0, (Com07.Com07_RoundKbn)m.Hin_KNG_HSU_FL, false));
                bd.ZEIOFF = bd.KIN;
                bd.BIKOU = m.BIKOU;
                bd.CHECK_MK = m.CHECK_MK ? 1 : 0;
                bd.INPMAN = FK01.gstrInpMan;
                bd.Hin_TANA_HOU = m.Hin_TANA_HOU;
                bd.Hin_KNG_HSU_FL = m.Hin_KNG_HSU_FL;
                bd.KousinSiji = CLS_D41_Nsk.enmKouSiji.Add;
                m_NskNew.Bd.Add(bd);
            }
            return 0;
        }

        /// <summary>裏での更新：棚卸の伝票を採番して登録する（入出庫データと倉庫商品累計）</summary>
        private void bgwKousin_DoWork(object sender, DoWorkEventArgs e)
        {
            // Runs on the worker thread and touches only m_clsNsk, m_NskNew and m_BgKousin, never
            // a control.
            try
            {
                switch (m_BgKousin.TaskType)
                {
                    case bgKousinType.DataInsert:
                        // Result becomes Ok only when the insert returns 0; otherwise it keeps its
                        // earlier value.
                        if (m_clsNsk.InsertOneDenpyo(ref m_NskNew, m_BgKousin.MntYmd, true, ref m_BgKousin.ErrMsg, ref m_BgKousin.DenNoMsg, ref m_BgKousin.SaiWrnMsg) == 0)
                        {
                            m_BgKousin.Result = bgKousinResult.Ok;
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // An exception is turned into an error result, so the completed handler still
                // reports it.
                m_BgKousin.ErrMsg = ex.Message;
                m_BgKousin.Result = bgKousinResult.Err;
            }
        }

        /// <summary>
        /// 更新の後：結果を知らせる。登録できたら明細を消し（次の表示で帳簿数は棚卸数になる）、できなければエラーの場所に戻る。
        /// </summary>
        private void SubAfterKousinBtn()
        {
            // Runs on the UI thread when the worker finishes, and turns the form back on first.
            this.Enabled = true;
            if (m_BgKousin.Result == bgKousinResult.Ok)
            {
                // Trim drops the trailing line breaks when there is no warning message.
                MessageBox.Show(("棚卸データを登録しました。" + "\r\n" + m_BgKousin.DenNoMsg + "\r\n\r\n" + m_BgKousin.SaiWrnMsg).Trim(), C_GAMEN_NAME,
                                MessageBoxButtons.OK, MessageBoxIcon.Information);
                // The grid is cleared and F5 is turned off, so registering again needs a new
                // display.
                HideEditor(false);
                spd1_Main.RowCount = 0;
                m_Meisai.Clear();
                SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse);
                txtSoukoCd.Focus();
                return;
            }
            if (m_BgKousin.ErrMsg != "")
            {
                MessageBox.Show(m_BgKousin.ErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            // The row is checked against the grid's current row count before the editor is placed
            // there.
            if (m_BgKousin.FocusRow >= 0 && m_BgKousin.FocusCol >= 0 && m_BgKousin.FocusRow < spd1_Main.RowCount)
            {
                spd1_Main.SetActiveCell(m_BgKousin.FocusRow, m_BgKousin.FocusCol);
                ShowEditor(m_BgKousin.FocusRow, m_BgKousin.FocusCol, true, true);
            }
            else if (m_BgKousin.FocusCtl != null && m_BgKousin.FocusCtl.Enabled)
            {
                m_BgKousin.FocusCtl.Focus();
            }
        }

        #endregion
    }
}

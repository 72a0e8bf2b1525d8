/*
 * Lists the company-wide operation settings (C15_UNYO rows with PG_ID C15 and empty TAN_CD) in
 * spdMain and lets them be edited through editors laid over the cells. The constructor makes the
 * default panel fill the form, makes the sheet read-only, hides the overlay editors and wires
 * keys, then ReadUnyo fills the predefined rows from the query. Double-click, or plain Enter/F2,
 * records m_curRow and m_curCol and calls ShowEditor, which relies on SetEditor to pick
 * m_curEditor. Editors load the pending value from hidden column 4, and combo choices come from
 * the description in column 5. Enter in an editor, or moving to another cell, calls HideEditor.
 * MDL_C15_Main starts this form as program C15.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio
{
    /// <summary>
    /// 運用設定：会社共通の運用設定（C15_UNYO、PG_ID C15、担当者なし）を一覧（spdMain）に出し、設定値の列を
    /// 設定ごとのエディタ（SetEditor）で変える。一覧の列：0 運用設定キー、1 項目名、2 設定値（読み込んだ値）、
    /// 3 設定値（表示）、4 変更後の設定値、5 説明、6 変更可否、7 設定画面表示可否。
    /// </summary>
    public partial class FRM_C15_001
    {
        private const string C_GAMEN_NAME = "運用設定";

        private System.ComponentModel.BackgroundWorker bgWorkerHyoji, bgWorkerKousin, bgWorkerBugyo, bgWorkerYayoi, bgWorkerDaijin;
        private Ani_ProgressRev Ani_ProgressRev1;
        private Panel pnlSentaku, pnlDefault, pnlKaikei, pnlHyoji, pnlSetumei, pnlBugyo21, pnlBugyoI, Panel1;
        private RadioButton RadioButton1, RadioButton2, RadioButton3;
        private FpSpread FpSpread1, spdMain, spdHyoji;
        private SheetView SheetView1, spdMain_Sheet1, spdHyoji_Sheet1;
        private Ctl_GcColorText txtDummy, txtItiranStr, txtItiranPass, txtFAQ_UserId, txtFAQ_VerNo;
        private Ctl_GcColorDate txtItiranDate;
        private Ctl_GcColorCombo cboItiranCombo, cboKAIKEI_SOFT, cboTENKIKYOKA_KBN, cboAKAKUROTENKI_KBN, cboSIWAKE_BMN, cboFB_HIKI_NYUKIN_OPTION, cboMIHARAI_OPTION;
        private Ctl_GcColorNum txtItiranNum, txtBUGYO_21_WAREKI_HOSEI, txtBUGYO_I_KETA_DENNO, txtBUGYO_I_KETA_KMK_CD, txtBUGYO_I_KETA_TORSK_CD, txtBUGYO_I_KETA_HJO_CD, txtBUGYO_I_KETA_BMN_CD;
        private Ctl_GcCdBox txtItiranMstCd;
        private GroupBox grpBugyo;
        private GrapeCity.Win.Editors.SpinButton SpinButton1, SpinButton2, SpinButton3, SpinButton4, SpinButton5, SpinButton6;
        private Label lblTitleBUGYO_21_WAREKI_HOSEI, lblBUGYO_21_WAREKI_HOSEI, lblTitleBUGYO_I_KETA_KMK_CD, lblBUGYO_I_KETA_DENNO, lblBUGYO_I_KETA_KMK_CD,
            lblTitleBUGYO_I_KETA_DENNO, lblTitleBUGYO_I_KETA_HJO_CD, lblBUGYO_I_KETA_TORSK_CD, lblBUGYO_I_KETA_HJO_CD, lblTitleBUGYO_I_KETA_TORSK_CD,
            lblTitleBUGYO_I_KETA_BMN_CD, lblBUGYO_I_KETA_BMN_CD, lblTitleKAIKEI_SOFT, lblTitleTENKIKYOKA_KBN, lblKAIKEI_SOFT, lblTitleAKAKUROTENKI_KBN,
            lblSIWAKE_BMN, lblAKAKUROTENKI_KBN, lblTitleSIWAKE_BMN, lblTENKIKYOKA_KBN, Label3, lblTitleFAQ_UserId, Label4, lblTitleFAQ_VerNo,
            lblFB_HIKI_NYUKIN_OPTION, lblMIHARAI_OPTION, lblTitleFB_HIKI_NYUKIN_OPTION, lblTitleMIHARAI_OPTION, lblSetumei;
        private LinkLabel lblFAQ_Url;
        private GrapeCity.Win.Editors.GcShortcut GcShortcut1;

        /// <summary>設定値を編集中のエディタ（なければ null）と、その行・列</summary>
        private Control m_curEditor;
        private int m_curRow;
        private int m_curCol;

        /// <summary>
        /// Both an exception and a ReadUnyo failure end in the finally block, which shows the
        /// message and sets DialogResult to Abort.
        /// </summary>
        public FRM_C15_001()
        {
            InitializeComponent();

            string strErrMsg = "";
            try
            {
                // The window caption follows the title label.
                Text = lblFrmTitle.Text;
                lblSetumei.Text = "";

                // 導入設定・規定値設定の一覧を画面いっぱいに出す（他の設定の面はここにない）
                pnlKaikei.Visible = false;
                pnlHyoji.Visible = false;
                pnlDefault.Dock = DockStyle.Fill;
                pnlDefault.BringToFront();
                spdMain.Dock = DockStyle.Fill;
                // 設定値はセルの上に開くエディタで変える（一覧のセルには直接入力しない）
                spdMain_Sheet1.OperationMode = OperationMode.ReadOnly;
                // Every overlay editor starts hidden and shares one Enter handler.
                foreach (Control editor in new Control[] { txtItiranDate, cboItiranCombo, txtItiranStr, txtItiranNum, txtItiranPass, txtItiranMstCd })
                {
                    editor.Visible = false;
                    editor.KeyDown += Editor_KeyDown;
                }
                spdMain.CellDoubleClick += spdMain_CellDoubleClick;
                spdMain.KeyDown += spdMain_KeyDown;
                spdMain.EnterCell += spdMain_EnterCell;
                // When the form is shown, FK01_UpdateActivePG registers its window handle; a
                // negative result shows the returned message.
                this.Shown += (s, e) => { string msg = ""; if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, this.Handle, ref msg) < 0) MessageBox.Show(msg, C_GAMEN_NAME); };

                // The return value is not checked here; a failure reaches the finally block
                // through strErrMsg.
                ReadUnyo(ref strErrMsg);
            }
            catch (Exception ex)
            {
                // Frame 0 is this constructor, so the message ends with the form's type name and
                // ".ctor".
                StackFrame frame = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + frame.GetMethod().ReflectedType.ToString() + "\r\n" + frame.GetMethod().Name;
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    DialogResult = DialogResult.Abort;
                }
            }
        }

        /// <summary>
        /// 一覧の各行（列 0 の運用設定キー）に、その運用設定の今の値・項目名・説明を入れる。行のない設定と表示しない
        /// 設定の行は隠し、変更できる設定の設定値だけを入力できるようにする。0、または -255（PO_ErrMsg）。
        /// </summary>
        private int ReadUnyo(ref string PO_ErrMsg)
        {
            DataSet ds = new DataSet();
            // A negative result from the query becomes -255 plus the connection's error text.
            if (FK01.gcnnMain.ExecuteAdapter("SELECT UNYO_KEY, KEY_NM, UNYO_VAL, BIKOU_1, HENKO_OK, HYOJI_OK FROM C15_UNYO WHERE PG_ID = @PG_ID AND TAN_CD = '' AND KAISYA_CD = @KAISYA_CD",
                ref ds, "", new SqlParameter("@PG_ID", "C15"), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) < 0)
            {
                PO_ErrMsg = "運用設定が読み込めませんでした。\r\n" + FK01.gcnnMain.ErrMsg;
                return -255;
            }
            // Keys are trimmed before lookup; if two rows share a key, the later one wins.
            Dictionary<string, DataRow> rows = new Dictionary<string, DataRow>();
            foreach (DataRow row in ds.Tables[0].Rows)
            {
                rows[Convert.ToString(row["UNYO_KEY"]).Trim()] = row;
            }

            SheetView sht = spdMain_Sheet1;
            // Only column 3, the displayed value, is left unlocked.
            for (int c = 0; c <= 7; c++)
            {
                sht.Columns[c].Locked = c != 3;
            }
            // The hidden columns still hold the loaded value, the pending value and both flags for
            // the editing code.
            foreach (int c in new int[] { 2, 4, 6, 7 })
            {
                sht.Columns[c].Visible = false;
            }
            for (int r = 0; r < sht.RowCount; r++)
            {
                DataRow row;
                // A sheet row whose key is missing from the query result, or whose HYOJI_OK is not
                // 1, is hidden rather than removed.
                if (!rows.TryGetValue(sht.Cells[r, 0].Text.Trim(), out row) || Convert.ToInt32(row["HYOJI_OK"]) != 1)
                {
                    sht.Rows[r].Visible = false;
                    continue;
                }
                string val = Convert.ToString(row["UNYO_VAL"]).Trim();
                string desc = Convert.ToString(row["BIKOU_1"]).Trim();
                sht.Cells[r, 1].Text = Convert.ToString(row["KEY_NM"]).Trim();
                // Columns 2 and 4 both start with the loaded value; editors read and change only
                // column 4.
                sht.Cells[r, 2].Text = val;
                sht.Cells[r, 4].Text = val;
                sht.Cells[r, 5].Text = desc;
                sht.Cells[r, 6].Text = Convert.ToString(row["HENKO_OK"]);
                sht.Cells[r, 7].Text = Convert.ToString(row["HYOJI_OK"]);
                string name;
                // With description "0:しない 1:する" and value "1" the cell shows "する"; with no
                // matching choice, a key containing "_YMD" is formatted by Com06_DayFmt, otherwise
                // the raw value is shown.
                sht.Cells[r, 3].Text = Choices(desc).TryGetValue(val, out name) ? name
                    : sht.Cells[r, 0].Text.Contains("_YMD") ? Com06.Com06_DayFmt(val) : val;
                // Column 3 becomes editable only when HENKO_OK is 1.
                SpdComm.SetCellState_Editable(ref sht, r, 3, Convert.ToInt32(row["HENKO_OK"]) == 1);
            }
            return 0;
        }

        /// <summary>説明に書かれた設定値の一覧（「値:名称」を空白で区切ったもの）</summary>
        private static Dictionary<string, string> Choices(string PI_Setumei)
        {
            Dictionary<string, string> list = new Dictionary<string, string>();
            // The lazy key stops at the first half- or full-width colon: "0:なし 1：あり" gives {0: なし,
            // 1: あり}, and "a:b:c" gives {a: b:c}. A null description gives an empty dictionary,
            // and a repeated value keeps the last name.
            foreach (Match m in Regex.Matches(PI_Setumei ?? "", @"(\S+?)[:：](\S+)"))
            {
                list[m.Groups[1].Value] = m.Groups[2].Value;
            }
            return list;
        }

        /// <summary>
        /// コンボのエディタに行の設定の値の一覧（説明の「値:名称」）を入れ、行の設定値を選ぶ。一覧にない今の値も
        /// そのまま選べるようにする。
        /// </summary>
        private void SetItiranCboList(string PI_ItemNm, int PI_Row)
        {
            SheetView sht = spdMain.ActiveSheet;
            // Column 4 holds the pending value, so a value changed earlier but not yet saved is
            // the one selected.
            string val = sht.Cells[PI_Row, 4].Text;
            // The list is cleared first so choices from a previously edited row do not remain.
            cboItiranCombo.Items.Clear();
            foreach (KeyValuePair<string, string> item in Choices(sht.Cells[PI_Row, 5].Text))
            {
                cboItiranCombo.AddList(item.Value, item.Key);
            }
            object cbo = cboItiranCombo;
            // A negative result means the value is not among the choices, so it is appended as its
            // own entry and selected.
            if (FK04.FK04_GetComboSelectIndex(ref cbo, val, true, -1, 0) < 0)
            {
                cboItiranCombo.AddList(val, val);
                cboItiranCombo.SelectedIndex = cboItiranCombo.Items.Count - 1;
            }
        }

        /// <summary>セル（m_curRow, m_curCol）の設定に合うエディタを、変更後の設定値を入れてセルの上に開く</summary>
        private void ShowEditor()
        {
            // When SetEditor leaves m_curEditor null, the cell has no editor and nothing opens.
            SetEditor();
            if (m_curEditor == null)
            {
                return;
            }
            // Every editor except the combo is given the pending value as text.
            if (m_curEditor != cboItiranCombo)
            {
                m_curEditor.Text = spdMain.ActiveSheet.Cells[m_curRow, 4].Text;
            }
            System.Drawing.Rectangle rect = SpdComm.GetCellRectangle(spdMain, spdMain.ActiveSheet, m_curRow, m_curCol);
            // For example, a cell rectangle at (100, 20) with spdMain at (8, 40) puts the editor
            // at (108, 60).
            rect.Offset(spdMain.Location);
            m_curEditor.Bounds = rect;
            m_curEditor.Visible = true;
            m_curEditor.BringToFront();
            // Focus moves to the editor so typing goes straight into it.
            ActiveControl = m_curEditor;
        }

        private void spdMain_CellDoubleClick(object sender, CellClickEventArgs e)
        {
            // Any editor still open is closed before the new cell's editor is opened.
            HideEditor();
            m_curRow = e.Row;
            m_curCol = e.Column;
            ShowEditor();
        }

        /// <summary>Enter・F2 で選択中のセルの設定を編集する</summary>
        private void spdMain_KeyDown(object sender, KeyEventArgs e)
        {
            // Only unmodified Enter or F2 with no editor open starts an edit, so these keys during
            // editing are not taken as a new edit.
            if ((e.KeyCode == Keys.Enter || e.KeyCode == Keys.F2) && e.Modifiers == Keys.None && m_curEditor == null)
            {
                m_curRow = spdMain.ActiveSheet.ActiveRowIndex;
                m_curCol = spdMain.ActiveSheet.ActiveColumnIndex;
                ShowEditor();
                // The key is marked handled only when an editor actually opened; otherwise the
                // spread processes Enter as usual.
                e.Handled = m_curEditor != null;
            }
        }

        /// <summary>編集中に他のセルへ移ったら、編集を終える</summary>
        private void spdMain_EnterCell(object sender, EnterCellEventArgs e)
        {
            // Moving to another cell closes the editor with HideEditor(false), while the
            // double-click and Enter paths call HideEditor().
            HideEditor(false);
        }

        /// <summary>エディタの Enter で編集を終え、値をセルに入れる（一覧を開いている間は一覧の選択）</summary>
        private void Editor_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter while a combo's list is dropped down is left to the combo to select the item;
            // otherwise it is consumed and the edit ends.
            if (e.KeyCode == Keys.Enter && !CtlDef.GetCustomControlIsDroppedDown(sender))
            {
                e.Handled = true;
                HideEditor();
            }
        }
    }

    /// <summary>FkHb_C15 の起動</summary>
    public static class MDL_C15_Main
    {
        /// <summary>
        /// Starts this form as program C15 with the title 運用設定.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            MDL_PgStart.PgStart("C15", "運用設定", () => new FRM_C15_001());
        }
    }
}

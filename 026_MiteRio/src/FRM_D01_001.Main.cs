/*
 * Sets up and drives the detail grid of the entry screen. The constructor fills the tax combo, the
 * slip-type list, the named cell styles and the column layout, and then wires events. Each detail
 * record spans DanSuu sheet rows, so every record operation first rounds the current row down to
 * its record's first row. One floating editor is laid over the active cell: ShowEditor picks it by
 * field, and HideEditor writes its value back before any change of cell, mode or row layout.
 * SubChangeMode clears the grid and decides which fields, panels and function keys the new, edit
 * and delete modes allow.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio
{
    /// <summary>
    /// 見積入力：定数と型、フォームの開始、ファンクションキー、画面モード、明細のエディタと行の操作。
    /// </summary>
    public partial class FRM_D01_001
    {
        #region "定数・型"

        /// <summary>
        /// Title for the message boxes shown by the constructor and the Shown handler.
        /// </summary>
        private const string C_GAMEN_NAME = "見積入力";

        /// <summary>
        /// SpdMakeNamedStyle registers a cell style under each of these names. ShowEditor compares
        /// a field's style name with CHK and TEXT to decide whether an editor is shown and which
        /// one.
        /// </summary>
        private const string C_STYLENAME_CHK = "CHK";
        private const string C_STYLENAME_TEXT = "TEXT";
        private const string C_STYLENAME_INTEGER = "INTEGER";
        private const string C_STYLENAME_KIN = "KIN";
        private const string C_STYLENAME_SUR = "SUR";
        private const string C_STYLENAME_JUR = "JUR";
        private const string C_STYLENAME_TANKA = "TANKA";
        private const string C_STYLENAME_GEN_TANKA = "GEN_TANKA";
        private const string C_STYLENAME_GENKA = "GENKA";

        /// <summary>複数行の挿入（Ctrl+A）で入れる明細の数</summary>
        private const int C_MULTIROWINS_CNT = 10;

        /// <summary>画面モード（伝票指定：新規・修正・削除）</summary>
        private enum MyMode
        {
            /// <summary>
            /// InitErr is the starting value of m_Mode. In SubChangeMode it is the only mode that
            /// sets F7, F8 and F9 all to OutOfUse.
            /// </summary>
            InitErr,
            Add_1,
            Edit_1,
            Delete_1
        }

        /// <summary>
        /// 明細の項目：表示項目（～index_max_t_1）、見えない項目（～index_max_all）の順。
        /// 項目の説明（ShowSetumei）は下の定数の名前で同じ項目を指す。
        /// </summary>
        private enum fldId
        {
            /// <summary>
            /// These values serve as field indexes into m_SpdInfo.Fld. ShowEditor compares them
            /// with m_SpdInfo.FldCnt_Dsp before showing an editor.
            /// </summary>
            idx_ChkGroup,
            idx_ChkRearrange,
            idx_TekiyouSeigo,
            idx_Def01,
            idx_HinmeiCodeName,
            idx_Def02,
            idx_HoryuID,
            idx_Def03,
            idx_Siji,
            idx_SujiSmpl,
            idx_Suji,
            idx_SmplTnk,
            idx_Genka,
            idx_JurSmplName,
            idx_Tanka,
            idx_Tekiyo,
            idx_GenTnk,
            idx_GenKin,
            idx_TnkZssi,
            idx_KinZssi,
            idx_TankaRnk,
            idx_RnkNm,
            idx_ChgFlg,
            idx_Def04,
            idx_TnkKind,
            idx_TnkKindName,
            idx_tanchu_SoukoMei,
            idx_HotaiMaxSousa,
            /// <summary>
            /// An alias with the same value as idx_HotaiMaxSousa, marking the last displayed field.
            /// The next member, idx_ChkHenkan, continues from it as idx_HotaiMaxSousa + 1.
            /// </summary>
            index_max_t_1 = idx_HotaiMaxSousa,
            idx_ChkHenkan,
            idx_tanchu_SoukoCd,
            idx_HinmokuCd,
            idx_HinmokuNm,
            idx_KishuCd,
            idx_ZeiRitKbn,
            idx_HtnJouhou1,
            idx_HtnJouhou2,
            idx_HtnJouhou3,
            idx_HtnJouhou4,
            idx_SyakuziKeisu,
            idx_HtnJouhou5,
            idx_ChuyakuSoukoMei,
            idx_Ire,
            idx_JurHissuFl,
            idx_JurIKSmplTnk,
            idx_IreSmplTnk,
            idx_ZaikoYouhi,
            idx_GenkaKeisanFuryou,
            idx_GenTanka,
            idx_SetuTanka,
            idx_JitTanka,
            idx_IdoTanka,
            /// <summary>
            /// An alias of idx_IdoTanka, the last member, marking the end of all fields.
            /// </summary>
            index_max_all = idx_IdoTanka
        }

        // 項目の説明が使う名前（fldId の同じ項目）
        private const int delDat = (int)fldId.idx_ChkGroup;
        private const int shtCd = (int)fldId.idx_ChkRearrange;
        private const int denKbn = (int)fldId.idx_TekiyouSeigo;
        private const int jyuZumiKbn = (int)fldId.idx_Def01;
        private const int shnCd = (int)fldId.idx_HinmeiCodeName;
        private const int shnNm1 = (int)fldId.idx_Def02;
        private const int shnNm2 = (int)fldId.idx_HoryuID;
        private const int tanKbn = (int)fldId.idx_Def03;
        private const int irisu = (int)fldId.idx_SujiSmpl;
        private const int caseSu = (int)fldId.idx_Suji;
        private const int caseTani = (int)fldId.idx_SmplTnk;
        private const int jyuryo = (int)fldId.idx_Genka;
        private const int jyuryoTani = (int)fldId.idx_JurSmplName;
        private const int jyuSuu = (int)fldId.idx_Tanka;
        private const int suTani = (int)fldId.idx_Tekiyo;
        private const int genTanka = (int)fldId.idx_GenTnk;
        private const int genKin = (int)fldId.idx_GenKin;
        private const int uriTanka = (int)fldId.idx_TnkZssi;
        private const int uriKin = (int)fldId.idx_KinZssi;
        private const int bikou1 = (int)fldId.idx_TankaRnk;
        private const int bikou2 = (int)fldId.idx_RnkNm;
        private const int checkMark = (int)fldId.idx_ChgFlg;
        private const int kazeiKbn = (int)fldId.idx_Def04;
        private const int siiresakiCd = (int)fldId.idx_TnkKind;
        private const int soukoCd = (int)fldId.idx_tanchu_SoukoMei;

        /// <summary>処理対象の見積伝票</summary>
        private struct typTarget
        {
            public int DATA_NO;

            public void Initialize()
            {
                DATA_NO = 0;
            }
        }

        /// <summary>得意先</summary>
        private struct typToksk
        {
            public string CD;

            public void Initialize()
            {
                CD = "";
            }
        }

        /// <summary>請求先</summary>
        private struct typSeqsk
        {
            public string CD;

            public void Initialize()
            {
                CD = "";
            }
        }

        /// <summary>基準日：伝票日付の初期値（採番の日付）</summary>
        private struct typKjnDate
        {
            /// <summary>
            /// The constructor fills this with today's date as an eight-digit yyyyMMdd string.
            /// </summary>
            public string DefaultDenYmd;
        }

        #endregion

        #region "変数"

        /// <summary>
        /// Stays InitErr until SubChangeMode sets a mode. ChangeMenuEnabled allows row commands
        /// only in Add_1.
        /// </summary>
        private MyMode m_Mode = MyMode.InitErr;
        /// <summary>
        /// The editor now laid over the grid, or null. HideEditor and CellUpdateFromEditor do
        /// nothing while it is null, and spd1_EnterCell checks it to avoid showing the editor
        /// again.
        /// </summary>
        private Control m_curEditor;
        /// <summary>
        /// The sheet cell the editor belongs to. CellUpdateFromEditor rounds m_curRow down to its
        /// record, and the menu Opening handler passes it to ChangeMenuEnabled.
        /// </summary>
        private int m_curRow;
        private int m_curCol;
        private SpdComm2.gtypSpdInfo m_SpdInfo;
        private FK01.typSaiban m_Saiban;
        private typKjnDate m_KjnDate;
        private typTarget m_Target;
        private typToksk m_Toksk;
        private typSeqsk m_Seqsk;
        /// <summary>明細の伝区（見積の明細は受注にリレーするので受注の伝区）</summary>
        private List<FK07.gtypDenkuLst> m_Denku = new List<FK07.gtypDenkuLst>();

        #endregion

        #region "フォーム"

        public FRM_D01_001()
        {
            InitializeComponent();

            string strErrMsg = "";
            try
            {
                // The default slip date is today's date.
                m_KjnDate.DefaultDenYmd = DateTime.Today.ToString("yyyyMMdd");

                // Five tax processing choices are listed, each tagged with its enum value so
                // SetSelectedIndex_CboTaxProcFl can find it.
                cboTaxProcFl.Items.Clear();
                cboTaxProcFl.AddList("請求時外税", FKDef.genmTaxProcFl.SeiqSoto);
                cboTaxProcFl.AddList("伝票毎外税", FKDef.genmTaxProcFl.DenSoto);
                cboTaxProcFl.AddList("伝票明細毎外税", FKDef.genmTaxProcFl.DenMeisaiSoto);
                cboTaxProcFl.AddList("伝票毎内税", FKDef.genmTaxProcFl.DenUti);
                cboTaxProcFl.AddList("税計算なし", FKDef.genmTaxProcFl.Nasi);
                // The combo goes through a local variable because the call takes it by reference.
                Ctl_GcColorCombo cboDenku = cboEditor_Denku;
                // Each setup step returns when it fails. The finally block then shows strErrMsg if
                // the step set it.
                if (FK07.FK07_SetDenkuLst("4", ref m_Denku, ref cboDenku, ref strErrMsg, 1, "", false) < 0) return;
                if (SpdMakeNamedStyle(ref strErrMsg) != 0) return;
                if (SetSpdInfo(ref strErrMsg) != 0) return;
                spd1_Main.RowCount = 0;
                // The column count covers both displayed and hidden fields.
                spd1_Main.ColumnCount = m_SpdInfo.ColCnt_All;
                // Columns from ColCnt_Dsp up to ColCnt_All hold the hidden fields and are always
                // hidden.
                for (int c = m_SpdInfo.ColCnt_Dsp; c < m_SpdInfo.ColCnt_All; c++)
                {
                    spd1_Main.Columns[c].Visible = false;
                }
                // The visibility loop below reads IsDisp and IsYuko after this call, so it sees
                // whatever this call has set.
                if (DispSetting_By_DenpyoKinou(ref strErrMsg) != 0) return;
                // 設定で使わない項目（倉庫、入数・ケース）だけの列も隠す
                for (int c = 0; c < m_SpdInfo.ColCnt_Dsp; c++)
                {
                    // A display column stays visible only if some displayed, valid field spans it.
                    // For example, a field with Retu 3 and ColSpan 2 keeps columns 3 and 4
                    // visible, and a column no field covers is hidden.
                    spd1_Main.Columns[c].Visible = Array.Exists(m_SpdInfo.Fld, f => f.IsDisp && f.IsYuko && c >= f.Retu && c < f.Retu + f.ColSpan);
                }
                if (SetShortcutsAll(ref strErrMsg) != 0) return;

                // The target, customer and billing records start at 0 or empty codes.
                m_Target.Initialize();
                m_Toksk.Initialize();
                m_Seqsk.Initialize();
                // Reached only when every setup step succeeded, so after a failure no handlers are
                // attached.
                WireEvents();
            }
            catch (Exception ex)
            {
                // Frame 0 is this constructor, so the message names the form type and the
                // constructor method.
                StackFrame sf = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    // Abort marks a failed setup. The message and Abort happen only when strErrMsg
                    // is not empty.
                    this.DialogResult = DialogResult.Abort;
                }
            }
        }

        /// <summary>明細のスタイル。0、または -255（PO_ErrMsg）。</summary>
        private int SpdMakeNamedStyle(ref string PO_ErrMsg)
        {
            // The grid goes through a local variable by reference and is written back to spd1 at
            // the end.
            FpSpread spd = spd1;
            // Stops at the first style that fails and returns -255 with its message, so later
            // styles are not added.
            if (SpdComm.AddNamedStyle_CheckBox(ref spd, C_STYLENAME_CHK, ref PO_ErrMsg, false) != 0) return -255;
            if (SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT, ref PO_ErrMsg) != 0) return -255;
            // INTEGER holds whole numbers up to ±999,999,999, and KIN and GENKA hold whole numbers
            // up to ±99,999,999,999. SUR, JUR, TANKA and GEN_TANKA take their decimal places from
            // FK01 settings.
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_INTEGER, 0, -999999999.0, 999999999.0, false, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_KIN, 0, -99999999999.0, 99999999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_GENKA, 0, -99999999999.0, 99999999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_SUR, FK01.gKetaSUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_JUR, FK01.gKetaJUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_TANKA, FK01.gKetaTANKA_SYOSU_DISP, -999999999.0, 999999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_GEN_TANKA, FK01.gKetaTANKA_SYOSU_DISP, -999999999.0, 999999999.0, true, ref PO_ErrMsg) != 0) return -255;
            spd1 = spd;
            return 0;
        }

        /// <summary>イベントの結び付け：開いたら新規、明細のエディタとスプレッドのキー、行のメニュー、項目の説明</summary>
        private void WireEvents()
        {
            // A failed active-program update is only reported. SubModeAdd_1 runs either way.
            this.Shown += (s, e) => { string msg = ""; if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, this.Handle, ref msg) < 0) MessageBox.Show(msg, C_GAMEN_NAME); SubModeAdd_1(); };
            // The editors and the grid share FncItiranKeyDown. When it returns true, the key press
            // is suppressed.
            foreach (Control c in new Control[] { txtEditorStr_Cd, txtEditorStr_Nm, txtEditorNum, cboEditor_Denku, cboEditor_Bikou })
            {
                c.KeyDown += (s, e) => { if (FncItiranKeyDown(s, e)) e.SuppressKeyPress = true; };
            }
            spd1.KeyDown += (s, e) => { if (FncItiranKeyDown(s, e)) e.SuppressKeyPress = true; };
            spd1.EnterCell += spd1_EnterCell;
            // Menu enabling is recomputed from m_curRow each time the menu opens, so it follows
            // the current record.
            mnuSpd.Opening += (s, e) => { string msg = ""; ChangeMenuEnabled(m_curRow, ref msg); };
            mnuRowIns.Click += mnuRowIns_Click;
            mnuMultiRowIns.Click += mnuMultiRowIns_Click;
            mnuRowUp.Click += mnuRowUp_Click;
            mnuRowDown.Click += mnuRowDown_Click;
            mnuAllRowDel.Click += mnuAllRowDel_Click;
            foreach (Control c in pnlKey.Controls)
            {
                c.KeyDown += KeyCtl_KeyDown;
            }
            // Help text follows focus for controls in the three panels, and mouse hover for the
            // function buttons.
            foreach (Control c in new Control[] { pnlKey, pnlHd, pnlTotal })
            {
                foreach (Control ctl in c.Controls)
                {
                    ctl.Enter += (s, e) => ShowSetumei(((Control)s).Name);
                }
            }
            foreach (Button btn in new Button[] { btnF5, btnF6, btnF7, btnF8, btnF9, btnF10, btnF11, btnF12 })
            {
                btn.MouseEnter += (s, e) => ShowSetumei(((Control)s).Name);
            }
        }

        #endregion

        #region "ファンクションキー"

        /// <summary>F7 新規</summary>
        protected override void SubF7Syori()
        {
            SubModeAdd_1();
        }

        /// <summary>F8 修正</summary>
        protected override void SubF8Syori()
        {
            SubModeEdit_1(MyMode.Edit_1);
        }

        /// <summary>F9 削除</summary>
        protected override void SubF9Syori()
        {
            SubModeEdit_1(MyMode.Delete_1);
        }

        #endregion

        #region "伝票指定"

        /// <summary>伝票指定の欄で Enter：次の欄へ</summary>
        private void KeyCtl_KeyDown(object sender, KeyEventArgs e)
        {
            // Only a plain Enter counts, and not while a custom drop-down is open. Any other key
            // is left alone.
            if (e.KeyCode != Keys.Return || e.Modifiers != Keys.None || CtlDef.GetCustomControlIsDroppedDown(sender))
            {
                return;
            }
            // The key is stopped from reaching the control, and focus moves to the next control.
            e.Handled = true;
            e.SuppressKeyPress = true;
            Com09.SetFocusToNextControl(this, (Control)sender, true, true, true);
        }

        /// <summary>税処理区分のコンボで、区分 PI_TaxProcFl の項目を選ぶ（なければ選択なし）</summary>
        private void SetSelectedIndex_CboTaxProcFl(int PI_TaxProcFl)
        {
            // Starts with no selection, so an unlisted value leaves the combo empty. If tags
            // repeat, the last match wins because the loop does not stop.
            cboTaxProcFl.SelectedIndex = -1;
            for (int i = 0; i < cboTaxProcFl.Items.Count; i++)
            {
                if ((int)(FKDef.genmTaxProcFl)cboTaxProcFl.Items[i].Tag == PI_TaxProcFl)
                {
                    cboTaxProcFl.SelectedIndex = i;
                }
            }
        }

        /// <summary>
        /// 画面モードの切り替え：伝票指定の欄（見積Noは手入力採番か修正・削除のとき、得意先・税処理区分は新規のとき）、
        /// 新規の明細（新しい行 1 件）、ファンクションキー。
        /// </summary>
        private void SubChangeMode(MyMode PI_Mode)
        {
            // HideEditor runs first so a pending edit is written back before the rows are cleared
            // below.
            HideEditor();
            m_Mode = PI_Mode;
            bool isAdd = PI_Mode == MyMode.Add_1;

            // The number field is open in edit and delete modes, and in new mode only when the
            // numbering method is Nyuryoku.
            txtMitNo.Enabled = PI_Mode == MyMode.Edit_1 || PI_Mode == MyMode.Delete_1 || (isAdd && m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku);
            txtTokskCd.Enabled = isAdd;
            txtTokskNm1.Enabled = isAdd;
            txtTokskNm2.Enabled = isAdd;
            cboTaxProcFl.Enabled = isAdd;
            // pnlHd and pnlTotal are disabled in every mode here.
            pnlHd.Enabled = false;
            pnlTotal.Enabled = false;

            // All detail rows are removed. Only new mode gets one blank record and an enabled
            // detail panel.
            spd1_Main.RowCount = 0;
            if (isAdd)
            {
                SpdAddNewRow(0);
            }
            pnlBd.Enabled = isAdd;
            lblSetumei.Text = "";

            // F5, F6, F10 and F11 are always out of use after a mode change.
            foreach (SyoriBtnIdxCom idx in new[] { SyoriBtnIdxCom.F5, SyoriBtnIdxCom.F6, SyoriBtnIdxCom.F10, SyoriBtnIdxCom.F11 })
            {
                SyoriBtnChg(idx, SyoriBtnState.OutOfUse);
            }
            // The key for the current mode is InUse and the other two are CanUse, while InitErr
            // makes all three OutOfUse. For example, Edit_1 gives F7 CanUse, F8 InUse and F9
            // CanUse.
            bool canUse = PI_Mode != MyMode.InitErr;
            SyoriBtnChg(SyoriBtnIdxCom.F7, isAdd ? SyoriBtnState.InUse : canUse ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F8, PI_Mode == MyMode.Edit_1 ? SyoriBtnState.InUse : canUse ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F9, PI_Mode == MyMode.Delete_1 ? SyoriBtnState.InUse : canUse ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
        }

        #endregion

        #region "明細のエディタ"

        /// <summary>PI_Row の位置に明細 PI_Cnt 件分の新しい行を入れ、行見出しの番号を振り直す</summary>
        private void SpdAddNewRow(int PI_Row, int PI_Cnt = 1)
        {
            SheetView sht = spd1_Main;
            // Every insert goes at the same PI_Row, so the new records stack in front of the
            // record that was there.
            for (int i = 0; i < PI_Cnt; i++)
            {
                SpdComm2.AddNewRow(ref m_SpdInfo, ref sht, PI_Row, SpdComm2.cellBorderType.None, "");
            }
            spd1_Main = sht;
            // Only the first row of each record is numbered, as row / DanSuu + 1. With DanSuu 2,
            // rows 0, 2 and 4 show 1, 2 and 3. Every record is renumbered, so records after the
            // insert stay in sequence.
            for (int row = 0; row < spd1_Main.RowCount; row += m_SpdInfo.DanSuu)
            {
                spd1_Main.RowHeader.Cells[row, 0].Text = (row / m_SpdInfo.DanSuu + 1).ToString();
            }
        }

        /// <summary>
        /// セル (PI_Row, PI_Col) の項目のエディタをセルの位置に出して値を入れる（入力できないセル、チェックの項目は出さない）。
        /// PI_SetFocus でフォーカスを移し、PI_SelectAll で文字を選択する。
        /// </summary>
        private void ShowEditor(int PI_Row, int PI_Col, bool PI_SetFocus, bool PI_SelectAll)
        {
            // HideEditor runs before m_curRow and m_curCol change, because CellUpdateFromEditor
            // writes to the record at the old m_curRow.
            HideEditor();
            int fld = -1, dan = -1;
            SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref fld, ref dan);
            m_curRow = PI_Row;
            m_curCol = PI_Col;
            ShowSetumei("", PI_Row, PI_Col);
            SheetView sht = spd1_Main;
            // No editor is shown for cells outside a displayed field, check-box fields or
            // non-editable cells. m_curRow and m_curCol are still updated, and m_curEditor stays
            // null.
            if (fld < 0 || fld >= m_SpdInfo.FldCnt_Dsp || m_SpdInfo.Fld[fld].CellStyleNm == C_STYLENAME_CHK || !SpdComm.GetCellState_Editable(ref sht, PI_Row, PI_Col))
            {
                return;
            }
            Control editor;
            // The slip-type and bikou1 fields use combos, and the three code fields share the code
            // text box. Every other field uses the name text box for TEXT style or the numeric box
            // otherwise.
            if (fld == denKbn)
            {
                editor = cboEditor_Denku;
            }
            else if (fld == bikou1)
            {
                editor = cboEditor_Bikou;
            }
            else if (fld == shnCd || fld == siiresakiCd || fld == soukoCd)
            {
                editor = txtEditorStr_Cd;
            }
            else
            {
                editor = m_SpdInfo.Fld[fld].CellStyleNm == C_STYLENAME_TEXT ? (Control)txtEditorStr_Nm : txtEditorNum;
            }

            string text = SpdComm.GetCellValue_String(ref sht, PI_Row, PI_Col);
            if (editor is Ctl_GcColorNum num)
            {
                num.Value = SpdComm.GetCellValue_Decimal(ref sht, PI_Row, PI_Col);
            }
            else if (editor is Ctl_GcColorCombo cbo && cbo.DropDownStyle == ComboBoxStyle.DropDownList)
            {
                // The item is matched by its text. No match leaves nothing selected, and with
                // duplicate texts the last one wins.
                cbo.SelectedIndex = -1;
                for (int i = 0; i < cbo.Items.Count; i++)
                {
                    if (cbo.Items[i].Text == text)
                    {
                        cbo.SelectedIndex = i;
                    }
                }
            }
            else
            {
                editor.Text = text;
            }
            ((GrapeCity.Win.Editors.EditBase)editor).Modified = false;
            // Tag keeps the field index so CellUpdateFromEditor can find the target cell later.
            editor.Tag = fld;
            Rectangle rect = spd1.GetCellRectangle(0, 0, PI_Row, PI_Col);
            // The editor sits on the cell rectangle, offset by the grid's position, and is at
            // least 60 wide and 19 high.
            editor.Bounds = new Rectangle(spd1.Left + rect.Left, spd1.Top + rect.Top, Math.Max(rect.Width, 60), Math.Max(rect.Height, 19));
            editor.Visible = true;
            editor.BringToFront();
            // Set only once the editor is shown, so HideEditor knows which editor to write back.
            m_curEditor = editor;
            if (PI_SetFocus)
            {
                editor.Focus();
                // All text is selected only when focus is moved and the editor is a text box.
                if (PI_SelectAll && editor is TextBoxBase tb)
                {
                    tb.SelectAll();
                }
            }
        }

        /// <summary>エディタの値をセルに書き戻してから、エディタを隠す</summary>
        private void HideEditor()
        {
            if (m_curEditor == null)
            {
                return;
            }
            // Writes back before the reference is cleared, because CellUpdateFromEditor reads
            // m_curEditor.
            CellUpdateFromEditor();
            Control editor = m_curEditor;
            // Cleared before hiding, so any call made while the editor hides finds null and
            // returns at once.
            m_curEditor = null;
            ((GrapeCity.Win.Editors.EditBase)editor).Modified = false;
            editor.Visible = false;
        }

        /// <summary>変更されたエディタの値を、エディタの項目のセルに書き戻す（リストのコンボは選んだ項目の名称）</summary>
        private void CellUpdateFromEditor()
        {
            // An unmodified editor skips the write, so showing and hiding it without typing leaves
            // the cell as it was.
            if (m_curEditor == null || !((GrapeCity.Win.Editors.EditBase)m_curEditor).Modified)
            {
                return;
            }
            int fld = Convert.ToInt32(m_curEditor.Tag);
            // The row is the record's first row plus the field's Dan. With DanSuu 2 and m_curRow
            // 5, Dan 1 gives 5 - 1 + 1 = 5, and Dan 0 gives 4.
            int row = m_curRow - m_curRow % m_SpdInfo.DanSuu + m_SpdInfo.Fld[fld].Dan;
            int col = m_SpdInfo.Fld[fld].Retu;
            SheetView sht = spd1_Main;
            bool chg = false;
            if (m_curEditor is Ctl_GcColorNum num)
            {
                // An empty number is written as 0.
                SpdComm.SetCellValue_Decimal(ref sht, row, col, num.Value ?? 0m, ref chg);
            }
            else if (m_curEditor is Ctl_GcColorCombo cbo && cbo.DropDownStyle == ComboBoxStyle.DropDownList)
            {
                // Stores the selected item's text, or an empty string when nothing is selected.
                SpdComm.SetCellValue_String(ref sht, row, col, cbo.SelectedItem == null ? "" : cbo.SelectedItem.Text, ref chg);
            }
            else
            {
                // Free text is trimmed before it is stored.
                SpdComm.SetCellValue_String(ref sht, row, col, m_curEditor.Text.Trim(), ref chg);
            }
            spd1_Main = sht;
            ((GrapeCity.Win.Editors.EditBase)m_curEditor).Modified = false;
        }

        /// <summary>セルに移った（クリック・キー）：そのセルのエディタを出す</summary>
        private void spd1_EnterCell(object sender, EnterCellEventArgs e)
        {
            // Entering the cell the open editor already covers does nothing, so the typed value is
            // not written back and reset.
            if (m_curEditor != null && m_curRow == e.Row && m_curCol == e.Column)
            {
                return;
            }
            ShowEditor(e.Row, e.Column, true, false);
        }

        #endregion

        #region "行の挿入・移動・削除"

        /// <summary>PI_Row の明細で使える行操作のメニューを切り替える（新規の伝票で、上・下に明細があれば移動）。0。</summary>
        private int ChangeMenuEnabled(int PI_Row, ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            // The first row of the record that holds PI_Row.
            int first = PI_Row - PI_Row % m_SpdInfo.DanSuu;
            // Row commands are enabled only in Add_1, and only when PI_Row lies inside the sheet.
            bool inInput = m_Mode == MyMode.Add_1 && PI_Row >= 0 && PI_Row < spd1_Main.RowCount;
            mnuRowIns.Enabled = inInput;
            mnuMultiRowIns.Enabled = inInput;
            // Up needs a record above, and down needs one below. With DanSuu 2 and RowCount 6, row
            // 5 gives first 4, and 4 + 2 is not below 6, so down is disabled.
            mnuRowUp.Enabled = inInput && first > 0;
            mnuRowDown.Enabled = inInput && first + m_SpdInfo.DanSuu < spd1_Main.RowCount;
            mnuAllRowDel.Enabled = inInput;
            return 0;
        }

        /// <summary>Ctrl+I：今の明細の前に新しい明細を入れ、その商品コードへ</summary>
        private void mnuRowIns_Click(object sender, EventArgs e)
        {
            InsertRecords(1);
        }

        /// <summary>Ctrl+A：今の明細の前に新しい明細を C_MULTIROWINS_CNT 件入れ、先頭の商品コードへ</summary>
        private void mnuMultiRowIns_Click(object sender, EventArgs e)
        {
            InsertRecords(C_MULTIROWINS_CNT);
        }

        private void InsertRecords(int PI_Cnt)
        {
            // The edit is saved before rows shift, so it lands in its record's current row.
            HideEditor();
            int first = m_curRow - m_curRow % m_SpdInfo.DanSuu;
            // The new records go in front of the current record, and the cursor then moves to the
            // shnCd field of the first new one.
            SpdAddNewRow(first, PI_Cnt);
            GoToCell(first, shnCd);
        }

        /// <summary>Ctrl+U：今の明細を一つ上に移す</summary>
        private void mnuRowUp_Click(object sender, EventArgs e)
        {
            MoveRecord(-1);
        }

        /// <summary>Ctrl+D：今の明細を一つ下に移す</summary>
        private void mnuRowDown_Click(object sender, EventArgs e)
        {
            MoveRecord(1);
        }

        /// <summary>Ctrl+L：明細を全部消し、新しい明細 1 件にする</summary>
        private void mnuAllRowDel_Click(object sender, EventArgs e)
        {
            // The editor is closed first so it does not stay tied to rows that RowCount = 0
            // removes. One blank record then replaces them all.
            HideEditor();
            spd1_Main.RowCount = 0;
            SpdAddNewRow(0);
            GoToCell(0, shnCd);
        }

        /// <summary>今の明細と、上（PI_Dir = -1）または下（1）の明細の値を入れ替え、エディタも一緒に移す</summary>
        private void MoveRecord(int PI_Dir)
        {
            // The editor is saved first, so a typed value moves with its record.
            HideEditor();
            int first = m_curRow - m_curRow % m_SpdInfo.DanSuu;
            // The first row of the neighbouring record. The menu enables up or down only when that
            // record exists.
            int other = first + PI_Dir * m_SpdInfo.DanSuu;
            for (int r = 0; r < m_SpdInfo.DanSuu; r++)
            {
                // Every column, hidden ones included, is swapped across the record's DanSuu rows.
                for (int c = 0; c < m_SpdInfo.ColCnt_All; c++)
                {
                    object v = spd1_Main.Cells[first + r, c].Value;
                    spd1_Main.Cells[first + r, c].Value = spd1_Main.Cells[other + r, c].Value;
                    spd1_Main.Cells[other + r, c].Value = v;
                }
            }
            // The cursor follows the moved record. With DanSuu 2, m_curRow 3 and PI_Dir -1, rows
            // 2–3 swap with rows 0–1 and m_curRow becomes 1.
            m_curRow += PI_Dir * m_SpdInfo.DanSuu;
            spd1_Main.SetActiveCell(m_curRow, m_curCol);
            ShowEditor(m_curRow, m_curCol, true, false);
        }

        /// <summary>PI_FirstRow から始まる明細の項目 PI_Fld のセルへ移り、エディタを出す</summary>
        private void GoToCell(int PI_FirstRow, int PI_Fld)
        {
            // The row is the record's first row plus the field's Dan, and the column is the
            // field's Retu.
            m_curRow = PI_FirstRow + m_SpdInfo.Fld[PI_Fld].Dan;
            m_curCol = m_SpdInfo.Fld[PI_Fld].Retu;
            spd1_Main.SetActiveCell(m_curRow, m_curCol);
            // Unlike entering a cell by click or key, this also selects all the text.
            ShowEditor(m_curRow, m_curCol, true, true);
        }

        #endregion
    }
}

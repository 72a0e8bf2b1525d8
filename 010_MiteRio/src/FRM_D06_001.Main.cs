/*
 * Builds and drives the order-entry form: the header fields, a detail grid in which each record
 * spans m_SpdInfo.DanSuu sheet rows, and the totals panel. The constructor loads combos, spread
 * styles and field layout, then wires events; the Shown event puts the form into Add mode through
 * SubModeAdd_1, and F7–F9 switch between add, edit and delete through SubChangeMode. In the grid,
 * entering a cell calls ShowEditor, which lays one of the floating editor controls over that cell.
 * HideEditor and CellUpdateFromEditor write the edited value back to the cell. m_curEditor,
 * m_curRow, m_curCol and m_SpdInfo are shared by the editor, menu and row-move code, so each of
 * those steps first commits or hides the current editor before it changes rows.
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
    /// 受注入力：画面のコントロール、定数と型、フォームの開始、ファンクションキー、画面モード、明細のエディタと行の操作。
    /// </summary>
    public partial class FRM_D06_001
    {
        #region "コントロール"

        internal Ani_ProgressRev Ani_ProgressRev1;
        internal GroupBox grpKey;
        internal Panel pnlKey;
        internal Label lblDenpyoSyu;
        internal Ctl_GcColorText txtTokskNm2;
        internal Ctl_GcColorText txtTokskNm1;
        internal Ctl_GcColorCombo cboTaxProcFl;
        internal Ctl_GcColorText txtTokskCd;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton3;
        internal Label lblZeiKbn_Title;
        internal Label lblToksk_Title;
        internal Ctl_GcColorText txtMitNo;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton11;
        internal Ctl_GcColorText txtJyuNo;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton1;
        internal Label lblMitNo_Title;
        internal Label lblDenNo_Title;
        internal GroupBox grpHd;
        internal Panel pnlHd;
        internal Panel pnlHdLine_7;
        internal Panel pnlHdLine_6;
        internal Ctl_GcColorText txtTekiNm2;
        internal Label lblMemo;
        internal Ctl_GcColorText txtTekiNm1;
        internal Label lblTekiyou_Title;
        internal Button btnMemo;
        internal Ctl_GcColorText txtTekiCd;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton6;
        internal Panel pnlHdLine_5;
        internal Label lblTokskTno_Title;
        internal Ctl_GcColorText txtTokskTno;
        internal Ctl_GcColorText txtKenmei;
        internal Label lblKenmei_Title;
        internal Panel pnlHdLine_4;
        internal Ctl_GcColorText txtFaxNo;
        internal Ctl_GcColorText txtTelNo;
        internal Label lblTelFaxNo_Title;
        internal Ctl_GcColorText txtPostNo;
        internal Ctl_GcColorText txtAdr2;
        internal Ctl_GcColorText txtAdr1;
        internal Label lblAdr_Title;
        internal Panel pnlHdLine_3;
        internal Ctl_GcColorText txtNounyuNm2;
        internal Ctl_GcColorText txtNounyuNm1;
        internal Ctl_GcColorText txtNounyuCd;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton5;
        internal Label lblNounyu_Title;
        internal Panel pnlHdLine_2;
        internal Label lblGotantou_Sama;
        internal Label lblJigyouRm;
        internal Ctl_GcColorText txtGotantou;
        internal Label lblJigyou_Title;
        internal Label lblGotantou_Title;
        internal Ctl_GcColorText txtTanCd;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton4;
        internal Label lblTanRm;
        internal Label lblTanto_Title;
        internal Panel pnlHdLine_1;
        internal Label lblTikuNm;
        internal Ctl_GcColorDate txtNoukiYmd;
        internal Ctl_GcCdBox txtTikuCd;
        internal Label lblGenkakeFl_Title;
        internal Label lblTiku_Title;
        internal Label lblHaitYmd;
        internal Panel pnlGenkakeFl;
        internal Ctl_ColorRadio radGenkakeFl_Mae;
        internal Ctl_ColorRadio radGenkakeFl_Cash;
        internal Ctl_ColorRadio radGenkakeFl_Kake;
        internal Ctl_GcColorDate txtDenYmd;
        internal Label lblDenYmd_Title;
        internal Panel pnlSetumei;
        internal Label lblSetumei;
        internal GroupBox grpBd;
        internal Panel pnlBd_Spd;
        /// <summary>
        /// These controls are the floating cell editors. ShowEditor shows at most one of them at a
        /// time over a spd1 cell, stores the shown one in m_curEditor and puts the field index in
        /// its Tag.
        /// </summary>
        internal Ctl_GcColorCombo cboEditor_Syukka;
        internal Ctl_GcColorCombo cboEditor_TankaFl;
        internal Ctl_GcColorCombo cboEditor_Bikou;
        internal Ctl_GcColorCombo cboEditor_Kazei;
        internal Ctl_GcColorText txtEditorStr_Cd;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton7;
        internal Ctl_GcColorCombo cboEditor_Tani;
        internal Ctl_GcColorCombo cboEditor_Hinsyu;
        internal Ctl_GcColorCombo cboEditor_Denku;
        internal Ctl_GcColorDate txtEditorYmd;
        internal Ctl_GcColorNum txtEditorNum;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton9;
        internal Ctl_GcColorText txtEditorStr_Nm;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton8;
        /// <summary>
        /// spd1_Main is passed by ref to the SpdComm and SpdComm2 helpers through a local copy, and
        /// the copy is assigned back afterwards.
        /// </summary>
        internal FarPoint.Win.Spread.FpSpread spd1;
        internal FarPoint.Win.Spread.SheetView spd1_Main;
        internal Panel pnlBd_Total;
        internal Label lblZeiOffGokeiKin;
        internal Label lblZeiOffGokeiKin_Title;
        internal Ctl_GcColorNum txtNebiki;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton2;
        internal Label lblNebiki_Title;
        internal Ctl_GcColorNum txtZeiSum;
        internal GrapeCity.Win.Editors.DropDownButton DropDownButton10;
        internal Label lblGokeiKin;
        internal Label lblGokeiKin_Title;
        internal Label lblZeiSum_Title;
        internal Label lblInpKinSum;
        internal Label lblInpKinSum_Title;
        internal Label lblArariRitu;
        internal Label lblArariRitu_Title;
        internal Label lblArariGak;
        internal Label lblArariGak_Title;
        internal System.ComponentModel.BackgroundWorker bgwKousin;
        internal Label lblMode;
        /// <summary>
        /// This is the context menu of spd1. Its items are enabled or disabled each time it opens,
        /// by ChangeMenuEnabled for the row in m_curRow.
        /// </summary>
        internal ContextMenuStrip mnuSpd;
        internal ToolStripMenuItem mnuRowIns;
        internal ToolStripMenuItem mnuRowUp;
        internal ToolStripMenuItem mnuRowDown;
        internal ToolStripSeparator ToolStripSeparator1;
        internal ToolStripMenuItem mnuHint;
        internal System.ComponentModel.BackgroundWorker bgwKick_WithWait;
        internal GrapeCity.Win.Editors.GcShortcut GcShortcut1;
        internal System.ComponentModel.BackgroundWorker bgwKick_NoWait;
        internal Panel pnlSokuden;
        internal Ctl_ColorCheck chkSokuden_SyuLst;
        internal Label lblDenpyoInfo;
        #endregion

        #region "定数・型"

        /// <summary>
        /// Used as the caption of every message box this form shows.
        /// </summary>
        private const string C_GAMEN_NAME = "受注入力";
        /// <summary>単価区分「ケース」の名称（ケース数の列の見出し）</summary>
        public const string C_TANKAFL_NM_CASE = "ケース";

        /// <summary>
        /// ShowEditor never opens an editor on a CHK field. TEXT, TEXT_MID and TEXT_RIGHT fields
        /// get txtEditorStr_Nm, and any other style without its own case gets txtEditorNum.
        /// </summary>
        private const string C_STYLENAME_CHK = "CHK";
        private const string C_STYLENAME_TEXT = "TEXT";
        private const string C_STYLENAME_TEXT_MID = "TEXT_MID";
        private const string C_STYLENAME_TEXT_RIGHT = "TEXT_RIGHT";
        private const string C_STYLENAME_YMD = "YMD";
        private const string C_STYLENAME_KIN = "KIN";
        private const string C_STYLENAME_INTEGER = "INTEGER";
        private const string C_STYLENAME_INTEGER_HIDE_ZERO = "INTEGER_HIDE_ZERO";
        private const string C_STYLENAME_SUR = "SUR";
        private const string C_STYLENAME_JUR = "JUR";
        private const string C_STYLENAME_TANKA = "TANKA";

        /// <summary>画面モード（伝票指定：新規・修正・削除）</summary>
        private enum MyMode
        {
            /// <summary>
            /// InitErr is the value m_Mode holds until SubChangeMode runs. In that mode
            /// SubChangeMode leaves F7, F8 and F9 out of use.
            /// </summary>
            InitErr,
            Add_1,
            Edit_1,
            Delete_1
        }

        /// <summary>
        /// 明細の項目。0～30 は表示項目（SpdComm2.enmJyuTuchiCol と同じ番号）、31～60 は見えない項目
        /// （型と新しい行での値は SetSpdInfo のとおり）。
        /// </summary>
        private enum fldId
        {
            /// <summary>
            /// Each value is cast to int and used as an index into m_SpdInfo.Fld, so the order must
            /// match that array. ShowEditor also compares the index against FldCnt_Dsp to decide
            /// whether the field can be edited.
            /// </summary>
            DEL_FL,
            DENKU_RM,
            SYUKKA_RM,
            HIN_CD,
            HIN_NM1,
            KIKAKU,
            SOUKO_CD,
            SOUKO_RM,
            LOT_NO,
            LOT_RENBAN,
            NOUKI_YMD,
            SELL_BY_YMD,
            TANKA_FL,
            TANKA_FL_NM,
            IRI_SUR,
            CASE_SUR,
            CASE_TANI_NM,
            SUR,
            JUR,
            JUR_TANI_NM,
            TANI_NM,
            GENTANKA,
            GENKA,
            TANKA,
            KIN,
            BIKOU,
            BIKOU2,
            SIRSK_CD,
            SIRSK_RM,
            CHECK_MK,
            KAZEI_RM,
            HIN_SYU_CD,
            HIN_SYU_RM,
            HIN_SYU_BNR,
            MEI_SEQ,
            LOT_IN_YMD,
            JMEI_SEQ,
            DENKU_CD,
            Sou_JIGYOU_CD,
            KAZEI_CD,
            ZEIRIT,
            ZEIRIT_KBN,
            ZEIOFF,
            ZEI,
            GEN_ZEIOFF,
            GEN_ZEI,
            SYUKKA_FL,
            SyukkaSur,
            Hin_JIGYOU_CD,
            Hin_LOT_FL,
            Hin_JUR_HISSU_FL,
            Hin_TANI_JUR,
            Hin_HIRI_SUR,
            Hin_ZAIKO_YOUHI,
            Hin_GENKA_HOU,
            GenTnk_Standard,
            GenTnk_LastSir,
            GenTnk_SoukoAvg,
            GenTnk_Lot,
            DOUJI_HTU_NO,
            Blank
        }

        /// <summary>処理対象の受注伝票</summary>
        private struct typTarget
        {
            public int JDATA_NO;

            public void Initialize()
            {
                JDATA_NO = 0;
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

        /// <summary>基準日：起動した日（採番の日付）</summary>
        private struct typKjnDate
        {
            /// <summary>
            /// Set once in the constructor, so it keeps the start-up day even if the form stays
            /// open past midnight.
            /// </summary>
            public string StartUpSysYmd;
        }

        #endregion

        #region "変数"

        /// <summary>
        /// ChangeMenuEnabled allows row insert and move only while this is Add_1.
        /// </summary>
        private MyMode m_Mode = MyMode.InitErr;
        /// <summary>
        /// Null means no editor is shown, and then HideEditor and CellUpdateFromEditor do nothing.
        /// </summary>
        private Control m_curEditor;
        /// <summary>
        /// This is a sheet row, not a record number. The record's first row is m_curRow - m_curRow
        /// % DanSuu; for example, with DanSuu 2, row 5 belongs to the record that starts at row 4.
        /// </summary>
        private int m_curRow;
        private int m_curCol;
        /// <summary>
        /// Filled by SetSpdInfo in the constructor. Its Fld[n].Dan and Fld[n].Retu give each
        /// field's row within the record and its column.
        /// </summary>
        private SpdComm2.gtypSpdInfo m_SpdInfo;
        /// <summary>
        /// SAIBANHOU decides whether the order number field can be typed into in Add mode; see
        /// SubChangeMode.
        /// </summary>
        private FK01.typSaiban m_Saiban;
        private typKjnDate m_KjnDate;
        private typTarget m_Target;
        private typToksk m_Toksk;
        private typSeqsk m_Seqsk;
        /// <summary>受注の伝区（明細の伝区のコンボ）</summary>
        private List<FK07.gtypDenkuLst> m_Denku = new List<FK07.gtypDenkuLst>();

        #endregion

        #region "フォーム"

        /// <summary>
        /// Each setup step reports failure through strErrMsg, and the step returns early when its
        /// result shows an error. The finally block then shows the message and sets DialogResult to
        /// Abort, so the later steps, including WireEvents, never run.
        /// </summary>
        public FRM_D06_001()
        {
            InitializeComponent();

            string strErrMsg = "";
            try
            {
                m_KjnDate.StartUpSysYmd = DateTime.Today.ToString("yyyyMMdd");

                SetNrmCtlProperty();
                if (SetStaticCombo(ref strErrMsg) != 0) return;
                Ctl_GcColorCombo cboDenku = cboEditor_Denku;
                // Loads m_Denku and the detail denku combo. Only a negative result stops setup
                // here, while the steps around it stop on any nonzero result.
                if (FK07.FK07_SetDenkuLst("4", ref m_Denku, ref cboDenku, ref strErrMsg, 1, "", false) < 0) return;
                if (SpdMakeNamedStyle(ref strErrMsg) != 0) return;
                if (SetSpdInfo(ref strErrMsg) != 0) return;
                // 見えない項目の列は隠す（見本の行は消す）
                spd1_Main.RowCount = 0;
                // ColumnCount covers every field, so the hidden fields also have columns to hold
                // their values. Columns from ColCnt_Dsp up to the end are hidden.
                spd1_Main.ColumnCount = m_SpdInfo.ColCnt_All;
                for (int c = m_SpdInfo.ColCnt_Dsp; c < m_SpdInfo.ColCnt_All; c++)
                {
                    spd1_Main.Columns[c].Visible = false;
                }
                if (SetShortcutsAll(ref strErrMsg) != 0) return;

                m_Target.Initialize();
                m_Toksk.Initialize();
                m_Seqsk.Initialize();
                WireEvents();
            }
            catch (Exception ex)
            {
                // Frame 0 of a StackTrace created here is this constructor. The message therefore
                // names the form class and .ctor, not the place where the exception was thrown.
                StackFrame sf = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                // Any message, whether from a failed step or from an exception, ends with the
                // dialog result set to Abort.
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.DialogResult = DialogResult.Abort;
                }
            }
        }

        /// <summary>イベントの結び付け：開いたら新規、明細のエディタとスプレッドのキー、行のメニュー、項目の説明</summary>
        private void WireEvents()
        {
            // The form registers itself as the active program with its window handle. If that
            // fails, only a message is shown, and the form still switches to Add mode.
            this.Shown += (s, e) => { string msg = ""; if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, this.Handle, ref msg) < 0) MessageBox.Show(msg, C_GAMEN_NAME); SubModeAdd_1(); };
            foreach (Control c in new Control[] { txtEditorStr_Cd, txtEditorStr_Nm, txtEditorNum, txtEditorYmd, cboEditor_Denku, cboEditor_Syukka,
                                                  cboEditor_TankaFl, cboEditor_Tani, cboEditor_Bikou, cboEditor_Kazei })
            {
                // Every cell editor and the spread pass key presses to FncItiranKeyDown. When it
                // returns true, the key is suppressed so the control does not also act on it.
                c.KeyDown += (s, e) => { if (FncItiranKeyDown(s, e)) e.SuppressKeyPress = true; };
            }
            spd1.KeyDown += (s, e) => { if (FncItiranKeyDown(s, e)) e.SuppressKeyPress = true; };
            // Entering a cell is what shows the editors; see spd1_EnterCell.
            spd1.EnterCell += spd1_EnterCell;
            spd1.ContextMenuStrip = mnuSpd;
            // The menu state is computed from m_curRow, the editor's row, not from the row under
            // the mouse. Any error message is discarded.
            mnuSpd.Opening += (s, e) => { string msg = ""; ChangeMenuEnabled(m_curRow, ref msg); };
            mnuRowIns.Click += mnuRowIns_Click;
            mnuRowUp.Click += mnuRowUp_Click;
            mnuRowDown.Click += mnuRowDown_Click;
            // Only the direct children of pnlKey get the Enter-to-next handler; controls nested
            // inside them do not.
            foreach (Control c in pnlKey.Controls)
            {
                c.KeyDown += KeyCtl_KeyDown;
            }
            WireSetumei(pnlKey);
            WireSetumei(pnlHd);
            WireSetumei(pnlBd_Total);
            WireSetumei(pnlSokuden);
            // The function buttons show their description when the mouse moves over them, because
            // buttons may never receive focus.
            foreach (Button btn in new Button[] { btnF5, btnF6, btnF7, btnF8, btnF9, btnF10, btnF11, btnF12 })
            {
                btn.MouseEnter += (s, e) => ShowSetumei(((Control)s).Name);
            }
        }

        /// <summary>PI_Parent の中の入力欄（現掛区分はそのパネル）にフォーカスが来たら、その説明を出す</summary>
        private void WireSetumei(Control PI_Parent)
        {
            // Walks down into nested panels so that each control inside gets an Enter handler.
            // pnlGenkakeFl is not walked into: it is wired as a single control, so ShowSetumei
            // receives the panel's name when focus enters any of its radio buttons.
            foreach (Control c in PI_Parent.Controls)
            {
                if (c is Panel && c != pnlGenkakeFl)
                {
                    WireSetumei(c);
                }
                else
                {
                    c.Enter += (s, e) => ShowSetumei(((Control)s).Name);
                }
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
            // Only a plain Enter moves on. While a dropdown is open, Enter is left to the control
            // so it can close the list.
            if (e.KeyCode != Keys.Return || e.Modifiers != Keys.None || CtlDef.GetCustomControlIsDroppedDown(sender))
            {
                return;
            }
            e.Handled = true;
            e.SuppressKeyPress = true;
            Com09.SetFocusToNextControl(this, (Control)sender, true, true, true);
        }

        /// <summary>
        /// 画面モードの切り替え：伝票指定の欄（新規は見積No・得意先・税処理区分、受注Noは手入力採番か修正・削除のとき）、
        /// 新規の明細（新しい行 1 件）、モードの表示、ファンクションキー。
        /// </summary>
        private void SubChangeMode(MyMode PI_Mode)
        {
            // Hides the editor without writing its value back, so an edit in progress is dropped
            // before the header and grid are cleared.
            HideEditor(false);
            m_Mode = PI_Mode;
            bool isAdd = PI_Mode == MyMode.Add_1;

            // The order number can be typed in Edit and Delete mode. In Add mode it can be typed
            // only when the numbering method is Nyuryoku.
            txtJyuNo.Enabled = PI_Mode == MyMode.Edit_1 || PI_Mode == MyMode.Delete_1 || (isAdd && m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku);
            txtMitNo.Enabled = isAdd;
            txtTokskCd.Enabled = isAdd;
            txtTokskNm1.Enabled = isAdd;
            txtTokskNm2.Enabled = isAdd;
            cboTaxProcFl.Enabled = isAdd;
            // The header group is disabled in every mode here, and its fields and the totals are
            // emptied.
            grpHd.Enabled = false;
            ClearHdAndTotal(grpHd);
            ClearHdAndTotal(pnlBd_Total);
            lblDenpyoSyu.Text = "";
            lblDenpyoInfo.Text = "";

            // The grid is emptied in every mode. Only Add mode gets one blank record at row 0 and
            // an enabled detail group.
            spd1_Main.RowCount = 0;
            if (isAdd)
            {
                SpdAddNewRow(0);
            }
            grpBd.Enabled = isAdd;
            lblSetumei.Text = "";

            lblMode.Text = isAdd ? "新規伝票" : PI_Mode == MyMode.Edit_1 ? "修正伝票" : PI_Mode == MyMode.Delete_1 ? "削除伝票" : "";
            lblMode.BackColor = isAdd ? Color.MediumSeaGreen : Color.DarkOrange;

            // F5, F6, F10 and F11 are put out of use in every mode here.
            foreach (SyoriBtnIdxCom idx in new[] { SyoriBtnIdxCom.F5, SyoriBtnIdxCom.F6, SyoriBtnIdxCom.F10, SyoriBtnIdxCom.F11 })
            {
                SyoriBtnChg(idx, SyoriBtnState.OutOfUse);
            }
            // For F7, F8 and F9, the key of the current mode is InUse and the other two are
            // CanUse. In InitErr mode all three are OutOfUse.
            bool canUse = PI_Mode != MyMode.InitErr;
            SyoriBtnChg(SyoriBtnIdxCom.F7, isAdd ? SyoriBtnState.InUse : canUse ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F8, PI_Mode == MyMode.Edit_1 ? SyoriBtnState.InUse : canUse ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F9, PI_Mode == MyMode.Delete_1 ? SyoriBtnState.InUse : canUse ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
        }

        /// <summary>基本情報・合計の入力欄と値のラベル（項目名と「様」以外）を空にする</summary>
        private void ClearHdAndTotal(Control PI_Parent)
        {
            // The type checks run in order: numeric fields become 0, date fields become null, and
            // editors and value labels become empty text. Panels are searched recursively. Title
            // labels, lblGotantou_Sama and lblHaitYmd keep their text, and controls of any other
            // kind are left as they are.
            foreach (Control c in PI_Parent.Controls)
            {
                if (c is Ctl_GcColorNum num)
                {
                    num.Value = 0;
                }
                else if (c is Ctl_GcColorDate ymd)
                {
                    ymd.Value = null;
                }
                else if (c is GrapeCity.Win.Editors.EditBase || (c is Label && !c.Name.EndsWith("_Title") && c != lblGotantou_Sama && c != lblHaitYmd))
                {
                    c.Text = "";
                }
                else if (c is Panel)
                {
                    ClearHdAndTotal(c);
                }
            }
        }

        #endregion

        #region "明細のエディタ"

        /// <summary>PI_Row の位置に明細 1 件分の新しい行を入れ、行見出しの番号を振り直す</summary>
        private void SpdAddNewRow(int PI_Row)
        {
            // SpdComm2.AddNewRow inserts DanSuu rows at PI_Row and fills them with the default
            // values from m_SpdInfo.
            SheetView sht = spd1_Main;
            SpdComm2.AddNewRow(ref m_SpdInfo, ref sht, PI_Row, SpdComm2.cellBorderType.None, "");
            spd1_Main = sht;
            // Only the first row of each record gets a number, and every record is renumbered
            // because an insert shifts the later ones. For example, with DanSuu 2, rows 0, 2 and 4
            // show 1, 2 and 3.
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
            // The previous editor is hidden without writing back. Callers that must keep its
            // value, such as spd1_EnterCell, mnuRowIns_Click and MoveRecord, call HideEditor(true)
            // first.
            HideEditor(false);
            int fld = -1, dan = -1;
            // Converts the sheet cell into a field index and a row within the record.
            SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref fld, ref dan);
            // The position is recorded before the early return, so the menus and row moves still
            // use a cell that shows no editor.
            m_curRow = PI_Row;
            m_curCol = PI_Col;
            // The description is shown for every cell entered, including cells that cannot be
            // edited.
            ShowSetumei("", PI_Row, PI_Col);
            SheetView sht = spd1_Main;
            // No editor is shown for a negative or hidden field index, a checkbox field, or a cell
            // the spread marks as not editable.
            if (fld < 0 || fld >= m_SpdInfo.FldCnt_Dsp || m_SpdInfo.Fld[fld].CellStyleNm == C_STYLENAME_CHK || !SpdComm.GetCellState_Editable(ref sht, PI_Row, PI_Col))
            {
                return;
            }
            Control editor;
            switch ((fldId)fld)
            {
                case fldId.DENKU_RM: editor = cboEditor_Denku; break;
                case fldId.SYUKKA_RM: editor = cboEditor_Syukka; break;
                case fldId.TANKA_FL: editor = cboEditor_TankaFl; break;
                case fldId.TANI_NM: editor = cboEditor_Tani; break;
                case fldId.BIKOU: editor = cboEditor_Bikou; break;
                case fldId.KAZEI_RM: editor = cboEditor_Kazei; break;
                case fldId.NOUKI_YMD: editor = txtEditorYmd; break;
                case fldId.HIN_CD: case fldId.SOUKO_CD: case fldId.LOT_NO: case fldId.SIRSK_CD: editor = txtEditorStr_Cd; break;
                default:
                    string style = m_SpdInfo.Fld[fld].CellStyleNm;
                    // Fields with a text style get the free-text editor; every other style falls
                    // to the numeric editor.
                    editor = style == C_STYLENAME_TEXT || style == C_STYLENAME_TEXT_MID || style == C_STYLENAME_TEXT_RIGHT ? (Control)txtEditorStr_Nm : txtEditorNum;
                    break;
            }

            string text = SpdComm.GetCellValue_String(ref sht, PI_Row, PI_Col);
            if (editor is Ctl_GcColorNum num)
            {
                num.Value = SpdComm.GetCellValue_Decimal(ref sht, PI_Row, PI_Col);
            }
            else if (editor is Ctl_GcColorCombo cbo && cbo.DropDownStyle == ComboBoxStyle.DropDownList)
            {
                // A list combo is matched by item text. The loop does not stop early, so the last
                // matching item wins, and the selection stays at -1 when nothing matches.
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
            // Modified is reset just before this so that loading the cell value does not count as
            // an edit. The Tag lets CellUpdateFromEditor find the field's cell again.
            editor.Tag = fld;
            Rectangle rect = spd1.GetCellRectangle(0, 0, PI_Row, PI_Col);
            // The cell rectangle is relative to the spread, so the spread's position is added to
            // it. The minimum size of 60×19 keeps small cells usable.
            editor.Bounds = new Rectangle(spd1.Left + rect.Left, spd1.Top + rect.Top, Math.Max(rect.Width, 60), Math.Max(rect.Height, 19));
            editor.Visible = true;
            editor.BringToFront();
            m_curEditor = editor;
            if (PI_SetFocus)
            {
                editor.Focus();
                // Text is selected only when the editor derives from TextBoxBase.
                if (PI_SelectAll && editor is TextBoxBase tb)
                {
                    tb.SelectAll();
                }
            }
        }

        /// <summary>エディタを隠す。PI_Update なら先にエディタの値をセルに書き戻す。</summary>
        private void HideEditor(bool PI_Update)
        {
            // Without a shown editor there is nothing to write back or hide.
            if (m_curEditor == null)
            {
                return;
            }
            if (PI_Update)
            {
                CellUpdateFromEditor(null);
            }
            // The field is cleared before the editor is hidden, so any code running during the
            // hide already sees that no editor is shown.
            Control editor = m_curEditor;
            m_curEditor = null;
            ((GrapeCity.Win.Editors.EditBase)editor).Modified = false;
            editor.Visible = false;
        }

        /// <summary>
        /// 変更されたエディタの値を、エディタの項目のセルに書き戻す（リストのコンボは選んだ項目の名称）。
        /// PI_NewFocus はフォーカスを移すコントロール（Nothing ならエディタのまま）。
        /// </summary>
        private void CellUpdateFromEditor(object PI_NewFocus)
        {
            // An editor whose Modified flag is false writes nothing, which leaves the cell's value
            // untouched.
            if (m_curEditor == null || !((GrapeCity.Win.Editors.EditBase)m_curEditor).Modified)
            {
                return;
            }
            int fld = Convert.ToInt32(m_curEditor.Tag);
            // The target row is the record's first row plus the field's own Dan. For example, with
            // DanSuu 3, m_curRow 8 and Dan 1, the row is 8 - 2 + 1 = 7.
            int row = m_curRow - m_curRow % m_SpdInfo.DanSuu + m_SpdInfo.Fld[fld].Dan;
            int col = m_SpdInfo.Fld[fld].Retu;
            SheetView sht = spd1_Main;
            bool chg = false;
            if (m_curEditor is Ctl_GcColorNum num)
            {
                // An empty numeric editor is written as 0.
                SpdComm.SetCellValue_Decimal(ref sht, row, col, num.Value ?? 0m, ref chg);
            }
            else if (m_curEditor is Ctl_GcColorCombo cbo && cbo.DropDownStyle == ComboBoxStyle.DropDownList)
            {
                // A list combo with no selection writes an empty string. Otherwise it writes the
                // selected item's text.
                SpdComm.SetCellValue_String(ref sht, row, col, cbo.SelectedItem == null ? "" : cbo.SelectedItem.Text, ref chg);
            }
            else
            {
                // Free text is trimmed before it is stored.
                SpdComm.SetCellValue_String(ref sht, row, col, m_curEditor.Text.Trim(), ref chg);
            }
            spd1_Main = sht;
            ((GrapeCity.Win.Editors.EditBase)m_curEditor).Modified = false;
            // Focus moves only when a Control is passed; HideEditor passes null.
            if (PI_NewFocus is Control ctl)
            {
                ctl.Focus();
            }
        }

        /// <summary>セルに移った（クリック・キー）：そのセルのエディタを出す</summary>
        private void spd1_EnterCell(object sender, EnterCellEventArgs e)
        {
            // Entering the cell that already has the editor changes nothing, so the value being
            // typed is not reloaded from the cell.
            if (m_curEditor != null && m_curRow == e.Row && m_curCol == e.Column)
            {
                return;
            }
            // The pending value of the previous cell is written back before the editor moves to
            // the new cell.
            HideEditor(true);
            ShowEditor(e.Row, e.Column, true, false);
        }

        #endregion

        #region "行の挿入・移動"

        /// <summary>PI_Row の明細で使える行操作のメニューを切り替える（新規の伝票で、上・下に明細があれば移動）。0。</summary>
        private int ChangeMenuEnabled(int PI_Row, ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            // This is the first sheet row of the record that contains PI_Row.
            int first = PI_Row - PI_Row % m_SpdInfo.DanSuu;
            // Row operations are offered only for a new slip and only for a row inside the sheet.
            bool inInput = m_Mode == MyMode.Add_1 && PI_Row >= 0 && PI_Row < spd1_Main.RowCount;
            mnuRowIns.Enabled = inInput;
            mnuRowUp.Enabled = inInput && first > 0;
            // Down needs another record after this one. For example, with DanSuu 2 and RowCount 6,
            // a record starting at row 4 gets false because 6 < 6 is false.
            mnuRowDown.Enabled = inInput && first + m_SpdInfo.DanSuu < spd1_Main.RowCount;
            return 0;
        }

        /// <summary>Ctrl+I：今の明細の前に新しい明細を入れ、その商品コードへ</summary>
        private void mnuRowIns_Click(object sender, EventArgs e)
        {
            // The current value is committed first so that it stays in its record when the rows
            // shift.
            HideEditor(true);
            int first = m_curRow - m_curRow % m_SpdInfo.DanSuu;
            // The new record is inserted at the current record's first row, so it appears before
            // the current record and that record moves down by DanSuu rows.
            SpdAddNewRow(first);
            // The cursor moves to the new record's product code cell, and its text is selected for
            // typing.
            m_curRow = first + m_SpdInfo.Fld[(int)fldId.HIN_CD].Dan;
            m_curCol = m_SpdInfo.Fld[(int)fldId.HIN_CD].Retu;
            spd1_Main.SetActiveCell(m_curRow, m_curCol);
            ShowEditor(m_curRow, m_curCol, true, true);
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

        /// <summary>今の明細と、上（PI_Dir = -1）または下（1）の明細の値を入れ替え、エディタも一緒に移す</summary>
        private void MoveRecord(int PI_Dir)
        {
            // The value is committed before the swap; otherwise it would be written back to the
            // row position after the record has moved.
            HideEditor(true);
            int first = m_curRow - m_curRow % m_SpdInfo.DanSuu;
            // This is the first row of the neighbouring record. The menu enables Up and Down only
            // when that record exists in the sheet; see ChangeMenuEnabled.
            int other = first + PI_Dir * m_SpdInfo.DanSuu;
            for (int r = 0; r < m_SpdInfo.DanSuu; r++)
            {
                // Every column is swapped, including the hidden fields, so values such as MEI_SEQ
                // move with their record. Only cell values are exchanged, not cell styles or
                // states.
                for (int c = 0; c < m_SpdInfo.ColCnt_All; c++)
                {
                    object v = spd1_Main.Cells[first + r, c].Value;
                    spd1_Main.Cells[first + r, c].Value = spd1_Main.Cells[other + r, c].Value;
                    spd1_Main.Cells[other + r, c].Value = v;
                }
            }
            // The cursor follows the moved record and keeps its column and its row within the
            // record.
            m_curRow += PI_Dir * m_SpdInfo.DanSuu;
            spd1_Main.SetActiveCell(m_curRow, m_curCol);
            ShowEditor(m_curRow, m_curCol, true, false);
        }

        #endregion
    }
}

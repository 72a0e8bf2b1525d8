/*
 * Runs the entry screen for import-cost slips. The constructor checks the user's rights, loads the
 * tax-class lists and the product type for the tax line, and lays out the detail grid; if any step
 * fails, it shows a message and sets the dialog result to Abort. The screen moves between a
 * slip-selection step (the _1 modes) and an entry step (the _2 modes) through SubChangeMode, which
 * sets m_Mode and decides which controls, function keys and mode labels can be used. Edit and
 * delete load the import-cost slip into m_SirNew and m_SirOld and its target purchase slip into
 * m_HaifusakiNew and m_HaifusakiOld. In the grid, only the two allocation columns are typed into,
 * through a numeric editor laid over the cell; m_curEditor, m_curRow and m_curCol hold the state
 * that the editor methods share. F5 checks the input, puts the import-cost slip and the target
 * slip in one list, writes them with WriteFromList, and then returns to the selection step.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    /// <summary>
    /// 輸入経費入力：定数と型、画面の状態、フォームの開始、ファンクションキー、伝票指定と伝票の読み込み、画面モード、
    /// 明細のセルのエディタ、更新（F5）。
    /// </summary>
    public partial class FRM_D33_001
    {
        #region "定数・型"

        /// <summary>
        /// Used as the caption of every message box this code shows.
        /// </summary>
        private const string C_GAMEN_NAME = "輸入経費入力";
        /// <summary>消費税の明細の品名</summary>
        private const string C_SIR_DENPYOUZEI_HINMEI = "消費税";

        /// <summary>
        /// SetSpdInfo registers these style names and gives them to columns: KIN to fields 6 to 9
        /// and 13, JUR to 10, SUR to 11, TANKA to 12, and TEXT to every other field and to blank
        /// cells.
        /// </summary>
        private const string C_STYLENAME_TEXT = "TEXT";
        private const string C_STYLENAME_KIN = "KIN";
        private const string C_STYLENAME_SUR = "SUR";
        private const string C_STYLENAME_JUR = "JUR";
        private const string C_STYLENAME_TANKA = "TANKA";

        /// <summary>画面モード（_1：伝票指定、_2：伝票の入力）</summary>
        private enum MyMode
        {
            /// <summary>
            /// InitErr is the starting mode. SubChangeMode clears and locks the screen for it, and
            /// SubDataKousin uses it to mean that nothing was written.
            /// </summary>
            InitErr,
            Add_1,
            Add_2,
            Edit_1,
            Edit_2,
            Delete_1,
            Delete_2
        }

        /// <summary>処理対象の伝票：輸入経費の伝票と配賦先の仕入伝票のデータNo、現掛区分、メモ</summary>
        private struct typTarget
        {
            public int DATA_NO;
            public int SIR_DATA_NO;
            public FKDef.genmGenKakeFl GENKAKE_FL;
            public string MEMO;

            /// <summary>
            /// Resets the target to no slip, credit (Kake) as the payment class and an empty memo;
            /// ErrCheck_Edit_1 calls this before it loads a slip.
            /// </summary>
            public void Initialize()
            {
                DATA_NO = 0;
                SIR_DATA_NO = 0;
                GENKAKE_FL = FKDef.genmGenKakeFl.Kake;
                MEMO = "";
            }
        }

        /// <summary>基準日：仕入日の初期値</summary>
        private struct typKjnDate
        {
            /// <summary>
            /// The constructor sets this to the day the form opens, as an eight-digit yyyyMMdd
            /// string.
            /// </summary>
            public string DefaultDenYmd;
        }

        /// <summary>画面で許すこと：値の入力、データベースの更新</summary>
        private struct typGamenKyoka
        {
            public bool EditValue;
            public bool DbKousin;

            /// <summary>
            /// Both flags start true. EditValue is one of the conditions for header editing and for
            /// F5 in Edit_2; DbKousin is one of the conditions for F5 in Edit_2 and Delete_2.
            /// </summary>
            public void Initialize()
            {
                EditValue = true;
                DbKousin = true;
            }
        }

        private struct typKengen
        {
            /// <summary>
            /// The constructor fills both flags from the user's permission level; Delete is one of
            /// the conditions for F5 in Delete_2.
            /// </summary>
            public bool Edit;
            public bool Delete;
        }

        /// <summary>この伝票が配賦先の明細（明細Seq）に配賦した関税・諸経費</summary>
        private struct typSirMeiHaifu
        {
            /// <summary>
            /// Matches the detail Seq on the target purchase slip; GetMeisaiHaifuKin fills it from
            /// the slip's comma lists.
            /// </summary>
            public int SireMeiSeq;
            public decimal HaifuKin_Kanzei;
            public decimal HaifuKin_Keihi;
        }

        #endregion

        #region "変数"

        /// <summary>
        /// SubChangeMode is the only place in this code that assigns m_Mode.
        /// </summary>
        private MyMode m_Mode = MyMode.InitErr;
        /// <summary>
        /// When its numbering method is Nyuryoku, the slip-number box can also be used in Add_1.
        /// </summary>
        private FK01.typSaiban m_Saiban;
        /// <summary>
        /// ErrCheck_Edit_1 resets and refills this. txtSirDenNo_Validated sets only SIR_DATA_NO,
        /// and leaves it 0 when no purchase slip matches.
        /// </summary>
        private typTarget m_Target;
        private typKjnDate m_KjnDate;
        private typGamenKyoka m_GamenKyoka;
        private typKengen m_Kengen;

        private CLS_D31_Sir m_clsSir;
        private CLS_M42_Sirsk m_clsSirsk;
        /// <summary>輸入経費の伝票（入力中・変更前）と配賦先の仕入伝票（配賦後・読んだとき）</summary>
        private CLS_D31_Sir.gtypSirHd m_SirNew;
        /// <summary>
        /// A Clone of m_SirNew, taken right after the slip is read; delete sends this copy.
        /// </summary>
        private CLS_D31_Sir.gtypSirHd m_SirOld;
        private CLS_D31_Sir.gtypSirHd m_HaifusakiNew;
        private CLS_D31_Sir.gtypSirHd m_HaifusakiOld;
        /// <summary>
        /// GetSirskStruct fills these; in Add_1 the supplier names on screen come from m_Sirsk.
        /// </summary>
        private CLS_M42_Sirsk.gtypSirsk m_Sirsk;
        private CLS_M42_Sirsk.gtypSirsk m_Sihsk;
        private FK02.gtypTanto_Rec m_Tanto;
        private FK01.gtypSimeYmdChkArgs m_SimeYmdChkArgs;
        private string m_sKaisyuCd = "";
        /// <summary>消費税の明細の品種（運用設定の消費税の商品の仕入品種）</summary>
        private string m_sHinSyuCd_Zei = "";

        /// <summary>仕入の課税区分と、課税区分・施行日ごとの税率</summary>
        private List<FK07.gtypKazeiLst> m_KazeiSir = new List<FK07.gtypKazeiLst>();
        /// <summary>
        /// Holds one entry for each tax class and effective date that has a rate row, for every tax
        /// group and not only group 2.
        /// </summary>
        private List<FK01.gtypKazei> m_KazeiAll = new List<FK01.gtypKazei>();

        private SpdComm2.gtypSpdInfo m_SpdInfo;
        /// <summary>
        /// Not null only while the numeric editor is shown. m_curRow and m_curCol keep the last
        /// cell the editor was placed on, even after it is hidden.
        /// </summary>
        private Control m_curEditor;
        private int m_curRow = -1;
        private int m_curCol = -1;

        private decimal m_nKeihiGokei;
        private decimal m_nJurTotal;
        private decimal m_nKinTotal;
        private decimal m_nHaifuTotal_Kanzei;
        private decimal m_nHaifuTotal_Keihi;
        private decimal m_nHaifuGap_Kanzei;
        private decimal m_nHaifuGap_Keihi;
        /// <summary>
        /// Starts as an empty array, so code that reads it before a slip is loaded sees zero
        /// entries.
        /// </summary>
        private typSirMeiHaifu[] m_SirMeiHaifu = new typSirMeiHaifu[0];

        #endregion

        #region "フォーム"

        public FRM_D33_001()
        {
            InitializeComponent();

            string strErrMsg = "";
            try
            {
                m_clsSir = new CLS_D31_Sir(FK01.gcnnMain);
                m_clsSirsk = new CLS_M42_Sirsk(ref FK01.gcnnMain);

                int kengen = 0;
                // A non-zero result returns at once, and finally shows whatever message the call
                // left in strErrMsg. If it left the message empty, nothing is shown and the form
                // is not marked Abort.
                if (FK01.FK01_GetKengen(FK01.gstrPgID, FK01.gstrInpMan, ref kengen, ref strErrMsg) != 0)
                {
                    return;
                }
                // Each early return below sets strErrMsg, so finally shows the reason and aborts
                // the form.
                if (!FK01.FK01_Kengen_CanUse(kengen))
                {
                    strErrMsg = "この画面を使用する権限がありません。";
                    return;
                }
                m_Kengen.Edit = FK01.FK01_Kengen_CanEdit(kengen);
                m_Kengen.Delete = FK01.FK01_Kengen_CanDelete(kengen);

                // The default slip date is today's date.
                m_KjnDate.DefaultDenYmd = DateTime.Today.ToString("yyyyMMdd");
                // The master lists fill the tax combos before the grid styles are registered; a
                // non-zero result from either call ends construction with its message.
                if (ReadMstLst(ref strErrMsg) != 0) return;
                if (SetSpdInfo(ref strErrMsg) != 0) return;

                m_Target.Initialize();
                m_GamenKyoka.Initialize();
                m_SirNew.Initialize();
                m_SirOld.Initialize();
                m_HaifusakiNew.Initialize();
                m_HaifusakiOld.Initialize();
                m_Sirsk.Initialize();
                m_Sihsk.Initialize();
                m_SimeYmdChkArgs.Initialize();

                // Events are wired last, so no handler can run before the state above is set.
                WireEvents();
            }
            catch (Exception ex)
            {
                // A new StackTrace taken here has this constructor as frame 0, so the message
                // names this class and method, not the place where the exception was thrown.
                StackFrame sf = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    // Abort tells the caller that the screen could not be opened.
                    this.DialogResult = DialogResult.Abort;
                }
            }
        }

        /// <summary>イベントの結び付け</summary>
        private void WireEvents()
        {
            // When the form first shows, it registers itself as the active program; a negative
            // result only shows the message. It then starts in new-slip selection mode (Add_1).
            this.Shown += (s, e) => { string msg = ""; if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, this.Handle, ref msg) < 0) MessageBox.Show(msg, C_GAMEN_NAME); SubModeAdd_1(); };
            // Every control in the key panel gets Enter-key navigation and the description line.
            foreach (Control c in pnlKey.Controls)
            {
                c.KeyDown += KeyCtl_KeyDown;
                c.Enter += (s, e) => ShowSetumei(((Control)s).Name);
            }
            // Goes two levels deep: only the controls inside each direct child of pnlHd get the
            // description handler, not those children themselves.
            foreach (Control line in pnlHd.Controls)
            {
                foreach (Control c in line.Controls)
                {
                    c.Enter += (s, e) => ShowSetumei(((Control)s).Name);
                }
            }
            foreach (Button btn in new Button[] { btnF5, btnF6, btnF7, btnF8, btnF9, btnF10, btnF11, btnF12 })
            {
                btn.MouseEnter += (s, e) => ShowSetumei(((Control)s).Name);
            }
            txtSirskCd.Validated += txtSirskCd_Validated;
            txtSirDenNo.Validated += txtSirDenNo_Validated;
            txtKanzei.Validated += (s, e) => SubKanzeiSyokeihiChanged();
            txtKeihi.Validated += (s, e) => SubKanzeiSyokeihiChanged();
            // The editor is closed and its value written back before all lines are recomputed, so
            // no open editor keeps a value from before the reset.
            btnSaihaifu.Click += (s, e) =>
            {
                HideEditor(true);
                ResetHaifuKin_AllLine();
            };
            spd1.EnterCell += spd1_EnterCell;
            txtEditorNum.KeyDown += txtEditorNum_KeyDown;
            // Entering the editor loads the current cell's value, and leaving it writes the value
            // back.
            txtEditorNum.Enter += (s, e) => LoadEditorValue();
            txtEditorNum.Validated += (s, e) => CellUpdateFromEditor();
        }

        /// <summary>
        /// マスタの一覧：仕入の課税区分（課税区分マスタ 税分類 2）を税区分のコンボに、課税区分と施行日ごとの税率、
        /// 消費税の明細の品種。0、または -255（PO_ErrMsg）。
        /// </summary>
        private int ReadMstLst(ref string PO_ErrMsg)
        {
            // The LEFT JOIN returns one row per tax class and effective date, ordered by class and
            // then date. A class with no rate rows comes back once with SEKOU null.
            PO_ErrMsg = "";
            DataSet ds = new DataSet();
            if (FK01.gcnnMain.ExecuteAdapter("SELECT KZ.KAZEI, KZ.ZEIBUN, KZ.KAZEI_RM, KZ.ZEIRIT_KBN, BD.SEKOU, BD.ZEIRIT FROM M01_KAZEI_HD AS KZ " +
                                             "LEFT JOIN M01_KAZEI_BD AS BD ON BD.KAZEI = KZ.KAZEI AND BD.ZEIBUN = KZ.ZEIBUN ORDER BY KZ.KAZEI, BD.SEKOU",
                                             ref ds, "") < 0)
            {
                PO_ErrMsg = "課税区分マスタの読み込みに失敗しました。" + "\r\n" + FK01.gcnnMain.ErrMsg;
                return -255;
            }
            // Clears the lists and combos first, so calling this again does not add duplicates.
            m_KazeiSir.Clear();
            m_KazeiAll.Clear();
            foreach (Ctl_GcColorCombo cbo in new[] { cboKazei, cboKazei2, cboKazei3 })
            {
                cbo.Items.Clear();
            }
            foreach (DataRow r in ds.Tables[0].Rows)
            {
                string cd = Convert.ToString(r["KAZEI"]).Trim();
                // Only tax group 2 goes into the purchase list and the combos. The index check
                // adds each class once even though the join repeats it: a class with three
                // effective dates arrives as three rows but is added on the first.
                if (Convert.ToInt32(r["ZEIBUN"]) == 2 && FK07.FK07_GetKazeiIdx(ref m_KazeiSir, cd) < 0)
                {
                    FK07.gtypKazeiLst k = new FK07.gtypKazeiLst();
                    k.KAZEI_CD = cd;
                    k.KAZEI_RM = Convert.ToString(r["KAZEI_RM"]).Trim();
                    k.ZEIRIT_KBN = (FKDef.genmZeiRitKbn)Convert.ToInt32(r["ZEIRIT_KBN"]);
                    m_KazeiSir.Add(k);
                    foreach (Ctl_GcColorCombo cbo in new[] { cboKazei, cboKazei2, cboKazei3 })
                    {
                        cbo.AddList(k.KAZEI_RM, k.KAZEI_CD);
                    }
                }
                // A null SEKOU means the class has no rate row, so nothing is added to the rate
                // list.
                if (!(r["SEKOU"] is DBNull))
                {
                    FK01.gtypKazei z = new FK01.gtypKazei();
                    z.KAZEI = cd;
                    z.ZEIBUN = Convert.ToInt32(r["ZEIBUN"]);
                    z.SEKOU = Convert.ToString(r["SEKOU"]).Trim();
                    z.ZEIRIT = Convert.ToDecimal(r["ZEIRIT"]);
                    m_KazeiAll.Add(z);
                }
            }
            foreach (Ctl_GcColorCombo cbo in new[] { cboKazei, cboKazei2, cboKazei3 })
            {
                // The index comes from m_KazeiSir, which has the same order as the combo items
                // because both were filled in the same loop.
                cbo.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
            }

            ds = new DataSet();
            Com01Def.Com01Err ret = FK01.gcnnMain.ExecuteAdapter("SELECT HIN_SYU_CD_SIR FROM M52_HIN WHERE HIN_CD = @HIN_CD AND KAISYA_CD = @KAISYA_CD", ref ds, "",
                                                                 new SqlParameter("@HIN_CD", FK01.gunyZEI_CD ?? ""), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd));
            if (ret < 0)
            {
                PO_ErrMsg = "商品マスタの読み込みに失敗しました。" + "\r\n" + FK01.gcnnMain.ErrMsg;
                return -255;
            }
            // A row is read only when the result is Ok; any other non-negative result leaves the
            // tax-line product type empty.
            m_sHinSyuCd_Zei = ret == Com01Def.Com01Err.Ok ? Convert.ToString(ds.Tables[0].Rows[0][0]).Trim() : "";
            return 0;
        }

        /// <summary>
        /// 明細の項目（1 件 1 行、項目 n は列 n）：0～13 は表示（6・7 の配賦だけ入力）、14 明細Seq と 15 配賦先の明細の番号は
        /// 見えない列。0、または -255（PO_ErrMsg）。
        /// </summary>
        private int SetSpdInfo(ref string PO_ErrMsg)
        {
            FpSpread spd = spd1;
            // KIN has no decimals and a range of ±99,999,999,999. SUR, JUR and TANKA take their
            // display decimals from global settings. Each call stops setup with -255 if it fails.
            if (SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_KIN, 0, -99999999999.0, 99999999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_SUR, FK01.gKetaSUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_JUR, FK01.gKetaJUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_TANKA, FK01.gKetaTANKA_SYOSU_DISP, -999999999.0, 999999999.0, true, ref PO_ErrMsg) != 0) return -255;
            // The control was passed by ref, so it is assigned back.
            spd1 = spd;

            // Each record is one grid row on a single tier: 16 fields map to 16 columns, and the
            // first 14 are visible.
            m_SpdInfo.DanSuu = 1;
            m_SpdInfo.FldCnt_Dsp = 14;
            m_SpdInfo.FldCnt_All = 16;
            m_SpdInfo.ColCnt_Dsp = 14;
            m_SpdInfo.ColCnt_All = 16;
            m_SpdInfo.Fld = new SpdComm2.gtypSpdFldInfo[m_SpdInfo.FldCnt_All];
            m_SpdInfo.BlankCellStyleNm = C_STYLENAME_TEXT;
            m_SpdInfo.BlankCellValue = null;
            for (int i = 0; i < m_SpdInfo.FldCnt_All; i++)
            {
                ref SpdComm2.gtypSpdFldInfo fld = ref m_SpdInfo.Fld[i];
                fld.Initialize();
                fld.Nm = i.ToString();
                fld.Dan = 0;
                fld.Retu = i;
                fld.IsDisp = i < m_SpdInfo.FldCnt_Dsp;
                // Every field except 6 and 7 is skipped by cursor movement; those two are also the
                // only fields that can be edited on a new row.
                fld.IsSkip = i != 6 && i != 7;
                fld.CanEditAsNewRow = i == 6 || i == 7;
                switch (i)
                {
                    // For example, field 12 gets the TANKA style and field 3 falls to TEXT.
                    case 6: case 7: case 8: case 9: case 13: fld.CellStyleNm = C_STYLENAME_KIN; break;
                    case 10: fld.CellStyleNm = C_STYLENAME_JUR; break;
                    case 11: fld.CellStyleNm = C_STYLENAME_SUR; break;
                    case 12: fld.CellStyleNm = C_STYLENAME_TANKA; break;
                    default: fld.CellStyleNm = C_STYLENAME_TEXT; break;
                }
            }
            // Setting RowCount to 0 empties the grid. Columns 14 and 15 hold the detail Seq and
            // the target line number, and stay hidden.
            spd1_Main.RowCount = 0;
            spd1_Main.ColumnCount = m_SpdInfo.ColCnt_All;
            spd1_Main.Columns[14].Visible = false;
            spd1_Main.Columns[15].Visible = false;
            return 0;
        }

        #endregion

        #region "ファンクションキー"

        /// <summary>F5 更新</summary>
        protected override void SubF5Syori()
        {
            SubDataKousin();
        }

        /// <summary>F6 取消</summary>
        protected override void SubF6Syori()
        {
            SubModeInit();
        }

        /// <summary>F7 新規</summary>
        protected override void SubF7Syori()
        {
            SubModeAdd_1();
        }

        /// <summary>F8 修正</summary>
        protected override void SubF8Syori()
        {
            // F8 and F9 share SubModeEdit_1; only the mode passed in differs.
            SubModeEdit_1(MyMode.Edit_1);
        }

        /// <summary>F9 削除</summary>
        protected override void SubF9Syori()
        {
            SubModeEdit_1(MyMode.Delete_1);
        }

        #endregion

        #region "伝票指定"

        /// <summary>
        /// 伝票指定の欄で Enter：新規は仕入先コードで、修正・削除は伝票Noで伝票の入力に移る。ほかは次の欄へ。
        /// </summary>
        private void KeyCtl_KeyDown(object sender, KeyEventArgs e)
        {
            // Only a plain Enter is handled; Enter with a modifier, and every other key, passes
            // through unchanged.
            if (e.KeyCode != Keys.Return || e.Modifiers != Keys.None)
            {
                return;
            }
            // Marks the key as handled and suppresses the key press, so the control does not also
            // process the Enter.
            e.Handled = true;
            e.SuppressKeyPress = true;
            if ((m_Mode == MyMode.Edit_1 || m_Mode == MyMode.Delete_1) && sender == txtDenNo)
            {
                // In edit or delete selection, Enter on the slip number moves to the entry mode
                // that matches.
                SubModeEdit_2(m_Mode == MyMode.Edit_1 ? MyMode.Edit_2 : MyMode.Delete_2);
            }
            else if (m_Mode == MyMode.Add_1 && sender == txtSirskCd)
            {
                // Enter does not leave the box, so the validation handler is called directly; this
                // looks up the supplier names before the screen moves to Add_2.
                txtSirskCd_Validated(sender, EventArgs.Empty);
                SubModeAdd_2();
            }
            else
            {
                Com09.SetFocusToNextControl(this, (Control)sender, true, true, true);
            }
        }

        /// <summary>仕入先コードの入力：仕入先名をマスタから表示する</summary>
        private void txtSirskCd_Validated(object sender, EventArgs e)
        {
            // Runs only in Add_1 and only when the text changed. Clearing Modified makes a second
            // call, such as the real Validated after the Enter path, do nothing.
            if (m_Mode != MyMode.Add_1 || !txtSirskCd.Modified)
            {
                return;
            }
            txtSirskCd.Modified = false;
            // Looks up suppliers that are in use only. If none is found, both name boxes are
            // blanked.
            bool found = GetSirskStruct(txtSirskCd.Text.Trim(), "", MstDef.defFindSiyoKbn.SiyoOn) == 0;
            txtSirskNm1.Text = found ? m_Sirsk.NM1 : "";
            txtSirskNm2.Text = found ? m_Sirsk.NM2 : "";
        }

        /// <summary>
        /// 修正・削除の伝票指定のチェック：輸入経費の伝票（伝票No、PI_Quick なら m_Target.DATA_NO）を読み（m_SirNew、変更前の
        /// m_SirOld）、配賦先の仕入伝票（m_HaifusakiNew・Old）と仕入先・支払先を読む。0、またはエラー（PO_ErrMsg）。
        /// </summary>
        private int ErrCheck_Edit_1(ref Control PO_FocusCtl, ref string PO_ErrMsg, bool PI_Quick)
        {
            PO_ErrMsg = "";
            // Focus goes back to the slip number on every error path; it is cleared to null only
            // on success.
            PO_FocusCtl = txtDenNo;
            // DATA_NO is saved before Initialize clears it, because the PI_Quick path reloads the
            // slip by this number.
            int dataNo = m_Target.DATA_NO;
            m_Target.Initialize();

            if (!PI_Quick)
            {
                if (!Information.IsNumeric(txtDenNo.Text.Trim()))
                {
                    PO_ErrMsg = "伝票Noを入力して下さい。";
                    return -1;
                }
                m_clsSir.m_Joken.Initialize();
                m_clsSir.m_Joken.DenNo_Fr = txtDenNo.Text.Trim();
                m_clsSir.m_Joken.DenNo_To = txtDenNo.Text.Trim();
                List<CLS_D31_Sir.gtypSirHd> lst = new List<CLS_D31_Sir.gtypSirHd>();
                int ret = m_clsSir.GetDenpyoLst(ref lst, ref PO_ErrMsg, true);
                if (ret < 0)
                {
                    return -1;
                }
                // One slip number can match slips of several types, so the first import-cost slip
                // in the list is taken.
                int idx = lst.FindIndex(h => h.SIR_DEN_TYPE_FL == FKDef.genmSirDenTypeFl.ImportCost);
                if (idx < 0)
                {
                    PO_ErrMsg = "指定された伝票Noの輸入経費伝票がありません。";
                    return -1;
                }
                dataNo = lst[idx].DATA_NO;
            }
            int rtn = m_clsSir.GetOneDenpyo(dataNo, ref m_SirNew, ref PO_ErrMsg, false);
            // A result of 15 gets its own "no such slip" message; any other non-zero result fails
            // with the message the call returned.
            if (rtn == 15)
            {
                PO_ErrMsg = "指定された輸入経費伝票がありません。";
            }
            if (rtn != 0)
            {
                return -1;
            }
            m_SirOld = m_SirNew.Clone();

            m_Target.DATA_NO = m_SirNew.DATA_NO;
            m_Target.SIR_DATA_NO = m_SirNew.SIR_DATA_NO;
            m_Target.GENKAKE_FL = m_SirNew.GENKAKE_FL;
            m_Target.MEMO = m_SirNew.MEMO;

            // The target purchase slip is read by the SIR_DATA_NO stored on the import-cost slip.
            rtn = m_clsSir.GetOneDenpyo(m_SirNew.SIR_DATA_NO, ref m_HaifusakiNew, ref PO_ErrMsg, false);
            if (rtn == 15)
            {
                PO_ErrMsg = "システムエラーです。" + "\r\n" + "配賦先の仕入伝票が削除されています。";
            }
            if (rtn != 0)
            {
                return -1;
            }
            m_HaifusakiOld = m_HaifusakiNew.Clone();

            // Uses All rather than SiyoOn, so the slip still loads when its supplier is no longer
            // in use.
            if (GetSirskStruct(m_SirNew.SIRSK_CD, m_SirNew.SIHSK_CD, MstDef.defFindSiyoKbn.All) != 0)
            {
                PO_ErrMsg = "システムエラーです。" + "\r\n" + "伝票の仕入先のマスタのデータが削除されています。";
                return -1;
            }
            txtDenNo.Text = m_SirNew.DEN_NO.ToString();
            // Modified is cleared after the text is filled, so the Validated handlers do not take
            // the filled-in values as user input.
            txtDenNo.Modified = false;
            txtSirskCd.Text = m_SirNew.SIRSK_CD;
            txtSirskCd.Modified = false;
            txtSirskNm1.Text = m_SirNew.SIRSK_NM1;
            txtSirskNm2.Text = m_SirNew.SIRSK_NM2;
            PO_FocusCtl = null;
            return 0;
        }

        /// <summary>伝票の配賦の一覧（明細Seq・関税・諸経費のカンマ区切り）を明細ごとの配賦に分ける</summary>
        private void GetMeisaiHaifuKin()
        {
            // Three parallel comma lists: their order pairs each Seq with its tariff and cost
            // amounts, and the Seq list sets the count. An empty Seq list gives zero entries
            // whatever the other lists hold.
            string[] seq = (m_SirNew.HAIFU_MEI_SEQ ?? "").Trim() == "" ? new string[0] : m_SirNew.HAIFU_MEI_SEQ.Split(',');
            string[] kanzei = (m_SirNew.HAIFU_MEI_KANZEI ?? "").Split(',');
            string[] keihi = (m_SirNew.HAIFU_MEI_KEIHI ?? "").Split(',');
            m_SirMeiHaifu = new typSirMeiHaifu[seq.Length];
            for (int i = 0; i < seq.Length; i++)
            {
                m_SirMeiHaifu[i].SireMeiSeq = Conversions.ToInteger(seq[i]);
                // A missing amount becomes 0. For example, Seq "3,5", tariff "100,200" and cost
                // "50" give (3, 100, 50) and (5, 200, 0).
                m_SirMeiHaifu[i].HaifuKin_Kanzei = i < kanzei.Length ? Conversions.ToDecimal(kanzei[i]) : 0m;
                m_SirMeiHaifu[i].HaifuKin_Keihi = i < keihi.Length ? Conversions.ToDecimal(keihi[i]) : 0m;
            }
        }

        /// <summary>仕入伝票No を入れた：その伝票No の仕入伝票（輸入経費の伝票を除く）を配賦先にして明細を表示する</summary>
        private void txtSirDenNo_Validated(object sender, EventArgs e)
        {
            // Only a changed number is handled; clearing Modified stops the same value from being
            // processed twice.
            if (!txtSirDenNo.Modified)
            {
                return;
            }
            txtSirDenNo.Modified = false;
            // Reset first, so a blank number, no match, or only import-cost matches all leave the
            // target at 0.
            m_Target.SIR_DATA_NO = 0;
            if (txtSirDenNo.Text.Trim() != "")
            {
                string msg = "";
                m_clsSir.m_Joken.Initialize();
                m_clsSir.m_Joken.DenNo_Fr = txtSirDenNo.Text.Trim();
                m_clsSir.m_Joken.DenNo_To = txtSirDenNo.Text.Trim();
                List<CLS_D31_Sir.gtypSirHd> lst = new List<CLS_D31_Sir.gtypSirHd>();
                if (m_clsSir.GetDenpyoLst(ref lst, ref msg, true) < 0)
                {
                    // If the lookup fails, the method returns before SubSirDenNoChanged, with the
                    // target already reset to 0.
                    MessageBox.Show(msg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                // Takes the first slip with this number that is not an import-cost slip.
                int idx = lst.FindIndex(h => h.SIR_DEN_TYPE_FL != FKDef.genmSirDenTypeFl.ImportCost);
                if (idx >= 0)
                {
                    m_Target.SIR_DATA_NO = lst[idx].DATA_NO;
                }
            }
            SubSirDenNoChanged();
        }

        #endregion

        #region "画面モード"

        /// <summary>
        /// 画面モードの切り替え：伝票指定（_1）では伝票指定の欄だけ、伝票の入力（_2）では基本情報と明細を使えるようにし
        /// （削除と、修正できないときは入力不可）、ファンクションキーとモードの表示を切り替える。伝票指定に戻るときは表示して
        /// いた伝票を消す。
        /// </summary>
        private void SubChangeMode(MyMode PI_Mode)
        {
            // The editor is hidden without writing back, so a value still being typed is dropped
            // when the mode changes.
            HideEditor(false);
            m_Mode = PI_Mode;
            bool isKey = PI_Mode == MyMode.Add_1 || PI_Mode == MyMode.Edit_1 || PI_Mode == MyMode.Delete_1;
            bool isInput = PI_Mode == MyMode.Add_2 || PI_Mode == MyMode.Edit_2 || PI_Mode == MyMode.Delete_2;
            bool canEdit = isInput && PI_Mode != MyMode.Delete_2 && m_GamenKyoka.EditValue;

            // The slip-number box is open in edit and delete selection, and in Add_1 only when
            // slip numbers are entered by hand.
            txtDenNo.Enabled = PI_Mode == MyMode.Edit_1 || PI_Mode == MyMode.Delete_1 || (PI_Mode == MyMode.Add_1 && m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku);
            txtSirskCd.Enabled = PI_Mode == MyMode.Add_1;
            txtSirskNm1.Enabled = canEdit;
            txtSirskNm2.Enabled = canEdit;
            // Going back to a selection mode, or to InitErr, clears the slip shown before.
            if (isKey || PI_Mode == MyMode.InitErr)
            {
                ClearHdAndBd();
            }
            pnlHd.Enabled = canEdit;
            // The target purchase slip can be chosen only for a new slip; it is fixed in edit and
            // delete.
            txtSirDenNo.Enabled = PI_Mode == MyMode.Add_2;
            pnlBd_Spd.Enabled = isInput;

            bool isAdd = PI_Mode == MyMode.Add_1 || PI_Mode == MyMode.Add_2;
            bool isDel = PI_Mode == MyMode.Delete_1 || PI_Mode == MyMode.Delete_2;
            lblMode.Text = PI_Mode == MyMode.InitErr ? "" : isAdd ? "新規伝票" : isDel ? "削除伝票" : "修正伝票";
            // Green means add; every other mode, InitErr included, gets orange.
            lblMode.BackColor = isAdd ? Color.MediumSeaGreen : Color.DarkOrange;

            // F5 is always open in Add_2. In Edit_2 it needs both screen flags; in Delete_2 it
            // needs DbKousin and the delete right.
            bool kousin = PI_Mode == MyMode.Add_2 || (PI_Mode == MyMode.Edit_2 && m_GamenKyoka.EditValue && m_GamenKyoka.DbKousin)
                          || (PI_Mode == MyMode.Delete_2 && m_GamenKyoka.DbKousin && m_Kengen.Delete);
            bool canUse = PI_Mode != MyMode.InitErr;
            SyoriBtnChg(SyoriBtnIdxCom.F5, kousin ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F6, isInput ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            // F7 to F9 show as in use in their own selection mode, can be used in every other mode
            // except InitErr, and are off in InitErr.
            SyoriBtnChg(SyoriBtnIdxCom.F7, PI_Mode == MyMode.Add_1 ? SyoriBtnState.InUse : canUse ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F8, PI_Mode == MyMode.Edit_1 ? SyoriBtnState.InUse : canUse ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F9, PI_Mode == MyMode.Delete_1 ? SyoriBtnState.InUse : canUse ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            // F10 and F11 are off in every mode.
            SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse);
        }

        /// <summary>基本情報・明細・合計の表示を消す</summary>
        private void ClearHdAndBd()
        {
            ClearChildren(pnlHd);
            ClearChildren(pnlBd_Total);
            chkKeijoFl.Checked = false;
            btnMemo.Text = "メモ 無";
            btnMemo.BackColor = CtlDef.btnColorMemoOff;
            spd1_Main.RowCount = 0;
            lblDenpyoInfo.Text = "";
            lblSetumei.Text = "";
        }

        private static void ClearChildren(Control PI_Parent)
        {
            // Recurses into panels. Numeric boxes become 0, date boxes become null, and text boxes
            // and labels become empty, except labels whose name ends in "_Title".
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
                else if (c is Ctl_GcColorText || (c is Label && !c.Name.EndsWith("_Title")))
                {
                    c.Text = "";
                }
                else if (c is Panel)
                {
                    ClearChildren(c);
                }
            }
        }

        /// <summary>現掛区分のラジオボタンの選択</summary>
        private void SetRadGenkakeFl(FKDef.genmGenKakeFl PI_GenkakeFl)
        {
            radGenkakeFl_Cash.Checked = PI_GenkakeFl == FKDef.genmGenKakeFl.Cash;
            radGenkakeFl_Mae.Checked = PI_GenkakeFl == FKDef.genmGenKakeFl.Mae;
            // Any value other than Cash or Mae selects Kake, so exactly one button ends up
            // checked.
            radGenkakeFl_Kake.Checked = !radGenkakeFl_Cash.Checked && !radGenkakeFl_Mae.Checked;
        }

        /// <summary>金額のラベル：3 桁区切り、負の数は赤</summary>
        private void SetNumericLabelText(Label PI_Label, decimal PI_Value)
        {
            // For example, -1234567 shows as "-1,234,567" in red, and 0 shows as "0" in black.
            PI_Label.Text = PI_Value.ToString("#,##0");
            PI_Label.ForeColor = PI_Value < 0 ? Color.Red : Color.Black;
        }

        /// <summary>コンテナの中の入力欄とボタン（パネル・グループの中も）を使える・使えないにする</summary>
        private void SetChildCtrlEnabled(ref Control PI_Container, bool PI_ChildEnabled)
        {
            // Changes only editor boxes, check boxes, radio buttons and buttons, so labels keep
            // their state. It recurses into panels and group boxes that have children; the local
            // copy is needed because the parameter is ref.
            foreach (Control c in PI_Container.Controls)
            {
                if (c is GrapeCity.Win.Editors.EditBase || c is CheckBox || c is RadioButton || c is Button)
                {
                    c.Enabled = PI_ChildEnabled;
                }
                else if ((c is Panel || c is GroupBox) && c.HasChildren)
                {
                    Control child = c;
                    SetChildCtrlEnabled(ref child, PI_ChildEnabled);
                }
            }
        }

        /// <summary>パネルとその中のコントロールを使える・使えないにする</summary>
        private void ChangeEnabled_Panel(ref Panel PI_Panel, bool PI_Enabled)
        {
            // Goes one level deep only; controls inside nested containers are not changed.
            PI_Panel.Enabled = PI_Enabled;
            foreach (Control c in PI_Panel.Controls)
            {
                c.Enabled = PI_Enabled;
            }
        }

        /// <summary>コンテナの中の入力欄（パネルの中も）の変更ありの印を消す</summary>
        private void InitChildCtrlModified(Control[] PI_Containers)
        {
            foreach (Control parent in PI_Containers)
            {
                foreach (Control c in parent.Controls)
                {
                    // Editor boxes are reset; any other control with children is searched
                    // recursively, whatever its type.
                    if (c is GrapeCity.Win.Editors.EditBase edit)
                    {
                        edit.Modified = false;
                    }
                    else if (c.HasChildren)
                    {
                        InitChildCtrlModified(new[] { c });
                    }
                }
            }
        }

        #endregion

        #region "明細のセルのエディタ"

        /// <summary>
        /// セル (PI_Row, PI_Col) の配賦の欄に数値のエディタを重ねて値を入れる（入力できないセルには出さない）。
        /// PI_SetFocus でフォーカスを移し、PI_SelectAll で文字を選択する。
        /// </summary>
        private void ShowEditor(int PI_Row, int PI_Col, bool PI_SetFocus, bool PI_SelectAll)
        {
            HideEditor(false);
            int fld = -1, dan = -1;
            // Maps the cell to its field; with one tier, the field is the column number.
            SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref fld, ref dan);
            // The current cell is recorded even when no editor is shown, so the description line
            // follows the cursor on read-only cells too.
            m_curRow = PI_Row;
            m_curCol = PI_Col;
            ShowSetumei("", PI_Row, PI_Col);
            SheetView sht = spd1_Main;
            // An editor is shown only for fields 6 and 7, on an existing row, in a cell the grid
            // marks as editable.
            if ((fld != 6 && fld != 7) || PI_Row >= sht.RowCount || !SpdComm.GetCellState_Editable(ref sht, PI_Row, PI_Col))
            {
                return;
            }
            m_curEditor = txtEditorNum;
            LoadEditorValue();
            Rectangle rect = spd1.GetCellRectangle(0, 0, PI_Row, PI_Col);
            // The cell rectangle is relative to the grid, so the grid's position is added, with a
            // minimum size of 60×19. For example, a 50×18 cell at (200, 40) in a grid at (10, 100)
            // gives a 60×19 box at (210, 140).
            txtEditorNum.Bounds = new Rectangle(spd1.Left + rect.Left, spd1.Top + rect.Top, Math.Max(rect.Width, 60), Math.Max(rect.Height, 19));
            txtEditorNum.Visible = true;
            txtEditorNum.BringToFront();
            if (PI_SetFocus)
            {
                txtEditorNum.Focus();
                if (PI_SelectAll)
                {
                    txtEditorNum.SelectAll();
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
                CellUpdateFromEditor();
            }
            // m_curEditor is cleared before the box is hidden. If hiding moves focus and fires the
            // editor's Validated handler, CellUpdateFromEditor sees null and writes nothing.
            Control editor = m_curEditor;
            m_curEditor = null;
            editor.Visible = false;
        }

        /// <summary>エディタに今のセルの値を入れる</summary>
        private void LoadEditorValue()
        {
            if (m_curEditor == null)
            {
                return;
            }
            SheetView sht = spd1_Main;
            txtEditorNum.Value = SpdComm.GetCellValue_Decimal(ref sht, m_curRow, m_curCol);
            // Clearing Modified means that only typing by the user counts as a change.
            txtEditorNum.Modified = false;
        }

        /// <summary>エディタの値を今のセルに書き、配賦の合計と差額を計算し直す</summary>
        private void CellUpdateFromEditor()
        {
            // Writes only while the editor is shown and its value changed; an empty editor writes
            // 0.
            if (m_curEditor == null || !txtEditorNum.Modified)
            {
                return;
            }
            SheetView sht = spd1_Main;
            bool chg = false;
            SpdComm.SetCellValue_Decimal(ref sht, m_curRow, m_curCol, txtEditorNum.Value ?? 0m, ref chg);
            spd1_Main = sht;
            // Clearing Modified stops a second trigger, such as KeyDown followed by Validated,
            // from writing and totalling again.
            txtEditorNum.Modified = false;
            RefreshTotal();
        }

        /// <summary>エディタの Enter：次の入力できるセルへ。上下の矢印：上下の明細の同じ項目へ。</summary>
        private void txtEditorNum_KeyDown(object sender, KeyEventArgs e)
        {
            SpdComm2.SearchDirection dir;
            // Any key with a modifier is left to the editor.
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
            // row and col start at the current cell and are passed by ref to the search.
            // HideEditor does not reset m_curRow or m_curCol, so the search still starts from this
            // cell.
            int row = m_curRow, col = m_curCol;
            // The typed value is written to the cell before the cursor moves.
            HideEditor(true);
            SheetView sht = spd1_Main;
            SpdComm2.SearchNextCell(ref m_SpdInfo, ref sht, m_curRow, m_curCol, dir, ref row, ref col);
            spd1_Main.SetActiveCell(row, col);
            ShowEditor(row, col, true, true);
        }

        /// <summary>セルに移った（クリック・キー）：エディタを出す</summary>
        private void spd1_EnterCell(object sender, EnterCellEventArgs e)
        {
            // If the cell entered is the one the editor already covers, nothing is redone.
            if (m_curEditor != null && m_curRow == e.Row && m_curCol == e.Column)
            {
                return;
            }
            HideEditor(true);
            ShowEditor(e.Row, e.Column, true, false);
        }

        #endregion

        #region "更新"

        /// <summary>
        /// F5 更新：入力のチェックの後、新規・修正は輸入経費の伝票（ヘッダ・関税・諸経費・消費税の明細と配賦の一覧）を、削除は
        /// その削除を、配賦先の仕入伝票の明細の配賦金額・配賦単価と一緒に一つのトランザクションで書く。終われば伝票指定に戻る。
        /// </summary>
        private void SubDataKousin()
        {
            string strMsg = "";
            string strInfo = "";
            Control focusCtl = null;
            int errRow = -1;
            int errCol = -1;
            // Stays InitErr unless the write succeeds; finally decides between going back to
            // selection and restoring focus on it.
            MyMode doneMode = MyMode.InitErr;
            try
            {
                // Writes the open editor's value into the grid first, so the checks and the write
                // see the last value typed.
                HideEditor(true);
                // The form is locked during the update and always unlocked in finally, even on
                // early returns and exceptions.
                this.Enabled = false;
                if (ErrCheck_2(ref focusCtl, ref errRow, ref errCol, ref strMsg) != 0)
                {
                    return;
                }
                List<CLS_D31_Sir.gtypSirHd> lst = new List<CLS_D31_Sir.gtypSirHd>();
                if (m_Mode == MyMode.Delete_2)
                {
                    // Delete sends the slip as it was loaded, marked Del, and skips reading the
                    // screen.
                    CLS_D31_Sir.gtypSirHd del = m_SirOld;
                    del.KousinSiji = CLS_D31_Sir.enmKouSiji.Del;
                    lst.Add(del);
                }
                else
                {
                    // Header, detail lines and then the allocation lists are built in this order;
                    // each step returns with its message on failure.
                    if (ReadHdControlsToStruct(ref strMsg) != 0) return;
                    if (UpdateBdList(ref strMsg) != 0) return;
                    if (ReadHdHaifuToStruct(ref strMsg) != 0) return;
                    lst.Add(m_SirNew);
                }
                // The target purchase slip is updated and added second, for every mode.
                if (UpdateHaifusakiStruct(ref strMsg) != 0)
                {
                    return;
                }
                lst.Add(m_HaifusakiNew);

                string denNoMsg = "";
                string saiWrnMsg = "";
                // Writes the list using the server's time. Any slip-number notice and numbering
                // warning come back for the information message.
                if (m_clsSir.WriteFromList(ref lst, FK01.gcnnMain.GetSvrTime(false), true, ref strMsg, ref denNoMsg, ref saiWrnMsg) != 0)
                {
                    return;
                }
                // Trim removes the blank lines between the two messages when either is empty, so
                // both empty gives "".
                strInfo = (denNoMsg + "\r\n\r\n" + saiWrnMsg).Trim();
                doneMode = m_Mode;
            }
            catch (Exception ex)
            {
                StackFrame sf = new StackTrace().GetFrame(0);
                strMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                this.Enabled = true;
                if (strMsg != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                // After a successful write, the screen goes back to the selection step of the same
                // action: add stays add, and edit or delete stays the same.
                if (doneMode != MyMode.InitErr)
                {
                    if (strInfo != "")
                    {
                        MessageBox.Show(strInfo, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    if (doneMode == MyMode.Add_2)
                    {
                        SubModeAdd_1();
                    }
                    else
                    {
                        SubModeEdit_1(doneMode == MyMode.Edit_2 ? MyMode.Edit_1 : MyMode.Delete_1);
                    }
                }
                else if (errRow >= 0 && errCol >= 0)
                {
                    spd1_Main.SetActiveCell(errRow, errCol);
                    ShowEditor(errRow, errCol, true, true);
                }
                else if (focusCtl != null && focusCtl.Enabled)
                {
                    focusCtl.Focus();
                }
            }
        }

        #endregion
    }
}

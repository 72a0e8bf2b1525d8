/*
 * Runs the sales-entry screen up to the point where a slip is ready for input. The constructor
 * checks the user's permission, sets the base dates, loads the slip-category, tax-category and
 * item-kind lists, prepares the grid and wires events. The Shown event then opens new-slip
 * selection. F7–F9 choose new, edit or delete selection, and Enter in the key panel moves on
 * through SubModeAdd_2 or SubModeEdit_2. ErrCheck_Add_1 builds the draft m_UriNew from an order
 * slip or a customer, and ErrCheck_Edit_1 reads a stored slip into m_UriNew with a copy kept in
 * m_UriOld. GetTokskStruct fills the shared customer, bill-to, closing-date and unit-price
 * structures that the later steps read.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace MiteRio
{
    /// <summary>
    /// 売上入力：画面の状態、定数と型、フォームの開始、ファンクションキー、伝票指定と伝票の読み込み。
    /// </summary>
    public partial class FRM_D11_001
    {
        #region "定数・型"

        /// <summary>
        /// Title used on every message box this screen shows.
        /// </summary>
        private const string C_GAMEN_NAME = "売上入力";
        /// <summary>
        /// Display names for the three unit-price bases: quantity, case and weight.
        /// </summary>
        private const string C_TANKAFL_NM_SUR = "数量";
        private const string C_TANKAFL_NM_CASE = "ケース";
        private const string C_TANKAFL_NM_JUR = "重量";

        /// <summary>画面モード（_1：伝票指定、_2：伝票の入力）</summary>
        private enum MyMode
        {
            /// <summary>
            /// m_Mode starts here, and SubChangeMode(InitErr) turns off every function key except
            /// the ones it does not touch.
            /// </summary>
            InitErr,
            Add_1,
            Add_2,
            Edit_1,
            Edit_2,
            Delete_1,
            Delete_2
        }

        /// <summary>明細の入力で許すこと</summary>
        private struct typGamenKyoka
        {
            public bool EditValue;
            public bool RowAdd;
            public bool RowIns;
            public bool RowDel;
            public bool RowMov;
        }

        /// <summary>
        /// Edit comes from FK01_Kengen_CanEdit in the constructor. The constructor stops earlier if
        /// the user cannot use the screen at all.
        /// </summary>
        private struct typKengen
        {
            public bool Edit;
        }

        /// <summary>処理対象の伝票</summary>
        private struct typTarget
        {
            public int DATA_NO;
            public int JDATA_NO;
            public FKDef.genmGenKakeFl GENKAKE_FL;
            public FKDef.genmTaxProcFl TAX_PROC_FL;
            public string MEMO;

            /// <summary>
            /// Defaults for a new target are credit (Kake) and outside tax at billing (SeiqSoto).
            /// ErrCheck_Add_1 relies on the Kake default when a slip is keyed by customer.
            /// </summary>
            public void Initialize()
            {
                DATA_NO = 0;
                JDATA_NO = 0;
                GENKAKE_FL = FKDef.genmGenKakeFl.Kake;
                TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto;
                MEMO = "";
            }
        }

        /// <summary>得意先（得意先マスタ）</summary>
        private struct typToksk
        {
            public string CD;
            public string NM1;
            public string NM2;
            public int CNTER;
            public string EIG_TNT_CD;
            public string GOTANTOU;
            public FKDef.genmKngHsuFl KNG_HSU_FL;
            public FKDef.genmSimeType SIME_TYPE;
            public FKDef.genmTaxHsuFl TAX_HSU_FL;
            public FKDef.genmTaxProcFl TAX_PROC_FL;
            public string TIKU_CD;
            public string TIKU_NM;
            public string SEQSK_CD;

            /// <summary>
            /// Strings are set to "" rather than left null, so the Trim and != "" checks on these
            /// fields work right after a reset.
            /// </summary>
            public void Initialize()
            {
                CD = ""; NM1 = ""; NM2 = ""; CNTER = 0; EIG_TNT_CD = ""; GOTANTOU = "";
                KNG_HSU_FL = FKDef.genmKngHsuFl.Down; SIME_TYPE = FKDef.genmSimeType.Tuki;
                TAX_HSU_FL = FKDef.genmTaxHsuFl.Down; TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto;
                TIKU_CD = ""; TIKU_NM = ""; SEQSK_CD = "";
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

        /// <summary>基準日：伝票日付の初期値、原価の基準日、税率の基準日</summary>
        private struct typKjnDate
        {
            public string DefaultDenYmd;
            public string GenkaKjnYmd;
            public string TaxKjnYmd;
        }

        /// <summary>明細で入力した倉庫</summary>
        private struct typMeiSouko
        {
            public string SOUKO_CD;
            public string SOUKO_RM;
            public string Souko_JIGYOU_CD;

            public void Initialize()
            {
                SOUKO_CD = "";
                SOUKO_RM = "";
                Souko_JIGYOU_CD = "";
            }
        }

        /// <summary>明細で選んだ受注明細（受注伝票ヘッダの項目は Hd_）</summary>
        private struct typMeiJLineNoInput
        {
            /// <summary>
            /// This struct has no Initialize, so HensuuClear_On_DataInput resets it with new, which
            /// leaves its strings null.
            /// </summary>
            public int Hd_JDATA_NO;
            public string Hd_JYU_NO;
            public int Hd_CNTER;
            public int JMEI_SEQ;
            public int LINE_NO;
            public string DENKU_CD;
            public string DENKU_RM;
            public string HIN_CD;
            public string HIN_NM1;
            public string KIKAKU;
            public string SOUKO_CD;
            public string SOUKO_RM;
            public string Sou_JIGYOU_CD;
            public string LOT_NO;
            public int LOT_RENBAN;
            public string SELL_BY_YMD;
            public decimal IRI_SUR;
            public decimal CASE_SUR;
            public string CASE_TANI_NM;
            public FKDef.genmTankaFl TANKA_FL;
            public decimal SUR;
            public decimal JUR;
            public decimal KIN;
            public string TANI_NM;
            public decimal GENTANKA;
            public decimal GENKA;
            public decimal TANKA;
            public decimal IKKATUZEI;
            public string BIKOU;
            public string BIKOU2;
            public int CHECK_MK;
            public string KAZEI_CD;
            public string KAZEI_RM;
            public int ZEIRIT;
            public decimal ZEIOFF;
            public decimal ZEI;
            public decimal GEN_ZEIOFF;
            public decimal GEN_ZEI;
            public string HIN_SYU_CD;
            public FKDef.genmHinSyuBnr HIN_SYU_BNR;
            public string Hin_JIGYOU_CD;
            public FKDef.genmLotFl Hin_LOT_FL;
            public FKDef.genmJurHissuFl Hin_JUR_HISSU_FL;
            public decimal Hin_TANI_JUR;
            public decimal Hin_HIRI_SUR;
            public FKDef.genmZaikoYouhi Hin_ZAIKO_YOUHI;
            public FKDef.genmGenkaHou Hin_GENKA_HOU;
            public decimal Hin_HGEN_TNK_NUKI;
            public string Hin_JUR_TANI_NM;
            public int SyukkaCnt_Other;
            public decimal SyukkaSur_Other;
            public decimal SyukkaJur_Other;
            public decimal SyukkaKin_Other;
            public decimal GenTnk_Standard;
            public decimal GenTnk_LastSir;
            public decimal GenTnk_SoukoAvg;
        }

        #endregion

        #region "変数"

        /// <summary>
        /// The mode stays InitErr until the Shown event calls SubModeAdd_1.
        /// </summary>
        private MyMode m_Mode = MyMode.InitErr;
        private Control m_curEditor;
        private int m_curRow;
        private int m_curCol;
        /// <summary>
        /// DanSuu in this info is the number of grid rows each detail record spans; ResetKjnDate
        /// steps through the grid by it.
        /// </summary>
        private SpdComm2.gtypSpdInfo m_SpdInfo;
        private typGamenKyoka m_GamenKyoka;
        private typKengen m_Kengen;

        private typTarget m_Target;
        private typToksk m_Toksk;
        private typSeqsk m_Seqsk;
        private FK01.gtypSimeYmdChkArgs m_SimeYmdChkArgs;
        private typKjnDate m_KjnDate;
        private FK01.typSaiban m_Saiban;
        private FK02.gtypTanto_Rec m_Tanto;
        private string m_sKaisyuCd = "";

        private CLS_D11_Uri m_clsUri;
        private CLS_D06_Jyu m_clsJyu;
        /// <summary>
        /// m_UriNew is the slip being edited. m_UriOld is the slip as read, which F10 copy takes
        /// its old customer, tax and cash/credit values from.
        /// </summary>
        private CLS_D11_Uri.gtypUriHd m_UriNew;
        private CLS_D11_Uri.gtypUriHd m_UriOld;
        /// <summary>読み込んだ伝票の税行・値引行（明細から外して、元の値として持つ）</summary>
        private List<CLS_D11_Uri.gtypUriBd> m_TaxLineOldData = new List<CLS_D11_Uri.gtypUriBd>();
        private List<CLS_D11_Uri.gtypUriBd> m_NebikiLineOldData = new List<CLS_D11_Uri.gtypUriBd>();

        /// <summary>伝区（現掛区分で絞った一覧／売上の全部）、課税区分（売上／税率の全部）、品種</summary>
        private List<FK07.gtypDenkuLst> m_Denku = new List<FK07.gtypDenkuLst>();
        /// <summary>
        /// m_DenkuUriAll holds every sales slip category. m_KazeiAll holds one entry per tax code
        /// and effective date, so a rate can be picked by a base date.
        /// </summary>
        private List<FK07.gtypDenkuLst> m_DenkuUriAll = new List<FK07.gtypDenkuLst>();
        private List<FK07.gtypKazeiLst> m_KazeiUri = new List<FK07.gtypKazeiLst>();
        private List<FK01.gtypKazei> m_KazeiAll = new List<FK01.gtypKazei>();
        private List<FK07.gtypHinsyuLst> m_Hinsyu = new List<FK07.gtypHinsyuLst>();
        private int m_nInitDenkuIdx = -1;

        private FK08.gtypFK08UriTnkArg m_FK08UriTnkArg;

        private FK02.gtypHin_Rec m_MeisaiInput_Hin;
        private typMeiSouko m_MeisaiInput_Souko;
        private FK13Lot.gtypFK13SelLot m_MeisaiInput_LotNo;
        private typMeiJLineNoInput m_MeisaiInput_JLineNo;

        /// <summary>複写で得意先・税処理区分・請求先が変わったとき True</summary>
        private bool m_bCopyAddExMode;

        #endregion

        #region "フォーム"

        /// <summary>
        /// Each setup step returns early on failure, before WireEvents. If a message was set, the
        /// finally block shows it and sets DialogResult to Abort.
        /// </summary>
        public FRM_D11_001()
        {
            InitializeComponent();

            string strErrMsg = "";
            try
            {
                m_clsUri = new CLS_D11_Uri(FK01.gcnnMain);
                m_clsJyu = new CLS_D06_Jyu(FK01.gcnnMain);

                int kengen = 0;
                // A non-zero return leaves strErrMsg as the callee set it.
                if (FK01.FK01_GetKengen(FK01.gstrPgID, FK01.gstrInpMan, ref kengen, ref strErrMsg) != 0)
                {
                    return;
                }
                if (!FK01.FK01_Kengen_CanUse(kengen))
                {
                    strErrMsg = "この画面を使用する権限がありません。";
                    return;
                }
                m_Kengen.Edit = FK01.FK01_Kengen_CanEdit(kengen);

                // Today is the default slip date. Both the cost and the tax base dates start from
                // it, and no grid recalculation runs yet.
                m_KjnDate.DefaultDenYmd = DateTime.Today.ToString("yyyyMMdd");
                ResetKjnDate(m_KjnDate.DefaultDenYmd, m_KjnDate.DefaultDenYmd, false, false);

                if (SetStaticCombo(ref strErrMsg) != 0) return;
                if (ReadMstLst(ref strErrMsg) != 0) return;
                if (SpdMakeNamedStyle(ref strErrMsg) != 0) return;
                if (SetSpdInfo(ref strErrMsg) != 0) return;

                // These Initialize calls give each struct empty strings and default flags before
                // any handler reads them.
                m_Target.Initialize();
                m_Toksk.Initialize();
                m_Seqsk.Initialize();
                m_SimeYmdChkArgs.Initialize();
                m_UriNew.Initialize();
                m_UriOld.Initialize();
                m_MeisaiInput_Hin.Initialize();
                m_MeisaiInput_Souko.Initialize();
                m_MeisaiInput_LotNo.Initialize();
                m_FK08UriTnkArg.Initialize();

                WireEvents();
                // F6 and F11 are never used on this screen. SubChangeMode does not touch them, so
                // they stay off for the form's lifetime.
                SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse);
                SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse);
            }
            catch (Exception ex)
            {
                // GetFrame(0) is this constructor's own frame, so the message names this class and
                // method, not where the exception was thrown.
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

        /// <summary>イベントの結び付け</summary>
        private void WireEvents()
        {
            // A failed active-program registration only shows a message; SubModeAdd_1 still runs.
            this.Shown += (s, e) => { string msg = ""; if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, this.Handle, ref msg) < 0) MessageBox.Show(msg, C_GAMEN_NAME); SubModeAdd_1(); };
            // The grid cell editors share Editor_KeyDown, so every editor handles keys in the same
            // place.
            foreach (Control c in new Control[] { txtEditorStr_Cd, txtEditorStr_Nm, txtEditorNum, cboEditor_Denku, cboEditor_Kazei, cboEditor_Bikou })
            {
                c.KeyDown += Editor_KeyDown;
            }
            spd1.EnterCell += spd1_EnterCell;
            spd1.KeyDown += spd1_KeyDown;
            // The context menu works out its enabled items from m_curRow each time it opens, not
            // when the row changes.
            mnuSpd.Opening += (s, e) => { string msg = ""; ChangeMenuEnabled(m_curRow, ref msg); };
            mnuRowIns.Click += mnuRowIns_Click;
            mnuRowUp.Click += mnuRowUp_Click;
            mnuRowDown.Click += mnuRowDown_Click;
            // Each control in the key panel gets KeyCtl_KeyDown, which drives Enter-to-next and
            // the move to the input stage.
            foreach (Control c in pnlKey.Controls)
            {
                c.KeyDown += KeyCtl_KeyDown;
            }
            txtTokskCd.Validated += txtTokskCd_Validated;
            txtNebiki.Validating += txtNebiki_Validating;
            txtZeiSum.Validating += txtZeiSum_Validating;
            foreach (Control c in new Control[] { pnlKey, pnlHd, pnlGenkakeFl, pnlTotal })
            {
                foreach (Control ctl in c.Controls)
                {
                    // The handler reads the control name from the sender rather than capturing c
                    // or ctl, so one lambda serves every control.
                    ctl.Enter += (s, e) => ShowSetumei(((Control)s).Name);
                }
            }
            foreach (Button btn in new Button[] { btnF5, btnF6, btnF7, btnF8, btnF9, btnF10, btnF11, btnF12 })
            {
                btn.MouseEnter += (s, e) => ShowSetumei(((Control)s).Name);
            }
        }

        /// <summary>固定の選択肢（税処理区分、明細の課税区分）</summary>
        private int SetStaticCombo(ref string PO_ErrMsg)
        {
            // Always returns 0. The return value only keeps the constructor's error-check pattern.
            PO_ErrMsg = "";
            cboTaxProcFl.Items.Clear();
            cboTaxProcFl.AddList("請求時外税", FKDef.genmTaxProcFl.SeiqSoto);
            cboTaxProcFl.AddList("伝票毎外税", FKDef.genmTaxProcFl.DenSoto);
            cboTaxProcFl.AddList("伝票明細毎外税", FKDef.genmTaxProcFl.DenMeisaiSoto);
            cboTaxProcFl.AddList("伝票毎内税", FKDef.genmTaxProcFl.DenUti);
            cboTaxProcFl.AddList("税計算なし", FKDef.genmTaxProcFl.Nasi);
            return 0;
        }

        /// <summary>税処理区分のコンボの選択</summary>
        private void SetSelectedIndex_CboTaxProcFl(FKDef.genmTaxProcFl PI_TaxProcFl)
        {
            // The match is on the enum stored in each item's Tag, not on the display text.
            for (int i = 0; i < cboTaxProcFl.Items.Count; i++)
            {
                if ((FKDef.genmTaxProcFl)cboTaxProcFl.Items[i].Tag == PI_TaxProcFl)
                {
                    cboTaxProcFl.SelectedIndex = i;
                    return;
                }
            }
            // If no item has that value, the combo is left with nothing selected.
            cboTaxProcFl.SelectedIndex = -1;
        }

        /// <summary>現掛区分のラジオボタンの選択</summary>
        private void SetRadGenkakeFl(FKDef.genmGenKakeFl PI_GenkakeFl)
        {
            radGenkakeFl_Cash.Checked = PI_GenkakeFl == FKDef.genmGenKakeFl.Cash;
            radGenkakeFl_Mae.Checked = PI_GenkakeFl == FKDef.genmGenKakeFl.Mae;
            // Credit is the fallback, so any value other than Cash or Mae checks the Kake button.
            radGenkakeFl_Kake.Checked = !radGenkakeFl_Cash.Checked && !radGenkakeFl_Mae.Checked;
        }

        /// <summary>
        /// マスタの一覧：売上の伝区の全部、売上の課税区分（課税区分マスタ 税分類 1）とその施行日ごとの税率、品種。
        /// 明細の課税区分のコンボにも入れる。0、または -255（PO_ErrMsg）。
        /// </summary>
        private int ReadMstLst(ref string PO_ErrMsg)
        {
            Ctl_GcColorCombo noCombo = null;
            // noCombo is null, so only the list m_DenkuUriAll is filled and no combo is bound.
            if (FK07.FK07_SetDenkuLst("5", ref m_DenkuUriAll, ref noCombo, ref PO_ErrMsg, 1, "", false) < 0)
            {
                return -255;
            }

            DataTable tbl;
            // The LEFT JOIN gives one row per tax code and effective date. A code with no rate
            // rows still comes back once, with SEKOU null.
            if (ReadTable("SELECT KZ.KAZEI, KZ.KAZEI_RM, KZ.ZEIRIT_KBN, BD.SEKOU, BD.ZEIRIT FROM M01_KAZEI_HD AS KZ " +
                          "LEFT JOIN M01_KAZEI_BD AS BD ON BD.KAZEI = KZ.KAZEI AND BD.ZEIBUN = KZ.ZEIBUN " +
                          "WHERE KZ.ZEIBUN = @ZEIBUN ORDER BY KZ.KAZEI, BD.SEKOU", out tbl, ref PO_ErrMsg, new SqlParameter("@ZEIBUN", 1)) != 0)
            {
                return -255;
            }
            m_KazeiUri.Clear();
            m_KazeiAll.Clear();
            cboEditor_Kazei.Items.Clear();
            foreach (DataRow r in tbl.Rows)
            {
                string cd = Convert.ToString(r["KAZEI"]).Trim();
                // Codes arrive sorted, so a code is added to m_KazeiUri and the combo only on its
                // first row. For example, a code with two effective dates gives one list entry and
                // two m_KazeiAll entries.
                if (FK07.FK07_GetKazeiIdx(ref m_KazeiUri, cd) < 0)
                {
                    FK07.gtypKazeiLst k = new FK07.gtypKazeiLst();
                    k.KAZEI_CD = cd;
                    k.KAZEI_RM = Convert.ToString(r["KAZEI_RM"]).Trim();
                    k.ZEIRIT_KBN = (FKDef.genmZeiRitKbn)Convert.ToInt32(r["ZEIRIT_KBN"]);
                    m_KazeiUri.Add(k);
                    cboEditor_Kazei.AddList(k.KAZEI_RM, k.KAZEI_CD);
                }
                // A row with no rate data adds nothing to m_KazeiAll, so that code has no rate for
                // any date.
                if (!(r["SEKOU"] is DBNull))
                {
                    FK01.gtypKazei z = new FK01.gtypKazei();
                    z.KAZEI = cd;
                    z.ZEIBUN = 1;
                    z.SEKOU = Convert.ToString(r["SEKOU"]).Trim();
                    z.ZEIRIT = Convert.ToDecimal(r["ZEIRIT"]);
                    m_KazeiAll.Add(z);
                }
            }

            if (ReadTable("SELECT HIN_SYU_CD, HIN_SYU_RM, HIN_SYU_BNR FROM M62_HIN_SYU WHERE KAISYA_CD = @KAISYA_CD ORDER BY HIN_SYU_CD",
                          out tbl, ref PO_ErrMsg, new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) != 0)
            {
                return -255;
            }
            m_Hinsyu.Clear();
            foreach (DataRow r in tbl.Rows)
            {
                FK07.gtypHinsyuLst h = new FK07.gtypHinsyuLst();
                h.HIN_SYU_CD = Convert.ToString(r["HIN_SYU_CD"]).Trim();
                h.HIN_SYU_RM = Convert.ToString(r["HIN_SYU_RM"]).Trim();
                // HIN_SYU_BNR is kept as the raw int here, with no enum cast.
                h.HIN_SYU_BNR = Convert.ToInt32(r["HIN_SYU_BNR"]);
                m_Hinsyu.Add(h);
            }
            return 0;
        }

        /// <summary>SQL（値はパラメータ）の結果。0（行がなくても）、または -255（PO_ErrMsg）。</summary>
        private static int ReadTable(string PI_Sql, out DataTable PO_Tbl, ref string PO_ErrMsg, params SqlParameter[] PI_Params)
        {
            DataSet ds = new DataSet();
            PO_Tbl = null;
            // Only the first result table is returned. On failure the connection's own error text
            // is added to the message.
            if (FK01.gcnnMain.ExecuteAdapter(PI_Sql, ref ds, "", PI_Params) < 0)
            {
                PO_ErrMsg = "マスタの読み込みに失敗しました。" + "\r\n" + FK01.gcnnMain.ErrMsg;
                return -255;
            }
            PO_Tbl = ds.Tables[0];
            return 0;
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

        /// <summary>F10 複写：表示中の伝票を、複写の指定（得意先・税処理区分・現掛区分）で新しい伝票にする</summary>
        protected override void SubF10Syori()
        {
            // Copy works only on a slip that has been read in, matching the F10 state
            // SubChangeMode sets.
            if (m_Mode != MyMode.Edit_2 && m_Mode != MyMode.Delete_2)
            {
                return;
            }
            // The open cell editor is closed first, so a pending cell entry does not stay active
            // behind the copy dialog.
            HideEditor(false);
            MDL_Main.g_CopySetting.Initialize();
            // These are the values as read (m_UriOld), not any edits made since. The bill-to code
            // comes from m_Seqsk because the slip header does not hold it here.
            MDL_Main.g_CopySetting.Old_TOKSK_CD = m_UriOld.TOKSK_CD;
            MDL_Main.g_CopySetting.Old_TAX_PROC_FL = m_UriOld.TAX_PROC_FL;
            MDL_Main.g_CopySetting.Old_GENKAKE_FL = m_UriOld.GENKAKE_FL;
            MDL_Main.g_CopySetting.Old_SEQSK_CD = m_Seqsk.CD;
            using (FRM_D11_002 frm = new FRM_D11_002())
            {
                if (frm.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
            }
            // Runs only when the copy dialog closes with OK; Cancel leaves the shown slip
            // unchanged.
            SubModeCopyAdd_2();
        }

        #endregion

        #region "伝票指定"

        /// <summary>伝票指定の欄で Enter：次の欄へ。最後の欄（修正・削除は伝票No）で伝票の入力に移る。</summary>
        private void KeyCtl_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter is left alone while a drop-down list is open, so it can choose the list item.
            if (e.KeyCode != Keys.Return || e.Modifiers != Keys.None || CtlDef.GetCustomControlIsDroppedDown(sender))
            {
                return;
            }
            e.Handled = true;
            e.SuppressKeyPress = true;
            // In edit or delete selection, Enter in any enabled key field moves to input; txtDenNo
            // is the only field SubChangeMode enables there.
            if (m_Mode == MyMode.Edit_1 || m_Mode == MyMode.Delete_1)
            {
                SubModeEdit_2(m_Mode == MyMode.Edit_1 ? MyMode.Edit_2 : MyMode.Delete_2);
            }
            else if (m_Mode == MyMode.Add_1 && (sender == cboTaxProcFl || (sender == txtJyuNo && txtJyuNo.Text.Trim() != "")))
            {
                SubModeAdd_2();
            }
            else
            {
                Com09.SetFocusToNextControl(this, (Control)sender, true, true, true);
            }
        }

        /// <summary>得意先コードの入力：得意先名と税処理区分をマスタから表示する</summary>
        private void txtTokskCd_Validated(object sender, EventArgs e)
        {
            // Modified is cleared at once, so later validations without a new edit do not read the
            // master again.
            if (m_Mode != MyMode.Add_1 || !txtTokskCd.Modified)
            {
                return;
            }
            txtTokskCd.Modified = false;
            // Only active customers count. On failure the names are cleared, but the tax combo
            // keeps its last selection.
            if (GetTokskStruct(txtTokskCd.Text.Trim(), "", MstDef.defFindSiyoKbn.SiyoOn) == 0)
            {
                txtTokskNm1.Text = m_Toksk.NM1;
                txtTokskNm2.Text = m_Toksk.NM2;
                SetSelectedIndex_CboTaxProcFl(m_Toksk.TAX_PROC_FL);
            }
            else
            {
                txtTokskNm1.Text = "";
                txtTokskNm2.Text = "";
            }
        }

        /// <summary>
        /// 新規の伝票指定のチェック。受注Noがあれば受注伝票を読み、売上伝票の下書き（m_UriNew）にする。
        /// なければ得意先を読み、明細のない伝票にする。0、またはエラー（PO_ErrMsg、PO_Focus に欄）。
        /// </summary>
        private int ErrCheck_Add_1(ref Control PO_Focus, ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            m_Target.Initialize();
            m_UriNew.Initialize();

            // The slip No is checked only when the numbering method requires it to be typed in.
            if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku && !Information.IsNumeric(txtDenNo.Text.Trim()))
            {
                PO_ErrMsg = "伝票Noを入力して下さい。";
                PO_Focus = txtDenNo;
                return -1;
            }

            // When order Nos are in use and one is given, the order slip decides the customer and
            // flags, and any customer code already typed is overwritten.
            if (FK01.gkinoURI_USE_JYUNO && txtJyuNo.Text.Trim() != "")
            {
                CLS_D06_Jyu.gtypJyuHd jyu = new CLS_D06_Jyu.gtypJyuHd();
                int ret = m_clsJyu.GetOneDenpyo(txtJyuNo.Text.Trim(), ref jyu, ref PO_ErrMsg);
                // 15 means not found and gets its own message. Any other non-zero return keeps the
                // message GetOneDenpyo set.
                if (ret == 15)
                {
                    PO_ErrMsg = "指定された受注Noの受注伝票がありません。";
                }
                if (ret != 0)
                {
                    PO_Focus = txtJyuNo;
                    return -1;
                }
                if (GetTokskStruct(jyu.TOKSK_CD, "", MstDef.defFindSiyoKbn.SiyoOn) != 0)
                {
                    PO_ErrMsg = "受注伝票の得意先は削除されたか、使用区分がOFFです。";
                    PO_Focus = txtJyuNo;
                    return -1;
                }
                m_Target.JDATA_NO = jyu.JDATA_NO;
                m_Target.GENKAKE_FL = jyu.GENKAKE_FL;
                m_Target.TAX_PROC_FL = jyu.TAX_PROC_FL;
                if (MakeUriData_From_JyuData(ref jyu, ref m_UriNew, ref PO_ErrMsg) != 0)
                {
                    PO_Focus = txtJyuNo;
                    return -1;
                }
                // Unlike the other failures, this one does not set PO_Focus.
                if (PullOutNebikiInfoFromBdList_Jyu(ref PO_ErrMsg) != 0)
                {
                    return -1;
                }
                txtTokskCd.Text = jyu.TOKSK_CD;
                txtTokskNm1.Text = jyu.TOKSK_NM1;
                txtTokskNm2.Text = jyu.TOKSK_NM2;
                SetSelectedIndex_CboTaxProcFl(jyu.TAX_PROC_FL);
                return 0;
            }

            if (txtTokskCd.Text.Trim() == "")
            {
                PO_ErrMsg = "得意先コードを入力して下さい。";
                PO_Focus = txtTokskCd;
                return -1;
            }
            if (GetTokskStruct(txtTokskCd.Text.Trim(), "", MstDef.defFindSiyoKbn.SiyoOn) != 0)
            {
                PO_ErrMsg = "得意先コードが得意先マスタにないか、使用区分がOFFです。";
                PO_Focus = txtTokskCd;
                return -1;
            }
            // If nothing is selected in the combo, the customer's default tax processing is used.
            m_Target.TAX_PROC_FL = cboTaxProcFl.SelectedItem == null ? m_Toksk.TAX_PROC_FL : (FKDef.genmTaxProcFl)cboTaxProcFl.SelectedItem.Tag;
            m_UriNew.KAISYA_CD = FK01.gstrKaiCd;
            m_UriNew.TOKSK_CD = m_Toksk.CD;
            m_UriNew.TOKSK_NM1 = txtTokskNm1.Text;
            m_UriNew.TOKSK_NM2 = txtTokskNm2.Text;
            // m_Target was just initialized, so a slip keyed by customer always starts as credit
            // (Kake).
            m_UriNew.GENKAKE_FL = m_Target.GENKAKE_FL;
            m_UriNew.TAX_PROC_FL = m_Target.TAX_PROC_FL;
            return 0;
        }

        /// <summary>
        /// 修正・削除の伝票指定のチェック：伝票Noの売上伝票を読み（m_UriNew、変更前の m_UriOld）、得意先を読み、
        /// 税行・値引行を明細から外す。PI_HdOnly ならヘッダだけ読む。0、またはエラー（PO_ErrMsg）。
        /// </summary>
        private int ErrCheck_Edit_1(ref Control PO_Focus, ref string PO_ErrMsg, bool PI_HdOnly)
        {
            PO_ErrMsg = "";
            PO_Focus = txtDenNo;
            m_Target.Initialize();
            m_UriNew.Initialize();

            if (!Information.IsNumeric(txtDenNo.Text.Trim()))
            {
                PO_ErrMsg = "伝票Noを入力して下さい。";
                return -1;
            }
            // The ref local writes the search range straight into m_clsUri.m_Joken, not into a
            // copy, so GetDenpyoLst searches from to equal to this one slip No.
            ref CLS_D11_Uri.gtypSearch joken = ref m_clsUri.m_Joken;
            joken.Initialize();
            joken.DenNo_Fr = txtDenNo.Text.Trim();
            joken.DenNo_To = joken.DenNo_Fr;
            List<CLS_D11_Uri.gtypUriHd> lst = new List<CLS_D11_Uri.gtypUriHd>();
            int ret = m_clsUri.GetDenpyoLst(ref lst, ref PO_ErrMsg, true);
            // A not-found code (15) and an empty result are treated the same. Only the first match
            // is then read, by its DATA_NO.
            if (ret == 15 || (ret == 0 && lst.Count == 0))
            {
                PO_ErrMsg = "指定された伝票Noの売上伝票がありません。";
                return -1;
            }
            if (ret != 0)
            {
                return -1;
            }
            if (m_clsUri.GetOneDenpyo(lst[0].DATA_NO, ref m_UriNew, ref PO_ErrMsg, PI_HdOnly) != 0)
            {
                return -1;
            }
            // The copy is taken before any screen edits, so m_UriOld stays the stored version
            // while m_UriNew changes.
            m_UriOld = m_UriNew.Clone();

            m_Target.DATA_NO = m_UriNew.DATA_NO;
            m_Target.JDATA_NO = m_UriNew.JDATA_NO;
            m_Target.GENKAKE_FL = m_UriNew.GENKAKE_FL;
            m_Target.TAX_PROC_FL = m_UriNew.TAX_PROC_FL;
            m_Target.MEMO = m_UriNew.MEMO;

            // All is used so that a stored slip can be opened even if its customer was switched
            // off since. Here only a customer missing from the master is an error.
            if (GetTokskStruct(m_UriNew.TOKSK_CD, "", MstDef.defFindSiyoKbn.All) != 0)
            {
                PO_ErrMsg = "システムエラーです。" + "\r\n" + "伝票の得意先のマスタのデータが削除されています。";
                return -1;
            }
            txtJyuNo.Text = m_UriNew.JYU_NO;
            txtTokskCd.Text = m_UriNew.TOKSK_CD;
            txtTokskNm1.Text = m_UriNew.TOKSK_NM1;
            txtTokskNm2.Text = m_UriNew.TOKSK_NM2;
            SetSelectedIndex_CboTaxProcFl(m_UriNew.TAX_PROC_FL);
            // The slip's own dates become the tax and cost base dates, and the default slip date
            // is left as it was.
            ResetKjnDate(m_UriNew.DEN_YMD, m_UriNew.HAIT_YMD, false, false);

            // The tax and discount lines come out of the detail list after the header fields are
            // shown.
            if (PullOutTaxInfoFromBdList(ref PO_ErrMsg) != 0)
            {
                return -1;
            }
            if (PullOutNebikiInfoFromBdList(ref PO_ErrMsg) != 0)
            {
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// 得意先（と請求先、締日の条件、単価の取得条件）を読む。0、15（ない、または使用区分が OFF）、-255。
        /// PI_SeqskCd が空なら得意先の請求先。
        /// </summary>
        private int GetTokskStruct(string PI_TokskCd, string PI_SeqskCd, MstDef.defFindSiyoKbn PI_FindSiyoKbn)
        {
            string strMsg = "";
            try
            {
                // All three structs are reset before the query, so a 15 or -255 return leaves them
                // empty, not holding the previous customer.
                m_Toksk.Initialize();
                m_Seqsk.Initialize();
                m_SimeYmdChkArgs.Initialize();

                string sql = "SELECT TK.*, ISNULL(TI.TIKU_NM, '') AS TIKU_NM FROM M32_TOKSK AS TK " +
                             "LEFT JOIN M27_TIKU AS TI ON TI.TIKU_CD = TK.TIKU_CD AND TI.KAISYA_CD = TK.KAISYA_CD " +
                             "WHERE TK.TOKSK_CD = @TOKSK_CD AND TK.KAISYA_CD = @KAISYA_CD";
                List<SqlParameter> prms = new List<SqlParameter> { new SqlParameter("@TOKSK_CD", (PI_TokskCd ?? "").Trim()), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd) };
                // All adds no usage filter. SiyoOff selects switched-off customers, and any other
                // value selects active ones.
                if (PI_FindSiyoKbn != MstDef.defFindSiyoKbn.All)
                {
                    sql += " AND TK.SIYO_KBN = @SIYO_KBN";
                    prms.Add(new SqlParameter("@SIYO_KBN", PI_FindSiyoKbn == MstDef.defFindSiyoKbn.SiyoOff ? (int)FKDef.genmSiyoKbn.SiyoOff : (int)FKDef.genmSiyoKbn.SiyoOn));
                }
                DataTable tbl;
                if (ReadTable(sql, out tbl, ref strMsg, prms.ToArray()) != 0)
                {
                    return -255;
                }
                if (tbl.Rows.Count == 0)
                {
                    // 15 shows no message box; callers write their own text.
                    return 15;
                }
                DataRow r = tbl.Rows[0];
                m_Toksk.CD = Convert.ToString(r["TOKSK_CD"]).Trim();
                m_Toksk.NM1 = Convert.ToString(r["TOKSK_NM1"]).Trim();
                m_Toksk.NM2 = Convert.ToString(r["TOKSK_NM2"]).Trim();
                m_Toksk.CNTER = Convert.ToInt32(r["CNTER"]);
                m_Toksk.EIG_TNT_CD = Convert.ToString(r["EIG_TNT_CD"]).Trim();
                m_Toksk.GOTANTOU = Convert.ToString(r["GOTANTOU"]).Trim();
                m_Toksk.KNG_HSU_FL = (FKDef.genmKngHsuFl)Convert.ToInt32(r["KNG_HSU_FL"]);
                m_Toksk.SIME_TYPE = (FKDef.genmSimeType)Convert.ToInt32(r["SIME_TYPE"]);
                m_Toksk.TAX_HSU_FL = (FKDef.genmTaxHsuFl)Convert.ToInt32(r["TAX_HSU_FL"]);
                m_Toksk.TAX_PROC_FL = (FKDef.genmTaxProcFl)Convert.ToInt32(r["TAX_PROC_FL"]);
                m_Toksk.TIKU_CD = Convert.ToString(r["TIKU_CD"]).Trim();
                m_Toksk.TIKU_NM = Convert.ToString(r["TIKU_NM"]).Trim();
                m_Toksk.SEQSK_CD = Convert.ToString(r["SEQSK_CD"]).Trim();
                // Bill-to order: the argument if not blank, then the customer's bill-to code, then
                // the customer itself. With both blank, m_Seqsk.CD equals m_Toksk.CD.
                m_Seqsk.CD = (PI_SeqskCd ?? "").Trim() != "" ? PI_SeqskCd.Trim() : (m_Toksk.SEQSK_CD != "" ? m_Toksk.SEQSK_CD : m_Toksk.CD);

                // 締日：月締めの締日 1～3（日、99 は月末）と決算日
                m_SimeYmdChkArgs.SIME_TYPE = m_Toksk.SIME_TYPE;
                // Closing days are padded to two digits, so "5" becomes "05" and "99" stays "99".
                m_SimeYmdChkArgs.SIME_YMD[1] = Convert.ToString(r["SIME_YMD1"]).PadLeft(2, '0');
                m_SimeYmdChkArgs.SIME_YMD[2] = Convert.ToString(r["SIME_YMD2"]).PadLeft(2, '0');
                m_SimeYmdChkArgs.SIME_YMD[3] = Convert.ToString(r["SIME_YMD3"]).PadLeft(2, '0');
                m_SimeYmdChkArgs.KAISYU_CD[1] = Convert.ToString(r["KAISYU_CD1"]).Trim();
                m_SimeYmdChkArgs.KAISYU_CD[2] = Convert.ToString(r["KAISYU_CD2"]).Trim();
                m_SimeYmdChkArgs.KAISYU_CD[3] = Convert.ToString(r["KAISYU_CD3"]).Trim();
                // Slot 0 of KAISYU_CD holds the per-slip collection code; slots 1–3 pair with the
                // three closing days.
                m_SimeYmdChkArgs.KAISYU_CD[0] = Convert.ToString(r["KAISYU_CD_TUDO"]).Trim();
                m_SimeYmdChkArgs.KET_MD[0] = Convert.ToString(r["HONKET_MD"]).Trim();
                m_SimeYmdChkArgs.KET_MD[1] = Convert.ToString(r["CHUKET_MD"]).Trim();
                m_SimeYmdChkArgs.KET_KAISYU_CD[0] = Convert.ToString(r["HONKET_KAISYU_CD"]).Trim();
                m_SimeYmdChkArgs.KET_KAISYU_CD[1] = Convert.ToString(r["CHUKET_KAISYU_CD"]).Trim();

                // 売上単価の取得条件（FK08）
                m_FK08UriTnkArg.Initialize();
                m_FK08UriTnkArg.TOKSK_CD = m_Toksk.CD;
                m_FK08UriTnkArg.TKA_SYURUI = (FKDef.genmTokskTkaSyurui)Convert.ToInt32(r["TKA_SYURUI"]);
                m_FK08UriTnkArg.TKA_KAKE_RATE = Convert.ToInt32(r["TKA_KAKE_RATE"]);
                // Unit prices are tax-inclusive (Komi) only for per-slip inside tax; every other
                // tax processing uses tax-exclusive (Nuki).
                m_FK08UriTnkArg.ZeiType = m_Toksk.TAX_PROC_FL == FKDef.genmTaxProcFl.DenUti ? FK08.FK08ZeiType.Komi : FK08.FK08ZeiType.Nuki;
                m_FK08UriTnkArg.TAX_HSU_FL = m_Toksk.TAX_HSU_FL;
                m_FK08UriTnkArg.KNG_HSU_FL = m_Toksk.KNG_HSU_FL;
                m_FK08UriTnkArg.TOKHIN_TANKA_KBN = FK01.gunyTOKHIN_TANKA_KBN;
                return 0;
            }
            catch (Exception ex)
            {
                StackFrame sf = new StackTrace().GetFrame(0);
                strMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                return -255;
            }
            finally
            {
                // Any error text, whether from ReadTable or an exception, is shown here. A
                // not-found return has none, so it stays silent.
                if (strMsg != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>
        /// 得意先の納入先のうち使用頻度（HINDO）の最も高いもの。0（なければ PO_Nounyu.NOUNYU_CD は空）、-255。
        /// </summary>
        private int GetNounyusaki_HindoMax(string PI_TokskCd, ref FK02.gtypNounyu_Rec PO_Nounyu, ref string PO_ErrMsg)
        {
            // The record starts with an empty code, so callers tell "no delivery place" from
            // NOUNYU_CD == "".
            PO_Nounyu = new FK02.gtypNounyu_Rec { NOUNYU_CD = "" };
            DataTable tbl;
            // Ties on HINDO go to the lowest NOUNYU_CD, so the result is the same on every run.
            if (ReadTable("SELECT TOP 1 * FROM M33_NOUNYUSAKI WHERE TOKSK_CD = @TOKSK_CD AND SIYO_KBN = @SIYO_KBN AND KAISYA_CD = @KAISYA_CD ORDER BY HINDO DESC, NOUNYU_CD",
                          out tbl, ref PO_ErrMsg, new SqlParameter("@TOKSK_CD", PI_TokskCd ?? ""), new SqlParameter("@SIYO_KBN", (int)FKDef.genmSiyoKbn.SiyoOn),
                          new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) != 0)
            {
                return -255;
            }
            if (tbl.Rows.Count > 0)
            {
                DataRow r = tbl.Rows[0];
                PO_Nounyu.NOUNYU_CD = Convert.ToString(r["NOUNYU_CD"]).Trim();
                PO_Nounyu.NOUNYU_NM1 = Convert.ToString(r["NOUNYU_NM1"]).Trim();
                PO_Nounyu.NOUNYU_NM2 = Convert.ToString(r["NOUNYU_NM2"]).Trim();
                PO_Nounyu.POST_NO = Convert.ToString(r["POST_NO"]).Trim();
                PO_Nounyu.ADR1 = Convert.ToString(r["ADR1"]).Trim();
                PO_Nounyu.ADR2 = Convert.ToString(r["ADR2"]).Trim();
                PO_Nounyu.TELNO = Convert.ToString(r["TELNO"]).Trim();
                PO_Nounyu.FAXNO = Convert.ToString(r["FAXNO"]).Trim();
            }
            return 0;
        }

        /// <summary>
        /// 基準日：伝票日付の初期値（PI_SetDefault のとき）、原価の基準日（運用設定 ZAIKO_KJN が出庫日なら出庫日）、
        /// 税率の基準日（売上日）。PI_ReCalcZei なら明細の税率を基準日で取り直す。
        /// </summary>
        private void ResetKjnDate(string PI_DenYmd, string PI_HaitYmd, bool PI_SetDefault, bool PI_ReCalcZei)
        {
            if (PI_SetDefault)
            {
                m_KjnDate.DefaultDenYmd = PI_DenYmd;
            }
            m_KjnDate.TaxKjnYmd = PI_DenYmd;
            // The ship date is used only when the setting chooses it and the ship date is not
            // blank; otherwise the cost base is the slip date.
            m_KjnDate.GenkaKjnYmd = FK01.gunyZAIKO_KJN == FKDef.genmZaikoKjn.HaitYmd && (PI_HaitYmd ?? "").Trim() != "" ? PI_HaitYmd : PI_DenYmd;
            if (PI_ReCalcZei)
            {
                // Each detail record spans DanSuu grid rows, so only the first row of each record
                // is recalculated before the totals are refreshed once.
                for (int row = 0; row < spd1_Main.RowCount; row += m_SpdInfo.DanSuu)
                {
                    SpdInput_On_Kazei(row, false);
                }
                RefreshTotal(-1);
            }
        }

        /// <summary>入力の作業変数を新しい伝票用にする（変更前の伝票 m_UriOld はそのまま）</summary>
        private void HensuuClear_On_DataInput()
        {
            m_UriNew.Initialize();
            m_TaxLineOldData.Clear();
            m_NebikiLineOldData.Clear();
            m_ZeiritTotal.Clear();
            m_MeisaiInput_Hin.Initialize();
            m_MeisaiInput_Souko.Initialize();
            m_MeisaiInput_LotNo.Initialize();
            // The order-line struct is reset with new because it has no Initialize.
            m_MeisaiInput_JLineNo = new typMeiJLineNoInput();
            m_bCopyAddExMode = false;
            // All permissions start on. Whatever changes them later must do so before
            // SubChangeMode, which reads EditValue to enable the header and total panels.
            m_GamenKyoka.EditValue = true;
            m_GamenKyoka.RowAdd = true;
            m_GamenKyoka.RowIns = true;
            m_GamenKyoka.RowDel = true;
            m_GamenKyoka.RowMov = true;
        }

        /// <summary>締日の表示：週締めは曜日も出す</summary>
        private void SetHdDateDisplayFormat(FKDef.genmSimeType PI_SimeType)
        {
            txtSimeYmd.DisplayFields.Clear();
            txtSimeYmd.DisplayFields.AddRange(PI_SimeType == FKDef.genmSimeType.Syu ? "yyyy/MM/dd(ddd)" : "yyyy/MM/dd");
        }

        /// <summary>
        /// 画面モードの切り替え：伝票指定（_1）では伝票指定の欄だけ、伝票の入力（_2）では基本情報と明細を使えるようにし、
        /// ファンクションキーを切り替える。伝票指定に戻るときは表示していた伝票を消す。
        /// </summary>
        private void SubChangeMode(MyMode PI_Mode)
        {
            HideEditor(false);
            m_Mode = PI_Mode;
            bool isKey = PI_Mode == MyMode.Add_1 || PI_Mode == MyMode.Edit_1 || PI_Mode == MyMode.Delete_1;
            bool isInput = PI_Mode == MyMode.Add_2 || PI_Mode == MyMode.Edit_2 || PI_Mode == MyMode.Delete_2;

            pnlKey.Enabled = isKey;
            // The slip No field is open in edit or delete selection, and for a new slip only when
            // the numbering method needs it typed.
            txtDenNo.Enabled = PI_Mode == MyMode.Edit_1 || PI_Mode == MyMode.Delete_1 || (PI_Mode == MyMode.Add_1 && m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku);
            txtJyuNo.Enabled = PI_Mode == MyMode.Add_1 && FK01.gkinoURI_USE_JYUNO;
            txtJyuNo.TabStop = FK01.gkinoURI_USE_JYUNO;
            txtTokskCd.Enabled = PI_Mode == MyMode.Add_1;
            txtTokskNm1.Enabled = PI_Mode == MyMode.Add_1;
            txtTokskNm2.Enabled = PI_Mode == MyMode.Add_1;
            cboTaxProcFl.Enabled = PI_Mode == MyMode.Add_1;

            // Going back to selection, or into InitErr, clears the shown slip. Entering an input
            // mode keeps what the check step just displayed.
            if (isKey || PI_Mode == MyMode.InitErr)
            {
                ClearHdAndBd();
            }

            // A delete shows the header and totals but keeps them read-only; the detail panel
            // stays enabled in every input mode.
            pnlHd.Enabled = isInput && PI_Mode != MyMode.Delete_2 && m_GamenKyoka.EditValue;
            pnlBd.Enabled = isInput;
            pnlTotal.Enabled = isInput && PI_Mode != MyMode.Delete_2 && m_GamenKyoka.EditValue;

            // Update (F5) always starts off and is turned on only by ChangeKosinBtnStateToCanUse
            // after a change.
            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse);
            SyoriBtnChg(SyoriBtnIdxCom.F7, PI_Mode == MyMode.Add_1 ? SyoriBtnState.InUse : SyoriBtnState.CanUse);
            SyoriBtnChg(SyoriBtnIdxCom.F8, PI_Mode == MyMode.Edit_1 ? SyoriBtnState.InUse : SyoriBtnState.CanUse);
            SyoriBtnChg(SyoriBtnIdxCom.F9, PI_Mode == MyMode.Delete_1 ? SyoriBtnState.InUse : SyoriBtnState.CanUse);
            // F10 is usable only after an edit or delete slip is read, matching the guard in
            // SubF10Syori.
            SyoriBtnChg(SyoriBtnIdxCom.F10, PI_Mode == MyMode.Edit_2 || PI_Mode == MyMode.Delete_2 ? SyoriBtnState.CanUse : SyoriBtnState.OutOfUse);
            if (PI_Mode == MyMode.InitErr)
            {
                foreach (SyoriBtnIdxCom idx in new[] { SyoriBtnIdxCom.F5, SyoriBtnIdxCom.F7, SyoriBtnIdxCom.F8, SyoriBtnIdxCom.F9, SyoriBtnIdxCom.F10 })
                {
                    SyoriBtnChg(idx, SyoriBtnState.OutOfUse);
                }
            }
        }

        /// <summary>基本情報・明細・合計の表示を消す</summary>
        private void ClearHdAndBd()
        {
            foreach (Control c in pnlHd.Controls)
            {
                // Unnamed labels are kept, so fixed captions survive while named value labels are
                // cleared.
                if (c is TextBox || (c is Label && c.Name != ""))
                {
                    c.Text = "";
                }
            }
            txtDenYmd.Value = null;
            txtSimeYmd.Value = null;
            txtHaitYmd.Value = null;
            chkKeijoFl.Checked = false;
            radGenkakeFl_Kake.Checked = false;
            radGenkakeFl_Cash.Checked = false;
            radGenkakeFl_Mae.Checked = false;
            btnMemo.Text = "メモ 無";
            btnMemo.BackColor = CtlDef.btnColorMemoOff;
            // Setting RowCount to 0 removes every detail row.
            spd1_Main.RowCount = 0;
            txtNebiki.Value = 0;
            txtZeiSum.Value = 0;
            lblGokeiKin.Text = "";
            lblSetumei.Text = "";
        }

        /// <summary>明細を変えたので更新（F5）を押せるようにする</summary>
        private void ChangeKosinBtnStateToCanUse()
        {
            // In delete mode F5 is never turned on here, because nothing in the slip is meant to
            // change.
            if (m_Mode == MyMode.Add_2 || m_Mode == MyMode.Edit_2)
            {
                SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse);
            }
        }

        /// <summary>金額のラベル：3 桁区切り、負の数は赤</summary>
        private void SetNumericLabelText(Label PI_Label, decimal PI_Value)
        {
            // The format shows no decimals, and negative amounts turn red; for example -1234 shows
            // as "-1,234" in red.
            PI_Label.Text = PI_Value.ToString("#,##0");
            PI_Label.ForeColor = PI_Value < 0 ? System.Drawing.Color.Red : System.Drawing.Color.Black;
        }

        #endregion
    }
}

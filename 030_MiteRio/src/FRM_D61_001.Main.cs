/*
 * Runs the product transfer entry form, where one destination product is built from several source
 * detail rows. The constructor checks the user's permission, builds the spread styles and column
 * layout, and hides unused columns; Load wires the events and enters the new-slip key step. Every
 * mode has a key step (_1), where only the slip-selection fields can be used, and an input step
 * (_2) for the header and the spread. Pressing Enter in those fields runs ErrCheck_Add_1 or
 * ErrCheck_Edit_1, which fill the shared m_PrdNew, m_PrdOld, m_Kanseihin and m_JyuMei.
 * SubChangeMode enables panels and function keys for the mode. SetSpdFromList draws the details
 * under the m_GamenKyoka permissions, and RefreshTotal sums their amounts.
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

namespace MiteRio
{
    /// <summary>商品振替入力の定義</summary>
    internal static class Def
    {
        /// <summary>明細（振替元）の表示項目の番号</summary>
        internal enum enmSpdKariKnjCol
        {
            /// <summary>
            /// Each value is cast to int and used as an index into m_SpdInfo.Fld, so reordering the
            /// members changes which field each one addresses.
            /// </summary>
            KESHI,
            DEN_KBN,
            SHOHIN_CD,
            SHOHIN_RM,
            SHOHIN_KIKAKU,
            SOUKO_CD,
            SOUKO_RM,
            LOT_NO,
            LOT_RENBAN,
            SELL_BY_YMD,
            HS_SUR,
            SUR,
            SUR_TANI,
            HS_JUR,
            JUR,
            TANKA,
            KIN,
            TEKIYOU1,
            TEKIYOU2,
            CHECK_MK
        }
    }

    /// <summary>
    /// 商品振替入力：定数と型、フォームの開始、ファンクションキー、伝票指定のチェックと読み込み、画面モード、明細の表示。
    /// </summary>
    public partial class FRM_D61_001
    {
        #region "定数・型"

        private const string C_GAMEN_NAME = "商品振替入力";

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

        /// <summary>基準日：伝票日付の初期値</summary>
        private struct typKjnDate
        {
            /// <summary>
            /// Holds today's date as yyyyMMdd, set in the constructor.
            /// </summary>
            public string DefaultDenYmd;
        }

        /// <summary>処理対象の伝票：振替先商品の金額端数処理</summary>
        private struct typTarget
        {
            /// <summary>
            /// Stays Down after Initialize in the new-slip check; the edit check copies it from the
            /// destination product.
            /// </summary>
            public FKDef.genmKngHsuFl KNG_HSU_FL;

            public void Initialize()
            {
                // Down is the default for each check, because both ErrCheck methods call
                // Initialize before doing anything else.
                KNG_HSU_FL = FKDef.genmKngHsuFl.Down;
            }
        }

        /// <summary>振替先商品（商品マスタ）</summary>
        private struct typKanseihin
        {
            public string HIN_CD;
            public string HIN_NM;
            public FKDef.genmLotFl LOT_FL;
            public FKDef.genmKngHsuFl KNG_HSU_FL;
            public string SOUKO_CD;
            public string M50_SOUKO_RM;
            public string JUR_TANI_NM;
            public string TANI_NM;
        }

        /// <summary>振替の元になった受注明細（受注伝票ヘッダの項目は Hd_）</summary>
        private struct typJyuMei
        {
            /// <summary>
            /// After Initialize these are 0 or empty, which is what a new slip stores when no order
            /// number is entered.
            /// </summary>
            public int Hd_JDATA_NO;
            public string Hd_JYU_NO;
            public int JMEI_SEQ;
            public int LINE_NO;
            public string NOUKI_YMD;
            public decimal SUR;
            public decimal TANKA;
            public decimal KIN;

            public void Initialize()
            {
                Hd_JDATA_NO = 0; Hd_JYU_NO = ""; JMEI_SEQ = 0; LINE_NO = 0; NOUKI_YMD = ""; SUR = 0m; TANKA = 0m; KIN = 0m;
            }
        }

        private struct typKengen
        {
            public bool Edit;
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

        #endregion

        #region "変数"

        /// <summary>
        /// Starts as Init, which is neither a key nor an input mode, until Load calls SubModeAdd_1.
        /// </summary>
        private MyMode m_Mode = MyMode.Init;
        private SpdComm2.gtypSpdInfo m_SpdInfo;
        private FK01.typSaiban m_Saiban;
        private typKjnDate m_KjnDate;
        private typTarget m_Target;
        private FK02.gtypTanto_Rec m_Tanto;
        private typKanseihin m_Kanseihin;
        private typJyuMei m_JyuMei;
        private typKengen m_Kengen;
        private typGamenKyoka m_GamenKyoka;

        private CLS_D61_Prd m_clsPrd;
        private CLS_D61_Prd.gtypPrdHd m_PrdNew;
        private CLS_D61_Prd.gtypPrdHd m_PrdOld;

        /// <summary>明細の伝区（部品・出荷・備忘録）と、新しい行の伝区</summary>
        private List<FK07.gtypDenkuLst> m_Denku = new List<FK07.gtypDenkuLst>();
        /// <summary>
        /// -1 leaves the new blank row's slip type empty; any other value indexes m_Denku for the
        /// type prefilled into that row.
        /// </summary>
        private int m_nInitDenkuIdx = -1;
        /// <summary>在庫数量の表示書式（運用設定の棚卸数量区分による）</summary>
        private string m_sZaikoSurFormat = "";
        /// <summary>基本情報とメモの、縮小していないときの高さ</summary>
        private int m_nHdHeight;
        /// <summary>
        /// Set once in the constructor so SubChangeMode can undo ShrinkHeaderPanel.
        /// </summary>
        private int m_nMemoHeight;

        #endregion

        #region "フォーム"

        public FRM_D61_001()
        {
            // The controls must exist before the settings below touch them.
            InitializeComponent();

            // Any non-empty value left here when the try block ends is shown in the finally block,
            // including after an early return.
            string strErrMsg = "";
            try
            {
                m_clsPrd = new CLS_D61_Prd(FK01.gcnnMain);

                int kengen = 0;
                // A non-zero result returns with whatever message the call wrote to strErrMsg.
                if (FK01.FK01_GetKengen(FK01.gstrPgID, FK01.gstrInpMan, ref kengen, ref strErrMsg) != 0)
                {
                    return;
                }
                if (!FK01.FK01_Kengen_CanUse(kengen))
                {
                    strErrMsg = "この画面を使用する権限がありません。";
                    return;
                }
                // Read-only users can still open the form; this flag records whether they may
                // edit.
                m_Kengen.Edit = FK01.FK01_Kengen_CanEdit(kengen);

                m_KjnDate.DefaultDenYmd = DateTime.Today.ToString("yyyyMMdd");
                SetNrmCtlProperty();
                // Each setup step stops the constructor on a non-zero result, leaving the message
                // for the finally block.
                if (SpdMakeNamedStyle(ref strErrMsg) != 0) return;
                if (SetSpdInfo(ref strErrMsg) != 0) return;
                spd1_Main.RowCount = 0;
                spd1_Main.ColumnCount = m_SpdInfo.ColCnt_All;
                if (DispSetting_By_DenpyoKinou(ref strErrMsg) != 0) return;
                // 見えない項目・設定で使わない項目（倉庫）だけの列は隠す
                for (int c = 0; c < m_SpdInfo.ColCnt_All; c++)
                {
                    // A column stays visible only if at least one displayed and valid field spans
                    // it, from Retu up to Retu + ColSpan - 1. For example, a field with Retu 4 and
                    // ColSpan 2 keeps columns 4 and 5.
                    spd1_Main.Columns[c].Visible = Array.Exists(m_SpdInfo.Fld, f => f.IsDisp && f.IsYuko && c >= f.Retu && c < f.Retu + f.ColSpan);
                }
                if (SetShortcutsAll(ref strErrMsg) != 0) return;

                // Taken after InitializeComponent, so these are the designer sizes before any
                // shrinking.
                m_nHdHeight = grpHd.Height;
                m_nMemoHeight = txtMemo.Height;
                m_Target.Initialize();
                m_JyuMei.Initialize();
                m_PrdNew.Initialize();
                m_PrdOld.Initialize();
                // Load is attached only when every step succeeded; after an early return the form
                // is never wired or put into a mode.
                this.Load += FRM_D61_001_Load;
            }
            catch (Exception ex)
            {
                StackFrame sf = new StackTrace().GetFrame(0);
                // Frame 0 is this constructor, so the message shows the exception text, then the
                // type and the method name.
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    // Abort tells the caller that the form could not be set up.
                    this.DialogResult = DialogResult.Abort;
                }
            }
        }

        /// <summary>開いたとき：イベントを結び付け、新規の伝票指定にする</summary>
        private void FRM_D61_001_Load(object sender, EventArgs e)
        {
            string msg = "";
            // A negative result only shows the message; loading continues.
            if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, this.Handle, ref msg) < 0) MessageBox.Show(msg, C_GAMEN_NAME);
            foreach (Control c in pnlKey.Controls)
            {
                // Only the key-step fields get the Enter-key handling.
                c.KeyDown += KeyCtl_KeyDown;
            }
            foreach (Control c in new Control[] { pnlKey, pnlHd })
            {
                foreach (Control ctl in c.Controls)
                {
                    // The explanation line is chosen by the control's name when it gets focus; the
                    // buttons do the same on mouse-over.
                    ctl.Enter += (s, ev) => ShowSetumei(((Control)s).Name);
                }
            }
            foreach (Button btn in new Button[] { btnF5, btnF6, btnF7, btnF8, btnF9, btnF10, btnF11, btnF12 })
            {
                btn.MouseEnter += (s, ev) => ShowSetumei(((Control)s).Name);
            }
            spd1.Enter += spd1_Enter;
            // Inside the spread, the explanation is chosen by the cell being entered instead of a
            // control name.
            spd1.EnterCell += (s, ev) => ShowSetumei("", ev.Row, ev.Column);
            SubModeAdd_1();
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

        /// <summary>
        /// 伝票指定の欄で Enter：新規は振替先商品コードで、修正・削除は伝票Noで伝票の入力に移る。ほかは次の欄へ。
        /// </summary>
        private void KeyCtl_KeyDown(object sender, KeyEventArgs e)
        {
            // Any key other than a plain Enter, or an Enter while a drop-down is open, is left to
            // the control, so Enter can still pick a list item.
            if (e.KeyCode != Keys.Return || e.Modifiers != Keys.None || CtlDef.GetCustomControlIsDroppedDown(sender))
            {
                return;
            }
            // Keeps the default Enter handling from also running.
            e.Handled = true;
            e.SuppressKeyPress = true;
            // In edit or delete mode the slip number field starts the input step; in new mode the
            // destination product field does. Every other case only moves focus to the next field.
            if ((m_Mode == MyMode.Edit_1 || m_Mode == MyMode.Delete_1) && sender == txtDenNo)
            {
                SubModeEdit_2(m_Mode == MyMode.Edit_1 ? MyMode.Edit_2 : MyMode.Delete_2);
            }
            else if (m_Mode == MyMode.Add_1 && sender == txtKanseihinCd)
            {
                SubModeAdd_2();
            }
            else
            {
                Com09.SetFocusToNextControl(this, (Control)sender, true, true, true);
            }
        }

        /// <summary>入力の作業変数を新しい伝票用にする（明細の入力はすべて許す）</summary>
        private void HensuuClear_On_DataInput()
        {
            // Each new input step starts with every detail operation allowed; later steps may
            // narrow m_GamenKyoka.
            m_PrdNew.Initialize();
            m_JyuMei.Initialize();
            m_Kanseihin = new typKanseihin();
            m_GamenKyoka.EditValue = true;
            m_GamenKyoka.RowAdd = true;
            m_GamenKyoka.RowIns = true;
            m_GamenKyoka.RowDel = true;
            m_GamenKyoka.RowMov = true;
        }

        /// <summary>
        /// 振替先商品 PI_HinCd を商品マスタから読む（PI_Siyo が SiyoOn なら使用中のものだけ）。0、15（ない）、-255。
        /// </summary>
        private int GetKanseihin(string PI_HinCd, FK02.FK02Siyokbn PI_Siyo)
        {
            // A non-zero result (15 when not found) is returned as it is, and m_Kanseihin is left
            // unchanged.
            int ret = FK02.FK02_Search_Hin(PI_HinCd, false, PI_Siyo);
            if (ret != 0)
            {
                return ret;
            }
            // FK02.gusrFK02_Hin holds the row read by the search call, so it is read only after
            // that call succeeds.
            FK02.gtypHin_Rec hin = FK02.gusrFK02_Hin;
            m_Kanseihin.HIN_CD = hin.HIN_CD;
            m_Kanseihin.HIN_NM = hin.HIN_NM;
            m_Kanseihin.LOT_FL = (FKDef.genmLotFl)hin.LOT_FL;
            m_Kanseihin.KNG_HSU_FL = (FKDef.genmKngHsuFl)hin.KNG_HSU_FL;
            m_Kanseihin.SOUKO_CD = hin.SOUKO_CD;
            m_Kanseihin.M50_SOUKO_RM = hin.M50_SOUKO_RM;
            m_Kanseihin.JUR_TANI_NM = hin.JUR_TANI_NM;
            m_Kanseihin.TANI_NM = hin.TANI_NM;
            return 0;
        }

        /// <summary>
        /// 新規の伝票指定のチェック：伝票No（手入力採番のとき）、振替先商品、受注No（あれば、その受注伝票の振替先商品の明細）。
        /// 新しい伝票（m_PrdNew、明細なし）を作る。0、またはエラー（PO_ErrMsg、PO_Focus に欄）。
        /// </summary>
        private int ErrCheck_Add_1(ref Control PO_Focus, ref string PO_ErrMsg)
        {
            // Each error path sets a message, returns -1 and, where a field is at fault, points
            // PO_Focus at it.
            PO_ErrMsg = "";
            m_Target.Initialize();

            // The slip number is only checked when it is entered by hand; otherwise m_Saiban
            // supplies it.
            if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku && !Information.IsNumeric(txtDenNo.Text.Trim()))
            {
                PO_ErrMsg = "伝票Noを入力して下さい。";
                PO_Focus = txtDenNo;
                return -1;
            }
            if (txtKanseihinCd.Text.Trim() == "")
            {
                PO_ErrMsg = "振替先商品コードを入力して下さい。";
                PO_Focus = txtKanseihinCd;
                return -1;
            }
            // SiyoOn means a new slip can only use products that are in use; ErrCheck_Edit_1 uses
            // SiyoAll instead.
            int ret = GetKanseihin(txtKanseihinCd.Text.Trim(), FK02.FK02Siyokbn.SiyoOn);
            if (ret != 0)
            {
                // 15 means the product is missing or not in use; any other code is a read failure.
                PO_ErrMsg = ret == 15 ? "振替先商品コードが商品マスタにないか、使用区分がOFFです。" : "商品マスタの読み込みに失敗しました。";
                PO_Focus = txtKanseihinCd;
                return -1;
            }
            lblKanseihinNm.Text = m_Kanseihin.HIN_NM;

            if (txtJyuNo.Text.Trim() != "")
            {
                // 受注伝票と、その振替先商品の明細（行Noの最も小さいもの）
                DataSet ds = new DataSet();
                if (FK01.gcnnMain.ExecuteAdapter(
                        "SELECT JH.JDATA_NO, JH.JYU_NO, JB.JMEI_SEQ, JB.LINE_NO, JB.NOUKI_YMD, JB.SUR, JB.TANKA, JB.KIN FROM D06_JYU_HD AS JH " +
                        "LEFT JOIN D07_JYU_BD AS JB ON JB.JDATA_NO = JH.JDATA_NO AND JB.HIN_CD = @HIN_CD AND JB.KAISYA_CD = JH.KAISYA_CD " +
                        "WHERE JH.JYU_NO = @JYU_NO AND JH.KAISYA_CD = @KAISYA_CD ORDER BY JB.LINE_NO, JB.JMEI_SEQ", ref ds, "",
                        new SqlParameter("@HIN_CD", m_Kanseihin.HIN_CD), new SqlParameter("@JYU_NO", txtJyuNo.Text.Trim()),
                        new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) < 0)
                {
                    // PO_Focus is not set on a database failure, because no field is at fault.
                    PO_ErrMsg = "受注データの読み込みに失敗しました。" + "\r\n" + FK01.gcnnMain.ErrMsg;
                    return -1;
                }
                DataRow jyu = ds.Tables[0].Rows.Count > 0 ? ds.Tables[0].Rows[0] : null;
                // No row means the order number does not exist; a row with a null JMEI_SEQ means
                // the header exists but no detail holds the product.
                if (jyu == null || jyu["JMEI_SEQ"] is DBNull)
                {
                    PO_ErrMsg = jyu == null ? "指定された受注Noの受注伝票がありません。" : "受注伝票に振替先商品の明細がありません。";
                    PO_Focus = txtJyuNo;
                    return -1;
                }
                m_JyuMei.Hd_JDATA_NO = Convert.ToInt32(jyu["JDATA_NO"]);
                m_JyuMei.Hd_JYU_NO = Convert.ToString(jyu["JYU_NO"]).Trim();
                m_JyuMei.JMEI_SEQ = Convert.ToInt32(jyu["JMEI_SEQ"]);
                m_JyuMei.LINE_NO = Convert.ToInt32(jyu["LINE_NO"]);
                m_JyuMei.NOUKI_YMD = Convert.ToString(jyu["NOUKI_YMD"]).Trim();
                m_JyuMei.SUR = Convert.ToDecimal(jyu["SUR"]);
                m_JyuMei.TANKA = Convert.ToDecimal(jyu["TANKA"]);
                m_JyuMei.KIN = Convert.ToDecimal(jyu["KIN"]);
            }

            m_PrdNew.KAISYA_CD = FK01.gstrKaiCd;
            // A hand-entered number is converted from the text box; otherwise the number from
            // m_Saiban is used.
            m_PrdNew.DEN_NO = m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku ? Convert.ToInt32(txtDenNo.Text.Trim()) : m_Saiban.DEN_NO;
            m_PrdNew.KANSEIHIN_CD = m_Kanseihin.HIN_CD;
            // With no order number entered, these come from m_JyuMei as it stands, which is 0 and
            // empty after Initialize.
            m_PrdNew.JDATA_NO = m_JyuMei.Hd_JDATA_NO;
            m_PrdNew.JMEI_SEQ = m_JyuMei.JMEI_SEQ;
            m_PrdNew.JYU_NO = m_JyuMei.Hd_JYU_NO;
            return 0;
        }

        /// <summary>
        /// 修正・削除の伝票指定のチェック：伝票Noの振替伝票を読み（m_PrdNew、変更前の m_PrdOld）、振替先商品と受注明細を読む。
        /// PI_HdOnly ならヘッダだけにする。0、またはエラー（PO_ErrMsg）。
        /// </summary>
        private int ErrCheck_Edit_1(ref Control PO_Focus, ref string PO_ErrMsg, bool PI_HdOnly)
        {
            PO_ErrMsg = "";
            // Every error in this step points back to the slip number.
            PO_Focus = txtDenNo;
            m_Target.Initialize();

            if (!Information.IsNumeric(txtDenNo.Text.Trim()))
            {
                PO_ErrMsg = "伝票Noを入力して下さい。";
                return -1;
            }
            // 15 means no such slip and gets its own message; any other non-zero result keeps the
            // message the call wrote.
            int ret = m_clsPrd.GetOneDenpyo(Convert.ToInt32(txtDenNo.Text.Trim()), ref m_PrdNew, ref PO_ErrMsg);
            if (ret == 15)
            {
                PO_ErrMsg = "指定された伝票Noの商品振替伝票がありません。";
            }
            if (ret != 0)
            {
                return -1;
            }
            // Cleared before the copy below, so m_PrdOld also holds no details when only the
            // header is wanted.
            if (PI_HdOnly)
            {
                m_PrdNew.Bd.Clear();
            }
            // m_PrdOld keeps the slip as it was read; it gets its own copy of the detail list
            // rather than the same list object.
            m_PrdOld = m_PrdNew;
            m_PrdOld.Bd = new List<CLS_D61_Prd.gtypPrdBd>(m_PrdNew.Bd);

            // SiyoAll also finds products no longer in use, so failing here means the product
            // master row is gone.
            if (GetKanseihin(m_PrdNew.KANSEIHIN_CD, FK02.FK02Siyokbn.SiyoAll) != 0)
            {
                PO_ErrMsg = "システムエラーです。" + "\r\n" + "伝票の振替先商品のマスタのデータが削除されています。";
                return -1;
            }
            m_Target.KNG_HSU_FL = m_Kanseihin.KNG_HSU_FL;
            // The order details come from what the slip saved, not from a fresh read of the order
            // tables.
            m_JyuMei.Hd_JDATA_NO = m_PrdNew.JDATA_NO;
            m_JyuMei.Hd_JYU_NO = m_PrdNew.JYU_NO;
            m_JyuMei.JMEI_SEQ = m_PrdNew.JMEI_SEQ;
            m_JyuMei.LINE_NO = m_PrdNew.JLINE_NO;
            m_JyuMei.NOUKI_YMD = m_PrdNew.JYU_NOUKI_YMD;
            m_JyuMei.SUR = m_PrdNew.JYU_SUR;
            m_JyuMei.TANKA = m_PrdNew.JYU_TANKA;
            m_JyuMei.KIN = m_PrdNew.JYU_KIN;

            txtJyuNo.Text = m_PrdNew.JYU_NO;
            txtKanseihinCd.Text = m_PrdNew.KANSEIHIN_CD;
            lblKanseihinNm.Text = m_Kanseihin.HIN_NM;
            return 0;
        }

        #endregion

        #region "画面モード"

        /// <summary>
        /// 画面モードの切り替え：伝票指定（_1）では伝票指定の欄だけ、伝票の入力（_2）では基本情報と明細を使えるようにし、
        /// ファンクションキーを切り替える。伝票指定に戻るときは表示していた伝票を消し、基本情報を元の大きさで出す。
        /// </summary>
        private void SubChangeMode(MyMode PI_Mode)
        {
            m_Mode = PI_Mode;
            // Init is in neither group, so in that mode both the header and the spread stay
            // disabled.
            bool isKey = PI_Mode == MyMode.Add_1 || PI_Mode == MyMode.Edit_1 || PI_Mode == MyMode.Delete_1;
            bool isInput = PI_Mode == MyMode.Add_2 || PI_Mode == MyMode.Edit_2 || PI_Mode == MyMode.Delete_2;

            pnlKey.Enabled = isKey;
            // The slip number can be typed in edit and delete mode, and in new mode only when
            // numbers are entered by hand.
            txtDenNo.Enabled = PI_Mode == MyMode.Edit_1 || PI_Mode == MyMode.Delete_1 || (PI_Mode == MyMode.Add_1 && m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku);
            txtJyuNo.Enabled = PI_Mode == MyMode.Add_1;
            txtKanseihinCd.Enabled = PI_Mode == MyMode.Add_1;

            if (isKey)
            {
                // Returning to a key step drops the shown slip and restores the heights from
                // before ShrinkHeaderPanel.
                ClearHd();
                spd1_Main.RowCount = 0;
                grpHd.Visible = true;
                grpHd.Height = m_nHdHeight;
                txtMemo.Height = m_nMemoHeight;
            }
            // The header can be edited only in Add_2 or Edit_2 and only while EditValue is
            // allowed; delete shows it read-only.
            pnlHd.Enabled = isInput && PI_Mode != MyMode.Delete_2 && m_GamenKyoka.EditValue;
            pnlBd.Enabled = isInput;

            // F5, F6 and F10 are out of use in every mode set here; the mode methods must turn
            // them on themselves.
            foreach (SyoriBtnIdxCom idx in new[] { SyoriBtnIdxCom.F5, SyoriBtnIdxCom.F6, SyoriBtnIdxCom.F10 })
            {
                SyoriBtnChg(idx, SyoriBtnState.OutOfUse);
            }
            // The button for the current mode shows as in use; the others stay available for
            // switching.
            SyoriBtnChg(SyoriBtnIdxCom.F7, PI_Mode == MyMode.Add_1 ? SyoriBtnState.InUse : SyoriBtnState.CanUse);
            SyoriBtnChg(SyoriBtnIdxCom.F8, PI_Mode == MyMode.Edit_1 ? SyoriBtnState.InUse : SyoriBtnState.CanUse);
            SyoriBtnChg(SyoriBtnIdxCom.F9, PI_Mode == MyMode.Delete_1 ? SyoriBtnState.InUse : SyoriBtnState.CanUse);
            SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse);
        }

        /// <summary>基本情報の入力欄と値のラベル（項目名以外）を空にする</summary>
        private void ClearHd()
        {
            foreach (Control c in pnlHd.Controls)
            {
                // Number and date editors are set to null; other editors and named value labels
                // are set to empty text.
                if (c is Ctl_GcColorNum num)
                {
                    num.Value = null;
                }
                else if (c is Ctl_GcColorDate ymd)
                {
                    ymd.Value = null;
                }
                else if (c is GrapeCity.Win.Editors.EditBase || (c is Label && c.Name != "" && !c.Name.EndsWith("_Title")))
                {
                    c.Text = "";
                }
            }
            // The warehouse field's Tag is cleared along with its text.
            txtSoukoRm.Tag = "";
            lblSetumei.Text = "";
        }

        /// <summary>基本情報を縮小する：メモを 1 行にし、基本情報をその下までの高さにする。0。</summary>
        private int ShrinkHeaderPanel(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            txtMemo.Height = 22;
            // The group's height minus the panel's height is the group's border; adding the memo's
            // bottom edge and 4 pixels sizes the group to end just below the memo. For example,
            // with a 20-pixel border and txtMemo.Bottom at 156, the group becomes 180 pixels tall.
            grpHd.Height = grpHd.Height - pnlHd.Height + txtMemo.Bottom + 4;
            return 0;
        }

        /// <summary>明細に入った（F11 からは明細をアクティブにする）：アクティブなセルの説明を出す</summary>
        private void spd1_Enter(object sender, EventArgs e)
        {
            // A null sender means a direct call rather than the Enter event, so focus is moved
            // into the spread first.
            if (sender == null && spd1.CanFocus && !spd1.Focused)
            {
                spd1.Focus();
            }
            ShowSetumei("", spd1_Main.ActiveRowIndex, spd1_Main.ActiveColumnIndex);
        }

        /// <summary>数値のラベル：3 桁区切り（小数は必要な桁だけ）、負の数は赤</summary>
        private void SetNumericLabelText(Label PI_Label, decimal PI_Value)
        {
            // For example, 1234.5 shows as "1,234.5" in black and -3 shows as "-3" in red; more
            // than four decimal places are rounded away.
            PI_Label.Text = PI_Value.ToString("#,##0.####");
            PI_Label.ForeColor = PI_Value < 0 ? Color.Red : Color.Black;
        }

        #endregion

        #region "明細"

        /// <summary>
        /// 伝票の明細（振替元）を一覧から表示する（入力できるときは最後に新しい行）。値を修正できない伝票は全部入力不可。
        /// 0、または -255（PO_ErrMsg）。
        /// </summary>
        private int SetSpdFromList(List<CLS_D61_Prd.gtypPrdBd> PI_Bd, ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            try
            {
                // The spread is rebuilt from scratch; each detail takes m_SpdInfo.DanSuu rows, and
                // every field sits at row + Dan, column Retu.
                spd1_Main.RowCount = 0;
                SheetView sht = spd1_Main;
                bool chg = false;
                foreach (CLS_D61_Prd.gtypPrdBd bd in PI_Bd)
                {
                    int row = sht.RowCount;
                    SpdComm2.AddNewRow(ref m_SpdInfo, ref sht, row, SpdComm2.cellBorderType.None, "");
                    Action<Def.enmSpdKariKnjCol, object> v = (f, val) => sht.Cells[row + m_SpdInfo.Fld[(int)f].Dan, m_SpdInfo.Fld[(int)f].Retu].Value = val;
                    v(Def.enmSpdKariKnjCol.DEN_KBN, bd.DENKU_RM);
                    v(Def.enmSpdKariKnjCol.SHOHIN_CD, bd.HIN_CD);
                    v(Def.enmSpdKariKnjCol.SHOHIN_RM, bd.HIN_NM1);
                    v(Def.enmSpdKariKnjCol.SHOHIN_KIKAKU, bd.KIKAKU);
                    v(Def.enmSpdKariKnjCol.SOUKO_CD, bd.SOUKO_CD);
                    v(Def.enmSpdKariKnjCol.SOUKO_RM, bd.SOUKO_RM);
                    v(Def.enmSpdKariKnjCol.LOT_NO, bd.LOT_NO);
                    v(Def.enmSpdKariKnjCol.LOT_RENBAN, bd.LOT_RENBAN);
                    SpdComm.SetCellValue_Date(ref sht, row + m_SpdInfo.Fld[(int)Def.enmSpdKariKnjCol.SELL_BY_YMD].Dan,
                                              m_SpdInfo.Fld[(int)Def.enmSpdKariKnjCol.SELL_BY_YMD].Retu, bd.SELL_BY_YMD, ref chg);
                    v(Def.enmSpdKariKnjCol.HS_SUR, bd.KOUSEI_SUR);
                    v(Def.enmSpdKariKnjCol.SUR, bd.SUR);
                    v(Def.enmSpdKariKnjCol.SUR_TANI, bd.TANI_NM);
                    // 構成重量は振替先 1 つあたりの重量
                    v(Def.enmSpdKariKnjCol.HS_JUR, m_PrdNew.SUR == 0m ? 0m : bd.JUR / m_PrdNew.SUR);
                    v(Def.enmSpdKariKnjCol.JUR, bd.JUR);
                    v(Def.enmSpdKariKnjCol.TANKA, bd.TANKA);
                    v(Def.enmSpdKariKnjCol.KIN, bd.KIN);
                    v(Def.enmSpdKariKnjCol.TEKIYOU1, bd.BIKOU);
                    v(Def.enmSpdKariKnjCol.TEKIYOU2, bd.BIKOU2);
                    // Any non-zero mark is shown as a checked box.
                    v(Def.enmSpdKariKnjCol.CHECK_MK, bd.CHECK_MK != 0);
                    // The hidden fields keep the detail sequence and the slip-type code for
                    // saving.
                    sht.Cells[row + m_SpdInfo.Fld[(int)fldId.hdnRow].Dan, m_SpdInfo.Fld[(int)fldId.hdnRow].Retu].Value = bd.MEI_SEQ;
                    sht.Cells[row + m_SpdInfo.Fld[(int)fldId.sinSyoKbn].Dan, m_SpdInfo.Fld[(int)fldId.sinSyoKbn].Retu].Value = bd.DENKU_CD;
                    // 入力した明細：値を修正できるときは伝区・商品・ロット・構成数量と重量・備考・マーク、行の削除
                    SpdComm.SetCellState(ref sht, row, 0, row + m_SpdInfo.DanSuu - 1, m_SpdInfo.ColCnt_All - 1, SpdComm.genmCellState.UnEditable_Skip);
                    foreach (Def.enmSpdKariKnjCol f in new[] { Def.enmSpdKariKnjCol.KESHI, Def.enmSpdKariKnjCol.DEN_KBN, Def.enmSpdKariKnjCol.SHOHIN_CD,
                                                               Def.enmSpdKariKnjCol.LOT_NO, Def.enmSpdKariKnjCol.HS_SUR, Def.enmSpdKariKnjCol.HS_JUR,
                                                               Def.enmSpdKariKnjCol.TEKIYOU1, Def.enmSpdKariKnjCol.TEKIYOU2, Def.enmSpdKariKnjCol.CHECK_MK })
                    {
                        if (m_GamenKyoka.EditValue && (f != Def.enmSpdKariKnjCol.KESHI || m_GamenKyoka.RowDel))
                        {
                            SpdComm.SetCellState(ref sht, row + m_SpdInfo.Fld[(int)f].Dan, m_SpdInfo.Fld[(int)f].Retu,
                                                 m_SpdInfo.Fld[(int)f].IsSkip ? SpdComm.genmCellState.Editable_Skip : SpdComm.genmCellState.Editable_NoSkip);
                        }
                    }
                }
                // Only one blank row is added for new input, and only when adding rows is allowed.
                if (m_GamenKyoka.RowAdd)
                {
                    int row = sht.RowCount;
                    SpdComm2.AddNewRow(ref m_SpdInfo, ref sht, row, SpdComm2.cellBorderType.None, "");
                    if (m_nInitDenkuIdx >= 0)
                    {
                        sht.Cells[row + m_SpdInfo.Fld[(int)Def.enmSpdKariKnjCol.DEN_KBN].Dan, m_SpdInfo.Fld[(int)Def.enmSpdKariKnjCol.DEN_KBN].Retu].Value = m_Denku[m_nInitDenkuIdx].DENKU_RM;
                        sht.Cells[row + m_SpdInfo.Fld[(int)fldId.sinSyoKbn].Dan, m_SpdInfo.Fld[(int)fldId.sinSyoKbn].Retu].Value = m_Denku[m_nInitDenkuIdx].DENKU_CD;
                    }
                }
                // Numbers the first row of each detail: with DanSuu 2, rows 0, 2 and 4 are
                // numbered 1, 2 and 3.
                for (int row = 0; row < sht.RowCount; row += m_SpdInfo.DanSuu)
                {
                    sht.RowHeader.Cells[row, 0].Text = (row / m_SpdInfo.DanSuu + 1).ToString();
                }
                spd1_Main = sht;
                return 0;
            }
            catch (Exception ex)
            {
                StackFrame sf = new StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                // -255 is returned for any exception, with the message, type and method name in
                // PO_ErrMsg.
                return -255;
            }
        }

        /// <summary>明細の払出金額の合計（削除する明細を除く）を受入金額に出す。PI_Row は変えた行（-1 は全部）。</summary>
        private void RefreshTotal(int PI_Row)
        {
            int kin = (int)Def.enmSpdKariKnjCol.KIN;
            int del = (int)Def.enmSpdKariKnjCol.KESHI;
            decimal total = 0m;
            for (int row = 0; row < spd1_Main.RowCount; row += m_SpdInfo.DanSuu)
            {
                // A detail counts unless its delete box is checked; an empty delete box counts as
                // unchecked and an empty amount as 0. For example, 1000, 500 (checked for
                // deletion) and 250 give a total of 1250.
                if (!Convert.ToBoolean(spd1_Main.Cells[row + m_SpdInfo.Fld[del].Dan, m_SpdInfo.Fld[del].Retu].Value ?? false))
                {
                    total += Convert.ToDecimal(spd1_Main.Cells[row + m_SpdInfo.Fld[kin].Dan, m_SpdInfo.Fld[kin].Retu].Value ?? 0m);
                }
            }
            // The sum is shown as the receiving amount, in red if it is negative.
            SetNumericLabelText(lblKin, total);
        }

        #endregion
    }
}

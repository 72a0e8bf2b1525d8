/*
 * Reads and writes sales slips in D11_URI_HD and D12_URI_BD for the current company. Reads start
 * from the shared header query C_SQL_HD. GetOneDenpyo adds one DATA_NO, GetDenpyoLst adds the
 * conditions in m_Joken, and ReadDenpyo passes rows to ReadList with ToHd and, unless only headers
 * are wanted, ReadBd. Each write can run in its own transaction: insert numbers a new slip, while
 * delete and update first lock the header and check its CNTER. Fail rolls back only a transaction
 * opened here. HdValues and BdValues must list values in the same order as C_HD_COLS and
 * C_BD_COLS.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using static MiteRio.DenRow;

namespace MiteRio
{
    /// <summary>
    /// 売上データ（売上伝票ヘッダ D11_URI_HD／ボディ D12_URI_BD）の読み込みと書き込み。
    /// ヘッダには得意先・地区・担当者・事業所の名称と得意先の端数処理、ボディには伝区・倉庫・品種・課税区分の名称、
    /// 商品マスタの項目、受注明細（行No・受注数量・他の売上での出荷分）を付けて読む。
    /// 戻り値：0 正常、15 該当なし、-100 他で変更、-150 他で削除、-255 エラー（メッセージ付き）。
    /// </summary>
    public class CLS_D11_Uri
    {
        /// <summary>
        /// Database helper used for every read, write and transaction in this class.
        /// </summary>
        private readonly Com01 m_Com01;

        /// <summary>更新の指示</summary>
        public enum enmKouSiji
        {
            /// <summary>
            /// Del is -1, Skip 0, Add 1 and Upd 2. UpdateOneDenpyo writes Add, Upd and Del lines
            /// and leaves Skip lines untouched.
            /// </summary>
            Del = -1,
            Skip,
            Add,
            Upd
        }

        /// <summary>
        /// 伝票一覧の条件（空・0 は条件にしない）。SeqskCd は請求先コード一つ、または 'A','B' のように引用符付きでカンマ区切り。
        /// 締日（yyyyMMdd）の月末は yyyyMM99 として比べる。
        /// </summary>
        public struct gtypSearch
        {
            /// <summary>
            /// A data number of 0 means no bound, so a range cannot start at 0.
            /// </summary>
            public int DataNo_Fr;
            public int DataNo_To;
            /// <summary>
            /// Slip numbers are held as text but converted with Convert.ToInt32 when used, so they
            /// must be digits.
            /// </summary>
            public string DenNo_Fr;
            public string DenNo_To;
            public string DenYmd_Fr;
            public string DenYmd_To;
            public string SimeYmd_Fr;
            public string SimeYmd_To;
            public string TokskCd;
            public string SeqskCd;
            /// <summary>Vacant は条件にしない</summary>
            public FKDef.genmGenKakeFl GenkakeFl;

            /// <summary>
            /// All empty, all 0 and GenkakeFl Vacant give a search with no conditions, which lists
            /// every slip of the company.
            /// </summary>
            public void Initialize()
            {
                DataNo_Fr = 0; DataNo_To = 0; DenNo_Fr = ""; DenNo_To = ""; DenYmd_Fr = ""; DenYmd_To = "";
                SimeYmd_Fr = ""; SimeYmd_To = ""; TokskCd = ""; SeqskCd = ""; GenkakeFl = FKDef.genmGenKakeFl.Vacant;
            }
        }

        /// <summary>
        /// Search conditions read by GetDenpyoLst. The constructor initializes them, and callers
        /// set fields before listing.
        /// </summary>
        public gtypSearch m_Joken;

        /// <summary>売上伝票ヘッダ</summary>
        public struct gtypUriHd
        {
            public enmKouSiji KousinSiji;
            public string KAISYA_CD;
            public int DATA_NO;
            public int DEN_NO;
            public string DEN_YMD;
            public string HAIT_YMD;
            public string SIME_YMD;
            public string TOKSK_CD;
            public string TOKSK_NM1;
            public string TOKSK_NM2;
            public string SEQSK_CD;
            public string TOKSK_TNO;
            public string GOTANTOU;
            public FKDef.genmGenKakeFl GENKAKE_FL;
            public FKDef.genmTaxProcFl TAX_PROC_FL;
            public FKDef.genmKeijoFl KEIJO_FL;
            public FKDef.genmTensoFl TENSO_FL;
            public int CHECK_FL;
            public int DEN_FL;
            public int SEIQ_FL;
            /// <summary>
            /// Linked order; 0 means no order, and UpdateOneDenpyo then skips the order counter
            /// check.
            /// </summary>
            public int JDATA_NO;
            public string JYU_NO;
            public string TAN_CD;
            public string BUKA_CD;
            public string JIGYOU_CD;
            public string KENMEI;
            public string TIKU_CD;
            public string NOUNYU_CD;
            public string NOUNYU_NM1;
            public string NOUNYU_NM2;
            public string POST_NO;
            public string ADR1;
            public string ADR2;
            public string TELNO;
            public string FAXNO;
            public string TEKI_CD;
            public string TEKI_NM1;
            public string TEKI_NM2;
            public string MEMO;
            public string TRK_YMD;
            public string MNT_YMD;
            public string CHG_YMD;
            public string INPMAN;
            /// <summary>
            /// Header update counter as read. LockHd compares it with the stored value, and
            /// UpdateOneDenpyo adds 1 after success.
            /// </summary>
            public int CNTER;
            /// <summary>受注伝票・得意先の更新カウンタ（読んだときの値）</summary>
            public int CNTER_Jyu;
            public int CNTER_Tok;
            /// <summary>得意先の金額・税の端数処理</summary>
            public FKDef.genmKngHsuFl KNG_HSU_FL;
            public FKDef.genmTaxHsuFl TAX_HSU_FL;
            public string TIKU_NM;
            public string TOKSK_RM;
            public string TAN_RM;
            public string JIGYOU_RM;
            public List<gtypUriBd> Bd;

            /// <summary>
            /// KAISYA_CD defaults to the current company and GENKAKE_FL to Kake, unlike the order
            /// header's Vacant. Bd starts as a new empty list.
            /// </summary>
            public void Initialize()
            {
                KousinSiji = enmKouSiji.Skip;
                KAISYA_CD = FK01.gstrKaiCd; DATA_NO = 0; DEN_NO = 0; DEN_YMD = ""; HAIT_YMD = ""; SIME_YMD = "";
                TOKSK_CD = ""; TOKSK_NM1 = ""; TOKSK_NM2 = ""; SEQSK_CD = ""; TOKSK_TNO = ""; GOTANTOU = "";
                GENKAKE_FL = FKDef.genmGenKakeFl.Kake; TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto;
                KEIJO_FL = FKDef.genmKeijoFl.Mi; TENSO_FL = FKDef.genmTensoFl.Mi; CHECK_FL = 0; DEN_FL = 0; SEIQ_FL = 0;
                JDATA_NO = 0; JYU_NO = ""; TAN_CD = ""; BUKA_CD = ""; JIGYOU_CD = ""; KENMEI = ""; TIKU_CD = "";
                NOUNYU_CD = ""; NOUNYU_NM1 = ""; NOUNYU_NM2 = ""; POST_NO = ""; ADR1 = ""; ADR2 = ""; TELNO = ""; FAXNO = "";
                TEKI_CD = ""; TEKI_NM1 = ""; TEKI_NM2 = ""; MEMO = ""; TRK_YMD = ""; MNT_YMD = ""; CHG_YMD = ""; INPMAN = "";
                CNTER = 0; CNTER_Jyu = 0; CNTER_Tok = 0; KNG_HSU_FL = FKDef.genmKngHsuFl.Down; TAX_HSU_FL = FKDef.genmTaxHsuFl.Down;
                TIKU_NM = ""; TOKSK_RM = ""; TAN_RM = ""; JIGYOU_RM = "";
                Bd = new List<gtypUriBd>();
            }

            /// <summary>ボディの一覧も別にした写し</summary>
            public gtypUriHd Clone()
            {
                // Assigning this copies every field, but Bd would still point to the same list.
                // Giving the copy a new list lets its lines be added or replaced without touching
                // the original; the line structs are values, so copying the list copies them. A
                // null Bd becomes an empty list.
                gtypUriHd c = this;
                c.Bd = Bd == null ? new List<gtypUriBd>() : new List<gtypUriBd>(Bd);
                return c;
            }
        }

        /// <summary>売上伝票ボディ</summary>
        public struct gtypUriBd
        {
            /// <summary>
            /// Tells UpdateOneDenpyo what to do with this line.
            /// </summary>
            public enmKouSiji KousinSiji;
            public int MEI_SEQ;
            public int LINE_NO;
            public string DENKU_CD;
            public string DENKU_RM;
            /// <summary>
            /// Read from the slip type master; it is not written back.
            /// </summary>
            public int TANKA_UPD_FL;
            public FKDef.genmSyukkaFl SYUKKA_FL;
            public int JDATA_NO;
            public string JYU_NO;
            public int JMEI_SEQ;
            /// <summary>
            /// Line number of the linked order line, 0 when there is none.
            /// </summary>
            public int JLINE_NO;
            public int CNTER_Jyu;
            public string SOUKO_CD;
            public string SOUKO_RM;
            public string Sou_JIGYOU_CD;
            public string HIN_CD;
            public string HIN_NM1;
            public string KIKAKU;
            public string LOT_NO;
            public int LOT_RENBAN;
            public string SELL_BY_YMD;
            public string HIN_SYU_CD;
            public string HIN_SYU_RM;
            public FKDef.genmHinSyuBnr HIN_SYU_BNR;
            public FKDef.genmTankaFl TANKA_FL;
            public decimal IRI_SUR;
            public decimal CASE_SUR;
            public string CASE_TANI_NM;
            public decimal SUR;
            /// <summary>
            /// Filled from the product's unit weight when read. It is not among C_BD_COLS, so it is
            /// never written.
            /// </summary>
            public decimal TANI_JUR;
            public decimal JUR;
            public string TANI_NM;
            public decimal GENTANKA;
            /// <summary>
            /// Not stored. ReadBd copies it from GEN_ZEIOFF, and the writes store GEN_ZEIOFF rather
            /// than this field.
            /// </summary>
            public decimal GENKA;
            public decimal TANKA;
            public decimal KIN;
            public decimal IKKATUZEI;
            public string KAZEI_CD;
            public string KAZEI_RM;
            public int ZEIRIT;
            public decimal ZEIOFF;
            public decimal ZEI;
            public decimal GEN_ZEIOFF;
            public decimal GEN_ZEIOFF_MOTO;
            public string BIKOU;
            public string BIKOU2;
            public int CHECK_MK;
            public int UGSF_FL;
            public int CNTER;
            public string Hin_JIGYOU_CD;
            public FKDef.genmLotFl Hin_LOT_FL;
            public FKDef.genmJurHissuFl Hin_JUR_HISSU_FL;
            public string Hin_KAZEI_URICD;
            public decimal Hin_HGEN_TNK_NUKI;
            public decimal Hin_TANI_JUR;
            public string Hin_JUR_TANI_NM;
            public decimal Hin_HIRI_SUR;
            public FKDef.genmZaikoYouhi Hin_ZAIKO_YOUHI;
            public FKDef.genmGenkaHou Hin_GENKA_HOU;
            /// <summary>原単価の候補：標準原価、最終仕入単価、倉庫移動平均単価</summary>
            public decimal GenTnk_Standard;
            public decimal GenTnk_LastSir;
            public decimal GenTnk_SoukoAvg;
            /// <summary>受注明細の、他の売上伝票での出荷分と受注の数量・重量・金額</summary>
            public int SyukkaCnt_Other;
            public decimal SyukkaSur_Other;
            public decimal SyukkaJur_Other;
            public decimal SyukkaKin_Other;
            /// <summary>
            /// Quantity, weight and amount of the linked order line, all 0 when the line has no
            /// order.
            /// </summary>
            public decimal JyuSur;
            public decimal JyuJur;
            public decimal JyuKin;

            public void Initialize()
            {
                // Zeroes every field first, then gives each string field an empty value instead of
                // null.
                this = new gtypUriBd();
                KousinSiji = enmKouSiji.Skip;
                DENKU_CD = ""; DENKU_RM = ""; JYU_NO = ""; SOUKO_CD = ""; SOUKO_RM = ""; Sou_JIGYOU_CD = ""; HIN_CD = "";
                HIN_NM1 = ""; KIKAKU = ""; LOT_NO = ""; SELL_BY_YMD = ""; HIN_SYU_CD = ""; HIN_SYU_RM = ""; CASE_TANI_NM = "";
                TANI_NM = ""; KAZEI_CD = ""; KAZEI_RM = ""; BIKOU = ""; BIKOU2 = ""; Hin_JIGYOU_CD = ""; Hin_KAZEI_URICD = "";
                Hin_JUR_TANI_NM = "";
            }

            /// <summary>
            /// A struct is copied on return, so this is already a full copy; unlike the header, it
            /// has no list to separate.
            /// </summary>
            public gtypUriBd Clone()
            {
                return this;
            }
        }

        public CLS_D11_Uri(Com01 PI_Com01)
        {
            m_Com01 = CheckCom01(PI_Com01);
            // Initialized here so a new instance lists every slip until conditions are set.
            m_Joken.Initialize();
        }

        #region "読み込み"

        /// <summary>
        /// Ends with a space after the company condition, so callers can append AND or ORDER BY
        /// text directly. D06.CNTER comes back as JYU_CNTER and is 0 when no order is linked.
        /// </summary>
        private const string C_SQL_HD =
            "SELECT D11.*, ISNULL(TK.KNG_HSU_FL, 0) AS TOK_KNG_HSU_FL, ISNULL(TK.TAX_HSU_FL, 0) AS TOK_TAX_HSU_FL, " +
            " ISNULL(TK.CNTER, 0) AS TOK_CNTER, ISNULL(TK.TOKSK_RM, '') AS TOKSK_RM, ISNULL(TI.TIKU_NM, '') AS TIKU_NM, " +
            " ISNULL(TN.TAN_RM, '') AS TAN_RM, ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ISNULL(D06.CNTER, 0) AS JYU_CNTER " +
            "FROM D11_URI_HD AS D11 " +
            " LEFT JOIN M32_TOKSK AS TK ON TK.TOKSK_CD = D11.TOKSK_CD AND TK.KAISYA_CD = D11.KAISYA_CD " +
            " LEFT JOIN M27_TIKU AS TI ON TI.TIKU_CD = D11.TIKU_CD AND TI.KAISYA_CD = D11.KAISYA_CD " +
            " LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = D11.TAN_CD AND TN.KAISYA_CD = D11.KAISYA_CD " +
            " LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = D11.JIGYOU_CD AND JG.KAISYA_CD = D11.KAISYA_CD " +
            " LEFT JOIN D06_JYU_HD AS D06 ON D06.JDATA_NO = D11.JDATA_NO AND D06.KAISYA_CD = D11.KAISYA_CD " +
            "WHERE D11.KAISYA_CD = @KAISYA_CD ";

        /// <summary>データNo PI_DataNo の伝票（PI_HdOnly ならヘッダだけ）。0、15、-255（PO_ErrMsg）。</summary>
        public int GetOneDenpyo(int PI_DataNo, ref gtypUriHd PO_HdStruct, ref string PO_ErrMsg, bool PI_HdOnly = false)
        {
            List<gtypUriHd> lst = new List<gtypUriHd>();
            // Goes through the same ReadDenpyo path as the list, so a single slip gets exactly the
            // same fields.
            int ret = ReadDenpyo(C_SQL_HD + "AND D11.DATA_NO = @DATA_NO", new List<SqlParameter> { new SqlParameter("@DATA_NO", PI_DataNo) },
                                 ref lst, ref PO_ErrMsg, PI_HdOnly);
            // The output is replaced only on 0; on 15 or -255, PO_HdStruct keeps what the caller
            // passed in.
            if (ret == 0)
            {
                PO_HdStruct = lst[0];
            }
            return ret;
        }

        /// <summary>m_Joken に合う伝票の一覧（伝票No、データNo の順）。0、15、-255（PO_ErrMsg）。</summary>
        public int GetDenpyoLst(ref List<gtypUriHd> PO_HdList, ref string PO_ErrMsg, bool PI_HdOnly = false)
        {
            // Each non-empty condition appends one AND clause with its own parameter, using
            // trimmed values. The query text never contains the values themselves.
            string sql = C_SQL_HD;
            List<SqlParameter> prms = new List<SqlParameter>();
            if (m_Joken.DataNo_Fr != 0) { sql += "AND D11.DATA_NO >= @DATA_NO_FR "; prms.Add(new SqlParameter("@DATA_NO_FR", m_Joken.DataNo_Fr)); }
            if (m_Joken.DataNo_To != 0) { sql += "AND D11.DATA_NO <= @DATA_NO_TO "; prms.Add(new SqlParameter("@DATA_NO_TO", m_Joken.DataNo_To)); }
            // Text such as 12 becomes 12, while non-numeric text throws here, before ReadDenpyo
            // and its catch are reached.
            if ((m_Joken.DenNo_Fr ?? "").Trim() != "") { sql += "AND D11.DEN_NO >= @DEN_NO_FR "; prms.Add(new SqlParameter("@DEN_NO_FR", Convert.ToInt32(m_Joken.DenNo_Fr.Trim()))); }
            if ((m_Joken.DenNo_To ?? "").Trim() != "") { sql += "AND D11.DEN_NO <= @DEN_NO_TO "; prms.Add(new SqlParameter("@DEN_NO_TO", Convert.ToInt32(m_Joken.DenNo_To.Trim()))); }
            if ((m_Joken.DenYmd_Fr ?? "").Trim() != "") { sql += "AND D11.DEN_YMD >= @DEN_YMD_FR "; prms.Add(new SqlParameter("@DEN_YMD_FR", m_Joken.DenYmd_Fr.Trim())); }
            if ((m_Joken.DenYmd_To ?? "").Trim() != "") { sql += "AND D11.DEN_YMD <= @DEN_YMD_TO "; prms.Add(new SqlParameter("@DEN_YMD_TO", m_Joken.DenYmd_To.Trim())); }
            // Both closing dates are converted with Com06_DDto99 before comparison, as gtypSearch
            // describes.
            if ((m_Joken.SimeYmd_Fr ?? "").Trim() != "") { sql += "AND D11.SIME_YMD >= @SIME_YMD_FR "; prms.Add(new SqlParameter("@SIME_YMD_FR", Com06.Com06_DDto99(m_Joken.SimeYmd_Fr.Trim()))); }
            if ((m_Joken.SimeYmd_To ?? "").Trim() != "") { sql += "AND D11.SIME_YMD <= @SIME_YMD_TO "; prms.Add(new SqlParameter("@SIME_YMD_TO", Com06.Com06_DDto99(m_Joken.SimeYmd_To.Trim()))); }
            if ((m_Joken.TokskCd ?? "").Trim() != "") { sql += "AND D11.TOKSK_CD = @TOKSK_CD "; prms.Add(new SqlParameter("@TOKSK_CD", m_Joken.TokskCd.Trim())); }
            // The enum is passed as its int value.
            if (m_Joken.GenkakeFl != FKDef.genmGenKakeFl.Vacant) { sql += "AND D11.GENKAKE_FL = @GENKAKE_FL "; prms.Add(new SqlParameter("@GENKAKE_FL", (int)m_Joken.GenkakeFl)); }
            // Splits on commas and strips spaces and single quotes, one parameter per code. For
            // example, 'A','B' gives @SEQSK_CD0 = A, @SEQSK_CD1 = B and SEQSK_CD IN (@SEQSK_CD0,
            // @SEQSK_CD1), while a single unquoted code gives one parameter.
            if ((m_Joken.SeqskCd ?? "").Trim() != "")
            {
                string[] cds = m_Joken.SeqskCd.Split(',');
                List<string> names = new List<string>();
                for (int i = 0; i < cds.Length; i++)
                {
                    names.Add("@SEQSK_CD" + i);
                    prms.Add(new SqlParameter("@SEQSK_CD" + i, cds[i].Trim().Trim('\'')));
                }
                sql += "AND D11.SEQSK_CD IN (" + string.Join(", ", names) + ") ";
            }
            // The output list is replaced before reading, even if the read then fails.
            PO_HdList = new List<gtypUriHd>();
            return ReadDenpyo(sql + "ORDER BY D11.DEN_NO, D11.DATA_NO", prms, ref PO_HdList, ref PO_ErrMsg, PI_HdOnly);
        }

        /// <summary>
        /// Reads the headers with ToHd and, unless only headers are wanted, adds each header's
        /// lines with ReadBd. Exceptions become -255 with the message.
        /// </summary>
        private int ReadDenpyo(string PI_Sql, List<SqlParameter> PI_Prms, ref List<gtypUriHd> PO_List, ref string PO_ErrMsg, bool PI_HdOnly)
        {
            PO_ErrMsg = "";
            try
            {
                // The cast gives the conditional operator a delegate type, since null and a method
                // group have none on their own. With null, Bd stays the empty list from
                // Initialize.
                return ReadList(m_Com01, PI_Sql, PI_Prms, "売上データヘッダ", ToHd, PI_HdOnly ? null : (ReadBody<gtypUriHd>)ReadBd, PO_List, ref PO_ErrMsg);
            }
            catch (Exception ex)
            {
                PO_ErrMsg = ErrText(ex);
                return -255;
            }
        }

        /// <summary>
        /// Initializes before Fill, then sets the dates through Ymd and takes the counters and
        /// rounding flags from the joined aliases.
        /// </summary>
        private static gtypUriHd ToHd(DataRow r)
        {
            gtypUriHd hd = new gtypUriHd();
            hd.Initialize();
            Fill(r, ref hd);
            hd.TRK_YMD = Ymd(r, "TRK_YMD"); hd.MNT_YMD = Ymd(r, "MNT_YMD"); hd.CHG_YMD = Ymd(r, "CHG_YMD");
            hd.CNTER_Jyu = Int(r, "JYU_CNTER"); hd.CNTER_Tok = Int(r, "TOK_CNTER");
            hd.KNG_HSU_FL = (FKDef.genmKngHsuFl)Int(r, "TOK_KNG_HSU_FL"); hd.TAX_HSU_FL = (FKDef.genmTaxHsuFl)Int(r, "TOK_TAX_HSU_FL");
            return hd;
        }

        /// <summary>
        /// Loads one header's lines into PO_Hd.Bd in LINE_NO, then MEI_SEQ order.
        /// </summary>
        private int ReadBd(ref gtypUriHd PO_Hd, ref string PO_ErrMsg)
        {
            // SY excludes shipments recorded by this same slip (URI_DATA_NO <> @DATA_NO), so the
            // Other totals count only other slips. For example, an order line shipped 4 here and 6
            // elsewhere gives SyukkaSur_Other 6. The tax-name join matches on KAZEI and ZEIBUN = 1
            // with no company condition.
            string sql =
                "SELECT D12.*, ISNULL(C06.DENKU_RM, '') AS DENKU_RM, ISNULL(C06.TANKA_UPD_FL, 0) AS TANKA_UPD_FL, " +
                " ISNULL(SO.SOUKO_RM, '') AS SOUKO_RM, ISNULL(SO.JIGYOU_CD, '') AS SOU_JIGYOU_CD, ISNULL(HS.HIN_SYU_RM, '') AS HIN_SYU_RM, " +
                " ISNULL(HS.HIN_SYU_BNR, 0) AS HIN_SYU_BNR, ISNULL(KZ.KAZEI_RM, '') AS KAZEI_RM, ISNULL(HN.JIGYOU_CD, '') AS HIN_JIGYOU_CD, " +
                " ISNULL(HN.LOT_FL, 0) AS HIN_LOT_FL, ISNULL(HN.JUR_HISSU_FL, 0) AS HIN_JUR_HISSU_FL, ISNULL(HN.KAZEI_URICD, '') AS HIN_KAZEI_URICD, " +
                " ISNULL(HN.HGEN_TNK_NUKI, 0) AS HIN_HGEN_TNK_NUKI, ISNULL(HN.TANI_JUR, 0) AS HIN_TANI_JUR, " +
                " ISNULL(HN.JUR_TANI_NM, '') AS HIN_JUR_TANI_NM, ISNULL(HN.HIRI_SUR, 0) AS HIN_HIRI_SUR, " +
                " ISNULL(HN.ZAIKO_YOUHI, 0) AS HIN_ZAIKO_YOUHI, ISNULL(HN.GENKA_HOU, 0) AS HIN_GENKA_HOU, " +
                " ISNULL(D07.LINE_NO, 0) AS JLINE_NO, ISNULL(D07.SUR, 0) AS JYU_SUR, ISNULL(D07.JUR, 0) AS JYU_JUR, ISNULL(D07.KIN, 0) AS JYU_KIN, " +
                " ISNULL(D06.CNTER, 0) AS JYU_CNTER, ISNULL(SY.CNT, 0) AS SYUKKA_CNT, ISNULL(SY.SUR, 0) AS SYUKKA_SUR, " +
                " ISNULL(SY.JUR, 0) AS SYUKKA_JUR, ISNULL(SY.KIN, 0) AS SYUKKA_KIN " +
                "FROM D12_URI_BD AS D12 " +
                " LEFT JOIN C06_DENKU AS C06 ON C06.DENKU_CD = D12.DENKU_CD AND C06.KAISYA_CD = D12.KAISYA_CD " +
                " LEFT JOIN M50_SOUKO AS SO ON SO.SOUKO_CD = D12.SOUKO_CD AND SO.KAISYA_CD = D12.KAISYA_CD " +
                " LEFT JOIN M62_HIN_SYU AS HS ON HS.HIN_SYU_CD = D12.HIN_SYU_CD AND HS.KAISYA_CD = D12.KAISYA_CD " +
                " LEFT JOIN M01_KAZEI_HD AS KZ ON KZ.KAZEI = D12.KAZEI_CD AND KZ.ZEIBUN = 1 " +
                " LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = D12.HIN_CD AND HN.KAISYA_CD = D12.KAISYA_CD " +
                " LEFT JOIN D07_JYU_BD AS D07 ON D07.JDATA_NO = D12.JDATA_NO AND D07.JMEI_SEQ = D12.JMEI_SEQ AND D07.KAISYA_CD = D12.KAISYA_CD " +
                " LEFT JOIN D06_JYU_HD AS D06 ON D06.JDATA_NO = D12.JDATA_NO AND D06.KAISYA_CD = D12.KAISYA_CD " +
                " LEFT JOIN (SELECT KAISYA_CD, JDATA_NO, JMEI_SEQ, COUNT(*) AS CNT, SUM(URI_SUR) AS SUR, SUM(URI_JUR) AS JUR, SUM(URI_KIN) AS KIN " +
                "   FROM D08_JYU_SYUKKA WHERE URI_DATA_NO <> @DATA_NO GROUP BY KAISYA_CD, JDATA_NO, JMEI_SEQ) AS SY " +
                "  ON SY.JDATA_NO = D12.JDATA_NO AND SY.JMEI_SEQ = D12.JMEI_SEQ AND SY.KAISYA_CD = D12.KAISYA_CD " +
                "WHERE D12.DATA_NO = @DATA_NO AND D12.KAISYA_CD = @KAISYA_CD " +
                "ORDER BY D12.LINE_NO, D12.MEI_SEQ";
            DataSet ds;
            // Key supplies @DATA_NO and @KAISYA_CD, the same pair the delete statements use. The
            // one @DATA_NO serves both the subquery and the WHERE clause.
            if (Read(m_Com01, sql, out ds, "売上データボディ", ref PO_ErrMsg, Key(PO_Hd.DATA_NO).ToArray()) == -255)
            {
                return -255;
            }
            foreach (DataRow r in ds.Tables[0].Rows)
            {
                gtypUriBd b = new gtypUriBd();
                b.Initialize();
                Fill(r, ref b);
                // GENKA mirrors GEN_ZEIOFF, and TANI_JUR comes from the product master.
                b.CNTER_Jyu = Int(r, "JYU_CNTER"); b.TANI_JUR = Dec(r, "HIN_TANI_JUR"); b.GENKA = b.GEN_ZEIOFF;
                b.SyukkaCnt_Other = Int(r, "SYUKKA_CNT"); b.SyukkaSur_Other = Dec(r, "SYUKKA_SUR"); b.SyukkaJur_Other = Dec(r, "SYUKKA_JUR");
                b.SyukkaKin_Other = Dec(r, "SYUKKA_KIN"); b.JyuSur = Dec(r, "JYU_SUR"); b.JyuJur = Dec(r, "JYU_JUR"); b.JyuKin = Dec(r, "JYU_KIN");
                PO_Hd.Bd.Add(b);
            }
            return 0;
        }

        #endregion

        #region "書き込み"

        /// <summary>
        /// 一括消費税の伝票の登録：データNo を採番し（伝票No は指定がなければ採番）、ヘッダとボディ（明細Seq は 1 から）を入れる。
        /// PI_CanCommit ならこの中でトランザクションを閉じる。残りの番号が少なければ PO_SaiWrnMsg。0、-255。
        /// </summary>
        public int InsertOneDenpyo_IkkatuZei(ref gtypUriHd PI_HdStruct, string PI_MntYmd, bool PI_CanCommit, ref string PO_ErrMsg, ref string PO_SaiWrnMsg, bool PI_WriteLog)
        {
            PO_ErrMsg = "";
            PO_SaiWrnMsg = "";
            bool inTrans = false;
            try
            {
                // With PI_CanCommit, this method opens and ends its own transaction. Otherwise it
                // runs inside the caller's, and commit or rollback is left to the caller, because
                // Fail rolls back only when inTrans is set.
                if (PI_CanCommit) { m_Com01.BeginTrans(); inTrans = true; }
                FKDef.genmSaibanHou hou = 0;
                int dataNo = 0, denNo = 0, minNo = 0, maxNo = 0;
                // Returns the new data and slip numbers plus the bounds of the numbering range.
                // Any failure rolls back.
                if (FK01.FK01_GetSaiban(true, "5", PI_HdStruct.DEN_YMD, ref hou, ref dataNo, ref denNo, ref PO_ErrMsg, ref minNo, ref maxNo) != 0)
                {
                    return Fail(inTrans);
                }
                PI_HdStruct.KAISYA_CD = FK01.gstrKaiCd;
                PI_HdStruct.DATA_NO = dataNo;
                // A slip number supplied by the caller is kept; only 0 takes the assigned one.
                if (PI_HdStruct.DEN_NO == 0) PI_HdStruct.DEN_NO = denNo;
                // Registration, maintenance and change dates all take PI_MntYmd, the input user is
                // the current one, and the counter starts at 0.
                PI_HdStruct.TRK_YMD = PI_MntYmd;
                PI_HdStruct.MNT_YMD = PI_MntYmd;
                PI_HdStruct.CHG_YMD = PI_MntYmd;
                PI_HdStruct.INPMAN = FK01.gstrInpMan;
                PI_HdStruct.CNTER = 0;
                // HdValues is built twice, once to form the INSERT column list and once as its
                // parameters; both give the same values.
                if (Exec(InsertSql("D11_URI_HD", HdValues(PI_HdStruct)), ref PO_ErrMsg, HdValues(PI_HdStruct)) != 0) return Fail(inTrans);
                int seq = 0;
                // Lines get MEI_SEQ 1, 2, 3 in list order whatever they held. Each changed struct
                // is written back into the list, so the caller sees the numbers.
                for (int i = 0; i < PI_HdStruct.Bd.Count; i++)
                {
                    gtypUriBd b = PI_HdStruct.Bd[i];
                    b.MEI_SEQ = ++seq;
                    b.CNTER = 0;
                    PI_HdStruct.Bd[i] = b;
                    List<SqlParameter> v = BdValues(PI_HdStruct, b, PI_MntYmd);
                    if (Exec(InsertSql("D12_URI_BD", v), ref PO_ErrMsg, v) != 0) return Fail(inTrans);
                }
                // The log is written after the rows exist, because WriteLog copies them from the
                // live tables.
                if (PI_WriteLog && WriteLog(PI_HdStruct.DATA_NO, FKDef.genmLogKbn.Insert, ref PO_ErrMsg) != 0) return Fail(inTrans);
                // Warns but still succeeds when fewer than 50000 numbers remain. For example,
                // maxNo 999999 and dataNo 960000 leave 39999 and set the warning.
                if (maxNo - dataNo < 50000)
                {
                    PO_SaiWrnMsg = "売上データの番号の残りが少なくなっています。（残り " + (maxNo - dataNo) + "）";
                }
                if (inTrans) m_Com01.Commit();
                return 0;
            }
            catch (Exception ex)
            {
                PO_ErrMsg = ErrText(ex);
                return Fail(inTrans);
            }
        }

        /// <summary>一括消費税の伝票の削除（ボディとヘッダ、更新カウンタの確認付き）。0、-100、-150、-255。</summary>
        public int DeleteOneDenpyo_IkkatuZei(ref gtypUriHd PI_HdStruct, string PI_MntYmd, bool PI_CanCommit, ref string PO_ErrMsg, bool PI_WriteLog)
        {
            PO_ErrMsg = "";
            bool inTrans = false;
            try
            {
                if (PI_CanCommit) { m_Com01.BeginTrans(); inTrans = true; }
                // The lock and counter check come first. A -100 or -150 result is returned
                // unchanged after any rollback, and Fail's -255 is discarded.
                int ret = Lock_D11_URI_HD(PI_HdStruct.DATA_NO, PI_HdStruct.CNTER, ref PO_ErrMsg);
                if (ret != 0) { Fail(inTrans); return ret; }
                // The log is copied before deleting, because WriteLog reads the rows being
                // removed.
                if (PI_WriteLog && WriteLog(PI_HdStruct.DATA_NO, FKDef.genmLogKbn.Delete, ref PO_ErrMsg) != 0) return Fail(inTrans);
                List<SqlParameter> key = Key(PI_HdStruct.DATA_NO);
                // Lines are deleted before the header, both by DATA_NO and company.
                if (Exec("DELETE FROM D12_URI_BD WHERE DATA_NO = @DATA_NO AND KAISYA_CD = @KAISYA_CD", ref PO_ErrMsg, key) != 0) return Fail(inTrans);
                if (Exec("DELETE FROM D11_URI_HD WHERE DATA_NO = @DATA_NO AND KAISYA_CD = @KAISYA_CD", ref PO_ErrMsg, Key(PI_HdStruct.DATA_NO)) != 0) return Fail(inTrans);
                if (inTrans) m_Com01.Commit();
                return 0;
            }
            catch (Exception ex)
            {
                PO_ErrMsg = ErrText(ex);
                return Fail(inTrans);
            }
        }

        /// <summary>
        /// 伝票の更新：更新カウンタを確かめ（PI_ChkJyu なら受注伝票のカウンタも）、ヘッダを更新し、ボディを KousinSiji
        /// （Add・Upd・Del）の通りに書く。PI_WriteLog なら履歴（運用設定で履歴を残すとき）。0、-100、-150、-255。
        /// </summary>
        public int UpdateOneDenpyo(ref gtypUriHd PI_HdStruct, string PI_MntYmd, bool PI_CanCommit, ref string PO_ErrMsg, bool PI_ChkJyu, bool PI_WriteLog)
        {
            PO_ErrMsg = "";
            bool inTrans = false;
            try
            {
                if (PI_CanCommit) { m_Com01.BeginTrans(); inTrans = true; }
                int ret = Lock_D11_URI_HD(PI_HdStruct.DATA_NO, PI_HdStruct.CNTER, ref PO_ErrMsg);
                if (ret != 0) { Fail(inTrans); return ret; }
                // Runs only when asked and the slip is linked to an order. It re-reads the order's
                // CNTER with UPDLOCK, which in SQL Server holds the row until the transaction
                // ends, then compares it with CNTER_Jyu.
                if (PI_ChkJyu && PI_HdStruct.JDATA_NO != 0)
                {
                    DataSet ds = new DataSet();
                    Com01Def.Com01Err r = m_Com01.ExecuteAdapter("SELECT CNTER FROM D06_JYU_HD WITH (UPDLOCK) WHERE JDATA_NO = @JDATA_NO AND KAISYA_CD = @KAISYA_CD", ref ds, "",
                        new SqlParameter("@JDATA_NO", PI_HdStruct.JDATA_NO), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd));
                    // Inv is treated as a missing order (-150) and any other non-Ok result as
                    // -255.
                    if (r == Com01Def.Com01Err.Inv) { PO_ErrMsg = "受注データが他で削除されています。"; Fail(inTrans); return -150; }
                    if (r != Com01Def.Com01Err.Ok) { PO_ErrMsg = "受注データの読み込みに失敗しました。"; return Fail(inTrans); }
                    if (Convert.ToInt32(ds.Tables[0].Rows[0]["CNTER"]) != PI_HdStruct.CNTER_Jyu) { PO_ErrMsg = "受注データが他で変更されています。"; Fail(inTrans); return -100; }
                }
                // MNT_YMD, CHG_YMD and INPMAN are refreshed; TRK_YMD is passed on as read.
                PI_HdStruct.MNT_YMD = PI_MntYmd;
                PI_HdStruct.CHG_YMD = PI_MntYmd;
                PI_HdStruct.INPMAN = FK01.gstrInpMan;
                List<SqlParameter> hv = HdValues(PI_HdStruct);
                if (Exec(UpdateSql("D11_URI_HD", hv, "DATA_NO = @DATA_NO AND KAISYA_CD = @KAISYA_CD", "TRK_YMD", false), ref PO_ErrMsg, hv) != 0) return Fail(inTrans);
                // New lines continue from the highest MEI_SEQ in the list, including lines marked
                // Del. For example, sequences 1, 2 and 5 with two Add lines give 6 and 7.
                int maxSeq = 0;
                foreach (gtypUriBd b in PI_HdStruct.Bd) maxSeq = Math.Max(maxSeq, b.MEI_SEQ);
                for (int i = 0; i < PI_HdStruct.Bd.Count; i++)
                {
                    gtypUriBd b = PI_HdStruct.Bd[i];
                    // Skip lines match no case and are not written.
                    switch (b.KousinSiji)
                    {
                        case enmKouSiji.Add:
                            b.MEI_SEQ = ++maxSeq;
                            // Written back so the caller's list holds the new number.
                            PI_HdStruct.Bd[i] = b;
                            List<SqlParameter> av = BdValues(PI_HdStruct, b, PI_MntYmd);
                            if (Exec(InsertSql("D12_URI_BD", av), ref PO_ErrMsg, av) != 0) return Fail(inTrans);
                            break;
                        case enmKouSiji.Upd:
                            List<SqlParameter> uv = BdValues(PI_HdStruct, b, PI_MntYmd);
                            // Updates the one line matching DATA_NO, MEI_SEQ and company.
                            if (Exec(UpdateSql("D12_URI_BD", uv, "DATA_NO = @DATA_NO AND MEI_SEQ = @MEI_SEQ AND KAISYA_CD = @KAISYA_CD", "", true), ref PO_ErrMsg, uv) != 0) return Fail(inTrans);
                            break;
                        case enmKouSiji.Del:
                            List<SqlParameter> dv = Key(PI_HdStruct.DATA_NO);
                            dv.Add(new SqlParameter("@MEI_SEQ", b.MEI_SEQ));
                            if (Exec("DELETE FROM D12_URI_BD WHERE DATA_NO = @DATA_NO AND MEI_SEQ = @MEI_SEQ AND KAISYA_CD = @KAISYA_CD", ref PO_ErrMsg, dv) != 0) return Fail(inTrans);
                            break;
                    }
                }
                // The log is written after all line changes, so it records the final state.
                if (PI_WriteLog && WriteLog(PI_HdStruct.DATA_NO, FKDef.genmLogKbn.Update, ref PO_ErrMsg) != 0) return Fail(inTrans);
                if (inTrans) m_Com01.Commit();
                // Advanced in memory only after success, matching the step LockHd made in the
                // table, so the same struct can be saved again without a false -100.
                PI_HdStruct.CNTER++;
                return 0;
            }
            catch (Exception ex)
            {
                PO_ErrMsg = ErrText(ex);
                return Fail(inTrans);
            }
        }

        /// <summary>ヘッダを WITH (UPDLOCK) で読み、更新カウンタを確かめて 1 進める。0、-100、-150、-255。</summary>
        private int Lock_D11_URI_HD(int PI_DataNo, int PI_OldCnter, ref string PO_ErrMsg)
        {
            return LockHd(m_Com01, "D11_URI_HD", PI_DataNo, PI_OldCnter, "売上データ", "", ref PO_ErrMsg);
        }

        /// <summary>履歴（運用設定で残すとき）：ヘッダとボディを履歴の表に写す</summary>
        private int WriteLog(int PI_DataNo, FKDef.genmLogKbn PI_LogFl, ref string PO_ErrMsg)
        {
            // With history off, returns 0 without writing.
            if (FK01.gunyRIREKI_KBN != FKDef.genmRirekiKbn.Yes)
            {
                return 0;
            }
            // The header is copied first, then the lines. Each pair is log table then source
            // table, with the same column list on both sides of INSERT ... SELECT plus LOG_FL.
            foreach (string[] t in new[] { new[] { "DR11_URI_HD_LOG", "D11_URI_HD" }, new[] { "DR12_URI_BD_LOG", "D12_URI_BD" } })
            {
                string cols = t[1] == "D11_URI_HD" ? C_HD_COLS : C_BD_COLS;
                List<SqlParameter> p = Key(PI_DataNo);
                p.Add(new SqlParameter("@LOG_FL", (int)PI_LogFl));
                // Only a negative result counts as failure here, while the other writes treat any
                // non-zero result as failure.
                if (Exec("INSERT INTO " + t[0] + " (" + cols + ", LOG_FL) SELECT " + cols + ", @LOG_FL FROM " + t[1] +
                         " WHERE DATA_NO = @DATA_NO AND KAISYA_CD = @KAISYA_CD", ref PO_ErrMsg, p) < 0)
                {
                    return -255;
                }
            }
            return 0;
        }

        /// <summary>
        /// This order fixes the order in which HdValues must supply values. The same list is used
        /// for the log copy, so the log table needs these columns too.
        /// </summary>
        private const string C_HD_COLS = "KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, HAIT_YMD, SIME_YMD, TOKSK_CD, TOKSK_NM1, TOKSK_NM2, SEQSK_CD, " +
            "TOKSK_TNO, GOTANTOU, GENKAKE_FL, TAX_PROC_FL, KEIJO_FL, TENSO_FL, CHECK_FL, DEN_FL, SEIQ_FL, JDATA_NO, JYU_NO, TAN_CD, BUKA_CD, " +
            "JIGYOU_CD, KENMEI, TIKU_CD, NOUNYU_CD, NOUNYU_NM1, NOUNYU_NM2, POST_NO, ADR1, ADR2, TELNO, FAXNO, TEKI_CD, TEKI_NM1, TEKI_NM2, " +
            "MEMO, TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER";
        /// <summary>
        /// Same rule for BdValues. CHG_YMD here takes the maintenance date passed to the write, not
        /// a field of the line.
        /// </summary>
        private const string C_BD_COLS = "KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, JDATA_NO, JYU_NO, JMEI_SEQ, SOUKO_CD, HIN_CD, HIN_NM1, " +
            "KIKAKU, LOT_NO, LOT_RENBAN, SELL_BY_YMD, HIN_SYU_CD, TANKA_FL, IRI_SUR, CASE_SUR, CASE_TANI_NM, SUR, JUR, TANI_NM, GENTANKA, " +
            "GEN_ZEIOFF, GEN_ZEIOFF_MOTO, TANKA, KIN, IKKATUZEI, KAZEI_CD, ZEIRIT, ZEIOFF, ZEI, BIKOU, BIKOU2, CHECK_MK, UGSF_FL, CHG_YMD, CNTER";

        /// <summary>
        /// Enums are passed as int and the three dates go through ToDate; the rest go in as they
        /// are.
        /// </summary>
        private static List<SqlParameter> HdValues(gtypUriHd h)
        {
            object[] v = { h.KAISYA_CD, h.DATA_NO, h.DEN_NO, h.DEN_YMD, h.HAIT_YMD, h.SIME_YMD, h.TOKSK_CD, h.TOKSK_NM1, h.TOKSK_NM2, h.SEQSK_CD,
                           h.TOKSK_TNO, h.GOTANTOU, (int)h.GENKAKE_FL, (int)h.TAX_PROC_FL, (int)h.KEIJO_FL, (int)h.TENSO_FL, h.CHECK_FL, h.DEN_FL,
                           h.SEIQ_FL, h.JDATA_NO, h.JYU_NO, h.TAN_CD, h.BUKA_CD, h.JIGYOU_CD, h.KENMEI, h.TIKU_CD, h.NOUNYU_CD, h.NOUNYU_NM1,
                           h.NOUNYU_NM2, h.POST_NO, h.ADR1, h.ADR2, h.TELNO, h.FAXNO, h.TEKI_CD, h.TEKI_NM1, h.TEKI_NM2, h.MEMO,
                           ToDate(h.TRK_YMD), ToDate(h.MNT_YMD), ToDate(h.CHG_YMD), h.INPMAN, h.CNTER };
            return Values(C_HD_COLS, v);
        }

        /// <summary>
        /// Company and DATA_NO come from the header, so every line carries its header's keys.
        /// </summary>
        private static List<SqlParameter> BdValues(gtypUriHd h, gtypUriBd b, string PI_MntYmd)
        {
            object[] v = { h.KAISYA_CD, h.DATA_NO, b.MEI_SEQ, b.LINE_NO, b.DENKU_CD, b.JDATA_NO, b.JYU_NO, b.JMEI_SEQ, b.SOUKO_CD, b.HIN_CD,
                           b.HIN_NM1, b.KIKAKU, b.LOT_NO, b.LOT_RENBAN, b.SELL_BY_YMD, b.HIN_SYU_CD, (int)b.TANKA_FL, b.IRI_SUR, b.CASE_SUR,
                           b.CASE_TANI_NM, b.SUR, b.JUR, b.TANI_NM, b.GENTANKA, b.GEN_ZEIOFF, b.GEN_ZEIOFF_MOTO, b.TANKA, b.KIN, b.IKKATUZEI,
                           b.KAZEI_CD, b.ZEIRIT, b.ZEIOFF, b.ZEI, b.BIKOU, b.BIKOU2, b.CHECK_MK, b.UGSF_FL, ToDate(PI_MntYmd), b.CNTER };
            return Values(C_BD_COLS, v);
        }

        /// <summary>
        /// Runs a statement with the 売上データ label attached to any error message.
        /// </summary>
        private int Exec(string PI_Sql, ref string PO_ErrMsg, List<SqlParameter> PI_Params)
        {
            return DenRow.Exec(m_Com01, PI_Sql, "売上データ", ref PO_ErrMsg, PI_Params);
        }

        /// <summary>
        /// Rolls back only a transaction this class opened and always returns -255, so failure
        /// paths can return its result directly.
        /// </summary>
        private int Fail(bool PI_InTrans)
        {
            if (PI_InTrans) m_Com01.RollBack();
            return -255;
        }

        #endregion
    }
}

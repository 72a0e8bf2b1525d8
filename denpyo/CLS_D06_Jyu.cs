/*
 * Reads one order slip by order number for the current company FK01.gstrKaiCd. GetOneDenpyo first
 * loads the header row from D06_JYU_HD, joined to customer, area, staff and office masters. It
 * then uses that header's JDATA_NO to load the body rows from D07_JYU_BD, joined to slip type,
 * warehouse, product kind and product masters and to per-line shipment totals. Rows are copied
 * into the gtypJyuHd and gtypJyuBd structs with DenRow's Fill, Int and Dec, and all database
 * access goes through the Com01 helper held in m_Com01.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using static MiteRio.DenRow;

namespace MiteRio
{
    /// <summary>
    /// 受注データ（受注伝票ヘッダ D06_JYU_HD／ボディ D07_JYU_BD）の読み込み。
    /// ボディには、他の売上伝票で出荷済みの件数・数量・重量・金額（受注出荷 D08_JYU_SYUKKA）を付ける。
    /// </summary>
    public class CLS_D06_Jyu
    {
        /// <summary>
        /// Database helper that every read in this class goes through.
        /// </summary>
        private readonly Com01 m_Com01;

        /// <summary>受注伝票ヘッダ（得意先・担当者・事業所・地区の名称と得意先の端数処理を含む）</summary>
        public struct gtypJyuHd
        {
            public string KAISYA_CD;
            public int JDATA_NO;
            public string JYU_NO;
            public string DEN_YMD;
            public string TOKSK_CD;
            public string TOKSK_NM1;
            public string TOKSK_NM2;
            public string TOKSK_TNO;
            public string GOTANTOU;
            public FKDef.genmGenKakeFl GENKAKE_FL;
            public FKDef.genmTaxProcFl TAX_PROC_FL;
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
            /// <summary>
            /// Update counter of the order header as read.
            /// </summary>
            public int CNTER;
            /// <summary>得意先マスタの金額端数処理・税端数処理・更新カウンタ</summary>
            public FKDef.genmKngHsuFl KNG_HSU_FL;
            public FKDef.genmTaxHsuFl TAX_HSU_FL;
            public int CNTER_Tok;
            public string TIKU_NM;
            public string TOKSK_RM;
            public string TAN_RM;
            public string JIGYOU_RM;
            /// <summary>
            /// Body lines in LINE_NO, then JMEI_SEQ order. Initialize gives an empty list so
            /// GetOneDenpyo can add to it.
            /// </summary>
            public List<gtypJyuBd> Bd;

            /// <summary>
            /// Resets every field, with GENKAKE_FL Vacant, TAX_PROC_FL SeiqSoto, both rounding
            /// flags Down and a new empty Bd. GetOneDenpyo calls it first, so a not-found or failed
            /// read leaves a blank header rather than earlier data.
            /// </summary>
            public void Initialize()
            {
                KAISYA_CD = ""; JDATA_NO = 0; JYU_NO = ""; DEN_YMD = ""; TOKSK_CD = ""; TOKSK_NM1 = ""; TOKSK_NM2 = "";
                TOKSK_TNO = ""; GOTANTOU = ""; GENKAKE_FL = FKDef.genmGenKakeFl.Vacant; TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto;
                TAN_CD = ""; BUKA_CD = ""; JIGYOU_CD = ""; KENMEI = ""; TIKU_CD = ""; NOUNYU_CD = ""; NOUNYU_NM1 = "";
                NOUNYU_NM2 = ""; POST_NO = ""; ADR1 = ""; ADR2 = ""; TELNO = ""; FAXNO = ""; TEKI_CD = ""; TEKI_NM1 = "";
                TEKI_NM2 = ""; MEMO = ""; CNTER = 0; KNG_HSU_FL = FKDef.genmKngHsuFl.Down; TAX_HSU_FL = FKDef.genmTaxHsuFl.Down;
                CNTER_Tok = 0; TIKU_NM = ""; TOKSK_RM = ""; TAN_RM = ""; JIGYOU_RM = "";
                Bd = new List<gtypJyuBd>();
            }
        }

        /// <summary>受注伝票ボディ（伝区・倉庫・品種の名称、商品マスタの項目、他の出荷分を含む）</summary>
        public struct gtypJyuBd
        {
            /// <summary>
            /// Line sequence within the order. Together with JDATA_NO and the company, it is the
            /// key the shipment totals are matched on.
            /// </summary>
            public int JMEI_SEQ;
            public int LINE_NO;
            public string DENKU_CD;
            public string DENKU_RM;
            public FKDef.genmSyukkaFl SYUKKA_FL;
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
            public string TANI_NM;
            public decimal SUR;
            public decimal JUR;
            public decimal GENTANKA;
            public decimal GENKA;
            public decimal TANKA;
            public decimal KIN;
            public string KAZEI_CD;
            public string BIKOU;
            public string BIKOU2;
            public int CHECK_MK;
            /// <summary>
            /// Hin_ fields come from the product master through the HIN_ column aliases. A line
            /// whose product is missing gets empty strings and zeros from ISNULL.
            /// </summary>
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
            /// <summary>他の売上伝票での出荷の件数・数量・重量・金額</summary>
            public int SyukkaCnt;
            public decimal SyukkaSur;
            public decimal SyukkaJur;
            public decimal SyukkaKin;
        }

        /// <summary>
        /// The helper passes through CheckCom01 before it is stored.
        /// </summary>
        public CLS_D06_Jyu(Com01 PI_Com01)
        {
            m_Com01 = CheckCom01(PI_Com01);
        }

        /// <summary>
        /// 受注No PI_JyuNo の受注伝票を、ボディ（行No順）とともに読む。
        /// 0：正常、15：該当なし、-255：エラー（PO_ErrMsg）
        /// </summary>
        public int GetOneDenpyo(string PI_JyuNo, ref gtypJyuHd PO_JyuHd, ref string PO_ErrMsg)
        {
            // Stays -255 until the last step, so every early exit after the header read returns an
            // error.
            int functionReturnValue = -255;
            PO_ErrMsg = "";
            try
            {
                PO_JyuHd.Initialize();

                // The LEFT JOINs keep the header even when a master row is missing, and ISNULL
                // then supplies 0 or an empty name. Every join also matches on company code, so
                // masters of other companies never attach.
                string sql =
                    "SELECT D06.*, ISNULL(TK.KNG_HSU_FL, 0) AS TOK_KNG_HSU_FL, ISNULL(TK.TAX_HSU_FL, 0) AS TOK_TAX_HSU_FL, " +
                    " ISNULL(TK.CNTER, 0) AS TOK_CNTER, ISNULL(TK.TOKSK_RM, '') AS TOKSK_RM, ISNULL(TI.TIKU_NM, '') AS TIKU_NM, " +
                    " ISNULL(TN.TAN_RM, '') AS TAN_RM, ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM " +
                    "FROM D06_JYU_HD AS D06 " +
                    " LEFT JOIN M32_TOKSK AS TK ON TK.TOKSK_CD = D06.TOKSK_CD AND TK.KAISYA_CD = D06.KAISYA_CD " +
                    " LEFT JOIN M27_TIKU AS TI ON TI.TIKU_CD = D06.TIKU_CD AND TI.KAISYA_CD = D06.KAISYA_CD " +
                    " LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = D06.TAN_CD AND TN.KAISYA_CD = D06.KAISYA_CD " +
                    " LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = D06.JIGYOU_CD AND JG.KAISYA_CD = D06.KAISYA_CD " +
                    "WHERE D06.JYU_NO = @JYU_NO AND D06.KAISYA_CD = @KAISYA_CD";
                DataSet ds;
                // A null order number is treated as empty and the number is trimmed. Any non-zero
                // result, such as 15 when no header matches, is returned as it is.
                int ret = Read(m_Com01, sql, out ds, "受注伝票ヘッダ", ref PO_ErrMsg,
                    new SqlParameter("@JYU_NO", (PI_JyuNo ?? "").Trim()), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd));
                if (ret != 0)
                {
                    return ret;
                }
                // Only the first row is used if more than one matches.
                DataRow hd = ds.Tables[0].Rows[0];
                Fill(hd, ref PO_JyuHd);
                // The rounding flags and the customer counter come from the customer-master
                // aliases, not from D06 columns.
                PO_JyuHd.KNG_HSU_FL = (FKDef.genmKngHsuFl)Int(hd, "TOK_KNG_HSU_FL");
                PO_JyuHd.TAX_HSU_FL = (FKDef.genmTaxHsuFl)Int(hd, "TOK_TAX_HSU_FL");
                PO_JyuHd.CNTER_Tok = Int(hd, "TOK_CNTER");

                // Subquery SY counts and sums URI_SUR, URI_JUR and URI_KIN per company, JDATA_NO
                // and JMEI_SEQ across D08_JYU_SYUKKA. For example, two shipments of 3 and 5 give
                // CNT 2 and SUR 8, and a line never shipped gets 0 from ISNULL.
                sql =
                    "SELECT D07.*, ISNULL(C06.DENKU_RM, '') AS DENKU_RM, ISNULL(SO.SOUKO_RM, '') AS SOUKO_RM, " +
                    " ISNULL(SO.JIGYOU_CD, '') AS SOU_JIGYOU_CD, ISNULL(HS.HIN_SYU_RM, '') AS HIN_SYU_RM, " +
                    " ISNULL(HS.HIN_SYU_BNR, 0) AS HIN_SYU_BNR, ISNULL(HN.JIGYOU_CD, '') AS HIN_JIGYOU_CD, " +
                    " ISNULL(HN.LOT_FL, 0) AS HIN_LOT_FL, ISNULL(HN.JUR_HISSU_FL, 0) AS HIN_JUR_HISSU_FL, " +
                    " ISNULL(HN.KAZEI_URICD, '') AS HIN_KAZEI_URICD, ISNULL(HN.HGEN_TNK_NUKI, 0) AS HIN_HGEN_TNK_NUKI, " +
                    " ISNULL(HN.TANI_JUR, 0) AS HIN_TANI_JUR, ISNULL(HN.JUR_TANI_NM, '') AS HIN_JUR_TANI_NM, " +
                    " ISNULL(HN.HIRI_SUR, 0) AS HIN_HIRI_SUR, ISNULL(HN.ZAIKO_YOUHI, 0) AS HIN_ZAIKO_YOUHI, " +
                    " ISNULL(HN.GENKA_HOU, 0) AS HIN_GENKA_HOU, ISNULL(SY.CNT, 0) AS SYUKKA_CNT, ISNULL(SY.SUR, 0) AS SYUKKA_SUR, " +
                    " ISNULL(SY.JUR, 0) AS SYUKKA_JUR, ISNULL(SY.KIN, 0) AS SYUKKA_KIN " +
                    "FROM D07_JYU_BD AS D07 " +
                    " LEFT JOIN C06_DENKU AS C06 ON C06.DENKU_CD = D07.DENKU_CD AND C06.KAISYA_CD = D07.KAISYA_CD " +
                    " LEFT JOIN M50_SOUKO AS SO ON SO.SOUKO_CD = D07.SOUKO_CD AND SO.KAISYA_CD = D07.KAISYA_CD " +
                    " LEFT JOIN M62_HIN_SYU AS HS ON HS.HIN_SYU_CD = D07.HIN_SYU_CD AND HS.KAISYA_CD = D07.KAISYA_CD " +
                    " LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = D07.HIN_CD AND HN.KAISYA_CD = D07.KAISYA_CD " +
                    " LEFT JOIN (SELECT KAISYA_CD, JDATA_NO, JMEI_SEQ, COUNT(*) AS CNT, SUM(URI_SUR) AS SUR, SUM(URI_JUR) AS JUR, " +
                    "   SUM(URI_KIN) AS KIN FROM D08_JYU_SYUKKA GROUP BY KAISYA_CD, JDATA_NO, JMEI_SEQ) AS SY " +
                    "  ON SY.JDATA_NO = D07.JDATA_NO AND SY.JMEI_SEQ = D07.JMEI_SEQ AND SY.KAISYA_CD = D07.KAISYA_CD " +
                    "WHERE D07.JDATA_NO = @JDATA_NO AND D07.KAISYA_CD = @KAISYA_CD " +
                    "ORDER BY D07.LINE_NO, D07.JMEI_SEQ";
                // Only -255 counts as failure here, unlike the header read, where any non-zero
                // result is returned.
                if (Read(m_Com01, sql, out ds, "受注伝票ボディ", ref PO_ErrMsg,
                    new SqlParameter("@JDATA_NO", PO_JyuHd.JDATA_NO), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) == -255)
                {
                    return functionReturnValue;
                }
                foreach (DataRow r in ds.Tables[0].Rows)
                {
                    gtypJyuBd bd = new gtypJyuBd();
                    Fill(r, ref bd);
                    // The shipment totals are set by name because their aliases differ from the
                    // field names.
                    bd.SyukkaCnt = Int(r, "SYUKKA_CNT");
                    bd.SyukkaSur = Dec(r, "SYUKKA_SUR");
                    bd.SyukkaJur = Dec(r, "SYUKKA_JUR");
                    bd.SyukkaKin = Dec(r, "SYUKKA_KIN");
                    PO_JyuHd.Bd.Add(bd);
                }

                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                // The message comes from ErrText, and the result stays -255.
                PO_ErrMsg = ErrText(ex);
            }
            return functionReturnValue;
        }
    }
}

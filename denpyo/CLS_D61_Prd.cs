/*
 * Loads one transfer slip for the company in FK01.gstrKaiCd. GetOneDenpyo first reads the
 * D61_PRD_HD row for a slip number, pulling in names and counts through joins and subqueries. It
 * then reads the D62_PRD_BD rows that share that header's DATA_NO. Both queries go through
 * DenRow.Read, and DenRow.Fill copies each result row into gtypPrdHd or gtypPrdBd by matching
 * public field names to column names, so an alias in the SQL must equal a field name for its value
 * to arrive. The header struct holds its body rows in Bd, and that list exists only after
 * Initialize.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using static MiteRio.DenRow;

namespace MiteRio
{
    /// <summary>
    /// 商品振替データ（振替ヘッダ D61_PRD_HD／振替元の明細 D62_PRD_BD）の読み込み。
    /// ヘッダには担当者・事業所・倉庫の略名、振替先商品の重量単位、受注明細、振替先のロットを使った伝票の件数を付ける。
    /// </summary>
    public class CLS_D61_Prd
    {
        /// <summary>
        /// Data access object that both queries use; the constructor makes sure it is not null.
        /// </summary>
        private readonly Com01 m_Com01;

        /// <summary>振替ヘッダ（振替先商品）</summary>
        public struct gtypPrdHd
        {
            public string KAISYA_CD;
            public int DATA_NO;
            public int DEN_NO;
            public string DEN_YMD;
            public string TAN_CD;
            public string TAN_RM;
            public string BUKA_CD;
            public string JIGYOU_CD;
            public string JIGYOU_RM;
            public string KANSEIHIN_CD;
            public string START_YMD;
            public string END_YMD;
            public string SOUKO_CD;
            public string SOUKO_RM;
            public string LOT_NO;
            /// <summary>
            /// When this is 0 the lot subqueries match nothing because of L.LOT_RENBAN &lt;&gt; 0,
            /// so all three lot counts come back 0.
            /// </summary>
            public int LOT_RENBAN;
            public string SELL_BY_YMD;
            public string KIKAKU;
            public string TANI_NM;
            /// <summary>振替先商品の重量単位（商品マスタ）</summary>
            public string JUR_TANI;
            public decimal SUR;
            public decimal JUR;
            public decimal TANKA;
            public decimal KIN;
            public string BIKOU;
            public string MEMO;
            /// <summary>
            /// Update counter as stored in D61_PRD_HD.CNTER; DenRow.LockHd compares a value passed
            /// to it against this column before a write.
            /// </summary>
            public int CNTER;
            /// <summary>受注明細（受注データNo・明細SEQ・受注No と、受注明細の行No・納期・数量・単価・金額）</summary>
            public int JDATA_NO;
            public int JMEI_SEQ;
            public string JYU_NO;
            public int JLINE_NO;
            public string JYU_NOUKI_YMD;
            public decimal JYU_SUR;
            public decimal JYU_TANKA;
            public decimal JYU_KIN;
            /// <summary>振替先のロットを使った売上明細・入出庫明細・振替明細の件数</summary>
            public int LotUriCnt;
            public int LotNskCnt;
            public int LotPrdCnt;
            public List<gtypPrdBd> Bd;

            /// <summary>
            /// Sets every string to "" and every number to 0, and gives Bd a new empty list. In a
            /// default gtypPrdHd Bd is null, so GetOneDenpyo calls this before any body row is
            /// added.
            /// </summary>
            public void Initialize()
            {
                KAISYA_CD = ""; DATA_NO = 0; DEN_NO = 0; DEN_YMD = ""; TAN_CD = ""; TAN_RM = ""; BUKA_CD = ""; JIGYOU_CD = "";
                JIGYOU_RM = ""; KANSEIHIN_CD = ""; START_YMD = ""; END_YMD = ""; SOUKO_CD = ""; SOUKO_RM = ""; LOT_NO = "";
                LOT_RENBAN = 0; SELL_BY_YMD = ""; KIKAKU = ""; TANI_NM = ""; JUR_TANI = ""; SUR = 0m; JUR = 0m; TANKA = 0m;
                KIN = 0m; BIKOU = ""; MEMO = ""; CNTER = 0; JDATA_NO = 0; JMEI_SEQ = 0; JYU_NO = ""; JLINE_NO = 0;
                JYU_NOUKI_YMD = ""; JYU_SUR = 0m; JYU_TANKA = 0m; JYU_KIN = 0m; LotUriCnt = 0; LotNskCnt = 0; LotPrdCnt = 0;
                Bd = new List<gtypPrdBd>();
            }
        }

        /// <summary>振替元の明細（伝区・倉庫の名称を含む）</summary>
        public struct gtypPrdBd
        {
            public int MEI_SEQ;
            public int LINE_NO;
            public string DENKU_CD;
            public string DENKU_RM;
            public string HIN_CD;
            public string HIN_NM1;
            public string KIKAKU;
            public string SOUKO_CD;
            public string SOUKO_RM;
            public string LOT_NO;
            public int LOT_RENBAN;
            public string SELL_BY_YMD;
            /// <summary>構成数量（振替先 1 つあたり）</summary>
            public decimal KOUSEI_SUR;
            public decimal SUR;
            public string TANI_NM;
            public decimal JUR;
            public decimal TANKA;
            public decimal KIN;
            public string BIKOU;
            public string BIKOU2;
            public int CHECK_MK;
        }

        public CLS_D61_Prd(Com01 PI_Com01)
        {
            // A null Com01 throws ArgumentNullException here rather than at the first query.
            m_Com01 = CheckCom01(PI_Com01);
        }

        /// <summary>
        /// 伝票No PI_DenNo の振替伝票を、明細（行No順）とともに読む。
        /// 0：正常、15：該当なし、-255：エラー（PO_ErrMsg）
        /// </summary>
        public int GetOneDenpyo(int PI_DenNo, ref gtypPrdHd PO_Hd, ref string PO_ErrMsg)
        {
            // Stays -255 until both reads have succeeded, so an exception or a failed body read
            // reports an error.
            int functionReturnValue = -255;
            PO_ErrMsg = "";
            try
            {
                // Cleared first, so on a 15 or -255 return the caller's struct holds no values
                // from an earlier slip.
                PO_Hd.Initialize();

                // Correlated count template. {0} becomes the table name, and the conditions tie
                // each counted row to this header's lot number and company.
                string lotCnt = "(SELECT COUNT(*) FROM {0} AS L WHERE L.LOT_RENBAN = D61.LOT_RENBAN AND L.LOT_RENBAN <> 0 AND L.KAISYA_CD = D61.KAISYA_CD)";
                // Left joins keep the header when a master or order row is missing, and ISNULL
                // turns the missing name or amount into '' or 0. HN.JUR_TANI_NM is aliased
                // JUR_TANI and JB.LINE_NO is aliased JLINE_NO so that Fill finds the fields with
                // those names.
                string sql =
                    "SELECT D61.*, ISNULL(TN.TAN_RM, '') AS TAN_RM, ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ISNULL(SO.SOUKO_RM, '') AS SOUKO_RM, " +
                    " ISNULL(HN.JUR_TANI_NM, '') AS JUR_TANI, ISNULL(JB.LINE_NO, 0) AS JLINE_NO, ISNULL(JB.NOUKI_YMD, '') AS JYU_NOUKI_YMD, " +
                    " ISNULL(JB.SUR, 0) AS JYU_SUR, ISNULL(JB.TANKA, 0) AS JYU_TANKA, ISNULL(JB.KIN, 0) AS JYU_KIN, " +
                    string.Format(lotCnt, "D12_URI_BD") + " AS LOT_URI_CNT, " +
                    string.Format(lotCnt, "D42_NYUSYU_BD") + " AS LOT_NSK_CNT, " +
                    string.Format(lotCnt, "D62_PRD_BD") + " AS LOT_PRD_CNT " +
                    "FROM D61_PRD_HD AS D61 " +
                    " LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = D61.TAN_CD AND TN.KAISYA_CD = D61.KAISYA_CD " +
                    " LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = D61.JIGYOU_CD AND JG.KAISYA_CD = D61.KAISYA_CD " +
                    " LEFT JOIN M50_SOUKO AS SO ON SO.SOUKO_CD = D61.SOUKO_CD AND SO.KAISYA_CD = D61.KAISYA_CD " +
                    " LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = D61.KANSEIHIN_CD AND HN.KAISYA_CD = D61.KAISYA_CD " +
                    " LEFT JOIN D07_JYU_BD AS JB ON JB.JDATA_NO = D61.JDATA_NO AND JB.JMEI_SEQ = D61.JMEI_SEQ AND JB.KAISYA_CD = D61.KAISYA_CD " +
                    "WHERE D61.DEN_NO = @DEN_NO AND D61.KAISYA_CD = @KAISYA_CD";
                DataSet ds;
                // 15 (no header for this slip number) and -255 are passed back unchanged, and
                // PO_Hd stays initialized.
                int ret = Read(m_Com01, sql, out ds, "商品振替データ", ref PO_ErrMsg,
                    new SqlParameter("@DEN_NO", PI_DenNo), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd));
                if (ret != 0)
                {
                    return ret;
                }
                // Only the first returned row is used.
                DataRow hd = ds.Tables[0].Rows[0];
                Fill(hd, ref PO_Hd);
                // These column names differ from the field names (LOT_URI_CNT against LotUriCnt),
                // so Fill skips them and they are copied by hand.
                PO_Hd.LotUriCnt = Int(hd, "LOT_URI_CNT");
                PO_Hd.LotNskCnt = Int(hd, "LOT_NSK_CNT");
                PO_Hd.LotPrdCnt = Int(hd, "LOT_PRD_CNT");

                // The body is found by the header's DATA_NO, not by the slip number. Ordering by
                // LINE_NO and then MEI_SEQ gives rows that share a line number a fixed order.
                sql =
                    "SELECT D62.*, ISNULL(C06.DENKU_RM, '') AS DENKU_RM, ISNULL(SO.SOUKO_RM, '') AS SOUKO_RM " +
                    "FROM D62_PRD_BD AS D62 " +
                    " LEFT JOIN C06_DENKU AS C06 ON C06.DENKU_CD = D62.DENKU_CD AND C06.KAISYA_CD = D62.KAISYA_CD " +
                    " LEFT JOIN M50_SOUKO AS SO ON SO.SOUKO_CD = D62.SOUKO_CD AND SO.KAISYA_CD = D62.KAISYA_CD " +
                    "WHERE D62.DATA_NO = @DATA_NO AND D62.KAISYA_CD = @KAISYA_CD " +
                    "ORDER BY D62.LINE_NO, D62.MEI_SEQ";
                // Only -255 ends the method here; PO_Hd keeps the header already filled, and the
                // message is set.
                if (Read(m_Com01, sql, out ds, "商品振替明細データ", ref PO_ErrMsg,
                    new SqlParameter("@DATA_NO", PO_Hd.DATA_NO), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) == -255)
                {
                    return functionReturnValue;
                }
                foreach (DataRow r in ds.Tables[0].Rows)
                {
                    // This struct has no Initialize, so any field whose column is not in the
                    // result stays null or 0.
                    gtypPrdBd bd = new gtypPrdBd();
                    Fill(r, ref bd);
                    PO_Hd.Bd.Add(bd);
                }

                // Reached only after the header and every body row have been copied.
                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                // ErrText appends this class and method name to the exception message.
                PO_ErrMsg = ErrText(ex);
            }
            return functionReturnValue;
        }
    }
}

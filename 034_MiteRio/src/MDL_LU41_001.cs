/*
 * Builds the sales analysis data from the sales header and detail tables for two reports, and both
 * read their conditions from MDL_LU41_Main.m_Joken. MakeSqlUri writes one grouped query whose CASE
 * sums split each group into the current period and the prior-year period. Each GetData method
 * runs that query through FK01.gcnnMain and adds one formatted table to the caller's DataSet.
 * GetData_Juni ranks the groups by the chosen value and appends an others row and a total row.
 * GetData_Suii queries per day, adds each day to every month, cumulative and prior-year range that
 * holds it, and writes text rows per code plus a total block.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Linq;
using System.Text;

namespace MiteRio
{
    /// <summary>
    /// 売上分析表の条件とデータ取得。売上伝票（D11・D12）の税抜金額（ZEIOFF）、粗利（ZEIOFF − 原価 GEN_ZEIOFF）と数量を
    /// 集計対象ごとに集計する。順位表は今期と前年の期間、推移表は月度（前月度の締日の翌日～その月度の締日）ごとの今年と前年。
    /// </summary>
    public static class MDL_LU41_001
    {
        /// <summary>帳票種別（cboTyohyo の並び）</summary>
        public enum TyohyoSyu { Juni = 0, Suii = 1 }

        /// <summary>集計対象（cboSyukei の並び）</summary>
        public enum SyukeiTaisyo { Toksk = 0, Seqsk, Hin, HinBnr1, Tanto, Buka, Jigyou }

        /// <summary>順位表の項目</summary>
        public enum JuniKoumoku { Uri = 0, Ara, Sur }

        /// <summary>順位表の条件</summary>
        public struct typJokenJuni
        {
            public JuniKoumoku Koumoku;
            public string KikanFr_Zen;      // 前年の期間（yyyyMMdd）
            public string KikanTo_Zen;
            public string DenJigyouCd;      // 伝票の事業所（"" は全事業所）
            /// <summary>
            /// A positive value keeps that many ranked rows and folds the remaining rows into one
            /// others row.
            /// </summary>
            public int TopKensu;            // 上位件数（0 は全件）
            public bool Jogai_0;            // 今期の項目が 0 の行を除く
        }

        /// <summary>推移表の条件</summary>
        public struct typJokenSuii
        {
            /// <summary>
            /// These four lists are read by the same index and need one entry per month. The last
            /// entry's closing dates end the query range in GetData_Suii, so the latest month goes
            /// last.
            /// </summary>
            public List<string> monSimYmd;  // 月度ごとの月次締日
            public List<string> setlYmd;    // 月度ごとの決算年月日
            public List<string> zenSimYmd;  // 月度ごとの前年の月次締日
            /// <summary>
            /// MonthStart steps back this many months to find the cumulative start. A value of 1
            /// makes the cumulative range the same as the month itself.
            /// </summary>
            public List<int> keikaTukisu;   // 月度ごとの期首からの月数（1～12）
            public bool KoumokuUri;         // 売上金額を出す
            public bool KoumokuAra;         // 粗利金額を出す
            public bool Jogai_All0;         // 全月度が今年・前年とも 0 のコードを除く
        }

        /// <summary>
        /// Joken is a struct, so `Joken jk = m_Joken` copies its value fields, but the List fields
        /// still point to the same lists.
        /// </summary>
        public struct Joken
        {
            public TyohyoSyu Tyohyo;
            public SyukeiTaisyo Syukei;
            public string KikanFr;          // yyyyMMdd（推移表は yyyyMM01）
            public string KikanTo;
            public typJokenJuni SubJokenJuni;
            public typJokenSuii SubJokenSuii;

            public void Initialize()
            {
                Tyohyo = TyohyoSyu.Juni;
                Syukei = SyukeiTaisyo.Toksk;
                KikanFr = "";
                KikanTo = "";
                SubJokenJuni.Koumoku = JuniKoumoku.Uri;
                SubJokenJuni.KikanFr_Zen = "";
                SubJokenJuni.KikanTo_Zen = "";
                SubJokenJuni.DenJigyouCd = "";
                SubJokenJuni.TopKensu = 0;
                SubJokenJuni.Jogai_0 = true;
                // The lists start empty, so months must be added before GetData_Suii can run.
                SubJokenSuii.monSimYmd = new List<string>();
                SubJokenSuii.setlYmd = new List<string>();
                SubJokenSuii.zenSimYmd = new List<string>();
                SubJokenSuii.keikaTukisu = new List<int>();
                SubJokenSuii.KoumokuUri = true;
                SubJokenSuii.KoumokuAra = false;
                SubJokenSuii.Jogai_All0 = true;
            }
        }

        /// <summary>
        /// 売上伝票の明細を集計対象のコード（GRP_CD）ごとに集計する SQL。期間 @FR～@TO の税抜金額（URI）・粗利（ARA）・
        /// 数量（SUR）と、@ZEN_FR～@ZEN_TO の同じ値（ZEN_URI・ZEN_ARA・ZEN_SUR）。PI_ByDay なら伝票日付（DEN_YMD）ごと。
        /// 税の伝票区分の行は入れない。
        /// </summary>
        private static string MakeSqlUri(string PI_Fr, string PI_To, string PI_ZenFr, string PI_ZenTo, bool PI_ByDay, string PI_JigyouCd, List<SqlParameter> PO_Prms)
        {
            // kikaku stays the SQL literal '' so that the KIKAKU column exists for every target.
            // Only product grouping fills it from HIN_NM2.
            string grp, nm, kikaku = "''";
            // Any value not listed, Toksk included, groups by customer code.
            switch (MDL_LU41_Main.m_Joken.Syukei)
            {
                case SyukeiTaisyo.Seqsk: grp = "H.SEQSK_CD"; nm = "SQ.TOKSK_RM"; break;
                case SyukeiTaisyo.Hin: grp = "B.HIN_CD"; nm = "HN.HIN_RM"; kikaku = "ISNULL(HN.HIN_NM2, '')"; break;
                case SyukeiTaisyo.HinBnr1: grp = "ISNULL(HN.HIN_BNR_CD1, '')"; nm = "HB.HIN_BNR_NM"; break;
                case SyukeiTaisyo.Tanto: grp = "H.TAN_CD"; nm = "TN.TAN_RM"; break;
                case SyukeiTaisyo.Buka: grp = "H.BUKA_CD"; nm = "BK.BUKA_NM"; break;
                case SyukeiTaisyo.Jigyou: grp = "H.JIGYOU_CD"; nm = "JG.JIGYOU_RM"; break;
                default: grp = "H.TOKSK_CD"; nm = "TK.TOKSK_RM"; break;
            }
            StringBuilder sb = new StringBuilder();
            // The name is wrapped in MAX because GROUP BY lists only the code expression.
            sb.AppendLine("SELECT " + grp + " AS GRP_CD, MAX(ISNULL(" + nm + ", '')) AS GRP_RM, MAX(" + kikaku + ") AS KIKAKU, ");
            if (PI_ByDay)
            {
                sb.AppendLine(" H.DEN_YMD, ");
            }
            // Each pass writes the URI, ARA and SUR sums for one date range. The plain pass ends
            // with a comma and the ZEN_ pass ends without one, because FROM comes next. A detail
            // dated inside @FR..@TO adds to URI but not to ZEN_URI, unless the two ranges overlap.
            foreach (string[] p in new[] { new[] { "", "@FR", "@TO" }, new[] { "ZEN_", "@ZEN_FR", "@ZEN_TO" } })
            {
                string when = "CASE WHEN H.DEN_YMD BETWEEN " + p[1] + " AND " + p[2] + " THEN ";
                sb.AppendLine(" SUM(" + when + "B.ZEIOFF ELSE 0 END) AS " + p[0] + "URI, ");
                sb.AppendLine(" SUM(" + when + "B.ZEIOFF - B.GEN_ZEIOFF ELSE 0 END) AS " + p[0] + "ARA, ");
                sb.AppendLine(" SUM(" + when + "B.SUR ELSE 0 END) AS " + p[0] + "SUR" + (p[0] == "" ? ", " : " "));
            }
            sb.AppendLine("FROM D11_URI_HD H ");
            sb.AppendLine(" INNER JOIN D12_URI_BD B ON B.KAISYA_CD = H.KAISYA_CD AND B.DATA_NO = H.DATA_NO ");
            sb.AppendLine(" LEFT JOIN C06_DENKU DK ON DK.KAISYA_CD = B.KAISYA_CD AND DK.DENKU_CD = B.DENKU_CD ");
            sb.AppendLine(" LEFT JOIN M32_TOKSK TK ON TK.KAISYA_CD = H.KAISYA_CD AND TK.TOKSK_CD = H.TOKSK_CD ");
            sb.AppendLine(" LEFT JOIN M32_TOKSK SQ ON SQ.KAISYA_CD = H.KAISYA_CD AND SQ.TOKSK_CD = H.SEQSK_CD ");
            sb.AppendLine(" LEFT JOIN M52_HIN HN ON HN.KAISYA_CD = B.KAISYA_CD AND HN.HIN_CD = B.HIN_CD ");
            sb.AppendLine(" LEFT JOIN M51_HIN_BNR HB ON HB.KAISYA_CD = B.KAISYA_CD AND HB.HIN_BNR_KBN = '1' AND HB.HIN_BNR_CD = HN.HIN_BNR_CD1 ");
            sb.AppendLine(" LEFT JOIN M29_TANTO TN ON TN.KAISYA_CD = H.KAISYA_CD AND TN.TAN_CD = H.TAN_CD ");
            sb.AppendLine(" LEFT JOIN M28_BUKA BK ON BK.KAISYA_CD = H.KAISYA_CD AND BK.BUKA_CD = H.BUKA_CD ");
            sb.AppendLine(" LEFT JOIN M20_JIGYOUSYO JG ON JG.KAISYA_CD = H.KAISYA_CD AND JG.JIGYOU_CD = H.JIGYOU_CD ");
            sb.AppendLine("WHERE H.KAISYA_CD = @KAISYA_CD ");
            // Only dates inside one of the two ranges are read, so the CASE sums never see rows
            // outside both.
            sb.AppendLine(" AND (H.DEN_YMD BETWEEN @FR AND @TO OR H.DEN_YMD BETWEEN @ZEN_FR AND @ZEN_TO) ");
            // Details whose document type has ZEIDEN_FL set are dropped. Details with no C06_DENKU
            // match count as 0 and stay.
            sb.AppendLine(" AND ISNULL(DK.ZEIDEN_FL, 0) = 0 ");
            // The parameters go into the caller's list, and the same list must be passed when the
            // query runs. Dates are compared as yyyyMMdd strings.
            PO_Prms.Add(new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd));
            PO_Prms.Add(new SqlParameter("@FR", PI_Fr));
            PO_Prms.Add(new SqlParameter("@TO", PI_To));
            PO_Prms.Add(new SqlParameter("@ZEN_FR", PI_ZenFr));
            PO_Prms.Add(new SqlParameter("@ZEN_TO", PI_ZenTo));
            // A null or "" code adds neither the condition nor @JIGYOU_CD, so all offices are
            // read.
            if (!string.IsNullOrEmpty(PI_JigyouCd))
            {
                sb.AppendLine(" AND H.JIGYOU_CD = @JIGYOU_CD ");
                PO_Prms.Add(new SqlParameter("@JIGYOU_CD", PI_JigyouCd));
            }
            // Grouping by day as well gives one row per code per document date.
            sb.AppendLine("GROUP BY " + grp + (PI_ByDay ? ", H.DEN_YMD" : ""));
            return sb.ToString();
        }

        /// <summary>比率（PI_Val / PI_Base）の表示："12.5%"。PI_Base が 0 なら ""。</summary>
        private static string RateText(decimal PI_Val, decimal PI_Base)
        {
            if (PI_Base == 0m)
            {
                return "";
            }
            // 125 over 1000 gives 12.5, shown as "12.5%". 1 over 3 gives 33.333…, rounded to
            // "33.3%".
            return Math.Round(PI_Val / PI_Base * 100m, 1, MidpointRounding.AwayFromZero).ToString("0.0", CultureInfo.InvariantCulture) + "%";
        }

        private static string KinText(decimal PI_Val)
        {
            // Thousands separators and no decimals, so 1234567 becomes "1,234,567".
            return PI_Val.ToString("#,##0", CultureInfo.InvariantCulture);
        }

        private static string ErrText(Exception ex)
        {
            // Frame 1 is the method that called ErrText, so the text names the GetData method that
            // caught the exception.
            System.Reflection.MethodBase m = new System.Diagnostics.StackTrace().GetFrame(1).GetMethod();
            return ex.Message + "\r\n\r\n" + m.ReflectedType.ToString() + "\r\n" + m.Name;
        }

        /// <summary>
        /// 順位表のデータを PO_Ds の 1 表に入れる。列は JUNI（その他・合計の行は DBNull）、GRP_CD、GRP_RM、KIKAKU、
        /// KOUMOKU_SEL（選んだ項目）、KOUSEIHI・RUIKEIHI・NOBIRITU（"12.5%" の形の文字）、KOUMOKU_ZEN（前年）、
        /// KOUMOKU_HOJO（売上金額なら粗利金額、ほかは売上金額）。上位件数を指定すると残りは「その他」の 1 行（GRP_RM は
        /// 件数）にまとめる。最後の行は合計（GRP_CD "合計"、GRP_RM ""）。行がなければ空の表。0、または -255（PO_ErrMsg）。
        /// </summary>
        public static int GetData_Juni(ref DataSet PO_Ds, ref string PO_ErrMsg)
        {
            try
            {
                PO_ErrMsg = "";
                Joken jk = MDL_LU41_Main.m_Joken;
                List<SqlParameter> prms = new List<SqlParameter>();
                // One query covers both periods, and with by-day off it returns one row per code.
                string sql = MakeSqlUri(jk.KikanFr, jk.KikanTo, jk.SubJokenJuni.KikanFr_Zen, jk.SubJokenJuni.KikanTo_Zen, false, jk.SubJokenJuni.DenJigyouCd, prms);
                DataSet dsWk = new DataSet();
                // A negative result means the read failed, and the connection's own message is
                // added to PO_ErrMsg.
                if (FK01.gcnnMain.ExecuteAdapter(sql, ref dsWk, "URI", prms.ToArray()) < 0)
                {
                    PO_ErrMsg = "売上データの読込みに失敗しました\r\n" + FK01.gcnnMain.ErrMsg;
                    return -255;
                }
                string sel = jk.SubJokenJuni.Koumoku == JuniKoumoku.Ara ? "ARA" : jk.SubJokenJuni.Koumoku == JuniKoumoku.Sur ? "SUR" : "URI";
                // The extra column holds gross profit when ranking sales, and sales in every other
                // case.
                string hojo = jk.SubJokenJuni.Koumoku == JuniKoumoku.Uri ? "ARA" : "URI";

                DataTable dt = new DataTable("JUNI");
                dt.Columns.Add("JUNI", typeof(int));
                foreach (string c in new[] { "GRP_CD", "GRP_RM", "KIKAKU" }) dt.Columns.Add(c, typeof(string));
                dt.Columns.Add("KOUMOKU_SEL", typeof(decimal));
                foreach (string c in new[] { "KOUSEIHI", "RUIKEIHI", "NOBIRITU" }) dt.Columns.Add(c, typeof(string));
                dt.Columns.Add("KOUMOKU_ZEN", typeof(decimal));
                dt.Columns.Add("KOUMOKU_HOJO", typeof(decimal));
                // The table is added before any rows, so an empty result still gives back the JUNI
                // table with all its columns.
                PO_Ds.Tables.Add(dt);

                // With Jogai_0 set, rows whose current value is 0 are dropped. Equal values are
                // sorted by code in ordinal order, so their order is fixed.
                List<DataRow> rows = dsWk.Tables["URI"].Rows.Cast<DataRow>()
                    .Where(r => !jk.SubJokenJuni.Jogai_0 || (decimal)r[sel] != 0m)
                    .OrderByDescending(r => (decimal)r[sel]).ThenBy(r => Convert.ToString(r["GRP_CD"]), StringComparer.Ordinal).ToList();
                if (rows.Count == 0)
                {
                    return 0;
                }
                // total covers every kept row, not only the shown ones, so the shares of the top
                // rows alone can stay below 100%.
                decimal total = rows.Sum(r => (decimal)r[sel]);
                // The count is capped at the number of rows, so a top count of 10 with 4 rows
                // shows 4.
                int shown = jk.SubJokenJuni.TopKensu > 0 ? Math.Min(jk.SubJokenJuni.TopKensu, rows.Count) : rows.Count;
                decimal ruikei = 0m;
                int juni = 0;
                for (int i = 0; i < shown; i++)
                {
                    decimal v = (decimal)rows[i][sel];
                    // 同じ値は同じ順位（1, 2, 2, 4 …）
                    if (i == 0 || v != (decimal)rows[i - 1][sel])
                    {
                        // For values 500, 300, 300, 100, the second 300 keeps rank 2 and the 100
                        // gets rank 4.
                        juni = i + 1;
                    }
                    ruikei += v;
                    // KOUSEIHI is the row's share of total, RUIKEIHI is the running share, and
                    // NOBIRITU is the current value over its prior-year value. With a total of
                    // 1000 and values 500 and 300, the shares are 50.0% and 30.0% and the running
                    // shares are 50.0% and 80.0%. A prior-year value of 0 gives "".
                    dt.Rows.Add(juni, rows[i]["GRP_CD"], rows[i]["GRP_RM"], rows[i]["KIKAKU"], v, RateText(v, total), RateText(ruikei, total),
                        RateText(v, (decimal)rows[i]["ZEN_" + sel]), rows[i]["ZEN_" + sel], rows[i][hojo]);
                }
                // The others row is added for any positive top count. When nothing remains it
                // reads "0件", holds zeros and leaves RUIKEIHI "".
                if (jk.SubJokenJuni.TopKensu > 0)
                {
                    // 上位件数より後の行は「その他」にまとめる（GRP_RM はその件数）
                    List<DataRow> rest = rows.Skip(shown).ToList();
                    decimal v = rest.Sum(r => (decimal)r[sel]);
                    decimal zenRest = rest.Sum(r => (decimal)r["ZEN_" + sel]);
                    // The running share after the remaining rows reaches total, so RUIKEIHI is
                    // "100.0%" when total is not 0.
                    dt.Rows.Add(DBNull.Value, "その他", rest.Count + "件", "", v, RateText(v, total), rest.Count == 0 ? "" : RateText(total, total),
                        RateText(v, zenRest), zenRest, rest.Sum(r => (decimal)r[hojo]));
                }
                decimal zen = rows.Sum(r => (decimal)r["ZEN_" + sel]);
                // KOUSEIHI here is "100.0%", or "" when total is 0, which can happen when Jogai_0
                // is off and every value is 0.
                dt.Rows.Add(DBNull.Value, "合計", "", "", total, RateText(total, total), "", RateText(total, zen), zen, rows.Sum(r => (decimal)r[hojo]));
                return 0;
            }
            catch (Exception ex)
            {
                PO_ErrMsg = ErrText(ex);
                return -255;
            }
        }

        /// <summary>
        /// 推移表のデータを PO_Ds の 1 表に入れる。列は BNR_CD・BNR_NM（""）、CD、RM、URI_ARA_NM（売上金額・粗利金額）、
        /// KOUMOKU_NM、TUKI_1～TUKI_n（n は月度数）、GOUKEI、HEIKIN で、すべて表示用の文字。コードごとに、選んだ項目ごとの
        /// 当年実績・前年実績・前年比・当期累計（期首からの累計）・前年累計の 5 行。最後のブロックは合計。0、または -255。
        /// </summary>
        public static int GetData_Suii(ref DataSet PO_Ds, ref string PO_ErrMsg)
        {
            try
            {
                PO_ErrMsg = "";
                Joken jk = MDL_LU41_Main.m_Joken;
                typJokenSuii su = jk.SubJokenSuii;
                // With no months, indexing cnt-1 below throws, and the catch returns -255.
                int cnt = su.monSimYmd.Count;
                // 月度の始まり（前月度の締日の翌日）と期首（keikaTukisu か月前の締日の翌日）。前年は年の数字だけを 1 つ引く
                string[] fr = new string[cnt], kisyu = new string[cnt], zenFr = new string[cnt], zenKisyu = new string[cnt];
                for (int i = 0; i < cnt; i++)
                {
                    // fr is where the month starts. kisyu is where its cumulative range starts,
                    // keikaTukisu months back.
                    fr[i] = MonthStart(su.monSimYmd[i], 1);
                    kisyu[i] = MonthStart(su.monSimYmd[i], su.keikaTukisu[i]);
                    if (fr[i] == null || kisyu[i] == null)
                    {
                        PO_ErrMsg = "月次締切日の算出に失敗しました";
                        return -255;
                    }
                    // The prior-year ranges keep the same month and day, one year earlier.
                    zenFr[i] = ZenYmd(fr[i]);
                    zenKisyu[i] = ZenYmd(kisyu[i]);
                }
                List<SqlParameter> prms = new List<SqlParameter>();
                // The query runs from the earliest cumulative start to the last closing date, and
                // the prior-year range is built the same way. It groups by day and reads all
                // offices.
                string sql = MakeSqlUri(kisyu.Min(), su.monSimYmd[cnt - 1], zenKisyu.Min(), su.zenSimYmd[cnt - 1], true, "", prms);
                DataSet dsWk = new DataSet();
                if (FK01.gcnnMain.ExecuteAdapter(sql, ref dsWk, "URI", prms.ToArray()) < 0)
                {
                    PO_ErrMsg = "売上データの読込みに失敗しました\r\n" + FK01.gcnnMain.ErrMsg;
                    return -255;
                }

                // Items keep the order URI then ARA. With neither flag set, no code gets any rows.
                List<string> items = new List<string>();
                if (su.KoumokuUri) items.Add("URI");
                if (su.KoumokuAra) items.Add("ARA");
                // コード → 項目 → [今年の月度, 前年の月度, 今年の累計, 前年の累計]
                SortedDictionary<string, decimal[][]> codes = new SortedDictionary<string, decimal[][]>(StringComparer.Ordinal);
                // A code's name is taken from its first row.
                Dictionary<string, string> names = new Dictionary<string, string>();
                foreach (DataRow r in dsWk.Tables["URI"].Rows)
                {
                    string cd = Convert.ToString(r["GRP_CD"]);
                    if (!codes.ContainsKey(cd))
                    {
                        // Each item has four arrays of cnt months: item*4 is current months, +1 is
                        // prior-year months, +2 is current cumulative and +3 is prior-year
                        // cumulative.
                        codes[cd] = Enumerable.Range(0, items.Count * 4).Select(x => new decimal[cnt]).ToArray();
                        names[cd] = (string)r["GRP_RM"];
                    }
                    // Ordinal comparison works here because the dates are fixed-width yyyyMMdd
                    // digit strings.
                    string ymd = (string)r["DEN_YMD"];
                    for (int k = 0; k < items.Count; k++)
                    {
                        decimal cur = (decimal)r[items[k]], zen = (decimal)r["ZEN_" + items[k]];
                        for (int i = 0; i < cnt; i++)
                        {
                            // A day adds to every range that holds it, and the cumulative ranges
                            // overlap. Say month 1 runs from 20240401 to 20240430 and month 2's
                            // cumulative range runs from 20240401 to 20240531. Then a sale on
                            // 20240415 counts in month 1 and also in month 2's cumulative.
                            if (string.CompareOrdinal(ymd, fr[i]) >= 0 && string.CompareOrdinal(ymd, su.monSimYmd[i]) <= 0) codes[cd][k * 4][i] += cur;
                            if (string.CompareOrdinal(ymd, zenFr[i]) >= 0 && string.CompareOrdinal(ymd, su.zenSimYmd[i]) <= 0) codes[cd][k * 4 + 1][i] += zen;
                            if (string.CompareOrdinal(ymd, kisyu[i]) >= 0 && string.CompareOrdinal(ymd, su.monSimYmd[i]) <= 0) codes[cd][k * 4 + 2][i] += cur;
                            if (string.CompareOrdinal(ymd, zenKisyu[i]) >= 0 && string.CompareOrdinal(ymd, su.zenSimYmd[i]) <= 0) codes[cd][k * 4 + 3][i] += zen;
                        }
                    }
                }

                // Syukei is the index into these seven labels, which follow the enum order.
                DataTable dt = new DataTable(new[] { "得意先別", "請求先別", "商品別", "商品分類１別", "担当者別", "部課別", "事業所別" }[(int)jk.Syukei]);
                foreach (string c in new[] { "BNR_CD", "BNR_NM", "CD", "RM", "URI_ARA_NM", "KOUMOKU_NM" }) dt.Columns.Add(c, typeof(string));
                for (int i = 1; i <= cnt; i++) dt.Columns.Add("TUKI_" + i, typeof(string));
                dt.Columns.Add("GOUKEI", typeof(string));
                dt.Columns.Add("HEIKIN", typeof(string));
                PO_Ds.Tables.Add(dt);

                decimal[][] sum = Enumerable.Range(0, items.Count * 4).Select(x => new decimal[cnt]).ToArray();
                foreach (KeyValuePair<string, decimal[][]> c in codes)
                {
                    // Only the current and prior-year monthly arrays are checked, so cumulative
                    // values alone never keep a code.
                    if (su.Jogai_All0 && c.Value.Where((a, x) => x % 4 < 2).All(a => a.All(d => d == 0m)))
                    {
                        continue;
                    }
                    AddSuiiRows(dt, c.Key, names[c.Key], items, c.Value);
                    // Only codes that are kept go into the total, so the total matches the listed
                    // blocks.
                    for (int x = 0; x < sum.Length; x++)
                    {
                        for (int i = 0; i < cnt; i++) sum[x][i] += c.Value[x][i];
                    }
                }
                // The total block is written only when at least one code block was written.
                if (dt.Rows.Count > 0)
                {
                    AddSuiiRows(dt, "", "合計", items, sum);
                }
                return 0;
            }
            catch (Exception ex)
            {
                PO_ErrMsg = ErrText(ex);
                return -255;
            }
        }

        /// <summary>締日 PI_SimYmd の月度から PI_Months か月分さかのぼった始まりの日（その前の締日の翌日）。失敗は null。</summary>
        private static string MonthStart(string PI_SimYmd, int PI_Months)
        {
            string prev = "";
            // AddMonths moves a month-end day to the end of the shorter month, so 20240531 back 1
            // month gives 20240430. FK01_CalcMonSimYmd puts the closing date for that date into
            // prev, and a non-zero result means it failed.
            DateTime d = DateTime.ParseExact(PI_SimYmd, "yyyyMMdd", CultureInfo.InvariantCulture).AddMonths(-PI_Months);
            if (FK01.FK01_CalcMonSimYmd(d.ToString("yyyyMMdd", CultureInfo.InvariantCulture), ref prev) != 0)
            {
                return null;
            }
            // The start is the day after that closing date. If the closing date were 20240430, the
            // start would be 20240501.
            return DateTime.ParseExact(prev, "yyyyMMdd", CultureInfo.InvariantCulture).AddDays(1).ToString("yyyyMMdd", CultureInfo.InvariantCulture);
        }

        private static string ZenYmd(string PI_Ymd)
        {
            // Only the first four digits change, so "20240415" becomes "20230415".
            return (int.Parse(PI_Ymd.Substring(0, 4)) - 1).ToString("0000") + PI_Ymd.Substring(4);
        }

        /// <summary>1 コードの行：項目ごとに当年実績・前年実績・前年比・当期累計・前年累計（月度ごと、合計、月平均）</summary>
        private static void AddSuiiRows(DataTable PO_Dt, string PI_Cd, string PI_Rm, List<string> PI_Items, decimal[][] PI_Vals)
        {
            string[] nm = { "当年実績", "前年実績", "前年比", "当期累計", "前年累計" };
            int cnt = PI_Vals[0].Length;
            for (int k = 0; k < PI_Items.Count; k++)
            {
                // The slots are read in the same order GetData_Suii filled them in.
                decimal[] cur = PI_Vals[k * 4], zen = PI_Vals[k * 4 + 1], ruiCur = PI_Vals[k * 4 + 2], ruiZen = PI_Vals[k * 4 + 3];
                for (int n = 0; n < 5; n++)
                {
                    DataRow r = PO_Dt.NewRow();
                    r["BNR_CD"] = "";
                    r["BNR_NM"] = "";
                    r["CD"] = PI_Cd;
                    r["RM"] = PI_Rm;
                    r["URI_ARA_NM"] = PI_Items[k] == "URI" ? "売上金額" : "粗利金額";
                    r["KOUMOKU_NM"] = nm[n];
                    for (int i = 0; i < cnt; i++)
                    {
                        // Rows 0, 1, 3 and 4 show amounts, and row 2 shows the current value over
                        // the prior-year value for each month.
                        r["TUKI_" + (i + 1)] = n == 0 ? KinText(cur[i]) : n == 1 ? KinText(zen[i]) : n == 2 ? RateText(cur[i], zen[i]) : n == 3 ? KinText(ruiCur[i]) : KinText(ruiZen[i]);
                    }
                    // 合計・月平均は実績の行だけ、前年比は合計どうしの比、累計は最後の月度の値
                    r["GOUKEI"] = n == 0 ? KinText(cur.Sum()) : n == 1 ? KinText(zen.Sum()) : n == 2 ? RateText(cur.Sum(), zen.Sum()) : n == 3 ? KinText(ruiCur[cnt - 1]) : KinText(ruiZen[cnt - 1]);
                    // The monthly average is rounded to a whole number, so 1000 over 3 months
                    // gives "333". The ratio and cumulative rows have no average.
                    r["HEIKIN"] = n == 0 ? KinText(Math.Round(cur.Sum() / cnt, 0, MidpointRounding.AwayFromZero)) : n == 1 ? KinText(Math.Round(zen.Sum() / cnt, 0, MidpointRounding.AwayFromZero)) : "";
                    PO_Dt.Rows.Add(r);
                }
            }
        }
    }
}

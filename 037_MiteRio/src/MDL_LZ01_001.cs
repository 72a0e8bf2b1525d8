/*
 * Builds the data for the stock in/out detail report. One SQL query reads the ledger rows of slip
 * class 7 for the logged-in company, splits each signed quantity and amount into an in side and an
 * out side, and groups them by up to three chosen sort keys. SetOtherValue then walks the sorted
 * rows once: it reformats date keys, inserts subtotal rows where a higher key changes and appends
 * the closing totals. Both steps read the shared conditions in MDL_LZ01_Main.m_Joken, so these
 * must be set before GetGokeiData runs. The row loop reports progress and watches for cancel
 * through MDL_LZ01_Main.m_frmSyori.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Text;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 入出庫明細表のデータ：入出庫伝票（D41_NYUSYU_HD の伝票の明細 D42 が在庫台帳 R31_SOUKO_HIN に
    /// 伝票分類 7 で記帳した行）を並べ替え１～３ごとに入庫・出庫の数量と金額に集計し、計の行と会社計の行を
    /// 加える（商品振替明細表 TransferReport.GetGokeiData と同じ形）。
    /// </summary>
    public static class MDL_LZ01_001
    {
        /// <summary>集計の条件（空は条件なし）</summary>
        public struct Joken
        {
            public string YmdFr;        // 入出庫日From
            public string YmdTo;        // 入出庫日To
            public string SoukoCd;      // 倉庫
            public string HinCdFr;      // 商品From
            public string HinCdTo;      // 商品To
            /// <summary>
            /// Index 0 is unused. Indexes 1 to 3 hold sort key names, which take effect only when
            /// they equal a name in column 0 of C_KEYS, and "" means no key at that level.
            /// </summary>
            public string[] Key;        // 並べ替え順（1～3）
            public bool KaiPage;        // 並べ替え１で改ページ

            public void Initialize()
            {
                YmdFr = "";
                YmdTo = "";
                SoukoCd = "";
                HinCdFr = "";
                HinCdTo = "";
                Key = new string[] { "", "倉庫", "商品", "" };
                KaiPage = false;
            }
        }

        /// <summary>並べ替えの項目：名前、コードの式、名前の式（"" は名前なし）</summary>
        private static readonly string[,] C_KEYS = {
            { "倉庫", "R.SOUKO_CD", "ISNULL(SO.SOUKO_RM, ' ')" },
            { "商品", "R.HIN_CD", "ISNULL(HN.HIN_RM, ' ')" },
            { "入出庫日", "R.INOUT_YMD", "" },
            { "伝票No", "RIGHT('         ' + CAST(H.DEN_NO AS varchar), 9)", "" },
            { "伝区", "R.DENKU_CD", "ISNULL(DN.DENKU_RM, ' ')" },
            { "担当者", "H.TAN_CD", "ISNULL(TN.TAN_RM, ' ')" } };

        /// <summary>並べ替えのコンボ：１は必ず選び、２・３は空も選べる</summary>
        public static void SetSortCombo(Ctl_GcColorCombo PO_Combo1, Ctl_GcColorCombo PO_Combo2, Ctl_GcColorCombo PO_Combo3)
        {
            Ctl_GcColorCombo[] cbos = { PO_Combo1, PO_Combo2, PO_Combo3 };
            for (int i = 0; i < 3; i++)
            {
                cbos[i].Items.Clear();
                // Combos 2 and 3 get an empty first entry, so with SelectedIndex 0 they start as
                // no key, while combo 1 starts on 倉庫, the first name in C_KEYS.
                if (i != 0) cbos[i].AddList("", "");
                // Text and value are both the key name, which MakeGokeiSQL later matches against
                // column 0 of C_KEYS.
                for (int k = 0; k < C_KEYS.GetLength(0); k++) cbos[i].AddList(C_KEYS[k, 0], C_KEYS[k, 0]);
                cbos[i].SelectedIndex = 0;
            }
        }

        /// <summary>
        /// 集計（KEY_KEI_FL, KEY1～3_CD/NM, SUR_NYU, SUR_SYU, TARGET_KIN_NYU, TARGET_KIN_SYU）を PO_ds に。
        /// 0、エラー・中止は -255（PO_ErrMsg）。
        /// </summary>
        public static int GetGokeiData(ref DataSet PO_ds, ref string PO_ErrMsg)
        {
            int ret = -255;
            try
            {
                PO_ErrMsg = "";
                List<SqlParameter> prms = new List<SqlParameter>();
                // A new parameter list is made for each call because MakeGokeiSQL appends
                // @KAISYA_CD and the condition parameters to it, so the SQL and its parameters
                // come from the same call.
                if (FK01.gcnnMain.ExecuteAdapter(MakeGokeiSQL(prms), ref PO_ds, "", prms.ToArray()) < 0)
                {
                    PO_ErrMsg = "入出庫データの読み込みに失敗しました" + "\r\n" + FK01.gcnnMain.ErrMsg;
                    return ret;
                }
                // 小計や計を表示する処理
                if (PO_ds.Tables[0].Rows.Count > 0)
                {
                    // SetOtherValue runs only when rows came back, so an empty result gets no
                    // subtotal or company total rows. Its -255 covers both errors and cancel, with
                    // PO_ErrMsg already set.
                    if (SetOtherValue(PO_ds.Tables[0], ref PO_ErrMsg) < 0) return ret;
                }
                ret = 0;
            }
            catch (Exception ex)
            {
                // GetFrame(0) is this method, so the message names this class and method after the
                // exception text.
                StackFrame sf = new StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType + "\r\n" + sf.GetMethod().Name;
            }
            return ret;
        }

        /// <summary>集計の SQL（条件は PO_Params に）</summary>
        public static string MakeGokeiSQL(List<SqlParameter> PO_Params)
        {
            Joken jk = MDL_LZ01_Main.m_Joken;
            StringBuilder sql = new StringBuilder();
            sql.AppendLine("SELECT 0 AS KEY_KEI_FL, A.KEY1_CD, A.KEY1_NM, A.KEY2_CD, A.KEY2_NM, A.KEY3_CD, A.KEY3_NM, ");
            sql.AppendLine(" SUM(A.SUR_NYU) AS SUR_NYU, SUM(A.SUR_SYU) AS SUR_SYU, SUM(A.KIN_NYU) AS TARGET_KIN_NYU, SUM(A.KIN_SYU) AS TARGET_KIN_SYU ");
            sql.AppendLine("FROM (SELECT ");
            for (int i = 1; i <= 3; i++)
            {
                // A level with no key, or with a name not in C_KEYS, keeps the constant ' ' for
                // both columns, so grouping on it splits nothing. A key with no name expression,
                // such as 入出庫日, keeps ' ' as its name.
                string cd = "' '", nm = "' '";
                for (int k = 0; k < C_KEYS.GetLength(0); k++)
                {
                    if (C_KEYS[k, 0] != jk.Key[i]) continue;
                    // The code expression is the group and sort column, so 伝票No is padded to nine
                    // characters: DEN_NO 42 becomes '       42' and sorts before '      105', as a
                    // number would.
                    cd = C_KEYS[k, 1];
                    if (C_KEYS[k, 2] != "") nm = C_KEYS[k, 2];
                }
                sql.AppendLine(" " + cd + " AS KEY" + i + "_CD, " + nm + " AS KEY" + i + "_NM, ");
            }
            // 台帳の数量・金額は在庫の増減の符号つき：増えた行が入庫、減った行が出庫
            sql.AppendLine(" (CASE WHEN R.SUR > 0 THEN R.SUR ELSE 0 END) AS SUR_NYU, ");
            sql.AppendLine(" (CASE WHEN R.SUR < 0 THEN -R.SUR ELSE 0 END) AS SUR_SYU, ");
            sql.AppendLine(" (CASE WHEN R.SUR > 0 THEN R.ZEIOFF ELSE 0 END) AS KIN_NYU, ");
            // Example: SUR -5 with ZEIOFF -1000 gives SUR_SYU 5 and KIN_SYU 1000, with zero on the
            // in side. A row with SUR 0 adds nothing to any of the four sums.
            sql.AppendLine(" (CASE WHEN R.SUR < 0 THEN -R.ZEIOFF ELSE 0 END) AS KIN_SYU ");
            sql.AppendLine(" FROM R31_SOUKO_HIN AS R ");
            // INNER JOIN keeps only ledger rows that have a slip header. The master joins are
            // LEFT, so a missing name becomes ' ' through ISNULL instead of dropping the row.
            sql.AppendLine(" INNER JOIN D41_NYUSYU_HD AS H ON H.DATA_NO = R.DATA_NO AND H.KAISYA_CD = R.KAISYA_CD ");
            sql.AppendLine(" LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = R.HIN_CD AND HN.KAISYA_CD = R.KAISYA_CD ");
            sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO ON SO.SOUKO_CD = R.SOUKO_CD AND SO.KAISYA_CD = R.KAISYA_CD ");
            sql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = R.KAISYA_CD ");
            sql.AppendLine(" LEFT JOIN C06_DENKU AS DN ON DN.DENKU_CD = R.DENKU_CD AND DN.KAISYA_CD = R.KAISYA_CD ");
            sql.AppendLine(" WHERE R.DEN_BNR_CD = '7' AND R.KAISYA_CD = @KAISYA_CD ");
            PO_Params.Add(new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd));
            // Bounds are inclusive, so setting only HinCdFr keeps every product from that code
            // upward.
            AddJoken(sql, PO_Params, "R.INOUT_YMD >= @YMD_FR", "@YMD_FR", jk.YmdFr);
            AddJoken(sql, PO_Params, "R.INOUT_YMD <= @YMD_TO", "@YMD_TO", jk.YmdTo);
            AddJoken(sql, PO_Params, "R.SOUKO_CD = @SOUKO_CD", "@SOUKO_CD", jk.SoukoCd);
            AddJoken(sql, PO_Params, "R.HIN_CD >= @HIN_CD_FR", "@HIN_CD_FR", jk.HinCdFr);
            AddJoken(sql, PO_Params, "R.HIN_CD <= @HIN_CD_TO", "@HIN_CD_TO", jk.HinCdTo);
            sql.AppendLine(") AS A ");
            // One row comes out per key combination. Ordering by the codes lets SetOtherValue find
            // key changes by comparing each row with the current totals.
            sql.AppendLine("GROUP BY KEY1_CD, KEY1_NM, KEY2_CD, KEY2_NM, KEY3_CD, KEY3_NM ");
            sql.AppendLine("ORDER BY KEY1_CD ASC, KEY2_CD ASC, KEY3_CD ASC ");
            return sql.ToString();
        }

        private static void AddJoken(StringBuilder PO_Sql, List<SqlParameter> PO_Params, string PI_Cond, string PI_Name, string PI_Value)
        {
            // Null or empty means no condition, so neither the AND clause nor the parameter is
            // added. PI_Name must match the name inside PI_Cond.
            if (string.IsNullOrEmpty(PI_Value)) return;
            PO_Sql.AppendLine(" AND " + PI_Cond + " ");
            PO_Params.Add(new SqlParameter(PI_Name, PI_Value));
        }

        /// <summary>
        /// 並べ替え２・３があれば、並べ替え１（と２）が変わる所に計の行（KEY_KEI_FL 1、名前は「計」）を入れ、
        /// 最後に会社計の行を加える。日付のキーは yyyy/MM/dd にする。
        /// </summary>
        private static int SetOtherValue(DataTable PO_dt, ref string PO_ErrMsg)
        {
            int ret = -255;
            Joken jk = MDL_LZ01_Main.m_Joken;
            // kei3 totals the current sort-1 and sort-2 pair, kei2 the current sort-1 value, and
            // kei1 the whole company.
            GoukeiStruct kei3 = new GoukeiStruct();
            GoukeiStruct kei2 = new GoukeiStruct();
            GoukeiStruct kei1 = new GoukeiStruct();
            kei3.Initialize();
            kei2.Initialize();
            kei1.Initialize();
            try
            {
                int i = 0;
                // A while loop is used because subtotal rows are inserted into the table being
                // walked, which raises Rows.Count and shifts the current row.
                while (i < PO_dt.Rows.Count)
                {
                    DataRow row = PO_dt.Rows[i];
                    for (int j = 1; j <= 3; j++)
                    {
                        if (jk.Key[j] != "入出庫日") continue;
                        // Dates are reformatted before the key comparisons below, so the totals
                        // and their rows carry the formatted value. A blank date becomes ' '.
                        string ymd = Convert.ToString(row["KEY" + j + "_CD"]).Trim();
                        row["KEY" + j + "_CD"] = ymd == "" ? " " : Com06.Com06_DayFmt(ymd);
                    }
                    if (jk.Key[3] != "")
                    {
                        // The sort-3 subtotal closes when sort 1 or sort 2 changes. It is checked
                        // before the sort-2 subtotal, so when sort 1 changes the inner subtotal
                        // row lands above the outer one.
                        if (Convert.ToString(row["KEY1_CD"]) != kei3.Key1Cd || Convert.ToString(row["KEY2_CD"]) != kei3.Key2Cd)
                        {
                            if (i != 0)
                            {
                                DataRow kei = PO_dt.NewRow();
                                kei3.SetDataRow(2, kei);
                                // InsertAt(i) puts the subtotal before the current row, and i++
                                // moves back onto that row. Example: with rows A1, A2, B1, the
                                // change at B1 (i 2) puts the subtotal at 2, and B1 and i both
                                // become 3.
                                PO_dt.Rows.InsertAt(kei, i);
                                i++;
                            }
                            kei3.Initialize(Convert.ToString(row["KEY1_CD"]), Convert.ToString(row["KEY1_NM"]), Convert.ToString(row["KEY2_CD"]), Convert.ToString(row["KEY2_NM"]));
                        }
                        kei3.SetValueFromDataRow(row);
                    }
                    if (jk.Key[2] != "")
                    {
                        if (Convert.ToString(row["KEY1_CD"]) != kei2.Key1Cd)
                        {
                            if (i != 0)
                            {
                                DataRow kei = PO_dt.NewRow();
                                kei2.SetDataRow(1, kei);
                                PO_dt.Rows.InsertAt(kei, i);
                                i++;
                            }
                            kei2.Initialize(Convert.ToString(row["KEY1_CD"]), Convert.ToString(row["KEY1_NM"]));
                        }
                        kei2.SetValueFromDataRow(row);
                    }
                    // Only detail rows reach this line, because i is moved past each inserted
                    // subtotal.
                    kei1.SetValueFromDataRow(row);
                    i++;
                    MDL_LZ01_Main.m_frmSyori.SetBarValue(PO_dt.Rows.Count, 0, i);
                    // DoEvents lets the processing form repaint and take a cancel click between
                    // rows. On cancel the table is left partly totalled and -255 is returned.
                    Application.DoEvents();
                    if (MDL_LZ01_Main.m_frmSyori.CancelClicked)
                    {
                        PO_ErrMsg = "処理を中止しました。";
                        return ret;
                    }
                }
                if (jk.Key[3] != "")
                {
                    // The last groups never meet a key change, so their subtotals are appended
                    // here, sort 3 first. The values follow the SELECT column order: flag, KEY1 to
                    // KEY3 code and name, then the four sums.
                    PO_dt.Rows.Add(1, kei3.Key1Cd, kei3.Key1Nm, kei3.Key2Cd, "計", "", "", kei3.SurNyu, kei3.SurSyu, kei3.KinNyu, kei3.KinSyu);
                }
                if (jk.Key[2] != "")
                {
                    PO_dt.Rows.Add(1, kei2.Key1Cd, "計", "", "", "", "", kei2.SurNyu, kei2.SurSyu, kei2.KinNyu, kei2.KinSyu);
                }
                // The company total row keeps flag 0 and carries its label in KEY1_CD.
                PO_dt.Rows.Add(0, "＊" + FK01.gstrKaiRyk + "計＊", "", "", "", "", "", kei1.SurNyu, kei1.SurSyu, kei1.KinNyu, kei1.KinSyu);
                ret = 0;
            }
            catch (Exception ex)
            {
                StackFrame sf = new StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType + "\r\n" + sf.GetMethod().Name;
            }
            return ret;
        }

        /// <summary>計の行の入庫・出庫の数量と金額</summary>
        private struct GoukeiStruct
        {
            public string Key1Cd, Key1Nm, Key2Cd, Key2Nm;
            public decimal SurNyu, SurSyu, KinNyu, KinSyu;

            /// <summary>
            /// The keys given here are what the next key-change check compares against and what
            /// SetDataRow copies. kei2 passes only sort 1, so its sort-2 columns stay "".
            /// </summary>
            public void Initialize(string PI_Key1Cd = "", string PI_Key1Nm = "", string PI_Key2Cd = "", string PI_Key2Nm = "")
            {
                Key1Cd = PI_Key1Cd;
                Key1Nm = PI_Key1Nm;
                Key2Cd = PI_Key2Cd;
                Key2Nm = PI_Key2Nm;
                SurNyu = 0;
                SurSyu = 0;
                KinNyu = 0;
                KinSyu = 0;
            }

            public void SetValueFromDataRow(DataRow PI_Row)
            {
                SurNyu += Convert.ToDecimal(PI_Row["SUR_NYU"]);
                SurSyu += Convert.ToDecimal(PI_Row["SUR_SYU"]);
                KinNyu += Convert.ToDecimal(PI_Row["TARGET_KIN_NYU"]);
                KinSyu += Convert.ToDecimal(PI_Row["TARGET_KIN_SYU"]);
            }

            /// <summary>計の行：PI_KeyNo の名前を「計」に</summary>
            public void SetDataRow(int PI_KeyNo, DataRow PO_Row)
            {
                PO_Row["KEY_KEI_FL"] = 1;
                PO_Row["KEY1_CD"] = Key1Cd;
                // PI_KeyNo 1 labels the sort-1 name 計 for a sort-2 subtotal. PI_KeyNo 2 labels the
                // sort-2 name 計 for a sort-3 subtotal and keeps the sort-1 name.
                PO_Row["KEY1_NM"] = PI_KeyNo == 1 ? "計" : Key1Nm;
                PO_Row["KEY2_CD"] = Key2Cd;
                PO_Row["KEY2_NM"] = PI_KeyNo == 2 ? "計" : Key2Nm;
                PO_Row["KEY3_CD"] = "";
                PO_Row["KEY3_NM"] = "";
                PO_Row["SUR_NYU"] = SurNyu;
                PO_Row["SUR_SYU"] = SurSyu;
                PO_Row["TARGET_KIN_NYU"] = KinNyu;
                PO_Row["TARGET_KIN_SYU"] = KinSyu;
            }
        }
    }
}

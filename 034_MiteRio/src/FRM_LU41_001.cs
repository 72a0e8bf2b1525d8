/*
 * Builds the sales analysis form's ranking charts from m_ds.Tables[0] and writes tab-separated
 * Shift_JIS work files for Excel output. It also loads and saves the form's ranking and trend
 * options in the program ini. SetChartJuni drops empty or 0件 rows from a copy of the table, then
 * binds a two-series column chart and a composition pie chart to it. MakeExcelWkTxt_Juni writes
 * the ranking rows of Tables[0]; MakeExcelWkTxt_Suii writes the rows of every table in m_ds under
 * month-by-month headings. Both export methods share the static progress form
 * MDL_LU41_Main.m_frmSyori, creating it on entry and closing it in finally. Most methods read the
 * conditions in MDL_LU41_Main.m_Joken and return 0 on success or -255 on failure.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.Data;
using System.Drawing;
using System.Text;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;
using GrapeCity.Win.Editors;
using System.Windows.Forms.DataVisualization;
using System.Windows.Forms.DataVisualization.Charting;

namespace MiteRio
{
    #region LU41_001  ： 売上分析表 --- Form
    public partial class FRM_LU41_001 : FRM_COM01_001
    {
        #region 全社順位グラフ(MDL_LU41_Main.m_Joken.SubJokenJuni.Koumoku に基づくグラフ)

        /// <summary>
        /// Rebuilds both charts from a copy of m_ds.Tables[0]. Rows whose GRP_RM is empty or "0件"
        /// are deleted from the copy first, so the Excel export that reads m_ds.Tables[0] later
        /// still writes every row of the screen. Returns 0 on success or -255 with the exception text in PO_ErrMsg.
        /// </summary>
        private int SetChartJuni(ref String PO_ErrMsg)
        {
            // Stays -255 unless both charts are fully built; any exception leaves it unchanged and
            // only fills PO_ErrMsg.
            int functionReturnValue = -255;
            DataTable Tbl = m_ds.Tables[0].Copy();

            try
            {
                PO_ErrMsg = "";

                int i, LastIndex;
                DataTable ClonedTable;
                int Lr = 0;

                // ０件行を除去
                for (i = Tbl.Rows.Count - 1, LastIndex = 0; i >= 0; i--)
                {
                    // i only counts passes, one per original row; Lr is the index actually read,
                    // and it advances only when the row is kept.
                    DataRow Dr = Tbl.Rows[Lr];
                    if (((Conversions.ToString(Dr["GRP_RM"]) == "") | (Conversions.ToString(Dr["GRP_RM"]) == "0件")))
                    {
                        Tbl.Rows[Lr].Delete();
                        // Stepping Lr back cancels the Lr++ below. When Delete takes the row out
                        // of the collection, the row that moved into this index is tested next;
                        // e.g. with rows A(0件), B the first pass deletes A and the second reads B
                        // at index 0.
                        Lr--;
                    }

                    Lr++;
                }


                #region 順位

                // c is a local alias for chrtMain. Series are cleared and DataSource set before
                // any series is added, so the new series bind by column name to the filtered copy.
                Chart c = chrtMain;
                c.BorderSkin.SkinStyle = BorderSkinStyle.Emboss;

                c.Series.Clear();
                c.DataSource = Tbl;

                string wColUri, wColAra;

                wColUri = "";
                wColAra = "";
                // Two passes: w3 = 0 adds the series for the ranking item chosen in the
                // conditions, and w3 = 1 adds its companion. The name pairs are 売上金額/粗利金額 for Uri,
                // 粗利金額/売上金額 for Ara and 売上員数/売上金額 for Sur.
                for (int w3 = 0; w3 <= 1; w3++)
                {
                    if (w3 == 0)
                    {
                        switch (MDL_LU41_Main.m_Joken.SubJokenJuni.Koumoku)
                        {
                            case MDL_LU41_001.JuniKoumoku.Uri:
                                wColUri = "売上金額";
                                break;

                            case MDL_LU41_001.JuniKoumoku.Ara:
                                wColUri = "粗利金額";
                                break;

                            case MDL_LU41_001.JuniKoumoku.Sur:
                                wColUri = "売上員数";
                                break;
                        }
                    }
                    else
                    {
                        switch (MDL_LU41_Main.m_Joken.SubJokenJuni.Koumoku)
                        {
                            case MDL_LU41_001.JuniKoumoku.Uri:
                                wColAra = "粗利金額";
                                break;

                            case MDL_LU41_001.JuniKoumoku.Ara:
                                wColAra = "売上金額";
                                break;

                            case MDL_LU41_001.JuniKoumoku.Sur:
                                wColAra = "売上金額";
                                break;
                        }
                    }

                    // The series name is also its legend text and the key used to find it again
                    // below, so the two names chosen in each case differ.
                    string wColTxt;

                    if (w3 == 0)
                    {
                        wColTxt = wColUri;
                    }
                    else
                    {
                        wColTxt = wColAra;
                    }
                    c.Series.Add(wColTxt);

                    c.Series[wColTxt].ChartType = SeriesChartType.Column;
                    // GRP_RM, the same column the 0件 filter tested, supplies the category labels
                    // on the X axis.
                    c.Series[wColTxt].XValueMember = Tbl.Columns["GRP_RM"].ColumnName;

                    if (w3 == 0)
                    {
                        // The chosen item's values come from KOUMOKU_SEL; the companion series
                        // reads KOUMOKU_HOJO.
                        c.Series[wColTxt].YValueMembers = Tbl.Columns["KOUMOKU_SEL"].ColumnName;
                    }
                    else
                    {
                        c.Series[wColTxt].YValueMembers = Tbl.Columns["KOUMOKU_HOJO"].ColumnName;
                    }
                    // An interval of 1 puts a label under every column instead of letting the axis
                    // skip categories. It is set on each pass, but it applies to the one shared
                    // chart area.
                    c.ChartAreas[0].AxisX.Interval = 1;
                    c.ChartAreas[0].AxisY.LabelStyle.Format = "#,##'";
                }


                // Titles are cleared first so that repeated calls replace the title instead of
                // stacking another one.
                c.Titles.Clear();
                c.Titles.Add("");
                c.Titles[0].Font = new Font("ＭＳ ゴシック", 14, FontStyle.Bold | FontStyle.Underline);
                c.Titles[0].Text = "順位表";

                // After the loop, wColUri names the pass-0 series and wColAra the pass-1 series,
                // so these lookups reach the main and companion series.
                c.Series[wColUri].MarkerStyle = MarkerStyle.None;
                c.Series[wColAra].MarkerStyle = MarkerStyle.None;

                // カラー
                c.Series[wColUri].Color = Color.Crimson;
                // Crimson marks the selected item and Teal the companion item.
                c.Series[wColAra].Color = Color.Teal;

                // DrawingStyle is a custom column property of the chart control; Emboss gives both
                // series the same raised look as the border skin.
                c.Series[wColUri]["DrawingStyle"] = "Emboss";
                c.Series[wColAra]["DrawingStyle"] = "Emboss";
                #endregion
                // Only this local reference is cleared; chrtMain keeps every setting made above.
                c = null;

                #region 構成比
                // Clone copies the schema only. Rows are imported one at a time and KOUSEIHI is
                // edited in the clone, so Tbl is left as it was.
                ClonedTable = Tbl.Clone();

                for (int t = Tbl.Rows.Count - 1, t2 = 0; t2 <= t; t2++)
                {
                    // ImportRow appends, so Rows[t2] is the row just imported. Removing the
                    // percent sign turns e.g. "12.5%" into "12.5", which the pie can read as a
                    // number.
                    ClonedTable.ImportRow(Tbl.Rows[t2]);
                    ClonedTable.Rows[t2]["KOUSEIHI"] = ClonedTable.Rows[t2]["KOUSEIHI"].ToString().Replace("%", "");
                }

                // p is a local alias for chrtShare; it is rebuilt from scratch the same way as the
                // column chart.
                Chart p = chrtShare;
                p.Series.Clear();
                p.DataSource = ClonedTable;

                string wCol;
                // The single pie series is named after the GRP_RM column. It draws one slice per
                // row, labelled by GRP_RM and sized by KOUSEIHI.
                wCol = ClonedTable.Columns["GRP_RM"].ColumnName;

                p.Series.Add(wCol);

                p.Series[wCol].ChartType = SeriesChartType.Pie;
                p.Series[wCol].XValueMember = ClonedTable.Columns["GRP_RM"].ColumnName;
                p.Series[wCol].YValueMembers = ClonedTable.Columns["KOUSEIHI"].ColumnName;
                p.ChartAreas[0].AxisX.Interval = 1;

                // Alpha 150 of 255 keeps each series' RGB and makes it partly transparent. The
                // marker border then takes that same translucent colour.
                foreach (Series s in p.Series)
                {
                    // RGB値の要素にそれぞれアルファ値を追加して半透明にする
                    s.Color = Color.FromArgb(150, s.Color.R, s.Color.G, s.Color.B);

                    // マーカーの色(縁と中心)の設定
                    s.MarkerBorderColor = s.Color;
                    s.MarkerColor = Color.White;
                }

                p.BorderSkin.SkinStyle = BorderSkinStyle.Emboss;

                // The pie is drawn in 3D, and the label and rotation settings below apply to that
                // 3D view.
                p.ChartAreas[0].Area3DStyle.Enable3D = true;

                p.Titles.Clear();
                p.Titles.Add("");
                p.Titles[0].Font = new Font("ＭＳ ゴシック", 14, FontStyle.Bold | FontStyle.Underline);
                p.Titles[0].Text = "構成比";

                // #VALX is the GRP_RM text and #VALY the stripped KOUSEIHI value, so the label
                // shows the percent sign again, e.g. "A(12.5%)".
                p.Series[0].Label = "#VALX(#VALY%)";
                // Labels sit outside the pie with a connector line length of 30. The legend is
                // hidden because each slice already carries its name, and the rotation of -90 sets
                // the 3D view angle.
                p.Series[0]["3DLabelLineSize"] = "30";
                p.Series[0]["PieLabelStyle"] = "Outside";
                p.Legends[0].Enabled = false;
                p.ChartAreas[0].Area3DStyle.Rotation = -90;

                p = null;
                #endregion

                // Reached only after both charts are configured without an exception.
                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                // Frame 0 of a new StackTrace is this method, so the message ends with the
                // declaring type and method name for the user to report.
                StackFrame st = new StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
            }
            return functionReturnValue;
        }

        #endregion

        #region 順位一覧(集計対象:得意先、商品、地区、営業担当者) -- Excel印刷用ワークテキスト作成対応

        private void Chart1_GetToolTipText(object sender, ToolTipEventArgs e)
        {
            // Tooltips are produced only over data points; other chart elements keep whatever text
            // the event already carries.
            if (e.HitTestResult.ChartElementType == ChartElementType.DataPoint)
            {
                int i = e.HitTestResult.PointIndex;
                System.Windows.Forms.DataVisualization.Charting.DataPoint dp = e.HitTestResult.Series.Points[i];
                // The text reads series name, then the point's X label in brackets, then its first
                // Y value formatted by Com06.ToCurrency. On chrtMain the series name is the item
                // heading chosen in SetChartJuni.
                e.Text = string.Format("{0}({1}) : {2}", e.HitTestResult.Series.Name, dp.AxisLabel, Com06.ToCurrency(dp.YValues[0]));
            }
        }

        // +------------------------+
        // | EXCEL出力ボタン時の処理|
        // +------------------------+
        protected override void SubF11Syori()
        {
        }


        /// <summary>
        /// ExcelWorking用のテキストファイル作成
        /// </summary>
        /// <param name="PI_FmtTxtFileNm"></param>
        /// <param name="PO_ErrMsg"></param>
        /// <returns></returns>
        private int MakeExcelWkTxt_Juni(ref string PI_FmtTxtFileNm, ref string PI_FileNm, ref string PO_ErrMsg)
        {
            // Writes m_ds.Tables[0] to a tab-separated Shift_JIS work file. The first line is
            // PI_FileNm, the second holds the grouping label, period, company code and short name,
            // and the third holds the title, the two item headings and a decimal count. One line
            // per data row follows. Returns 0, or -255 with PO_ErrMsg set on an error or a cancel.
            StringBuilder sb = new StringBuilder();
            int functionReturnValue = -255;
            try
            {
                PO_ErrMsg = "";
                DataTable Tbl = m_ds.Tables[0];

                System.Windows.Forms.Form frmOwner = this;
                // The progress form is stored in the shared static MDL_LU41_Main.m_frmSyori. The
                // finally block closes it and resets the field to null on success, error or
                // cancel.
                MDL_LU41_Main.m_frmSyori = new FRM_COM09_001(ref frmOwner, true, new string[] { "データ出力中" });
                // The bar maximum set here is set again to the full row count just before the
                // detail loop; each written row then adds one via CountUp.
                MDL_LU41_Main.m_frmSyori.SetBarValue(Tbl.Rows.Count - 1, 0, 0);

                //データ出力


                using (StreamWriter wr = new StreamWriter(PI_FmtTxtFileNm, false, System.Text.Encoding.GetEncoding("shift_jis")))
                {
                    //  *******
                    //  Header1
                    //  *******

                    wr.WriteLine(PI_FileNm); // 1行目はファイル名（EXCELシートもこれを使用する）

                    // The writer was opened with append set to false, so an existing file at
                    // PI_FmtTxtFileNm is overwritten. sb is emptied before each output line is
                    // built.
                    sb.Length = 0;
                    // If Syukei matches none of these cases, no label is appended and the line
                    // starts with the period.
                    switch (MDL_LU41_Main.m_Joken.Syukei)
                    {
                        case MDL_LU41_001.SyukeiTaisyo.Toksk:

                            sb.Append("得 意 先 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Seqsk:

                            sb.Append("請 求 先 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Hin:

                            sb.Append("商 品 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.HinBnr1:

                            sb.Append("商 品 分 類 １ 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Tanto:

                            sb.Append("担 当 者 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Buka:

                            sb.Append("部 課 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Jigyou:

                            sb.Append("事 業 所 別" + "\t");
                            break;
                    }
                    // KikanFr and KikanTo are converted to integers and formatted with ####/##/##,
                    // so an eight-digit yyyyMMdd value gets a slash after its fourth and sixth
                    // digits. Text that is not numeric throws and ends in the catch.
                    sb.Append("期間: " + Strings.Format(Conversions.ToInteger(MDL_LU41_Main.m_Joken.KikanFr), "####/##/##") + "～" + Strings.Format(Conversions.ToInteger(MDL_LU41_Main.m_Joken.KikanTo), "####/##/##") + "\t");
                    sb.Append(FK01.gstrKaiCd + "\t" + FK01.gstrKaiRyk + "\t");

                    // Every field on the line, including the last one, ends with a tab.
                    wr.WriteLine(sb);

                    //  *******
                    //  Header2
                    //  *******
                    sb.Length = 0;
                    // The field after the two item headings gives the decimal places of the value
                    // columns: 0 for amounts, or FK01.gKetaSUR_SYOSU_DISP when ranking by
                    // quantity.
                    sb.Append(FK01.gstrKIKAKU_TITLE + "\t");
                    switch (MDL_LU41_Main.m_Joken.SubJokenJuni.Koumoku)
                    {
                        case MDL_LU41_001.JuniKoumoku.Uri:

                            sb.Append("売上金額" + "\t" + "粗利金額" + "\t" + "0" + "\t"); // 0=小数点位置
                            break;

                        case MDL_LU41_001.JuniKoumoku.Ara:

                            sb.Append("粗利金額" + "\t" + "売上金額" + "\t" + "0" + "\t"); // 0=小数点位置
                            break;

                        case MDL_LU41_001.JuniKoumoku.Sur:

                            sb.Append("売上数量" + "\t" + "売上金額" + "\t" + Conversions.ToString(FK01.gKetaSUR_SYOSU_DISP) + "\t"); // 小数点位置
                            break;
                    }
                    wr.WriteLine(sb);

                    //  ********
                    //   Detail
                    //  ********

                    MDL_LU41_Main.m_frmSyori.SetBarValue(Tbl.Rows.Count, 0, 0);
                    // t is fixed at Count - 1 when the loop starts, so t2 visits each row index
                    // once. An empty table produces a file with only the three header lines.
                    for (int t = Tbl.Rows.Count - 1, t2 = 0; t2 <= t; t2++)
                    {
                        sb.Length = 0;

                        // A null JUNI leaves the rank cell empty but still writes its tab, so the
                        // later columns stay aligned.
                        if (DBNull.Value.Equals(Tbl.Rows[t2]["JUNI"]))
                        {
                            sb.Append("\t");
                        }
                        else
                        {
                            sb.Append(Conversions.ToString(Tbl.Rows[t2]["JUNI"]) + "\t");
                        }

                        // These ten tab-ended fields are written in a fixed order; inserting or
                        // moving one shifts every later column in the file.
                        sb.Append(Conversions.ToString(Tbl.Rows[t2]["GRP_CD"]) + "\t");
                        sb.Append(Conversions.ToString(Tbl.Rows[t2]["GRP_RM"]) + "\t");
                        sb.Append(Conversions.ToString(Tbl.Rows[t2]["KIKAKU"]) + "\t");
                        sb.Append(Conversions.ToString(Tbl.Rows[t2]["KOUMOKU_SEL"]) + "\t");
                        sb.Append(Conversions.ToString(Tbl.Rows[t2]["KOUSEIHI"]) + "\t");
                        sb.Append(Conversions.ToString(Tbl.Rows[t2]["RUIKEIHI"]) + "\t");
                        sb.Append(Conversions.ToString(Tbl.Rows[t2]["NOBIRITU"]) + "\t");
                        sb.Append(Conversions.ToString(Tbl.Rows[t2]["KOUMOKU_ZEN"]) + "\t");
                        sb.Append(Conversions.ToString(Tbl.Rows[t2]["KOUMOKU_HOJO"]) + "\t");

                        wr.WriteLine(sb);
                        // DoEvents lets the progress form handle a click on its cancel button
                        // between rows; CancelClicked is checked right after.
                        MDL_LU41_Main.m_frmSyori.CountUp(0);
                        System.Windows.Forms.Application.DoEvents();

                        if ((MDL_LU41_Main.m_frmSyori.CancelClicked))
                        {
                            // A cancel returns -255 with this message. The using block still
                            // closes the writer, so the lines written up to that point stay in the
                            // file.
                            PO_ErrMsg = "処理を中止しました。";
                            return functionReturnValue;
                        }
                    }
                }

                functionReturnValue = 0;
            }

            catch (Exception ex)
            {
                StackFrame st = new StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
            }
            finally
            {
                try
                {
                    // Closing is wrapped in its own try, so a failure here cannot change the
                    // result or message already set.
                    if ((MDL_LU41_Main.m_frmSyori != null))
                    {
                        MDL_LU41_Main.m_frmSyori.Close();
                        MDL_LU41_Main.m_frmSyori = null;
                    }
                }
                catch (Exception)
                {
                }
            }

            return functionReturnValue;
        }

        /// <summary>
        /// ExcelWorking用のテキストファイル作成
        /// </summary>
        /// <param name="PI_FmtTxtFileNm"></param>
        /// <param name="PO_ErrMsg"></param>
        /// <returns></returns>
        private int MakeExcelWkTxt_Suii(ref string PI_FmtTxtFileNm, ref string PI_FileNm, ref string PO_ErrMsg)
        {
            // Writes every table in m_ds to a tab-separated Shift_JIS work file. The header gives
            // the file name, then the grouping label, period, company, month count and a 10 or 5.
            // The next line holds the column headings with one per month, and the rows of each
            // table follow in turn. Returns 0, or -255 with PO_ErrMsg set.
            StringBuilder sb = new StringBuilder();
            int functionReturnValue = -255;
            try
            {
                PO_ErrMsg = "";

                System.Windows.Forms.Form frmOwner = this;
                MDL_LU41_Main.m_frmSyori = new FRM_COM09_001(ref frmOwner, true, new string[] { "データ出力中" });
                // Here the bar counts tables rather than rows: the maximum is the table count
                // minus one, and CountUp runs once per finished table.
                MDL_LU41_Main.m_frmSyori.SetBarValue(m_ds.Tables.Count - 1, 0, 0);

                //データ出力


                using (StreamWriter wr = new StreamWriter(PI_FmtTxtFileNm, false, System.Text.Encoding.GetEncoding("shift_jis")))
                {
                    //  *******
                    //  Header1
                    //  *******

                    wr.WriteLine(PI_FileNm); // 1行目はファイル名（EXCELシートもこれを使用する）

                    sb.Length = 0;
                    switch (MDL_LU41_Main.m_Joken.Syukei)
                    {
                        case MDL_LU41_001.SyukeiTaisyo.Toksk:

                            sb.Append("得 意 先 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Seqsk:

                            sb.Append("親 得 意 先 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Hin:

                            sb.Append("商 品 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.HinBnr1:

                            sb.Append("商 品 分 類 １ 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Tanto:

                            sb.Append("担 当 者 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Buka:

                            sb.Append("部 課 別" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Jigyou:

                            sb.Append("事 業 所 別" + "\t");
                            break;
                    }
                    // Substring(0, 4) and Substring(4, 2) take the year and month, so text
                    // starting yyyyMM becomes yyyy年MM月. A period shorter than six characters
                    // throws and is caught below.
                    sb.Append("期間: " + MDL_LU41_Main.m_Joken.KikanFr.Substring(0, 4) + "年" + MDL_LU41_Main.m_Joken.KikanFr.Substring(4, 2) + "月～" + MDL_LU41_Main.m_Joken.KikanTo.Substring(0, 4) + "年" + MDL_LU41_Main.m_Joken.KikanTo.Substring(4, 2) + "月\t");
                    sb.Append(FK01.gstrKaiCd + "\t" + FK01.gstrKaiRyk + "\t");
                    // This month count also sets how many month headings and TUKI_n fields each
                    // later line carries.
                    sb.Append(Conversions.ToString(MDL_LU41_Main.m_Joken.SubJokenSuii.monSimYmd.Count) + "\t");
                    if ((MDL_LU41_Main.m_Joken.SubJokenSuii.KoumokuUri && MDL_LU41_Main.m_Joken.SubJokenSuii.KoumokuAra))
                    {
                        sb.Append(Conversions.ToString(10) + "\t");
                    }
                    else
                    {
                        sb.Append(Conversions.ToString(5) + "\t");
                    }
                    wr.WriteLine(sb);

                    //  *******
                    //  Header2
                    //  *******
                    sb.Length = 0;
                    sb.Append("分類コード" + "\t" + "分類名" + "\t");
                    switch (MDL_LU41_Main.m_Joken.Syukei)
                    {
                        // Toksk falls through to Seqsk, so both use the customer code and name
                        // headings.
                        case MDL_LU41_001.SyukeiTaisyo.Toksk:
                        case MDL_LU41_001.SyukeiTaisyo.Seqsk:

                            sb.Append("得意先コード" + "\t" + "得意先略名" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Hin:

                            sb.Append("商品コード" + "\t" + "商品略名" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.HinBnr1:

                            sb.Append("商品分類コード１" + "\t" + "商品分類名１" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Tanto:

                            sb.Append("担当者コード" + "\t" + "担当者略名" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Buka:

                            sb.Append("部課コード" + "\t" + "部課略名" + "\t");
                            break;

                        case MDL_LU41_001.SyukeiTaisyo.Jigyou:

                            sb.Append("事業所コード" + "\t" + "事業所略名" + "\t");
                            break;
                    }

                    // The blank heading and 項目 sit above the URI_ARA_NM and KOUMOKU_NM fields of
                    // each detail line.
                    sb.Append(" " + "\t" + "項目" + "\t");

                    for (int t = MDL_LU41_Main.m_Joken.SubJokenSuii.monSimYmd.Count - 1, t2 = 0; t2 <= t; t2++)
                    {
                        // Left(…, 4) and Mid(…, 5, 2) take the year and month from each monSimYmd
                        // entry, giving one yyyy年MM月度 heading per month in list order.
                        sb.Append(Strings.Left(MDL_LU41_Main.m_Joken.SubJokenSuii.monSimYmd[t2], 4) + "年" +
                            Strings.Mid(MDL_LU41_Main.m_Joken.SubJokenSuii.monSimYmd[t2], 5, 2) + "月度" + "\t");
                    }

                    sb.Append("合計" + "\t" + "月平均" + "\t");

                    wr.WriteLine(sb);

                    //  ********
                    //   Detail
                    //  ********

                    DataTable Tbl = m_ds.Tables[0];

                    // t is fixed at the table count minus one, so each table in m_ds is written
                    // once, in collection order.
                    for (int t = m_ds.Tables.Count - 1, t2 = 0; t2 <= t; t2++)
                    {
                        // wCd is reset for each table to a start marker, so the first row of every
                        // table normally writes its CD, RM and URI_ARA_NM.
                        string wCd = "あいうえお";
                        Tbl = m_ds.Tables[t2];

                        for (int t3 = Tbl.Rows.Count - 1, t4 = 0; t4 <= t3; t4++)
                        {
                            sb.Length = 0;

                            sb.Append(Conversions.ToString(Tbl.Rows[t4]["BNR_CD"]) + "\t");
                            sb.Append(Conversions.ToString(Tbl.Rows[t4]["BNR_NM"]) + "\t");
                            // A row that repeats the previous CD leaves the code and name cells
                            // blank. For example, a CD sequence A, A, B writes A's code on the
                            // first line, blanks on the second and B's code on the third.
                            if (Strings.StrComp(wCd, Conversions.ToString(Tbl.Rows[t4]["CD"])) != 0)
                            {
                                sb.Append(Conversions.ToString(Tbl.Rows[t4]["CD"]) + "\t");
                                sb.Append(Conversions.ToString(Tbl.Rows[t4]["RM"]) + "\t");
                                sb.Append(Conversions.ToString(Tbl.Rows[t4]["URI_ARA_NM"]) + "\t");
                                wCd = Conversions.ToString(Tbl.Rows[t4]["CD"]);
                            }
                            else
                            {
                                sb.Append("\t");
                                sb.Append("\t");
                                // For a repeated CD, URI_ARA_NM is written only on row 0 or when
                                // it differs from the row above, so each run of equal values is
                                // labelled once.
                                if ((t4 == 0))
                                {
                                    sb.Append(Conversions.ToString(Tbl.Rows[t4]["URI_ARA_NM"]) + "\t");
                                }
                                else
                                {
                                    if (Strings.StrComp(Conversions.ToString(Tbl.Rows[t4]["URI_ARA_NM"]), Conversions.ToString(Tbl.Rows[t4 - 1]["URI_ARA_NM"])) != 0)
                                    {
                                        sb.Append(Conversions.ToString(Tbl.Rows[t4]["URI_ARA_NM"]) + "\t");
                                    }
                                    else
                                    {
                                        sb.Append("\t");
                                    }
                                }
                            }
                            sb.Append(Conversions.ToString(Tbl.Rows[t4]["KOUMOKU_NM"]) + "\t");

                            // Writes one field per month, from TUKI_1 up to TUKI_n where n is
                            // monSimYmd.Count. With three months it reads TUKI_1, TUKI_2 and
                            // TUKI_3, and a table lacking one of them throws.
                            for (int t5 = MDL_LU41_Main.m_Joken.SubJokenSuii.monSimYmd.Count - 1, t6 = 0; t6 <= t5; t6++)
                            {
                                sb.Append(Conversions.ToString(Tbl.Rows[t4]["TUKI_" + Conversions.ToString(t6 + 1)]) + "\t");
                            }

                            sb.Append(Conversions.ToString(Tbl.Rows[t4]["GOUKEI"]) + "\t");
                            sb.Append(Conversions.ToString(Tbl.Rows[t4]["HEIKIN"]) + "\t");

                            wr.WriteLine(sb);
                        }

                        // Progress and cancel are handled between tables, so a cancel only takes
                        // effect after all rows of the current table are written.
                        MDL_LU41_Main.m_frmSyori.CountUp(0);
                        System.Windows.Forms.Application.DoEvents();

                        if ((MDL_LU41_Main.m_frmSyori.CancelClicked))
                        {
                            PO_ErrMsg = "処理を中止しました。";
                            return functionReturnValue;
                        }
                    }
                }

                functionReturnValue = 0;
            }

            catch (Exception ex)
            {
                StackFrame st = new StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
            }
            finally
            {
                try
                {
                    if ((MDL_LU41_Main.m_frmSyori != null))
                    {
                        MDL_LU41_Main.m_frmSyori.Close();
                        MDL_LU41_Main.m_frmSyori = null;
                    }
                }
                catch (Exception)
                {
                }
            }

            return functionReturnValue;
        }

        /// <summary>
        /// iniから値を取得
        /// </summary>
        private int ReadIni()
        {
            // Loads the ranking and trend options from the program ini, using the form's Name as
            // the section. Errors are shown in a message box here instead of being passed back as
            // text.
            string ErrMsg = "";
            string strRet = "";
            int functionReturnValue = -255;

            try
            {
                // DenJigyouCd is taken on any non-negative return, while the later keys are taken
                // only on a return of exactly 0.
                if ((Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "Juni_DenJigyouCd", ref strRet) >= 0))
                {
                    MDL_LU41_Main.m_Joken.SubJokenJuni.DenJigyouCd = strRet;
                }

                if ((Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "Juni_TopKensu", ref strRet) == 0))
                {
                    // A value that is not numeric makes ToInteger throw. The remaining keys are
                    // then skipped, and -255 is returned after the message box.
                    MDL_LU41_Main.m_Joken.SubJokenJuni.TopKensu = Conversions.ToInteger(strRet);
                }

                // & evaluates both sides. Jogai_0 is false only when the key is read and its value
                // is exactly "0"; a missing key, a failed read or any other value such as "1"
                // gives true.
                if ((Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "Juni_Jogai_0", ref strRet) == 0 & Strings.StrComp(strRet, "0") == 0))
                {
                    MDL_LU41_Main.m_Joken.SubJokenJuni.Jogai_0 = false;
                }
                else
                {
                    MDL_LU41_Main.m_Joken.SubJokenJuni.Jogai_0 = true;
                }

                // Jogai_All0 follows the same rule: only a successfully read "0" turns it off.
                if ((Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, this.Name, "Suii_Jogai_All0", ref strRet) == 0 & Strings.StrComp(strRet, "0") == 0))
                {
                    MDL_LU41_Main.m_Joken.SubJokenSuii.Jogai_All0 = false;
                }
                else
                {
                    MDL_LU41_Main.m_Joken.SubJokenSuii.Jogai_All0 = true;
                }


                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                StackFrame st = new StackTrace().GetFrame(0);
                ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
            }
            finally
            {
                // ErrMsg is filled only by the catch, so the message box appears only after an
                // exception.
                if ((ErrMsg != ""))
                {
                    MessageBox.Show(ErrMsg, "売上分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            return functionReturnValue;
        }

        /// <summary>
        /// iniを更新する
        /// </summary>
        private int WriteIni()
        {
            string ErrMsg = "";
            int functionReturnValue = -255;

            try
            {
                // Writes back the same four keys that ReadIni reads, in the same section, with
                // TopKensu stored as its decimal text.
                Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "Juni_DenJigyouCd", MDL_LU41_Main.m_Joken.SubJokenJuni.DenJigyouCd);
                Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "Juni_TopKensu", Conversions.ToString(MDL_LU41_Main.m_Joken.SubJokenJuni.TopKensu));

                // Booleans are stored as "1" or "0", matching ReadIni, where only "0" reads back
                // as false.
                if (MDL_LU41_Main.m_Joken.SubJokenJuni.Jogai_0 == true)
                {
                    Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "Juni_Jogai_0", "1");
                }
                else
                {
                    Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "Juni_Jogai_0", "0");
                }

                if (MDL_LU41_Main.m_Joken.SubJokenSuii.Jogai_All0 == true)
                {
                    Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "Suii_Jogai_All0", "1");
                }
                else
                {
                    Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, this.Name, "Suii_Jogai_All0", "0");
                }

                // Set once all four writes have run without throwing; any exception leaves -255
                // and shows the message box.
                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                StackFrame st = new StackTrace().GetFrame(0);
                ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
            }
            finally
            {
                if ((ErrMsg != ""))
                {
                    MessageBox.Show(ErrMsg, "売上分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            return functionReturnValue;
        }


        #endregion

    }
    #endregion
}

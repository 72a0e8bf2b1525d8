/*
 * Drives the sales-analysis screen FRM_LU41_001 through SlipScreen against six seeded sales slips
 * and checks what it shows, says, saves and keeps. The constructor points the program id, name and
 * ini path at test values, clears old rows and inserts masters and slips. Each test builds the
 * screen with Open, searches, and then checks the visible grid text, the charts, the messages, or
 * a workbook written through F10 with SaveAs. The screen and the tests share the static
 * MDL_LU41_Main.m_Joken. Dispose deletes the rows again and puts the three globals back.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using ClosedXML.Excel;
using FarPoint.Win.Spread;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.LU41
{
    /// <summary>
    /// FkHb_LU41 売上分析表 on sales slips 9743xxx of office TJ41 in April–June 2017 and the year before:
    /// customers TC41A, TC41B (billed to TC41A), TC41C; products TQ41A, TQ41B.
    /// 2017: TC41A 4/10 TQ41A 10 for 10,000 (cost 6,000), 5/15 TQ41B 5 for 5,000 (cost 4,000);
    /// TC41B 6/01 TQ41A 20 for 20,000 (cost 15,000); TC41C 6/20 TQ41B 1 for 3,000 (cost 1,000).
    /// 2016: TC41A 4/20 TQ41A 12 for 12,000 (cost 7,000); TC41B 5/05 TQ41B 10 for 10,000 (cost 8,000).
    /// </summary>
    public class LU41Tests : IDisposable
    {
        /// <summary>
        /// Lets reflection reach the non-public Control.OnMouseMove and the chart's private "tip"
        /// field in the tooltip check.
        /// </summary>
        private const BindingFlags C_ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
        /// <summary>
        /// Deleted in the constructor and in Dispose, so each test starts with no saved settings;
        /// the ini test reads what closing the screen writes here.
        /// </summary>
        private readonly string m_Ini = Path.Combine(Path.GetTempPath(), "LU41Tests.ini");
        /// <summary>
        /// Deleted before each test, so the F10 tests can only open a book that their own run
        /// saved.
        /// </summary>
        private readonly string m_Out = Path.Combine(Path.GetTempPath(), "LU41Tests.xlsx");
        /// <summary>
        /// The three FK01 globals in the order Dispose restores them: id, name, ini path.
        /// </summary>
        private readonly string[] m_Saved;

        public LU41Tests()
        {
            // The session starts before the globals are captured, so Dispose restores whatever
            // values the session left in them.
            StartSession();
            m_Saved = new[] { FK01.gstrPgID, FK01.gstrPgNm, FK01.gstrMyPgIniFullPath };
            FK01.gstrPgID = "LU41";
            FK01.gstrPgNm = "売上分析表";
            FK01.gstrMyPgIniFullPath = m_Ini;
            File.Delete(m_Ini);
            File.Delete(m_Out);
            // Clears rows a failed earlier run may have left, so the inserts below do not hit
            // existing keys.
            Cleanup();
            Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@KAISYA_CD, 'TJ41', '分析事業所')");
            // TC41B carries TC41A as its SEQSK_CD, the billed-to customer in the master.
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, SEQSK_CD) VALUES (@KAISYA_CD, 'TC41A', '分析商事', '分析商事', 'TC41A'), " +
                 "(@KAISYA_CD, 'TC41B', '分析支店', '分析支店', 'TC41A'), (@KAISYA_CD, 'TC41C', '分析工業', '分析工業', 'TC41C')");
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, HIN_NM2) VALUES (@KAISYA_CD, 'TQ41A', '分析品甲', '分析品甲', 'L'), (@KAISYA_CD, 'TQ41B', '分析品乙', '分析品乙', 'S')");
            // Each row is data number, customer, slip date, product, quantity, sales amount and
            // cost.
            foreach (object[] r in new[] {
                new object[] { 9743001, "TC41A", "20170410", "TQ41A", 10m, 10000m, 6000m }, new object[] { 9743002, "TC41A", "20170515", "TQ41B", 5m, 5000m, 4000m },
                new object[] { 9743003, "TC41B", "20170601", "TQ41A", 20m, 20000m, 15000m }, new object[] { 9743004, "TC41C", "20170620", "TQ41B", 1m, 3000m, 1000m },
                new object[] { 9743005, "TC41A", "20160420", "TQ41A", 12m, 12000m, 7000m }, new object[] { 9743006, "TC41B", "20160505", "TQ41B", 10m, 10000m, 8000m } })
            {
                // The number fills both DATA_NO and DEN_NO. The customer (r[1], bound as @p2)
                // fills both TOKSK_CD and SEQSK_CD, so even TC41B's slip header names itself as
                // the billed party.
                Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, SEQSK_CD, JIGYOU_CD) VALUES (@KAISYA_CD, @p0, @p0, @p1, @p2, @p2, 'TJ41')", r[0], r[2], r[1]);
                // The sales amount goes into both KIN and ZEIOFF and the cost into GEN_ZEIOFF. The
                // margins the tests expect are ZEIOFF minus GEN_ZEIOFF, e.g. TC41A 2017:
                // (10,000−6,000)+(5,000−4,000) = 5,000.
                Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, DENKU_CD, HIN_CD, SUR, KIN, ZEIOFF, GEN_ZEIOFF) VALUES (@KAISYA_CD, @p0, 1, '510', @p1, @p2, @p3, @p3, @p4)", r[0], r[3], r[4], r[5], r[6]);
            }
        }

        public void Dispose()
        {
            Cleanup();
            FK01.gstrPgID = m_Saved[0];
            FK01.gstrPgNm = m_Saved[1];
            FK01.gstrMyPgIniFullPath = m_Saved[2];
            File.Delete(m_Ini);
        }

        private static void Cleanup()
        {
            Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD = 'TJ41' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'TC41%' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'TQ41%' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM D11_URI_HD WHERE DATA_NO BETWEEN 9743000 AND 9743999 AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM D12_URI_BD WHERE DATA_NO BETWEEN 9743000 AND 9743999 AND KAISYA_CD = @KAISYA_CD");
        }

        /// <summary>The screen as Sub Main builds it: report type, target, period as typed, the slips' office for the ranking</summary>
        private static SlipScreen<FRM_LU41_001> Open(int PI_Tyohyo, int PI_Syukei, string PI_Fr, string PI_To)
        {
            SlipScreen<FRM_LU41_001> scr = new SlipScreen<FRM_LU41_001>();
            // Going by the tests, index 0 of cboTyohyo gives the ranking and index 1 the monthly
            // trend; period texts are yyyymmdd for the ranking and yyyymm for the trend.
            scr.Get<Ctl_GcColorCombo>("cboTyohyo").SelectedIndex = PI_Tyohyo;
            scr.Get<Ctl_GcColorCombo>("cboSyukei").SelectedIndex = PI_Syukei;
            scr.Get<Control>("txtKikanFr").Text = PI_Fr;
            scr.Get<Control>("txtKikanTo").Text = PI_To;
            // Set on the static condition object after the screen is built, so it applies to the
            // next search.
            MDL_LU41_Main.m_Joken.SubJokenJuni.DenJigyouCd = "TJ41";
            return scr;
        }

        private static void Search(SlipScreen<FRM_LU41_001> PI_Scr)
        {
            PI_Scr.Get<Button>("btnSearch").PerformClick();
            // Lets the messages queued by the click run before the caller reads the grid or the
            // messages.
            Application.DoEvents();
        }

        private static string[] Rows(SheetView PI_Sheet)
        {
            // One string per sheet row, including total rows, built from the cell texts of visible
            // columns only and joined by '|', so the expected strings match what the user sees.
            return Enumerable.Range(0, PI_Sheet.RowCount).Select(r => string.Join("|", Enumerable.Range(0, PI_Sheet.ColumnCount)
                .Where(c => PI_Sheet.Columns[c].Visible).Select(c => PI_Sheet.Cells[r, c].Text))).ToArray();
        }

        /// <summary>Answers the next file-save dialog with PI_Path while PI_Action runs</summary>
        private static void SaveAs(string PI_Path, Action PI_Action)
        {
            // The save dialog is modal and blocks PI_Action, so a timer polling every 40 ms fills
            // it in from inside the dialog's own message loop.
            using (Timer t = new Timer { Interval = 40 })
            {
                t.Tick += (s, e) =>
                {
                    Form dlg = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "DialogForm" && f.Visible);
                    if (dlg == null) return;
                    // Stops first so a later tick cannot fill in and press Save a second time.
                    t.Stop();
                    List<Control> all = new List<Control>();
                    Action<Control> walk = null;
                    // Recursive walk, because the file name box and the buttons sit nested inside
                    // the dialog's containers.
                    walk = c => { all.Add(c); foreach (Control k in c.Controls) walk(k); };
                    walk(dlg);
                    // The editable combo box takes the file name; First throws if the dialog has
                    // none, failing the test.
                    all.OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = PI_Path;
                    // Matches the button by its English caption "Save".
                    all.OfType<Button>().First(b => b.Text == "Save").PerformClick();
                };
                t.Start();
                PI_Action();
                Application.DoEvents();
            }
        }

        private static Chart ChartOf(SlipScreen<FRM_LU41_001> PI_Scr, string PI_Name)
        {
            Chart c = PI_Scr.Get<Chart>(PI_Name);
            // DataBind fills the series points from the bound data before they are read.
            c.DataBind();
            return c;
        }

        [Fact]
        public void F1RanksTheCustomersBySalesWithLastYearTheMarginAndTheCharts()
        {
            using (SlipScreen<FRM_LU41_001> scr = Open(0, 0, "20170401", "20170630"))
            {
                Search(scr);
                // Expected ranking: shares are 20,000/38,000 = 52.6% and 15,000/38,000 = 39.5%,
                // with a running 92.1%. Growth is 20,000/10,000 = 200.0%, and TC41C's is blank
                // because it sold nothing last year. The total's growth is 38,000/22,000 = 172.7%.
                Assert.Empty(scr.Messages);
                // rank, code, name, sales, share, running share, growth, last year, margin
                Assert.Equal(new[] {
                    "1|TC41B|分析支店|20,000|52.6%|52.6%|200.0%|10,000|5,000",
                    "2|TC41A|分析商事|15,000|39.5%|92.1%|125.0%|12,000|5,000",
                    "3|TC41C|分析工業|3,000|7.9%|100.0%||0|2,000",
                    "|合計||38,000|100.0%||172.7%|22,000|12,000" }, Rows(scr.Get<SheetView>("spdMain_Sheet1")));
                // F10 is enabled once a search has produced rows.
                Assert.True(scr.Form.btnF10.Enabled);

                // the bars: sales and the margin beside it, one per customer (the total row is left out)
                Chart main = ChartOf(scr, "chrtMain");
                Assert.Equal(new[] { "売上金額", "粗利金額" }, main.Series.Select(s => s.Name).ToArray());
                Assert.Equal(new[] { "分析支店", "分析商事", "分析工業" }, main.Series[0].Points.Select(p => p.AxisLabel).ToArray());
                Assert.Equal(new[] { 20000.0, 15000.0, 3000.0 }, main.Series[0].Points.Select(p => p.YValues[0]).ToArray());
                Assert.Equal(new[] { 5000.0, 5000.0, 2000.0 }, main.Series[1].Points.Select(p => p.YValues[0]).ToArray());
                // the pie of the shares
                Chart share = ChartOf(scr, "chrtShare");
                Assert.Equal(new[] { 52.6, 39.5, 7.9 }, share.Series[0].Points.Select(p => p.YValues[0]).ToArray());
                Assert.Equal("構成比", share.Titles[0].Text);

                // the tooltip of a bar names its series, customer and value
                main.Refresh();
                // Lets the chart paint so that HitTest works on laid-out bars.
                Application.DoEvents();
                string tip = null;
                // Scans the chart in 3-pixel steps until it hits the first point of the sales
                // series, which is TC41B's bar.
                for (int x = 0; x < main.Width && tip == null; x += 3)
                {
                    for (int y = 0; y < main.Height && tip == null; y += 3)
                    {
                        HitTestResult hit = main.HitTest(x, y);
                        if (hit.ChartElementType != ChartElementType.DataPoint || hit.Series.Name != "売上金額" || hit.PointIndex != 0) continue;
                        // Raises OnMouseMove through reflection, since the chart sets its tooltip
                        // on mouse move, and then reads the ToolTip from the private field.
                        typeof(Control).GetMethod("OnMouseMove", C_ANY).Invoke(main, new object[] { new MouseEventArgs(MouseButtons.None, 0, x, y, 0) });
                        tip = ((ToolTip)typeof(Chart).GetField("tip", C_ANY).GetValue(main)).GetToolTip(main);
                    }
                }
                // The value in the tip follows Com06.ToCurrency's formatting.
                Assert.Equal("売上金額(分析支店) : " + Com06.ToCurrency(20000), tip);
            }
        }

        [Fact]
        public void RankingByMarginGivesEqualMarginsTheSameRankAndSalesBesideIt()
        {
            using (SlipScreen<FRM_LU41_001> scr = Open(0, 0, "20170401", "20170630"))
            {
                // Ranks by margin instead of sales. TC41A and TC41B tie at 5,000, so both get rank
                // 1 and the next rank is 3. Shares are 5,000/12,000 = 41.7%. Last-year margins are
                // 12,000−7,000 = 5,000 (growth 100.0%) and 10,000−8,000 = 2,000 (growth 250.0%),
                // and the total's growth is 12,000/7,000 = 171.4%.
                scr.Get<RadioButton>("radAra").Checked = true;
                Search(scr);
                Assert.Equal(new[] {
                    "1|TC41A|分析商事|5,000|41.7%|41.7%|100.0%|5,000|15,000",
                    "1|TC41B|分析支店|5,000|41.7%|83.3%|250.0%|2,000|20,000",
                    "3|TC41C|分析工業|2,000|16.7%|100.0%||0|3,000",
                    "|合計||12,000|100.0%||171.4%|7,000|38,000" }, Rows(scr.Get<SheetView>("spdMain_Sheet1")));
                // The margin series comes first in the chart as well as in the grid.
                Assert.Equal(new[] { "粗利金額", "売上金額" }, ChartOf(scr, "chrtMain").Series.Select(s => s.Name).ToArray());
            }
        }

        [Fact]
        public void TrendGivesSalesAndMarginWithLastYearAndTheRunningTotalsFromThePeriodsStart()
        {
            using (SlipScreen<FRM_LU41_001> scr = Open(1, 0, "201705", "201706"))
            {
                // Adds the margin rows beside the sales rows.
                scr.Get<CheckBox>("chkKoumokuAra").Checked = true;
                Search(scr);
                Assert.Empty(scr.Messages);
                SheetView sh = scr.Get<FpSpread>("spdMain").ActiveSheet;
                Assert.Equal("得意先別", sh.SheetName);
                // TC41A's May sales are 5,000 and June's 0, giving a total of 5,000 and an average
                // of 2,500 over two months. The running totals include April: 10,000+5,000 =
                // 15,000 sales and 4,000+1,000 = 5,000 margin this year, and 12,000 and 5,000 last
                // year. Growth cells stay blank where last year is 0.
                string[] a = Rows(sh).Where(r => r.StartsWith("TC41A|")).ToArray();
                // code, name, sales/margin, item, May, June, total, average; the running totals start in April
                Assert.Equal(new[] {
                    "TC41A|分析商事|売上金額|当年実績|5,000|0|5,000|2,500",
                    "TC41A|分析商事|売上金額|前年実績|0|0|0|0",
                    "TC41A|分析商事|売上金額|前年比||||",
                    "TC41A|分析商事|売上金額|当期累計|15,000|15,000|15,000|",
                    "TC41A|分析商事|売上金額|前年累計|12,000|12,000|12,000|",
                    "TC41A|分析商事|粗利金額|当年実績|1,000|0|1,000|500",
                    "TC41A|分析商事|粗利金額|前年実績|0|0|0|0",
                    "TC41A|分析商事|粗利金額|前年比||||",
                    "TC41A|分析商事|粗利金額|当期累計|5,000|5,000|5,000|",
                    "TC41A|分析商事|粗利金額|前年累計|5,000|5,000|5,000|" }, a);
                // For TC41B, May has 0 against last year's 10,000 (0.0%), June has no last year
                // (blank), and the total is 20,000/10,000 = 200.0%.
                Assert.Equal("TC41B|分析支店|売上金額|前年比|0.0%||200.0%|", Rows(sh).Single(r => r.StartsWith("TC41B|分析支店|売上金額|前年比")));
                // Ten trailing rows stay frozen, as many as one customer's block with both items
                // chosen.
                Assert.Equal(10, sh.FrozenTrailingRowCount);
            }
        }

        /// <summary>The longest trend the period check lets through, two years on from the first month, shows all its 25 months</summary>
        [Fact]
        public void TrendOfTwoYearsShowsTheLastMonthToo()
        {
            // 201606 to 201806 inclusive is 25 months, giving 4 + 25 + 2 = 31 visible columns.
            using (SlipScreen<FRM_LU41_001> scr = Open(1, 0, "201606", "201806"))
            {
                Search(scr);
                Assert.Empty(scr.Messages);
                // code, name, sales, item, 25 months, total, average
                Assert.Equal(4 + 25 + 2, Rows(scr.Get<FpSpread>("spdMain").ActiveSheet).First(r => r.StartsWith("TC41A|")).Split('|').Length);
            }
        }

        [Fact]
        public void F1ChecksTheTrendsItemsAndSaysWhenNothingWasSold()
        {
            using (SlipScreen<FRM_LU41_001> scr = Open(1, 0, "201705", "201706"))
            {
                // With sales unchecked and margin left as Open built it, the first search reports
                // that no item is chosen.
                scr.Get<CheckBox>("chkKoumokuUri").Checked = false;
                Search(scr);
                scr.Get<Ctl_GcColorCombo>("cboTyohyo").SelectedIndex = 0;
                scr.Get<Control>("txtKikanFr").Text = "20150401";
                scr.Get<Control>("txtKikanTo").Text = "20150430";
                Search(scr);
                // Messages pile up over both searches; the second search ranks April 2015, which
                // has no slips.
                Assert.Equal(new[] { "項目を選択してください", "集計結果は０件でした。" }, scr.Messages.ToArray());
                Assert.False(scr.Form.btnF10.Enabled);
            }
        }

        [Fact]
        public void SyosaiSetsTheTopCountAndSearchesAgain()
        {
            using (SlipScreen<FRM_LU41_001> scr = Open(0, 0, "20170401", "20170630"))
            {
                // Same timer pattern as SaveAs, here answering the details dialog FRM_LU41_002.
                bool suiiEnabled = true;
                using (Timer t = new Timer { Interval = 40 })
                {
                    t.Tick += (s, e) =>
                    {
                        FRM_LU41_002 dlg = Application.OpenForms.OfType<FRM_LU41_002>().FirstOrDefault(f => f.Visible);
                        if (dlg == null) return;
                        t.Stop();
                        // Records whether the trend-only option is enabled while the ranking
                        // report is chosen.
                        suiiEnabled = dlg.Controls.Find("chkJogai_All0", true).Single().Enabled;
                        ((Ctl_GcColorNum)dlg.Controls.Find("txtTopKensu", true).Single()).Value = 1m;
                        ((Button)dlg.Controls.Find("btnOk", true).Single()).PerformClick();
                    };
                    t.Start();
                    scr.Get<Button>("btnSyosai").PerformClick();
                    Application.DoEvents();
                }
                Assert.False(suiiEnabled);
                // With the top count at 1, TC41A and TC41C fold into one その他 row: 15,000+3,000 =
                // 18,000 sales (47.4%), 12,000 last year (150.0%), and 5,000+2,000 = 7,000 margin.
                Assert.Equal(1, MDL_LU41_Main.m_Joken.SubJokenJuni.TopKensu);
                Assert.Equal(new[] {
                    "1|TC41B|分析支店|20,000|52.6%|52.6%|200.0%|10,000|5,000",
                    "|その他|2件|18,000|47.4%|100.0%|150.0%|12,000|7,000",
                    "|合計||38,000|100.0%||172.7%|22,000|12,000" }, Rows(scr.Get<SheetView>("spdMain_Sheet1")));
                // the pie shows the others as one slice
                Assert.Equal(new[] { "分析支店", "2件" }, ChartOf(scr, "chrtShare").Series[0].Points.Select(p => p.AxisLabel).ToArray());
            }
        }

        [Fact]
        public void F10WritesTheRankingIntoTheWorkbook()
        {
            using (SlipScreen<FRM_LU41_001> scr = Open(0, 0, "20170401", "20170630"))
            {
                Search(scr);
                // F10 opens the save dialog, which SaveAs answers with m_Out.
                SaveAs(m_Out, () => scr.Form.btnF10.PerformClick());
                Assert.Empty(scr.Messages);
            }
            using (XLWorkbook wb = new XLWorkbook(m_Out))
            {
                IXLWorksheet ws = wb.Worksheets.Single();
                Assert.Equal(new[] { "得 意 先 別", "期間: 2017/04/01～2017/06/30" }, new[] { ws.Cell("A1").GetString(), ws.Cell("B1").GetString() });
                Assert.Equal(new[] { "売上金額", "粗利金額", "0" }, new[] { ws.Cell("B2").GetString(), ws.Cell("C2").GetString(), ws.Cell("D2").GetString() });
                Assert.Equal(new[] { "TC41B", "分析支店" }, new[] { ws.Cell("B3").GetString(), ws.Cell("C3").GetString() });
                Assert.Equal(new[] { 20000m, 10000m, 5000m }, new[] { "E3", "I3", "J3" }.Select(c => ws.Cell(c).GetValue<decimal>()).ToArray());
                Assert.Equal("52.6%", ws.Cell("F3").GetString());
                // the rows that the screen shows, the total that the charts leave out among them
                Assert.Equal(new[] { "TC41B", "TC41A", "TC41C", "合計", "" }, Enumerable.Range(3, 5).Select(r => ws.Cell(r, 2).GetString()).ToArray());
                Assert.Equal(38000m, ws.Cell("E6").GetValue<decimal>());
            }
        }

        [Fact]
        public void F10WritesTheTrendIntoTheWorkbook()
        {
            using (SlipScreen<FRM_LU41_001> scr = Open(1, 0, "201705", "201706"))
            {
                Search(scr);
                SaveAs(m_Out, () => scr.Form.btnF10.PerformClick());
                Assert.Empty(scr.Messages);
            }
            using (XLWorkbook wb = new XLWorkbook(m_Out))
            {
                IXLWorksheet ws = wb.Worksheets.Single();
                // The trend book shows its period as months.
                Assert.Equal("期間: 2017年05月～2017年06月", ws.Cell("B1").GetString());
                Assert.Equal(new[] { 2m, 5m }, new[] { "E1", "F1" }.Select(c => ws.Cell(c).GetValue<decimal>()).ToArray());
                Assert.Equal(new[] { "得意先コード", "2017年06月度", "月平均" }, new[] { "C2", "H2", "J2" }.Select(c => ws.Cell(c).GetString()).ToArray());
                IXLRow a = ws.RowsUsed().First(r => r.Cell(3).GetString() == "TC41A");
                Assert.Equal(new[] { "分析商事", "売上金額", "当年実績", "5,000", "0", "5,000" }, Enumerable.Range(4, 6).Select(c => a.Cell(c).GetString()).ToArray());
                // The row below TC41A's first row repeats neither name nor item and starts with
                // 前年実績.
                Assert.Equal(new[] { "", "", "前年実績" }, Enumerable.Range(4, 3).Select(c => a.RowBelow().Cell(c).GetString()).ToArray());
            }
        }

        [Fact]
        public void TheDetailSettingsAndTheWindowAreKeptInTheIni()
        {
            using (SlipScreen<FRM_LU41_001> scr = Open(0, 0, "20170401", "20170630"))
            {
                // Writes the conditions straight into the static object; closing the form is what
                // stores them and the bounds in the ini.
                MDL_LU41_Main.m_Joken.SubJokenJuni.TopKensu = 7;
                MDL_LU41_Main.m_Joken.SubJokenSuii.Jogai_All0 = false;
                scr.Form.SetBounds(60, 50, 900, 700);
                scr.Form.Close();
            }
            string val = "";
            // The boolean false is stored as "0".
            Com05.Com05_IniGet(m_Ini, "FRM_LU41_001", "Suii_Jogai_All0", ref val);
            Assert.Equal("0", val);
            // Built without Open, so the values checked come only from what the screen restores on
            // opening.
            using (SlipScreen<FRM_LU41_001> scr = new SlipScreen<FRM_LU41_001>())
            {
                Assert.Equal(7, MDL_LU41_Main.m_Joken.SubJokenJuni.TopKensu);
                Assert.Equal("TJ41", MDL_LU41_Main.m_Joken.SubJokenJuni.DenJigyouCd);
                Assert.False(MDL_LU41_Main.m_Joken.SubJokenSuii.Jogai_All0);
                Assert.Equal(new System.Drawing.Rectangle(60, 50, 900, 700), scr.Form.Bounds);
            }
        }
    }
}

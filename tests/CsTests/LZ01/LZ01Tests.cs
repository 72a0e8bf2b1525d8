/*
 * Drives the stock receipt and issue list FRM_LZ01_001 over March 2025 against four seeded stock
 * slips, their body lines, and the ledger rows R31_SOUKO_HIN they post. The constructor points the
 * program globals at test values and seeds warehouses, products, slips and ledger rows. Search
 * builds and searches the screen, Grid reads the on-screen totals, and Print presses F10 and opens
 * the one new book in PrintDevice.PrintDir. Dispose deletes the rows and restores four globals,
 * including the template folder that one test redirects.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AdvanceSoftware.VBReport8;
using ClosedXML.Excel;
using FarPoint.Win.Spread;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.LZ01
{
    /// <summary>
    /// FkHb_LZ01 入出庫明細表 over March 2025 on the stock slips 9804001-9804004 and the ledger rows they
    /// posted (warehouses TZW1/TZW2, products TZ01A/TZ01B): 9804001 receives 10 TZ01A (1,000) and 5 TZ01B
    /// (250) into TZW1, 9804002 issues 3 TZ01A (300) from TZW1, 9804003 moves 2 TZ01A (200) from TZW1 to
    /// TZW2, 9804004 received 7 TZ01B into TZW2 in February.
    /// </summary>
    public class LZ01Tests : IDisposable
    {
        /// <summary>
        /// Serves as the program name, the prefix of printed book names, part of the template name
        /// and the template's sheet name.
        /// </summary>
        private const string C_TITLE = "入出庫明細表";
        private readonly string m_Ini = Path.Combine(Path.GetTempPath(), "LZ01Tests.ini");
        private readonly string[] m_Saved;

        public LZ01Tests()
        {
            StartSession();
            // gstrXlsDirNm is saved too, because the template test points it at a temporary
            // folder.
            m_Saved = new[] { FK01.gstrPgID, FK01.gstrPgNm, FK01.gstrMyPgIniFullPath, FK01.gstrXlsDirNm };
            FK01.gstrPgID = "LZ01";
            FK01.gstrPgNm = C_TITLE;
            FK01.gstrMyPgIniFullPath = m_Ini;
            File.Delete(m_Ini);
            Cleanup();
            Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_NM, SOUKO_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TZW1', '倉庫一', '倉庫１', 1), (@KAISYA_CD, 'TZW2', '倉庫二', '倉庫２', 1)");
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TZ01A', '入出庫Ａ', '入出Ａ', 1), (@KAISYA_CD, 'TZ01B', '入出庫Ｂ', '入出Ｂ', 1)");
            // Slip arguments are number, class, date, receiving warehouse and issuing warehouse;
            // 711 receives, 712 issues and 710 moves.
            Slip(9804001, "711", "20250305", "TZW1", "");
            Line(9804001, 1, "TZ01A", 10, 1000);
            Line(9804001, 2, "TZ01B", 5, 250);
            Ledger(9804001, "TZW1", "TZ01A", "711", "20250305", 10, 1000);
            Ledger(9804001, "TZW1", "TZ01B", "711", "20250305", 5, 250);
            Slip(9804002, "712", "20250310", "", "TZW1");
            Line(9804002, 1, "TZ01A", 3, 300);
            Ledger(9804002, "TZW1", "TZ01A", "712", "20250310", -3, -300);
            Slip(9804003, "710", "20250315", "TZW2", "TZW1");
            Line(9804003, 1, "TZ01A", 2, 200);
            // The move posts two ledger rows: an issue of −2 from TZW1 under 712 and a receipt of
            // +2 into TZW2 under 711.
            Ledger(9804003, "TZW1", "TZ01A", "712", "20250315", -2, -200);
            Ledger(9804003, "TZW2", "TZ01A", "711", "20250315", 2, 200);
            // Dated in February, so the March search leaves it out and TZW2 shows no TZ01B.
            Slip(9804004, "711", "20250228", "TZW2", "");
            Line(9804004, 1, "TZ01B", 7, 350);
            Ledger(9804004, "TZW2", "TZ01B", "711", "20250228", 7, 350);
        }

        public void Dispose()
        {
            Cleanup();
            FK01.gstrPgID = m_Saved[0];
            FK01.gstrPgNm = m_Saved[1];
            FK01.gstrMyPgIniFullPath = m_Saved[2];
            FK01.gstrXlsDirNm = m_Saved[3];
            File.Delete(m_Ini);
        }

        private static void Cleanup()
        {
            Exec("DELETE FROM M50_SOUKO WHERE SOUKO_CD LIKE 'TZW%' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'TZ01%' AND KAISYA_CD = @KAISYA_CD");
            // Slip headers, lines and ledger rows are all cleared by the DATA_NO range the slips
            // use.
            foreach (string t in new[] { "D41_NYUSYU_HD", "D42_NYUSYU_BD", "R31_SOUKO_HIN" })
            {
                Exec("DELETE FROM " + t + " WHERE DATA_NO BETWEEN 9804001 AND 9804999 AND KAISYA_CD = @KAISYA_CD");
            }
        }

        private static void Slip(int PI_No, string PI_Denku, string PI_Ymd, string PI_Nyu, string PI_Syu)
        {
            // DEN_NO copies DATA_NO, and the slip, receipt and issue dates all take the one date
            // given.
            Exec("INSERT INTO D41_NYUSYU_HD (KAISYA_CD, DATA_NO, DEN_NO, DENKU_CD, DEN_YMD, IN_YMD, OUT_YMD, NYUSOUKO_CD, SYUSOUKO_CD, TAN_CD, CHG_YMD) " +
                 "VALUES (@KAISYA_CD, @p0, @p0, @p1, @p2, @p2, @p2, @p3, @p4, '9999', GETDATE())", PI_No, PI_Denku, PI_Ymd, PI_Nyu, PI_Syu);
        }

        private static void Line(int PI_No, int PI_Seq, string PI_Hin, decimal PI_Sur, decimal PI_Kin)
        {
            // The unit price is worked out in SQL as amount over quantity, e.g. 1,000/10 = 100.
            Exec("INSERT INTO D42_NYUSYU_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, HIN_NM1, SUR, TANKA, KIN, ZEIOFF) " +
                 "VALUES (@KAISYA_CD, @p0, @p1, @p1, @p2, @p2, @p3, @p4 / @p3, @p4, @p4)", PI_No, PI_Seq, PI_Hin, PI_Sur, PI_Kin);
        }

        /// <summary>A row of the stock ledger as the slip posts it (slip class 7, signed by the stock's change)</summary>
        private static void Ledger(int PI_No, string PI_Souko, string PI_Hin, string PI_Denku, string PI_Ymd, decimal PI_Sur, decimal PI_Kin)
        {
            // Parameters are bound as warehouse, product, class, date, number, quantity, amount;
            // the row has lot 0, an empty lot number and slip class '7'.
            Exec("INSERT INTO R31_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, LOT_RENBAN, LOT_NO, DEN_YMD, INOUT_YMD, DEN_BNR_CD, DATA_NO, DENKU_CD, SUR, ZEIOFF) " +
                 "VALUES (@KAISYA_CD, @p0, @p1, 0, '', @p3, @p3, '7', @p4, @p2, @p5, @p6)", PI_Souko, PI_Hin, PI_Denku, PI_Ymd, PI_No, PI_Sur, PI_Kin);
        }

        /// <summary>The screen as Sub Main builds it, over March 2025 and the products TZ01A-TZ01B, searched</summary>
        private static SlipScreen<FRM_LZ01_001> Search(bool PI_KaiPage)
        {
            SlipScreen<FRM_LZ01_001> scr = new SlipScreen<FRM_LZ01_001>();
            scr.Get<Control>("txtYmdFr").Text = "20250301";
            scr.Get<Control>("txtYmdTo").Text = "20250331";
            scr.Get<Control>("txtHinCdFr").Text = "TZ01A";
            scr.Get<Control>("txtHinCdTo").Text = "TZ01B";
            // Going by the print test, checking this starts a new page for each warehouse.
            scr.Get<CheckBox>("chkKaiPage").Checked = PI_KaiPage;
            // Without preview, F10 prints straight to PrintDevice.
            scr.Get<CheckBox>("chkPreview").Checked = false;
            scr.Get<Button>("btnSearch").PerformClick();
            Application.DoEvents();
            return scr;
        }

        private static string[] Grid(SheetView PI_Sheet)
        {
            return Enumerable.Range(0, PI_Sheet.RowCount)
                .Select(r => string.Join("|", Enumerable.Range(0, PI_Sheet.ColumnCount).Select(c => PI_Sheet.Cells[r, c].Text))).ToArray();
        }

        /// <summary>Presses F10 (printing straight to the printer) and opens the printed book</summary>
        private static XLWorkbook Print(SlipScreen<FRM_LZ01_001> PI_Scr)
        {
            // Creates the print folder if needed and lists the books already there, so Except
            // leaves only the one this press writes; Single fails the test if there is none or
            // more than one.
            string[] before = Directory.GetFiles(Directory.CreateDirectory(PrintDevice.PrintDir).FullName, C_TITLE + "_*");
            PI_Scr.Form.btnF10.PerformClick();
            Application.DoEvents();
            return new XLWorkbook(Directory.GetFiles(PrintDevice.PrintDir, C_TITLE + "_*").Except(before).Single());
        }

        [Fact]
        public void F1TotalsTheReceiptsAndIssuesByWarehouseAndProduct()
        {
            using (SlipScreen<FRM_LZ01_001> scr = Search(false))
            {
                // TZW1's TZ01A issues are 3 (issue) + 2 (move out) = 5 for 500. TZW2 receives 2
                // for 200. The company total is 10+5+2 = 17 received for 1,450.
                Assert.Empty(scr.Messages);
                Assert.Equal(new[] {
                    "TZW1|倉庫１|TZ01A|入出Ａ|10|1,000|5|500",
                    "TZW1|倉庫１|TZ01B|入出Ｂ|5|250|0|0",
                    "TZW1|計|||15|1,250|5|500",
                    "TZW2|倉庫２|TZ01A|入出Ａ|2|200|0|0",
                    "TZW2|計|||2|200|0|0",
                    "＊" + FK01.gstrKaiRyk + "計＊||||17|1,450|5|500" }, Grid(scr.Get<SheetView>("spdMain_Sheet1")));
                Assert.True(scr.Form.btnF10.Enabled);
            }
        }

        [Fact]
        public void F10PrintsTheTotalsAndTheirTotalRowsAPageForEachWarehouse()
        {
            using (SlipScreen<FRM_LZ01_001> scr = Search(true))
            using (XLWorkbook wb = Print(scr))
            {
                Assert.Empty(scr.Messages);
                // With a page per warehouse, TZW1 and TZW2 each get a sheet.
                Assert.Equal(2, wb.Worksheets.Count);
                IXLWorksheet p1 = wb.Worksheet(1);
                Assert.Equal(FK01.gstrKaiRyk, p1.Cell("B2").GetString());
                Assert.Equal("入出庫日: 2025/03/01～2025/03/31　商品: TZ01A～TZ01B", p1.Cell("B3").GetString());
                Assert.Equal(new[] { "倉庫", "商品" }, new[] { p1.Cell("B5").GetString(), p1.Cell("D5").GetString() });
                Assert.Equal(new[] { "TZW1", "倉庫１", "TZ01A", "入出Ａ" }, new[] { p1.Cell("B6").GetString(), p1.Cell("C6").GetString(), p1.Cell("D6").GetString(), p1.Cell("E6").GetString() });
                Assert.Equal(new[] { 10m, 1000m, 5m, 500m }, new[] { "H6", "I6", "J6", "K6" }.Select(a => p1.Cell(a).GetValue<decimal>()).ToArray());
                // The warehouse of the second product is not repeated; its 計 row names 計 in bold.
                Assert.True(p1.Cell("B7").IsEmpty());
                Assert.Equal("TZ01B", p1.Cell("D7").GetString());
                Assert.Equal("計", p1.Cell("C8").GetString());
                Assert.True(p1.Cell("B8").IsEmpty());
                Assert.Equal(1250m, p1.Cell("I8").GetValue<decimal>());
                // The quantity cell of a total row is bold and italic, its amount cell bold, and a
                // detail row's quantity is not bold.
                Assert.True(p1.Cell("H8").Style.Font.Bold && p1.Cell("H8").Style.Font.Italic);
                Assert.True(p1.Cell("I8").Style.Font.Bold);
                Assert.False(p1.Cell("H7").Style.Font.Bold);
                IXLWorksheet p2 = wb.Worksheet(2);
                Assert.Equal(new[] { "TZW2", "倉庫２", "TZ01A" }, new[] { p2.Cell("B6").GetString(), p2.Cell("C6").GetString(), p2.Cell("D6").GetString() });
                Assert.Equal("計", p2.Cell("C7").GetString());
                // The company total follows TZW2's total on the last page.
                Assert.Equal("＊" + FK01.gstrKaiRyk + "計＊", p2.Cell("B8").GetString());
                Assert.Equal(new[] { 17m, 1450m, 5m, 500m }, new[] { "H8", "I8", "J8", "K8" }.Select(a => p2.Cell(a).GetValue<decimal>()).ToArray());
            }
        }

        [Fact]
        public void F10TellsOfACellTheDesignLacksAndPrintsTheRest()
        {
            string dir = Path.Combine(Path.GetTempPath(), "LZ01Tests_xls");
            Directory.CreateDirectory(dir);
            string template = "FkHb_ListFmtLZ01_" + C_TITLE + ".xlsx";
            // Copies the real template into a temporary folder with the cell holding "**出庫金額"
            // cleared, then points gstrXlsDirNm there.
            using (XLWorkbook wb = new XLWorkbook(Path.Combine(FK01.gstrXlsDirNm, template)))
            {
                wb.Worksheet(C_TITLE).Cells().First(c => c.GetString() == "**出庫金額").Clear();
                wb.SaveAs(Path.Combine(dir, template));
            }
            FK01.gstrXlsDirNm = dir;
            using (SlipScreen<FRM_LZ01_001> scr = Search(false))
            using (XLWorkbook wb = Print(scr))
            {
                // The missing cell is reported, yet the book is still printed: the issue quantity
                // J6 is filled and the issue amount K6 stays empty.
                Assert.Equal(new[] { "帳票の作成でエラーが発生しました\r\nセル **出庫金額 がシート " + C_TITLE + " にありません" }, scr.Messages);
                Assert.Equal(5m, wb.Worksheet(1).Cell("J6").GetValue<decimal>());
                Assert.True(wb.Worksheet(1).Cell("K6").IsEmpty());
            }
            // Runs only when the asserts pass; Dispose restores gstrXlsDirNm either way.
            Directory.Delete(dir, true);
        }
    }
}

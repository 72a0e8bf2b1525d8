/*
 * Seeds a stocktake warehouse once for the class through the fixture, then drives the count screen
 * through display, cell editing and F5 registration. The fixture's constructor clears leftovers
 * with its own Dispose and inserts masters, opening stock, movements and purchases; its Dispose
 * removes them children first. Each test instance sets the global program ID and deletes count
 * slips written by earlier tests, so every test sees the fixture's book stocks. Search, EditCell
 * and F5 fill the conditions and press display, type into a cell and send Enter, and start
 * registration and wait for the background worker.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.D51
{
    /// <summary>
    /// The rows of the D51 tests (codes U51T…): a warehouse with four stock products of category U51B/U51C opened on
    /// 2026/01/01 (valued at the last purchase, the warehouse moving average, the standard cost; one with no book stock),
    /// movements before and after the count date 2026/11/30, and a purchase of the first product.
    /// </summary>
    public sealed class D51Data : IDisposable
    {
        /// <summary>
        /// Count date: Search always enters it, and the registered slip is expected to carry it as
        /// both slip date and out date; movements dated after it are not part of the book stock.
        /// </summary>
        public const string C_YMD = "20261130";

        /// <summary>
        /// Calls Dispose before inserting, so rows left by an earlier run that stopped before
        /// cleanup are removed instead of being inserted a second time.
        /// </summary>
        public D51Data()
        {
            StartSession();
            Dispose();
            Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_NM, SOUKO_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'U51T', N'棚卸倉庫', N'棚卸倉庫', 1)");
            // U51T1 to U51T3 are in category U51B and U51T4 is in U51C. By the tests'
            // expectations, TANA_HOU 1 gives last purchase, 12 gives warehouse moving average and
            // 0 gives standard cost from HGEN_TNK_NUKI, e.g. 300 for U51T3. TANI_JUR 2 on U51T1
            // gives the weight −6 for a quantity of −3.
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_NM2, SIYO_KBN, ZAIKO_YOUHI, LOT_FL, TANA_HOU, HGEN_TNK_NUKI, TANI_JUR, TANI_NM, KNG_HSU_FL, HIN_BNR_CD1) VALUES " +
                 "(@KAISYA_CD, 'U51T1', N'最終仕入の品', N'規格一', 1, 1, 0, 1, 100, 2, N'個', 0, 'U51B'), " +
                 "(@KAISYA_CD, 'U51T2', N'移動平均の品', N'', 1, 1, 0, 12, 200, 0, N'個', 2, 'U51B'), " +
                 "(@KAISYA_CD, 'U51T3', N'帳簿ゼロの品', N'', 1, 1, 0, 0, 300, 0, N'個', 0, 'U51B'), " +
                 "(@KAISYA_CD, 'U51T4', N'標準原価の品', N'', 1, 1, 0, 0, 50, 0, N'箱', 0, 'U51C')");
            // Opening stock on 20260101: U51T1 has 10 units worth 1000, U51T2 has 20 worth 4000,
            // U51T3 has none and U51T4 has 7.
            Exec("INSERT INTO M53_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, ST_KAZN_YMD, ST_KAZN_SUR, ST_KAZN_KIN_NUKI) VALUES " +
                 "(@KAISYA_CD, 'U51T', 'U51T1', '20260101', 10, 1000), (@KAISYA_CD, 'U51T', 'U51T2', '20260101', 20, 4000), " +
                 "(@KAISYA_CD, 'U51T', 'U51T3', '20260101', 0, 0), (@KAISYA_CD, 'U51T', 'U51T4', '20260101', 7, 350)");
            // On 20260201 U51T1 gains 5 and U51T2 gains 10, so the book stocks on the count date
            // are 10 + 5 = 15 and 20 + 10 = 30. The 100 units of U51T2 on 20261201 come after the
            // count date and stay out.
            Exec("INSERT INTO R31_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, LOT_RENBAN, DEN_BNR_CD, DATA_NO, DENKU_CD, DEN_YMD, INOUT_YMD, SUR, ZEIOFF) VALUES " +
                 "(@KAISYA_CD, 'U51T', 'U51T1', 0, '1', 995101, '110', '20260201', '20260201', 5, 600), " +
                 "(@KAISYA_CD, 'U51T', 'U51T2', 0, '1', 995102, '110', '20260201', '20260201', 10, 2600), " +
                 "(@KAISYA_CD, 'U51T', 'U51T2', 0, '1', 995103, '110', '20261201', '20261201', 100, 90000)");
            Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'U51K', N'棚卸仕入先', N'棚卸仕入先', 1)");
            Exec("INSERT INTO D31_SIR_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, SIRSK_CD) VALUES (@KAISYA_CD, 995101, 995101, '20260201', 'U51K'), (@KAISYA_CD, 995103, 995103, '20261201', 'U51K')");
            // The earlier line has allocated unit price 125 and the later one 900. The
            // last-purchase price of U51T1 is expected to be 125, so the later purchase checks
            // that only purchases up to the count date are used.
            Exec("INSERT INTO D32_SIR_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, SUR, TANKA, KIN, ZEIOFF, TANKA_FL, HAIFU_TANKA) VALUES " +
                 "(@KAISYA_CD, 995101, 1, 1, '110', 'U51T1', 5, 120, 600, 600, 0, 125), (@KAISYA_CD, 995103, 1, 1, '110', 'U51T1', 1, 900, 900, 900, 0, 900)");
        }

        /// <summary>
        /// Deletes in reverse order of dependence: detail rows before their headers, masters last,
        /// and count slips written by F5 included.
        /// </summary>
        public void Dispose()
        {
            // Finds the detail rows through their headers, so this has to run before the headers
            // are deleted.
            Exec("DELETE FROM D42_NYUSYU_BD WHERE DATA_NO IN (SELECT DATA_NO FROM D41_NYUSYU_HD WHERE SYUSOUKO_CD = 'U51T' AND KAISYA_CD = @KAISYA_CD) AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM D41_NYUSYU_HD WHERE SYUSOUKO_CD = 'U51T' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM R31_SOUKO_HIN WHERE SOUKO_CD = 'U51T' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M53_SOUKO_HIN WHERE SOUKO_CD = 'U51T' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM D32_SIR_BD WHERE DATA_NO IN (995101, 995103) AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM D31_SIR_HD WHERE DATA_NO IN (995101, 995103) AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD = 'U51K' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'U51T%' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M50_SOUKO WHERE SOUKO_CD = 'U51T' AND KAISYA_CD = @KAISYA_CD");
        }
    }

    /// <summary>棚卸入力（FkHb_D51）：表示、棚卸数の入力、F5 の棚卸伝票の登録。</summary>
    public class D51Tests : IClassFixture<D51Data>, IDisposable
    {
        // 明細の項目：商品コード、帳簿数、棚卸数、差数、棚卸方法、備考、棚替
        private const int C_HIN_CD = 0;
        private const int C_TYOUBO = 4;
        private const int C_TANA = 5;
        private const int C_GAP = 6;
        private const int C_TANA_HOU = 7;
        private const int C_BIKOU = 8;
        private const int C_CHECK = 9;

        /// <summary>
        /// Global program ID as it was before the test, put back in Dispose so later tests see
        /// their own value.
        /// </summary>
        private readonly string m_PgId;

        /// <summary>
        /// Runs before each test. Deleting the count movements (DENKU_CD 713, the slip type F5 is
        /// expected to register) and the count slips returns the book stocks to the fixture's
        /// values after an earlier F5 test.
        /// </summary>
        public D51Tests(D51Data PI_Data)
        {
            m_PgId = FK01.gstrPgID;
            FK01.gstrPgID = "D51";
            Exec("DELETE FROM R31_SOUKO_HIN WHERE SOUKO_CD = 'U51T' AND DENKU_CD = '713' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM D42_NYUSYU_BD WHERE DATA_NO IN (SELECT DATA_NO FROM D41_NYUSYU_HD WHERE SYUSOUKO_CD = 'U51T' AND KAISYA_CD = @KAISYA_CD) AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM D41_NYUSYU_HD WHERE SYUSOUKO_CD = 'U51T' AND KAISYA_CD = @KAISYA_CD");
        }

        public void Dispose()
        {
            FK01.gstrPgID = m_PgId;
        }

        /// <summary>条件を入れて表示</summary>
        private static void Search(SlipScreen<FRM_D51_001> PI_Scr, string PI_SoukoCd, string PI_HinBnrCd, string PI_HinCdFr, string PI_HinCdTo, bool PI_JogaiZero)
        {
            // Every search uses the fixture's count date, so the book stocks match those traced in
            // D51Data.
            PI_Scr.Get<Ctl_GcColorDate>("txtDenYmd").Value = DateTime.ParseExact(D51Data.C_YMD, "yyyyMMdd", null);
            PI_Scr.Get<Ctl_GcColorText>("txtSoukoCd").Text = PI_SoukoCd;
            PI_Scr.Get<Ctl_GcColorText>("txtHinBnrCd").Text = PI_HinBnrCd;
            PI_Scr.Get<Ctl_GcColorText>("txtHinCd_Fr").Text = PI_HinCdFr;
            PI_Scr.Get<Ctl_GcColorText>("txtHinCd_To").Text = PI_HinCdTo;
            PI_Scr.Get<Ctl_ColorCheck>("chkJogaiTyoboSurZero").Checked = PI_JogaiZero;
            PI_Scr.Get<Button>("btnHyoji").PerformClick();
            Application.DoEvents();
        }

        /// <summary>明細 PI_Rec のセル PI_Fld にエディタで入れて Enter</summary>
        private static void EditCell(SlipScreen<FRM_D51_001> PI_Scr, int PI_Rec, int PI_Fld, object PI_Value)
        {
            // Opens the cell editor; the count column is edited with the numeric editor and every
            // other column with the text editor.
            PI_Scr.Call("ShowEditor", PI_Rec, PI_Fld, true, false);
            GrapeCity.Win.Editors.EditBase editor = PI_Scr.Get<GrapeCity.Win.Editors.EditBase>(PI_Fld == C_TANA ? "txtEditorNum" : "txtEditorStr");
            Assert.True(editor.Visible);
            if (editor is Ctl_GcColorNum num)
            {
                num.Value = Convert.ToDecimal(PI_Value);
            }
            else
            {
                editor.Text = Convert.ToString(PI_Value);
            }
            // Marks the value as changed, as typing would, before Enter goes to the screen's key
            // handler.
            editor.Modified = true;
            PI_Scr.Call("Editor_KeyDown", editor, new KeyEventArgs(Keys.Return));
        }

        /// <summary>F5 を押し、裏での登録が終わるまで待つ</summary>
        private static void F5(SlipScreen<FRM_D51_001> PI_Scr)
        {
            // Registration runs on a background worker while the form is disabled. The loop pumps
            // messages until both are over, and gives up after 30000 ms so a stuck run ends the
            // wait instead of the test.
            PI_Scr.Call("SubF5Syori");
            BackgroundWorker bgw = PI_Scr.Get<BackgroundWorker>("bgwKousin");
            Stopwatch sw = Stopwatch.StartNew();
            while ((bgw.IsBusy || !PI_Scr.Form.Enabled) && sw.ElapsedMilliseconds < 30000)
            {
                Application.DoEvents();
            }
            // One more pass handles messages posted as the worker finished.
            Application.DoEvents();
        }

        private static decimal Num(SlipScreen<FRM_D51_001> PI_Scr, int PI_Rec, int PI_Fld)
        {
            return Convert.ToDecimal(PI_Scr.Cell(PI_Rec, PI_Fld).Value);
        }

        [Fact]
        public void Hyoji_ShowsTheBookStockOnTheCountDate_ByCategoryAndRange_ZeroBookStockLeftOutWhenAsked()
        {
            using (SlipScreen<FRM_D51_001> scr = new SlipScreen<FRM_D51_001>())
            {
                Assert.False(scr.Get<Button>("btnF5").Enabled);
                Search(scr, "U51T", "", "", "", false);
                Assert.Equal(4, scr.Records);
                Assert.Equal(new[] { "U51T1", "U51T2", "U51T3", "U51T4" }, new[] { scr.Cell(0, C_HIN_CD).Value, scr.Cell(1, C_HIN_CD).Value, scr.Cell(2, C_HIN_CD).Value, scr.Cell(3, C_HIN_CD).Value });
                // 12/1 の入庫は棚卸日の後なので含まない
                Assert.Equal(new[] { 15m, 30m, 0m, 7m }, new[] { Num(scr, 0, C_TYOUBO), Num(scr, 1, C_TYOUBO), Num(scr, 2, C_TYOUBO), Num(scr, 3, C_TYOUBO) });
                // The count column starts at the book stock, 30 for U51T2.
                Assert.Equal(30m, Num(scr, 1, C_TANA));
                Assert.Equal(new[] { "最終仕入", "倉移動平均", "標準原価" }, new[] { scr.Cell(0, C_TANA_HOU).Value, scr.Cell(1, C_TANA_HOU).Value, scr.Cell(2, C_TANA_HOU).Value });
                Assert.True(scr.Get<Button>("btnF5").Enabled);

                // Leaving out zero book stock drops U51T3, so U51T4 moves up to the third row.
                Search(scr, "U51T", "", "", "", true);
                Assert.Equal(3, scr.Records);
                Assert.Equal("U51T4", scr.Cell(2, C_HIN_CD).Value);

                // Category U51B with codes from U51T2 keeps U51T2 and U51T3: U51T1 is below the
                // range and U51T4 is in U51C.
                Search(scr, "U51T", "U51B", "U51T2", "", false);
                Assert.Equal(2, scr.Records);
                Assert.Equal("U51T2", scr.Cell(0, C_HIN_CD).Value);

                // An unknown warehouse shows no rows and a message, and turns F5 off again.
                Search(scr, "U51X", "", "", "", false);
                Assert.Equal(0, scr.Records);
                Assert.StartsWith("指定された倉庫・商品分類のﾃﾞｰﾀが存在しません。", scr.Messages[0]);
                Assert.False(scr.Get<Button>("btnF5").Enabled);
            }
        }

        [Fact]
        public void Count_GivesTheDifference_RemarkAndShelfChangeOnlyWithADifference_ClearedWhenItGoes()
        {
            using (SlipScreen<FRM_D51_001> scr = new SlipScreen<FRM_D51_001>())
            {
                Search(scr, "U51T", "", "", "", false);
                Assert.True(scr.Cell(0, C_BIKOU).Locked);
                Assert.True(scr.Cell(0, C_CHECK).Locked);
                Assert.False(scr.Cell(0, C_TANA).Locked);

                // A count of 12 against the book stock of 15 gives a difference of 3. It also
                // unlocks remark and shelf change and moves the cursor to the remark of the same
                // row.
                EditCell(scr, 0, C_TANA, 12m);
                Assert.Equal(3m, Num(scr, 0, C_GAP));
                Assert.False(scr.Cell(0, C_BIKOU).Locked);
                Assert.False(scr.Cell(0, C_CHECK).Locked);
                Assert.Equal(new[] { 0, C_BIKOU }, new[] { scr.Get<int>("m_curRow"), scr.Get<int>("m_curCol") });
                EditCell(scr, 0, C_BIKOU, "破損");
                scr.Cell(0, C_CHECK).Value = true;
                Assert.Equal("破損", scr.Cell(0, C_BIKOU).Value);

                // Bringing the count back to 15 removes the difference. Remark and shelf change
                // are cleared, the remark is locked again, and the cursor goes on to the count of
                // the next row.
                EditCell(scr, 0, C_TANA, 15m);
                Assert.Equal(0m, Num(scr, 0, C_GAP));
                Assert.Equal("", scr.Cell(0, C_BIKOU).Value);
                Assert.Equal(false, scr.Cell(0, C_CHECK).Value);
                Assert.True(scr.Cell(0, C_BIKOU).Locked);
                Assert.Equal(new[] { 1, C_TANA }, new[] { scr.Get<int>("m_curRow"), scr.Get<int>("m_curCol") });
            }
        }

        [Fact]
        public void F5_RegistersTheDifferencesAsACountSlipPricedByTheStocktakeMethod_TheBookStockBecomesTheCounts()
        {
            using (SlipScreen<FRM_D51_001> scr = new SlipScreen<FRM_D51_001>())
            {
                // Counts: U51T1 12 against 15, U51T2 33 against 30, U51T3 4 against 0, and U51T4
                // left at 7 with no difference.
                Search(scr, "U51T", "", "", "", false);
                EditCell(scr, 0, C_TANA, 12m);
                EditCell(scr, 0, C_BIKOU, "破損");
                scr.Cell(0, C_CHECK).Value = true;
                EditCell(scr, 1, C_TANA, 33m);
                EditCell(scr, 2, C_TANA, 4m);
                F5(scr);

                // One count slip header is expected, with slip type 713, the count date as slip
                // and out date, and the inputter as person in charge.
                DataTable hd = Rows("SELECT * FROM D41_NYUSYU_HD WHERE SYUSOUKO_CD = 'U51T' AND KAISYA_CD = @KAISYA_CD");
                Assert.Single(hd.Rows);
                Assert.Equal(new object[] { "713", D51Data.C_YMD, D51Data.C_YMD, FK01.gstrInpMan }, new[] { hd.Rows[0]["DENKU_CD"], hd.Rows[0]["DEN_YMD"], hd.Rows[0]["OUT_YMD"], hd.Rows[0]["TAN_CD"] });
                Assert.Equal("棚卸データを登録しました。\r\n登録した伝票Noは\r\n[" + hd.Rows[0]["DEN_NO"] + "]です。", scr.Messages[0]);
                Assert.Equal(0, scr.Records);

                DataTable bd = Rows("SELECT * FROM D42_NYUSYU_BD WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD ORDER BY MEI_SEQ", hd.Rows[0]["DATA_NO"]);
                // Only the three rows with a difference become lines. Quantity is count minus book
                // stock (12 − 15 = −3, 33 − 30 = 3, 4 − 0 = 4), and amount is quantity × unit
                // price, e.g. −3 × 125 = −375.
                Assert.Equal(3, bd.Rows.Count);
                // 最終仕入：棚卸日以前の最後の仕入の配賦単価 125、重量は単位重量 2 ×数量
                Assert.Equal(new object[] { "U51T1", -3m, -6m, 125m, -375m, "破損", 1 },
                             new[] { bd.Rows[0]["HIN_CD"], Convert.ToDecimal(bd.Rows[0]["SUR"]), Convert.ToDecimal(bd.Rows[0]["JUR"]), Convert.ToDecimal(bd.Rows[0]["TANKA"]), Convert.ToDecimal(bd.Rows[0]["KIN"]), bd.Rows[0]["BIKOU"], Convert.ToInt32(bd.Rows[0]["CHECK_MK"]) });
                // 倉庫移動平均：(4000 + 2600) / (20 + 10) = 220
                Assert.Equal(new[] { 3m, 220m, 660m }, new[] { Convert.ToDecimal(bd.Rows[1]["SUR"]), Convert.ToDecimal(bd.Rows[1]["TANKA"]), Convert.ToDecimal(bd.Rows[1]["KIN"]) });
                // 標準原価
                Assert.Equal(new[] { 4m, 300m, 1200m }, new[] { Convert.ToDecimal(bd.Rows[2]["SUR"]), Convert.ToDecimal(bd.Rows[2]["TANKA"]), Convert.ToDecimal(bd.Rows[2]["KIN"]) });

                // Showing the rows again gives the counts as book stocks for the three changed
                // rows; the constructor's deletion of 713 movements undoes this for later tests.
                Search(scr, "U51T", "", "", "", false);
                Assert.Equal(new[] { 12m, 33m, 4m, 7m }, new[] { Num(scr, 0, C_TYOUBO), Num(scr, 1, C_TYOUBO), Num(scr, 2, C_TYOUBO), Num(scr, 3, C_TYOUBO) });
            }
        }

        [Fact]
        public void F5_WithoutADifferenceOrWithChangedConditions_RegistersNothing()
        {
            using (SlipScreen<FRM_D51_001> scr = new SlipScreen<FRM_D51_001>())
            {
                Search(scr, "U51T", "", "", "", false);
                F5(scr);
                // The count on U51T4 makes a difference, but the warehouse no longer matches what
                // was shown, so F5 stops with the second message; no slip is written and the rows
                // stay.
                EditCell(scr, 3, C_TANA, 8m);
                scr.Get<Ctl_GcColorText>("txtSoukoCd").Text = "U51X";
                F5(scr);
                Assert.Equal(new[] { "帳簿数と棚卸数に差のある明細がありません。", "倉庫か棚卸日が表示したときと変わっています。もう一度表示して下さい。" }, scr.Messages.ToArray());
                Assert.Equal(0, Rows("SELECT * FROM D41_NYUSYU_HD WHERE SYUSOUKO_CD = 'U51T' AND KAISYA_CD = @KAISYA_CD").Rows.Count);
                Assert.Equal(4, scr.Records);
            }
        }
    }
}

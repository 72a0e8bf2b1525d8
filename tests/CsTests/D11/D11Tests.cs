/*
 * Builds fixed database rows for the sales-entry tests and drives FRM_D11_001 over them through
 * SlipScreen. D11Data is an xUnit class fixture, created once for D11Tests. It inserts masters
 * whose codes start with U11, two orders and sales slip 991001. Its Dispose deletes the rows with
 * children before their parents, and the constructor calls Dispose first so rows left over from an
 * earlier run do not collide with the inserts. Each test opens its own screen into m_Scr and
 * disposes it in finally. The helpers map field indexes to cells, type into grid editors, load a
 * slip by number, and answer lookup dialogs from a timer.
 */
using System;
using System.Data;
using System.Reflection;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.D11
{
    /// <summary>
    /// The rows of the D11 tests (codes U11…): customers, products with prices, lots, an order and a sales slip.
    /// </summary>
    public sealed class D11Data : IDisposable
    {
        /// <summary>
        /// The second order uses C_JDATA_NO + 1; the sales slip takes C_DATA_NO as both DATA_NO and
        /// DEN_NO.
        /// </summary>
        public const int C_JDATA_NO = 991001;
        public const int C_DATA_NO = 991001;

        public D11Data()
        {
            // Opens the session before the cleanup and the inserts run.
            StartSession();
            // Clears rows left from an earlier run, so the inserts below do not hit existing keys.
            Dispose();
            Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@KAISYA_CD, 'U11J', N'試験事業所')");
            Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM, JIGYOU_CD, SIYO_KBN) VALUES (@KAISYA_CD, 'U11T', N'試験担当', N'試験担', 'U11J', 1)");
            Exec("INSERT INTO M27_TIKU (KAISYA_CD, TIKU_CD, TIKU_NM) VALUES (@KAISYA_CD, 'U11K', N'試験地区')");
            Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_NM, SOUKO_RM, JIGYOU_CD, SIYO_KBN) VALUES (@KAISYA_CD, 'U11S', N'試験倉庫', N'試験倉庫', 'U11J', 1)");
            Exec("INSERT INTO M62_HIN_SYU (KAISYA_CD, HIN_SYU_CD, HIN_SYU_BNR, HIN_SYU_RM) VALUES (@KAISYA_CD, 'U11Y', 0, N'試験品種')");
            // Tax code U1 with rate 10 gives the 10% the tests expect, e.g. an amount of 12000
            // gets tax 1200.
            Exec("INSERT INTO M01_KAZEI_HD (KAZEI, ZEIBUN, KAZEI_RM, ZEIRIT_KBN) VALUES ('U1', 1, N'試験課税', 0)");
            Exec("INSERT INTO M01_KAZEI_BD (KAZEI, ZEIBUN, SEKOU, ZEIRIT) VALUES ('U1', 1, '20000101', 10)");
            // The two customers differ in SIME_YMD1, tax flag and price kind. The first tests
            // expect C1's closing date at month end, and the F10 copy expects C2's closing date on
            // the 20th.
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_NM2, SIYO_KBN, SIME_TYPE, SIME_YMD1, TAX_PROC_FL, TAX_HSU_FL, KNG_HSU_FL, " +
                 "TKA_SYURUI, TKA_KAKE_RATE, EIG_TNT_CD, TIKU_CD, GOTANTOU, SEQSK_CD) VALUES " +
                 "(@KAISYA_CD, 'U11C1', N'試験得意先一', N'本店', 1, 0, 99, 1, 0, 0, 0, 100, 'U11T', 'U11K', N'山田', 'U11C1'), " +
                 "(@KAISYA_CD, 'U11C2', N'試験得意先二', N'', 1, 0, 20, 3, 0, 0, 1, 90, 'U11T', 'U11K', N'佐藤', 'U11C2')");
            // H1 has a TANI_JUR of 0.5, so 12 pieces weigh 6. Its piece prices are 1000 for sale
            // and 600 for cost, and its weight prices are 200 and 120. H2 has LOT_FL 1, so it
            // takes a lot.
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_NM2, SIYO_KBN, LOT_FL, ZAIKO_YOUHI, GENKA_HOU, TANKA_FL, KAZEI_URICD, HIN_SYU_CD_URI, " +
                 "TANI_NM, JUR_TANI_NM, SOUKO_CD, JIGYOU_CD, HGEN_TNK_NUKI, HURI_TNK_NUKI, URI_TNK1_NUKI, TANI_JUR, KAKERITU_YOUHI, HGEN_JUR_TNK_NUKI, HURI_JUR_TNK_NUKI) VALUES " +
                 "(@KAISYA_CD, 'U11H1', N'試験商品一', N'規格一', 1, 0, 1, 0, 0, 'U1', 'U11Y', N'個', 'kg', 'U11S', 'U11J', 600, 1000, 980, 0.5, 1, 120, 200), " +
                 "(@KAISYA_CD, 'U11H2', N'試験ロット品', N'箱', 1, 1, 1, 21, 0, 'U1', 'U11Y', N'箱', 'kg', 'U11S', 'U11J', 1500, 2000, 1950, 0, 1, 0, 0)");
            // 商品登録（M52）で作った商品：品種は空のコード、課税区分は初期値の A2、在庫管理なし
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, SIYO_KBN, ZAIKO_YOUHI, KAZEI_URICD, KAZEI_SIRCD, KAKERITU_YOUHI, HGEN_TNK_NUKI, HURI_TNK_NUKI) VALUES " +
                 "(@KAISYA_CD, 'U11H3', N'登録商品', 1, 0, 'A2', 'Q2', 1, 600, 1000)");
            Exec("INSERT INTO M54_TOKSK_HIN_TNK (KAISYA_CD, TOKSK_CD, HIN_CD, TANKA_FL, KAKE_RATE, URI_TNK_NUKI, URI_TNK_KOMI) VALUES (@KAISYA_CD, 'U11C1', 'U11H1', 0, 0, 950, 1045)");
            // Under the TokHinTnk setting, a line with no quantity takes 920, and quantity 12,
            // above the 10 tier, takes 900 from the 100 tier.
            Exec("INSERT INTO M56_T_N_HIN_SUR_TNK (KAISYA_CD, TOKSK_CD, NOUNYU_CD, HIN_CD, TANKA_FL, TO_SUR, URI_TNK_NUKI, URI_TNK_KOMI) VALUES " +
                 "(@KAISYA_CD, 'U11C1', '              ', 'U11H1', 0, 10, 920, 1012), (@KAISYA_CD, 'U11C1', '              ', 'U11H1', 0, 100, 900, 990)");
            // Two lots of H2 with costs 1450 and 1480; the lot test picks the second one, U11-L2.
            Exec("INSERT INTO R31_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, LOT_RENBAN, DEN_BNR_CD, DATA_NO, DENKU_CD, LOT_NO, SELL_BY_YMD, KIKAKU, TANI_NM, " +
                 "JUR_TANI_NM, LOT_IN_YMD, LOT_GENTANKA, LOT_GENTANKA_JUR, SUR, JUR, ZEIOFF, INOUT_YMD, DEN_YMD, BIKOU, BIKOU2) VALUES " +
                 "(@KAISYA_CD, 'U11S', 'U11H2', 991001, '1', 991001, '110', 'U11-L1', '20261231', N'箱A', N'箱', 'kg', '20260901', 1450, 0, 20, 0, 29000, '20260901', '20260901', '', ''), " +
                 "(@KAISYA_CD, 'U11S', 'U11H2', 991002, '1', 991002, '110', 'U11-L2', '20270331', N'箱B', N'箱', 'kg', '20261001', 1480, 0, 10, 0, 14800, '20261001', '20261001', '', '')");
            // 受注：行 1（10 個）、行 2（4 個のうち 1 個出荷済み）、行 3（全量出荷済み）、行 4（加工売上 412）
            Exec("INSERT INTO D06_JYU_HD (KAISYA_CD, JDATA_NO, JYU_NO, DEN_YMD, TOKSK_CD, TOKSK_NM1, TOKSK_NM2, GENKAKE_FL, TAX_PROC_FL, TAN_CD, JIGYOU_CD, " +
                 "TIKU_CD, GOTANTOU, KENMEI, MEMO, CNTER) VALUES (@KAISYA_CD, @p0, 'U11J01', '20261201', 'U11C1', N'試験得意先一', N'本店', 1, 1, 'U11T', 'U11J', " +
                 "'U11K', N'山田', N'受注件名', N'受注メモ', 3), (@KAISYA_CD, @p1, 'U11J02', '20261202', 'U11C1', N'試験得意先一', N'', 1, 1, 'U11T', 'U11J', '', '', '', '', 1)",
                 C_JDATA_NO, C_JDATA_NO + 1);
            // The second order's single line of 7 pieces at 990 is what the F4 order lookup brings
            // into the slip.
            Exec("INSERT INTO D07_JYU_BD (KAISYA_CD, JDATA_NO, JMEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, SOUKO_CD, TANKA_FL, SUR, JUR, TANI_NM, GENTANKA, " +
                 "GENKA, TANKA, KIN, KAZEI_CD, HIN_SYU_CD, SYUKKA_FL) VALUES " +
                 "(@KAISYA_CD, @p0, 1, 1, '410', 'U11H1', N'試験商品一', 'U11S', 0, 10, 5, N'個', 600, 6000, 1000, 10000, 'U1', 'U11Y', 0), " +
                 "(@KAISYA_CD, @p0, 2, 2, '410', 'U11H1', N'試験商品一', 'U11S', 0, 4, 2, N'個', 600, 2400, 1000, 4000, 'U1', 'U11Y', 1), " +
                 "(@KAISYA_CD, @p0, 3, 3, '410', 'U11H1', N'試験商品一', 'U11S', 0, 3, 1.5, N'個', 600, 1800, 1000, 3000, 'U1', 'U11Y', 2), " +
                 "(@KAISYA_CD, @p0, 4, 4, '412', 'U11H1', N'試験商品一', 'U11S', 0, 2, 1, N'個', 600, 1200, 500, 1000, 'U1', 'U11Y', 0), " +
                 "(@KAISYA_CD, @p1, 1, 1, '410', 'U11H1', N'試験商品一', 'U11S', 0, 7, 3.5, N'個', 600, 4200, 990, 6930, 'U1', 'U11Y', 0)",
                 C_JDATA_NO, C_JDATA_NO + 1);
            Exec("INSERT INTO D08_JYU_SYUKKA (KAISYA_CD, JDATA_NO, JMEI_SEQ, URI_DATA_NO, URI_SUR, URI_JUR, URI_KIN) VALUES " +
                 "(@KAISYA_CD, @p0, 2, 1, 1, 0.5, 1000), (@KAISYA_CD, @p0, 3, 1, 3, 1.5, 3000)", C_JDATA_NO);
            // 売上伝票 991001：2 行と税行（LINE_NO 999）
            Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, HAIT_YMD, SIME_YMD, TOKSK_CD, TOKSK_NM1, TOKSK_NM2, SEQSK_CD, GENKAKE_FL, " +
                 "TAX_PROC_FL, KEIJO_FL, TAN_CD, JIGYOU_CD, TIKU_CD, GOTANTOU, KENMEI, MEMO, CNTER) VALUES (@KAISYA_CD, @p0, @p0, '20261205', '20261205', " +
                 "'20261231', 'U11C1', N'試験得意先一', N'本店', 'U11C1', 1, 1, 1, 'U11T', 'U11J', 'U11K', N'山田', N'売上件名', N'売上メモ', 2)", C_DATA_NO);
            // The line taxes 1140 + 400 make the 1540 kept in IKKATUZEI; with the amounts 11400 +
            // 4000, F8 shows a total of 16940.
            Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, SOUKO_CD, TANKA_FL, SUR, JUR, TANI_NM, GENTANKA, " +
                 "GEN_ZEIOFF, TANKA, KIN, ZEIOFF, ZEI, ZEIRIT, KAZEI_CD, HIN_SYU_CD, IKKATUZEI) VALUES " +
                 "(@KAISYA_CD, @p0, 1, 1, '510', 'U11H1', N'試験商品一', 'U11S', 0, 12, 6, N'個', 600, 7200, 950, 11400, 11400, 1140, 10, 'U1', 'U11Y', 0), " +
                 "(@KAISYA_CD, @p0, 2, 2, '510', 'U11H2', N'試験ロット品', 'U11S', 0, 2, 0, N'箱', 1450, 2900, 2000, 4000, 4000, 400, 10, 'U1', 'U11Y', 0), " +
                 "(@KAISYA_CD, @p0, 3, 999, '510', '', N'消費税', '', 0, 0, 0, '', 0, 0, 0, 0, 0, 0, 10, 'U1', '', 1540)", C_DATA_NO);
        }

        public void Dispose()
        {
            Exec("DELETE FROM D12_URI_BD WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", C_DATA_NO);
            Exec("DELETE FROM D11_URI_HD WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", C_DATA_NO);
            Exec("DELETE FROM D08_JYU_SYUKKA WHERE JDATA_NO IN (@p0, @p1) AND KAISYA_CD = @KAISYA_CD", C_JDATA_NO, C_JDATA_NO + 1);
            Exec("DELETE FROM D07_JYU_BD WHERE JDATA_NO IN (@p0, @p1) AND KAISYA_CD = @KAISYA_CD", C_JDATA_NO, C_JDATA_NO + 1);
            Exec("DELETE FROM D06_JYU_HD WHERE JDATA_NO IN (@p0, @p1) AND KAISYA_CD = @KAISYA_CD", C_JDATA_NO, C_JDATA_NO + 1);
            // Lots are matched by product code, so every U11H2 lot of the company is removed.
            Exec("DELETE FROM R31_SOUKO_HIN WHERE HIN_CD = 'U11H2' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M56_T_N_HIN_SUR_TNK WHERE TOKSK_CD LIKE 'U11%' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M54_TOKSK_HIN_TNK WHERE TOKSK_CD LIKE 'U11%' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'U11%' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'U11%' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M62_HIN_SYU WHERE HIN_SYU_CD = 'U11Y' AND KAISYA_CD = @KAISYA_CD");
            // The tax tables have no company column, so U1 is removed without a company filter.
            Exec("DELETE FROM M01_KAZEI_BD WHERE KAZEI = 'U1'");
            Exec("DELETE FROM M01_KAZEI_HD WHERE KAZEI = 'U1'");
            Exec("DELETE FROM M50_SOUKO WHERE SOUKO_CD = 'U11S' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M27_TIKU WHERE TIKU_CD = 'U11K' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M29_TANTO WHERE TAN_CD = 'U11T' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD = 'U11J' AND KAISYA_CD = @KAISYA_CD");
        }
    }

    /// <summary>売上入力（FkHb_D11）：F7・F8・F9・F10 と明細の入力、行の操作、合計と税。</summary>
    public class D11Tests : IClassFixture<D11Data>
    {
        /// <summary>
        /// Reflection flags used to reach the private fields of the copy and lookup dialogs.
        /// </summary>
        private const BindingFlags C_ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
        /// <summary>
        /// The current test's screen, set by Open and disposed in each test's finally.
        /// </summary>
        private SlipScreen<FRM_D11_001> m_Scr;

        /// <summary>
        /// Taking D11Data makes xUnit build the fixture's rows before any test runs; the program id
        /// is set again for each test instance.
        /// </summary>
        public D11Tests(D11Data data)
        {
            FK01.gstrPgID = "D11";
        }

        #region "画面の操作"

        private FRM_D11_001 Open()
        {
            m_Scr = new SlipScreen<FRM_D11_001>();
            return m_Scr.Form;
        }

        private object Call(string PI_Name, params object[] PI_Args) => m_Scr.Call(PI_Name, PI_Args);

        private T Get<T>(string PI_Name) => m_Scr.Get<T>(PI_Name);

        private void SetField(string PI_Name, object PI_Value) => m_Scr.Set(PI_Name, PI_Value);

        private string Mode() => m_Scr.Mode;

        /// <summary>
        /// Layout entry for field PI_Fld, giving its row band Dan and column Retu.
        /// </summary>
        private SpdComm2.gtypSpdFldInfo Fld(int PI_Fld)
        {
            return Get<SpdComm2.gtypSpdInfo>("m_SpdInfo").Fld[PI_Fld];
        }

        private SheetView Sheet() => m_Scr.Sheet;

        /// <summary>明細 PI_Rec（0 から）の項目 PI_Fld のセルの値</summary>
        private object Cell(int PI_Rec, int PI_Fld) => m_Scr.Cell(PI_Rec, PI_Fld).Value;

        /// <summary>
        /// An empty cell reads as 0, so amounts compare as decimals.
        /// </summary>
        private decimal Dec(int PI_Rec, int PI_Fld)
        {
            return Convert.ToDecimal(Cell(PI_Rec, PI_Fld) ?? 0m);
        }

        private string Str(int PI_Rec, int PI_Fld)
        {
            return Convert.ToString(Cell(PI_Rec, PI_Fld));
        }

        private int Records() => m_Scr.Records;

        /// <summary>明細のセルにエディタを出す（クリックしたとき）</summary>
        private Control Edit(int PI_Rec, int PI_Fld)
        {
            // The row is record × 2 + band, which assumes two sheet rows per record, e.g. a band-1
            // field of record 3 sits on row 7. The active cell moves first, as a click would.
            Sheet().SetActiveCell(PI_Rec * 2 + Fld(PI_Fld).Dan, Fld(PI_Fld).Retu);
            Call("ShowEditor", PI_Rec * 2 + Fld(PI_Fld).Dan, Fld(PI_Fld).Retu, true, false);
            Control ed = Get<Control>("m_curEditor");
            // Fails the test if no editor opens, for example on a locked cell.
            Assert.NotNull(ed);
            return ed;
        }

        /// <summary>明細のセルに値を入れて Enter</summary>
        private void Input(int PI_Rec, int PI_Fld, object PI_Value)
        {
            Control ed = Edit(PI_Rec, PI_Fld);
            // Numeric editors take a decimal Value; all other editors take text.
            if (ed is Ctl_GcColorNum num)
            {
                num.Value = Convert.ToDecimal(PI_Value);
            }
            else
            {
                ed.Text = Convert.ToString(PI_Value);
            }
            ((GrapeCity.Win.Editors.EditBase)ed).Modified = true;
            // Return goes to the grid key handler with the editor as sender, which commits the
            // value and moves on.
            Key(ed, Keys.Return);
        }

        private void Key(Control PI_Sender, Keys PI_Key)
        {
            Call("FncItiranKeyDown", PI_Sender, new KeyEventArgs(PI_Key));
        }

        /// <summary>明細のエディタで参照画面のキー（F3・F4）を押し、開いた画面 T で PI_Act を行う</summary>
        private void Sansyo<T>(int PI_Rec, int PI_Fld, Keys PI_Key, Action<T> PI_Act) where T : Form
        {
            // The timer starts before the key is sent, so its ticks can find the dialog while the
            // key handler is still running.
            Control ed = Edit(PI_Rec, PI_Fld);
            using (Timer tmr = new Timer { Interval = 100 })
            {
                tmr.Tick += (s, e) =>
                {
                    foreach (Form f in Application.OpenForms)
                    {
                        if (f is T dlg && dlg.Visible)
                        {
                            // Stopped before acting, so a later tick cannot act on the same dialog
                            // a second time.
                            tmr.Stop();
                            PI_Act(dlg);
                            return;
                        }
                    }
                };
                tmr.Start();
                // The lookup keys go to the editor's own key handler, not to the grid handler that
                // Input uses.
                Call("Editor_KeyDown", ed, new KeyEventArgs(PI_Key));
            }
        }

        private static void Click(Form PI_Form, string PI_Name)
        {
            ((Button)PI_Form.Controls.Find(PI_Name, true)[0]).PerformClick();
        }

        private static SheetView DialogSheet(Form PI_Form)
        {
            // Lookup dialogs keep their sheet in _spd1_Main or in spd1_Main; a null from the first
            // field falls through to the second.
            return (SheetView)PI_Form.GetType().GetField("_spd1_Main", C_ANY)?.GetValue(PI_Form)
                ?? (SheetView)PI_Form.GetType().GetField("spd1_Main", C_ANY).GetValue(PI_Form);
        }

        /// <summary>F7 で新規にし、得意先（または受注No）を指定して伝票の入力に移る</summary>
        private void NewSlip(string PI_TokskCd, string PI_JyuNo = "")
        {
            // F7 first, then the order number is set before the customer, so validating the
            // customer can see it.
            Open();
            Call("SubF7Syori");
            Get<Ctl_GcColorText>("txtJyuNo").Text = PI_JyuNo;
            Ctl_GcColorText tok = Get<Ctl_GcColorText>("txtTokskCd");
            tok.Text = PI_TokskCd;
            tok.Modified = true;
            // Validated is invoked directly, because no real focus change happens in the test.
            Call("txtTokskCd_Validated", tok, EventArgs.Empty);
            // 担当者は得意先の営業担当（その事業所の倉庫が明細の倉庫になる）
            FKDef.genmInpTanKbn old = FK01.gunyINP_TAN_KBN;
            // The setting is changed only around the Return that leaves the header, and the
            // finally block restores it even if that call throws.
            FK01.gunyINP_TAN_KBN = (FKDef.genmInpTanKbn)1;
            try
            {
                // In these tests, Return on the tax combo is the step that takes the screen from
                // Add_1 to Add_2.
                Call("KeyCtl_KeyDown", Get<Control>("cboTaxProcFl"), new KeyEventArgs(Keys.Return));
            }
            finally
            {
                FK01.gunyINP_TAN_KBN = old;
            }
        }

        /// <summary>F8（修正）または F9（削除）で伝票No を指定して伝票を表示する</summary>
        private void ShowSlip(string PI_FKey)
        {
            Open();
            // PI_FKey is a handler name, either SubF8Syori or SubF9Syori.
            Call(PI_FKey);
            Ctl_GcColorText denNo = Get<Ctl_GcColorText>("txtDenNo");
            denNo.Text = D11Data.C_DATA_NO.ToString();
            // Return on the slip number loads slip 991001 from the fixture.
            Call("KeyCtl_KeyDown", denNo, new KeyEventArgs(Keys.Return));
        }

        private decimal Gokei()
        {
            // The total label uses thousands separators, e.g. "16,940" parses to 16940.
            return decimal.Parse(Get<Label>("lblGokeiKin").Text.Replace(",", ""));
        }

        #endregion

        [Fact]
        public void F7_NewSlipForACustomerTakesTheHeaderDefaultsAndStartsWithABlankLine()
        {
            NewSlip("U11C1");
            try
            {
                // After NewSlip the screen is in Add_2, with the header filled from C1 and its
                // staff, district and contact.
                Assert.Equal("Add_2", Mode());
                Assert.Equal("試験得意先一", Get<Ctl_GcColorText>("txtTokskNm1").Text);
                Assert.Equal(DateTime.Today.ToString("yyyyMMdd"), Get<Ctl_GcColorDate>("txtDenYmd").Text);
                // Month end is the first of the next month minus one day, which is the closing
                // date expected for C1.
                DateTime monthEnd = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1).AddMonths(1).AddDays(-1);
                Assert.Equal(monthEnd.ToString("yyyyMMdd"), Get<Ctl_GcColorDate>("txtSimeYmd").Text);
                Assert.Equal("U11T", Get<Ctl_GcColorText>("txtTanCd").Text);
                Assert.Equal("試験担", Get<Label>("lblTanRm").Text);
                Assert.Equal("U11K", Get<Ctl_GcColorText>("txtTikuCd").Text);
                Assert.Equal("試験地区", Get<Label>("lblTikuNm").Text);
                Assert.Equal("山田", Get<Ctl_GcColorText>("txtGotantou").Text);
                Assert.Equal("外税計", Get<Label>("lblZeiSum_Title").Text);
                Assert.Equal(1, Records());
                // Field 36 holds the line's slip-type code, and a new line starts as 510.
                Assert.Equal("510", Str(0, 36));
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void F7_AnOrderNumberTurnsTheUnshippedOrderLinesIntoASalesSlip()
        {
            // With an empty customer and order U11J01, the order supplies the customer and the
            // subject.
            NewSlip("", "U11J01");
            try
            {
                Assert.Equal("Add_2", Mode());
                Assert.Equal("U11C1", Get<Ctl_GcColorText>("txtTokskCd").Text);
                Assert.Equal("受注件名", Get<Ctl_GcColorText>("txtKenmei").Text);
                // Four records: three converted lines and one blank line.
                Assert.Equal(4, Records());
                // 行 1 はそのまま、行 2 は出荷済み 1 個を除いた 3 個、行 3（全量出荷）は来ない、行 4 の 412 は 512
                Assert.Equal(new object[] { 10m, 10000m, 3m, 3000m, 2m, 1000m },
                             new object[] { Dec(0, 17), Dec(0, 24), Dec(1, 17), Dec(1, 24), Dec(2, 17), Dec(2, 24) });
                Assert.Equal(new[] { "510", "510", "512" }, new[] { Str(0, 36), Str(1, 36), Str(2, 36) });
                // Field 2 carries the order line number, 2 for the second converted line.
                Assert.Equal(2, (int)Dec(1, 2));
                // Field 32 carries the JDATA_NO of the order the line came from.
                Assert.Equal(D11Data.C_JDATA_NO, (int)Dec(0, 32));
                // Tax is 10% of 10000 + 3000 + 1000 = 14000, which gives 1400 and a total of
                // 15400.
                Assert.Equal(1400m, Get<Ctl_GcColorNum>("txtZeiSum").Value);
                Assert.Equal(15400m, Gokei());
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void F8_ShowsTheSlipEditableWithItsSavedTax_WithoutEditRightReadOnly()
        {
            ShowSlip("SubF8Syori");
            try
            {
                Assert.Equal("Edit_2", Mode());
                Assert.Equal(3, Records());
                Assert.Equal("U11H2", Str(1, 4));
                Assert.Equal(1540m, Get<Ctl_GcColorNum>("txtZeiSum").Value);
                Assert.Equal(16940m, Gokei());
                // With the edit right, the quantity cell of record 0 is unlocked and the header
                // panel is enabled.
                Assert.False(Sheet().Cells[Fld(17).Dan, Fld(17).Retu].Locked);
                Assert.True(Get<Panel>("pnlHd").Enabled);
            }
            finally
            {
                m_Scr.Dispose();
            }

            Open();
            try
            {
                // GetValue returns m_Kengen boxed, so the Edit flag is cleared on that object and
                // written back with SetField for the form to see it.
                object kengen = typeof(FRM_D11_001).GetField("m_Kengen", C_ANY).GetValue(m_Scr.Form);
                kengen.GetType().GetField("Edit").SetValue(kengen, false);
                SetField("m_Kengen", kengen);
                Call("SubF8Syori");
                Get<Ctl_GcColorText>("txtDenNo").Text = D11Data.C_DATA_NO.ToString();
                Call("KeyCtl_KeyDown", Get<Control>("txtDenNo"), new KeyEventArgs(Keys.Return));
                Assert.Equal("Edit_2", Mode());
                // Without the edit right, only the two saved lines show, with no blank record, the
                // quantity is locked and the header is disabled.
                Assert.Equal(2, Records());
                Assert.True(Sheet().Cells[Fld(17).Dan, Fld(17).Retu].Locked);
                Assert.False(Get<Panel>("pnlHd").Enabled);
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void F9_ShowsTheSlipReadOnly()
        {
            ShowSlip("SubF9Syori");
            try
            {
                Assert.Equal("Delete_2", Mode());
                // Delete mode shows the two lines with cells locked and the header disabled, and
                // F10 stays enabled.
                Assert.Equal(2, Records());
                Assert.True(Sheet().Cells[Fld(4).Dan, Fld(4).Retu].Locked);
                Assert.False(Get<Panel>("pnlHd").Enabled);
                Assert.True(Get<Button>("btnF10").Enabled);
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void F10_CopiesTheSlipForAnotherCustomerAndCashFlag()
        {
            ShowSlip("SubF8Syori");
            try
            {
                // The timer fills in and confirms the copy dialog FRM_D11_002 while SubF10Syori is
                // still running.
                using (Timer tmr = new Timer { Interval = 100 })
                {
                    tmr.Tick += (s, e) =>
                    {
                        foreach (Form f in Application.OpenForms)
                        {
                            if (f is FRM_D11_002 dlg && dlg.Visible)
                            {
                                tmr.Stop();
                                // Copy target: customer C2 and the cash flag.
                                dlg.Controls.Find("txtTokskCd", true)[0].Text = "U11C2";
                                ((RadioButton)dlg.GetType().GetField("radCash", C_ANY).GetValue(dlg)).Checked = true;
                                Click(dlg, "btnOk");
                                return;
                            }
                        }
                    };
                    tmr.Start();
                    Call("SubF10Syori");
                }
                Assert.Equal("Add_2", Mode());
                Assert.Equal("U11C2", Get<Ctl_GcColorText>("txtTokskCd").Text);
                Assert.Equal("佐藤", Get<Ctl_GcColorText>("txtGotantou").Text);
                Assert.Equal("20261220", Get<Ctl_GcColorDate>("txtSimeYmd").Text);
                // After the copy, the cash flag is checked, the closing date follows C2, and the
                // copied lines' slip type changes from 510 to 520.
                Assert.True(Get<RadioButton>("radGenkakeFl_Cash").Checked);
                Assert.Equal(new[] { "520", "520" }, new[] { Str(0, 36), Str(1, 36) });
                Assert.Equal(11400m, Dec(0, 24));
                Assert.Equal(1540m, Get<Ctl_GcColorNum>("txtZeiSum").Value);
                Assert.True(Get<bool>("m_bCopyAddExMode"));
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void Grid_ProductThenQuantityFillTheLineAndRecalculateCostAmountTaxAndTotal()
        {
            NewSlip("U11C1");
            try
            {
                // The product fills in its name, warehouse, cost 600 and price 1000, and a blank
                // record is added after it.
                Input(0, 4, "U11H1");
                Assert.Equal("試験商品一", Str(0, 5));
                Assert.Equal("U11S", Str(0, 7));
                Assert.Equal(600m, Dec(0, 21));
                Assert.Equal(1000m, Dec(0, 23));
                Assert.Equal(2, Records());

                // Quantity 12 gives weight 12 × 0.5 = 6, cost 12 × 600 = 7200, amount 12 × 1000 =
                // 12000, and tax 1200 in field 42, for a total of 13200.
                Input(0, 17, 12m);
                Assert.Equal(6m, Dec(0, 18));
                Assert.Equal(7200m, Dec(0, 22));
                Assert.Equal(12000m, Dec(0, 24));
                Assert.Equal(1200m, Dec(0, 42));
                Assert.Equal(13200m, Gokei());

                // 値引：伝票毎外税の税は（税抜＋値引）× 税率
                Ctl_GcColorNum nebiki = Get<Ctl_GcColorNum>("txtNebiki");
                nebiki.Value = -1000m;
                nebiki.Modified = true;
                // With a discount of −1000, tax is (12000 − 1000) × 10% = 1100 and the total is
                // 12000 − 1000 + 1100 = 12100.
                Call("txtNebiki_Validating", nebiki, null);
                Assert.Equal(1100m, Get<Ctl_GcColorNum>("txtZeiSum").Value);
                Assert.Equal(12100m, Gokei());
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void Grid_AProductMadeInTheProductRegistrationTakesItsPricesAndAmounts()
        {
            NewSlip("U11C1");
            try
            {
                // U11H3 has an empty product kind and tax code A2, yet 3 pieces still give cost
                // 1800, amount 3000 and total 3300, and no message box appears.
                Input(0, 4, "U11H3");
                Assert.Equal("登録商品", Str(0, 5));
                Input(0, 17, 3m);
                Assert.Equal(new[] { 600m, 1800m, 1000m, 3000m }, new[] { Dec(0, 21), Dec(0, 22), Dec(0, 23), Dec(0, 24) });
                Assert.Equal(3300m, Gokei());
                Assert.Empty(m_Scr.Messages);
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void Grid_QuantityTakesTheCustomersQuantityTierPriceWhenTheSettingAllowsIt()
        {
            // The price setting is global, so the finally block restores it.
            FKDef.genmTokhinTankaKbn old = FK01.gunyTOKHIN_TANKA_KBN;
            FK01.gunyTOKHIN_TANKA_KBN = FKDef.genmTokhinTankaKbn.TokHinTnk;
            NewSlip("U11C1");
            try
            {
                Input(0, 4, "U11H1");
                // With no quantity yet, the line takes the 920 tier.
                Assert.Equal(920m, Dec(0, 23));
                Input(0, 17, 12m);
                // Quantity 12 moves the line to the 900 tier: 12 × 900 = 10800.
                Assert.Equal(900m, Dec(0, 23));
                Assert.Equal(10800m, Dec(0, 24));
            }
            finally
            {
                FK01.gunyTOKHIN_TANKA_KBN = old;
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void Grid_PriceBasisByWeightTakesTheWeightPriceAndAmountByWeight()
        {
            NewSlip("U11C1");
            try
            {
                Input(0, 4, "U11H1");
                Input(0, 17, 12m);
                // Price basis 2 shows 重量 and switches to weight prices: amount 6 × 200 = 1200 and
                // cost 6 × 120 = 720.
                Input(0, 12, "2");
                Assert.Equal("重量", Str(0, 13));
                Assert.Equal(200m, Dec(0, 23));
                Assert.Equal(1200m, Dec(0, 24));
                Assert.Equal(120m, Dec(0, 21));
                Assert.Equal(720m, Dec(0, 22));
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void Grid_F4OnThePriceOpensThePriceDialogAndTakesThePickedPrice()
        {
            NewSlip("U11C1");
            try
            {
                Input(0, 4, "U11H1");
                Input(0, 17, 12m);
                // Picking row 0 of the price dialog gives 980, and the amount becomes 12 × 980 =
                // 11760.
                Sansyo<FRM_FK08>(0, 23, Keys.F4, dlg =>
                {
                    DialogSheet(dlg).SetActiveCell(0, 0);
                    Click(dlg, "btnSelect");
                });
                Assert.Equal(980m, Dec(0, 23));
                Assert.Equal(11760m, Dec(0, 24));
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void Grid_F3OnTheLotTakesThePickedLotAndItsCost()
        {
            NewSlip("U11C1");
            try
            {
                Input(0, 4, "U11H2");
                Input(0, 17, 2m);
                Sansyo<FRM_FK13_LOT>(0, 9, Keys.F3, dlg =>
                {
                    // Row 1 is the second lot, so cost 1480 goes into fields 21 and 63 and the
                    // cost amount becomes 2 × 1480 = 2960.
                    DialogSheet(dlg).SetActiveCell(1, 0);
                    Click(dlg, "btnSelect");
                });
                Assert.Equal("U11-L2", Str(0, 9));
                Assert.Equal(991002m, Dec(0, 10));
                Assert.Equal(1480m, Dec(0, 21));
                Assert.Equal(1480m, Dec(0, 63));
                Assert.Equal(2960m, Dec(0, 22));
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void Grid_F4OnTheOrderNumberFillsTheLineFromThePickedOrderLine_AndALineAlreadyOnTheSlipIsFound()
        {
            NewSlip("", "U11J01");
            try
            {
                // The last record is the blank one after the converted lines.
                int rec = Records() - 1;
                Sansyo<FRM_D11_003>(rec, 1, Keys.F4, dlg =>
                {
                    // Searches order U11J02 and picks its only line: 7 × 990 = 6930.
                    dlg.Controls.Find("txtJyuNo", true)[0].Text = "U11J02";
                    ((Button)dlg.GetType().GetField("btnSearch", C_ANY).GetValue(dlg)).PerformClick();
                    DialogSheet(dlg).SetActiveCell(0, 0);
                    ((Button)dlg.GetType().GetField("btnSelect", C_ANY).GetValue(dlg)).PerformClick();
                });
                Assert.Equal("U11J02", Str(rec, 1));
                Assert.Equal(7m, Dec(rec, 17));
                Assert.Equal(990m, Dec(rec, 23));
                Assert.Equal(6930m, Dec(rec, 24));
                Assert.Equal(D11Data.C_JDATA_NO + 1, (int)Dec(rec, 32));
                // A new blank record follows the filled one, so the count grows by one.
                Assert.Equal(rec + 2, Records());

                Assert.Equal(0, Call("SearchJMeiSeq_In_SpdRows", D11Data.C_JDATA_NO, 1, rec * 2));
                Assert.Equal(15, Call("SearchJMeiSeq_In_SpdRows", D11Data.C_JDATA_NO, 1, 0));
            }
            finally
            {
                m_Scr.Dispose();
            }
        }

        [Fact]
        public void Grid_CtrlUDIMoveTheLineUpAndDownAndInsertABlankLine_TabLeavesTheGrid()
        {
            NewSlip("", "U11J01");
            try
            {
                // Opens field 25 of record 1, the 3-piece line.
                Control ed = Edit(1, 25);
                // Ctrl+U swaps record 1 with record 0.
                Key(ed, Keys.Control | Keys.U);
                Assert.Equal(new[] { 3m, 10m }, new[] { Dec(0, 17), Dec(1, 17) });
                // The editor is read again after each key, because the key moves it along with the
                // line.
                ed = Get<Control>("m_curEditor");
                Key(ed, Keys.Control | Keys.D);
                Assert.Equal(new[] { 10m, 3m }, new[] { Dec(0, 17), Dec(1, 17) });
                ed = Get<Control>("m_curEditor");
                Key(ed, Keys.Control | Keys.I);
                Assert.Equal(5, Records());
                Assert.Equal("", Str(1, 4));
                Assert.Equal(3m, Dec(2, 17));

                ed = Get<Control>("m_curEditor");
                // With the editor made active, ProcessDialogKey returning true shows that Tab was
                // handled and the focus left the grid editor.
                m_Scr.Form.ActiveControl = ed;
                Assert.True((bool)Call("ProcessDialogKey", Keys.Tab));
                Assert.NotSame(ed, m_Scr.Form.ActiveControl);
            }
            finally
            {
                m_Scr.Dispose();
            }
        }
    }
}

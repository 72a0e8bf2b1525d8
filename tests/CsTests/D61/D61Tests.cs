/*
 * Seeds transfer data once for the class through the fixture and drives the product transfer
 * screen through opening, F7, F8, F9 and F11. The fixture's constructor clears leftovers with its
 * own Dispose, then inserts an office, a warehouse, a finished product with two parts, an order, a
 * transfer slip numbered C_DATA_NO and a sale line holding the slip's lot serial. Each test
 * instance swaps the global program ID for D61 and puts it back in Dispose. NewSlip and ShowSlip
 * call the screen's function-key methods, fill the key fields and send Enter through its key
 * handler.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.D61
{
    /// <summary>
    /// The rows of the D61 tests (codes U61…): an office and warehouse, a finished product kept by lot and two parts,
    /// an order with a line of the finished product, a transfer slip with two lines, and a sale of the slip's lot.
    /// </summary>
    public sealed class D61Data : IDisposable
    {
        /// <summary>
        /// Used as data number, slip number and lot serial of the transfer slip, as order data
        /// number, and as the sale's data number; F8 and F9 enter it as the slip number.
        /// </summary>
        public const int C_DATA_NO = 996101;

        public D61Data()
        {
            StartSession();
            // Calls Dispose before inserting, so leftovers of a run that stopped before cleanup
            // are removed first.
            Dispose();
            Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@KAISYA_CD, 'U61J', N'振替事業所')");
            Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_NM, SOUKO_RM, JIGYOU_CD, SIYO_KBN) VALUES (@KAISYA_CD, 'U61S', N'振替倉庫', N'振替倉庫', 'U61J', 1)");
            // U61K has LOT_FL 1, and the F7 test expects its lot number field to be editable; the
            // unit names 箱 and kg are what F7 shows.
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_NM2, SIYO_KBN, LOT_FL, KNG_HSU_FL, SOUKO_CD, JIGYOU_CD, TANI_NM, JUR_TANI_NM) VALUES " +
                 "(@KAISYA_CD, 'U61K', N'詰合せセット', N'', 1, 1, 1, 'U61S', 'U61J', N'箱', 'kg'), " +
                 "(@KAISYA_CD, 'U61P1', N'部品一', N'', 1, 0, 0, 'U61S', 'U61J', N'個', 'kg'), " +
                 "(@KAISYA_CD, 'U61P2', N'部品二', N'', 1, 0, 0, 'U61S', 'U61J', N'個', 'kg')");
            Exec("INSERT INTO D06_JYU_HD (KAISYA_CD, JDATA_NO, JYU_NO, DEN_YMD, TOKSK_CD) VALUES (@KAISYA_CD, @p0, 'U61J01', '20261201', '')", C_DATA_NO);
            Exec("INSERT INTO D07_JYU_BD (KAISYA_CD, JDATA_NO, JMEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, NOUKI_YMD, SUR, TANKA, KIN) VALUES " +
                 "(@KAISYA_CD, @p0, 1, 1, '410', 'U61P1', '20261210', 3, 500, 1500), (@KAISYA_CD, @p0, 2, 2, '410', 'U61K', '20261215', 5, 3000, 15000)", C_DATA_NO);
            Exec("INSERT INTO D61_PRD_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, TAN_CD, JIGYOU_CD, KANSEIHIN_CD, START_YMD, END_YMD, SOUKO_CD, LOT_NO, LOT_RENBAN, " +
                 "SELL_BY_YMD, KIKAKU, TANI_NM, SUR, JUR, TANKA, KIN, BIKOU, MEMO, JDATA_NO, JMEI_SEQ, JYU_NO, CNTER) VALUES (@KAISYA_CD, @p0, @p0, '20261201', " +
                 "'9999', 'U61J', 'U61K', '20261201', '20261202', 'U61S', 'U61-L1', @p0, '20270331', N'箱入', N'箱', 5, 2.5, 1200, 6000, N'試験の振替', " +
                 "N'振替のメモ', @p0, 2, 'U61J01', 1)", C_DATA_NO);
            // Two part lines: U61P1 with KOUSEI_SUR 2 and U61P2 with amount 2000. The F8 test
            // reads both values back from the grid.
            Exec("INSERT INTO D62_PRD_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, KIKAKU, SOUKO_CD, KOUSEI_SUR, SUR, TANI_NM, JUR, " +
                 "TANKA, KIN, BIKOU, CHECK_MK) VALUES (@KAISYA_CD, @p0, 1, 1, 'A11', 'U61P1', N'部品一', N'規格一', 'U61S', 2, 10, N'個', 1.5, 400, 4000, N'備考一', 1), " +
                 "(@KAISYA_CD, @p0, 2, 2, 'A11', 'U61P2', N'部品二', N'', 'U61S', 1, 5, N'個', 0, 400, 2000, N'', 0)", C_DATA_NO);
            // A sale line of U61K carrying the slip's lot serial; with it in place, the F8 test
            // expects the lot number to be read-only.
            Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, LOT_RENBAN) VALUES (@KAISYA_CD, @p0, 1, 1, '510', 'U61K', @p0)", C_DATA_NO);
        }

        public void Dispose()
        {
            // Deletes detail rows before their headers, and the masters after every row that uses
            // them.
            Exec("DELETE FROM D12_URI_BD WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", C_DATA_NO);
            Exec("DELETE FROM D62_PRD_BD WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", C_DATA_NO);
            Exec("DELETE FROM D61_PRD_HD WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", C_DATA_NO);
            Exec("DELETE FROM D07_JYU_BD WHERE JDATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", C_DATA_NO);
            Exec("DELETE FROM D06_JYU_HD WHERE JDATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", C_DATA_NO);
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'U61%' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M50_SOUKO WHERE SOUKO_CD = 'U61S' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD = 'U61J' AND KAISYA_CD = @KAISYA_CD");
        }
    }

    /// <summary>商品振替入力（FkHb_D61）：開く、F7（振替先商品で伝票の入力へ）、F8・F9（伝票の読み込みと表示）、F11。</summary>
    public class D61Tests : IClassFixture<D61Data>, IDisposable
    {
        // 明細の表示項目（Def.enmSpdKariKnjCol）
        private const int C_DEN_KBN = 1;
        private const int C_SHOHIN_CD = 2;
        private const int C_HS_SUR = 10;
        private const int C_KIN = 16;

        /// <summary>
        /// Global program ID as it was before the test, restored in Dispose.
        /// </summary>
        private readonly string m_PgId;

        public D61Tests(D61Data PI_Data)
        {
            m_PgId = FK01.gstrPgID;
            FK01.gstrPgID = "D61";
        }

        public void Dispose()
        {
            FK01.gstrPgID = m_PgId;
        }

        /// <summary>
        /// Sends Return to the screen's key handler with the named control as sender, as if Enter
        /// were pressed in that control.
        /// </summary>
        private static void Enter(SlipScreen<FRM_D61_001> PI_Scr, string PI_Ctl)
        {
            PI_Scr.Call("KeyCtl_KeyDown", PI_Scr.Get<Control>(PI_Ctl), new KeyEventArgs(Keys.Return));
        }

        /// <summary>F7 で新規にし、受注No と振替先商品を入れて Enter</summary>
        private static void NewSlip(SlipScreen<FRM_D61_001> PI_Scr, string PI_JyuNo, string PI_HinCd)
        {
            // F7 comes first, so the codes go onto a new slip.
            PI_Scr.Call("SubF7Syori");
            PI_Scr.Get<Ctl_GcColorText>("txtJyuNo").Text = PI_JyuNo;
            PI_Scr.Get<Ctl_GcColorText>("txtKanseihinCd").Text = PI_HinCd;
            Enter(PI_Scr, "txtKanseihinCd");
        }

        /// <summary>F8 か F9 で伝票No を入れて Enter</summary>
        private static void ShowSlip(SlipScreen<FRM_D61_001> PI_Scr, string PI_FKey, string PI_DenNo)
        {
            // PI_FKey names the screen's F8 or F9 method, which is called before the slip number
            // is entered.
            PI_Scr.Call(PI_FKey);
            PI_Scr.Get<Ctl_GcColorText>("txtDenNo").Text = PI_DenNo;
            Enter(PI_Scr, "txtDenNo");
        }

        [Fact]
        public void Open_StartsANewSlip_LaysOutTheGridWithWarehouseBySetting_HelpFollowsTheFocus()
        {
            // Numbering row of kind A: with the input method the slip number starts blank;
            // otherwise it is the stored number plus one, e.g. DEN_NO 41 gives "42".
            DataRow saiban = Rows("SELECT SAIBANHOU, DEN_NO FROM C10_SAIBAN WHERE SAIBAN_KBN = 'A' AND KAISYA_CD = @KAISYA_CD").Rows[0];
            // The global warehouse setting is saved and put back in finally, so a failing
            // assertion does not leave it changed for other tests.
            FKDef.genmKyokaKbn souko = FK01.gunyUSE_SOUKO;
            try
            {
                FK01.gunyUSE_SOUKO = FKDef.genmKyokaKbn.Ari;
                using (SlipScreen<FRM_D61_001> scr = new SlipScreen<FRM_D61_001>())
                {
                    Assert.Equal("Add_1", scr.Mode);
                    string expected = Convert.ToInt32(saiban["SAIBANHOU"]) == (int)FKDef.genmSaibanHou.Nyuryoku ? "" : (Convert.ToInt32(saiban["DEN_NO"]) + 1).ToString();
                    Assert.Equal(expected, scr.Get<Ctl_GcColorText>("txtDenNo").Text);
                    // With the warehouse setting on, the grid has 21 columns, with columns 4 and
                    // 13 shown and column 14 hidden.
                    Assert.Equal(21, scr.Sheet.ColumnCount);
                    Assert.True(scr.Sheet.Columns[4].Visible && scr.Sheet.Columns[13].Visible);
                    Assert.False(scr.Sheet.Columns[14].Visible);
                    Assert.Equal(FK01.gstrKIKAKU_TITLE, scr.Get<Label>("lblKikaku_Title").Text);
                    // Moving the focus puts the help for the finished product code in the help
                    // label.
                    scr.Focus("txtKanseihinCd");
                    Assert.StartsWith("【振替先商品コード】", scr.Get<Label>("lblSetumei").Text);
                }
                // A new screen opened with the setting off hides column 4 and the warehouse title,
                // so the layout follows the setting at the time the screen opens.
                FK01.gunyUSE_SOUKO = 0;
                using (SlipScreen<FRM_D61_001> scr = new SlipScreen<FRM_D61_001>())
                {
                    Assert.False(scr.Sheet.Columns[4].Visible);
                    Assert.False(scr.Get<Label>("lblSouko_Title").Visible);
                }
            }
            finally
            {
                FK01.gunyUSE_SOUKO = souko;
            }
        }

        [Fact]
        public void F7_FinishedProductGivesTheHeaderDefaultsOrderLineAndANewPartLine_UnknownCodesStay()
        {
            using (SlipScreen<FRM_D61_001> scr = new SlipScreen<FRM_D61_001>())
            {
                // A known order and finished product move the screen to Add_2 and fill the header
                // defaults: product name, today's date, the inputter, quantity 1, an editable lot
                // number and the unit names.
                NewSlip(scr, "U61J01", "U61K");
                Assert.Equal("Add_2", scr.Mode);
                Assert.Equal("詰合せセット", scr.Get<Label>("lblKanseihinNm").Text);
                Assert.Equal(DateTime.Today.ToString("yyyyMMdd"), scr.Get<Ctl_GcColorDate>("txtDenYmd").Text);
                Assert.Equal(FK01.gstrInpMan, scr.Get<Ctl_GcColorText>("txtTanCd").Text);
                Assert.Equal(1m, scr.Get<Ctl_GcColorNum>("txtSur").Value);
                Assert.True(scr.Get<Ctl_GcColorText>("txtLotNo").Enabled);
                Assert.False(scr.Get<Ctl_GcColorText>("txtLotNo").ReadOnly);
                Assert.Equal("kg", scr.Get<Label>("lblJurTani").Text);
                Assert.Equal("箱", scr.Get<Ctl_GcColorCombo>("cboTaniNm").Text);
                // 受注明細は受注伝票の振替先商品の行
                Assert.Equal("U61J01", scr.Get<Ctl_GcColorText>("txtJyuNo_Hd").Text);
                Assert.Equal("2", scr.Get<Label>("lblJLineNo_Hd").Text);
                Assert.Equal("2026/12/15", scr.Get<Label>("lblNoukiYmd").Text);
                Assert.Equal("15,000", scr.Get<Label>("lblJyuKin").Text);
                // The grid starts with a single part line, and the total shows 0.
                Assert.Equal(3, scr.Get<Ctl_GcColorCombo>("cboEditor_Denku").Items.Count);
                Assert.Equal(1, scr.Records);
                Assert.Equal("部品", scr.Cell(0, C_DEN_KBN).Value);
                Assert.Equal("0", scr.Get<Label>("lblKin").Text);
                Assert.True(scr.Get<Panel>("pnlHd").Enabled);

                // An unknown product code, and then a part with no line on the order, each leave
                // the screen in Add_1 with one message, in that order.
                NewSlip(scr, "", "U61XX");
                Assert.Equal("Add_1", scr.Mode);
                NewSlip(scr, "U61J01", "U61P2");
                Assert.Equal("Add_1", scr.Mode);
                Assert.Equal(new[] { "振替先商品コードが商品マスタにないか、使用区分がOFFです。", "受注伝票に振替先商品の明細がありません。" }, scr.Messages.ToArray());
            }
        }

        [Fact]
        public void F8_ReadsAndShowsTheSlip_LotFieldsLockedByItsSale_WithoutEditRightReadOnly()
        {
            using (SlipScreen<FRM_D61_001> scr = new SlipScreen<FRM_D61_001>())
            {
                // Reading the fixture slip with F8 gives Edit_2 and fills the header from the
                // slip, with the names taken from the office and warehouse masters.
                ShowSlip(scr, "SubF8Syori", D61Data.C_DATA_NO.ToString());
                Assert.Equal("Edit_2", scr.Mode);
                Assert.Equal("U61K", scr.Get<Ctl_GcColorText>("txtKanseihinCd").Text);
                Assert.Equal("20261201", scr.Get<Ctl_GcColorDate>("txtDenYmd").Text);
                Assert.Equal("振替事業所", scr.Get<Label>("lblJigyouRm").Text);
                Assert.Equal("振替倉庫", scr.Get<Ctl_GcColorText>("txtSoukoRm").Text);
                Assert.Equal("U61-L1", scr.Get<Ctl_GcColorText>("txtLotNo").Text);
                Assert.True(scr.Get<Ctl_GcColorText>("txtLotNo").ReadOnly);
                Assert.Equal(D61Data.C_DATA_NO.ToString(), scr.Get<Label>("lblLotRenban").Text);
                Assert.Equal("箱入", scr.Get<Ctl_GcColorText>("txtKikaku").Text);
                Assert.Equal(1200m, scr.Get<Ctl_GcColorNum>("txtTanka").Value);
                Assert.Equal("6,000", scr.Get<Label>("lblKin").Text);
                Assert.Equal("2", scr.Get<Label>("lblJLineNo_Hd").Text);
                // Three grid rows here against two without edit right below, so the extra row
                // comes only with the right to edit.
                Assert.Equal(3, scr.Records);
                Assert.Equal("U61P1", scr.Cell(0, C_SHOHIN_CD).Value);
                Assert.Equal(2m, Convert.ToDecimal(scr.Cell(0, C_HS_SUR).Value));
                Assert.Equal(2000m, Convert.ToDecimal(scr.Cell(1, C_KIN).Value));
                Assert.False(scr.Cell(0, C_SHOHIN_CD).Locked);
                Assert.True(scr.Get<Panel>("pnlHd").Enabled);

                // An unknown slip number leaves the screen in Edit_1 with a message.
                ShowSlip(scr, "SubF8Syori", "996199");
                Assert.Equal("Edit_1", scr.Mode);
                Assert.Equal("指定された伝票Noの商品振替伝票がありません。", scr.Messages[0]);
            }
            using (SlipScreen<FRM_D61_001> scr = new SlipScreen<FRM_D61_001>())
            {
                // The rights object is read, its Edit field is cleared by reflection, and it is
                // stored back with Set before the slip is read.
                object kengen = scr.Get<object>("m_Kengen");
                kengen.GetType().GetField("Edit").SetValue(kengen, false);
                scr.Set("m_Kengen", kengen);
                ShowSlip(scr, "SubF8Syori", D61Data.C_DATA_NO.ToString());
                // Without edit right the mode stays Edit_2, but only the stored lines show, the
                // cells are locked and the header panel is disabled.
                Assert.Equal("Edit_2", scr.Mode);
                Assert.Equal(2, scr.Records);
                Assert.True(scr.Cell(0, C_SHOHIN_CD).Locked);
                Assert.False(scr.Get<Panel>("pnlHd").Enabled);
            }
        }

        [Fact]
        public void F9_ShowsTheSlipReadOnly()
        {
            using (SlipScreen<FRM_D61_001> scr = new SlipScreen<FRM_D61_001>())
            {
                // F9 gives Delete_2 with the same read-only view: stored lines only, locked cells
                // and a disabled header panel.
                ShowSlip(scr, "SubF9Syori", D61Data.C_DATA_NO.ToString());
                Assert.Equal("Delete_2", scr.Mode);
                Assert.Equal(2, scr.Records);
                Assert.True(scr.Cell(0, C_SHOHIN_CD).Locked);
                Assert.False(scr.Get<Panel>("pnlHd").Enabled);
                Assert.Equal("U61P2", scr.Cell(1, C_SHOHIN_CD).Value);
            }
        }

        [Fact]
        public void F11_HidesTheHeaderThenShowsItShrunkOnASlip_FullSizeOnTheKeyFields()
        {
            using (SlipScreen<FRM_D61_001> scr = new SlipScreen<FRM_D61_001>())
            {
                GroupBox grpHd = scr.Get<GroupBox>("grpHd");
                // Header height on a new slip, which both a new slip and F7 are expected to keep.
                int full = grpHd.Height;
                // On a new slip, two presses end with the header shown at full height.
                scr.Call("SubF11Syori");
                scr.Call("SubF11Syori");
                Assert.True(grpHd.Visible);
                Assert.Equal(full, grpHd.Height);

                // With a slip shown, the first press hides the header and the second shows it
                // smaller, with the memo 22 high and help text in the label.
                ShowSlip(scr, "SubF8Syori", D61Data.C_DATA_NO.ToString());
                scr.Call("SubF11Syori");
                Assert.False(grpHd.Visible);
                scr.Call("SubF11Syori");
                Assert.True(grpHd.Visible);
                Assert.True(grpHd.Height < full);
                Assert.Equal(22, scr.Get<Ctl_GcColorText>("txtMemo").Height);
                Assert.StartsWith("【", scr.Get<Label>("lblSetumei").Text);

                // Going back to a new slip with F7 restores the full height.
                scr.Call("SubF7Syori");
                Assert.Equal(full, grpHd.Height);
            }
        }
    }
}

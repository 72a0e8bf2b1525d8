/*
 * Tests for the import-expense entry form FRM_D33_001, which is driven through SlipScreen by
 * calling its handlers by name, typing into its controls and reading its grid cells and messages,
 * with results checked against the database through Exec and Rows. D33Data is a class fixture that
 * inserts one supplier, two products and two purchase slips once for the whole test class. Each
 * D33Tests instance deletes the import-expense slips that earlier tests wrote and resets the
 * allocations on the target slip, so the tests do not depend on their order. While a test runs,
 * the global program ID is set to "D33", and Dispose puts the previous value back.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.D33
{
    /// <summary>
    /// The rows of the D33 tests (codes U33…): a supplier closing at month end, two products, a purchase slip of today with two
    /// purchase lines (the first with 50 of duty already allocated by another slip) and a tax line, and a purchase slip with
    /// only a tax line. Import-expense slips made by the tests are those of supplier U33T.
    /// </summary>
    public sealed class D33Data : IDisposable
    {
        /// <summary>
        /// DATA_NO and DEN_NO of the purchase slip with two allocatable lines; the tests enter it
        /// as the purchase slip number.
        /// </summary>
        public const int C_TARGET = 993301;
        /// <summary>
        /// DATA_NO and DEN_NO of the purchase slip with only a tax line, which the form must refuse
        /// as an allocation source.
        /// </summary>
        public const int C_TAX_ONLY = 993302;

        public D33Data()
        {
            StartSession();
            // Clears any U33T rows still in the database before inserting, so the inserts below
            // cannot collide with rows left by an interrupted run.
            Dispose();
            // The F7 test expects this supplier's closing date to come out as the last day of the
            // current month.
            Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_NM2, SIRSK_RM, SIHSK_CD, SIYO_KBN, SIME_TYPE, SIME_YMD1, GENKAKE_FL, KNG_HSU_FL) " +
                 "VALUES (@KAISYA_CD, 'U33T', N'輸入商事', N'本社', N'輸入商事', 'U33T', 1, 0, 99, 1, 2)");
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, SIYO_KBN) VALUES (@KAISYA_CD, 'U33T1', N'輸入コーヒー豆', 1), (@KAISYA_CD, 'U33T2', N'輸入紅茶', 1)");
            // Same yyyyMMdd format the F7 test compares the screen's slip date against.
            string today = DateTime.Today.ToString("yyyyMMdd");
            foreach (int no in new[] { C_TARGET, C_TAX_ONLY })
            {
                // Each slip uses its number as both DATA_NO and DEN_NO. CNTER starts at 0; the
                // edit test later raises it to make the slip look changed by someone else.
                Exec("INSERT INTO D31_SIR_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, SIRSK_CD, SIRSK_NM1, SIHSK_CD, GENKAKE_FL, KEIJO_FL, TAX_PROC_FL, TAN_CD, CNTER) " +
                     "VALUES (@KAISYA_CD, @p0, @p0, @p1, 'U33T', N'輸入商事', 'U33T', 1, 1, 1, '9999', 0)", no, today);
            }
            Exec("INSERT INTO D32_SIR_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, KIKAKU, SUR, JUR, TANKA, KIN, ZEIOFF, HAIFU_KIN_KANZEI, HAIFU_TANKA) VALUES " +
                 "(@KAISYA_CD, @p0, 1, 1, '110', 'U33T1', N'輸入コーヒー豆', N'1kg袋', 10, 5, 1000, 10000, 10000, 50, 1005), " +
                 "(@KAISYA_CD, @p0, 2, 2, '110', 'U33T2', N'輸入紅茶', N'500g缶', 4, 8, 5000, 20000, 20000, 0, 5000), " +
                 "(@KAISYA_CD, @p0, 3, 999, '965', '', N'消費税', N'', 0, 0, 0, 0, 0, 0, 0), " +
                 "(@KAISYA_CD, @p1, 1, 999, '965', '', N'消費税', N'', 0, 0, 0, 0, 0, 0, 0)", C_TARGET, C_TAX_ONLY);
        }

        public void Dispose()
        {
            // Lines are deleted first because they are found through their header's supplier; once
            // the headers are gone this subquery could no longer reach them. The import-expense
            // slips the tests write also belong to U33T, so they are removed here too.
            Exec("DELETE FROM D32_SIR_BD WHERE DATA_NO IN (SELECT DATA_NO FROM D31_SIR_HD WHERE SIRSK_CD = 'U33T' AND KAISYA_CD = @KAISYA_CD) AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM D31_SIR_HD WHERE SIRSK_CD = 'U33T' AND KAISYA_CD = @KAISYA_CD");
            // LIKE 'U33T%' matches both products, U33T1 and U33T2.
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'U33T%' AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD = 'U33T' AND KAISYA_CD = @KAISYA_CD");
        }
    }

    /// <summary>輸入経費入力（FkHb_D33）：新規、仕入伝票の明細、関税・諸経費と再配賦、明細の入力、更新・修正・削除、取消と終了、入力のチェック。</summary>
    public class D33Tests : IClassFixture<D33Data>, IDisposable
    {
        // 明細の項目：配賦(関税)・配賦(諸経費)・配賦済(関税)
        private const int C_KANZEI = 6;
        private const int C_KEIHI = 7;
        private const int C_KANZEI_SUMI = 8;

        /// <summary>
        /// Program ID in effect before this test, restored in Dispose.
        /// </summary>
        private readonly string m_PgId;

        public D33Tests(D33Data PI_Data)
        {
            m_PgId = FK01.gstrPgID;
            // The form reads this global, so it must be set before any SlipScreen is created.
            FK01.gstrPgID = "D33";
            // xUnit builds a new instance for every test, so this runs before each one. It removes
            // only import-expense slips (SIR_DEN_TYPE_FL = 1) and leaves the fixture's purchase
            // slips in place.
            Exec("DELETE FROM D32_SIR_BD WHERE DATA_NO IN (SELECT DATA_NO FROM D31_SIR_HD WHERE SIRSK_CD = 'U33T' AND SIR_DEN_TYPE_FL = 1 AND KAISYA_CD = @KAISYA_CD) AND KAISYA_CD = @KAISYA_CD");
            Exec("DELETE FROM D31_SIR_HD WHERE SIRSK_CD = 'U33T' AND SIR_DEN_TYPE_FL = 1 AND KAISYA_CD = @KAISYA_CD");
            Exec("UPDATE D32_SIR_BD SET HAIFU_KIN_KANZEI = CASE WHEN MEI_SEQ = 1 THEN 50 ELSE 0 END, HAIFU_KIN_SYOKEIHI = 0 WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", D33Data.C_TARGET);
        }

        public void Dispose()
        {
            FK01.gstrPgID = m_PgId;
        }

        private static void Enter(SlipScreen<FRM_D33_001> PI_Scr, string PI_Ctl)
        {
            // Sends Return through the form's shared key handler, with the control as sender, as
            // if the key were pressed in that field.
            PI_Scr.Call("KeyCtl_KeyDown", PI_Scr.Get<Control>(PI_Ctl), new KeyEventArgs(Keys.Return));
        }

        /// <summary>入力欄に打ち込んだように値を入れる</summary>
        private static void Type(SlipScreen<FRM_D33_001> PI_Scr, string PI_Ctl, string PI_Text)
        {
            GrapeCity.Win.Editors.EditBase ctl = PI_Scr.Get<GrapeCity.Win.Editors.EditBase>(PI_Ctl);
            ctl.Text = PI_Text;
            // Marks the field as edited, as a keyed entry would, and not only as holding new text.
            ctl.Modified = true;
        }

        /// <summary>F7 で仕入先を入れて Enter、仕入伝票No を入れて欄を出る</summary>
        private static void NewSlip(SlipScreen<FRM_D33_001> PI_Scr, string PI_SirskCd, int PI_SirDenNo)
        {
            PI_Scr.Call("SubF7Syori");
            Type(PI_Scr, "txtSirskCd", PI_SirskCd);
            Enter(PI_Scr, "txtSirskCd");
            // Only an accepted supplier moves the form to Add_2. With an unknown code the mode
            // stays Add_1 and the slip number is not entered.
            if (PI_Scr.Mode == "Add_2")
            {
                Type(PI_Scr, "txtSirDenNo", PI_SirDenNo.ToString());
                // The Validated handler is called directly because no real focus change happens in
                // the test.
                PI_Scr.Call("txtSirDenNo_Validated", null, EventArgs.Empty);
            }
        }

        /// <summary>関税・諸経費（と消費税）を入れて欄を出る</summary>
        private static void Amounts(SlipScreen<FRM_D33_001> PI_Scr, decimal PI_Kanzei, decimal PI_Keihi, decimal PI_Zei)
        {
            PI_Scr.Get<Ctl_GcColorNum>("txtKanzei").Value = PI_Kanzei;
            PI_Scr.Get<Ctl_GcColorNum>("txtKeihi").Value = PI_Keihi;
            PI_Scr.Get<Ctl_GcColorNum>("txtZei").Value = PI_Zei;
            // Moves the focus through the three fields in turn so each one is left once. The total
            // and gap labels then reflect the new values.
            PI_Scr.Focus("txtKanzei");
            PI_Scr.Focus("txtKeihi");
            PI_Scr.Focus("txtZei");
        }

        /// <summary>F8 か F9 で伝票No を入れて Enter</summary>
        private static void ShowSlip(SlipScreen<FRM_D33_001> PI_Scr, string PI_FKey, int PI_DenNo)
        {
            // PI_FKey is a handler name: SubF8Syori opens a slip for editing, SubF9Syori opens it
            // for deletion.
            PI_Scr.Call(PI_FKey);
            PI_Scr.Get<Ctl_GcColorText>("txtDenNo").Text = PI_DenNo.ToString();
            Enter(PI_Scr, "txtDenNo");
        }

        /// <summary>明細の配賦のセルに数値のエディタで入れて Enter</summary>
        private static void EditCell(SlipScreen<FRM_D33_001> PI_Scr, int PI_Rec, int PI_Fld, decimal PI_Value)
        {
            PI_Scr.Call("ShowEditor", PI_Rec, PI_Fld, true, false);
            Ctl_GcColorNum editor = PI_Scr.Get<Ctl_GcColorNum>("txtEditorNum");
            // Fails early if the cell is locked and no editor opened, instead of writing into a
            // hidden editor.
            Assert.True(editor.Visible);
            editor.Value = PI_Value;
            editor.Modified = true;
            // Return in the editor writes the cell and moves the current cell to the next
            // allocation cell.
            PI_Scr.Call("txtEditorNum_KeyDown", editor, new KeyEventArgs(Keys.Return));
        }

        private static DataTable ImportSlips()
        {
            // Import-expense slips are told apart by SIR_DEN_TYPE_FL = 1. The fixture's purchase
            // slips do not set this column and are not counted.
            return Rows("SELECT * FROM D31_SIR_HD WHERE SIRSK_CD = 'U33T' AND SIR_DEN_TYPE_FL = 1 AND KAISYA_CD = @KAISYA_CD");
        }

        private static DataTable Lines(int PI_DataNo)
        {
            return Rows("SELECT * FROM D32_SIR_BD WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD ORDER BY MEI_SEQ", PI_DataNo);
        }

        private static decimal Dec(DataRow PI_Row, string PI_Col)
        {
            return Convert.ToDecimal(PI_Row[PI_Col]);
        }

        private static decimal Num(SlipScreen<FRM_D33_001> PI_Scr, int PI_Rec, int PI_Fld)
        {
            return Convert.ToDecimal(PI_Scr.Cell(PI_Rec, PI_Fld).Value);
        }

        [Fact]
        public void F7_TheSupplierGivesTheHeaderWithItsNamesAndClosingDate_UnknownSupplierStays_HelpFollowsTheFocus()
        {
            // Numbering settings for slip kind '1'; they decide what the new-slip number field
            // shows.
            DataRow saiban = Rows("SELECT SAIBANHOU, DEN_NO FROM C10_SAIBAN WHERE SAIBAN_KBN = '1' AND KAISYA_CD = @KAISYA_CD").Rows[0];
            using (SlipScreen<FRM_D33_001> scr = new SlipScreen<FRM_D33_001>())
            {
                Assert.Equal("Add_1", scr.Mode);
                // With manual numbering the field starts blank; otherwise it shows the last DEN_NO
                // plus 1, for example 120 when DEN_NO is 119.
                string expected = Convert.ToInt32(saiban["SAIBANHOU"]) == (int)FKDef.genmSaibanHou.Nyuryoku ? "" : (Convert.ToInt32(saiban["DEN_NO"]) + 1).ToString();
                Assert.Equal(expected, scr.Get<Ctl_GcColorText>("txtDenNo").Text);

                // U33X is not in the fixture, so the supplier is rejected and the form stays in
                // Add_1.
                NewSlip(scr, "U33X", 0);
                Assert.Equal("Add_1", scr.Mode);
                Assert.Equal("入力された仕入先コードは存在しません。", scr.Messages[0]);

                NewSlip(scr, "U33T", 0);
                Assert.Equal("Add_2", scr.Mode);
                Assert.Equal("輸入商事", scr.Get<Ctl_GcColorText>("txtSirskNm1").Text);
                Assert.Equal("本社", scr.Get<Ctl_GcColorText>("txtSirskNm2").Text);
                Assert.Equal(DateTime.Today.ToString("yyyyMMdd"), scr.Get<Ctl_GcColorDate>("txtDenYmd").Text);
                // For a supplier closing at month end this is the last day of the current month,
                // for example 20240229 in a leap-year February.
                Assert.Equal(DateTime.Today.ToString("yyyyMM") + DateTime.DaysInMonth(DateTime.Today.Year, DateTime.Today.Month),
                             scr.Get<Ctl_GcColorDate>("txtSimeYmd").Text);
                Assert.True(scr.Get<Ctl_ColorCheck>("chkKeijoFl").Checked);
                // The person in charge defaults to the logged-in input user.
                Assert.Equal(FK01.gstrInpMan, scr.Get<Ctl_GcColorText>("txtTanCd").Text);
                Assert.Equal(0, scr.Records);
                Assert.True(scr.Get<Button>("btnF5").Enabled);

                // Focusing a field fills the help label with that field's description.
                scr.Focus("txtSirDenNo");
                Assert.StartsWith("【仕入伝票No】", scr.Get<Label>("lblSetumei").Text);
            }
        }

        [Fact]
        public void SirDenNo_ShowsThePurchaseLinesWithWhatOthersAllocated_ASlipWithoutPurchaseLinesIsRefused()
        {
            using (SlipScreen<FRM_D33_001> scr = new SlipScreen<FRM_D33_001>())
            {
                NewSlip(scr, "U33T", D33Data.C_TARGET);
                // Only the two purchase lines are listed; the tax line is left out.
                Assert.Equal(2, scr.Records);
                Assert.Equal("U33T1", scr.Cell(0, 1).Value);
                Assert.Equal("輸入紅茶", scr.Cell(1, 2).Value);
                Assert.Equal(50m, Num(scr, 0, C_KANZEI_SUMI));
                // Column 13 shows the second line's amount, 20000.
                Assert.Equal(20000m, Num(scr, 1, 13));
                Assert.False(scr.Cell(0, C_KANZEI).Locked);
                // The already-allocated column is read-only, while this slip's allocation columns
                // can be edited.
                Assert.True(scr.Cell(0, C_KANZEI_SUMI).Locked);
                scr.Call("ShowEditor", 0, C_KEIHI, true, false);
                Assert.StartsWith("【配賦(諸経費)】", scr.Get<Label>("lblSetumei").Text);

                // Switching to the tax-only slip is refused because it has no line that can
                // receive an allocation.
                Type(scr, "txtSirDenNo", D33Data.C_TAX_ONLY.ToString());
                scr.Call("txtSirDenNo_Validated", null, EventArgs.Empty);
                Assert.Equal("指定した仕入伝票には配賦対象となる明細がありません。", scr.Messages[0]);
            }
        }

        [Fact]
        public void DutyAndExpenses_GiveTheTotalAndGaps_ReallocationSplitsByAmountWithTheRestOnTheFirstLine()
        {
            using (SlipScreen<FRM_D33_001> scr = new SlipScreen<FRM_D33_001>())
            {
                NewSlip(scr, "U33T", D33Data.C_TARGET);
                // Before reallocation the gaps equal the whole amounts, because nothing is
                // allocated yet.
                Amounts(scr, 1000m, 301m, 0m);
                Assert.Equal("1,301", scr.Get<Label>("lblKeihiGokei").Text);
                Assert.Equal("1,000", scr.Get<Label>("lblHaifuGap_Kanzei").Text);
                Assert.Equal("301", scr.Get<Label>("lblHaifuGap_Keihi").Text);

                scr.Get<Button>("btnSaihaifu").PerformClick();
                Assert.Equal(new[] { 333m, 667m }, new[] { Num(scr, 0, C_KANZEI), Num(scr, 1, C_KANZEI) });
                Assert.Equal(new[] { 100m, 201m }, new[] { Num(scr, 0, C_KEIHI), Num(scr, 1, C_KEIHI) });
                Assert.Equal("1,000", scr.Get<Label>("lblHaifuGokei_Kanzei").Text);
                Assert.Equal("0", scr.Get<Label>("lblHaifuGap_Kanzei").Text);
                Assert.Equal("0", scr.Get<Label>("lblHaifuGap_Keihi").Text);
            }
        }

        [Fact]
        public void NumberEditor_WritesTheCellRecomputesTheGapAndMovesToTheNextAllocationCell()
        {
            using (SlipScreen<FRM_D33_001> scr = new SlipScreen<FRM_D33_001>())
            {
                NewSlip(scr, "U33T", D33Data.C_TARGET);
                Amounts(scr, 1000m, 0m, 0m);
                // The gap is the amount entered minus the amount allocated, so 1000 − 400 = 600.
                EditCell(scr, 0, C_KANZEI, 400m);
                Assert.Equal(400m, Num(scr, 0, C_KANZEI));
                Assert.Equal("600", scr.Get<Label>("lblHaifuGap_Kanzei").Text);
                // After Return the current cell moves from duty to expenses on the same row, and
                // from there to duty on the next row.
                Assert.Equal(new[] { 0, C_KEIHI }, new[] { scr.Get<int>("m_curRow"), scr.Get<int>("m_curCol") });
                EditCell(scr, 0, C_KEIHI, 5m);
                Assert.Equal(new[] { 1, C_KANZEI }, new[] { scr.Get<int>("m_curRow"), scr.Get<int>("m_curCol") });
                EditCell(scr, 1, C_KANZEI, 600m);
                Assert.Equal("0", scr.Get<Label>("lblHaifuGap_Kanzei").Text);
                // 5 of expenses is allocated while 0 was entered, so the gap is −5.
                Assert.Equal("-5", scr.Get<Label>("lblHaifuGap_Keihi").Text);
            }
        }

        [Fact]
        public void F5_F8_F9_WriteTheSlipAndTheTargetAllocationsAndUnitCosts_ReadItBack_EditIt_DeleteIt()
        {
            int denNo;
            using (SlipScreen<FRM_D33_001> scr = new SlipScreen<FRM_D33_001>())
            {
                NewSlip(scr, "U33T", D33Data.C_TARGET);
                Amounts(scr, 1000m, 301m, 130m);
                scr.Get<Button>("btnSaihaifu").PerformClick();
                // A successful F5 writes the slip and goes back to Add_1 for the next new slip.
                scr.Call("SubF5Syori");
                Assert.Equal("Add_1", scr.Mode);

                DataRow hd = ImportSlips().Rows[0];
                denNo = Convert.ToInt32(hd["DEN_NO"]);
                Assert.Equal(new[] { "登録した伝票Noは\r\n[" + denNo + "]です。" }, scr.Messages.ToArray());
                Assert.Equal((Convert.ToInt32(hd["DEN_NO"]) + 1).ToString(), scr.Get<Ctl_GcColorText>("txtDenNo").Text);
                Assert.Equal(D33Data.C_TARGET, Convert.ToInt32(hd["SIR_DATA_NO"]));
                // The header records the target line numbers and their allocated amounts as
                // comma-separated lists.
                Assert.Equal("1,2", hd["HAIFU_MEI_SEQ"]);
                Assert.Equal("333,667", hd["HAIFU_MEI_KANZEI"]);
                Assert.Equal("100,201", hd["HAIFU_MEI_KEIHI"]);
                DataTable bd = Lines(Convert.ToInt32(hd["DATA_NO"]));
                // The import slip gets three lines in order: duty, expenses and tax.
                Assert.Equal(new[] { "Q9", "Q2", "Q2" }, new[] { bd.Rows[0]["KAZEI_CD"], bd.Rows[1]["KAZEI_CD"], bd.Rows[2]["KAZEI_CD"] });
                // The tax amount is stored in IKKATUZEI on the third line, not in KIN.
                Assert.Equal(new[] { 1000m, 301m, 130m }, new[] { Dec(bd.Rows[0], "KIN"), Dec(bd.Rows[1], "KIN"), Dec(bd.Rows[2], "IKKATUZEI") });
                DataTable target = Lines(D33Data.C_TARGET);
                // 配賦済の 50 に今回の 333 を足し、単価は (10000 + 383 + 100) / 10 を四捨五入
                Assert.Equal(new[] { 383m, 100m, 1048m }, new[] { Dec(target.Rows[0], "HAIFU_KIN_KANZEI"), Dec(target.Rows[0], "HAIFU_KIN_SYOKEIHI"), Dec(target.Rows[0], "HAIFU_TANKA") });
                Assert.Equal(new[] { 667m, 201m, 5217m }, new[] { Dec(target.Rows[1], "HAIFU_KIN_KANZEI"), Dec(target.Rows[1], "HAIFU_KIN_SYOKEIHI"), Dec(target.Rows[1], "HAIFU_TANKA") });
                // The target purchase slip is flagged as allocated.
                Assert.Equal(1, Convert.ToInt32(Rows("SELECT HAIFU_SUMI_FL FROM D31_SIR_HD WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", D33Data.C_TARGET).Rows[0][0]));
            }
            using (SlipScreen<FRM_D33_001> scr = new SlipScreen<FRM_D33_001>())
            {
                ShowSlip(scr, "SubF8Syori", denNo);
                Assert.Equal("Edit_2", scr.Mode);
                Assert.Equal(1000m, scr.Get<Ctl_GcColorNum>("txtKanzei").Value);
                Assert.Equal(130m, scr.Get<Ctl_GcColorNum>("txtZei").Value);
                // The linked purchase slip is read back from the header and cannot be changed
                // while editing.
                Assert.Equal(D33Data.C_TARGET.ToString(), scr.Get<Ctl_GcColorText>("txtSirDenNo").Text);
                Assert.False(scr.Get<Ctl_GcColorText>("txtSirDenNo").Enabled);
                // The grid shows this slip's 333 separately from the 50 allocated by another slip.
                Assert.Equal(new[] { 333m, 50m }, new[] { Num(scr, 0, C_KANZEI), Num(scr, 0, C_KANZEI_SUMI) });

                Amounts(scr, 2000m, 301m, 130m);
                scr.Get<Button>("btnSaihaifu").PerformClick();
                scr.Call("SubF5Syori");
                Assert.Equal("Edit_1", scr.Mode);
                DataTable bd = Lines(Convert.ToInt32(ImportSlips().Rows[0]["DATA_NO"]));
                Assert.Equal(3, bd.Rows.Count);
                Assert.Equal(2000m, Dec(bd.Rows[0], "KIN"));
                DataTable target = Lines(D33Data.C_TARGET);
                Assert.Equal(new[] { 717m, 1333m }, new[] { Dec(target.Rows[0], "HAIFU_KIN_KANZEI"), Dec(target.Rows[1], "HAIFU_KIN_KANZEI") });
                // (10000 + 717 + 100) / 10 = 1081.7, rounded to 1082.
                Assert.Equal(1082m, Dec(target.Rows[0], "HAIFU_TANKA"));

                // 配賦先が他で変わっていれば何も書かない
                ShowSlip(scr, "SubF8Syori", denNo);
                // Raises the target header's counter after the slip has been read, so F5 sees the
                // purchase data as changed by someone else.
                Exec("UPDATE D31_SIR_HD SET CNTER = CNTER + 1 WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", D33Data.C_TARGET);
                Amounts(scr, 3000m, 301m, 130m);
                scr.Get<Button>("btnSaihaifu").PerformClick();
                scr.Call("SubF5Syori");
                Assert.Equal("Edit_2", scr.Mode);
                Assert.StartsWith("仕入データが他で変更されています。", scr.Messages[scr.Messages.Count - 1]);
                // The refused update wrote nothing, so duty is still 2000.
                Assert.Equal(2000m, Dec(Lines(Convert.ToInt32(ImportSlips().Rows[0]["DATA_NO"])).Rows[0], "KIN"));
            }
            using (SlipScreen<FRM_D33_001> scr = new SlipScreen<FRM_D33_001>())
            {
                ShowSlip(scr, "SubF9Syori", denNo);
                Assert.Equal("Delete_2", scr.Mode);
                // In delete mode the header and the cells are all read-only; F5 only confirms the
                // deletion.
                Assert.False(scr.Get<Panel>("pnlHd").Enabled);
                Assert.True(scr.Cell(0, C_KANZEI).Locked);
                scr.Call("SubF5Syori");
                Assert.Equal("Delete_1", scr.Mode);
                Assert.Equal(0, ImportSlips().Rows.Count);
                DataTable target = Lines(D33Data.C_TARGET);
                Assert.Equal(new[] { 50m, 0m, 1005m }, new[] { Dec(target.Rows[0], "HAIFU_KIN_KANZEI"), Dec(target.Rows[0], "HAIFU_KIN_SYOKEIHI"), Dec(target.Rows[0], "HAIFU_TANKA") });
                Assert.Equal(5000m, Dec(target.Rows[1], "HAIFU_TANKA"));

                // 993301 is a purchase slip, not an import-expense slip, so looking it up here
                // finds nothing.
                ShowSlip(scr, "SubF8Syori", D33Data.C_TARGET);
                Assert.Equal("Edit_1", scr.Mode);
                Assert.Equal("指定された伝票Noの輸入経費伝票がありません。", scr.Messages[scr.Messages.Count - 1]);
            }
        }

        [Fact]
        public void F5Checks_NameGapTargetAmountsTaxClassAndUnansweredQuestions_WriteNothing()
        {
            using (SlipScreen<FRM_D33_001> scr = new SlipScreen<FRM_D33_001>())
            {
                NewSlip(scr, "U33T", D33Data.C_TARGET);
                // Each F5 below must fail for a different reason. The messages are collected in
                // order and checked together at the end.
                Amounts(scr, 1000m, 0m, 10m);
                scr.Get<Button>("btnSaihaifu").PerformClick();
                scr.Get<Ctl_GcColorText>("txtSirskNm1").Text = "";
                scr.Call("SubF5Syori");
                scr.Get<Ctl_GcColorText>("txtSirskNm1").Text = "輸入商事";

                // Overriding one allocation to 100 leaves a gap. The following reallocation clears
                // it for the next check.
                EditCell(scr, 0, C_KANZEI, 100m);
                scr.Call("SubF5Syori");
                scr.Get<Button>("btnSaihaifu").PerformClick();

                // The tax class at index 1 triggers the zero-rate refusal.
                scr.Get<Ctl_GcColorCombo>("cboKazei").SelectedIndex = 1;
                scr.Call("SubF5Syori");
                scr.Get<Ctl_GcColorCombo>("cboKazei").SelectedIndex = 0;

                Amounts(scr, 0m, 0m, 10m);
                scr.Get<Button>("btnSaihaifu").PerformClick();
                scr.Call("SubF5Syori");

                // Zero tax raises a confirmation. It is not answered yes here, so F5 stops.
                Amounts(scr, 1000m, 0m, 0m);
                scr.Get<Button>("btnSaihaifu").PerformClick();
                scr.Call("SubF5Syori");

                // 993399 is not in the fixture, so the slip number is refused.
                Type(scr, "txtSirDenNo", "993399");
                scr.Call("txtSirDenNo_Validated", null, EventArgs.Empty);
                scr.Call("SubF5Syori");

                Assert.Equal(new[]
                {
                    "仕入先名を入力して下さい。",
                    "配賦金額に差額が生じています。差額を0になるよう調整して下さい。",
                    "税率が0になる税区分は選択できません。",
                    "関税、諸経費を入力して下さい。",
                    "消費税額が入力されていませんが、\r\nこのまま続行してもよろしいですか？",
                    "指定された仕入伝票Noは存在していません。",
                }, scr.Messages.ToArray());
                // No check let F5 through: the form is still in Add_2 and no import slip exists.
                Assert.Equal("Add_2", scr.Mode);
                Assert.Equal(0, ImportSlips().Rows.Count);
            }
        }

        [Fact]
        public void F6_AsksBeforeDiscardingInput_WithoutUpdateGoesBackToTheKeyFields_F12Closes()
        {
            using (SlipScreen<FRM_D33_001> scr = new SlipScreen<FRM_D33_001>())
            {
                NewSlip(scr, "U33T", D33Data.C_TARGET);
                // With input present and F5 available, F6 asks before discarding. The question is
                // not accepted, so the mode stays Add_2.
                scr.Call("SubF6Syori");
                Assert.Equal("Add_2", scr.Mode);
                Assert.Equal("入力内容を破棄し、仕入先指定へ戻ります。よろしいですか？", scr.Messages[0]);

                // With F5 disabled, F6 goes back to the key fields without asking. The lines are
                // cleared but the supplier code is kept.
                scr.Get<Button>("btnF5").Enabled = false;
                scr.Call("SubF6Syori");
                Assert.Equal("Add_1", scr.Mode);
                Assert.Equal(0, scr.Records);
                Assert.Equal("U33T", scr.Get<Ctl_GcColorText>("txtSirskCd").Text);
                Assert.False(scr.Get<Button>("btnF6").Enabled);

                // F12 closes and hides the form.
                scr.Call("SubF12Syori");
                Assert.False(scr.Form.Visible);
            }
        }
    }
}

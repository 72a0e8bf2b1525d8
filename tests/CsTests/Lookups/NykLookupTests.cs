/*
 * Tests the FK03Nyk receipt lookup by driving its real dialog against the database. The
 * constructor adds a customer and an account master and clears the test slip range. It writes
 * three receipts of customer TLKT1: one into account TLKK1, one by bill TEG-2 with its check mark
 * set, and a deleted one in the history tables. Each test opens the dialog through Show with a
 * script that sets conditions, presses keys and reads the grid. Dispose ends the module's lookup,
 * disposes the caller and removes the rows.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using static MiteRio.Tests.Lookups.LookupCaller;

namespace MiteRio.Tests.Lookups
{
    /// <summary>
    /// 入金伝票検索 (FK03Nyk with FRM_FK03_NYK): receipts of the test customer TLKT1, one into the
    /// account TLKK1, one by a checked bill, and a deleted one in the history tables.
    /// </summary>
    public class NykLookupTests : IDisposable
    {
        /// <summary>
        /// Built per test before the constructor body runs, so the session is started and the owner
        /// form is shown before any row is inserted.
        /// </summary>
        private readonly LookupCaller m_Caller = new LookupCaller();
        /// <summary>
        /// Filled by Show from the list ShowSansyo returns through its ref parameter; read after
        /// the dialog closes.
        /// </summary>
        private List<FK03Nyk.gtypFK03Nyk> m_Picked;

        public NykLookupTests()
        {
            PutMaster("M32_TOKSK", "TOKSK_CD", "TLKT1", "TOKSK_RM", "試験得");
            PutMaster("M24_KOZA", "KOZA_CD", "TLKK1", "KOZA_NM", "試験口座");
            // Clears DATA_NO from C_NO1 through C_NO_DEL in both receipt tables and their DR.._LOG
            // history tables before inserting.
            RemoveRows("D71_NYUKN_HD DATA_NO", "D72_NYUKN_BD DATA_NO");
            PutSlip(C_NO1, 0, "TLKK1", "", 0, 1000);
            // C_NO2 has no account, bill TEG-2 and CHECK_MK 1; each detail-condition test below
            // matches exactly one of C_NO1 and C_NO2 this way.
            PutSlip(C_NO2, 0, "", "TEG-2", 1, 2000);
            // A nonzero log flag sends both rows to DR71_NYUKN_HD_LOG and DR72_NYUKN_BD_LOG with
            // LOG_FL set to the delete value.
            PutSlip(C_NO_DEL, (int)FKDef.genmLogKbn.Delete, "TLKK1", "", 0, 9000);
        }

        public void Dispose()
        {
            // EndSansyo runs while the caller's owner form still exists; the rows are removed
            // after both.
            FK03Nyk.EndSansyo();
            m_Caller.Dispose();
            RemoveRows("D71_NYUKN_HD DATA_NO", "D72_NYUKN_BD DATA_NO");
            RemoveMaster("M32_TOKSK", "TOKSK_CD", "TLKT1");
            RemoveMaster("M24_KOZA", "KOZA_CD", "TLKK1");
        }

        private void PutSlip(int PI_No, int PI_LogFl, string PI_Koza, string PI_TegNo, int PI_CheckMk, decimal PI_Kin)
        {
            // TOKSK_CD and SEQSK_CD both hold TLKT1, and the slip number fills DATA_NO and DEN_NO.
            m_Caller.PutRow("D71_NYUKN_HD", PI_LogFl, "DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, SEQSK_CD, TAN_CD, TOTAL_KIN, LINE_CNT",
                            PI_No, PI_No, Today, "TLKT1", "TLKT1", "9999", PI_Kin, 1);
            // One line per receipt carries the account, the bill number and the check mark that
            // the detail conditions search on.
            m_Caller.PutRow("D72_NYUKN_BD", PI_LogFl, "DATA_NO, KOZA_CD, TEG_NO, CHECK_MK", PI_No, PI_Koza, PI_TegNo, PI_CheckMk);
        }

        private int Show(FK03Nyk.genmFK03NykInitialCond_LogData PI_Log, Action<Form> PI_Script)
        {
            var lst = new List<FK03Nyk.gtypFK03Nyk>();
            // The lookup always runs single-select here. The captured lst is read back after the
            // call, so a list assigned through ref reaches m_Picked.
            int ret = m_Caller.Open(owner => FK03Nyk.ShowSansyo(ref owner, ref lst, false, PI_Log), PI_Script);
            m_Picked = lst;
            return ret;
        }

        private static void SearchCustomer(Form PI_Dlg)
        {
            Ctl<Ctl_GcCdBox>(PI_Dlg, "txtTokskCd").Text = "TLKT1";
            // F1 runs the search; Press waits until the dialog is enabled again.
            Press(PI_Dlg, Keys.F1);
        }

        [Fact]
        public void PicksAReceiptOfTheCustomer()
        {
            string[] listed = null;
            int ret = Show(FK03Nyk.genmFK03NykInitialCond_LogData.OutOfUse, dlg =>
            {
                SearchCustomer(dlg);
                listed = Column(dlg, 1);
                PickRow(dlg, 1);
                Press(dlg, Keys.F5);
            });

            // The listed order puts C_NO2 first. PickRow(1) therefore makes C_NO1 the active row,
            // and F5 hands back that one receipt with 0.
            Assert.Equal(new[] { C_NO2.ToString(), C_NO1.ToString() }, listed);
            Assert.Equal(0, ret);
            Assert.Equal(C_NO1, m_Picked.Single().DATA_NO);
            // The customer name comes from the M32_TOKSK master written by the constructor, and
            // the amount from TOTAL_KIN.
            Assert.Equal("試験得", m_Picked[0].TOKSK_RM);
            Assert.Equal(1000m, m_Picked[0].DENPYO_KIN);
        }

        [Fact]
        public void DetailConditionsOfTheLinesNarrowTheReceipts()
        {
            string[] byBill = null, byAccount = null, byCheck = null;
            int ret = Show(FK03Nyk.genmFK03NykInitialCond_LogData.OutOfUse, dlg =>
            {
                // F8 is pressed before the bill number is typed into txtTegNo.
                Press(dlg, Keys.F8);
                Ctl<Ctl_GcColorText>(dlg, "txtTegNo").Text = "TEG-2";
                SearchCustomer(dlg);
                byBill = Column(dlg, 1);
                Ctl<Ctl_GcColorText>(dlg, "txtTegNo").Text = "";
                // The account is chosen by the item's Tag rather than its text. The loop does not
                // stop, so the last matching item wins; only TLKK1 matches here.
                var koza = Ctl<Ctl_GcColorCombo>(dlg, "cboKoza");
                for (int i = 0; i < koza.Items.Count; i++)
                {
                    if (Convert.ToString(koza.Items[i].Tag) == "TLKK1") koza.SelectedIndex = i;
                }
                Press(dlg, Keys.F1);
                byAccount = Column(dlg, 1);
                // The account is reset to index 0 and the bill box cleared, so that the check mark
                // is the only line condition left for the last search.
                koza.SelectedIndex = 0;
                Ctl<RadioButton>(dlg, "radCheckMk_On").Checked = true;
                Press(dlg, Keys.F1);
                byCheck = Column(dlg, 1);
                Press(dlg, Keys.Escape);
            });

            // The bill matches only C_NO2, and the account only C_NO1 because the deleted receipt
            // is out with OutOfUse. The check mark matches only C_NO2, whose CHECK_MK is 1.
            Assert.Equal(new[] { C_NO2.ToString() }, byBill);
            Assert.Equal(new[] { C_NO1.ToString() }, byAccount);
            Assert.Equal(new[] { C_NO2.ToString() }, byCheck);
            Assert.Equal(100, ret);
        }

        [Fact]
        public void AReversedSlipNumberRangeIsRefusedWithoutASearch()
        {
            string[] listed = null;
            int ret = Show(FK03Nyk.genmFK03NykInitialCond_LogData.OutOfUse, dlg =>
            {
                // A From number above the To number: C_NO2 then C_NO1.
                Ctl<Ctl_GcColorText>(dlg, "txtDenNo_Fr").Text = C_NO2.ToString();
                Ctl<Ctl_GcColorText>(dlg, "txtDenNo_To").Text = C_NO1.ToString();
                SearchCustomer(dlg);
                listed = Column(dlg, 1);
                Press(dlg, Keys.Escape);
            });

            // The reversed range yields exactly one message. The grid stays empty, so no search
            // ran, and Escape returns 100.
            Assert.Equal(new[] { "伝票Noの範囲指定が不正です。" }, m_Caller.Messages);
            Assert.Empty(listed);
            Assert.Equal(100, ret);
        }

        [Fact]
        public void DeletedReceiptsAreListedAndPickedWhenAsked()
        {
            string[] marks = null;
            int ret = Show(FK03Nyk.genmFK03NykInitialCond_LogData.Include, dlg =>
            {
                SearchCustomer(dlg);
                marks = Column(dlg, 0);
                PickRow(dlg, 0);
                Press(dlg, Keys.F5);
            });

            // With Include, the deleted receipt is listed first with the filled mark. PickRow(0)
            // then F5 hands it back with its history LOG_FL and its amount of 9000.
            Assert.Equal(new[] { "■", "□", "□" }, marks);
            Assert.Equal(0, ret);
            Assert.Equal(C_NO_DEL, m_Picked.Single().DATA_NO);
            Assert.Equal(FKDef.genmLogKbn.Delete, m_Picked[0].LOG_FL);
            Assert.Equal(9000m, m_Picked[0].DENPYO_KIN);
        }
    }
}

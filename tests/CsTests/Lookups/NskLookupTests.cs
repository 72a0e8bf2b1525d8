/*
 * Tests the FK03Nsk slip lookup by driving its real dialog against the database. The constructor
 * adds two warehouse masters and clears the test slip range. It then writes three slips, each a
 * header and one line: one into TLKW1, a transfer from TLKW1 to TLKW2, and a deleted slip in the
 * history tables. Each test opens the dialog through Show with a script that types conditions,
 * presses keys and reads the grid. The script's results and the picked rows in m_Picked are
 * asserted after the dialog closes. Dispose ends the module's lookup first, then disposes the
 * caller, then removes the rows.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using MiteRio.Tests.Framework;
using Xunit;
using static MiteRio.Tests.Lookups.LookupCaller;

namespace MiteRio.Tests.Lookups
{
    /// <summary>
    /// 入出庫伝票検索 (FK03Nsk with FRM_FK03_NSK): a stock-in slip to warehouse TLKW1 (changed last),
    /// a transfer TLKW1 to TLKW2, and a deleted slip in the history tables.
    /// </summary>
    public class NskLookupTests : IDisposable
    {
        /// <summary>
        /// A new caller is built for each test. It starts the database session, points the
        /// program's ini at a temporary file and shows the owner form. Field initializers run
        /// before the constructor body, so all of this happens before the rows below are inserted.
        /// </summary>
        private readonly LookupCaller m_Caller = new LookupCaller();
        /// <summary>
        /// Set by Show from the list that ShowSansyo hands back, and read only by the asserts after
        /// the dialog has closed.
        /// </summary>
        private List<FK03Nsk.gtypFK03Nsk> m_Picked;

        public NskLookupTests()
        {
            PutMaster("M50_SOUKO", "SOUKO_CD", "TLKW1", "SOUKO_NM", "試験倉庫1");
            PutMaster("M50_SOUKO", "SOUKO_CD", "TLKW2", "SOUKO_NM", "試験倉庫2");
            // Clears DATA_NO from C_NO1 through C_NO_DEL in both slip tables and their history
            // tables, so rows left by an earlier run cannot collide with the inserts.
            RemoveRows("D41_NYUSYU_HD DATA_NO", "D42_NYUSYU_BD DATA_NO");
            PutSlip(C_NO1, 0, "711", "TLKW1", "", "TLKH1", 1000);
            PutSlip(C_NO2, 0, "710", "TLKW2", "TLKW1", "TLKH2", 2000);
            // A nonzero log flag makes PutRow write to the history table: "D41_NYUSYU_HD" becomes
            // "DR41_NYUSYU_HD_LOG", with LOG_FL set to the delete value.
            PutSlip(C_NO_DEL, (int)FKDef.genmLogKbn.Delete, "711", "TLKW1", "", "TLKH1", 9000);
            // The stock-in slip is the one changed last.
            FrameworkDb.Exec("UPDATE D41_NYUSYU_HD SET CHG_YMD = @p0 WHERE DATA_NO = @p1 AND KAISYA_CD = @KAISYA_CD", DateTime.Now.AddHours(1), C_NO1);
        }

        public void Dispose()
        {
            // EndSansyo runs while the caller's owner form still exists; the slips and masters are
            // removed only after both.
            FK03Nsk.EndSansyo();
            m_Caller.Dispose();
            RemoveRows("D41_NYUSYU_HD DATA_NO", "D42_NYUSYU_BD DATA_NO");
            RemoveMaster("M50_SOUKO", "SOUKO_CD", "TLKW1");
            RemoveMaster("M50_SOUKO", "SOUKO_CD", "TLKW2");
        }

        private void PutSlip(int PI_No, int PI_LogFl, string PI_Denku, string PI_Nyu, string PI_Syu, string PI_Hin, decimal PI_Kin)
        {
            // The slip number goes into both DATA_NO and DEN_NO, so the slip-number range typed by
            // SearchTestSlips covers all three slips. PutRow adds the company, the three dates,
            // the input user and the counter.
            m_Caller.PutRow("D41_NYUSYU_HD", PI_LogFl, "DATA_NO, DEN_NO, DEN_YMD, IN_YMD, DENKU_CD, NYUSOUKO_CD, SYUSOUKO_CD, TAN_CD, TOTAL_KIN, LINE_CNT",
                            PI_No, PI_No, Today, Today, PI_Denku, PI_Nyu, PI_Syu, "9999", PI_Kin, 1);
            // The lot number carries the slip's offset from C_NO1: C_NO1 gets TL-LOT-1, C_NO2 gets
            // TL-LOT-2 and C_NO_DEL gets TL-LOT-9.
            m_Caller.PutRow("D42_NYUSYU_BD", PI_LogFl, "DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, SUR, LOT_NO", PI_No, 1, 1, PI_Hin, 1, "TL-LOT-" + (PI_No - C_NO1 + 1));
        }

        private int Show(bool PI_Multi, FK03Nsk.genmFK03NskInitialCond_LogData PI_Log, Action<Form> PI_Script)
        {
            var lst = new List<FK03Nsk.gtypFK03Nsk>();
            // The lambda captures lst itself, so if ShowSansyo assigns a new list through its ref
            // parameter, that list is what m_Picked receives.
            int ret = m_Caller.Open(owner => FK03Nsk.ShowSansyo(ref owner, ref lst, PI_Multi, PI_Log), PI_Script);
            m_Picked = lst;
            return ret;
        }

        private static void SearchTestSlips(Form PI_Dlg)
        {
            Ctl<Ctl_GcColorText>(PI_Dlg, "txtDenNo_Fr").Text = C_NO1.ToString();
            Ctl<Ctl_GcColorText>(PI_Dlg, "txtDenNo_To").Text = C_NO_DEL.ToString();
            // F1 runs the search; Press waits while the dialog is disabled, so the grid is
            // complete before Column reads it.
            Press(PI_Dlg, Keys.F1);
        }

        [Fact]
        public void PicksTheSlipIntoTheWarehouse()
        {
            string[] listed = null;
            int ret = Show(false, FK03Nsk.genmFK03NskInitialCond_LogData.OutOfUse, dlg =>
            {
                Ctl<Ctl_GcCdBox>(dlg, "txtNyuSoukoCd").Text = "TLKW1";
                SearchTestSlips(dlg);
                listed = Column(dlg, 1);
                Press(dlg, Keys.F5);
            });

            // Only C_NO1 is listed. C_NO2 goes into TLKW2, and the deleted slip is left out with
            // OutOfUse.
            Assert.Equal(new[] { C_NO1.ToString() }, listed);
            Assert.Equal(0, ret);
            // After F5 the test expects 0 and the one listed slip. Its warehouse name comes from
            // the M50_SOUKO master and its amount from TOTAL_KIN.
            Assert.Equal(C_NO1, m_Picked.Single().DATA_NO);
            Assert.Equal("試験倉庫1", m_Picked[0].NYUSOUKO_RM);
            Assert.Equal(1000m, m_Picked[0].DENPYO_KIN);
        }

        [Fact]
        public void SortsByTheLastChangeOrTheSlipNumberAndNarrowsByTheLotOfALine()
        {
            string[] byChange = null, byDenNo = null, byLot = null;
            int ret = Show(false, FK03Nsk.genmFK03NskInitialCond_LogData.OutOfUse, dlg =>
            {
                SearchTestSlips(dlg);
                byChange = Column(dlg, 1);
                Ctl<RadioButton>(dlg, "radSortField_DenNo").Checked = true;
                Press(dlg, Keys.F1);
                byDenNo = Column(dlg, 1);
                Press(dlg, Keys.F8);
                Ctl<Ctl_GcColorText>(dlg, "txtLotNo").Text = "TL-LOT-2";
                Press(dlg, Keys.F1);
                byLot = Column(dlg, 1);
                Press(dlg, Keys.Escape);
            });

            // The default order lists C_NO1 first because the constructor moved its CHG_YMD an
            // hour ahead. Sorting by slip number reverses the pair.
            Assert.Equal(new[] { C_NO1.ToString(), C_NO2.ToString() }, byChange);
            Assert.Equal(new[] { C_NO2.ToString(), C_NO1.ToString() }, byDenNo);
            // The lot condition matches through the line table, where only C_NO2 has TL-LOT-2.
            // Escape closes without a pick, and the test expects 100.
            Assert.Equal(new[] { C_NO2.ToString() }, byLot);
            Assert.Equal(100, ret);
        }

        [Fact]
        public void DeletedSlipsAreListedAndPickedWhenAsked()
        {
            string[] marks = null;
            int ret = Show(true, FK03Nsk.genmFK03NskInitialCond_LogData.Include, dlg =>
            {
                SearchTestSlips(dlg);
                marks = Column(dlg, 0);
                Press(dlg, Keys.F5);
            });

            // With Include and multi-select, the deleted slip is listed between the other two and
            // carries the filled mark. F5 hands back all three rows in their listed order.
            Assert.Equal(new[] { "□", "■", "□" }, marks);
            Assert.Equal(0, ret);
            Assert.Equal(new[] { C_NO1, C_NO_DEL, C_NO2 }, m_Picked.Select(d => d.DATA_NO).ToArray());
            Assert.Equal(FKDef.genmLogKbn.Delete, m_Picked[1].LOG_FL);
        }
    }
}

/*
 * Runs the billing cutoff screen on its own office, customers and sales slips. The constructor
 * clears every row with an L10 code and the TL10 work rows, then inserts the fixture data. Dispose
 * clears the rows again and restores the program ID, terminal and INI path. Each test searches one
 * closing date for office L10J, selects grid rows, presses F5, and reads back four results: the
 * lump-sum tax slips, the collection schedule, the cutoff rows in LU10_SEIQ, and the customers'
 * closing date and counter. Each row is joined into one string so a whole row compares in one
 * assertion.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.LU10
{
	/// <summary>
	/// 請求締切処理（FkHb_LU10）、事業所 L10J の締日 2025/06/20（金）。請求先 L10A（掛、20 日締め、税は切捨て、得意先
	/// L10A2 の売上もこの請求先）、L10B（前受、20 日締め、税は切上げ）、L10C（20 日締め、売上なし）、L10W（週締め金曜）、
	/// L10D（10 日締め）、L10E（別の事業所）、L10M（月末締め）。売上伝票 9710xxx、作業行は端末 TL10。
	/// </summary>
	public class LU10Tests : IDisposable
	{
		/// <summary>
		/// 20 June 2025 is a Friday, so both the 20th closings and the Friday weekly closing fall
		/// on it.
		/// </summary>
		private const string C_SIME_YMD = "20250620";
		private readonly string[] m_Saved;
		private readonly string m_Ini = Path.Combine(Path.GetTempPath(), "LU10Tests.ini");

		public LU10Tests()
		{
			StartSession();
			m_Saved = new[] { FK01.gstrPgID, FK01.gstrTanmatu, FK01.gstrMyPgIniFullPath };
			FK01.gstrPgID = "LU10";
			// The work rows are keyed by this terminal, and Cleanup deletes them by it.
			FK01.gstrTanmatu = "TL10";
			FK01.gstrMyPgIniFullPath = m_Ini;
			File.Delete(m_Ini);
			// Cleanup runs first so that rows left by an interrupted run cannot collide with the
			// inserts.
			Cleanup();
			PutData();
		}

		public void Dispose()
		{
			Cleanup();
			FK01.gstrPgID = m_Saved[0];
			FK01.gstrTanmatu = m_Saved[1];
			FK01.gstrMyPgIniFullPath = m_Saved[2];
		}

		private static void Cleanup()
		{
			// Lines are deleted before their headers and found through those headers, because the
			// lines carry no customer code.
			Exec("DELETE FROM D12_URI_BD WHERE DATA_NO IN (SELECT DATA_NO FROM D11_URI_HD WHERE SEQSK_CD LIKE 'L10%' AND KAISYA_CD = @KAISYA_CD) AND KAISYA_CD = @KAISYA_CD");
			Exec("DELETE FROM D11_URI_HD WHERE SEQSK_CD LIKE 'L10%' AND KAISYA_CD = @KAISYA_CD");
			Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'L10%' AND KAISYA_CD = @KAISYA_CD");
			Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD LIKE 'L10%' AND KAISYA_CD = @KAISYA_CD");
			Exec("DELETE FROM R13_KAISYU_YOTEI WHERE SEQSK_CD LIKE 'L10%' AND KAISYA_CD = @KAISYA_CD");
			Exec("DELETE FROM LU10_SEIQ WHERE JIGYOU_CD LIKE 'L10%' AND KAISYA_CD = @KAISYA_CD");
			Exec("DELETE FROM WLU10_SEIQ_SIME_2 WHERE TANID = 'TL10' AND KAISYA_CD = @KAISYA_CD");
		}

		private static void PutData()
		{
			Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@KAISYA_CD, 'L10J', N'締切事業所'), (@KAISYA_CD, 'L10K', N'別事業所')");
			// code, name, office, closing type, days, billing customer, tax rounding
			foreach (object[] t in new[] {
				new object[] { "L10A", "掛の請求先", "L10J", 0, 20, "L10A", 0 }, new object[] { "L10A2", "掛の得意先", "L10J", 0, 20, "L10A", 0 },
				new object[] { "L10B", "前受の請求先", "L10J", 0, 20, "L10B", 1 }, new object[] { "L10C", "売上なし", "L10J", 0, 20, "", 0 },
				new object[] { "L10W", "週締め", "L10J", 1, 95, "L10W", 0 }, new object[] { "L10D", "十日締め", "L10J", 0, 10, "L10D", 0 },
				new object[] { "L10E", "別事業所", "L10K", 0, 20, "L10E", 0 }, new object[] { "L10M", "月末締め", "L10J", 0, 99, "L10M", 0 } })
			{
				// Each tuple fills @p0 to @p6 in order. Collection code L10K, area L10Z, staff
				// L10T and counter 0 are the same for every customer.
				Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, JIGYOU_CD, SIME_TYPE, SIME_YMD1, KAISYU_CD1, SEQSK_CD, TAX_HSU_FL, TIKU_CD, EIG_TNT_CD, CNTER) " +
					"VALUES (@KAISYA_CD, @p0, @p1, @p2, @p3, @p4, 'L10K', @p5, @p6, 'L10Z', 'L10T', 0)", t);
			}
			// credit: 10% 1,235 + 1,235 (line tax 123 each; 247 in one), 8% 1,001 (80); advance: 10% 1,001 (100; 101 rounded up)
			Uri(9710001, "L10A", 1, C_SIME_YMD, new object[] { 1, "L10", 10, 1235, 123 }, new object[] { 2, "L08", 8, 1001, 80 });
			// The slip of L10A2 is billed to L10A, so it is summed with L10A's slip.
			Uri(9710002, "L10A2", 1, C_SIME_YMD, new object[] { 1, "L10", 10, 1235, 123 });
			// The advance-payment customer's slip uses payment flag 3, and the others use 1.
			Uri(9710011, "L10B", 3, C_SIME_YMD, new object[] { 1, "L10", 10, 1001, 100 });
			// Its closing date of 10 June lies outside a run for the 20th.
			Uri(9710021, "L10D", 1, "20250610", new object[] { 1, "L10", 10, 500, 50 });
			// The month-end slip carries closing date 20250699, matching closing day 99.
			Uri(9710031, "L10M", 1, "20250699", new object[] { 1, "L10", 10, 3000, 300 });
		}

		/// <summary>A booked sales slip with tax at billing (lines: line No, tax code, rate, amount, tax)</summary>
		private static void Uri(int PI_DataNo, string PI_Tokusaki, int PI_GenkakeFl, string PI_SimeYmd, params object[][] PI_Lines)
		{
			// Only L10A2 bills to another customer. Every other customer bills to itself.
			string seqsk = PI_Tokusaki == "L10A2" ? "L10A" : PI_Tokusaki;
			// The slip number equals the data number, and every slip is dated 5 June for office
			// L10J.
			Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, SIME_YMD, TOKSK_CD, SEQSK_CD, JIGYOU_CD, GENKAKE_FL, TAX_PROC_FL, KEIJO_FL, TRK_YMD, MNT_YMD, CHG_YMD, CNTER) " +
				"VALUES (@KAISYA_CD, @p0, @p0, '20250605', @p1, @p2, @p3, 'L10J', @p4, 0, 1, GETDATE(), GETDATE(), GETDATE(), 0)", PI_DataNo, PI_SimeYmd, PI_Tokusaki, seqsk, PI_GenkakeFl);
			foreach (object[] l in PI_Lines)
			{
				// With quantity 1, the unit price, the amount and the amount before tax all equal
				// the line amount.
				Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, KAZEI_CD, ZEIRIT, SUR, TANKA, KIN, ZEIOFF, ZEI) " +
					"VALUES (@KAISYA_CD, @p0, @p1, @p1, '510', @p2, @p3, 1, @p4, @p4, @p4, @p5)", PI_DataNo, l[0], l[1], l[2], l[3], l[4]);
			}
		}

		private static SlipScreen<FRM_LU10_001> Open()
		{
			return new SlipScreen<FRM_LU10_001>();
		}

		/// <summary>Office L10J, the closing date, F1 (the search button)</summary>
		private static void Search(SlipScreen<FRM_LU10_001> PI_Scr, string PI_SimeYmd = C_SIME_YMD)
		{
			object cbo = PI_Scr.Get<Ctl_GcColorCombo>("cboJigyou");
			FK04.FK04_GetComboSelectIndex(ref cbo, "L10J", true, -1, 0);
			PI_Scr.Get<Ctl_GcColorDate>("txtSimeYmd").Text = PI_SimeYmd;
			// DoEvents lets the window messages queued by the search run before the grid is read.
			PI_Scr.Get<Button>("btnSearch").PerformClick();
			Application.DoEvents();
		}

		/// <summary>Selects the grid rows of these billing customers and presses F5</summary>
		private static void Run(SlipScreen<FRM_LU10_001> PI_Scr, params string[] PI_Codes)
		{
			for (int r = 0; r < PI_Scr.Sheet.RowCount; r++)
			{
				if (PI_Codes.Contains(PI_Scr.Sheet.Cells[r, 0].Text))
				{
					// Column -1 with column count -1 selects the whole row.
					PI_Scr.Sheet.Models.Selection.AddSelection(r, -1, 1, -1);
				}
			}
			PI_Scr.Form.btnF5.PerformClick();
			Application.DoEvents();
		}

		private static string[] GridCodes(SlipScreen<FRM_LU10_001> PI_Scr)
		{
			return Enumerable.Range(0, PI_Scr.Sheet.RowCount).Select(r => PI_Scr.Sheet.Cells[r, 0].Text).ToArray();
		}

		/// <summary>
		/// The lump-sum tax slips of a billing customer with their tax lines (line No from the tax line on), by tax code:
		/// "GENKAKE_FL SIME_YMD KEIJO_FL TAX_PROC_FL JIGYOU_CD | DENKU KAZEI RATE IKKATUZEI ZEI; ..."
		/// </summary>
		private static string[] TaxSlips(string PI_Seqsk)
		{
			// Tax slips are the ones with slip number 999999999, restricted to lines from
			// gunyTAX_LAST_LINE_NO on. Sorting by tax code descending puts L10 before L08.
			return Rows("SELECT H.DATA_NO, H.GENKAKE_FL, H.SIME_YMD, H.KEIJO_FL, H.TAX_PROC_FL, H.JIGYOU_CD, B.DENKU_CD, B.KAZEI_CD, B.ZEIRIT, B.IKKATUZEI, B.ZEI " +
				"FROM D11_URI_HD AS H INNER JOIN D12_URI_BD AS B ON B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = H.KAISYA_CD " +
				"WHERE H.SEQSK_CD = @p0 AND H.DEN_NO = 999999999 AND B.LINE_NO >= @p1 AND H.KAISYA_CD = @KAISYA_CD ORDER BY H.GENKAKE_FL, B.KAZEI_CD DESC", PI_Seqsk, FK01.gunyTAX_LAST_LINE_NO)
				.Rows.Cast<DataRow>().GroupBy(r => Convert.ToInt32(r["DATA_NO"]))
				.Select(g => string.Format("{0} {1} {2} {3} {4} | ", g.First()["GENKAKE_FL"], g.First()["SIME_YMD"], g.First()["KEIJO_FL"], g.First()["TAX_PROC_FL"], g.First()["JIGYOU_CD"]) +
					string.Join("; ", g.Select(r => string.Format("{0} {1} {2:0} {3:0} {4:0}", r["DENKU_CD"], r["KAZEI_CD"], r["ZEIRIT"], r["IKKATUZEI"], r["ZEI"]))))
				.ToArray();
		}

		private static string[] Table(string PI_Sql)
		{
			// Decimals print without places and everything else is trimmed, so padded character
			// columns compare cleanly.
			return Rows(PI_Sql).Rows.Cast<DataRow>().Select(r => string.Join(" ", r.ItemArray.Select(v => v is decimal ? ((decimal)v).ToString("0") : Convert.ToString(v).Trim()))).ToArray();
		}

		private static string[] Kaisyu() => Table("SELECT SEQSK_CD, SIME_YMD, YOTEI_YMD, KAISYU_CD, YOTEI_KIN FROM R13_KAISYU_YOTEI WHERE SEQSK_CD LIKE 'L10%' AND KAISYA_CD = @KAISYA_CD ORDER BY SEQSK_CD");

		private static string[] Seiq() => Table("SELECT SEQSK_CD, SIME_YMD, URI_ZEIOFF, URI_ZEI, EIG_TNT_CD, TIKU_CD FROM LU10_SEIQ WHERE JIGYOU_CD = 'L10J' AND KAISYA_CD = @KAISYA_CD ORDER BY SEQSK_CD");

		private static string[] Toksk() => Table("SELECT TOKSK_CD, SEIQ_SIM_YMD, CNTER FROM M32_TOKSK WHERE TOKSK_CD IN ('L10A', 'L10B', 'L10C', 'L10W') AND KAISYA_CD = @KAISYA_CD ORDER BY TOKSK_CD");

		[Fact]
		public void SearchListsTheBillingCustomersWhoseClosingFallsOnTheDate()
		{
			using (SlipScreen<FRM_LU10_001> scr = Open())
			{
				Assert.Equal("請求締切処理", scr.Form.Text);
				// F5 stays off until a search finds customers.
				Assert.False(scr.Form.btnF5.Enabled);
				Search(scr);
				Assert.Empty(scr.Messages);
				// L10A2 bills through L10A, L10D closes on the 10th, L10E belongs to another
				// office and L10M closes at month end. L10W is listed because its weekly closing
				// falls on this Friday.
				Assert.Equal(new[] { "L10A", "L10B", "L10C", "L10W" }, GridCodes(scr));
				Assert.Equal(new[] { "L10A", "掛の請求先", "月締め", "" }, Enumerable.Range(0, 4).Select(c => scr.Sheet.Cells[0, c].Text));
				Assert.Equal("週締め", scr.Sheet.Cells[3, 2].Text);
				Assert.True(scr.Form.btnF5.Enabled);

				// No customer closes on the 21st, so a message appears, the grid empties and F5
				// turns off again.
				Search(scr, "20250621");
				Assert.Equal(new[] { "締切の対象となる請求先がありません。" }, scr.Messages);
				Assert.Empty(GridCodes(scr));
				Assert.False(scr.Form.btnF5.Enabled);
			}
		}

		[Fact]
		public void F5MakesTheTaxSlipsTheScheduleTheCutoffDataAndUpdatesTheCustomers_ASecondRunReplacesThem()
		{
			using (SlipScreen<FRM_LU10_001> scr = Open())
			{
				Search(scr);
				// L10W is listed but not selected, so the run leaves it unchanged.
				Run(scr, "L10A", "L10B", "L10C");
				Assert.Empty(scr.Messages);
				// Processed customers drop out of the grid.
				Assert.Empty(GridCodes(scr));
				Assert.False(scr.Form.btnF5.Enabled);

				// credit: 10% of 2,470 cut down = 247 (1 more than the lines), 8% of 1,001 = 80; advance: 100.1 rounded up = 101
				Assert.Equal(new[] { "1 20250620 1 0 L10J | 590 L10 10 247 1; 590 L08 8 80 0" }, TaxSlips("L10A"));
				// The tax slip carries payment flag 3 from L10B's slip.
				Assert.Equal(new[] { "3 20250620 1 0 L10J | 590 L10 10 101 1" }, TaxSlips("L10B"));
				// L10C has no sales, so no tax slip is made for it.
				Assert.Empty(TaxSlips("L10C"));
				// collected: the credit sales with their tax (2,470 + 1,001 + 247 + 80)
				Assert.Equal(new[] { "L10A 20250620 20250620 L10K 3798" }, Kaisyu());
				// L10A has 3,471 = 1,235 + 1,235 + 1,001 before tax, with tax 247 + 80 = 327. L10B
				// has 1,001 and 101. L10C gets a row of zeros.
				Assert.Equal(new[] { "L10A 20250620 3471 327 L10T L10Z", "L10B 20250620 1001 101 L10T L10Z", "L10C 20250620 0 0 L10T L10Z" }, Seiq());
				// Each processed customer gets the closing date and a counter raised by one. L10W
				// keeps an empty date.
				Assert.Equal(new[] { "L10A 20250620 1", "L10B 20250620 1", "L10C 20250620 1", "L10W  0" }, Toksk());
				// The run saves the closing date in the screen's INI section.
				Assert.Equal(C_SIME_YMD, Ini("SimeYmd"));

				Search(scr);
				// Running L10A again replaces its tax slip, schedule and cutoff row instead of
				// adding to them. Afterwards LU10_SEIQ holds only L10A's row.
				Run(scr, "L10A");
				Assert.Empty(scr.Messages);
				Assert.Equal(new[] { "1 20250620 1 0 L10J | 590 L10 10 247 1; 590 L08 8 80 0" }, TaxSlips("L10A"));
				Assert.Equal(new[] { "L10A 20250620 20250620 L10K 3798" }, Kaisyu());
				Assert.Equal(new[] { "L10A 20250620 3471 327 L10T L10Z" }, Seiq());
			}
		}

		[Fact]
		public void MonthEndClosingFindsItsSlipsAndItsTaxSlipAgain()
		{
			using (SlipScreen<FRM_LU10_001> scr = Open())
			{
				// 30 June is month end, so only L10M, with closing day 99, is listed.
				Search(scr, "20250630");
				Assert.Equal(new[] { "L10M" }, GridCodes(scr));
				Run(scr, "L10M");
				// The second search and run of the same month-end closing must find the slip and
				// the tax slip again.
				Search(scr, "20250630");
				Run(scr, "L10M");
				Assert.Empty(scr.Messages);
				// The tax slip keeps the slip's closing date 20250699. Since 3,000 × 10% = 300
				// equals the line tax, the difference column is 0.
				Assert.Equal(new[] { "1 20250699 1 0 L10J | 590 L10 10 300 0" }, TaxSlips("L10M"));
				// The schedule uses the real date 20250630, and 3,000 + 300 = 3,300.
				Assert.Equal(new[] { "L10M 20250630 20250630 L10K 3300" }, Kaisyu());
			}
		}

		[Fact]
		public void F5ForCustomersWithoutSalesEndsWritingNothing()
		{
			using (SlipScreen<FRM_LU10_001> scr = Open())
			{
				Search(scr);
				Run(scr, "L10C");
				Assert.Empty(scr.Messages);
				// Unlike the run with L10A and L10B, running L10C alone writes not even its zero
				// cutoff row, and no customer changes.
				Assert.Empty(Seiq());
				Assert.Equal(new[] { "L10A  0", "L10B  0", "L10C  0", "L10W  0" }, Toksk());
			}
		}

		[Fact]
		public void F5CancelledAtTheLastStepLeavesEverythingAsItWas()
		{
			// the tax slip and cutoff data of an earlier run
			Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, SIME_YMD, TOKSK_CD, SEQSK_CD, JIGYOU_CD, GENKAKE_FL, TAX_PROC_FL, KEIJO_FL, TRK_YMD, MNT_YMD, CHG_YMD, CNTER) " +
				"VALUES (@KAISYA_CD, 9710900, 999999999, '20250620', '20250620', 'L10A', 'L10A', 'L10J', 1, 0, 1, GETDATE(), GETDATE(), GETDATE(), 0)");
			// The tax line sits at gunyTAX_LAST_LINE_NO, so TaxSlips reports it.
			Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, KAZEI_CD, ZEIRIT, IKKATUZEI, ZEI) VALUES (@KAISYA_CD, 9710900, 1, @p0, '590', 'L10', 10, 999, 9)",
				FK01.gunyTAX_LAST_LINE_NO);
			// This earlier cutoff row of another customer must survive the cancelled run.
			Exec("INSERT INTO LU10_SEIQ (KAISYA_CD, JIGYOU_CD, SEQSK_CD, SIME_YMD) VALUES (@KAISYA_CD, 'L10J', 'L10OLD', '20250520')");
			// A 1 ms timer keeps calling CancelAtTheLastStep so the progress window is hooked soon
			// after it opens.
			Timer cancel = new Timer { Interval = 1 };
			cancel.Tick += (s, e) => CancelAtTheLastStep();
			using (SlipScreen<FRM_LU10_001> scr = Open())
			{
				Search(scr);
				cancel.Start();
				Run(scr, "L10A", "L10B");
				cancel.Stop();
				Assert.Equal(new[] { "処理を中止しました" }, scr.Messages);
			}
			// The old tax slip keeps its 999 and 9, L10B gets no tax slip, there is no schedule,
			// and the old cutoff row and customers stay as they were, so the whole run is undone.
			Assert.Equal(new[] { "1 20250620 1 0 L10J | 590 L10 10 999 9" }, TaxSlips("L10A"));
			Assert.Empty(TaxSlips("L10B"));
			Assert.Empty(Kaisyu());
			Assert.Equal(new[] { "L10OLD 20250520 0 0  " }, Seiq());
			Assert.Equal(new[] { "L10A  0", "L10B  0", "L10C  0", "L10W  0" }, Toksk());
		}

		/// <summary>Cancels the run on its progress window as soon as it shows the last step (watching its captions once it is open)</summary>
		private static void CancelAtTheLastStep()
		{
			// The open forms are copied before the loop walks them.
			foreach (Form f in Application.OpenForms.Cast<Form>().ToArray())
			{
				// Tag marks a window that is already hooked, so later ticks do not attach the
				// handlers twice.
				if (f is FRM_COM09_001 && f.Visible && f.Tag == null)
				{
					f.Tag = "watched";
					EventHandler check = (s, e) =>
					{
						// The label starting with ▶ is the step under way, and the cancel flag is
						// set once that step is the customer master update.
						if (Labels(f).Any(l => l.Text.StartsWith("▶") && l.Text.Contains("得意先マスタ更新")))
						{
							// This sets the window's private cancel flag directly by reflection.
							typeof(FRM_COM09_001).GetField("m_CancelClicked", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(f, true);
						}
					};
					foreach (Label l in Labels(f))
					{
						l.TextChanged += check;
					}
					// The check runs once right away in case the last step is already showing.
					check(f, EventArgs.Empty);
				}
			}
		}

		private static IEnumerable<Label> Labels(Control PI_Parent)
		{
			foreach (Control c in PI_Parent.Controls)
			{
				if (c is Label)
				{
					yield return (Label)c;
				}
				// The walk recurses into every child control, so labels inside panels are found
				// too.
				foreach (Label l in Labels(c))
				{
					yield return l;
				}
			}
		}

		[Fact]
		public void F5OnACustomerChangedSinceTheSearchStopsWritingNothing()
		{
			using (SlipScreen<FRM_LU10_001> scr = Open())
			{
				Search(scr);
				// Raising L10B's counter after the search leaves its grid row out of date.
				Exec("UPDATE M32_TOKSK SET CNTER = CNTER + 1 WHERE TOKSK_CD = 'L10B' AND KAISYA_CD = @KAISYA_CD");
				Run(scr, "L10A", "L10B");
				// The single message names L10B, and L10A gets nothing either, so the run stops as
				// a whole.
				Assert.Contains("得意先コード[L10B]", scr.Messages.Single());
				Assert.Empty(TaxSlips("L10A"));
				Assert.Empty(Seiq());
				// Only the counter the test raised has changed.
				Assert.Equal(new[] { "L10A  0", "L10B  1", "L10C  0", "L10W  0" }, Toksk());
			}
		}

		private string Ini(string PI_Key)
		{
			string val = "";
			// The screen writes under section FRM_LU10_001 of the test's INI file.
			Com05.Com05_IniGet(m_Ini, "FRM_LU10_001", PI_Key, ref val);
			return val;
		}
	}
}

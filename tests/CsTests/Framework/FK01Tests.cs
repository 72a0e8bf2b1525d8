/*
 * Checks the shared FK01 session against real tables: initialization, settings, numbering, rights,
 * active-program locks, per-user settings, INI access, the database wrapper, closing-date and
 * fiscal-year calculations, and rounding. Every test shares the globals in FK01 and the single
 * connection FK01.gcnnMain that FrameworkDb.StartSession opens. Tests that change a global save it
 * first and put it back in a finally block. Tests that write rows delete their ZT, Y and Z rows
 * both before and after, so rows left by an interrupted run cannot collide with the inserts.
 * Company settings are changed through SetCommonUnyo, whose returned action restores the old rows
 * and reloads the globals.
 */
using System;
using System.Data;
using System.IO;
using System.Text;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.Framework
{
	/// <summary>The jobs of FK01 and its database class that the programs rely on, on the stand-in database.</summary>
	public class FK01Tests
	{
		/// <summary>
		/// xUnit builds a new instance for each test, so this runs before every test. StartSession
		/// returns at once when FK01.gcnnMain is already set, so only the first test opens the
		/// session.
		/// </summary>
		public FK01Tests()
		{
			StartSession();
		}

		[Fact]
		public void Initialize_TakesTheSessionFromTheSettingsAndTheDatabase()
		{
			// The values are read from the real INI file rather than fixed in the test, so the
			// test passes with whatever settings the machine has.
			string ini = Path.Combine(FK01.gstrExeDirNm, "FkHb.ini"), kaiCd = "", tanmatu = "";
			Com05.Com05_IniGet(ini, "Start", "KaiCd", ref kaiCd);
			Com05.Com05_IniGet(ini, "Start", "Tanmatu", ref tanmatu);
			Assert.Equal(kaiCd, FK01.gstrKaiCd);
			// The terminal from the settings is expected as the first extra parameter, not in
			// gstrTanmatu. StartSession overwrote gstrTanmatu with its own terminal.
			Assert.Equal(tanmatu, FK01.gstrAddParam[0]);
			// FrameworkDb.Prms always adds @KAISYA_CD from FK01.gstrKaiCd, so this reads the
			// session company's row. Rows[0] assumes that row exists.
			DataTable kaisya = Rows("SELECT KAISYA_RYK FROM C01_KAISYA WHERE KAISYA_CD = @KAISYA_CD");
			Assert.Equal(Convert.ToString(kaisya.Rows[0][0]).Trim(), FK01.gstrKaiRyk);
			// @p0 is the first extra argument, the signed-in staff code gstrInpMan. That staff
			// member's office is expected in gstrInpJigyou.
			DataTable tanto = Rows("SELECT JIGYOU_CD FROM M29_TANTO WHERE TAN_CD = @p0 AND KAISYA_CD = @KAISYA_CD", FK01.gstrInpMan);
			Assert.Equal(Convert.ToString(tanto.Rows[0][0]).Trim(), FK01.gstrInpJigyou);
			Assert.True(Directory.Exists(FK01.gstrMyTmpDirNm));
			// The program's own settings file is named after the program that starts.
			string pgId = FK01.gstrPgID, pgIni = FK01.gstrMyPgIniFullPath, termId = FK01.gstrTanmatu, msg = "";
			// Initialization runs a second time under another program ID. The values saved above
			// are the ones this re-run overwrites and that the other tests rely on.
			FK01.gstrPgID = "ZT1";
			try
			{
				Assert.Equal(0, FK01.FK01_Initialize(false, ref msg));
				// With program ID ZT1, the per-program INI becomes FkHb_ZT1.ini in the
				// executable's folder.
				Assert.Equal(Path.Combine(FK01.gstrExeDirNm, "FkHb_ZT1.ini"), FK01.gstrMyPgIniFullPath);
			}
			finally
			{
				// These are restored in finally so that a failed assertion cannot leave later
				// tests running as ZT1. The terminal is restored because the re-run is not assumed
				// to keep the value StartSession set.
				FK01.gstrPgID = pgId;
				FK01.gstrMyPgIniFullPath = pgIni;
				FK01.gstrTanmatu = termId;
			}
		}

		[Fact]
		public void GetUnyoInfoComm_SetsEachGlobalFromTheSettingOfItsName()
		{
			// The arguments are key/value pairs. Each pair is written as a company-wide setting
			// with its choices kept.
			Action restore = SetCommonUnyo("DEN_SEARCH_TOP", "321", "ZAIKO_KJN", "1", "URI_USE_TIKU", "1", "SUR_SYOSU_DISP", "3", "HIN_BNR2", "中分類");
			try
			{
				string msg = "";
				// This reloads every common setting so the values just written reach the globals.
				Assert.Equal(0, FK01.FK01_GetUnyoInfoComm(ref msg));
				Assert.Equal(321, FK01.gunyDEN_SEARCH_TOP);
				// The stored value 1 is expected to map to the HaitYmd member of the enum.
				Assert.Equal(FKDef.genmZaikoKjn.HaitYmd, FK01.gunyZAIKO_KJN);
				Assert.True(FK01.gkinoURI_USE_TIKU);
				Assert.Equal(3, FK01.gKetaSUR_SYOSU_DISP);
				// Three decimal places give the format #,##0.000, with one zero per place.
				Assert.Equal("#,##0.000", FK01.gstrFmtSurSyosuDisp);
				Assert.Equal("中分類", FK01.gstrHIN_BNR2);
			}
			finally
			{
				// All tests share these company settings, so the restore runs even when an
				// assertion fails.
				restore();
			}
		}

		[Fact]
		public void GetSaiban_ShowsTheNextNumbersAndTakesThemOnlyInTheUpdate()
		{
			// Leftover Y and Z rows from an interrupted run would collide with the inserts below.
			Exec("DELETE FROM C10_SAIBAN WHERE SAIBAN_KBN IN ('Y', 'Z') AND KAISYA_CD = @KAISYA_CD");
			// Z uses method 0, last data number 100, last slip number 500 and range 1 to 102, so
			// only two more data numbers fit.
			Exec("INSERT INTO C10_SAIBAN (KAISYA_CD, SAIBAN_KBN, SAIBANHOU, DATA_NO, DEN_NO, MIN_NO, MAX_NO) VALUES (@KAISYA_CD, 'Z', 0, 100, 500, 1, 102)");
			// Y uses method 1 with both counters at 0 and MIN_NO 1000. The assertions below expect
			// numbering to start from MIN_NO.
			Exec("INSERT INTO C10_SAIBAN (KAISYA_CD, SAIBAN_KBN, SAIBANHOU, DATA_NO, DEN_NO, MIN_NO, MAX_NO) VALUES (@KAISYA_CD, 'Y', 1, 0, 0, 1000, 0)");
			try
			{
				FK01.typSaiban s = new FK01.typSaiban();
				string msg = "";
				// With false, the next numbers are only looked up (100 + 1 and 500 + 1), and the
				// next update call gives the same numbers.
				Assert.Equal(0, FK01.FK01_GetSaiban(false, "Z", "20240401", ref s.SAIBANHOU, ref s.DATA_NO, ref s.DEN_NO, ref msg, ref s.MIN_NO, ref s.MAX_NO));
				Assert.Equal(101, s.DATA_NO);
				Assert.Equal(501, s.DEN_NO);
				// The updating call runs inside a transaction that is committed right after, which
				// stores 101 and 501.
				Assert.Equal(Com01Def.Com01Err.Ok, FK01.gcnnMain.BeginTrans());
				Assert.Equal(0, FK01.FK01_GetSaiban(true, "Z", "20240401", ref s.SAIBANHOU, ref s.DATA_NO, ref s.DEN_NO, ref msg, ref s.MIN_NO, ref s.MAX_NO));
				FK01.gcnnMain.Commit();
				// This call runs outside a transaction and also stores. It gives 102 and 502,
				// reaching MAX_NO, so the next lookup fails with -255.
				Assert.Equal(0, FK01.FK01_GetSaiban(true, "Z", "20240401", ref s.SAIBANHOU, ref s.DATA_NO, ref s.DEN_NO, ref msg, ref s.MIN_NO, ref s.MAX_NO));
				Assert.Equal(102, s.DATA_NO);
				Assert.Equal(502, s.DEN_NO);
				// The range ends at MAX_NO 102.
				Assert.Equal(-255, FK01.FK01_GetSaiban(false, "Z", "20240401", ref s.SAIBANHOU, ref s.DATA_NO, ref s.DEN_NO, ref msg, ref s.MIN_NO, ref s.MAX_NO));
				// The failure code comes with a message text.
				Assert.NotEqual("", msg);
				// Typed-in slip numbers: only the data number advances, from MIN_NO.
				Assert.Equal(0, FK01.FK01_GetSaiban(true, "Y", "20240401", ref s.SAIBANHOU, ref s.DATA_NO, ref s.DEN_NO, ref msg, ref s.MIN_NO, ref s.MAX_NO));
				Assert.Equal(FKDef.genmSaibanHou.Nyuryoku, s.SAIBANHOU);
				Assert.Equal(1000, s.DATA_NO);
				Assert.Equal(0, s.DEN_NO);
				int lot = 0, min = 0, max = 0;
				// The Oya variant reads the same Y row and gives 1001, the number after the 1000
				// just taken.
				Assert.Equal(0, FK01.FK01_GetSaiban_Oya(true, "Y", 0, ref lot, ref msg, ref min, ref max));
				Assert.Equal(1001, lot);
				// An unknown numbering kind also fails with -255.
				Assert.Equal(-255, FK01.FK01_GetSaiban(false, "X9", "20240401", ref s.SAIBANHOU, ref s.DATA_NO, ref s.DEN_NO, ref msg, ref s.MIN_NO, ref s.MAX_NO));
			}
			finally
			{
				Exec("DELETE FROM C10_SAIBAN WHERE SAIBAN_KBN IN ('Y', 'Z') AND KAISYA_CD = @KAISYA_CD");
			}
		}

		[Fact]
		public void Kengen_ChecksEachRightOfTheStaffForTheProgram()
		{
			// The -1 check below reads the current program from this global, so it is saved and
			// restored.
			string pgId = FK01.gstrPgID;
			Exec("DELETE FROM M30_KENGEN WHERE PG_ID = 'ZT1' AND KAISYA_CD = @KAISYA_CD");
			// Right code 5 is set for the signed-in staff on ZT1. The assertions give its meaning
			// only as the allowed and refused actions.
			Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KYOKA_KBN) VALUES (@KAISYA_CD, @p0, 'ZT1', 5)", FK01.gstrInpMan);
			try
			{
				int kengen = -1;
				string msg = "";
				Assert.Equal(0, FK01.FK01_GetKengen("ZT1", FK01.gstrInpMan, ref kengen, ref msg));
				Assert.True(FK01.FK01_Kengen_CanUse(kengen));
				Assert.True(FK01.FK01_Kengen_CanSyokai(kengen));
				Assert.False(FK01.FK01_Kengen_CanAdd(kengen));
				Assert.True(FK01.FK01_Kengen_CanEdit(kengen));
				Assert.False(FK01.FK01_Kengen_CanDelete(kengen));
				Assert.False(FK01.FK01_Kengen_CanExecute(kengen));
				// -1 stands for the current program and user.
				FK01.gstrPgID = "ZT1";
				// This succeeds only because ZT1 was set on the line above.
				Assert.True(FK01.FK01_Kengen_CanEdit(-1));
				// ZT2 has no row. The call still returns 0, but the right it gives does not even
				// allow use.
				Assert.Equal(0, FK01.FK01_GetKengen("ZT2", FK01.gstrInpMan, ref kengen, ref msg));
				Assert.False(FK01.FK01_Kengen_CanUse(kengen));
			}
			finally
			{
				FK01.gstrPgID = pgId;
				Exec("DELETE FROM M30_KENGEN WHERE PG_ID = 'ZT1' AND KAISYA_CD = @KAISYA_CD");
			}
		}

		[Fact]
		public void ActivePG_RegistersScreensAndLocksProgramsOfOneLockKey()
		{
			// The terminal is saved because the test switches to another one to see how a program
			// held elsewhere is reported.
			string tanmatu = FK01.gstrTanmatu;
			Exec("DELETE FROM C12_PROGRAM WHERE PG_ID IN ('ZT1', 'ZT2')");
			Exec("DELETE FROM C14_ACTIVE_PG WHERE PG_ID IN ('ZT1', 'ZT2') AND KAISYA_CD = @KAISYA_CD");
			// Both programs share lock key ZL, so a running ZT1 blocks ZT2. C12_PROGRAM rows carry
			// no company code.
			Exec("INSERT INTO C12_PROGRAM (PG_ID, PG_NM, LOCK_KEY) VALUES ('ZT1', '締切甲', 'ZL'), ('ZT2', '締切乙', 'ZL')");
			// A real form gives a window handle to store with the active-program row.
			System.Windows.Forms.Form screen = new System.Windows.Forms.Form();
			try
			{
				string lockKey = "", lockNm = "", msg = "";
				bool same = false;
				IntPtr hwnd = IntPtr.Zero;
				// A return of 0 means no program with lock key ZL was running, so ZT1 is
				// registered.
				Assert.Equal(0, FK01.FK01_FncEntry_PGID("ZT1", ref lockKey, ref lockNm, ref msg, ref same));
				// Until a handle is stored, ZT1 is not reported as displayed.
				Assert.Equal(0, FK01.FK01_FncCheckHyojiPG("ZT1", ref hwnd, ref msg));
				Assert.Equal(0, FK01.FK01_UpdateActivePG("ZT1", screen.Handle, ref msg));
				// Now 15 reports ZT1 as displayed on this terminal, and its stored handle comes
				// back.
				Assert.Equal(15, FK01.FK01_FncCheckHyojiPG("ZT1", ref hwnd, ref msg));
				Assert.Equal(screen.Handle, hwnd);
				// ZT2 is refused with 1 because ZT1 holds ZL. The holder's name comes back, and
				// same is true because the holder runs on this terminal.
				Assert.Equal(1, FK01.FK01_FncEntry_PGID("ZT2", ref lockKey, ref lockNm, ref msg, ref same));
				Assert.Equal("締切甲", lockNm);
				Assert.True(same);
				// Seen from another terminal, the row still blocks ZT1, but same is false and ZT1
				// is not reported as displayed there.
				FK01.gstrTanmatu = "ZT-OTHER";
				Assert.Equal(1, FK01.FK01_FncEntry_PGID("ZT1", ref lockKey, ref lockNm, ref msg, ref same));
				Assert.False(same);
				Assert.Equal(0, FK01.FK01_FncCheckHyojiPG("ZT1", ref hwnd, ref msg));
				FK01.gstrTanmatu = tanmatu;
				// Clearing ZT1 frees lock key ZL, so ZT2 can now register.
				Assert.Equal(0, FK01.FK01_FncClear_PGID("ZT1", ref msg));
				Assert.Equal(0, FK01.FK01_FncEntry_PGID("ZT2", ref lockKey, ref lockNm, ref msg, ref same));
			}
			finally
			{
				// The handle stored in C14_ACTIVE_PG becomes stale here, so the rows are deleted
				// as well.
				screen.Dispose();
				FK01.gstrTanmatu = tanmatu;
				Exec("DELETE FROM C14_ACTIVE_PG WHERE PG_ID IN ('ZT1', 'ZT2') AND KAISYA_CD = @KAISYA_CD");
				Exec("DELETE FROM C12_PROGRAM WHERE PG_ID IN ('ZT1', 'ZT2')");
			}
		}

		[Fact]
		public void UnyoInfo_WritesAndReadsOneSettingOfAProgramAndUser()
		{
			Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'ZT1' AND KAISYA_CD = @KAISYA_CD");
			try
			{
				string msg = "", val = "", b1 = "", b2 = "", b3 = "";
				// Before any write, the missing setting returns 15.
				Assert.Equal(15, FK01.FK01_GetUnyoInfoOne("ZT1", FK01.gstrInpMan, "ZenkaiSelectIndex", ref val, ref msg, ref b1, ref b2, ref b3));
				// Writing the same key twice checks that the second write replaces the first row
				// instead of failing on the existing key.
				Assert.Equal(0, FK01.FK01_WriteUnyoInfo("ZT1", FK01.gstrInpMan, "ZenkaiSelectIndex", "2", ref msg, true, true, "備考", "", ""));
				Assert.Equal(0, FK01.FK01_WriteUnyoInfo("ZT1", FK01.gstrInpMan, "ZenkaiSelectIndex", "3", ref msg, true, true, "備考", "", ""));
				// The read gives back the latest value and the first remark.
				Assert.Equal(0, FK01.FK01_GetUnyoInfoOne("ZT1", FK01.gstrInpMan, "ZenkaiSelectIndex", ref val, ref msg, ref b1, ref b2, ref b3));
				Assert.Equal("3", val);
				Assert.Equal("備考", b1);
			}
			finally
			{
				Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'ZT1' AND KAISYA_CD = @KAISYA_CD");
			}
		}

		[Fact]
		public void Com05_WritesAndReadsIniValuesKeepingTheOtherLines()
		{
			// The file sits in the session's temp folder. It is written in code page 932 so the
			// Japanese comment and value round-trip through Com05 in that encoding.
			string path = Path.Combine(FK01.gstrMyTmpDirNm, "FkHb_ZT1.ini");
			// The content is a comment line, the section under test and a second section, with
			// CRLF line ends.
			File.WriteAllBytes(path, Encoding.GetEncoding(932).GetBytes("; 設定\r\n[FRM_ZT1_001]\r\nGamenTop=10\r\n\r\n[Other]\r\nA=1\r\n"));
			string val = "";
			// Section names match without regard to case, so the lower-case name finds
			// FRM_ZT1_001.
			Assert.Equal(0, Com05.Com05_IniGet(path, "frm_zt1_001", "GamenTop", ref val));
			Assert.Equal("10", val);
			// The first call adds a new key to an existing section, and the next replaces an
			// existing key. The reads below must find both new values.
			Assert.Equal(0, Com05.Com05_IniSet(path, "FRM_ZT1_001", "ZenkaiPrinterName", "プリンタ1"));
			Assert.Equal(0, Com05.Com05_IniSet(path, "FRM_ZT1_001", "GamenTop", "20"));
			Assert.Equal(0, Com05.Com05_IniGet(path, "FRM_ZT1_001", "ZenkaiPrinterName", ref val));
			Assert.Equal("プリンタ1", val);
			Assert.Equal(0, Com05.Com05_IniGet(path, "FRM_ZT1_001", "GamenTop", ref val));
			Assert.Equal("20", val);
			Assert.Equal(0, Com05.Com05_IniGet(path, "Other", "A", ref val));
			// A missing key returns 15 and empties the output, which still held the 1 read just
			// before.
			Assert.Equal(15, Com05.Com05_IniGet(path, "Other", "B", ref val));
			Assert.Equal("", val);
			// The leading comment line must survive both rewrites.
			Assert.StartsWith("; 設定", File.ReadAllText(path));
		}

		[Fact]
		public void Com01_ReportsFailuresAndAppendsRowsOfBlankTableNames()
		{
			int cnt = 0;
			// A failing statement returns Err and leaves a text in ErrMsg.
			Assert.Equal(Com01Def.Com01Err.Err, FK01.gcnnMain.RunSql("UPDATE ZT_NO_SUCH_TABLE SET X = 1", ref cnt));
			Assert.NotEqual("", FK01.gcnnMain.ErrMsg);
			Exec("DELETE FROM C12_PROGRAM WHERE PG_ID = 'ZT1'");
			try
			{
				Assert.Equal(Com01Def.Com01Err.Ok, FK01.gcnnMain.RunSql("INSERT INTO C12_PROGRAM (PG_ID, PG_NM) VALUES ('ZT1', 'A')", ref cnt));
				// A second insert with the same key is reported as PrKeyErr, not as the general
				// Err.
				Assert.Equal(Com01Def.Com01Err.PrKeyErr, FK01.gcnnMain.RunSql("INSERT INTO C12_PROGRAM (PG_ID, PG_NM) VALUES ('ZT1', 'B')", ref cnt));
				// An update that matches no row is still Ok, with 0 left in cnt.
				Assert.Equal(Com01Def.Com01Err.Ok, FK01.gcnnMain.RunSql("UPDATE C12_PROGRAM SET PG_NM = 'C' WHERE PG_ID = 'ZT-NONE'", ref cnt));
				Assert.Equal(0, cnt);
				// The delete is rolled back, so the ZT1 row is still there for the reads below.
				FK01.gcnnMain.BeginTrans();
				FK01.gcnnMain.RunSql("DELETE FROM C12_PROGRAM WHERE PG_ID = 'ZT1'");
				FK01.gcnnMain.RollBack();
				DataSet ds = new DataSet();
				Assert.Equal(Com01Def.Com01Err.Ok, FK01.gcnnMain.ExecuteAdapter("SELECT PG_ID FROM C12_PROGRAM WHERE PG_ID = 'ZT1'", ref ds, ""));
				// A query with no rows gives Inv.
				Assert.Equal(Com01Def.Com01Err.Inv, FK01.gcnnMain.ExecuteAdapter("SELECT PG_ID FROM C12_PROGRAM WHERE PG_ID = 'ZT-NONE'", ref ds, ""));
				// With a blank table name, rows are appended to the first table of ds. The two Ok
				// reads of one row each give one table with two rows.
				Assert.Equal(Com01Def.Com01Err.Ok, FK01.gcnnMain.ExecuteAdapter("SELECT PG_ID FROM C12_PROGRAM WHERE PG_ID = 'ZT1'", ref ds, ""));
				Assert.Equal(1, ds.Tables.Count);
				Assert.Equal(2, ds.Tables[0].Rows.Count);
				// A named table is added beside the first one instead of being appended to it.
				FK01.gcnnMain.ExecuteAdapter("SELECT PG_NM FROM C12_PROGRAM WHERE PG_ID = 'ZT1'", ref ds, "Nm");
				Assert.Equal(2, ds.Tables.Count);
			}
			finally
			{
				Exec("DELETE FROM C12_PROGRAM WHERE PG_ID = 'ZT1'");
			}
		}

		[Fact]
		public void CalcSimeYmd_GivesTheFirstClosingOnOrAfterTheDate()
		{
			string sime = "";
			FKDef.genmSimeType type = FKDef.genmSimeType.Tuki;
			// Index 1 of days holds closing day 20 and index 2 holds 99. ket holds settlement days
			// as MMDD, and here it is empty.
			string[] days = { "", "20", "99", "" }, ket = { "", "" };
			// The 21st is past day 20, so the expected closing is the 99 entry at month end, which
			// is the 29th in leap-year February.
			Assert.Equal(0, FK01.FK01_CalcSimeYmd("20240221", ref type, ref days, ref ket, ref sime));
			Assert.Equal("20240229", sime);
			// On 1 March, the 20th is the first closing on or after the date.
			Assert.Equal(0, FK01.FK01_CalcSimeYmd("20240301", ref type, ref days, ref ket, ref sime));
			Assert.Equal("20240320", sime);
			// A settlement day before the regular closing closes first.
			ket = new[] { "0310", "" };
			// Settlement day 0310 falls before the 20th.
			Assert.Equal(0, FK01.FK01_CalcSimeYmd("20240301", ref type, ref days, ref ket, ref sime));
			Assert.Equal("20240310", sime);
			// Under weekly closing with day 95, the expected closing from Wednesday 21 February
			// 2024 is Friday the 23rd.
			type = FKDef.genmSimeType.Syu;
			days = new[] { "", "95", "", "" };
			ket = new[] { "", "" };
			Assert.Equal(0, FK01.FK01_CalcSimeYmd("20240221", ref type, ref days, ref ket, ref sime));
			Assert.Equal("20240223", sime);
			type = FKDef.genmSimeType.Tudo;
			// With the Tudo type, the given date is itself the closing.
			Assert.Equal(0, FK01.FK01_CalcSimeYmd("20240221", ref type, ref days, ref ket, ref sime));
			Assert.Equal("20240221", sime);
			// A date with seven digits is refused with -255.
			Assert.Equal(-255, FK01.FK01_CalcSimeYmd("2024022", ref type, ref days, ref ket, ref sime));
		}

		[Fact]
		public void CheckSimeYmd_AcceptsOnlyClosingDaysAndGivesTheirCollectionCode()
		{
			// Initialize prepares the arrays before entries 1 and 2 are filled. Entry 0 stays as
			// Initialize left it.
			FK01.gtypSimeYmdChkArgs args = new FK01.gtypSimeYmdChkArgs();
			args.Initialize();
			args.SIME_TYPE = FKDef.genmSimeType.Tuki;
			args.SIME_YMD[1] = "20";
			args.KAISYU_CD[1] = "K20";
			args.SIME_YMD[2] = "99";
			args.KAISYU_CD[2] = "K99";
			string kaisyu = "", kbn = "買", msg = "";
			// 30 April is that month's last day, so it matches the 99 entry and gets that entry's
			// collection code.
			Assert.Equal(0, FK01.FK01_CheckSimeYmd("20240430", args, ref kaisyu, ref kbn, ref msg));
			Assert.Equal("K99", kaisyu);
			Assert.Equal(0, FK01.FK01_CheckSimeYmd("20240420", args, ref kaisyu, ref kbn, ref msg));
			Assert.Equal("K20", kaisyu);
			// The 21st matches neither entry, so the call returns -255, and the message contains
			// the side text passed in kbn.
			Assert.Equal(-255, FK01.FK01_CheckSimeYmd("20240421", args, ref kaisyu, ref kbn, ref msg));
			Assert.Contains("買", msg);
		}

		[Fact]
		public void Kessan_GivesTheFiscalYearFromTheSettlementSetting()
		{
			// Settlement falls on 31 March, and the data start on 1 May 2022.
			Action restore = SetCommonUnyo("KESSAN_MD", "0331", "KAISI_YMD", "20220501");
			try
			{
				string msg = "", kessan = "", sim = "";
				// The globals are reloaded so the calculations below see these settings.
				FK01.FK01_GetUnyoInfoComm(ref msg);
				// 15 April 2024 lies in the year that ends 31 March 2025.
				Assert.Equal(0, FK01.FK01_CalcKessanYmd("20240415", ref kessan));
				Assert.Equal("20250331", kessan);
				// 31 March 2022 ends a fiscal year that closes before the start date 20220501, so
				// the call gives -100.
				Assert.Equal(-100, FK01.FK01_CalcKessanYmd("20220331", ref kessan));
				// The monthly closing of 15 February 2024 is the leap-year month end.
				Assert.Equal(0, FK01.FK01_CalcMonSimYmd("20240215", ref sim));
				Assert.Equal("20240229", sim);
				FK01.gtypHanbInfo info = new FK01.gtypHanbInfo();
				// The year ending 20250331 starts on 20240401. Monthly closing 1 is the April end
				// and closing 11 is the February end. KISU is 3 because years are counted from the
				// one holding 20220501: 2022, 2023, 2024.
				Assert.Equal(0, FK01.FK01_GetHanbInfo("20250331", ref info, ref msg));
				Assert.Equal("20240401", info.FROM_YMD);
				Assert.Equal("20240430", info.MON_SIMYMD_1);
				Assert.Equal("20250228", info.MON_SIMYMD_11);
				Assert.Equal(3, info.KISU);
				// A date that is not a settlement date is refused.
				Assert.Equal(-255, FK01.FK01_GetHanbInfo("20250330", ref info, ref msg));
				DataSet ds = null;
				// Years come back newest first. The last row is the first year, starting 20220401,
				// and the first row ends on or after today.
				Assert.Equal(0, FK01.FK01_GetHanbInfoAll(ref ds, ref msg));
				DataTable dt = ds.Tables[0];
				Assert.Equal("20220401", dt.Rows[dt.Rows.Count - 1]["FROM_YMD"]);
				Assert.True(string.Compare((string)dt.Rows[0]["TO_YMD"], DateTime.Today.ToString("yyyyMMdd")) >= 0);
			}
			finally
			{
				restore();
			}
		}

		[Fact]
		public void RoundDecimal_RoundsByTheAmountRule()
		{
			// Down drops the extra digits toward zero. Up moves away from zero, so -1.231 becomes
			// -1.24.
			Assert.Equal(1.23m, FK01.FK01_RoundDecimal(1.239m, 2, FKDef.genmKngHsuFl.Down));
			Assert.Equal(-1.24m, FK01.FK01_RoundDecimal(-1.231m, 2, FKDef.genmKngHsuFl.Up));
			// UpDown rounds a half up in size: 1.235 becomes 1.24, and -1.5 below becomes -2.
			Assert.Equal(1.24m, FK01.FK01_RoundDecimal(1.235m, 2, FKDef.genmKngHsuFl.UpDown));
			Assert.Equal(-2m, FK01.FK01_RoundDecimal(-1.5m, 0, FKDef.genmKngHsuFl.UpDown));
		}
	}
}

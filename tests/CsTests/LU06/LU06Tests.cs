/*
 * Drives the LU06 condition dialog through SlipScreen. Each test puts a condition set into the
 * shared MDL_LU06_Main.m_Joken, opens the dialog, changes controls and calls its button handlers.
 * It then checks the messages, the selected tab, the dialog result, what m_Joken holds afterwards
 * and the printer saved in the INI. The constructor points the program ID and INI path at LU06 and
 * a temp file, and Dispose puts them back.
 */
using System;
using System.IO;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.LU06
{
	/// <summary>
	/// 受注明細表（FkHb_LU06）の条件指定 FRM_LU06_002：帳票画面が m_Joken に入れた条件で開き、OK で書き戻し、
	/// キャンセルでそのまま、ErrCheck の各エラーで止まる。
	/// </summary>
	public class LU06Tests : IDisposable
	{
		/// <summary>
		/// This holds the program ID and INI path as they were before the test, for Dispose to
		/// restore.
		/// </summary>
		private readonly string[] m_Saved;
		/// <summary>
		/// The file is deleted before and after each test, so a printer saved by one test is never
		/// read by another.
		/// </summary>
		private readonly string m_Ini = Path.Combine(Path.GetTempPath(), "LU06Tests.ini");

		public LU06Tests()
		{
			StartSession();
			m_Saved = new[] { FK01.gstrPgID, FK01.gstrMyPgIniFullPath };
			FK01.gstrPgID = "LU06";
			FK01.gstrMyPgIniFullPath = m_Ini;
			File.Delete(m_Ini);
		}

		public void Dispose()
		{
			FK01.gstrPgID = m_Saved[0];
			FK01.gstrMyPgIniFullPath = m_Saved[1];
			File.Delete(m_Ini);
		}

		/// <summary>
		/// The lambdas change Joken in place through a ref parameter, which Action&lt;T&gt; cannot
		/// take.
		/// </summary>
		private delegate void JokenSet(ref MDL_LU06_001.Joken jo);

		/// <summary>The report screen's conditions: the program's defaults, then PI_Set</summary>
		private static void PutJoken(JokenSet PI_Set = null)
		{
			MDL_LU06_001.Joken jo = new MDL_LU06_001.Joken();
			// Initialize gives the defaults the assertions rely on, such as 受注日 as sort key 1.
			jo.Initialize();
			// With null, the defaults stay as they are.
			PI_Set?.Invoke(ref jo);
			// The dialog opens on whatever m_Joken holds when it is created.
			MDL_LU06_Main.m_Joken = jo;
		}

		private static MDL_LU06_001.CellDef Item(string PI_Nm)
		{
			return new MDL_LU06_001.CellDef { ID = PI_Nm, JpnNm = PI_Nm };
		}

		private string Printer()
		{
			string val = "";
			// This is the printer the OK button saved, or empty when the file has no such key.
			Com05.Com05_IniGet(m_Ini, "FRM_LU06_001", "ZenkaiPrinterName", ref val);
			return val;
		}

		[Fact]
		public void TheDialogShowsTheConditionsAndOkWritesTheChangesBack()
		{
			PutJoken((ref MDL_LU06_001.Joken jo) =>
			{
				jo.Key[2] = "商品";
				jo.GokeiOn[2] = true;
				jo.LineCount = 1;
				jo.NouhinState = MDL_LU06_001.enmJokenNouhin.Zan;
				jo.Hyoji_1.Add(Item("受注No"));
				jo.Hyoji_1.Add(Item("受注残数"));
				jo.JyuNoFr = "100";
				jo.Torihiki = MDL_LU06_001.enmJokenTorihiki.Cash;
				jo.Mark = "1";
				jo.SurFr = "5";
			});
			// The using block ends before m_Joken is read, so the checks below see what the dialog
			// left behind.
			using (SlipScreen<FRM_LU06_002> scr = new SlipScreen<FRM_LU06_002>())
			{
				// Key 1 comes from the defaults, and key 2 comes from PutJoken.
				Assert.Equal("受注日", scr.Get<Ctl_GcColorCombo>("cboKey1").Text);
				Assert.Equal("商品", scr.Get<Ctl_GcColorCombo>("cboKey2").Text);
				Assert.True(scr.Get<Ctl_ColorCheck>("chkGokeiOn2").Checked);
				// LineCount 1 is shown as the one-line layout label.
				Assert.Equal("１行形式", scr.Get<Label>("lblLineCount").Text);
				Assert.Equal("明細表", scr.Get<Label>("lblSyukeiType").Text);
				Assert.True(scr.Get<Ctl_ColorRadio>("radNouhinZan").Checked);
				SheetView items = scr.Get<FpSpread>("spdOutputItem").ActiveSheet;
				// Both output items sit in the first grid row, one per column.
				Assert.Equal(new[] { "受注No", "受注残数" }, new[] { items.Cells[0, 0].Text, items.Cells[0, 1].Text });
				Assert.Equal("100", scr.Get<Ctl_GcColorText>("txtJyuNoFr").Text);
				Assert.True(scr.Get<Ctl_ColorRadio>("radTorihikiCash").Checked);
				Assert.True(scr.Get<Ctl_ColorRadio>("radMarkAri").Checked);
				// The text 5 in SurFr is shown as the number 5.
				Assert.Equal(5m, scr.Get<Ctl_GcColorNum>("txtSurFr").Value);
				// Printer1 is expected to be selected while no printer is saved in the INI.
				Assert.Equal("Printer1", scr.Get<Ctl_GcColorCombo>("cboPrinter").Text);

				object cbo = scr.Get<Ctl_GcColorCombo>("cboKey3");
				// This selects the 得意先 entry of sort key 3 by its text.
				FK04.FK04_GetComboSelectIndex(ref cbo, "得意先");
				scr.Get<Ctl_GcColorText>("txtTokskKbn1").Text = "K1";
				scr.Get<Ctl_ColorRadio>("radTorihikiMae").Checked = true;
				scr.Get<Ctl_ColorRadio>("radMarkNasi").Checked = true;
				scr.Get<Ctl_ColorCheck>("chkLotFl_Lot").Checked = false;
				scr.Get<Ctl_GcColorNum>("txtKinTo").Value = 1000m;
				// The spaces around the name are expected to be trimmed when it is written back.
				scr.Get<Ctl_GcColorText>("txtDesignSheetNm").Text = " 明細A ";
				// The handler is called directly, with a null sender and null arguments.
				scr.Call("btnOk_Click", null, null);
				// No message means ErrCheck let the input through.
				Assert.Empty(scr.Messages);
				Assert.Equal(DialogResult.OK, scr.Form.DialogResult);
			}

			MDL_LU06_001.Joken got = MDL_LU06_Main.m_Joken;
			// Key index 0 stays empty, and indexes 1 to 3 hold the three sort keys.
			Assert.Equal(new[] { "", "受注日", "商品", "得意先" }, got.Key);
			Assert.Equal(new[] { true, true, true, false }, got.GokeiOn);
			Assert.Equal(MDL_LU06_001.enmJokenNouhin.Zan, got.NouhinState);
			Assert.Equal(MDL_LU06_001.enmJokenTorihiki.Mae, got.Torihiki);
			// Choosing the マークなし radio writes 0 into Mark.
			Assert.Equal("0", got.Mark);
			// Numbers come back as text, for example 1000m typed into txtKinTo is stored as 1000.
			Assert.Equal(new[] { "100", "5", "1000", "K1", "明細A" }, new[] { got.JyuNoFr, got.SurFr, got.KinTo, got.TokskKbn1, got.DesignSheetNm });
			// Only the lot box was cleared, so the normal flag stays on.
			Assert.True(got.LotFl_Normal);
			Assert.False(got.LotFl_Lot);
			Assert.Equal(2, got.Hyoji_1.Count);
			// OK saved the selected printer under the FRM_LU06_001 section.
			Assert.Equal("Printer1", Printer());
		}

		[Fact]
		public void CancelLeavesTheConditions()
		{
			PutJoken((ref MDL_LU06_001.Joken jo) => jo.Kenmei_Like = "件名");
			using (SlipScreen<FRM_LU06_002> scr = new SlipScreen<FRM_LU06_002>())
			{
				scr.Get<Ctl_GcColorText>("txtKenmei").Text = "別件";
				scr.Get<Ctl_ColorCheck>("chkKaiPage").Checked = true;
				// Cancel must not write back the changed name or page break, and must not save a
				// printer.
				scr.Call("btnCancel_Click", null, null);
				Assert.NotEqual(DialogResult.OK, scr.Form.DialogResult);
			}
			Assert.Equal("件名", MDL_LU06_Main.m_Joken.Kenmei_Like);
			Assert.False(MDL_LU06_Main.m_Joken.KaiPage);
			Assert.Equal("", Printer());
		}

		/// <summary>One wrong input: the conditions to open with, what is typed, the message and the tab shown</summary>
		private void Refused(JokenSet PI_Joken, Action<SlipScreen<FRM_LU06_002>> PI_Input, string PI_Msg, int PI_Tab)
		{
			PutJoken(PI_Joken);
			using (SlipScreen<FRM_LU06_002> scr = new SlipScreen<FRM_LU06_002>())
			{
				// PI_Input runs after the dialog has opened on PI_Joken.
				PI_Input(scr);
				scr.Call("btnOk_Click", null, null);
				// Exactly one message is expected, and it must be the given one.
				Assert.Equal(new[] { PI_Msg }, scr.Messages.ToArray());
				// The dialog switches to the tab that holds the faulty field.
				Assert.Equal(PI_Tab, scr.Get<TabControl>("tab1").SelectedIndex);
				// DialogResult stays None, so the dialog does not close.
				Assert.Equal(DialogResult.None, scr.Form.DialogResult);
			}
			// m_Joken keeps the default key 1, which shows nothing was written back.
			Assert.Equal("受注日", MDL_LU06_Main.m_Joken.Key[1]);
			Assert.Equal("", Printer());
		}

		private static Action<SlipScreen<FRM_LU06_002>> Range<T>(string PI_Fr, string PI_To, Action<T> PI_SetFr, Action<T> PI_SetTo)
		{
			// This builds one input step that sets a From control and a To control of type T.
			return scr => { PI_SetFr(scr.Get<T>(PI_Fr)); PI_SetTo(scr.Get<T>(PI_To)); };
		}

		private static Action<SlipScreen<FRM_LU06_002>> Num(string PI_Nm)
		{
			// From 10 with To 5 gives a range whose start is above its end.
			return Range<Ctl_GcColorNum>(PI_Nm + "Fr", PI_Nm + "To", c => c.Value = 10m, c => c.Value = 5m);
		}

		private static Action<SlipScreen<FRM_LU06_002>> Text(string PI_Fr, string PI_To, string PI_FrVal, string PI_ToVal)
		{
			// The controls are set through Control, so text boxes and date fields both fit.
			return scr => { scr.Get<Control>(PI_Fr).Text = PI_FrVal; scr.Get<Control>(PI_To).Text = PI_ToVal; };
		}

		[Fact]
		public void WrongConditionsAreRefusedOnTheirTab()
		{
			const string C_DUP = "並べ替えの選択が重複しています。";
			// Index 1 duplicates the default key 1, as the expected message shows.
			Refused(null, scr => scr.Get<Ctl_GcColorCombo>("cboKey2").SelectedIndex = 1, C_DUP, 0);
			Refused(null, scr => scr.Get<Ctl_GcColorCombo>("cboKey3").SelectedIndex = 1, C_DUP, 0);
			// Setting a third key without a second is its own error.
			Refused(null, scr => scr.Get<Ctl_GcColorCombo>("cboKey3").SelectedIndex = 2, "並べ替え３を指定する場合は並べ替え２を指定してください", 0);
			// An open-order column needs 受注残 (the second line of a two-line layout too).
			Refused((ref MDL_LU06_001.Joken jo) => { jo.Hyoji_1.Add(Item("受注No")); jo.Hyoji_2.Add(Item("受注残額")); }, scr => { },
				"出力項目に受注残数、受注残額を含む場合は、納品状況は「受注残」を指定してください", 0);
			// From above To is refused for each field. The receipt number and update date are on
			// tab 2, and product fields are on tab 3.
			Refused(null, Text("txtJyuNoFr", "txtJyuNoTo", "200", "100"), "受注Noの範囲指定が不正です", 2);
			Refused(null, Text("txtChgYmdFr", "txtChgYmdTo", "20250301", "20250201"), "更新日の範囲指定が不正です", 2);
			Refused(null, Text("txtHinCdFr", "txtHinCdTo", "B", "A"), "商品の範囲指定が不正です", 3);
			Refused(null, Num("txtIriSur"), "入数の範囲指定が不正です", 3);
			Refused(null, Num("txtCaseSur"), "ケース数の範囲指定が不正です", 3);
			// txtJur and txtSur ranges share the same message text.
			Refused(null, Num("txtJur"), "数量の範囲指定が不正です", 3);
			Refused(null, Num("txtSur"), "数量の範囲指定が不正です", 3);
			Refused(null, Num("txtTanka"), "単価の範囲指定が不正です", 3);
			Refused(null, Num("txtKin"), "金額の範囲指定が不正です", 3);
			Refused(null, Text("txtLotNoFr", "txtLotNoTo", "L2", "L1"), "LotNoの範囲指定が不正です", 3);
			Refused(null, Text("txtLotRenbanFr", "txtLotRenbanTo", "10", "9"), "Lot連番の範囲指定が不正です", 3);
			Refused(null, Text("txtSellbyYmdFr", "txtSellByYmdTo", "20250301", "20250201"), "賞味期限の範囲指定が不正です", 3);
			// Clearing the printer selection is refused on tab 0.
			Refused(null, scr => scr.Get<Ctl_GcColorCombo>("cboPrinter").SelectedIndex = -1, "プリンタを選択してください", 0);
		}
	}
}

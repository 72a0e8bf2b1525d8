/*
 * Tests for the operation-settings screen FRM_C15_001, driven through SlipScreen, with a session
 * started before each test. Each editing test uses Edit to find the setting's row in spdMain,
 * check its stored value against table C15_UNYO and press F2 on the value cell. It then sets the
 * editor's text or value and calls Enter, which presses Enter and checks the shown text, the
 * stored value and the changed-row colour. Columns used are 0 for the key, 1 for the item name, 2
 * for the stored value, 3 for the shown text, 4 for the new value and 5 for the note.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.C15
{
	/// <summary>
	/// 運用設定（FkHb_C15）：会社共通の運用設定の一覧に各設定の項目名が出て、設定ごとのエディタ（日付、文字、数値、パスワード、
	/// コンボ）が設定値のセルの上に開き、Enter で値をセルに入れ、変わった行に色を付ける。行は初期データの運用設定のまま。
	/// </summary>
	public class C15Tests
	{
		private const string C_TANKA_SETUMEI = "0:商品の単価 1:得意先商品単価 2:得意先数量別単価";

		public C15Tests()
		{
			StartSession();
		}

		/// <summary>
		/// Reads the setting for program C15 with a blank TAN_CD and the session's company; Rows[0]
		/// means a missing key fails the test, and Trim keeps padded column values comparable with
		/// the grid text.
		/// </summary>
		private static string DbValue(string PI_Key)
		{
			return Convert.ToString(Rows("SELECT UNYO_VAL FROM C15_UNYO WHERE PG_ID = 'C15' AND TAN_CD = '' AND UNYO_KEY = @p0 AND KAISYA_CD = @KAISYA_CD", PI_Key).Rows[0][0]).Trim();
		}

		/// <summary>The screen with F2 pressed on the value cell of the setting PI_Key: the list row and the editor opened</summary>
		private static Control Edit(SlipScreen<FRM_C15_001> PI_Scr, string PI_Key, out int PO_Row)
		{
			FpSpread spd = PI_Scr.Get<FpSpread>("spdMain");
			SheetView sht = spd.ActiveSheet;
			PO_Row = -1;
			// Every row is scanned and the last match wins; if no row has the key, PO_Row stays -1
			// and the visibility check below cannot pass.
			for (int r = 0; r < sht.RowCount; r++)
			{
				if (sht.Cells[r, 0].Text == PI_Key)
				{
					PO_Row = r;
				}
			}
			Assert.True(sht.Rows[PO_Row].Visible);
			Assert.Equal(DbValue(PI_Key), sht.Cells[PO_Row, 2].Text);
			// Column 3 is the shown value, so the F2 handler opens the setting's editor over that
			// cell.
			sht.SetActiveCell(PO_Row, 3);
			PI_Scr.Call("spdMain_KeyDown", spd, new KeyEventArgs(Keys.F2));
			// The screen keeps the open editor in m_curEditor; Enter expects it to be cleared
			// again.
			Control editor = PI_Scr.Get<Control>("m_curEditor");
			Assert.NotNull(editor);
			Assert.True(editor.Visible);
			return editor;
		}

		/// <summary>Enter in the editor: the editor closes, and the value and shown text are in the row, which is marked changed</summary>
		private static void Enter(SlipScreen<FRM_C15_001> PI_Scr, Control PI_Editor, int PI_Row, string PI_Shown, string PI_Value)
		{
			PI_Scr.Call("Editor_KeyDown", PI_Editor, new KeyEventArgs(Keys.Enter));
			SheetView sht = PI_Scr.Get<FpSpread>("spdMain").ActiveSheet;
			Assert.Null(PI_Scr.Get<Control>("m_curEditor"));
			Assert.False(PI_Editor.Visible);
			Assert.Equal(PI_Shown, sht.Cells[PI_Row, 3].Text);
			Assert.Equal(PI_Value, sht.Cells[PI_Row, 4].Text);
			// A changed row is marked by the row header's back colour, not by the cells.
			Assert.Equal(FK01.gcolorChangeRow, sht.RowHeader.Rows[PI_Row].BackColor);
			Assert.Empty(PI_Scr.Messages);
		}

		[Fact]
		public void TheShownScreenIsRegisteredAsRunning()
		{
			SlipScreen<FRM_C15_001>.OpenRegistered("C15", scr => { });
		}

		[Fact]
		public void EachShownSettingHasItsName_TheMailSettingsAreShown()
		{
			using (SlipScreen<FRM_C15_001> scr = new SlipScreen<FRM_C15_001>())
			{
				SheetView sht = scr.Get<FpSpread>("spdMain").ActiveSheet;
				HashSet<string> shown = new HashSet<string>();
				for (int r = 0; r < sht.RowCount; r++)
				{
					if (sht.Rows[r].Visible)
					{
						shown.Add(sht.Cells[r, 0].Text);
						Assert.NotEqual("", sht.Cells[r, 1].Text);
					}
				}
				// Subset allows other shown keys as well; only these mail settings have to be
				// present.
				Assert.Subset(shown, new HashSet<string> { "SMTP_SERVER", "PORT", "USERNM", "MAIL_PASSWORD", "MAILADD", "SUBJECT" });
				Assert.Empty(scr.Messages);
			}
		}

		[Fact]
		public void ADateSettingIsEditedWithTheDateEditor()
		{
			using (SlipScreen<FRM_C15_001> scr = new SlipScreen<FRM_C15_001>())
			{
				int row;
				Control editor = Edit(scr, "KAISI_YMD", out row);
				Assert.Same(scr.Get<Ctl_GcColorDate>("txtItiranDate"), editor);
				// The date is shown through Com06_DayFmt, so entering 20250401 shows 2025/04/01
				// while column 4 keeps 20250401.
				Assert.Equal(Com06.Com06_DayFmt(DbValue("KAISI_YMD")), scr.Get<FpSpread>("spdMain").ActiveSheet.Cells[row, 3].Text);
				editor.Text = "20250401";
				Enter(scr, editor, row, "2025/04/01", "20250401");
			}
		}

		[Fact]
		public void ATitleSettingIsEditedWithTheTextEditor()
		{
			using (SlipScreen<FRM_C15_001> scr = new SlipScreen<FRM_C15_001>())
			{
				int row;
				Ctl_GcColorText editor = (Ctl_GcColorText)Edit(scr, "KIKAKU_TITLE", out row);
				Assert.Same(scr.Get<Ctl_GcColorText>("txtItiranStr"), editor);
				Assert.Equal(10, editor.MaxLength);
				// The surrounding spaces are expected to be trimmed, so both the shown text and
				// the value are 型番.
				editor.Text = " 型番 ";
				Enter(scr, editor, row, "型番", "型番");
			}
		}

		[Fact]
		public void ALineNumberSettingIsEditedWithTheNumberEditorInItsRange()
		{
			using (SlipScreen<FRM_C15_001> scr = new SlipScreen<FRM_C15_001>())
			{
				int row;
				Ctl_GcColorNum editor = (Ctl_GcColorNum)Edit(scr, "TAX_LAST_LINE_NO", out row);
				Assert.Same(scr.Get<Ctl_GcColorNum>("txtItiranNum"), editor);
				// The allowed range is 1 to 256, so 200 is accepted unchanged.
				Assert.Equal(new[] { 1m, 256m }, new[] { editor.orgMinValue, editor.orgMaxValue });
				editor.Value = 200m;
				Enter(scr, editor, row, "200", "200");
			}
		}

		[Fact]
		public void TheMailPasswordIsEditedWithThePasswordEditor()
		{
			using (SlipScreen<FRM_C15_001> scr = new SlipScreen<FRM_C15_001>())
			{
				int row;
				Control editor = Edit(scr, "MAIL_PASSWORD", out row);
				Assert.Same(scr.Get<Ctl_GcColorText>("txtItiranPass"), editor);
				editor.Text = "pw99";
				Enter(scr, editor, row, "pw99", "pw99");
			}
		}

		[Fact]
		public void AChoiceSettingIsEditedWithTheComboOfTheValuesItsNoteLists()
		{
			using (SlipScreen<FRM_C15_001> scr = new SlipScreen<FRM_C15_001>())
			{
				int row;
				SheetView sht = scr.Get<FpSpread>("spdMain").ActiveSheet;
				Ctl_GcColorCombo editor = (Ctl_GcColorCombo)Edit(scr, "TOKHIN_TANKA_KBN", out row);
				Assert.Same(scr.Get<Ctl_GcColorCombo>("cboItiranCombo"), editor);
				Assert.Equal("得意品納品単価区分", sht.Cells[row, 1].Text);
				Assert.Equal(C_TANKA_SETUMEI, sht.Cells[row, 5].Text);
				string before = DbValue("TOKHIN_TANKA_KBN");
				Assert.Equal(before, Convert.ToString(editor.SelectedItem.Tag));
				Assert.Equal(3, editor.Items.Count);
				Assert.Equal(editor.Text, sht.Cells[row, 3].Text);
				// Picks an entry other than the stored one; the expected value assumes index 1
				// carries tag "1" and index 2 carries tag "2", in the order of the note 0, 1, 2.
				editor.SelectedIndex = before == "2" ? 1 : 2;
				string shown = editor.Text;
				Enter(scr, editor, row, shown, before == "2" ? "1" : "2");
			}
		}
	}
}

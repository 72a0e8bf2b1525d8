/*
 * Starts a session and opens the D36 screen as a registered screen. It then checks that the help
 * label follows the focus between two function-key buttons, and that a date box passed to the
 * focus handler gets part of its text selected.
 */
using System;
using System.Windows.Forms;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.D36
{
	/// <summary>FkHb_D36：画面が開いて起動中の画面として登録され、フォーカスのある項目の説明を出す（NrmCtl_GotFocus）。</summary>
	public class D36Tests
	{
		[Fact]
		public void TheScreenOpensAndTheFocusedItemShowsItsHelp()
		{
			StartSession();
			SlipScreen<FRM_D36_001>.OpenRegistered("D36", scr =>
			{
				Label help = scr.Get<Label>("lblSetumei");
				Assert.Equal("", help.Text);
				scr.Form.btnF12.Focus();
				// DoEvents runs the queued focus messages, so the label is read only after the
				// focus handler has updated it.
				Application.DoEvents();
				Assert.Equal("【終了】この画面を終了します", help.Text);
				scr.Form.btnF11.Focus();
				Application.DoEvents();
				Assert.Equal("", help.Text);

				// A date box gets its month part selected.
				using (Ctl_GcColorDate ymd = new Ctl_GcColorDate { Name = "txtYmd", Value = new DateTime(2025, 4, 1) })
				{
					scr.Form.Controls.Add(ymd);
					scr.Call("NrmCtl_GotFocus", ymd, EventArgs.Empty);
					Assert.Equal(new[] { 4, 2 }, new[] { ymd.SelectionStart, ymd.SelectionLength });
				}
			});
		}
	}
}

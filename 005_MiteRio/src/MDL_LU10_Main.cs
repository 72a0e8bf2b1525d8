/*
 * Starts program LU10 through MDL_PgStart.PgStart, with a factory that builds FRM_LU10_001.
 */
using System;
using System.Windows.Forms;

namespace MiteRio
{
	/// <summary>請求締切処理（LU10）の起動</summary>
	public static class MDL_LU10_Main
	{
		private const string C_MSGBOX_TITLE = "請求締切処理";

		[STAThread]
		public static void Main()
		{
			MDL_PgStart.PgStart("LU10", C_MSGBOX_TITLE, () => new FRM_LU10_001());
		}
	}
}

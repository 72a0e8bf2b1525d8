/*
 * Entry point that starts the program under ID "D01", passing PgStart the title and a factory for
 * the form.
 */
using System;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>見積入力（D01）の起動</summary>
    public static class MDL_D01_Main
    {
        private const string C_MSGBOX_TITLE = "見積入力";

        [STAThread]
        public static void Main()
        {
            MDL_PgStart.PgStart("D01", C_MSGBOX_TITLE, () => new FRM_D01_001());
        }
    }
}

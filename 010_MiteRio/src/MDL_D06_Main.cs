/*
 * Starts the D06 program by handing its ID, dialog title and main-form factory to PgStart.
 */
using System;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>受注入力（D06）の起動</summary>
    public static class MDL_D06_Main
    {
        private const string C_MSGBOX_TITLE = "受注入力";

        [STAThread]
        public static void Main()
        {
            MDL_PgStart.PgStart("D06", C_MSGBOX_TITLE, () => new FRM_D06_001());
        }
    }
}

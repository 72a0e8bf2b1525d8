/*
 * Entry point of program D33: hands its code, the message box title and a factory for FRM_D33_001
 * to MDL_PgStart.PgStart.
 */
using System;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>輸入経費入力（D33）の起動</summary>
    public static class MDL_D33_Main
    {
        private const string C_MSGBOX_TITLE = "輸入経費入力";

        [STAThread]
        public static void Main()
        {
            MDL_PgStart.PgStart("D33", C_MSGBOX_TITLE, () => new FRM_D33_001());
        }
    }
}

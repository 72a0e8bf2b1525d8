/*
 * Entry point that passes program ID D51, its message-box title and a factory for FRM_D51_001 to
 * MDL_PgStart.PgStart.
 */
using System;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>棚卸入力（D51）の起動</summary>
    public static class MDL_D51_Main
    {
        private const string C_MSGBOX_TITLE = "棚卸入力";

        [STAThread]
        public static void Main()
        {
            MDL_PgStart.PgStart("D51", C_MSGBOX_TITLE, () => new FRM_D51_001());
        }
    }
}

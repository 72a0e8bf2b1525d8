/*
 * Starts program D61 by passing MDL_PgStart.PgStart its code, message-box title and a factory that
 * creates FRM_D61_001.
 */
using System;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>商品振替入力（D61）の起動</summary>
    public static class MDL_D61_Main
    {
        private const string C_MSGBOX_TITLE = "商品振替入力";

        [STAThread]
        public static void Main()
        {
            MDL_PgStart.PgStart("D61", C_MSGBOX_TITLE, () => new FRM_D61_001());
        }
    }
}

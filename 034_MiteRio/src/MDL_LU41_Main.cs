/*
 * Starts program LU41 by handing its ID, message-box title and a screen factory to MDL_PgStart;
 * static fields hold state shared across the program.
 */
using System;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>売上分析表（LU41）の起動と、画面・詳細設定・データ取得が共有する条件と処理中画面</summary>
    public static class MDL_LU41_Main
    {
        public const string C_MSGBOX_TITLE = "売上分析表";

        public static MDL_LU41_001.Joken m_Joken;
        public static FRM_COM09_001 m_frmSyori = null;

        [STAThread]
        public static void Main()
        {
            // The lambda defers creating FRM_LU41_001 until MDL_PgStart calls it.
            MDL_PgStart.PgStart("LU41", C_MSGBOX_TITLE, () => new FRM_LU41_001());
        }
    }
}

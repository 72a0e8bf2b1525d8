/*
 * Starts the stock in/out detail report (LZ01) through MDL_PgStart and holds the conditions and
 * processing form that the screen and MDL_LZ01_001 share.
 */
using System;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>入出庫明細表（LZ01）の開始と、画面とデータモジュールが共に使う条件・処理中画面</summary>
    public static class MDL_LZ01_Main
    {
        public const string C_MSGBOX_TITLE = "入出庫明細表";
        public const string C_PG_ID = "LZ01";

        /// <summary>集計・印刷する条件</summary>
        public static MDL_LZ01_001.Joken m_Joken;

        /// <summary>処理中画面（集計の進み具合と中止）</summary>
        public static FRM_COM09_001 m_frmSyori;

        [STAThread]
        public static void Main()
        {
            MDL_PgStart.PgStart(C_PG_ID, C_MSGBOX_TITLE, () => new FRM_LZ01_001());
        }
    }
}

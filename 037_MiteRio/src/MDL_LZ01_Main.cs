using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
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

        private static Mutex m_mutex;

        [STAThread]
        public static void Main()
        {
            string strErrMsg = "";
            bool isMutex = false;

            try
            {
                // 同じ exe の多重起動を防ぐ（名前の "\" は名前空間の区切りになるので除く）
                string appName = (Path.GetDirectoryName(Application.ExecutablePath) + Path.GetFileName(Application.ExecutablePath)).Replace("\\", "");
                m_mutex = new Mutex(false, appName);
                if (!m_mutex.WaitOne(0, false))
                {
                    MessageBox.Show("このアプリケーションを複数起動することはできません", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
                isMutex = true;

                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);

                FK01.gstrPgID = C_PG_ID;
                if (FK01.FK01_Initialize(true, ref strErrMsg) != 0)
                {
                    return;
                }

                using (FRM_LZ01_001 frm = new FRM_LZ01_001())
                {
                    // 初期処理でエラーがあれば実行しない
                    if (frm.DialogResult != DialogResult.Abort)
                    {
                        Application.Run(frm);
                    }
                }
                FK01.FK01_Finalize();
            }
            catch (Exception ex)
            {
                StackFrame sf = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ToString();
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                if (isMutex)
                {
                    m_mutex.ReleaseMutex();
                }
            }
        }
    }
}

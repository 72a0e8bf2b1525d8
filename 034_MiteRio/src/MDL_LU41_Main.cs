using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>売上分析表（LU41）の起動と、画面・詳細設定・データ取得が共有する条件と処理中画面</summary>
    public static class MDL_LU41_Main
    {
        public const string C_MSGBOX_TITLE = "売上分析表";

        public static MDL_LU41_001.Joken m_Joken;
        public static FRM_COM09_001 m_frmSyori = null;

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

                FK01.gstrPgID = "LU41";
                if (FK01.FK01_Initialize(true, ref strErrMsg) != 0)
                {
                    return;
                }

                using (FRM_LU41_001 frm = new FRM_LU41_001())
                {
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

using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>棚卸入力（D51）の起動</summary>
    public static class MDL_D51_Main
    {
        private const string C_MSGBOX_TITLE = "棚卸入力";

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
                    MessageBox.Show("このアプリケーションを複数起動することはできません", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                isMutex = true;

                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);

                FK01.gstrPgID = "D51";
                if (FK01.FK01_Initialize(true, ref strErrMsg) != 0)
                {
                    return;
                }

                using (FRM_D51_001 frm = new FRM_D51_001())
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
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                if (isMutex)
                {
                    m_mutex.ReleaseMutex();
                }
            }
        }
    }
}

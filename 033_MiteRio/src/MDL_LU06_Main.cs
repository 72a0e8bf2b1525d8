using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 受注明細表（LU06）の起動と、画面が共有する条件（m_Joken）。帳票の画面 FRM_LU06_001 はここにないので、
    /// 起動はその画面と同じように条件を用意して条件指定（FRM_LU06_002）を開き、返ってきた条件を表示する。
    /// </summary>
    public static class MDL_LU06_Main
    {
        public const string C_MSGBOX_TITLE = "受注明細表";

        public static MDL_LU06_001.Joken m_Joken;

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
                FK01.gstrPgID = "LU06";
                if (FK01.FK01_Initialize(true, ref strErrMsg) != 0)
                {
                    return;
                }

                OpenDialog();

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

        /// <summary>帳票画面の代わり：条件を用意して条件指定を開き、返ってきた条件とプリンタを表示する</summary>
        public static void OpenDialog()
        {
            m_Joken = new MDL_LU06_001.Joken();
            m_Joken.Initialize();
            using (FRM_LU06_002 frm = new FRM_LU06_002())
            {
                if (frm.DialogResult == DialogResult.Abort)
                {
                    return;
                }
                DialogResult ret = frm.ShowDialog();
                string printer = "";
                Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, "FRM_LU06_001", "ZenkaiPrinterName", ref printer);
                StringBuilder sb = new StringBuilder();
                foreach (System.Reflection.FieldInfo fld in typeof(MDL_LU06_001.Joken).GetFields())
                {
                    object val = fld.GetValue(m_Joken);
                    if (val is Array)
                    {
                        val = string.Join(", ", ((Array)val).Cast<object>());
                    }
                    else if (val is System.Collections.Generic.List<MDL_LU06_001.CellDef>)
                    {
                        val = string.Join(", ", ((System.Collections.Generic.List<MDL_LU06_001.CellDef>)val).Select(c => c.JpnNm));
                    }
                    // 条件なし（空）の項目は出さない
                    if (Convert.ToString(val) != "")
                    {
                        sb.AppendLine(fld.Name + " = " + Convert.ToString(val));
                    }
                }
                MessageBox.Show(frm.Text + "：" + (ret == DialogResult.OK ? "OK" : "キャンセル") + "\r\n\r\n" + sb.ToString() + "プリンタ = " + printer,
                    C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
    }
}

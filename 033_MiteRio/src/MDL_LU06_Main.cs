/*
 * Runs LU06 by giving PgStart a callback that calls OpenDialog and returns 0. OpenDialog resets
 * the shared m_Joken before creating FRM_LU06_002, shows the dialog, and reads the printer name
 * from the program's ini file. It then lists each Joken field whose text is not empty in a message
 * box.
 */
using System;
using System.Linq;
using System.Text;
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

        [STAThread]
        public static void Main()
        {
            // No form factory is passed here, unlike D61; the work is done in the callback.
            MDL_PgStart.PgStart("LU06", C_MSGBOX_TITLE, null, (ref string PO_ErrMsg) =>
                {
                    OpenDialog();
                    return 0;
                });
        }

        /// <summary>帳票画面の代わり：条件を用意して条件指定を開き、返ってきた条件とプリンタを表示する</summary>
        public static void OpenDialog()
        {
            // The order matters: new Joken() leaves the strings and lists null, and Initialize
            // then fills in the defaults before the dialog is constructed.
            m_Joken = new MDL_LU06_001.Joken();
            m_Joken.Initialize();
            using (FRM_LU06_002 frm = new FRM_LU06_002())
            {
                // If DialogResult is already Abort before the dialog is shown, the method returns
                // and shows neither the dialog nor the summary.
                if (frm.DialogResult == DialogResult.Abort)
                {
                    return;
                }
                DialogResult ret = frm.ShowDialog();
                string printer = "";
                // Reads the value ZenkaiPrinterName from section FRM_LU06_001 of
                // FK01.gstrMyPgIniFullPath into printer.
                Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, "FRM_LU06_001", "ZenkaiPrinterName", ref printer);
                StringBuilder sb = new StringBuilder();
                foreach (System.Reflection.FieldInfo fld in typeof(MDL_LU06_001.Joken).GetFields())
                {
                    object val = fld.GetValue(m_Joken);
                    if (val is Array)
                    {
                        // Example: the default Key gives ", 受注日, , " and GokeiOn gives "True,
                        // True, False, False".
                        val = string.Join(", ", ((Array)val).Cast<object>());
                    }
                    else if (val is System.Collections.Generic.List<MDL_LU06_001.CellDef>)
                    {
                        // Shows the JpnNm of each column. An empty list joins to "" and is left
                        // out.
                        val = string.Join(", ", ((System.Collections.Generic.List<MDL_LU06_001.CellDef>)val).Select(c => c.JpnNm));
                    }
                    // 条件なし（空）の項目は出さない
                    if (Convert.ToString(val) != "")
                    {
                        // Convert.ToString returns "" for null, so null fields are skipped as
                        // well.
                        sb.AppendLine(fld.Name + " = " + Convert.ToString(val));
                    }
                }
                // The summary is shown after OK and after Cancel alike; only the OK or キャンセル text
                // differs.
                MessageBox.Show(frm.Text + "：" + (ret == DialogResult.OK ? "OK" : "キャンセル") + "\r\n\r\n" + sb.ToString() + "プリンタ = " + printer,
                    C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
    }
}

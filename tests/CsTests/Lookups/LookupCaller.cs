using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using MiteRio.Tests.Framework;

namespace MiteRio.Tests.Lookups
{
    /// <summary>
    /// A calling screen for the slip lookups of the C# parts: an owner form that opens a lookup
    /// through its module's ShowSansyo as an entry program does, while the test drives the lookup
    /// dialog once it shows. Message boxes are answered with OK and told in Messages. The rows of the
    /// tests: their own masters (codes TLK*) and slips (data numbers 980001-980009), a slip of the
    /// history table DR.._LOG standing for a deleted one.
    /// </summary>
    internal sealed class LookupCaller : IDisposable
    {
        private const BindingFlags C_ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

        public const int C_NO1 = 980001;
        public const int C_NO2 = 980002;
        /// <summary>A deleted slip: only in the history table, with LOG_FL 4</summary>
        public const int C_NO_DEL = 980009;
        public static readonly string Today = DateTime.Today.ToString("yyyyMMdd");

        public readonly Form Owner;
        public readonly List<string> Messages = new List<string>();
        /// <summary>The program's ini before the test, restored at its end</summary>
        private readonly string m_IniPathBefore;

        private readonly Timer m_Timer = new Timer { Interval = 40 };
        private readonly HashSet<Form> m_Seen = new HashSet<Form>();
        private readonly DateTime m_Now = DateTime.Now;
        private Action<Form> m_Script;
        private Exception m_ScriptError;

        public LookupCaller()
        {
            FrameworkDb.StartSession();
            m_IniPathBefore = FK01.gstrMyPgIniFullPath;
            FK01.gstrMyPgIniFullPath = Path.Combine(Path.GetTempPath(), "FkHb_LookupTests.ini");
            foreach (Form f in Application.OpenForms)
            {
                m_Seen.Add(f);
            }
            Owner = new Form { Name = "FRM_TEST_CALLER", Text = "caller" };
            Owner.Show();
            m_Timer.Tick += OnTick;
            m_Timer.Start();
        }

        public void Dispose()
        {
            m_Timer.Stop();
            Owner.Dispose();
            Application.DoEvents();
            FK01.gstrMyPgIniFullPath = m_IniPathBefore;
        }

        /// <summary>Opens a lookup by PI_Show (its ShowSansyo with this owner) and runs PI_Script on its dialog once that shows.</summary>
        public int Open(Func<Form, int> PI_Show, Action<Form> PI_Script)
        {
            m_Script = PI_Script;
            m_ScriptError = null;
            int ret = PI_Show(Owner);
            m_Script = null;
            if (m_ScriptError != null) throw new InvalidOperationException("the test's steps in the dialog failed", m_ScriptError);
            return ret;
        }

        private void OnTick(object sender, EventArgs e)
        {
            foreach (Form f in Application.OpenForms.Cast<Form>().ToArray())
            {
                if (f == Owner || !f.Visible || m_Seen.Contains(f)) continue;
                if (f.GetType().Name == "MessageBoxForm")
                {
                    m_Seen.Add(f);
                    Messages.Add(Convert.ToString(f.GetType().GetField("msgbox_text", C_ANY).GetValue(f)));
                    f.DialogResult = DialogResult.OK;
                    return;
                }
                if (m_Script != null)
                {
                    // The kept lookup form is shown again by a later Open, so it is not remembered.
                    Action<Form> script = m_Script;
                    m_Script = null;
                    f.BeginInvoke(new Action(() =>
                    {
                        try
                        {
                            Pump(f);
                            script(f);
                        }
                        catch (Exception ex)
                        {
                            m_ScriptError = ex;
                            if (f.Visible) f.Close();
                        }
                    }));
                    return;
                }
            }
        }

        /// <summary>Lets queued events run until the dialog is idle.</summary>
        public static void Pump(Form PI_Dlg)
        {
            DateTime until = DateTime.Now.AddSeconds(30);
            do
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
                Application.DoEvents();
            } while (DateTime.Now < until && !PI_Dlg.IsDisposed && PI_Dlg.Visible && !PI_Dlg.Enabled);
        }

        public static T Ctl<T>(Form PI_Dlg, string PI_Name) where T : Control
        {
            Control[] found = PI_Dlg.Controls.Find(PI_Name, true);
            if (found.Length != 1) throw new InvalidOperationException("no control " + PI_Name);
            return (T)found[0];
        }

        /// <summary>Presses a key on the dialog (its KeyDown, as the key reaches a form with KeyPreview), then waits for it.</summary>
        public static void Press(Form PI_Dlg, Keys PI_Key)
        {
            typeof(Control).GetMethod("OnKeyDown", C_ANY).Invoke(PI_Dlg, new object[] { new KeyEventArgs(PI_Key) });
            Pump(PI_Dlg);
        }

        /// <summary>The texts of one grid column, from the top.</summary>
        public static string[] Column(Form PI_Dlg, int PI_Col)
        {
            SheetView sh = Ctl<FpSpread>(PI_Dlg, "spd1").Sheets[0];
            return Enumerable.Range(0, sh.RowCount).Select(r => sh.Cells[r, PI_Col].Text.Trim()).ToArray();
        }

        public static void PickRow(Form PI_Dlg, int PI_Row)
        {
            Ctl<FpSpread>(PI_Dlg, "spd1").Sheets[0].SetActiveCell(PI_Row, 0);
        }

        /// <summary>A row of PI_Tbl, or of its history table with PI_LogFl (4: a deleted slip).</summary>
        public void PutRow(string PI_Tbl, int PI_LogFl, string PI_Cols, params object[] PI_Vals)
        {
            bool isLog = PI_LogFl != 0;
            string tbl = isLog ? "DR" + PI_Tbl.Substring(1) + "_LOG" : PI_Tbl;
            var vals = new List<object>(PI_Vals) { m_Now };
            string n = "@p" + PI_Vals.Length;
            FrameworkDb.Exec("INSERT INTO " + tbl + " (KAISYA_CD, " + PI_Cols + ", TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER" + (isLog ? ", LOG_FL" : "") +
                             ") VALUES (@KAISYA_CD, " + string.Join(", ", Enumerable.Range(0, PI_Vals.Length).Select(i => "@p" + i)) +
                             ", " + n + ", " + n + ", " + n + ", '9999', 0" + (isLog ? ", " + PI_LogFl : "") + ")", vals.ToArray());
        }

        /// <summary>Takes the test slips out of the tables and their history tables, as "TABLE KEY_COLUMN".</summary>
        public static void RemoveRows(params string[] PI_TblKeys)
        {
            foreach (string tk in PI_TblKeys)
            {
                string[] a = tk.Split(' ');
                foreach (string tbl in new[] { a[0], "DR" + a[0].Substring(1) + "_LOG" })
                {
                    FrameworkDb.Exec("DELETE FROM " + tbl + " WHERE " + a[1] + " BETWEEN @p0 AND @p1 AND KAISYA_CD = @KAISYA_CD", C_NO1, C_NO_DEL);
                }
            }
        }

        /// <summary>A master row of the tests (after taking out one of the same code).</summary>
        public static void PutMaster(string PI_Tbl, string PI_CdCol, string PI_Cd, string PI_NmCol, string PI_Nm)
        {
            RemoveMaster(PI_Tbl, PI_CdCol, PI_Cd);
            FrameworkDb.Exec("INSERT INTO " + PI_Tbl + " (KAISYA_CD, " + PI_CdCol + ", " + PI_NmCol + ", SIYO_KBN) VALUES (@KAISYA_CD, @p0, @p1, 1)", PI_Cd, PI_Nm);
        }

        public static void RemoveMaster(string PI_Tbl, string PI_CdCol, string PI_Cd)
        {
            FrameworkDb.Exec("DELETE FROM " + PI_Tbl + " WHERE " + PI_CdCol + " = @p0 AND KAISYA_CD = @KAISYA_CD", PI_Cd);
        }
    }
}

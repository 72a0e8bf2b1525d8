using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Xunit;

namespace MiteRio.Tests
{
    /// <summary>
    /// A slip-entry screen (D06, D01, D61) opened as its Sub Main opens it, driven through its own members, and the
    /// texts of the message boxes it shows (answered OK) while the test runs.
    /// </summary>
    internal sealed class SlipScreen<T> : IDisposable where T : Form, new()
    {
        private const BindingFlags C_ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

        public readonly T Form;
        public readonly List<string> Messages = new List<string>();
        private readonly Timer m_Timer = new Timer { Interval = 40 };

        public SlipScreen()
        {
            m_Timer.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms)
                {
                    if (f.GetType().Name == "MessageBoxForm" && f.Visible && f.DialogResult == DialogResult.None)
                    {
                        Messages.Add(Convert.ToString(f.GetType().GetField("msgbox_text", C_ANY).GetValue(f)));
                        f.DialogResult = DialogResult.OK;
                        return;
                    }
                }
            };
            m_Timer.Start();
            Form = new T();
            Assert.NotEqual(DialogResult.Abort, Form.DialogResult);
            Form.Show();
            Application.DoEvents();
        }

        public object Call(string PI_Name, params object[] PI_Args)
        {
            foreach (MethodInfo m in typeof(T).GetMethods(C_ANY))
            {
                if (m.Name == PI_Name && m.GetParameters().Length == PI_Args.Length)
                {
                    object ret = m.Invoke(Form, PI_Args);
                    Application.DoEvents();
                    return ret;
                }
            }
            throw new MissingMethodException(PI_Name);
        }

        public TV Get<TV>(string PI_Name)
        {
            FieldInfo f = typeof(T).GetField(PI_Name, C_ANY);
            return (TV)(f != null ? f.GetValue(Form) : typeof(T).GetProperty(PI_Name, C_ANY).GetValue(Form));
        }

        public void Set(string PI_Name, object PI_Value)
        {
            typeof(T).GetField(PI_Name, C_ANY).SetValue(Form, PI_Value);
        }

        public string Mode => Get<object>("m_Mode").ToString();

        public SheetView Sheet => Get<SheetView>("spd1_Main");

        public int Records => Sheet.RowCount / Get<SpdComm2.gtypSpdInfo>("m_SpdInfo").DanSuu;

        /// <summary>The cell of field PI_Fld in record PI_Rec</summary>
        public Cell Cell(int PI_Rec, int PI_Fld)
        {
            SpdComm2.gtypSpdInfo info = Get<SpdComm2.gtypSpdInfo>("m_SpdInfo");
            return Sheet.Cells[PI_Rec * info.DanSuu + info.Fld[PI_Fld].Dan, info.Fld[PI_Fld].Retu];
        }

        /// <summary>A key in the grid: on its open editor, or on the grid when none is open</summary>
        public void GridKey(Keys PI_Key)
        {
            object sender = (object)Get<Control>("m_curEditor") ?? Get<Control>("spd1");
            Call("FncItiranKeyDown", sender, new KeyEventArgs(PI_Key));
        }

        /// <summary>Gives a control the focus, as the user's click or Tab does</summary>
        public void Focus(string PI_Name)
        {
            Get<Control>(PI_Name).Focus();
            Application.DoEvents();
        }

        /// <summary>
        /// Opens the screen under the program id PI_PgId as its Sub Main sets it, checks that the shown screen is registered
        /// as running on this terminal (so the menu brings it to the front instead of starting it again), runs PI_Then on it
        /// and takes the registration out.
        /// </summary>
        public static void OpenRegistered(string PI_PgId, Action<SlipScreen<T>> PI_Then)
        {
            string pgId = FK01.gstrPgID, msg = "";
            FK01.gstrPgID = PI_PgId;
            try
            {
                using (SlipScreen<T> scr = new SlipScreen<T>())
                {
                    IntPtr hwnd = IntPtr.Zero;
                    Assert.Equal(15, FK01.FK01_FncCheckHyojiPG(PI_PgId, ref hwnd, ref msg));
                    Assert.Equal(scr.Form.Handle, hwnd);
                    PI_Then(scr);
                }
            }
            finally
            {
                FK01.gstrPgID = pgId;
                FK01.FK01_FncClear_PGID(PI_PgId, ref msg);
            }
        }

        public void Dispose()
        {
            m_Timer.Stop();
            m_Timer.Dispose();
            Form.Dispose();
        }
    }
}

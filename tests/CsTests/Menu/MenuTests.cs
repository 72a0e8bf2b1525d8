/*
 * Tests the main menu screen by opening the real form and using its buttons, menu items and
 * handlers. MenuData is a class fixture that inserts a test user, rights, two programs that share
 * a lock key, and two test companies, and deletes them again. MenuScreen logs in, builds and shows
 * the form, and runs a 40 ms timer. The timer records and answers message boxes, and fills the
 * menu's own dialogs through actions keyed by their title. MenuTests saves the FK01 globals before
 * each test and restores them after it. Rows in C14_ACTIVE_PG stand for running program screens,
 * found child processes are read from /proc, and shell scripts leave marker files to show that a
 * target was opened.
 */
extern alias FkHbMenu;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.MainMenu
{
    using frmSysMenu = FkHbMenu::MiteRio.frmSysMenu;
    using MDL_Main = FkHbMenu::MiteRio.MDL_Main;
    using Timer = System.Windows.Forms.Timer;

    /// <summary>
    /// The rows of the main-menu tests: a user T9MU with rights on D01 and none on D11, two programs T9P1/T9P2 that
    /// share a lock key, a company T9K where user 9999 works and a company T9D to delete. The tests run on their own
    /// terminal T9MN.
    /// </summary>
    public sealed class MenuData : IDisposable
    {
        /// <summary>
        /// The terminal code the tests run as. MenuTests puts it in FK01.gstrTanmatu, Started
        /// requires it among a process's arguments, and ClearActivePG deletes its C14_ACTIVE_PG
        /// rows along with those of T9OT.
        /// </summary>
        public const string C_TANMATU = "T9MN";
        public const string C_USER = "T9MU";

        public MenuData()
        {
            StartSession();
            // Dispose is called first to delete rows of the same keys left by an earlier run, so
            // the inserts below meet no duplicates.
            Dispose();
            Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, SIYO_KBN) VALUES (@KAISYA_CD, @p0, N'試験担当', 1)", C_USER);
            // T9MU gets 0 on D11 and 31 on D01; the start test expects btnD11 disabled and btnD01
            // enabled. The rows on T9P1 for T9MU and for user 9999 both hold 0.
            Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KYOKA_KBN) VALUES (@KAISYA_CD, @p0, 'D11', 0), (@KAISYA_CD, @p0, 'D01', 31), " +
                 "(@KAISYA_CD, @p0, 'T9P1', 0), (@KAISYA_CD, '9999', 'T9P1', 0)", C_USER);
            // Both programs carry lock key T9LK. The refusal test registers T9P2 on another
            // terminal and expects T9P1 to be refused because of it.
            Exec("INSERT INTO C12_PROGRAM (PG_ID, PG_NM, LOCK_KEY, KYOKA_KBN) VALUES ('T9P1', N'試験一', 'T9LK', 31), ('T9P2', N'試験二', 'T9LK', 31)");
            // T9K holds user 9999 and is what the company choice picks. T9D, with its user and
            // right rows, is what the delete test removes.
            Exec("INSERT INTO C01_KAISYA (KAISYA_CD, KAISYA_RYK) VALUES ('T9K', N'試験会社'), ('T9D', N'削除会社')");
            Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, SIYO_KBN) VALUES ('T9K', '9999', N'管理者', 1), ('T9D', 'T9DU', N'削除担当', 1)");
            Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KYOKA_KBN) VALUES ('T9D', 'T9DU', 'D11', 31)");
        }

        public static void ClearActivePG()
        {
            // T9OT is the other terminal used by the lock-key test, so its rows go too.
            Exec("DELETE FROM C14_ACTIVE_PG WHERE TANID IN ('T9MN', 'T9OT')");
        }

        public void Dispose()
        {
            ClearActivePG();
            // Deletes the user's rows in the session company and every T9P1 row there, which
            // includes the one of user 9999.
            Exec("DELETE FROM M30_KENGEN WHERE (TAN_CD = @p0 OR PG_ID = 'T9P1') AND KAISYA_CD = @KAISYA_CD", C_USER);
            Exec("DELETE FROM M29_TANTO WHERE TAN_CD = @p0 AND KAISYA_CD = @KAISYA_CD", C_USER);
            Exec("DELETE FROM C12_PROGRAM WHERE PG_ID IN ('T9P1', 'T9P2')");
            foreach (string tbl in new[] { "M30_KENGEN", "M29_TANTO", "C01_KAISYA" })
            {
                // Removes the rows of both test companies from all three tables; the T9D rows may
                // already be gone after the delete test.
                Exec("DELETE FROM " + tbl + " WHERE KAISYA_CD IN ('T9K', 'T9D')");
            }
        }
    }

    /// <summary>
    /// The main menu opened as FkHb's Main opens it, driven through its own controls. Message boxes are read and
    /// answered (Yes to a question, OK otherwise); the menu's own dialogs are filled by the test's action for their
    /// title and closed with OK.
    /// </summary>
    internal sealed class MenuScreen : IDisposable
    {
        private const BindingFlags C_ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

        public readonly frmSysMenu Form;
        public readonly List<string> Messages = new List<string>();
        /// <summary>
        /// Maps a dialog's title text to an action. The timer runs the matching action on the
        /// dialog and then closes it with OK. Tests add an entry before the command that shows that
        /// dialog.
        /// </summary>
        public readonly Dictionary<string, Action<Form>> Dialogs = new Dictionary<string, Action<Form>>();
        private readonly Timer m_Timer = new Timer { Interval = 40 };

        public MenuScreen(Action<frmSysMenu> PI_BeforeShow = null)
        {
            // Modal boxes block the call that shows them, so they are answered from this timer,
            // which fires inside their message loop.
            m_Timer.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToArray())
                {
                    Action<Form> act;
                    // A form whose DialogResult is already set is closing; skipping it keeps one
                    // box from being recorded and answered twice.
                    if (!f.Visible || f.DialogResult != DialogResult.None)
                    {
                        continue;
                    }
                    if (f.GetType().Name == "MessageBoxForm")
                    {
                        // The box's text is read from its private msgbox_text field. A text
                        // containing よろしいですか is answered Yes and any other OK.
                        string text = Convert.ToString(f.GetType().GetField("msgbox_text", C_ANY).GetValue(f));
                        Messages.Add(text);
                        f.DialogResult = text.Contains("よろしいですか") ? DialogResult.Yes : DialogResult.OK;
                    }
                    else if (Dialogs.TryGetValue(f.Text, out act))
                    {
                        act(f);
                        f.DialogResult = DialogResult.OK;
                    }
                }
            };
            m_Timer.Start();
            string msg = "";
            // The timer is running before login is read and the form is built, so boxes shown
            // during either are answered. The read must return 0, and the new form must not carry
            // Abort.
            Assert.Equal(0, MDL_Main.FncReadLogin(ref msg));
            Form = new frmSysMenu();
            Assert.NotEqual(DialogResult.Abort, Form.DialogResult);
            // Runs after construction and before Show, so changes such as a button's Tag or an
            // entry in a private list are in place before the form is shown.
            PI_BeforeShow?.Invoke(Form);
            Form.Show();
            Application.DoEvents();
        }

        public T Get<T>(string PI_Name)
        {
            FieldInfo f = typeof(frmSysMenu).GetField(PI_Name, C_ANY);
            // A field of the name is tried first; otherwise the name must be a property of
            // frmSysMenu.
            return (T)(f != null ? f.GetValue(Form) : typeof(frmSysMenu).GetProperty(PI_Name, C_ANY).GetValue(Form));
        }

        /// <summary>The launch button of a program (the designer's unnamed ones are btn + PG_ID)</summary>
        public Button Btn(string PI_Name)
        {
            // Searches the whole control tree and returns the first match.
            return (Button)Form.Controls.Find(PI_Name, true)[0];
        }

        public void Call(string PI_Name, params object[] PI_Args)
        {
            // Invokes a handler, private or public, by name, then lets the events it queued run.
            typeof(frmSysMenu).GetMethod(PI_Name, C_ANY).Invoke(Form, PI_Args);
            Application.DoEvents();
        }

        /// <summary>Lets the screen run until PI_Until holds or PI_Seconds pass</summary>
        public bool Wait(Func<bool> PI_Until, int PI_Seconds)
        {
            DateTime end = DateTime.Now.AddSeconds(PI_Seconds);
            while (!PI_Until() && DateTime.Now < end)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            // The condition is checked once more after the loop, so one that becomes true at the
            // deadline still counts.
            return PI_Until();
        }

        public void Dispose()
        {
            // The timer stops first so nothing is answered during teardown. The test terminals'
            // C14_ACTIVE_PG rows are then cleared for the next test.
            m_Timer.Stop();
            m_Timer.Dispose();
            MenuData.ClearActivePG();
            Form.Dispose();
        }
    }

    /// <summary>メインメニュー（FkHb）：起動と権限、プログラムの起動、二重起動の拒否、メニュー、お知らせ、メニューの命令、終了。</summary>
    public class MenuTests : IClassFixture<MenuData>, IDisposable
    {
        /// <summary>
        /// Field initializers run before the constructor body, so these keep the FK01 values from
        /// before the test; Dispose writes every one of them back.
        /// </summary>
        private readonly string m_PgID = FK01.gstrPgID, m_InpMan = FK01.gstrInpMan, m_Tanmatu = FK01.gstrTanmatu;
        private readonly string m_TanmatuName = FK01.gstrTanmatuName, m_ExeDir = FK01.gstrExeDirNm, m_Dir = FK01.gstrDirNm, m_PgIni = FK01.gstrMyPgIniFullPath;
        /// <summary>
        /// A fresh directory per test instance, deleted with its contents in Dispose.
        /// </summary>
        private readonly string m_Tmp = Path.Combine(Path.GetTempPath(), "miterio-menu-" + Guid.NewGuid().ToString("N"));
        /// <summary>A window that stands for the shown screen of a program</summary>
        private readonly Form m_Shown = new Form();

        public MenuTests(MenuData data)
        {
            FK01.gstrPgID = "";
            FK01.gstrTanmatu = MenuData.C_TANMATU;
            // The terminal code and name set here are what the launch test expects as the third
            // and fourth arguments of the started program.
            FK01.gstrTanmatuName = "TERM-T9";
            Directory.CreateDirectory(m_Tmp);
        }

        public void Dispose()
        {
            FK01.gstrPgID = m_PgID;
            FK01.gstrInpMan = m_InpMan;
            FK01.gstrTanmatu = m_Tanmatu;
            FK01.gstrTanmatuName = m_TanmatuName;
            FK01.gstrExeDirNm = m_ExeDir;
            FK01.gstrDirNm = m_Dir;
            FK01.gstrMyPgIniFullPath = m_PgIni;
            m_Shown.Dispose();
            // The company choice test leaves T9K in m_strKaiCdNext; clearing it keeps that value
            // out of later tests.
            MDL_Main.m_strKaiCdNext = "";
            Directory.Delete(m_Tmp, true);
        }

        /// <summary>A shell script that writes its name into PI_Marker when it is opened</summary>
        private string Script(string PI_Marker)
        {
            string path = Path.Combine(m_Tmp, "open.sh");
            // When run, the script writes into PI_Marker, so a test can wait for that file to know
            // the menu opened the target. chmod makes the file runnable as a program.
            File.WriteAllText(path, "#!/bin/sh\necho opened > '" + PI_Marker + "'\n");
            Process.Start("chmod", "+x " + path).WaitForExit();
            return path;
        }

        /// <summary>The processes whose command line names PI_Exe and this test's terminal, with their arguments</summary>
        private static List<KeyValuePair<int, string[]>> Started(string PI_Exe)
        {
            List<KeyValuePair<int, string[]>> lst = new List<KeyValuePair<int, string[]>>();
            foreach (string dir in Directory.GetDirectories("/proc"))
            {
                int pid;
                string[] args;
                try
                {
                    if (!int.TryParse(Path.GetFileName(dir), out pid)) continue;
                    // A process's cmdline file separates its arguments with NUL bytes.
                    args = File.ReadAllText(dir + "/cmdline").TrimEnd('\0').Split('\0');
                }
                catch (IOException) { continue; }
                catch (UnauthorizedAccessException) { continue; }
                // Keeps the arguments from the executable on, so index 0 is its path and the rest
                // are what the menu passed. Only processes that name terminal T9MN count.
                int i = Array.FindIndex(args, a => a.EndsWith(PI_Exe));
                if (i >= 0 && args.Contains(MenuData.C_TANMATU))
                {
                    lst.Add(new KeyValuePair<int, string[]>(pid, args.Skip(i).ToArray()));
                }
            }
            return lst;
        }

        [Fact]
        public void Start_ShowsThePrograms_OfTheMasterByTheUsersRights_AccountingSoftAndIniTitleColour()
        {
            FK01.gstrExeDirNm = m_Tmp;
            // The menu reads FkHb.ini from gstrExeDirNm; the test later expects Label1's colour to
            // equal 10,20,30.
            File.WriteAllText(Path.Combine(m_Tmp, "FkHb.ini"), "[Menu]\r\nTitleBackColor=10,20,30\r\n");
            // T9P1 を未払金オプションのプログラムとして Button42 に載せる
            Action<frmSysMenu> miharai = f =>
            {
                ((Button)f.Controls.Find("Button42", true)[0]).Tag = "T9P1";
                ((List<string>)typeof(frmSysMenu).GetField("m_mihaPgID", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(f)).Add("T9P1");
            };
            // The returned action puts the two common settings back. The finally runs it even when
            // an assert fails, and before the third screen is opened.
            Action undo = SetCommonUnyo("KAIKEI_SOFT", "2", "MIHARAI_OPTION", "1");
            try
            {
                FK01.gstrInpMan = MenuData.C_USER;
                using (MenuScreen m = new MenuScreen(miharai))
                {
                    Assert.False(m.Btn("btnD11").Enabled);                 // 権限 0
                    Assert.True(m.Btn("btnD01").Enabled);                  // 権限あり
                    Assert.True(m.Btn("btnD06").Enabled && m.Btn("btnD06").Visible); // 担当者の権限なし：プログラムの既定の権限
                    // Button42 is given T9P1 by the action, and T9MU's row on T9P1 holds 0.
                    Assert.False(m.Get<Button>("Button42").Enabled);
                    Assert.False(m.Get<LinkLabel>("lblUriDoc_8").Visible);  // LU07：プログラムマスタにない
                    Assert.True(m.Get<Button>("btnMenuKai").Visible);
                    Assert.Equal("F23", m.Get<LinkLabel>("LinkLabel4").Tag);
                    Assert.Equal("C83", m.Get<LinkLabel>("LinkLabel5").Tag);
                    Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), m.Get<Label>("Label1").BackColor.ToArgb());
                    // The status strip must show the terminal name with the connection, and the
                    // user's code with the name from M29_TANTO.
                    string status = m.Get<ToolStripStatusLabel>("stlblTanmatu").Text;
                    Assert.Contains("TERM-T9  /Connection : LAN", status);
                    Assert.Contains(MenuData.C_USER + " 試験担当", status);
                    Assert.Equal("メインメニュー    " + FK01.gstrFormCaption, m.Form.Text);

                    // The purchase button selects TabPageSir and report tab index 1; the master
                    // button then shows Button42 while the option is set.
                    m.Get<Button>("btnMenuSir").PerformClick();
                    Assert.Same(m.Get<TabPage>("TabPageSir"), m.Get<TabControl>("tabMenu").SelectedTab);
                    Assert.Equal(1, m.Get<TabControl>("TabTyouhyou").SelectedIndex);
                    m.Get<Button>("btnMenuMst").PerformClick();
                    Assert.True(m.Get<Button>("Button42").Visible);        // 未払金オプションあり
                    Assert.Empty(m.Messages);
                }
                FK01.gstrInpMan = "9999";
                using (MenuScreen m = new MenuScreen(miharai))
                {
                    Assert.True(m.Get<Button>("Button42").Enabled);        // 9999 はすべて使える
                }
            }
            finally
            {
                undo();
            }
            // gstrInpMan is still 9999 here. With the settings restored, the accounting button and
            // Button42 are hidden.
            using (MenuScreen m = new MenuScreen(miharai))
            {
                Assert.False(m.Get<Button>("btnMenuKai").Visible);        // 会計ソフトなし
                m.Get<Button>("btnMenuMst").PerformClick();
                Assert.False(m.Get<Button>("Button42").Visible);       // 未払金オプションなし
            }
        }

        [Fact]
        public void Launch_StartsTheExeWithTheFourArguments_AndTheMenuIsBusyUntilItsScreenShows()
        {
            using (MenuScreen m = new MenuScreen())
            {
                try
                {
                    m.Get<Button>("btnMenuMst").PerformClick();
                    m.Get<Button>("Button16").PerformClick();             // 得意先登録 M32
                    // The menu is disabled right after the click and must be enabled again within
                    // 40 seconds.
                    Assert.False(m.Form.Enabled);
                    Assert.True(m.Wait(() => m.Form.Enabled, 40));
                    Assert.Empty(m.Messages);
                    KeyValuePair<int, string[]> p = Assert.Single(Started("FkHb_M32.exe"));
                    // The exe is expected in the directory saved before the test, followed by four
                    // arguments: company code, user, terminal and terminal name.
                    Assert.Equal(Path.Combine(m_ExeDir, "FkHb_M32.exe"), p.Value[0]);
                    Assert.Equal(new[] { FK01.gstrKaiCd, FK01.gstrInpMan, MenuData.C_TANMATU, "TERM-T9" }, p.Value.Skip(1).ToArray());
                    // The launched program's row in C14_ACTIVE_PG must carry a nonzero window
                    // handle.
                    Assert.NotEqual(0L, Convert.ToInt64(Rows("SELECT HWND FROM C14_ACTIVE_PG WHERE PG_ID = 'M32' AND TANID = @p0 AND KAISYA_CD = @KAISYA_CD", MenuData.C_TANMATU).Rows[0][0]));
                }
                finally
                {
                    // Every matching process is killed even after a failed assert, so none is left
                    // for a later test to find.
                    foreach (KeyValuePair<int, string[]> p in Started("FkHb_M32.exe"))
                    {
                        Process.GetProcessById(p.Key).Kill();
                    }
                }
            }
        }

        [Fact]
        public void Launch_RefusesASecondStart_ShownHereOrLockedOnAnotherTerminal()
        {
            using (MenuScreen m = new MenuScreen())
            {
                // 表示中：前に出すだけで起動しない
                Exec("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, TANID, PG_ID, HWND) VALUES (@KAISYA_CD, @p0, 'M32', @p1)", MenuData.C_TANMATU, m_Shown.Handle.ToInt64());
                // A live handle is registered for M32 on this terminal. The click then starts no
                // process and shows no message, and the menu stays enabled.
                m.Call("btnSyori_Click", m.Get<Button>("Button16"), EventArgs.Empty);
                Assert.True(m.Form.Enabled);
                Assert.Empty(m.Messages);
                Assert.Empty(Started("FkHb_M32.exe"));

                // 同じロックキーのプログラムが他の端末で起動中
                Exec("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, TANID, PG_ID, HWND) VALUES (@KAISYA_CD, 'T9OT', 'T9P2', 1)");
                // Button42 is pointed at T9P1, so the click tries T9P1, whose lock key is held by
                // T9P2 on terminal T9OT.
                Button btn = m.Get<Button>("Button42");
                btn.Tag = "T9P1";
                m.Call("btnSyori_Click", btn, EventArgs.Empty);
                Assert.Equal("他の端末で 『試験二』 が起動されているため、\r\nこの端末で 『試験一』 を起動することはできません。", Assert.Single(m.Messages));
                // The refused program leaves no C14_ACTIVE_PG row behind, and the menu stays
                // enabled.
                Assert.Equal(0, Rows("SELECT * FROM C14_ACTIVE_PG WHERE PG_ID = 'T9P1' AND KAISYA_CD = @KAISYA_CD").Rows.Count);
                Assert.True(m.Form.Enabled);
            }
        }

        [Fact]
        public void Menus_ReportsFromTheMasterAndTheLinksPanels_OtherByRights_ManualsThatExist()
        {
            FK01.gstrDirNm = m_Tmp;
            // The manual item is expected only while Manual/操作マニュアル.pdf exists under gstrDirNm;
            // the second screen, opened after the file is deleted, must hide it.
            Directory.CreateDirectory(Path.Combine(m_Tmp, "Manual"));
            File.WriteAllText(Path.Combine(m_Tmp, "Manual", "操作マニュアル.pdf"), "");
            using (MenuScreen m = new MenuScreen())
            {
                ToolStripMenuItem tyohyo = m.Get<ToolStripMenuItem>("帳票ToolStripMenuItem");
                // The reports menu has three groups. LU41 shows with the name 売上分析表, and LU07 is
                // hidden.
                Assert.Equal(new[] { "売上管理帳票", "仕入管理帳票", "在庫管理帳票" }, tyohyo.DropDownItems.Cast<ToolStripItem>().Select(i => i.Text).ToArray());
                Assert.True(m.Get<ToolStripMenuItem>("ToolStrip_LU41").Available);
                Assert.Equal("売上分析表", m.Get<ToolStripMenuItem>("ToolStrip_LU41").Text);
                Assert.False(m.Get<ToolStripMenuItem>("ToolStrip_LU07").Available);
                ToolStripItem[] sir = ((ToolStripMenuItem)tyohyo.DropDownItems[1]).DropDownItems.Cast<ToolStripItem>().ToArray();
                // Items are found by their Tag. In the purchase group LS41 is available and LS33
                // is not; LZ21 in the stock group is available.
                Assert.True(sir.Single(i => (string)i.Tag == "LS41").Available);
                Assert.False(sir.Single(i => (string)i.Tag == "LS33").Available);
                Assert.True(((ToolStripMenuItem)tyohyo.DropDownItems[2]).DropDownItems.Cast<ToolStripItem>().Single(i => (string)i.Tag == "LZ21").Available);

                ToolStripMenuItem manual = m.Get<ToolStripMenuItem>("マニュアルToolStripMenuItem");
                Assert.True(manual.Available && manual.DropDownItems[0].Available);

                // その他の運用設定（C15）はボタンと同じに起動する
                ToolStripMenuItem unyo = m.Get<ToolStripMenuItem>("ToolStripMenuItem1");
                Assert.True(unyo.Available && unyo.Enabled);
                try
                {
                    // The C15 item launches through the same path as a button: the menu must be
                    // enabled again, with one FkHb_C15.exe process found and no message.
                    unyo.PerformClick();
                    Assert.True(m.Wait(() => m.Form.Enabled, 40));
                    Assert.Empty(m.Messages);
                    Assert.Single(Started("FkHb_C15.exe"));
                }
                finally
                {
                    foreach (KeyValuePair<int, string[]> p in Started("FkHb_C15.exe"))
                    {
                        Process.GetProcessById(p.Key).Kill();
                    }
                }
            }
            File.Delete(Path.Combine(m_Tmp, "Manual", "操作マニュアル.pdf"));
            using (MenuScreen m = new MenuScreen())
            {
                Assert.False(m.Get<ToolStripMenuItem>("マニュアルToolStripMenuItem").Available);
            }
        }

        [Fact]
        public void News_ShowsTheLinesStillDue_ALinkOpensItsAddress_AndTheReportPanelToggles()
        {
            FK01.gstrDirNm = m_Tmp;
            string marker = Path.Combine(m_Tmp, "opened.txt");
            // Info.txt is tab separated: number, title, due date, body, link text and target. The
            // first line is due far ahead and links to the script. The second is already past, so
            // only one label is expected.
            File.WriteAllLines(Path.Combine(m_Tmp, "Info.txt"), new[] {
                "1\t新機能のお知らせ\t2099/12/31\t本文\t詳しくはこちら\t" + Script(marker),
                "2\t終わったお知らせ\t2000/01/01\t本文\t\t" }, Encoding.GetEncoding(932));
            using (MenuScreen m = new MenuScreen())
            {
                // The expected form width is this base plus the width of pnlInfo while news is
                // shown.
                int width = m.Get<Panel>("Panel1").Width + 15;
                Assert.True(m.Get<Panel>("pnlInfo").Visible);
                LinkLabel link = (LinkLabel)Assert.Single(m.Get<Panel>("pnlInfoMain").Controls.Cast<Control>());
                Assert.Equal("■新機能のお知らせ\r\n本文\r\n詳しくはこちら", link.Text);
                Assert.Equal(width + m.Get<Panel>("pnlInfo").Width, m.Form.Width);
                // Clicking the label runs its target, which writes the marker file.
                m.Call("InfoLinkLabel_Click", link, EventArgs.Empty);
                Assert.True(m.Wait(() => File.Exists(marker), 10));

                Button btnDoc = m.Get<Button>("btnUriDoc");
                // The report button opens pnlDoc, ends its text with 《 and widens the form by 250.
                // A second click hides the panel and restores the width, and btnZaiDoc then ends
                // with 》.
                btnDoc.PerformClick();
                Assert.True(m.Get<Panel>("pnlDoc").Visible);
                Assert.Equal("管理帳票　《", btnDoc.Text);
                Assert.Equal(width + 210 + 250, m.Form.Width);
                btnDoc.PerformClick();
                Assert.False(m.Get<Panel>("pnlDoc").Visible);
                Assert.Equal("管理帳票　》", m.Get<Button>("btnZaiDoc").Text);
                Assert.Equal(width + 210, m.Form.Width);
                Assert.Empty(m.Messages);
            }
        }

        [Fact]
        public void Commands_ChooseTheCompany_AddOne_DeleteOne()
        {
            using (MenuScreen m = new MenuScreen())
            {
                // 表示中の画面があるうちは選べず、閉じられないので開き直さない
                Exec("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, TANID, PG_ID, HWND) VALUES (@KAISYA_CD, @p0, 'D06', @p1)", MenuData.C_TANMATU, m_Shown.Handle.ToInt64());
                // Opening the company menu while this terminal has a shown program leaves the
                // choice item disabled.
                m.Get<ToolStripMenuItem>("処理会社CToolStripMenuItem").PerformClick();
                Assert.False(m.Get<ToolStripMenuItem>("menuItemKaisya").Enabled);
                m.Dialogs["処理会社の選択"] = f => ((ListBox)f.Controls.Find("lstKaisya", true)[0]).SelectedIndex = 1;
                // The handler is called directly anyway: it shows its message, leaves
                // m_strKaiCdNext empty and keeps the form open.
                m.Call("menuItemKaisya_Click", null, EventArgs.Empty);
                Assert.StartsWith("表示中の画面があります。", Assert.Single(m.Messages));
                Assert.Equal("", MDL_Main.m_strKaiCdNext);
                Assert.False(m.Form.IsDisposed);
                // The row is cleared so the commands below are not refused.
                MenuData.ClearActivePG();

                // 会社の追加：会社登録（FkHb_C01.exe）がなければ起動処理のメッセージ
                m.Messages.Clear();
                m.Get<ToolStripMenuItem>("menuItemInsKaisya").PerformClick();
                // FkHb_C01.exe is absent from the exe directory, so the add command yields one
                // message that ends with that file name.
                Assert.EndsWith("FkHb_C01.exe", Assert.Single(m.Messages));

                // 会社の削除：処理中の会社は一覧になく、選んだ会社の行がすべての表から消える
                m.Messages.Clear();
                string[] listed = null;
                // The list is kept to check that the session company is not offered. T9D is chosen
                // by its code prefix.
                m.Dialogs["会社の削除"] = f =>
                {
                    ListBox lst = (ListBox)f.Controls.Find("lstKaisya", true)[0];
                    listed = lst.Items.Cast<string>().ToArray();
                    lst.SelectedIndex = Array.FindIndex(listed, s => s.StartsWith("T9D "));
                };
                m.Get<ToolStripMenuItem>("処理会社CToolStripMenuItem").PerformClick();
                m.Get<ToolStripMenuItem>("menuItemDelKaisya").PerformClick();
                Assert.DoesNotContain(listed, s => s.StartsWith(FK01.gstrKaiCd + " "));
                // The last message confirms the delete. T9D's rows are gone from all three tables
                // while T9K remains.
                Assert.Equal("会社（コード：T9D）を削除しました。", m.Messages.Last());
                foreach (string tbl in new[] { "C01_KAISYA", "M29_TANTO", "M30_KENGEN" })
                {
                    Assert.Equal(0, Rows("SELECT * FROM " + tbl + " WHERE KAISYA_CD = 'T9D'").Rows.Count);
                }
                Assert.Equal(1, Rows("SELECT * FROM C01_KAISYA WHERE KAISYA_CD = 'T9K'").Rows.Count);

                // 処理会社の選択：ログインした担当者のいる会社から選び、メニューを閉じてその会社で開き直す
                m.Messages.Clear();
                m.Dialogs["処理会社の選択"] = f =>
                {
                    ListBox lst = (ListBox)f.Controls.Find("lstKaisya", true)[0];
                    // T9K is chosen by its code prefix; it is offered because user 9999 exists
                    // there.
                    lst.SelectedIndex = Array.FindIndex(lst.Items.Cast<string>().ToArray(), s => s.StartsWith("T9K "));
                };
                m.Get<ToolStripMenuItem>("処理会社CToolStripMenuItem").PerformClick();
                m.Get<ToolStripMenuItem>("menuItemKaisya").PerformClick();
                // The choice stores T9K in m_strKaiCdNext and closes the menu without a message.
                Assert.Equal("T9K", MDL_Main.m_strKaiCdNext);
                Assert.True(m.Form.IsDisposed);
                Assert.Empty(m.Messages);
            }
        }

        [Fact]
        public void Commands_TerminalSettings_Update_Support_Faq_Licence()
        {
            FK01.gstrExeDirNm = m_Tmp;
            string marker = Path.Combine(m_Tmp, "opened.txt");
            string ini = Path.Combine(m_Tmp, "FkHb.ini");
            // The ini gives start values to be overwritten and a FaqUrl that points at the marker
            // script.
            File.WriteAllText(ini, "[Start]\r\nKaiCd=001\r\nTanmatu=T01\r\nTanmatuName=TERM01\r\n[Menu]\r\nFaqUrl=" + Script(marker) + "\r\n");
            using (MenuScreen m = new MenuScreen())
            {
                m.Dialogs["端末設定"] = f =>
                {
                    f.Controls.Find("txtTanmatu", true)[0].Text = "T9NEW";
                    f.Controls.Find("txtTanmatuName", true)[0].Text = "NEWTERM";
                };
                // The terminal dialog is filled by the action above; its values are read back from
                // the Start section of the ini with Com05_IniGet.
                m.Get<ToolStripMenuItem>("menuItemTanmatu").PerformClick();
                string val = "";
                Com05.Com05_IniGet(ini, "Start", "Tanmatu", ref val);
                Assert.Equal("T9NEW", val);
                Com05.Com05_IniGet(ini, "Start", "TanmatuName", ref val);
                Assert.Equal("NEWTERM", val);
                Assert.StartsWith("端末設定を保存しました。", m.Messages.Last());

                // Update, support and licence each add one message, four in all with the terminal
                // settings message.
                m.Get<ToolStripMenuItem>("menuItemAutoUpdate").PerformClick();
                Assert.StartsWith("更新はありません。", m.Messages.Last());
                m.Get<ToolStripMenuItem>("ToolStripMenuItem_LornefenSupport").PerformClick();
                Assert.StartsWith("サポートのサイトのアドレスが設定されていません。", m.Messages.Last());
                m.Get<ToolStripMenuItem>("menuItemLicense").PerformClick();
                Assert.Equal("ライセンスサーバーに接続できないため、ライセンス情報を取得できませんでした。", m.Messages.Last());
                Assert.Equal(4, m.Messages.Count);
                m.Get<ToolStripMenuItem>("ToolStripMenuItem_FAQ").PerformClick();
                // The FAQ item runs the FaqUrl script and adds no fifth message.
                Assert.True(m.Wait(() => File.Exists(marker), 10));
                Assert.Equal(4, m.Messages.Count);
            }
        }

        [Fact]
        public void Close_IsRefusedWhileAProgramScreenIsShown_EndClosesOtherwise()
        {
            using (MenuScreen m = new MenuScreen())
            {
                Exec("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, TANID, PG_ID, HWND) VALUES (@KAISYA_CD, @p0, 'D06', @p1)", MenuData.C_TANMATU, m_Shown.Handle.ToInt64());
                // With a live handle registered, End is refused with one message, and the menu
                // stays open and enabled.
                m.Get<Button>("btnEnd").PerformClick();
                Assert.Equal("表示中の画面があります。\r\nメインメニュー終了の前に終了してください。", Assert.Single(m.Messages));
                Assert.False(m.Form.IsDisposed);
                Assert.True(m.Form.Enabled);

                // the screen of a program that ended without closing it: its window is gone
                MenuData.ClearActivePG();
                long gone;
                using (Form f = new Form())
                {
                    // The form is disposed at once, so this handle names a window that no longer
                    // exists.
                    gone = f.Handle.ToInt64();
                }
                Exec("INSERT INTO C14_ACTIVE_PG (KAISYA_CD, TANID, PG_ID, HWND) VALUES (@KAISYA_CD, @p0, 'D06', @p1)", MenuData.C_TANMATU, gone);
                // With only that stale row, End closes the menu without a second message and
                // removes the terminal's C14_ACTIVE_PG rows.
                m.Get<Button>("btnEnd").PerformClick();
                Assert.True(m.Form.IsDisposed);
                Assert.Single(m.Messages);
                Assert.Equal(0, Rows("SELECT * FROM C14_ACTIVE_PG WHERE TANID = @p0 AND KAISYA_CD = @KAISYA_CD", MenuData.C_TANMATU).Rows.Count);
            }
        }
    }
}

/*
 * Runs the main menu. Business buttons switch the menu tab and the matching report tab. Menu items
 * are shown, hidden or disabled by the same SetSyoriBtn_Saiki rules as the buttons, and file items
 * open documents under the program folder. After a program is launched, bgWorker polls every 100
 * ms until that program's screen is registered under mstrPgid, then RunWorkerCompleted gives the
 * form back. The company menu switches company by setting MDL_Main.m_strKaiCdNext and closing the
 * form, and it also adds or deletes companies. Error paths collect one message in strErrMsg and
 * show it once from a finally block under C_MSGBOX_TITLE.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    public partial class frmSysMenu : Form
    {
        /// <summary>
        /// Title used on every message box shown by this part of the form.
        /// </summary>
        private const string C_MSGBOX_TITLE = "メインメニュー";

        // 会計ソフトごとの会計連携設定・会計データ作成（SetSyoriBtn_Saiki の注記の PG_ID）、DBバックアップ
        private const string C_PGID_YAYOI_SETTEI = "F21";
        private const string C_PGID_BUGYO_I_SETTEI = "F23";
        private const string C_PGID_DAIJIN_SETTEI = "F24";
        private const string C_PGID_YAYOI_SAKUSEI = "C81";
        private const string C_PGID_BUGYO_I_SAKUSEI = "C83";
        private const string C_PGID_DAIJIN_SAKUSEI = "C84";
        private const string C_PGID_DB_BACKUP = "F15";

        /// <summary>起動したプログラムの画面が出るまで待つ回数（100 ミリ秒ごと）</summary>
        private const int C_WAIT_HYOJI_CNT = 150;

        /// <summary>お知らせの最後に並べたリンク</summary>
        private LinkLabel InfoLinkLabel;
        /// <summary>起動 PG に登録したプログラム（起動できなかったときは登録を消す）</summary>
        private string mstrPgid = "";
        /// <summary>未払金オプションがないときに隠すプログラム</summary>
        private List<string> m_mihaPgID;
        /// <summary>手形・引落入金オプションがないときに隠すプログラム</summary>
        private List<string> m_fbHikiNyuOpPgID;
        /// <summary>管理帳票・お知らせの欄を開いたときの幅</summary>
        private int C_npnlDocWidth;
        private int C_npnlInfoWidth;

        /// <summary>業務の切替：ボタンの Tag のページを出し、管理帳票も同じ業務のページにする</summary>
        private void btnMenu_Click(object sender, EventArgs e)
        {
            // The sender must be one of the five business buttons; any other type makes this cast
            // throw InvalidCastException.
            Button btn = (Button)sender;
            // Only the clicked button gets the dark highlight and the other four go back to
            // C_colorMenuBtn, so exactly one is highlighted after each click.
            foreach (Button b in new Button[] { btnMenuUri, btnMenuSir, btnMenuZai, btnMenuMst, btnMenuKai })
            {
                b.BackColor = b == btn ? Color.FromArgb(40, 74, 102) : C_colorMenuBtn;
            }
            // Each button's Tag must hold the TabPage it shows, otherwise the cast throws.
            this.tabMenu.SelectedTab = (TabPage)btn.Tag;
            // Report tabs mirror menu tabs by index. A menu tab whose index is not below the
            // report tab count, such as index 4 when there are 4 report pages, leaves the report
            // tab as it was.
            if (this.tabMenu.SelectedIndex < this.TabTyouhyou.TabPages.Count)
            {
                this.TabTyouhyou.SelectedIndex = this.tabMenu.SelectedIndex;
            }
        }

        //-----------------------
        // 起動後の待ち：起動したプログラムが画面を出す（起動 PG に画面を登録する）まで待ってからメニューを戻す
        //-----------------------
        private void bgWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            string strErrMsg = "";
            IntPtr ptr = IntPtr.Zero;
            // Polls up to 150 times with a 100 ms sleep, so the wait ends after about 15 seconds
            // even if the screen never appears. The loop stops early once FK01_FncCheckHyojiPG
            // returns non-zero for mstrPgid.
            for (int i = 0; i < C_WAIT_HYOJI_CNT; i++)
            {
                if (FK01.FK01_FncCheckHyojiPG(mstrPgid, ref ptr, ref strErrMsg) != 0)
                {
                    break;
                }
                // Reports 0 to 99 percent. At i = 75 it reports 75 * 100 / 150 = 50, and
                // multiplying before dividing keeps integer division from rounding every step down
                // to 0.
                this.bgWorker.ReportProgress(i * 100 / C_WAIT_HYOJI_CNT);
                Thread.Sleep(100);
            }
        }

        /// <summary>
        /// Keeps the processing animation in front while the worker waits.
        /// </summary>
        private void bgWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // 待っている間は処理中の表示を前に出しておく
            this.Ani_ProgressRev1.BringToFront();
        }

        /// <summary>
        /// Undoes the busy state whether the wait found the screen or timed out. Only an exception
        /// thrown in DoWork, which arrives here as e.Error, is reported.
        /// </summary>
        private void bgWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            this.Enabled = true;
            this.Cursor = Cursors.Default;
            this.Ani_ProgressRev1.EndDsp();
            if (e.Error != null)
            {
                MessageBox.Show(e.Error.Message, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        //-----------------------
        // 帳票メニュー：管理帳票の欄の業務ごとに「～管理帳票」を並べ、ボタンと同じ決まりで出す帳票をプログラムマスタの名前で出す
        //-----------------------
        private int SetSyoriToolStrip(ToolStripMenuItem PI_Menu)
        {
            string strErrMsg = "";
            try
            {
                // Builds one report submenu per report tab page. Page 0 reuses the designer's
                // 売上管理帳票 item with its existing entries; later pages get a new item named after
                // the page text plus 管理帳票.
                for (int i = 0; i < this.TabTyouhyou.TabPages.Count; i++)
                {
                    TabPage page = this.TabTyouhyou.TabPages[i];
                    ToolStripMenuItem objSub = i == 0 ? this.売上管理帳票ToolStripMenuItem : new ToolStripMenuItem(page.Text + "管理帳票");
                    // For pages after the first, one entry is made per control on the page,
                    // carrying that control's Tag. Only these new submenus are appended to PI_Menu
                    // here.
                    if (i > 0)
                    {
                        foreach (Control lbl in page.Controls)
                        {
                            ToolStripMenuItem item = new ToolStripMenuItem(lbl.Text) { Tag = lbl.Tag };
                            // Entries launch through btnSyori_Click, the same handler as the
                            // buttons, which reads the PG_ID from Tag.
                            item.Click += btnSyori_Click;
                            objSub.DropDownItems.Add(item);
                        }
                        PI_Menu.DropDownItems.Add(objSub);
                    }
                    // blnAri records whether any entry stayed visible, and a submenu with none is
                    // hidden at the end.
                    bool blnAri = false;
                    foreach (ToolStripItem item in objSub.DropDownItems)
                    {
                        // SetSyoriItem may rewrite the Tag and sets Available and Enabled. A
                        // failure stops the whole build with -255, and finally shows its message.
                        if (SetSyoriItem(item, ref strErrMsg) < 0)
                        {
                            return -255;
                        }
                        if (item.Available)
                        {
                            // Visible entries take the trimmed PG_NM from the program master row
                            // found by the Tag as SetSyoriItem left it.
                            item.Text = Conversions.ToString(MDL_Menu_001.m_dsPg.Tables[0].Rows.Find(item.Tag)["PG_NM"]).Trim();
                            blnAri = true;
                        }
                    }
                    objSub.Available = blnAri;
                }
                return 0;
            }
            catch (Exception ex)
            {
                strErrMsg = FncErrMsg(ex);
                return -255;
            }
            finally
            {
                // The finally block covers both the SetSyoriItem failure and caught exceptions. A
                // normal return leaves strErrMsg empty, so nothing is shown.
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        //-----------------------
        // その他・マニュアル：Tag がプログラムの項目はボタンと同じに出して起動し、
        // Tag がファイル（実行フォルダから）の項目はファイルがあるときだけ出して開く
        //-----------------------
        private int SetSyoriToolStrip_other(ToolStripMenuItem PI_Menu)
        {
            string strErrMsg = "";
            try
            {
                bool blnAri = false;
                foreach (ToolStripItem item in PI_Menu.DropDownItems)
                {
                    // Convert.ToString turns a null Tag into an empty string, so untagged items
                    // take the next branch.
                    string strTag = Convert.ToString(item.Tag);
                    if (strTag == "")
                    {
                        // An untagged item is left alone. A plain item still keeps the menu
                        // visible, but a separator on its own does not.
                        blnAri |= !(item is ToolStripSeparator);
                        continue;
                    }
                    // Both handlers are removed before one is added, so running this again never
                    // attaches a handler twice. Removing a handler that is not attached does
                    // nothing.
                    item.Click -= btnSyori_Click;
                    item.Click -= ToolStripFile_Click;
                    // A Tag without a dot is a PG_ID and follows the button rules. A Tag with a
                    // dot is a file name, resolved against FK01.gstrDirNm.
                    if (strTag.IndexOf('.') < 0)
                    {
                        if (SetSyoriItem(item, ref strErrMsg) < 0)
                        {
                            return -255;
                        }
                        item.Click += btnSyori_Click;
                    }
                    else
                    {
                        string strPath = "";
                        Com05.Com05_PathBuild(FK01.gstrDirNm, strTag, ref strPath);
                        // A file item is shown only if the file exists at the moment the menu is
                        // built.
                        item.Available = File.Exists(strPath);
                        item.Click += ToolStripFile_Click;
                    }
                    blnAri |= item.Available;
                }
                // The whole menu is hidden when none of its items is visible.
                PI_Menu.Available = blnAri;
                return 0;
            }
            catch (Exception ex)
            {
                strErrMsg = FncErrMsg(ex);
                return -255;
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>メニュー項目の PG_ID・表示・使用可を、ボタンと同じく SetSyoriBtn_Saiki で決める</summary>
        private int SetSyoriItem(ToolStripItem PI_Item, ref string PO_ErrMsg)
        {
            // Wraps the item's Tag in a throwaway Control inside a throwaway Panel, so
            // SetSyoriBtn_Saiki can judge the item as if it were a button. Its results are then
            // copied back onto the menu item.
            Panel panel = new Panel();
            Control objTmp = new Control() { Tag = PI_Item.Tag };
            panel.Controls.Add(objTmp);
            Control objConteiner = panel;
            if (SetSyoriBtn_Saiki(ref objConteiner, ref PO_ErrMsg) < 0)
            {
                return -255;
            }
            // The Tag is copied back because SetSyoriBtn_Saiki decides the PG_ID and may change
            // it.
            PI_Item.Tag = objTmp.Tag;
            PI_Item.Available = objTmp.Visible;
            PI_Item.Enabled = objTmp.Enabled;
            return 0;
        }

        /// <summary>マニュアルなど、Tag のファイルを開く</summary>
        private void ToolStripFile_Click(object sender, EventArgs e)
        {
            string strPath = "";
            try
            {
                // The path is rebuilt from the Tag at click time. strPath is declared outside try
                // so the error message can name the path that failed.
                Com05.Com05_PathBuild(FK01.gstrDirNm, Conversions.ToString(((ToolStripItem)sender).Tag), ref strPath);
                Process.Start(strPath);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + "\r\n" + strPath, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        //-----------------------
        // 処理会社：表示中の画面があるうちは、処理会社の選択と会社の削除はできない
        //-----------------------
        private void 処理会社CToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string strErrMsg = "";
            IntPtr ptr = IntPtr.Zero;
            // An empty PG_ID asks whether any launched screen is showing. A non-zero result
            // disables both company selection and company deletion. This runs when the parent menu
            // is clicked, so the items are refreshed each time it opens.
            bool blnHyoji = FK01.FK01_FncCheckHyojiPG("", ref ptr, ref strErrMsg) != 0;
            this.menuItemKaisya.Enabled = !blnHyoji;
            // Deletion also needs the permission checked with MDL_Main.m_nKyokaKbn_InsKaisya.
            this.menuItemDelKaisya.Enabled = !blnHyoji && FK01.FK01_Kengen_CanUse(MDL_Main.m_nKyokaKbn_InsKaisya);
        }

        /// <summary>処理会社の選択：選んだ会社でメインメニューを開き直す（閉じられないときはそのまま）</summary>
        private void menuItemKaisya_Click(object sender, EventArgs e)
        {
            string strErrMsg = "";
            string strKaiCd = FK01.gstrKaiCd;
            try
            {
                // Stops on cancel or error, and also when the chosen company is the current one,
                // because reopening would change nothing.
                if (MDL_Menu_001.FncSelectKaisya("処理会社の選択", false, ref strKaiCd, ref strErrMsg) != 0 || strKaiCd == FK01.gstrKaiCd)
                {
                    return;
                }
                // The next company is set before Close so it is already in place while the form
                // closes.
                MDL_Main.m_strKaiCdNext = strKaiCd;
                Close();
                // If the form is still undisposed and visible after Close, the close did not
                // happen, so the pending company is cleared.
                if (!this.IsDisposed && this.Visible)
                {
                    MDL_Main.m_strKaiCdNext = "";
                }
            }
            catch (Exception ex)
            {
                strErrMsg = FncErrMsg(ex);
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>会社の追加：会社登録（FkHb_C01.exe）を起動する</summary>
        private void menuItemInsKaisya_Click(object sender, EventArgs e)
        {
            string strErrMsg = "";
            try
            {
                // Passes the company code, input user, terminal code and terminal name in that
                // order, separated by single spaces.
                Process.Start(MDL_Main.m_exePath__InsKaisya, FK01.gstrKaiCd + " " + FK01.gstrInpMan + " " + FK01.gstrTanmatu + " " + FK01.gstrTanmatuName);
            }
            catch (Exception ex)
            {
                // Appends the executable path so the message shows which program could not be
                // started.
                strErrMsg = FncErrMsg(ex) + "\r\n" + MDL_Main.m_exePath__InsKaisya;
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>会社の削除：処理中でない会社を選び、確かめてからその会社のデータをすべて消す</summary>
        private void menuItemDelKaisya_Click(object sender, EventArgs e)
        {
            string strErrMsg = "";
            string strKaiCd = "";
            try
            {
                // The true argument is passed for the deletion case. A non-zero result ends here,
                // and finally shows any message.
                if (MDL_Menu_001.FncSelectKaisya("会社の削除", true, ref strKaiCd, ref strErrMsg) != 0)
                {
                    return;
                }
                // The default button is No, so pressing Enter does not delete.
                if (MessageBox.Show("会社（コード：" + strKaiCd + "）のデータをすべて削除します。" + "\r\n" + "よろしいですか？", C_MSGBOX_TITLE,
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
                {
                    return;
                }
                // A failed delete returns its message in strErrMsg, and finally shows it.
                if (MDL_Menu_001.FncDeleteKaisya(strKaiCd, ref strErrMsg) == 0)
                {
                    MessageBox.Show("会社（コード：" + strKaiCd + "）を削除しました。", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                strErrMsg = FncErrMsg(ex);
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>端末設定：この端末のコードと名前を設定ファイルに書く（次の起動から使われる）</summary>
        private void menuItemTanmatu_Click(object sender, EventArgs e)
        {
            string strErrMsg = "";
            if (MDL_Menu_001.FncSetTanmatu(ref strErrMsg) == 0)
            {
                MessageBox.Show("端末設定を保存しました。" + "\r\n" + "次回の起動から有効になります。", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else if (strErrMsg != "")
            {
                MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>自動更新：起動時と同じ確認を今行い、結果を知らせる</summary>
        private void menuItemAutoUpdate_Click(object sender, EventArgs e)
        {
            MDL_Main.FncAutoUpdate_byFTP(this, true);
        }

        private void ToolStripMenuItem_LornefenSupport_Click(object sender, EventArgs e)
        {
            MDL_Menu_001.FncOpenSite("SupportUrl", "サポート");
        }

        private void ToolStripMenuItem_FAQ_Click(object sender, EventArgs e)
        {
            MDL_Menu_001.FncOpenSite("FaqUrl", "よくある質問");
        }

        private void menuItemLicense_Click(object sender, EventArgs e)
        {
            MDL_Main.FncLicenseInfo(this);
        }

        /// <summary>
        /// Appends the class and method name of the caller below the exception text after a blank
        /// line. Stack frame 1 is the method whose catch called this, for example the message, a
        /// blank line, MiteRio.frmSysMenu, then SetSyoriToolStrip.
        /// </summary>
        private static string FncErrMsg(Exception PI_Ex)
        {
            StackFrame st = new StackTrace().GetFrame(1);
            return PI_Ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
        }
    }
}

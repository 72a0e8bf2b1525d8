using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using Microsoft.VisualBasic;  
using Microsoft.VisualBasic.CompilerServices;  

namespace MiteRio
{
    public partial class frmSysMenu : Form
    {
        public frmSysMenu()
        {
            FormClosing += frmSysMenu_FormClosing;
            Load += frmSysMenu_Load;

            m_mihaPgID = new System.Collections.Generic.List<string>() { "LS33", "LS34", "F51" };
            m_fbHikiNyuOpPgID = new System.Collections.Generic.List<string>() { "D73", "C21", "F52" };

            //この呼び出しはウィンドウ フォーム デザイナで必要です。
            InitializeComponent();

            // InitializeComponent() 呼び出しの後で初期化を追加します。
            C_npnlDocWidth = this.pnlDoc.Width;
            C_npnlInfoWidth = this.pnlInfoMain.Width;
        }

        private void frmSysMenu_Load(object sender, EventArgs e)
        {
            string strErrMsg = "";
            try
            {
                if (FK01.FK01_GetUnyoInfoComm(ref strErrMsg) < 0)
                {
                    return;
                }
                //会計情報なしライセンスの場合は、振替伝票入力を表示しない
                if (FK01.gunyKAIKEI_SOFT == FKDef.genmKaikeiSoft.Nasi)
                {
                    btnMenuKai.Visible = false;
                }


                if (SetSyoriBtn(ref strErrMsg) < 0)
                {
                    return;
                }
                if (SetSyoriToolStrip(this.帳票ToolStripMenuItem) < 0)
                {
                    return;
                }
                if (SetSyoriToolStrip_other(this.その他SToolStripMenuItem) < 0)
                {
                    return;
                }
                if (SetSyoriToolStrip_other(this.マニュアルToolStripMenuItem) < 0)
                {
                    return;
                }

                this.Height -= this.tabMenu.Size.Height - this.tabMenu.TabPages[0].Size.Height;
                this.pnlDoc.Width = 0;
                this.pnlDoc.Visible = false;
                this.pnlInfo.Width = 0;
                this.pnlInfo.Visible = false;
                this.Width = this.Panel1.Width + 15;
                this.Text = "メインメニュー    " + FK01.gstrFormCaption;

                this.pnlInfoMain.Controls.Clear();
                this.btnMenuUri.BackColor = Color.FromArgb(40, 74, 102);

                Label Label1 = this.Label1;
                MDL_Menu_001.SetTitleColor_FromIni(ref Label1);
                this.Label1 = Label1;


                // タイトルバーにログイン端末表示------------
                var _with6 = FK01.gcnnMain;
                if (_with6.m_DBServerFl == Com01Def.genmDBServerFl.Cloud)
                {
                    stlblTanmatu.Text = "ﾛｰｶﾙﾏｼｰﾝ名 : " + FK01.gstrTanmatuName + "  /Connection : SQL Azure";
                }
                else if (_with6.m_DBServerFl == Com01Def.genmDBServerFl.Self)
                {
                    stlblTanmatu.Text = "ﾛｰｶﾙﾏｼｰﾝ名 : " + FK01.gstrTanmatuName + "  /Connection : SQL Azure(Self)";
                }
                else
                {
                    stlblTanmatu.Text = "ﾛｰｶﾙﾏｼｰﾝ名 : " + FK01.gstrTanmatuName + "  /Connection : LAN";
                }

                // クラウドログイン名
                stlblTanmatu.Text += "  /ﾛｸﾞｲﾝ ： " + FK01.gstrInpMan + " " + MDL_Main.m_InpManNm;

                // 操作画面
                stlblTanmatu.Text += "  / " + MDL_Main.m_VerChkFileNm.Replace(".txt", "");

                // DatabaseNm = FKHB_Demo/FKHB_Demo_Test
                if (_with6.m_DBServerFl == Com01Def.genmDBServerFl.Cloud & (_with6.DatabaseNm.IndexOf("Demo") == 0 || _with6.DatabaseNm.IndexOf("demo") == 0))
                {
                    lblCloudMsg.Visible = true;
                }
                else
                {
                    lblCloudMsg.Visible = false;
                }

                if (_with6.m_DBServerFl == Com01Def.genmDBServerFl.Self)
                {
                    this.lblSelfUserID.Text = "ユーザID: " + MDL_Main.m_selfUserId;
                    this.lblSelfUserID.Visible = true;
                }
                else
                {
                    this.lblSelfUserID.Visible = false;
                }

                if (FK01.FK01_GetKengen("M02", FK01.gstrInpMan, ref MDL_Main.m_nKyokaKbn_InsKaisya, ref strErrMsg) != 0)
                {
                    return;
                }
                if (!FK01.FK01_Kengen_CanUse(MDL_Main.m_nKyokaKbn_InsKaisya))
                {
                    this.menuItemInsKaisya.Enabled = false;
                    this.menuItemDelKaisya.Enabled = false;
                }


                Com05.Com05_PathBuild(FK01.gstrExeDirNm, "FkHb_C01.exe", ref MDL_Main.m_exePath__InsKaisya);

                Point xRyoKaInf = new Point(4, 8);

                MDL_Main.FncAutoUpdate_byFTP(this); // 自動更新処理

                TsutiKousin(ref xRyoKaInf);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                StackFrame st = new StackTrace().GetFrame(0);
                strErrMsg = exc.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (Operators.CompareString(strErrMsg, "", false) != 0)
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        private int SetSyoriBtn(ref string PO_ErrMsg)
        {
            TabPage objTabPage = null;
            int functionReturnValue = -255;
            try
            {
                int lngI, lngW1;
                Control objConteiner;


                PO_ErrMsg = "";
                if (MDL_Main.ReadC12_PROGRAM(ref PO_ErrMsg) < 0)
                {
                    return functionReturnValue;
                }

                for (lngI = 0; lngI <= tabMenu.TabPages.Count - 1; lngI++)
                {
                    objTabPage = this.tabMenu.TabPages[lngI];
                    objConteiner = objTabPage;
                    SetSyoriBtn_Saiki(ref objConteiner, ref PO_ErrMsg);
                }
                for (lngI = 0; lngI <= TabTyouhyou.TabPages.Count - 1; lngI++)
                {
                    objTabPage = this.TabTyouhyou.TabPages[lngI];
                    objConteiner = objTabPage;
                    SetSyoriBtn_Saiki(ref objConteiner, ref PO_ErrMsg);
                }

                for (lngI = 0; lngI <= 帳票ToolStripMenuItem.DropDownItems.Count - 1; lngI++)
                {
                    var objTS = ((ToolStripMenuItem)帳票ToolStripMenuItem.DropDownItems[lngI]);
                    Panel panel = new Panel();
                    for (lngW1 = 0; lngW1 <= objTS.DropDownItems.Count - 1; lngW1++)
                    {
                        panel.Controls.Clear();
                        ToolStripItem toolStripItem = objTS.DropDownItems[lngW1];
                        Control objTmp = new Control();
                        objTmp.Tag = toolStripItem.Tag;
                        objTmp.Text = toolStripItem.Text;
                        panel.Controls.Add(objTmp);
                        objConteiner = panel;
                        SetSyoriBtn_Saiki(ref objConteiner, ref PO_ErrMsg);
                        toolStripItem.Tag = objTmp.Tag;
                        toolStripItem.Enabled = objTmp.Enabled;
                    }
                }

                functionReturnValue = 0;
            }
            catch (Exception e)
            {
                ProjectData.SetProjectError(e);
                Exception ex = e;
                StackFrame st = new StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            return functionReturnValue;
        }

        private int SetSyoriBtn_Saiki(ref Control PI_conteiner, ref string PO_ErrMsg)
        {
            Control PI_obj;
            string strPG;
            DataRow objDataRow;
            int functionReturnValue = -255;
            try
            {
                PO_ErrMsg = "";
                for (int lngI = 0; lngI <= PI_conteiner.Controls.Count - 1; lngI++)
                {
                    if (PI_conteiner.Controls[lngI] is Panel || PI_conteiner.Controls[lngI] is GroupBox)
                    {
                        Control temp_objConteiner2 = PI_conteiner.Controls[lngI];
                        SetSyoriBtn_Saiki(ref temp_objConteiner2, ref PO_ErrMsg);
                    }
                    else
                    {
                        PI_obj = PI_conteiner.Controls[lngI];
                        strPG = Conversions.ToString(PI_obj.Tag);

                        //F21/F23/F24 ⇒ 会計ソフトに合わせて切替、該当なしの場合は非表示に
                        //F21:弥生
                        //F23:奉行i
                        //F24:大尽
                        if (Operators.CompareString(strPG, C_PGID_YAYOI_SETTEI, false) == 0 | Operators.CompareString(strPG, C_PGID_DAIJIN_SETTEI, false) == 0 | Operators.CompareString(strPG, C_PGID_BUGYO_I_SETTEI, false) == 0)
                        {
                            if (FK01.gunyKAIKEI_SOFT == FKDef.genmKaikeiSoft.Yayoi)
                            {
                                strPG = C_PGID_YAYOI_SETTEI;
                                PI_obj.Tag = strPG;
                            }
                            else if (FK01.gunyKAIKEI_SOFT == FKDef.genmKaikeiSoft.Bugyo_i)
                            {
                                strPG = C_PGID_BUGYO_I_SETTEI;
                                PI_obj.Tag = strPG;
                            }
                            else if (FK01.gunyKAIKEI_SOFT == FKDef.genmKaikeiSoft.Daijin)
                            {
                                strPG = C_PGID_DAIJIN_SETTEI;
                                PI_obj.Tag = strPG;
                            }
                            else
                            {
                                strPG = "99999999";
                            }
                        }

                        //C81/C83/C84 ⇒ 会計ソフトに合わせて切替、該当なしの場合は非表示に
                        //C81:弥生
                        //C83:奉行i
                        //C84:大尽
                        if (Operators.CompareString(strPG, C_PGID_YAYOI_SAKUSEI, false) == 0 | Operators.CompareString(strPG, C_PGID_BUGYO_I_SAKUSEI, false) == 0 | Operators.CompareString(strPG, C_PGID_DAIJIN_SAKUSEI, false) == 0)
                        {
                            if (FK01.gunyKAIKEI_SOFT == FKDef.genmKaikeiSoft.Yayoi)
                            {
                                strPG = C_PGID_YAYOI_SAKUSEI;
                                PI_obj.Tag = strPG;
                            }
                            else if (FK01.gunyKAIKEI_SOFT == FKDef.genmKaikeiSoft.Bugyo_i)
                            {
                                strPG = C_PGID_BUGYO_I_SAKUSEI;
                                PI_obj.Tag = strPG;
                            }
                            else if (FK01.gunyKAIKEI_SOFT == FKDef.genmKaikeiSoft.Daijin)
                            {
                                strPG = C_PGID_DAIJIN_SAKUSEI;
                                PI_obj.Tag = strPG;
                            }
                            else
                            {
                                strPG = "99999999";
                            }
                        }

                        // 未払金フラグ
                        if (FK01.gunyMIHARAI_OPTION != FKDef.genmMiharaiOption.Ari && m_mihaPgID.Contains(strPG))
                        {
                            strPG = "99999999";
                        }

                        // 手形引落入金フラグ
                        if (FK01.gunyFB_HIKI_NYUKIN_OPTION == FKDef.genmUnyFbHikiNyuOption.TegataSousa_Off && m_fbHikiNyuOpPgID.Contains(strPG))
                        {
                            strPG = "99999999";
                        }

                        // F15 ⇒ クラウド・自社クラウドの場合は非表示に
                        if (Operators.CompareString(strPG, C_PGID_DB_BACKUP, false) == 0)
                        {
                            if (FK01.gcnnMain.m_DBServerFl == Com01Def.genmDBServerFl.Cloud || FK01.gcnnMain.m_DBServerFl == Com01Def.genmDBServerFl.Self)
                            {
                                strPG = "99999999";
                            }
                        }

                        objDataRow = MDL_Menu_001.m_dsPg.Tables[0].Rows.Find(strPG);

                        if (objDataRow != null)
                        {
                            PI_obj.Visible = true;
                            if (Operators.CompareString(FK01.gstrInpMan, "9999", false) == 0) //入力者が9999なら
                            {
                                PI_obj.Enabled = true;
                            }
                            else if (Conversions.ToInteger(objDataRow["KYOKA_KBN_Login"]) == -1)
                            {
                                PI_obj.Enabled = FK01.FK01_Kengen_CanUse(Conversions.ToInteger(objDataRow["KYOKA_KBN"]));
                            }
                            else
                            {
                                PI_obj.Enabled = FK01.FK01_Kengen_CanUse(Conversions.ToInteger(objDataRow["KYOKA_KBN_Login"]));
                            }
                        }
                        else
                        {
                            PI_obj.Visible = false;
                        }
                    }
                }
                this.btnUriDoc.Visible = true;
                this.btnSirDoc.Visible = true;
                this.btnZaiDoc.Visible = true;

                functionReturnValue = 0;
            }
            catch (Exception e)
            {
                ProjectData.SetProjectError(e);
                Exception ex = e;

                StackFrame st = new StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            return functionReturnValue;
        }

        private void btnSyori_Click(object sender, EventArgs e)
        {
            string strExePath;
            string strOptCmd;
            string strPGID;
            string strPGNM;
            string strErrMsg = "";
            bool blnOpen = false;
            string strFncAccessCode;
            string strDispPGName;
            bool bolW = false;
            DataRow objDataRow;
            string strExeName;
            IntPtr objActProcessPtr = IntPtr.Zero;

            try
            {
                strErrMsg = "";
                blnOpen = false;
                strFncAccessCode = "";
                strDispPGName = "";
                mstrPgid = "";
                this.Enabled = false;
                this.Cursor = Cursors.WaitCursor;
                this.Ani_ProgressRev1.StartDsp();
                if (Operators.CompareString(sender.GetType().Name, "ToolStripMenuItem", false) == 0)
                {
                    strPGID = Conversions.ToString(((ToolStripMenuItem)sender).Tag);
                }
                else
                {
                    strPGID = Conversions.ToString(((Control)sender).Tag);
                }
                objDataRow = MDL_Menu_001.m_dsPg.Tables[0].Rows.Find(strPGID);
                if (objDataRow == null)
                {
                    strErrMsg = "クリックしたボタンのプログラム情報が見つかりません";
                    return;
                }
                strPGNM = Strings.Trim(Conversions.ToString(objDataRow["PG_NM"]));
                strExeName = "FkHb_" + Conversions.ToString(objDataRow["PG_ID"]) + ".exe";

                // --------------------
                // 「初期画面表示中」なら元に戻します(起動できません)
                // --------------------
                if (FK01.FK01_FncCheckHyojiPG(strPGID, ref objActProcessPtr, ref strErrMsg) == 15)// 起動対象のアプリを指定
                {
                    if (FK01.FK01_FncToTopGamen(ref objActProcessPtr, ref strErrMsg) < 0)
                    {
                        strErrMsg = "";
                        return;
                    }

                    this.Enabled = true;
                    this.Cursor = Cursors.Default;
                    this.Ani_ProgressRev1.EndDsp();
                    strErrMsg = "";
                    return;
                }

                // --------------------
                // 「起動中」なら元に戻します(起動できません)
                // --------------------
                strExePath = "";
                Com05.Com05_PathBuild(FK01.gstrExeDirNm, strExeName, ref strExePath);
                try
                {
                    Process[] processes = Process.GetProcesses();
                    for (int i = 0; i < processes.Length; i++)
                    {
                        Process p = processes[i];
                        string sTmp;
                        try
                        {
                            sTmp = p.MainModule.FileName;
                        }
                        catch (Win32Exception e1)
                        {
                            ProjectData.SetProjectError(e1);
                            Win32Exception ex1 = e1;
                            sTmp = "";
                            ProjectData.ClearProjectError();
                        }
                        if (Operators.CompareString(sTmp, strExePath, false) == 0)
                        {
                            FK01.FK01_WriteJikkoLog("プロセスからアクティブにしました " + strExePath);

                            Interaction.AppActivate(p.Id);
                            this.Enabled = true;
                            this.Cursor = Cursors.Default;
                            this.Ani_ProgressRev1.EndDsp();
                            strErrMsg = "";
                            return;
                        }
                    }
                }
                catch (Exception e2)
                {
                    ProjectData.SetProjectError(e2);
                    Exception ex2 = e2;
                    ProjectData.ClearProjectError();
                }

                // --------------------
                // 起動
                // --------------------
                strOptCmd = FK01.gstrKaiCd + " " + FK01.gstrInpMan + " " + FK01.gstrTanmatu + " " + FK01.gstrTanmatuName;
                if (Operators.CompareString(FK01.gstrTanmatu, "AS01", false) != 0)
                {
                    int carnaClose = FK01.FK01_FncEntry_PGID(strPGID, ref strFncAccessCode, ref strDispPGName, ref strErrMsg, ref bolW);
                    if (carnaClose == 0) //既に起動中で無い場合
                    {
                        mstrPgid = strPGID;
                    }
                    else
                    {
                        if (carnaClose > 0) //起動中例外
                        {
                            //既に起動中で戻り値がTrueの場合(同じ端末からの起動)
                            if (bolW)
                            {
                                strErrMsg = "『" + strDispPGName + "』 が表示中のため、" + "\r\n" + "『" + strPGNM + "』 を起動することはできません。";
                            }
                            //既に起動中で戻り値がFalseの場合(他の端末からの起動)
                            else
                            {
                                strErrMsg = "他の端末で 『" + strDispPGName + "』 が起動されているため、" + "\r\n" + "この端末で 『" + strPGNM + "』 を起動することはできません。";
                            }
                        }

                        return;
                    }
                }

                var proc = Process.Start(strExePath, strOptCmd);
                if (proc == null)
                {
                    strErrMsg = "プログラムの起動に失敗しました。" + "\r\n" + strErrMsg;
                    return;
                }

                blnOpen = true;

                var _with4 = this.bgWorker;
                _with4.RunWorkerAsync();
            }
            catch (Exception e3)
            {
                ProjectData.SetProjectError(e3);
                Exception ex = e3;

                StackFrame st = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (Operators.CompareString(strErrMsg, "", false) != 0)
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }

                if (!blnOpen & Operators.CompareString(Strings.Trim(mstrPgid), "", false) != 0)
                {
                    FK01.FK01_FncClear_PGID(mstrPgid, ref strErrMsg);
                }

                if (!blnOpen)
                {
                    this.Enabled = true;
                    this.Cursor = Cursors.Default;
                    this.Ani_ProgressRev1.EndDsp();
                }
            }
        }

        private void btnEnd_Click(object sender, EventArgs e)
        {
            string strErrMsg = "";
            try
            {
                Close();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                this.Enabled = true;
                this.Cursor = Cursors.Default;
                StackFrame st = new StackTrace().GetFrame(0);
                strErrMsg = exc.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (Operators.CompareString(strErrMsg, "", false) != 0)
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        private void frmSysMenu_FormClosing(object sender, FormClosingEventArgs e)
        {
            string strErrMsg = "";
            int lngRet;
            IntPtr actProcessPtr = IntPtr.Zero;
            try
            {
                this.Enabled = false;
                this.Cursor = Cursors.WaitCursor;

                lngRet = FK01.FK01_FncCheckHyojiPG("", ref actProcessPtr, ref strErrMsg);
                if (lngRet < 0)
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                }

                // 入力画面が起動中ならメッセージ
                if (lngRet == 15)
                {
                    MessageBox.Show("表示中の画面があります。" + "\r\n" + "メインメニュー終了の前に終了してください。", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);

                    // --------------------
                    // 「初期画面表示中」なら元に戻します(起動できません)
                    // --------------------
                    if (FK01.FK01_FncToTopGamen(ref actProcessPtr, ref strErrMsg) < 0)
                    {
                        return;
                    }
                    lngRet = 7; //C_FncCheckHyojiPG_TopGamen
                }

                // 入力画面が起動中なら終了させません。
                if (lngRet == 7)
                {
                    this.Enabled = true;
                    this.Cursor = Cursors.Default;
                    e.Cancel = true;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                this.Enabled = true;
                this.Cursor = Cursors.Default;
                StackFrame st = new StackTrace().GetFrame(0);
                strErrMsg = exc.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (Operators.CompareString(strErrMsg, "", false) != 0)
                {
                    MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        private void btnUriDoc_Click(object sender, EventArgs e)
        {
            //ダブルバッファをオンにする
            this.SetStyle(ControlStyles.DoubleBuffer, true);
            //UserPaintをtrueにする
            this.SetStyle(ControlStyles.UserPaint, true);
            //すべての描画が終了してから、OnPaintを呼び出す
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            if (this.pnlDoc.Width == 0)
            {
                this.btnUriDoc.Text = "管理帳票　《";
                this.btnSirDoc.Text = "管理帳票　《";
                this.btnZaiDoc.Text = "管理帳票　《";
                this.pnlDoc.Width = C_npnlDocWidth;
                this.Width += C_npnlDocWidth;
                this.pnlDoc.Visible = true;
            }
            else
            {
                this.btnUriDoc.Text = "管理帳票　》";
                this.btnSirDoc.Text = "管理帳票　》";
                this.btnZaiDoc.Text = "管理帳票　》";
                this.pnlDoc.Width = 0;
                this.Width -= C_npnlDocWidth;
                this.pnlDoc.Visible = false;
            }
        }

        private void LabelMouseMove(object sender, EventArgs e)
        {
            ((LinkLabel)sender).LinkColor = Color.FromArgb(209, 22, 112);
        }

        private void LabelMouseLeave(object sender, EventArgs e)
        {
            ((LinkLabel)sender).LinkColor = Color.MidnightBlue;
        }

        private int SearchByte(string s)
        {
            //'指定した文字列のバイト数(Shift_JIS)を調べる
            Encoding enc = Encoding.GetEncoding("Shift_JIS");
            int iCnt = 0;

            //'バイト数を調べる
            iCnt = enc.GetByteCount(s);

            return iCnt;
        }

        //-----------------------
        // 更新情報
        //-----------------------
        public string TsutiKousin(ref Point PO_xy)
        {
            string msRtn = "";
            int lngRc = -255;

            try
            {
                int lngI;
                string[] myFile;
                string[] strItems;
                bool blnYukou = false;

                // お知らせファイル読込
                try
                {
                    myFile = File.ReadAllLines(FK01.gstrDirNm + @"\Info.txt", Encoding.GetEncoding(932));
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                    return Conversions.ToString(lngRc);
                }

                strItems = null;
                for (lngI = 0; lngI <= myFile.Length - 1; lngI++)
                {
                    strItems = myFile[lngI].Split('\t');

                    if (DateTime.Compare(Com06.Com06_ToDate(strItems[2], Com06.DATESTR_TYPE.SLASH_YMD), DateAndTime.Now) > 0)//日付が現在より未来なら表示
                    {
                        InfoLinkLabel = new LinkLabel();
                        InfoLinkLabel.Name = "LinkLabel" + Conversions.ToString(lngI);
                        InfoLinkLabel.Text = "■" + strItems[1] + "\r\n" + strItems[3] + "\r\n" + strItems[4];
                        InfoLinkLabel.AutoSize = false;
                        InfoLinkLabel.Tag = strItems[5];
                        InfoLinkLabel.LinkBehavior = LinkBehavior.HoverUnderline;

                        if (Operators.CompareString(strItems[4], "", false) == 0)
                        {
                            InfoLinkLabel.LinkArea = new LinkArea(0, 0);
                            InfoLinkLabel.ForeColor = System.Drawing.Color.Black;
                            InfoLinkLabel.LinkBehavior = LinkBehavior.NeverUnderline;
                        }
                        else
                        {
                            InfoLinkLabel.LinkBehavior = LinkBehavior.HoverUnderline;
                        }

                        var t = (int)(Math.Round(Math.Ceiling(SearchByte(strItems[4]) / 30.0) + 2) * 12);
                        InfoLinkLabel.Size = new Size(185, t);
                        InfoLinkLabel.Location = PO_xy;
                        this.pnlInfoMain.Controls.Add(InfoLinkLabel);
                        blnYukou = true;

                        // 追加コントロールの位置を次コントロール位置に設定する
                        Size szItemLabel = InfoLinkLabel.Size;
                        PO_xy = InfoLinkLabel.Location;
                        int locationY = PO_xy.Y + szItemLabel.Height + 10;
                        PO_xy = new Point(4, locationY);
                        InfoLinkLabel.Click += new EventHandler(InfoLinkLabel_Click);
                    }
                }

                if (blnYukou)
                {
                    this.pnlInfo.Width = C_npnlInfoWidth;
                    this.Width += C_npnlInfoWidth;
                    this.pnlInfo.Visible = true;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                StackFrame st = new StackTrace().GetFrame(0);
                msRtn = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (Operators.CompareString(msRtn, "", false) != 0)
                {
                    MessageBox.Show(msRtn, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            return Conversions.ToString(lngRc);
        }


        private void InfoLinkLabel_Click(object sender, EventArgs e)
        {
            var msRtn = "";

            LinkLabel linkLabel;
            try
            {
                linkLabel = (LinkLabel)sender;
                var strURL = Conversions.ToString(linkLabel.Tag);
                if (Operators.CompareString(strURL, "", false) != 0)
                {
                    linkLabel.LinkVisited = true;

                    Process.Start(strURL);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exc = ex;
                StackFrame st = new StackTrace().GetFrame(0);
                msRtn = exc.Message + "\r\n管理者に連絡してください" + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (Operators.CompareString(msRtn, "", false) != 0)
                {
                    MessageBox.Show(msRtn, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }
    }
}

/*
 * Main menu helpers read title colours and support-site addresses from the [Menu] section of the
 * settings ini, choose a company from a list, delete every row of one company, and write this
 * terminal's code and name to the [Start] section. The list and terminal dialogs are built at run
 * time by NewDialog. Their callers read the controls they passed in after the dialog closes and
 * return 100 when it was cancelled. m_dsPg holds the program master that MDL_Main.ReadC12_PROGRAM
 * loads.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>メインメニューのプログラムマスタ、タイトルの色、処理会社・端末の設定、サポートのサイト</summary>
    public static class MDL_Menu_001
    {
        /// <summary>プログラムマスタ（MDL_Main.ReadC12_PROGRAM が読む）。Tables[0]：PG_ID（主キー）、PG_NM、KYOKA_KBN、KYOKA_KBN_Login</summary>
        public static DataSet m_dsPg = new DataSet();

        /// <summary>メニューの設定の節（FkHb.ini）</summary>
        private const string C_INI_SECTION = "Menu";

        /// <summary>タイトルの色：FkHb.ini [Menu] の TitleBackColor・TitleForeColor（R,G,B）。ないものはそのまま</summary>
        public static void SetTitleColor_FromIni(ref Label PO_Label)
        {
            Color color;
            // The back and fore colours are read separately, so a bad or missing entry leaves only
            // that colour unchanged.
            if (IniColor("TitleBackColor", out color))
            {
                PO_Label.BackColor = color;
            }
            if (IniColor("TitleForeColor", out color))
            {
                PO_Label.ForeColor = color;
            }
        }

        private static bool IniColor(string PI_Key, out Color PO_Color)
        {
            // Color.Empty is assigned first because an out parameter must be set on every path.
            PO_Color = Color.Empty;
            string strVal = "";
            Com05.Com05_IniGet(FK01.SettingsIniPath, C_INI_SECTION, PI_Key, ref strVal);
            // Example: '0,64,128' gives R 0, G 64, B 128. '0,64' or an empty value has the wrong
            // number of parts and returns false, and int.TryParse accepts spaces around each
            // number.
            string[] rgb = strVal.Split(',');
            int r, g, b;
            if (rgb.Length != 3 || !int.TryParse(rgb[0], out r) || !int.TryParse(rgb[1], out g) || !int.TryParse(rgb[2], out b))
            {
                return false;
            }
            // Each part must be in 0–255, the range Color.FromArgb accepts.
            PO_Color = Color.FromArgb(r, g, b);
            return true;
        }

        /// <summary>
        /// 会社を一覧から選ぶ：PI_Others のときは処理中の会社のほかの会社、そうでなければログインした担当者のいる会社。
        /// 0 と PO_KaiCd、100（選ばずに閉じた）、15（選べる会社がない）、-255 と PO_ErrMsg
        /// </summary>
        public static int FncSelectKaisya(string PI_Title, bool PI_Others, ref string PO_KaiCd, ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            DataSet ds = new DataSet();
            // Both parameters are always passed, though each WHERE form uses only one of them.
            Com01Def.Com01Err ret = FK01.gcnnMain.ExecuteAdapter("SELECT K.KAISYA_CD, K.KAISYA_RYK FROM C01_KAISYA K WHERE " +
                (PI_Others ? "K.KAISYA_CD <> @KAISYA_CD" : "EXISTS (SELECT * FROM M29_TANTO T WHERE T.KAISYA_CD = K.KAISYA_CD AND T.TAN_CD = @TAN_CD)") +
                " ORDER BY K.KAISYA_CD", ref ds, "", new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd), new SqlParameter("@TAN_CD", FK01.gstrInpMan));
            if (ret < 0)
            {
                PO_ErrMsg = "会社の一覧が読み込めませんでした。" + "\r\n" + FK01.gcnnMain.ErrMsg;
                return -255;
            }
            // Com01Err.Inv, reported here as no company to choose, returns 15 without opening the
            // dialog.
            if (ret == Com01Def.Com01Err.Inv)
            {
                PO_ErrMsg = "選べる会社がありません。";
                return 15;
            }
            ListBox lst = new ListBox { Name = "lstKaisya", Dock = DockStyle.Fill, IntegralHeight = false };
            foreach (DataRow row in ds.Tables[0].Rows)
            {
                string strCd = Convert.ToString(row["KAISYA_CD"]).Trim();
                lst.Items.Add(strCd + "  " + Convert.ToString(row["KAISYA_RYK"]).Trim());
                // The incoming PO_KaiCd preselects its company. When that company is not in the
                // list, the first one is selected instead.
                if (strCd == PO_KaiCd)
                {
                    lst.SelectedIndex = lst.Items.Count - 1;
                }
            }
            if (lst.SelectedIndex < 0)
            {
                lst.SelectedIndex = 0;
            }
            using (Form frm = NewDialog(PI_Title, 200, lst))
            {
                // A double-click sets DialogResult, which closes the modal dialog the same way as
                // OK.
                lst.DoubleClick += (s, e) => frm.DialogResult = DialogResult.OK;
                if (frm.ShowDialog() != DialogResult.OK)
                {
                    return 100;
                }
            }
            // Items were added in row order, so the selected index is also the row index. On
            // cancel, PO_KaiCd keeps its incoming value.
            PO_KaiCd = Convert.ToString(ds.Tables[0].Rows[lst.SelectedIndex]["KAISYA_CD"]).Trim();
            return 0;
        }

        /// <summary>会社のデータを消す：KAISYA_CD のあるすべての表から、その会社の行を一つのトランザクションで消す。0、または -255 と PO_ErrMsg</summary>
        public static int FncDeleteKaisya(string PI_KaiCd, ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            Com01 cnn = FK01.gcnnMain;
            DataSet ds = new DataSet();
            // Every user table (xtype 'U') with a KAISYA_CD column is listed from the system
            // catalogue. The transaction starts only after the list is read, so if either step
            // fails nothing has been deleted.
            if (cnn.ExecuteAdapter("SELECT O.name FROM sysobjects O INNER JOIN syscolumns C ON C.id = O.id WHERE O.xtype = 'U' AND C.name = 'KAISYA_CD' ORDER BY O.name", ref ds, "") < 0
                || cnn.BeginTrans() < 0)
            {
                PO_ErrMsg = "会社の削除に失敗しました。" + "\r\n" + cnn.ErrMsg;
                return -255;
            }
            int cnt = 0;
            foreach (DataRow row in ds.Tables[0].Rows)
            {
                // The first failing DELETE rolls back all earlier ones, so the company is removed
                // from every listed table or from none.
                if (cnn.RunSql("DELETE FROM " + Convert.ToString(row[0]).Trim() + " WHERE KAISYA_CD = @KAISYA_CD", ref cnt, new SqlParameter("@KAISYA_CD", PI_KaiCd)) < 0)
                {
                    PO_ErrMsg = "会社の削除に失敗しました。" + "\r\n" + cnn.ErrMsg;
                    cnn.RollBack();
                    return -255;
                }
            }
            cnn.Commit();
            return 0;
        }

        /// <summary>端末設定：この端末のコードと名前を FkHb.ini [Start] に書く。0、100（選ばずに閉じた）、-255 と PO_ErrMsg</summary>
        public static int FncSetTanmatu(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            TableLayoutPanel tbl = new TableLayoutPanel { ColumnCount = 2, Dock = DockStyle.Fill };
            TextBox txtTanmatu = new TextBox { Name = "txtTanmatu", Text = FK01.gstrTanmatu, MaxLength = 20, Width = 160 };
            TextBox txtTanmatuName = new TextBox { Name = "txtTanmatuName", Text = FK01.gstrTanmatuName, Width = 160 };
            tbl.Controls.Add(new Label { Text = "端末コード", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 0);
            tbl.Controls.Add(txtTanmatu, 1, 0);
            tbl.Controls.Add(new Label { Text = "端末名", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 1);
            tbl.Controls.Add(txtTanmatuName, 1, 1);
            using (Form frm = NewDialog("端末設定", 80, tbl))
            {
                // Cancel returns 100 before any check, leaving the ini unchanged.
                if (frm.ShowDialog() != DialogResult.OK)
                {
                    return 100;
                }
            }
            // Any space, even a leading or trailing one, is refused because MDL_Main.Main passes
            // these values as space-separated command-line arguments when it restarts the menu.
            if (txtTanmatu.Text.Trim() == "" || txtTanmatu.Text.Contains(" ") || txtTanmatuName.Text.Contains(" "))
            {
                PO_ErrMsg = "端末コードを入力してください（端末コード・端末名に空白は使えません）。";
                return -255;
            }
            if (Com05.Com05_IniSet(FK01.SettingsIniPath, "Start", "Tanmatu", txtTanmatu.Text.Trim()) < 0
                || Com05.Com05_IniSet(FK01.SettingsIniPath, "Start", "TanmatuName", txtTanmatuName.Text.Trim()) < 0)
            {
                PO_ErrMsg = "設定ファイルに書き込めませんでした。" + "\r\n" + FK01.SettingsIniPath;
                return -255;
            }
            return 0;
        }

        /// <summary>サポート・よくある質問のサイトを開く：アドレスは FkHb.ini [Menu] の PI_Key。設定がなければその旨を出す</summary>
        public static void FncOpenSite(string PI_Key, string PI_Title)
        {
            string strUrl = "";
            Com05.Com05_IniGet(FK01.SettingsIniPath, C_INI_SECTION, PI_Key, ref strUrl);
            try
            {
                // An empty address shows where to set it instead of starting anything.
                if (strUrl == "")
                {
                    MessageBox.Show(PI_Title + "のサイトのアドレスが設定されていません。" + "\r\n" + "（" + FK01.SettingsIniPath + " [" + C_INI_SECTION + "] " + PI_Key + "）",
                        PI_Title, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                // Process.Start hands the address to its default handler. Any exception is caught
                // below and shown with the address.
                Process.Start(strUrl);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + "\r\n" + strUrl + "\r\n管理者に連絡してください", PI_Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>OK・キャンセルのある小さなダイアログ（PI_Body の高さ PI_Height）</summary>
        private static Form NewDialog(string PI_Title, int PI_Height, Control PI_Body)
        {
            // The client height is PI_Height + 44: the body panel runs from y 4 to PI_Height + 4,
            // and the buttons from PI_Height + 10 to PI_Height + 36. Example: PI_Height 80 gives a
            // 300 × 124 client area with buttons at y 90.
            Form frm = new Form { Text = PI_Title, FormBorderStyle = FormBorderStyle.FixedDialog, MaximizeBox = false, MinimizeBox = false,
                ShowInTaskbar = false, StartPosition = FormStartPosition.CenterScreen, ClientSize = new Size(300, PI_Height + 44) };
            Button btnOk = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(128, PI_Height + 10), Size = new Size(80, 26) };
            Button btnCancel = new Button { Text = "キャンセル", DialogResult = DialogResult.Cancel, Location = new Point(212, PI_Height + 10), Size = new Size(80, 26) };
            Panel pnl = new Panel { Location = new Point(4, 4), Size = new Size(292, PI_Height) };
            pnl.Controls.Add(PI_Body);
            frm.Controls.AddRange(new Control[] { pnl, btnOk, btnCancel });
            // Enter clicks OK and Esc clicks Cancel, and each button's DialogResult closes the
            // modal form. The caller owns the returned form and disposes it.
            frm.AcceptButton = btnOk;
            frm.CancelButton = btnCancel;
            return frm;
        }
    }
}

/*
 * Builds the FRM_D36_001 screen shell. The constructor titles the form from FK01.gstrPgNm, blanks
 * the F5 to F11 captions and registers the active program once the form is shown.
 * InitializeComponent docks a description strip at the bottom of pnl1, and ShowSetumei fills it.
 * MDL_D36_Main starts the program as D36.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace MiteRio
{
    /// <summary>
    /// FRM_D36_001 の画面：題名と説明欄（フォーカスのある項目の説明）。消込の検索・更新の処理はここにない。
    /// </summary>
    public partial class FRM_D36_001
    {
        private Panel pnlSetumei;
        private Label lblSetumei;

        public FRM_D36_001()
        {
            InitializeComponent();
            lblFrmTitle.Text = FK01.gstrPgNm;
            Text = lblFrmTitle.Text;
            lblSetumei.Text = "";
            // F5～F11 の処理はないので、基本画面の見出しを消す
            foreach (Button btn in new Button[] { btnF5, btnF6, btnF7, btnF8, btnF9, btnF10, btnF11 })
            {
                btn.Text = "";
            }
            // Registration runs on Shown, after the window handle exists; a failure only shows the
            // message, and the form stays open.
            this.Shown += (s, e) => { string msg = ""; if (FK01.FK01_UpdateActivePG(FK01.gstrPgID, this.Handle, ref msg) < 0) MessageBox.Show(msg, Text); };
        }

        private void InitializeComponent()
        {
            pnlSetumei = new Panel();
            lblSetumei = new Label();
            pnlSetumei.SuspendLayout();
            SuspendLayout();
            // 
            // pnlSetumei：説明欄（下）
            // 
            pnlSetumei.Controls.Add(lblSetumei);
            pnlSetumei.Dock = DockStyle.Bottom;
            pnlSetumei.Name = "pnlSetumei";
            pnlSetumei.Size = new System.Drawing.Size(792, 28);
            lblSetumei.Dock = DockStyle.Fill;
            lblSetumei.Name = "lblSetumei";
            lblSetumei.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            pnl1.Controls.Add(pnlSetumei);
            // 
            // FRM_D36_001
            // 
            Name = "FRM_D36_001";
            pnlSetumei.ResumeLayout(false);
            ResumeLayout(false);
        }

        /// <summary>フォーカスを得た項目の説明を出し、日付の欄は月の部分を選ぶ</summary>
        private void NrmCtl_GotFocus(object sender, EventArgs e)
        {
            ShowSetumei(((Control)sender).Name);

            // The exact class name is required; a derived date control does not match.
            if (Information.TypeName(sender) == "Ctl_GcColorDate")
            {
                Ctl_GcColorDate dt = (Ctl_GcColorDate)sender;
                if (dt.Value != null)
                {
                    // An empty date gets no selection.
                    dt.SelectionStart = 4;
                    dt.SelectionLength = 2;
                }
            }
        }

        /// <summary>項目の説明。説明のない項目は空にする。</summary>
        private void ShowSetumei(string PI_CtrlName)
        {
            lblSetumei.Text = "";
            if (PI_CtrlName == btnF12.Name)
            {
                lblSetumei.Text = "【終了】この画面を終了します";
            }
        }
    }

    /// <summary>FkHb_D36 の起動</summary>
    public static class MDL_D36_Main
    {
        private const string C_PG_ID = "D36";

        [STAThread]
        public static void Main()
        {
            // The program ID also serves as the startup title.
            MDL_PgStart.PgStart(C_PG_ID, C_PG_ID, () => new FRM_D36_001());
        }
    }
}

/*
 * Edits the detail options of the sales analysis conditions held in MDL_LU41_Main.m_Joken. The
 * constructor loads the stored values into the controls and enables only the ones the chosen
 * report type uses. OK writes every control back, enabled or not, and closes with DialogResult.OK.
 * Cancel and Esc close without writing, and a load error shows a message and sets Abort.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 売上分析表　詳細設定。呼出元が帳票種別（m_Joken.Tyohyo）を入れて開き、その帳票の項目だけを入力できる。
    /// OK で m_Joken に条件を書き、呼出元が集計をやり直す。
    /// </summary>
    public class FRM_LU41_002 : Form
    {
        private System.ComponentModel.IContainer components = new System.ComponentModel.Container();
        internal Ctl_GcColorCombo cboJigyou;
        internal Ctl_GcColorNum txtTopKensu;
        internal Ctl_ColorCheck chkJogai_0;
        internal Ctl_ColorCheck chkJogai_All0;
        internal Button btnOk;
        internal Button btnCancel;
        internal GrapeCity.Win.Editors.GcShortcut GcShortcut1;

        public FRM_LU41_002()
        {
            InitializeComponent();

            string strErrMsg = "";
            try
            {
                Form frm = this;
                CtlDef.SetShortcuts(ref frm, ref GcShortcut1, null, true);
                // Four integer digits with no decimals and the 0–9999 range below keep the value a
                // whole number that fits TopKensu.
                txtTopKensu.SetInputFields(4, 0);
                txtTopKensu.orgMinValue = 0m;
                txtTopKensu.orgMaxValue = 9999m;

                // 伝票事業所（先頭は全事業所）
                if (FK04.FK04_SetCombo_Jigyou(true, ref strErrMsg, cboJigyou) < 0)
                {
                    // A negative result leaves strErrMsg set by FK04, so the finally block shows
                    // it and sets DialogResult to Abort.
                    return;
                }
                object cbo = cboJigyou;
                FK04.FK04_GetComboSelectIndex(ref cbo, MDL_LU41_Main.m_Joken.SubJokenJuni.DenJigyouCd, true, 0);
                txtTopKensu.Value = MDL_LU41_Main.m_Joken.SubJokenJuni.TopKensu;
                chkJogai_0.Checked = MDL_LU41_Main.m_Joken.SubJokenJuni.Jogai_0;
                chkJogai_All0.Checked = MDL_LU41_Main.m_Joken.SubJokenSuii.Jogai_All0;

                // 帳票の項目だけ入力できる
                bool juni = MDL_LU41_Main.m_Joken.Tyohyo == MDL_LU41_001.TyohyoSyu.Juni;
                // The ranking report uses the office, top count and zero exclusion, and the trend
                // report uses only the all-zero exclusion.
                cboJigyou.Enabled = juni;
                txtTopKensu.Enabled = juni;
                chkJogai_0.Enabled = juni;
                chkJogai_All0.Enabled = !juni;
            }
            catch (Exception ex)
            {
                strErrMsg = ex.Message;
            }
            finally
            {
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, MDL_LU41_Main.C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.DialogResult = DialogResult.Abort;
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            Color title = Color.FromArgb(153, 221, 187);
            Color button = Color.FromArgb(51, 153, 153);
            this.cboJigyou = new Ctl_GcColorCombo(this.components) { Name = "cboJigyou", Location = new Point(126, 48), Size = new Size(180, 19), TabIndex = 0, DropDownStyle = ComboBoxStyle.DropDownList };
            this.txtTopKensu = new Ctl_GcColorNum(this.components) { Name = "txtTopKensu", Location = new Point(126, 76), Size = new Size(60, 19), TabIndex = 1 };
            this.chkJogai_0 = new Ctl_ColorCheck { Name = "chkJogai_0", Text = "集計項目が0のデータを除く", Location = new Point(126, 104), Size = new Size(260, 17), TabIndex = 2 };
            this.chkJogai_All0 = new Ctl_ColorCheck { Name = "chkJogai_All0", Text = "全月度が0のデータを除く", Location = new Point(126, 164), Size = new Size(260, 17), TabIndex = 3 };
            this.btnOk = new Button { Name = "btnOk", Text = "OK(F5)", Location = new Point(204, 200), Size = new Size(100, 27), TabIndex = 4, BackColor = button, ForeColor = Color.White, UseVisualStyleBackColor = false };
            this.btnCancel = new Button { Name = "btnCancel", Text = "ｷｬﾝｾﾙ(Esc)", Location = new Point(310, 200), Size = new Size(100, 27), TabIndex = 5, BackColor = button, ForeColor = Color.White, UseVisualStyleBackColor = false };
            this.GcShortcut1 = new GrapeCity.Win.Editors.GcShortcut(this.components);
            this.SuspendLayout();
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(430, 242);
            this.Controls.AddRange(new Control[] {
                new Label { Name = "lblJuni", Text = "順位表", Location = new Point(20, 20), Size = new Size(390, 19), BackColor = title, TextAlign = ContentAlignment.MiddleLeft },
                new Label { Name = "lblJigyou", Text = "伝票事業所", Location = new Point(30, 48), Size = new Size(90, 19), TextAlign = ContentAlignment.MiddleLeft },
                this.cboJigyou,
                new Label { Name = "lblTopKensu", Text = "上位件数", Location = new Point(30, 76), Size = new Size(90, 19), TextAlign = ContentAlignment.MiddleLeft },
                this.txtTopKensu,
                new Label { Name = "lblTopKensuHjo", Text = "件（0：全件、以降は「その他」）", Location = new Point(192, 76), Size = new Size(210, 19), TextAlign = ContentAlignment.MiddleLeft },
                this.chkJogai_0,
                new Label { Name = "lblSuii", Text = "推移表", Location = new Point(20, 136), Size = new Size(390, 19), BackColor = title, TextAlign = ContentAlignment.MiddleLeft },
                this.chkJogai_All0, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FRM_LU41_002";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "売上分析表　詳細設定";
            this.KeyDown += new KeyEventHandler(this.FRM_LU41_002_KeyDown);
            this.ResumeLayout(false);
        }

        private void FRM_LU41_002_KeyDown(object sender, KeyEventArgs e)
        {
            // KeyPreview is on, so the form sees Esc and F5 before the focused control, and
            // Handled keeps them from going further. Nothing happens while the form is disabled.
            if (!this.Enabled)
            {
                return;
            }
            if (e.KeyCode == Keys.Escape)
            {
                e.Handled = true;
                btnCancel_Click(null, null);
            }
            else if (e.KeyCode == Keys.F5)
            {
                e.Handled = true;
                btnOk_Click(null, null);
            }
        }

        // 条件を m_Joken に書いて閉じる
        private void btnOk_Click(object sender, EventArgs e)
        {
            // With no selection the office becomes "", which MakeSqlUri reads as no office filter.
            // Otherwise the selected item's Tag is stored as the code.
            MDL_LU41_Main.m_Joken.SubJokenJuni.DenJigyouCd = cboJigyou.SelectedIndex < 0 ? "" : Convert.ToString(cboJigyou.SelectedItem.Tag);
            // An empty box counts as 0, which means all rows.
            MDL_LU41_Main.m_Joken.SubJokenJuni.TopKensu = (int)(txtTopKensu.Value ?? 0m);
            MDL_LU41_Main.m_Joken.SubJokenJuni.Jogai_0 = chkJogai_0.Checked;
            MDL_LU41_Main.m_Joken.SubJokenSuii.Jogai_All0 = chkJogai_All0.Checked;
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // m_Joken is left untouched, so the caller's conditions stay as they were.
            this.Close();
        }
    }
}

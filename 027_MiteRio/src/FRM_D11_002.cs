/*
 * Lets the user set the customer, tax processing class and cash/credit class for a copied slip,
 * working through the shared MDL_Main.g_CopySetting. The constructor fills the controls from its
 * Old_ fields. On OK the customer code is looked up with FK02, and the result, including the found
 * record in FK02.gusrFK02_Toksk, is written to the New_ fields. Cancel closes the dialog without
 * writing any New_ field.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 複写の指定：表示中の伝票を複写する新伝票の得意先・税処理区分・現掛区分を MDL_Main.g_CopySetting に入れる
    /// （Old_ の値が初期値）。OK で閉じたときだけ New_ が決まる。
    /// </summary>
    public partial class FRM_D11_002 : Form
    {
        private const string C_GAMEN_NAME = "複写";

        public FRM_D11_002()
        {
            InitializeComponent();
            // Each item's Tag holds the enum value; the constructor loop and btnOk_Click read it
            // back from there.
            cboTaxProcFl.AddList("請求時外税", FKDef.genmTaxProcFl.SeiqSoto);
            cboTaxProcFl.AddList("伝票毎外税", FKDef.genmTaxProcFl.DenSoto);
            cboTaxProcFl.AddList("伝票明細毎外税", FKDef.genmTaxProcFl.DenMeisaiSoto);
            cboTaxProcFl.AddList("伝票毎内税", FKDef.genmTaxProcFl.DenUti);
            cboTaxProcFl.AddList("税計算なし", FKDef.genmTaxProcFl.Nasi);

            MDL_Main.typCopySetting cs = MDL_Main.g_CopySetting;
            lblOldToksk.Text = cs.Old_TOKSK_CD;
            txtTokskCd.Text = cs.Old_TOKSK_CD;
            ShowTokskNm();
            // If no Tag matches Old_TAX_PROC_FL, this loop selects nothing, and btnOk_Click then
            // falls back to Old_TAX_PROC_FL.
            for (int i = 0; i < cboTaxProcFl.Items.Count; i++)
            {
                if ((FKDef.genmTaxProcFl)cboTaxProcFl.Items[i].Tag == cs.Old_TAX_PROC_FL)
                {
                    cboTaxProcFl.SelectedIndex = i;
                }
            }
            radCash.Checked = cs.Old_GENKAKE_FL == FKDef.genmGenKakeFl.Cash;
            radMae.Checked = cs.Old_GENKAKE_FL == FKDef.genmGenKakeFl.Mae;
            // Any Old_GENKAKE_FL other than Cash or Mae shows as 掛, so exactly one radio ends up
            // checked.
            radKake.Checked = !radCash.Checked && !radMae.Checked;
            txtTokskCd.Validated += (s, e) => ShowTokskNm();
        }

        /// <summary>得意先名の表示（使用中の得意先にないコードは空）</summary>
        private bool ShowTokskNm()
        {
            // A return of 0 means found. Only customers in use count, and the match is left in
            // FK02.gusrFK02_Toksk.
            bool found = FK02.FK02_Search_Toksk(txtTokskCd.Text.Trim(), false, FK02.FK02Siyokbn.SiyoOn) == 0;
            lblTokskNm.Text = found ? (FK02.gusrFK02_Toksk.TOKSK_NM1 + " " + FK02.gusrFK02_Toksk.TOKSK_NM2).Trim() : "";
            return found;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            // The lookup is repeated here so that gusrFK02_Toksk holds the record for the code as
            // typed now, which the next lines read.
            if (!ShowTokskNm())
            {
                MessageBox.Show("得意先コードが得意先マスタにないか、使用区分がOFFです。", C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                txtTokskCd.Focus();
                return;
            }
            // The code is taken from the master record, not from the text box.
            MDL_Main.g_CopySetting.New_TOKSK_CD = FK02.gusrFK02_Toksk.TOKSK_CD;
            MDL_Main.g_CopySetting.New_TOKSK_NM1 = FK02.gusrFK02_Toksk.TOKSK_NM1;
            MDL_Main.g_CopySetting.New_TOKSK_NM2 = FK02.gusrFK02_Toksk.TOKSK_NM2;
            MDL_Main.g_CopySetting.New_TAX_PROC_FL = cboTaxProcFl.SelectedItem == null ? MDL_Main.g_CopySetting.Old_TAX_PROC_FL : (FKDef.genmTaxProcFl)cboTaxProcFl.SelectedItem.Tag;
            MDL_Main.g_CopySetting.New_GENKAKE_FL = radCash.Checked ? FKDef.genmGenKakeFl.Cash : radMae.Checked ? FKDef.genmGenKakeFl.Mae : FKDef.genmGenKakeFl.Kake;
            // btnOk has no DialogResult of its own, so a failed check above keeps the dialog open.
            this.DialogResult = DialogResult.OK;
        }

        #region "画面の部品"

        internal Label lblOldToksk;
        internal Ctl_GcColorText txtTokskCd;
        internal Label lblTokskNm;
        internal Ctl_GcColorCombo cboTaxProcFl;
        internal RadioButton radKake;
        internal RadioButton radCash;
        internal RadioButton radMae;
        internal Button btnOk;
        internal Button btnCancel;

        private void InitializeComponent()
        {
            this.lblOldToksk = new Label();
            this.txtTokskCd = new Ctl_GcColorText();
            this.lblTokskNm = new Label();
            this.cboTaxProcFl = new Ctl_GcColorCombo();
            this.radKake = new RadioButton();
            this.radCash = new RadioButton();
            this.radMae = new RadioButton();
            this.btnOk = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            AddRow("複写元の得意先", 12, this.lblOldToksk, 110);
            this.lblOldToksk.BorderStyle = BorderStyle.FixedSingle;
            AddRow("得意先", 42, this.txtTokskCd, 110);
            this.txtTokskCd.Name = "txtTokskCd";
            this.lblTokskNm.BorderStyle = BorderStyle.FixedSingle;
            this.lblTokskNm.Location = new Point(240, 42);
            this.lblTokskNm.Size = new Size(260, 22);
            this.Controls.Add(this.lblTokskNm);
            AddRow("税処理区分", 72, this.cboTaxProcFl, 160);
            this.cboTaxProcFl.Name = "cboTaxProcFl";
            this.cboTaxProcFl.DropDownStyle = ComboBoxStyle.DropDownList;
            AddRow("現掛区分", 102, this.radKake, 60);
            this.radKake.Text = "掛";
            this.radCash.Text = "現金";
            this.radCash.Location = new Point(190, 102);
            this.radCash.Size = new Size(60, 22);
            this.radMae.Text = "前受";
            this.radMae.Location = new Point(254, 102);
            this.radMae.Size = new Size(60, 22);
            this.Controls.Add(this.radCash);
            this.Controls.Add(this.radMae);
            this.btnOk.Location = new Point(300, 142);
            this.btnOk.Size = new Size(96, 30);
            this.btnOk.Name = "btnOk";
            this.btnOk.Text = "複写";
            this.btnOk.Click += btnOk_Click;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(404, 142);
            this.btnCancel.Size = new Size(96, 30);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Text = "キャンセル";
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.btnCancel);
            this.AcceptButton = this.btnOk;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(512, 184);
            this.Font = new Font("ＭＳ ゴシック", 9.75F);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FRM_D11_002";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "複写";
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Places a caption label at x=12, 3 px lower, so it lines up with the 22 px high control
        /// at x=126.
        /// </summary>
        private void AddRow(string PI_Title, int PI_Y, Control PI_Ctl, int PI_Width)
        {
            Label lbl = new Label();
            lbl.Location = new Point(12, PI_Y + 3);
            lbl.Size = new Size(110, 18);
            lbl.Text = PI_Title;
            this.Controls.Add(lbl);
            PI_Ctl.Location = new Point(126, PI_Y);
            PI_Ctl.Size = new Size(PI_Width, 22);
            this.Controls.Add(PI_Ctl);
        }

        #endregion
    }
}

using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio
{
    partial class FRM_FK03_NYK
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>The controls that all the slip lookups show, and what they do</summary>
        private FK03Sansyo m_Sansyo;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(FRM_FK03_NYK));
            this.Name = "FRM_FK03_NYK";
            this.m_Sansyo = new FK03Sansyo(this, this.components, C_GAMEN_NAME, "入金", "伝票日付", "伝票No");
            this.txtTekiNm_Like = new Ctl_GcColorText(this.components);
            this.txtBikou_Like = new Ctl_GcColorText(this.components);
            this.cboDenku = new Ctl_GcColorCombo(this.components);
            this.cboKoza = new Ctl_GcColorCombo(this.components);
            this.txtTegNo = new Ctl_GcColorText(this.components);
            this.txtTegYmd = new Ctl_GcColorDate(this.components);
            this.pnlCheckMk = new Panel();
            this.radCheckMk_Any = new Ctl_ColorRadio();
            this.radCheckMk_On = new Ctl_ColorRadio();
            this.radCheckMk_Off = new Ctl_ColorRadio();
            //
            // 検索条件: 伝票No、得意先
            //
            this.m_Sansyo.DenNoRange("伝票No");
            this.m_Sansyo.PartnerBox("得意先", "Toksk", Ctl_GcCdBox.CdBoxMstType.Toksk);
            //
            // 詳細条件: 事業所・部課、担当者・入力者、摘要・備考、入金区分・口座、手形、チェック
            //
            this.m_Sansyo.TekiBikouLine(3, this.txtTekiNm_Like, this.txtBikou_Like);
            Panel line = this.m_Sansyo.JokenLine(4, this.cboDenku, this.cboKoza);
            FK03Sansyo.TitleLabel(line, "入金区分", 6, 1);
            FK03Sansyo.Combo(this.cboDenku, "cboDenku", 86, 1, 1);
            FK03Sansyo.TitleLabel(line, "口座", 300, 1);
            FK03Sansyo.Combo(this.cboKoza, "cboKoza", 380, 1, 2);
            line = this.m_Sansyo.JokenLine(5, this.txtTegNo, this.txtTegYmd);
            FK03Sansyo.TitleLabel(line, "手形No", 6, 1);
            FK03Sansyo.TextBox(this.txtTegNo, "txtTegNo", 86, 1, 160, 20, 1);
            FK03Sansyo.TitleLabel(line, "手形期日", 300, 1);
            FK03Sansyo.DateBox(null, this.txtTegYmd, "txtTegYmd", 380, 1, 2);
            line = this.m_Sansyo.JokenLine(6);
            FK03Sansyo.CheckMkPanel(line, 86, 1, this.pnlCheckMk, this.radCheckMk_Any, this.radCheckMk_On, this.radCheckMk_Off);
            this.cboDenku.KeyDown += new KeyEventHandler(this.m_Sansyo.cboUnEditableFirstBlank_KeyDown);
            this.cboKoza.KeyDown += new KeyEventHandler(this.m_Sansyo.cboUnEditableFirstBlank_KeyDown);
            //
            // 検索結果
            //
            this.m_Sansyo.SetColumns(System.Enum.GetNames(typeof(colIdx)), "伝票No");
            this.m_Sansyo.SpdColumn(2, "伝票日付", 90, CellHorizontalAlignment.Center);
            this.m_Sansyo.SpdColumn(3, "得意先ｺｰﾄﾞ", 90, CellHorizontalAlignment.Left);
            this.m_Sansyo.SpdColumn(4, "得意先名", 180, CellHorizontalAlignment.Left);
            this.m_Sansyo.SpdColumnKin(5, "入金額");
            this.m_Sansyo.EndInit((Icon)resources.GetObject("$this.Icon"));
        }

        // The shared conditions and results that MakeSqlRead and SelectData read
        private Ctl_GcColorDate txtDenYmd_Fr => m_Sansyo.txtDenYmd_Fr;
        private Ctl_GcColorDate txtDenYmd_To => m_Sansyo.txtDenYmd_To;
        private Ctl_GcColorText txtDenNo_Fr => m_Sansyo.txtDenNo_Fr;
        private Ctl_GcColorText txtDenNo_To => m_Sansyo.txtDenNo_To;
        private Ctl_GcCdBox txtTokskCd => m_Sansyo.txtPartnerCd;
        private Ctl_GcColorDate txtLastChgYmd_Fr => m_Sansyo.txtLastChgYmd_Fr;
        private Ctl_ColorRadio radLogData_Include => m_Sansyo.radLogData_Include;
        private Ctl_ColorRadio radSortField_DenYmd => m_Sansyo.radSortField_DenYmd;
        private Ctl_ColorRadio radSortField_ChgYmd => m_Sansyo.radSortField_ChgYmd;
        private Ctl_ColorRadio radSortOrder_Desc => m_Sansyo.radSortOrder_Desc;
        private Ctl_GcColorCombo cboJigyou => m_Sansyo.cboJigyou;
        private Ctl_GcCdBox txtBukaCd => m_Sansyo.txtBukaCd;
        private Ctl_GcCdBox txtTanCd => m_Sansyo.txtTanCd;
        private Ctl_GcCdBox txtInpmanCd => m_Sansyo.txtInpmanCd;
        private SheetView spd1_Main => m_Sansyo.spd1_Main;
        private System.Data.DataSet m_ds => m_Sansyo.Data;

        private Ctl_GcColorText txtTekiNm_Like;
        private Ctl_GcColorText txtBikou_Like;
        private Ctl_GcColorCombo cboDenku;
        private Ctl_GcColorCombo cboKoza;
        private Ctl_GcColorText txtTegNo;
        private Ctl_GcColorDate txtTegYmd;
        private Panel pnlCheckMk;
        private Ctl_ColorRadio radCheckMk_Any;
        private Ctl_ColorRadio radCheckMk_On;
        private Ctl_ColorRadio radCheckMk_Off;
    }
}

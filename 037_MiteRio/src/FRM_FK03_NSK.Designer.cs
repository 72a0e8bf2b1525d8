using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio
{
    partial class FRM_FK03_NSK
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
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(FRM_FK03_NSK));
            this.Name = "FRM_FK03_NSK";
            this.m_Sansyo = new FK03Sansyo(this, this.components, C_GAMEN_NAME, "入出庫", "伝票日付", "伝票No", PI_LastChgTop: 100, PI_JigyouLine: 2);
            this.cboNskKbn = new Ctl_GcColorCombo(this.components);
            this.txtSyuSoukoCd = new Ctl_GcCdBox(this.components);
            this.lblSyuSoukoRm = new Label();
            this.txtNyuSoukoCd = new Ctl_GcCdBox(this.components);
            this.lblNyuSoukoRm = new Label();
            this.txtOutYmd_Fr = new Ctl_GcColorDate(this.components);
            this.txtOutYmd_To = new Ctl_GcColorDate(this.components);
            this.txtInYmd_Fr = new Ctl_GcColorDate(this.components);
            this.txtInYmd_To = new Ctl_GcColorDate(this.components);
            this.txtTekiNm_Like = new Ctl_GcColorText(this.components);
            this.txtBikou_Like = new Ctl_GcColorText(this.components);
            this.txtHinCd = new Ctl_GcCdBox(this.components);
            this.lblHinRm = new Label();
            this.txtHinNm_Like = new Ctl_GcColorText(this.components);
            this.txtHinBnrCd1 = new Ctl_GcCdBox(this.components);
            this.lblHinBnrNm1 = new Label();
            this.txtLotNo = new Ctl_GcColorText(this.components);
            this.txtLotRenban = new Ctl_GcColorText(this.components);
            this.pnlCheckMk = new Panel();
            this.radCheckMk_Any = new Ctl_ColorRadio();
            this.radCheckMk_On = new Ctl_ColorRadio();
            this.radCheckMk_Off = new Ctl_ColorRadio();
            //
            // 検索条件: 伝票No、入出庫区分、出庫倉庫・入庫倉庫
            //
            Panel pnl = this.m_Sansyo.pnlJoken1;
            this.m_Sansyo.DenNoRange("伝票No");
            FK03Sansyo.TitleLabel(pnl, "入出庫区分", 6, 52);
            FK03Sansyo.Combo(this.cboNskKbn, "cboNskKbn", 86, 52, 5);
            FK03Sansyo.TitleLabel(pnl, "出庫倉庫", 6, 76);
            FK03Sansyo.CdBox(this.txtSyuSoukoCd, "txtSyuSoukoCd", Ctl_GcCdBox.CdBoxMstType.Souko, this.lblSyuSoukoRm, "lblSyuSoukoRm", 86, 76, 54, 150, 6);
            FK03Sansyo.TitleLabel(pnl, "入庫倉庫", 300, 76);
            FK03Sansyo.CdBox(this.txtNyuSoukoCd, "txtNyuSoukoCd", Ctl_GcCdBox.CdBoxMstType.Souko, this.lblNyuSoukoRm, "lblNyuSoukoRm", 380, 76, 54, 130, 7);
            pnl.Controls.AddRange(new Control[] { this.cboNskKbn, this.txtSyuSoukoCd, this.lblSyuSoukoRm, this.txtNyuSoukoCd, this.lblNyuSoukoRm });
            this.cboNskKbn.KeyDown += new KeyEventHandler(this.m_Sansyo.cboUnEditableFirstBlank_KeyDown);
            //
            // 詳細条件: 出庫日・入庫日、事業所・部課、担当者・入力者、摘要・備考、商品、品名・規格・品分類1、ロット・チェック
            //
            Panel line = this.m_Sansyo.JokenLine(1, this.txtOutYmd_Fr, this.txtOutYmd_To, this.txtInYmd_Fr, this.txtInYmd_To);
            FK03Sansyo.TitleLabel(line, "出庫日", 6, 1);
            FK03Sansyo.DateBox(null, this.txtOutYmd_Fr, "txtOutYmd_Fr", 86, 1, 1);
            FK03Sansyo.TextLabel(line, "～", 185, 1);
            FK03Sansyo.DateBox(null, this.txtOutYmd_To, "txtOutYmd_To", 206, 1, 2);
            FK03Sansyo.TitleLabel(line, "入庫日", 330, 1);
            FK03Sansyo.DateBox(null, this.txtInYmd_Fr, "txtInYmd_Fr", 410, 1, 3);
            FK03Sansyo.TextLabel(line, "～", 509, 1);
            FK03Sansyo.DateBox(null, this.txtInYmd_To, "txtInYmd_To", 530, 1, 4);
            this.m_Sansyo.TekiBikouLine(4, this.txtTekiNm_Like, this.txtBikou_Like);
            line = this.m_Sansyo.JokenLine(5, this.txtHinCd, this.lblHinRm);
            FK03Sansyo.TitleLabel(line, "商品", 6, 1);
            FK03Sansyo.CdBox(this.txtHinCd, "txtHinCd", Ctl_GcCdBox.CdBoxMstType.Hin, this.lblHinRm, "lblHinRm", 86, 1, 110, 250, 1);
            line = this.m_Sansyo.JokenLine(6, this.txtHinNm_Like, this.txtHinBnrCd1, this.lblHinBnrNm1);
            FK03Sansyo.TitleLabel(line, "品名・規格", 6, 1);
            FK03Sansyo.TextBox(this.txtHinNm_Like, "txtHinNm_Like", 86, 1, 160, 60, 1);
            FK03Sansyo.TextLabel(line, "を含む", 250, 1);
            FK03Sansyo.TitleLabel(line, "品分類1", 300, 1);
            FK03Sansyo.CdBox(this.txtHinBnrCd1, "txtHinBnrCd1", Ctl_GcCdBox.CdBoxMstType.HinBnr1, this.lblHinBnrNm1, "lblHinBnrNm1", 380, 1, 70, 150, 2);
            line = this.m_Sansyo.JokenLine(7, this.txtLotNo, this.txtLotRenban);
            FK03Sansyo.TitleLabel(line, "ロットNo", 6, 1);
            FK03Sansyo.TextBox(this.txtLotNo, "txtLotNo", 86, 1, 120, 40, 1);
            FK03Sansyo.TitleLabel(line, "ロット連番", 300, 1);
            FK03Sansyo.NoBox(null, this.txtLotRenban, "txtLotRenban", 380, 1, 2);
            FK03Sansyo.CheckMkPanel(line, 570, 3, this.pnlCheckMk, this.radCheckMk_Any, this.radCheckMk_On, this.radCheckMk_Off);
            //
            // 検索結果
            //
            this.m_Sansyo.SetColumns(System.Enum.GetNames(typeof(colIdx)), "伝票No");
            this.m_Sansyo.SpdColumn(2, "入出庫区分", 90, CellHorizontalAlignment.Left);
            this.m_Sansyo.SpdColumn(3, "出庫日", 90, CellHorizontalAlignment.Center);
            this.m_Sansyo.SpdColumn(4, "入庫日", 90, CellHorizontalAlignment.Center);
            this.m_Sansyo.SpdColumn(5, "出庫倉庫", 110, CellHorizontalAlignment.Left);
            this.m_Sansyo.SpdColumn(6, "入庫倉庫", 110, CellHorizontalAlignment.Left);
            this.m_Sansyo.SpdColumnKin(7, "伝票金額");
            this.m_Sansyo.EndInit((Icon)resources.GetObject("$this.Icon"));
        }

        // The shared conditions that MakeSqlRead reads
        private Ctl_GcColorDate txtDenYmd_Fr => m_Sansyo.txtDenYmd_Fr;
        private Ctl_GcColorDate txtDenYmd_To => m_Sansyo.txtDenYmd_To;
        private Ctl_GcColorText txtDenNo_Fr => m_Sansyo.txtDenNo_Fr;
        private Ctl_GcColorText txtDenNo_To => m_Sansyo.txtDenNo_To;
        private Ctl_GcColorDate txtLastChgYmd_Fr => m_Sansyo.txtLastChgYmd_Fr;
        private Ctl_ColorRadio radLogData_Include => m_Sansyo.radLogData_Include;
        private Ctl_ColorRadio radSortField_DenYmd => m_Sansyo.radSortField_DenYmd;
        private Ctl_ColorRadio radSortField_ChgYmd => m_Sansyo.radSortField_ChgYmd;
        private Ctl_ColorRadio radSortOrder_Desc => m_Sansyo.radSortOrder_Desc;
        private Ctl_GcColorCombo cboJigyou => m_Sansyo.cboJigyou;
        private Ctl_GcCdBox txtBukaCd => m_Sansyo.txtBukaCd;
        private Ctl_GcCdBox txtTanCd => m_Sansyo.txtTanCd;
        private Ctl_GcCdBox txtInpmanCd => m_Sansyo.txtInpmanCd;

        private Ctl_GcColorCombo cboNskKbn;
        private Ctl_GcCdBox txtSyuSoukoCd;
        private Label lblSyuSoukoRm;
        private Ctl_GcCdBox txtNyuSoukoCd;
        private Label lblNyuSoukoRm;
        private Ctl_GcColorDate txtOutYmd_Fr;
        private Ctl_GcColorDate txtOutYmd_To;
        private Ctl_GcColorDate txtInYmd_Fr;
        private Ctl_GcColorDate txtInYmd_To;
        private Ctl_GcColorText txtTekiNm_Like;
        private Ctl_GcColorText txtBikou_Like;
        private Ctl_GcCdBox txtHinCd;
        private Label lblHinRm;
        private Ctl_GcColorText txtHinNm_Like;
        private Ctl_GcCdBox txtHinBnrCd1;
        private Label lblHinBnrNm1;
        private Ctl_GcColorText txtLotNo;
        private Ctl_GcColorText txtLotRenban;
        private Panel pnlCheckMk;
        private Ctl_ColorRadio radCheckMk_Any;
        private Ctl_ColorRadio radCheckMk_On;
        private Ctl_ColorRadio radCheckMk_Off;
    }
}

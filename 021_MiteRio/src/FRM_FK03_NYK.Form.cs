using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 入金伝票検索: runs the search that MakeSqlRead builds from the conditions (the current receipt
    /// slips, and the deleted ones of the history tables when asked); SelectData hands the picked
    /// slips back to FK03Nyk.ShowSansyo through FK03Nyk.m_SansyoInfo. The conditions, keys and grid
    /// that all the slip lookups share are FK03Sansyo's; this form adds its own conditions and columns.
    /// </summary>
    public partial class FRM_FK03_NYK : IFK03Sansyo
    {
        private const string C_GAMEN_NAME = "入金伝票検索";

        /// <summary>Grid columns, in the sheet's order; each shows the query column of its name.</summary>
        private enum colIdx
        {
            LOG_FL_Dsp,
            DEN_NO,
            DEN_YMD_Dsp,
            TOKSK_CD,
            TOKSK_NM1,
            DENPYO_KIN,
            TAN_RM,
            INPMAN_RM,
            CHG_YMD
        }

        private FK03Nyk.gtypFK03NykInitialCond m_InitialCond;

        public FRM_FK03_NYK(FK03Nyk.gtypFK03NykInitialCond PI_InitialCond)
        {
            InitializeComponent();
            m_InitialCond = PI_InitialCond;
            m_Sansyo.Start(this, m_InitialCond.CanMultiSelect, m_InitialCond.Default_LogData != FK03Nyk.genmFK03NykInitialCond_LogData.OutOfUse,
                           m_InitialCond.Default_LogData == FK03Nyk.genmFK03NykInitialCond_LogData.Include);
        }

        /// <summary>入金区分 (the slip types of the receipts, kind 6) and 口座 (the company's accounts), each after a blank entry for "all".</summary>
        int IFK03Sansyo.PrepareJoken(ref string PO_ErrMsg)
        {
            if (FK03Sansyo.SetDenkuCombo(cboDenku, "6", ref PO_ErrMsg) < 0)
            {
                return -255;
            }
            var dsKoza = new DataSet();
            if (FK01.gcnnMain.ExecuteAdapter("SELECT KOZA_CD, KOZA_NM FROM M24_KOZA WHERE KAISYA_CD = @KAISYA_CD ORDER BY KOZA_CD", ref dsKoza, "",
                    new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) < 0)
            {
                PO_ErrMsg = "口座の読込みに失敗しました\r\n" + FK01.gcnnMain.ErrMsg;
                return -255;
            }
            cboKoza.Items.Clear();
            cboKoza.AddList("", "");
            foreach (DataRow row in dsKoza.Tables[0].Rows)
            {
                cboKoza.AddList(Convert.ToString(row["KOZA_NM"]).Trim(), Convert.ToString(row["KOZA_CD"]).Trim());
            }
            return 0;
        }

        void IFK03Sansyo.InitJoken()
        {
            txtTegYmd.Text = "";
            foreach (var t in new Ctl_GcColorText[] { txtTekiNm_Like, txtBikou_Like, txtTegNo })
            {
                t.Text = "";
            }
            cboDenku.SelectedIndex = 0;
            cboKoza.SelectedIndex = 0;
            radCheckMk_Any.Checked = true;
        }

        int IFK03Sansyo.ErrCheck_Joken(ref Control PO_FocusCtl, ref string PO_ErrMsg)
        {
            foreach (Control c in new Control[] { txtTekiNm_Like, txtBikou_Like, txtTegNo })
            {
                c.Text = c.Text.Trim();
            }
            return m_Sansyo.ErrCheck_DenNo(ref PO_FocusCtl, ref PO_ErrMsg);
        }

        int IFK03Sansyo.MakeSqlRead(ref string PO_Sql, ref List<SqlParameter> PO_Prms, ref string PO_ErrMsg)
        {
            PO_Prms = new List<SqlParameter>();
            return MakeSqlRead(ref PO_Sql, ref PO_ErrMsg);
        }

        void IFK03Sansyo.SelectData()
        {
            SelectData();
        }

        bool IFK03Sansyo.LetFormClose => FK03Nyk.m_SansyoInfo.LetFormClose;
    }
}

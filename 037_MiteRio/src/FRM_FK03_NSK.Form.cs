using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 入出庫伝票検索: runs the search that MakeSqlRead builds from the conditions (the current stock
    /// in/out slips, and the deleted ones of the history tables when asked) and hands the picked
    /// slips back to FK03Nsk.ShowSansyo through FK03Nsk.m_SansyoInfo. The conditions, keys and grid
    /// that all the slip lookups share are FK03Sansyo's; this form adds its own conditions and columns.
    /// </summary>
    public partial class FRM_FK03_NSK : IFK03Sansyo
    {
        private const string C_GAMEN_NAME = "入出庫伝票検索";

        /// <summary>Grid columns, in the sheet's order; each shows the query column of its name.</summary>
        private enum colIdx
        {
            LOG_FL_Dsp,
            DEN_NO,
            DENKU_RM,
            OUT_YMD_Dsp,
            IN_YMD_Dsp,
            SYUSOUKO_RM,
            NYUSOUKO_RM,
            DENPYO_KIN,
            TAN_RM,
            INPMAN_RM,
            CHG_YMD
        }

        private FK03Nsk.gtypFK03NskInitialCond m_InitialCond;

        public FRM_FK03_NSK(FK03Nsk.gtypFK03NskInitialCond PI_InitialCond)
        {
            InitializeComponent();
            m_InitialCond = PI_InitialCond;
            m_Sansyo.Start(this, m_InitialCond.CanMultiSelect, m_InitialCond.Default_LogData != FK03Nsk.genmFK03NskInitialCond_LogData.OutOfUse,
                           m_InitialCond.Default_LogData == FK03Nsk.genmFK03NskInitialCond_LogData.Include);
        }

        /// <summary>入出庫区分: the slip types of kind 7, after a blank entry for "all".</summary>
        int IFK03Sansyo.PrepareJoken(ref string PO_ErrMsg)
        {
            return FK03Sansyo.SetDenkuCombo(cboNskKbn, "7", ref PO_ErrMsg);
        }

        void IFK03Sansyo.InitJoken()
        {
            foreach (var d in new Ctl_GcColorDate[] { txtInYmd_Fr, txtInYmd_To, txtOutYmd_Fr, txtOutYmd_To })
            {
                d.Text = "";
            }
            foreach (var t in new Ctl_GcColorText[] { txtTekiNm_Like, txtBikou_Like, txtHinNm_Like, txtLotNo, txtLotRenban })
            {
                t.Text = "";
            }
            foreach (var cd in new Ctl_GcCdBox[] { txtNyuSoukoCd, txtSyuSoukoCd, txtHinCd, txtHinBnrCd1 })
            {
                cd.Text = "";
                cd.CdCheck();
            }
            cboNskKbn.SelectedIndex = 0;
            radCheckMk_Any.Checked = true;
        }

        int IFK03Sansyo.ErrCheck_Joken(ref Control PO_FocusCtl, ref string PO_ErrMsg)
        {
            foreach (Control c in new Control[] { txtNyuSoukoCd, txtSyuSoukoCd, txtHinCd, txtHinBnrCd1, txtTekiNm_Like, txtBikou_Like, txtHinNm_Like, txtLotNo, txtLotRenban })
            {
                c.Text = c.Text.Trim();
            }
            var ranges = new[]
            {
                Tuple.Create(txtInYmd_Fr, txtInYmd_To, "入庫日"),
                Tuple.Create(txtOutYmd_Fr, txtOutYmd_To, "出庫日")
            };
            foreach (var r in ranges)
            {
                if (r.Item1.Text != "" && r.Item2.Text != "" && string.CompareOrdinal(r.Item1.Text, r.Item2.Text) > 0)
                {
                    PO_ErrMsg = r.Item3 + "の範囲指定が不正です。";
                    PO_FocusCtl = r.Item2;
                    return -255;
                }
            }
            return m_Sansyo.ErrCheck_DenNo(ref PO_FocusCtl, ref PO_ErrMsg);
        }

        int IFK03Sansyo.MakeSqlRead(ref string PO_Sql, ref List<SqlParameter> PO_Prms, ref string PO_ErrMsg)
        {
            PO_Prms = new List<SqlParameter>();
            return MakeSqlRead(ref PO_Sql, ref PO_ErrMsg);
        }

        /// <summary>The picked rows (the selected ones, or the active row) go to FK03Nsk.m_SansyoInfo and the form closes.</summary>
        void IFK03Sansyo.SelectData()
        {
            if (m_Sansyo.PickRows(FK03Nsk.m_SansyoInfo.SelLst, FK03Nsk.SetToStruct))
            {
                FK03Nsk.m_SansyoInfo.IsSelected = true;
                Close();
            }
        }

        bool IFK03Sansyo.LetFormClose => FK03Nsk.m_SansyoInfo.LetFormClose;
    }
}

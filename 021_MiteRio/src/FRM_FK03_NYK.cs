// ************************************************
// 入金伝票検索
//
// ************************************************
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    public partial class FRM_FK03_NYK : System.Windows.Forms.Form
    {

        #region '// 前処理

        // *********************************************
        // SQLの生成
        // *********************************************

        // *********************************************
        // パラメータ：(O)PO_Sql      ：生成したＳＱＬ
        // パラメータ：(O)PO_ErrMsg   ：エラーメッセージ
        // *********************************************
        private int MakeSqlRead(ref string PO_Sql, ref string PO_ErrMsg)
        {
            // Turns the search controls on this form into SQL over the D71_NYUKN_HD header table,
            // then hands the rows picked in the grid back to the caller. MakeSqlRead first builds
            // one WHERE list from the filled-in controls and reuses it in a SELECT that joins the
            // lookup masters. When log data is included, it also builds a matching SELECT over the
            // log tables and wraps both in a UNION ALL, with the sort applied outside. It does not
            // run the statement; it returns 0 with the SQL, or -255 with a message. SelectData
            // reads the rows chosen in spd1_Main back out of m_ds into FK03Nyk.m_SansyoInfo.SelLst
            // and closes the form only when at least one row was taken.
            var _with1 = new System.Text.StringBuilder();
            // Stays -255 unless every step of the build finishes; the catch leaves it untouched,
            // so any exception makes the method return -255 with PO_ErrMsg filled.
            int func_ret = -255;
            string sqlSELECT = "";
            string sqlWHERE = "";
            string sqlLOG = "";
            bool isKAMOKU_USED = false;

            try
            {
                // Both outputs are cleared first, so on failure the caller gets an empty PO_Sql
                // rather than a value left over from an earlier call.
                PO_Sql = "";
                PO_ErrMsg = "";
                _with1.Length = 0;

                // 条件句
                if (Strings.Trim(txtTokskCd.Text) != "")
                {
                    // Every filter clause ends in AND and relies on the company clause appended
                    // last to close the chain; single quotes in the typed code are doubled so the
                    // value stays inside its SQL literal.
                    _with1.AppendLine(" NH.TOKSK_CD = '" + Strings.Trim(txtTokskCd.Text).Replace("'", "''") + "' AND ");
                }
                if (txtDenNo_Fr.Text != "")
                {
                    // The text is parsed with Conversions.ToInteger and written back, so leading
                    // zeros drop (typing 007 gives DEN_NO >= 7). Text that does not parse throws,
                    // and the method returns -255. This check uses the untrimmed text, unlike most
                    // other fields.
                    _with1.AppendLine(" NH.DEN_NO >= " + Conversions.ToString(Conversions.ToInteger(txtDenNo_Fr.Text)) + " AND ");
                }
                if (txtDenNo_To.Text != "")
                {
                    _with1.AppendLine(" NH.DEN_NO <= " + Conversions.ToString(Conversions.ToInteger(txtDenNo_To.Text)) + " AND ");
                }
                if (Strings.Trim(txtDenYmd_Fr.Text) != "")
                {
                    // The date text is inserted as typed, apart from doubled quotes, and compared
                    // as a quoted literal against DEN_YMD.
                    _with1.AppendLine(" NH.DEN_YMD >= '" + txtDenYmd_Fr.Text.Replace("'", "''") + "' AND ");
                }
                if (Strings.Trim(txtDenYmd_To.Text) != "")
                {
                    _with1.AppendLine(" NH.DEN_YMD <= '" + txtDenYmd_To.Text.Replace("'", "''") + "' AND ");
                }
                if (Strings.Trim(txtLastChgYmd_Fr.Text) != "")
                {
                    // The entered date is reformatted by Com06.ToYMDFormat with the SLASH_YMD type
                    // and given a 00:00:00 time, so the bound starts at the beginning of that day;
                    // there is no upper bound on CHG_YMD.
                    _with1.AppendLine(" NH.CHG_YMD >= '" + Com06.ToYMDFormat(txtLastChgYmd_Fr.Text, Com06.FORMAT_DATE_TYPE.SLASH_YMD) + " 00:00:00' AND ");
                }
                if (cboJigyou.SelectedIndex > 0)
                {
                    // Index 0 of each combo is skipped, so the first entry means no filter; the
                    // code held in the selected item's Tag is used, not its display text.
                    _with1.AppendLine(" NH.JIGYOU_CD = '" + Strings.Trim(Conversions.ToString(cboJigyou.SelectedItem.Tag)) + "' AND ");
                }
                if (Strings.Trim(txtBukaCd.Text) != "")
                {
                    _with1.AppendLine(" NH.BUKA_CD = '" + Strings.Trim(txtBukaCd.Text).Replace("'", "''") + "' AND ");
                }
                if (Strings.Trim(txtTanCd.Text) != "")
                {
                    _with1.AppendLine(" NH.TAN_CD = '" + Strings.Trim(txtTanCd.Text).Replace("'", "''") + "' AND ");
                }
                if (Strings.Trim(txtTekiNm_Like.Text) != "")
                {
                    // Both sides are lowered for a case-insensitive match anywhere in TEKI_NM1 or
                    // TEKI_NM2. The OR is wrapped in parentheses so it does not split the
                    // surrounding AND chain, and Com06.Com06_ForSql prepares the typed text for
                    // the literal.
                    _with1.AppendLine(" (LOWER(NH.TEKI_NM1) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtTekiNm_Like.Text), false) + "%')  OR LOWER(NH.TEKI_NM2) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtTekiNm_Like.Text), false) + "%')) AND ");
                }
                if (cboDenku.SelectedIndex > 0)
                {
                    _with1.AppendLine(" NB.DENKU_CD = '" + Strings.Trim(Conversions.ToString(cboDenku.SelectedItem.Tag)) + "' AND ");
                    // Filters on NB columns set isKAMOKU_USED, which later decides whether the
                    // body table is joined at all. Any new NB filter must set it too, or the query
                    // would name an alias that is missing from FROM.
                    isKAMOKU_USED = true;
                }
                if (cboKoza.SelectedIndex > 0)
                {
                    _with1.AppendLine(" NB.KOZA_CD = '" + Strings.Trim(Conversions.ToString(cboKoza.SelectedItem.Tag)) + "' AND ");
                    isKAMOKU_USED = true;
                }
                if (Strings.Trim(txtTegNo.Text) != "")
                {
                    _with1.AppendLine(" NB.TEG_NO = '" + Strings.Trim(txtTegNo.Text).Replace("'", "''") + "' AND ");
                    isKAMOKU_USED = true;
                }
                if (Strings.Trim(txtTegYmd.Text) != "")
                {
                    _with1.AppendLine(" NB.TEG_YMD = '" + txtTegYmd.Text.Replace("'", "''") + "' AND ");
                    isKAMOKU_USED = true;
                }
                if (Strings.Trim(txtBikou_Like.Text) != "")
                {
                    _with1.AppendLine(" (LOWER(NB.BIKOU) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtBikou_Like.Text), false) + "%')) AND ");
                    isKAMOKU_USED = true;
                }
                // switch (true) with when guards takes the first checked radio: On adds CHECK_MK =
                // 1 and Off adds CHECK_MK = 0. When neither is checked, no clause is added and the
                // flag is not set.
                switch (true)
                {
                    case var @case when @case == radCheckMk_On.Checked:
                        {
                            _with1.AppendLine(" NB.CHECK_MK = 1 AND ");
                            isKAMOKU_USED = true;
                            break;
                        }

                    case var case1 when case1 == radCheckMk_Off.Checked:
                        {
                            _with1.AppendLine(" NB.CHECK_MK = 0 AND ");
                            isKAMOKU_USED = true;
                            break;
                        }
                }
                if (Strings.Trim(txtInpmanCd.Text) != "")
                {
                    _with1.AppendLine(" NH.INPMAN = '" + Strings.Trim(txtInpmanCd.Text).Replace("'", "''") + "' AND ");
                }
                // The company clause is always last and has no trailing AND, so the WHERE list
                // stays valid even when no other field is filled; in that case every row for
                // FK01.gstrKaiCd is returned.
                _with1.AppendLine(" NH.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");

                // The WHERE text is kept apart because the same StringBuilder is reset and reused
                // for the SELECT that follows.
                sqlWHERE = _with1.ToString();

                // 検索用SQL文
                _with1.Length = 0;
                // TOP is left out here when the setting is 0 or log data is included. In the log
                // case the limit is applied once to the outer UNION query instead, so it caps the
                // combined result rather than each half.
                if (FK01.gunyDEN_SEARCH_TOP == 0 | radLogData_Include.Checked)
                    _with1.AppendLine("SELECT DISTINCT ");
                else
                    _with1.AppendLine("SELECT DISTINCT TOP " + Conversions.ToString(FK01.gunyDEN_SEARCH_TOP) + " ");
                _with1.AppendLine(" NH.KAISYA_CD, ");
                _with1.AppendLine(" NH.DATA_NO, ");
                _with1.AppendLine(" NH.SETL_YMD, ");
                _with1.AppendLine(" NH.MON_SIMYMD, ");
                _with1.AppendLine(" NH.DEN_YMD, ");
                _with1.AppendLine(" (SUBSTRING(NH.DEN_YMD, 1, 4) + '/' + ");
                _with1.AppendLine("  SUBSTRING(NH.DEN_YMD, 5, 2) + '/' + ");
                // DEN_YMD_Dsp joins characters 1-4, 5-6 and 7-8 with slashes, so an
                // eight-character yyyymmdd value is shown as yyyy/mm/dd.
                _with1.AppendLine("  SUBSTRING(NH.DEN_YMD, 7, 2)) AS DEN_YMD_Dsp, ");
                _with1.AppendLine(" NH.DEN_NO, ");
                _with1.AppendLine(" NH.SEQSK_CD, ");
                _with1.AppendLine(" NH.TOKSK_CD, ");
                _with1.AppendLine(" NH.TAN_CD, ");
                _with1.AppendLine(" NH.BUKA_CD, ");
                _with1.AppendLine(" NH.JIGYOU_CD, ");
                _with1.AppendLine(" NH.SIME_YMD, ");
                _with1.AppendLine(" NH.NYUDEN_SYU_FL, ");
                _with1.AppendLine(" NH.TEKI_CD, ");
                _with1.AppendLine(" NH.TEKI_NM1, ");
                _with1.AppendLine(" NH.TEKI_NM2, ");
                _with1.AppendLine(" NH.CHECK_FL, ");
                _with1.AppendLine(" NH.DENH_FL, ");
                _with1.AppendLine(" NH.TENSO_FL, ");
                _with1.AppendLine(" NH.SEIQ_FL, ");
                _with1.AppendLine(" NH.TOTAL_KIN, ");
                _with1.AppendLine(" NH.TRK_YMD, ");
                _with1.AppendLine(" NH.MNT_YMD, ");
                _with1.AppendLine(" NH.CHG_YMD, ");
                _with1.AppendLine(" NH.INPMAN, ");
                _with1.AppendLine(" NH.CNTER, ");
                _with1.AppendLine(" NH.TOTAL_KIN AS DENPYO_KIN, ");
                _with1.AppendLine(" NH.LINE_CNT, ");
                // Current rows carry a fixed LOG_FL of 0 and a white square marker. Log rows carry
                // their own LOG_FL and a black square, so the two can be told apart after the
                // UNION.
                _with1.AppendLine(" 0 AS LOG_FL, ");
                _with1.AppendLine(" '□' AS LOG_FL_Dsp, ");
                _with1.AppendLine(" ISNULL(TK.TOKSK_NM1, '') AS TOKSK_NM1, ");
                _with1.AppendLine(" ISNULL(TK.TOKSK_NM2, '') AS TOKSK_NM2, ");
                _with1.AppendLine(" ISNULL(TK.TOKSK_RM, '') AS TOKSK_RM, ");
                _with1.AppendLine(" ISNULL(TK.NYUKIN_GRP_KBN, '') AS NYUKIN_GRP_KBN, ");
                _with1.AppendLine(" ISNULL(TN1.TAN_RM, '') AS TAN_RM, ");
                _with1.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ");
                _with1.AppendLine(" ISNULL(TN2.TAN_RM, '') AS INPMAN_RM ");
                _with1.AppendLine("FROM ");
                _with1.AppendLine(" D71_NYUKN_HD AS NH ");
                // The body table is joined only when a body filter is used. One header can match
                // several body rows, but no NB column is selected, so those repeats are identical
                // and SELECT DISTINCT folds them back into one.
                if (isKAMOKU_USED)
                {
                    _with1.AppendLine(" LEFT JOIN D72_NYUKN_BD AS NB ON ");
                    _with1.AppendLine("   NB.DATA_NO = NH.DATA_NO AND ");
                    _with1.AppendLine("   NB.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                }
                _with1.AppendLine(" LEFT JOIN M32_TOKSK AS TK ON ");
                _with1.AppendLine("   TK.TOKSK_CD = NH.TOKSK_CD AND ");
                _with1.AppendLine("   TK.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                _with1.AppendLine(" LEFT JOIN M29_TANTO AS TN1 ON ");
                _with1.AppendLine("   TN1.TAN_CD = NH.TAN_CD AND ");
                _with1.AppendLine("   TN1.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                _with1.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ");
                _with1.AppendLine("   JG.JIGYOU_CD = NH.JIGYOU_CD AND ");
                _with1.AppendLine("   JG.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                _with1.AppendLine(" LEFT JOIN M29_TANTO AS TN2 ON ");
                _with1.AppendLine("   TN2.TAN_CD = NH.INPMAN AND ");
                _with1.AppendLine("   TN2.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                _with1.AppendLine("WHERE ");
                _with1.AppendLine(sqlWHERE);

                sqlSELECT = _with1.ToString();

                // The log SELECT must list the same columns in the same order as sqlSELECT,
                // because UNION ALL pairs columns by position.
                if (radLogData_Include.Checked)
                {
                    _with1.Length = 0;
                    _with1.AppendLine("SELECT DISTINCT ");
                    _with1.AppendLine(" NHL.KAISYA_CD, ");
                    _with1.AppendLine(" NHL.DATA_NO, ");
                    _with1.AppendLine(" NHL.SETL_YMD, ");
                    _with1.AppendLine(" NHL.MON_SIMYMD, ");
                    _with1.AppendLine(" NHL.DEN_YMD, ");
                    _with1.AppendLine(" (SUBSTRING(NHL.DEN_YMD, 1, 4) + '/' + ");
                    _with1.AppendLine("  SUBSTRING(NHL.DEN_YMD, 5, 2) + '/' + ");
                    _with1.AppendLine("  SUBSTRING(NHL.DEN_YMD, 7, 2)) AS DEN_YMD_Dsp, ");
                    _with1.AppendLine(" NHL.DEN_NO, ");
                    _with1.AppendLine(" NHL.SEQSK_CD, ");
                    _with1.AppendLine(" NHL.TOKSK_CD, ");
                    _with1.AppendLine(" NHL.TAN_CD, ");
                    _with1.AppendLine(" NHL.BUKA_CD, ");
                    _with1.AppendLine(" NHL.JIGYOU_CD, ");
                    _with1.AppendLine(" NHL.SIME_YMD, ");
                    _with1.AppendLine(" NHL.NYUDEN_SYU_FL, ");
                    _with1.AppendLine(" NHL.TEKI_CD, ");
                    _with1.AppendLine(" NHL.TEKI_NM1, ");
                    _with1.AppendLine(" NHL.TEKI_NM2, ");
                    _with1.AppendLine(" NHL.CHECK_FL, ");
                    _with1.AppendLine(" NHL.DENH_FL, ");
                    _with1.AppendLine(" NHL.TENSO_FL, ");
                    _with1.AppendLine(" NHL.SEIQ_FL, ");
                    _with1.AppendLine(" NHL.TOTAL_KIN, ");
                    _with1.AppendLine(" NHL.TRK_YMD, ");
                    _with1.AppendLine(" NHL.MNT_YMD, ");
                    _with1.AppendLine(" NHL.CHG_YMD, ");
                    _with1.AppendLine(" NHL.INPMAN, ");
                    _with1.AppendLine(" NHL.CNTER, ");
                    _with1.AppendLine(" NHL.TOTAL_KIN AS DENPYO_KIN, ");
                    _with1.AppendLine(" NHL.LINE_CNT, ");
                    _with1.AppendLine(" NHL.LOG_FL, ");
                    _with1.AppendLine(" '■' AS LOG_FL_Dsp, ");
                    _with1.AppendLine(" ISNULL(TK.TOKSK_NM1, '') AS TOKSK_NM1, ");
                    _with1.AppendLine(" ISNULL(TK.TOKSK_NM2, '') AS TOKSK_NM2, ");
                    _with1.AppendLine(" ISNULL(TK.TOKSK_RM, '') AS TOKSK_RM, ");
                    _with1.AppendLine(" ISNULL(TK.NYUKIN_GRP_KBN, '') AS NYUKIN_GRP_KBN, ");
                    _with1.AppendLine(" ISNULL(TN1.TAN_RM, '') AS TAN_RM, ");
                    _with1.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ");
                    _with1.AppendLine(" ISNULL(TN2.TAN_RM, '') AS INPMAN_RM ");
                    _with1.AppendLine("FROM ");
                    _with1.AppendLine(" DR71_NYUKN_HD_LOG AS NHL ");
                    if (isKAMOKU_USED)
                    {
                        _with1.AppendLine(" LEFT JOIN DR72_NYUKN_BD_LOG AS NBL ON ");
                        _with1.AppendLine("   NBL.DATA_NO = NHL.DATA_NO AND ");
                        // Log body rows are matched on MNT_YMD as well as DATA_NO, so a log header
                        // pairs only with body rows that share its MNT_YMD value.
                        _with1.AppendLine("   NBL.MNT_YMD = NHL.MNT_YMD AND ");
                        _with1.AppendLine("   NBL.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                    }
                    _with1.AppendLine(" LEFT JOIN M32_TOKSK AS TK ON ");
                    _with1.AppendLine("   TK.TOKSK_CD = NHL.TOKSK_CD AND ");
                    _with1.AppendLine("   TK.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                    _with1.AppendLine(" LEFT JOIN M29_TANTO AS TN1 ON ");
                    _with1.AppendLine("   TN1.TAN_CD = NHL.TAN_CD AND ");
                    _with1.AppendLine("   TN1.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                    _with1.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ");
                    _with1.AppendLine("   JG.JIGYOU_CD = NHL.JIGYOU_CD AND ");
                    _with1.AppendLine("   JG.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                    _with1.AppendLine(" LEFT JOIN M29_TANTO AS TN2 ON ");
                    _with1.AppendLine("   TN2.TAN_CD = NHL.INPMAN AND ");
                    _with1.AppendLine("   TN2.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                    _with1.AppendLine("WHERE ");
                    // Only log headers with LOG_FL 4 are included. The filters that follow repeat
                    // the current-table list against NHL and NBL and must be kept in step with it.
                    _with1.AppendLine(" NHL.LOG_FL = " + Conversions.ToString(4) + " AND ");
                    if (Strings.Trim(txtTokskCd.Text) != "")
                    {
                        _with1.AppendLine(" NHL.TOKSK_CD = '" + Strings.Trim(txtTokskCd.Text).Replace("'", "''") + "' AND ");
                    }
                    if (txtDenNo_Fr.Text != "")
                    {
                        _with1.AppendLine(" NHL.DEN_NO >= " + Conversions.ToString(Conversions.ToInteger(txtDenNo_Fr.Text)) + " AND ");
                    }
                    if (txtDenNo_To.Text != "")
                    {
                        _with1.AppendLine(" NHL.DEN_NO <= " + Conversions.ToString(Conversions.ToInteger(txtDenNo_To.Text)) + " AND ");
                    }
                    if (Strings.Trim(txtDenYmd_Fr.Text) != "")
                    {
                        _with1.AppendLine(" NHL.DEN_YMD >= '" + txtDenYmd_Fr.Text.Replace("'", "''") + "' AND ");
                    }
                    if (Strings.Trim(txtDenYmd_To.Text) != "")
                    {
                        _with1.AppendLine(" NHL.DEN_YMD <= '" + txtDenYmd_To.Text.Replace("'", "''") + "' AND ");
                    }
                    if (Strings.Trim(txtLastChgYmd_Fr.Text) != "")
                    {
                        _with1.AppendLine(" NHL.CHG_YMD >= '" + Com06.ToYMDFormat(txtLastChgYmd_Fr.Text, Com06.FORMAT_DATE_TYPE.SLASH_YMD) + " 00:00:00' AND ");
                    }
                    if (cboJigyou.SelectedIndex > 0)
                    {
                        _with1.AppendLine(" NHL.JIGYOU_CD = '" + Strings.Trim(Conversions.ToString(cboJigyou.SelectedItem.Tag)) + "' AND ");
                    }
                    if (Strings.Trim(txtBukaCd.Text) != "")
                    {
                        _with1.AppendLine(" NHL.BUKA_CD = '" + Strings.Trim(txtBukaCd.Text).Replace("'", "''") + "' AND ");
                    }
                    if (Strings.Trim(txtTanCd.Text) != "")
                    {
                        _with1.AppendLine(" NHL.TAN_CD = '" + Strings.Trim(txtTanCd.Text).Replace("'", "''") + "' AND ");
                    }
                    if (Strings.Trim(txtTekiNm_Like.Text) != "")
                    {
                        _with1.AppendLine(" (LOWER(NHL.TEKI_NM1) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtTekiNm_Like.Text), false) + "%') OR LOWER(NHL.TEKI_NM2) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtTekiNm_Like.Text), false) + "%')) AND ");
                    }
                    // isKAMOKU_USED is not set again here. The flag from the current-table pass
                    // already reflects the same controls, so NBL is joined whenever these clauses
                    // appear.
                    if (cboDenku.SelectedIndex > 0)
                    {
                        _with1.AppendLine(" NBL.DENKU_CD = '" + Strings.Trim(Conversions.ToString(cboDenku.SelectedItem.Tag)) + "' AND ");
                    }
                    if (cboKoza.SelectedIndex > 0)
                    {
                        _with1.AppendLine(" NBL.KOZA_CD = '" + Strings.Trim(Conversions.ToString(cboKoza.SelectedItem.Tag)) + "' AND ");
                    }
                    if (Strings.Trim(txtTegNo.Text) != "")
                    {
                        _with1.AppendLine(" NBL.TEG_NO = '" + Strings.Trim(txtTegNo.Text).Replace("'", "''") + "' AND ");
                    }
                    if (Strings.Trim(txtTegYmd.Text) != "")
                    {
                        _with1.AppendLine(" NBL.TEG_YMD = '" + txtTegYmd.Text.Replace("'", "''") + "' AND ");
                    }
                    if (Strings.Trim(txtBikou_Like.Text) != "")
                    {
                        _with1.AppendLine(" (LOWER(NBL.BIKOU) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtBikou_Like.Text), false) + "%')) AND ");
                    }
                    switch (true)
                    {
                        case var case2 when case2 == radCheckMk_On.Checked:
                            {
                                _with1.AppendLine(" NBL.CHECK_MK = 1 AND ");
                                break;
                            }

                        case var case3 when case3 == radCheckMk_Off.Checked:
                            {
                                _with1.AppendLine(" NBL.CHECK_MK = 0 AND ");
                                break;
                            }
                    }
                    if (Strings.Trim(txtInpmanCd.Text) != "")
                    {
                        _with1.AppendLine(" NHL.INPMAN = '" + Strings.Trim(txtInpmanCd.Text).Replace("'", "''") + "' AND ");
                    }
                    _with1.AppendLine(" NHL.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                    sqlLOG = _with1.ToString();
                }
                else
                {
                    sqlLOG = "";
                }

                // In log mode the two SELECTs become the derived table NHA, so ORDER BY and TOP
                // must refer to NHA columns; neither inner query carries its own ORDER BY.
                if (radLogData_Include.Checked)
                {
                    _with1.Length = 0;
                    if (FK01.gunyDEN_SEARCH_TOP == 0)
                        _with1.AppendLine("SELECT DISTINCT ");
                    else
                        _with1.AppendLine("SELECT DISTINCT TOP " + Conversions.ToString(FK01.gunyDEN_SEARCH_TOP) + " ");
                    // NHA.* carries every column of both halves, including LOG_FL and LOG_FL_Dsp
                    // for telling current rows from log rows.
                    _with1.AppendLine(" NHA.* ");
                    _with1.AppendLine("FROM ");
                    _with1.AppendLine(" (");
                    _with1.AppendLine("(" + sqlSELECT + ")");
                    // UNION ALL keeps rows that appear in both halves; the outer DISTINCT then
                    // drops only rows that are equal in every column.
                    _with1.AppendLine(" UNION ALL ");
                    _with1.AppendLine("(" + sqlLOG + ")");
                    _with1.AppendLine(" ) AS NHA ");
                    // The sort is DEN_YMD then DEN_NO, CHG_YMD then DATA_NO, or DEN_NO alone when
                    // neither date radio is checked. radSortOrder_Desc sets the direction for
                    // every key.
                    _with1.AppendLine("ORDER BY ");
                    if (radSortField_DenYmd.Checked)
                    {
                        if (radSortOrder_Desc.Checked)
                            _with1.AppendLine(" NHA.DEN_YMD DESC, NHA.DEN_NO DESC ");
                        else
                            _with1.AppendLine(" NHA.DEN_YMD ASC, NHA.DEN_NO ASC ");
                    }
                    else if (radSortField_ChgYmd.Checked)
                    {
                        if (radSortOrder_Desc.Checked)
                            _with1.AppendLine(" NHA.CHG_YMD DESC, NHA.DATA_NO DESC ");
                        else
                            _with1.AppendLine(" NHA.CHG_YMD ASC, NHA.DATA_NO ASC ");
                    }
                    else if (radSortOrder_Desc.Checked)
                        _with1.AppendLine(" NHA.DEN_NO DESC ");
                    else
                        _with1.AppendLine(" NHA.DEN_NO ASC ");
                }
                else
                {
                    // Without log data the ORDER BY is appended straight after sqlSELECT, whose
                    // TOP, if any, then takes the first rows in this sort order.
                    _with1.Length = 0;
                    _with1.AppendLine(sqlSELECT);
                    _with1.AppendLine("ORDER BY ");
                    if (radSortField_DenYmd.Checked)
                    {
                        if (radSortOrder_Desc.Checked)
                            _with1.AppendLine(" NH.DEN_YMD DESC, NH.DEN_NO DESC ");
                        else
                            _with1.AppendLine(" NH.DEN_YMD ASC, NH.DEN_NO ASC ");
                    }
                    else if (radSortField_ChgYmd.Checked)
                    {
                        if (radSortOrder_Desc.Checked)
                            _with1.AppendLine(" NH.CHG_YMD DESC, NH.DATA_NO DESC ");
                        else
                            _with1.AppendLine(" NH.CHG_YMD ASC, NH.DATA_NO ASC ");
                    }
                    else if (radSortOrder_Desc.Checked)
                        _with1.AppendLine(" NH.DEN_NO DESC ");
                    else
                        _with1.AppendLine(" NH.DEN_NO ASC ");
                }
                PO_Sql = _with1.ToString();

                // 0 is set only after PO_Sql holds the complete statement.
                func_ret = 0;
            }
            catch (Exception ex)
            {
                // GetFrame(0) of a StackTrace created here names this method, not the frame where
                // the exception arose, so the message gives the exception text plus this class and
                // method name.
                var StackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + StackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + StackFrame.GetMethod().Name;
            }
            return func_ret;
        }

        #endregion

        #region '// 後処理

        // *********************************************
        // 選択したデータを取得する
        // *********************************************

        private void SelectData()
        {
            // strMsg stays empty unless the catch fills it, and the finally block shows a warning
            // only in that case.
            string strMsg = "";
            FK03Nyk.gtypFK03Nyk stcFk03Nyk = default;

            // SelLst is cleared before any check, so an early return leaves it empty and
            // IsSelected unchanged.
            try
            {
                // 対象一覧を空にする
                FK03Nyk.m_SansyoInfo.SelLst.Clear();

                // 複数選択可能な場合
                if (m_InitialCond.CanMultiSelect)
                {
                    // 検索結果が0件か、
                    // 選択が行われなかった場合、
                    // 終了する
                    if (m_ds == null || m_ds.Tables.Count == 0 ||
                        m_ds.Tables[0].Rows.Count == 0 || spd1_Main.SelectionCount == 0)
                    {
                        // When there is no result set or no selection, nothing is added and the
                        // form stays open.
                        return;
                    }

                    // 選択状態を取得
                    var selectedItems = spd1_Main.GetSelections();

                    // 選択状態ごとループ
                    for (int i = 0, loopTo = selectedItems.Length - 1; i <= loopTo; i++)
                    {
                        // Each selection is a block that starts at Row and spans RowCount rows;
                        // for Row 2 and RowCount 3 the inner loop reads rows 2, 3 and 4.
                        var selectedItem = selectedItems[i];
                        // 選択されている行ごとにループ
                        for (int j = selectedItem.Row, loopTo1 = selectedItem.Row + selectedItem.RowCount - 1; j <= loopTo1; j++)
                        {
                            // The grid row index is used directly as the index into
                            // m_ds.Tables[0], so this depends on the grid showing the table's rows
                            // in the same order. A row covered by more than one selection block is
                            // added once per block.
                            var dr = m_ds.Tables[0].Rows[j];
                            // SetToStruct fills stcFk03Nyk from the data row before it is added to
                            // the list.
                            FK03Nyk.SetToStruct(ref dr, ref stcFk03Nyk);
                            // 対象一覧に追加
                            FK03Nyk.m_SansyoInfo.SelLst.Add(stcFk03Nyk);
                        }
                    }
                }
                // 単数選択の場合
                else
                {
                    // 検索結果が0件か、
                    // 選択が行われなかった場合、
                    // 終了する
                    if (m_ds == null || m_ds.Tables.Count == 0 ||
                        m_ds.Tables[0].Rows.Count == 0 || spd1_Main.ActiveRowIndex < 0)
                    {
                        // An ActiveRowIndex below 0 means there is no active row, so nothing is
                        // taken.
                        return;
                    }

                    // 選択行のデータ行を取得し、
                    // 構造体に格納
                    var selectedRow = m_ds.Tables[0].Rows[spd1_Main.ActiveRowIndex];
                    FK03Nyk.SetToStruct(ref selectedRow, ref stcFk03Nyk);
                    // 対象一覧に追加
                    FK03Nyk.m_SansyoInfo.SelLst.Add(stcFk03Nyk);
                }

                // 検索結果一覧が0でない(処理対象データがある)場合は画面を閉じる
                if (FK03Nyk.m_SansyoInfo.SelLst.Count > 0)
                {
                    // IsSelected is set and the form closes only when at least one row was
                    // collected; otherwise the search form stays open.
                    FK03Nyk.m_SansyoInfo.IsSelected = true;
                    Close();    // 画面を閉じる
                }

                // The finally block still runs after this return, but strMsg is empty, so no
                // message appears.
                return;
            }
            catch (Exception ex)
            {
                // As in MakeSqlRead, frame 0 names SelectData itself, so the message carries the
                // exception text with this class and method.
                var StackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
                strMsg = ex.Message + "\r\n\r\n" + StackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + StackFrame.GetMethod().Name;
            }
            finally
            {
                if (!string.IsNullOrEmpty(strMsg))
                {
                    // C_GAMEN_NAME is used as the caption of the warning box.
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        #endregion

    }
}

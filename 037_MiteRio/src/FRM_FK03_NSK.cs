/*
 * Builds the text of a search query for this form from its filter controls and hands it back to
 * the caller together with a status code and an error message. The filters become one WHERE
 * fragment that is placed under a SELECT over the live header table and its name lookups. When the
 * log radio button is checked, a second SELECT over the log tables repeats the same filters, and
 * both are joined with UNION ALL inside an outer query. A sort clause picked from the sort radio
 * buttons then finishes the text. The company code in FK01.gstrKaiCd limits every table that takes
 * part, and the row cap in FK01.gunyDEN_SEARCH_TOP limits the result.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Text;

namespace MiteRio
{
    public partial class FRM_FK03_NSK : System.Windows.Forms.Form
    {


        /// <summary>
        /// Returns 0 and sets PO_Sql when the query was built. On any exception it returns -255,
        /// leaves PO_Sql empty and puts the message, the declaring type and this method's name into
        /// PO_ErrMsg. The method only builds text: it runs nothing and changes no control.
        /// </summary>
        private int MakeSqlRead(ref string PO_Sql, ref string PO_ErrMsg)
        {
            // One builder is used for every stage. Each stage sets Length to 0 and reads the
            // result out with ToString before the next stage starts, so text from one stage never
            // leaks into another.
            var SB = new StringBuilder();
            // Stays -255 unless the last step of the try block runs, so the caller gets a failure
            // code whenever building stops early.
            int fncRet = -255;
            string wstrSQL1;
            string wstrSQL2;
            bool wflgCondBD;

            try
            {
                // Both outputs are cleared first, so a failed call never hands back text from an
                // earlier call.
                PO_Sql = "";
                PO_ErrMsg = "";

                // マスターパターンのSQL作成
                SB.Length = 0;

                // An empty or blank box adds no condition. Both bounds are inclusive and are
                // compared as quoted strings, so a From date alone leaves the range open at the
                // top, and a To date alone leaves it open at the bottom.
                if (Strings.Trim(txtInYmd_Fr.Text) != "")
                    SB.AppendLine(" NSH.IN_YMD >= '" + SqlText(txtInYmd_Fr.Text) + "' AND ");

                if (Strings.Trim(txtInYmd_To.Text) != "")
                    SB.AppendLine(" NSH.IN_YMD <= '" + SqlText(txtInYmd_To.Text) + "' AND ");

                if (Strings.Trim(txtOutYmd_Fr.Text) != "")
                    SB.AppendLine(" NSH.OUT_YMD >= '" + SqlText(txtOutYmd_Fr.Text) + "' AND ");

                if (Strings.Trim(txtOutYmd_To.Text) != "")
                    SB.AppendLine(" NSH.OUT_YMD <= '" + SqlText(txtOutYmd_To.Text) + "' AND ");

                // Code fields are trimmed before they are quoted, so a code typed with trailing
                // spaces still gets an exact match.
                if (Strings.Trim(txtNyuSoukoCd.Text) != "")
                    SB.AppendLine(" NSH.NYUSOUKO_CD = '" + SqlText(Strings.Trim(txtNyuSoukoCd.Text)) + "' AND ");

                if (Strings.Trim(txtSyuSoukoCd.Text) != "")
                    SB.AppendLine(" NSH.SYUSOUKO_CD = '" + SqlText(Strings.Trim(txtSyuSoukoCd.Text)) + "' AND ");

                // The text is turned into an integer and then back into text, so the slip number
                // goes in as a bare number with no quotes. For example, "007" becomes 7. Text that
                // is not a number makes the conversion throw, and the catch block then returns
                // -255.
                if (txtDenNo_Fr.Text != "")
                    SB.AppendLine(" NSH.DEN_NO >= " + Conversions.ToString(Conversions.ToInteger(txtDenNo_Fr.Text)) + " AND ");

                if (txtDenNo_To.Text != "")
                    SB.AppendLine(" NSH.DEN_NO <= " + Conversions.ToString(Conversions.ToInteger(txtDenNo_To.Text)) + " AND ");

                // Index 0 adds no condition. For any other entry, the code in the selected item's
                // Tag is matched exactly.
                if (cboNskKbn.SelectedIndex > 0)
                    SB.AppendLine(" NSH.DENKU_CD = '" + Strings.Trim(Conversions.ToString(cboNskKbn.SelectedItem.Tag)) + "' AND ");

                if (Strings.Trim(txtDenYmd_Fr.Text) != "")
                    SB.AppendLine(" NSH.DEN_YMD >= '" + SqlText(txtDenYmd_Fr.Text) + "' AND ");

                if (Strings.Trim(txtDenYmd_To.Text) != "")
                    SB.AppendLine(" NSH.DEN_YMD <= '" + SqlText(txtDenYmd_To.Text) + "' AND ");

                // The typed date is put into slash form and given a midnight time, so every change
                // made on that day or later passes the filter.
                if (Strings.Trim(txtLastChgYmd_Fr.Text) != "")
                    SB.AppendLine(" NSH.CHG_YMD >= '" + Com06.ToYMDFormat(txtLastChgYmd_Fr.Text, Com06.FORMAT_DATE_TYPE.SLASH_YMD) + " 00:00:00' AND ");

                if (cboJigyou.SelectedIndex > 0)
                    SB.AppendLine(" NSH.JIGYOU_CD = '" + Strings.Trim(Conversions.ToString(cboJigyou.SelectedItem.Tag)) + "' AND ");

                if (Strings.Trim(txtBukaCd.Text) != "")
                    SB.AppendLine(" NSH.BUKA_CD = '" + SqlText(Strings.Trim(txtBukaCd.Text)) + "' AND ");

                if (Strings.Trim(txtTanCd.Text) != "")
                    SB.AppendLine(" NSH.TAN_CD = '" + SqlText(Strings.Trim(txtTanCd.Text)) + "' AND ");

                // Each side is lowercased, so the match ignores case, and the text is wrapped in %
                // so it can match anywhere in the field. The two columns are joined with OR inside
                // brackets so that OR cannot bind to the AND conditions around it.
                if (Strings.Trim(txtTekiNm_Like.Text) != "")
                    SB.AppendLine(
                    " (LOWER(NSH.TEKI_NM1) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtTekiNm_Like.Text), false) + "%')" +
                    "  OR LOWER(NSH.TEKI_NM2) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtTekiNm_Like.Text), false) + "%')) AND ");

                // Set to true by every condition that names a line-table column (NSB) or an
                // item-master column (HN). The FROM stages read it to decide whether those two
                // joins are added, because without the joins these aliases would not exist in the
                // query.
                wflgCondBD = false;
                if (Strings.Trim(txtBikou_Like.Text) != "")
                {
                    SB.AppendLine(
                        " (LOWER(NSB.BIKOU) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtBikou_Like.Text), false) + "%') OR ");
                    SB.AppendLine(
                        "  LOWER(NSB.BIKOU2) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtBikou_Like.Text), false) + "%')) AND ");
                    wflgCondBD = true;
                }

                if (Strings.Trim(txtHinCd.Text) != "")
                {
                    SB.AppendLine(" NSB.HIN_CD = '" + SqlText(Strings.Trim(txtHinCd.Text)) + "' AND ");
                    wflgCondBD = true;
                }

                if (Strings.Trim(txtHinNm_Like.Text) != "")
                {
                    SB.AppendLine(
                    " (LOWER(NSB.HIN_NM1) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtHinNm_Like.Text), false) + "%')" +
                    "  OR LOWER(NSB.KIKAKU) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtHinNm_Like.Text), false) + "%')) AND ");
                    wflgCondBD = true;
                }

                // HN is the item master. It only becomes available through the line-table join, so
                // this condition also needs that join to be added.
                if (Strings.Trim(txtHinBnrCd1.Text) != "")
                {
                    SB.AppendLine(" HN.HIN_BNR_CD1 = '" + SqlText(Strings.Trim(txtHinBnrCd1.Text)) + "' AND ");
                    wflgCondBD = true;
                }

                if (Strings.Trim(txtLotNo.Text) != "")
                {
                    SB.AppendLine(" NSB.LOT_NO = '" + SqlText(Strings.Trim(txtLotNo.Text)) + "' AND ");
                    wflgCondBD = true;
                }

                if (Strings.Trim(txtLotRenban.Text) != "")
                {
                    // The trimmed text is converted to an integer in the same way as the slip
                    // number, so it goes in without quotes.
                    SB.AppendLine(" NSB.LOT_RENBAN = " + Conversions.ToString(Conversions.ToInteger(Strings.Trim(txtLotRenban.Text))) + " AND ");
                    wflgCondBD = true;
                }

                // Comparing with true picks whichever check radio button is selected. When neither
                // is checked, no CHECK_MK condition is added and the joins stay as they are.
                var iChecked = true;
                if (iChecked == radCheckMk_On.Checked)
                {
                    SB.AppendLine(" NSB.CHECK_MK = 1 AND ");
                    wflgCondBD = true;
                }
                else if (iChecked == radCheckMk_Off.Checked)
                {
                    SB.AppendLine(" NSB.CHECK_MK = 0 AND ");
                    wflgCondBD = true;
                }

                if (Strings.Trim(txtInpmanCd.Text) != "")
                    SB.AppendLine(" NSH.INPMAN = '" + SqlText(Strings.Trim(txtInpmanCd.Text)) + "' AND ");

                // The company condition always comes last and has no trailing AND. Every optional
                // condition before it ends in AND, so any mix of filters, including none at all,
                // still gives a valid chain.
                SB.AppendLine(" NSH.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");

                // At this point wstrSQL1 holds only the WHERE fragment. It is placed after WHERE
                // in the next stage.
                wstrSQL1 = SB.ToString();



                // 最大表示件数
                SB.Length = 0;
                // The row cap is left out when the cap is 0. It is also left out when log rows are
                // included, because then the outer UNION query applies the cap to the combined
                // rows.
                if (FK01.gunyDEN_SEARCH_TOP == 0 || radLogData_Include.Checked == true)
                {
                    SB.AppendLine(" SELECT DISTINCT ");
                }
                else
                {
                    SB.AppendLine(" SELECT DISTINCT TOP " + Conversions.ToString(FK01.gunyDEN_SEARCH_TOP) + " ");
                }
                SB.AppendLine(" NSH.KAISYA_CD, ");
                SB.AppendLine(" NSH.DATA_NO, ");
                SB.AppendLine(" NSH.SETL_YMD, ");
                SB.AppendLine(" NSH.MON_SIMYMD, ");
                SB.AppendLine(" NSH.DEN_YMD, ");
                SB.AppendLine(" NSH.OUT_YMD, ");
                // Turns an eight-character value into a display form with slashes. For example,
                // 'abcdefgh' becomes 'abcd/ef/gh'.
                SB.AppendLine(" (SUBSTRING(NSH.OUT_YMD, 1, 4) + '/' + ");
                SB.AppendLine("  SUBSTRING(NSH.OUT_YMD, 5, 2) + '/' + ");
                SB.AppendLine("  SUBSTRING(NSH.OUT_YMD, 7, 2)) AS OUT_YMD_Dsp, ");
                SB.AppendLine(" NSH.IN_YMD, ");
                SB.AppendLine(" (SUBSTRING(NSH.IN_YMD, 1, 4) + '/' + ");
                SB.AppendLine("  SUBSTRING(NSH.IN_YMD, 5, 2) + '/' + ");
                SB.AppendLine("  SUBSTRING(NSH.IN_YMD, 7, 2)) AS IN_YMD_Dsp, ");
                SB.AppendLine(" NSH.DEN_NO, ");
                SB.AppendLine(" NSH.DENKU_CD, ");
                SB.AppendLine(" NSH.SYUSOUKO_CD, ");
                SB.AppendLine(" NSH.NYUSOUKO_CD, ");
                SB.AppendLine(" NSH.IDOSOUKO_CD, ");
                SB.AppendLine(" NSH.TAN_CD, ");
                SB.AppendLine(" NSH.BUKA_CD, ");
                SB.AppendLine(" NSH.JIGYOU_CD, ");
                SB.AppendLine(" NSH.TEKI_CD, ");
                SB.AppendLine(" NSH.TEKI_NM1, ");
                SB.AppendLine(" NSH.TEKI_NM2, ");
                SB.AppendLine(" NSH.SYOUNIN, ");
                SB.AppendLine(" NSH.CHECK_FL, ");
                SB.AppendLine(" NSH.DENH_FL, ");
                SB.AppendLine(" NSH.LINE_CNT, ");
                SB.AppendLine(" NSH.TOTAL_KIN AS DENPYO_KIN, ");
                SB.AppendLine(" NSH.TRK_YMD, ");
                SB.AppendLine(" NSH.MNT_YMD, ");
                SB.AppendLine(" NSH.CHG_YMD, ");
                SB.AppendLine(" NSH.INPMAN, ");
                SB.AppendLine(" NSH.CNTER, ");
                // Live rows get a fixed LOG_FL of 0 and an open-box mark. Without these two
                // columns the list would not line up with the log SELECT, which reads LOG_FL from
                // its own table.
                SB.AppendLine(" 0 AS LOG_FL, ");
                SB.AppendLine(" '□' AS LOG_FL_Dsp, ");

                // Each name lookup is a LEFT JOIN with ISNULL, so a header whose code has no
                // master row still appears, with an empty name instead of NULL.
                SB.AppendLine(" ISNULL(DK.DENKU_RM, '') AS DENKU_RM, ");
                SB.AppendLine(" ISNULL(SK1.SOUKO_NM, '') AS NYUSOUKO_RM, ");
                SB.AppendLine(" ISNULL(SK1.JIGYOU_CD, '') AS NYUSOUKO_JIGYOU_CD, ");
                SB.AppendLine(" ISNULL(SK2.SOUKO_NM, '') AS SYUSOUKO_RM, ");
                SB.AppendLine(" ISNULL(SK2.JIGYOU_CD, '') AS SYUSOUKO_JIGYOU_CD, ");
                SB.AppendLine(" ISNULL(SK3.SOUKO_NM, '') AS IDOSOUKO_RM, ");
                SB.AppendLine(" ISNULL(TN1.TAN_RM, '') AS TAN_RM, ");
                SB.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ");
                SB.AppendLine(" ISNULL(TN2.TAN_RM, '') AS INPMAN_RM ");
                SB.AppendLine("FROM ");
                SB.AppendLine(" D41_NYUSYU_HD AS NSH ");
                // The line join can give one row per line of a slip. Only header columns are
                // selected, so DISTINCT folds those rows back into one per header. Because the
                // line filters are in WHERE, a header stays in the result only if at least one of
                // its lines passes all of them.
                if (wflgCondBD)
                {
                    SB.AppendLine(" LEFT JOIN D42_NYUSYU_BD AS NSB ON ");
                    SB.AppendLine("   NSB.DATA_NO = NSH.DATA_NO AND ");
                    // The company code is also part of every join condition, so a master row from
                    // another company that shares the same code cannot be matched.
                    SB.AppendLine("   NSB.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                    SB.AppendLine(" LEFT JOIN M52_HIN AS HN ON ");
                    SB.AppendLine("   HN.HIN_CD = NSB.HIN_CD AND ");
                    SB.AppendLine("   HN.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                }
                SB.AppendLine(" LEFT JOIN C06_DENKU AS DK ON ");
                SB.AppendLine("   DK.DENKU_CD = NSH.DENKU_CD AND ");
                SB.AppendLine("   DK.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                SB.AppendLine(" LEFT JOIN M50_SOUKO AS SK1 ON ");
                SB.AppendLine("   SK1.SOUKO_CD = NSH.NYUSOUKO_CD AND ");
                SB.AppendLine("   SK1.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                SB.AppendLine(" LEFT JOIN M50_SOUKO AS SK2 ON ");
                SB.AppendLine("   SK2.SOUKO_CD = NSH.SYUSOUKO_CD AND ");
                SB.AppendLine("   SK2.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                SB.AppendLine(" LEFT JOIN M50_SOUKO AS SK3 ON ");
                SB.AppendLine("   SK3.SOUKO_CD = NSH.IDOSOUKO_CD AND ");
                SB.AppendLine("   SK3.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                SB.AppendLine(" LEFT JOIN M29_TANTO AS TN1 ON ");
                SB.AppendLine("   TN1.TAN_CD = NSH.TAN_CD AND ");
                SB.AppendLine("   TN1.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                SB.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ");
                SB.AppendLine("   JG.JIGYOU_CD = NSH.JIGYOU_CD AND ");
                SB.AppendLine("   JG.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                SB.AppendLine(" LEFT JOIN M29_TANTO AS TN2 ON ");
                SB.AppendLine("   TN2.TAN_CD = NSH.INPMAN AND ");
                SB.AppendLine("   TN2.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");

                // The fragment built earlier follows WHERE as it is, so each filter applies only
                // to the live tables here.
                SB.AppendLine("WHERE ");
                SB.AppendLine(wstrSQL1);

                // wstrSQL1 now holds the full live-data SELECT. It is either used on its own or
                // wrapped in the UNION.
                wstrSQL1 = SB.ToString();



                // 履歴データパターンのSQL作成
                if (radLogData_Include.Checked == true)
                {
                    // Only built when log rows are included. In every other case wstrSQL2 is left
                    // empty and is not used.
                    SB.Length = 0;

                    // 日付条件等は、実データの方を適用する
                    SB.AppendLine("SELECT DISTINCT ");
                    // This column list must match the live SELECT in count, order and type,
                    // because UNION ALL pairs columns by position.
                    SB.AppendLine(" NSHL.KAISYA_CD, ");
                    SB.AppendLine(" NSHL.DATA_NO, ");
                    SB.AppendLine(" NSHL.SETL_YMD, ");
                    SB.AppendLine(" NSHL.MON_SIMYMD, ");
                    SB.AppendLine(" NSHL.DEN_YMD, ");
                    SB.AppendLine(" NSHL.OUT_YMD, ");
                    SB.AppendLine(" (SUBSTRING(NSHL.OUT_YMD, 1, 4) + '/' + ");
                    SB.AppendLine("  SUBSTRING(NSHL.OUT_YMD, 5, 2) + '/' + ");
                    SB.AppendLine("  SUBSTRING(NSHL.OUT_YMD, 7, 2)) AS OUT_YMD_Dsp, ");
                    SB.AppendLine(" NSHL.IN_YMD, ");
                    SB.AppendLine(" (SUBSTRING(NSHL.IN_YMD, 1, 4) + '/' + ");
                    SB.AppendLine("  SUBSTRING(NSHL.IN_YMD, 5, 2) + '/' + ");
                    SB.AppendLine("  SUBSTRING(NSHL.IN_YMD, 7, 2)) AS IN_YMD_Dsp, ");
                    SB.AppendLine(" NSHL.DEN_NO, ");
                    SB.AppendLine(" NSHL.DENKU_CD, ");
                    SB.AppendLine(" NSHL.SYUSOUKO_CD, ");
                    SB.AppendLine(" NSHL.NYUSOUKO_CD, ");
                    SB.AppendLine(" NSHL.IDOSOUKO_CD, ");
                    SB.AppendLine(" NSHL.TAN_CD, ");
                    SB.AppendLine(" NSHL.BUKA_CD, ");
                    SB.AppendLine(" NSHL.JIGYOU_CD, ");
                    SB.AppendLine(" NSHL.TEKI_CD, ");
                    SB.AppendLine(" NSHL.TEKI_NM1, ");
                    SB.AppendLine(" NSHL.TEKI_NM2, ");
                    SB.AppendLine(" NSHL.SYOUNIN, ");
                    SB.AppendLine(" NSHL.CHECK_FL, ");
                    SB.AppendLine(" NSHL.DENH_FL, ");
                    SB.AppendLine(" NSHL.LINE_CNT, ");
                    SB.AppendLine(" NSHL.TOTAL_KIN AS DENPYO_KIN, ");
                    SB.AppendLine(" NSHL.TRK_YMD, ");
                    SB.AppendLine(" NSHL.MNT_YMD, ");
                    SB.AppendLine(" NSHL.CHG_YMD, ");
                    SB.AppendLine(" NSHL.INPMAN, ");
                    SB.AppendLine(" NSHL.CNTER, ");
                    // Here LOG_FL comes from the log row itself, and the mark becomes a filled box
                    // so these rows can be told apart from live rows.
                    SB.AppendLine(" NSHL.LOG_FL, ");
                    SB.AppendLine(" '■' AS LOG_FL_Dsp, ");

                    SB.AppendLine(" ISNULL(DK.DENKU_RM, '') AS DENKU_RM, ");
                    SB.AppendLine(" ISNULL(SK1.SOUKO_NM, '') AS NYUSOUKO_RM, ");
                    SB.AppendLine(" ISNULL(SK1.JIGYOU_CD, '') AS NYUSOUKO_JIGYOU_CD, ");
                    SB.AppendLine(" ISNULL(SK2.SOUKO_NM, '') AS SYUSOUKO_RM, ");
                    SB.AppendLine(" ISNULL(SK2.JIGYOU_CD, '') AS SYUSOUKO_JIGYOU_CD, ");
                    SB.AppendLine(" ISNULL(SK3.SOUKO_NM, '') AS IDOSOUKO_RM, ");
                    SB.AppendLine(" ISNULL(TN1.TAN_RM, '') AS TAN_RM, ");
                    SB.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ");
                    SB.AppendLine(" ISNULL(TN2.TAN_RM, '') AS INPMAN_RM ");
                    SB.AppendLine("FROM ");
                    // Header log table, with the same lookup joins as the live query but keyed on
                    // the NSHL columns.
                    SB.AppendLine(" DR41_NYUSYU_HD_LOG AS NSHL ");
                    if (wflgCondBD)
                    {
                        SB.AppendLine(" LEFT JOIN DR42_NYUSYU_BD_LOG AS NSBL ON ");
                        SB.AppendLine("   NSBL.DATA_NO = NSHL.DATA_NO AND ");
                        // The lines are also matched on MNT_YMD, so each log header is joined only
                        // with the lines of the same logged state and not with lines from other
                        // log entries for the same DATA_NO.
                        SB.AppendLine("   NSBL.MNT_YMD = NSHL.MNT_YMD AND ");
                        SB.AppendLine("   NSBL.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                        SB.AppendLine(" LEFT JOIN M52_HIN AS HN ON ");
                        SB.AppendLine("   HN.HIN_CD = NSBL.HIN_CD AND ");
                        SB.AppendLine("   HN.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                    }
                    SB.AppendLine(" LEFT JOIN C06_DENKU AS DK ON ");
                    SB.AppendLine("   DK.DENKU_CD = NSHL.DENKU_CD AND ");
                    SB.AppendLine("   DK.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                    SB.AppendLine(" LEFT JOIN M50_SOUKO AS SK1 ON ");
                    SB.AppendLine("   SK1.SOUKO_CD = NSHL.NYUSOUKO_CD AND ");
                    SB.AppendLine("   SK1.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                    SB.AppendLine(" LEFT JOIN M50_SOUKO AS SK2 ON ");
                    SB.AppendLine("   SK2.SOUKO_CD = NSHL.SYUSOUKO_CD AND ");
                    SB.AppendLine("   SK2.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                    SB.AppendLine(" LEFT JOIN M50_SOUKO AS SK3 ON ");
                    SB.AppendLine("   SK3.SOUKO_CD = NSHL.IDOSOUKO_CD AND ");
                    SB.AppendLine("   SK3.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");
                    SB.AppendLine(" LEFT JOIN M29_TANTO AS TN1 ON ");
                    SB.AppendLine("   TN1.TAN_CD = NSHL.TAN_CD AND ");
                    SB.AppendLine("   TN1.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                    SB.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ");
                    SB.AppendLine("   JG.JIGYOU_CD = NSHL.JIGYOU_CD AND ");
                    SB.AppendLine("   JG.KAISYA_CD  = '" + FK01.gstrKaiCd + "' ");
                    SB.AppendLine(" LEFT JOIN M29_TANTO AS TN2 ON ");
                    SB.AppendLine("   TN2.TAN_CD = NSHL.INPMAN AND ");
                    SB.AppendLine("   TN2.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");

                    SB.AppendLine("WHERE ");
                    // Only log rows whose LOG_FL equals Com06.LogFilter.onlyDelete are added to
                    // the live data.
                    SB.AppendLine(" NSHL.LOG_FL = " + Conversions.ToString(Com06.LogFilter.onlyDelete) + " AND ");
                    // The filters below repeat the master pattern one for one against the log
                    // aliases. Any filter added to or changed in one pattern must also be made in
                    // the other, or the two halves of the UNION will select by different rules.
                    if (Strings.Trim(txtInYmd_Fr.Text) != "")
                        SB.AppendLine(" NSHL.IN_YMD >= '" + SqlText(txtInYmd_Fr.Text) + "' AND ");

                    if (Strings.Trim(txtInYmd_To.Text) != "")
                        SB.AppendLine(" NSHL.IN_YMD <= '" + SqlText(txtInYmd_To.Text) + "' AND ");

                    if (Strings.Trim(txtOutYmd_Fr.Text) != "")
                        SB.AppendLine(" NSHL.OUT_YMD >= '" + SqlText(txtOutYmd_Fr.Text) + "' AND ");

                    if (Strings.Trim(txtOutYmd_To.Text) != "")
                        SB.AppendLine(" NSHL.OUT_YMD <= '" + SqlText(txtOutYmd_To.Text) + "' AND ");

                    if (Strings.Trim(txtNyuSoukoCd.Text) != "")
                        SB.AppendLine(" NSHL.NYUSOUKO_CD = '" + SqlText(Strings.Trim(txtNyuSoukoCd.Text)) + "' AND ");

                    if (Strings.Trim(txtSyuSoukoCd.Text) != "")
                        SB.AppendLine(" NSHL.SYUSOUKO_CD = '" + SqlText(Strings.Trim(txtSyuSoukoCd.Text)) + "' AND ");

                    if (txtDenNo_Fr.Text != "")
                        SB.AppendLine(" NSHL.DEN_NO >= " + Conversions.ToString(Conversions.ToInteger(txtDenNo_Fr.Text)) + " AND ");

                    if (txtDenNo_To.Text != "")
                        SB.AppendLine(" NSHL.DEN_NO <= " + Conversions.ToString(Conversions.ToInteger(txtDenNo_To.Text)) + " AND ");

                    if (cboNskKbn.SelectedIndex > 0)
                        SB.AppendLine(" NSHL.DENKU_CD = '" + Strings.Trim(Conversions.ToString(cboNskKbn.SelectedItem.Tag)) + "' AND ");

                    if (Strings.Trim(txtDenYmd_Fr.Text) != "")
                        SB.AppendLine(" NSHL.DEN_YMD >= '" + SqlText(txtDenYmd_Fr.Text) + "' AND ");

                    if (Strings.Trim(txtDenYmd_To.Text) != "")
                        SB.AppendLine(" NSHL.DEN_YMD <= '" + SqlText(txtDenYmd_To.Text) + "' AND ");

                    if (Strings.Trim(txtLastChgYmd_Fr.Text) != "")
                        SB.AppendLine(" NSHL.CHG_YMD >= '" + Com06.ToYMDFormat(txtLastChgYmd_Fr.Text, Com06.FORMAT_DATE_TYPE.SLASH_YMD) + " 00:00:00' AND ");

                    if (cboJigyou.SelectedIndex > 0)
                        SB.AppendLine(" NSHL.JIGYOU_CD = '" + Strings.Trim(Conversions.ToString(cboJigyou.SelectedItem.Tag)) + "' AND ");

                    if (Strings.Trim(txtBukaCd.Text) != "")
                        SB.AppendLine(" NSHL.BUKA_CD = '" + SqlText(Strings.Trim(txtBukaCd.Text)) + "' AND ");

                    if (Strings.Trim(txtTanCd.Text) != "")
                        SB.AppendLine(" NSHL.TAN_CD = '" + SqlText(Strings.Trim(txtTanCd.Text)) + "' AND ");

                    if (Strings.Trim(txtTekiNm_Like.Text) != "")
                        SB.AppendLine(
                        " (LOWER(NSHL.TEKI_NM1) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtTekiNm_Like.Text), false) + "%')" +
                        "  OR LOWER(NSHL.TEKI_NM2) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtTekiNm_Like.Text), false) + "%')) AND ");

                    // These NSBL and HN conditions come from the same inputs that set wflgCondBD,
                    // so the log line join and the item-master join are already in place whenever
                    // these conditions appear.
                    if (Strings.Trim(txtBikou_Like.Text) != "")
                    {
                        SB.AppendLine(
                            " (LOWER(NSBL.BIKOU) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtBikou_Like.Text), false) + "%') OR ");
                        SB.AppendLine(
                            "  LOWER(NSBL.BIKOU2) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtBikou_Like.Text), false) + "%')) AND ");
                    }

                    if (Strings.Trim(txtHinCd.Text) != "")
                    {
                        SB.AppendLine(" NSBL.HIN_CD = '" + SqlText(Strings.Trim(txtHinCd.Text)) + "' AND ");
                    }

                    if (Strings.Trim(txtHinNm_Like.Text) != "")
                    {
                        SB.AppendLine(
                        " (LOWER(NSBL.HIN_NM1) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtHinNm_Like.Text), false) + "%')" +
                        "  OR LOWER(NSBL.KIKAKU) LIKE LOWER('%" + Com06.Com06_ForSql(Strings.Trim(txtHinNm_Like.Text), false) + "%')) AND ");
                    }

                    if (Strings.Trim(txtHinBnrCd1.Text) != "")
                    {
                        SB.AppendLine(" HN.HIN_BNR_CD1 = '" + SqlText(Strings.Trim(txtHinBnrCd1.Text)) + "' AND ");
                    }

                    if (Strings.Trim(txtLotNo.Text) != "")
                    {
                        SB.AppendLine(" NSBL.LOT_NO = '" + SqlText(Strings.Trim(txtLotNo.Text)) + "' AND ");
                    }

                    if (Strings.Trim(txtLotRenban.Text) != "")
                    {
                        SB.AppendLine(" NSBL.LOT_RENBAN = " + Conversions.ToString(Conversions.ToInteger(Strings.Trim(txtLotRenban.Text))) + " AND ");
                    }

                    // Reset before reuse, so the log pattern makes the same check-mark choice as
                    // the master pattern.
                    iChecked = true;
                    if (iChecked == radCheckMk_On.Checked)
                    {
                        SB.AppendLine(" NSBL.CHECK_MK = 1 AND ");
                    }
                    else if (iChecked == radCheckMk_Off.Checked)
                    {
                        SB.AppendLine(" NSBL.CHECK_MK = 0 AND ");
                    }

                    if (Strings.Trim(txtInpmanCd.Text) != "")
                        SB.AppendLine(" NSHL.INPMAN = '" + SqlText(Strings.Trim(txtInpmanCd.Text)) + "' AND ");

                    // The company condition is last here too, which closes the AND chain.
                    SB.AppendLine(" NSHL.KAISYA_CD = '" + FK01.gstrKaiCd + "' ");

                    // wstrSQL2 now holds the full log-data SELECT that goes into the UNION.
                    wstrSQL2 = SB.ToString();
                }
                else
                {
                    wstrSQL2 = "";
                }



                // ORDER BYのためにデータパターンのSQL作成
                if (radLogData_Include.Checked == true)
                {
                    SB.Length = 0;

                    // The cap is placed on the outer query, so it limits the combined live and log
                    // rows. Because the sort below belongs to this same outer query, the cap keeps
                    // the first rows in the chosen order.
                    if (FK01.gunyDEN_SEARCH_TOP == 0)
                    {
                        SB.AppendLine(" SELECT DISTINCT ");
                    }
                    else
                    {
                        SB.AppendLine(" SELECT DISTINCT TOP " + Conversions.ToString(FK01.gunyDEN_SEARCH_TOP) + " ");
                    }
                    // NSHA.* passes on the shared column list of both halves, so the sort columns
                    // below can be used through the NSHA alias.
                    SB.AppendLine(" NSHA.* ");
                    SB.AppendLine("FROM ");
                    SB.AppendLine(" (");
                    SB.AppendLine("(" + wstrSQL1 + ")");
                    // UNION ALL keeps both halves as they are. The outer DISTINCT then removes any
                    // rows that repeat exactly.
                    SB.AppendLine(" UNION ALL ");
                    SB.AppendLine("(" + wstrSQL2 + ")");
                    SB.AppendLine(" ) AS NSHA ");
                }
                else
                {
                    SB.Length = 0;
                    // Without log rows the live SELECT is used on its own. Its own TOP, if any,
                    // was already added in the master stage.
                    SB.AppendLine(wstrSQL1);
                }



                // ORDER BY
                SB.AppendLine("ORDER BY ");

                // 並び順：伝票日付／最終更新日付
                if (radSortField_DenYmd.Checked == true)
                {

                    // 降順
                    if (radSortOrder_Desc.Checked == true)
                    {
                        // Every sort branch picks its alias in the same way: NSHA when the query
                        // is wrapped in the UNION, and NSH otherwise. Outside the wrapper, the
                        // inner alias cannot be seen.
                        if (radLogData_Include.Checked == true)
                        {
                            SB.AppendLine(" NSHA.DEN_YMD DESC, NSHA.DEN_NO DESC ");
                        }
                        else
                        {
                            SB.AppendLine(" NSH.DEN_YMD DESC, NSH.DEN_NO DESC ");
                        }
                    }
                    // 昇順
                    else
                    {
                        if (radLogData_Include.Checked == true)
                        {
                            SB.AppendLine(" NSHA.DEN_YMD ASC, NSHA.DEN_NO ASC ");
                        }
                        else
                        {
                            SB.AppendLine(" NSH.DEN_YMD ASC, NSH.DEN_NO ASC ");
                        }
                    }
                }
                else if (radSortField_ChgYmd.Checked == true)
                {

                    // 降順
                    if (radSortOrder_Desc.Checked == true)
                    {
                        if (radLogData_Include.Checked == true)
                        {
                            // DATA_NO breaks ties between rows that have the same change time, so
                            // the order stays the same from one search to the next.
                            SB.AppendLine(" NSHA.CHG_YMD DESC, NSHA.DATA_NO DESC ");
                        }
                        else
                        {
                            SB.AppendLine(" NSH.CHG_YMD DESC, NSH.DATA_NO DESC ");
                        }
                    }
                    // 昇順
                    else
                    {
                        if (radLogData_Include.Checked == true)
                        {
                            SB.AppendLine(" NSHA.CHG_YMD ASC, NSHA.DATA_NO ASC ");
                        }
                        else
                        {
                            SB.AppendLine(" NSH.CHG_YMD ASC, NSH.DATA_NO ASC ");
                        }
                    }
                }
                // 伝票番号
                else
                {

                    // 降順
                    if (radSortOrder_Desc.Checked == true)
                    {
                        if (radLogData_Include.Checked == true)
                        {
                            // Reached when neither the slip-date nor the change-date button is
                            // checked. The rows are then sorted by slip number only.
                            SB.AppendLine(" NSHA.DEN_NO DESC ");
                        }
                        else
                        {
                            SB.AppendLine(" NSH.DEN_NO DESC ");
                        }
                    }
                    // 昇順
                    else
                    {
                        if (radLogData_Include.Checked == true)
                        {
                            SB.AppendLine(" NSHA.DEN_NO ASC ");
                        }
                        else
                        {
                            SB.AppendLine(" NSH.DEN_NO ASC ");
                        }
                    }
                }

                // Only set after the ORDER BY is in place, so the caller never gets a query that
                // is only partly built.
                PO_Sql = SB.ToString();
                fncRet = 0;
            }

            catch (Exception ex)
            {
                // The exception is copied into the Visual Basic Err object and then cleared, so
                // the error is reported only through PO_ErrMsg and the return value.
                ProjectData.SetProjectError(ex);
                var exErr = ex;
                // Frame 0 of a new stack trace is this method, so the message names this form's
                // type and this method.
                var sFrame = new StackTrace().GetFrame(0);
                PO_ErrMsg = (exErr.Message + ("\r\n\r\n" + sFrame.GetMethod().ReflectedType.ToString()) + ("\r\n" + sFrame.GetMethod().Name));
                ProjectData.ClearProjectError();
            }

            // 0 means PO_Sql is ready to run. -255 means PO_ErrMsg holds the reason.
            return fncRet;

        }

        /// <summary>
        /// Doubles every single quote so that the value stays inside its quoted SQL literal, and
        /// turns null into an empty string. For example, AB'C becomes AB''C.
        /// </summary>
        private static string SqlText(string value)
        {
            return (value ?? "").Replace("'", "''");
        }

    }

}

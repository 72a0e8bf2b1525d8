/*
 * Writes one summary row of a stock receipt and issue detail report into a VBReport8 cell report,
 * and routes report errors to a shared handler. PrintRowGoukei reads a DataRow holding three
 * sort-key code and name pairs, quantities and amounts. It fills named cells at the row held in
 * m_xlsOutRowCount and then advances that counter, so each call fills the next row in order. It
 * returns 0 on success, or -255 after showing the caught error in a message box.
 */
using System;
using System.Data;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using GrapeCity.Win.Editors;

namespace MiteRio
{
    [DesignerGenerated()]
    public partial class FRM_LZ01_001 : FRM_COM01_001
    {
        /// <summary>
        /// Report row index that PrintRowGoukei writes to; it moves on by one only after a row is
        /// written without error.
        /// </summary>
        int m_xlsOutRowCount;
        /// <summary>
        ///帳票
        ///</summary>
        internal virtual AdvanceSoftware.VBReport8.CellReport XlsxReport1 { get; set; }
        /// <param name="PI_row">1行データ</param>
        private int PrintRowGoukei(ref DataRow PI_row, bool PI_PrintKey1, bool PI_PrintKey2)
        {
            string strMsg = "";
            // Stays -255 unless every cell write succeeds.
            int lngRet = -255;
            int row;

            //Cell参照を参照する
            AdvanceSoftware.VBReport8.CellReport objXlsxRpt = this.XlsxReport1;


            try
            {
                // When KaiPageGoukei returns true, key 1 and key 2 codes and names are written
                // whatever the print flags say.
                bool kaipage = KaiPageGoukei();
                row = m_xlsOutRowCount;

                if (kaipage | PI_PrintKey1)
                {
                    objXlsxRpt.Cell("**並べ替え１コード", 0, row).Value = Conversions.ToString(PI_row["KEY1_CD"]);
                    objXlsxRpt.Cell("**並べ替え１名称", 0, row).Value = Conversions.ToString(PI_row["KEY1_NM"]);
                }
                else
                {
                    // With key 1 suppressed, a total row still shows its "計" label, but not its
                    // code.
                    if (Conversions.ToString(PI_row["KEY1_NM"]) == "計")
                    {
                        objXlsxRpt.Cell("**並べ替え１名称", 0, row).Value = Conversions.ToString(PI_row["KEY1_NM"]);
                    }
                }

                // Same rule as key 1: write both columns, or only the "計" label when suppressed.
                if (kaipage | PI_PrintKey2)
                {
                    objXlsxRpt.Cell("**並べ替え２コード", 0, row).Value = Conversions.ToString(PI_row["KEY2_CD"]);
                    objXlsxRpt.Cell("**並べ替え２名称", 0, row).Value = Conversions.ToString(PI_row["KEY2_NM"]);
                }
                else
                {
                    if (Conversions.ToString(PI_row["KEY2_NM"]) == "計")
                    {
                        objXlsxRpt.Cell("**並べ替え２名称", 0, row).Value = Conversions.ToString(PI_row["KEY2_NM"]);
                    }
                }

                // Key 3 is written on every row, with no suppression.
                objXlsxRpt.Cell("**並べ替え３コード", 0, row).Value = Conversions.ToString(PI_row["KEY3_CD"]);
                objXlsxRpt.Cell("**並べ替え３名称", 0, row).Value = Conversions.ToString(PI_row["KEY3_NM"]);

                // Quantities use the shared display format from FK01, while amounts use "#,##0",
                // so 1234567 shows as 1,234,567.
                objXlsxRpt.Cell("**入庫数量", 0, row).Attr.Format = FK01.gstrFmtSurSyosuDisp;
                objXlsxRpt.Cell("**入庫数量", 0, row).Value = PI_row["SUR_NYU"];
                objXlsxRpt.Cell("**出庫数量", 0, row).Attr.Format = FK01.gstrFmtSurSyosuDisp;
                objXlsxRpt.Cell("**出庫数量", 0, row).Value = PI_row["SUR_SYU"];

                objXlsxRpt.Cell("**入庫金額", 0, row).Attr.Format = "#,##0";
                objXlsxRpt.Cell("**入庫金額", 0, row).Value = PI_row["TARGET_KIN_NYU"];
                objXlsxRpt.Cell("**出庫金額", 0, row).Attr.Format = "#,##0";
                objXlsxRpt.Cell("**出庫金額", 0, row).Value = PI_row["TARGET_KIN_SYU"];

                //集計行書式
                if (((Conversions.ToString(PI_row["KEY1_NM"]) == "計") | (Conversions.ToString(PI_row["KEY2_NM"]) == "計")))
                {

                    // A row whose key 1 or key 2 name is "計" is a subtotal: amounts turn bold, and
                    // quantities turn bold and italic.
                    objXlsxRpt.Cell("**入庫数量", 0, row).Attr.FontStyle = AdvanceSoftware.VBReport8.FontStyle.Italic|AdvanceSoftware.VBReport8.FontStyle.Bold;
                    objXlsxRpt.Cell("**入庫金額", 0, row).Attr.FontStyle = AdvanceSoftware.VBReport8.FontStyle.Bold;
                    objXlsxRpt.Cell("**出庫数量", 0, row).Attr.FontStyle = AdvanceSoftware.VBReport8.FontStyle.Italic|AdvanceSoftware.VBReport8.FontStyle.Bold;
                    objXlsxRpt.Cell("**出庫金額", 0, row).Attr.FontStyle = AdvanceSoftware.VBReport8.FontStyle.Bold;
                }

                objXlsxRpt = null;

                // If the counter overflows, the checked addition throws and is caught, so the
                // counter stays put and -255 is returned.
                m_xlsOutRowCount = checked(m_xlsOutRowCount + 1);
                lngRet = 0;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception excep = ex;
                // Frame 0 is this method, so the message names this class and PrintRowGoukei.
                StackFrame objStackFrm = new StackTrace().GetFrame(0);
                strMsg = excep.Message + "\r\n\r\n" + objStackFrm.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrm.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                // strMsg is set only in the catch block, so the dialog appears only after a
                // failure.
                if (!string.Equals(strMsg, ""))
                {
                    System.Windows.Forms.MessageBox.Show(strMsg, "入出庫明細表", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
            }
            return lngRet;
        }


        private void XlsxReport1_Error(object sender, AdvanceSoftware.VBReport8.ReportErrorEventArgs e)
        {
            AdvanceSoftware.VBReport8.CellReport objXlsxRpt = this.XlsxReport1;
            // The report is passed by reference and written back, so any reference the helper
            // assigns replaces XlsxReport1.
            Com02.Com02_JudgeVBReportError(ref objXlsxRpt, ref e);
            this.XlsxReport1 = objXlsxRpt;
        }
    }
}

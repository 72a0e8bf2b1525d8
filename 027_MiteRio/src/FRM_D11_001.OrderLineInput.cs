/*
 * Fills one multi-row line of the spd1_Main sheet from an order detail record of type
 * typMeiJLineNoInput, turning the record's slip type code into a sales slip type code and writing
 * the record's fields into the line's cells. It then recomputes quantity, weight, case count, cost
 * unit price, cost and amount after subtracting what other shipments have already taken. Next it
 * sets the line's cell states, runs the form's amount and cost recalculation, and adds a new empty
 * line when the filled line is the last one. Any message left in wMsg is shown once in the finally
 * block, so an early return with a message reaches the user the same way an exception does.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using System.Drawing;

namespace MiteRio
{
    public partial class FRM_D11_001 : FRM_COM01_001
    {
        //------------------------------------------------------------
        #region メソッド・処理
        //------------------------------------------------------------
        //受注明細の内容を入力行に設定
        private void SpdInput_On_JLineNo_Input(int PI_FirstRow,
                                              typMeiJLineNoInput PI_MeiJLineNoInput,
                                              bool PI_RefreshTotal = true)
        {
            // Whatever text wMsg holds when the method exits, through return, normal end or
            // exception, is shown by the finally block. PI_FirstRow is the sheet's top row of the
            // line, and PI_RefreshTotal set to false skips the RefreshTotal call at the end.
            string wMsg = "";
            string wDenkuCD;
            int wDenkuIdx;
            int wGenkaZei_Ritto;
            decimal wSur, wJur, wKin, wGenTnk, wGenka, wTanka;
            decimal wCase;
            string wTankaNm;
            FarPoint.Win.Spread.SheetView wSpd;
            bool wErr;

            wSur = 0;
            wJur = 0;
            wGenTnk = 0;
            wGenka = 0;
            wTanka = 0;
            wKin = 0;
            try
            {
                // Each Fld[n] entry of m_SpdInfo gives a field's Dan, which is added to
                // PI_FirstRow to pick the row, and its Retu column. Each write below copies
                // spd1_Main into wSpd, passes it by ref to SpdComm and stores it back into
                // spd1_Main.
                var _with1 = m_SpdInfo;

                //--- 課税区分から料率を求める
                wGenkaZei_Ritto = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, PI_MeiJLineNoInput.KAZEI_CD, m_KjnDate.TaxKjnYmd);

                //--- 伝区を表示
                switch (PI_MeiJLineNoInput.DENKU_CD)
                {

                    // A sale and its return map to the same slip type code, and the cash or credit
                    // flag of m_Target picks the pair. For example, "420" on a credit target
                    // becomes "510".
                    case "410": //商品売上
                    case "420": //売上返品
                        if (m_Target.GENKAKE_FL == FKDef.genmGenKakeFl.Cash)
                        {
                            wDenkuCD = "520"; //現金＋: 売上
                        } else
                        {
                            wDenkuCD = "510"; //掛金＋: 売上
                        }
                        break;

                    case "412": //加工売上
                    case "422": //加工売上返品
                        if (m_Target.GENKAKE_FL == FKDef.genmGenKakeFl.Cash)
                        {
                            wDenkuCD = "522"; //現金＋: 加工売上
                        } else
                        {
                            wDenkuCD = "512"; //掛金＋: 加工売上
                        }
                        break;
                    case "413": //包装売上
                    case "423": //包装売上返品
                        if (m_Target.GENKAKE_FL == FKDef.genmGenKakeFl.Cash)
                        {
                            wDenkuCD = "523"; //現金＋: 包装売上
                        } else
                        {
                            wDenkuCD = "513"; //掛金＋: 包装売上
                        }
                        break;
                    // For any other code, wMsg gets the record's keys and the method returns
                    // before any cell is written, so the line keeps its previous contents.
                    default:
                        wMsg = "システムエラーです。" + "\r\n" + "売上対象の受注明細に予期しない伝区が入力されています。" + "\r\n" + "（受注No＝" + PI_MeiJLineNoInput.Hd_JYU_NO + "\r\n"
                            + "  受注データNo＝" + Conversions.ToString(PI_MeiJLineNoInput.Hd_JDATA_NO) + "\r\n"
                            + "　受注明細SEQ＝" + Conversions.ToString(PI_MeiJLineNoInput.JMEI_SEQ) + "\r\n"
                            + "　受注行No＝" + Conversions.ToString(PI_MeiJLineNoInput.LINE_NO) + "\r\n"
                            + "　伝区コード＝" + PI_MeiJLineNoInput.DENKU_CD + "\r\n"
                            + "　伝区略称＝" + PI_MeiJLineNoInput.DENKU_RM + "）";
                        return;
                }

                //--- 伝区WORKにある伝区コードであることを確認
                wDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_DenkuUriAll, wDenkuCD);
                // A result of -1 means wDenkuCD is not in m_DenkuUriAll. The method then returns
                // before touching the sheet, and the finally block shows the message.
                if (wDenkuIdx == -1)
                {
                    wMsg = "システムエラーです。" + "\r\n" + "伝区マスタに伝区コード＝" + wDenkuCD + "のレコードがありません。";
                    return;
                }

                //--- 行削除チェック
                wSpd = spd1_Main;
                wErr = false;
                // The line's delete check box is cleared first. Whether it can be edited is
                // decided near the end of the method.
                SpdComm.SetCellValue_Boolean(ref wSpd, PI_FirstRow + _with1.Fld[0].Dan, _with1.Fld[0].Retu, false, ref wErr);
                spd1_Main = wSpd;

                //--- 受注キー
                wSpd = spd1_Main;
                wErr = false;
                // The order keys Hd_JDATA_NO, Hd_JYU_NO, Hd_CNTER, JMEI_SEQ and LINE_NO are kept
                // in their own cells so the line stays tied to its order detail.
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[32].Dan, _with1.Fld[32].Retu, PI_MeiJLineNoInput.Hd_JDATA_NO, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[1].Dan, _with1.Fld[1].Retu, PI_MeiJLineNoInput.Hd_JYU_NO, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[33].Dan, _with1.Fld[33].Retu, PI_MeiJLineNoInput.Hd_CNTER, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[34].Dan, _with1.Fld[34].Retu, PI_MeiJLineNoInput.JMEI_SEQ, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[2].Dan, _with1.Fld[2].Retu, PI_MeiJLineNoInput.LINE_NO, ref wErr);
                spd1_Main = wSpd;

                //--- 伝区
                wSpd = spd1_Main;
                wErr = false;
                // Fld[36] stores the converted code wDenkuCD, not the record's DENKU_CD. Fld[3]
                // shows the short name found at wDenkuIdx.
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[36].Dan, _with1.Fld[36].Retu, wDenkuCD, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[3].Dan, _with1.Fld[3].Retu, m_DenkuUriAll[wDenkuIdx].DENKU_RM, ref wErr);
                spd1_Main = wSpd;

                //--- 品目
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[4].Dan, _with1.Fld[4].Retu, PI_MeiJLineNoInput.HIN_CD, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                // Fld[45] is set to the constant 1 for every line filled here.
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[45].Dan, _with1.Fld[45].Retu, 1, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[5].Dan, _with1.Fld[5].Retu, PI_MeiJLineNoInput.HIN_NM1, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[6].Dan, _with1.Fld[6].Retu, PI_MeiJLineNoInput.KIKAKU, ref wErr);
                spd1_Main = wSpd;

                //--- 倉庫
                if (FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
                {
                    // The warehouse cells are written only when gunyUSE_SOUKO is Ari. Otherwise
                    // they keep whatever they held before.
                    wSpd = spd1_Main;
                    wErr = false;
                    SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[7].Dan, _with1.Fld[7].Retu, PI_MeiJLineNoInput.SOUKO_CD, ref wErr);
                    spd1_Main = wSpd;

                    wSpd = spd1_Main;
                    wErr = false;
                    SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[8].Dan, _with1.Fld[8].Retu, PI_MeiJLineNoInput.SOUKO_RM, ref wErr);
                    spd1_Main = wSpd;

                    wSpd = spd1_Main;
                    wErr = false;
                    SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[37].Dan, _with1.Fld[37].Retu, PI_MeiJLineNoInput.Sou_JIGYOU_CD, ref wErr);
                    spd1_Main = wSpd;
                }

                //--- ロット
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[9].Dan, _with1.Fld[9].Retu, PI_MeiJLineNoInput.LOT_NO, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[10].Dan, _with1.Fld[10].Retu, PI_MeiJLineNoInput.LOT_RENBAN, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Date(ref wSpd, PI_FirstRow + _with1.Fld[11].Dan, _with1.Fld[11].Retu, PI_MeiJLineNoInput.SELL_BY_YMD, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                // Fld[64] is always cleared to an empty string, whatever the record holds.
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + m_SpdInfo.Fld[64].Dan, m_SpdInfo.Fld[64].Retu, "", ref wErr);
                spd1_Main = wSpd;

                //--- 入数・ケース
                if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari)
                {
                    wSpd = spd1_Main;
                    wErr = false;
                    // Like the warehouse cells, the pieces-per-case and case cells are written
                    // only when gunyUSE_IRISU_CASE is Ari. The CASE_SUR written to Fld[15] here is
                    // replaced later by the recomputed case count wCase.
                    SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[14].Dan, _with1.Fld[14].Retu, PI_MeiJLineNoInput.IRI_SUR, ref wErr);
                    spd1_Main = wSpd;

                    wSpd = spd1_Main;
                    wErr = false;
                    SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[15].Dan, _with1.Fld[15].Retu, PI_MeiJLineNoInput.CASE_SUR, ref wErr);
                    spd1_Main = wSpd;

                    wSpd = spd1_Main;
                    wErr = false;
                    SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[16].Dan, _with1.Fld[16].Retu, PI_MeiJLineNoInput.CASE_TANI_NM, ref wErr);
                    spd1_Main = wSpd;
                }

                //--- 単価フラグ
                wSpd = spd1_Main;
                wErr = false;
                // The price basis flag is stored as an int in Fld[12], and its label goes to
                // Fld[13]. A flag value outside the three known ones gets an empty label.
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[12].Dan, _with1.Fld[12].Retu, (int)PI_MeiJLineNoInput.TANKA_FL, ref wErr);
                spd1_Main = wSpd;

                switch (PI_MeiJLineNoInput.TANKA_FL)
                {
                    case FKDef.genmTankaFl.parSur:
                        wTankaNm = C_TANKAFL_NM_SUR;
                        break;
                    case FKDef.genmTankaFl.parCase:
                        wTankaNm = C_TANKAFL_NM_CASE;
                        break;
                    case FKDef.genmTankaFl.parJur:
                        wTankaNm = C_TANKAFL_NM_JUR;
                        break;
                    default:
                        wTankaNm = "";
                        break;
                }
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + m_SpdInfo.Fld[13].Dan, m_SpdInfo.Fld[13].Retu, wTankaNm, ref wErr);
                spd1_Main = wSpd;

                //--- 数量・重量
                wSpd = spd1_Main;
                wErr = false;
                // Fld[18] and Fld[17] first receive the full ordered weight and quantity. Both are
                // overwritten further down with the amounts that remain after other shipments.
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[18].Dan, _with1.Fld[18].Retu, PI_MeiJLineNoInput.JUR, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[19].Dan, _with1.Fld[19].Retu, PI_MeiJLineNoInput.Hin_JUR_TANI_NM, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[17].Dan, _with1.Fld[17].Retu, PI_MeiJLineNoInput.SUR, ref wErr);
                spd1_Main = wSpd;

                //--- 他の出荷分
                wSpd = spd1_Main;
                wErr = false;
                // The counts and amounts already shipped against this order line are kept in
                // Fld[46] to Fld[49]. SyukkaCnt_Other later decides whether cost and amount are
                // taken from the order or recomputed.
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[46].Dan, _with1.Fld[46].Retu, PI_MeiJLineNoInput.SyukkaCnt_Other, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[47].Dan, _with1.Fld[47].Retu, PI_MeiJLineNoInput.SyukkaSur_Other, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[48].Dan, _with1.Fld[48].Retu, PI_MeiJLineNoInput.SyukkaJur_Other, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[49].Dan, _with1.Fld[49].Retu, PI_MeiJLineNoInput.SyukkaKin_Other, ref wErr);
                spd1_Main = wSpd;

                //--- 受注分
                wSpd = spd1_Main;
                wErr = false;
                // Fld[50] to Fld[52] keep the ordered quantity, weight and amount unchanged, even
                // after Fld[17], Fld[18] and Fld[24] are adjusted below.
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[50].Dan, _with1.Fld[50].Retu, PI_MeiJLineNoInput.SUR, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[51].Dan, _with1.Fld[51].Retu, PI_MeiJLineNoInput.JUR, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[52].Dan, _with1.Fld[52].Retu, PI_MeiJLineNoInput.KIN, ref wErr);
                spd1_Main = wSpd;

                //--- 単位・単価・金額
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[20].Dan, _with1.Fld[20].Retu, PI_MeiJLineNoInput.TANI_NM, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                // The order's cost unit price, cost and unit price are written now. Fld[21],
                // Fld[22] and Fld[23] receive their final values further down in this method.
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[21].Dan, _with1.Fld[21].Retu, PI_MeiJLineNoInput.GENTANKA, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[22].Dan, _with1.Fld[22].Retu, PI_MeiJLineNoInput.GENKA, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[23].Dan, _with1.Fld[23].Retu, PI_MeiJLineNoInput.TANKA, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                // When m_UriNew.DEN_NO equals 999999999, Fld[24] gets IKKATUZEI instead of KIN.
                // The final amount wKin is written to the same cell later in this method.
                if (m_UriNew.DEN_NO == 999999999)
                {
                    SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[24].Dan, _with1.Fld[24].Retu, PI_MeiJLineNoInput.IKKATUZEI, ref wErr);
                } else
                {
                    SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[24].Dan, _with1.Fld[24].Retu, PI_MeiJLineNoInput.KIN, ref wErr);
                }
                spd1_Main = wSpd;

                //--- 備考
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[25].Dan, _with1.Fld[25].Retu, PI_MeiJLineNoInput.BIKOU, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[26].Dan, _with1.Fld[26].Retu, PI_MeiJLineNoInput.BIKOU2, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                // Any nonzero CHECK_MK shows as a checked box. Fld[28] is always set to unchecked.
                SpdComm.SetCellValue_Boolean(ref wSpd, PI_FirstRow + _with1.Fld[27].Dan, _with1.Fld[27].Retu, PI_MeiJLineNoInput.CHECK_MK != 0, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Boolean(ref wSpd, PI_FirstRow + _with1.Fld[28].Dan, _with1.Fld[28].Retu, false, ref wErr);
                spd1_Main = wSpd;

                //--- 課税
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[38].Dan, _with1.Fld[38].Retu, PI_MeiJLineNoInput.KAZEI_CD, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[29].Dan, _with1.Fld[29].Retu, PI_MeiJLineNoInput.KAZEI_RM, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[35].Dan, _with1.Fld[35].Retu, 0, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                // Fld[35] is set to 0. Fld[39] receives the rate that FK14_GetZeirit looked up at
                // the start from KAZEI_CD and the tax base date.
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[39].Dan, _with1.Fld[39].Retu, wGenkaZei_Ritto, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[41].Dan, _with1.Fld[41].Retu, PI_MeiJLineNoInput.ZEIOFF, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                // The same DEN_NO test as for Fld[24] applies here. When DEN_NO is 999999999 the
                // tax cell Fld[42] is zero instead of the record's ZEI.
                if (m_UriNew.DEN_NO == 999999999)
                {
                    SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[42].Dan, _with1.Fld[42].Retu, decimal.Zero, ref wErr);
                } else
                {
                    SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[42].Dan, _with1.Fld[42].Retu, PI_MeiJLineNoInput.ZEI, ref wErr);
                }
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[43].Dan, _with1.Fld[43].Retu, PI_MeiJLineNoInput.GEN_ZEIOFF, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[44].Dan, _with1.Fld[44].Retu, PI_MeiJLineNoInput.GEN_ZEI, ref wErr);
                spd1_Main = wSpd;

                //--- 品目属性
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[30].Dan, _with1.Fld[30].Retu, PI_MeiJLineNoInput.HIN_SYU_CD, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                // The enum attributes of the item are stored as ints, so their cells hold the
                // numeric values of the enums.
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[31].Dan, _with1.Fld[31].Retu, (int)PI_MeiJLineNoInput.HIN_SYU_BNR, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_String(ref wSpd, PI_FirstRow + _with1.Fld[53].Dan, _with1.Fld[53].Retu, PI_MeiJLineNoInput.Hin_JIGYOU_CD, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[54].Dan, _with1.Fld[54].Retu, (int)PI_MeiJLineNoInput.Hin_LOT_FL, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[55].Dan, _with1.Fld[55].Retu, (int)PI_MeiJLineNoInput.Hin_JUR_HISSU_FL, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[56].Dan, _with1.Fld[56].Retu, PI_MeiJLineNoInput.Hin_TANI_JUR, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[57].Dan, _with1.Fld[57].Retu, PI_MeiJLineNoInput.Hin_HIRI_SUR, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[58].Dan, _with1.Fld[58].Retu, (int)PI_MeiJLineNoInput.Hin_ZAIKO_YOUHI, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Integer(ref wSpd, PI_FirstRow + _with1.Fld[59].Dan, _with1.Fld[59].Retu, (int)PI_MeiJLineNoInput.Hin_GENKA_HOU, ref wErr);
                spd1_Main = wSpd;

                //--- 他の出荷分を差し引いた数量・重量
                wSur = decimal.Subtract(PI_MeiJLineNoInput.SUR, PI_MeiJLineNoInput.SyukkaSur_Other);
                // wSur is the ordered quantity minus the quantity other shipments already took.
                // For example, SUR 10 and SyukkaSur_Other 4 give 6, which replaces the full
                // quantity in Fld[17].
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[17].Dan, _with1.Fld[17].Retu, wSur, ref wErr);
                spd1_Main = wSpd;

                // wJur works the same way for weight. For example, JUR 25.5 minus SyukkaJur_Other
                // 10.5 leaves 15.0 in Fld[18].
                wJur = decimal.Subtract(PI_MeiJLineNoInput.JUR, PI_MeiJLineNoInput.SyukkaJur_Other);
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[18].Dan, _with1.Fld[18].Retu, wJur, ref wErr);
                spd1_Main = wSpd;

                //--- ケース数
                if (PI_MeiJLineNoInput.IRI_SUR != 0)
                {
                    // The case count is the remaining quantity divided by pieces per case, rounded
                    // to gKetaSUR_SYOSU_CALC decimals with the UpDown kind. For example, wSur 6
                    // and IRI_SUR 4 give 1.5 when at least one decimal is kept. A zero IRI_SUR
                    // yields 0, because decimal.Divide would throw DivideByZeroException.
                    wCase = Conversions.ToDecimal(Com07.COM07_RoundDecimal(decimal.Divide(wSur, PI_MeiJLineNoInput.IRI_SUR), FK01.gKetaSUR_SYOSU_CALC, Com07.Com07_RoundKbn.UpDown, false));
                } else
                {
                    wCase = 0;
                }
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[15].Dan, _with1.Fld[15].Retu, wCase, ref wErr);
                spd1_Main = wSpd;

                //--- 原価単価の取得
                PI_MeiJLineNoInput.GenTnk_Standard = PI_MeiJLineNoInput.Hin_HGEN_TNK_NUKI;
                // GenTnk_Standard always comes from Hin_HGEN_TNK_NUKI. Only the last-purchase cost
                // method asks GetLastSirTnk, which fills GenTnk_LastSir by ref. A nonzero result
                // ends the method, and the finally block then shows wMsg.
                if (PI_MeiJLineNoInput.Hin_GENKA_HOU == FKDef.genmGenkaHou.LastSir)
                {
                    if (GetLastSirTnk(PI_MeiJLineNoInput.HIN_CD, m_Target.TAX_PROC_FL, PI_MeiJLineNoInput.ZEIRIT, PI_MeiJLineNoInput.TANKA_FL, m_KjnDate.GenkaKjnYmd, ref PI_MeiJLineNoInput.GenTnk_LastSir, ref wMsg) != 0)
                    {
                        return;
                    }
                } else
                {
                    PI_MeiJLineNoInput.GenTnk_LastSir = 0;
                }
                // The warehouse moving average is fetched only when the item uses that method and
                // warehouses are enabled. Only a result of -255 stops the method. Any other result
                // continues with whatever GenTnk_SoukoAvg then holds.
                if (PI_MeiJLineNoInput.Hin_GENKA_HOU == FKDef.genmGenkaHou.SoukoMovingAvg && FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
                {
                    if (CalcSoukoAvgTnk(PI_MeiJLineNoInput.SOUKO_CD, PI_MeiJLineNoInput.HIN_CD, PI_MeiJLineNoInput.TANKA_FL, PI_MeiJLineNoInput.IRI_SUR, m_Target.TAX_PROC_FL, PI_MeiJLineNoInput.ZEIRIT, m_KjnDate.GenkaKjnYmd, ref PI_MeiJLineNoInput.GenTnk_SoukoAvg, ref wMsg) == -255)
                    {
                        return;
                    }
                } else
                {
                    PI_MeiJLineNoInput.GenTnk_SoukoAvg = 0;
                }

                wSpd = spd1_Main;
                wErr = false;
                // All three candidate cost unit prices are stored on the line in Fld[60], Fld[61]
                // and Fld[62]. A candidate that does not apply to the item's method is 0.
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[60].Dan, _with1.Fld[60].Retu, PI_MeiJLineNoInput.GenTnk_Standard, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[61].Dan, _with1.Fld[61].Retu, PI_MeiJLineNoInput.GenTnk_LastSir, ref wErr);
                spd1_Main = wSpd;

                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[62].Dan, _with1.Fld[62].Retu, PI_MeiJLineNoInput.GenTnk_SoukoAvg, ref wErr);
                spd1_Main = wSpd;

                // Only lot-costed items get the order's GENTANKA in Fld[63]. For other methods
                // that cell is left as it was.
                if (PI_MeiJLineNoInput.Hin_GENKA_HOU == FKDef.genmGenkaHou.Lot)
                {
                    wSpd = spd1_Main;
                    wErr = false;
                    SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[63].Dan, _with1.Fld[63].Retu, PI_MeiJLineNoInput.GENTANKA, ref wErr);
                    spd1_Main = wSpd;
                }

                //--- 原価単価を決定
                if (wDenkuCD == "510" || wDenkuCD == "520" || wDenkuCD == "511" || wDenkuCD == "521")
                {
                    // Only the plain sales codes get a cost unit price. Processing and packing
                    // codes get 0, so their cost is 0 whenever it is recomputed below. With
                    // gkinoURI_USE_JYUGENKA set, the order's GENTANKA is used as is.
                    if (FK01.gkinoURI_USE_JYUGENKA)
                    {
                        wGenTnk = PI_MeiJLineNoInput.GENTANKA;
                    } else
                    {
                        switch (PI_MeiJLineNoInput.Hin_GENKA_HOU)
                        {
                            // A last purchase price of 0 falls back to the standard price. For
                            // example, GenTnk_LastSir 0 and GenTnk_Standard 120 give 120.
                            case FKDef.genmGenkaHou.LastSir:
                                wGenTnk = PI_MeiJLineNoInput.GenTnk_LastSir;
                                if (wGenTnk == 0)
                                {
                                    wGenTnk = PI_MeiJLineNoInput.GenTnk_Standard;
                                }
                                break;
                            case FKDef.genmGenkaHou.SoukoMovingAvg:
                                wGenTnk = PI_MeiJLineNoInput.GenTnk_SoukoAvg;
                                if (wGenTnk == 0)
                                {
                                    wGenTnk = PI_MeiJLineNoInput.GenTnk_Standard;
                                }
                                break;
                            default:
                                // Any other cost method, including Lot, uses the standard price at
                                // this point.
                                wGenTnk = PI_MeiJLineNoInput.GenTnk_Standard;
                                break;
                        }
                    }
                } else
                {
                    wGenTnk = 0;
                }
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[21].Dan, _with1.Fld[21].Retu, wGenTnk, ref wErr);
                spd1_Main = wSpd;

                //--- 単価
                wTanka = PI_MeiJLineNoInput.TANKA;
                // The unit price is taken unchanged from the order. Only the amount depends on the
                // remaining quantity.
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[23].Dan, _with1.Fld[23].Retu, wTanka, ref wErr);
                spd1_Main = wSpd;

                //--- 原価
                if (PI_MeiJLineNoInput.SyukkaCnt_Other == 0)
                {
                    // If no other shipment exists, the order's GENKA is kept exactly. Otherwise
                    // the cost is recomputed from the remaining amounts and wGenTnk.
                    wGenka = PI_MeiJLineNoInput.GENKA;
                } else
                {
                    // The first product, quantity times cost unit price rounded to 0 decimals, is
                    // replaced by the switch according to the price basis. For example, parJur
                    // with wJur 15 and wGenTnk 80 gives 1200. A flag matching no case keeps the
                    // quantity-based value.
                    wGenka = Conversions.ToDecimal(Com07.COM07_RoundDecimal(decimal.Multiply(wSur, wGenTnk), 0, Com07.Com07_RoundKbn.UpDown, false));
                    switch (PI_MeiJLineNoInput.TANKA_FL)
                    {
                        case FKDef.genmTankaFl.parSur:
                            wGenka = Conversions.ToDecimal(Com07.COM07_RoundDecimal(decimal.Multiply(wSur, wGenTnk), 0, Com07.Com07_RoundKbn.UpDown, true));
                            break;
                        case FKDef.genmTankaFl.parJur:
                            wGenka = Conversions.ToDecimal(Com07.COM07_RoundDecimal(decimal.Multiply(wJur, wGenTnk), 0, Com07.Com07_RoundKbn.UpDown, true));
                            break;
                        case FKDef.genmTankaFl.parCase:
                            wGenka = Conversions.ToDecimal(Com07.COM07_RoundDecimal(decimal.Multiply(wCase, wGenTnk), 0, Com07.Com07_RoundKbn.UpDown, true));
                            break;
                    }
                }
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[22].Dan, _with1.Fld[22].Retu, wGenka, ref wErr);
                spd1_Main = wSpd;

                //--- 金額
                if (PI_MeiJLineNoInput.SyukkaCnt_Other == 0)
                {
                    // As with cost, the order's KIN is kept when nothing else has been shipped.
                    wKin = PI_MeiJLineNoInput.KIN;
                } else
                {
                    switch (PI_MeiJLineNoInput.TANKA_FL)
                    {
                        case FKDef.genmTankaFl.parSur:
                            // If the price or the basis is 0, the amount falls back to the order
                            // amount minus the other shipments' amount. For example, 5000 minus
                            // 2000 gives 3000. Otherwise it is basis times price rounded to 0
                            // decimals with the customer's KNG_HSU_FL rounding kind, so 6 times
                            // 150 gives 900. A flag matching no case leaves wKin at its initial 0.
                            if (wTanka == 0 || wSur == 0)
                            {
                                wKin = decimal.Subtract(PI_MeiJLineNoInput.KIN, PI_MeiJLineNoInput.SyukkaKin_Other);
                            } else
                            {
                                wKin = Conversions.ToDecimal(Com07.COM07_RoundDecimal(decimal.Multiply(wSur, wTanka), 0, (Com07.Com07_RoundKbn)m_Toksk.KNG_HSU_FL, true));
                            }
                            break;
                        case FKDef.genmTankaFl.parJur:
                            if (wTanka == 0 || wJur == 0)
                            {
                                wKin = decimal.Subtract(PI_MeiJLineNoInput.KIN, PI_MeiJLineNoInput.SyukkaKin_Other);
                            } else
                            {
                                wKin = Conversions.ToDecimal(Com07.COM07_RoundDecimal(decimal.Multiply(wJur, wTanka), 0, (Com07.Com07_RoundKbn)m_Toksk.KNG_HSU_FL, true));
                            }
                            break;
                        case FKDef.genmTankaFl.parCase:
                            if (wTanka == 0 || wCase == 0)
                            {
                                wKin = decimal.Subtract(PI_MeiJLineNoInput.KIN, PI_MeiJLineNoInput.SyukkaKin_Other);
                            } else
                            {
                                wKin = Conversions.ToDecimal(Com07.COM07_RoundDecimal(decimal.Multiply(wCase, wTanka), 0, (Com07.Com07_RoundKbn)m_Toksk.KNG_HSU_FL, true));
                            }
                            break;
                    }
                }
                wSpd = spd1_Main;
                wErr = false;
                SpdComm.SetCellValue_Decimal(ref wSpd, PI_FirstRow + _with1.Fld[24].Dan, _with1.Fld[24].Retu, wKin, ref wErr);
                spd1_Main = wSpd;

                //--- 行削除チェックの編集可否
                if (m_GamenKyoka.RowDel && m_UriNew.DEN_NO != 999999999)
                {
                    // The delete check box becomes editable only when row deletion is permitted
                    // and DEN_NO is not 999999999. Both Locked and SetCellState_Editable are set,
                    // so the two settings always agree.
                    spd1_Main.Cells[PI_FirstRow + _with1.Fld[0].Dan, _with1.Fld[0].Retu].Locked = false;
                    wSpd = spd1_Main;
                    SpdComm.SetCellState_Editable(ref wSpd, PI_FirstRow + _with1.Fld[0].Dan, _with1.Fld[0].Retu, true);
                    spd1_Main = wSpd;
                } else
                {
                    spd1_Main.Cells[PI_FirstRow + _with1.Fld[0].Dan, _with1.Fld[0].Retu].Locked = true;
                    wSpd = spd1_Main;
                    SpdComm.SetCellState_Editable(ref wSpd, PI_FirstRow + _with1.Fld[0].Dan, _with1.Fld[0].Retu, false);
                    spd1_Main = wSpd;
                }

                //--- 文字色
                if (PI_MeiJLineNoInput.DENKU_CD == "591")
                {
                    // The color is applied to all DanSuu rows of the line and to columns 0 through
                    // ColCnt_Dsp - 1.
                    spd1_Main.Cells[PI_FirstRow, 0, PI_FirstRow + m_SpdInfo.DanSuu - 1, m_SpdInfo.ColCnt_Dsp - 1].ForeColor = Color.Blue;
                } else
                {
                    spd1_Main.Cells[PI_FirstRow, 0, PI_FirstRow + m_SpdInfo.DanSuu - 1, m_SpdInfo.ColCnt_Dsp - 1].ForeColor = Color.Black;
                }

                // SpdSetCellState_OneLine runs both before and after SpdInput_On_Kin and
                // SpdInput_On_Genka, so the final cell state reflects the values those two calls
                // leave on the line.
                SpdSetCellState_OneLine(PI_FirstRow);
                SpdInput_On_Kin(PI_FirstRow, false);
                SpdInput_On_Genka(PI_FirstRow, false);
                SpdSetCellState_OneLine(PI_FirstRow);

                //--- 最終行なら新しい行を追加
                if (m_GamenKyoka.RowAdd && PI_FirstRow == spd1_Main.RowCount - m_SpdInfo.DanSuu)
                {
                    // The line counts as last when PI_FirstRow equals RowCount - DanSuu. For
                    // example, RowCount 30 and DanSuu 3 make row 27 the last line's top. Here only
                    // RowDel is checked to unlock the delete box, then a new line is appended at
                    // RowCount and the lines are renumbered.
                    if (m_GamenKyoka.RowDel)
                    {
                        spd1_Main.Cells[PI_FirstRow + m_SpdInfo.Fld[0].Dan, m_SpdInfo.Fld[0].Retu].Locked = false;
                        wSpd = spd1_Main;
                        SpdComm.SetCellState_Editable(ref wSpd, PI_FirstRow + m_SpdInfo.Fld[0].Dan, m_SpdInfo.Fld[0].Retu, true);
                        spd1_Main = wSpd;
                    }
                    SpdAddNewRow(spd1_Main.RowCount);
                    SpdReNumber();
                }

                if (PI_RefreshTotal)
                {
                    // The totals are recalculated from this line only when the caller asked for
                    // it.
                    RefreshTotal(PI_FirstRow);
                }
            } catch (Exception ex)
            {
                // The message combines the exception text with the reflected type and name from
                // frame 0 of a new StackTrace, which is this method itself. SetProjectError and
                // ClearProjectError keep the Visual Basic Err state in step.
                ProjectData.SetProjectError(ex);
                Exception _Err = ex;

                var _with123 = new System.Diagnostics.StackTrace().GetFrame(0);
                wMsg = _Err.Message + "\r\n" + "\r\n" + _with123.GetMethod().ReflectedType.ToString() + "\r\n"
                    + _with123.GetMethod().Name;

                ProjectData.ClearProjectError();
            } finally
            {
                // A non-empty wMsg is shown as a warning box captioned with C_GAMEN_NAME. This
                // covers both the early returns and caught exceptions.
                if (Operators.CompareString(wMsg, "", false) != 0)
                {
                    System.Windows.Forms.MessageBox.Show(wMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        #endregion
    }
}

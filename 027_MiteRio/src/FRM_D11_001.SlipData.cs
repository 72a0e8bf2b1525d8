/*
 * Builds and reshapes the detail lines of a sales slip held by the form. MakeUriData_From_JyuData
 * turns an order into a new sales header and lines, carrying over only the quantity and amount not
 * yet shipped, mapping each order slip-kind code to a sales one and working out cost and line tax.
 * PullOutTaxInfoFromBdList and the two PullOutNebiki methods work on the form's m_UriNew instead,
 * moving lines in the high line-number bands into m_TaxLineOldData or m_NebikiLineOldData so they
 * can be put back later. All four return 0 on success and -255 on failure, with the reason in
 * PO_ErrMsg. The first two also feed per-rate totals through AddToTotalByZeirit, and they may call
 * CalcDenpyoZei.
 */
using System;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using GrapeCity.Win.Editors;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;

namespace MiteRio
{
    public partial class FRM_D11_001 : FRM_COM01_001
    {
        /// <summary>
        /// Fills PO_UriData from PI_JyuData: header fields are copied from the order, both dates
        /// take m_KjnDate.DefaultDenYmd, and GENKAKE_FL and TAX_PROC_FL come from m_Target rather
        /// than the order. It returns 0 on success. It returns -255 with PO_ErrMsg set on an
        /// unknown slip-kind code, a slip-kind code missing from the master, a failed cost-price
        /// lookup, an order with nothing left to sell, or an exception. An early return leaves
        /// PO_UriData and the per-rate totals holding the lines added up to that point.
        /// </summary>
        int MakeUriData_From_JyuData(ref CLS_D06_Jyu.gtypJyuHd PI_JyuData, ref CLS_D11_Uri.gtypUriHd PO_UriData, ref string PO_ErrMsg)
        {
            // Starts as the failure code; only the very end of the try block sets it to 0.
            int functionReturnValue = -255;
            // One working line is reused for every order line and is re-initialized before each
            // one is filled.
            CLS_D11_Uri.gtypUriBd D_UriDen = new CLS_D11_Uri.gtypUriBd();
            int Cnt;
            int Now_Bd2D11Idx;
            int DenkuIdx;
            int KazeiIdx;

            // Tax_Exsit becomes true once any line other than 590/591 is carried over.
            // Nebiki_Exsit becomes true only when such a line also has an order line number below
            // gunyNEBIKI_LAST_LINE_NO. Both must be true at the end or the method fails.
            bool Tax_Exsit = false;
            bool Nebiki_Exsit = false;

            try
            {
                PO_ErrMsg = "";

                // Called first so the output starts from its initial state before any header field
                // or line is set.
                PO_UriData.Initialize();
                
                PO_UriData.KAISYA_CD = PI_JyuData.KAISYA_CD;       
                
                // DefaultDenYmd is also the date used for each line's tax-rate lookup, so slip
                // date and rate date always agree.
                PO_UriData.DEN_YMD = m_KjnDate.DefaultDenYmd;
                PO_UriData.HAIT_YMD = m_KjnDate.DefaultDenYmd;

                PO_UriData.TIKU_CD = PI_JyuData.TIKU_CD;
                
                PO_UriData.TOKSK_CD = PI_JyuData.TOKSK_CD;
                PO_UriData.TOKSK_NM1 = PI_JyuData.TOKSK_NM1;
                PO_UriData.TOKSK_NM2 = PI_JyuData.TOKSK_NM2;
                
                PO_UriData.GOTANTOU = PI_JyuData.GOTANTOU;
                
                // The detail slip-kind mapping below reads GENKAKE_FL from here, so m_Target must
                // be set before this method is called.
                PO_UriData.GENKAKE_FL = m_Target.GENKAKE_FL;
                PO_UriData.TAX_PROC_FL = m_Target.TAX_PROC_FL;
                
                PO_UriData.JDATA_NO = PI_JyuData.JDATA_NO;
                PO_UriData.JYU_NO = PI_JyuData.JYU_NO;
                
                PO_UriData.TOKSK_TNO = PI_JyuData.TOKSK_TNO;       
                
                PO_UriData.TAN_CD = PI_JyuData.TAN_CD;
                PO_UriData.BUKA_CD = PI_JyuData.BUKA_CD;
                PO_UriData.JIGYOU_CD = PI_JyuData.JIGYOU_CD;
                PO_UriData.KENMEI = PI_JyuData.KENMEI;
                
                PO_UriData.NOUNYU_CD = PI_JyuData.NOUNYU_CD;
                PO_UriData.NOUNYU_NM1 = PI_JyuData.NOUNYU_NM1;
                PO_UriData.NOUNYU_NM2= PI_JyuData.NOUNYU_NM2;
                PO_UriData.POST_NO = PI_JyuData.POST_NO;
                PO_UriData.ADR1 = PI_JyuData.ADR1;
                PO_UriData.ADR2 = PI_JyuData.ADR2;
                PO_UriData.TELNO = PI_JyuData.TELNO;
                PO_UriData.FAXNO = PI_JyuData.FAXNO;
                
                // KEIJO_FL is always set to Mi here, whatever the order holds.
                PO_UriData.KEIJO_FL = FKDef.genmKeijoFl.Mi;

                PO_UriData.TEKI_CD = PI_JyuData.TEKI_CD;
                PO_UriData.TEKI_NM1 = PI_JyuData.TEKI_NM1;
                PO_UriData.TEKI_NM2 = PI_JyuData.TEKI_NM2;
                PO_UriData.MEMO = PI_JyuData.MEMO;

                PO_UriData.CNTER_Jyu = PI_JyuData.CNTER;
                PO_UriData.KNG_HSU_FL = PI_JyuData.KNG_HSU_FL;
                PO_UriData.TAX_HSU_FL = PI_JyuData.TAX_HSU_FL;
                
                PO_UriData.CNTER_Tok = PI_JyuData.CNTER_Tok;

                PO_UriData.TIKU_NM = PI_JyuData.TIKU_NM;
                PO_UriData.TOKSK_RM = PI_JyuData.TOKSK_RM;
                PO_UriData.TAN_RM = PI_JyuData.TAN_RM;
                PO_UriData.JIGYOU_RM = PI_JyuData.JIGYOU_RM;

                // Sales lines are numbered 1, 2, 3 in the order they are added, so gaps left by
                // skipped order lines close up. The original order line number is kept in JLINE_NO
                // instead.
                Now_Bd2D11Idx = 0;
                for (Cnt = 0; Cnt <= PI_JyuData.Bd.Count - 1; Cnt++)
                {
                    // Only order lines below gunyTAX_LAST_LINE_NO whose SYUKKA_FL is not All
                    // become sales lines; each one kept gets the next sales line number.
                    if (PI_JyuData.Bd[Cnt].LINE_NO < FK01.gunyTAX_LAST_LINE_NO && PI_JyuData.Bd[Cnt].SYUKKA_FL != FKDef.genmSyukkaFl.All)
                    {
                        Now_Bd2D11Idx += 1;
                        D_UriDen.Initialize();
                        
                        D_UriDen.LINE_NO = Now_Bd2D11Idx;

                        // Maps the order slip-kind code to a sales one. The last digit is kept and
                        // the leading 4 becomes 5, while the middle digit comes from the slip's
                        // GENKAKE_FL, not from the order code. For example, order code 422 gives
                        // 522 on a Cash slip, 532 on a Mae slip, and 512 on any other slip. 490
                        // and 491 map to 590 and 591 regardless of the flag.
                        switch (PI_JyuData.Bd[Cnt].DENKU_CD ?? "")
                        {
                            case "410":
                            case "420":
                            case "430":
                                switch (PO_UriData.GENKAKE_FL)
                                {
                                    case FKDef.genmGenKakeFl.Cash:
                                        D_UriDen.DENKU_CD = "520";
                                        break;
                                    case FKDef.genmGenKakeFl.Mae:
                                        D_UriDen.DENKU_CD = "530";
                                        break;
                                    default:
                                        D_UriDen.DENKU_CD = "510";
                                        break;
                                }

                                break;
                            case "412":
                            case "422":
                            case "432":
                                switch (PO_UriData.GENKAKE_FL)
                                {
                                    case FKDef.genmGenKakeFl.Cash:
                                        D_UriDen.DENKU_CD = "522";
                                        break;
                                    case FKDef.genmGenKakeFl.Mae:
                                        D_UriDen.DENKU_CD = "532";
                                        break;
                                    default:
                                        D_UriDen.DENKU_CD = "512";
                                        break;
                                }

                                break;
                            case "413":
                            case "423":
                            case "433":
                                switch (PO_UriData.GENKAKE_FL)
                                {
                                    case FKDef.genmGenKakeFl.Cash:
                                        D_UriDen.DENKU_CD = "523";
                                        break;
                                    case FKDef.genmGenKakeFl.Mae:
                                        D_UriDen.DENKU_CD = "533";
                                        break;
                                    default:
                                        D_UriDen.DENKU_CD = "513";
                                        break;
                                }

                                break;
                            case "490":
                                D_UriDen.DENKU_CD = "590";
                                break;
                            case "491":
                                D_UriDen.DENKU_CD = "591";
                                break;
                            // Any other code, including a null one, stops the whole conversion
                            // with a message listing the order number, data number, line SEQ, line
                            // number, the code and its short name.
                            default: 
                                PO_ErrMsg = "システムエラーです。\r\n" + "売上対象の受注明細に予期しない伝区が入力されています。" + "\r\n" + "（受注No＝" + PI_JyuData.JYU_NO + "\r\n" + "  受注データNo＝" + Conversions.ToString(PI_JyuData.JDATA_NO) + "\r\n" + "　受注明細SEQ＝" + Conversions.ToString(PI_JyuData.Bd[Cnt].JMEI_SEQ) + Constants.vbCrLf + "　受注行No＝" + Conversions.ToString(PI_JyuData.Bd[Cnt].LINE_NO) + Constants.vbCrLf + "　伝区コード＝" + PI_JyuData.Bd[Cnt].DENKU_CD + Constants.vbCrLf + "　伝区略称＝" + PI_JyuData.Bd[Cnt].DENKU_RM + "）";
                                return functionReturnValue;
                        }

                        // The mapped code must exist in m_DenkuUriAll, because its short name and
                        // TANKA_UPD_FL are taken from that master row.
                        DenkuIdx = FK07.FK07_GetDenkuIdx(ref m_DenkuUriAll, D_UriDen.DENKU_CD);
                        if (DenkuIdx == -1)
                        {
                            PO_ErrMsg = "システムエラーです。\r\n" + "伝区マスタに伝区コード＝" + D_UriDen.DENKU_CD + "のレコードがありません。";
                            return functionReturnValue;
                        }

                        D_UriDen.DENKU_RM = m_DenkuUriAll[DenkuIdx].DENKU_RM;
                        D_UriDen.TANKA_UPD_FL = m_DenkuUriAll[DenkuIdx].TANKA_UPD_FL;

                        // 590 and 591 lines carry only the name, spec, remarks and check mark.
                        // They get no product, quantity, amount, cost or tax fields and do not set
                        // Tax_Exsit.
                        switch (D_UriDen.DENKU_CD ?? "")
                        {
                            case "590":
                            case "591":
                                D_UriDen.HIN_NM1 = PI_JyuData.Bd[Cnt].HIN_NM1;
                                D_UriDen.KIKAKU = PI_JyuData.Bd[Cnt].KIKAKU;
                                D_UriDen.BIKOU = PI_JyuData.Bd[Cnt].BIKOU;
                                D_UriDen.BIKOU2 = PI_JyuData.Bd[Cnt].BIKOU2;
                                D_UriDen.CHECK_MK = PI_JyuData.Bd[Cnt].CHECK_MK;

                                break;
                            default:
                                Tax_Exsit = true;

                                // A line whose order line number lies from gunyNEBIKI_LAST_LINE_NO
                                // up to gunyTAX_LAST_LINE_NO is still carried over but does not
                                // count toward Nebiki_Exsit.
                                if (PI_JyuData.Bd[Cnt].LINE_NO < FK01.gunyNEBIKI_LAST_LINE_NO)
                                    Nebiki_Exsit = true;

                                // Every product line built here is marked with SYUKKA_FL All.
                                D_UriDen.SYUKKA_FL = FKDef.genmSyukkaFl.All;

                                // These fields link the sales line back to its order header and
                                // order line, so the order line number survives the renumbering
                                // above.
                                D_UriDen.JDATA_NO = PI_JyuData.JDATA_NO;
                                D_UriDen.JYU_NO = PI_JyuData.JYU_NO;
                                D_UriDen.CNTER_Jyu = PI_JyuData.CNTER;
                                
                                D_UriDen.JMEI_SEQ = PI_JyuData.Bd[Cnt].JMEI_SEQ;
                                D_UriDen.JLINE_NO = PI_JyuData.Bd[Cnt].LINE_NO;

                                D_UriDen.SOUKO_CD = PI_JyuData.Bd[Cnt].SOUKO_CD;
                                D_UriDen.SOUKO_RM = PI_JyuData.Bd[Cnt].SOUKO_RM;
                                D_UriDen.Sou_JIGYOU_CD = PI_JyuData.Bd[Cnt].Sou_JIGYOU_CD;

                                D_UriDen.HIN_CD = PI_JyuData.Bd[Cnt].HIN_CD;
                                D_UriDen.HIN_NM1 = PI_JyuData.Bd[Cnt].HIN_NM1;

                                D_UriDen.KIKAKU = PI_JyuData.Bd[Cnt].KIKAKU;

                                D_UriDen.LOT_NO = PI_JyuData.Bd[Cnt].LOT_NO;
                                D_UriDen.LOT_RENBAN = PI_JyuData.Bd[Cnt].LOT_RENBAN;
                                D_UriDen.SELL_BY_YMD = PI_JyuData.Bd[Cnt].SELL_BY_YMD;

                                D_UriDen.HIN_SYU_CD = PI_JyuData.Bd[Cnt].HIN_SYU_CD;
                                D_UriDen.HIN_SYU_RM = PI_JyuData.Bd[Cnt].HIN_SYU_RM;
                                D_UriDen.HIN_SYU_BNR = PI_JyuData.Bd[Cnt].HIN_SYU_BNR;

                                D_UriDen.TANKA_FL = PI_JyuData.Bd[Cnt].TANKA_FL;
                                D_UriDen.IRI_SUR = PI_JyuData.Bd[Cnt].IRI_SUR;
                                D_UriDen.CASE_SUR = PI_JyuData.Bd[Cnt].CASE_SUR;
                                D_UriDen.CASE_TANI_NM = PI_JyuData.Bd[Cnt].CASE_TANI_NM;

                                D_UriDen.TANI_JUR = PI_JyuData.Bd[Cnt].Hin_TANI_JUR;
                                D_UriDen.TANI_NM = PI_JyuData.Bd[Cnt].TANI_NM;

                                D_UriDen.BIKOU = PI_JyuData.Bd[Cnt].BIKOU;
                                D_UriDen.BIKOU2 = PI_JyuData.Bd[Cnt].BIKOU2;
                                D_UriDen.CHECK_MK = PI_JyuData.Bd[Cnt].CHECK_MK;

                                D_UriDen.UGSF_FL = 0;

                                D_UriDen.KAZEI_CD = PI_JyuData.Bd[Cnt].KAZEI_CD;

                                // The index returned is used without a check, so KAZEI_CD is
                                // expected to be present in m_KazeiUri.
                                KazeiIdx = FK07.FK07_GetKazeiIdx(ref m_KazeiUri, D_UriDen.KAZEI_CD);

                                D_UriDen.KAZEI_RM = m_KazeiUri[KazeiIdx].KAZEI_RM;
                                // The rate is the one in force for KAZEI_CD on DefaultDenYmd, the
                                // same date set as the slip date.
                                D_UriDen.ZEIRIT = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, D_UriDen.KAZEI_CD, m_KjnDate.DefaultDenYmd);

                                D_UriDen.Hin_JIGYOU_CD = PI_JyuData.Bd[Cnt].Hin_JIGYOU_CD;
                                D_UriDen.Hin_LOT_FL = PI_JyuData.Bd[Cnt].Hin_LOT_FL;
                                D_UriDen.Hin_JUR_HISSU_FL = PI_JyuData.Bd[Cnt].Hin_JUR_HISSU_FL;
                                D_UriDen.Hin_KAZEI_URICD = PI_JyuData.Bd[Cnt].Hin_KAZEI_URICD;
                                D_UriDen.Hin_HGEN_TNK_NUKI = PI_JyuData.Bd[Cnt].Hin_HGEN_TNK_NUKI;
                                D_UriDen.Hin_TANI_JUR = PI_JyuData.Bd[Cnt].Hin_TANI_JUR;
                                D_UriDen.Hin_JUR_TANI_NM = PI_JyuData.Bd[Cnt].Hin_JUR_TANI_NM;
                                D_UriDen.Hin_HIRI_SUR = PI_JyuData.Bd[Cnt].Hin_HIRI_SUR;
                                D_UriDen.Hin_ZAIKO_YOUHI = PI_JyuData.Bd[Cnt].Hin_ZAIKO_YOUHI;
                                D_UriDen.Hin_GENKA_HOU = PI_JyuData.Bd[Cnt].Hin_GENKA_HOU;

                                // Three candidate cost unit prices are prepared: the standard one
                                // from the product data, the last purchase price, and the
                                // warehouse moving average. Each of the last two is filled only
                                // when the product's cost method calls for it and is zero
                                // otherwise.
                                D_UriDen.GenTnk_Standard = D_UriDen.Hin_HGEN_TNK_NUKI;

                                if (D_UriDen.Hin_GENKA_HOU == FKDef.genmGenkaHou.LastSir)
                                {
                                    // Any nonzero result from GetLastSirTnk aborts the conversion
                                    // with the message it set. The line's own TANKA_FL and the
                                    // cost reference date GenkaKjnYmd are passed to it.
                                    if (GetLastSirTnk(D_UriDen.HIN_CD, m_Target.TAX_PROC_FL, D_UriDen.ZEIRIT,
                                        D_UriDen.TANKA_FL, m_KjnDate.GenkaKjnYmd, ref D_UriDen.GenTnk_LastSir, ref PO_ErrMsg) != 0)
                                    {
                                        return functionReturnValue;
                                    }
                                }
                                else
                                {
                                    D_UriDen.GenTnk_LastSir = default;
                                }

                                // The moving average is looked up only when gunyUSE_SOUKO is Ari.
                                // Unlike the check above, only a result of exactly -255 counts as
                                // failure.
                                if (D_UriDen.Hin_GENKA_HOU == FKDef.genmGenkaHou.SoukoMovingAvg && FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
                                {
                                    if (CalcSoukoAvgTnk(D_UriDen.SOUKO_CD, D_UriDen.HIN_CD, D_UriDen.TANKA_FL, D_UriDen.IRI_SUR,
                                                                m_Target.TAX_PROC_FL, D_UriDen.ZEIRIT,
                                                                m_KjnDate.GenkaKjnYmd, ref D_UriDen.GenTnk_SoukoAvg, ref PO_ErrMsg) == -255)
                                    {
                                        return functionReturnValue;
                                    }
                                }
                                else
                                {
                                    D_UriDen.GenTnk_SoukoAvg = default;
                                }

                                // A cost unit price is set only for codes 510/520/530 and
                                // 511/521/531; every other code, including the 512- and 513-type
                                // codes the mapping above can produce, gets zero. For the
                                // moving-average method, and for the last-purchase method when the
                                // order-cost option is off, a zero candidate falls back to the
                                // standard price. For example, a GenTnk_LastSir of 0 gives
                                // Hin_HGEN_TNK_NUKI.
                                switch (D_UriDen.DENKU_CD ?? "")
                                {
                                    case "510":
                                    case "520":
                                    case "530":
                                    case "511":
                                    case "521":
                                    case "531":
                                        switch (D_UriDen.Hin_GENKA_HOU)
                                        {
                                            case FKDef.genmGenkaHou.LastSir:
                                                // When gkinoURI_USE_JYUGENKA is on, the order line's
                                                // cost unit price is used as is, with no fallback
                                                // when it is zero.
                                                if (FK01.gkinoURI_USE_JYUGENKA)
                                                {
                                                    D_UriDen.GENTANKA = PI_JyuData.Bd[Cnt].GENTANKA;
                                                }
                                                else
                                                {
                                                    D_UriDen.GENTANKA =  D_UriDen.GenTnk_LastSir;
                                                    if (D_UriDen.GENTANKA == 0)
                                                        D_UriDen.GENTANKA = D_UriDen.GenTnk_Standard;
                                                }

                                                break;
                                            case FKDef.genmGenkaHou.SoukoMovingAvg:
                                                D_UriDen.GENTANKA =  D_UriDen.GenTnk_SoukoAvg;
                                                if (D_UriDen.GENTANKA == 0)
                                                    D_UriDen.GENTANKA = D_UriDen.GenTnk_Standard;

                                                break;
                                            case FKDef.genmGenkaHou.StandardCost:
                                                if (FK01.gkinoURI_USE_JYUGENKA)
                                                {
                                                    D_UriDen.GENTANKA = PI_JyuData.Bd[Cnt].GENTANKA;
                                                }
                                                else
                                                {
                                                    D_UriDen.GENTANKA = D_UriDen.GenTnk_Standard;
                                                }

                                                break;
                                            default:
                                                D_UriDen.GENTANKA = default;
                                                break;
                                        }

                                        break;
                                    default:
                                        D_UriDen.GENTANKA = default;
                                        break;
                                }

                                // The Other fields hold what earlier shipments of this order line
                                // already took, and the quantities to sell are what remains. For
                                // example, an order of 100 with 40 already shipped gives SUR 60;
                                // JUR is reduced the same way.
                                D_UriDen.SyukkaCnt_Other = PI_JyuData.Bd[Cnt].SyukkaCnt;
                                D_UriDen.SyukkaSur_Other = PI_JyuData.Bd[Cnt].SyukkaSur;
                                D_UriDen.SyukkaJur_Other = PI_JyuData.Bd[Cnt].SyukkaJur;
                                D_UriDen.SyukkaKin_Other = PI_JyuData.Bd[Cnt].SyukkaKin;
                                D_UriDen.JyuSur = PI_JyuData.Bd[Cnt].SUR;
                                D_UriDen.JyuJur = PI_JyuData.Bd[Cnt].JUR;
                                D_UriDen.JyuKin = PI_JyuData.Bd[Cnt].KIN;
                                D_UriDen.SUR = D_UriDen.JyuSur - D_UriDen.SyukkaSur_Other;
                                D_UriDen.JUR = D_UriDen.JyuJur - D_UriDen.SyukkaJur_Other;

                                // Case count is recomputed from the remaining quantity; when
                                // IRI_SUR is zero the order's CASE_SUR copied above is kept, which
                                // avoids dividing by zero. For example, SUR 60 with IRI_SUR 24
                                // gives 2.5, rounded UpDown to gKetaSUR_SYOSU_CALC decimals.
                                if (D_UriDen.IRI_SUR != 0)
                                {
                                    D_UriDen.CASE_SUR = Conversions.ToDecimal(Com07.COM07_RoundDecimal(D_UriDen.SUR / D_UriDen.IRI_SUR, FK01.gKetaSUR_SYOSU_CALC, Com07.Com07_RoundKbn.UpDown, false));
                                }

                                // The order's cost amount is reused only when nothing has been
                                // shipped yet, the order-cost option is on, and the product is not
                                // on the moving average. Otherwise cost is the remaining units,
                                // JUR or cases (chosen by TANKA_FL) times GENTANKA, rounded to a
                                // whole amount with m_Toksk.KNG_HSU_FL. A TANKA_FL outside those
                                // three leaves GENKA unchanged.
                                if (D_UriDen.SyukkaCnt_Other == 0 && FK01.gkinoURI_USE_JYUGENKA && D_UriDen.Hin_GENKA_HOU != FKDef.genmGenkaHou.SoukoMovingAvg)
                                {
                                    D_UriDen.GENKA = PI_JyuData.Bd[Cnt].GENKA;
                                }
                                else
                                {
                                    switch (D_UriDen.TANKA_FL)
                                    {
                                        case FKDef.genmTankaFl.parSur:
                                            D_UriDen.GENKA = Conversions.ToDecimal(Com07.COM07_RoundDecimal(D_UriDen.SUR * D_UriDen.GENTANKA, 0, (Com07.Com07_RoundKbn)m_Toksk.KNG_HSU_FL, true));
                                            break;
                                        case FKDef.genmTankaFl.parJur:
                                            D_UriDen.GENKA = Conversions.ToDecimal(Com07.COM07_RoundDecimal(D_UriDen.JUR * D_UriDen.GENTANKA, 0, (Com07.Com07_RoundKbn)m_Toksk.KNG_HSU_FL, true));
                                            break;
                                        case FKDef.genmTankaFl.parCase:
                                            D_UriDen.GENKA = Conversions.ToDecimal(Com07.COM07_RoundDecimal(D_UriDen.CASE_SUR * D_UriDen.GENTANKA, 0, (Com07.Com07_RoundKbn)m_Toksk.KNG_HSU_FL, true));
                                            break;
                                    }
                                }

                                // The unit price is always the order's and is never recomputed.
                                D_UriDen.TANKA = PI_JyuData.Bd[Cnt].TANKA;

                                // With no earlier shipment, the order amount is taken whole,
                                // keeping its own rounding. Otherwise the remainder is priced
                                // again by TANKA_FL and rounded with m_Toksk.KNG_HSU_FL. If the
                                // unit price or the chosen quantity is zero, the amount is the
                                // order amount less the shipped amount; for example, 10000 minus
                                // 3000 gives 7000.
                                if (D_UriDen.SyukkaCnt_Other == 0)
                                {
                                    D_UriDen.KIN = D_UriDen.JyuKin;
                                }
                                else
                                {
                                    switch (D_UriDen.TANKA_FL)
                                    {
                                        case FKDef.genmTankaFl.parSur:
                                            if (D_UriDen.TANKA == 0 || D_UriDen.SUR == 0)
                                            {
                                                D_UriDen.KIN = D_UriDen.JyuKin - D_UriDen.SyukkaKin_Other;
                                            }
                                            else
                                            {
                                                D_UriDen.KIN = Conversions.ToDecimal(Com07.COM07_RoundDecimal(D_UriDen.SUR * D_UriDen.TANKA, 0, (Com07.Com07_RoundKbn)m_Toksk.KNG_HSU_FL, true));
                                            }

                                            break;
                                        case FKDef.genmTankaFl.parJur:
                                            if (D_UriDen.TANKA == 0 || D_UriDen.JUR == 0)
                                            {
                                                D_UriDen.KIN = D_UriDen.JyuKin - D_UriDen.SyukkaKin_Other;
                                            }
                                            else
                                            {
                                                D_UriDen.KIN = Conversions.ToDecimal(Com07.COM07_RoundDecimal(D_UriDen.JUR * D_UriDen.TANKA, 0, (Com07.Com07_RoundKbn)m_Toksk.KNG_HSU_FL, true));
                                            }

                                            break;
                                        case FKDef.genmTankaFl.parCase:
                                            if (D_UriDen.TANKA == 0 || D_UriDen.CASE_SUR == 0)
                                            {
                                                D_UriDen.KIN = D_UriDen.JyuKin - D_UriDen.SyukkaKin_Other;
                                            }
                                            else
                                            {
                                                D_UriDen.KIN = Conversions.ToDecimal(Com07.COM07_RoundDecimal(D_UriDen.CASE_SUR * D_UriDen.TANKA, 0, (Com07.Com07_RoundKbn)m_Toksk.KNG_HSU_FL, true));
                                            }

                                            break;
                                    }
                                }

                                // IKKATUZEI is cleared, then AutoCalc_LineZei fills the line's
                                // ZEIOFF and ZEI from KIN. It uses the slip's tax-processing flag,
                                // the order's tax rounding flag and the rate found above.
                                D_UriDen.IKKATUZEI = default;

                                AutoCalc_LineZei(D_UriDen.KIN, m_Target.TAX_PROC_FL, PO_UriData.TAX_HSU_FL, D_UriDen.ZEIRIT, ref D_UriDen.ZEIOFF, ref D_UriDen.ZEI);

                                // The cost amount is stored again as GEN_ZEIOFF.
                                D_UriDen.GEN_ZEIOFF = D_UriDen.GENKA;
                                
                                break;
                        }

                        // Every line added, 590/591 included, goes into the per-rate totals before
                        // being appended. For 590/591 lines, the amount and tax fields were not
                        // set in this method.
                        AddToTotalByZeirit(D_UriDen.KAZEI_CD, D_UriDen.KAZEI_RM, D_UriDen.ZEIRIT, D_UriDen.KIN, D_UriDen.ZEIOFF, D_UriDen.ZEI);

                        PO_UriData.Bd.Add(D_UriDen);
                    }
                }

                // Both checks report the same message. The first fires when no product line was
                // carried over at all. The second fires when every carried-over product line came
                // from the band at or above gunyNEBIKI_LAST_LINE_NO.
                if (Tax_Exsit == false)
                {
                    PO_ErrMsg = "指定された受注伝票は全行出荷済みです。";
                    return functionReturnValue;
                }

                if (Nebiki_Exsit == false)
                {
                    PO_ErrMsg = "指定された受注伝票は全行出荷済みです。";
                    return functionReturnValue;
                }

                // The slip-level tax pass runs once, after every line has gone through
                // AddToTotalByZeirit.
                CalcDenpyoZei(false);

                functionReturnValue = 0;
            }

            catch (Exception ex)
            {
                // Frame 0 of a new StackTrace is this method, so the message gives the exception
                // text followed by the reflected type and this method's name. The VB Err object is
                // then cleared and -255 is returned.
                var stc = new StackTrace();
                var stf = stc.GetFrame(0);

                PO_ErrMsg = ex.Message + "\r\n\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
                Information.Err().Clear();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Prepares the form's m_UriNew lines. Every line below gunyTAX_LAST_LINE_NO gets its cost
        /// candidates and line tax recomputed and is added to the per-rate totals; every line at or
        /// above it is moved into m_TaxLineOldData. It returns 0, or -255 with PO_ErrMsg set when a
        /// cost lookup fails or an exception occurs. On a lookup failure, lines already processed
        /// keep their new values and no tax line has been removed yet.
        /// </summary>
        int PullOutTaxInfoFromBdList(ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;
            CLS_D11_Uri.gtypUriBd D_UriDen;
            CLS_D11_Uri.gtypUriBd D_TaxDen;
            List<int> D_TaxMei_Seq;    // ［税行明細SEQ］列テーブル
            int Ii;                    // 行数保持変数
            int Jj;
            
            try
            {
                PO_ErrMsg = "";

                D_UriDen = new CLS_D11_Uri.gtypUriBd();

                D_TaxMei_Seq = new List<int>();

                for (Ii = 0; Ii <= m_UriNew.Bd.Count - 1; Ii++)        // 明細データ件数分ループ
                {
                    // Each line is read, changed, and written back at the end of the pass, so the
                    // updated fields stay in the list.
                    D_UriDen = m_UriNew.Bd[Ii];

                    // Tax lines are only noted by MEI_SEQ here, because removing them inside this
                    // forward loop would shift the indexes still to be visited.
                    if (D_UriDen.LINE_NO >= FK01.gunyTAX_LAST_LINE_NO)
                    {
                        D_TaxMei_Seq.Add(D_UriDen.MEI_SEQ);
                    }
                    else
                    {
                        D_UriDen.GenTnk_Standard = D_UriDen.Hin_HGEN_TNK_NUKI;

                        // Here the cost lookups always pass parSur as the unit flag, whatever the
                        // line's TANKA_FL. GENTANKA, GENKA and KIN are not recalculated; only the
                        // candidate prices and the tax are.
                        if (D_UriDen.Hin_GENKA_HOU == FKDef.genmGenkaHou.LastSir)
                        {
                            if (GetLastSirTnk(D_UriDen.HIN_CD, m_Target.TAX_PROC_FL, D_UriDen.ZEIRIT,
                                FKDef.genmTankaFl.parSur, m_KjnDate.GenkaKjnYmd, ref D_UriDen.GenTnk_LastSir, ref PO_ErrMsg) != 0)
                            {
                                return functionReturnValue;
                            }
                        }
                        else
                        {
                            D_UriDen.GenTnk_LastSir = default;
                        }

                        if (D_UriDen.Hin_GENKA_HOU == FKDef.genmGenkaHou.SoukoMovingAvg && FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
                        {
                            if (CalcSoukoAvgTnk(D_UriDen.SOUKO_CD, D_UriDen.HIN_CD, FKDef.genmTankaFl.parSur, D_UriDen.IRI_SUR,
                                                        m_Target.TAX_PROC_FL, D_UriDen.ZEIRIT,
                                                        m_KjnDate.GenkaKjnYmd, ref D_UriDen.GenTnk_SoukoAvg, ref PO_ErrMsg) == -255)
                            {
                                return functionReturnValue;
                            }
                        }
                        else
                        {
                            D_UriDen.GenTnk_SoukoAvg = default;
                        }

                        // Tax rounding here comes from m_Toksk.TAX_HSU_FL rather than from the
                        // slip header.
                        AutoCalc_LineZei(D_UriDen.KIN, m_Target.TAX_PROC_FL, m_Toksk.TAX_HSU_FL, D_UriDen.ZEIRIT, ref D_UriDen.ZEIOFF, ref D_UriDen.ZEI);
                        AddToTotalByZeirit(D_UriDen.KAZEI_CD, D_UriDen.KAZEI_RM, D_UriDen.ZEIRIT, D_UriDen.KIN, D_UriDen.ZEIOFF, D_UriDen.ZEI);
                    }

                    m_UriNew.Bd[Ii] = D_UriDen;
                }

                // 税行情報をリストから削除（保存せず、保存前の状態に戻すための情報として保持）
                if (D_TaxMei_Seq.Count > 0)
                {
                    // For each noted MEI_SEQ, the list is searched from the end, and only the
                    // first match found is moved to m_TaxLineOldData and removed. If MEI_SEQ
                    // values repeat, each noted occurrence removes one line.
                    for (Ii = 0; Ii <= D_TaxMei_Seq.Count - 1; Ii++)
                    {
                        for (Jj = m_UriNew.Bd.Count - 1; Jj >= 0; Jj -= 1)
                        {
                            D_TaxDen = m_UriNew.Bd[Jj];
                            if (D_TaxDen.MEI_SEQ == D_TaxMei_Seq[Ii])
                            {
                                m_TaxLineOldData.Add(D_TaxDen);
                                m_UriNew.Bd.RemoveAt(Jj);
                                break;
                            }
                        }
                    }
                }

                if (m_Target.TAX_PROC_FL == FKDef.genmTaxProcFl.DenUti)
                {
                    CalcDenpyoZei(false);       // 各行消費税を再計算するとおかしくなるので、伝票内税時のみ消費税計算処理を呼び出す
                }

                functionReturnValue = 0;
                return functionReturnValue;
            }
            catch (Exception ex)
            {
                var stc = new StackTrace();
                var stf = stc.GetFrame(0);

                PO_ErrMsg = ex.Message + "\r\n\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
                Information.Err().Clear();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Moves every m_UriNew line whose LINE_NO lies from gunyNEBIKI_LAST_LINE_NO up to, but not
        /// including, gunyTAX_LAST_LINE_NO into m_NebikiLineOldData and removes it from the list.
        /// It returns 0, or -255 with PO_ErrMsg set if an exception occurs.
        /// </summary>
        int PullOutNebikiInfoFromBdList(ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;
            CLS_D11_Uri.gtypUriBd D_UriMei;
            int Ii;   // 行数保持変数

            try
            {
                PO_ErrMsg = "";
                
                D_UriMei = new CLS_D11_Uri.gtypUriBd();

                // The loop runs backwards so RemoveAt does not shift lines still to be visited. As
                // a result, moved lines are added in reverse order; for example, lines at indexes
                // 5 and 7 are added as 7, then 5.
                for (Ii = m_UriNew.Bd.Count - 1; Ii >= 0; Ii-=1)        // 明細データ件数分ループ
                {
                    D_UriMei = m_UriNew.Bd[Ii];

                    if (D_UriMei.LINE_NO >= FK01.gunyNEBIKI_LAST_LINE_NO && D_UriMei.LINE_NO < FK01.gunyTAX_LAST_LINE_NO)
                    {
                        m_NebikiLineOldData.Add(D_UriMei);
                        m_UriNew.Bd.RemoveAt(Ii);
                    }
                }

                functionReturnValue = 0;
                return functionReturnValue;
            }
            catch (Exception ex)
            {
                var stc = new StackTrace();
                var stf = stc.GetFrame(0);

                PO_ErrMsg = ex.Message + "\r\n\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
                Information.Err().Clear();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Does the same move as PullOutNebikiInfoFromBdList, but tests the band on JLINE_NO, the
        /// order line number kept on each line, since lines built by MakeUriData_From_JyuData are
        /// renumbered from 1. Lines whose JLINE_NO was not set in that method, such as 590/591
        /// lines, are tested with whatever value Initialize gave them.
        /// </summary>
        int PullOutNebikiInfoFromBdList_Jyu(ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;
            CLS_D11_Uri.gtypUriBd D_UriMei;
            int Ii;   // 行数保持変数

            try
            {
                PO_ErrMsg = "";

                D_UriMei = new CLS_D11_Uri.gtypUriBd();

                for (Ii = m_UriNew.Bd.Count - 1; Ii >= 0; Ii-=1)        // 明細データ件数分ループ
                {
                    D_UriMei = m_UriNew.Bd[Ii];

                    if (D_UriMei.JLINE_NO >= FK01.gunyNEBIKI_LAST_LINE_NO && D_UriMei.JLINE_NO < FK01.gunyTAX_LAST_LINE_NO)
                    {
                        m_NebikiLineOldData.Add(D_UriMei);
                        m_UriNew.Bd.RemoveAt(Ii);
                    }
                }

                functionReturnValue = 0;
                return functionReturnValue;
            }
            catch (Exception ex)
            {
                var stc = new StackTrace();
                var stf = stc.GetFrame(0);

                PO_ErrMsg = ex.Message + "\r\n\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
                Information.Err().Clear();
            }

            return functionReturnValue;
        }
    }
}

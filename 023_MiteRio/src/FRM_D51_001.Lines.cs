using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;
namespace MiteRio
{
    public partial class FRM_D51_001 : FRM_COM01_001
    {
        private static string SqlEsc(string PI_Value)
        {
            return PI_Value == null ? "" : PI_Value.Replace("'", "''");
        }

        private int GetMeisaiData(ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;
            Com01Def.Com01Err ComErr = default;
            string strSQL;
            DataSet DS = null;
            typMeisai Meisai = default;

            try
            {
                PO_ErrMsg = "";
                m_Meisai.Clear();
                strSQL = MakeSqlRead();

                DS = new DataSet();
                ComErr = FK01.gcnnMain.ExecuteAdapter(strSQL, ref DS, "");
                if (ComErr != Com01Def.Com01Err.Ok)
                {
                    if (ComErr == Com01Def.Com01Err.Inv)
                    {
                        functionReturnValue = 15;
                        PO_ErrMsg = "指定された倉庫・商品分類のﾃﾞｰﾀが存在しません。" + "\r\n"
                                  + "指定された倉庫に商品在庫が登録されていない、もしくは指定された商品分類に商品が属していません。" + "\r\n"
                                  + "『倉庫別商品登録』で商品在庫のデータが登録されている、もしくは『商品登録』で商品分類に属している商品が存在するか確認して下さい。";
                    }
                    else
                    {
                        PO_ErrMsg = "倉庫別商品在庫マスタ、商品マスタ、倉庫商品累計の読み込みに失敗しました。";
                    }
                    return functionReturnValue;
                }

                int buf;


                buf = DS.Tables[0].Rows.Count - 1;

                for (int RowCnt = 0, loopTo = buf; RowCnt <= loopTo; RowCnt++)
                {
                    var row = DS.Tables[0].Rows[RowCnt];
                    if (!(chkJogaiTyoboSurZero.Checked && Conversions.ToDecimal(row["ST_KAZN_SUR"]) + Conversions.ToDecimal(row["RUIKEI_SUR"]) == 0m))
                    {
                        Meisai.Initialize();
                        Meisai.HIN_CD = Conversions.ToString(row["HIN_CD"]).Trim();
                        Meisai.HIN_NM1 = Conversions.ToString(row["HIN_NM"]).Trim();
                        Meisai.KIKAKU = Conversions.ToString(row["HIN_NM2"]).Trim();
                        Meisai.TANI_NM = Conversions.ToString(row["TANI_NM"]).Trim();
                        Meisai.TYOUBO_SUR = Conversions.ToDecimal(row["ST_KAZN_SUR"]) + Conversions.ToDecimal(row["RUIKEI_SUR"]);
                        Meisai.TANA_SUR = Meisai.TYOUBO_SUR;
                        Meisai.GAP_SUR = 0m;
                        switch ((FKDef.genmTanaHou)Conversions.ToInteger(row["TANA_HOU"]))
                        {
                            case FKDef.genmTanaHou.LastSir:
                                {
                                    Meisai.TANA_HOU_NM = "最終仕入";
                                    break;
                                }
                            case FKDef.genmTanaHou.SoukoMovingAvg:
                                {
                                    Meisai.TANA_HOU_NM = "倉移動平均";
                                    break;
                                }

                            default:
                                {
                                    Meisai.TANA_HOU_NM = "標準原価";
                                    break;
                                }
                        }

                        Meisai.BIKOU = "";
                        Meisai.CHECK_MK = false;

                        Meisai.HIN_SYU_CD = Conversions.ToString(row["HIN_SYU_CD_NSK"]).Trim();
                        Meisai.Hin_HGEN_TNK_NUKI = Conversions.ToDecimal(row["HGEN_TNK_NUKI"]);
                        Meisai.Hin_TANI_JUR = Conversions.ToDecimal(row["TANI_JUR"]);
                        Meisai.Hin_HIRI_SUR = Conversions.ToDecimal(row["HIRI_SUR"]);
                        Meisai.Hin_TANA_HOU = (FKDef.genmTanaHou)Conversions.ToInteger(row["TANA_HOU"]);
                        Meisai.Hin_KNG_HSU_FL = (FKDef.genmKngHsuFl)Conversions.ToInteger(row["KNG_HSU_FL"]);
                        Meisai.Shm_ST_KAZN_YMD = Conversions.ToString(row["ST_KAZN_YMD"]).Trim();
                        Meisai.Shm_ST_KAZN_SUR = Conversions.ToDecimal(row["ST_KAZN_SUR"]);
                        Meisai.Shm_ST_KAZN_KIN_NUKI = Conversions.ToDecimal(row["ST_KAZN_KIN_NUKI"]);
                        Meisai.Shr_RUIKEI_SUR = Conversions.ToDecimal(row["RUIKEI_SUR"]);
                        Meisai.Shr_RUIKEI_ZEIOFF = Conversions.ToDecimal(row["RUIKEI_ZEIOFF"]);

                        m_Meisai.Add(Meisai);
                    }
                }

                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                var e = ex;
                var objStackTrace = new StackTrace();
                var objStackFrame = objStackTrace.GetFrame(0);
                PO_ErrMsg = e.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            finally
            {
                try
                {
                    if (DS != null)
                    {
                        DS.Dispose();
                        DS = null;
                    }
                }
                catch (Exception ex)
                {
                    Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                    var e = ex;
                    Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                }
            }

            return functionReturnValue;
        }

        private string MakeSqlRead()
        {
            string MakeSqlRead = "";
            MakeSqlRead = "";
            MakeSqlRead += "SELECT ";
            MakeSqlRead += " SHM.HIN_CD, SHM.CNTER, ";
            MakeSqlRead += " SHM.ST_KAZN_YMD, SHM.ST_KAZN_SUR, ";
            MakeSqlRead += " SHM.ST_KAZN_KIN_NUKI, ";
            MakeSqlRead += " HN.HIN_NM, HN.HIN_NM2, HN.HIN_SYU_CD_NSK, ";
            MakeSqlRead += " HN.TANA_HOU, HN.TANI_JUR, HN.HIRI_SUR, ";
            MakeSqlRead += " HN.HGEN_TNK_NUKI, HN.HGEN_CASE_TNK_NUKI, ";
            MakeSqlRead += " HN.TANKA_FL, HN.KNG_HSU_FL, HN.TANI_NM, ";
            MakeSqlRead += " ISNULL(SUM(SHR.SUR), 0) AS RUIKEI_SUR, ";
            MakeSqlRead += " ISNULL(SUM(SHR.ZEIOFF), 0) AS RUIKEI_ZEIOFF ";
            MakeSqlRead += "FROM ";
            MakeSqlRead += " M53_SOUKO_HIN AS SHM ";
            MakeSqlRead += " INNER JOIN M52_HIN AS HN ON ";
            MakeSqlRead += "  (SHM.KAISYA_CD = HN.KAISYA_CD AND ";
            MakeSqlRead += "   SHM.HIN_CD = HN.HIN_CD) ";
            MakeSqlRead += " LEFT JOIN R31_SOUKO_HIN AS SHR ON ";
            MakeSqlRead += "  (SHM.KAISYA_CD = SHR.KAISYA_CD AND ";
            MakeSqlRead += "   SHM.SOUKO_CD = SHR.SOUKO_CD AND ";
            MakeSqlRead += "   SHM.HIN_CD = SHR.HIN_CD AND ";
            if (FK01.gunyZAIKO_KJN == FKDef.genmZaikoKjn.HaitYmd)
            {
                MakeSqlRead += " SHR.INOUT_YMD > SHM.ST_KAZN_YMD AND ";
                MakeSqlRead += " SHR.INOUT_YMD <= '" + SqlEsc(txtDenYmd.Text) + "' ";
            }
            else
            {
                MakeSqlRead += " SHR.DEN_YMD > SHM.ST_KAZN_YMD AND ";
                MakeSqlRead += " SHR.DEN_YMD <= '" + SqlEsc(txtDenYmd.Text) + "' ";
            }
            MakeSqlRead += "  ) ";
            MakeSqlRead += "WHERE ";
            MakeSqlRead += " SHM.SOUKO_CD = '" + SqlEsc(Strings.Trim(txtSoukoCd.Text)) + "' AND ";
            MakeSqlRead += " HN.SIYO_KBN = " + Conversions.ToString(1) + " AND ";
            MakeSqlRead += " HN.ZAIKO_YOUHI = " + Conversions.ToString(1) + " AND ";
            MakeSqlRead += " HN.LOT_FL <> " + Conversions.ToString(1) + " AND ";
            if (Operators.CompareString(Strings.Trim(txtHinBnrCd.Text), "", false) != 0)
            {
                MakeSqlRead += " HN.HIN_BNR_CD1 = '" + SqlEsc(Strings.Trim(txtHinBnrCd.Text)) + "' AND ";
            }

            if (Operators.CompareString(Strings.Trim(txtHinCd_Fr.Text), "", false) != 0)
            {
                MakeSqlRead += " SHM.HIN_CD >= '" + SqlEsc(Strings.Trim(txtHinCd_Fr.Text)) + "' AND ";
            }

            if (Operators.CompareString(Strings.Trim(txtHinCd_To.Text), "", false) != 0)
            {
                MakeSqlRead += " SHM.HIN_CD <= '" + SqlEsc(Strings.Trim(txtHinCd_To.Text)) + "' AND ";
            }

            MakeSqlRead += " SHM.KAISYA_CD = '" + FK01.gstrKaiCd + "' ";
            MakeSqlRead += "GROUP BY ";
            MakeSqlRead += " SHM.HIN_CD, SHM.CNTER, ";
            MakeSqlRead += " SHM.ST_KAZN_YMD, SHM.ST_KAZN_SUR, ";
            MakeSqlRead += " SHM.ST_KAZN_KIN_NUKI, ";
            MakeSqlRead += " HN.HIN_NM, HN.HIN_NM2, HN.HIN_SYU_CD_NSK, ";
            MakeSqlRead += " HN.TANA_HOU, HN.TANI_JUR, HN.HIRI_SUR, ";
            MakeSqlRead += " HN.HGEN_TNK_NUKI, HN.HGEN_CASE_TNK_NUKI, ";
            MakeSqlRead += " HN.TANKA_FL, HN.KNG_HSU_FL, HN.TANI_NM ";
            MakeSqlRead += "ORDER BY ";
            MakeSqlRead += " SHM.HIN_CD ";
            return MakeSqlRead;
        }

        private int GetLastSirTnk(string PI_HinCd, FKDef.genmTaxProcFl PI_TaxProcFl, int PI_Zeirit, FKDef.genmTankaFl PI_TankaFl, string PI_GenkaKjnYmd, ref decimal PO_LastSirTnk, ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;
            Com01Def.Com01Err ComErr;
            string strSQL;
            DataSet DS = null;

            try
            {
                PO_LastSirTnk = 0m;
                PO_ErrMsg = "";

                strSQL = "";
                strSQL += "SELECT TOP 1 ";
                strSQL += " SB.HAIFU_TANKA ";
                strSQL += "FROM ";
                strSQL += " D31_SIR_HD AS SH ";
                strSQL += " INNER JOIN D32_SIR_BD AS SB ON ";
                strSQL += "  (SH.KAISYA_CD = SB.KAISYA_CD AND ";
                strSQL += "   SH.DATA_NO = SB.DATA_NO) ";
                strSQL += " INNER JOIN C06_DENKU AS DN ON ";
                strSQL += "  (SB.KAISYA_CD = DN.KAISYA_CD AND ";
                strSQL += "   SB.DENKU_CD = DN.DENKU_CD) ";
                strSQL += " INNER JOIN M42_SIRSK AS SR ON ";
                strSQL += "  (SH.KAISYA_CD = SR.KAISYA_CD AND ";
                strSQL += "   SH.SIRSK_CD = SR.SIRSK_CD) ";
                strSQL += "WHERE ";
                strSQL += " SB.HIN_CD = '" + SqlEsc(Strings.Trim(PI_HinCd)) + "' AND ";
                strSQL += " SB.TANKA_FL = " + Conversions.ToString((int)PI_TankaFl) + " AND ";
                strSQL += " DN.TANKA_UPD_FL <> " + Conversions.ToString(0) + " AND ";
                if (Operators.CompareString(Strings.Trim(PI_GenkaKjnYmd), "", false) != 0)
                {
                    strSQL += " SH.DEN_YMD <= '" + SqlEsc(Com06.Com06_99toDD(PI_GenkaKjnYmd)) + "' AND ";
                }

                strSQL += " SH.KAISYA_CD = '" + FK01.gstrKaiCd + "' ";
                strSQL += "ORDER BY ";
                strSQL += " SH.DEN_YMD DESC, SH.DATA_NO DESC, SB.LINE_NO DESC, SB.MEI_SEQ DESC ";

                DS = new DataSet();
                ComErr = FK01.gcnnMain.ExecuteAdapter(strSQL, ref DS, "");
                if (ComErr != Com01Def.Com01Err.Ok)
                {
                    if (ComErr == Com01Def.Com01Err.Inv)
                    {
                        functionReturnValue = 0;
                    }
                    else
                    {
                        PO_ErrMsg = "最終仕入単価の取得に失敗しました。" + "\r\n" + "（仕入データ、伝区マスタ、仕入先マスタの読み込みエラー）";
                    }
                    return functionReturnValue;
                }

                decimal decLastSirTnk;

                decLastSirTnk = Conversions.ToDecimal(DS.Tables[0].Rows[0]["HAIFU_TANKA"]);

                PO_LastSirTnk = decLastSirTnk;
                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                var e = ex;
                var objStackTrace = new StackTrace();
                var objStackFrame = objStackTrace.GetFrame(0);
                PO_ErrMsg = e.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            finally
            {
                try
                {
                    if (DS != null)
                    {
                        DS.Dispose();
                        DS = null;
                    }
                }
                catch (Exception ex)
                {
                    Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                    var e = ex;
                    Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                }
            }

            return functionReturnValue;
        }

        private int CalcSoukoAvgTnk(FKDef.genmTankaFl PI_TankaFl, decimal PI_IriSur, decimal PI_StKaznSur, decimal PI_StKaznKinNuki, decimal PI_RuikeiSur, decimal PI_RuikeiZeioff, ref decimal PO_SoukoAvgTnk, ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;
            try
            {
                PO_SoukoAvgTnk = 0m;
                PO_ErrMsg = "";
                decimal decTanka;

                if (PI_StKaznSur + PI_RuikeiSur == 0m)
                {
                    decTanka = 0m;
                }
                else
                {
                    decTanka = (PI_StKaznKinNuki + PI_RuikeiZeioff) / (PI_StKaznSur + PI_RuikeiSur);
                }

                decTanka = Conversions.ToDecimal(Com07.COM07_RoundDecimal(decTanka, FK01.gKetaTANKA_SYOSU_CALC, Com07.Com07_RoundKbn.UpDown, false));

                PO_SoukoAvgTnk = decTanka;

                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                var e = ex;
                var objStackTrace = new StackTrace();
                var objStackFrame = objStackTrace.GetFrame(0);
                PO_ErrMsg = e.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }

        private int SetSpdFromList(List<typMeisai> PI_Bd, ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;
            try
            {
                PO_ErrMsg = "";
                spd1_Main.RowCount = 0;

                int RowCnt;
                int Cmn;

                ref var withBlock = ref m_SpdInfo;
                int buf;

                buf = PI_Bd.Count - 1;

                for (RowCnt = 0; RowCnt <= buf; RowCnt++)
                {
                    var argspd1_Main = spd1_Main;
                    bool blnRet = false;
                    SpdComm2.AddNewRow(ref m_SpdInfo, ref argspd1_Main, spd1_Main.RowCount, SpdComm2.cellBorderType.None, null);
                    Cmn = RowCnt * withBlock.DanSuu;
                    SpdComm.SetCellValue_String(ref argspd1_Main, Cmn + withBlock.Fld[0].Dan, withBlock.Fld[0].Retu, PI_Bd[RowCnt].HIN_CD, ref blnRet);
                    blnRet = false;
                    SpdComm.SetCellValue_String(ref argspd1_Main, Cmn + withBlock.Fld[1].Dan, withBlock.Fld[1].Retu, PI_Bd[RowCnt].HIN_NM1, ref blnRet);
                    blnRet = false;
                    SpdComm.SetCellValue_String(ref argspd1_Main, Cmn + withBlock.Fld[2].Dan, withBlock.Fld[2].Retu, PI_Bd[RowCnt].KIKAKU, ref blnRet);
                    blnRet = false;
                    SpdComm.SetCellValue_String(ref argspd1_Main, Cmn + withBlock.Fld[3].Dan, withBlock.Fld[3].Retu, PI_Bd[RowCnt].TANI_NM, ref blnRet);
                    blnRet = false;
                    SpdComm.SetCellValue_Decimal(ref argspd1_Main, Cmn + withBlock.Fld[4].Dan, withBlock.Fld[4].Retu, PI_Bd[RowCnt].TYOUBO_SUR, ref blnRet);
                    blnRet = false;
                    SpdComm.SetCellValue_Decimal(ref argspd1_Main, Cmn + withBlock.Fld[5].Dan, withBlock.Fld[5].Retu, PI_Bd[RowCnt].TANA_SUR, ref blnRet);
                    blnRet = false;
                    SpdComm.SetCellValue_Decimal(ref argspd1_Main, Cmn + withBlock.Fld[6].Dan, withBlock.Fld[6].Retu, PI_Bd[RowCnt].GAP_SUR, ref blnRet);
                    blnRet = false;
                    SpdComm.SetCellValue_String(ref argspd1_Main, Cmn + withBlock.Fld[7].Dan, withBlock.Fld[7].Retu, PI_Bd[RowCnt].TANA_HOU_NM, ref blnRet);
                    blnRet = false;
                    SpdComm.SetCellValue_String(ref argspd1_Main, Cmn + withBlock.Fld[8].Dan, withBlock.Fld[8].Retu, PI_Bd[RowCnt].BIKOU, ref blnRet);
                    blnRet = false;
                    SpdComm.SetCellValue_Boolean(ref argspd1_Main, Cmn + withBlock.Fld[9].Dan, withBlock.Fld[9].Retu, PI_Bd[RowCnt].CHECK_MK, ref blnRet);
                    spd1_Main = argspd1_Main;

                    SpdSetCellState_OneLine(Cmn);
                }

                if (m_GamenKyoka.EditValue == false)
                {
                    // 画面権限が更新ではない場合、スプレッド全てを入力不可にする

                    var argspd1_Main = spd1_Main;

                    if (argspd1_Main.RowCount > 0)
                    {
                        argspd1_Main.Cells[0, 0, argspd1_Main.RowCount - 1, m_SpdInfo.ColCnt_Dsp - 1].Locked = true;
                        SpdComm.SetCellState(ref argspd1_Main, 0, 0, argspd1_Main.RowCount - 1, m_SpdInfo.ColCnt_Dsp - 1, SpdComm.genmCellState.UnEditable_Skip);
                        spd1_Main = argspd1_Main;
                    }
                }

                if (spd1_Main.RowCount > 0)
                {
                    var argControl = spd1;
                    int TopRow = 0;
                    int LeftCol = 0;
                    var argobjSheet = argControl.ActiveSheet;

                    if (argobjSheet.FrozenRowCount > 0)
                    {
                        TopRow = argobjSheet.FrozenRowCount;
                    }

                    if (argobjSheet.FrozenColumnCount > 0)
                    {
                        LeftCol = argobjSheet.FrozenColumnCount;
                    }

                    argobjSheet.SetActiveCell(TopRow, LeftCol);
                    argControl.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left);

                    var argobjSheet1 = spd1.ActiveSheet;

                    SpdComm2.SearchNextCell(ref m_SpdInfo, ref argobjSheet1, 0, 0, SpdComm2.SearchDirection.NextEditableNoSkip, ref m_curRow, ref m_curCol);
                    spd1.ActiveSheet = argobjSheet1;

                    spd1.ActiveSheet.SetActiveCell(m_curRow, m_curCol);
                    spd1.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left);

                    ShowEditor(m_curRow, m_curCol, false, false);
                }

                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                var e = ex;
                var objStackTrace = new StackTrace();
                var objStackFrame = objStackTrace.GetFrame(0);
                PO_ErrMsg = e.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }

        private void SpdInput_On_TanaSur(int PI_FirstRow)
        {
            string strMsg = "";

            try
            {
                decimal decTanaSur;
                decimal decTyouboSur;
                decimal decGapSur;
                decimal decHurikaeSur;

                ref var withBlock = ref m_SpdInfo;

                // 調帳数

                withBlock = ref m_SpdInfo;

                {
                    ref var withBlock1 = ref withBlock.Fld[4];
                    var argspd1_Main = spd1_Main;
                    decTyouboSur = SpdComm.GetCellValue_Decimal(ref argspd1_Main, PI_FirstRow + withBlock1.Dan, withBlock1.Retu);
                    spd1_Main = argspd1_Main;
                    {
                        ref var withBlock2 = ref withBlock.Fld[5];
                        var argspd1_Main1 = spd1_Main;
                        decTanaSur = SpdComm.GetCellValue_Decimal(ref argspd1_Main1, PI_FirstRow + withBlock2.Dan, withBlock2.Retu);
                        spd1_Main = argspd1_Main1;
                        decHurikaeSur = decTanaSur;
                    }
                }

                decGapSur = decTyouboSur - decHurikaeSur;

                withBlock = ref m_SpdInfo;

                {
                    ref var withBlock3 = ref withBlock.Fld[6];
                    var argspd1_Main2 = spd1_Main;
                    bool blnRet = false;
                    SpdComm.SetCellValue_Decimal(ref argspd1_Main2, PI_FirstRow + withBlock3.Dan, withBlock3.Retu, decGapSur, ref blnRet);
                    spd1_Main = argspd1_Main2;
                    if (decGapSur == 0m)
                    {
                        // 差数がゼロの時は、「備考」「棚替チェック」を不可にして値をクリアする
                        {
                            ref var withBlock4 = ref withBlock.Fld[8];
                            var argspd1_Main3 = spd1_Main;
                            blnRet = false;
                            SpdComm.SetCellValue_String(ref argspd1_Main3, PI_FirstRow + withBlock4.Dan, withBlock4.Retu, "", ref blnRet);
                            spd1_Main = argspd1_Main3;
                        }

                        {
                            ref var withBlock5 = ref withBlock.Fld[9];
                            var argspd1_Main4 = spd1_Main;
                            blnRet = false;
                            SpdComm.SetCellValue_Boolean(ref argspd1_Main4, PI_FirstRow + withBlock5.Dan, withBlock5.Retu, false, ref blnRet);
                            spd1_Main = argspd1_Main4;
                        }
                    }
                }

                SpdSetCellState_OneLine(PI_FirstRow);
                return;
            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                var e = ex;
                var objStackTrace = new StackTrace();
                var objStackFrame = objStackTrace.GetFrame(0);
                strMsg = e.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                return;
            }
            finally
            {
                if (Operators.CompareString(strMsg, "", false) != 0)
                {
                    _ = MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        private void SpdSetCellState_OneLine(int PI_FirstRow)
        {
            string strMsg = "";

            try
            {
                decimal decTanaSur;

                ref var withBlock = ref m_SpdInfo;

                withBlock = ref m_SpdInfo;

                {
                    ref var withBlock1 = ref withBlock.Fld[6];
                    var argspd1_Main = spd1_Main;
                    decTanaSur = SpdComm.GetCellValue_Decimal(ref argspd1_Main, PI_FirstRow + withBlock1.Dan, withBlock1.Retu);
                    spd1_Main = argspd1_Main;
                    {
                        ref var withBlock2 = ref withBlock.Fld[5];
                        var argspd1_Main1 = spd1_Main;
                        SpdComm.SetCellState_Editable(ref argspd1_Main1, PI_FirstRow + withBlock2.Dan, withBlock2.Retu, true);
                        spd1_Main = argspd1_Main1;
                    }

                    if (decTanaSur == 0m)
                    {
                        {
                            ref var withBlock3 = ref withBlock.Fld[8];
                            var argspd1_Main2 = spd1_Main;
                            SpdComm.SetCellState_Editable(ref argspd1_Main2, PI_FirstRow + withBlock3.Dan, withBlock3.Retu, false);
                            spd1_Main = argspd1_Main2;
                        }

                        {
                            ref var withBlock4 = ref withBlock.Fld[9];
                            spd1_Main.Cells[PI_FirstRow + withBlock4.Dan, withBlock4.Retu].Locked = true;
                            var argspd1_Main3 = spd1_Main;
                            SpdComm.SetCellState_Editable(ref argspd1_Main3, PI_FirstRow + withBlock4.Dan, withBlock4.Retu, false);
                            spd1_Main = argspd1_Main3;
                        }
                    }
                    else
                    {
                        // 差数が設定されている場合は、「備考」チェックボックス列は編集可能とする

                        {
                            ref var withBlock5 = ref withBlock.Fld[8];
                            var argspd1_Main4 = spd1_Main;
                            SpdComm.SetCellState_Editable(ref argspd1_Main4, PI_FirstRow + withBlock5.Dan, withBlock5.Retu, true);
                            spd1_Main = argspd1_Main4;
                        }

                        {
                            ref var withBlock6 = ref withBlock.Fld[9];
                            spd1_Main.Cells[PI_FirstRow + withBlock6.Dan, withBlock6.Retu].Locked = false;
                            var argspd1_Main5 = spd1_Main;
                            SpdComm.SetCellState_Editable(ref argspd1_Main5, PI_FirstRow + withBlock6.Dan, withBlock6.Retu, true);
                            spd1_Main = argspd1_Main5;
                        }
                    }
                }

                return;
            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                var e = ex;
                var objStackTrace = new StackTrace();
                var objStackFrame = objStackTrace.GetFrame(0);
                strMsg = e.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                return;
            }
            finally
            {
                if (Operators.CompareString(strMsg, "", false) != 0)
                {
                    _ = MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        private void SubDataInsert()
        {
            string strMsg = "";
            Control comCtl = null;
            int intErrRow = -1;
            int intErrCol = -1;

            bool blnCallSub = false;

            try
            {
                CellUpdateFromEditor(btnF5);
                Enabled = false;
                if (ReadSpdToMeisaiList(ref strMsg) != 0)
                {
                    return;
                }

                if (ErrCheck_2(ref comCtl, ref intErrRow, ref intErrCol, ref strMsg) != 0)
                {
                    return;
                }

                if (ReadHdControlsToStruct(ref strMsg) != 0)
                {
                    return;
                }

                if (MakeBdList(ref strMsg) != 0)
                {
                    return;
                }

                {
                    ref var withBlock = ref m_BgKousin;
                    withBlock.Initialize();
                    withBlock.TaskType = bgKousinType.DataInsert;
                    withBlock.MntYmd = FK01.gcnnMain.GetSvrTime(false);
                }

                m_BgKick.Initialize();
                bgwKousin.RunWorkerAsync();

                blnCallSub = true;
            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                var e = ex;
                var objStackTrace = new StackTrace();
                var objStackFrame = objStackTrace.GetFrame(0);
                strMsg = e.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            finally
            {
                if (blnCallSub == false)
                {
                    {
                        ref var withBlock1 = ref m_BgKousin;
                        withBlock1.Initialize();
                        withBlock1.TaskType = bgKousinType.DataInsert;
                        withBlock1.Result = bgKousinResult.Err;
                        withBlock1.ErrMsg = strMsg;
                        withBlock1.FocusRow = intErrRow;
                        withBlock1.FocusCol = intErrCol;
                        withBlock1.FocusCtl = comCtl;
                    }

                    SubAfterKousinBtn();
                }
            }

        }
    }
}

/*
 * Recalculates the derived values of one record in the main spread when its quantity or cost-price
 * inputs change. SpdInput_On_Sur sets the shipping flag, may replace the selling price with a
 * quantity-based price, then computes weight, cost and amount in that order and can refresh
 * totals. SpdInput_On_GenTanka recomputes only the cost and sets the field-28 flag that marks a
 * cost differing from the reference purchase price. Both methods find each cell by adding
 * m_SpdInfo.Fld[n].Dan to the record's first row and using Fld[n].Retu as the column. Both report
 * exceptions in a message box and do not rethrow them.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using GrapeCity.Win.Editors;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
	public partial class FRM_D11_001 : FRM_COM01_001
	{
		// 指定の行について 数量、単価を再計算
		private void SpdInput_On_Sur(int PI_FirstRow, bool PI_RefreshTotal = true)
		{
			string stMsg = "";
			bool bolSprRefresh = false;
			int intRet = 0;

			string stgNounyuCd, stgGenTanka;
			decimal curSur, curJur, curTanka, curGAKU, curSire;
			decimal curGenka = 0m, curKin = 0m;
			FKDef.genmTankaFl gintTanka = FKDef.genmTankaFl.parSur;
			decimal gcurGenTanka = 0;
			FKDef.genmLotFl gintLot = 0;
			FKDef.genmGenkaHou gintGenkaHou = FKDef.genmGenkaHou.Lot;
			FKDef.genmJurHissuFl gintJurHissuFl;
			FKDef.genmSyukkaFl stgSyukkaFlOld, stgSyukkaFl;
			decimal curSyuSur, curSuryoZan;

			try
			{
				// Every cell is read once into locals up front, so later writes in this method do
				// not change these values except where a local is reassigned here (curJur,
				// curGAKU).
				SheetView objSpd = spd1_Main;
				intRet = SpdComm.GetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[34].Dan, m_SpdInfo.Fld[34].Retu);
				stgNounyuCd = SpdComm.GetCellValue_String(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[36].Dan, m_SpdInfo.Fld[36].Retu);
				stgGenTanka = SpdComm.GetCellValue_String(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[4].Dan, m_SpdInfo.Fld[4].Retu);
				curJur = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[18].Dan, m_SpdInfo.Fld[18].Retu);
				gcurGenTanka = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[15].Dan, m_SpdInfo.Fld[15].Retu);
				curSur = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[17].Dan, m_SpdInfo.Fld[17].Retu);
				curSire = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[56].Dan, m_SpdInfo.Fld[56].Retu);
				curTanka = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[21].Dan, m_SpdInfo.Fld[21].Retu);
				curGAKU = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[23].Dan, m_SpdInfo.Fld[23].Retu);
				gintTanka = (FKDef.genmTankaFl)(int)SpdComm.GetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[12].Dan, m_SpdInfo.Fld[12].Retu);
				gintLot = (FKDef.genmLotFl)(int)SpdComm.GetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[54].Dan, m_SpdInfo.Fld[54].Retu);
				gintGenkaHou = (FKDef.genmGenkaHou)(int)SpdComm.GetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[59].Dan, m_SpdInfo.Fld[59].Retu);
				gintJurHissuFl = (FKDef.genmJurHissuFl)(int)SpdComm.GetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[55].Dan, m_SpdInfo.Fld[55].Retu);
				stgSyukkaFlOld = (FKDef.genmSyukkaFl)(int)SpdComm.GetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[45].Dan, m_SpdInfo.Fld[45].Retu);
				curSyuSur = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[47].Dan, m_SpdInfo.Fld[47].Retu);
				curSuryoZan = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[50].Dan, m_SpdInfo.Fld[50].Retu);

				// 出荷フラグ自動判定 ↓↓↓ 2007.03.29
				if (intRet != 0)
				{
					// Example: remaining 10, already shipped 4, quantity 6 gives 10 >= 10, so All;
					// quantity 5 gives 9, so Itibu; a remaining quantity of 0 always yields All.
					if (curSur + curSyuSur >= curSuryoZan || Convert.ToDecimal(curSuryoZan) == 0m)
					{
						stgSyukkaFl = FKDef.genmSyukkaFl.All; // 全量出荷
					}
					else
					{
						stgSyukkaFl = FKDef.genmSyukkaFl.Itibu; // 一部出荷
					}

					// 出荷フラグまた出荷完了フラグ更新
					if (stgSyukkaFl != stgSyukkaFlOld) // 出荷フラグに変更あり
					{
						// 全量出荷使用の場合　またま出荷フラグが一部出荷の場合以外は書き込みを行う
						if (FK01.gkinoURI_AUTO_SYUKKAKBN || stgSyukkaFl != FKDef.genmSyukkaFl.Itibu)
						{
							// If automatic shipping classification is off, a change to Itibu is
							// never written and the cell keeps its old flag. bolSprRefresh is
							// passed by ref, so it is cleared before each write; this method never
							// reads it afterwards.
							bolSprRefresh = false;
							SpdComm.SetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[45].Dan, m_SpdInfo.Fld[45].Retu, (int)stgSyukkaFl, ref bolSprRefresh);
						}
					}
				}
				// 出荷フラグ自動判定 ↑↑↑ 2007.03.29

				if ((int)FK01.gunyTOKHIN_TANKA_KBN >= 2)
				{
					// This price lookup runs only when the global price class is 2 or higher and
					// the row's delivery code is one of the six listed.
					if (Operators.CompareString(stgNounyuCd, "510", false) == 0 || Operators.CompareString(stgNounyuCd, "520", false) == 0 || Operators.CompareString(stgNounyuCd, "530", false) == 0 || Operators.CompareString(stgNounyuCd, "511", false) == 0 || Operators.CompareString(stgNounyuCd, "521", false) == 0 || Operators.CompareString(stgNounyuCd, "531", false) == 0)
					{
						// 特品UNCC単価取得を行うための最低限のチェック 入力部位がないと場合によってはフリーズしてしまう
						if (Operators.CompareString(stgGenTanka, "", false) != 0)
						{
							decimal curTmpTanka;
							FK08.FK08GetUriTnk_SorceTable FK08GetUriTnk_SorceTableRet;

							curTmpTanka = 0m;
							FK08GetUriTnk_SorceTableRet = FK08.FK08GetUriTnk_SorceTable.None;
							// The delivery code sent here comes from the header text box, not from
							// the row cell read above. The lookup uses the quantity basis and
							// curSur, and a return of 0 is treated as success.
							if (FK08.GetUriTnk(m_FK08UriTnkArg, txtNounyuCd.Text, stgGenTanka, FKDef.genmTankaFl.parSur, curSur, 0m, ref curTmpTanka, ref FK08GetUriTnk_SorceTableRet, FKDef.genmKakerituYouhi.Need) == 0)
							{
								// The price is replaced only when it came from the quantity price
								// table and differs from the current one; curGAKU is updated as
								// well, so the amount calculation below uses the new price.
								if (FK08GetUriTnk_SorceTableRet == FK08.FK08GetUriTnk_SorceTable.SurTnk & curTmpTanka != curGAKU)
								{
									curGAKU = curTmpTanka;
									bolSprRefresh = false;
									SpdComm.SetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[23].Dan, m_SpdInfo.Fld[23].Retu, curGAKU, ref bolSprRefresh);
								}
							}
						}
					}
				}

				// Weight must be computed first, because the cost and amount calculations both
				// take the recalculated curJur.
				AutoCalc_Jur(curSire, curSur, ref curJur);                             // 重量計算
				bolSprRefresh = false;
				SpdComm.SetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[18].Dan, m_SpdInfo.Fld[18].Retu, curJur, ref bolSprRefresh); // 重量表示(計算)

				// The cost uses field 21 as the unit price and field 15 as the cost unit price,
				// together with the row's lot, weight-required and costing-method flags.
				AutoCalc_Genka(curJur, (int)gintTanka, gcurGenTanka, gintLot, gintJurHissuFl, curSur, curTanka, gintGenkaHou, m_Toksk.KNG_HSU_FL, ref curGenka); // 原価計算
				bolSprRefresh = false;
				SpdComm.SetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[22].Dan, m_SpdInfo.Fld[22].Retu, curGenka, ref bolSprRefresh); // 原価表示(計算)
				// The false argument keeps totals from being refreshed here; totals are handled
				// once at the end of this method.
				SpdInput_On_Genka(PI_FirstRow, false); // 原価フォーカスの動き再現

				// The amount is based on curGAKU, which may have been replaced by the quantity
				// price above.
				AutoCalc_Kin(curJur, (int)gintTanka, gcurGenTanka, curSur, curGAKU, m_Toksk.KNG_HSU_FL, ref curKin); // 金額計算
				bolSprRefresh = false;
				SpdComm.SetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[24].Dan, m_SpdInfo.Fld[24].Retu, curKin, ref bolSprRefresh); // 金額表示(計算)
				SpdInput_On_Kin(PI_FirstRow, false); // 金額フォーカスの動き再現

				// A caller that recalculates many rows can pass false and refresh totals only
				// once.
				if (PI_RefreshTotal) RefreshTotal(PI_FirstRow);
			}
			catch (Exception ex)
			{
				// The message holds the exception text plus the type and name taken from stack
				// frame 0, which is the frame of this method.
				ProjectData.SetProjectError(ex);
				Exception objErr = ex;
				var st = new StackTrace();
				StackFrame sf = st.GetFrame(0);
				stMsg = objErr.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				// The dialog appears only if the catch block set a message; the caller carries on
				// after the error.
				if (Operators.CompareString(stMsg, "", false) != 0) MessageBox.Show(stMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}

		// 指定の行について 原価の再計算
		private void SpdInput_On_GenTanka(int PI_FirstRow, bool PI_RefreshTotal = true)
		{
			string stMsg = "";
			bool bolSprRefresh = false;

			int intKNG_HSU_FL = 0;

			decimal curJur, curSur, curGenTanka, curStdTanka, curMinSir, curLastSire;
			decimal curGenka = 0m;
			FKDef.genmLotFl gintLot = 0;
			FKDef.genmGenkaHou gintGenkaHou = FKDef.genmGenkaHou.Lot;
			FKDef.genmJurHissuFl gintJurHissuFl;

			try
			{
				SheetView objSpd = spd1_Main;
				curJur = 0m;
				// Field 15 is read only when the case-quantity setting is Ari; otherwise 0 is
				// passed in its place.
				if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari)
				{
					curJur = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[15].Dan, m_SpdInfo.Fld[15].Retu);
				}
				intKNG_HSU_FL = (int)SpdComm.GetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[12].Dan, m_SpdInfo.Fld[12].Retu);
				gintLot = (FKDef.genmLotFl)(int)SpdComm.GetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[54].Dan, m_SpdInfo.Fld[54].Retu);
				// The locals are named differently than in SpdInput_On_Sur, but AutoCalc_Genka
				// receives the same cells in each position (18, 12, 15, 54, 55, 17, 21, 59). The
				// one exception is the third argument, which may be 0.
				curGenTanka = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[17].Dan, m_SpdInfo.Fld[17].Retu);
				curStdTanka = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[21].Dan, m_SpdInfo.Fld[21].Retu);
				gintGenkaHou = (FKDef.genmGenkaHou)(int)SpdComm.GetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[59].Dan, m_SpdInfo.Fld[59].Retu);
				curLastSire = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[61].Dan, m_SpdInfo.Fld[61].Retu);
				curMinSir = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[63].Dan, m_SpdInfo.Fld[63].Retu);
				gintJurHissuFl = (FKDef.genmJurHissuFl)(int)SpdComm.GetCellValue_Integer(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[55].Dan, m_SpdInfo.Fld[55].Retu);

				// 原価計算は重量セルが数量セルを見に行く
				curSur = SpdComm.GetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[18].Dan, m_SpdInfo.Fld[18].Retu);

				// 原価計算・表示
				AutoCalc_Genka(curSur, intKNG_HSU_FL, curJur, gintLot, gintJurHissuFl, curGenTanka, curStdTanka, gintGenkaHou, m_Toksk.KNG_HSU_FL, ref curGenka);
				// This is the method's first write, so bolSprRefresh is still false from its
				// declaration. If the setter sets it to true, the cost follow-up runs with the
				// caller's refresh-total choice.
				SpdComm.SetCellValue_Decimal(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[22].Dan, m_SpdInfo.Fld[22].Retu, curGenka, ref bolSprRefresh);
				if (bolSprRefresh) SpdInput_On_Genka(PI_FirstRow, PI_RefreshTotal); // 先行計算起動中は再度計算

				// This is cleared again before the flag writes below; the result is not read
				// afterwards.
				bolSprRefresh = false;
				// 原価の色変更
				if (gintGenkaHou == FKDef.genmGenkaHou.Lot)
				{
					// Example: with the lot costing method, field 21 = 120 and field 63 = 100 sets
					// the flag to true; equal values clear it.
					if (curStdTanka != curMinSir)
					{
						// 原価が最低仕入単価と同一でない
						SpdComm.SetCellValue_Boolean(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, bolCellData: true, ref bolSprRefresh);
					}
					else
					{
						// 原価が最低仕入単価と同一
						SpdComm.SetCellValue_Boolean(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, bolCellData: false, ref bolSprRefresh);
					}
				}
				else if (gintGenkaHou == FKDef.genmGenkaHou.LastSir)
				{
					// The last-purchase costing method compares field 21 against field 61 instead
					// of the lot minimum in field 63.
					if (curStdTanka != curLastSire)
					{
						// 原価が最終仕入単価と同一でない
						SpdComm.SetCellValue_Boolean(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, bolCellData: true, ref bolSprRefresh);
					}
					else
					{
						// 原価が最終仕入単価と同一
						SpdComm.SetCellValue_Boolean(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, bolCellData: false, ref bolSprRefresh);
					}
				}
				else
				{
					//Lot最低仕入でない場合 2007/01/31
					SpdComm.SetCellValue_Boolean(ref objSpd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, bolCellData: false, ref bolSprRefresh);
				}
			} // try
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception objErr = ex;
				var st = new StackTrace();
				StackFrame sf = st.GetFrame(0);
				stMsg = objErr.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (Operators.CompareString(stMsg, "", false) != 0) MessageBox.Show(stMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
	}
}

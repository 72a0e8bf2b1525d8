using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace MiteRio
{
	public partial class FRM_D11_001 : FRM_COM01_001
	{
		private void SpdInput_On_HinCd_Input(int PI_FirstRow, FK02.gtypHin_Rec PI_HinStruct, bool PI_RefreshTotal = true)
		{
			decimal w_HGenTnk_Nuki = default;
			decimal w_LastTnk = default;
			decimal w_SoukoTnk = default;
			decimal w_CaseIrisu = default;
			decimal w_Suryou = default;
			string w_ErrMsg = "";

			try
			{
				FarPoint.Win.Spread.SheetView argObjSpd = spd1_Main;
				bool argFlg = false;
				string w_Denku = SpdComm.GetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[36].Dan, m_SpdInfo.Fld[36].Retu);
				spd1_Main = argObjSpd;
				int tDenkuIdx = 0;
				decimal w_JurIrisu;
				decimal w_Kingaku;

				tDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, w_Denku);
				if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari)
				{
					argObjSpd = spd1_Main;
					w_Suryou = SpdComm.GetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[14].Dan, m_SpdInfo.Fld[14].Retu);
					spd1_Main = argObjSpd;
					argObjSpd = spd1_Main;
					w_CaseIrisu = SpdComm.GetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[15].Dan, m_SpdInfo.Fld[15].Retu);
					spd1_Main = argObjSpd;
				}
				argObjSpd = spd1_Main;
				w_JurIrisu = SpdComm.GetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[18].Dan, m_SpdInfo.Fld[18].Retu);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				w_Kingaku = SpdComm.GetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[17].Dan, m_SpdInfo.Fld[17].Retu);
				spd1_Main = argObjSpd;
				var w_ZeiKbn = Strings.Trim(PI_HinStruct.KAZEI_URICD);
				int tZeirit = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, w_ZeiKbn, m_KjnDate.TaxKjnYmd);
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[5].Dan, m_SpdInfo.Fld[5].Retu, PI_HinStruct.HIN_NM, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[6].Dan, m_SpdInfo.Fld[6].Retu, PI_HinStruct.HIN_NM2, ref argFlg);
				spd1_Main = argObjSpd;
				if (FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
				{
					argObjSpd = spd1_Main;
					argFlg = false;
					SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[7].Dan, m_SpdInfo.Fld[7].Retu, "", ref argFlg);
					spd1_Main = argObjSpd;
					argObjSpd = spd1_Main;
					argFlg = false;
					SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[8].Dan, m_SpdInfo.Fld[8].Retu, "", ref argFlg);
					spd1_Main = argObjSpd;
					argObjSpd = spd1_Main;
					argFlg = false;
					SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[37].Dan, m_SpdInfo.Fld[37].Retu, "", ref argFlg);
					spd1_Main = argObjSpd;
				}
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[9].Dan, m_SpdInfo.Fld[9].Retu, "", ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Integer(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[10].Dan, m_SpdInfo.Fld[10].Retu, 0, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[11].Dan, m_SpdInfo.Fld[11].Retu, "", ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[64].Dan, m_SpdInfo.Fld[64].Retu, "", ref argFlg);
				spd1_Main = argObjSpd;
				if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari)
				{
					w_Suryou = PI_HinStruct.HIRI_SUR;
					argObjSpd = spd1_Main;
					argFlg = false;
					SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[14].Dan, m_SpdInfo.Fld[14].Retu, w_Suryou, ref argFlg);
					spd1_Main = argObjSpd;
					if (w_CaseIrisu == 0m)
					{
						w_CaseIrisu = 1m;
						w_CaseIrisu = decimal.Multiply(System.Math.Abs(w_CaseIrisu), m_Denku[tDenkuIdx].SUR_FUGO);
						argObjSpd = spd1_Main;
						argFlg = false;
						SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[15].Dan, m_SpdInfo.Fld[15].Retu, w_CaseIrisu, ref argFlg);
						spd1_Main = argObjSpd;
					}
					argObjSpd = spd1_Main;
					argFlg = false;
					SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[16].Dan, m_SpdInfo.Fld[16].Retu, Strings.Trim(PI_HinStruct.CASE_TANI_NM), ref argFlg);
					spd1_Main = argObjSpd;
				}
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Integer(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[12].Dan, m_SpdInfo.Fld[12].Retu, PI_HinStruct.TANKA_FL, ref argFlg);
				spd1_Main = argObjSpd;
				string w_NumStr = "";
				switch ((FKDef.genmTankaFl)PI_HinStruct.TANKA_FL)
				{
					case FKDef.genmTankaFl.parSur:
						{
							w_NumStr = C_TANKAFL_NM_SUR;
							break;
						}
					case FKDef.genmTankaFl.parCase:
						{
							w_NumStr = C_TANKAFL_NM_CASE;
							break;
						}
					case FKDef.genmTankaFl.parJur:
						{
							w_NumStr = C_TANKAFL_NM_JUR;
							break;
						}

					default:
						{
							w_NumStr = "";
							break;
						}
				}

				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[13].Dan, m_SpdInfo.Fld[13].Retu, w_NumStr, ref argFlg);
				spd1_Main = argObjSpd;
				w_JurIrisu = decimal.Multiply(System.Math.Abs(w_JurIrisu), m_Denku[tDenkuIdx].SUR_FUGO);
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[18].Dan, m_SpdInfo.Fld[18].Retu, w_JurIrisu, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[19].Dan, m_SpdInfo.Fld[19].Retu, Strings.Trim(PI_HinStruct.JUR_TANI_NM), ref argFlg);
				spd1_Main = argObjSpd;
				if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari)
				{
					AutoCalc_Sur(w_Suryou, w_CaseIrisu, ref w_Kingaku);
				}
				else
				{
					w_Kingaku = decimal.Multiply(System.Math.Abs(w_Kingaku), m_Denku[tDenkuIdx].SUR_FUGO);
				}

				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[17].Dan, m_SpdInfo.Fld[17].Retu, w_Kingaku, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[20].Dan, m_SpdInfo.Fld[20].Retu, Strings.Trim(PI_HinStruct.TANI_NM), ref argFlg);
				spd1_Main = argObjSpd;
				var w_SiireTnkHenkouRitu = 0m;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[21].Dan, m_SpdInfo.Fld[21].Retu, w_SiireTnkHenkouRitu, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[22].Dan, m_SpdInfo.Fld[22].Retu, 0m, ref argFlg);
				spd1_Main = argObjSpd;
				var w_UriTnkHenkouRitu = 0m;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[23].Dan, m_SpdInfo.Fld[23].Retu, w_UriTnkHenkouRitu, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[24].Dan, m_SpdInfo.Fld[24].Retu, 0m, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Boolean(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, false, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[38].Dan, m_SpdInfo.Fld[38].Retu, w_ZeiKbn, ref argFlg);
				spd1_Main = argObjSpd;
				int tKazeiUriIdx = FK07.FK07_GetKazeiIdx(ref m_KazeiUri, PI_HinStruct.KAZEI_URICD.Trim());
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[29].Dan, m_SpdInfo.Fld[29].Retu, m_KazeiUri[tKazeiUriIdx].KAZEI_RM, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Integer(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[39].Dan, m_SpdInfo.Fld[39].Retu, tZeirit, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Integer(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[40].Dan, m_SpdInfo.Fld[40].Retu, (int)(m_KazeiUri[tKazeiUriIdx].ZEIRIT_KBN), ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[41].Dan, m_SpdInfo.Fld[41].Retu, 0m, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[42].Dan, m_SpdInfo.Fld[42].Retu, 0m, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[43].Dan, m_SpdInfo.Fld[43].Retu, 0m, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[44].Dan, m_SpdInfo.Fld[44].Retu, 0m, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[30].Dan, m_SpdInfo.Fld[30].Retu, Strings.Trim(PI_HinStruct.HIN_SYU_CD_URI), ref argFlg);
				spd1_Main = argObjSpd;
				int tHinsyuIdx = FK07.FK07_GetHinsyuIdx(ref m_Hinsyu, Strings.Trim(PI_HinStruct.HIN_SYU_CD_URI));
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Integer(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[31].Dan, m_SpdInfo.Fld[31].Retu, (int)(m_Hinsyu[tHinsyuIdx].HIN_SYU_BNR), ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[53].Dan, m_SpdInfo.Fld[53].Retu, Strings.Trim(PI_HinStruct.JIGYOU_CD), ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Integer(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[54].Dan, m_SpdInfo.Fld[54].Retu, (int)(PI_HinStruct.LOT_FL), ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Integer(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[55].Dan, m_SpdInfo.Fld[55].Retu, (int)(PI_HinStruct.JUR_HISSU_FL), ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[56].Dan, m_SpdInfo.Fld[56].Retu, PI_HinStruct.TANI_JUR, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[57].Dan, m_SpdInfo.Fld[57].Retu, PI_HinStruct.HIRI_SUR, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Integer(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[58].Dan, m_SpdInfo.Fld[58].Retu, PI_HinStruct.ZAIKO_YOUHI, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Integer(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[59].Dan, m_SpdInfo.Fld[59].Retu, (int)(PI_HinStruct.GENKA_HOU), ref argFlg);
				spd1_Main = argObjSpd;
				switch (PI_HinStruct.TANKA_FL)
				{
					case (int)FKDef.genmTankaFl.parSur:
						{
							w_HGenTnk_Nuki = PI_HinStruct.HGEN_TNK_NUKI;
							break;
						}
					case (int)FKDef.genmTankaFl.parCase:
						{
							w_HGenTnk_Nuki = PI_HinStruct.HGEN_CASE_TNK_NUKI;
							break;
						}
					case (int)FKDef.genmTankaFl.parJur:
						{
							w_HGenTnk_Nuki = PI_HinStruct.HGEN_JUR_TNK_NUKI;
							break;
						}
				}

				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[60].Dan, m_SpdInfo.Fld[60].Retu, w_HGenTnk_Nuki, ref argFlg);
				spd1_Main = argObjSpd;
				if (PI_HinStruct.GENKA_HOU == FKDef.genmGenkaHou.LastSir)
				{
					GetLastSirTnk(PI_HinStruct.HIN_CD, m_Target.TAX_PROC_FL, tZeirit, FKDef.genmTankaFl.parSur, m_KjnDate.GenkaKjnYmd, ref w_LastTnk, ref w_ErrMsg);
				}
				else
				{
					w_LastTnk = 0m;
				}

				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[61].Dan, m_SpdInfo.Fld[61].Retu, w_LastTnk, ref argFlg);
				spd1_Main = argObjSpd;
				if (PI_HinStruct.GENKA_HOU == FKDef.genmGenkaHou.SoukoMovingAvg && FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
				{
					CalcSoukoAvgTnk(PI_HinStruct.SOUKO_CD, PI_HinStruct.HIN_CD, FKDef.genmTankaFl.parSur, 0m, m_Target.TAX_PROC_FL, tZeirit, m_KjnDate.GenkaKjnYmd, ref w_SoukoTnk, ref w_ErrMsg);
				}
				else
				{
					w_SoukoTnk = 0m;
				}

				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[62].Dan, m_SpdInfo.Fld[62].Retu, w_SoukoTnk, ref argFlg);
				spd1_Main = argObjSpd;
				argObjSpd = spd1_Main;
				argFlg = false;
				SpdComm.SetCellValue_Integer(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[63].Dan, m_SpdInfo.Fld[63].Retu, 0, ref argFlg);
				spd1_Main = argObjSpd;
				switch (w_Denku)
				{
					case "510":
					case "520":
					case "530":
					case "511":
					case "521":
					case "531":
						{
							if (FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari && PI_HinStruct.ZAIKO_YOUHI == 1)
							{
								if (FK02.FK02_Search_Souko("", false, FK02.FK02Siyokbn.SiyoOn, m_Tanto.JIGYOU_CD, -1) == 0)
								{
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[7].Dan, m_SpdInfo.Fld[7].Retu, Strings.Trim(FK02.gusrFK02_Souko.SOUKO_CD), ref argFlg);
									spd1_Main = argObjSpd;
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[8].Dan, m_SpdInfo.Fld[8].Retu, Strings.Trim(FK02.gusrFK02_Souko.SOUKO_RM), ref argFlg);
									spd1_Main = argObjSpd;
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[37].Dan, m_SpdInfo.Fld[37].Retu, Strings.Trim(FK02.gusrFK02_Souko.JIGYOU_CD), ref argFlg);
									spd1_Main = argObjSpd;
								}
								else
								{
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[7].Dan, m_SpdInfo.Fld[7].Retu, Strings.Trim(PI_HinStruct.SOUKO_CD), ref argFlg);
									spd1_Main = argObjSpd;
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[8].Dan, m_SpdInfo.Fld[8].Retu, Strings.Trim(PI_HinStruct.M50_SOUKO_RM), ref argFlg);
									spd1_Main = argObjSpd;
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[37].Dan, m_SpdInfo.Fld[37].Retu, Strings.Trim(PI_HinStruct.M50_JIGYOU_CD), ref argFlg);
									spd1_Main = argObjSpd;
								}
							}

							var setTanka = 0m;
							switch (PI_HinStruct.GENKA_HOU)
							{
								case FKDef.genmGenkaHou.LastSir:
									{
										setTanka = w_LastTnk;
										if (setTanka == 0m)
											setTanka = w_HGenTnk_Nuki;
										break;
									}
								case FKDef.genmGenkaHou.SoukoMovingAvg:
									{
										setTanka = w_SoukoTnk;
										if (setTanka == 0m)
											setTanka = w_HGenTnk_Nuki;
										break;
									}
								case FKDef.genmGenkaHou.Lot:
									{
										setTanka = 0m;
										break;
									}

								default:
									{
										setTanka = w_HGenTnk_Nuki;
										break;
									}
							}

							setTanka = decimal.Multiply(System.Math.Abs(setTanka), m_Denku[tDenkuIdx].TANKA_FUGO);
							argObjSpd = spd1_Main;
							argFlg = false;
							SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[21].Dan, m_SpdInfo.Fld[21].Retu, setTanka, ref argFlg);
							spd1_Main = argObjSpd;
							var w_Ritsu = 0m;

							FK08.FK08GetUriTnk_SorceTable ptn_FK08_SORCE = FK08.FK08GetUriTnk_SorceTable.None;
							switch (PI_HinStruct.TANKA_FL)
							{
								case (int)FKDef.genmTankaFl.parSur:
									{
										FK08.GetUriTnk(m_FK08UriTnkArg, txtNounyuCd.Text, PI_HinStruct.HIN_CD, FKDef.genmTankaFl.parSur, w_Kingaku, 0m, ref w_Ritsu, ref ptn_FK08_SORCE, (FKDef.genmKakerituYouhi)PI_HinStruct.KAKERITU_YOUHI);
										break;
									}
								case (int)FKDef.genmTankaFl.parCase:
									{
										FK08.GetUriTnk(m_FK08UriTnkArg, txtNounyuCd.Text, PI_HinStruct.HIN_CD, FKDef.genmTankaFl.parCase, w_Kingaku, 0m, ref w_Ritsu, ref ptn_FK08_SORCE, (FKDef.genmKakerituYouhi)PI_HinStruct.KAKERITU_YOUHI);
										break;
									}
								case (int)FKDef.genmTankaFl.parJur:
									{
										FK08.GetUriTnk(m_FK08UriTnkArg, txtNounyuCd.Text, PI_HinStruct.HIN_CD, FKDef.genmTankaFl.parJur, w_Kingaku, 0m, ref w_Ritsu, ref ptn_FK08_SORCE, (FKDef.genmKakerituYouhi)PI_HinStruct.KAKERITU_YOUHI);
										break;
									}
							}

							w_Ritsu = decimal.Multiply(System.Math.Abs(w_Ritsu), m_Denku[tDenkuIdx].TANKA_FUGO);
							argObjSpd = spd1_Main;
							argFlg = false;
							SpdComm.SetCellValue_Decimal(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[23].Dan, m_SpdInfo.Fld[23].Retu, w_Ritsu, ref argFlg);
							spd1_Main = argObjSpd;
							break;
						}
					case "512":
					case "522":
					case "532":
						{
							if (FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari && PI_HinStruct.ZAIKO_YOUHI == 1)
							{
								if (FK02.FK02_Search_Souko("", false, FK02.FK02Siyokbn.SiyoOn, m_Tanto.JIGYOU_CD, -1) == 0)
								{
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[7].Dan, m_SpdInfo.Fld[7].Retu, Strings.Trim(FK02.gusrFK02_Souko.SOUKO_CD), ref argFlg);
									spd1_Main = argObjSpd;
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[8].Dan, m_SpdInfo.Fld[8].Retu, Strings.Trim(FK02.gusrFK02_Souko.SOUKO_RM), ref argFlg);
									spd1_Main = argObjSpd;
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[37].Dan, m_SpdInfo.Fld[37].Retu, Strings.Trim(FK02.gusrFK02_Souko.JIGYOU_CD), ref argFlg);
									spd1_Main = argObjSpd;
								}
								else
								{
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[7].Dan, m_SpdInfo.Fld[7].Retu, Strings.Trim(PI_HinStruct.SOUKO_CD), ref argFlg);
									spd1_Main = argObjSpd;
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[8].Dan, m_SpdInfo.Fld[8].Retu, Strings.Trim(PI_HinStruct.M50_SOUKO_RM), ref argFlg);
									spd1_Main = argObjSpd;
									argObjSpd = spd1_Main;
									argFlg = false;
									SpdComm.SetCellValue_String(ref argObjSpd, PI_FirstRow + m_SpdInfo.Fld[37].Dan, m_SpdInfo.Fld[37].Retu, Strings.Trim(PI_HinStruct.M50_JIGYOU_CD), ref argFlg);
									spd1_Main = argObjSpd;
								}
							}
							break;
						}
				}

				// 見積納価再計算
				SpdInput_On_Sur(PI_FirstRow, false);
				// セル情報設定
				SpdSetCellState_OneLine(PI_FirstRow);
				if (m_GamenKyoka.RowAdd & PI_FirstRow == spd1_Main.RowCount - m_SpdInfo.DanSuu)
				{
					if (m_GamenKyoka.RowDel)
					{
						{
							var withBlock = m_SpdInfo.Fld[0];
							spd1_Main.Cells[PI_FirstRow + withBlock.Dan, withBlock.Retu].Locked = false;
							argObjSpd = spd1_Main;
							SpdComm.SetCellState_Editable(ref argObjSpd, PI_FirstRow + withBlock.Dan, withBlock.Retu, true);
							spd1_Main = argObjSpd;
						}
					}

					// 新規行設定
					SpdAddNewRow(spd1_Main.RowCount);
					// 行番号振りなおし
					SpdReNumber();
				}

				// 合計欄更新
				if (PI_RefreshTotal)
				{
					RefreshTotal(PI_FirstRow);
				}

				return;
			}
			catch (Exception e)
			{
				ProjectData.SetProjectError(e);
				Exception ex = e;
				var trace = new System.Diagnostics.StackTrace();
				w_ErrMsg = ex.Message + "\r\n\r\n" + trace.GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + trace.GetFrame(0).GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if ((w_ErrMsg ?? "") != "")
				{
					MessageBox.Show(w_ErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}
	}
}

/*
 * Event handlers for one multi-row record in the spreadsheet grid spd1_Main. Each one reads a
 * record's cells, found at PI_FirstRow plus m_SpdInfo.Fld[n].Dan and column Fld[n].Retu,
 * recalculates prices, amounts or tax, and writes the results back. Changing a unit or tax code
 * starts a chain of handlers: SpdInput_On_TankaFl or SpdInput_On_Kazei writes values and calls
 * SpdInput_On_Kin and SpdInput_On_Genka when the cell write reports back through its flag, and
 * those handlers end in RefreshTotal. Each handler catches its own exceptions and shows them in a
 * message box instead of passing them on.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    public partial class FRM_D11_001 : FRM_COM01_001
    {
        /// <summary>
        /// Rebuilds a record's cost price, sales unit price, amount and cost mismatch flag after
        /// the unit type in Fld[12] or the item (PI_HinStruct) changes. Every cell is read first.
        /// Cost comes from the item's costing method, price from FK08.GetUriTnk, and both feed
        /// AutoCalc_Genka and AutoCalc_Kin before anything is written back. Passing false for
        /// PI_RefreshTotal skips RefreshTotal here and in the chained handlers.
        /// </summary>
        private void SpdInput_On_TankaFl(int PI_FirstRow, FK02.gtypHin_Rec PI_HinStruct, bool PI_RefreshTotal = true )
		{
			string Message = "";
			bool blnSetFl = false;
			bool blnDummy;
			string Denku;
			string HinCd;
			string KazeiCd;
			int DenkuIdx;
			int ZeiritAll;
			decimal IrisuCase;
			decimal UriTnk;
			decimal Suuryou;
			decimal LotTnk;
			decimal Lot = default;
			decimal GenkaTnk;
			decimal Genka = default;
			decimal HyoujunTnk = default;
			decimal AvgTnk = default;
			decimal UriTnkSir;
			decimal LotGenkaTnk;
			int TankaFl = default;
			FKDef.genmJurHissuFl JurHissuFl;
			FKDef.genmLotFl LotFl;
			FKDef.genmGenkaHou GenkaHou = FKDef.genmGenkaHou.Lot;
			SheetView Spd;
			try
			{
				//■□　値の取得　□■
				Spd = spd1_Main;
				Denku = SpdComm.GetCellValue_String(ref Spd, PI_FirstRow + m_SpdInfo.Fld[36].Dan, m_SpdInfo.Fld[36].Retu);
				spd1_Main = Spd;
				// This index is used only later, to take the price sign from
				// m_Denku[DenkuIdx].TANKA_FUGO.
				DenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, Denku);

				Spd = spd1_Main;
				HinCd = SpdComm.GetCellValue_String(ref Spd, PI_FirstRow + m_SpdInfo.Fld[4].Dan, m_SpdInfo.Fld[4].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				IrisuCase = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[15].Dan, m_SpdInfo.Fld[15].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				UriTnk = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[17].Dan, m_SpdInfo.Fld[17].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				Suuryou = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[18].Dan, m_SpdInfo.Fld[18].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				// TankaFl picks the price basis below. Only 0, 1 and 2 are handled, and any other
				// value leaves standard cost at 0 and skips the price lookup.
				TankaFl = SpdComm.GetCellValue_Integer(ref Spd, PI_FirstRow + m_SpdInfo.Fld[12].Dan, m_SpdInfo.Fld[12].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				LotTnk = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[23].Dan, m_SpdInfo.Fld[23].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				GenkaTnk = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[21].Dan, m_SpdInfo.Fld[21].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				JurHissuFl = (FKDef.genmJurHissuFl)SpdComm.GetCellValue_Integer(ref Spd, PI_FirstRow + m_SpdInfo.Fld[55].Dan, m_SpdInfo.Fld[55].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				GenkaHou = (FKDef.genmGenkaHou)SpdComm.GetCellValue_Integer(ref Spd, PI_FirstRow + m_SpdInfo.Fld[59].Dan, m_SpdInfo.Fld[59].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				KazeiCd = Strings.Trim(SpdComm.GetCellValue_String(ref Spd, PI_FirstRow + m_SpdInfo.Fld[38].Dan, m_SpdInfo.Fld[38].Retu));
				spd1_Main = Spd;

				// ZeiritAll is the rate for the record's tax code on m_KjnDate.TaxKjnYmd. It is
				// used only by the moving average cost call.
				ZeiritAll = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, KazeiCd, m_KjnDate.TaxKjnYmd);

				Spd = spd1_Main;
				LotFl = (FKDef.genmLotFl)SpdComm.GetCellValue_Integer(ref Spd, PI_FirstRow + m_SpdInfo.Fld[54].Dan, m_SpdInfo.Fld[54].Retu);
				spd1_Main = Spd;

				//■□　原価単価の設定　□■
                if (LotFl == FKDef.genmLotFl.Normal && PI_HinStruct.GENKA_HOU == FKDef.genmGenkaHou.StandardCost)
				{
					switch (TankaFl)
					{
						case 0:
							HyoujunTnk = PI_HinStruct.HGEN_TNK_NUKI;
							break;
						case 1:
							HyoujunTnk = PI_HinStruct.HGEN_CASE_TNK_NUKI;
							break;
						case 2:
							HyoujunTnk = PI_HinStruct.HGEN_JUR_TNK_NUKI;
							break;
					}

					Spd = spd1_Main;
					blnDummy = false;
					SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[60].Dan, m_SpdInfo.Fld[60].Retu, HyoujunTnk, ref blnDummy);
					spd1_Main = Spd;
					// For StandardCost, Fld[60] shows the standard price and cost uses the same
					// value.
					GenkaTnk = HyoujunTnk;
				}
                else if (LotFl == FKDef.genmLotFl.Normal && PI_HinStruct.GENKA_HOU == FKDef.genmGenkaHou.LastSir)
				{
					Spd = spd1_Main;
					UriTnkSir = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[61].Dan, m_SpdInfo.Fld[61].Retu);
					spd1_Main = Spd;

					// For LastSir, the cost price is the value already held in Fld[61].
					GenkaTnk = UriTnkSir;
				}
                else if (LotFl == FKDef.genmLotFl.Normal && PI_HinStruct.GENKA_HOU == FKDef.genmGenkaHou.SoukoMovingAvg)
				{
                    //　移動平均法の場合は最新の移動平均法原価単価を表示する
                    if (PI_HinStruct.GENKA_HOU == FKDef.genmGenkaHou.SoukoMovingAvg && FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
					{
						// Message is passed by ref. Any text this call leaves in it is shown by
						// the finally block even though no exception was thrown.
						CalcSoukoAvgTnk(PI_HinStruct.SOUKO_CD, PI_HinStruct.HIN_CD, FKDef.genmTankaFl.parSur, 0m, m_Target.TAX_PROC_FL, ZeiritAll, m_KjnDate.GenkaKjnYmd, ref AvgTnk, ref Message);
					}
					else
					{
						AvgTnk = 0;
					}

					Spd = spd1_Main;
					blnDummy = false;
					SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[62].Dan, m_SpdInfo.Fld[62].Retu, AvgTnk, ref blnDummy);
					spd1_Main = Spd;
					GenkaTnk = AvgTnk;
				}

				Spd = spd1_Main;
				// Costing method and reference prices are re-read from the record's own cells, not
				// from PI_HinStruct. The mismatch flag at the end compares against these values.
				GenkaHou = (FKDef.genmGenkaHou)SpdComm.GetCellValue_Integer(ref Spd, PI_FirstRow + m_SpdInfo.Fld[59].Dan, m_SpdInfo.Fld[59].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				UriTnkSir = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[61].Dan, m_SpdInfo.Fld[61].Retu);
				spd1_Main = Spd;

				Spd = spd1_Main;
				LotGenkaTnk = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[63].Dan, m_SpdInfo.Fld[63].Retu);
				spd1_Main = Spd;

				// Genka is the cost amount for the quantity, built from the cost price chosen
				// above.
				AutoCalc_Genka(Suuryou, TankaFl, IrisuCase, LotFl, JurHissuFl, UriTnk, GenkaTnk, GenkaHou, m_Toksk.KNG_HSU_FL, ref Genka);

				//■□　売上単価の設定　□■
				FK08.FK08GetUriTnk_SorceTable FK08_SQL = FK08.FK08GetUriTnk_SorceTable.None;
				// The lookup updates LotTnk by ref from the delivery code, item and unit basis.
				// With a TankaFl outside 0 to 2, LotTnk keeps the cell value.
				switch (TankaFl)
				{
					case 0:
						FK08.GetUriTnk(m_FK08UriTnkArg, txtNounyuCd.Text, HinCd, FKDef.genmTankaFl.parSur, UriTnk, Suuryou, ref LotTnk, ref FK08_SQL, FKDef.genmKakerituYouhi.Need);
						break;
					case 1:
						FK08.GetUriTnk(m_FK08UriTnkArg, txtNounyuCd.Text, HinCd, FKDef.genmTankaFl.parCase, UriTnk, Suuryou, ref LotTnk, ref FK08_SQL, FKDef.genmKakerituYouhi.Need);
						break;
					case 2:
						FK08.GetUriTnk(m_FK08UriTnkArg, txtNounyuCd.Text, HinCd, FKDef.genmTankaFl.parJur, UriTnk, Suuryou, ref LotTnk, ref FK08_SQL, FKDef.genmKakerituYouhi.Need);
						break;
				}

				//■□　金額算出　□■
				LotTnk = System.Math.Abs(LotTnk) * m_Denku[DenkuIdx].TANKA_FUGO;
				AutoCalc_Kin(Suuryou, TankaFl, IrisuCase, UriTnk, LotTnk, m_Toksk.KNG_HSU_FL, ref Lot);

				Spd = spd1_Main;
				blnDummy = false;
				// UriTnk has not been changed since it was read, so this writes the cell's own
				// value back.
				SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[17].Dan, m_SpdInfo.Fld[17].Retu, UriTnk, ref blnDummy);
				spd1_Main = Spd;

				Spd = spd1_Main;
				blnDummy = false;
				SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[23].Dan, m_SpdInfo.Fld[23].Retu, LotTnk, ref blnDummy);
				spd1_Main = Spd;

				Spd = spd1_Main;
				// blnSetFl comes back from this write and is the only thing that decides whether
				// tax and totals are recalculated through SpdInput_On_Kin.
				SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[24].Dan, m_SpdInfo.Fld[24].Retu, Lot, ref blnSetFl);
				spd1_Main = Spd;
				if (blnSetFl)
				{
					SpdInput_On_Kin(PI_FirstRow, PI_RefreshTotal);
				}

                // Cost price and cost amount are written only for Normal lot records whose item is
                // not lot-costed. blnSetFl is reused for the cost amount write.
                if (LotFl == FKDef.genmLotFl.Normal && PI_HinStruct.GENKA_HOU != FKDef.genmGenkaHou.Lot)
				{
					Spd = spd1_Main;
					SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[21].Dan, m_SpdInfo.Fld[21].Retu, GenkaTnk, ref blnSetFl);
					spd1_Main = Spd;
					Spd = spd1_Main;
					SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[22].Dan, m_SpdInfo.Fld[22].Retu, Genka, ref blnSetFl);
					spd1_Main = Spd;
					if (blnSetFl)
					{
						SpdInput_On_Genka(PI_FirstRow, PI_RefreshTotal);
					}
				}

				// Fld[28] is set to true when the cost price no longer matches its reference. For
				// Lot costing that is Fld[63], and for LastSir it is Fld[61]. For example, a cost
				// of 100 against a reference of 95 sets true. Every other method clears the flag.
				if (GenkaHou == FKDef.genmGenkaHou.Lot)
				{
					if (GenkaTnk != LotGenkaTnk)
					{
						Spd = spd1_Main;
						blnDummy = false;
						SpdComm.SetCellValue_Boolean(ref Spd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, true, ref blnDummy);
						spd1_Main = Spd;
					}
					else
					{
						Spd = spd1_Main;
						blnDummy = false;
						SpdComm.SetCellValue_Boolean(ref Spd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, false, ref blnDummy);
						spd1_Main = Spd;
					}
				}
				else if (GenkaHou == FKDef.genmGenkaHou.LastSir)
				{
					if (GenkaTnk != UriTnkSir)
					{
						Spd = spd1_Main;
						blnDummy = false;
						SpdComm.SetCellValue_Boolean(ref Spd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, true, ref blnDummy);
						spd1_Main = Spd;
					}
					else
					{
						Spd = spd1_Main;
						blnDummy = false;
						SpdComm.SetCellValue_Boolean(ref Spd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, false, ref blnDummy);
						spd1_Main = Spd;
					}
				}
				else
				{
					Spd = spd1_Main;
					blnDummy = false;
					SpdComm.SetCellValue_Boolean(ref Spd, PI_FirstRow + m_SpdInfo.Fld[28].Dan, m_SpdInfo.Fld[28].Retu, false, ref blnDummy);
					spd1_Main = Spd;
				}
				return;
			}
			catch (Exception excep)
			{
				ProjectData.SetProjectError(excep);
				Exception ex = excep;
				// Frame 0 of a new StackTrace is the current method, so the message names this
				// handler and its class.
				StackFrame sf = new StackTrace().GetFrame(0);
				Message = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				// The finally block also runs after the return in try. A box appears only when
				// Message holds text, from the catch or from a by-ref call.
				if (Operators.CompareString(Message, "", false) != 0)
				{
					MessageBox.Show(Message, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Recalculates a record's amount after a price or quantity edit, without looking up prices
		/// again. If the amount cell reports back, it calls SpdInput_On_Kin for tax and totals.
		/// </summary>
		private void SpdInput_On_Tanka(int PI_FirstRow, bool PI_RefreshTotal = true )
		{
			string Message = "";
			bool blnSetFl = false;
			decimal Suuryou;
			int TankaFl = default;
			decimal UriTnk;
			decimal LotTnk;
			decimal IrisuCase = default;
			decimal Lot = default;
			SheetView Spd;
			try
			{
				Spd = spd1_Main;
                Suuryou = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[18].Dan, m_SpdInfo.Fld[18].Retu);
				spd1_Main = Spd;
                // When the case quantity setting is off, IrisuCase stays 0 for AutoCalc_Kin.
                if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari)
                {
					Spd = spd1_Main;
                    IrisuCase = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[15].Dan, m_SpdInfo.Fld[15].Retu);
					spd1_Main = Spd;
                }
				Spd = spd1_Main;
                TankaFl = SpdComm.GetCellValue_Integer(ref Spd, PI_FirstRow + m_SpdInfo.Fld[12].Dan, m_SpdInfo.Fld[12].Retu);
				spd1_Main = Spd;
				Spd = spd1_Main;
				UriTnk = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[17].Dan, m_SpdInfo.Fld[17].Retu);
				spd1_Main = Spd;
				Spd = spd1_Main;
				LotTnk = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[23].Dan, m_SpdInfo.Fld[23].Retu);
				spd1_Main = Spd;

				// Lot is the record's amount, from quantity, unit basis, case quantity, both
				// prices and the customer's rounding flag.
				AutoCalc_Kin(Suuryou, TankaFl, IrisuCase, UriTnk, LotTnk, m_Toksk.KNG_HSU_FL, ref Lot);

				Spd = spd1_Main;
				SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[24].Dan, m_SpdInfo.Fld[24].Retu, Lot, ref blnSetFl);
				spd1_Main = Spd;

				if (blnSetFl)
				{
					SpdInput_On_Kin(PI_FirstRow, PI_RefreshTotal);
				}
				return;
			}
			catch (Exception excep)
			{
				ProjectData.SetProjectError(excep);
				Exception ex = excep;
				StackFrame sf = new StackTrace().GetFrame(0);
				Message = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (Operators.CompareString(Message, "", false) != 0)
				{
					MessageBox.Show(Message, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Copies the cost amount in Fld[22] into Fld[43], sets Fld[44] to zero, then refreshes
		/// totals if asked.
		/// </summary>
		private void SpdInput_On_Genka(int PI_FirstRow, bool PI_RefreshTotal = true)
		{
			string Message = "";
			try
			{
				decimal LotTnk;
				decimal LotTnka;
				decimal LotTnks;
				bool blnDummy;
				SheetView Spd = spd1_Main;
				LotTnk = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[22].Dan, m_SpdInfo.Fld[22].Retu);
				spd1_Main = Spd;
				LotTnka = LotTnk;
				// The second figure is always 0 here, whatever is in the record.
				LotTnks = 0;

				//■□　値の設定　□■
				Spd = spd1_Main;
				blnDummy = false;
				SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[43].Dan, m_SpdInfo.Fld[43].Retu, LotTnka, ref blnDummy);
				spd1_Main = Spd;
				Spd = spd1_Main;
				blnDummy = false;
				SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[44].Dan, m_SpdInfo.Fld[44].Retu, LotTnks, ref blnDummy);
				spd1_Main = Spd;

				if (PI_RefreshTotal)
				{
					RefreshTotal(PI_FirstRow);
				}
				return;
			}
			catch (Exception excep)
			{
				ProjectData.SetProjectError(excep);
				Exception ex = excep;
				StackFrame sf = new StackTrace().GetFrame(0);
				Message = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (Operators.CompareString(Message, "", false) != 0)
				{
					MessageBox.Show(Message, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Recomputes a record's tax from the amount in Fld[24] and the rate in Fld[39], writes the
		/// two results to Fld[41] and Fld[42], and then refreshes totals.
		/// </summary>
		private void SpdInput_On_Kin(int PI_FirstRow, bool PI_RefreshTotal = true)
		{
			string Message = "";
			decimal Lot;
			decimal ConsZei = default;
			decimal ConsZei_Only = default;
			try
			{
				int Zeirit;
				bool blnDummy;
				SheetView Spd = spd1_Main;
				Lot = SpdComm.GetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[24].Dan, m_SpdInfo.Fld[24].Retu);
				spd1_Main = Spd;
				Spd = spd1_Main;
				// The rate is read from the cell that SpdInput_On_Kazei writes, so a tax code
				// change must be handled first to give a current rate.
				Zeirit = SpdComm.GetCellValue_Integer(ref Spd, PI_FirstRow + m_SpdInfo.Fld[39].Dan, m_SpdInfo.Fld[39].Retu);
				spd1_Main = Spd;

				// AutoCalc_LineZei returns both tax figures by ref, using the target's tax
				// processing flag and the customer's tax rounding flag.
				AutoCalc_LineZei(Lot, m_Target.TAX_PROC_FL, m_Toksk.TAX_HSU_FL, Zeirit, ref ConsZei, ref ConsZei_Only);

				Spd = spd1_Main;
				blnDummy = false;
				SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[41].Dan, m_SpdInfo.Fld[41].Retu, ConsZei, ref blnDummy);
				spd1_Main = Spd;
				Spd = spd1_Main;
				blnDummy = false;
                SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[42].Dan, m_SpdInfo.Fld[42].Retu, ConsZei_Only, ref blnDummy);
				spd1_Main = Spd;

                if (PI_RefreshTotal)
				{
					RefreshTotal(PI_FirstRow);
				}
				return;
			}
			catch (Exception excep)
			{
				ProjectData.SetProjectError(excep);
				Exception ex = excep;
				StackFrame sf = new StackTrace().GetFrame(0);
				Message = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (Operators.CompareString(Message, "", false) != 0)
				{
					MessageBox.Show(Message, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Handles a tax code change. It writes the code's rate class and its rate on the tax base
		/// date, then reruns the cost and tax handlers and refreshes totals.
		/// </summary>
		private void SpdInput_On_Kazei(int PI_FirstRow, bool PI_RefreshTotal = true)
		{
			string Message = "";
			string KazeiCd;
			int KazeiUriIdx;
			int Zeirit;

			bool blnSetFl = false;
			try
			{
				bool blnDummy;
				SheetView Spd = spd1_Main;
				KazeiCd = Strings.Trim(SpdComm.GetCellValue_String(ref Spd, PI_FirstRow + m_SpdInfo.Fld[38].Dan, m_SpdInfo.Fld[38].Retu));
				spd1_Main = Spd;
				// The rate class comes from the sales tax code list, but the rate comes from the
				// full list m_KazeiAll.
				KazeiUriIdx = FK07.FK07_GetKazeiIdx(ref m_KazeiUri, KazeiCd);

				Spd = spd1_Main;
				blnDummy = false;
				SpdComm.SetCellValue_Integer(ref Spd, PI_FirstRow + m_SpdInfo.Fld[40].Dan, m_SpdInfo.Fld[40].Retu, (int)m_KazeiUri[KazeiUriIdx].ZEIRIT_KBN, ref blnDummy);
				spd1_Main = Spd;

				Zeirit = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, KazeiCd, m_KjnDate.TaxKjnYmd);

				Spd = spd1_Main;
				// The integer rate is written as a decimal. blnSetFl decides whether the dependent
				// handlers run.
				SpdComm.SetCellValue_Decimal(ref Spd, PI_FirstRow + m_SpdInfo.Fld[39].Dan, m_SpdInfo.Fld[39].Retu, Zeirit, ref blnSetFl);
				spd1_Main = Spd;

				// SpdInput_On_Genka runs first, then SpdInput_On_Kin. When PI_RefreshTotal is
				// true, each refreshes totals on its own as well.
				if (blnSetFl)
				{
					SpdInput_On_Genka(PI_FirstRow, PI_RefreshTotal);
					SpdInput_On_Kin(PI_FirstRow, PI_RefreshTotal);
				}

				// Totals are refreshed here even when the rate cell did not report back.
				if (PI_RefreshTotal)
				{
					RefreshTotal(PI_FirstRow);
				}
				return;
			}
			catch (Exception excep)
			{
				ProjectData.SetProjectError(excep);
				Exception ex = excep;
				StackFrame sf = new StackTrace().GetFrame(0);
				Message = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			}
			finally
			{
				if (Operators.CompareString(Message, "", false) != 0)
				{
					MessageBox.Show(Message, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}
    }
}

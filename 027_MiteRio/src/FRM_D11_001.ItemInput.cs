/*
 * Handles edits to one record of the input sheet spd1_Main. A record starts at PI_FirstRow, and
 * each field sits at that row plus m_SpdInfo.Fld[n].Dan, in column Fld[n].Retu. Each handler
 * copies spd1_Main into a local sheet, reads or writes cells through SpdComm, writes the local
 * back to spd1_Main, and then calls the next step: SpdInput_On_GenTanka, SpdInput_On_Sur,
 * SpdInput_On_Genka, SpdInput_On_Kin, SpdSetCellState_OneLine or RefreshTotal. SpdInput_On_Jur
 * passes false to its follow-ups and refreshes once itself, while the other handlers pass
 * PI_RefreshTotal on. Every handler catches its own exceptions and shows them in a message box
 * titled C_GAMEN_NAME.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Windows.Forms;
using FarPoint.Win;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;

namespace MiteRio
{
	public partial class FRM_D11_001 : MiteRio.FRM_COM01_001
	{
		/// <summary>
		/// Resets the product-dependent fields of the record at PI_FirstRow to empty values ("", 0
		/// or false), then updates the row's cell state and, unless PI_RefreshTotal is false, the
		/// totals. Fld[4], which SpdInput_On_Souko reads as the product code, and Fld[36] are not
		/// touched.
		/// </summary>
		private void SpdInput_On_HinCd_Clear(int PI_FirstRow, bool PI_RefreshTotal = true)
		{
			// 商品変更時にクリアする項目

			string stsErrMsg = "";
			// Any exception is reported in the finally block instead of reaching the caller,
			// including an OverflowException from a checked row sum.
			try {
				// sht is passed by ref to every SpdComm call and is copied back into spd1_Main
				// after the last write.
				FarPoint.Win.Spread.SheetView sht = spd1_Main;
				// Each write sets this change flag, but the clearing goes ahead whatever it holds.
				bool blnChg = false;

				//--- スプレッド変数

				// 品名フリガナ
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[5].Dan), m_SpdInfo.Fld[5].Retu, "", ref blnChg);
				// 品名
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[6].Dan), m_SpdInfo.Fld[6].Retu, "", ref blnChg);
				// The warehouse fields Fld[7], Fld[8] and Fld[37] are cleared only when
				// FK01.gunyUSE_SOUKO is Ari; otherwise they keep their values.
				if (FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari) {
					// 倉庫CD
					SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[7].Dan), m_SpdInfo.Fld[7].Retu, "", ref blnChg);
					// 倉庫名
					SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[8].Dan), m_SpdInfo.Fld[8].Retu, "", ref blnChg);
					// 倉庫Chk
					SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[37].Dan), m_SpdInfo.Fld[37].Retu, "", ref blnChg);
				}
				// 伝区CD
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[9].Dan), m_SpdInfo.Fld[9].Retu, "", ref blnChg);
				// 入数
				SpdComm.SetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[10].Dan), m_SpdInfo.Fld[10].Retu, 0, ref blnChg);
				// 伝区マスタ更新日付
				SpdComm.SetCellValue_Date(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[11].Dan), m_SpdInfo.Fld[11].Retu, "", ref blnChg);
				// 伝区CD(端数処理後)
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[64].Dan), m_SpdInfo.Fld[64].Retu, "", ref blnChg);
				// The case fields Fld[14] to Fld[16] are likewise cleared only when
				// FK01.gunyUSE_IRISU_CASE is Ari.
				if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari) {
					// 個数（ケース）
					SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[14].Dan), m_SpdInfo.Fld[14].Retu, 0m, ref blnChg);
					// バラ数
					SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[15].Dan), m_SpdInfo.Fld[15].Retu, 0m, ref blnChg);
					// 入数（ケース入力時）
					SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[16].Dan), m_SpdInfo.Fld[16].Retu, "", ref blnChg);
				}
				// 個数
				SpdComm.SetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[12].Dan), m_SpdInfo.Fld[12].Retu, 0, ref blnChg);
				// 単価フラグ
				string str単価フラグ = "";
				// parSur is fixed here, so the switch always takes its first case and Fld[13] gets
				// C_TANKAFL_NM_SUR rather than an empty string.
				FKDef.genmTankaFl parSur = FKDef.genmTankaFl.parSur;
				switch (parSur) {
					case FKDef.genmTankaFl.parSur:
						str単価フラグ = C_TANKAFL_NM_SUR;
						break;
					case FKDef.genmTankaFl.parCase:
						str単価フラグ = C_TANKAFL_NM_CASE;
						break;
					case FKDef.genmTankaFl.parJur:
						str単価フラグ = C_TANKAFL_NM_JUR;
						break;
					default:
						str単価フラグ = "";
						break;
				}
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[13].Dan), m_SpdInfo.Fld[13].Retu, str単価フラグ, ref blnChg);
				// 重量
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[18].Dan), m_SpdInfo.Fld[18].Retu, 0m, ref blnChg);
				// 重量（ランク）
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[19].Dan), m_SpdInfo.Fld[19].Retu, "", ref blnChg);

				// 数量
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[17].Dan), m_SpdInfo.Fld[17].Retu, 0m, ref blnChg);
				// 数量（ランク）
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[20].Dan), m_SpdInfo.Fld[20].Retu, "", ref blnChg);

				// 単価
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[21].Dan), m_SpdInfo.Fld[21].Retu, 0m, ref blnChg);
				// 原価単価
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[22].Dan), m_SpdInfo.Fld[22].Retu, 0m, ref blnChg);
				// 原価金額
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[23].Dan), m_SpdInfo.Fld[23].Retu, 0m, ref blnChg);
				// 金額
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[24].Dan), m_SpdInfo.Fld[24].Retu, 0m, ref blnChg);

				// 本数カウント対象
				SpdComm.SetCellValue_Boolean(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[28].Dan), m_SpdInfo.Fld[28].Retu, false, ref blnChg);
				// 値引トータル対象フラグ
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[38].Dan), m_SpdInfo.Fld[38].Retu, "", ref blnChg);
				// 賞味期限
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[29].Dan), m_SpdInfo.Fld[29].Retu, "", ref blnChg);
				// 軽減対象商品フラグ
				SpdComm.SetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[39].Dan), m_SpdInfo.Fld[39].Retu, 0, ref blnChg);
				// 内税額(D11,D13)
				SpdComm.SetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[40].Dan), m_SpdInfo.Fld[40].Retu, 0, ref blnChg);
				// 消費税額
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[41].Dan), m_SpdInfo.Fld[41].Retu, 0m, ref blnChg);
				// 見越粗利補正額(Hidden)
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[42].Dan), m_SpdInfo.Fld[42].Retu, 0, ref blnChg);
				// 持出バランス除外(Hidden)
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[43].Dan), m_SpdInfo.Fld[43].Retu, 0, ref blnChg);
				// 倉庫ユニットNo(Hidden)
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[44].Dan), m_SpdInfo.Fld[44].Retu, 0, ref blnChg);
				// 料理区分
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[30].Dan), m_SpdInfo.Fld[30].Retu, "", ref blnChg);
				// 倉庫N単価区分
				SpdComm.SetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[31].Dan), m_SpdInfo.Fld[31].Retu, 0, ref blnChg);
				// 品名(公然)
				SpdComm.SetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[53].Dan), m_SpdInfo.Fld[53].Retu, "", ref blnChg);
				// ロット管理フラグ
				SpdComm.SetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[54].Dan), m_SpdInfo.Fld[54].Retu, 0, ref blnChg);
				// 重量必須フラグ
				SpdComm.SetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[55].Dan), m_SpdInfo.Fld[55].Retu, 0, ref blnChg);
				// 個別行限定作業用原価単価
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[56].Dan), m_SpdInfo.Fld[56].Retu, 0, ref blnChg);
				// 個別行限定作業用予定単価
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[57].Dan), m_SpdInfo.Fld[57].Retu, 0, ref blnChg);
				// 個別行限定作業単価生成方式
				SpdComm.SetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[58].Dan), m_SpdInfo.Fld[58].Retu, 0, ref blnChg);
				// 原価方法区分
				SpdComm.SetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[59].Dan), m_SpdInfo.Fld[59].Retu, 0, ref blnChg);
				// 見越粗利補正額
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[60].Dan), m_SpdInfo.Fld[60].Retu, 0, ref blnChg);
				// 見越数量計
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[61].Dan), m_SpdInfo.Fld[61].Retu, 0, ref blnChg);
				// 見越原価単価
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[62].Dan), m_SpdInfo.Fld[62].Retu, 0, ref blnChg);
				// 見越原価金額
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[63].Dan), m_SpdInfo.Fld[63].Retu, 0, ref blnChg);
				// Copies the local back first, because the calls below are not given sht and need
				// to see the sheet as these writes left it.
				spd1_Main = sht;

				//--- セル状態変更

				this.SpdSetCellState_OneLine(PI_FirstRow);

				//--- 金額再集計

				if (PI_RefreshTotal) {
					// Totals are recalculated after the cell state. A caller clearing several
					// records can pass false and refresh once.
					this.RefreshTotal(PI_FirstRow);
				}
			} catch (Exception ex) {
				// SetProjectError and ClearProjectError keep the Visual Basic Err object in step
				// with the caught exception.
				ProjectData.SetProjectError(ex);
				Exception ex0 = ex;
				// Frame 0 of a StackTrace taken here is this method. The message is therefore the
				// exception text, a blank line, the declaring class name and then
				// SpdInput_On_HinCd_Clear.
				System.Diagnostics.StackFrame sf = new System.Diagnostics.StackTrace().GetFrame(0);
				stsErrMsg = ex0.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			} finally {
				// stsErrMsg stays empty on success, so nothing is shown. Because the box is shown
				// in finally, it appears once per call.
				if (StringType.StrCmp(stsErrMsg, "", false) != 0) {
					MessageBox.Show(stsErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Acts only for a record whose cost method in Fld[59] is 12. It fetches the warehouse
		/// average price with CalcSoukoAvgTnk and stores it in Fld[62]. For six listed document
		/// codes in Fld[36], it also derives a signed price for Fld[21] and hands on to
		/// SpdInput_On_GenTanka.
		/// </summary>
		private void SpdInput_On_Souko(int PI_FirstRow, bool PI_RefreshTotal = true)
		{
			// 倉庫時、倉庫平均単価取得

			string stsErrMsg = "";
			string str伝区CD;
			string str倉庫CD;
			string str商品CD;
			int int商品区分;
			decimal dcl見越粗利補正額;
			// Stays 0 unless CalcSoukoAvgTnk sets it through ref. A 0 makes the Fld[60] value the
			// fallback below.
			decimal dcl単価 = 0; // 倉庫平均単価

			// Receives the change flag from the writes and gates each follow-up step.
			bool bln = false;

			try {
				decimal dcl原価単価;
				FarPoint.Win.Spread.SheetView sht = spd1_Main;

				// 伝区CD取得
				str伝区CD = SpdComm.GetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[36].Dan), m_SpdInfo.Fld[36].Retu); // 伝区CD(元)
				// The index is looked up for every call but is used only in the listed-code
				// branch, to read TANKA_FUGO.
				int incDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, str伝区CD);

				// 倉庫CD取得
				str倉庫CD = SpdComm.GetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[7].Dan), m_SpdInfo.Fld[7].Retu); // 倉庫CD
				// 商品CD取得
				str商品CD = SpdComm.GetCellValue_String(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[4].Dan), m_SpdInfo.Fld[4].Retu); // 商品CD
				// 商品区分取得
				int商品区分 = SpdComm.GetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[39].Dan), m_SpdInfo.Fld[39].Retu); // 商品区分
				// 原価方法区分取得
				int int原価方法区分 = SpdComm.GetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[59].Dan), m_SpdInfo.Fld[59].Retu); // 原価方法区分
				// 見越粗利補正額取得
				dcl見越粗利補正額 = SpdComm.GetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[60].Dan), m_SpdInfo.Fld[60].Retu); // 見越粗利補正額
				// spd1_Main is reset from sht after each batch of SpdComm calls, including this
				// batch, which only reads.
				spd1_Main = sht;

				// 対象チェック
				if (int原価方法区分 == 12) {
					// 平均単価取得
					if (CalcSoukoAvgTnk(str倉庫CD, str商品CD, FKDef.genmTankaFl.parSur, 0, m_Target.TAX_PROC_FL, int商品区分, m_KjnDate.GenkaKjnYmd, ref dcl単価, ref stsErrMsg) == -255) {
						// A result of -255 ends the method here, leaving Fld[62], Fld[21] and the
						// cell state untouched. The finally block still runs and shows stsErrMsg
						// if CalcSoukoAvgTnk put text in it.
						return;
					}
					// The average goes into Fld[62], even when it is 0. Only when this write sets
					// bln does the code go on to the document-code check.
					SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[62].Dan), m_SpdInfo.Fld[62].Retu, dcl単価, ref bln);
					spd1_Main = sht;
					if (bln) {
						// 伝区対象
						if (StringType.StrCmp(str伝区CD, "510", false) == 0 || StringType.StrCmp(str伝区CD, "520", false) == 0 || StringType.StrCmp(str伝区CD, "530", false) == 0 || StringType.StrCmp(str伝区CD, "511", false) == 0 || StringType.StrCmp(str伝区CD, "521", false) == 0 || StringType.StrCmp(str伝区CD, "531", false) == 0) {

							// A nonzero average wins. When it is 0, the Fld[60] value read above
							// is used instead.
							if (dcl単価 != 0) {
								dcl原価単価 = dcl単価;
							} else {
								dcl原価単価 = dcl見越粗利補正額;
							}
							// Only the magnitude is kept, and the sign comes from the document
							// code's TANKA_FUGO. For example, 120 or -120 with TANKA_FUGO -1 gives
							// -120, and with 1 gives 120.
							dcl原価単価 = System.Math.Abs(dcl原価単価) * m_Denku[incDenkuIdx].TANKA_FUGO;
							// 原価単価
							SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[21].Dan), m_SpdInfo.Fld[21].Retu, dcl原価単価, ref bln);
							spd1_Main = sht;
							if (bln) {
								// This method never refreshes totals itself; PI_RefreshTotal
								// reaches only SpdInput_On_GenTanka.
								this.SpdInput_On_GenTanka(PI_FirstRow, PI_RefreshTotal);
							}
						}
					}
				}

				//--- セル状態変更

				this.SpdSetCellState_OneLine(PI_FirstRow);
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception ex0 = ex;
				System.Diagnostics.StackFrame sf = new System.Diagnostics.StackTrace().GetFrame(0);
				stsErrMsg = ex0.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			} finally {
				// Besides the catch, stsErrMsg can be filled by CalcSoukoAvgTnk, so a message may
				// appear without any exception.
				if (StringType.StrCmp(stsErrMsg, "", false) != 0) {
					MessageBox.Show(stsErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Recomputes the quantity in Fld[17] from Fld[14] and Fld[15] with AutoCalc_Sur. If that
		/// cell changed, it runs SpdInput_On_Sur for the same record.
		/// </summary>
		private void SpdInput_On_IriSur_CaseSur(int PI_FirstRow, bool PI_RefreshTotal = true, bool PI_RefreshGenZaiko = true)
		{
			// 入り数、ケース数 数量

			string stsErrMsg = "";
			bool blnRet = false;

			try {
				//--- 変数宣言

				decimal dclIriSur;
				decimal dclCaseSur;
				// Starts at 0 and is set by AutoCalc_Sur through ref.
				decimal dclSur = 0;
				FarPoint.Win.Spread.SheetView sht = spd1_Main;

				//--- 値取得

				// 入り数
				dclIriSur = SpdComm.GetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[14].Dan), m_SpdInfo.Fld[14].Retu); // 入り数
				// ケース数
				dclCaseSur = SpdComm.GetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[15].Dan), m_SpdInfo.Fld[15].Retu); // ケース数

				AutoCalc_Sur(dclIriSur, dclCaseSur, ref dclSur);

				//--- 数量

				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[17].Dan), m_SpdInfo.Fld[17].Retu, dclSur, ref blnRet);
				spd1_Main = sht;
				// An unchanged quantity stops the chain here, so no refresh happens in this
				// method.
				if (blnRet) {
					this.SpdInput_On_Sur(PI_FirstRow, PI_RefreshTotal);
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception ex0 = ex;
				System.Diagnostics.StackFrame sf = new System.Diagnostics.StackTrace().GetFrame(0);
				// As in SpdInput_On_HinCd_Clear, frame 0 names this method in the message.
				stsErrMsg = ex0.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			} finally {
				if (StringType.StrCmp(stsErrMsg, "", false) != 0) {
					MessageBox.Show(stsErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Runs after a weight edit. It recomputes the cost into Fld[22] with AutoCalc_Genka and
		/// the amount into Fld[24] with AutoCalc_Kin, running SpdInput_On_Genka and SpdInput_On_Kin
		/// after each with totals off. It then refreshes totals once if PI_RefreshTotal is true.
		/// </summary>
		private void SpdInput_On_Jur(int PI_FirstRow, bool PI_RefreshTotal = true) // 重量
		{
			string stsErrMsg = "";

			//--- 変数宣言

			decimal dclIriSur;
			decimal dclSur;
			decimal dclJur;
			decimal dclGenTan;
			decimal dclBaiTan;
			decimal dclBaiKin = default(decimal);
			FKDef.genmLotFl int原名Lot管理フラグ;
			int int商品ケース数 = 0;

			// NotNeed is only the starting value; it is overwritten from Fld[55] before use.
			FKDef.genmJurHissuFl int商品Jur必須Fl = FKDef.genmJurHissuFl.NotNeed;

			//戻り値
			decimal dcl原価単価 = default(decimal);

			// Lot is only the starting value; it is overwritten from Fld[59] before use.
			FKDef.genmGenkaHou int原価方法区分 = FKDef.genmGenkaHou.Lot;

			try {
				FarPoint.Win.Spread.SheetView sht = spd1_Main;
				bool blnRet = false;

				//--- 値取得

				// 重量
				dclJur = SpdComm.GetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[18].Dan), m_SpdInfo.Fld[18].Retu); // 重量

				// Lot管理
				int原名Lot管理フラグ = (FKDef.genmLotFl)SpdComm.GetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[54].Dan), m_SpdInfo.Fld[54].Retu); // ロット管理フラグ
				// 重量必須
				int商品Jur必須Fl = (FKDef.genmJurHissuFl)SpdComm.GetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[55].Dan), m_SpdInfo.Fld[55].Retu); // 重量必須フラグ

				// 個数
				int商品ケース数 = SpdComm.GetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[12].Dan), m_SpdInfo.Fld[12].Retu); // 個数

				// Fld[15] is read only when case input is in use; otherwise AutoCalc_Genka and
				// AutoCalc_Kin get 0.
				if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari) {
					dclIriSur = SpdComm.GetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[15].Dan), m_SpdInfo.Fld[15].Retu); // ケース数
				} else {
					dclIriSur = 0;
				}
				dclSur = SpdComm.GetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[17].Dan), m_SpdInfo.Fld[17].Retu); // 数量
				dclGenTan = SpdComm.GetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[21].Dan), m_SpdInfo.Fld[21].Retu); // 原価単価
				dclBaiTan = SpdComm.GetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[23].Dan), m_SpdInfo.Fld[23].Retu); // 売単価
				// The integer in Fld[59] is cast straight to genmGenkaHou. SpdInput_On_Souko
				// compares the same cell with 12.
				int原価方法区分 = (FKDef.genmGenkaHou)SpdComm.GetCellValue_Integer(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[59].Dan), m_SpdInfo.Fld[59].Retu); // 原価方法区分

				//--- 原価単価

				AutoCalc_Genka(dclJur, int商品ケース数, dclIriSur, int原名Lot管理フラグ, int商品Jur必須Fl, dclSur, dclGenTan, int原価方法区分, m_Toksk.KNG_HSU_FL, ref dcl原価単価);
				// The result of AutoCalc_Genka goes to Fld[22]. Its inputs are weight, count,
				// Fld[15], the lot and weight-required flags, quantity, the Fld[21] price, the
				// cost method and m_Toksk.KNG_HSU_FL.
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[22].Dan), m_SpdInfo.Fld[22].Retu, dcl原価単価, ref blnRet);
				spd1_Main = sht;
				// Runs whatever blnRet holds, and passes false so the totals wait for the single
				// refresh at the end.
				this.SpdInput_On_Genka(PI_FirstRow, false);

				//--- 売上金額（※売単価）

				AutoCalc_Kin(dclJur, int商品ケース数, dclIriSur, dclSur, dclBaiTan, m_Toksk.KNG_HSU_FL, ref dclBaiKin);
				// sht is taken again from spd1_Main so that this write starts from the sheet as
				// SpdInput_On_Genka left it. blnRet is cleared so the next flag stands alone.
				sht = spd1_Main;
				blnRet = false;
				SpdComm.SetCellValue_Decimal(ref sht, checked(PI_FirstRow + m_SpdInfo.Fld[24].Dan), m_SpdInfo.Fld[24].Retu, dclBaiKin, ref blnRet);
				spd1_Main = sht;
				// Like SpdInput_On_Genka, this runs without checking the change flag and with
				// totals off.
				this.SpdInput_On_Kin(PI_FirstRow, false);

				//--- 金額再集計

				if (PI_RefreshTotal) {
					// This one refresh covers both the cost change and the amount change above.
					this.RefreshTotal(PI_FirstRow);
				}
			} catch (Exception ex) {
				ProjectData.SetProjectError(ex);
				Exception ex0 = ex;
				System.Diagnostics.StackFrame sf = new System.Diagnostics.StackTrace().GetFrame(0);
				// As in the other handlers, the message names this method through frame 0.
				stsErrMsg = ex0.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
				ProjectData.ClearProjectError();
			} finally {
				if (StringType.StrCmp(stsErrMsg, "", false) != 0) {
					MessageBox.Show(stsErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}
	}
}

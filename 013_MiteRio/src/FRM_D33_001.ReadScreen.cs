/*
 * Copies the slip entry screen into the structures that get saved. ReadHdControlsToStruct fills
 * the purchase header m_SirNew from text boxes, the checkbox, global values and the loaded
 * supplier, payee and staff records. UpdateHaifusakiStruct marks the allocation record
 * m_HaifusakiNew as confirmed, then fills its detail rows from spread spd1_Main through
 * ReadSpdToList, or through ReadSpdToList_Delete in Delete_2 mode. ReadHdHaifuToStruct joins the
 * per-row allocation figures into comma-separated strings on m_SirNew. The spread is read in
 * blocks of m_SpdInfo.DanSuu rows, one block per detail, and column 15 of each block names the Bd
 * index it updates. Every method returns 0 on success and -255 on failure, with the reason in
 * PO_ErrMsg.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
	public partial class FRM_D33_001 : FRM_COM01_001
	{
		private int ReadHdControlsToStruct(ref string PO_ErrMsg)
		{
			int functionReturnValue = -255;
			//******************************************************************************
			//処    理    名：画面上の入力内容を構造体に読み込み処理（コントロールの読込み処理を行う）
			//　機      　能：画面上の入力内容を構造体に読み込む
			//　              コントロールに入力されている内容を構造体に読み込む
			//引          数：PO_ErrMsg　(O)エラーメッセージ
			//復    帰    値：処理実行結果
			//                  0：正常終了
			//               -255：エラー
			//******************************************************************************

			try {
				PO_ErrMsg = "";
				m_SirNew.KAISYA_CD = FK01.gstrKaiCd;
				// The settlement date is written by ref straight into m_SirNew.SETL_YMD, and a
				// nonzero result returns -255 before any other header field is set.
				int lnRet = FK01.FK01_CalcKessanYmd(txtDenYmd.Text, ref m_SirNew.SETL_YMD);
				if (lnRet != 0)
				{
					//遡り決算の場合
					if (lnRet == -100)
					{
						// Only the -100 result gets a message; any other nonzero result returns
						// -255 with PO_ErrMsg left empty.
						PO_ErrMsg = "登録されている販売年度情報の最古の決算期より古い日付を" + "\r\n" + "仕入日に入力することはできません。";
					}
					return functionReturnValue;
				}

				//在庫月
				FK01.FK01_CalcMonSimYmd(txtDenYmd.Text, ref m_SirNew.MON_SIMYMD);

				m_SirNew.DEN_YMD = txtDenYmd.Text;
				m_SirNew.HAIT_YMD = m_SirNew.DEN_YMD;

				m_SirNew.SIHSK_CD = m_Sihsk.CD.Trim();
				m_SirNew.SIRSK_CD = txtSirskCd.Text;
				m_SirNew.SIRSK_NM1 = txtSirskNm1.Text;
				m_SirNew.SIRSK_NM2 = txtSirskNm2.Text;
				m_SirNew.GENKAKE_FL = m_Target.GENKAKE_FL;

				m_SirNew.TAX_PROC_FL = FKDef.genmTaxProcFl.DenSoto;


				m_SirNew.TAN_CD = txtTanCd.Text;

				m_SirNew.BUKA_CD = m_Tanto.BUKA_CD;

				m_SirNew.JIGYOU_CD = m_Tanto.JIGYOU_CD;

				m_SirNew.SIME_YMD = Com06.Com06_DDto99(txtSimeYmd.Text);

				// チェックボックスチェック状態チェック
				if (chkKeijoFl.Checked)
				{
					m_SirNew.KEIJO_FL = FKDef.genmKeijoFl.Sumi;
				}
				else
				{
					m_SirNew.KEIJO_FL = FKDef.genmKeijoFl.Mi;
				}
		
				m_SirNew.TEKI_CD = txtTekiCd.Text;
				m_SirNew.TEKI_NM1 = txtTekiNm1.Text;
				m_SirNew.TEKI_NM2 = txtTekiNm2.Text;
				m_SirNew.SIR_DEN_TYPE_FL = FKDef.genmSirDenTypeFl.ImportCost;
				m_SirNew.SIR_DATA_NO = m_Target.SIR_DATA_NO;
				// Conversions.ToInteger throws on text it cannot read as a number, so an empty or
				// non-numeric slip number ends in the catch and returns -255.
				m_SirNew.SIR_DEN_NO = Conversions.ToInteger(txtSirDenNo.Text);
				m_SirNew.MEMO = m_Target.MEMO;
				m_SirNew.DEN_FL = 0;
				m_SirNew.INPMAN = FK01.gstrInpMan;

				m_SirNew.KNG_HSU_FL = m_Sirsk.KNG_HSU_FL;
				m_SirNew.TAX_HSU_FL = m_Sirsk.TAX_HSU_FL;
				m_SirNew.SIRSK_RM = m_Sirsk.RM;
				m_SirNew.TAN_RM = lblTanRm.Text;
				m_SirNew.JIGYOU_RM = lblJigyouRm.Text;

				// Only Add_2 and Edit_2 set the numbering, transfer flag, payment flag and update
				// instruction; in any other mode those fields keep whatever m_SirNew already held.
				switch (m_Mode)
				{
					case MyMode.Add_2:
						m_SirNew.DATA_NO = 0;
						m_SirNew.DEN_NO = Conversions.ToInteger(txtDenNo.Text);
						m_SirNew.TENSO_FL = FKDef.genmTensoFl.Mi;
						//未転送
						m_SirNew.SIH_FL = 0;
						m_SirNew.KousinSiji = CLS_D31_Sir.enmKouSiji.Add;
						break;
					case MyMode.Edit_2:
						m_SirNew.DATA_NO = m_SirOld.DATA_NO;
						m_SirNew.DEN_NO = m_SirOld.DEN_NO;
						//赤伝発行済時には「変更」に
						if (FK01.gunyAKAKUROTENKI_KBN == FKDef.genmAkakuroTenkiKbn.Ari && m_SirOld.TENSO_FL == FKDef.genmTensoFl.Sumi)
						{
							m_SirNew.TENSO_FL = FKDef.genmTensoFl.Henko;
							//変更
						}
						else
						{
							m_SirNew.TENSO_FL = m_SirOld.TENSO_FL;
						}
						m_SirNew.SIH_FL = 0;
						m_SirNew.KousinSiji = CLS_D31_Sir.enmKouSiji.Upd;
						break;
				}

				functionReturnValue = 0;
			}
			catch (Exception ex) {
				// The StackTrace is built inside this method, so frame 0 is this method itself:
				// the message is the exception text, a blank line, the declaring class and this
				// method's name.
				StackFrame st = new StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
			}
			return functionReturnValue;
		}

		//------------------------------
		// 支払先欄（Send用）更新
		//------------------------------
		private int UpdateHaifusakiStruct(ref string PO_ErrMsg)
		{
			int functionReturnValue = -255;
		
			try {
				PO_ErrMsg = "";
				// These header fields are set before the rows are read, so they stay changed even
				// when the row read below fails and -255 is returned.
				m_HaifusakiNew.HAIFU_SUMI_FL = 1;
				//確定済
				m_HaifusakiNew.INPMAN = FK01.gstrInpMan;
				m_HaifusakiNew.KousinSiji = CLS_D31_Sir.enmKouSiji.Upd;
				// Delete_2 goes to ReadSpdToList_Delete; every other mode goes through
				// ReadSpdToList.
				if (!(m_Mode == MyMode.Delete_2)) {
					if (ReadSpdToList(ref PO_ErrMsg) != 0) {
						return functionReturnValue;
					}
				}
				else if (ReadSpdToList_Delete(ref PO_ErrMsg) != 0) {
					return functionReturnValue;
				}
				functionReturnValue = 0;
			}
			catch (Exception ex) {
				StackFrame st = new StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
			}
			return functionReturnValue;
		}
		//*---------------------------------------*
		//*   入力一覧データ取得                  *
		//*---------------------------------------*
		private int ReadSpdToList(ref string PO_ErrMsg)
		{
			int functionReturnValue = -255;
		
			//******************************************************************************
			//処    理    名：一覧部データ取得＋配賦金額計算
			//　機      　能： ＨＤ部情報、一覧部情報を取得して構造体を作成する。
			//                 作成した構造体をもとに、配賦金額計算を行う。
			//引          数：ByRef   PO_ErrMsg　(O)返されるデータのエラー情報
			//復    帰    値：処理実行結果
			//                  0：正常終了
			//               -255：エラー
			//******************************************************************************

			int ret, i;
			CLS_D31_Sir.gtypSirBd p_Bd = new CLS_D31_Sir.gtypSirBd();
			// 仕入明細構造体
			FarPoint.Win.Spread.SheetView sheet;

			try {
				PO_ErrMsg = "";

				int lRowCnt;
				lRowCnt = spd1_Main.RowCount - 1;

				//指定セグメント数を１ブロックとして、レコード数分ループ
				for (ret = 0; ret <= lRowCnt - m_SpdInfo.DanSuu + 1; ret += m_SpdInfo.DanSuu) {
					sheet = spd1_Main;
					// Column 15 of the block gives the index into m_HaifusakiNew.Bd; an index the
					// collection does not have throws and the method returns -255.
					i = SpdComm.GetCellValue_Integer(ref sheet, ret + m_SpdInfo.Fld[15].Dan, m_SpdInfo.Fld[15].Retu);
					// The helper takes the sheet by ref, so it goes through the local and is
					// copied back, and whatever reference the helper leaves replaces spd1_Main.
					spd1_Main = sheet;


					// Structに文字を読みこむ

					p_Bd = m_HaifusakiNew.Bd[i];
					sheet = spd1_Main;
					p_Bd.HAIFU_KIN_KANZEI = SpdComm.GetCellValue_Decimal(ref sheet, ret + m_SpdInfo.Fld[6].Dan, m_SpdInfo.Fld[6].Retu);
					spd1_Main = sheet;
					//端数調整額は先頭に足す
					if (ret == 0 && !(m_nHaifuGap_Kanzei == 0)) {
						p_Bd.HAIFU_KIN_KANZEI += m_nHaifuGap_Kanzei;
					}

					//修正の場合は修正前の金額を足す（伝発行に合わせる）
					if (m_Mode == MyMode.Edit_2) {
						if (m_SirMeiHaifu.Length > 0) {
							sheet = spd1_Main;
							p_Bd.HAIFU_KIN_KANZEI += SpdComm.GetCellValue_Decimal(ref sheet, ret + m_SpdInfo.Fld[8].Dan, m_SpdInfo.Fld[8].Retu);
							spd1_Main = sheet;
						}
					}
					else {
						sheet = spd1_Main;
						p_Bd.HAIFU_KIN_KANZEI += SpdComm.GetCellValue_Decimal(ref sheet, ret + m_SpdInfo.Fld[8].Dan, m_SpdInfo.Fld[8].Retu);
						spd1_Main = sheet;
					}

					sheet = spd1_Main;
					// The non-taxable amount follows the same rule with columns 7 and 9 and
					// m_nHaifuGap_Keihi.
					p_Bd.HAIFU_KIN_SYOKEIHI = SpdComm.GetCellValue_Decimal(ref sheet, ret + m_SpdInfo.Fld[7].Dan, m_SpdInfo.Fld[7].Retu);
					spd1_Main = sheet;
					//端数調整額は先頭に足す
					if (ret == 0 && !(m_nHaifuGap_Keihi == 0)) {
						p_Bd.HAIFU_KIN_SYOKEIHI += m_nHaifuGap_Keihi;
					}

					//修正の場合は修正前の金額を足す（伝発行に合わせる）
					if (m_Mode == MyMode.Edit_2) {
						if (m_SirMeiHaifu.Length > 0) {
							sheet = spd1_Main;
							p_Bd.HAIFU_KIN_SYOKEIHI += SpdComm.GetCellValue_Decimal(ref sheet, ret + m_SpdInfo.Fld[9].Dan, m_SpdInfo.Fld[9].Retu);
							spd1_Main = sheet;
						}
					}
					else {
						sheet = spd1_Main;
						p_Bd.HAIFU_KIN_SYOKEIHI += SpdComm.GetCellValue_Decimal(ref sheet, ret + m_SpdInfo.Fld[9].Dan, m_SpdInfo.Fld[9].Retu);
						spd1_Main = sheet;
					}

					//':    配賦単価 →（税抜金額 ＋ 課税配賦金額 ＋ 非課税配賦金額） ／ 数量
					p_Bd.HAIFU_TANKA = Conversions.ToDecimal(Com07.COM07_RoundDecimal((p_Bd.ZEIOFF + p_Bd.HAIFU_KIN_KANZEI + p_Bd.HAIFU_KIN_SYOKEIHI) / p_Bd.SUR, FK01.gKetaTANKA_SYOSU_CALC, (Com07.Com07_RoundKbn)m_Sirsk.KNG_HSU_FL, false));

					// The unit price above divides ZEIOFF plus both amounts by SUR, rounded to
					// FK01.gKetaTANKA_SYOSU_CALC places in the mode given by the supplier's
					// KNG_HSU_FL. Example: 5000 + 1203 + 297 = 6500, and SUR 10 gives 650.
					p_Bd.INPMAN = FK01.gstrInpMan;
					// 入力担当者コード
					p_Bd.CNTER = -1;
					// 行数カウンターの初期化
					p_Bd.KousinSiji = CLS_D31_Sir.enmKouSiji.Upd;
					// データセット
					m_HaifusakiNew.Bd[i] = p_Bd;
				}


				functionReturnValue = 0;
			}
			catch (Exception ex) {
				StackFrame st = new StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
			}
			//関数戻り値へ値を返す
			return functionReturnValue;
		}

		//delete_2------------------------
		private int ReadSpdToList_Delete(ref string PO_ErrMsg)
		{
			int functionReturnValue = -255;
	
			//******************************************************************************
			//処    理    名： 一覧部データ取得
			//　機      　能： ＨＤ部情報、一覧部情報を取得して構造体を作成する。
			//                 作成した構造体をもとに、配賦金額計算を行う。
			//引          数：ByRef   PO_ErrMsg　(O)返されるデータのエラー情報
			//復    帰    値：処理実行結果
			//                  0：正常終了
			//               -255：エラー
			//******************************************************************************


			int ret, i;
			CLS_D31_Sir.gtypSirBd p_Bd = new CLS_D31_Sir.gtypSirBd();
			// 仕入明細構造体
			FarPoint.Win.Spread.SheetView sheet;

			try {
				PO_ErrMsg = "";

				int lRowCnt;
				lRowCnt = spd1_Main.RowCount - 1;

				//指定セグメント数を１ブロックとして、レコード数分ループ
				for (ret = 0; ret <= lRowCnt - m_SpdInfo.DanSuu + 1; ret += m_SpdInfo.DanSuu) {
					sheet = spd1_Main;
					i = SpdComm.GetCellValue_Integer(ref sheet, ret + m_SpdInfo.Fld[15].Dan, m_SpdInfo.Fld[15].Retu);
					spd1_Main = sheet;


					p_Bd = m_HaifusakiNew.Bd[i];
					sheet = spd1_Main;
					// Unlike ReadSpdToList, the amounts come from columns 8 and 9 alone, with no
					// rounding gap and nothing from columns 6 and 7. The unit price below is then
					// recomputed from those figures in the same way.
					p_Bd.HAIFU_KIN_KANZEI = SpdComm.GetCellValue_Decimal(ref sheet, ret + m_SpdInfo.Fld[8].Dan, m_SpdInfo.Fld[8].Retu);
					spd1_Main = sheet;
					sheet = spd1_Main;
					p_Bd.HAIFU_KIN_SYOKEIHI = SpdComm.GetCellValue_Decimal(ref sheet, ret + m_SpdInfo.Fld[9].Dan, m_SpdInfo.Fld[9].Retu);
					spd1_Main = sheet;

					//':    配賦単価 →（税抜金額 ＋ 課税配賦金額 ＋ 非課税配賦金額） ／ 数量
					p_Bd.HAIFU_TANKA = Conversions.ToDecimal(Com07.COM07_RoundDecimal((p_Bd.ZEIOFF + p_Bd.HAIFU_KIN_KANZEI + p_Bd.HAIFU_KIN_SYOKEIHI) / p_Bd.SUR, FK01.gKetaTANKA_SYOSU_CALC, (Com07.Com07_RoundKbn)m_Sirsk.KNG_HSU_FL, false));

					// Each row is stamped with the input person and Upd, as in ReadSpdToList, then
					// stored back at the index read from column 15.
					p_Bd.INPMAN = FK01.gstrInpMan;
					// 入力担当者コード
					p_Bd.CNTER = -1;
					// 行数カウンターの初期化

					p_Bd.KousinSiji = CLS_D31_Sir.enmKouSiji.Upd;
					// データセット
					m_HaifusakiNew.Bd[i] = p_Bd;
				}


				functionReturnValue = 0;
			}
			catch (Exception ex) {
				StackFrame st = new StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
			}
			//関数戻り値へ値を返す
			return functionReturnValue;
		}


		//------------------------------
		// 支払先ヘッダ部情報作成
		//------------------------------
		private int ReadHdHaifuToStruct(ref string PO_ErrMsg)
		{
			int functionReturnValue = -255;
		
			int lnRet, i;
			CLS_D31_Sir.gtypSirBd p_Bd = new CLS_D31_Sir.gtypSirBd();
			// 仕入明細構造体
			FarPoint.Win.Spread.SheetView sheet;

			int lRowCnt;
			//明細番号
			string strMeiSeq = "";
			//課税配賦
			string strHaifuKanzei = "";
			//非課税配賦
			string strHaifuSyokeihi = "";

			try {
				PO_ErrMsg = "";

				//明細番号、課税配賦、非課税配賦を「,」カンマで伝票NOと同じ様に更新する
				//出来上がりデータ例　明細番号　　　課税配賦　　　非課税配賦
				//　1,2,3   100,200,300   400,500,600

				//初期化
				i = 0;

				//行数
				lRowCnt = spd1_Main.RowCount - 1;

				// Only Add_2 and Edit_2 build the strings; other modes leave HAIFU_MEI_SEQ,
				// HAIFU_MEI_KANZEI and HAIFU_MEI_KEIHI on m_SirNew as they were and still return
				// 0.
				switch (m_Mode) {
					case MyMode.Add_2:
					case MyMode.Edit_2:
						//指定セグメント数を１ブロックとして、レコード数分ループ
						for (lnRet = 0; lnRet <= lRowCnt - m_SpdInfo.DanSuu + 1; lnRet += m_SpdInfo.DanSuu) {
							sheet = spd1_Main;
							// Blocks are walked with the same DanSuu stride and column 15 index as
							// ReadSpdToList, so the strings list details in screen order.
							i = SpdComm.GetCellValue_Integer(ref sheet, lnRet + m_SpdInfo.Fld[15].Dan, m_SpdInfo.Fld[15].Retu);
							spd1_Main = sheet;

							//対象データ取得
							p_Bd = m_HaifusakiNew.Bd[i];

							sheet = spd1_Main;
							// The amounts here are columns 6 and 7 as shown, without the rounding
							// gap or the column 8 and 9 amounts that ReadSpdToList adds. Nothing
							// is assigned back to Bd[i]; the values only feed the strings.
							p_Bd.HAIFU_KIN_KANZEI = SpdComm.GetCellValue_Decimal(ref sheet, lnRet + m_SpdInfo.Fld[6].Dan, m_SpdInfo.Fld[6].Retu);
							spd1_Main = sheet;
							sheet = spd1_Main;
							p_Bd.HAIFU_KIN_SYOKEIHI = SpdComm.GetCellValue_Decimal(ref sheet, lnRet + m_SpdInfo.Fld[7].Dan, m_SpdInfo.Fld[7].Retu);
							spd1_Main = sheet;


							// The block at lnRet 0 starts each string and later blocks append a
							// comma and their value, so three blocks with MEI_SEQ 1, 2 and 3 give
							// "1,2,3". With no full block the three strings are stored empty.
							if (lnRet == 0) {
								strMeiSeq = Conversions.ToString(p_Bd.MEI_SEQ).Trim();
								strHaifuKanzei = Conversions.ToString(p_Bd.HAIFU_KIN_KANZEI).Trim();
								strHaifuSyokeihi = Conversions.ToString(p_Bd.HAIFU_KIN_SYOKEIHI).Trim();
							}
							else {
								strMeiSeq = strMeiSeq + "," + Conversions.ToString(p_Bd.MEI_SEQ).Trim();
								strHaifuKanzei = strHaifuKanzei + "," + Conversions.ToString(p_Bd.HAIFU_KIN_KANZEI).Trim();
								strHaifuSyokeihi = strHaifuSyokeihi + "," + Conversions.ToString(p_Bd.HAIFU_KIN_SYOKEIHI).Trim();
							}
						}
						//構造体にセットする
						m_SirNew.HAIFU_MEI_SEQ = strMeiSeq;
						m_SirNew.HAIFU_MEI_KANZEI = strHaifuKanzei;
						m_SirNew.HAIFU_MEI_KEIHI = strHaifuSyokeihi;
						break;
				}


				functionReturnValue = 0;
			}
			catch (Exception ex) {
				StackFrame st = new StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + st.GetMethod().ReflectedType.ToString() + "\r\n" + st.GetMethod().Name;
			}
			//関数戻り値へ値を返す
			return functionReturnValue;
		}

	}
}

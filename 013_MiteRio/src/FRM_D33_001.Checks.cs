/*
 * Checks the expense entry form before saving, and builds the new detail rows of the purchase slip
 * from the form and the old slip. ErrCheck_2 runs its checks in a fixed order and stops at the
 * first one that fails, returning -255 with the control, spreadsheet cell and message to show.
 * Some checks only ask the user a Yes/No question and carry on when the answer is Yes.
 * UpdateBdList fills m_SirNew.Bd with a tariff row, an expense row and up to three tax rows,
 * deciding for each whether it is added, updated, deleted or skipped by matching it with the rows
 * in m_SirOld.Bd. Both methods return 0 on success and turn any exception into a message that
 * names the class and method.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;


namespace MiteRio
{
	/// <summary>
	/// 輸入経費入力
	/// </summary>
	public partial class FRM_D33_001 : FRM_COM01_001
	{
		/// <summary>
		/// 入力エラーチェック
		/// </summary>
		/// <param name="PO_FocusCtl">      　(OUT)フォーカス当てるコントロールオブジェクト</param>
		/// <param name="PO_ErrRow">        　(OUT)フォーカス当てる行（ｽﾌﾟﾚｯﾄﾞの場合）</param>
		/// <param name="PO_ErrCol">        　(OUT)フォーカス当てる列（ｽﾌﾟﾚｯﾄﾞの場合）</param>
		/// <param name="PO_ErrMsg">        　(OUT)エラー時のエラーメッセージ</param>
		private int ErrCheck_2(ref Control PO_FocusCtl, ref int PO_ErrRow, ref int PO_ErrCol, ref string PO_ErrMsg)
		{

			// Stays -255 on every early return and when an exception is caught; only becomes 0
			// after the last check passes.
			int functionReturnValue = -255;

			int nRet = 0;
			// 戻り値 
			// ----- GET結果保存用 
			CLS_D31_Sir.gtypSirHd tRec = default(CLS_D31_Sir.gtypSirHd);
			// 仕入伝票ヘッダ 
			List<CLS_D31_Sir.gtypSirHd> clsSirHdLst = new List<CLS_D31_Sir.gtypSirHd>();
			// 仕入伝票ヘッダ 

			// ----- 配賦チェック用ワーク 
			int intDan;
			// dan Index 

			try {
				// Outputs are reset first so the caller never sees a stale focus target; a row and
				// column of -1 mean no spreadsheet cell is involved.
				PO_FocusCtl = null;
				PO_ErrRow = -1;
				PO_ErrCol = -1;
				PO_ErrMsg = "";

				// 入力可能年月日情報を取得 
				FK01.FK01_GetUnyoInfoComm(ref PO_ErrMsg);

				//仕入先名
				if (Strings.Trim(txtSirskNm1.Text + "") == "") {
					// Adding "" before trimming lets a null Text be handled like an empty name,
					// and a name of only spaces also fails.
					PO_FocusCtl = txtSirskNm1;
					PO_ErrMsg = "仕入先名を入力して下さい。";
					return functionReturnValue;
				}

				//伝票NO
				if (m_Mode == FRM_D33_001.MyMode.Add_2) {
					// The slip number is checked only when adding a slip and when the numbering
					// method is manual entry; in every other case this block is skipped.
					if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku) {
						if ((txtDenNo.Text == "")) {
							// 新規モードで未入力の場合 
							PO_FocusCtl = txtDenNo;
							PO_ErrMsg = "伝票Noを入力して下さい。";
							return functionReturnValue;
						} else {
							// 消費税伝票用の番号は入力不可とする。
							if ((Conversions.ToInteger(txtDenNo.Text) == 999999999)) {
								PO_FocusCtl = txtDenNo;
								PO_ErrMsg = "入力された伝票Noは、消費税伝票の伝票Noとしてシステムで使用されています。" 
									+ "\r\n" 
									+ "他の番号を入力して下さい。";
								return functionReturnValue;
							}
							// 伝票Noの重複チェック 
							// 伝票情報取得条件設定 
							ref CLS_D31_Sir.gtypSearch _with1 = ref m_clsSir.m_Joken;
							_with1.Initialize();
							_with1.DenNo_Fr = txtDenNo.Text;
							_with1.DenNo_To = txtDenNo.Text;
							//    伝票情報取得
							nRet = m_clsSir.GetDenpyoLst(ref clsSirHdLst, ref PO_ErrMsg, true);

							//該当データなし以外の場合
							if (nRet != 15) {
								//データ存在の場合は確認メッセージ
								if (nRet == 0) {
									// GetDenpyoLst returned 0, so the number already exists.
									// Saving a duplicate is allowed only on an explicit Yes, and
									// Button2 (No) is the default. On No, focus goes to the number
									// and no message is set, because the user already saw the
									// dialog.
									if ((MessageBox.Show("入力された伝票Noは既に存在していますが、" 
													+ "\r\n" 
													+ "この伝票Noで新規伝票の登録を続行しますか？", C_GAMEN_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)) {
										PO_FocusCtl = txtDenNo;
										return functionReturnValue;
									}
								} else {
									//取得エラー
									return functionReturnValue;
								}
							}
						}
					}
				}

				//計上
				if (!chkKeijoFl.Checked) {
					// An unchecked flag is not an error. It only asks for confirmation, and No is
					// the default answer.
					if ((MessageBox.Show("計上チェックOFFです。そのまま登録しますか？", C_GAMEN_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)) {
						PO_FocusCtl = chkKeijoFl;
						return functionReturnValue;
					}
				}
				// 変更・削除時は移動前の伝票の仕入日の入力チェック
				if ((m_Mode == FRM_D33_001.MyMode.Edit_2) | (m_Mode == FRM_D33_001.MyMode.Delete_2)) {
					//計上処理年月日・仕入日（開始）
					if (!string.IsNullOrEmpty(Strings.Trim(FK01.gunyINP_MIN_YMD))) {
						// Dates are compared as strings, so the stored limit and DEN_YMD must use
						// the same fixed-width digit format for text order to match date order.
						// When editing or deleting, the slip's old date must lie within the range,
						// and an empty limit skips that side.
						if (string.Compare(FK01.gunyINP_MIN_YMD, m_SirOld.DEN_YMD) > 0) {
							PO_FocusCtl = txtDenYmd;
							PO_ErrMsg = "変更前データの仕入日が入力可能年月日自(" 
								+ Com06.ToYMDFormat(FK01.gunyINP_MIN_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD) 
								+ ")より前のため、変更・削除できません";
							return functionReturnValue;
						}
					}
					//    変更・削除時の入力年月日の範囲チェック
					if (!string.IsNullOrEmpty(Strings.Trim(FK01.gunyINP_MAX_YMD))) {
						if (string.Compare(m_SirOld.DEN_YMD, FK01.gunyINP_MAX_YMD) > 0) {
							PO_FocusCtl = txtDenYmd;
							PO_ErrMsg = "変更前データの仕入日が入力可能年月日至(" 
								+ Com06.ToYMDFormat(FK01.gunyINP_MAX_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD) 
								+ ")を超えているため、変更・削除できません";
							return functionReturnValue;
						}
					}
				}
				//仕入日
				if ((txtDenYmd.Value == null)) {
					// The later checks compare the control's Text, not its Value, against the
					// stored limits, so Text must be in the same form as those limits.
					PO_FocusCtl = txtDenYmd;
					PO_ErrMsg = "仕入日を入力して下さい。";
					return functionReturnValue;
				} else {
					//計上処理年月日以降の入力チェック
					if (!string.IsNullOrEmpty(Strings.Trim(FK01.gunyINP_MIN_YMD))) {
						// A positive result means the minimum is later than the entered date,
						// which is rejected. A date equal to a limit passes on either side.
						if (string.Compare(FK01.gunyINP_MIN_YMD, txtDenYmd.Text) > 0) {
							PO_FocusCtl = txtDenYmd;
							PO_ErrMsg = "仕入日には、入力可能年月日自(" 
								+ Com06.ToYMDFormat(FK01.gunyINP_MIN_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD) 
								+ ")以降の日付のみ入力可能です。";
							return functionReturnValue;
						}
					}
					//    入力年月日以前の入力チェック
					if (!string.IsNullOrEmpty(Strings.Trim(FK01.gunyINP_MAX_YMD))) {
						if (string.Compare(txtDenYmd.Text, FK01.gunyINP_MAX_YMD) > 0) {
							PO_FocusCtl = txtDenYmd;
							PO_ErrMsg = "仕入日には、入力可能年月日至(" 
								+ Com06.ToYMDFormat(FK01.gunyINP_MAX_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD) 
								+ ")以下の日付のみ入力可能です。";
							return functionReturnValue;
						}
					}
				}

				//支払締日
				if ((txtSimeYmd.Value == null)) {
					PO_FocusCtl = txtSimeYmd;
					PO_ErrMsg = "支払締日を入力して下さい。";
					return functionReturnValue;
				} else {
					//支払締日
					if (string.Compare(txtSimeYmd.Text, txtDenYmd.Text) < 0) {
						PO_FocusCtl = txtSimeYmd;
						PO_ErrMsg = "支払締日には仕入日以降の日付を入力して下さい。";
						return functionReturnValue;
					}

					//買掛締日のチェック
					string sSimeKbn = "買";
					// The closing-date check runs with "買" as its kind and with the class's check
					// arguments. A nonzero result keeps the message that FK01_CheckSimeYmd wrote
					// into PO_ErrMsg.
					nRet = FK01.FK01_CheckSimeYmd(txtSimeYmd.Text, m_SimeYmdChkArgs, ref m_sKaisyuCd, ref sSimeKbn, ref PO_ErrMsg);
					if (nRet != 0) {
						PO_FocusCtl = txtSimeYmd;
						return functionReturnValue;
					}
				}

				//仕入伝票NO
				// チェック用データ取得 
				ref CLS_D31_Sir.gtypSearch _with2 = ref m_clsSir.m_Joken;
				_with2.Initialize();
				_with2.DataNo_Fr = m_Target.SIR_DATA_NO;
				_with2.DataNo_To = m_Target.SIR_DATA_NO;
				// Reads the target purchase slip by its data number. 0 means found, 15 means it
				// does not exist, and any other value is a read error whose message has already
				// been set.
				nRet = m_clsSir.GetOneDenpyo(m_Target.SIR_DATA_NO, ref tRec, ref PO_ErrMsg, true);
				switch (nRet) {
					case 0:
						// && stops early, so the dialog appears only when the target slip's date
						// is later than this entry's date.
						if ((string.Compare(Strings.Trim(tRec.DEN_YMD), Strings.Trim(txtDenYmd.Text)) > 0) && (MessageBox.Show("配賦先仕入伝票の仕入日のほうが新しい日付になっています。" + "\r\n" + "このまま続行してもよろしいですか？" + "\r\n" + "配賦先仕入日【" + Com06.Com06_DayFmt(Strings.Trim(tRec.DEN_YMD)) + "】", C_GAMEN_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)) {
							PO_FocusCtl = chkKeijoFl;
							return functionReturnValue;
						}
						break;
					case 15:
						PO_FocusCtl = txtSirDenNo;
						PO_ErrMsg = "指定された仕入伝票Noは存在していません。";
						return functionReturnValue;
					//取得エラー
					default:
						return functionReturnValue;
				}

				//担当者
				if (Strings.Trim(txtTanCd.Text) == "") {
					PO_FocusCtl = txtTanCd;
					PO_ErrMsg = "担当者を入力して下さい。";
					return functionReturnValue;
				}

				//仕入伝票NO
				if (m_Target.SIR_DATA_NO == 0) {
					PO_FocusCtl = txtSirDenNo;
					PO_ErrMsg = "仕入伝票Noを入力して下さい。";
					return functionReturnValue;
				}

				//配賦金額の差額
				if ((lblHaifuGap_Keihi.Text != "0") | (lblHaifuGap_Kanzei.Text != "0")) {
					PO_FocusCtl = txtSirDenNo;
					PO_ErrMsg = "配賦金額に差額が生じています。差額を0になるよう調整して下さい。";
					return functionReturnValue;
				}

				//配賦対象明細
				if (spd1_Main.RowCount == 0) {
					//    配賦対象明細なし
					PO_FocusCtl = txtSirDenNo;
					PO_ErrMsg = "指定された仕入伝票Noは配賦対象の明細がないか、もしくは伝票削除されています。";
					return functionReturnValue;
				}

				//関税
				if ((txtKanzei.Value.Value == 0)) {
					if ((txtKeihi.Value.Value == 0)) {
						PO_FocusCtl = txtKanzei;
						PO_ErrMsg = "関税、諸経費を入力して下さい。";
						return functionReturnValue;
					}

				}

				//税区分
				if (txtZei.Value.Value != 0) {
					// Each nonzero tax amount needs a tax class whose rate is not zero as of the
					// purchase date. A tax amount of zero skips the check for its combo box.
					if (MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, Conversions.ToString(cboKazei.SelectedItem.Tag), txtDenYmd.Text) == 0) {
						PO_FocusCtl = cboKazei;
						PO_ErrMsg = "税率が0になる税区分は選択できません。";
						return functionReturnValue;
					}
				}
				if (txtZei2.Value.Value != 0) {
					if (MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, Conversions.ToString(cboKazei2.SelectedItem.Tag), txtDenYmd.Text) == 0) {
						PO_FocusCtl = cboKazei2;
						PO_ErrMsg = "税率が0になる税区分は選択できません。";
						return functionReturnValue;
					}
				}
				if (txtZei3.Value.Value != 0) {
					if (MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, Conversions.ToString(cboKazei3.SelectedItem.Tag), txtDenYmd.Text) == 0) {
						PO_FocusCtl = cboKazei3;
						PO_ErrMsg = "税率が0になる税区分は選択できません。";
						return functionReturnValue;
					}
				}
				//消費税
				if (txtZei.Value.Value == 0) {
					if (txtZei2.Value.Value == 0) {
						if (txtZei3.Value.Value == 0) {
							// All three tax amounts being zero is allowed after a confirmation;
							// any one nonzero amount skips the question.
							if ((MessageBox.Show("消費税額が入力されていませんが、" + "\r\n" + "このまま続行してもよろしいですか？", C_GAMEN_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)) {
								PO_FocusCtl = txtZei;
								return functionReturnValue;
							}
						}
					}
				}

				//配賦金額
				var _with3 = m_SpdInfo;
				FarPoint.Win.Spread.SheetView sheet;
				bool bContinue;
				// The spreadsheet holds one detail per block of DanSuu rows, and Fld[6] and Fld[7]
				// give the row offset and column of the tariff and expense allocation cells inside
				// a block. With 6 rows and DanSuu 2, intDan takes 0, 2 and 4; a last block with
				// fewer than DanSuu rows is not visited.
				for (intDan = 0; intDan <= (spd1_Main.RowCount - 1) - _with3.DanSuu + 1; intDan += _with3.DanSuu) {
					// GetCellValue_Decimal takes the sheet by ref, so it is copied into a local
					// and written back after the call.
					sheet = spd1_Main;
					decimal decHaifuKanzei = SpdComm.GetCellValue_Decimal(ref sheet, intDan + _with3.Fld[6].Dan, _with3.Fld[6].Retu);
					spd1_Main = sheet;
					if (decHaifuKanzei == 0) {
						PO_ErrRow = intDan + _with3.Fld[6].Dan;
						PO_ErrCol = _with3.Fld[6].Retu;

						// The form is enabled only while the dialog is up, so the spreadsheet can
						// take focus and open an editor on the empty cell; it is disabled again
						// afterwards.
						this.Enabled = true;
						HideEditor(false);
						spd1.Focus();
						ShowEditor(PO_ErrRow, PO_ErrCol, true, false);

						bContinue = (MessageBox.Show("配賦(関税)が入力されていない行がありますが、" 
								+ "\r\n" 
								+ "このまま続行してもよろしいですか？", C_GAMEN_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.Yes);

						this.Enabled = false;
						// The message is cleared because the dialog already told the user. On No,
						// the -255 return keeps the row and column pointing at the cell.
						PO_ErrMsg = "";

						if (!bContinue) {
							return functionReturnValue;
						}
						// On Yes the cell outputs go back to -1 and the loop continues, so every
						// empty cell asks its own question.
						PO_ErrRow = -1;
						PO_ErrCol = -1;
					}

					//配賦金額
					sheet = spd1_Main;
					// Same flow as the tariff cell above, for the expense allocation column
					// Fld[7].
					decimal decHaifuKeihi = SpdComm.GetCellValue_Decimal(ref sheet, intDan + _with3.Fld[7].Dan, _with3.Fld[7].Retu);
					spd1_Main = sheet;
					if (decHaifuKeihi == 0) {
						PO_ErrRow = intDan + _with3.Fld[7].Dan;
						PO_ErrCol = _with3.Fld[7].Retu;

						this.Enabled = true;

						HideEditor(false);
						spd1.Focus();

						ShowEditor(PO_ErrRow, PO_ErrCol, true, false);

						bContinue = (MessageBox.Show("配賦(諸経費)が入力されていない行がありますが、" 
								+ "\r\n" 
								+ "このまま続行してもよろしいですか？", C_GAMEN_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.Yes);

						this.Enabled = false;
						PO_ErrMsg = "";

						if (!bContinue) {
							return functionReturnValue;
						}
						PO_ErrRow = -1;
						PO_ErrCol = -1;
					}
				}

				//エラーチェック正常
				functionReturnValue = 0;

			} catch (Exception ex) {
				// Frame 0 of a new StackTrace is this method, so the message ends with the class
				// name and the method name.
				StackFrame sf = new StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
			}

			return functionReturnValue;

		}

		/// <summary>
		/// 明細情報の設定（消費税の明細を更新する）
		/// </summary>
		/// <param name="PO_ErrMsg">        (OUT)エラー時のエラーメッセージ</param>
		private int UpdateBdList(ref string PO_ErrMsg)
		{

			// Stays -255 unless every row has been built and put into m_SirNew.Bd.
			int functionReturnValue = -255;
			int ii = 0;
			//---- 編集前情報 
			CLS_D31_Sir.gtypSirBd tBdHaifu = default(CLS_D31_Sir.gtypSirBd);
			// 配賦明細データ 
			CLS_D31_Sir.gtypSirBd tBdSyokei = default(CLS_D31_Sir.gtypSirBd);
			// 諸経費明細データ 
			CLS_D31_Sir.gtypSirBd tBdZei = default(CLS_D31_Sir.gtypSirBd);
			// 消費税明細データ 
			CLS_D31_Sir.gtypSirBd tBdZei2 = default(CLS_D31_Sir.gtypSirBd);
			// 消費税明細データ 
			CLS_D31_Sir.gtypSirBd tBdZei3 = default(CLS_D31_Sir.gtypSirBd);
			// 消費税明細データ 
			//---- 編集後情報 
			decimal dec1 = default(decimal);
			// 消費税額1 
			decimal dec2 = default(decimal);
			// 消費税額2
			decimal dec3 = default(decimal);
			// 消費税額3
			string str1 = "";
			// 消費税区分1 
			string str2 = "";
			// 消費税区分２ 
			string str3 = "";
			// 消費税区分3

			try {
				PO_ErrMsg = "";

				//---- 編集前情報初期化 
				tBdHaifu.Initialize();
				tBdSyokei.Initialize();
				tBdZei.Initialize();
				tBdZei2.Initialize();
				tBdZei3.Initialize();

				//---- 編集後情報格納用領域初期化 
				dec1 = 0;
				dec2 = 0;
				dec3 = 0;
				str1 = "";
				str2 = "";
				str3 = "";

				//---- 編集後情報退避 
				//消費税①、②、③取得
				if (txtZei.Value.Value != 0) {
					if (txtZei2.Value.Value != 0) {
						if (txtZei3.Value.Value != 0) {
							dec1 = Convert.ToDecimal(txtZei.Value);
							dec2 = Convert.ToDecimal(txtZei2.Value);
							dec3 = Convert.ToDecimal(txtZei3.Value);
							str1 = Conversions.ToString(cboKazei.SelectedItem.Tag);
							str2 = Conversions.ToString(cboKazei2.SelectedItem.Tag);
							str3 = Conversions.ToString(cboKazei3.SelectedItem.Tag);
						} else {
							dec1 = Convert.ToDecimal(txtZei.Value);
							dec2 = Convert.ToDecimal(txtZei2.Value);
							dec3 = 0;
							str1 = Conversions.ToString(cboKazei.SelectedItem.Tag);
							str2 = Conversions.ToString(cboKazei2.SelectedItem.Tag);
							str3 = "";
						}
					} else {
						if (txtZei3.Value.Value != 0) {
							dec1 = Convert.ToDecimal(txtZei.Value);
							dec2 = 0;
							dec3 = Convert.ToDecimal(txtZei3.Value);
							str1 = Conversions.ToString(cboKazei.SelectedItem.Tag);
							str2 = "";
							str3 = Conversions.ToString(cboKazei3.SelectedItem.Tag);
						} else {
							dec1 = Convert.ToDecimal(txtZei.Value);
							dec2 = 0;
							dec3 = 0;
							str1 = Conversions.ToString(cboKazei.SelectedItem.Tag);
							str2 = "";
							str3 = "";
						}
					}
				} else {
					if (txtZei2.Value.Value != 0) {
						if (txtZei3.Value.Value != 0) {
							dec1 = Convert.ToDecimal(txtZei2.Value);
							dec2 = Convert.ToDecimal(txtZei3.Value);
							dec3 = 0;
							str1 = Conversions.ToString(cboKazei2.SelectedItem.Tag);
							str2 = Conversions.ToString(cboKazei3.SelectedItem.Tag);
							str3 = "";
						} else {
							dec1 = Convert.ToDecimal(txtZei2.Value);
							dec2 = 0;
							dec3 = 0;
							str1 = Conversions.ToString(cboKazei2.SelectedItem.Tag);
							str2 = "";
							str3 = "";
						}
					} else {
						if (txtZei3.Value.Value != 0) {
							dec1 = Convert.ToDecimal(txtZei3.Value);
							dec2 = 0;
							dec3 = 0;
							str1 = Conversions.ToString(cboKazei3.SelectedItem.Tag);
							str2 = "";
							str3 = "";
						} else {
							dec1 = 0;
							dec2 = 0;
							dec3 = 0;
							str1 = "";
							str2 = "";
							str3 = "";
						}
					}
				}

				//---- 編集前情報退避 
				ii = 0;
				while (ii <= (m_SirOld.Bd.Count - 1)) {
					int lineNo = m_SirOld.Bd[ii].LINE_NO;
					if (lineNo == FK01.gunyTAX_LAST_LINE_NO) {
						//消費税①
						tBdZei = m_SirOld.Bd[ii];
					} else if (lineNo == FK01.gunyTAX_LAST_LINE_NO + 1) {
						//消費税②
						tBdZei2 = m_SirOld.Bd[ii];
					} else if (lineNo == FK01.gunyTAX_LAST_LINE_NO + 2) {
						//消費税③
						tBdZei3 = m_SirOld.Bd[ii];
					} else if (lineNo == 1) {
						//明細１が関税
						tBdHaifu = m_SirOld.Bd[ii];
					} else if (lineNo == 2) {
						//明細２が諸経費
						tBdSyokei = m_SirOld.Bd[ii];
					}
					ii = ii + 1;
				}

				//---- 編集後情報設定 
				//消費税
				if (tBdZei.MEI_SEQ == 0) {
					//更新指示なしかスキップの場合
					if (dec1 == 0) {
						tBdZei.KousinSiji = CLS_D31_Sir.enmKouSiji.Skip;
					} else {
						tBdZei.KousinSiji = CLS_D31_Sir.enmKouSiji.Add;
					}
				} else {
					if (dec1 == 0) {
						tBdZei.KousinSiji = CLS_D31_Sir.enmKouSiji.Del;
					} else {
						tBdZei.KousinSiji = CLS_D31_Sir.enmKouSiji.Upd;
					}
				}
				// The sequence numbers are fixed: 1 tariff, 2 expenses, and 3 to 5 for the tax
				// rows. Any old value is overwritten.
				tBdZei.MEI_SEQ = 3;
				tBdZei.LINE_NO = FK01.gunyTAX_LAST_LINE_NO;
				switch (m_Target.GENKAKE_FL) {
					case FKDef.genmGenKakeFl.Cash:
						tBdZei.DENKU_CD = "975";
						//消費税（仮払）
						break;
					case FKDef.genmGenKakeFl.Mae:
						tBdZei.DENKU_CD = "985";
						//消費税（前払い）
						break;
					default:
						tBdZei.DENKU_CD = "965";
						//消費税（立替）
						break;
				}
				tBdZei.HIN_CD = FK01.gunyZEI_CD;
				tBdZei.HIN_NM1 = C_SIR_DENPYOUZEI_HINMEI;
				//消費税
				tBdZei.HIN_SYU_CD = m_sHinSyuCd_Zei;
				tBdZei.KAZEI_CD = str1;
				// The rate is looked up by tax class as of the purchase date, the same date
				// ErrCheck_2 used for its zero-rate check.
				tBdZei.ZEIRIT = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, tBdZei.KAZEI_CD, txtDenYmd.Text);
				tBdZei.ZEI = dec1;
				// The whole amount is recorded as lump-sum tax and copied to KAIK_IKKATUZEI, while
				// MIHA_IKKATUZEI is set to 0.
				tBdZei.IKKATUZEI = dec1;
				tBdZei.KAIK_IKKATUZEI = tBdZei.IKKATUZEI;
				tBdZei.MIHA_IKKATUZEI = 0;
				tBdZei.INPMAN = FK01.gstrInpMan;

				//消費税２
				if (tBdZei2.MEI_SEQ == 0) {
					//更新指示なしかスキップの場合
					if (dec2 == 0) {
						tBdZei2.KousinSiji = CLS_D31_Sir.enmKouSiji.Skip;
					} else {
						tBdZei2.KousinSiji = CLS_D31_Sir.enmKouSiji.Add;
					}
				} else {
					if (dec2 == 0) {
						tBdZei2.KousinSiji = CLS_D31_Sir.enmKouSiji.Del;
					} else {
						tBdZei2.KousinSiji = CLS_D31_Sir.enmKouSiji.Upd;
					}
				}
				tBdZei2.MEI_SEQ = 4;
				tBdZei2.LINE_NO = FK01.gunyTAX_LAST_LINE_NO + 1;
				switch (m_Target.GENKAKE_FL) {
					case FKDef.genmGenKakeFl.Cash:
						tBdZei2.DENKU_CD = "975";
						//消費税（仮払）
						break;
					case FKDef.genmGenKakeFl.Mae:
						tBdZei2.DENKU_CD = "985";
						//消費税（前払い）
						break;
					default:
						tBdZei2.DENKU_CD = "965";
						//消費税（立替）
						break;
				}
				tBdZei2.HIN_CD = FK01.gunyZEI_CD;
				tBdZei2.HIN_NM1 = C_SIR_DENPYOUZEI_HINMEI;
				//消費税２
				tBdZei2.HIN_SYU_CD = m_sHinSyuCd_Zei;
				tBdZei2.KAZEI_CD = str2;
				// Built the same way as the first tax row, with slot 2's amount and class,
				// sequence 4 and the next line number.
				tBdZei2.ZEIRIT = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, tBdZei2.KAZEI_CD, txtDenYmd.Text);
				tBdZei2.ZEI = dec2;
				tBdZei2.IKKATUZEI = dec2;
				tBdZei2.KAIK_IKKATUZEI = tBdZei2.IKKATUZEI;
				tBdZei2.MIHA_IKKATUZEI = 0;
				tBdZei2.INPMAN = FK01.gstrInpMan;

				//消費税３
				if (tBdZei3.MEI_SEQ == 0) {
					//更新指示なしかスキップの場合
					if (dec3 == 0) {
						tBdZei3.KousinSiji = CLS_D31_Sir.enmKouSiji.Skip;
					} else {
						tBdZei3.KousinSiji = CLS_D31_Sir.enmKouSiji.Add;
					}
				} else {
					if (dec3 == 0) {
						tBdZei3.KousinSiji = CLS_D31_Sir.enmKouSiji.Del;
					} else {
						tBdZei3.KousinSiji = CLS_D31_Sir.enmKouSiji.Upd;
					}
				}
				tBdZei3.MEI_SEQ = 5;
				tBdZei3.LINE_NO = FK01.gunyTAX_LAST_LINE_NO + 2;
				switch (m_Target.GENKAKE_FL) {
					case FKDef.genmGenKakeFl.Cash:
						tBdZei3.DENKU_CD = "975";
						//消費税（仮払）
						break;
					case FKDef.genmGenKakeFl.Mae:
						tBdZei3.DENKU_CD = "985";
						//消費税（前払い）
						break;
					default:
						tBdZei3.DENKU_CD = "965";
						//消費税（立替）
						break;
				}
				tBdZei3.HIN_CD = FK01.gunyZEI_CD;
				tBdZei3.HIN_NM1 = C_SIR_DENPYOUZEI_HINMEI;
				//消費税３
				tBdZei3.HIN_SYU_CD = m_sHinSyuCd_Zei;
				tBdZei3.KAZEI_CD = str3;
				// Built the same way, with slot 3's amount and class, sequence 5 and the line
				// number two past the first tax line.
				tBdZei3.ZEIRIT = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, tBdZei3.KAZEI_CD, txtDenYmd.Text);
				tBdZei3.ZEI = dec3;
				tBdZei3.IKKATUZEI = dec3;
				tBdZei3.KAIK_IKKATUZEI = tBdZei3.IKKATUZEI;
				tBdZei3.MIHA_IKKATUZEI = 0;
				tBdZei3.INPMAN = FK01.gstrInpMan;

				//諸経費
				if (tBdSyokei.MEI_SEQ == 0) {
					// Unlike the tax rows, the expense row is never skipped or deleted. It is
					// added or updated even when its amount is zero.
					tBdSyokei.KousinSiji = CLS_D31_Sir.enmKouSiji.Add;
				} else {
					tBdSyokei.KousinSiji = CLS_D31_Sir.enmKouSiji.Upd;
				}
				tBdSyokei.MEI_SEQ = 2;
				tBdSyokei.LINE_NO = 2;
				switch (m_Target.GENKAKE_FL) {
					case FKDef.genmGenKakeFl.Cash:
						tBdSyokei.DENKU_CD = "120";
						//経費（現金）
						break;
					case FKDef.genmGenKakeFl.Mae:
						tBdSyokei.DENKU_CD = "130";
						//経費（前払い）
						break;
					default:
						tBdSyokei.DENKU_CD = "110";
						//経費（未払い）
						break;
				}
				tBdSyokei.HIN_CD = FK01.gunyHIN_CD_SYOKEIHI;
				//諸経費くくり品
				tBdSyokei.HIN_NM1 = "諸経費";
				tBdSyokei.KIKAKU = "";
				tBdSyokei.HIN_SYU_CD = "";
				tBdSyokei.KAZEI_CD = "Q2";
				//不課税
				tBdSyokei.ZEIRIT = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, tBdSyokei.KAZEI_CD, txtDenYmd.Text);
				tBdSyokei.KIN = txtKeihi.Value.Value;
				// ZEIOFF equals the amount and ZEI is 0, so this row carries no tax of its own;
				// tax is held only in the tax rows.
				tBdSyokei.ZEIOFF = tBdSyokei.KIN;
				tBdSyokei.ZEI = 0;
				tBdSyokei.IKKATUZEI = 0;
				tBdSyokei.INPMAN = FK01.gstrInpMan;

				//関税
				if (tBdHaifu.MEI_SEQ == 0) {
					// The tariff row follows the same rule as the expense row: always Add or Upd,
					// never Skip or Del.
					tBdHaifu.KousinSiji = CLS_D31_Sir.enmKouSiji.Add;
				} else {
					tBdHaifu.KousinSiji = CLS_D31_Sir.enmKouSiji.Upd;
				}
				tBdHaifu.MEI_SEQ = 1;
				tBdHaifu.LINE_NO = 1;
				switch (m_Target.GENKAKE_FL) {
					case FKDef.genmGenKakeFl.Cash:
						tBdHaifu.DENKU_CD = "120";
						//経費（現金）
						break;
					case FKDef.genmGenKakeFl.Mae:
						tBdHaifu.DENKU_CD = "130";
						//経費（前払い）
						break;
					default:
						tBdHaifu.DENKU_CD = "110";
						//経費（未払い）
						break;
				}
				tBdHaifu.HIN_CD = FK01.gunyHIN_CD_KANZEI;
				//関税くくり品
				tBdHaifu.HIN_NM1 = "関税";
				tBdHaifu.KIKAKU = "";
				tBdHaifu.HIN_SYU_CD = "";
				tBdHaifu.KAZEI_CD = "Q9";
				//課税
				tBdHaifu.ZEIRIT = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, tBdHaifu.KAZEI_CD, txtDenYmd.Text);
				tBdHaifu.KIN = txtKanzei.Value.Value;
				tBdHaifu.ZEIOFF = tBdHaifu.KIN;
				tBdHaifu.ZEI = 0;
				tBdHaifu.IKKATUZEI = 0;
				tBdHaifu.INPMAN = FK01.gstrInpMan;

				//---- 明細情報にセット 
				m_SirNew.Bd.Clear();
				m_SirNew.Bd.Add(tBdHaifu);
				//配賦
				m_SirNew.Bd.Add(tBdSyokei);
				//諸経費
				if (tBdZei.KousinSiji != CLS_D31_Sir.enmKouSiji.Skip) {
					m_SirNew.Bd.Add(tBdZei);
				}
				//消費税
				if (tBdZei2.KousinSiji != CLS_D31_Sir.enmKouSiji.Skip) {
					m_SirNew.Bd.Add(tBdZei2);
				}
				//消費税
				if (tBdZei3.KousinSiji != CLS_D31_Sir.enmKouSiji.Skip) {
					m_SirNew.Bd.Add(tBdZei3);
				}

				// Reached only after every row has been placed in m_SirNew.Bd.
				functionReturnValue = 0;

			} catch (Exception ex) {
				// Same error wrapping as in ErrCheck_2: the exception message followed by this
				// class and method name.
				StackFrame sf = new StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
			}

			return functionReturnValue;


		}

	}

}

/*
 * Sets up one input form: its screen-mode and spread-field enums, the F11 header toggle,
 * input-control limits, named cell styles, the spread field table, shortcuts and the display
 * changes that depend on global settings. The int-returning setup methods each start from -255 and
 * return 0 only after every step succeeds, passing error text back through PO_ErrMsg instead of
 * throwing. SetSpdInfo fills m_SpdInfo.Fld and the column counts. DispSetting_By_DenpyoKinou then
 * reads and changes entries of that array, so it needs SetSpdInfo to have run first. The spread
 * style names stored in the field table are the ones SpdMakeNamedStyle registers on spd1.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Collections.Generic;
using static MiteRio.FK01;

namespace MiteRio
{
	public partial class FRM_D61_001 : FRM_COM01_001
	{
		//****************************
		//**      private変数       **
		//****************************
		//**** Form用 ****
		#region "private変数(Form)"

		private enum MyMode
		{
			/// <summary>
			/// SubF11Syori treats Init, Add_1, Edit_1 and Delete_1 as the modes in which the header
			/// panel is not shrunk when it is shown.
			/// </summary>
			Init,

			Search,

			Edit,


			// （新規）
			Add,

			// （新規追加）
			Add_1,

			// （新規）編集
			Edit_1,

			// （編集）
			UPDATE,


			// （削除）
			Delete,

			// （削除）編集
			Delete_1,

			// 入力（新規・修正・削除の伝票）
			Add_2,
			/// <summary>
			/// Together with Add_2 above, these two form the slip input group of modes.
			/// </summary>
			Edit_2,
			Delete_2,


			//商品選択
			Choice,

			// マスタ表示
			MST_HYOJI,

			// 閲覧専用
			KENSAKU,
		}

		#endregion

		//**** ユーザー処理用ＩＤの定義 ****
		#region "ユーザー処理用ＩＤ"

		/// <summary>
		/// スプレッドの項目名
		/// </summary>
		private enum fldId
		{
			// 行選択チェック
			clmChk,

			// 得意先コード
			tokCd,

			// 得意先名
			tokNm,


			// 商品コード
			sinSyoCd,

			// 規格ＭＳＧ
			sinSyoKikaku,

			// 倉庫コード
			sinSokoCd,

			// 倉庫名
			sinSokoNm,

			// 商品名
			sinSyoNm,


			// 数量（入数）
			sinSur,

			// 伝票日付
			sinDenYmd,

			// 数量（数量）
			sinSur_Suryo,

			/// <summary>
			/// Shown under sinSur_Suryo in the same column, with the same quantity style and a
			/// decimal zero for new rows.
			/// </summary>
			sinZaikoSur,

			// ロットＮＯ
			sinLotNo,


			// 時価（重量）
			sinJur_Jyuryo,

			// 時価（数量）
			sinJur_Suryo,

			// 単価
			sinTanka,

			// 金額
			sinKin_Uki,


			// 製品番号
			sinJyuNo,

			// 備考
			sinBikou,

			/// <summary>
			/// Last displayed field: SetSpdInfo's first loop runs from clmChk to here, and every
			/// value after this is laid out as hidden. A new visible field must be added before
			/// hdnRow and given a case in the first switch, or SetSpdInfo stops with its mismatch
			/// message.
			/// </summary>
			sinChkFlg,


			// （表示なし）登録行番号
			hdnRow,


			// 商品区分
			sinSyoKbn,

			/// <summary>
			/// Hidden field, stored as text with an empty default.
			/// </summary>
			sinSokoRm,

			/// <summary>
			/// Hidden field, stored as text with an empty default.
			/// </summary>
			sinMemo,

			// ロット要否区分
			sinLotFlg,

			// 時価
			sinJur_Data,

			// 数量
			sinSur_Data,

			// 在庫要否区分
			sinZaikoYouhi,

			// 現単価要否区分
			sinGenTanYouhi,

			// 金額端数区分
			sinUkiRou_Kbn,

			// 変更前在庫Ｆ品数
			sinZaikoFSur_Old,

			// 変更前在庫Ｆ時価数量
			sinZaikoFJur_Old,

			// 変更前在庫Ｆ重量
			sinZaikoFJyu_Old,

			// 在庫備考
			sinZaikoBikou
		}

		#endregion

		//****************************
		//**         Events         **
		//****************************
		// 各ボタン Events
		#region "各ボタン Events"

		/// <summary>
		/// 検索エリア表示ボタン
		/// </summary>
		/// <remarks>ヘッド部入力欄の表示／非表示</remarks>
		protected override void SubF11Syori()
		{
			// An empty string means no error; the finally block shows a message only when this has
			// been filled.
			string ErrMsg = "";

			try
			{
				// ヘッド部入力欄の表示切替
				grpHd.Visible = !grpHd.Visible;
				// Only the switch to visible does more work; hiding the panel needs no follow-up.
				if (grpHd.Visible == true)
				{
					// マスタ系画面以外の場合
					if (m_Mode != MyMode.Init && m_Mode != MyMode.Add_1 && m_Mode != MyMode.Edit_1 && m_Mode != MyMode.Delete_1)
					{
						// ヘッド部入力欄を縮小表示
						ShrinkHeaderPanel(ref ErrMsg);
					}

					//spd1アクティブ
					spd1_Enter(null, null);
				}

			}
			catch (Exception ex)
			{
				// Frame 0 is this method, so the message names this form's type and SubF11Syori.
				System.Diagnostics.StackFrame objStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				ErrMsg = ex.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
			}
			finally
			{
				// Runs after both success and failure, so an error caught above is always reported
				// to the user here.
				if (ErrMsg != "")
				{
					// The form's screen name is the caption, and OK is the only choice.
					System.Windows.Forms.MessageBox.Show(ErrMsg, C_GAMEN_NAME, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				}
			}
		}

		#endregion

		//****************************
		//**       Functions        **
		//****************************
		// 画面表示設定等
		#region "画面表示設定等"

		/// <summary>
		/// 通常項目の画面表示項目の設定処理
		/// </summary>
		private void SetNrmCtlProperty()
		{
			// FormatingEnabled：コンボボックス既定値False、テキストボックス既定値True
			// AutoSelect、AutoFill：コンボボックス既定値True、テキストボックス既定値False

			//製品番号
			{
				// The product number box uses the slip-number character set and is limited to 9
				// characters. withBlock and txtJyuNo are the same control.
				var withBlock = this.txtJyuNo;
				withBlock.Format = gusrEditerCharSet_DenNo.Format;
				withBlock.ImeMode = gusrEditerCharSet_DenNo.ImeMode;
				txtJyuNo.MaxLength = 9;


			}


			//完成品コード
			{
				// The finished-product code uses the master-code character set, limited to 14
				// characters.
				var withBlock = this.txtKanseihinCd;
				withBlock.Format = gusrEditerCharSet_MstCd.Format;
				withBlock.ImeMode = gusrEditerCharSet_MstCd.ImeMode;
				txtKanseihinCd.MaxLength = 14;

			}

			//伝票日付
			{
				var withBlock = this.txtDenYmd;
				// Date limits are given as strings, one range shared by every date box on this
				// form.
				withBlock.orgMinValue = "1901/01/01";
				withBlock.orgMaxValue = "2999/12/31";
			}

			{
				// Staff code is only length-limited, with no character-set change.
				txtTanCd.MaxLength = 4;

			}

			//振開始日
			{
				var withBlock = this.txtStartYmd;
				withBlock.orgMinValue = "1901/01/01";
				withBlock.orgMaxValue = "2999/12/31";
			}

			//振終了日
			{
				var withBlock = this.txtEndYmd;
				withBlock.orgMinValue = "1901/01/01";
				withBlock.orgMaxValue = "2999/12/31";
			}

			{
				// The lot number shares the master-code character set, limited to 12 characters.
				var withBlock = this.txtLotNo;
				withBlock.Format = gusrEditerCharSet_MstCd.Format;
				withBlock.ImeMode = gusrEditerCharSet_MstCd.ImeMode;
				txtLotNo.MaxLength = 12;


			}

			//消費期限
			{
				var withBlock = this.txtSellByYmd;
				withBlock.orgMinValue = "1901/01/01";
				withBlock.orgMaxValue = "2999/12/31";
			}

			//数量
			{
				// Quantity allows 0 to 9999999. The 7 integer input digits match the seven digits
				// of that maximum, and the decimals come from the global display setting.
				var withBlock = this.txtSur;
				withBlock.orgMinValue = 0;
				withBlock.orgMaxValue = 9999999;
				// Input and display use the same decimal count, and the display adds thousands
				// separators.
				withBlock.SetInputFields(7, gKetaSUR_SYOSU_DISP);
				withBlock.SetDisplayFields(gKetaSUR_SYOSU_DISP, ",");

			}

			//時価
			{
				// Market value uses the same 0 to 9999999 range and 7 integer digits as quantity,
				// but takes its decimals from its own global setting.
				var withBlock = this.txtJur;
				withBlock.orgMinValue = 0;
				withBlock.orgMaxValue = 9999999;
				withBlock.SetInputFields(7, gKetaJUR_SYOSU_DISP);
				withBlock.SetDisplayFields(gKetaJUR_SYOSU_DISP, ",");

			}

			//単価
			{
				// Unit price keeps the same 0 to 9999999 range with 9 input digits and the price
				// decimal setting.
				var withBlock = this.txtTanka;
				withBlock.orgMinValue = 0;
				withBlock.orgMaxValue = 9999999;
				withBlock.SetInputFields(9, gKetaTANKA_SYOSU_DISP);
				withBlock.SetDisplayFields(gKetaTANKA_SYOSU_DISP, ",");

			}

			{
				txtBikou.MaxLength = 20;
			}

			{
				// The spec label text comes from a global title, the same value
				// DispSetting_By_DenpyoKinou writes into the spread header.
				lblKikaku_Title.Text = gstrKIKAKU_TITLE;
				txtKikaku.MaxLength = 20;
			}

			{
				// The memo box holds up to 500 characters, with text aligned to the top left.
				var withBlock = this.txtMemo;
				withBlock.MaxLength = 500;
				withBlock.ContentAlignment = System.Drawing.ContentAlignment.TopLeft;

			}

			{
				var withBlock = this.txtEditorYmd;
				withBlock.orgMinValue = "1901/01/01";
				withBlock.orgMaxValue = "2999/12/31";
			}

			// グループボックス（Grp_Headerｺﾝﾄﾛｰﾙ）の子ｺﾝﾄﾛｰﾙも、"AllowDrop"プロパティを同じ値にしたい場合
			// コンボボックス以外、プロシージャ引数の子ｺﾝﾄﾛｰﾙには、"AllowDrop"プロパティの設定不可につき
			InitChildCtrlAllowDrop(new System.Windows.Forms.Control[] { grpKey });
			// Each group is passed in a call of its own, so the children of grpKey and grpHd are
			// both set.
			InitChildCtrlAllowDrop(new System.Windows.Forms.Control[] { grpHd });
		}

		#endregion

		#region "スプレッド関係"

		/// <summary>
		/// スプレッドのスタイル定義処理
		/// </summary>
		/// <returns>0:正常, 0以外:エラー</returns>
		/// <remarks></remarks>
		private int SpdMakeNamedStyle(ref string PO_ErrMsg)
		{
			// Stays -255 unless the method reaches the end of the try block, so every early return
			// and caught exception reports failure.
			int functionReturnValue = -255;
			FarPoint.Win.Spread.FpSpread spdRef;
			// Holds each helper's return code; any non-zero value ends the method at once.
			int result;
			try
			{

				PO_ErrMsg = "";

				// ●チェックボックス
				spdRef = spd1;
				// The spread goes through the local spdRef and is written back after each call, so
				// anything the helper assigns to it reaches spd1.
				result = SpdComm.AddNamedStyle_CheckBox(ref spdRef, C_STYLENAME_CHK, ref PO_ErrMsg, false, FarPoint.Win.Spread.CellHorizontalAlignment.Center, FarPoint.Win.Spread.CellVerticalAlignment.Center);
				spd1 = spdRef;
				// On the first failed style, later styles are not registered and PO_ErrMsg keeps
				// the text the helper set.
				if (result != 0)
				{
					return functionReturnValue;
				}


				// ●テキストボックス
				spdRef = spd1;
				result = SpdComm.AddNamedStyle_Text(ref spdRef, C_STYLENAME_TEXT, ref PO_ErrMsg, 255, true, FarPoint.Win.Spread.CellHorizontalAlignment.Left, FarPoint.Win.Spread.CellVerticalAlignment.Center);
				spd1 = spdRef;
				if (result != 0)
				{
					return functionReturnValue;
				}

				// ●テキストボックス（中央寄せ）
				spdRef = spd1;
				result = SpdComm.AddNamedStyle_Text(ref spdRef, C_STYLENAME_TEXT_MID, ref PO_ErrMsg, 255, true, FarPoint.Win.Spread.CellHorizontalAlignment.Center, FarPoint.Win.Spread.CellVerticalAlignment.Center);
				spd1 = spdRef;
				if (result != 0)
				{
					return functionReturnValue;
				}
				// ●テキストボックス（右寄せ）
				spdRef = spd1;
				result = SpdComm.AddNamedStyle_Text(ref spdRef, C_STYLENAME_TEXT_RIGHT, ref PO_ErrMsg, 255, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center);
				spd1 = spdRef;
				if (result != 0)
				{
					return functionReturnValue;
				}


				// ●年月日
				spdRef = spd1;
				result = SpdComm.AddNamedStyle_DateTime(ref spdRef, C_STYLENAME_YMD, ref PO_ErrMsg, FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate, true, FarPoint.Win.Spread.CellHorizontalAlignment.Center, FarPoint.Win.Spread.CellVerticalAlignment.Center);
				spd1 = spdRef;
				if (result != 0)
				{
					return functionReturnValue;
				}


				// ●金額
				spdRef = spd1;
				// Amounts use 0 decimals within plus or minus 99999999999.
				result = SpdComm.AddNamedStyle_Currency(ref spdRef, C_STYLENAME_KIN, 0, -99999999999.0, 99999999999.0, true, ref PO_ErrMsg, true, true, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.Yes);
				spd1 = spdRef;
				if (result != 0)
				{
					return functionReturnValue;
				}


				// ●数量（小数点以下なし欄）
				spdRef = spd1;
				// Whole-number style with 0 decimals within plus or minus 999999999. It is used
				// for hdnRow and the hidden code fields.
				result = SpdComm.AddNamedStyle_Currency(ref spdRef, C_STYLENAME_INTEGER, 0, -999999999.0, 999999999.0, false, ref PO_ErrMsg, true, true, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.Yes);
				spd1 = spdRef;
				if (result != 0)
				{
					return functionReturnValue;
				}
				// ●数量（小数点以下なし欄：０の場合はブランク表示）
				spdRef = spd1;
				// Same range as C_STYLENAME_INTEGER, but with a different first flag and
				// LeadingZero.No; this is the style for zero shown as blank, given to the visible
				// sinSur column.
				result = SpdComm.AddNamedStyle_Currency(ref spdRef, C_STYLENAME_INTEGER_HIDE_ZERO, 0, -999999999.0, 999999999.0, false, ref PO_ErrMsg, false, true, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.No);
				spd1 = spdRef;
				if (result != 0)
				{
					return functionReturnValue;
				}


				// ●数量（小数点以下あり）
				spdRef = spd1;
				// Quantity style with the global quantity decimals and plus or minus 9999999,
				// matching the txtSur range above.
				result = SpdComm.AddNamedStyle_Currency(ref spdRef, C_STYLENAME_SUR, gKetaSUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref PO_ErrMsg, true, true, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.Yes);
				spd1 = spdRef;
				if (result != 0)
				{
					return functionReturnValue;
				}
				// ●時価（小数点以下あり）
				spdRef = spd1;
				result = SpdComm.AddNamedStyle_Currency(ref spdRef, C_STYLENAME_JUR, gKetaJUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref PO_ErrMsg, true, true, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.Yes);
				spd1 = spdRef;
				if (result != 0)
				{
					return functionReturnValue;
				}
				// ●単価（小数点以下あり）
				spdRef = spd1;
				// Price style with the price decimals. The hidden old-stock fields in SetSpdInfo
				// also use this style.
				result = SpdComm.AddNamedStyle_Currency(ref spdRef, C_STYLENAME_TANKA, gKetaTANKA_SYOSU_DISP, -999999999.0, 999999999.0, true, ref PO_ErrMsg, true, true, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.Yes);
				spd1 = spdRef;
				if (result != 0)
				{
					return functionReturnValue;
				}

				// Reached only when all ten styles have registered.
				functionReturnValue = 0;


			}
			catch (Exception ex)
			{
				System.Diagnostics.StackFrame objStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
			}

			return functionReturnValue;
		}

		/// <summary>
		/// スプレッドのスプレッド項目定義体の作成
		/// </summary>
		/// <returns>0:正常, 0以外:エラー</returns>
		private int SetSpdInfo(ref string PO_ErrMsg)
		{
			// -255 means failure; 0 is set only after both loops finish.
			int functionReturnValue = -255;

			try
			{

				PO_ErrMsg = "";


				//･･･････････････････････････････････････
				//･ 有効表示項目の項目定義
				//･･･････････････････････････････････････
				//

				m_SpdInfo.DanSuu = 2;
				// Both column counters start at zero and grow in the loops to the largest column
				// end seen.
				m_SpdInfo.ColCnt_Dsp = 0;
				m_SpdInfo.ColCnt_All = 0;

				// The value of hdnRow equals the number of fields before it, so 20 fields are
				// displayed. sinZaikoBikou + 1 gives 34 fields in all.
				m_SpdInfo.FldCnt_Dsp = (int)fldId.hdnRow;
				m_SpdInfo.FldCnt_All = (int)fldId.sinZaikoBikou + 1;

				// A new array on each call, so any earlier field table is replaced and not merged.
				m_SpdInfo.Fld = new SpdComm2.gtypSpdFldInfo[m_SpdInfo.FldCnt_All];
				m_SpdInfo.BlankCellStyleNm = C_STYLENAME_TEXT;
				m_SpdInfo.BlankCellValue = "";

				// ●スプレッド項目定義体の設定
				for (int idx = (int)fldId.clmChk; idx <= (int)fldId.sinChkFlg; idx++)
				{

					//定義体初期化
					ref var withBlock = ref m_SpdInfo.Fld[idx];

					// Each entry is reset before it is filled, so values not set below come from
					// Initialize.
					withBlock.Initialize();

					// ルール＝"fldId"の列挙体に定義した項目名を定義体に挿入
					withBlock.Nm = ((fldId)idx).ToString();

					// 表示・非表示項目共通のパラメータ
					withBlock.IsDisp = true;
					// Defaults for displayed fields. Individual cases below change IsSkip, for the
					// check column, and CanEditAsNewRow.
					withBlock.IsSkip = false;
					withBlock.CanEditAsNewRow = false;

					// ユーザ処理用ＩＤごとの独自設定
					switch ((fldId)idx)
					{
						// Retu is the column and Dan is the row within the two-row record, so each
						// record takes two sheet rows.
						case fldId.clmChk:
							withBlock.Retu = 0;
							withBlock.Dan = 0;

							// The check box spans both rows of the record and is skipped by cursor
							// movement.
							withBlock.RowSpan = 2;
							withBlock.IsSkip = true;
							withBlock.CellStyleNm = C_STYLENAME_CHK;
							withBlock.ValueAsNewRow = false;
							break;

						case fldId.tokCd:
							withBlock.Retu = 1;
							withBlock.Dan = 0;

							withBlock.CellStyleNm = C_STYLENAME_TEXT;
							withBlock.ValueAsNewRow = "";
							// Only tokCd, tokNm, sinJyuNo, sinBikou and sinChkFlg are editable on
							// a new row.
							withBlock.CanEditAsNewRow = true;
							break;

						case fldId.tokNm:
							withBlock.Retu = 2;
							withBlock.Dan = 0;

							withBlock.CellStyleNm = C_STYLENAME_TEXT;
							withBlock.ValueAsNewRow = "";
							withBlock.CanEditAsNewRow = true;
							break;

						case fldId.sinSyoCd:
							// Sits in row 1 under tokNm and spans columns 2 and 3, so its column
							// end is 2 + 2 = 4.
							withBlock.Retu = 2;
							withBlock.Dan = 1;
							withBlock.ColSpan = 2;

							withBlock.CellStyleNm = C_STYLENAME_TEXT;
							withBlock.ValueAsNewRow = "";
							break;

						case fldId.sinSyoKikaku:
							withBlock.Retu = 3;
							withBlock.Dan = 0;

							withBlock.CellStyleNm = C_STYLENAME_TEXT;
							withBlock.ValueAsNewRow = "";
							break;

						case fldId.sinSokoCd:
							withBlock.Retu = 4;
							withBlock.Dan = 0;

							withBlock.CellStyleNm = C_STYLENAME_TEXT;
							withBlock.ValueAsNewRow = "";
							break;

						case fldId.sinSokoNm:
							withBlock.Retu = 4;
							withBlock.Dan = 1;

							withBlock.CellStyleNm = C_STYLENAME_TEXT;
							withBlock.ValueAsNewRow = "";
							break;

						case fldId.sinSyoNm:
							withBlock.Retu = 5;
							withBlock.Dan = 0;

							withBlock.CellStyleNm = C_STYLENAME_TEXT;
							withBlock.ValueAsNewRow = "";
							break;

						case fldId.sinSur:
							withBlock.Retu = 5;
							withBlock.Dan = 1;

							withBlock.CellStyleNm = C_STYLENAME_INTEGER_HIDE_ZERO;
							// The default for a new row is the int 0, while the decimal-styled
							// fields below use 0M.
							withBlock.ValueAsNewRow = 0;
							break;

						case fldId.sinDenYmd:
							withBlock.Retu = 6;
							withBlock.Dan = 1;

							withBlock.CellStyleNm = C_STYLENAME_YMD;
							withBlock.ValueAsNewRow = "";
							break;

						case fldId.sinSur_Suryo:
							withBlock.Retu = 7;
							withBlock.Dan = 0;

							withBlock.CellStyleNm = C_STYLENAME_SUR;
							withBlock.ValueAsNewRow = 0M;
							break;

						case fldId.sinZaikoSur:
							withBlock.Retu = 7;
							withBlock.Dan = 1;

							withBlock.CellStyleNm = C_STYLENAME_SUR;
							withBlock.ValueAsNewRow = 0M;
							break;

						case fldId.sinLotNo:
							withBlock.Retu = 8;
							withBlock.Dan = 1;

							withBlock.CellStyleNm = C_STYLENAME_TEXT;
							withBlock.ValueAsNewRow = "";
							break;

						case fldId.sinJur_Jyuryo:
							withBlock.Retu = 9;
							withBlock.Dan = 0;

							withBlock.CellStyleNm = C_STYLENAME_JUR;
							withBlock.ValueAsNewRow = 0M;
							break;

						case fldId.sinJur_Suryo:
							withBlock.Retu = 9;
							withBlock.Dan = 1;

							withBlock.CellStyleNm = C_STYLENAME_JUR;
							withBlock.ValueAsNewRow = 0M;
							break;

						case fldId.sinTanka:
							withBlock.Retu = 10;
							withBlock.Dan = 1;

							withBlock.CellStyleNm = C_STYLENAME_TANKA;
							withBlock.ValueAsNewRow = 0M;
							break;

						case fldId.sinKin_Uki:
							withBlock.Retu = 11;
							withBlock.Dan = 1;

							withBlock.CellStyleNm = C_STYLENAME_KIN;
							withBlock.ValueAsNewRow = 0M;
							break;

						case fldId.sinJyuNo:
							withBlock.Retu = 12;
							withBlock.Dan = 0;

							withBlock.CellStyleNm = C_STYLENAME_TEXT;
							withBlock.ValueAsNewRow = "";
							withBlock.CanEditAsNewRow = true;
							break;

						case fldId.sinBikou:
							withBlock.Retu = 12;
							withBlock.Dan = 1;

							withBlock.CellStyleNm = C_STYLENAME_TEXT;
							withBlock.ValueAsNewRow = "";
							withBlock.CanEditAsNewRow = true;
							break;

						case fldId.sinChkFlg:
							withBlock.Retu = 13;
							withBlock.Dan = 0;

							withBlock.CellStyleNm = C_STYLENAME_CHK;
							withBlock.ValueAsNewRow = false;
							withBlock.CanEditAsNewRow = true;
							break;

						// Reached only when a displayed fldId value has no case. The method then
						// returns -255, leaving Fld partly filled.
						default:
							PO_ErrMsg = "スプレッド項目情報の設定ロジックに不具合がありました。（→ SetSpdFldInfo）" + "\r\nfldId列挙体の定義内容とSetSpdFldInfo関数の内部ロジックとの間で不整合が生じています。";
							return functionReturnValue;
					}



					// 列数カウンタ
					if (withBlock.Retu + withBlock.ColSpan > m_SpdInfo.ColCnt_Dsp)
					{
						// Keeps the highest Retu + ColSpan. If Initialize leaves ColSpan at 1,
						// sinChkFlg at column 13 makes this 14.
						m_SpdInfo.ColCnt_Dsp = withBlock.Retu + withBlock.ColSpan;
						// Only displayed fields exist so far, so the total column count tracks the
						// displayed count.
						m_SpdInfo.ColCnt_All = withBlock.Retu + withBlock.ColSpan;
					}
				}


				//･･･････････････････････････････････････
				//･ 非表示項目の項目定義
				//･･･････････････････････････････････････

				int ColCnt_Base = m_SpdInfo.ColCnt_Dsp;
				// Starts at -1 so the first increment places hdnRow in row 0 of the first column
				// after the displayed ones.
				int RowCnt_Base = -1;
				// 複数段にまたがる場合を想定し、列数カウンタと段数カウンタは別に設定しておく
				for (int idx = (int)fldId.hdnRow; idx <= (int)fldId.sinZaikoBikou; idx++)
				{

					// Fills row 0 and then row 1 of a column before moving right, because DanSuu
					// is 2. The 14 hidden fields take 7 columns, so ColCnt_All ends at ColCnt_Dsp
					// + 7.
					RowCnt_Base += 1;
					if (RowCnt_Base > (m_SpdInfo.DanSuu - 1))
					{
						RowCnt_Base = 0;
						ColCnt_Base += 1;
					}

					//定義体初期化
					ref var withBlock1 = ref m_SpdInfo.Fld[idx];
					withBlock1.Initialize();

					// ルール＝"fldId"の列挙体に定義した項目名を定義体に挿入
					withBlock1.Nm = ((fldId)idx).ToString();
					// 表示位置
					withBlock1.Retu = ColCnt_Base;
					withBlock1.Dan = RowCnt_Base;

					// 表示・非表示項目共通のパラメータ
					withBlock1.IsDisp = false;
					// Hidden fields are never displayed, are always skipped and are not editable
					// on new rows.
					withBlock1.IsSkip = true;
					withBlock1.CanEditAsNewRow = false;


					// ユーザ処理用ＩＤごとの独自設定
					switch ((fldId)idx)
					{
						//非表示項目のスタイル指定

						case fldId.hdnRow:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = 0;
							break;

						case fldId.sinSyoKbn:
							withBlock1.CellStyleNm = C_STYLENAME_TEXT;
							withBlock1.ValueAsNewRow = "";
							break;

						case fldId.sinSokoRm:
							withBlock1.CellStyleNm = C_STYLENAME_TEXT;
							withBlock1.ValueAsNewRow = "";
							break;

						case fldId.sinMemo:
							withBlock1.CellStyleNm = C_STYLENAME_TEXT;
							withBlock1.ValueAsNewRow = "";
							break;

						case fldId.sinLotFlg:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							// Default ready-made values for new rows come from the FKDef enums.
							withBlock1.ValueAsNewRow = FKDef.genmLotFl.Normal;
							break;
						//ロット要否区分

						case fldId.sinJur_Data:
							withBlock1.CellStyleNm = C_STYLENAME_JUR;
							withBlock1.ValueAsNewRow = 0M;
							break;

						case fldId.sinSur_Data:
							withBlock1.CellStyleNm = C_STYLENAME_SUR;
							withBlock1.ValueAsNewRow = 0M;
							break;
						//数量

						case fldId.sinZaikoYouhi:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = FKDef.genmZaikoYouhi.NotNeed;
							break;
						//在庫要否区分

						case fldId.sinGenTanYouhi:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = FKDef.genmGenkaHou.StandardCost;
							break;
						//現単価要否区分

						case fldId.sinUkiRou_Kbn:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = FKDef.genmKngHsuFl.Down;
							break;
						//金額端数区分

						case fldId.sinZaikoFSur_Old:
							// The three old-stock fields use the price style, so they share its
							// decimals and range.
							withBlock1.CellStyleNm = C_STYLENAME_TANKA;
							withBlock1.ValueAsNewRow = 0M;
							break;

						case fldId.sinZaikoFJur_Old:
							withBlock1.CellStyleNm = C_STYLENAME_TANKA;
							withBlock1.ValueAsNewRow = 0M;
							break;

						case fldId.sinZaikoFJyu_Old:
							withBlock1.CellStyleNm = C_STYLENAME_TANKA;
							withBlock1.ValueAsNewRow = 0M;
							break;

						case fldId.sinZaikoBikou:
							withBlock1.CellStyleNm = C_STYLENAME_TEXT;
							withBlock1.ValueAsNewRow = "";
							break;

						// Same guard as the first loop, for hidden values without a case.
						default:
							PO_ErrMsg = "スプレッド項目情報の設定ロジックに不具合がありました。（→ SetSpdFldInfo）" + "\r\nfldId列挙体の定義内容とSetSpdFldInfo関数の内部ロジックとの間で不整合が生じています。";
							return functionReturnValue;
					}


					// Counts a hidden field's column as Retu + 1.
					if (withBlock1.Retu + 1 > m_SpdInfo.ColCnt_All)
					{
						m_SpdInfo.ColCnt_All = withBlock1.Retu + 1;
					}
				}

				functionReturnValue = 0;


			}
			catch (Exception ex)
			{
				System.Diagnostics.StackFrame objStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
			}

			return functionReturnValue;

		}

		#endregion

		#region "ショートカット設定"

		// ショートカット関連のみ個別に対応しています
		private int SetShortcutsAll(ref string PO_ErrMsg)
		{
			// -255 unless SetShortcuts returns without throwing.
			int functionReturnValue = -255;
			var ITNayoseArray = new List<string>();
			try
			{
				PO_ErrMsg = "";

				ITNayoseArray.Clear();

				// The only control name given to SetShortcuts.
				ITNayoseArray.Add("cboEditor_Bikou");


				// The form and shortcut component go through locals for the ref parameters, and
				// the component is written back afterwards.
				System.Windows.Forms.Form frm = this;
				var withBlock = this.GcShortcut1;
				CtlDef.SetShortcuts(ref frm, ref withBlock, ITNayoseArray.ToArray(), false);
				this.GcShortcut1 = withBlock;

				functionReturnValue = 0;

			}
			catch (Exception ex)
			{

				System.Diagnostics.StackFrame objStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;

			}
			return functionReturnValue;
		}
		#endregion

		#region "伝票機能設定等"
		//伝票機能のＯＮ・ＯＦＦによる項目の表示設定

		/// <summary>
		/// 伝票機能設定共通項目の表示設定処理
		/// </summary>
		/// <returns>0:正常, 0以外:エラー</returns>
		/// <remarks></remarks>
		private int DispSetting_By_DenpyoKinou(ref string PO_ErrMsg)
		{

			// Reads m_SpdInfo.Fld, so SetSpdInfo must have built the array and set Dan and Retu
			// before this runs.
			int functionReturnValue = -255;
			try
			{

				PO_ErrMsg = "";

				// 規格タイトルの項目名
				{
					//項目番号
					ref var withBlock = ref m_SpdInfo.Fld[(int)fldId.sinSyoKikaku];

					//ヘッダ名設定
					spd1_Main.ColumnHeader.Cells[withBlock.Dan, withBlock.Retu].Value = gstrKIKAKU_TITLE;

				}


				// 倉庫を使用しない場合
				if (gunyUSE_SOUKO != FKDef.genmKyokaKbn.Ari)
				{
					//倉庫棚ランクは表示そのものを消す
					lblSouko_Title.Visible = false;
					// When the warehouse setting is anything but Ari, the rank box is disabled and
					// hidden along with its title.
					txtSoukoRm.Enabled = false;
					txtSoukoRm.Visible = false;

					//倉庫名項目は非表示に
					{
						// The warehouse name field is switched off in the table and its header
						// cell is blanked at the Dan and Retu set in SetSpdInfo.
						ref var withBlock1 = ref m_SpdInfo.Fld[(int)fldId.sinSokoNm];
						// Only IsYuko is cleared for the code field below; its IsDisp and IsSkip
						// stay as SetSpdInfo set them.
						withBlock1.IsYuko = false;
						withBlock1.IsDisp = false;
						withBlock1.IsSkip = true;

						// スプレッドヘッダ表示を空にする
						spd1_Main.ColumnHeader.Cells[withBlock1.Dan, withBlock1.Retu].Value = "";

						//倉庫コードも無効にする
						m_SpdInfo.Fld[(int)fldId.sinSokoCd].IsYuko = false;
					}

				}

				// 在庫数量ブロック荷姿明示書式
				switch (gunyTANA_SUR_KBN)
				{
					// The stock quantity format follows the shelf quantity setting: Jur and Nagasa
					// have their own formats, and any other value uses the quantity format.
					case FKDef.genmTanaSurKbn.Jur:
						m_sZaikoSurFormat = gstrFmtJurSyosuDisp;
						break;
					case FKDef.genmTanaSurKbn.Nagasa:
						m_sZaikoSurFormat = gstrFmtNagasaSyosuDisp;
						break;
					default:
						m_sZaikoSurFormat = gstrFmtSurSyosuDisp;
						break;
				}

				// Returns 0 even when the warehouse branch was skipped; no setting value counts as
				// a failure.
				functionReturnValue = 0;

			}
			catch (Exception ex)
			{
				// Frame 0 names this method in the error text given back to the caller.
				System.Diagnostics.StackFrame objStackFrame = new System.Diagnostics.StackTrace().GetFrame(0);
				PO_ErrMsg = ex.Message + "\r\n\r\n" + objStackFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objStackFrame.GetMethod().Name;
			}
			return functionReturnValue;
		}

		#endregion

	}

}

/*
 * Builds the two-tier column layout table m_SpdInfo for the main spread, registers the form's
 * extra shortcut keys, and then adjusts that layout and the header captions from system-wide
 * settings. SetSpdInfo fills m_SpdInfo.Fld with one entry per fldId value. Displayed fields get
 * explicit positions, and hidden fields are packed two per column after the last displayed column.
 * DispSetting_By_DenpyoKinou reads each entry's Dan and Retu to address header cells, so it needs
 * SetSpdInfo to have run first and spd1_Main to exist already. Each method reports through
 * PO_ErrMsg and returns either 0 or -255.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GrapeCity.Win.Editors;
using FarPoint.Win.Spread;

namespace MiteRio
{

	/// <summary>
	/// 棚卸入力画面
	/// </summary>
	public partial class FRM_D01_001 : FRM_COM01_001
	{

		#region "スプレッド周りのロジック"

		/// <summary>
		/// スプレッド項目情報をセットする（コントロールとエクセルファイルを読み込んだ後に呼ばれる。）
		/// </summary>
		/// <param name="PO_ErrMsg">メッセージ返送用　（エラー原因を返す）</param>
		/// <returns>0=正常　／　1=ワーニングあり　／　-1=エラーあり　／　-255=致命的なエラーあり</returns>
		private int SetSpdInfo(ref string PO_ErrMsg)
		{
			// Starts at the fatal code, so both the early returns from the switch defaults and a
			// caught exception leave -255; only reaching the end of the try block sets 0.
			int ret = -255;

			try
			{
				// Cleared first so that a successful run never hands back text left from an
				// earlier call.
				PO_ErrMsg = "";
				// スプレッド情報構造体の初期化
				m_SpdInfo.DanSuu = 2;
				// Both column counts start at zero and only grow below. They end as the right edge
				// of the displayed part (ColCnt_Dsp) and of all columns including hidden ones
				// (ColCnt_All).
				m_SpdInfo.ColCnt_Dsp = 0;
				m_SpdInfo.ColCnt_All = 0;
				// Each count is one more than the last enum index of its range, so FldCnt_Dsp
				// covers indices 0 to index_max_t_1 and FldCnt_All covers 0 to index_max_all.
				m_SpdInfo.FldCnt_Dsp = (int)FRM_D01_001.fldId.index_max_t_1 + 1;
				m_SpdInfo.FldCnt_All = (int)FRM_D01_001.fldId.index_max_all + 1;
				// FldCnt_All - 1 + 1 equals FldCnt_All, so each fldId value from 0 to
				// index_max_all gets its own slot; the array is rebuilt on every call.
				m_SpdInfo.Fld = new SpdComm2.gtypSpdFldInfo[(m_SpdInfo.FldCnt_All - 1 + 1)];
				m_SpdInfo.BlankCellStyleNm = C_STYLENAME_TEXT;
				m_SpdInfo.BlankCellValue = "";
				//表示項目
				int colNum;
				int danNum;
				{
					colNum = 0;
					// Displayed fields are the fldId values 0 through index_max_t_1. Each one gets
					// an explicit column (Retu) and tier (Dan, 0 upper, 1 lower) from the switch.
					while (colNum <= (int)FRM_D01_001.fldId.index_max_t_1)
					{
						// The ref local writes straight into the array element, so the settings
						// below land in m_SpdInfo.Fld itself.
						ref SpdComm2.gtypSpdFldInfo withBlock = ref m_SpdInfo.Fld[colNum];
						withBlock.Initialize();
						withBlock.Nm = ((fldId)colNum).ToString();
						withBlock.IsDisp = true;
						withBlock.IsSkip = false;
						withBlock.CanEditAsNewRow = false;
						// Positions pair up; for example, idx_Genka (column 8, tier 0) sits above
						// idx_Tanka (column 8, tier 1). ValueAsNewRow gets a value of the kind its
						// cell style holds: bool for check cells, "" for text, 0 or decimal.Zero
						// for numbers.
						switch (colNum)
						{
							case (int)FRM_D01_001.fldId.idx_ChkGroup:
								withBlock.Retu = 0;
								withBlock.Dan = 0;
								// RowSpan 2 makes these check cells cover both tiers of columns 0
								// and 1, which is why no tier-1 field is placed in those columns.
								withBlock.RowSpan = 2;
								withBlock.IsSkip = true;
								withBlock.CellStyleNm = C_STYLENAME_CHK;
								withBlock.ValueAsNewRow = false;
								break;
							case (int)FRM_D01_001.fldId.idx_ChkRearrange:
								withBlock.Retu = 1;
								withBlock.Dan = 0;
								withBlock.RowSpan = 2;
								withBlock.IsSkip = true;
								withBlock.CellStyleNm = C_STYLENAME_CHK;
								withBlock.ValueAsNewRow = false;
								withBlock.CanEditAsNewRow = true;
								break;
							case (int)FRM_D01_001.fldId.idx_TekiyouSeigo:
								withBlock.Retu = 2;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								withBlock.CanEditAsNewRow = true;
								break;
							case (int)FRM_D01_001.fldId.idx_Def01:
								withBlock.Retu = 2;
								withBlock.Dan = 1;
								withBlock.IsSkip = true;
								withBlock.CellStyleNm = C_STYLENAME_CHK;
								withBlock.ValueAsNewRow = false;
								withBlock.CanEditAsNewRow = true;
								break;
							case (int)FRM_D01_001.fldId.idx_HinmeiCodeName:
								withBlock.Retu = 3;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								withBlock.CanEditAsNewRow = true;
								break;
							case (int)FRM_D01_001.fldId.idx_Def02:
								withBlock.Retu = 3;
								withBlock.Dan = 1;
								// ColSpan 2 stretches this tier-1 cell over columns 3 and 4, under
								// idx_HinmeiCodeName and idx_HoryuID. It also makes Retu + ColSpan
								// reach 5 in the maximum check below.
								withBlock.ColSpan = 2;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							case (int)FRM_D01_001.fldId.idx_HoryuID:
								withBlock.Retu = 4;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							case (int)FRM_D01_001.fldId.idx_Def03:
								withBlock.Retu = 5;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_INTEGER;
								withBlock.ValueAsNewRow = 0;
								break;
							case (int)FRM_D01_001.fldId.idx_Siji:
								withBlock.Retu = 5;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							case (int)FRM_D01_001.fldId.idx_SujiSmpl:
								withBlock.Retu = 6;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_KIN;
								withBlock.ValueAsNewRow = decimal.Zero;
								break;
							case (int)FRM_D01_001.fldId.idx_Suji:
								withBlock.Retu = 6;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_KIN;
								withBlock.ValueAsNewRow = decimal.Zero;
								break;
							case (int)FRM_D01_001.fldId.idx_SmplTnk:
								withBlock.Retu = 7;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							case (int)FRM_D01_001.fldId.idx_Genka:
								withBlock.Retu = 8;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_JUR;
								withBlock.ValueAsNewRow = decimal.Zero;
								break;
							case (int)FRM_D01_001.fldId.idx_JurSmplName:
								withBlock.Retu = 9;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							// Case order has no effect; position comes only from Retu and Dan, so
							// idx_Tanka at column 8 can be listed after a column-9 field.
							case (int)FRM_D01_001.fldId.idx_Tanka:
								withBlock.Retu = 8;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_SUR;
								withBlock.ValueAsNewRow = decimal.Zero;
								break;
							case (int)FRM_D01_001.fldId.idx_Tekiyo:
								withBlock.Retu = 9;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							case (int)FRM_D01_001.fldId.idx_GenTnk:
								withBlock.Retu = 10;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_GEN_TANKA;
								withBlock.ValueAsNewRow = decimal.Zero;
								break;
							case (int)FRM_D01_001.fldId.idx_GenKin:
								withBlock.Retu = 11;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_GENKA;
								withBlock.ValueAsNewRow = decimal.Zero;
								break;
							case (int)FRM_D01_001.fldId.idx_TnkZssi:
								withBlock.Retu = 10;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_TANKA;
								withBlock.ValueAsNewRow = decimal.Zero;
								break;
							case (int)FRM_D01_001.fldId.idx_KinZssi:
								withBlock.Retu = 11;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_KIN;
								withBlock.ValueAsNewRow = decimal.Zero;
								break;
							case (int)FRM_D01_001.fldId.idx_TankaRnk:
								withBlock.Retu = 12;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								withBlock.CanEditAsNewRow = true;
								break;
							case (int)FRM_D01_001.fldId.idx_RnkNm:
								withBlock.Retu = 12;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								withBlock.CanEditAsNewRow = true;
								break;
							case (int)FRM_D01_001.fldId.idx_ChgFlg:
								withBlock.Retu = 13;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_CHK;
								withBlock.ValueAsNewRow = false;
								withBlock.CanEditAsNewRow = true;
								break;
							case (int)FRM_D01_001.fldId.idx_Def04:
								withBlock.Retu = 13;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							case (int)FRM_D01_001.fldId.idx_TnkKind:
								withBlock.Retu = 14;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							case (int)FRM_D01_001.fldId.idx_TnkKindName:
								withBlock.Retu = 14;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							case (int)FRM_D01_001.fldId.idx_tanchu_SoukoMei:
								withBlock.Retu = 15;
								withBlock.Dan = 0;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							case (int)FRM_D01_001.fldId.idx_HotaiMaxSousa:
								withBlock.Retu = 15;
								withBlock.Dan = 1;
								withBlock.CellStyleNm = C_STYLENAME_TEXT;
								withBlock.ValueAsNewRow = "";
								break;
							// Reached when an fldId value in the displayed range has no case here.
							// Adding a displayed field to the enum therefore needs a matching
							// case, or SetSpdInfo returns -255 with this message.
							default:
                                PO_ErrMsg = "スプレッド項目情報の設定ロジックに不具合がありました。（→ SetSpdFldInfo）" + "\r\n" + "fldId列挙体の定義内容とSetSpdFldInfo関数の内部ロジックとの間で不整合が生じています。";
								return ret;
						}

						//スプレッド項目情報の最大値を記憶（添え字を0始まりに取っているので、＋１すること）
						if ((withBlock.Retu + withBlock.ColSpan) > m_SpdInfo.ColCnt_Dsp)
						{
							// Tracks the right edge Retu + ColSpan; for example, idx_Def02 at
							// column 3 with span 2 gives 5. ColCnt_All is raised as well, so the
							// hidden part starts counting from the same edge.
							m_SpdInfo.ColCnt_Dsp = (withBlock.Retu + withBlock.ColSpan);
							m_SpdInfo.ColCnt_All = (withBlock.Retu + withBlock.ColSpan);
						}
						// Adds one through a double and rounds back; for these small indices the
						// result is colNum + 1.
						colNum = (int)Math.Round((colNum + 1d));
					}
				}
				//非表示項目
				int dispColNum = m_SpdInfo.ColCnt_Dsp;
				// Hidden fields are stacked two per column, starting at the first column after the
				// displayed ones. danNum starts at -1 so that the first increment gives tier 0.
				danNum = -1;
				//最初だけ -1のスタートで加算する
				colNum = (int)FRM_D01_001.fldId.index_max_t_1 + 1;
				//表示項目の最大インデックスからの開始
				while (colNum <= (int)FRM_D01_001.fldId.index_max_all)
				{
					//上下段用のインデックスを進める
					danNum = (int)Math.Round((danNum + 1d));
					// Trace with ColCnt_Dsp = N: the first hidden field gets (N, 0) and the second
					// (N, 1). The third wraps danNum 2 back to 0 and moves to (N + 1, 0), and so
					// on.
					if (danNum > 1)
					{
						danNum = 0;
						dispColNum = (int)Math.Round((dispColNum + 1d));
					}

					// Every hidden entry gets its position from the running counters and is marked
					// IsDisp false and IsSkip true. Its switch case only picks the cell style and
					// the new-row value; the FKDef enum defaults are stored as they are.
					ref SpdComm2.gtypSpdFldInfo withBlock1 = ref m_SpdInfo.Fld[colNum];
					withBlock1.Initialize();
					withBlock1.Nm = ((fldId)colNum).ToString();
					withBlock1.Retu = dispColNum;
					withBlock1.Dan = danNum;
					withBlock1.IsDisp = false;
					withBlock1.IsSkip = true;
					withBlock1.CanEditAsNewRow = false;
					switch (colNum)
					{
						case (int)FRM_D01_001.fldId.idx_ChkHenkan:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = 0;
							break;
						case (int)FRM_D01_001.fldId.idx_tanchu_SoukoCd:
							withBlock1.CellStyleNm = C_STYLENAME_TEXT;
							withBlock1.ValueAsNewRow = "";
							break;
						case (int)FRM_D01_001.fldId.idx_HinmokuCd:
							withBlock1.CellStyleNm = C_STYLENAME_TEXT;
							withBlock1.ValueAsNewRow = "";
							break;
						case (int)FRM_D01_001.fldId.idx_HinmokuNm:
							withBlock1.CellStyleNm = C_STYLENAME_TEXT;
							withBlock1.ValueAsNewRow = "";
							break;
						case (int)FRM_D01_001.fldId.idx_KishuCd:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = 0;
							break;
						case (int)FRM_D01_001.fldId.idx_ZeiRitKbn:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = FKDef.genmZeiRitKbn.Common;
							break;
						case (int)FRM_D01_001.fldId.idx_HtnJouhou1:
							withBlock1.CellStyleNm = C_STYLENAME_KIN;
							withBlock1.ValueAsNewRow = decimal.Zero;
							break;
						case (int)FRM_D01_001.fldId.idx_HtnJouhou2:
							withBlock1.CellStyleNm = C_STYLENAME_KIN;
							withBlock1.ValueAsNewRow = decimal.Zero;
							break;
						case (int)FRM_D01_001.fldId.idx_HtnJouhou3:
							withBlock1.CellStyleNm = C_STYLENAME_KIN;
							withBlock1.ValueAsNewRow = decimal.Zero;
							break;
						case (int)FRM_D01_001.fldId.idx_HtnJouhou4:
							withBlock1.CellStyleNm = C_STYLENAME_KIN;
							withBlock1.ValueAsNewRow = decimal.Zero;
							break;
						case (int)FRM_D01_001.fldId.idx_SyakuziKeisu:
							withBlock1.CellStyleNm = C_STYLENAME_TEXT;
							withBlock1.ValueAsNewRow = "";
							break;
						case (int)FRM_D01_001.fldId.idx_HtnJouhou5:
							withBlock1.CellStyleNm = C_STYLENAME_TEXT;
							withBlock1.ValueAsNewRow = "";
							break;
						case (int)FRM_D01_001.fldId.idx_ChuyakuSoukoMei:
							withBlock1.CellStyleNm = C_STYLENAME_TEXT;
							withBlock1.ValueAsNewRow = "";
							break;
						case (int)FRM_D01_001.fldId.idx_Ire:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = FKDef.genmLotFl.Normal;
							break;
						case (int)FRM_D01_001.fldId.idx_JurHissuFl:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = FKDef.genmJurHissuFl.NotNeed;
							break;
						case (int)FRM_D01_001.fldId.idx_JurIKSmplTnk:
							withBlock1.CellStyleNm = C_STYLENAME_JUR;
							withBlock1.ValueAsNewRow = decimal.Zero;
							break;
						case (int)FRM_D01_001.fldId.idx_IreSmplTnk:
							withBlock1.CellStyleNm = C_STYLENAME_SUR;
							withBlock1.ValueAsNewRow = decimal.Zero;
							break;
						case (int)FRM_D01_001.fldId.idx_ZaikoYouhi:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = FKDef.genmZaikoYouhi.NotNeed;
							break;
						case (int)FRM_D01_001.fldId.idx_GenkaKeisanFuryou:
							withBlock1.CellStyleNm = C_STYLENAME_INTEGER;
							withBlock1.ValueAsNewRow = FKDef.genmGenkaHou.StandardCost;
							break;
						case (int)FRM_D01_001.fldId.idx_GenTanka:
							withBlock1.CellStyleNm = C_STYLENAME_TANKA;
							withBlock1.ValueAsNewRow = decimal.Zero;
							break;
						case (int)FRM_D01_001.fldId.idx_SetuTanka:
							withBlock1.CellStyleNm = C_STYLENAME_TANKA;
							withBlock1.ValueAsNewRow = decimal.Zero;
							break;
						case (int)FRM_D01_001.fldId.idx_JitTanka:
							withBlock1.CellStyleNm = C_STYLENAME_TANKA;
							withBlock1.ValueAsNewRow = decimal.Zero;
							break;
						case (int)FRM_D01_001.fldId.idx_IdoTanka:
							withBlock1.CellStyleNm = C_STYLENAME_TANKA;
							withBlock1.ValueAsNewRow = decimal.Zero;
							break;
						// As in the displayed loop, an fldId value from index_max_t_1 + 1 to
						// index_max_all without a case here ends the method with -255.
						default:
                            PO_ErrMsg = "スプレッド項目情報の設定ロジックに不具合がありました。（→ SetSpdFldInfo）" + "\r\n" + "fldId列挙体の定義内容とSetSpdFldInfo関数の内部ロジックとの間で不整合が生じています。";
							return ret;
					}

					//スプレッド項目情報の最大値を記憶（添え字を0始まりに取っているので、＋１すること）
					if ((withBlock1.Retu + 1) > m_SpdInfo.ColCnt_All)
					{
						// The hidden part uses Retu + 1 as its edge whatever ColSpan holds. With
						// five hidden fields after N displayed columns they occupy N, N, N+1, N+1
						// and N+2, so ColCnt_All ends at N + 3.
						m_SpdInfo.ColCnt_All = (withBlock1.Retu + 1);
					}
					colNum = (int)Math.Round((colNum + 1d));
				}

				//return code
				ret = 0;
			}
			catch (Exception ex)
			{
                // The Visual Basic runtime's error state is set and cleared around building the
                // message; ret keeps -255.
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				Exception exp = ex;
				// A StackTrace taken here has the current method as frame 0, so the message ends
				// with this method's reflected type and its name.
				var stTrace = new System.Diagnostics.StackTrace();
				System.Diagnostics.StackFrame stFrame = stTrace.GetFrame(0);
				PO_ErrMsg = exp.Message + "\r\n\r\n" + stFrame.GetMethod().ReflectedType.ToString() + "\r\n" + stFrame.GetMethod().Name;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			}
			// Returns 0 only when both loops have run through every field.
			return ret;
		}

		/// <summary>
		/// 全てのショートカットキーを設定する
		/// </summary>
		/// <param name="PO_ErrMsg">メッセージ返送用　（エラー原因を返す）</param>
		/// <returns>0=正常　／　1=ワーニングあり　／　-1=エラーあり　／　-255=致命的なエラーあり</returns>
		private int SetShortcutsAll(ref string PO_ErrMsg)
		{

			// Same return convention as SetSpdInfo: -255 unless the try block completes.
			int ret = -255;
			System.Collections.Generic.List<string> lstCtlName = new System.Collections.Generic.List<string>();

			try
			{
				PO_ErrMsg = "";

				//Enabled設定はしない。常時Trueの方針。

				//Disabled設定はしない。常時Trueの方針。

				//ショートカットキー追加データ登録
                lstCtlName.Clear();
				// Only cboEditor_Bikou is passed. The name comes from nameof, so renaming the
				// control keeps this list in step.
				lstCtlName.Add(nameof(cboEditor_Bikou));

				//ショートカットキー追加
				System.Windows.Forms.Form withBlock = this;
				// Both are assigned to locals because CtlDef.SetShortcuts takes them by ref, and
				// this cannot be passed by ref. The shortcut component, possibly replaced by the
				// call, is written back to GcShortcut1 afterwards.
				var withBlock1 = GcShortcut1;
				CtlDef.SetShortcuts(ref withBlock, ref withBlock1, lstCtlName.ToArray(), false);
				GcShortcut1 = withBlock1;

				// Reached only when SetShortcuts returns without throwing.
				ret = 0; //return code
			}
			catch (Exception ex)
			{
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				Exception exp = ex;
				var stTrace = new System.Diagnostics.StackTrace();
				System.Diagnostics.StackFrame stFrame = stTrace.GetFrame(0);
				PO_ErrMsg = exp.Message + "\r\n\r\n" + stFrame.GetMethod().ReflectedType.ToString() + "\r\n" + stFrame.GetMethod().Name;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			}

			return ret;
		}

		/// <summary>
		/// 連携伝票機能デフによる表示項目設定
		/// </summary>
		/// <param name="PO_ErrMsg">メッセージ返送用　（エラー原因を返す）</param>
		/// <returns>0=正常　／　1=ワーニングあり　／　-1=エラーあり　／　-255=致命的なエラーあり</returns>
		private int DispSetting_By_DenpyoKinou(ref string PO_ErrMsg)
		{
			// Reads positions from m_SpdInfo.Fld, so it must run after SetSpdInfo. It writes to
			// spd1_Main's column header, so the spread must already be built.
			int ret = -255;

			try
			{
				PO_ErrMsg = "";

				//規格名
				var withBlock = m_SpdInfo.Fld[(int)FRM_D01_001.fldId.idx_HoryuID];
				// The header row index is the field's tier, so idx_HoryuID's caption goes to
				// header row 0, column 4. withBlock is only read here, so no ref is needed.
				spd1_Main.ColumnHeader.Cells[withBlock.Dan, withBlock.Retu].Value = FK01.gstrKIKAKU_TITLE;

				//倉庫CDと倉庫名：アルファエンジンの連携伝票機能デフにより使用するか決まる
				if (FK01.gunyUSE_SOUKO != FKDef.genmKyokaKbn.Ari)
				{
					// Through the ref, the flags change the stored layout entry: idx_HotaiMaxSousa
					// becomes not in use, hidden and skipped, and its header cell at row 1, column
					// 15 is blanked.
					ref SpdComm2.gtypSpdFldInfo withBlock1 = ref m_SpdInfo.Fld[(int)FRM_D01_001.fldId.idx_HotaiMaxSousa];
					withBlock1.IsYuko = false;
					withBlock1.IsDisp = false;
					withBlock1.IsSkip = true;
					spd1_Main.ColumnHeader.Cells[withBlock1.Dan, withBlock1.Retu].Value = "";
					//ELSの中で処理すると表のコントロールが生成される前に処理してしまい例外発生するため修正
					m_SpdInfo.Fld[(int)FRM_D01_001.fldId.idx_tanchu_SoukoMei].IsYuko = false; //アルファエンジンの連携伝票機能デフにより使用するか決まる
					// The two name fields only get IsYuko false. Their IsDisp and IsSkip stay as
					// SetSpdInfo set them: true and false for idx_tanchu_SoukoMei, false and true
					// for the hidden idx_ChuyakuSoukoMei.
					m_SpdInfo.Fld[(int)FRM_D01_001.fldId.idx_ChuyakuSoukoMei].IsYuko = false; //アルファエンジンの連携伝票機能デフにより使用するか決まる

				}

				//入数ケース名：アルファエンジンの連携伝票機能デフにより使用するか決まる
				if (FK01.gunyUSE_IRISU_CASE != FKDef.genmKyokaKbn.Ari)
				{
					//変更前：入数ケース重量
					ref SpdComm2.gtypSpdFldInfo withBlock2 = ref m_SpdInfo.Fld[(int)FRM_D01_001.fldId.idx_SujiSmpl];
					// When FK01.gunyUSE_IRISU_CASE is anything other than Ari, three displayed
					// fields are switched off the same way: idx_SujiSmpl (column 6, row 0),
					// idx_Suji (column 6, row 1) and idx_SmplTnk (column 7, row 1).
					withBlock2.IsYuko = false;
					withBlock2.IsDisp = false;
					withBlock2.IsSkip = true;
					spd1_Main.ColumnHeader.Cells[withBlock2.Dan, withBlock2.Retu].Value = ""; //削除したデータをスプレッドに残さないように、空白をセットしておく

					//変更前：入数ケース数量
					ref SpdComm2.gtypSpdFldInfo withBlock3 = ref m_SpdInfo.Fld[(int)FRM_D01_001.fldId.idx_Suji];
					// As above, the ref makes these flag changes stick in m_SpdInfo.Fld for every
					// later use of the layout.
					withBlock3.IsYuko = false;
					withBlock3.IsDisp = false;
					withBlock3.IsSkip = true;
					spd1_Main.ColumnHeader.Cells[withBlock3.Dan, withBlock3.Retu].Value = ""; //削除したデータをスプレッドに残さないように、空白をセットしておく

					//変更前：単条区分
					ref SpdComm2.gtypSpdFldInfo withBlock4 = ref m_SpdInfo.Fld[(int)FRM_D01_001.fldId.idx_SmplTnk];
					// The header cell is addressed by this field's own Dan and Retu, that is row
					// 1, column 7.
					withBlock4.IsYuko = false;
					withBlock4.IsDisp = false;
					withBlock4.IsSkip = true;
					spd1_Main.ColumnHeader.Cells[withBlock4.Dan, withBlock4.Retu].Value = ""; //削除したデータをスプレッドに残さないように、空白をセットしておく
				}

				// Reached only if every header write succeeded. If a header cell throws, -255 is
				// returned, and any flags already changed through the refs stay changed.
				ret = 0; //return code
			}
			catch (Exception ex)
			{
                // Same handler as in SetSpdInfo: the message ends with this method's reflected
                // type and name, and ret keeps -255.
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				Exception exp = ex;
				var stTrace = new System.Diagnostics.StackTrace();
				System.Diagnostics.StackFrame stFrame = stTrace.GetFrame(0);
				PO_ErrMsg = exp.Message + "\r\n\r\n" + stFrame.GetMethod().ReflectedType.ToString() + "\r\n" + stFrame.GetMethod().Name;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			}

			// Returns 0 or -255; the caller reads PO_ErrMsg for the reason.
			return ret;

		}

		#endregion
    }


}

/*
 * Two kinds of work are done for this slip-entry form: a help line for the focused field, and the
 * switches between input phases. ShowSetumei writes a description of the focused control, or of a
 * grid cell, into lblSetumei. SubModeAdd_1 and SubModeEdit_1 reset the key fields and enter a
 * phase-one mode. SubModeAdd_2 and SubModeEdit_2 run an error check and fill the header, either
 * with defaults or from m_PrdNew. They then rebuild the slip-category list, load the grid from
 * m_PrdNew.Bd, refresh totals and enter a phase-two mode. All four mode methods catch exceptions
 * into strMsg, then in finally restore focus and show any message.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
	public partial class FRM_D61_001 : FRM_COM01_001
	{
		/// <summary>
		/// Looks up the help text for the control named PI_CtrlName. PI_Row and PI_Col are only
		/// used when that name matches none of the controls below. They are then passed to
		/// SpdComm2.GetSpdFldIdx to find the grid column of the cell.
		/// </summary>
		private void ShowSetumei(string PI_CtrlName, int PI_Row = -1, int PI_Col = -1)
		{
			// The label is cleared first, so any name or grid column with no case below leaves it
			// empty rather than showing the previous text.
			lblSetumei.Text = "";

			// The cases compare against each control's Name at run time, so they are written as
			// when-guards instead of constant labels. The first guard that matches wins. A null
			// name becomes "" and falls through to the grid branch.
			switch (PI_CtrlName ?? "")
			{
				case var @case when @case == txtDenNo.Name:
					{
						lblSetumei.Text = "【伝票No】新規時は自動採番されます。修正・削除時は対象の伝票Noを入力します";
						break;
					}

				case var case1 when case1 == txtJyuNo.Name:
					{
						lblSetumei.Text = "【受注No】新規時のみ入力可能です。F4(space)=受注明細検索画面。伝票登録後の変更はできません";
						break;
					}

				case var case2 when case2 == txtKanseihinCd.Name:
					{
						lblSetumei.Text = "【振替先商品コード】新規時のみ必須項目です。伝票登録後の変更はできません";
						break;
					}

				case var case3 when case3 == txtDenYmd.Name:
					{
						lblSetumei.Text = "【伝票日付】必須項目です";
						break;
					}

				case var case4 when case4 == txtTanCd.Name:
					{
						lblSetumei.Text = "【担当者】新規時はログオン担当者が初期設定されます。必須項目です";
						break;
					}

				case var case5 when case5 == txtStartYmd.Name:
					{
						lblSetumei.Text = "【出庫日】必須項目です";
						break;
					}

				case var case6 when case6 == txtEndYmd.Name:
					{
						lblSetumei.Text = "【入庫日】必須項目です";
						break;
					}

				case var case7 when case7 == txtSoukoRm.Name:
					{
						lblSetumei.Text = "【倉庫】振替先商品の入庫先倉庫を入力します";
						break;
					}

				case var case8 when case8 == txtLotNo.Name:
					{
						lblSetumei.Text = "【LOTNo】ロット管理商品の場合に入力します";
						break;
					}

				case var case9 when case9 == txtSellByYmd.Name:
					{
						lblSetumei.Text = "【賞味期限】ロット管理商品の場合に賞味期限を入力します";
						break;
					}

				case var case10 when case10 == txtSur.Name:
					{
						lblSetumei.Text = "【数量】振替先商品の数量を入力します";
						break;
					}

				case var case11 when case11 == txtJur.Name:
					{
						lblSetumei.Text = "【数量】振替先商品の重量を入力します";
						break;
					}

				case var case12 when case12 == txtTanka.Name:
					{
						lblSetumei.Text = "【受入単価】振替先商品の単価を入力します";
						break;
					}

				case var case13 when case13 == txtKikaku.Name:
					{
						// The spec-field title comes from FK01.gstrKIKAKU_TITLE each time this
						// runs, so the heading and the sentence both follow that setting.
						lblSetumei.Text = "【" + FK01.gstrKIKAKU_TITLE + "】振替先商品の" + FK01.gstrKIKAKU_TITLE + "を入力します";
						break;
					}

				case var case14 when case14 == cboTaniNm.Name:
					{
						lblSetumei.Text = "【単位】振替先商品の単位を入力します。ﾛｯﾄ管理する商品のみ入力できます。";
						break;
					}

				case var case15 when case15 == txtBikou.Name:
					{
						lblSetumei.Text = "【備考】この伝票に関するコメント等を入力します";
						break;
					}

				case var case16 when case16 == txtMemo.Name:
					{
						lblSetumei.Text = "【メモ】任意項目です。Ctrl+Enterで改行できます";
						break;
					}

				case var case17 when case17 == btnF5.Name:
					{
						lblSetumei.Text = "【更新】伝票の新規登録 / 伝票の修正更新 / 伝票の削除 を行います。最終的にこのボタンを押さない限り、システムには反映されません";
						break;
					}

				case var case18 when case18 == btnF6.Name:
					{
						lblSetumei.Text = "【取消】入力/変更内容を破棄して伝票指定に戻ります";
						break;
					}

				case var case19 when case19 == btnF7.Name:
					{
						lblSetumei.Text = "【新規】新たな伝票を入力するためのモードに移行します";
						break;
					}

				case var case20 when case20 == btnF8.Name:
					{
						lblSetumei.Text = "【修正】既存の伝票を修正するためのモードに移行します";
						break;
					}

				case var case21 when case21 == btnF9.Name:
					{
						lblSetumei.Text = "【削除】既存の伝票を削除するためのモードに移行します";
						break;
					}

				case var case22 when case22 == btnF10.Name:
					{
						lblSetumei.Text = "【複写】この伝票をコピーして新規伝票の入力作業を行います";
						break;
					}

				case var case23 when case23 == btnF11.Name:
					{
						lblSetumei.Text = "【明細拡大】基本情報を小さくして明細情報を広げます";
						break;
					}

				case var case24 when case24 == btnF12.Name:
					{
						lblSetumei.Text = "【終了】入力/変更内容を破棄してこの画面を終了します";
						break;
					}

				default:
					{
						int Col_Idx, SubCol_Idx;
						Col_Idx = 0;
						SubCol_Idx = 0;
						// Col_Idx and SubCol_Idx start at 0 and are filled by reference. Only
						// Col_Idx chooses the text; SubCol_Idx is not read here.
						SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref Col_Idx, ref SubCol_Idx);

						switch (Col_Idx)
						{
							case (int)Def.enmSpdKariKnjCol.KESHI:
								{
									lblSetumei.Text = "【行削除】この行を削除する場合はチェックをつけて下さい";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.DEN_KBN:
								{
									lblSetumei.Text = "【伝区】リストから選択して下さい";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.SHOHIN_CD:
								{
									lblSetumei.Text = "【振替元商品コード】摘要以外の伝区で必須入力です。入力することで他の項目を入力できるようになります";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.SHOHIN_RM:
								{
									lblSetumei.Text = "【品名】商品コード入力時にマスタの品名１が自動設定されます";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.SHOHIN_KIKAKU:
								{
									lblSetumei.Text = "【" + FK01.gstrKIKAKU_TITLE + "】商品コード入力時にマスタの" + FK01.gstrKIKAKU_TITLE + "が自動設定されます";
									break;
								}

							// Both warehouse columns share one text. It is set only when
							// FK01.gunyUSE_SOUKO is Ari; otherwise the label stays empty from the
							// clearing at the top.
							case (int)Def.enmSpdKariKnjCol.SOUKO_CD:
							case (int)Def.enmSpdKariKnjCol.SOUKO_RM:
								{
									if (FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
									{
										lblSetumei.Text = "【倉庫】商品コード入力時にマスタの倉庫が自動設定されます";
									}

									break;
								}

							case (int)Def.enmSpdKariKnjCol.LOT_NO:
								{
									lblSetumei.Text = "【LOTNo】ロット管理商品の場合に入力します";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.LOT_RENBAN:
								{
									lblSetumei.Text = "【LOT連番】LOTNo入力時に自動表示されます";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.SELL_BY_YMD:
								{
									lblSetumei.Text = "【賞味期限】LOTNo入力時に自動表示されます";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.HS_SUR:
								{
									lblSetumei.Text = "【構成数量】完成品１つに要する部品の数量を入力します";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.SUR:
								{
									lblSetumei.Text = "【所要数量】自動的に計算されますので基本的には入力不要です";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.SUR_TANI:
								{
									lblSetumei.Text = "【単位】振替元商品コード入力時にマスタの単位が自動設定されます";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.HS_JUR:
								{
									lblSetumei.Text = "【構成重量】完成品１つに要する部品の重量を入力します";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.JUR:
								{
									lblSetumei.Text = "【所要重量】自動的に計算されますので基本的には入力不要です";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.TANKA:
								{
									lblSetumei.Text = "【払出単価】振替元商品コード入力時に商品の売上原価計算法に応じて自動設定されます";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.KIN:
								{
									lblSetumei.Text = "【払出金額】自動的に計算されますので基本的には入力不要です";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.TEKIYOU1:
								{
									lblSetumei.Text = "【備考１】この明細に関するコメント等を入力します";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.TEKIYOU2:
								{
									lblSetumei.Text = "【備考２】この明細に関するコメント等を入力します";
									break;
								}

							case (int)Def.enmSpdKariKnjCol.CHECK_MK:
								{
									lblSetumei.Text = "【チェックマーク】付箋代わりとして利用します";
									break;
								}
						}

						break;
					}
			}
		}

		/// <summary>
		/// Enters add phase one: takes a new slip number, clears the key fields and switches to
		/// MyMode.Add_1.
		/// </summary>
		private void SubModeAdd_1()
		{
			string strMsg = "";
			string strBfDenNo;
			Control objCtl = null;

			try
			{
				// ########### 採番 ###################################################################
				if (FK01.FK01_GetSaiban(false, "A", m_KjnDate.DefaultDenYmd, ref m_Saiban.SAIBANHOU, ref m_Saiban.DATA_NO, ref m_Saiban.DEN_NO, ref strMsg, ref m_Saiban.MIN_NO, ref m_Saiban.MAX_NO) != 0)
				{
					// A nonzero result skips the clearing and the mode change, but finally still
					// runs. Any text FK01_GetSaiban put into strMsg through its ref parameter is
					// therefore shown to the user.
					return;
				}

				// With the Nyuryoku numbering method the user types the slip number, so the field
				// is left blank and gets focus. Otherwise the issued DEN_NO is shown and focus
				// goes on to the order number or the product code.
				if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku)
				{
					strBfDenNo = "";
					objCtl = txtDenNo;
				}
				else
				{
					strBfDenNo = Conversions.ToString(m_Saiban.DEN_NO);

					// ###########「受注No」が入力可能な場合、入力後、商品コードへ ###########
					if (txtJyuNo.TabStop)
					{
						objCtl = txtJyuNo;
					}

					// ###########  商品コードへ  ##########################################
					else
					{
						objCtl = txtKanseihinCd;
					}
				}

				// ###########  初期化設定  ##########################################
				m_Target.Initialize();
				// Each Text assignment is followed by Modified = false, so the values set here are
				// not reported as changes through that flag.
				txtDenNo.Text = strBfDenNo;
				txtDenNo.Modified = false;
				txtJyuNo.Text = "";
				txtJyuNo.Modified = false;
				txtKanseihinCd.Text = "";
				txtKanseihinCd.Modified = false;
				lblKanseihinNm.Text = "";

				// ##############################################
				// 追加入力フェーズ１へ
				// ##############################################
				SubChangeMode(MyMode.Add_1);
				return;
			}
			catch (Exception ex)
			{
				// The message is the exception text plus the type and name taken from frame 0 of a
				// new StackTrace, which is the method running this catch.
				strMsg = ex.Message + Constants.vbCrLf + Constants.vbCrLf + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + Constants.vbCrLf + new StackTrace().GetFrame(0).GetMethod().Name;
			}
			finally
			{
				try
				{
					// Show comes before Focus, because a control on a form that is not visible
					// cannot take focus.
					Show();
					if (objCtl is not null && objCtl.Enabled)
					{
						objCtl.Focus();
					}
					else
					{
						// Used when no target control was chosen or it is disabled. The search for
						// the next focusable control starts from pnlKey.
						Com09.SetFocusToNextControl(this, pnlKey, true, true, true);
					}

					objCtl = null;
				}
				catch (Exception exf)
				{
				}

				// strMsg stays "" on the success path, so a message box appears only after a
				// failed step or an exception.
				if (strMsg != "")
				{
					MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Enters the edit or delete phase one given by PI_Mode, where the user picks an existing
		/// slip by number.
		/// </summary>
		private void SubModeEdit_1(MyMode PI_Mode)
		{
			// 修正・削除フェーズ１
			// 【引数】PI_Mode : モード

			// 【戻り値】なし
			/// ********************************************************************************
			/// 内　　容：修正（ 削除 ）対象の伝票が指定されるまでの処理
			/// 引　　数： PI_Mode（I  )  ： フェーズ１のモード
			/// 戻 り 値： なし
			/// ********************************************************************************

			string strMsg = "";
			Control objCtl = null;

			try
			{
				// ##############################################
				// 画面をクリアし、伝票指定可能状態とする
				// ##############################################
				if (m_Mode != MyMode.Edit_1 & m_Mode != MyMode.Delete_1)
				{
					// ###########  初期化設定  ##########################################
					m_Target.Initialize();
					// The key fields are cleared only when coming from a mode other than Edit_1 or
					// Delete_1. Moving between those two modes therefore keeps the slip number
					// already typed.
					txtDenNo.Text = "";
					txtDenNo.Modified = false;
					txtJyuNo.Text = "";
					txtJyuNo.Modified = false;
					txtKanseihinCd.Text = "";
					txtKanseihinCd.Modified = false;
					lblKanseihinNm.Text = "";
				}

				// ###########  伝票Noが入力可能な場合、入力後完了  ##################
				objCtl = txtDenNo;

				// ##############################################
				// 画面モードの変更
				// ##############################################
				SubChangeMode(PI_Mode);
				// Focus always goes to txtDenNo. If it is disabled, finally falls back to the next
				// control after pnlKey.
				return;
			}
			catch (Exception ex)
			{
				strMsg = ex.Message + Constants.vbCrLf + Constants.vbCrLf + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + Constants.vbCrLf + new StackTrace().GetFrame(0).GetMethod().Name;
			}
			finally
			{
				try
				{
					Show();
					if (objCtl is not null && objCtl.Enabled)
					{
						objCtl.Focus();
					}
					else
					{
						Com09.SetFocusToNextControl(this, pnlKey, true, true, true);
					}

					objCtl = null;
				}
				catch (Exception exf)
				{
				}

				if (strMsg != "")
				{
					MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		private void SubModeAdd_2()
		{
			// 追加入力フェーズ２へ
			// 【引数】３．「SubModeAdd_1」と同じ
			// 【戻り値】なし
			/// ********************************************************************************
			/// 内　　容：追加入力フェーズ１の情報をもとに、追加入力フェーズ２移行に必要な初期化を実行する 
			/// 引　　数： なし
			/// 戻 り 値： なし
			/// ********************************************************************************

			string strMsg = "";
			// objCtl is set only by ErrCheck_Add_1, to point at the field that failed. On success
			// it stays null, and finally moves focus to the first control after pnlHd.
			System.Windows.Forms.Control objCtl = null;

			try
			{
				// ###########  入力禁止  ##########################################
				Enabled = false;

				// #####################################
				// 移行前の入力保留部分の初期化
				// #####################################
				HensuuClear_On_DataInput();

				// #####################################
				// 旧（登録前の）情報クリア
				// #####################################
				m_PrdOld.Initialize();

				// #####################################
				// エラーチェック
				// #####################################
				if (ErrCheck_Add_1(ref objCtl, ref strMsg) != 0)
				{
					// A failed check returns before SubChangeMode, so the screen stays in add
					// phase one with focus on the field the check reported.
					return;
				}

				// ##################################################################################
				// メイン項目１（画面上部項目）の設定
				// ##################################################################################
				txtDenYmd.Text = m_KjnDate.DefaultDenYmd;
				txtDenYmd.Modified = false;

				// The staff code defaults to FK01.gstrInpMan, and the staff search must succeed
				// before its result is read from FK02.gusrFK02_Tanto into m_Tanto.
				txtTanCd.Text = FK01.gstrInpMan;
				txtTanCd.Modified = false;
				// 伝票にログオン担当をいれる（月末締め担当ではない。売上伝票入力の場合はログオン担当）
				if (FK02.FK02_Search_Tanto(txtTanCd.Text, false, FK02.FK02Siyokbn.SiyoAll, "", "") < 0)
				{
					// A negative search result stops here, before any value is read from
					// FK02.gusrFK02_Tanto.
					return;
				}

				// 情報を取得
				m_Tanto = FK02.gusrFK02_Tanto;

				// 伝票の入力担当者を初期値に
				lblTanRm.Text = m_Tanto.TAN_RM.Trim();
				lblJigyouRm.Text = m_Tanto.JIGYOU_RM;

				txtStartYmd.Text = m_KjnDate.DefaultDenYmd;
				txtStartYmd.Modified = false;
				txtEndYmd.Text = m_KjnDate.DefaultDenYmd;
				txtEndYmd.Modified = false;

				// The delivery date shown comes from m_JyuMei, which must already hold the order
				// line before this phase begins.
				lblNoukiYmd.Text = Com06.ToYMDFormat(m_JyuMei.NOUKI_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD);


				// --------------------------------------------------
				// 初期値 ： 振替先商品マスタの倉庫あり
				// 振替先商品マスタの倉庫なし：担当者の売上計算単位倉庫
				// ----------
				if (FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
				{
					// Tag の項目に 倉庫CD、Text の項目に 倉庫略名 を代入
					if (FK02.FK02_Search_Souko("", false, FK02.FK02Siyokbn.SiyoOn, m_Tanto.JIGYOU_CD, -1) == 0)
					{
						// If a warehouse is found for the staff member's JIGYOU_CD (return value
						// 0), it is used. Any other result falls back to the finished product's
						// own warehouse. Tag holds the code and Text holds the short name.
						txtSoukoRm.Tag = FK02.gusrFK02_Souko.SOUKO_CD.Trim();
						txtSoukoRm.Text = FK02.gusrFK02_Souko.SOUKO_RM.Trim();
					}
					else
					{
						txtSoukoRm.Tag = m_Kanseihin.SOUKO_CD.Trim();
						txtSoukoRm.Text = m_Kanseihin.M50_SOUKO_RM.Trim();
					}
				}
				else
				{
					// 何も表示しない
					txtSoukoRm.Tag = "";
					txtSoukoRm.Text = "";
				}
				// ---------

				txtLotNo.Text = "";
				txtLotNo.Modified = false;
				{
					var withBlock = txtLotNo;
					// The lot fields are enabled only for lot-managed products. They are read-only
					// when the three lot counts on m_PrdNew sum above zero; for example, counts 0,
					// 0 and 2 give 2, so the field is enabled but cannot be edited.
					withBlock.Enabled = (m_Kanseihin.LOT_FL == FKDef.genmLotFl.Lot) ? true : false;
					withBlock.ReadOnly = (m_PrdNew.LotUriCnt + m_PrdNew.LotNskCnt + m_PrdNew.LotPrdCnt > 0) ? true : false;
				}

				lblLotRenban.Text = "";

				txtSellByYmd.Text = "";
				txtSellByYmd.Modified = false;
				{
					var withBlock1 = txtSellByYmd;
					withBlock1.Enabled = (m_Kanseihin.LOT_FL == FKDef.genmLotFl.Lot) ? true : false;
					withBlock1.ReadOnly = (m_PrdNew.LotUriCnt + m_PrdNew.LotNskCnt + m_PrdNew.LotPrdCnt > 0) ? true : false;
				}

				lblJurTani.Text = m_Kanseihin.JUR_TANI_NM;
				// A new slip starts with a quantity of 1 and with weight and unit price at 0.
				txtSur.Value = 1;
				txtSur.Modified = false;
				txtJur.Value = 0;
				txtJur.Modified = false;
				txtTanka.Value = 0;
				txtTanka.Modified = false;

				// 「摘要」にしていた場合、商品項目を入力不可能に設定する ＆ 公用商品 初期化
				m_Target.KNG_HSU_FL = (FKDef.genmKngHsuFl)m_Kanseihin.KNG_HSU_FL;

				txtKikaku.Text = "";
				txtBikou.Text = "";
				txtMemo.Text = "";

				cboTaniNm.Text = m_Kanseihin.TANI_NM;

				// ##################################################################################
				// メイン項目１（画面上部項目）(受注情報) の設定
				// ##################################################################################
				txtJyuNo_Hd.Text = m_JyuMei.Hd_JYU_NO;
				// The order line's number, quantity, price and amount are shown as read-only
				// labels beside the order number.
				SetNumericLabelText(lblJLineNo_Hd, m_JyuMei.LINE_NO);
				SetNumericLabelText(lblJyuSur, m_JyuMei.SUR);
				SetNumericLabelText(lblJyuTanka, m_JyuMei.TANKA);
				SetNumericLabelText(lblJyuKin, m_JyuMei.KIN);

				// ##################################################################################
				// メイン項目２（画面下部項目：グリッド用）の設定
				// ##################################################################################

				// ##############################################
				// プルダウン伝区のセットアップ
				// ##############################################
				Ctl_GcColorCombo cboDenku = cboEditor_Denku;
				// The dropdown is limited by this filter to the categories A11, A90 and A91. The
				// editor goes through a local copy for the ref call and is written back before the
				// result is checked, so a failed call still stores whatever FK07 left in it.
				int nDenkuRet = FK07.FK07_SetDenkuLst("A", ref m_Denku, ref cboDenku, ref strMsg, 1, "(C06.DENKU_CD IN ('A11', 'A90', 'A91'))", false);
				cboEditor_Denku = cboDenku;
				if (nDenkuRet < 0)
				{
					// Only a negative result aborts; zero or positive counts as success.
					return;
				}

				// 伝区初期値セット
				m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "A11");

				// #####################################
				// 元伝票から追加表示
				// （リストの情報をＳＰＲへセットする）
				// #####################################
				if (SetSpdFromList(m_PrdNew.Bd, ref strMsg) != 0)
				{
					// The grid is filled from m_PrdNew.Bd. A nonzero result returns with strMsg
					// set by SetSpdFromList, and the mode stays unchanged.
					return;
				}

				// ##############################################
				// SPR最終行のセット およびマーク数量、合計金額計算の初期化
				// ##############################################
				RefreshTotal(-1);

				// ##############################################
				// 画面モードの変更
				// ##############################################
				SubChangeMode(MyMode.Add_2);

				// SubChangeMode is reached only after every earlier step succeeded, so any early
				// return leaves the screen in its prior mode.
				return;
			}
			catch (Exception ex)
			{
				strMsg = ex.Message + Constants.vbCrLf + Constants.vbCrLf + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + Constants.vbCrLf + new StackTrace().GetFrame(0).GetMethod().Name;
			}
			finally
			{
				// The form is re-enabled before focus is set, since a control on a disabled form
				// cannot take focus.
				Enabled = true;
				try
				{
					if (objCtl is not null && objCtl.Enabled)
					{
						objCtl.Focus();
					}
					else
					{
						Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
					}

					objCtl = null;
				}
				catch (Exception exf)
				{
				}

				if (strMsg != "")
				{
					MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}

		/// <summary>
		/// Enters the edit or delete phase two given by PI_Mode and loads the chosen slip from
		/// m_PrdNew onto the screen.
		/// </summary>
		private void SubModeEdit_2(MyMode PI_Mode)
		{
			// 修正・削除フェーズ２へ
			// 【引数】PI_Mode : モード
			// 【戻り値】なし

			/// ********************************************************************************
			/// 内　　容：修正・削除フェーズ１の情報をもとに、修正フェーズ２移行に必要な初期化を実行する 
			/// 引　　数： PI_Mode（I  )  ： フェーズ２のモード
			/// 戻 り 値： なし
			/// ********************************************************************************

			string strMsg = "";
			Control objCtl = null;

			try
			{
				// ###########  入力禁止  ##########################################
				Enabled = false;

				// #####################################
				// 移行前の入力保留部分の初期化
				// #####################################
				HensuuClear_On_DataInput();

				// #####################################
				// 旧（登録前の）情報クリア
				// #####################################
				m_PrdOld.Initialize();

				// #####################################
				// 修正権限なし伝票の場合、編集禁止フラグON
				// #####################################
				if (PI_Mode == MyMode.Edit_2 && !m_Kengen.Edit || PI_Mode == MyMode.Delete_2)
				{
					// The flags are cleared for Edit_2 without edit rights, or for any Delete_2,
					// because && binds tighter than ||. For example, Delete_2 locks them even when
					// m_Kengen.Edit is true. The ref local makes the writes change m_GamenKyoka
					// itself.
					ref var withBlock = ref m_GamenKyoka;
					withBlock.EditValue = false;
					withBlock.RowAdd = false;
					withBlock.RowIns = false;
					withBlock.RowDel = false;
					withBlock.RowMov = false;
				}

				// #####################################
				// エラーチェック
				// #####################################
				if (ErrCheck_Edit_1(ref objCtl, ref strMsg, false) != 0)
				{
					// m_PrdOld = m_PrdNew をしていないため、フェーズ１へは戻らない
					return;
				}

				// ##################################################################################
				// メイン項目１（画面上部項目）の設定
				// ##################################################################################
				{
					// Reached only when ErrCheck_Edit_1 returned 0. The lock flags above were set
					// before that check, so they stay cleared even after a failed check.
					ref var withBlock1 = ref m_PrdNew;
					txtDenYmd.Text = withBlock1.DEN_YMD;
					txtDenYmd.Modified = false;

					{
						ref var withBlock2 = ref m_Tanto;
						// m_Tanto is rebuilt from the staff values stored on the slip, not from a
						// new lookup. Only these five fields are assigned; the others keep their
						// earlier values.
						withBlock2.TAN_CD = m_PrdNew.TAN_CD;
						withBlock2.TAN_RM = m_PrdNew.TAN_RM;
						withBlock2.BUKA_CD = m_PrdNew.BUKA_CD;
						withBlock2.JIGYOU_CD = m_PrdNew.JIGYOU_CD;
						withBlock2.JIGYOU_RM = m_PrdNew.JIGYOU_RM;
					}
					txtTanCd.Text = m_Tanto.TAN_CD.Trim();
					txtTanCd.Modified = false;

					lblTanRm.Text = m_Tanto.TAN_RM.Trim();
					lblJigyouRm.Text = m_Tanto.JIGYOU_RM;

					txtStartYmd.Text = withBlock1.START_YMD;
					txtStartYmd.Modified = false;
					txtEndYmd.Text = withBlock1.END_YMD;
					txtEndYmd.Modified = false;

					if (FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
					{
						// With warehouses in use, the slip's stored warehouse code and name go to
						// Tag and Text, the same layout as in add phase two.
						txtSoukoRm.Tag = withBlock1.SOUKO_CD;
						txtSoukoRm.Text = withBlock1.SOUKO_RM;
					}
					else
					{
						txtSoukoRm.Tag = "";
						txtSoukoRm.Text = "";
					}

					txtLotNo.Text = withBlock1.LOT_NO;
					txtLotNo.Modified = false;
					{
						var withBlock3 = txtLotNo;
						withBlock3.Enabled = (m_Kanseihin.LOT_FL == FKDef.genmLotFl.Lot) ? true : false;
						withBlock3.ReadOnly = (m_PrdNew.LotUriCnt + m_PrdNew.LotNskCnt + m_PrdNew.LotPrdCnt > 0) ? true : false;
					}

					// A lot sequence number of 0 means none and is shown as an empty label.
					if (withBlock1.LOT_RENBAN == 0)
					{
						lblLotRenban.Text = "";
					}
					else
					{
						lblLotRenban.Text = Conversions.ToString(withBlock1.LOT_RENBAN);
					}

					txtSellByYmd.Text = withBlock1.SELL_BY_YMD;
					txtSellByYmd.Modified = false;
					{
						var withBlock4 = txtSellByYmd;
						withBlock4.Enabled = (m_Kanseihin.LOT_FL == FKDef.genmLotFl.Lot) ? true : false;
						withBlock4.ReadOnly = (m_PrdNew.LotUriCnt + m_PrdNew.LotNskCnt + m_PrdNew.LotPrdCnt > 0) ? true : false;
					}

					lblJurTani.Text = withBlock1.JUR_TANI;
					txtSur.Value = withBlock1.SUR;
					txtSur.Modified = false;
					txtJur.Value = withBlock1.JUR;
					txtJur.Modified = false;

					txtKikaku.Text = withBlock1.KIKAKU;
					txtBikou.Text = withBlock1.BIKOU;
					txtMemo.Text = withBlock1.MEMO;

					cboTaniNm.Text = withBlock1.TANI_NM;

					{
						ref var withBlock5 = ref m_JyuMei;
						// The order header block is filled from m_JyuMei, as in add phase two, but
						// here the delivery date is set together with the other order fields.
						txtJyuNo_Hd.Text = withBlock5.Hd_JYU_NO;
						SetNumericLabelText(lblJLineNo_Hd, withBlock5.LINE_NO);
						lblNoukiYmd.Text = Com06.ToYMDFormat(withBlock5.NOUKI_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD);
						SetNumericLabelText(lblJyuSur, withBlock5.SUR);
						SetNumericLabelText(lblJyuTanka, withBlock5.TANKA);
						SetNumericLabelText(lblJyuKin, withBlock5.KIN);
					}
				}

				// ##################################################################################
				// メイン項目２（画面下部項目：グリッド用）の設定
				// ##################################################################################

				// ##############################################
				// プルダウン伝区のセットアップ
				// ##############################################
				Ctl_GcColorCombo cboDenku = cboEditor_Denku;
				// This uses the same category filter and the same write-back through a local as
				// add phase two, so both phases offer the same choices.
				int nDenkuRet = FK07.FK07_SetDenkuLst("A", ref m_Denku, ref cboDenku, ref strMsg, 1, "(C06.DENKU_CD IN ('A11', 'A90', 'A91'))", false);
				cboEditor_Denku = cboDenku;
				if (nDenkuRet < 0)
				{
					return;
				}

				// 伝区初期値セット
				m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "A11");

				// #####################################
				// 元伝票から修正表示共通
				// （元伝票の情報を直接セットする）
				// #####################################
				if (SetSpdFromList(m_PrdNew.Bd, ref strMsg) != 0)
				{
					// The grid is loaded from the stored slip lines in m_PrdNew.Bd; a failure
					// keeps the current mode.
					return;
				}

				// ##############################################
				// SPR最終行のセット およびマーク数量、合計金額計算の初期化
				// ##############################################
				RefreshTotal(-1);

				// ##################################################################################
				// 単価、金額項目
				// ##################################################################################
				txtTanka.Value = m_PrdNew.TANKA;
				txtTanka.Modified = false;

				SetNumericLabelText(lblKin, m_PrdNew.KIN);

				// ##############################################
				// 画面モードの変更
				// ##############################################
				SubChangeMode(PI_Mode);
				return;
			}
			catch (Exception ex)
			{
				strMsg = ex.Message + Constants.vbCrLf + Constants.vbCrLf + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + Constants.vbCrLf + new StackTrace().GetFrame(0).GetMethod().Name;
			}
			finally
			{
				// Re-enabling comes first for the same reason as in add phase two: focus needs an
				// enabled form.
				Enabled = true;
				try
				{
					if (objCtl is not null && objCtl.Enabled)
					{
						objCtl.Focus();
					}
					else
					{
						// Without a failing field from ErrCheck_Edit_1, focus moves to the first
						// control after pnlHd.
						Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
					}

					objCtl = null;
				}
				catch (Exception exf)
				{
				}

				if (strMsg != "")
				{
					MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}
	}
}

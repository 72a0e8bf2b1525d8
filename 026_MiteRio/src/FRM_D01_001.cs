/*
 * Handles keyboard navigation and shortcuts for the detail grid's cell editors, shows a help text
 * for whichever header control or grid cell is current, and resets the header area when the form
 * enters new-entry or edit/delete mode. Arrow and Enter keys ask SpdComm2.SearchNextCell for a
 * target cell, then hide the editor, move the active cell and reopen the editor there. Ctrl
 * shortcuts first refresh menu state through ChangeMenuEnabled and then call the matching menu
 * handler directly. The mode methods clear the header fields and customer state before calling
 * SubChangeMode. Each method turns an exception into a message and shows it in a warning box from
 * its finally block.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;
using FarPoint.Win.Spread.ControlEditors;
using GrapeCity.Win.Editors;
using GrapeCity.Win.Editors.Fields;
using GrapeCity.Win.Editors.Integration;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
	public partial class FRM_D01_001 : FRM_COM01_001
	{

		/// <summary>
		/// Returns e.Handled, which is true only when the key moved to another cell or matched a
		/// Ctrl shortcut. Nothing is handled while CtlDef.GetCustomControlIsDroppedDown reports
		/// true for the sender, so keys then stay with the open control.
		/// </summary>
		private bool FncItiranKeyDown(object sender, KeyEventArgs e)
		{
			// Checked arithmetic makes RowCount - 1 and ColCnt_Dsp - 1 throw on overflow instead
			// of wrapping; the catch below turns that into a message.
			checked
			{
				// SearchNextCell fills these by ref; if it hands back the current row and column,
				// the code treats that as "no target" and does not move.
				int intNewRow = default, intNewCol = default;
				// ChangeMenuEnabled also receives this by ref, so any text it writes is shown by
				// the finally block just like an exception message.
				string strErrMsg = "";
				try
				{
					if (!CtlDef.GetCustomControlIsDroppedDown(sender))
					{
						switch (e.KeyCode)
						{
							case Keys.Return:
								if (!e.Control && !e.Alt && !e.Shift)
								{
									// CellUpdateFromEditor runs before the search, so the cell
									// reflects the editor's content before the editor is hidden.
									CellUpdateFromEditor();
									// spd1_Main goes through a local because a ref argument needs
									// a variable; the possibly reassigned sheet is written back
									// right after the call.
									FarPoint.Win.Spread.SheetView sv = spd1_Main;
									SpdComm2.SearchNextCell(ref m_SpdInfo, ref sv, m_curRow, m_curCol, SpdComm2.SearchDirection.NextEditableNoSkip, ref intNewRow, ref intNewCol);
									spd1_Main = sv;
									// When no other cell is found, e.Handled stays false and Enter
									// passes on to the control's own handling.
									if (!(intNewRow == m_curRow && intNewCol == m_curCol))
									{
										e.Handled = true;
										HideEditor();
										spd1_Main.SetActiveCell(intNewRow, intNewCol);
										// Enter passes true as the fourth ShowEditor argument,
										// while every arrow key passes false.
										ShowEditor(intNewRow, intNewCol, true, true);
									}
								}
								break;

							case Keys.Up:
								if (!e.Control && !e.Alt && !e.Shift)
								{
									// On row 0 the search is skipped, so Up is left unhandled.
									if (m_curRow != 0)
									{
										FarPoint.Win.Spread.SheetView sv = spd1_Main;
										SpdComm2.SearchNextCell(ref m_SpdInfo, ref sv, m_curRow, m_curCol, SpdComm2.SearchDirection.Up, ref intNewRow, ref intNewCol);
										spd1_Main = sv;
										if (!(intNewRow == m_curRow && intNewCol == m_curCol))
										{
											e.Handled = true;
											HideEditor();
											spd1_Main.SetActiveCell(intNewRow, intNewCol);
											ShowEditor(intNewRow, intNewCol, true, false);
										}
									}
								}
								break;

							case Keys.Down:
								if (!e.Control && !e.Alt && !e.Shift)
								{
									// On the last sheet row Down is left unhandled, mirroring the
									// row-0 check for Up.
									if (m_curRow != spd1_Main.RowCount - 1)
									{
										FarPoint.Win.Spread.SheetView sv = spd1_Main;
										SpdComm2.SearchNextCell(ref m_SpdInfo, ref sv, m_curRow, m_curCol, SpdComm2.SearchDirection.Down, ref intNewRow, ref intNewCol);
										spd1_Main = sv;
										if (!(intNewRow == m_curRow && intNewCol == m_curCol))
										{
											e.Handled = true;
											HideEditor();
											spd1_Main.SetActiveCell(intNewRow, intNewCol);
											ShowEditor(intNewRow, intNewCol, true, false);
										}
									}
								}
								break;

							case Keys.Left:
								if (!e.Control && !e.Alt && !e.Shift)
								{
									if (m_curCol != 0)
									{
										// Left leaves the cell only when the caret cannot move
										// further inside the editor.
										bool blnMove = true;
										if (sender is GcTextBox)
										{
											GcTextBox ctl = (GcTextBox)sender;
											// Moves when the box is read-only or the caret is at
											// position 0 with no selection; for example, with
											// "ABC" and the caret at 2, blnMove is false and Left
											// just moves the caret.
											blnMove = ctl.ReadOnly || ctl.SelectionStart == 0 && ctl.SelectionLength == 0;
										}
										else if (sender is GcNumber)
										{
											GcNumber ctl = (GcNumber)sender;
											blnMove = ctl.ReadOnly || ctl.SelectionStart == 0 && ctl.SelectionLength == 0;
										}
										else if (sender is GcComboBox)
										{
											GcComboBox ctl = (GcComboBox)sender;
											// Only the editable cboEditor_Bikou combo is checked,
											// and it requires the caret at the end of its text
											// with no selection. Any other combo or sender type
											// keeps blnMove true.
											if (ctl.Name == "cboEditor_Bikou" && !ctl.ReadOnly)
											{
												if (!(ctl.SelectionStart == ctl.Text.Length && ctl.SelectionLength == 0))
													blnMove = false;
											}
										}
										if (blnMove)
										{
											FarPoint.Win.Spread.SheetView sv = spd1_Main;
											SpdComm2.SearchNextCell(ref m_SpdInfo, ref sv, m_curRow, m_curCol, SpdComm2.SearchDirection.Left, ref intNewRow, ref intNewCol);
											spd1_Main = sv;
											if (!(intNewRow == m_curRow && intNewCol == m_curCol))
											{
												e.Handled = true;
												HideEditor();
												spd1_Main.SetActiveCell(intNewRow, intNewCol);
												ShowEditor(intNewRow, intNewCol, true, false);
											}
										}
									}
								}
								break;

							case Keys.Right:
								if (!e.Control && !e.Alt && !e.Shift)
								{
									// The right edge is ColCnt_Dsp - 1 from m_SpdInfo, not the
									// sheet's column count; with ColCnt_Dsp = 20, Right does
									// nothing at column 19.
									if (m_curCol != m_SpdInfo.ColCnt_Dsp - 1)
									{
										bool blnMove = true;
										if (sender is GcTextBox)
										{
											GcTextBox ctl = (GcTextBox)sender;
											// Moves only when read-only or when the caret sits
											// after the last character with no selection; with
											// "ABC", that means SelectionStart = 3.
											blnMove = ctl.ReadOnly || ctl.SelectionStart == ctl.Text.Length && ctl.SelectionLength == 0;
										}
										else if (sender is GcNumber)
										{
											GcNumber ctl = (GcNumber)sender;
											blnMove = ctl.ReadOnly || ctl.SelectionStart == ctl.Text.Length && ctl.SelectionLength == 0;
										}
										// Combo boxes have no right-side check here, so for them
										// blnMove stays true.
										if (blnMove)
										{
											FarPoint.Win.Spread.SheetView sv = spd1_Main;
											SpdComm2.SearchNextCell(ref m_SpdInfo, ref sv, m_curRow, m_curCol, SpdComm2.SearchDirection.Right, ref intNewRow, ref intNewCol);
											spd1_Main = sv;
											if (!(intNewRow == m_curRow && intNewCol == m_curCol))
											{
												e.Handled = true;
												HideEditor();
												spd1_Main.SetActiveCell(intNewRow, intNewCol);
												ShowEditor(intNewRow, intNewCol, true, false);
											}
										}
									}
								}
								break;

							// Each Ctrl shortcut sets e.Handled before any check, so the key is
							// consumed even when ChangeMenuEnabled returns nonzero or the menu
							// item is disabled.
							case Keys.I:            // CTRL+I
								if (e.Control && !e.Alt && !e.Shift)
								{
									e.Handled = true;
									// ChangeMenuEnabled is evaluated for the current row first, so
									// the Enabled test that follows sees state computed for that
									// row; the handler is then invoked with null event args.
									if (ChangeMenuEnabled(m_curRow, ref strErrMsg) == 0)
									{
										if (mnuRowIns.Enabled)
											mnuRowIns_Click(mnuRowIns, null);
									}
								}
								break;

							case Keys.A:            // CTRL+A
								if (e.Control && !e.Alt && !e.Shift)
								{
									e.Handled = true;
									if (ChangeMenuEnabled(m_curRow, ref strErrMsg) == 0)
									{
										if (mnuMultiRowIns.Enabled)
											mnuMultiRowIns_Click(mnuMultiRowIns, null);
									}
								}
								break;

							case Keys.U:            // CTRL+U
								if (e.Control && !e.Alt && !e.Shift)
								{
									e.Handled = true;
									if (ChangeMenuEnabled(m_curRow, ref strErrMsg) == 0)
									{
										if (mnuRowUp.Enabled)
											mnuRowUp_Click(mnuRowUp, null);
									}
								}
								break;

							case Keys.D:            // CTRL+D
								if (e.Control && !e.Alt && !e.Shift)
								{
									e.Handled = true;
									if (ChangeMenuEnabled(m_curRow, ref strErrMsg) == 0)
									{
										if (mnuRowDown.Enabled)
											mnuRowDown_Click(mnuRowDown, null);
									}
								}
								break;

							case Keys.L:            // CTRL+L
								if (e.Control && !e.Alt && !e.Shift)
								{
									e.Handled = true;
									if (ChangeMenuEnabled(m_curRow, ref strErrMsg) == 0)
									{
										if (mnuAllRowDel.Enabled)
											mnuAllRowDel_Click(mnuAllRowDel, null);
									}
								}
								break;
						}
					}
				}
				catch (Exception ex)
				{
					// A fresh StackTrace's frame 0 is this method, so the text ends with this
					// form's type name and "FncItiranKeyDown".
					strErrMsg = ex.Message + "\r\n\r\n" + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + new StackTrace().GetFrame(0).GetMethod().Name;
				}
				finally
				{
					if (strErrMsg != "")
					{
						MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
					}
				}

				// Also reached after an exception, returning whatever e.Handled held when it was
				// thrown.
				return e.Handled;
			}
		}

		/// <summary>
		/// Clears lblSetumei first, so any name or field that matches nothing, or whose option
		/// check fails, leaves the label empty. Header controls are matched by Name; anything else
		/// falls through to a grid lookup using PI_Row and PI_Col, which default to -1.
		/// </summary>
		private void ShowSetumei(string PI_CtrlName, int PI_Row = -1, int PI_Col = -1)
		{
			int intFldIdx = default;

			lblSetumei.Text = "";

			switch (PI_CtrlName) // 基本項目
			{
				// Pattern cases with when are used because control Name values are not
				// compile-time constants; the first match wins and returns.
				case var @case when @case == txtMitNo.Name:
					{
						lblSetumei.Text = "【見積No】新規時は自動採番されます。修正・削除時は対象の見積Noを入力します";
						return;
					}

				case var case1 when case1 == txtTokskCd.Name:
					{
						lblSetumei.Text = "【得意先コード】新規時のみ必須項目です。伝票登録後の変更はできません";
						return;
					}

				case var case2 when case2 == txtTokskNm1.Name:
				case var case3 when case3 == txtTokskNm2.Name:
					{
						lblSetumei.Text = "【得意先名１～２】得意先コード入力時にマスタの内容で自動設定されます。伝票削除時以外は訂正入力も可能です";
						return;
					}

				case var case4 when case4 == cboTaxProcFl.Name:
					{
						lblSetumei.Text = "【税処理区分】新規時のみ選択可能です";
						return;
					}

				case var case5 when case5 == txtDenYmd.Name:
					{
						lblSetumei.Text = "【見積日】必須項目です";
						return;
					}

				case var case6 when case6 == pnlMitState.Name:
					{
						lblSetumei.Text = "【状況】見積のみ受注リレーできます。仮見積は同一案件を複数見積した場合などにも利用できます。失注は見積書を発行できません";
						return;
					}

				case var case7 when case7 == txtJyuKakudo.Name:
					{
						lblSetumei.Text = "【受注確度】任意項目です";
						return;
					}

				case var case8 when case8 == txtTanCd.Name:
					{
						lblSetumei.Text = "【担当者】新規時は運用設定により得意先の担当者か、ログオン担当者の何れかが初期設定されます。必須項目です";
						return;
					}

				case var case9 when case9 == txtNounyuCd.Name:
					{
						lblSetumei.Text = "【納入先コード】任意項目です";
						return;
					}

				case var case10 when case10 == txtNounyuNm1.Name:
				case var case11 when case11 == txtNounyuNm2.Name:
					{
						lblSetumei.Text = "【納入先名１～２】納入先コード入力時にマスタの内容で自動設定されます";
						return;
					}

				case var case12 when case12 == txtPostNo.Name:
					{
						lblSetumei.Text = "【納入先〒】納入先コード入力時にマスタの内容で自動設定されます";
						return;
					}

				case var case13 when case13 == txtAdr1.Name:
				case var case14 when case14 == txtAdr2.Name:
					{
						lblSetumei.Text = "【納入先住所１～２】納入先コード入力時にマスタの内容で自動設定されます";
						return;
					}

				case var case15 when case15 == txtTelNo.Name:
					{
						lblSetumei.Text = "【納入先TEL】納入先コード入力時にマスタの内容で自動設定されます";
						return;
					}

				case var case16 when case16 == txtFaxNo.Name:
					{
						lblSetumei.Text = "【納入先FAX】納入先コード入力時にマスタの内容で自動設定されます";
						return;
					}

				case var case17 when case17 == txtTikuCd.Name:
					{
						lblSetumei.Text = "【地区】新規時は運用設定により得意先の地区が初期設定されます";
						return;
					}

				case var case18 when case18 == txtGotantou.Name:
					{
						lblSetumei.Text = "【ご担当者名】先方(得意先)の担当者の名前を入力します";
						return;
					}

				case var case19 when case19 == txtKenmei.Name:
					{
						lblSetumei.Text = "【件名】入力しておくことで伝票検索時の条件にして絞り込むことができます";
						return;
					}

				case var case20 when case20 == txtNounyuKigenCd.Name:
				case var case21 when case21 == txtNounyuKigenNm.Name:
					{
						lblSetumei.Text = "【納入期限】見積摘要マスタからの参照入力、手入力のどちらでも入力できます";
						return;
					}

				case var case22 when case22 == txtTorihikiCd.Name:
				case var case23 when case23 == txtTorihikiNm.Name:
					{
						lblSetumei.Text = "【取引方法】見積摘要マスタからの参照入力、手入力のどちらでも入力できます";
						return;
					}

				case var case24 when case24 == txtNounyuBasyoCd.Name:
				case var case25 when case25 == txtNounyuBasyoNm.Name:
					{
						lblSetumei.Text = "【納入場所】見積摘要マスタからの参照入力、手入力のどちらでも入力できます";
						return;
					}

				case var case26 when case26 == txtYukoKigenCd.Name:
				case var case27 when case27 == txtYukoKigenNm.Name:
					{
						lblSetumei.Text = "【有効期限】見積摘要マスタからの参照入力、手入力のどちらでも入力できます";
						return;
					}

				case var case28 when case28 == txtTekiCd.Name:
					{
						lblSetumei.Text = "【摘要コード】事前に摘要マスタで登録しておいたコードを入力することで摘要文の入力の手間を省きます";
						return;
					}

				case var case29 when case29 == txtTekiNm1.Name:
				case var case30 when case30 == txtTekiNm2.Name:
					{
						lblSetumei.Text = "【摘要１～２】摘要コード入力時にマスタの内容で自動設定されます";
						return;
					}

				case var case31 when case31 == btnMemo.Name:
					{
						lblSetumei.Text = "【メモ】メモ入力用の小画面が表示されます";
						return;
					}

				case var case32 when case32 == txtZeiSum.Name:
					{
						lblSetumei.Text = "【内/外税計】伝票毎消費税額が自動計算されます。伝票外税の場合のみ訂正入力可能です";
						return;
					}

				case var case33 when case33 == txtNebiki.Name:
					{
						lblSetumei.Text = "【値引き】伝票合計額に対しての値引きを入力できます。";
						return;
					}

				case var case34 when case34 == chkSokuden_Mit.Name:
					{
						lblSetumei.Text = "【即時発行チェック】チェックONで伝票登録後に各種帳票の即時発行を行います";
						return;
					}


				case var case35 when case35 == btnF5.Name:
					{
						lblSetumei.Text = "【更新】伝票の新規登録 / 伝票の修正更新 / 伝票の削除 を行います。最終的にこのボタンを押さない限り、システムには反映されません";
						return;
					}

				case var case36 when case36 == btnF6.Name:
					{
						lblSetumei.Text = "【取消】入力/変更内容を破棄して伝票指定に戻ります";
						return;
					}

				case var case37 when case37 == btnF7.Name:
					{
						lblSetumei.Text = "【新規】新たな伝票を入力するためのモードに移行します";
						return;
					}

				case var case38 when case38 == btnF8.Name:
					{
						lblSetumei.Text = "【修正】既存の伝票を修正するためのモードに移行します";
						return;
					}

				case var case39 when case39 == btnF9.Name:
					{
						lblSetumei.Text = "【削除】既存の伝票を削除するためのモードに移行します";
						return;
					}

				case var case40 when case40 == btnF10.Name:
					{
						lblSetumei.Text = "【複写】この伝票をコピーして新規伝票の入力作業を行います";
						return;
					}

				case var case41 when case41 == btnF11.Name:
					{
						lblSetumei.Text = "【明細拡大】基本情報を小さくして明細情報を広げます";
						return;
					}

				case var case42 when case42 == btnF12.Name:
					{
						lblSetumei.Text = "【終了】入力/変更内容を破棄してこの画面を終了します";
						return;
					}
				// GetSpdFldIdx converts the row and column into a field index in intFldIdx, which
				// is then compared against the column-index fields below.
				default:
					{
						int intGyoKbn = 0;
						SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref intFldIdx, ref intGyoKbn);
						switch (intFldIdx) // 明細項目
						{
							// These inner cases end with break rather than return, so control
							// leaves through the outer break.
							case var case43 when case43 == delDat:
								{
									lblSetumei.Text = "【行削除】この行を削除する場合はチェックをつけて下さい";
									break;
								}

							case var case44 when case44 == shtCd:
								{
									lblSetumei.Text = "【失注】この行を失注扱いにする場合はチェックをつけて下さい";
									break;
								}

							case var case45 when case45 == denKbn:
								{
									lblSetumei.Text = "【伝区】リストから選択して下さい";
									break;
								}

							case var case46 when case46 == jyuZumiKbn:
								{
									lblSetumei.Text = "【受注済】受注リレーされると自動的にONになります";
									break;
								}

							case var case47 when case47 == shnCd:
								{
									lblSetumei.Text = "【商品コード】摘要/メモ以外の伝区で必須入力です。入力することで他の項目を入力できるようになります";
									break;
								}

							case var case48 when case48 == shnNm1:
								{
									lblSetumei.Text = "【品名】商品コード入力時にマスタの品名１が自動設定されます";
									break;
								}

							case var case49 when case49 == shnNm2:
								{
									lblSetumei.Text = "【型番・規格】商品コード入力時にマスタの品名２が自動設定されます";
									break;
								}

							case var case50 when case50 == irisu:
								{
									// The pack-quantity, case-count and case-unit help is set only
									// when gunyUSE_IRISU_CASE is Ari; otherwise the label stays
									// cleared.
									if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari)
										lblSetumei.Text = "【入数】商品コード入力時にマスタの標準入数が自動設定されます";
									break;
								}

							case var case51 when case51 == caseSu:
								{
									if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari)
										lblSetumei.Text = "【ケース数】商品コード入力時に1が自動設定されます";
									break;
								}

							case var case52 when case52 == caseTani:
								{
									if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari)
										lblSetumei.Text = "【ケース単位】商品コード入力時にマスタのケース単位が自動表示されます";
									break;
								}

							case var case53 when case53 == tanKbn:
								{
									// The numbers in this text come from the genmTankaFl enum
									// values at run time, so the help always matches their current
									// integer values.
									lblSetumei.Text = "【単価区分】" + Conversions.ToString((int)FKDef.genmTankaFl.parSur) + "=数量×単価、" + Conversions.ToString((int)FKDef.genmTankaFl.parCase) + "=ケース×単価、" + Conversions.ToString((int)FKDef.genmTankaFl.parJur) + "=重量×単価のいずれかを指定できます。この指定に応じて受注金額が自動計算されます";
									break;
								}

							case var case54 when case54 == jyuryo:
								{
									lblSetumei.Text = "【見積重量】重量を入力した場合は、金額計算が重量×単価となります";
									break;
								}

							case var case55 when case55 == jyuryoTani:
								{
									lblSetumei.Text = "【重量単位】商品コード入力時にマスタの重量単位が自動表示されます";
									break;
								}

							case var case56 when case56 == jyuSuu:
								{
									lblSetumei.Text = "【見積数量】入力すると原価および金額が自動的に再計算されます";
									break;
								}

							case var case57 when case57 == suTani:
								{
									lblSetumei.Text = "【単位】商品コード入力時にマスタの単位が自動設定されます";
									break;
								}

							case var case58 when case58 == genTanka:
								{
									lblSetumei.Text = "【見積原単価】商品コード入力時にマスタの原価計算法に応じて自動設定されます";
									break;
								}

							case var case59 when case59 == genKin:
								{
									lblSetumei.Text = "【見積原価】自動的に計算されますので基本的には入力不要です";
									break;
								}

							case var case60 when case60 == uriTanka:
								{
									lblSetumei.Text = "【見積単価】商品コード入力時に運用設定や得意先の単価種類などに応じて自動設定されます。F3=売上単価履歴画面、F4(space)=売上単価計算画面";
									break;
								}

							case var case61 when case61 == uriKin:
								{
									lblSetumei.Text = "【見積金額】自動的に計算されますので基本的には入力不要です";
									break;
								}

							case var case62 when case62 == bikou1:
								{
									lblSetumei.Text = "【備考１】この明細に関するコメント等を入力します。出荷伝票の摘要上段に印字されます。";
									break;
								}

							case var case63 when case63 == bikou2:
								{
									lblSetumei.Text = "【備考２】この明細に関するコメント等を入力します。出荷伝票の摘要下段に印字されます。";
									break;
								}

							case var case64 when case64 == soukoCd:
								{
									// Warehouse help is likewise shown only when gunyUSE_SOUKO is
									// Ari.
									if (FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari)
										lblSetumei.Text = "【倉庫】商品コード入力時にマスタの倉庫が自動設定されます";
									break;
								}

							case var case65 when case65 == siiresakiCd:
								{
									lblSetumei.Text = "【仕入先】この明細の商品の仕入先を入力します。仕入先を入力することで受注入力時に同時発注処理の対象になります";
									break;
								}

							case var case66 when case66 == checkMark:
								{
									lblSetumei.Text = "【チェックマーク】付箋代わりとして利用します";
									break;
								}

							case var case67 when case67 == kazeiKbn:
								{
									lblSetumei.Text = "【課税区分】商品コード入力時にマスタの売上用課税区分が自動設定されます";
									break;
								}

							default:
								{
									break;
								}
						}

						break;
					}
			}
		}

		/// <summary>
		/// Prepares the header for a new entry. A nonzero return from FK01_GetSaiban exits early,
		/// but the finally block still shows the form, sets focus and displays any message it wrote
		/// to strErrMsg.
		/// </summary>
		private void SubModeAdd_1()
		{
			string strErrMsg = "";
			Control targetCtrl = null;
			try
			{
				// Requests numbering for kind "C" on the default slip date; the method, data
				// number, slip number and min/max bounds come back by ref in m_Saiban.
				if (FK01.FK01_GetSaiban(false, "C", m_KjnDate.DefaultDenYmd, ref m_Saiban.SAIBANHOU, ref m_Saiban.DATA_NO, ref m_Saiban.DEN_NO, ref strErrMsg, ref m_Saiban.MIN_NO,
					ref m_Saiban.MAX_NO) != 0)
					return;

				string strDefaultDenNo;
				// With manual numbering the number box starts blank and gets focus. Otherwise
				// DEN_NO is prefilled and focus goes to the customer code.
				if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku) // 入力採番
				{
					strDefaultDenNo = "";
					targetCtrl = txtMitNo;
				}
				else
				{
					strDefaultDenNo = Conversions.ToString(m_Saiban.DEN_NO);
					targetCtrl = txtTokskCd;
				}

				m_Target.Initialize();

				var argctl = txtMitNo;
				argctl.Text = strDefaultDenNo;
				// The Modified flag is cleared after the programmatic Text assignment, so the box
				// starts out unchanged.
				argctl.Modified = false;
				lblJyuRelayFl.Visible = false;

				var argctl1 = txtTokskCd;
				argctl1.Text = "";
				argctl1.Modified = false;

				// Customer and billing state are reset together with the customer name boxes, so
				// no earlier customer's data carries into the new entry.
				m_Toksk.Initialize();
				m_Seqsk.Initialize();
				txtTokskNm1.Text = "";
				txtTokskNm2.Text = "";

				// A new entry starts with the SeiqSoto tax-processing option selected.
				SetSelectedIndex_CboTaxProcFl((int)FKDef.genmTaxProcFl.SeiqSoto);

				// SubChangeMode runs only after all header fields are reset, so the mode switch
				// sees a cleared header.
				SubChangeMode(MyMode.Add_1);
				return;
			}
			catch (Exception ex)
			{
				strErrMsg = ex.Message + "\r\n\r\n" + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + new StackTrace().GetFrame(0).GetMethod().Name;
			}
			finally
			{
				// Exceptions from Show or Focus are swallowed so the error message below is still
				// displayed.
				try
				{
					Show();
					// If the early return left targetCtrl null, or the chosen control is disabled,
					// focus moves to the next control after pnlKey instead.
					if (targetCtrl != null && targetCtrl.Enabled)
						targetCtrl.Focus();
					else
						Com09.SetFocusToNextControl(this, pnlKey, true, true);
					targetCtrl = null;
				}
				catch (Exception)
				{
				}

				if (strErrMsg != "")
					MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		/// <summary>
		/// Switches to PI_Mode for an existing slip. The header is cleared only when the current
		/// mode is neither Edit_1 nor Delete_1, so moving between those two keeps the entered
		/// number and customer. Focus always targets txtMitNo when it is enabled.
		/// </summary>
		private void SubModeEdit_1(FRM_D01_001.MyMode PI_Mode)
		{
			string strErrMsg = "";
			Control targetCtrl = null;
			try
			{
				// m_Mode still holds the previous mode here, because SubChangeMode is called after
				// this test.
				if (m_Mode != FRM_D01_001.MyMode.Edit_1 && m_Mode != FRM_D01_001.MyMode.Delete_1)
				{
					m_Target.Initialize();

					var argctl = txtMitNo;
					argctl.Text = "";
					argctl.Modified = false;
					lblJyuRelayFl.Visible = false;

					var argctl1 = txtTokskCd;
					argctl1.Text = "";
					argctl1.Modified = false;

					m_Toksk.Initialize();
					m_Seqsk.Initialize();
					txtTokskNm1.Text = "";
					txtTokskNm2.Text = "";

					SetSelectedIndex_CboTaxProcFl((int)FKDef.genmTaxProcFl.SeiqSoto);
				}

				targetCtrl = txtMitNo;
				SubChangeMode(PI_Mode);
				return;
			}
			catch (Exception ex)
			{
				strErrMsg = ex.Message + "\r\n\r\n" + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + new StackTrace().GetFrame(0).GetMethod().Name;
			}
			finally
			{
				// As in SubModeAdd_1, failures while showing or focusing are ignored so that a
				// pending strErrMsg still reaches the message box.
				try
				{
					Show();
					if (targetCtrl != null && targetCtrl.Enabled)
						targetCtrl.Focus();
					else
						Com09.SetFocusToNextControl(this, pnlKey, true, true);
					targetCtrl = null;
				}
				catch (Exception)
				{
				}

				if (strErrMsg != "")
					MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}
	}
}

/*
 * Runs the keyboard handling for the detail grid's floating editor, fills the help label for
 * whichever header control or grid cell has focus, and resets the header when the screen enters
 * the search step of new, edit or delete mode. The key handler shares m_curRow, m_curCol,
 * m_SpdInfo and spd1_Main with the rest of the form. It moves between cells by asking
 * SpdComm2.SearchNextCell for a target, then calling HideEditor, SetActiveCell and ShowEditor in
 * that order. The mode methods clear the slip target and customer-derived state, call
 * SubChangeMode last, and then show the form and set focus in their finally blocks.
 */
using System;
using System.Windows.Forms;
using GrapeCity.Win.Editors;

namespace MiteRio {
	public partial class FRM_D11_001 : FRM_COM01_001
    {
        /// <summary>
        /// 明細項目番号
        /// </summary>
        private enum SetumeiFld
        {
            /// <summary>
            /// Values are the field indexes returned by SpdComm2.GetSpdFldIdx; 2 and 13 have no
            /// member, so a cell with either index matches no case in ShowSetumei and leaves the
            /// help label empty.
            /// </summary>
            del_FLG = 0,
            JYU_NO = 1,
            MOT_DEN_KB = 3,
            SYO_CD = 4,
            SYO_NM1 = 5,
            SYO_NM2 = 6,
            SOUKO_CD = 7,
            SOUKO_NM = 8,
            LOT_NO = 9,
            LOT_RENBAN = 10,
            SYOHI_DATE = 11,
            TANKA_KB = 12,
            IRISU = 14,
            CASE_NUM = 15,
            CASE_TANI = 16,
            SU = 17,
            OMOSA = 18,
            OMOSATANI = 19,
            TANI = 20,
            GEN_TANKA = 21,
            GEN_KIN = 22,
            URI_TANKA = 23,
            URI_KIN = 24,
            COMMENT1 = 25,
            COMMENT2 = 26,
            CHECHK_MARK = 27,
            GEN_RECALC_FLG = 28,
            ZEI_KB = 29
        }

        #region "画面管理の制御"

        #region "各キー押下時のイベント処理("

        /// <summary>
        /// 検索一覧にて、キーダウン（共通処理）
        /// </summary>
        ///
        /// <param name="sender">イベントオブジェクト</param>
        /// <param name="e">イベント引数</param>
        ///
        /// <returns>
        /// True  = 処理完了
        /// False = 処理続行
        /// </returns>
        private bool FncItiranKeyDown(Object sender, KeyEventArgs e)
		{
            // エラー情報初期化
            string strErrMsg = "";

			// Every goto GoTo_EventEnd inside this try leaves through the finally block, so a
			// message that ChangeMenuEnabled wrote into strErrMsg is still shown before returning.
			try
			{
				// 他処理避
				if (CtlDef.GetCustomControlIsDroppedDown(sender))
				{
	                // While a custom control's list is dropped down, the method returns e.Handled
	                // untouched, so the arrow and Enter keys stay with the open list.
	                goto GoTo_EventEnd;
				}

				// Each branch acts only for one exact modifier combination: plain Enter and plain
				// arrows, or Ctrl alone with I, U or D; any other combination falls through with
				// e.Handled unchanged.
				switch (e.KeyCode) {
				//エンター
				case Keys.Return:
					if (!e.Control && !e.Alt && !e.Shift)
					{
                        // Only Enter calls CellUpdateFromEditor before searching; the arrow keys
                        // move without it.
                        this.CellUpdateFromEditor(null);

                        int intNextRow = 0, intNextCol = 0;
                        // SearchNextCell takes the sheet by ref, so it is passed through a local
                        // and whatever comes back is assigned to spd1_Main again.
                        FarPoint.Win.Spread.SheetView objSheet = spd1_Main;
						SpdComm2.SearchNextCell(ref m_SpdInfo, ref objSheet, m_curRow, m_curCol, SpdComm2.SearchDirection.NextEditableNoSkip, 
                                                ref intNextRow, ref intNextCol);
                        spd1_Main = objSheet;
						// When the search returns the current cell, for example when Enter is
						// pressed on the last editable cell, nothing moves and e.Handled stays
						// false so the key reaches normal processing.
						if ((intNextRow != m_curRow || intNextCol != m_curCol)) 
                        {
							// The editor is hidden before the active cell changes and shown again
							// on the new cell, because the editor follows m_curRow and m_curCol.
							e.Handled = true;

							HideEditor(true);

                            spd1_Main.SetActiveCell(intNextRow, intNextCol);
                            // Enter passes true as the last ShowEditor argument, while every arrow
                            // key passes false.
                            ShowEditor(intNextRow, intNextCol, true, true);
						}
					}
					break;

				//上
				case Keys.Up:
					if (!e.Control && !e.Alt && !e.Shift)
					{
						// On row 0 there is nowhere to go up, so the search is skipped and the key
						// is left unhandled.
						if (m_curRow == 0)
						{
                            goto GoTo_EventEnd;
						}

                        int intNextRow = 0, intNextCol = 0;
                        FarPoint.Win.Spread.SheetView objSheet = spd1_Main;
						SpdComm2.SearchNextCell(ref m_SpdInfo, ref objSheet, m_curRow, m_curCol, SpdComm2.SearchDirection.Up, 
                                                ref intNextRow, ref intNextCol);
                        spd1_Main = objSheet;
						if ((intNextRow != m_curRow || intNextCol != m_curCol)) 
                        {
							e.Handled = true;

							HideEditor(true);

                            spd1_Main.SetActiveCell(intNextRow, intNextCol);
                            ShowEditor(intNextRow, intNextCol, true, false);
						}
					}
					break;

				//下
				case Keys.Down:
					if (!e.Control && !e.Alt && !e.Shift)
					{
						// The last row index is RowCount - 1; pressing Down there skips the
						// search.
						if (m_curRow == spd1_Main.RowCount - 1)
						{
                            goto GoTo_EventEnd;
						}

                        int intNextRow = 0, intNextCol = 0;
                        FarPoint.Win.Spread.SheetView objSheet = spd1_Main;
						SpdComm2.SearchNextCell(ref m_SpdInfo, ref objSheet, m_curRow, m_curCol, SpdComm2.SearchDirection.Down, 
                                                ref intNextRow, ref intNextCol);
                        spd1_Main = objSheet;
						if ((intNextRow != m_curRow || intNextCol != m_curCol)) 
                        {
							e.Handled = true;

							HideEditor(true);

                            spd1_Main.SetActiveCell(intNextRow, intNextCol);
                            ShowEditor(intNextRow, intNextCol, true, false);
						}
					}
					break;

				//左
				case Keys.Left:
					if (!e.Control && !e.Alt && !e.Shift)
					{
						// Column 0 is the leftmost cell, so Left is not handled there.
						if (m_curCol == 0)
						{
                            goto GoTo_EventEnd;
						}

						//カーソルが左端にあれば移動可能、左端以外にあれば移動不可
						if (sender is GcTextBox) 
                        {
                            GcTextBox subtxtbox_ClkBackup = (GcTextBox)sender;

							// Left moves to another cell only when the box is read-only or the
							// caret is at position 0 with nothing selected. For example, with the
							// caret at 3 in "ABCD", the key stays in the box for caret movement.
							if (subtxtbox_ClkBackup.ReadOnly || (subtxtbox_ClkBackup.SelectionStart == 0 && subtxtbox_ClkBackup.SelectionLength == 0)) 
                            {

                            }
                            else 
                            {
								goto GoTo_EventEnd;
							}
						}
                        else if (sender is GcNumber) 
                        {
                            GcNumber subnumber_ClkBackup = (GcNumber)sender;

							// Uses the same rule as the text box, written as a negated test: an
							// editable number box with the caret past 0 or with a selection keeps
							// the key.
							if ( ! subnumber_ClkBackup.ReadOnly && ! (subnumber_ClkBackup.SelectionStart == 0 && subnumber_ClkBackup.SelectionLength == 0)) 
                            {
								goto GoTo_EventEnd;
							}
						}

                        int intNextRow = 0, intNextCol = 0;
                        FarPoint.Win.Spread.SheetView objSheet = spd1_Main;
						SpdComm2.SearchNextCell(ref m_SpdInfo, ref objSheet, m_curRow, m_curCol, SpdComm2.SearchDirection.Left, 
                                                ref intNextRow, ref intNextCol);
                        spd1_Main = objSheet;
						if ((intNextRow != m_curRow || intNextCol != m_curCol)) 
                        {
							e.Handled = true;

							HideEditor(true);

							spd1_Main.SetActiveCell(intNextRow, intNextCol);
							ShowEditor(intNextRow, intNextCol, true, false);
						}
					}
					break;

				//右
				case Keys.Right:
					if (!e.Control && !e.Alt && !e.Shift)
					{
						// ColCnt_Dsp - 1 is the rightmost displayed column, so Right is not
						// handled there.
						if (m_curCol == m_SpdInfo.ColCnt_Dsp - 1)
						{
                            goto GoTo_EventEnd;
						}

						//カーソルが右端にあれば移動可能、右端以外にあれば移動不可
						if (sender is GcTextBox) 
                        {
                            GcTextBox subtxtbox_ClkBackup = (GcTextBox)sender;
							
                            // Right leaves the box only at the end of the text. For "ABCD" that
                            // means SelectionStart 4 and SelectionLength 0; any earlier caret
                            // position or any selection keeps the key in the box.
                            if (subtxtbox_ClkBackup.ReadOnly || (subtxtbox_ClkBackup.SelectionStart == subtxtbox_ClkBackup.Text.Length && subtxtbox_ClkBackup.SelectionLength == 0)) 
                            {
							} 
                            else 
                            {
								goto GoTo_EventEnd;
							}
						}
                        else if (sender is GcNumber) 
                        {
                            GcNumber subnumber_ClkBackup = (GcNumber)sender;

							if (subnumber_ClkBackup.ReadOnly || (subnumber_ClkBackup.SelectionStart == subnumber_ClkBackup.Text.Length && subnumber_ClkBackup.SelectionLength == 0)) 
                            {
							} 
                            else 
                            {
                                goto GoTo_EventEnd;
							}
						}
                        else if (sender is GcComboBox)
                        {
                            GcComboBox subcombo_ClkBackup = (GcComboBox)sender;

                            // Only the combo named cboEditor_Bikou gets the caret-at-end test; any
                            // other combo moves right at once.
                            if ((subcombo_ClkBackup.Name == "cboEditor_Bikou")
								&& ! subcombo_ClkBackup.ReadOnly && ! (subcombo_ClkBackup.SelectionStart == subcombo_ClkBackup.Text.Length && subcombo_ClkBackup.SelectionLength == 0)) 
                            {
								goto GoTo_EventEnd;
							}
						}

                        int intNextRow = 0, intNextCol = 0;
                        FarPoint.Win.Spread.SheetView objSheet = spd1_Main;
						SpdComm2.SearchNextCell(ref m_SpdInfo, ref objSheet, m_curRow, m_curCol, SpdComm2.SearchDirection.Right, 
                                                ref intNextRow, ref intNextCol);
                        spd1_Main = objSheet;
						if ((intNextRow != m_curRow || intNextCol != m_curCol)) 
                        {
							e.Handled = true;

							HideEditor(true);

							spd1_Main.SetActiveCell(intNextRow, intNextCol);
							ShowEditor(intNextRow, intNextCol, true, false);
						}
					}
					break;

				//I
				case Keys.I:
					if (e.Control && !e.Alt && !e.Shift)
					{
						e.Handled = true;

						// ChangeMenuEnabled refreshes the row menus for the current row first, so
						// the Enabled test below reflects that row; a nonzero result stops the
						// shortcut.
						if (this.ChangeMenuEnabled(m_curRow, ref strErrMsg) != 0)
						{
                            goto GoTo_EventEnd;
						}
						if (this.mnuRowIns.Enabled)
						{
							// The shortcut runs the same handler as the menu item, passing null
							// event arguments.
							this.mnuRowIns_Click(this.mnuRowIns, null);
						}
					}
					break;

				//U
				case Keys.U:
					if (e.Control && !e.Alt && !e.Shift)
					{
						e.Handled = true;

                        // Ctrl+U follows the same refresh-then-check order as Ctrl+I, this time
                        // for the row-up menu.
                        if (this.ChangeMenuEnabled(m_curRow, ref strErrMsg) != 0)
						{
                            goto GoTo_EventEnd;
						}
						if (this.mnuRowUp.Enabled)
						{
							this.mnuRowUp_Click(this.mnuRowUp, null);
						}
					}
					break;

				//D
				case Keys.D:
					if (e.Control && !e.Alt && !e.Shift)
					{
						e.Handled = true;

                        // Ctrl+D follows the same order for the row-down menu.
                        if (this.ChangeMenuEnabled(m_curRow, ref strErrMsg) != 0)
						{
                            goto GoTo_EventEnd;
						}
						if (this.mnuRowDown.Enabled)
						{
							this.mnuRowDown_Click(this.mnuRowDown, null);
						}
					}
					break;
				}
				// Leaves through the finally block to the shared return, so normal exit and early
				// exits end the same way.
				goto GoTo_EventEnd;
			}
			catch (Exception ex)
			{
				//エラー時
                System.Diagnostics.StackFrame objFrame = new System.Diagnostics.StackTrace().GetFrame(0);
                // GetFrame(0) of a new StackTrace is this method itself, so the message carries
                // the exception text plus this class and method name.
                strErrMsg = ex.Message + "\r\n\r\n" + objFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objFrame.GetMethod().Name;
			}
			finally
			{
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
			}

        // The catch does not rethrow, so the exception path also reaches this label and returns
        // the current e.Handled.
        GoTo_EventEnd:

            return e.Handled;
        }

        #endregion "各キー押下時のイベント処理)"

        #region "部品の使い方説明境"

        /// <summary>
        /// 明細行とコントロールが同一行にあるときに表示する部品の使い方説明
        /// </summary>
        /// 
        /// <param name="PI_CtrlName">部品に(ByVal sender as Object)＝(ByVal sender As Object)を渡す</param>
        /// 
        /// <remarks>
        /// 使い方説明を追加で表示したい場合、ここに追加する
        /// </remarks>
        private void ShowSetumei(string PI_CtrlName, int PI_Row = -1, int PI_Col = -1)
		{
			// Set only by GetSpdFldIdx in the grid branch; the header cases never read it.
			int intFldIdx = 0;

            // The label is cleared first, so a name or field with no matching case, or a case
            // gated off by a setting, leaves it blank.
            lblSetumei.Text = "";

            // Each header control or function-key button is recognised by its control name; any
            // other name is treated as a grid cell.
            switch (PI_CtrlName) 
            {
				case "txtDenNo":
					lblSetumei.Text = "【伝票No】新規時は自動採番されます。修正・削除時は対象の伝票Noを入力します";
					break;

				case "txtJyuNo":
					lblSetumei.Text = "【受注No】新規時のみ入力可能です。受注伝票からのリレー入力の場合に入力します。伝票登録後の変更はできません";
					break;

				case "txtTokskCd":
					lblSetumei.Text = "【得意先コード】新規時のみ必須項目です。伝票登録後の変更はできません";
					break;

				case "txtTokskNm1":
				// Paired controls share one message by stacking their case labels.
				case "txtTokskNm2":
					lblSetumei.Text = "【得意先名１～２】得意先コード入力時にマスタの内容で自動設定されます。伝票削除時以外は訂正入力も可能です";
					break;

				case "cboTaxProcFl":
					lblSetumei.Text = "【税処理区分】新規時のみ選択可能です";
					break;

				case "chkKeijoFl":
					lblSetumei.Text = "【売上計上】チェックONで売上として計上されます";
					break;

				case "txtDenYmd":
					lblSetumei.Text = "【売上日】必須項目です";
					break;

				case "txtSimeYmd":
					lblSetumei.Text = "【請求締日】売上日に応じて自動設定されます。必須項目です";
					break;

				case "txtHaitYmd":
					lblSetumei.Text = "【出庫日】売上日以降の日付のみ入力可能です";
					break;

				case "txtTanCd":
					lblSetumei.Text = "【担当者】新規時は運用設定により得意先の担当者か、ログオン担当者の何れかが初期設定されます。必須項目です";
					break;

				case "txtGotantou":
					lblSetumei.Text = "【ご担当者名】先方(得意先)の担当者の名前を入力します";
					break;

				case "txtNounyuCd":
					lblSetumei.Text = "【納入先コード】任意項目です";
					break;

				case "txtNounyuNm1":
				case "txtNounyuNm2":
					lblSetumei.Text = "【納入先名１～２】納入先コード入力時にマスタの内容で自動設定されます";
					break;

				case "txtPostNo":
					lblSetumei.Text = "【納入先〒】納入先コード入力時にマスタの内容で自動設定されます";
					break;

				case "txtAdr1":
				case "txtAdr2":
					lblSetumei.Text = "【納入先住所１～２】納入先コード入力時にマスタの内容で自動設定されます";
					break;

				case "txtTelNo":
					lblSetumei.Text = "【納入先TEL】納入先コード入力時にマスタの内容で自動設定されます";
					break;

				case "txtFaxNo":
					lblSetumei.Text = "【納入先FAX】納入先コード入力時にマスタの内容で自動設定されます";
					break;

				case "txtTikuCd":
					lblSetumei.Text = "【地区】新規時は運用設定により得意先の地区が初期設定されます";
					break;

				case "txtTokskTno":
					lblSetumei.Text = "【先方注文No】先方(得意先)側で管理している注文番号を入力します";
					break;

				case "txtKenmei":
					lblSetumei.Text = "【件名】入力しておくことで伝票検索時の条件にして絞り込むことができます";
					break;

				case "txtTekiCd":
					lblSetumei.Text = "【摘要コード】事前に摘要マスタで登録しておいたコードを入力することで摘要文の入力の手間を省きます";
					break;

				case "txtTekiNm1":
				case "txtTekiNm2":
					lblSetumei.Text = "【摘要名】摘要コード入力時にマスタの内容で自動設定されます。納品書の備考欄に印字されます。";
					break;

				case "pnlGenkakeFl":
					lblSetumei.Text = "【現掛区分】変更すると、明細の伝区が対応するものに置き換わります";
					break;

				case "btnMemo":
					lblSetumei.Text = "【メモ】メモ入力用の小画面が表示されます";
					break;

				case "txtZeiSum":
					lblSetumei.Text = "【内/外税計】伝票毎消費税額が自動計算されます。伝票外税の場合のみ訂正入力可能です";
					break;

				case "txtNebiki":
					lblSetumei.Text = "【値引き】伝票合計額に対しての値引きを入力できます。";
					break;

				case "btnF5":
					lblSetumei.Text = "【更新】伝票の新規登録 / 伝票の修正更新 / 伝票の削除 を行います。最終的にこのボタンを押さない限り、システムには反映されません";
					break;

				case "btnF6":
					lblSetumei.Text = "【取消】入力/変更内容を破棄して伝票指定に戻ります";
					break;

				case "btnF7":
					lblSetumei.Text = "【新規】新たな伝票を入力するためのモードに移行します";
					break;

				case "btnF8":
					lblSetumei.Text = "【修正】既存の伝票を修正するためのモードに移行します";
					break;

				case "btnF9":
					lblSetumei.Text = "【削除】既存の伝票を削除するためのモードに移行します";
					break;

				case "btnF10":
					lblSetumei.Text = "【複写】この伝票をコピーして新規伝票の入力作業を行います";
					break;

				case "btnF11":
					lblSetumei.Text = "【明細拡大】基本情報を小さくして明細情報を広げます";
					break;

				case "btnF12":
					lblSetumei.Text = "【終了】入力/変更内容を破棄してこの画面を終了します";
					break;

				default:
                    //明細行
                    int intSubIdx = 0;
                    // PI_Row and PI_Col identify the cell; they default to -1 when a caller passes
                    // only a name.
                    SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref intFldIdx, ref intSubIdx);
                    // The raw field index is cast to SetumeiFld, so the enum values have to match
                    // the grid's field order.
                    switch ((SetumeiFld)intFldIdx) {
						case SetumeiFld.del_FLG:
							lblSetumei.Text = "【行削除】この行を削除する場合はチェックをつけて下さい";
							break;

						case SetumeiFld.JYU_NO:
							lblSetumei.Text = "【(明細)受注No＆受注行No】明細ごとに異なる受注伝票からのリレー入力を行う場合に入力します。F4(space)=受注明細検索画面";
							break;

						case SetumeiFld.MOT_DEN_KB:
							lblSetumei.Text = "【伝区】リストから選択して下さい";
							break;

						case SetumeiFld.SYO_CD:
							lblSetumei.Text = "【商品コード】摘要以外の伝区で必須入力です。入力することで他の項目を入力できるようになります";
							break;

						case SetumeiFld.SYO_NM1:
							lblSetumei.Text = "【品名】商品コード入力時にマスタの品名１が自動設定されます";
							break;

						case SetumeiFld.SYO_NM2:
							lblSetumei.Text = "【型番・規格】商品コード入力時にマスタの品名２が自動設定されます";
							break;

						case SetumeiFld.SOUKO_CD:
						case SetumeiFld.SOUKO_NM:
							// Warehouse help appears only when the warehouse option is Ari;
							// otherwise the label stays empty for both warehouse columns.
							if (FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari) {
								lblSetumei.Text = "【倉庫】商品コード入力時に伝票の事業所と同じ事業所の倉庫が設定されます。対象の倉庫がない場合は商品マスタの事業所が設定されます";
							}
							break;

						case SetumeiFld.LOT_NO:
							lblSetumei.Text = "【LOTNo】ロット管理商品の場合に入力します。F3=在庫数量0以下の過去履歴用ﾛｯﾄ在庫一覧表を表示します。";
							break;

						case SetumeiFld.LOT_RENBAN:
							lblSetumei.Text = "【LOT連番】LOTNo入力時に自動表示されます";
							break;

						case SetumeiFld.SYOHI_DATE:
							lblSetumei.Text = "【賞味期限】LOTNo入力時に自動表示されます";
							break;

						case SetumeiFld.IRISU:
							// Pack-quantity help appears only when the pack and case option is
							// Ari; the two case columns below use the same gate.
							if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari) {
								lblSetumei.Text = "【入数】商品コード入力時にマスタの標準入数が自動設定されます";
							}
							break;

						case SetumeiFld.CASE_NUM:
							if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari) {
								lblSetumei.Text = "【ケース数】商品コード入力時に1が自動設定されます";
							}
							break;

						case SetumeiFld.CASE_TANI:
							if (FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari) {
								lblSetumei.Text = "【ケース単位】商品コード入力時にマスタのケース単位が自動表示されます";
							}
							break;

						case SetumeiFld.TANKA_KB:
							// The code digits are built at run time from the genmTankaFl values,
							// so the help text always shows the numbers the enum currently holds.
							lblSetumei.Text = "【単価区分】" + ((int)FKDef.genmTankaFl.parSur).ToString() + "=数量×単価、" + ((int)FKDef.genmTankaFl.parCase).ToString() + "=ケース×単価、" + ((int)FKDef.genmTankaFl.parJur).ToString() + "=重量×単価のいずれかを指定できます。この指定に応じて売上金額が自動計算されます";
							break;

						case SetumeiFld.OMOSA:
							lblSetumei.Text = "【売上重量】重量を入力した場合は、金額計算が重量×単価となります";
							break;

						case SetumeiFld.OMOSATANI:
							lblSetumei.Text = "【重量単位】商品コード入力時にマスタの重量単位が自動表示されます";
							break;

						case SetumeiFld.SU:
							lblSetumei.Text = "【売上数量】入力すると原価および金額が自動的に再計算されます";
							break;

						case SetumeiFld.TANI:
							lblSetumei.Text = "【単位】商品コード入力時にマスタの単位が自動設定されます";
							break;

						case SetumeiFld.GEN_TANKA:
							lblSetumei.Text = "【売上原単価】商品コード入力時にマスタの原価計算法に応じて自動設定されます";
							break;

						case SetumeiFld.GEN_KIN:
							lblSetumei.Text = "【売上原価】自動的に計算されますので基本的には入力不要です";
							break;

						case SetumeiFld.URI_TANKA:
							lblSetumei.Text = "【売上単価】商品コード入力時に運用設定や得意先の単価種類などに応じて自動設定されます。F3=売上単価履歴画面、F4(space)=売上単価計算画面";
							break;

						case SetumeiFld.URI_KIN:
							lblSetumei.Text = "【売上金額】自動的に計算されますので基本的には入力不要です";
							break;

						case SetumeiFld.COMMENT1:
							lblSetumei.Text = "【備考１】この明細に関するコメント等を入力します。納品書の摘要上段に印字されます。";
							break;

						case SetumeiFld.COMMENT2:
							lblSetumei.Text = "【備考２】この明細に関するコメント等を入力します。納品書の摘要下段に印字されます。";
							break;

						case SetumeiFld.CHECHK_MARK:
							lblSetumei.Text = "【チェックマーク】付箋代わりとして利用します";
							break;

						case SetumeiFld.GEN_RECALC_FLG:
							lblSetumei.Text = "【売上原価再計算不要フラグ】チェックＯＮの場合、当該明細行は売上原価再計算の対象外となります。";
							break;

						case SetumeiFld.ZEI_KB:
							lblSetumei.Text = "【課税区分】商品コード入力時にマスタの売上用課税区分が自動設定されます";
							break;
					}
					break;
			}
		}

		#endregion "部品の使い方説明)"

		#region "画面モードの制御"

		/// <summary>
		/// サブ(新規(検索))
		/// </summary>
		private void SubModeAdd_1()
		{
			// エラー情報初期化
			string strErrMsg = "";
            // The focus target is chosen inside the try block and applied in the finally block, so
            // a failure before it is chosen falls back to the next control after pnlKey.
            Control objCtrlFocus = null;

            try
            {
				// Fills m_Saiban with the numbering method, the next slip number and its range. On
				// a nonzero result the method returns without changing mode, but the finally block
				// still shows the form, sets focus and reports strErrMsg.
				if (FK01.FK01_GetSaiban(false, "5", this.m_KjnDate.DefaultDenYmd, ref this.m_Saiban.SAIBANHOU, ref this.m_Saiban.DATA_NO, ref this.m_Saiban.DEN_NO, ref strErrMsg, ref this.m_Saiban.MIN_NO, ref this.m_Saiban.MAX_NO) != 0) {
					return;
				}

				string strDenNo;
				// With manual numbering the slip number box is left blank and focused; with
				// automatic numbering the fetched number is shown and focus moves on.
				if (this.m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku)
				{
					//入力の場合はクリア
					strDenNo = "";
					objCtrlFocus = this.txtDenNo;
				}
				else
				{
					//採番の場合は取得した番号を表示
					strDenNo = ((m_Saiban.DEN_NO)).ToString();
					// Focus goes to the order number only when the order-number option is on and
					// the box is a tab stop; otherwise it goes to the customer code.
					if (FK01.gkinoURI_USE_JYUNO && this.txtJyuNo.TabStop)
					{
						//受注Noを使用する場合はフォーカスを受注Noに
						objCtrlFocus = this.txtJyuNo;
					}
					else
					{
						//受注Noを使用しない場合はフォーカスを得意先コードに
						objCtrlFocus = this.txtTokskCd;
					}
				}

				//Targetデータの初期化
				this.m_Target.Initialize();
				//表示領域への表示
				this.txtDenNo.Text = strDenNo;
				// Modified is reset right after each assignment, so the value set here is not
				// counted as a user change.
				this.txtDenNo.Modified = false;
				this.txtJyuNo.Text = "";
				this.txtJyuNo.Modified = false;
				this.txtTokskCd.Text = "";
				this.txtTokskCd.Modified = false;

				// Customer, closing-date check and related state are cleared with the header
				// fields, so nothing from the previous slip carries over.
				this.m_Toksk.Initialize();
				this.m_SimeYmdChkArgs.Initialize();
				this.m_Seqsk.Initialize();
				this.m_sKaisyuCd = "";

                this.txtTokskNm1.Text = "";
				this.txtTokskNm2.Text = "";
				// A new slip starts with the SeiqSoto tax-processing choice.
				this.SetSelectedIndex_CboTaxProcFl(FKDef.genmTaxProcFl.SeiqSoto);

                // The mode change comes last, after every field has been reset for the new slip.
                this.SubChangeMode(MyMode.Add_1);
			}
			catch (Exception ex)
			{
				//エラー時
				System.Diagnostics.StackFrame objFrame = new System.Diagnostics.StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + objFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objFrame.GetMethod().Name;
			}
			finally
			{
                //フォーカス設定
                try
                {
                    // The form is shown before Focus is called, because a WinForms control on a
                    // hidden form cannot take focus.
                    this.Show();

                    // A disabled or missing target falls back to SetFocusToNextControl starting
                    // from pnlKey.
                    if (objCtrlFocus != null && objCtrlFocus.Enabled)
                    {
                        objCtrlFocus.Focus();
                    }
                    else
                    {
                        // Errors during focus handling are swallowed by the empty catch below, so
                        // the error message can still be shown.
                        Com09.SetFocusToNextControl(this, this.pnlKey, true, true, true);
                    }

                    objCtrlFocus = null;
                }
                catch (Exception)
                {
                }

                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
			}
		}

		/// <summary>
		/// サブ(修正(検索),削除(検索))
		/// </summary>
		/// 
		/// <param name="PI_Mode">モード</param>
		private void SubModeEdit_1(MyMode PI_Mode)
		{
			//エラー情報初期化
			string strErrMsg = "";
            Control objCtrlFocus = null;

			try
			{
				// Moving between Edit_1 and Delete_1 keeps the header as it is, so a slip number
				// typed in edit search is still there in delete search; entering from any other
				// mode clears everything.
				if (this.m_Mode != MyMode.Edit_1 && this.m_Mode != MyMode.Delete_1)
				{
					//Targetデータの初期化
					this.m_Target.Initialize();
					//表示領域から初期化
					this.txtDenNo.Text = "";
					this.txtDenNo.Modified = false;
					this.txtJyuNo.Text = "";
					this.txtJyuNo.Modified = false;
					this.txtTokskCd.Text = "";
					this.txtTokskCd.Modified = false;

					this.m_Toksk.Initialize();
					this.m_SimeYmdChkArgs.Initialize();
					this.m_Seqsk.Initialize();
					this.m_sKaisyuCd = "";

					this.txtTokskNm1.Text = "";
					this.txtTokskNm2.Text = "";
					// The reset uses the same tax default as new mode.
					this.SetSelectedIndex_CboTaxProcFl(FKDef.genmTaxProcFl.SeiqSoto);
				}

                // フォーカス設定
                objCtrlFocus = this.txtDenNo;

				//モードの変更
                this.SubChangeMode(PI_Mode);
			}
			catch (Exception ex)
			{
				//エラー時
				System.Diagnostics.StackFrame objFrame = new System.Diagnostics.StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + objFrame.GetMethod().ReflectedType.ToString() + "\r\n" + objFrame.GetMethod().Name;
			}
			finally
			{
                //フォーカス設定
                try
                {
                    // Follows the same show-then-focus order and fallback as SubModeAdd_1.
                    this.Show();

                    if (objCtrlFocus != null && objCtrlFocus.Enabled)
                    {
                        objCtrlFocus.Focus();
                    }
                    else
                    {
                        Com09.SetFocusToNextControl(this, this.pnlKey, true, true, true);
                    }

                    objCtrlFocus = null;
                }
                catch (Exception)
                {
                }

                // Only an error raised in the try block reaches this message; focus errors are
                // dropped above.
                if (strErrMsg != "")
                {
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
			}
		}

		#endregion "画面モードの制御)"

		#endregion "画面管理の制御)"

	}

}

/*
 * Handles keys in the detail grid's editors, plus the help text and the start of new and edit
 * modes. FncItiranKeyDown commits on Enter, moves between cells with the arrow keys through
 * SpdComm2.SearchNextCell, and maps Ctrl+I, Ctrl+U and Ctrl+D to the row menu handlers; it returns
 * e.Handled. ShowSetumei fills lblSetumei for a named control or, failing that, for the grid
 * column at PI_Row/PI_Col. SubModeAdd_1 gets a number and resets the key fields before switching
 * to Add_1. SubModeEdit_1 resets them only when coming from another mode.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using GrapeCity.Win.Editors;

namespace MiteRio
{
    public partial class FRM_D06_001 : FRM_COM01_001
    {

        #region イベントハンドラ(イベント系の引数e変更に関する情報 ※引数senderを含む ※処理概要、特に更新条件とか更新内容)

        /// <summary>
        /// コントロールのKeyDownイベントハンドラ
        /// </summary>
        private bool FncItiranKeyDown(object sender, KeyEventArgs e)
        {
            // OUTパラメータ
            int iRow = default, iCol = default;
            // エラーメッセージ
            var strMsg = "";
            try
            {
                // While a custom combo's list is open, the key belongs to the list, and no cell
                // move or shortcut runs.
                if (CtlDef.GetCustomControlIsDroppedDown(sender))
                {
                    return e.Handled; // ドロップダウンリスト表示中のコンボの場合 -> 確定操作なし
                }

                // Only unmodified Enter and arrows, and Ctrl alone with I, U or D, are acted on;
                // every other key falls through with e.Handled unchanged.
                switch (e.KeyCode)
                {
                    // Enter with Ctrl, Alt or Shift does nothing here and stays unhandled.
                    case Keys.Return: // [Enter] 入力確定
                        {
                            if (!e.Control && !e.Alt && !e.Shift) // [Enter]
                            {
                                // Runs before the search, while m_curRow and m_curCol still point
                                // at the cell being left.
                                CellUpdateFromEditor(null);
                                {
                                    // spd1_Main goes through a local and is written back after the
                                    // call, so whatever SearchNextCell leaves in the ref argument
                                    // is stored in the field.
                                    ref var withBlock = ref m_SpdInfo;
                                    var argspd = spd1_Main;
                                    // NextEditableNoSkip is used only for Enter; the arrow keys
                                    // search Up, Down, Left or Right.
                                    SpdComm2.SearchNextCell(ref withBlock, ref argspd, m_curRow, m_curCol, SpdComm2.SearchDirection.NextEditableNoSkip, ref iRow, ref iCol);
                                    spd1_Main = argspd;
                                }

                                // SearchNextCell handing back the current cell means there is no
                                // target, and the key is left unhandled.
                                if (iRow == m_curRow && iCol == m_curCol)
                                {
                                    return e.Handled; // 検索しても次のセルが見つからない場合 -> 確定操作なし
                                }

                                e.Handled = true; // [Enter] キーによってフォーカスが別のセルに移動することに対する抑止

                                // The editor is hidden before the active cell changes and shown
                                // again on the new cell; Enter passes true as ShowEditor's last
                                // argument, and the arrow keys pass false.
                                HideEditor(true);
                                spd1_Main.SetActiveCell(iRow, iCol);
                                ShowEditor(iRow, iCol, true, true);
                            }

                            break;
                        }

                    case Keys.Up: // [↑]
                        {
                            if (!e.Control && !e.Alt && !e.Shift) // [↑]
                            {
                                // Row 0 has nothing above it, so the search is skipped and the key
                                // stays unhandled.
                                if (m_curRow == 0)
                                {
                                    return e.Handled; // 上矢印キーで検索しなくていい場合 -> 確定操作なし
                                }
                                {
                                    ref var withBlock1 = ref m_SpdInfo;
                                    var argspd1 = spd1_Main;
                                    SpdComm2.SearchNextCell(ref withBlock1, ref argspd1, m_curRow, m_curCol, SpdComm2.SearchDirection.Up, ref iRow, ref iCol);
                                    spd1_Main = argspd1;
                                }

                                if (iRow == m_curRow && iCol == m_curCol)
                                {
                                    return e.Handled; // 検索しても次のセルが見つからない場合 -> 確定操作なし
                                }

                                e.Handled = true; // [↑] キーによってフォーカスが別のセルに移動することに対する抑止

                                // As with Enter, the editor is hidden, the found cell made active
                                // and the editor shown there.
                                HideEditor(true);
                                spd1_Main.SetActiveCell(iRow, iCol);
                                ShowEditor(iRow, iCol, true, false);
                            }

                            break;
                        }

                    case Keys.Down: // [↓]
                        {
                            if (!e.Control && !e.Alt && !e.Shift) // [↓]
                            {
                                // The last row is handled the same way: with RowCount 10, m_curRow
                                // 9 returns at once.
                                if (m_curRow == spd1_Main.RowCount - 1)
                                {
                                    return e.Handled;  // 下矢印キーで検索しなくていい場合 -> 確定操作なし
                                }
                                {
                                    ref var withBlock2 = ref m_SpdInfo;
                                    var argspd2 = spd1_Main;
                                    SpdComm2.SearchNextCell(ref withBlock2, ref argspd2, m_curRow, m_curCol, SpdComm2.SearchDirection.Down, ref iRow, ref iCol);
                                    spd1_Main = argspd2;
                                }

                                if (iRow == m_curRow && iCol == m_curCol)
                                {
                                    return e.Handled; // 検索しても次のセルが見つからない場合 -> 確定操作なし
                                }

                                e.Handled = true; // [↓] キーによってフォーカスが別のセルに移動することに対する抑止

                                HideEditor(true);
                                spd1_Main.SetActiveCell(iRow, iCol);
                                ShowEditor(iRow, iCol, true, false);
                            }

                            break;
                        }

                    case Keys.Left: // [←]
                        {
                            if (!e.Control && !e.Alt && !e.Shift) // [←]
                            {
                                // Column 0 returns at once without a search.
                                if (m_curCol == 0)
                                {
                                    return e.Handled; // 左矢印キーで検索しなくていい場合 -> 確定操作なし
                                }

                                // A text editor keeps Left for caret movement unless it is
                                // read-only or the caret is at position 0 with no selection; e.g.
                                // with the caret at 2 in "abc" it returns with e.Handled false,
                                // and the caret moves inside the box.
                                if (sender is GcTextBox)
                                {
                                    var ctlTextBox = (GcTextBox)sender;
                                    if (!(ctlTextBox.ReadOnly || ctlTextBox.SelectionStart == 0 & ctlTextBox.SelectionLength == 0))
                                    {
                                        return e.Handled; // [←] キーによってフォーカスが別のセルに移動することに対する抑止
                                    }
                                }
                                else if (sender is GcNumber)
                                {
                                    // Numeric editors follow the same rule; any other editor type
                                    // goes straight to the search.
                                    var ctlNumeric = (GcNumber)sender;
                                    if (!ctlNumeric.ReadOnly && !(ctlNumeric.SelectionStart == 0 & ctlNumeric.SelectionLength == 0))
                                    {
                                        return e.Handled; // [←] キーによってフォーカスが別のセルに移動することに対する抑止
                                    }
                                }

                                {
                                    ref var withBlock3 = ref m_SpdInfo;
                                    var argspd3 = spd1_Main;
                                    SpdComm2.SearchNextCell(ref withBlock3, ref argspd3, m_curRow, m_curCol, SpdComm2.SearchDirection.Left, ref iRow, ref iCol);
                                    spd1_Main = argspd3;
                                }

                                if (iRow == m_curRow && iCol == m_curCol)
                                {
                                    return e.Handled; // 検索しても次のセルが見つからない場合 -> 確定操作なし
                                }

                                e.Handled = true; // [←] キーによってフォーカスが別のセルに移動することに対する抑止

                                HideEditor(true);
                                spd1_Main.SetActiveCell(iRow, iCol);
                                ShowEditor(iRow, iCol, true, false);
                            }

                            break;
                        }

                    case Keys.Right: // [→]
                        {
                            if (!e.Control && !e.Alt && !e.Shift) // [→]
                            {
                                // The last displayed column is ColCnt_Dsp - 1; with 12 displayed
                                // columns, index 11 returns at once.
                                if (m_curCol == m_SpdInfo.ColCnt_Dsp - 1)
                                {
                                    return e.Handled;  // 右矢印キーで検索しなくていい場合 -> 確定操作なし
                                }

                                // まずは カーソル右移動キーを押した時点で、セル内で最右位置にいた場合のみ 右隣のセルへ出れる仕様にしたい
                                if (sender is GcTextBox)
                                {
                                    var ctlTextBox = (GcTextBox)sender;
                                    // Right leaves a text editor only when it is read-only or the
                                    // caret is at the end with no selection, e.g. SelectionStart 3
                                    // in "abc".
                                    if (!(ctlTextBox.ReadOnly || ctlTextBox.SelectionStart == ctlTextBox.Text.Length & ctlTextBox.SelectionLength == 0))
                                    {
                                        return e.Handled; // [→] キーによってフォーカスが別のセルに移動することに対する抑止
                                    }
                                }
                                else if (sender is GcNumber)
                                {
                                    var ctlNumeric = (GcNumber)sender;
                                    // Numeric editors use the same end-of-text rule.
                                    if (!(ctlNumeric.ReadOnly || ctlNumeric.SelectionStart == ctlNumeric.Text.Length & ctlNumeric.SelectionLength == 0))
                                    {
                                        return e.Handled; // [→] キーによってフォーカスが別のセルに移動することに対する抑止
                                    }
                                }
                                else if (sender is GcComboBox)
                                {
                                    // 備考区分コンボの場合
                                    var cboCombo = (GcComboBox)sender;
                                    // Only the remarks combo (cboEditor_Bikou, matched by Name in
                                    // binary compare) gets the caret rule; any other combo moves
                                    // to the next cell at once.
                                    if (Operators.CompareString(cboCombo.Name, cboEditor_Bikou.Name, false) == 0 && (!cboCombo.ReadOnly && !(cboCombo.SelectionStart == cboCombo.Text.Length & cboCombo.SelectionLength == 0)))
                                    {
                                        return e.Handled; // [→] キーによってフォーカスが別のセルに移動することに対する抑止
                                    }
                                }

                                {
                                    ref var withBlock4 = ref m_SpdInfo;
                                    var argspd4 = spd1_Main;
                                    SpdComm2.SearchNextCell(ref withBlock4, ref argspd4, m_curRow, m_curCol, SpdComm2.SearchDirection.Right, ref iRow, ref iCol);
                                    spd1_Main = argspd4;
                                }

                                if (iRow == m_curRow && iCol == m_curCol)
                                {
                                    return e.Handled; // 検索しても次のセルが見つからない場合 -> 確定操作なし
                                }

                                e.Handled = true; // [→] キーによってフォーカスが別のセルに移動することに対する抑止

                                HideEditor(true);
                                spd1_Main.SetActiveCell(iRow, iCol);
                                ShowEditor(iRow, iCol, true, false);
                            }

                            break;
                        }

                    case Keys.I:
                        {
                            // Ctrl alone; e.Handled is set before the checks, so the shortcut is
                            // used up even when the row cannot take it.
                            if (e.Control && !e.Alt && !e.Shift) // [Ctrl]+[I]
                            {
                                // 行挿入
                                e.Handled = true;
                                // ChangeMenuEnabled resets the menu state for the current row; on
                                // a non-zero result this returns, and any message left in strMsg
                                // is shown by the finally block.
                                if (ChangeMenuEnabled(m_curRow, ref strMsg) != 0)
                                {
                                    return e.Handled;
                                }

                                // The handler runs only if the item is enabled for this row, and
                                // gets the menu item as sender and null event arguments.
                                if (mnuRowIns.Enabled)
                                {
                                    mnuRowIns_Click(mnuRowIns, null);
                                }
                            }

                            break;
                        }

                    case Keys.U:
                        {
                            if (e.Control && !e.Alt && !e.Shift) // [Ctrl]+[U]
                            {
                                // 行を上へ移動
                                e.Handled = true;
                                if (ChangeMenuEnabled(m_curRow, ref strMsg) != 0)
                                {
                                    return e.Handled;
                                }

                                // Same flow as Ctrl+I, through mnuRowUp.
                                if (mnuRowUp.Enabled)
                                {
                                    mnuRowUp_Click(mnuRowUp, null);
                                }
                            }

                            break;
                        }

                    case Keys.D:
                        {
                            if (e.Control && !e.Alt && !e.Shift) // [Ctrl]+[D]
                            {
                                // 行を下へ移動
                                e.Handled = true;
                                if (ChangeMenuEnabled(m_curRow, ref strMsg) != 0)
                                {
                                    return e.Handled;
                                }

                                // Same flow as Ctrl+I, through mnuRowDown.
                                if (mnuRowDown.Enabled)
                                {
                                    mnuRowDown_Click(mnuRowDown, null);
                                }
                            }

                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                // The error is recorded in ProjectData and cleared at once; from here on only
                // strMsg carries it.
                ProjectData.SetProjectError(ex);
                var exa = ex;
                // StackFrame(0) is this method, so the message names FncItiranKeyDown and its
                // class.
                var TrcInf = new StackFrame(0);
                strMsg = exa.Message + Constants.vbCrLf + Constants.vbCrLf + TrcInf.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + TrcInf.GetMethod().Name;
                ProjectData.ClearProjectError();
            }

            finally
            {
                // This is the single display point for a message left in strMsg by
                // ChangeMenuEnabled or by the catch.
                if ((strMsg ?? "") != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            // After an exception, e.Handled holds whatever was set before the throw.
            return e.Handled;
        }

        #endregion イベントハンドラ(イベント系の引数e変更に関する情報 ※引数senderを含む ※処理概要、特に更新条件とか更新内容)

        #region 内部メソッド

        /// <summary>
        /// Texts are picked by control Name; PI_Row and PI_Col matter only when no named control
        /// matches and the grid column is looked up.
        /// </summary>
        private void ShowSetumei(string PI_CtrlName, int PI_Row = -1, int PI_Col = -1)
        {
            int iIdx = default, iDsp = default;
            // Cleared first, so a grid column with no case, or a feature switched off, leaves the
            // strip empty.
            lblSetumei.Text = "";
            // A null name is matched as an empty string.
            switch (PI_CtrlName ?? "")
            {
                // Each guard compares with the control's current Name at run time, so renaming a
                // control in the designer keeps its text linked.
                case var name when name == txtJyuNo.Name:
                    {
                        // 受注No
                        lblSetumei.Text = "【受注No】採番方法が「手入力」の場合は新規時は入力必須です。「手入力」以外は新規時は自動採番されます。修正・削除時は対象の受注Noを入力します";
                        break;
                    }

                case var name when name == txtMitNo.Name:
                    {
                        // 見積No
                        lblSetumei.Text = "【見積No】新規時のみ入力可能です。見積伝票からのリレー入力の場合に入力します。伝票登録後の変更はできません";
                        break;
                    }

                case var name when name == txtTokskCd.Name:
                    {
                        // 得意先
                        lblSetumei.Text = "【得意先コード】新規時のみ必須項目です。伝票登録後の変更はできません";
                        break;
                    }

                // Both name fields share one text; delivery names, addresses and description names
                // are paired the same way.
                case var name when name == txtTokskNm1.Name || name == txtTokskNm2.Name:
                    {
                        // 得意先名
                        lblSetumei.Text = "【得意先名１～２】得意先コード入力時にマスタの内容で自動設定されます。伝票削除時以外は訂正入力も可能です";
                        break;
                    }

                case var name when name == cboTaxProcFl.Name:
                    {
                        // 税処理区分
                        lblSetumei.Text = "【税処理区分】新規時のみ選択可能です";
                        break;
                    }

                case var name when name == txtDenYmd.Name:
                    {
                        // 受注日
                        lblSetumei.Text = "【受注日】必須項目です";
                        break;
                    }

                case var name when name == txtNoukiYmd.Name:
                    {
                        // 納期
                        lblSetumei.Text = "【納期】受注日以降の日付のみ入力可能です。必須項目です";
                        break;
                    }

                case var name when name == txtTanCd.Name:
                    {
                        // 担当者
                        lblSetumei.Text = "【担当者】新規時は運用設定により得意先の担当者か、ログオン担当者の何れかが初期設定されます。必須項目です";
                        break;
                    }

                case var name when name == txtGotantou.Name:
                    {
                        // ご担当者名
                        lblSetumei.Text = "【ご担当者名】先方(得意先)の担当者の名前を入力します";
                        break;
                    }

                case var name when name == txtNounyuCd.Name:
                    {
                        // 納入先
                        lblSetumei.Text = "【納入先コード】任意項目です";
                        break;
                    }

                case var name when name == txtNounyuNm1.Name || name == txtNounyuNm2.Name:
                    {
                        // 納入先名
                        lblSetumei.Text = "【納入先名１～２】納入先コード入力時にマスタの内容で自動設定されます";
                        break;
                    }

                case var name when name == txtPostNo.Name:
                    {
                        // 納入先 〒
                        lblSetumei.Text = "【納入先〒】納入先コード入力時にマスタの内容で自動設定されます";
                        break;
                    }

                case var name when name == txtAdr1.Name || name == txtAdr2.Name:
                    {
                        // 納入先住所
                        lblSetumei.Text = "【納入先住所１～２】納入先コード入力時にマスタの内容で自動設定されます";
                        break;
                    }

                case var name when name == txtTelNo.Name:
                    {
                        // 納入先ＴＥＬ
                        lblSetumei.Text = "【納入先TEL】納入先コード入力時にマスタの内容で自動設定されます";
                        break;
                    }

                case var name when name == txtFaxNo.Name:
                    {
                        // 納入先ＦＡＸ
                        lblSetumei.Text = "【納入先FAX】納入先コード入力時にマスタの内容で自動設定されます";
                        break;
                    }

                case var name when name == txtTikuCd.Name:
                    {
                        // 地区
                        lblSetumei.Text = "【地区】新規時は運用設定により得意先の地区が初期設定されます";
                        break;
                    }

                case var name when name == txtTokskTno.Name:
                    {
                        // 先方注文No
                        lblSetumei.Text = "【先方注文No】先方(得意先)側で管理している注文番号を入力します";
                        break;
                    }

                case var name when name == txtKenmei.Name:
                    {
                        // 件名
                        lblSetumei.Text = "【件名】入力しておくことで伝票検索時の条件にして絞り込むことができます";
                        break;
                    }

                case var name when name == txtTekiCd.Name:
                    {
                        // 摘要コード
                        lblSetumei.Text = "【摘要コード】事前に摘要マスタで登録しておいたコードを入力することで摘要文の入力の手間を省きます";
                        break;
                    }

                case var name when name == txtTekiNm1.Name || name == txtTekiNm2.Name:
                    {
                        // 摘要名
                        lblSetumei.Text = "【摘要名】摘要コード入力時にマスタの内容で自動設定されます。出荷伝票の備考欄に印字されます。";
                        break;
                    }

                case var name when name == pnlGenkakeFl.Name:
                    {
                        // 現掛区分
                        lblSetumei.Text = "【現掛区分】変更すると、明細の伝区が対応するものに置き換わります";
                        break;
                    }

                case var name when name == btnMemo.Name:
                    {
                        // メモ
                        lblSetumei.Text = "【メモ】メモ入力用の小画面が表示されます";
                        break;
                    }

                case var name when name == chkSokuden_SyuLst.Name:
                    {
                        // 即時発行
                        lblSetumei.Text = "【即時発行チェック】チェックONで伝票登録後に各種帳票の即時発行を行います";
                        break;
                    }

                case var name when name == txtZeiSum.Name:
                    {
                        // 内/外税
                        lblSetumei.Text = "【内/外税計】伝票毎消費税額が自動計算されます。伝票外税の場合のみ訂正入力可能です";
                        break;
                    }

                case var name when name == txtNebiki.Name:
                    {
                        // 値引き
                        lblSetumei.Text = "【値引き】伝票合計額に対しての値引きを入力できます。";
                        break;
                    }

                // Function-key buttons are matched by Name like the fields, so focusing btnF5 to
                // btnF12 shows what each does.
                case var name when name == btnF5.Name:
                    {
                        // [更新]
                        lblSetumei.Text = "【更新】伝票の新規登録 / 伝票の修正更新 / 伝票の削除 を行います。最終的にこのボタンを押さない限り、システムには反映されません";
                        break;
                    }

                case var name when name == btnF6.Name:
                    {
                        // [取消]
                        lblSetumei.Text = "【取消】入力/変更内容を破棄して伝票指定に戻ります";
                        break;
                    }

                case var name when name == btnF7.Name:
                    {
                        // [新規]
                        lblSetumei.Text = "【新規】新たな伝票を入力するためのモードに移行します";
                        break;
                    }

                case var name when name == btnF8.Name:
                    {
                        // [修正]
                        lblSetumei.Text = "【修正】既存の伝票を修正するためのモードに移行します";
                        break;
                    }

                case var name when name == btnF9.Name:
                    {
                        // [削除]
                        lblSetumei.Text = "【削除】既存の伝票を削除するためのモードに移行します";
                        break;
                    }

                case var name when name == btnF10.Name:
                    {
                        // [複写]
                        lblSetumei.Text = "【複写】この伝票をコピーして新規伝票の入力作業を行います";
                        break;
                    }

                case var name when name == btnF11.Name:
                    {
                        // [明細表示]
                        lblSetumei.Text = "【明細拡大】基本情報を小さくして明細情報を広げます";
                        break;
                    }

                case var name when name == btnF12.Name:
                    {
                        // [閉じる]
                        lblSetumei.Text = "【終了】入力/変更内容を破棄してこの画面を終了します";
                        break;
                    }

                // Any other name is taken as a grid editor.
                default:
                    {
                        // 明細項目
                        SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref iIdx, ref iDsp);
                        // GetSpdFldIdx turns PI_Row and PI_Col into the field index iIdx, which is
                        // cast to enmJyuTuchiCol here.
                        switch ((SpdComm2.enmJyuTuchiCol)iIdx)
                        {
                            case SpdComm2.enmJyuTuchiCol.gadn_nDelLine:
                                {
                                    lblSetumei.Text = "【行削除】この行を削除する場合はチェックをつけて下さい";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_keyDenKbn:
                                {
                                    lblSetumei.Text = "【伝区】リストから選択して下さい";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_keyShukaKbn:
                                {
                                    lblSetumei.Text = "【出荷区分】受注数に対する売上数の割合を、未納/一部/完納 として表示されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_keyGoodNm:
                                {
                                    lblSetumei.Text = "【商品コード】摘要以外の伝区で必須入力です。入力することで他の項目を入力できるようになります";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sGoodNm1:
                                {
                                    lblSetumei.Text = "【品名】商品コード入力時にマスタの品名１が自動設定されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sGoodNm2:
                                {
                                    lblSetumei.Text = "【型番・規格】商品コード入力時にマスタの品名２が自動設定されます";
                                    break;
                                }

                            // Both warehouse columns share one text.
                            case SpdComm2.enmJyuTuchiCol.gadn_sCokoKbn1:
                            case SpdComm2.enmJyuTuchiCol.gadn_sCokoKbn2:
                                {
                                    // The warehouse text appears only when FK01.gunyUSE_SOUKO is
                                    // Ari; otherwise the strip stays empty.
                                    if (FK01.gunyUSE_SOUKO != FKDef.genmKyokaKbn.Ari)
                                    {
                                        break;
                                    }

                                    lblSetumei.Text = "【倉庫】商品コード入力時に伝票の事業所と同じ事業所の倉庫が設定されます。対象の倉庫がない場合は商品マスタの事業所が設定されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sLotNo:
                                {
                                    lblSetumei.Text = "【LOTNo】ロット管理商品の場合に入力します。F3=在庫数量0以下の過去履歴用ﾛｯﾄ在庫一覧表を表示します";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sLotRen:
                                {
                                    lblSetumei.Text = "【LOT連番】LOTNo入力時に自動表示されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gcolNoukiYmdMeisai:
                                {
                                    // Shown only when FK01.gkinoJYU_USE_NOUKIMEISAI is true.
                                    if (!FK01.gkinoJYU_USE_NOUKIMEISAI)
                                    {
                                        break;
                                    }

                                    lblSetumei.Text = "【明細納期】ヘッダの納期が自動設定されますので、明細ごとに納期が異なる場合のみ訂正入力して下さい";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sTeki:
                                {
                                    lblSetumei.Text = "【賞味期限】LOTNo入力時に自動表示されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sIrisu:
                                {
                                    // This column and the next two check gunyUSE_IRISU_CASE for
                                    // Ari before showing text.
                                    if (FK01.gunyUSE_IRISU_CASE != FKDef.genmKyokaKbn.Ari)
                                    {
                                        break;
                                    }

                                    lblSetumei.Text = "【入数】商品コード入力時にマスタの標準入数が自動設定されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sCaseSu:
                                {
                                    if (FK01.gunyUSE_IRISU_CASE != FKDef.genmKyokaKbn.Ari)
                                    {
                                        break;
                                    }

                                    lblSetumei.Text = "【ケース数】商品コード入力時に1が自動設定されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sCaseTani:
                                {
                                    if (FK01.gunyUSE_IRISU_CASE != FKDef.genmKyokaKbn.Ari)
                                    {
                                        break;
                                    }

                                    lblSetumei.Text = "【ケース単位】商品コード入力時にマスタのケース単位が自動表示されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sTanKbn:
                                {
                                    // The numbers in this text come from the enmCboTanKbn values,
                                    // so a change to those values changes the text.
                                    lblSetumei.Text = "【単価区分】" + Conversions.ToString((int)CtlDef.enmCboTanKbn.gcboTanKbn_001) + "=数量×単価、" + Conversions.ToString((int)CtlDef.enmCboTanKbn.gcboTanKbn_002) + "=ケース×単価、" + Conversions.ToString((int)CtlDef.enmCboTanKbn.gcboTanKbn_003) + "=重量×単価のいずれかを指定できます。この指定に応じて受注金額が自動計算されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sZyuJyu:
                                {
                                    lblSetumei.Text = "【受注重量】重量を入力した場合は、金額計算が重量×単価となります";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sJyuJyuTani:
                                {
                                    lblSetumei.Text = "【重量単位】商品コード入力時にマスタの重量単位が自動表示されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sJyuRyo:
                                {
                                    lblSetumei.Text = "【受注数量】入力すると原価および金額が自動的に再計算されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sJyuTani:
                                {
                                    lblSetumei.Text = "【単位】商品コード入力時にマスタの単位が自動設定されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sJyuGenTan:
                                {
                                    lblSetumei.Text = "【受注原単価】商品コード入力時にマスタの原価計算法に応じて自動設定されます";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sJyuGenKin:
                                {
                                    lblSetumei.Text = "【受注原価】自動的に計算されますので基本的には入力不要です";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sJyuTan:
                                {
                                    lblSetumei.Text = "【受注単価】商品コード入力時に運用設定や得意先の単価種類などに応じて自動設定されます。F3=受注単価履歴画面、F4(space)=受注単価計算画面";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sJyuKin:
                                {
                                    lblSetumei.Text = "【受注金額】自動的に計算されますので基本的には入力不要です";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sBikou1:
                                {
                                    lblSetumei.Text = "【備考１】この明細に関するコメント等を入力します。出荷伝票の摘要上段に印字されます。";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sBikou2:
                                {
                                    lblSetumei.Text = "【備考２】この明細に関するコメント等を入力します。出荷伝票の摘要下段に印字されます。";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sSireSki:
                                {
                                    lblSetumei.Text = "【仕入先】この明細の商品の仕入先を入力します。仕入先を入力することで同時発注処理の対象になります";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sCheck:
                                {
                                    lblSetumei.Text = "【チェックマーク】付箋代わりとして利用します";
                                    break;
                                }

                            case SpdComm2.enmJyuTuchiCol.gadn_sJyuZeiKbn:
                                {
                                    lblSetumei.Text = "【課税区分】商品コード入力時にマスタの受注用課税区分が自動設定されます";
                                    break;
                                }

                            // Columns not listed leave the strip empty.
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
        /// 新規モードを開始する
        /// </summary>
        private void SubModeAdd_1()
        {
            var strMsg = "";
            System.Windows.Forms.Control objFocus = null;
            // An early return or exception still runs finally, which shows the form, sets focus
            // and displays strMsg.
            try
            {
                string strDenNo;
                // 採番
                // 受注入力では納品書日付を持たないので、スタートアップ処理の計算日を指定すればよい
                ref var withBlock = ref m_Saiban;
                // Fills the numbering fields of m_Saiban by ref; a non-zero result returns with
                // strMsg set and the mode unchanged.
                if (FK01.FK01_GetSaiban(false, "4", m_KjnDate.StartUpSysYmd, ref withBlock.SAIBANHOU, ref withBlock.DATA_NO, ref withBlock.DEN_NO, ref strMsg, ref withBlock.MIN_NO, ref withBlock.MAX_NO) != 0)
                {
                    return;
                }
                // Manual numbering leaves the order number blank and puts focus on it; otherwise
                // DEN_NO is shown, and focus goes to the quote number.
                if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku)
                {
                    strDenNo = "";
                    objFocus = txtJyuNo;
                }
                else
                {
                    // Conversions.ToString turns the numeric DEN_NO into the text shown in
                    // txtJyuNo.
                    strDenNo = Conversions.ToString(m_Saiban.DEN_NO);
                    objFocus = txtMitNo;
                }

                // 対象の初期値セット
                m_Target.Initialize();
                {
                    var withBlock1 = txtJyuNo;
                    withBlock1.Text = strDenNo;
                    // Modified is reset after each Text set in code, so these values do not count
                    // as user edits.
                    withBlock1.Modified = false;
                }
                {
                    var withBlock2 = txtMitNo;
                    withBlock2.Text = "";
                    withBlock2.Modified = false;
                }
                {
                    var withBlock3 = txtTokskCd;
                    withBlock3.Text = "";
                    withBlock3.Modified = false;
                }

                // The customer and billing-destination buffers are cleared along with the
                // displayed names.
                m_Toksk.Initialize();
                m_Seqsk.Initialize();
                txtTokskNm1.Text = "";
                txtTokskNm2.Text = "";
                SetSelectedIndex_CboTaxProcFl(FKDef.genmTaxProcFl.SeiqSoto);  // 税処理区分は現掛区分に関係なく、常に「請求書外税」が初期設定

                // 新規モードへ切り替え
                SubChangeMode(MyMode.Add_1);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                var exa = ex;
                var TrcInf = new StackFrame(0);
                strMsg = exa.Message + Constants.vbCrLf + Constants.vbCrLf + TrcInf.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + TrcInf.GetMethod().Name;
                ProjectData.ClearProjectError();
            }

            finally
            {
                // Focus handling has its own try, so an error there cannot stop the message below.
                try
                {
                    Show();
                    // If the chosen control is null or disabled, Com09.SetFocusToNextControl moves
                    // focus to the next control of pnlKey.
                    if (objFocus is object && objFocus.Enabled)
                    {
                        objFocus.Focus();
                    }
                    else
                    {
                        Com09.SetFocusToNextControl(this, pnlKey, true, true, true);
                    }

                    objFocus = null;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    // Errors while showing the form or setting focus are cleared and dropped.
                    ProjectData.ClearProjectError();
                }

                if ((strMsg ?? "") != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }           // SubModeAdd_1

        // 修正/削除モードを開始する
        private void SubModeEdit_1(MyMode PI_Mode)
        {
            var strMsg = "";
            System.Windows.Forms.Control objFocus = null;
            try
            {
                // 修正/削除モード以外からの移行時はキー項目を初期化する
                if (m_Mode != MyMode.Edit_1 && m_Mode != MyMode.Delete_1)
                {
                    // Reached only from a mode other than Edit_1 or Delete_1; moving between those
                    // two keeps the entered order number and customer.
                    m_Target.Initialize();
                    {
                        var withBlock = txtJyuNo;
                        withBlock.Text = "";
                        withBlock.Modified = false;
                    }
                    {
                        var withBlock1 = txtMitNo;
                        withBlock1.Text = "";
                        withBlock1.Modified = false;
                    }
                    {
                        var withBlock2 = txtTokskCd;
                        withBlock2.Text = "";
                        withBlock2.Modified = false;
                    }

                    m_Toksk.Initialize();
                    m_Seqsk.Initialize();
                    txtTokskNm1.Text = "";
                    txtTokskNm2.Text = "";
                    SetSelectedIndex_CboTaxProcFl(FKDef.genmTaxProcFl.SeiqSoto);  // 税処理区分は現掛区分に関係なく、常に「請求書外税」が初期設定
                }

                // Edit and delete always start on the order number field.
                objFocus = txtJyuNo;
                SubChangeMode(PI_Mode);
            }
            catch (Exception ex)
            {
                // The exception text names SubModeEdit_1 through StackFrame(0).
                ProjectData.SetProjectError(ex);
                var exa = ex;
                var TrcInf = new StackFrame(0);
                strMsg = exa.Message + Constants.vbCrLf + Constants.vbCrLf + TrcInf.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + TrcInf.GetMethod().Name;
                ProjectData.ClearProjectError();
            }

            finally
            {
                // Same focus and message handling as SubModeAdd_1.
                try
                {
                    Show();
                    if (objFocus is object && objFocus.Enabled)
                    {
                        objFocus.Focus();
                    }
                    else
                    {
                        Com09.SetFocusToNextControl(this, pnlKey, true, true, true);
                    }

                    objFocus = null;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }

                if ((strMsg ?? "") != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }               // SubModeEdit_1

        #endregion 内部メソッド
    }
}

/*
 * Backs the in-grid editing of spdMain's settings list, where the value column (3) of each row is
 * edited through a separate editor control. SetEditor reads the item name from column 0 of the
 * current row and picks and configures one of the shared editors (txtItiranStr, txtItiranPass,
 * txtItiranNum, txtItiranDate or cboItiranCombo) into m_curEditor. HideEditor ends editing: it
 * calls CellUpdateFromEditor to write the editor's value into column 3 (display text) and column 4
 * (value), then hides the editor and clears m_curEditor. m_curRow, m_curCol and m_curEditor are
 * shared form state, so SetEditor must run before the other two have anything to do.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace MiteRio
{
    public partial class FRM_C15_001 : MiteRio.FRM_COM01_001
    {
        #region  編集制御 

        /// <summary>
        /// エディタにて選択行編集開始
        /// </summary>
        /// <remarks></remarks>
        private void SetEditor()
        {
            {
                // Cleared first so that a non-editable cell, a column other than 3, or an item
                // with an empty branch below leaves no editor active, and HideEditor and
                // CellUpdateFromEditor then return at once.
                m_curEditor = null;
                var withBlock = spdMain.ActiveSheet;

                string strItemNm;

                // The sheet is passed by reference, so it is assigned back to ActiveSheet on the
                // next line in case the call replaced it.
                bool blnEditable = SpdComm.GetCellState_Editable(ref withBlock, m_curRow, m_curCol);
                spdMain.ActiveSheet = withBlock;

                if (blnEditable)
                {
                    // Only column 3 holds editable values; any other column falls through with
                    // m_curEditor still null.
                    switch (m_curCol)
                    {
                        // 運用設定
                        case 3:
                            {
                                {
                                    var withBlock1 = spdMain.ActiveSheet;
                                    // Column 0 holds the item name that decides which editor and
                                    // which input rules apply to this row.
                                    strItemNm = withBlock1.Cells[m_curRow, 0].Text;
                                }

                                // A null cell text is compared as "", so a row without a name
                                // fails every named test and reaches the combo branch at the end.
                                if ((strItemNm ?? "") == "KAISI_YMD")
                                {
                                    // 開始年月日
                                    m_curEditor = txtItiranDate;
                                }

                                else if ((strItemNm ?? "") == "KESSAN_MD")
                                {
                                    // 決算日
                                    txtItiranStr.MaxLength = 4;
                                    // txtItiranStr is one control shared by many items, so each
                                    // branch that uses it sets MaxLength, Format, ImeMode,
                                    // AllowSpace and the side buttons again; a setting left out
                                    // would carry over from whichever item was edited before.
                                    txtItiranStr.Format = "9";
                                    txtItiranStr.ImeMode = ImeMode.Disable;
                                    txtItiranStr.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
                                    txtItiranStr.SideButtons.Clear();
                                    m_curEditor = txtItiranStr;
                                }

                                else if ((strItemNm ?? "") == "INP_MIN_YMD" || (strItemNm ?? "") == "INP_MIN_YMD_JYUHTU")
                                {
                                    // 入力許容最小年月日
                                    m_curEditor = txtItiranDate;
                                }
                                else if ((strItemNm ?? "") == "INP_MAX_YMD" || (strItemNm ?? "") == "INP_MAX_YMD_JYUHTU")
                                {
                                    // 入力許容最大年月日
                                    m_curEditor = txtItiranDate;
                                }

                                else if ((strItemNm ?? "") == "TAX_LAST_LINE_NO")
                                {
                                    // 消費税処理に使用する行番号
                                    txtItiranNum.orgMaxValue = 256;
                                    // Only the range is set in this branch, giving 1 to 256;
                                    // alignment, IME mode and the alternate texts of txtItiranNum
                                    // stay as any earlier branch set them.
                                    txtItiranNum.orgMinValue = 1;
                                    m_curEditor = txtItiranNum;
                                }

                                else if ((strItemNm ?? "") == "DLT_LOG_YMD" || (strItemNm ?? "") == "DLT_SETL_YMD")
                                {
                                    // 削除するログ記録年月日 削除する清算年月日（編集不可）
                                }

                                else if ((strItemNm ?? "") == "SEIQ_SIM_YMD" || (strItemNm ?? "") == "SHA_SIM_YMD")
                                {
                                    // 請求締日 社保支払締日（編集不可）
                                }

                                else if ((strItemNm ?? "") == "TOKSK_KBN1" || (strItemNm ?? "") == "TOKSK_KBN2" || (strItemNm ?? "") == "TOKSK_KBN3" || (strItemNm ?? "") == "TOKSK_KBN4" || (strItemNm ?? "") == "TOKSK_KBN5" || (strItemNm ?? "") == "SIRSK_KBN1" || (strItemNm ?? "") == "SIRSK_KBN2" || (strItemNm ?? "") == "SIRSK_KBN3" || (strItemNm ?? "") == "SIRSK_KBN4" || (strItemNm ?? "") == "SIRSK_KBN5" || (strItemNm ?? "") == "HIN_KBN1" || (strItemNm ?? "") == "HIN_KBN2" || (strItemNm ?? "") == "HIN_KBN3" || (strItemNm ?? "") == "HIN_KBN4" || (strItemNm ?? "") == "HIN_KBN5" || (strItemNm ?? "") == "HIN_BNR1" || (strItemNm ?? "") == "HIN_BNR2" || (strItemNm ?? "") == "HIN_BNR3" || (strItemNm ?? "") == "HIN_BNR4" || (strItemNm ?? "") == "HIN_BNR5" || (strItemNm ?? "") == "HIN_BNR6" || (strItemNm ?? "") == "KIKAKU_TITLE")
                                {
                                    // 区分・分類の名称 規格タイトル
                                    txtItiranStr.MaxLength = 10;
                                    // An empty Format with Hiragana IME and spaces allowed at both
                                    // ends lets free Japanese text up to 10 characters be typed
                                    // for these name and title items.
                                    txtItiranStr.Format = "";
                                    txtItiranStr.ImeMode = ImeMode.Hiragana;
                                    txtItiranStr.AllowSpace = GrapeCity.Win.Editors.AllowSpace.Both;
                                    txtItiranStr.SideButtons.Clear();
                                    m_curEditor = txtItiranStr;
                                }

                                else if ((strItemNm ?? "") == "TOKHIN_TANKA_KBN" || (strItemNm ?? "") == "SIRHIN_TANKA_KBN")
                                {
                                    // 得意品納品単価区分 仕入品納品単価区分
                                    SetItiranCboList(strItemNm, m_curRow);
                                    // The combo's list is filled for this item name and row before
                                    // the combo becomes the current editor.
                                    m_curEditor = cboItiranCombo;
                                }

                                else if ((strItemNm ?? "") == "SMTP_SERVER")
                                {
                                    // SMTP_SERVER
                                    txtItiranStr.MaxLength = 256;
                                    // Mail server settings get a 256-character limit with IME off
                                    // and no spaces allowed.
                                    txtItiranStr.Format = "9aA@";
                                    txtItiranStr.ImeMode = ImeMode.Disable;
                                    txtItiranStr.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
                                    txtItiranStr.SideButtons.Clear();
                                    m_curEditor = txtItiranStr;
                                }
                                else if ((strItemNm ?? "") == "MAILADD")
                                {
                                    // メールアドレス
                                    txtItiranStr.MaxLength = 256;
                                    txtItiranStr.Format = "9aA#@";
                                    txtItiranStr.ImeMode = ImeMode.Disable;
                                    txtItiranStr.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
                                    txtItiranStr.SideButtons.Clear();
                                    m_curEditor = txtItiranStr;
                                }
                                else if ((strItemNm ?? "") == "PORT")
                                {
                                    // ポート
                                    txtItiranStr.MaxLength = 5;
                                    // MaxLength 5 matches the five digits of the largest port
                                    // number, 65535.
                                    txtItiranStr.Format = "9";
                                    txtItiranStr.ImeMode = ImeMode.Disable;
                                    txtItiranStr.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
                                    txtItiranStr.SideButtons.Clear();
                                    m_curEditor = txtItiranStr;
                                }
                                else if ((strItemNm ?? "") == "USERNM")
                                {
                                    // ユーザ名
                                    txtItiranStr.MaxLength = 256;
                                    // The user name allows IME input, unlike the other mail
                                    // fields, but still allows no spaces.
                                    txtItiranStr.Format = "";
                                    txtItiranStr.ImeMode = ImeMode.Hiragana;
                                    txtItiranStr.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
                                    txtItiranStr.SideButtons.Clear();
                                    m_curEditor = txtItiranStr;
                                }
                                else if ((strItemNm ?? "") == "MAIL_PASSWORD")
                                {
                                    // パスワード
                                    txtItiranPass.MaxLength = 256;
                                    // The password goes to its own control, txtItiranPass, not to
                                    // txtItiranStr, so the string settings below do not touch it.
                                    txtItiranPass.Format = "9aA@";
                                    txtItiranPass.ImeMode = ImeMode.Disable;
                                    txtItiranPass.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
                                    txtItiranPass.SideButtons.Clear();
                                    m_curEditor = txtItiranPass;
                                }
                                else if ((strItemNm ?? "") == "DOMAIN")
                                {
                                    // ドメイン
                                    txtItiranStr.MaxLength = 256;
                                    txtItiranStr.Format = "9aA@";
                                    txtItiranStr.ImeMode = ImeMode.Disable;
                                    txtItiranStr.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
                                    txtItiranStr.SideButtons.Clear();
                                    m_curEditor = txtItiranStr;
                                }
                                else if ((strItemNm ?? "") == "SUBJECT")
                                {
                                    // 件名
                                    txtItiranStr.MaxLength = 256;
                                    // The subject line allows Japanese input through the Hiragana
                                    // IME, limited to 256 characters.
                                    txtItiranStr.Format = "";
                                    txtItiranStr.ImeMode = ImeMode.Hiragana;
                                    txtItiranStr.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None;
                                    txtItiranStr.SideButtons.Clear();
                                    m_curEditor = txtItiranStr;
                                }
                                else if ((strItemNm ?? "") == "NISSU_LOT_DISP")
                                {
                                    // ロット表示最大日数
                                    txtItiranNum.orgMaxValue = 365;
                                    // Lot display days are limited to the range 1 to 365.
                                    txtItiranNum.orgMinValue = 1;
                                    m_curEditor = txtItiranNum;
                                }
                                else if ((strItemNm ?? "") == "MST_SEARCH_TOP" || (strItemNm ?? "") == "DEN_SEARCH_TOP")
                                {
                                    // マスタ検索デフォルトの件数 伝票検索デフォルトの件数
                                    txtItiranNum.ContentAlignment = ContentAlignment.MiddleLeft;
                                    // Search counts may be 0, so an empty or zero entry is shown
                                    // as "0" through the alternate texts set below.
                                    txtItiranNum.orgMinValue = 0;
                                    txtItiranNum.orgMaxValue = 9999999;
                                    txtItiranNum.ImeMode = ImeMode.Disable;
                                    txtItiranNum.SideButtons.Clear();
                                    m_curEditor = txtItiranNum;
                                    txtItiranNum.AlternateText.DisplayNull.Text = "0";
                                    txtItiranNum.AlternateText.DisplayZero.Text = "0";
                                    txtItiranNum.AlternateText.Null.Text = "0";
                                    txtItiranNum.AlternateText.Zero.Text = "0";
                                }
                                else if ((strItemNm ?? "") == "FB_NYUKIN_TESURYO_MIN" || (strItemNm ?? "") == "FB_NYUKIN_TESURYO_MAX")
                                {
                                    // FBデータ出力の振込手数料下限・上限
                                    txtItiranNum.ContentAlignment = ContentAlignment.MiddleLeft;
                                    // These two items set MinValue and MaxValue directly, giving 1
                                    // to 99999999999, unlike the other numeric items, which use
                                    // orgMinValue and orgMaxValue.
                                    txtItiranNum.MinValue = 1M;
                                    txtItiranNum.MaxValue = 99999999999M;
                                    txtItiranNum.ImeMode = ImeMode.Disable;
                                    txtItiranNum.SideButtons.Clear();
                                    m_curEditor = txtItiranNum;
                                    txtItiranNum.AlternateText.DisplayNull.Text = "0";
                                    txtItiranNum.AlternateText.DisplayZero.Text = "0";
                                    txtItiranNum.AlternateText.Null.Text = "0";
                                    txtItiranNum.AlternateText.Zero.Text = "0";
                                }
                                else
                                {
                                    // コンボ可能な項目
                                    SetItiranCboList(strItemNm, m_curRow);
                                    // Any item name not matched above is treated as a combo item,
                                    // so a new free-input item must get its own branch or it will
                                    // be edited through the combo.
                                    m_curEditor = cboItiranCombo;
                                }
                                break;
                            }
                    }
                }
            }
        }

        /// <summary>
        /// 編集を終了
        /// </summary>
        /// <param name="PI_SpdFocus">spdMainへフォーカスを移すかどうか(デフォルト：移す)</param>
        /// <remarks></remarks>
        private void HideEditor(bool PI_SpdFocus = true)
        {
            // Stays empty unless the catch fills it, so the finally block shows a message only
            // after an exception.
            string strErrMsg = "";

            try
            {
                // 処理終了判定
                if (m_curEditor is null)
                {
                    // With no active editor there is nothing to commit or hide.
                    return;
                }

                // Runs before the editor is hidden so that the typed value is still in the control
                // when it is read.
                CellUpdateFromEditor();                                                                // エディタの内容をセルへ反映する

                // エディタが指定されている場合は、処理
                ActiveControl = spdMain;
                // Focus has already moved to spdMain on the previous line, so the editor is hidden
                // while it no longer holds focus.
                m_curEditor.Hide();                                                                               // エディタを非表示にする

                if (PI_SpdFocus == true)
                {
                    ActiveControl = spdMain;                                                          // spdMainにフォーカスを戻す
                }

                // Clearing the reference marks editing as finished; a second call then returns at
                // the null check.
                m_curEditor = null;                                                                               // アクティブエディタの保持を解除する
            }

            // 
            catch (Exception ex)
            {
                // Frame 0 of a new stack trace is this method, so the message names this class and
                // HideEditor.
                StackFrame frame = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + frame.GetMethod().ReflectedType.ToString() + "\r\n" + frame.GetMethod().Name;
            }
            finally
            {
                if ((strErrMsg ?? "") != "")
                {
                    // Errors are shown to the user here and not rethrown, so callers continue as
                    // if editing had ended normally.
                    MessageBox.Show(strErrMsg, "運用設定", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>
        /// エディタの表示内容を選択行セルへ反映
        /// </summary>
        /// <remarks></remarks>
        private void CellUpdateFromEditor()
        {
            // Filled only by the catch; an empty value means the update ran without an exception.
            string strErrMsg = "";

            try
            {
                // 処理終了判定
                if (m_curEditor is null)
                {
                    // エディタが指定されていなければ、終了する
                    return;
                }


                // Spread更新前にエディタをフォーカスアウトする。
                // エディタ上の入力を破棄しない為。
                ActiveControl = txtDummy;                                                           // 他のコントロールにフォーカスを移動する
                // Moving focus to txtDummy and then back makes the editor leave focus first, which
                // commits pending input, so the value read below is the one on screen.
                ActiveControl = m_curEditor;                                                                // エディタへ戻してスプレッドの更新を抑止

                // エディタから値を取得して、スプレッドを更新する
                {
                    var withBlock = spdMain.ActiveSheet;
                    object argctl = m_curEditor;
                    // The editor type decides what goes into column 4: the item's tag for a combo,
                    // the raw date text for a date editor, and the trimmed text for the rest.
                    if ((m_curEditor is GrapeCity.Win.Editors.GcComboBox))
                    {
                        // EditorがComboBoxだったら
                        GrapeCity.Win.Editors.GcComboBox kanriCboEditor = (GrapeCity.Win.Editors.GcComboBox)argctl;
                        withBlock.Cells[m_curRow, 3].Text = Strings.Trim(m_curEditor.Text);
                        // If the combo has no selected item, SelectedItem is null, the Tag access
                        // throws, and the catch shows the error instead of updating column 4.
                        withBlock.Cells[m_curRow, 4].Text = Conversions.ToString(kanriCboEditor.SelectedItem.Tag);
                    }
                    else if ((m_curEditor is GrapeCity.Win.Editors.GcDateTime))
                    {
                        // Editorが日付だったら
                        withBlock.Cells[m_curRow, 3].Text = Com06.Com06_DayFmt(Strings.Trim(m_curEditor.Text));
                        // Column 3 gets the date as formatted by Com06_DayFmt for display, while
                        // column 4 keeps the trimmed text as entered.
                        withBlock.Cells[m_curRow, 4].Text = Strings.Trim(m_curEditor.Text);
                    }
                    else
                    {
                        // マスター項目名取得
                        string strItemNm = spdMain.ActiveSheet.Cells[m_curRow, 0].Text;
                        // The password item has its own test here; both of its paths write the
                        // trimmed text to columns 3 and 4, just as the general path below does.
                        if ((strItemNm ?? "") == "MAIL_PASSWORD")
                        {
                            if ((Strings.Trim(m_curEditor.Text) ?? "") != "")
                            {
                                // パスワード入力あり
                                withBlock.Cells[m_curRow, 3].Text = Strings.Trim(m_curEditor.Text);
                                withBlock.Cells[m_curRow, 4].Text = Strings.Trim(m_curEditor.Text);
                            }
                            else
                            {
                                // パスワード入力なし
                                withBlock.Cells[m_curRow, 3].Text = Strings.Trim(m_curEditor.Text);
                                withBlock.Cells[m_curRow, 4].Text = Strings.Trim(m_curEditor.Text);
                            }
                        }
                        else
                        {
                            // 上記以外
                            withBlock.Cells[m_curRow, 3].Text = Strings.Trim(m_curEditor.Text);
                            // For text and numeric editors the displayed text and the stored value
                            // are the same trimmed string.
                            withBlock.Cells[m_curRow, 4].Text = Strings.Trim(m_curEditor.Text);
                        }
                    }

                    // Column 2 is compared with the new value in column 4; for example, 1 in
                    // column 2 and 2 entered gives a mismatch, and the row header is coloured as
                    // changed.
                    if ((withBlock.Cells[m_curRow, 2].Text ?? "") != (withBlock.Cells[m_curRow, 4].Text ?? ""))
                    {
                        // The colour is only ever set here; a value edited back to match column 2
                        // does not clear it.
                        withBlock.RowHeader.Rows[m_curRow].BackColor = FK01.gcolorChangeRow;     // 変更行
                    }
                    // Clearing the local variable does not affect the sheet, which keeps the
                    // values written above.
                    withBlock = null;
                }

                return;
            }
            // 
            catch (Exception ex)
            {
                // As in HideEditor, frame 0 is this method, so the message names
                // CellUpdateFromEditor.
                StackFrame frame = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + frame.GetMethod().ReflectedType.ToString() + "\r\n" + frame.GetMethod().Name;
            }
            finally
            {
                if ((strErrMsg ?? "") != "")
                {
                    // An error is shown here and not rethrown, so HideEditor, which calls this
                    // method, still goes on to hide the editor.
                    MessageBox.Show(strErrMsg, "運用設定", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        #endregion
    }
}

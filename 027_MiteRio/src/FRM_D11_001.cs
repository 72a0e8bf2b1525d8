/*
 * Pushes the value of a floating editor control into the cell it covers on the spd1_Main sheet,
 * then starts the follow-up recalculation for that column. It also checks whether a record with a
 * given pair of hidden sequence keys already exists, and redirects Tab while an editor has focus.
 * Each logical record occupies a block of m_SpdInfo.DanSuu physical rows. m_SpdInfo.Fld, indexed
 * by the column enums, gives each field's row offset (Dan) inside the block and its sheet column
 * (Retu). CellUpdateFromEditor depends on state shared with the rest of the form: m_curEditor,
 * m_curRow and the cached lookup records such as m_MeisaiInput_Hin. Those must be set before it
 * runs.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Application = System.Windows.Forms.Application;
using Control = System.Windows.Forms.Control;
using MessageBox = System.Windows.Forms.MessageBox;

namespace MiteRio
{
    public partial class FRM_D11_001 : FRM_COM01_001
    {
        #region "  Spread列挙体"
        // スプレッド表示項目
        private enum SpdColIdx
        {
            /// <summary>
            /// These values are indexes into m_SpdInfo.Fld, not sheet column numbers. Each entry's
            /// Dan and Retu locate the cell. CellUpdateFromEditor matches the numeric Tag of the
            /// active editor against these values to decide which case runs.
            /// </summary>
            JLINE_NO = 1,
            DENKU_NM = 3,
            HIN_CD = 4,
            HIN_RM = 5,
            KIKAKU = 6,
            SOUKO_CD = 7,
            SOUKO_RM = 8,
            LOT_NO = 9,
            LOT_RENBAN = 10,
            SELL_BY_YMD = 11,
            URI_TANKA_FL = 12,
            URI_TANKA_FL_NM = 13,
            IRI_SUR = 14,
            CASE_SUR = 15,
            IRI_TANI = 16,
            SUR = 17,
            JUR = 18,
            URI_TANI = 20,
            GEN_TANKA = 21,
            GEN_KIN = 22,
            URI_TANKA = 23,
            URI_KIN = 24,
            MEISAI_BIKO = 25,
            MEISAI_BIKO2 = 26,
            STANKA_KEISAN_RYOUGAI = 28,
            ZEI_KBN_NM = 29
        }

        // スプレッド非表示項目
        private enum SpdColIdx_Hide
        {
            /// <summary>
            /// Hidden fields share the m_SpdInfo.Fld index space with SpdColIdx, so a value reused
            /// from that enum would address the same cell. DENKU_CD is read to resolve the slip
            /// type of a row. JUSHIN_SEQ and JMEI_SEQ are the key pair compared by
            /// SearchJMeiSeq_In_SpdRows.
            /// </summary>
            JUSHIN_SEQ = 32,
            JMEI_SEQ = 34,
            DENKU_CD = 36,
            SOUKO_JIGYOU_CD = 37,
            ZEI_KBN = 38,
            OLD_GEN_TANKA = 63,
            LOT_IN_YMD = 64
        }
        #endregion
        #region "  セル値 取得"

        /// <summary>
        /// カレントエディタの値をスプレッドのセルに反映する
        /// </summary>
        /// <param name="PI_NewFocusCtl">フォーカス移動先ctl</param>
        private void CellUpdateFromEditor(Control PI_NewFocusCtl = null)
        {
            // ***** 引数 *****
            // PI_NewFocusCtl：Nothingなら、カレントエディタにフォーカス

            // ***** 戻り値 *****
            // なし


            // *****************
            // *** 変数定義 ***
            // *****************


            // スプレッド項目Idx
            int siPI_SpdID = -1;

            // セル値格納変数
            decimal sdcOUTV_Tanka, sdcOUTV = 0;

            // ssOUTV takes the text of text, date and editable combo editors. The two TANKAFL
            // strings take the Tag and display text of the selected item of a drop-down list
            // combo. The DENKU_NM and ZEI_KBN_NM cases use that pair to store a code cell and a
            // name cell.
            string ssOUTV = "";
            string ssOUTV_TANKAFL = "";
            string ssOUTV_TANKAFLTEXT = "";

            string ssJJD;

            // bIs is passed by ref to the SetCellValue call for the main cell of each case.
            // Afterwards it decides whether the dependent SpdInput_On_* handler and
            // ChangeKosinBtnStateToCanUse run. blbResult holds the editor's Modified flag.
            bool bIs = false, blbResult = false;
            bool bTmp;
            // The SpdComm helpers take the sheet by ref, so every call copies spd1_Main into
            // spdSheet and assigns it back afterwards. Any new SpdComm call needs the same pair
            // around it.
            SheetView spdSheet;
            // Any non-empty ssMsg at exit is shown by the finally block. This covers the early
            // returns for an unusable Tag as well as caught exceptions.
            string ssMsg = "";
            try
            {

                // Without an active editor there is nothing to commit, and the method returns
                // before touching focus or cells.
                if (m_curEditor is null)
                    return;

                // -----------------------------
                // フォーカス移動
                // -----------------------------

                // エディタを非表示
                ActiveControl = btnF12;

                // エディタにフォーカスを移動する
                if (PI_NewFocusCtl is null)
                    ActiveControl = m_curEditor;
                else
                    ActiveControl = PI_NewFocusCtl;


                // -------------------------
                // セル値更新の準備
                // -------------------------

                // 該当スプレッドのカレント行番号を取得
                int Cur_Dan;
                // Rounds the current row down to the first physical row of its record block. For
                // example, with DanSuu 2 and m_curRow 7: 7 - 7 % 2 = 6. Every field row is then
                // found as Cur_Dan plus that field's Dan.
                Cur_Dan = m_curRow - m_curRow % m_SpdInfo.DanSuu;

                // スプレッド項目IDを取得
                if (Information.IsNumeric(m_curEditor.Tag))
                    siPI_SpdID = Conversions.ToInteger(m_curEditor.Tag);

                // スプレッド項目IDチェック
                if (siPI_SpdID == -1)
                {
                    ssMsg = "カレントセルに該当するスプレッド項目Idxがありません。(CellUpdateFromEditor関数)" + Constants.vbCrLf + "m_curEditor.Tag = " + Conversions.ToString(m_curEditor.Tag);
                    return;
                }

                // エディタの値を取得する

                string sEditorClassName = Versioned.TypeName(m_curEditor);

                switch (sEditorClassName ?? "")
                {
                    case "Ctl_GcColorText":
                        {
                            var v = (Ctl_GcColorText)m_curEditor;
                            blbResult = ((GrapeCity.Win.Editors.EditBase)v).Modified;
                            ssOUTV = v.Text;
                            break;
                        }

                    case "Ctl_GcColorNum":
                        {
                            var v = (Ctl_GcColorNum)m_curEditor;
                            blbResult = ((GrapeCity.Win.Editors.EditBase)v).Modified;
                            sdcOUTV = v.Value.Value;
                            break;
                        }

                    case "Ctl_GcColorDate":
                        {
                            var v = (Ctl_GcColorDate)m_curEditor;
                            blbResult = ((GrapeCity.Win.Editors.EditBase)v).Modified;
                            // A date editor with no value leaves ssOUTV empty, so a cleared date
                            // is written to the cell as "".
                            if (v.Value.HasValue)
                                ssOUTV = Strings.Trim(v.Text);
                            break;
                        }

                    case "Ctl_GcColorCombo":
                        {
                            var v = (Ctl_GcColorCombo)m_curEditor;
                            blbResult = ((GrapeCity.Win.Editors.EditBase)v).Modified;
                            // A drop-down list combo yields a code (the item's Tag) and a name. An
                            // editable combo is treated like a text box and yields only its
                            // trimmed text.
                            if (v.DropDownStyle == ComboBoxStyle.DropDownList)
                            {
                                int Combo_Idx = v.SelectedIndex;
                                ssOUTV_TANKAFL = Conversions.ToString(v.SelectedItem.Tag);
                                ssOUTV_TANKAFLTEXT = v.SelectedItem.Text;
                            }
                            else
                            {
                                ssOUTV = Strings.Trim(v.Text);
                            }

                            break;
                        }
                }


                // 変更がなければ終了
                if (blbResult == false)
                    return;

                // 伝区取得
                spdSheet = spd1_Main;
                // The row's hidden DENKU_CD is read and m_Denku is resolved from it before the
                // switch, so every case starts with the slip type stored on the row being edited.
                // In the DENKU_NM case this is the value before the new code is written.
                ssJJD = SpdComm.GetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx_Hide.DENKU_CD].Dan, m_SpdInfo.Fld[(int)SpdColIdx_Hide.DENKU_CD].Retu);
                spd1_Main = spdSheet;
                FK07.FK07_GetDenkuIdx(ref m_Denku, ssJJD);

                switch (siPI_SpdID)
                {
                    // ------------------------------------
                    // 項目毎のスプレッドセルValue更新
                    // ------------------------------------
                    case (int)SpdColIdx.JLINE_NO:
                        {
                            // No cell is written in this case, so bIs is forced true to make the
                            // row-state update at the end run. A JMEI_SEQ of 0 in
                            // m_MeisaiInput_JLineNo selects clearing the order-derived data; any
                            // other value loads it into the row.
                            bIs = true;

                            if (m_MeisaiInput_JLineNo.JMEI_SEQ == 0)
                                // 受注データクリア
                                SpdInput_On_JLineNo_Clear(Cur_Dan, true);
                            else
                                // 受注データ入力
                                SpdInput_On_JLineNo_Input(Cur_Dan, m_MeisaiInput_JLineNo, true);

                            // 画面描画
                            Application.DoEvents();
                            break;
                        }

                    case (int)SpdColIdx.DENKU_NM:
                        {
                            // 伝区
                            spdSheet = spd1_Main;
                            // The selected item's Tag goes into the hidden DENKU_CD cell. The
                            // visible name and SpdInput_On_Denku follow only when that write sets
                            // bIs.
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx_Hide.DENKU_CD].Dan, m_SpdInfo.Fld[(int)SpdColIdx_Hide.DENKU_CD].Retu, ssOUTV_TANKAFL, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                            {
                                spdSheet = spd1_Main;
                                // bTmp is reset before each secondary write, and its result is not
                                // used afterwards. Only the main cell's write decides bIs.
                                bTmp = false;
                                SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.DENKU_NM].Dan, m_SpdInfo.Fld[(int)SpdColIdx.DENKU_NM].Retu, ssOUTV_TANKAFLTEXT, ref bTmp);
                                spd1_Main = spdSheet;

                                SpdInput_On_Denku(Cur_Dan, true);
                            }

                            break;
                        }

                    case (int)SpdColIdx.HIN_CD:
                        {
                            // An empty code clears the cached item record. A code equal to the
                            // cached HIN_CD skips the lookup. Otherwise FK02_Search_Hin returning
                            // 0 accepts the found item, and any other result blanks the editor,
                            // clears its Modified flag and clears the cache.
                            if (Operators.CompareString(ssOUTV, "", false) == 0)
                            {
                                m_MeisaiInput_Hin.Initialize();
                            }
                            else if (Operators.CompareString(ssOUTV, m_MeisaiInput_Hin.HIN_CD, false) != 0)
                            {
                                if (FK02.FK02_Search_Hin(ssOUTV, false, FK02.FK02Siyokbn.SiyoOn, "", "") == 0)
                                {
                                    m_MeisaiInput_Hin = FK02.gusrFK02_Hin;
                                }
                                else
                                {
                                    // This cast assumes the editor for HIN_CD is a
                                    // Ctl_GcColorText.
                                    var v = (Ctl_GcColorText)m_curEditor;
                                    v.Text = "";
                                    ((GrapeCity.Win.Editors.EditBase)v).Modified = false;
                                    m_MeisaiInput_Hin.Initialize();
                                    ssOUTV = "";
                                }
                            }

                            spdSheet = spd1_Main;
                            // The cell is written after the lookup, so an unknown code is stored
                            // as "". SpdInput_On_HinCd_Clear then runs instead of the input
                            // handler.
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.HIN_CD].Dan, m_SpdInfo.Fld[(int)SpdColIdx.HIN_CD].Retu, ssOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                            {
                                // 品目コードがブランクはクリア処理
                                if (Operators.CompareString(ssOUTV, "", false) == 0)
                                    SpdInput_On_HinCd_Clear(Cur_Dan, true);
                                else
                                    SpdInput_On_HinCd_Input(Cur_Dan, m_MeisaiInput_Hin, true);

                                // 画面描画
                                Application.DoEvents();
                            }
                            break;
                        }

                    case (int)SpdColIdx.SOUKO_CD:
                        {
                            // 倉庫コード初期セット
                            if (Operators.CompareString(m_MeisaiInput_Souko.SOUKO_CD.Trim(), "", false) == 0)
                            {
                                // When no warehouse is cached, it is looked up from the text of
                                // txtEditorStr_Cd with SiyoAll. The code, name and business code
                                // are copied from FK02.gusrFK02_Souko. The cell is always written
                                // from m_MeisaiInput_Souko, not from ssOUTV.
                                FK02.FK02_Search_Souko(txtEditorStr_Cd.Text.Trim(), false, FK02.FK02Siyokbn.SiyoAll, "");
                                m_MeisaiInput_Souko.SOUKO_CD = FK02.gusrFK02_Souko.SOUKO_CD.Trim();
                                m_MeisaiInput_Souko.SOUKO_RM = FK02.gusrFK02_Souko.SOUKO_RM.Trim();
                                m_MeisaiInput_Souko.Souko_JIGYOU_CD = FK02.gusrFK02_Souko.JIGYOU_CD.Trim();
                            }

                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.SOUKO_CD].Dan, m_SpdInfo.Fld[(int)SpdColIdx.SOUKO_CD].Retu, m_MeisaiInput_Souko.SOUKO_CD, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                            {
                                spdSheet = spd1_Main;
                                bTmp = false;
                                // After a warehouse change, the name and business code follow the
                                // code. Lot number, lot serial, sell-by date, lot-in date, old
                                // cost price and the STANKA_KEISAN_RYOUGAI flag are reset, so no
                                // lot data from the previous warehouse stays on the row before
                                // SpdInput_On_Souko runs.
                                SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.SOUKO_RM].Dan, m_SpdInfo.Fld[(int)SpdColIdx.SOUKO_RM].Retu, m_MeisaiInput_Souko.SOUKO_RM, ref bTmp);
                                spd1_Main = spdSheet;

                                spdSheet = spd1_Main;
                                bTmp = false;
                                SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx_Hide.SOUKO_JIGYOU_CD].Dan, m_SpdInfo.Fld[(int)SpdColIdx_Hide.SOUKO_JIGYOU_CD].Retu, m_MeisaiInput_Souko.Souko_JIGYOU_CD, ref bTmp);
                                spd1_Main = spdSheet;

                                // ロット関連をクリア
                                spdSheet = spd1_Main;
                                bTmp = false;
                                SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.LOT_NO].Dan, m_SpdInfo.Fld[(int)SpdColIdx.LOT_NO].Retu, "", ref bTmp);
                                spd1_Main = spdSheet;

                                spdSheet = spd1_Main;
                                bTmp = false;
                                SpdComm.SetCellValue_Integer(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.LOT_RENBAN].Dan, m_SpdInfo.Fld[(int)SpdColIdx.LOT_RENBAN].Retu, 0, ref bTmp);
                                spd1_Main = spdSheet;

                                spdSheet = spd1_Main;
                                bTmp = false;
                                SpdComm.SetCellValue_Date(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.SELL_BY_YMD].Dan, m_SpdInfo.Fld[(int)SpdColIdx.SELL_BY_YMD].Retu, "", ref bTmp);
                                spd1_Main = spdSheet;

                                spdSheet = spd1_Main;
                                bTmp = false;
                                SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx_Hide.LOT_IN_YMD].Dan, m_SpdInfo.Fld[(int)SpdColIdx_Hide.LOT_IN_YMD].Retu, "", ref bTmp);
                                spd1_Main = spdSheet;

                                spdSheet = spd1_Main;
                                bTmp = false;
                                SpdComm.SetCellValue_Integer(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx_Hide.OLD_GEN_TANKA].Dan, m_SpdInfo.Fld[(int)SpdColIdx_Hide.OLD_GEN_TANKA].Retu, 0, ref bTmp);
                                spd1_Main = spdSheet;

                                spdSheet = spd1_Main;
                                bTmp = false;
                                SpdComm.SetCellValue_Boolean(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.STANKA_KEISAN_RYOUGAI].Dan, m_SpdInfo.Fld[(int)SpdColIdx.STANKA_KEISAN_RYOUGAI].Retu, false, ref bTmp);
                                spd1_Main = spdSheet;

                                SpdInput_On_Souko(Cur_Dan, true);
                            }

                            break;
                        }

                    case (int)SpdColIdx.LOT_NO:
                        {
                            // bGenTanka receives the result of the GEN_TANKA write alone, so the
                            // cost recalculation at the end of this case runs only when that cell
                            // reports a change.
                            bool bGenTanka = false;

                            spdSheet = spd1_Main;
                            bTmp = false;
                            // The lot number text comes from the editor, but every other lot field
                            // comes from m_MeisaiInput_LotNo, which must already describe the
                            // chosen lot.
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.LOT_NO].Dan, m_SpdInfo.Fld[(int)SpdColIdx.LOT_NO].Retu, ssOUTV, ref bTmp);
                            spd1_Main = spdSheet;

                            spdSheet = spd1_Main;
                            // In this case bIs comes from the LOT_RENBAN write, not from the
                            // LOT_NO text. A new lot number with the same serial therefore gives
                            // bIs only if the serial cell itself reports a change.
                            SpdComm.SetCellValue_Integer(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.LOT_RENBAN].Dan, m_SpdInfo.Fld[(int)SpdColIdx.LOT_RENBAN].Retu, m_MeisaiInput_LotNo.LOT_RENBAN, ref bIs);
                            spd1_Main = spdSheet;

                            spdSheet = spd1_Main;
                            bTmp = false;
                            SpdComm.SetCellValue_Date(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.SELL_BY_YMD].Dan, m_SpdInfo.Fld[(int)SpdColIdx.SELL_BY_YMD].Retu, m_MeisaiInput_LotNo.SELL_BY_YMD, ref bTmp);
                            spd1_Main = spdSheet;

                            //-----------------------------
                            // 原単価
                            //-----------------------------
                            if (m_MeisaiInput_LotNo.JUR_HISSU_FL == 0) // 重量必須フラグ 0:原単価を参照する
                                sdcOUTV_Tanka = m_MeisaiInput_LotNo.LOT_GENTANKA;
                            else // 重量必須フラグ 1:重量原単価を参照する
                                sdcOUTV_Tanka = m_MeisaiInput_LotNo.LOT_GENTANKA_JYU;

                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_Decimal(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.GEN_TANKA].Dan, m_SpdInfo.Fld[(int)SpdColIdx.GEN_TANKA].Retu, sdcOUTV_Tanka, ref bGenTanka);
                            spd1_Main = spdSheet;

                            spdSheet = spd1_Main;
                            bTmp = true;
                            // OLD_GEN_TANKA gets the same lot-derived unit cost as GEN_TANKA,
                            // keeping a copy beside the editable cost cell.
                            SpdComm.SetCellValue_Decimal(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx_Hide.OLD_GEN_TANKA].Dan, m_SpdInfo.Fld[(int)SpdColIdx_Hide.OLD_GEN_TANKA].Retu, sdcOUTV_Tanka, ref bTmp);
                            spd1_Main = spdSheet;

                            // 規格
                            spdSheet = spd1_Main;
                            bTmp = true;
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.KIKAKU].Dan, m_SpdInfo.Fld[(int)SpdColIdx.KIKAKU].Retu, m_MeisaiInput_LotNo.KIKAKU, ref bTmp);
                            spd1_Main = spdSheet;

                            // 単位名
                            spdSheet = spd1_Main;
                            bTmp = true;
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.URI_TANI].Dan, m_SpdInfo.Fld[(int)SpdColIdx.URI_TANI].Retu, m_MeisaiInput_LotNo.TANI_NM, ref bTmp);
                            spd1_Main = spdSheet;

                            spdSheet = spd1_Main;
                            bTmp = true;
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx_Hide.LOT_IN_YMD].Dan, m_SpdInfo.Fld[(int)SpdColIdx_Hide.LOT_IN_YMD].Retu, m_MeisaiInput_LotNo.LOT_IN_YMD, ref bTmp);
                            spd1_Main = spdSheet;

                            // A blank lot number also clears the STANKA_KEISAN_RYOUGAI flag.
                            if (Operators.CompareString(ssOUTV, "", false) == 0)
                            {
                                spdSheet = spd1_Main;
                                bTmp = false;
                                SpdComm.SetCellValue_Boolean(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.STANKA_KEISAN_RYOUGAI].Dan, m_SpdInfo.Fld[(int)SpdColIdx.STANKA_KEISAN_RYOUGAI].Retu, false, ref bTmp);
                                spd1_Main = spdSheet;
                            }

                            // 原単価が変更されたら再計算する
                            if (bGenTanka)
                                SpdInput_On_GenTanka(Cur_Dan, true);

                            break;
                        }

                    // Both quantity columns share one branch: m_SpdInfo.Fld[siPI_SpdID] addresses
                    // whichever column was edited. SpdInput_On_IriSur_CaseSur then recomputes the
                    // quantities.
                    case (int)SpdColIdx.IRI_SUR:
                    case (int)SpdColIdx.CASE_SUR:
                        {

                            // エディタ入力時
                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_Decimal(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[siPI_SpdID].Dan, m_SpdInfo.Fld[siPI_SpdID].Retu, sdcOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                                // 数量計算
                                SpdInput_On_IriSur_CaseSur(Cur_Dan, true, true);

                            break;
                        }

                    case (int)SpdColIdx.IRI_TANI:
                        {

                            // Com06_StrCut with length 4 limits the unit text before it is stored.
                            // No recalculation follows for this column.
                            ssOUTV = Com06.Com06_StrCut(ssOUTV, 4, "L", false).Trim();

                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.IRI_TANI].Dan, m_SpdInfo.Fld[(int)SpdColIdx.IRI_TANI].Retu, ssOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            break;
                        }

                    case (int)SpdColIdx.URI_TANKA_FL:
                        {

                            spdSheet = spd1_Main;
                            // The item is fetched again from the row's own HIN_CD cell rather than
                            // taken from the cache. This keeps m_MeisaiInput_Hin matched to this
                            // row before SpdInput_On_TankaFl uses it.
                            string sHinCd = SpdComm.GetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.HIN_CD].Dan, m_SpdInfo.Fld[(int)SpdColIdx.HIN_CD].Retu);
                            spd1_Main = spdSheet;
                            FK02.FK02_Search_Hin(sHinCd, false, FK02.FK02Siyokbn.SiyoOn, "", "");
                            m_MeisaiInput_Hin = FK02.gusrFK02_Hin;

                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_Integer(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.URI_TANKA_FL].Dan, m_SpdInfo.Fld[(int)SpdColIdx.URI_TANKA_FL].Retu, Conversions.ToInteger(ssOUTV), ref bIs);
                            spd1_Main = spdSheet;


                            if (bIs)
                            {
                                string sTankaFlNm = "";
                                // Maps the stored price-basis value to its display name. Any value
                                // outside parSur, parCase and parJur gets an empty name.
                                switch ((FKDef.genmTankaFl)Conversions.ToInteger(ssOUTV))
                                {
                                    case FKDef.genmTankaFl.parSur:
                                        {
                                            sTankaFlNm = C_TANKAFL_NM_SUR;
                                            break;
                                        }
                                    case FKDef.genmTankaFl.parCase:
                                        {
                                            sTankaFlNm = C_TANKAFL_NM_CASE;
                                            break;
                                        }
                                    case FKDef.genmTankaFl.parJur:
                                        {
                                            sTankaFlNm = C_TANKAFL_NM_JUR;
                                            break;
                                        }

                                    default:
                                        {
                                            sTankaFlNm = "";
                                            break;
                                        }
                                }

                                spdSheet = spd1_Main;
                                bTmp = false;
                                SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.URI_TANKA_FL_NM].Dan, m_SpdInfo.Fld[(int)SpdColIdx.URI_TANKA_FL_NM].Retu, sTankaFlNm, ref bTmp);
                                spd1_Main = spdSheet;

                                SpdInput_On_TankaFl(Cur_Dan, m_MeisaiInput_Hin, true);
                            }

                            break;
                        }

                    // JUR, SUR, GEN_TANKA, GEN_KIN and URI_TANKA all follow one pattern. The
                    // decimal editor value is stored, and the column's own SpdInput_On_* handler
                    // runs only when bIs is set.
                    case (int)SpdColIdx.JUR:
                        {

                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_Decimal(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.JUR].Dan, m_SpdInfo.Fld[(int)SpdColIdx.JUR].Retu, sdcOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                                SpdInput_On_Jur(Cur_Dan, true);

                            break;
                        }

                    case (int)SpdColIdx.SUR:
                        {

                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_Decimal(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.SUR].Dan, m_SpdInfo.Fld[(int)SpdColIdx.SUR].Retu, sdcOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                                SpdInput_On_Sur(Cur_Dan, true);

                            break;
                        }

                    case (int)SpdColIdx.URI_TANI:
                        {

                            // Same 4-length limit as IRI_TANI. The sales unit text is stored
                            // without any recalculation.
                            ssOUTV = Com06.Com06_StrCut(ssOUTV, 4, "L", false).Trim();

                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.URI_TANI].Dan, m_SpdInfo.Fld[(int)SpdColIdx.URI_TANI].Retu, ssOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            break;
                        }

                    case (int)SpdColIdx.GEN_TANKA:
                        {

                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_Decimal(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.GEN_TANKA].Dan, m_SpdInfo.Fld[(int)SpdColIdx.GEN_TANKA].Retu, sdcOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                                SpdInput_On_GenTanka(Cur_Dan, true);

                            break;
                        }

                    case (int)SpdColIdx.GEN_KIN:
                        {
                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_Decimal(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.GEN_KIN].Dan, m_SpdInfo.Fld[(int)SpdColIdx.GEN_KIN].Retu, sdcOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                                SpdInput_On_Genka(Cur_Dan, true);

                            break;
                        }

                    case (int)SpdColIdx.URI_TANKA:
                        {
                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_Decimal(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.URI_TANKA].Dan, m_SpdInfo.Fld[(int)SpdColIdx.URI_TANKA].Retu, sdcOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                                SpdInput_On_Tanka(Cur_Dan, true);

                            break;
                        }

                    case (int)SpdColIdx.URI_KIN:
                        {
                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_Decimal(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.URI_KIN].Dan, m_SpdInfo.Fld[(int)SpdColIdx.URI_KIN].Retu, sdcOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                            {
                                // 伝票番号が999999999の場合は、編集可能な行の売上金額を合計する
                                if (m_UriNew.DEN_NO == 999999999)
                                {
                                    int iCur_Dan;
                                    decimal sdcCur_Amount;

                                    sdcCur_Amount = 0;
                                    for (iCur_Dan = 0; iCur_Dan <= checked(this.spd1_Main.RowCount - m_SpdInfo.DanSuu); iCur_Dan += m_SpdInfo.DanSuu)
                                    {
                                        decimal sdcTmp_Tanka;

                                        sdcTmp_Tanka = 0;

                                        spdSheet = spd1_Main;
                                        // Only blocks whose URI_KIN cell is editable contribute to
                                        // the total. Locked rows are skipped.
                                        bool bEditable = SpdComm.GetCellState_Editable(ref spdSheet, iCur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.URI_KIN].Dan, m_SpdInfo.Fld[(int)SpdColIdx.URI_KIN].Retu);
                                        spd1_Main = spdSheet;
                                        if (bEditable)
                                        {
                                            spdSheet = spd1_Main;
                                            sdcTmp_Tanka = SpdComm.GetCellValue_Decimal(ref spdSheet, iCur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.URI_KIN].Dan, m_SpdInfo.Fld[(int)SpdColIdx.URI_KIN].Retu);
                                            spd1_Main = spdSheet;
                                            sdcCur_Amount = sdcCur_Amount + sdcTmp_Tanka;
                                        }
                                    }

                                    SetNumericLabelText(lblGokeiKin, sdcCur_Amount);

                                }
                                else
                                    SpdInput_On_Kin(Cur_Dan, true);
                            }

                            break;
                        }

                    case (int)SpdColIdx.ZEI_KBN_NM:
                        {
                            spdSheet = spd1_Main;
                            // Works like DENKU_NM: the selected item's Tag goes into the hidden
                            // ZEI_KBN cell. The name and SpdInput_On_Kazei follow only when that
                            // write sets bIs.
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx_Hide.ZEI_KBN].Dan, m_SpdInfo.Fld[(int)SpdColIdx_Hide.ZEI_KBN].Retu, ssOUTV_TANKAFL, ref bIs);
                            spd1_Main = spdSheet;

                            if (bIs)
                            {
                                spdSheet = spd1_Main;
                                bTmp = false;
                                SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.ZEI_KBN_NM].Dan, m_SpdInfo.Fld[(int)SpdColIdx.ZEI_KBN_NM].Retu, ssOUTV_TANKAFLTEXT, ref bTmp);
                                spd1_Main = spdSheet;

                                SpdInput_On_Kazei(Cur_Dan, true);
                            }

                            break;
                        }

                    case (int)SpdColIdx.HIN_RM:
                    case (int)SpdColIdx.KIKAKU:
                        {
                            spdSheet = spd1_Main;
                            // Item name and specification are stored as typed with no
                            // recalculation. bIs still drives the row-state update at the end.
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[siPI_SpdID].Dan, m_SpdInfo.Fld[siPI_SpdID].Retu, ssOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            break;
                        }
                    case (int)SpdColIdx.MEISAI_BIKO:
                        {
                            // 明細備考
                            string sMeiBiko = "";
                            string sMeiBiko2 = "";
                            if (Operators.CompareString(ssOUTV, "", false) != 0)
                            {
                                List<string> oArray = new List<string>();
                                // Line breaks are normalised to \r before splitting. For example,
                                // "abc\r\ndef\nghi" becomes abc, def and ghi. Only the first two
                                // lines are kept, each trimmed and limited to 20 by Com06_StrCut;
                                // any further lines are dropped.
                                string[] TempArray = new StringReader(ssOUTV).ReadToEnd().Replace("\r\n", "\r").Replace("\n", "\r").Split(Conversions.ToChar("\r"));
                                for (int idx = 0; idx < TempArray.Length; idx++)
                                {
                                    string vItem = TempArray[idx];
                                    oArray.Add(vItem);
                                }

                                // A single line writes only MEISAI_BIKO and leaves MEISAI_BIKO2 as
                                // it was. Two or more lines fill both cells.
                                if (Conversions.ToInteger(oArray.Count - 1) == 0)
                                {
                                    sMeiBiko = Com06.Com06_StrCut(oArray[0].Trim(), 20, "L", false).Trim();

                                    spdSheet = spd1_Main;
                                    SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.MEISAI_BIKO].Dan, m_SpdInfo.Fld[(int)SpdColIdx.MEISAI_BIKO].Retu, sMeiBiko, ref bIs);
                                    spd1_Main = spdSheet;
                                }
                                else
                                {
                                    for (int i = 0, loopTo1 = Conversions.ToInteger(oArray.Count - 1); i <= loopTo1; i++)
                                    {
                                        switch (i)
                                        {
                                            case 0:
                                                {
                                                    sMeiBiko = Com06.Com06_StrCut(oArray[i].Trim(), 20, "L", false).Trim();

                                                    spdSheet = spd1_Main;
                                                    SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.MEISAI_BIKO].Dan, m_SpdInfo.Fld[(int)SpdColIdx.MEISAI_BIKO].Retu, sMeiBiko, ref bIs);
                                                    spd1_Main = spdSheet;

                                                    break;
                                                }

                                            case 1:
                                                {
                                                    sMeiBiko2 = Com06.Com06_StrCut(oArray[i].Trim(), 20, "L", false).Trim();

                                                    spdSheet = spd1_Main;
                                                    SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.MEISAI_BIKO2].Dan, m_SpdInfo.Fld[(int)SpdColIdx.MEISAI_BIKO2].Retu, sMeiBiko2, ref bIs);
                                                    spd1_Main = spdSheet;

                                                    break;
                                                }
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // An empty editor clears only MEISAI_BIKO. MEISAI_BIKO2 keeps its
                                // value.
                                sMeiBiko = "";

                                spdSheet = spd1_Main;
                                SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.MEISAI_BIKO].Dan, m_SpdInfo.Fld[(int)SpdColIdx.MEISAI_BIKO].Retu, sMeiBiko, ref bIs);
                                spd1_Main = spdSheet;
                            }

                            break;
                        }

                    case (int)SpdColIdx.MEISAI_BIKO2:
                        {
                            // When MEISAI_BIKO2 is edited directly, its text gets the same
                            // 20-length limit as the lines split from MEISAI_BIKO.
                            ssOUTV = Com06.Com06_StrCut(ssOUTV, 20, "L", false).Trim();
                            spdSheet = spd1_Main;
                            SpdComm.SetCellValue_String(ref spdSheet, Cur_Dan + m_SpdInfo.Fld[(int)SpdColIdx.MEISAI_BIKO2].Dan, m_SpdInfo.Fld[(int)SpdColIdx.MEISAI_BIKO2].Retu, ssOUTV, ref bIs);
                            spd1_Main = spdSheet;

                            break;
                        }

                    default:
                        {
                            // A numeric Tag that matches no handled column ends with a message and
                            // leaves the row state unchanged.
                            ssMsg = "カレントセルに該当するスプレッド項目Idxがありません。(CellUpdateFromEditor関数)" + Constants.vbCrLf + "m_curEditor.Tag = " + Conversions.ToString(m_curEditor.Tag);
                            return;
                        }
                }


                // The row-state change runs only when the main write of a case set bIs, or when
                // the JLINE_NO case forced it.
                if (bIs)
                {
                    // 行状態変更
                    ChangeKosinBtnStateToCanUse();
                }


                return;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception objErr = ex;
                var objTrace = new StackTrace().GetFrame(0);
                // GetFrame(0) of a new StackTrace is the current method, so the message names this
                // method and its class after the exception text. The finally block then shows it.
                ssMsg = objErr.Message + Constants.vbCrLf + Constants.vbCrLf + objTrace.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + objTrace.GetMethod().Name;
                ProjectData.ClearProjectError();
                return;
            }
            finally
            {
                // ＜確認用＞　エラー時はメッセージを出す
                if (Operators.CompareString(ssMsg, "", false) != 0)
                {
                    MessageBox.Show(ssMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>
        /// 同一受信データ・受注伝票明細Seqの行がスプレッドにあるか調べる
        /// </summary>
        /// <param name="PI_JDataNo">受信データSeq</param>
        /// <param name="PI_JMeiSeq">受注伝票明細Seq</param>
        /// <param name="PI_JogaiFirstRow">検索対象から除く行番号</param>
        /// <returns>0：該当あり、15：該当なし、-255：エラー</returns>
        private int SearchJMeiSeq_In_SpdRows(int PI_JDataNo, int PI_JMeiSeq, int PI_JogaiFirstRow)
        {
            // The value -255 is returned only when an exception is caught. Both normal exits
            // overwrite it with 0 or 15.
            int functionReturnValue = -255;

            // ***** 引数 *****
            // PI_JDataNo：受信データSeq
            // PI_JMeiSeq：受注伝票明細Seq
            // PI_JogaiFirstRow：検索対象から除く行番号

            // ***** 戻り値 *****
            //    0：該当あり
            //   15：該当なし
            // -255：エラー


            // *****************
            // *** 変数定義 ***
            // *****************


            int iRow;
            int S_DNO_JYUTYU_NO;
            int S_DNO_JYU_EDA;

            SheetView spdSheet;
            string ssMsg = "";


            // スプレッドの最下行
            try
            {
                int Lst_Row, Dan_Suu;


                // When rows may be added, the last block is left out of the search. With RowCount
                // 10, DanSuu 2 and RowAdd true: Lst_Row = 9 - 2 = 7, and the loop visits rows 0,
                // 2, 4 and 6 while skipping block 8-9.
                Lst_Row = checked(spd1_Main.RowCount - 1);

                if (m_GamenKyoka.RowAdd)
                    Lst_Row = checked(Lst_Row - m_SpdInfo.DanSuu);


                Dan_Suu = m_SpdInfo.DanSuu;
                for (iRow = 0; iRow <= checked(Lst_Row - Dan_Suu + 1); iRow = checked(iRow + Dan_Suu)) // 行数を超えたら終了
                {

                    // 除外行判定
                    if (iRow != PI_JogaiFirstRow)
                    {
                        // 受信データSeq・受注伝票明細Seqの値を見る
                        spdSheet = spd1_Main;
                        S_DNO_JYUTYU_NO = SpdComm.GetCellValue_Integer(ref spdSheet, checked(iRow + m_SpdInfo.Fld[(int)SpdColIdx_Hide.JUSHIN_SEQ].Dan), m_SpdInfo.Fld[(int)SpdColIdx_Hide.JUSHIN_SEQ].Retu);
                        spd1_Main = spdSheet;
                        spdSheet = spd1_Main;
                        S_DNO_JYU_EDA = SpdComm.GetCellValue_Integer(ref spdSheet, checked(iRow + m_SpdInfo.Fld[(int)SpdColIdx_Hide.JMEI_SEQ].Dan), m_SpdInfo.Fld[(int)SpdColIdx_Hide.JMEI_SEQ].Retu);
                        spd1_Main = spdSheet;

                        // 一致チェック
                        if (S_DNO_JYUTYU_NO == PI_JDataNo & S_DNO_JYU_EDA == PI_JMeiSeq)
                        {
                            // 該当あり
                            functionReturnValue = 0;
                            // Returning from inside the try still runs the finally block, but
                            // ssMsg is empty here, so no message appears.
                            return functionReturnValue;
                        }
                    }
                }

                // 該当なし
                functionReturnValue = 15;

                return functionReturnValue;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception objErr = ex;
                var objTrace = new StackTrace().GetFrame(0);
                ssMsg = objErr.Message + Constants.vbCrLf + Constants.vbCrLf + objTrace.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + objTrace.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                // ＜確認用＞　エラー時はメッセージを出す
                if (Operators.CompareString(ssMsg, "", false) != 0)
                {
                    MessageBox.Show(ssMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            // This return is reached only after an exception, with the message already shown, so
            // the caller sees -255.
            return functionReturnValue;
        }

        #endregion

        #region "  ***** フォーム *****"
        //------------------------------------
        // フォーム
        // ------------------------------------

        /// <summary>
        /// フォームのProcessDialogKeyイベントをオーバーライドする(ここでは、Tab押下時に処理)
        /// </summary>
        /// <param name="keyData">押下されたキーを示すキー値</param>
        /// <returns>キーを処理したときはTrue、それ以外はFalse</returns>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            // Spreadのエディタ編集中にTabキーが押された場合は、次のコントロールへフォーカスを移動する
            bool functionReturnValue;
            // Characters 4 to 9 of the active control's name are compared with "Editor". For
            // txtEditorStr_Cd that slice is "Editor". Only a plain Tab matches: Shift+Tab carries
            // a modifier, so keyData differs from Keys.Tab and it goes to the base handler.
            if (Operators.CompareString(Strings.Mid(ActiveControl.Name, 4, 6), "Editor", false) == 0)
                if (keyData == Keys.Tab)
                {
                    // SetFocusToNextControl moves focus on from spd1 itself rather than from the
                    // editor. Returning true stops the base class from also processing the Tab.
                    Com09.SetFocusToNextControl(this, spd1, true, true, true);
                    functionReturnValue = true;
                }
                else
                    functionReturnValue = base.ProcessDialogKey(keyData);
            else
                functionReturnValue = base.ProcessDialogKey(keyData);
            return functionReturnValue;
        }
        #endregion

    }
}

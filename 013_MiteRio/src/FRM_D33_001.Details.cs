/*
 * Loads supplier and payee master data and fills a grid with the eligible purchase-slip lines so
 * that customs duty and expense amounts can be allocated across them. SubSirDenNoChanged loads a
 * slip into m_HaifusakiNew and passes its lines to SetSpdFromList, which rebuilds spd1_Main and
 * sets the weight and amount totals. ResetHaifuKin_AllLine then splits the txtKanzei and txtKeihi
 * amounts over the grid records in proportion to each line amount, using m_nKinTotal from the last
 * rebuild as the divisor. RefreshTotal sums the allocated columns back out of the grid and updates
 * the gap labels, and SubKanzeiSyokeihiChanged reuses those totals when the entered amounts
 * change. GetSirskStruct separately resolves the payee for a supplier and copies its closing-day
 * and collection settings into m_SimeYmdChkArgs. Each grid record spans m_SpdInfo.DanSuu sheet
 * rows, and every cell is addressed as record start row plus the field's Dan offset, in column
 * Retu.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using FarPoint.Win.Spread;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    public partial class FRM_D33_001 : FRM_COM01_001
    {
        // ***************************************************************************
        //                     メソッド　　　　　　　　　　　　　　
        // ***************************************************************************


        /// <summary>
        /// 支払先に関連する構造情報取得
        /// </summary>
        /// <param name="PI_SirskCd">仕入先コード</param>
        /// <param name="PI_SihskCd">支払先コード</param>
        /// <param name="PI_FindSiyoKbn">使用区分検索設定</param>
        /// <returns>結果</returns>
        private int GetSirskStruct(string PI_SirskCd, string PI_SihskCd, MstDef.defFindSiyoKbn PI_FindSiyoKbn = MstDef.defFindSiyoKbn.SiyoOn)
        {
            // -255 is the result for every failure path except the supplier-not-found case, which
            // returns 15; 0 is set only after all three structures are filled.
            int functionReturnValue = -255;
            string strMsg = "";

            try
            {
                // All three structures are cleared first, so a failed lookup leaves them in their
                // initialized state rather than holding the previous supplier's values.
                m_Sirsk.Initialize();
                m_SimeYmdChkArgs.Initialize();
                m_Sihsk.Initialize();

                int lngRtn;
                // GetOneSirsk fills strMsg itself on failure; any message it sets is still shown
                // by the finally block, even on the early returns below, because a return inside
                // try runs finally first.
                lngRtn = m_clsSirsk.GetOneSirsk(PI_SirskCd, ref strMsg, ref PI_FindSiyoKbn);
                if (lngRtn == 0)
                {
                    m_Sirsk = m_clsSirsk.myData;
                }
                else if (lngRtn == 15)
                {
                    // 15 is passed back to the caller unchanged, so it can tell this case apart
                    // from the generic -255 failure.
                    functionReturnValue = 15;
                    return functionReturnValue;
                }
                else
                {
                    return functionReturnValue;
                }

                // The payee is chosen in this order: blank payee code, payee equal to the
                // supplier, payee equal to the supplier's own registered payee, and only then a
                // separate master lookup.
                if ((PI_SihskCd.Trim() ?? "") == ("" ?? ""))
                {
                    //支払先＝仕入先
                    m_Sihsk = m_clsSirsk.OyaData;
                }
                else if ((PI_SihskCd.Trim() ?? "") == (PI_SirskCd.Trim() ?? ""))
                {
                    // The payee is the supplier itself, so the supplier record already read serves
                    // as the payee and no second lookup is needed.
                    m_Sihsk = m_Sirsk;
                }
                else if ((PI_SihskCd.Trim() ?? "") == (m_Sirsk.SIHSK_CD.Trim() ?? ""))
                {
                    // The code matches the payee registered on the supplier, so OyaData from the
                    // first GetOneSirsk call is reused instead of querying again.
                    m_Sihsk = m_clsSirsk.OyaData;
                }
                else
                {
                    // The second lookup searches with All instead of the caller's usage filter, so
                    // a payee can still be found when the filter would have excluded it.
                    PI_FindSiyoKbn = MstDef.defFindSiyoKbn.All;
                    lngRtn = m_clsSirsk.GetOneSirsk(PI_SihskCd, ref strMsg, ref PI_FindSiyoKbn);
                    if (lngRtn == 0)
                    {
                        m_Sihsk = m_clsSirsk.myData;
                    }
                    else
                    {
                        // Only result 15 gets this message; any other nonzero result returns -255
                        // with whatever message GetOneSirsk left in strMsg.
                        if (lngRtn == 15)
                        {
                            strMsg = "システムエラーです。" + "\r\n" + "処理対象の仕入データの支払先のマスタのデータが削除されています。";
                        }

                        return functionReturnValue;
                    }
                }

                //締日回収の条件ｾｯﾄ (締日関連要素)
                ref FK01.gtypSimeYmdChkArgs t = ref m_SimeYmdChkArgs;
                // t is a ref local, so each assignment below writes directly into the
                // m_SimeYmdChkArgs field rather than into a copy.
                t.SIME_TYPE = m_Sihsk.SIME_TYPE;
                // Slot 0 of the collection arrays holds the per-occasion collection code and name
                // and has no closing day; slots 1 to 3 pair a closing day with its collection code
                // and name.
                t.KAISYU_CD[0] = Strings.Trim(m_Sihsk.KAISYU_CD_TUDO);
                t.KAISYU_NM[0] = Strings.Trim(m_Sihsk.KAISYU_NM_TUDO);
                // Closing days are padded to two characters, so a day of 5 becomes "05" while 25
                // stays "25".
                t.SIME_YMD[1] = Conversions.ToString(m_Sihsk.SIME_YMD1).PadLeft(2, '0');
                t.KAISYU_CD[1] = Strings.Trim(m_Sihsk.KAISYU_CD1);
                t.KAISYU_NM[1] = Strings.Trim(m_Sihsk.KAISYU_NM1);
                t.SIME_YMD[2] = Conversions.ToString(m_Sihsk.SIME_YMD2).PadLeft(2, '0');
                t.KAISYU_CD[2] = Strings.Trim(m_Sihsk.KAISYU_CD2);
                t.KAISYU_NM[2] = Strings.Trim(m_Sihsk.KAISYU_NM2);
                t.SIME_YMD[3] = Conversions.ToString(m_Sihsk.SIME_YMD3).PadLeft(2, '0');
                t.KAISYU_CD[3] = Strings.Trim(m_Sihsk.KAISYU_CD3);
                t.KAISYU_NM[3] = Strings.Trim(m_Sihsk.KAISYU_NM3);
                // Slots 0 and 1 of the KET_ arrays are always cleared, because no value from the
                // payee record is copied into them.
                t.KET_MD[0] = "";
                t.KET_KAISYU_CD[0] = "";
                t.KET_KAISYU_NM[0] = "";
                t.KET_MD[1] = "";
                t.KET_KAISYU_CD[1] = "";
                t.KET_KAISYU_NM[1] = "";


                functionReturnValue = 0;

            }
            catch (Exception ex)
            {
                // Frame 0 of a new StackTrace is this method, so the message names this class and
                // method after the exception text.
                StackFrame stf = new StackTrace().GetFrame(0);
                strMsg = ex.Message + "\r\n" + "\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
            }

            finally
            {
                if ((strMsg ?? "") != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }

            return functionReturnValue;
        }

        /// <summary>
        /// 指定の明細情報を表示エリアにセット
        /// </summary>
        /// <param name="PI_Bd">明細情報リスト</param>
        /// <param name="PO_ErrMsg">エラーメッセージ</param>
        /// <returns>結果</returns>
        private int SetSpdFromList(List<CLS_D31_Sir.gtypSirBd> PI_Bd, ref string PO_ErrMsg)
        {
            // Returns 0 on success or -255 on an exception. Unlike the other methods here, it
            // shows no message box and only hands the text back through PO_ErrMsg.
            int functionReturnValue = -255;

            try
            {
                int i;
                int ii;
                bool blnFind;
                int spdRow = 0;
                FarPoint.Win.Spread.SheetView sheet;
                bool blnOpt;

                PO_ErrMsg = "";

                // Clearing the rows and both totals means each call rebuilds the grid from the
                // list, so m_nJurTotal and m_nKinTotal only ever cover the lines currently shown.
                spd1_Main.RowCount = 0;
                m_nJurTotal = 0m;
                m_nKinTotal = 0m;

                // u is a ref to m_SpdInfo, the layout that maps each field index to a row offset
                // (Dan) and a column (Retu) within a record.
                ref SpdComm2.gtypSpdInfo u = ref m_SpdInfo;

                for (int intRow = 0, loopTo = PI_Bd.Count - 1; intRow <= loopTo; intRow += 1)
                {
                    // Lines whose LINE_NO is at or above FK01.gunyTAX_LAST_LINE_NO are skipped
                    // before the slip-type check, so they never reach the grid or the totals.
                    blnFind = false;

                    // 消費税以外
                    if (PI_Bd[intRow].LINE_NO < FK01.gunyTAX_LAST_LINE_NO)
                    {
                        string strDenKu;
                        strDenKu = PI_Bd[intRow].DENKU_CD;
                        // Only slip types 110, 120 and 130 produce a grid record; any other type,
                        // including null, matches no case and is skipped.
                        switch (strDenKu ?? "")
                        {
                            case "110":
                            case "120":
                            case "130":
                                {
                                    // 仕入
                                    SpdAddNewRow(spd1_Main.RowCount);
                                    // spdRow counts only the records added, so the start row does
                                    // not depend on skipped lines; with DanSuu 2, the third added
                                    // record starts at sheet row 4.
                                    i = spdRow * u.DanSuu;

                                    // No
                                    spd1_Main.RowHeader.Cells[i, 0].Value = PI_Bd[intRow].LINE_NO;
                                    // 伝区
                                    { ref SpdComm2.gtypSpdFldInfo withBlock = ref u.Fld[0]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_String(ref sheet, i + withBlock.Dan, withBlock.Retu, PI_Bd[intRow].DENKU_RM, ref blnOpt); spd1_Main = sheet; }
                                    // 品目CD
                                    { ref SpdComm2.gtypSpdFldInfo withBlock1 = ref u.Fld[1]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_String(ref sheet, i + withBlock1.Dan, withBlock1.Retu, PI_Bd[intRow].HIN_CD, ref blnOpt); spd1_Main = sheet; }
                                    // 品名
                                    { ref SpdComm2.gtypSpdFldInfo withBlock2 = ref u.Fld[2]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_String(ref sheet, i + withBlock2.Dan, withBlock2.Retu, PI_Bd[intRow].HIN_NM1, ref blnOpt); spd1_Main = sheet; }
                                    // 規格
                                    { ref SpdComm2.gtypSpdFldInfo withBlock3 = ref u.Fld[3]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_String(ref sheet, i + withBlock3.Dan, withBlock3.Retu, PI_Bd[intRow].KIKAKU, ref blnOpt); spd1_Main = sheet; }
                                    // ロットNo
                                    { ref SpdComm2.gtypSpdFldInfo withBlock4 = ref u.Fld[4]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_String(ref sheet, i + withBlock4.Dan, withBlock4.Retu, PI_Bd[intRow].LOT_NO, ref blnOpt); spd1_Main = sheet; }
                                    // ロット連番
                                    { ref SpdComm2.gtypSpdFldInfo withBlock5 = ref u.Fld[5]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_String(ref sheet, i + withBlock5.Dan, withBlock5.Retu, Conversions.ToString(PI_Bd[intRow].LOT_RENBAN), ref blnOpt); spd1_Main = sheet; }

                                    // 配賦金額
                                    if (m_Mode == MyMode.Add_2)
                                    {
                                        // 新規の時、配賦金額は未入力で初期セット
                                        // 関税
                                        { ref SpdComm2.gtypSpdFldInfo withBlock6 = ref u.Fld[6]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock6.Dan, withBlock6.Retu, 0m, ref blnOpt); spd1_Main = sheet; }
                                        // 経費
                                        { ref SpdComm2.gtypSpdFldInfo withBlock7 = ref u.Fld[7]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock7.Dan, withBlock7.Retu, 0m, ref blnOpt); spd1_Main = sheet; }
                                        // 関税（残り）
                                        { ref SpdComm2.gtypSpdFldInfo withBlock8 = ref u.Fld[8]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock8.Dan, withBlock8.Retu, PI_Bd[intRow].HAIFU_KIN_KANZEI, ref blnOpt); spd1_Main = sheet; }
                                        // 経費（残り）
                                        { ref SpdComm2.gtypSpdFldInfo withBlock9 = ref u.Fld[9]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock9.Dan, withBlock9.Retu, PI_Bd[intRow].HAIFU_KIN_SYOKEIHI, ref blnOpt); spd1_Main = sheet; }
                                    }
                                    else
                                    {
                                        // 編集時は、指定モードにより取得した配賦情報から初期セット
                                        for (ii = 0; ii <= m_SirMeiHaifu.Length - 1; ii++)
                                        {
                                            // The first stored allocation whose SireMeiSeq equals
                                            // the line's MEI_SEQ is used, and the loop ends at it,
                                            // so any later duplicates are ignored.
                                            if (m_SirMeiHaifu[ii].SireMeiSeq == PI_Bd[intRow].MEI_SEQ)
                                            {
                                                blnFind = true;

                                                // 関税
                                                { ref SpdComm2.gtypSpdFldInfo withBlock10 = ref u.Fld[6]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock10.Dan, withBlock10.Retu, m_SirMeiHaifu[ii].HaifuKin_Kanzei, ref blnOpt); spd1_Main = sheet; }
                                                // 経費
                                                { ref SpdComm2.gtypSpdFldInfo withBlock11 = ref u.Fld[7]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock11.Dan, withBlock11.Retu, m_SirMeiHaifu[ii].HaifuKin_Keihi, ref blnOpt); spd1_Main = sheet; }
                                                // 関税（残り）
                                                { ref SpdComm2.gtypSpdFldInfo withBlock12 = ref u.Fld[8]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock12.Dan, withBlock12.Retu, (PI_Bd[intRow].HAIFU_KIN_KANZEI - m_SirMeiHaifu[ii].HaifuKin_Kanzei), ref blnOpt); spd1_Main = sheet; }
                                                // 経費（残り）
                                                { ref SpdComm2.gtypSpdFldInfo withBlock13 = ref u.Fld[9]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock13.Dan, withBlock13.Retu, (PI_Bd[intRow].HAIFU_KIN_SYOKEIHI - m_SirMeiHaifu[ii].HaifuKin_Keihi), ref blnOpt); spd1_Main = sheet; }

                                                // The remaining columns show the line's allocatable
                                                // amount minus what is already allocated; a line
                                                // total of 1000 with 300 stored shows 300 allocated
                                                // and 700 remaining.
                                                break;
                                            }
                                        }

                                        // With no stored allocation, an edit-mode line is shown
                                        // the same way as in add mode: 0 allocated and the full
                                        // amount remaining.
                                        if (!blnFind)
                                        {
                                            // 未検出なら初期値
                                            // 関税
                                            { ref SpdComm2.gtypSpdFldInfo withBlock14 = ref u.Fld[6]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock14.Dan, withBlock14.Retu, 0m, ref blnOpt); spd1_Main = sheet; }
                                            // 経費
                                            { ref SpdComm2.gtypSpdFldInfo withBlock15 = ref u.Fld[7]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock15.Dan, withBlock15.Retu, 0m, ref blnOpt); spd1_Main = sheet; }
                                            // 関税（残り）
                                            { ref SpdComm2.gtypSpdFldInfo withBlock16 = ref u.Fld[8]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock16.Dan, withBlock16.Retu, PI_Bd[intRow].HAIFU_KIN_KANZEI, ref blnOpt); spd1_Main = sheet; }
                                            // 経費（残り）
                                            { ref SpdComm2.gtypSpdFldInfo withBlock17 = ref u.Fld[9]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock17.Dan, withBlock17.Retu, PI_Bd[intRow].HAIFU_KIN_SYOKEIHI, ref blnOpt); spd1_Main = sheet; }
                                        }
                                    }

                                    // 重量
                                    { ref SpdComm2.gtypSpdFldInfo withBlock18 = ref u.Fld[10]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock18.Dan, withBlock18.Retu, PI_Bd[intRow].JUR, ref blnOpt); spd1_Main = sheet; }
                                    // 数量
                                    { ref SpdComm2.gtypSpdFldInfo withBlock19 = ref u.Fld[11]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock19.Dan, withBlock19.Retu, PI_Bd[intRow].SUR, ref blnOpt); spd1_Main = sheet; }
                                    // 単価
                                    { ref SpdComm2.gtypSpdFldInfo withBlock20 = ref u.Fld[12]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock20.Dan, withBlock20.Retu, PI_Bd[intRow].TANKA, ref blnOpt); spd1_Main = sheet; }
                                    // 金額
                                    { ref SpdComm2.gtypSpdFldInfo withBlock21 = ref u.Fld[13]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock21.Dan, withBlock21.Retu, PI_Bd[intRow].KIN, ref blnOpt); spd1_Main = sheet; }

                                    // 配賦対象金額情報構造体のインデックス
                                    { ref SpdComm2.gtypSpdFldInfo withBlock22 = ref u.Fld[15]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Integer(ref sheet, i + withBlock22.Dan, withBlock22.Retu, intRow, ref blnOpt); spd1_Main = sheet; }

                                    // 明細タラレコード内シーケンス
                                    { ref SpdComm2.gtypSpdFldInfo withBlock23 = ref u.Fld[14]; sheet = spd1_Main; blnOpt = false; SpdComm.SetCellValue_Integer(ref sheet, i + withBlock23.Dan, withBlock23.Retu, PI_Bd[intRow].MEI_SEQ, ref blnOpt); spd1_Main = sheet; }

                                    // Only lines that produced a record are added to these totals;
                                    // ResetHaifuKin_AllLine later divides by m_nKinTotal to get
                                    // each line's share.
                                    m_nJurTotal += PI_Bd[intRow].JUR;
                                    m_nKinTotal += PI_Bd[intRow].KIN;

                                    // Field 15 above holds intRow, the position in the source
                                    // list, which can differ from spdRow once tax lines or other
                                    // slip types have been skipped.
                                    spdRow++;
                                    break;
                                }
                        }
                    }

                }

                // 値編集不可の場合は明細全体をロック
                if (!m_GamenKyoka.EditValue)
                {
                    // The lock range covers every sheet row and the displayed columns
                    // (ColCnt_Dsp); an empty grid has no range to lock, so this step is skipped.
                    if (spd1_Main.RowCount > 0)
                    {
                        spd1_Main.Cells[0, 0, spd1_Main.RowCount - 1, m_SpdInfo.ColCnt_Dsp - 1].Locked = true;
                        sheet = spd1_Main;
                        // Besides Locked, the cells are marked UnEditable_Skip through SpdComm, so
                        // the later search for an editable cell treats them the same way.
                        SpdComm.SetCellState(ref sheet, 0, 0, spd1_Main.RowCount - 1, m_SpdInfo.ColCnt_Dsp - 1, SpdComm.genmCellState.UnEditable_Skip);
                        spd1_Main = sheet;
                    }
                }

                // アクティブ位置
                if (spd1_Main.RowCount > 0)
                {
                    // The active cell starts at the first row and column past the frozen area;
                    // with no frozen rows or columns it stays at 0,0.
                    int saveRow = 0;
                    int saveCol = 0;
                    {
                        var withBlock = spd1;
                        if (withBlock.ActiveSheet.FrozenRowCount > 0)
                            saveRow = withBlock.ActiveSheet.FrozenRowCount;
                        if (withBlock.ActiveSheet.FrozenColumnCount > 0)
                            saveCol = withBlock.ActiveSheet.FrozenColumnCount;
                        // The sheet is scrolled here first; SearchNextCell below then sets the
                        // final position.
                        withBlock.ActiveSheet.SetActiveCell(saveRow, saveCol);
                        withBlock.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left);
                    }

                    { var withBlock = spd1; sheet = withBlock.ActiveSheet; SpdComm2.SearchNextCell(ref m_SpdInfo, ref sheet, 0, 0, SpdComm2.SearchDirection.NextEditableNoSkip, ref m_curRow, ref m_curCol); withBlock.ActiveSheet = sheet; }
                    // SearchNextCell has filled m_curRow and m_curCol with the first cell it found
                    // from 0,0 in NextEditableNoSkip order, and the editor is opened on that cell.
                    spd1.ActiveSheet.SetActiveCell(m_curRow, m_curCol);
                    spd1.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left);
                    ShowEditor(m_curRow, m_curCol, false, false);
                }
                else
                {
                    // With no records, any open cell editor is hidden and the current position is
                    // set to -1,-1.
                    if ((m_curEditor != null))
                    {
                        // グリッド編集 表示OFF
                        m_curEditor.Hide();
                        m_curEditor = null;
                        m_curRow = -1;
                        m_curCol = -1;
                    }
                }

                functionReturnValue = 0;

            }
            catch (Exception ex)
            {
                StackFrame stf = new StackTrace().GetFrame(0);
                // Only the message text is set here; the caller sees -255 and decides whether to
                // show it.
                PO_ErrMsg = ex.Message + "\r\n" + "\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
            }

            return functionReturnValue;
        }

        /// <summary>
        /// スプレッド行追加
        /// </summary>
        /// <param name="PI_RowPos">追加位置</param>
        private void SpdAddNewRow(int PI_RowPos)
        {
            string strMsg = "";

            // New rows are built by SpdComm2.AddNewRow from the m_SpdInfo layout, so one call
            // creates a whole record of DanSuu sheet rows; SetSpdFromList passes the current
            // RowCount, which appends at the end.
            try
            {
                { ref SpdComm2.gtypSpdInfo withBlock = ref m_SpdInfo; FarPoint.Win.Spread.SheetView sheet = spd1_Main; SpdComm2.AddNewRow(ref withBlock, ref sheet, PI_RowPos, SpdComm2.cellBorderType.None, "*"); spd1_Main = sheet; }
            }
            catch (Exception ex)
            {
                StackFrame stf = new StackTrace().GetFrame(0);
                strMsg = ex.Message + "\r\n" + "\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
            }
            finally
            {
                // Errors are reported here and not returned, so a caller keeps writing cells even
                // if the row was not added.
                if ((strMsg ?? "") != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        /// <summary>
        /// 仕入伝票番号変更時更新処理
        /// </summary>
        private void SubSirDenNoChanged()
        {
            string strMsg = "";

            try
            {

                // Slip number 0 clears m_HaifusakiNew without a lookup, and the grid is then
                // rebuilt from the cleared data.
                if (m_Target.SIR_DATA_NO == 0)
                {
                    m_HaifusakiNew.Initialize();
                }
                else
                {
                    // A negative result from GetOneDenpyo stops here, with the grid unchanged; any
                    // message it put into strMsg is shown by the finally block.
                    if (m_clsSir.GetOneDenpyo(m_Target.SIR_DATA_NO, ref m_HaifusakiNew, ref strMsg, false) < 0)
                    {
                        return;
                    }

                    // 明細の判定
                    if (m_HaifusakiNew.Bd.Count > 0)
                    {
                        // The slip is accepted once any one line has slip type 110, 120 or 130,
                        // which are the same types SetSpdFromList displays.
                        bool blnOK = false;

                        // The loop stops at the first qualifying line, since one is enough.
                        for (int i = 0, loopTo = m_HaifusakiNew.Bd.Count - 1; i <= loopTo; i++)
                        {
                            // 伝区見て判定
                            switch (m_HaifusakiNew.Bd[i].DENKU_CD ?? "")
                            {
                                case "110":
                                case "120":
                                case "130":
                                        // 伝区が 110, 120, 130 のもの
                                        blnOK = true;
                                        break;
                            }

                            if (blnOK)
                            {
                                break;
                            }
                        }

                        // A slip with lines but none of an allocatable type is rejected: the
                        // message is shown, focus returns to the slip-number box, and the current
                        // grid is left as it was.
                        if (!blnOK)
                        {
                            // 配賦対象可能伝区無し
                            strMsg = "指定した仕入伝票には配賦対象となる明細がありません。";
                            // A slip with no lines at all skips this check and goes on to rebuild
                            // the grid empty.
                            ActiveControl = txtSirDenNo;
                            return;
                        }

                    }

                }

                // 取得した仕入伝票の明細を表示
                if (SetSpdFromList(m_HaifusakiNew.Bd, ref strMsg) != 0)
                {
                    // On a nonzero result the totals are not refreshed; strMsg already holds the
                    // text from SetSpdFromList and the finally block shows it.
                    return;
                }

                // 合計更新
                RefreshTotal();
            }

            catch (Exception ex)
            {
                StackFrame stf = new StackTrace().GetFrame(0);
                strMsg = ex.Message + "\r\n" + "\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
            }

            finally
            {

                // The finally block is the single place messages are shown, so lookup failures,
                // the rejection above and caught exceptions all reach the user the same way.
                if ((strMsg ?? "") != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        /// <summary>
        /// 関税・経費金額変更時の処理
        /// </summary>
        private void SubKanzeiSyokeihiChanged()
        {
            string strMsg = "";

            try
            {
                // The combined total is the sum of the two entered amounts, for example duty 1000
                // plus expenses 500 gives 1500.
                m_nKeihiGokei = txtKanzei.Value.Value + txtKeihi.Value.Value;
                // The gaps use the allocated totals from the last RefreshTotal call, which reads
                // them from the grid; nothing is reallocated here.
                m_nHaifuGap_Kanzei = txtKanzei.Value.Value - m_nHaifuTotal_Kanzei;
                m_nHaifuGap_Keihi = txtKeihi.Value.Value - m_nHaifuTotal_Keihi;

                // If either box has no value, reading Value.Value throws, and the message is shown
                // through the catch and finally blocks.
                SetNumericLabelText(lblKeihiGokei, m_nKeihiGokei);
                SetNumericLabelText(lblHaifuGap_Kanzei, m_nHaifuGap_Kanzei);
                SetNumericLabelText(lblHaifuGap_Keihi, m_nHaifuGap_Keihi);
            }

            catch (Exception ex)
            {
                StackFrame stf = new StackTrace().GetFrame(0);
                strMsg = ex.Message + "\r\n" + "\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
            }

            finally
            {

                if ((strMsg ?? "") != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        /// <summary>
        /// 配賦金額再計算（全明細）
        /// </summary>
        private void ResetHaifuKin_AllLine()
        {
            string strMsg = "";

            // Each amount is kept twice: the Tmp value stays the full total used for every
            // proportional share, while the ZanTmp value is reduced as records receive their
            // shares.
            decimal dblKanzeiZanTmp = txtKanzei.Value.Value;
            decimal dblKanzeiTmp = dblKanzeiZanTmp;

            decimal dblKeihiZanTmp = txtKeihi.Value.Value;
            decimal dblKeihiTmp = dblKeihiZanTmp;

            try
            {
                int i, j;
                decimal dblJur;
                decimal dblKin;
                decimal dblKanzei;
                decimal dblKeihi;
                FarPoint.Win.Spread.SheetView sheet;
                bool blnOpt;

                // The loop starts at the first sheet row of the last record (RowCount minus
                // DanSuu) and steps back by DanSuu, so the first record, at row 0, is processed
                // last. An empty grid runs no iterations.
                for (i = spd1_Main.RowCount - 1 - m_SpdInfo.DanSuu + 1, j = m_SpdInfo.DanSuu * -1; j < 0 ? i >= 0 : i <= 0; i += j)
                {
                    {
                        ref SpdComm2.gtypSpdFldInfo withBlock = ref m_SpdInfo.Fld[10];
                        sheet = spd1_Main;
                        // Weight and amount are read from field 10 and field 13 at the record's
                        // Dan offset within the record's rows.
                        dblJur = SpdComm.GetCellValue_Decimal(ref sheet, i + withBlock.Dan, withBlock.Retu);
                        spd1_Main = sheet;
                    }

                    {
                        ref SpdComm2.gtypSpdFldInfo withBlock1 = ref m_SpdInfo.Fld[13];
                        sheet = spd1_Main;
                        dblKin = SpdComm.GetCellValue_Decimal(ref sheet, i + withBlock1.Dan, withBlock1.Retu);
                        spd1_Main = sheet;
                    }

                    // The first record takes whatever is left, so the shares always add up exactly
                    // to the entered totals. With 1000 over three equal amounts, if each of the
                    // last two rounds to 333, the first gets 334.
                    if (i == 0)
                    {
                        // 最後に処理する先頭行は残りをセット
                        dblKanzei = dblKanzeiZanTmp;
                        // The leftover can differ from a proportional share, and can even be
                        // negative if earlier shares rounded up.
                        dblKeihi = dblKeihiZanTmp;
                    }
                    else if (dblKin != 0)
                    {
                        // 関税配賦分計算
                        dblKanzei = Conversions.ToDecimal(Com07.COM07_RoundDecimal(dblKanzeiTmp * (dblKin / m_nKinTotal), 0, Com07.Com07_RoundKbn.UpDown, false));
                        // 経費配賦分計算
                        dblKeihi = Conversions.ToDecimal(Com07.COM07_RoundDecimal(dblKeihiTmp * (dblKin / m_nKinTotal), 0, Com07.Com07_RoundKbn.UpDown, false));
                    }
                    else
                    {
                        // A line with a zero amount gets no share. If m_nKinTotal is zero while a
                        // line amount is not, the division throws and the catch shows the message.
                        dblKanzei = 0m;
                        dblKeihi = 0m;
                    }

                    {
                        ref SpdComm2.gtypSpdFldInfo withBlock2 = ref m_SpdInfo.Fld[6];
                        sheet = spd1_Main;
                        blnOpt = false;
                        // The computed shares overwrite the allocated-duty and allocated-expense
                        // fields, 6 and 7, replacing anything entered or loaded before.
                        SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock2.Dan, withBlock2.Retu, dblKanzei, ref blnOpt);
                        spd1_Main = sheet;
                    }

                    {
                        ref SpdComm2.gtypSpdFldInfo withBlock3 = ref m_SpdInfo.Fld[7];
                        sheet = spd1_Main;
                        blnOpt = false;
                        SpdComm.SetCellValue_Decimal(ref sheet, i + withBlock3.Dan, withBlock3.Retu, dblKeihi, ref blnOpt);
                        spd1_Main = sheet;
                    }

                    // What each record takes is subtracted from the running remainder, which the
                    // first record receives at the end of the loop.
                    dblKanzeiZanTmp = (dblKanzeiZanTmp - dblKanzei);
                    dblKeihiZanTmp = (dblKeihiZanTmp - dblKeihi);
                }

                // Once every record is written, the grid totals and gap labels are recalculated
                // from the new cell values.
                RefreshTotal();

            }

            catch (Exception ex)
            {
                StackFrame stf = new StackTrace().GetFrame(0);
                strMsg = ex.Message + "\r\n" + "\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
            }

            finally
            {

                if ((strMsg ?? "") != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        /// <summary>
        /// 配賦額合計を更新する。
        /// </summary>
        private int RefreshTotal()
        {
            int functionReturnValue = -255;
            string strMsg = "";

            try
            {
                int r;
                decimal kanzei;
                decimal keihi;
                FarPoint.Win.Spread.SheetView sheet;

                // The totals are reset and summed again from the grid cells, so they reflect the
                // cells as they are now, however those cells were last set.
                m_nHaifuTotal_Kanzei = 0m;
                m_nHaifuTotal_Keihi = 0m;

                // スプレッド内の配賦金額をloop
                for (r = 0; r <= spd1_Main.RowCount - 1 - m_SpdInfo.DanSuu + 1; r += m_SpdInfo.DanSuu)
                {
                    {
                        // The loop visits the first sheet row of each record, r = 0, DanSuu,
                        // 2×DanSuu and so on, up to RowCount minus DanSuu, and reads field 6 at
                        // its Dan offset.
                        ref SpdComm2.gtypSpdFldInfo withBlock = ref m_SpdInfo.Fld[6];
                        sheet = spd1_Main;
                        kanzei = SpdComm.GetCellValue_Decimal(ref sheet, r + withBlock.Dan, withBlock.Retu);
                        spd1_Main = sheet;
                    }

                    // Field 6 holds the allocated duty for the record; field 7, read next, holds
                    // the allocated expense.
                    m_nHaifuTotal_Kanzei = m_nHaifuTotal_Kanzei + kanzei;

                    {
                        ref SpdComm2.gtypSpdFldInfo withBlock1 = ref m_SpdInfo.Fld[7];
                        sheet = spd1_Main;
                        keihi = SpdComm.GetCellValue_Decimal(ref sheet, r + withBlock1.Dan, withBlock1.Retu);
                        spd1_Main = sheet;
                    }

                    m_nHaifuTotal_Keihi = m_nHaifuTotal_Keihi + keihi;
                }

                // A positive gap means part of the entered amount is still unallocated; a negative
                // gap means more was allocated than entered.
                m_nHaifuGap_Kanzei = txtKanzei.Value.Value - m_nHaifuTotal_Kanzei;
                m_nHaifuGap_Keihi = txtKeihi.Value.Value - m_nHaifuTotal_Keihi;

                // Labels are refreshed for both the allocated totals and the gaps, since
                // SubKanzeiSyokeihiChanged updates only the gap and combined labels.
                SetNumericLabelText(lblHaifuGokei_Kanzei, m_nHaifuTotal_Kanzei);
                SetNumericLabelText(lblHaifuGokei_Keihi, m_nHaifuTotal_Keihi);
                SetNumericLabelText(lblHaifuGap_Kanzei, m_nHaifuGap_Kanzei);
                SetNumericLabelText(lblHaifuGap_Keihi, m_nHaifuGap_Keihi);

                // 0 is returned only after every label is updated; an exception leaves -255, and
                // its message is shown by the finally block.
                functionReturnValue = 0;

            }
            catch (Exception ex)
            {
                StackFrame stf = new StackTrace().GetFrame(0);
                strMsg = ex.Message + "\r\n" + "\r\n" + stf.GetMethod().ReflectedType.ToString() + "\r\n" + stf.GetMethod().Name;
            }

            finally
            {
                if ((strMsg ?? "") != "")
                {
                    MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }

            return functionReturnValue;
        }
    }
}

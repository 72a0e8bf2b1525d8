/*
 * Lays out and drives the detail grid of the sales entry form, where each line takes DanSuu (two)
 * sheet rows. SetSpdInfo maps every field index to a row offset (Dan) and column (Retu). Fields
 * 0–29 come from m_FldDef and fill the 16 visible columns, and fields 30–64 go to hidden columns
 * 16–50. The rest of the code addresses a cell as the line's first row plus Fld[i].Dan, at column
 * Fld[i].Retu. SetSpdFromList fills lines and sets which cells can be edited, while ShowEditor and
 * HideEditor float one editor control over the current cell, tracked in m_curEditor, m_curRow and
 * m_curCol. Row insert and move, slip-type changes and the F3/F4 lookups all write through these
 * cells and then recompute cell state.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio
{
    /// <summary>
    /// 売上入力：明細のスプレッド（項目の配置、行、セルの状態、セルのエディタ、行の挿入と移動、参照画面）。
    /// </summary>
    public partial class FRM_D11_001
    {
        /// <summary>
        /// These names are registered as grid styles by SpdMakeNamedStyle and stored per field in
        /// CellStyleNm. ShowEditor also compares them to choose how many decimals the numeric
        /// editor shows.
        /// </summary>
        private const string C_STYLENAME_CHK = "CHK";
        private const string C_STYLENAME_TEXT = "TEXT";
        private const string C_STYLENAME_INTEGER = "INTEGER";
        private const string C_STYLENAME_KIN = "KIN";
        private const string C_STYLENAME_SUR = "SUR";
        private const string C_STYLENAME_JUR = "JUR";
        private const string C_STYLENAME_TANKA = "TANKA";
        private const string C_STYLENAME_YMD = "YMD";

        /// <summary>表示する列の数（項目 30 以降は見えない列 16～ に置く）</summary>
        private const int C_COLCNT_DSP = 16;

        /// <summary>
        /// 表示項目 0～29 の位置と見出し：段（0 = 上、1 = 下）、列、見出し、幅、スタイル、
        /// Enter で飛ばすか、新しい行で入力できるか。
        /// </summary>
        private static readonly object[,] m_FldDef =
        {
            { 0, 0, "削除", 34, C_STYLENAME_CHK, true, false },
            { 0, 1, "受注No", 80, C_STYLENAME_TEXT, false, true },
            { 1, 1, "受注行", 80, C_STYLENAME_INTEGER, true, false },
            { 0, 2, "伝区", 90, C_STYLENAME_TEXT, false, true },
            { 0, 3, "商品コード", 110, C_STYLENAME_TEXT, false, true },
            { 0, 4, "品名", 200, C_STYLENAME_TEXT, false, false },
            { 1, 4, FK01.gstrKIKAKU_TITLE == "" ? "規格" : FK01.gstrKIKAKU_TITLE, 200, C_STYLENAME_TEXT, false, false },
            { 1, 3, "倉庫", 110, C_STYLENAME_TEXT, false, false },
            { 0, 5, "倉庫名", 90, C_STYLENAME_TEXT, true, false },
            { 1, 5, "LOTNo", 90, C_STYLENAME_TEXT, false, false },
            { 0, 6, "LOT連番", 80, C_STYLENAME_INTEGER, true, false },
            { 1, 6, "賞味期限", 80, C_STYLENAME_YMD, true, false },
            { 0, 7, "単価区分", 70, C_STYLENAME_INTEGER, false, false },
            { 1, 7, " ", 60, C_STYLENAME_TEXT, true, false },
            { 0, 8, "入数", 60, C_STYLENAME_SUR, false, false },
            { 1, 8, "ケース数", 60, C_STYLENAME_SUR, false, false },
            { 0, 9, "ケース単位", 50, C_STYLENAME_TEXT, false, false },
            { 0, 10, "数量", 80, C_STYLENAME_SUR, false, false },
            { 1, 10, "重量", 80, C_STYLENAME_JUR, false, false },
            { 1, 9, "重量単位", 50, C_STYLENAME_TEXT, true, false },
            { 0, 11, "単位", 50, C_STYLENAME_TEXT, false, false },
            { 0, 12, "原単価", 90, C_STYLENAME_TANKA, false, false },
            { 1, 12, "原価", 90, C_STYLENAME_KIN, true, false },
            { 0, 13, "売上単価", 90, C_STYLENAME_TANKA, false, false },
            { 1, 13, "売上金額", 90, C_STYLENAME_KIN, true, false },
            { 0, 14, "備考１", 160, C_STYLENAME_TEXT, false, true },
            { 1, 14, "備考２", 160, C_STYLENAME_TEXT, false, false },
            { 0, 15, "ﾁｪｯｸ", 34, C_STYLENAME_CHK, true, false },
            { 1, 11, "原価再計算不要", 50, C_STYLENAME_CHK, true, false },
            { 1, 2, "課税区分", 90, C_STYLENAME_TEXT, false, false },
        };

        /// <summary>名前付きスタイル。0、または -255（PO_ErrMsg）。</summary>
        private int SpdMakeNamedStyle(ref string PO_ErrMsg)
        {
            // SpdComm takes the spread by ref, so a local copy is used and written back to spd1 at
            // the end. The first call that returns nonzero ends the method with -255 before that
            // write-back, and PO_ErrMsg is passed to every call for the text.
            FpSpread spd = spd1;
            if (SpdComm.AddNamedStyle_CheckBox(ref spd, C_STYLENAME_CHK, ref PO_ErrMsg, true) != 0) return -255;
            if (SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT, ref PO_ErrMsg) != 0) return -255;
            // INTEGER is a currency style with zero decimals and a range of ±999,999,999. KIN also
            // has zero decimals but a range of ±99,999,999,999.
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_INTEGER, 0, -999999999.0, 999999999.0, true, ref PO_ErrMsg, true, false) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_KIN, 0, -99999999999.0, 99999999999.0, true, ref PO_ErrMsg) != 0) return -255;
            // The decimals for the quantity, weight and unit-price styles come from the FK01
            // display-digit settings. ShowEditor reads the same three settings, so the editor and
            // the cell agree.
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_SUR, FK01.gKetaSUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_JUR, FK01.gKetaJUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_TANKA, FK01.gKetaTANKA_SYOSU_DISP, -999999999.0, 999999999.0, true, ref PO_ErrMsg) != 0) return -255;
            if (SpdComm.AddNamedStyle_DateTime(ref spd, C_STYLENAME_YMD, ref PO_ErrMsg) != 0) return -255;
            spd1 = spd;
            return 0;
        }

        /// <summary>
        /// 明細の項目（m_SpdInfo.Fld の番号は SpdColIdx / SpdColIdx_Hide と同じ）：1 件を 2 段で表し、表示項目 0～29 は
        /// 列 0～15、見えない項目 30～64 は列 16～50 に置く。見出しと列幅も設定する。0、または -255（PO_ErrMsg）。
        /// </summary>
        private int SetSpdInfo(ref string PO_ErrMsg)
        {
            // The layout is rebuilt from scratch on each call: the field array is reallocated and
            // the row count is reset to zero.
            PO_ErrMsg = "";
            m_SpdInfo.DanSuu = 2;
            m_SpdInfo.FldCnt_Dsp = 30;
            m_SpdInfo.FldCnt_All = 65;
            m_SpdInfo.ColCnt_Dsp = C_COLCNT_DSP;
            // Visible columns plus one column for each hidden field: 16 + 65 − 30 = 51, so columns
            // 0–50.
            m_SpdInfo.ColCnt_All = C_COLCNT_DSP + m_SpdInfo.FldCnt_All - m_SpdInfo.FldCnt_Dsp;
            m_SpdInfo.Fld = new SpdComm2.gtypSpdFldInfo[m_SpdInfo.FldCnt_All];
            m_SpdInfo.BlankCellStyleNm = C_STYLENAME_TEXT;
            m_SpdInfo.BlankCellValue = null;

            // The column count must be set before the header range and the hidden columns below
            // are addressed by index.
            spd1_Main.ColumnCount = m_SpdInfo.ColCnt_All;
            spd1_Main.RowCount = 0;
            spd1_Main.ColumnHeader.RowCount = 2;
            // Every header cell across both header rows is blanked first. Positions that no field
            // names stay empty.
            spd1_Main.ColumnHeader.Cells[0, 0, 1, m_SpdInfo.ColCnt_All - 1].Text = " ";
            spd1_Main.RowHeader.Columns[0].Width = 32;
            for (int i = 0; i < m_SpdInfo.FldCnt_All; i++)
            {
                // A ref local, so Initialize and the assignments below change the array element
                // itself.
                ref SpdComm2.gtypSpdFldInfo fld = ref m_SpdInfo.Fld[i];
                fld.Initialize();
                if (i < m_SpdInfo.FldCnt_Dsp)
                {
                    fld.Dan = (int)m_FldDef[i, 0];
                    fld.Retu = (int)m_FldDef[i, 1];
                    fld.CellStyleNm = (string)m_FldDef[i, 4];
                    fld.IsSkip = (bool)m_FldDef[i, 5];
                    fld.CanEditAsNewRow = (bool)m_FldDef[i, 6];
                    spd1_Main.ColumnHeader.Cells[fld.Dan, fld.Retu].Text = (string)m_FldDef[i, 2];
                    // Only the upper-row field sets a column's width, so lower-row widths in
                    // m_FldDef are ignored. Column 7, for example, gets 70 from 単価区分, not 60 from
                    // the field below it.
                    if (fld.Dan == 0)
                    {
                        spd1_Main.Columns[fld.Retu].Width = (int)m_FldDef[i, 3];
                    }
                    // Fields 0 and 27 are the only entries in columns 0 and 15, so their cells
                    // span both rows of the line.
                    if (i == 0 || i == 27)
                    {
                        fld.RowSpan = 2;
                    }
                }
                else
                {
                    // Hidden fields sit on the upper row. Field i goes to column 16 + (i − 30):
                    // field 36 lands in column 22, and field 64 in column 50, the last column.
                    fld.IsDisp = false;
                    fld.IsSkip = true;
                    fld.Dan = 0;
                    fld.Retu = C_COLCNT_DSP + i - m_SpdInfo.FldCnt_Dsp;
                    fld.CellStyleNm = C_STYLENAME_TEXT;
                    spd1_Main.Columns[fld.Retu].Visible = false;
                }
                // The field name is just its index as text, such as "36".
                fld.Nm = i.ToString();
                // On a new row the checkbox fields (0, 27 and 28) start as false, and every other
                // field starts as null.
                fld.ValueAsNewRow = fld.CellStyleNm == C_STYLENAME_CHK ? (object)false : null;
            }
            // Field 2 shares column 1 with field 1, so this setting hides or shows both the order
            // number and the order line.
            spd1_Main.Columns[m_SpdInfo.Fld[1].Retu].Visible = FK01.gkinoURI_USE_JYUNOMEISAI;
            return 0;
        }

        /// <summary>PI_Row の位置に明細 1 件分の新しい行を入れ、伝区に初期値を置く</summary>
        private void SpdAddNewRow(int PI_Row)
        {
            SheetView sht = spd1_Main;
            bool chg = false;
            // The new line is inserted at PI_Row, with no cell border and an empty string as the
            // last argument.
            SpdComm2.AddNewRow(ref m_SpdInfo, ref sht, PI_Row, SpdComm2.cellBorderType.None, "");
            // The initial slip type is applied only when its index is inside m_Denku. Otherwise
            // the line starts with no slip code.
            if (m_nInitDenkuIdx >= 0 && m_nInitDenkuIdx < m_Denku.Count)
            {
                // Both the hidden slip code (field 36) and the visible slip name (field 3) are
                // set, because later code reads the code.
                SpdComm.SetCellValue_String(ref sht, PI_Row + m_SpdInfo.Fld[36].Dan, m_SpdInfo.Fld[36].Retu, m_Denku[m_nInitDenkuIdx].DENKU_CD, ref chg);
                SpdComm.SetCellValue_String(ref sht, PI_Row + m_SpdInfo.Fld[3].Dan, m_SpdInfo.Fld[3].Retu, m_Denku[m_nInitDenkuIdx].DENKU_RM, ref chg);
            }
            // A new line defaults to the per-piece price type in field 12.
            SpdComm.SetCellValue_Integer(ref sht, PI_Row + m_SpdInfo.Fld[12].Dan, m_SpdInfo.Fld[12].Retu, (int)FKDef.genmTankaFl.parSur, ref chg);
            // The local sheet is written back before computing cell state, because
            // SpdSetCellState_OneLine reads spd1_Main.
            spd1_Main = sht;
            SpdSetCellState_OneLine(PI_Row);
        }

        /// <summary>行見出しに明細の番号を振り直す</summary>
        private void SpdReNumber()
        {
            // Only the first row of each line gets a number. Row 4 with DanSuu 2 is labelled "3".
            for (int row = 0; row < spd1_Main.RowCount; row += m_SpdInfo.DanSuu)
            {
                spd1_Main.RowHeader.Cells[row, 0].Text = (row / m_SpdInfo.DanSuu + 1).ToString();
            }
        }

        /// <summary>
        /// 明細 1 件（PI_FirstRow から DanSuu 行）のセルの入力可否：商品を入れるまでは受注No・伝区・商品コード・備考だけ、
        /// 商品のある行は商品の設定（倉庫管理、ロット管理、入数・ケース）に応じて。修正できない伝票は全部入力不可。
        /// </summary>
        private void SpdSetCellState_OneLine(int PI_FirstRow)
        {
            SheetView sht = spd1_Main;
            // The whole line block, hidden columns included, is locked first. The loop then
            // unlocks only the fields it allows, so any field not named in the switch stays
            // locked.
            SpdComm.SetCellState(ref sht, PI_FirstRow, 0, PI_FirstRow + m_SpdInfo.DanSuu - 1, m_SpdInfo.ColCnt_All - 1, SpdComm.genmCellState.UnEditable_Skip);
            // Only the trailing blank line kept for adding rows counts as new, and only when
            // adding rows is allowed.
            bool isNewRow = m_GamenKyoka.RowAdd && PI_FirstRow == spd1_Main.RowCount - m_SpdInfo.DanSuu;
            bool hasHin = SpdComm.GetCellValue_String(ref sht, PI_FirstRow + m_SpdInfo.Fld[4].Dan, m_SpdInfo.Fld[4].Retu) != "";
            // fromJyu is true once field 34 is nonzero. SetSpdRowFromBd fills it from JMEI_SEQ,
            // and SpdInput_On_JLineNo_Clear sets it back to 0.
            bool fromJyu = SpdComm.GetCellValue_Integer(ref sht, PI_FirstRow + m_SpdInfo.Fld[34].Dan, m_SpdInfo.Fld[34].Retu) != 0;
            string denku = SpdComm.GetCellValue_String(ref sht, PI_FirstRow + m_SpdInfo.Fld[36].Dan, m_SpdInfo.Fld[36].Retu);
            // Slip codes 590 and 591 set textLine. This locks the product code and opens the name
            // fields even without a product.
            bool textLine = denku == "590" || denku == "591";
            // The warehouse cell opens only if warehouses are enabled globally and the line's
            // field 58 marks the product as needing stock.
            bool souko = FK01.gunyUSE_SOUKO == FKDef.genmKyokaKbn.Ari && SpdComm.GetCellValue_Integer(ref sht, PI_FirstRow + m_SpdInfo.Fld[58].Dan, m_SpdInfo.Fld[58].Retu) == (int)FKDef.genmZaikoYouhi.Need;
            bool lot = SpdComm.GetCellValue_Integer(ref sht, PI_FirstRow + m_SpdInfo.Fld[54].Dan, m_SpdInfo.Fld[54].Retu) == (int)FKDef.genmLotFl.Lot;
            bool irisu = FK01.gunyUSE_IRISU_CASE == FKDef.genmKyokaKbn.Ari;

            // If editing is not allowed, the loop never runs and the whole line stays locked.
            for (int i = 0; i < m_SpdInfo.FldCnt_Dsp && m_GamenKyoka.EditValue; i++)
            {
                bool editable;
                // When m_UriNew.DEN_NO is 999999999, only field 24 can be edited. SetSpdRowFromBd
                // loads IKKATUZEI into that field in the same case.
                if (m_UriNew.DEN_NO == 999999999)
                {
                    editable = i == 24;
                }
                else
                {
                    switch (i)
                    {
                        case 0: editable = m_GamenKyoka.RowDel && !isNewRow; break;
                        case 1: editable = FK01.gkinoURI_USE_JYUNOMEISAI && !hasHin; break;
                        case 3: editable = true; break;
                        case 4: editable = !fromJyu && !textLine; break;
                        // Fields 5 and 6 need a product or a text line. Fields 25–27 are always
                        // editable because i >= 25 is true for them.
                        case 5: case 6: case 25: case 26: case 27: editable = hasHin || textLine || i >= 25; break;
                        case 7: editable = hasHin && souko; break;
                        case 9: editable = hasHin && lot; break;
                        case 14: case 15: case 16: editable = hasHin && irisu; break;
                        case 12: case 17: case 18: case 20: case 21: case 22: case 23: case 24: case 28: case 29: editable = hasHin; break;
                        default: editable = false; break;
                    }
                }
                // IsSkip from m_FldDef decides whether an editable cell is skipped by Enter, so
                // the editable state keeps that choice.
                if (editable)
                {
                    SpdComm.SetCellState(ref sht, PI_FirstRow + m_SpdInfo.Fld[i].Dan, m_SpdInfo.Fld[i].Retu,
                        m_SpdInfo.Fld[i].IsSkip ? SpdComm.genmCellState.Editable_Skip : SpdComm.genmCellState.Editable_NoSkip);
                }
            }
            spd1_Main = sht;
        }

        /// <summary>伝票の明細を一覧から表示する（入力できるときは最後に新しい行）。0、または -255（PO_ErrMsg）。</summary>
        private int SetSpdFromList(List<CLS_D11_Uri.gtypUriBd> PI_Bd, ref string PO_ErrMsg)
        {
            // PO_ErrMsg is cleared first, so a caller sees text only when -255 is returned.
            PO_ErrMsg = "";
            try
            {
                // All existing rows are dropped before the list is loaded.
                spd1_Main.RowCount = 0;
                foreach (CLS_D11_Uri.gtypUriBd bd in PI_Bd)
                {
                    int row = spd1_Main.RowCount;
                    // Cell state is computed again after the row is filled. SpdAddNewRow computed
                    // it on the empty row, before the product, order and slip cells existed.
                    SpdAddNewRow(row);
                    SetSpdRowFromBd(row, bd);
                    SpdSetCellState_OneLine(row);
                    // Lines with slip code 591 are shown in blue, the same rule SpdInput_On_Denku
                    // applies when the slip type changes.
                    if (bd.DENKU_CD == "591")
                    {
                        spd1_Main.Cells[row, 0, row + m_SpdInfo.DanSuu - 1, m_SpdInfo.ColCnt_Dsp - 1].ForeColor = Color.Blue;
                    }
                }
                // When rows may be added, a blank line is kept after the data. ChangeMenuEnabled
                // and SpdSetCellState_OneLine treat this last block as the new line.
                if (m_GamenKyoka.RowAdd)
                {
                    SpdAddNewRow(spd1_Main.RowCount);
                }
                SpdReNumber();
                // The cursor goes to row 0 and the product-code column (column 3) only when at
                // least one row exists.
                if (spd1_Main.RowCount > 0)
                {
                    m_curRow = 0;
                    m_curCol = m_SpdInfo.Fld[4].Retu;
                }
                return 0;
            }
            catch (Exception ex)
            {
                // On an exception, the message, the declaring type and the method name are
                // returned with -255. Any rows already added remain.
                StackFrame sf = new StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                return -255;
            }
        }

        /// <summary>伝票の明細 1 件の値をセルに置く</summary>
        private void SetSpdRowFromBd(int PI_Row, CLS_D11_Uri.gtypUriBd PI_Bd)
        {
            SheetView sht = spd1_Main;
            bool chg = false;
            // All four helpers write into the captured local sheet, which goes back to spd1_Main
            // at the end. The chg flag they share is not read here.
            Action<int, string> s = (f, v) => SpdComm.SetCellValue_String(ref sht, PI_Row + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu, v, ref chg);
            Action<int, decimal> d = (f, v) => SpdComm.SetCellValue_Decimal(ref sht, PI_Row + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu, v, ref chg);
            Action<int, int> n = (f, v) => SpdComm.SetCellValue_Integer(ref sht, PI_Row + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu, v, ref chg);
            Action<int, bool> b = (f, v) => SpdComm.SetCellValue_Boolean(ref sht, PI_Row + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu, v, ref chg);

            // The tax index is looked up once. Field 40 guards against a negative result by
            // writing 0.
            int kazeiIdx = FK07.FK07_GetKazeiIdx(ref m_KazeiUri, PI_Bd.KAZEI_CD);
            b(0, false);
            s(1, PI_Bd.JYU_NO);
            n(2, PI_Bd.JLINE_NO);
            s(3, PI_Bd.DENKU_RM);
            s(4, PI_Bd.HIN_CD);
            s(5, PI_Bd.HIN_NM1);
            s(6, PI_Bd.KIKAKU);
            s(7, PI_Bd.SOUKO_CD);
            s(8, PI_Bd.SOUKO_RM);
            s(9, PI_Bd.LOT_NO);
            n(10, PI_Bd.LOT_RENBAN);
            // The best-before date uses the date setter, unlike the other helper-based writes.
            SpdComm.SetCellValue_Date(ref sht, PI_Row + m_SpdInfo.Fld[11].Dan, m_SpdInfo.Fld[11].Retu, PI_Bd.SELL_BY_YMD, ref chg);
            n(12, (int)PI_Bd.TANKA_FL);
            s(13, TankaFlNm(PI_Bd.TANKA_FL));
            d(14, PI_Bd.IRI_SUR);
            d(15, PI_Bd.CASE_SUR);
            s(16, PI_Bd.CASE_TANI_NM);
            d(17, PI_Bd.SUR);
            d(18, PI_Bd.JUR);
            s(19, PI_Bd.Hin_JUR_TANI_NM);
            s(20, PI_Bd.TANI_NM);
            d(21, PI_Bd.GENTANKA);
            d(22, PI_Bd.GENKA);
            d(23, PI_Bd.TANKA);
            // With DEN_NO 999999999, field 24 holds IKKATUZEI and field 42 below is forced to 0.
            // Otherwise field 24 holds the line amount KIN.
            d(24, m_UriNew.DEN_NO == 999999999 ? PI_Bd.IKKATUZEI : PI_Bd.KIN);
            s(25, PI_Bd.BIKOU);
            s(26, PI_Bd.BIKOU2);
            // The stored integer flags become checkbox values: any nonzero value is checked.
            b(27, PI_Bd.CHECK_MK != 0);
            b(28, PI_Bd.UGSF_FL != 0);
            s(29, PI_Bd.KAZEI_RM);
            s(30, PI_Bd.HIN_SYU_CD);
            n(31, (int)PI_Bd.HIN_SYU_BNR);
            n(32, PI_Bd.JDATA_NO);
            n(33, PI_Bd.CNTER_Jyu);
            n(34, PI_Bd.JMEI_SEQ);
            n(35, PI_Bd.MEI_SEQ);
            s(36, PI_Bd.DENKU_CD);
            s(37, PI_Bd.Sou_JIGYOU_CD);
            s(38, PI_Bd.KAZEI_CD);
            n(39, (int)PI_Bd.ZEIRIT);
            n(40, kazeiIdx < 0 ? 0 : (int)m_KazeiUri[kazeiIdx].ZEIRIT_KBN);
            d(41, PI_Bd.ZEIOFF);
            d(42, m_UriNew.DEN_NO == 999999999 ? 0m : PI_Bd.ZEI);
            // Field 43 takes the stored cost and field 44 is zero, the same values
            // SpdInput_On_Genka writes.
            d(43, PI_Bd.GEN_ZEIOFF);
            d(44, 0m);
            n(45, (int)PI_Bd.SYUKKA_FL);
            n(46, PI_Bd.SyukkaCnt_Other);
            d(47, PI_Bd.SyukkaSur_Other);
            d(48, PI_Bd.SyukkaJur_Other);
            d(49, PI_Bd.SyukkaKin_Other);
            d(50, PI_Bd.JyuSur);
            d(51, PI_Bd.JyuJur);
            d(52, PI_Bd.JyuKin);
            s(53, PI_Bd.Hin_JIGYOU_CD);
            n(54, (int)PI_Bd.Hin_LOT_FL);
            n(55, (int)PI_Bd.Hin_JUR_HISSU_FL);
            d(56, PI_Bd.Hin_TANI_JUR);
            d(57, PI_Bd.Hin_HIRI_SUR);
            n(58, (int)PI_Bd.Hin_ZAIKO_YOUHI);
            n(59, (int)PI_Bd.Hin_GENKA_HOU);
            d(60, PI_Bd.GenTnk_Standard);
            d(61, PI_Bd.GenTnk_LastSir);
            d(62, PI_Bd.GenTnk_SoukoAvg);
            // Field 63 keeps the cost unit price only for Lot-costed products. SpdInput_On_TankaFl
            // compares the working cost with it to set the cost-changed flag in field 28.
            d(63, PI_Bd.Hin_GENKA_HOU == FKDef.genmGenkaHou.Lot ? PI_Bd.GENTANKA : 0m);
            s(64, "");
            spd1_Main = sht;
        }

        /// <summary>
        /// Maps a price type to its display name. Any other value gives an empty name.
        /// </summary>
        private static string TankaFlNm(FKDef.genmTankaFl PI_TankaFl)
        {
            switch (PI_TankaFl)
            {
                case FKDef.genmTankaFl.parSur: return C_TANKAFL_NM_SUR;
                case FKDef.genmTankaFl.parCase: return C_TANKAFL_NM_CASE;
                case FKDef.genmTankaFl.parJur: return C_TANKAFL_NM_JUR;
                default: return "";
            }
        }

        #region "セルのエディタ"

        /// <summary>
        /// セル (PI_Row, PI_Col) の項目のエディタをセルの位置に出して値を入れる（入力できないセル、チェックの項目は出さない）。
        /// PI_SetFocus でフォーカスを移し、PI_SelectAll で文字を選択する。
        /// </summary>
        private void ShowEditor(int PI_Row, int PI_Col, bool PI_SetFocus, bool PI_SelectAll)
        {
            // The current editor is hidden without writing back. Callers that must keep typed text
            // call HideEditor(true) first, as spd1_EnterCell and the row commands do.
            HideEditor(false);
            int fld = -1, dan = -1;
            SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref fld, ref dan);
            // The current position is updated even when no editor is shown for the cell.
            m_curRow = PI_Row;
            m_curCol = PI_Col;
            ShowSetumei("", PI_Row, PI_Col);
            SheetView sht = spd1_Main;
            // No editor is shown for hidden fields, for cells that map to no field, or for locked
            // cells.
            if (fld < 0 || fld >= m_SpdInfo.FldCnt_Dsp || !SpdComm.GetCellState_Editable(ref sht, PI_Row, PI_Col))
            {
                return;
            }
            Control editor;
            switch (fld)
            {
                // Checkbox fields 0, 27 and 28 are edited by the grid itself.
                case 0: case 27: case 28: return;
                case 3: editor = cboEditor_Denku; break;
                case 29: editor = cboEditor_Kazei; break;
                case 25: editor = cboEditor_Bikou; break;
                case 5: case 6: case 16: case 20: case 26: editor = txtEditorStr_Nm; break;
                case 14: case 15: case 17: case 18: case 21: case 22: case 23: case 24: editor = txtEditorNum; break;
                default: editor = txtEditorStr_Cd; break;
            }

            // 入力した値を読むための作業変数をこのセル用に空にする
            m_MeisaiInput_Hin.Initialize();
            // The lookup results for warehouse, lot and order line are reset, so nothing from an
            // earlier cell carries into this one.
            m_MeisaiInput_Souko.Initialize();
            m_MeisaiInput_LotNo.Initialize();
            m_MeisaiInput_JLineNo = new typMeiJLineNoInput();

            string text = SpdComm.GetCellValue_String(ref sht, PI_Row, PI_Col);
            // The decimals follow the field's style. TANKA, SUR and JUR use their display
            // settings, and every other style (KIN, for example) shows 0 decimals.
            if (editor is Ctl_GcColorNum num)
            {
                string style = m_SpdInfo.Fld[fld].CellStyleNm;
                num.SetDisplayFields(style == C_STYLENAME_TANKA ? FK01.gKetaTANKA_SYOSU_DISP : style == C_STYLENAME_SUR ? FK01.gKetaSUR_SYOSU_DISP
                                     : style == C_STYLENAME_JUR ? FK01.gKetaJUR_SYOSU_DISP : 0, ",");
                num.Value = SpdComm.GetCellValue_Decimal(ref sht, PI_Row, PI_Col);
                // Modified is reset after loading, so it reflects only changes the user makes from
                // here on.
                num.Modified = false;
            }
            else if (editor is Ctl_GcColorCombo cbo && cbo.DropDownStyle == ComboBoxStyle.DropDownList)
            {
                // The list is matched on the hidden code, not the shown text: field 36 for the
                // slip type and field 38 for the tax code. PI_Row − dan is the line's first row.
                // If several items match, the last one wins; if none match, the selection stays at
                // -1.
                string key = SpdComm.GetCellValue_String(ref sht, PI_Row - dan + m_SpdInfo.Fld[fld == 3 ? 36 : 38].Dan, m_SpdInfo.Fld[fld == 3 ? 36 : 38].Retu);
                cbo.SelectedIndex = -1;
                for (int i = 0; i < cbo.Items.Count; i++)
                {
                    if (Convert.ToString(cbo.Items[i].Tag) == key)
                    {
                        cbo.SelectedIndex = i;
                    }
                }
                cbo.Modified = false;
            }
            else
            {
                // Text editors, and any combo that is not a drop-down list, take the cell text as
                // it stands.
                editor.Text = text;
                ((GrapeCity.Win.Editors.EditBase)editor).Modified = false;
            }
            // The field index is kept in Tag. Editor_KeyDown reads it to choose the lookup screen.
            editor.Tag = fld;
            // The cell rectangle is relative to spd1, so the spread's own position is added. The
            // editor is at least 60×20.
            Rectangle rect = spd1.GetCellRectangle(0, 0, PI_Row, PI_Col);
            editor.Bounds = new Rectangle(spd1.Left + rect.Left, spd1.Top + rect.Top, Math.Max(rect.Width, 60), Math.Max(rect.Height, 20));
            editor.Visible = true;
            editor.BringToFront();
            m_curEditor = editor;
            if (PI_SetFocus)
            {
                editor.Focus();
                // Select-all applies only when the editor is a TextBox.
                if (PI_SelectAll && editor is TextBox tb)
                {
                    tb.SelectAll();
                }
            }
        }

        /// <summary>エディタを隠す。PI_Update なら先にエディタの値をセルに書き戻す。</summary>
        private void HideEditor(bool PI_Update)
        {
            // With no editor open, there is nothing to hide or write back.
            if (m_curEditor == null)
            {
                return;
            }
            if (PI_Update)
            {
                // The value is written back while m_curEditor still holds the editor. It is
                // cleared only afterwards.
                CellUpdateFromEditor(spd1);
            }
            Control editor = m_curEditor;
            m_curEditor = null;
            ((GrapeCity.Win.Editors.EditBase)editor).Modified = false;
            editor.Visible = false;
        }

        /// <summary>エディタのキー：F3・F4 の参照画面、Enter・矢印での移動、Ctrl+I/U/D の行操作</summary>
        private void Editor_KeyDown(object sender, KeyEventArgs e)
        {
            // Only plain F3 or F4 opens a lookup, and only while an editor is shown. The field
            // comes from the editor's Tag.
            if (e.Modifiers == Keys.None && (e.KeyCode == Keys.F3 || e.KeyCode == Keys.F4) && m_curEditor != null)
            {
                e.Handled = true;
                ShowSansyo(e.KeyCode, Convert.ToInt32(m_curEditor.Tag));
                return;
            }
            // When FncItiranKeyDown handles the key, the key press is suppressed so the editor
            // does not also receive it.
            if (FncItiranKeyDown(sender, e))
            {
                e.SuppressKeyPress = true;
            }
        }

        /// <summary>セルに移った（クリック・キー）：チェックの項目はスプレッドに任せ、それ以外はエディタを出す</summary>
        private void spd1_EnterCell(object sender, EnterCellEventArgs e)
        {
            // Entering the cell whose editor is already open does nothing, so the editor is not
            // rebuilt over text being typed.
            if (m_curEditor != null && m_curRow == e.Row && m_curCol == e.Column)
            {
                return;
            }
            HideEditor(true);
            ShowEditor(e.Row, e.Column, true, false);
        }

        /// <summary>スプレッドにフォーカスがあるときのキーもエディタと同じに扱う</summary>
        private void spd1_KeyDown(object sender, KeyEventArgs e)
        {
            if (FncItiranKeyDown(sender, e))
            {
                e.SuppressKeyPress = true;
            }
        }

        #endregion

        #region "行の挿入・移動"

        /// <summary>PI_Row の明細で使える行操作のメニューを切り替える。0。</summary>
        private int ChangeMenuEnabled(int PI_Row, ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            // first is the line's first row. Row 5 with DanSuu 2 gives 4.
            int first = PI_Row - PI_Row % m_SpdInfo.DanSuu;
            int last = spd1_Main.RowCount - m_SpdInfo.DanSuu;
            bool inInput = m_Mode == MyMode.Add_2 || m_Mode == MyMode.Edit_2;
            bool isNewRow = m_GamenKyoka.RowAdd && first == last;
            // lastData leaves out the trailing new line. With three lines and a new line, RowCount
            // is 8, last is 6 and lastData is 4.
            int lastData = m_GamenKyoka.RowAdd ? last - m_SpdInfo.DanSuu : last;
            // Insert is allowed on any line, including the trailing new line, but only in mode
            // Add_2 or Edit_2.
            mnuRowIns.Enabled = inInput && m_GamenKyoka.RowIns && first >= 0 && first <= last;
            // In the example above, the line at row 4 can move up (4 > 0) but not down (4 < 4 is
            // false).
            mnuRowUp.Enabled = inInput && m_GamenKyoka.RowMov && !isNewRow && first > 0 && first <= lastData;
            mnuRowDown.Enabled = inInput && m_GamenKyoka.RowMov && !isNewRow && first >= 0 && first < lastData;
            return 0;
        }

        /// <summary>Ctrl+I：今の明細の前に空の明細を入れる</summary>
        private void mnuRowIns_Click(object sender, EventArgs e)
        {
            // Any pending edit is written back before rows shift under the cursor.
            HideEditor(true);
            int first = m_curRow - m_curRow % m_SpdInfo.DanSuu;
            // The blank line goes in at the current line's first row, pushing the current line
            // down one line.
            SpdAddNewRow(first);
            SpdReNumber();
            ChangeKosinBtnStateToCanUse();
            // The cursor moves to the product code of the inserted line, with its text selected.
            m_curRow = first + m_SpdInfo.Fld[4].Dan;
            m_curCol = m_SpdInfo.Fld[4].Retu;
            spd1_Main.SetActiveCell(m_curRow, m_curCol);
            ShowEditor(m_curRow, m_curCol, true, true);
        }

        /// <summary>Ctrl+U：今の明細を一つ上に移す</summary>
        private void mnuRowUp_Click(object sender, EventArgs e)
        {
            MoveRecord(-1);
        }

        /// <summary>Ctrl+D：今の明細を一つ下に移す</summary>
        private void mnuRowDown_Click(object sender, EventArgs e)
        {
            MoveRecord(1);
        }

        /// <summary>今の明細と、上（PI_Dir = -1）または下（1）の明細を入れ替え、エディタも一緒に移す</summary>
        private void MoveRecord(int PI_Dir)
        {
            HideEditor(true);
            // MoveRecord does not check that the other block exists. ChangeMenuEnabled enables the
            // menus only when first and other both fall within the data lines.
            int first = m_curRow - m_curRow % m_SpdInfo.DanSuu;
            int other = first + PI_Dir * m_SpdInfo.DanSuu;
            for (int r = 0; r < m_SpdInfo.DanSuu; r++)
            {
                // Every column, hidden ones included, is swapped, so the line's stored data moves
                // with it.
                for (int c = 0; c < m_SpdInfo.ColCnt_All; c++)
                {
                    object v = spd1_Main.Cells[first + r, c].Value;
                    spd1_Main.Cells[first + r, c].Value = spd1_Main.Cells[other + r, c].Value;
                    spd1_Main.Cells[other + r, c].Value = v;
                }
                // The color is read from column 0 and applied across the visible columns. This
                // relies on the whole row sharing one color, as the 591 rule sets it.
                Color fc = spd1_Main.Cells[first + r, 0].ForeColor;
                spd1_Main.Cells[first + r, 0, first + r, m_SpdInfo.ColCnt_Dsp - 1].ForeColor = spd1_Main.Cells[other + r, 0].ForeColor;
                spd1_Main.Cells[other + r, 0, other + r, m_SpdInfo.ColCnt_Dsp - 1].ForeColor = fc;
            }
            // Both lines are rechecked, because editability depends on each line's content and on
            // which block is last.
            SpdSetCellState_OneLine(first);
            SpdSetCellState_OneLine(other);
            SpdReNumber();
            ChangeKosinBtnStateToCanUse();
            // The cursor follows the moved line to its new block.
            m_curRow += PI_Dir * m_SpdInfo.DanSuu;
            spd1_Main.SetActiveCell(m_curRow, m_curCol);
            ShowEditor(m_curRow, m_curCol, true, false);
        }

        #endregion

        #region "明細の入力（伝区・受注明細）"

        /// <summary>伝区を変えた：数量・重量・単価の符号を伝区に合わせ、原価・金額・税を計算し直す</summary>
        private void SpdInput_On_Denku(int PI_FirstRow, bool PI_RefreshTotal = true)
        {
            SheetView sht = spd1_Main;
            bool chg = false;
            string denku = SpdComm.GetCellValue_String(ref sht, PI_FirstRow + m_SpdInfo.Fld[36].Dan, m_SpdInfo.Fld[36].Retu);
            int idx = FK07.FK07_GetDenkuIdx(ref m_Denku, denku);
            // An unknown slip code leaves the values as they are, but the color, cell state and
            // later recalculation still run.
            if (idx >= 0)
            {
                // Fields 15, 17 and 18 take the slip type's quantity sign, and fields 21 and 23
                // take its price sign. With a sign of −1, for example, 3 becomes −3, and −3
                // becomes −3 again.
                foreach (int f in new[] { 15, 17, 18 })
                {
                    decimal v = SpdComm.GetCellValue_Decimal(ref sht, PI_FirstRow + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu);
                    SpdComm.SetCellValue_Decimal(ref sht, PI_FirstRow + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu, Math.Abs(v) * m_Denku[idx].SUR_FUGO, ref chg);
                }
                foreach (int f in new[] { 21, 23 })
                {
                    decimal v = SpdComm.GetCellValue_Decimal(ref sht, PI_FirstRow + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu);
                    SpdComm.SetCellValue_Decimal(ref sht, PI_FirstRow + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu, Math.Abs(v) * m_Denku[idx].TANKA_FUGO, ref chg);
                }
            }
            // The local sheet is written back before the color change and the state check, which
            // work on spd1_Main.
            spd1_Main = sht;
            spd1_Main.Cells[PI_FirstRow, 0, PI_FirstRow + m_SpdInfo.DanSuu - 1, m_SpdInfo.ColCnt_Dsp - 1].ForeColor = denku == "591" ? Color.Blue : Color.Black;
            SpdSetCellState_OneLine(PI_FirstRow);
            // Recalculation continues through SpdInput_On_Sur with the same PI_RefreshTotal.
            SpdInput_On_Sur(PI_FirstRow, PI_RefreshTotal);
        }

        /// <summary>受注明細の指定を消した：受注との結び付きの項目を空にする</summary>
        private void SpdInput_On_JLineNo_Clear(int PI_FirstRow, bool PI_RefreshTotal = true)
        {
            SheetView sht = spd1_Main;
            bool chg = false;
            // The order number and all order-link fields are cleared: integer fields 2, 32–34, 45
            // and 46, and decimal fields 47–52.
            SpdComm.SetCellValue_String(ref sht, PI_FirstRow + m_SpdInfo.Fld[1].Dan, m_SpdInfo.Fld[1].Retu, "", ref chg);
            foreach (int f in new[] { 2, 32, 33, 34, 45, 46 })
            {
                SpdComm.SetCellValue_Integer(ref sht, PI_FirstRow + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu, 0, ref chg);
            }
            foreach (int f in new[] { 47, 48, 49, 50, 51, 52 })
            {
                SpdComm.SetCellValue_Decimal(ref sht, PI_FirstRow + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu, 0m, ref chg);
            }
            spd1_Main = sht;
            // Once field 34 is 0, fromJyu turns false, so the product code becomes editable again
            // unless the line is a text line.
            SpdSetCellState_OneLine(PI_FirstRow);
            if (PI_RefreshTotal)
            {
                RefreshTotal(PI_FirstRow);
            }
        }

        #endregion

        #region "参照画面（F3・F4）"

        /// <summary>
        /// 明細の参照画面：受注No の F4 は受注明細の検索、LOTNo の F3 は過去参照用のロット別在庫一覧、売上単価の F4 は
        /// 単価計算。選んだ値をエディタに入れてセルに書き戻す。
        /// </summary>
        private void ShowSansyo(Keys PI_Key, int PI_Fld)
        {
            int first = m_curRow - m_curRow % m_SpdInfo.DanSuu;
            SheetView sht = spd1_Main;
            // These helpers read fields of the current line, offset from its first row.
            Func<int, string> str = f => SpdComm.GetCellValue_String(ref sht, first + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu);
            Func<int, decimal> dec = f => SpdComm.GetCellValue_Decimal(ref sht, first + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu);
            string msg = "";

            if (PI_Key == Keys.F4 && PI_Fld == 1)
            {
                // The order-line search opens with the order store and the text typed in the
                // editor.
                using (FRM_D11_003 frm = new FRM_D11_003(m_clsJyu, txtEditorStr_Cd.Text.Trim()))
                {
                    if (frm.ShowDialog(this) != DialogResult.OK)
                    {
                        return;
                    }
                    // A return of 0 is treated as the order line already being used on another
                    // line. A message is shown and nothing is written.
                    if (SearchJMeiSeq_In_SpdRows(frm.SelJyu.JDATA_NO, frm.SelJyu.Bd[frm.SelIdx].JMEI_SEQ, first) == 0)
                    {
                        MessageBox.Show("指定された受注明細は、既に他の行で入力されています。", C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        return;
                    }
                    // The selection is copied out while the dialog is still in scope, before the
                    // using block disposes it.
                    m_MeisaiInput_JLineNo = MakeMeiJLineNoInput(frm.SelJyu, frm.SelJyu.Bd[frm.SelIdx]);
                }
                // The editor is given the order number and marked modified, then written back
                // through CellUpdateFromEditor.
                txtEditorStr_Cd.Text = m_MeisaiInput_JLineNo.Hd_JYU_NO;
                txtEditorStr_Cd.Modified = true;
                CellUpdateFromEditor(null);
            }
            else if (PI_Key == Keys.F3 && PI_Fld == 9)
            {
                FK13Lot.gtypFK13LotZaikoArg arg = new FK13Lot.gtypFK13LotZaikoArg();
                arg.Initialize();
                arg.HIN_CD = str(4);
                arg.HIN_NM1 = str(5);
                arg.HIN_NM2 = str(6);
                arg.SOUKO_CD = str(7);
                arg.SOUKO_RM = str(8);
                arg.CanSelect = true;
                // The line's current lot serial is passed so the list can preselect it.
                arg.InitSel_LOT_RENBAN = SpdComm.GetCellValue_Integer(ref sht, first + m_SpdInfo.Fld[10].Dan, m_SpdInfo.Fld[10].Retu);
                // A negative result shows the message and leaves the cell unchanged.
                if (FK13Lot.GetAllLotZaiko(arg.SOUKO_CD, arg.HIN_CD, ref arg.LotLst, ref msg) < 0)
                {
                    MessageBox.Show(msg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
                // The total actual and available quantities and weights are summed here before the
                // list opens.
                foreach (FK13Lot.gtypFK13LotMeisai l in arg.LotLst)
                {
                    arg.Total.JituSur += l.JituSur;
                    arg.Total.JituJur += l.JituJur;
                    arg.Total.YukoSur += l.YukoSur;
                    arg.Total.YukoJur += l.YukoJur;
                }
                Form owner = this;
                FK13Lot.gtypFK13SelLot sel = new FK13Lot.gtypFK13SelLot();
                // Any nonzero result leaves the cell unchanged. Otherwise the chosen lot is kept
                // and its number goes to the editor.
                if (FK13Lot.ShowSansyo(ref owner, arg, ref sel, (int)FK13Lot.genmGamenTitle.Kako) != 0)
                {
                    return;
                }
                m_MeisaiInput_LotNo = sel;
                txtEditorStr_Cd.Text = sel.LOT_NO;
                txtEditorStr_Cd.Modified = true;
                CellUpdateFromEditor(null);
            }
            else if (PI_Key == Keys.F4 && PI_Fld == 23)
            {
                Form owner = this;
                decimal tnk = 0m;
                FKDef.genmTankaFl tankaFl = (FKDef.genmTankaFl)SpdComm.GetCellValue_Integer(ref sht, first + m_SpdInfo.Fld[12].Dan, m_SpdInfo.Fld[12].Retu);
                // The price box gets the line's price type from field 12, field 17, field 15 and
                // the delivery code. A nonzero result leaves the cell unchanged.
                if (FK08.ShowUriTnkBox(ref owner, m_FK08UriTnkArg, txtNounyuCd.Text, str(4), tankaFl, dec(17), dec(15), ref tnk) != 0)
                {
                    return;
                }
                txtEditorNum.Value = tnk;
                txtEditorNum.Modified = true;
                CellUpdateFromEditor(null);
            }
        }

        /// <summary>受注伝票の明細 1 件を、明細に入れる形（受注明細の入力）にする</summary>
        private typMeiJLineNoInput MakeMeiJLineNoInput(CLS_D06_Jyu.gtypJyuHd PI_Hd, CLS_D06_Jyu.gtypJyuBd PI_Bd)
        {
            // The order line is copied field by field. Tax and cost values are derived, not
            // copied.
            typMeiJLineNoInput m = new typMeiJLineNoInput();
            m.Hd_JDATA_NO = PI_Hd.JDATA_NO;
            m.Hd_JYU_NO = PI_Hd.JYU_NO;
            m.Hd_CNTER = PI_Hd.CNTER;
            m.JMEI_SEQ = PI_Bd.JMEI_SEQ;
            m.LINE_NO = PI_Bd.LINE_NO;
            m.DENKU_CD = PI_Bd.DENKU_CD;
            m.DENKU_RM = PI_Bd.DENKU_RM;
            m.HIN_CD = PI_Bd.HIN_CD;
            m.HIN_NM1 = PI_Bd.HIN_NM1;
            m.KIKAKU = PI_Bd.KIKAKU;
            m.SOUKO_CD = PI_Bd.SOUKO_CD;
            m.SOUKO_RM = PI_Bd.SOUKO_RM;
            m.Sou_JIGYOU_CD = PI_Bd.Sou_JIGYOU_CD;
            m.LOT_NO = PI_Bd.LOT_NO;
            m.LOT_RENBAN = PI_Bd.LOT_RENBAN;
            m.SELL_BY_YMD = PI_Bd.SELL_BY_YMD;
            m.IRI_SUR = PI_Bd.IRI_SUR;
            m.CASE_SUR = PI_Bd.CASE_SUR;
            m.CASE_TANI_NM = PI_Bd.CASE_TANI_NM;
            m.TANKA_FL = PI_Bd.TANKA_FL;
            m.SUR = PI_Bd.SUR;
            m.JUR = PI_Bd.JUR;
            m.KIN = PI_Bd.KIN;
            m.TANI_NM = PI_Bd.TANI_NM;
            m.GENTANKA = PI_Bd.GENTANKA;
            m.GENKA = PI_Bd.GENKA;
            m.TANKA = PI_Bd.TANKA;
            m.BIKOU = PI_Bd.BIKOU;
            m.BIKOU2 = PI_Bd.BIKOU2;
            m.CHECK_MK = PI_Bd.CHECK_MK;
            m.KAZEI_CD = PI_Bd.KAZEI_CD;
            int kazeiIdx = FK07.FK07_GetKazeiIdx(ref m_KazeiUri, PI_Bd.KAZEI_CD);
            // An unknown tax code gives an empty tax name.
            m.KAZEI_RM = kazeiIdx < 0 ? "" : m_KazeiUri[kazeiIdx].KAZEI_RM;
            // The rate comes from the tax code as of the tax reference date, not from the order
            // line.
            m.ZEIRIT = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, PI_Bd.KAZEI_CD, m_KjnDate.TaxKjnYmd);
            // The tax is recomputed from KIN with this slip's tax processing and the customer's
            // rounding, filling ZEIOFF and ZEI.
            AutoCalc_LineZei(m.KIN, m_Target.TAX_PROC_FL, m_Toksk.TAX_HSU_FL, m.ZEIRIT, ref m.ZEIOFF, ref m.ZEI);
            // The cost goes into GEN_ZEIOFF, matching what SpdInput_On_Genka copies into field 43.
            m.GEN_ZEIOFF = m.GENKA;
            m.HIN_SYU_CD = PI_Bd.HIN_SYU_CD;
            m.HIN_SYU_BNR = PI_Bd.HIN_SYU_BNR;
            m.Hin_JIGYOU_CD = PI_Bd.Hin_JIGYOU_CD;
            m.Hin_LOT_FL = PI_Bd.Hin_LOT_FL;
            m.Hin_JUR_HISSU_FL = PI_Bd.Hin_JUR_HISSU_FL;
            m.Hin_TANI_JUR = PI_Bd.Hin_TANI_JUR;
            m.Hin_HIRI_SUR = PI_Bd.Hin_HIRI_SUR;
            m.Hin_ZAIKO_YOUHI = PI_Bd.Hin_ZAIKO_YOUHI;
            m.Hin_GENKA_HOU = PI_Bd.Hin_GENKA_HOU;
            m.Hin_HGEN_TNK_NUKI = PI_Bd.Hin_HGEN_TNK_NUKI;
            m.Hin_JUR_TANI_NM = PI_Bd.Hin_JUR_TANI_NM;
            // The order's shipped count and totals become the _Other values, which SetSpdRowFromBd
            // places in fields 46–49.
            m.SyukkaCnt_Other = PI_Bd.SyukkaCnt;
            m.SyukkaSur_Other = PI_Bd.SyukkaSur;
            m.SyukkaJur_Other = PI_Bd.SyukkaJur;
            m.SyukkaKin_Other = PI_Bd.SyukkaKin;
            return m;
        }

        #endregion
    }
}

/*
 * Sets up this form's screen: fixed input limits for the header editors, the fixed choices in two
 * combo boxes, the named cell styles of the grid spd1, the layout table m_SpdInfo that places
 * every grid field, and the keyboard shortcuts. The int-returning methods share one contract: they
 * start at -255, clear PO_ErrMsg, return 0 only after every step finishes, and on an exception put
 * the message plus this class and method name into PO_ErrMsg. SetSpdInfo refers by name, through
 * the C_STYLENAME_ constants, to the styles that SpdMakeNamedStyle registers on spd1.
 * SetSelectedIndex_CboTaxProcFl depends on the item order in which SetStaticCombo fills
 * cboTaxProcFl.
 */
using System;
using System.Diagnostics;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using MiteRio;
using GrapeCity.Win.Editors;

namespace MiteRio
{
	public partial class FRM_D06_001 : MiteRio.FRM_COM01_001
	{
        /// <summary>
        /// Applies fixed limits to the header editors. The number editors txtJyuNo and txtMitNo
        /// take the DenNo format and IME mode with 9 characters. The code editors txtTokskCd and
        /// txtNounyuCd take the MstCd ones with 14 characters. The remaining text boxes only get a
        /// MaxLength.
        /// </summary>
        private void SetNrmCtlProperty()
        {    // 入力制限を通常値に戻す

            // Every value here is a constant, so each call overwrites whatever limits were set on
            // these editors since the last call.
            txtJyuNo.Format = FK01.gusrEditerCharSet_DenNo.Format;
            txtJyuNo.ImeMode = FK01.gusrEditerCharSet_DenNo.ImeMode;
            txtJyuNo.MaxLength = 9;
            txtMitNo.Format = FK01.gusrEditerCharSet_DenNo.Format;
            txtMitNo.ImeMode = FK01.gusrEditerCharSet_DenNo.ImeMode;
            txtMitNo.MaxLength = 9;
            txtTokskCd.Format = FK01.gusrEditerCharSet_MstCd.Format;
            txtTokskCd.ImeMode = FK01.gusrEditerCharSet_MstCd.ImeMode;
            txtTokskCd.MaxLength = 14;
            txtTokskNm1.MaxLength = 100;
            txtTokskNm2.MaxLength = 100;

            // All date editors share one range, 1901/01/01 to 2999/12/31, given as strings in
            // slash form. txtEditorYmd below gets the same pair.
            txtDenYmd.orgMinValue = "1901/01/01";
            txtDenYmd.orgMaxValue = "2999/12/31";
            txtNoukiYmd.orgMinValue = "1901/01/01";
            txtNoukiYmd.orgMaxValue = "2999/12/31";

            txtTanCd.MaxLength = 4;
            txtGotantou.MaxLength = 100;

            txtNounyuCd.Format = FK01.gusrEditerCharSet_MstCd.Format;
            txtNounyuCd.ImeMode = FK01.gusrEditerCharSet_MstCd.ImeMode;
            txtNounyuCd.MaxLength = 14;
            txtNounyuNm1.MaxLength = 100;
            txtNounyuNm2.MaxLength = 100;
            txtPostNo.MaxLength = 8;
            txtAdr1.MaxLength = 100;
            txtAdr2.MaxLength = 100;
            txtTelNo.MaxLength = 20;
            txtFaxNo.MaxLength = 20;
            txtTikuCd.MaxLength = 4;

            txtTokskTno.MaxLength = 60;
            txtKenmei.MaxLength = 40;

            txtTekiCd.MaxLength = 7;
            txtTekiNm1.MaxLength = 20;
            txtTekiNm2.MaxLength = 20;

            // The range is plus or minus eleven nines. That matches the 11 passed first to
            // SetInputFields and the bounds of the C_STYLENAME_KIN grid style, so a header total
            // and a grid amount accept the same largest value.
            txtZeiSum.orgMinValue = Convert.ToDecimal("-99999999999");
            txtZeiSum.orgMaxValue = Convert.ToDecimal("99999999999");
            txtZeiSum.SetInputFields(11, 0, "");
            txtZeiSum.SetDisplayFields(0, ",");

            txtNebiki.orgMinValue = Convert.ToDecimal("-99999999999");
            txtNebiki.orgMaxValue = Convert.ToDecimal("99999999999");
            txtNebiki.SetInputFields(11, 0, "");
            txtNebiki.SetDisplayFields(0, ",");
            // txtNebiki repeats txtZeiSum's range and formats. The one difference is that its
            // ValueSign is set to Negative.
            txtNebiki.ValueSign = GrapeCity.Win.Editors.ValueSignControl.Negative;

            txtEditorYmd.orgMinValue = "1901/01/01";
            txtEditorYmd.orgMaxValue = "2999/12/31";

            // ドロップダウン禁止対象のコントロールを設定
            InitChildCtrlAllowDrop(new System.Windows.Forms.Control[] { this.grpKey });
            // Each group box goes in its own call as a one-element array. Adding another group
            // means adding another call or another array element.
            InitChildCtrlAllowDrop(new System.Windows.Forms.Control[] { this.grpHd });
        }

        /// <summary>
        /// Refills the two fixed combo boxes from scratch. Items.Clear runs before each set of
        /// AddList calls, so repeated calls leave no duplicate entries. Each entry pairs a caption
        /// with an FKDef enum value.
        /// </summary>
        private int SetStaticCombo(ref string PO_ErrMsg)
        {    // スタティックコンボ設定
            // -255 is the failure code. It becomes 0 only when every AddList call has run without
            // throwing.
            int functionReturnValue = -255;

            try
            {
                // Cleared first, so a caller sees an empty message whenever the result is 0.
                PO_ErrMsg = "";

                // The local is another reference to the same combo and only shortens the calls.
                var cboSyukka = this.cboEditor_Syukka;
                cboSyukka.Items.Clear();
                cboSyukka.AddList("完納", FKDef.genmSyukkaFl.All);
                cboSyukka.AddList("一部", FKDef.genmSyukkaFl.Itibu);

                // The order of these five AddList calls fixes item indexes 0 to 4, which
                // SetSelectedIndex_CboTaxProcFl sets directly. Reordering or inserting an entry
                // here needs the same change there.
                var cboTax = this.cboTaxProcFl;
                cboTax.Items.Clear();
                cboTax.AddList("請求時外税", FKDef.genmTaxProcFl.SeiqSoto);
                cboTax.AddList("伝票毎外税", FKDef.genmTaxProcFl.DenSoto);
                cboTax.AddList("伝票明細毎外税", FKDef.genmTaxProcFl.DenMeisaiSoto);
                cboTax.AddList("伝票毎内税", FKDef.genmTaxProcFl.DenUti);
                cboTax.AddList("税計算なし", FKDef.genmTaxProcFl.Nasi);

                functionReturnValue = 0;
            }
            catch (System.Exception ex)
            {
                // GetFrame(0) of a StackTrace created here is this method itself, so the message
                // ends with this form's type name and SetStaticCombo. The return value stays -255.
                PO_ErrMsg = ex.Message + "\r\n\r\n" + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + new StackTrace().GetFrame(0).GetMethod().Name;
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Selects the tax item by position rather than by value, mirroring the AddList order in
        /// SetStaticCombo: SeiqSoto is 0, DenSoto 1, DenMeisaiSoto 2 and DenUti 3.
        /// </summary>
        private void SetSelectedIndex_CboTaxProcFl(FKDef.genmTaxProcFl PI_TaxProcFl)
        {    // 税計算区分の選択状態を設定
            switch (PI_TaxProcFl)
            {
                case FKDef.genmTaxProcFl.SeiqSoto:
                    {
                        cboTaxProcFl.SelectedIndex = 0;
                        break;
                    }

                case FKDef.genmTaxProcFl.DenSoto:
                    {
                        cboTaxProcFl.SelectedIndex = 1;
                        break;
                    }

                case FKDef.genmTaxProcFl.DenMeisaiSoto:
                    {
                        cboTaxProcFl.SelectedIndex = 2;
                        break;
                    }

                case FKDef.genmTaxProcFl.DenUti:
                    {
                        cboTaxProcFl.SelectedIndex = 3;
                        break;
                    }

                // Nasi and any other value, including one not listed in the combo, land here and
                // select index 4, the last item.
                default:
                    {
                        cboTaxProcFl.SelectedIndex = 4;
                        break;
                    }
            }
        }

        /// <summary>
        /// Registers on spd1 the named cell styles that the grid layout refers to by name. Each
        /// SpdComm helper returns 0 on success, and the eleven calls run in sequence.
        /// </summary>
        private int SpdMakeNamedStyle(ref string PO_ErrMsg)
        {    // 画面で使用するスタイル設定

            int functionReturnValue = -255;

            try
            {
                PO_ErrMsg = "";

                // spd1 is copied into a local so it can be passed by ref. Any failing check below
                // returns -255 at once, skips the write-back at the end, and leaves PO_ErrMsg as
                // the helper left it.
                FarPoint.Win.Spread.FpSpread spd = this.spd1;

                // 共通設定
                if (SpdComm.AddNamedStyle_CheckBox(ref spd, C_STYLENAME_CHK, ref PO_ErrMsg, false) != 0)
                    return functionReturnValue;
                if (SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT, ref PO_ErrMsg) != 0)
                    return functionReturnValue;
                if (SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT_MID, ref PO_ErrMsg, 255, true, FarPoint.Win.Spread.CellHorizontalAlignment.Center) != 0)
                    return functionReturnValue;
                if (SpdComm.AddNamedStyle_Text(ref spd, C_STYLENAME_TEXT_RIGHT, ref PO_ErrMsg, 255, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right) != 0)
                    return functionReturnValue;
                if (SpdComm.AddNamedStyle_DateTime(ref spd, C_STYLENAME_YMD, ref PO_ErrMsg) != 0)
                    return functionReturnValue;
                // KIN has 0 decimals and a range of plus or minus 99999999999, the same bounds as
                // the header total editors. INTEGER and INTEGER_HIDE_ZERO use the smaller
                // nine-digit range.
                if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_KIN, 0, -99999999999.0, 99999999999.0, true, ref PO_ErrMsg) != 0)
                    return functionReturnValue;
                if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_INTEGER, 0, -999999999.0, 999999999.0, false, ref PO_ErrMsg) != 0)
                    return functionReturnValue;
                // Has the same decimals and range as INTEGER, with extra arguments for right and
                // centre alignment and LeadingZero.Yes. SetSpdInfo gives this style to display
                // field 9 and to no other field.
                if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_INTEGER_HIDE_ZERO, 0, -999999999.0, 999999999.0, false, ref PO_ErrMsg, false, true, true, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.Yes) != 0)
                    return functionReturnValue;
                // SUR, JUR and TANKA take their decimal places from FK01 globals cast to int, so
                // their display precision follows those settings. SUR and JUR allow seven integer
                // digits, and TANKA allows nine.
                if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_SUR, (int)FK01.gKetaSUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref PO_ErrMsg) != 0)
                    return functionReturnValue;
                if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_JUR, (int)FK01.gKetaJUR_SYOSU_DISP, -9999999.0, 9999999.0, true, ref PO_ErrMsg) != 0)
                    return functionReturnValue;
                if (SpdComm.AddNamedStyle_Currency(ref spd, C_STYLENAME_TANKA, (int)FK01.gKetaTANKA_SYOSU_DISP, -999999999.0, 999999999.0, true, ref PO_ErrMsg) != 0)
                    return functionReturnValue;

                // The write-back is reached only when every style was added.
                this.spd1 = spd;

                functionReturnValue = 0;
            }
            catch (System.Exception ex)
            {

                // Uses the same message shape as SetStaticCombo, but here the method name reported
                // is SpdMakeNamedStyle.
                PO_ErrMsg = ex.Message + "\r\n\r\n" + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + new StackTrace().GetFrame(0).GetMethod().Name;
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Builds m_SpdInfo, the table that maps each fldId value 0 to 60 to a grid position. Retu
        /// is the column and Dan the line within a record, with DanSuu giving 2 lines per record.
        /// Fields 0 to 30 are shown and placed by hand. Fields 31 to 60 are hidden and packed two
        /// per column to the right of the shown ones. Each field also gets a style name, a new-row
        /// value and a new-row editability.
        /// </summary>
        private int SetSpdInfo(ref string PO_ErrMsg)
        {    // グリッド構造の定義

            int functionReturnValue = -255;

            try
            {
                PO_ErrMsg = "";

                // The column counts start at zero and grow as fields are placed. FldCnt_All sizes
                // the array and must cover every index the loops visit, 0 to 60, or Fld[i] throws
                // and the catch returns -255.
                m_SpdInfo.DanSuu = 2;
                m_SpdInfo.ColCnt_Dsp = 0;
                m_SpdInfo.ColCnt_All = 0;
                m_SpdInfo.FldCnt_Dsp = 31;
                m_SpdInfo.FldCnt_All = 61;
                // Fld is a fresh array, so entries from an earlier call are dropped.
                m_SpdInfo.Fld = new SpdComm2.gtypSpdFldInfo[m_SpdInfo.FldCnt_All];
                m_SpdInfo.BlankCellStyleNm = C_STYLENAME_TEXT;
                m_SpdInfo.BlankCellValue = "";

#region 表示セル
                // グリッドに表示される項目
                for (int i = 0; i <= 30; i++)
                {
                    // The ref local edits the array slot itself, so nothing has to be stored back
                    // after the switch.
                    ref SpdComm2.gtypSpdFldInfo fld = ref m_SpdInfo.Fld[i];
                    fld.Initialize();
                    // Nm is the fldId member name for i. If fldId has no member with that value,
                    // ToString gives the number as text.
                    fld.Nm = ((fldId)i).ToString();
                    fld.IsDisp = true;
                    fld.IsSkip = false;
                    // These are the defaults for every shown field. Cases below override IsSkip
                    // and CanEditAsNewRow where needed.
                    fld.CanEditAsNewRow = false;

                    switch (i)
                    {
                        case 0:
                            {
                                fld.Retu = 0;
                                fld.Dan = 0;
                                fld.RowSpan = 2;
                                fld.IsSkip = true;
                                fld.CellStyleNm = C_STYLENAME_CHK;
                                fld.ValueAsNewRow = false;
                                break;
                            }

                        case 1:
                            {
                                fld.Retu = 1;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                fld.CanEditAsNewRow = true;
                                break;
                            }

                        // Field 2 starts a new row as 未納 and, like field 0, is marked IsSkip.
                        case 2:
                            {
                                fld.Retu = 1;
                                fld.Dan = 1;
                                fld.IsSkip = true;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "未納";
                                break;
                            }

                        case 3:
                            {
                                fld.Retu = 2;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                fld.CanEditAsNewRow = true;
                                break;
                            }

                        case 4:
                            {
                                fld.Retu = 2;
                                fld.Dan = 1;
                                fld.ColSpan = 2;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 5:
                            {
                                fld.Retu = 3;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 6:
                            {
                                fld.Retu = 4;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 7:
                            {
                                fld.Retu = 4;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 8:
                            {
                                fld.Retu = 5;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 9:
                            {
                                fld.Retu = 5;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_INTEGER_HIDE_ZERO;
                                fld.ValueAsNewRow = 0;
                                break;
                            }

                        case 10:
                            {
                                fld.Retu = 6;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 11:
                            {
                                fld.Retu = 6;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 12:
                            {
                                fld.Retu = 7;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_INTEGER;
                                fld.ValueAsNewRow = 0;
                                break;
                            }

                        case 13:
                            {
                                fld.Retu = 7;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 14:
                            {
                                fld.Retu = 8;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_KIN;
                                fld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 15:
                            {
                                fld.Retu = 8;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_KIN;
                                fld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 16:
                            {
                                fld.Retu = 9;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        // Cases 17 to 19 are listed out of order, but switch matching ignores
                        // order. Column 10 holds 18 over 17, and column 11 holds 19 over 20.
                        case 18:
                            {
                                fld.Retu = 10;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_JUR;
                                fld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 19:
                            {
                                fld.Retu = 11;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 17:
                            {
                                fld.Retu = 10;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_SUR;
                                fld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 20:
                            {
                                fld.Retu = 11;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        // Columns 12 and 13 pair 21 over 23 and 22 over 24. The TANKA style goes
                        // in column 12 and the KIN style in column 13.
                        case 21:
                            {
                                fld.Retu = 12;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_TANKA;
                                fld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 22:
                            {
                                fld.Retu = 13;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_KIN;
                                fld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 23:
                            {
                                fld.Retu = 12;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_TANKA;
                                fld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 24:
                            {
                                fld.Retu = 13;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_KIN;
                                fld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        // Together with fields 1 and 3, fields 25, 26 and 29 are the only shown
                        // fields editable on a new row.
                        case 25:
                            {
                                fld.Retu = 14;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                fld.CanEditAsNewRow = true;
                                break;
                            }

                        case 26:
                            {
                                fld.Retu = 14;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                fld.CanEditAsNewRow = true;
                                break;
                            }

                        case 27:
                            {
                                fld.Retu = 15;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 28:
                            {
                                fld.Retu = 15;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        case 29:
                            {
                                fld.Retu = 16;
                                fld.Dan = 0;
                                fld.CellStyleNm = C_STYLENAME_CHK;
                                fld.ValueAsNewRow = false;
                                fld.CanEditAsNewRow = true;
                                break;
                            }

                        case 30:
                            {
                                fld.Retu = 16;
                                fld.Dan = 1;
                                fld.CellStyleNm = C_STYLENAME_TEXT;
                                fld.ValueAsNewRow = "";
                                break;
                            }

                        // Reached only when an index from 0 to 30 has no case. The method then
                        // stops with -255 and this message. Adding a shown field means changing
                        // the loop bound 30, FldCnt_Dsp, FldCnt_All and the hidden range together.
                        default:
                            {
                                PO_ErrMsg = "スプレッド項目情報の設定ロジックに不具合がありました。（→ SetSpdFldInfo）" + Constants.vbCrLf + "fldId列挙体の定義内容とSetSpdFldInfo関数の内部ロジックとの間で不整合が生じています。";
                                return functionReturnValue;
                            }
                    }
                    // ColCnt_Dsp ends as the largest Retu plus ColSpan over the shown fields. For
                    // example, field 4 at Retu 2 with ColSpan 2 reaches 4. ColCnt_All is kept
                    // equal here and grows further only in the hidden loop.
                    if ((fld.Retu + fld.ColSpan) > m_SpdInfo.ColCnt_Dsp)
                    {
                        m_SpdInfo.ColCnt_Dsp = fld.Retu + fld.ColSpan;
                        m_SpdInfo.ColCnt_All = fld.Retu + fld.ColSpan;
                    }
                }
#endregion
#region 非表示セル
                int retu = m_SpdInfo.ColCnt_Dsp;
                int dan = -1;
                for (int i = 31; i <= 60; i++)
                {
                    // dan cycles 0, 1, 0, 1 and retu steps forward on each wrap. With D as
                    // ColCnt_Dsp, field 31 goes to (D, 0), 32 to (D, 1), 33 to (D+1, 0), and field
                    // 60 to (D+14, 1).
                    dan++;
                    if (dan > 1)
                    {
                        dan = 0;
                        retu++;
                    }

                    ref SpdComm2.gtypSpdFldInfo hiddenFld = ref m_SpdInfo.Fld[i];
                    hiddenFld.Initialize();
                    hiddenFld.Nm = ((fldId)i).ToString();
                    hiddenFld.Retu = retu;
                    hiddenFld.Dan = dan;
                    // Every hidden field is not shown, is skipped and cannot be edited on a new
                    // row. Only its style and new-row value vary by case.
                    hiddenFld.IsDisp = false;
                    hiddenFld.IsSkip = true;
                    hiddenFld.CanEditAsNewRow = false;

                    switch (i)
                    {
                        // Cases are not in index order, and 31 and 32 come last. Order does not
                        // matter to the switch, but every index from 31 to 60 needs a case or the
                        // default below aborts the build.
                        case 33:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = 0;
                                break;
                            }

                        case 34:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = 0;
                                break;
                            }

                        case 35:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TEXT;
                                hiddenFld.ValueAsNewRow = "";
                                break;
                            }

                        case 36:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = 0;
                                break;
                            }

                        case 37:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TEXT;
                                hiddenFld.ValueAsNewRow = "";
                                break;
                            }

                        // Several new-row values are FKDef enum members, such as Mi here and
                        // Common, Normal, NotNeed and StandardCost below. They are assigned as
                        // enum values while the cell style is INTEGER.
                        case 46:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = FKDef.genmSyukkaFl.Mi;
                                break;
                            }

                        case 47:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_SUR;
                                hiddenFld.ValueAsNewRow = 0;
                                break;
                            }

                        case 38:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TEXT;
                                hiddenFld.ValueAsNewRow = "";
                                break;
                            }

                        case 39:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TEXT;
                                hiddenFld.ValueAsNewRow = "";
                                break;
                            }

                        case 40:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = 0;
                                break;
                            }

                        case 41:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = FKDef.genmZeiRitKbn.Common;
                                break;
                            }

                        case 42:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_KIN;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 43:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_KIN;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 44:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_KIN;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 45:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_KIN;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 48:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TEXT;
                                hiddenFld.ValueAsNewRow = "";
                                break;
                            }

                        case 49:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = FKDef.genmLotFl.Normal;
                                break;
                            }

                        case 50:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = FKDef.genmJurHissuFl.NotNeed;
                                break;
                            }

                        case 51:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_JUR;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 52:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_SUR;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 53:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = FKDef.genmZaikoYouhi.NotNeed;
                                break;
                            }

                        case 54:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = FKDef.genmGenkaHou.StandardCost;
                                break;
                            }

                        case 55:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TANKA;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 56:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TANKA;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 57:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TANKA;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 58:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TANKA;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 59:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_INTEGER;
                                hiddenFld.ValueAsNewRow = (decimal)0;
                                break;
                            }

                        case 60:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TEXT;
                                hiddenFld.ValueAsNewRow = "";
                                break;
                            }

                        case 31:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TEXT;
                                hiddenFld.ValueAsNewRow = "";
                                break;
                            }

                        case 32:
                            {
                                hiddenFld.CellStyleNm = C_STYLENAME_TEXT;
                                hiddenFld.ValueAsNewRow = "";
                                break;
                            }

                        default:
                            {
                                PO_ErrMsg = "スプレッド項目情報の設定ロジックに不具合がありました。（→ SetSpdFldInfo）" + Constants.vbCrLf + "fldId列挙体の定義内容とSetSpdFldInfo関数の内部ロジックとの間で不整合が生じています。";
                                return functionReturnValue;
                            }
                    }
                    // ColCnt_All ends one past the last hidden column. With 30 hidden fields at
                    // two per column, that is D+15.
                    if ((hiddenFld.Retu + 1) > m_SpdInfo.ColCnt_All)
                        m_SpdInfo.ColCnt_All = hiddenFld.Retu + 1;
                }
#endregion
                functionReturnValue = 0;
            }
            catch (System.Exception ex)
            {
                PO_ErrMsg = ex.Message + "\r\n\r\n" + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + "\r\n" + new StackTrace().GetFrame(0).GetMethod().Name;
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Sets up the form's keyboard shortcuts through CtlDef.SetShortcuts, passing the form,
        /// GcShortcut1 and an array of control names. The form and the shortcut component travel by
        /// ref through locals.
        /// </summary>
        private int SetShortcutsAll(ref string PO_ErrMsg)
        {
            int functionReturnValue = -255;

            List<string> pblnColor = new List<string>();

            try
            {
                PO_ErrMsg = "";

                // フォーカス制御

                pblnColor.Clear();
                // Controls are named here by string, so renaming cboEditor_Bikou requires changing
                // this literal as well. The list holds this one name.
                pblnColor.Add("cboEditor_Bikou");

                System.Windows.Forms.Form frm = this;
                GrapeCity.Win.Editors.GcShortcut shortcut = this.GcShortcut1;
                CtlDef.SetShortcuts(ref frm, ref shortcut, pblnColor.ToArray(), false);
                // GcShortcut1 is reassigned from the local, so whatever object the helper leaves
                // in the ref argument becomes the form's component.
                this.GcShortcut1 = shortcut;
                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                // Uses the same message shape as the other setup methods. It is built with
                // Constants.vbCrLf, which is the same carriage return and line feed pair as the
                // literal \r\n.
                PO_ErrMsg = ex.Message + Constants.vbCrLf + Constants.vbCrLf + new StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString() + Constants.vbCrLf + new StackTrace().GetFrame(0).GetMethod().Name;
            }

            return functionReturnValue;
        }
    }
}

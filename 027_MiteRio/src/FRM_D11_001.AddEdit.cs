/*
 * Prepares the sales slip screen for data entry, either as a new slip (SubModeAdd_2) or for
 * correcting or deleting an existing one (SubModeEdit_2). Both methods run the same sequence: lock
 * the form, clear working variables, run the matching error check, fill the header controls,
 * rebuild the denku combo filtered by GENKAKE_FL, load the detail grid from m_UriNew.Bd, reset and
 * recompute the discount and tax totals, and switch the screen mode last. They share form state
 * such as m_Toksk, m_Target, m_UriNew, m_Tanto, m_Denku and the old discount and tax line lists,
 * all read after the error check returns. Any failing step returns early and leaves the mode
 * unchanged; the finally block always re-enables the form, sets focus and shows strErrMsg when it
 * holds text.
 */
using Microsoft.VisualBasic;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using static MiteRio.SpdComm2;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;

namespace MiteRio
{
    public partial class FRM_D11_001 : FRM_COM01_001
    {
        #region "入力処理"
        /// <summary>
        /// [入力] ボタン押下時の処理
        /// </summary>
        /// <remarks></remarks>
        private void SubModeAdd_2()
        {
            bool bf = false;
            string strErrMsg = "";
            Control txtFocus = null;
            // Receives the delivery destination record filled by GetNounyusaki_HindoMax when that
            // lookup runs.
            FK02.gtypNounyu_Rec typNounyu = default(FK02.gtypNounyu_Rec);
            // Receives the closing date text produced by FK01_CalcSimeYmd.
            string r = "";

            try
            {
                // The form stays disabled while the screen is rebuilt so no input lands in
                // half-filled controls; the finally block re-enables it on every exit path,
                // including the early returns.
                this.Enabled = false;

                //クリーン
                HensuuClear_On_DataInput();
                m_UriOld.Initialize();

                //エラーチェック
                if (ErrCheck_Add_1(ref txtFocus, ref strErrMsg) != 0)
                {
                    // Leaving here still runs the finally block, so txtFocus and strErrMsg set by
                    // the error check are used to move focus and show the message.
                    return;
                }


                //日付書式設定
                SetHdDateDisplayFormat(m_Toksk.SIME_TYPE);
                //ヘッダーの初期値設定
                {
                    // A new slip starts with the posting checkbox checked.
                    chkKeijoFl.Checked = true;

                    txtDenYmd.Text = m_KjnDate.DefaultDenYmd;
                    // Clearing Modified marks the text set by code as untouched, so later change
                    // checks do not treat it as a user edit; the same pattern follows every
                    // assignment below.
                    txtDenYmd.Modified = false;
                    //'締日計算
                    if (FK01.FK01_CalcSimeYmd(txtDenYmd.Text,
                                              ref m_Toksk.SIME_TYPE,
                                              ref m_SimeYmdChkArgs.SIME_YMD,
                                              ref m_SimeYmdChkArgs.KET_MD,
                                              ref r) == 0)
                    {
                        // FK01_CalcSimeYmd works from the slip date and the customer's SIME_TYPE,
                        // writes SIME_YMD and KET_MD into m_SimeYmdChkArgs and returns the display
                        // text in r; a return of 0 means the calculation succeeded.
                        txtSimeYmd.Text = r;
                    }
                    txtSimeYmd.Text = r;
                    txtSimeYmd.Modified = false;
                    //入荷日
                    txtHaitYmd.Text = txtDenYmd.Text;
                    txtHaitYmd.Modified = false;
                    //現金掛区分
                    SetRadGenkakeFl(m_Target.GENKAKE_FL);
                    //担当者
                    if (m_Target.JDATA_NO == 0)
                    {
                        Ctl_GcColorText txt = txtTanCd;

                        // The default person in charge is the logged-in user when the input-person
                        // setting is Login, otherwise the customer's sales representative code
                        // from m_Toksk.
                        if (FK01.gunyINP_TAN_KBN == FKDef.genmInpTanKbn.Login)
                        {
                            txt.Text = FK01.gstrInpMan;
                        }
                        else
                        {
                            txt.Text = Strings.Trim(m_Toksk.EIG_TNT_CD);
                        }
                        txt.Modified = false;
                        txt = null;

                        // FK02_Search_Tanto leaves its result in the shared FK02.gusrFK02_Tanto,
                        // which is copied into m_Tanto only after this check passes; a negative
                        // return aborts without filling strErrMsg here, so no message is shown
                        // from this method for that case.
                        if (FK02.FK02_Search_Tanto(txtTanCd.Text, false, FK02.FK02Siyokbn.SiyoAll, "", "") < 0)
                        {
                            return;
                        }

                        m_Tanto = FK02.gusrFK02_Tanto;
                        FK02.gtypTanto_Rec v = m_Tanto;
                        lblTanRm.Text = v.TAN_RM.Trim();
                        lblJigyouRm.Text = v.JIGYOU_RM;
                        //'ご担当
                        if (FK01.gkinoURI_USE_GOTANTOU)
                        {
                            txtGotantou.Text = m_Toksk.GOTANTOU.Trim();
                        }
                        else
                        {
                            txtGotantou.Text = "";
                        }
                        //'納入先
                        txtNounyuCd.Text = "";
                        txtNounyuCd.Modified = false;
                        txtNounyuNm1.Text = "";
                        txtNounyuNm2.Text = "";
                        txtPostNo.Text = "";
                        txtAdr1.Text = "";
                        txtAdr2.Text = "";
                        txtTelNo.Text = "";
                        txtFaxNo.Text = "";
                        // The lookup of the most frequent destination for the customer runs only
                        // when both operands are true; a negative result aborts the method.
                        if (FK01.gkinoURI_USE_NOUNYUSAKI & bf)
                        {
                            //'最頻納入先を取得
                            if (GetNounyusaki_HindoMax(m_Toksk.CD, ref typNounyu, ref strErrMsg) < 0)
                            {
                                return;
                            }
                            // StrComp with vbBinaryCompare returns 0 only for an exact match, so
                            // this branch fills the fields only when a destination code was found.
                            if (Strings.StrComp(typNounyu.NOUNYU_CD, "", Constants.vbBinaryCompare) != 0)
                            {
                                {
                                    txtNounyuCd.Text = typNounyu.NOUNYU_CD;
                                    txtNounyuCd.Modified = false;
                                    txtNounyuNm1.Text = typNounyu.NOUNYU_NM1;
                                    txtNounyuNm2.Text = typNounyu.NOUNYU_NM2;
                                    // Address, phone and fax are copied only when the separate
                                    // address setting is on, so the name can be shown without the
                                    // address.
                                    if (FK01.gkinoURI_USE_NOUNYUSAKIADR)
                                    {
                                        txtPostNo.Text = typNounyu.POST_NO;
                                        txtAdr1.Text = typNounyu.ADR1;
                                        txtAdr2.Text = typNounyu.ADR2;
                                        txtTelNo.Text = typNounyu.TELNO;
                                        txtFaxNo.Text = typNounyu.FAXNO;
                                    }
                                }
                            }
                        }

                        //'地区
                        if (FK01.gkinoURI_USE_TIKU)
                        {
                            // The area code and name come from the customer master when the area
                            // setting is on, otherwise both are blanked.
                            txtTikuCd.Text = Strings.Trim(m_Toksk.TIKU_CD);
                            lblTikuNm.Text = Strings.Trim(m_Toksk.TIKU_NM);
                        }
                        else
                        {
                            txtTikuCd.Text = "";
                            lblTikuNm.Text = "";
                        }

                        txtTokskTno.Text = "";

                        txtKenmei.Text = "";

                        //'摘要
                        {
                            Ctl_GcColorText txt2 = txtTekiCd;

                            txt2.Text = "";
                            txt2.Modified = false;

                            txtTekiNm1.Text = "";
                            txtTekiNm2.Text = "";

                        }

                        //'メモ
                        m_Target.MEMO = "";
                        // The memo button shows the off text and colour when the trimmed memo is
                        // empty and the on text and colour otherwise.
                        if (Strings.StrComp(Strings.Trim(m_Target.MEMO), "", Constants.vbBinaryCompare) == 0)
                        {
                            btnMemo.Text = "メモ 無";
                            btnMemo.BackColor = CtlDef.btnColorMemoOff;
                        }
                        else
                        {
                            btnMemo.Text = "メモ 有";
                            btnMemo.BackColor = CtlDef.btnColorMemoOn;
                        }
                        // Carriage returns and line feeds are each replaced by one space so the
                        // memo fits a single-line label; "a\r\nb" becomes "a  b" with two spaces.
                        lblMemo.Text = Strings.Trim(m_Target.MEMO).Replace("\r", " ").Replace("\n", " ");
                    }
                    else
                    {
                        {
                            // When JDATA_NO is non-zero, the header is taken from m_UriNew instead
                            // of from the customer master and the login user.
                            CLS_D11_Uri.gtypUriHd u = m_UriNew;
                            // The person fields are copied into m_Tanto so the rest of the form
                            // sees the same person the slip carries.
                            m_Tanto.TAN_CD = m_UriNew.TAN_CD;
                            m_Tanto.TAN_RM = m_UriNew.TAN_RM;
                            m_Tanto.BUKA_CD = m_UriNew.BUKA_CD;
                            m_Tanto.JIGYOU_CD = m_UriNew.JIGYOU_CD;
                            m_Tanto.JIGYOU_RM = m_UriNew.JIGYOU_RM;
                            FK02.gtypTanto_Rec v = m_Tanto;

                            //'担当者
                            {
                                Ctl_GcColorText txt = txtTanCd;
                                txt.Text = v.TAN_CD.Trim();
                                txt.Modified = false;
                            }
                            lblTanRm.Text = v.TAN_RM.Trim();
                            lblJigyouRm.Text = v.JIGYOU_RM;
                            //'ご担当
                            if (FK01.gkinoURI_USE_GOTANTOU)
                            {
                                txtGotantou.Text = u.GOTANTOU;
                            }
                            else
                            {
                                txtGotantou.Text = "";
                            }
                            //'納入先
                            txtNounyuCd.Text = "";
                            txtNounyuCd.Modified = false;
                            txtNounyuNm1.Text = "";
                            txtNounyuNm2.Text = "";
                            txtPostNo.Text = "";
                            txtAdr1.Text = "";
                            txtAdr2.Text = "";
                            txtTelNo.Text = "";
                            txtFaxNo.Text = "";
                            // Unlike the branch above, the destination comes straight from
                            // m_UriNew rather than from a frequency lookup.
                            if (FK01.gkinoURI_USE_NOUNYUSAKI)
                            {
                                {
                                    txtNounyuCd.Text = u.NOUNYU_CD;
                                    txtNounyuCd.Modified = false;
                                    txtNounyuNm1.Text = u.NOUNYU_NM1;
                                    txtNounyuNm2.Text = u.NOUNYU_NM2;
                                    if (FK01.gkinoURI_USE_NOUNYUSAKIADR)
                                    {
                                        txtPostNo.Text = u.POST_NO;
                                        txtAdr1.Text = u.ADR1;
                                        txtAdr2.Text = u.ADR2;
                                        txtTelNo.Text = u.TELNO;
                                        txtFaxNo.Text = u.FAXNO;
                                    }
                                }
                            }
                            //'地区
                            if (FK01.gkinoURI_USE_TIKU)
                            {
                                txtTikuCd.Text = u.TIKU_CD;
                                lblTikuNm.Text = u.TIKU_NM;
                            }
                            else
                            {
                                txtTikuCd.Text = "";
                                lblTikuNm.Text = "";
                            }
                            //'取引先TEL
                            if (FK01.gkinoURI_USE_TOKSKTNO)
                            {
                                txtTokskTno.Text = u.TOKSK_TNO;
                            }
                            else
                            {
                                txtTokskTno.Text = "";
                            }
                            //'件名
                            if (FK01.gunyUSE_KENMEI == FKDef.genmKyokaKbn.Ari)
                            {
                                txtKenmei.Text = u.KENMEI;
                            }
                            else
                            {
                                txtKenmei.Text = "";
                            }
                            //'摘要
                            if (FK01.gkinoURI_USE_TEKIYOU)
                            {
                                txtTekiCd.Text = u.TEKI_CD;
                                txtTekiCd.Modified = false;
                                txtTekiNm1.Text = u.TEKI_NM1;
                                txtTekiNm2.Text = u.TEKI_NM2;
                            }
                            else
                            {
                                txtTekiCd.Text = "";
                                txtTekiCd.Modified = false;
                                txtTekiNm1.Text = "";
                                txtTekiNm2.Text = "";
                            }
                            //'メモ
                            m_Target.MEMO = u.MEMO;
                            if (Strings.StrComp(m_Target.MEMO.Trim(), "", Constants.vbBinaryCompare) == 0)
                            {
                                btnMemo.Text = "メモ 無";
                                btnMemo.BackColor = CtlDef.btnColorMemoOff;
                            }
                            else
                            {
                                btnMemo.Text = "メモ 有";
                                btnMemo.BackColor = CtlDef.btnColorMemoOn;
                            }
                            lblMemo.Text = m_Target.MEMO.Trim().Replace("\r", " ").Replace("\n", " ");
                        }
                    }

                    //伝区リストを作成
                    int nDefType = 1; //'初期値  伝区リストのマトリクス値に""はセットしない。ナントカという伝区を選択した伝区一つのみのリストにする時は、通常マトリクス値に""をセットする。
                    // The filter keeps denku entries whose GENKAKE_FL equals the slip's own flag
                    // or Vacant; with the flag cast to 2 and Vacant cast to 0 the text is
                    // "(C06.GENKAKE_FL IN (2, 0))".
                    string strMatrix = "(C06.GENKAKE_FL IN (" + Conversions.ToString((int)m_Target.GENKAKE_FL) + ", " + Conversions.ToString((int)FKDef.genmGenKakeFl.Vacant) + "))";
                    {
                        Ctl_GcColorCombo cbo = cboEditor_Denku;
                        // The combo passes through a local and is written back so any replacement
                        // made by FK07_SetDenkuLst reaches cboEditor_Denku; the list is also
                        // stored in m_Denku, which the index lookup below reads, so this must run
                        // first.
                        int nRet = FK07.FK07_SetDenkuLst("5", ref m_Denku, ref cbo, ref strErrMsg, nDefType, strMatrix, false);
                        cboEditor_Denku = cbo;
                        if (nRet < 0)
                        {
                            return;
                        }
                    }

                    // The initial denku index is the position in m_Denku of a fixed code chosen by
                    // GENKAKE_FL: Cash, Mae, or any other value each map to their own code.
                    switch (m_Target.GENKAKE_FL)
                    {
                        case FKDef.genmGenKakeFl.Cash:
                            {
                                m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "520");
                                break;
                            }
                        case FKDef.genmGenKakeFl.Mae:
                            {
                                m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "530");
                                break;
                            }
                        default:
                            {
                                m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "510");
                                break;
                            }
                    }


                    //'注文明細使用の場合
                    if (FK01.gkinoURI_USE_JYUNOMEISAI)
                    {
                        // When the order-detail setting is on, the grid column for field 1 is
                        // shown only for slips with a non-zero JDATA_NO.
                        spd1_Main.Columns[m_SpdInfo.Fld[1].Retu].Visible = (m_Target.JDATA_NO != 0);
                    }

                    //'明細
                    if (SetSpdFromList(m_UriNew.Bd, ref strErrMsg) != 0)
                    {
                        // A non-zero result aborts; SetSpdFromList reports its reason through
                        // strErrMsg, which the finally block shows.
                        return;
                    }

                    //'値引

                    {
                        // The discount box is reset to 0 and made editable before the totals are
                        // recalculated and before the old discount lines are added back below.
                        Ctl_GcColorNum txt = txtNebiki;
                        txt.Value = Convert.ToDecimal(0);
                        txt.Modified = false;
                        txt.Visible = true;
                        txt.ReadOnly = false;
                    }
                    // 外税計
                    {
                        Ctl_GcColorNum txt = txtZeiSum;
                        txt.Value = Convert.ToDecimal(0);
                        txt.Modified = false;
                    }
                    // DenSoto and DenMeisaiSoto show the tax box under the outer-tax title, DenUti
                    // under the inner-tax title, and every other value hides both label and box;
                    // in the shown cases the box is read-only and only its first side button is
                    // enabled.
                    switch (m_Target.TAX_PROC_FL)
                    {
                        case FKDef.genmTaxProcFl.DenSoto:
                        case FKDef.genmTaxProcFl.DenMeisaiSoto:
                            {
                                Label lbl = lblZeiSum_Title;
                                lbl.Text = "外税計";
                                lbl.Visible = true;

                                Ctl_GcColorNum txt = txtZeiSum;
                                txt.ReadOnly = true;
                                txt.SideButtons[0].Enabled = true;
                                txt.Visible = true;
                                break;
                            }
                        case FKDef.genmTaxProcFl.DenUti:
                            {
                                Label lbl = lblZeiSum_Title;
                                lbl.Text = "内税計";
                                lbl.Visible = true;

                                Ctl_GcColorNum txt = txtZeiSum;
                                txt.ReadOnly = true;
                                txt.SideButtons[0].Enabled = true;
                                txt.Visible = true;
                                break;
                            }
                        default:
                            {
                                Label lbl = lblZeiSum_Title;
                                lbl.Text = "";
                                lbl.Visible = false;

                                Ctl_GcColorNum txt = txtZeiSum;
                                txt.ReadOnly = true;
                                txt.Visible = false;
                                break;
                            }
                    }
                    // Totals are recalculated after the grid, discount and tax controls are reset,
                    // so they start from the freshly loaded lines.
                    RefreshTotal(-1);

                    {
                        Ctl_GcColorNum txt = txtNebiki;
                        txt.Value = Convert.ToDecimal(0);
                        // Each entry of m_NebikiLineOldData adds its KIN to the discount box;
                        // entries of 100 and 200 give 300, and Uwagaki_TotalByZeirit_Nebiki is
                        // called with each index as it is added.
                        var loopTo = m_NebikiLineOldData.Count - 1;
                        for (int i = 0; i <= loopTo; i++)
                        {
                            // The value sign mode is set to Standard before each addition.
                            txt.ValueSign = GrapeCity.Win.Editors.ValueSignControl.Standard;
                            {
                                Ctl_GcColorNum withVar = txt;
                                withVar.Value = withVar.Value + m_NebikiLineOldData[i].KIN;
                            }
                            Uwagaki_TotalByZeirit_Nebiki(i);
                            // Modified is set so the total built by code counts as a change.
                            txt.Modified = true;
                        }
                        // The Validating handler is run directly, with a null event argument, so
                        // the summed discount is processed as if the user had left the field.
                        txtNebiki_Validating(txtNebiki, null);
                    }

                    // Switching the mode is the last step, reached only when every earlier step
                    // succeeded.
                    SubChangeMode(MyMode.Add_2);
                }
            }
            catch (Exception exc)
            {
                ProjectData.SetProjectError(exc);
                Exception ex = exc;
                // Frame 0 is the current method, so the message ends with this class and method
                // name after the exception text.
                StackFrame sf = new StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                // ProjectData calls set and clear the Visual Basic error state around the handled
                // exception.
                ProjectData.ClearProjectError();
            }
            finally
            {
                this.Enabled = true;
                try
                {
                    // Focus goes to the control named by the error check when it is enabled,
                    // otherwise to the next control in pnlHd.
                    if ((txtFocus != null) && txtFocus.Enabled)
                    {
                        txtFocus.Focus();
                    }
                    else
                    {
                        Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
                    }
                    txtFocus = null;
                }
                catch (Exception e)
                {
                    ProjectData.SetProjectError(e);
                    Exception ex = e;
                    ProjectData.ClearProjectError();
                }
                if (Strings.StrComp(strErrMsg, "", Constants.vbBinaryCompare) != 0)
                {
                    // A message box appears only when some step or the catch block left text in
                    // strErrMsg.
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }
        #endregion

        #region "訂正・削除処理"
        //'***********************************
        //'*　[訂正][削除]ボタン押下時の処理  *
        //'*　＜引数＞                        *
        //'*　　PI_Mode : [訂正][削除]押下   *
        //'***********************************
        private void SubModeEdit_2(MyMode PI_Mode)
        {
            string strErrMsg = "";
            Control txtFocus = null;

            try
            {
                // Disabled for the same reason as in SubModeAdd_2 and re-enabled in finally.
                this.Enabled = false;

                //'画面クリーン
                HensuuClear_On_DataInput();
                m_UriOld.Initialize();

                //'権限により、画面の使用制限を行なう
                if (PI_Mode == MyMode.Edit_2 & m_Kengen.Edit == false || PI_Mode == MyMode.Delete_2)
                {
                    // These flags turn off value edits and row add, insert, delete and move for
                    // the grid.
                    m_GamenKyoka.EditValue = false;
                    m_GamenKyoka.RowAdd = false;
                    m_GamenKyoka.RowIns = false;
                    m_GamenKyoka.RowDel = false;
                    m_GamenKyoka.RowMov = false;
                }

                //変更前データの取得
                if (ErrCheck_Edit_1(ref txtFocus, ref strErrMsg, false) != 0)
                {
                    return;
                }

                //日付書式設定
                SetHdDateDisplayFormat(m_Toksk.SIME_TYPE);
                //現在画面に表示しているヘッダーの情報
                {
                    CLS_D11_Uri.gtypUriHd u = m_UriNew;
                    // Any non-zero KEIJO_FL checks the posting box.
                    chkKeijoFl.Checked = u.KEIJO_FL != 0;
                    txtDenYmd.Text = u.DEN_YMD;
                    txtDenYmd.Modified = false;
                    // The closing date goes through Com06_99toDD before display, unlike the other
                    // two dates, which are shown as stored.
                    txtSimeYmd.Text = Com06.Com06_99toDD(u.SIME_YMD);
                    txtSimeYmd.Modified = false;
                    txtHaitYmd.Text = u.HAIT_YMD;
                    txtHaitYmd.Modified = false;

                    // The person fields are copied from m_UriNew into m_Tanto so later code uses
                    // the slip's own person rather than a looked-up one.
                    m_Tanto.TAN_CD = m_UriNew.TAN_CD;
                    m_Tanto.TAN_RM = m_UriNew.TAN_RM;
                    m_Tanto.BUKA_CD = m_UriNew.BUKA_CD;
                    m_Tanto.JIGYOU_CD = m_UriNew.JIGYOU_CD;
                    m_Tanto.JIGYOU_RM = m_UriNew.JIGYOU_RM;
                    FK02.gtypTanto_Rec v = m_Tanto;

                    //'担当者
                    txtTanCd.Text = v.TAN_CD.Trim();
                    txtTanCd.Modified = false;
                    lblTanRm.Text = v.TAN_RM.Trim();
                    lblJigyouRm.Text = v.JIGYOU_RM;
                    //'ご担当
                    if (FK01.gkinoURI_USE_GOTANTOU)
                    {
                        txtGotantou.Text = u.GOTANTOU;
                    }
                    else
                    {
                        txtGotantou.Text = "";
                    }
                    //'納入先
                    txtNounyuCd.Text = "";
                    txtNounyuCd.Modified = false;
                    txtNounyuNm1.Text = "";
                    txtNounyuNm2.Text = "";
                    txtPostNo.Text = "";
                    txtAdr1.Text = "";
                    txtAdr2.Text = "";
                    txtTelNo.Text = "";
                    txtFaxNo.Text = "";
                    if (FK01.gkinoURI_USE_NOUNYUSAKI)
                    {
                        {
                            txtNounyuCd.Text = u.NOUNYU_CD;
                            txtNounyuCd.Modified = false;
                            txtNounyuNm1.Text = u.NOUNYU_NM1;
                            txtNounyuNm2.Text = u.NOUNYU_NM2;
                            if (FK01.gkinoURI_USE_NOUNYUSAKIADR)
                            {
                                txtPostNo.Text = u.POST_NO;
                                txtAdr1.Text = u.ADR1;
                                txtAdr2.Text = u.ADR2;
                                txtTelNo.Text = u.TELNO;
                                txtFaxNo.Text = u.FAXNO;
                            }
                        }
                    }
                    //'地区
                    if (FK01.gkinoURI_USE_TIKU)
                    {
                        txtTikuCd.Text = u.TIKU_CD;
                        lblTikuNm.Text = u.TIKU_NM;
                    }
                    else
                    {
                        txtTikuCd.Text = "";
                        lblTikuNm.Text = "";
                    }
                    //'取引先TEL
                    if (FK01.gkinoURI_USE_TOKSKTNO)
                    {
                        txtTokskTno.Text = u.TOKSK_TNO;
                    }
                    else
                    {
                        txtTokskTno.Text = "";
                    }
                    //'件名
                    if (FK01.gunyUSE_KENMEI == FKDef.genmKyokaKbn.Ari)
                    {
                        txtKenmei.Text = u.KENMEI;
                    }
                    else
                    {
                        txtKenmei.Text = "";
                    }
                    //'摘要
                    if (FK01.gkinoURI_USE_TEKIYOU)
                    {
                        txtTekiCd.Text = u.TEKI_CD;
                        txtTekiCd.Modified = false;
                        txtTekiNm1.Text = u.TEKI_NM1;
                        txtTekiNm2.Text = u.TEKI_NM2;
                    }
                    else
                    {
                        txtTekiCd.Text = "";
                        txtTekiCd.Modified = false;
                        txtTekiNm1.Text = "";
                        txtTekiNm2.Text = "";
                    }
                    //現金掛区分
                    SetRadGenkakeFl(m_Target.GENKAKE_FL);
                    //'メモ
                    if (FK01.gkinoURI_USE_MEMO)
                    {
                        m_Target.MEMO = u.MEMO;
                    }
                    else
                    {
                        m_Target.MEMO = "";
                    }
                    if (Strings.StrComp(m_Target.MEMO.Trim(), "", Constants.vbBinaryCompare) == 0)
                    {
                        btnMemo.Text = "メモ 無";
                        btnMemo.BackColor = CtlDef.btnColorMemoOff;
                    }
                    else
                    {
                        btnMemo.Text = "メモ 有";
                        btnMemo.BackColor = CtlDef.btnColorMemoOn;
                    }
                    // Line breaks become spaces as in SubModeAdd_2.
                    lblMemo.Text = m_Target.MEMO.Trim().Replace("\r", " ").Replace("\n", " ");
                }

                //伝区リストを作成
                int nDefType = 1; //'初期値  伝区リストのマトリクス値に""はセットしない。ナントカという伝区を選択した伝区一つのみのリストにする時は、通常マトリクス値に""をセットする。
                // Same filter as in SubModeAdd_2: entries matching the slip's GENKAKE_FL or
                // Vacant.
                string strMatrix = "(C06.GENKAKE_FL IN (" + Conversions.ToString((int)m_Target.GENKAKE_FL) + ", " + Conversions.ToString((int)FKDef.genmGenKakeFl.Vacant) + "))";
                {
                    Ctl_GcColorCombo cbo = cboEditor_Denku;
                    // m_Denku must be rebuilt here before FK07_GetDenkuIdx looks up the initial
                    // index.
                    int nRet = FK07.FK07_SetDenkuLst("5", ref m_Denku, ref cbo, ref strErrMsg, nDefType, strMatrix, false);
                    cboEditor_Denku = cbo;
                    if (nRet < 0)
                    {
                        return;
                    }
                }

                // Same code choice as in SubModeAdd_2.
                switch (m_Target.GENKAKE_FL)
                {
                    case FKDef.genmGenKakeFl.Cash:
                        {
                            m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "520");
                            break;
                        }
                    case FKDef.genmGenKakeFl.Mae:
                        {
                            m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "530");
                            break;
                        }
                    default:
                        {
                            m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref m_Denku, "510");
                            break;
                        }
                }

                //'注文明細使用の場合
                if (FK01.gkinoURI_USE_JYUNOMEISAI)
                {
                    // The field 1 column is visible only for slips with a non-zero JDATA_NO, when
                    // the order-detail setting is on.
                    spd1_Main.Columns[m_SpdInfo.Fld[1].Retu].Visible = (m_Target.JDATA_NO != 0);
                }


                //'明細
                if (SetSpdFromList(m_UriNew.Bd, ref strErrMsg) != 0)
                {
                    return;
                }

                //'値引
                {
                    // Discount is reset to 0 and made editable before the old discount lines are
                    // re-added.
                    Ctl_GcColorNum txt = txtNebiki;
                    txt.Value = Convert.ToDecimal(0);
                    txt.Modified = false;
                    txt.Visible = true;
                    txt.ReadOnly = false;
                }
                //'外税計
                {
                    Ctl_GcColorNum txt = txtZeiSum;
                    txt.Value = Convert.ToDecimal(0);
                    txt.Modified = false;
                }
                // Same title and visibility rules for the tax box as in SubModeAdd_2.
                switch (m_Target.TAX_PROC_FL)
                {
                    case FKDef.genmTaxProcFl.DenSoto:
                    case FKDef.genmTaxProcFl.DenMeisaiSoto:
                        {
                            Label lbl = lblZeiSum_Title;
                            lbl.Text = "外税計";
                            lbl.Visible = true;

                            Ctl_GcColorNum txt = txtZeiSum;
                            txt.ReadOnly = true;
                            txt.SideButtons[0].Enabled = true;
                            txt.Visible = true;
                            break;
                        }
                    case FKDef.genmTaxProcFl.DenUti:
                        {
                            Label lbl = lblZeiSum_Title;
                            lbl.Text = "内税計";
                            lbl.Visible = true;

                            Ctl_GcColorNum txt = txtZeiSum;
                            txt.ReadOnly = true;
                            txt.SideButtons[0].Enabled = true;
                            txt.Visible = true;
                            break;
                        }
                    default:
                        {
                            Label lbl = lblZeiSum_Title;
                            lbl.Text = "";
                            lbl.Visible = false;

                            Ctl_GcColorNum txt = txtZeiSum;
                            txt.ReadOnly = true;
                            txt.Visible = false;
                            break;
                        }
                }
                // For this DEN_NO the total label is built from IKKATUZEI alone instead of
                // RefreshTotal; lines with 80 and 20 show 100.
                if (m_UriNew.DEN_NO == 999999999)
                {
                    //'現在の明細行数分の一括税を集計し、「合計」にセットする
                    decimal d = default;
                    int loopTo1 = m_UriNew.Bd.Count - 1;
                    for (int i = 0; i <= loopTo1; i++)
                    {
                        d = Decimal.Add(d, m_UriNew.Bd[i].IKKATUZEI);
                    }
                    SetNumericLabelText(lblGokeiKin, d);
                }
                else
                {
                    // Any other slip number gets the normal total recalculation.
                    RefreshTotal(-1);
                }
                {
                    Ctl_GcColorNum txt = txtNebiki;
                    txt.Value = Convert.ToDecimal(0);
                    var loopTo2 = m_NebikiLineOldData.Count - 1;
                    // Discount is rebuilt as the sum of KIN over m_NebikiLineOldData, with
                    // Uwagaki_TotalByZeirit_Nebiki called per line, then validated as in
                    // SubModeAdd_2.
                    for (int i = 0; i <= loopTo2; i++)
                    {
                        txt.ValueSign = GrapeCity.Win.Editors.ValueSignControl.Standard;
                        {
                            Ctl_GcColorNum withVar = txt;
                            withVar.Value = withVar.Value + m_NebikiLineOldData[i].KIN;
                        }
                        Uwagaki_TotalByZeirit_Nebiki(i);
                        txt.Modified = true;
                    }
                    txtNebiki_Validating(txtNebiki, null);
                }
                //外税の場合
                if (m_Target.TAX_PROC_FL == FKDef.genmTaxProcFl.DenSoto || m_Target.TAX_PROC_FL == FKDef.genmTaxProcFl.DenMeisaiSoto)
                {
                    // Only outer-tax slips with saved tax lines reach this block; otherwise
                    // txtZeiSum keeps the 0 set above.
                    if (m_TaxLineOldData.Count > 0)
                    {
                        {
                            Ctl_GcColorNum txt = txtZeiSum;
                            // The tax box is the sum of IKKATUZEI over m_TaxLineOldData; lines
                            // with 50 and 30 give 80.
                            txt.Value = Convert.ToDecimal(0);
                            var loopTo3 = m_TaxLineOldData.Count - 1;
                            for (int i = 0; i <= loopTo3; i++)
                            {
                                Ctl_GcColorNum withVar2 = txt;
                                withVar2.Value = withVar2.Value + m_TaxLineOldData[i].IKKATUZEI;
                                //'** 適格請求書保存方式  適格請求書管理区分：0の場合は等と混ざっている可能性があるので課税区分ごとに集計!
                                Uwagaki_TotalByZeirit(i);
                            }
                            // Modified is set and the Validating handler is called directly with a
                            // null argument so the summed tax is processed like a user entry.
                            txt.Modified = true;
                            txtZeiSum_Validating(txtZeiSum, null);
                        }
                    }
                }

                // The requested mode, Edit_2 or Delete_2, is applied only after every step
                // succeeded, so an early return leaves the previous mode in place.
                SubChangeMode(PI_Mode);
            }
            catch (Exception exc)
            {
                ProjectData.SetProjectError(exc);
                Exception ex = exc;
                StackFrame sf = new StackTrace().GetFrame(0);
                // Builds the same message shape as in SubModeAdd_2: exception text, then class and
                // method name.
                strErrMsg = ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
                ProjectData.ClearProjectError();
            }
            finally
            {
                this.Enabled = true;
                try
                {
                    // Focus goes to the error control when it is enabled, otherwise to the next
                    // control in pnlHd.
                    if ((txtFocus != null) && txtFocus.Enabled)
                    {
                        txtFocus.Focus();
                    }
                    else
                    {
                        Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
                    }

                    txtFocus = null;
                }
                catch (Exception e)
                {
                    // A focus failure is swallowed so the message below is still shown.
                    ProjectData.SetProjectError(e);
                    Exception ex = e;
                    ProjectData.ClearProjectError();
                }

                if (Strings.StrComp(strErrMsg, "", Constants.vbBinaryCompare) != 0)
                {
                    // Shown only when strErrMsg holds text.
                    MessageBox.Show(strErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }
        #endregion
    }
}

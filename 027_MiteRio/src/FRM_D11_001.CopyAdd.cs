/*
 * Turns a copied sales slip into a new, unsaved slip and loads it onto the form. It takes a new
 * slip number, writes the target customer and tax handling from MDL_Main.g_CopySetting into the
 * header, then clones m_UriOld into m_UriNew and clears that clone's identity and status fields.
 * Depending on what differs between the old and new copy settings, it swaps customer-dependent
 * header fields, replaces the slip categories, and either recalculates amounts or sets aside the
 * old tax lines; discount lines are always set aside. After the grid and totals are drawn, the
 * saved discount and tax amounts are re-entered through their Validating handlers and the mode
 * becomes Add_2. Every exit, early return or exception, passes through one finally block that
 * re-enables the form, switches to InitErr on failure and shows any message held in strSmej.
 */
#pragma warning disable 1591

using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    partial class FRM_D11_001 : FRM_COM01_001
    {

        /// <summary>
        /// モードコピー武装化を、更新用に武装解除し、より新規モードらしい状態に
        /// する処理（画面のロードまで）
        /// コピー先の情報がセットされた時点での情報から、方向性を見て、必要ならば
        /// 単価など更新してコピー先にセット。さらに、佐川などの自動割り増し分などの
        /// 外税分も調支、仕切（と消費税）対応分を追加する必要があるので、
        /// あの手この手でやらせる。
        /// 元の消費税の配列は、m_TaxLineOldDataに退避、
        /// 元の値引きの配列は、m_NebikiLineOldData に退避しておき、明細まで
        /// 表示し終わった時点で、追加金額の分を消費税演算する。
        /// なお、呼び出し元の自動エラーでの終了の仕方も、重要となってくるので注意すること。
        /// 
        /// 【ヒント】
        ///  コピー武装化した状態で、任意のフィールドの値に変更が無い場合は、
        ///  更新処理で、売上データを書き換えないで終了させる処理を入れている。
        ///  そこでの判定用（着荷主が変った場合や、税沙汰区分が変った場合、
        ///  担当者が変った場合などを武装解除化中とみなす）
        /// </summary>
        private void SubModeCopyAdd_2()
        {
            // nRtn holds each helper's return code. strSmej collects the text that the finally
            // block shows, so any helper that fills it gets its message displayed even on a plain
            // return.
            int nRtn = 0;
            string strSmej = "";
            Control clCtlFcs = null;
            string strDenNo = "";
            bool blnTaxPulledOut = false;
            bool blnStsSuccessful = false;

            // Each early return below leaves blnStsSuccessful false, so the finally block turns it
            // into an InitErr mode switch plus the "cannot continue" message.
            try
            {
                // The form stays disabled while fields are rewritten and is enabled again only in
                // the finally block, whatever the outcome.
                this.Enabled = false;


                // 変数のクリアー
                HensuuClear_On_DataInput(); // 画面（伝票）

                // 採番

                nRtn = FK01.FK01_GetSaiban(false, "5"
                    , this.m_UriOld.DEN_YMD
                    , ref this.m_Saiban.SAIBANHOU, ref this.m_Saiban.DATA_NO, ref this.m_Saiban.DEN_NO
                    , ref strSmej, ref this.m_Saiban.MIN_NO, ref this.m_Saiban.MAX_NO);

                // A numbering failure ends the load before any header field is touched.
                if (nRtn != 0)
                {
                    return;
                }

                if (this.m_Saiban.SAIBANHOU != FKDef.genmSaibanHou.Nyuryoku)
                {
                    // 採番の時のみ、伝票に適当な番号をセットしておく。
                    // 入力の時はクリア
                    strDenNo = Conversions.ToString(this.m_Saiban.DEN_NO);

                }
                else
                {
                    strDenNo = "";
                }

                // 得意先セットと伝票番号セット
                this.txtDenNo.Text = strDenNo;
                // Clearing Modified after each programmatic fill means these values are not seen
                // as user edits.
                this.txtDenNo.Modified = false;
                this.txtTokskCd.Text = MDL_Main.g_CopySetting.New_TOKSK_CD.Trim();
                this.txtTokskCd.Modified = false;
                this.txtJyuNo.Text = "";
                this.txtJyuNo.Modified = false;
                this.txtTokskNm1.Text = MDL_Main.g_CopySetting.New_TOKSK_NM1.Trim();
                this.txtTokskNm2.Text = MDL_Main.g_CopySetting.New_TOKSK_NM2.Trim();
                this.SetSelectedIndex_CboTaxProcFl(MDL_Main.g_CopySetting.New_TAX_PROC_FL);

                // コピー先の値を更新しなければならないので、セット
                this.m_Target.GENKAKE_FL = MDL_Main.g_CopySetting.New_GENKAKE_FL; // モードコピー中
                this.m_Target.TAX_PROC_FL = MDL_Main.g_CopySetting.New_TAX_PROC_FL;    // 消費税対応 武装中

                // m_Toksk is read further down, for CNTER_Tok and for the date display format, and
                // that happens only after this lookup has succeeded.
                nRtn = GetTokskStruct(MDL_Main.g_CopySetting.New_TOKSK_CD, "", MstDef.defFindSiyoKbn.SiyoOn);

                if (nRtn != 0)
                {
                    // Return code 15 is the only one that gets its own message here. Any other
                    // nonzero code returns with whatever strSmej already holds.
                    if (nRtn == 15)
                    {
                        strSmej = "新伝票に指定された得意先コードは、他端末もしくは自端末で" + Environment.NewLine + "割り込み削除されたか、もしくは使用区分をOFFにされました。";
                    }
                    return;
                }

                // 以下、伝票データのクリア
                this.SubChangeMode(MyMode.Add_1);

                // 以下は、モードコピーと普通の新規モードの違い
                {
                    // The ref local makes each assignment below land on the m_UriNew field itself,
                    // not on a copy.
                    this.m_UriNew = this.m_UriOld.Clone();

                    ref var withBlock = ref this.m_UriNew;
                    withBlock.DATA_NO = 0;
                    withBlock.DEN_NO = 0;
                    withBlock.JDATA_NO = 0;
                    withBlock.JYU_NO = "";
                    withBlock.CHECK_FL = 0;// チェック済フラグ
                    withBlock.DEN_FL = 0;// 伝票発行フラグ
                    withBlock.TENSO_FL = FKDef.genmTensoFl.Mi;// 転送済フラグ
                    withBlock.SEIQ_FL = 0;
                    withBlock.TRK_YMD = "";
                    withBlock.MNT_YMD = "";
                    withBlock.CHG_YMD = "";
                    withBlock.INPMAN = "";
                    // Both counters are reset to -1, while the customer counter is taken from the
                    // customer record that was just loaded.
                    withBlock.CNTER = -1;
                    withBlock.CNTER_Jyu = -1;
                    withBlock.CNTER_Tok = this.m_Toksk.CNTER;

                    // The target's data numbers are zeroed to match the cleared clone, and its
                    // memo is taken from the clone.
                    this.m_Target.DATA_NO = 0;
                    this.m_Target.JDATA_NO = 0;
                    this.m_Target.MEMO = this.m_UriNew.MEMO;

                }

                // Reference dates are rebuilt from the cloned slip's slip date and delivery date.
                this.ResetKjnDate(this.m_UriNew.DEN_YMD, this.m_UriNew.HAIT_YMD, false, false);

                // Codes are compared trimmed and case-sensitive: "A01 " matches "A01", but "a01"
                // does not.
                if (Strings.StrComp(MDL_Main.g_CopySetting.Old_TOKSK_CD.Trim(), MDL_Main.g_CopySetting.New_TOKSK_CD.Trim(), CompareMethod.Binary) != 0)
                {
                    // 得意先が変っているなら、担当者や得意先の鯉地 が変っている可能性が高い

                    nRtn = ReplaceHdFields_ForTokskChanging(ref strSmej);

                    if (nRtn != 0)
                    {
                        return;
                    }
                }

                // The new cash/credit flag is copied into the clone before categories are
                // replaced, so the replacement step sees the new value.
                if (MDL_Main.g_CopySetting.Old_GENKAKE_FL != MDL_Main.g_CopySetting.New_GENKAKE_FL)
                {
                    this.m_UriNew.GENKAKE_FL = MDL_Main.g_CopySetting.New_GENKAKE_FL;

                    nRtn = this.ReplaceDenku_ForGenkakeFlChanging(ref strSmej);
                    if (nRtn != 0)
                    {
                        return;
                    }
                }

                // The recalculation path and the pull-out path exclude each other. blnTaxPulledOut
                // can only become true in the else branch, that is, when neither the customer nor
                // the tax flag changed.
                if (Strings.StrComp(MDL_Main.g_CopySetting.Old_TOKSK_CD.Trim(), MDL_Main.g_CopySetting.New_TOKSK_CD.Trim(), CompareMethod.Binary) != 0
                    || MDL_Main.g_CopySetting.Old_TAX_PROC_FL != MDL_Main.g_CopySetting.New_TAX_PROC_FL)
                {
                    this.m_UriNew.TAX_PROC_FL = MDL_Main.g_CopySetting.New_TAX_PROC_FL;
                    nRtn = this.ReCalcKinFields_ForTaxProcFlChanging(ref strSmej);

                    if (nRtn != 0)
                    {
                        return;
                    }
                }
                else
                {
                    nRtn = PullOutTaxInfoFromBdList_ForCopyAdd(ref blnTaxPulledOut, ref strSmej);
                    if (nRtn != 0)
                    {
                        return;
                    }
                }

                // ここで、値引が登録されていれば、退避措置を取る
                nRtn = PullOutNebikiInfoFromBdList(ref strSmej);
                if (nRtn != 0)
                {
                    return;
                }

                // The old slip is cleared only after the clone and all the pull-out steps above
                // have read from it.
                this.m_UriOld.Initialize();

                this.SetHdDateDisplayFormat(this.m_Toksk.SIME_TYPE);
                {
                    // withBlock1 is only read in this block, to fill controls from the new slip.
                    var withBlock1 = this.m_UriNew;

                    this.chkKeijoFl.Checked = withBlock1.KEIJO_FL != 0;

                    this.txtDenYmd.Text = withBlock1.DEN_YMD;
                    this.txtDenYmd.Modified = false;

                    this.txtSimeYmd.Text = Com06.Com06_99toDD(withBlock1.SIME_YMD);
                    this.txtSimeYmd.Modified = false;

                    this.txtHaitYmd.Text = withBlock1.HAIT_YMD;
                    this.txtHaitYmd.Modified = false;

                    this.m_Tanto.TAN_CD = this.m_UriNew.TAN_CD;
                    this.m_Tanto.TAN_RM = this.m_UriNew.TAN_RM;
                    this.m_Tanto.BUKA_CD = this.m_UriNew.BUKA_CD;
                    this.m_Tanto.JIGYOU_CD = this.m_UriNew.JIGYOU_CD;
                    this.m_Tanto.JIGYOU_RM = this.m_UriNew.JIGYOU_RM;
                    {
                        var withBlock2 = this.m_Tanto;
                        this.txtTanCd.Text = withBlock2.TAN_CD.Trim();
                        this.txtTanCd.Modified = false;
                        this.lblTanRm.Text = withBlock2.TAN_RM.Trim();
                        this.lblJigyouRm.Text = withBlock2.JIGYOU_RM;
                    }

                    // Each feature flag below chooses between showing the copied value and
                    // blanking the control, so the form never shows data for a switched-off
                    // feature.
                    if (FK01.gkinoURI_USE_GOTANTOU)
                    {
                        this.txtGotantou.Text = withBlock1.GOTANTOU;
                    }
                    else
                    {
                        this.txtGotantou.Text = "";
                    }

                    // The delivery fields are blanked first and then refilled only when the
                    // feature is on. The address part needs both the delivery-destination flag and
                    // the address flag.
                    this.txtNounyuCd.Text = "";
                    this.txtNounyuCd.Modified = false;
                    this.txtNounyuNm1.Text = "";
                    this.txtNounyuNm2.Text = "";
                    this.txtPostNo.Text = "";
                    this.txtAdr1.Text = "";
                    this.txtAdr2.Text = "";
                    this.txtTelNo.Text = "";
                    this.txtFaxNo.Text = "";

                    if (FK01.gkinoURI_USE_NOUNYUSAKI)
                    {
                        this.txtNounyuCd.Text = withBlock1.NOUNYU_CD;
                        this.txtNounyuCd.Modified = false;
                        this.txtNounyuNm1.Text = withBlock1.NOUNYU_NM1;
                        this.txtNounyuNm2.Text = withBlock1.NOUNYU_NM2;
                        if (FK01.gkinoURI_USE_NOUNYUSAKIADR)
                        {
                            this.txtPostNo.Text = withBlock1.POST_NO;
                            this.txtAdr1.Text = withBlock1.ADR1;
                            this.txtAdr2.Text = withBlock1.ADR2;
                            this.txtTelNo.Text = withBlock1.TELNO;
                            this.txtFaxNo.Text = withBlock1.FAXNO;
                        }
                    }

                    if (FK01.gkinoURI_USE_TIKU)
                    {
                        this.txtTikuCd.Text = withBlock1.TIKU_CD;
                        this.lblTikuNm.Text = withBlock1.TIKU_NM;
                    }
                    else
                    {
                        this.txtTikuCd.Text = "";
                        this.lblTikuNm.Text = "";
                    }

                    if (FK01.gkinoURI_USE_TOKSKTNO)
                    {
                        this.txtTokskTno.Text = withBlock1.TOKSK_TNO;
                    }
                    else
                    {
                        this.txtTokskTno.Text = "";
                    }

                    if (FK01.gunyUSE_KENMEI == FKDef.genmKyokaKbn.Ari)
                    {
                        this.txtKenmei.Text = withBlock1.KENMEI;
                    }
                    else
                    {
                        this.txtKenmei.Text = "";
                    }

                    if (FK01.gkinoURI_USE_TEKIYOU)
                    {
                        this.txtTekiCd.Text = withBlock1.TEKI_CD;
                        this.txtTekiCd.Modified = false;
                        this.txtTekiNm1.Text = withBlock1.TEKI_NM1;
                        this.txtTekiNm2.Text = withBlock1.TEKI_NM2;
                    }
                    else
                    {
                        this.txtTekiCd.Text = "";
                        this.txtTekiCd.Modified = false;
                        this.txtTekiNm1.Text = "";
                        this.txtTekiNm2.Text = "";
                    }
                }

                // 現掛 取り込み
                this.SetRadGenkakeFl(this.m_Target.GENKAKE_FL);

                // メモ設定
                if (FK01.gkinoURI_USE_MEMO)
                {
                    this.m_Target.MEMO = this.m_UriNew.MEMO;
                }
                else
                {
                    this.m_Target.MEMO = "";
                }

                // メモがない時は「メモ　無」ありは「メモ　有」
                if (Strings.StrComp(this.m_Target.MEMO.Trim(), "", CompareMethod.Binary) == 0)
                {
                    this.btnMemo.Text = "メモ 無";
                    this.btnMemo.BackColor = CtlDef.btnColorMemoOff;
                }
                else
                {
                    this.btnMemo.Text = "メモ 有";
                    this.btnMemo.BackColor = CtlDef.btnColorMemoOn;
                }
                // CR and LF are replaced one at a time, so "A\r\nB" shows as "A  B" on the
                // one-line label.
                this.lblMemo.Text = this.m_Target.MEMO.Trim().Replace(Constants.vbCr, " ").Replace(Constants.vbLf, " ");

                // コンボ（伝区）再取得
                Ctl_GcColorCombo cboDenku = this.cboEditor_Denku;
                // The list is filtered to categories whose GENKAKE_FL is the target's flag or 0.
                // For a flag of 2, the filter reads "(C06.GENKAKE_FL IN (2, 0))".
                nRtn = FK07.FK07_SetDenkuLst("5", ref this.m_Denku, ref cboDenku, ref strSmej, 1, "(C06.GENKAKE_FL IN (" + Conversions.ToString((int)this.m_Target.GENKAKE_FL) + ", " + Conversions.ToString(0) + "))", false);
                this.cboEditor_Denku = cboDenku;
                // Only a negative result counts as failure here, so a positive return code lets
                // the load go on.
                if (nRtn < 0)
                {
                    return;
                }

                // 初期表示場所セット
                switch (this.m_Target.GENKAKE_FL)
                {
                    case FKDef.genmGenKakeFl.Cash:
                        {
                            this.m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref this.m_Denku, "520"); // 現金前受金・現金
                            break;
                        }
                    case FKDef.genmGenKakeFl.Mae:
                        {
                            this.m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref this.m_Denku, "530"); // 前受金
                            break;
                        }
                    default:
                        {
                            this.m_nInitDenkuIdx = FK07.FK07_GetDenkuIdx(ref this.m_Denku, "510"); // 諸口・売上
                            break;
                        }
                }

                // 一応、弾いているけど、ちゃんと初期化
                if (FK01.gkinoURI_USE_JYUNOMEISAI)
                {
                    // The column is visible only while the target's JDATA_NO is nonzero, and that
                    // field was zeroed above.
                    this.spd1_Main.Columns[this.m_SpdInfo.Fld[1].Retu].Visible = this.m_Target.JDATA_NO != 0;
                }

                // 値のセット
                if (SetSpdFromList(this.m_UriNew.Bd, ref strSmej) != 0)
                {
                    return;
                }

                // Discount and tax boxes start at zero, so the first RefreshTotal sees only the
                // grid lines.
                this.txtNebiki.Value = 0;
                this.txtNebiki.Modified = false;
                this.txtNebiki.Visible = true;
                this.txtNebiki.ReadOnly = false;

                this.txtZeiSum.Value = 0;
                this.txtZeiSum.Modified = false;

                // Both outer-tax kinds share the "外税計" label, and inner tax uses "内税計". Any other
                // setting hides the tax total box.
                switch (this.m_Target.TAX_PROC_FL)
                {
                    case FKDef.genmTaxProcFl.DenSoto:
                    case FKDef.genmTaxProcFl.DenMeisaiSoto:
                        {
                            var withBlock3 = this.lblZeiSum_Title;
                            withBlock3.Text = "外税計";
                            withBlock3.Visible = true;

                            var withBlock4 = this.txtZeiSum;
                            withBlock4.ReadOnly = true;
                            withBlock4.SideButtons[0].Enabled = true;
                            withBlock4.Visible = true;

                            break;
                        }

                    case FKDef.genmTaxProcFl.DenUti:
                        {
                            var withBlock5 = this.lblZeiSum_Title;
                            withBlock5.Text = "内税計";
                            withBlock5.Visible = true;

                            var withBlock6 = this.txtZeiSum;
                            withBlock6.ReadOnly = true;
                            withBlock6.SideButtons[0].Enabled = true;
                            withBlock6.Visible = true;

                            break;
                        }

                    default:
                        {
                            var withBlock7 = this.lblZeiSum_Title;
                            withBlock7.Text = "";
                            withBlock7.Visible = false;

                            var withBlock8 = this.txtZeiSum;
                            withBlock8.ReadOnly = true;
                            withBlock8.Visible = false;

                            break;
                        }
                }

                // Totals must exist before the set-aside discount and tax amounts are replayed
                // below; the tax loop relies on the totals being already computed.
                RefreshTotal(-1);

                // 退避しておいた値引きを再セット
                if (this.m_NebikiLineOldData.Count > 0)
                {
                    var withBlock9 = this.txtNebiki;
                    withBlock9.Value = 0;
                    // The set-aside discount lines are summed into the single discount box: saved
                    // lines of 100 and 50 give 150.
                    var loopTo = this.m_NebikiLineOldData.Count - 1;
                    int I;
                    for (I = 0; I <= loopTo; I++)
                    {
                        withBlock9.Value += this.m_NebikiLineOldData[I].KIN;
                    }

                    // Modified is set first, then txtNebiki_Validating is called directly with
                    // null event arguments, so the summed value goes through the same handler as
                    // an edited entry.
                    withBlock9.Modified = true;
                    this.txtNebiki_Validating(this.txtNebiki, null);
                }

                if (blnTaxPulledOut)
                {
                    var withBlock10 = this.txtZeiSum;
                    withBlock10.Value = 0;
                    // Each saved tax line's IKKATUZEI is added to the tax box, and
                    // Uwagaki_TotalByZeirit(I) is called with the same index I.
                    var loopTo1 = this.m_TaxLineOldData.Count - 1;
                    for (int I = 0; I <= loopTo1; I++)
                    {
                        withBlock10.Value += this.m_TaxLineOldData[I].IKKATUZEI;
                        Uwagaki_TotalByZeirit(I); // 金額合計が出た段階で、上書きをする。
                    }

                    // As with the discount, the tax box is marked modified and its Validating
                    // handler is run directly on the summed amount.
                    withBlock10.Modified = true;
                    this.txtZeiSum_Validating(this.txtZeiSum, null);
                }
                // 編集モードへ切り替え
                this.SubChangeMode(MyMode.Add_2);

                // 本当のコピーみたいに、増額した場合は、エラーから脱出した時に、
                // 税沙汰区分や、着荷主や、佐川事業所や 担当者 変更で、再計算させなければならない
                // ので、更にダミーの武装化をしている
                if (Strings.StrComp(MDL_Main.g_CopySetting.Old_TOKSK_CD.Trim(), MDL_Main.g_CopySetting.New_TOKSK_CD.Trim(), CompareMethod.Binary) != 0
                    || MDL_Main.g_CopySetting.Old_TAX_PROC_FL != MDL_Main.g_CopySetting.New_TAX_PROC_FL
                    || Strings.StrComp(MDL_Main.g_CopySetting.Old_SEQSK_CD.Trim(), this.m_Seqsk.CD.Trim(), CompareMethod.Binary) != 0)
                {
                    this.m_bCopyAddExMode = true;
                }

                // Reached only when every step above succeeded. Any return or exception before it
                // leaves this false.
                blnStsSuccessful = true;
            }
            catch (Exception ex)
            {
                // The VB runtime error state is set and cleared around the handling, and the
                // exception is turned into message text for the finally block.
                ProjectData.SetProjectError(ex);
                var exc = ex;
                var sf = new System.Diagnostics.StackTrace().GetFrame(0);
                // Frame 0 of a new StackTrace is this method itself, so the message ends with its
                // declaring type and its name.
                strSmej = exc.Message + Constants.vbCrLf + Constants.vbCrLf + sf.GetMethod().ReflectedType.ToString() + Constants.vbCrLf + sf.GetMethod().Name;

                ProjectData.ClearProjectError();
            }
            finally
            {
                // フォームを有効化
                this.Enabled = true;

                // 新規モードの初期化に失敗した場合
                if (!blnStsSuccessful)
                {
                    // On any failure the screen is put into InitErr mode before focus is set and
                    // messages are shown.
                    this.SubChangeMode(MyMode.InitErr);
                }

                // clCtlFcs is not assigned anywhere in this method, so focus moves to the next
                // control in pnlHd.
                try
                {
                    if (clCtlFcs != null && clCtlFcs.Enabled)
                    {
                        clCtlFcs.Focus();
                    }
                    else
                    {
                        Com09.SetFocusToNextControl(this, this.pnlHd, true, true, true);
                    }

                    clCtlFcs = null;
                }
                catch (Exception ex)
                {
                    // Errors while setting focus are swallowed, so the messages below are still
                    // shown.
                    ProjectData.SetProjectError(ex);
                    var exc = ex;
                    ProjectData.ClearProjectError();
                }

                // エラーを表示
                if (Strings.StrComp(strSmej, "", CompareMethod.Binary) != 0)
                {
                    Interaction.MsgBox(strSmej, MsgBoxStyle.OkOnly | MsgBoxStyle.Exclamation, C_GAMEN_NAME);
                }

                // 初期化失敗時は、モードコピーとかを解除すると、かえってややこしくなるので、
                // この画面に留まるべき。なぜなら、フォームを無効化しているから。
                if (!blnStsSuccessful)
                {
                    // This second message is shown only on failure. It tells the user to close the
                    // screen and reopen it from the menu, instead of leaving the copy mode in a
                    // half-reset state.
                    Interaction.MsgBox("この画面での処理を継続できない状態となりましたので、一旦終了ボタンを押して、" + Constants.vbCr + Constants.vbLf + "メニューから再度この画面を呼び出して下さい。", MsgBoxStyle.OkOnly | MsgBoxStyle.Exclamation, C_GAMEN_NAME);
                }
            }
        }

    }
}

#pragma warning restore 1591

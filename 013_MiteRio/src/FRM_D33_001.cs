/*
 * Builds the help line for a two-stage voucher entry screen and moves that screen between its
 * modes. ShowSetumei fills lblSetumei for the control that has focus, or for the grid field under
 * a row and column. The stage-1 methods (SubModeAdd_1, SubModeEdit_1) reset the key fields and
 * supplier state, switch the mode and put focus in the key panel. The stage-2 methods
 * (SubModeAdd_2, SubModeEdit_2) first run the matching stage-1 error check, then fill the header
 * and the grid, then switch the mode. In every one of these methods, the finally block restores
 * focus and shows any collected error, so a failure leaves the previous mode in place.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{
    public partial class FRM_D33_001
    {
        /// <summary>
        /// Header controls are compared by Name, and each match returns at once. PI_Row and PI_Col
        /// are used only when no header control matched; they then select a grid field through
        /// m_SpdInfo.
        /// </summary>
        private void ShowSetumei(string PI_CtrlName, int PI_Row = -1, int PI_Col = -1)
        {
            // The label is cleared first so that a control with no help text (F10, F11, or an
            // unlisted grid field) leaves it blank instead of keeping the previous control's
            // message.
            lblSetumei.Text = "";
            string ctrlName = PI_CtrlName;

            if (ctrlName == txtDenNo.Name)
            {
                lblSetumei.Text = "【伝票No】新規時は自動採番されます。修正・削除時は対象の輸入経費伝票の伝票Noを入力します";
                return;
            }
            if (ctrlName == txtSirskCd.Name)
            {
                lblSetumei.Text = "【仕入先コード】新規時のみ必須項目です。伝票登録後の変更はできません";
                return;
            }
            // Some messages cover a group of controls: the two name boxes here, and further down
            // the three tax amount boxes and the three tax class combos.
            if (ctrlName == txtSirskNm1.Name || ctrlName == txtSirskNm2.Name)
            {
                lblSetumei.Text = "【仕入先名１～２】仕入先コード入力時にマスタの内容で自動設定されます。伝票削除時以外は訂正入力も可能です";
                return;
            }
            if (ctrlName == chkKeijoFl.Name)
            {
                lblSetumei.Text = "【仕入計上】チェックONで仕入として計上されます";
                return;
            }
            if (ctrlName == txtDenYmd.Name)
            {
                lblSetumei.Text = "【仕入日】必須項目です";
                return;
            }
            if (ctrlName == txtSimeYmd.Name)
            {
                lblSetumei.Text = "【支払締日】仕入日に応じて自動設定されます。必須項目です";
                return;
            }
            if (ctrlName == txtTanCd.Name)
            {
                lblSetumei.Text = "【担当者】新規時は運用設定により仕入先の担当者か、ログオン担当者の何れかが初期設定されます。必須項目です";
                return;
            }
            if (ctrlName == txtTekiCd.Name)
            {
                lblSetumei.Text = "【摘要コード】事前に摘要マスタで登録しておいたコードを入力することで摘要文の入力の手間を省きます";
                return;
            }
            if (ctrlName == txtTekiNm1.Name || ctrlName == txtTekiNm2.Name)
            {
                lblSetumei.Text = "【摘要１～２】摘要コード入力時にマスタの内容で自動設定されます";
                return;
            }
            if (ctrlName == pnlGenkakeFl.Name)
            {
                lblSetumei.Text = "【現掛区分】変更すると、明細の伝区が対応するものに置き換わります";
                return;
            }
            if (ctrlName == btnMemo.Name)
            {
                lblSetumei.Text = "【メモ】メモ入力用の小画面が表示されます";
                return;
            }
            if (ctrlName == txtSirDenNo.Name)
            {
                lblSetumei.Text = "【仕入伝票No】配賦対象の仕入伝票の伝票Noを入力します";
                return;
            }
            if (ctrlName == txtKanzei.Name)
            {
                lblSetumei.Text = "【関税】関税額を入力します";
                return;
            }
            if (ctrlName == txtKeihi.Name)
            {
                lblSetumei.Text = "【諸経費】輸入経費のうち関税額以外の金額を入力します";
                return;
            }
            if (ctrlName == btnSaihaifu.Name)
            {
                lblSetumei.Text = "【再配賦】明細の配賦金額を自動再計算します（重量での按分計算となります）";
                return;
            }
            if (ctrlName == txtZei.Name || ctrlName == txtZei2.Name || ctrlName == txtZei3.Name)
            {
                lblSetumei.Text = "【消費税】消費税額を入力します";
                return;
            }
            if (ctrlName == cboKazei.Name || ctrlName == cboKazei2.Name || ctrlName == cboKazei3.Name)
            {
                lblSetumei.Text = "【税区分】税区分を指定します。";
                return;
            }
            if (ctrlName == btnF5.Name)
            {
                lblSetumei.Text = "【更新】伝票の新規登録 / 伝票の修正更新 / 伝票の削除 を行います。最終的にこのボタンを押さない限り、システムには反映されません";
                return;
            }
            if (ctrlName == btnF6.Name)
            {
                lblSetumei.Text = "【取消】入力/変更内容を破棄して伝票指定に戻ります";
                return;
            }
            if (ctrlName == btnF7.Name)
            {
                lblSetumei.Text = "【新規】新たな伝票を入力するためのモードに移行します";
                return;
            }
            if (ctrlName == btnF8.Name)
            {
                lblSetumei.Text = "【修正】既存の伝票を修正するためのモードに移行します";
                return;
            }
            if (ctrlName == btnF9.Name)
            {
                lblSetumei.Text = "【削除】既存の伝票を削除するためのモードに移行します";
                return;
            }
            // F10 and F11 keep the blank label. The early return also stops them from falling
            // through to the grid lookup below.
            if (ctrlName == btnF10.Name || ctrlName == btnF11.Name)
            {
                return;
            }
            if (ctrlName == btnF12.Name)
            {
                lblSetumei.Text = "【終了】入力/変更内容を破棄してこの画面を終了します";
                return;
            }

            // Both indexes start at 0 and are filled by the lookup. If the lookup leaves fldIdx at
            // 0, the label shows the message for display-only columns.
            int fldIdx = 0;
            int subIdx = 0;
            SpdComm2.GetSpdFldIdx(ref m_SpdInfo, PI_Row, PI_Col, ref fldIdx, ref subIdx);
            // Indexes 0–5 and 10–13 share one display-only message, and 6 and 7 have their own
            // messages for the two allocation columns. Any other index, for example 8 or 9, leaves
            // the label empty.
            switch (fldIdx)
            {
                case 0:
                case 1:
                case 2:
                case 3:
                case 4:
                case 5:
                case 10:
                case 11:
                case 12:
                case 13:
                    lblSetumei.Text = "【伝区～LOT連番、仕入重量～仕入金額】仕入伝票Noで指定した配賦先仕入伝票の明細の内容を表示しています";
                    break;
                case 6:
                    lblSetumei.Text = "【配賦(関税)】ヘッダの関税の入力時（および再配賦ボタンのクリック時）に自動計算されますので、基本的には入力不要です";
                    break;
                case 7:
                    lblSetumei.Text = "【配賦(諸経費)】ヘッダの諸経費の入力時（および再配賦ボタンのクリック時）に自動計算されますので、基本的には入力不要です";
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Asks FK01_GetSaiban for the voucher numbering settings near the default voucher date,
        /// clears the key fields and supplier state, and enters Add_1.
        /// </summary>
        private void SubModeAdd_1()
        {
            string errMsg = "";
            string denNo = "";
            Control focusCtl = null;
            try
            {
                // A nonzero result returns before any field or mode changes. The finally block
                // still shows the form, moves focus and displays any errMsg the call filled.
                if (FK01.FK01_GetSaiban(false, "1", m_KjnDate.DefaultDenYmd, ref m_Saiban.SAIBANHOU, ref m_Saiban.DATA_NO, ref m_Saiban.DEN_NO, ref errMsg, ref m_Saiban.MIN_NO, ref m_Saiban.MAX_NO) != 0)
                {
                    return;
                }
                // With manual numbering (Nyuryoku) the number box stays empty and gets focus.
                // Otherwise the allocated DEN_NO is shown and focus goes to the supplier code.
                if (m_Saiban.SAIBANHOU == FKDef.genmSaibanHou.Nyuryoku)
                {
                    denNo = "";
                    focusCtl = txtDenNo;
                }
                else
                {
                    denNo = Conversions.ToString(m_Saiban.DEN_NO);
                    focusCtl = txtSirskCd;
                }

                m_Target.Initialize();
                txtDenNo.Text = denNo;
                // Modified is reset after each programmatic fill so the box counts as unchanged by
                // the user.
                txtDenNo.Modified = false;
                txtSirskCd.Text = "";
                txtSirskCd.Modified = false;
                m_Sirsk.Initialize();
                m_SimeYmdChkArgs.Initialize();
                m_Sihsk.Initialize();
                m_sKaisyuCd = "";
                txtSirskNm1.Text = "";
                txtSirskNm2.Text = "";

                // The mode changes only after every reset above has succeeded; an exception before
                // this line leaves the mode as it was.
                SubChangeMode(MyMode.Add_1);
            }
            catch (Exception ex)
            {
                // Frame 0 of a fresh StackTrace is this method, so the message adds this form's
                // type and method name to the exception text.
                StackFrame frame = new StackTrace().GetFrame(0);
                errMsg = ex.Message + "\r\n\r\n" + frame.GetMethod().ReflectedType.ToString() + "\r\n" + frame.GetMethod().Name;
            }
            finally
            {
                // Exceptions from Show or Focus are swallowed so that the error message below is
                // still displayed.
                try
                {
                    base.Show();
                    if (focusCtl != null && focusCtl.Enabled)
                    {
                        focusCtl.Focus();
                    }
                    else
                    {
                        // Used when no focus target was set (for example after an early return) or
                        // the target is disabled: focus moves to the next control inside pnlKey.
                        Com09.SetFocusToNextControl(this, pnlKey, true, true, true);
                    }
                    focusCtl = null;
                }
                catch (Exception)
                {
                }
                if (errMsg != "")
                {
                    MessageBox.Show(errMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>
        /// Enters Edit_1 or Delete_1, whichever PI_Mode is. Focus always goes to the voucher number
        /// box.
        /// </summary>
        private void SubModeEdit_1(MyMode PI_Mode)
        {
            string errMsg = "";
            Control focusCtl = null;
            try
            {
                // Key fields and supplier state are cleared only when coming from a mode other
                // than these two. Switching from Edit_1 to Delete_1 keeps the typed number and
                // supplier, while coming from Add_1 clears them.
                if (m_Mode != MyMode.Edit_1 && m_Mode != MyMode.Delete_1)
                {
                    m_Target.Initialize();
                    txtDenNo.Text = "";
                    txtDenNo.Modified = false;
                    txtSirskCd.Text = "";
                    txtSirskCd.Modified = false;
                    m_Sirsk.Initialize();
                    m_SimeYmdChkArgs.Initialize();
                    m_Sihsk.Initialize();
                    m_sKaisyuCd = "";
                    txtSirskNm1.Text = "";
                    txtSirskNm2.Text = "";
                }
                focusCtl = txtDenNo;

                SubChangeMode(PI_Mode);
            }
            catch (Exception ex)
            {
                StackFrame frame = new StackTrace().GetFrame(0);
                errMsg = ex.Message + "\r\n\r\n" + frame.GetMethod().ReflectedType.ToString() + "\r\n" + frame.GetMethod().Name;
            }
            finally
            {
                try
                {
                    base.Show();
                    if (focusCtl != null && focusCtl.Enabled)
                    {
                        focusCtl.Focus();
                    }
                    else
                    {
                        Com09.SetFocusToNextControl(this, pnlKey, true, true, true);
                    }
                    focusCtl = null;
                }
                catch (Exception)
                {
                }
                if (errMsg != "")
                {
                    MessageBox.Show(errMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>
        /// Runs after the key has been entered for a new voucher: it validates the key, fills the
        /// header with defaults, starts an empty grid and enters Add_2.
        /// </summary>
        private void SubModeAdd_2()
        {
            string errMsg = "";
            Control focusCtl = null;
            string simeYmd = "";
            try
            {
                // The form is disabled while it loads, to block input, and the finally block
                // always re-enables it.
                this.Enabled = false;
                // Working values and the old-record snapshots are cleared before the check, so an
                // early return leaves nothing from a previous voucher.
                HensuuClear_On_DataInput();
                m_SirOld.Initialize();
                m_HaifusakiOld.Initialize();

                // On a nonzero result the check has set focusCtl and errMsg, which the finally
                // block uses; the mode stays at stage 1.
                if (ErrCheck_Add_1(ref focusCtl, ref errMsg) != 0)
                {
                    return;
                }

                // The header date display format depends on the supplier's closing type.
                SetHdDateDisplayFormat(m_Sirsk.SIME_TYPE);

                chkKeijoFl.Checked = true;

                txtDenYmd.Text = m_KjnDate.DefaultDenYmd;
                txtDenYmd.Modified = false;

                if (FK01.FK01_CalcSimeYmd(txtDenYmd.Text, ref m_Sirsk.SIME_TYPE, ref m_SimeYmdChkArgs.SIME_YMD, ref m_SimeYmdChkArgs.KET_MD, ref simeYmd) == 0)
                {
                    txtSimeYmd.Text = simeYmd;
                }
                txtSimeYmd.Text = simeYmd;
                txtSimeYmd.Modified = false;

                SetRadGenkakeFl(m_Target.GENKAKE_FL);

                // A setting decides the default staff: either the logged-in operator or the
                // supplier's sales staff code, trimmed.
                if (FK01.gunyINP_TAN_KBN == FKDef.genmInpTanKbn.Login)
                {
                    txtTanCd.Text = FK01.gstrInpMan;
                }
                else
                {
                    txtTanCd.Text = Strings.Trim(m_Sirsk.EIG_TNT_CD);
                }
                txtTanCd.Modified = false;

                // A negative result ends setup before the mode changes. Otherwise the record found
                // in FK02.gusrFK02_Tanto becomes m_Tanto and fills the name and division labels.
                if (FK02.FK02_Search_Tanto(txtTanCd.Text, false, FK02.FK02Siyokbn.SiyoAll, "", "") < 0)
                {
                    return;
                }
                m_Tanto = FK02.gusrFK02_Tanto;
                lblTanRm.Text = m_Tanto.TAN_RM.Trim();
                lblJigyouRm.Text = m_Tanto.JIGYOU_RM;

                txtTekiCd.Text = "";
                txtTekiCd.Modified = false;
                txtTekiNm1.Text = "";
                txtTekiNm2.Text = "";

                // MEMO is set to empty just before the test, so for a new voucher the "no memo"
                // branch is taken.
                m_Target.MEMO = "";
                if (m_Target.MEMO.Trim() == "")
                {
                    btnMemo.Text = "メモ 無";
                    btnMemo.BackColor = CtlDef.btnColorMemoOff;
                }
                else
                {
                    btnMemo.Text = "メモ 有";
                    btnMemo.BackColor = CtlDef.btnColorMemoOn;
                }
                // Line breaks become spaces so that a multi-line memo fits the one-line label.
                lblMemo.Text = m_Target.MEMO.Trim().Replace("\r", " ").Replace("\n", " ");

                txtSirDenNo.Text = "";
                txtSirDenNo.Modified = false;

                txtKanzei.Value = decimal.Zero;
                txtKanzei.Modified = false;
                txtKeihi.Value = decimal.Zero;
                txtKeihi.Modified = false;
                // The expense total is duty plus other expenses. Both were just set, so Value is
                // non-null, and here the sum is 0 + 0 = 0.
                m_nKeihiGokei = txtKanzei.Value.Value + txtKeihi.Value.Value;
                SetNumericLabelText(lblKeihiGokei, m_nKeihiGokei);

                txtZei.Value = decimal.Zero;
                txtZei.Modified = false;
                txtZei2.Value = decimal.Zero;
                txtZei2.Modified = false;
                txtZei3.Value = decimal.Zero;
                txtZei3.Modified = false;

                // Allocation amounts are fetched before the grid is emptied. A new voucher then
                // starts with zero detail rows and refreshed totals.
                GetMeisaiHaifuKin();
                spd1_Main.Rows.Count = 0;
                RefreshTotal();

                SubChangeMode(MyMode.Add_2);
            }
            catch (Exception ex)
            {
                StackFrame frame = new StackTrace().GetFrame(0);
                errMsg = ex.Message + "\r\n\r\n" + frame.GetMethod().ReflectedType.ToString() + "\r\n" + frame.GetMethod().Name;
            }
            finally
            {
                this.Enabled = true;
                try
                {
                    if (focusCtl != null && focusCtl.Enabled)
                    {
                        focusCtl.Focus();
                    }
                    else
                    {
                        // In stage 2 the fallback focus search runs in the header panel pnlHd
                        // instead of pnlKey.
                        Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
                    }
                    focusCtl = null;
                }
                catch (Exception)
                {
                }
                if (errMsg != "")
                {
                    MessageBox.Show(errMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>
        /// Loads the voucher in m_SirNew into the header and the rows of m_HaifusakiNew into the
        /// grid, then enters the given Edit_2 or Delete_2 mode.
        /// </summary>
        private void SubModeEdit_2(MyMode PI_Mode)
        {
            string errMsg = "";
            Control focusCtl = null;
            try
            {
                this.Enabled = false;
                HensuuClear_On_DataInput();
                m_SirOld.Initialize();
                m_HaifusakiOld.Initialize();

                // m_GamenKyoka.EditValue is turned off for delete mode, and for edit mode when
                // m_Kengen.Edit is false.
                if ((PI_Mode == MyMode.Edit_2 && !m_Kengen.Edit) || PI_Mode == MyMode.Delete_2)
                {
                    m_GamenKyoka.EditValue = false;
                }

                if (ErrCheck_Edit_1(ref focusCtl, ref errMsg, false) != 0)
                {
                    return;
                }

                SetHdDateDisplayFormat(m_Sirsk.SIME_TYPE);

                chkKeijoFl.Checked = m_SirNew.KEIJO_FL != 0;
                txtDenYmd.Text = m_SirNew.DEN_YMD;
                txtDenYmd.Modified = false;
                // The stored closing date goes through Com06_99toDD before it is shown.
                txtSimeYmd.Text = Com06.Com06_99toDD(m_SirNew.SIME_YMD);
                txtSimeYmd.Modified = false;

                // Staff fields are copied from the stored voucher rather than looked up, so the
                // labels show the values recorded on that voucher.
                m_Tanto.TAN_CD = m_SirNew.TAN_CD;
                m_Tanto.TAN_RM = m_SirNew.TAN_RM;
                m_Tanto.BUKA_CD = m_SirNew.BUKA_CD;
                m_Tanto.JIGYOU_CD = m_SirNew.JIGYOU_CD;
                m_Tanto.JIGYOU_RM = m_SirNew.JIGYOU_RM;

                txtTanCd.Text = m_Tanto.TAN_CD.Trim();
                txtTanCd.Modified = false;
                lblTanRm.Text = m_Tanto.TAN_RM.Trim();
                lblJigyouRm.Text = m_Tanto.JIGYOU_RM;

                // The summary code, names and memo are filled from the voucher only when their
                // feature flags are on; otherwise they are blanked.
                if (FK01.gkinoSIR_USE_TEKIYOU)
                {
                    txtTekiCd.Text = m_SirNew.TEKI_CD;
                    txtTekiCd.Modified = false;
                    txtTekiNm1.Text = m_SirNew.TEKI_NM1;
                    txtTekiNm2.Text = m_SirNew.TEKI_NM2;
                }
                else
                {
                    txtTekiCd.Text = "";
                    txtTekiCd.Modified = false;
                    txtTekiNm1.Text = "";
                    txtTekiNm2.Text = "";
                }

                SetRadGenkakeFl(m_Target.GENKAKE_FL);

                if (FK01.gkinoSIR_USE_MEMO)
                {
                    m_Target.MEMO = m_SirNew.MEMO;
                }
                else
                {
                    m_Target.MEMO = "";
                }
                if (m_Target.MEMO.Trim() == "")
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

                txtSirDenNo.Text = Conversions.ToString(m_SirNew.SIR_DEN_NO);
                txtSirDenNo.Modified = false;

                // Bd row 0 supplies the duty amount and row 1 the other-expense amount.
                txtKanzei.Value = m_SirNew.Bd[0].KIN;
                txtKanzei.Modified = false;
                txtKeihi.Value = m_SirNew.Bd[1].KIN;
                txtKeihi.Modified = false;
                m_nKeihiGokei = txtKanzei.Value.Value + txtKeihi.Value.Value;
                SetNumericLabelText(lblKeihiGokei, m_nKeihiGokei);

                // Rows after the two expense rows are tax rows, at most three; each one fills the
                // next tax box with IKKATUZEI and the next combo with its KAZEI_CD. Slots with no
                // row get 0 and code "Q2". For example, Count 4 fills the first two pairs from
                // rows 2 and 3 and leaves the third at 0 and "Q2". Any other count sets errMsg and
                // returns before the mode changes.
                switch (m_SirNew.Bd.Count)
                {
                    case 2:
                        txtZei.Value = decimal.Zero;
                        txtZei2.Value = decimal.Zero;
                        txtZei3.Value = decimal.Zero;
                        cboKazei.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
                        cboKazei2.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
                        cboKazei3.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
                        break;
                    case 3:
                        txtZei.Value = m_SirNew.Bd[2].IKKATUZEI;
                        txtZei2.Value = decimal.Zero;
                        txtZei3.Value = decimal.Zero;
                        cboKazei.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, m_SirNew.Bd[2].KAZEI_CD);
                        cboKazei2.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
                        cboKazei3.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
                        break;
                    case 4:
                        txtZei.Value = m_SirNew.Bd[2].IKKATUZEI;
                        txtZei2.Value = m_SirNew.Bd[3].IKKATUZEI;
                        txtZei3.Value = decimal.Zero;
                        cboKazei.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, m_SirNew.Bd[2].KAZEI_CD);
                        cboKazei2.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, m_SirNew.Bd[3].KAZEI_CD);
                        cboKazei3.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, "Q2");
                        break;
                    case 5:
                        txtZei.Value = m_SirNew.Bd[2].IKKATUZEI;
                        txtZei2.Value = m_SirNew.Bd[3].IKKATUZEI;
                        txtZei3.Value = m_SirNew.Bd[4].IKKATUZEI;
                        cboKazei.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, m_SirNew.Bd[2].KAZEI_CD);
                        cboKazei2.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, m_SirNew.Bd[3].KAZEI_CD);
                        cboKazei3.SelectedIndex = FK07.FK07_GetKazeiIdx(ref m_KazeiSir, m_SirNew.Bd[4].KAZEI_CD);
                        break;
                    default:
                        errMsg = "消費税の値に予期せぬエラーが発生しました。";
                        return;
                }
                // Modified flags are reset only after all tax values and classes are set, so the
                // loaded values count as unchanged.
                txtZei.Modified = false;
                txtZei2.Modified = false;
                txtZei3.Modified = false;
                cboKazei.Modified = false;
                cboKazei2.Modified = false;
                cboKazei3.Modified = false;

                GetMeisaiHaifuKin();
                // A nonzero result from filling the grid stops before totals and the mode switch;
                // the errMsg it set is shown in finally.
                if (SetSpdFromList(m_HaifusakiNew.Bd, ref errMsg) != 0)
                {
                    return;
                }
                RefreshTotal();

                SubChangeMode(PI_Mode);
            }
            catch (Exception ex)
            {
                StackFrame frame = new StackTrace().GetFrame(0);
                errMsg = ex.Message + "\r\n\r\n" + frame.GetMethod().ReflectedType.ToString() + "\r\n" + frame.GetMethod().Name;
            }
            finally
            {
                this.Enabled = true;
                try
                {
                    if (focusCtl != null && focusCtl.Enabled)
                    {
                        focusCtl.Focus();
                    }
                    else
                    {
                        Com09.SetFocusToNextControl(this, pnlHd, true, true, true);
                    }
                    focusCtl = null;
                }
                catch (Exception)
                {
                }
                if (errMsg != "")
                {
                    MessageBox.Show(errMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }
    }
}

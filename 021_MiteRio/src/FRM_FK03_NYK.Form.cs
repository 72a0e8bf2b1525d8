using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio
{
    /// <summary>
    /// 入金伝票検索: runs the search that MakeSqlRead builds from the conditions (the current receipt
    /// slips, and the deleted ones of the history tables when asked); SelectData hands the picked
    /// slips back to FK03Nyk.ShowSansyo through FK03Nyk.m_SansyoInfo. A user's close only hides the
    /// form, so its conditions and results stay for the next ShowSansyo.
    /// </summary>
    public partial class FRM_FK03_NYK
    {
        private const string C_GAMEN_NAME = "入金伝票検索";

        /// <summary>Grid columns, in the sheet's order; each shows the query column of its name.</summary>
        private enum colIdx
        {
            LOG_FL_Dsp,
            DEN_NO,
            DEN_YMD_Dsp,
            TOKSK_CD,
            TOKSK_NM1,
            DENPYO_KIN,
            TAN_RM,
            INPMAN_RM,
            CHG_YMD
        }

        private FK03Nyk.gtypFK03NykInitialCond m_InitialCond;
        private DataSet m_ds;
        private string m_sSql = "";
        private string m_sSearchYmd_1_Def = "";
        private int m_nGrpJoken2Height_Disp;
        private readonly int m_nGrpJoken2Height_Hide = 20;
        private bool m_IsDispJoken2;
        private bool m_IsFirstCall = true;
        private string m_sIniSectionNm = "";

        public FRM_FK03_NYK(FK03Nyk.gtypFK03NykInitialCond PI_InitialCond)
        {
            InitializeComponent();

            string sMyErrMsg = "";
            try
            {
                m_InitialCond = PI_InitialCond;
                MyInitialize(ref sMyErrMsg);
            }
            catch (Exception ex)
            {
                sMyErrMsg = ErrText(ex);
            }
            finally
            {
                if (sMyErrMsg != "")
                {
                    MessageBox.Show(sMyErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    DialogResult = DialogResult.Abort;
                }
            }
        }

        private static string ErrText(Exception ex)
        {
            var sf = new StackTrace().GetFrame(1);
            return ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
        }

        private int MyInitialize(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";

            spd1.SelectionBlockOptions = SelectionBlockOptions.Rows;
            SpdComm.SetFocusIndicator(spd1);
            SpdComm.ChangeInputmap(spd1);
            spd1_Main.OperationMode = m_InitialCond.CanMultiSelect ? OperationMode.MultiSelect : OperationMode.RowMode;
            spd1_Main.AutoGenerateColumns = false;
            spd1_Main.DataAutoCellTypes = false;
            spd1_Main.DataAutoSizeColumns = false;
            foreach (colIdx col in Enum.GetValues(typeof(colIdx)))
            {
                spd1_Main.Columns[(int)col].DataField = col.ToString();
            }
            spd1_Main.RowCount = 0;

            Form frm = this;
            var shortcut = GcShortcut1;
            CtlDef.SetShortcuts(ref frm, ref shortcut, new[] { txtInpmanCd.Name }, true);

            if (FK04.FK04_SetCombo_Jigyou(true, ref PO_ErrMsg, cboJigyou) < 0)
            {
                return -255;
            }
            // 入金区分: the slip types of the receipts (kind 6), after a blank entry for "all".
            List<FK07.gtypDenkuLst> lstDenku = null;
            Ctl_GcColorCombo noCombo = null;
            if (FK07.FK07_SetDenkuLst("6", ref lstDenku, ref noCombo, ref PO_ErrMsg, 1, "", false) < 0)
            {
                return -255;
            }
            cboDenku.Items.Clear();
            cboDenku.AddList("", "");
            foreach (var denku in lstDenku)
            {
                cboDenku.AddList(denku.DENKU_RM, denku.DENKU_CD);
            }
            // 口座: the accounts of the company, after a blank entry for "all".
            var dsKoza = new DataSet();
            if (FK01.gcnnMain.ExecuteAdapter("SELECT KOZA_CD, KOZA_NM FROM M24_KOZA WHERE KAISYA_CD = @KAISYA_CD ORDER BY KOZA_CD", ref dsKoza, "",
                    new System.Data.SqlClient.SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) < 0)
            {
                PO_ErrMsg = "口座の読込みに失敗しました\r\n" + FK01.gcnnMain.ErrMsg;
                return -255;
            }
            cboKoza.Items.Clear();
            cboKoza.AddList("", "");
            foreach (DataRow row in dsKoza.Tables[0].Rows)
            {
                cboKoza.AddList(Convert.ToString(row["KOZA_NM"]).Trim(), Convert.ToString(row["KOZA_CD"]).Trim());
            }

            // 伝票日付(自)の初期値は前月の1日
            DateTime svr = Convert.ToDateTime(FK01.gcnnMain.GetSvrTime(false));
            m_sSearchYmd_1_Def = new DateTime(svr.Year, svr.Month, 1).AddMonths(-1).ToString("yyyyMMdd");

            m_nGrpJoken2Height_Disp = pnlJoken2.Controls.Cast<Control>().Sum(c => c.Height) + 24;
            InitJoken();

            // The deleted slips are offered only when the caller asks for the log data.
            bool bLog = m_InitialCond.Default_LogData != FK03Nyk.genmFK03NykInitialCond_LogData.OutOfUse;
            lblLogData_Title.Visible = bLog;
            pnlLogData.Visible = bLog;
            pnlLogData.Enabled = bLog;
            spd1_Main.Columns[(int)colIdx.LOG_FL_Dsp].Visible = bLog;

            btnAll.Visible = m_InitialCond.CanMultiSelect;
            btnNone.Visible = m_InitialCond.CanMultiSelect;
            btnSelect.Enabled = false;
            lblSrsrchTop.Text = "";
            return 0;
        }

        #region FormEvents
        private void FRM_FK03_NYK_Load(object sender, EventArgs e)
        {
            string sValue = "";
            if (m_IsFirstCall)
            {
                // Each calling screen keeps its own placement and column widths.
                m_sIniSectionNm = Name + " <= " + Owner.Name;
                RestoreColWidth();
                DispJoken2(m_IsDispJoken2);

                int n;
                if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "WindowState", ref sValue) == 0 && int.TryParse(sValue, out n))
                {
                    if (n == (int)FormWindowState.Maximized)
                    {
                        WindowState = FormWindowState.Maximized;
                    }
                    else if (n == (int)FormWindowState.Minimized)
                    {
                        Com09.Com09_LocateForm(this, Com09.Com09_PosH.Right, Com09.Com09_PosV.Top);
                    }
                    else
                    {
                        if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenLeft", ref sValue) == 0 && int.TryParse(sValue, out n)) Left = n;
                        if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenTop", ref sValue) == 0 && int.TryParse(sValue, out n)) Top = n;
                        if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenWidth", ref sValue) == 0 && int.TryParse(sValue, out n)) Width = n;
                        if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenHeight", ref sValue) == 0 && int.TryParse(sValue, out n)) Height = n;
                    }
                }
                else
                {
                    Com09.Com09_LocateForm(this, Com09.Com09_PosH.Right, Com09.Com09_PosV.Top);
                }

                if (FK01.gunyDENPYO_KENSAKU_INIT_ON == FKDef.genmKyokaKbn.Ari) SearchData(false);
            }
            else if (m_sSql != "" && m_ds != null)
            {
                // Shown again: the last search is read anew.
                SearchData(true);
            }
            else if (FK01.gunyDENPYO_KENSAKU_INIT_ON == FKDef.genmKyokaKbn.Ari)
            {
                SearchData(false);
            }
            m_IsFirstCall = false;
        }

        private void FRM_FK03_NYK_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.F1:
                    if (btnSearch.Enabled)
                    {
                        e.Handled = true;
                        btnSearch.Focus();
                        SearchData(false);
                    }
                    break;
                case Keys.F8:
                    if (btnSyousai.Enabled)
                    {
                        e.Handled = true;
                        btnSyousai.Focus();
                        DispJoken2(!m_IsDispJoken2);
                    }
                    break;
                case Keys.F5:
                    if (btnSelect.Enabled)
                    {
                        e.Handled = true;
                        btnSelect.Focus();
                        SelectData();
                    }
                    break;
                case Keys.Escape:
                    if (btnCancel.Enabled)
                    {
                        e.Handled = true;
                        Close();
                    }
                    break;
                case Keys.A:
                    if (e.Alt && btnAll.Visible)
                    {
                        e.Handled = true;
                        SelectRowsAllOrNone(true);
                    }
                    break;
                case Keys.C:
                    if (e.Alt && btnNone.Visible)
                    {
                        e.Handled = true;
                        SelectRowsAllOrNone(false);
                    }
                    break;
            }
        }

        private void FRM_FK03_NYK_FormClosing(object sender, FormClosingEventArgs e)
        {
            switch (e.CloseReason)
            {
                case CloseReason.WindowsShutDown:
                case CloseReason.MdiFormClosing:
                case CloseReason.TaskManagerClosing:
                case CloseReason.FormOwnerClosing:
                    break;
                default:
                    if (FK03Nyk.m_SansyoInfo.LetFormClose) break;
                    // A user's close only hides the form, which stays for the next ShowSansyo. Shown
                    // modally, the close itself does that and enables the calling screen again.
                    if (!Modal)
                    {
                        e.Cancel = true;
                        Hide();
                    }
                    break;
            }
        }

        private void FRM_FK03_NYK_Disposed(object sender, EventArgs e)
        {
            try
            {
                if (m_ds != null)
                {
                    m_ds.Dispose();
                    m_ds = null;
                }
                if (m_sIniSectionNm != "")
                {
                    SaveColWidth();
                    Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "WindowState", ((int)WindowState).ToString());
                    Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenLeft", Left.ToString());
                    Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenTop", Top.ToString());
                    Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenWidth", Width.ToString());
                    Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenHeight", Height.ToString());
                }
            }
            catch (Exception)
            {
            }
        }
        #endregion

        #region Events
        private void btnSearch_Click(object sender, EventArgs e) { SearchData(false); }
        private void btnSyousai_Click(object sender, EventArgs e) { DispJoken2(!m_IsDispJoken2); }
        private void btnJokenInit_Click(object sender, EventArgs e) { InitJoken(); }
        private void btnAll_Click(object sender, EventArgs e) { SelectRowsAllOrNone(true); }
        private void btnNone_Click(object sender, EventArgs e) { SelectRowsAllOrNone(false); }
        private void btnSelect_Click(object sender, EventArgs e) { SelectData(); }
        private void btnCancel_Click(object sender, EventArgs e) { Close(); }

        private void txtInpmanCd_KeyDown(object sender, KeyEventArgs e)
        {
            if (CtlDef.GetCustomControlIsDroppedDown(sender)) return;
            // Enter on the last condition goes to the search button.
            if (e.KeyCode == Keys.Enter)
            {
                e.Handled = true;
                if (e.Shift)
                    SelectNextControl((Control)sender, false, true, true, true);
                else
                    btnSearch.Focus();
            }
        }

        private void cboUnEditableFirstBlank_KeyDown(object sender, KeyEventArgs e)
        {
            if (CtlDef.GetCustomControlIsDroppedDown(sender)) return;
            var cbo = (Ctl_GcColorCombo)sender;
            if ((e.KeyCode == Keys.Back || e.KeyCode == Keys.Delete) && cbo.SelectedIndex != 0)
            {
                e.Handled = true;
                cbo.SelectedIndex = 0;
            }
        }

        private void spd1_CellDoubleClick(object sender, CellClickEventArgs e)
        {
            if (btnSelect.Enabled) SelectData();
        }

        private void spd1_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter && btnSelect.Enabled)
            {
                e.Handled = true;
                SelectData();
            }
        }
        #endregion

        #region 条件
        private void InitJoken()
        {
            txtDenYmd_Fr.Text = m_sSearchYmd_1_Def;
            foreach (var d in new Ctl_GcColorDate[] { txtDenYmd_To, txtLastChgYmd_Fr, txtTegYmd })
            {
                d.Text = "";
            }
            foreach (var t in new Ctl_GcColorText[] { txtDenNo_Fr, txtDenNo_To, txtTekiNm_Like, txtBikou_Like, txtTegNo })
            {
                t.Text = "";
            }
            foreach (var cd in new Ctl_GcCdBox[] { txtTokskCd, txtBukaCd, txtTanCd, txtInpmanCd })
            {
                cd.Text = "";
                cd.CdCheck();
            }
            cboDenku.SelectedIndex = 0;
            cboKoza.SelectedIndex = 0;
            if (m_InitialCond.Default_LogData == FK03Nyk.genmFK03NykInitialCond_LogData.Include)
                radLogData_Include.Checked = true;
            else
                radLogData_Declude.Checked = true;
            if (FK01.gunyKNSK_INIT_JIGYOU == FKDef.genmKnskInitJigyou.LoginJigyou)
            {
                object cbo = cboJigyou;
                FK04.FK04_GetComboSelectIndex(ref cbo, FK01.gstrInpJigyou, true, 0, 0);
            }
            else
            {
                cboJigyou.SelectedIndex = 0;
            }
            radCheckMk_Any.Checked = true;
            radSortField_ChgYmd.Checked = true;
            radSortOrder_Desc.Checked = true;
        }

        private void DispJoken2(bool PI_IsDisp)
        {
            pnlJoken2.Enabled = PI_IsDisp;
            pnlJoken2.Visible = PI_IsDisp;
            grpJoken2.Height = PI_IsDisp ? m_nGrpJoken2Height_Disp : m_nGrpJoken2Height_Hide;
            btnSyousai.Text = PI_IsDisp ? "－(F8)" : "＋(F8)";
            m_IsDispJoken2 = PI_IsDisp;
        }

        private int ErrCheck_Joken(ref Control PO_FocusCtl, ref string PO_ErrMsg)
        {
            PO_FocusCtl = null;
            PO_ErrMsg = "";
            foreach (Control c in new Control[] { txtTokskCd, txtBukaCd, txtTanCd, txtInpmanCd, txtTekiNm_Like, txtBikou_Like, txtTegNo })
            {
                c.Text = c.Text.Trim();
            }
            if (txtDenYmd_Fr.Text != "" && txtDenYmd_To.Text != "" && string.CompareOrdinal(txtDenYmd_Fr.Text, txtDenYmd_To.Text) > 0)
            {
                PO_ErrMsg = "伝票日付の範囲指定が不正です。";
                PO_FocusCtl = txtDenYmd_To;
                return -255;
            }
            if (txtDenNo_Fr.Text != "" && txtDenNo_To.Text != "" && int.Parse(txtDenNo_Fr.Text) > int.Parse(txtDenNo_To.Text))
            {
                PO_ErrMsg = "伝票Noの範囲指定が不正です。";
                PO_FocusCtl = txtDenNo_To;
                return -255;
            }
            return 0;
        }
        #endregion

        #region 検索と選択
        private void SearchData(bool PI_RefreshOnly)
        {
            string sErrMsg = "";
            Control FocusedCtl = null;
            bool bSuccess = false;
            try
            {
                Cursor = Cursors.WaitCursor;
                spd1_Main.DataSource = null;
                spd1_Main.RowCount = 0;

                // A refresh reads the last search again, whatever the screen shows now.
                if (!PI_RefreshOnly || m_sSql == "")
                {
                    if (ErrCheck_Joken(ref FocusedCtl, ref sErrMsg) != 0) return;
                    if (MakeSqlRead(ref m_sSql, ref sErrMsg) != 0) return;
                }

                lblSrsrchTop.Text = FK01.gunyDEN_SEARCH_TOP == 0 ? "" : "上位" + FK01.gunyDEN_SEARCH_TOP.ToString("#,##0") + "件まで表示";

                var ds = new DataSet();
                if (FK01.gcnnMain.ExecuteAdapter(m_sSql, ref ds, "") < 0)
                {
                    sErrMsg = "入金データ、入金履歴データの読み込みに失敗しました。\r\n" + FK01.gcnnMain.ErrMsg;
                    return;
                }
                if (m_ds != null) m_ds.Dispose();
                m_ds = ds;
                spd1_Main.DataSource = m_ds;

                if (spd1_Main.RowCount > 0)
                {
                    if (m_InitialCond.CanMultiSelect)
                        SelectRowsAllOrNone(true);
                    else
                        spd1_Main.SetActiveCell(0, 0);
                }
                btnSelect.Enabled = spd1_Main.RowCount > 0;
                bSuccess = true;
            }
            catch (Exception ex)
            {
                sErrMsg = ErrText(ex);
            }
            finally
            {
                Cursor = Cursors.Default;
                if (!bSuccess)
                {
                    spd1_Main.RowCount = 0;
                    m_ds = null;
                    m_sSql = "";
                    btnSelect.Enabled = false;
                }
                if (sErrMsg != "")
                {
                    MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                try
                {
                    if (FocusedCtl != null)
                    {
                        if (pnlJoken2.Contains(FocusedCtl) && !m_IsDispJoken2) DispJoken2(true);
                        FocusedCtl.Focus();
                    }
                    else if (spd1_Main.RowCount > 0)
                    {
                        spd1.Focus();
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        private void SelectRowsAllOrNone(bool PI_Select)
        {
            spd1_Main.Models.Selection.ClearSelection();
            if (PI_Select && spd1_Main.RowCount > 0)
            {
                spd1_Main.Models.Selection.AddSelection(0, 0, spd1_Main.RowCount, spd1_Main.ColumnCount);
            }
        }

        #endregion

        #region 列幅
        private void RestoreColWidth()
        {
            string sValue = "";
            int n;
            foreach (colIdx col in Enum.GetValues(typeof(colIdx)))
            {
                if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "ColWidth_" + col, ref sValue) == 0 && int.TryParse(sValue, out n) && n >= 5)
                {
                    spd1_Main.Columns[(int)col].Width = n;
                }
            }
        }

        private void SaveColWidth()
        {
            foreach (colIdx col in Enum.GetValues(typeof(colIdx)))
            {
                Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "ColWidth_" + col, ((int)spd1_Main.Columns[(int)col].Width).ToString());
            }
        }
        #endregion
    }
}

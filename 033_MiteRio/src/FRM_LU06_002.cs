#pragma warning disable 1591

using System;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 受注明細表(LU06)：条件指定(FRM_LU06_002.vb)
    /// </summary>

    public partial class FRM_LU06_002
    {
        /// <summary>
        /// 一覧を作り、m_Joken の条件とプリンタ（前回選んだもの）を表示する。失敗したときは DialogResult が Abort。
        /// </summary>
        public FRM_LU06_002()
        {
            InitializeComponent();

            string strErrMsg = "";
            try
            {
                Form frm = this;
                CtlDef.SetShortcuts(ref frm, ref GcShortcut1, null, true);
                txtJurFr.SetInputFields(9, FK01.gKetaJUR_SYOSU_DISP);
                txtJurTo.SetInputFields(9, FK01.gKetaJUR_SYOSU_DISP);
                txtSurFr.SetInputFields(9, FK01.gKetaSUR_SYOSU_DISP);
                txtSurTo.SetInputFields(9, FK01.gKetaSUR_SYOSU_DISP);
                txtTankaFr.SetInputFields(9, FK01.gKetaTANKA_SYOSU_DISP);
                txtTankaTo.SetInputFields(9, FK01.gKetaTANKA_SYOSU_DISP);
                txtKinFr.SetInputFields(12, 0);
                txtKinTo.SetInputFields(12, 0);

                MDL_LU06_001.SetSortCombo(cboKey1, cboKey2, cboKey3);
                if (FK04.FK04_SetCombo_Jigyou(true, ref strErrMsg, cboJigyou, cboTokJigyou) < 0)
                {
                    return;
                }
                // 伝区は受注の伝区
                System.Collections.Generic.List<FK07.gtypDenkuLst> lstDenku = null;
                Ctl_GcColorCombo noCombo = null;
                if (FK07.FK07_SetDenkuLst("4", ref lstDenku, ref noCombo, ref strErrMsg, 1, "", false) < 0)
                {
                    return;
                }
                cboDenkuRm.AddList("", "");
                foreach (FK07.gtypDenkuLst d in lstDenku)
                {
                    cboDenkuRm.AddList(d.DENKU_RM, d.DENKU_CD);
                }
                if (SetCombo(cboHinSyuRm, "SELECT HIN_SYU_CD AS CD, HIN_SYU_RM AS NM FROM M62_HIN_SYU WHERE KAISYA_CD = @KAISYA_CD ORDER BY HIN_SYU_CD", ref strErrMsg) < 0
                    || SetCombo(cboKazeiRm, "SELECT KAZEI AS CD, KAZEI_RM AS NM FROM M01_KAZEI_HD WHERE ZEIBUN = 1 ORDER BY KAZEI", ref strErrMsg) < 0)
                {
                    return;
                }
                InitPrinter();

                if (GetSyosaiJoken(ref strErrMsg) < 0)
                {
                    return;
                }
                ActiveControl = cboKey1;
            }
            catch (Exception ex)
            {
                var loc = new System.Diagnostics.StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + loc.GetMethod().ReflectedType.ToString() + "\r\n" + loc.GetMethod().Name;
            }
            finally
            {
                if (strErrMsg != "")
                {
                    global::System.Windows.Forms.MessageBox.Show(strErrMsg, "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);
                    DialogResult = DialogResult.Abort;
                }
            }
        }

        /// <summary>先頭が空（条件なし）のコンボに、SQL の結果（CD, NM）を入れる。0、または -255（PO_ErrMsg）。</summary>
        private static int SetCombo(Ctl_GcColorCombo PO_Combo, string PI_Sql, ref string PO_ErrMsg)
        {
            System.Data.DataSet ds = new System.Data.DataSet();
            if (FK01.gcnnMain.ExecuteAdapter(PI_Sql, ref ds, "", new System.Data.SqlClient.SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) < 0)
            {
                PO_ErrMsg = "マスタの読み込みに失敗しました。\r\n" + FK01.gcnnMain.ErrMsg;
                return -255;
            }
            PO_Combo.Items.Clear();
            PO_Combo.AddList("", "");
            foreach (System.Data.DataRow row in ds.Tables[0].Rows)
            {
                PO_Combo.AddList(Convert.ToString(row["NM"]).Trim(), Convert.ToString(row["CD"]).Trim());
            }
            return 0;
        }

        /// <summary>プリンタの一覧を作り、前回選んだもの（ini）、なければ既定のプリンタを選ぶ</summary>
        private void InitPrinter()
        {
            string strIni = "";
            string strPrinter = "";
            if (Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Name.Replace("002", "001"), "ZenkaiPrinterName", ref strIni) == 0 && strIni != "")
            {
                strPrinter = strIni.Trim();
            }
            string strDefault = "";
            bool blnFound = false;
            string strWan = Com02.Com02_CheckWanPrinter(strPrinter, ref strDefault, ref blnFound);
            foreach (string p in FK04.FK04_GetPrinter(ref strDefault))
            {
                cboPrinter.AddList(p, p);
            }
            object cbo = cboPrinter;
            FK04.FK04_GetComboSelectIndex(ref cbo, strWan != "" ? strWan : strDefault, true, 0, 1);
        }

        private void FRM_LU06_002_KeyDown(object sender, KeyEventArgs e)
        {
            if (CtlDef.GetCustomControlIsDroppedDown(ActiveControl) || !Enabled)
            {
                return;
            }
            if (e.KeyCode == Keys.Escape)
            {
                e.Handled = true;
                btnCancel_Click(null, null);
            }
            else if (e.KeyCode == Keys.F5)
            {
                e.Handled = true;
                btnOk_Click(null, null);
            }
        }

        /// <summary>条件を調べ、m_Joken に書き、プリンタを ini に残して閉じる</summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            string strErrMsg = "";
            try
            {
                if (ErrCheck(ref strErrMsg) < 0 || SetJoken(ref strErrMsg) < 0)
                {
                    return;
                }
                Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Name.Replace("002", "001"), "ZenkaiPrinterName", cboPrinter.SelectedItem.Text);
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                var loc = new System.Diagnostics.StackTrace().GetFrame(0);
                strErrMsg = ex.Message + "\r\n\r\n" + loc.GetMethod().ReflectedType.ToString() + "\r\n" + loc.GetMethod().Name;
            }
            finally
            {
                if (strErrMsg != "")
                {
                    global::System.Windows.Forms.MessageBox.Show(strErrMsg, "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>m_Joken も ini も変えずに閉じる</summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private static string ComboTag(Ctl_GcColorCombo PI_Combo)
        {
            return PI_Combo.SelectedIndex < 0 ? "" : Convert.ToString(PI_Combo.SelectedItem.Tag);
        }

        /// <summary>
        /// 画面の条件を m_Joken に書く（GetSyosaiJoken の逆。集計・形式・出力項目は画面で変えないのでそのまま）。
        /// 0、または -255（PO_ErrMsg）。
        /// </summary>
        private int SetJoken(ref string PO_ErrMsg)
        {
            try
            {
                MDL_LU06_001.Joken JO = MDL_LU06_Main.m_Joken;

                JO.Key = new string[] { "", ComboTag(cboKey1), ComboTag(cboKey2), ComboTag(cboKey3) };
                JO.GokeiOn = new bool[] { chkSouGokeiOn.Checked, chkGokeiOn1.Checked, chkGokeiOn2.Checked, chkGokeiOn3.Checked };
                JO.MeisaiMemo = chkMeisaiMemoOn.Checked;
                JO.ZeiKomi = chkZeiKomi.Checked;
                JO.NouhinState = radNouhinZan.Checked ? MDL_LU06_001.enmJokenNouhin.Zan
                    : radNouhinSumi.Checked ? MDL_LU06_001.enmJokenNouhin.Sumi : MDL_LU06_001.enmJokenNouhin.All;

                JO.JyuNoFr = txtJyuNoFr.Text.Trim();
                JO.JyuNoTo = txtJyuNoTo.Text.Trim();
                JO.JigyouCd = ComboTag(cboJigyou);
                JO.BukaCd = txtBukaCd.Text.Trim();
                JO.TanCd = txtTanCd.Text.Trim();
                JO.TokskCd = txtTokskCd.Text.Trim();
                JO.NounyuCd = txtNounyuCd.Text.Trim();
                JO.Gotantou_Like = txtGotantou.Text;
                JO.TokskTno_Like = txtTokskTno.Text;
                JO.TikuCd = txtTikuCd.Text.Trim();
                JO.Kenmei_Like = txtKenmei.Text;
                JO.Tekiyou_Like = txtTekiyou.Text;
                JO.Memo_Like = txtMemo.Text;
                JO.Torihiki = radTorihikiKake.Checked ? MDL_LU06_001.enmJokenTorihiki.Kake
                    : radTorihikiCash.Checked ? MDL_LU06_001.enmJokenTorihiki.Cash
                    : radTorihikiMae.Checked ? MDL_LU06_001.enmJokenTorihiki.Mae : MDL_LU06_001.enmJokenTorihiki.All;
                JO.InpmanCd = txtInpman.Text.Trim();
                JO.ChgYmdFr = txtChgYmdFr.Text.Trim();
                JO.ChgYmdTo = txtChgYmdTo.Text.Trim();

                JO.DenkuCd = ComboTag(cboDenkuRm);
                JO.SoukoCd = txtSoukoCd.Text.Trim();
                JO.HinCdFr = txtHinCdFr.Text.Trim();
                JO.HinCdTo = txtHinCdTo.Text.Trim();
                JO.Hinmei_Like = txtHinmei.Text;
                JO.HinNm2_Like = txtKikaku.Text.Trim();
                JO.IriSurFr = txtIriSurFr.Text;
                JO.IriSurTo = txtIriSurTo.Text;
                JO.CaseSurFr = txtCaseSurFr.Text;
                JO.CaseSurTo = txtCaseSurTo.Text;
                JO.HinSyuCd = ComboTag(cboHinSyuRm);
                JO.KazeiCd = ComboTag(cboKazeiRm);
                JO.JurFr = txtJurFr.Text;
                JO.JurTo = txtJurTo.Text;
                JO.SurFr = txtSurFr.Text;
                JO.SurTo = txtSurTo.Text;
                JO.TankaFr = txtTankaFr.Text;
                JO.TankaTo = txtTankaTo.Text;
                JO.KinFr = txtKinFr.Text;
                JO.KinTo = txtKinTo.Text;
                JO.LotNoFr = txtLotNoFr.Text.Trim();
                JO.LotNoTo = txtLotNoTo.Text.Trim();
                JO.LotRenbanFr = txtLotRenbanFr.Text.Trim();
                JO.LotRenbanTo = txtLotRenbanTo.Text.Trim();
                JO.SellByYmdFr = txtSellbyYmdFr.Text.Trim();
                JO.SellByYmdTo = txtSellByYmdTo.Text.Trim();
                JO.SirskCd = txtSirskCd.Text.Trim();
                JO.Bikou_Like = txtBikou.Text;
                JO.Mark = radMarkAri.Checked ? "1" : radMarkNasi.Checked ? "0" : "";

                JO.TokskKbn1 = txtTokskKbn1.Text.Trim();
                JO.TokskKbn2 = txtTokskKbn2.Text.Trim();
                JO.TokskKbn3 = txtTokskKbn3.Text.Trim();
                JO.TokskKbn4 = txtTokskKbn4.Text.Trim();
                JO.TokskKbn5 = txtTokskKbn5.Text.Trim();
                JO.TokskBnrCd1 = txtTokBnrCd1.Text.Trim();
                JO.TokskBnrCd2 = txtTokBnrCd2.Text.Trim();
                JO.TokskBnrCd3 = txtTokBnrCd3.Text.Trim();
                JO.TokskBnrCd4 = txtTokBnrCd4.Text.Trim();
                JO.TokskBnrCd5 = txtTokBnrCd5.Text.Trim();
                JO.TokskSime = txtTokSime.Text.Trim();
                JO.TokJigyouCd = ComboTag(cboTokJigyou);
                JO.TokBukaCd = txtTokBukaCd.Text.Trim();
                JO.TokTanCd = txtTokTanCd.Text.Trim();
                JO.LotFl_Normal = chkLotFl_Normal.Checked;
                JO.LotFl_Lot = chkLotFl_Lot.Checked;
                JO.HinKbn1 = txtHinKbn1.Text.Trim();
                JO.HinKbn2 = txtHinKbn2.Text.Trim();
                JO.HinKbn3 = txtHinKbn3.Text.Trim();
                JO.HinKbn4 = txtHinKbn4.Text.Trim();
                JO.HinKbn5 = txtHinKbn5.Text.Trim();
                JO.HinBnrCd1 = txtHinBnrCd1.Text.Trim();
                JO.HinBnrCd2 = txtHinBnrCd2.Text.Trim();
                JO.HinBnrCd3 = txtHinBnrCd3.Text.Trim();
                JO.HinBnrCd4 = txtHinBnrCd4.Text.Trim();
                JO.HinBnrCd5 = txtHinBnrCd5.Text.Trim();
                JO.HinBnrCd6 = txtHinBnrCd6.Text.Trim();

                JO.KaiPage = chkKaiPage.Checked;
                JO.DesignSheetNm = txtDesignSheetNm.Text.Trim();

                MDL_LU06_Main.m_Joken = JO;
                return 0;
            }
            catch (Exception ex)
            {
                var loc = new System.Diagnostics.StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + loc.GetMethod().ReflectedType.ToString() + "\r\n" + loc.GetMethod().Name;
                return -255;
            }
        }
    }
}

#pragma warning restore 1591

#pragma warning disable 1591

using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MiteRio
{

    /// <summary>
    /// 受注明細表(LU06)：条件指定(FRM_LU06_002.vb)
    /// </summary>

    public partial class FRM_LU06_002 : global::System.Windows.Forms.Form
    {
        #region"プロパティ"
        /// <summary>
        /// 指定条件を条件画面に表示
        /// </summary>
        private int GetSyosaiJoken(ref string PO_ErrMsg)
        {

            int functionReturnValue = -255;
            int I = 0;
            int J = 0;
            var JO = MDL_LU06_Main.m_Joken;
            FarPoint.Win.Spread.SheetView SelSheet;
            object SelCombo;

            try
            {

                //---------------
                // 並び替え
                //---------------

                SelCombo = cboKey1;
                FK04.FK04_GetComboSelectIndex(ref SelCombo, JO.Key[1]);
                SelCombo = cboKey2;
                FK04.FK04_GetComboSelectIndex(ref SelCombo, JO.Key[2]);
                SelCombo = cboKey3;
                FK04.FK04_GetComboSelectIndex(ref SelCombo, JO.Key[3]);

                chkGokeiOn1.Checked = JO.GokeiOn[1];
                chkGokeiOn2.Checked = JO.GokeiOn[2];
                chkGokeiOn3.Checked = JO.GokeiOn[3];

                if (JO.SyukeiGokei)
                {
                    lblSyukeiType.Text = "合計表";
                }
                else
                {
                    lblSyukeiType.Text = "明細表";
                };

                if (JO.LineCount == 1)
                {
                    lblLineCount.Text = "１行形式";
                }
                else
                {
                    lblLineCount.Text = "２行形式";
                };

                chkMeisaiMemoOn.Checked = JO.MeisaiMemo;
                chkZeiKomi.Checked = JO.ZeiKomi;
                chkSouGokeiOn.Checked = JO.GokeiOn[0];

                switch (JO.NouhinState)
                {
                    case MDL_LU06_001.enmJokenNouhin.Zan:
                        {
                            radNouhinZan.Checked = true;
                            break;
                        }

                    case MDL_LU06_001.enmJokenNouhin.Sumi:
                        {
                            radNouhinSumi.Checked = true;
                            break;
                        }

                    case MDL_LU06_001.enmJokenNouhin.All:
                        {
                            radNouhinAll.Checked = true;
                            break;
                        }
                }

                //---------------
                // 出力項目
                //---------------

                spdOutputItem.ActiveSheetIndex = JO.LineCount - 1;
                SelSheet = spdOutputItem.ActiveSheet;

                SelSheet.Columns.Clear();
                if (JO.Hyoji_1.Count > 0)
                {
                    SelSheet.Columns.Add(0, JO.Hyoji_1.Count);
                }

                for (I = 0; I <= JO.Hyoji_1.Count - 1; I++)
                {
                    SelSheet.Cells[0, I].Tag = JO.Hyoji_1[I].ID;
                    SelSheet.Cells[0, I].Text = JO.Hyoji_1[I].JpnNm;

                    if (JO.LineCount == 2)
                    {
                        SelSheet.Cells[1, I].Tag = JO.Hyoji_2[I].ID;
                        SelSheet.Cells[1, I].Text = JO.Hyoji_2[I].JpnNm;
                    }
                }


                for (J = 0; J <= SelSheet.ColumnCount - 1; J++)
                {
                    SelSheet.Columns[J].Width = SelSheet.Columns[J].GetPreferredWidth();
                }

                //---------------
                // 抽出条件
                //---------------

                txtJyuNoFr.Text = JO.JyuNoFr;
                txtJyuNoTo.Text = JO.JyuNoTo;

                SelCombo = cboJigyou;
                FK04.FK04_GetComboSelectIndex(ref SelCombo, JO.JigyouCd);
                txtBukaCd.Text = JO.BukaCd;
                txtBukaCd.CdCheck();
                txtTanCd.Text = JO.TanCd;
                txtTanCd.CdCheck();
                txtTokskCd.Text = JO.TokskCd;
                txtTokskCd.CdCheck();
                txtNounyuCd.Text = JO.NounyuCd;
                txtNounyuCd.CdCheck();
                txtGotantou.Text = JO.Gotantou_Like;
                txtTokskTno.Text = JO.TokskTno_Like;
                txtTikuCd.Text = JO.TikuCd;
                txtTikuCd.CdCheck();
                txtKenmei.Text = JO.Kenmei_Like;
                txtTekiyou.Text = JO.Tekiyou_Like;
                txtMemo.Text = JO.Memo_Like;

                switch (JO.Torihiki)
                {
                    case MDL_LU06_001.enmJokenTorihiki.Kake:
                        {
                            radTorihikiKake.Checked = true;
                            break;
                        }

                    case MDL_LU06_001.enmJokenTorihiki.Cash:
                        {
                            radTorihikiCash.Checked = true;
                            break;
                        }

                    case MDL_LU06_001.enmJokenTorihiki.Mae:
                        {
                            radTorihikiMae.Checked = true;
                            break;
                        }

                    default:
                        {
                            radTorihikiAll.Checked = true;
                            break;
                        }
                }

                txtInpman.Text = JO.InpmanCd;
                txtInpman.CdCheck();
                txtChgYmdFr.Text = JO.ChgYmdFr;
                txtChgYmdTo.Text = JO.ChgYmdTo;

                SelCombo = cboDenkuRm;
                FK04.FK04_GetComboSelectIndex(ref SelCombo, JO.DenkuCd);
                txtSoukoCd.Text = JO.SoukoCd;
                txtSoukoCd.CdCheck();
                txtHinCdFr.Text = JO.HinCdFr;
                txtHinCdFr.CdCheck();
                txtHinCdTo.Text = JO.HinCdTo;
                txtHinCdTo.CdCheck();
                txtHinmei.Text = JO.Hinmei_Like;
                txtKikaku.Text = JO.HinNm2_Like;

                if (Strings.Trim(JO.IriSurFr) == "")
                {
                    txtIriSurFr.Text = "";
                }
                else
                {
                    txtIriSurFr.Value = Conversions.ToDecimal(JO.IriSurFr);
                };

                if (Strings.Trim(JO.IriSurTo) == "")
                {
                    txtIriSurTo.Text = "";
                }
                else
                {
                    txtIriSurTo.Value = Conversions.ToDecimal(JO.IriSurTo);
                };

                if (Strings.Trim(JO.CaseSurFr) == "")
                {
                    txtCaseSurFr.Text = "";
                }
                else
                {
                    txtCaseSurFr.Value = Conversions.ToDecimal(JO.CaseSurFr);
                };

                if (Strings.Trim(JO.CaseSurTo) == "")
                {
                    txtCaseSurTo.Text = "";
                }
                else
                {
                    txtCaseSurTo.Value = Conversions.ToDecimal(JO.CaseSurTo);
                };

                SelCombo = cboHinSyuRm;
                FK04.FK04_GetComboSelectIndex(ref SelCombo, JO.HinSyuCd, true, -1);
                SelCombo = cboKazeiRm;
                FK04.FK04_GetComboSelectIndex(ref SelCombo, JO.KazeiCd, true, -1);

                if (Strings.Trim(JO.JurFr) == "")
                {
                    txtJurFr.Text = "";
                }
                else
                {
                    txtJurFr.Text = JO.JurFr;
                };

                if (Strings.Trim(JO.JurTo) == "")
                {
                    txtJurTo.Text = "";
                }
                else
                {
                    txtJurTo.Text = JO.JurTo;
                };

                if (Strings.Trim(JO.SurFr) == "")
                {
                    txtSurFr.Text = "";
                }
                else
                {
                    txtSurFr.Text = JO.SurFr;
                };

                if (Strings.Trim(JO.SurTo) == "")
                {
                    txtSurTo.Text = "";
                }
                else
                {
                    txtSurTo.Text = JO.SurTo;
                };

                if (Strings.Trim(JO.TankaFr) == "")
                {
                    txtTankaFr.Text = "";
                }
                else
                {
                    txtTankaFr.Text = JO.TankaFr;
                };

                if (Strings.Trim(JO.TankaTo) == "")
                {
                    txtTankaTo.Text = "";
                }
                else
                {
                    txtTankaTo.Text = JO.TankaTo;
                };

                if (Strings.Trim(JO.KinFr) == "")
                {
                    txtKinFr.Text = "";
                }
                else
                {
                    txtKinFr.Text = JO.KinFr;
                };

                if (Strings.Trim(JO.KinTo) == "")
                {
                    txtKinTo.Text = "";
                }
                else
                {
                    txtKinTo.Text = JO.KinTo;
                };

                txtLotNoFr.Text = JO.LotNoFr;
                txtLotNoTo.Text = JO.LotNoTo;

                txtLotRenbanFr.Text = JO.LotRenbanFr;
                txtLotRenbanTo.Text = JO.LotRenbanTo;

                txtSellbyYmdFr.Text = JO.SellByYmdFr;
                txtSellByYmdTo.Text = JO.SellByYmdTo;

                txtSirskCd.Text = JO.SirskCd;
                txtSirskCd.CdCheck();

                txtBikou.Text = JO.Bikou_Like;

                if ((JO.Mark ==("1")))
                {
                    radMarkAri.Checked = true;
                }
                else
                {
                    if ((JO.Mark ==("0")))
                    {
                        radMarkNasi.Checked = true;
                    }
                    else
                    {
                        radMarkAll.Checked = true;
                    }
                }

                txtTokskKbn1.Text = JO.TokskKbn1;
                txtTokskKbn2.Text = JO.TokskKbn2;
                txtTokskKbn3.Text = JO.TokskKbn3;
                txtTokskKbn4.Text = JO.TokskKbn4;
                txtTokskKbn5.Text = JO.TokskKbn5;

                txtTokBnrCd1.Text = JO.TokskBnrCd1;
                txtTokBnrCd1.CdCheck();
                txtTokBnrCd2.Text = JO.TokskBnrCd2;
                txtTokBnrCd2.CdCheck();
                txtTokBnrCd3.Text = JO.TokskBnrCd3;
                txtTokBnrCd3.CdCheck();
                txtTokBnrCd4.Text = JO.TokskBnrCd4;
                txtTokBnrCd4.CdCheck();
                txtTokBnrCd5.Text = JO.TokskBnrCd5;
                txtTokBnrCd5.CdCheck();

                txtTokSime.Text = JO.TokskSime;

                SelCombo = cboTokJigyou;
                FK04.FK04_GetComboSelectIndex(ref SelCombo, JO.TokJigyouCd);
                txtTokBukaCd.Text = JO.TokBukaCd;
                txtTokBukaCd.CdCheck();
                txtTokTanCd.Text = JO.TokTanCd;
                txtTokTanCd.CdCheck();

                chkLotFl_Normal.Checked = JO.LotFl_Normal;
                chkLotFl_Lot.Checked = JO.LotFl_Lot;

                txtHinKbn1.Text = JO.HinKbn1;
                txtHinKbn2.Text = JO.HinKbn2;
                txtHinKbn3.Text = JO.HinKbn3;
                txtHinKbn4.Text = JO.HinKbn4;
                txtHinKbn5.Text = JO.HinKbn5;

                txtHinBnrCd1.Text = JO.HinBnrCd1;
                txtHinBnrCd1.CdCheck();
                txtHinBnrCd2.Text = JO.HinBnrCd2;
                txtHinBnrCd2.CdCheck();
                txtHinBnrCd3.Text = JO.HinBnrCd3;
                txtHinBnrCd3.CdCheck();
                txtHinBnrCd4.Text = JO.HinBnrCd4;
                txtHinBnrCd4.CdCheck();
                txtHinBnrCd5.Text = JO.HinBnrCd5;
                txtHinBnrCd5.CdCheck();
                txtHinBnrCd6.Text = JO.HinBnrCd6;
                txtHinBnrCd6.CdCheck();

                chkKaiPage.Checked = JO.KaiPage;

                txtDesignSheetNm.Text = JO.DesignSheetNm;

                //---------------
                // その他
                //---------------

                if (JO.SyukeiGokei)
                {
                    pnlKoumokuGoukei.Dock = System.Windows.Forms.DockStyle.Fill;
                    lblKoumokuGoukei.Dock = System.Windows.Forms.DockStyle.Fill;
                    pnlKoumokuGoukei.Visible = true;

                    chkKaiPage.BackColor = CtlDef.lockedBackColor;
                    chkKaiPage.Enabled = false;
                    chkKaiPage.Checked = false;
                }
                else
                {
                    pnlKoumokuGoukei.Visible = false;
                    chkKaiPage.BackColor = System.Drawing.Color.Transparent;
                    chkKaiPage.Enabled = true;
                };

                functionReturnValue = 0;
            }
            catch (Exception ex)
            {
                var loc = new System.Diagnostics.StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + loc.GetMethod().ReflectedType.ToString() + "\r\n" + loc.GetMethod().Name;
            }

            return functionReturnValue;
        }


        /// <summary>
        /// エラーチェック
        /// </summary>

        private int ErrCheck(ref string PO_ErrMsg)
        {
            bool flgInput = true;
            int functionReturnValue = -255;
            FarPoint.Win.Spread.SheetView SelSheet;
            int I = 0;

            try
            {
                PO_ErrMsg = "";

                txtGotantou.Text = Strings.Trim(txtGotantou.Text);
                txtTokskTno.Text = Strings.Trim(txtTokskTno.Text);
                txtTekiyou.Text = Strings.Trim(txtTekiyou.Text);
                txtMemo.Text = Strings.Trim(txtMemo.Text);
                txtHinmei.Text = Strings.Trim(txtHinmei.Text);
                txtBikou.Text = Strings.Trim(txtBikou.Text);

                if (cboKey1.SelectedIndex == cboKey2.SelectedIndex - 1)
                {
                    tab1.SelectTab(0);

                    this.ActiveControl = cboKey2;

                    global::System.Windows.Forms.MessageBox.Show("並べ替えの選択が重複しています。", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                    return functionReturnValue;

                }
                else if (cboKey1.SelectedIndex == cboKey3.SelectedIndex - 1 | (cboKey2.SelectedIndex != 0 & cboKey2.SelectedIndex == cboKey3.SelectedIndex))
                {

                    tab1.SelectTab(0);

                    this.ActiveControl = cboKey3;

                    global::System.Windows.Forms.MessageBox.Show("並べ替えの選択が重複しています。", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                    return functionReturnValue;
                }
                else if (cboKey2.SelectedIndex == 0 & cboKey3.SelectedIndex != 0)
                {
                    tab1.SelectTab(0);

                    this.ActiveControl = cboKey2;

                    global::System.Windows.Forms.MessageBox.Show("並べ替え３を指定する場合は並べ替え２を指定してください", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                    return functionReturnValue;
                }

                if (!radNouhinZan.Checked)
                {
                    SelSheet = spdOutputItem.ActiveSheet;

                    for (I = 0; I <= SelSheet.ColumnCount - 1; I++)
                    {
                        if (Operators.CompareString(SelSheet.Cells[0, I].Tag.ToString(), "受注残数", false) == 0 || Operators.CompareString(SelSheet.Cells[0, I].Tag.ToString(), "受注残額", false) == 0)
                        {
                            tab1.SelectTab(0);

                            if (flgInput == radNouhinAll.Checked)
                            {
                                this.ActiveControl = this.radNouhinAll;
                            }
                            else
                            {
                                this.ActiveControl = this.radNouhinSumi;
                            }

                            global::System.Windows.Forms.MessageBox.Show("出力項目に受注残数、受注残額を含む場合は、納品状況は「受注残」を指定してください", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                            return functionReturnValue;
                        }
                        else if (MDL_LU06_Main.m_Joken.LineCount == 2)
                        {
                            if (Operators.CompareString(SelSheet.Cells[1, I].Tag.ToString(), "受注残数", false) == 0 || Operators.CompareString(SelSheet.Cells[1, I].Tag.ToString(), "受注残額", false) == 0)
                            {
                                tab1.SelectTab(0);

                                if (flgInput == radNouhinAll.Checked)
                                {
                                    this.ActiveControl = this.radNouhinAll;
                                }
                                else
                                {
                                    this.ActiveControl = this.radNouhinSumi;
                                }

                                global::System.Windows.Forms.MessageBox.Show("出力項目に受注残数、受注残額を含む場合は、納品状況は「受注残」を指定してください", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                                return functionReturnValue;
                            }
                        }
                    }
                }

                if (Operators.CompareString(Strings.Trim(txtJyuNoFr.Text), "", false) != 0 & Operators.CompareString(Strings.Trim(txtJyuNoTo.Text), "", false) != 0)
                {
                    if (Operators.CompareString(txtJyuNoFr.Text, txtJyuNoTo.Text, false) > 0)
                    {
                        tab1.SelectTab(2);

                        this.ActiveControl = this.txtJyuNoTo;

                        global::System.Windows.Forms.MessageBox.Show("受注Noの範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(Strings.Trim(txtChgYmdFr.Text), "", false) != 0 & Operators.CompareString(Strings.Trim(txtChgYmdTo.Text), "", false) != 0)
                {
                    if (Operators.CompareString(txtChgYmdFr.Text, txtChgYmdTo.Text, false) > 0)
                    {
                        tab1.SelectTab(2);

                        this.ActiveControl = this.txtChgYmdTo;

                        global::System.Windows.Forms.MessageBox.Show("更新日の範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(txtHinCdFr.Text, "", false) != 0 & Operators.CompareString(txtHinCdTo.Text, "", false) != 0)
                {
                    if (Operators.CompareString(txtHinCdFr.Text, txtHinCdTo.Text, false) > 0)
                    {
                        tab1.SelectTab(3);

                        this.ActiveControl = this.txtHinCdTo;

                        global::System.Windows.Forms.MessageBox.Show("商品の範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(txtIriSurFr.Text, "", false) != 0 & Operators.CompareString(txtIriSurTo.Text, "", false) != 0)
                {
                    if (txtIriSurFr.Value > txtIriSurTo.Value)
                    {
                        tab1.SelectTab(3);

                        this.ActiveControl = this.txtIriSurTo;

                        global::System.Windows.Forms.MessageBox.Show("入数の範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(txtCaseSurFr.Text, "", false) != 0 & Operators.CompareString(txtCaseSurTo.Text, "", false) != 0)
                {
                    if (txtCaseSurFr.Value > txtCaseSurTo.Value)
                    {
                        tab1.SelectTab(3);

                        this.ActiveControl = this.txtCaseSurTo;

                        global::System.Windows.Forms.MessageBox.Show("ケース数の範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(txtJurFr.Text, "", false) != 0 & Operators.CompareString(txtJurTo.Text, "", false) != 0)
                {
                    if (txtJurFr.Value > txtJurTo.Value)
                    {
                        tab1.SelectTab(3);

                        this.ActiveControl = this.txtJurTo;

                        global::System.Windows.Forms.MessageBox.Show("数量の範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(txtSurFr.Text, "", false) != 0 & Operators.CompareString(txtSurTo.Text, "", false) != 0)
                {
                    if (txtSurFr.Value > txtSurTo.Value)
                    {
                        tab1.SelectTab(3);

                        this.ActiveControl = this.txtSurTo;

                        global::System.Windows.Forms.MessageBox.Show("数量の範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(txtTankaFr.Text, "", false) != 0 & Operators.CompareString(txtTankaTo.Text, "", false) != 0)
                {
                    if (txtTankaFr.Value > txtTankaTo.Value)
                    {
                        tab1.SelectTab(3);

                        this.ActiveControl = this.txtTankaTo;

                        global::System.Windows.Forms.MessageBox.Show("単価の範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(txtKinFr.Text, "", false) != 0 & Operators.CompareString(txtKinTo.Text, "", false) != 0)
                {
                    if (txtKinFr.Value > txtKinTo.Value)
                    {
                        tab1.SelectTab(3);

                        this.ActiveControl = this.txtKinTo;

                        global::System.Windows.Forms.MessageBox.Show("金額の範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(txtLotNoFr.Text, "", false) != 0 & Operators.CompareString(txtLotNoTo.Text, "", false) != 0)
                {
                    if (Operators.CompareString(txtLotNoFr.Text, txtLotNoTo.Text, false) > 0)
                    {
                        tab1.SelectTab(3);

                        this.ActiveControl = this.txtLotNoTo;

                        global::System.Windows.Forms.MessageBox.Show("LotNoの範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(txtLotRenbanFr.Text, "", false) != 0 & Operators.CompareString(txtLotRenbanTo.Text, "", false) != 0)
                {
                    if (Conversions.ToInteger(txtLotRenbanFr.Text) > Conversions.ToInteger(txtLotRenbanTo.Text))
                    {
                        tab1.SelectTab(3);

                        this.ActiveControl = this.txtLotRenbanTo;

                        global::System.Windows.Forms.MessageBox.Show("Lot連番の範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(Strings.Trim(txtSellbyYmdFr.Text), "", false) != 0 & Operators.CompareString(Strings.Trim(txtSellByYmdTo.Text), "", false) != 0)
                {
                    if (Operators.CompareString(txtSellbyYmdFr.Text, txtSellByYmdTo.Text, false) > 0)
                    {
                        tab1.SelectTab(3);

                        this.ActiveControl = this.txtSellByYmdTo;

                        global::System.Windows.Forms.MessageBox.Show("賞味期限の範囲指定が不正です", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                        return functionReturnValue;
                    }
                }

                if (Operators.CompareString(Strings.Trim(cboPrinter.Text), "", false) == 0)
                {
                    this.ActiveControl = this.cboPrinter;

                    global::System.Windows.Forms.MessageBox.Show("プリンタを選択してください", "受注明細表", global::System.Windows.Forms.MessageBoxButtons.OK, global::System.Windows.Forms.MessageBoxIcon.Exclamation);

                    return functionReturnValue;

                }

                functionReturnValue = 0;

            }
            catch (Exception ex)
            {
                var loc = new System.Diagnostics.StackTrace().GetFrame(0);
                PO_ErrMsg = ex.Message + "\r\n\r\n" + loc.GetMethod().ReflectedType.ToString() + "\r\n" + loc.GetMethod().Name;
            }

            return functionReturnValue;

        }

        #endregion
    }
}

#pragma warning restore 1591

/*
 * Computes the figures of a sales slip: each line's quantity, weight, cost, amount and tax, then
 * per-rate totals, the slip-level tax and the grand total, plus cost unit prices read from
 * purchase data and the rewrites used when a slip is copied. The AutoCalc methods work on single
 * values. RefreshTotal re-reads every grid line into m_ZeiritTotal, which is the shared state, and
 * then calls CalcDenpyoZei and ShowGokeiKin in that order. Discounts (NEBIKI) and loaded tax
 * amounts (DEN_ZEI_FIX) stay in m_ZeiritTotal across refreshes, because RefreshTotal clears only
 * KIN, ZEIOFF and ZEI. The copy helpers rewrite m_UriNew, and a tax-method change rebuilds the
 * totals from its lines.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Windows.Forms;
using FarPoint.Win.Spread;

namespace MiteRio
{
    /// <summary>
    /// 売上入力：数量・重量・原価・金額・税の計算、税率ごとの合計と伝票の税、原単価の取得、複写の置き換え。
    /// </summary>
    public partial class FRM_D11_001
    {
        /// <summary>税率（課税区分）ごとの合計：金額、税抜、明細の税、値引、伝票の税（DEN_ZEI_FIX なら読み込んだ税のまま）</summary>
        private struct typZeiritTotal
        {
            public string KAZEI_CD;
            public string KAZEI_RM;
            /// <summary>
            /// Rate as a whole percent, so 10 is divided by 100 or by 110 in the tax formulas.
            /// </summary>
            public int ZEIRIT;
            public decimal KIN;
            public decimal ZEIOFF;
            public decimal ZEI;
            public decimal NEBIKI;
            public decimal DEN_ZEI;
            /// <summary>
            /// When true, CalcDenpyoZei leaves DEN_ZEI as it is but still adds it to the displayed
            /// tax sum.
            /// </summary>
            public bool DEN_ZEI_FIX;
        }

        /// <summary>
        /// Keyed by trimmed tax code plus rate. Entries are only ever added here. Because the
        /// element is a struct, every update copies an entry out, changes it and writes it back.
        /// </summary>
        private List<typZeiritTotal> m_ZeiritTotal = new List<typZeiritTotal>();

        #region "計算"

        /// <summary>数量 ＝ 入数 × ケース数</summary>
        private void AutoCalc_Sur(decimal PI_IriSur, decimal PI_CaseSur, ref decimal PO_Sur)
        {
            // Rounded to gKetaSUR_SYOSU_CALC decimals, e.g. 12 per case × 3 cases gives 36.
            PO_Sur = Com07.COM07_RoundDecimal(PI_IriSur * PI_CaseSur, FK01.gKetaSUR_SYOSU_CALC, Com07.Com07_RoundKbn.UpDown, false);
        }

        /// <summary>重量 ＝ 単位重量 × 数量（単位重量のない商品は入力した重量のまま）</summary>
        private void AutoCalc_Jur(decimal PI_TaniJur, decimal PI_Sur, ref decimal PO_Jur)
        {
            // With no unit weight, PO_Jur is not assigned, so the caller's ref value stays as
            // entered.
            if (PI_TaniJur != 0)
            {
                PO_Jur = Com07.COM07_RoundDecimal(PI_TaniJur * PI_Sur, FK01.gKetaJUR_SYOSU_DISP, Com07.Com07_RoundKbn.UpDown, false);
            }
        }

        /// <summary>
        /// 原価 ＝ 単価区分の数（数量・ケース数・重量）× 原単価。重量必須のロット管理商品は重量 × 原単価（ロットの重量原単価）。
        /// 円未満は得意先の金額端数処理。
        /// </summary>
        private void AutoCalc_Genka(decimal PI_Jur, int PI_TankaFl, decimal PI_CaseSur, FKDef.genmLotFl PI_LotFl, FKDef.genmJurHissuFl PI_JurHissuFl,
                                    decimal PI_Sur, decimal PI_GenTanka, FKDef.genmGenkaHou PI_GenkaHou, FKDef.genmKngHsuFl PI_KngHsuFl, ref decimal PO_Genka)
        {
            // Example: TankaFl parCase, 2 cases, weight 15.5 and cost unit price 100 give a basis
            // of 2 and a cost of 200, unless the lot rule below applies.
            decimal basis = BasisOf(PI_Jur, PI_TankaFl, PI_CaseSur, PI_Sur);
            // For a lot-managed item that needs a weight, weight overrides the price-unit basis,
            // so the same inputs give 15.5 × 100 = 1550.
            if (PI_LotFl == FKDef.genmLotFl.Lot && PI_JurHissuFl == FKDef.genmJurHissuFl.Need)
            {
                basis = PI_Jur;
            }
            // The cast assumes genmKngHsuFl and Com07_RoundKbn share their numeric values. Zero
            // decimals means whole yen.
            PO_Genka = Com07.COM07_RoundDecimal(basis * PI_GenTanka, 0, (Com07.Com07_RoundKbn)PI_KngHsuFl, true);
        }

        /// <summary>金額 ＝ 単価区分の数（数量・ケース数・重量）× 売上単価。円未満は得意先の金額端数処理。</summary>
        private void AutoCalc_Kin(decimal PI_Jur, int PI_TankaFl, decimal PI_CaseSur, decimal PI_Sur, decimal PI_UriTanka, FKDef.genmKngHsuFl PI_KngHsuFl, ref decimal PO_Kin)
        {
            PO_Kin = Com07.COM07_RoundDecimal(BasisOf(PI_Jur, PI_TankaFl, PI_CaseSur, PI_Sur) * PI_UriTanka, 0, (Com07.Com07_RoundKbn)PI_KngHsuFl, true);
        }

        /// <summary>
        /// Any TankaFl other than per-case or per-weight falls back to the quantity.
        /// </summary>
        private static decimal BasisOf(decimal PI_Jur, int PI_TankaFl, decimal PI_CaseSur, decimal PI_Sur)
        {
            switch ((FKDef.genmTankaFl)PI_TankaFl)
            {
                case FKDef.genmTankaFl.parCase: return PI_CaseSur;
                case FKDef.genmTankaFl.parJur: return PI_Jur;
                default: return PI_Sur;
            }
        }

        /// <summary>
        /// 明細の税：内税（伝票毎内税）は金額に含まれる税、外税は税抜金額 × 税率、税計算なしは 0。
        /// 円未満は得意先の税端数処理。PO_ZeiOff は税抜金額。
        /// </summary>
        private void AutoCalc_LineZei(decimal PI_Kin, FKDef.genmTaxProcFl PI_TaxProcFl, FKDef.genmTaxHsuFl PI_TaxHsuFl, int PI_Zeirit, ref decimal PO_ZeiOff, ref decimal PO_Zei)
        {
            Com07.Com07_RoundKbn kbn = (Com07.Com07_RoundKbn)PI_TaxHsuFl;
            switch (PI_TaxProcFl)
            {
                case FKDef.genmTaxProcFl.DenUti:
                    // Tax inside the amount, e.g. 1100 at 10% gives 1100 × 10 / 110 = 100 before
                    // rounding, leaving 1000 excluding tax.
                    PO_Zei = Com07.COM07_RoundDecimal(PI_Kin * PI_Zeirit / (100 + PI_Zeirit), 0, kbn, true);
                    PO_ZeiOff = PI_Kin - PO_Zei;
                    break;
                case FKDef.genmTaxProcFl.Nasi:
                    PO_Zei = 0;
                    PO_ZeiOff = PI_Kin;
                    break;
                default:
                    PO_ZeiOff = PI_Kin;
                    // Every process other than DenUti and Nasi lands here, e.g. 1000 at 10% gives
                    // a tax of 100.
                    PO_Zei = Com07.COM07_RoundDecimal(PI_Kin * PI_Zeirit / 100, 0, kbn, true);
                    break;
            }
        }

        #endregion

        #region "合計と伝票の税"

        /// <summary>税率ごとの合計に 1 行分を足す（課税区分と税率で分ける）</summary>
        private void AddToTotalByZeirit(string PI_KazeiCd, string PI_KazeiRm, decimal PI_Zeirit, decimal PI_Kin, decimal PI_ZeiOff, decimal PI_Zei)
        {
            // The decimal rate is truncated to int so that it matches the int key.
            int idx = ZeiritTotalIdx(PI_KazeiCd, PI_KazeiRm, (int)PI_Zeirit);
            typZeiritTotal t = m_ZeiritTotal[idx];
            t.KIN += PI_Kin;
            t.ZEIOFF += PI_ZeiOff;
            t.ZEI += PI_Zei;
            m_ZeiritTotal[idx] = t;
        }

        private int ZeiritTotalIdx(string PI_KazeiCd, string PI_KazeiRm, int PI_Zeirit)
        {
            // A null code is treated as empty. The name is stored only when the entry is created,
            // so later names for the same key are ignored.
            string cd = (PI_KazeiCd ?? "").Trim();
            int idx = m_ZeiritTotal.FindIndex(t => t.KAZEI_CD == cd && t.ZEIRIT == PI_Zeirit);
            if (idx < 0)
            {
                m_ZeiritTotal.Add(new typZeiritTotal { KAZEI_CD = cd, KAZEI_RM = PI_KazeiRm ?? "", ZEIRIT = PI_Zeirit });
                idx = m_ZeiritTotal.Count - 1;
            }
            return idx;
        }

        /// <summary>
        /// 伝票の税を税率ごとに計算する（読み込んだ税のままの税率は除く）：伝票毎外税は（税抜＋値引）× 税率、
        /// 伝票明細毎外税は明細の税＋値引の税、伝票毎内税は（金額＋値引）に含まれる税、ほかは 0。
        /// PI_Disp なら合計を内／外税計に表示する。
        /// </summary>
        private void CalcDenpyoZei(bool PI_Disp)
        {
            Com07.Com07_RoundKbn kbn = (Com07.Com07_RoundKbn)m_Toksk.TAX_HSU_FL;
            decimal sum = 0;
            for (int i = 0; i < m_ZeiritTotal.Count; i++)
            {
                typZeiritTotal t = m_ZeiritTotal[i];
                // Fixed entries keep their loaded tax and skip the switch, but still count in the
                // sum below.
                if (!t.DEN_ZEI_FIX)
                {
                    switch (m_Target.TAX_PROC_FL)
                    {
                        case FKDef.genmTaxProcFl.DenSoto:
                            // Example: ZEIOFF 10000, NEBIKI −1000 (discounts are entered as
                            // negatives), rate 10 gives 900.
                            t.DEN_ZEI = Com07.COM07_RoundDecimal((t.ZEIOFF + t.NEBIKI) * t.ZEIRIT / 100, 0, kbn, true);
                            break;
                        case FKDef.genmTaxProcFl.DenMeisaiSoto:
                            // Line taxes are already rounded line by line, so only the discount's
                            // tax is rounded here.
                            t.DEN_ZEI = t.ZEI + Com07.COM07_RoundDecimal(t.NEBIKI * t.ZEIRIT / 100, 0, kbn, true);
                            break;
                        case FKDef.genmTaxProcFl.DenUti:
                            // KIN already includes tax, so the tax is taken out of (amount +
                            // discount), e.g. 11000 − 1100 at 10% gives 900.
                            t.DEN_ZEI = Com07.COM07_RoundDecimal((t.KIN + t.NEBIKI) * t.ZEIRIT / (100 + t.ZEIRIT), 0, kbn, true);
                            break;
                        default:
                            t.DEN_ZEI = 0;
                            break;
                    }
                    m_ZeiritTotal[i] = t;
                }
                sum += t.DEN_ZEI;
            }
            if (PI_Disp)
            {
                // The sum is shown for inclusive tax too. ShowGokeiKin adds it only for the
                // exclusive methods.
                txtZeiSum.Value = sum;
            }
        }

        /// <summary>
        /// 合計の再計算：明細（PI_FirstRow の行、-1 は全部。いずれも全行から集め直す）を税率ごとに集計し、値引を残したまま
        /// 伝票の税を計算して、合計金額を表示する。
        /// </summary>
        private void RefreshTotal(int PI_FirstRow)
        {
            // Only the line-derived fields are cleared. NEBIKI, DEN_ZEI and DEN_ZEI_FIX survive,
            // so discounts and loaded taxes carry into the new totals.
            for (int i = 0; i < m_ZeiritTotal.Count; i++)
            {
                typZeiritTotal t = m_ZeiritTotal[i];
                t.KIN = 0;
                t.ZEIOFF = 0;
                t.ZEI = 0;
                m_ZeiritTotal[i] = t;
            }
            SheetView sht = spd1_Main;
            // Each slip line spans DanSuu grid rows. The condition stops before a trailing block
            // that has fewer than DanSuu rows.
            for (int row = 0; row + m_SpdInfo.DanSuu <= spd1_Main.RowCount; row += m_SpdInfo.DanSuu)
            {
                // Field indexes read per line: 24 amount, 29 tax name, 38 tax code, 39 rate, 41
                // amount excluding tax, 42 tax.
                Func<int, decimal> dec = f => SpdComm.GetCellValue_Decimal(ref sht, row + m_SpdInfo.Fld[f].Dan, m_SpdInfo.Fld[f].Retu);
                string kazei = SpdComm.GetCellValue_String(ref sht, row + m_SpdInfo.Fld[38].Dan, m_SpdInfo.Fld[38].Retu);
                // A line with no tax code and a zero amount counts as blank. A line with an amount
                // but no code is totalled under the empty code.
                if (kazei == "" && dec(24) == 0)
                {
                    continue;
                }
                AddToTotalByZeirit(kazei, SpdComm.GetCellValue_String(ref sht, row + m_SpdInfo.Fld[29].Dan, m_SpdInfo.Fld[29].Retu), dec(39), dec(24), dec(41), dec(42));
            }
            // The order matters: the totals must be rebuilt before the slip tax, and ShowGokeiKin
            // reads the tax from txtZeiSum, which CalcDenpyoZei has just set.
            CalcDenpyoZei(true);
            ShowGokeiKin();
        }

        /// <summary>合計金額 ＝ 明細の金額 ＋ 値引 ＋（外税なら）外税計</summary>
        private void ShowGokeiKin()
        {
            decimal kin = 0;
            foreach (typZeiritTotal t in m_ZeiritTotal)
            {
                // The discount is added for every tax method. Inclusive tax already sits inside
                // KIN.
                kin += t.KIN + t.NEBIKI;
            }
            if (m_Target.TAX_PROC_FL == FKDef.genmTaxProcFl.DenSoto || m_Target.TAX_PROC_FL == FKDef.genmTaxProcFl.DenMeisaiSoto)
            {
                // The value is read from the box, so a tax typed by the user (see
                // txtZeiSum_Validating) is used as it is.
                kin += txtZeiSum.Value ?? 0;
            }
            SetNumericLabelText(lblGokeiKin, kin);
        }

        /// <summary>読み込んだ税行 m_TaxLineOldData[PI_Idx] の税額を、その税率の伝票の税にする</summary>
        private void Uwagaki_TotalByZeirit(int PI_Idx)
        {
            CLS_D11_Uri.gtypUriBd bd = m_TaxLineOldData[PI_Idx];
            int idx = ZeiritTotalIdx(bd.KAZEI_CD, bd.KAZEI_RM, (int)bd.ZEIRIT);
            typZeiritTotal t = m_ZeiritTotal[idx];
            // The first loaded tax line for a rate replaces the computed tax. Further lines for
            // the same rate are added to it.
            t.DEN_ZEI = t.DEN_ZEI_FIX ? t.DEN_ZEI + bd.IKKATUZEI : bd.IKKATUZEI;
            t.DEN_ZEI_FIX = true;
            m_ZeiritTotal[idx] = t;
        }

        /// <summary>読み込んだ値引行 m_NebikiLineOldData[PI_Idx] の金額を、その税率の値引に足す</summary>
        private void Uwagaki_TotalByZeirit_Nebiki(int PI_Idx)
        {
            CLS_D11_Uri.gtypUriBd bd = m_NebikiLineOldData[PI_Idx];
            int idx = ZeiritTotalIdx(bd.KAZEI_CD, bd.KAZEI_RM, (int)bd.ZEIRIT);
            typZeiritTotal t = m_ZeiritTotal[idx];
            // Adds on top of any discount the rate already has, so several loaded discount lines
            // of the same rate accumulate.
            t.NEBIKI += bd.KIN;
            m_ZeiritTotal[idx] = t;
        }

        /// <summary>
        /// 値引の入力：税率ごとの値引の合計と違えば、値引の全部を売上の標準の課税区分（運用設定）の税率に付け、合計を出し直す。
        /// </summary>
        private void txtNebiki_Validating(object sender, CancelEventArgs e)
        {
            // Only a changed value is processed. The flag is reset before the work so that later
            // validations do not repeat it.
            if (!txtNebiki.Modified)
            {
                return;
            }
            txtNebiki.Modified = false;
            decimal nebiki = txtNebiki.Value ?? 0;
            decimal sum = 0;
            foreach (typZeiritTotal t in m_ZeiritTotal)
            {
                sum += t.NEBIKI;
            }
            // If the typed total equals the current per-rate sum, the existing split across rates
            // is kept.
            if (sum != nebiki)
            {
                for (int i = 0; i < m_ZeiritTotal.Count; i++)
                {
                    typZeiritTotal t = m_ZeiritTotal[i];
                    t.NEBIKI = 0;
                    m_ZeiritTotal[i] = t;
                }
                // An unknown tax code gives index −1 and an empty name. The rate comes from
                // FK14_GetZeirit on the tax base date.
                int kazeiIdx = FK07.FK07_GetKazeiIdx(ref m_KazeiUri, FK01.gunyKAZEI_URI_CD);
                int idx = ZeiritTotalIdx(FK01.gunyKAZEI_URI_CD, kazeiIdx < 0 ? "" : m_KazeiUri[kazeiIdx].KAZEI_RM,
                                         MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, FK01.gunyKAZEI_URI_CD, m_KjnDate.TaxKjnYmd));
                typZeiritTotal n = m_ZeiritTotal[idx];
                n.NEBIKI = nebiki;
                m_ZeiritTotal[idx] = n;
            }
            // Re-totals, so every rate without a fixed tax gets its slip tax recalculated with the
            // new discount.
            RefreshTotal(-1);
        }

        /// <summary>内／外税計の入力（読み込んだ税の合計も含む）：その税額で合計金額を出し直す</summary>
        private void txtZeiSum_Validating(object sender, CancelEventArgs e)
        {
            if (!txtZeiSum.Modified)
            {
                return;
            }
            txtZeiSum.Modified = false;
            // No tax is recalculated here. The typed tax goes straight into the grand total.
            ShowGokeiKin();
        }

        #endregion

        #region "原単価の取得"

        /// <summary>
        /// 最終仕入単価：原価の基準日までの、単価を更新する伝区の仕入明細のうち最も新しいものの配賦後単価（なければ 0）。
        /// 0、または -255（PO_ErrMsg）。
        /// </summary>
        private int GetLastSirTnk(string PI_HinCd, FKDef.genmTaxProcFl PI_TaxProcFl, int PI_Zeirit, FKDef.genmTankaFl PI_TankaFl, string PI_GenkaKjnYmd, ref decimal PO_LastSirTnk, ref string PO_ErrMsg)
        {
            PO_LastSirTnk = 0;
            PO_ErrMsg = "";
            // Only slip types whose TANKA_UPD_FL is non-zero count, limited to the item, its price
            // unit and the company.
            string sql = "SELECT TOP 1 SB.HAIFU_TANKA FROM D31_SIR_HD AS SH " +
                         " INNER JOIN D32_SIR_BD AS SB ON SH.KAISYA_CD = SB.KAISYA_CD AND SH.DATA_NO = SB.DATA_NO " +
                         " INNER JOIN C06_DENKU AS DN ON SB.KAISYA_CD = DN.KAISYA_CD AND SB.DENKU_CD = DN.DENKU_CD " +
                         "WHERE SB.HIN_CD = @HIN_CD AND SB.TANKA_FL = @TANKA_FL AND DN.TANKA_UPD_FL <> 0 AND SH.KAISYA_CD = @KAISYA_CD ";
            List<SqlParameter> prms = new List<SqlParameter> { new SqlParameter("@HIN_CD", (PI_HinCd ?? "").Trim()), new SqlParameter("@TANKA_FL", (int)PI_TankaFl), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd) };
            // A blank base date drops the date limit, so the newest purchase of any date is used.
            if ((PI_GenkaKjnYmd ?? "").Trim() != "")
            {
                sql += "AND SH.DEN_YMD <= @KJN_YMD ";
                prms.Add(new SqlParameter("@KJN_YMD", Com06.Com06_99toDD(PI_GenkaKjnYmd.Trim())));
            }
            // Newest date first, and within a date the highest slip number, line and sequence, so
            // TOP 1 picks the latest entry.
            sql += "ORDER BY SH.DEN_YMD DESC, SH.DATA_NO DESC, SB.LINE_NO DESC, SB.MEI_SEQ DESC";
            DataTable tbl;
            // Any read failure replaces whatever message ReadTable gave with this fixed one.
            if (ReadTable(sql, out tbl, ref PO_ErrMsg, prms.ToArray()) != 0)
            {
                PO_ErrMsg = "最終仕入単価の取得に失敗しました。" + "\r\n" + "（仕入データ、伝区マスタの読み込みエラー）";
                return -255;
            }
            if (tbl.Rows.Count > 0)
            {
                // With no matching purchase, the price stays 0 and the result is still 0.
                PO_LastSirTnk = Convert.ToDecimal(tbl.Rows[0]["HAIFU_TANKA"]);
            }
            return 0;
        }

        /// <summary>
        /// 倉庫移動平均単価：倉庫品累計の繰越行と、原価の基準日までの仕入の（税抜金額の計）÷（数量の計）。ケース単価は
        /// × 入数。0（数量の計が 0 なら単価 0）、または -255（PO_ErrMsg）。
        /// </summary>
        private int CalcSoukoAvgTnk(string PI_SoukoCd, string PI_HinCd, FKDef.genmTankaFl PI_TankaFl, decimal PI_IriSur, FKDef.genmTaxProcFl PI_TaxProcFl,
                                    int PI_Zeirit, string PI_GenkaKjnYmd, ref decimal PO_SoukoAvgTnk, ref string PO_ErrMsg)
        {
            PO_SoukoAvgTnk = 0;
            PO_ErrMsg = "";
            DataTable tbl;
            // Sums the carry-forward rows (empty DEN_BNR_CD, DATA_NO 0) plus purchase rows up to
            // the base date. An aggregate with no GROUP BY returns one row, and ISNULL turns an
            // empty set into zeros.
            if (ReadTable("SELECT ISNULL(SUM(SUR), 0) AS SUR, ISNULL(SUM(ZEIOFF), 0) AS ZEIOFF FROM R31_SOUKO_HIN " +
                          "WHERE SOUKO_CD = @SOUKO_CD AND HIN_CD = @HIN_CD AND KAISYA_CD = @KAISYA_CD AND " +
                          "((DEN_BNR_CD = '' AND DATA_NO = 0) OR (DEN_BNR_CD = @SIR AND INOUT_YMD <= @KJN_YMD))",
                          out tbl, ref PO_ErrMsg, new SqlParameter("@SOUKO_CD", (PI_SoukoCd ?? "").Trim()), new SqlParameter("@HIN_CD", (PI_HinCd ?? "").Trim()),
                          new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd), new SqlParameter("@SIR", ((int)FKDef.genmDenBnrCd.Sir).ToString()),
                          new SqlParameter("@KJN_YMD", Com06.Com06_99toDD((PI_GenkaKjnYmd ?? "").Trim()))) != 0)
            {
                PO_ErrMsg = "倉庫移動平均単価の取得に失敗しました。" + "\r\n" + "（倉庫品累計の読み込みエラー）";
                return -255;
            }
            decimal sur = Convert.ToDecimal(tbl.Rows[0]["SUR"]);
            // Example: 12000 excluding tax over 40 units gives 300 per unit. A per-case price with
            // 12 per case gives 3600.
            decimal tanka = sur == 0 ? 0 : Convert.ToDecimal(tbl.Rows[0]["ZEIOFF"]) / sur;
            if (PI_TankaFl == FKDef.genmTankaFl.parCase && PI_IriSur != 0)
            {
                tanka *= PI_IriSur;
            }
            // Rounded to gKetaTANKA_SYOSU_CALC decimals.
            PO_SoukoAvgTnk = Com07.COM07_RoundDecimal(tanka, FK01.gKetaTANKA_SYOSU_CALC, Com07.Com07_RoundKbn.UpDown, false);
            return 0;
        }

        #endregion

        #region "複写（F10）"

        /// <summary>
        /// 複写先の得意先が違う：得意先の名称・地区・ご担当・端数処理・請求先・締日を新しい得意先のものにし、
        /// 納入先を消す。担当者は運用設定がログオン担当者でなければ得意先の営業担当者。0、または -255（PO_ErrMsg）。
        /// </summary>
        private int ReplaceHdFields_ForTokskChanging(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            // A ref local, so every assignment below writes straight into m_UriNew rather than
            // into a copy of the struct.
            ref CLS_D11_Uri.gtypUriHd u = ref m_UriNew;
            u.TOKSK_CD = m_Toksk.CD;
            u.TOKSK_NM1 = MDL_Main.g_CopySetting.New_TOKSK_NM1;
            u.TOKSK_NM2 = MDL_Main.g_CopySetting.New_TOKSK_NM2;
            u.TOKSK_RM = "";
            u.TIKU_CD = m_Toksk.TIKU_CD;
            u.TIKU_NM = m_Toksk.TIKU_NM;
            u.GOTANTOU = m_Toksk.GOTANTOU;
            u.KNG_HSU_FL = m_Toksk.KNG_HSU_FL;
            u.TAX_HSU_FL = m_Toksk.TAX_HSU_FL;
            u.CNTER_Tok = m_Toksk.CNTER;
            // The delivery destination and its address and contact fields are cleared, because
            // they belonged to the previous customer.
            u.NOUNYU_CD = "";
            u.NOUNYU_NM1 = "";
            u.NOUNYU_NM2 = "";
            u.POST_NO = "";
            u.ADR1 = "";
            u.ADR2 = "";
            u.TELNO = "";
            u.FAXNO = "";
            string sime = "";
            // The closing date is recalculated from the slip date and the new customer's closing
            // type, then converted into the stored form.
            FK01.FK01_CalcSimeYmd(u.DEN_YMD, ref m_Toksk.SIME_TYPE, ref m_SimeYmdChkArgs.SIME_YMD, ref m_SimeYmdChkArgs.KET_MD, ref sime);
            u.SIME_YMD = Com06.Com06_DDto99(sime);
            // When the entry setting is the logged-on person, or the customer has no sales rep,
            // the previous person fields are left as they are.
            if (FK01.gunyINP_TAN_KBN != FKDef.genmInpTanKbn.Login && m_Toksk.EIG_TNT_CD != "")
            {
                // The search leaves the found person in FK02.gusrFK02_Tanto, which the lines below
                // read.
                if (FK02.FK02_Search_Tanto(m_Toksk.EIG_TNT_CD, false, FK02.FK02Siyokbn.SiyoAll, "", "") < 0)
                {
                    PO_ErrMsg = "担当者マスタの読み込みに失敗しました。";
                    return -255;
                }
                u.TAN_CD = FK02.gusrFK02_Tanto.TAN_CD;
                u.TAN_RM = FK02.gusrFK02_Tanto.TAN_RM;
                u.BUKA_CD = FK02.gusrFK02_Tanto.BUKA_CD;
                u.JIGYOU_CD = FK02.gusrFK02_Tanto.JIGYOU_CD;
                u.JIGYOU_RM = FK02.gusrFK02_Tanto.JIGYOU_RM;
            }
            return 0;
        }

        /// <summary>
        /// 複写先の現掛区分が違う：明細の伝区 51x・52x・53x を新しい現掛区分の伝区（掛 51x、現金 52x、前受 53x、末尾は同じ）に
        /// 置き換える。0、または -255（PO_ErrMsg：置き換えた伝区が伝区マスタにない）。
        /// </summary>
        private int ReplaceDenku_ForGenkakeFlChanging(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            string head;
            // Kake and any unlisted value map to the 51 prefix.
            switch (m_UriNew.GENKAKE_FL)
            {
                case FKDef.genmGenKakeFl.Cash: head = "52"; break;
                case FKDef.genmGenKakeFl.Mae: head = "53"; break;
                default: head = "51"; break;
            }
            for (int i = 0; i < m_UriNew.Bd.Count; i++)
            {
                CLS_D11_Uri.gtypUriBd bd = m_UriNew.Bd[i];
                string cd = bd.DENKU_CD ?? "";
                // Only three-character codes in 51x–53x change, keeping the last digit, e.g. 523
                // on a Kake slip becomes 513. Other codes are left alone.
                if (cd.Length == 3 && (cd.StartsWith("51") || cd.StartsWith("52") || cd.StartsWith("53")))
                {
                    string newCd = head + cd.Substring(2);
                    int idx = FK07.FK07_GetDenkuIdx(ref m_DenkuUriAll, newCd);
                    // The method returns at once, so lines before this one stay rewritten.
                    if (idx < 0)
                    {
                        PO_ErrMsg = "システムエラーです。" + "\r\n" + "伝区マスタに伝区コード＝" + newCd + "のレコードがありません。";
                        return -255;
                    }
                    bd.DENKU_CD = newCd;
                    bd.DENKU_RM = m_DenkuUriAll[idx].DENKU_RM;
                    bd.TANKA_UPD_FL = m_DenkuUriAll[idx].TANKA_UPD_FL;
                    m_UriNew.Bd[i] = bd;
                }
            }
            return 0;
        }

        /// <summary>
        /// 複写先の得意先か税処理区分が違う：元の税行を捨て、明細の税を新しい税処理区分と得意先の税端数処理で計算し直し、
        /// 税率ごとの合計と伝票の税を出す。0、または -255（PO_ErrMsg）。
        /// </summary>
        private int ReCalcKinFields_ForTaxProcFlChanging(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            // Walks backwards so that RemoveAt does not shift lines not yet visited.
            for (int i = m_UriNew.Bd.Count - 1; i >= 0; i--)
            {
                CLS_D11_Uri.gtypUriBd bd = m_UriNew.Bd[i];
                // Lines numbered at or above gunyTAX_LAST_LINE_NO are dropped rather than
                // recalculated.
                if (bd.LINE_NO >= FK01.gunyTAX_LAST_LINE_NO)
                {
                    m_UriNew.Bd.RemoveAt(i);
                    continue;
                }
                // The rate is re-read for each line's tax code on the tax base date, then the tax
                // is recomputed with the new method and rounding.
                bd.ZEIRIT = MDL_FK14.FK14_GetZeirit(ref m_KazeiAll, bd.KAZEI_CD, m_KjnDate.TaxKjnYmd);
                AutoCalc_LineZei(bd.KIN, m_Target.TAX_PROC_FL, m_Toksk.TAX_HSU_FL, (int)bd.ZEIRIT, ref bd.ZEIOFF, ref bd.ZEI);
                m_UriNew.Bd[i] = bd;
                // Lines numbered at or above gunyNEBIKI_LAST_LINE_NO get new tax figures but are
                // kept out of the per-rate totals.
                if (bd.LINE_NO < FK01.gunyNEBIKI_LAST_LINE_NO)
                {
                    AddToTotalByZeirit(bd.KAZEI_CD, bd.KAZEI_RM, bd.ZEIRIT, bd.KIN, bd.ZEIOFF, bd.ZEI);
                }
            }
            // false: the slip tax is computed into m_ZeiritTotal without being shown in txtZeiSum.
            CalcDenpyoZei(false);
            return 0;
        }

        /// <summary>複写で税処理が変わらない：元の税行を明細から外して持つ（PO_PulledOut は外した行があったか）</summary>
        private int PullOutTaxInfoFromBdList_ForCopyAdd(ref bool PO_PulledOut, ref string PO_ErrMsg)
        {
            PO_PulledOut = false;
            if (PullOutTaxInfoFromBdList(ref PO_ErrMsg) != 0)
            {
                return -255;
            }
            // Set only after a successful pull, from how many lines m_TaxLineOldData now holds.
            PO_PulledOut = m_TaxLineOldData.Count > 0;
            return 0;
        }

        #endregion
    }
}

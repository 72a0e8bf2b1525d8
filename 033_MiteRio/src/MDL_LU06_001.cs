/*
 * Defines the LU06 condition types: enums for delivery state and trade, one output-column
 * definition, and Joken, which holds every screen condition as a public field. Joken.Initialize
 * sets the defaults. SetSortCombo fills the three sort-key combos from one key list, and parts of
 * that list are read from FK01.
 */
using System.Collections.Generic;

namespace MiteRio
{
    /// <summary>
    /// 受注明細表（LU06）の条件。明細を集めて帳票にする処理はここにない。
    /// </summary>
    public static class MDL_LU06_001
    {
        /// <summary>納品状況（全て、受注残、売上済み）</summary>
        public enum enmJokenNouhin
        {
            All,
            Zan,
            Sumi
        }

        /// <summary>取引（全て、掛、現金、前受）</summary>
        public enum enmJokenTorihiki
        {
            All,
            Kake,
            Cash,
            Mae
        }

        /// <summary>出力する項目の１つ（ID と見出し）</summary>
        public struct CellDef
        {
            public string ID;
            public string JpnNm;
        }

        /// <summary>受注明細表の条件。空の文字は条件なし。</summary>
        public struct Joken
        {
            // 並び替え・集計（Key・GokeiOn は 1～3 が並べ替え、GokeiOn(0) は総合計）
            public string[] Key;
            public bool[] GokeiOn;
            public bool SyukeiGokei;
            public int LineCount;
            public bool MeisaiMemo;
            public bool ZeiKomi;
            public enmJokenNouhin NouhinState;
            public List<CellDef> Hyoji_1;
            public List<CellDef> Hyoji_2;

            // 受注の条件
            public string JyuNoFr, JyuNoTo;
            public string JigyouCd, BukaCd, TanCd, TokskCd, NounyuCd;
            public string Gotantou_Like, TokskTno_Like, TikuCd, Kenmei_Like, Tekiyou_Like, Memo_Like;
            public enmJokenTorihiki Torihiki;
            public string InpmanCd, ChgYmdFr, ChgYmdTo;

            // 明細の条件（Mark は "1"：あり、"0"：なし、他：全て）
            public string DenkuCd, SoukoCd, HinCdFr, HinCdTo, Hinmei_Like, HinNm2_Like;
            public string IriSurFr, IriSurTo, CaseSurFr, CaseSurTo, HinSyuCd, KazeiCd;
            public string JurFr, JurTo, SurFr, SurTo, TankaFr, TankaTo, KinFr, KinTo;
            public string LotNoFr, LotNoTo, LotRenbanFr, LotRenbanTo, SellByYmdFr, SellByYmdTo;
            public string SirskCd, Bikou_Like, Mark;

            // 得意先・商品の分類
            public string TokskKbn1, TokskKbn2, TokskKbn3, TokskKbn4, TokskKbn5;
            public string TokskBnrCd1, TokskBnrCd2, TokskBnrCd3, TokskBnrCd4, TokskBnrCd5;
            public string TokskSime, TokJigyouCd, TokBukaCd, TokTanCd;
            public bool LotFl_Normal, LotFl_Lot;
            public string HinKbn1, HinKbn2, HinKbn3, HinKbn4, HinKbn5;
            public string HinBnrCd1, HinBnrCd2, HinBnrCd3, HinBnrCd4, HinBnrCd5, HinBnrCd6;

            // 出力
            public bool KaiPage;
            public string DesignSheetNm;

            /// <summary>
            /// 既定の条件：並べ替えは受注日、合計は総合計と並べ替え１、２行形式の明細表、税込、納品状況・取引・
            /// マークは全て、ロット管理の有無は両方、他は条件なし。
            /// </summary>
            public void Initialize()
            {
                // Slot 0 stays blank. Only Key[1] has a default key (受注日); Key[2] and Key[3] are
                // "", which means no key.
                Key = new string[] { "", "受注日", "", "" };
                // GokeiOn[0] is the grand total, and GokeiOn[1] is the subtotal for sort key 1.
                GokeiOn = new bool[] { true, true, false, false };
                SyukeiGokei = false;
                LineCount = 2;
                MeisaiMemo = false;
                ZeiKomi = true;
                NouhinState = enmJokenNouhin.All;
                Hyoji_1 = new List<CellDef>();
                Hyoji_2 = new List<CellDef>();
                Torihiki = enmJokenTorihiki.All;
                LotFl_Normal = true;
                LotFl_Lot = true;
                KaiPage = false;
                // Sets every public string field to "" after the assignments above. Fields of type
                // string[], List, bool or enum are skipped, so Key and the other defaults are
                // kept. Example: Mark becomes "", which means all.
                foreach (System.Reflection.FieldInfo fld in typeof(Joken).GetFields())
                {
                    if (fld.FieldType == typeof(string))
                    {
                        // FieldInfo.SetValue on a struct changes a boxed copy, so the struct is
                        // boxed, changed and copied back into this on each pass; without the
                        // copy-back the change would be lost.
                        object boxed = this;
                        fld.SetValue(boxed, "");
                        this = (Joken)boxed;
                    }
                }
            }
        }

        /// <summary>
        /// 並べ替えの一覧（表示と値は同じ名前）。１つ目には空がなく、２つ目・３つ目は空（なし）から始まる。
        /// </summary>
        public static void SetSortCombo(Ctl_GcColorCombo PO_Combo1, Ctl_GcColorCombo PO_Combo2, Ctl_GcColorCombo PO_Combo3)
        {
            // Combo 1 is filled first, then 2 and 3, from the same key list.
            Ctl_GcColorCombo[] cbos = { PO_Combo1, PO_Combo2, PO_Combo3 };
            // The second key depends on FK01.gkinoJYU_USE_NOUKIMEISAI: 明細納期 when it is set, 納期
            // otherwise.
            List<string> keys = new List<string> { "受注日", FK01.gkinoJYU_USE_NOUKIMEISAI ? "明細納期" : "納期", "得意先", "倉庫", "商品" };
            // 納入先 is offered only when FK01.gkinoURI_USE_NOUNYUSAKI is set, so the list has 19
            // keys without it and 20 with it.
            if (FK01.gkinoURI_USE_NOUNYUSAKI)
            {
                keys.Add("納入先");
            }
            keys.AddRange(new string[] { "受注No", "担当者", "商品カナ名",
                FK01.gstrHIN_BNR1, FK01.gstrHIN_BNR2, FK01.gstrHIN_BNR3, FK01.gstrHIN_BNR4, FK01.gstrHIN_BNR5, FK01.gstrHIN_BNR6,
                "得意先分類１", "得意先分類２", "得意先分類３", "得意先分類４", "得意先分類５" });
            for (int i = 0; i < cbos.Length; i++)
            {
                // Clearing first keeps repeated calls from adding the items twice.
                cbos[i].Items.Clear();
                if (i > 0)
                {
                    // Combos 2 and 3 start with a blank item whose value "" stands for no key, the
                    // same as a blank Joken.Key slot.
                    cbos[i].AddList("", "");
                }
                foreach (string key in keys)
                {
                    cbos[i].AddList(key, key);
                }
                // Combo 1 then shows 受注日 and combos 2 and 3 show blank, which matches the Key
                // defaults in Initialize.
                cbos[i].SelectedIndex = 0;
            }
        }
    }
}

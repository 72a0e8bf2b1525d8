/*
 * Reads purchase slips from SQL Server into header structs with their body lines, and writes lists
 * of such slips back according to each slip's and each line's update instruction. Reads build one
 * header query, narrowed by m_Joken or by a data number, and hand it to the shared row reader.
 * ToHd converts each row, and unless only headers are wanted, ReadBd loads each slip's lines.
 * WriteFromList walks the list. Add slips go through numbering and insert, Upd slips through the
 * counter lock then a header update and per-line writes, and Del slips through the lock then
 * deletion. Each changed struct is stored back into the list, and all database work goes through
 * the one connection object held in m_Com01.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using static MiteRio.DenRow;

namespace MiteRio
{
    /// <summary>
    /// 仕入データ（仕入伝票ヘッダ D31_SIR_HD／ボディ D32_SIR_BD）の読み込みと書き込み。
    /// ヘッダには仕入先の略名と端数処理、担当者・事業所の略名、ボディには伝区の名称を付けて読む。
    /// 書き込みは伝票の一覧を更新指示（KousinSiji）の通りに一つのトランザクションで行う。
    /// 戻り値：0 正常、15 該当なし、-100 他で変更、-150 他で削除、-255 エラー（メッセージ付き）。
    /// </summary>
    public class CLS_D31_Sir
    {
        /// <summary>
        /// Connection object used by every read and write; the constructor passes the given object
        /// through CheckCom01 before storing it.
        /// </summary>
        private readonly Com01 m_Com01;

        /// <summary>更新の指示</summary>
        public enum enmKouSiji
        {
            Del = -1,
            Skip,
            Add,
            Upd
        }

        /// <summary>伝票一覧の条件（空・0 は条件にしない）</summary>
        public struct gtypSearch
        {
            public int DataNo_Fr;
            public int DataNo_To;
            public string DenNo_Fr;
            public string DenNo_To;

            public void Initialize()
            {
                DataNo_Fr = 0; DataNo_To = 0; DenNo_Fr = ""; DenNo_To = "";
            }
        }

        /// <summary>
        /// Public field, so callers set conditions in place (m_Joken.DataNo_Fr = ...) before
        /// calling GetDenpyoLst, which reads it at call time.
        /// </summary>
        public gtypSearch m_Joken;

        /// <summary>仕入伝票ヘッダ</summary>
        public struct gtypSirHd
        {
            public enmKouSiji KousinSiji;
            public string KAISYA_CD;
            public int DATA_NO;
            public int DEN_NO;
            public string SETL_YMD;
            public string MON_SIMYMD;
            public string DEN_YMD;
            public string HAIT_YMD;
            public string SIME_YMD;
            public string SIHSK_CD;
            public string SIRSK_CD;
            public string SIRSK_NM1;
            public string SIRSK_NM2;
            public FKDef.genmGenKakeFl GENKAKE_FL;
            public FKDef.genmTaxProcFl TAX_PROC_FL;
            public FKDef.genmKeijoFl KEIJO_FL;
            public FKDef.genmTensoFl TENSO_FL;
            public int SIH_FL;
            public int DEN_FL;
            public string TAN_CD;
            public string BUKA_CD;
            public string JIGYOU_CD;
            public string TEKI_CD;
            public string TEKI_NM1;
            public string TEKI_NM2;
            public string MEMO;
            public FKDef.genmSirDenTypeFl SIR_DEN_TYPE_FL;
            /// <summary>輸入経費の伝票：配賦先の仕入伝票のデータNo と伝票No</summary>
            public int SIR_DATA_NO;
            public int SIR_DEN_NO;
            /// <summary>輸入経費の伝票：配賦した明細Seq・関税・諸経費（カンマ区切りで並びを揃える）</summary>
            public string HAIFU_MEI_SEQ;
            public string HAIFU_MEI_KANZEI;
            public string HAIFU_MEI_KEIHI;
            /// <summary>配賦先の仕入伝票：配賦済み 1</summary>
            public int HAIFU_SUMI_FL;
            public string INPMAN;
            public int CNTER;
            /// <summary>仕入先の略名と金額・税の端数処理、担当者・事業所の略名（マスタから）</summary>
            public string SIRSK_RM;
            public FKDef.genmKngHsuFl KNG_HSU_FL;
            public FKDef.genmTaxHsuFl TAX_HSU_FL;
            public string TAN_RM;
            public string JIGYOU_RM;
            public List<gtypSirBd> Bd;

            /// <summary>
            /// Sets defaults for a new slip, including the company code from FK01.gstrKaiCd and an
            /// empty Bd list that ReadBd and the insert loop rely on being non-null.
            /// </summary>
            public void Initialize()
            {
                KousinSiji = enmKouSiji.Skip;
                KAISYA_CD = FK01.gstrKaiCd; DATA_NO = 0; DEN_NO = 0; SETL_YMD = ""; MON_SIMYMD = ""; DEN_YMD = ""; HAIT_YMD = "";
                SIME_YMD = ""; SIHSK_CD = ""; SIRSK_CD = ""; SIRSK_NM1 = ""; SIRSK_NM2 = ""; GENKAKE_FL = FKDef.genmGenKakeFl.Kake;
                TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto; KEIJO_FL = FKDef.genmKeijoFl.Mi; TENSO_FL = FKDef.genmTensoFl.Mi;
                SIH_FL = 0; DEN_FL = 0; TAN_CD = ""; BUKA_CD = ""; JIGYOU_CD = ""; TEKI_CD = ""; TEKI_NM1 = ""; TEKI_NM2 = ""; MEMO = "";
                SIR_DEN_TYPE_FL = FKDef.genmSirDenTypeFl.Normal; SIR_DATA_NO = 0; SIR_DEN_NO = 0;
                HAIFU_MEI_SEQ = ""; HAIFU_MEI_KANZEI = ""; HAIFU_MEI_KEIHI = ""; HAIFU_SUMI_FL = 0; INPMAN = ""; CNTER = 0;
                SIRSK_RM = ""; KNG_HSU_FL = FKDef.genmKngHsuFl.Down; TAX_HSU_FL = FKDef.genmTaxHsuFl.Down; TAN_RM = ""; JIGYOU_RM = "";
                Bd = new List<gtypSirBd>();
            }

            /// <summary>ボディの一覧も別にした写し</summary>
            public gtypSirHd Clone()
            {
                // Struct assignment copies every field, and strings are immutable, so only Bd
                // needs a list of its own.
                gtypSirHd c = this;
                // Body elements are structs, so the new list holds copies and editing a line in
                // the clone leaves the original's lines as they were; a null Bd becomes an empty
                // list.
                c.Bd = Bd == null ? new List<gtypSirBd>() : new List<gtypSirBd>(Bd);
                return c;
            }
        }

        /// <summary>仕入伝票ボディ</summary>
        public struct gtypSirBd
        {
            public enmKouSiji KousinSiji;
            public int MEI_SEQ;
            public int LINE_NO;
            public string DENKU_CD;
            public string DENKU_RM;
            public string HIN_CD;
            public string HIN_NM1;
            public string KIKAKU;
            public string HIN_SYU_CD;
            public string LOT_NO;
            public int LOT_RENBAN;
            public decimal SUR;
            public decimal JUR;
            public decimal TANKA;
            public decimal KIN;
            public decimal ZEIOFF;
            public string KAZEI_CD;
            public int ZEIRIT;
            public decimal ZEI;
            public decimal IKKATUZEI;
            public decimal KAIK_IKKATUZEI;
            public decimal MIHA_IKKATUZEI;
            /// <summary>配賦された関税・諸経費と、それを含めた単価</summary>
            public decimal HAIFU_KIN_KANZEI;
            public decimal HAIFU_KIN_SYOKEIHI;
            public decimal HAIFU_TANKA;
            public string INPMAN;
            public int CNTER;

            public void Initialize()
            {
                // Assigning a fresh struct zeroes every number and sets every string to null, and
                // the next lines then put empty strings into the text fields so none of them
                // reaches a parameter as null.
                this = new gtypSirBd();
                KousinSiji = enmKouSiji.Skip;
                DENKU_CD = ""; DENKU_RM = ""; HIN_CD = ""; HIN_NM1 = ""; KIKAKU = ""; HIN_SYU_CD = ""; LOT_NO = ""; KAZEI_CD = ""; INPMAN = "";
            }
        }

        public CLS_D31_Sir(Com01 PI_Com01)
        {
            m_Com01 = CheckCom01(PI_Com01);
            // m_Joken starts with zero numbers and empty slip-number text, so a fresh instance
            // lists every slip with no conditions.
            m_Joken.Initialize();
        }

        #region "読み込み"

        /// <summary>
        /// Each LEFT JOIN keeps the header row even when the supplier, staff or office master row
        /// is missing; ISNULL then gives empty names and flag 0. The supplier's rounding flags come
        /// back under the SIR_ aliases that ToHd reads. The text ends with a space so callers can
        /// append AND clauses.
        /// </summary>
        private const string C_SQL_HD =
            "SELECT D31.*, ISNULL(SK.SIRSK_RM, '') AS SIRSK_RM, ISNULL(SK.KNG_HSU_FL, 0) AS SIR_KNG_HSU_FL, ISNULL(SK.TAX_HSU_FL, 0) AS SIR_TAX_HSU_FL, " +
            " ISNULL(TN.TAN_RM, '') AS TAN_RM, ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM " +
            "FROM D31_SIR_HD AS D31 " +
            " LEFT JOIN M42_SIRSK AS SK ON SK.SIRSK_CD = D31.SIRSK_CD AND SK.KAISYA_CD = D31.KAISYA_CD " +
            " LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = D31.TAN_CD AND TN.KAISYA_CD = D31.KAISYA_CD " +
            " LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = D31.JIGYOU_CD AND JG.KAISYA_CD = D31.KAISYA_CD " +
            "WHERE D31.KAISYA_CD = @KAISYA_CD ";

        /// <summary>データNo PI_DataNo の伝票（PI_HdOnly ならヘッダだけ）。0、15、-255（PO_ErrMsg）。</summary>
        public int GetOneDenpyo(int PI_DataNo, ref gtypSirHd PO_HdStruct, ref string PO_ErrMsg, bool PI_HdOnly)
        {
            // ReadDenpyo fills this list, so a single slip still goes through the list-based
            // reader.
            List<gtypSirHd> lst = new List<gtypSirHd>();
            int ret = ReadDenpyo(C_SQL_HD + "AND D31.DATA_NO = @DATA_NO", new List<SqlParameter> { new SqlParameter("@DATA_NO", PI_DataNo) },
                                 ref lst, ref PO_ErrMsg, PI_HdOnly);
            if (ret == 0)
            {
                // Reached only on 0. If several rows matched, only the first is handed back, and
                // on 15 or -255 PO_HdStruct keeps whatever the caller passed in.
                PO_HdStruct = lst[0];
            }
            return ret;
        }

        /// <summary>m_Joken に合う伝票の一覧（伝票No、データNo の順）。0、15、-255（PO_ErrMsg）。</summary>
        public int GetDenpyoLst(ref List<gtypSirHd> PO_HdList, ref string PO_ErrMsg, bool PI_HdOnly)
        {
            // Each condition below ends with a space so the next one or the ORDER BY can follow
            // directly.
            string sql = C_SQL_HD;
            List<SqlParameter> prms = new List<SqlParameter>();
            if (m_Joken.DataNo_Fr != 0) { sql += "AND D31.DATA_NO >= @DATA_NO_FR "; prms.Add(new SqlParameter("@DATA_NO_FR", m_Joken.DataNo_Fr)); }
            if (m_Joken.DataNo_To != 0) { sql += "AND D31.DATA_NO <= @DATA_NO_TO "; prms.Add(new SqlParameter("@DATA_NO_TO", m_Joken.DataNo_To)); }
            // A null value, or one that is blank after trimming, adds no condition. The text is
            // converted with Convert.ToInt32 here, outside ReadDenpyo's try block, so non-numeric
            // text such as "12A" throws to the caller instead of returning -255.
            if ((m_Joken.DenNo_Fr ?? "").Trim() != "") { sql += "AND D31.DEN_NO >= @DEN_NO_FR "; prms.Add(new SqlParameter("@DEN_NO_FR", Convert.ToInt32(m_Joken.DenNo_Fr.Trim()))); }
            if ((m_Joken.DenNo_To ?? "").Trim() != "") { sql += "AND D31.DEN_NO <= @DEN_NO_TO "; prms.Add(new SqlParameter("@DEN_NO_TO", Convert.ToInt32(m_Joken.DenNo_To.Trim()))); }
            // The caller's list is replaced, not appended to, so rows from an earlier call do not
            // remain.
            PO_HdList = new List<gtypSirHd>();
            return ReadDenpyo(sql + "ORDER BY D31.DEN_NO, D31.DATA_NO", prms, ref PO_HdList, ref PO_ErrMsg, PI_HdOnly);
        }

        private int ReadDenpyo(string PI_Sql, List<SqlParameter> PI_Prms, ref List<gtypSirHd> PO_List, ref string PO_ErrMsg, bool PI_HdOnly)
        {
            PO_ErrMsg = "";
            try
            {
                // The cast gives the conditional operator a delegate type to match null; with
                // PI_HdOnly the null body reader means no body query is run. Any exception becomes
                // -255 with its text in PO_ErrMsg.
                return ReadList(m_Com01, PI_Sql, PI_Prms, "仕入データヘッダ", ToHd, PI_HdOnly ? null : (ReadBody<gtypSirHd>)ReadBd, PO_List, ref PO_ErrMsg);
            }
            catch (Exception ex)
            {
                PO_ErrMsg = ErrText(ex);
                return -255;
            }
        }

        private static gtypSirHd ToHd(DataRow r)
        {
            gtypSirHd hd = new gtypSirHd();
            // Initialize runs first so Bd is an empty list before ReadBd appends lines to it.
            hd.Initialize();
            Fill(r, ref hd);
            // The rounding flags are taken from the supplier master aliases, not from D31 columns;
            // a missing supplier gives 0 through ISNULL.
            hd.KNG_HSU_FL = (FKDef.genmKngHsuFl)Int(r, "SIR_KNG_HSU_FL"); hd.TAX_HSU_FL = (FKDef.genmTaxHsuFl)Int(r, "SIR_TAX_HSU_FL");
            return hd;
        }

        /// <summary>伝票のボディ（行No、明細Seq の順）を PO_Hd.Bd に読む</summary>
        private int ReadBd(ref gtypSirHd PO_Hd, ref string PO_ErrMsg)
        {
            DataSet ds;
            // Lines come ordered by LINE_NO, then MEI_SEQ, so Bd follows display order. The
            // parameters from Key must supply the @DATA_NO and @KAISYA_CD that the WHERE clause
            // names.
            if (Read(m_Com01,
                "SELECT D32.*, ISNULL(DK.DENKU_RM, '') AS DENKU_RM FROM D32_SIR_BD AS D32 " +
                "LEFT JOIN C06_DENKU AS DK ON DK.DENKU_CD = D32.DENKU_CD AND DK.KAISYA_CD = D32.KAISYA_CD " +
                "WHERE D32.DATA_NO = @DATA_NO AND D32.KAISYA_CD = @KAISYA_CD ORDER BY D32.LINE_NO, D32.MEI_SEQ", out ds, "仕入データボディ", ref PO_ErrMsg,
                Key(PO_Hd.DATA_NO).ToArray()) == -255)
            {
                return -255;
            }
            // Lines are appended to the existing Bd, which ToHd left empty.
            foreach (DataRow r in ds.Tables[0].Rows)
            {
                gtypSirBd b = new gtypSirBd();
                b.Initialize();
                Fill(r, ref b);
                PO_Hd.Bd.Add(b);
            }
            return 0;
        }

        #endregion

        #region "書き込み"

        /// <summary>
        /// 伝票の一覧を、各伝票の更新指示の通りに書く（Add：採番して登録、Upd：更新、Del：削除）。PI_CanCommit なら
        /// 全部を一つのトランザクションで。登録した伝票の番号は一覧に戻し、PO_DenNoMsg に知らせる。
        /// 0、-100、-150、-255（PO_ErrMsg）。PO_SaiWrnMsg は採番の残りが少ないときの警告。
        /// </summary>
        public int WriteFromList(ref List<gtypSirHd> PI_HdList, string PI_MntYmd, bool PI_CanCommit, ref string PO_ErrMsg, ref string PO_DenNoMsg, ref string PO_SaiWrnMsg)
        {
            PO_ErrMsg = "";
            PO_DenNoMsg = "";
            PO_SaiWrnMsg = "";
            // Tracks whether this call owns an open transaction. The finally block rolls back
            // whenever it is still true, which covers every early return and every exception after
            // BeginTrans.
            bool inTrans = false;
            try
            {
                // Without PI_CanCommit no transaction is begun or ended here, and the writes
                // simply go through m_Com01.
                if (PI_CanCommit)
                {
                    if (m_Com01.BeginTrans() != Com01Def.Com01Err.Ok)
                    {
                        PO_ErrMsg = "トランザクションの開始に失敗しました。" + "\r\n" + m_Com01.ErrMsg;
                        return -255;
                    }
                    inTrans = true;
                }
                for (int i = 0; i < PI_HdList.Count; i++)
                {
                    // hd is a copy of the list entry. The Add and Upd paths change it by ref (new
                    // numbers, an advanced counter), and it is stored back only after its write
                    // succeeds.
                    gtypSirHd hd = PI_HdList[i];
                    int ret = 0;
                    // Skip, or any value not listed, leaves ret at 0, so the entry is stored back
                    // unchanged.
                    switch (hd.KousinSiji)
                    {
                        case enmKouSiji.Add: ret = InsertOneDenpyo(ref hd, PI_MntYmd, ref PO_ErrMsg, ref PO_DenNoMsg, ref PO_SaiWrnMsg); break;
                        case enmKouSiji.Upd: ret = UpdateOneDenpyo(ref hd, PI_MntYmd, ref PO_ErrMsg); break;
                        case enmKouSiji.Del: ret = DeleteOneDenpyo(hd, ref PO_ErrMsg); break;
                    }
                    if (ret != 0)
                    {
                        // The first failing slip stops the loop. The message naming a registered
                        // slip number is cleared because, under a transaction, the finally block
                        // rolls that insert back.
                        PO_DenNoMsg = "";
                        return ret;
                    }
                    PI_HdList[i] = hd;
                }
                if (inTrans)
                {
                    // Cleared before Commit so that a failed commit is not followed by a rollback
                    // in finally.
                    inTrans = false;
                    if (m_Com01.Commit() != Com01Def.Com01Err.Ok)
                    {
                        PO_ErrMsg = "仕入データの書き込みの確定に失敗しました。" + "\r\n" + m_Com01.ErrMsg;
                        PO_DenNoMsg = "";
                        return -255;
                    }
                }
                return 0;
            }
            catch (Exception ex)
            {
                PO_ErrMsg = ErrText(ex);
                PO_DenNoMsg = "";
                return -255;
            }
            finally
            {
                if (inTrans)
                {
                    m_Com01.RollBack();
                }
            }
        }

        /// <summary>採番（仕入 "1"）して、ヘッダとボディを登録する</summary>
        private int InsertOneDenpyo(ref gtypSirHd PI_Hd, string PI_MntYmd, ref string PO_ErrMsg, ref string PO_DenNoMsg, ref string PO_SaiWrnMsg)
        {
            FK01.typSaiban sai = new FK01.typSaiban();
            // Numbering class "1" is purchase according to the method summary. Any nonzero result
            // returns -255 with whatever message the numbering call placed in PO_ErrMsg.
            if (FK01.FK01_GetSaiban(true, "1", PI_Hd.DEN_YMD, ref sai.SAIBANHOU, ref sai.DATA_NO, ref sai.DEN_NO, ref PO_ErrMsg, ref sai.MIN_NO, ref sai.MAX_NO) != 0)
            {
                return -255;
            }
            PI_Hd.KAISYA_CD = FK01.gstrKaiCd;
            PI_Hd.DATA_NO = sai.DATA_NO;
            // When numbering is by input (Nyuryoku), the slip number typed by the user is kept and
            // only DATA_NO comes from numbering.
            if (sai.SAIBANHOU != FKDef.genmSaibanHou.Nyuryoku)
            {
                PI_Hd.DEN_NO = sai.DEN_NO;
            }
            // A new row starts its update counter at 0, which later Upd and Del calls compare
            // against.
            PI_Hd.CNTER = 0;
            List<SqlParameter> hv = HdValues(PI_Hd, PI_MntYmd);
            if (Exec(InsertSql("D31_SIR_HD", hv), ref PO_ErrMsg, hv) != 0)
            {
                return -255;
            }
            for (int i = 0; i < PI_Hd.Bd.Count; i++)
            {
                gtypSirBd b = PI_Hd.Bd[i];
                // Lines marked Skip or Del are not inserted on a new slip; Add and Upd lines both
                // are.
                if (b.KousinSiji == enmKouSiji.Skip || b.KousinSiji == enmKouSiji.Del)
                {
                    continue;
                }
                // Stored back into Bd so the returned list shows counter 0 for every inserted
                // line.
                b.CNTER = 0;
                PI_Hd.Bd[i] = b;
                List<SqlParameter> bv = BdValues(PI_Hd, b, PI_MntYmd);
                if (Exec(InsertSql("D32_SIR_BD", bv), ref PO_ErrMsg, bv) != 0)
                {
                    return -255;
                }
            }
            // Assigned, not appended, so when one list holds several Add slips only the last slip
            // number remains in the message.
            PO_DenNoMsg = "登録した伝票Noは" + "\r\n" + "[" + PI_Hd.DEN_NO + "]です。";
            // MAX_NO 0 turns the warning off. Example: MAX_NO 999999 and DATA_NO 960000 leave
            // 39999, which is below 50000, so the warning shows "39,999".
            if (sai.MAX_NO != 0 && sai.MAX_NO - sai.DATA_NO < 50000)
            {
                PO_SaiWrnMsg = "*** 警告 ***" + "\r\n\r\n" + "伝票分類＝仕入のデータNoが、" + "\r\n" + "あと " + (sai.MAX_NO - sai.DATA_NO).ToString("#,##0") +
                               " 件で採番範囲の上限に達します。" + "\r\n\r\n" + "システム担当者に連絡して下さい。";
            }
            return 0;
        }

        /// <summary>更新カウンタを確かめてヘッダを更新し、ボディを明細ごとの更新指示（Add・Upd・Del）の通りに書く</summary>
        private int UpdateOneDenpyo(ref gtypSirHd PI_Hd, string PI_MntYmd, ref string PO_ErrMsg)
        {
            // -100 or -150 from the lock is returned as is, so WriteFromList passes those
            // other-user cases on to its caller.
            int ret = Lock_D31_SIR_HD(PI_Hd.DATA_NO, PI_Hd.CNTER, ref PO_ErrMsg);
            if (ret != 0)
            {
                return ret;
            }
            // The values include the counter as read, before the increment at the end of this
            // method.
            List<SqlParameter> hv = HdValues(PI_Hd, PI_MntYmd);
            if (Exec(UpdateSql("D31_SIR_HD", hv, "DATA_NO = @DATA_NO AND KAISYA_CD = @KAISYA_CD", "TRK_YMD", false), ref PO_ErrMsg, hv) != 0)
            {
                return -255;
            }
            for (int i = 0; i < PI_Hd.Bd.Count; i++)
            {
                gtypSirBd b = PI_Hd.Bd[i];
                // Built for every line, though only Add and Upd use it; Skip lines fall through
                // the switch without a write.
                List<SqlParameter> bv = BdValues(PI_Hd, b, PI_MntYmd);
                switch (b.KousinSiji)
                {
                    case enmKouSiji.Add:
                        // An added line is inserted with the MEI_SEQ the caller set, so it must
                        // not clash with an existing line of the same slip.
                        if (Exec(InsertSql("D32_SIR_BD", bv), ref PO_ErrMsg, bv) != 0) return -255;
                        break;
                    case enmKouSiji.Upd:
                        if (Exec(UpdateSql("D32_SIR_BD", bv, "DATA_NO = @DATA_NO AND MEI_SEQ = @MEI_SEQ AND KAISYA_CD = @KAISYA_CD", "TRK_YMD", true), ref PO_ErrMsg, bv) != 0) return -255;
                        break;
                    case enmKouSiji.Del:
                        // Deleting a line needs only the slip key plus its MEI_SEQ.
                        List<SqlParameter> dv = Key(PI_Hd.DATA_NO);
                        dv.Add(new SqlParameter("@MEI_SEQ", b.MEI_SEQ));
                        if (Exec("DELETE FROM D32_SIR_BD WHERE DATA_NO = @DATA_NO AND MEI_SEQ = @MEI_SEQ AND KAISYA_CD = @KAISYA_CD", ref PO_ErrMsg, dv) != 0) return -255;
                        break;
                }
            }
            // Brings the in-memory counter in line with the one the lock advanced, so the struct
            // stored back into the list can be updated again without a -100.
            PI_Hd.CNTER++;
            return 0;
        }

        /// <summary>更新カウンタを確かめてボディとヘッダを削除する</summary>
        private int DeleteOneDenpyo(gtypSirHd PI_Hd, ref string PO_ErrMsg)
        {
            // PI_Hd is taken by value, so nothing here changes the list entry.
            int ret = Lock_D31_SIR_HD(PI_Hd.DATA_NO, PI_Hd.CNTER, ref PO_ErrMsg);
            if (ret != 0)
            {
                return ret;
            }
            // Body rows go first, then the header, and the header delete's result is returned as
            // it stands.
            if (Exec("DELETE FROM D32_SIR_BD WHERE DATA_NO = @DATA_NO AND KAISYA_CD = @KAISYA_CD", ref PO_ErrMsg, Key(PI_Hd.DATA_NO)) != 0)
            {
                return -255;
            }
            return Exec("DELETE FROM D31_SIR_HD WHERE DATA_NO = @DATA_NO AND KAISYA_CD = @KAISYA_CD", ref PO_ErrMsg, Key(PI_Hd.DATA_NO));
        }

        /// <summary>ヘッダを WITH (UPDLOCK) で読み、更新カウンタを確かめて 1 進める。0、-100、-150、-255。</summary>
        private int Lock_D31_SIR_HD(int PI_DataNo, int PI_OldCnter, ref string PO_ErrMsg)
        {
            // Passes the table name, the counter as read and message text naming the data number
            // to the shared lock helper.
            return LockHd(m_Com01, "D31_SIR_HD", PI_DataNo, PI_OldCnter, "仕入データ", "\r\n" + "(仕入データヘッダ　データNo[" + PI_DataNo + "])", ref PO_ErrMsg);
        }

        /// <summary>
        /// TRK_YMD, MNT_YMD and CHG_YMD are all written from the same PI_MntYmd.
        /// </summary>
        private const string C_HD_COLS = "KAISYA_CD, DATA_NO, DEN_NO, SETL_YMD, MON_SIMYMD, DEN_YMD, HAIT_YMD, SIME_YMD, SIHSK_CD, SIRSK_CD, SIRSK_NM1, " +
            "SIRSK_NM2, GENKAKE_FL, TAX_PROC_FL, KEIJO_FL, TENSO_FL, SIH_FL, DEN_FL, TAN_CD, BUKA_CD, JIGYOU_CD, TEKI_CD, TEKI_NM1, TEKI_NM2, MEMO, " +
            "SIR_DEN_TYPE_FL, SIR_DATA_NO, SIR_DEN_NO, HAIFU_MEI_SEQ, HAIFU_MEI_KANZEI, HAIFU_MEI_KEIHI, HAIFU_SUMI_FL, TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER";
        private const string C_BD_COLS = "KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, KIKAKU, HIN_SYU_CD, LOT_NO, LOT_RENBAN, SUR, JUR, " +
            "TANKA, KIN, ZEIOFF, KAZEI_CD, ZEIRIT, ZEI, IKKATUZEI, KAIK_IKKATUZEI, MIHA_IKKATUZEI, HAIFU_KIN_KANZEI, HAIFU_KIN_SYOKEIHI, HAIFU_TANKA, " +
            "TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER";

        private static List<SqlParameter> HdValues(gtypSirHd h, string PI_MntYmd)
        {
            // Values are listed in the same order as C_HD_COLS, 37 of each, so a new column needs
            // its value at the same position; enum flags go in as int.
            object[] v = { h.KAISYA_CD, h.DATA_NO, h.DEN_NO, h.SETL_YMD, h.MON_SIMYMD, h.DEN_YMD, h.HAIT_YMD, h.SIME_YMD, h.SIHSK_CD, h.SIRSK_CD,
                           h.SIRSK_NM1, h.SIRSK_NM2, (int)h.GENKAKE_FL, (int)h.TAX_PROC_FL, (int)h.KEIJO_FL, (int)h.TENSO_FL, h.SIH_FL, h.DEN_FL,
                           h.TAN_CD, h.BUKA_CD, h.JIGYOU_CD, h.TEKI_CD, h.TEKI_NM1, h.TEKI_NM2, h.MEMO, (int)h.SIR_DEN_TYPE_FL, h.SIR_DATA_NO,
                           h.SIR_DEN_NO, h.HAIFU_MEI_SEQ, h.HAIFU_MEI_KANZEI, h.HAIFU_MEI_KEIHI, h.HAIFU_SUMI_FL, ToDate(PI_MntYmd),
                           ToDate(PI_MntYmd), ToDate(PI_MntYmd), h.INPMAN, h.CNTER };
            return Values(C_HD_COLS, v);
        }

        private static List<SqlParameter> BdValues(gtypSirHd h, gtypSirBd b, string PI_MntYmd)
        {
            // Company code and DATA_NO come from the header, so body rows follow a newly numbered
            // header. CNTER is always written as 0, and DENKU_RM, which is read from the join, is
            // not written.
            object[] v = { h.KAISYA_CD, h.DATA_NO, b.MEI_SEQ, b.LINE_NO, b.DENKU_CD, b.HIN_CD, b.HIN_NM1, b.KIKAKU, b.HIN_SYU_CD, b.LOT_NO,
                           b.LOT_RENBAN, b.SUR, b.JUR, b.TANKA, b.KIN, b.ZEIOFF, b.KAZEI_CD, b.ZEIRIT, b.ZEI, b.IKKATUZEI, b.KAIK_IKKATUZEI,
                           b.MIHA_IKKATUZEI, b.HAIFU_KIN_KANZEI, b.HAIFU_KIN_SYOKEIHI, b.HAIFU_TANKA, ToDate(PI_MntYmd), ToDate(PI_MntYmd),
                           ToDate(PI_MntYmd), b.INPMAN, 0 };
            return Values(C_BD_COLS, v);
        }

        private int Exec(string PI_Sql, ref string PO_ErrMsg, List<SqlParameter> PI_Params)
        {
            // Fixes the label passed with every write in this class.
            return DenRow.Exec(m_Com01, PI_Sql, "仕入データ", ref PO_ErrMsg, PI_Params);
        }

        #endregion
    }
}

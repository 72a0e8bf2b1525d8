/*
 * Wraps the receipt slip search in static calls that share one form reference and one result
 * record. ShowSansyo resets m_SansyoInfo, packs the creation settings into a factory, and passes
 * the kept form, factory, owner and a selection test to FK03Sansyo.ShowKept. The picked slips are
 * read back from m_SansyoInfo after that call, so whatever records a pick must write there between
 * the reset and the return. EndSansyo raises LetFormClose through FK03Sansyo.EndKept, and
 * SetToStruct turns one result row into a gtypFK03Nyk.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 入金伝票検索: opens the receipt slip search FRM_FK03_NYK for a calling screen and hands
    /// back the slips picked there. The form is kept between calls; EndSansyo closes it.
    /// </summary>
    public static class FK03Nyk
    {
        private const string C_MODULE_NAME = "FK03Nyk";

        /// <summary>
        /// The form is created with one of these values in Default_LogData.
        /// </summary>
        public enum genmFK03NykInitialCond_LogData
        {
            OutOfUse = 0,   // 運用外
            Include = 1,    // 含む
            Declude = 2     // 含まない
        }

        /// <summary>Read only when the form is created.</summary>
        public struct gtypFK03NykInitialCond
        {
            public bool CanMultiSelect;
            public genmFK03NykInitialCond_LogData Default_LogData;
        }

        /// <summary>One receipt slip header with its names, as the search reads it.</summary>
        public struct gtypFK03Nyk
        {
            public string KAISYA_CD;
            public int DATA_NO;
            public string SETL_YMD;
            public string MON_SIMYMD;
            public string DEN_YMD;
            public int DEN_NO;
            public string SEQSK_CD;
            public string TOKSK_CD;
            public string TAN_CD;
            public string BUKA_CD;
            public string JIGYOU_CD;
            public string SIME_YMD;
            public int NYUDEN_SYU_FL;
            public string TEKI_CD;
            public string TEKI_NM1;
            public string TEKI_NM2;
            public int CHECK_FL;
            public int DENH_FL;
            public int TENSO_FL;
            public int SEIQ_FL;
            public decimal TOTAL_KIN;
            public string TRK_YMD;
            public string MNT_YMD;
            public string CHG_YMD;
            public string INPMAN;
            public int CNTER;
            public decimal DENPYO_KIN;
            public int LINE_CNT;
            public FKDef.genmLogKbn LOG_FL;
            public string TOKSK_NM1;
            public string TOKSK_NM2;
            public string TOKSK_RM;
            public string NYUKIN_GRP_KBN;
            public string TAN_RM;
            public string JIGYOU_RM;
            public string INPMAN_RM;
        }

        /// <summary>
        /// Result record shared by the static calls; ShowSansyo resets it at the start of each
        /// search.
        /// </summary>
        public struct gtypFK03NykInfo
        {
            public List<gtypFK03Nyk> SelLst;
            public bool IsSelected;
            public bool LetFormClose;

            public void Initialize()
            {
                // A new list each time: a list already handed to a caller keeps its slips.
                SelLst = new List<gtypFK03Nyk>();
                IsSelected = false;
                LetFormClose = false;
            }
        }

        /// <summary>
        /// Static, so every caller in the process shares this single form instance.
        /// </summary>
        public static FRM_FK03_NYK m_SansyoForm;
        /// <summary>
        /// A static field rather than a property, so Initialize and the lambdas below change this
        /// stored struct in place and not a copy.
        /// </summary>
        public static gtypFK03NykInfo m_SansyoInfo;

        /// <summary>
        /// Shows the search modally. Returns 0 when slips were picked (PO_SelLst holds them), 100
        /// when the form was closed without a pick, -255 on an error.
        /// </summary>
        public static int ShowSansyo(ref Form PI_OwnerForm, ref List<gtypFK03Nyk> PO_SelLst,
                                     bool PI_CanMultiSelect = false,
                                     genmFK03NykInitialCond_LogData PI_InitialCond_LogData = genmFK03NykInitialCond_LogData.OutOfUse)
        {
            // Empties the caller's list in place, so any non-zero return leaves it empty; a null
            // list throws here.
            PO_SelLst.Clear();
            // Must run before the form is shown, or IsSelected left true by an earlier pick would
            // count as a pick now.
            m_SansyoInfo.Initialize();
            var cond = new gtypFK03NykInitialCond { CanMultiSelect = PI_CanMultiSelect, Default_LogData = PI_InitialCond_LogData };
            // The selection lambda reads m_SansyoInfo.IsSelected each time it is invoked, so it
            // sees changes made while the form is open.
            int intRtn = FK03Sansyo.ShowKept(ref m_SansyoForm, () => new FRM_FK03_NYK(cond), PI_OwnerForm, () => m_SansyoInfo.IsSelected, C_MODULE_NAME);
            if (intRtn == 0)
            {
                // Hands over the reference rather than a copy, so the caller and m_SansyoInfo hold
                // the same list until the next Initialize.
                PO_SelLst = m_SansyoInfo.SelLst;
            }
            return intRtn;
        }

        /// <summary>Closes the kept form; the next ShowSansyo builds a new one.</summary>
        public static void EndSansyo()
        {
            // Because the lambda assigns to the static field, the flag change persists in
            // m_SansyoInfo.
            FK03Sansyo.EndKept(ref m_SansyoForm, () => m_SansyoInfo.LetFormClose = true);
        }

        /// <summary>A row of the search into the structure.</summary>
        public static void SetToStruct(ref DataRow PI_dr, ref gtypFK03Nyk PO_Struct)
        {
            // A ref parameter cannot be captured by a lambda, so the row is first copied into a
            // local.
            DataRow r = PI_dr;
            // A DBNull value becomes an empty string here, and trailing padding is removed, for
            // example "A01  " becomes "A01".
            Func<string, string> s = c => Convert.ToString(r[c]).Trim();
            // The '/' and ':' in the pattern are culture-dependent separators, so InvariantInfo
            // keeps them literal; a DBNull in these columns throws InvalidCastException.
            Func<string, string> d = c => Convert.ToDateTime(r[c]).ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo);
            // Builds a new struct, so every field is overwritten. The integer and decimal
            // conversions throw on DBNull. LOG_FL is a plain cast, so an integer that matches no
            // member is stored unchanged.
            PO_Struct = new gtypFK03Nyk
            {
                KAISYA_CD = s("KAISYA_CD"),
                DATA_NO = Convert.ToInt32(r["DATA_NO"]),
                SETL_YMD = s("SETL_YMD"),
                MON_SIMYMD = s("MON_SIMYMD"),
                DEN_YMD = s("DEN_YMD"),
                DEN_NO = Convert.ToInt32(r["DEN_NO"]),
                SEQSK_CD = s("SEQSK_CD"),
                TOKSK_CD = s("TOKSK_CD"),
                TAN_CD = s("TAN_CD"),
                BUKA_CD = s("BUKA_CD"),
                JIGYOU_CD = s("JIGYOU_CD"),
                SIME_YMD = s("SIME_YMD"),
                NYUDEN_SYU_FL = Convert.ToInt32(r["NYUDEN_SYU_FL"]),
                TEKI_CD = s("TEKI_CD"),
                TEKI_NM1 = s("TEKI_NM1"),
                TEKI_NM2 = s("TEKI_NM2"),
                CHECK_FL = Convert.ToInt32(r["CHECK_FL"]),
                DENH_FL = Convert.ToInt32(r["DENH_FL"]),
                TENSO_FL = Convert.ToInt32(r["TENSO_FL"]),
                SEIQ_FL = Convert.ToInt32(r["SEIQ_FL"]),
                TOTAL_KIN = Convert.ToDecimal(r["TOTAL_KIN"]),
                TRK_YMD = d("TRK_YMD"),
                MNT_YMD = d("MNT_YMD"),
                CHG_YMD = d("CHG_YMD"),
                INPMAN = s("INPMAN"),
                CNTER = Convert.ToInt32(r["CNTER"]),
                DENPYO_KIN = Convert.ToDecimal(r["DENPYO_KIN"]),
                LINE_CNT = Convert.ToInt32(r["LINE_CNT"]),
                LOG_FL = (FKDef.genmLogKbn)Convert.ToInt32(r["LOG_FL"]),
                TOKSK_NM1 = s("TOKSK_NM1"),
                TOKSK_NM2 = s("TOKSK_NM2"),
                TOKSK_RM = s("TOKSK_RM"),
                NYUKIN_GRP_KBN = s("NYUKIN_GRP_KBN"),
                TAN_RM = s("TAN_RM"),
                JIGYOU_RM = s("JIGYOU_RM"),
                INPMAN_RM = s("INPMAN_RM")
            };
        }
    }
}

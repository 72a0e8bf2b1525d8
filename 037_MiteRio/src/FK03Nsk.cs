/*
 * Keeps one lookup form and one result record in static fields, shared by the calling screen and
 * the form. ShowSansyo clears the caller's list and resets m_SansyoInfo. It then hands
 * FK03Sansyo.ShowKept a factory for a new form and a check on IsSelected, and on 0 gives the
 * caller the list the form filled. The form's SelectData fills m_SansyoInfo.SelLst through
 * SetToStruct and sets IsSelected before it closes. EndSansyo passes EndKept a callback that sets
 * LetFormClose, which the form reads through IFK03Sansyo.LetFormClose.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 入出庫伝票検索: opens the stock in/out slip search FRM_FK03_NSK for a calling screen and hands
    /// back the slips picked there. The form is kept between calls; EndSansyo closes it.
    /// </summary>
    public static class FK03Nsk
    {
        /// <summary>
        /// Passed to FK03Sansyo.ShowKept as this module's name.
        /// </summary>
        private const string C_MODULE_NAME = "FK03Nsk";

        /// <summary>
        /// The form's constructor turns this into two flags for Start: OutOfUse gives (false,
        /// false), Include gives (true, true) and Declude gives (true, false).
        /// </summary>
        public enum genmFK03NskInitialCond_LogData
        {
            OutOfUse = 0,   // 運用外
            Include = 1,    // 含む
            Declude = 2     // 含まない
        }

        /// <summary>Read only when the form is created.</summary>
        public struct gtypFK03NskInitialCond
        {
            public bool CanMultiSelect;
            public genmFK03NskInitialCond_LogData Default_LogData;
        }

        /// <summary>One stock in/out slip header with its names, as the search reads it.</summary>
        public struct gtypFK03Nsk
        {
            public string KAISYA_CD;
            public int DATA_NO;
            /// <summary>
            /// These date columns are kept as trimmed text as read, unlike TRK_YMD, MNT_YMD and
            /// CHG_YMD, which SetToStruct parses and reformats.
            /// </summary>
            public string SETL_YMD;
            public string MON_SIMYMD;
            public string DEN_YMD;
            public string OUT_YMD;
            public string IN_YMD;
            public int DEN_NO;
            public string DENKU_CD;
            public string SYUSOUKO_CD;
            public string NYUSOUKO_CD;
            public string IDOSOUKO_CD;
            public string TAN_CD;
            public string BUKA_CD;
            public string JIGYOU_CD;
            public string TEKI_CD;
            public string TEKI_NM1;
            public string TEKI_NM2;
            public int SYOUNIN;
            public int CHECK_FL;
            public int DENH_FL;
            public int LINE_CNT;
            public decimal DENPYO_KIN;
            public string TRK_YMD;
            public string MNT_YMD;
            public string CHG_YMD;
            public string INPMAN;
            public int CNTER;
            /// <summary>
            /// Cast straight from the row's integer value.
            /// </summary>
            public FKDef.genmLogKbn LOG_FL;
            public string DENKU_RM;
            public string NYUSOUKO_RM;
            public string NYUSOUKO_JIGYOU_CD;
            public string SYUSOUKO_RM;
            public string SYUSOUKO_JIGYOU_CD;
            public string IDOSOUKO_RM;
            public string TAN_RM;
            public string JIGYOU_RM;
            public string INPMAN_RM;
        }

        public struct gtypFK03NskInfo
        {
            public List<gtypFK03Nsk> SelLst;
            /// <summary>
            /// Set only by the form's SelectData; ShowSansyo passes ShowKept a lambda that reads
            /// it.
            /// </summary>
            public bool IsSelected;
            /// <summary>
            /// Set by EndSansyo's callback and read by the form through IFK03Sansyo.LetFormClose.
            /// </summary>
            public bool LetFormClose;

            public void Initialize()
            {
                // A new list each time: a list already handed to a caller keeps its slips.
                SelLst = new List<gtypFK03Nsk>();
                IsSelected = false;
                LetFormClose = false;
            }
        }

        /// <summary>
        /// Passed by ref to ShowKept and EndKept, so both can assign the stored form.
        /// </summary>
        public static FRM_FK03_NSK m_SansyoForm;
        /// <summary>
        /// A struct in a static field: the lambdas and the form read and write the field itself, so
        /// copying it into a local would lose the form's updates.
        /// </summary>
        public static gtypFK03NskInfo m_SansyoInfo;

        /// <summary>
        /// Shows the search modally. Returns 0 when slips were picked (PO_SelLst holds them), 100
        /// when the form was closed without a pick, -255 on an error.
        /// </summary>
        public static int ShowSansyo(ref Form PI_OwnerForm, ref List<gtypFK03Nsk> PO_SelLst,
                                     bool PI_CanMultiSelect = false,
                                     genmFK03NskInitialCond_LogData PI_InitialCond_LogData = genmFK03NskInitialCond_LogData.OutOfUse)
        {
            // If the caller passes in the list it got last time, this empties that same list;
            // Initialize then gives the form a fresh one.
            PO_SelLst.Clear();
            // Resets IsSelected before showing, so a pick from an earlier call cannot count as a
            // pick now.
            m_SansyoInfo.Initialize();
            var cond = new gtypFK03NskInitialCond { CanMultiSelect = PI_CanMultiSelect, Default_LogData = PI_InitialCond_LogData };
            // The factory runs only when ShowKept needs a new form, and it captures cond as built
            // here.
            int intRtn = FK03Sansyo.ShowKept(ref m_SansyoForm, () => new FRM_FK03_NSK(cond), PI_OwnerForm, () => m_SansyoInfo.IsSelected, C_MODULE_NAME);
            if (intRtn == 0)
            {
                // The caller gets the very list object the form filled, not a copy.
                PO_SelLst = m_SansyoInfo.SelLst;
            }
            return intRtn;
        }

        /// <summary>Closes the kept form; the next ShowSansyo builds a new one.</summary>
        public static void EndSansyo()
        {
            FK03Sansyo.EndKept(ref m_SansyoForm, () => m_SansyoInfo.LetFormClose = true);
        }

        /// <summary>A row of the search into the structure.</summary>
        public static void SetToStruct(ref DataRow PI_dr, ref gtypFK03Nsk PO_Struct)
        {
            // Lambdas cannot capture a ref parameter, so the row is copied to a local first.
            DataRow r = PI_dr;
            // Convert.ToString turns DBNull into "", so null text columns become empty strings.
            Func<string, string> s = c => Convert.ToString(r[c]).Trim();
            // Convert.ToDateTime throws on DBNull, so TRK_YMD, MNT_YMD and CHG_YMD must be
            // non-null; the result has seconds and uses invariant format info.
            Func<string, string> d = c => Convert.ToDateTime(r[c]).ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo);
            // A new struct replaces PO_Struct entirely, so no field from its earlier value
            // survives.
            PO_Struct = new gtypFK03Nsk
            {
                KAISYA_CD = s("KAISYA_CD"),
                DATA_NO = Convert.ToInt32(r["DATA_NO"]),
                SETL_YMD = s("SETL_YMD"),
                MON_SIMYMD = s("MON_SIMYMD"),
                DEN_YMD = s("DEN_YMD"),
                OUT_YMD = s("OUT_YMD"),
                IN_YMD = s("IN_YMD"),
                DEN_NO = Convert.ToInt32(r["DEN_NO"]),
                DENKU_CD = s("DENKU_CD"),
                SYUSOUKO_CD = s("SYUSOUKO_CD"),
                NYUSOUKO_CD = s("NYUSOUKO_CD"),
                IDOSOUKO_CD = s("IDOSOUKO_CD"),
                TAN_CD = s("TAN_CD"),
                BUKA_CD = s("BUKA_CD"),
                JIGYOU_CD = s("JIGYOU_CD"),
                TEKI_CD = s("TEKI_CD"),
                TEKI_NM1 = s("TEKI_NM1"),
                TEKI_NM2 = s("TEKI_NM2"),
                SYOUNIN = Convert.ToInt32(r["SYOUNIN"]),
                CHECK_FL = Convert.ToInt32(r["CHECK_FL"]),
                DENH_FL = Convert.ToInt32(r["DENH_FL"]),
                LINE_CNT = Convert.ToInt32(r["LINE_CNT"]),
                DENPYO_KIN = Convert.ToDecimal(r["DENPYO_KIN"]),
                TRK_YMD = d("TRK_YMD"),
                MNT_YMD = d("MNT_YMD"),
                CHG_YMD = d("CHG_YMD"),
                INPMAN = s("INPMAN"),
                CNTER = Convert.ToInt32(r["CNTER"]),
                LOG_FL = (FKDef.genmLogKbn)Convert.ToInt32(r["LOG_FL"]),
                DENKU_RM = s("DENKU_RM"),
                NYUSOUKO_RM = s("NYUSOUKO_RM"),
                NYUSOUKO_JIGYOU_CD = s("NYUSOUKO_JIGYOU_CD"),
                SYUSOUKO_RM = s("SYUSOUKO_RM"),
                SYUSOUKO_JIGYOU_CD = s("SYUSOUKO_JIGYOU_CD"),
                IDOSOUKO_RM = s("IDOSOUKO_RM"),
                TAN_RM = s("TAN_RM"),
                JIGYOU_RM = s("JIGYOU_RM"),
                INPMAN_RM = s("INPMAN_RM")
            };
        }
    }
}

/*
 * Starts the sales input program by handing its program ID, message-box title and a factory for
 * the FRM_D11_001 form to MDL_PgStart.PgStart. It also holds the copy settings (F10) in a static
 * field that the copy dialog fills and the copy step reads.
 */
using System;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>
    /// 売上入力（D11）の起動と、複写（F10）の指定内容。
    /// </summary>
    public static class MDL_Main
    {
        public const string C_MSGBOX_TITLE = "売上入力";
        public const string ProgramId = "D11";
        /// <summary>複写の指定：元伝票の値（Old_）と、複写先の新伝票に使う値（New_）</summary>
        public struct typCopySetting
        {
            public string Old_TOKSK_CD;
            public string New_TOKSK_CD;
            public string New_TOKSK_NM1;
            public string New_TOKSK_NM2;
            public FKDef.genmTaxProcFl Old_TAX_PROC_FL;
            public FKDef.genmTaxProcFl New_TAX_PROC_FL;
            public FKDef.genmGenKakeFl Old_GENKAKE_FL;
            public FKDef.genmGenKakeFl New_GENKAKE_FL;
            public string Old_SEQSK_CD;

            /// <summary>
            /// Clears every code and name to an empty string and sets both tax flags to SeiqSoto
            /// and both cash/credit flags to Kake, so a new copy starts from fixed defaults.
            /// </summary>
            public void Initialize()
            {
                Old_TOKSK_CD = "";
                New_TOKSK_CD = "";
                New_TOKSK_NM1 = "";
                New_TOKSK_NM2 = "";
                Old_TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto;
                New_TAX_PROC_FL = FKDef.genmTaxProcFl.SeiqSoto;
                Old_GENKAKE_FL = FKDef.genmGenKakeFl.Kake;
                New_GENKAKE_FL = FKDef.genmGenKakeFl.Kake;
                Old_SEQSK_CD = "";
            }
        }

        /// <summary>複写ダイアログ（FRM_D11_002）が設定し、SubModeCopyAdd_2 が読む</summary>
        public static typCopySetting g_CopySetting;

        /// <summary>
        /// Windows Forms needs a single-threaded apartment on the UI thread.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            MDL_PgStart.PgStart(ProgramId, C_MSGBOX_TITLE, () => new FRM_D11_001());
        }
    }
}

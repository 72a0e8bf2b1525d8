/*
 * Starts the main menu through MDL_PgStart with FncReadLogin as its login step. Once the menu
 * returns, it relaunches the same program for another company if one was chosen. FncReadLogin
 * fills the staff name and the version-file name. ReadC12_PROGRAM loads the program master, with
 * each program's default permission and the logged-in staff's own permission, into
 * MDL_Menu_001.m_dsPg.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Windows.Forms;

namespace MiteRio
{
    /// <summary>メインメニュー（FkHb）の起動と、メニューが使うログイン情報・プログラムマスタ</summary>
    public static partial class MDL_Main
    {
        public const string C_MSGBOX_TITLE = "メインメニュー";

        /// <summary>ログインした担当者の名前</summary>
        public static string m_InpManNm = "";
        /// <summary>版数ファイルの名前（自動更新が更新サーバーの版数ファイルと比べる）</summary>
        public static string m_VerChkFileNm = "";
        /// <summary>自社クラウドのユーザID</summary>
        public static string m_selfUserId = "";
        /// <summary>会社の追加・削除（M02）の権限</summary>
        public static int m_nKyokaKbn_InsKaisya;
        /// <summary>会社登録（FkHb_C01.exe）のパス</summary>
        public static string m_exePath__InsKaisya = "";
        /// <summary>処理会社の選択で選ばれた会社：メニューを閉じた後、その会社で開き直す</summary>
        public static string m_strKaiCdNext = "";

        [STAThread]
        public static void Main()
        {
            MDL_PgStart.PgStart("", C_MSGBOX_TITLE, () => new frmSysMenu(), FncReadLogin);

            // 処理会社を選び直したときは、その会社でメインメニューを起動し直す
            if (m_strKaiCdNext != "")
            {
                // The arguments are company code, staff code, terminal code and terminal name
                // separated by spaces, which is why FncSetTanmatu refuses spaces in the terminal
                // code and name.
                Process.Start(Application.ExecutablePath, m_strKaiCdNext + " " + FK01.gstrInpMan + " " + FK01.gstrTanmatu + " " + FK01.gstrTanmatuName);
            }
        }

        /// <summary>ログインした担当者の名前と版数ファイルの名前。0、または -255 と PO_ErrMsg</summary>
        public static int FncReadLogin(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            DataSet ds = new DataSet();
            // Any result other than Ok counts as failure here, unlike ReadC12_PROGRAM, which fails
            // only on a negative result.
            if (FK01.gcnnMain.ExecuteAdapter("SELECT TAN_NM FROM M29_TANTO WHERE TAN_CD = @TAN_CD AND KAISYA_CD = @KAISYA_CD", ref ds, "",
                new SqlParameter("@TAN_CD", FK01.gstrInpMan), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) != Com01Def.Com01Err.Ok)
            {
                PO_ErrMsg = "担当者（コード：" + FK01.gstrInpMan + "）の情報が読み込めませんでした。" + "\r\n" + FK01.gcnnMain.ErrMsg;
                return -255;
            }
            m_InpManNm = Convert.ToString(ds.Tables[0].Rows[0]["TAN_NM"]).Trim();
            m_VerChkFileNm = "Ver" + Application.ProductVersion + ".txt";
            return 0;
        }

        /// <summary>
        /// プログラムマスタを MDL_Menu_001.m_dsPg に読む：PG_ID（主キー）、PG_NM、KYOKA_KBN（プログラムの既定の権限）、
        /// KYOKA_KBN_Login（ログインした担当者の権限、担当者の権限がなければ -1）。0、または -255 と PO_ErrMsg
        /// </summary>
        public static int ReadC12_PROGRAM(ref string PO_ErrMsg)
        {
            PO_ErrMsg = "";
            DataSet ds = new DataSet();
            // The LEFT JOIN keeps every program. KYOKA_KBN becomes 0 when null, and
            // KYOKA_KBN_Login is -1 when the staff has no permission row for that program in this
            // company.
            if (FK01.gcnnMain.ExecuteAdapter("SELECT P.PG_ID, P.PG_NM, ISNULL(P.KYOKA_KBN, 0) AS KYOKA_KBN, ISNULL(K.KYOKA_KBN, -1) AS KYOKA_KBN_Login " +
                "FROM C12_PROGRAM P LEFT JOIN M30_KENGEN K ON K.PG_ID = P.PG_ID AND K.TAN_CD = @TAN_CD AND K.KAISYA_CD = @KAISYA_CD", ref ds, "",
                new SqlParameter("@TAN_CD", FK01.gstrInpMan), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) < 0)
            {
                PO_ErrMsg = "プログラムマスタが読み込めませんでした。" + "\r\n" + FK01.gcnnMain.ErrMsg;
                return -255;
            }
            // Making PG_ID the primary key lets callers look up a program's row with Rows.Find.
            ds.Tables[0].PrimaryKey = new DataColumn[] { ds.Tables[0].Columns["PG_ID"] };
            MDL_Menu_001.m_dsPg = ds;
            return 0;
        }
    }
}

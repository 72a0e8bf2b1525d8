// Stand-ins for the two servers the main menu asks, which are not rebuilt here:
// - the update server that the automatic update reads over FTP: it never has a version newer
//   than the one running, so nothing is fetched or replaced;
// - the licence server that the licence information asks: it always refuses.
// No address is dialled.
using System.Windows.Forms;

namespace MiteRio
{
    public static partial class MDL_Main
    {
        /// <summary>
        /// 自動更新：更新サーバーにこの版（m_VerChkFileNm）より新しい版があれば取り込む。更新サーバーの代わりには
        /// 新しい版がないので、何も取り込まない。PI_ShowMsg のときはそれを知らせる。0（更新なし）
        /// </summary>
        public static int FncAutoUpdate_byFTP(Form PI_Form, bool PI_ShowMsg = false)
        {
            if (PI_ShowMsg)
            {
                MessageBox.Show(PI_Form, "更新はありません。" + "\r\n" + "お使いの版（" + m_VerChkFileNm.Replace(".txt", "") + "）が最新です。",
                    C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            return 0;
        }

        /// <summary>ライセンス情報：ライセンスサーバーに問い合わせる。その代わりは常に断るので、取得できない旨を出す。-255</summary>
        public static int FncLicenseInfo(Form PI_Form)
        {
            MessageBox.Show(PI_Form, "ライセンスサーバーに接続できないため、ライセンス情報を取得できませんでした。", C_MSGBOX_TITLE,
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return -255;
        }
    }
}

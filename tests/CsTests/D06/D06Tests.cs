/*
 * Drives the order-entry form FRM_D06_001 through SlipScreen in the same way. The constructor
 * starts the session and sets program id D06, and Dispose restores the previous id. Tests call the
 * F7, F8 and F9 handlers and the grid key handler by name, then read m_Mode, m_SpdInfo,
 * m_curEditor, m_curCol and m_curRow to check the result. The F7 test changes the company's
 * numbering method for kind 4 in C10_SAIBAN and restores it in a finally block.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.D06
{
    /// <summary>受注入力（FkHb_D06）：開く、F7・F8・F9、明細のエディタのキーと行の操作。</summary>
    public class D06Tests : IDisposable
    {
        // 明細の項目（FRM_D06_001.fldId）
        private const int C_DENKU = 1;
        /// <summary>
        /// Field indexes into m_SpdInfo.Fld; SlipScreen.Cell turns each one into a sheet row and
        /// column.
        /// </summary>
        private const int C_SYUKKA = 2;
        private const int C_HIN_CD = 3;
        private const int C_BIKOU = 25;

        /// <summary>
        /// Holds the program id from before the test, restored by Dispose.
        /// </summary>
        private readonly string m_PgId;

        public D06Tests()
        {
            StartSession();
            m_PgId = FK01.gstrPgID;
            FK01.gstrPgID = "D06";
        }

        public void Dispose()
        {
            FK01.gstrPgID = m_PgId;
        }

        [Fact]
        public void Open_SetsUpCombosAndGrid_StartsANewSlip_HelpFollowsTheFocus()
        {
            // Opened under the current settings, with nothing overridden.
            using (SlipScreen<FRM_D06_001> scr = new SlipScreen<FRM_D06_001>())
            {
                Assert.Equal("受注入力", scr.Form.Text);
                Assert.Equal("Add_1", scr.Mode);
                Ctl_GcColorCombo tax = scr.Get<Ctl_GcColorCombo>("cboTaxProcFl");
                // The tax combo holds five items and defaults to 請求時外税; the shipment editor has
                // two.
                Assert.Equal(5, tax.Items.Count);
                Assert.Equal("請求時外税", tax.SelectedItem.Text);
                Assert.Equal(2, scr.Get<Ctl_GcColorCombo>("cboEditor_Syukka").Items.Count);
                Assert.Equal("商品売上", scr.Get<Ctl_GcColorCombo>("cboEditor_Denku").Items[0].Text);
                // 表示項目は 17 列、見えない項目の列は隠れ、新しい明細が 1 件（出荷は「未納」）
                Assert.Equal(32, scr.Sheet.ColumnCount);
                // Column 16 is the last visible column and column 17 the first hidden one.
                Assert.True(scr.Sheet.Columns[16].Visible);
                Assert.False(scr.Sheet.Columns[17].Visible);
                Assert.Equal(1, scr.Records);
                // The first record's shipment cell starts as 未納.
                Assert.Equal("未納", scr.Cell(0, C_SYUKKA).Value);

                // Focus pumps messages, so the focus handlers that rewrite the help label have run
                // before the label is read.
                scr.Focus("txtTokskCd");
                Assert.StartsWith("【得意先コード】", scr.Get<Label>("lblSetumei").Text);
                scr.Focus("cboTaxProcFl");
                Assert.StartsWith("【税処理区分】", scr.Get<Label>("lblSetumei").Text);
            }
        }

        [Fact]
        public void F7_ShowsTheNextOrderNumberWithoutTakingIt_ManualNumberingLeavesItToTheUser()
        {
            // Reads the counter and numbering method for kind 4 first; the test later changes only
            // the method and restores it.
            DataRow saiban = Rows("SELECT SAIBANHOU, DEN_NO FROM C10_SAIBAN WHERE SAIBAN_KBN = '4' AND KAISYA_CD = @KAISYA_CD").Rows[0];
            int denNo = Convert.ToInt32(saiban["DEN_NO"]);
            int hou = Convert.ToInt32(saiban["SAIBANHOU"]);
            using (SlipScreen<FRM_D06_001> scr = new SlipScreen<FRM_D06_001>())
            {
                try
                {
                    // With SAIBANHOU at 0, F7 is expected to fill the number box and lock it.
                    Exec("UPDATE C10_SAIBAN SET SAIBANHOU = 0 WHERE SAIBAN_KBN = '4' AND KAISYA_CD = @KAISYA_CD");
                    // F8 and a typed customer come first, so F7 can be seen clearing the customer.
                    scr.Call("SubF8Syori");
                    scr.Get<Ctl_GcColorText>("txtTokskCd").Text = "X";
                    scr.Call("SubF7Syori");
                    Assert.Equal("Add_1", scr.Mode);
                    // The box shows DEN_NO + 1, e.g. 500 gives "501". The re-read of the table
                    // below shows the stored counter has not moved, so F7 only previews the
                    // number.
                    Assert.Equal((denNo + 1).ToString(), scr.Get<Ctl_GcColorText>("txtJyuNo").Text);
                    Assert.False(scr.Get<Ctl_GcColorText>("txtJyuNo").Enabled);
                    Assert.Equal("", scr.Get<Ctl_GcColorText>("txtTokskCd").Text);
                    Assert.Equal(denNo, Convert.ToInt32(Rows("SELECT DEN_NO FROM C10_SAIBAN WHERE SAIBAN_KBN = '4' AND KAISYA_CD = @KAISYA_CD").Rows[0][0]));

                    // Switching to manual numbering while the form stays open; the next F7 follows
                    // the new method and leaves the box empty and enabled.
                    Exec("UPDATE C10_SAIBAN SET SAIBANHOU = @p0 WHERE SAIBAN_KBN = '4' AND KAISYA_CD = @KAISYA_CD", (int)FKDef.genmSaibanHou.Nyuryoku);
                    scr.Call("SubF7Syori");
                    Assert.Equal("", scr.Get<Ctl_GcColorText>("txtJyuNo").Text);
                    Assert.True(scr.Get<Ctl_GcColorText>("txtJyuNo").Enabled);
                }
                finally
                {
                    // Restored in finally, so a failed assertion does not leave the company on a
                    // changed numbering method.
                    Exec("UPDATE C10_SAIBAN SET SAIBANHOU = @p0 WHERE SAIBAN_KBN = '4' AND KAISYA_CD = @KAISYA_CD", hou);
                }
            }
        }

        [Fact]
        public void F8F9_GoToOrderNumberEntry_TheNumberStaysBetweenEditAndDelete()
        {
            using (SlipScreen<FRM_D06_001> scr = new SlipScreen<FRM_D06_001>())
            {
                Ctl_GcColorText jyuNo = scr.Get<Ctl_GcColorText>("txtJyuNo");
                // F8 empties and enables the order number, disables the customer, clears the grid,
                // and leaves F9 enabled while F8 itself is disabled.
                scr.Call("SubF8Syori");
                Assert.Equal("Edit_1", scr.Mode);
                Assert.Equal("", jyuNo.Text);
                Assert.True(jyuNo.Enabled);
                Assert.False(scr.Get<Ctl_GcColorText>("txtTokskCd").Enabled);
                Assert.Equal(0, scr.Records);
                Assert.False(scr.Get<Button>("btnF8").Enabled);
                Assert.True(scr.Get<Button>("btnF9").Enabled);

                jyuNo.Text = "123";
                // F9 from Edit_1 keeps the number typed under F8.
                scr.Call("SubF9Syori");
                Assert.Equal("Delete_1", scr.Mode);
                Assert.Equal("123", jyuNo.Text);

                // Passing through F7 first clears the number, so F9 then starts with an empty box.
                scr.Call("SubF7Syori");
                scr.Call("SubF9Syori");
                Assert.Equal("", jyuNo.Text);
            }
        }

        [Fact]
        public void Grid_EnterAndArrowsMoveTheEditor_CtrlIInsertsCtrlUDMoveTheLine()
        {
            using (SlipScreen<FRM_D06_001> scr = new SlipScreen<FRM_D06_001>())
            {
                SpdComm2.gtypSpdInfo info = scr.Get<SpdComm2.gtypSpdInfo>("m_SpdInfo");
                // Opens the slip-type editor on record 0 and checks that the shown editor is the
                // shared combo cboEditor_Denku.
                scr.Call("ShowEditor", info.Fld[C_DENKU].Dan, info.Fld[C_DENKU].Retu, true, false);
                Ctl_GcColorCombo denku = scr.Get<Ctl_GcColorCombo>("m_curEditor") as Ctl_GcColorCombo;
                Assert.Same(scr.Get<Ctl_GcColorCombo>("cboEditor_Denku"), denku);
                denku.SelectedIndex = 0;
                denku.Modified = true;
                // Return writes the selected item's text, 商品売上, into the cell and moves to the
                // product code.
                scr.GridKey(Keys.Return);
                Assert.Equal("商品売上", scr.Cell(0, C_DENKU).Value);
                // Enter：次に止まる項目（商品コード → 備考１）
                Ctl_GcColorText hinCd = scr.Get<Ctl_GcColorText>("m_curEditor");
                Assert.Same(scr.Get<Ctl_GcColorText>("txtEditorStr_Cd"), hinCd);
                hinCd.Text = "H1";
                hinCd.Modified = true;
                scr.GridKey(Keys.Return);
                Assert.Equal("H1", scr.Cell(0, C_HIN_CD).Value);
                // The remark field uses the combo editor cboEditor_Bikou, not a text box.
                Assert.Same(scr.Get<Control>("cboEditor_Bikou"), scr.Get<Control>("m_curEditor"));
                Assert.Equal(info.Fld[C_BIKOU].Retu, scr.Get<int>("m_curCol"));
                // ←：左の項目（入力できないセルにエディタは出ない）
                scr.GridKey(Keys.Left);
                // With no editor open after Left, GridKey sends the next key to spd1 itself.
                Assert.Equal(info.Fld[C_BIKOU].Retu - 1, scr.Get<int>("m_curCol"));
                Assert.Null(scr.Get<Control>("m_curEditor"));

                // Ctrl+I：前に新しい明細、その商品コードへ
                scr.GridKey(Keys.Control | Keys.I);
                // A blank record is inserted before record 0, and the cursor goes to that record's
                // product code.
                Assert.Equal(2, scr.Records);
                Assert.Equal("", scr.Cell(0, C_HIN_CD).Value);
                Assert.Equal("H1", scr.Cell(1, C_HIN_CD).Value);
                Assert.Equal(info.Fld[C_HIN_CD].Retu, scr.Get<int>("m_curCol"));
                // Ctrl+D：下へ、最後の明細ではそのまま、Ctrl+U：上へ
                scr.GridKey(Keys.Control | Keys.D);
                Assert.Equal("H1", scr.Cell(0, C_HIN_CD).Value);
                // m_curRow counts sheet rows, not records; at two rows per record, record 1 starts
                // at row 2.
                Assert.Equal(2, scr.Get<int>("m_curRow"));
                scr.GridKey(Keys.Control | Keys.D);
                Assert.Equal(2, scr.Get<int>("m_curRow"));
                scr.GridKey(Keys.Control | Keys.U);
                Assert.Equal("H1", scr.Cell(1, C_HIN_CD).Value);
                Assert.Equal(0, scr.Get<int>("m_curRow"));
                // The slip type moved with its line, so whole records are swapped, not single
                // cells.
                Assert.Equal("商品売上", scr.Cell(1, C_DENKU).Value);
            }
        }
    }
}

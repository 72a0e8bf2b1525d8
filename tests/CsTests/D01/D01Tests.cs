/*
 * Drives the quotation-entry form FRM_D01_001 through SlipScreen and checks its modes, grid rows
 * and control state. The constructor starts the session and sets the global program id to D01, and
 * Dispose puts back the id it replaced. Each test opens the screen through Open, calls its
 * function-key handlers and grid key handler by name, and reads private fields such as m_SpdInfo,
 * m_curCol and m_curRow. The warehouse and case settings are changed only while the form is being
 * built, so the column layout must be fixed at construction.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Xunit;
using static MiteRio.Tests.Framework.FrameworkDb;

namespace MiteRio.Tests.D01
{
    /// <summary>見積入力（FkHb_D01）：開く（設定で隠す列）、F7・F8・F9、明細の行の操作とキー。</summary>
    public class D01Tests : IDisposable
    {
        // 明細の項目（FRM_D01_001.fldId）
        private const int C_DENKU = 2;
        /// <summary>
        /// These are field indexes into m_SpdInfo.Fld, not grid column numbers; each field maps to
        /// a row band (Dan) and a column (Retu) in the sheet.
        /// </summary>
        private const int C_HIN_CD = 4;
        private const int C_BIKOU1 = 20;

        /// <summary>
        /// Holds the program id that was in effect before this test, so Dispose can restore it.
        /// </summary>
        private readonly string m_PgId;

        public D01Tests()
        {
            StartSession();
            m_PgId = FK01.gstrPgID;
            // Set before any form is created, so every screen in this class opens as D01.
            FK01.gstrPgID = "D01";
        }

        public void Dispose()
        {
            FK01.gstrPgID = m_PgId;
        }

        /// <summary>倉庫と入数・ケースの設定 PI_Use で画面を開く</summary>
        private static SlipScreen<FRM_D01_001> Open(FKDef.genmKyokaKbn PI_Use)
        {
            // Both settings are saved here so the finally block can restore them whether the
            // form's constructor succeeds or throws.
            FKDef.genmKyokaKbn souko = FK01.gunyUSE_SOUKO, irisu = FK01.gunyUSE_IRISU_CASE;
            FK01.gunyUSE_SOUKO = PI_Use;
            FK01.gunyUSE_IRISU_CASE = PI_Use;
            try
            {
                // The finally block runs after the constructor has returned, so the changed
                // settings last only while the form is built.
                return new SlipScreen<FRM_D01_001>();
            }
            finally
            {
                FK01.gunyUSE_SOUKO = souko;
                FK01.gunyUSE_IRISU_CASE = irisu;
            }
        }

        [Fact]
        public void Open_LaysOutTheGrid_HidesWarehouseAndCaseColumnsBySetting_HelpFollowsTheFocus()
        {
            // With the setting at Ari, columns 6, 7 and 15 show and column 16 stays hidden, and
            // column 4's header takes gstrKIKAKU_TITLE.
            using (SlipScreen<FRM_D01_001> scr = Open(FKDef.genmKyokaKbn.Ari))
            {
                // A new screen starts in Add_1 with one blank record.
                Assert.Equal("Add_1", scr.Mode);
                Assert.Equal(1, scr.Records);
                Assert.Equal(FK01.gstrKIKAKU_TITLE, scr.Sheet.ColumnHeader.Cells[0, 4].Text);
                Assert.True(scr.Sheet.Columns[6].Visible && scr.Sheet.Columns[7].Visible && scr.Sheet.Columns[15].Visible);
                Assert.False(scr.Sheet.Columns[16].Visible);

                scr.Focus("txtTokskCd");
                Assert.StartsWith("【得意先コード】", scr.Get<Label>("lblSetumei").Text);
                SpdComm2.gtypSpdInfo info = scr.Get<SpdComm2.gtypSpdInfo>("m_SpdInfo");
                // ShowEditor takes the field's row band and column; opening the slip-type editor
                // switches the help label to that field's prompt.
                scr.Call("ShowEditor", info.Fld[C_DENKU].Dan, info.Fld[C_DENKU].Retu, true, false);
                Assert.Equal("【伝区】リストから選択して下さい", scr.Get<Label>("lblSetumei").Text);
            }
            // With a setting value of 0, the case-quantity, case-unit and warehouse columns hide,
            // and column 6 loses its header text.
            using (SlipScreen<FRM_D01_001> scr = Open((FKDef.genmKyokaKbn)0))
            {
                // 入数・ケース数（列 6）、ケース単位（列 7）、倉庫（列 15）
                Assert.False(scr.Sheet.Columns[6].Visible);
                Assert.False(scr.Sheet.Columns[7].Visible);
                Assert.False(scr.Sheet.Columns[15].Visible);
                Assert.True(scr.Sheet.Columns[5].Visible);
                Assert.Equal("", scr.Sheet.ColumnHeader.Cells[0, 6].Text);
            }
        }

        [Fact]
        public void F7_ShowsTheNextQuotationNumberAndClearsTheCustomer()
        {
            // Reads the numbering row of kind C before the screen opens, so the expected number
            // comes from the stored counter.
            DataRow saiban = Rows("SELECT SAIBANHOU, DEN_NO FROM C10_SAIBAN WHERE SAIBAN_KBN = 'C' AND KAISYA_CD = @KAISYA_CD").Rows[0];
            using (SlipScreen<FRM_D01_001> scr = Open(FKDef.genmKyokaKbn.Ari))
            {
                // F8 runs first and a customer and tax item are then set, so F7 is checked while
                // leaving another mode with changed header values.
                scr.Call("SubF8Syori");
                scr.Get<Ctl_GcColorText>("txtTokskCd").Text = "X";
                scr.Get<Ctl_GcColorCombo>("cboTaxProcFl").SelectedIndex = 3;
                scr.Call("SubF7Syori");
                Assert.Equal("Add_1", scr.Mode);
                // Under manual numbering (Nyuryoku) the number box stays empty; otherwise it shows
                // the next number, e.g. DEN_NO 41 gives "42".
                string expected = Convert.ToInt32(saiban["SAIBANHOU"]) == (int)FKDef.genmSaibanHou.Nyuryoku ? "" : (Convert.ToInt32(saiban["DEN_NO"]) + 1).ToString();
                Assert.Equal(expected, scr.Get<Ctl_GcColorText>("txtMitNo").Text);
                Assert.Equal("", scr.Get<Ctl_GcColorText>("txtTokskCd").Text);
                // F7 moves the tax combo off index 3 and back to its default item.
                Assert.Equal("請求時外税", scr.Get<Ctl_GcColorCombo>("cboTaxProcFl").SelectedItem.Text);
                Assert.True(scr.Get<Ctl_GcColorText>("txtTokskCd").Enabled);
            }
        }

        [Fact]
        public void F8F9_GoToQuotationNumberEntry()
        {
            using (SlipScreen<FRM_D01_001> scr = Open(FKDef.genmKyokaKbn.Ari))
            {
                Ctl_GcColorText mitNo = scr.Get<Ctl_GcColorText>("txtMitNo");
                // F8 enters Edit_1: the number box is cleared and enabled, the customer is
                // disabled, and the grid holds no records.
                scr.Call("SubF8Syori");
                Assert.Equal("Edit_1", scr.Mode);
                Assert.Equal("", mitNo.Text);
                Assert.True(mitNo.Enabled);
                Assert.False(scr.Get<Ctl_GcColorText>("txtTokskCd").Enabled);
                Assert.Equal(0, scr.Records);
                mitNo.Text = "77";
                // F9 keeps the number typed under F8 and disables its own button.
                scr.Call("SubF9Syori");
                Assert.Equal("Delete_1", scr.Mode);
                Assert.Equal("77", mitNo.Text);
                Assert.False(scr.Get<Button>("btnF9").Enabled);
            }
        }

        [Fact]
        public void GridRows_InsertMultiInsertMoveDeleteAll_AndEnterMovesToTheNextInput()
        {
            using (SlipScreen<FRM_D01_001> scr = Open(FKDef.genmKyokaKbn.Ari))
            {
                SpdComm2.gtypSpdInfo info = scr.Get<SpdComm2.gtypSpdInfo>("m_SpdInfo");
                // Return on the slip-type editor moves on to the product code, which uses the
                // shared text editor txtEditorStr_Cd.
                scr.Call("ShowEditor", info.Fld[C_DENKU].Dan, info.Fld[C_DENKU].Retu, true, false);
                scr.GridKey(Keys.Return);
                Ctl_GcColorText hinCd = scr.Get<Ctl_GcColorText>("m_curEditor");
                Assert.Same(scr.Get<Ctl_GcColorText>("txtEditorStr_Cd"), hinCd);
                hinCd.Text = "M1";
                // Marked as changed, as typing would, before Return commits the text to the cell.
                hinCd.Modified = true;
                scr.GridKey(Keys.Return);
                Assert.Equal("M1", scr.Cell(0, C_HIN_CD).Value);
                // After the product code, Return skips ahead to the first remark field.
                Assert.Equal(info.Fld[C_BIKOU1].Retu, scr.Get<int>("m_curCol"));

                // Ctrl+A grows the grid from 1 to 11 records, leaves M1 in the last one, and puts
                // the cursor on record 0's product code.
                scr.GridKey(Keys.Control | Keys.A);
                Assert.Equal(11, scr.Records);
                Assert.Equal("M1", scr.Cell(10, C_HIN_CD).Value);
                Assert.Equal(info.Fld[C_HIN_CD].Retu, scr.Get<int>("m_curCol"));
                Assert.Equal(0, scr.Get<int>("m_curRow"));

                // Ctrl+L takes the grid back to a single empty record.
                scr.GridKey(Keys.Control | Keys.L);
                Assert.Equal(1, scr.Records);
                Assert.Equal("", scr.Cell(0, C_HIN_CD).Value);

                scr.GridKey(Keys.Control | Keys.I);
                Assert.Equal(2, scr.Records);
                scr.Get<Ctl_GcColorText>("m_curEditor").Text = "M2";
                scr.Get<Ctl_GcColorText>("m_curEditor").Modified = true;
                // Ctrl+D commits the editor's M2 and moves that line down, which leaves record 0
                // empty.
                scr.GridKey(Keys.Control | Keys.D);
                Assert.Equal("M2", scr.Cell(1, C_HIN_CD).Value);
                Assert.Equal("", scr.Cell(0, C_HIN_CD).Value);
                scr.GridKey(Keys.Control | Keys.U);
                Assert.Equal("M2", scr.Cell(0, C_HIN_CD).Value);
                // A second Ctrl+U on the first record has nowhere to go, so the current row stays
                // 0.
                scr.GridKey(Keys.Control | Keys.U);
                Assert.Equal(0, scr.Get<int>("m_curRow"));
            }
        }
    }
}

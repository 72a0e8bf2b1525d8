Imports System.IO
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports MiteRio.Tests.LZ62
Imports Xunit

Namespace LU01

    ''' <summary>
    ''' FkHb_LU01 売上明細表 over March 2025 on the sales slips 9802001-9802002 of customer TU01C:
    ''' 9802001 sells 2 TU01A (2,000 + tax 200 at 10%, cost 1,200) and 1 TU01B (500 + tax 40 at 8%,
    ''' cost 300); 9802002 sells 3 TU01A (3,000 + tax 300 at 10%, cost 1,800) and has a memo line.
    ''' </summary>
    Public Class LU01Tests
        Implements IDisposable

        Private Const C_TITLE As String = "売上明細表"
        Private ReadOnly m_Pg As New ListProgram("LU01", C_TITLE)

        Public Sub New()
            ' The constructor calls Cleanup before seeding, so rows left behind by an earlier run
            ' that stopped midway cannot clash with the customer, product and slip keys inserted
            ' here.
            Cleanup()
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, SEQSK_CD, SIYO_KBN) VALUES (@KAISYA_CD, 'TU01C', '売上得意先', '得意Ｃ', 'TU01C', 1)")
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TU01A', '売上Ａ', '売上Ａ', 1), (@KAISYA_CD, 'TU01B', '売上Ｂ', '売上Ｂ', 1)")
            Sale(9802001, "20250305")
            ' Line stores KIN as ZEIOFF + ZEI, so this line's tax-included amount is 2000 + 200 =
            ' 2200, the "2,200" the F1 test reads. Its gross profit is 2000 - 1200 = 800.
            Line(9802001, 1, "510", "TU01A", 2D, 2000D, 200D, 1200D, 10D)
            Line(9802001, 2, "510", "TU01B", 1D, 500D, 40D, 300D, 8D)
            Sale(9802002, "20250320")
            Line(9802002, 1, "510", "TU01A", 3D, 3000D, 300D, 1800D, 10D)
            ' This line has kind 591, no product and zero amounts. The F1 test still expects only
            ' six rows, two per product line, so it adds no row to the list.
            Line(9802002, 2, "591", "", 0D, 0D, 0D, 0D, 0D)
        End Sub

        ''' <summary>
        ''' Cleanup runs before m_Pg is disposed because Cleanup calls m_Pg.DeleteConditions.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            m_Pg.Dispose()
        End Sub

        Private Sub Cleanup()
            Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD = 'TU01C' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'TU01%' AND KAISYA_CD = @KAISYA_CD")
            ' The slip range 9802001–9802999 matches the 伝票No range that Open sets. Every slip a
            ' test inserts is therefore both listed and removed.
            Exec("DELETE FROM D11_URI_HD WHERE DATA_NO BETWEEN 9802001 AND 9802999 AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM D12_URI_BD WHERE DATA_NO BETWEEN 9802001 AND 9802999 AND KAISYA_CD = @KAISYA_CD")
            ' Removes the condition that ANamedConditionIsSavedLoadedAndDeleted saves, in case
            ' that test stops before its own delete.
            m_Pg.DeleteConditions("TU01条件")
        End Sub

        Private Shared Sub Sale(ByVal PI_No As Integer, ByVal PI_Ymd As String)
            ' @p0 fills both DATA_NO and DEN_NO, so the slip number shown on the list equals the
            ' data number used in the range condition and in Cleanup.
            Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, TOKSK_NM1, SEQSK_CD, TAN_CD, GENKAKE_FL, TAX_PROC_FL, KEIJO_FL, CHG_YMD) " &
                 "VALUES (@KAISYA_CD, @p0, @p0, @p1, 'TU01C', '売上得意先', 'TU01C', '9999', 1, 1, 1, GETDATE())", PI_No, PI_Ymd)
        End Sub

        Private Shared Sub Line(ByVal PI_No As Integer, ByVal PI_Seq As Integer, ByVal PI_Denku As String, ByVal PI_Hin As String, ByVal PI_Sur As Decimal,
                                ByVal PI_Zeioff As Decimal, ByVal PI_Zei As Decimal, ByVal PI_Genka As Decimal, ByVal PI_Zeirit As Decimal)
            ' MEI_SEQ and LINE_NO both take PI_Seq. IKKATUZEI copies ZEI and GEN_ZEIOFF copies
            ' GENKA. KAZEI_CD is always 'A2', which is why the tax totals show a single tax type,
            ' A2.
            Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, SUR, TANKA, ZEIOFF, ZEI, IKKATUZEI, KIN, GENKA, GEN_ZEIOFF, KAZEI_CD, ZEIRIT, TANKA_FL, CHG_YMD) " &
                 "VALUES (@KAISYA_CD, @p0, @p1, @p1, @p2, @p3, @p3, @p4, 1000, @p5, @p6, @p6, @p5 + @p6, @p7, @p7, 'A2', @p8, 0, GETDATE())",
                 PI_No, PI_Seq, PI_Denku, PI_Hin, PI_Sur, PI_Zeioff, PI_Zei, PI_Genka, PI_Zeirit)
        End Sub

        ''' <summary>The screen as Sub Main builds it, on layout PI_Layout over March 2025 and slips 9802001-9802999</summary>
        Private Shared Function Open(ByVal PI_Layout As String) As ReportScreen
            Dim scr As New ReportScreen(Function() New FRM_LU01_001())
            ' The layout is applied first, then the slip range is set, so the range condition is
            ' set after the layout has been loaded.
            ListProgram.Layout(scr, PI_Layout, "20250301", "20250331")
            ListProgram.Condition(scr, "伝票No", "9802001", "9802999")
            Return scr
        End Function

        <Fact>
        Public Sub F1ListsTheSalesLinesOfTheCustomerLayoutWithTaxIncludedAmounts()
            Using scr As ReportScreen = Open("得意先別売上明細表(２行形式)")
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                Dim sv As FarPoint.Win.Spread.SheetView = scr.Sheet
                Assert.Equal(6, sv.RowCount)
                ' Pairs of rows: customer code/name, slip/date, ..., product/name, ..., weight/quantity,
                ' cost price/price, cost/amount (tax included), ..., case/price basis.
                Assert.Equal({"TU01C", "得意Ｃ"}, {sv.Cells(0, 0).Text, sv.Cells(1, 0).Text})
                ' The slip number is trimmed because the cell text may be padded; the date is
                ' compared as it stands.
                Assert.Equal({"9802001", "2025/03/05"}, {sv.Cells(0, 1).Text.Trim(), sv.Cells(1, 1).Text})
                Assert.Equal({"TU01A", "TU01B", "TU01A"}, {sv.Cells(0, 4).Text, sv.Cells(2, 4).Text, sv.Cells(4, 4).Text})
                ' Row 1 of column 8 holds the quantity 2. Column 10 pairs the cost 1,200 on row 0
                ' with the tax-included amount 2000 + 200 = 2,200 on row 1.
                Assert.Equal({"2", "1,200", "2,200"}, {sv.Cells(1, 8).Text, sv.Cells(0, 10).Text, sv.Cells(1, 10).Text})
                Assert.Equal("数量", sv.Cells(1, 12).Text)
                ' Slip 9802002 starts on row 4 because the two lines of 9802001 take rows 0–3.
                Assert.Equal("9802002", sv.Cells(4, 1).Text.Trim())
            End Using
        End Sub

        <Fact>
        Public Sub F1TotalsTheTaxByTaxTypeAndRateWithSubtotals()
            Using scr As ReportScreen = Open("売上合計表(消費税集計)")
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' 税区分, its name, 税率, quantity, amount without tax, tax, gross profit, its rate
                ' The rate is a text key: 10.0000 comes before 8.0000.
                Assert.Equal({
                    "A2|課税売上|10.0000||5|5,000|500|2,000|40%",
                    "A2|課税売上|8.0000||1|500|40|200|40%",
                    "A2|計|||6|5,500|540|2,200|40%",
                    "＊" & FK01.gstrKaiRyk & "計＊||||6|5,500|540|2,200|40%"}, ListProgram.GridRows(scr))
                Assert.Equal({"税区分", "名称", "税率", "名称", "数量", "金額", "消費税", "粗利", "粗利率"},
                             Enumerable.Range(0, scr.Sheet.ColumnCount).Select(Function(c) scr.Sheet.ColumnHeader.Cells(0, c).Text).ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub ANamedConditionIsSavedLoadedAndDeleted()
            Using scr As ReportScreen = Open("商品別売上明細表　(１行形式)")
                ListProgram.Condition(scr, "商品", "TU01B", "TU01B")
                ListProgram.Condition(scr, "税込み", False)
                ' The condition name chosen here is the one Cleanup deletes.
                scr.Ctl(Of TextBox)("txtJokenNm").Text = "TU01条件"
                scr.Ctl(Of Button)("btnJokenSave").PerformClick()
                Assert.Equal({"条件を保存しました"}, scr.Messages)
                Assert.Equal("TU01B", m_Pg.Saved("TU01条件", "HinCdFr"))
                ' The unchecked 税込み box is stored as "0".
                Assert.Equal("0", m_Pg.Saved("TU01条件", "ZeiKomi"))

                scr.Ctl(Of Ctl_GcColorCombo)("cboJoken").SelectedIndex = 0
                ' Reloading the saved condition by name brings back both the product range and the
                ' tax box, as the next two asserts check.
                ListProgram.Layout(scr, "TU01条件", "20250301", "20250331")
                Assert.Equal("TU01B", ListProgram.ConditionText(scr, "商品"))
                Assert.Equal("False", ListProgram.ConditionText(scr, "税込み"))
                scr.Press(Keys.F1)
                ' Only the single TU01B line passes the saved product range, and this layout gives
                ' one row per line.
                Assert.Equal(1, scr.Sheet.RowCount)

                scr.Ctl(Of Button)("btnJokenDel").PerformClick()
                Assert.Null(m_Pg.Saved("TU01条件", "HinCdFr"))
            End Using
        End Sub

        <Fact>
        Public Sub F9WritesTheChosenColumnsWithTheGrossProfit()
            Dim out As String = Path.Combine(Path.GetTempPath(), "LU01Tests.csv")
            Using scr As ReportScreen = Open("得意先別売上明細表(２行形式)")
                Dim lines() As String = ListProgram.Export(scr, {"伝票No", "商品ｺｰﾄﾞ", "粗利"}, "粗利", False, out)
                ' Gross profit per line is amount minus cost: TU01B 500 - 300 = 200, TU01A 2000 -
                ' 1200 = 800 and 3000 - 1800 = 1200. The expected rows come in that rising order,
                ' so TU01B precedes TU01A inside slip 9802001.
                Assert.Equal({"伝票No,商品ｺｰﾄﾞ,粗利", "9802001,TU01B,200", "9802001,TU01A,800", "9802002,TU01A,1200"}, lines)
            End Using
            File.Delete(out)
        End Sub

        <Fact>
        Public Sub F9WithOnlyUnsettledLinesWritesTheLinesWithABalance()
            Dim out As String = Path.Combine(Path.GetTempPath(), "LU01Tests.csv")
            Using scr As ReportScreen = Open("得意先別売上明細表(２行形式)")
                ListProgram.Condition(scr, "消込　全額消込済", False)
                Dim lines() As String = ListProgram.Export(scr, {"伝票No", "商品ｺｰﾄﾞ", "粗利"}, "粗利", False, out)
                ' The expected output is identical to the previous test's, so every seeded line
                ' counts as having a balance.
                Assert.Equal({"伝票No,商品ｺｰﾄﾞ,粗利", "9802001,TU01B,200", "9802001,TU01A,800", "9802002,TU01A,1200"}, lines)
            End Using
            File.Delete(out)
        End Sub

        <Fact>
        Public Sub F10PrintsTheTotalsWithTheTaxAndTheBoldTotalRows()
            Using scr As ReportScreen = Open("売上合計表(消費税集計)")
                scr.Press(Keys.F1)
                Using wb As XLWorkbook = ListProgram.Print(scr, C_TITLE)
                    Assert.Empty(scr.Messages)
                    Dim ws As IXLWorksheet = wb.Worksheets.Single()
                    Assert.Equal({"税区分", "税率"}, {ws.Cell("B5").GetString(), ws.Cell("D5").GetString()})
                    Assert.Equal({"A2", "課税売上", "10.0000"}, {ws.Cell("B6").GetString(), ws.Cell("C6").GetString(), ws.Cell("D6").GetString()})
                    ' J6 is the tax of the 10% row, 200 + 300 = 500.
                    Assert.Equal(500D, ws.Cell("J6").GetValue(Of Decimal)())
                    ' The second rate keeps the tax type's code and name off its row; the subtotal shows 計.
                    Assert.True(ws.Cell("B7").IsEmpty())
                    Assert.Equal("計", ws.Cell("C8").GetString())
                    ' The subtotal tax is 500 + 40 = 540. Of the two rows, only the subtotal row
                    ' is bold.
                    Assert.Equal(540D, ws.Cell("J8").GetValue(Of Decimal)())
                    Assert.True(ws.Cell("J8").Style.Font.Bold)
                    Assert.False(ws.Cell("J7").Style.Font.Bold)
                    ' Row 9 is the grand total row; its rate is 2200/5500 = 40%.
                    Assert.Equal("40%", ws.Cell("L9").GetString())
                End Using
            End Using
        End Sub

    End Class

End Namespace

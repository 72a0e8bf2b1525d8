Imports System.IO
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace LZ62

    ''' <summary>
    ''' FkHb_LZ62 商品振替明細表 over March 2025 on the transfer slips 9803001-9803003 (products TZ62A-D):
    ''' 9803001 makes 10 TZ62A from TZ62C (lot L2, 20, 1,000) and TZ62B (lot L1, 10, 500) and has a memo
    ''' line; 9803002 makes 4 TZ62A from TZ62B (lot L3, 8, 400); 9803003 makes 2 TZ62D from TZ62C (lot
    ''' L0, 3, 150).
    ''' </summary>
    Public Class LZ62Tests
        Implements IDisposable

        Private Const C_TITLE As String = "商品振替明細表"
        ''' <summary>
        ''' Constructing the program, a field initializer, runs before the constructor body, so its
        ''' session and the LZ62 program globals are set before Cleanup and the inserts below run
        ''' any SQL.
        ''' </summary>
        Private ReadOnly m_Pg As New ListProgram("LZ62", C_TITLE)

        Public Sub New()
            ' Cleanup runs first as well as in Dispose, so rows left by an interrupted earlier run
            ' cannot add to the counts and totals these tests check.
            Cleanup()
            For Each h As String() In {New String() {"TZ62A", "振替Ａ"}, New String() {"TZ62B", "部品Ｂ"}, New String() {"TZ62C", "部品Ｃ"}, New String() {"TZ62D", "振替Ｄ"}}
                ' @p1 fills both HIN_NM and HIN_RM, so each product's name column shows the same
                ' text, such as 振替Ａ for TZ62A.
                Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, SIYO_KBN) VALUES (@KAISYA_CD, @p0, @p1, @p1, 1)", h(0), h(1))
            Next
            ' Destination totals come out as TZ62A 10 + 4 = 14 and 1,500 + 600 = 2,100, and TZ62D
            ' 2 and 300, so the company total is 16 and 2,400.
            Slip(9803001, "20250305", "TZ62A", 10D, 1500D, "LA")
            Line(9803001, 1, "A11", "TZ62C", "L2", 20D, 1000D)
            Line(9803001, 2, "A11", "TZ62B", "L1", 10D, 500D)
            ' This is a memo line of kind A91 with no product and zero quantity, and every test
            ' expects it to be left out of the lines.
            Line(9803001, 3, "A91", "", "", 0D, 0D)
            Slip(9803002, "20250310", "TZ62A", 4D, 600D, "LB")
            Line(9803002, 1, "A11", "TZ62B", "L3", 8D, 400D)
            Slip(9803003, "20250312", "TZ62D", 2D, 300D, "LC")
            ' Source totals come out as TZ62B 10 + 8 = 18 and 500 + 400 = 900, and TZ62C 20 + 3 =
            ' 23 and 1,000 + 150 = 1,150, so the company total is 41 and 2,050.
            Line(9803003, 1, "A11", "TZ62C", "L0", 3D, 150D)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            ' Cleanup runs before m_Pg is disposed because DeleteConditions looks rows up by
            ' m_Pg's program id; disposing afterwards restores the saved globals and deletes the
            ' temporary ini.
            m_Pg.Dispose()
        End Sub

        Private Sub Cleanup()
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'TZ62%' AND KAISYA_CD = @KAISYA_CD")
            ' This number range is the same one Open puts on the slip-number condition, so exactly
            ' these test slips fall inside the filter.
            Exec("DELETE FROM D61_PRD_HD WHERE DATA_NO BETWEEN 9803001 AND 9803999 AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM D62_PRD_BD WHERE DATA_NO BETWEEN 9803001 AND 9803999 AND KAISYA_CD = @KAISYA_CD")
            ' This removes every Joken row of a condition named TZ62条件, so a save left by a failed
            ' run does not stay in the condition combo.
            m_Pg.DeleteConditions("TZ62条件")
        End Sub

        Private Shared Sub Slip(ByVal PI_No As Integer, ByVal PI_Ymd As String, ByVal PI_Hin As String, ByVal PI_Sur As Decimal, ByVal PI_Kin As Decimal, ByVal PI_Lot As String)
            ' The slip number fills both DATA_NO and DEN_NO, and the date fills the slip, start
            ' and end dates; with the unit price fixed at 150, each amount passed equals quantity
            ' times price (10 × 150 = 1,500).
            Exec("INSERT INTO D61_PRD_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, START_YMD, END_YMD, KANSEIHIN_CD, LOT_NO, SUR, TANKA, KIN, TAN_CD, PRD_STATE, CHG_YMD) " &
                 "VALUES (@KAISYA_CD, @p0, @p0, @p1, @p1, @p1, @p2, @p3, @p4, 150, @p5, '9999', 2, GETDATE())", PI_No, PI_Ymd, PI_Hin, PI_Lot, PI_Sur, PI_Kin)
        End Sub

        Private Shared Sub Line(ByVal PI_No As Integer, ByVal PI_LineNo As Integer, ByVal PI_Denku As String, ByVal PI_Hin As String, ByVal PI_Lot As String, ByVal PI_Sur As Decimal, ByVal PI_Kin As Decimal)
            ' Line numbers fill both MEI_SEQ and LINE_NO and the code doubles as HIN_NM1; with the
            ' price fixed at 50, the amounts agree with quantity (20 × 50 = 1,000).
            Exec("INSERT INTO D62_PRD_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, LOT_NO, SUR, KOUSEI_SUR, TANKA, KIN, CHG_YMD) " &
                 "VALUES (@KAISYA_CD, @p0, @p1, @p1, @p2, @p3, @p3, @p4, @p5, 1, 50, @p6, GETDATE())", PI_No, PI_LineNo, PI_Denku, PI_Hin, PI_Lot, PI_Sur, PI_Kin)
        End Sub

        ''' <summary>The screen as Sub Main builds it, on layout PI_Layout over March 2025 and slips 9803001-9803999</summary>
        Private Shared Function Open(ByVal PI_Layout As String) As ReportScreen
            Dim scr As New ReportScreen(Function() New FRM_LZ62_001())
            ' Layout picks the combo item whose text matches exactly, and First throws if no
            ' layout has that name.
            ListProgram.Layout(scr, PI_Layout, "20250301", "20250331")
            ListProgram.Condition(scr, "伝票No", "9803001", "9803999")
            Return scr
        End Function

        <Fact>
        Public Sub F1ListsTheTransferLinesOfTheLayoutBySourceLotAsSecondKey()
            Using scr As ReportScreen = Open("振替先別振替明細表(２行形式)")
                ' The lot is only the second key, so L0 is expected last: it belongs to
                ' destination TZ62D, while L1, L2 and L3 sort within TZ62A.
                ListProgram.SortKey(scr, 2, "振替元LotNo")
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' Two grid rows a line; the memo line is left out. Row 1: slip, destination, its name and
                ' lot, weight, price, warehouse, source, its name and lot, weight, warehouse.
                Assert.Equal(8, scr.Sheet.RowCount)
                ' r * 2 takes the first of each line's two grid rows, and column 9 of that row
                ' holds the source lot.
                Assert.Equal({"L1", "L2", "L3", "L0"}, Enumerable.Range(0, 4).Select(Function(r) scr.Sheet.Cells(r * 2, 9).Text).ToArray())
                Assert.Equal({"9803001", "9803001", "9803002", "9803003"}, Enumerable.Range(0, 4).Select(Function(r) scr.Sheet.Cells(r * 2, 0).Text.Trim()).ToArray())
                Assert.Equal({"TZ62B", "TZ62C", "TZ62B", "TZ62C"}, Enumerable.Range(0, 4).Select(Function(r) scr.Sheet.Cells(r * 2, 7).Text).ToArray())
                ' Row 2 of the first line: staff, receipt date, ..., quantity 10 and amount 1,500 of
                ' the destination, the source's issue date and required quantity 10.
                Assert.Equal("2025/03/05", scr.Sheet.Cells(1, 1).Text)
                Assert.Equal("1,500", scr.Sheet.Cells(1, 5).Text)
                ' Column 10 of the second row is the source's required quantity, 10 for TZ62B lot
                ' L1.
                Assert.Equal("10", scr.Sheet.Cells(1, 10).Text)
                Assert.Equal("振替元LotNo", scr.Sheet.ColumnHeader.Cells(0, 9).Text)
                ' F10 (print) is expected to be enabled once F1 has filled the grid.
                Assert.True(scr.Form.btnF10.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub F1TotalsBySourceDestinationAndSlipWithSubtotalsAndTheCompanyTotal()
            Using scr As ReportScreen = Open("振替元合計表")
                ListProgram.SortKey(scr, 2, "振替先")
                ListProgram.SortKey(scr, 3, "伝票No")
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' Subtotal rows put 計 in the next name column and leave the inner keys blank; for
                ' example, TZ62B's row shows 18 and 900 from slips 9803001 and 9803002.
                Assert.Equal({
                    "TZ62B|部品Ｂ|TZ62A|振替Ａ|9803001||10|500",
                    "TZ62B|部品Ｂ|TZ62A|振替Ａ|9803002||8|400",
                    "TZ62B|部品Ｂ|TZ62A|計|||18|900",
                    "TZ62B|計|||||18|900",
                    "TZ62C|部品Ｃ|TZ62A|振替Ａ|9803001||20|1,000",
                    "TZ62C|部品Ｃ|TZ62A|計|||20|1,000",
                    "TZ62C|部品Ｃ|TZ62D|振替Ｄ|9803003||3|150",
                    "TZ62C|部品Ｃ|TZ62D|計|||3|150",
                    "TZ62C|計|||||23|1,150",
                    "＊" & FK01.gstrKaiRyk & "計＊||||||41|2,050"}, ListProgram.GridRows(scr))
                ' Row 2 is the first subtotal row and takes the totals colour, while detail row 1
                ' keeps no colour of its own.
                Assert.Equal(FK01.gcolorGokeiBack, scr.Sheet.Rows(2).BackColor)
                Assert.Equal(Color.Empty, scr.Sheet.Rows(1).BackColor)
            End Using
        End Sub

        <Fact>
        Public Sub F1TotalsByDestinationTakeASourceKeyWithoutFailing()
            Using scr As ReportScreen = Open("振替先合計表")
                ListProgram.SortKey(scr, 2, "振替元")
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' A source key does not split this layout's rows, which stay one per destination:
                ' TZ62A has 14 and 2,100, as worked out in the constructor.
                Assert.Equal({"TZ62A|振替Ａ|||14|2,100", "TZ62A|計|||14|2,100", "TZ62D|振替Ｄ|||2|300", "TZ62D|計|||2|300",
                              "＊" & FK01.gstrKaiRyk & "計＊||||16|2,400"}, ListProgram.GridRows(scr))
            End Using
        End Sub

        <Fact>
        Public Sub ANamedConditionIsSavedLoadedAndDeleted()
            Using scr As ReportScreen = Open("振替先別振替明細表(１行形式)")
                ListProgram.Condition(scr, "振替元コード", "TZ62C")
                ListProgram.SortKey(scr, 2, "伝票No")
                scr.Ctl(Of TextBox)("txtJokenNm").Text = "TZ62条件"
                scr.Ctl(Of Button)("btnJokenSave").PerformClick()
                Assert.Equal({"条件を保存しました"}, scr.Messages)
                Assert.Equal("TZ62C", m_Pg.Saved("TZ62条件", "HinCd"))
                Assert.Equal("伝票No", m_Pg.Saved("TZ62条件", "Key2"))
                ' The saved column list keeps the one-row layout's column order and ends with a
                ' comma.
                Assert.Equal("伝票No,担当者名,振替先ｺｰﾄﾞ,振替先品名,振替先規格,数量,入庫日,振替元ｺｰﾄﾞ,振替元品名,振替元規格,所要数量,出庫日,", m_Pg.Saved("TZ62条件", "Hyoji_1"))
                Dim cbo As Ctl_GcColorCombo = scr.Ctl(Of Ctl_GcColorCombo)("cboJoken")
                Assert.Equal("TZ62条件", cbo.SelectedItem.Text)

                ' Choosing item 0 is expected to clear the condition grid, so the reload below
                ' must restore the source code from the saved rows.
                cbo.SelectedIndex = 0
                Assert.Equal("", ListProgram.ConditionText(scr, "振替元コード"))
                ListProgram.Layout(scr, "TZ62条件", "20250301", "20250331")
                Assert.Equal("TZ62C", ListProgram.ConditionText(scr, "振替元コード"))
                Assert.Equal("伝票No", scr.Ctl(Of Ctl_GcColorCombo)("cboKey2").SelectedItem.Text)
                Assert.Equal("TZ62条件", scr.Ctl(Of TextBox)("txtJokenNm").Text)
                scr.Press(Keys.F1)
                ' In the one-row layout each grid row is one line; only the lines from source
                ' TZ62C remain, which leaves 9803001 once, from its line L2, and 9803003.
                Assert.Equal({"9803001", "9803003"}, Enumerable.Range(0, scr.Sheet.RowCount).Select(Function(r) scr.Sheet.Cells(r, 0).Text.Trim()).ToArray())

                scr.Ctl(Of Button)("btnJokenDel").PerformClick()
                ' The delete first asks for confirmation; the checks that follow expect the rows
                ' removed and the combo set back to item 0.
                Assert.Equal("条件「TZ62条件」を削除しますか？", scr.Messages.Last())
                Assert.Null(m_Pg.Saved("TZ62条件", "HinCd"))
                Assert.Equal(0, cbo.SelectedIndex)
                Assert.DoesNotContain("TZ62条件", Enumerable.Range(0, cbo.Items.Count).Select(Function(i) cbo.Items(i).Text))
            End Using
        End Sub

        <Fact>
        Public Sub F9WritesTheChosenColumnsInTheChosenOrder()
            Dim out As String = Path.Combine(Path.GetTempPath(), "LZ62Tests.csv")
            Using scr As ReportScreen = Open("振替先別振替明細表(２行形式)")
                Dim lines() As String = ListProgram.Export(scr, {"伝票No", "振替元ｺｰﾄﾞ", "所要数量"}, "振替元ｺｰﾄﾞ", True, out)
                ' The source code is sorted descending, so TZ62C's two lines come before TZ62B's;
                ' the memo line is again left out, which leaves four data lines.
                Assert.Equal({"伝票No,振替元ｺｰﾄﾞ,所要数量", "9803001,TZ62C,20", "9803003,TZ62C,3", "9803001,TZ62B,10", "9803002,TZ62B,8"}, lines)
                ' The message gives the count of lines written, then a line break, then the file
                ' path.
                Assert.Equal("4 件を出力しました" & vbCrLf & out, scr.Messages.Single())
            End Using
            ' The CSV is deleted after the screen is disposed, and Export had already deleted any
            ' old copy before writing.
            File.Delete(out)
        End Sub

        <Fact>
        Public Sub F10PrintsTheDesignSheetAPageForEachDestinationWhenAsked()
            Using scr As ReportScreen = Open("振替先別振替明細表(２行形式)")
                ' Breaking the page on sort key 1 (destination) gives one worksheet for TZ62A and
                ' one for TZ62D.
                ListProgram.Condition(scr, "並べ替え1改ページ", True)
                scr.Press(Keys.F1)
                Using wb As XLWorkbook = ListProgram.Print(scr, C_TITLE)
                    Assert.Empty(scr.Messages)
                    Assert.Equal(2, wb.Worksheets.Count)
                    Dim p1 As IXLWorksheet = wb.Worksheet(1)
                    Assert.Equal("振替先別振替明細表", p1.Cell("B1").GetString())
                    Assert.Equal(FK01.gstrKaiRyk, p1.Cell("B2").GetString())
                    Assert.StartsWith("振替先別振替明細表(２行形式)　伝票日付: 2025/03/01～2025/03/31", p1.Cell("B3").GetString())
                    Assert.Equal("振替先：TZ62A　振替Ａ", p1.Cell("B4").GetString())
                    Assert.Equal({"伝票No", "担当者名"}, {p1.Cell("B5").GetString(), p1.Cell("B6").GetString()})
                    ' Rows 7 and 8 hold the first line's two rows; with no second key set, the
                    ' first line is expected to be the TZ62C lot L2 line.
                    Assert.Equal({"9803001", "TZ62C", "L2"}, {p1.Cell("B7").GetString().Trim(), p1.Cell("I7").GetString(), p1.Cell("K7").GetString()})
                    Assert.Equal(1500D, p1.Cell("G8").GetValue(Of Decimal)())
                    Assert.Equal("9803002", p1.Cell("B11").GetString().Trim())
                    ' TZ62A has three lines at rows 7-8, 9-10 and 11-12, so row 13 stays empty.
                    Assert.True(p1.Cell("B13").IsEmpty())
                    Dim p2 As IXLWorksheet = wb.Worksheet(2)
                    Assert.Equal("振替先：TZ62D　振替Ｄ", p2.Cell("B4").GetString())
                    Assert.Equal("9803003", p2.Cell("B7").GetString().Trim())
                End Using
            End Using
        End Sub

        <Fact>
        Public Sub F11WritesTheTotalsIntoTheChosenWorkbook()
            Dim out As String = Path.Combine(Path.GetTempPath(), "LZ62Tests.xlsx")
            ' Any earlier book is deleted so that the workbook opened below can only be the one
            ' F11 writes.
            File.Delete(out)
            Using scr As ReportScreen = Open("振替先合計表")
                scr.Press(Keys.F1)
                ' The save path is answered before F11 is pressed, since the save dialog opens
                ' during that press.
                scr.OnSaveDialog(out)
                scr.Press(Keys.F11)
            End Using
            Using wb As New XLWorkbook(out)
                Dim ws As IXLWorksheet = wb.Worksheets.Single()
                Assert.Equal("振替先", ws.Cell("B5").GetString())
                Assert.Equal({"TZ62A", "振替Ａ"}, {ws.Cell("B6").GetString(), ws.Cell("C6").GetString()})
                Assert.Equal(14D, ws.Cell("H6").GetValue(Of Decimal)())
                Assert.Equal(2100D, ws.Cell("I6").GetValue(Of Decimal)())
                ' The company total is expected on row 8, right after TZ62A on row 6 and TZ62D on
                ' row 7, so the book leaves out the grid's 計 subtotal rows; 2,400 = 2,100 + 300.
                Assert.Equal("＊" & FK01.gstrKaiRyk & "計＊", ws.Cell("B8").GetString())
                Assert.Equal(2400D, ws.Cell("I8").GetValue(Of Decimal)())
                Assert.True(ws.Cell("B8").Style.Font.Bold)
            End Using
            File.Delete(out)
        End Sub

    End Class

End Namespace

Imports System.IO
Imports System.Windows.Forms
Imports AdvanceSoftware.VBReport8
Imports ClosedXML.Excel
Imports FarPoint.Win.Spread
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace LZ11

    ''' <summary>
    ''' FkHb_LZ11 商品在庫一覧表 over March 2025 on the stock of <see cref="StockRows"/> (terminal TLZ11,
    ''' products LZT01-LZT03, every warehouse): the report types with their group and company totals,
    ''' progress and cancel, 詳細設定, printing, Excel, the ledgers started from a row, the ini.
    ''' </summary>
    Public Class LZ11Tests
        Implements IDisposable

        ''' <summary>
        ''' This terminal ID is set as the session's terminal. StartedLedger and Registered also use
        ''' it to find the ledger processes and windows these tests start.
        ''' </summary>
        Private Const C_TANID As String = "TLZ11"
        ' 帳票種別 (position in the combo)
        Private Const C_HIN As Integer = 0
        ''' <summary>
        ''' These values are combo positions, not codes. They shift if the order of the 帳票種別 items
        ''' changes, and the combo is checked to hold 15 items.
        ''' </summary>
        Private Const C_SOUKO_HIN As Integer = 1
        Private Const C_SOUKO_HIN_LOT As Integer = 2
        Private Const C_BNR1_HIN As Integer = 3
        Private Const C_BNR1 As Integer = 9
        ' Grid columns: code shown, name, opening, purchase, sale, receipt, issue, closing, amount
        Private Const C_COL_HIHYOJI As Integer = 2
        Private Const C_COL_CD As Integer = 5
        Private Const C_COL_NM As Integer = 6
        Private Const C_COL_LOTNO As Integer = 7
        ''' <summary>
        ''' These are the seven numeric columns that Line reads in order: opening, purchase, sale,
        ''' receipt, issue and closing quantity, then closing amount.
        ''' </summary>
        Private ReadOnly QtyCols() As Integer = {13, 15, 17, 19, 21, 23, 25}

        Private ReadOnly m_Ini As String = Path.Combine(Path.GetTempPath(), "LZ11Tests.ini")
        Private ReadOnly m_Restore As Action

        Public Sub New()
            StartSession()
            ' Every global overwritten below is saved first, and Dispose restores it after
            ' Cleanup. The stock basis is fixed to the enum's zero value, so the figures do not
            ' depend on the caller's setting.
            m_Restore = KeepGlobals("gstrPgID", "gstrPgNm", "gstrMyPgIniFullPath", "gstrTanmatu", "gunyZAIKO_KJN")
            FK01.gstrPgID = "LZ11"
            FK01.gstrPgNm = "商品在庫一覧表"
            FK01.gstrMyPgIniFullPath = m_Ini
            FK01.gstrTanmatu = C_TANID
            FK01.gunyZAIKO_KJN = CType(0, FKDef.genmZaikoKjn)
            File.Delete(m_Ini)
            PutData()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            m_Restore()
            File.Delete(m_Ini)
        End Sub

        Private Shared Function Open() As ReportScreen
            Return New ReportScreen(Function() New FRM_LZ11_001())
        End Function

        ''' <summary>March 2025, products LZT01-LZT03, every warehouse, the report type of the combo position</summary>
        Private Shared Sub Conditions(ByVal PI_Scr As ReportScreen, ByVal PI_Type As Integer)
            ' An empty warehouse code selects every warehouse. The test data's expected rows hold
            ' only for product codes LZT01 to LZT03 over this period.
            PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboTyohyo").SelectedIndex = PI_Type
            PI_Scr.Ctl(Of Control)("txtKikanFr").Text = "20250301"
            PI_Scr.Ctl(Of Control)("txtKikanTo").Text = "20250331"
            PI_Scr.Ctl(Of Control)("txtSoukoCd").Text = ""
            PI_Scr.Ctl(Of Control)("txtHinCdFr").Text = "LZT01"
            PI_Scr.Ctl(Of Control)("txtHinCdTo").Text = "LZT03"
        End Sub

        Private Shared Function Spread(ByVal PI_Scr As ReportScreen) As FpSpread
            Return PI_Scr.Ctl(Of FpSpread)("spdMain")
        End Function

        ''' <summary>Code shown, name, then opening, purchase, sale, receipt, issue, closing quantity and closing amount of a row</summary>
        Private Function Line(ByVal PI_Sheet As SheetView, ByVal PI_Row As Integer) As Object()
            ' The name is trimmed because the cell pads it. The quantities go through CDec so they
            ' compare equal to the Decimal values that L builds.
            Dim vals As New List(Of Object) From {PI_Sheet.Cells(PI_Row, C_COL_CD).Text, PI_Sheet.Cells(PI_Row, C_COL_NM).Text.Trim()}
            For Each c As Integer In QtyCols
                vals.Add(CDec(PI_Sheet.Cells(PI_Row, c).Value))
            Next
            Return vals.ToArray()
        End Function

        Private Shared Function L(ByVal PI_Cd As String, ByVal PI_Nm As String, ByVal ParamArray PI_Qty() As Decimal) As Object()
            ' L builds an expected row in the same shape as Line: code, name, then the seven
            ' numbers as boxed Decimals.
            Return New Object() {PI_Cd, PI_Nm}.Concat(PI_Qty.Cast(Of Object)()).ToArray()
        End Function

        Private Shared ReadOnly Property KaisyaNm As String
            Get
                ' This is the label of the company total row. It follows the pattern of the
                ' warehouse and category totals, for example "＊第一倉庫計 ＊".
                Return "＊" & FK01.gstrKaiRyk & "計 ＊"
            End Get
        End Property

        <Fact>
        Public Sub F1ListsEachWarehouseOnItsSheetWithTheWarehouseAndCompanyTotals()
            Using scr As ReportScreen = Open()
                Conditions(scr, C_SOUKO_HIN)
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                Dim spd As FpSpread = Spread(scr)
                ' Sheet 0 stays in place, and the report's sheets follow it. The names are
                ' therefore read from index 1, and one sheet per warehouse is expected.
                Assert.Equal(New String() {"第一倉庫", "第二倉庫", "移動中"}, Enumerable.Range(1, spd.Sheets.Count - 1).Select(Function(i) spd.Sheets(i).SheetName).ToArray())
                Assert.Same(spd.Sheets(1), spd.ActiveSheet)

                Dim w1 As SheetView = spd.Sheets(1)
                ' Each closing figure is opening + purchase − sale + receipt − issue. Here 15 +
                ' 20.5 − 8 + 4 − 3 = 28.5, with an amount of 2850.
                Assert.Equal(L("LZT01", "台帳商品Ａ 規格A", 15D, 20.5D, 8D, 4D, 3D, 28.5D, 2850D), Line(w1, 0))
                Assert.Equal(L("LZT02", "台帳商品Ｂ 規格B", 50D, 10D, 3D, 0D, 6D, 51D, 10710D), Line(w1, 1))
                Assert.Equal(L("LZT03", "ロット商品Ｃ 規格C", 10D, 6D, 4D, 0D, 3D, 9D, 2780D), Line(w1, 2))
                ' The warehouse total sums the three product rows: opening 15 + 50 + 10 = 75,
                ' closing 28.5 + 51 + 9 = 88.5, and amount 2850 + 10710 + 2780 = 16340.
                Assert.Equal(L("", "＊第一倉庫計 ＊", 75D, 36.5D, 15D, 4D, 12D, 88.5D, 16340D), Line(w1, 3))
                Assert.Equal(4, w1.RowCount)
                Assert.Equal("LZW1", w1.Cells(0, 3).Text)
                ' Only total rows get the total back colour. The product row above is checked not
                ' to have it.
                Assert.Equal(FK01.gcolorGokeiBack, w1.Cells(3, C_COL_NM).BackColor)
                Assert.NotEqual(FK01.gcolorGokeiBack, w1.Cells(2, C_COL_NM).BackColor)

                Dim w2 As SheetView = spd.Sheets(2)
                Assert.Equal(L("LZT01", "台帳商品Ａ 規格A", 2D, 0D, 0D, 5D, 0D, 7D, 700D), Line(w2, 0))
                Assert.Equal(L("LZT03", "ロット商品Ｃ 規格C", 3D, 0D, 0D, 3D, 0D, 6D, 1870D), Line(w2, 2))
                Assert.Equal(L("", "＊第二倉庫計 ＊", 10D, 0D, 0D, 8D, 0D, 18D, 3620D), Line(w2, 3))

                ' The last sheet ends with the company's total after its warehouse total.
                Dim wt As SheetView = spd.Sheets(3)
                Assert.Equal(L("LZT01", "台帳商品Ａ 規格A", 0D, 0D, 0D, 2D, 2D, 0D, 0D), Line(wt, 0))
                Assert.Equal(L("", "＊移動中計 ＊", 0D, 0D, 0D, 3D, 3D, 0D, 0D), Line(wt, 3))
                ' The company total sums the three warehouse totals. For example, receipt is 4 + 8
                ' + 3 = 15, closing is 88.5 + 18 + 0 = 106.5, and amount is 16340 + 3620 + 0 =
                ' 19960.
                Assert.Equal(L("", KaisyaNm, 85D, 36.5D, 15D, 15D, 15D, 106.5D, 19960D), Line(wt, 4))
                ' The warehouse total and the company total are both kept frozen at the foot of
                ' the last sheet.
                Assert.Equal(2, wt.FrozenTrailingRowCount)
                Assert.True(scr.Form.btnF10.Enabled)
                Assert.True(scr.Form.btnF11.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub EachReportTypeGroupsAndTotalsAsItsNameSays()
            Using scr As ReportScreen = Open()
                Dim spd As FpSpread = Spread(scr)

                ' 商品順 by kana: one sheet, every warehouse of a product on one row, the company's total.
                Conditions(scr, C_HIN)
                scr.Ctl(Of Ctl_GcColorCombo)("cboHinNarabi").SelectedIndex = 1
                scr.Press(Keys.F1)
                Assert.Equal(2, spd.Sheets.Count)
                Dim sv As SheetView = spd.Sheets(1)
                Assert.Equal("商品カナ", sv.ColumnHeader.Cells(0, C_COL_CD).Text)
                ' The code column shows the kana, and rows sort by it. That is why product B (kana
                ' ﾀﾞｲﾁｮｳA) comes before product A. Each row sums the product over every warehouse:
                ' LZT02 opening is 50 + 5 = 55.
                Assert.Equal(L("ﾀﾞｲﾁｮｳA", "台帳商品Ｂ 規格B", 55D, 10D, 3D, 0D, 6D, 56D, 11760D), Line(sv, 0))
                Assert.Equal(L("ﾀﾞｲﾁｮｳB", "台帳商品Ａ 規格A", 17D, 20.5D, 8D, 11D, 5D, 35.5D, 3550D), Line(sv, 1))
                Assert.Equal(L("ﾛｯﾄC", "ロット商品Ｃ 規格C", 13D, 6D, 4D, 4D, 4D, 15D, 4650D), Line(sv, 2))
                ' Column 12 of the LZT03 row holds 310, which equals the amount 4650 divided by
                ' the closing 15.
                Assert.Equal(310D, CDec(sv.Cells(2, 12).Value))
                Assert.Equal(L("", KaisyaNm, 85D, 36.5D, 15D, 15D, 15D, 106.5D, 19960D), Line(sv, 3))
                Assert.Equal(4, sv.RowCount)

                ' 分類1別商品順: a sheet per category of products, its total, the company's on the last.
                Conditions(scr, C_BNR1_HIN)
                scr.Ctl(Of Ctl_GcColorCombo)("cboHinNarabi").SelectedIndex = 0
                scr.Press(Keys.F1)
                Assert.Equal(New String() {"分類甲", "分類乙"}, {spd.Sheets(1).SheetName, spd.Sheets(2).SheetName})
                Assert.Equal(L("LZT01", "台帳商品Ａ 規格A", 17D, 20.5D, 8D, 11D, 5D, 35.5D, 3550D), Line(spd.Sheets(1), 0))
                Assert.Equal(L("LZT03", "ロット商品Ｃ 規格C", 13D, 6D, 4D, 4D, 4D, 15D, 4650D), Line(spd.Sheets(1), 1))
                ' The 分類甲 total sums LZT01 and LZT03: opening 17 + 13 = 30, closing 35.5 + 15 =
                ' 50.5, and amount 3550 + 4650 = 8200.
                Assert.Equal(L("", "＊分類甲計 ＊", 30D, 26.5D, 12D, 15D, 9D, 50.5D, 8200D), Line(spd.Sheets(1), 2))
                Assert.Equal(L("", "＊分類乙計 ＊", 55D, 10D, 3D, 0D, 6D, 56D, 11760D), Line(spd.Sheets(2), 1))
                Assert.Equal(L("", KaisyaNm, 85D, 36.5D, 15D, 15D, 15D, 106.5D, 19960D), Line(spd.Sheets(2), 2))

                ' 分類1順: one row per category, named by its code and name, and the company's total.
                Conditions(scr, C_BNR1)
                scr.Press(Keys.F1)
                sv = spd.Sheets(1)
                Assert.Equal(2, spd.Sheets.Count)
                Assert.Equal(FK01.gstrHIN_BNR1 & "ｺｰﾄﾞ", sv.ColumnHeader.Cells(0, C_COL_CD).Text)
                Assert.Equal(L("LZB1", "分類甲", 30D, 26.5D, 12D, 15D, 9D, 50.5D, 8200D), Line(sv, 0))
                Assert.Equal(L("LZB2", "分類乙", 55D, 10D, 3D, 0D, 6D, 56D, 11760D), Line(sv, 1))
                Assert.Equal(L("", KaisyaNm, 85D, 36.5D, 15D, 15D, 15D, 106.5D, 19960D), Line(sv, 2))

                ' 倉庫別商品・ﾛｯﾄ順: lots only, a product total after each product's lots, then the
                ' warehouse's; the company's on the last sheet.
                Conditions(scr, C_SOUKO_HIN_LOT)
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                sv = spd.Sheets(1)
                Assert.Equal("L-A", sv.Cells(0, C_COL_LOTNO).Text)
                Assert.Equal("2025/02/20", sv.Cells(0, 9).Text)
                ' The two lots of LZT03 in the first warehouse close at 5 and 4. Their product
                ' total above the warehouse total is 9, with an amount of 1500 + 1280 = 2780.
                Assert.Equal(L("LZT03", "ロット商品Ｃ 規格C", 10D, 0D, 4D, 0D, 1D, 5D, 1500D), Line(sv, 0))
                Assert.Equal(L("LZT03", "ロット商品Ｃ 規格C", 0D, 6D, 0D, 0D, 2D, 4D, 1280D), Line(sv, 1))
                Assert.Equal(L("", "＊ロット商品Ｃ計 ＊", 10D, 6D, 4D, 0D, 3D, 9D, 2780D), Line(sv, 2))
                Assert.Equal(Drawing.Color.LightGray, sv.Cells(2, C_COL_NM).BackColor)
                Assert.Equal(L("", "＊第一倉庫計 ＊", 10D, 6D, 4D, 0D, 3D, 9D, 2780D), Line(sv, 3))
                Assert.Equal(FK01.gcolorGokeiBack, sv.Cells(3, C_COL_NM).BackColor)
                sv = spd.Sheets(2)
                Assert.Equal(New String() {"L-A", "L-B", "L-C", "L-D", ""}, Enumerable.Range(0, 5).Select(Function(r) sv.Cells(r, C_COL_LOTNO).Text).ToArray())
                Assert.Equal(L("", "＊ロット商品Ｃ計 ＊", 3D, 0D, 0D, 3D, 0D, 6D, 1870D), Line(sv, 4))
                sv = spd.Sheets(3)
                ' Only lot-managed products appear, so the company total here is LZT03 alone, not
                ' the 106.5 of the full list.
                Assert.Equal(L("", KaisyaNm, 13D, 6D, 4D, 4D, 4D, 15D, 4650D), Line(sv, sv.RowCount - 1))
            End Using
        End Sub

        <Fact>
        Public Sub F1CancelledOnItsProgressWindowShowsNoList()
            Using scr As ReportScreen = Open()
                Conditions(scr, C_SOUKO_HIN)
                ' The cancel click is posted with BeginInvoke, so it runs once the modal progress
                ' window is up.
                scr.OnDialog(Of FRM_COM09_001)(Sub(prg) prg.BeginInvoke(New Action(AddressOf ReportScreen.DlgCtl(Of Button)(prg, "btnCancel").PerformClick)))
                scr.Press(Keys.F1)
                Assert.Equal("処理を中止しました。", scr.Messages.Last())
                ' After the cancel, only sheet 0 is left and printing stays disabled.
                Assert.Equal(1, Spread(scr).Sheets.Count)
                Assert.False(scr.Form.btnF10.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub SyosaiSetsItsConditionsAndTheListIsMadeAgain()
            Using scr As ReportScreen = Open()
                Conditions(scr, C_SOUKO_HIN)
                scr.Press(Keys.F1)
                Assert.Equal(4, Spread(scr).Sheets.Count)
                scr.OnDialog(Of FRM_LZ11_002)(
                    Sub(dlg)
                        ' Choosing the office in the 詳細設定 combo changes the warehouses the list
                        ' covers.
                        FK04_GetComboSelectIndex(ReportScreen.DlgCtl(Of Ctl_GcColorCombo)(dlg, "cboJigyou"), "LZJ1", True, -1, 0)
                        ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_EndZan0").Checked = True
                        ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                    End Sub)
                ' Closing 詳細設定 with OK remakes the list without pressing F1.
                scr.Ctl(Of Button)("btnSyosai").PerformClick()
                scr.Pump()
                Assert.Empty(scr.Messages)
                ' Office LZJ1 leaves out the transit warehouse; no row without closing stock is left.
                Dim spd As FpSpread = Spread(scr)
                Assert.Equal(New String() {"第一倉庫", "第二倉庫"}, {spd.Sheets(1).SheetName, spd.Sheets(2).SheetName})
                Assert.Equal(3, spd.Sheets.Count)
                ' Without the transit warehouse, receipt and issue drop from 15 to 4 + 8 = 12 and
                ' 12 + 0 = 12. Its closing of 0 leaves the closing and amount totals unchanged.
                Assert.Equal(L("", KaisyaNm, 85D, 36.5D, 15D, 12D, 12D, 106.5D, 19960D), Line(spd.Sheets(2), 4))
            End Using
        End Sub

        <Fact>
        Public Sub F10PreviewsOrPrintsTheList()
            Using scr As ReportScreen = Open()
                Conditions(scr, C_SOUKO_HIN)
                scr.Press(Keys.F1)
                ' The preview is returned as comma-joined text, so the test only checks that one
                ' row's fields appear in it.
                Dim text As String = scr.PreviewF10()
                Assert.Contains(",LZT02,台帳商品Ｂ 規格B,最終仕入,", text)

                Dim printed As String = scr.PrintF10("商品在庫一覧表")
                Assert.Empty(scr.Messages)
                ' A page per warehouse: the rows from row 10, the warehouse in the heading.
                Using wb As New XLWorkbook(printed)
                    Assert.Equal(3, wb.Worksheets.Count)
                    Dim ws As IXLWorksheet = wb.Worksheet(1)
                    ' B4 holds the warehouse code for the sheet.
                    Assert.Equal("LZW1", ws.Cell("B4").GetString())
                    Assert.Equal("LZT01", ws.Cell("B10").GetString())
                    Assert.Equal(28.5D, ws.Cell("P10").GetValue(Of Decimal)())
                    ' Rows 10 to 12 are the three products and row 13 is the warehouse total. On
                    ' the third sheet, the company total follows in row 14.
                    Assert.Equal(88.5D, ws.Cell("P13").GetValue(Of Decimal)())
                    Assert.True(ws.Cell("C13").Style.Font.Bold)
                    Assert.Equal(106.5D, wb.Worksheet(3).Cell("P14").GetValue(Of Decimal)())
                End Using
            End Using
        End Sub

        <Fact>
        Public Sub F11WritesTheListIntoTheChosenWorkbook()
            Dim out As String = Path.Combine(Path.GetTempPath(), "LZ11Tests.xlsx")
            File.Delete(out)
            Using scr As ReportScreen = Open()
                Conditions(scr, C_SOUKO_HIN)
                scr.Press(Keys.F1)
                ' The save dialog is answered with this path before F11 is pressed.
                scr.OnSaveDialog(out)
                scr.Press(Keys.F11)
            End Using
            ' The conversion macro made the pages one list on a sheet named after the file.
            Using wb As New XLWorkbook(out)
                Dim ws As IXLWorksheet = wb.Worksheets.Single()
                Assert.Equal("LZ11Tests", ws.Name)
                Assert.Equal("LZT01", ws.Cell("B10").GetString())
                ' The company total row is located by its label in column C. Its closing quantity
                ' is read from P and its amount from R.
                Dim total As IXLCell = ws.Column("C").CellsUsed().Single(Function(c) c.GetString().Trim() = KaisyaNm)
                Assert.Equal(106.5D, ws.Cell(total.Address.RowNumber, "P").GetValue(Of Decimal)())
                Assert.Equal(19960D, ws.Cell(total.Address.RowNumber, "R").GetValue(Of Decimal)())
            End Using
        End Sub

        ''' <summary>The process started with PI_Exe for this test's terminal, by its command line</summary>
        Private Shared Function StartedLedger(ByVal PI_Exe As String) As KeyValuePair(Of Integer, String())
            ' Each numeric directory under /proc is a process. Its cmdline holds the arguments
            ' separated by NUL characters, which is why the split is on ChrW(0).
            For Each dir As String In Directory.GetDirectories("/proc")
                Dim pid As Integer
                If Not Integer.TryParse(Path.GetFileName(dir), pid) Then Continue For
                Dim args() As String
                Try
                    args = File.ReadAllText(Path.Combine(dir, "cmdline")).Split(ChrW(0))
                Catch ex As IOException
                    Continue For
                End Try
                Dim at As Integer = Array.FindIndex(args, Function(a) a.EndsWith(PI_Exe))
                ' The terminal ID must come after the executable, so a ledger started for another
                ' terminal is not taken. Empty strings, including the one left by the trailing
                ' NUL, are dropped from the returned arguments.
                If at >= 0 AndAlso Array.IndexOf(args, C_TANID) > at Then
                    Return New KeyValuePair(Of Integer, String())(pid, args.Skip(at + 1).Where(Function(a) a <> "").ToArray())
                End If
            Next
            ' When no process matches, the result is pid 0 with no arguments; the callers skip
            ' Kill for that case.
            Return New KeyValuePair(Of Integer, String())(0, Nothing)
        End Function

        ''' <summary>Whether the ledger PI_PgId registered its window for this terminal (waits for its start)</summary>
        Private Shared Function Registered(ByVal PI_PgId As String) As Boolean
            ' The check polls every 200 ms for up to 30 seconds. It succeeds only when exactly one
            ' row for this program and terminal has a window handle other than 0.
            Dim until As Date = Now.AddSeconds(30)
            Do
                If Count("C14_ACTIVE_PG", "PG_ID = @p0 AND TANID = @p1 AND HWND <> 0", PI_PgId, C_TANID) = 1 Then Return True
                Threading.Thread.Sleep(200)
            Loop While Now < until
            Return False
        End Function

        ''' <summary>Double-clicks a row of the list as its user does</summary>
        Private Shared Sub DoubleClick(ByVal PI_Scr As ReportScreen, ByVal PI_Row As Integer)
            ' The event args are built through a non-public constructor with the given row and
            ' column 6, the name column. The form's private handler is then invoked as a
            ' double-click would invoke it.
            Dim e As Object = Activator.CreateInstance(GetType(CellClickEventArgs), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, New Object() {PI_Row, 6}, Nothing)
            GetType(FRM_LZ11_001).GetMethod("spdMain_CellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(PI_Scr.Form, New Object() {Spread(PI_Scr), e})
            PI_Scr.Pump()
        End Sub

        <Fact>
        Public Sub DoubleClickStartsTheLedgerOfTheRowWithItsConditions()
            Using scr As ReportScreen = Open()
                Conditions(scr, C_SOUKO_HIN)
                scr.Press(Keys.F1)
                ' Sheet 2 is the second warehouse, so the ledger is expected to start with LZW2
                ' and the first row's product LZT01.
                Spread(scr).ActiveSheetIndex = 2
                DoubleClick(scr, 0)
                Dim lz12 As KeyValuePair(Of Integer, String()) = StartedLedger("FkHb_LZ12.exe")
                Try
                    Assert.Empty(scr.Messages)
                    ' 会社・担当・端末・端末名・起動時表示・倉庫・商品・期間・並び順・倉庫事業所（空は Blank）
                    Assert.Equal(New String() {FK01.gstrKaiCd, FK01.gstrInpMan, C_TANID, FK01.gstrTanmatuName, "0", "LZW2", "LZT01", "20250301", "20250331", "0", "Blank"}, lz12.Value)
                    ' The ledger came up: its window is registered for this terminal.
                    Assert.True(Registered("LZ12"))
                    ' A ledger on show is not started twice.
                    DoubleClick(scr, 1)
                    Assert.Equal("商品台帳は表示中です。先に閉じてください", scr.Messages.Single())
                Finally
                    ' The ledger is killed in Finally, so a failed assert does not leave the
                    ' process running for later tests.
                    If lz12.Key <> 0 Then Process.GetProcessById(lz12.Key).Kill()
                End Try

                ' The lot list starts the lot ledger with the row's lot.
                Conditions(scr, C_SOUKO_HIN_LOT)
                ' The lot number filter is cleared so that both lots are listed. Row 1 of the
                ' first sheet is LZT03's lot L-B, which is passed to the lot ledger.
                scr.Ctl(Of Control)("txtLotNo").Text = ""
                scr.Press(Keys.F1)
                DoubleClick(scr, 1)
                Dim lz14 As KeyValuePair(Of Integer, String()) = StartedLedger("FkHb_LZ14.exe")
                Try
                    Assert.Equal(New String() {FK01.gstrKaiCd, FK01.gstrInpMan, C_TANID, FK01.gstrTanmatuName, "0", "LZW1", "LZT03", "L-B", "20250301", "20250331", "0", "Blank"}, lz14.Value)
                    Assert.True(Registered("LZ14"))
                Finally
                    If lz14.Key <> 0 Then Process.GetProcessById(lz14.Key).Kill()
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub ClosingSavesTheSettingsThatTheNextStartRestores()
            Using scr As ReportScreen = Open()
                ' The first start with no ini shows the defaults: 倉庫別商品順 is selected and preview
                ' is on.
                Assert.Equal(15, scr.Ctl(Of Ctl_GcColorCombo)("cboTyohyo").Items.Count)
                Assert.Equal(C_SOUKO_HIN, scr.Ctl(Of Ctl_GcColorCombo)("cboTyohyo").SelectedIndex)
                Assert.True(scr.Ctl(Of CheckBox)("chkPreview").Checked)
                Conditions(scr, C_SOUKO_HIN)
                scr.Ctl(Of CheckBox)("chkPreview").Checked = False
                scr.OnDialog(Of FRM_LZ11_002)(
                    Sub(dlg)
                        ReportScreen.DlgCtl(Of RadioButton)(dlg, "radZaikoKoe").Checked = True
                        ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_Hassei0").Checked = True
                        ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                    End Sub)
                scr.Ctl(Of Button)("btnSyosai").PerformClick()
                scr.Pump()
                ' Closing the form is what writes the settings to the ini that the second Open
                ' reads.
                scr.Form.Close()
            End Using
            Using scr As ReportScreen = Open()
                Assert.False(scr.Ctl(Of CheckBox)("chkPreview").Checked)
                Dim shown() As Boolean = Nothing
                scr.OnDialog(Of FRM_LZ11_002)(
                    Sub(dlg)
                        shown = {ReportScreen.DlgCtl(Of RadioButton)(dlg, "radZaikoKoe").Checked, ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_Hassei0").Checked,
                                 ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_EndZan0").Checked}
                        ReportScreen.DlgCtl(Of Button)(dlg, "btnCancel").PerformClick()
                    End Sub)
                scr.Ctl(Of Button)("btnSyosai").PerformClick()
                scr.Pump()
                ' The two options saved on close come back set. chkJogai_EndZan0, which was never
                ' set, stays off.
                Assert.Equal(New Boolean() {True, True, False}, shown)
            End Using
        End Sub

    End Class

End Namespace

Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports FarPoint.Win.Spread
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace LS41

    ''' <summary>
    ''' FkHb_LS41 仕入分析表 on purchase slips 9741xxx of April–July 2019 and of the previous year:
    ''' suppliers TS41A–C (class TB41), products TH41A (class TG41, spec Φ10) and TH41B (class TG42).
    ''' 2019: TS41A 4/10 TH41A 10 (1,000), 5/15 TH41B 5 (500), 7/01 TH41A 7 (700); TS41B 6/01 TH41A 20 (2,000).
    ''' 2018: TS41A 4/20 TH41A 12 (1,200); TS41B 5/05 TH41B 10 (1,000); TS41C 6/25 TH41A 3 (300).
    ''' </summary>
    Public Class LS41Tests
        Implements IDisposable

        ''' <summary>
        ''' Settings file of the screen; the constructor deletes it so each test starts with no
        ''' saved window bounds or detail settings.
        ''' </summary>
        Private ReadOnly m_Ini As String = Path.Combine(Path.GetTempPath(), "LS41Tests.ini")
        ''' <summary>
        ''' Workbook the F10 tests save through the save dialog.
        ''' </summary>
        Private ReadOnly m_Out As String = Path.Combine(Path.GetTempPath(), "LS41Tests.xlsx")
        Private ReadOnly m_Saved() As String

        Public Sub New()
            StartSession()
            ' Read after StartSession, so Dispose restores the values in place once the session
            ' has started.
            m_Saved = New String() {FK01.gstrPgID, FK01.gstrPgNm, FK01.gstrMyPgIniFullPath}
            FK01.gstrPgID = "LS41"
            FK01.gstrPgNm = "仕入分析表"
            FK01.gstrMyPgIniFullPath = m_Ini
            ' File.Delete does nothing for a missing file, so a first run does not fail here.
            File.Delete(m_Ini)
            File.Delete(m_Out)
            ' Cleanup before PutData removes rows a failed run left, which would otherwise collide
            ' with the inserts or swell the totals.
            Cleanup()
            PutData()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            FK01.gstrPgID = m_Saved(0)
            FK01.gstrPgNm = m_Saved(1)
            FK01.gstrMyPgIniFullPath = m_Saved(2)
        End Sub

        Private Shared Sub Cleanup()
            Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD LIKE 'TS41%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M41_SIRSK_BNR WHERE SIRSK_BNR_CD = 'TB41' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'TH41%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M51_HIN_BNR WHERE HIN_BNR_CD IN ('TG41', 'TG42') AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM D31_SIR_HD WHERE DATA_NO BETWEEN 9741000 AND 9741999 AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM D32_SIR_BD WHERE DATA_NO BETWEEN 9741000 AND 9741999 AND KAISYA_CD = @KAISYA_CD")
        End Sub

        Private Shared Sub PutData()
            ' All three suppliers get class TB41, the extract class the supplier tests use.
            Exec("INSERT INTO M41_SIRSK_BNR (KAISYA_CD, SIRSK_BNR_KBN, SIRSK_BNR_CD, SIRSK_BNR_NM) VALUES (@KAISYA_CD, '1', 'TB41', '分析仕入類')")
            For Each s As String() In {New String() {"TS41A", "分析仕入Ａ"}, New String() {"TS41B", "分析仕入Ｂ"}, New String() {"TS41C", "分析仕入Ｃ"}}
                Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_RM, SIRSK_BNR_CD1) VALUES (@KAISYA_CD, @p0, @p1, @p1, 'TB41')", s(0), s(1))
            Next
            Exec("INSERT INTO M51_HIN_BNR (KAISYA_CD, HIN_BNR_KBN, HIN_BNR_CD, HIN_BNR_NM) VALUES (@KAISYA_CD, '1', 'TG41', '分析商品甲'), (@KAISYA_CD, '1', 'TG42', '分析商品乙')")
            ' TH41A carries the spec Φ10 in HIN_NM2, shown as the fourth column of the product
            ' ranking; each product has its own class, so each trend sheet by class holds one
            ' product.
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, HIN_NM2, HIN_BNR_CD1) VALUES (@KAISYA_CD, 'TH41A', '分析品Ａ', '分析品Ａ', 'Φ10', 'TG41'), (@KAISYA_CD, 'TH41B', '分析品Ｂ', '分析品Ｂ', '', 'TG42')")
            ' Data no., supplier, date, product, quantity, amount. Slip 9741004 of 7/01 falls
            ' outside the April-June periods, and the 2018 slips are last year for them.
            For Each r As Object() In {New Object() {9741001, "TS41A", "20190410", "TH41A", 10D, 1000D}, New Object() {9741002, "TS41A", "20190515", "TH41B", 5D, 500D},
                                       New Object() {9741003, "TS41B", "20190601", "TH41A", 20D, 2000D}, New Object() {9741004, "TS41A", "20190701", "TH41A", 7D, 700D},
                                       New Object() {9741005, "TS41A", "20180420", "TH41A", 12D, 1200D}, New Object() {9741006, "TS41B", "20180505", "TH41B", 10D, 1000D},
                                       New Object() {9741007, "TS41C", "20180625", "TH41A", 3D, 300D}}
                ' @p1 takes the date r(2) and @p2 the supplier r(1); DEN_NO repeats DATA_NO and
                ' JIGYOU_CD is blank.
                Exec("INSERT INTO D31_SIR_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, SIRSK_CD, JIGYOU_CD) VALUES (@KAISYA_CD, @p0, @p0, @p1, @p2, '')", r(0), r(2), r(1))
                ' One line per slip, TANKA fixed at 100, the amount in both KIN and ZEIOFF.
                Exec("INSERT INTO D32_SIR_BD (KAISYA_CD, DATA_NO, MEI_SEQ, DENKU_CD, HIN_CD, SUR, TANKA, KIN, ZEIOFF) VALUES (@KAISYA_CD, @p0, 1, '110', @p1, @p2, 100, @p3, @p3)", r(0), r(3), r(4), r(5))
            Next
        End Sub

        Private Shared Function Open() As ReportScreen
            ' Clears m_Joken of MDL_LS41_Main before each screen, so conditions kept by an earlier
            ' test's screen do not carry into this one.
            ReportScreen.SetModuleValue(GetType(FRM_LS41_001), "MDL_LS41_Main", "m_Joken", Nothing)
            Return New ReportScreen(Function() New FRM_LS41_001())
        End Function

        ''' <summary>Report type (0 順位表, 1 推移表), target (0 仕入先, 1 商品), period as typed, the extract class</summary>
        Private Shared Sub Conditions(ByVal PI_Scr As ReportScreen, ByVal PI_Tyohyo As Integer, ByVal PI_Syukei As Integer,
                                      ByVal PI_Fr As String, ByVal PI_To As String, ByVal PI_Bassui As String)
            PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboTyohyo").SelectedIndex = PI_Tyohyo
            PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboSyukei").SelectedIndex = PI_Syukei
            PI_Scr.Ctl(Of Control)("txtKikanFr").Text = PI_Fr
            PI_Scr.Ctl(Of Control)("txtKikanTo").Text = PI_To
            Dim bassui As Ctl_GcCdBox = PI_Scr.Ctl(Of Ctl_GcCdBox)("txtBassui")
            bassui.Text = PI_Bassui
            ' CdCheck runs the box's own check on the code just set; the trend test by product
            ' class passes an empty code and gets every class.
            bassui.CdCheck()
        End Sub

        ''' <summary>The texts of a grid row, joined with "|"</summary>
        Private Shared Function RowText(ByVal PI_Sheet As SheetView, ByVal PI_Row As Integer) As String
            ' Hidden columns are left out, so the amount kept hidden beside a quantity ranking is
            ' not part of the text.
            Return String.Join("|", Enumerable.Range(0, PI_Sheet.ColumnCount).Where(Function(c) PI_Sheet.Columns(c).Visible).Select(Function(c) PI_Sheet.Cells(PI_Row, c).Text))
        End Function

        Private Shared Function Rows(ByVal PI_Sheet As SheetView) As String()
            Return Enumerable.Range(0, PI_Sheet.RowCount).Select(Function(r) RowText(PI_Sheet, r)).ToArray()
        End Function

        Private Shared Function Detail(ByVal PI_Scr As ReportScreen, ByVal PI_Set As Action(Of FRM_LS41_002)) As Boolean
            Dim enabled As Boolean = False
            ' Registered before the click, since the click opens the dialog; the handler records
            ' whether the top-count box was enabled when the dialog showed, applies PI_Set and
            ' confirms with OK.
            PI_Scr.OnDialog(Of FRM_LS41_002)(
                Sub(dlg)
                    enabled = ReportScreen.DlgCtl(Of Control)(dlg, "txtTopKensu").Enabled
                    PI_Set(dlg)
                    ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                End Sub)
            PI_Scr.Ctl(Of Button)("btnSyosai").PerformClick()
            ' The tests read the grid right after Detail without pressing F1 again, so the
            ' dialog's OK redoes the result; Pump lets that finish.
            PI_Scr.Pump()
            Return enabled
        End Function

        <Fact>
        Public Sub F1RanksTheSuppliersOfTheExtractClassByAmountWithThePreviousYear()
            Using scr As ReportScreen = Open()
                Conditions(scr, 0, 0, "20190401", "20190630", "TB41")
                ' TS41B 2,000 is 2,000/3,500 = 57.1% and 200.0% of its 1,000 last year; TS41A
                ' 1,000 + 500 = 1,500 is 42.9%, 100.0% running, 125.0% of 1,200 (its 7/01 slip is
                ' outside). TS41C bought nothing this year and is excluded, so last year totals
                ' 1,200 + 1,000 = 2,200 and 3,500/2,200 = 159.1%.
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' rank, code, name, amount, share, running share, growth (this / last year), last year
                Assert.Equal(New String() {
                    "1|TS41B|分析仕入Ｂ|2,000|57.1%|57.1%|200.0%|1,000",
                    "2|TS41A|分析仕入Ａ|1,500|42.9%|100.0%|125.0%|1,200",
                    "|合計||3,500|100.0%||159.1%|2,200"}, Rows(scr.Sheet))
                Assert.Equal("仕入金額", scr.Sheet.ColumnHeader.Cells(0, 4).Text)
                ' The total is the one frozen trailing row, and F10 becomes usable once a result
                ' is shown.
                Assert.Equal(1, scr.Sheet.FrozenTrailingRowCount)
                Assert.True(scr.Form.btnF10.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub F1RanksTheProductsOfTheExtractClassByQuantity()
            Using scr As ReportScreen = Open()
                Conditions(scr, 0, 1, "20190401", "20190630", "TG41")
                ' Ranking by quantity: TH41A 10 + 20 = 30 this year against 12 + 3 = 15 last year,
                ' 200.0%.
                scr.Ctl(Of RadioButton)("radSur").Checked = True
                scr.Press(Keys.F1)
                Assert.Equal(New String() {"1|TH41A|分析品Ａ|Φ10|30|100.0%|100.0%|200.0%|15", "|合計|||30|100.0%||200.0%|15"}, Rows(scr.Sheet))
                ' The header follows the choice, and hidden column 9 still holds the amount 1,000
                ' + 2,000 = 3,000.
                Assert.Equal("仕入数量", scr.Sheet.ColumnHeader.Cells(0, 4).Text)
                ' The amount beside the quantity stays hidden.
                Assert.Equal(3000D, CDec(scr.Sheet.Cells(0, 9).Value))
            End Using
        End Sub

        ''' <summary>詳細設定 without the zero exclusion shows the supplier bought from only last year (to the period's last day), and a top count folds the rest into その他.</summary>
        <Fact>
        Public Sub SyosaiKeepsZeroRowsOfLastYearAndFoldsBeyondTheTopCount()
            Using scr As ReportScreen = Open()
                Conditions(scr, 0, 0, "20190401", "20190630", "TB41")
                ' Without the zero exclusion TS41C comes back with 0 and last year's 300, raising
                ' last year's total to 2,500 and the growth to 3,500/2,500 = 140.0%; Detail
                ' returns True as the top-count box is enabled for a ranking.
                Assert.True(Detail(scr, Sub(dlg) ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_0").Checked = False))
                Assert.Equal("3|TS41C|分析仕入Ｃ|0|0.0%|100.0%|0.0%|300", RowText(scr.Sheet, 2))
                Assert.Equal("|合計||3,500|100.0%||140.0%|2,500", RowText(scr.Sheet, 3))

                ' Top count 1 keeps TS41B and folds TS41A and TS41C into その他 (2件): 1,500 this year
                ' against 1,200 + 300 = 1,500 last year, 100.0%.
                Detail(scr, Sub(dlg) CType(ReportScreen.DlgCtl(Of Control)(dlg, "txtTopKensu"), Ctl_GcColorNum).Value = 1D)
                Assert.Equal(New String() {
                    "1|TS41B|分析仕入Ｂ|2,000|57.1%|57.1%|200.0%|1,000",
                    "|その他|2件|1,500|42.9%|100.0%|100.0%|1,500",
                    "|合計||3,500|100.0%||140.0%|2,500"}, Rows(scr.Sheet))
            End Using
        End Sub

        <Fact>
        Public Sub F1ShowsTheMonthlyTrendOfEachSupplierWithLastYearAndTheTotal()
            Using scr As ReportScreen = Open()
                Conditions(scr, 1, 0, "201904", "201906", "TB41")
                ' Three month columns start at column 6, then 合計 and 月平均, which divides by the
                ' three months: TS41B 2,000/3 = 667, the total 3,500/3 = 1,167. 前年比 is blank where
                ' last year is 0, TS41C is listed though it bought nothing this year, and June's
                ' total ratio is 2,000/300 = 666.7%.
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                Assert.Equal("仕入先別", scr.Sheet.SheetName)
                Assert.Equal(New String() {"2019年04月度", "2019年05月度", "2019年06月度", "合計", "月平均"},
                             Enumerable.Range(6, 5).Select(Function(c) scr.Sheet.ColumnHeader.Cells(0, c).Text).ToArray())
                ' Each code has three rows (its code and name span them)
                Assert.Equal(New String() {
                    "TS41A|分析仕入Ａ|当年実績|1,000|500|0|1,500|500",
                    "TS41A|分析仕入Ａ|前年実績|1,200|0|0|1,200|400",
                    "TS41A|分析仕入Ａ|前年比|83.3%|||125.0%|",
                    "TS41B|分析仕入Ｂ|当年実績|0|0|2,000|2,000|667",
                    "TS41B|分析仕入Ｂ|前年実績|0|1,000|0|1,000|333",
                    "TS41B|分析仕入Ｂ|前年比||0.0%||200.0%|",
                    "TS41C|分析仕入Ｃ|当年実績|0|0|0|0|0",
                    "TS41C|分析仕入Ｃ|前年実績|0|0|300|300|100",
                    "TS41C|分析仕入Ｃ|前年比|||0.0%|0.0%|",
                    "|合計|当年実績|1,000|500|2,000|3,500|1,167",
                    "|合計|前年実績|1,200|1,000|300|2,500|833",
                    "|合計|前年比|83.3%|50.0%|666.7%|140.0%|"}, Rows(scr.Sheet))
                ' Code and name span the three rows of each code, and the three total rows are
                ' frozen at the bottom.
                Assert.Equal(3, scr.Sheet.Cells(0, 2).RowSpan)
                Assert.Equal(3, scr.Sheet.FrozenTrailingRowCount)
            End Using
        End Sub

        ''' <summary>The longest trend the period check lets through, two years on from the first month, shows all its 25 months</summary>
        <Fact>
        Public Sub TrendOfTwoYearsShowsTheLastMonthToo()
            Using scr As ReportScreen = Open()
                ' 201804 to 202004 is 25 months, so the month columns run 6 to 30 and 合計 sits in
                ' column 31.
                Conditions(scr, 1, 0, "201804", "202004", "TB41")
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                Assert.Equal(New String() {"2018年04月度", "2020年04月度", "合計"},
                             New Integer() {6, 30, 31}.Select(Function(c) scr.Sheet.ColumnHeader.Cells(0, c).Text).ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub TrendByProductClassGivesASheetForEachClass()
            Using scr As ReportScreen = Open()
                Conditions(scr, 1, 1, "201904", "201906", "")
                scr.Ctl(Of Ctl_GcColorCombo)("cboSort").SelectedIndex = 1
                ' Without an extract class each product class gets a sheet named after it: TH41A
                ' has 1,000 in April and 2,000 in June (3,000, average 1,000) against 1,200 and
                ' 300 last year; TH41B has 500 in May, average 167.
                scr.Press(Keys.F1)
                Dim spd As FpSpread = scr.Ctl(Of FpSpread)("spdMain")
                Dim ko As SheetView = spd.Sheets.Cast(Of SheetView)().Single(Function(s) s.SheetName = "分析商品甲")
                Dim otsu As SheetView = spd.Sheets.Cast(Of SheetView)().Single(Function(s) s.SheetName = "分析商品乙")
                Assert.Equal("TH41A|分析品Ａ|当年実績|1,000|0|2,000|3,000|1,000", RowText(ko, 0))
                Assert.Equal("TH41A|分析品Ａ|前年実績|1,200|0|300|1,500|500", RowText(ko, 1))
                Assert.Equal("TH41B|分析品Ｂ|当年実績|0|500|0|500|167", RowText(otsu, 0))
                ' The three total rows end each sheet, so RowCount - 3 is its 当年実績 row.
                Assert.Equal("|合計|当年実績|0|500|0|500|167", RowText(otsu, otsu.RowCount - 3))
            End Using
        End Sub

        <Fact>
        Public Sub F1ChecksThePeriodAndSaysWhenNothingWasBought()
            Using scr As ReportScreen = Open()
                ' From after To is refused first; 201801-202002 runs past the two-year limit that
                ' 201804-202004 keeps; 2017 has no slips, so the last search finds nothing.
                Conditions(scr, 0, 0, "20190630", "20190401", "TB41")
                scr.Press(Keys.F1)
                Conditions(scr, 1, 0, "201801", "202002", "TB41")
                scr.Press(Keys.F1)
                Conditions(scr, 0, 0, "20170401", "20170630", "TB41")
                scr.Press(Keys.F1)
                Assert.Equal(New String() {"期間の範囲指定が不正です", "期間の範囲は２年以内を指定してください", "集計結果は０件でした。"}, scr.Messages.ToArray())
                ' After the empty result F10 is no longer usable.
                Assert.False(scr.Form.btnF10.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub F10WritesTheRankingIntoTheWorkbookThroughTheTemplateMacro()
            Using scr As ReportScreen = Open()
                Conditions(scr, 0, 0, "20190401", "20190630", "TB41")
                scr.Press(Keys.F1)
                ' The save dialog is answered with m_Out before F10 opens it.
                scr.OnSaveDialog(m_Out)
                scr.Press(Keys.F10)
                Assert.Empty(scr.Messages)
            End Using
            ' Read after the screen is closed, as Shift_JIS: the first line holds the chosen
            ' workbook path, and index 3 the first ranking row, tab separated, with an empty field
            ' between the name and the amount.
            Dim work() As String = File.ReadAllLines(Path.Combine(FK01.gstrMyTmpDirNm, "wk_仕入分析表.txt"), Encoding.GetEncoding("shift_jis"))
            Assert.Equal(m_Out, work(0))
            Assert.StartsWith("1" & vbTab & "TS41B" & vbTab & "分析仕入Ｂ" & vbTab & vbTab & "2000", work(3))
            Assert.Contains(vbTab & "57.1%" & vbTab & "57.1%" & vbTab & "200.0%" & vbTab & "1000", work(3))
            Using wb As New XLWorkbook(m_Out)
                Dim ws As IXLWorksheet = wb.Worksheets.Single()
                Assert.Equal("仕 入 先 別", ws.Cell("A1").GetString())
                Assert.Equal("期間: 2019/04/01～2019/06/30", ws.Cell("B1").GetString())
                Assert.Equal("仕入金額", ws.Cell("B2").GetString())
                ' Row 4 holds the second-ranked TS41A with 1,500, and row 5 the total 3,500.
                Assert.Equal("TS41A", ws.Cell("B4").GetString())
                Assert.Equal(1500D, ws.Cell("E4").GetValue(Of Decimal)())
                Assert.Equal("合計", ws.Cell("B5").GetString())
                Assert.Equal(3500D, ws.Cell("E5").GetValue(Of Decimal)())
            End Using
        End Sub

        <Fact>
        Public Sub F10WritesTheTrendIntoTheWorkbook()
            Using scr As ReportScreen = Open()
                Conditions(scr, 1, 0, "201904", "201906", "TB41")
                scr.Press(Keys.F1)
                scr.OnSaveDialog(m_Out)
                scr.Press(Keys.F10)
                Assert.Empty(scr.Messages)
            End Using
            Using wb As New XLWorkbook(m_Out)
                Dim ws As IXLWorksheet = wb.Worksheets.Single()
                Assert.Equal("期間: 2019年04月～2019年06月", ws.Cell("B1").GetString())
                Assert.Equal(3D, ws.Cell("E1").GetValue(Of Decimal)())
                ' Month columns start at G, so June heads column I; each supplier takes three rows
                ' from row 3 with its code only on the first, so after three suppliers the totals
                ' begin on row 12, with 3,500 in the 合計 column J.
                Assert.Equal("2019年06月度", ws.Cell("I2").GetString())
                Assert.Equal(New String() {"TS41A", "分析仕入Ａ", "仕入金額", "当年実績", "1,000"}, {"C3", "D3", "E3", "F3", "G3"}.Select(Function(a) ws.Cell(a).GetString()).ToArray())
                Assert.Equal(New String() {"", "前年実績", "1,200"}, {"C4", "F4", "G4"}.Select(Function(a) ws.Cell(a).GetString()).ToArray())
                Assert.Equal("合計", ws.Cell("D12").GetString())
                Assert.Equal("3,500", ws.Cell("J12").GetString())
            End Using
        End Sub

        <Fact>
        Public Sub TheDetailSettingsAndTheWindowAreKeptInTheIni()
            Using scr As ReportScreen = Open()
                Conditions(scr, 0, 0, "20190401", "20190630", "TB41")
                Detail(scr, Sub(dlg)
                                CType(ReportScreen.DlgCtl(Of Control)(dlg, "txtTopKensu"), Ctl_GcColorNum).Value = 5D
                                ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_0").Checked = False
                            End Sub)
                ' Closing the form writes the bounds and the detail settings to m_Ini, which the
                ' second screen reads.
                scr.Form.SetBounds(40, 30, 900, 650)
                scr.Form.Close()
            End Using
            Dim val As String = ""
            ' The top count is stored in section FRM_LS41_001 under Juni_TopKensu.
            Com05_IniGet(m_Ini, "FRM_LS41_001", "Juni_TopKensu", val)
            Assert.Equal("5", val)
            Using scr As ReportScreen = Open()
                ' A new screen takes its bounds from the ini.
                Assert.Equal(New Rectangle(40, 30, 900, 650), scr.Form.Bounds)
                Dim shown As Decimal? = Nothing
                Dim jogai As Boolean = True
                ' This handler only reads the dialog's values and closes it without OK, so nothing
                ' is changed.
                scr.OnDialog(Of FRM_LS41_002)(
                    Sub(dlg)
                        shown = CType(ReportScreen.DlgCtl(Of Control)(dlg, "txtTopKensu"), Ctl_GcColorNum).Value
                        jogai = ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_0").Checked
                        dlg.Close()
                    End Sub)
                scr.Ctl(Of Button)("btnSyosai").PerformClick()
                scr.Pump()
                Assert.Equal(5D, shown)
                Assert.False(jogai)
            End Using
        End Sub

    End Class

End Namespace

Imports System.Windows.Forms
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ11
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace LZ12

    ''' <summary>
    ''' FkHb_LZ12 商品台帳 over March 2025 on the stock of <see cref="StockRows"/> (terminal TLZ12):
    ''' started with LZ11's arguments or from the menu, the exclusions, the stock-date setting.
    ''' </summary>
    Public Class LZ12Tests
        Implements IDisposable

        ''' <summary>
        ''' Captured before the constructor overwrites the three globals, and invoked in Dispose
        ''' after Cleanup.
        ''' </summary>
        Private ReadOnly m_Restore As Action

        ''' <summary>
        ''' The order matters. The globals are kept before they change, and the program ID and
        ''' terminal set here are what the active-program row is checked against. The stock-date
        ''' setting starts at 0, under which a purchase counts on its slip day.
        ''' </summary>
        Public Sub New()
            StartSession()
            m_Restore = KeepGlobals("gstrPgID", "gstrTanmatu", "gunyZAIKO_KJN")
            FK01.gstrPgID = "LZ12"
            FK01.gstrTanmatu = "TLZ12"
            FK01.gunyZAIKO_KJN = CType(0, FKDef.genmZaikoKjn)
            PutData()
        End Sub

        ''' <summary>
        ''' Clears the stock rows first, then puts the globals back.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            m_Restore()
        End Sub

        ''' <summary>
        ''' The screen as Sub Main opens it: the conditions initialised, then taken from the start
        ''' arguments after company and user (terminal, terminal name, and what LZ11 adds).
        ''' </summary>
        Private Shared Function Open(ByVal ParamArray PI_AddParam() As String) As ReportScreen
            ' The extra arguments are the terminal and terminal name, followed, when started from
            ' LZ11, by LZ11's seven values, among them the warehouse, the product and the period.
            Return ReportScreen.OpenWithParam(GetType(FRM_LZ12_001), "MDL_LZ12_Main", "MDL_LZ12_Main", Function() New FRM_LZ12_001(), PI_AddParam)
        End Function

        ''' <summary>Warehouse, product, day, slip type, purchase, sale, receipt, issue and balance of a ledger row</summary>
        Private Shared Function Mv(ByVal PI_Scr As ReportScreen, ByVal PI_Row As Integer) As Object()
            ' Quantity cells hold the empty string where a row has no figure and a Decimal where
            ' it has one, which is how the tests' expected arrays are written.
            Dim r() As Object = PI_Scr.Row(PI_Row)
            Return New Object() {r(FRM_LZ12_001.enmCol.SoukoCd), r(FRM_LZ12_001.enmCol.HinCd), r(FRM_LZ12_001.enmCol.Ymd), r(FRM_LZ12_001.enmCol.DenkuRm),
                                 r(FRM_LZ12_001.enmCol.SirSur), r(FRM_LZ12_001.enmCol.UriSur), r(FRM_LZ12_001.enmCol.NyuSur), r(FRM_LZ12_001.enmCol.SyuSur), r(FRM_LZ12_001.enmCol.ZanSur)}
        End Function

        ''' <summary>Warehouse and product of each opening row, in the ledger's order</summary>
        Private Shared Function Groups(ByVal PI_Scr As ReportScreen) As String()
            ' Reads every sheet row and keeps those whose slip-type cell reads 前残. Each group
            ' opens with exactly one such row, so the result lists the shown groups as
            ' warehouse/product.
            Return Enumerable.Range(0, PI_Scr.Sheet.RowCount).Where(Function(r) PI_Scr.Sheet.Cells(r, FRM_LZ12_001.enmCol.DenkuRm).Text = "前残").
                Select(Function(r) PI_Scr.Sheet.Cells(r, FRM_LZ12_001.enmCol.SoukoCd).Text & "/" & PI_Scr.Sheet.Cells(r, FRM_LZ12_001.enmCol.HinCd).Text).ToArray()
        End Function

        ''' <summary>March 2025, products LZT01-LZT02 of every warehouse, typed in</summary>
        Private Shared Sub Conditions(ByVal PI_Scr As ReportScreen)
            PI_Scr.Ctl(Of Control)("txtKikanFr").Text = "20250301"
            PI_Scr.Ctl(Of Control)("txtKikanTo").Text = "20250331"
            PI_Scr.Ctl(Of Control)("txtHinCdFr").Text = "LZT01"
            PI_Scr.Ctl(Of Control)("txtHinCdTo").Text = "LZT02"
        End Sub

        <Fact>
        Public Sub StartedWithLZ11sArgumentsShowsTheLedgerAtOnce()
            ' LZ11's arguments give warehouse LZW1 and product LZT01, and the product range's
            ' upper bound reads LZT01, so a single group shows as soon as the screen opens.
            Using scr As ReportScreen = Open("TLZ12", "TERM01", "0", "LZW1", "LZT01", "20250301", "20250331", "0", "Blank")
                Assert.Empty(scr.Messages)
                Assert.Equal("LZW1", scr.Ctl(Of Control)("txtSoukoCd").Text)
                Assert.Equal("LZT01", scr.Ctl(Of Control)("txtHinCdTo").Text)
                Assert.Equal(New Object() {"LZW1", "第一倉庫", "LZT01", "台帳商品Ａ 規格A"}, scr.Row(0).Take(4).ToArray())
                ' The opening 15 is the 10 carried at 01/31 plus the 5 bought on 02/10.
                Assert.Equal(New Object() {"LZW1", "LZT01", "", "前残", "", "", "", "", 15D}, Mv(scr, 0))
                Assert.Equal(New Object() {"LZW1", "LZT01", "2025/03/03", "仕入", 20.5D, "", "", "", 35.5D}, Mv(scr, 1))
                Assert.Equal("台帳仕入先", scr.Row(1)(FRM_LZ12_001.enmCol.SakiNm))
                Assert.Equal(New Object() {"LZW1", "LZT01", "2025/03/05", "売上", "", 8D, "", "", 27.5D}, Mv(scr, 2))
                Assert.Equal(New Object() {"LZW1", "LZT01", "2025/03/07", "完成品", "", "", 4D, "", 31.5D}, Mv(scr, 3))
                Assert.Equal(New Object() {"LZW1", "LZT01", "2025/03/11", "出庫", "", "", "", 1D, 30.5D}, Mv(scr, 4))
                Assert.Equal(New Object() {"LZW1", "LZT01", "2025/03/12", "移動", "", "", "", 2D, 28.5D}, Mv(scr, 5))
                Assert.Equal("（第二倉庫へ出庫）", scr.Row(5)(FRM_LZ12_001.enmCol.SakiNm))
                ' The closing totals are purchase 20.5, sale 8, receipt 4 from production and
                ' issue 1 + 2 = 3, giving 15 + 20.5 - 8 + 4 - 3 = 28.5. The April sale stays out,
                ' leaving seven rows in all.
                Assert.Equal(New Object() {"LZW1", "LZT01", "", "当残", 20.5D, 8D, 4D, 3D, 28.5D}, Mv(scr, 6))
                Assert.Equal(7, scr.Sheet.RowCount)
                ' Opening the screen registers it as running for program LZ12 on terminal TLZ12
                ' with a window handle.
                Assert.Equal(1, Count("C14_ACTIVE_PG", "PG_ID = 'LZ12' AND TANID = 'TLZ12' AND HWND <> 0"))
            End Using
        End Sub

        <Fact>
        Public Sub FromTheMenuItsConditionsAreTypedAndF1ShowsTheLedger()
            Using scr As ReportScreen = Open("TLZ12", "TERM01")
                Assert.Equal(0, scr.Sheet.RowCount)
                ' Started from the menu, the period begins on the first of the current month and
                ' nothing is shown until F1 is pressed.
                Assert.Equal(Today.ToString("yyyyMM", Globalization.CultureInfo.InvariantCulture) & "01", scr.Ctl(Of Control)("txtKikanFr").Text)
                Conditions(scr)
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' Groups are ordered by warehouse, then product. Row 9 is the third row of
                ' LZW1/LZT02: 50 carried, +10 on 03/04, -6 on 03/07, giving 54.
                Assert.Equal(New String() {"LZW1/LZT01", "LZW1/LZT02", "LZW2/LZT01", "LZW2/LZT02", "LZWT/LZT01", "LZWT/LZT02"}, Groups(scr))
                ' Production takes LZT02 out of LZW1 on the day it starts.
                Assert.Equal(New Object() {"LZW1", "LZT02", "2025/03/07", "部品", "", "", "", 6D, 54D}, Mv(scr, 9))
                ' The transit warehouse holds the moved goods from their issue to their receipt.
                scr.Ctl(Of Control)("txtSoukoCd").Text = "LZWT"
                scr.Press(Keys.F1)
                Assert.Equal(New String() {"LZWT/LZT01", "LZWT/LZT02"}, Groups(scr))
                ' The transit rows are dated by their in-out day: in on 03/12 and out on 03/14,
                ' with the balance going to 2, then 0.
                Assert.Equal(New Object() {"LZWT", "LZT01", "2025/03/12", "移動", "", "", 2D, "", 2D}, Mv(scr, 1))
                Assert.Equal(New Object() {"LZWT", "LZT01", "2025/03/14", "移動", "", "", "", 2D, 0D}, Mv(scr, 2))
                Assert.Equal(New Object() {"LZWT", "LZT01", "", "当残", 0D, 0D, 2D, 2D, 0D}, Mv(scr, 3))

                ' Without the stock slips the balances stay those of the stock ledger.
                scr.Ctl(Of CheckBox)("chkNskData").Checked = False
                scr.Ctl(Of Control)("txtSoukoCd").Text = "LZW2"
                ' LZW2/LZT01 shows only its two summary rows. The closing 7 is the ledger's 2 + 3
                ' + 2, although the 3 received and the 2 moved in are neither listed nor counted.
                scr.Press(Keys.F1)
                Assert.Equal(New Object() {"LZW2", "LZT01", "", "前残", "", "", "", "", 2D}, Mv(scr, 0))
                Assert.Equal(New Object() {"LZW2", "LZT01", "", "当残", 0D, 0D, 0D, 0D, 7D}, Mv(scr, 1))
            End Using
        End Sub

        <Fact>
        Public Sub TheTransitWarehouseBalancesAMoveToAWarehouseMissingFromTheMaster()
            ' With LZW2 gone from the warehouse master, the move into it still leaves LZWT at 2
            ' in, 2 out and a balance of 0.
            Exec("DELETE FROM M50_SOUKO WHERE SOUKO_CD = 'LZW2' AND KAISYA_CD = @KAISYA_CD")
            Using scr As ReportScreen = Open("TLZ12", "TERM01", "0", "LZWT", "LZT01", "20250301", "20250331", "0", "Blank")
                Assert.Equal(New Object() {"LZWT", "LZT01", "", "当残", 0D, 0D, 2D, 2D, 0D}, Mv(scr, 3))
            End Using
        End Sub

        <Theory>
        <InlineData("chkJogai_Hassei0", "LZW1/LZT01,LZW1/LZT02,LZW2/LZT01,LZWT/LZT01")>
        <InlineData("chkJogai_StartZan0", "LZW1/LZT01,LZW1/LZT02,LZW2/LZT02")>
        <InlineData("chkJogai_EndZan0", "LZW1/LZT01,LZW1/LZT02,LZW2/LZT01,LZW2/LZT02")>
        <InlineData("chkJogai_All0", "LZW1/LZT01,LZW1/LZT02,LZW2/LZT01,LZW2/LZT02,LZWT/LZT01")>
        Public Sub AnExclusionLeavesOutTheProductsWithoutWhatItNames(ByVal PI_Check As String, ByVal PI_Shown As String)
            ' On the arrival day LZW2's purchase of LZT01 falls into March: no opening stock there.
            FK01.gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd
            ' Each flag leaves out the groups whose named figure is zero. Movements drop
            ' LZW2/LZT02 and LZWT/LZT02; opening drops LZW2/LZT01 and both LZWT groups; closing
            ' drops both LZWT groups; all three together drop only LZWT/LZT02.
            Using scr As ReportScreen = Open("TLZ12", "TERM01")
                Conditions(scr)
                scr.Ctl(Of CheckBox)(PI_Check).Checked = True
                scr.Press(Keys.F1)
                Assert.Equal(PI_Shown.Split(","c), Groups(scr))
            End Using
        End Sub

        <Fact>
        Public Sub TheStockDateSettingDecidesWhetherAPurchaseCountsOnItsSlipOrItsArrivalDay()
            Using scr As ReportScreen = Open("TLZ12", "TERM01", "0", "LZW2", "LZT01", "20250301", "20250331", "0", "Blank")
                ' Slip day 2025/02/28: bought before March, so opening stock.
                Assert.Equal(New Object() {"LZW2", "LZT01", "", "前残", "", "", "", "", 2D}, Mv(scr, 0))
                ' Dated by its in-out day, move 991103 lands on 03/14 rather than its slip day
                ' 03/12. This gives 2 + 3 + 2 = 7, with four rows in all.
                Assert.Equal(New Object() {"LZW2", "LZT01", "2025/03/10", "入庫", "", "", 3D, "", 5D}, Mv(scr, 1))
                Assert.Equal(New Object() {"LZW2", "LZT01", "2025/03/14", "移動", "", "", 2D, "", 7D}, Mv(scr, 2))
                Assert.Equal(4, scr.Sheet.RowCount)

                ' Arrival day 2025/03/01: a March purchase.
                FK01.gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd
                ' Pressing F1 again rereads the data under the changed setting without reopening
                ' the screen.
                scr.Press(Keys.F1)
                Assert.Equal(New Object() {"LZW2", "LZT01", "", "前残", "", "", "", "", 0D}, Mv(scr, 0))
                Assert.Equal(New Object() {"LZW2", "LZT01", "2025/03/01", "仕入", 2D, "", "", "", 2D}, Mv(scr, 1))
                ' The closing receipts of 5 are the 3 received plus the 2 moved in, and the
                ' balance of 7 is the same under both settings.
                Assert.Equal(New Object() {"LZW2", "LZT01", "", "当残", 2D, 0D, 5D, 0D, 7D}, Mv(scr, 4))
            End Using
        End Sub

    End Class

End Namespace

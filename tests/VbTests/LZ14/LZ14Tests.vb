Imports System.Windows.Forms
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ11
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace LZ14

    ''' <summary>
    ''' FkHb_LZ14 商品ロット別台帳 over March 2025 on the lots L-A to L-D of product LZT03 in
    ''' <see cref="StockRows"/> (terminal TLZ14): started with LZ11's arguments or from the menu, the
    ''' exclusions.
    ''' </summary>
    Public Class LZ14Tests
        Implements IDisposable

        ''' <summary>
        ''' Captured before the constructor overwrites the three globals, and invoked in Dispose
        ''' after Cleanup.
        ''' </summary>
        Private ReadOnly m_Restore As Action

        ''' <summary>
        ''' Uses the same set-up as LZ12 under program LZ14 and terminal TLZ14, and the stock-date
        ''' setting stays 0 for each test here.
        ''' </summary>
        Public Sub New()
            StartSession()
            m_Restore = KeepGlobals("gstrPgID", "gstrTanmatu", "gunyZAIKO_KJN")
            FK01.gstrPgID = "LZ14"
            FK01.gstrTanmatu = "TLZ14"
            FK01.gunyZAIKO_KJN = CType(0, FKDef.genmZaikoKjn)
            PutData()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            m_Restore()
        End Sub

        ''' <summary>The screen as Sub Main opens it, with the start arguments after company and user</summary>
        Private Shared Function Open(ByVal ParamArray PI_AddParam() As String) As ReportScreen
            ' The extra arguments are the terminal and terminal name, then LZ11's values, which
            ' for LZ14 include a lot number after the product.
            Return ReportScreen.OpenWithParam(GetType(FRM_LZ14_001), "MDL_LZ14_001", "MDL_LZ14_Main", Function() New FRM_LZ14_001(), PI_AddParam)
        End Function

        ''' <summary>Warehouse, lot, day, slip type, in, out and balance of a ledger row</summary>
        Private Shared Function Mv(ByVal PI_Scr As ReportScreen, ByVal PI_Row As Integer) As Object()
            Dim r() As Object = PI_Scr.Row(PI_Row)
            ' As in LZ12, quantity cells hold either the empty string or a Decimal.
            Return New Object() {r(FRM_LZ14_001.enmCol.SoukoCd), r(FRM_LZ14_001.enmCol.LotNo), r(FRM_LZ14_001.enmCol.Ymd), r(FRM_LZ14_001.enmCol.DenkuRm),
                                 r(FRM_LZ14_001.enmCol.InSur), r(FRM_LZ14_001.enmCol.OutSur), r(FRM_LZ14_001.enmCol.ZanSur)}
        End Function

        ''' <summary>Warehouse and lot of each opening row, in the ledger's order</summary>
        Private Shared Function Lots(ByVal PI_Scr As ReportScreen) As String()
            ' Lists one warehouse/lot per opening row, since each lot group opens with exactly one
            ' 前残 row.
            Return Enumerable.Range(0, PI_Scr.Sheet.RowCount).Where(Function(r) PI_Scr.Sheet.Cells(r, FRM_LZ14_001.enmCol.DenkuRm).Text = "前残").
                Select(Function(r) PI_Scr.Sheet.Cells(r, FRM_LZ14_001.enmCol.SoukoCd).Text & "/" & PI_Scr.Sheet.Cells(r, FRM_LZ14_001.enmCol.LotNo).Text).ToArray()
        End Function

        Private Shared Sub Conditions(ByVal PI_Scr As ReportScreen)
            PI_Scr.Ctl(Of Control)("txtKikanFr").Text = "20250301"
            PI_Scr.Ctl(Of Control)("txtKikanTo").Text = "20250331"
            PI_Scr.Ctl(Of Control)("txtHinCd").Text = "LZT03"
        End Sub

        <Fact>
        Public Sub StartedWithLZ11sArgumentsShowsTheLotLedgerAtOnce()
            ' The lot argument Blank leaves the lot field empty, so every lot of LZT03 held in
            ' LZW1 is shown.
            Using scr As ReportScreen = Open("TLZ14", "TERM01", "0", "LZW1", "LZT03", "Blank", "20250301", "20250331", "0", "Blank")
                Assert.Empty(scr.Messages)
                Assert.Equal("LZW1", scr.Ctl(Of Control)("txtSoukoCd").Text)
                Assert.Equal("", scr.Ctl(Of Control)("txtLotNo").Text)
                ' The opening row tells the lot's receipt day, supplier and cost.
                Dim head() As Object = scr.Row(0)
                ' The opening row carries the lot serial 991101 as text, together with lot L-A and
                ' its receipt day.
                Assert.Equal(New Object() {"LZW1", "第一倉庫", "LZT03", "ロット商品Ｃ 規格C", "991101", "L-A", "2025/02/20"}, head.Take(7).ToArray())
                Assert.Equal(New Object() {"台帳仕入先", 300D}, {head(FRM_LZ14_001.enmCol.SakiNm), head(FRM_LZ14_001.enmCol.Tanka)})
                ' L-A's opening row is dated by its receipt day and holds the 10 bought on 02/20;
                ' after the sale and the move, 10 - 4 - 1 = 5.
                Assert.Equal(New Object() {"LZW1", "L-A", "2025/02/20", "前残", "", "", 10D}, Mv(scr, 0))
                Assert.Equal(New Object() {"LZW1", "L-A", "2025/03/15", "売上", "", 4D, 6D}, Mv(scr, 1))
                Assert.Equal(New Object() {"LZW1", "L-A", "2025/03/20", "移動", "", 1D, 5D}, Mv(scr, 2))
                Assert.Equal(New Object() {"LZW1", "L-A", "", "当残", 0D, 5D, 5D}, Mv(scr, 3))
                ' L-B was received on 03/06, inside the period, so it opens at 0 dated that day
                ' and gains its 6 in the next row; after the move, 6 - 2 = 4.
                Assert.Equal(New Object() {"LZW1", "L-B", "2025/03/06", "前残", "", "", 0D}, Mv(scr, 4))
                Assert.Equal(New Object() {"LZW1", "L-B", "2025/03/06", "仕入", 6D, 0D, 6D}, Mv(scr, 5))
                Assert.Equal(New Object() {"LZW1", "L-B", "2025/03/18", "移動", "", 2D, 4D}, Mv(scr, 6))
                Assert.Equal(New Object() {"LZW1", "L-B", "", "当残", 6D, 2D, 4D}, Mv(scr, 7))
                ' Two lots with four rows each; lots held in LZW2 and LZWT are not listed while
                ' the warehouse is LZW1.
                Assert.Equal(8, scr.Sheet.RowCount)
                Assert.Equal(1, Count("C14_ACTIVE_PG", "PG_ID = 'LZ14' AND TANID = 'TLZ14' AND HWND <> 0"))
            End Using
        End Sub

        <Fact>
        Public Sub FromTheMenuItsConditionsAreTypedAndF1ShowsTheLotLedger()
            Using scr As ReportScreen = Open("TLZ14", "TERM01")
                Assert.Equal(0, scr.Sheet.RowCount)
                Conditions(scr)
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' With no warehouse given, the lots of every warehouse appear, ordered by
                ' warehouse, then lot. L-D appears although all its March figures are zero.
                Assert.Equal(New String() {"LZW1/L-A", "LZW1/L-B", "LZW2/L-A", "LZW2/L-B", "LZW2/L-C", "LZW2/L-D", "LZWT/L-A"}, Lots(scr))
                ' The transit warehouse takes the lot in on its issue day and gives it out on its receipt day.
                scr.Ctl(Of Control)("txtSoukoCd").Text = "LZWT"
                scr.Press(Keys.F1)
                Assert.Equal(New String() {"LZWT/L-A"}, Lots(scr))
                ' LZWT takes in 1 on the issue day 03/20 and gives out 1 on the receipt day 03/22,
                ' leaving 0.
                Assert.Equal(New Object() {"LZWT", "L-A", "2025/03/20", "移動", 1D, "", 1D}, Mv(scr, 1))
                Assert.Equal(New Object() {"LZWT", "L-A", "2025/03/22", "移動", "", 1D, 0D}, Mv(scr, 2))
                Assert.Equal(New Object() {"LZWT", "L-A", "", "当残", 1D, 1D, 0D}, Mv(scr, 3))

                ' Clearing the warehouse makes the lot search cover all warehouses.
                scr.Ctl(Of Control)("txtSoukoCd").Text = ""

                scr.Ctl(Of Control)("txtLotNo").Text = "L-C"
                scr.Press(Keys.F1)
                Assert.Equal(New String() {"LZW2/L-C"}, Lots(scr))
                ' L-C has no March movement, so its group is just an opening row and a closing
                ' row, holding the 3 it has had since 02/25.
                Assert.Equal(New Object() {"LZW2", "L-C", "", "当残", 0D, 0D, 3D}, Mv(scr, 1))
            End Using
        End Sub

        <Fact>
        Public Sub TheTransitWarehouseBalancesAMoveToAWarehouseMissingFromTheMaster()
            Exec("DELETE FROM M50_SOUKO WHERE SOUKO_CD = 'LZW2' AND KAISYA_CD = @KAISYA_CD")
            Using scr As ReportScreen = Open("TLZ14", "TERM01", "0", "LZWT", "LZT03", "Blank", "20250301", "20250331", "0", "Blank")
                ' Deleting LZW2 from the warehouse master leaves LZWT's 1 in, 1 out and balance of
                ' 0 unchanged.
                Assert.Equal(New Object() {"LZWT", "L-A", "", "当残", 1D, 1D, 0D}, Mv(scr, 3))
            End Using
        End Sub

        <Theory>
        <InlineData("chkJogai_Hassei0", "LZW1/L-A,LZW1/L-B,LZW2/L-A,LZW2/L-B,LZWT/L-A")>
        <InlineData("chkJogai_StartZan0", "LZW1/L-A,LZW2/L-C")>
        <InlineData("chkJogai_EndZan0", "LZW1/L-A,LZW1/L-B,LZW2/L-A,LZW2/L-B,LZW2/L-C")>
        <InlineData("chkJogai_All0", "LZW1/L-A,LZW1/L-B,LZW2/L-A,LZW2/L-B,LZW2/L-C,LZWT/L-A")>
        Public Sub AnExclusionLeavesOutTheLotsWithoutWhatItNames(ByVal PI_Check As String, ByVal PI_Shown As String)
            ' Each flag leaves out the lots whose named figure is zero. Movements drop LZW2/L-C
            ' and LZW2/L-D; opening drops every lot except LZW1/L-A and LZW2/L-C; closing drops
            ' LZW2/L-D and LZWT/L-A; all three together drop only LZW2/L-D.
            Using scr As ReportScreen = Open("TLZ14", "TERM01")
                Conditions(scr)
                scr.Ctl(Of CheckBox)(PI_Check).Checked = True
                scr.Press(Keys.F1)
                Assert.Equal(PI_Shown.Split(","c), Lots(scr))
            End Using
        End Sub

    End Class

End Namespace

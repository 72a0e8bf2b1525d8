Imports System.IO
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports MiteRio.Tests.LZ62
Imports Xunit

Namespace LS01

    ''' <summary>
    ''' FkHb_LS01 発注明細表 over March 2025 on the purchase orders 9801001-9801002 (suppliers TS01S/TS01T,
    ''' products TS01A/TS01B): 9801001 orders 10 TS01A (1,000; 4 received; for order line 2 of 9801901,
    ''' which production slip 9801801 makes) and 5 TS01B (500, all received); 9801002 orders 3 TS01A
    ''' (300) and has a memo line.
    ''' </summary>
    Public Class LS01Tests
        Implements IDisposable

        ''' <summary>
        ''' The report title: the key m_Pg is built with, and the title handed to ListProgram.Print
        ''' in the F10 test, whose sheet shows the layout's own name instead.
        ''' </summary>
        Private Const C_TITLE As String = "発注明細表"
        Private ReadOnly m_Pg As New ListProgram("LS01", C_TITLE)
        ''' <summary>
        ''' Captured by the field initializer, which runs before the constructor body replaces the
        ''' terminal id, so Dispose can put back the value the run had.
        ''' </summary>
        Private ReadOnly m_TanmatuOld As String = FK01.gstrTanmatu

        Public Sub New()
            ' Cleanup runs first as well, so rows left by a run that never reached Dispose cannot
            ' collide with the inserts below or add rows to the expected grids.
            Cleanup()
            ' The terminal id Cleanup uses to clear WLS01_HATTYU_NYUUKA, so work rows written
            ' under it go with the test data.
            FK01.gstrTanmatu = "TLS01"
            Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_RM, SIHSK_CD, SIYO_KBN) VALUES (@KAISYA_CD, 'TS01S', '発注仕入先Ｓ', '仕入Ｓ', 'TS01S', 1), (@KAISYA_CD, 'TS01T', '発注仕入先Ｔ', '仕入Ｔ', 'TS01T', 1)")
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TS01A', '発注Ａ', '発注Ａ', 1), (@KAISYA_CD, 'TS01B', '発注Ｂ', '発注Ｂ', 1)")
            Order(9801001, "20250305", "TS01S")
            Line(9801001, 1, "110", "TS01A", 10D, 1000D, 0, 2, 9801901)
            Line(9801001, 2, "110", "TS01B", 5D, 500D, 1, 1, 0)
            ' Order 9801002 of 3/10 for TS01T: 3 TS01A with nothing received, plus a 091 line with
            ' no product that appears in none of the expected rows.
            Order(9801002, "20250310", "TS01T")
            Line(9801002, 1, "110", "TS01A", 3D, 300D, 0, 0, 0)
            Line(9801002, 2, "091", "", 0D, 0D, 0, 0, 0)
            Exec("INSERT INTO D23_HTU_NYUUKA (KAISYA_CD, HDATA_NO, HMEI_SEQ, MEI_SEQ, SIR_DATA_NO, SIR_SUR) VALUES (@KAISYA_CD, 9801001, 1, 1, 0, 4), (@KAISYA_CD, 9801001, 2, 1, 0, 5)")
            Exec("INSERT INTO D07_JYU_BD (KAISYA_CD, JDATA_NO, JMEI_SEQ, LINE_NO) VALUES (@KAISYA_CD, 9801901, 1, 2)")
            Exec("INSERT INTO D61_PRD_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, KANSEIHIN_CD, JDATA_NO, JMEI_SEQ) VALUES (@KAISYA_CD, 9801801, 9801801, '20250301', 'TS01A', 9801901, 1)")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Cleanup still calls m_Pg.DeleteConditions, so m_Pg is disposed only after it.
            Cleanup()
            FK01.gstrTanmatu = m_TanmatuOld
            m_Pg.Dispose()
        End Sub

        ''' <summary>
        ''' Clears what the fixture and the tests insert: masters by their TS01 prefix, order tables
        ''' by the 9801001-9801999 range Open filters on, the order line and slip, the work rows of
        ''' terminal TLS01 and the two named conditions.
        ''' </summary>
        Private Sub Cleanup()
            Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD LIKE 'TS01%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'TS01%' AND KAISYA_CD = @KAISYA_CD")
            For Each t As String In {"D21_HTU_HD", "D22_HTU_BD", "D23_HTU_NYUUKA"}
                Exec("DELETE FROM " & t & " WHERE HDATA_NO BETWEEN 9801001 AND 9801999 AND KAISYA_CD = @KAISYA_CD")
            Next
            Exec("DELETE FROM D07_JYU_BD WHERE JDATA_NO = 9801901 AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM D61_PRD_HD WHERE DATA_NO = 9801801 AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM WLS01_HATTYU_NYUUKA WHERE TANID = 'TLS01' AND KAISYA_CD = @KAISYA_CD")
            ' TS01条件 is saved by the named-condition test and TS01列 written straight into C15_UNYO
            ' by the layout tests; either may be left behind when a test stops midway.
            m_Pg.DeleteConditions("TS01条件", "TS01列")
        End Sub

        Private Shared Sub Order(ByVal PI_No As Integer, ByVal PI_Ymd As String, ByVal PI_Sirsk As String)
            ' HTU_NO carries the number as text and SIRSK_NM1 the supplier code; the due date is
            ' fixed at 3/31, inside the March period Open sets.
            Exec("INSERT INTO D21_HTU_HD (KAISYA_CD, HDATA_NO, HTU_NO, DEN_YMD, NOUKI_YMD, SIRSK_CD, SIRSK_NM1, TAN_CD, GENKAKE_FL, TAX_PROC_FL, CHG_YMD) " &
                 "VALUES (@KAISYA_CD, @p0, @p1, @p2, '20250331', @p3, @p3, '9999', 1, 1, GETDATE())", PI_No, CStr(PI_No), PI_Ymd, PI_Sirsk)
        End Sub

        Private Shared Sub Line(ByVal PI_No As Integer, ByVal PI_Seq As Integer, ByVal PI_Denku As String, ByVal PI_Hin As String, ByVal PI_Sur As Decimal,
                                ByVal PI_Kin As Decimal, ByVal PI_TankaFl As Integer, ByVal PI_NyuukaFl As Integer, ByVal PI_JDataNo As Integer)
            ' LINE_NO repeats HMEI_SEQ and HIN_NM1 gets the product code, which is why the
            ' open-order rows show TS01A under 品名 while the totals show the master name 発注Ａ. TANKA
            ' is fixed at 100, KIN and ZEIOFF both take the amount, and JMEI_SEQ is always 1.
            Exec("INSERT INTO D22_HTU_BD (KAISYA_CD, HDATA_NO, HMEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, HIN_NM1, SUR, TANKA, ZEIOFF, KIN, TANKA_FL, NYUUKA_FL, JDATA_NO, JMEI_SEQ, CHG_YMD) " &
                 "VALUES (@KAISYA_CD, @p0, @p1, @p1, @p2, @p3, @p3, @p4, 100, @p5, @p5, @p6, @p7, @p8, 1, GETDATE())", PI_No, PI_Seq, PI_Denku, PI_Hin, PI_Sur, PI_Kin, PI_TankaFl, PI_NyuukaFl, PI_JDataNo)
        End Sub

        ''' <summary>The screen as Sub Main builds it, on layout PI_Layout over March 2025 and orders 9801001-9801999</summary>
        Private Shared Function Open(ByVal PI_Layout As String) As ReportScreen
            Dim scr As New ReportScreen(Function() New FRM_LS01_001())
            ListProgram.Layout(scr, PI_Layout, "20250301", "20250331")
            ' The order number range keeps orders of other data in the database out of the grid.
            ListProgram.Condition(scr, "発注No", "9801001", "9801999")
            Return scr
        End Function

        <Fact>
        Public Sub F1ListsTheOpenOrderLinesWithWhatIsStillToCome()
            Using scr As ReportScreen = Open("発注残明細表")
                ' Only open lines are listed: TS01B of 9801001 is fully received and the 091 line
                ' is not listed either, so two rows remain; only their first nine columns are
                ' compared.
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' 発注No, 発注日, 商品ｺｰﾄﾞ, 品名, 型番・規格, 数量, 発注残, 仕入先ｺｰﾄﾞ, 仕入先略名, ...
                Assert.Equal({"9801001|2025/03/05|TS01A|TS01A||10|6|TS01S|仕入Ｓ", "9801002|2025/03/10|TS01A|TS01A||3|3|TS01T|仕入Ｔ"},
                             ListProgram.GridRows(scr).Select(Function(r) String.Join("|", r.Split("|"c).Take(9))).ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub F1TotalsBySupplierAndProductWithSubtotals()
            Using scr As ReportScreen = Open("発注合計表")
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' TS01S 10 + 5 = 15 and 1,000 + 500 = 1,500; TS01T 3 and 300; the company total 15
                ' + 3 = 18 and 1,800, labelled with the company short name from FK01.
                Assert.Equal({
                    "TS01S|仕入Ｓ|TS01A|発注Ａ|10|1,000",
                    "TS01S|仕入Ｓ|TS01B|発注Ｂ|5|500",
                    "TS01S|計|||15|1,500",
                    "TS01T|仕入Ｔ|TS01A|発注Ａ|3|300",
                    "TS01T|計|||3|300",
                    "＊" & FK01.gstrKaiRyk & "計＊||||18|1,800"}, ListProgram.GridRows(scr))
            End Using
        End Sub

        <Fact>
        Public Sub ANamedConditionIsSavedLoadedAndDeleted()
            Using scr As ReportScreen = Open("仕入先別発注明細表(１行形式)")
                ' Supplier and the unticked cash box are what the saved condition must bring back.
                ListProgram.Condition(scr, "仕入先", "TS01T")
                ListProgram.Condition(scr, "取引対象　現金", False)
                scr.Ctl(Of TextBox)("txtJokenNm").Text = "TS01条件"
                scr.Ctl(Of Button)("btnJokenSave").PerformClick()
                Assert.Equal({"条件を保存しました"}, scr.Messages)
                ' The saved settings hold the supplier code, and the unticked cash box as 0.
                Assert.Equal("TS01T", m_Pg.Saved("TS01条件", "SirskCd"))
                Assert.Equal("0", m_Pg.Saved("TS01条件", "Torihiki_Gen"))

                ' Picking the first entry puts the conditions back to their defaults, so the cash
                ' box reads True before the named condition is loaded again.
                scr.Ctl(Of Ctl_GcColorCombo)("cboJoken").SelectedIndex = 0
                Assert.Equal("True", ListProgram.ConditionText(scr, "取引対象　現金"))
                ListProgram.Layout(scr, "TS01条件", "20250301", "20250331")
                Assert.Equal("TS01T", ListProgram.ConditionText(scr, "仕入先"))
                Assert.Equal("False", ListProgram.ConditionText(scr, "取引対象　現金"))
                scr.Press(Keys.F1)
                ' With TS01T alone only order 9801002 is left, and the grid has one row.
                Assert.Equal(1, scr.Sheet.RowCount)

                scr.Ctl(Of Button)("btnJokenDel").PerformClick()
                ' Deleting removes the stored settings and leaves the list on its first entry.
                Assert.Null(m_Pg.Saved("TS01条件", "SirskCd"))
                Assert.Equal(0, scr.Ctl(Of Ctl_GcColorCombo)("cboJoken").SelectedIndex)
            End Using
        End Sub

        <Fact>
        Public Sub ASavedLayoutShowsThePriceBasisAndTheProductionSlipFilteredByItsNumber()
            ' A saved layout named TS01列 under the Joken9801 keys: sorted by 発注No, one line per
            ' row, showing 発注No, 行No, 単価区分 and 生産No-行No.
            Exec("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, KEY_NM, UNYO_VAL) VALUES " &
                 "(@KAISYA_CD, 'LS01', '', 'Joken9801_JokenNm', '条件名', 'TS01列'), (@KAISYA_CD, 'LS01', '', 'Joken9801_Key1', '並べ替え順1', '発注No'), " &
                 "(@KAISYA_CD, 'LS01', '', 'Joken9801_LineCount', '出力形式', '1'), (@KAISYA_CD, 'LS01', '', 'Joken9801_Hyoji_1', '表示項目１行目', '発注No,行No,単価区分,生産No-行No,')")
            Using scr As ReportScreen = New ReportScreen(Function() New FRM_LS01_001())
                ListProgram.Layout(scr, "TS01列", "20250301", "20250331")
                ListProgram.Condition(scr, "生産No", "9801801", "9801801")
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                Assert.Equal({"9801001|1|数量|9801801-002"}, ListProgram.GridRows(scr))
            End Using
        End Sub

        ''' <summary>Trailing columns whose heading (a product class left unnamed in the settings) is blank are dropped</summary>
        <Fact>
        Public Sub ASavedLayoutDropsTheTrailingColumnsWithABlankHeading()
            Exec("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, KEY_NM, UNYO_VAL) VALUES " &
                 "(@KAISYA_CD, 'LS01', '', 'Joken9801_JokenNm', '条件名', 'TS01列'), (@KAISYA_CD, 'LS01', '', 'Joken9801_Key1', '並べ替え順1', '発注No'), " &
                 "(@KAISYA_CD, 'LS01', '', 'Joken9801_LineCount', '出力形式', '1'), (@KAISYA_CD, 'LS01', '', 'Joken9801_Hyoji_1', '表示項目１行目', '発注No,行No,商品分類１,商品分類２')")
            ' The product class headings are blanked for this test and put back in Finally, so
            ' later tests see the session's names even when an assertion fails.
            Dim restore As Action = KeepGlobals("gstrHIN_BNR1", "gstrHIN_BNR2")
            FK01.gstrHIN_BNR1 = ""
            FK01.gstrHIN_BNR2 = ""
            Try
                Using scr As ReportScreen = New ReportScreen(Function() New FRM_LS01_001())
                    ListProgram.Layout(scr, "TS01列", "20250301", "20250331")
                    ListProgram.Condition(scr, "生産No", "9801801", "9801801")
                    scr.Press(Keys.F1)
                    Assert.Empty(scr.Messages)
                    ' Both product class columns end the layout with blank headings, so only 発注No
                    ' and 行No are left.
                    Assert.Equal({"9801001|1"}, ListProgram.GridRows(scr))
                End Using
            Finally
                restore()
            End Try
        End Sub

        <Fact>
        Public Sub F9WritesTheChosenColumnsSortedByWhatIsStillToCome()
            Dim out As String = Path.Combine(Path.GetTempPath(), "LS01Tests.csv")
            Using scr As ReportScreen = Open("仕入先別発注明細表(２行形式)")
                ' Three columns sorted on 発注残, largest first: 6, 3, then 0 for the fully received
                ' TS01B, which this layout still lists.
                Dim lines() As String = ListProgram.Export(scr, {"発注No", "商品ｺｰﾄﾞ", "発注残"}, "発注残", True, out)
                Assert.Equal({"発注No,商品ｺｰﾄﾞ,発注残", "9801001,TS01A,6", "9801002,TS01A,3", "9801001,TS01B,0"}, lines)
            End Using
            File.Delete(out)
        End Sub

        <Fact>
        Public Sub F10PrintsTheTwoLineLayout()
            Using scr As ReportScreen = Open("仕入先別発注明細表(２行形式)")
                scr.Press(Keys.F1)
                Using wb As XLWorkbook = ListProgram.Print(scr, C_TITLE)
                    Assert.Empty(scr.Messages)
                    ' Two-line layout: B5/B6 and C5/C6 hold the two heading lines and rows 7 and 8
                    ' the first order, whose quantity 10 (H8) and amount 1,000 (K8) sit on its
                    ' second line; the second supplier starts at B11.
                    Dim ws As IXLWorksheet = wb.Worksheets.Single()
                    Assert.Equal("仕入先別発注明細表", ws.Cell("B1").GetString())
                    Assert.Equal({"仕入先ｺｰﾄﾞ", "仕入先略名", "発注No", "発注日"}, {ws.Cell("B5").GetString(), ws.Cell("B6").GetString(), ws.Cell("C5").GetString(), ws.Cell("C6").GetString()})
                    ' C7 is trimmed since the number may be padded in the cell.
                    Assert.Equal({"TS01S", "仕入Ｓ", "9801001", "TS01A"}, {ws.Cell("B7").GetString(), ws.Cell("B8").GetString(), ws.Cell("C7").GetString().Trim(), ws.Cell("F7").GetString()})
                    Assert.Equal(10D, ws.Cell("H8").GetValue(Of Decimal)())
                    Assert.Equal(1000D, ws.Cell("K8").GetValue(Of Decimal)())
                    Assert.Equal("TS01T", ws.Cell("B11").GetString())
                End Using
            End Using
        End Sub

    End Class

End Namespace

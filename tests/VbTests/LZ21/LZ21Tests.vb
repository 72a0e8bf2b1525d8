Imports System.IO
Imports System.Windows.Forms
Imports AdvanceSoftware.VBReport8
Imports ClosedXML.Excel
Imports MiteRio.Tests.DataClasses
Imports Xunit

Namespace LZ21

    ''' <summary>
    ''' FkHb_LZ21 商品損益一覧表 over June 2025: opening stock (M53), movements (R31), purchases,
    ''' sales and production of products PL21A–E (category PL21B1–3, product class Q), slips
    ''' 9721xxx, work rows of terminal TPL21.
    ''' PL21A standard cost 100: 10 on hand at 2025/04/30, +5 in May, +20 bought, -8 sold,
    '''   -2 used by production, -1 issued (712). PL21B moving average: 4 (800), +10 (2,500), -6
    '''   (-1,290). PL21C and PL21E are not stocked. PL21D (standard cost 300) is produced: +1 (350).
    ''' </summary>
    Public Class LZ21Tests
        Implements IDisposable

        ''' <summary>
        ''' Terminal ID under which the screen writes its work rows. Cleanup deletes work rows with
        ''' TANID LIKE 'TPL21%', which also removes the TPL21X rows written by
        ''' F1LeavesTheWorkRowsOfOtherTerminals.
        ''' </summary>
        Private Const C_TANID As String = "TPL21"
        ''' <summary>
        ''' Settings file handed to the screen through gstrMyPgIniFullPath. The constructor deletes
        ''' it, so each test starts from the screen's defaults, and the settings tests read it back
        ''' after the screen has gone.
        ''' </summary>
        Private ReadOnly m_Ini As String = Path.Combine(Path.GetTempPath(), "LZ21Tests.ini")
        ''' <summary>
        ''' Action returned by KeepGlobals for the four globals named in the constructor; Dispose
        ''' calls it after Cleanup.
        ''' </summary>
        Private ReadOnly m_Restore As Action

        Public Sub New()
            StartSession()
            m_Restore = KeepGlobals("gstrPgID", "gstrPgNm", "gstrMyPgIniFullPath", "gstrTanmatu")
            FK01.gstrPgID = "LZ21"
            FK01.gstrPgNm = "商品損益一覧表"
            FK01.gstrMyPgIniFullPath = m_Ini
            FK01.gstrTanmatu = C_TANID
            ' The ini is deleted and then m_Joken is reset. Joken with an empty field name and
            ' Nothing sets the whole structure to its default, so conditions that an earlier test
            ' left in the module do not carry over.
            File.Delete(m_Ini)
            Joken("", Nothing)
            ' Cleanup runs before PutData to remove rows left by a run that stopped before
            ' Dispose, so the inserts below do not clash with them.
            Cleanup()
            PutData()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            m_Restore()
        End Sub

        ''' <summary>
        ''' Deletes are scoped to the session company by code prefix PL21, slip numbers
        ''' 9721000–9721999 and terminal prefix TPL21.
        ''' </summary>
        Private Shared Sub Cleanup()
            Exec("DELETE FROM M51_HIN_BNR WHERE HIN_BNR_CD LIKE 'PL21%' AND KAISYA_CD = @KAISYA_CD")
            For Each t As String In {"M52_HIN", "M53_SOUKO_HIN", "R31_SOUKO_HIN"}
                Exec("DELETE FROM " & t & " WHERE HIN_CD LIKE 'PL21%' AND KAISYA_CD = @KAISYA_CD")
            Next
            For Each t As String In {"D31_SIR_HD", "D32_SIR_BD", "D11_URI_HD", "D12_URI_BD", "D61_PRD_HD", "D62_PRD_BD"}
                Exec("DELETE FROM " & t & " WHERE DATA_NO BETWEEN 9721000 AND 9721999 AND KAISYA_CD = @KAISYA_CD")
            Next
            For Each t As String In {"WLZ21_SONEKI", "WLZ21_SONEKI_2", "C14_ACTIVE_PG"}
                Exec("DELETE FROM " & t & " WHERE TANID LIKE 'TPL21%' AND KAISYA_CD = @KAISYA_CD")
            Next
        End Sub

        Private Shared Sub PutData()
            Exec("INSERT INTO M51_HIN_BNR (KAISYA_CD, HIN_BNR_KBN, HIN_BNR_CD, HIN_BNR_NM) VALUES " &
                 "(@KAISYA_CD, '1', 'PL21B1', 'PL分類一'), (@KAISYA_CD, '1', 'PL21B2', 'PL分類二'), (@KAISYA_CD, '1', 'PL21B3', 'PL分類三')")
            ' Each array holds code, name, @p2 stocked flag (0 for PL21C and PL21E), @p3 TANA_HOU
            ' (12 only for PL21B, shown as 倉庫移動平均; 0 is shown as 標準原価), @p4 standard cost and @p5
            ' category. The array is passed as Exec's parameter list.
            For Each h As Object() In {New Object() {"PL21A", "損益Ａ", 1, 0, 100D, "PL21B1"}, New Object() {"PL21B", "損益Ｂ", 1, 12, 0D, "PL21B2"},
                                       New Object() {"PL21C", "損益Ｃ", 0, 0, 0D, "PL21B1"}, New Object() {"PL21D", "損益Ｄ", 1, 0, 300D, "PL21B2"},
                                       New Object() {"PL21E", "損益Ｅ", 0, 0, 0D, "PL21B3"}}
                Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, ZAIKO_YOUHI, TANA_HOU, HGEN_TNK_NUKI, HIN_BNR_CD1, HIN_KBN1, SIYO_KBN) " &
                     "VALUES (@KAISYA_CD, @p0, @p1, @p1, @p2, @p3, @p4, @p5, 'Q', 1)", h)
            Next
            ' Opening balances are dated 2025/04/30, before the May purchase. June's previous
            ' stock for PL21A is therefore 10 + 5 = 15 at cost 100, which gives 1,500.
            For Each m As Object() In {New Object() {"PL21A", 10D, 1000D}, New Object() {"PL21B", 4D, 800D}, New Object() {"PL21D", 0D, 0D}}
                Exec("INSERT INTO M53_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, ST_KAZN_YMD, ST_KAZN_SUR, ST_KAZN_KIN_NUKI) VALUES (@KAISYA_CD, 'PL21W', @p0, '20250430', @p1, @p2)", m)
            Next
            ' R31 rows carry the cost side at ZEIOFF, for example PL21A's sale of 8 × 100 = -800.
            ' The sales slips below carry the selling price, 1,600. DEN_BNR_CD is 1 for purchases,
            ' 5 for sales, A for production and 7 for in/out.
            R31("PL21A", "1", 9721001, "110", "20250515", 5D, 500D)
            R31("PL21A", "1", 9721002, "110", "20250605", 20D, 2000D)
            R31("PL21A", "5", 9721101, "510", "20250610", -8D, -800D)
            ' PL21A consumed by production 9721201 (A11), matching the D62 line below. The 営業版
            ' list shows it as -2/-200 in the production column.
            R31("PL21A", "A", 9721201, "A11", "20250612", -2D, -200D)
            R31("PL21A", "7", 9721301, "712", "20250614", -1D, -100D)
            R31("PL21B", "1", 9721003, "110", "20250606", 10D, 2500D)
            R31("PL21B", "5", 9721102, "510", "20250611", -6D, -1290D)
            ' PL21D is produced at 350, but the lists value its stock at the standard cost 300.
            ' That gives it cost 0 + 0 - 300 = -300 and profit 300 without any sales.
            R31("PL21D", "A", 9721201, "A10", "20250612", 1D, 350D)
            Slip("D31_SIR_HD", "D32_SIR_BD", "110", 9721001, "20250515", "PL21A", "PL21W", 5D, 500D)
            Slip("D31_SIR_HD", "D32_SIR_BD", "110", 9721002, "20250605", "PL21A", "PL21W", 20D, 2000D)
            Slip("D31_SIR_HD", "D32_SIR_BD", "110", 9721003, "20250606", "PL21B", "PL21W", 10D, 2500D)
            ' PL21C and PL21E are bought and sold without a warehouse and have no R31 rows. Their
            ' cost therefore equals their purchases, 300 and 65, and their stock stays 0.
            Slip("D31_SIR_HD", "D32_SIR_BD", "110", 9721004, "20250607", "PL21C", "", 3D, 300D)
            Slip("D31_SIR_HD", "D32_SIR_BD", "110", 9721005, "20250607", "PL21E", "", 1D, 65D)
            Slip("D11_URI_HD", "D12_URI_BD", "510", 9721101, "20250610", "PL21A", "PL21W", 8D, 1600D)
            Slip("D11_URI_HD", "D12_URI_BD", "510", 9721102, "20250611", "PL21B", "PL21W", 6D, 2400D)
            Slip("D11_URI_HD", "D12_URI_BD", "510", 9721103, "20250611", "PL21C", "", 3D, 450D)
            Slip("D11_URI_HD", "D12_URI_BD", "510", 9721104, "20250611", "PL21E", "", 1D, 100D)
            ' PRD_STATE 2 header for the production of PL21D; its body line in D62 consumes 2 of
            ' PL21A at 200.
            Exec("INSERT INTO D61_PRD_HD (KAISYA_CD, DATA_NO, DEN_YMD, START_YMD, END_YMD, PRD_STATE, KANSEIHIN_CD, SUR, KIN, SOUKO_CD) " &
                 "VALUES (@KAISYA_CD, 9721201, '20250612', '20250612', '20250612', 2, 'PL21D', 1, 350, 'PL21W')")
            Exec("INSERT INTO D62_PRD_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, DENKU_CD, SOUKO_CD, SUR, KIN) " &
                 "VALUES (@KAISYA_CD, 9721201, 1, 1, 'PL21A', 'A11', 'PL21W', 2, 200)")
        End Sub

        Private Shared Sub R31(ByVal PI_Hin As String, ByVal PI_Bnr As String, ByVal PI_No As Integer, ByVal PI_Denku As String, ByVal PI_Ymd As String, ByVal PI_Sur As Decimal, ByVal PI_Kin As Decimal)
            ' DEN_YMD and INOUT_YMD both take the slip date @p4. LOT_RENBAN is 0 and the warehouse
            ' is always PL21W.
            Exec("INSERT INTO R31_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, LOT_RENBAN, DEN_BNR_CD, DATA_NO, DENKU_CD, DEN_YMD, INOUT_YMD, SUR, ZEIOFF) " &
                 "VALUES (@KAISYA_CD, 'PL21W', @p0, 0, @p1, @p2, @p3, @p4, @p4, @p5, @p6)", PI_Hin, PI_Bnr, PI_No, PI_Denku, PI_Ymd, PI_Sur, PI_Kin)
        End Sub

        ''' <summary>A booked purchase (D31/D32) or sales (D11/D12) slip of one line</summary>
        Private Shared Sub Slip(ByVal PI_Hd As String, ByVal PI_Bd As String, ByVal PI_Denku As String, ByVal PI_No As Integer, ByVal PI_Ymd As String,
                                ByVal PI_Hin As String, ByVal PI_Souko As String, ByVal PI_Sur As Decimal, ByVal PI_Kin As Decimal)
            ' KEIJO_FL 1 marks the slip as booked. CHG_YMD is stamped with the database server's
            ' time.
            Exec("INSERT INTO " & PI_Hd & " (KAISYA_CD, DATA_NO, DEN_YMD, KEIJO_FL, CHG_YMD) VALUES (@KAISYA_CD, @p0, @p1, 1, GETDATE())", PI_No, PI_Ymd)
            Exec("INSERT INTO " & PI_Bd & " (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, DENKU_CD, SOUKO_CD, SUR, KIN, TANKA_FL) " &
                 "VALUES (@KAISYA_CD, @p0, 1, 1, @p1, @p2, @p3, @p4, @p5, 0)", PI_No, PI_Hin, PI_Denku, PI_Souko, PI_Sur, PI_Kin)
        End Sub

        Private Shared Function Open() As ReportScreen
            Return New ReportScreen(Function() New ProductProfitListForm())
        End Function

        ''' <summary>June 2025, the report type of the combo index; products PL21A–E for the product type.</summary>
        Private Shared Sub Conditions(ByVal PI_Scr As ReportScreen, ByVal PI_Type As Integer)
            ' Index 6 is 商品ｺｰﾄﾞ別, the only type for which the product range is filled in. For the
            ' other types the tests narrow the rows through Joken("HinKbn1", "Q") instead.
            PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboTyohyo").SelectedIndex = PI_Type
            PI_Scr.Ctl(Of Control)("txtKikanFr").Text = "20250601"
            PI_Scr.Ctl(Of Control)("txtKikanTo").Text = "20250630"
            If PI_Type = 6 Then
                PI_Scr.Ctl(Of Control)("txtHinCdFr").Text = "PL21A"
                PI_Scr.Ctl(Of Control)("txtHinCdTo").Text = "PL21E"
            End If
        End Sub

        ''' <summary>Sets the search conditions m_Joken of MDL_LZ21_Main (all of them with "")</summary>
        Private Shared Sub Joken(ByVal PI_Field As String, ByVal PI_Value As Object)
            ' With PI_Field "" the path is just "m_Joken", and the whole structure is replaced
            ' (Nothing resets it). Otherwise "m_Joken.<field>" sets one member, and an Integer is
            ' converted when that member is an enum.
            ReportScreen.SetModuleValue(GetType(ProductProfitListForm), "MDL_LZ21_Main", "m_Joken" & If(PI_Field = "", "", "." & PI_Field), PI_Value)
        End Sub

        ''' <summary>
        ''' Gives the expected company rate unrounded: Total(2095, 4550) = 46.04…. Product rows are
        ''' compared at one decimal instead (500 / 1,600 = 31.25 → 31.3). A zero PI_Uri throws
        ''' DivideByZeroException for Decimal.
        ''' </summary>
        Private Shared Function Total(ByVal PI_Soneki As Decimal, ByVal PI_Uri As Decimal) As Decimal
            Return PI_Soneki / PI_Uri * 100
        End Function

        <Fact>
        Public Sub F1SumsStockPurchasesSalesAndProductionOfEachProductAndTheCompany()
            Using scr As ReportScreen = Open()
                Conditions(scr, 6)
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' After a full F1 the list is on sheet index 4. A cancelled run leaves only four
                ' sheets.
                Assert.Equal(4, scr.Ctl(Of FarPoint.Win.Spread.FpSpread)("spdMain").ActiveSheetIndex)
                ' 経理版 without in/out: previous stock, purchases, sales, stock now, cost, profit, rate
                Assert.Equal(New Object() {"PL21A", "損益Ａ", "標準原価", 15D, 1500D, 20D, 2000D, 8D, 1600D, 24D, 2400D, 1100D, 500D, 31.3D}, scr.Row(0))
                ' PL21A above: cost 1,500 + 2,000 - 2,400 = 1,100 and profit 500. PL21B: 800 +
                ' 2,500 - 1,290 = 2,010 left for 8 units, cost 1,290, profit 2,400 - 1,290 =
                ' 1,110, rate 46.25 → 46.3.
                Assert.Equal(New Object() {"PL21B", "損益Ｂ", "倉庫移動平均", 4D, 800D, 10D, 2500D, 6D, 2400D, 8D, 2010D, 1290D, 1110D, 46.3D}, scr.Row(1))
                Assert.Equal(New Object() {"PL21C", "損益Ｃ", "標準原価", 0D, 0D, 3D, 300D, 3D, 450D, 0D, 0D, 300D, 150D, 33.3D}, scr.Row(2))
                ' PL21D has no sales, so its rate is shown as 0 rather than failing on a division
                ' by zero.
                Assert.Equal(New Object() {"PL21D", "損益Ｄ", "標準原価", 0D, 0D, 0D, 0D, 0D, 0D, 1D, 300D, -300D, 300D, 0D}, scr.Row(3))
                Assert.Equal(New Object() {"PL21E", "損益Ｅ", "標準原価", 0D, 0D, 1D, 65D, 1D, 100D, 0D, 0D, 65D, 35D, 35D}, scr.Row(4))
                ' The company row sums each column of the five rows, for example cost 1,100 +
                ' 1,290 + 300 - 300 + 65 = 2,455 and profit 500 + 1,110 + 150 + 300 + 35 = 2,095.
                Assert.Equal(New Object() {"", "＊ " & FK01.gstrKaiRyk & " 計", "", 19D, 2300D, 34D, 4865D, 18D, 4550D, 33D, 4710D, 2455D, 2095D, Total(2095D, 4550D)}, scr.Row(5))
                ' Five product rows plus the company total.
                Assert.Equal(6, scr.Sheet.RowCount)
                Assert.True(scr.Form.btnF10.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub F1CancelledShowsNoList()
            Using scr As ReportScreen = Open()
                Conditions(scr, 6)
                ' ReportScreen leaves the progress window FRM_COM09_001 alone unless a test asks
                ' for it, so this handler is needed. BeginInvoke posts the Cancel click to the
                ' window's message queue, so the click runs after the timer handler returns, while
                ' the job is under way.
                scr.OnDialog(Of FRM_COM09_001)(Sub(prg) prg.BeginInvoke(New Action(AddressOf ReportScreen.DlgCtl(Of Button)(prg, "btnCancel").PerformClick)))
                scr.Press(Keys.F1)
                Assert.Equal("処理を中止しました。", scr.Messages.Last())
                ' The cancelled run adds no list sheet: four sheets remain, whereas a full F1
                ' makes index 4 active.
                Assert.Equal(4, scr.Ctl(Of FarPoint.Win.Spread.FpSpread)("spdMain").Sheets.Count)
                Assert.False(scr.Form.btnF10.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub SyosaiSetsTheConditionsSavesThemAndSearchesAgain()
            Using scr As ReportScreen = Open()
                Conditions(scr, 6)
                scr.OnDialog(Of FRM_LZ21_002)(
                    Sub(dlg)
                        ' Class Q is set on all five test products.
                        ReportScreen.DlgCtl(Of Control)(dlg, "txtHinKbn1").Text = "Q"
                        ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkNyuSyu").Checked = True
                        ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkRitu").Checked = True
                        ' With threshold 40 and cboRituSwitch 0, PL21B (46.3) and PL21A (50) are
                        ' kept. PL21C (33.3), PL21E (35) and PL21D (0) are dropped.
                        ReportScreen.DlgCtl(Of Ctl_GcColorNum)(dlg, "txtRitu").Value = 40D
                        ReportScreen.DlgCtl(Of Ctl_GcColorCombo)(dlg, "cboRituSwitch").SelectedIndex = 0
                        ReportScreen.DlgCtl(Of Ctl_GcColorCombo)(dlg, "cboSort").SelectedIndex = 1
                        ' Layout is saved as 1 in the ini, which is checked after the screen is
                        ' disposed.
                        ReportScreen.DlgCtl(Of RadioButton)(dlg, "radEigyo").Checked = True
                        ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                    End Sub)
                ' The button is clicked directly rather than through Press, so Pump is called by
                ' hand to let the dialog's OK and the new search finish.
                scr.Ctl(Of Button)("btnSyosai").PerformClick()
                scr.Pump()
                Assert.Empty(scr.Messages)
                ' 営業版 with in/out: sales first, then previous stock, purchases, in/out, production,
                ' stock now; rate 40% or more, by profit (PL21B 1,110 before PL21A 800).
                Assert.Equal(New Object() {"PL21B", "損益Ｂ", "倉庫移動平均", 6D, 2400D, 4D, 800D, 10D, 2500D, 0D, 0D, 0D, 0D, 8D, 2010D, 1290D, 1110D, 46.3D}, scr.Row(0))
                ' In 営業版, in/out -100 and production -200 are taken out of cost: 1,500 + 2,000 -
                ' 100 - 200 - 2,400 = 800, against 1,100 in 経理版. Profit is 1,600 - 800 = 800, rate
                ' 50.
                Assert.Equal(New Object() {"PL21A", "損益Ａ", "標準原価", 8D, 1600D, 15D, 1500D, 20D, 2000D, -1D, -100D, -2D, -200D, 24D, 2400D, 800D, 800D, 50D}, scr.Row(1))
                ' Two products plus the total.
                Assert.Equal(3, scr.Sheet.RowCount)
            End Using
            ' Expected values in section FRM_LZ21_001 of the test ini, read after the Using block
            ' has disposed the screen.
            For Each kv As String() In {New String() {"NyuSyu", "1"}, New String() {"chkRitu", "1"}, New String() {"txtRitu", "40"},
                                        New String() {"RituSwitch", "0"}, New String() {"Sort", "1"}, New String() {"Layout", "1"}}
                Dim val As String = ""
                Com05_IniGet(m_Ini, "FRM_LZ21_001", kv(0), val)
                Assert.Equal(kv(1), val)
            Next
        End Sub

        <Fact>
        Public Sub CategoriesAreFilteredByTheirRateAndSortedByIt()
            Using scr As ReportScreen = Open()
                Conditions(scr, 0)
                Joken("HinKbn1", "Q")
                Joken("Ritubasui", True)
                ' With RituSwitch 1, PL21B2 drops out. PL21B plus PL21D give sales 2,400 and cost
                ' 1,290 - 300 = 990, so profit is 1,410 and the rate 58.75%.
                Joken("Ritu", 40)
                Joken("RituSwitch", 1)      ' 以下
                Joken("Sort", 2)            ' 利益率順
                ' Sort 2 orders rows by rate, highest first among those kept.
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' PL21B2 (58.8%) is over 40%; PL21B3 (35.0%) comes before PL21B1 (31.7%).
                Assert.Equal(New Object() {"PL21B3", "PL分類三", "", 0D, 0D, 1D, 65D, 1D, 100D, 0D, 0D, 65D, 35D, 35D}, scr.Row(0))
                ' PL21B1 combines PL21A and PL21C: purchases 2,000 + 300, sales 1,600 + 450 =
                ' 2,050, cost 1,100 + 300 = 1,400, profit 650, and 650 / 2,050 = 31.7%.
                Assert.Equal(New Object() {"PL21B1", "PL分類一", "", 15D, 1500D, 23D, 2300D, 11D, 2050D, 24D, 2400D, 1400D, 650D, 31.7D}, scr.Row(1))
                ' Two categories plus the total.
                Assert.Equal(3, scr.Sheet.RowCount)
            End Using
        End Sub

        <Fact>
        Public Sub F10PreviewsOrPrintsTheList()
            Using scr As ReportScreen = Open()
                Conditions(scr, 6)
                scr.Press(Keys.F1)
                Dim text As String = scr.PreviewF10()
                ' Preview cells are joined by ",", and amounts keep their thousands separators, so
                ' 2,500 appears as "2,500" inside the line. The leading comma follows the row's
                ' first cell.
                Assert.Contains(",PL21B,損益Ｂ,倉庫移動平均,4,800,10,2,500,6,2,400,8,2,010,1,290,1,110,46.3", text)

                ' PrintF10 unchecks preview and returns the single new file named 商品損益一覧表_*.
                Dim printed As String = scr.PrintF10("商品損益一覧表")
                Assert.Empty(scr.Messages)
                Using wb As New XLWorkbook(printed)
                    Dim ws As IXLWorksheet = wb.Worksheet(1)
                    ' E1 holds the report type. The details start at row 9 with PL21A (cost 1,100
                    ' in M9), and row 14 holds the company total with profit 2,095.
                    Assert.Equal("商品ｺｰﾄﾞ別", ws.Cell("E1").GetString())
                    Assert.Equal("PL21A", ws.Cell("B9").GetString())
                    Assert.Equal(1100D, ws.Cell("M9").GetValue(Of Decimal)())
                    Assert.Equal(FK01.gstrKaiRyk, ws.Cell("C14").GetString())
                    Assert.Equal(2095D, ws.Cell("N14").GetValue(Of Decimal)())
                End Using
            End Using
        End Sub

        <Fact>
        Public Sub F11WritesTheListIntoTheChosenWorkbook()
            ' Fixed path in the temp folder, deleted first so the workbook opened below can only
            ' be the one F11 wrote.
            Dim out As String = Path.Combine(Path.GetTempPath(), "LZ21Tests.xlsx")
            File.Delete(out)
            Using scr As ReportScreen = Open()
                ' By category 6, which none of the products has: one row for all of class Q.
                Conditions(scr, 5)
                ' Category 6 collapses the five products into one row whose amounts equal the
                ' company totals: cost 2,455, profit 2,095 and stock now 4,710.
                Joken("HinKbn1", "Q")
                scr.Press(Keys.F1)
                ' Registered before F11, so the save dialog is answered with out when it appears.
                scr.OnSaveDialog(out)
                scr.Press(Keys.F11)
            End Using
            ' The conversion macro made the pages one list on a sheet named after the file.
            Using wb As New XLWorkbook(out)
                Dim ws As IXLWorksheet = wb.Worksheets.Single()
                Assert.Equal("LZ21Tests", ws.Name)
                ' The B8 header is built from the category-6 name gstrHIN_BNR6.
                Assert.Equal(FK01.gstrHIN_BNR6 & "ｺｰﾄﾞ", ws.Cell("B8").GetString())
                Assert.Equal(2455D, ws.Cell("L9").GetValue(Of Decimal)())
                Assert.Equal(2095D, ws.Cell("M9").GetValue(Of Decimal)())
                Assert.Equal(4710D, ws.Cell("K10").GetValue(Of Decimal)())
            End Using
        End Sub

        <Fact>
        Public Sub ClosingSavesTheSettingsThatTheNextStartRestores()
            Using scr As ReportScreen = Open()
                Dim cbo As Ctl_GcColorCombo = scr.Ctl(Of Ctl_GcColorCombo)("cboTyohyo")
                ' Seven report types; Conditions uses index 6.
                Assert.Equal(7, cbo.Items.Count)
                Assert.Equal("商品ｺｰﾄﾞ別", cbo.Items(6).Text)
                ' Period From defaults to the first of the current month. The invariant culture
                ' keeps the yyyyMM digits unlocalised.
                Assert.Equal(Today.ToString("yyyyMM", Globalization.CultureInfo.InvariantCulture) & "01", scr.Ctl(Of Control)("txtKikanFr").Text)
                ' The product range stays read-only until the product type is chosen.
                Assert.True(scr.Ctl(Of Ctl_GcCdBox)("txtHinCdFr").ReadOnly)
                Conditions(scr, 6)
                Assert.False(scr.Ctl(Of Ctl_GcCdBox)("txtHinCdFr").ReadOnly)
                scr.Press(Keys.F1)
                ' Preview is turned off and Reyout and Sort are set after F1, so only closing can
                ' carry them to the next start.
                scr.Ctl(Of CheckBox)("chkPreview").Checked = False
                Joken("Reyout", 1)          ' 営業版
                Joken("Sort", 2)            ' 利益率順
                scr.Form.Close()
            End Using
            ' m_Joken is reset between the two screens, so the values checked below can only come
            ' from what closing stored.
            Joken("", Nothing)
            Using scr As ReportScreen = Open()
                Assert.Equal(6, scr.Ctl(Of Ctl_GcColorCombo)("cboTyohyo").SelectedIndex)
                Assert.False(scr.Ctl(Of CheckBox)("chkPreview").Checked)
                ' Read back through reflection, using the member name Reyout as it stands.
                Assert.Equal(1, CInt(ReportScreen.ModuleValue(GetType(ProductProfitListForm), "MDL_LZ21_Main", "m_Joken.Reyout")))
                Assert.Equal(2, CInt(ReportScreen.ModuleValue(GetType(ProductProfitListForm), "MDL_LZ21_Main", "m_Joken.Sort")))
            End Using
        End Sub

        <Fact>
        Public Sub F1LeavesTheWorkRowsOfOtherTerminals()
            ' The first run, under another terminal, writes its own work rows. The second run,
            ' under TPL21, must leave them in place.
            FK01.gstrTanmatu = "TPL21X"
            Using scr As ReportScreen = Open()
                Conditions(scr, 6)
                scr.Press(Keys.F1)
            End Using
            FK01.gstrTanmatu = C_TANID
            Using scr As ReportScreen = Open()
                Conditions(scr, 6)
                scr.Press(Keys.F1)
            End Using
            ' The TPL21X row of PL21A is read after the second run, with the values the first run
            ' wrote.
            Dim wk As DataRow = Rows("SELECT ZEN_ZAN_SUR_KEI, KON_ZAN_SUR_KEI, KON_ZAN_KIN_IDOU FROM WLZ21_SONEKI WHERE TANID = 'TPL21X' AND HIN_CD = 'PL21A' AND KAISYA_CD = @KAISYA_CD").Rows(0)
            ' CDec makes the comparison a Decimal one whatever the column types are.
            Assert.Equal(New Decimal() {5D, 14D, 1400D}, wk.ItemArray.Select(Function(v) CDec(v)).ToArray())
        End Sub

    End Class

End Namespace

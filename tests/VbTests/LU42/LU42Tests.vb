Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace LU42

    ''' <summary>
    ''' FkHb_LU42 合計集計表 over April 2019 on slips 9742xxx: customers TC42A, TC42B (billed to TC42A) and
    ''' TC42C, products TP42A–B, suppliers TS42A–B, person in charge T42X. Saved conditions are named T42…,
    ''' the user is T42U.
    ''' Sales: TC42A 4/05 (T42X) TP42A 2 for 1,000 (cost 600, tax 100), TP42B 1 for 500 (cost 200, tax 50);
    ''' TC42B 4/10 TP42A 3 for 1,500 (cost 900, tax 150); TC42C 4/20 TP42B 4 for 2,000 (cost 1,000, tax 200);
    ''' TC42A 5/01 TP42A 9 for 9,000. Purchases: TS42A 4/03 TP42A 10 for 4,000; TS42B 4/08 TP42B 5 for 1,000
    ''' and TP42A 2 for 800.
    ''' </summary>
    Public Class LU42Tests
        Implements IDisposable

        ''' <summary>
        ''' The test user is written into FK01.gstrInpMan, and Cleanup deletes every C15_UNYO row
        ''' stored under this code.
        ''' </summary>
        Private Const C_USER As String = "T42U"
        Private ReadOnly m_Ini As String = Path.Combine(Path.GetTempPath(), "LU42Tests.ini")
        Private ReadOnly m_Out As String = Path.Combine(Path.GetTempPath(), "LU42Tests.xlsx")
        ''' <summary>
        ''' Holds the four FK01 globals the constructor overrides, in the order 0 program id, 1
        ''' program name, 2 ini path, 3 user. Dispose restores them by the same indexes.
        ''' </summary>
        Private ReadOnly m_Saved() As String

        Public Sub New()
            ' StartSession runs before the globals are read, so the values saved are the ones the
            ' session set.
            StartSession()
            m_Saved = New String() {FK01.gstrPgID, FK01.gstrPgNm, FK01.gstrMyPgIniFullPath, FK01.gstrInpMan}
            FK01.gstrPgID = "LU42"
            FK01.gstrPgNm = "合計集計表"
            FK01.gstrMyPgIniFullPath = m_Ini
            FK01.gstrInpMan = C_USER
            ' Deleting the ini and workbook first means window, folder and condition settings from
            ' an earlier run cannot leak into the start-state and restart tests.
            File.Delete(m_Ini)
            File.Delete(m_Out)
            Cleanup()
            PutData()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            FK01.gstrPgID = m_Saved(0)
            FK01.gstrPgNm = m_Saved(1)
            FK01.gstrMyPgIniFullPath = m_Saved(2)
            FK01.gstrInpMan = m_Saved(3)
        End Sub

        Private Shared Sub Cleanup()
            Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD LIKE 'TC42%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD LIKE 'TS42%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'TP42%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M29_TANTO WHERE TAN_CD = 'T42X' AND KAISYA_CD = @KAISYA_CD")
            ' The four slip tables share one number range: sales slips use 97420xx and purchase
            ' slips use 97421xx.
            For Each t As String In {"D11_URI_HD", "D12_URI_BD", "D31_SIR_HD", "D32_SIR_BD"}
                Exec("DELETE FROM " & t & " WHERE DATA_NO BETWEEN 9742000 AND 9742999 AND KAISYA_CD = @KAISYA_CD")
            Next
            ' Each saved condition is a set of keys sharing a prefix such as "Joken3_". The query
            ' finds the name keys whose value starts with T42. Cutting "JokenNm" off
            ' "Joken3_JokenNm" leaves "Joken3_", and the delete below then removes every key that
            ' matches "Joken3_%".
            For Each r As DataRow In Rows("SELECT UNYO_KEY FROM C15_UNYO WHERE PG_ID = 'LU42' AND TAN_CD = '' AND UNYO_KEY LIKE 'Joken%_JokenNm' AND UNYO_VAL LIKE 'T42%' AND KAISYA_CD = @KAISYA_CD").Rows
                Dim key As String = CStr(r(0))
                Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'LU42' AND TAN_CD = '' AND UNYO_KEY LIKE @p0 AND KAISYA_CD = @KAISYA_CD", key.Substring(0, key.Length - "JokenNm".Length) & "%")
            Next
            Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'LU42' AND TAN_CD = @p0 AND KAISYA_CD = @KAISYA_CD", C_USER)
        End Sub

        Private Shared Sub PutData()
            ' TC42B has SEQSK_CD TC42A. This is the link the parent grouping test uses to fold
            ' TC42B into TC42A.
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, SEQSK_CD) VALUES (@KAISYA_CD, 'TC42A', '集計商事', '集計商事', 'TC42A'), " &
                 "(@KAISYA_CD, 'TC42B', '集計支店', '集計支店', 'TC42A'), (@KAISYA_CD, 'TC42C', '合算工業', '合算工業', 'TC42C')")
            Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_RM) VALUES (@KAISYA_CD, 'TS42A', '集計仕入甲', '集計仕入甲'), (@KAISYA_CD, 'TS42B', '集計仕入乙', '集計仕入乙')")
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM) VALUES (@KAISYA_CD, 'TP42A', '集計品Ａ', '集計品Ａ'), (@KAISYA_CD, 'TP42B', '集計品Ｂ', '集計品Ｂ')")
            Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'T42X', '集計担当', '集計担当', 1)")
            ' Each array is {number, customer, date, person}. The parameters are passed as h(0),
            ' h(2), h(1), h(3), so @p1 receives the date and @p2 the customer.
            For Each h As Object() In {New Object() {9742001, "TC42A", "20190405", "T42X"}, New Object() {9742002, "TC42B", "20190410", ""},
                                       New Object() {9742003, "TC42C", "20190420", ""}, New Object() {9742004, "TC42A", "20190501", ""}}
                ' The customer fills both TOKSK_CD and SEQSK_CD, so the slip carries no separate
                ' billing code of its own.
                Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, SEQSK_CD, TAN_CD, JIGYOU_CD) VALUES (@KAISYA_CD, @p0, @p0, @p1, @p2, @p2, @p3, '')", h(0), h(2), h(1), h(3))
            Next
            ' Each array is {number, seq, product, quantity, amount, cost, tax}. It is passed
            ' whole, matching @p0–@p6 in order, and the amount goes into both KIN and ZEIOFF.
            For Each b As Object() In {New Object() {9742001, 1, "TP42A", 2D, 1000D, 600D, 100D}, New Object() {9742001, 2, "TP42B", 1D, 500D, 200D, 50D},
                                       New Object() {9742002, 1, "TP42A", 3D, 1500D, 900D, 150D}, New Object() {9742003, 1, "TP42B", 4D, 2000D, 1000D, 200D},
                                       New Object() {9742004, 1, "TP42A", 9D, 9000D, 5000D, 900D}}
                Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, DENKU_CD, HIN_CD, SUR, KIN, ZEIOFF, GEN_ZEIOFF, ZEI) VALUES (@KAISYA_CD, @p0, @p1, '510', @p2, @p3, @p4, @p4, @p5, @p6)", b)
            Next
            ' As with the sales headers, the date and partner are swapped into @p1 and @p2 by the
            ' argument order.
            For Each h As Object() In {New Object() {9742101, "TS42A", "20190403"}, New Object() {9742102, "TS42B", "20190408"}}
                Exec("INSERT INTO D31_SIR_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, SIRSK_CD, JIGYOU_CD) VALUES (@KAISYA_CD, @p0, @p0, @p1, @p2, '')", h(0), h(2), h(1))
            Next
            For Each b As Object() In {New Object() {9742101, 1, "TP42A", 10D, 4000D}, New Object() {9742102, 1, "TP42B", 5D, 1000D}, New Object() {9742102, 2, "TP42A", 2D, 800D}}
                Exec("INSERT INTO D32_SIR_BD (KAISYA_CD, DATA_NO, MEI_SEQ, DENKU_CD, HIN_CD, SUR, KIN, ZEIOFF) VALUES (@KAISYA_CD, @p0, @p1, '110', @p2, @p3, @p4, @p4)", b)
            Next
        End Sub

        Private Shared Function Open() As ReportScreen
            ' m_jokenNo belongs to the module rather than the form, so it outlives a closed form.
            ' It is reset to 0 before each new form is built.
            ReportScreen.SetModuleValue(GetType(FRM_LU42_001), "MDL_LU42_Main", "m_jokenNo", 0)
            Return New ReportScreen(Function() New FRM_LU42_001())
        End Function

        ''' <summary>April 2019, the slip kind (0 売上, 1 仕入) and the code ranges of the test's partners and products</summary>
        Private Shared Sub Range(ByVal PI_Scr As ReportScreen, ByVal PI_Denpyo As Integer)
            ' Index 0 means sales and index 1 means purchases. The partner range below switches
            ' between customer and supplier codes to match.
            PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboDenpyo").SelectedIndex = PI_Denpyo
            PI_Scr.Ctl(Of Control)("txtDenYmdFr").Text = "20190401"
            PI_Scr.Ctl(Of Control)("txtDenYmdTo").Text = "20190430"
            PI_Scr.Ctl(Of Control)("txtTokskCdFr").Text = If(PI_Denpyo = 0, "TC42A", "TS42A")
            PI_Scr.Ctl(Of Control)("txtTokskCdTo").Text = If(PI_Denpyo = 0, "TC42C", "TS42B")
            PI_Scr.Ctl(Of Control)("txtHinCdFr").Text = "TP42A"
            PI_Scr.Ctl(Of Control)("txtHinCdTo").Text = "TP42B"
        End Sub

        ''' <summary>Picks aggregation item PI_No (1–4) by its name</summary>
        Private Shared Sub Syukei(ByVal PI_Scr As ReportScreen, ByVal PI_No As Integer, ByVal PI_Name As String)
            Dim cbo As Ctl_GcColorCombo = PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboSyukei" & PI_No)
            ' The item is found by its text, and First throws if no entry has that name.
            cbo.SelectedIndex = Enumerable.Range(0, cbo.Items.Count).First(Function(i) cbo.Items(i).Text = PI_Name)
        End Sub

        ''' <summary>Checks (or unchecks) output items as a click does: the item is selected, then its box changes</summary>
        Private Shared Sub Check(ByVal PI_Scr As ReportScreen, ByVal ParamArray PI_Items() As String)
            Dim lst As CheckedListBox = PI_Scr.Ctl(Of CheckedListBox)("lstOutputItem")
            For Each item As String In PI_Items
                Dim i As Integer = lst.Items.IndexOf(item)
                lst.SelectedIndex = i
                ' The box is flipped rather than set, so naming an item again unchecks it, as the
                ' second Check in the sort-key test does.
                lst.SetItemChecked(i, Not lst.GetItemChecked(i))
            Next
        End Sub

        Private Shared Function Selected(ByVal PI_Scr As ReportScreen) As String()
            Return PI_Scr.Ctl(Of ListBox)("lstSelectItem").Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
        End Function

        ''' <summary>The visible entries of sort combo PI_No</summary>
        Private Shared Function SortEntries(ByVal PI_Scr As ReportScreen, ByVal PI_No As Integer) As String()
            Dim cbo As Ctl_GcColorCombo = PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboSortItem" & PI_No)
            ' The first five entries are skipped, and of the rest only the visible ones are
            ' returned. This is the set the output-item checks make visible.
            Return Enumerable.Range(5, cbo.Items.Count - 5).Where(Function(i) cbo.Items(i).Visible).Select(Function(i) cbo.Items(i).Text).ToArray()
        End Function

        Private Shared Sub Key(ByVal PI_Scr As ReportScreen, ByVal PI_Ctl As String, ByVal PI_Key As Keys)
            PI_Scr.Form.ActiveControl = PI_Scr.Ctl(Of Control)(PI_Ctl)
            ' The form becomes the target of the protected OnKeyDown, called by reflection. The
            ' form-level key handling thus sees the key with PI_Ctl as the active control, without
            ' a real keystroke.
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(PI_Scr.Form, New Object() {New KeyEventArgs(PI_Key)})
        End Sub

        ''' <summary>F10 into m_Out; the rows of the workbook from row 4 (the first three are title, digits and headings)</summary>
        Private Function Export(ByVal PI_Scr As ReportScreen) As String()
            ' The old workbook is deleted first, so a missing export cannot pass by reading a file
            ' left from another test.
            File.Delete(m_Out)
            PI_Scr.OnSaveDialog(m_Out)
            PI_Scr.Press(Keys.F10)
            Assert.Empty(PI_Scr.Messages)
            Using wb As New XLWorkbook(m_Out)
                Dim ws As IXLWorksheet = wb.Worksheets.Single()
                ' Each used row becomes its cells from column 1 to the sheet's last used column,
                ' joined by "|" with the trailing bars trimmed. Empty cells stay as empty fields,
                ' which keeps the column positions in the expected strings.
                Return ws.RowsUsed().Select(Function(r) String.Join("|", r.Cells(1, ws.LastColumnUsed().ColumnNumber()).Select(Function(c) c.GetString())).TrimEnd("|"c)).ToArray()
            End Using
        End Function

        <Fact>
        Public Sub TheStartFillsTheListsForSalesAndThisMonth()
            Using scr As ReportScreen = Open()
                Dim den As Ctl_GcColorCombo = scr.Ctl(Of Ctl_GcColorCombo)("cboDenpyo")
                Assert.Equal("売上", den.SelectedItem.Text)
                Dim fmt As Ctl_GcColorCombo = scr.Ctl(Of Ctl_GcColorCombo)("cboSyosiki")
                Assert.Equal(New String() {"合計集計表形式", "クロス集計表形式"}, Enumerable.Range(0, fmt.Items.Count).Select(Function(i) fmt.Items(i).Text).ToArray())
                ' The date range starts on the first day of the current month.
                Assert.Equal(Now.ToString("yyyyMM") & "01", scr.Ctl(Of Control)("txtDenYmdFr").Text)
                Assert.Equal(Com06_99toDD(Now.ToString("yyyyMM") & "99"), scr.Ctl(Of Control)("txtDenYmdTo").Text)
                Assert.Equal("得意先", scr.Ctl(Of Label)("lblTokskTitle").Text)
                Dim syu As Ctl_GcColorCombo = scr.Ctl(Of Ctl_GcColorCombo)("cboSyukei1")
                Assert.Contains("得意先", Enumerable.Range(0, syu.Items.Count).Select(Function(i) syu.Items(i).Text))
                Assert.Equal(MDL_LU42_001.OutputItems_Uri, scr.Ctl(Of CheckedListBox)("lstOutputItem").Items.Cast(Of String)().ToArray())
                Assert.Equal("昇順", scr.Ctl(Of Ctl_GcColorCombo)("cboSortType4").SelectedItem.Text)
                Assert.True(scr.Ctl(Of Ctl_GcColorCombo)("cboZeiSyutuHou").ReadOnly)
                Assert.False(scr.Ctl(Of Button)("btnJokenUpd").Enabled)

                ' purchases: suppliers, no parent grouping, the purchase items
                den.SelectedIndex = 1
                Assert.Equal("仕入先", scr.Ctl(Of Label)("lblTokskTitle").Text)
                Assert.DoesNotContain("得意先", Enumerable.Range(0, syu.Items.Count).Select(Function(i) syu.Items(i).Text))
                Assert.True(scr.Ctl(Of Ctl_GcColorCombo)("cboOyakoSyuyaku").ReadOnly)
                Assert.Equal(MDL_LU42_001.OutputItems_Sir, scr.Ctl(Of CheckedListBox)("lstOutputItem").Items.Cast(Of String)().ToArray())

                ' the cross format needs items 1 and 2 and leaves out 3 and 4
                scr.Ctl(Of Ctl_GcColorCombo)("cboSyosiki").SelectedIndex = 1
                Assert.False(syu.Items(0).Visible)
                Assert.True(syu.SelectedIndex > 0)
                Assert.False(scr.Ctl(Of Ctl_GcColorCombo)("cboSyukei3").Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub OutputItemsKeepTheirCheckOrderAndOfferTheSortableOnesAsSortKeys()
            Using scr As ReportScreen = Open()
                Check(scr, "粗利率", "純売上金額", "純売上数量累計")
                Assert.Equal(New String() {"粗利率", "純売上金額", "純売上数量累計"}, Selected(scr))
                ' Of the three checked items, only 純売上金額 becomes a sort key; the rate and the
                ' running quantity are not offered.
                Assert.Equal(New String() {"純売上金額"}, SortEntries(scr, 1))
                Check(scr, "粗利率")
                Assert.Equal(New String() {"純売上金額", "純売上数量累計"}, Selected(scr))

                scr.Ctl(Of Button)("btnAllSelect").PerformClick()
                ' 全選択 keeps the two items already checked at the front and adds the rest after
                ' them.
                Assert.Equal(New String() {"純売上金額", "純売上数量累計", "純売上数量", "原価金額", "粗利金額", "粗利率", "平均売上単価", "純売上金額累計", "粗利金額累計"}, Selected(scr))
                Assert.Equal(New String() {"純売上数量", "純売上金額", "原価金額", "粗利金額"}, SortEntries(scr, 4))
                Dim sort As Ctl_GcColorCombo = scr.Ctl(Of Ctl_GcColorCombo)("cboSortItem2")
                sort.SelectedIndex = 6
                scr.Ctl(Of Button)("btnAllKaijo").PerformClick()
                Assert.Empty(Selected(scr))
                Assert.Empty(SortEntries(scr, 2))
                ' 全解除 also resets the sort item to its first entry.
                Assert.Equal(0, sort.SelectedIndex)

                ' Delete clears a sort item; Enter on the name goes to the format; 税込み makes 税出力 editable
                sort.SelectedIndex = 2
                Key(scr, "cboSortItem2", Keys.Delete)
                Assert.Equal(0, sort.SelectedIndex)
                Key(scr, "txtJokenNm", Keys.Enter)
                Assert.Same(scr.Ctl(Of Control)("cboSyosiki"), scr.Form.ActiveControl)
                scr.Ctl(Of CheckBox)("chkZeikomi").Checked = True
                Assert.False(scr.Ctl(Of Ctl_GcColorCombo)("cboZeiSyutuHou").ReadOnly)
            End Using
        End Sub

        <Fact>
        Public Sub F10WritesTheTotalsByCustomerAndProductWithSubtotalsAndRunningTotals()
            Using scr As ReportScreen = Open()
                Range(scr, 0)
                Syukei(scr, 1, "得意先")
                Syukei(scr, 2, "商品")
                scr.Ctl(Of CheckBox)("chkCodeOn1").Checked = True
                scr.Ctl(Of CheckBox)("chkGokeiOn1").Checked = True
                Check(scr, "純売上金額", "純売上数量", "粗利金額", "粗利率", "純売上金額累計")
                Dim rows() As String = Export(scr)
                Assert.Equal("合計集計表|伝票日付：2019年04月01日～2019年04月30日 作成日：" & Now.ToString("yyyy年MM月dd日"), rows(0))
                Assert.Equal("0|" & FK01.gKetaSUR_SYOSU_DISP & "|0|1|0", rows(1))
                Assert.Equal("|得意先コード|得意先名||商品名|||||純売上金額|純売上数量|粗利金額|粗利率|純売上金額累計", rows(2))
                ' TC42A: TP42A is 1000 - 600 = 400 profit, 40%; TP42B is 500 - 200 = 300, 60%.
                ' Their subtotal is 700/1500 = 46.7%. The running sales total does not restart per
                ' customer: 1000, 1500, then 3000 after TC42B and 5000 after TC42C.
                Assert.Equal(New String() {
                    "|TC42A|集計商事|TP42A|集計品Ａ|||||1000|2|400|40|1000",
                    "|TC42A|集計商事|TP42B|集計品Ｂ|||||500|1|300|60|1500",
                    "|TC42A|集計商事||小計|||||1500|3|700|46.7|1500",
                    "|TC42B|集計支店|TP42A|集計品Ａ|||||1500|3|600|40|3000",
                    "|TC42B|集計支店||小計|||||1500|3|600|40|3000",
                    "|TC42C|合算工業|TP42B|集計品Ｂ|||||2000|4|1000|50|5000",
                    "|TC42C|合算工業||小計|||||2000|4|1000|50|5000"}, rows.Skip(3).ToArray())
            End Using
            ' After the export, the work file in the temp folder holds the output path on its
            ' first line, read as Shift_JIS.
            Dim work() As String = File.ReadAllLines(Path.Combine(FK01.gstrMyTmpDirNm, "wk_合計集計表.txt"), Encoding.GetEncoding("shift_jis"))
            Assert.Equal(m_Out, work(0))
        End Sub

        <Fact>
        Public Sub ParentsGatherTheirChildrenAndTaxIsAddedWhenAsked()
            Using scr As ReportScreen = Open()
                Range(scr, 0)
                Syukei(scr, 1, "得意先")
                scr.Ctl(Of Ctl_GcColorCombo)("cboOyakoSyuyaku").SelectedIndex = 1
                scr.Ctl(Of CheckBox)("chkZeikomi").Checked = True
                scr.Ctl(Of Ctl_GcColorCombo)("cboZeiSyutuHou").SelectedIndex = 0
                Check(scr, "純売上金額", "粗利金額")
                ' 調整税出力: the lines' tax is added to the sales; the margin stays without tax
                Assert.Equal(New String() {"|TC42A|集計商事|||||||3300|1300", "|TC42C|合算工業|||||||2200|1000"}, Export(scr).Skip(3).ToArray())
                ' sorted by the sales, descending
                scr.Ctl(Of Ctl_GcColorCombo)("cboSortItem1").SelectedIndex = 6
                scr.Ctl(Of Ctl_GcColorCombo)("cboSortType1").SelectedIndex = 1
                scr.Ctl(Of Ctl_GcColorCombo)("cboOyakoSyuyaku").SelectedIndex = 0
                scr.Ctl(Of CheckBox)("chkZeikomi").Checked = False
                ' With grouping and tax off, TC42C's 2000 comes first. TC42A and TC42B tie at 1500
                ' and are expected in code order.
                Assert.Equal(New String() {"|TC42C|合算工業|||||||2000|1000", "|TC42A|集計商事|||||||1500|700", "|TC42B|集計支店|||||||1500|600"}, Export(scr).Skip(3).ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub F10WritesTheCrossTableOfSuppliersByProduct()
            Using scr As ReportScreen = Open()
                Range(scr, 1)
                scr.Ctl(Of Ctl_GcColorCombo)("cboSyosiki").SelectedIndex = 1
                Syukei(scr, 1, "仕入先")
                Syukei(scr, 2, "商品")
                scr.Ctl(Of CheckBox)("chkCodeOn1").Checked = True
                Check(scr, "純仕入金額", "純仕入数量")
                Dim rows() As String = Export(scr)
                Assert.Equal("True|False|仕入先コード 仕入先名|商品名", rows(1))
                ' (the quote before a code only keeps it text)
                Assert.Equal("TP42A|集計品Ａ|TP42B|集計品Ｂ||合計", rows(2))
                ' TS42A bought only TP42A, 4000 for 10. TS42B bought TP42A for 800 (2) and TP42B
                ' for 1000 (5), so 1800 and 7 in all. The column totals are 4800/12 and 1000/5,
                ' and the grand total is 5800/17.
                Assert.Equal(New String() {
                    "TS42A|集計仕入甲|純仕入金額|0||4000||0||4000",
                    "TS42A|集計仕入甲|純仕入数量|" & FK01.gKetaSUR_SYOSU_DISP & "||10||0||10",
                    "TS42B|集計仕入乙|純仕入金額|0||800||1000||1800",
                    "TS42B|集計仕入乙|純仕入数量|" & FK01.gKetaSUR_SYOSU_DISP & "||2||5||7",
                    "|合計|純仕入金額|0||4800||1000||5800",
                    "|合計|純仕入数量|" & FK01.gKetaSUR_SYOSU_DISP & "||12||5||17"}, rows.Skip(3).ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub SyosaiNarrowsToThePersonInChargeAndExports()
            Using scr As ReportScreen = Open()
                Range(scr, 0)
                Syukei(scr, 1, "商品")
                Check(scr, "純売上数量")
                ' The handler for the detail dialog sets the person in charge to T42X and
                ' confirms. The save answer is registered before the button is clicked.
                scr.OnDialog(Of FRM_LU42_002)(
                    Sub(dlg)
                        ReportScreen.DlgCtl(Of Control)(dlg, "txtTanCd").Text = "T42X"
                        ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                    End Sub)
                scr.OnSaveDialog(m_Out)
                scr.Ctl(Of Button)("btnSyosai").PerformClick()
                ' Pump lets the work queued by the click finish before the results are checked.
                scr.Pump()
                Assert.Empty(scr.Messages)
                Assert.Equal("T42X", CType(ReportScreen.ModuleValue(GetType(FRM_LU42_001), "MDL_LU42_Main", "m_joken"), MDL_LU42_001.Joken).TanCd)
            End Using
            Using wb As New XLWorkbook(m_Out)
                Dim ws As IXLWorksheet = wb.Worksheets.Single()
                Assert.Equal(New String() {"TP42A", "TP42B"}, {"B4", "B5"}.Select(Function(a) ws.Cell(a).GetString()).ToArray())
                ' Only slip 9742001 carries T42X, so the rows are TP42A with quantity 2 and TP42B
                ' with 1, and row 6 stays empty.
                Assert.Equal(New Decimal() {2D, 1D}, {"J4", "J5"}.Select(Function(a) ws.Cell(a).GetValue(Of Decimal)()).ToArray())
                Assert.True(ws.Cell("B6").IsEmpty())
            End Using
        End Sub

        <Fact>
        Public Sub NamedConditionsAreAddedUpdatedPickedAndDeleted()
            Using scr As ReportScreen = Open()
                Dim nm As Control = scr.Ctl(Of Control)("txtJokenNm")
                nm.Text = "T42得意先別"
                scr.Ctl(Of Ctl_GcColorCombo)("cboSyosiki").SelectedIndex = 0
                Syukei(scr, 1, "得意先")
                Check(scr, "粗利金額", "純売上金額")
                scr.Ctl(Of Ctl_GcColorCombo)("cboSortItem1").SelectedIndex = 1
                scr.Ctl(Of Button)("btnJokenAdd").PerformClick()
                Assert.Empty(scr.Messages)
                Assert.False(scr.Ctl(Of Button)("btnJokenAdd").Enabled)
                Assert.True(scr.Ctl(Of Button)("btnJokenUpd").Enabled)
                ' The number the add assigned is read from the module; the key checks below build
                ' their key names from it.
                Dim no As Integer = CInt(ReportScreen.ModuleValue(GetType(FRM_LU42_001), "MDL_LU42_Main", "m_jokenNo"))
                Assert.Equal("T42得意先別", Rows("SELECT UNYO_VAL FROM C15_UNYO WHERE PG_ID = 'LU42' AND TAN_CD = '' AND UNYO_KEY = @p0 AND KAISYA_CD = @KAISYA_CD", "Joken" & no & "_JokenNm").Rows(0)(0))

                ' update: the output items change
                Check(scr, "粗利金額")
                scr.Ctl(Of Button)("btnJokenUpd").PerformClick()
                Assert.Equal("純売上金額", Rows("SELECT UNYO_VAL FROM C15_UNYO WHERE PG_ID = 'LU42' AND TAN_CD = '' AND UNYO_KEY = @p0 AND KAISYA_CD = @KAISYA_CD", "Joken" & no & "_OutputItem").Rows(0)(0))
            End Using

            Using scr As ReportScreen = Open()
                ' a second condition under the same name is refused
                scr.Ctl(Of Control)("txtJokenNm").Text = "T42得意先別"
                Syukei(scr, 1, "商品")
                Check(scr, "純売上数量")
                scr.Ctl(Of Button)("btnJokenAdd").PerformClick()
                Assert.Equal("既に同じ帳票種類名が登録されています。帳票種類名を変更してください", scr.Messages.Single())

                ' picked from the name's drop-down, the condition comes back on the screen
                Dim menu As ContextMenuStrip = Nothing
                ' Opening the drop-down fills the private menu m_mnuJoken, which is then read by
                ' reflection to click the saved name.
                CType(scr.Ctl(Of Control)("txtJokenNm"), GrapeCity.Win.Editors.EditBase).DroppedDown = True
                menu = CType(GetType(FRM_LU42_001).GetField("m_mnuJoken", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(scr.Form), ContextMenuStrip)
                Dim item As ToolStripItem = menu.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "T42得意先別")
                item.PerformClick()
                scr.Pump()
                Assert.Equal("得意先", scr.Ctl(Of Ctl_GcColorCombo)("cboSyukei1").SelectedItem.Text)
                Assert.Equal(New String() {"純売上金額"}, Selected(scr))
                Assert.Equal(1, scr.Ctl(Of Ctl_GcColorCombo)("cboSortItem1").SelectedIndex)
                ' the saved output item is a sort key again, as checking it makes it
                Assert.Equal(New String() {"純売上金額"}, SortEntries(scr, 1))

                ' delete (answered yes): the rows go, and a new condition can be added
                scr.Ctl(Of Button)("btnJokenDel").PerformClick()
                ' No C15_UNYO row with this name remains after the delete.
                Assert.Equal(0, Count("C15_UNYO", "PG_ID = 'LU42' AND TAN_CD = '' AND UNYO_VAL = @p0", "T42得意先別"))
                Assert.False(scr.Ctl(Of Button)("btnJokenUpd").Enabled)
                Assert.True(scr.Ctl(Of Button)("btnJokenAdd").Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub ClosingKeepsTheWindowTheFolderAndTheLastCondition()
            ' The trailing separator is trimmed because the folder text is compared exactly after
            ' the dialog and after the restart.
            Dim dir As String = Path.GetTempPath().TrimEnd(Path.DirectorySeparatorChar)
            Using scr As ReportScreen = Open()
                scr.Ctl(Of Control)("txtJokenNm").Text = "T42再起動"
                Syukei(scr, 1, "担当者")
                Check(scr, "純売上数量")
                scr.Ctl(Of Button)("btnJokenAdd").PerformClick()
                ' 参照: the folder dialog opens on the folder shown and gives back the chosen one
                scr.Ctl(Of Control)("txtDirNm").Text = dir
                Dim seen As Form = Nothing
                ' The handler walks the dialog's controls recursively to find and click its OK
                ' button. seen records that a dialog actually opened.
                scr.OnDialog(Of Form)(
                    Sub(dlg)
                        seen = dlg
                        Dim all As New List(Of Control)
                        Dim walk As Action(Of Control) = Sub(c)
                                                             all.Add(c)
                                                             For Each k As Control In c.Controls
                                                                 walk(k)
                                                             Next
                                                         End Sub
                        walk(dlg)
                        all.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                    End Sub)
                scr.Ctl(Of Button)("btnSansyo").PerformClick()
                scr.Pump()
                Assert.NotNull(seen)
                Assert.Equal(dir, scr.Ctl(Of Control)("txtDirNm").Text)
                ' The bounds are set just before Close, and the second form is expected to reopen
                ' at exactly this rectangle.
                scr.Form.SetBounds(50, 40, 820, 640)
                scr.Form.Close()
            End Using
            Dim val As String = ""
            ' The folder is read back from the test's own ini file, under the form's section, with
            ' the key DirNm.
            Com05_IniGet(m_Ini, "FRM_LU42_001", "DirNm", val)
            Assert.Equal(dir, val)
            Using scr As ReportScreen = Open()
                ' The reopened form shows the last condition added: its name, its item, its output
                ' items, and an enabled update button.
                Assert.Equal("T42再起動", scr.Ctl(Of Control)("txtJokenNm").Text)
                Assert.Equal("担当者", scr.Ctl(Of Ctl_GcColorCombo)("cboSyukei1").SelectedItem.Text)
                Assert.Equal(New String() {"純売上数量"}, Selected(scr))
                Assert.True(scr.Ctl(Of Button)("btnJokenUpd").Enabled)
                Assert.Equal(dir, scr.Ctl(Of Control)("txtDirNm").Text)
                Assert.Equal(New Rectangle(50, 40, 820, 640), scr.Form.Bounds)
            End Using
        End Sub

    End Class

End Namespace

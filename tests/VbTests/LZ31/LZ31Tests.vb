Imports System.IO
Imports System.Windows.Forms
Imports AdvanceSoftware.VBReport8
Imports ClosedXML.Excel
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace LZ31

    ''' <summary>
    ''' FkHb_LZ31 棚卸リスト on 2025/06/30 for warehouses TX31 and TX32, products TT31A–D, count slips
    ''' (713) 9731xxx, work rows of terminal TTL31.
    ''' TX31: TT31A 10 on hand at 2025/04/30, +5, -3, counted 2 short (the count slip holds 2 and
    '''   moves -2), +50 after the count; TT31B 5, -1; TT31C none. TX32: TT31A 7, +1, counted 1 over.
    ''' </summary>
    Public Class LZ31Tests
        Implements IDisposable

        ''' <summary>
        ''' Terminal of the work rows. Cleanup deletes rows only with exactly this TANID.
        ''' </summary>
        Private Const C_TANID As String = "TTL31"
        ''' <summary>
        ''' Information message expected when the count date has no count slips for the warehouse.
        ''' </summary>
        Private Const C_NO_DATA As String = "指定した倉庫、棚卸日での棚卸データはありませんでした"
        Private ReadOnly m_Ini As String = Path.Combine(Path.GetTempPath(), "LZ31Tests.ini")
        Private ReadOnly m_Restore As Action

        Public Sub New()
            StartSession()
            ' The two quantity-display globals are kept as well, because
            ' AFractionalDifferenceKeepsItsDecimalsOnScreenAndInPrint changes them and Dispose
            ' calls m_Restore.
            m_Restore = KeepGlobals("gstrPgID", "gstrPgNm", "gstrMyPgIniFullPath", "gstrTanmatu", "gKetaSUR_SYOSU_DISP", "gstrFmtSurSyosuDisp")
            FK01.gstrPgID = "LZ31"
            FK01.gstrPgNm = "棚卸リスト"
            FK01.gstrMyPgIniFullPath = m_Ini
            FK01.gstrTanmatu = C_TANID
            ' Deleted so the settings tests read back only what their own screen wrote.
            File.Delete(m_Ini)
            Cleanup()
            PutData()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            m_Restore()
        End Sub

        Private Shared Sub Cleanup()
            ' Deletes are scoped to the session company: warehouses TX31/TX32, codes TT31*, slips
            ' 9731000–9731999 and terminal TTL31.
            Exec("DELETE FROM M50_SOUKO WHERE SOUKO_CD IN ('TX31', 'TX32') AND KAISYA_CD = @KAISYA_CD")
            For Each t As String In {"M52_HIN", "M53_SOUKO_HIN", "R31_SOUKO_HIN"}
                Exec("DELETE FROM " & t & " WHERE HIN_CD LIKE 'TT31%' AND KAISYA_CD = @KAISYA_CD")
            Next
            Exec("DELETE FROM D41_NYUSYU_HD WHERE DATA_NO BETWEEN 9731000 AND 9731999 AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM D42_NYUSYU_BD WHERE DATA_NO BETWEEN 9731000 AND 9731999 AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM WLZ31_TANALIST WHERE TANID = @p0 AND KAISYA_CD = @KAISYA_CD", C_TANID)
            Exec("DELETE FROM C14_ACTIVE_PG WHERE TANID = @p0 AND KAISYA_CD = @KAISYA_CD", C_TANID)
        End Sub

        Private Shared Sub PutData()
            ' The warehouse names appear in the total rows and on the printed page.
            Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TX31', '棚卸第一倉庫', 1), (@KAISYA_CD, 'TX32', '棚卸第二倉庫', 1)")
            For Each h As String() In {New String() {"TT31A", "棚卸商品Ａ"}, New String() {"TT31B", "棚卸商品Ｂ"}, New String() {"TT31C", "棚卸商品Ｃ"}, New String() {"TT31D", "棚卸商品Ｄ"}}
                Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, ZAIKO_YOUHI, SIYO_KBN) VALUES (@KAISYA_CD, @p0, @p1, @p1, 1, 1)", h(0), h(1))
            Next
            ' Opening balances at 2025/04/30. TT31C and TT31D start at zero, so they still appear
            ' as 0 rows.
            For Each m As Object() In {New Object() {"TX31", "TT31A", 10D}, New Object() {"TX31", "TT31B", 5D}, New Object() {"TX31", "TT31C", 0D},
                                       New Object() {"TX32", "TT31A", 7D}, New Object() {"TX32", "TT31D", 0D}}
                Exec("INSERT INTO M53_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, ST_KAZN_YMD, ST_KAZN_SUR) VALUES (@KAISYA_CD, @p0, @p1, '20250430', @p2)", m)
            Next
            ' TX31 TT31A moves +5 (05/20), -3 (06/05), -2 on the count date and +50 on 07/10,
            ' after the count. TT31B moves -1. TX32 TT31A moves +1 and +1 on the count date. Count
            ' rows carry the DATA_NO of their count slips.
            For Each r As Object() In {New Object() {"TX31", "TT31A", "1", 9731101, "110", "20250520", 5D}, New Object() {"TX31", "TT31A", "5", 9731102, "510", "20250605", -3D},
                                       New Object() {"TX31", "TT31A", "7", 9731001, "713", "20250630", -2D}, New Object() {"TX31", "TT31A", "1", 9731103, "110", "20250710", 50D},
                                       New Object() {"TX31", "TT31B", "5", 9731104, "510", "20250601", -1D}, New Object() {"TX32", "TT31A", "1", 9731105, "110", "20250602", 1D},
                                       New Object() {"TX32", "TT31A", "7", 9731002, "713", "20250630", 1D}}
                Exec("INSERT INTO R31_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, LOT_RENBAN, DEN_BNR_CD, DATA_NO, DENKU_CD, DEN_YMD, INOUT_YMD, SUR) " &
                     "VALUES (@KAISYA_CD, @p0, @p1, 0, @p2, @p3, @p4, @p5, @p5, @p6)", r)
            Next
            ' Slip 9731001 (TX31) holds 2 with remark 破損あり and CHECK_MK 1, shown as ○. Slip
            ' 9731002 (TX32) holds -1. The list's difference is the slip quantity negated: -2 and
            ' +1.
            For Each c As Object() In {New Object() {9731001, "TX31", 2D, "破損あり", 1}, New Object() {9731002, "TX32", -1D, "", 0}}
                Exec("INSERT INTO D41_NYUSYU_HD (KAISYA_CD, DATA_NO, DENKU_CD, DEN_YMD, SYUSOUKO_CD) VALUES (@KAISYA_CD, @p0, '713', '20250630', @p1)", c(0), c(1))
                Exec("INSERT INTO D42_NYUSYU_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, DENKU_CD, SUR, BIKOU, CHECK_MK) " &
                     "VALUES (@KAISYA_CD, @p0, 1, 1, 'TT31A', '713', @p1, @p2, @p3)", c(0), c(2), c(3), c(4))
            Next
        End Sub

        Private Shared Function Open() As ReportScreen
            ' m_Joken is reset before every screen, so conditions from an earlier screen in the
            ' same process do not carry over and saved settings come only from the ini.
            ReportScreen.SetModuleValue(GetType(FRM_LZ31_001), "MDL_LZ31_Main", "m_Joken", Nothing)
            Return New ReportScreen(Function() New FRM_LZ31_001())
        End Function

        ''' <summary>The list type (0 棚卸前リスト, 1 棚卸リスト), the warehouse as entered and left, the count date.</summary>
        Private Shared Sub Conditions(ByVal PI_Scr As ReportScreen, ByVal PI_Type As Integer, ByVal PI_Souko As String, Optional ByVal PI_Ymd As String = "20250630")
            ' Index 0 is the pre-count list and 1 the count list.
            PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboTyohyo").SelectedIndex = PI_Type
            Dim souko As Ctl_GcCdBox = PI_Scr.Ctl(Of Ctl_GcCdBox)("txtSoukoCd")
            souko.Text = PI_Souko
            ' CdCheck looks up the entered code as leaving the box would, which fills in the
            ' warehouse name.
            souko.CdCheck()
            PI_Scr.Ctl(Of Control)("txtTanaYmd").Text = PI_Ymd
        End Sub

        Private Shared Function Total(ByVal PI_Souko As String) As String
            ' Total label: ＊, an ideographic space (U+3000), the warehouse name, 計, another U+3000
            ' and ＊.
            Return "＊" & ChrW(&H3000) & PI_Souko & "計" & ChrW(&H3000) & "＊"
        End Function

        <Fact>
        Public Sub F1ListsTheBookStockOfTheWarehouseBeforeTheCount()
            Using scr As ReportScreen = Open()
                Conditions(scr, 0, "TX31")
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                Assert.Equal("棚卸前リスト", scr.Sheet.SheetName)
                ' Pre-count stock of TT31A is 10 + 5 - 3 - 2 = 10. The count row dated on the
                ' count date is included, but the +50 of 07/10 is not. TT31B is 5 - 1 = 4, and the
                ' total is 14.
                Assert.Equal(New Object() {"TT31A", "棚卸商品Ａ", 10D}, scr.Row(0).Take(3).ToArray())
                Assert.Equal(New Object() {"TT31B", "棚卸商品Ｂ", 4D}, scr.Row(1).Take(3).ToArray())
                Assert.Equal(New Object() {"TT31C", "棚卸商品Ｃ", 0D}, scr.Row(2).Take(3).ToArray())
                Assert.Equal(New Object() {"", Total("棚卸第一倉庫"), 14D}, scr.Row(3).Take(3).ToArray())
                Assert.Equal(4, scr.Sheet.RowCount)
                ' Column 4, which holds the counted quantity in the count list, is hidden here.
                Assert.False(scr.Sheet.Columns(4).Visible)
                Assert.True(scr.Form.btnF10.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub F1ListsTheCountOfEachWarehouseWithDifferencesRemarksAndMarks()
            Using scr As ReportScreen = Open()
                Conditions(scr, 1, "TX31")
                scr.Press(Keys.F1)
                Assert.Empty(scr.Messages)
                ' book stock, difference (counted less book), counted, remark, mark
                Assert.Equal(New Object() {"TT31A", "棚卸商品Ａ", 12D, -2D, 10D, "破損あり", "○"}, scr.Row(0))
                ' Row 0 above: book stock before the count is 10 + 5 - 3 = 12, the difference is
                ' -2 from the slip's 2, and counted is 12 - 2 = 10.
                Assert.Equal(New Object() {"TT31B", "棚卸商品Ｂ", 4D, 0D, 4D, "", " "}, scr.Row(1))
                Assert.Equal(New Object() {"TT31C", "棚卸商品Ｃ", 0D, 0D, 0D, "", " "}, scr.Row(2))
                ' The total sums the columns: 12 + 4 + 0 = 16, difference -2, counted 14. The
                ' total row's mark is blank.
                Assert.Equal(New Object() {"", Total("棚卸第一倉庫"), 16D, -2D, 14D, "", " "}, scr.Row(3))

                Conditions(scr, 1, "TX32")
                scr.Press(Keys.F1)
                ' TX32: 7 + 1 = 8, the slip's -1 gives +1, counted 9.
                Assert.Equal(New Object() {"TT31A", "棚卸商品Ａ", 8D, 1D, 9D, "", " "}, scr.Row(0))
                Assert.Equal(New Object() {"TT31D", "棚卸商品Ｄ", 0D, 0D, 0D, "", " "}, scr.Row(1))
                ' TT31A, TT31D and the total.
                Assert.Equal(3, scr.Sheet.RowCount)
            End Using
        End Sub

        <Fact>
        Public Sub F1WithoutCountSlipsOnTheDateSaysSo()
            Using scr As ReportScreen = Open()
                ' Count list on 06/29, a day without a count slip.
                Conditions(scr, 1, "TX31", "20250629")
                scr.Press(Keys.F1)
                Assert.Equal(C_NO_DATA, scr.Messages.Single())
                ' Kinds records the box type, and F10 stays disabled without a list.
                Assert.Equal("Information", scr.Kinds.Single())
                Assert.False(scr.Form.btnF10.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub SyosaiSetsTheMarkAndZeroExclusionOfTheCountListAndSearchesAgain()
            Using scr As ReportScreen = Open()
                Conditions(scr, 1, "TX31")
                Dim enabled As New List(Of Boolean)
                scr.OnDialog(Of FRM_LZ31_002)(
                    Sub(dlg)
                        ' For the count list, the mark choice is enabled and the zero-book-stock
                        ' exclusion is not.
                        enabled.Add(ReportScreen.DlgCtl(Of RadioButton)(dlg, "radMarkOn").Enabled)
                        enabled.Add(ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_ThoboSur0").Enabled)
                        ' Saved later as Mark and Jogai_Sur0 in the ini.
                        ReportScreen.DlgCtl(Of RadioButton)(dlg, "radMarkOff").Checked = True
                        ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_Sur0").Checked = True
                        ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                    End Sub)
                scr.Ctl(Of Button)("btnSyosai").PerformClick()
                scr.Pump()
                Assert.Equal(New Boolean() {True, False}, enabled.ToArray())
                ' Unmarked rows with a difference: none, so no list (not even a total).
                Assert.Empty(scr.Messages)
                Assert.Equal(0, scr.Sheet.RowCount)

                scr.OnDialog(Of FRM_LZ31_002)(
                    Sub(dlg)
                        ' Only the mark is changed; the exclusion from the first dialog stays.
                        ' TT31B and TT31C (difference 0) stay out, leaving TT31A and the total.
                        ReportScreen.DlgCtl(Of RadioButton)(dlg, "radMarkOn").Checked = True
                        ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                    End Sub)
                scr.Ctl(Of Button)("btnSyosai").PerformClick()
                scr.Pump()
                Assert.Equal("TT31A", scr.Row(0)(0))
                Assert.Equal(2, scr.Sheet.RowCount)
                ' Closed inside the Using block, so the ini is read below only after closing.
                scr.Form.Close()
            End Using
            Dim val As String = ""
            Com05_IniGet(m_Ini, "FRM_LZ31_001", "Mark", val)
            Assert.Equal("1", val)
            Com05_IniGet(m_Ini, "FRM_LZ31_001", "Jogai_Sur0", val)
            Assert.Equal("1", val)
        End Sub

        <Fact>
        Public Sub PreCountListLeavesOutZeroBookStockWhenAsked()
            Using scr As ReportScreen = Open()
                Conditions(scr, 0, "TX31")
                Dim enabled As New List(Of Boolean)
                scr.OnDialog(Of FRM_LZ31_002)(
                    Sub(dlg)
                        ' For the pre-count list, both the mark choice and the count-zero
                        ' exclusion are disabled.
                        enabled.Add(ReportScreen.DlgCtl(Of RadioButton)(dlg, "radMarkOn").Enabled)
                        enabled.Add(ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_Sur0").Enabled)
                        ' Leaves out TT31C, whose book stock is 0. The total row's code is "".
                        ReportScreen.DlgCtl(Of CheckBox)(dlg, "chkJogai_ThoboSur0").Checked = True
                        ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                    End Sub)
                scr.Ctl(Of Button)("btnSyosai").PerformClick()
                scr.Pump()
                Assert.Equal(New Boolean() {False, False}, enabled.ToArray())
                Assert.Equal(New String() {"TT31A", "TT31B", ""}, Enumerable.Range(0, scr.Sheet.RowCount).Select(Function(r) CStr(scr.Row(r)(0))).ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub F10PreviewsOrPrintsTheList()
            Using scr As ReportScreen = Open()
                Conditions(scr, 1, "TX31")
                scr.Press(Keys.F1)
                Dim text As String = scr.PreviewF10()
                Assert.Contains(",TT31A,棚卸商品Ａ,12,-2,10,破損あり,○", text)

                Dim printed As String = scr.PrintF10("棚卸リスト")
                Assert.Empty(scr.Messages)
                Using wb As New XLWorkbook(printed)
                    Dim ws As IXLWorksheet = wb.Worksheet(1)
                    ' C3/D3 hold the warehouse code and name. The details start at row 8 with
                    ' TT31A, TT31B is at row 9, and the total at row 11 shows book stock 16.
                    Assert.Equal("TX31", ws.Cell("C3").GetString())
                    Assert.Equal("棚卸第一倉庫", ws.Cell("D3").GetString())
                    Assert.Equal("TT31B", ws.Cell("B9").GetString())
                    Assert.Equal(16D, ws.Cell("D11").GetValue(Of Decimal)())
                    ' The mark as the grid shows it: the checked row only, not the warehouse total.
                    Assert.Equal(New String() {"○", "", "", ""}, {"H8", "H9", "H10", "H11"}.Select(Function(c) ws.Cell(c).GetString()).ToArray())
                End Using
            End Using
        End Sub

        <Fact>
        Public Sub AFractionalDifferenceKeepsItsDecimalsOnScreenAndInPrint()
            ' Quantities shown with one decimal; the count slip holds 2.5.
            FK01.gKetaSUR_SYOSU_DISP = 1
            ' One-decimal display format for quantities.
            FK01.gstrFmtSurSyosuDisp = "#,##0.0"
            ' The slip quantity becomes 2.5 while the R31 count row stays at -2, so the difference
            ' shown is -2.5.
            Exec("UPDATE D42_NYUSYU_BD SET SUR = 2.5 WHERE DATA_NO = 9731001 AND KAISYA_CD = @KAISYA_CD")
            Using scr As ReportScreen = Open()
                Conditions(scr, 1, "TX31")
                scr.Press(Keys.F1)
                ' Column 3 is the difference.
                Assert.Equal("-2.5", scr.Sheet.Cells(0, 3).Text)
                Using wb As New XLWorkbook(scr.PrintF10("棚卸リスト"))
                    ' GetFormattedString compares the value as its number format shows it.
                    Assert.Equal("-2.5", wb.Worksheet(1).Cell("E8").GetFormattedString())
                End Using
            End Using
        End Sub

        <Fact>
        Public Sub F11WritesTheListIntoTheChosenWorkbook()
            Dim out As String = Path.Combine(Path.GetTempPath(), "LZ31Tests.xlsx")
            File.Delete(out)
            Using scr As ReportScreen = Open()
                ' Pre-count list for TX32: TT31A is 7 + 1 + 1 = 9 including the count row, which
                ' is what D8 holds.
                Conditions(scr, 0, "TX32")
                scr.Press(Keys.F1)
                scr.OnSaveDialog(out)
                scr.Press(Keys.F11)
            End Using
            Using wb As New XLWorkbook(out)
                Dim ws As IXLWorksheet = wb.Worksheets.Single()
                ' The single sheet is named after the chosen file.
                Assert.Equal("LZ31Tests", ws.Name)
                Assert.Equal("棚卸第二倉庫", ws.Cell("A1").GetString())
                Assert.Equal("TT31A", ws.Cell("B8").GetString())
                Assert.Equal(9D, ws.Cell("D8").GetValue(Of Decimal)())
                Assert.Equal(Total("棚卸第二倉庫"), ws.Cell("C10").GetString())
            End Using
        End Sub

        <Fact>
        Public Sub TheWarehouseLookupAndTheProductRangeFollowTheEntries()
            Using scr As ReportScreen = Open()
                scr.OnDialog(Of FRM_COM_MstSansyo)(
                    Sub(dlg)
                        Dim grid As DataGridView = ReportScreen.DlgCtl(Of DataGridView)(dlg, "dgvList")
                        ' Picks the TX32 row of the lookup grid before OK.
                        grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "TX32").Cells(0)
                        ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                    End Sub)
                Dim souko As Ctl_GcCdBox = scr.Ctl(Of Ctl_GcCdBox)("txtSoukoCd")
                Dim enter As New KeyEventArgs(Keys.Enter)
                ' The non-public Enter handler is invoked by reflection; it opens the lookup
                ' answered above.
                GetType(FRM_LZ31_001).GetMethod("txtSoukoCd_KeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(scr.Form, New Object() {souko, enter})
                scr.Pump()
                Assert.Equal("TX32", souko.Text)
                Assert.Equal("棚卸第二倉庫", scr.Ctl(Of Label)("lblSoukoNm").Text)

                scr.Ctl(Of Control)("txtHinCdFr").Text = "TT31B"
                ' The From box's Validated handler, named as it stands, is invoked directly; it
                ' copies From into To.
                GetType(FRM_LZ31_001).GetMethod("txtTokskCdFr_Validated", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(scr.Form, New Object() {Nothing, EventArgs.Empty})
                Assert.Equal("TT31B", scr.Ctl(Of Control)("txtHinCdTo").Text)
            End Using
        End Sub

        <Fact>
        Public Sub TheWindowComesBackWhereItWasClosed()
            Using scr As ReportScreen = Open()
                ' Moved, resized and switched to no preview, so closing has something to store.
                scr.Form.SetBounds(30, 20, 1000, 700)
                scr.Ctl(Of CheckBox)("chkPreview").Checked = False
                scr.Form.Close()
            End Using
            Using scr As ReportScreen = Open()
                ' Bounds and the preview setting come back at the next start, even though Open has
                ' reset m_Joken.
                Assert.Equal(New Rectangle(30, 20, 1000, 700), scr.Form.Bounds)
                Assert.False(scr.Ctl(Of CheckBox)("chkPreview").Checked)
            End Using
        End Sub

    End Class

End Namespace

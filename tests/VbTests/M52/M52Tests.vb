Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.Masters

Namespace M52

    ''' <summary>
    ''' 商品登録 M52 on the stand-in database, driven through its keys and handlers: F1 search, list
    ''' and detail save (F5) with the checks and the lock on a row changed by another, F6, F8, F9
    ''' with the in-use check, F10 output, F11 copy, 倉庫登録, the lot column and closing with
    ''' unsaved input. Rows: products M52TA (stock in M52TS1), M52TB (lot), M52TC (not in use);
    ''' warehouses M52TS1/M52TS2; products added by the tests start with M52T.
    ''' </summary>
    Public Class M52Tests
        Inherits MasterTestsBase

        ''' <summary>
        ''' Each test starts from the same rows: two warehouses, then three products whose PutHin
        ''' arguments (lot flag, in-use flag, warehouse) give the cases the tests use.
        ''' </summary>
        Public Sub New()
            MyBase.New("M52")
            ' Both warehouses are in use (SIYO_KBN 1) with CNTER 0. The short names in SOUKO_RM
            ' are what the list shows in column 14 and the text output writes after the unit.
            Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_NM, SOUKO_RM, SIYO_KBN, TRK_YMD, MNT_YMD, CNTER) VALUES " &
                 "(@KAISYA_CD, 'M52TS1', N'試験倉庫一', N'試験一', 1, GETDATE(), GETDATE(), 0), (@KAISYA_CD, 'M52TS2', N'試験倉庫二', N'試験二', 1, GETDATE(), GETDATE(), 0)")
            ' M52TA: normal product, in use, stock kept in M52TS1, so ZAIKO_YOUHI becomes 1.
            PutHin("M52TA", "試験商品A", 0, 1, "M52TS1")
            ' M52TB: lot flag 1, so PutHin writes 21 into both TANA_HOU and GENKA_HOU.
            PutHin("M52TB", "試験商品B", 1, 1, "M52TS1")
            ' M52TC: not in use (SIYO_KBN 0) and no warehouse, so ZAIKO_YOUHI is 0. The searches,
            ' the output and 倉庫登録 drop it when not-in-use products are excluded.
            PutHin("M52TC", "試験商品C", 0, 0, "")
        End Sub

        ''' <summary>
        ''' Deletes by the M52T prefix, so it also removes the products the tests add (M52TN, M52TK,
        ''' M52TJ), their history and stock rows, the D12_URI_BD row the F9 test inserts, and the
        ''' permission row for user M52TX.
        ''' </summary>
        Protected Overrides Sub Cleanup()
            ' History, warehouse-stock and sales-detail rows are keyed by HIN_CD too, so one loop
            ' clears them all with the same filter.
            For Each tbl As String In New String() {"M52_HIN", "MR52_HIN_LOG", "M53_SOUKO_HIN", "D12_URI_BD"}
                Exec("DELETE FROM " & tbl & " WHERE HIN_CD LIKE 'M52T%' AND KAISYA_CD = @KAISYA_CD")
            Next
            Exec("DELETE FROM M50_SOUKO WHERE SOUKO_CD LIKE 'M52T%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M30_KENGEN WHERE TAN_CD = 'M52TX' AND KAISYA_CD = @KAISYA_CD")
        End Sub

        ''' <summary>A product of the tests: in use or not, stock kept in the warehouse when one is given</summary>
        Private Sub PutHin(ByVal PI_Cd As String, ByVal PI_Nm As String, ByVal PI_LotFl As Integer, ByVal PI_SiyoKbn As Integer, ByVal PI_SoukoCd As String)
            ' A lot product gets 21 and a normal one 0. For example, PutHin("M52TB", …, 1, …)
            ' gives hou = 21, the same value the lot-column test expects after choosing ﾛｯﾄ in the
            ' list.
            Dim hou As Integer = If(PI_LotFl = 1, 21, 0)
            ' The arguments fill @p0 to @p6 in order. @p1 is used for both HIN_NM and HIN_RM, and
            ' @p5 for both TANA_HOU and GENKA_HOU. The fixed values (HATU_LOTTO 24, LEAD_TIME 3,
            ' TUKA_CD USD, HIN_SYU_CD_HTU H1, HGEN_TNK_NUKI 100, CNTER 1) are the ones later tests
            ' check as unchanged after a save. After one update CNTER is expected to be 2.
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_NM2, HIN_KM, HIN_RM, TANI_NM, ZAIKO_YOUHI, SOUKO_CD, LOT_FL, TANA_HOU, GENKA_HOU, " &
                 "HGEN_TNK_NUKI, HSIR_TNK_NUKI, HATU_LOTTO, LEAD_TIME, TUKA_CD, HIN_SYU_CD_HTU, SIYO_KBN, TRK_YMD, MNT_YMD, INPMAN, CNTER) " &
                 "VALUES (@KAISYA_CD, @p0, @p1, N'規格', N'ｼｹﾝ', @p1, N'個', @p2, @p3, @p4, @p5, @p5, 100, 90, 24, 3, 'USD', 'H1', @p6, GETDATE(), GETDATE(), '9999', 1)",
                 PI_Cd, PI_Nm, If(PI_SoukoCd = "", 0, 1), PI_SoukoCd, PI_LotFl, hou, PI_SiyoKbn)
        End Sub

        ''' <summary>
        ''' Reads one column of the product row through MstCol. The tests treat a Nothing result as
        ''' proof that the product was deleted.
        ''' </summary>
        Private Function Hin(ByVal PI_Cd As String, ByVal PI_Col As String) As Object
            Return MstCol("M52_HIN", "HIN_CD", PI_Cd, PI_Col)
        End Function

        ''' <summary>The history kinds (LOG_FL) written for a product, in order</summary>
        Private Function LogFl(ByVal PI_Cd As String) As String
            ' Sorted by the LOG_FL value, not by write time. An update that writes kinds 1 and 2
            ' always reads "1,2", and no history at all gives an empty string.
            Dim tbl As DataTable = Rows("SELECT LOG_FL FROM MR52_HIN_LOG WHERE HIN_CD = @p0 AND KAISYA_CD = @KAISYA_CD ORDER BY LOG_FL", PI_Cd)
            Return String.Join(",", tbl.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
        End Function

        ''' <summary>
        ''' Every screen uses the test's m_Ini. The closing test relies on this, because a second
        ''' Open sees the view the first one saved.
        ''' </summary>
        Private Function Open() As M52Screen
            Return New M52Screen(m_Ini)
        End Function

        ''' <summary>The list view searched for the codes containing M52T</summary>
        Private Shared Sub SearchM52T(ByVal PI_Scr As M52Screen)
            ' The screen can open in the detail view, so F8 first switches to the list. Then the
            ' code radio and the condition "M52T" select only the rows these tests own, and F1
            ' searches.
            If PI_Scr.Ctl(Of Panel)("pnlKobetu").Visible Then PI_Scr.Press(Keys.F8)
            PI_Scr.Ctl(Of Ctl_ColorRadio)("radSearchCd").Checked = True
            PI_Scr.Ctl(Of Ctl_GcColorText)("txtJoken").Text = "M52T"
            PI_Scr.Press(Keys.F1)
        End Sub

        <Fact>
        Public Sub F1_ListsTheProductsOfTheConditions()
            Using scr As M52Screen = Open()
                SearchM52T(scr)
                Assert.Equal(New String() {"M52TA", "M52TB", "M52TC"}, scr.Codes().ToArray())
                ' The row after the products is the blank row for a new product.
                Assert.Equal(4, scr.Sheet.RowCount)
                ' Rows are found by code, not by position, so the asserts do not depend on where
                ' the list places each product.
                Dim r As Integer = scr.RowOf("M52TA")
                Assert.Equal("試験商品A", scr.Cell(r, 4))
                ' Column 14 shows the warehouse short name from M50_SOUKO, not the warehouse code
                ' stored on the product.
                Assert.Equal("試験一", scr.Cell(r, 14))
                Assert.Equal("ﾛｯﾄ", scr.Cell(scr.RowOf("M52TB"), 16))

                ' The two unchecked filters add up. Unchecking not-in-use drops M52TC, and then
                ' unchecking normal leaves only the lot product M52TB.
                scr.Ctl(Of Ctl_ColorCheck)("chkFindSiyoOff").Checked = False
                scr.Press(Keys.F1)
                Assert.Equal(New String() {"M52TA", "M52TB"}, scr.Codes().ToArray())
                scr.Ctl(Of Ctl_ColorCheck)("chkFindLotFl_Normal").Checked = False
                scr.Press(Keys.F1)
                Assert.Equal(New String() {"M52TB"}, scr.Codes().ToArray())
                Assert.Empty(scr.Messages)
            End Using
        End Sub

        <Fact>
        Public Sub F5_InTheListAddsUpdatesAndDeletesWithHistory()
            Using scr As M52Screen = Open()
                SearchM52T(scr)
                ' One save mixes three kinds of change: a rename of M52TA, the delete check
                ' (column 2) on M52TC, and a new product typed into the blank last row with its
                ' warehouse in column 13.
                scr.EditCell(scr.RowOf("M52TA"), 4, "改名商品A")
                scr.ClickCheck(scr.RowOf("M52TC"), 2)
                Dim newRow As Integer = scr.Sheet.RowCount - 1
                scr.EditCell(newRow, 3, "M52TN")
                scr.EditCell(newRow, 4, "新規商品N")
                scr.EditCell(newRow, 13, "M52TS2")
                scr.Press(Keys.F5)

                Assert.Empty(scr.Messages)
                Assert.Equal("改名商品A", Hin("M52TA", "HIN_NM"))
                ' CNTER goes from the 1 written by PutHin to 2, so an update adds one to the
                ' counter.
                Assert.Equal(2, CInt(Hin("M52TA", "CNTER")))
                ' What the list does not show stays as it was.
                Assert.Equal(24D, CDec(Hin("M52TA", "HATU_LOTTO")))
                Assert.Equal("USD", Hin("M52TA", "TUKA_CD"))
                Assert.Equal("H1", Hin("M52TA", "HIN_SYU_CD_HTU"))
                Assert.Null(Hin("M52TC", "HIN_NM"))
                Assert.Equal("新規商品N", Hin("M52TN", "HIN_NM"))
                ' The short name takes the name when it is left empty.
                Assert.Equal("新規商品N", Hin("M52TN", "HIN_RM"))
                ' Saving a new product with a warehouse also writes its stock row in
                ' M53_SOUKO_HIN.
                Assert.Equal(1, DataClassDb.Count("M53_SOUKO_HIN", "HIN_CD = 'M52TN' AND SOUKO_CD = 'M52TS2'"))
                ' The history kinds follow the kind of change: the update of M52TA writes 1 and 2,
                ' the delete of M52TC writes 3, and the new M52TN writes 0.
                Assert.Equal("1,2", LogFl("M52TA"))
                Assert.Equal("3", LogFl("M52TC"))
                Assert.Equal("0", LogFl("M52TN"))
                ' The list starts again empty after the save.
                Assert.Empty(scr.Codes())
            End Using
        End Sub

        <Fact>
        Public Sub F5_ChecksTheListBeforeSaving()
            Using scr As M52Screen = Open()
                SearchM52T(scr)
                ' The blank last row is edited step by step. Each F5 stops at the first failed
                ' check and adds one message, so the five presses leave exactly five messages and
                ' write nothing.
                Dim newRow As Integer = scr.Sheet.RowCount - 1
                scr.EditCell(newRow, 4, "名前だけ")
                scr.EditCell(newRow, 13, "M52TS1")
                scr.Press(Keys.F5)
                Assert.Equal("商品ｺｰﾄﾞを入力して下さい。", scr.Messages.Last())

                scr.EditCell(newRow, 3, "M52TA")
                scr.Press(Keys.F5)
                Assert.StartsWith("指定されたｺｰﾄﾞは既に登録されています。", scr.Messages.Last())

                ' A lower-case code is refused because M52TA exists, so the duplicate check
                ' ignores case as well as matching exactly.
                scr.EditCell(newRow, 3, "m52ta")
                scr.Press(Keys.F5)
                Assert.Equal("大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません", scr.Messages.Last())

                scr.EditCell(newRow, 3, "M52TN")
                ' Once a code is typed in the blank row another blank row follows it, so newRow +
                ' 1 exists. Giving both rows M52TN trips the check for a code repeated earlier in
                ' the list.
                scr.EditCell(newRow + 1, 3, "M52TN")
                scr.EditCell(newRow + 1, 4, "二つ目")
                scr.Press(Keys.F5)
                Assert.StartsWith("指定されたｺｰﾄﾞの前に同じｺｰﾄﾞが指定されています。", scr.Messages.Last())

                scr.EditCell(newRow + 1, 3, "M52TO")
                ' With the codes now valid, an emptied name on an existing row is what stops the
                ' save.
                scr.EditCell(scr.RowOf("M52TA"), 4, "")
                scr.Press(Keys.F5)
                Assert.Equal("品名を入力して下さい。", scr.Messages.Last())
                Assert.Equal(5, scr.Messages.Count)
                ' Neither new code was written, and the name of M52TA is unchanged, so a failed
                ' check rejects the whole list.
                Assert.Equal(0, DataClassDb.Count("M52_HIN", "HIN_CD IN ('M52TN', 'M52TO')"))
                Assert.Equal("試験商品A", Hin("M52TA", "HIN_NM"))
            End Using
        End Sub

        <Fact>
        Public Sub F5_WritesNothingWhenAnotherChangedARowOfTheSave()
            Using scr As M52Screen = Open()
                SearchM52T(scr)
                scr.EditCell(scr.RowOf("M52TA"), 4, "先の行")
                scr.EditCell(scr.RowOf("M52TB"), 4, "後の行")
                ' The counter of M52TB is raised behind the screen, so it no longer matches the
                ' value the list loaded. The save must then fail before writing even the earlier
                ' row, M52TA, or any history.
                Exec("UPDATE M52_HIN SET CNTER = CNTER + 1 WHERE HIN_CD = 'M52TB' AND KAISYA_CD = @KAISYA_CD")
                scr.Press(Keys.F5)

                Assert.Single(scr.Messages)
                Assert.StartsWith("他の端末または他の処理から更新処理が行われています。", scr.Messages(0))
                Assert.Equal("試験商品A", Hin("M52TA", "HIN_NM"))
                Assert.Equal("試験商品B", Hin("M52TB", "HIN_NM"))
                Assert.Equal("", LogFl("M52TA"))
            End Using
        End Sub

        <Fact>
        Public Sub F5_ByAUserWhoMayDeleteButNotEditOrAddDeletesTheLastListedProduct()
            AsUser("M52TX", "M52", 9,
                Sub()
                    Using scr As M52Screen = Open()
                        SearchM52T(scr)
                        Dim c As Integer = scr.RowOf("M52TC")
                        ' For this user no blank row follows the products: M52TC, the third
                        ' product, is at row 2 with RowCount 3, where an unrestricted user gets 4
                        ' rows.
                        Assert.Equal(c, scr.Sheet.RowCount - 1)
                        scr.ClickCheck(c, 2)
                        scr.Press(Keys.F5)
                        Assert.Empty(scr.Messages)
                    End Using
                End Sub)
            ' Checked after AsUser returns, once the screen run under user M52TX is closed.
            Assert.Null(Hin("M52TC", "HIN_NM"))
        End Sub

        <Fact>
        Public Sub F5_InTheDetailAddsANewCodeAndUpdatesKeepingFieldsItDoesNotShow()
            Using scr As M52Screen = Open()
                ' Without a saved setting in the ini the screen opens in the detail view.
                Assert.True(scr.Ctl(Of Panel)("pnlKobetu").Visible)
                ' An unknown code puts the detail in new mode (新規). After the save the code box
                ' clears for the next entry.
                scr.LoadDetail("M52TN")
                Assert.Equal("新規", scr.Ctl(Of Label)("lblMode").Text)
                scr.Type("txtNm1", "詳細で追加")
                scr.Type("txtRm", "詳細追加")
                scr.Type("txtSoukoCd", "M52TS1")
                scr.Press(Keys.F5)
                Assert.Empty(scr.Messages)
                Assert.Equal("詳細で追加", Hin("M52TN", "HIN_NM"))
                Assert.Equal(1, DataClassDb.Count("M53_SOUKO_HIN", "HIN_CD = 'M52TN' AND SOUKO_CD = 'M52TS1'"))
                Assert.Equal("0", LogFl("M52TN"))
                Assert.Equal("", scr.Ctl(Of Ctl_GcCdBox)("txtCd").Text)

                scr.LoadDetail("M52TA")
                Assert.Equal("修正", scr.Ctl(Of Label)("lblMode").Text)
                Assert.Equal("試験商品A", scr.Ctl(Of Ctl_GcColorText)("txtNm1").Text)
                Assert.Equal(100D, scr.Ctl(Of Ctl_GcColorNum)("txtHgenTnkNuki").Value.Value)
                ' F5 stays disabled after loading until a field is changed. Type sets Modified on
                ' the box, which is what enables it.
                Assert.False(scr.Ctl(Of Button)("btnF5").Enabled)
                scr.Type("txtNm1", "詳細で変更")
                Assert.True(scr.Ctl(Of Button)("btnF5").Enabled)
                scr.Press(Keys.F5)
                Assert.Empty(scr.Messages)
                Assert.Equal("詳細で変更", Hin("M52TA", "HIN_NM"))
                ' The detail save raises CNTER like the list save does, and keeps LEAD_TIME and
                ' TUKA_CD as they were.
                Assert.Equal(2, CInt(Hin("M52TA", "CNTER")))
                Assert.Equal(3, CInt(Hin("M52TA", "LEAD_TIME")))
                Assert.Equal("USD", Hin("M52TA", "TUKA_CD"))
                Assert.Equal("1,2", LogFl("M52TA"))
            End Using
        End Sub

        <Fact>
        Public Sub F6_DiscardsTheInputAfterAsking()
            Using scr As M52Screen = Open()
                scr.LoadDetail("M52TA")
                scr.Type("txtNm1", "取り消す名前")
                ' The No answer is queued before F6, so the first discard is refused and the typed
                ' name stays. The Yes answer then lets the second one clear the code and hide the
                ' detail body.
                scr.Answer(DialogResult.No)
                scr.Press(Keys.F6)
                Assert.Equal("取り消す名前", scr.Ctl(Of Ctl_GcColorText)("txtNm1").Text)
                scr.Answer(DialogResult.Yes)
                scr.Press(Keys.F6)
                Assert.Equal(New String() {"表示内容を破棄してよろしいですか？", "表示内容を破棄してよろしいですか？"}, scr.Messages.ToArray())
                Assert.Equal("", scr.Ctl(Of Ctl_GcCdBox)("txtCd").Text)
                Assert.False(scr.Ctl(Of Panel)("pnlKobetuBody").Visible)
                Assert.Equal("試験商品A", Hin("M52TA", "HIN_NM"))
            End Using
        End Sub

        <Fact>
        Public Sub F8_OpensTheRowOfTheListInTheDetailAndBack()
            Using scr As M52Screen = Open()
                SearchM52T(scr)
                ' F8 opens the detail for the row of the active cell, here M52TB. Its lot flag
                ' selects the lot radio, and its GENKA_HOU of 21 shows as ﾛｯﾄ原価.
                scr.OpenEditor(scr.RowOf("M52TB"), 4)
                scr.Press(Keys.F8)
                Assert.True(scr.Ctl(Of Panel)("pnlKobetu").Visible)
                Assert.Equal("M52TB", scr.Ctl(Of Ctl_GcCdBox)("txtCd").Text)
                Assert.Equal("試験商品B", scr.Ctl(Of Ctl_GcColorText)("txtNm1").Text)
                Assert.True(scr.Ctl(Of Ctl_ColorRadio)("radLotFl_Lot").Checked)
                Assert.Equal("ﾛｯﾄ原価", scr.Ctl(Of Ctl_GcColorCombo)("cboGenkaHou").Text)
                scr.Press(Keys.F8)
                Assert.True(scr.Ctl(Of Panel)("pnl1").Visible)
                Assert.False(scr.Ctl(Of Panel)("pnlKobetu").Visible)
            End Using
        End Sub

        <Fact>
        Public Sub F9_DeletesAProductNotInUseWithItsStockRows()
            ' A sales detail row that names M52TA makes it a product in use, which F9 must refuse
            ' to delete.
            Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, HIN_CD) VALUES (@KAISYA_CD, 952001, 1, 'M52TA')")
            ' An extra stock row for M52TB in M52TS2, which the delete must remove along with the
            ' product.
            Exec("INSERT INTO M53_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, CNTER) VALUES (@KAISYA_CD, 'M52TS2', 'M52TB', 0)")
            Using scr As M52Screen = Open()
                scr.LoadDetail("M52TA")
                scr.Press(Keys.F9)
                ' Messages(0) is the delete question and Messages(1) the refusal; M52TA is still
                ' there.
                Assert.Equal("表示中の商品を削除してもよろしいですか？", scr.Messages(0))
                Assert.StartsWith("この商品は使用されているため削除できません", scr.Messages(1))
                Assert.Equal("試験商品A", Hin("M52TA", "HIN_NM"))

                ' F6 clears the refused product before the next one is loaded.
                scr.Press(Keys.F6)
                scr.LoadDetail("M52TB")
                scr.Press(Keys.F9)
                ' A third message only (the question for M52TB) shows that the delete went through
                ' with no error.
                Assert.Equal(3, scr.Messages.Count)
                Assert.Null(Hin("M52TB", "HIN_NM"))
                Assert.Equal(0, DataClassDb.Count("M53_SOUKO_HIN", "HIN_CD = 'M52TB'"))
                Assert.Equal("3", LogFl("M52TB"))
            End Using
        End Sub

        <Fact>
        Public Sub F10_PrintsAndWritesTheListToExcelAndText()
            ' A GUID in the file name keeps runs apart. The .xlsx file shares its base name with
            ' the .csv file.
            Dim csv As String = Path.Combine(Path.GetTempPath(), "M52Tests_" & Guid.NewGuid().ToString("N") & ".csv")
            Dim xlsx As String = Path.ChangeExtension(csv, ".xlsx")
            ' Stays -1 if the preview never opens, so the page assert fails in that case.
            Dim pages As Integer = -1
            Using scr As M52Screen = Open()
                ' Dialog handlers are queued before F10 opens the dialog. The preview handler is
                ' queued before the first Jikkou, which prints to the preview.
                scr.OnDialog(Of FRM_M52_002)(
                    Sub(dlg)
                        M52Screen.DlgCtl(Of Ctl_GcCdBox)(dlg, "txtHinCdFr").Text = "M52TA"
                        M52Screen.DlgCtl(Of Ctl_GcCdBox)(dlg, "txtHinCdTo").Text = "M52TZ"
                        M52Screen.DlgCtl(Of Ctl_ColorCheck)(dlg, "chkSiyoOff").Checked = False
                        scr.OnDialog(Of FRM_COM01_Preview)(
                            Sub(pv)
                                ' The page label holds "current/total", and the part after the
                                ' slash is the total.
                                pages = CInt(M52Screen.DlgCtl(Of Label)(pv, "lblPage").Text.Split("/"c)(1))
                                pv.Close()
                            End Sub)
                        M52Screen.DlgCtl(Of Button)(dlg, "btnJikkou").PerformClick()
                        ' The same dialog then runs twice more, once per output kind, each with
                        ' its own file path.
                        M52Screen.DlgCtl(Of Ctl_ColorRadio)(dlg, "radExcel").Checked = True
                        M52Screen.DlgCtl(Of Ctl_GcColorText)(dlg, "txtFilePath").Text = xlsx
                        M52Screen.DlgCtl(Of Button)(dlg, "btnJikkou").PerformClick()
                        M52Screen.DlgCtl(Of Ctl_ColorRadio)(dlg, "radText").Checked = True
                        M52Screen.DlgCtl(Of Ctl_GcColorText)(dlg, "txtFilePath").Text = csv
                        M52Screen.DlgCtl(Of Button)(dlg, "btnJikkou").PerformClick()
                        dlg.Close()
                    End Sub)
                scr.Press(Keys.F10)
            End Using
            ' Finally deletes both temp files even when an assert fails.
            Try
                Assert.Equal(1, pages)
                Assert.True(File.Exists(xlsx))
                Dim lines() As String = File.ReadAllLines(csv, System.Text.Encoding.GetEncoding("shift_jis"))
                ' A header and two products: M52TC is in the code range M52TA to M52TZ but is left
                ' out because chkSiyoOff was unchecked.
                Assert.Equal(3, lines.Length)
                Assert.StartsWith("ｺｰﾄﾞ,品名,規格,", lines(0))
                ' After code and name come HIN_NM2, then HIN_RM (PutHin set it to the name), the
                ' unit and the warehouse short name.
                Assert.StartsWith("M52TA,試験商品A,規格,試験商品A,個,試験一,", lines(1))
                Assert.StartsWith("M52TB,", lines(2))
            Finally
                File.Delete(csv)
                File.Delete(xlsx)
            End Try
        End Sub

        <Fact>
        Public Sub F11_CopiesTheRowInTheListAndTheProductInTheDetail()
            Using scr As M52Screen = Open()
                SearchM52T(scr)
                scr.OpenEditor(scr.RowOf("M52TA"), 4)
                scr.Press(Keys.F11)
                ' The copy is placed before the blank last row, so it sits second from the end.
                Dim newRow As Integer = scr.Sheet.RowCount - 2
                Assert.Equal("試験商品A", scr.Cell(newRow, 4))
                Assert.Equal("", scr.Cell(newRow, 100))
                scr.EditCell(newRow, 3, "M52TK")
                scr.Press(Keys.F5)
                Assert.Equal("試験商品A", Hin("M52TK", "HIN_NM"))

                scr.Press(Keys.F8)
                scr.LoadDetail("M52TB")
                ' The copy dialog first offers the current code. OK with that code is refused with
                ' the already-registered message, and then the new code M52TJ is accepted.
                scr.OnDialog(Of FRM_M52_004)(
                    Sub(dlg)
                        Assert.Equal("M52TB", M52Screen.DlgCtl(Of Ctl_GcColorText)(dlg, "txtNewHinCd").Text)
                        M52Screen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                        M52Screen.DlgCtl(Of Ctl_GcColorText)(dlg, "txtNewHinCd").Text = "M52TJ"
                        M52Screen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                    End Sub)
                scr.Press(Keys.F11)
                Assert.StartsWith("指定されたｺｰﾄﾞは既に登録されています。", scr.Messages.Single())
                ' The copy is only staged in new mode. F5 is what writes it, with the lot flag and
                ' a history kind of 0 like any new product.
                Assert.Equal("M52TJ", scr.Ctl(Of Ctl_GcCdBox)("txtCd").Text)
                Assert.Equal("新規", scr.Ctl(Of Label)("lblMode").Text)
                scr.Press(Keys.F5)
                Assert.Equal("試験商品B", Hin("M52TJ", "HIN_NM"))
                Assert.Equal(1, CInt(Hin("M52TJ", "LOT_FL")))
                Assert.Equal("0", LogFl("M52TJ"))
            End Using
        End Sub

        <Fact>
        Public Sub SoukoTouroku_RegistersTheProductsInUseInTheWarehouse()
            ' Stays -1 if the dialog handler never runs.
            Dim listed As Integer = -1
            Using scr As M52Screen = Open()
                scr.OnDialog(Of FRM_FK19)(
                    Sub(dlg)
                        ' The code range covers all three products, but only two are listed
                        ' because M52TC is not in use.
                        M52Screen.DlgCtl(Of Ctl_GcCdBox)(dlg, "txtSoukoCd").Text = "M52TS2"
                        M52Screen.DlgCtl(Of Ctl_GcCdBox)(dlg, "txtHinCdFr").Text = "M52TA"
                        M52Screen.DlgCtl(Of Ctl_GcCdBox)(dlg, "txtHinCdTo").Text = "M52TZ"
                        M52Screen.DlgCtl(Of Button)(dlg, "btnHyoji").PerformClick()
                        listed = M52Screen.DlgCtl(Of CheckedListBox)(dlg, "lstHin").Items.Count
                        M52Screen.DlgCtl(Of Button)(dlg, "btnTouroku").PerformClick()
                        dlg.Close()
                    End Sub)
                scr.Ctl(Of Button)("btnSoukoTouroku").PerformClick()
                ' Pump lets the click's dialog and message run before the message is checked.
                scr.Pump()
                Assert.Equal("2件の商品を倉庫に登録しました。", scr.Messages.Single())
            End Using
            ' M52TC is not in use.
            Assert.Equal(2, listed)
            Assert.Equal(2, DataClassDb.Count("M53_SOUKO_HIN", "SOUKO_CD = 'M52TS2' AND HIN_CD IN ('M52TA', 'M52TB')"))
        End Sub

        <Fact>
        Public Sub LotColumn_SetsTheLotCostMethodsAndEnterGoesOnFromIt()
            Using scr As M52Screen = Open()
                SearchM52T(scr)
                Dim r As Integer = scr.RowOf("M52TA")
                ' OpenEditor returns the editor control of the cell. The test picks ﾛｯﾄ in it and
                ' presses Enter through KeyOn, so the KeyDown handlers run.
                Dim cbo As Ctl_GcColorCombo = CType(scr.OpenEditor(r, 16), Ctl_GcColorCombo)
                FK04_GetComboSelectIndex(cbo, "ﾛｯﾄ", True, -1, 1)
                scr.KeyOn(cbo, Keys.Enter)
                ' Choosing ﾛｯﾄ sets 21 in columns 52 and 54 of the row and moves the current
                ' column to 18.
                Assert.Equal("21", scr.Cell(r, 52))
                Assert.Equal("21", scr.Cell(r, 54))
                Assert.Equal(18, CInt(scr.Field("m_curCol")))
                ' The lot row offers only the lot cost method; a normal row every method but that one.
                Assert.Equal(New String() {"ﾛｯﾄ原価"}, CType(scr.OpenEditor(r, 55), Ctl_GcColorCombo).Items.Select(Function(i) i.Text).ToArray())
                Assert.DoesNotContain("ﾛｯﾄ原価", CType(scr.OpenEditor(scr.RowOf("M52TC"), 53), Ctl_GcColorCombo).Items.Select(Function(i) i.Text))
                ' Saving writes the lot choice as LOT_FL 1, with 21 for both cost methods.
                scr.Press(Keys.F5)
                Assert.Equal(1, CInt(Hin("M52TA", "LOT_FL")))
                Assert.Equal(21, CInt(Hin("M52TA", "TANA_HOU")))
                Assert.Equal(21, CInt(Hin("M52TA", "GENKA_HOU")))
            End Using
        End Sub

        <Fact>
        Public Sub Closing_AsksWithUnsavedInputAndKeepsTheViewInTheIni()
            ' An unsaved edit makes closing ask. The queued No keeps the form open with one
            ' question asked, and the next Close then disposes it.
            Using scr As M52Screen = Open()
                SearchM52T(scr)
                scr.EditCell(scr.RowOf("M52TA"), 4, "保存しない")
                scr.Answer(DialogResult.No)
                scr.Form.Close()
                scr.Pump()
                Assert.False(scr.Form.IsDisposed)
                Assert.Equal("終了してよろしいですか？", scr.Messages.Single())
                scr.Form.Close()
                scr.Pump()
                Assert.True(scr.Form.IsDisposed)
            End Using
            ' Closing without saving leaves the database unchanged.
            Assert.Equal("試験商品A", Hin("M52TA", "HIN_NM"))
            Dim val As String = ""
            ' Com05_IniGet returns 0 and SyokiGamen holds "0" after closing from the list view.
            ' The next Open reads it and starts in the list panel pnl1.
            Assert.Equal(0, Com05_IniGet(m_Ini, "FRM_M52_001", "SyokiGamen", val))
            Assert.Equal("0", val)
            ' The next start opens the list view.
            Using scr As M52Screen = Open()
                Assert.True(scr.Ctl(Of Panel)("pnl1").Visible)
            End Using
        End Sub

    End Class

End Namespace

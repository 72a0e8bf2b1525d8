Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.Masters
Imports M32Screen = MiteRio.Tests.Framework.MasterScreen(Of MiteRio.CustomerEntryForm)

Namespace M32

    ''' <summary>
    ''' 得意先登録 M32 on the stand-in database, driven through its keys and handlers: start and
    ''' detail load, F1 search, list and detail save (F5) with the checks and the lock on a row
    ''' changed by another, F6, F8, F9, F10 output, F11 copy, the closing-type dialog of column 27,
    ''' the column lookups, 予定確認 and closing with unsaved input. Rows: customers T32A (its own
    ''' billing customer, monthly on the 20th), T32B (billed to T32A), T32C (weekly); office T32,
    ''' staff T3201, collection methods T3201 (transfer) and T3202 (account debit); customers
    ''' added by the tests start with T32.
    ''' </summary>
    Public Class M32Tests
        Inherits MasterTestsBase

        ''' <summary>
        ''' Configures the scenarios shared with the supplier screen: table, column prefix, billing
        ''' column SEQSK_CD, control and dialog names, and grid columns. The numbers match the
        ''' checks here. The closing summary is in 27, the billing flag and code in 23 and 24, and
        ''' the closing day in 30. The staff short name is read from 19, next to staff column 18.
        ''' </summary>
        Private ReadOnly m_Cases As New PartnerMasterCases(Of CustomerEntryForm) With {
            .Open = AddressOf Open, .Pfx = "T32", .Tbl = "M32_TOKSK", .Head = "TOKSK", .OyaCol = "SEQSK_CD", .Nm = "得意先", .OyaNm = "請求先",
            .DetailPanel = "_detailPanel", .NewCdBox = "txtNewTokskCd", .ListDialog = "FRM_M32_002",
            .ColTanto = 18, .ColOyaFl = 23, .ColOyaCd = 24, .ColSime = 27, .ColSimeYmd1 = 30, .ColKaisyuCd1 = 31, .ColLast = 115}

        Public Sub New()
            MyBase.New("M32")
            ' PutToksk gives every seeded customer this office, which the detail view shows as
            ' 本社T.
            Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@KAISYA_CD, 'T32', N'本社T')")
            ' Staff T3201 is assigned to each seeded customer; its short name 田中 appears in the
            ' search grid.
            Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'T3201', N'田中一郎', N'田中', 1)")
            ' The two methods differ only in KAISYU_SYU_FL_1: 0 for T3201 and 1 for T3202. The
            ' detail save accepts an account-debit customer only with T3202.
            Exec("INSERT INTO M23_KAISYU (KAISYA_CD, KAISYU_CD, GYO_NO, KAISYU_NM, KAISYU_SYU_FL_1) VALUES " &
                 "(@KAISYA_CD, 'T3201', 1, N'翌月末振込', 0), (@KAISYA_CD, 'T3202', 1, N'口座振替', 1)")
            ' T32A has OYA_FL 1 and is its own billing customer. T32B bills to it, which locks
            ' T32B's closing in the grid and keeps T32A from dropping billing.
            PutToksk("T32A", "青山商事T", 1, "T32A", FKDef.genmSimeType.Tuki, 20)
            PutToksk("T32B", "井上工業T", 0, "T32A", FKDef.genmSimeType.Tuki, 20)
            ' The only customer with a weekly closing.
            PutToksk("T32C", "上田物産T", 1, "T32C", FKDef.genmSimeType.Syu, 95)
            ' One schedule row for T32A; when the schedule dialog is opened from T32B, it lists
            ' exactly this row.
            Exec("INSERT INTO R13_KAISYU_YOTEI (KAISYA_CD, SEQSK_CD, SIME_YMD, YOTEI_YMD, KAISYU_CD, YOTEI_KIN) VALUES " &
                 "(@KAISYA_CD, 'T32A', '20260120', '20260228', 'T3201', 125000)")
        End Sub

        ''' <summary>
        ''' LIKE 'T32%' also removes customers the tests add, such as T32D, and the history rows of
        ''' every save. The last delete removes the M30_KENGEN row of T32X, the user name the
        ''' delete-only test passes to AsUser.
        ''' </summary>
        Protected Overrides Sub Cleanup()
            For Each tbl As String In New String() {"M32_TOKSK", "MR32_TOKSK_LOG"}
                Exec("DELETE FROM " & tbl & " WHERE TOKSK_CD LIKE 'T32%' AND KAISYA_CD = @KAISYA_CD")
            Next
            Exec("DELETE FROM R13_KAISYU_YOTEI WHERE SEQSK_CD LIKE 'T32%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD = 'T32' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M29_TANTO WHERE TAN_CD = 'T3201' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M23_KAISYU WHERE KAISYU_CD LIKE 'T32%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M30_KENGEN WHERE TAN_CD = 'T32X' AND KAISYA_CD = @KAISYA_CD")
        End Sub

        ''' <summary>A customer of the tests (office T32, staff T3201, collection T3201, taxes per slip)</summary>
        Private Sub PutToksk(ByVal PI_Cd As String, ByVal PI_Nm As String, ByVal PI_OyaFl As Integer, ByVal PI_SeqskCd As String,
                             ByVal PI_SimeType As Integer, ByVal PI_SimeYmd1 As Integer)
            ' Parameters @p0 to @p5 take the trailing arguments in order. @p1 fills both TOKSK_NM1
            ' and TOKSK_RM, so a seeded customer's short name equals its name, as the closing test
            ' reads back for T32A.
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, TOKSK_KM, EIG_TNT_CD, JIGYOU_CD, OYA_FL, SEQSK_CD, " &
                 "SIME_TYPE, SIME_YMD1, KAISYU_CD1, TAX_PROC_FL, TKA_KAKE_RATE, NHN_PRN_FL, SEK_PRN_FL, SIYO_KBN, JIDO_HIKI_KOZA_FL, " &
                 "JIDO_KOZA_SYU, TUKA_CD, TRK_YMD, MNT_YMD, INPMAN, CNTER) VALUES (@KAISYA_CD, @p0, @p1, @p1, '', 'T3201', 'T32', @p2, @p3, " &
                 "@p4, @p5, 'T3201', 1, 100, 1, 1, 1, 1, 1, 'JPY', GETDATE(), GETDATE(), '9999', 0)",
                 PI_Cd, PI_Nm, PI_OyaFl, PI_SeqskCd, PI_SimeType, PI_SimeYmd1)
        End Sub

        Private Function Toksk(ByVal PI_Cd As String, ByVal PI_Col As String) As Object
            ' Reads one stored column of one customer; tests read TOKSK_CD and expect Nothing when
            ' the row is absent.
            Return m_Cases.Mst(PI_Cd, PI_Col)
        End Function

        ''' <summary>The customer registration screen (CustomerEntryForm, ini section FRM_M32_001); codes in column 2.</summary>
        Private Function Open() As M32Screen
            ' m_Ini is the ini file that the closing test reads back afterwards.
            Return New M32Screen("M32", m_Ini, 2)
        End Function

        <Fact>
        Public Sub StartsInTheDetailViewAndLoadsACustomerByItsCode()
            Using scr As M32Screen = Open()
                Assert.True(scr.Ctl(Of Panel)("_detailPanel").Visible)
                Assert.False(scr.Ctl(Of Panel)("pnlKobetuBody").Visible)

                scr.LoadDetail("T32B")
                Assert.Equal("修正", scr.Ctl(Of Label)("lblMode").Text)
                Assert.Equal("井上工業T", scr.Ctl(Of Control)("txtNm1").Text)
                ' T32B is not its own billing customer, so ParentCheck is off and the billing box
                ' shows T32A.
                Assert.False(scr.Ctl(Of CheckBox)("ParentCheck").Checked)
                Assert.Equal("T32A", scr.Ctl(Of Control)("BillingCustomerCodeBox").Text)
                ' A customer billed to another takes its closing from it and cannot change it.
                Assert.True(scr.Ctl(Of Ctl_GcColorCombo)("cboSimeYmd1").ReadOnly)
                Assert.False(scr.Ctl(Of RadioButton)("radSimeTuki").Enabled)
                Assert.Equal("本社T", scr.Ctl(Of Control)("_businessCombo").Text)
                PartnerMasterCases(Of CustomerEntryForm).ShowsTheStoredRow(scr)
            End Using
        End Sub

        <Fact>
        Public Sub F1SearchListsTheCustomersOfTheConditions()
            Using scr As M32Screen = Open()
                ' Returns T32A's row; its column 27 text joins the closing type, the day and the
                ' collection method.
                Dim rowA As Integer = m_Cases.SearchWithoutWeekly(scr)
                Assert.Equal("月締 締１=20日締め 回収方法:T3201", scr.Cell(rowA, 27))
                Assert.Equal("使用する", scr.Cell(rowA, 23))
                Assert.Equal("田中", scr.Cell(rowA, 19))
                ' Billing-dependent cells are open on a billing customer and shut on a customer billed to another.
                Assert.False(scr.Sheet.Cells(rowA, 27).Locked)
                Assert.True(scr.Sheet.Cells(scr.RowOf("T32B"), 27).Locked)
                Assert.False(scr.Sheet.Cells(scr.RowOf("T32B"), 24).Locked)
                ' The last grid row has no code: it is the row left for new input.
                Assert.Equal("", scr.Cell(scr.Sheet.RowCount - 1, 2))

                ' 税計算なし selects the customers without tax calculation.
                Exec("UPDATE M32_TOKSK SET TAX_PROC_FL = @p0 WHERE TOKSK_CD = 'T32B' AND KAISYA_CD = @KAISYA_CD", CInt(FKDef.genmTaxProcFl.Nasi))
                scr.Press(Keys.F1)
                Assert.Equal("税計算なし", scr.Cell(scr.RowOf("T32B"), 73))
                ' Unticking drops only the customers without tax calculation: T32B disappears
                ' while T32A stays.
                scr.Ctl(Of CheckBox)("chkFindTaxProcNasi").Checked = False
                scr.Press(Keys.F1)
                Assert.Equal(-1, scr.RowOf("T32B"))
                Assert.True(scr.RowOf("T32A") >= 0)
                Assert.Empty(scr.Messages)
            End Using
        End Sub

        <Fact>
        Public Sub F1SearchWritesTheTrimmedConditionBackOnTheScreensThread()
            m_Cases.SearchWritesTheTrimmedKeywordBackOnTheScreensThread()
        End Sub

        <Fact>
        Public Sub F5SavesTheListsAddedChangedAndDeletedRowsWithTheirHistory()
            m_Cases.ListSaveWritesTheRowsWithTheirHistory("月締 締１=20日締め 回収方法:T3201")
        End Sub

        <Fact>
        Public Sub F5WritesNothingWhenARowWasChangedByAnother()
            m_Cases.ListSaveWritesNothingWhenARowWasChangedByAnother(True)
        End Sub

        <Fact>
        Public Sub F5ChecksTheListRowsBeforeWriting()
            Using scr As M32Screen = Open()
                ' The helper returns row r with the name and code checks done; its code is changed
                ' here to a case-only variant of T32A.
                Dim r As Integer = m_Cases.ListSaveChecksNameAndCode(scr)

                ' A code differing only in letter case from a registered one is refused too.
                scr.EditCell(r, 2, "t32a")
                scr.Press(Keys.F5)
                Assert.Equal("大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません", scr.Messages.Last())

                ' A billing customer may not stop billing while another customer is billed to it.
                scr.Sheet.Cells(r, 1).Value = True
                ' T32A stops being a billing customer and points to T32C while T32B still bills to
                ' it; the refusal lists T32B with its name.
                scr.EditCell(scr.RowOf("T32A"), 23, "使用しない")
                scr.EditCell(scr.RowOf("T32A"), 24, "T32C")
                scr.Press(Keys.F5)
                Assert.StartsWith("この得意先は" & vbCrLf & "T32B 井上工業T", scr.Messages.Last())
                ' The two refusals here are the third and fourth messages, after the two the
                ' helper raises.
                Assert.Equal(4, scr.Messages.Count)
            End Using
            ' Neither save wrote anything: T32A keeps OYA_FL 1 and no t32a row exists.
            Assert.Equal(1, CInt(Toksk("T32A", "OYA_FL")))
            Assert.Null(Toksk("t32a", "TOKSK_CD"))
        End Sub

        <Fact>
        Public Sub AUserWhoMayDeleteButNotEditOrAddDeletesTheLastListedCustomer()
            ' AsUser runs the scenario as user T32X with right 9 on M32.
            AsUser("T32X", "M32", 9,
                Sub()
                    Using scr As M32Screen = Open()
                        m_Cases.Search(scr)
                        Dim c As Integer = scr.RowOf("T32C")
                        ' For this user the grid ends with T32C itself, not with the empty code
                        ' row an ordinary user gets.
                        Assert.Equal(c, scr.Sheet.RowCount - 1)
                        scr.TickDelete(c)
                        scr.Press(Keys.F5)
                        ' No message is raised: the deletion goes through without a question, and
                        ' the row is gone afterwards.
                        Assert.Empty(scr.Messages)
                    End Using
                End Sub)
            Assert.Null(Toksk("T32C", "TOKSK_CD"))
        End Sub

        <Fact>
        Public Sub F5AddsTheCustomerEnteredInTheDetailViewAfterItsChecks()
            Using scr As M32Screen = Open()
                ' The helper starts new customer T32D in the detail view with the name 江藤製作所T, as
                ' the reads below show.
                m_Cases.NewInTheDetail(scr)
                FK04_GetComboSelectIndex(scr.Ctl(Of Ctl_GcColorCombo)("cboSimeYmd1"), "25", True, 0, 1)

                ' No collection method was given for the first closing day, so the save stops
                ' here.
                scr.Press(Keys.F5)
                Assert.Equal("締日１の回収方法を指定してください", scr.Messages.Last())

                ' An account-debit customer needs a collection method of the kind 口振.
                scr.Ctl(Of Control)("txtKaisyuCd1").Text = "T3201"
                scr.Ctl(Of CheckBox)("AutoDebitRequiredCheck").Checked = True
                scr.Ctl(Of RadioButton)("radJidoHikiKozaFl_KozaCd").Checked = True
                scr.Ctl(Of Control)("BankAccountCodeBox").Text = "T32K"
                scr.Press(Keys.F5)
                Assert.Equal("振替依頼する得意先の場合、回収種別が「口振」の回収方法コードを指定してください", scr.Messages.Last())

                ' T3202 has KAISYU_SYU_FL_1 1, so the save goes through. No third message appears,
                ' and the code box is cleared for the next entry.
                scr.Ctl(Of Control)("txtKaisyuCd1").Text = "T3202"
                scr.Press(Keys.F5)
                Assert.Equal(2, scr.Messages.Count)
                Assert.Equal("", scr.Ctl(Of Control)("txtCd").Text)
            End Using

            Assert.Equal("江藤製作所T", Toksk("T32D", "TOKSK_RM"))
            ' The office combo starts at the first office, the one of the seed.
            Assert.Equal("001", Toksk("T32D", "JIGYOU_CD"))
            ' A new customer is stored as its own billing customer: OYA_FL 1 and SEQSK_CD T32D.
            Assert.Equal(1, CInt(Toksk("T32D", "OYA_FL")))
            Assert.Equal("T32D", Toksk("T32D", "SEQSK_CD"))
            Assert.Equal(25, CInt(Toksk("T32D", "SIME_YMD1")))
            Assert.Equal("T3202", Toksk("T32D", "KAISYU_CD1"))
            ' The account-debit check is stored as JIDO_HIKI_YOUHI 1, while JIDO_HIKI_KOZA_FL
            ' reads 0 after the KozaCd radio choice.
            Assert.Equal(1, CInt(Toksk("T32D", "JIDO_HIKI_YOUHI")))
            Assert.Equal(0, CInt(Toksk("T32D", "JIDO_HIKI_KOZA_FL")))
            Assert.Equal(100, CInt(Toksk("T32D", "TKA_KAKE_RATE")))
            Assert.Equal(CInt(FKDef.genmNhnPrnFl.Common), CInt(Toksk("T32D", "NHN_PRN_FL")))
            Assert.Equal(1, CInt(Toksk("T32D", "SIYO_KBN")))
            ' One history row per saved customer.
            Assert.Equal(1, Count("MR32_TOKSK_LOG", "TOKSK_CD = 'T32D'"))
        End Sub

        <Fact>
        Public Sub F6DiscardsTheListOnlyWhenConfirmed()
            m_Cases.DiscardsTheListOnlyWhenConfirmed()
        End Sub

        <Fact>
        Public Sub F8TogglesBetweenTheListAndTheCurrentRowsDetail()
            m_Cases.TogglesBetweenTheListAndTheCurrentRowsDetail()
        End Sub

        <Fact>
        Public Sub F9DeletesTheShownCustomerAfterConfirmation()
            m_Cases.DeletesTheShownRowAfterConfirmation()
        End Sub

        <Fact>
        Public Sub F10PrintsAndWritesTheCustomerListOfTheCodeRange()
            ' A GUID in the file name keeps repeated or parallel runs from sharing one file.
            Dim csv As String = Path.Combine(Path.GetTempPath(), "M32Tests_" & Guid.NewGuid().ToString("N") & ".csv")
            Using scr As M32Screen = Open()
                ' The script first clicks btnJikkou with the default output. It then switches to
                ' text output with the temp path and clicks again. The run ends with a single
                ' message naming the file.
                m_Cases.PrintsTheListOfTheCodeRange(scr,
                    Sub(dlg)
                        M32Screen.DlgCtl(Of Button)(dlg, "btnJikkou").PerformClick()
                        M32Screen.DlgCtl(Of RadioButton)(dlg, "radText").Checked = True
                        M32Screen.DlgCtl(Of Control)(dlg, "txtFilePath").Text = csv
                        M32Screen.DlgCtl(Of Button)(dlg, "btnJikkou").PerformClick()
                    End Sub)
                Assert.Equal(New String() {"出力しました：" & csv}, scr.Messages.ToArray())
                Assert.True(scr.Form.btnF10.Enabled)
            End Using

            ' The file is read as Shift_JIS and deleted before the asserts, so a failing check
            ' leaves no file behind.
            Dim lines() As String = File.ReadAllLines(csv, System.Text.Encoding.GetEncoding("shift_jis"))
            File.Delete(csv)
            ' Three lines, the third being T32B's: code and name first, then the billing code and
            ' closing, and the use state last.
            Assert.Equal(3, lines.Length)
            Assert.StartsWith("T32B,井上工業T,,井上工業T,", lines(2))
            Assert.EndsWith(",T32A,月締 20日,使用する", lines(2))
        End Sub

        <Fact>
        Public Sub F11CopiesTheListRowAndTheDetailToANewCode()
            m_Cases.CopiesTheListRowAndTheDetailToANewCode(True)
        End Sub

        <Fact>
        Public Sub ClosingTypeDialogOfColumn27WritesTheRowsClosingBack()
            Using scr As M32Screen = Open()
                m_Cases.Search(scr)
                Dim a As Integer = scr.RowOf("T32A")
                ' The handler is registered before the editor opens, because choosing item 1 in
                ' the column editor opens FRM_M32_003 from DropDownClosed.
                scr.OnDialog(Of FRM_M32_003)(
                    Sub(dlg)
                        Assert.Equal("20", M32Screen.DlgCtl(Of Control)(dlg, "cboSimeYmd1").Text)
                        Assert.Equal("T3201", M32Screen.DlgCtl(Of Control)(dlg, "txtKaisyuCd1").Text)
                        ' The dialog starts from the row's monthly closing on day 20 with T3201.
                        ' After the switch to weekly 93, the first OK is refused with the one
                        ' message asserted later, and the code is typed again.
                        M32Screen.DlgCtl(Of RadioButton)(dlg, "radSimeSyu").Checked = True
                        FK04_GetComboSelectIndex(M32Screen.DlgCtl(Of Ctl_GcColorCombo)(dlg, "cboSimeYmd1"), "93", True, 0, 1)
                        ' A weekly closing still needs its collection method.
                        M32Screen.DlgCtl(Of Button)(dlg, "btnOK").PerformClick()
                        M32Screen.DlgCtl(Of Control)(dlg, "txtKaisyuCd1").Text = "T3201"
                        M32Screen.DlgCtl(Of Button)(dlg, "btnOK").PerformClick()
                    End Sub)
                ' Opens the column 27 editor, the combo cboItiranCombo; choosing index 1 then
                ' brings up the dialog.
                scr.Run("ShowEditor", a, 27)
                Dim cbo As Ctl_GcColorCombo = scr.Ctl(Of Ctl_GcColorCombo)("cboItiranCombo")
                cbo.SelectedIndex = 1
                scr.Run("cboItiranCombo_DropDownClosed", cbo, EventArgs.Empty)

                Assert.Equal(New String() {"締日１の回収方法を指定してください"}, scr.Messages.ToArray())
                ' Column 26 takes the closing type 1 and column 30 the day 93; column 27 rebuilds
                ' its text from them.
                Assert.Equal("1", scr.Cell(a, 26))
                Assert.Equal("93", scr.Cell(a, 30))
                Assert.Equal("週締 93水曜締め 回収方法:T3201", scr.Cell(a, 27))
                Assert.Equal("1", scr.Cell(a, 0))
                ' The change enables F5, and the save stores SIME_TYPE 1 and SIME_YMD1 93.
                Assert.True(scr.Form.btnF5.Enabled)
                scr.Press(Keys.F5)
            End Using
            Assert.Equal(1, CInt(Toksk("T32A", "SIME_TYPE")))
            Assert.Equal(93, CInt(Toksk("T32A", "SIME_YMD1")))
        End Sub

        <Fact>
        Public Sub YoteiKakuninShowsTheBillingCustomersCollectionSchedule()
            Dim oya As String = Nothing
            Dim lines As Integer = -1
            Using scr As M32Screen = Open()
                scr.LoadDetail("T32B")
                ' The dialog handler is set before the click; Pump lets the dialog open, run the
                ' handler and close.
                scr.OnDialog(Of FRM_FK17)(
                    Sub(dlg)
                        ' T32B bills to T32A, so the dialog shows T32A's schedule, which is the
                        ' one seeded row.
                        oya = M32Screen.DlgCtl(Of Label)(dlg, "lblOyaCd").Text
                        lines = M32Screen.DlgCtl(Of DataGridView)(dlg, "dgvYotei").Rows.Count
                        dlg.Close()
                    End Sub)
                scr.Ctl(Of Button)("btnYoteiKakunin").PerformClick()
                scr.Pump()

                ' Without a billing customer there is nothing to show.
                scr.Ctl(Of Control)("BillingCustomerCodeBox").Text = ""
                scr.Ctl(Of Button)("btnYoteiKakunin").PerformClick()
                Assert.Equal(New String() {"請求先コードを指定してください"}, scr.Messages.ToArray())
            End Using
            Assert.Equal("T32A", oya)
            Assert.Equal(1, lines)
        End Sub

        <Fact>
        Public Sub ClosingAsksWhileInputIsUnsavedAndKeepsTheWindowInTheIni()
            Using scr As M32Screen = Open()
                scr.LoadDetail("T32A")
                Dim rm As Ctl_GcColorText = scr.Ctl(Of Ctl_GcColorText)("txtRm")
                rm.Text = "略名を変更"
                ' Setting Modified marks the text as user input, which enables F5 and makes
                ' closing ask first.
                rm.Modified = True
                Assert.True(scr.Form.btnF5.Enabled)

                ' Answering No keeps the form open after the question.
                scr.Answer(DialogResult.No)
                scr.Form.Close()
                scr.Pump()
                Assert.Equal("終了してよろしいですか？", scr.Messages.Last())
                Assert.False(scr.Form.IsDisposed)

                ' The second Close asks again, for two messages in all, and this time the form
                ' closes.
                scr.Form.Close()
                scr.Pump()
                Assert.Equal(2, scr.Messages.Count)
                Assert.True(scr.Form.IsDisposed)
            End Using
            ' Closing writes section FRM_M32_001 with SyokiGamen=1, the detail view the screen was
            ' closed in. The unsaved short name never reached the database.
            Dim ini As String = File.ReadAllText(m_Ini)
            Assert.Contains("[FRM_M32_001]", ini)
            Assert.Contains("SyokiGamen=1", ini)
            Assert.Equal("青山商事T", Toksk("T32A", "TOKSK_RM"))
        End Sub

    End Class

End Namespace

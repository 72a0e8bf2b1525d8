Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.Masters
Imports M42Screen = MiteRio.Tests.Framework.MasterScreen(Of MiteRio.FRM_M42_001)

Namespace M42

    ''' <summary>
    ''' 仕入先登録 M42 on the stand-in database, driven through its keys and handlers: start and
    ''' detail load, F1 search, list and detail save (F5) with the checks and the lock on a row
    ''' changed by another, F6, F8, F9, F10 output, F11 copy, the closing-type dialog of column 45,
    ''' the column lookups, 予定確認 and closing with unsaved input. Rows: suppliers T42A (its own
    ''' payee, monthly), T42B (pays through T42A), T42C (weekly); staff, classification, methods
    ''' and customer T4201; suppliers added by the tests start with T42.
    ''' </summary>
    Public Class M42Tests
        Inherits MasterTestsBase

        ''' <summary>
        ''' Same shared scenarios as the customer screen, set for suppliers. The payee column is
        ''' SIHSK_CD and the detail panel pnlKobetu. The closing summary is in 45, the closing day
        ''' in 48 and the method code in 49, with 99 as the last column.
        ''' </summary>
        Private ReadOnly m_Cases As New PartnerMasterCases(Of FRM_M42_001) With {
            .Open = AddressOf Open, .Pfx = "T42", .Tbl = "M42_SIRSK", .Head = "SIRSK", .OyaCol = "SIHSK_CD", .Nm = "仕入先", .OyaNm = "支払先",
            .DetailPanel = "pnlKobetu", .NewCdBox = "txtNewSirskCd", .ListDialog = "FRM_M42_002",
            .ColTanto = 35, .ColOyaFl = 42, .ColOyaCd = 43, .ColSime = 45, .ColSimeYmd1 = 48, .ColKaisyuCd1 = 49, .ColLast = 99}

        Public Sub New()
            MyBase.New("M42")
            ' Staff T4201 is assigned to every seeded supplier by PutSirsk.
            Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'T4201', N'田中一郎', N'田中', 1)")
            ' Classification T4201 of kind '1', written to SIRSK_BNR_CD1 of each seeded supplier.
            Exec("INSERT INTO M41_SIRSK_BNR (KAISYA_CD, SIRSK_BNR_KBN, SIRSK_BNR_CD, SIRSK_BNR_NM) VALUES (@KAISYA_CD, '1', 'T4201', N'試験分類')")
            ' Two methods, T4201 and T4202; their names 翌月末振込 and 手形 appear in the grid, the
            ' closing dialog and the schedule dialog.
            Exec("INSERT INTO M23_KAISYU (KAISYA_CD, KAISYU_CD, GYO_NO, KAISYU_NM) VALUES (@KAISYA_CD, 'T4201', 1, N'翌月末振込'), (@KAISYA_CD, 'T4202', 1, N'手形')")
            ' Customer T4201 with the short name 相殺商店; the column 72 lookup picks it as the offset
            ' customer.
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, SEQSK_CD, OYA_FL, SIYO_KBN) VALUES (@KAISYA_CD, 'T4201', N'相殺商店株式会社', N'相殺商店', 'T4201', 1, 1)")
            ' T42A is its own payee, T42B pays through it, and T42C is the only weekly supplier
            ' and uses method T4202.
            PutSirsk("T42A", "青山商事T", 1, "T42A", FKDef.genmSimeType.Tuki, 20, "T4201")
            PutSirsk("T42B", "井上工業T", 0, "T42A", FKDef.genmSimeType.Tuki, 20, "T4201")
            PutSirsk("T42C", "上田物産T", 1, "T42C", FKDef.genmSimeType.Syu, 95, "T4202")
        End Sub

        ''' <summary>
        ''' The deletes cover the T42 suppliers, their history, the schedule rows of T42 payees and
        ''' the seeded masters. They also remove customer T4201 and the M30_KENGEN row of user T42X.
        ''' </summary>
        Protected Overrides Sub Cleanup()
            For Each tbl As String In New String() {"M42_SIRSK", "MR42_SIRSK_LOG"}
                Exec("DELETE FROM " & tbl & " WHERE SIRSK_CD LIKE 'T42%' AND KAISYA_CD = @KAISYA_CD")
            Next
            Exec("DELETE FROM R23_KESAI_YOTEI WHERE SIHSK_CD LIKE 'T42%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M29_TANTO WHERE TAN_CD = 'T4201' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M41_SIRSK_BNR WHERE SIRSK_BNR_CD = 'T4201' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M23_KAISYU WHERE KAISYU_CD LIKE 'T42%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD = 'T4201' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M30_KENGEN WHERE TAN_CD = 'T42X' AND KAISYA_CD = @KAISYA_CD")
        End Sub

        ''' <summary>A supplier of the tests (staff T4201, classification T4201, taxes per slip, fee on their side)</summary>
        Private Sub PutSirsk(ByVal PI_Cd As String, ByVal PI_Nm As String, ByVal PI_OyaFl As Integer, ByVal PI_SihskCd As String,
                             ByVal PI_SimeType As Integer, ByVal PI_SimeYmd1 As Integer, ByVal PI_KaisyuCd1 As String)
            ' @p1 fills both SIRSK_NM1 and SIRSK_RM. FB_KOZA_SYU starts at 2 for every seeded
            ' supplier, and the FB check test sets T42A's value to 0 first.
            Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_RM, SIRSK_KM, EIG_TNT_CD, SIRSK_BNR_CD1, OYA_FL, SIHSK_CD, " &
                 "SIME_TYPE, SIME_YMD1, KAISYU_CD1, TAX_PROC_FL, TKA_SYURUI, TKA_KAKE_RATE, TESUURYO_FL, SIYO_KBN, FB_KOZA_SYU, FB_TAKO_FL, " &
                 "TRK_YMD, MNT_YMD, INPMAN, CNTER) VALUES (@KAISYA_CD, @p0, @p1, @p1, '', 'T4201', 'T4201', @p2, @p3, @p4, @p5, @p6, 1, 1, 100, 1, 1, 2, 2, " &
                 "GETDATE(), GETDATE(), '9999', 0)", PI_Cd, PI_Nm, PI_OyaFl, PI_SihskCd, PI_SimeType, PI_SimeYmd1, PI_KaisyuCd1)
        End Sub

        Private Function Sirsk(ByVal PI_Cd As String, ByVal PI_Col As String) As Object
            ' Returns Nothing when the supplier row is absent, which the delete check and the
            ' unsaved-row check rely on.
            Return m_Cases.Mst(PI_Cd, PI_Col)
        End Function

        ''' <summary>The supplier registration screen FRM_M42_001; codes in column 2.</summary>
        Private Function Open() As M42Screen
            ' Unlike the customer screen, this wrapper also receives ClearLists.
            Return New M42Screen("M42", m_Ini, 2, AddressOf ClearLists)
        End Function

        ''' <summary>The lists MakeSentakuList fills without clearing belong to the one screen of a run.</summary>
        Private Shared Sub ClearLists()
            ' The static fields are looked up by name in MDL_M42_Main. If the type or a field is
            ' renamed, GetType or GetField returns Nothing and this method throws, so the names
            ' must follow the module.
            Dim main As Type = GetType(MiteRio.FRM_M42_001).Assembly.GetType("MiteRio.MDL_M42_Main")
            For Each nm As String In New String() {"m_listSirskSyubetu", "m_listTaxProcFl", "m_listTaxHsuFl", "m_listKngHsuFL", "m_listTkaSyurui", "m_listTesuuryoFl"}
                ' Passing both Public and NonPublic finds the field whatever its access level;
                ' each field must hold an IList or the cast fails.
                CType(main.GetField(nm, Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(Nothing), IList).Clear()
            Next
        End Sub

        <Fact>
        Public Sub StartsInTheDetailViewAndLoadsASupplierByItsCode()
            Using scr As M42Screen = Open()
                Assert.True(scr.Ctl(Of Panel)("pnlKobetu").Visible)
                Assert.False(scr.Ctl(Of Panel)("pnlKobetuBody").Visible)

                scr.LoadDetail("T42B")
                Assert.Equal("修正", scr.Ctl(Of Label)("lblMode").Text)
                Assert.Equal("井上工業T", scr.Ctl(Of Control)("txtNm1").Text)
                ' T42B pays through T42A, so chkOyaFl is off and the payee box shows T42A.
                Assert.False(scr.Ctl(Of CheckBox)("chkOyaFl").Checked)
                Assert.Equal("T42A", scr.Ctl(Of Control)("txtSihskCd").Text)
                PartnerMasterCases(Of FRM_M42_001).ShowsTheStoredRow(scr)
            End Using
        End Sub

        <Fact>
        Public Sub F1SearchListsTheSuppliersOfTheConditions()
            Using scr As M42Screen = Open()
                Dim rowA As Integer = m_Cases.SearchWithoutWeekly(scr)
                ' The closing text names the method with 決済方法 here, against 回収方法 on the customer
                ' screen.
                Assert.Equal("月締 締１=20日締め 決済方法:T4201", scr.Cell(rowA, 45))
                Assert.Equal("使用する", scr.Cell(rowA, 42))
                ' As on the customer screen, the last row has an empty code.
                Assert.Equal("", scr.Cell(scr.Sheet.RowCount - 1, 2))
                Assert.Empty(scr.Messages)
            End Using
        End Sub

        <Fact>
        Public Sub F1SearchWritesTheTrimmedConditionBackOnTheScreensThread()
            m_Cases.SearchWritesTheTrimmedKeywordBackOnTheScreensThread()
        End Sub

        <Fact>
        Public Sub F5SavesTheListsAddedChangedAndDeletedRowsWithTheirHistory()
            m_Cases.ListSaveWritesTheRowsWithTheirHistory()
        End Sub

        <Fact>
        Public Sub F5WritesNothingWhenARowWasChangedByAnother()
            m_Cases.ListSaveWritesNothingWhenARowWasChangedByAnother()
        End Sub

        <Fact>
        Public Sub F5ChecksTheListRowsBeforeWriting()
            ' T42A starts without an FB account kind, so the FB check below has something to
            ' catch.
            Exec("UPDATE M42_SIRSK SET FB_KOZA_SYU = 0 WHERE SIRSK_CD = 'T42A' AND KAISYA_CD = @KAISYA_CD")
            Using scr As M42Screen = Open()
                Dim r As Integer = m_Cases.ListSaveChecksNameAndCode(scr)

                ' After this tick on row r the final save goes through, and still no T42N row
                ' exists.
                scr.Sheet.Cells(r, 1).Value = True
                Dim a As Integer = scr.RowOf("T42A")
                ' 作成する in column 80 turns on FB data for T42A. The loop fills columns 81 to 90
                ' except 89, the account kind.
                scr.EditCell(a, 80, "作成する")
                For Each cv As String() In {New String() {"81", "0001"}, New String() {"83", "ｷﾞﾝｺｳ"}, New String() {"84", "001"},
                                            New String() {"86", "ｼﾃﾝ"}, New String() {"87", "1234567"}, New String() {"90", "ｱｵﾔﾏｼﾖｳｼﾞ"}}
                    scr.EditCell(a, CInt(cv(0)), cv(1))
                Next
                ' The save stops at the missing account kind: this is the third message, and FB_FL
                ' is still 0 in the database.
                scr.Press(Keys.F5)
                Assert.Equal("FBデータを作成する場合は" & vbNewLine & "FB口座種別を指定してください", scr.Messages.Last())
                Assert.Equal(3, scr.Messages.Count)
                Assert.Equal(0, CInt(Sirsk("T42A", "FB_FL")))

                ' With 普通 in column 89 the save succeeds without a new message. It stores FB_FL 1,
                ' FB_KOZA_SYU 1 and the kana name.
                scr.EditCell(a, 89, "普通")
                scr.Press(Keys.F5)
                Assert.Equal(3, scr.Messages.Count)
            End Using

            Assert.Equal(1, CInt(Sirsk("T42A", "FB_FL")))
            Assert.Equal(1, CInt(Sirsk("T42A", "FB_KOZA_SYU")))
            Assert.Equal("ｱｵﾔﾏｼﾖｳｼﾞ", Sirsk("T42A", "FB_KOZA_KN"))
            Assert.Null(Sirsk("T42N", "SIRSK_CD"))
        End Sub

        <Fact>
        Public Sub F5KeepsTheScreenDisabledWhileTheSaveRuns()
            Using scr As M42Screen = Open()
                m_Cases.Search(scr)
                scr.EditCell(scr.RowOf("T42A"), 3, "青山商事T2")
                scr.Form.btnF5.PerformClick()
                ' Read right after the click returns and before Pump, while the save is still
                ' pending. Pump then lets the save finish, with no message raised.
                Dim enabledWhileSaving As Boolean = scr.Form.Enabled
                scr.Pump()
                Assert.False(enabledWhileSaving)
                Assert.Empty(scr.Messages)
            End Using
        End Sub

        <Fact>
        Public Sub AUserWhoMayDeleteButNotEditOrAddDeletesTheLastListedSupplier()
            AsUser("T42X", "M42", 9,
                Sub()
                    Using scr As M42Screen = Open()
                        m_Cases.Search(scr)
                        Dim c As Integer = scr.RowOf("T42C")
                        ' No empty row follows T42C for this user.
                        Assert.Equal(c, scr.Sheet.RowCount - 1)
                        ' The name cell is locked for this user.
                        Assert.True(scr.Sheet.Cells(c, 3).Locked)
                        scr.TickDelete(c)
                        scr.Press(Keys.F5)
                        Assert.Empty(scr.Messages)
                    End Using
                End Sub)
            Assert.Null(Sirsk("T42C", "SIRSK_CD"))
        End Sub

        <Fact>
        Public Sub F5AddsTheSupplierEnteredInTheDetailView()
            Using scr As M42Screen = Open()
                m_Cases.NewInTheDetail(scr)
                ' The method code is given before the save, so unlike the customer screen no
                ' message is raised.
                scr.Ctl(Of Control)("txtKaisyuCd1").Text = "T4201"
                FK04_GetComboSelectIndex(scr.Ctl(Of Ctl_GcColorCombo)("cboSimeYmd1"), "25", True, 0, 1)

                scr.Press(Keys.F5)
                Assert.Empty(scr.Messages)
                Assert.Equal("", scr.Ctl(Of Control)("txtCd").Text)
            End Using

            Assert.Equal("江藤製作所T", Sirsk("T42D", "SIRSK_RM"))
            Assert.Equal(1, CInt(Sirsk("T42D", "OYA_FL")))
            Assert.Equal("T42D", Sirsk("T42D", "SIHSK_CD"))
            Assert.Equal(25, CInt(Sirsk("T42D", "SIME_YMD1")))
            Assert.Equal("T4201", Sirsk("T42D", "KAISYU_CD1"))
            Assert.Equal(100, CInt(Sirsk("T42D", "TKA_KAKE_RATE")))
            Assert.Equal(1, CInt(Sirsk("T42D", "SIYO_KBN")))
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
        Public Sub F9DeletesTheShownSupplierAfterConfirmation()
            m_Cases.DeletesTheShownRowAfterConfirmation()
        End Sub

        <Fact>
        Public Sub F10PrintsTheSupplierListOfTheCodeRange()
            Using scr As M42Screen = Open()
                ' The script presses btnOutput; the helper returns the printed text, which
                ' includes T42A's 月締 20日.
                Dim text As String = m_Cases.PrintsTheListOfTheCodeRange(scr, Sub(dlg) M42Screen.DlgCtl(Of Button)(dlg, "btnOutput").PerformClick())
                Assert.Empty(scr.Messages)
                Assert.True(scr.Form.btnF10.Enabled)
                Assert.Contains("月締 20日", text)
            End Using
        End Sub

        <Fact>
        Public Sub F11CopiesTheListRowAndTheDetailToANewCode()
            m_Cases.CopiesTheListRowAndTheDetailToANewCode()
        End Sub

        <Fact>
        Public Sub Column45OpensTheClosingTypeDialogAndWritesItsChoice()
            Using scr As M42Screen = Open()
                m_Cases.Search(scr)
                Dim a As Integer = scr.RowOf("T42A")
                ' Opens the column 45 combo editor; its item 1 reads 変更、確認.
                scr.Run("ShowEditor", a, 45)
                Dim cbo As Ctl_GcColorCombo = scr.Ctl(Of Ctl_GcColorCombo)("cboItiranCombo")
                Assert.Equal("変更、確認", cbo.Items(1).Text)
                ' The handler is registered before index 1 is chosen; on this screen the dialog
                ' opens from cboItiranCombo_DropDownClose.
                scr.OnDialog(Of Form)(
                    Sub(dlg)
                        Assert.True(M42Screen.DlgCtl(Of RadioButton)(dlg, "radSimeTuki").Checked)
                        Assert.Equal("20", M42Screen.DlgCtl(Of Control)(dlg, "cboSimeYmd1").Text)
                        Assert.Equal("翌月末振込", M42Screen.DlgCtl(Of Label)(dlg, "lblKaisyuNm1").Text)
                        ' The dialog starts from the row: monthly, day 20, method name 翌月末振込.
                        ' CdCheck on the new code T4202 is the step that fills its name, which
                        ' then reaches column 50.
                        M42Screen.DlgCtl(Of RadioButton)(dlg, "radSimeSyu").Checked = True
                        FK04_GetComboSelectIndex(M42Screen.DlgCtl(Of Ctl_GcColorCombo)(dlg, "cboSimeYmd1"), "93", True, 0, 1)
                        Dim box As Ctl_GcCdBox = M42Screen.DlgCtl(Of Ctl_GcCdBox)(dlg, "txtKaisyuCd1")
                        box.Text = "T4202"
                        box.CdCheck()
                        M42Screen.DlgCtl(Of Button)(dlg, "btnOK").PerformClick()
                    End Sub)
                cbo.SelectedIndex = 1
                scr.Run("cboItiranCombo_DropDownClose", cbo, EventArgs.Empty)

                ' Column 44 gets the closing type 1, column 48 the day, and columns 49 and 50 the
                ' method code and name. Column 45 holds a summary built from them.
                Assert.Equal("1", scr.Cell(a, 44))
                Assert.Equal("93", scr.Cell(a, 48))
                Assert.Equal("T4202", scr.Cell(a, 49))
                Assert.Equal("手形", scr.Cell(a, 50))
                Assert.Equal("週締 93水曜締め 決済方法:T4202", scr.Cell(a, 45))
                Assert.True(scr.Form.btnF5.Enabled)
                scr.Press(Keys.F5)
                Assert.Empty(scr.Messages)
            End Using
            ' The save writes all three values to the supplier row.
            Assert.Equal(1, CInt(Sirsk("T42A", "SIME_TYPE")))
            Assert.Equal(93, CInt(Sirsk("T42A", "SIME_YMD1")))
            Assert.Equal("T4202", Sirsk("T42A", "KAISYU_CD1"))
        End Sub

        <Fact>
        Public Sub ColumnLookupsFillTheNameColumnNextToTheCode()
            Using scr As M42Screen = Open()
                m_Cases.Search(scr)
                Dim a As Integer = scr.RowOf("T42A")

                ' The offset customer picked in the lookup: its name goes next to the code (73), not over it.
                scr.Run("ShowEditor", a, 72)
                ' The editor box for column 72 targets the customer master.
                Dim box As Ctl_GcCdBox = scr.Ctl(Of Ctl_GcCdBox)("txtItiranMstCd")
                Assert.Equal(Ctl_GcCdBox.CdBoxMstType.Toksk, box.orgTargetMaster)
                box.Text = "T4201"
                box.CdCheck()
                ' SansyoSelected writes only the name into column 73; the code reaches column 72
                ' when HideEditor(True) commits the editor.
                scr.Run("txtItiranMstCd_SansyoSelected", box, "T4201")
                Assert.Equal("相殺商店", scr.Cell(a, 73))
                Assert.Equal("", scr.Cell(a, 72))
                scr.Run("HideEditor", True)
                Assert.Equal("T4201", scr.Cell(a, 72))
                Assert.Equal("相殺商店", scr.Cell(a, 73))

                ' A payee typed on T42C's row brings the payee's closing; using the row as its own payee puts its code back.
                Dim c As Integer = scr.RowOf("T42C")
                ' 使用しない clears column 43 so that a payee can be typed.
                scr.EditCell(c, 42, "使用しない")
                Assert.Equal("", scr.Cell(c, 43))
                scr.EditCell(c, 43, "T42A")
                ' T42A's closing replaces T42C's weekly one: type 0 in column 44 and T42A's
                ' summary text in column 45.
                Assert.Equal(0, CInt(scr.Sheet.Cells(c, 44).Value))
                Assert.Equal("月締 締１=20日締め 決済方法:T4201", scr.Cell(c, 45))
                scr.EditCell(c, 42, "使用する")
                ' 使用する makes the row its own payee again and puts T42C back in column 43.
                Assert.Equal("T42C", scr.Cell(c, 43))
            End Using
        End Sub

        <Fact>
        Public Sub YoteiKakuninShowsThePayeesPaymentSchedule()
            ' Two schedule rows for T42A; the row with the later SIME_YMD is inserted first.
            Exec("INSERT INTO R23_KESAI_YOTEI (KAISYA_CD, SIHSK_CD, SIME_YMD, YOTEI_YMD, KAISYU_CD, YOTEI_KIN) VALUES " &
                 "(@KAISYA_CD, 'T42A', '20261120', '20261231', 'T4201', 125000), (@KAISYA_CD, 'T42A', '20261020', '20261130', 'T4202', 98000)")
            Dim lines As New List(Of String)
            Using scr As M42Screen = Open()
                scr.LoadDetail("T42B")
                scr.OnDialog(Of FRM_FK17)(
                    Sub(dlg)
                        lines.Add(M42Screen.DlgCtl(Of Label)(dlg, "lblOyaCd").Text & " " & M42Screen.DlgCtl(Of Label)(dlg, "lblOyaNm").Text)
                        For Each row As DataGridViewRow In M42Screen.DlgCtl(Of DataGridView)(dlg, "dgvYotei").Rows
                            lines.Add(String.Join(",", row.Cells.Cast(Of DataGridViewCell)().Select(Function(cl) CStr(cl.Value))))
                        Next
                        dlg.Close()
                    End Sub)
                scr.Ctl(Of Button)("btnYoteiKakunin").PerformClick()
                scr.Pump()
                Assert.Empty(scr.Messages)
            End Using
            ' Rows come back sorted by SIME_YMD with the T4202 row first. Each shows the method
            ' name after its code and the amount with a thousands separator.
            Assert.Equal(New String() {"T42A 青山商事T", "2026/10/20,2026/11/30,T4202 手形,98,000", "2026/11/20,2026/12/31,T4201 翌月末振込,125,000"}, lines.ToArray())

            ' Given a supplier's own code, the dialog shows its payee's schedule.
            Using dlg As New FRM_FK17(False, "T42B", False)
                dlg.Show()
                Application.DoEvents()
                Assert.Equal("T42A", M42Screen.DlgCtl(Of Label)(dlg, "lblOyaCd").Text)
                Assert.Equal(2, M42Screen.DlgCtl(Of DataGridView)(dlg, "dgvYotei").Rows.Count)
            End Using
        End Sub

        <Fact>
        Public Sub ClosingAsksWhileUnsavedAndTheIniKeepsTheView()
            Using scr As M42Screen = Open()
                ' F8 switches to the list view and the width is changed; with nothing modified,
                ' F12 closes without a question.
                scr.Press(Keys.F8)
                scr.Form.Width = 1100
                scr.Press(Keys.F12)
                Assert.Empty(scr.Messages)
                Assert.True(scr.Form.IsDisposed)
            End Using
            Dim ini As String = File.ReadAllText(m_Ini)
            ' SyokiGamen=0 records the list view the screen was closed in, and GamenWidth records
            ' the width.
            Assert.Contains("SyokiGamen=0", ini)
            Assert.Contains("GamenWidth=1100", ini)

            Using scr As M42Screen = Open()
                ' The reopened screen starts in the list view (pnl1) at the saved width.
                Assert.True(scr.Ctl(Of Panel)("pnl1").Visible)
                Assert.Equal(1100, scr.Form.Width)
                ' F8 returns to the detail view so that a row can be loaded and changed.
                scr.Press(Keys.F8)
                scr.LoadDetail("T42A")
                Dim nm2 As Ctl_GcColorText = scr.Ctl(Of Ctl_GcColorText)("txtNm2")
                nm2.Text = "未登録"
                nm2.Modified = True
                Assert.True(scr.Form.btnF5.Enabled)

                ' The first F12 asks and No keeps the form open; the second F12 asks again and
                ' closes it.
                scr.Answer(DialogResult.No)
                scr.Press(Keys.F12)
                Assert.Equal("終了してよろしいですか？", scr.Messages.Last())
                Assert.False(scr.Form.IsDisposed)

                scr.Press(Keys.F12)
                Assert.Equal(2, scr.Messages.Count)
                Assert.True(scr.Form.IsDisposed)
            End Using
            ' The screen was closed in the detail view, so SyokiGamen=1. The changed name was
            ' never saved, so SIRSK_NM2 stays empty.
            Assert.Contains("SyokiGamen=1", File.ReadAllText(m_Ini))
            Assert.Equal("", Sirsk("T42A", "SIRSK_NM2"))
        End Sub

    End Class

End Namespace

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace MR32

    ''' <summary>
    ''' The three change-history inquiries FkHb_MR32 得意先履歴照会, FkHb_MR42 仕入先履歴照会 and
    ''' FkHb_MR52 商品履歴照会, each driven through its own screen on history rows of its log table:
    ''' code TR3xA of each master added (2024/01/10 by 9999), changed by staff TR01 on 2024/02/01
    ''' (name 旧名→新名, the partner set; the before-image holds a value changed outside the
    ''' registration screen since the add), deleted on 2024/03/05; code TR3xB added on 2024/04/01
    ''' and still in its master (TR32B also names the customer partner, TR42B the supplier one).
    ''' </summary>
    Public Class MasterHistoryTests
        Implements IDisposable

        ''' <summary>One of the three programs: its screen, its log and master, its own columns</summary>
        Public NotInheritable Class Program
            ''' <summary>
            ''' A is the code whose history holds an add, one change and a delete, and B is the code
            ''' with only an add. NmCol, OutCol and PartnerCol are the three data columns the log
            ''' rows fill. PartnerCd and PartnerRm are the code the change sets and the short name
            ''' the grid shows after it in brackets.
            ''' </summary>
            Public PgId, LogTbl, CdCol, A, B, NmCol, OutCol, PartnerCol, PartnerCd, PartnerRm As String
            ''' <summary>
            ''' A factory rather than a form, so each Open builds a fresh screen.
            ''' </summary>
            Public NewForm As Func(Of FRM_COM01_001)
            Public Overrides Function ToString() As String
                Return PgId
            End Function
        End Class

        ''' <summary>
        ''' MR32's change points to the supplier TR42B and MR42's to the customer TR32B, so every
        ''' partner code names a master row the constructor inserts. MR52 uses TANI_NM where the
        ''' other two use TELNO as the column changed outside the screen.
        ''' </summary>
        Private Shared ReadOnly MR32 As New Program With {.PgId = "MR32", .NewForm = Function() New MiteRio.FRM_MR32_001(), .LogTbl = "MR32_TOKSK_LOG",
            .CdCol = "TOKSK_CD", .A = "TR32A", .B = "TR32B", .NmCol = "TOKSK_NM1", .OutCol = "TELNO", .PartnerCol = "SOUSAI_SIRSK_CD", .PartnerCd = "TR42B", .PartnerRm = "試験仕入先"}
        Private Shared ReadOnly MR42 As New Program With {.PgId = "MR42", .NewForm = Function() New MiteRio.FRM_MR42_001(), .LogTbl = "MR42_SIRSK_LOG",
            .CdCol = "SIRSK_CD", .A = "TR42A", .B = "TR42B", .NmCol = "SIRSK_NM1", .OutCol = "TELNO", .PartnerCol = "SOUSAI_TOKSK_CD", .PartnerCd = "TR32B", .PartnerRm = "試験得意先"}
        Private Shared ReadOnly MR52 As New Program With {.PgId = "MR52", .NewForm = Function() New MiteRio.FRM_MR52_001(), .LogTbl = "MR52_HIN_LOG",
            .CdCol = "HIN_CD", .A = "TR52A", .B = "TR52B", .NmCol = "HIN_NM", .OutCol = "TANI_NM", .PartnerCol = "SIRSK_CD", .PartnerCd = "TR42B", .PartnerRm = "試験仕入先"}
        ''' <summary>
        ''' The tests loop over this order. The lookup test takes the first entry that is not the
        ''' current program as the other master.
        ''' </summary>
        Private Shared ReadOnly All() As Program = {MR32, MR42, MR52}

        ''' <summary>
        ''' A fixed path, deleted before and after each test, so the window test starts with no
        ''' saved bounds or widths.
        ''' </summary>
        Private ReadOnly m_Ini As String = Path.Combine(Path.GetTempPath(), "MasterHistoryTests.ini")
        ''' <summary>
        ''' These globals are read before the constructor changes them, and Dispose puts them back.
        ''' </summary>
        Private ReadOnly m_PgIdOld As String = FK01.gstrPgID
        Private ReadOnly m_IniOld As String = FK01.gstrMyPgIniFullPath
        Private ReadOnly m_TanmatuOld As String = FK01.gstrTanmatu

        Public Sub New()
            ' Cleanup runs before the inserts, so rows left by an interrupted run cannot collide
            ' with the new ones.
            StartSession()
            FK01.gstrMyPgIniFullPath = m_Ini
            FK01.gstrTanmatu = "TMR3"
            File.Delete(m_Ini)
            Cleanup()
            ' TR01 is the staff the after-image names; the change test expects its name 試験担当 on
            ' screen.
            Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, SIYO_KBN) VALUES (@KAISYA_CD, 'TR01', N'試験担当', 1)")
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TR32B', N'試験得意先', N'試験得意先', 1)")
            Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TR42B', N'試験仕入先', N'試験仕入先', 1)")
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TR52B', N'試験商品', N'試験商品', 1)")
            ' Each program gets five log rows, but A shows as three entries (add, change, delete)
            ' because the before-image and after-image form one change. That is why A's counter
            ' reads "  3/  3" while B's reads "  1/  1".
            For Each p As Program In All
                PutLog(p, p.A, MstDef.defLogFl.Add, 0, 0, "旧名", "1", "", "2024-01-10 09:00:00", "9999")
                ' The before-image holds OutCol "2" where the add held "1", which stands for a
                ' value changed outside the screen. It also carries the add's time and 9999, which
                ' the screen shows once the after-image is gone.
                PutLog(p, p.A, MstDef.defLogFl.UpdBefore, 1, 0, "旧名", "2", "", "2024-01-10 09:00:00", "9999")
                ' Name and partner differ from the before-image; the change test expects these in
                ' red in the after column.
                PutLog(p, p.A, MstDef.defLogFl.UpdAfter, 1, 1, "新名", "2", p.PartnerCd, "2024-02-01 10:30:00", "TR01")
                ' The delete repeats the after-image values, so comparing it with the change finds
                ' nothing moved outside.
                PutLog(p, p.A, MstDef.defLogFl.Del, 1, 1, "新名", "2", p.PartnerCd, "2024-03-05 17:45:00", "9999")
                ' B has an empty OutCol and partner; a single entry leaves both step buttons
                ' disabled.
                PutLog(p, p.B, MstDef.defLogFl.Add, 0, 0, "別名", "", "", "2024-04-01 08:00:00", "9999")
            Next
        End Sub

        ''' <summary>
        ''' Undoes the constructor in reverse: the rows, the settings file, then the three globals.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            File.Delete(m_Ini)
            FK01.gstrPgID = m_PgIdOld
            FK01.gstrMyPgIniFullPath = m_IniOld
            FK01.gstrTanmatu = m_TanmatuOld
        End Sub

        ''' <summary>
        ''' Shared so both the constructor and Dispose can call it. LIKE 'TR%' removes every test
        ''' code's log rows, so the A and B rows of all three programs go in one pass per log table.
        ''' </summary>
        Private Shared Sub Cleanup()
            For Each p As Program In All
                Exec("DELETE FROM " & p.LogTbl & " WHERE " & p.CdCol & " LIKE 'TR%' AND KAISYA_CD = @KAISYA_CD")
            Next
            Exec("DELETE FROM M29_TANTO WHERE TAN_CD = 'TR01' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD = 'TR32B' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD = 'TR42B' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M52_HIN WHERE HIN_CD = 'TR52B' AND KAISYA_CD = @KAISYA_CD")
            ' This deletes any row kept under the terminal id TMR3 that the constructor sets.
            Exec("DELETE FROM C14_ACTIVE_PG WHERE TANID = 'TMR3' AND KAISYA_CD = @KAISYA_CD")
        End Sub

        Private Shared Sub PutLog(ByVal p As Program, ByVal cd As String, ByVal logFl As MstDef.defLogFl, ByVal newCnter As Integer, ByVal cnter As Integer,
                                  ByVal nm As String, ByVal outVal As String, ByVal partner As String, ByVal mntYmd As String, ByVal inpman As String)
            ' The column list comes from the Program, so one insert serves all three log tables.
            ' The flag is stored as its integer, and the time is parsed with the invariant culture
            ' so the text reads the same on any machine.
            Exec("INSERT INTO " & p.LogTbl & " (KAISYA_CD, " & p.CdCol & ", LOG_FL, NEW_CNTER, CNTER, " & p.NmCol & ", " & p.OutCol & ", " & p.PartnerCol &
                 ", MNT_YMD, INPMAN) VALUES (@KAISYA_CD, @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
                 cd, CInt(logFl), newCnter, cnter, nm, outVal, partner, Date.Parse(mntYmd, Globalization.CultureInfo.InvariantCulture), inpman)
        End Sub

        Private Shared Function Open(ByVal p As Program) As ReportScreen
            ' The id is set before the form is built, so the screen is created as this program.
            FK01.gstrPgID = p.PgId
            Return New ReportScreen(p.NewForm)
        End Function

        Private Shared Function Sheet(ByVal scr As ReportScreen) As SheetView
            Return scr.Ctl(Of FpSpread)("spd1").ActiveSheet
        End Function

        ''' <summary>The grid row of a field (its name is in the hidden column 0)</summary>
        Private Shared Function FieldRow(ByVal scr As ReportScreen, ByVal fld As String) As Integer
            ' Fields are found by the name in column 0, because row order differs per program.
            Dim sh As SheetView = Sheet(scr)
            For r As Integer = 0 To sh.RowCount - 1
                If sh.Cells(r, 0).Text = fld Then Return r
            Next
            ' This throws rather than returning -1, so a missing field fails with its name instead
            ' of reading a wrong row.
            Throw New InvalidOperationException("no row " & fld)
        End Function

        Private Shared Function Txt(ByVal scr As ReportScreen, ByVal name As String) As String
            Return scr.Ctl(Of Control)(name).Text
        End Function

        ''' <summary>Types the code and presses Enter in the code box</summary>
        Private Shared Sub EnterCode(ByVal scr As ReportScreen, ByVal cd As String)
            Dim box As Ctl_GcCdBox = scr.Ctl(Of Ctl_GcCdBox)("txtCd")
            box.Text = cd
            ' Setting Text raises no key event, so the form's private Enter handler is invoked by
            ' reflection. If the handler were renamed, GetMethod returns Nothing and Invoke
            ' throws.
            scr.Form.GetType().GetMethod("txtCd_KeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(scr.Form, New Object() {box, New KeyEventArgs(Keys.Enter)})
            ' Pumped before returning, so the checks see the screen after the handler's work.
            scr.Pump()
        End Sub

        Private Shared Sub Click(ByVal scr As ReportScreen, ByVal name As String)
            scr.Ctl(Of Button)(name).PerformClick()
            scr.Pump()
        End Sub

        <Fact>
        Public Sub ACodeShowsItsNewestEntryByEnterOrHyoji_OrTellsThereIsNoHistory()
            For Each p As Program In All
                Using scr As ReportScreen = Open(p)
                    EnterCode(scr, p.A)
                    Assert.True(scr.Ctl(Of FpSpread)("spd1").Visible, p.PgId)
                    ' The input man 9999 appears as 管理者 rather than a staff name.
                    Assert.Equal({"削除", "  3/  3", "管理者", "2024/03/05 17:45:00"},
                                 {Txt(scr, "lblLogFl"), Txt(scr, "lblCounter"), Txt(scr, "lblInpman"), Txt(scr, "txtUpdTime")})
                    Assert.Equal("削除内容", Sheet(scr).Columns(2).Label)
                    Assert.False(Sheet(scr).Columns(3).Visible)
                    Assert.Equal("新名", Sheet(scr).Cells(FieldRow(scr, p.NmCol), 2).Text)
                    Assert.Equal(p.A, Sheet(scr).Cells(FieldRow(scr, p.CdCol), 2).Text)

                    ' Only the text is set here; btnHyoji reads the code itself, without the Enter
                    ' handler.
                    scr.Ctl(Of Ctl_GcCdBox)("txtCd").Text = p.B
                    Click(scr, "btnHyoji")
                    Assert.Equal({"新規", "  1/  1", "2024/04/01 08:00:00"}, {Txt(scr, "lblLogFl"), Txt(scr, "lblCounter"), Txt(scr, "txtUpdTime")})
                    Assert.Equal("別名", Sheet(scr).Cells(FieldRow(scr, p.NmCol), 2).Text)
                    ' VB's Or on Booleans evaluates both sides, so both buttons must be disabled.
                    Assert.False(scr.Ctl(Of Button)("btnPrev").Enabled Or scr.Ctl(Of Button)("btnAfter").Enabled)

                    ' TRNONE matches the cleanup pattern but has no log rows.
                    EnterCode(scr, "TRNONE")
                    Assert.Equal({"変更履歴はありませんでした"}, scr.Messages.ToArray())
                    Assert.False(scr.Ctl(Of FpSpread)("spd1").Visible)
                    Assert.Equal("", Txt(scr, "lblLogFl"))
                End Using
            Next
        End Sub

        <Fact>
        Public Sub HyojiWithNoCodeOpensTheMasterLookupAndShowsThePickedCode()
            For Each p As Program In All
                Using scr As ReportScreen = Open(p)
                    Dim listed As New List(Of String)
                    ' The handler is registered before the click, so it runs when the lookup opens
                    ' inside btnHyoji.
                    scr.OnDialog(Of FRM_COM_MstSansyo)(
                        Sub(dlg)
                            ReportScreen.DlgCtl(Of TextBox)(dlg, "txtJoken").Text = "TR"
                            ReportScreen.DlgCtl(Of Button)(dlg, "btnSearch").PerformClick()
                            Dim grid As DataGridView = ReportScreen.DlgCtl(Of DataGridView)(dlg, "dgvList")
                            listed.AddRange(grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
                            ' First throws if B was not listed, which fails the test inside the
                            ' dialog.
                            grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = p.B).Cells(0)
                            ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                        End Sub)
                    Click(scr, "btnHyoji")
                    ' The lookup lists the program's own master: the other masters' test codes are not in it.
                    Assert.Contains(p.B, listed)
                    ' For MR32 this is TR42B; for the other two it is TR32B.
                    Assert.DoesNotContain(All.First(Function(o) o IsNot p).B, listed)
                    Assert.Equal(p.B, Txt(scr, "txtCd"))
                    Assert.Equal({"新規", "  1/  1"}, {Txt(scr, "lblLogFl"), Txt(scr, "lblCounter")})
                    Assert.Empty(scr.Messages)
                End Using
            Next
        End Sub

        <Fact>
        Public Sub PrevAndNextStepThroughTheEntriesWithTheChangesHighlighted()
            For Each p As Program In All
                Using scr As ReportScreen = Open(p)
                    EnterCode(scr, p.A)
                    ' The newest entry is the delete, so there is nothing after it.
                    Assert.False(scr.Ctl(Of Button)("btnAfter").Enabled)

                    Click(scr, "btnPrev")
                    Dim sh As SheetView = Sheet(scr)
                    Dim nm As Integer = FieldRow(scr, p.NmCol), outRow As Integer = FieldRow(scr, p.OutCol), partner As Integer = FieldRow(scr, p.PartnerCol)
                    ' The change: who and when from its after-image, before and after side by side.
                    Assert.Equal({"変更", "  2/  3", "試験担当", "2024/02/01 10:30:00"},
                                 {Txt(scr, "lblLogFl"), Txt(scr, "lblCounter"), Txt(scr, "lblInpman"), Txt(scr, "txtUpdTime")})
                    Assert.Equal("変更前", sh.Columns(2).Label)
                    Assert.True(sh.Columns(3).Visible)
                    ' Column 2 holds the before values and column 3 the after values.
                    Assert.Equal({"旧名", "新名"}, {sh.Cells(nm, 2).Text, sh.Cells(nm, 3).Text})
                    ' Red: changed by this entry; blue: changed outside since the entry before.
                    Assert.Equal({Color.Red, Color.MistyRose}, {sh.Cells(nm, 3).ForeColor, sh.Cells(nm, 3).BackColor})
                    ' OutCol went from "1" at the add to "2" in the before-image, so it is marked
                    ' blue in the before column.
                    Assert.Equal({Color.Blue, Color.LightCyan}, {sh.Cells(outRow, 2).ForeColor, sh.Cells(outRow, 2).BackColor})
                    Assert.Equal({Color.Black, Color.Black}, {sh.Cells(nm, 2).ForeColor, sh.Cells(outRow, 3).ForeColor})
                    Assert.Equal(p.PartnerCd & " (" & p.PartnerRm & ")", sh.Cells(partner, 3).Text)

                    Click(scr, "btnPrev")
                    ' The add is entry 1 of 3 and has no after column; nothing is compared, so
                    ' OutCol is black.
                    Assert.Equal({"新規", "  1/  3", "旧名"}, {Txt(scr, "lblLogFl"), Txt(scr, "lblCounter"), sh.Cells(nm, 2).Text})
                    Assert.False(sh.Columns(3).Visible)
                    Assert.Equal(Color.Black, sh.Cells(outRow, 2).ForeColor)
                    Assert.False(scr.Ctl(Of Button)("btnPrev").Enabled)

                    Click(scr, "btnAfter")
                    ' Two steps from entry 1 reach entry 3.
                    Click(scr, "btnAfter")
                    ' The delete compared with the state the change left: nothing moved outside.
                    Assert.Equal({"削除", "  3/  3"}, {Txt(scr, "lblLogFl"), Txt(scr, "lblCounter")})
                    ' The delete's OutCol "2" equals the after-image's, so it stays black.
                    Assert.Equal(Color.Black, sh.Cells(outRow, 2).ForeColor)
                    Assert.Empty(scr.Messages)
                End Using
            Next
        End Sub

        <Fact>
        Public Sub AChangeWhoseAfterImageIsMissingShowsWhoAndWhenOfItsOwnEntry()
            For Each p As Program In All
                ' Removed before Open, so the screen reads a log without the after-image. xUnit
                ' builds a new instance per test, so the next test's constructor inserts it again.
                Exec("DELETE FROM " & p.LogTbl & " WHERE " & p.CdCol & " = @p0 AND LOG_FL = @p1 AND KAISYA_CD = @KAISYA_CD", p.A, CInt(MstDef.defLogFl.UpdAfter))
                Using scr As ReportScreen = Open(p)
                    EnterCode(scr, p.A)
                    Click(scr, "btnPrev")
                    Assert.Empty(scr.Messages)
                    ' The counter is still "  2/  3": the change entry stands on its before-image,
                    ' whose time and input man are the add's.
                    Assert.Equal({"変更", "  2/  3", "管理者", "2024/01/10 09:00:00"},
                                 {Txt(scr, "lblLogFl"), Txt(scr, "lblCounter"), Txt(scr, "lblInpman"), Txt(scr, "txtUpdTime")})
                    ' VB's And evaluates both sides; the middle entry keeps both directions open.
                    Assert.True(scr.Ctl(Of Button)("btnPrev").Enabled And scr.Ctl(Of Button)("btnAfter").Enabled)
                End Using
            Next
        End Sub

        <Fact>
        Public Sub TheWindowAndTheThreeColumnWidthsComeBackWhereTheyWereClosed()
            For Each p As Program In All
                Using scr As ReportScreen = Open(p)
                    scr.Form.SetBounds(40, 30, 900, 650)
                    Dim cols As Column() = {Sheet(scr).Columns(2), Sheet(scr).Columns(3), Sheet(scr).Columns(4)}
                    ' Distinct widths, so values swapped between the columns would fail.
                    cols(0).Width = 111 : cols(1).Width = 122 : cols(2).Width = 133
                    ' The form is closed explicitly, and the same program's next screen must show
                    ' what it had when closed.
                    scr.Form.Close()
                End Using
                Using scr As ReportScreen = Open(p)
                    Assert.Equal(New Rectangle(40, 30, 900, 650), scr.Form.Bounds)
                    ' Width is a Single, so CInt turns the widths into integers for the
                    ' comparison.
                    Assert.Equal({111, 122, 133}, {Sheet(scr).Columns(2).Width, Sheet(scr).Columns(3).Width, Sheet(scr).Columns(4).Width}.Select(Function(w) CInt(w)).ToArray())
                End Using
            Next
        End Sub

    End Class

End Namespace

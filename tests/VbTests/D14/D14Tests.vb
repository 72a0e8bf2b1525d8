Imports System.IO
Imports System.Windows.Forms
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace D14

    ''' <summary>
    ''' FkHb_D14 売上原価再計算 over June 2025 in office D14J (and D14K beside it), warehouse D14W.
    ''' D14LOT costs by lot (GENKA_HOU/TANA_HOU 21; lot D14L1 bought at 123.45, amounts rounded half
    ''' up), D14SIR by the last purchase (1; bought at 70 on 6/1, 80 on 6/5 and 95 on 6/25, amounts cut
    ''' down). Sales slip 9714101 of 6/10 (10 D14LOT at 100, 5 D14SIR at 60 plus 20 allocated), slip
    ''' 9714102 of office D14K, stock issue 9714201 (712) of 6/12 (4 D14LOT at 100, 3 D14SIR at 50).
    ''' </summary>
    Public Class D14Tests
        Implements IDisposable

        ''' <summary>
        ''' Folder in the temp path that holds this class's ini and the run's log files. The
        ''' constructor recreates it empty for every test, so any log file found here was written by
        ''' that test's run.
        ''' </summary>
        Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "D14Tests")
        Private ReadOnly m_Restore As Action

        Public Sub New()
            StartSession()
            ' Each global that the constructor or a test changes is listed, so m_Restore, run in
            ' Dispose, can put it back. gstrInpMan is set only by the rights test.
            m_Restore = KeepGlobals("gstrPgID", "gstrMyPgIniFullPath", "gstrMyLogDirNm", "gstrInpMan", "gunyINP_MIN_YMD", "gunyINP_MAX_YMD")
            FK01.gstrPgID = "D14"
            If Directory.Exists(m_Dir) Then Directory.Delete(m_Dir, True)
            Directory.CreateDirectory(m_Dir)
            FK01.gstrMyPgIniFullPath = Path.Combine(m_Dir, "FkHb_D14.ini")
            FK01.gstrMyLogDirNm = m_Dir
            FK01.gunyINP_MIN_YMD = ""
            FK01.gunyINP_MAX_YMD = ""
            ' Cleanup runs before PutData as well as in Dispose, so rows left by a run that
            ' stopped before Dispose do not collide with the inserts.
            Cleanup()
            PutData()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            m_Restore()
        End Sub

        ''' <summary>
        ''' These filters find every row the tests insert. Data numbers 9714001 to 9714201 all fall
        ''' in 9714000–9714999, item and office codes start with D14, and the customer and user are
        ''' D14T and D14X. The DR log tables are cleared by the same data-number range.
        ''' </summary>
        Private Shared Sub Cleanup()
            For Each t As String In {"D11_URI_HD", "D12_URI_BD", "DR11_URI_HD_LOG", "DR12_URI_BD_LOG", "D31_SIR_HD", "D32_SIR_BD",
                                     "D41_NYUSYU_HD", "D42_NYUSYU_BD", "DR41_NYUSYU_HD_LOG", "DR42_NYUSYU_BD_LOG"}
                Exec("DELETE FROM " & t & " WHERE DATA_NO BETWEEN 9714000 AND 9714999 AND KAISYA_CD = @KAISYA_CD")
            Next
            For Each t As String In {"M52_HIN", "M53_SOUKO_HIN", "R31_SOUKO_HIN"}
                Exec("DELETE FROM " & t & " WHERE HIN_CD LIKE 'D14%' AND KAISYA_CD = @KAISYA_CD")
            Next
            Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD LIKE 'D14%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD = 'D14T' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M30_KENGEN WHERE TAN_CD = 'D14X' AND KAISYA_CD = @KAISYA_CD")
        End Sub

        ''' <summary>
        ''' Builds the fixture described on the class: two offices, one customer, the two items, the
        ''' lot in stock, three purchases of D14SIR, the two sales slips and the stock issue.
        ''' </summary>
        Private Shared Sub PutData()
            Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@KAISYA_CD, 'D14J', N'原価事業所'), (@KAISYA_CD, 'D14K', N'別事業所')")
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, SEQSK_CD) VALUES (@KAISYA_CD, 'D14T', N'原価得意先', 'D14T')")
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, LOT_FL, ZAIKO_YOUHI, GENKA_HOU, TANA_HOU, KNG_HSU_FL) VALUES " &
                 "(@KAISYA_CD, 'D14LOT', N'ロット品', 1, 1, 21, 21, 2), (@KAISYA_CD, 'D14SIR', N'仕入品', 0, 1, 1, 1, 0)")
            ' The lot's stock row agrees with its unit cost: 20 pieces × 123.45 = 2,469, the
            ' ZEIOFF given.
            Exec("INSERT INTO R31_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, LOT_RENBAN, DEN_BNR_CD, DATA_NO, DENKU_CD, DEN_YMD, INOUT_YMD, LOT_NO, SUR, ZEIOFF, LOT_GENTANKA) " &
                 "VALUES (@KAISYA_CD, 'D14W', 'D14LOT', 971401, '1', 9714001, '110', '20250601', '20250601', 'D14L1', 20, 2469, 123.45)")
            ' Each entry is data number, date and price. Each purchase is 10 pieces, so KIN and
            ' ZEIOFF are price × 10 and HAIFU_TANKA equals the price. Only the 6/1 and 6/5
            ' purchases come before the 6/10 sale and the 6/12 issue, so 80 is the last purchase
            ' price for both.
            For Each p As Object() In {New Object() {9714001, "20250601", 70D}, New Object() {9714002, "20250605", 80D}, New Object() {9714003, "20250625", 95D}}
                Exec("INSERT INTO D31_SIR_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, JIGYOU_CD, KEIJO_FL) VALUES (@KAISYA_CD, @p0, @p0, @p1, 'D14J', 1)", p(0), p(1))
                Exec("INSERT INTO D32_SIR_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, SOUKO_CD, HIN_CD, SUR, TANKA, KIN, ZEIOFF, HAIFU_TANKA) " &
                     "VALUES (@KAISYA_CD, @p0, 1, 1, '110', 'D14W', 'D14SIR', 10, @p1, @p1 * 10, @p1 * 10, @p1)", p(0), p(2))
            Next
            ' The same slip is put in both offices. Only D14J is in the conditions, so 9714102 is
            ' the slip that must stay unchanged.
            UriSlip(9714101, "D14J")
            UriSlip(9714102, "D14K")
            Exec("INSERT INTO D41_NYUSYU_HD (KAISYA_CD, DATA_NO, DEN_NO, DENKU_CD, DEN_YMD, OUT_YMD, JIGYOU_CD, SYUSOUKO_CD, TRK_YMD, MNT_YMD, CHG_YMD) " &
                 "VALUES (@KAISYA_CD, 9714201, 9714201, '712', '20250612', '20250612', 'D14J', 'D14W', GETDATE(), GETDATE(), GETDATE())")
            ' Both issue lines start with KIN = ZEIOFF = quantity × price: 4 × 100 = 400 and 3 ×
            ' 50 = 150. These are also the values a cancelled run must leave.
            Exec("INSERT INTO D42_NYUSYU_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, LOT_NO, LOT_RENBAN, G_TANKA_FL, SUR, TANKA, KIN, ZEIOFF, TRK_YMD, MNT_YMD, CHG_YMD) VALUES " &
                 "(@KAISYA_CD, 9714201, 1, 1, '712', 'D14LOT', 'D14L1', 971401, 'P', 4, 100, 400, 400, GETDATE(), GETDATE(), GETDATE()), " &
                 "(@KAISYA_CD, 9714201, 2, 2, '712', 'D14SIR', '', 0, 'P', 3, 50, 150, 150, GETDATE(), GETDATE(), GETDATE())")
        End Sub

        ''' <summary>A booked sales slip of 6/10: 10 D14LOT of lot D14L1 at cost 100, 5 D14SIR at 60 with 20 allocated.</summary>
        Private Shared Sub UriSlip(ByVal PI_DataNo As Integer, ByVal PI_Jigyou As String)
            Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, SEQSK_CD, JIGYOU_CD, KEIJO_FL, TRK_YMD, MNT_YMD, CHG_YMD) " &
                 "VALUES (@KAISYA_CD, @p0, @p0, '20250610', 'D14T', 'D14T', @p1, 1, GETDATE(), GETDATE(), GETDATE())", PI_DataNo, PI_Jigyou)
            ' The starting costs differ from the recalculated ones. GEN_ZEIOFF is GEN_ZEIOFF_MOTO
            ' plus HAIFU_KIN: 1,000 + 0 for the lot line (10 × 100) and 300 + 20 = 320 for D14SIR
            ' (5 × 60).
            Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, SOUKO_CD, HIN_CD, LOT_NO, LOT_RENBAN, G_TANKA_FL, SUR, TANKA, KIN, " &
                 "GENTANKA, GEN_ZEIOFF_MOTO, HAIFU_KIN, GEN_ZEIOFF) VALUES " &
                 "(@KAISYA_CD, @p0, 1, 1, '510', 'D14W', 'D14LOT', 'D14L1', 971401, 'P', 10, 200, 2000, 100, 1000, 0, 1000), " &
                 "(@KAISYA_CD, @p0, 2, 2, '510', 'D14W', 'D14SIR', '', 0, 'P', 5, 150, 750, 60, 300, 20, 320)", PI_DataNo)
        End Sub

        ''' <summary>
        ''' Each call builds a new FRM_D14_001 through the factory, and each test disposes it with
        ''' Using.
        ''' </summary>
        Private Shared Function Open() As ReportScreen
            Return New ReportScreen(Function() New FRM_D14_001())
        End Function

        ''' <summary>Office D14J, sales dates of June 2025</summary>
        Private Shared Sub Conditions(ByVal PI_Scr As ReportScreen, Optional ByVal PI_To As String = "20250630")
            ' The combo is set to D14J by its code, so only that office's slips fall in the run.
            ' PI_To is passed only to turn the date range the wrong way round.
            FK04_GetComboSelectIndex(PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboJigyou"), "D14J")
            PI_Scr.Ctl(Of Control)("txtDenYmd_Fr").Text = "20250601"
            PI_Scr.Ctl(Of Control)("txtDenYmd_To").Text = PI_To
        End Sub

        ''' <summary>GENTANKA, GEN_ZEIOFF_MOTO, GEN_ZEIOFF of each sales line</summary>
        Private Shared Function UriLines(ByVal PI_DataNo As Integer) As Decimal()()
            ' Rows come back in MEI_SEQ order, so index 0 is the D14LOT line and 1 the D14SIR
            ' line, each with its three columns in the order selected.
            Return Rows("SELECT GENTANKA, GEN_ZEIOFF_MOTO, GEN_ZEIOFF FROM D12_URI_BD WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD ORDER BY MEI_SEQ", PI_DataNo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New Decimal() {CDec(r(0)), CDec(r(1)), CDec(r(2))}).ToArray()
        End Function

        ''' <summary>TANKA, KIN, ZEIOFF of each line of the stock issue</summary>
        Private Shared Function NskLines() As Decimal()()
            ' Same shape as UriLines but for issue 9714201: index 0 is D14LOT, 1 is D14SIR, and 2
            ' is a line a test adds.
            Return Rows("SELECT TANKA, KIN, ZEIOFF FROM D42_NYUSYU_BD WHERE DATA_NO = 9714201 AND KAISYA_CD = @KAISYA_CD ORDER BY MEI_SEQ") _
                .Rows.Cast(Of DataRow)().Select(Function(r) New Decimal() {CDec(r(0)), CDec(r(1)), CDec(r(2))}).ToArray()
        End Function

        ''' <summary>The lines of a log file of the run, each split at its blanks</summary>
        Private Function LogRows(ByVal PI_File As String) As String()()
            ' The file is read with the system default encoding. Splitting at spaces with empty
            ' entries dropped removes the column padding, so each field compares as plain text
            ' such as "1,235" or "123.4500".
            Return File.ReadAllLines(Path.Combine(m_Dir, PI_File), Text.Encoding.Default) _
                .Select(Function(l) l.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)).ToArray()
        End Function

        <Fact>
        Public Sub StartRestoresTheWindowFillsTheOfficesAndProposesThisMonth()
            ' The ini is written before the screen opens, so these are the values its load reads
            ' back.
            Com05_IniSet(FK01.gstrMyPgIniFullPath, "FRM_D14_001", "WindowState", "0")
            Com05_IniSet(FK01.gstrMyPgIniFullPath, "FRM_D14_001", "GamenLeft", "37")
            Com05_IniSet(FK01.gstrMyPgIniFullPath, "FRM_D14_001", "GamenTop", "41")
            Com05_IniSet(FK01.gstrMyPgIniFullPath, "FRM_D14_001", "GamenWidth", "900")
            Using scr As ReportScreen = Open()
                Assert.Empty(scr.Messages)
                ' Left 37, top 41 and width 900 from the ini are applied to the shown form.
                Assert.Equal(New Integer() {37, 41, 900}, New Integer() {scr.Form.Left, scr.Form.Top, scr.Form.Width})
                Dim cbo As Ctl_GcColorCombo = scr.Ctl(Of Ctl_GcColorCombo)("cboJigyou")
                ' A non-negative index for D14K shows the office combo lists the second office as
                ' well as D14J.
                Assert.True(FK04_GetComboSelectIndex(cbo, "D14K", False) >= 0)
                ' The proposed range is the current month's first and last day. From is yyyyMM01,
                ' and To ends in the month's day count, for example 30 for a 30-day month.
                Dim month As String = Today.ToString("yyyyMM", Globalization.CultureInfo.InvariantCulture)
                Assert.Equal(month & "01", scr.Ctl(Of Control)("txtDenYmd_Fr").Text)
                Assert.Equal(month & Date.DaysInMonth(Today.Year, Today.Month).ToString("00"), scr.Ctl(Of Control)("txtDenYmd_To").Text)
                Assert.True(scr.Form.btnF5.Enabled)
                ' Moving the form before closing must be written back, so the ini then holds 52 in
                ' place of 37.
                scr.Form.Left = 52
                scr.Form.Close()
            End Using
            Dim left As String = ""
            Com05_IniGet(FK01.gstrMyPgIniFullPath, "FRM_D14_001", "GamenLeft", left)
            Assert.Equal("52", left)
        End Sub

        <Fact>
        Public Sub StartWithoutTheRightToRunIsRefused()
            ' A rights row for user D14X on program D14 with KYOKA_KBN 1, together with D14X as
            ' input person, makes opening fail. Dispose undoes both: the row through Cleanup and
            ' gstrInpMan through m_Restore.
            Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KYOKA_KBN) VALUES (@KAISYA_CD, 'D14X', 'D14', 1)")
            FK01.gstrInpMan = "D14X"
            ' The refusal comes out of the screen's construction as an InvalidOperationException
            ' whose message holds the no-rights text.
            Dim ex As InvalidOperationException = Assert.Throws(Of InvalidOperationException)(Function() Open())
            Assert.Contains("売上原価再計算の実行権限がありません。", ex.Message)
        End Sub

        <Fact>
        Public Sub F5RecalculatesFromTheLotAndTheLastPurchaseAndLogsTheChanges()
            Using scr As ReportScreen = Open()
                Conditions(scr)
                scr.Press(Keys.F5)
                ' Two lines of one slip and two lines of one issue are counted. The D14K slip is
                ' not among them.
                Assert.Equal({"【売上原価再計算】" & vbCrLf & "2件の売上明細の原単価と原価を再計算値で更新しました。" & vbCrLf & "（売上伝票は1件）" & vbCrLf & vbCrLf &
                              "【出庫の金額再計算】" & vbCrLf & "2件の入出庫明細の単価と重量単価と金額を再計算値で更新しました。" & vbCrLf & "（入出庫伝票は1件）"},
                             scr.Messages)
                ' lot: 10 × 123.45 = 1,234.5 rounded half up; last purchase before 6/10: 80, 5 × 80 + 20 allocated
                Assert.Equal({New Decimal() {123.45D, 1235D, 1235D}, New Decimal() {80D, 400D, 420D}}, UriLines(9714101))
                ' The D14K slip keeps its starting values: 100/1,000/1,000 and 60/300/320.
                Assert.Equal({New Decimal() {100D, 1000D, 1000D}, New Decimal() {60D, 300D, 320D}}, UriLines(9714102))
                ' issue of 6/12: 4 × 123.45 = 493.8 → 494; 3 × 80
                Assert.Equal({New Decimal() {123.45D, 494D, 494D}, New Decimal() {80D, 240D, 240D}}, NskLines())
                Dim uriLog As String()() = LogRows("売上原価再計算_実行ログ.log")
                ' Each expected array must equal a whole split log line. The first detail line
                ' carries slip number, customer, date and the old and new cost (100.0000/1,000 to
                ' 123.4500/1,235). The second line starts at its detail numbers, without the slip
                ' fields.
                Assert.Contains({"9714101", "9714101", "D14T", "20250610", "1", "1", "510", "D14W", "D14LOT", "100.0000", "1,000", "123.4500", "1,235"}, uriLog)
                Assert.Contains({"2", "2", "510", "D14W", "D14SIR", "60.0000", "300", "80.0000", "420"}, uriLog)
                ' No line of the sales log names the D14K slip.
                Assert.DoesNotContain(uriLog, Function(l) l.Contains("9714102"))
                Dim nskLog As String()() = LogRows("出庫金額再計算_実行ログ.log")
                ' Issue lines log price, weight price and amount before and after. The weight
                ' prices read 0.0000 on these piece-priced ('P') lines.
                Assert.Contains({"9714201", "9714201", "D14W", "20250612", "1", "1", "D14LOT", "100.0000", "0.0000", "400", "123.4500", "0.0000", "494"}, nskLog)
                Assert.Contains({"2", "2", "D14SIR", "50.0000", "0.0000", "150", "80.0000", "0.0000", "240"}, nskLog)

                ' a second run finds the costs already right
                scr.Messages.Clear()
                scr.Press(Keys.F5)
                ' Single() means the second run gives one message, holding both no-change texts:
                ' one for sales lines and one for issue lines.
                Assert.Contains("原単価もしくは原価が変わるデータはありませんでした。", scr.Messages.Single())
                Assert.Contains("単価もしくは重量単価もしくは金額が変わるデータはありませんでした。", scr.Messages.Single())
            End Using
        End Sub

        <Fact>
        Public Sub F5PricesWeightPricedLotLinesByTheLotWeightPrice()
            ' lot D14L1 has no weight price; lot D14L2 costs 123.45 a piece and 50 by weight
            Exec("INSERT INTO R31_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, LOT_RENBAN, DEN_BNR_CD, DATA_NO, DENKU_CD, DEN_YMD, INOUT_YMD, LOT_NO, SUR, JUR, ZEIOFF, LOT_GENTANKA, LOT_GENTANKA_JUR) " &
                 "VALUES (@KAISYA_CD, 'D14W', 'D14LOT', 971402, '1', 9714002, '110', '20250601', '20250601', 'D14L2', 20, 30, 2469, 123.45, 50)")
            ' Adds a weight-priced ('K') sales line on lot D14L1, which has no LOT_GENTANKA_JUR,
            ' as MEI_SEQ 3 with costs 100, 500, 500.
            Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, SOUKO_CD, HIN_CD, LOT_NO, LOT_RENBAN, G_TANKA_FL, SUR, JUR, TANKA, KIN, " &
                 "GENTANKA, GEN_ZEIOFF_MOTO, HAIFU_KIN, GEN_ZEIOFF) VALUES (@KAISYA_CD, 9714101, 3, 3, '510', 'D14W', 'D14LOT', 'D14L1', 971401, 'K', 2, 5, 200, 1000, 100, 500, 0, 500)")
            ' Adds a weight-priced issue line on lot D14L2: 2 pieces weighing 3, starting at 100 a
            ' piece, 40 by weight and 120 in amount.
            Exec("INSERT INTO D42_NYUSYU_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, DENKU_CD, HIN_CD, LOT_NO, LOT_RENBAN, G_TANKA_FL, SUR, JUR, TANKA, TANKA_JUR, KIN, ZEIOFF, TRK_YMD, MNT_YMD, CHG_YMD) " &
                 "VALUES (@KAISYA_CD, 9714201, 3, 3, '712', 'D14LOT', 'D14L2', 971402, 'K', 2, 3, 100, 40, 120, 120, GETDATE(), GETDATE(), GETDATE())")
            Using scr As ReportScreen = Open()
                Conditions(scr)
                scr.Press(Keys.F5)
            End Using
            ' The screen is disposed by the end of Using, so these reads see what the run saved.
            ' The D14L1 sales line keeps 100, 500, 500.
            Assert.Equal(New Decimal() {100D, 500D, 500D}, UriLines(9714101)(2))
            ' 3 × 50 by weight
            Assert.Equal(New Decimal() {123.45D, 150D, 150D}, NskLines()(2))
        End Sub

        <Fact>
        Public Sub F5WithTheRangeTheWrongWayRoundChangesNothing()
            Using scr As ReportScreen = Open()
                ' To 20250531 falls before From 20250601.
                Conditions(scr, "20250531")
                scr.Press(Keys.F5)
                Assert.Equal({"売上日の範囲指定が不正です。"}, scr.Messages)
                ' The lot line's GENTANKA is still the starting 100. No sales log exists in the
                ' freshly created folder, so the range is refused before anything is written.
                Assert.Equal(100D, UriLines(9714101)(0)(0))
                Assert.False(File.Exists(Path.Combine(m_Dir, "売上原価再計算_実行ログ.log")))
            End Using
        End Sub

        <Fact>
        Public Sub F5CancelledKeepsTheSlipsSavedSoFarAndLeavesTheIssuesAlone()
            ' Forty more D14J slips make 41 to recalculate together with 9714101, so the cancel
            ' click can land before the last one.
            For no As Integer = 9714110 To 9714149
                UriSlip(no, "D14J")
            Next
            Using scr As ReportScreen = Open()
                Conditions(scr)
                ' When the progress dialog FRM_COM09_001 appears, its Cancel click is queued with
                ' BeginInvoke. The click therefore runs from the dialog's own message loop after
                ' processing has started, not before the dialog shows.
                scr.OnDialog(Of FRM_COM09_001)(Sub(prg) prg.BeginInvoke(New Action(AddressOf ReportScreen.DlgCtl(Of Button)(prg, "btnCancel").PerformClick)))
                scr.Press(Keys.F5)
                Assert.Equal("処理を中止しました。" & vbNewLine & "（キャンセル押下までの更新のみ完了しています）", scr.Messages.Last())
            End Using
            ' A slip counts as changed when its lot line's GENTANKA became the lot cost 123.45.
            ' 9714102 is inside the range but belongs to D14K, so it never matches.
            Dim changed As Integer() = Rows("SELECT DATA_NO FROM D12_URI_BD WHERE DATA_NO BETWEEN 9714101 AND 9714149 AND MEI_SEQ = 1 AND GENTANKA = 123.45 AND KAISYA_CD = @KAISYA_CD ORDER BY DATA_NO") _
                .Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToArray()
            ' Fewer than all 41 D14J slips changing shows the cancel took effect mid-run.
            Assert.True(changed.Length < 41, "every slip was recalculated")
            ' what the log says was changed is what was saved
            Assert.Equal(changed.Length, LogRows("売上原価再計算_実行ログ.log").Count(Function(l) l.Contains("D14LOT")))
            ' Cancelling during the sales recalculation leaves the issue at its starting values
            ' and writes no issue log.
            Assert.Equal({New Decimal() {100D, 400D, 400D}, New Decimal() {50D, 150D, 150D}}, NskLines())
            Assert.False(File.Exists(Path.Combine(m_Dir, "出庫金額再計算_実行ログ.log")))
        End Sub

    End Class

End Namespace

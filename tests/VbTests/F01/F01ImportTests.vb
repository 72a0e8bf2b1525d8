Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports MiteRio.Tests.DataClasses
Imports Xunit

Namespace F01

    ''' <summary>
    ''' FkHb_F01 マスタインポート: the screen's F5 imports customers, suppliers and products from a
    ''' tab-separated Shift_JIS file (new codes added, known codes updated); a bad row stops the
    ''' whole file; a Yayoi sub-code used by another customer asks first. Codes F01K*, F01S*, F01H*.
    ''' </summary>
    Public Class F01ImportTests
        Implements IDisposable

        ''' <summary>
        ''' Temp folder shared by every test of this class; WriteFile overwrites a file of the same
        ''' name, so each test gets its own content even when a name is reused.
        ''' </summary>
        Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "F01ImportTests")
        ''' <summary>
        ''' xUnit builds a new instance for each test, so this holds the accounting-software setting
        ''' as it was before the test; Dispose writes it back so the Yayoi test's change does not
        ''' reach later tests.
        ''' </summary>
        Private ReadOnly m_KaikeiSoft As FKDef.genmKaikeiSoft = FK01.gunyKAIKEI_SOFT

        ''' <summary>
        ''' Cleanup runs here as well as in Dispose, so rows left behind by an earlier run that
        ''' stopped early are gone before this test inserts its own codes or counts rows.
        ''' </summary>
        Public Sub New()
            StartSession()
            Directory.CreateDirectory(m_Dir)
            Cleanup()
        End Sub

        ''' <summary>
        ''' The global setting is restored before the rows are deleted.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            FK01.gunyKAIKEI_SOFT = m_KaikeiSoft
            Cleanup()
        End Sub

        Private Sub Cleanup()
            ' Each entry is the master table, its history table, the key column and the LIKE
            ' pattern. F01K% covers every customer code the tests use (F01K1 to F01K8), F01S% the
            ' suppliers and F01H% the products.
            For Each t As String() In {New String() {"M32_TOKSK", "MR32_TOKSK_LOG", "TOKSK_CD", "F01K%"},
                                       New String() {"M42_SIRSK", "MR42_SIRSK_LOG", "SIRSK_CD", "F01S%"},
                                       New String() {"M52_HIN", "MR52_HIN_LOG", "HIN_CD", "F01H%"}}
                Exec("DELETE FROM " & t(0) & " WHERE " & t(2) & " LIKE @p0 AND KAISYA_CD = @KAISYA_CD", t(3))
                Exec("DELETE FROM " & t(1) & " WHERE " & t(2) & " LIKE @p0 AND KAISYA_CD = @KAISYA_CD", t(3))
            Next
            ' Only the test's own collection method row, inserted by
            ' NewCodes_TakeCollectionMethod001AlsoWhenItIsNotListedFirst, is removed, matched by
            ' its exact code.
            Exec("DELETE FROM M23_KAISYU WHERE KAISYU_CD = '000F01' AND KAISYA_CD = @KAISYA_CD")
        End Sub

        ''' <summary>Writes the lines as a Shift_JIS file, columns separated by tabs.</summary>
        Private Function WriteFile(ByVal PI_Name As String, ByVal ParamArray PI_Lines() As String) As String
            Dim file As String = Path.Combine(m_Dir, PI_Name)
            System.IO.File.WriteAllLines(file, PI_Lines, Text.Encoding.GetEncoding(932))
            Return file
        End Function

        Private Shared Function Ctl(Of T As Control)(ByVal frm As Form, ByVal PI_Name As String) As T
            ' Find with True also searches nested containers. The (0) throws when no control has
            ' the name, and DirectCast throws when the control is of another type, so a wrong name
            ' fails the test at this point.
            Return DirectCast(frm.Controls.Find(PI_Name, True)(0), T)
        End Function

        ''' <summary>
        ''' Opens the import screen as FkHb_F01 does, chooses the master, the file, the first data
        ''' line and the columns after the code (by their names in the item list), presses F5 and
        ''' answers the message boxes in turn. Returns the texts of the boxes.
        ''' </summary>
        Private Function RunImport(ByVal PI_Master As String, ByVal PI_File As String, ByVal PI_Cols() As String,
                                   ByVal ParamArray PI_Answers() As DialogResult) As List(Of String)
            Using frm As New FRM_F01_001()
                ' DoEvents lets the messages queued by showing the form be handled before its
                ' controls are set.
                frm.Show()
                Application.DoEvents()
                Ctl(Of RadioButton)(frm, PI_Master).Checked = True
                Ctl(Of TextBox)(frm, "txtFile").Text = PI_File
                Ctl(Of NumericUpDown)(frm, "numStartLine").Value = 2
                Dim items As ListView = Ctl(Of ListView)(frm, "lvwItem")
                For Each col As String In PI_Cols
                    ' First throws when no item has this text, so a misspelt column name stops the
                    ' test here and not inside the import.
                    Dim item As ListViewItem = items.Items.Cast(Of ListViewItem).First(Function(i) i.Text = col)
                    ' Selection is cleared so that only this item is added. Items are added in the
                    ' order given, so the second name maps to file column 3, which is what the
                    ' 締切形式 (3列目) message in the bad-row test reflects.
                    items.SelectedItems.Clear()
                    item.Selected = True
                    Ctl(Of Button)(frm, "btnAdd").PerformClick()
                Next
                ' The answerer's timer must already be running when F5 is pressed. PerformClick
                ' does not return while a modal box is open, and the timer's ticks are handled
                ' inside that box's message loop.
                Using answerer As New MsgBoxAnswerer(PI_Answers)
                    frm.btnF5.PerformClick()
                    frm.Close()
                    ' Texts is complete here, because PerformClick returned only after the F5
                    ' handler had finished, with every box answered.
                    Return answerer.Texts
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Table and column names are concatenated into the SQL and only the code is a parameter.
        ''' Nothing is returned when no row matches, so a missing code compares as Nothing.
        ''' </summary>
        Private Shared Function Value(ByVal PI_Table As String, ByVal PI_Col As String, ByVal PI_KeyCol As String, ByVal PI_Cd As String) As Object
            Dim dt As DataTable = Rows("SELECT " & PI_Col & " FROM " & PI_Table & " WHERE " & PI_KeyCol & " = @p0 AND KAISYA_CD = @KAISYA_CD", PI_Cd)
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
        End Function

        ''' <summary>
        ''' Inserts a customer that bills itself (SEQSK_CD = its code) with collection method 001.
        ''' The import is expected to replace the placeholder names. The FncInsert result is
        ''' returned, and callers expect 0.
        ''' </summary>
        Private Shared Function NewToksk(ByVal PI_Cd As String, Optional ByVal PI_YayoiHjo As String = "") As Integer
            Dim cls As New CLS_M32_Toksk(FK01.gcnnMain)
            Dim data As CLS_M32_Toksk.gtypToksk = Nothing
            data.Initialize()
            data.CD = PI_Cd : data.NM1 = "元の名前" : data.RM = "元" : data.SEQSK_CD = PI_Cd
            data.EIG_TNT_CD = FK01.gstrInpMan : data.KAISYU_CD1 = "001" : data.YAYOI_HJO = PI_YayoiHjo
            Dim msg As String = ""
            Return cls.FncInsert(data, True, msg)
        End Function

        <Fact>
        Public Sub Customers_NewCodeIsAddedAndKnownCodeUpdated()
            ' F01K1 exists before the import and F01K2 does not, which is where the expected one
            ' addition and one update come from.
            Assert.Equal(0, NewToksk("F01K1"))
            Dim file As String = WriteFile("toksk.txt", "コード" & vbTab & "名前" & vbTab & "略名" & vbTab & "電話",
                                           "F01K1" & vbTab & "更新後の商事" & vbTab & "更新後" & vbTab & "03-1111-2222",
                                           "F01K2" & vbTab & "新規の商店" & vbTab & "新規" & vbTab & "06-3333-4444")
            ' Answers in order: Yes to the confirmation, OK to the result box. The last text is
            ' the result box with the counts.
            Dim texts = RunImport("radToksk", file, {"得意先名１", "得意先略名", "電話番号"}, DialogResult.Yes, DialogResult.OK)

            Assert.Contains("追加　1 件", texts.Last())
            Assert.Contains("更新　1 件", texts.Last())
            Assert.Equal("更新後の商事", Value("M32_TOKSK", "TOKSK_NM1", "TOKSK_CD", "F01K1"))
            Assert.Equal(1, CInt(Value("M32_TOKSK", "CNTER", "TOKSK_CD", "F01K1")))
            Assert.Equal("06-3333-4444", Value("M32_TOKSK", "TELNO", "TOKSK_CD", "F01K2"))
            ' A new customer bills itself and gets the default collection method.
            Assert.Equal("F01K2", Value("M32_TOKSK", "SEQSK_CD", "TOKSK_CD", "F01K2"))
            Assert.NotEqual("", CStr(Value("M32_TOKSK", "KAISYU_CD1", "TOKSK_CD", "F01K2")))
            Assert.Equal(3, Count("MR32_TOKSK_LOG", "TOKSK_CD = @p0", "F01K1"))
        End Sub

        <Fact>
        Public Sub Suppliers_NewCodeIsAddedAndKnownCodeUpdated()
            Dim cls As New CLS_M42_Sirsk(FK01.gcnnMain)
            Dim data As CLS_M42_Sirsk.gtypSirsk = Nothing
            data.Initialize()
            data.CD = "F01S1" : data.NM1 = "元の仕入先" : data.RM = "元" : data.SIHSK_CD = "F01S1"
            data.EIG_TNT_CD = FK01.gstrInpMan : data.KAISYU_CD1 = "001"
            Dim msg As String = ""
            ' On failure, msg is shown as the assertion's message.
            Assert.True(cls.FncInsert(data, True, msg) = 0, msg)
            Dim file As String = WriteFile("sirsk.txt", "コード" & vbTab & "名前" & vbTab & "略名",
                                           "F01S1" & vbTab & "更新後の工業" & vbTab & "更新後",
                                           "F01S2" & vbTab & "新規の物産" & vbTab & "新規")
            Dim texts = RunImport("radSirsk", file, {"仕入先名１", "仕入先略名"}, DialogResult.Yes, DialogResult.OK)

            Assert.Contains("追加　1 件", texts.Last())
            Assert.Contains("更新　1 件", texts.Last())
            Assert.Equal("更新後の工業", Value("M42_SIRSK", "SIRSK_NM1", "SIRSK_CD", "F01S1"))
            Assert.Equal("新規", Value("M42_SIRSK", "SIRSK_RM", "SIRSK_CD", "F01S2"))
            Assert.Equal("F01S2", Value("M42_SIRSK", "SIHSK_CD", "SIRSK_CD", "F01S2"))
            Assert.Equal(1, Count("MR42_SIRSK_LOG", "SIRSK_CD = @p0", "F01S2"))
        End Sub

        <Fact>
        Public Sub Products_NewCodeIsAddedAndKnownCodeUpdated()
            Dim hin As CLS_M52_Hin.gtypHin = Nothing
            hin.Initialize()
            hin.CD = "F01H1" : hin.NM1 = "元の品" : hin.RM = "元" : hin.ZAIKO_YOUHI = FKDef.genmZaikoYouhi.NotNeed
            Dim msg As String = ""
            Assert.True(New CLS_M52_Hin(FK01.gcnnMain).FncInsert(hin, True, msg) = 0, msg)
            Dim file As String = WriteFile("hin.txt", "コード" & vbTab & "品名" & vbTab & "備考2" & vbTab & "単価区分",
                                           "F01H1" & vbTab & "更新後の品" & vbTab & "備考の二" & vbTab & "0",
                                           "F01H2" & vbTab & "新規の品" & vbTab & "" & vbTab & "2")
            Dim texts = RunImport("radHin", file, {"品名", "備考2", "単価区分"}, DialogResult.Yes, DialogResult.OK)

            Assert.Contains("追加　1 件", texts.Last())
            Assert.Contains("更新　1 件", texts.Last())
            Assert.Equal("更新後の品", Value("M52_HIN", "HIN_NM", "HIN_CD", "F01H1"))
            Assert.Equal("備考の二", Value("M52_HIN", "BIKOU2", "HIN_CD", "F01H1"))
            ' New products take the default tax classes A2 / Q2.
            Assert.Equal("A2", Value("M52_HIN", "KAZEI_URICD", "HIN_CD", "F01H2"))
            Assert.Equal("Q2", Value("M52_HIN", "KAZEI_SIRCD", "HIN_CD", "F01H2"))
            ' The price-type column is stored as given (2: by weight).
            Assert.Equal(2, CInt(Value("M52_HIN", "TANKA_FL", "HIN_CD", "F01H2")))
            Assert.Equal(1, Count("MR52_HIN_LOG", "HIN_CD = @p0", "F01H2"))
        End Sub

        <Fact>
        Public Sub NewCodes_TakeCollectionMethod001AlsoWhenItIsNotListedFirst()
            ' '000F01' sorts before '001' (at the third character, '0' comes before '1'), so an
            ' ordered list of collection methods shows it first.
            Exec("INSERT INTO M23_KAISYU (KAISYA_CD, KAISYU_CD, GYO_NO, KAISYU_NM) VALUES (@KAISYA_CD, '000F01', 1, N'現金')")
            RunImport("radToksk", WriteFile("k001.txt", "コード" & vbTab & "名前", "F01K8" & vbTab & "新規の商店"), {"得意先名１"}, DialogResult.Yes, DialogResult.OK)
            RunImport("radSirsk", WriteFile("s001.txt", "コード" & vbTab & "名前", "F01S3" & vbTab & "新規の物産"), {"仕入先名１"}, DialogResult.Yes, DialogResult.OK)

            Assert.Equal("001", Value("M32_TOKSK", "KAISYU_CD1", "TOKSK_CD", "F01K8"))
            Assert.Equal("001", Value("M42_SIRSK", "KAISYU_CD1", "SIRSK_CD", "F01S3"))
        End Sub

        <Fact>
        Public Sub BadRow_StopsTheImportWithItsMessageAndNothingIsWritten()
            Dim file As String = WriteFile("bad.txt", "コード" & vbTab & "名前" & vbTab & "締切",
                                           "F01K3" & vbTab & "正しい行" & vbTab & "0",
                                           "F01K4" & vbTab & "誤りの行" & vbTab & "5")
            Dim texts = RunImport("radToksk", file, {"得意先名１", "締切形式"}, DialogResult.Yes, DialogResult.OK)

            Assert.Contains("3行目", texts.Last())
            Assert.Contains("締切形式 (3列目)", texts.Last())
            ' Neither row is written, including the valid F01K3, because the bad row stops the
            ' whole file.
            Assert.Equal(0, Count("M32_TOKSK", "TOKSK_CD IN (@p0, @p1)", "F01K3", "F01K4"))
            Assert.Equal(0, Count("MR32_TOKSK_LOG", "TOKSK_CD IN (@p0, @p1)", "F01K3", "F01K4"))
        End Sub

        <Fact>
        Public Sub YayoiSubCodeOfAnotherCustomer_AsksAndNoLeavesEverythingUnwritten()
            ' Dispose restores the setting.
            FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi
            ' F01K5 already holds sub-code F01HJO, which the file's second data row reuses for
            ' F01K7.
            Assert.Equal(0, NewToksk("F01K5", "F01HJO"))
            Dim file As String = WriteFile("yayoi.txt", "コード" & vbTab & "名前" & vbTab & "弥生",
                                           "F01K6" & vbTab & "先の行" & vbTab & "",
                                           "F01K7" & vbTab & "重複の行" & vbTab & "F01HJO")

            ' Answers in order: Yes to the confirmation, No to the sub-code question (texts(1)),
            ' OK to the abort message.
            Dim texts = RunImport("radToksk", file, {"得意先名１", "弥生補助"}, DialogResult.Yes, DialogResult.No, DialogResult.OK)
            Assert.Contains("弥生補助「F01HJO」は他の得意先「F01K5", texts(1))
            Assert.Contains("3行目", texts(1))
            Assert.Equal("インポートを中止しました。", texts.Last())
            ' F01K6, on the line before the duplicate, is not written either.
            Assert.Equal(0, Count("M32_TOKSK", "TOKSK_CD IN (@p0, @p1)", "F01K6", "F01K7"))

            ' Same file again, this time answering Yes to the question: both rows are added.
            texts = RunImport("radToksk", file, {"得意先名１", "弥生補助"}, DialogResult.Yes, DialogResult.Yes, DialogResult.OK)
            Assert.Contains("追加　2 件", texts.Last())
            Assert.Equal("F01HJO", Value("M32_TOKSK", "YAYOI_HJO", "TOKSK_CD", "F01K7"))
        End Sub

    End Class

    ''' <summary>
    ''' Answers the message boxes shown while it lives: each box's text is kept in Texts and the box
    ''' is closed with the next of the answers given (the last answer repeats).
    ''' </summary>
    Friend NotInheritable Class MsgBoxAnswerer
        Implements IDisposable

        ''' <summary>
        ''' Box texts in the order the boxes appeared; the index of a text matches the index of the
        ''' answer used for it, up to the last answer.
        ''' </summary>
        Public ReadOnly Texts As New List(Of String)
        Private ReadOnly m_Answers() As DialogResult
        ''' <summary>
        ''' This is the Windows Forms timer, so Tick runs on the UI thread, also inside a modal
        ''' box's message loop, and may touch the forms.
        ''' </summary>
        Private ReadOnly m_Timer As New Timer With {.Interval = 50}

        Public Sub New(ByVal ParamArray PI_Answers() As DialogResult)
            m_Answers = PI_Answers
            AddHandler m_Timer.Tick, AddressOf Answer
            m_Timer.Start()
        End Sub

        ''' <summary>
        ''' The box is found by the name of its type and its text is read through reflection from
        ''' its private field. If the field were absent, GetField would return Nothing and the tick
        ''' would throw.
        ''' </summary>
        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
            For Each frm As Form In Application.OpenForms
                If frm.GetType().Name <> "MessageBoxForm" OrElse Not frm.Visible Then Continue For
                Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                Texts.Add(CStr(frm.GetType().GetField("msgbox_text", flags).GetValue(frm)))
                ' Texts.Count has just grown, so the first box gets index 0. Min pins later boxes
                ' to the last answer: with answers (Yes, OK), the third box gets Min(3, 2) - 1 =
                ' 1, that is OK. With no answers the index is -1, so at least one answer must be
                ' given. Setting DialogResult closes the modal box.
                frm.DialogResult = m_Answers(Math.Min(Texts.Count, m_Answers.Length) - 1)
                ' At most one box is answered per tick.
                Exit Sub
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing the timer stops it, so no box is answered after the Using ends.
            m_Timer.Dispose()
        End Sub
    End Class

End Namespace

Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports AdvanceSoftware.VBReport8
Imports ClosedXML.Excel
Imports FarPoint.Win.Spread
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21

Namespace LZ62

    ''' <summary>
    ''' The detail-list programs LS01, LU01 and LZ62 as their users drive them (screen of
    ''' <see cref="ReportScreen"/>): the session they run in, the condition grid (抽出条件), the named
    ''' conditions they save in C15_UNYO, the data output chooser (FRM_FK12) and its CSV, the printed book.
    ''' </summary>
    Friend NotInheritable Class ListProgram
        Implements IDisposable

        Private ReadOnly m_PgId As String
        Private ReadOnly m_Saved() As String
        Public ReadOnly Ini As String

        Public Sub New(ByVal PI_PgId As String, ByVal PI_PgNm As String)
            StartSession()
            m_PgId = PI_PgId
            m_Saved = New String() {FK01.gstrPgID, FK01.gstrPgNm, FK01.gstrMyPgIniFullPath}
            Ini = Path.Combine(Path.GetTempPath(), PI_PgId & "Tests.ini")
            File.Delete(Ini)
            FK01.gstrPgID = PI_PgId
            FK01.gstrPgNm = PI_PgNm
            FK01.gstrMyPgIniFullPath = Ini
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            FK01.gstrPgID = m_Saved(0)
            FK01.gstrPgNm = m_Saved(1)
            FK01.gstrMyPgIniFullPath = m_Saved(2)
            File.Delete(Ini)
        End Sub

        ''' <summary>Removes the named conditions PI_Names of the program (all their Joken&lt;n&gt;_ rows)</summary>
        Public Sub DeleteConditions(ByVal ParamArray PI_Names() As String)
            For Each nm As String In PI_Names
                For Each r As DataRow In DataClassDb.Rows("SELECT UNYO_KEY FROM C15_UNYO WHERE PG_ID = @p0 AND TAN_CD = '' AND UNYO_KEY LIKE 'Joken%JokenNm' AND UNYO_VAL = @p1 AND KAISYA_CD = @KAISYA_CD", m_PgId, nm).Rows
                    Dim prefix As String = CStr(r(0)).Replace("JokenNm", "")
                    Exec("DELETE FROM C15_UNYO WHERE PG_ID = @p0 AND TAN_CD = '' AND LEFT(UNYO_KEY, @p1) = @p2 AND KAISYA_CD = @KAISYA_CD", m_PgId, prefix.Length, prefix)
                Next
            Next
        End Sub

        ''' <summary>The saved value of a field of the named condition, Nothing when not saved</summary>
        Public Function Saved(ByVal PI_Name As String, ByVal PI_Field As String) As String
            Dim keys As DataTable = DataClassDb.Rows("SELECT UNYO_KEY FROM C15_UNYO WHERE PG_ID = @p0 AND TAN_CD = '' AND UNYO_KEY LIKE 'Joken%JokenNm' AND UNYO_VAL = @p1 AND KAISYA_CD = @KAISYA_CD", m_PgId, PI_Name)
            If keys.Rows.Count = 0 Then Return Nothing
            Dim vals As DataTable = DataClassDb.Rows("SELECT UNYO_VAL FROM C15_UNYO WHERE PG_ID = @p0 AND TAN_CD = '' AND UNYO_KEY = @p1 AND KAISYA_CD = @KAISYA_CD", m_PgId, CStr(keys.Rows(0)(0)).Replace("JokenNm", PI_Field))
            Return If(vals.Rows.Count = 0, Nothing, CStr(vals.Rows(0)(0)))
        End Function

        ''' <summary>Sets the condition grid's row PI_Label: its value (and the end of its range)</summary>
        Public Shared Sub Condition(ByVal PI_Scr As ReportScreen, ByVal PI_Label As String, ByVal PI_Value As Object, Optional ByVal PI_To As Object = Nothing)
            Dim sv As SheetView = PI_Scr.Ctl(Of FpSpread)("spdJoken").Sheets(0)
            For r As Integer = 0 To sv.RowCount - 1
                If sv.Cells(r, 0).Text = PI_Label Then
                    sv.Cells(r, 1).Value = PI_Value
                    If PI_To IsNot Nothing Then sv.Cells(r, 2).Value = PI_To
                    Exit Sub
                End If
            Next
            Throw New ArgumentException("no condition " & PI_Label)
        End Sub

        ''' <summary>The value shown in the condition grid's row PI_Label</summary>
        Public Shared Function ConditionText(ByVal PI_Scr As ReportScreen, ByVal PI_Label As String) As String
            Dim sv As SheetView = PI_Scr.Ctl(Of FpSpread)("spdJoken").Sheets(0)
            For r As Integer = 0 To sv.RowCount - 1
                If sv.Cells(r, 0).Text = PI_Label Then Return sv.Cells(r, 1).Text
            Next
            Throw New ArgumentException("no condition " & PI_Label)
        End Function

        ''' <summary>Chooses the layout or saved condition PI_Name and the slip date range</summary>
        Public Shared Sub Layout(ByVal PI_Scr As ReportScreen, ByVal PI_Name As String, ByVal PI_Fr As String, ByVal PI_To As String)
            Dim cbo As Ctl_GcColorCombo = PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboJoken")
            cbo.SelectedIndex = Enumerable.Range(0, cbo.Items.Count).First(Function(i) cbo.Items(i).Text = PI_Name)
            PI_Scr.Ctl(Of Control)("txtDenYmdFr").Text = PI_Fr
            PI_Scr.Ctl(Of Control)("txtDenYmdTo").Text = PI_To
        End Sub

        ''' <summary>Chooses sort key PI_No (1-3)</summary>
        Public Shared Sub SortKey(ByVal PI_Scr As ReportScreen, ByVal PI_No As Integer, ByVal PI_Key As String)
            Dim cbo As Ctl_GcColorCombo = PI_Scr.Ctl(Of Ctl_GcColorCombo)("cboKey" & PI_No)
            cbo.SelectedIndex = Enumerable.Range(0, cbo.Items.Count).First(Function(i) CStr(cbo.Items(i).Tag) = PI_Key)
        End Sub

        ''' <summary>The texts of the grid's rows (all columns, trimmed)</summary>
        Public Shared Function GridRows(ByVal PI_Scr As ReportScreen) As String()
            Dim sv As SheetView = PI_Scr.Sheet
            Return Enumerable.Range(0, sv.RowCount).Select(
                Function(r) String.Join("|", Enumerable.Range(0, sv.ColumnCount).Select(Function(c) sv.Cells(r, c).Text.Trim()))).ToArray()
        End Function

        ''' <summary>
        ''' Presses F9 and answers the column chooser (PI_Cols checked in order, the first sort key PI_Sort
        ''' descending when PI_Desc) and the save dialog (PI_Path); returns the CSV's lines.
        ''' </summary>
        Public Shared Function Export(ByVal PI_Scr As ReportScreen, ByVal PI_Cols() As String, ByVal PI_Sort As String, ByVal PI_Desc As Boolean, ByVal PI_Path As String) As String()
            File.Delete(PI_Path)
            PI_Scr.OnDialog(Of FRM_FK12)(
                Sub(dlg)
                    Dim lst As CheckedListBox = ReportScreen.DlgCtl(Of CheckedListBox)(dlg, "lstCol")
                    ' The chooser starts from the columns chosen last time: they are cleared first.
                    For i As Integer = 0 To lst.Items.Count - 1
                        lst.SetItemChecked(i, False)
                    Next
                    For Each col As String In PI_Cols
                        lst.SetItemChecked(lst.Items.IndexOf(col), True)
                    Next
                    Dim sort As ComboBox = ReportScreen.DlgCtl(Of ComboBox)(dlg, "cboSort1")
                    sort.SelectedIndex = sort.Items.IndexOf(PI_Sort)
                    ReportScreen.DlgCtl(Of ComboBox)(dlg, "cboType1").SelectedIndex = If(PI_Desc, 1, 0)
                    ReportScreen.DlgCtl(Of Button)(dlg, "btnOk").PerformClick()
                End Sub)
            PI_Scr.OnSaveDialog(PI_Path)
            PI_Scr.Press(Keys.F9)
            Return File.ReadAllLines(PI_Path, Encoding.GetEncoding("shift_jis"))
        End Function

        ''' <summary>Presses F10 without preview and opens the printed book</summary>
        Public Shared Function Print(ByVal PI_Scr As ReportScreen, ByVal PI_Title As String) As XLWorkbook
            PI_Scr.Ctl(Of CheckBox)("chkPreview").Checked = False
            Dim before() As String = Directory.GetFiles(Directory.CreateDirectory(PrintDevice.PrintDir).FullName, PI_Title & "_*")
            PI_Scr.Press(Keys.F10)
            Return New XLWorkbook(Directory.GetFiles(PrintDevice.PrintDir, PI_Title & "_*").Except(before).Single())
        End Function

    End Class

End Namespace

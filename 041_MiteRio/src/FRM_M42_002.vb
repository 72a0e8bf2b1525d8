Imports System.IO
Imports System.Text

''' <summary>
''' 印刷、出力（F10）：仕入先コードの範囲の仕入先一覧を、印刷（プレビュー）、エクセル出力、テキスト（CSV）出力する。
''' </summary>
Public Class FRM_M42_002

    ''' <summary>
    ''' Used as the dialog caption, the save file's base name, the report name and the preview
    ''' title.
    ''' </summary>
    Private Const C_TITLE As String = "仕入先一覧表"
    ''' <summary>帳票のひな形（gstrXlsDirNm の中）とシート、1 ページの明細行数と明細の始まる行</summary>
    Private Const C_XLS_TEMPLATE As String = "FkHb_ListFmtM42_仕入先一覧表.xlsx"
    Private Const C_XLS_SHEET As String = "仕入先一覧表"
    ''' <summary>
    ''' Detail rows per page, so MakeReport starts a new page at every 40th supplier.
    ''' </summary>
    Private Const C_PAGE_LINES As Integer = 40
    ''' <summary>
    ''' With 40 lines per page, page rows run from 4 to 43, the value MakeReport computes as
    ''' pageRow.
    ''' </summary>
    Private Const C_START_ROW As Integer = 4

    ''' <summary>出力する列（見出しと値）</summary>
    Private Shared ReadOnly C_COLS() As String = {"ｺｰﾄﾞ", "名称１", "名称２", "略名", "カナ", "郵便番号", "住所１", "住所２",
                                                 "電話番号", "FAX", "支払先", "締切形式", "使用区分"}

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FRM_M42_002_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call SetShortcuts(Me, Me.GcShortcut1, Nothing, True)
        radPrint.Checked = True
    End Sub

    Private Sub btnOutput_Click(sender As Object, e As EventArgs) Handles btnOutput.Click
        Dim strErrMsg As String = ""
        Dim strPath As String = ""
        Try
            Dim lst As New List(Of CLS_M42_Sirsk.gtypSirsk)
            Dim cdFr As String = txtCdFr.Text.Trim()
            Dim cdTo As String = txtCdTo.Text.Trim()
            ' A blank bound is left open, and codes are compared ordinally as strings, so From
            ' "20" with To "100" is rejected because "20" sorts after "100".
            If cdFr <> "" AndAlso cdTo <> "" AndAlso String.CompareOrdinal(cdFr, cdTo) > 0 Then
                strErrMsg = "仕入先ｺｰﾄﾞの範囲が正しくありません"
                Me.ActiveControl = txtCdFr
                Exit Try
            End If

            '保存先（エクセル・テキスト）
            If radExcel.Checked Then
                ' A negative return ends the click before any data is read, with whatever message
                ' the dialog step left in strErrMsg.
                If COM08_ShowOpenFileDialog("保存先のファイルを指定してください", C_TITLE & ".xlsx", gstrMyTmpDirNm, strPath, strErrMsg) < 0 Then Exit Try
            ElseIf radText.Checked Then
                If COM08_ShowOpenFileDialog("保存先のファイルを指定してください", C_TITLE & ".csv", gstrMyTmpDirNm, strPath, strErrMsg) < 0 Then Exit Try
            End If

            ' The form stays disabled with a wait cursor until the Finally block, which restores
            ' both on every path.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' On failure ReadSirsk has already put its message in strErrMsg, so Exit Try leaves
            ' the Finally block to show it.
            If ReadSirsk(cdFr, cdTo, lst, strErrMsg) < 0 Then Exit Try
            If lst.Count = 0 Then
                strErrMsg = "出力するデータがありません"
                Exit Try
            End If

            ' CSV output needs no report, so this branch writes the file and skips MakeReport and
            ' the preview.
            If radText.Checked Then
                WriteText(strPath, lst)
                MessageBox.Show("出力しました" & vbCrLf & strPath, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            MakeReport(lst)
            ' Excel output goes to the chosen file, while printing passes the temp folder joined
            ' with the title.
            Using frmPreview As New FRM_COM01_Preview(C_TITLE, If(radExcel.Checked, strPath, gstrMyTmpDirNm & "\" & C_TITLE))
                frmPreview.SetDocument(CellReport1.GetDocument(C_TITLE))
                If radExcel.Checked Then
                    frmPreview.ExcelOutDirect()
                    MessageBox.Show("出力しました" & vbCrLf & strPath, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' Re-enabled here because the Finally block runs only after the modal preview
                    ' closes.
                    Me.Enabled = True
                    frmPreview.ShowDialog(Me)
                End If
            End Using

        Catch ex As Exception
            ' Frame 0 of a new stack trace is this handler, so the message adds this class and
            ' this handler's name to the exception text.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>コード順の全仕入先のうち PI_CdFr～PI_CdTo（空は端まで）のもの。0、または負（PO_ErrMsg）。</summary>
    Private Function ReadSirsk(ByVal PI_CdFr As String, ByVal PI_CdTo As String, ByRef PO_List As List(Of CLS_M42_Sirsk.gtypSirsk),
                               ByRef PO_ErrMsg As String) As Integer
        ' Conditions are reset before the read, the full list is fetched, and the code range is
        ' applied in memory below.
        Dim cls As New CLS_M42_Sirsk(gcnnMain)
        Dim all As New List(Of CLS_M42_Sirsk.gtypSirsk)
        cls.m_Joken.Initialize()
        Dim ret As Integer = cls.GetSirsk(all, PO_ErrMsg)
        If ret < 0 Then Return ret
        ' Cleared only after a successful read, so on failure the caller's list is left as it was.
        PO_List.Clear()
        For Each s As CLS_M42_Sirsk.gtypSirsk In all
            Dim cd As String = s.CD.Trim()
            ' Codes are trimmed before the comparison and both bounds are inclusive, so From "A01"
            ' keeps "A01" itself.
            If PI_CdFr <> "" AndAlso String.CompareOrdinal(cd, PI_CdFr) < 0 Then Continue For
            If PI_CdTo <> "" AndAlso String.CompareOrdinal(cd, PI_CdTo) > 0 Then Continue For
            PO_List.Add(s)
        Next
        ' Sorting uses the untrimmed CD, ordinally, which gives the row order of both the CSV and
        ' the report.
        PO_List.Sort(Function(a, b) String.CompareOrdinal(a.CD, b.CD))
        Return 0
    End Function

    ''' <summary>一行分の出力値（C_COLS の順）</summary>
    Private Function RowValues(ByVal PI_Sirsk As CLS_M42_Sirsk.gtypSirsk) As String()
        With PI_Sirsk
            ' Every field is trimmed, and the last two columns are derived: the closing text from
            ' SimeText and the usage class looked up in m_listSiyoKbn.
            Return New String() {Trim(.CD), Trim(.NM1), Trim(.NM2), Trim(.RM), Trim(.KM), Trim(.POST_NO), Trim(.ADR1), Trim(.ADR2),
                                 Trim(.TELNO), Trim(.FAXNO), Trim(.SIHSK_CD), SimeText(PI_Sirsk), GetValListNm(m_listSiyoKbn, CInt(.SIYO_KBN))}
        End With
    End Function

    ''' <summary>締切形式の文字（月締 締日/週締 曜日/都度支払）</summary>
    Private Function SimeText(ByVal PI_Sirsk As CLS_M42_Sirsk.gtypSirsk) As String
        With PI_Sirsk
            Select Case CInt(.SIME_TYPE)
                Case FKDef.genmSimeType.Tuki
                    Dim days As New List(Of String)
                    For Each d As Integer In New Integer() {.SIME_YMD1, .SIME_YMD2, .SIME_YMD3}
                        ' Zero slots are skipped and 99 prints as 末, so days 15, 99, 0 give "月締
                        ' 15日・末日".
                        If d <> 0 Then days.Add(If(d = 99, "末", CStr(d)) & "日")
                    Next
                    Return "月締 " & String.Join("・", days.ToArray())
                Case FKDef.genmSimeType.Syu
                    Dim youbi As String = "月火水木金土日"
                    ' Codes 91 to 97 index the weekday string, so 93 gives "週締 水曜", and any other
                    ' value is shown as its number.
                    Return "週締 " & If(.SIME_YMD1 >= 91 AndAlso .SIME_YMD1 <= 97, youbi.Substring(.SIME_YMD1 - 91, 1) & "曜", CStr(.SIME_YMD1))
                Case Else
                    ' Every type other than Tuki and Syu, including unknown values, is shown as
                    ' 都度支払.
                    Return "都度支払"
            End Select
        End With
    End Function

    ''' <summary>テキスト出力：見出し行と一行一仕入先のカンマ区切り（Shift_JIS）</summary>
    Private Sub WriteText(ByVal PI_Path As String, ByVal PI_List As List(Of CLS_M42_Sirsk.gtypSirsk))
        ' Backslashes become the platform's separator before the file is opened.
        Dim path As String = PI_Path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        ' Append is False, so an existing file is overwritten, and the text is encoded in
        ' Shift_JIS.
        Using sw As New StreamWriter(path, False, Encoding.GetEncoding("shift_jis"))
            sw.WriteLine(String.Join(",", Array.ConvertAll(C_COLS, AddressOf CsvField)))
            For Each s As CLS_M42_Sirsk.gtypSirsk In PI_List
                sw.WriteLine(String.Join(",", Array.ConvertAll(RowValues(s), AddressOf CsvField)))
            Next
        End Using
    End Sub

    Private Shared Function CsvField(ByVal PI_Val As String) As String
        ' Each field is quoted and inner quotes are doubled, so ab"c becomes "ab""c", and Nothing
        ' becomes "".
        Return """" & If(PI_Val, "").Replace("""", """""") & """"
    End Function

    ''' <summary>帳票：ひな形の 1 ページに C_PAGE_LINES 行ずつ（見出しは毎ページ）</summary>
    Private Sub MakeReport(ByVal PI_List As List(Of CLS_M42_Sirsk.gtypSirsk))
        ' Last template row of a page: 4 + 40 - 1 = 43.
        Dim pageRow As Integer = C_START_ROW + C_PAGE_LINES - 1
        Dim pageNo As Integer = 1
        With CellReport1
            .FileName = gstrXlsDirNm & "\" & C_XLS_TEMPLATE
            .Report.Start(C_TITLE)
            .Report.File()
            .Page.Start(C_XLS_SHEET, "1")
            .Page.Repeat(1, pageRow)
            For ii As Integer = 0 To PI_List.Count - 1
                Dim line As Integer = ii Mod C_PAGE_LINES
                If ii > 0 AndAlso line = 0 Then
                    .Page.Next(True)
                    .Page.Repeat(1, pageRow)
                    pageNo += 1
                End If
                ' Company, print time and page number are written once per page, on its first
                ' detail line.
                If line = 0 Then
                    .Cell("**KAISYA").Value = gstrKaiRyk
                    ' Formatted with the invariant culture so the date always uses slashes.
                    .Cell("**PRTDATE").Value = Now.ToString("yyyy/MM/dd HH:mm", Globalization.DateTimeFormatInfo.InvariantInfo)
                    .Cell("**PAGE").Value = CStr(pageNo) & "頁"
                End If
                Dim vals() As String = RowValues(PI_List(ii))
                For cc As Integer = 0 To vals.Length - 1
                    ' Row offset line moves each **Dn placeholder down to this supplier's row on
                    ' the current page.
                    .Cell("**D" & CStr(cc + 1), 0, line).Value = vals(cc)
                Next
            Next
            .Page.End()
            .Report.End()
        End With
    End Sub

    Private Sub CellReport1_Error(sender As Object, e As AdvanceSoftware.VBReport8.ReportErrorEventArgs) Handles CellReport1.Error
        ' Errors raised by CellReport1 are passed on to Com02_JudgeVBReportError for handling.
        Com02_JudgeVBReportError(Me.CellReport1, e)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class

Imports AdvanceSoftware.VBReport8

''' <summary>
''' 帳票のプレビュー。VBReport の帳票（SetDocument）をページごとにセルの表で見せ、印刷し、Excel に保存する。
''' PrintDirect と ExcelOutDirect は画面を出さずに印刷・保存する。
''' </summary>
Public Class FRM_COM01_Preview

    ''' <summary>
    ''' Set once in the constructor. The title heads console lines and message boxes, the path feeds
    ''' ExcelPath, and the printer goes to every Print call.
    ''' </summary>
    Private ReadOnly m_Title As String
    Private ReadOnly m_Path As String
    Private ReadOnly m_Printer As String
    ''' <summary>
    ''' Set only through SetDocument. Every print, save and page view reads it, so SetDocument has
    ''' to come before PrintDirect or ExcelOutDirect.
    ''' </summary>
    Private m_Document As ReportDocument
    ''' <summary>
    ''' Zero-based index of the page shown. The buttons move it one step at a time and ShowPage
    ''' pulls it back into range.
    ''' </summary>
    Private m_Page As Integer = 0

    ''' <param name="PI_Title">帳票名（画面のタイトル）</param>
    ''' <param name="PI_Path">Excel 保存先のファイル（拡張子がなければ .xlsx を付ける）</param>
    ''' <param name="PI_Printer">印刷先プリンタ（"" は既定のプリンタ）</param>
    Public Sub New(ByVal PI_Title As String, ByVal PI_Path As String, Optional ByVal PI_Printer As String = "")
        InitializeComponent()
        m_Title = PI_Title
        m_Path = PI_Path
        ' If turns a Nothing printer into "", so Print always receives a string.
        m_Printer = If(PI_Printer, "")
        Me.Text = PI_Title
    End Sub

    ''' <summary>見せる・印刷する帳票</summary>
    Public Sub SetDocument(ByVal PI_Document As ReportDocument)
        m_Document = PI_Document
        m_Page = 0
        ShowPage()
    End Sub

    ''' <summary>画面を出さずに印刷する</summary>
    Public Sub PrintDirect()
        ' Print's result is written to the console together with the title.
        Dim file As String = m_Document.Print(m_Printer)
        Console.WriteLine(m_Title & ": " & file)
    End Sub

    ''' <summary>画面を出さずに Excel ファイル（コンストラクタの保存先）に保存する</summary>
    Public Sub ExcelOutDirect()
        m_Document.SaveAs(ExcelPath())
    End Sub

    Private Function ExcelPath() As String
        ' Backslashes become the platform separator, and an extension is added only when none is
        ' there, so "tmp\Report" gives "tmp\Report.xlsx" on Windows. The directory is created when
        ' needed. The button handler calls this again for its status text and gets the same path.
        Dim path As String = m_Path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        If IO.Path.GetExtension(path) = "" Then path &= ".xlsx"
        Dim dir As String = IO.Path.GetDirectoryName(path)
        If dir <> "" Then IO.Directory.CreateDirectory(dir)
        Return path
    End Function

    Private Sub ShowPage()
        Dim count As Integer = If(m_Document Is Nothing, 0, m_Document.PageCount)
        If count = 0 Then
            dgvPage.DataSource = Nothing
            lblPage.Text = "0 / 0"
        Else
            ' Clamps the index: with 3 pages, 5 becomes 2 and -1 becomes 0.
            m_Page = Math.Min(Math.Max(m_Page, 0), count - 1)
            dgvPage.DataSource = m_Document.GetPageTable(m_Page)
            lblPage.Text = CStr(m_Page + 1) & " / " & CStr(count)
        End If
        ' With no pages, both arrows, print and Excel are all switched off.
        btnPrev.Enabled = m_Page > 0
        btnNext.Enabled = m_Page < count - 1
        btnPrint.Enabled = count > 0
        btnExcel.Enabled = count > 0
    End Sub

    Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrev.Click
        m_Page -= 1
        ShowPage()
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        m_Page += 1
        ShowPage()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        Try
            lblStatus.Text = "印刷しました：" & m_Document.Print(m_Printer)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, m_Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExcel.Click
        Try
            ExcelOutDirect()
            lblStatus.Text = "保存しました：" & ExcelPath()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, m_Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

End Class

Option Explicit On

Imports AdvanceSoftware.VBReport8

''' <summary>
''' 得意先登録　印刷・出力（F10）：得意先コードの範囲の得意先一覧表を、印刷（プレビュー）、エクセル出力、
''' テキスト出力（カンマ区切り）する。帳票の様式は xls の FkHb_ListFmtM32_得意先一覧表.xlsx。
''' </summary>
Public Class FRM_M32_002
    Inherits Form

    ''' <summary>
    ''' Used both as the report and page name and as the file name, under the temporary folder, for
    ''' the default output path and the print preview.
    ''' </summary>
    Private Const C_TITLE As String = "得意先一覧表"
    Private Const C_TEMPLATE As String = "FkHb_ListFmtM32_得意先一覧表.xlsx"
    Private Const C_PAGE_ROWS As Integer = 40        '1ページの明細行数
    Private Const C_FIRST_ROW As Integer = 4         '明細の先頭行（様式の行番号）

    ' 出力する項目（見出し。帳票のセル名は **D1～）
    Private Shared ReadOnly C_COLS() As String = {"ｺｰﾄﾞ", "名称１", "名称２", "略名", "カナ", "郵便番号", "住所１", "住所２",
                                                 "電話番号", "FAX", "営業担当", "請求先", "締切形式", "使用区分"}

    Friend WithEvents txtCdFr As Ctl_GcCdBox
    Friend WithEvents txtCdTo As Ctl_GcCdBox
    Friend WithEvents radPrint As Ctl_ColorRadio
    Friend WithEvents radExcel As Ctl_ColorRadio
    Friend WithEvents radText As Ctl_ColorRadio
    Friend WithEvents txtFilePath As Ctl_GcColorText
    Friend WithEvents btnJikkou As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents CellReport1 As CellReport

    Public Sub New()
        InitializeComponent()
        ' Setting this raises the shared CheckedChanged handler, which disables the file path box
        ' because printing writes no file.
        radPrint.Checked = True
    End Sub

    Private Sub InitializeComponent()
        Dim lblCd As New Label(), lblKara As New Label(), lblOut As New Label(), lblFile As New Label()
        Me.txtCdFr = New Ctl_GcCdBox() : Me.txtCdTo = New Ctl_GcCdBox()
        Me.radPrint = New Ctl_ColorRadio() : Me.radExcel = New Ctl_ColorRadio() : Me.radText = New Ctl_ColorRadio()
        Me.txtFilePath = New Ctl_GcColorText()
        Me.btnJikkou = New Button() : Me.btnClose = New Button()
        Me.CellReport1 = New CellReport()
        Me.SuspendLayout()

        lblCd.Text = "得意先ｺｰﾄﾞ" : lblCd.SetBounds(12, 16, 90, 20)
        Me.txtCdFr.Name = "txtCdFr" : Me.txtCdFr.SetBounds(106, 14, 130, 22)
        lblKara.Text = "～" : lblKara.SetBounds(240, 16, 20, 20)
        Me.txtCdTo.Name = "txtCdTo" : Me.txtCdTo.SetBounds(264, 14, 130, 22)
        For Each box As Ctl_GcCdBox In New Ctl_GcCdBox() {Me.txtCdFr, Me.txtCdTo}
            box.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Toksk
            box.orgNeedValidCheck = False
            box.Format = gusrEditerCharSet_MstCd.Format
            box.ImeMode = gusrEditerCharSet_MstCd.ImeMode
        Next

        lblOut.Text = "出力" : lblOut.SetBounds(12, 46, 90, 20)
        Me.radPrint.Name = "radPrint" : Me.radPrint.Text = "印刷" : Me.radPrint.SetBounds(106, 44, 80, 22)
        Me.radExcel.Name = "radExcel" : Me.radExcel.Text = "エクセル出力" : Me.radExcel.SetBounds(190, 44, 120, 22)
        Me.radText.Name = "radText" : Me.radText.Text = "テキスト出力" : Me.radText.SetBounds(314, 44, 120, 22)

        lblFile.Text = "出力先" : lblFile.SetBounds(12, 76, 90, 20)
        Me.txtFilePath.Name = "txtFilePath" : Me.txtFilePath.SetBounds(106, 74, 340, 22)

        Me.btnJikkou.Name = "btnJikkou" : Me.btnJikkou.Text = "実行" : Me.btnJikkou.SetBounds(272, 110, 84, 30)
        Me.btnClose.Name = "btnClose" : Me.btnClose.Text = "閉じる" : Me.btnClose.SetBounds(362, 110, 84, 30)
        Me.btnClose.DialogResult = DialogResult.Cancel

        Dim i As Integer = 0
        For Each ctl As Control In New Control() {lblCd, Me.txtCdFr, lblKara, Me.txtCdTo, lblOut, Me.radPrint, Me.radExcel, Me.radText,
                                                  lblFile, Me.txtFilePath, Me.btnJikkou, Me.btnClose}
            ctl.TabIndex = i
            i += 1
            Me.Controls.Add(ctl)
        Next

        Me.Name = "FRM_M32_002"
        Me.Text = "得意先登録　印刷、出力"
        Me.Font = New Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.ClientSize = New Size(458, 152)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.CancelButton = Me.btnClose
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>出力の種類（印刷はファイルを使わない）</summary>
    Private ReadOnly Property OutType As MstDef.defMstOutListType
        Get
            ' Returns Text whenever Excel is not checked, including when Print is checked, so
            ' callers test radPrint first.
            Return If(radExcel.Checked, MstDef.defMstOutListType.Excel, MstDef.defMstOutListType.Text)
        End Get
    End Property

    ''' <summary>出力の種類に合わせて出力先のファイル名を変える</summary>
    Private Sub radPrint_CheckedChanged(sender As Object, e As EventArgs) Handles radPrint.CheckedChanged, radExcel.CheckedChanged, radText.CheckedChanged
        ' Each switch raises the handler twice, once for the radio being cleared and once for the
        ' one being checked; only the checked one goes on.
        If Not CType(sender, RadioButton).Checked Then Exit Sub
        txtFilePath.Enabled = Not radPrint.Checked
        If radPrint.Checked Then Exit Sub
        Dim path As String = txtFilePath.Text
        If path = "" Then path = FK01.gstrMyTmpDirNm & "\" & C_TITLE
        ' Only the extension is replaced, so a typed folder and name survive a switch, e.g.
        ' "...\得意先一覧表.csv" becomes "...\得意先一覧表.xlsx" when Excel is chosen.
        txtFilePath.Text = IO.Path.ChangeExtension(path, If(OutType = MstDef.defMstOutListType.Excel, ".xlsx", ".csv"))
    End Sub

    Private Sub btnJikkou_Click(sender As Object, e As EventArgs) Handles btnJikkou.Click
        Dim msg As String = ""
        Dim lst As New List(Of CLS_M32_Toksk.gtypToksk)
        Try
            ' A file path is required only for Excel and text output.
            If Not radPrint.Checked AndAlso Trim(txtFilePath.Text) = "" Then
                msg = "出力先を入力して下さい。"
                Exit Try
            End If

            Me.Cursor = Cursors.WaitCursor
            Dim cls As New CLS_M32_Toksk(FK01.gcnnMain)
            cls.m_Joken.Initialize()
            cls.m_Joken.Cd1 = Trim(txtCdFr.Text)
            cls.m_Joken.Cd2 = Trim(txtCdTo.Text)
            Dim rtn As Integer = cls.GetToksk(lst, msg)
            ' A negative result ends here with msg as GetToksk left it, and the Finally block
            ' shows it.
            If rtn < 0 Then Exit Try
            If rtn = Com01Def.FNC_INV Then
                msg = "出力するデータがありません。"
                Exit Try
            End If

            Dim path As String = Trim(txtFilePath.Text)
            ' Text output is written straight from the list, and the cell report is not built.
            If Not radPrint.Checked AndAlso OutType = MstDef.defMstOutListType.Text Then
                WriteText(lst, path)
                MessageBox.Show("出力しました：" & path, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If

            MakeReport(lst)
            ' Printing gives the preview a path in the temporary folder, while Excel output goes
            ' to the user's path.
            Using frm As New FRM_COM01_Preview(C_TITLE, If(radPrint.Checked, FK01.gstrMyTmpDirNm & "\" & C_TITLE, path))
                frm.SetDocument(CellReport1.GetDocument(C_TITLE))
                If radPrint.Checked Then
                    ' The cursor is reset before the modal preview so that it is not shown with
                    ' the wait cursor.
                    Me.Cursor = Cursors.Default
                    frm.ShowDialog(Me)
                Else
                    frm.ExcelOutDirect()
                    MessageBox.Show("出力しました：" & path, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Using

        Catch ex As Exception
            msg = ex.Message
        Finally
            Me.Cursor = Cursors.Default
            ' Every message is shown here, exactly once. An empty msg means success or a completed
            ' print.
            If msg <> "" Then MessageBox.Show(msg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>一覧の一行の値（C_COLS の順）</summary>
    Private Function RowValues(ByRef PI_Toksk As CLS_M32_Toksk.gtypToksk) As String()
        With PI_Toksk
            ' The order must match C_COLS, because WriteText writes C_COLS as the header and
            ' MakeReport puts element k into cell **D(k+1).
            Return New String() {Trim(.CD), Trim(.NM1), Trim(.NM2), Trim(.RM), Trim(.KM), Trim(.POST_NO), Trim(.ADR1), Trim(.ADR2),
                                 Trim(.TELNO), Trim(.FAXNO), Trim(.EIG_TNT_RM), Trim(.SEQSK_CD), SimeText(PI_Toksk),
                                 MstDef.GetValListNm(MDL_M32_Main.m_listSiyoKbn, CInt(.SIYO_KBN))}
        End With
    End Function

    ''' <summary>締切形式の文字（月締 締日／週締 曜日／都度請求）</summary>
    Private Shared Function SimeText(ByRef PI_Toksk As CLS_M32_Toksk.gtypToksk) As String
        With PI_Toksk
            Select Case CInt(.SIME_TYPE)
                Case FKDef.genmSimeType.Tuki
                    Dim days As New List(Of String)
                    For Each d As Integer In New Integer() {.SIME_YMD1, .SIME_YMD2, .SIME_YMD3}
                        ' Zero days are skipped and 99 prints as month-end, e.g. 10, 20, 99 gives
                        ' "月締 10日・20日・末日".
                        If d <> 0 Then days.Add(If(d = 99, "末", CStr(d)) & "日")
                    Next
                    Return "月締 " & String.Join("・", days)
                Case FKDef.genmSimeType.Syu
                    ' Codes 91 to 97 index the weekday string, e.g. 93 gives "水曜"; any other value
                    ' prints as a plain number.
                    Return "週締 " & If(.SIME_YMD1 >= 91 AndAlso .SIME_YMD1 <= 97, "月火水木金土日".Substring(.SIME_YMD1 - 91, 1) & "曜", CStr(.SIME_YMD1))
                Case Else
                    Return "都度請求"
            End Select
        End With
    End Function

    ''' <summary>得意先一覧表（様式の明細行に C_PAGE_ROWS 件ずつ、見出しは毎ページ）</summary>
    Private Sub MakeReport(ByVal PI_List As List(Of CLS_M32_Toksk.gtypToksk))
        ' Rounds up, e.g. 85 rows give (85 + 39) \ 40 = 3 pages. An empty list gives 0 pages, so
        ' no page is started.
        Dim pageCnt As Integer = (PI_List.Count + C_PAGE_ROWS - 1) \ C_PAGE_ROWS
        With CellReport1
            .FileName = FK01.gstrXlsDirNm & "\" & C_TEMPLATE
            .Report.Start(C_TITLE)
            .Report.File()
            For pg As Integer = 0 To pageCnt - 1
                If pg = 0 Then .Page.Start(C_TITLE, "1") Else .Page.Next(True)
                ' Rows 1 to 43 (4 + 40 - 1) are passed, covering the heading rows above
                ' C_FIRST_ROW and the 40 detail rows.
                .Page.Repeat(1, C_FIRST_ROW + C_PAGE_ROWS - 1)
                .Cell("**KAISYA").Value = FK01.gstrKaiRyk
                .Cell("**PRTDATE").Value = Now.ToString("yyyy/MM/dd HH:mm", Globalization.DateTimeFormatInfo.InvariantInfo)
                .Cell("**PAGE").Value = CStr(pg + 1) & " / " & CStr(pageCnt)
                For n As Integer = 0 To C_PAGE_ROWS - 1
                    Dim idx As Integer = pg * C_PAGE_ROWS + n
                    If idx >= PI_List.Count Then Exit For
                    Dim vals() As String = RowValues(PI_List(idx))
                    For k As Integer = 0 To vals.Length - 1
                        ' The third argument is the row offset from the named cell, so line n of
                        ' the page lands n rows below **D1 to **D14.
                        .Cell("**D" & CStr(k + 1), 0, n).Value = vals(k)
                    Next
                Next
            Next
            .Page.End()
            .Report.End()
        End With
    End Sub

    Private Sub CellReport1_Error(sender As Object, e As ReportErrorEventArgs) Handles CellReport1.Error
        Com02_JudgeVBReportError(Me.CellReport1, e)
    End Sub

    ''' <summary>テキスト出力：見出し行と一行一得意先のカンマ区切り（Shift-JIS）</summary>
    Private Sub WriteText(ByVal PI_List As List(Of CLS_M32_Toksk.gtypToksk), ByVal PI_Path As String)
        ' Backslashes are normalised to the platform separator before the folder part is taken.
        Dim path As String = PI_Path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim dir As String = IO.Path.GetDirectoryName(path)
        ' Creates the missing folders; a bare file name has no folder part, so nothing is created.
        If dir <> "" Then IO.Directory.CreateDirectory(dir)
        ' False overwrites any existing file instead of appending to it.
        Using sw As New IO.StreamWriter(path, False, System.Text.Encoding.GetEncoding("shift_jis"))
            sw.WriteLine(String.Join(",", Array.ConvertAll(C_COLS, AddressOf Csv)))
            For Each toksk As CLS_M32_Toksk.gtypToksk In PI_List
                sw.WriteLine(String.Join(",", Array.ConvertAll(RowValues(toksk), AddressOf Csv)))
            Next
        End Using
    End Sub

    Private Shared Function Csv(ByVal PI_Val As String) As String
        PI_Val = If(PI_Val, "")
        ' A field is quoted only if it contains a comma, quote or line break, with inner quotes
        ' doubled, e.g. a,"b becomes "a,""b".
        If PI_Val.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return PI_Val
        Return """" & PI_Val.Replace("""", """""") & """"
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' CellReport1 is created in code and not placed in a components container, so it is
        ' disposed here.
        If disposing Then CellReport1.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class

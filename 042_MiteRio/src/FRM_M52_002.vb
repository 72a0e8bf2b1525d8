Option Explicit On

Imports AdvanceSoftware.VBReport8

''' <summary>
''' 商品登録　印刷・出力：商品コードの範囲と使用区分で商品マスタを読み、商品一覧表を印刷（プレビュー）、
''' エクセル出力、テキスト出力（カンマ区切り）する。帳票の様式は xls の FkHb_ListFmtM52_商品一覧表.xlsx。
''' </summary>
Public Class FRM_M52_002
    Inherits Form

    ''' <summary>
    ''' Title used as the report and page name, the preview caption, and the default file name under
    ''' the temp folder.
    ''' </summary>
    Private Const C_TITLE As String = "商品一覧表"
    Private Const C_TEMPLATE As String = "FkHb_ListFmtM52_商品一覧表.xlsx"
    ''' <summary>
    ''' Detail rows per page; it also sets how many template rows each page repeats and how the list
    ''' is split into pages.
    ''' </summary>
    Private Const C_PAGE_ROWS As Integer = 40        '1ページの明細行数
    ''' <summary>
    ''' With 40 rows per page, rows 1 to 44 (5 + 40 - 1) of the template make up one page.
    ''' </summary>
    Private Const C_FIRST_ROW As Integer = 5         '明細の先頭行（様式の行番号）

    ' 出力する項目（見出し、帳票のセル名）
    Private ReadOnly m_Koumoku() As String = {"ｺｰﾄﾞ", "品名", "規格", "略名", "単位", "倉庫", "仕入先",
                                             "標準原価単価", "標準売上単価", "標準仕入単価", "在庫単価", "使用区分"}

    Friend WithEvents txtHinCdFr As Ctl_GcCdBox
    Friend WithEvents txtHinCdTo As Ctl_GcCdBox
    Friend WithEvents chkSiyoOn As Ctl_ColorCheck
    Friend WithEvents chkSiyoOff As Ctl_ColorCheck
    Friend WithEvents radPrint As Ctl_ColorRadio
    Friend WithEvents radExcel As Ctl_ColorRadio
    Friend WithEvents radText As Ctl_ColorRadio
    Friend WithEvents txtFilePath As Ctl_GcColorText
    Friend WithEvents btnJikkou As Button
    Friend WithEvents btnClose As Button
    Private lblHinCd As Label
    Private lblKara As Label
    Private lblSiyo As Label
    Private lblSyuturyoku As Label
    Private lblFile As Label

    Public Sub New()
        InitializeComponent()
        ' Checking this raises the shared CheckedChanged handler, so the output path box starts
        ' disabled.
        radPrint.Checked = True
    End Sub

    Private Sub InitializeComponent()
        Me.lblHinCd = New Label() : Me.lblKara = New Label() : Me.lblSiyo = New Label()
        Me.lblSyuturyoku = New Label() : Me.lblFile = New Label()
        Me.txtHinCdFr = New Ctl_GcCdBox() : Me.txtHinCdTo = New Ctl_GcCdBox()
        Me.chkSiyoOn = New Ctl_ColorCheck() : Me.chkSiyoOff = New Ctl_ColorCheck()
        Me.radPrint = New Ctl_ColorRadio() : Me.radExcel = New Ctl_ColorRadio() : Me.radText = New Ctl_ColorRadio()
        Me.txtFilePath = New Ctl_GcColorText()
        Me.btnJikkou = New Button() : Me.btnClose = New Button()
        Me.SuspendLayout()

        Me.lblHinCd.Text = "商品ｺｰﾄﾞ" : Me.lblHinCd.SetBounds(12, 14, 80, 20)
        Me.txtHinCdFr.Name = "txtHinCdFr" : Me.txtHinCdFr.SetBounds(96, 14, 120, 20)
        Me.lblKara.Text = "～" : Me.lblKara.SetBounds(220, 14, 20, 20)
        Me.txtHinCdTo.Name = "txtHinCdTo" : Me.txtHinCdTo.SetBounds(244, 14, 120, 20)
        For Each box As Ctl_GcCdBox In New Ctl_GcCdBox() {Me.txtHinCdFr, Me.txtHinCdTo}
            box.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Hin
            box.orgNeedValidCheck = False
            box.Format = "Aa9#"
            box.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
            box.ImeMode = ImeMode.Disable
        Next

        Me.lblSiyo.Text = "使用区分" : Me.lblSiyo.SetBounds(12, 42, 80, 20)
        Me.chkSiyoOn.Name = "chkSiyoOn" : Me.chkSiyoOn.Text = "使用する" : Me.chkSiyoOn.Checked = True : Me.chkSiyoOn.SetBounds(96, 42, 100, 20)
        Me.chkSiyoOff.Name = "chkSiyoOff" : Me.chkSiyoOff.Text = "使用しない" : Me.chkSiyoOff.Checked = True : Me.chkSiyoOff.SetBounds(200, 42, 110, 20)

        Me.lblSyuturyoku.Text = "出力" : Me.lblSyuturyoku.SetBounds(12, 70, 80, 20)
        Me.radPrint.Name = "radPrint" : Me.radPrint.Text = "印刷" : Me.radPrint.SetBounds(96, 70, 80, 20)
        Me.radExcel.Name = "radExcel" : Me.radExcel.Text = "エクセル出力" : Me.radExcel.SetBounds(180, 70, 120, 20)
        Me.radText.Name = "radText" : Me.radText.Text = "テキスト出力" : Me.radText.SetBounds(304, 70, 120, 20)

        Me.lblFile.Text = "出力先" : Me.lblFile.SetBounds(12, 98, 80, 20)
        Me.txtFilePath.Name = "txtFilePath" : Me.txtFilePath.SetBounds(96, 98, 340, 20)

        Me.btnJikkou.Name = "btnJikkou" : Me.btnJikkou.Text = "実行" : Me.btnJikkou.SetBounds(262, 132, 84, 30)
        Me.btnClose.Name = "btnClose" : Me.btnClose.Text = "閉じる" : Me.btnClose.SetBounds(352, 132, 84, 30)
        Me.btnClose.DialogResult = DialogResult.Cancel

        Dim i As Integer = 0
        For Each ctl As Control In New Control() {Me.lblHinCd, Me.txtHinCdFr, Me.lblKara, Me.txtHinCdTo, Me.lblSiyo, Me.chkSiyoOn, Me.chkSiyoOff,
                                                  Me.lblSyuturyoku, Me.radPrint, Me.radExcel, Me.radText, Me.lblFile, Me.txtFilePath,
                                                  Me.btnJikkou, Me.btnClose}
            ctl.TabIndex = i
            i += 1
            Me.Controls.Add(ctl)
        Next

        Me.Name = "FRM_M52_002"
        Me.Text = "商品登録　印刷、出力"
        Me.Font = New Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.ClientSize = New Size(448, 174)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.CancelButton = Me.btnClose
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>出力の種類に合わせて出力先のファイル名を変える（印刷では使わない）</summary>
    Private Sub radPrint_CheckedChanged(sender As Object, e As EventArgs) Handles radPrint.CheckedChanged, radExcel.CheckedChanged, radText.CheckedChanged
        ' CheckedChanged fires both for the button being cleared and for the one being set, so
        ' only the newly checked button runs the rest.
        If Not CType(sender, RadioButton).Checked Then Exit Sub
        txtFilePath.Enabled = Not radPrint.Checked
        If radPrint.Checked Then Exit Sub
        Dim path As String = txtFilePath.Text
        ' An empty path falls back to the title in the temp folder.
        If path = "" Then path = IO.Path.Combine(FK01.gstrMyTmpDirNm, C_TITLE)
        ' Only the extension is swapped, so the folder and name the user typed are kept: switching
        ' from Excel to text turns a .xlsx path into a .csv path.
        txtFilePath.Text = IO.Path.ChangeExtension(path, If(radExcel.Checked, ".xlsx", ".csv"))
    End Sub

    Private Sub btnJikkou_Click(sender As Object, e As EventArgs) Handles btnJikkou.Click
        Dim msg As String = ""
        Dim lst As New List(Of CLS_M52_Hin.gtypHin)
        Try
            ' Both boxes checked is allowed; neither line below then sets SiyoKbn, so the value
            ' left by Initialize applies.
            If Not chkSiyoOn.Checked AndAlso Not chkSiyoOff.Checked Then
                msg = "使用区分を選択して下さい。"
                Exit Try
            End If
            If Not radPrint.Checked AndAlso Trim(txtFilePath.Text) = "" Then
                msg = "出力先を入力して下さい。"
                Exit Try
            End If

            With MDL_M52_Main.m_clsHin
                ' The search object is shared with the copy dialog, so its conditions are reset
                ' before each search.
                .m_Joken.Initialize()
                .m_Joken.Cd1 = Trim(txtHinCdFr.Text)
                .m_Joken.Cd2 = Trim(txtHinCdTo.Text)
                If chkSiyoOn.Checked AndAlso Not chkSiyoOff.Checked Then .m_Joken.SiyoKbn = MstDef.defFindSiyoKbn.SiyoOn
                If chkSiyoOff.Checked AndAlso Not chkSiyoOn.Checked Then .m_Joken.SiyoKbn = MstDef.defFindSiyoKbn.SiyoOff
                Dim rtn As Integer = .GetHin(lst, msg)
                ' A negative result ends here and shows whatever message GetHin put into msg.
                If rtn < 0 Then Exit Try
                If rtn = Com01Def.FNC_INV Then
                    msg = "出力するデータがありません。"
                    Exit Try
                End If
            End With

            Me.Cursor = Cursors.WaitCursor
            If radText.Checked Then
                WriteText(lst, Trim(txtFilePath.Text))
                MessageBox.Show("出力しました：" & Trim(txtFilePath.Text), "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Using rpt As New CellReport()
                    MakeReport(rpt, lst)
                    ' Excel output passes the user's path; print preview passes the default temp
                    ' path.
                    Using frm As New FRM_COM01_Preview(C_TITLE, If(radExcel.Checked, Trim(txtFilePath.Text), IO.Path.Combine(FK01.gstrMyTmpDirNm, C_TITLE)))
                        frm.SetDocument(rpt.GetDocument(C_TITLE))
                        If radExcel.Checked Then
                            frm.ExcelOutDirect()
                            MessageBox.Show("出力しました：" & Trim(txtFilePath.Text), "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            frm.ShowDialog(Me)
                        End If
                    End Using
                End Using
            End If

        Catch ex As Exception
            msg = ex.Message
        Finally
            ' Runs on every exit path, so the wait cursor is cleared after errors and validation
            ' failures too.
            Me.Cursor = Cursors.Default
            If msg <> "" Then MessageBox.Show(msg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>一覧の一行の値（m_Koumoku の順）</summary>
    Private Function RowValues(ByRef PI_Hin As CLS_M52_Hin.gtypHin) As Object()
        ' The value order must match m_Koumoku, because MakeReport pairs values with cell names by
        ' index and WriteText pairs them with the header by index.
        Return New Object() {PI_Hin.CD, PI_Hin.NM1, PI_Hin.NM2, PI_Hin.RM, PI_Hin.TANI_NM, PI_Hin.SOUKO_RM, PI_Hin.SIRSK_RM,
                             PI_Hin.HGEN_TNK_NUKI, PI_Hin.HURI_TNK_NUKI, PI_Hin.HSIR_TNK_NUKI, PI_Hin.ZAIKO_TNK_NUKI,
                             If(PI_Hin.SIYO_KBN = FKDef.genmSiyoKbn.SiyoOn, "使用する", "使用しない")}
    End Function

    ''' <summary>商品一覧表（様式の明細行に C_PAGE_ROWS 件ずつ）</summary>
    Private Sub MakeReport(ByVal PI_Rpt As CellReport, ByVal PI_List As List(Of CLS_M52_Hin.gtypHin))
        Dim joken As String = "商品ｺｰﾄﾞ：" & Trim(txtHinCdFr.Text) & " ～ " & Trim(txtHinCdTo.Text)
        PI_Rpt.FileName = IO.Path.Combine(FK01.gstrXlsDirNm, C_TEMPLATE)
        PI_Rpt.Report.Start(C_TITLE)
        PI_Rpt.Report.File()
        ' Ceiling division: 85 items give (85 + 39) \ 40 = 3 pages. An empty list gives 0, and the
        ' loop does not run.
        Dim pageCnt As Integer = (PI_List.Count + C_PAGE_ROWS - 1) \ C_PAGE_ROWS
        For pg As Integer = 0 To pageCnt - 1
            ' Only the first page is started. Each later page is added with Page.Next.
            If pg = 0 Then PI_Rpt.Page.Start(C_TITLE, "1") Else PI_Rpt.Page.Next(True)
            PI_Rpt.Page.Repeat(1, C_FIRST_ROW + C_PAGE_ROWS - 1)
            ' The header cells are written again on every page so each page carries the date,
            ' company name, range and page count.
            PI_Rpt.Cell("**作成日").Value = Now.ToString("yyyy/MM/dd HH:mm")
            PI_Rpt.Cell("**会社略名").Value = FK01.gstrKaiRyk
            PI_Rpt.Cell("**出力範囲").Value = joken
            PI_Rpt.Cell("**頁").Value = (pg + 1) & " / " & pageCnt
            For n As Integer = 0 To C_PAGE_ROWS - 1
                ' Flat index into the list: page 1, row 5 gives 1 * 40 + 5 = 45. The last page
                ' stops once the list runs out.
                Dim idx As Integer = pg * C_PAGE_ROWS + n
                If idx >= PI_List.Count Then Exit For
                Dim vals() As Object = RowValues(PI_List(idx))
                For k As Integer = 0 To m_Koumoku.Length - 1
                    ' Each value goes to the template cell named "**" plus its heading, on detail
                    ' row n of the current page.
                    PI_Rpt.Cell("**" & m_Koumoku(k), 0, n).Value = vals(k)
                Next
            Next
        Next
        PI_Rpt.Page.End()
        PI_Rpt.Report.End()
    End Sub

    ''' <summary>テキスト出力：見出し行と一行一商品のカンマ区切り（Shift-JIS）</summary>
    Private Sub WriteText(ByVal PI_List As List(Of CLS_M52_Hin.gtypHin), ByVal PI_Path As String)
        ' Backslashes become the platform separator before the folder is taken from the path.
        Dim path As String = PI_Path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim dir As String = IO.Path.GetDirectoryName(path)
        ' A bare file name has no folder part, so nothing is created for it.
        If dir <> "" Then IO.Directory.CreateDirectory(dir)
        ' False overwrites an existing file instead of appending to it.
        Using sw As New IO.StreamWriter(path, False, System.Text.Encoding.GetEncoding("shift_jis"))
            sw.WriteLine(String.Join(",", m_Koumoku.Select(Function(k) Csv(k))))
            For Each hin As CLS_M52_Hin.gtypHin In PI_List
                sw.WriteLine(String.Join(",", RowValues(hin).Select(Function(v) Csv(CStr(v)))))
            Next
        End Using
    End Sub

    Private Shared Function Csv(ByVal PI_Val As String) As String
        ' Nothing is treated as empty. Values are trimmed before quoting.
        PI_Val = If(PI_Val, "").Trim()
        ' A value is quoted only when it contains a comma, a quote or a line break. Embedded
        ' quotes are doubled, so a"b becomes "a""b".
        If PI_Val.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return PI_Val
        Return """" & PI_Val.Replace("""", """""") & """"
    End Function

End Class

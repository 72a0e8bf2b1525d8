' Builds a profit-and-loss report in an Excel template from the first table of `_dataSet`, with
' one detail block per data row and a bold grand-total block at the end. `PrintData` opens the
' report and fills the header cells once. It then loops over the rows, calling `KaiPage` before
' each block so that a new page is started, with its header refilled, whenever the block would not
' fit. Both methods share `m_xlsOutRowCount`, the row offset of the next block on the current
' page: `PrintData` advances it by `m_Design_Rows` after each block, and `KaiPage` resets it to
' zero after a page break. Column totals build up in `_subtotals` while rows are written and are
' printed after the loop. `PrintData` returns 0 only when everything completes and -255 on
' cancellation, on a `PrintKeisen` failure or on an exception.
#Region " 共通項目 "

Option Strict On
Option Explicit On
Imports System.Text
#End Region

''' <summary>
''' 商品損益一覧表
''' </summary>
Partial Public Class ProductProfitListForm
    Inherits FRM_COM01_001

#Region "メンバー変数宣言"
    'DataSet

    '印字条件

    'テンプレート設計時の変数



#End Region

#Region "印刷処理 "
    ''' <summary>
    ''' 印刷処理
    ''' </summary>
    ''' <param name="PI_ForExcel">True ⇒ Excelに出力</param>
    Private Function PrintData(ByVal PI_ForExcel As Boolean) As Integer

        ' Cancellation and exceptions both put their text here, and the Finally block shows a
        ' message box whenever it is non-empty.
        Dim L_ErrMsg As String = ""
        Dim L_sTable As DataTable
        Dim L_Row As Integer
        ' Stays -255 unless execution reaches the end of the Try block, so every Exit Try and
        ' every exception returns -255.
        Dim L_Ret As Integer = -255

        Try

#Region "初期設定 "
            'DataSet
            L_sTable = _dataSet.Tables(0)

            ' All `Cell`, `Pos`, `Page` and `Report` calls below act on this one report object, so
            ' the start, page and end calls must stay in this order around the cell writes.
            With XlsxReport1
                'プログレスバーの進捗数を設定
                m_frmSyori.SetBarValue(L_sTable.Rows.Count, 0, 0)

                ' The template path is the global Excel directory joined with the template file
                ' name held by the form.
                .FileName = gstrXlsDirNm & "\" & m_ExcelTemplateNm

                ' The report has to be started and its file opened before `Page.Start` can select
                ' the design sheet and before any cell can be written.
                .Report.Start("商品損益一覧表")
                .Report.File()
#End Region

                'ページスタート
                .Page.Start(m_Design_ShtNm, "1")
#Region "ページ設定"
                ' ヘッダーリピート
                .Page.Repeat(1, m_Design_PageRow)
#End Region

#Region "ヘッダー設定 "
                ' Cells addressed only by a `**` marker, with no row argument, receive header
                ' values that are not repeated per detail block.
                .Cell("**会社コード").Value = gstrKaiCd
                .Cell("**会社略名").Value = gstrKaiRyk

                .Cell("**帳票種類").Value = ReportTypeCombo.Text

                '並び順
                If m_Joken.Sort = Sort.ByCode Then
                    .Cell("**並び順").Value = "ｺｰﾄﾞ順"
                ElseIf m_Joken.Sort = Sort.SonekiKin Then
                    .Cell("**並び順").Value = "損益金額"
                Else
                    .Cell("**並び順").Value = "利益率"
                End If

                ' Both period bounds are expected as 8-character strings: characters 0–3 become
                ' the year, 4–5 the month and 6–7 the day. A shorter string makes `Substring`
                ' throw, and the Catch block turns that into the message box.
                .Cell("**出力期間").Value = m_Joken.KikanFr.Substring(0, 4) & "年" & _
                                           m_Joken.KikanFr.Substring(4, 2) & "月" & _
                                           m_Joken.KikanFr.Substring(6, 2) & "日 ～ " & _
                                           m_Joken.KikanTo.Substring(0, 4) & "年" & _
                                           m_Joken.KikanTo.Substring(4, 2) & "月" & _
                                           m_Joken.KikanTo.Substring(6, 2) & "日"
                ' The invariant format info keeps the `/` separators literal whatever the current
                ' culture is.
                .Cell("**作成日").Value = Now.ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "作成"
                .Cell("**商品区分").Value = "商品区分： " & m_Joken.HinKbn1 & " " & m_Joken.HinKbn1 & " " & m_Joken.HinKbn2 & " " & m_Joken.HinKbn2 & " " & m_Joken.HinKbn3 & " " & m_Joken.HinKbn3 & " " & _
                                            m_Joken.HinKbn4 & " " & m_Joken.HinKbn4 & " " & m_Joken.HinKbn5 & " " & m_Joken.HinKbn5 & " "


                ' The profit-rate filter note is written only when that filter is on. `RituSwitch`
                ' 0 gives the "at or above" wording and any other value gives "at or below".
                If m_Joken.Ritubasui = True AndAlso m_Joken.Ritubasui Then

                    If m_Joken.RituSwitch = 0 Then

                        .Cell("**利益率指定").Value = "利益率" & CStr(m_Joken.Ritu) & "％以上を出力"
                    Else
                        .Cell("**利益率指定").Value = "利益率" & CStr(m_Joken.Ritu) & "％以下を出力"
                    End If

                End If

                ' The zero-exclusion note is written only when that option is set, so otherwise
                ' the cell keeps its template content.
                If m_Joken.JogaiZero = True Then
                    .Cell("**全て0除外").Value = "全て0は除外"
                End If

                ' The opening-stock column title is taken from `KikanFrZen`, while the
                ' closing-stock title below uses the end of the output period.
                .Cell("**前月在庫ﾀｲﾄﾙ").Value = m_Joken.KikanFrZen.Substring(0, 4) & "年" & _
                                           m_Joken.KikanFrZen.Substring(4, 2) & "月" & _
                                           m_Joken.KikanFrZen.Substring(6, 2) & "日在庫"
                .Cell("**当月在庫ﾀｲﾄﾙ").Value = m_Joken.KikanTo.Substring(0, 4) & "年" & _
                                           m_Joken.KikanTo.Substring(4, 2) & "月" & _
                                           m_Joken.KikanTo.Substring(6, 2) & "日在庫"


                ' Picks the code and name column titles for the chosen grouping. `Bnr1` to `Bnr6`
                ' build titles from the global category names, `Hin` uses fixed product titles and
                ' also prints the selected code range, and any other value leaves these cells
                ' unchanged.
                Select Case m_Joken.Tyohyo

                    Case PrintTargetKind.Bnr1
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR1 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR1 & "名"
                    Case PrintTargetKind.Bnr2
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR2 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR2 & "名"
                    Case PrintTargetKind.Bnr3
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR3 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR3 & "名"
                    Case PrintTargetKind.Bnr4
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR4 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR4 & "名"
                    Case PrintTargetKind.Bnr5
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR5 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR5 & "名"
                    Case PrintTargetKind.Bnr6
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR6 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR6 & "名"
                    Case PrintTargetKind.Hin
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = "商品ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = "商品略名"

                        .Cell("**範囲選択").Value = "商品ｺｰﾄﾞ出力範囲【" & txtHinCdFr.Text & "】 " & _
                                                    ItemNameFrom.Text & " ～ 【" & _
                                                    txtHinCdTo.Text & "】 " & ItemNameTo.Text
                 End Select


#End Region

                ' The offset starts at zero so that the first `KaiPage` check measures from
                ' `m_Design_StartRow`.
                m_xlsOutRowCount = 0

                ' Runs once per data row. With an empty table the loop is skipped and only the
                ' total block is written.
                For L_Row = 0 To L_sTable.Rows.Count - 1

                    '会社ヘッダー
                    Call KaiPage("", "", False, PI_ForExcel)

#Region "明細表示 "

                    ' The offset is captured before it is advanced, so every field of this row
                    ' goes into the same block. It is passed as the row argument of `Cell` so that
                    ' values land in this block rather than on the marker itself.
                    Dim L_linePos As Integer
                    L_linePos = m_xlsOutRowCount

                    '# フォーマット設定 #####################################################################
                    .Cell("**前月在庫数量", , L_linePos).Attr.Format = gstrFmtSurSyosuDisp
                    ' Quantity cells use the shared decimal display format, and amount cells use a
                    ' thousands separator with no decimals, so 1234567 shows as 1,234,567.
                    .Cell("**前月在庫金額", , L_linePos).Attr.Format = "#,##0"

                    .Cell("**仕入数量", , L_linePos).Attr.Format = gstrFmtSurSyosuDisp
                    .Cell("**仕入金額", , L_linePos).Attr.Format = "#,##0"

                    .Cell("**入出庫数量", , L_linePos).Attr.Format = gstrFmtSurSyosuDisp
                    .Cell("**入出庫金額", , L_linePos).Attr.Format = "#,##0"

                    .Cell("**商品振替数量", , L_linePos).Attr.Format = gstrFmtSurSyosuDisp
                    .Cell("**商品振替金額", , L_linePos).Attr.Format = "#,##0"

                    .Cell("**売上数量", , L_linePos).Attr.Format = gstrFmtSurSyosuDisp
                    .Cell("**売上金額", , L_linePos).Attr.Format = "#,##0"

                    .Cell("**当月在庫数量", , L_linePos).Attr.Format = gstrFmtSurSyosuDisp
                    .Cell("**当月在庫金額", , L_linePos).Attr.Format = "#,##0"

                    .Cell("**売上原価", , L_linePos).Attr.Format = "#,##0"
                    .Cell("**損益", , L_linePos).Attr.Format = "#,##0"
                    '# フォーマット設定 #####################################################################

                    .Cell("**倉庫名").Value = "全て"


                    'コード
                    .Cell("**ｺｰﾄﾞ", , L_linePos).Value = L_sTable.Rows(L_Row)("CD")

                    '社内名
                    .Cell("**略名", , L_linePos).Value = L_sTable.Rows(L_Row)("NM")

                    ' Only report type index 6 fills the valuation-method column.
                    If ReportTypeCombo.SelectedIndex = 6 Then
                        .Cell("**棚卸評価法", , L_linePos).Value = L_sTable.Rows(L_Row)("TANA_HOU_NM")
                    End If

                    '前月在庫数量
                    .Cell("**前月在庫数量", , L_linePos).Value = L_sTable.Rows(L_Row)("ZEN_ZAN_SUR")

                    '前月在庫金額
                    .Cell("**前月在庫金額", , L_linePos).Value = L_sTable.Rows(L_Row)("ZEN_ZAN_KIN")

                    '仕入数量
                    .Cell("**仕入数量", , L_linePos).Value = L_sTable.Rows(L_Row)("SIR_SUR")


                    '仕入金額
                    .Cell("**仕入金額", , L_linePos).Value = L_sTable.Rows(L_Row)("SIR_KIN")

                    '入出庫数量
                    .Cell("**入出庫数量", , L_linePos).Value = CDec(L_sTable.Rows(L_Row)("NYUSYU_SUR"))

                    '入出庫金額
                    .Cell("**入出庫金額", , L_linePos).Value = CDec(L_sTable.Rows(L_Row)("NYUSYU_KIN"))

                    '商品振替数量
                    .Cell("**商品振替数量", , L_linePos).Value = CDec(L_sTable.Rows(L_Row)("PRD_SUR"))

                    '商品振替金額
                    .Cell("**商品振替金額", , L_linePos).Value = CDec(L_sTable.Rows(L_Row)("PRD_KIN"))

                    '売上数量
                    .Cell("**売上数量", , L_linePos).Value = L_sTable.Rows(L_Row)("URI_SUR")

                    '売上金額
                    .Cell("**売上金額", , L_linePos).Value = L_sTable.Rows(L_Row)("URI_KIN")


                    '当月在庫数量
                    .Cell("**当月在庫数量", , L_linePos).Value = L_sTable.Rows(L_Row)("KON_ZAN_SUR")

                    '当月在庫金額
                    .Cell("**当月在庫金額", , L_linePos).Value = L_sTable.Rows(L_Row)("KON_ZAN_KIN")

                    '売上原価
                    .Cell("**売上原価", , L_linePos).Value = L_sTable.Rows(L_Row)("GENKA")

                    '損益
                    .Cell("**損益", , L_linePos).Value = L_sTable.Rows(L_Row)("SONEKI")

                    '利益率
                    .Cell("**利益率", , L_linePos).Value = L_sTable.Rows(L_Row)("RITU")

                    '総計
                    _subtotals.Zen_Zan_Sur_Kei += CDec(L_sTable.Rows(L_Row)("ZEN_ZAN_SUR"))
                    ' Each column is converted with `CDec` before being added to the running
                    ' totals. A DBNull or non-numeric value throws here, which ends the report
                    ' through the Catch block.
                    _subtotals.Zen_Zan_Kin_Kei += CDec(L_sTable.Rows(L_Row)("ZEN_ZAN_KIN"))
                    _subtotals.Sir_Sur_Kei += CDec(L_sTable.Rows(L_Row)("SIR_SUR"))
                    _subtotals.Sir_Kin_Kei += CDec(L_sTable.Rows(L_Row)("SIR_KIN"))

                    _subtotals.NyuSyu_Sur_Kei += CDec(L_sTable.Rows(L_Row)("NYUSYU_SUR"))
                    _subtotals.NyuSyu_Kin_Kei += CDec(L_sTable.Rows(L_Row)("NYUSYU_KIN"))

                    _subtotals.Prd_Sur_Kei += CDec(L_sTable.Rows(L_Row)("PRD_SUR"))
                    _subtotals.Prd_Kin_Kei += CDec(L_sTable.Rows(L_Row)("PRD_KIN"))


                    _subtotals.Uri_Sur_Kei += CDec(L_sTable.Rows(L_Row)("URI_SUR"))
                    _subtotals.Uri_Kin_Kei += CDec(L_sTable.Rows(L_Row)("URI_KIN"))
                    _subtotals.Kon_Zan_Sur_Kei += CDec(L_sTable.Rows(L_Row)("KON_ZAN_SUR"))
                    _subtotals.Kon_Zan_Kin_Kei += CDec(L_sTable.Rows(L_Row)("KON_ZAN_KIN"))

                    _subtotals.Genka_Kei += CDec(L_sTable.Rows(L_Row)("GENKA"))
                    _subtotals.Soneki_Kei += CDec(L_sTable.Rows(L_Row)("SONEKI"))


                    ' Moves the offset past this block so that the next `KaiPage` call tests
                    ' whether the following block still fits on the page.
                    m_xlsOutRowCount += m_Design_Rows

                    'PIC 明細系罫線出力
                    If PrintKeisen() < 0 Then Exit Try

#End Region

                    '進捗状況の更新 1レコード分を処理
                    Call m_frmSyori.CountUp(0)

                    'イベントのかぶった動作を避ける
                    Windows.Forms.Application.DoEvents()

                    '処理が中止された場合の処理
                    If m_frmSyori.CancelClicked Then
                        ' A cancel leaves the loop through Exit Try without setting `L_Ret`, so
                        ' the Finally block closes the report, shows this text and -255 is
                        ' returned.
                        L_ErrMsg = "処理を中止しました。"
                        Exit Try
                    End If

                Next

                ' Called again before the totals so that the total block also moves to a new page
                ' when it would not fit on the current one.
                KaiPage("", "", False, False)
                Dim L_linePos2 As Integer
                ' Offset of the total block, read after `KaiPage` so that it reflects any page
                ' break.
                L_linePos2 = m_xlsOutRowCount

                '# フォーマット設定 #####################################################################
                .Cell("**前月在庫数量", , L_linePos2).Attr.Format = gstrFmtSurSyosuDisp
                .Cell("**前月在庫金額", , L_linePos2).Attr.Format = "#,##0"
                .Cell("**仕入数量", , L_linePos2).Attr.Format = gstrFmtSurSyosuDisp
                .Cell("**仕入金額", , L_linePos2).Attr.Format = "#,##0"

                .Cell("**入出庫数量", , L_linePos2).Attr.Format = gstrFmtSurSyosuDisp
                .Cell("**入出庫金額", , L_linePos2).Attr.Format = "#,##0"
                .Cell("**商品振替数量", , L_linePos2).Attr.Format = gstrFmtSurSyosuDisp
                .Cell("**商品振替金額", , L_linePos2).Attr.Format = "#,##0"

                .Cell("**売上数量", , L_linePos2).Attr.Format = gstrFmtSurSyosuDisp
                .Cell("**売上金額", , L_linePos2).Attr.Format = "#,##0"
                .Cell("**当月在庫数量", , L_linePos2).Attr.Format = gstrFmtSurSyosuDisp
                .Cell("**当月在庫金額", , L_linePos2).Attr.Format = "#,##0"

                .Cell("**売上原価", , L_linePos2).Attr.Format = "#,##0"
                .Cell("**損益", , L_linePos2).Attr.Format = "#,##0"

                ' The name column of the total block carries the company short name in place of a
                ' product name.
                .Cell("**略名", , L_linePos2).Value = gstrKaiRyk
                .Cell("**前月在庫数量", , L_linePos2).Value = _subtotals.Zen_Zan_Sur_Kei
                .Cell("**前月在庫金額", , L_linePos2).Value = _subtotals.Zen_Zan_Kin_Kei
                .Cell("**仕入数量", , L_linePos2).Value = _subtotals.Sir_Sur_Kei
                .Cell("**仕入金額", , L_linePos2).Value = _subtotals.Sir_Kin_Kei

                .Cell("**入出庫数量", , L_linePos2).Value = _subtotals.NyuSyu_Sur_Kei
                .Cell("**入出庫金額", , L_linePos2).Value = _subtotals.NyuSyu_Kin_Kei
                .Cell("**商品振替数量", , L_linePos2).Value = _subtotals.Prd_Sur_Kei
                .Cell("**商品振替金額", , L_linePos2).Value = _subtotals.Prd_Kin_Kei

                .Cell("**売上数量", , L_linePos2).Value = _subtotals.Uri_Sur_Kei
                .Cell("**売上金額", , L_linePos2).Value = _subtotals.Uri_Kin_Kei
                .Cell("**当月在庫数量", , L_linePos2).Value = _subtotals.Kon_Zan_Sur_Kei
                .Cell("**当月在庫金額", , L_linePos2).Value = _subtotals.Kon_Zan_Kin_Kei

                .Cell("**売上原価", , L_linePos2).Value = _subtotals.Genka_Kei
                .Cell("**損益", , L_linePos2).Value = _subtotals.Soneki_Kei
                ' The overall profit rate is total profit divided by total sales, not an average
                ' of the row rates. For example, profit 150 on sales 1000 gives 15. When total
                ' sales are zero, 0 is printed to avoid dividing by zero.
                If Not _subtotals.Uri_Kin_Kei = 0 Then
                    _subtotals.Ritu_Kei = (_subtotals.Soneki_Kei / _subtotals.Uri_Kin_Kei) * 100
                    .Cell("**利益率", , L_linePos2).Value = _subtotals.Ritu_Kei
                Else
                    .Cell("**利益率", , L_linePos2).Value = 0
                End If

                Dim L_Pos As Integer

                ' Derives a sheet row from the design start row and the current offset. For
                ' example, start row 5 and offset 6 give row 10.
                L_Pos = m_Design_StartRow + m_xlsOutRowCount - 1

                ' Bolds the rectangle from column 1 to `m_Design_Cols` across `m_Design_Rows` rows
                ' starting at `L_Pos`.
                .Pos(1, L_Pos, m_Design_Cols, L_Pos + (m_Design_Rows - 1)).Attr.FontStyle = AdvanceSoftware.VBReport8.FontStyle.Bold


                'PIC 明細系罫線出力
                If PrintKeisen() < 0 Then Exit Try


                'ページエンド
                .Page.End()
                'レポートエンド
                .Report.End()
            End With

            ' Reached only when the loop, the totals and both `PrintKeisen` calls have finished
            ' without leaving the Try block.
            L_Ret = 0

        Catch ex As Exception
            '例外が発生した時の処理
            Dim st As New StackTrace()

            ' Frame 0 of a stack trace created here is `PrintData` itself, so the message names
            ' this method rather than the point where the exception was thrown.
            L_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & st.GetFrame(0).GetMethod.Name
        Finally

            'ページ・レポートエンド
            Try
                ' The report is ended again here for every exit path. Any error from these calls
                ' is swallowed so that the message box and the return value are not affected.
                XlsxReport1.Page.End()
                XlsxReport1.Report.End()
            Catch ex As Exception
            End Try

            'エラーメッセージがある場合は終了メッセージを出して終わり
            If L_ErrMsg <> "" Then
                ' Shown for both cancellation and errors, with the report title as the caption.
                Windows.Forms.MessageBox.Show(L_ErrMsg, "商品損益一覧表", _
                                              Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
            End If

        End Try

        ' 0 on success, -255 otherwise.
        PrintData = L_Ret

    End Function

#Region "改ページ処理 "
    ''' <summary>
    ''' 改ページ制御／グループヘッダ出力
    ''' </summary>
    ''' <param name="PI_MustKaiPage">True ⇒ 無条件改ページ</param>
    ''' <param name="PI_ReplaceKaiSheetNm">TRUEの場合、改ページ後にシート名の変更が必要</param>
    ''' <returns>TRUEの場合、改ページした</returns>
    Private Function KaiPage(ByVal PI_GroupCd As String, ByVal PI_GroupRm As String, ByVal PI_MustKaiPage As Boolean, _
                             ByVal PI_ReplaceKaiSheetNm As Boolean) As Boolean

        ' Remains False unless a page break is made.
        Dim L_Ret As Boolean = False

        '行位置計算
        Dim L_LinePos As Integer = m_xlsOutRowCount + m_Design_StartRow

        ' Compares the sheet row of the next block (start row plus offset) with the page's last
        ' row. For example, with start row 5, 2 rows per block and page row 45: offset 40 gives
        ' row 45, which is at least 45, so the page breaks; offset 39 gives row 44, whose last row
        ' 45 is not past 45, so the block fits.
        With XlsxReport1

            '改ページ判断
            If PI_MustKaiPage Or L_LinePos >= m_Design_PageRow _
                              Or L_LinePos + (m_Design_Rows - 1) > m_Design_PageRow Then
                ' Starts a new page. Header cells are not carried over, so the region below writes
                ' them again.
                .Page.Next(True)


#Region "改ページ時にもかかかる項目 "

                ' ヘッダーリピート
                .Page.Repeat(1, m_Design_PageRow)


                ' Refills the company, sort, period, filter and column-title cells on the new page
                ' with the same rules as the first page, and also writes the print-condition text
                ' from `m_prtJoken`.
                .Cell("**会社コード").Value = gstrKaiCd
                .Cell("**会社略名").Value = gstrKaiRyk

                .Cell("**条件").Value = m_prtJoken
                '並び順
                If m_Joken.Sort = Sort.ByCode Then
                    .Cell("**並び順").Value = "ｺｰﾄﾞ順"
                ElseIf m_Joken.Sort = Sort.SonekiKin Then
                    .Cell("**並び順").Value = "損益金額"
                Else
                    .Cell("**並び順").Value = "利益率"
                End If

                .Cell("**作成日").Value = Now.ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "作成"

                .Cell("**会社コード").Value = gstrKaiCd
                .Cell("**会社略名").Value = gstrKaiRyk

                .Cell("**帳票種類").Value = ReportTypeCombo.Text

                .Cell("**出力期間").Value = m_Joken.KikanFr.Substring(0, 4) & "年" & _
                                           m_Joken.KikanFr.Substring(4, 2) & "月" & _
                                           m_Joken.KikanFr.Substring(6, 2) & "日 ～ " & _
                                           m_Joken.KikanTo.Substring(0, 4) & "年" & _
                                           m_Joken.KikanTo.Substring(4, 2) & "月" & _
                                           m_Joken.KikanTo.Substring(6, 2) & "日"
                .Cell("**作成日").Value = Now.ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "作成"
                .Cell("**商品区分").Value = "商品区分： " & m_Joken.HinKbn1 & " " & m_Joken.HinKbn1 & " " & m_Joken.HinKbn2 & " " & m_Joken.HinKbn2 & " " & m_Joken.HinKbn3 & " " & m_Joken.HinKbn3 & " " & _
                                            m_Joken.HinKbn4 & " " & m_Joken.HinKbn4 & " " & m_Joken.HinKbn5 & " " & m_Joken.HinKbn5 & " "

                If m_Joken.Ritubasui = True AndAlso m_Joken.Ritubasui Then
                    If m_Joken.RituSwitch = 0 Then

                        .Cell("**利益率指定").Value = "利益率" & CStr(m_Joken.Ritu) & "％以上を出力"
                    Else
                        .Cell("**利益率指定").Value = "利益率" & CStr(m_Joken.Ritu) & "％以下を出力"
                    End If

                End If

                If m_Joken.JogaiZero = True Then
                    .Cell("**全て0除外").Value = "全て0は除外"
                End If

                .Cell("**前月在庫ﾀｲﾄﾙ").Value = m_Joken.KikanFrZen.Substring(0, 4) & "年" & _
                                           m_Joken.KikanFrZen.Substring(4, 2) & "月" & _
                                           m_Joken.KikanFrZen.Substring(6, 2) & "日在庫"
                .Cell("**当月在庫ﾀｲﾄﾙ").Value = m_Joken.KikanTo.Substring(0, 4) & "年" & _
                                           m_Joken.KikanTo.Substring(4, 2) & "月" & _
                                           m_Joken.KikanTo.Substring(6, 2) & "日在庫"
                Select Case m_Joken.Tyohyo
                    Case PrintTargetKind.Bnr1
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR1 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR1 & "名"
                    Case PrintTargetKind.Bnr2
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR2 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR2 & "名"
                    Case PrintTargetKind.Bnr3
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR3 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR3 & "名"
                    Case PrintTargetKind.Bnr4
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR4 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR4 & "名"
                    Case PrintTargetKind.Bnr5
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR5 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR5 & "名"
                    Case PrintTargetKind.Bnr6
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = gstrHIN_BNR6 & "ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = gstrHIN_BNR6 & "名"
                    Case PrintTargetKind.Hin
                        .Cell("**ｺｰﾄﾞﾀｲﾄﾙ").Value = "商品ｺｰﾄﾞ"
                        .Cell("**ｺｰﾄﾞ略名ﾀｲﾄﾙ").Value = "商品略名"

                        .Cell("**範囲選択").Value = "商品ｺｰﾄﾞ出力範囲【" & txtHinCdFr.Text & "】 " & _
                                                    ItemNameFrom.Text & " ～ 【" & _
                                                    txtHinCdTo.Text & "】 " & ItemNameTo.Text

                End Select

#End Region


                ' Resets the offset so that the caller's next block goes to the first detail row
                ' of the new page. `PrintData` reads the offset only after this call.
                m_xlsOutRowCount = 0
                L_Ret = True
            End If

        End With

        ' True tells the caller that a new page was started.
        KaiPage = L_Ret

    End Function
#End Region
#End Region

End Class

' Runs the function keys of the product profit list form. F10 prints or previews the report. F11
' saves it as an Excel file, runs a conversion macro on that file, and opens it. Both keys call
' PrintCommon, which picks the template sheet, column count and page row count from the report
' type and the m_Joken Reyout and NyuSyu settings, then calls PrintData. SetCompanySubtotalRow
' writes a company total row whose columns follow the same four layout variants. m_frmSyori is
' shared: PrintCommon opens it and closes it on success, and each caller's Finally closes whatever
' is still open.
Option Explicit On
Option Strict On

Imports AdvanceSoftware.VBReport8
Imports FarPoint.Win.Spread

Partial Public Class ProductProfitListForm
    Inherits MiteRio.FRM_COM01_001

#Region "定数"

    ''' <summary>
    ''' There are eight template sheet names, one for each case PrintCommon can choose. HIN or BNR
    ''' comes from the report type, EIGYO is added when Reyout is not Keiri, and NS is added when
    ''' NyuSyu is set.
    ''' </summary>
    Private Const C_XLS_SHEET_NM_HIN As String = "商品損益一覧表_商品別"
    Private Const C_XLS_SHEET_NM_BNR As String = "商品損益一覧表_分類別"
    Private Const C_XLS_SHEET_NM_HIN_NS As String = "商品損益一覧表_商品別(入出庫)"
    Private Const C_XLS_SHEET_NM_BNR_NS As String = "商品損益一覧表_分類別(入出庫)"
    Private Const C_XLS_SHEET_NM_HIN_EIGYO As String = "商品損益一覧表_商品別(営業)"
    Private Const C_XLS_SHEET_NM_BNR_EIGYO As String = "商品損益一覧表_分類別(営業)"
    Private Const C_XLS_SHEET_NM_HIN_EIGYO_NS As String = "商品損益一覧表_商品別(営業)(入出庫)"
    Private Const C_XLS_SHEET_NM_BNR_EIGYO_NS As String = "商品損益一覧表_分類別(営業)(入出庫)"

    ''' <summary>
    ''' Page row counts copied into m_Design_PageRow: 56 for the plain layouts and 63 for the NS
    ''' layouts. F11 passes the chosen value to the Excel macro as text.
    ''' </summary>
    Private Const C_DSN_PAGEROW As Integer = 56
    Private Const C_DSN_PAGEROW_NS As Integer = 63

#End Region


#Region "変数"

    '集計変数

#End Region

#Region "プライベートメソッド"
    ''' <summary>
    ''' 【改】会社計
    ''' </summary>
    ''' <param name="PI_shtSur">集計シート</param>
    ''' <param name="PI_spdRow">集計行</param>
    ''' <param name="PI_Kaisya_Ryk">会社名略称</param>
    ''' <remarks></remarks>
    Private Sub SetCompanySubtotalRow(ByVal PI_shtSur As Integer, ByVal PI_spdRow As Integer, ByVal PI_Kaisya_Ryk As String)
        ' Writes one company total row at PI_spdRow on sheet PI_shtSur from the running total
        ' fields, so they must already hold that company's sums. Each of the four branches first
        ' sets cell styles, then the values. Quantity columns and the rate column get
        ' C_STYLENAME_SUR and amount columns get C_STYLENAME_CURRENCY. Column positions differ by
        ' branch, so a new column has to be added to every branch.
        With spdMain.Sheets(PI_shtSur)
            ' In the Keiri layout, previous stock comes first at columns 3 and 4, then purchases
            ' at 5 and 6, with sales placed further right.
            If m_Joken.Reyout = Reyout.Keiri Then      '2009/05/08 ADD Start
                ' With NyuSyu set, the row fills columns 0 to 17: receipt and production pairs
                ' take 7 to 10, sales 11 and 12, current stock 13 and 14, cost 15, profit 16 and
                ' the rate 17.
                If m_Joken.NyuSyu = True Then
                    .Cells(PI_spdRow, 0).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 1).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 2).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 3).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 5).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 11).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 7).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 9).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 13).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 17).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 4).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 6).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 12).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 8).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 10).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 14).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 15).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 16).StyleName = C_STYLENAME_CURRENCY
                    ' Column 1 carries the label built from the short company name, while columns
                    ' 0 and 2 stay as styled blank text cells.
                    .Cells(PI_spdRow, 1).Text = "＊ " & PI_Kaisya_Ryk & " 計"
                    .Cells(PI_spdRow, 3).Value = PrevStockQtyTotal '累計_前残_数量
                    .Cells(PI_spdRow, 4).Value = PrevStockAmountTotal '累計_前残金額
                    .Cells(PI_spdRow, 5).Value = _purchaseQtyTotal '累計_仕入れ数量
                    .Cells(PI_spdRow, 6).Value = _purchaseAmountTotal '累計_仕入れ金額
                    .Cells(PI_spdRow, 11).Value = m_Uri_Sur_Kei '累計_売上数数
                    .Cells(PI_spdRow, 12).Value = m_Uri_Kin_Kei '累計_売上数金額
                    .Cells(PI_spdRow, 7).Value = _receiptQtyTotal '累計_入出庫数量
                    .Cells(PI_spdRow, 8).Value = _receiptAmountTotal '累計_入出庫金額
                    .Cells(PI_spdRow, 9).Value = _productionQtyTotal  '累計_生産数量
                    .Cells(PI_spdRow, 10).Value = _productionAmountTotal '累計_生産金額
                    .Cells(PI_spdRow, 13).Value = CurrStockQtyTotal '累計_今期残数量
                    .Cells(PI_spdRow, 14).Value = CurrStockAmountTotal '累計_今期残金額
                    .Cells(PI_spdRow, 15).Value = m_Genka_Kei
                    .Cells(PI_spdRow, 16).Value = m_Soneki_Kei
                    ' The rate is profit divided by sales, times 100. For example, profit 250 and
                    ' sales 1000 give 25. The guard keeps a zero sales total from reaching the
                    ' division, and writes 0 when either total is zero.
                    If m_Uri_Kin_Kei <> 0 AndAlso m_Soneki_Kei <> 0 Then
                        .Cells(PI_spdRow, 17).Value = m_Soneki_Kei / m_Uri_Kin_Kei * 100
                    Else
                        .Cells(PI_spdRow, 17).Value = 0
                    End If
                Else
                    ' Without NyuSyu, the receipt and production columns are dropped and the row
                    ' ends at column 13. Sales move to 7 and 8, current stock to 9 and 10, cost to
                    ' 11, profit to 12 and the rate to 13.
                    .Cells(PI_spdRow, 0).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 1).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 2).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 3).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 5).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 7).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 9).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 13).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 4).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 6).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 8).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 10).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 11).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 12).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 1).Text = "＊ " & PI_Kaisya_Ryk & " 計"
                    .Cells(PI_spdRow, 3).Value = PrevStockQtyTotal '累計_前残_数量
                    .Cells(PI_spdRow, 4).Value = PrevStockAmountTotal '累計_前残金額
                    .Cells(PI_spdRow, 5).Value = _purchaseQtyTotal '累計_仕入れ数量
                    .Cells(PI_spdRow, 6).Value = _purchaseAmountTotal '累計_仕入れ金額
                    .Cells(PI_spdRow, 7).Value = m_Uri_Sur_Kei '累計_売上数数
                    .Cells(PI_spdRow, 8).Value = m_Uri_Kin_Kei '累計_売上数金額
                    .Cells(PI_spdRow, 9).Value = CurrStockQtyTotal  '累計_今期残数量
                    .Cells(PI_spdRow, 10).Value = CurrStockAmountTotal '累計_今期残金額
                    .Cells(PI_spdRow, 11).Value = m_Genka_Kei
                    .Cells(PI_spdRow, 12).Value = m_Soneki_Kei
                    If m_Uri_Kin_Kei <> 0 AndAlso m_Soneki_Kei <> 0 Then
                        .Cells(PI_spdRow, 13).Value = m_Soneki_Kei / m_Uri_Kin_Kei * 100
                    Else
                        .Cells(PI_spdRow, 13).Value = 0
                    End If
                End If
            Else    '2009/05/08 ADD End
                ' In the non-Keiri layout, sales come first at columns 3 and 4, and previous stock
                ' and purchases shift right to 5 through 8. The remaining columns keep the same
                ' positions as the matching Keiri branch.
                If m_Joken.NyuSyu = True Then
                    .Cells(PI_spdRow, 0).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 1).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 2).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 5).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 7).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 3).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 9).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 11).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 13).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 17).StyleName = C_STYLENAME_SUR

                    .Cells(PI_spdRow, 6).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 8).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 4).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 10).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 12).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 14).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 15).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 16).StyleName = C_STYLENAME_CURRENCY

                    .Cells(PI_spdRow, 1).Text = "＊ " & PI_Kaisya_Ryk & " 計"
                    .Cells(PI_spdRow, 5).Value = PrevStockQtyTotal '累計_前残_数量
                    .Cells(PI_spdRow, 6).Value = PrevStockAmountTotal '累計_前残金額
                    .Cells(PI_spdRow, 7).Value = _purchaseQtyTotal '累計_仕入れ数量
                    .Cells(PI_spdRow, 8).Value = _purchaseAmountTotal '累計_仕入れ金額
                    .Cells(PI_spdRow, 3).Value = m_Uri_Sur_Kei '累計_売上数数
                    .Cells(PI_spdRow, 4).Value = m_Uri_Kin_Kei '累計_売上数金額
                    .Cells(PI_spdRow, 9).Value = _receiptQtyTotal '累計_入出庫数量
                    .Cells(PI_spdRow, 10).Value = _receiptAmountTotal '累計_入出庫金額
                    .Cells(PI_spdRow, 11).Value = _productionQtyTotal '累計_生産数量
                    .Cells(PI_spdRow, 12).Value = _productionAmountTotal '累計_生産金額
                    .Cells(PI_spdRow, 13).Value = CurrStockQtyTotal '累計_今期残数量
                    .Cells(PI_spdRow, 14).Value = CurrStockAmountTotal '累計_今期残金額
                    .Cells(PI_spdRow, 15).Value = m_Genka_Kei
                    .Cells(PI_spdRow, 16).Value = m_Soneki_Kei
                    ' Same rate rule as the other branches, but written to column 17 because this
                    ' variant has the receipt and production columns.
                    If m_Uri_Kin_Kei <> 0 AndAlso m_Soneki_Kei <> 0 Then
                        .Cells(PI_spdRow, 17).Value = m_Soneki_Kei / m_Uri_Kin_Kei * 100
                    Else
                        .Cells(PI_spdRow, 17).Value = 0
                    End If
                Else
                    ' Non-Keiri layout without NyuSyu, using 14 columns with sales first. Cost,
                    ' profit and rate land at 11, 12 and 13, as in the Keiri short layout.
                    .Cells(PI_spdRow, 0).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 1).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 2).StyleName = C_STYLENAME_TEXT
                    .Cells(PI_spdRow, 5).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 7).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 3).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 9).StyleName = C_STYLENAME_SUR
                    .Cells(PI_spdRow, 13).StyleName = C_STYLENAME_SUR

                    .Cells(PI_spdRow, 6).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 8).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 4).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 10).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 11).StyleName = C_STYLENAME_CURRENCY
                    .Cells(PI_spdRow, 12).StyleName = C_STYLENAME_CURRENCY

                    .Cells(PI_spdRow, 1).Text = "＊ " & PI_Kaisya_Ryk & " 計"
                    .Cells(PI_spdRow, 5).Value = PrevStockQtyTotal '累計_前残_数量
                    .Cells(PI_spdRow, 6).Value = PrevStockAmountTotal '累計_前残金額
                    .Cells(PI_spdRow, 7).Value = _purchaseQtyTotal '累計_仕入れ数量
                    .Cells(PI_spdRow, 8).Value = _purchaseAmountTotal '累計_仕入れ金額
                    .Cells(PI_spdRow, 3).Value = m_Uri_Sur_Kei '累計_売上数数
                    .Cells(PI_spdRow, 4).Value = m_Uri_Kin_Kei '累計_売上数金額
                    .Cells(PI_spdRow, 9).Value = CurrStockQtyTotal  '累計_今期残数量
                    .Cells(PI_spdRow, 10).Value = CurrStockAmountTotal '累計_今期残金額
                    .Cells(PI_spdRow, 11).Value = m_Genka_Kei
                    .Cells(PI_spdRow, 12).Value = m_Soneki_Kei
                    If m_Uri_Kin_Kei <> 0 AndAlso m_Soneki_Kei <> 0 Then
                        .Cells(PI_spdRow, 13).Value = m_Soneki_Kei / m_Uri_Kin_Kei * 100
                    Else
                        .Cells(PI_spdRow, 13).Value = 0
                    End If
                End If
            End If
        End With

    End Sub
#End Region

#Region "オーバーライドメソッド"

    ''' <summary>
    ''' F5, F6, F8 and F9 are overridden with empty bodies and do not call the base class, so
    ''' pressing those keys runs no code on this form.
    ''' </summary>
    Protected Overrides Sub SubF5Syori()
    End Sub

    Protected Overrides Sub SubF6Syori()
    End Sub

    Protected Overrides Sub SubF8Syori()
    End Sub

    Protected Overrides Sub SubF9Syori()
    End Sub

    ''' <summary>
    ''' Builds the report with PrintCommon, then either shows it in a preview dialog or sends it
    ''' straight to the chosen printer. Any message left in Errmsg is shown once in Finally, so
    ''' early exits only set the text and leave.
    ''' </summary>
    Protected Overrides Sub SubF10Syori()
        Dim Errmsg As String = ""

        Try
            '印刷ボタン処理
            m_ExcelOut = False

            '明細が無い場合は終了
            If spdMain.ActiveSheet.RowCount = 0 Then
                ' This exit happens before the form is disabled, but Finally still runs and shows
                ' this message.
                Errmsg = "印刷するデータがありません"
                Exit Sub
            End If

            '2009/06/02 ADD Start
            Me.Enabled = False              'フォームのすべてのコントロールを使用不可にする(誤動作防止)
            Me.Cursor = Cursors.WaitCursor  'カーソルを砂時計にする

            'WANプリンタ取得
            Dim WanPrinterNM As String = ""
            Dim WanPrinterUse As Boolean = False
            Dim LocalPrinterNM As String = ""
            Dim PrinterNM As String = ""

            ' Com02_CheckWanPrinter returns the printer to use and also fills the WAN and local
            ' names through its ByRef arguments. An empty result falls back to the local printer
            ' name.
            PrinterNM = Com02_CheckWanPrinter(WanPrinterNM, LocalPrinterNM, WanPrinterUse)
            If PrinterNM = "" Then
                PrinterNM = LocalPrinterNM
                ' Printing stops only when there is no printer and preview is off. A preview can
                ' open with an empty printer name.
                If Not chkPreview.Checked And PrinterNM = "" Then
                    System.Windows.Forms.MessageBox.Show("使えるプリンタがありませんでした。印刷を中止します" & vbCrLf & "プリンタを設定してください", "商品損益一覧表", Windows.Forms.MessageBoxButtons.OK)
                    Exit Sub
                End If
            End If

            ' This changes the default printer for the print step. Finally always restores
            ' FK01.gstrDefaultPrinterNm, including on the early exits above.
            FK01.FK01_SetDefaultPrinter(PrinterNM)

            ' A negative result means the template is missing, PrintData failed, or an exception
            ' occurred. Errmsg then holds whatever PrintCommon set, which may be empty if
            ' PrintData failed.
            If PrintCommon(False, Errmsg) < 0 Then
                Exit Sub
            End If

            'プレビュー印刷
            Using FrmPrvw As New FRM_COM01_Preview("商品損益一覧表", gstrMyTmpDirNm & "\商品損益一覧表", PrinterNM)
                ' The Using block disposes the preview form on both the dialog path and the
                ' direct-print path. The document is taken from XlsxReport1 under the same name
                ' PrintCommon's output used.
                FrmPrvw.SetDocument(XlsxReport1.GetDocument("商品損益一覧表"))
                ' The preview check box decides between a modal preview owned by this form and a
                ' direct print with no dialog.
                If chkPreview.Checked = True Then
                    FrmPrvw.ShowDialog(Me)
                Else
                    FrmPrvw.PrintDirect()
                End If
            End Using       'フォーム廃棄(殺虫剤)  これしないとメモリがジャンジャンいなくなるので注意すること

        Catch ex As Exception
            '2015.03.19 ﾒｯｾｰｼﾞ&StackTrace出力に変更
            Dim st As StackFrame = (New StackTrace()).GetFrame(0)
            ' Frame 0 of a StackTrace created here is this method itself. The message therefore
            ' names the class and method that caught the error, not the place where it was thrown.
            Errmsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod.ReflectedType.ToString & vbNewLine & st.GetMethod.Name

        Finally
            FK01.FK01_SetDefaultPrinter(FK01.gstrDefaultPrinterNm)

            Try
                '進捗バーフォームの破棄
                If m_frmSyori IsNot Nothing Then
                    ' The progress form is still open here only if PrintCommon failed before
                    ' closing it. Errors during cleanup are swallowed so the form is still
                    ' re-enabled.
                    Call FK01.FK01_FncToTopGamen(Me.Handle, "")
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            ' Re-enabling happens on every path, including exits that came before the form was
            ' disabled.
            Me.Enabled = True               'フォームのすべてのコントロールを使用可能にする(誤動作防止OFFです)
            Me.Cursor = Cursors.Default     'カーソルを砂時計からデフォルトに戻す

            If Errmsg <> "" Then
                MessageBox.Show(Errmsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            '2009/06/02 Add End

        End Try

    End Sub

    ''' <summary>
    ''' 【拡】一覧表印刷（excel直行）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF11Syori()
        ' Asks for a save path, builds the report with PrintCommon(True), and writes it to that
        ' file. It then runs the conversion macro on the file and opens it. Each step must finish
        ' before the next, because the macro edits the file written by ExcelOutDirect.
        Dim Errmsg As String = ""
        Dim saveFilNm As String
        Try
            '直接 エクセル出力 処理(通常 エクセルマクロ で印刷する処理と同じ)
            m_ExcelOut = True

            '明細が無い場合は終了
            If spdMain.ActiveSheet.RowCount = 0 Then
                ' The no-data check comes before the save dialog, so the user is never asked for a
                ' path when there is nothing to write.
                Errmsg = "出力するデータがありません"
                Exit Sub
            End If

            '保存ファイル名を取得(「参照」ダイアログ＆ファイル入力チェック処理)
            saveFilNm = ""
            ' The dialog suggests the report's file name in the temp folder and returns the chosen
            ' path through saveFilNm. A negative return stops here with any message the helper
            ' placed in Errmsg.
            If COM08_ShowOpenFileDialog("保存先のファイルを指定してください", "商品損益一覧表.xlsx", gstrMyTmpDirNm, saveFilNm, Errmsg) < 0 Then
                Exit Sub
            End If

            '2009/06/02 ADD Start
            Me.Enabled = False              'フォームのすべてのコントロールを使用不可にする(誤動作防止)
            Me.Cursor = Cursors.WaitCursor  'カーソルを砂時計にする

            ' Passing True tells PrintData this run is for Excel. Unlike F10, this path never
            ' touches the default printer, so Finally has nothing to restore.
            If PrintCommon(True, Errmsg) < 0 Then
                Exit Sub
            End If

            '保存ファイル名をエクセル出力
            Using FrmPrvw As New FRM_COM01_Preview("商品損益一覧表", saveFilNm, "")
                ' An empty printer name is passed because this form instance is only used to write
                ' the document to saveFilNm.
                FrmPrvw.SetDocument(XlsxReport1.GetDocument("商品損益一覧表"))
                FrmPrvw.ExcelOutDirect()
            End Using       'フォーム廃棄(殺虫剤)  これしないとメモリがジャンジャンいなくなるので注意すること

            'エクセルマクロ（取り込み処理  複数ある場合はそれぞれに実行するようにする）
            Call FK01_FncToTopGamen(Me.Handle, "")
            ' A second progress form is opened for the macro step, since PrintCommon closed the
            ' first one on success.
            m_frmSyori = New FRM_COM09_001(Me, True, "エクセル編集中")
            m_frmSyori.SetBarValue(1, 0, 0)

            '2009/09/13 リネンのマクロはダイレクト登録へ変更
            '2009/09/13 VBの場合のマクロはファイル側に作って置く！
            If COM08_RunMacro2(gstrXlsDirNm, C_XLS_CONVERT_FILENM, C_XLS_CONVERT_MACRONM, saveFilNm, Errmsg, _
                                New String() _
                                {saveFilNm, CStr(m_Design_PageRow), CStr(m_Design_StartRow)} _
                              ) <> 0 Then
                ' The macro workbook and macro name are constants. It receives the saved path, the
                ' page row count and the start row as strings, taken from the m_Design_ fields
                ' PrintCommon set. Any nonzero return stops here and Finally closes the progress
                ' form.
                Exit Sub
            End If

            ' The progress form is closed and cleared before opening the file, so Finally finds
            ' Nothing and skips its own close.
            m_frmSyori.CountUp(0)

            '画面更新
            Call FK01_FncToTopGamen(Me.Handle, Errmsg)

            '進捗バーフォームの破棄
            m_frmSyori.Close()
            m_frmSyori = Nothing

            ' Opens the finished file with whatever application the system associates with .xlsx.
            System.Diagnostics.Process.Start(saveFilNm)

        Catch ex As Exception
            '2015.03.19 ﾒｯｾｰｼﾞ&StackTrace出力に変更
            Dim st As StackFrame = (New StackTrace()).GetFrame(0)
            Errmsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod.ReflectedType.ToString & vbNewLine & st.GetMethod.Name

        Finally
            Try
                '進捗バーフォームの破棄
                If m_frmSyori IsNot Nothing Then
                    ' Same cleanup as F10, reached when the macro or an earlier step left the
                    ' progress form open.
                    Call FK01_FncToTopGamen(Me.Handle, "")
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            Me.Enabled = True               'フォームのすべてのコントロールを使用可能にする(誤動作防止OFFです)
            Me.Cursor = Cursors.Default     'カーソルを砂時計からデフォルトに戻す

            If Errmsg <> "" Then
                MessageBox.Show(Errmsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            '2009/06/02 Add End

        End Try
    End Sub

    ''' <summary>
    ''' 【拡】印刷共通処理
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns> 0 :成功 
    '''          -255:失敗 </returns>
    ''' <remarks></remarks>
    Protected Function PrintCommon(ByVal PI_ForExcel As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' The result stays -255 unless the code reaches the success line. Every Exit Try and every
        ' exception therefore returns -255.
        Dim Ret As Integer = -255
        Dim RetDb As Integer

        Try
            PO_ErrMsg = ""

            'デザインファイルがない場合ファイル無しエラー
            If COM05_CheckFileExist(gstrXlsDirNm & "\" & m_ExcelTemplateNm, False) <> 0 Then
                ' The template must exist under gstrXlsDirNm before anything else runs. Without
                ' it, no progress form is opened.
                PO_ErrMsg = "デザインファイルがありません" & vbCrLf & "(" & gstrXlsDirNm & "\" & m_ExcelTemplateNm & ")"
                Exit Try
            End If

            '印刷条件データ設定
            m_prtJoken.Length = 0
            ' The print conditions buffer is cleared and rebuilt on each call so text from an
            ' earlier run does not carry over. It holds the report type text, the formatted
            ' period, and the item code and name range.
            m_prtJoken.Append(ReportTypeCombo.SelectedItem.Text & " ")
            m_prtJoken.Append("期間: " & COM06_DayFmt(m_Joken.KikanFr) & "～" & COM06_DayFmt(m_Joken.KikanTo) & " ")
            m_prtJoken.Append("商品: " & txtHinCdFr.Text & " " & ItemNameFrom.Text & "～" & txtHinCdTo.Text & " " & ItemNameTo.Text)

            '進捗バーフォームの生成および表示 
            m_frmSyori = New FRM_COM09_001(Me, True, "データ出力中")
            ' If a later step fails, this progress form stays open on purpose. The caller's
            ' Finally closes it.
            m_frmSyori.SetBarValue(1, 0, 0)

            '開始行
            m_Design_StartRow = 9
            '明細行数
            m_Design_Rows = 1

            '出力するデザインの選定
            If ReportTypeCombo.SelectedIndex = 6 Then '品
                ' Only report type index 6 selects the HIN sheets, and every other index selects
                ' BNR. For example, index 6 with Keiri and NyuSyu set gives C_XLS_SHEET_NM_HIN_NS,
                ' 63 rows per page and 18 columns.
                If m_Joken.Reyout = Reyout.Keiri Then      '2009/05/08 ADD Start
                    If m_Joken.NyuSyu = True Then   '入出庫
                        m_Design_PageRow = C_DSN_PAGEROW_NS
                        m_Design_ShtNm = C_XLS_SHEET_NM_HIN_NS
                        ' HIN layouts use one more column than the matching BNR layout: 18 against
                        ' 17 with NyuSyu, and 14 against 13 without it.
                        m_Design_Cols = 18
                    Else
                        m_Design_PageRow = C_DSN_PAGEROW
                        m_Design_ShtNm = C_XLS_SHEET_NM_HIN
                        m_Design_Cols = 14
                    End If
                Else    '2009/05/08 ADD End
                    If m_Joken.NyuSyu = True Then   '入出庫
                        m_Design_PageRow = C_DSN_PAGEROW_NS
                        m_Design_ShtNm = C_XLS_SHEET_NM_HIN_EIGYO_NS
                        m_Design_Cols = 18
                    Else
                        m_Design_PageRow = C_DSN_PAGEROW
                        m_Design_ShtNm = C_XLS_SHEET_NM_HIN_EIGYO
                        m_Design_Cols = 14
                    End If
                End If
            Else '分類
                If m_Joken.Reyout = Reyout.Keiri Then      '2009/05/08 ADD Start
                    If m_Joken.NyuSyu = True Then   '入出庫
                        m_Design_PageRow = C_DSN_PAGEROW_NS
                        m_Design_ShtNm = C_XLS_SHEET_NM_BNR_NS
                        ' Unlike SetCompanySubtotalRow, which always fills up to column 17 or 13,
                        ' this count is one lower for BNR than for HIN.
                        m_Design_Cols = 17
                    Else
                        m_Design_PageRow = C_DSN_PAGEROW
                        m_Design_ShtNm = C_XLS_SHEET_NM_BNR
                        m_Design_Cols = 13
                    End If
                Else    '2009/05/08 ADD End
                    If m_Joken.NyuSyu = True Then   '入出庫
                        m_Design_PageRow = C_DSN_PAGEROW_NS
                        m_Design_ShtNm = C_XLS_SHEET_NM_BNR_EIGYO_NS
                        m_Design_Cols = 17
                    Else
                        m_Design_PageRow = C_DSN_PAGEROW
                        m_Design_ShtNm = C_XLS_SHEET_NM_BNR_EIGYO
                        m_Design_Cols = 13
                    End If
                End If
            End If


            '出力処理
            RetDb = PrintData(PI_ForExcel)
            ' A negative PrintData result returns -255. No message is set here, so any explanation
            ' must come from PrintData itself.
            If (RetDb < 0) Then
                Exit Try
            End If


            ' The subtotals are reset only after a successful PrintData, so the next run starts
            ' from zero.
            _subtotals.Initialize()

            '画面更新
            Call FK01_FncToTopGamen(Me.Handle, PO_ErrMsg)

            '進捗バーフォームの破棄
            m_frmSyori.Close()
            ' Clearing the field after closing stops the callers' Finally blocks from closing this
            ' form a second time.
            m_frmSyori = Nothing

            '正常終了
            Ret = 0

        Catch ex As Exception
            '2015.03.19 ﾒｯｾｰｼﾞ&StackTrace出力に変更
            Dim st As StackFrame = (New StackTrace()).GetFrame(0)
            ' Same frame 0 message as the callers, naming PrintCommon. Ret stays -255.
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod.ReflectedType.ToString & vbNewLine & st.GetMethod.Name

        End Try

        ' 0 tells the caller to go on to preview, print or Excel output. Any other value tells it
        ' to stop.
        Return Ret

    End Function
#End Region

End Class

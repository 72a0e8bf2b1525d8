' Fills the product profit-and-loss list spreadsheet for two sales layouts. Each routine copies a
' hidden template sheet of spdMain through an XML round trip, then appends one styled row per row
' of _dataSet.Tables(0) to that copy. The plain layout uses template sheet 1; the layout with
' NYUSYU and PRD columns uses template sheet 3, and sheets 0 to 3 are hidden either way. While
' rows are written, form-level total fields are summed. After the last row, a coloured, frozen
' total row is added through SetCompanySubtotalRow, and the totals are then cleared to zero. Each
' routine returns 0 on a completed run and -255 on a cancel or error, after showing a message box.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports MiteRio.MDL_LZ21_Main
Imports MiteRio.BalanceUpdateQueries


Partial Public Class ProductProfitListForm
    Inherits FRM_COM01_001

#Region "定数定義"

#End Region

#Region "変数定義 "

#End Region

#Region "ユーザ別操作"

    ''' <summary>
    ''' Builds the plain layout from template sheet 1. Columns 3/4 take URI_SUR/URI_KIN, 5/6
    ''' ZEN_ZAN, 7/8 SIR and 9/10 KON_ZAN, then 11, 12 and 13 take GENKA, SONEKI and RITU.
    ''' </summary>
    Private Function ShowDataEigyo() As Integer

        Dim strErrMsg As String = ""
        Dim spdView As SheetView
        Dim sheetIdx As Integer
        Dim dt As DataTable
        Dim idx As Integer
        Dim newFlg As Boolean = False
        ' Stays -255 on every path except the end of a completed run: an Exit Try after a failed
        ' copy or a cancel, and any exception, all leave it at this value.
        Dim ret As Integer = -255
        Dim cntRowKei As Integer = 0

        Try

            ' All four template sheets are hidden so that only the copied sheet added below is
            ' visible.
            spdMain.Sheets(0).Visible = False
            spdMain.Sheets(2).Visible = False
            spdMain.Sheets(3).Visible = False

            With spdMain.Sheets(1)

                .Visible = False

                ' The header text is set on the template before it is copied, so the copy inherits
                ' the labels. A Tyohyo value outside these seven cases keeps the template's
                ' existing header text.
                Select Case m_Joken.Tyohyo
                    Case PrintTargetKind.Bnr1
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR1 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR1 & "名"
                    Case PrintTargetKind.Bnr2
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR2 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR2 & "名"
                    Case PrintTargetKind.Bnr3
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR3 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR3 & "名"
                    Case PrintTargetKind.Bnr4
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR4 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR4 & "名"
                    Case PrintTargetKind.Bnr5
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR5 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR5 & "名"
                    Case PrintTargetKind.Bnr6
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR6 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR6 & "名"
                    Case PrintTargetKind.Hin
                        .ColumnHeader.Cells(0, 0).Text = "商品コード"
                        .ColumnHeader.Cells(0, 1).Text = "商品略名"
                End Select
            End With


            ' The copy is appended after the four template sheets (indices 0 to 3), so it lands at
            ' index 4 only when spdMain holds exactly four sheets at this point. Every later write
            ' goes through this index.
            sheetIdx = 1
            sheetIdx = sheetIdx + 3

            '複写シートコピー
            spdView = Nothing
            ' Serializing the template to XML and loading it back gives a new SheetView with the
            ' template's columns, styles and headers, and leaves the template itself untouched.
            ' The same element name "CopySheet" is used for both calls.
            spdView = DirectCast(Serializer.LoadObjectXml(GetType(SheetView), Serializer.GetObjectXml(spdMain.Sheets(1), "CopySheet"), "CopySheet"), SheetView)
            If spdView Is Nothing Then
                strErrMsg = "シートのコピーに失敗しました"
                Exit Try
            End If

            ' The name is chosen while the copy is not yet part of spdMain; it becomes visible and
            ' is added only afterwards.
            spdView.SheetName = SpdComm.CheckSameSheetNm(spdMain, "損益一覧表", False, 0)
            spdView.Visible = True
            spdMain.Sheets.Add(spdView)

            ' Only the first table of _dataSet is read. With zero rows the loop is skipped, no
            ' total row is added and the copied sheet stays empty.
            dt = _dataSet.Tables(0)
            idx = 0

            For dataIdx As Integer = 0 To dt.Rows.Count - 1

                If dataIdx <> 0 Then
                    If newFlg = True Then

                        sheetIdx = sheetIdx + 1
                        '複写シートコピー
                        spdView = DirectCast(Serializer.LoadObjectXml(GetType(SheetView), Serializer.GetObjectXml(spdMain.Sheets(1), "CopySheet"), "CopySheet"), SheetView)
                        If spdView Is Nothing Then
                            strErrMsg = "シートのコピーに失敗しました"
                            Exit Try
                        End If

                        spdView.SheetName = SpdComm.CheckSameSheetNm(spdMain, "損益一覧表", False, 0)

                        spdView.Visible = True

                        spdMain.Sheets.Add(spdView)

                        newFlg = False
                    End If
                End If

                With spdMain.Sheets(sheetIdx)

                    ' Each data row is appended at the end, so idx is always the new last row and
                    ' the rows keep DataTable order.
                    .AddRows(.RowCount, 1)

                    idx = .RowCount - 1

                    .Cells(idx, 0).StyleName = C_STYLENAME_TEXT
                    .Cells(idx, 1).StyleName = C_STYLENAME_TEXT
                    .Cells(idx, 2).StyleName = C_STYLENAME_TEXT

                    '数字3桁・【符号無】をセット
                    .Cells(idx, 5).StyleName = C_STYLENAME_SUR
                    .Cells(idx, 7).StyleName = C_STYLENAME_SUR

                    .Cells(idx, 3).StyleName = C_STYLENAME_SUR
                    .Cells(idx, 9).StyleName = C_STYLENAME_SUR
                    .Cells(idx, 13).StyleName = C_STYLENAME_SUR

                    .Cells(idx, 6).StyleName = C_STYLENAME_CURRENCY
                    .Cells(idx, 8).StyleName = C_STYLENAME_CURRENCY

                    .Cells(idx, 4).StyleName = C_STYLENAME_CURRENCY
                    .Cells(idx, 10).StyleName = C_STYLENAME_CURRENCY
                    .Cells(idx, 11).StyleName = C_STYLENAME_CURRENCY
                    .Cells(idx, 12).StyleName = C_STYLENAME_CURRENCY

                    ' CD and NM go in as text, while the numeric columns below are set through
                    ' Value so that the SUR and CURRENCY styles format them.
                    .Cells(idx, 0).Text = dt.Rows(dataIdx)("CD").ToString
                    .Cells(idx, 1).Text = dt.Rows(dataIdx)("NM").ToString

                    ' Column 2 is filled only for the product-level layout. For category layouts
                    ' it is hidden again on every pass, which has the same effect as hiding it
                    ' once.
                    If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                        .Columns(2).Visible = False
                    Else
                        .Cells(idx, 2).Text = dt.Rows(dataIdx)("TANA_HOU_NM").ToString
                    End If

                    ' Values are copied as raw objects, whereas the totals below convert each one
                    ' with CDec. A DBNull or non-numeric value in any of these columns therefore
                    ' throws there, and the run ends in the Catch with ret at -255.
                    .Cells(idx, 5).Value = dt.Rows(dataIdx)("ZEN_ZAN_SUR")
                    .Cells(idx, 6).Value = dt.Rows(dataIdx)("ZEN_ZAN_KIN")
                    .Cells(idx, 7).Value = dt.Rows(dataIdx)("SIR_SUR")
                    .Cells(idx, 8).Value = dt.Rows(dataIdx)("SIR_KIN")
                    .Cells(idx, 3).Value = dt.Rows(dataIdx)("URI_SUR")
                    .Cells(idx, 4).Value = dt.Rows(dataIdx)("URI_KIN")
                    .Cells(idx, 9).Value = dt.Rows(dataIdx)("KON_ZAN_SUR")
                    .Cells(idx, 10).Value = dt.Rows(dataIdx)("KON_ZAN_KIN")
                    .Cells(idx, 11).Value = dt.Rows(dataIdx)("GENKA")
                    .Cells(idx, 12).Value = dt.Rows(dataIdx)("SONEKI")
                    .Cells(idx, 13).Value = dt.Rows(dataIdx)("RITU")

                    '合計を加算
                    PrevStockQtyTotal += CDec(dt.Rows(dataIdx)("ZEN_ZAN_SUR"))
                    PrevStockAmountTotal += CDec(dt.Rows(dataIdx)("ZEN_ZAN_KIN"))
                    ' The accumulators are form fields, not locals, so a run adds onto whatever
                    ' they hold on entry. It relies on the zeroing after the loop of the previous
                    ' completed run.
                    _purchaseQtyTotal += CDec(dt.Rows(dataIdx)("SIR_SUR"))
                    _purchaseAmountTotal += CDec(dt.Rows(dataIdx)("SIR_KIN"))
                    m_Uri_Sur_Kei += CDec(dt.Rows(dataIdx)("URI_SUR"))
                    m_Uri_Kin_Kei += CDec(dt.Rows(dataIdx)("URI_KIN"))
                    CurrStockQtyTotal += CDec(dt.Rows(dataIdx)("KON_ZAN_SUR"))
                    CurrStockAmountTotal += CDec(dt.Rows(dataIdx)("KON_ZAN_KIN"))
                    m_Genka_Kei += CDec(dt.Rows(dataIdx)("GENKA"))
                    m_Soneki_Kei += CDec(dt.Rows(dataIdx)("SONEKI"))
                    ' RITU is added up like the quantity and amount columns; for example, rows
                    ' with 10 and 20 give 30, not an average.
                    m_Ritu_Kei += CDec(dt.Rows(dataIdx)("RITU"))


                    ' cntRowKei rises by one per row, so it equals dt.Rows.Count only on the last
                    ' iteration, which produces the single total row.
                    cntRowKei = cntRowKei + 1

                    If cntRowKei = dt.Rows.Count Then

                        .AddRows(.RowCount, 1)

                        idx = .RowCount - 1

                        ' By now every row, including this last one, has been added to the totals.
                        ' The label passed in is the last data row's KAISYA_RYK.
                        Call SetCompanySubtotalRow(sheetIdx, idx, dt.Rows(dataIdx)("KAISYA_RYK").ToString)

                        ' Freezing one trailing row keeps the total row pinned at the bottom of
                        ' the sheet while the data rows scroll.
                        .FrozenTrailingRowCount = 1

                        ' The colour range spans every column of the last row, including column 2
                        ' when it is hidden.
                        .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).BackColor = gcolorGokeiBack
                        .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).ForeColor = gcolorGokeiFore

                    End If

                End With 'シートのwith

            Next


            '前の商品の合計を初期化
            PrevStockQtyTotal = 0
            ' Clearing here, after the loop, is what gives the next run zero totals. An exception
            ' or an Exit Try after a failed copy skips this block and leaves the sums in the
            ' fields.
            PrevStockAmountTotal = 0
            _purchaseQtyTotal = 0
            _purchaseAmountTotal = 0
            m_Uri_Sur_Kei = 0
            m_Uri_Kin_Kei = 0
            CurrStockQtyTotal = 0
            CurrStockAmountTotal = 0
            m_Genka_Kei = 0
            m_Soneki_Kei = 0
            m_Ritu_Kei = 0

            ' The progress form is advanced by 2, and DoEvents lets a pending click on its cancel
            ' button be handled before CancelClicked is read. A cancel leaves the sheet filled but
            ' returns -255.
            m_frmSyori.CountUp(2)
            Application.DoEvents()
            If m_frmSyori.CancelClicked = True Then
                strErrMsg = "処理を中止しました。"
                Exit Try
            End If


            ret = 0

        Catch ex As Exception

            ' Frame 0 of a stack trace taken inside this method is the method itself, so the
            ' message ends with its declaring type and name.
            Dim stack As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod().ReflectedType.ToString & vbCrLf & stack.GetMethod().Name

        Finally
            ' Because the message box is in Finally, failed copies, cancels and exceptions all
            ' report through this one place. A completed run leaves strErrMsg empty and shows
            ' nothing.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Same flow as ShowDataEigyo but built from template sheet 3, using columns 0 to 17. After 3/4
    ''' URI, 5/6 ZEN_ZAN and 7/8 SIR come 9/10 NYUSYU, 11/12 PRD and 13/14 KON_ZAN, then 15, 16 and
    ''' 17 take GENKA, SONEKI and RITU. Four extra totals are kept for the NYUSYU and PRD pairs.
    ''' </summary>
    Private Function ShowDataEigyo_NyuSyu() As Integer

        Dim strErrMsg As String = ""
        Dim spdView As SheetView
        Dim sheetIdx As Integer
        Dim dt As DataTable
        Dim idx As Integer
        Dim newFlg As Boolean = False
        Dim ret As Integer = -255
        Dim cntRowKei As Integer = 0

        Try

            ' Sheet 3 is the template here, so it is hidden along with the others and only its
            ' copy is shown.
            spdMain.Sheets(0).Visible = False
            spdMain.Sheets(1).Visible = False
            spdMain.Sheets(2).Visible = False


            With spdMain.Sheets(3)

                .Visible = False

                Select Case m_Joken.Tyohyo
                    Case PrintTargetKind.Bnr1
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR1 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR1 & "名"
                    Case PrintTargetKind.Bnr2
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR2 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR2 & "名"
                    Case PrintTargetKind.Bnr3
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR3 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR3 & "名"
                    Case PrintTargetKind.Bnr4
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR4 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR4 & "名"
                    Case PrintTargetKind.Bnr5
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR5 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR5 & "名"
                    Case PrintTargetKind.Bnr6
                        .ColumnHeader.Cells(0, 0).Text = gstrHIN_BNR6 & "コード"
                        .ColumnHeader.Cells(0, 1).Text = gstrHIN_BNR6 & "名"
                    Case PrintTargetKind.Hin
                        .ColumnHeader.Cells(0, 0).Text = "商品コード"
                        .ColumnHeader.Cells(0, 1).Text = "商品略名"
                End Select
            End With


            ' As in ShowDataEigyo, index 4 is the first position after the four templates, so
            ' spdMain must hold exactly four sheets here.
            sheetIdx = 3
            sheetIdx = sheetIdx + 1

            '複写シートコピー
            spdView = Nothing
            ' Copies sheet 3, whose header was set just above; copying before that change would
            ' give the copy the old labels.
            spdView = DirectCast(Serializer.LoadObjectXml(GetType(SheetView), Serializer.GetObjectXml(spdMain.Sheets(3), "CopySheet"), "CopySheet"), SheetView)
            If spdView Is Nothing Then
                strErrMsg = "シートのコピーに失敗しました"
                Exit Try
            End If

            spdView.SheetName = SpdComm.CheckSameSheetNm(spdMain, "損益一覧表", False, 0)
            spdView.Visible = True
            spdMain.Sheets.Add(spdView)

            dt = _dataSet.Tables(0)
            idx = 0

            For dataIdx As Integer = 0 To dt.Rows.Count - 1

                If dataIdx <> 0 Then

                    If newFlg = True Then

                        sheetIdx = sheetIdx + 1
                        '複写シートコピー
                        spdView = DirectCast(Serializer.LoadObjectXml(GetType(SheetView), Serializer.GetObjectXml(spdMain.Sheets(3), "CopySheet"), "CopySheet"), SheetView)
                        If spdView Is Nothing Then
                            strErrMsg = "シートのコピーに失敗しました"
                            Exit Try
                        End If

                        spdView.SheetName = SpdComm.CheckSameSheetNm(spdMain, "損益一覧表", False, 0)

                        spdView.Visible = True

                        spdMain.Sheets.Add(spdView)

                        newFlg = False
                    End If
                End If

                With spdMain.Sheets(sheetIdx)

                    .AddRows(.RowCount, 1)

                    idx = .RowCount - 1

                    .Cells(idx, 0).StyleName = C_STYLENAME_TEXT
                    .Cells(idx, 1).StyleName = C_STYLENAME_TEXT
                    .Cells(idx, 2).StyleName = C_STYLENAME_TEXT

                    '数値3桁・小数点以下2桁をセット
                    .Cells(idx, 5).StyleName = C_STYLENAME_SUR
                    .Cells(idx, 7).StyleName = C_STYLENAME_SUR

                    .Cells(idx, 3).StyleName = C_STYLENAME_SUR
                    .Cells(idx, 9).StyleName = C_STYLENAME_SUR
                    .Cells(idx, 11).StyleName = C_STYLENAME_SUR
                    .Cells(idx, 13).StyleName = C_STYLENAME_SUR
                    .Cells(idx, 17).StyleName = C_STYLENAME_SUR

                    .Cells(idx, 6).StyleName = C_STYLENAME_CURRENCY
                    .Cells(idx, 8).StyleName = C_STYLENAME_CURRENCY

                    .Cells(idx, 4).StyleName = C_STYLENAME_CURRENCY
                    .Cells(idx, 10).StyleName = C_STYLENAME_CURRENCY
                    .Cells(idx, 12).StyleName = C_STYLENAME_CURRENCY
                    .Cells(idx, 14).StyleName = C_STYLENAME_CURRENCY
                    .Cells(idx, 15).StyleName = C_STYLENAME_CURRENCY
                    .Cells(idx, 16).StyleName = C_STYLENAME_CURRENCY


                    .Cells(idx, 0).Text = dt.Rows(dataIdx)("CD").ToString
                    .Cells(idx, 1).Text = dt.Rows(dataIdx)("NM").ToString

                    ' Column 2 is hidden for every layout except the product-level one, which
                    ' fills it with TANA_HOU_NM instead.
                    If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                        .Columns(2).Visible = False
                    Else
                        .Cells(idx, 2).Text = dt.Rows(dataIdx)("TANA_HOU_NM").ToString
                    End If

                    .Cells(idx, 5).Value = dt.Rows(dataIdx)("ZEN_ZAN_SUR")
                    .Cells(idx, 6).Value = dt.Rows(dataIdx)("ZEN_ZAN_KIN")
                    .Cells(idx, 7).Value = dt.Rows(dataIdx)("SIR_SUR")
                    .Cells(idx, 8).Value = dt.Rows(dataIdx)("SIR_KIN")
                    .Cells(idx, 3).Value = dt.Rows(dataIdx)("URI_SUR")
                    .Cells(idx, 4).Value = dt.Rows(dataIdx)("URI_KIN")
                    ' NYUSYU_SUR and NYUSYU_KIN are converted with CDec before display, so a
                    ' DBNull in either throws here rather than at the totals.
                    .Cells(idx, 9).Value = CDec(dt.Rows(dataIdx)("NYUSYU_SUR"))
                    .Cells(idx, 10).Value = CDec(dt.Rows(dataIdx)("NYUSYU_KIN"))
                    .Cells(idx, 11).Value = dt.Rows(dataIdx)("PRD_SUR")
                    .Cells(idx, 12).Value = dt.Rows(dataIdx)("PRD_KIN")
                    .Cells(idx, 13).Value = dt.Rows(dataIdx)("KON_ZAN_SUR")
                    .Cells(idx, 14).Value = dt.Rows(dataIdx)("KON_ZAN_KIN")
                    .Cells(idx, 15).Value = dt.Rows(dataIdx)("GENKA")
                    .Cells(idx, 16).Value = dt.Rows(dataIdx)("SONEKI")
                    .Cells(idx, 17).Value = dt.Rows(dataIdx)("RITU")

                    '合計を加算
                    PrevStockQtyTotal += CDec(dt.Rows(dataIdx)("ZEN_ZAN_SUR"))
                    PrevStockAmountTotal += CDec(dt.Rows(dataIdx)("ZEN_ZAN_KIN"))
                    _purchaseQtyTotal += CDec(dt.Rows(dataIdx)("SIR_SUR"))
                    _purchaseAmountTotal += CDec(dt.Rows(dataIdx)("SIR_KIN"))
                    m_Uri_Sur_Kei += CDec(dt.Rows(dataIdx)("URI_SUR"))
                    m_Uri_Kin_Kei += CDec(dt.Rows(dataIdx)("URI_KIN"))

                    ' The receipt and production totals belong only to this layout and are cleared
                    ' together with the shared totals after the loop.
                    _receiptQtyTotal += CDec(dt.Rows(dataIdx)("NYUSYU_SUR"))
                    _receiptAmountTotal += CDec(dt.Rows(dataIdx)("NYUSYU_KIN"))
                    _productionQtyTotal += CDec(dt.Rows(dataIdx)("PRD_SUR"))
                    _productionAmountTotal += CDec(dt.Rows(dataIdx)("PRD_KIN"))

                    CurrStockQtyTotal += CDec(dt.Rows(dataIdx)("KON_ZAN_SUR"))
                    CurrStockAmountTotal += CDec(dt.Rows(dataIdx)("KON_ZAN_KIN"))
                    m_Genka_Kei += CDec(dt.Rows(dataIdx)("GENKA"))
                    m_Soneki_Kei += CDec(dt.Rows(dataIdx)("SONEKI"))
                    m_Ritu_Kei += CDec(dt.Rows(dataIdx)("RITU"))


                    cntRowKei = cntRowKei + 1

                    ' True only on the last iteration, so exactly one total row is added, and only
                    ' when dt has rows.
                    If cntRowKei = dt.Rows.Count Then

                        .AddRows(.RowCount, 1)

                        idx = .RowCount - 1

                        ' Called with the same arguments as in ShowDataEigyo; the four extra
                        ' totals are also complete at this point.
                        Call SetCompanySubtotalRow(sheetIdx, idx, dt.Rows(dataIdx)("KAISYA_RYK").ToString)

                        .FrozenTrailingRowCount = 1

                        .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).BackColor = gcolorGokeiBack
                        .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).ForeColor = gcolorGokeiFore

                    End If

                End With 'シートのwith

            Next


            '前の商品の合計を初期化
            PrevStockQtyTotal = 0
            PrevStockAmountTotal = 0
            _purchaseQtyTotal = 0
            _purchaseAmountTotal = 0
            m_Uri_Sur_Kei = 0
            m_Uri_Kin_Kei = 0

            ' These four must be cleared as well, or the next run of this layout would start from
            ' the old sums.
            _receiptQtyTotal = 0
            _receiptAmountTotal = 0
            _productionQtyTotal = 0
            _productionAmountTotal = 0

            CurrStockQtyTotal = 0
            CurrStockAmountTotal = 0
            m_Genka_Kei = 0
            m_Soneki_Kei = 0
            m_Ritu_Kei = 0

            ' Same cancel check as the plain layout; a cancel after the sheet is filled still
            ' returns -255.
            m_frmSyori.CountUp(2)
            Application.DoEvents()
            If m_frmSyori.CancelClicked = True Then
                strErrMsg = "処理を中止しました。"
                Exit Try
            End If


            ret = 0

        Catch ex As Exception

            Dim stack As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod().ReflectedType.ToString & vbCrLf & stack.GetMethod().Name

        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ' 0 after a completed run, -255 whenever a message was shown.
        Return ret

    End Function

#End Region

End Class

' Fills the spread on this form with one row per record of the first table in _dataSet, as a
' profit-and-loss list grouped by product or by one of six product classifications, ending in a
' company total row. Each of the two functions configures a hidden template sheet, clones it
' through XML serialization, and appends the clone as the visible sheet that receives the rows.
' ShowDataKeiri clones sheet 0 for the basic layout; ShowDataKeiri_NyuSyu clones sheet 2 for a
' wider layout that adds receipt/shipment and production columns. While filling, both add each
' numeric column into form-level totals, add a total row after the last record, then zero the
' totals. Both return 0 on success and -255 on a copy failure, an exception or cancellation,
' showing a message box in each failure case.
Partial Public Class ProductProfitListForm
	Inherits FRM_COM01_001

	''' <summary>
	''' データを設定する(商品別)
	''' </summary>
	''' <returns>0:正常終了 0以外:異常終了</returns>
	''' <remarks></remarks>
	Private Function ShowDataKeiri() As Integer

		' Any non-empty text here is shown in the Finally block, so every failure path only needs
		' to set it and exit.
		Dim wMsg As String = ""		'MessageBox表示文言
		' The result stays -255 unless the method reaches its final success line, so an early Exit
		' Function, an exception or a cancel all report failure.
		ShowDataKeiri = -255
		Dim bChangeTab As Boolean = False
		Dim nTabCount As Integer
		Dim nDataCount As Integer = 0

		Try
			' Sheet 0 is the template: it is hidden, and its headers are set before it is cloned,
			' so each copy inherits the header text chosen here.
			With spdMain.Sheets(0)
				.Visible = False
				'帳票種類毎の場合の設定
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
			' The other layout templates (1 to 3) are hidden as well, so only the appended copy is
			' visible.
			spdMain.Sheets(1).Visible = False
			spdMain.Sheets(2).Visible = False
			spdMain.Sheets(3).Visible = False

			' The result of 4 must address the sheet appended below, which holds only when the
			' spread contains exactly sheets 0 to 3 at this point.
			nTabCount = 0
			Dim nTabContentCount As Integer = _dataSet.Tables.Count

			''' 明細欄の定義体数を足しこむ
			nTabCount = nTabCount + 4

			' Writing sheet 0 to XML and loading it back yields a separate SheetView with the
			' template's styles and headers, so rows added to the copy leave the template empty.
			Dim myCopyTab As FarPoint.Win.Spread.SheetView = Nothing

			' 明細のシートをコピーする

			' 1枚目のシートをコピー
			myCopyTab = DirectCast(FarPoint.Win.Serializer.LoadObjectXml(GetType(FarPoint.Win.Spread.SheetView), FarPoint.Win.Serializer.GetObjectXml(spdMain.Sheets(0), "CopySheet"), "CopySheet"), FarPoint.Win.Spread.SheetView)
			If myCopyTab Is Nothing Then
				wMsg = "シートのコピーに失敗しました"
				Exit Function
			End If

			' The returned name becomes the tab caption of the new sheet.
			myCopyTab.SheetName = SpdComm.CheckSameSheetNm(spdMain, "損益一覧表", False, 0)
			myCopyTab.Visible = True

			spdMain.Sheets.Add(myCopyTab)

			' Only the first table is read; each of its rows must provide the columns named below,
			' and a DBNull in a numeric column makes CDec throw, which ends in the Catch block.
			Dim dt As DataTable = _dataSet.Tables(0)    '表に追加するデータを取得
			Dim nRowCount As Integer = 0

			' An empty table adds no rows and no total row, yet the empty copied sheet stays in
			' the spread.
			For i As Integer = 0 To dt.Rows.Count - 1
				If i <> 0 Then 'ブレイク
					If bChangeTab = True Then	'シートの切り替え
						nTabCount = nTabCount + 1

						'シートのコピー
						myCopyTab = DirectCast(FarPoint.Win.Serializer.LoadObjectXml(GetType(FarPoint.Win.Spread.SheetView), FarPoint.Win.Serializer.GetObjectXml(spdMain.Sheets(0), "CopySheet"), "CopySheet"), FarPoint.Win.Spread.SheetView)
						If myCopyTab Is Nothing Then
							wMsg = "シートのコピーに失敗しました"
							Exit Function
						End If

						myCopyTab.SheetName = SpdComm.CheckSameSheetNm(spdMain, "損益一覧表", False, 0)
						myCopyTab.Visible = True

						spdMain.Sheets.Add(myCopyTab)

						bChangeTab = False
					End If
				End If

				'データの設定
				With spdMain.Sheets(nTabCount)
					'行の追加
					.AddRows(.RowCount, 1)
					' The newly added row is always the last one, so RowCount - 1 is its index.
					nRowCount = .RowCount - 1	'追加した行をカレント行にする
					'列あたりスタイルの設定
					.Cells(nRowCount, 0).StyleName = C_STYLENAME_TEXT
					.Cells(nRowCount, 1).StyleName = C_STYLENAME_TEXT
					.Cells(nRowCount, 2).StyleName = C_STYLENAME_TEXT
					.Cells(nRowCount, 3).StyleName = C_STYLENAME_SUR
					.Cells(nRowCount, 5).StyleName = C_STYLENAME_SUR
					.Cells(nRowCount, 7).StyleName = C_STYLENAME_SUR
					.Cells(nRowCount, 9).StyleName = C_STYLENAME_SUR
					.Cells(nRowCount, 13).StyleName = C_STYLENAME_SUR

					.Cells(nRowCount, 4).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 6).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 8).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 10).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 11).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 12).StyleName = C_STYLENAME_CURRENCY

					'該当データ毎に行で表示
					.Cells(nRowCount, 0).Text = dt.Rows(i).Item("CD").ToString()			'コード
					.Cells(nRowCount, 1).Text = dt.Rows(i).Item("NM").ToString()			'略名
					' For classification reports column 2 is hidden on every row pass; only the
					' product report fills it with the inventory method name.
					If (m_Joken.Tyohyo <> PrintTargetKind.Hin) Then
						' 商品別以外はこの列を非表示にする
						.Columns(2).Visible = False
					Else
						.Cells(nRowCount, 2).Text = dt.Rows(i).Item("TANA_HOU_NM").ToString()	'棚卸方法（略）
					End If
					' Columns 3 to 13 hold, in order, previous balance, purchases, sales and
					' current balance as quantity/amount pairs, then cost, profit and rate.
					.Cells(nRowCount, 3).Value = dt.Rows(i).Item("ZEN_ZAN_SUR")				'前月残・数量
					.Cells(nRowCount, 4).Value = dt.Rows(i).Item("ZEN_ZAN_KIN")				'前月残・金額
					.Cells(nRowCount, 5).Value = dt.Rows(i).Item("SIR_SUR")			'仕入・数量
					.Cells(nRowCount, 6).Value = dt.Rows(i).Item("SIR_KIN")			'仕入・金額
					.Cells(nRowCount, 7).Value = dt.Rows(i).Item("URI_SUR")			'売上・数量
					.Cells(nRowCount, 8).Value = dt.Rows(i).Item("URI_KIN")			'売上・金額
					.Cells(nRowCount, 9).Value = dt.Rows(i).Item("KON_ZAN_SUR")	'今月残・数量
					.Cells(nRowCount, 10).Value = dt.Rows(i).Item("KON_ZAN_KIN")	'今月残・金額
					.Cells(nRowCount, 11).Value = dt.Rows(i).Item("GENKA")	'原価高
					.Cells(nRowCount, 12).Value = dt.Rows(i).Item("SONEKI")	'損益高
					.Cells(nRowCount, 13).Value = dt.Rows(i).Item("RITU")	'率

					' 集計
					PrevStockQtyTotal += CDec(dt.Rows(i).Item("ZEN_ZAN_SUR"))	' 前月残・数量
					PrevStockAmountTotal += CDec(dt.Rows(i).Item("ZEN_ZAN_KIN"))	' 前月残・金額
					_purchaseQtyTotal += CDec(dt.Rows(i).Item("SIR_SUR"))	' 仕入・数量
					_purchaseAmountTotal += CDec(dt.Rows(i).Item("SIR_KIN"))	' 仕入・金額
					m_Uri_Sur_Kei += CDec(dt.Rows(i).Item("URI_SUR"))	' 売上・数量
					m_Uri_Kin_Kei += CDec(dt.Rows(i).Item("URI_KIN"))	' 売上・金額
					CurrStockQtyTotal += CDec(dt.Rows(i).Item("KON_ZAN_SUR"))	' 今月残・数量
					CurrStockAmountTotal += CDec(dt.Rows(i).Item("KON_ZAN_KIN"))	' 今月残・金額
					m_Genka_Kei += CDec(dt.Rows(i).Item("GENKA"))	' 原価高
					m_Soneki_Kei += CDec(dt.Rows(i).Item("SONEKI"))	' 損益高
					m_Ritu_Kei += CDec(dt.Rows(i).Item("RITU"))	' 率

					' The running totals above are form-level fields rather than locals, so they
					' keep summing across every row of this call.
					nDataCount += 1
					' nDataCount equals the row count only on the last record; with 3 records it
					' becomes 3 at i = 2, and the total row is added as row index 3.
					If nDataCount = dt.Rows.Count Then
						'合計行の追加
						.AddRows(.RowCount, 1)
						' The company name for the total row is taken from the last record.
						nRowCount = .RowCount - 1	'追加した行をカレント行にする

						'会社計
						SetCompanySubtotalRow(nTabCount, nRowCount, dt.Rows(i).Item("KAISYA_RYK").ToString())

						'フリーズ行、列を設定
						.FrozenTrailingRowCount = 1
						' With FrozenTrailingRowCount set to 1 the total row stays visible while
						' scrolling; the colors cover every column of that last row.
						.Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).BackColor = gcolorGokeiBack
						.Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).ForeColor = gcolorGokeiFore
					End If
				End With
			Next

			' 会社計用の集計クリア
			PrevStockQtyTotal = 0
			' The totals are cleared only after the loop, after the total row has been set, so a
			' later call starts from zero.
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

			'プログレスバー
			m_frmSyori.CountUp(2)
			'メッセージイベント発生------------------------
			Application.DoEvents()
			'----------------------------------------------

			'中断
			If m_frmSyori.CancelClicked = True Then
				' DoEvents lets the progress form process a cancel click; on cancel the sheet
				' already built stays, but the result is -255.
				wMsg = "処理を中止しました。"
				Exit Function
			End If

			' Reached only when every row was written and no cancel was requested.
			ShowDataKeiri = 0

		Catch ex As Exception
			' Frame 0 of a new StackTrace is this method, so the message names the class and the
			' method that failed.
			Dim sf As StackFrame = New StackTrace().GetFrame(0)
			wMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
		Finally
			' Runs on every exit, including the early exits for a copy failure or a cancel,
			' because each of them sets the message first.
			If wMsg <> "" Then
				MessageBox.Show(wMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
		End Try

	End Function

	''' <summary>
	''' データを設定する(商品別)
	''' </summary>
	''' <returns>0:正常終了 0以外:異常終了</returns>
	''' <remarks>商品入出庫</remarks>
	Private Function ShowDataKeiri_NyuSyu() As Integer

		Dim wMsg As String = ""		'MessageBox表示文言
		' The same -255 default and message handling as in ShowDataKeiri apply here.
		ShowDataKeiri_NyuSyu = -255
		Dim bChangeTab As Boolean = False
		Dim nTabCount As Integer
		Dim nDataCount As Integer = 0

		Try
			' Sheet 2 is the template for this layout; its headers must be set before the clone
			' below so the copy inherits them.
			With spdMain.Sheets(2)
				.Visible = False
				'帳票種類毎の場合の設定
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
			' Sheets 0, 1 and 3 are hidden so the appended copy is the only visible sheet.
			spdMain.Sheets(0).Visible = False
			spdMain.Sheets(1).Visible = False
			spdMain.Sheets(3).Visible = False

			' Starting from 2 and adding 2 gives 4, again the index of the next appended sheet
			' only when the spread holds exactly four sheets.
			nTabCount = 2
			Dim nTabContentCount As Integer = _dataSet.Tables.Count
			''' 明細欄の定義体数を足しこむ
			nTabCount = nTabCount + 2

			' The copy is taken from sheet 2, not sheet 0, so this layout's 18 columns and headers
			' come with it.
			Dim myCopyTab As FarPoint.Win.Spread.SheetView = Nothing

			' 明細のシートをコピーする
			' 1枚目のシートをコピー
			myCopyTab = DirectCast(FarPoint.Win.Serializer.LoadObjectXml(GetType(FarPoint.Win.Spread.SheetView), FarPoint.Win.Serializer.GetObjectXml(spdMain.Sheets(2), "CopySheet"), "CopySheet"), FarPoint.Win.Spread.SheetView)
			If myCopyTab Is Nothing Then
				wMsg = "シートのコピーに失敗しました"
				Exit Function
			End If

			myCopyTab.SheetName = SpdComm.CheckSameSheetNm(spdMain, "損益一覧表", False, 0)
			myCopyTab.Visible = True

			spdMain.Sheets.Add(myCopyTab)

			' Rows must also carry NYUSYU_SUR, NYUSYU_KIN, PRD_SUR and PRD_KIN, in addition to the
			' columns used by ShowDataKeiri.
			Dim dt As DataTable = _dataSet.Tables(0)    '表に追加するデータを取得
			Dim nRowCount As Integer = 0

			' As in ShowDataKeiri, an empty table leaves an empty copied sheet with no total row.
			For i As Integer = 0 To dt.Rows.Count - 1
				If i <> 0 Then 'ブレイク
					If bChangeTab = True Then	'シートの切り替え
						nTabCount = nTabCount + 1

						'シートのコピー
						myCopyTab = DirectCast(FarPoint.Win.Serializer.LoadObjectXml(GetType(FarPoint.Win.Spread.SheetView), FarPoint.Win.Serializer.GetObjectXml(spdMain.Sheets(2), "CopySheet"), "CopySheet"), FarPoint.Win.Spread.SheetView)
						If myCopyTab Is Nothing Then
							wMsg = "シートのコピーに失敗しました"
							Exit Function
						End If

						myCopyTab.SheetName = SpdComm.CheckSameSheetNm(spdMain, "損益一覧表", False, 0)
						myCopyTab.Visible = True

						spdMain.Sheets.Add(myCopyTab)

						bChangeTab = False
					End If
				End If

				'データの設定
				With spdMain.Sheets(nTabCount)
					'行の追加
					.AddRows(.RowCount, 1)
					' The new row is the last one, so RowCount - 1 indexes it.
					nRowCount = .RowCount - 1	'追加した行をカレント行にする
					'列あたりスタイルの設定
					.Cells(nRowCount, 0).StyleName = C_STYLENAME_TEXT
					' In this layout quantity styles go to columns 3, 5, 7, 9, 11, 13 and 17 and
					' currency to 4, 6, 8, 10, 12, 14, 15 and 16; these must match the value
					' columns set below.
					.Cells(nRowCount, 1).StyleName = C_STYLENAME_TEXT
					.Cells(nRowCount, 2).StyleName = C_STYLENAME_TEXT
					.Cells(nRowCount, 3).StyleName = C_STYLENAME_SUR
					.Cells(nRowCount, 5).StyleName = C_STYLENAME_SUR
					.Cells(nRowCount, 11).StyleName = C_STYLENAME_SUR
					.Cells(nRowCount, 7).StyleName = C_STYLENAME_SUR
					.Cells(nRowCount, 9).StyleName = C_STYLENAME_SUR
					.Cells(nRowCount, 13).StyleName = C_STYLENAME_SUR
					.Cells(nRowCount, 17).StyleName = C_STYLENAME_SUR

					.Cells(nRowCount, 4).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 6).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 12).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 8).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 10).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 14).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 15).StyleName = C_STYLENAME_CURRENCY
					.Cells(nRowCount, 16).StyleName = C_STYLENAME_CURRENCY

					'該当データ毎に行で表示
					.Cells(nRowCount, 0).Text = dt.Rows(i).Item("CD").ToString()			'コード
					.Cells(nRowCount, 1).Text = dt.Rows(i).Item("NM").ToString()			'略名
					If (m_Joken.Tyohyo <> PrintTargetKind.Hin) Then
						' 商品別以外はこの列を非表示にする
						.Columns(2).Visible = False
					Else
						.Cells(nRowCount, 2).Text = dt.Rows(i).Item("TANA_HOU_NM").ToString()	'棚卸方法（略）
					End If
					' Sales move to columns 11 and 12, freeing 7 to 10 for receipt/shipment and
					' production; current balance, cost, profit and rate shift to 13 to 17.
					.Cells(nRowCount, 3).Value = dt.Rows(i).Item("ZEN_ZAN_SUR")	'前月残・数量
					.Cells(nRowCount, 4).Value = dt.Rows(i).Item("ZEN_ZAN_KIN")	'前月残・金額
					.Cells(nRowCount, 5).Value = dt.Rows(i).Item("SIR_SUR")		'仕入・数量
					.Cells(nRowCount, 6).Value = dt.Rows(i).Item("SIR_KIN")		'仕入・金額
					.Cells(nRowCount, 11).Value = dt.Rows(i).Item("URI_SUR")	'売上・数量
					.Cells(nRowCount, 12).Value = dt.Rows(i).Item("URI_KIN")	'売上・金額
					' The receipt/shipment values are converted with CDec before display, so a
					' DBNull there throws before any total is updated.
					.Cells(nRowCount, 7).Value = CDec(dt.Rows(i).Item("NYUSYU_SUR"))	'入出庫・数量
					.Cells(nRowCount, 8).Value = CDec(dt.Rows(i).Item("NYUSYU_KIN"))	'入出庫・金額
					.Cells(nRowCount, 9).Value = dt.Rows(i).Item("PRD_SUR")		'製品化・数量
					.Cells(nRowCount, 10).Value = dt.Rows(i).Item("PRD_KIN")	'製品化・金額
					.Cells(nRowCount, 13).Value = dt.Rows(i).Item("KON_ZAN_SUR")	'今月残・数量
					.Cells(nRowCount, 14).Value = dt.Rows(i).Item("KON_ZAN_KIN")	'今月残・金額
					.Cells(nRowCount, 15).Value = dt.Rows(i).Item("GENKA")	'原価高
					.Cells(nRowCount, 16).Value = dt.Rows(i).Item("SONEKI")	'損益高
					.Cells(nRowCount, 17).Value = dt.Rows(i).Item("RITU")	'率

					' 集計
					PrevStockQtyTotal += CDec(dt.Rows(i).Item("ZEN_ZAN_SUR"))	' 前月残・数量
					PrevStockAmountTotal += CDec(dt.Rows(i).Item("ZEN_ZAN_KIN"))	' 前月残・金額
					_purchaseQtyTotal += CDec(dt.Rows(i).Item("SIR_SUR"))	' 仕入・数量
					_purchaseAmountTotal += CDec(dt.Rows(i).Item("SIR_KIN"))	' 仕入・金額
					m_Uri_Sur_Kei += CDec(dt.Rows(i).Item("URI_SUR"))	' 売上・数量
					m_Uri_Kin_Kei += CDec(dt.Rows(i).Item("URI_KIN"))	' 売上・金額
					_receiptQtyTotal += CDec(dt.Rows(i).Item("NYUSYU_SUR"))	'入出庫・数量
					_receiptAmountTotal += CDec(dt.Rows(i).Item("NYUSYU_KIN"))	'入出庫・金額
					_productionQtyTotal += CDec(dt.Rows(i).Item("PRD_SUR"))	' 製品化・数量
					_productionAmountTotal += CDec(dt.Rows(i).Item("PRD_KIN"))	' 製品化・金額
					CurrStockQtyTotal += CDec(dt.Rows(i).Item("KON_ZAN_SUR"))	' 今月残・数量
					CurrStockAmountTotal += CDec(dt.Rows(i).Item("KON_ZAN_KIN"))	' 今月残・金額
					m_Genka_Kei += CDec(dt.Rows(i).Item("GENKA"))	' 原価高
					m_Soneki_Kei += CDec(dt.Rows(i).Item("SONEKI"))	' 損益高
					m_Ritu_Kei += CDec(dt.Rows(i).Item("RITU"))	' 率

					' nDataCount reaches the table's row count only on the last record, which
					' triggers the single total row.
					nDataCount += 1
					If nDataCount = dt.Rows.Count Then
						'合計行の追加
						.AddRows(.RowCount, 1)
						' The total row uses the company name from the last record, as in
						' ShowDataKeiri.
						nRowCount = .RowCount - 1	'追加した行をカレント行にする

						'会社計
						SetCompanySubtotalRow(nTabCount, nRowCount, dt.Rows(i).Item("KAISYA_RYK").ToString())

						'フリーズ行、列を設定
						.FrozenTrailingRowCount = 1
						.Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).BackColor = gcolorGokeiBack
						.Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).ForeColor = gcolorGokeiFore
					End If
				End With
			Next

			' 会社計用の集計クリア
			PrevStockQtyTotal = 0
			' All fifteen totals, including the receipt/shipment and production ones, are reset
			' after the total row is written.
			PrevStockAmountTotal = 0
			_purchaseQtyTotal = 0
			_purchaseAmountTotal = 0
			m_Uri_Sur_Kei = 0
			m_Uri_Kin_Kei = 0
			_receiptQtyTotal = 0
			_receiptAmountTotal = 0
			_productionQtyTotal = 0
			_productionAmountTotal = 0
			CurrStockQtyTotal = 0
			CurrStockAmountTotal = 0
			m_Genka_Kei = 0
			m_Soneki_Kei = 0
			m_Ritu_Kei = 0

			'プログレスバー
			m_frmSyori.CountUp(2)
			'メッセージイベント発生------------------------
			Application.DoEvents()
			'----------------------------------------------

			'中断
			If m_frmSyori.CancelClicked = True Then
				' A cancel detected after DoEvents shows this message and leaves the result at
				' -255.
				wMsg = "処理を中止しました。"
				Exit Function
			End If

			' Reached only after all rows were written without a cancel.
			ShowDataKeiri_NyuSyu = 0
		Catch ex As Exception
			' Frame 0 is this method, so the message names ShowDataKeiri_NyuSyu and its class.
			Dim sf As StackFrame = New StackTrace().GetFrame(0)
			wMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
		Finally
			' Every early exit sets the message first, so copy failures, cancels and exceptions
			' all produce a message box.
			If wMsg <> "" Then
				MessageBox.Show(wMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
		End Try

	End Function

End Class

Imports FarPoint.Win.Spread

''' <summary>
''' 多段明細のスプレッド：明細 1 件を DanSuu 行で表し、項目（Fld）を段 Dan・列 Retu に置く。項目の並び順が
''' Enter での入力順になる。行の追加、セル位置と項目の対応、次に移るセルの検索。
''' </summary>
Public Module SpdComm2

    ''' <summary>項目の定義</summary>
    Public Structure gtypSpdFldInfo
        ''' <summary>項目名</summary>
        Public Nm As String
        ''' <summary>表示する項目か</summary>
        Public IsDisp As Boolean
        ''' <summary>Enter での移動で飛ばす項目か</summary>
        Public IsSkip As Boolean
        ''' <summary>この画面で使う項目か</summary>
        Public IsYuko As Boolean
        ''' <summary>新しい行で入力できる項目か</summary>
        Public CanEditAsNewRow As Boolean
        ''' <summary>列</summary>
        Public Retu As Integer
        ''' <summary>段（明細内の行）</summary>
        Public Dan As Integer
        ''' <summary>
        ''' Number of rows and columns the field's cell covers. A value of 0 or 1 means no merge:
        ''' AddNewRow only merges above 1, and Covers treats anything below 1 as 1.
        ''' </summary>
        Public RowSpan As Integer
        Public ColSpan As Integer
        ''' <summary>セルの名前付きスタイル</summary>
        Public CellStyleNm As String
        ''' <summary>新しい行での値</summary>
        Public ValueAsNewRow As Object

        ''' <summary>
        ''' A Structure starts with False, 0 and Nothing. This sets a field to shown, used, not
        ''' skipped and not editable on a new row, at (0, 0) with a 1×1 cell.
        ''' </summary>
        Public Sub Initialize()
            Nm = ""
            IsDisp = True
            IsSkip = False
            IsYuko = True
            CanEditAsNewRow = False
            Retu = 0
            Dan = 0
            RowSpan = 1
            ColSpan = 1
            CellStyleNm = ""
            ValueAsNewRow = Nothing
        End Sub
    End Structure

    ''' <summary>明細スプレッドの定義</summary>
    Public Structure gtypSpdInfo
        ''' <summary>明細 1 件の行数</summary>
        Public DanSuu As Integer
        ''' <summary>表示する列の数</summary>
        Public ColCnt_Dsp As Integer
        ''' <summary>全部の列の数</summary>
        Public ColCnt_All As Integer
        ''' <summary>表示する項目の数（Fld の先頭から）</summary>
        Public FldCnt_Dsp As Integer
        ''' <summary>全部の項目の数</summary>
        Public FldCnt_All As Integer
        ''' <summary>
        ''' Indexed by field number, and the array order is the Enter order. AddNewRow and
        ''' GetSpdFldIdx read entries 0 to FldCnt_All - 1, so the array must hold at least that
        ''' many.
        ''' </summary>
        Public Fld() As gtypSpdFldInfo
        ''' <summary>項目のないセルのスタイルと値</summary>
        Public BlankCellStyleNm As String
        ''' <summary>
        ''' Written into every cell of a new record before the fields put in their own values.
        ''' </summary>
        Public BlankCellValue As Object
    End Structure

    ''' <summary>SearchNextCell の探す方向</summary>
    Public Enum SearchDirection
        ''' <summary>項目の順で次の、入力可・Enter で止まるセル</summary>
        NextEditableNoSkip
        ''' <summary>
        ''' Up, Down, Left and Right step one cell at a time from the current cell and stop at the
        ''' first shown, used field that is not the current one.
        ''' </summary>
        Up
        Down
        Left
        Right
    End Enum

    ''' <summary>AddNewRow で明細に付ける罫線</summary>
    Public Enum cellBorderType
        None
    End Enum

    ''' <summary>受注入力（D06）の明細項目（表示項目の番号）</summary>
    Public Enum enmJyuTuchiCol
        ''' <summary>
        ''' The numbers are indexes into Fld. No member is named for 13 or 28.
        ''' </summary>
        gadn_nDelLine = 0
        gadn_keyDenKbn = 1
        gadn_keyShukaKbn = 2
        gadn_keyGoodNm = 3
        gadn_sGoodNm1 = 4
        gadn_sGoodNm2 = 5
        gadn_sCokoKbn1 = 6
        gadn_sCokoKbn2 = 7
        gadn_sLotNo = 8
        gadn_sLotRen = 9
        gcolNoukiYmdMeisai = 10
        gadn_sTeki = 11
        gadn_sTanKbn = 12
        gadn_sIrisu = 14
        gadn_sCaseSu = 15
        gadn_sCaseTani = 16
        gadn_sJyuRyo = 17
        gadn_sZyuJyu = 18
        gadn_sJyuJyuTani = 19
        gadn_sJyuTani = 20
        gadn_sJyuGenTan = 21
        gadn_sJyuGenKin = 22
        gadn_sJyuTan = 23
        gadn_sJyuKin = 24
        gadn_sBikou1 = 25
        gadn_sBikou2 = 26
        gadn_sSireSki = 27
        gadn_sCheck = 29
        gadn_sJyuZeiKbn = 30
    End Enum

    ''' <summary>
    ''' PI_Row の位置に明細 1 件分（DanSuu 行）の行を加え、項目ごとにスタイル・新しい行での値・結合を設定する。
    ''' 新しい行で入力できる項目だけを入力可にし、行見出しに PI_Header を表示する。
    ''' </summary>
    Public Sub AddNewRow(ByRef PI_Info As gtypSpdInfo, ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer,
                         ByVal PI_Border As cellBorderType, ByVal PI_Header As String)
        ' Taking the larger of the two column counts lets the blank fill below cover every column
        ' that either count claims for the record.
        Dim cols As Integer = Math.Max(PI_Info.ColCnt_All, PI_Info.ColCnt_Dsp)
        ' Inserts DanSuu rows at PI_Row and pushes the rows below down. GetSpdFldIdx finds a row's
        ' place in its record with Mod DanSuu. That only matches these rows to their fields when
        ' PI_Row is a multiple of DanSuu.
        PI_Sheet.AddRows(PI_Row, PI_Info.DanSuu)
        If cols > 0 Then
            ' First every cell of the new record gets the blank style and value and is set
            ' UnEditable_Skip. The field loop then overwrites only its own cells. A cell that no
            ' field covers therefore stays locked and is passed over. This step must come before
            ' the loop, or it would wipe the fields' settings.
            Dim blank As Cell = PI_Sheet.Cells(PI_Row, 0, PI_Row + PI_Info.DanSuu - 1, cols - 1)
            blank.StyleName = PI_Info.BlankCellStyleNm
            blank.Value = PI_Info.BlankCellValue
            SpdComm.SetCellState(PI_Sheet, PI_Row, 0, PI_Row + PI_Info.DanSuu - 1, cols - 1, SpdComm.genmCellState.UnEditable_Skip)
        End If
        ' Walks all FldCnt_All fields, including hidden ones and ones this screen does not use.
        ' Each of them gets its style, start value and span. Only the edit state below depends on
        ' the flags.
        For i As Integer = 0 To PI_Info.FldCnt_All - 1
            Dim fld As gtypSpdFldInfo = PI_Info.Fld(i)
            ' The field's cell is the record's first row plus its Dan. For example, with DanSuu 2,
            ' PI_Row 10, Dan 1 and Retu 3, the cell is (11, 3).
            Dim cell As Cell = PI_Sheet.Cells(PI_Row + fld.Dan, fld.Retu)
            cell.StyleName = fld.CellStyleNm
            cell.Value = fld.ValueAsNewRow
            ' Spans are set only when greater than 1, so a span of 0 or 1 leaves the cell
            ' unmerged.
            If fld.RowSpan > 1 Then cell.RowSpan = fld.RowSpan
            If fld.ColSpan > 1 Then cell.ColumnSpan = fld.ColSpan
            ' A field that is not CanEditAsNewRow or not IsYuko keeps the UnEditable_Skip state
            ' from the blank fill. IsSkip chooses between Editable_Skip and Editable_NoSkip.
            If fld.CanEditAsNewRow AndAlso fld.IsYuko Then
                SpdComm.SetCellState(PI_Sheet, PI_Row + fld.Dan, fld.Retu,
                                     If(fld.IsSkip, SpdComm.genmCellState.Editable_Skip, SpdComm.genmCellState.Editable_NoSkip))
            End If
        Next
        ' A header of Nothing leaves the row header alone. An empty string is still written.
        If PI_Header IsNot Nothing Then
            Dim head As Cell = PI_Sheet.RowHeader.Cells(PI_Row, 0)
            head.Text = PI_Header
            If PI_Info.DanSuu > 1 Then head.RowSpan = PI_Info.DanSuu
        End If
    End Sub

    ''' <summary>
    ''' セル (PI_Row, PI_Col) にある項目の番号を PO_FldIdx に、その段を PO_Dan に返す。項目がなければどちらも -1。
    ''' 結合したセルの中の位置でもその項目を返す。
    ''' </summary>
    Public Sub GetSpdFldIdx(ByRef PI_Info As gtypSpdInfo, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByRef PO_FldIdx As Integer, ByRef PO_Dan As Integer)
        ' Both outputs start at -1, so every early exit and an unmatched cell report no field.
        PO_FldIdx = -1
        PO_Dan = -1
        If PI_Row < 0 OrElse PI_Col < 0 OrElse PI_Info.DanSuu <= 0 OrElse PI_Info.Fld Is Nothing Then Exit Sub
        ' dan is the row's place inside its record, counting records from row 0. For example, with
        ' DanSuu 3, row 7 gives dan 1, the second row of the third record.
        Dim dan As Integer = PI_Row Mod PI_Info.DanSuu
        ' The first field in array order that covers the cell wins, so overlapping fields resolve
        ' to the lowest index. Hidden and unused fields are matched too, and callers filter them.
        For i As Integer = 0 To PI_Info.FldCnt_All - 1
            If Covers(PI_Info.Fld(i), dan, PI_Col) Then
                PO_FldIdx = i
                ' PO_Dan is the field's top row, not the row asked about. For a field with Dan 0
                ' and RowSpan 2, a cell on dan 1 still gives PO_Dan 0.
                PO_Dan = PI_Info.Fld(i).Dan
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' (PI_Row, PI_Col) から PI_Dir の方向にある次のセルを PO_Row, PO_Col に返す。上下左右は隣の表示項目
    ''' （使わない項目・非表示の項目は越える）、NextEditableNoSkip は項目の順（明細の終わりからは次の明細）で次の、
    ''' Enter で止まる項目。なければ (PI_Row, PI_Col) のまま。
    ''' </summary>
    Public Sub SearchNextCell(ByRef PI_Info As gtypSpdInfo, ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer,
                              ByVal PI_Dir As SearchDirection, ByRef PO_Row As Integer, ByRef PO_Col As Integer)
        ' The outputs start as the input cell, so every path that finds nothing leaves the
        ' position unchanged.
        PO_Row = PI_Row
        PO_Col = PI_Col
        If PI_Info.DanSuu <= 0 OrElse PI_Info.Fld Is Nothing Then Exit Sub
        Dim curFld, curDan As Integer
        ' curFld is -1 on a cell with no field. The Enter search then starts from field 0 of the
        ' current record.
        GetSpdFldIdx(PI_Info, PI_Row, PI_Col, curFld, curDan)

        If PI_Dir = SearchDirection.NextEditableNoSkip Then
            ' rec is the record index by integer division. For example, with DanSuu 2, row 5 is
            ' record 2.
            Dim rec As Integer = PI_Row \ PI_Info.DanSuu
            Dim i As Integer = curFld + 1
            ' The search goes on while the record's first row exists. When one record's fields run
            ' out, it moves to field 0 of the next record. It stops at the end of the sheet
            ' without wrapping to the top.
            While rec * PI_Info.DanSuu < PI_Sheet.RowCount
                While i < PI_Info.FldCnt_All
                    Dim fld As gtypSpdFldInfo = PI_Info.Fld(i)
                    Dim r As Integer = rec * PI_Info.DanSuu + fld.Dan
                    ' A field is chosen only if it is shown, used and not skipped, its row lies
                    ' inside the sheet (a last record may be cut short), and SpdComm.IsStopCell
                    ' accepts the sheet cell. FldCnt_Dsp is not checked here.
                    If fld.IsDisp AndAlso fld.IsYuko AndAlso Not fld.IsSkip AndAlso r < PI_Sheet.RowCount _
                        AndAlso SpdComm.IsStopCell(PI_Sheet, r, fld.Retu) Then
                        PO_Row = r
                        PO_Col = fld.Retu
                        Exit Sub
                    End If
                    i += 1
                End While
                rec += 1
                i = 0
            End While
            Exit Sub
        End If

        ' One of dr and dc is ±1 and the other 0. NextEditableNoSkip has already returned before
        ' this point.
        Dim dr As Integer = If(PI_Dir = SearchDirection.Up, -1, If(PI_Dir = SearchDirection.Down, 1, 0))
        Dim dc As Integer = If(PI_Dir = SearchDirection.Left, -1, If(PI_Dir = SearchDirection.Right, 1, 0))
        ' The column limit is ColCnt_Dsp when it is set, else the sheet's column count. Columns
        ' past the display count are never reached.
        Dim maxCol As Integer = If(PI_Info.ColCnt_Dsp > 0, PI_Info.ColCnt_Dsp, PI_Sheet.ColumnCount)
        Dim row As Integer = PI_Row + dr
        Dim col As Integer = PI_Col + dc
        While row >= 0 AndAlso row < PI_Sheet.RowCount AndAlso col >= 0 AndAlso col < maxCol
            Dim f, d As Integer
            GetSpdFldIdx(PI_Info, row, col, f, d)
            ' Cells of the same field in the same record are skipped. This lets a step out of a
            ' merged field jump past its whole span. Cells with no field, hidden fields and unused
            ' fields are also passed. IsSkip is not checked, so arrow keys do reach skip fields.
            If f >= 0 AndAlso Not (f = curFld AndAlso row \ PI_Info.DanSuu = PI_Row \ PI_Info.DanSuu) _
                AndAlso PI_Info.Fld(f).IsDisp AndAlso PI_Info.Fld(f).IsYuko Then
                ' The result is set to the field's top-left cell. For example, with DanSuu 2, a
                ' move up from (5, 3) that lands in a field with Dan 0, Retu 2 and ColSpan 2
                ' returns (4, 2).
                PO_Row = (row \ PI_Info.DanSuu) * PI_Info.DanSuu + PI_Info.Fld(f).Dan
                PO_Col = PI_Info.Fld(f).Retu
                Exit Sub
            End If
            row += dr
            col += dc
        End While
    End Sub

    ''' <summary>
    ''' Rectangle test with spans counted as at least 1. For example, Dan 1, RowSpan 2, Retu 3 and
    ''' ColSpan 2 covers dans 1–2 and columns 3–4.
    ''' </summary>
    Private Function Covers(ByVal PI_Fld As gtypSpdFldInfo, ByVal PI_Dan As Integer, ByVal PI_Col As Integer) As Boolean
        Return PI_Dan >= PI_Fld.Dan AndAlso PI_Dan < PI_Fld.Dan + Math.Max(1, PI_Fld.RowSpan) _
            AndAlso PI_Col >= PI_Fld.Retu AndAlso PI_Col < PI_Fld.Retu + Math.Max(1, PI_Fld.ColSpan)
    End Function

End Module

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' スプレッドの共通処理：名前付きスタイル、セルの値の読み書き、セルの状態（入力可否・Enter での移動対象か）、
''' フォーカス表示とキー操作の設定。
''' セルの状態：入力できないセルはロック（Locked）、Enter での移動で飛ばすセルは TabStop が False。
''' </summary>
Public Module SpdComm

    ''' <summary>削除を指示した行の背景色</summary>
    Public ReadOnly spdDeathRowBackColor As Color = Color.FromArgb(192, 192, 192)

    ''' <summary>選択範囲の背景色</summary>
    Private ReadOnly m_SelectionBackColor As Color = Color.FromArgb(80, 255, 200, 0)

    ''' <summary>セルの状態</summary>
    Public Enum genmCellState
        ''' <summary>入力不可、Enter の移動で飛ばす</summary>
        UnEditable_Skip
        ''' <summary>入力可、Enter の移動で飛ばす</summary>
        Editable_Skip
        ''' <summary>入力可、Enter の移動で止まる</summary>
        Editable_NoSkip
    End Enum

#Region "表示とキー操作"

    ''' <summary>選択範囲（フォーカスのあるセル）を色分けして見えるようにする</summary>
    Public Sub SetFocusIndicator(ByVal PI_Spd As FpSpread)
        For Each sheet As SheetView In PI_Spd.Sheets
            ' Only the sheets present at the time of the call get the color.
            sheet.SelectionBackColor = m_SelectionBackColor
        Next
    End Sub

    ''' <summary>セル編集中（日本語入力の確定後も）に上下の矢印キーで前後の行へ移れるようにする</summary>
    Public Sub ChangeInputmap(ByVal PI_Spd As FpSpread)
        ' This map applies while a cell editor inside the spread has focus, so Up and Down change
        ' rows instead of staying in the editor.
        Dim map As InputMap = PI_Spd.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        map.Put(New Keystroke(Keys.Down, Keys.None), SpreadActions.MoveToNextRow)
        map.Put(New Keystroke(Keys.Up, Keys.None), SpreadActions.MoveToPreviousRow)
    End Sub

    ''' <summary>セルが表示されている位置（スプレッドの座標、見えていなければ空）</summary>
    Public Function GetCellRectangle(ByVal PI_Spd As FpSpread, ByVal PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As Rectangle
        ' Cells on a sheet that is not active have no on-screen position. The call passes viewport
        ' 0,0.
        If PI_Spd.ActiveSheet IsNot PI_Sheet Then Return Rectangle.Empty
        Return PI_Spd.GetCellRectangle(0, 0, PI_Row, PI_Col)
    End Function

    ''' <summary>
    ''' シート名 PI_Name がスプレッドのシートにまだなければそのまま、あれば "名前(2)"、"名前(3)"… の空いている
    ''' 名前を返す。呼出側はいずれも PI_Flg に False、PI_No に 0 を渡す。
    ''' </summary>
    Public Function CheckSameSheetNm(ByVal PI_Spd As FpSpread, ByVal PI_Name As String, ByVal PI_Flg As Boolean, Optional ByVal PI_No As Integer = 0) As String
        Dim name As String = PI_Name
        Dim n As Integer = 1
        ' The counter starts at 2. For example, if "売上" and "売上(2)" exist, the result is "売上(3)".
        While PI_Spd.Sheets(name) IsNot Nothing
            n += 1
            name = PI_Name & "(" & n & ")"
        End While
        Return name
    End Function

#End Region

#Region "名前付きスタイル"

    ''' <summary>文字のスタイル。0、または -255（PO_ErrMsg）。</summary>
    Public Function AddNamedStyle_Text(ByRef PI_Spd As FpSpread, ByVal PI_Name As String, ByRef PO_ErrMsg As String,
                                       Optional ByVal PI_MaxLength As Integer = 255, Optional ByVal PI_Locked As Boolean = True,
                                       Optional ByVal PI_HAlign As CellHorizontalAlignment = CellHorizontalAlignment.Left,
                                       Optional ByVal PI_VAlign As CellVerticalAlignment = CellVerticalAlignment.Center) As Integer
        Dim ct As New TextCellType
        ' Entered text is limited to this many characters, 255 by default.
        ct.MaxLength = PI_MaxLength
        Return AddStyle(PI_Spd, PI_Name, ct, PI_Locked, PI_HAlign, PI_VAlign, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' 数値のスタイル：小数 PI_Decimals 桁、PI_Min～PI_Max。PI_Separator で 3 桁区切り、PI_NegativeRed で負の数を赤、
    ''' PI_ShowZero が False なら 0 を表示しない。
    ''' 0、または -255（PO_ErrMsg）。
    ''' </summary>
    Public Function AddNamedStyle_Currency(ByRef PI_Spd As FpSpread, ByVal PI_Name As String, ByVal PI_Decimals As Integer,
                                           ByVal PI_Min As Double, ByVal PI_Max As Double, ByVal PI_Locked As Boolean, ByRef PO_ErrMsg As String,
                                           Optional ByVal PI_ShowZero As Boolean = True, Optional ByVal PI_Separator As Boolean = True,
                                           Optional ByVal PI_NegativeRed As Boolean = True,
                                           Optional ByVal PI_HAlign As CellHorizontalAlignment = CellHorizontalAlignment.Right,
                                           Optional ByVal PI_VAlign As CellVerticalAlignment = CellVerticalAlignment.Center,
                                           Optional ByVal PI_LeadingZero As LeadingZero = LeadingZero.UseRegional) As Integer
        ' PI_Min and PI_Max bound the values the number cell accepts.
        Dim ct As New NumberCellType
        ct.DecimalPlaces = PI_Decimals
        ct.MinimumValue = PI_Min
        ct.MaximumValue = PI_Max
        ct.ShowSeparator = PI_Separator
        ct.NegativeRed = PI_NegativeRed
        ct.ShowZero = PI_ShowZero
        ct.LeadingZero = PI_LeadingZero
        Return AddStyle(PI_Spd, PI_Name, ct, PI_Locked, PI_HAlign, PI_VAlign, PO_ErrMsg)
    End Function

    ''' <summary>チェックボックスのスタイル。0、または -255（PO_ErrMsg）。</summary>
    Public Function AddNamedStyle_CheckBox(ByRef PI_Spd As FpSpread, ByVal PI_Name As String, ByRef PO_ErrMsg As String, ByVal PI_Locked As Boolean,
                                           Optional ByVal PI_HAlign As CellHorizontalAlignment = CellHorizontalAlignment.Center,
                                           Optional ByVal PI_VAlign As CellVerticalAlignment = CellVerticalAlignment.Center) As Integer
        ' A check box takes no options beyond alignment and lock.
        Return AddStyle(PI_Spd, PI_Name, New CheckBoxCellType, PI_Locked, PI_HAlign, PI_VAlign, PO_ErrMsg)
    End Function

    ''' <summary>日付のスタイル。0、または -255（PO_ErrMsg）。</summary>
    Public Function AddNamedStyle_DateTime(ByRef PI_Spd As FpSpread, ByVal PI_Name As String, ByRef PO_ErrMsg As String,
                                           Optional ByVal PI_Format As DateTimeFormat = DateTimeFormat.ShortDate,
                                           Optional ByVal PI_Locked As Boolean = True,
                                           Optional ByVal PI_HAlign As CellHorizontalAlignment = CellHorizontalAlignment.Center,
                                           Optional ByVal PI_VAlign As CellVerticalAlignment = CellVerticalAlignment.Center) As Integer
        Dim ct As New DateTimeCellType
        ' The date display uses the given format, ShortDate by default.
        ct.DateTimeFormat = PI_Format
        Return AddStyle(PI_Spd, PI_Name, ct, PI_Locked, PI_HAlign, PI_VAlign, PO_ErrMsg)
    End Function

    Private Function AddStyle(ByVal PI_Spd As FpSpread, ByVal PI_Name As String, ByVal PI_CellType As ICellType, ByVal PI_Locked As Boolean,
                              ByVal PI_HAlign As CellHorizontalAlignment, ByVal PI_VAlign As CellVerticalAlignment, ByRef PO_ErrMsg As String) As Integer
        ' Every AddNamedStyle_ function ends here. Any exception from building or adding the style
        ' becomes -255 with the style name in the message.
        Try
            ' Cleared first so that success returns an empty message.
            PO_ErrMsg = ""
            Dim style As New NamedStyle(PI_Name)
            style.CellType = PI_CellType
            style.Locked = PI_Locked
            style.HorizontalAlignment = PI_HAlign
            style.VerticalAlignment = PI_VAlign
            PI_Spd.NamedStyles.Add(style)
            Return 0
        Catch ex As Exception
            PO_ErrMsg = "スタイル " & PI_Name & " の設定に失敗しました" & vbCrLf & ex.Message
            Return -255
        End Try
    End Function

#End Region

#Region "セルの値"

    ''' <summary>セルの値を文字列で（値がなければ ""）</summary>
    Public Function GetCellValue_String(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As String
        Dim v As Object = PI_Sheet.Cells(PI_Row, PI_Col).Value
        ' Nothing and DBNull both give "", so callers need no null check.
        Return If(v Is Nothing OrElse IsDBNull(v), "", Convert.ToString(v))
    End Function

    ''' <summary>セルの値を Decimal で（値がない・数でなければ 0）</summary>
    Public Function GetCellValue_Decimal(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As Decimal
        Dim v As Object = PI_Sheet.Cells(PI_Row, PI_Col).Value
        Dim d As Decimal
        If v Is Nothing OrElse IsDBNull(v) Then Return 0D
        ' Commas are removed before parsing, so "1,234.5" gives 1234.5; text that does not parse,
        ' such as "abc", gives 0.
        If TypeOf v Is String Then Return If(Decimal.TryParse(DirectCast(v, String).Replace(",", ""), d), d, 0D)
        Try
            ' Non-string values are converted directly, and any conversion failure gives 0.
            Return Convert.ToDecimal(v)
        Catch ex As Exception
            Return 0D
        End Try
    End Function

    ''' <summary>セルの値を Integer で（値がない・数でなければ 0）</summary>
    Public Function GetCellValue_Integer(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As Integer
        ' Decimal.Truncate drops the fraction toward zero, so 12.9 gives 12 and -12.9 gives -12.
        Return CInt(Decimal.Truncate(GetCellValue_Decimal(PI_Sheet, PI_Row, PI_Col)))
    End Function

    ''' <summary>セルに文字列を入れる。PO_Changed は値が変わったか。</summary>
    Public Sub SetCellValue_String(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Value As String, ByRef PO_Changed As Boolean)
        ' Nothing is stored as "", so clearing a cell this way compares against "".
        SetValue(PI_Sheet, PI_Row, PI_Col, If(PI_Value, ""), PO_Changed)
    End Sub

    ''' <summary>セルに Decimal を入れる。PO_Changed は値が変わったか。</summary>
    Public Sub SetCellValue_Decimal(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Value As Decimal, ByRef PO_Changed As Boolean)
        SetValue(PI_Sheet, PI_Row, PI_Col, PI_Value, PO_Changed)
    End Sub

    ''' <summary>セルに Integer を入れる。PO_Changed は値が変わったか。</summary>
    Public Sub SetCellValue_Integer(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Value As Integer, ByRef PO_Changed As Boolean)
        SetValue(PI_Sheet, PI_Row, PI_Col, PI_Value, PO_Changed)
    End Sub

    ''' <summary>セルに Boolean（チェック）を入れる。PO_Changed は値が変わったか。</summary>
    Public Sub SetCellValue_Boolean(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal bolCellData As Boolean, ByRef PO_Changed As Boolean)
        SetValue(PI_Sheet, PI_Row, PI_Col, bolCellData, PO_Changed)
    End Sub

    ''' <summary>セルに yyyyMMdd の日付を Date で入れる（空・日付でなければ値なし）。PO_Changed は値が変わったか。</summary>
    Public Sub SetCellValue_Date(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Ymd As String, ByRef PO_Changed As Boolean)
        Dim d As Date
        Dim v As Object = Nothing
        ' Empty text, or text that is not a real yyyyMMdd calendar day, leaves v as Nothing, which
        ' clears the cell.
        If Date.TryParseExact(If(PI_Ymd, "").Trim(), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then v = d
        SetValue(PI_Sheet, PI_Row, PI_Col, v, PO_Changed)
    End Sub

    Private Sub SetValue(ByVal PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Value As Object, ByRef PO_Changed As Boolean)
        Dim cell As Cell = PI_Sheet.Cells(PI_Row, PI_Col)
        Dim old As Object = cell.Value
        ' When both values are numbers but not strings, they are compared as Decimal, so replacing
        ' Integer 5 with Decimal 5 counts as no change. Otherwise Object.Equals is used, so the
        ' string "5" and the number 5 differ, and Nothing against Nothing is unchanged.
        If IsNumeric(old) AndAlso Not TypeOf old Is String AndAlso IsNumeric(PI_Value) AndAlso Not TypeOf PI_Value Is String Then
            PO_Changed = Convert.ToDecimal(old) <> Convert.ToDecimal(PI_Value)
        Else
            PO_Changed = Not Object.Equals(old, PI_Value)
        End If
        ' The value is written even when unchanged; PO_Changed only reports the comparison.
        cell.Value = PI_Value
    End Sub

#End Region

#Region "セルの状態"

    ''' <summary>セルが入力できるか（ロックされていないか）</summary>
    Public Function GetCellState_Editable(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As Boolean
        ' Only Locked is checked; TabStop does not affect whether a cell can be edited.
        Return Not PI_Sheet.Cells(PI_Row, PI_Col).Locked
    End Function

    ''' <summary>セルを入力可（Enter の移動で止まる）または入力不可（飛ばす）にする</summary>
    Public Sub SetCellState_Editable(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Editable As Boolean)
        ' Editable_Skip cannot be reached through this method, only through SetCellState.
        SetCellState(PI_Sheet, PI_Row, PI_Col, If(PI_Editable, genmCellState.Editable_NoSkip, genmCellState.UnEditable_Skip))
    End Sub

    ''' <summary>セルの状態を設定する</summary>
    Public Sub SetCellState(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_State As genmCellState)
        ' A single cell is set as a range of one cell.
        SetCellState(PI_Sheet, PI_Row, PI_Col, PI_Row, PI_Col, PI_State)
    End Sub

    ''' <summary>範囲（PI_Row1,PI_Col1～PI_Row2,PI_Col2）のセルの状態を設定する</summary>
    Public Sub SetCellState(ByRef PI_Sheet As SheetView, ByVal PI_Row1 As Integer, ByVal PI_Col1 As Integer,
                            ByVal PI_Row2 As Integer, ByVal PI_Col2 As Integer, ByVal PI_State As genmCellState)
        Dim cells As Cell = PI_Sheet.Cells(PI_Row1, PI_Col1, PI_Row2, PI_Col2)
        ' UnEditable_Skip gives Locked True and TabStop False. Editable_Skip gives False and
        ' False. Editable_NoSkip gives False and True.
        cells.Locked = (PI_State = genmCellState.UnEditable_Skip)
        cells.TabStop = (PI_State = genmCellState.Editable_NoSkip)
    End Sub

    ''' <summary>Enter で止まるセル（入力可で飛ばさない、見える列）か</summary>
    Friend Function IsStopCell(ByVal PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer) As Boolean
        Dim cell As Cell = PI_Sheet.Cells(PI_Row, PI_Col)
        ' Cells in hidden columns are skipped even when unlocked and TabStop.
        Return Not cell.Locked AndAlso cell.TabStop AndAlso PI_Sheet.Columns(PI_Col).Visible
    End Function

    ''' <summary>
    ''' (PI_Row, PI_Col) の次に Enter で止まるセル（右へ、行末からは次の行の先頭へ）を PO_Row, PO_Col に返す。
    ''' なければ (PI_Row, PI_Col) のまま。
    ''' </summary>
    Public Sub SubSearchNextCell(ByRef PI_Sheet As SheetView, ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByRef PO_Row As Integer, ByRef PO_Col As Integer)
        ' The outputs start as the input cell, so a caller can tell "no next cell" by finding the
        ' position unchanged.
        PO_Row = PI_Row
        PO_Col = PI_Col
        Dim r As Integer = PI_Row
        ' The search starts just right of the current cell. From the last column it moves to
        ' column 0 of the next row.
        Dim c As Integer = PI_Col + 1
        While r < PI_Sheet.RowCount
            While c < PI_Sheet.ColumnCount
                If IsStopCell(PI_Sheet, r, c) Then
                    PO_Row = r
                    PO_Col = c
                    Exit Sub
                End If
                c += 1
            End While
            r += 1
            ' Columns restart at 0 on each new row. The search does not wrap back to the first
            ' row, so after the last stop cell the position stays put.
            c = 0
        End While
    End Sub

#End Region

End Module

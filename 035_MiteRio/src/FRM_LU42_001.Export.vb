' Writes the tab-separated Shift_JIS text files that are later loaded into Excel, in two layouts:
' a flat total list from the first table of m_ds, and a cross layout with syu1_Kei values down the
' side, syu2_Kei values across the top, Meisai values in the cells and kaisyaKei grand totals.
' Both writers check the size against Excel's sheet limits before opening the file, then write a
' file-name line, a condition/date line, title lines and data lines. They step m_frmSyori per
' line, stop when its CancelClicked is set, and close and clear m_frmSyori in Finally, so it must
' be set before each call. The event handlers keep the sort combos in step with the checked output
' items, toggle the tax method combo, and add, update or delete saved conditions.
Option Strict Off
Option Explicit On

Partial Public Class FRM_LU42_001
    Inherits FRM_COM01_001
    '---------------------------------------------------------------------------------------
    '   定数定義
    '---------------------------------------------------------------------------------------
    Const C_XLS_MAX_ROW As Integer = 1048576
    Const C_XLS_MAX_COL As Integer = 16384

    '----------------------------------------------------------------------------------------
    '   メンバー変数定義
    '----------------------------------------------------------------------------------------

    '----------------------------------------------------------------------------------------
    '   Excelファイル作成処理（合計）
    '
    '   PI_FmtTxtFileNm:エクセルで読み込むテキストファイル名
    '   PI_FileNm:エクセルシートの1行目
    '
    '----------------------------------------------------------------------------------------
    Private Function MakeExcelWkTxt_Gokei(ByVal PI_FmtTxtFileNm As String, _
                                ByVal PI_FileNm As String, ByRef PO_ErrMsg As String) As Integer

        ' One buffer is reused for every output line and emptied by setting Length to 0 before
        ' each line is built.
        Dim wstr As System.Text.StringBuilder = New System.Text.StringBuilder()
        Dim wCellData() As String = {"", ""}
        Dim wstrOutputItem As String
        Dim wstrKeta As String
        Dim wstrFr As String
        Dim wstrTo As String
        Dim i As Integer, j As Integer

        ' Starts as failure so every early Exit Function (limit exceeded, cancel) and every caught
        ' exception returns -255; only a full run reaches the assignment of 0.
        MakeExcelWkTxt_Gokei = -255

        Try
            PO_ErrMsg = ""

            Dim dt As DataTable = m_ds.Tables(0)

            'ヘッダー項目、ヘッダー項目バーを表示する
            If dt.Rows.Count + 4 > C_XLS_MAX_ROW Then
                ' The +4 covers the header lines written before the data: file name,
                ' condition/date, digit row and titles. For example, 1,048,573 data rows give
                ' 1,048,577 and are refused. The message is shown here and PO_ErrMsg stays empty,
                ' so the caller gets -255 with no text.
                MessageBox.Show("出力行数上限の" & C_XLS_MAX_ROW & "を超えるので出力できません" & ControlChars.CrLf & _
                                "条件を指定して出力行数を調整してください" & ControlChars.CrLf & _
                                "（※非表示のシステム使用項目があるため出力行数＝集計項目１＋２＋３の項目数ではありません）", "合計集計表", MessageBoxButtons.OK)

                Exit Function

            End If

            ' The progress total is the number of data rows, matching one CountUp per row below.
            m_frmSyori.SetBarValue(dt.Rows.Count, 0, 0)

            'Excelで読み込むファイルを作る
            Using streamWrite As New System.IO.StreamWriter(PI_FmtTxtFileNm, False, System.Text.Encoding.GetEncoding("shift_jis"))
                ' The file is overwritten, not appended, and its first line is PI_FileNm as given.
                streamWrite.WriteLine(PI_FileNm)

                '帳票を出力する
                wstrFr = m_joken.DenYmdFr
                wstrTo = m_joken.DenYmdTo
                ' A non-empty date is expected as yyyyMMdd and becomes yyyy年MM月dd日. An empty value
                ' stays empty, so that side of the range is blank. A value shorter than 8
                ' characters makes Substring throw, which ends in the Catch.
                If wstrFr <> "" Then wstrFr = wstrFr.Substring(0, 4) & "年" & wstrFr.Substring(4, 2) & "月" & wstrFr.Substring(6, 2) & "日"
                If wstrTo <> "" Then wstrTo = wstrTo.Substring(0, 4) & "年" & wstrTo.Substring(4, 2) & "月" & wstrTo.Substring(6, 2) & "日"

                ' Invariant format info makes the creation date use the Gregorian calendar
                ' whatever the current culture is.
                streamWrite.WriteLine(txtJokenNm.Text & ControlChars.Tab & _
                                        "伝票日付：" & wstrFr & "～" & wstrTo & _
                                        " 作成日：" & Now.ToString("yyyy年MM月dd日", System.Globalization.DateTimeFormatInfo.InvariantInfo))

                wstr.Length = 0
                ' Third line: one OutputItemKeta entry per cell, in the same order as the output
                ' item titles.
                For i = 0 To m_joken.OutputItemKeta.Count - 1
                    wstr.Append(m_joken.OutputItemKeta(i) & ControlChars.Tab)
                Next
                streamWrite.WriteLine(wstr)

                '集計項目タイトル
                wstr.Length = 0
                ' A leading empty cell lines up with the first column of each data row, which
                ' holds SYUKEI_CD1 only when KaiSheetOn is set.
                wstr.Append(ControlChars.Tab)
                For i = 0 To 3

                    ' Each of the four levels always gets two title cells, matching the code/name
                    ' pair written per level in the data rows. With SyukeiCdFmt 0, they are the
                    ' code title (blank when CodeOn is off) and the name title. Otherwise they are
                    ' the code title and a blank.
                    If m_joken.SyukeiCdFmt(i) = 0 Then
                        '集計項目
                        If m_joken.CodeOn(i) = True Then
                            wstr.Append(m_joken.SyukeiCdStr(i) & ControlChars.Tab)
                            wstr.Append(m_joken.SyukeiNmStr(i) & ControlChars.Tab)
                        Else
                            wstr.Append(ControlChars.Tab)
                            wstr.Append(m_joken.SyukeiNmStr(i) & ControlChars.Tab)
                        End If
                    Else
                        wstr.Append(m_joken.SyukeiCdStr(i) & ControlChars.Tab)
                        wstr.Append(ControlChars.Tab)
                    End If
                Next

                '出力項目タイトル
                For i = 0 To m_joken.OutputItem.Count - 1
                    wstr.Append(m_joken.OutputItem(i) & ControlChars.Tab)
                Next
                streamWrite.WriteLine(wstr)

                For i = 0 To dt.Rows.Count - 1

                    wstr.Length = 0
                    ' The first cell stays present even when KaiSheetOn is off, so the columns do
                    ' not shift between the two settings.
                    If m_joken.KaiSheetOn = True Then
                        wstr.Append(CStr(dt.Rows(i)("SYUKEI_CD1")) & ControlChars.Tab)
                    Else
                        wstr.Append(ControlChars.Tab)
                    End If

                    For j = 0 To 3
                        ' A DBNull in any SYUKEI_CD/SYUKEI_NM column makes CStr throw, and the
                        ' export ends through the Catch.
                        wstr.Append(CStr(dt.Rows(i)("SYUKEI_CD" & j + 1)) & ControlChars.Tab)  '集計コード
                        wstr.Append(CStr(dt.Rows(i)("SYUKEI_NM" & j + 1)) & ControlChars.Tab)  '集計名
                    Next

                    wstrOutputItem = ""
                    wstrKeta = ""
                    ' OutputItem and OutputItemKeta are read by the same index, and each item name
                    ' is also used as the column name in dt.
                    For j = 0 To m_joken.OutputItem.Count - 1

                        wstrOutputItem = m_joken.OutputItem(j)
                        wstrKeta = m_joken.OutputItemKeta(j)
                        ' For 粗利率 columns, a zero is written as an empty cell and any other value
                        ' as its plain text.
                        If wstrOutputItem.IndexOf("粗利率") >= 0 Then
                            If CDec(dt.Rows(i)(wstrOutputItem)) = 0D Then
                                wstr.Append(ControlChars.Tab)
                            Else
                                wstr.Append(CStr(dt.Rows(i)(wstrOutputItem)) & ControlChars.Tab)
                            End If
                        ElseIf wstrOutputItem.IndexOf("平均") >= 0 And wstrOutputItem.IndexOf("単価") >= 0 Then
                            If CDec(dt.Rows(i)(wstrOutputItem)) = 0D Then
                                wstr.Append(ControlChars.Tab)
                            Else
                                wstr.Append(String.Format("{0:f" & wstrKeta & "}", CType(dt.Rows(i)(wstrOutputItem), Decimal)) & ControlChars.Tab)
                            End If
                        Else
                            ' For all other items, zeros are kept. A numeric Keta selects
                            ' fixed-point formatting; otherwise the raw value is written.
                            If IsNumeric(wstrKeta) Then
                                wstr.Append(String.Format("{0:f" & wstrKeta & "}", CType(dt.Rows(i)(wstrOutputItem), Decimal)) & ControlChars.Tab)
                            Else
                                wstr.Append(CStr(dt.Rows(i)(wstrOutputItem)) & ControlChars.Tab)
                            End If
                        End If

                    Next

                    streamWrite.WriteLine(wstr)

                    ' CountUp and DoEvents let the dialog repaint and handle a cancel click
                    ' between rows. On cancel, the method returns -255 with a message, and Using
                    ' closes the file with the rows already written.
                    m_frmSyori.CountUp(2)
                    Application.DoEvents()
                    If m_frmSyori.CancelClicked = True Then
                        PO_ErrMsg = "処理を中止しました。"
                        Exit Function
                    End If

                Next

            End Using

            MakeExcelWkTxt_Gokei = 0
        Catch ex As Exception
            ' Frame 0 of a stack trace taken here is this method, so the message carries the
            ' exception text plus this class and method name.
            Dim objStack As New System.Diagnostics.StackTrace()
            Dim objFrame As System.Diagnostics.StackFrame = objStack.GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.CrLf & ControlChars.CrLf & objFrame.GetMethod().ReflectedType.ToString() & ControlChars.CrLf & objFrame.GetMethod().Name
        Finally
            ' Runs on every exit, including the limit checks and cancel. m_frmSyori is closed and
            ' set to Nothing, and any error while closing is ignored.
            Try
                If m_frmSyori IsNot Nothing Then
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception

            End Try

        End Try

    End Function

    '----------------------------------------------------------------------------------------
    '   Excelファイル作成処理（クロス）
    '
    '   PI_FmtTxtFileNm:エクセルで読み込むテキストファイル名
    '   PI_FileNm:エクセルシートの1行目
    '
    '----------------------------------------------------------------------------------------
    Private Function MakeExcelWkTxt_Cross(ByVal PI_FmtTxtFileNm As String, _
                                ByVal PI_FileNm As String, ByRef PO_ErrMsg As String) As Integer

        Dim wstr As System.Text.StringBuilder = New System.Text.StringBuilder()
        Dim wstrSyu1Code As String
        Dim wstrSyu1Name As String
        Dim wstrOutputItem As String
        Dim wstrKeta As String
        Dim wstrFr As String
        Dim wstrTo As String
        Dim i As Integer

        ' Same failure default as the total layout: only a complete run returns 0.
        MakeExcelWkTxt_Cross = -255

        Try

            PO_ErrMsg = ""

            ' The tables are looked up by name. If one is missing, the lookup gives Nothing and
            ' the first use throws into the Catch.
            Dim dtMeisai As DataTable = m_ds.Tables("Meisai")
            Dim dtSyu1_Kei As DataTable = m_ds.Tables("syu1_Kei")
            Dim dtSyu2_Kei As DataTable = m_ds.Tables("syu2_Kei")

            ' More than 1000 columns of syu2 values needs the user's confirmation. Answering No
            ' returns -255 with a message.
            If dtSyu2_Kei.Rows.Count > 1000 Then
                If MessageBox.Show("集計項目横の出力列数が1000を超えますがそのまま出力しますか？", "合計集計表", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
                    PO_ErrMsg = "処理を中止しました"
                    Exit Function
                End If
            End If

            'ヘッダー項目、ヘッダー項目バーを表示する
            If dtSyu1_Kei.Rows.Count * m_joken.OutputItem.Count + m_joken.OutputItem.Count + 4 > C_XLS_MAX_ROW Then
                ' Lines = syu1 values × output items (one line per item per syu1 value), + one
                ' total line per item, + four header lines. For example, 1000 syu1 rows and 5
                ' items give 5009.
                MessageBox.Show("出力行数上限の" & C_XLS_MAX_ROW & "を超えるので出力できません" & ControlChars.CrLf & _
                                "条件を指定して出力行数を調整してください" & ControlChars.CrLf & _
                                "（※非表示のシステム使用項目があるため出力行数＝集計項目縦の項目数ではありません）", "合計集計表", MessageBoxButtons.OK)
                Exit Function
            End If

            ' Allows two columns per syu2 value plus seven more. For example, 8,188 values give
            ' 16,383 and pass, while 8,189 give 16,385 and are refused.
            If dtSyu2_Kei.Rows.Count * 2 + 4 + 1 + 2 > C_XLS_MAX_COL Then
                MessageBox.Show("出力列数上限の" & C_XLS_MAX_COL & "を超えるので出力できません" & ControlChars.CrLf & _
                                "条件を指定して出力行数を調整してください" & ControlChars.CrLf & _
                                "（※非表示のシステム使用項目があるため出力列数＝集計項目横の項目数ではありません）", "合計集計表", MessageBoxButtons.OK)
                Exit Function
            End If

            ' The progress total equals the number of item lines written below (detail lines plus
            ' total lines), each of which calls CountUp once.
            m_frmSyori.SetBarValue(dtSyu1_Kei.Rows.Count * m_joken.OutputItem.Count + m_joken.OutputItem.Count, 0, 0)

            'Excelで読み込むファイルを作る
            Using streamWrite As New System.IO.StreamWriter(PI_FmtTxtFileNm, False, System.Text.Encoding.GetEncoding("shift_jis"))
                streamWrite.WriteLine(PI_FileNm)

                '帳票を出力する
                wstrFr = m_joken.DenYmdFr
                wstrTo = m_joken.DenYmdTo
                If wstrFr <> "" Then wstrFr = wstrFr.Substring(0, 4) & "年" & wstrFr.Substring(4, 2) & "月" & wstrFr.Substring(6, 2) & "日"
                If wstrTo <> "" Then wstrTo = wstrTo.Substring(0, 4) & "年" & wstrTo.Substring(4, 2) & "月" & wstrTo.Substring(6, 2) & "日"

                streamWrite.WriteLine(txtJokenNm.Text & ControlChars.Tab & _
                                        "伝票日付：" & wstrFr & "～" & wstrTo & _
                                        " 作成日：" & Now.ToString("yyyy年MM月dd日", System.Globalization.DateTimeFormatInfo.InvariantInfo))


                '集計コード１＋集計名１＋集計コード２＋集計名２タイトル
                wstr.Length = 0
                ' The first two cells hold the CodeOn flags converted to text ("True"/"False").
                ' Then comes one title cell for each of levels 1 and 2.
                wstr.Append(m_joken.CodeOn(0) & ControlChars.Tab & m_joken.CodeOn(1) & ControlChars.Tab)
                If m_joken.SyukeiCdFmt(0) = 0 Then
                    If m_joken.CodeOn(0) = True Then
                        ' With a code shown, the code title and the name title share one cell,
                        ' separated by a space.
                        wstr.Append(m_joken.SyukeiCdStr(0) & " " & m_joken.SyukeiNmStr(0) & ControlChars.Tab)
                    Else
                        wstr.Append(m_joken.SyukeiNmStr(0) & ControlChars.Tab)
                    End If
                Else
                    wstr.Append(m_joken.SyukeiCdStr(0) & ControlChars.Tab)
                End If
                If m_joken.SyukeiCdFmt(1) = 0 Then
                    If m_joken.CodeOn(1) = True Then
                        wstr.Append(m_joken.SyukeiCdStr(1) & " " & m_joken.SyukeiNmStr(1) & ControlChars.Tab)
                    Else
                        wstr.Append(m_joken.SyukeiNmStr(1) & ControlChars.Tab)
                    End If
                Else
                    wstr.Append(m_joken.SyukeiCdStr(1) & ControlChars.Tab)
                End If
                streamWrite.WriteLine(wstr)

                wstr.Length = 0
                '集計コード２＋集計名２サブタイトル
                For i = 0 To dtSyu2_Kei.Rows.Count - 1

                    ' Each syu2 value takes two cells: code then name when SyukeiCdFmt(1) is 0,
                    ' otherwise a blank then the code. Both kinds are prefixed with an apostrophe.
                    If m_joken.SyukeiCdFmt(1) = 0 Then
                        wstr.Append("'" & CStr(dtSyu2_Kei.Rows(i)("SYUKEI_CD2")) & ControlChars.Tab)
                        wstr.Append("'" & CStr(dtSyu2_Kei.Rows(i)("SYUKEI_NM2")) & ControlChars.Tab)
                    Else
                        wstr.Append(ControlChars.Tab)
                        wstr.Append("'" & CStr(dtSyu2_Kei.Rows(i)("SYUKEI_CD2")) & ControlChars.Tab)

                    End If

                Next

                'ｎ行目には集計コード１毎の合計が入る
                If m_joken.SyukeiCdFmt(1) <> 0 And m_joken.CodeOn(1) = True Then
                    ' Where the 合計 heading lands depends on the level-2 format and CodeOn: it can
                    ' sit before or after the tab that closes the last pair.
                    wstr.Append("合計" & ControlChars.Tab)
                Else
                    wstr.Append(ControlChars.Tab & "合計")
                End If

                streamWrite.WriteLine(wstr)

                Dim drSel As DataRow()
                Dim j As Integer
                '一旦、行集計で作ったデータを作りなおす。
                For i = 0 To dtSyu1_Kei.Rows.Count - 1

                    ' With Option Strict Off the field is converted to String implicitly, so a
                    ' DBNull code or name throws here.
                    wstrSyu1Code = dtSyu1_Kei.Rows(i)("SYUKEI_CD1")
                    wstrSyu1Name = dtSyu1_Kei.Rows(i)("SYUKEI_NM1")

                    ' Takes the Meisai rows of this syu1 code, ordered by SYUKEI_CD2 in the
                    ' SortType(1) direction. Single quotes in the code are doubled so they cannot
                    ' break the filter expression.
                    drSel = dtMeisai.Select("SYUKEI_CD1 = '" & wstrSyu1Code.Replace("'", "''") & "'", "SYUKEI_CD2 " & m_joken.SortType(1))

                    '出力項目は必要項目のみ
                    For j = 0 To m_joken.OutputItem.Count - 1
                        ' One line is written per output item for each syu1 value, so a syu1 value
                        ' with 5 items produces 5 lines.
                        wstr.Length = 0

                        wstrOutputItem = m_joken.OutputItem(j)
                        wstrKeta = m_joken.OutputItemKeta(j)

                        ' The first two cells are the code and name, or the code twice when
                        ' SyukeiCdFmt(0) is not 0.
                        If m_joken.SyukeiCdFmt(0) = 0 Then
                            wstr.Append("'" & wstrSyu1Code & ControlChars.Tab & wstrSyu1Name & ControlChars.Tab)
                        Else
                            wstr.Append("'" & wstrSyu1Code & ControlChars.Tab & "'" & wstrSyu1Code & ControlChars.Tab)
                        End If
                        ' Cells three and four repeat the item name and its Keta on every line.
                        wstr.Append(wstrOutputItem & ControlChars.Tab & wstrKeta & ControlChars.Tab)

                        ' Each selected Meisai row adds an empty cell and then its value, two
                        ' cells per row as in the subtitle line. The zero and format rules are the
                        ' same as in the total layout.
                        For i1 As Integer = 0 To drSel.Length - 1
                            wstr.Append(ControlChars.Tab)

                            If wstrOutputItem.IndexOf("粗利率") >= 0 Then
                                If CDec(drSel(i1)(wstrOutputItem)) = 0D Then
                                    wstr.Append(ControlChars.Tab)
                                Else
                                    wstr.Append(CStr(drSel(i1)(wstrOutputItem)) & ControlChars.Tab)
                                End If
                            ElseIf wstrOutputItem.IndexOf("平均") >= 0 And wstrOutputItem.IndexOf("単価") >= 0 Then
                                If CDec(drSel(i1)(wstrOutputItem)) = 0D Then
                                    wstr.Append(ControlChars.Tab)
                                Else
                                    wstr.Append(String.Format("{0:f" & wstrKeta & "}", CType(drSel(i1)(wstrOutputItem), Decimal)) & ControlChars.Tab)
                                End If

                            Else
                                If IsNumeric(wstrKeta) Then
                                    wstr.Append(String.Format("{0:f" & wstrKeta & "}", CType(drSel(i1)(wstrOutputItem), Decimal)) & ControlChars.Tab)
                                Else
                                    wstr.Append(CStr(drSel(i1)(wstrOutputItem)) & ControlChars.Tab)
                                End If
                            End If
                        Next

                        '合計
                        wstr.Append(ControlChars.Tab)
                        ' The last cell is this syu1 value's total from syu1_Kei, written as plain
                        ' text after one more empty cell.
                        wstr.Append(CStr(dtSyu1_Kei.Rows(i)(wstrOutputItem)))

                        streamWrite.WriteLine(wstr)

                        ' Progress and cancel are checked once per written line. Cancel returns
                        ' -255 and leaves a partly written file.
                        m_frmSyori.CountUp(2)
                        Application.DoEvents()
                        If m_frmSyori.CancelClicked = True Then
                            PO_ErrMsg = "処理を中止しました。"
                            Exit Function
                        End If

                    Next

                Next

                '合計行
                For j = 0 To m_joken.OutputItem.Count - 1
                    ' Grand total lines: one per output item, with 合計 in the second cell.
                    wstr.Length = 0

                    wstrOutputItem = m_joken.OutputItem(j)
                    wstrKeta = m_joken.OutputItemKeta(j)

                    wstr.Append(ControlChars.Tab & "合計" & ControlChars.Tab)
                    wstr.Append(wstrOutputItem & ControlChars.Tab & wstrKeta & ControlChars.Tab)

                    ' Per-column totals come from syu2_Kei in row order. Only the numeric Keta
                    ' check applies here, so rate and average zeros are not blanked.
                    For i1 As Integer = 0 To dtSyu2_Kei.Rows.Count - 1
                        wstr.Append(ControlChars.Tab)
                        If IsNumeric(wstrKeta) Then
                            wstr.Append(String.Format("{0:f" & wstrKeta & "}", CType(dtSyu2_Kei.Rows(i1)(wstrOutputItem), Decimal)) & ControlChars.Tab)
                        Else
                            wstr.Append(CStr(dtSyu2_Kei.Rows(i1)(wstrOutputItem)) & ControlChars.Tab)
                        End If
                    Next

                    '合計
                    wstr.Append(ControlChars.Tab)
                    ' The overall total is read from the first row of kaisyaKei, so that table
                    ' needs at least one row.
                    wstr.Append(CStr(m_ds.Tables("kaisyaKei").Rows(0)(wstrOutputItem)))

                    streamWrite.WriteLine(wstr)

                    m_frmSyori.CountUp(2)
                    Application.DoEvents()
                    If m_frmSyori.CancelClicked = True Then
                        PO_ErrMsg = "処理を中止しました。"
                        Exit Function
                    End If
                Next


            End Using

            MakeExcelWkTxt_Cross = 0
        Catch ex As Exception
            Dim objStack As New System.Diagnostics.StackTrace()
            Dim objFrame As System.Diagnostics.StackFrame = objStack.GetFrame(0)
            ' Same error text as the total layout: the exception message plus this class and
            ' method name.
            PO_ErrMsg = ex.Message & ControlChars.CrLf & ControlChars.CrLf & objFrame.GetMethod().ReflectedType.ToString() & ControlChars.CrLf & objFrame.GetMethod().Name
        Finally
            ' Closes and clears m_frmSyori on every exit, as in the total layout.
            Try
                If m_frmSyori IsNot Nothing Then
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception

            End Try

        End Try

    End Function

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so e.CurrentValue is the state the item is
    ''' leaving.
    ''' </summary>
    Private Sub lstOutputItem_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstOutputItem.ItemCheck

        Dim wstr As String = ""
        Dim wSelItemStr As String
        Dim wIdx As Integer
        Dim i As Integer

        Try

            ' While m_Syorityu is True, lstSelectItem and the sort combos are left as they are.
            If m_Syorityu = True Then Exit Sub

            ' The item is read from SelectedItem, not e.Index, so the toggled item must be the
            ' selected one. With nothing selected, this throws and the error message is shown.
            wSelItemStr = lstOutputItem.SelectedItem.ToString.Trim   '中身は"粗利率 "  最後にスペースがあるから注意！！

            ' The sort combos hold five more entries before the output items, so list index 0 maps
            ' to combo item 5.
            wIdx = lstOutputItem.SelectedIndex + 5   'コンボ中に全項目を放り込んでいるから順番が異なる

            If Not e.CurrentValue = CheckState.Checked Then     'チェックを入れる場合

                ' New items go to the end, so lstSelectItem keeps the order in which items were
                ' checked.
                lstSelectItem.Items.Add(wSelItemStr)    '選択順序項目に追加
                lstSelectItem.SelectedIndex = lstSelectItem.Items.Count - 1

                ' 粗利率, any 累計 item and average unit price items are never offered as sort keys.
                If wSelItemStr <> "粗利率" And wSelItemStr.IndexOf("累計") < 0 And Not (wSelItemStr.IndexOf("平均") >= 0 And wSelItemStr.IndexOf("単価") >= 0) Then
                    '各ソート順序に対しコントロール表示
                    For i = 0 To 3
                        m_ctlCboSortItem(i).Items(wIdx).Visible = True
                    Next
                End If

            Else    'チェックを外す場合

                '選択順序項目から削除
                lstSelectItem.Items.Remove(wSelItemStr)

                '各ソート順序に対しコントロール非表示
                For i = 0 To 3

                    With m_ctlCboSortItem(i)
                        ' An unchecked item is hidden in all four combos. Any combo that had it
                        ' selected falls back to item 0.
                        .Items(wIdx).Visible = False
                        If .SelectedIndex = wIdx Then .SelectedIndex = 0
                    End With

                Next i

            End If

        Catch ex As Exception
            Dim objStack As New System.Diagnostics.StackTrace()
            Dim objFrame As System.Diagnostics.StackFrame = objStack.GetFrame(0)
            ' On error, the text is kept in wstr and shown by the Finally block.
            wstr = ex.Message & ControlChars.CrLf & ControlChars.CrLf & objFrame.GetMethod().ReflectedType.ToString() & ControlChars.CrLf & objFrame.GetMethod().Name

        Finally
            ' A message appears only when an error text was set.
            If wstr <> "" Then
                MessageBox.Show(wstr, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' The tax method combo can be edited only while chkZeikomi is checked.
    ''' </summary>
    Private Sub chkZeiKomi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkZeikomi.CheckedChanged

        '税込表示区分
        If chkZeikomi.Checked = True Then
            cboZeiSyutuHou.ReadOnly = False
        Else
            cboZeiSyutuHou.ReadOnly = True

        End If

    End Sub

    ''' <summary>
    ''' Handles both Add and Update; comparing sender tells which button was clicked.
    ''' </summary>
    Private Sub btnJokenAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJokenUpd.Click, btnJokenAdd.Click

        Dim wstr As String = ""
        Dim i As Integer

        Try

            ' The name is trimmed back into the text box. An empty name is refused before the form
            ' is disabled.
            txtJokenNm.Text = txtJokenNm.Text.Trim
            If txtJokenNm.Text = "" Then
                MessageBox.Show("帳票種類名を入力してください", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.ActiveControl = txtJokenNm
                Exit Sub
            End If

            ' Every exit after this point, including the early Exit Sub, passes through Finally,
            ' which re-enables the form and restores the cursor.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            '条件新規登録の場合のみ帳票種類名のチェックを行う
            If sender Is btnJokenAdd Then

                '帳票一覧をDBより取得する
                If ReadJokenNm_FromDB(m_tyohyoList, wstr) < 0 Then Exit Sub

                '既に同じ帳票が存在する場合はエラー
                For i = 0 To m_tyohyoList.Count - 1
                    ' Only an add reloads m_tyohyoList and refuses a name equal, after trimming,
                    ' to an existing one. An update keeps its own name without this check.
                    If txtJokenNm.Text.Trim = m_tyohyoList(i).Nm.Trim Then
                        MessageBox.Show("既に同じ帳票種類名が登録されています。帳票種類名を変更してください", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.ActiveControl = txtJokenNm
                        Exit Sub
                    End If
                Next

            End If

            'エラーチェック
            If FncErrCheck() < 0 Then Exit Sub

            '条件をクラスへ格納
            If SetJoken(wstr) < 0 Then Exit Sub

            '条件新規追加の場合は条件IDを初期化
            If sender Is btnJokenAdd Then m_jokenNo = 0

            '条件をＤＢへ登録
            If SaveJoken_ToDB(m_jokenNo, False, wstr) < 0 Then Exit Sub

            ' For an add, m_jokenNo was set to 0 just before SaveJoken_ToDB, so the buttons switch
            ' only if the save left it nonzero. The buttons then act on the stored condition.
            If m_jokenNo <> 0 Then

                btnJokenAdd.Enabled = False
                btnJokenUpd.Enabled = True
                btnJokenDel.Enabled = True

            End If

        Catch ex As Exception
            Dim objStack As New System.Diagnostics.StackTrace()
            Dim objFrame As System.Diagnostics.StackFrame = objStack.GetFrame(0)
            wstr = ex.Message & ControlChars.CrLf & ControlChars.CrLf & objFrame.GetMethod().ReflectedType.ToString() & ControlChars.CrLf & objFrame.GetMethod().Name

        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If wstr <> "" Then
                MessageBox.Show(wstr, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation first; No leaves before anything is disabled.
    ''' </summary>
    Private Sub btnJokenDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJokenDel.Click

        Dim wstr As String = ""

        Try

            'メッセージを出す
            If MessageBox.Show("選択中の帳票種類を削除してもよろしいですか？", "合計集計表", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then Exit Sub

            ' The form is re-enabled and the cursor restored in Finally on every path.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            '条件をDBより削除する
            If SaveJoken_ToDB(m_jokenNo, True, wstr) < 0 Then Exit Sub

            '条件IDを初期化
            m_jokenNo = 0

            'ボタンを切り替える
            btnJokenUpd.Enabled = False
            ' After a delete, Update and Delete are disabled and Add is left as it was. The list
            ' is then rebuilt by calling the drop-down handler directly with empty arguments.
            btnJokenDel.Enabled = False

            '一覧を再描画する
            txtJokenNm_DropDownOpen(Nothing, New GrapeCity.Win.Editors.DropDownOpeningEventArgs)

        Catch ex As Exception
            Dim objStack As New System.Diagnostics.StackTrace()
            Dim objFrame As System.Diagnostics.StackFrame = objStack.GetFrame(0)
            ' Exception text plus class and method name, shown by Finally.
            wstr = ex.Message & ControlChars.CrLf & ControlChars.CrLf & objFrame.GetMethod().ReflectedType.ToString() & ControlChars.CrLf & objFrame.GetMethod().Name

        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If wstr <> "" Then
                MessageBox.Show(wstr, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Sub

End Class

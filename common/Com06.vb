Imports System.Globalization
Imports System.Text

''' <summary>
''' 文字列の編集：SQL 用の引用符、日付文字列（yyyyMMdd、締日の 99）の変換と書式、バイト数での切り出し、
''' 全銀フォーマットの文字チェック、金額の書式。
''' </summary>
Public Module Com06

    ''' <summary>Com06_ToDate に渡す日付文字列の形</summary>
    Public Enum DATESTR_TYPE
        ''' <summary>yyyyMMdd</summary>
        YMD
        ''' <summary>yyyy/MM/dd</summary>
        SLASH_YMD
    End Enum

    ''' <summary>ToYMDFormat の出力書式</summary>
    Public Enum FORMAT_DATE_TYPE
        ''' <summary>yyyy/MM/dd</summary>
        SLASH_YMD
        ''' <summary>yy.MM.dd</summary>
        DOT_YMD_2Y
    End Enum

    ''' <summary>履歴テーブル（DR*_LOG）の LOG_FL で読む行</summary>
    Public Enum LogFilter
        ''' <summary>削除・移行で履歴に移った伝票</summary>
        onlyDelete = 4
    End Enum

    ''' <summary>
    ''' Invariant culture is used so that "/" in the formats stays a literal slash and parsing does
    ''' not depend on the user's regional settings.
    ''' </summary>
    Private ReadOnly m_Inv As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>
    ''' 文字列を SQL の '…' の中に置ける形にする（' を '' に）。PI_Like が True のときは LIKE の
    ''' ワイルドカード文字（[ % _）も文字そのものとして扱われるよう [ ] で囲む。
    ''' </summary>
    Public Function Com06_ForSql(ByVal PI_Str As String, ByVal PI_Like As Boolean) As String
        ' Nothing becomes "". Each single quote is doubled, so O'Neil becomes O''Neil.
        Dim s As String = If(PI_Str, "").Replace("'", "''")
        If PI_Like Then
            ' "[" must be replaced first. Otherwise the brackets added around % and _ would be
            ' escaped a second time. Example: 10%_a becomes 10[%][_]a.
            s = s.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]")
        End If
        Return s
    End Function

    ''' <summary>yyyyMM99（月末締）を、その月の末日の yyyyMMdd にする。それ以外はそのまま返す。</summary>
    Public Function Com06_99toDD(ByVal PI_Ymd As String) As String
        Dim s As String = If(PI_Ymd, "")
        Dim y, m As Integer
        ' Only an 8-character value ending in 99, with a numeric year of 1 or more and a month
        ' from 1 to 12, is converted. Example: 20240299 gives 2024 and 2, so the result is
        ' 20240229.
        If s.Length = 8 AndAlso s.EndsWith("99") AndAlso Integer.TryParse(s.Substring(0, 4), y) _
            AndAlso Integer.TryParse(s.Substring(4, 2), m) AndAlso y >= 1 AndAlso m >= 1 AndAlso m <= 12 Then
            Return s.Substring(0, 6) & Date.DaysInMonth(y, m).ToString("00")
        End If
        Return s
    End Function

    ''' <summary>月の末日の yyyyMMdd を yyyyMM99 にする（Com06_99toDD の逆）。それ以外はそのまま返す。</summary>
    Public Function Com06_DDto99(ByVal PI_Ymd As String) As String
        Dim s As String = If(PI_Ymd, "")
        Dim d As Date
        ' Only a valid date that is the last day of its month is changed. 20240229 becomes
        ' 20240299, while 20240228 is returned as it is.
        If TryYmd(s, d) AndAlso d.Day = Date.DaysInMonth(d.Year, d.Month) Then
            Return s.Substring(0, 6) & "99"
        End If
        Return s
    End Function

    ''' <summary>yyyyMMdd を yyyy/MM/dd で表す。日付でない文字列はそのまま返す。</summary>
    Public Function Com06_DayFmt(ByVal PI_Ymd As String) As String
        Dim d As Date
        If TryYmd(If(PI_Ymd, ""), d) Then Return d.ToString("yyyy/MM/dd", m_Inv)
        Return If(PI_Ymd, "")
    End Function

    ''' <summary>日付文字列を Date にする。形が違う・日付でないときは例外。</summary>
    Public Function Com06_ToDate(ByVal PI_Str As String, ByVal PI_Type As DATESTR_TYPE) As Date
        ' The slash form also accepts unpadded months and days, such as 2024/3/5. A value matching
        ' neither format throws FormatException.
        Dim fmt As String() = If(PI_Type = DATESTR_TYPE.YMD, New String() {"yyyyMMdd"}, New String() {"yyyy/MM/dd", "yyyy/M/d"})
        Return Date.ParseExact(If(PI_Str, "").Trim(), fmt, m_Inv, DateTimeStyles.None)
    End Function

    ''' <summary>yyyyMMdd（または yyyy/MM/dd）を指定の書式で表す。空はそのまま、日付でない文字列もそのまま返す。</summary>
    Public Function ToYMDFormat(ByVal PI_Ymd As String, ByVal PI_Type As FORMAT_DATE_TYPE) As String
        Dim s As String = If(PI_Ymd, "").Trim()
        Dim d As Date
        ' Tries yyyyMMdd first, then yyyy/MM/dd. The trimmed input is returned when neither
        ' parses, so "" stays "". Example: 20240305 with DOT_YMD_2Y gives 24.03.05.
        If Not TryYmd(s, d) AndAlso Not Date.TryParseExact(s, "yyyy/MM/dd", m_Inv, DateTimeStyles.None, d) Then Return s
        Return d.ToString(If(PI_Type = FORMAT_DATE_TYPE.DOT_YMD_2Y, "yy.MM.dd", "yyyy/MM/dd"), m_Inv)
    End Function

    ''' <summary>
    ''' 文字列を Shift-JIS のバイト数 PI_Len までに切る。PI_Dir が "L" なら左から、"R" なら右から残す。
    ''' 全角文字を半分で切ることはない。PI_Pad が True のときは足りない分を空白で埋めて PI_Len バイトにする。
    ''' </summary>
    Public Function Com06_StrCut(ByVal PI_Str As String, ByVal PI_Len As Integer, ByVal PI_Dir As String, ByVal PI_Pad As Boolean) As String
        ' Lengths are measured in Shift_JIS, where a half-width character is 1 byte and a
        ' full-width character is 2.
        Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim s As String = If(PI_Str, "")
        Dim fromRight As Boolean = String.Equals(PI_Dir, "R", StringComparison.OrdinalIgnoreCase)
        Dim sb As New StringBuilder
        Dim bytes As Integer = 0
        For i As Integer = 0 To s.Length - 1
            ' Characters are taken one at a time from the chosen end. From the right they are
            ' inserted at the front, so the kept text keeps its order.
            Dim ch As String = If(fromRight, s(s.Length - 1 - i), s(i)).ToString()
            Dim n As Integer = enc.GetByteCount(ch)
            ' Stops at the first character that would pass PI_Len, even if a narrower character
            ' comes after it. Example: ｱｲ漢字 with PI_Len 5 keeps ｱｲ漢 (4 bytes). With PI_Pad it
            ' becomes ｱｲ漢 plus one space.
            If bytes + n > PI_Len Then Exit For
            bytes += n
            If fromRight Then sb.Insert(0, ch) Else sb.Append(ch)
        Next
        If PI_Pad AndAlso bytes < PI_Len Then
            ' Padding goes on the side opposite the kept end, so from the right the text ends up
            ' right-aligned.
            If fromRight Then sb.Insert(0, New String(" "c, PI_Len - bytes)) Else sb.Append(" "c, PI_Len - bytes)
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' 全銀フォーマットで使える文字だけか：半角の数字、英大文字、カナ（小書き文字を除く）、濁点・半濁点、
    ''' 空白と記号 ( ) - . / \ ｢ ｣ ,
    ''' </summary>
    Public Function Com06_IsZenginString(ByVal PI_Str As String) As Boolean
        ' Small half-width kana are not allowed, even though they fall inside the kana range
        ' checked below.
        Const SMALL_KANA As String = "ｧｨｩｪｫｬｭｮｯ"
        Const SYMBOLS As String = " ()-./\｢｣,"
        For Each ch As Char In If(PI_Str, "")
            ' Only ASCII digits and upper-case letters are accepted. Lower-case and full-width
            ' characters fall through to the symbol test and fail.
            If (ch >= "0"c AndAlso ch <= "9"c) OrElse (ch >= "A"c AndAlso ch <= "Z"c) Then Continue For
            ' U+FF66 (ｦ) to U+FF9F (ﾟ) covers the half-width kana and the voicing marks. The
            ' long-vowel mark ｰ lies inside this range and is excluded explicitly.
            If ch >= "ｦ"c AndAlso ch <= "ﾟ"c AndAlso ch <> "ｰ"c AndAlso SMALL_KANA.IndexOf(ch) < 0 Then Continue For
            If SYMBOLS.IndexOf(ch) >= 0 Then Continue For
            Return False
        Next
        ' An empty string or Nothing has no characters to reject, so it returns True.
        Return True
    End Function

    ''' <summary>yyyyMMdd の正しい日付なら 0、それ以外は -1</summary>
    Public Function Com06_CheckYmd(ByVal PI_Ymd As String) As Integer
        Dim d As Date
        ' Nothing is passed on as "", so TryYmd never receives Nothing.
        Return If(TryYmd(If(PI_Ymd, ""), d), 0, -1)
    End Function

    ''' <summary>金額を 3 桁区切りの整数で表す</summary>
    Public Function ToCurrency(ByVal PI_Value As Double) As String
        ' The format has no decimal places, so the value is rounded to a whole number. For
        ' example, 1234567.4 gives 1,234,567 and a negative value keeps its minus sign.
        Return PI_Value.ToString("#,##0", m_Inv)
    End Function

    Private Function TryYmd(ByVal PI_Str As String, ByRef PO_Date As Date) As Boolean
        ' The length test runs first and needs a non-null string. Every caller in this module
        ' substitutes "" for Nothing.
        Return PI_Str.Length = 8 AndAlso Date.TryParseExact(PI_Str, "yyyyMMdd", m_Inv, DateTimeStyles.None, PO_Date)
    End Function

End Module

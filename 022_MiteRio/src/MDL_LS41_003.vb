Option Explicit On

Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' 仕入分析表　推移表のデータ取得。月度（前月度の締日の翌日～その月度の締日）ごとの仕入金額（税抜）と、その前年の
''' 同じ月度の金額を仕入先または商品ごとに並べる。並び順が分類・担当者のときは分類・担当者ごとに表を分ける。
''' </summary>
Public Module MDL_LS41_003

    ''' <summary>
    ''' Every row shows this label, since the trend report always shows the purchase amount.
    ''' </summary>
    Private Const C_ITEM_NM As String = "仕入金額"

    ''' <summary>
    ''' 推移表のデータを PO_Ds に入れる（表ごとに 1 シート、TableName がシート名）。列は BNR_CD、BNR_NM、CD、RM、
    ''' SIR_NM、KOUMOKU_NM、TUKI_1～TUKI_n（n は月度数）、GOUKEI、HEIKIN で、すべて表示用の文字。コードごとに
    ''' 当年実績・前年実績・前年比の 3 行、表の最後の 3 行はその表の合計。0、または -255（PO_ErrMsg）。
    ''' </summary>
    Public Function GetData_Suii(ByRef PO_Ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            With m_Joken.SubJokenSuii
                ' The month count comes from the closing dates; frYmd and zenFrYmd below are built
                ' to the same length.
                Dim cnt As Integer = .monSimYmd.Count
                ' 月度の始まり（前月度の締日の翌日）。前年は年の数字だけを 1 つ引く（0229 もそのまま）
                Dim frYmd As New List(Of String)
                Dim zenFrYmd As New List(Of String)
                For i As Integer = 0 To cnt - 1
                    Dim prev As String = ""
                    ' Moves the closing date back one month, asks FK01_CalcMonSimYmd for that
                    ' month's closing date, and adds one day. With closings on the 20th, each
                    ' month would start on the 21st of the month before.
                    If FK01_CalcMonSimYmd(ToDate(.monSimYmd(i)).AddMonths(-1).ToString("yyyyMMdd", CultureInfo.InvariantCulture), prev) <> 0 Then
                        PO_ErrMsg = "月次締切日の算出に失敗しました"
                        Return -255
                    End If
                    frYmd.Add(ToDate(prev).AddDays(1).ToString("yyyyMMdd", CultureInfo.InvariantCulture))
                    ' Only the four year digits change. Example: a start whose year is 2024
                    ' becomes the same month and day in 2023, and is compared as text only.
                    zenFrYmd.Add(CInt(frYmd(i).Substring(0, 4)) - 1 & frYmd(i).Substring(4))
                Next

                ' With code order the category is the constant '', so every row gets the same
                ' BNR_CD and falls into one table. No name query is run.
                Dim bnrSql As String = "''"
                Dim bnrNmSql As String = ""
                Select Case .SortType
                    Case SuiiSortType.SirBnr
                        bnrSql = "ISNULL(SR.SIRSK_BNR_CD1, '')"
                        bnrNmSql = "SELECT SIRSK_BNR_CD AS CD, SIRSK_BNR_NM AS NM FROM M41_SIRSK_BNR WHERE KAISYA_CD = @KAISYA_CD AND SIRSK_BNR_KBN = '1'"
                    Case SuiiSortType.SirTan
                        bnrSql = "ISNULL(SR.EIG_TNT_CD, '')"
                        bnrNmSql = "SELECT TAN_CD AS CD, TAN_RM AS NM FROM M29_TANTO WHERE KAISYA_CD = @KAISYA_CD"
                    Case SuiiSortType.HinBnr
                        bnrSql = "ISNULL(HN.HIN_BNR_CD1, '')"
                        bnrNmSql = "SELECT HIN_BNR_CD AS CD, HIN_BNR_NM AS NM FROM M51_HIN_BNR WHERE KAISYA_CD = @KAISYA_CD AND HIN_BNR_KBN = '1'"
                End Select

                ' 今年（最初の月度の始まり～最後の締日）と前年を日ごとに読む
                Dim prms As New List(Of SqlParameter)
                ' One query covers the first month's start to the last closing date, and the same
                ' span a year earlier, with daily rows. The office is passed as "" because this
                ' report has no office filter.
                Dim sql As String = MakeSqlSir(frYmd(0), .monSimYmd(cnt - 1), zenFrYmd(0), .zenSimYmd(cnt - 1), bnrSql, True, "", prms)
                Dim dsWk As New DataSet
                If gcnnMain.ExecuteAdapter(sql, dsWk, "SIR", prms.ToArray()) < 0 Then
                    PO_ErrMsg = "仕入データの読込みに失敗しました" & vbCrLf & gcnnMain.ErrMsg
                    Return -255
                End If
                Dim bnrNm As New Dictionary(Of String, String)
                If bnrNmSql <> "" Then
                    ' Reuses the same DataSet under another table name. If a code appears twice,
                    ' the last name read wins.
                    If gcnnMain.ExecuteAdapter(bnrNmSql, dsWk, "BNR", New SqlParameter("@KAISYA_CD", gstrKaiCd)) < 0 Then
                        PO_ErrMsg = "分類の読込みに失敗しました" & vbCrLf & gcnnMain.ErrMsg
                        Return -255
                    End If
                    For Each r As DataRow In dsWk.Tables("BNR").Rows
                        bnrNm(CStr(r("CD"))) = CStr(r("NM"))
                    Next
                End If

                ' コードごとの月度の金額（今年・前年）
                Dim codes As New SortedDictionary(Of String, Object())(StringComparer.Ordinal)
                For Each r As DataRow In dsWk.Tables("SIR").Rows
                    Dim key As String = CStr(r("BNR_CD")) & vbTab & CStr(r("GRP_CD"))
                    If Not codes.ContainsKey(key) Then
                        ' Slots: 0 category, 1 code, 2 name, 3 this year's amount per month, 4 the
                        ' previous year's amount per month.
                        codes(key) = New Object() {r("BNR_CD"), r("GRP_CD"), r("GRP_RM"), New Decimal(cnt - 1) {}, New Decimal(cnt - 1) {}}
                    End If
                    Dim ymd As String = CStr(r("DEN_YMD"))
                    For i As Integer = 0 To cnt - 1
                        ' Each daily row is added to every month whose range holds its date;
                        ' because the dates are yyyyMMdd, text comparison works.
                        If ymd >= frYmd(i) AndAlso ymd <= .monSimYmd(i) Then CType(codes(key)(3), Decimal())(i) += CDec(r("KIN"))
                        If ymd >= zenFrYmd(i) AndAlso ymd <= .zenSimYmd(i) Then CType(codes(key)(4), Decimal())(i) += CDec(r("ZEN_KIN"))
                    Next
                Next

                Dim dt As DataTable = Nothing
                Dim bnr As String = ""
                Dim nm As String = ""
                Dim sumCur() As Decimal = Nothing
                Dim sumZen() As Decimal = Nothing
                For Each v As Object() In codes.Values
                    Dim cur() As Decimal = CType(v(3), Decimal())
                    Dim zen() As Decimal = CType(v(4), Decimal())
                    ' Skipped codes add nothing to the table total and open no table.
                    If .Jogai_All0 AndAlso cur.All(Function(d) d = 0D) AndAlso zen.All(Function(d) d = 0D) Then Continue For
                    ' A change of category ends the current table: its three total rows are
                    ' written before a new table and new total arrays are started.
                    If dt Is Nothing OrElse bnr <> CStr(v(0)) Then
                        If dt IsNot Nothing Then AddRows(dt, bnr, nm, "", "合計", sumCur, sumZen)
                        bnr = CStr(v(0))
                        nm = If(bnrNm.ContainsKey(bnr), bnrNm(bnr), "")
                        dt = NewTable(cnt, TableName(bnr, nm))
                        PO_Ds.Tables.Add(dt)
                        sumCur = New Decimal(cnt - 1) {}
                        sumZen = New Decimal(cnt - 1) {}
                    End If
                    AddRows(dt, bnr, nm, CStr(v(1)), CStr(v(2)), cur, zen)
                    For i As Integer = 0 To cnt - 1
                        sumCur(i) += cur(i)
                        sumZen(i) += zen(i)
                    Next
                Next
                ' With no rows kept, one empty table is still added, so the output always has at
                ' least one sheet. It is named 未設定, or 仕入先別 / 商品別 for code order.
                If dt Is Nothing Then
                    PO_Ds.Tables.Add(NewTable(cnt, TableName("", "")))
                Else
                    AddRows(dt, bnr, nm, "", "合計", sumCur, sumZen)
                End If
            End With
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New StackTrace().GetFrame(0).GetMethod.Name
            Return -255
        End Try
    End Function

    Private Function ToDate(ByVal PI_Ymd As String) As Date
        ' An invalid date throws here, and the caller's Catch turns that into -255.
        Return Date.ParseExact(PI_Ymd, "yyyyMMdd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>表の名前（シート名）：コード順は集計対象、分類・担当者順はその名前（なければコード、空は「未設定」）</summary>
    Private Function TableName(ByVal PI_BnrCd As String, ByVal PI_BnrNm As String) As String
        If m_Joken.SubJokenSuii.SortType = SuiiSortType.CdJun Then
            Return If(m_Joken.Syukei = SyukeiTaisyo.Hin, "商品別", "仕入先別")
        End If
        If PI_BnrCd = "" Then Return "未設定"
        Return If(PI_BnrNm <> "", PI_BnrNm, PI_BnrCd)
    End Function

    ''' <summary>
    ''' The month columns are numbered from 1 (TUKI_1), while the arrays are indexed from 0.
    ''' </summary>
    Private Function NewTable(ByVal PI_Cnt As Integer, ByVal PI_Name As String) As DataTable
        Dim dt As New DataTable(PI_Name)
        For Each c As String In {"BNR_CD", "BNR_NM", "CD", "RM", "SIR_NM", "KOUMOKU_NM"}
            dt.Columns.Add(c, GetType(String))
        Next
        For i As Integer = 1 To PI_Cnt
            dt.Columns.Add("TUKI_" & i, GetType(String))
        Next
        dt.Columns.Add("GOUKEI", GetType(String))
        dt.Columns.Add("HEIKIN", GetType(String))
        Return dt
    End Function

    ''' <summary>1 コードの 3 行：当年実績、前年実績、前年比（月度ごと、合計、月平均）</summary>
    Private Sub AddRows(ByVal PO_Dt As DataTable, ByVal PI_BnrCd As String, ByVal PI_BnrNm As String, ByVal PI_Cd As String, ByVal PI_Rm As String,
                        ByVal PI_Cur() As Decimal, ByVal PI_Zen() As Decimal)
        ' The number of months comes from the array length, so one AddRows call works for both
        ' code rows and total rows.
        Dim cnt As Integer = PI_Cur.Length
        Dim cur As DataRow = PO_Dt.NewRow()
        Dim zen As DataRow = PO_Dt.NewRow()
        Dim hi As DataRow = PO_Dt.NewRow()
        For Each r As DataRow In {cur, zen, hi}
            r("BNR_CD") = PI_BnrCd
            r("BNR_NM") = PI_BnrNm
            r("CD") = PI_Cd
            r("RM") = PI_Rm
            r("SIR_NM") = C_ITEM_NM
        Next
        cur("KOUMOKU_NM") = "当年実績"
        zen("KOUMOKU_NM") = "前年実績"
        hi("KOUMOKU_NM") = "前年比"
        For i As Integer = 0 To cnt - 1
            cur("TUKI_" & (i + 1)) = PI_Cur(i).ToString("#,##0")
            zen("TUKI_" & (i + 1)) = PI_Zen(i).ToString("#,##0")
            ' Each month's ratio is this year over the previous year; it is blank when the
            ' previous year is 0.
            hi("TUKI_" & (i + 1)) = RateText(PI_Cur(i), PI_Zen(i))
        Next
        cur("GOUKEI") = PI_Cur.Sum().ToString("#,##0")
        zen("GOUKEI") = PI_Zen.Sum().ToString("#,##0")
        hi("GOUKEI") = RateText(PI_Cur.Sum(), PI_Zen.Sum())
        ' The monthly average is rounded to a whole number, halves away from zero. Example: 10
        ' over 4 months is 2.5, shown as "3".
        cur("HEIKIN") = Math.Round(PI_Cur.Sum() / cnt, 0, MidpointRounding.AwayFromZero).ToString("#,##0")
        zen("HEIKIN") = Math.Round(PI_Zen.Sum() / cnt, 0, MidpointRounding.AwayFromZero).ToString("#,##0")
        ' No ratio is shown for the average column.
        hi("HEIKIN") = ""
        PO_Dt.Rows.Add(cur)
        PO_Dt.Rows.Add(zen)
        PO_Dt.Rows.Add(hi)
    End Sub

End Module

Option Explicit On

Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' 仕入分析表　順位表のデータ取得。仕入伝票（D31・D32）の税抜金額（ZEIOFF）と数量を、今期（KikanFr～KikanTo）と
''' 前年（KikanFr_Zen～KikanTo_Zen）について仕入先または商品ごとに集計し、項目の大きい順に並べる。
''' </summary>
Public Module MDL_LS41_002

    ''' <summary>
    ''' 仕入伝票の明細から、集計対象のコード（GRP_CD）・名称・規格と、期間 PI_Fr～PI_To の税抜金額（KIN）・数量（SUR）、
    ''' 期間 PI_ZenFr～PI_ZenTo の金額（ZEN_KIN）・数量（ZEN_SUR）を読む SQL。税の伝票区分の行は入れない。
    ''' PO_Prms に値を入れる。PI_BnrSql は推移表の分類コードの式（BNR_CD、順位表は ''）。
    ''' </summary>
    Friend Function MakeSqlSir(ByVal PI_Fr As String, ByVal PI_To As String, ByVal PI_ZenFr As String, ByVal PI_ZenTo As String,
                               ByVal PI_BnrSql As String, ByVal PI_ByDay As Boolean, ByVal PI_JigyouCd As String,
                               ByVal PO_Prms As List(Of SqlParameter)) As String
        ' The select list and GROUP BY are assembled from the same grp expression, so a grouping
        ' change here affects both.
        Dim sb As New StringBuilder
        Dim grp As String
        Dim nm As String
        Dim kikaku As String
        ' By product, the code and name come from the detail line's product. Otherwise they come
        ' from the supplier on the header.
        If m_Joken.Syukei = SyukeiTaisyo.Hin Then
            grp = "B.HIN_CD"
            nm = "ISNULL(HN.HIN_RM, '')"
            kikaku = "ISNULL(HN.HIN_NM2, '')"
        Else
            grp = "H.SIRSK_CD"
            nm = "ISNULL(SR.SIRSK_RM, '')"
            ' Suppliers have no specification column, so KIKAKU is a constant empty string.
            kikaku = "''"
        End If
        ' BNR_CD is always selected. When PI_BnrSql is '' it is a constant and is left out of the
        ' GROUP BY further down.
        sb.AppendLine("SELECT " & grp & " AS GRP_CD, MAX(" & nm & ") AS GRP_RM, MAX(" & kikaku & ") AS KIKAKU, " & PI_BnrSql & " AS BNR_CD, ")
        ' By-day mode adds the slip date to the select list and the grouping, giving one row per
        ' code per day. The trend report needs this to split amounts into months.
        If PI_ByDay Then
            sb.AppendLine(" H.DEN_YMD, ")
        End If
        ' Conditional sums let one scan fill both periods. A slip that falls in both ranges is
        ' counted in both this year's and the previous year's totals.
        sb.AppendLine(" SUM(CASE WHEN H.DEN_YMD BETWEEN @FR AND @TO THEN B.ZEIOFF ELSE 0 END) AS KIN, ")
        sb.AppendLine(" SUM(CASE WHEN H.DEN_YMD BETWEEN @FR AND @TO THEN B.SUR ELSE 0 END) AS SUR, ")
        sb.AppendLine(" SUM(CASE WHEN H.DEN_YMD BETWEEN @ZEN_FR AND @ZEN_TO THEN B.ZEIOFF ELSE 0 END) AS ZEN_KIN, ")
        sb.AppendLine(" SUM(CASE WHEN H.DEN_YMD BETWEEN @ZEN_FR AND @ZEN_TO THEN B.SUR ELSE 0 END) AS ZEN_SUR ")
        sb.AppendLine("FROM D31_SIR_HD H ")
        sb.AppendLine(" INNER JOIN D32_SIR_BD B ON B.KAISYA_CD = H.KAISYA_CD AND B.DATA_NO = H.DATA_NO ")
        sb.AppendLine(" LEFT JOIN C06_DENKU DK ON DK.KAISYA_CD = B.KAISYA_CD AND DK.DENKU_CD = B.DENKU_CD ")
        sb.AppendLine(" LEFT JOIN M42_SIRSK SR ON SR.KAISYA_CD = H.KAISYA_CD AND SR.SIRSK_CD = H.SIRSK_CD ")
        sb.AppendLine(" LEFT JOIN M52_HIN HN ON HN.KAISYA_CD = B.KAISYA_CD AND HN.HIN_CD = B.HIN_CD ")
        sb.AppendLine("WHERE H.KAISYA_CD = @KAISYA_CD ")
        ' Only slips in either period are read; the CASE expressions above then decide which total
        ' each slip goes into.
        sb.AppendLine(" AND (H.DEN_YMD BETWEEN @FR AND @TO OR H.DEN_YMD BETWEEN @ZEN_FR AND @ZEN_TO) ")
        ' The LEFT JOIN lets a line whose slip type has no entry count as non-tax (flag treated as
        ' 0), so it is included.
        sb.AppendLine(" AND ISNULL(DK.ZEIDEN_FL, 0) = 0 ")
        PO_Prms.Add(New SqlParameter("@KAISYA_CD", gstrKaiCd))
        PO_Prms.Add(New SqlParameter("@FR", PI_Fr))
        PO_Prms.Add(New SqlParameter("@TO", PI_To))
        PO_Prms.Add(New SqlParameter("@ZEN_FR", PI_ZenFr))
        PO_Prms.Add(New SqlParameter("@ZEN_TO", PI_ZenTo))
        ' The office filter is added only for a non-empty code; "" means every office.
        If PI_JigyouCd <> "" Then
            sb.AppendLine(" AND H.JIGYOU_CD = @JIGYOU_CD ")
            PO_Prms.Add(New SqlParameter("@JIGYOU_CD", PI_JigyouCd))
        End If
        ' Only the category filter for the selected target is applied. Both branches use the name
        ' @BNR_CD1, and at most one of them adds the parameter.
        If m_Joken.Syukei = SyukeiTaisyo.Hin AndAlso If(m_Joken.HinBnrCd1, "") <> "" Then
            sb.AppendLine(" AND HN.HIN_BNR_CD1 = @BNR_CD1 ")
            PO_Prms.Add(New SqlParameter("@BNR_CD1", m_Joken.HinBnrCd1))
        ElseIf m_Joken.Syukei = SyukeiTaisyo.Sirsk AndAlso If(m_Joken.SirskBnrCd1, "") <> "" Then
            sb.AppendLine(" AND SR.SIRSK_BNR_CD1 = @BNR_CD1 ")
            PO_Prms.Add(New SqlParameter("@BNR_CD1", m_Joken.SirskBnrCd1))
        End If
        ' The name and specification are taken with MAX, so they need no grouping. Example:
        ' product mode with a category and by-day gives GROUP BY B.HIN_CD, ISNULL(HN.HIN_BNR_CD1,
        ' ''), H.DEN_YMD.
        sb.AppendLine("GROUP BY " & grp & If(PI_BnrSql = "''", "", ", " & PI_BnrSql) & If(PI_ByDay, ", H.DEN_YMD", ""))
        Return sb.ToString()
    End Function

    ''' <summary>比率（PI_Val / PI_Base）の表示："12.5%"。PI_Base が 0 なら ""。</summary>
    Friend Function RateText(ByVal PI_Val As Decimal, ByVal PI_Base As Decimal) As String
        ' A zero base gives an empty string, not a division error.
        If PI_Base = 0 Then Return ""
        ' Rounds to one decimal, halves away from zero. Example: 25 / 200 gives 12.5, shown as
        ' "12.5%"; 1 / 3 gives 33.333…, shown as "33.3%".
        Return Math.Round(PI_Val / PI_Base * 100D, 1, MidpointRounding.AwayFromZero).ToString("0.0") & "%"
    End Function

    ''' <summary>
    ''' 順位表のデータを PO_Ds の 1 表に入れる。列は JUNI（その他・合計の行は DBNull）、GRP_CD、GRP_RM、KIKAKU、
    ''' KOUMOKU_SEL（金額または数量）、KOUSEIHI・RUIKEIHI・NOBIRITU（"12.5%" の形の文字）、KOUMOKU_ZEN（前年）、
    ''' KOUMOKU_HOJO（仕入金額）。上位件数を指定すると残りは「その他」の 1 行（GRP_RM は件数）にまとめる。
    ''' 最後の行は合計（GRP_CD "合計"）。0、または -255（PO_ErrMsg）。
    ''' </summary>
    Public Function GetData_Juni(ByRef PO_Ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            Dim prms As New List(Of SqlParameter)
            With m_Joken
                ' No category expression and no by-day split, so the query returns one row per
                ' code with both periods summed.
                Dim sql As String = MakeSqlSir(.KikanFr, .KikanTo, .SubJokenJuni.KikanFr_Zen, .SubJokenJuni.KikanTo_Zen, "''", False,
                                               If(.SubJokenJuni.DenJigyouCd, ""), prms)
                Dim dsWk As New DataSet
                If gcnnMain.ExecuteAdapter(sql, dsWk, "SIR", prms.ToArray()) < 0 Then
                    PO_ErrMsg = "仕入データの読込みに失敗しました" & vbCrLf & gcnnMain.ErrMsg
                    Return -255
                End If
                ' The chosen item selects the current and previous-year columns. The auxiliary
                ' column is always the amount, even when ranking by quantity.
                Dim sur As Boolean = (.SubJokenJuni.Koumoku = JuniKoumoku.Sur)
                PO_Ds.Tables.Add(MakeJuniTable(dsWk.Tables("SIR"), If(sur, "SUR", "KIN"), If(sur, "ZEN_SUR", "ZEN_KIN"), "KIN",
                                               .SubJokenJuni.Jogai_0, .SubJokenJuni.TopKensu))
            End With
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New StackTrace().GetFrame(0).GetMethod.Name
            Return -255
        End Try
    End Function

    ''' <summary>集計した行（GRP_CD, GRP_RM, KIKAKU と項目の列）から順位表を作る。</summary>
    Private Function MakeJuniTable(ByVal PI_Src As DataTable, ByVal PI_SelCol As String, ByVal PI_ZenCol As String, ByVal PI_HojoCol As String,
                                   ByVal PI_Jogai0 As Boolean, ByVal PI_TopKensu As Integer) As DataTable
        Dim dt As New DataTable("JUNI")
        dt.Columns.Add("JUNI", GetType(Integer))
        For Each c As String In {"GRP_CD", "GRP_RM", "KIKAKU"}
            dt.Columns.Add(c, GetType(String))
        Next
        dt.Columns.Add("KOUMOKU_SEL", GetType(Decimal))
        For Each c As String In {"KOUSEIHI", "RUIKEIHI", "NOBIRITU"}
            dt.Columns.Add(c, GetType(String))
        Next
        dt.Columns.Add("KOUMOKU_ZEN", GetType(Decimal))
        dt.Columns.Add("KOUMOKU_HOJO", GetType(Decimal))

        ' Zero rows are dropped only when Jogai_0 is set. Rows are sorted by value, largest first,
        ' and ties are ordered by code in ordinal order, so equal values always come out in the
        ' same order.
        Dim rows As List(Of DataRow) = PI_Src.Rows.Cast(Of DataRow)() _
            .Where(Function(r) Not PI_Jogai0 OrElse CDec(r(PI_SelCol)) <> 0D) _
            .OrderByDescending(Function(r) CDec(r(PI_SelCol))).ThenBy(Function(r) CStr(r("GRP_CD")), StringComparer.Ordinal).ToList()
        ' 行がなければ空の表（合計も出さない）
        If rows.Count = 0 Then Return dt
        ' The total covers every row kept, including those later folded into その他, so shares are
        ' out of the grand total.
        Dim total As Decimal = rows.Sum(Function(r) CDec(r(PI_SelCol)))
        ' Example: TopKensu 3 with 10 rows shows 3 rows and folds 7. TopKensu 20 with 10 rows
        ' shows all 10 and leaves 0 to fold.
        Dim shown As Integer = If(PI_TopKensu > 0, Math.Min(PI_TopKensu, rows.Count), rows.Count)
        Dim ruikei As Decimal = 0D
        Dim juni As Integer = 0
        For i As Integer = 0 To shown - 1
            Dim sel As Decimal = CDec(rows(i)(PI_SelCol))
            ' 同じ値は同じ順位（1, 2, 2, 4 …）
            If i = 0 OrElse sel <> CDec(rows(i - 1)(PI_SelCol)) Then juni = i + 1
            ' Running sum for the cumulative share. Example: for those values (total 1,200) the
            ' shares read 41.7%, 66.7%, 91.7%, 100.0%.
            ruikei += sel
            ' The growth rate is this period over the previous year for the same code. It is blank
            ' when the previous year is 0.
            dt.Rows.Add(juni, rows(i)("GRP_CD"), rows(i)("GRP_RM"), rows(i)("KIKAKU"), sel, RateText(sel, total), RateText(ruikei, total),
                        RateText(sel, CDec(rows(i)(PI_ZenCol))), rows(i)(PI_ZenCol), rows(i)(PI_HojoCol))
        Next
        If PI_TopKensu > 0 Then
            ' 上位件数より後の行は「その他」にまとめる（GRP_RM はその件数）
            Dim rest As List(Of DataRow) = rows.Skip(shown).ToList()
            Dim sel As Decimal = rest.Sum(Function(r) CDec(r(PI_SelCol)))
            Dim zenRest As Decimal = rest.Sum(Function(r) CDec(r(PI_ZenCol)))
            ' Once the folded rows are added the running sum reaches the total, so cumulative
            ' shows 100.0%. It is blank when nothing was folded.
            dt.Rows.Add(DBNull.Value, "その他", rest.Count & "件", "", sel, RateText(sel, total), If(rest.Count = 0, "", RateText(total, total)),
                        RateText(sel, zenRest), zenRest, rest.Sum(Function(r) CDec(r(PI_HojoCol))))
        End If
        ' The previous-year total uses the same filtered rows as the current total, so the growth
        ' rate compares like with like.
        Dim zen As Decimal = rows.Sum(Function(r) CDec(r(PI_ZenCol)))
        ' The total row's share is 100.0% (blank if the total is 0) and its cumulative column is
        ' left blank.
        dt.Rows.Add(DBNull.Value, "合計", "", "", total, RateText(total, total), "", RateText(total, zen), zen,
                    rows.Sum(Function(r) CDec(r(PI_HojoCol))))
        Return dt
    End Function

End Module

Imports System.Text
Imports MiteRio.Com01Def
Imports MiteRio.Com03
Imports AB.ABComFunc01
Imports AB.ABComFunc02
Imports GrapeCity.Win.Editors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.CalcEngine
Imports VB = Microsoft.VisualBasic

Partial Module BalanceUpdateQueries

    Private Const C_TANAHOU_STANDARDCOST As String = "標準原価"
    Private Const C_TANAHOU_LASTSIR As String = "最終仕入"
    Private Const C_TANAHOU_SOUKOMOVINGAVG As String = "倉庫移動平均"
    Private Const C_TANAHOU_LOT As String = "ﾛｯﾄ原価"
    Private Const C_TANAHOU_ZAIKOTNK As String = "在庫単価"

    Public m_JokenSql As New StringBuilder

    '------------------------------------------------------------------------------------------
    ' 機能：商品別のデータ読込み関数
    '
    ' 引数：PO_ds       (OUT)DataSet カーソル
    '       PO_ErrMsg   (OUT)String  エラーメッセージ
    '
    ' 戻値：0          ：正常
    '       0以外      ：異常
    '
    '------------------------------------------------------------------------------------------
    Public Function GetData_Hin(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_sql As New StringBuilder
        Dim Ret As Com01Err
        Dim ExpRtn As Integer

        ' ExpRtn starts at -255, so every path except the one that reaches ExpRtn = 0 returns
        ' -255. That covers a read failure, an empty result and a caught exception.
        ExpRtn = -255
        Try
            ' The message is cleared first, so a successful call always returns an empty
            ' PO_ErrMsg.
            PO_ErrMsg = ""

            l_sql.Length = 0
            l_sql.AppendLine(" SELECT")
            l_sql.AppendLine(" KAISYA_CD, ")
            l_sql.AppendLine(" KAISYA_RYK, ")
            l_sql.AppendLine(" CD, ")
            l_sql.AppendLine(" NM, ")
            l_sql.AppendLine(" TANA_HOU_NM, ")
            l_sql.AppendLine(" ZEN_ZAN_SUR, ")
            l_sql.AppendLine(" ZEN_ZAN_KIN, ")
            l_sql.AppendLine(" SIR_SUR, ")
            l_sql.AppendLine(" SIR_KIN, ")
            l_sql.AppendLine(" NYUSYU_SUR, ")
            l_sql.AppendLine(" NYUSYU_KIN, ")
            l_sql.AppendLine(" PRD_SUR, ")
            l_sql.AppendLine(" PRD_KIN, ")
            l_sql.AppendLine(" URI_SUR, ")
            l_sql.AppendLine(" URI_KIN, ")
            l_sql.AppendLine(" KON_ZAN_SUR, ")
            l_sql.AppendLine(" KON_ZAN_KIN, ")
            ' m_Joken.NyuSyu decides whether NYUSYU_KIN and PRD_KIN count as cost. For example,
            ' 1000 + 500 + 200 + 100 - 300 gives GENKA 1500. With NyuSyu off, the same row gives
            ' 1200.
            If m_Joken.NyuSyu Then
                l_sql.AppendLine(" ZEN_ZAN_KIN + SIR_KIN + NYUSYU_KIN + PRD_KIN - KON_ZAN_KIN AS GENKA, ")
                l_sql.AppendLine(" URI_KIN-(ZEN_ZAN_KIN + SIR_KIN + NYUSYU_KIN + PRD_KIN - KON_ZAN_KIN) AS SONEKI, ")
                ' Cost of goods is opening value plus purchases plus NYUSYU and PRD amounts minus
                ' closing value. NULLIF turns zero sales into NULL, which avoids a divide-by-zero
                ' error, and ISNULL then gives RITU 0. Rounding to 3 places before *100 leaves one
                ' decimal of percent: 0.2345 becomes 0.235, shown as 23.5.
                l_sql.AppendLine(" ROUND(ISNULL((URI_KIN-(ZEN_ZAN_KIN + SIR_KIN + NYUSYU_KIN + PRD_KIN - KON_ZAN_KIN))/NULLIF(URI_KIN,0),0),3)*100 AS RITU ")
            Else
                ' Without NyuSyu, cost is opening value plus purchases minus closing value. For
                ' example, 1000 + 500 - 300 gives GENKA 1200, and sales of 1500 give SONEKI 300.
                l_sql.AppendLine(" ZEN_ZAN_KIN + SIR_KIN - KON_ZAN_KIN AS GENKA, ")
                l_sql.AppendLine(" URI_KIN-(ZEN_ZAN_KIN + SIR_KIN - KON_ZAN_KIN) AS SONEKI, ")
                ' With sales of 1500 and SONEKI of 300, the ratio is 0.2. It rounds to 0.200, so
                ' RITU is 20.0. A product with no sales gets RITU 0, not an error.
                l_sql.AppendLine(" ROUND(ISNULL((URI_KIN-(ZEN_ZAN_KIN + SIR_KIN - KON_ZAN_KIN))/NULLIF(URI_KIN,0),0),3)*100 AS RITU ")
            End If
            ' The column list above reads from a derived table. Its aliases (CD, NM and the summed
            ' amounts) are the names the outer expressions and filters use.
            l_sql.AppendLine(" FROM ")
            l_sql.AppendLine(" ( ")
            ' The inner query sums the work rows per product. The outer query derives GENKA,
            ' SONEKI and RITU from those sums, so the outer filters can test the totals.
            l_sql.AppendLine(" SELECT")
            l_sql.AppendLine(" WLZ21.KAISYA_CD AS KAISYA_CD,")
            l_sql.AppendLine(" WLZ21.KAISYA_RYK AS KAISYA_RYK,")
            l_sql.AppendLine(" WLZ21.HIN_CD AS CD,")
            l_sql.AppendLine(" WLZ21.HIN_RM AS NM,")
            l_sql.AppendLine(" WLZ21.TANA_HOU_NM,")
            l_sql.AppendLine(" SUM(WLZ21.ZEN_ZAN_SUR) AS ZEN_ZAN_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.ZEN_ZAN_KIN) AS ZEN_ZAN_KIN,")
            l_sql.AppendLine(" SUM(WLZ21.SIR_SUR) AS SIR_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.SIR_KIN) AS SIR_KIN,")
            l_sql.AppendLine(" SUM(WLZ21.NYUSYU_SUR) AS NYUSYU_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.NYUSYU_KIN) AS NYUSYU_KIN,")
            l_sql.AppendLine(" SUM(WLZ21.PRD_SUR) AS PRD_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.PRD_KIN) AS PRD_KIN,")
            l_sql.AppendLine(" SUM(WLZ21.URI_SUR) AS URI_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.URI_KIN) AS URI_KIN,")
            l_sql.AppendLine(" SUM(WLZ21.KON_ZAN_SUR) AS KON_ZAN_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.KON_ZAN_KIN) AS KON_ZAN_KIN")
            ' Rows are read from the WLZ21_SONEKI_2 work table and inner-joined to M52_HIN on
            ' product code and company. A work row with no matching M52_HIN row is dropped before
            ' summing.
            l_sql.AppendLine(" FROM WLZ21_SONEKI_2 AS WLZ21")
            l_sql.AppendLine(" INNER JOIN M52_HIN AS M52 ON")
            l_sql.AppendLine(" M52.HIN_CD = WLZ21.HIN_CD AND")
            l_sql.AppendLine(" M52.KAISYA_CD = WLZ21.KAISYA_CD")
            ' Each optional condition below ends with AND. The fixed TANID and KAISYA_CD
            ' conditions must stay last to close the clause, so the SQL stays valid when no
            ' optional filter is set.
            l_sql.AppendLine(" WHERE")
            ' An empty HinKbn value adds no condition. A non-empty value is passed through
            ' Com06.Com06_ForSql, placed inside quotes and must equal M52.HIN_KBN1 exactly. Levels
            ' 1 to 5 follow the same pattern and combine with AND.
            If m_Joken.HinKbn1 <> "" Then
                l_sql.AppendLine(" M52.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            End If
            If m_Joken.HinKbn2 <> "" Then
                l_sql.AppendLine(" M52.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            End If
            If m_Joken.HinKbn3 <> "" Then
                l_sql.AppendLine(" M52.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            End If
            If m_Joken.HinKbn4 <> "" Then
                l_sql.AppendLine(" M52.HIN_KBN4 = '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            End If
            If m_Joken.HinKbn5 <> "" Then
                l_sql.AppendLine(" M52.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            End If
            ' Work rows are limited to the current gstrTanmatu and company. Rows stored under
            ' other values are never summed.
            l_sql.AppendLine(" WLZ21.TANID = '" & Com06.Com06_ForSql(gstrTanmatu, False) & "' AND")
            l_sql.AppendLine(" WLZ21.KAISYA_CD ='" & Com06.Com06_ForSql(gstrKaiCd, False) & "'")
            ' TANA_HOU_NM is part of the grouping, so a product with more than one value there
            ' appears as more than one row.
            l_sql.AppendLine(" GROUP BY ")
            l_sql.AppendLine(" WLZ21.HIN_CD, ")
            l_sql.AppendLine(" WLZ21.HIN_RM, ")
            l_sql.AppendLine(" WLZ21.KAISYA_CD, ")
            l_sql.AppendLine(" WLZ21.KAISYA_RYK, ")
            l_sql.AppendLine(" WLZ21.TANA_HOU_NM ")
            ' The derived table is named HIN. The outer WHERE and ORDER BY see only its columns
            ' plus GENKA, SONEKI and RITU.
            l_sql.AppendLine(" ) AS HIN ")
            ' As in the inner query, each optional condition ends with AND, and the KAISYA_CD test
            ' at the end closes the clause whichever options are set.
            l_sql.AppendLine(" WHERE")
            ' JogaiZero drops a product only when all twelve summed quantities and amounts are
            ' zero. This test runs on totals, so a product whose rows cancel out to zero is
            ' dropped too.
            If m_Joken.JogaiZero = True Then
                l_sql.AppendLine(" NOT(")
                l_sql.AppendLine(" ZEN_ZAN_SUR = 0 AND")
                l_sql.AppendLine(" ZEN_ZAN_KIN = 0 AND")
                l_sql.AppendLine(" SIR_SUR = 0 AND")
                l_sql.AppendLine(" SIR_KIN = 0 AND")
                l_sql.AppendLine(" NYUSYU_SUR = 0 AND")
                l_sql.AppendLine(" NYUSYU_KIN = 0 AND")
                l_sql.AppendLine(" PRD_SUR = 0 AND")
                l_sql.AppendLine(" PRD_KIN = 0 AND")
                l_sql.AppendLine(" URI_SUR = 0 AND")
                l_sql.AppendLine(" URI_KIN = 0 AND ")
                l_sql.AppendLine(" KON_ZAN_SUR = 0 AND")
                l_sql.AppendLine(" KON_ZAN_KIN = 0 ")
                l_sql.AppendLine(" ) AND")
            End If
            ' The margin filter repeats the RITU expression because WHERE cannot refer to a select
            ' alias. It must match the RITU column chosen above for the same NyuSyu setting.
            If m_Joken.Ritubasui = True Then
                ' RituSwitch 0 keeps rates at or above m_Joken.Ritu, and any other value keeps
                ' rates at or below it. With Ritu 20, a RITU of 23.5 passes only the first. A
                ' zero-sales product (RITU 0) passes only the second.
                If m_Joken.RituSwitch = 0 Then
                    If m_Joken.NyuSyu Then
                        ' m_Joken.Ritu is joined into the SQL as text, so its string form must
                        ' read as a number to the database.
                        l_sql.AppendLine(" ROUND(ISNULL((URI_KIN-(ZEN_ZAN_KIN + SIR_KIN + NYUSYU_KIN + PRD_KIN - KON_ZAN_KIN))/NULLIF(URI_KIN,0),0),3)*100 >=" & m_Joken.Ritu & " AND")
                    Else
                        l_sql.AppendLine(" ROUND(ISNULL((URI_KIN-(ZEN_ZAN_KIN + SIR_KIN - KON_ZAN_KIN))/NULLIF(URI_KIN,0),0),3)*100 >=" & m_Joken.Ritu & " AND")
                    End If

                Else
                    If m_Joken.NyuSyu Then
                        l_sql.AppendLine(" ROUND(ISNULL((URI_KIN-(ZEN_ZAN_KIN + SIR_KIN + NYUSYU_KIN + PRD_KIN - KON_ZAN_KIN))/NULLIF(URI_KIN,0),0),3)*100 <=" & m_Joken.Ritu & " AND")
                    Else
                        l_sql.AppendLine(" ROUND(ISNULL((URI_KIN-(ZEN_ZAN_KIN + SIR_KIN - KON_ZAN_KIN))/NULLIF(URI_KIN,0),0),3)*100 <=" & m_Joken.Ritu & " AND")
                    End If
                End If
            End If
            ' This repeats the company test from the inner query and ends the outer WHERE, which
            ' always has at least this condition.
            l_sql.AppendLine(" KAISYA_CD ='" & Com06.Com06_ForSql(gstrKaiCd, False) & "'")
            ' SONEKI and RITU are select aliases, which ORDER BY can use. Any Sort value other
            ' than ByCode or SonekiKin sorts by margin rate.
            l_sql.AppendLine(" ORDER BY ")
            ' ByCode sorts by CD in ascending text order, and SonekiKin puts the largest profit
            ' first.
            If m_Joken.Sort = Sort.ByCode Then
                l_sql.AppendLine(" CD ASC")
            ElseIf m_Joken.Sort = Sort.SonekiKin Then
                l_sql.AppendLine(" SONEKI DESC")
            Else
                l_sql.AppendLine(" RITU DESC")
            End If

            ' A negative result is a read failure, and Com01Err.Inv means no rows. Both return
            ' -255 with a message, so an empty result is not a success.
            Ret = gcnnMain.ExecuteAdapter(l_sql.ToString(), PO_ds, "")
            If Ret < 0 Then
                PO_ErrMsg = "商品損益一覧ワークの読み込みに失敗しました（商品コード別）"
                GoTo ErrExit
            ElseIf Ret = Com01Def.Com01Err.Inv Then
                PO_ErrMsg = "該当するデータはありませんでした"
                GoTo ErrExit
            End If

            ' This is reached only when the query ran and returned rows, so 0 always comes with a
            ' filled PO_ds and an empty message.
            ExpRtn = 0


        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message names this type and
            ' method alongside the exception text.
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            ' The caught exception leaves ExpRtn at -255, so callers see the same failure code as
            ' a read error, with a longer message.
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & _
                                        sf.GetMethod.ReflectedType.ToString & vbNewLine & _
                                        sf.GetMethod.Name
        End Try

' Both GoTo exits and the normal end of the Try or Catch arrive here, so the single Return gives
' the result for every case.
ErrExit:
        Return ExpRtn

    End Function

    '------------------------------------------------------------------------------------------
    ' 機能：商品分類別のデータ読込み関数
    '
    ' 引数：PO_ds       (OUT)DataSet カーソル
    '       PO_ErrMsg   (OUT)String  エラーメッセージ
    '
    ' 戻値：0          ：正常
    '       0以外      ：異常
    '
    '------------------------------------------------------------------------------------------
    Public Function GetData_Bnr(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_sql As New StringBuilder
        Dim Ret As Com01Err
        Dim ExpRtn As Integer

        ' As in GetData_Hin, -255 stays unless the query succeeds with rows.
        ExpRtn = -255
        Try
            PO_ErrMsg = ""

            ' Single-level query, because the derived columns are written directly over the SUMs
            ' rather than over an inner result.
            l_sql.AppendLine(" SELECT")
            ' The output is keyed by HIN_BNR_CD as CD and HIN_BNR_NM as NM. It has no TANA_HOU_NM
            ' column, and URI_SUR and URI_KIN come before NYUSYU, so column order differs from the
            ' per-product result.
            l_sql.AppendLine(" WLZ21.KAISYA_CD AS KAISYA_CD,")
            l_sql.AppendLine(" WLZ21.KAISYA_RYK AS KAISYA_RYK,")
            l_sql.AppendLine(" WLZ21.HIN_BNR_CD AS CD,")
            l_sql.AppendLine(" WLZ21.HIN_BNR_NM  AS NM,")
            l_sql.AppendLine(" SUM(WLZ21.ZEN_ZAN_SUR) AS ZEN_ZAN_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.ZEN_ZAN_KIN) AS ZEN_ZAN_KIN,")
            l_sql.AppendLine(" SUM(WLZ21.SIR_SUR) AS SIR_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.SIR_KIN) AS SIR_KIN,")
            l_sql.AppendLine(" SUM(WLZ21.URI_SUR) AS URI_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.URI_KIN) AS URI_KIN,")
            l_sql.AppendLine(" SUM(WLZ21.NYUSYU_SUR) AS NYUSYU_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.NYUSYU_KIN) AS NYUSYU_KIN,")
            l_sql.AppendLine(" SUM(WLZ21.PRD_SUR) AS PRD_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.PRD_KIN) AS PRD_KIN,")
            l_sql.AppendLine(" SUM(WLZ21.KON_ZAN_SUR) AS KON_ZAN_SUR,")
            l_sql.AppendLine(" SUM(WLZ21.KON_ZAN_KIN) AS KON_ZAN_KIN,")
            ' NyuSyu chooses the same cost formula as the per-product query, here applied to group
            ' sums. For example, sums of 2000 + 800 + 0 + 0 - 600 give GENKA 2200.
            If m_Joken.NyuSyu Then
                l_sql.AppendLine(" SUM(WLZ21.ZEN_ZAN_KIN) + SUM(WLZ21.SIR_KIN) + SUM(WLZ21.NYUSYU_KIN) + SUM(WLZ21.PRD_KIN) - SUM(WLZ21.KON_ZAN_KIN) AS GENKA,")
                l_sql.AppendLine(" SUM(WLZ21.URI_KIN)-(SUM(WLZ21.ZEN_ZAN_KIN) + SUM(WLZ21.SIR_KIN) + SUM(WLZ21.NYUSYU_KIN) + SUM(WLZ21.PRD_KIN) - SUM(WLZ21.KON_ZAN_KIN)) AS SONEKI,")
                ' Sums are taken before the ratio, so the rate is that of the category total, not
                ' an average of product rates. Zero total sales gives RITU 0.
                l_sql.AppendLine(" ROUND(ISNULL((SUM(WLZ21.URI_KIN)-(SUM(WLZ21.ZEN_ZAN_KIN) + SUM(WLZ21.SIR_KIN) + SUM(WLZ21.NYUSYU_KIN) + SUM(WLZ21.PRD_KIN) - SUM(WLZ21.KON_ZAN_KIN)))/NULLIF(SUM(WLZ21.URI_KIN),0),0),3)*100 AS RITU")
            Else
                l_sql.AppendLine(" SUM(WLZ21.ZEN_ZAN_KIN) + SUM(WLZ21.SIR_KIN) - SUM(WLZ21.KON_ZAN_KIN) AS GENKA,")
                l_sql.AppendLine(" SUM(WLZ21.URI_KIN)-(SUM(WLZ21.ZEN_ZAN_KIN) + SUM(WLZ21.SIR_KIN) - SUM(WLZ21.KON_ZAN_KIN)) AS SONEKI,")
                ' With category sales of 2750 and GENKA 2200, SONEKI is 550. 550 / 2750 = 0.2, so
                ' RITU is 20.0.
                l_sql.AppendLine(" ROUND(ISNULL((SUM(WLZ21.URI_KIN)-(SUM(WLZ21.ZEN_ZAN_KIN) + SUM(WLZ21.SIR_KIN) - SUM(WLZ21.KON_ZAN_KIN)))/NULLIF(SUM(WLZ21.URI_KIN),0),0),3)*100 AS RITU")
            End If
            ' The join to M52_HIN is needed for the HinKbn filters. Work rows without a matching
            ' product master row are left out of every category total.
            l_sql.AppendLine(" FROM WLZ21_SONEKI_2 AS WLZ21")
            l_sql.AppendLine(" INNER JOIN M52_HIN AS M52 ON")
            l_sql.AppendLine(" M52.HIN_CD = WLZ21.HIN_CD AND")
            l_sql.AppendLine(" M52.KAISYA_CD = WLZ21.KAISYA_CD")
            l_sql.AppendLine(" WHERE")
            ' Unlike the per-product query, zero exclusion here runs before grouping and drops
            ' single work rows. A category whose rows are each non-zero but sum to 0 is still
            ' listed.
            If m_Joken.JogaiZero = True Then
                l_sql.AppendLine(" NOT(")
                l_sql.AppendLine(" WLZ21.ZEN_ZAN_SUR = 0 AND")
                l_sql.AppendLine(" WLZ21.ZEN_ZAN_KIN = 0 AND")
                l_sql.AppendLine(" WLZ21.SIR_SUR = 0 AND")
                l_sql.AppendLine(" WLZ21.SIR_KIN = 0 AND")
                l_sql.AppendLine(" WLZ21.NYUSYU_SUR = 0 AND")
                l_sql.AppendLine(" WLZ21.NYUSYU_KIN = 0 AND")
                l_sql.AppendLine(" WLZ21.PRD_SUR = 0 AND")
                l_sql.AppendLine(" WLZ21.PRD_KIN = 0 AND")
                l_sql.AppendLine(" WLZ21.URI_SUR = 0 AND")
                l_sql.AppendLine(" WLZ21.URI_KIN = 0 AND ")
                l_sql.AppendLine(" WLZ21.KON_ZAN_SUR = 0 AND")
                l_sql.AppendLine(" WLZ21.KON_ZAN_KIN = 0 ")
                l_sql.AppendLine(" ) AND")
            End If
            ' These category filters work as in GetData_Hin: an empty value adds nothing, and a
            ' non-empty value must match exactly.
            If m_Joken.HinKbn1 <> "" Then
                l_sql.AppendLine(" M52.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            End If
            If m_Joken.HinKbn2 <> "" Then
                l_sql.AppendLine(" M52.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            End If
            If m_Joken.HinKbn3 <> "" Then
                l_sql.AppendLine(" M52.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            End If
            If m_Joken.HinKbn4 <> "" Then
                l_sql.AppendLine(" M52.HIN_KBN4 = '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            End If
            If m_Joken.HinKbn5 <> "" Then
                l_sql.AppendLine(" M52.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            End If
            ' The terminal and company conditions close the WHERE. They carry no trailing AND, so
            ' every optional condition above must be appended before them.
            l_sql.AppendLine(" WLZ21.TANID = '" & Com06.Com06_ForSql(gstrTanmatu, False) & "' AND")
            l_sql.AppendLine(" WLZ21.KAISYA_CD ='" & Com06.Com06_ForSql(gstrKaiCd, False) & "'")
            ' Grouping by company and category code and name gives one row per category. A
            ' category code seen with two different names would appear twice.
            l_sql.AppendLine(" GROUP BY")
            l_sql.AppendLine(" WLZ21.KAISYA_CD,")
            l_sql.AppendLine(" WLZ21.KAISYA_RYK,")
            l_sql.AppendLine(" WLZ21.HIN_BNR_CD,")
            l_sql.AppendLine(" WLZ21.HIN_BNR_NM")
            ' The margin filter tests aggregates, so it goes in HAVING, after GROUP BY and before
            ' ORDER BY. The expression must match the RITU column above; change both together.
            If m_Joken.Ritubasui = True Then
                ' As in the per-product query, 0 means at least Ritu and any other value means at
                ' most Ritu. Categories with zero total sales have RITU 0.
                If m_Joken.RituSwitch = 0 Then
                    If m_Joken.NyuSyu Then
                        l_sql.AppendLine(" HAVING ROUND(ISNULL((SUM(WLZ21.URI_KIN)-(SUM(WLZ21.ZEN_ZAN_KIN) + SUM(WLZ21.SIR_KIN) + SUM(WLZ21.NYUSYU_KIN) + SUM(WLZ21.PRD_KIN) - SUM(WLZ21.KON_ZAN_KIN)))/NULLIF(SUM(WLZ21.URI_KIN),0),0),3)*100 >=" & m_Joken.Ritu & " ")
                    Else
                        l_sql.AppendLine(" HAVING ROUND(ISNULL((SUM(WLZ21.URI_KIN)-(SUM(WLZ21.ZEN_ZAN_KIN) + SUM(WLZ21.SIR_KIN) - SUM(WLZ21.KON_ZAN_KIN)))/NULLIF(SUM(WLZ21.URI_KIN),0),0),3)*100 >=" & m_Joken.Ritu & " ")
                    End If

                Else
                    If m_Joken.NyuSyu Then
                        l_sql.AppendLine(" HAVING ROUND(ISNULL((SUM(WLZ21.URI_KIN)-(SUM(WLZ21.ZEN_ZAN_KIN) + SUM(WLZ21.SIR_KIN) + SUM(WLZ21.NYUSYU_KIN) + SUM(WLZ21.PRD_KIN) - SUM(WLZ21.KON_ZAN_KIN)))/NULLIF(SUM(WLZ21.URI_KIN),0),0),3)*100 <=" & m_Joken.Ritu & " ")
                    Else
                        l_sql.AppendLine(" HAVING ROUND(ISNULL((SUM(WLZ21.URI_KIN)-(SUM(WLZ21.ZEN_ZAN_KIN) + SUM(WLZ21.SIR_KIN) - SUM(WLZ21.KON_ZAN_KIN)))/NULLIF(SUM(WLZ21.URI_KIN),0),0),3)*100 <=" & m_Joken.Ritu & " ")
                    End If
                End If

            End If
            ' ByCode here orders by WLZ21.HIN_BNR_CD with the default ascending order. The other
            ' choices use the SONEKI and RITU aliases from the select list.
            l_sql.AppendLine(" ORDER BY ")
            If m_Joken.Sort = Sort.ByCode Then
                l_sql.AppendLine(" WLZ21.HIN_BNR_CD")
            ElseIf m_Joken.Sort = Sort.SonekiKin Then
                l_sql.AppendLine(" SONEKI DESC")
            Else
                l_sql.AppendLine(" RITU DESC")
            End If

            ' The same return checks as GetData_Hin apply: negative means failure and Inv means no
            ' rows, and both return -255 with a message.
            Ret = gcnnMain.ExecuteAdapter(l_sql.ToString(), PO_ds, "")
            If Ret < 0 Then
                PO_ErrMsg = "商品損益一覧ワークの読み込みに失敗しました（商品分類別）"
                GoTo ErrExit
            ElseIf Ret = Com01Def.Com01Err.Inv Then
                PO_ErrMsg = "該当するデータはありませんでした"
                GoTo ErrExit
            End If

            ' This is the only place the method reports success.
            ExpRtn = 0


        Catch ex As Exception
            ' Frame 0 is this method, so the message names this module and GetData_Bnr after the
            ' exception text.
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & _
                                        sf.GetMethod.ReflectedType.ToString & vbNewLine & _
                                        sf.GetMethod.Name
        End Try

' Every path, including the Catch, ends here and returns ExpRtn.
ErrExit:
        Return ExpRtn

    End Function


End Module

' Adds sales, purchase, warehouse-movement and production figures from the source tables into the
' per-item work table WLZ21_SONEKI_2, for the current terminal (FK01.gstrTanmatu), the current
' company (FK01.gstrKaiCd) and the period m_Joken.KikanFr to KikanTo. Each function builds UPDATE
' statements in a StringBuilder and runs them through FK01.gcnnMain.RunSql. It returns 0 on
' success, or -255 with a message in PO_ErrMsg on the first failed statement or exception. Most
' functions split source rows into three passes by M52_HIN.ZAIKO_YOUHI and warehouse code and add
' per-item sums onto the current values, so running one twice adds the figures twice. The two
' warehouse-movement functions instead overwrite their column through a correlated subquery, and
' rows are only updated here, never inserted, so an item needs an existing work row to receive
' figures.
Imports System.Text

Partial Module BalanceUpdateQueries

    ''' <summary>
    ''' Adds each item's summed sales amount (D12_URI_BD.KIN) into URI_KIN in three passes. Pass 0
    ''' takes stocked items (ZAIKO_YOUHI '1') with a warehouse code into rows with DATA_FL '0' and
    ''' ZAICHOKU_FL '1'. Pass 1 takes stocked items with a blank warehouse code, and pass 2 takes
    ''' non-stocked items (ZAIKO_YOUHI '0'); both go into rows with DATA_FL '5' and ZAICHOKU_FL '2',
    ''' so those two passes accumulate into the same rows.
    ''' </summary>
    Private Function FncUpdate_WLZ21_SONEKI_2_Uri_Kin(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New StringBuilder

        ' The result stays -255 unless every pass succeeds; both the RunSql failure exit and the
        ' Catch block leave it at this value.
        FncUpdate_WLZ21_SONEKI_2_Uri_Kin = -255

        Try

            ' Cleared first so the caller sees an empty message after success.
            PO_ErrMsg = ""

            Dim intCnt As Integer

            ' The pass number drives two If blocks that must stay in step: the first picks which
            ' source rows are summed, the second picks which work rows receive them. Example: an
            ' item with 100 sold from a warehouse and 30 sold with no warehouse adds 100 to its
            ' '0'/'1' row and 30 to its '5'/'2' row.
            For intCnt = 0 To 2

                ' The builder is reused across passes; without clearing it, each pass would append
                ' its text onto the previous statement.
                strSQL.Length = 0
                strSQL.AppendLine(" UPDATE WLZ21_SONEKI_2")
                ' ISNULL turns an all-NULL KIN sum into 0, so the row keeps its current amount.
                strSQL.AppendLine(" SET URI_KIN =WK.URI_KIN + ISNULL(URI_DATA.URI_KIN,0)")
                strSQL.AppendLine(" FROM")
                strSQL.AppendLine(" WLZ21_SONEKI_2 AS WK")
                ' The inner join limits the update to work rows whose item has matching source
                ' rows in this pass; all other rows keep their value.
                strSQL.AppendLine("  INNER JOIN(")
                strSQL.AppendLine(" SELECT D12.HIN_CD,SUM(D12.KIN) AS URI_KIN")
                strSQL.AppendLine(" FROM D12_URI_BD AS D12")
                ' These are left joins, but the WHERE clause tests D11 and M52 columns, so detail
                ' rows without a matching header or item master row drop out.
                strSQL.AppendLine(" LEFT JOIN D11_URI_HD AS D11 ON")
                strSQL.AppendLine(" D11.KAISYA_CD=D12.KAISYA_CD AND")
                strSQL.AppendLine(" D11.DATA_NO = D12.DATA_NO")
                strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
                strSQL.AppendLine(" D12.HIN_CD= M52.HIN_CD AND")
                strSQL.AppendLine(" D12.KAISYA_CD= M52.KAISYA_CD")
                strSQL.AppendLine(" WHERE")
                ' Only headers with KEIJO_FL 1 count. The period is inclusive at both ends, and
                ' dates are compared as quoted strings with any single quotes doubled.
                strSQL.AppendLine(" D11.KEIJO_FL=1 AND ")
                strSQL.AppendLine(" D11.DEN_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "' AND ")
                strSQL.AppendLine(" D11.DEN_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND ")
                ' Detail rows with DENKU_CD '533' are left out of the sales total.
                strSQL.AppendLine(" D12.DENKU_CD NOT IN ('533') AND")
                If intCnt = 0 Then
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 1 & "' AND")
                    strSQL.AppendLine("  D12.SOUKO_CD <> '' ")
                ElseIf intCnt = 1 Then
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 1 & "' AND")
                    strSQL.AppendLine("  D12.SOUKO_CD = '' ")
                Else
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 0 & "' ")
                End If
                ' This company filter applies to the source rows; the work rows are filtered
                ' separately below.
                strSQL.AppendLine("  AND D12.KAISYA_CD ='" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")
                strSQL.AppendLine("  GROUP BY D12.HIN_CD) AS URI_DATA ON")
                strSQL.AppendLine("  WK.HIN_CD=URI_DATA.HIN_CD ")
                strSQL.AppendLine("  WHERE")
                If intCnt = 0 Then
                    strSQL.AppendLine(" WK.DATA_FL='0' AND ZAICHOKU_FL= '" & 1 & "' AND")
                Else
                    strSQL.AppendLine(" WK.DATA_FL='5' AND ZAICHOKU_FL= '" & 2 & "' AND")
                End If
                ' TANID keeps each terminal's work rows apart, so only this terminal's rows
                ' change.
                strSQL.AppendLine(" WK.TANID = '" & Replace(FK01.gstrTanmatu, "'", "''") & "' AND")
                strSQL.AppendLine(" WK.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "'")
                strSQL.AppendLine("  AND WK.HIN_CD=URI_DATA.HIN_CD")

                Dim intRowCnt As Integer = 0
                ' A nonzero return from RunSql stops at the failing pass; updates from earlier
                ' passes have already run and are not undone here.
                If FK01.gcnnMain.RunSql(strSQL.ToString, intRowCnt) <> 0 Then
                    PO_ErrMsg = "商品損益ワーク売上金額の更新に失敗しました。"
                    Exit Function
                End If

            Next

            FncUpdate_WLZ21_SONEKI_2_Uri_Kin = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this function itself, so the message ends with its
            ' declaring type and method name after the exception text.
            Dim objStackTrace As New StackTrace()
            Dim objStackFrame As StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & _
                        objStackFrame.GetMethod.Name
        End Try

    End Function

    ''' <summary>
    ''' Adds each item's summed purchase quantity (D32_SIR_BD.SUR) into SIR_SUR using the same three
    ''' passes as the sales amount update, except that passes 1 and 2 target rows with DATA_FL '1'
    ''' rather than '5'.
    ''' </summary>
    Private Function FncUpdate_WLZ21_SONEKI_2_Sir_Sur(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New StringBuilder

        FncUpdate_WLZ21_SONEKI_2_Sir_Sur = -255

        Try

            PO_ErrMsg = ""

            Dim intCnt As Integer

            For intCnt = 0 To 2

                ' Reset for the same reason as in the sales update: the builder is shared by all
                ' three passes.
                strSQL.Length = 0
                strSQL.AppendLine(" UPDATE WLZ21_SONEKI_2")
                strSQL.AppendLine(" SET SIR_SUR =WK.SIR_SUR + ISNULL(SIR_DATA.SIR_SUR,WK.SIR_SUR)")
                strSQL.AppendLine(" FROM")
                strSQL.AppendLine(" WLZ21_SONEKI_2 AS WK")
                strSQL.AppendLine("  INNER JOIN(")
                strSQL.AppendLine(" SELECT D32.HIN_CD,SUM(D32.SUR) AS SIR_SUR")
                strSQL.AppendLine(" FROM D32_SIR_BD AS D32")
                strSQL.AppendLine(" LEFT JOIN D31_SIR_HD AS D31 ON")
                strSQL.AppendLine(" D31.KAISYA_CD=D32.KAISYA_CD AND")
                strSQL.AppendLine(" D31.DATA_NO = D32.DATA_NO")
                strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
                strSQL.AppendLine(" D32.HIN_CD= M52.HIN_CD AND")
                strSQL.AppendLine(" D32.KAISYA_CD= M52.KAISYA_CD")
                strSQL.AppendLine(" WHERE")
                strSQL.AppendLine(" D31.KEIJO_FL=1 AND ")
                strSQL.AppendLine(" D31.DEN_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "' AND ")
                strSQL.AppendLine(" D31.DEN_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND ")
                ' Purchase rows with any of these seven DENKU_CD values are excluded from the
                ' quantity; the purchase amount update excludes only '190'.
                strSQL.AppendLine(" D32.DENKU_CD NOT IN ('190' , '112' , '122' , '132' , '113' , '123' , '133') AND ")
                If intCnt = 0 Then
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 1 & "' AND")
                    strSQL.AppendLine("  D32.SOUKO_CD <> '' ")
                ElseIf intCnt = 1 Then
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 1 & "' AND")
                    strSQL.AppendLine("  D32.SOUKO_CD = '' ")
                Else
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 0 & "' ")
                End If
                strSQL.AppendLine("  AND D32.KAISYA_CD ='" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")
                strSQL.AppendLine("  GROUP BY D32.HIN_CD) AS SIR_DATA ON")
                strSQL.AppendLine("  WK.HIN_CD=SIR_DATA.HIN_CD ")
                strSQL.AppendLine("  WHERE")
                If intCnt = 0 Then
                    strSQL.AppendLine(" WK.DATA_FL='0' AND ZAICHOKU_FL= '" & 1 & "' AND")
                Else
                    ' DATA_FL '1' here differs from the '5' used for sales, so for items in passes
                    ' 1 and 2, purchases and sales land in different work rows.
                    strSQL.AppendLine(" WK.DATA_FL='1' AND ZAICHOKU_FL= '" & 2 & "' AND")
                End If
                strSQL.AppendLine(" WK.TANID = '" & Replace(FK01.gstrTanmatu, "'", "''") & "' AND")
                strSQL.AppendLine(" WK.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "'")
                strSQL.AppendLine("  AND WK.HIN_CD=SIR_DATA.HIN_CD")

                Dim intRowCnt As Integer = 0
                If FK01.gcnnMain.RunSql(strSQL.ToString, intRowCnt) <> 0 Then
                    PO_ErrMsg = "商品損益ワーク仕入数量の更新に失敗しました。"
                    Exit Function
                End If

            Next

            FncUpdate_WLZ21_SONEKI_2_Sir_Sur = 0

        Catch ex As Exception
            Dim objStackTrace As New StackTrace()
            Dim objStackFrame As StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & _
                        objStackFrame.GetMethod.Name
        End Try

    End Function

    ''' <summary>
    ''' Adds each item's purchase amount into SIR_KIN, where the amount is the line amount plus both
    ''' allocated cost columns, HAIFU_KIN_KANZEI and HAIFU_KIN_SYOKEIHI. Example: two lines with KIN
    ''' 1000 and 500, KANZEI 50 and 0, and SYOKEIHI 30 and 20 add 1600 to the item's row.
    ''' </summary>
    Private Function FncUpdate_WLZ21_SONEKI_2_Sir_Kin(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New StringBuilder

        FncUpdate_WLZ21_SONEKI_2_Sir_Kin = -255

        Try

            PO_ErrMsg = ""

            Dim intCnt As Integer

            For intCnt = 0 To 2

                strSQL.Length = 0
                strSQL.AppendLine(" UPDATE WLZ21_SONEKI_2")
                ' The three per-item sums are added together here, after grouping, so an item's
                ' total covers all three columns over all its lines.
                strSQL.AppendLine(" SET SIR_KIN =WK.SIR_KIN + ISNULL(SIR_DATA.SIR_KIN + SIR_DATA.HAIFU_KIN_KANZEI + SIR_DATA.HAIFU_KIN_SYOKEIHI ,WK.SIR_KIN)")
                strSQL.AppendLine(" FROM")
                strSQL.AppendLine(" WLZ21_SONEKI_2 AS WK")
                strSQL.AppendLine("  INNER JOIN(")
                ' Each column is summed separately in the derived table so that the outer SET can
                ' combine them.
                strSQL.AppendLine(" SELECT D32.HIN_CD,SUM(D32.KIN) AS SIR_KIN,SUM(D32.HAIFU_KIN_KANZEI) AS HAIFU_KIN_KANZEI,SUM(D32.HAIFU_KIN_SYOKEIHI) AS HAIFU_KIN_SYOKEIHI")
                strSQL.AppendLine(" FROM D32_SIR_BD AS D32")
                strSQL.AppendLine(" LEFT JOIN D31_SIR_HD AS D31 ON")
                strSQL.AppendLine(" D31.KAISYA_CD=D32.KAISYA_CD AND")
                strSQL.AppendLine(" D31.DATA_NO = D32.DATA_NO")
                strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
                strSQL.AppendLine(" D32.HIN_CD= M52.HIN_CD AND")
                strSQL.AppendLine(" D32.KAISYA_CD= M52.KAISYA_CD")
                strSQL.AppendLine(" WHERE")
                strSQL.AppendLine(" D31.KEIJO_FL=1 AND ")
                strSQL.AppendLine(" D31.DEN_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "' AND ")
                strSQL.AppendLine(" D31.DEN_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND ")
                ' Only DENKU_CD '190' is excluded, so amounts include rows with DENKU_CD values
                ' that the quantity update leaves out.
                strSQL.AppendLine(" D32.DENKU_CD NOT IN ('190') AND ")
                If intCnt = 0 Then
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 1 & "' AND")
                    strSQL.AppendLine("  D32.SOUKO_CD <> '' ")
                ElseIf intCnt = 1 Then
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 1 & "' AND")
                    strSQL.AppendLine("  D32.SOUKO_CD = '' ")
                Else
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 0 & "' ")
                End If
                strSQL.AppendLine("  AND D32.KAISYA_CD ='" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")
                strSQL.AppendLine("  GROUP BY D32.HIN_CD) AS SIR_DATA ON")
                strSQL.AppendLine("  WK.HIN_CD=SIR_DATA.HIN_CD ")
                strSQL.AppendLine("  WHERE")
                If intCnt = 0 Then
                    strSQL.AppendLine(" WK.DATA_FL='0' AND ZAICHOKU_FL= '" & 1 & "' AND")
                Else
                    ' This uses the same DATA_FL '1' / ZAICHOKU_FL '2' target as the purchase
                    ' quantity, so an item's quantity and amount stay in one row.
                    strSQL.AppendLine(" WK.DATA_FL='1' AND ZAICHOKU_FL= '" & 2 & "' AND")
                End If
                strSQL.AppendLine(" WK.TANID = '" & Replace(FK01.gstrTanmatu, "'", "''") & "' AND")
                strSQL.AppendLine(" WK.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "'")
                strSQL.AppendLine("  AND WK.HIN_CD=SIR_DATA.HIN_CD")

                Dim intRowCnt As Integer = 0
                If FK01.gcnnMain.RunSql(strSQL.ToString, intRowCnt) <> 0 Then
                    PO_ErrMsg = "商品損益ワーク仕入金額の更新に失敗しました。"
                    Exit Function
                End If

            Next

            FncUpdate_WLZ21_SONEKI_2_Sir_Kin = 0

        Catch ex As Exception
            Dim objStackTrace As New StackTrace()
            Dim objStackFrame As StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & _
                        objStackFrame.GetMethod.Name
        End Try

    End Function

    ''' <summary>
    ''' Sets NYUSYU_SUR on this terminal's rows with ZAICHOKU_FL '1' and DATA_FL '0' to the summed
    ''' R31_SOUKO_HIN.SUR of stocked-item movements with DENKU_CD '711', '712' or '713' in the
    ''' period. Unlike the functions above, it runs a single statement and replaces the value rather
    ''' than adding to it, so a repeat run does not double the figure.
    ''' </summary>
    Private Function FncUpdate_WLZ21_SONEKI_2_NyuSyu_Sur(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New StringBuilder

        FncUpdate_WLZ21_SONEKI_2_NyuSyu_Sur = -255

        Try

            PO_ErrMsg = ""

            strSQL.Length = 0
            ' The UPDATE has no outer WHERE, so every row of the table is visited; the work-row
            ' filters sit inside the correlated subquery, which returns no row for rows outside
            ' them.
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI_2")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" NYUSYU_SUR")
            ' When the subquery returns no row, ISNULL falls back to the row's own NYUSYU_SUR, so
            ' non-matching rows, including other terminals' rows, keep their value. Example: an
            ' item with movements of 10 and 4 in the period gets 14, while an item with no
            ' movement keeps its previous figure.
            strSQL.AppendLine(" =ISNULL((")
            strSQL.AppendLine(" SELECT SUM(R31.SUR) AS PRD_SUR")
            strSQL.AppendLine(" FROM R31_SOUKO_HIN AS R31")
            strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
            strSQL.AppendLine(" R31.HIN_CD = M52.HIN_CD AND ")
            strSQL.AppendLine(" R31.KAISYA_CD = M52.KAISYA_CD")
            strSQL.AppendLine(" WHERE")
            ' The global setting FK01.gunyZAIKO_KJN chooses the date column: INOUT_YMD when it
            ' equals genmZaikoKjn.HaitYmd, otherwise DEN_YMD.
            If FK01.gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then
                strSQL.AppendLine(" R31.INOUT_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "' AND ")
                strSQL.AppendLine(" R31.INOUT_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND ")
            Else
                strSQL.AppendLine(" R31.DEN_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "' AND ")
                strSQL.AppendLine(" R31.DEN_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND ")
            End If
            strSQL.AppendLine(" R31.DENKU_CD IN ('711' , '712' , '713') AND ")
            strSQL.AppendLine(" M52.ZAIKO_YOUHI = '" & 1 & "' AND")
            ' These conditions tie the subquery to the row being updated, by company and by item.
            strSQL.AppendLine(" R31.KAISYA_CD = WLZ21_SONEKI_2.KAISYA_CD AND")
            strSQL.AppendLine(" R31.HIN_CD = WLZ21_SONEKI_2.HIN_CD AND")
            strSQL.AppendLine(" WLZ21_SONEKI_2.ZAICHOKU_FL = '" & 1 & "' AND")
            strSQL.AppendLine(" WLZ21_SONEKI_2.DATA_FL = '0' AND")
            strSQL.AppendLine(" WLZ21_SONEKI_2.TANID = '" & Replace(FK01.gstrTanmatu, "'", "''") & "' AND")
            strSQL.AppendLine(" WLZ21_SONEKI_2.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "'")
            ' Grouping by company and item inside a subquery already narrowed to one company and
            ' one item yields at most one row, as a scalar subquery in SET requires.
            strSQL.AppendLine(" GROUP BY R31.KAISYA_CD,R31.HIN_CD),NYUSYU_SUR)")

            Dim intRowCnt As Integer = 0
            If FK01.gcnnMain.RunSql(strSQL.ToString, intRowCnt) <> 0 Then
                PO_ErrMsg = "商品損益ワーク入出庫生産数量の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_2_NyuSyu_Sur = 0

        Catch ex As Exception
            Dim objStackTrace As New StackTrace()
            Dim objStackFrame As StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & _
                        objStackFrame.GetMethod.Name
        End Try

    End Function

    ''' <summary>
    ''' Works like the movement quantity update, but sums R31.ZEIOFF into NYUSYU_KIN, with the same
    ''' date-column choice, the same DENKU_CD set and the same replace-rather-than-add behavior.
    ''' </summary>
    Private Function FncUpdate_WLZ21_SONEKI_2_NyuSyu_Kin(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New StringBuilder

        FncUpdate_WLZ21_SONEKI_2_NyuSyu_Kin = -255

        Try

            PO_ErrMsg = ""

            strSQL.Length = 0
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI_2")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" NYUSYU_KIN")
            strSQL.AppendLine(" =ISNULL((")
            strSQL.AppendLine(" SELECT SUM(R31.ZEIOFF) AS ZEIOFF")
            strSQL.AppendLine(" FROM R31_SOUKO_HIN AS R31")
            strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
            strSQL.AppendLine(" R31.HIN_CD = M52.HIN_CD AND ")
            strSQL.AppendLine(" R31.KAISYA_CD = M52.KAISYA_CD")
            strSQL.AppendLine(" WHERE")
            ' Keep this branch matched with the quantity function so that quantity and amount
            ' cover the same movements.
            If FK01.gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then
                strSQL.AppendLine(" R31.INOUT_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "' AND ")
                strSQL.AppendLine(" R31.INOUT_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND ")
            Else
                strSQL.AppendLine(" R31.DEN_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "' AND ")
                strSQL.AppendLine(" R31.DEN_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND ")
            End If
            strSQL.AppendLine(" R31.DENKU_CD IN ('711' , '712' , '713') AND ")
            strSQL.AppendLine(" M52.ZAIKO_YOUHI = '" & 1 & "' AND")
            strSQL.AppendLine(" R31.KAISYA_CD = WLZ21_SONEKI_2.KAISYA_CD AND")
            strSQL.AppendLine(" R31.HIN_CD = WLZ21_SONEKI_2.HIN_CD AND")
            strSQL.AppendLine(" WLZ21_SONEKI_2.ZAICHOKU_FL = '" & 1 & "' AND")
            strSQL.AppendLine(" WLZ21_SONEKI_2.DATA_FL = '0' AND")
            strSQL.AppendLine(" WLZ21_SONEKI_2.TANID = '" & Replace(FK01.gstrTanmatu, "'", "''") & "' AND")
            strSQL.AppendLine(" WLZ21_SONEKI_2.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "'")
            strSQL.AppendLine(" GROUP BY R31.KAISYA_CD,R31.HIN_CD),NYUSYU_KIN)")

            Dim intRowCnt As Integer = 0
            If FK01.gcnnMain.RunSql(strSQL.ToString, intRowCnt) <> 0 Then
                PO_ErrMsg = "商品損益ワーク入出庫生産金額の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_2_NyuSyu_Kin = 0

        Catch ex As Exception
            Dim objStackTrace As New StackTrace()
            Dim objStackFrame As StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & _
                        objStackFrame.GetMethod.Name
        End Try

    End Function

    ''' <summary>
    ''' Subtracts production component usage from PRD_SUR and PRD_KIN. The outer loop picks quantity
    ''' (0) or amount (1), and the inner loop runs the same three stocked/warehouse passes as the
    ''' sales update, giving six statements in all. Passes 1 and 2 target rows with DATA_FL 'A' and
    ''' ZAICHOKU_FL '2'.
    ''' </summary>
    Private Function FncUpdate_WLZ21_SONEKI_2_PrdBuzai_SurKin(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New StringBuilder

        FncUpdate_WLZ21_SONEKI_2_PrdBuzai_SurKin = -255

        Try

            PO_ErrMsg = ""

            Dim intCnt As Integer
            Dim intCnt2 As Integer

            ' Both counters shape each statement: the outer one picks the column and the summed
            ' field, the inner one picks the source filter and the target rows.
            For intCnt = 0 To 1

                For intCnt2 = 0 To 2

                    strSQL.Length = 0
                    strSQL.AppendLine(" UPDATE WLZ21_SONEKI_2")
                    If intCnt = 0 Then
                        ' The sum is multiplied by -1, so consumed components lower the figure: an
                        ' item with 5 units used goes from PRD_SUR 20 to 15.
                        strSQL.AppendLine(" SET PRD_SUR =WK.PRD_SUR + ISNULL(PRD_DATA.PRD_SUR * -1,WK.PRD_SUR)")
                    Else
                        strSQL.AppendLine(" SET PRD_KIN =WK.PRD_KIN + ISNULL(PRD_DATA.PRD_KIN * -1,WK.PRD_KIN)")
                    End If
                    strSQL.AppendLine(" FROM")
                    strSQL.AppendLine(" WLZ21_SONEKI_2 AS WK")
                    strSQL.AppendLine("  INNER JOIN(")
                    If intCnt = 0 Then
                        strSQL.AppendLine(" SELECT D62.HIN_CD,SUM(D62.SUR) AS PRD_SUR")
                    Else
                        strSQL.AppendLine(" SELECT D62.HIN_CD,SUM(D62.KIN) AS PRD_KIN")
                    End If
                    strSQL.AppendLine(" FROM D62_PRD_BD AS D62")
                    strSQL.AppendLine(" LEFT JOIN D61_PRD_HD AS D61 ON")
                    strSQL.AppendLine(" D61.KAISYA_CD=D62.KAISYA_CD AND")
                    strSQL.AppendLine(" D61.DATA_NO = D62.DATA_NO")
                    strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
                    strSQL.AppendLine(" D62.HIN_CD= M52.HIN_CD AND")
                    strSQL.AppendLine(" D62.KAISYA_CD= M52.KAISYA_CD")
                    strSQL.AppendLine(" WHERE")
                    ' Production headers with PRD_STATE 0 are excluded and any other state counts.
                    ' The date tested is START_YMD, not the END_YMD used for finished goods.
                    strSQL.AppendLine(" D61.PRD_STATE <> 0 AND ")
                    strSQL.AppendLine(" D61.START_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "'AND D61.START_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND")
                    ' Detail rows with a blank item code are skipped.
                    strSQL.AppendLine(" D62.HIN_CD <> '' AND")
                    If intCnt2 = 0 Then
                        strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 1 & "' AND")
                        strSQL.AppendLine("  D62.SOUKO_CD <> '' ")
                    ElseIf intCnt2 = 1 Then
                        strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 1 & "' AND")
                        strSQL.AppendLine("  D62.SOUKO_CD = '' ")
                    Else
                        strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 0 & "' ")
                    End If
                    strSQL.AppendLine("  AND D62.KAISYA_CD ='" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")
                    strSQL.AppendLine("  GROUP BY D62.HIN_CD) AS PRD_DATA ON")
                    strSQL.AppendLine("  WK.HIN_CD=PRD_DATA.HIN_CD ")
                    strSQL.AppendLine("  WHERE")
                    If intCnt2 = 0 Then
                        strSQL.AppendLine(" WK.DATA_FL='0' AND ZAICHOKU_FL= '" & 1 & "' AND")
                    Else
                        ' DATA_FL 'A' is the production target for passes 1 and 2, distinct from
                        ' the '5' used by sales and the '1' used by purchases.
                        strSQL.AppendLine(" WK.DATA_FL='A' AND ZAICHOKU_FL= '" & 2 & "' AND")
                    End If
                    strSQL.AppendLine(" WK.TANID = '" & Replace(FK01.gstrTanmatu, "'", "''") & "' AND")
                    strSQL.AppendLine(" WK.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "'")
                    strSQL.AppendLine("  AND WK.HIN_CD=PRD_DATA.HIN_CD")

                    Dim intRowCnt As Integer = 0
                    If FK01.gcnnMain.RunSql(strSQL.ToString, intRowCnt) <> 0 Then
                        ' The message is chosen by the outer counter, telling the user whether the
                        ' quantity or the amount update failed.
                        If intCnt = 0 Then
                            PO_ErrMsg = "商品損益ワーク生産数量（部材）の更新に失敗しました。"
                        Else
                            PO_ErrMsg = "商品損益ワーク生産金額（部材）の更新に失敗しました。"
                        End If
                        Exit Function
                    End If

                Next

            Next

            FncUpdate_WLZ21_SONEKI_2_PrdBuzai_SurKin = 0

        Catch ex As Exception
            Dim objStackTrace As New StackTrace()
            Dim objStackFrame As StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & _
                        objStackFrame.GetMethod.Name
        End Try

    End Function

    ''' <summary>
    ''' Adds finished-goods output to PRD_SUR and PRD_KIN from the production headers themselves,
    ''' keyed by KANSEIHIN_CD. It uses the same six quantity/amount and stocked/warehouse passes as
    ''' the component update, so together the two functions leave an item's PRD figures as its
    ''' output added and its component usage subtracted.
    ''' </summary>
    Private Function FncUpdate_WLZ21_SONEKI_2_PrdKansei_SurKin(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New StringBuilder

        FncUpdate_WLZ21_SONEKI_2_PrdKansei_SurKin = -255

        Try

            PO_ErrMsg = ""

            Dim intCnt As Integer
            Dim intCnt2 As Integer

            For intCnt = 0 To 1

                For intCnt2 = 0 To 2

                    strSQL.Length = 0
                    strSQL.AppendLine(" UPDATE WLZ21_SONEKI_2")
                    If intCnt = 0 Then
                        strSQL.AppendLine(" SET PRD_SUR =WK.PRD_SUR + ISNULL(PRD_DATA.PRD_SUR,WK.PRD_SUR)")
                    Else
                        strSQL.AppendLine(" SET PRD_KIN =WK.PRD_KIN + ISNULL(PRD_DATA.PRD_KIN,WK.PRD_KIN)")
                    End If
                    strSQL.AppendLine(" FROM")
                    strSQL.AppendLine(" WLZ21_SONEKI_2 AS WK")
                    strSQL.AppendLine("  INNER JOIN(")
                    If intCnt = 0 Then
                        strSQL.AppendLine(" SELECT D61.KANSEIHIN_CD ,SUM(D61.SUR) AS PRD_SUR")
                    Else
                        strSQL.AppendLine(" SELECT D61.KANSEIHIN_CD,SUM(D61.KIN) AS PRD_KIN")
                    End If
                    strSQL.AppendLine("  FROM D61_PRD_HD AS D61")
                    strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
                    strSQL.AppendLine(" D61.KANSEIHIN_CD= M52.HIN_CD AND")
                    strSQL.AppendLine(" D61.KAISYA_CD= M52.KAISYA_CD")
                    strSQL.AppendLine(" WHERE")
                    ' Only headers with PRD_STATE 2 count here, dated by END_YMD, whereas
                    ' components count from any nonzero state dated by START_YMD. Example: an
                    ' order started in the period and finished after KikanTo subtracts its
                    ' components in this run, but adds its output only in a run whose period
                    ' covers its END_YMD once its state is 2.
                    strSQL.AppendLine(" D61.PRD_STATE = 2 AND ")
                    strSQL.AppendLine(" D61.END_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "'AND D61.END_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND")
                    strSQL.AppendLine(" D61.KANSEIHIN_CD <> '' AND")
                    If intCnt2 = 0 Then
                        strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 1 & "' AND")
                        ' The warehouse split uses the header's SOUKO_CD, because this query reads
                        ' no detail rows.
                        strSQL.AppendLine("  D61.SOUKO_CD <> '' ")
                    ElseIf intCnt2 = 1 Then
                        strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 1 & "' AND")
                        strSQL.AppendLine("  D61.SOUKO_CD = '' ")
                    Else
                        strSQL.AppendLine("  M52.ZAIKO_YOUHI = '" & 0 & "' ")
                    End If
                    strSQL.AppendLine("  AND D61.KAISYA_CD ='" & Replace(FK01.gstrKaiCd, "'", "''") & "' ")
                    strSQL.AppendLine("  GROUP BY D61.KANSEIHIN_CD) AS PRD_DATA ON")
                    ' Work rows are matched on the finished item code, so output goes to the
                    ' finished item's row and not to the component rows.
                    strSQL.AppendLine("  WK.HIN_CD=PRD_DATA.KANSEIHIN_CD ")
                    strSQL.AppendLine("  WHERE")
                    If intCnt2 = 0 Then
                        strSQL.AppendLine(" WK.DATA_FL='0' AND ZAICHOKU_FL= '" & 1 & "' AND")
                    Else
                        strSQL.AppendLine(" WK.DATA_FL='A' AND ZAICHOKU_FL= '" & 2 & "' AND")
                    End If
                    strSQL.AppendLine(" WK.TANID = '" & Replace(FK01.gstrTanmatu, "'", "''") & "' AND")
                    strSQL.AppendLine(" WK.KAISYA_CD = '" & Replace(FK01.gstrKaiCd, "'", "''") & "'")
                    strSQL.AppendLine("  AND WK.HIN_CD=PRD_DATA.KANSEIHIN_CD")

                    Dim intRowCnt As Integer = 0
                    If FK01.gcnnMain.RunSql(strSQL.ToString, intRowCnt) <> 0 Then
                        If intCnt = 0 Then
                            PO_ErrMsg = "商品損益ワーク生産数量（完成品）の更新に失敗しました。"
                        Else
                            PO_ErrMsg = "商品損益ワーク生産金額（完成品）の更新に失敗しました。"
                        End If
                        Exit Function
                    End If
                Next

            Next

            FncUpdate_WLZ21_SONEKI_2_PrdKansei_SurKin = 0

        Catch ex As Exception
            Dim objStackTrace As New StackTrace()
            Dim objStackFrame As StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & _
                        objStackFrame.GetMethod.Name
        End Try

    End Function

End Module

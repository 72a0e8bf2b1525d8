Partial Module BalanceUpdateQueries


#Region "入出庫 更新"

    ''' <summary>
    ''' 更新：商品損益(SQL SERVER) Wk 前繰 金額
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncUpdate_WLZ21_SONEKI_ZenRui_Kin(ByRef PO_ErrMsg As String) As Integer

        ' The builder holds the whole UPDATE text, and the text is sent to the database in a
        ' single call.
        Dim strSQL As New System.Text.StringBuilder()

        ' The result starts at -255 and becomes 0 only after RunSql succeeds, so both the RunSql
        ' failure branch and the exception handler return -255 to the caller.
        FncUpdate_WLZ21_SONEKI_ZenRui_Kin = -255

        Try
            ' The message is cleared first, so on success the caller gets an empty string rather
            ' than text left over from an earlier call.
            PO_ErrMsg = ""

            strSQL.Length = 0

            ' A correlated scalar subquery runs for each WLZ21_SONEKI row. It sums ZEIOFF over the
            ' R31 rows with the same company, HIN_CD and SOUKO_CD whose date falls in the window.
            ' ISNULL turns "no rows" into 0, so every selected row is overwritten, and none keeps
            ' a value from an earlier run. For example, ZEIOFF values 100 and -30 in the window
            ' give 70.
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" ZEN_ZAN_KIN_IDOU")
            strSQL.AppendLine(" =ISNULL((")
            strSQL.AppendLine(" SELECT")
            strSQL.AppendLine(" SUM (R31.ZEIOFF) AS ZEIOFF")
            strSQL.AppendLine(" FROM")
            strSQL.AppendLine(" R31_SOUKO_HIN AS R31")
            strSQL.AppendLine(" WHERE")
            ' This condition tests the outer row's TANID with the terminal value written as a
            ' literal. It holds for every row that the outer WHERE already selects, so it does not
            ' narrow the sum further.
            strSQL.AppendLine(" WLZ21_SONEKI.TANID = '" & gstrTanmatu & "' AND")
            strSQL.AppendLine(" R31.KAISYA_CD ='" & gstrKaiCd & "' AND")

            strSQL.AppendLine(" R31.KAISYA_CD = WLZ21_SONEKI.KAISYA_CD AND")
            strSQL.AppendLine(" R31.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            strSQL.AppendLine(" R31.SOUKO_CD = WLZ21_SONEKI.SOUKO_CD AND ")

            ' The date basis is chosen once per call. When gunyZAIKO_KJN equals HaitYmd, INOUT_YMD
            ' is compared; otherwise DEN_YMD is compared. The window excludes ST_KAZN_YMD itself
            ' and includes KikanFrZen. Only rows dated after the row's own ST_KAZN_YMD and up to
            ' KikanFrZen count.
            If (gunyZAIKO_KJN = genmZaikoKjn.HaitYmd) Then
                '入出庫日
                strSQL.AppendLine(" R31.INOUT_YMD > WLZ21_SONEKI.ST_KAZN_YMD AND")
                strSQL.AppendLine(" R31.INOUT_YMD <= '" & m_Joken.KikanFrZen & "'")
            Else
                '伝票日()
                strSQL.AppendLine(" R31.DEN_YMD > WLZ21_SONEKI.ST_KAZN_YMD AND")
                strSQL.AppendLine(" R31.DEN_YMD <= '" & m_Joken.KikanFrZen & "'")
            End If

            ' Company and HIN_CD are already fixed by the correlation, so this grouping yields at
            ' most one row, which a scalar subquery needs. When nothing matches, no group is
            ' produced, the subquery gives NULL, and ISNULL turns that into 0.
            strSQL.AppendLine(" GROUP BY R31.KAISYA_CD,R31.HIN_CD),0)")
            ' Only the outer filter uses parameters. It limits the update to the current
            ' terminal's rows for the current company.
            strSQL.AppendLine(" WHERE WLZ21_SONEKI.TANID = @TANID AND WLZ21_SONEKI.KAISYA_CD = @KAISYA_CD")

            ' Any nonzero RunSql result counts as failure. The Japanese message is set and the
            ' function returns -255, and no later statement in this method runs.
            If gcnnMain.RunSql(strSQL.ToString(), Nothing, New System.Data.SqlClient.SqlParameter("@TANID", gstrTanmatu), New System.Data.SqlClient.SqlParameter("@KAISYA_CD", gstrKaiCd)) <> 0 Then
                PO_ErrMsg = "商品損益ワーク残高金額(計算用)の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_ZenRui_Kin = 0

        Catch ex As Exception
            ' GetFrame(0) of a fresh StackTrace is this method itself. The message therefore joins
            ' the exception text with this method's declaring type and name, which tells a user
            ' which update failed. The return value stays -255.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            Dim classname As String = st.GetMethod().ReflectedType.ToString()
            Dim method As String = st.GetMethod().Name
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + classname + vbCrLf + method
        End Try

    End Function

    ''' <summary>
    ''' 更新：商品損益(SQL SERVER) Wk 今回 数量
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncUpdate_WLZ21_SONEKI_KonRui_Sur(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New System.Text.StringBuilder()

        FncUpdate_WLZ21_SONEKI_KonRui_Sur = -255

        Try
            PO_ErrMsg = ""

            strSQL.Length = 0

            ' This has the same shape as the previous amount update, but it sums SUR into
            ' KON_ZAN_SUR_KEI. Its upper bound is KikanTo instead of KikanFrZen, so the result
            ' runs from ST_KAZN_YMD up to the end of the period rather than up to the previous
            ' point.
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" KON_ZAN_SUR_KEI")
            strSQL.AppendLine(" =ISNULL((")
            strSQL.AppendLine(" SELECT")
            strSQL.AppendLine(" SUM (R31.SUR) AS SUR")
            strSQL.AppendLine(" FROM")
            strSQL.AppendLine(" R31_SOUKO_HIN AS R31")
            strSQL.AppendLine(" WHERE")
            strSQL.AppendLine(" WLZ21_SONEKI.TANID = '" & gstrTanmatu & "' AND")
            strSQL.AppendLine(" R31.KAISYA_CD ='" & gstrKaiCd & "' AND")

            strSQL.AppendLine(" R31.KAISYA_CD = WLZ21_SONEKI.KAISYA_CD AND")
            strSQL.AppendLine(" R31.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            strSQL.AppendLine(" R31.SOUKO_CD = WLZ21_SONEKI.SOUKO_CD AND ")
            ' The date column depends on gunyZAIKO_KJN, as in the other updates. The bound is
            ' KikanTo, which is inclusive. Rows dated exactly on ST_KAZN_YMD are excluded.
            If (gunyZAIKO_KJN = genmZaikoKjn.HaitYmd) Then
                '入出庫日
                strSQL.AppendLine(" R31.INOUT_YMD > WLZ21_SONEKI.ST_KAZN_YMD AND")
                strSQL.AppendLine(" R31.INOUT_YMD <= '" & m_Joken.KikanTo & "'")
            Else
                '伝票日()
                strSQL.AppendLine(" R31.DEN_YMD > WLZ21_SONEKI.ST_KAZN_YMD AND")
                strSQL.AppendLine(" R31.DEN_YMD <= '" & m_Joken.KikanTo & "'")
            End If

            ' The subquery yields one group at most, and no rows become 0. For example, SUR values
            ' 5, -2 and 3 in the window set KON_ZAN_SUR_KEI to 6.
            strSQL.AppendLine(" GROUP BY R31.KAISYA_CD,R31.HIN_CD),0)")
            strSQL.AppendLine(" WHERE WLZ21_SONEKI.TANID = @TANID AND WLZ21_SONEKI.KAISYA_CD = @KAISYA_CD")

            ' A failure returns -255 with a quantity-specific message and leaves the column as the
            ' database left it.
            If gcnnMain.RunSql(strSQL.ToString(), Nothing, New System.Data.SqlClient.SqlParameter("@TANID", gstrTanmatu), New System.Data.SqlClient.SqlParameter("@KAISYA_CD", gstrKaiCd)) <> 0 Then
                PO_ErrMsg = "商品損益ワーク残高数量(計算用)の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_KonRui_Sur = 0

        Catch ex As Exception
            ' The exception text is reported together with this method's type and name, and -255
            ' is returned.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            Dim classname As String = st.GetMethod().ReflectedType.ToString()
            Dim method As String = st.GetMethod().Name
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + classname + vbCrLf + method
        End Try

    End Function

    ''' <summary>
    ''' 更新：商品損益(SQL SERVER) Wk 今回 金額
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncUpdate_WLZ21_SONEKI_KonRui_Kin(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New System.Text.StringBuilder()

        FncUpdate_WLZ21_SONEKI_KonRui_Kin = -255

        Try
            PO_ErrMsg = ""

            strSQL.Length = 0

            ' This repeats the ZEIOFF sum of the earlier amount update, but with KikanTo as the
            ' upper bound, and stores the result in KON_ZAN_KIN_IDOU. Its failure message is the
            ' same text as the earlier amount update, so the appended method name is what tells
            ' the two apart after an exception.
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" KON_ZAN_KIN_IDOU")
            strSQL.AppendLine(" =ISNULL((")
            strSQL.AppendLine(" SELECT")
            strSQL.AppendLine(" SUM (R31.ZEIOFF) AS ZEIOFF")
            strSQL.AppendLine(" FROM")
            strSQL.AppendLine(" R31_SOUKO_HIN AS R31")
            strSQL.AppendLine(" WHERE")
            strSQL.AppendLine(" WLZ21_SONEKI.TANID = '" & gstrTanmatu & "' AND")
            strSQL.AppendLine(" R31.KAISYA_CD ='" & gstrKaiCd & "' AND")

            strSQL.AppendLine(" R31.KAISYA_CD = WLZ21_SONEKI.KAISYA_CD AND")
            strSQL.AppendLine(" R31.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            strSQL.AppendLine(" R31.SOUKO_CD = WLZ21_SONEKI.SOUKO_CD AND ")
            ' The bound is KikanTo. The lower bound is still each row's ST_KAZN_YMD, which is
            ' excluded.
            If (gunyZAIKO_KJN = genmZaikoKjn.HaitYmd) Then
                '入出庫日
                strSQL.AppendLine(" R31.INOUT_YMD > WLZ21_SONEKI.ST_KAZN_YMD AND")
                strSQL.AppendLine(" R31.INOUT_YMD <= '" & m_Joken.KikanTo & "'")
            Else
                '伝票日()
                strSQL.AppendLine(" R31.DEN_YMD > WLZ21_SONEKI.ST_KAZN_YMD AND")
                strSQL.AppendLine(" R31.DEN_YMD <= '" & m_Joken.KikanTo & "'")
            End If

            ' Grouping on fixed keys gives at most one row, and the outer ISNULL turns an empty
            ' result into 0.
            strSQL.AppendLine(" GROUP BY R31.KAISYA_CD,R31.HIN_CD),0)")
            strSQL.AppendLine(" WHERE WLZ21_SONEKI.TANID = @TANID AND WLZ21_SONEKI.KAISYA_CD = @KAISYA_CD")

            ' A nonzero RunSql result means failure, and -255 is returned.
            If gcnnMain.RunSql(strSQL.ToString(), Nothing, New System.Data.SqlClient.SqlParameter("@TANID", gstrTanmatu), New System.Data.SqlClient.SqlParameter("@KAISYA_CD", gstrKaiCd)) <> 0 Then
                PO_ErrMsg = "商品損益ワーク残高金額(計算用)の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_KonRui_Kin = 0

        Catch ex As Exception
            ' The exception details and this method's name go into PO_ErrMsg.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            Dim classname As String = st.GetMethod().ReflectedType.ToString()
            Dim method As String = st.GetMethod().Name
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + classname + vbCrLf + method
        End Try

    End Function

    ''' <summary>
    ''' 更新：商品損益(SQL SERVER) Wk 前繰 数量 (Lot商品用)
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncUpdate_WLZ21_SONEKI_ZenRui_Sur_Lot(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New System.Text.StringBuilder()

        FncUpdate_WLZ21_SONEKI_ZenRui_Sur_Lot = -255

        Try
            PO_ErrMsg = ""

            strSQL.Length = 0

            ' Unlike the non-lot updates, this sum has no lower bound on ST_KAZN_YMD, so every R31
            ' movement up to KikanFrZen counts. It also has no GROUP BY, so the aggregate always
            ' returns one row, whose value is NULL when nothing matches.
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" ZEN_ZAN_SUR_KEI_LOT")
            strSQL.AppendLine(" =ISNULL((")
            strSQL.AppendLine(" SELECT ")
            strSQL.AppendLine("  SUM(R31.SUR) AS SUR ")
            strSQL.AppendLine(" FROM")
            strSQL.AppendLine(" R31_SOUKO_HIN AS R31")
            strSQL.AppendLine(" WHERE")
            strSQL.AppendLine(" WLZ21_SONEKI.TANID = '" & gstrTanmatu & "' AND")
            strSQL.AppendLine(" R31.KAISYA_CD ='" & gstrKaiCd & "' AND")

            ' Company is matched against the literal gstrKaiCd here, not against the outer row's
            ' KAISYA_CD. The outer WHERE makes the two equal for every row that is updated.
            strSQL.AppendLine(" R31.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            strSQL.AppendLine(" R31.SOUKO_CD = WLZ21_SONEKI.SOUKO_CD AND ")
            ' Only the upper bound depends on the date basis. It is inclusive.
            If (gunyZAIKO_KJN = genmZaikoKjn.HaitYmd) Then
                '入出庫日
                strSQL.AppendLine(" R31.INOUT_YMD <= '" & m_Joken.KikanFrZen & "'")
            Else
                '伝票日()
                strSQL.AppendLine(" R31.DEN_YMD <= '" & m_Joken.KikanFrZen & "'")
            End If

            ' This closing parenthesis ends the subquery. ISNULL maps the empty-sum NULL to 0, so
            ' an item with no movements gets ZEN_ZAN_SUR_KEI_LOT = 0.
            strSQL.AppendLine(" ) ,0)")
            strSQL.AppendLine(" WHERE WLZ21_SONEKI.TANID = @TANID AND WLZ21_SONEKI.KAISYA_CD = @KAISYA_CD")

            ' A failure returns -255 with the lot-specific message.
            If gcnnMain.RunSql(strSQL.ToString(), Nothing, New System.Data.SqlClient.SqlParameter("@TANID", gstrTanmatu), New System.Data.SqlClient.SqlParameter("@KAISYA_CD", gstrKaiCd)) <> 0 Then
                PO_ErrMsg = "商品損益ワーク残高(計算用)(Lot商品用)の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_ZenRui_Sur_Lot = 0

        Catch ex As Exception
            ' The exception details and method name are reported, and the result stays -255.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            Dim classname As String = st.GetMethod().ReflectedType.ToString()
            Dim method As String = st.GetMethod().Name
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + classname + vbCrLf + method
        End Try

    End Function

    ''' <summary>
    ''' 更新：商品損益(SQL SERVER) Wk 今回 数量 (Lot商品用)
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncUpdate_WLZ21_SONEKI_KonRui_Sur_Lot(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New System.Text.StringBuilder()

        FncUpdate_WLZ21_SONEKI_KonRui_Sur_Lot = -255

        Try
            PO_ErrMsg = ""

            strSQL.Length = 0

            ' This is the same cumulative lot quantity sum as the previous update, from the first
            ' movement through KikanTo, stored in KON_ZAN_SUR_KEI_LOT.
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" KON_ZAN_SUR_KEI_LOT")
            strSQL.AppendLine(" =ISNULL((")
            strSQL.AppendLine(" SELECT ")
            strSQL.AppendLine("  SUM(R31.SUR) AS SUR ")
            strSQL.AppendLine(" FROM")
            strSQL.AppendLine(" R31_SOUKO_HIN AS R31")
            strSQL.AppendLine(" WHERE")
            strSQL.AppendLine(" WLZ21_SONEKI.TANID = '" & gstrTanmatu & "' AND")
            strSQL.AppendLine(" R31.KAISYA_CD ='" & gstrKaiCd & "' AND")

            strSQL.AppendLine(" R31.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            strSQL.AppendLine(" R31.SOUKO_CD = WLZ21_SONEKI.SOUKO_CD AND ")
            ' The bound KikanTo is inclusive, and there is no lower bound.
            If (gunyZAIKO_KJN = genmZaikoKjn.HaitYmd) Then
                '入出庫日
                strSQL.AppendLine(" R31.INOUT_YMD <= '" & m_Joken.KikanTo & "'")
            Else
                '伝票日()
                strSQL.AppendLine(" R31.DEN_YMD <= '" & m_Joken.KikanTo & "'")
            End If

            ' An aggregate without grouping always returns one row, and ISNULL makes an empty sum
            ' 0.
            strSQL.AppendLine(" ) ,0)")
            strSQL.AppendLine(" WHERE WLZ21_SONEKI.TANID = @TANID AND WLZ21_SONEKI.KAISYA_CD = @KAISYA_CD")

            ' A nonzero result from RunSql means failure, and -255 is returned.
            If gcnnMain.RunSql(strSQL.ToString(), Nothing, New System.Data.SqlClient.SqlParameter("@TANID", gstrTanmatu), New System.Data.SqlClient.SqlParameter("@KAISYA_CD", gstrKaiCd)) <> 0 Then
                PO_ErrMsg = "商品損益ワーク残高数量(計算用)(Lot商品用)の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_KonRui_Sur_Lot = 0

        Catch ex As Exception
            ' The exception text and method name go to the caller.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            Dim classname As String = st.GetMethod().ReflectedType.ToString()
            Dim method As String = st.GetMethod().Name
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + classname + vbCrLf + method
        End Try

    End Function

    ''' <summary>
    ''' 更新：商品損益(SQL SERVER) Wk 前繰 金額 (Lot商品用)
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncUpdate_WLZ21_SONEKI_ZenRui_Kin_Lot(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New System.Text.StringBuilder()

        FncUpdate_WLZ21_SONEKI_ZenRui_Kin_Lot = -255

        Try
            PO_ErrMsg = ""

            strSQL.Length = 0

            ' The amount is quantity times unit cost, taken lot by lot. Derived table A sums SUR
            ' for each LOT_NO and LOT_RENBAN up to KikanFrZen. Each lot is then joined to R31_K
            ' rows to read LOT_GENTANKA.
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" ZEN_ZAN_KIN_LOT")
            strSQL.AppendLine(" =ISNULL((")
            strSQL.AppendLine(" SELECT")
            ' Each joined row adds A.SUR times LOT_GENTANKA. When no R31_K row matches, the unit
            ' cost counts as 0. For example, lots holding 10 at 50 and 4 at 25 give 500 + 100 =
            ' 600.
            strSQL.AppendLine(" SUM(A.SUR * ISNULL(R31_K.LOT_GENTANKA,0)) AS KIN ")
            strSQL.AppendLine(" FROM")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine(" SELECT ")
            strSQL.AppendLine("  R31.LOT_NO, ")
            strSQL.AppendLine("  R31.LOT_RENBAN, ")
            ' ISNULL inside A turns a lot whose SUR values are all NULL into 0, so that lot
            ' contributes nothing.
            strSQL.AppendLine("  ISNULL(SUM(R31.SUR),0) AS SUR ")
            strSQL.AppendLine(" FROM")
            strSQL.AppendLine(" R31_SOUKO_HIN AS R31")
            strSQL.AppendLine(" WHERE")
            strSQL.AppendLine(" WLZ21_SONEKI.TANID = '" & gstrTanmatu & "' AND")
            strSQL.AppendLine(" R31.KAISYA_CD ='" & gstrKaiCd & "' AND")

            strSQL.AppendLine(" R31.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            strSQL.AppendLine(" R31.SOUKO_CD = WLZ21_SONEKI.SOUKO_CD AND ")
            ' Only the quantity in A is cut off at KikanFrZen. The cost lookup in the join has no
            ' date bound.
            If (gunyZAIKO_KJN = genmZaikoKjn.HaitYmd) Then
                '入出庫日
                strSQL.AppendLine(" R31.INOUT_YMD <= '" & m_Joken.KikanFrZen & "'")
            Else
                '伝票日()
                strSQL.AppendLine(" R31.DEN_YMD <= '" & m_Joken.KikanFrZen & "'")
            End If

            ' Grouping on company and lot keys gives one quantity per lot. HIN_CD and SOUKO_CD are
            ' fixed by the correlation, so lots are taken within the outer row's item and
            ' warehouse.
            strSQL.AppendLine(" GROUP BY R31.KAISYA_CD, R31.LOT_NO , R31.LOT_RENBAN) ")

            strSQL.AppendLine(" AS A ")

            ' The LEFT JOIN keeps lots that have no cost row. The sum has one term for each joined
            ' R31_K row, so the result depends on how many R31_K rows carry a given lot with a
            ' non-empty LOT_IN_YMD.
            strSQL.AppendLine(" LEFT JOIN R31_SOUKO_HIN AS R31_K ON ")

            strSQL.AppendLine(" R31_K.KAISYA_CD ='" & gstrKaiCd & "' AND")
            strSQL.AppendLine(" R31_K.LOT_NO = A.LOT_NO AND ")
            strSQL.AppendLine(" R31_K.LOT_RENBAN =A.LOT_RENBAN AND ")
            strSQL.AppendLine(" R31_K.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            strSQL.AppendLine(" R31_K.SOUKO_CD = WLZ21_SONEKI.SOUKO_CD AND ")
            ' Only R31_K rows with a non-empty LOT_IN_YMD supply LOT_GENTANKA.
            strSQL.AppendLine(" R31_K.LOT_IN_YMD <> '' ")

            ' ISNULL sets ZEN_ZAN_KIN_LOT to 0 when the item has no lots at all.
            strSQL.AppendLine(" ) ,0)")
            strSQL.AppendLine(" WHERE WLZ21_SONEKI.TANID = @TANID AND WLZ21_SONEKI.KAISYA_CD = @KAISYA_CD")


            ' A failure returns -255 with the lot amount message.
            If gcnnMain.RunSql(strSQL.ToString(), Nothing, New System.Data.SqlClient.SqlParameter("@TANID", gstrTanmatu), New System.Data.SqlClient.SqlParameter("@KAISYA_CD", gstrKaiCd)) <> 0 Then
                PO_ErrMsg = "商品損益ワーク残高金額(計算用)(Lot商品用)の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_ZenRui_Kin_Lot = 0

        Catch ex As Exception
            ' The exception details and method name are returned in PO_ErrMsg.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            Dim classname As String = st.GetMethod().ReflectedType.ToString()
            Dim method As String = st.GetMethod().Name
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + classname + vbCrLf + method
        End Try

    End Function

    ''' <summary>
    ''' 更新：商品損益(SQL SERVER) Wk 今回 金額 (Lot商品用)
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncUpdate_WLZ21_SONEKI_KonRui_Kin_Lot(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New System.Text.StringBuilder()

        FncUpdate_WLZ21_SONEKI_KonRui_Kin_Lot = -255

        Try
            PO_ErrMsg = ""

            strSQL.Length = 0

            ' This is the same lot-by-lot quantity-times-cost sum, with quantities taken up to
            ' KikanTo, stored in KON_ZAN_KIN_LOT.
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" KON_ZAN_KIN_LOT")
            strSQL.AppendLine(" =ISNULL((")
            strSQL.AppendLine(" SELECT")
            ' Each joined row contributes SUR times LOT_GENTANKA, and a missing cost counts as 0.
            strSQL.AppendLine(" SUM(A.SUR * ISNULL(R31_K.LOT_GENTANKA,0)) AS KIN ")
            strSQL.AppendLine(" FROM")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine(" SELECT ")
            strSQL.AppendLine("  R31.LOT_NO, ")
            strSQL.AppendLine("  R31.LOT_RENBAN, ")
            strSQL.AppendLine("  ISNULL(SUM(R31.SUR),0) AS SUR ")
            strSQL.AppendLine(" FROM")
            strSQL.AppendLine(" R31_SOUKO_HIN AS R31")
            strSQL.AppendLine(" WHERE")
            strSQL.AppendLine(" WLZ21_SONEKI.TANID = '" & gstrTanmatu & "' AND")
            strSQL.AppendLine(" R31.KAISYA_CD ='" & gstrKaiCd & "' AND")

            strSQL.AppendLine(" R31.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            strSQL.AppendLine(" R31.SOUKO_CD = WLZ21_SONEKI.SOUKO_CD AND ")
            ' The date basis only changes the cut-off for the per-lot quantities in A.
            If (gunyZAIKO_KJN = genmZaikoKjn.HaitYmd) Then
                '入出庫日
                strSQL.AppendLine(" R31.INOUT_YMD <= '" & m_Joken.KikanTo & "'")
            Else
                '伝票日()
                strSQL.AppendLine(" R31.DEN_YMD <= '" & m_Joken.KikanTo & "'")
            End If

            ' This gives one summed quantity per lot key within the outer row's item and
            ' warehouse.
            strSQL.AppendLine(" GROUP BY R31.KAISYA_CD, R31.LOT_NO , R31.LOT_RENBAN) ")

            strSQL.AppendLine(" AS A ")

            ' The LEFT JOIN keeps lots without a cost row. Those lots add 0.
            strSQL.AppendLine(" LEFT JOIN R31_SOUKO_HIN AS R31_K ON ")

            strSQL.AppendLine(" R31_K.KAISYA_CD ='" & gstrKaiCd & "' AND")
            strSQL.AppendLine(" R31_K.LOT_NO = A.LOT_NO AND ")
            strSQL.AppendLine(" R31_K.LOT_RENBAN =A.LOT_RENBAN AND ")
            strSQL.AppendLine(" R31_K.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            strSQL.AppendLine(" R31_K.SOUKO_CD = WLZ21_SONEKI.SOUKO_CD AND ")
            ' Only cost rows with a non-empty LOT_IN_YMD are used.
            strSQL.AppendLine(" R31_K.LOT_IN_YMD <> '' ")

            strSQL.AppendLine(" ) ,0)")
            strSQL.AppendLine(" WHERE WLZ21_SONEKI.TANID = @TANID AND WLZ21_SONEKI.KAISYA_CD = @KAISYA_CD")

            ' This uses the same message text as the previous lot amount update. The method name
            ' appears only on the exception path.
            If gcnnMain.RunSql(strSQL.ToString(), Nothing, New System.Data.SqlClient.SqlParameter("@TANID", gstrTanmatu), New System.Data.SqlClient.SqlParameter("@KAISYA_CD", gstrKaiCd)) <> 0 Then
                PO_ErrMsg = "商品損益ワーク残高金額(計算用)(Lot商品用)の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_KonRui_Kin_Lot = 0

        Catch ex As Exception
            ' The exception details and method name are reported.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            Dim classname As String = st.GetMethod().ReflectedType.ToString()
            Dim method As String = st.GetMethod().Name
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + classname + vbCrLf + method
        End Try

    End Function

    ''' <summary>
    ''' Update 商品損益(SQL SERVER)
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncUpdate_WLZ21_SONEKI_ZonZanKinZero(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New System.Text.StringBuilder()

        FncUpdate_WLZ21_SONEKI_ZonZanKinZero = -255

        Try
            PO_ErrMsg = ""

            strSQL.Length = 0

            ' This zeroes the non-lot amount wherever the matching quantity is 0, so an item with
            ' no stock carries no amount. It reads ZEN_ZAN_SUR_KEI as stored, so that column must
            ' already hold its value. The ZEIOFF-sum update rewrites ZEN_ZAN_KIN_IDOU on every
            ' row, so if it ran after this method the zeroing would be lost.
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" ZEN_ZAN_KIN_IDOU = 0")
            strSQL.AppendLine(" WHERE")
            strSQL.AppendLine(" TANID = '" & gstrTanmatu & "' AND")
            ' Only an exact 0 qualifies. Rows with a negative quantity keep their amount.
            strSQL.AppendLine(" ZEN_ZAN_SUR_KEI = 0  AND")
            strSQL.AppendLine(" KAISYA_CD ='" & gstrKaiCd & "'")


            ' No parameters are passed here. Terminal and company are written into the text
            ' itself.
            If gcnnMain.RunSql(strSQL.ToString(), Nothing) <> 0 Then
                PO_ErrMsg = "商品損益ワーク残高金額(計算用)の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_ZonZanKinZero = 0

        Catch ex As Exception
            ' The exception details and method name are reported.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            Dim classname As String = st.GetMethod().ReflectedType.ToString()
            Dim method As String = st.GetMethod().Name
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + classname + vbCrLf + method
        End Try

    End Function

    ''' <summary>
    ''' Update 商品損益(SQL SERVER)
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncUpdate_WLZ21_SONEKI_KonZanKinZero(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New System.Text.StringBuilder()

        FncUpdate_WLZ21_SONEKI_KonZanKinZero = -255

        Try
            PO_ErrMsg = ""

            strSQL.Length = 0

            ' This is the same rule for the current period: KON_ZAN_KIN_IDOU becomes 0 where
            ' KON_ZAN_SUR_KEI is 0. It must run after KON_ZAN_KIN_IDOU has been filled by the
            ' ZEIOFF sum up to KikanTo, or that later fill would restore the amount.
            strSQL.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL.AppendLine(" SET")
            strSQL.AppendLine(" KON_ZAN_KIN_IDOU = 0")
            strSQL.AppendLine(" WHERE")
            strSQL.AppendLine(" TANID = '" & gstrTanmatu & "' AND")
            strSQL.AppendLine(" KON_ZAN_SUR_KEI = 0  AND")
            strSQL.AppendLine(" KAISYA_CD ='" & gstrKaiCd & "'")


            ' A nonzero RunSql result means failure, and -255 is returned.
            If gcnnMain.RunSql(strSQL.ToString(), Nothing) <> 0 Then
                PO_ErrMsg = "商品損益ワーク残高金額(計算用)の更新に失敗しました。"
                Exit Function
            End If

            FncUpdate_WLZ21_SONEKI_KonZanKinZero = 0

        Catch ex As Exception
            ' The exception details and method name are reported.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            Dim classname As String = st.GetMethod().ReflectedType.ToString()
            Dim method As String = st.GetMethod().Name
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + classname + vbCrLf + method
        End Try

    End Function

#End Region


#Region "売上数"

    ''' <summary>
    ''' 更新：商品損益(SQL SERVER) Wk 売上数量
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncUpdate_WLZ21_SONEKI_2_Uri_Sur(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL As New System.Text.StringBuilder()

        FncUpdate_WLZ21_SONEKI_2_Uri_Sur = -255

        Try
            PO_ErrMsg = ""
            ' Three passes add sales quantities into WLZ21_SONEKI_2, each with its own item and
            ' warehouse filter. The SET adds to the existing URI_SUR instead of replacing it, so
            ' URI_SUR must start from a known value, and running this method twice counts the
            ' sales twice.
            For i As Integer = 0 To 2

                ' The builder is reused across passes. Resetting its length keeps each pass's
                ' statement from being appended to the previous one.
                strSQL.Length = 0

                strSQL.AppendLine(" UPDATE WLZ21_SONEKI_2")
                ' URI_DATA always has a row for a matched HIN_CD because of the inner join. ISNULL
                ' only matters when every SUR in that group is NULL.
                strSQL.AppendLine(" SET URI_SUR =WK.URI_SUR + ISNULL(URI_DATA.URI_SUR,0)")
                strSQL.AppendLine(" FROM")
                strSQL.AppendLine(" WLZ21_SONEKI_2 AS WK")
                strSQL.AppendLine("  INNER JOIN(")
                strSQL.AppendLine(" SELECT D12.HIN_CD,SUM(D12.SUR) AS URI_SUR")
                strSQL.AppendLine(" FROM D12_URI_BD AS D12")
                ' The WHERE tests D11.KEIJO_FL and M52.ZAIKO_YOUHI, so detail rows without a
                ' matching header or item master are dropped, and both LEFT JOINs act as inner
                ' joins.
                strSQL.AppendLine(" LEFT JOIN D11_URI_HD AS D11 ON")
                strSQL.AppendLine(" D11.KAISYA_CD=D12.KAISYA_CD AND")
                strSQL.AppendLine(" D11.DATA_NO = D12.DATA_NO")
                strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
                strSQL.AppendLine(" D12.HIN_CD= M52.HIN_CD AND")
                strSQL.AppendLine(" D12.KAISYA_CD= M52.KAISYA_CD")
                strSQL.AppendLine(" WHERE")
                strSQL.AppendLine(" D11.KEIJO_FL=1 AND ")
                ' Both ends of the DEN_YMD range, KikanFr and KikanTo, are inclusive.
                strSQL.AppendLine(" D11.DEN_YMD >= '" & m_Joken.KikanFr & "' AND ")
                strSQL.AppendLine(" D11.DEN_YMD <= '" & m_Joken.KikanTo & "' AND ")
                ' Detail rows whose DENKU_CD is in this fixed list are left out of every pass.
                strSQL.AppendLine(" D12.DENKU_CD NOT IN ('590' , '512' , '522' , '532' , '513' , '523' , '533') AND")


                ' Pass 0 takes items with ZAIKO_YOUHI '1' that have a non-blank warehouse. Pass 1
                ' takes the same kind of items with a blank warehouse. Pass 2 takes items with
                ' ZAIKO_YOUHI '0'.
                If (i = 0) Then
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '1' AND")
                    strSQL.AppendLine("  D12.SOUKO_CD <> '' ")
                ElseIf (i = 1) Then
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '1' AND")
                    strSQL.AppendLine("  D12.SOUKO_CD = '' ")
                Else
                    strSQL.AppendLine("  M52.ZAIKO_YOUHI = '0' ")
                End If
                strSQL.AppendLine("  AND D12.KAISYA_CD ='" & gstrKaiCd & "' ")
                ' Quantities are summed per HIN_CD across all warehouses and documents in the
                ' pass.
                strSQL.AppendLine("  GROUP BY D12.HIN_CD) AS URI_DATA ON")
                strSQL.AppendLine("  WK.HIN_CD=URI_DATA.HIN_CD ")
                strSQL.AppendLine("  WHERE")

                ' Pass 0 updates DATA_FL '0' / ZAICHOKU_FL '1' rows. Passes 1 and 2 both update
                ' DATA_FL '5' / ZAICHOKU_FL '2' rows, so those rows receive the sum of both
                ' passes. For example, 4 units in pass 1 and 6 in pass 2 raise URI_SUR by 10.
                If (i = 0) Then
                    strSQL.AppendLine(" WK.DATA_FL='0' AND ZAICHOKU_FL= '1' AND")
                Else
                    strSQL.AppendLine(" WK.DATA_FL='5' AND ZAICHOKU_FL= '2' AND")
                End If

                strSQL.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND")
                strSQL.AppendLine(" WK.KAISYA_CD = '" & gstrKaiCd & "'")
                ' This repeats the join key in the WHERE. Work rows with no sales in the pass are
                ' not touched.
                strSQL.AppendLine("  AND WK.HIN_CD=URI_DATA.HIN_CD")


                ' A failure in a later pass returns -255 without undoing the additions made by
                ' earlier passes in this method.
                If gcnnMain.RunSql(strSQL.ToString(), Nothing) <> 0 Then
                    PO_ErrMsg = "商品損益ワーク売上数量の更新に失敗しました。"
                    Exit Function
                End If

            Next

            FncUpdate_WLZ21_SONEKI_2_Uri_Sur = 0

        Catch ex As Exception
            ' The exception details and method name are reported, and the result remains -255.
            Dim st As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            Dim classname As String = st.GetMethod().ReflectedType.ToString()
            Dim method As String = st.GetMethod().Name
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + classname + vbCrLf + method
        End Try

    End Function

#End Region

End Module

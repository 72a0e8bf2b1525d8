Option Strict On

Partial Module BalanceUpdateQueries

    ''' <summary>
    ''' UpdateWLZ21_SONEKI_Zaiko_Sur
    ''' </summary>
    ''' <param name="PO_ErrMsg">[OUT]エラーメッセージ</param>
    ''' <returns>0=正常, 0以外=異常</returns>
    Private Function FncUpdate_WLZ21_SONEKI_Zaiko_Sur(ByRef PO_ErrMsg As String) As Integer

        ' Every function in this file builds one UPDATE statement, runs it once through
        ' gcnnMain.RunSql and reports the outcome through its return value and PO_ErrMsg. Several
        ' of them read columns that an earlier one wrote, so the order in which they are called
        ' matters.
        Dim strSql As New System.Text.StringBuilder
        ' -255 stays as the result unless RunSql returns 0. Exit Try on failure skips the
        ' assignment below, so callers see a nonzero value together with PO_ErrMsg.
        Dim intErr As Integer = -255

        Try

            'エラーメッセージの初期化
            PO_ErrMsg = ""
            strSql.Length = 0

            strSql.AppendLine(" UPDATE WLZ21_SONEKI")
            strSql.AppendLine(" SET")
            ' ZEN_ZAN_SUR is the previous-period balance quantity. For lot-cost items the lot
            ' total ZEN_ZAN_SUR_KEI_LOT is taken as is. Every other method adds the movement total
            ' to the starting quantity: ST_KAZN_SUR 100 with ZEN_ZAN_SUR_KEI -30 gives 70.
            ' TANA_HOU_NM has to be filled first by the valuation-name update with PI_WK = 1.
            ' Otherwise it is NULL and every row takes the ELSE branch.
            strSql.AppendLine(" ZEN_ZAN_SUR = (")
            ' 'ﾛｯﾄ原価' is written in half-width katakana. It must match, character for character,
            ' the name that the valuation-name update writes.
            strSql.AppendLine(" CASE WHEN TANA_HOU_NM = 'ﾛｯﾄ原価' THEN  ")
            strSql.AppendLine(" (WK.ZEN_ZAN_SUR_KEI_LOT) ")
            strSql.AppendLine(" ELSE ")
            ' If either operand is NULL the sum is NULL. The ZenRui_Sur update wraps its total in
            ' ISNULL, so rows it covered hold 0 rather than NULL in ZEN_ZAN_SUR_KEI.
            strSql.AppendLine(" (ST_KAZN_SUR+ZEN_ZAN_SUR_KEI) ")
            strSql.AppendLine(" END ) , ")
            ' The current balance quantity uses the same rule with the KON_ columns. Both CASE
            ' expressions must keep the same method test, or the two balances would be computed
            ' differently for one item.
            strSql.AppendLine(" KON_ZAN_SUR = (")
            strSql.AppendLine(" CASE WHEN TANA_HOU_NM = 'ﾛｯﾄ原価' THEN ")
            strSql.AppendLine(" (WK.KON_ZAN_SUR_KEI_LOT) ")
            strSql.AppendLine(" ELSE ")
            strSql.AppendLine(" (ST_KAZN_SUR+KON_ZAN_SUR_KEI) ")
            strSql.AppendLine(" END ) ")
            ' WLZ21_SONEKI appears only once in FROM, under the alias WK, so the SET changes
            ' exactly the WK rows that the WHERE keeps.
            strSql.AppendLine(" FROM WLZ21_SONEKI AS WK ")

            '商品マスタから抽出
            strSql.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
            ' The master is matched on company as well as product. A master row of one company
            ' therefore never decides the stock flag of another company's work row.
            strSql.AppendLine(" WK.HIN_CD = M52.HIN_CD AND")
            strSql.AppendLine(" WK.KAISYA_CD = M52.KAISYA_CD")
            ' A row changes only when all three tests hold: the stock-managed flag, this terminal
            ' and the session company.
            strSql.AppendLine(" WHERE")
            ' This condition on M52 drops work rows with no item master row or not flagged as
            ' stock-managed, even though the join is LEFT. Those rows keep their previous
            ' quantities.
            strSql.AppendLine(" M52.ZAIKO_YOUHI = " & CInt(genmZaikoYouhi.Need) & " AND")
            ' Single quotes are doubled so the terminal and company codes stay inside the SQL
            ' string literal.
            strSql.AppendLine(" WK.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND")
            ' This is the last condition and has no trailing AND. Any added condition must carry
            ' its own AND and come before this line.
            strSql.AppendLine(" WK.KAISYA_CD ='" & Replace(gstrKaiCd, "'", "''") & "'")

            ' Any nonzero value from RunSql counts as failure here.
            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "商品損益ワーク在庫数量データの更新に失敗しました。"
                Exit Try
            End If
            intErr = 0

        Catch ex As Exception

            ' An exception from building or running the statement ends up here. intErr stays -255,
            ' and PO_ErrMsg carries the exception text instead of the fixed message.
            Dim stMyst As New System.Diagnostics.StackTrace
            Dim stMyfr As System.Diagnostics.StackFrame
            ' Frame 0 of a stack trace taken here is this function, so the message names the
            ' module type and this function's name along with the exception text.
            stMyfr = stMyst.GetFrame(0)
            'エラーメッセージ＋エラーメソッド名を出力
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                & stMyfr.GetMethod.ReflectedType.ToString & vbCrLf _
                & stMyfr.GetMethod.Name

        End Try

        ' This is the only exit. It returns 0 only after RunSql has reported success.
        Return intErr

    End Function


    ''' <summary>
    ''' UpdateWLZ21_SONEKI_Zaiko_Kin
    ''' </summary>
    ''' <param name="PO_ErrMsg">[OUT]エラーメッセージ</param>
    ''' <returns>0=正常, 0以外=異常</returns>
    Private Function FncUpdate_WLZ21_SONEKI_Zaiko_Kin(ByRef PO_ErrMsg As String) As Integer

        ' Fills the previous and current balance amounts for this terminal's stock-managed rows.
        ' It reads TANA_HOU_NM and the _KIN_KEI totals as they stand, so the valuation-name update
        ' has to run before it.
        Dim strSql As New System.Text.StringBuilder
        Dim intErr As Integer = -255

        Try

            'エラーメッセージの初期化
            PO_ErrMsg = ""
            strSql.Length = 0

            strSql.AppendLine(" UPDATE WLZ21_SONEKI")
            strSql.AppendLine(" SET")
            strSql.AppendLine(" ZEN_ZAN_KIN = (")
            ' Only the warehouse moving average method adds the starting amount ST_KAZN_KIN_NUKI.
            ' For example, 5000 plus a movement total of 1200 gives 6200, while any other method,
            ' lot cost included, keeps just 1200. The quantity update singles out lot cost
            ' instead, so the two functions treat different methods specially.
            strSql.AppendLine(" CASE WHEN TANA_HOU_NM = '倉庫移動平均' THEN  ")
            strSql.AppendLine(" (WK.ST_KAZN_KIN_NUKI + WK.ZEN_ZAN_KIN_KEI) ")
            strSql.AppendLine(" ELSE ")
            strSql.AppendLine(" WK.ZEN_ZAN_KIN_KEI ")
            strSql.AppendLine(" END ) , ")
            ' KON_ZAN_KIN mirrors ZEN_ZAN_KIN, using the current-period total KON_ZAN_KIN_KEI.
            strSql.AppendLine(" KON_ZAN_KIN = (")
            strSql.AppendLine(" CASE WHEN TANA_HOU_NM = '倉庫移動平均' THEN ")
            strSql.AppendLine(" (WK.ST_KAZN_KIN_NUKI + WK.KON_ZAN_KIN_KEI) ")
            strSql.AppendLine(" ELSE ")
            strSql.AppendLine(" WK.KON_ZAN_KIN_KEI  ")
            strSql.AppendLine(" END ) ")
            strSql.AppendLine(" FROM ")
            strSql.AppendLine(" WLZ21_SONEKI AS WK ")
            ' As with the quantity update, the LEFT JOIN behaves as an inner join because the
            ' WHERE tests M52.ZAIKO_YOUHI.
            strSql.AppendLine(" LEFT JOIN M52_HIN AS M52 ON ")
            strSql.AppendLine(" WK.HIN_CD=M52.HIN_CD AND ")
            strSql.AppendLine(" WK.KAISYA_CD= M52.KAISYA_CD ")
            strSql.AppendLine(" WHERE ")
            ' As in the quantity update, items that are not stock-managed or have no master row
            ' are left unchanged.
            strSql.AppendLine(" M52.ZAIKO_YOUHI = " & CInt(genmZaikoYouhi.Need) & " AND")
            strSql.AppendLine(" WK.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND ")
            strSql.AppendLine(" WK.KAISYA_CD ='" & Replace(gstrKaiCd, "'", "''") & "' ")

            ' Failure leaves intErr at -255 and sets the fixed amount-update message.
            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "商品損益ワーク在庫金額データの更新に失敗しました。"
                Exit Try
            End If
            intErr = 0

        Catch ex As Exception

            Dim stMyst As New System.Diagnostics.StackTrace
            Dim stMyfr As System.Diagnostics.StackFrame
            stMyfr = stMyst.GetFrame(0)
            'エラーメッセージ＋エラーメソッド名を出力
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                & stMyfr.GetMethod.ReflectedType.ToString & vbCrLf _
                & stMyfr.GetMethod.Name

        End Try

        Return intErr

    End Function


    ''' <summary>
    ''' UpdateWLZ21_SONEKI_Tana_Hou
    ''' </summary>
    ''' <param name="PI_WK">[IN]ワークテーブル区分? 1=WLZ21_SONEKI,1以外=WLZ21_SONEKI_2</param>
    ''' <param name="PO_ErrMsg">[OUT]エラーメッセージ</param>
    ''' <returns>0=正常, 0以外=異常</returns>
    Private Function FncUpdate_WLZ21_SONEKI_Tana_Hou(ByVal PI_WK As Integer, ByRef PO_ErrMsg As String) As Integer

        ' Writes the valuation-method name that the stock and last-purchase updates compare as
        ' text, so it must run before them on the table they read.
        Dim strSql As New System.Text.StringBuilder
        Dim intErr As Integer = -255

        Try

            'エラーメッセージの初期化
            PO_ErrMsg = ""
            strSql.Length = 0

            '棚卸評価法
            If PI_WK = 1 Then
                ' PI_WK = 1 targets WLZ21_SONEKI. Any other value, not only 2, targets
                ' WLZ21_SONEKI_2.
                strSql.AppendLine(" UPDATE WLZ21_SONEKI")
            Else
                strSql.AppendLine(" UPDATE WLZ21_SONEKI_2")
            End If
            strSql.AppendLine(" SET")
            strSql.AppendLine(" TANA_HOU_NM")
            ' A correlated subquery gives one value per work row, looked up in M52_HIN by the
            ' row's company and product. If more than one master row matched, SQL Server would
            ' reject the subquery and the whole update would fail.
            strSql.AppendLine(" =(")
            strSql.AppendLine(" SELECT")
            ' CInt turns each enum value into an integer literal, so TANA_HOU is compared with
            ' plain numbers. The names written here are the exact strings tested by Zaiko_Sur
            ' ('ﾛｯﾄ原価'), Zaiko_Kin ('倉庫移動平均') and the last-purchase steps ('最終仕入'). Renaming one
            ' here breaks those matches.
            strSql.AppendLine(" CASE TANA_HOU")
            strSql.AppendLine(" WHEN " & CInt(genmTanaHou.StandardCost) & " THEN '標準原価'")
            strSql.AppendLine(" WHEN " & CInt(genmTanaHou.LastSir) & " THEN '最終仕入'")
            strSql.AppendLine(" WHEN " & CInt(genmTanaHou.SoukoMovingAvg) & " THEN '倉庫移動平均'")
            strSql.AppendLine(" WHEN " & CInt(genmTanaHou.Lot) & " THEN 'ﾛｯﾄ原価'")
            strSql.AppendLine(" WHEN " & CInt(genmTanaHou.ZaikoTnk) & " THEN '在庫単価'")
            ' A TANA_HOU value outside the five listed codes becomes 'なし', so no later step treats
            ' that item as any valuation method. A work row with no matching M52_HIN row gets NULL
            ' from the subquery instead.
            strSql.AppendLine(" ELSE 'なし' END AS TANA_HOU_NM")
            strSql.AppendLine(" FROM M52_HIN AS M52")

            ' The two branches differ only in the table name. Each closes the subquery's
            ' parenthesis at the end of its company test, and then starts the outer WHERE.
            If PI_WK = 1 Then
                strSql.AppendLine(" WHERE")
                strSql.AppendLine(" M52.KAISYA_CD = WLZ21_SONEKI.KAISYA_CD AND")
                strSql.AppendLine(" M52.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
                strSql.AppendLine(" WLZ21_SONEKI.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "')")
                strSql.AppendLine(" WHERE")
                ' The outer filter limits the update to this terminal's rows for the session
                ' company, so rows written by other terminals keep their names.
                strSql.AppendLine(" WLZ21_SONEKI.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND WLZ21_SONEKI.KAISYA_CD ='" & Replace(gstrKaiCd, "'", "''") & "' ")
            Else
                strSql.AppendLine(" WHERE")
                strSql.AppendLine(" M52.KAISYA_CD = WLZ21_SONEKI_2.KAISYA_CD AND")
                strSql.AppendLine(" M52.HIN_CD = WLZ21_SONEKI_2.HIN_CD AND")
                strSql.AppendLine(" WLZ21_SONEKI_2.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "')")
                strSql.AppendLine(" WHERE")
                strSql.AppendLine(" WLZ21_SONEKI_2.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND WLZ21_SONEKI_2.KAISYA_CD ='" & Replace(gstrKaiCd, "'", "''") & "' ")
            End If

            ' Any nonzero result leaves intErr at -255 and sets the valuation-method message.
            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "商品損益ワーク棚卸評価法の更新に失敗しました。"
                Exit Try
            End If
            intErr = 0

        Catch ex As Exception

            Dim stMyst As New System.Diagnostics.StackTrace
            Dim stMyfr As System.Diagnostics.StackFrame
            stMyfr = stMyst.GetFrame(0)
            'エラーメッセージ＋エラーメソッド名を出力
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                & stMyfr.GetMethod.ReflectedType.ToString & vbCrLf _
                & stMyfr.GetMethod.Name

        End Try

        Return intErr

    End Function


    ''' <summary>
    ''' UpdateWLZ21_SONEKI_LsrSirYmd_From
    ''' </summary>
    ''' <param name="PO_ErrMsg">[OUT]エラーメッセージ</param>
    ''' <returns>0=正常, 0以外=異常</returns>
    Private Function FncUpdate_WLZ21_SONEKI_LsrSirYmd_From(ByRef PO_ErrMsg As String) As Integer

        ' First link of the From chain for last-purchase items. The chain runs date, then slip
        ' number, then line number, then unit price. Each step reads the column the previous one
        ' wrote, so the four must run in that order.
        Dim strSql As New System.Text.StringBuilder
        Dim intErr As Integer = -255

        Try

            'エラーメッセージの初期化
            PO_ErrMsg = ""
            strSql.Length = 0

            With strSql
                ' For each product valued by last purchase, stores the latest qualifying purchase
                ' slip date on or before KikanFrZen.
                .AppendLine("UPDATE WLZ21_SONEKI SET")
                .AppendLine(" LSR_SIR_YMD_FROM = S1.MAX_SIR_YMD ")
                .AppendLine("FROM")
                .AppendLine(" WLZ21_SONEKI AS WK1 ")
                .AppendLine(" INNER JOIN (")
                .AppendLine("SELECT")
                .AppendLine(" WK.HIN_CD,")
                ' MAX over the header dates picks the newest qualifying purchase. If qualifying
                ' slips exist on three different days, the latest of the three is stored.
                .AppendLine(" MAX(SH.DEN_YMD) AS MAX_SIR_YMD ")
                .AppendLine("FROM")
                .AppendLine(" D31_SIR_HD AS SH ")
                .AppendLine(" INNER JOIN D32_SIR_BD AS SB ON ")
                ' A purchase line counts only if its TANKA_FL is parSur and its slip kind in
                ' C06_DENKU has TANKA_UPD_FL set to Upd. No other line can become the last
                ' purchase.
                .AppendLine(" SB.TANKA_FL = " & CInt(genmTankaFl.parSur) & " AND")
                .AppendLine(" SH.DATA_NO = SB.DATA_NO AND SH.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
                .AppendLine(" DN.TANKA_UPD_FL = " & CInt(genmTankaUpdFl.Upd) & " AND")
                .AppendLine(" DN.DENKU_CD = SB.DENKU_CD AND DN.KAISYA_CD = SB.KAISYA_CD ")
                ' Joining the work table repeats a purchase line once for each work row of the
                ' same product, for example one per warehouse. MAX is not changed by these
                ' repeats.
                .AppendLine(" INNER JOIN WLZ21_SONEKI AS WK ON ")
                .AppendLine(" WK.TANA_HOU_NM = '最終仕入' AND")
                .AppendLine(" WK.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND ")
                .AppendLine(" WK.HIN_CD = SB.HIN_CD AND WK.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine("WHERE")
                ' There is only an upper bound. Any qualifying purchase up to and including
                ' KikanFrZen counts, however old it is.
                .AppendLine(" SH.DEN_YMD <= '" & Replace(m_Joken.KikanFrZen, "'", "''") & "' AND")
                .AppendLine(" SH.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
                .AppendLine("  ")
                ' Grouping on HIN_CD alone is enough because the SH.KAISYA_CD test above already
                ' fixes the company.
                .AppendLine("GROUP BY WK.HIN_CD ")
                ' The inner join means an item with no qualifying purchase is not updated and
                ' keeps its prior LSR_SIR_YMD_FROM. The following steps skip such rows by testing
                ' for blank.
                .AppendLine("  ) AS S1 ON ")
                ' Every work row of the product for this terminal and company gets the same date,
                ' whatever its warehouse.
                .AppendLine(" S1.HIN_CD = WK1.HIN_CD ")
                .AppendLine("WHERE ")
                .AppendLine(" WK1.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND WK1.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
            End With

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "商品損益ワーク最終仕入日更新に失敗しました。"
                Exit Try
            End If

            intErr = 0

        Catch ex As Exception

            Dim stMyst As New System.Diagnostics.StackTrace
            Dim stMyfr As System.Diagnostics.StackFrame
            stMyfr = stMyst.GetFrame(0)
            'エラーメッセージ＋エラーメソッド名を出力
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                & stMyfr.GetMethod.ReflectedType.ToString & vbCrLf _
                & stMyfr.GetMethod.Name

        End Try

        Return intErr

    End Function
    ''' <summary>
    ''' UpdateWLZ21_SONEKI_LsrDataNo_From
    ''' </summary>
    ''' <param name="PO_ErrMsg">[OUT]エラーメッセージ</param>
    ''' <returns>0=正常, 0以外=異常</returns>
    Private Function FncUpdate_WLZ21_SONEKI_LsrDataNo_From(ByRef PO_ErrMsg As String) As Integer

        ' Chooses one purchase slip per product among those dated exactly LSR_SIR_YMD_FROM. A tie
        ' on that date is broken first by the latest header CHG_YMD, then by the highest DATA_NO.
        Dim strSql As New System.Text.StringBuilder
        Dim intErr As Integer = -255

        Try

            'エラーメッセージの初期化
            PO_ErrMsg = ""
            strSql.Length = 0

            With strSql
                ' This statement is built with Append, which adds no line break. Every fragment
                ' keeps a leading or trailing space so that keywords and names stay separated.
                .Append("UPDATE WLZ21_SONEKI SET")
                ' The slip number stored here is later matched against D32 DATA_NO by the
                ' line-number and unit-price steps.
                .Append(" LSR_DATA_NO_FROM = S1.MAX_DATA_NO ")
                .Append("FROM")
                .Append(" WLZ21_SONEKI AS WK1 ")
                .Append(" INNER JOIN (")
                .Append("SELECT")
                .Append(" S2.HIN_CD,")
                ' At the outer level, the largest DATA_NO wins among the product's parSur lines
                ' whose header CHG_YMD equals the S2 maximum. For example, two slips with the same
                ' change stamp, numbered 120 and 135, give 135.
                .Append(" MAX(SH.DATA_NO) AS MAX_DATA_NO ")
                .Append("FROM")
                .Append(" D31_SIR_HD AS SH ")
                .Append(" INNER JOIN D32_SIR_BD AS SB ON ")
                .Append(" SB.TANKA_FL = " & CInt(genmTankaFl.parSur) & " AND")
                .Append(" SH.DATA_NO = SB.DATA_NO AND SH.KAISYA_CD = SB.KAISYA_CD ")
                .Append(" INNER JOIN (")
                ' S2 finds, per product, the latest CHG_YMD among qualifying lines whose slip date
                ' equals the stored last-purchase date.
                .Append("SELECT")
                .Append(" WK.HIN_CD,")
                .Append(" MAX(SH.CHG_YMD) AS MAX_CHG_YMD ")
                .Append("FROM")
                .Append(" D31_SIR_HD AS SH ")
                .Append(" INNER JOIN D32_SIR_BD AS SB ON ")
                .Append(" SB.TANKA_FL = " & CInt(genmTankaFl.parSur) & " AND")
                .Append(" SH.DATA_NO = SB.DATA_NO AND SH.KAISYA_CD = SB.KAISYA_CD ")
                .Append(" INNER JOIN C06_DENKU AS DN ON ")
                .Append(" DN.TANKA_UPD_FL = " & CInt(genmTankaUpdFl.Upd) & " AND")
                .Append(" DN.DENKU_CD = SB.DENKU_CD AND DN.KAISYA_CD = SB.KAISYA_CD ")
                .Append(" INNER JOIN WLZ21_SONEKI AS WK ON ")
                .Append(" WK.TANA_HOU_NM = '最終仕入' AND")
                ' Rows still blank here found no qualifying purchase in the date step and are left
                ' as they are.
                .Append(" RTRIM(WK.LSR_SIR_YMD_FROM) <> '' AND")
                .Append(" WK.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND ")
                .Append(" WK.HIN_CD = SB.HIN_CD AND WK.KAISYA_CD = SB.KAISYA_CD ")
                .Append("WHERE")
                ' The exact match on the stored date ties this step to the value the date step
                ' wrote. Run before that step, it would find no slip.
                .AppendLine(" SH.DEN_YMD = WK.LSR_SIR_YMD_FROM AND ")
                .Append(" SH.KAISYA_CD = SB.KAISYA_CD ")
                .Append("  ")
                .Append("GROUP BY WK.HIN_CD ")
                .Append("  ) AS S2 ON ")
                ' S2 is joined by product and change stamp. A slip competes only if its header
                ' carries the same CHG_YMD as the S2 winner for that product.
                .Append(" S2.HIN_CD = SB.HIN_CD AND ")
                .Append(" S2.MAX_CHG_YMD = SH.CHG_YMD ")
                .Append("WHERE ")
                .Append(" SH.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
                ' Grouping by product makes S1 yield at most one slip number per product, so each
                ' work row receives a single value.
                .Append("GROUP BY S2.HIN_CD ")
                .Append("  ) AS S1 ON ")
                ' Products with no S1 result are not updated and keep their previous
                ' LSR_DATA_NO_FROM.
                .Append(" S1.HIN_CD = WK1.HIN_CD ")
                .Append("WHERE ")
                .Append(" WK1.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND WK1.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
            End With

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "商品損益ワークの最終仕入ﾃﾞｰﾀNo更新に失敗しました。"
                Exit Try
            End If

            intErr = 0

        Catch ex As Exception

            Dim stMyst As New System.Diagnostics.StackTrace
            Dim stMyfr As System.Diagnostics.StackFrame
            stMyfr = stMyst.GetFrame(0)
            'エラーメッセージ＋エラーメソッド名を出力
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                & stMyfr.GetMethod.ReflectedType.ToString & vbCrLf _
                & stMyfr.GetMethod.Name

        End Try

        Return intErr

    End Function

    ''' <summary>
    ''' UpdateWLZ21_SONEKI_LsrLineNo_From
    ''' </summary>
    ''' <param name="PO_ErrMsg">[OUT]エラーメッセージ</param>
    ''' <returns>0=正常, 0以外=異常</returns>
    Private Function FncUpdate_WLZ21_SONEKI_LsrLineNo_From(ByRef PO_ErrMsg As String) As Integer

        Dim strSql As New System.Text.StringBuilder
        Dim intErr As Integer = -255

        Try

            'エラーメッセージの初期化
            PO_ErrMsg = ""
            strSql.Length = 0

            With strSql
                .Append("UPDATE WLZ21_SONEKI SET")
                .Append(" LSR_LINE_NO_FROM = S1.MAX_LINE_NO ")
                .Append("FROM")
                .Append(" WLZ21_SONEKI AS WK1 ")
                .Append(" INNER JOIN (")
                .Append("SELECT")
                .Append(" WK.HIN_CD,")
                .Append(" MAX(SB.LINE_NO) AS MAX_LINE_NO ")
                .Append("FROM")
                .Append(" D31_SIR_HD AS SH ")
                .Append(" INNER JOIN D32_SIR_BD AS SB ON ")
                .Append(" SB.TANKA_FL = " & CInt(genmTankaFl.parSur) & " AND")
                .Append(" SH.DATA_NO = SB.DATA_NO AND SH.KAISYA_CD = SB.KAISYA_CD ")
                .Append(" INNER JOIN C06_DENKU AS DN ON ")
                .Append(" DN.TANKA_UPD_FL = " & CInt(genmTankaUpdFl.Upd) & " AND")
                .Append(" DN.DENKU_CD = SB.DENKU_CD AND DN.KAISYA_CD = SB.KAISYA_CD ")
                .Append(" INNER JOIN WLZ21_SONEKI AS WK ON ")
                .Append(" WK.TANA_HOU_NM = '最終仕入' AND")
                ' A slip number of 0 means the slip step found nothing for this item, so the row
                ' is skipped.
                .Append(" RTRIM(WK.LSR_DATA_NO_FROM) <> 0 AND")
                ' The slip number alone selects the slip here. No date test is needed because the
                ' slip-number step has already applied it.
                .Append(" WK.LSR_DATA_NO_FROM = SB.DATA_NO AND")
                .Append(" WK.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND ")
                .Append(" WK.HIN_CD = SB.HIN_CD AND WK.KAISYA_CD = SB.KAISYA_CD ")
                .Append("WHERE")
                .Append(" SH.KAISYA_CD = SB.KAISYA_CD ")
                .Append("GROUP BY WK.HIN_CD ")
                .Append("  ) AS S1 ON ")
                ' Rows with no qualifying line on the chosen slip are not updated.
                .Append(" S1.HIN_CD = WK1.HIN_CD ")
                .Append("WHERE ")
                .Append(" WK1.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND WK1.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
            End With

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの最終仕入行No更新に失敗しました。（数量）"
                Exit Try
            End If

            intErr = 0

        Catch ex As Exception

            Dim stMyst As New System.Diagnostics.StackTrace
            Dim stMyfr As System.Diagnostics.StackFrame
            stMyfr = stMyst.GetFrame(0)
            'エラーメッセージ＋エラーメソッド名を出力
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                & stMyfr.GetMethod.ReflectedType.ToString & vbCrLf _
                & stMyfr.GetMethod.Name

        End Try

        Return intErr

    End Function
    ''' <summary>
    ''' UpdateWLZ21_SONEKI_LsrTanka_From
    ''' </summary>
    ''' <param name="PO_ErrMsg">[OUT]エラーメッセージ</param>
    ''' <returns>0=正常, 0以外=異常</returns>
    Private Function FncUpdate_WLZ21_SONEKI_LsrTanka_From(ByRef PO_ErrMsg As String) As Integer

        ' Last step of the From chain. It copies HAIFU_TANKA from the one purchase line addressed
        ' by company, LSR_DATA_NO_FROM and LSR_LINE_NO_FROM.
        Dim strSql As New System.Text.StringBuilder
        Dim intErr As Integer = -255

        Try

            'エラーメッセージの初期化
            PO_ErrMsg = ""
            strSql.Length = 0

            With strSql
                .AppendLine("UPDATE WLZ21_SONEKI SET")
                .AppendLine(" LSR_TANKA_FROM = ")
                ' HAIFU_TANKA is copied as it is. This statement does no conversion or rounding.
                .AppendLine(" SB.HAIFU_TANKA  ")
                .AppendLine("FROM")
                .AppendLine(" WLZ21_SONEKI AS WK1 ")
                ' Because this is an inner join, a row whose stored slip and line numbers match no
                ' purchase line keeps its previous LSR_TANKA_FROM. An example is a slip number of
                ' 0 after the slip step found nothing.
                .AppendLine("  INNER JOIN D32_SIR_BD AS SB ON ")
                .AppendLine(" SB.LINE_NO = WK1.LSR_LINE_NO_FROM AND ")
                .AppendLine(" SB.DATA_NO = WK1.LSR_DATA_NO_FROM AND ")
                .AppendLine(" SB.KAISYA_CD = WK1.KAISYA_CD ")
                ' The header join adds no column to the SET. It only requires that the line's slip
                ' header exists.
                .AppendLine("  INNER JOIN D31_SIR_HD AS SH ON ")
                .AppendLine("  SH.DATA_NO = SB.DATA_NO AND ")
                .AppendLine("  SH.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine("WHERE")
                ' Rows valued by another method are never touched, even if their stored numbers
                ' happen to address a real line.
                .AppendLine(" WK1.TANA_HOU_NM = '最終仕入' AND")
                .AppendLine(" WK1.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND WK1.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
            End With


            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの最終仕入単価更新に失敗しました。（数量）"
                Exit Try
            End If

            intErr = 0

        Catch ex As Exception

            Dim stMyst As New System.Diagnostics.StackTrace
            Dim stMyfr As System.Diagnostics.StackFrame
            stMyfr = stMyst.GetFrame(0)
            'エラーメッセージ＋エラーメソッド名を出力
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                & stMyfr.GetMethod.ReflectedType.ToString & vbCrLf _
                & stMyfr.GetMethod.Name

        End Try

        Return intErr

    End Function

    ''' <summary>
    ''' UpdateWLZ21_SONEKI_LsrSirYmd_To
    ''' </summary>
    ''' <param name="PO_ErrMsg">[OUT]エラーメッセージ</param>
    ''' <returns>0=正常, 0以外=異常</returns>
    Private Function FncUpdate_WLZ21_SONEKI_LsrSirYmd_To(ByRef PO_ErrMsg As String) As Integer

        ' Works like the From date step but is bounded by KikanTo, so it gives the last purchase
        ' date as of the end of the period. LSR_SIR_YMD_TO then feeds the To slip-number step.
        Dim strSql As New System.Text.StringBuilder
        Dim intErr As Integer = -255

        Try

            'エラーメッセージの初期化
            PO_ErrMsg = ""
            strSql.Length = 0

            With strSql
                .AppendLine("UPDATE WLZ21_SONEKI SET")
                .AppendLine(" LSR_SIR_YMD_TO = S1.MAX_SIR_YMD ")
                .AppendLine("FROM")
                .AppendLine(" WLZ21_SONEKI AS WK1 ")
                .AppendLine(" INNER JOIN (")
                .AppendLine("SELECT")
                .AppendLine(" WK.HIN_CD,")
                .AppendLine(" MAX(SH.DEN_YMD) AS MAX_SIR_YMD ")
                .AppendLine("FROM")
                .AppendLine(" D31_SIR_HD AS SH ")
                .AppendLine(" INNER JOIN D32_SIR_BD AS SB ON ")
                .AppendLine(" SB.TANKA_FL = " & CInt(genmTankaFl.parSur) & " AND")
                .AppendLine(" SH.DATA_NO = SB.DATA_NO AND SH.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
                .AppendLine(" DN.TANKA_UPD_FL = " & CInt(genmTankaUpdFl.Upd) & " AND")
                .AppendLine(" DN.DENKU_CD = SB.DENKU_CD AND DN.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine(" INNER JOIN WLZ21_SONEKI AS WK ON ")
                .AppendLine(" WK.TANA_HOU_NM = '最終仕入' AND")
                .AppendLine(" WK.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND ")
                .AppendLine(" WK.HIN_CD = SB.HIN_CD AND WK.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine("WHERE")
                ' KikanTo is an inclusive upper bound, so a purchase on the last day of the period
                ' counts.
                .AppendLine(" SH.DEN_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND")
                .AppendLine(" SH.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
                .AppendLine("  ")
                .AppendLine("GROUP BY WK.HIN_CD ")
                .AppendLine("  ) AS S1 ON ")
                .AppendLine(" S1.HIN_CD = WK1.HIN_CD ")
                .AppendLine("WHERE ")
                .AppendLine(" WK1.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND WK1.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
            End With

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                ' This message text is identical to the From date step's message, so the text
                ' alone does not tell the two failures apart.
                PO_ErrMsg = "商品損益ワーク最終仕入日更新に失敗しました。"
                Exit Try
            End If

            intErr = 0

        Catch ex As Exception

            Dim stMyst As New System.Diagnostics.StackTrace
            Dim stMyfr As System.Diagnostics.StackFrame
            stMyfr = stMyst.GetFrame(0)
            'エラーメッセージ＋エラーメソッド名を出力
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                & stMyfr.GetMethod.ReflectedType.ToString & vbCrLf _
                & stMyfr.GetMethod.Name

        End Try

        Return intErr

    End Function
    ''' <summary>
    ''' UpdateWLZ21_SONEKI_LsrDataNo_To
    ''' </summary>
    ''' <param name="PO_ErrMsg">[OUT]エラーメッセージ</param>
    ''' <returns>0=正常, 0以外=異常</returns>
    Private Function FncUpdate_WLZ21_SONEKI_LsrDataNo_To(ByRef PO_ErrMsg As String) As Integer

        ' To-side twin of the slip-number step. It uses the same tie-break, latest CHG_YMD and
        ' then highest DATA_NO, against LSR_SIR_YMD_TO.
        Dim strSql As New System.Text.StringBuilder
        Dim intErr As Integer = -255

        Try

            'エラーメッセージの初期化
            PO_ErrMsg = ""
            strSql.Length = 0

            With strSql
                .AppendLine("UPDATE WLZ21_SONEKI SET")
                .AppendLine(" LSR_DATA_NO_TO = S1.MAX_DATA_NO ")
                .AppendLine("FROM")
                .AppendLine(" WLZ21_SONEKI AS WK1 ")
                .AppendLine(" INNER JOIN (")
                .AppendLine("SELECT")
                .AppendLine(" S2.HIN_CD,")
                .AppendLine(" MAX(SH.DATA_NO) AS MAX_DATA_NO ")
                .AppendLine("FROM")
                .AppendLine(" D31_SIR_HD AS SH ")
                .AppendLine(" INNER JOIN D32_SIR_BD AS SB ON ")
                .AppendLine(" SB.TANKA_FL = " & CInt(genmTankaFl.parSur) & " AND")
                .AppendLine(" SH.DATA_NO = SB.DATA_NO AND SH.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine(" INNER JOIN (")
                .AppendLine("SELECT")
                .AppendLine(" WK.HIN_CD,")
                .AppendLine(" MAX(SH.CHG_YMD) AS MAX_CHG_YMD ")
                .AppendLine("FROM")
                .AppendLine(" D31_SIR_HD AS SH ")
                .AppendLine(" INNER JOIN D32_SIR_BD AS SB ON ")
                .AppendLine(" SB.TANKA_FL = " & CInt(genmTankaFl.parSur) & " AND")
                .AppendLine(" SH.DATA_NO = SB.DATA_NO AND SH.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
                .AppendLine(" DN.TANKA_UPD_FL = " & CInt(genmTankaUpdFl.Upd) & " AND")
                .AppendLine(" DN.DENKU_CD = SB.DENKU_CD AND DN.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine(" INNER JOIN WLZ21_SONEKI AS WK ON ")
                .AppendLine(" WK.TANA_HOU_NM = '最終仕入' AND")
                ' Rows with a blank LSR_SIR_YMD_TO had no qualifying purchase up to KikanTo and
                ' are skipped.
                .AppendLine(" RTRIM(WK.LSR_SIR_YMD_TO) <> '' AND")
                .AppendLine(" WK.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND ")
                .AppendLine(" WK.HIN_CD = SB.HIN_CD AND WK.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine("WHERE")
                ' This step must run after the To date step, because the date that step stored is
                ' matched exactly here.
                .AppendLine(" SH.DEN_YMD = WK.LSR_SIR_YMD_TO AND ")
                .AppendLine(" SH.KAISYA_CD = SB.KAISYA_CD ")
                .AppendLine("  ")
                .AppendLine("GROUP BY WK.HIN_CD ")
                .AppendLine("  ) AS S2 ON ")
                ' As on the From side, only slips whose header CHG_YMD equals the S2 maximum for
                ' the product can supply the slip number.
                .AppendLine(" S2.HIN_CD = SB.HIN_CD AND ")
                .AppendLine(" S2.MAX_CHG_YMD = SH.CHG_YMD ")
                .AppendLine("WHERE ")
                .AppendLine(" SH.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
                .AppendLine("GROUP BY S2.HIN_CD ")
                .AppendLine("  ) AS S1 ON ")
                .AppendLine(" S1.HIN_CD = WK1.HIN_CD ")
                .AppendLine("WHERE ")
                ' Only this terminal's rows for the session company receive the To slip number.
                ' Products without an S1 result keep their previous value.
                .AppendLine(" WK1.TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND WK1.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
            End With

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "商品損益ワークの最終仕入ﾃﾞｰﾀNo更新に失敗しました。"
                Exit Try
            End If

            intErr = 0

        Catch ex As Exception

            Dim stMyst As New System.Diagnostics.StackTrace
            Dim stMyfr As System.Diagnostics.StackFrame
            stMyfr = stMyst.GetFrame(0)
            'エラーメッセージ＋エラーメソッド名を出力
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                & stMyfr.GetMethod.ReflectedType.ToString & vbCrLf _
                & stMyfr.GetMethod.Name

        End Try

        Return intErr

    End Function

End Module

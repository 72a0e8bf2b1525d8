' Builds and runs SQL that fills a per-terminal product profit-and-loss work table from posted
' purchase, sales and production slips, then sets category names and a carried-forward stock
' quantity. Each Function builds its statement in a StringBuilder from the search conditions in
' m_Joken and the session values in FK01, runs it through FK01.gcnnMain.RunSql, and reports back
' the same way. The result starts at -255 and becomes 0 only on success, with an error text placed
' in PO_ErrMsg. Each insert function runs one statement per stock-managed flag value. The name
' update then re-reads category names for the rows tagged with this terminal's ID.
Partial Module BalanceUpdateQueries

    '----------------------------------------------------------------------
    '機能      :商品損益データ処理 商品損益ワークテーブルへ仕入データの追加
    '
    '返り値    :True  = 正常終了
    '          :false = 異常終了
    '----------------------------------------------------------------------
    Private Function FncInsert_WLZ21_SONEKI_2_Sir(ByRef PO_ErrMsg As String) As Integer
        ' Inserts one work row per distinct product found on posted purchase slip lines within the
        ' period, tagged DATA_FL '1'. It returns 0 only after both statements run. The result
        ' stays -255 when RunSql reports failure, because the GoTo skips the success assignment,
        ' or when an exception is caught; PO_ErrMsg then holds the reason.
        Dim sSQLcmn As New System.Text.StringBuilder
        Dim P_ZaikoYhi As Integer

        ' Preset failure code; only reaching the line after the loop replaces it with 0.
        FncInsert_WLZ21_SONEKI_2_Sir = -255
        Try
            ' Cleared first so that a successful run hands back an empty message.
            PO_ErrMsg = ""

            '商品損益ワーク(WLZ21_SONEKI_2)の仕入データを追加します。
            For P_ZaikoYhi = 0 To 1
                ' The builder is reused across passes, so it is emptied first; without this the
                ' second statement would be appended to the first and sent as one command.
                sSQLcmn.Length = 0
                sSQLcmn.AppendLine(" INSERT INTO")
                sSQLcmn.AppendLine(" WLZ21_SONEKI_2")
                sSQLcmn.AppendLine(" (")
                sSQLcmn.AppendLine(" TANID,")
                sSQLcmn.AppendLine(" KAISYA_CD,")
                sSQLcmn.AppendLine(" KAISYA_RYK,")
                sSQLcmn.AppendLine(" ZAICHOKU_FL,")
                sSQLcmn.AppendLine(" DATA_FL,")
                sSQLcmn.AppendLine(" HIN_CD,")
                sSQLcmn.AppendLine(" HIN_RM,")
                ' The category columns appear in three places (column list, select list, join),
                ' each under this same condition. They must be added or removed together, or the
                ' INSERT column count will not match the SELECT.
                If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                    sSQLcmn.AppendLine(" HIN_BNR_CD, ")
                    sSQLcmn.AppendLine(" HIN_BNR_NM, ")
                End If
                sSQLcmn.AppendLine("TRK_YMD,")
                sSQLcmn.AppendLine("MNT_YMD,")
                sSQLcmn.AppendLine(" INPMAN")
                sSQLcmn.AppendLine(" )")
                ' DISTINCT collapses the many slip lines of one product into one row, since every
                ' other selected value is a constant or comes from the product and category
                ' masters.
                sSQLcmn.AppendLine(" SELECT DISTINCT")
                ' TANID tags the inserted rows with this terminal's ID;
                ' FncUpdate_WLZ21_SONEKI_2_Hin_Bnr_Nm later selects rows by the same value.
                sSQLcmn.AppendLine(" '" & FK01.gstrTanmatu & "' AS TANID,")
                sSQLcmn.AppendLine(" '" & FK01.gstrKaiCd & "' AS KAISYA_CD,")
                sSQLcmn.AppendLine(" '" & FK01.gstrKaiRyk & "' AS KAISYA_RYK,")
                sSQLcmn.AppendLine(" '2' AS ZAICHOKU_FL,")
                sSQLcmn.AppendLine(" '1' AS DATA_FL,")
                sSQLcmn.AppendLine(" D32.HIN_CD,")
                ' A missing product name is stored as a single space rather than NULL.
                sSQLcmn.AppendLine("  IsNull(M52.HIN_RM, ' '),")
                If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                    sSQLcmn.AppendLine(" IsNull(HNB.HIN_BNR_CD, ' '),")
                    sSQLcmn.AppendLine(" IsNull(HNB.HIN_BNR_NM, ' '),")
                End If
                sSQLcmn.AppendLine("'" & FK01.gcnnMain.GetSvrTime(False) & "',")
                sSQLcmn.AppendLine("'" & FK01.gcnnMain.GetSvrTime(False) & "',")
                sSQLcmn.AppendLine(" '" & FK01.gstrInpMan & "' AS INPMAN ")
                sSQLcmn.AppendLine(" FROM D32_SIR_BD AS D32")
                ' The header is left-joined, but the WHERE test on D31.KEIJO_FL = 1 drops lines
                ' with no matching header, because a NULL flag fails the comparison. The
                ' ZAIKO_YOUHI test below has the same effect on lines without a product master
                ' row.
                sSQLcmn.AppendLine(" LEFT JOIN D31_SIR_HD AS D31 ON")
                sSQLcmn.AppendLine(" D32.KAISYA_CD=D31.KAISYA_CD AND")
                sSQLcmn.AppendLine(" D32.DATA_NO=D31.DATA_NO")
                sSQLcmn.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
                sSQLcmn.AppendLine(" D32.KAISYA_CD=M52.KAISYA_CD AND")
                sSQLcmn.AppendLine(" D32.HIN_CD=M52.HIN_CD")
                If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                    sSQLcmn.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB ON")
                    ' HinBnrNo chooses both the category kind and which numbered category column
                    ' of the product master is joined. For HinBnrNo "2" this gives HIN_BNR_KBN =
                    ' '2' and HNB.HIN_BNR_CD = M52.HIN_BNR_CD2.
                    sSQLcmn.AppendLine(" HNB.HIN_BNR_KBN = '" & m_Joken.HinBnrNo & "' AND")
                    sSQLcmn.AppendLine(" HNB.HIN_BNR_CD = M52.HIN_BNR_CD" & m_Joken.HinBnrNo & " AND")
                    sSQLcmn.AppendLine(" HNB.KAISYA_CD = M52.KAISYA_CD")
                End If

                ' Every optional condition below ends in AND, and the company-code condition
                ' appended last has none. That line must therefore stay the final part of the
                ' WHERE clause.
                sSQLcmn.AppendLine(" WHERE")
                sSQLcmn.AppendLine(" D31.KEIJO_FL=1 ")       ' 経情報処理済フラグ
                ' Lines with product code 'ZEIKIN' or an empty code are excluded.
                sSQLcmn.AppendLine(" AND D32.HIN_CD <>'ZEIKIN' ") '商品コード
                sSQLcmn.AppendLine(" AND D32.HIN_CD <>'' AND")        ' 商品コード
                If P_ZaikoYhi = 0 Then
                    sSQLcmn.AppendLine(" M52.ZAIKO_YOUHI = '" & 0 & "' AND ")   '在庫管理しない 
                Else
                    sSQLcmn.AppendLine(" M52.ZAIKO_YOUHI = '" & 1 & "' AND ")   '在庫管理する 
                    sSQLcmn.AppendLine(" D32.SOUKO_CD = '' AND ")
                End If
                ' An empty filter field adds no condition. A filled one has its single quotes
                ' doubled, so the value stays inside its string literal. The code bounds are
                ' inclusive and compared as strings.
                If m_Joken.HinCdFr <> "" Then
                    sSQLcmn.AppendLine(" D32.HIN_CD >= '" & Replace(m_Joken.HinCdFr, "'", "''") & "' AND")       ' 商品コード
                End If
                If m_Joken.HinCdTo <> "" Then
                    sSQLcmn.AppendLine(" D32.HIN_CD <= '" & Replace(m_Joken.HinCdTo, "'", "''") & "' AND")       ' 商品コード
                End If
                If m_Joken.HinKbn1 <> "" Then
                    sSQLcmn.AppendLine(" M52.HIN_KBN1 = '" & Replace(m_Joken.HinKbn1, "'", "''") & "' AND")       ' 商品区分１
                End If
                If m_Joken.HinKbn2 <> "" Then
                    sSQLcmn.AppendLine(" M52.HIN_KBN2 = '" & Replace(m_Joken.HinKbn2, "'", "''") & "' AND")       ' 商品区分２
                End If
                If m_Joken.HinKbn3 <> "" Then
                    sSQLcmn.AppendLine(" M52.HIN_KBN3 = '" & Replace(m_Joken.HinKbn3, "'", "''") & "' AND")       ' 商品区分３
                End If
                If m_Joken.HinKbn4 <> "" Then
                    sSQLcmn.AppendLine(" M52.HIN_KBN4 = '" & Replace(m_Joken.HinKbn4, "'", "''") & "' AND")       ' 商品区分４
                End If
                If m_Joken.HinKbn5 <> "" Then
                    sSQLcmn.AppendLine(" M52.HIN_KBN5 = '" & Replace(m_Joken.HinKbn5, "'", "''") & "' AND")       ' 商品区分５
                End If
                ' The period is always applied, to the slip header date and inclusive at both
                ' ends. KikanFr and KikanTo are compared as text, so they must share the stored
                ' date format.
                sSQLcmn.AppendLine(" D31.DEN_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "'AND D31.DEN_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND")
                ' Lines with slip class code '190' are left out.
                sSQLcmn.AppendLine(" D32.DENKU_CD <> '190'  AND")
                sSQLcmn.AppendLine(" D32.KAISYA_CD = '" & FK01.gstrKaiCd & "'")

                ' A True result from RunSql is treated as failure. The message names the purchase
                ' step, and the jump leaves the return value at -255.
                If FK01.gcnnMain.RunSql(sSQLcmn.ToString, 0) Then
                    PO_ErrMsg = "商品損益ワーク仕入データの追加に失敗しました。"
                    GoTo SUB_EXIT
                End If
            Next

            FncInsert_WLZ21_SONEKI_2_Sir = 0

        Catch ex As Exception
            Dim MSG As String
            ' A new StackTrace's frame 0 is the method running this Catch block. The message
            ' therefore adds this module's type and the function name after the exception text.
            Dim ST As New StackTrace() ' 呼び出し元メソッド情報を含む
            Dim sf As StackFrame = ST.GetFrame(0) ' 先頭の呼び出し元情報を取得する
            MSG = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
            PO_ErrMsg = MSG
        End Try

SUB_EXIT:

    End Function
    ''' <summary>
    ''' Works like FncInsert_WLZ21_SONEKI_2_Sir, with the same two passes, optional filters and
    ''' return codes. It reads sales slip lines and headers instead and tags rows DATA_FL '5'.
    ''' </summary>
    Private Function FncInsert_WLZ21_SONEKI_2_Uri(ByRef PO_ErrMsg As String) As Integer
        Dim sSQLcmn As New System.Text.StringBuilder
        Dim P_ZaikoYhi As Integer

        FncInsert_WLZ21_SONEKI_2_Uri = -255
        Try
            PO_ErrMsg = ""

            '商品損益ワーク(WLZ21_SONEKI_2)の売上データを追加します。
            For P_ZaikoYhi = 0 To 1
                sSQLcmn.Length = 0
                sSQLcmn.AppendLine(" INSERT INTO")
                sSQLcmn.AppendLine(" WLZ21_SONEKI_2")
                sSQLcmn.AppendLine(" (")
                sSQLcmn.AppendLine(" TANID,")
                sSQLcmn.AppendLine(" KAISYA_CD,")
                sSQLcmn.AppendLine(" KAISYA_RYK,")
                sSQLcmn.AppendLine(" ZAICHOKU_FL,")
                sSQLcmn.AppendLine(" DATA_FL,")
                sSQLcmn.AppendLine(" HIN_CD,")
                sSQLcmn.AppendLine(" HIN_RM,")
                If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                    sSQLcmn.AppendLine(" HIN_BNR_CD,")
                    sSQLcmn.AppendLine(" HIN_BNR_NM,")
                End If
                sSQLcmn.AppendLine("TRK_YMD,")
                sSQLcmn.AppendLine("MNT_YMD,")
                sSQLcmn.AppendLine(" INPMAN")
                sSQLcmn.AppendLine(" )")
                sSQLcmn.AppendLine(" SELECT DISTINCT")
                sSQLcmn.AppendLine(" '" & FK01.gstrTanmatu & "' AS TANID,")
                sSQLcmn.AppendLine(" '" & FK01.gstrKaiCd & "' AS KAISYA_CD,")
                sSQLcmn.AppendLine(" '" & FK01.gstrKaiRyk & "' AS KAISYA_RYK,")
                sSQLcmn.AppendLine(" '2' AS ZAICHOKU_FL,")
                ' DATA_FL '5' tells sales rows apart from purchase ('1') and production ('A') rows
                ' in the same work table. A product both bought and sold in the period gets one
                ' row of each.
                sSQLcmn.AppendLine(" '5' AS DATA_FL,")
                sSQLcmn.AppendLine(" D12.HIN_CD,")
                sSQLcmn.AppendLine(" IsNull(M52.HIN_RM, ' '),")
                If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                    sSQLcmn.AppendLine(" IsNull(HNB.HIN_BNR_CD, ' '),")
                    sSQLcmn.AppendLine(" IsNull(HNB.HIN_BNR_NM, ' '),")
                End If
                sSQLcmn.AppendLine("'" & FK01.gcnnMain.GetSvrTime(False) & "',")
                sSQLcmn.AppendLine("'" & FK01.gcnnMain.GetSvrTime(False) & "',")
                sSQLcmn.AppendLine(" '" & FK01.gstrInpMan & "' AS INPMAN ")
                sSQLcmn.AppendLine(" FROM D12_URI_BD AS D12")
                ' These joins are also outer joins, but the D11.KEIJO_FL and M52.ZAIKO_YOUHI tests
                ' below restrict them in effect.
                sSQLcmn.AppendLine(" LEFT OUTER JOIN D11_URI_HD AS D11 ON")
                sSQLcmn.AppendLine(" D12.KAISYA_CD=D11.KAISYA_CD AND")
                sSQLcmn.AppendLine(" D12.DATA_NO=D11.DATA_NO")
                sSQLcmn.AppendLine(" LEFT OUTER JOIN M52_HIN AS M52 ON")
                sSQLcmn.AppendLine(" D12.KAISYA_CD=M52.KAISYA_CD AND")
                sSQLcmn.AppendLine(" D12.HIN_CD=M52.HIN_CD")
                If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                    sSQLcmn.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB ON")
                    sSQLcmn.AppendLine(" HNB.HIN_BNR_KBN = '" & m_Joken.HinBnrNo & "' AND")
                    sSQLcmn.AppendLine(" HNB.HIN_BNR_CD = M52.HIN_BNR_CD" & m_Joken.HinBnrNo & " AND")
                    sSQLcmn.AppendLine(" HNB.KAISYA_CD = M52.KAISYA_CD")
                End If
                sSQLcmn.AppendLine(" WHERE")
                sSQLcmn.AppendLine(" D11.KEIJO_FL=1 ")       ' 経情報処理済フラグ
                sSQLcmn.AppendLine(" AND D12.HIN_CD <>'ZEIKIN' ") '消費税込み
                sSQLcmn.AppendLine(" AND D12.HIN_CD <>'' AND")        ' 商品コード
                If P_ZaikoYhi = 0 Then
                    sSQLcmn.AppendLine(" M52.ZAIKO_YOUHI = '" & 0 & "' AND ")   '在庫管理しない 
                Else
                    sSQLcmn.AppendLine(" M52.ZAIKO_YOUHI = '" & 1 & "' AND ")   '在庫管理する 
                    ' In the stock-managed pass, only sales lines without a warehouse code are
                    ' taken.
                    sSQLcmn.AppendLine(" D12.SOUKO_CD = '' AND ")
                End If
                If m_Joken.HinCdFr <> "" Then
                    sSQLcmn.AppendLine(" D12.HIN_CD >= '" & Replace(m_Joken.HinCdFr, "'", "''") & "' AND")       ' 商品コード
                End If
                If m_Joken.HinCdTo <> "" Then
                    sSQLcmn.AppendLine(" D12.HIN_CD <= '" & Replace(m_Joken.HinCdTo, "'", "''") & "' AND")       ' 商品コード
                End If
                If m_Joken.HinKbn1 <> "" Then
                    sSQLcmn.AppendLine(" M52.HIN_KBN1 = '" & Replace(m_Joken.HinKbn1, "'", "''") & "' AND")       ' 商品区分１
                End If
                If m_Joken.HinKbn2 <> "" Then
                    sSQLcmn.AppendLine(" M52.HIN_KBN2 = '" & Replace(m_Joken.HinKbn2, "'", "''") & "' AND")       ' 商品区分２
                End If
                If m_Joken.HinKbn3 <> "" Then
                    sSQLcmn.AppendLine(" M52.HIN_KBN3 = '" & Replace(m_Joken.HinKbn3, "'", "''") & "' AND")       ' 商品区分３
                End If
                If m_Joken.HinKbn4 <> "" Then
                    sSQLcmn.AppendLine(" M52.HIN_KBN4 = '" & Replace(m_Joken.HinKbn4, "'", "''") & "' AND")       ' 商品区分４
                End If
                If m_Joken.HinKbn5 <> "" Then
                    sSQLcmn.AppendLine(" M52.HIN_KBN5 = '" & Replace(m_Joken.HinKbn5, "'", "''") & "' AND")       ' 商品区分５
                End If
                sSQLcmn.AppendLine(" D11.DEN_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "'AND D11.DEN_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND")
                ' Sales lines with slip class code '590' are excluded.
                sSQLcmn.AppendLine(" D12.DENKU_CD <> '590'  AND")
                sSQLcmn.AppendLine(" D12.KAISYA_CD = '" & FK01.gstrKaiCd & "'")

                ' The failure message names the sales step; the return value stays -255.
                If FK01.gcnnMain.RunSql(sSQLcmn.ToString, 0) Then
                    PO_ErrMsg = "商品損益ワーク売上データの追加に失敗しました。"
                    GoTo SUB_EXIT
                End If
            Next

            FncInsert_WLZ21_SONEKI_2_Uri = 0

        Catch ex As Exception
            Dim MSG As String
            Dim ST As New StackTrace() ' 呼び出し元メソッド情報を含む
            Dim sf As StackFrame = ST.GetFrame(0) ' 先頭の呼び出し元情報を取得する
            MSG = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
            PO_ErrMsg = MSG
        End Try

SUB_EXIT:

    End Function
    ''' <summary>
    ''' Inserts production rows tagged DATA_FL 'A' with four statements. They run in this order:
    ''' stock flag 0, then 1, each first for components (i = 0) and then for finished products (i =
    ''' 1). Any failing statement stops the rest and leaves -255.
    ''' </summary>
    Private Function FncInsert_WLZ21_SONEKI_2_Prd(ByRef PO_ErrMsg As String) As Integer
        Dim sSQLcmn As New System.Text.StringBuilder
        Dim i As Integer
        Dim P_ZaikoYhi As Integer

        FncInsert_WLZ21_SONEKI_2_Prd = -255
        Try
            PO_ErrMsg = ""

            '商品損益ワーク(WLZ21_SONEKI_2)の生産データを追加します。
            For P_ZaikoYhi = 0 To 1
                ' i = 0 reads component lines from D62, joined to their D61 header. i = 1 reads
                ' the D61 headers themselves and takes the finished product code. Both feed the
                ' same HIN_CD column.
                For i = 0 To 1
                    sSQLcmn.Length = 0
                    sSQLcmn.AppendLine(" INSERT INTO")
                    sSQLcmn.AppendLine(" WLZ21_SONEKI_2")
                    sSQLcmn.AppendLine(" (")
                    sSQLcmn.AppendLine(" TANID,")
                    sSQLcmn.AppendLine(" KAISYA_CD,")
                    sSQLcmn.AppendLine(" KAISYA_RYK,")
                    sSQLcmn.AppendLine(" ZAICHOKU_FL,")
                    sSQLcmn.AppendLine(" DATA_FL,")
                    sSQLcmn.AppendLine(" HIN_CD,")
                    sSQLcmn.AppendLine(" HIN_RM,")
                    If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                        sSQLcmn.AppendLine(" HIN_BNR_CD, ")
                        sSQLcmn.AppendLine(" HIN_BNR_NM, ")
                    End If
                    sSQLcmn.AppendLine("TRK_YMD,")
                    sSQLcmn.AppendLine("MNT_YMD,")
                    sSQLcmn.AppendLine(" INPMAN")
                    sSQLcmn.AppendLine(" )")
                    sSQLcmn.AppendLine(" SELECT DISTINCT")
                    sSQLcmn.AppendLine(" '" & FK01.gstrTanmatu & "' AS TANID,")
                    sSQLcmn.AppendLine(" '" & FK01.gstrKaiCd & "' AS KAISYA_CD,")
                    sSQLcmn.AppendLine(" '" & FK01.gstrKaiRyk & "' AS KAISYA_RYK,")
                    sSQLcmn.AppendLine(" '2' AS ZAICHOKU_FL,")
                    sSQLcmn.AppendLine(" 'A' AS DATA_FL,")
                    ' The finished product code is written into HIN_CD. A product that is both a
                    ' component and a finished product in the period therefore gets two 'A' rows,
                    ' one from each statement.
                    If i = 0 Then
                        sSQLcmn.AppendLine(" PRD.HIN_CD,")
                    Else
                        sSQLcmn.AppendLine(" PRD.KANSEIHIN_CD,")
                    End If
                    sSQLcmn.AppendLine("  IsNull(M52.HIN_RM, ' '),")
                    If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                        sSQLcmn.AppendLine(" IsNull(HNB.HIN_BNR_CD, ' '),")
                        sSQLcmn.AppendLine(" IsNull(HNB.HIN_BNR_NM, ' '),")
                    End If
                    sSQLcmn.AppendLine("'" & FK01.gcnnMain.GetSvrTime(False) & "',")
                    sSQLcmn.AppendLine("'" & FK01.gcnnMain.GetSvrTime(False) & "',")
                    sSQLcmn.AppendLine(" '" & FK01.gstrInpMan & "' AS INPMAN ")
                    If i = 0 Then
                        sSQLcmn.AppendLine(" FROM D62_PRD_BD AS PRD")
                    Else
                        sSQLcmn.AppendLine(" FROM D61_PRD_HD AS PRD")
                    End If
                    If i = 0 Then
                        sSQLcmn.AppendLine(" LEFT JOIN D61_PRD_HD AS D61 ON")
                        sSQLcmn.AppendLine(" PRD.KAISYA_CD=D61.KAISYA_CD AND")
                        sSQLcmn.AppendLine(" PRD.DATA_NO=D61.DATA_NO")
                        sSQLcmn.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
                        sSQLcmn.AppendLine(" PRD.KAISYA_CD=M52.KAISYA_CD AND")
                        sSQLcmn.AppendLine(" PRD.HIN_CD=M52.HIN_CD")
                    Else
                        ' Finished product names and categories are looked up by KANSEIHIN_CD,
                        ' components by their own HIN_CD.
                        sSQLcmn.AppendLine(" LEFT JOIN M52_HIN AS M52 ON")
                        sSQLcmn.AppendLine(" PRD.KAISYA_CD=M52.KAISYA_CD AND")
                        sSQLcmn.AppendLine(" PRD.KANSEIHIN_CD=M52.HIN_CD")
                    End If
                    If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                        sSQLcmn.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB ON")
                        sSQLcmn.AppendLine(" HNB.HIN_BNR_KBN = '" & m_Joken.HinBnrNo & "' AND")
                        sSQLcmn.AppendLine(" HNB.HIN_BNR_CD = M52.HIN_BNR_CD" & m_Joken.HinBnrNo & " AND")
                        sSQLcmn.AppendLine(" HNB.KAISYA_CD = M52.KAISYA_CD")
                    End If
                    sSQLcmn.AppendLine(" WHERE")
                    ' Components need a header whose PRD_STATE is not '0'. Finished products need
                    ' PRD_STATE '2' on the header itself.
                    If i = 0 Then
                        sSQLcmn.AppendLine(" D61.PRD_STATE <> '0' ")      ' 生産情報処理済フラグ
                    Else
                        sSQLcmn.AppendLine(" PRD.PRD_STATE = '2' ")      ' 生産完了
                    End If
                    If i = 0 Then
                        sSQLcmn.AppendLine(" AND PRD.HIN_CD <>'' AND")        ' 部材コード
                    Else
                        sSQLcmn.AppendLine(" AND PRD.KANSEIHIN_CD <>'' AND")       ' 完成品コード
                    End If
                    If P_ZaikoYhi = 0 Then
                        sSQLcmn.AppendLine(" M52.ZAIKO_YOUHI = '" & 0 & "' AND ")   '在庫管理しない 
                    Else
                        sSQLcmn.AppendLine(" M52.ZAIKO_YOUHI = '" & 1 & "' AND ")   '在庫管理する 
                        ' PRD.SOUKO_CD is the line's warehouse for components and the header's
                        ' warehouse for finished products.
                        sSQLcmn.AppendLine(" PRD.SOUKO_CD = '' AND ")
                    End If
                    If i = 0 Then
                        If m_Joken.HinCdFr <> "" Then
                            sSQLcmn.AppendLine(" PRD.HIN_CD >= '" & Replace(m_Joken.HinCdFr, "'", "''") & "' AND")       ' 部材コード
                        End If
                        If m_Joken.HinCdTo <> "" Then
                            sSQLcmn.AppendLine(" PRD.HIN_CD <= '" & Replace(m_Joken.HinCdTo, "'", "''") & "' AND")       ' 部材コード
                        End If
                    Else
                        If m_Joken.HinCdFr <> "" Then
                            sSQLcmn.AppendLine(" PRD.KANSEIHIN_CD >= '" & Replace(m_Joken.HinCdFr, "'", "''") & "' AND")       ' 完成品コード
                        End If
                        If m_Joken.HinCdTo <> "" Then
                            sSQLcmn.AppendLine(" PRD.KANSEIHIN_CD <= '" & Replace(m_Joken.HinCdTo, "'", "''") & "' AND")       ' 完成品コード
                        End If
                    End If
                    If m_Joken.HinKbn1 <> "" Then
                        sSQLcmn.AppendLine(" M52.HIN_KBN1 = '" & Replace(m_Joken.HinKbn1, "'", "''") & "' AND")       ' 商品区分１
                    End If
                    If m_Joken.HinKbn2 <> "" Then
                        sSQLcmn.AppendLine(" M52.HIN_KBN2 = '" & Replace(m_Joken.HinKbn2, "'", "''") & "' AND")       ' 商品区分２
                    End If
                    If m_Joken.HinKbn3 <> "" Then
                        sSQLcmn.AppendLine(" M52.HIN_KBN3 = '" & Replace(m_Joken.HinKbn3, "'", "''") & "' AND")       ' 商品区分３
                    End If
                    If m_Joken.HinKbn4 <> "" Then
                        sSQLcmn.AppendLine(" M52.HIN_KBN4 = '" & Replace(m_Joken.HinKbn4, "'", "''") & "' AND")       ' 商品区分４
                    End If
                    If m_Joken.HinKbn5 <> "" Then
                        sSQLcmn.AppendLine(" M52.HIN_KBN5 = '" & Replace(m_Joken.HinKbn5, "'", "''") & "' AND")       ' 商品区分５
                    End If
                    ' Components are dated by the header START_YMD, finished products by END_YMD.
                    ' Both are compared inclusively against KikanFr and KikanTo.
                    If i = 0 Then
                        sSQLcmn.AppendLine(" D61.START_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "'AND D61.START_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND")
                        sSQLcmn.AppendLine(" PRD.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
                    Else
                        sSQLcmn.AppendLine(" PRD.END_YMD >= '" & Replace(m_Joken.KikanFr, "'", "''") & "'AND PRD.END_YMD <= '" & Replace(m_Joken.KikanTo, "'", "''") & "' AND")
                        sSQLcmn.AppendLine(" PRD.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
                    End If
                    ' The message says whether the component or the finished-product statement
                    ' failed; it does not say which stock-flag pass was running.
                    If FK01.gcnnMain.RunSql(sSQLcmn.ToString, 0) Then
                        If i = 0 Then
                            PO_ErrMsg = "商品損益ワーク生産データ（部材）の追加に失敗しました。"
                        Else
                            PO_ErrMsg = "商品損益ワーク生産データ（完成品）の追加に失敗しました。"
                        End If
                        GoTo SUB_EXIT
                    End If
                Next
            Next

            FncInsert_WLZ21_SONEKI_2_Prd = 0

        Catch ex As Exception
            Dim MSG As String
            Dim ST As New StackTrace() ' 呼び出し元メソッド情報を含む
            Dim sf As StackFrame = ST.GetFrame(0) ' 先頭の呼び出し元情報を取得する
            MSG = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
            PO_ErrMsg = MSG
        End Try

SUB_EXIT:

    End Function
    ''' <summary>
    ''' Re-reads the category name for every work row of this terminal. It matches the stored
    ''' HIN_BNR_CD against category master entries of kind HinBnrNo in the row's company. Rows with
    ''' no match get an empty string, not the single space the inserts use.
    ''' </summary>
    Private Function FncUpdate_WLZ21_SONEKI_2_Hin_Bnr_Nm(ByRef PO_ErrMsg As String) As Integer
        Dim sSQLcmn As New System.Text.StringBuilder

        FncUpdate_WLZ21_SONEKI_2_Hin_Bnr_Nm = -255
        Try
            PO_ErrMsg = ""
            sSQLcmn.Length = 0
            sSQLcmn.AppendLine(" UPDATE WLZ21_SONEKI_2")
            sSQLcmn.AppendLine(" SET")
            sSQLcmn.AppendLine(" HIN_BNR_NM = ISNULL(M51.HIN_BNR_NM,'')")
            sSQLcmn.AppendLine(" FROM")
            sSQLcmn.AppendLine(" WLZ21_SONEKI_2 AS WLZ21")
            sSQLcmn.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS M51")
            sSQLcmn.AppendLine(" ON (WLZ21.KAISYA_CD = M51.KAISYA_CD AND")
            ' The category kind is read again from m_Joken. It matches the codes inserted earlier
            ' only while HinBnrNo stays the same between the calls.
            sSQLcmn.AppendLine(" M51.HIN_BNR_KBN = '" & m_Joken.HinBnrNo & "' AND")
            sSQLcmn.AppendLine(" M51.HIN_BNR_CD =WLZ21.HIN_BNR_CD)")
            sSQLcmn.AppendLine(" WHERE")
            ' Only TANID limits this update, so this terminal's rows for every company are
            ' rewritten.
            sSQLcmn.AppendLine(" WLZ21.TANID = '" & FK01.gstrTanmatu & "'")
            ' As in the inserts, a True result means failure, and the result stays -255.
            If FK01.gcnnMain.RunSql(sSQLcmn.ToString, 0) Then
                PO_ErrMsg = "商品損益ワーク商品分類名の更新に失敗しました。"
                GoTo SUB_EXIT
            End If
            FncUpdate_WLZ21_SONEKI_2_Hin_Bnr_Nm = 0

        Catch ex As Exception
            Dim MSG As String
            Dim ST As New StackTrace() ' 呼び出し元メソッド情報を含む
            Dim sf As StackFrame = ST.GetFrame(0) ' 先頭の呼び出し元情報を取得する
            MSG = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
            PO_ErrMsg = MSG
        End Try

SUB_EXIT:

    End Function
    ''' <summary>
    ''' Sets ZEN_ZAN_SUR_KEI on the WLZ21_SONEKI work table, not WLZ21_SONEKI_2. The value is the
    ''' summed R31_SOUKO_HIN quantity per company, product and warehouse, dated after each row's
    ''' ST_KAZN_YMD and up to and including KikanFrZen.
    ''' </summary>
    Private Function FncUpdate_WLZ21_SONEKI_ZenRui_Sur(ByRef PO_ErrMsg As String) As Integer
        Dim sSQLcmn As New System.Text.StringBuilder

        FncUpdate_WLZ21_SONEKI_ZenRui_Sur = -255
        Try
            PO_ErrMsg = ""

            '全累損益ワークの全累数量を更新する
            sSQLcmn.Length = 0
            sSQLcmn.AppendLine(" UPDATE WLZ21_SONEKI")
            sSQLcmn.AppendLine(" SET")
            sSQLcmn.AppendLine(" ZEN_ZAN_SUR_KEI")
            ' The subquery is tied to the row being updated. Its conditions fix company and
            ' product, so GROUP BY leaves at most one group and returns either one sum or no row.
            ' ISNULL turns the no-row case into 0. Example: R31 rows with SUR 10 and -3 in the
            ' window give 7; no rows give 0.
            sSQLcmn.AppendLine(" =ISNULL((")
            sSQLcmn.AppendLine(" SELECT")
            sSQLcmn.AppendLine(" SUM (R31.SUR) AS SUR")
            sSQLcmn.AppendLine(" FROM")
            sSQLcmn.AppendLine(" R31_SOUKO_HIN AS R31")
            sSQLcmn.AppendLine(" WHERE")
            sSQLcmn.AppendLine(" WLZ21_SONEKI.TANID = '" & FK01.gstrTanmatu & "' AND")
            sSQLcmn.AppendLine(" R31.KAISYA_CD ='" & FK01.gstrKaiCd & "' AND")
            sSQLcmn.AppendLine(" R31.KAISYA_CD = WLZ21_SONEKI.KAISYA_CD AND")
            sSQLcmn.AppendLine(" R31.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            sSQLcmn.AppendLine(" R31.SOUKO_CD = WLZ21_SONEKI.SOUKO_CD AND ")
            '「T_システム情報.残高計算方法」在庫計上日で処理した場合
            If FK01.gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then
                ' The lower bound is exclusive, so movements dated exactly on ST_KAZN_YMD are not
                ' counted; the KikanFrZen bound is inclusive.
                sSQLcmn.AppendLine(" R31.INOUT_YMD > WLZ21_SONEKI.ST_KAZN_YMD AND")
                sSQLcmn.AppendLine(" R31.INOUT_YMD <= '" & Replace(m_Joken.KikanFrZen, "'", "''") & "'")
            Else
                sSQLcmn.AppendLine(" R31.DEN_YMD > WLZ21_SONEKI.ST_KAZN_YMD AND")
                sSQLcmn.AppendLine(" R31.DEN_YMD <= '" & Replace(m_Joken.KikanFrZen, "'", "''") & "'")
            End If
            sSQLcmn.AppendLine(" GROUP BY R31.KAISYA_CD,R31.HIN_CD),0)")
            ' The rows to update are chosen through SQL parameters bound in the RunSql call. The
            ' subquery embeds the terminal and company values as literals instead.
            sSQLcmn.AppendLine(" WHERE WLZ21_SONEKI.TANID = @TANID AND WLZ21_SONEKI.KAISYA_CD = @KAISYA_CD")
            ' The @TANID and @KAISYA_CD parameters take gstrTanmatu and gstrKaiCd, named here
            ' without the FK01 prefix.
            If FK01.gcnnMain.RunSql(sSQLcmn.ToString, 0, New System.Data.SqlClient.SqlParameter("@TANID", gstrTanmatu), New System.Data.SqlClient.SqlParameter("@KAISYA_CD", gstrKaiCd)) Then
                PO_ErrMsg = "商品損益ワーク残高数量(計算用)の更新に失敗しました。"
                GoTo SUB_EXIT
            End If
            FncUpdate_WLZ21_SONEKI_ZenRui_Sur = 0

        Catch ex As Exception
            ' An exception, including one raised while building the SQL, leaves the result at
            ' -255, with the exception text and method name as the message.
            Dim MSG As String
            Dim ST As New StackTrace() ' 呼び出し元メソッド情報を含む
            Dim sf As StackFrame = ST.GetFrame(0) ' 先頭の呼び出し元情報を取得する
            MSG = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
            PO_ErrMsg = MSG
        End Try

SUB_EXIT:

    End Function

End Module

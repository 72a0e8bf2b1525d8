' Builds and runs the SQL that collects lot-level stock movement rows and lot balances for a
' ledger-style report. Every query is filtered by the module-level m_Joken criteria and by the
' company code gstrKaiCd. GetData clears the caller's DataSet, then calls eight read functions in
' a fixed order, and each one loads the result of one SELECT through gcnnMain.ExecuteAdapter.
' Those SELECTs share most of their column aliases, so purchase, sales, production and transfer
' rows can be handled together. GetZandaka works on its own: it joins two aggregate subqueries
' that SubMakeSql_Rui writes over R31_SOUKO_HIN, one covering rows up to KikanTo and one covering
' rows before KikanFr. Failures return -255 and put a message in PO_ErrMsg.
Imports System.Text

Module MDL_LZ14_001

    ''' <summary>
    ''' Shared search criteria for the module. Every query builder reads this field when it builds
    ''' its SQL text, so the caller must fill it before calling GetData, GetZandaka or any single
    ''' read. Changing it between two reads gives those reads different filters.
    ''' </summary>
    Public m_Joken As Joken

    ''' <summary>
    ''' Holds the user's report conditions. In every query the string members other than the period
    ''' are optional filters: a member adds its predicate only when it is not an empty string.
    ''' KikanFr and KikanTo are always placed in the date conditions.
    ''' </summary>
    Public Structure Joken
        ''' <summary>
        ''' Compared as text against the date columns, both with BETWEEN (inclusive at both ends)
        ''' and with &lt; or &lt;= in SubMakeSql_Rui. The range is only meaningful when these values
        ''' use the same text format as the stored date columns.
        ''' </summary>
        Dim KikanFr As String
        Dim KikanTo As String
        Dim SoukoCd As String
        Dim HinCd As String
        Dim LotNo As String
        ''' <summary>
        ''' Not compared to a warehouse column. It filters on SO.JIGYOU_CD through the warehouse
        ''' master joined in each query, so it selects every warehouse that belongs to the given
        ''' code.
        ''' </summary>
        Dim SokJigyouCd As String
        Dim HinKbn1 As String      '品区分１
        Dim HinKbn2 As String      '品区分２
        Dim HinKbn3 As String      '品区分３
        Dim HinKbn4 As String      '品区分４
        Dim HinKbn5 As String      '品区分５
        Dim Jogai_Hassei0 As Boolean
        Dim Jogai_StartZan0 As Boolean
        Dim Jogai_EndZan0 As Boolean
        Dim Jogai_All0 As Boolean
        ''' <summary>
        ''' Returns every filter to its unset state. Empty strings make each optional predicate skip
        ''' itself. The period strings are cleared as well, so they must be set again before any
        ''' query is built.
        ''' </summary>
        Public Sub Initialize()
            KikanFr = ""
            KikanTo = ""
            SoukoCd = ""
            HinCd = ""
            LotNo = ""
            SokJigyouCd = ""
            HinKbn1 = ""
            HinKbn2 = ""
            HinKbn3 = ""
            HinKbn4 = ""
            HinKbn5 = ""
            Jogai_Hassei0 = False
            Jogai_StartZan0 = False
            Jogai_EndZan0 = False
            Jogai_All0 = False
        End Sub
    End Structure

    ''' <summary>
    ''' Entry point for the movement rows. It returns 0 only when all eight reads succeed, and
    ''' otherwise returns -255 with PO_ErrMsg holding the message from whichever read failed first.
    ''' Rows from reads that already finished stay in PO_ds when a later read fails.
    ''' </summary>
    Public Function GetData(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_Sql As New StringBuilder
        ' The function result starts at -255. Each Exit Function below returns this value, and
        ' only the assignment after the last read changes it to 0.
        GetData = -255

        Try
            'エラー情報を初期化
            PO_ErrMsg = ""
            l_Sql.Length = 0

            ' The read functions below add their results to PO_ds and never clear it themselves.
            ' This is the only place where rows left over from an earlier call are removed.
            PO_ds.Tables.Clear()


            '****************************************　商品分析表読込　****************************************
            '商品分析表読み込み(仕入より)
            If ReadSir(PO_ds, PO_ErrMsg) < 0 Then
                Exit Function
            End If

            '商品分析表読み込み(売上より)
            If ReadUri(PO_ds, PO_ErrMsg) < 0 Then
                Exit Function
            End If

            '商品分析表読み込み(生産　完成品)
            If ReadPrd_Kansei(PO_ds, PO_ErrMsg) < 0 Then
                Exit Function
            End If

            '商品分析表読み込み(生産　部品)
            If ReadPrd_Buhin(PO_ds, PO_ErrMsg) < 0 Then
                Exit Function
            End If

            '商品分析表読み込み(入出庫　入庫)
            If ReadNsk_Nyuko(PO_ds, PO_ErrMsg) < 0 Then
                Exit Function
            End If

            '商品分析表読み込み(入出庫　出庫)
            If ReadNsk_Syukko(PO_ds, PO_ErrMsg) < 0 Then
                Exit Function
            End If

            '商品分析表読み込み(入出庫　経由入庫)
            If ReadNsk_KeiyuNyuko(PO_ds, PO_ErrMsg) < 0 Then
                Exit Function
            End If

            '商品分析表読み込み(入出庫　経由出庫)
            If ReadNsk_KeiyuSyukko(PO_ds, PO_ErrMsg) < 0 Then
                Exit Function
            End If

            ' Reached only when none of the eight reads returned a negative value.
            GetData = 0

        Catch ex As System.Exception
            ' Frame 0 of a StackTrace created here is this method, so the message ends with the
            ' module's type name and "GetData". An exception raised inside a read function that
            ' catches its own errors never reaches this handler.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Loads purchase lines as DATA_TYPE '1' with SORT_KEY 1. The purchased quantity goes to
    ''' IN_SUR, and OUT_SUR is the literal 0.0000. The SQL text is rebuilt on every call from
    ''' m_Joken, gstrKaiCd and gunyZAIKO_KJN.
    ''' </summary>
    Public Function ReadSir(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_Sql As New StringBuilder
        ReadSir = -255

        Try
            'エラー情報を初期化
            PO_ErrMsg = ""

            l_Sql.Length = 0
            l_Sql.AppendLine("SELECT")

            '1:商品分析表読み込み(仕入より)
            l_Sql.AppendLine(" 1 AS SORT_KEY,")                     'ソート順
            l_Sql.AppendLine(" '1' AS DATA_TYPE,")                  'データ区分
            l_Sql.AppendLine(" B.SOUKO_CD, ")                       '倉庫コード
            l_Sql.AppendLine(" B.HIN_CD, ")                         '品コード
            l_Sql.AppendLine(" '' AS HIN_KM, ")
            ' Chooses the date shown in YMD. When gunyZAIKO_KJN equals HaitYmd, HAIT_YMD is used
            ' unless it is an empty string, in which case DEN_YMD is used. The WHERE clause at the
            ' next branch makes the same choice, so the period test and the displayed date always
            ' use the same column.
            If gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then
                l_Sql.AppendLine(" (CASE H.HAIT_YMD WHEN '' THEN H.DEN_YMD ELSE H.HAIT_YMD END) AS YMD, ")
            Else
                l_Sql.AppendLine(" H.DEN_YMD AS YMD, ")
            End If

            l_Sql.AppendLine(" H.DATA_NO,")                         'データ№
            l_Sql.AppendLine(" H.DEN_NO,")                          '伝票番号
            l_Sql.AppendLine(" B.LINE_NO,")                         '行№
            l_Sql.AppendLine(" DN.DENKU_RM,")                       '伝区略称
            l_Sql.AppendLine(" SK.SIRSK_RM AS SAKI_NM,")            '仕入先略称
            ' Two prices are output. TANKA takes the line's HAIFU_TANKA and SIR_TANKA takes the
            ' line's own TANKA. The other reads fill TANKA from a plain TANKA column and leave
            ' SIR_TANKA Null, so only purchase rows carry both.
            l_Sql.AppendLine(" B.HAIFU_TANKA AS TANKA,")            '単価（配布用）
            l_Sql.AppendLine(" B.TANKA AS SIR_TANKA,")              '仕入単価
            ' Adds the line amount and the two HAIFU_KIN amounts. For example, 1000 + 50 + 20
            ' gives KIN 1070. Under SQL null rules, if any of the three is NULL the whole KIN is
            ' NULL.
            l_Sql.AppendLine(" B.KIN + B.HAIFU_KIN_KANZEI + B.HAIFU_KIN_SYOKEIHI AS KIN,")     '金額
            l_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")          'ロット連番
            l_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")          'ロット№
            l_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")
            l_Sql.AppendLine(" B.SUR AS IN_SUR,")                    '数量（入庫）
            l_Sql.AppendLine(" 0.0000 AS OUT_SUR,")                                  '数量（出庫）
            l_Sql.AppendLine(" B.BIKOU ")                           '備考

            l_Sql.AppendLine("FROM ")
            ' All the master joins below are inner joins except HNB1. A purchase line whose item,
            ' supplier, warehouse or DENKU_CD has no row for this company is therefore left out of
            ' the ledger.
            l_Sql.AppendLine(" D31_SIR_HD AS H ")

            '仕入データ明細１
            l_Sql.AppendLine(" INNER JOIN D32_SIR_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND" &
                             " B.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '品マスタ
            l_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND" &
                             " HN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")
            l_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            l_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")                                         ' '品分類１（1:品分類登録，2:品種登録）
            l_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")                               '品分類１コード
            l_Sql.AppendLine(" HNB1.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '仕入先マスタ
            l_Sql.AppendLine(" INNER JOIN M42_SIRSK AS SK ON " &
                             " SK.SIRSK_CD = H.SIRSK_CD AND" &
                             " SK.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = B.SOUKO_CD AND" &
                             " SO.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '伝区マスタ
            l_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")
            l_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND" &
                             " DN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '条件
            l_Sql.AppendLine("WHERE")
            ' Only lines with a nonzero lot serial are read. The other reads use the same test,
            ' and the balance query groups by LOT_RENBAN.
            l_Sql.AppendLine(" B.LOT_RENBAN <> 0 AND ")        '20140326追加
            ' The period test mirrors the YMD choice above. With HaitYmd, a header with an empty
            ' HAIT_YMD is tested on DEN_YMD, and any other header is tested on HAIT_YMD. Otherwise
            ' only DEN_YMD is tested.
            If gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then
                l_Sql.AppendLine(" ((H.HAIT_YMD = '' AND  (H.DEN_YMD  BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "')) OR (H.HAIT_YMD <> '' AND (H.HAIT_YMD BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "'))) AND ")
            Else
                l_Sql.AppendLine(" (H.DEN_YMD BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "') AND")
            End If

            ' Each optional predicate ends in AND, and the company-code test appended last closes
            ' the chain. The WHERE clause is therefore complete whichever filters are empty. A new
            ' filter must follow the same pattern and come before that last line.
            If m_Joken.SoukoCd <> "" Then l_Sql.AppendLine(" B.SOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            If m_Joken.SokJigyouCd <> "" Then l_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            If m_Joken.HinCd <> "" Then l_Sql.AppendLine(" B.HIN_CD = '" & Com06.Com06_ForSql(m_Joken.HinCd, False) & "' AND")
            If m_Joken.LotNo <> "" Then l_Sql.AppendLine(" B.LOT_NO = '" & Com06.Com06_ForSql(m_Joken.LotNo, False) & "' AND")
            If m_Joken.HinKbn1 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            If m_Joken.HinKbn2 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            If m_Joken.HinKbn3 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            If m_Joken.HinKbn4 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN4 = '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            If m_Joken.HinKbn5 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            ' The final predicate of the WHERE clause. It has no trailing AND, so it must stay
            ' last.
            l_Sql.AppendLine(" H.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            'データの読込み
            If gcnnMain.ExecuteAdapter(l_Sql.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "商品ロット別台帳データの読み込みに失敗しました（仕入）"
                Exit Function
            End If

            ReadSir = 0

        Catch ex As System.Exception
            ' As in GetData, the message ends with this method's name because frame 0 is the
            ' current method.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Loads sales lines as DATA_TYPE '5' with SORT_KEY 2. The sold quantity goes to OUT_SUR and
    ''' IN_SUR is Null. SAKI_NM comes from the customer master instead of the supplier master. The
    ''' joins and WHERE clause otherwise follow ReadSir.
    ''' </summary>
    Public Function ReadUri(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_Sql As New StringBuilder
        ReadUri = -255

        Try
            'エラー情報を初期化
            PO_ErrMsg = ""

            l_Sql.Length = 0
            l_Sql.AppendLine("SELECT")

            '2:商品分析表読み込み(売上より)
            l_Sql.AppendLine(" 2 AS SORT_KEY,")                     'ソート順
            l_Sql.AppendLine(" '5' AS DATA_TYPE,")                  'データ区分
            l_Sql.AppendLine(" B.SOUKO_CD, ")                       '倉庫コード
            l_Sql.AppendLine(" B.HIN_CD, ")                         '品コード
            l_Sql.AppendLine(" '' AS HIN_KM, ")
            ' Uses the same HAIT_YMD-or-DEN_YMD rule as the purchase read, and the period test
            ' below makes the same choice, so sales and purchase rows are dated the same way.
            If gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then
                l_Sql.AppendLine(" (CASE H.HAIT_YMD WHEN '' THEN H.DEN_YMD ELSE H.HAIT_YMD END) AS YMD, ")
            Else
                l_Sql.AppendLine(" H.DEN_YMD AS YMD, ")
            End If
            l_Sql.AppendLine(" H.DATA_NO,")                         'データ№
            l_Sql.AppendLine(" H.DEN_NO,")                          '伝票番号
            l_Sql.AppendLine(" B.LINE_NO,")                         '行№
            l_Sql.AppendLine(" DN.DENKU_RM,")                       '伝区略称
            l_Sql.AppendLine(" TK.TOKSK_RM AS SAKI_NM,")            '得意先略称
            l_Sql.AppendLine(" B.TANKA AS TANKA,")                  '単価
            l_Sql.AppendLine(" Null AS SIR_TANKA,")                 '仕入単価　常にブランク
            ' Only B.KIN is taken here. Unlike the purchase read, no allocated amounts are added.
            l_Sql.AppendLine(" B.KIN AS KIN,")                      '金額
            l_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")          'ロット連番
            l_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")          'ロット№
            l_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")
            l_Sql.AppendLine(" Null AS IN_SUR,")                   '数量（入庫）
            l_Sql.AppendLine(" B.SUR AS OUT_SUR,")                                   '数量（出庫）
            l_Sql.AppendLine(" B.BIKOU ")                           '備考

            l_Sql.AppendLine("FROM ")
            l_Sql.AppendLine(" D11_URI_HD AS H ")

            '売上データ明細１
            l_Sql.AppendLine(" INNER JOIN D12_URI_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND" &
                             " B.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '品マスタ
            l_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND" &
                             " HN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")
            l_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            l_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")                                         ' '品分類１（1:品分類登録，2:品種登録）
            l_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")                               '品分類１コード
            l_Sql.AppendLine(" HNB1.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '得意先マスタ
            l_Sql.AppendLine(" INNER JOIN M32_TOKSK AS TK ON " &
                             " TK.TOKSK_CD = H.TOKSK_CD AND" &
                             " TK.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = B.SOUKO_CD AND" &
                             " SO.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '伝区マスタ
            l_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")
            l_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND" &
                             " DN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '条件
            l_Sql.AppendLine("WHERE")
            ' Lots are required here as well, so sales lines without a lot serial never reach the
            ' ledger.
            l_Sql.AppendLine(" B.LOT_RENBAN <> 0 AND ")        '20140326追加
            If gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then
                l_Sql.AppendLine(" ((H.HAIT_YMD = '' AND  (H.DEN_YMD  BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "')) OR (H.HAIT_YMD <> '' AND (H.HAIT_YMD BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "'))) AND ")
            Else
                l_Sql.AppendLine(" (H.DEN_YMD BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "') AND")
            End If
            If m_Joken.SoukoCd <> "" Then l_Sql.AppendLine(" B.SOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            If m_Joken.SokJigyouCd <> "" Then l_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            If m_Joken.HinCd <> "" Then l_Sql.AppendLine(" B.HIN_CD = '" & Com06.Com06_ForSql(m_Joken.HinCd, False) & "' AND")
            If m_Joken.LotNo <> "" Then l_Sql.AppendLine(" B.LOT_NO = '" & Com06.Com06_ForSql(m_Joken.LotNo, False) & "' AND")
            If m_Joken.HinKbn1 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            If m_Joken.HinKbn2 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            If m_Joken.HinKbn3 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            If m_Joken.HinKbn4 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            If m_Joken.HinKbn5 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            l_Sql.AppendLine(" H.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            'データの読込み
            If gcnnMain.ExecuteAdapter(l_Sql.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "商品ロット別台帳データの読み込みに失敗しました（売上）"
                Exit Function
            End If

            ReadUri = 0

        Catch ex As System.Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Loads finished goods from the production header, one row per header, as DATA_TYPE 'A10' with
    ''' SORT_KEY 2. The produced quantity goes to IN_SUR. The dates come from END_YMD whatever
    ''' gunyZAIKO_KJN is set to.
    ''' </summary>
    Public Function ReadPrd_Kansei(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_Sql As New StringBuilder
        ReadPrd_Kansei = -255

        Try
            'エラー情報を初期化
            PO_ErrMsg = ""

            l_Sql.Length = 0
            l_Sql.AppendLine("SELECT")

            '3.1:商品分析表読み込み(生産　完成品)
            l_Sql.AppendLine(" 2 AS SORT_KEY,")                     'ソート順
            l_Sql.AppendLine(" 'A10' AS DATA_TYPE,")                'データ区分
            l_Sql.AppendLine(" H.SOUKO_CD, ")                       '倉庫コード
            ' The item reported is the header's KANSEIHIN_CD, so the item join and the HinCd
            ' filter below both use that column instead of a detail-line item code.
            l_Sql.AppendLine(" H.KANSEIHIN_CD AS HIN_CD, ")         '品コード
            l_Sql.AppendLine(" '' AS HIN_KM, ")
            l_Sql.AppendLine(" H.END_YMD AS YMD, ")         '年月日（ソート用）
            l_Sql.AppendLine(" H.DATA_NO,")                         'データ№
            l_Sql.AppendLine(" H.DEN_NO,")                          '伝票№
            ' The header has no line number, so the constant 1 keeps LINE_NO present and non-null,
            ' as in the other reads.
            l_Sql.AppendLine(" 1 AS LINE_NO,")                      '行№　常に１
            l_Sql.AppendLine(" DN.DENKU_RM,")                       '伝区略称
            ' No trading partner exists for production, so SAKI_NM shows the warehouse's short
            ' name.
            l_Sql.AppendLine(" SO.SOUKO_RM AS SAKI_NM,")            '倉庫略称
            l_Sql.AppendLine(" H.TANKA AS TANKA,")                  '単価
            l_Sql.AppendLine(" Null AS SIR_TANKA,")                 '仕入単価　常にブランク
            l_Sql.AppendLine(" H.KIN AS KIN,")                      '金額
            l_Sql.AppendLine(" H.LOT_RENBAN AS LOT_RENBAN,")         'ロット連番
            l_Sql.AppendLine(" H.LOT_NO AS LOT_NO,")         'ロット№
            l_Sql.AppendLine(" H.SELL_BY_YMD AS SELL_BY_YMD,")
            l_Sql.AppendLine(" H.SUR AS IN_SUR,")           '生産数量　入庫
            l_Sql.AppendLine(" Null AS OUT_SUR,")           '生産数量　出庫　常にブランク
            l_Sql.AppendLine(" Null AS ZAN_SUR,")              '在庫残数量
            l_Sql.AppendLine(" '' AS BIKOU ")                       '備考　常にブランク

            l_Sql.AppendLine("FROM ")
            l_Sql.AppendLine(" D61_PRD_HD AS H ")

            '品マスタ
            l_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = H.KANSEIHIN_CD AND" &
                             " HN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")
            l_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            l_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")                                         ' '品分類１（1:品分類登録，2:品種登録）
            l_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")                               '品分類１コード
            l_Sql.AppendLine(" HNB1.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = H.SOUKO_CD AND" &
                             " SO.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '伝区マスタ
            l_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
            ' The DENKU join uses the constant 'A10' instead of a column, and it has no ZAIK_FUGO
            ' test. If C06_DENKU has no 'A10' row for this company, the inner join returns no
            ' finished-goods rows at all.
            l_Sql.AppendLine(" DN.DENKU_CD = 'A10' AND" &
                             " DN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '条件
            l_Sql.AppendLine("WHERE")
            ' Only headers with PRD_STATE 2 appear here. The component read accepts every state
            ' from 1 up, so components can appear before their finished item does.
            l_Sql.AppendLine(" H.PRD_STATE = " & 2 & " AND ")   '完成品
            l_Sql.AppendLine(" H.LOT_RENBAN <> 0 AND ")
            ' The period is tested on END_YMD, the same column shown in YMD.
            l_Sql.AppendLine(" (H.END_YMD BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "') AND")
            If m_Joken.SoukoCd <> "" Then l_Sql.AppendLine(" H.SOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            If m_Joken.SokJigyouCd <> "" Then l_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            If m_Joken.HinCd <> "" Then l_Sql.AppendLine(" H.KANSEIHIN_CD = '" & Com06.Com06_ForSql(m_Joken.HinCd, False) & "' AND")
            If m_Joken.LotNo <> "" Then l_Sql.AppendLine(" H.LOT_NO = '" & Com06.Com06_ForSql(m_Joken.LotNo, False) & "' AND")
            If m_Joken.HinKbn1 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            If m_Joken.HinKbn2 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            If m_Joken.HinKbn3 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            If m_Joken.HinKbn4 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            If m_Joken.HinKbn5 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            l_Sql.AppendLine(" H.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            'データの読込み
            If gcnnMain.ExecuteAdapter(l_Sql.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "商品ロット別台帳データの読み込みに失敗しました（生産　完成品）"
                Exit Function
            End If

            ReadPrd_Kansei = 0

        Catch ex As System.Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Loads component lines from production details as DATA_TYPE 'A11' with SORT_KEY 2. Each
    ''' quantity goes to OUT_SUR. Component rows are dated by the header's START_YMD.
    ''' </summary>
    Public Function ReadPrd_Buhin(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_Sql As New StringBuilder
        ReadPrd_Buhin = -255

        Try
            'エラー情報を初期化
            PO_ErrMsg = ""

            l_Sql.Length = 0
            l_Sql.AppendLine("SELECT")

            '3-2:商品分析表読み込み(生産　部品)
            l_Sql.AppendLine(" 2 AS SORT_KEY,")                     'ソート順
            l_Sql.AppendLine(" 'A11' AS DATA_TYPE,")                'データ区分
            l_Sql.AppendLine(" B.SOUKO_CD, ")                       '倉庫コード
            l_Sql.AppendLine(" B.HIN_CD, ")                         '品コード
            l_Sql.AppendLine(" '' AS HIN_KM, ")
            ' The date is START_YMD, while finished goods use END_YMD. For example, an order that
            ' starts in one period and ends in the next shows its components in the first period
            ' and its finished item in the second.
            l_Sql.AppendLine(" H.START_YMD AS YMD, ")
            l_Sql.AppendLine(" H.DATA_NO,")                         'データ№
            l_Sql.AppendLine(" H.DEN_NO,")                          '伝票№
            l_Sql.AppendLine(" B.LINE_NO,")                           '行№
            l_Sql.AppendLine(" DN.DENKU_RM,")                       '伝区略称
            l_Sql.AppendLine(" SO.SOUKO_RM AS SAKI_NM,")            '倉庫略称
            l_Sql.AppendLine(" B.TANKA AS TANKA,")                  '単価
            l_Sql.AppendLine(" Null AS SIR_TANKA,")                 '仕入単価　常にブランク
            l_Sql.AppendLine(" B.KIN AS KIN,")                      '金額
            l_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")         'ロット連番
            l_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")         'ロット№
            l_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")
            l_Sql.AppendLine(" Null AS IN_SUR,")           '生産数量　入庫　完成品が入庫なのですべてNull
            l_Sql.AppendLine(" B.SUR AS OUT_SUR,")           '生産数量　出庫
            l_Sql.AppendLine(" Null AS ZAN_SUR,")              '在庫残数量
            l_Sql.AppendLine(" B.BIKOU ")                           '備考

            l_Sql.AppendLine("FROM ")
            l_Sql.AppendLine(" D61_PRD_HD AS H ")

            '生産データ明細２
            l_Sql.AppendLine(" INNER JOIN D62_PRD_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND" &
                             " B.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '品マスタ
            l_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND" &
                             " HN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")
            l_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            l_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")                                         ' '品分類１（1:品分類登録，2:品種登録）
            l_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")                               '品分類１コード
            l_Sql.AppendLine(" HNB1.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = B.SOUKO_CD AND" &
                             " SO.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '伝区マスタ
            l_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")
            ' Unlike the finished-goods read, the DENKU join uses each line's own DENKU_CD with
            ' the nonzero ZAIK_FUGO test, so component lines whose code is missing or zero-flagged
            ' are dropped.
            l_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND" &
                             " DN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '条件
            l_Sql.AppendLine("WHERE")
            ' PRD_STATE >= 1 includes state 2. For example, an order in state 1 gives component
            ' rows only, and once it reaches state 2 it also gives the finished row from
            ' ReadPrd_Kansei.
            l_Sql.AppendLine(" H.PRD_STATE >= " & 1 & " AND ") '部品
            l_Sql.AppendLine(" B.LOT_RENBAN <> 0 AND ")
            l_Sql.AppendLine(" (H.START_YMD BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "') AND")
            If m_Joken.SoukoCd <> "" Then l_Sql.AppendLine(" B.SOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            If m_Joken.SokJigyouCd <> "" Then l_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            If m_Joken.HinCd <> "" Then l_Sql.AppendLine(" B.HIN_CD = '" & Com06.Com06_ForSql(m_Joken.HinCd, False) & "' AND")
            If m_Joken.LotNo <> "" Then l_Sql.AppendLine(" B.LOT_NO = '" & Com06.Com06_ForSql(m_Joken.LotNo, False) & "' AND")
            If m_Joken.HinKbn1 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            If m_Joken.HinKbn2 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            If m_Joken.HinKbn3 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            If m_Joken.HinKbn4 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            If m_Joken.HinKbn5 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            l_Sql.AppendLine(" H.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            'データの読込み
            If gcnnMain.ExecuteAdapter(l_Sql.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "商品ロット別台帳データの読み込みに失敗しました（生産　部品）"
                Exit Function
            End If

            ReadPrd_Buhin = 0

        Catch ex As System.Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Loads transfer receipts, meaning DENKU codes 710 and 711, as DATA_TYPE '711' with SORT_KEY
    ''' 3. Each row is reported under the receiving warehouse NYUSOUKO_CD, dated IN_YMD, with the
    ''' quantity in IN_SUR.
    ''' </summary>
    Public Function ReadNsk_Nyuko(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_Sql As New StringBuilder
        ReadNsk_Nyuko = -255

        Try
            'エラー情報を初期化
            PO_ErrMsg = ""

            l_Sql.Length = 0
            l_Sql.AppendLine("SELECT")

            '4-1:商品分析表読み込み(入出庫　入庫)
            l_Sql.AppendLine(" 3 AS SORT_KEY,")                     'ソート順
            l_Sql.AppendLine(" '711' AS DATA_TYPE,")                  'データ区分
            ' The receiving warehouse is reported, and the warehouse filter below compares the
            ' same column, so a 710 transfer appears here only for the warehouse that received it.
            l_Sql.AppendLine(" H.NYUSOUKO_CD AS SOUKO_CD, ")                       '倉庫コード
            l_Sql.AppendLine(" B.HIN_CD, ")                         '品コード
            l_Sql.AppendLine(" '' AS HIN_KM, ")
            l_Sql.AppendLine(" H.IN_YMD AS YMD, ")
            l_Sql.AppendLine(" H.DATA_NO,")                         'データ№
            l_Sql.AppendLine(" H.DEN_NO,")                          '伝票№
            l_Sql.AppendLine(" B.LINE_NO,")                         '行№
            l_Sql.AppendLine(" DN.DENKU_RM,")                       '伝区略称
            '入庫（711）か、出庫倉庫名から入庫（710）か、場合分けで設定
            l_Sql.AppendLine(" (CASE B.DENKU_CD  WHEN '710' THEN '（' + IsNull(SO_SYU.SOUKO_RM, '') +'から入庫）'  ELSE '（入庫）' END) AS SAKI_NM, ")
            l_Sql.AppendLine(" B.TANKA AS TANKA,")                  '単価
            l_Sql.AppendLine(" Null AS SIR_TANKA,")                 '仕入単価　常にブランク
            l_Sql.AppendLine(" B.KIN AS KIN,")                      '金額
            l_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")         'ロット連番
            l_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")         'ロット№
            l_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")
            l_Sql.AppendLine(" B.SUR AS IN_SUR,")            '数量（入庫）
            l_Sql.AppendLine(" Null AS OUT_SUR, ")                      '数量（出庫）　常にブランク
            l_Sql.AppendLine(" Null AS ZAN_SUR,")              '在庫残数量
            l_Sql.AppendLine(" B.BIKOU ")                           '備考
            l_Sql.AppendLine("FROM ")
            l_Sql.AppendLine(" D41_NYUSYU_HD AS H ")

            '入出庫データ明細　入庫
            l_Sql.AppendLine(" INNER JOIN D42_NYUSYU_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND" &
                             " B.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '品マスタ
            l_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND" &
                             " HN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")
            l_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            l_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")                                         ' '品分類１（1:品分類登録，2:品種登録）
            l_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")                               '品分類１コード
            l_Sql.AppendLine(" HNB1.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = H.NYUSOUKO_CD AND" &
                             " SO.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_SYU ON " &
                             " SO_SYU.SOUKO_CD = H.SYUSOUKO_CD AND" &
                             " SO_SYU.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '伝区マスタ
            l_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")
            l_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND" &
                             " DN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '条件
            l_Sql.AppendLine("WHERE")
            '伝票区分710:経由　711:入庫　712:出庫
            l_Sql.AppendLine(" B.LOT_RENBAN <> 0 AND ")
            ' The parentheses keep the OR inside its own group. Without them, the trailing AND
            ' predicates would bind only to the 711 test, and 710 lines would skip the period and
            ' other filters.
            l_Sql.AppendLine(" (B.DENKU_CD= '710' OR ")
            l_Sql.AppendLine("  B.DENKU_CD= '711') AND ")

            ' The period is tested on IN_YMD, the same date shown in YMD.
            l_Sql.AppendLine(" (H.IN_YMD BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "') AND")
            If m_Joken.SoukoCd <> "" Then l_Sql.AppendLine(" H.NYUSOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            If m_Joken.SokJigyouCd <> "" Then l_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            If m_Joken.HinCd <> "" Then l_Sql.AppendLine(" B.HIN_CD = '" & Com06.Com06_ForSql(m_Joken.HinCd, False) & "' AND")
            If m_Joken.LotNo <> "" Then l_Sql.AppendLine(" B.LOT_NO = '" & Com06.Com06_ForSql(m_Joken.LotNo, False) & "' AND")
            If m_Joken.HinKbn1 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            If m_Joken.HinKbn2 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            If m_Joken.HinKbn3 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            If m_Joken.HinKbn4 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            If m_Joken.HinKbn5 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            l_Sql.AppendLine(" H.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            'データの読込み
            If gcnnMain.ExecuteAdapter(l_Sql.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "商品ロット別台帳データの読み込みに失敗しました（入出庫　入庫）"
                Exit Function
            End If

            ReadNsk_Nyuko = 0

        Catch ex As System.Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Loads issues, meaning DENKU codes 710, 712 and 713, as DATA_TYPE '712' with SORT_KEY 4. Each
    ''' row is reported under the issuing warehouse SYUSOUKO_CD, dated OUT_YMD, with the quantity in
    ''' OUT_SUR.
    ''' </summary>
    Public Function ReadNsk_Syukko(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_Sql As New StringBuilder
        ReadNsk_Syukko = -255

        Try
            'エラー情報を初期化
            PO_ErrMsg = ""

            l_Sql.Length = 0
            l_Sql.AppendLine("SELECT")

            '4-2:商品分析表読み込み(入出庫　出庫)
            l_Sql.AppendLine(" 4 AS SORT_KEY,")                     'ソート順
            l_Sql.AppendLine(" '712' AS DATA_TYPE,")                'データ区分
            l_Sql.AppendLine(" H.SYUSOUKO_CD AS SOUKO_CD, ")                       '倉庫コード
            l_Sql.AppendLine(" B.HIN_CD, ")                         '品コード
            l_Sql.AppendLine(" '' AS HIN_KM, ")
            l_Sql.AppendLine(" H.OUT_YMD AS YMD, ")
            l_Sql.AppendLine(" H.DATA_NO,")                         'データ№
            l_Sql.AppendLine(" H.DEN_NO,")                          '伝票№
            l_Sql.AppendLine(" B.LINE_NO,")                           '行№
            l_Sql.AppendLine(" DN.DENKU_RM,")                       '伝区略称
            ' The label depends on the code. A 710 line names the receiving warehouse from SO_NYU,
            ' a 712 line gets the plain issue label, and the ELSE branch applies only to 713, the
            ' one remaining code this WHERE admits. For example, moving 10 units from warehouse A
            ' to B with code 710 gives A an OUT_SUR of 10 here and B an IN_SUR of 10 in
            ' ReadNsk_Nyuko.
            l_Sql.AppendLine(" (CASE B.DENKU_CD  WHEN '710' THEN '（' + IsNull(SO_NYU.SOUKO_RM,'') +'へ出庫）'  WHEN '712' THEN '（出庫）'  ELSE '（棚卸差異）' END) AS SAKI_NM, ")
            l_Sql.AppendLine(" B.TANKA AS TANKA,")                  '単価
            l_Sql.AppendLine(" Null AS SIR_TANKA,")                 '仕入単価　常にブランク
            l_Sql.AppendLine(" B.KIN AS KIN,")                      '金額
            l_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")         'ロット連番
            l_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")         'ロット№
            l_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")
            l_Sql.AppendLine(" Null AS IN_SUR,")                 '数量（入庫）　常にブランク
            l_Sql.AppendLine(" B.SUR AS OUT_SUR, ")            '数量（出庫）
            l_Sql.AppendLine(" Null AS ZAN_SUR,")              '在庫残数量
            l_Sql.AppendLine(" B.BIKOU ")                           '備考
            l_Sql.AppendLine("FROM ")
            l_Sql.AppendLine(" D41_NYUSYU_HD AS H ")

            '入出庫データ明細　出庫
            l_Sql.AppendLine(" INNER JOIN D42_NYUSYU_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND" &
                             " B.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '品マスタ
            l_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND" &
                             " HN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")
            l_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            l_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")                                         ' '品分類１（1:品分類登録，2:品種登録）
            l_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")                               '品分類１コード
            l_Sql.AppendLine(" HNB1.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = H.SYUSOUKO_CD AND" &
                             " SO.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_NYU ON " &
                             " SO_NYU.SOUKO_CD = H.NYUSOUKO_CD AND" &
                             " SO_NYU.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '伝区マスタ
            l_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")
            l_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND" &
                             " DN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '条件
            l_Sql.AppendLine("WHERE")
            '伝票区分710:経由　711:入庫　712:出庫　713:棚卸差異
            l_Sql.AppendLine(" B.LOT_RENBAN <> 0 AND ")
            ' The grouped OR keeps all three codes under the period and optional filters that
            ' follow, the same as in the receipt read.
            l_Sql.AppendLine(" (B.DENKU_CD= '710' OR ")
            l_Sql.AppendLine("  B.DENKU_CD= '712' OR ")
            l_Sql.AppendLine("  B.DENKU_CD= '713') AND ")

            ' Issues are tested on OUT_YMD, while receipts are tested on IN_YMD. A 710 line whose
            ' two dates fall in different periods therefore shows its issue and its receipt in
            ' different reports.
            l_Sql.AppendLine(" (H.OUT_YMD BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "') AND")

            If m_Joken.SoukoCd <> "" Then l_Sql.AppendLine(" H.SYUSOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            If m_Joken.SokJigyouCd <> "" Then l_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            If m_Joken.HinCd <> "" Then l_Sql.AppendLine(" B.HIN_CD = '" & Com06.Com06_ForSql(m_Joken.HinCd, False) & "' AND")
            If m_Joken.LotNo <> "" Then l_Sql.AppendLine(" B.LOT_NO = '" & Com06.Com06_ForSql(m_Joken.LotNo, False) & "' AND")
            If m_Joken.HinKbn1 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            If m_Joken.HinKbn2 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            If m_Joken.HinKbn3 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            If m_Joken.HinKbn4 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            If m_Joken.HinKbn5 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            l_Sql.AppendLine(" H.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            'データの読込み
            If gcnnMain.ExecuteAdapter(l_Sql.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "商品ロット別台帳データの読み込みに失敗しました（入出庫　出庫）"
                Exit Function
            End If

            ReadNsk_Syukko = 0

        Catch ex As System.Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Reads only 710 lines whose IN_YMD and OUT_YMD differ. Each becomes a receipt row (DATA_TYPE
    ''' '711_KeiyuIn', SORT_KEY 4) under the header's IDOSOUKO_CD, and ReadNsk_KeiyuSyukko produces
    ''' the matching issue row.
    ''' </summary>
    Public Function ReadNsk_KeiyuNyuko(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_Sql As New StringBuilder
        ReadNsk_KeiyuNyuko = -255

        Try
            'エラー情報を初期化
            PO_ErrMsg = ""

            l_Sql.Length = 0
            l_Sql.AppendLine("SELECT")

            '4-2:商品分析表読み込み(入出庫　経由入庫)
            l_Sql.AppendLine(" 4 AS SORT_KEY,")                     'ソート順
            l_Sql.AppendLine(" '711_KeiyuIn' AS DATA_TYPE,")                'データ区分
            ' For a 710 transfer with different dates, this row books the receipt under
            ' IDOSOUKO_CD on OUT_YMD, when the goods leave the sender, and ReadNsk_KeiyuSyukko
            ' books the issue under the same warehouse on IN_YMD, as the stock ledger posts them.
            ' Over a span holding both dates the warehouse nets to zero.
            ' Example: 10 in and 10 out leaves no change.
            l_Sql.AppendLine(" H.IDOSOUKO_CD AS SOUKO_CD, ")                       '移動元＝倉庫（経由）
            l_Sql.AppendLine(" B.HIN_CD, ")                         '品コード
            l_Sql.AppendLine(" '' AS HIN_KM, ")
            l_Sql.AppendLine(" H.OUT_YMD AS YMD, ")
            l_Sql.AppendLine(" H.DATA_NO,")                         'データ№
            l_Sql.AppendLine(" H.DEN_NO,")                          '伝票№
            l_Sql.AppendLine(" B.LINE_NO,")                           '行№
            l_Sql.AppendLine(" DN.DENKU_RM,")                       '伝区略称
            ' SAKI_NM shows the issuing and receiving warehouse names joined by an arrow. IsNull
            ' on each name keeps the label from becoming NULL when a left-joined warehouse is
            ' missing.
            l_Sql.AppendLine(" '経由入(' + IsNull(SO_SYU.SOUKO_RM, '') + '→' + IsNull(SO_NYU.SOUKO_RM, '') +')' AS SAKI_NM, ")
            l_Sql.AppendLine(" B.TANKA AS TANKA,")                  '単価
            l_Sql.AppendLine(" Null AS SIR_TANKA,")                 '仕入単価　常にブランク
            l_Sql.AppendLine(" B.KIN AS KIN,")                      '金額
            l_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")         'ロット連番
            l_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")         'ロット№
            l_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")
            l_Sql.AppendLine(" B.SUR AS IN_SUR,")            '数量（入庫）
            l_Sql.AppendLine(" Null AS OUT_SUR, ")                      '数量（出庫）　常にブランク
            l_Sql.AppendLine(" Null AS ZAN_SUR,")              '在庫残数量
            l_Sql.AppendLine(" B.BIKOU ")                           '備考
            l_Sql.AppendLine("FROM ")
            l_Sql.AppendLine(" D41_NYUSYU_HD AS H ")

            '入出庫データ明細　経由入庫
            l_Sql.AppendLine(" INNER JOIN D42_NYUSYU_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND" &
                             " B.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '品マスタ
            l_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND" &
                             " HN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")
            l_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            l_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")                                         ' '品分類１（1:品分類登録，2:品種登録）
            l_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")                               '品分類１コード
            l_Sql.AppendLine(" HNB1.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = H.IDOSOUKO_CD AND" &
                             " SO.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_SYU ON " &
                             " SO_SYU.SOUKO_CD = H.SYUSOUKO_CD AND" &
                             " SO_SYU.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_NYU ON " &
                             " SO_NYU.SOUKO_CD = H.NYUSOUKO_CD AND" &
                             " SO_NYU.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '伝区マスタ
            l_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")
            l_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND" &
                             " DN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '条件
            l_Sql.AppendLine("WHERE")
            '伝票区分710:経由　711:入庫　712:出庫
            l_Sql.AppendLine(" B.LOT_RENBAN <> 0 AND ")
            ' SO_SYU and SO_NYU are left joins in this read, as in the issue counterpart, so a
            ' missing issuing or receiving warehouse only leaves its name blank in SAKI_NM.
            l_Sql.AppendLine(" B.DENKU_CD= '710' AND ")
            ' IN_YMD <> OUT_YMD is the only difference from a plain 710 selection. Lines with
            ' equal dates produce no via rows and appear only through the ordinary receipt and
            ' issue reads.
            l_Sql.AppendLine(" H.IN_YMD <> H.OUT_YMD AND ")     '入庫と出庫日が異なる経由明細はここで出力
            ' The period is tested on DEN_YMD while YMD shows OUT_YMD, so a row can carry a YMD
            ' outside KikanFr to KikanTo.
            l_Sql.AppendLine(" (H.DEN_YMD BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "') AND")
            ' The warehouse filter compares IDOSOUKO_CD, the warehouse the row is reported under.
            ' The business-site filter goes through SO, which is joined on IDOSOUKO_CD.
            If m_Joken.SoukoCd <> "" Then l_Sql.AppendLine(" H.IDOSOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            If m_Joken.SokJigyouCd <> "" Then l_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            If m_Joken.HinCd <> "" Then l_Sql.AppendLine(" B.HIN_CD = '" & Com06.Com06_ForSql(m_Joken.HinCd, False) & "' AND")
            If m_Joken.LotNo <> "" Then l_Sql.AppendLine(" B.LOT_NO = '" & Com06.Com06_ForSql(m_Joken.LotNo, False) & "' AND")
            If m_Joken.HinKbn1 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            If m_Joken.HinKbn2 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            If m_Joken.HinKbn3 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            If m_Joken.HinKbn4 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            If m_Joken.HinKbn5 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            l_Sql.AppendLine(" H.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            'データの読込み
            If gcnnMain.ExecuteAdapter(l_Sql.ToString, PO_ds, "") < 0 Then
                ' The message names the via-receipt source, so a failure here can be told apart
                ' from a failure of the via-issue read.
                PO_ErrMsg = "商品ロット別台帳データの読み込みに失敗しました（入出庫　経由倉庫に入庫）"
                Exit Function
            End If

            ReadNsk_KeiyuNyuko = 0

        Catch ex As System.Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' The issue side of the via pair. Its joins and WHERE clause are identical to
    ''' ReadNsk_KeiyuNyuko, so both reads select the same set of 710 lines. The quantity goes to
    ''' OUT_SUR instead of IN_SUR.
    ''' </summary>
    Public Function ReadNsk_KeiyuSyukko(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_Sql As New StringBuilder
        ReadNsk_KeiyuSyukko = -255

        Try
            'エラー情報を初期化
            PO_ErrMsg = ""

            l_Sql.Length = 0
            l_Sql.AppendLine("SELECT")

            '4-2:商品分析表読み込み(入出庫　経由出庫)
            l_Sql.AppendLine(" 4 AS SORT_KEY,")                     'ソート順
            l_Sql.AppendLine(" '712_KeiyuOut' AS DATA_TYPE,")                'データ区分
            ' This is the issue half of the same transfer, under the same IDOSOUKO_CD and dated
            ' IN_YMD. DATA_TYPE 712_KeiyuOut keeps it apart from plain 712 issues.
            l_Sql.AppendLine(" H.IDOSOUKO_CD AS SOUKO_CD, ")                       '移動元＝倉庫（経由）
            l_Sql.AppendLine(" B.HIN_CD, ")                         '品コード
            l_Sql.AppendLine(" '' AS HIN_KM, ")
            ' Dated IN_YMD, while the receipt half uses OUT_YMD. A report whose period covers only
            ' one of those dates still gets both rows, because the WHERE tests DEN_YMD.
            l_Sql.AppendLine(" H.IN_YMD AS YMD, ")
            l_Sql.AppendLine(" H.DATA_NO,")                         'データ№
            l_Sql.AppendLine(" H.DEN_NO,")                          '伝票№
            l_Sql.AppendLine(" B.LINE_NO,")                           '行№
            l_Sql.AppendLine(" DN.DENKU_RM,")                       '伝区略称
            ' Uses the same warehouse-name arrow as the receipt half, with a different prefix, so
            ' the two rows of one transfer line are labelled in parallel.
            l_Sql.AppendLine(" '経由出(' + IsNull(SO_SYU.SOUKO_RM, '') + '→' + IsNull(SO_NYU.SOUKO_RM, '') +')' AS SAKI_NM, ")
            l_Sql.AppendLine(" B.TANKA AS TANKA,")                  '単価
            l_Sql.AppendLine(" Null AS SIR_TANKA,")                 '仕入単価　常にブランク
            l_Sql.AppendLine(" B.KIN AS KIN,")                      '金額
            l_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")         'ロット連番
            l_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")         'ロット№
            l_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")
            l_Sql.AppendLine(" Null AS IN_SUR,")                 '数量（入庫）　常にブランク
            l_Sql.AppendLine(" B.SUR AS OUT_SUR, ")            '数量（出庫）
            l_Sql.AppendLine(" Null AS ZAN_SUR,")              '在庫残数量
            l_Sql.AppendLine(" B.BIKOU ")                           '備考
            l_Sql.AppendLine("FROM ")
            l_Sql.AppendLine(" D41_NYUSYU_HD AS H ")

            '入出庫データ明細　経由出庫
            l_Sql.AppendLine(" INNER JOIN D42_NYUSYU_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND" &
                             " B.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '品マスタ
            l_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND" &
                             " HN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")
            l_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            l_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")                                         ' '品分類１（1:品分類登録，2:品種登録）
            l_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")                               '品分類１コード
            l_Sql.AppendLine(" HNB1.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = H.IDOSOUKO_CD AND" &
                             " SO.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_NYU ON " &
                             " SO_NYU.SOUKO_CD = H.NYUSOUKO_CD AND" &
                             " SO_NYU.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '倉庫マスタ
            l_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_SYU ON " &
                             " SO_SYU.SOUKO_CD = H.SYUSOUKO_CD AND" &
                             " SO_SYU.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '伝区マスタ
            l_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")
            l_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND" &
                             " DN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '条件
            l_Sql.AppendLine("WHERE")
            '伝票区分710:経由　711:入庫　712:出庫
            l_Sql.AppendLine(" B.LOT_RENBAN <> 0 AND ")
            ' Must stay the same as the receipt read's conditions. If the two WHERE clauses drift
            ' apart, a transfer could show a via receipt without its matching via issue.
            l_Sql.AppendLine(" B.DENKU_CD= '710' AND ")
            l_Sql.AppendLine(" H.IN_YMD <> H.OUT_YMD AND ")     '入庫と出庫日が異なる経由明細はここで出力
            l_Sql.AppendLine(" (H.DEN_YMD BETWEEN '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "') AND")
            If m_Joken.SoukoCd <> "" Then l_Sql.AppendLine(" H.IDOSOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            If m_Joken.SokJigyouCd <> "" Then l_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            If m_Joken.HinCd <> "" Then l_Sql.AppendLine(" B.HIN_CD = '" & Com06.Com06_ForSql(m_Joken.HinCd, False) & "' AND")
            If m_Joken.LotNo <> "" Then l_Sql.AppendLine(" B.LOT_NO = '" & Com06.Com06_ForSql(m_Joken.LotNo, False) & "' AND")
            If m_Joken.HinKbn1 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            If m_Joken.HinKbn2 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            If m_Joken.HinKbn3 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            If m_Joken.HinKbn4 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            If m_Joken.HinKbn5 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            l_Sql.AppendLine(" H.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            'データの読込み
            If gcnnMain.ExecuteAdapter(l_Sql.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "商品ロット別台帳データの読み込みに失敗しました（入出庫　経由倉庫から出庫）"
                Exit Function
            End If

            ReadNsk_KeiyuSyukko = 0

        Catch ex As System.Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Returns one row per warehouse, item and lot, with START_ZAN_SUR as the sum of movements
    ''' before KikanFr and END_ZAN_SUR as the sum through KikanTo. For example, if a lot's RUI.SUR
    ''' totals 100 before KikanFr and 70 through KikanTo, the row shows 100 and 70.
    ''' </summary>
    Public Function GetZandaka(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim l_Sql As New StringBuilder
        GetZandaka = -255

        Try
            'エラー情報を初期化
            PO_ErrMsg = ""

            l_Sql.Length = 0
            l_Sql.AppendLine("SELECT ")
            l_Sql.AppendLine(" SUM_TO.SOUKO_CD, SUM_TO.HIN_CD, SUM_TO.LOT_RENBAN, SUM_TO.LOT_NO, ")
            l_Sql.AppendLine(" SUM_TO.LOT_IN_YMD, SUM_TO.SIRSK_CD, SUM_TO.SIRSK_NM1, SUM_TO.SIR_SUR,SUM_TO.SELL_BY_YMD,  ")
            l_Sql.AppendLine(" SO.SOUKO_RM, HN.HIN_NM, HN.HIN_RM, HN.HIN_NM2 AS KIKAKU, ")
            l_Sql.AppendLine(" SUM_TO.LOT_GENTANKA,")
            ' SUM_FROM is left-joined, so a lot with no rows before KikanFr still appears, and
            ' IsNull turns its missing start balance into 0.
            l_Sql.AppendLine(" IsNull(SUM_FROM.SUR,0) AS START_ZAN_SUR, ")
            l_Sql.AppendLine(" SUM_TO.SUR AS END_ZAN_SUR ")
            l_Sql.AppendLine("FROM")
            ' SUM_TO drives the result. A lot whose first row falls after KikanTo does not appear,
            ' and every lot found in SUM_FROM also appears in SUM_TO whenever KikanFr is not later
            ' than KikanTo, because the SUM_TO range covers the earlier one.
            l_Sql.AppendLine("(" & SubMakeSql_Rui(True) & ") AS SUM_TO ")

            ' The start balance is matched on warehouse, item and lot serial only. LOT_NO and the
            ' company code are not part of this join.
            l_Sql.AppendLine(" LEFT JOIN (" & SubMakeSql_Rui(False) & ") AS SUM_FROM ON " &
                             " SUM_FROM.SOUKO_CD = SUM_TO.SOUKO_CD AND " &
                             " SUM_FROM.HIN_CD = SUM_TO.HIN_CD AND " &
                             " SUM_FROM.LOT_RENBAN = SUM_TO.LOT_RENBAN ")

            ' Inner joins to the warehouse and item masters drop balance rows whose codes are not
            ' registered for this company.
            l_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = SUM_TO.SOUKO_CD AND" &
                             " SO.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            l_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = SUM_TO.HIN_CD AND" &
                             " HN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")
            l_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            l_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")                                         ' '品分類１（1:品分類登録，2:品種登録）
            l_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")                               '品分類１コード
            l_Sql.AppendLine(" HNB1.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            '条件
            l_Sql.AppendLine("WHERE")
            ' Warehouse, item and business-site filters are applied here to the outer query. The
            ' lot-number filter exists only inside SubMakeSql_Rui, and the HinKbn filters exist
            ' only here.
            If m_Joken.SoukoCd <> "" Then l_Sql.AppendLine(" SO.SOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            If m_Joken.SokJigyouCd <> "" Then l_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            If m_Joken.HinCd <> "" Then l_Sql.AppendLine(" HN.HIN_CD = '" & Com06.Com06_ForSql(m_Joken.HinCd, False) & "' AND")
            If m_Joken.HinKbn1 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            If m_Joken.HinKbn2 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            If m_Joken.HinKbn3 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            If m_Joken.HinKbn4 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            If m_Joken.HinKbn5 <> "" Then l_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            ' Closes the chain of trailing ANDs, as in the read functions.
            l_Sql.AppendLine(" SUM_TO.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")
            l_Sql.AppendLine("ORDER BY ")
            ' Rows are returned ordered by item, then warehouse, then lot number and lot serial.
            ' Whatever consumes this DataSet receives them in that order.
            l_Sql.AppendLine(" SUM_TO.HIN_CD, SUM_TO.SOUKO_CD, SUM_TO.LOT_NO, SUM_TO.LOT_RENBAN ")

            'データの読込み
            If gcnnMain.ExecuteAdapter(l_Sql.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "残高の取得に失敗しました"
                Exit Function
            End If

            GetZandaka = 0

        Catch ex As System.Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Only builds SQL text and runs nothing. GetZandaka wraps the text in parentheses and gives it
    ''' an alias. PI_GetTo True gives the cumulative totals through KikanTo, with the lot's
    ''' supplier, lot cost and purchased quantity. False gives the totals before KikanFr with the
    ''' grouping keys and sums only.
    ''' </summary>
    Public Function SubMakeSql_Rui(ByVal PI_GetTo As Boolean) As String

        Dim l_Sql As New StringBuilder

        l_Sql.Length = 0
        l_Sql.AppendLine(" SELECT ")
        l_Sql.AppendLine(" RUI.KAISYA_CD, ")
        l_Sql.AppendLine(" RUI.SOUKO_CD, ")
        l_Sql.AppendLine(" RUI.HIN_CD, ")
        l_Sql.AppendLine(" RUI.LOT_RENBAN, ")
        l_Sql.AppendLine(" RUI.LOT_NO, ")
        ' MAX gives one SELL_BY_YMD per group even when the rows of a lot carry different values.
        l_Sql.AppendLine(" MAX(RUI.SELL_BY_YMD) AS SELL_BY_YMD, ")
        If PI_GetTo = True Then
            l_Sql.AppendLine(" MAX(RUI.LOT_IN_YMD) AS LOT_IN_YMD, ")
            l_Sql.AppendLine(" IsNull(SH.SIRSK_CD, '') AS SIRSK_CD, ")
            ' When no purchase line or supplier name is linked through the left joins below, the
            ' fixed receipt label is shown in place of a supplier name.
            l_Sql.AppendLine(" (CASE WHEN IsNull(SK.SIRSK_NM1, '')='' THEN '入庫' ELSE IsNull(SK.SIRSK_NM1, '') END) AS SIRSK_NM1, ")
            l_Sql.AppendLine(" MAX(RUI.LOT_GENTANKA) AS LOT_GENTANKA,")
            ' The quantity of the linked purchase line, with 0 when the lot has no qualifying
            ' purchase line.
            l_Sql.AppendLine(" IsNull(SB.SUR, 0) AS SIR_SUR, ")
        End If
        l_Sql.AppendLine(" SUM(RUI.SUR) AS SUR, ")
        l_Sql.AppendLine(" SUM(RUI.JUR) AS JUR ")
        l_Sql.AppendLine("FROM")
        l_Sql.AppendLine(" R31_SOUKO_HIN AS RUI ")

        ' Only items with ZAIKO_YOUHI = 1 and LOT_FL = 1 are counted, so items outside those flags
        ' never get a balance row.
        l_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                         " HN.ZAIKO_YOUHI = " & 1 & " AND HN.LOT_FL = " & 1 & " AND " &
                         " HN.HIN_CD = RUI.HIN_CD AND " &
                         " HN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

        ' As in the read functions, R31 rows whose DENKU_CD maps to a zero ZAIK_FUGO, or to no
        ' DENKU row, are left out of the sums.
        l_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                         " DN.ZAIK_FUGO <> " & 0 & " AND ")
        l_Sql.AppendLine(" DN.DENKU_CD = RUI.DENKU_CD AND DN.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

        If PI_GetTo = True Then

            ' The purchase line is matched by lot serial and company only, so the supplier and
            ' SIR_SUR columns depend on which purchase lines share that LOT_RENBAN.
            l_Sql.AppendLine(" LEFT JOIN D32_SIR_BD AS SB ON ")
            '輸入がある先入先出では、入庫にならない差引により修正入
            l_Sql.AppendLine("   SB.DENKU_CD <> '111' AND ")
            ' Lines with codes 111, 121 and 131 can never supply supplier or purchased-quantity
            ' values for a lot.
            l_Sql.AppendLine("   SB.DENKU_CD <> '121' AND ")
            l_Sql.AppendLine("   SB.DENKU_CD <> '131' AND ")
            l_Sql.AppendLine("   SB.LOT_RENBAN  = RUI.LOT_RENBAN" & " And SB.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            ' The header, then the supplier, are reached through the previous left join. If any
            ' link is missing, every column after it becomes NULL, and the IsNull calls in the
            ' select then supply the defaults.
            l_Sql.AppendLine(" LEFT JOIN D31_SIR_HD AS SH ON " &
                             " SH.DATA_NO = SB.DATA_NO AND SH.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

            l_Sql.AppendLine(" LEFT JOIN M42_SIRSK AS SK ON " &
                             " SK.SIRSK_CD = SH.SIRSK_CD AND" &
                             " SK.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

        End If

        l_Sql.AppendLine("WHERE")
        ' Start totals use a strict < KikanFr and end totals use <= KikanTo. For example, a row
        ' dated exactly on KikanFr counts toward the end balance but not the start balance. The
        ' date column is DEN_YMD when gunyZAIKO_KJN is 0 and INOUT_YMD otherwise.
        If PI_GetTo = False Then
            '開始残
            If gunyZAIKO_KJN = 0 Then
                l_Sql.AppendLine("RUI.DEN_YMD < '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND ")
            Else
                l_Sql.AppendLine("RUI.INOUT_YMD < '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND ")
            End If
        Else
            If gunyZAIKO_KJN = 0 Then
                l_Sql.AppendLine("RUI.DEN_YMD <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND ")
            Else
                l_Sql.AppendLine("RUI.INOUT_YMD <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND ")
            End If
        End If
        ' These filters narrow the rows before grouping, and LotNo is applied only here. They end
        ' in AND so that the company-code test below closes the clause.
        If m_Joken.HinCd <> "" Then l_Sql.AppendLine(" RUI.HIN_CD = '" & Com06.Com06_ForSql(m_Joken.HinCd, False) & "' AND")
        If m_Joken.LotNo <> "" Then l_Sql.AppendLine(" RUI.LOT_NO = '" & Com06.Com06_ForSql(m_Joken.LotNo, False) & "' AND")
        If m_Joken.SoukoCd <> "" Then l_Sql.AppendLine(" RUI.SOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND ")
        l_Sql.AppendLine(" RUI.KAISYA_CD = '" & Com06.Com06_ForSql(gstrKaiCd, False) & "' ")

        If PI_GetTo = True Then
            ' SH.SIRSK_CD, SK.SIRSK_NM1 and SB.SUR are used in the select outside any aggregate,
            ' so they must be listed in GROUP BY. A lot with several distinct linked values for
            ' them yields one group per combination.
            l_Sql.AppendLine("GROUP BY RUI.KAISYA_CD, RUI.SOUKO_CD, RUI.HIN_CD, RUI.LOT_RENBAN, RUI.LOT_NO, SH.SIRSK_CD, SK.SIRSK_NM1, SB.SUR ")
        Else
            ' Without the purchase-side joins, each group is one company, warehouse, item, lot
            ' serial and lot number.
            l_Sql.AppendLine("GROUP BY RUI.KAISYA_CD, RUI.SOUKO_CD, RUI.HIN_CD, RUI.LOT_RENBAN, RUI.LOT_NO")
        End If

        ' Returns the text only. Its single SELECT has no ORDER BY, so it can be placed inside
        ' GetZandaka's FROM clause as a subquery.
        Return l_Sql.ToString

    End Function

End Module

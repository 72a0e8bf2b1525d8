' Builds and runs SQL Server queries for a stock ledger per warehouse and item, filtered by the
' conditions held in the shared MDL_LZ12_Main.m_Joken. GetData calls the Read* functions one after
' another. Each of them appends one kind of movement to the module-level m_ds: purchases, sales,
' finished goods in production, parts used in production and, optionally, stock transfers. All of
' them use the same column layout, and GetData then sorts the rows into a new table named AllData
' in the caller's DataSet. GetZandaka separately fills the caller's DataSet with the start and end
' balances for each warehouse and item, using the subqueries built by SubMakeSql_Rui. The
' functions that return Integer give 0 on success and -255 on failure, with the reason in
' PO_ErrMsg, and the first failure stops GetData's sequence.
Imports System.Text
Imports VB = Microsoft.VisualBasic  '2019/09/03 働き方改革

Module MDL_LZ12_001

#Region "構造体"

    ''' <summary>
    ''' Chooses the report order. Cd sorts by HIN_CD. Km makes every query read HIN_KM from the item
    ''' master and sort by it. In Cd mode each query still returns HIN_KM, as the constant '', so
    ''' the column layout is the same in both modes.
    ''' </summary>
    Public Enum HinNarabi
        Cd = 0      '品名順
        Km = 1      '商品略名称順
    End Enum

    ''' <summary>
    ''' The condition set that every query here reads through MDL_LZ12_Main.m_Joken. No function in
    ''' this module takes conditions as parameters, so the caller must fill that shared instance
    ''' before calling GetData or GetZandaka. A string field left as "" adds no condition at all. A
    ''' non-empty field adds an equality test or a range test to each WHERE clause.
    ''' </summary>
    Public Structure Joken
        Dim HinJun As HinNarabi                         '品名順
        Dim KikanFr As String                           '期間（自）
        Dim KikanTo As String                           '期間（至）
        Dim SoukoCd As String                           '倉庫
        ''' <summary>
        ''' HinCdFr and HinCdTo form an inclusive range on the item code, and either side may be
        ''' blank. For example, HinCdFr "A100" with HinCdTo "" adds only HIN_CD &gt;= 'A100', so
        ''' every code from A100 upward passes.
        ''' </summary>
        Dim HinCdFr As String                   '品名（自）
        Dim HinCdTo As String                   '品名（至）
        ''' <summary>
        ''' Read only by ReadUri. The value 0 makes a sales row take B.TANKA as its price. Any other
        ''' value takes B.GENTANKA, with tax removed when the header's TAX_PROC_FL is 2.
        ''' </summary>
        Dim UriTankaKbn As Integer              '売上データ取得単価区分
        Dim SokJigyouCd As String                       '倉庫事業所CD
        Dim HinKbn1 As String                           '品区分1
        Dim HinKbn2 As String                           '品区分2
        Dim HinKbn3 As String                           '品区分3
        Dim HinKbn4 As String                           '品区分4
        Dim HinKbn5 As String                           '品区分5
        ''' <summary>
        ''' When True, GetData also runs the four transfer queries (receipt, issue, and the
        ''' intermediate-warehouse receipt and issue). When False, the result holds only purchase,
        ''' sales and production rows.
        ''' </summary>
        Dim NskData As Boolean                          '入出庫データ出力するか
        Dim Jogai_Hassei0 As Boolean                    '発生金額ゼロは除外
        Dim Jogai_StartZan0 As Boolean                  '期首残高ゼロは除外
        Dim Jogai_EndZan0 As Boolean                    '期末金額ゼロは除外
        Dim Jogai_All0 As Boolean                       'すべてゼロは除外

        '----------------------------------------------------------------------
        'メンバ初期化
        '----------------------------------------------------------------------
        Public Sub Initialize()
            ' Defaults: order by item code and no warehouse, item, category or office filter.
            ' UriTankaKbn is 1, so sales use the GENTANKA branch of ReadUri. Transfer rows are
            ' included, and every exclusion flag is off. KikanFr and KikanTo start blank and must
            ' be set before a query runs, because every movement query puts them into a BETWEEN
            ' range.
            HinJun = HinNarabi.Cd   '品名順
            KikanFr = ""
            KikanTo = ""
            SoukoCd = ""
            HinCdFr = ""                            '2021/01/28 品名CD指定
            HinCdTo = ""                            '2021/01/28 品名CD指定
            UriTankaKbn = 1
            SokJigyouCd = ""                        '倉庫事業所CD
            HinKbn1 = ""
            HinKbn2 = ""                            '品区分2
            HinKbn3 = ""                            '品区分3
            HinKbn4 = ""                            '品区分4
            HinKbn5 = ""                            '品区分5
            NskData = True
            Jogai_Hassei0 = False
            Jogai_StartZan0 = False
            Jogai_EndZan0 = False
            Jogai_All0 = False

        End Sub
    End Structure
#End Region
    ''' <summary>
    ''' The working DataSet shared by GetData and every Read* function. GetData clears its tables
    ''' first, and each reader then adds its rows through ExecuteAdapter. Its contents stay after a
    ''' run, so calling a Read* function on its own, without GetData, adds rows to whatever the last
    ''' run left behind.
    ''' </summary>
    Private m_ds As New DataSet
    Public m_JokenSql As New System.Text.StringBuilder

#Region "関数"

    ''' <summary>
    ''' Produces the full movement list. It runs the readers in a fixed order, then copies
    ''' m_ds.Tables(0) in sorted order into a new table named AllData, which it adds to PO_ds. The
    ''' return value starts at -255 and becomes 0 only after the table has been added. Any early
    ''' exit or exception leaves -255, with PO_ErrMsg holding the reader's message or the exception
    ''' text.
    ''' </summary>
    Public Function GetData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Dim m_Sql As New StringBuilder

        GetData = -255

        Try

            PO_ErrMsg = ""
            m_Sql.Length = 0

            ' Clears the previous run's tables so that its rows cannot mix with this run's rows.
            ' Every reader below fills m_ds, and the sort step reads only its first table.
            m_ds.Tables.Clear()

            '仕入データ取得
            If ReadSir(PO_ErrMsg) < 0 Then
                ' Leaving here keeps GetData at -255. The failed reader has already written its
                ' own message into PO_ErrMsg, and the readers after it do not run. The same
                ' pattern applies to each reader call below.
                Exit Function
            End If

            '売上データ取得
            If ReadUri(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            '生産　完成品の入庫を取得
            If ReadPrd_Kansei(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            '生産　部品の出庫を取得
            If ReadPrd_Buhin(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            ' The four transfer readers run only when NskData is True. With it False, the list
            ' ends with the production rows, and the steps below work the same way on fewer rows.
            If MDL_LZ12_Main.m_Joken.NskData Then

                '入出庫　入庫データを取得
                If ReadNsk_Nyuko(PO_ErrMsg) < 0 Then
                    Exit Function
                End If

                '入出庫　出庫データを取得
                If ReadNsk_Syukko(PO_ErrMsg) < 0 Then
                    Exit Function
                End If

                '入出庫　経由入庫データを取得
                If ReadNsk_KeiyuNyuko(PO_ErrMsg) < 0 Then
                    Exit Function
                End If

                '入出庫　経由出庫データを取得
                If ReadNsk_KeiyuSyukko(PO_ErrMsg) < 0 Then
                    Exit Function
                End If

            End If

            'ﾃｰﾌﾞﾙ作成
            Dim dt As DataTable = m_ds.Tables(0).Clone
            ' The caller finds the movement list in PO_ds under this table name.
            dt.TableName = "AllData"
            ' Holds the rows in their sorted order. Select returns them in that order without
            ' changing m_ds.
            Dim theDR() As DataRow = Nothing
            ' Sort order: warehouse, then item (code or short name), then date. Within one date,
            ' SORT_KEY decides: purchases 1, sales and production 2, plain receipts 3, and issues
            ' and intermediate-warehouse rows 4. Slip and line numbers break ties. For example, a
            ' purchase and a sale of the same item in the same warehouse on the same day list with
            ' the purchase first, because 1 is lower than 2.
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                theDR = m_ds.Tables(0).Select("", "SOUKO_CD, HIN_CD, YMD, SORT_KEY, DEN_NO, LINE_NO")
            Else
                ' Same order as above, but with HIN_KM in place of HIN_CD. Only in this mode do
                ' the readers fill HIN_KM with the master's short name. In Cd mode every row
                ' carries '' there.
                theDR = m_ds.Tables(0).Select("", "SOUKO_CD, HIN_KM, YMD, SORT_KEY, DEN_NO, LINE_NO")
            End If
            ' ImportRow copies each row's values into dt, keeping the order that Select returned.
            ' A DataRow that already belongs to another table cannot be added directly to dt's
            ' Rows.
            For i As Integer = 0 To theDR.Length - 1
                dt.ImportRow(theDR(i))
            Next
            'DataSet格納必須
            PO_ds.Tables.Add(dt)

            ' Reached only if Tables.Add succeeded. If PO_ds already holds a table named AllData,
            ' the DataSet raises DuplicateNameException. That exception is caught below, and the
            ' function returns -255 with its message.
            GetData = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is the method running this Catch. The message therefore
            ' ends with this module's type name and this function's name, after the exception
            ' text. Every function in this module builds its error message this way.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
        End Try
    End Function

    ''' <summary>
    ''' Reads purchase lines (header D31 joined to body D32) as ledger rows with DATA_TYPE '1' and
    ''' SORT_KEY 1, and puts the quantity in SIR_SUR. It appends to m_ds and returns 0 on success.
    ''' It returns -255 on failure, with PO_ErrMsg set.
    ''' </summary>
    Public Function ReadSir(ByRef PO_ErrMsg As String) As Integer
        Dim m_Sql As New StringBuilder

        ReadSir = -255

        Try

            PO_ErrMsg = ""
            m_Sql.Length = 0

            m_Sql.AppendLine("SELECT")
            ' SORT_KEY is used only by GetData's sort to order different kinds of movement on the
            ' same date. Purchases take 1, so they come before all other movements of that day.
            m_Sql.AppendLine(" 1 AS SORT_KEY,")                         'ソートキー
            ' DATA_TYPE tags the source of each row in the combined table. The values used in this
            ' module are '1', '5', 'A10', 'A11', '711', '712', '711_KeiyuIn' and '712_KeiyuOut'.
            m_Sql.AppendLine(" '1' AS DATA_TYPE,")                      'データタイプ  '1:仕入
            m_Sql.AppendLine(" B.SOUKO_CD, ")                           '倉庫ｺｰﾄﾞ
            m_Sql.AppendLine(" B.HIN_CD, ")                             '品名ｺｰﾄﾞ
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                ' In code order HIN_KM is not needed for sorting, so a constant '' keeps the
                ' column without looking up the master.
                m_Sql.AppendLine(" '' AS HIN_KM, ")                     '略名称
            Else
                m_Sql.AppendLine(" IsNull(HN.HIN_KM, '') AS HIN_KM, ")  '略名称
            End If
            '伝票処理区分
            If FK01.gunyZAIKO_KJN = FkDef.genmZaikoKjn.HaitYmd Then
                ' When the stock basis is HaitYmd, the row is dated HAIT_YMD, and DEN_YMD is used
                ' only when HAIT_YMD is blank. The period test in the WHERE clause uses the same
                ' choice, so a row's YMD and the date that was filtered always agree.
                m_Sql.AppendLine(" (CASE H.HAIT_YMD WHEN '' THEN H.DEN_YMD ELSE H.HAIT_YMD END) AS YMD, ")        '伝票日付
            Else
                m_Sql.AppendLine(" H.DEN_YMD AS YMD, ")     '伝票日付
            End If
            m_Sql.AppendLine(" H.DATA_NO,")                             'データNo
            m_Sql.AppendLine(" H.DEN_NO,")                              '伝票No
            m_Sql.AppendLine(" B.LINE_NO,")                             'ラインNo
            m_Sql.AppendLine(" DN.DENKU_RM,")                           '伝区略称
            m_Sql.AppendLine(" SK.SIRSK_RM AS SAKI_NM,")                '取引先名
            ' Purchase rows take their price from HAIFU_TANKA, not from a TANKA column.
            m_Sql.AppendLine(" B.HAIFU_TANKA AS TANKA,")                '単価
            m_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")            '連番
            m_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")                    'ロット番号
            m_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")          '賞味期限
            ' Only one of the four movement quantity columns is filled in each reader, and the
            ' other three are Null. ZAN_SUR is Null in every reader here.
            m_Sql.AppendLine(" B.SUR AS SIR_SUR,")                      '数量(仕入)
            m_Sql.AppendLine(" Null AS URI_SUR,")                       '数量(売上)
            m_Sql.AppendLine(" Null AS NYU_SUR,")                       '数量(入庫)
            m_Sql.AppendLine(" Null AS SYU_SUR,")                       '数量(出庫)
            m_Sql.AppendLine(" Null AS ZAN_SUR,")                       '数量(残高)
            m_Sql.AppendLine(" (CASE WHEN B.JYU_NO <> '' THEN B.JYU_NO + '-' + RIGHT('000' + IsNull(CONVERT(VARCHAR(3), JB.LINE_NO), '') , 3) ELSE '' END) AS JYU_NO_LINE_NO, ") '受注No - ラインNo
            ' BIKOU is the last column and has no trailing comma, so the FROM clause can follow
            ' directly.
            m_Sql.AppendLine(" B.BIKOU ")                                      '備考

            m_Sql.AppendLine("FROM ")
            'ヘッダー
            m_Sql.AppendLine(" D31_SIR_HD AS H ")

            'ボディー
            m_Sql.AppendLine(" INNER JOIN D32_SIR_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND " &
                             "B.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '品名
            m_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND " &
                             "HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' A LEFT JOIN, so purchase lines without a linked order line are kept. By contrast,
            ' the INNER JOINs to the item, supplier, warehouse and slip-type masters drop any line
            ' whose code has no master row for this company.
            m_Sql.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON " &
                             "JB.JDATA_NO = B.JDATA_NO AND " &
                             "JB.JMEI_SEQ = B.JMEI_SEQ AND " &
                             "JB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '品名分類1
            m_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            m_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")
            m_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")
            m_Sql.AppendLine(" HNB1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '仕入先MT
            m_Sql.AppendLine(" INNER JOIN M42_SIRSK AS SK ON " &
                             " SK.SIRSK_CD = H.SIRSK_CD AND " &
                             "SK.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '倉庫マスタ
            m_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = B.SOUKO_CD AND " &
                             "SO.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '伝票区分
            m_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")    '在庫符号は0以外
            ' Together with the ZAIK_FUGO test above, this INNER JOIN drops every line whose slip
            ' type is missing from C06_DENKU or has stock sign 0. Such lines never reach the
            ' ledger. All readers except ReadPrd_Kansei apply the same rule.
            m_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND " &
                             "DN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' Each optional condition below ends with AND, and the company-code test that is
            ' always added closes the clause. That test must stay last, and any new condition must
            ' be added before it and end with AND.
            m_Sql.AppendLine("WHERE")

            '期間
            If FK01.gunyZAIKO_KJN = FkDef.genmZaikoKjn.HaitYmd Then
                ' HaitYmd basis: lines with a blank HAIT_YMD are matched on DEN_YMD, and all
                ' others on HAIT_YMD. BETWEEN includes both ends, so a slip dated exactly KikanFr
                ' or KikanTo is included. A slip whose HAIT_YMD is outside the period is excluded
                ' even if its DEN_YMD is inside it.
                m_Sql.AppendLine(" ((H.HAIT_YMD = '' AND  (H.DEN_YMD  BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "')) OR (H.HAIT_YMD <> '' AND (H.HAIT_YMD BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "'))) AND ")
            Else
                ' Any other stock basis matches on DEN_YMD only, inclusive at both ends.
                m_Sql.AppendLine(" (H.DEN_YMD BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "') AND")
            End If

            '倉庫
            If MDL_LZ12_Main.m_Joken.SoukoCd <> "" Then
                ' Filters on the warehouse of the body line, which is the SOUKO_CD the row
                ' reports.
                m_Sql.AppendLine(" B.SOUKO_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SoukoCd, False) & "' AND")
            End If

            '倉庫事業所
            If MDL_LZ12_Main.m_Joken.SokJigyouCd <> "" Then
                ' The office filter works through the warehouse master joined as SO. Only
                ' warehouses belonging to the chosen office pass.
                m_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SokJigyouCd, False) & "' AND")
            End If

            '品名FROM
            If MDL_LZ12_Main.m_Joken.HinCdFr <> "" Then
                ' Lower bound of the item-code range. It can be used without an upper bound.
                m_Sql.AppendLine(" B.HIN_CD >= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdFr, False) & "' AND")
            End If

            '品名TO
            If MDL_LZ12_Main.m_Joken.HinCdTo <> "" Then
                ' Upper bound of the item-code range. With both bounds set, both tests apply,
                ' which gives an inclusive range.
                m_Sql.AppendLine(" B.HIN_CD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdTo, False) & "' AND")
            End If

            '品区分1
            If MDL_LZ12_Main.m_Joken.HinKbn1 <> "" Then
                ' The five item categories are independent equality tests joined by AND. For
                ' example, setting HinKbn1 and HinKbn3 keeps only items that match both values,
                ' and the blank categories are ignored.
                m_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn1, False) & "' AND")
            End If

            '品区分2
            If MDL_LZ12_Main.m_Joken.HinKbn2 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn2, False) & "' AND")
            End If

            '品区分3
            If MDL_LZ12_Main.m_Joken.HinKbn3 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn3, False) & "' AND")
            End If

            '品区分4
            If MDL_LZ12_Main.m_Joken.HinKbn4 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN4 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn4, False) & "' AND")
            End If

            '品区分5
            If MDL_LZ12_Main.m_Joken.HinKbn5 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn5, False) & "' AND")
            End If

            '会社コード
            m_Sql.AppendLine(" H.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")


            'SQL文実行
            If FK01.gcnnMain.ExecuteAdapter(m_Sql.ToString, m_ds, "") < 0 Then
                ' A negative result from ExecuteAdapter leaves ReadSir at -255 with this fixed
                ' message. GetData then stops before the sales query.
                PO_ErrMsg = "商品台帳データの読み込みに失敗しました（仕入）"
                Exit Function
            End If

            ' Reached only after the rows have been added to m_ds.
            ReadSir = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
        End Try
    End Function

    ''' <summary>
    ''' Reads sales lines (header D11 joined to body D12) with DATA_TYPE '5' and SORT_KEY 2, and
    ''' puts the quantity in URI_SUR. Its joins, date choice and filters match ReadSir, except that
    ''' the partner name comes from the customer master M32_TOKSK.
    ''' </summary>
    Public Function ReadUri(ByRef PO_ErrMsg As String) As Integer
        Dim m_Sql As New StringBuilder

        ReadUri = -255

        Try

            PO_ErrMsg = ""
            m_Sql.Length = 0

            m_Sql.AppendLine("SELECT")
            ' SORT_KEY 2 is shared with both production readers. On one date these three kinds of
            ' row are therefore ordered only by DEN_NO and LINE_NO.
            m_Sql.AppendLine(" 2 AS SORT_KEY,")                         'ソートキー
            m_Sql.AppendLine(" '5' AS DATA_TYPE,")                      'データタイプ  '5:売上
            m_Sql.AppendLine(" B.SOUKO_CD, ")                           '倉庫ｺｰﾄﾞ
            m_Sql.AppendLine(" B.HIN_CD, ")                             '品名ｺｰﾄﾞ
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                m_Sql.AppendLine(" '' AS HIN_KM, ")                     '略名称
            Else
                m_Sql.AppendLine(" IsNull(HN.HIN_KM, '') AS HIN_KM, ")  '略名称
            End If
            '伝票処理区分
            If FK01.gunyZAIKO_KJN = FkDef.genmZaikoKjn.HaitYmd Then
                m_Sql.AppendLine(" (CASE H.HAIT_YMD WHEN '' THEN H.DEN_YMD ELSE H.HAIT_YMD END) AS YMD, ")        '伝票日付
            Else
                m_Sql.AppendLine(" H.DEN_YMD AS YMD, ")     '伝票日付
            End If
            m_Sql.AppendLine(" H.DATA_NO,")                             'データNo
            m_Sql.AppendLine(" H.DEN_NO,")                              '伝票No
            m_Sql.AppendLine(" B.LINE_NO,")                             'ラインNo
            m_Sql.AppendLine(" DN.DENKU_RM,")                           '伝区略称
            m_Sql.AppendLine(" TK.TOKSK_RM AS SAKI_NM,")                '取引先名
            ' Price choice. UriTankaKbn 0 takes the line's TANKA. Any other value, including the
            ' default 1, goes to the GENTANKA branch below.
            If MDL_LZ12_Main.m_Joken.UriTankaKbn = 0 Then             '0:原価単価
                m_Sql.AppendLine(" B.TANKA AS TANKA,")                  '単価
            Else
                ' When the header's TAX_PROC_FL is 2, tax is taken out of GENTANKA using the
                ' line's rate. For example, GENTANKA 110 at ZEIRIT 10 gives 110 * 100 / 110 = 100.
                ' For any other flag value GENTANKA is used unchanged.
                m_Sql.AppendLine(" CASE H.TAX_PROC_FL WHEN 2 THEN  ")
                m_Sql.AppendLine(" ( ( B.GENTANKA * 100) / (100 + B.ZEIRIT) ) ")        '標準 原価単価税抜き
                m_Sql.AppendLine(" ELSE B.GENTANKA END AS TANKA,")
            End If
            m_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")            '連番
            m_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")                    'ロット番号
            m_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")          '賞味期限
            m_Sql.AppendLine(" Null AS SIR_SUR,")                       '数量(仕入)
            ' The sales quantity goes in URI_SUR, and the other three movement columns are Null,
            ' matching the shared layout.
            m_Sql.AppendLine(" B.SUR AS URI_SUR,")                       '数量(売上)
            m_Sql.AppendLine(" Null AS NYU_SUR,")                       '数量(入庫)
            m_Sql.AppendLine(" Null AS SYU_SUR,")                       '数量(出庫)
            m_Sql.AppendLine(" Null AS ZAN_SUR,")                       '数量(残高)
            m_Sql.AppendLine(" (CASE WHEN B.JYU_NO <> '' THEN B.JYU_NO + '-' + RIGHT('000' + IsNull(CONVERT(VARCHAR(3), JB.LINE_NO), '') , 3) ELSE '' END) AS JYU_NO_LINE_NO, ") '受注No - ラインNo
            m_Sql.AppendLine(" B.BIKOU ")                                      '備考

            m_Sql.AppendLine("FROM ")
            'ヘッダー
            m_Sql.AppendLine(" D11_URI_HD AS H ")

            'ボディー
            m_Sql.AppendLine(" INNER JOIN D12_URI_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND " &
                             "B.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '品名
            m_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND " &
                             "HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' A LEFT JOIN, as in ReadSir, so sales lines without an order line keep a
            ' JYU_NO_LINE_NO ending in '-000' or blank.
            m_Sql.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON " &
                             "JB.JDATA_NO = B.JDATA_NO AND " &
                             "JB.JMEI_SEQ = B.JMEI_SEQ AND " &
                             "JB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '　品名分類1
            m_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            m_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")
            m_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")
            m_Sql.AppendLine(" HNB1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '取引先MT
            m_Sql.AppendLine(" INNER JOIN M32_TOKSK AS TK ON " &
                             " TK.TOKSK_CD = H.TOKSK_CD AND " &
                             "TK.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '倉庫マスタ
            m_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = B.SOUKO_CD AND " &
                             "SO.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '伝票区分
            m_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")    '在庫符号は0以外
            ' The same stock-sign rule as in the purchase query: a sales line whose slip type has
            ' ZAIK_FUGO 0 produces no row.
            m_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND " &
                             "DN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' The WHERE clause follows the same pattern as ReadSir: optional conditions end with
            ' AND, and the company-code test stays last.
            m_Sql.AppendLine("WHERE")

            '期間
            If FK01.gunyZAIKO_KJN = FkDef.genmZaikoKjn.HaitYmd Then
                ' The period test uses the same HaitYmd fallback as the YMD column above, so the
                ' two stay consistent.
                m_Sql.AppendLine(" ((H.HAIT_YMD = '' AND  (H.DEN_YMD  BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "')) OR (H.HAIT_YMD <> '' AND (H.HAIT_YMD BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "'))) AND ")
            Else
                m_Sql.AppendLine(" (H.DEN_YMD BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "') AND")
            End If

            '倉庫
            If MDL_LZ12_Main.m_Joken.SoukoCd <> "" Then
                ' The warehouse filter applies to the body line's warehouse, as in the purchase
                ' query.
                m_Sql.AppendLine(" B.SOUKO_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SoukoCd, False) & "' AND")
            End If

            '倉庫事業所
            If MDL_LZ12_Main.m_Joken.SokJigyouCd <> "" Then
                m_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SokJigyouCd, False) & "' AND")
            End If

            '品名FROM
            If MDL_LZ12_Main.m_Joken.HinCdFr <> "" Then
                m_Sql.AppendLine(" B.HIN_CD >= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdFr, False) & "' AND")
            End If

            '品名TO
            If MDL_LZ12_Main.m_Joken.HinCdTo <> "" Then
                m_Sql.AppendLine(" B.HIN_CD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdTo, False) & "' AND")
            End If

            '品区分1
            If MDL_LZ12_Main.m_Joken.HinKbn1 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn1, False) & "' AND")     '2019/10/11
            End If

            '品区分2
            If MDL_LZ12_Main.m_Joken.HinKbn2 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn2, False) & "' AND")     '2019/10/11
            End If

            '品区分3
            If MDL_LZ12_Main.m_Joken.HinKbn3 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn3, False) & "' AND")     '2019/10/11
            End If

            '品区分4
            If MDL_LZ12_Main.m_Joken.HinKbn4 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn4, False) & "' AND")     '2019/10/11
            End If

            '品区分5
            If MDL_LZ12_Main.m_Joken.HinKbn5 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn5, False) & "' AND")     '2019/10/11
            End If

            '会社コード
            m_Sql.AppendLine(" H.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            'SQL文実行
            If FK01.gcnnMain.ExecuteAdapter(m_Sql.ToString, m_ds, "") < 0 Then
                ' On failure the function keeps -255 and this message. The production and transfer
                ' readers are then skipped.
                PO_ErrMsg = "商品台帳データの読み込みに失敗しました（売上）"
                Exit Function
            End If

            ' Reached only after the sales rows have been added to m_ds.
            ReadUri = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
        End Try
    End Function

    ''' <summary>
    ''' Reads completed production orders as receipts of the finished item, with DATA_TYPE 'A10',
    ''' SORT_KEY 2 and the quantity in NYU_SUR. It reads only the header table D61, so each row
    ''' represents the order's finished item, not a body line.
    ''' </summary>
    Public Function ReadPrd_Kansei(ByRef PO_ErrMsg As String) As Integer
        Dim m_Sql As New StringBuilder

        ReadPrd_Kansei = -255

        Try

            PO_ErrMsg = ""
            m_Sql.Length = 0

            ' Unlike the purchase and sales queries, this one has no stock-basis choice. The row
            ' date is always END_YMD.
            m_Sql.AppendLine("SELECT")
            m_Sql.AppendLine(" 2 AS SORT_KEY,")                         'ソートキー
            ' 'A10' appears both here and in the slip-type join below, so the row's DENKU_RM is
            ' always the short name of slip type 'A10'.
            m_Sql.AppendLine(" 'A10' AS DATA_TYPE,")                    'データタイプ  'A10:生産（完成品入庫）
            ' The warehouse comes from the order header, which is also where the warehouse filter
            ' below applies.
            m_Sql.AppendLine(" H.SOUKO_CD, ")                           '倉庫ｺｰﾄﾞ
            ' The finished item code is reported as HIN_CD. The item-code filters below therefore
            ' test KANSEIHIN_CD, not a body column.
            m_Sql.AppendLine(" H.KANSEIHIN_CD AS HIN_CD, ")             '品名ｺｰﾄﾞ
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                m_Sql.AppendLine(" '' AS HIN_KM, ")                     '略名称
            Else
                m_Sql.AppendLine(" IsNull(HN.HIN_KM, '') AS HIN_KM, ")  '略名称
            End If
            ' Finished goods are dated by the order's END_YMD, while ReadPrd_Buhin dates parts by
            ' START_YMD.
            m_Sql.AppendLine(" H.END_YMD AS YMD, ")                     '伝票日付
            m_Sql.AppendLine(" H.DATA_NO,")                             'データNo
            m_Sql.AppendLine(" H.DEN_NO,")                              '伝票No
            ' There is no body line here, so LINE_NO is fixed at 1 to give the sort a value.
            m_Sql.AppendLine(" 1 AS LINE_NO,")                          'ラインNo
            m_Sql.AppendLine(" DN.DENKU_RM,")                           '伝区略称
            ' There is no trading partner for a production order, so the warehouse short name
            ' fills SAKI_NM.
            m_Sql.AppendLine(" SO.SOUKO_RM AS SAKI_NM,")                '取引先名
            m_Sql.AppendLine(" H.TANKA AS TANKA,")                      '単価
            m_Sql.AppendLine(" H.LOT_RENBAN AS LOT_RENBAN,")            '連番
            m_Sql.AppendLine(" H.LOT_NO AS LOT_NO,")                    'ロット番号
            m_Sql.AppendLine(" H.SELL_BY_YMD AS SELL_BY_YMD,")          '賞味期限
            m_Sql.AppendLine(" Null AS SIR_SUR,")                   '数量(仕入)
            m_Sql.AppendLine(" Null AS URI_SUR,")                       '数量(売上)
            m_Sql.AppendLine(" H.SUR AS NYU_SUR,")                      '数量(入庫)
            m_Sql.AppendLine(" Null AS SYU_SUR,")                       '数量(出庫)
            m_Sql.AppendLine(" Null AS ZAN_SUR,")                       '数量(残高)
            m_Sql.AppendLine(" (CASE WHEN H.JYU_NO <> '' THEN H.JYU_NO + '-' + RIGHT('000' + IsNull(CONVERT(VARCHAR(3), JB.LINE_NO), '') , 3) ELSE '' END) AS JYU_NO_LINE_NO, ") '受注No - ラインNo
            ' The header has no remarks column used here, so BIKOU is a constant '' to keep the
            ' shared layout.
            m_Sql.AppendLine(" '' AS BIKOU ")                          '備考

            m_Sql.AppendLine("FROM ")

            'ヘッダー
            m_Sql.AppendLine(" D61_PRD_HD AS H ")

            '品名
            m_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = H.KANSEIHIN_CD AND " &
                             "HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' The order link comes from the header's JDATA_NO and JMEI_SEQ, because this reader
            ' has no body table.
            m_Sql.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON " &
                             "JB.JDATA_NO = H.JDATA_NO AND " &
                             "JB.JMEI_SEQ = H.JMEI_SEQ AND " &
                             "JB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            m_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            m_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")
            m_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")
            m_Sql.AppendLine(" HNB1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '倉庫マスタ
            m_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = H.SOUKO_CD AND " &
                             "SO.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '伝票区分
            m_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
            ' The slip-type join matches the constant 'A10' instead of a column, and there is no
            ' ZAIK_FUGO test. If C06_DENKU has no 'A10' row for this company, the INNER JOIN
            ' returns no finished-goods rows at all.
            m_Sql.AppendLine(" DN.DENKU_CD = 'A10' AND " &
                             "DN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' Only orders whose PRD_STATE is exactly 2 (marked complete) are read, matched on
            ' END_YMD inside the period. An order that has been started but not finished produces
            ' no finished-goods row yet.
            m_Sql.AppendLine("WHERE")

            'ステータス
            m_Sql.AppendLine(" H.PRD_STATE = " & 2 & " AND ")     '完了

            '期間
            m_Sql.AppendLine(" (H.END_YMD BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "') AND")

            '倉庫
            If MDL_LZ12_Main.m_Joken.SoukoCd <> "" Then
                '2018/1/25 No.20
                '出力されない伝票があるとの報告で対応
                m_Sql.AppendLine(" H.SOUKO_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SoukoCd, False) & "' AND")
            End If

            '倉庫事業所
            If MDL_LZ12_Main.m_Joken.SokJigyouCd <> "" Then
                ' The office filter goes through the header warehouse joined as SO.
                m_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SokJigyouCd, False) & "' AND")
            End If

            '品名FROM
            If MDL_LZ12_Main.m_Joken.HinCdFr <> "" Then
                ' The item range applies to the finished item code, which is the code this reader
                ' reports.
                m_Sql.AppendLine(" H.KANSEIHIN_CD >= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdFr, False) & "' AND")
            End If

            '品名TO
            If MDL_LZ12_Main.m_Joken.HinCdTo <> "" Then
                m_Sql.AppendLine(" H.KANSEIHIN_CD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdTo, False) & "' AND")
            End If

            '品区分1
            If MDL_LZ12_Main.m_Joken.HinKbn1 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn1, False) & "' AND")     '2019/10/11
            End If

            '品区分2
            If MDL_LZ12_Main.m_Joken.HinKbn2 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn2, False) & "' AND")     '2019/10/11
            End If

            '品区分3
            If MDL_LZ12_Main.m_Joken.HinKbn3 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn3, False) & "' AND")     '2019/10/11
            End If

            '品区分4
            If MDL_LZ12_Main.m_Joken.HinKbn4 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn4, False) & "' AND")     '2019/10/11
            End If

            '品区分5
            If MDL_LZ12_Main.m_Joken.HinKbn5 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn5, False) & "' AND")     '2019/10/11
            End If

            '会社コード
            m_Sql.AppendLine(" H.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            'SQL文実行
            If FK01.gcnnMain.ExecuteAdapter(m_Sql.ToString, m_ds, "") < 0 Then
                ' On failure the function keeps -255 and this message, and GetData does not read
                ' parts or transfers.
                PO_ErrMsg = "商品台帳データの読み込みに失敗しました（生産　完成品）"
                Exit Function
            End If

            ReadPrd_Kansei = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
        End Try
    End Function

    ''' <summary>
    ''' Reads the parts lines of production orders (header D61 joined to body D62) as issues, with
    ''' DATA_TYPE 'A11', SORT_KEY 2 and the quantity in SYU_SUR. Each row takes its warehouse and
    ''' item from the body line.
    ''' </summary>
    Public Function ReadPrd_Buhin(ByRef PO_ErrMsg As String) As Integer
        Dim m_Sql As New StringBuilder

        ReadPrd_Buhin = -255

        Try

            PO_ErrMsg = ""
            m_Sql.Length = 0

            m_Sql.AppendLine("SELECT")
            ' SORT_KEY 2 is the same as for sales and finished goods, so on one date these are
            ' ordered by DEN_NO and LINE_NO.
            m_Sql.AppendLine(" 2 AS SORT_KEY,")                         'ソートキー
            ' 'A11' is only the row's tag. DENKU_RM comes from the body line's own slip type,
            ' which is joined below.
            m_Sql.AppendLine(" 'A11' AS DATA_TYPE,")                    'データタイプ  'A11:生産（部品出庫）
            m_Sql.AppendLine(" B.SOUKO_CD, ")                           '倉庫ｺｰﾄﾞ
            m_Sql.AppendLine(" B.HIN_CD, ")                             '品名ｺｰﾄﾞ
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                m_Sql.AppendLine(" '' AS HIN_KM, ")                     '略名称
            Else
                m_Sql.AppendLine(" IsNull(HN.HIN_KM, '') AS HIN_KM, ")  '略名称
            End If
            ' Parts are dated by the order's START_YMD, and the period filter below uses the same
            ' column.
            m_Sql.AppendLine(" H.START_YMD AS YMD, ")                   '伝票日付
            m_Sql.AppendLine(" H.DATA_NO,")                             'データNo
            m_Sql.AppendLine(" H.DEN_NO,")                              '伝票No
            m_Sql.AppendLine(" B.LINE_NO,")                             'ラインNo
            m_Sql.AppendLine(" DN.DENKU_RM,")                           '伝区略称
            ' As for finished goods, the warehouse short name fills SAKI_NM.
            m_Sql.AppendLine(" SO.SOUKO_RM AS SAKI_NM,")                '取引先名
            m_Sql.AppendLine(" B.TANKA AS TANKA,")                      '単価
            m_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")            '連番
            m_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")                    'ロット番号
            m_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")          '賞味期限
            m_Sql.AppendLine(" Null AS SIR_SUR,")                       '数量(仕入)
            m_Sql.AppendLine(" Null AS URI_SUR,")                       '数量(売上)
            m_Sql.AppendLine(" Null AS NYU_SUR,")                       '数量(入庫)
            ' The parts quantity is reported as an issue in SYU_SUR.
            m_Sql.AppendLine(" B.SUR AS SYU_SUR,")                      '数量(出庫)
            m_Sql.AppendLine(" Null AS ZAN_SUR,")                       '数量(残高)
            m_Sql.AppendLine(" (CASE WHEN B.JYU_NO <> '' THEN B.JYU_NO + '-' + RIGHT('000' + IsNull(CONVERT(VARCHAR(3), JB.LINE_NO), '') , 3) ELSE '' END) AS JYU_NO_LINE_NO, ") '受注No - ラインNo
            m_Sql.AppendLine(" B.BIKOU ")                               '備考

            m_Sql.AppendLine("FROM ")
            'ヘッダー
            m_Sql.AppendLine(" D61_PRD_HD AS H ")

            'ボディー
            m_Sql.AppendLine(" INNER JOIN D62_PRD_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND " &
                             "B.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '品名
            m_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND " &
                             "HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' The order link comes from the body line. Lines without a match keep the '-000' or
            ' blank form of JYU_NO_LINE_NO.
            m_Sql.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON " &
                             "JB.JDATA_NO = B.JDATA_NO AND " &
                             "JB.JMEI_SEQ = B.JMEI_SEQ AND " &
                             "JB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            m_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            m_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")
            m_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")
            m_Sql.AppendLine(" HNB1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '倉庫マスタ
            m_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = B.SOUKO_CD AND " &
                             "SO.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '伝票区分
            m_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")    '在庫符号は0以外
            ' The same stock-sign rule as the purchase query applies to each parts line's slip
            ' type.
            m_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND " &
                             "DN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' Parts lines are read from PRD_STATE 1 upward, while finished goods need state 2. For
            ' example, an order in state 1 shows its parts as issued but has no finished-goods
            ' receipt. Once it reaches state 2, both rows appear: the issue dated START_YMD and
            ' the receipt dated END_YMD.
            m_Sql.AppendLine("WHERE")

            'ステータス
            '2016/07/14
            m_Sql.AppendLine(" H.PRD_STATE >= " & 1 & " AND ")     '指示時には在庫が減る

            '期間
            m_Sql.AppendLine(" (H.START_YMD BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "') AND")

            '倉庫
            If MDL_LZ12_Main.m_Joken.SoukoCd <> "" Then
                ' The warehouse filter applies to the parts line's warehouse, which can differ
                ' from the header warehouse used for finished goods.
                m_Sql.AppendLine(" B.SOUKO_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SoukoCd, False) & "' AND")
            End If

            '倉庫事業所
            If MDL_LZ12_Main.m_Joken.SokJigyouCd <> "" Then
                m_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SokJigyouCd, False) & "' AND")
            End If

            '品名FROM
            If MDL_LZ12_Main.m_Joken.HinCdFr <> "" Then
                m_Sql.AppendLine(" B.HIN_CD >= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdFr, False) & "' AND")
            End If

            '品名TO
            If MDL_LZ12_Main.m_Joken.HinCdTo <> "" Then
                m_Sql.AppendLine(" B.HIN_CD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdTo, False) & "' AND")
            End If

            '品区分1
            If MDL_LZ12_Main.m_Joken.HinKbn1 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn1, False) & "' AND")     '2019/10/11
            End If

            '品区分2
            If MDL_LZ12_Main.m_Joken.HinKbn2 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn2, False) & "' AND")     '2019/10/11
            End If

            '品区分3
            If MDL_LZ12_Main.m_Joken.HinKbn3 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn3, False) & "' AND")     '2019/10/11
            End If

            '品区分4
            If MDL_LZ12_Main.m_Joken.HinKbn4 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn4, False) & "' AND")     '2019/10/11
            End If

            '品区分5
            If MDL_LZ12_Main.m_Joken.HinKbn5 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn5, False) & "' AND")     '2019/10/11
            End If

            '会社コード
            m_Sql.AppendLine(" H.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            'SQL文実行
            If FK01.gcnnMain.ExecuteAdapter(m_Sql.ToString, m_ds, "") < 0 Then
                ' On failure the function keeps -255 and this message, and the transfer readers
                ' are skipped.
                PO_ErrMsg = "商品台帳データの読み込みに失敗しました（生産　部品）"
                Exit Function
            End If

            ReadPrd_Buhin = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
        End Try
    End Function

    ''' <summary>
    ''' Reads transfer-slip lines of types 710 and 711 (header D41 joined to body D42) as receipts
    ''' into the receiving warehouse NYUSOUKO_CD, with DATA_TYPE '711', SORT_KEY 3, the quantity in
    ''' NYU_SUR and the date from IN_YMD.
    ''' </summary>
    Public Function ReadNsk_Nyuko(ByRef PO_ErrMsg As String) As Integer
        Dim m_Sql As New StringBuilder

        ReadNsk_Nyuko = -255

        Try

            PO_ErrMsg = ""
            m_Sql.Length = 0

            m_Sql.AppendLine("SELECT")
            ' SORT_KEY 3 puts plain receipts after purchases, sales and production on the same
            ' date, and before all issues.
            m_Sql.AppendLine(" 3 AS SORT_KEY,")                         'ソートキー
            ' The tag is '711' even for slip type 710, so receipts of both types share one
            ' DATA_TYPE.
            m_Sql.AppendLine(" '711' AS DATA_TYPE,")                    'データタイプ  '711:入庫
            ' The receiving warehouse is reported as SOUKO_CD, so a receipt appears under the
            ' warehouse that gained the stock.
            m_Sql.AppendLine(" H.NYUSOUKO_CD AS SOUKO_CD, ")            '倉庫ｺｰﾄﾞ
            m_Sql.AppendLine(" B.HIN_CD, ")                             '品名ｺｰﾄﾞ
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                m_Sql.AppendLine(" '' AS HIN_KM, ")                     '略名称
            Else
                m_Sql.AppendLine(" IsNull(HN.HIN_KM, '') AS HIN_KM, ")  '略名称
            End If

            ' Receipts are dated by IN_YMD, and the period filter below uses the same column.
            m_Sql.AppendLine(" H.IN_YMD AS YMD, ")                      '伝票日付
            m_Sql.AppendLine(" H.DATA_NO,")                             'データNo
            m_Sql.AppendLine(" H.DEN_NO,")                              '伝票No
            m_Sql.AppendLine(" B.LINE_NO,")                             'ラインNo
            m_Sql.AppendLine(" DN.DENKU_RM,")                           '伝区略称
            ' For a type 710 line, the label names the sending warehouse. For example, a move out
            ' of warehouse W1 shows '（W1から入庫）'. A type 711 line shows '（入庫）'. If the sending
            ' warehouse has no master row, the name part is blank.
            m_Sql.AppendLine(" (CASE B.DENKU_CD  WHEN '710' THEN '（' + IsNull(SO_SYU.SOUKO_RM, '') +'から入庫）'  ELSE '（入庫）' END) AS SAKI_NM, ")  '取引先名
            m_Sql.AppendLine(" B.TANKA AS TANKA,")                      '単価
            m_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")            '連番
            m_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")                    'ロット番号
            m_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")          '賞味期限
            m_Sql.AppendLine(" Null AS SIR_SUR,")                       '数量(仕入)
            m_Sql.AppendLine(" Null AS URI_SUR,")                       '数量(売上)
            m_Sql.AppendLine(" B.SUR AS NYU_SUR,")                      '数量(入庫)
            m_Sql.AppendLine(" Null AS SYU_SUR,")                       '数量(出庫)
            m_Sql.AppendLine(" Null AS ZAN_SUR,")                       '数量(残高)
            ' This reader has no order join, so JYU_NO_LINE_NO is always blank here.
            m_Sql.AppendLine(" '' AS JYU_NO_LINE_NO,")              '受注No - ラインNo
            m_Sql.AppendLine(" B.BIKOU ")                                      '備考

            m_Sql.AppendLine("FROM ")
            'ヘッダー
            m_Sql.AppendLine(" D41_NYUSYU_HD AS H ")

            'ボディー
            m_Sql.AppendLine(" INNER JOIN D42_NYUSYU_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND " &
                             "B.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '品名
            m_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND " &
                             "HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '　品名分類1
            m_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            m_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")
            m_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")
            m_Sql.AppendLine(" HNB1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '倉庫マスタ
            m_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = H.NYUSOUKO_CD AND " &
                             "SO.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' A LEFT JOIN, used only for the sending warehouse name in SAKI_NM. A receipt with no
            ' matching sending warehouse still produces a row.
            m_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_SYU ON " &
                             " SO_SYU.SOUKO_CD = H.SYUSOUKO_CD AND " &
                             "SO_SYU.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '伝票区分
            m_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")    '在庫符号は0以外
            m_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND " &
                             "DN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' The WHERE clause follows the same pattern as the other readers: optional conditions
            ' end with AND, and the company-code test stays last.
            m_Sql.AppendLine("WHERE")

            '伝票区分
            m_Sql.AppendLine(" (B.DENKU_CD= '710' OR ")
            ' Only slip types 710 and 711 count as receipts here. A type 710 line is also read by
            ' ReadNsk_Syukko as an issue from SYUSOUKO_CD. For example, moving 5 units from W1 to
            ' W2 gives W1 an issue of 5 and W2 a receipt of 5.
            m_Sql.AppendLine("  B.DENKU_CD= '711') AND ")

            '期間
            m_Sql.AppendLine(" (H.IN_YMD BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "') AND")

            '倉庫
            If MDL_LZ12_Main.m_Joken.SoukoCd <> "" Then
                ' The warehouse filter tests the receiving warehouse, so with SoukoCd set only
                ' receipts into that warehouse appear.
                m_Sql.AppendLine(" H.NYUSOUKO_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SoukoCd, False) & "' AND")
            End If

            '倉庫事業所
            If MDL_LZ12_Main.m_Joken.SokJigyouCd <> "" Then
                m_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SokJigyouCd, False) & "' AND")
            End If

            '品名FROM
            If MDL_LZ12_Main.m_Joken.HinCdFr <> "" Then
                m_Sql.AppendLine(" B.HIN_CD >= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdFr, False) & "' AND")
            End If

            '品名TO
            If MDL_LZ12_Main.m_Joken.HinCdTo <> "" Then
                m_Sql.AppendLine(" B.HIN_CD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdTo, False) & "' AND")
            End If

            '品区分1
            If MDL_LZ12_Main.m_Joken.HinKbn1 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn1, False) & "' AND")     '2019/10/11
            End If

            '品区分2
            If MDL_LZ12_Main.m_Joken.HinKbn2 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn2, False) & "' AND")     '2019/10/11
            End If

            '品区分3
            If MDL_LZ12_Main.m_Joken.HinKbn3 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn3, False) & "' AND")     '2019/10/11
            End If

            '品区分4
            If MDL_LZ12_Main.m_Joken.HinKbn4 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn4, False) & "' AND")     '2019/10/11
            End If

            '品区分5
            If MDL_LZ12_Main.m_Joken.HinKbn5 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn5, False) & "' AND")     '2019/10/11
            End If

            '会社コード
            m_Sql.AppendLine(" H.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            'SQL文実行
            If FK01.gcnnMain.ExecuteAdapter(m_Sql.ToString, m_ds, "") < 0 Then
                PO_ErrMsg = "商品台帳データの読み込みに失敗しました（入出庫　入庫）"
                Exit Function
            End If

            ReadNsk_Nyuko = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
        End Try
    End Function

    ''' <summary>
    ''' Reads transfer-slip lines of types 710, 712 and 713 as issues from the sending warehouse
    ''' SYUSOUKO_CD, with DATA_TYPE '712', SORT_KEY 4, the quantity in SYU_SUR and the date from
    ''' OUT_YMD.
    ''' </summary>
    Public Function ReadNsk_Syukko(ByRef PO_ErrMsg As String) As Integer
        Dim m_Sql As New StringBuilder

        ReadNsk_Syukko = -255

        Try

            PO_ErrMsg = ""
            m_Sql.Length = 0

            m_Sql.AppendLine("SELECT")
            ' SORT_KEY 4 puts issues after every receipt on the same date. The
            ' intermediate-warehouse rows share this key.
            m_Sql.AppendLine(" 4 AS SORT_KEY,")                         'ソートキー
            ' All three slip types carry the tag '712'. They can be told apart by DENKU_RM and
            ' SAKI_NM.
            m_Sql.AppendLine(" '712' AS DATA_TYPE,")                    'データタイプ  '712:出庫
            ' The sending warehouse is reported as SOUKO_CD, so the issue appears under the
            ' warehouse that lost the stock.
            m_Sql.AppendLine(" H.SYUSOUKO_CD AS SOUKO_CD, ")            '倉庫ｺｰﾄﾞ
            m_Sql.AppendLine(" B.HIN_CD, ")                             '品名ｺｰﾄﾞ
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                m_Sql.AppendLine(" '' AS HIN_KM, ")                     '略名称
            Else
                m_Sql.AppendLine(" IsNull(HN.HIN_KM, '') AS HIN_KM, ")  '略名称
            End If

            ' Issues are dated by OUT_YMD, and the period filter below uses the same column.
            m_Sql.AppendLine(" H.OUT_YMD AS YMD, ")                      '伝票日付
            m_Sql.AppendLine(" H.DATA_NO,")                             'データNo
            m_Sql.AppendLine(" H.DEN_NO,")                              '伝票No
            m_Sql.AppendLine(" B.LINE_NO,")                             'ラインNo
            m_Sql.AppendLine(" DN.DENKU_RM,")                           '伝区略称
            ' Label by slip type: 710 names the receiving warehouse, for example '（W2へ出庫）', and
            ' 712 shows '（出庫）'. The ELSE label is reached only by 713, because the WHERE clause
            ' below admits only these three types.
            m_Sql.AppendLine(" (CASE B.DENKU_CD  WHEN '710' THEN '（' + IsNull(SO_NYU.SOUKO_RM,'') +'へ出庫）'  WHEN '712' THEN '（出庫）'  ELSE '（棚卸差異）' END) AS SAKI_NM, ")  '取引先名
            m_Sql.AppendLine(" B.TANKA AS TANKA,")                      '単価
            m_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")            '連番
            m_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")                    'ロット番号
            m_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")          '賞味期限
            m_Sql.AppendLine(" Null AS SIR_SUR,")                       '数量(仕入)
            m_Sql.AppendLine(" Null AS URI_SUR,")                       '数量(売上)
            m_Sql.AppendLine(" Null AS NYU_SUR,")                       '数量(入庫)
            ' Issues go in SYU_SUR, as the parts issues do.
            m_Sql.AppendLine(" B.SUR AS SYU_SUR, ")                     '数量(出庫)
            m_Sql.AppendLine(" Null AS ZAN_SUR,")                       '数量(残高)
            m_Sql.AppendLine(" (CASE WHEN B.JYU_NO <> '' THEN B.JYU_NO + '-' + RIGHT('000' + IsNull(CONVERT(VARCHAR(3), JB.LINE_NO), '') , 3) ELSE '' END) AS JYU_NO_LINE_NO, ") '受注No - ラインNo
            m_Sql.AppendLine(" B.BIKOU ")                                      '備考

            m_Sql.AppendLine("FROM ")
            'ヘッダー
            m_Sql.AppendLine(" D41_NYUSYU_HD AS H ")

            'ボディー
            m_Sql.AppendLine(" INNER JOIN D42_NYUSYU_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND " &
                             "B.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '品名
            m_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND " &
                             "HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            m_Sql.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON " &
                             "JB.JDATA_NO = B.JDATA_NO AND " &
                             "JB.JMEI_SEQ = B.JMEI_SEQ AND " &
                             "JB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '　品名分類1
            m_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            m_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")
            m_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")
            m_Sql.AppendLine(" HNB1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '倉庫マスタ
            m_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = H.SYUSOUKO_CD AND " &
                             "SO.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' A LEFT JOIN, used only for the receiving warehouse name in the 710 label.
            m_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_NYU ON " &
                             " SO_NYU.SOUKO_CD = H.NYUSOUKO_CD AND " &
                             "SO_NYU.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")


            '伝票区分
            m_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")    '在庫符号は0以外
            m_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND " &
                             "DN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' The WHERE clause follows the same pattern as the other readers: optional conditions
            ' end with AND, and the company-code test stays last.
            m_Sql.AppendLine("WHERE")

            '伝票区分
            m_Sql.AppendLine(" (B.DENKU_CD= '710' OR ")
            ' Slip type 710 appears both here and in ReadNsk_Nyuko, once for each side of the
            ' move. Types 712 and 713 appear only as issues.
            m_Sql.AppendLine("  B.DENKU_CD= '712' OR ")
            ' Type 713 lines are labelled '（棚卸差異）' in SAKI_NM.
            m_Sql.AppendLine("  B.DENKU_CD= '713') AND ")

            '期間
            m_Sql.AppendLine(" (H.OUT_YMD BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "') AND")

            '倉庫
            If MDL_LZ12_Main.m_Joken.SoukoCd <> "" Then
                ' The warehouse filter tests the sending warehouse.
                m_Sql.AppendLine(" H.SYUSOUKO_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SoukoCd, False) & "' AND")
            End If

            '倉庫事業所
            If MDL_LZ12_Main.m_Joken.SokJigyouCd <> "" Then
                m_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SokJigyouCd, False) & "' AND")
            End If

            '品名FROM
            If MDL_LZ12_Main.m_Joken.HinCdFr <> "" Then
                m_Sql.AppendLine(" B.HIN_CD >= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdFr, False) & "' AND")
            End If

            '品名TO
            If MDL_LZ12_Main.m_Joken.HinCdTo <> "" Then
                m_Sql.AppendLine(" B.HIN_CD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdTo, False) & "' AND")
            End If

            '品区分1
            If MDL_LZ12_Main.m_Joken.HinKbn1 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn1, False) & "' AND")     '2019/10/11
            End If

            '品区分2
            If MDL_LZ12_Main.m_Joken.HinKbn2 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn2, False) & "' AND")     '2019/10/11
            End If

            '品区分3
            If MDL_LZ12_Main.m_Joken.HinKbn3 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn3, False) & "' AND")     '2019/10/11
            End If

            '品区分4
            If MDL_LZ12_Main.m_Joken.HinKbn4 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn4, False) & "' AND")     '2019/10/11
            End If

            '品区分5
            If MDL_LZ12_Main.m_Joken.HinKbn5 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn5, False) & "' AND")     '2019/10/11
            End If

            '会社コード
            m_Sql.AppendLine(" H.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            'SQL文実行
            If FK01.gcnnMain.ExecuteAdapter(m_Sql.ToString, m_ds, "") < 0 Then
                PO_ErrMsg = "商品台帳データの読み込みに失敗しました（入出庫　出庫）"
                Exit Function
            End If

            ReadNsk_Syukko = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
        End Try
    End Function

    ''' <summary>
    ''' Reads type 710 transfers that go through an intermediate warehouse IDOSOUKO_CD and leave and
    ''' arrive on different days. It adds a receipt row for the intermediate warehouse, with
    ''' DATA_TYPE '711_KeiyuIn', SORT_KEY 4 and the quantity in NYU_SUR, dated by the day the goods
    ''' left.
    ''' </summary>
    Public Function ReadNsk_KeiyuNyuko(ByRef PO_ErrMsg As String) As Integer
        Dim m_Sql As New StringBuilder

        ReadNsk_KeiyuNyuko = -255

        Try

            PO_ErrMsg = ""
            m_Sql.Length = 0

            m_Sql.AppendLine("SELECT")
            ' SORT_KEY 4 is the same as for issues, so on one date this receipt is ordered among
            ' issues by DEN_NO and LINE_NO.
            m_Sql.AppendLine(" 4 AS SORT_KEY,")                         'ソートキー
            ' The tag separates this intermediate receipt from a normal receipt of the same slip,
            ' which ReadNsk_Nyuko tags '711'.
            m_Sql.AppendLine(" '711_KeiyuIn' AS DATA_TYPE,")                    'データタイプ  '711_KeiyuIn:経由入庫
            ' The row belongs to the intermediate warehouse, not to the sending or receiving one.
            m_Sql.AppendLine(" H.IDOSOUKO_CD AS SOUKO_CD, ")            '倉庫ｺｰﾄﾞ
            m_Sql.AppendLine(" B.HIN_CD, ")                             '品名ｺｰﾄﾞ
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                m_Sql.AppendLine(" '' AS HIN_KM, ")                     '略名称
            Else
                m_Sql.AppendLine(" IsNull(HN.HIN_KM, '') AS HIN_KM, ")  '略名称
            End If

            ' The intermediate warehouse receives the goods on the day they leave the sender
            ' (OUT_YMD). ReadNsk_KeiyuSyukko issues them from there on IN_YMD.
            m_Sql.AppendLine(" H.OUT_YMD AS YMD, ")                      '伝票日付
            m_Sql.AppendLine(" H.DATA_NO,")                             'データNo
            m_Sql.AppendLine(" H.DEN_NO,")                              '伝票No
            m_Sql.AppendLine(" B.LINE_NO,")                             'ラインNo
            m_Sql.AppendLine(" DN.DENKU_RM,")                           '伝区略称
            ' The label shows the whole route, for example '経由入(W1→W2)'. Each name falls back to
            ' '' if its warehouse has no master row.
            m_Sql.AppendLine(" '経由入(' + IsNull(SO_SYU.SOUKO_RM, '') + '→' + IsNull(SO_NYU.SOUKO_RM, '') +')' AS SAKI_NM, ")  '取引先名
            m_Sql.AppendLine(" B.TANKA AS TANKA,")                      '単価
            m_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")            '連番
            m_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")                    'ロット番号
            m_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")          '賞味期限
            m_Sql.AppendLine(" Null AS SIR_SUR,")                       '数量(仕入)
            m_Sql.AppendLine(" Null AS URI_SUR,")                       '数量(売上)
            ' The intermediate receipt goes in NYU_SUR, and the other quantity columns are Null.
            m_Sql.AppendLine(" B.SUR AS NYU_SUR,")                      '数量(入庫)
            m_Sql.AppendLine(" Null AS SYU_SUR, ")                       '数量(出庫)
            m_Sql.AppendLine(" Null AS ZAN_SUR,")                       '数量(残高)
            m_Sql.AppendLine(" (CASE WHEN B.JYU_NO <> '' THEN B.JYU_NO + '-' + RIGHT('000' + IsNull(CONVERT(VARCHAR(3), JB.LINE_NO), '') , 3) ELSE '' END) AS JYU_NO_LINE_NO, ") '受注No - ラインNo
            m_Sql.AppendLine(" B.BIKOU ")                                      '備考

            m_Sql.AppendLine("FROM ")
            'ヘッダー
            m_Sql.AppendLine(" D41_NYUSYU_HD AS H ")

            'ボディー
            m_Sql.AppendLine(" INNER JOIN D42_NYUSYU_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND " &
                             "B.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '品名
            m_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND " &
                             "HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            m_Sql.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON " &
                             "JB.JDATA_NO = B.JDATA_NO AND " &
                             "JB.JMEI_SEQ = B.JMEI_SEQ AND " &
                             "JB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '　品名分類1
            m_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            m_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")
            m_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")
            m_Sql.AppendLine(" HNB1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '倉庫マスタ
            m_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = H.IDOSOUKO_CD AND " &
                             "SO.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' LEFT JOIN: a transfer whose sending or receiving warehouse is missing from
            ' M50_SOUKO still produces a row here, with that name blank.
            m_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_SYU ON " &
                             " SO_SYU.SOUKO_CD = H.SYUSOUKO_CD AND " &
                             "SO_SYU.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' A LEFT JOIN, used only for the receiving warehouse name in the route label.
            m_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_NYU ON " &
                             " SO_NYU.SOUKO_CD = H.NYUSOUKO_CD AND " &
                             "SO_NYU.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '伝票区分
            m_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")    '在庫符号は0以外
            m_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND " &
                             "DN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' The WHERE clause follows the same pattern as the other readers: optional conditions
            ' end with AND, and the company-code test stays last.
            m_Sql.AppendLine("WHERE")

            '伝票区分
            '経由入の条件
            m_Sql.AppendLine(" B.DENKU_CD= '710' AND ")
            ' A transfer that leaves and arrives on the same day has no intermediate rows. For
            ' example, 5 units from W1 to W2 through W3, leaving on one day and arriving two days
            ' later, give W3 a receipt of 5 on the leaving day and, through ReadNsk_KeiyuSyukko,
            ' an issue of 5 on the arrival day. The period below is matched on the slip's DEN_YMD,
            ' not on OUT_YMD.
            m_Sql.AppendLine(" H.IN_YMD <> H.OUT_YMD AND ")

            '期間
            m_Sql.AppendLine(" (H.DEN_YMD BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "') AND")

            '倉庫
            If MDL_LZ12_Main.m_Joken.SoukoCd <> "" Then
                ' The warehouse filter tests the intermediate warehouse.
                m_Sql.AppendLine(" H.IDOSOUKO_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SoukoCd, False) & "' AND")

            End If

            '倉庫事業所
            If MDL_LZ12_Main.m_Joken.SokJigyouCd <> "" Then
                m_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SokJigyouCd, False) & "' AND")
            End If

            '品名FROM
            If MDL_LZ12_Main.m_Joken.HinCdFr <> "" Then
                m_Sql.AppendLine(" B.HIN_CD >= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdFr, False) & "' AND")
            End If

            '品名TO
            If MDL_LZ12_Main.m_Joken.HinCdTo <> "" Then
                m_Sql.AppendLine(" B.HIN_CD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdTo, False) & "' AND")
            End If

            '品区分1
            If MDL_LZ12_Main.m_Joken.HinKbn1 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn1, False) & "' AND")     '2019/10/11
            End If

            '品区分2
            If MDL_LZ12_Main.m_Joken.HinKbn2 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn2, False) & "' AND")     '2019/10/11
            End If

            '品区分3
            If MDL_LZ12_Main.m_Joken.HinKbn3 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn3, False) & "' AND")     '2019/10/11
            End If

            '品区分4
            If MDL_LZ12_Main.m_Joken.HinKbn4 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn4, False) & "' AND")     '2019/10/11
            End If

            '品区分5
            If MDL_LZ12_Main.m_Joken.HinKbn5 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn5, False) & "' AND")     '2019/10/11
            End If

            '会社コード
            m_Sql.AppendLine(" H.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            'SQL文実行
            If FK01.gcnnMain.ExecuteAdapter(m_Sql.ToString, m_ds, "") < 0 Then
                PO_ErrMsg = "商品台帳データの読み込みに失敗しました（入出庫　経由倉庫に入庫）"
                Exit Function
            End If

            ReadNsk_KeiyuNyuko = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
        End Try
    End Function


    ''' <summary>
    ''' The other half of the intermediate-warehouse pair. For the same slips as ReadNsk_KeiyuNyuko,
    ''' it adds an issue from IDOSOUKO_CD with DATA_TYPE '712_KeiyuOut', SORT_KEY 4 and the quantity
    ''' in SYU_SUR, dated by the day the goods arrive.
    ''' </summary>
    Public Function ReadNsk_KeiyuSyukko(ByRef PO_ErrMsg As String) As Integer
        Dim m_Sql As New StringBuilder

        ReadNsk_KeiyuSyukko = -255

        Try

            PO_ErrMsg = ""
            m_Sql.Length = 0

            m_Sql.AppendLine("SELECT")
            ' SORT_KEY 4 is the same as for issues and the intermediate receipt, so on one date
            ' these are ordered by slip and line number.
            m_Sql.AppendLine(" 4 AS SORT_KEY,")                         'ソートキー
            ' This tag separates the issue from the same slip's normal issue, which ReadNsk_Syukko
            ' tags '712'.
            m_Sql.AppendLine(" '712_KeiyuOut' AS DATA_TYPE,")                    'データタイプ  '712_KeiyuOut:経由出庫
            ' As in the receipt half, the row belongs to the intermediate warehouse.
            m_Sql.AppendLine(" H.IDOSOUKO_CD AS SOUKO_CD, ")            '倉庫ｺｰﾄﾞ
            m_Sql.AppendLine(" B.HIN_CD, ")                             '品名ｺｰﾄﾞ
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                m_Sql.AppendLine(" '' AS HIN_KM, ")                     '略名称
            Else
                m_Sql.AppendLine(" IsNull(HN.HIN_KM, '') AS HIN_KM, ")  '略名称
            End If

            ' The issue from the intermediate warehouse is dated IN_YMD. After both dates have
            ' passed, its receipt and its issue cancel out, so the intermediate warehouse's net
            ' movement for the slip is zero.
            m_Sql.AppendLine(" H.IN_YMD AS YMD, ")                      '伝票日付
            m_Sql.AppendLine(" H.DATA_NO,")                             'データNo
            m_Sql.AppendLine(" H.DEN_NO,")                              '伝票No
            m_Sql.AppendLine(" B.LINE_NO,")                             'ラインNo
            m_Sql.AppendLine(" DN.DENKU_RM,")                           '伝区略称
            ' The route label uses the same form as the receipt half, but with '経由出'.
            m_Sql.AppendLine(" '経由出(' + IsNull(SO_SYU.SOUKO_RM, '') + '→' + IsNull(SO_NYU.SOUKO_RM, '') +')' AS SAKI_NM, ")  '取引先名
            m_Sql.AppendLine(" B.TANKA AS TANKA,")                      '単価
            m_Sql.AppendLine(" B.LOT_RENBAN AS LOT_RENBAN,")            '連番
            m_Sql.AppendLine(" B.LOT_NO AS LOT_NO,")                    'ロット番号
            m_Sql.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD,")          '賞味期限
            m_Sql.AppendLine(" Null AS SIR_SUR,")                       '数量(仕入)
            m_Sql.AppendLine(" Null AS URI_SUR,")                       '数量(売上)
            m_Sql.AppendLine(" Null AS NYU_SUR,")                       '数量(入庫)
            ' The intermediate issue goes in SYU_SUR.
            m_Sql.AppendLine(" B.SUR AS SYU_SUR, ")                     '数量(出庫)
            m_Sql.AppendLine(" Null AS ZAN_SUR,")                       '数量(残高)
            m_Sql.AppendLine(" (CASE WHEN B.JYU_NO <> '' THEN B.JYU_NO + '-' + RIGHT('000' + IsNull(CONVERT(VARCHAR(3), JB.LINE_NO), '') , 3) ELSE '' END) AS JYU_NO_LINE_NO, ") '受注No - ラインNo
            m_Sql.AppendLine(" B.BIKOU ")                                      '備考

            m_Sql.AppendLine("FROM ")
            'ヘッダー
            m_Sql.AppendLine(" D41_NYUSYU_HD AS H ")

            'ボディー
            m_Sql.AppendLine(" INNER JOIN D42_NYUSYU_BD AS B ON " &
                             " B.DATA_NO = H.DATA_NO AND " &
                             "B.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '品名
            m_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = B.HIN_CD AND " &
                             "HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            m_Sql.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON " &
                             "JB.JDATA_NO = B.JDATA_NO AND " &
                             "JB.JMEI_SEQ = B.JMEI_SEQ AND " &
                             "JB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '　品名分類1
            m_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            m_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")
            m_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")
            m_Sql.AppendLine(" HNB1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '倉庫マスタ
            m_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = H.IDOSOUKO_CD AND " &
                             "SO.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' A LEFT JOIN, used only for the receiving warehouse name in the label.
            m_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_NYU ON " &
                             " SO_NYU.SOUKO_CD = H.NYUSOUKO_CD AND " &
                             "SO_NYU.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' A LEFT JOIN, used only for the sending warehouse name in the label.
            m_Sql.AppendLine(" LEFT JOIN M50_SOUKO AS SO_SYU ON " &
                             " SO_SYU.SOUKO_CD = H.SYUSOUKO_CD AND " &
                             "SO_SYU.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '伝票区分
            m_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                             " DN.ZAIK_FUGO <> 0 AND ")    '在庫符号は0以外
            m_Sql.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND " &
                             "DN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            m_Sql.AppendLine("WHERE")

            '伝票区分
            '経由の条件
            m_Sql.AppendLine(" B.DENKU_CD= '710' AND ")
            ' The condition matches ReadNsk_KeiyuNyuko, so every slip that produces an
            ' intermediate receipt also produces the matching issue under the same filters.
            m_Sql.AppendLine(" H.IN_YMD <> H.OUT_YMD AND ")

            '期間
            m_Sql.AppendLine(" (H.DEN_YMD BETWEEN '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "') AND")

            '倉庫
            If MDL_LZ12_Main.m_Joken.SoukoCd <> "" Then
                ' The warehouse filter tests the intermediate warehouse, matching the receipt
                ' half.
                m_Sql.AppendLine(" H.IDOSOUKO_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SoukoCd, False) & "' AND")

            End If

            '倉庫事業所
            If MDL_LZ12_Main.m_Joken.SokJigyouCd <> "" Then
                m_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SokJigyouCd, False) & "' AND")
            End If

            '品名FROM
            If MDL_LZ12_Main.m_Joken.HinCdFr <> "" Then
                m_Sql.AppendLine(" B.HIN_CD >= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdFr, False) & "' AND")
            End If

            '品名TO
            If MDL_LZ12_Main.m_Joken.HinCdTo <> "" Then
                m_Sql.AppendLine(" B.HIN_CD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdTo, False) & "' AND")
            End If

            '品区分1
            If MDL_LZ12_Main.m_Joken.HinKbn1 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn1, False) & "' AND")     '2019/10/11
            End If

            '品区分2
            If MDL_LZ12_Main.m_Joken.HinKbn2 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn2, False) & "' AND")     '2019/10/11
            End If

            '品区分3
            If MDL_LZ12_Main.m_Joken.HinKbn3 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn3, False) & "' AND")     '2019/10/11
            End If

            '品区分4
            If MDL_LZ12_Main.m_Joken.HinKbn4 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn4, False) & "' AND")     '2019/10/11
            End If

            '品区分5
            If MDL_LZ12_Main.m_Joken.HinKbn5 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn5, False) & "' AND")     '2019/10/11
            End If

            '会社コード
            m_Sql.AppendLine(" H.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            'SQL文実行
            If FK01.gcnnMain.ExecuteAdapter(m_Sql.ToString, m_ds, "") < 0 Then
                PO_ErrMsg = "商品台帳データの読み込みに失敗しました（入出庫　経由倉庫から出庫）"
                Exit Function
            End If

            ReadNsk_KeiyuSyukko = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
        End Try
    End Function
    ''' <summary>
    ''' Returns one row per warehouse and item from the stock table M53_SOUKO_HIN, with start and
    ''' end quantities and weights for the period. It writes straight into PO_ds through
    ''' ExecuteAdapter, not into m_ds, and does not depend on GetData having run. It returns 0 on
    ''' success, or -255 with PO_ErrMsg set.
    ''' </summary>
    Public Function GetZandaka(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Dim m_Sql As New StringBuilder

        GetZandaka = -255

        Try

            PO_ErrMsg = ""
            m_Sql.Length = 0

            m_Sql.Length = 0
            'SQL作成
            m_Sql.AppendLine("SELECT ")
            ' The stock table decides which warehouse and item pairs appear. A pair with no row
            ' there gets no balance even if it has movements.
            m_Sql.AppendLine(" ZAN.SOUKO_CD, ZAN.HIN_CD, ")
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                m_Sql.AppendLine(" '' AS HIN_KM, ")                     '略名称
            Else
                m_Sql.AppendLine(" IsNull(HN.HIN_KM, '') AS HIN_KM, ")  '略名称
            End If
            ' KIKAKU is taken from the item master's HIN_NM2. SOUKO_RM, HIN_NM and HIN_RM also
            ' come from the joined masters.
            m_Sql.AppendLine(" SO.SOUKO_RM, HN.HIN_NM, HN.HIN_RM, HN.HIN_NM2 AS KIKAKU, ")
            ' ST_KAZN_YMD is the date of the base quantity that both accumulations start after.
            m_Sql.AppendLine(" ZAN.ST_KAZN_YMD, ")
            ' The start balance is the base quantity plus every counted movement after the base
            ' date and before KikanFr. For example, a base of 100 with -20 of such movements gives
            ' 80. When there are no such movements, IsNull makes the added amount 0, so the start
            ' balance equals the base.
            m_Sql.AppendLine(" (ZAN.ST_KAZN_SUR + IsNull(B.SUR, 0)) AS START_ZAN_SUR, ")       '期首数量(itemname=START_ZAN_SUR）
            m_Sql.AppendLine(" (ZAN.ST_KAZN_JUR + IsNull(B.JUR, 0)) AS START_ZAN_JUR, ")       '期首重量(itemname=START_ZAN_JUR）
            ' The end balance adds the movements up to and including KikanTo to the same base.
            ' Continuing the example, +30 more within the period makes C.SUR +10, so the end
            ' balance is 110.
            m_Sql.AppendLine(" (ZAN.ST_KAZN_SUR + IsNull(C.SUR, 0)) AS END_ZAN_SUR, ")
            m_Sql.AppendLine(" (ZAN.ST_KAZN_JUR + IsNull(C.JUR, 0)) AS END_ZAN_JUR, ")
            ' The raw sums are also returned, so the caller can see how much of each balance came
            ' from accumulated movements.
            m_Sql.AppendLine(" IsNull(B.SUR, 0) AS RUI_SUR_FR, ")
            m_Sql.AppendLine(" IsNull(B.JUR, 0) AS RUI_JUR_FR, ")
            m_Sql.AppendLine(" IsNull(C.SUR, 0) AS RUI_SUR_TO, ")
            m_Sql.AppendLine(" IsNull(C.JUR, 0) AS RUI_JUR_TO ")

            m_Sql.AppendLine("FROM")
            'ヘッダー
            m_Sql.AppendLine(" M53_SOUKO_HIN AS ZAN ")

            ' INNER JOINs to the warehouse and item masters drop any stock row whose code has no
            ' master row for this company.
            m_Sql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON " &
                             " SO.SOUKO_CD = ZAN.SOUKO_CD AND " &
                             "SO.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' The item master is also needed for the category filters and for HIN_KM in short-name
            ' order.
            m_Sql.AppendLine(" INNER JOIN M52_HIN AS HN ON " &
                             " HN.HIN_CD = ZAN.HIN_CD AND " &
                             "HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '　品名分類1
            m_Sql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB1 ON")
            m_Sql.AppendLine(" HNB1.HIN_BNR_KBN = '1' AND")
            m_Sql.AppendLine(" HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND")
            m_Sql.AppendLine(" HNB1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '積上げ(計上日<期間自)
            m_Sql.AppendLine(" LEFT JOIN (" & SubMakeSql_Rui(False) & ") AS B ON B.SOUKO_CD = ZAN.SOUKO_CD AND B.HIN_CD = ZAN.HIN_CD ")

            '積上げ(計上日<=期間至)
            m_Sql.AppendLine(" LEFT JOIN (" & SubMakeSql_Rui(True) & ") AS C ON C.SOUKO_CD = ZAN.SOUKO_CD AND C.HIN_CD = ZAN.HIN_CD ")

            ' The WHERE clause follows the same pattern as the readers: optional conditions end
            ' with AND, and the company-code test stays last. It has no period test, because the
            ' period only bounds the two sums.
            m_Sql.AppendLine("WHERE")

            '倉庫
            If MDL_LZ12_Main.m_Joken.SoukoCd <> "" Then
                ' The warehouse, office, item-code and category filters match the ones the readers
                ' use. A caller that sets one condition set therefore gets balances for the same
                ' warehouses and items as the movement rows.
                m_Sql.AppendLine(" ZAN.SOUKO_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SoukoCd, False) & "' AND")
            End If

            '倉庫事業所
            If MDL_LZ12_Main.m_Joken.SokJigyouCd <> "" Then
                m_Sql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.SokJigyouCd, False) & "' AND")
            End If

            '品名FROM
            If MDL_LZ12_Main.m_Joken.HinCdFr <> "" Then
                m_Sql.AppendLine(" ZAN.HIN_CD >= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdFr, False) & "' AND")
            End If

            '品名TO
            If MDL_LZ12_Main.m_Joken.HinCdTo <> "" Then
                m_Sql.AppendLine(" ZAN.HIN_CD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinCdTo, False) & "' AND")
            End If

            '品区分1
            If MDL_LZ12_Main.m_Joken.HinKbn1 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn1, False) & "' AND")     '2019/10/11
            End If

            '品区分2
            If MDL_LZ12_Main.m_Joken.HinKbn2 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn2, False) & "' AND")     '2019/10/11
            End If

            '品区分3
            If MDL_LZ12_Main.m_Joken.HinKbn3 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn3, False) & "' AND")     '2019/10/11
            End If

            '品区分4
            If MDL_LZ12_Main.m_Joken.HinKbn4 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN4= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn4, False) & "' AND")     '2019/10/11
            End If

            '品区分5
            If MDL_LZ12_Main.m_Joken.HinKbn5 <> "" Then
                m_Sql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.HinKbn5, False) & "' AND")     '2019/10/11
            End If

            '会社コード
            m_Sql.AppendLine(" ZAN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")


            '品名順
            If MDL_LZ12_Main.m_Joken.HinJun = HinNarabi.Cd Then
                ' The order is warehouse, then item code or short name, which matches the first
                ' two keys of GetData's sort.
                m_Sql.AppendLine("ORDER BY ZAN.SOUKO_CD, ZAN.HIN_CD ")
            Else
                m_Sql.AppendLine("ORDER BY ZAN.SOUKO_CD, HN.HIN_KM ")
            End If


            'SQL文実行
            If FK01.gcnnMain.ExecuteAdapter(m_Sql.ToString, PO_ds, "") < 0 Then
                ' On failure the function keeps -255 and this message. What ExecuteAdapter added
                ' to PO_ds before failing is not removed here.
                PO_ErrMsg = "残高の取得に失敗しました"
                Exit Function
            End If

            ' Reached only after the balance rows have been added to PO_ds.
            GetZandaka = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
        End Try
    End Function

    ''' <summary>
    ''' Returns the text of a grouped subquery that sums R31_SOUKO_HIN quantity and weight for each
    ''' warehouse and item of the stock table. It counts entries dated after that pair's ST_KAZN_YMD
    ''' and before KikanFr (PI_GetTo False) or up to and including KikanTo (PI_GetTo True).
    ''' GetZandaka joins it twice, as B and C. The function runs nothing itself.
    ''' </summary>
    Public Function SubMakeSql_Rui(ByVal PI_GetTo As Boolean) As String
        Dim m_Sql As New StringBuilder

        ' Each call starts its own builder, so the two calls in GetZandaka produce independent
        ' texts.
        m_Sql.Length = 0
        '積上げ
        m_Sql.AppendLine(" SELECT ")
        m_Sql.AppendLine(" ZAN.SOUKO_CD, ")
        m_Sql.AppendLine(" ZAN.HIN_CD, ")
        ' SUM adds up SUR and JUR without using ZAIK_FUGO, so the signs stored in R31 are summed
        ' exactly as they are.
        m_Sql.AppendLine(" SUM(RUI.SUR) AS SUR, ")
        m_Sql.AppendLine(" SUM(RUI.JUR) AS JUR ")
        m_Sql.AppendLine("FROM")

        'ヘッダー
        m_Sql.AppendLine(" M53_SOUKO_HIN AS ZAN ")

        'ボディー
        m_Sql.AppendLine(" INNER JOIN R31_SOUKO_HIN AS RUI ON ")
        ' The start sum uses a strict upper bound. An entry dated exactly KikanFr therefore falls
        ' in C but not in B: it counts toward the end balance and not the start balance.
        If PI_GetTo = False Then
            ' The date column depends on the stock basis. A basis value of 0 uses DEN_YMD, and any
            ' other value uses INOUT_YMD. The same choice applies in both branches.
            If CInt(FK01.gunyZAIKO_KJN) = 0 Then
                ' The strict lower bound leaves out entries dated on ST_KAZN_YMD itself. Only
                ' movements after the base date are added.
                m_Sql.AppendLine("RUI.DEN_YMD > ZAN.ST_KAZN_YMD AND ")
                ' Ends the start range just before KikanFr.
                m_Sql.AppendLine("RUI.DEN_YMD < '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND ")

            Else
                ' The same bounds as above, applied to INOUT_YMD.
                m_Sql.AppendLine("RUI.INOUT_YMD > ZAN.ST_KAZN_YMD AND ")
                m_Sql.AppendLine("RUI.INOUT_YMD < '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanFr, False) & "' AND ")
            End If
            ' Ties each accumulated entry to its own warehouse and item of the stock table, so the
            ' sums can be grouped and joined back by that pair.
            m_Sql.AppendLine("RUI.SOUKO_CD = ZAN.SOUKO_CD AND ")
            m_Sql.AppendLine("RUI.HIN_CD = ZAN.HIN_CD AND ")
        Else
            ' The end branch uses the same date-column choice, with an inclusive upper bound on
            ' KikanTo.
            If CInt(FK01.gunyZAIKO_KJN) = 0 Then
                m_Sql.AppendLine("RUI.DEN_YMD > ZAN.ST_KAZN_YMD AND ")
                ' Ends the end range at KikanTo inclusive, matching the BETWEEN used by the
                ' readers.
                m_Sql.AppendLine("RUI.DEN_YMD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "' AND ")

            Else
                m_Sql.AppendLine("RUI.INOUT_YMD > ZAN.ST_KAZN_YMD AND ")
                m_Sql.AppendLine("RUI.INOUT_YMD <= '" & Com06.Com06_ForSql(MDL_LZ12_Main.m_Joken.KikanTo, False) & "' AND ")
            End If
            m_Sql.AppendLine("RUI.SOUKO_CD = ZAN.SOUKO_CD AND ")
            m_Sql.AppendLine("RUI.HIN_CD = ZAN.HIN_CD AND ")
        End If
        ' This company test closes the ON clause. Each branch above ends with AND so that it can
        ' stay last.
        m_Sql.AppendLine(" RUI.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

        '伝票区分
        m_Sql.AppendLine(" INNER JOIN C06_DENKU AS DN ON " &
                         " DN.ZAIK_FUGO <> " & 0 & " AND ")    '在庫符号は0以外
        ' The same stock-sign rule as the readers: entries whose slip type is missing or has
        ' ZAIK_FUGO 0 are left out of both sums.
        m_Sql.AppendLine(" DN.DENKU_CD = RUI.DENKU_CD AND " &
                         "DN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

        ' The only filter is the company. The warehouse, item and category conditions apply in
        ' GetZandaka's outer query.
        m_Sql.AppendLine("WHERE")

        '会社コード
        m_Sql.AppendLine(" ZAN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

        ' One row per warehouse and item, so the LEFT JOINs in GetZandaka match at most one sum
        ' row per stock row and do not duplicate balances.
        m_Sql.AppendLine("GROUP BY ZAN.SOUKO_CD, ZAN.HIN_CD")

        ' The text is put inside parentheses and given an alias by the caller, so it must stay a
        ' single SELECT without ORDER BY.
        Return m_Sql.ToString
    End Function

#End Region

End Module

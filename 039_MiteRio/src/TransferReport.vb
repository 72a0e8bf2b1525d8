Option Strict Off
Option Explicit On

Imports System.Text

''' <summary>
''' Builds and runs the SQL for a transfer detail list and a transfer summary over header rows
''' (D61_PRD_HD, alias H) and detail rows (D62_PRD_BD, alias B). Filters, sort keys and display
''' columns all come from the module-level m_Joken. GetData, MakeGokeiSQL and GetExportData each
''' append "WHERE " plus MakeJokenSQL and then the company clause, which works because every
''' condition MakeJokenSQL emits ends in "AND ". GetGokeiData runs MakeGokeiSQL, then SetOtherValue
''' inserts subtotal and grand-total rows. SetDefaultJoken, SetUserJoken and SaveUserJoken fill or
''' persist m_Joken, the last two as key/value rows in C15_UNYO, and MakeCellDef turns a stored item
''' ID into a column definition.
''' </summary>
Module TransferReport
    '****************************************************************
    '*  機能：検索ＳＱＬ作成
    '****************************************************************
    Public Function GetData(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer
        Dim strSQL As StringBuilder
        Dim intRtn As Integer
        Dim i As Integer

        strSQL = New StringBuilder

        ' The result stays -255 unless the query succeeds. Every Exit Try and the Catch branch
        ' leave it at that value, so callers test for a negative result and read PO_ErrMsg for the
        ' reason.
        GetData = -255

        Try
            PO_ErrMsg = ""

            '------------------------------------------
            ' 入力されていない表示項目を削除
            '------------------------------------------
            If m_Joken.Hyoji_1.Count > 0 Then
                ' Trims only trailing blank display columns. The loop walks from the last index
                ' down and stops at the first non-blank item, so blanks in the middle stay.
                ' Walking backwards lets RemoveAt run without shifting indices not yet visited.
                ' Example in two-line mode: if Hyoji_1 names are A, "", "" and Hyoji_2 names are
                ' B, C, "", then index 2 is removed and the loop stops at index 1 because C is
                ' set. Both lists end with two items.
                For i = m_Joken.Hyoji_1.Count - 1 To 0 Step -1
                    If m_Joken.LineCount = 1 Then
                        If m_Joken.Hyoji_1.Item(i).JpnNm = "" Then
                            m_Joken.Hyoji_1.RemoveAt(i)
                            ' In one-line format only Hyoji_1 matters, so each removal of a blank
                            ' trailing item also empties the second row completely.
                            m_Joken.Hyoji_2.Clear()
                        Else
                            Exit For
                        End If
                    Else
                        ' In two-line format a column is dropped only when both rows are blank at
                        ' the same index. Both items are read, so Hyoji_2 must hold at least as
                        ' many entries as Hyoji_1. That holds when the lists are filled in pairs,
                        ' as in SetDefaultJoken's two-line presets.
                        If m_Joken.Hyoji_1.Item(i).JpnNm = "" _
                            And m_Joken.Hyoji_2.Item(i).JpnNm = "" Then
                            m_Joken.Hyoji_1.RemoveAt(i)
                            m_Joken.Hyoji_2.RemoveAt(i)
                        Else
                            Exit For
                        End If
                    End If
                Next i
            End If

            '------------------------------------------
            ' データ抽出用ＳＱＬ作成
            '------------------------------------------

            strSQL.AppendLine("SELECT ")
            ' Header columns whose names also exist on the detail table are aliased: LOT_NO
            ' becomes KANSEI_LOT_NO, SUR becomes KANSEI_SUR, SELL_BY_YMD becomes SELL_BY_YMD_FS,
            ' and so on. This keeps header and detail values apart in the filled DataTable. The
            ' fieldNm values set in MakeCellDef point at these aliases, so renaming one here means
            ' changing it there too.
            strSQL.AppendLine(" H.DATA_NO, H.DEN_NO, H.JYU_NO, H.DEN_YMD, ")
            strSQL.AppendLine(" H.TAN_CD, H.YOTEI_YMD, H.START_YMD, H.END_YMD, ")
            strSQL.AppendLine(" H.KANSEIHIN_CD, ")
            strSQL.AppendLine(" H.LOT_NO AS KANSEI_LOT_NO, ")
            strSQL.AppendLine(" H.LOT_RENBAN AS KANSEI_LOT_RENBAN, ")
            strSQL.AppendLine(" H.SELL_BY_YMD AS SELL_BY_YMD_FS, ")
            strSQL.AppendLine(" H.SOUKO_CD AS KANSEI_SOUKO_CD, ")
            strSQL.AppendLine(" H.JUR AS KANSEI_JUR, ")
            strSQL.AppendLine(" H.SUR AS KANSEI_SUR, H.TANKA AS UKE_TANKA, H.KIN AS UKE_KIN,")
            strSQL.AppendLine(" H.PRD_STATE,")
            strSQL.AppendLine(" H.MEMO, ")
            strSQL.AppendLine(" H.BIKOU AS KANSEI_BIKOU, ")
            ' B, DN, HNS, SO and HN columns are selected unconditionally. MakeJoinTblSQL adds
            ' those joins only when m_Joken.GokeiType is not Kansei, so this detail query needs
            ' GokeiType set to none or Buhin.
            strSQL.AppendLine(" B.LINE_NO, B.HIN_CD, B.HIN_NM1, B.KIKAKU, ")
            strSQL.AppendLine(" B.LOT_NO, B.LOT_RENBAN, B.JUR, ")
            strSQL.AppendLine(" B.SELL_BY_YMD AS SELL_BY_YMD, ")
            strSQL.AppendLine(" B.SOUKO_CD, B.KOUSEI_SUR, B.SUR, B.TANI_NM, B.HIN_SYU_CD, ")
            strSQL.AppendLine(" B.TANKA, B.BIKOU, ")
            strSQL.AppendLine(" B.BIKOU2, ")
            ' The numeric mark flag is turned into display text on the server: a value of 1 shows
            ' '○', and anything else, including NULL, shows an empty string.
            strSQL.AppendLine(" (CASE B.CHECK_MK WHEN 1 THEN '○' ELSE '' END) AS CHECK_MK, ")
            ' SQL Server CONVERT style 111 returns the change timestamp as yyyy/mm/dd text, with
            ' the time part dropped, so the column arrives ready to print.
            strSQL.AppendLine(" CONVERT(VARCHAR,B.CHG_YMD,111) AS CHG_YMD, ")
            strSQL.AppendLine(" B.KIN, ")
            ' Builds "order number - order line" text. The line number is left-padded to three
            ' digits by prefixing '000' and keeping the right three characters. Example: JYU_NO
            ' 'J100' and JB.LINE_NO 7 give 'J100-007'. If no order line is joined, IsNull yields
            ' '' and RIGHT('000',3) gives 'J100-000'. An empty JYU_NO gives ''.
            strSQL.AppendLine(" (CASE WHEN H.JYU_NO <> '' THEN H.JYU_NO + '-' + RIGHT('000' + IsNull(CONVERT(VARCHAR(3), JB.LINE_NO), '') , 3) ELSE '' END) AS JYU_NO_LINE_NO, ")
            ' Name columns are wrapped in ISNULL with a single space. A missing LEFT-joined master
            ' row, or a null name, then still yields text instead of DBNull.
            strSQL.AppendLine(" ISNULL(KanHN.HIN_NM, ' ') AS KANSEI_HIN_NM,")                   '完成品名取得
            strSQL.AppendLine(" ISNULL(KanHN.HIN_NM2, ' ') AS KANSEI_KIKAKU,")                          '完成品規格取得
            strSQL.AppendLine(" ISNULL(KanHN.HIN_RM, ' ') AS KANSEI_HIN_RM,")                '完成品略名取得
            strSQL.AppendLine(" ISNULL(TN.TAN_RM, ' ') AS TAN_RM,")                               '担当者略取得
            strSQL.AppendLine(" ISNULL(KanSO.SOUKO_RM, ' ') AS KANSEI_SOUKO_RM,") '倉庫者略称取得
            strSQL.AppendLine(" ISNULL(SO.SOUKO_RM, ' ') AS SOUKO_RM,")                         '倉庫者略称取得
            strSQL.AppendLine(" DN.DENKU_RM, DN.ZEIDEN_FL, ")
            ' JB is LEFT joined, so rows without a linked order line get 0 for quantity, price and
            ' amount and '' for the due date, instead of nulls.
            strSQL.AppendLine(" ISNULL(JB.SUR, 0) AS JYU_SUR,")                                 '受注数量取得
            strSQL.AppendLine(" ISNULL(JB.TANKA, 0) AS JYU_TANKA,")                             '受注単価取得
            strSQL.AppendLine(" ISNULL(JB.KIN, 0) AS JYU_KIN,")                                 '受注金額取得
            strSQL.AppendLine(" ISNULL(JB.NOUKI_YMD, '') AS JYU_NOUKI_YMD,")                    '受注納期取得
            strSQL.AppendLine(" ISNULL(HN.HIN_RM, ' ') AS HIN_RM,")                             '部品名取得
            strSQL.AppendLine(" ISNULL(HN.JUR_TANI_NM, ' ') AS JUR_TANI_NM,")
            strSQL.AppendLine(" ISNULL(HNS.HIN_SYU_RM, ' ') AS HIN_SYU_RM, ")
            strSQL.AppendLine(" ISNULL(KanHN.HIN_RM, ' ') AS HIN_RM,")
            strSQL.AppendLine(" ISNULL(KanHN.HIN_KM, ' ') AS HIN_KM,")
            strSQL.AppendLine(" ISNULL(KanHN.HIN_BNR_CD1, ' ') AS HIN_BNR_CD1, ")
            ' The six classification names come from the aliases KanHNB1 to KanHNB6 that
            ' MakeJoinTblSQL always adds. The leading commas on the following lines continue this
            ' same column list.
            strSQL.AppendLine(" ISNULL(KanHNB1.HIN_BNR_NM, ' ') AS HIN_BNR_NM1 ")
            strSQL.AppendLine(" ,ISNULL(KanHN.HIN_BNR_CD2, ' ') AS HIN_BNR_CD2 ")
            strSQL.AppendLine(" ,ISNULL(KanHNB2.HIN_BNR_NM, ' ') AS HIN_BNR_NM2 ")
            strSQL.AppendLine(" ,ISNULL(KanHN.HIN_BNR_CD3, ' ') AS HIN_BNR_CD3 ")
            strSQL.AppendLine(" ,ISNULL(KanHNB3.HIN_BNR_NM, ' ') AS HIN_BNR_NM3 ")
            strSQL.AppendLine(" ,ISNULL(KanHN.HIN_BNR_CD4, ' ') AS HIN_BNR_CD4 ")
            strSQL.AppendLine(" ,ISNULL(KanHNB4.HIN_BNR_NM, ' ') AS HIN_BNR_NM4 ")
            strSQL.AppendLine(" ,ISNULL(KanHN.HIN_BNR_CD5, ' ') AS HIN_BNR_CD5 ")
            strSQL.AppendLine(" ,ISNULL(KanHNB5.HIN_BNR_NM, ' ') AS HIN_BNR_NM5 ")
            strSQL.AppendLine(" ,ISNULL(KanHN.HIN_BNR_CD6, ' ') AS HIN_BNR_CD6 ")
            strSQL.AppendLine(" ,ISNULL(KanHNB6.HIN_BNR_NM, ' ') AS HIN_BNR_NM6 ")
            strSQL.AppendLine("FROM ")
            strSQL.Append(MakeJoinTblSQL())
            ' MakeJokenSQL returns either an empty string or text ending in "AND ", so the company
            ' condition on the next line always completes the WHERE clause. With no filters set,
            ' the result is just "WHERE H.KAISYA_CD = ...".
            strSQL.Append("WHERE " & MakeJokenSQL())
            strSQL.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.Append("ORDER BY ")
            ' Builds the ORDER BY from the three sort keys and, as a side effect, records in
            ' ColNm_Key and ColNm_KeyRm which result column each key maps to. A blank key clears
            ' both. The comma is written before keys 2 and 3 only, which assumes Key(1) is set;
            ' SetSortCombo gives the first combo no blank entry.
            For i = 1 To 3
                If m_Joken.Key(i) = "" Then
                    m_Joken.ColNm_Key(i) = ""
                    m_Joken.ColNm_KeyRm(i) = ""
                Else
                    If i <> 1 Then
                        strSQL.Append(", ")
                    End If

                    ' Each sort label selects an SQL sort column. ColNm_Key gets the matching
                    ' result-column name from the SELECT list above, such as the KANSEI_LOT_NO
                    ' alias. ColNm_KeyRm gets the column holding a short name for display, or the
                    ' same column when there is no separate name.
                    Select Case m_Joken.Key(i)
                        Case "振替先"
                            strSQL.Append("H.KANSEIHIN_CD ASC ")
                            m_Joken.ColNm_Key(i) = "KANSEIHIN_CD"
                            m_Joken.ColNm_KeyRm(i) = "KANSEI_HIN_RM"
                        Case "振替先LotNo"
                            strSQL.Append("H.LOT_NO ASC ")
                            m_Joken.ColNm_Key(i) = "KANSEI_LOT_NO"
                            m_Joken.ColNm_KeyRm(i) = "KANSEI_LOT_NO"
                        Case "伝票No"
                            strSQL.Append("H.DEN_NO ASC ")
                            m_Joken.ColNm_Key(i) = "DEN_NO"
                            m_Joken.ColNm_KeyRm(i) = "DEN_NO"
                        Case "伝票日付"
                            strSQL.Append("H.DEN_YMD ASC ")
                            m_Joken.ColNm_Key(i) = "DEN_YMD"
                            m_Joken.ColNm_KeyRm(i) = "DEN_YMD"
                        Case "出庫日"
                            strSQL.Append("H.START_YMD ASC ")
                            m_Joken.ColNm_Key(i) = "START_YMD"
                            m_Joken.ColNm_KeyRm(i) = "START_YMD"
                        Case "入庫日"
                            strSQL.Append("H.END_YMD ASC ")
                            m_Joken.ColNm_Key(i) = "END_YMD"
                            m_Joken.ColNm_KeyRm(i) = "END_YMD"
                        Case "担当者"
                            strSQL.Append("H.TAN_CD ASC ")
                            m_Joken.ColNm_Key(i) = "TAN_CD"
                            m_Joken.ColNm_KeyRm(i) = "TAN_RM"
                        Case "振替元"
                            strSQL.Append("B.HIN_CD ASC ")
                            m_Joken.ColNm_Key(i) = "HIN_CD"
                            m_Joken.ColNm_KeyRm(i) = "HIN_RM"
                        Case "振替元LotNo"
                            strSQL.Append("B.LOT_NO ASC ")
                            m_Joken.ColNm_Key(i) = "LOT_NO"
                            m_Joken.ColNm_KeyRm(i) = "LOT_NO"
                    End Select
                End If
            Next i
            ' Appends DATA_NO and LINE_NO as final tie-breakers, so the lines of one slip stay
            ' together and in line order. DATA_NO is added only if it is not already in the text,
            ' to avoid listing it twice. Example: keys "振替先" and "入庫日" give ORDER BY
            ' H.KANSEIHIN_CD ASC , H.END_YMD ASC , H.DATA_NO ASC, B.LINE_NO ASC.
            If strSQL.ToString.IndexOf("H.DATA_NO ASC") < 0 Then
                strSQL.AppendLine(", H.DATA_NO ASC, B.LINE_NO ASC ")
            Else
                strSQL.AppendLine(", B.LINE_NO ASC ")
            End If

            ' A negative return from ExecuteAdapter is treated as failure. On success PO_ds holds
            ' the rows in the column order of the SELECT above.
            intRtn = gcnnMain.ExecuteAdapter(strSQL.ToString, PO_ds, "")
            If intRtn < 0 Then
                PO_ErrMsg = "商品振替データの読み込みに失敗しました"
                Exit Try
            End If

            GetData = 0

        Catch ex As Exception

            ' The diagnostic text is the exception message followed by the reflected type and name
            ' of frame 0 of a fresh stack trace, which is the method running this Catch.
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        End Try

    End Function
    '****************************************************************
    '*  機能：検索ＳＱＬの検索条件部分作成
    '****************************************************************
    Public Function MakeJokenSQL() As String
        ' Each non-empty condition adds one "expression AND " line, so the result is empty or ends
        ' in "AND " and callers must append a final condition. Text values go through Com06_ForSql
        ' inside quotes. Numeric bounds go through CDec, which throws on non-numeric text; the
        ' exception lands in the caller's Catch. Example: DenNoFr "120" with DenNoTo empty gives
        ' "H.DATA_NO >= 120 AND ".
        Dim strSQL As StringBuilder

        strSQL = New StringBuilder

        With m_Joken
            ' These conditions refer to B, which MakeJoinTblSQL joins only under this same
            ' GokeiType test. Keeping both tests identical stops the WHERE clause from naming a
            ' table that is not in the FROM clause.
            If m_Joken.GokeiType <> enmGokeiType.Kansei Then
                strSQL.AppendLine("B.DENKU_CD <> 'A90' AND ") '出荷は表示対象外
                If .MeisaiMemo = False Then
                    strSQL.AppendLine(" B.DENKU_CD <> 'A91' AND ") '備忘録は表示対象外
                End If
            End If

            ' Date bounds are inclusive and independent, so either end can be left empty for an
            ' open range. The values are compared as quoted literals in the column's stored form.
            If .DenYmdFr <> "" Then
                strSQL.AppendLine("H.DEN_YMD >= '" & Com06_ForSql(.DenYmdFr, False) & "' AND ")
            End If
            If .DenYmdTo <> "" Then
                strSQL.AppendLine("H.DEN_YMD <= '" & Com06_ForSql(.DenYmdTo, False) & "' AND ")
            End If
            If .StartYmdFr <> "" Then
                strSQL.AppendLine("H.START_YMD >= '" & Com06_ForSql(.StartYmdFr, False) & "' AND ")
            End If
            If .StartYmdTo <> "" Then
                strSQL.AppendLine("H.START_YMD <= '" & Com06_ForSql(.StartYmdTo, False) & "' AND ")
            End If
            If .EndYmdFr <> "" Then
                strSQL.AppendLine("H.END_YMD >= '" & Com06_ForSql(.EndYmdFr, False) & "' AND ")
            End If
            If .EndYmdTo <> "" Then
                strSQL.AppendLine("H.END_YMD <= '" & Com06_ForSql(.EndYmdTo, False) & "' AND ")
            End If
            ' Only the slip-number bounds are trimmed before the empty test, so whitespace-only
            ' input there counts as no filter instead of reaching CDec.
            If Trim(.DenNoFr) <> "" Then
                strSQL.AppendLine("H.DATA_NO >= " & CDec(.DenNoFr) & " AND ")
            End If
            If Trim(.DenNoTo) <> "" Then
                strSQL.AppendLine("H.DATA_NO <= " & CDec(.DenNoTo) & " AND ")
            End If
            If .KanseiHinCd <> "" Then
                strSQL.AppendLine("H.KANSEIHIN_CD = '" & Com06_ForSql(.KanseiHinCd, False) & "' AND ")
            End If
            ' Lowering both sides and wrapping the text in % gives a case-insensitive substring
            ' match. Example: "abc" becomes LOWER(KanHN.HIN_NM) LIKE LOWER('%abc%').
            If .KanseiHinmei_Like <> "" Then
                strSQL.AppendLine("(LOWER(KanHN.HIN_NM) LIKE LOWER('%" & Com06_ForSql(.KanseiHinmei_Like, False) & "%')) AND ")
            End If
            If .KanseiHinNm2_Like <> "" Then
                strSQL.AppendLine("(LOWER(KanHN.HIN_NM2) LIKE LOWER('%" & Com06_ForSql(.KanseiHinNm2_Like, False) & "%')) AND ")
            End If
            If .LotNo <> "" Then
                strSQL.AppendLine("H.LOT_NO = '" & Com06_ForSql(.LotNo, False) & "' AND ")
            End If
            If .LotRenbanFr <> "" Then
                strSQL.AppendLine("H.LOT_RENBAN >= " & CDec(.LotRenbanFr) & " AND ")
            End If
            If .LotRenbanTo <> "" Then
                strSQL.AppendLine("H.LOT_RENBAN <= " & CDec(.LotRenbanTo) & " AND ")
            End If
            If .SellByYmdFr <> "" Then
                strSQL.AppendLine("H.SELL_BY_YMD >= '" & Com06_ForSql(.SellByYmdFr, False) & "' AND ")
            End If
            If .SellByYmdTo <> "" Then
                strSQL.AppendLine("H.SELL_BY_YMD <= '" & Com06_ForSql(.SellByYmdTo, False) & "' AND ")
            End If
            If .JigyouCd <> "" Then
                strSQL.AppendLine("H.JIGYOU_CD = '" & Com06_ForSql(.JigyouCd, False) & "' AND ")
            End If
            If .BukaCd <> "" Then
                strSQL.AppendLine("H.BUKA_CD = '" & Com06_ForSql(.BukaCd, False) & "' AND ")
            End If
            If .TanCd <> "" Then
                strSQL.AppendLine("H.TAN_CD = '" & Com06_ForSql(.TanCd, False) & "' AND ")
            End If
            If .KanseiSoukoCd <> "" Then
                strSQL.AppendLine("H.SOUKO_CD = '" & Com06_ForSql(.KanseiSoukoCd, False) & "' AND ")
            End If
            If .Memo_Like <> "" Then
                strSQL.AppendLine("(LOWER(H.MEMO) LIKE LOWER('%" & Com06_ForSql(.Memo_Like, False) & "%')) AND ")
            End If
            If .KanseiSurFr <> "" Then
                strSQL.AppendLine("H.SUR >= " & CDec(.KanseiSurFr) & " AND ")
            End If
            If .KanseiSurTo <> "" Then
                strSQL.AppendLine("H.SUR <= " & CDec(.KanseiSurTo) & " AND ")
            End If
            If .UkeTankaFr <> "" Then
                strSQL.AppendLine("H.TANKA >= " & CDec(.UkeTankaFr) & " AND ")
            End If
            If .UkeTankaTo <> "" Then
                strSQL.AppendLine("H.TANKA <= " & CDec(.UkeTankaTo) & " AND ")
            End If
            If .UkeKinFr <> "" Then
                strSQL.AppendLine("H.KIN >= " & CDec(.UkeKinFr) & " AND ")
            End If
            If .UkeKinTo <> "" Then
                strSQL.AppendLine("H.KIN <= " & CDec(.UkeKinTo) & " AND ")
            End If
            If .InpmanCd <> "" Then
                strSQL.AppendLine("H.INPMAN = '" & Com06_ForSql(.InpmanCd, False) & "' AND ")
            End If
            If .ChgYmdFr <> "" Then
                ' The change date carries a time, so the lower bound is extended to 00:00:00 and
                ' the upper bound to 23:59:59. This makes both whole days inclusive after
                ' Com06_DayFmt has put the date text into shape.
                strSQL.AppendLine("H.CHG_YMD >= '" & Com06_ForSql(Com06_DayFmt(.ChgYmdFr), False) & " 00:00:00' AND ")
            End If
            If .ChgYmdTo <> "" Then
                strSQL.AppendLine("H.CHG_YMD <= '" & Com06_ForSql(Com06_DayFmt(.ChgYmdTo), False) & " 23:59:59' AND ")
            End If

            ' 構成品集計の場合
            If m_Joken.GokeiType <> enmGokeiType.Kansei Then
                ' Component-side filters are emitted only when B is joined, using the same
                ' GokeiType test as MakeJoinTblSQL. In Kansei mode they are silently ignored even
                ' if set.
                If .DenkuCd <> "" Then
                    strSQL.AppendLine("B.DENKU_CD = '" & Com06_ForSql(.DenkuCd, False) & "' AND ")
                End If
                If .SoukoCd <> "" Then
                    strSQL.AppendLine("B.SOUKO_CD = '" & Com06_ForSql(.SoukoCd, False) & "' AND ")
                End If
                If .HinCd <> "" Then
                    strSQL.AppendLine("B.HIN_CD = '" & Com06_ForSql(.HinCd, False) & "' AND ")
                End If
                If .Hinmei_Like <> "" Then
                    strSQL.AppendLine("(LOWER(B.HIN_NM1) LIKE LOWER('%" & Com06_ForSql(.Hinmei_Like, False) & "%')) AND ")
                End If
                If .HinNm2_Like <> "" Then
                    strSQL.AppendLine("(LOWER(B.KIKAKU) LIKE LOWER('%" & Com06_ForSql(.HinNm2_Like, False) & "%')) AND ")
                End If
                If .KouseiSurFr <> "" Then
                    strSQL.AppendLine("B.KOUSEI_SUR >= " & CDec(.KouseiSurFr) & " AND ")
                End If
                If .KouseiSurTo <> "" Then
                    strSQL.AppendLine("B.KOUSEI_SUR <= " & CDec(.KouseiSurTo) & " AND ")
                End If
                If .SurFr <> "" Then
                    strSQL.AppendLine("B.SUR >= " & CDec(.SurFr) & " AND ")
                End If
                If .SurTo <> "" Then
                    strSQL.AppendLine("B.SUR <= " & CDec(.SurTo) & " AND ")
                End If
                If .HinSyuCd <> "" Then
                    strSQL.AppendLine("B.HIN_SYU_CD = '" & Com06_ForSql(.HinSyuCd, False) & "' AND ")
                End If
                If .TankaFr <> "" Then
                    strSQL.AppendLine("B.TANKA >= " & CDec(.TankaFr) & " AND ")
                End If
                If .TankaTo <> "" Then
                    strSQL.AppendLine("B.TANKA <= " & CDec(.TankaTo) & " AND ")
                End If
                If .KinFr <> "" Then
                    strSQL.AppendLine("B.KIN >= " & CDec(.KinFr) & " AND ")
                End If
                If .KinTo <> "" Then
                    strSQL.AppendLine("B.KIN <= " & CDec(.KinTo) & " AND ")
                End If

                If .LotNo_FM <> "" Then
                    strSQL.AppendLine("B.LOT_NO = '" & Com06_ForSql(.LotNo_FM, False) & "' AND ")
                End If
                If .LotRenbanFr_FM <> "" Then
                    strSQL.AppendLine("B.LOT_RENBAN >= " & CDec(.LotRenbanFr_FM) & " AND ")
                End If
                If .LotRenbanTo_FM <> "" Then
                    strSQL.AppendLine("B.LOT_RENBAN <= " & CDec(.LotRenbanTo_FM) & " AND ")
                End If
                If .SellByYmdFr_FM <> "" Then
                    strSQL.AppendLine("B.SELL_BY_YMD >= '" & Com06_ForSql(.SellByYmdFr_FM, False) & "' AND ")
                End If
                If .SellByYmdTo_FM <> "" Then
                    strSQL.AppendLine("B.SELL_BY_YMD <= '" & Com06_ForSql(.SellByYmdTo_FM, False) & "' AND ")
                End If

                ' The same text is matched against both remark columns with OR. The opening
                ' parenthesis on the next line and the closing one after BIKOU2 keep the OR from
                ' leaking into the surrounding AND chain.
                If .Bikou_Like <> "" Then
                    strSQL.AppendLine(" (LOWER(B.BIKOU) LIKE LOWER('%" & Com06_ForSql(.Bikou_Like, False) & "%') OR ")
                    strSQL.AppendLine("  LOWER(B.BIKOU2) LIKE LOWER('%" & Com06_ForSql(.Bikou_Like, False) & "%')) AND ")
                End If
                ' Mark is compared as a number, so "1" selects the rows that GetData renders with
                ' '○'.
                If .Mark <> "" Then
                    strSQL.AppendLine("B.CHECK_MK = " & CDec(.Mark) & " AND ")
                End If
            End If

            ' These filters use KanHN, the finished-item master, which is INNER joined in every
            ' mode. They therefore apply to both detail and summary queries regardless of
            ' GokeiType.
            If .HinKbn1 <> "" Then    '商品区分１
                strSQL.AppendLine("KanHN.HIN_KBN1 = '" & Com06_ForSql(.HinKbn1, False) & "' AND ")
            End If
            If .HinKbn2 <> "" Then    '商品区分２
                strSQL.AppendLine("KanHN.HIN_KBN2 = '" & Com06_ForSql(.HinKbn2, False) & "' AND ")
            End If
            If .HinKbn3 <> "" Then    '商品区分３
                strSQL.AppendLine("KanHN.HIN_KBN3 = '" & Com06_ForSql(.HinKbn3, False) & "' AND ")
            End If
            If .HinKbn4 <> "" Then    '商品区分４
                strSQL.AppendLine("KanHN.HIN_KBN4 = '" & Com06_ForSql(.HinKbn4, False) & "' AND ")
            End If
            If .HinKbn5 <> "" Then   '商品区分５
                strSQL.AppendLine("KanHN.HIN_KBN5 = '" & Com06_ForSql(.HinKbn5, False) & "' AND ")
            End If
            If .HinBnrCd1 <> "" Then
                strSQL.AppendLine("KanHN.HIN_BNR_CD1 = '" & Com06_ForSql(.HinBnrCd1, False) & "' AND ")
            End If
            If .HinBnrCd2 <> "" Then
                strSQL.AppendLine("KanHN.HIN_BNR_CD2 = '" & Com06_ForSql(.HinBnrCd2, False) & "' AND ")
            End If
            If .HinBnrCd3 <> "" Then
                strSQL.AppendLine("KanHN.HIN_BNR_CD3 = '" & Com06_ForSql(.HinBnrCd3, False) & "' AND ")
            End If
            If .HinBnrCd4 <> "" Then
                strSQL.AppendLine("KanHN.HIN_BNR_CD4 = '" & Com06_ForSql(.HinBnrCd4, False) & "' AND ")
            End If
            If .HinBnrCd5 <> "" Then
                strSQL.AppendLine("KanHN.HIN_BNR_CD5 = '" & Com06_ForSql(.HinBnrCd5, False) & "' AND ")
            End If
            If .HinBnrCd6 <> "" Then
                strSQL.AppendLine("KanHN.HIN_BNR_CD6 = '" & Com06_ForSql(.HinBnrCd6, False) & "' AND ")
            End If

            MakeJokenSQL = strSQL.ToString()
        End With
    End Function
    '****************************************************************
    '*  機能：検索ＳＱＬのJOIN部分作成
    '****************************************************************
    Public Function MakeJoinTblSQL() As String
        ' Returns the FROM-clause body, starting with H and followed by joins, each restricted to
        ' the current company inside its ON clause. Order matters: B is added before DN, HNS, SO,
        ' HN and the component-mode JB join, all of which refer to B. The text carries no leading
        ' FROM or trailing WHERE; callers supply both.
        Dim strSQL As StringBuilder

        strSQL = New StringBuilder

        strSQL.AppendLine("D61_PRD_HD AS H ")
        ' 構成品集計の場合 D62_PRD_BD、M58_DENKU、M50_SOUKO、M52_HINはＩＮＮＥＲ ＪＯＩＮ
        If m_Joken.GokeiType <> enmGokeiType.Kansei Then
            ' An INNER join, so in component mode headers without any detail rows drop out of the
            ' result, and each remaining header appears once per detail row.
            strSQL.AppendLine("INNER JOIN D62_PRD_BD AS B ON " &
                                " B.DATA_NO = H.DATA_NO AND " &
                                "B.KAISYA_CD = '" & gstrKaiCd & "' ")
        End If
        ' KanHN is INNER joined in every mode, so a header whose KANSEIHIN_CD has no item-master
        ' row for the company is excluded from every query built here.
        strSQL.AppendLine("INNER JOIN M52_HIN AS KanHN ON " &
                           " H.KANSEIHIN_CD = KanHN.HIN_CD AND " &
                           "KanHN.KAISYA_CD = '" & gstrKaiCd & "' ")
        ' Warehouse and staff masters are LEFT joined, so unknown codes keep their rows with null
        ' names, which GetData's ISNULL turns into a space.
        strSQL.AppendLine("LEFT JOIN M50_SOUKO AS KanSO ON " &
                           " KanSO.SOUKO_CD = H.SOUKO_CD AND " &
                           "KanSO.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M29_TANTO AS TN ON " &
                           "TN.TAN_CD = H.TAN_CD AND " &
                           "TN.KAISYA_CD = '" & gstrKaiCd & "' ")
        ' 構成品集計の場合
        If m_Joken.GokeiType <> enmGokeiType.Kansei Then
            ' The slip-type master is INNER joined, so detail rows whose DENKU_CD has no C06_DENKU
            ' row for the company are excluded in component mode.
            strSQL.AppendLine("INNER JOIN C06_DENKU AS DN ON " &
                           " DN.DENKU_CD = B.DENKU_CD AND " &
                           "DN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M62_HIN_SYU AS HNS ON " &
                               " HNS.HIN_SYU_CD = B.HIN_SYU_CD AND " &
                               "HNS.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M50_SOUKO AS SO ON " &
                               " SO.SOUKO_CD = B.SOUKO_CD AND " &
                               "SO.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M52_HIN AS HN ON " &
                               " HN.HIN_CD = B.HIN_CD AND " &
                               "HN.KAISYA_CD = '" & gstrKaiCd & "' ")
        End If
        ' Six aliases of the same classification table are distinguished by HIN_BNR_KBN '1' to
        ' '6', each matched against the corresponding HIN_BNR_CD column of the finished item.
        strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB1 ON " &
        " KanHNB1.HIN_BNR_KBN = '1' AND " &
        " KanHNB1.HIN_BNR_CD = KanHN.HIN_BNR_CD1 AND " &
        "KanHNB1.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB2 ON " &
        " KanHNB2.HIN_BNR_KBN = '2' AND " &
        " KanHNB2.HIN_BNR_CD = KanHN.HIN_BNR_CD2 AND " &
        "KanHNB2.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB3 ON " &
        " KanHNB3.HIN_BNR_KBN = '3' AND " &
        " KanHNB3.HIN_BNR_CD = KanHN.HIN_BNR_CD3 AND " &
        "KanHNB3.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB4 ON " &
        " KanHNB4.HIN_BNR_KBN = '4' AND " &
        " KanHNB4.HIN_BNR_CD = KanHN.HIN_BNR_CD4 AND " &
        "KanHNB4.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB5 ON " &
        " KanHNB5.HIN_BNR_KBN = '5' AND " &
        " KanHNB5.HIN_BNR_CD = KanHN.HIN_BNR_CD5 AND " &
        "KanHNB5.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB6 ON " &
        " KanHNB6.HIN_BNR_KBN = '6' AND " &
        " KanHNB6.HIN_BNR_CD = KanHN.HIN_BNR_CD6 AND " &
        "KanHNB6.KAISYA_CD = '" & gstrKaiCd & "' ")

        ' 構成品集計の場合
        If m_Joken.GokeiType <> enmGokeiType.Kansei Then
            ' The order-line link comes from the detail row in component mode and from the header
            ' in Kansei mode, because B is not joined there.
            strSQL.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON " &
                         "JB.JDATA_NO = B.JDATA_NO AND " &
                         "JB.JMEI_SEQ = B.JMEI_SEQ AND " &
                         "JB.KAISYA_CD = '" & gstrKaiCd & "' ")
        Else
            strSQL.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON " &
                        "JB.JDATA_NO = H.JDATA_NO AND " &
                        "JB.JMEI_SEQ = H.JMEI_SEQ AND " &
                        "JB.KAISYA_CD = '" & gstrKaiCd & "' ")
        End If

        MakeJoinTblSQL = strSQL.ToString()
    End Function
    '****************************************************************
    '*  機能：集計用検索ＳＱＬ作成
    '****************************************************************
    Public Function GetGokeiData(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer

        ' Runs the summary query and then adds subtotal and total rows. With zero rows
        ' SetOtherValue is skipped, so an empty result gets no grand-total row and still returns
        ' 0.
        GetGokeiData = -255

        Try
            PO_ErrMsg = ""


            '------------------------------------------
            ' データ抽出
            '------------------------------------------
            If gcnnMain.ExecuteAdapter(MakeGokeiSQL, PO_ds, "") < 0 Then
                PO_ErrMsg = "生産データの読み込みに失敗しました"
                Exit Try
            End If

            '小計や計を表示する処理
            If PO_ds.Tables(0).Rows.Count > 0 Then
                ' SetOtherValue returns negative on error or when the user cancels, leaving -255.
                ' It has already shown PO_ErrMsg in a message box by then.
                If SetOtherValue(PO_ds.Tables(0), PO_ErrMsg) < 0 Then
                    Exit Try
                End If
            End If

            GetGokeiData = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        End Try

    End Function
    '****************************************************************
    '*  機能：集計用検索ＳＱＬ作成＜SUB＞
    '****************************************************************
    Public Function MakeGokeiSQL() As String
        ' Two-level query. The inner SELECT turns each joined row into three key code/name pairs
        ' plus SUR and TARGET_KIN. The outer SELECT groups by the six key columns and sums them.
        ' KEY_KEI_FL 0 marks these grouped rows; SetOtherValue later adds rows with 1 for
        ' subtotals and 0 for the grand total. The column order here must match the object arrays
        ' SetOtherValue adds.
        Dim strSQL As StringBuilder

        strSQL = New StringBuilder

        strSQL.AppendLine("SELECT 0 AS KEY_KEI_FL, ")
        strSQL.AppendLine(" A.KEY1_CD, A.KEY1_NM, A.KEY2_CD, A.KEY2_NM, A.KEY3_CD, A.KEY3_NM, ")
        strSQL.AppendLine(" SUM(A.SUR) AS SUR, SUM(A.TARGET_KIN) AS TARGET_KIN ") '金額は構成品集計の場合、金額
        strSQL.AppendLine("FROM ")

        '------------------------------------------
        ' 内部抽出
        '------------------------------------------
        strSQL.AppendLine("(SELECT ")
        ' Every key slot always produces KEY{i}_CD and KEY{i}_NM, with a single space when the key
        ' is unset or has no name. This lets the outer GROUP BY and SetOtherValue use fixed column
        ' names.
        For i As Integer = 1 To 3

            Dim KeyGrpNm As String
            Dim KeyGrpCd As String
            Dim KeyGrpSelect As String
            KeyGrpNm = ""
            KeyGrpCd = ""
            KeyGrpSelect = ""

            Select Case m_Joken.Key(i)
                Case "振替先"
                    KeyGrpCd = "H.KANSEIHIN_CD"
                    KeyGrpNm = "IsNull(KanHN.HIN_RM, ' ')"
                Case "振替先LotNo"
                    KeyGrpCd = "H.LOT_NO"
                    KeyGrpNm = ""
                Case "伝票No"
                    ' The slip number is cast to text and left-padded with spaces to nine
                    ' characters, so text ordering follows numeric order. Example: 42 becomes
                    ' seven spaces plus "42" and 1234 becomes five spaces plus "1234". Spaces sort
                    ' before digits, so 42 comes first. RIGHT keeps only the last nine characters.
                    KeyGrpCd = "RIGHT('         ' + CAST(H.DEN_NO AS varchar), 9)"
                    KeyGrpNm = ""
                Case "伝票日付"
                    KeyGrpCd = "H.DEN_YMD"
                    KeyGrpNm = ""
                Case "出庫日"
                    KeyGrpCd = "H.START_YMD"
                    KeyGrpNm = ""
                Case "入庫日"
                    KeyGrpCd = "H.END_YMD"
                    KeyGrpNm = ""
                Case "担当者"
                    KeyGrpCd = "H.TAN_CD"
                    KeyGrpNm = "IsNull(TN.TAN_RM, ' ')"

                ' Source-item keys need B, so in Kansei mode they fall back to the space
                ' placeholder and do not split groups.
                Case "振替元"
                    If m_Joken.GokeiType <> enmGokeiType.Kansei Then
                        KeyGrpCd = "B.HIN_CD"
                        KeyGrpNm = "IsNull(HN.HIN_RM, ' ')"
                    End If
                Case "振替元LotNo"
                    If m_Joken.GokeiType <> enmGokeiType.Kansei Then
                        KeyGrpCd = "B.LOT_NO"
                    End If
                    KeyGrpNm = ""
                Case Else
                    KeyGrpCd = ""
                    KeyGrpNm = ""
            End Select
            'キーコード
            If KeyGrpCd = "" Then
                strSQL.AppendLine(" ' ' AS KEY" & i & "_CD, ")
            Else
                strSQL.AppendLine(" " & KeyGrpCd & " AS KEY" & i & "_CD, ")
            End If
            'キー名
            If KeyGrpNm = "" Then
                strSQL.AppendLine(" ' ' AS KEY" & i & "_NM, ")
            Else
                strSQL.AppendLine(" " & KeyGrpNm & " AS KEY" & i & "_NM, ")
            End If
        Next i
        ' 構成品集計の場合
        If m_Joken.GokeiType = enmGokeiType.Buhin Then
            strSQL.AppendLine(" (B.SUR) AS SUR, ") '構成数量
            strSQL.AppendLine(" (B.KIN) AS TARGET_KIN ") '金額は構成品集計の場合、金額
        Else
            strSQL.AppendLine(" (H.SUR) AS SUR, ") '構成数量
            strSQL.AppendLine(" (H.KIN) AS TARGET_KIN ") '金額は構成品集計の場合、金額
        End If
        strSQL.AppendLine("FROM ")

        ' Reusing the same join and filter builders keeps the summary's row set consistent with
        ' the detail list for the same m_Joken.
        strSQL.Append(MakeJoinTblSQL())
        strSQL.Append("WHERE " & MakeJokenSQL())
        strSQL.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")

        '------------------------------------------
        ' 外部集計
        '------------------------------------------
        strSQL.AppendLine(") AS A ")
        ' Sorting by the key codes makes rows that share KEY1, and then KEY2, contiguous.
        ' SetOtherValue detects group changes by comparing each row with the previous group, so
        ' this order is required for its subtotals to be correct.
        strSQL.AppendLine("GROUP BY KEY1_CD, KEY1_NM, KEY2_CD, KEY2_NM, KEY3_CD, KEY3_NM ")
        strSQL.AppendLine("ORDER BY KEY1_CD ASC, KEY2_CD ASC, KEY3_CD ASC ")
        MakeGokeiSQL = strSQL.ToString
    End Function
    '****************************************************************
    '*  機能：小計、合計を別の値に設定する処理
    '****************************************************************
    Private Function SetOtherValue(ByRef PO_dt As System.Data.DataTable _
                                   , ByRef PO_ErrMsg As String) As Integer

        ' Three accumulators: TempGoukei1 collects the grand total, TempGoukei2 one group per
        ' KEY1_CD, and TempGoukei3 one group per KEY1_CD and KEY2_CD pair.
        Dim TempGoukei1 As GoukeiStruct
        Dim TempGoukei2 As GoukeiStruct
        Dim TempGoukei3 As GoukeiStruct

        Dim row As System.Data.DataRow
        Dim i As Integer

        SetOtherValue = -255

        Try
            TempGoukei1 = New GoukeiStruct
            TempGoukei2 = New GoukeiStruct
            TempGoukei3 = New GoukeiStruct

            ' Each accumulator starts with empty key codes and zero sums. Group keys arrive as a
            ' space or a real code, so the first row normally registers as a change and opens the
            ' first group.
            TempGoukei3.Initialize()
            TempGoukei1.Initialize()
            TempGoukei2.Initialize()

            ' A manual index is used because rows are inserted while iterating. After each insert,
            ' i is advanced once more so it again points at the current data row. The row count in
            ' the loop test grows accordingly.
            i = 0
            Do Until i >= PO_dt.Rows.Count
                row = PO_dt.Rows(i)
                '' 日付関連の数字を適当な書式に変換する
                For j As Integer = 1 To 3
                    If m_Joken.Key(j) = "伝票日付" _
                    Or m_Joken.Key(j) = "完成予定日" _
                    Or m_Joken.Key(j) = "出庫日" _
                    Or m_Joken.Key(j) = "入庫日" Then
                        If row("KEY" & j & "_CD").ToString.Trim = "" Then
                            row("KEY" & j & "_CD") = " "
                        Else
                            row("KEY" & j & "_CD") = Com06_DayFmt(Com06_99toDD(row("KEY" & j & "_CD").ToString))
                        End If
                    End If
                Next
                If m_Joken.Key(3) <> "" Then
                    ' A level-3 subtotal closes when either KEY1 or KEY2 changes. Example: rows
                    ' (A,x),(A,y). At i=1 the key changes, the subtotal for (A,x) is inserted at
                    ' index 1, the (A,y) row moves to index 2, and i becomes 2. The accumulator
                    ' then restarts for (A,y).
                    If CStr(row("KEY1_CD")) <> TempGoukei3.Key1Cd Or CStr(row("KEY2_CD")) <> TempGoukei3.Key2Cd Then   '２項目見出し変更時の処理

                        If i <> 0 Then       '初回は小計行を追加しない
                            Dim rowkei3 As System.Data.DataRow = PO_dt.NewRow()    '小計追加
                            ' Key number 2 writes "計" into KEY2_NM, and KEY_KEI_FL 1 marks the row
                            ' as a subtotal.
                            TempGoukei3.SetDataRow(2, rowkei3)
                            PO_dt.Rows.InsertAt(rowkei3, i)
                            i += 1
                        End If
                        TempGoukei3.Initialize(CStr(row("KEY1_CD")), CStr(row("KEY1_NM")), CStr(row("KEY2_CD")), CStr(row("KEY2_NM")))
                    End If
                    TempGoukei3.SetValueFromDataRow(row)   '小計になる金額、数量を足していく
                End If

                If m_Joken.Key(2) <> "" Then
                    ' Checked after the level-3 break, so when KEY1 changes the inner subtotal is
                    ' inserted first and the outer one lands after it, just above the new group's
                    ' first row.
                    If CStr(row("KEY1_CD")) <> TempGoukei2.Key1Cd Then   '１項目見出し変更時の処理

                        If i <> 0 Then       '初回は小計行を追加しない
                            Dim rowkei2 As System.Data.DataRow = PO_dt.NewRow()    '小計追加
                            TempGoukei2.SetDataRow(1, rowkei2)
                            PO_dt.Rows.InsertAt(rowkei2, i)
                            i += 1
                        End If
                        TempGoukei2.Initialize(CStr(row("KEY1_CD")), CStr(row("KEY1_NM")), "", "", "", "")
                    End If
                    TempGoukei2.SetValueFromDataRow(row)   '小計になる金額、数量を足していく
                End If

                ' Every data row feeds the grand total. Subtotal rows are never fed, because i
                ' skips past each inserted row.
                TempGoukei1.SetValueFromDataRow(row)
                i += 1
                ' Updates the progress bar with the current row count. DoEvents lets the cancel
                ' button's click be processed. A cancel sets the message and leaves the Try with
                ' -255, and the table is left partly processed.
                m_frmSyori.SetBarValue(PO_dt.Rows.Count, 0, i)
                Application.DoEvents()
                If m_frmSyori.CancelClicked = True Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Try
                End If
            Loop

            ' The last groups are closed here because no further key change triggers them. The
            ' array order matches the query columns: KEY_KEI_FL, KEY1_CD, KEY1_NM, KEY2_CD,
            ' KEY2_NM, KEY3_CD, KEY3_NM, SUR, TARGET_KIN. The final level-3 subtotal is added
            ' before the level-2 one.
            If m_Joken.Key(3) <> "" Then
                PO_dt.Rows.Add(New Object() {1, TempGoukei3.Key1Cd, TempGoukei3.Key1Nm, TempGoukei3.Key2Cd, "計", "", "", TempGoukei3.Sur, TempGoukei3.Kin}) '最終小計
            End If
            If m_Joken.Key(2) <> "" Then
                PO_dt.Rows.Add(New Object() {1, TempGoukei2.Key1Cd, "計", "", "", "", "", TempGoukei2.Sur, TempGoukei2.Kin}) '最終小計
            End If

            ' The grand total uses flag 0 like a data row and carries its label in KEY1_CD, built
            ' from gstrKaiRyk between full-width asterisks.
            PO_dt.Rows.Add(New Object() {0, "＊" & gstrKaiRyk & "計＊", "", "", "", "", "", TempGoukei1.Sur, TempGoukei1.Kin})

            SetOtherValue = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Finally
            ' Any non-empty message is shown, including the cancel notice. The check relies on the
            ' caller clearing PO_ErrMsg first, as GetGokeiData does; otherwise a stale message
            ' would appear.
            If PO_ErrMsg <> "" Then
                MessageBox.Show(PO_ErrMsg, "商品振替明細表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Function
    '****************************************************************
    '*  機能：ユーザー定義条件をテーブルへ保存
    '****************************************************************

    Public Function SaveUserJoken(ByRef PI_JokenNm As String,
                                   ByRef PI_Joken As Joken,
                                  ByRef PO_ErrMsg As String) As Integer

        ' Persists every setting of PI_Joken as one C15_UNYO row per field, keyed
        ' "Joken<n>_<Field>" with PG_ID 'LZ62' and an empty TAN_CD. Three parallel lists keep each
        ' key, its display name and its string value at the same index. Each key is written by
        ' UPDATE, falling back to INSERT. SetUserJoken reads the same keys back, so key names here
        ' and there must match.
        SaveUserJoken = -255

        Dim intError As Integer
        Dim sqlstr As New StringBuilder
        Dim ErrRtn As Com01Def.Com01Err
        Dim rsUpdt As DataSet = Nothing
        Dim key_list As New List(Of String)
        Dim keynm_list As New List(Of String)
        Dim keyval_list As New List(Of String)
        Dim intline As Integer = 0

        Try

            ' Looks up the slot number n for the condition name. A return of 15 leads to
            ' allocating a new slot number instead.
            intError = FK12_Joken.GetJokenNo(PI_JokenNm, intline, PO_ErrMsg)

            If intError < 0 Then Exit Try
            If intError = 15 Then
                intError = FK12_Joken.GetNewJokenNo(intline, PO_ErrMsg)
                If intError < 0 Then Exit Try
            End If

            ' Every key of this condition shares the prefix, so slot 3 produces keys such as
            ' "Joken3_DenNoFr".
            Dim strPefix As String = "Joken" & intline & "_"

            '運用データ 運用設定のレコードロック
            sqlstr.AppendLine("SELECT * FROM C15_UNYO WITH (UPDLOCK) WHERE ")
            sqlstr.AppendLine(" TAN_CD = '' AND ")
            sqlstr.AppendLine(" PG_ID = 'LZ62' AND ")
            sqlstr.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' ")

            rsUpdt = New DataSet
            ' The selected rows are discarded right after. The UPDLOCK hint holds update locks
            ' only for the life of an enclosing transaction, if gcnnMain has one open.
            ErrRtn = gcnnMain.ExecuteAdapter(sqlstr.ToString, rsUpdt, "")

            If ErrRtn < 0 Then
                PO_ErrMsg = "運用設定マスタのロックに失敗しました。"
                Exit Try
            End If

            rsUpdt.Dispose()
            rsUpdt = Nothing

            'KeyとKey名リストの設定

            key_list.Add(strPefix & "JokenNm")
            keynm_list.Add("条件名")
            keyval_list.Add(PI_Joken.JokenNm)

            ' Key index 0 is unused, so only Key1 to Key3 are saved. GokeiOn below is saved from
            ' index 0.
            For i As Integer = 1 To PI_Joken.Key.Length - 1
                key_list.Add(strPefix & "Key" & i)
                keynm_list.Add("並べ替え順" & i)
                keyval_list.Add(PI_Joken.Key(i))
            Next

            For i As Integer = 0 To PI_Joken.GokeiOn.Length - 1
                key_list.Add(strPefix & "GokeiOn" & i)
                keynm_list.Add("合計行表示" & i)
                If PI_Joken.GokeiOn(i) Then
                    keyval_list.Add("1")
                Else
                    keyval_list.Add("0")
                End If
            Next

            key_list.Add(strPefix & "SyukeiGokei")
            keynm_list.Add("集計タイプ")
            If PI_Joken.SyukeiGokei Then
                keyval_list.Add("1")
            Else
                keyval_list.Add("0")
            End If

            key_list.Add(strPefix & "GokeiType")
            keynm_list.Add("合計表タイプ")
            ' An enum stored in a List(Of String) is written as its numeric text. For example,
            ' Kansei is saved as "1" and Buhin as "2", and SetUserJoken converts the text back.
            keyval_list.Add(PI_Joken.GokeiType)

            key_list.Add(strPefix & "LineCount")
            keynm_list.Add("出力形式")
            keyval_list.Add(PI_Joken.LineCount.ToString)

            key_list.Add(strPefix & "MeisaiMemo")
            keynm_list.Add("メモ行表示")
            If PI_Joken.MeisaiMemo Then
                keyval_list.Add("1")
            Else
                keyval_list.Add("0")
            End If

            key_list.Add(strPefix & "Hyoji_1")
            keynm_list.Add("表示項目１行目")
            ' Only item IDs are stored, each followed by a comma, for example "伝票No,担当者名,". On
            ' load, SetUserJoken skips the empty piece after the last comma and rebuilds widths,
            ' fields and positions through MakeCellDef and AddHyoji.
            Dim hyoji1 As String = ""
            For i As Integer = 0 To PI_Joken.Hyoji_1.Count - 1
                hyoji1 += PI_Joken.Hyoji_1.Item(i).ID & ","
            Next
            keyval_list.Add(hyoji1)

            key_list.Add(strPefix & "Hyoji_2")
            keynm_list.Add("表示項目２行目")
            Dim hyoji2 As String = ""
            For i As Integer = 0 To PI_Joken.Hyoji_2.Count - 1
                hyoji2 += PI_Joken.Hyoji_2.Item(i).ID & ","
            Next
            keyval_list.Add(hyoji2)

            key_list.Add(strPefix & "DenNoFr")
            keynm_list.Add("伝票NoFrom")
            keyval_list.Add(PI_Joken.DenNoFr)

            key_list.Add(strPefix & "DenNoTo")
            keynm_list.Add("伝票NoTo")
            keyval_list.Add(PI_Joken.DenNoTo)

            key_list.Add(strPefix & "KanseiHinCd")
            keynm_list.Add("完成品From")
            keyval_list.Add(PI_Joken.KanseiHinCd)

            key_list.Add(strPefix & "KanseiHinmei_Like")
            keynm_list.Add("完成品品名")
            keyval_list.Add(PI_Joken.KanseiHinmei_Like)

            key_list.Add(strPefix & "KanseiHinNm2_Like")
            keynm_list.Add("完成品規格・型番")
            keyval_list.Add(PI_Joken.KanseiHinNm2_Like)


            key_list.Add(strPefix & "LotNo")
            keynm_list.Add("完成品LotNo")
            keyval_list.Add(PI_Joken.LotNo)

            key_list.Add(strPefix & "LotRenbanFr")
            keynm_list.Add("完成品Lot連番From")
            keyval_list.Add(PI_Joken.LotRenbanFr)
            key_list.Add(strPefix & "LotRenbanTo")
            keynm_list.Add("完成品Lot連番To")
            keyval_list.Add(PI_Joken.LotRenbanTo)

            key_list.Add(strPefix & "SellByYmdFr")
            keynm_list.Add("完成品賞味期限From")
            keyval_list.Add(PI_Joken.SellByYmdFr)
            key_list.Add(strPefix & "SellByYmdTo")
            keynm_list.Add("完成品賞味期限To")
            keyval_list.Add(PI_Joken.SellByYmdTo)

            key_list.Add(strPefix & "JigyouCd")
            keynm_list.Add("事業所")
            keyval_list.Add(PI_Joken.JigyouCd)

            key_list.Add(strPefix & "BukaCd")
            keynm_list.Add("部課")
            keyval_list.Add(PI_Joken.BukaCd)

            key_list.Add(strPefix & "TanCd")
            keynm_list.Add("担当者")
            keyval_list.Add(PI_Joken.TanCd)

            key_list.Add(strPefix & "KanseiSoukoCd")
            keynm_list.Add("完成品倉庫")
            keyval_list.Add(PI_Joken.KanseiSoukoCd)

            key_list.Add(strPefix & "Memo_Like")
            keynm_list.Add("メモ")
            keyval_list.Add(PI_Joken.Memo_Like)

            key_list.Add(strPefix & "KanseiSurFr")
            keynm_list.Add("生産数量From")
            keyval_list.Add(PI_Joken.KanseiSurFr)
            key_list.Add(strPefix & "KanseiSurTo")
            keynm_list.Add("生産数量To")
            keyval_list.Add(PI_Joken.KanseiSurTo)

            key_list.Add(strPefix & "UkeTankaFr")
            keynm_list.Add("受入単価From")
            keyval_list.Add(PI_Joken.UkeTankaFr)
            key_list.Add(strPefix & "UkeTankaTo")
            keynm_list.Add("受入単価To")
            keyval_list.Add(PI_Joken.UkeTankaTo)

            key_list.Add(strPefix & "UkeKinFr")
            keynm_list.Add("受入金額From")
            keyval_list.Add(PI_Joken.UkeKinFr)
            key_list.Add(strPefix & "UkeKinTo")
            keynm_list.Add("受入金額To")
            keyval_list.Add(PI_Joken.UkeKinTo)

            key_list.Add(strPefix & "InpmanCd")
            keynm_list.Add("入力者")
            keyval_list.Add(PI_Joken.InpmanCd)

            key_list.Add(strPefix & "ChgYmdFr")
            keynm_list.Add("更新日From")
            keyval_list.Add(PI_Joken.ChgYmdFr)
            key_list.Add(strPefix & "ChgYmdTo")
            keynm_list.Add("更新日To")
            keyval_list.Add(PI_Joken.ChgYmdTo)

            key_list.Add(strPefix & "DenkuCd")
            keynm_list.Add("伝区")
            keyval_list.Add(PI_Joken.DenkuCd)

            key_list.Add(strPefix & "SoukoCd")
            keynm_list.Add("部品倉庫")
            keyval_list.Add(PI_Joken.SoukoCd)

            key_list.Add(strPefix & "HinCd")
            keynm_list.Add("部品コード")
            keyval_list.Add(PI_Joken.HinCd)
            key_list.Add(strPefix & "Hinmei_Like")
            keynm_list.Add("部品名")
            keyval_list.Add(PI_Joken.Hinmei_Like)
            key_list.Add(strPefix & "HinNm2_Like")
            keynm_list.Add("部品規格・型番")
            keyval_list.Add(PI_Joken.HinNm2_Like)

            key_list.Add(strPefix & "LotNo_FM")
            keynm_list.Add("構成品LotNo")
            keyval_list.Add(PI_Joken.LotNo_FM)

            key_list.Add(strPefix & "LotRenbanFr_FM")
            keynm_list.Add("構成品Lot連番From")
            keyval_list.Add(PI_Joken.LotRenbanFr_FM)
            key_list.Add(strPefix & "LotRenbanTo_FM")
            keynm_list.Add("構成品Lot連番To")
            keyval_list.Add(PI_Joken.LotRenbanTo_FM)

            key_list.Add(strPefix & "SellByYmdFr_FM")
            keynm_list.Add("構成品賞味期限From")
            keyval_list.Add(PI_Joken.SellByYmdFr_FM)
            key_list.Add(strPefix & "SellByYmdTo_FM")
            keynm_list.Add("構成品賞味期限To")
            keyval_list.Add(PI_Joken.SellByYmdTo_FM)

            key_list.Add(strPefix & "HinSyuCd")
            keynm_list.Add("商品種別")
            keyval_list.Add(PI_Joken.HinSyuCd)

            key_list.Add(strPefix & "KouseiSurFr")
            keynm_list.Add("構成数量From")
            keyval_list.Add(PI_Joken.KouseiSurFr)
            key_list.Add(strPefix & "KouseiSurTo")
            keynm_list.Add("構成数量To")
            keyval_list.Add(PI_Joken.KouseiSurTo)

            key_list.Add(strPefix & "SurFr")
            keynm_list.Add("所要数量From")
            keyval_list.Add(PI_Joken.SurFr)
            key_list.Add(strPefix & "SurTo")
            keynm_list.Add("所要数量To")
            keyval_list.Add(PI_Joken.SurTo)

            key_list.Add(strPefix & "TankaFr")
            keynm_list.Add("単価From")
            keyval_list.Add(PI_Joken.TankaFr)
            key_list.Add(strPefix & "TankaTo")
            keynm_list.Add("単価To")
            keyval_list.Add(PI_Joken.TankaTo)

            key_list.Add(strPefix & "KinFr")
            keynm_list.Add("金額From")
            keyval_list.Add(PI_Joken.KinFr)
            key_list.Add(strPefix & "KinTo")
            keynm_list.Add("金額To")
            keyval_list.Add(PI_Joken.KinTo)

            key_list.Add(strPefix & "Bikou_Like")
            keynm_list.Add("備考")
            keyval_list.Add(PI_Joken.Bikou_Like)

            key_list.Add(strPefix & "Mark")
            keynm_list.Add("マーク")
            keyval_list.Add(PI_Joken.Mark)

            key_list.Add(strPefix & "HinKbn1")    '商品区分
            keynm_list.Add("商品区分１")
            keyval_list.Add(PI_Joken.HinKbn1)
            key_list.Add(strPefix & "HinKbn2")    '商品区分
            keynm_list.Add("商品区分２")
            keyval_list.Add(PI_Joken.HinKbn2)
            key_list.Add(strPefix & "HinKbn3")    '商品区分
            keynm_list.Add("商品区分３")
            keyval_list.Add(PI_Joken.HinKbn3)
            key_list.Add(strPefix & "HinKbn4")    '商品区分
            keynm_list.Add("商品区分４")
            keyval_list.Add(PI_Joken.HinKbn4)
            key_list.Add(strPefix & "HinKbn5")    '商品区分
            keynm_list.Add("商品区分５")
            keyval_list.Add(PI_Joken.HinKbn5)

            key_list.Add(strPefix & "HinBnrCd1")
            keynm_list.Add("商品分類１")
            keyval_list.Add(PI_Joken.HinBnrCd1)
            key_list.Add(strPefix & "HinBnrCd2")
            keynm_list.Add("商品分類２")
            keyval_list.Add(PI_Joken.HinBnrCd2)
            key_list.Add(strPefix & "HinBnrCd3")
            keynm_list.Add("商品分類３")
            keyval_list.Add(PI_Joken.HinBnrCd3)
            key_list.Add(strPefix & "HinBnrCd4")
            keynm_list.Add("商品分類４")
            keyval_list.Add(PI_Joken.HinBnrCd4)
            key_list.Add(strPefix & "HinBnrCd5")
            keynm_list.Add("商品分類５")
            keyval_list.Add(PI_Joken.HinBnrCd5)
            key_list.Add(strPefix & "HinBnrCd6")
            keynm_list.Add("商品分類６")
            keyval_list.Add(PI_Joken.HinBnrCd6)

            key_list.Add(strPefix & "KaiPage")
            keynm_list.Add("並べ替え1改ﾍﾟｰｼﾞ")
            If PI_Joken.KaiPage Then
                keyval_list.Add("1")
            Else
                keyval_list.Add("0")
            End If

            key_list.Add(strPefix & "DesignSheetNm")
            keynm_list.Add("デザインシート名")
            keyval_list.Add(PI_Joken.DesignSheetNm)

            '保存 運用設定テーブル
            For i As Integer = 0 To key_list.Count - 1
                ' Resetting Length empties the builder, so each pass sends one statement instead
                ' of accumulating all previous ones.
                sqlstr.Length = 0
                sqlstr.AppendLine("UPDATE C15_UNYO SET ")
                sqlstr.AppendLine(" KEY_NM = '" & Com06_ForSql(keynm_list(i), False) & "', ")
                sqlstr.AppendLine(" UNYO_VAL = '" & Com06_ForSql(keyval_list(i), False) & "', ")
                sqlstr.AppendLine(" MNT_YMD ='" & gcnnMain.GetSvrTime(False) & "', ")
                sqlstr.AppendLine(" INPMAN = '" & gstrInpMan & "', ")
                sqlstr.AppendLine(" CNTER = CNTER+1 ")
                sqlstr.AppendLine("WHERE ")
                sqlstr.AppendLine(" UNYO_KEY = '" & Com06_ForSql(key_list(i), False) & "' AND ")
                sqlstr.AppendLine(" TAN_CD = '' AND ")
                sqlstr.AppendLine(" PG_ID = 'LZ62' AND ")
                sqlstr.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' ")
                ErrRtn = gcnnMain.RunSql(sqlstr.ToString(), intError)

                ' RunSql fills intError, which is compared with 1. A successful UPDATE with any
                ' other value there is followed by an INSERT of the same key. Keys are written one
                ' at a time, so a failure stops the loop with the earlier keys already written.
                If ErrRtn = Com01Def.Com01Err.Ok And intError <> 1 Then

                    '運用設定テーブル追加
                    sqlstr.Length = 0
                    sqlstr.AppendLine("INSERT INTO C15_UNYO ")
                    sqlstr.AppendLine("(")
                    sqlstr.AppendLine(" KAISYA_CD, PG_ID, ")
                    sqlstr.AppendLine(" UNYO_KEY, ")
                    sqlstr.AppendLine(" KEY_NM, ")
                    sqlstr.AppendLine(" UNYO_VAL, ")
                    sqlstr.AppendLine(" TRK_YMD, ")
                    sqlstr.AppendLine(" MNT_YMD, ")
                    sqlstr.AppendLine(" INPMAN ")
                    sqlstr.AppendLine(") VALUES ( ")
                    sqlstr.AppendLine("'" & gstrKaiCd & "', 'LZ62', ")
                    sqlstr.AppendLine("'" & Com06_ForSql(key_list(i), False) & "', ")
                    sqlstr.AppendLine("'" & Com06_ForSql(keynm_list(i), False) & "', ")
                    sqlstr.AppendLine("'" & Com06_ForSql(keyval_list(i), False) & "', ")
                    sqlstr.AppendLine("'" & gcnnMain.GetSvrTime(False) & "', ")
                    sqlstr.AppendLine("'" & gcnnMain.GetSvrTime(False) & "', ")
                    sqlstr.AppendLine("'" & gstrInpMan & "' ")
                    sqlstr.AppendLine(")")
                    ErrRtn = gcnnMain.RunSql(sqlstr.ToString())

                    If ErrRtn <> 0 Then
                        PO_ErrMsg = "運用設定マスタの追加に失敗しました。"
                        Exit Try
                    End If

                ElseIf ErrRtn <> 0 Then
                    PO_ErrMsg = "運用設定マスタの更新に失敗しました。"
                    Exit Try
                End If

            Next

            SaveUserJoken = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        End Try
    End Function
    '****************************************************************
    '*  機能：ユーザー定義情報をテーブルから取得、set
    '****************************************************************

    Public Function SetUserJoken(ByVal PI_JokenNm As String,
                                   ByRef PO_ErrMsg As String) As Integer

        ' Returns 0 when m_Joken has been loaded from stored rows, and 15 when the slot has no
        ' rows, in which case m_Joken is reset to defaults. It returns -255 on any error, and when
        ' the name lookup reports 15, with a "deleted" message.
        SetUserJoken = -255

        Dim intError As Integer
        Dim intline As Integer
        Dim rsUnyo As DataSet = Nothing
        Dim dt As DataTable
        Dim dr As DataRow
        Dim strPefix As String

        Try
            PO_ErrMsg = ""

            intError = FK12_Joken.GetJokenNo(PI_JokenNm, intline, PO_ErrMsg)

            If intError < 0 Then Exit Try
            If intError = 15 Then
                PO_ErrMsg = "指定した条件は削除されています"
                Exit Try
            End If

            strPefix = "Joken" & intline & "_"

            rsUnyo = New DataSet
            ' ReadUserJoken fills rsUnyo with the rows for this prefix; a result of 15 leads to
            ' the defaults.
            intError = FK12_Joken.ReadUserJoken(strPefix, rsUnyo, PO_ErrMsg)
            If intError < 0 Then Exit Try
            If intError = 15 Then   'レコードが無い場合は標準定義
                m_Joken.Initialize()
                SetUserJoken = 15
                Exit Try
            End If

            ' UNYO_KEY is made the primary key so that each setting can be fetched with Rows.Find
            ' instead of a scan. This requires the keys to be unique within the slot.
            dt = rsUnyo.Tables(0)

            '条件設定
            dt.PrimaryKey = New DataColumn() {dt.Columns("UNYO_KEY")}

            '各項目をm_Jokenに登録
            With m_Joken
                ' Initialize runs first, so any key absent from the table keeps its default value
                ' because Find returns Nothing for it.
                .Initialize()
                dr = dt.Rows.Find(strPefix & "JokenNm")
                If Not dr Is Nothing Then
                    .JokenNm = dr("UNYO_VAL")
                End If

                ' Key(1) to Key(3) are restored to match what SaveUserJoken wrote; index 0 stays
                ' "".
                For i As Integer = 1 To .Key.Length - 1
                    dr = dt.Rows.Find(strPefix & "Key" & i)
                    If Not dr Is Nothing Then
                        .Key(i) = dr("UNYO_VAL")
                    End If
                Next

                For i As Integer = 0 To .GokeiOn.Length - 1
                    dr = dt.Rows.Find(strPefix & "GokeiOn" & i)
                    If Not dr Is Nothing Then
                        If CStr(dr("UNYO_VAL")) = "1" Then
                            .GokeiOn(i) = True
                        Else
                            .GokeiOn(i) = False
                        End If
                    End If
                Next

                dr = dt.Rows.Find(strPefix & "SyukeiGokei")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .SyukeiGokei = True
                    Else
                        .SyukeiGokei = False
                    End If
                End If

                dr = dt.Rows.Find(strPefix & "GokeiType")
                If Not dr Is Nothing Then
                    ' The stored numeric text is converted back to the enum: "2" yields Buhin.
                    .GokeiType = CStr(dr("UNYO_VAL"))
                End If

                dr = dt.Rows.Find(strPefix & "LineCount")
                If Not dr Is Nothing Then
                    .LineCount = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "MeisaiMemo")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .MeisaiMemo = True
                    Else
                        .MeisaiMemo = False
                    End If
                End If

                dr = dt.Rows.Find(strPefix & "Hyoji_1")
                If Not dr Is Nothing Then
                    ' Splits the stored ID list and skips only the empty piece after the trailing
                    ' comma. Example: "伝票No,,数量," gives four pieces, and three cells are added,
                    ' the middle one blank via MakeCellDef(""). Each AddHyoji assigns the next
                    ' column position.
                    Dim hyoji() As String = CStr(dr("UNYO_VAL")).Split(New String() {","}, StringSplitOptions.None)
                    For i As Integer = 0 To hyoji.Length - 1
                        If i = hyoji.Length - 1 And hyoji(i) = "" Then Exit For '末尾の「,」
                        .AddHyoji(1, MakeCellDef(hyoji(i)))
                    Next
                End If

                dr = dt.Rows.Find(strPefix & "Hyoji_2")
                If Not dr Is Nothing Then
                    Dim hyoji() As String = CStr(dr("UNYO_VAL")).Split(New String() {","}, StringSplitOptions.None)
                    For i As Integer = 0 To hyoji.Length - 1
                        If i = hyoji.Length - 1 And hyoji(i) = "" Then Exit For '末尾の「,」
                        .AddHyoji(2, MakeCellDef(hyoji(i)))
                    Next
                End If

                dr = dt.Rows.Find(strPefix & "DenNoFr")
                If Not dr Is Nothing Then
                    .DenNoFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "DenNoTo")
                If Not dr Is Nothing Then
                    .DenNoTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "KanseiHinCd")
                If Not dr Is Nothing Then
                    .KanseiHinCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "KanseiHinmei_Like")
                If Not dr Is Nothing Then
                    .KanseiHinmei_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "KanseiHinNm2_Like")
                If Not dr Is Nothing Then
                    .KanseiHinNm2_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "LotNo")
                If Not dr Is Nothing Then
                    .LotNo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "LotRenbanFr")
                If Not dr Is Nothing Then
                    .LotRenbanFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "LotRenbanTo")
                If Not dr Is Nothing Then
                    .LotRenbanTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "SellByYmdFr")
                If Not dr Is Nothing Then
                    .SellByYmdFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "SellByYmdTo")
                If Not dr Is Nothing Then
                    .SellByYmdTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "JigyouCd")
                If Not dr Is Nothing Then
                    .JigyouCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "BukaCd")
                If Not dr Is Nothing Then
                    .BukaCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "TanCd")
                If Not dr Is Nothing Then
                    .TanCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "KanseiSoukoCd")
                If Not dr Is Nothing Then
                    .KanseiSoukoCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "Memo_Like")
                If Not dr Is Nothing Then
                    .Memo_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "KanseiSurFr")
                If Not dr Is Nothing Then
                    .KanseiSurFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "KanseiSurTo")
                If Not dr Is Nothing Then
                    .KanseiSurTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "UkeTankaFr")
                If Not dr Is Nothing Then
                    .UkeTankaFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "UkeTankaTo")
                If Not dr Is Nothing Then
                    .UkeTankaTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "UkeKinFr")
                If Not dr Is Nothing Then
                    .UkeKinFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "UkeKinTo")
                If Not dr Is Nothing Then
                    .UkeKinTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "InpmanCd")
                If Not dr Is Nothing Then
                    .InpmanCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "ChgYmdFr")
                If Not dr Is Nothing Then
                    .ChgYmdFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "ChgYmdTo")
                If Not dr Is Nothing Then
                    .ChgYmdTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "DenkuCd")
                If Not dr Is Nothing Then
                    .DenkuCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "SoukoCd")
                If Not dr Is Nothing Then
                    .SoukoCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "HinCd")
                If Not dr Is Nothing Then
                    .HinCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "Hinmei_Like")
                If Not dr Is Nothing Then
                    .Hinmei_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "HinNm2_Like")
                If Not dr Is Nothing Then
                    .HinNm2_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "LotNo_FM")
                If Not dr Is Nothing Then
                    .LotNo_FM = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "LotRenbanFr_FM")
                If Not dr Is Nothing Then
                    .LotRenbanFr_FM = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "LotRenbanTo_FM")
                If Not dr Is Nothing Then
                    .LotRenbanTo_FM = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "SellByYmdFr_FM")
                If Not dr Is Nothing Then
                    .SellByYmdFr_FM = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "SellByYmdTo_FM")
                If Not dr Is Nothing Then
                    .SellByYmdTo_FM = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "HinSyuCd")
                If Not dr Is Nothing Then
                    .HinSyuCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "KouseiSurFr")
                If Not dr Is Nothing Then
                    .KouseiSurFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "KouseiSurTo")
                If Not dr Is Nothing Then
                    .KouseiSurTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "SurFr")
                If Not dr Is Nothing Then
                    .SurFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "SurTo")
                If Not dr Is Nothing Then
                    .SurTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "TankaFr")
                If Not dr Is Nothing Then
                    .TankaFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "TankaTo")
                If Not dr Is Nothing Then
                    .TankaTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "KinFr")
                If Not dr Is Nothing Then
                    .KinFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "KinTo")
                If Not dr Is Nothing Then
                    .KinTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "Bikou_Like")
                If Not dr Is Nothing Then
                    .Bikou_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "Mark")
                If Not dr Is Nothing Then
                    .Mark = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "HinKbn1")
                If Not dr Is Nothing Then
                    .HinKbn1 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "HinKbn2")
                If Not dr Is Nothing Then
                    .HinKbn2 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "HinKbn3")
                If Not dr Is Nothing Then
                    .HinKbn3 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "HinKbn4")
                If Not dr Is Nothing Then
                    .HinKbn4 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "HinKbn5")
                If Not dr Is Nothing Then
                    .HinKbn5 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "HinBnrCd1")
                If Not dr Is Nothing Then
                    .HinBnrCd1 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "HinBnrCd2")
                If Not dr Is Nothing Then
                    .HinBnrCd2 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "HinBnrCd3")
                If Not dr Is Nothing Then
                    .HinBnrCd3 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "HinBnrCd4")
                If Not dr Is Nothing Then
                    .HinBnrCd4 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "HinBnrCd5")
                If Not dr Is Nothing Then
                    .HinBnrCd5 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strPefix & "HinBnrCd6")
                If Not dr Is Nothing Then
                    .HinBnrCd6 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strPefix & "KaiPage")
                If Not dr Is Nothing Then
                    If CStr(dr("UNYO_VAL")) = "1" Then
                        .KaiPage = True
                    Else
                        .KaiPage = False
                    End If
                End If

                dr = dt.Rows.Find(strPefix & "DesignSheetNm")
                If Not dr Is Nothing Then
                    .DesignSheetNm = dr("UNYO_VAL")
                End If
            End With

            SetUserJoken = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Finally
            ' The inner Try swallows any Dispose error, so it cannot replace the result or message
            ' already set.
            Try
                If Not rsUnyo Is Nothing Then
                    rsUnyo.Dispose()
                End If

            Catch ex As Exception
                '処理なし
            End Try
        End Try
    End Function
    '****************************************************************
    '*  機能：定義されているセル項目ならCellDefを返す
    '****************************************************************
    Public Function MakeCellDef(ByVal PI_KoumokuID As String) As CellDef
        ' Starts from the Initialize defaults (left-aligned text, width 50, no format) with ID and
        ' display name both set to the passed ID. Each case then sets the result column (fieldNm),
        ' alignment or number type, width and date format. The fieldNm values refer to the column
        ' names and aliases in GetData's SELECT.
        Dim DefRet As CellDef

        DefRet = New CellDef
        DefRet.Initialize()
        DefRet.ID = PI_KoumokuID
        DefRet.JpnNm = PI_KoumokuID  'デフォルト

        Select Case PI_KoumokuID

            Case "伝票No"
                DefRet.fieldNm = "DEN_NO"
                DefRet.cellType = enmCellType.RightTxt
                DefRet.cellWidth = 70
            Case "受注No"
                DefRet.fieldNm = "JYU_NO"
                DefRet.cellType = enmCellType.RightTxt
                DefRet.cellWidth = 70
            Case "伝票日付"
                DefRet.fieldNm = "DEN_YMD"
                DefRet.cellWidth = 84
                DefRet.format = enmOutFormat.day
            Case "状況"
                DefRet.fieldNm = "PRD_STATE_NM"
                DefRet.cellWidth = 80
            Case "完成予定日"
                DefRet.fieldNm = "YOTEI_YMD"
                DefRet.cellWidth = 95
                DefRet.format = enmOutFormat.day
            Case "出庫日"
                DefRet.fieldNm = "START_YMD"
                DefRet.cellWidth = 84
                DefRet.format = enmOutFormat.day
            Case "入庫日"
                DefRet.fieldNm = "END_YMD"
                DefRet.cellWidth = 84
                DefRet.format = enmOutFormat.day
            Case "受注No-行No"
                DefRet.fieldNm = "JYU_NO_LINE_NO"
                DefRet.cellType = enmCellType.RightTxt
                DefRet.cellWidth = 100
            Case "受注数量"
                DefRet.fieldNm = "JYU_SUR"
                DefRet.cellType = enmCellType.Sur
                DefRet.cellWidth = 85
            Case "受注単価"
                DefRet.fieldNm = "JYU_TANKA"
                DefRet.cellType = enmCellType.Tnk
                DefRet.cellWidth = 85
            Case "受注金額"
                DefRet.fieldNm = "JYU_KIN"
                DefRet.cellType = enmCellType.Kin
                DefRet.cellWidth = 85
            Case "受注納期"
                DefRet.fieldNm = "JYU_NOUKI_YMD"
                DefRet.cellWidth = 84
                DefRet.format = enmOutFormat.day
            Case "振替先ｺｰﾄﾞ"
                DefRet.fieldNm = "KANSEIHIN_CD"
                DefRet.cellWidth = 110
            Case "振替先品名"
                DefRet.fieldNm = "KANSEI_HIN_NM"
                DefRet.cellWidth = 150
            Case "振替先規格"
                ' The heading is built from the global gstrKIKAKU_TITLE, so the label follows that
                ' setting instead of the item ID.
                DefRet.JpnNm = "振替先" & gstrKIKAKU_TITLE
                DefRet.fieldNm = "KANSEI_KIKAKU"
                DefRet.cellWidth = 110
            Case "振替先略名"
                DefRet.fieldNm = "KANSEI_HIN_RM"
                DefRet.cellWidth = 84
            Case "担当者ｺｰﾄﾞ"
                DefRet.fieldNm = "TAN_CD"
                DefRet.cellWidth = 40
            Case "担当者名"
                DefRet.fieldNm = "TAN_RM"
                DefRet.cellWidth = 90
            ' Two IDs share one definition. Both read the finished-side warehouse name, but each
            ' keeps its own ID as the display name.
            Case "振替先倉庫", "倉庫"
                DefRet.fieldNm = "KANSEI_SOUKO_RM"
                DefRet.cellWidth = 80
            Case "重量"
                DefRet.fieldNm = "KANSEI_JUR"
                DefRet.cellType = enmCellType.Jur
                DefRet.cellWidth = 85
            Case "数量"
                DefRet.fieldNm = "KANSEI_SUR"
                DefRet.cellType = enmCellType.Sur
                DefRet.cellWidth = 85
            Case "振替先LotNo"
                DefRet.fieldNm = "KANSEI_LOT_NO"
                DefRet.cellWidth = 100
            Case "振替先Lot連番"
                DefRet.fieldNm = "KANSEI_LOT_RENBAN"
                DefRet.cellType = enmCellType.RightTxt
                DefRet.cellWidth = 100
            Case "振替先賞味期限"
                DefRet.fieldNm = "SELL_BY_YMD_FS"
                DefRet.cellWidth = 110
                DefRet.format = enmOutFormat.day
            Case "受入単価"
                DefRet.fieldNm = "UKE_TANKA"
                DefRet.cellType = enmCellType.Tnk
                DefRet.cellWidth = 85
            Case "受入金額"
                DefRet.fieldNm = "UKE_KIN"
                DefRet.cellType = enmCellType.Kin
                DefRet.cellWidth = 85
            Case "備考"
                DefRet.fieldNm = "KANSEI_BIKOU"
                DefRet.cellWidth = 150
            Case "メモ"
                DefRet.fieldNm = "MEMO"
                DefRet.cellWidth = 150
            Case "行No"
                DefRet.fieldNm = "LINE_NO"
                DefRet.cellType = enmCellType.RightTxt
                DefRet.cellWidth = 54
            Case "伝区"
                DefRet.fieldNm = "DENKU_RM"
                DefRet.cellWidth = 54
            Case "振替元ｺｰﾄﾞ"
                DefRet.fieldNm = "HIN_CD"
                DefRet.cellWidth = 110
            Case "振替元品名"
                DefRet.fieldNm = "HIN_NM1"
                DefRet.cellWidth = 150
            Case "振替元略名"
                DefRet.fieldNm = "HIN_RM"
                DefRet.cellWidth = 150
            Case "振替元規格"
                DefRet.JpnNm = gstrKIKAKU_TITLE
                DefRet.fieldNm = "KIKAKU"
                DefRet.cellWidth = 110

            Case "振替元倉庫"
                DefRet.fieldNm = "SOUKO_RM"
                DefRet.cellWidth = 80

            Case "構成数量"
                DefRet.fieldNm = "KOUSEI_SUR"
                DefRet.cellType = enmCellType.Sur
                DefRet.cellWidth = 85
            Case "振替元LotNo"
                DefRet.fieldNm = "LOT_NO"
                DefRet.cellWidth = 100
            Case "振替元Lot連番"
                DefRet.fieldNm = "LOT_RENBAN"
                DefRet.cellType = enmCellType.RightTxt
                DefRet.cellWidth = 100

            Case "振替元賞味期限"
                DefRet.fieldNm = "SELL_BY_YMD"
                DefRet.cellWidth = 110
                DefRet.format = enmOutFormat.day
            Case "所要数量"
                DefRet.fieldNm = "SUR"
                DefRet.cellType = enmCellType.Sur
                DefRet.cellWidth = 85
            Case "所要重量"
                DefRet.fieldNm = "JUR"
                DefRet.cellType = enmCellType.Jur
                DefRet.cellWidth = 85
            Case "単位"
                DefRet.fieldNm = "TANI_NM"
                DefRet.cellWidth = 60
            Case "重量単位", "重単"
                DefRet.fieldNm = "JUR_TANI_NM"
                DefRet.cellWidth = 60
            Case "払出単価"
                DefRet.fieldNm = "TANKA"
                DefRet.cellType = enmCellType.Tnk
                DefRet.cellWidth = 85
            Case "種別"
                DefRet.fieldNm = "HIN_SYU_RM"
                DefRet.cellWidth = 60
            Case "払出金額"
                DefRet.fieldNm = "KIN"
                DefRet.cellType = enmCellType.Kin
                DefRet.cellWidth = 85
            Case "振替元備考１"
                DefRet.fieldNm = "BIKOU"
                DefRet.cellWidth = 150
            Case "振替元備考２"
                DefRet.fieldNm = "BIKOU2"
                DefRet.cellWidth = 150
            Case "ﾏｰｸ"
                DefRet.fieldNm = "CHECK_MK"
                DefRet.cellWidth = 60
            Case "更新日"
                DefRet.fieldNm = "CHG_YMD"
                DefRet.cellWidth = 84

            ' Classification headings come from the globals gstrHIN_BNR1 to gstrHIN_BNR6, while
            ' the data comes from the HIN_BNR_NM1 to HIN_BNR_NM6 columns of GetData.
            Case "商品分類１"
                DefRet.JpnNm = gstrHIN_BNR1
                DefRet.fieldNm = "HIN_BNR_NM1"
                DefRet.cellWidth = 100
            Case "商品分類２"
                DefRet.JpnNm = gstrHIN_BNR2
                DefRet.fieldNm = "HIN_BNR_NM2"
                DefRet.cellWidth = 100
            Case "商品分類３"
                DefRet.JpnNm = gstrHIN_BNR3
                DefRet.fieldNm = "HIN_BNR_NM3"
                DefRet.cellWidth = 100
            Case "商品分類４"
                DefRet.JpnNm = gstrHIN_BNR4
                DefRet.fieldNm = "HIN_BNR_NM4"
                DefRet.cellWidth = 100
            Case "商品分類５"
                DefRet.JpnNm = gstrHIN_BNR5
                DefRet.fieldNm = "HIN_BNR_NM5"
                DefRet.cellWidth = 100
            Case "商品分類６"
                DefRet.JpnNm = gstrHIN_BNR6
                DefRet.fieldNm = "HIN_BNR_NM6"
                DefRet.cellWidth = 100
            ' An empty ID produces a spacer cell: no field, default width, and a full-width space
            ' as its heading.
            Case ""
                DefRet.JpnNm = "　"

            ' An unknown ID shows a message but still returns a cell whose heading is the ID and
            ' whose fieldNm is empty, so loading an old stored list continues instead of failing.
            Case Else
                '項目定義なし エラー
                MessageBox.Show(PI_KoumokuID & "は定義されていません")
        End Select

        Return (DefRet)
    End Function
    '****************************************************************
    '*  機能：デフォルト条件をm_Jokenに設定
    '****************************************************************
    Public Function SetDefaultJoken(ByVal PI_JokenNm As String,
                                    ByRef PO_ErrMsg As String) As Integer

        ' Resets m_Joken and fills one of the named presets. In the two-line presets, calls
        ' alternate between row 1 and row 2, so each column index pairs a row-1 item with the
        ' row-2 item below it. Example: "伝票No" gets position (0,0) and "担当者名" gets (0,1).
        SetDefaultJoken = -255

        Try
            PO_ErrMsg = ""

            m_Joken.Initialize()

            Select Case PI_JokenNm
                Case "振替先別振替明細表(２行形式)"
                    With m_Joken
                        .JokenNm = "振替先別振替明細表(２行形式)"
                        .DesignSheetNm = "振替先別振替明細表２"
                        .Key(1) = "振替先"
                        .Key(2) = "入庫日"
                        .Key(3) = ""
                        .LineCount = 2
                        ' The office filter is preset to the login office only when the global
                        ' setting asks for it; otherwise it stays empty, meaning all offices.
                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("伝票No"))
                        .AddHyoji(2, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("振替先ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("入庫日"))
                        .AddHyoji(1, MakeCellDef("振替先品名"))
                        .AddHyoji(2, MakeCellDef("振替先規格"))
                        .AddHyoji(1, MakeCellDef("振替先LotNo"))
                        .AddHyoji(2, MakeCellDef("振替先賞味期限"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(2, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("受入単価"))
                        .AddHyoji(2, MakeCellDef("受入金額"))
                        .AddHyoji(1, MakeCellDef("倉庫"))
                        .AddHyoji(2, MakeCellDef("備考"))
                        .AddHyoji(1, MakeCellDef("振替元ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("出庫日"))
                        .AddHyoji(1, MakeCellDef("振替元品名"))
                        .AddHyoji(2, MakeCellDef("振替元規格"))
                        .AddHyoji(1, MakeCellDef("振替元LotNo"))
                        .AddHyoji(2, MakeCellDef("振替元賞味期限"))
                        .AddHyoji(1, MakeCellDef("所要重量"))
                        .AddHyoji(2, MakeCellDef("所要数量"))
                        .AddHyoji(1, MakeCellDef("振替元倉庫"))
                        .AddHyoji(2, MakeCellDef("振替元備考１"))
                    End With

                Case "振替元別振替明細表(２行形式)"
                    With m_Joken
                        .JokenNm = "振替元別振替明細表(２行形式)"
                        .DesignSheetNm = "振替元別振替明細表２"
                        .Key(1) = "振替元"
                        .Key(2) = "出庫日"
                        .Key(3) = ""
                        .LineCount = 2
                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("伝票No"))
                        .AddHyoji(2, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("振替元ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("出庫日"))
                        .AddHyoji(1, MakeCellDef("振替元品名"))
                        .AddHyoji(2, MakeCellDef("振替元規格"))
                        .AddHyoji(1, MakeCellDef("振替元LotNo"))
                        .AddHyoji(2, MakeCellDef("振替元賞味期限"))
                        .AddHyoji(1, MakeCellDef("所要重量"))
                        .AddHyoji(2, MakeCellDef("所要数量"))
                        .AddHyoji(1, MakeCellDef("振替元倉庫"))
                        .AddHyoji(2, MakeCellDef("振替元備考１"))
                        .AddHyoji(1, MakeCellDef("振替先ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("入庫日"))
                        .AddHyoji(1, MakeCellDef("振替先品名"))
                        .AddHyoji(2, MakeCellDef("振替先規格"))
                        .AddHyoji(1, MakeCellDef("振替先LotNo"))
                        .AddHyoji(2, MakeCellDef("振替先賞味期限"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(2, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("受入単価"))
                        .AddHyoji(2, MakeCellDef("受入金額"))
                        .AddHyoji(1, MakeCellDef("倉庫"))
                        .AddHyoji(2, MakeCellDef("備考"))
                    End With

                ' One-line presets add every item to row 1, so each item gets its own column index
                ' from 0 to 11.
                Case "振替先別振替明細表(１行形式)"
                    With m_Joken
                        .JokenNm = "振替先別振替明細表(１行形式)"
                        .DesignSheetNm = "振替先別振替明細表１"
                        .Key(1) = "振替先"
                        .Key(2) = "入庫日"
                        .Key(3) = ""
                        .LineCount = 1
                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("伝票No"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("振替先ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("振替先品名"))
                        .AddHyoji(1, MakeCellDef("振替先規格"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("入庫日"))
                        .AddHyoji(1, MakeCellDef("振替元ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("振替元品名"))
                        .AddHyoji(1, MakeCellDef("振替元規格"))
                        .AddHyoji(1, MakeCellDef("所要数量"))
                        .AddHyoji(1, MakeCellDef("出庫日"))
                    End With

                Case "振替元別振替明細表(１行形式)"
                    With m_Joken
                        .JokenNm = "振替元別振替明細表(１行形式)"
                        .DesignSheetNm = "振替元別振替明細表１"
                        .Key(1) = "振替元"
                        .Key(2) = "出庫日"
                        .Key(3) = ""
                        .LineCount = 1
                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("伝票No"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("振替元ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("振替元品名"))
                        .AddHyoji(1, MakeCellDef("振替元規格"))
                        .AddHyoji(1, MakeCellDef("所要数量"))
                        .AddHyoji(1, MakeCellDef("出庫日"))
                        .AddHyoji(1, MakeCellDef("振替先ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("振替先品名"))
                        .AddHyoji(1, MakeCellDef("振替先規格"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("入庫日"))
                    End With

                ' Summary presets define no display items. Instead, SyukeiGokei is set, and
                ' GokeiType picks what MakeGokeiSQL sums: Kansei sums header values without
                ' joining B, and Buhin sums detail values.
                Case "振替先合計表"
                    With m_Joken
                        .JokenNm = "振替先合計表"
                        .DesignSheetNm = "振替合計表"
                        .Key(1) = "振替先"
                        .Key(2) = ""
                        .Key(3) = ""
                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .SyukeiGokei = True
                        .GokeiType = enmGokeiType.Kansei
                    End With

                Case "振替元合計表"
                    With m_Joken
                        .JokenNm = "振替元合計表"
                        .DesignSheetNm = "振替合計表"
                        .Key(1) = "振替元"
                        .Key(2) = ""
                        .Key(3) = ""
                        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .SyukeiGokei = True
                        .GokeiType = enmGokeiType.Buhin
                    End With

                ' Unknown names return -255 with a message, and m_Joken has already been reset by
                ' Initialize.
                Case Else
                    PO_ErrMsg = "指定されたデフォルト条件はありません"
                    Exit Try
            End Select

            SetDefaultJoken = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        End Try
    End Function
    '****************************************************************
    '*  機能：並べ替えコンボの項目設定
    '****************************************************************
    Public Sub SetSortCombo(ByRef PO_Combo1 As Ctl_GcColorCombo,
                            ByRef PO_Combo2 As Ctl_GcColorCombo,
                            ByRef PO_Combo3 As Ctl_GcColorCombo)
        ' Fills the three sort combos with the same labels the Select Case blocks in GetData and
        ' MakeGokeiSQL expect, passing each label as both AddList arguments. Adding a new sort
        ' option means adding it there as well.
        Dim strErrMsg As String = ""

        Try
            Dim cmbTarget As Ctl_GcColorCombo

            For i As Integer = 1 To 3
                Select Case i
                    Case 1
                        cmbTarget = PO_Combo1
                    Case 2
                        cmbTarget = PO_Combo2
                    Case Else
                        cmbTarget = PO_Combo3
                End Select

                With cmbTarget
                    .Items.Clear()
                    ' Only combos 2 and 3 get a leading blank entry, so the first sort key can
                    ' never be empty, which the comma placement in GetData relies on.
                    If i <> 1 Then
                        .AddList("", "")
                    End If
                    .AddList("振替先", "振替先")
                    .AddList("振替先LotNo", "振替先LotNo")
                    .AddList("伝票No", "伝票No")
                    .AddList("伝票日付", "伝票日付")
                    .AddList("出庫日", "出庫日")
                    .AddList("入庫日", "入庫日")
                    .AddList("担当者", "担当者")
                    .AddList("振替元", "振替元")
                    .AddList("振替元LotNo", "振替元LotNo")
                End With
            Next

            ' Index 0 selects "振替先" in the first combo and the blank entry in the other two.
            PO_Combo1.SelectedIndex = 0
            PO_Combo2.SelectedIndex = 0
            PO_Combo3.SelectedIndex = 0

        Catch ex As Exception
            strErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品振替明細表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub
    '****************************************************************
    '*  機能：データ出力用ＳＱＬ作成・抽出
    '****************************************************************
    Public Function GetExportData(ByRef PO_ds As System.Data.DataSet, ByRef PO_ErrMsg As String) As Integer
        ' Builds an export query from the column and sort choices held in FK12 globals, applying
        ' the same MakeJokenSQL filters as the report. Returns 0 on success and -255 with
        ' PO_ErrMsg set on failure.
        Dim strSQL As New StringBuilder
        Dim strCols As String

        GetExportData = -255

        Try
            PO_ErrMsg = ""

            '出力項目
            strCols = ""
            ' Joins the chosen SQL column expressions with ", ". At least one must be chosen,
            ' because the line before the list ends in a comma.
            For i As Integer = 0 To UBound(FK12.gusrFK12_ColSelect)
                If strCols <> "" Then
                    strCols &= ", "
                End If
                strCols &= FK12.gusrFK12_ColSelect(i).SqlColNm
            Next

            strSQL.AppendLine("SELECT DISTINCT ")
            ' DATA_NO and LINE_NO are selected explicitly because SELECT DISTINCT requires every
            ' ORDER BY item to appear in the select list, and both are always sorted on below.
            strSQL.AppendLine(" B.DATA_NO, B.LINE_NO, ")
            strSQL.AppendLine(strCols)
            strSQL.AppendLine("FROM ")
            ' Uses a fixed join list instead of MakeJoinTblSQL. B and DN are always INNER joined,
            ' and office and section masters are added, so component filters from MakeJokenSQL
            ' always have B available. Here KanSO is matched on B.SOUKO_CD.
            strSQL.AppendLine("D61_PRD_HD AS H ")
            strSQL.AppendLine("INNER JOIN D62_PRD_BD AS B ON  B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("INNER JOIN M52_HIN AS KanHN ON  KanHN.HIN_CD = H.KANSEIHIN_CD AND KanHN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M50_SOUKO AS KanSO ON  KanSO.SOUKO_CD = B.SOUKO_CD AND KanSO.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("INNER JOIN C06_DENKU AS DN ON  DN.DENKU_CD = B.DENKU_CD AND DN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M28_BUKA AS BK ON BK.BUKA_CD = H.BUKA_CD AND BK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = H.JIGYOU_CD AND JG.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M62_HIN_SYU AS HNS ON  HNS.HIN_SYU_CD = B.HIN_SYU_CD AND HNS.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M50_SOUKO AS SO ON  SO.SOUKO_CD = B.SOUKO_CD AND SO.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB1 ON  KanHNB1.HIN_BNR_KBN = '1' AND  KanHNB1.HIN_BNR_CD = KanHN.HIN_BNR_CD1 AND KanHNB1.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB2 ON  KanHNB2.HIN_BNR_KBN = '2' AND  KanHNB2.HIN_BNR_CD = KanHN.HIN_BNR_CD2 AND KanHNB2.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB3 ON  KanHNB3.HIN_BNR_KBN = '3' AND  KanHNB3.HIN_BNR_CD = KanHN.HIN_BNR_CD3 AND KanHNB3.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB4 ON  KanHNB4.HIN_BNR_KBN = '4' AND  KanHNB4.HIN_BNR_CD = KanHN.HIN_BNR_CD4 AND KanHNB4.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB5 ON  KanHNB5.HIN_BNR_KBN = '5' AND  KanHNB5.HIN_BNR_CD = KanHN.HIN_BNR_CD5 AND KanHNB5.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("LEFT JOIN M51_HIN_BNR AS KanHNB6 ON  KanHNB6.HIN_BNR_KBN = '6' AND  KanHNB6.HIN_BNR_CD = KanHN.HIN_BNR_CD6 AND KanHNB6.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("WHERE " & MakeJokenSQL())
            strSQL.AppendLine("H.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQL.AppendLine("ORDER BY ")
            ' Each chosen sort column is followed by its direction and a comma, so the list always
            ' closes with B.DATA_NO. Example: column "H.DEN_YMD" with type "DESC" gives "H.DEN_YMD
            ' DESC, B.DATA_NO ASC , B.LINE_NO ASC".
            For i As Integer = 0 To 2
                If FK12.gintFK12_SortCol(i) <> "" Then
                    strSQL.AppendLine(FK12.gintFK12_SortCol(i) & " " & FK12.gstrFK12_SortType(i) & ", ")
                End If
            Next
            strSQL.AppendLine(" B.DATA_NO ASC ")
            ' LINE_NO is appended only when it is not already one of the chosen sort columns,
            ' since SQL Server rejects a column listed twice in ORDER BY.
            If Trim(FK12.gintFK12_SortCol(0)) <> "B.LINE_NO" _
                And Trim(FK12.gintFK12_SortCol(1)) <> "B.LINE_NO" _
                And Trim(FK12.gintFK12_SortCol(2)) <> "B.LINE_NO" Then
                strSQL.AppendLine(" , B.LINE_NO ASC")
            End If

            If gcnnMain.ExecuteAdapter(strSQL.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "振替データの読み込みに失敗しました"
                Exit Try
            End If

            GetExportData = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        End Try
    End Function


    ''' <summary>
    ''' Holds all search, sort, display and layout settings for one condition. Filters are strings
    ''' where empty means "no filter", and numeric ones are parsed by CDec only when the SQL is
    ''' built. The arrays and lists are Nothing until Initialize runs, so every use goes through
    ''' Initialize first, as SetDefaultJoken and SetUserJoken do.
    ''' </summary>
    Public Structure Joken
        Dim DenYmdFr As String           '伝票日付From
        Dim DenYmdTo As String           '伝票日付To
        Dim StartYmdFr As String           '出庫日From
        Dim StartYmdTo As String           '出庫日To
        Dim EndYmdFr As String           '入庫日From
        Dim EndYmdTo As String           '入庫日To
        ''' <summary>
        ''' Filled by GetData for indexes 1 to 3 with the result column of each sort key; index 0 is
        ''' unused.
        ''' </summary>
        Dim ColNm_Key() As String        'ソートしているカラム名
        Dim ColNm_KeyRm() As String        'ソートしているカラム名 略名Rmがあればそちらをセット
        Dim ColNm_KeyIsDate() As Boolean
        Dim JokenNm As String   '条件名
        ''' <summary>
        ''' Indexes 1 to 3 hold the sort labels matched in GetData, MakeGokeiSQL and SetOtherValue;
        ''' index 0 is unused, and "" means no key at that level.
        ''' </summary>
        Dim Key() As String              '並べ替え順
        Dim GokeiOn() As Boolean         '合計表示
        Dim SyukeiGokei As Boolean       '集計表示
        ''' <summary>
        ''' Decides which tables are joined and which quantity and amount are summed: Kansei uses
        ''' header values without B, Buhin uses detail values.
        ''' </summary>
        Dim GokeiType As enmGokeiType      '合計表タイプ
        ''' <summary>
        ''' Either 1 or 2, and chooses the trimming rule GetData applies to the display lists.
        ''' </summary>
        Dim LineCount As Integer         '印字行数タイプ１or２
        Dim MeisaiMemo As Boolean        'メモ行を印字するかしないか
        Dim Hyoji_1 As List(Of CellDef)   '2行形式一行目の表示項目
        Dim Hyoji_2 As List(Of CellDef)   '2行形式2行目の表示項目
        Dim DenNoFr As String    '伝票NoFrom
        Dim DenNoTo As String    '伝票NoTo
        Dim KanseiHinCd As String    '振替先品コード
        Dim KanseiHinmei_Like As String    '完成品名
        Dim KanseiHinNm2_Like As String    '規格・型番
        Dim LotNo As String    '完成品Ｌｏｔ№
        Dim LotRenbanFr As String      '完成品Ｌｏｔ連番From
        Dim LotRenbanTo As String      '完成品Ｌｏｔ連番To
        Dim SellByYmdFr As String      '完成品賞味期限From
        Dim SellByYmdTo As String      '完成品賞味期限To

        Dim JigyouCd As String             '事業所
        Dim BukaCd As String               '部課
        Dim TanCd As String                '担当者
        Dim KanseiSoukoCd As String              '完成品倉庫
        Dim Memo_Like As String            'メモ
        Dim KanseiSurFr As String              '完成品数量From
        Dim KanseiSurTo As String              '完成品量To
        Dim UkeTankaFr As String            '受払単価From
        Dim UkeTankaTo As String            '受払単価To
        Dim UkeKinFr As String             '受払金額From
        Dim UkeKinTo As String             '受払金額To
        Dim InpmanCd As String             '入力者
        Dim ChgYmdFr As String             '更新日
        Dim ChgYmdTo As String             '更新日
        Dim DenkuCd As String             '伝区
        Dim SoukoCd As String             '部品倉庫
        Dim HinCd As String               '部品コード
        Dim Hinmei_Like As String          '部品名
        Dim HinNm2_Like As String          '部品名２
        Dim LotNo_FM As String    '部品Ｌｏｔ№
        Dim LotRenbanFr_FM As String      '部品Ｌｏｔ連番From
        Dim LotRenbanTo_FM As String      '部品Ｌｏｔ連番To
        Dim SellByYmdFr_FM As String     '部品賞味期限From
        Dim SellByYmdTo_FM As String     '部品賞味期限To
        Dim HinSyuCd As String            '品種区分
        Dim KouseiSurFr As String             '構成数量From
        Dim KouseiSurTo As String             '構成数量To
        Dim SurFr As String     '払出数量From
        Dim SurTo As String     '払出数量To
        Dim TankaFr As String     '払出単価From
        Dim TankaTo As String     '払出単価To
        Dim KinFr As String     '払出金額From
        Dim KinTo As String     '払出金額To
        Dim Bikou_Like As String     '備考
        Dim Mark As String     'マーク付き
        Dim HinKbn1 As String        '商品区分
        Dim HinKbn2 As String        '商品区分
        Dim HinKbn3 As String        '商品区分
        Dim HinKbn4 As String        '商品区分
        Dim HinKbn5 As String        '商品区分
        Dim HinBnrCd1 As String        '商品分類
        Dim HinBnrCd2 As String        '商品分類
        Dim HinBnrCd3 As String        '商品分類
        Dim HinBnrCd4 As String        '商品分類
        Dim HinBnrCd5 As String        '商品分類
        Dim HinBnrCd6 As String        '商品分類
        Dim KaiPage As Boolean     '1改ページするかしないか
        Dim DesignSheetNm As String        'デザインシート名

        Sub Initialize()
            DenYmdFr = ""
            DenYmdTo = ""
            StartYmdFr = ""
            StartYmdTo = ""
            EndYmdFr = ""
            EndYmdTo = ""
            ColNm_Key = New String() {"", "", "", ""}
            ColNm_KeyRm = New String() {"", "", "", ""}
            ' Boolean(3) declares upper bound 3, giving four elements like the other arrays here.
            ColNm_KeyIsDate = New Boolean(3) {}
            JokenNm = ""
            Key = New String() {"", "", "", ""}
            ' Four flags; the first two default to on. SaveUserJoken and SetUserJoken persist all
            ' four by index.
            GokeiOn = New Boolean() {True, True, False, False}
            SyukeiGokei = False
            GokeiType = enmGokeiType.none
            LineCount = 2
            MeisaiMemo = False
            Hyoji_1 = New List(Of CellDef)
            Hyoji_2 = New List(Of CellDef)
            DenNoFr = ""
            DenNoTo = ""
            KanseiHinCd = ""
            KanseiHinmei_Like = ""
            KanseiHinNm2_Like = ""
            LotNo = ""
            LotRenbanFr = ""
            LotRenbanTo = ""
            SellByYmdFr = ""
            SellByYmdTo = ""
            JigyouCd = ""
            BukaCd = ""
            TanCd = ""
            KanseiSoukoCd = ""
            Memo_Like = ""
            KanseiSurFr = ""
            KanseiSurTo = ""
            UkeTankaFr = ""
            UkeTankaTo = ""
            UkeKinFr = ""
            UkeKinTo = ""
            InpmanCd = ""
            ChgYmdFr = ""
            ChgYmdTo = ""
            DenkuCd = ""
            SoukoCd = ""
            HinCd = ""
            Hinmei_Like = ""
            HinNm2_Like = ""
            LotNo_FM = ""
            LotRenbanFr_FM = ""
            LotRenbanTo_FM = ""
            SellByYmdFr_FM = ""
            SellByYmdTo_FM = ""
            HinSyuCd = ""
            KouseiSurFr = ""
            KouseiSurTo = ""
            SurFr = ""
            SurTo = ""
            TankaFr = ""
            TankaTo = ""
            KinFr = ""
            KinTo = ""
            Bikou_Like = ""
            Mark = ""
            HinKbn1 = ""
            HinKbn2 = ""
            HinKbn3 = ""
            HinKbn4 = ""
            HinKbn5 = ""
            HinBnrCd1 = ""
            HinBnrCd2 = ""
            HinBnrCd3 = ""
            HinBnrCd4 = ""
            HinBnrCd5 = ""
            HinBnrCd6 = ""
            KaiPage = False
            DesignSheetNm = ""
        End Sub

        ''' <summary>
        ''' Any number other than 2 goes to row 1. The cell's X becomes its index in the target
        ''' list, and Y is 0 or 1 for the row, so insertion order decides layout position.
        ''' </summary>
        Sub AddHyoji(ByVal PI_hyojiNo As Integer, ByVal PI_cellDef As CellDef)

            If PI_hyojiNo = 2 Then
                PI_cellDef.pt.X = Hyoji_2.Count
                PI_cellDef.pt.Y = 1
                Hyoji_2.Add(PI_cellDef)
            Else
                PI_cellDef.pt.X = Hyoji_1.Count
                PI_cellDef.pt.Y = 0
                Hyoji_1.Add(PI_cellDef)
            End If

        End Sub
    End Structure

    '構成品集計で必要
    Public Structure GoukeiStruct
        ''' <summary>
        ''' Running total for one group level in SetOtherValue, carrying the key codes and names to
        ''' copy into the subtotal row.
        ''' </summary>
        Dim Key1Cd As String
        Dim Key1Nm As String
        Dim Key2Cd As String
        Dim Key2Nm As String
        Dim Key3Cd As String
        Dim Key3Nm As String
        Dim Sur As Decimal
        Dim Kin As Decimal

        ''' <summary>小計クラスを初期化します</summary>
        Public Sub Initialize(Optional ByVal PI_Key1Cd As String = "", Optional ByVal PI_Key1Nm As String = "",
                              Optional ByVal PI_Key2Cd As String = "", Optional ByVal PI_Key2Nm As String = "",
                              Optional ByVal PI_Key3Cd As String = "", Optional ByVal PI_Key3Nm As String = "")
            ' Resets both sums to zero and sets the group's keys; arguments left out become "".
            Key1Cd = PI_Key1Cd
            Key1Nm = PI_Key1Nm
            Key2Cd = PI_Key2Cd
            Key2Nm = PI_Key2Nm
            Key3Cd = PI_Key3Cd
            Key3Nm = PI_Key3Nm
            Sur = 0
            Kin = 0
        End Sub

        ''' <summary>小計クラスに
        ''' dataRowの足し込む値をセットします ''' </summary>
        Public Sub SetValueFromDataRow(ByRef PI_DataRow As DataRow)
            ' Adds the row's summed quantity and amount; the row must come from MakeGokeiSQL so
            ' that SUR and TARGET_KIN exist.
            Sur += CDec(PI_DataRow("SUR"))
            Kin += CDec(PI_DataRow("TARGET_KIN"))
        End Sub

        ''' <summary>GoukeiStructをDataRowにセットします ''' </summary>
        Public Sub SetDataRow(ByVal PI_KeyNo As Integer, ByRef PO_DataRow As DataRow)
            ' Flag 1 marks a subtotal row. After the keys are copied, the name column of the given
            ' level is replaced with "計", so level 2 keeps KEY1 and KEY2 codes with "計" in
            ' KEY2_NM.
            PO_DataRow("KEY_KEI_FL") = 1
            PO_DataRow("KEY1_CD") = Key1Cd
            PO_DataRow("KEY1_NM") = Key1Nm
            PO_DataRow("KEY2_CD") = Key2Cd
            PO_DataRow("KEY2_NM") = Key2Nm
            PO_DataRow("KEY3_CD") = Key3Cd
            PO_DataRow("KEY3_NM") = Key3Nm
            Select Case (PI_KeyNo)
                Case 1
                    PO_DataRow("KEY1_NM") = "計"
                Case 2
                    PO_DataRow("KEY2_NM") = "計"
                Case 3
                    PO_DataRow("KEY3_NM") = "計"
            End Select
            PO_DataRow("SUR") = Sur
            PO_DataRow("TARGET_KIN") = Kin
        End Sub
    End Structure

    Public Structure CellDef
        ''' <summary>
        ''' Grid position set by AddHyoji: X is the column index within its row, and Y is 0 for the
        ''' first row and 1 for the second.
        ''' </summary>
        Dim pt As Point
        Dim ID As String        '項目名称
        Dim JpnNm As String        '項目名称
        Dim fieldNm As String        '項目名称
        Dim cellType As enmCellType
        Dim cellWidth As Integer       'セル幅
        Dim format As enmOutFormat     '書式

        ''' <summary>
        ''' Defaults used by MakeCellDef before its per-item overrides; unless overridden, a cell is
        ''' left-aligned, 50 wide and unformatted.
        ''' </summary>
        Sub Initialize()
            pt = New Point(0, 0)
            ID = ""
            JpnNm = " "
            fieldNm = ""
            cellType = enmCellType.LeftTxt
            cellWidth = 50
            format = enmOutFormat.none
        End Sub
    End Structure

    Public Enum enmCellType
        LeftTxt = 0   '左詰め文字列
        RightTxt = 1   '右詰め文字列
        CenterTxt = 2   '中央揃え文字列
        Jur = 3   '重量
        Sur = 4   '数量
        Tnk = 5   '単価
        Kin = 6    '金額
    End Enum
    ''' <summary>
    ''' Values are implicit: none is 0, Kansei 1 and Buhin 2. SaveUserJoken stores them as that
    ''' numeric text, so reordering members would change what stored conditions mean.
    ''' </summary>
    Public Enum enmGokeiType

        none
        Kansei
        Buhin

    End Enum

    ''' <summary>
    ''' MakeCellDef sets day on the date-valued items it defines.
    ''' </summary>
    Public Enum enmOutFormat

        none
        day

    End Enum
End Module

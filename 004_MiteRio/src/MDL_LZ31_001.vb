''' <summary>
''' Builds the data for two stocktaking reports in a per-terminal work table, WLZ31_TANALIST, and
''' reads it back for printing. Callers fill m_Joken with the conditions and then call
''' FncMakeWkTbl_1. That call turns the conditions into the shared WHERE fragment m_JokenSql, clears
''' this terminal's work rows and refills them through a fixed chain of INSERT and UPDATE steps,
''' checking for cancel between stages. GetData_TanaList must run afterwards, because it reads the
''' same work rows and reuses m_JokenSql, returning detail rows plus one warehouse total row. The
''' work-table and read functions return 0 on success and -255 on failure, leaving the reason in
''' PO_ErrMsg.
''' </summary>
Module MDL_LZ31_001
    ''' <summary>
    ''' Selects which report is built. TanaMaeList loads only the opening balances and history
    ''' totals, while TanaList also pulls counted quantities, remarks and check marks. Each value
    ''' also switches on a different zero-exclusion filter.
    ''' </summary>
    Public Enum TyohyoSyu
        TanaMaeList = 0     '棚卸前リスト
        TanaList = 1        '棚卸リスト
    End Enum

    ''' <summary>
    ''' Filter on the work row's CHECK_MK: MarkOn keeps '1', MarkOff keeps '0', and MarkAll adds no
    ''' condition at all (see SubMakeJokenSql).
    ''' </summary>
    Public Enum Mark
        MarkAll = 0         'すべて
        MarkOn = 1          'チェックマークあり
        MarkOff = 2         'チェックマークなし
    End Enum


    ''' <summary>
    ''' Report conditions that every SQL builder here reads through m_Joken. An empty text field
    ''' leaves its condition out of the SQL, except SoukoCd and TanaYmd, which the later steps
    ''' always compare against; SoukoRm only feeds the total row's label.
    ''' </summary>
    Public Structure Joken
        Public Tyohyo As TyohyoSyu      '帳票種類
        Public TanaYmd As String              '棚卸日
        Public SoukoCd As String              '倉庫コード
        Public SoukoRm As String              '倉庫名
        Public HinBnrCd1 As String          '品分類コード１
        Public HinBnrCd2 As String          '品分類コード２
        Public HinBnrCd3 As String          '品分類コード３
        Public HinBnrCd4 As String          '品分類コード４
        Public HinBnrCd5 As String          '品分類コード５
        Public HinBnrCd6 As String          '品分類コード６
        Public HinCdFr As String            '品コード　開始
        Public HinCdTo As String            '品コード　終了
        Public HinKbn1 As String            '品区分1
        Public HinKbn2 As String            '品区分2
        Public HinKbn3 As String            '品区分3
        Public HinKbn4 As String            '品区分4
        Public HinKbn5 As String            '品区分5
        Public Mark As Mark                 'チェックマーク
        ''' <summary>
        ''' Used only for TanaList, where it drops rows whose SAI_SUR is zero.
        ''' </summary>
        Public Jogai_Sur0 As Boolean        '「現在在庫」０除外するかどうか
        ''' <summary>
        ''' Used only for TanaMaeList, and only in the detail query, where it drops rows whose Z_SUR
        ''' + SAI_SUR is zero.
        ''' </summary>
        Public Jogai_TyoboSur0 As Boolean   '「棚卸帳簿棚卸数」を０を除外するかどうか

        ''' <summary>
        ''' Resets every condition to its neutral value: the TanaMaeList report, empty text filters,
        ''' no check-mark filter and no zero exclusion. String fields of a new Joken start as
        ''' Nothing; this sets them to empty strings.
        ''' </summary>
        Public Sub Initialize()
            Tyohyo = TyohyoSyu.TanaMaeList
            TanaYmd = ""
            SoukoCd = ""
            SoukoRm = ""
            HinBnrCd1 = ""
            HinBnrCd2 = ""
            HinBnrCd3 = ""
            HinBnrCd4 = ""
            HinBnrCd5 = ""
            HinBnrCd6 = ""
            HinCdFr = ""
            HinCdTo = ""
            HinKbn1 = ""
            HinKbn2 = ""
            HinKbn3 = ""
            HinKbn4 = ""
            HinKbn5 = ""
            Mark = Mark.MarkAll
            Jogai_Sur0 = False
            Jogai_TyoboSur0 = False
        End Sub
    End Structure

    ''' <summary>
    ''' Shared WHERE fragment built by SubMakeJokenSql. Each clause ends in AND, so it can sit
    ''' straight after WHERE and be closed by the fixed warehouse, terminal and company condition
    ''' the query builders append. It is cleared and rebuilt on each FncMakeWkTbl_1 call, so
    ''' GetData_TanaList sees the conditions of the last build.
    ''' </summary>
    Public m_JokenSql As New System.Text.StringBuilder

    ''' <summary>
    ''' SQL文字列リテラル用に単一引用符をエスケープ
    ''' </summary>
    ''' <param name="PI_Value">値</param>
    ''' <returns>エスケープ後の値</returns>
    Private Function ToSqlText(ByVal PI_Value As String) As String
        ' Doubles each single quote so the value can sit inside a '...' literal; for example, AB'C
        ' becomes AB''C.
        Return Replace(PI_Value, "'", "''")
    End Function

    ''' <summary>
    ''' 棚卸リストデータを取得
    ''' </summary>
    ''' <param name="PO_ds">データセット 戻り値</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:成功 その他:失敗</returns>
    Public Function GetData_TanaList(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Dim SqlStr As New System.Text.StringBuilder()
        Dim Value As Integer

        Try
            PO_ErrMsg = ""

            '要素クリア
            SqlStr.Length = 0

            '要素クリア
            SqlStr.Length = 0


            '品データ～棚卸矛盾チェック先
            SqlStr.Append(SubMakeSql_GetData())

            ' Detail rows carry HYOJI_CD 0 and the total row carries '1', so the final ORDER BY
            ' puts the total after the details.
            SqlStr.AppendLine("UNION ")

            SqlStr.Append(SubMakeSql_GetKaisyaKei())
            ' SubMakeSql_GetKaisyaKei leaves its inner SELECT open. These lines close it as A1,
            ' group the sums by company and warehouse, and close the parenthesis opened by
            ' SubMakeSql_GetData.
            SqlStr.AppendLine(" ) AS A1")
            SqlStr.AppendLine(" GROUP BY  KAISYA_CD,SOUKO_CD)")
            SqlStr.AppendLine(" ORDER BY HYOJI_CD ASC")


            ' Reads this terminal's work rows, so FncMakeWkTbl_1 must already have filled
            ' WLZ31_TANALIST and m_JokenSql. Only a negative result counts as failure here.
            Value = gcnnMain.ExecuteAdapter(SqlStr.ToString(), PO_ds, "")
            If Value < 0 Then
                PO_ErrMsg = "棚卸データの読み込みに失敗しました"
                GoTo ExitFunc
            End If

            Return 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message names the declaring type
            ' and the method. Execution then falls through to ExitFunc and returns -255.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
        End Try

' Reached both by GoTo after a failed SQL call and by falling out of the Catch; only the explicit
' Return 0 above reports success.
ExitFunc:
        Return -255

    End Function
    ''' <summary>
    ''' Returns the detail half of the report query: one row per work row for this terminal, the
    ''' company and m_Joken.SoukoCd. C_SUR is computed as Z_SUR + SAI_SUR, so for example 115 and -3
    ''' give 112. The fragment opens a parenthesis without closing it; GetData_TanaList supplies the
    ''' close. M52_HIN is joined as HN because m_JokenSql tests HN columns.
    ''' </summary>
    Public Function SubMakeSql_GetData() As String

        Dim SqlStr As New System.Text.StringBuilder()
         '要素クリア
        SqlStr.Length = 0
        SqlStr.AppendLine(" (SELECT")
        SqlStr.AppendLine(" 0 AS HYOJI_CD,")
        SqlStr.AppendLine(" WK.KAISYA_CD,")
        SqlStr.AppendLine(" WK.SOUKO_CD,")
        SqlStr.AppendLine(" WK.SOUKO_RM,")
        SqlStr.AppendLine(" WK.HIN_CD,")
        SqlStr.AppendLine(" WK.HIN_NM,")
        SqlStr.AppendLine(" WK.Z_SUR + SAI_SUR AS C_SUR,")
        SqlStr.AppendLine(" WK.Z_SUR,")
        SqlStr.AppendLine(" WK.SAI_SUR,")
        SqlStr.AppendLine(" WK.BIKOU,")
        SqlStr.AppendLine(" WK.CHECK_MK")
        SqlStr.AppendLine(" FROM WLZ31_TANALIST AS WK")
        SqlStr.AppendLine(" LEFT JOIN M52_HIN AS HN ON")
        SqlStr.AppendLine(" HN.HIN_CD=WK.HIN_CD AND")
        SqlStr.AppendLine(" HN.KAISYA_CD=WK.KAISYA_CD")

        SqlStr.AppendLine(" WHERE")
        ' Every clause in m_JokenSql ends in AND, so the fixed condition appended below completes
        ' the WHERE whether or not optional clauses were added.
        SqlStr.Append(m_JokenSql)
        ' The pre-count list's zero exclusion is added only here, so the total row built by
        ' SubMakeSql_GetKaisyaKei does not apply it.
        If m_Joken.Tyohyo = TyohyoSyu.TanaMaeList Then
            If m_Joken.Jogai_TyoboSur0 = True Then
                SqlStr.AppendLine(" (WK.Z_SUR + SAI_SUR) <> 0 AND ")
            End If
        End If
        ' The fixed last condition has no trailing AND. It limits rows to the selected warehouse,
        ' this terminal and the company, which are the keys FncMakeWkTbl_1 wrote them under.
        SqlStr.AppendLine(" WK.SOUKO_CD = '" & ToSqlText(m_Joken.SoukoCd) & "' AND WK.TANID = '" & gstrTanmatu & "' AND WK.KAISYA_CD = '" & gstrKaiCd & "'")
        Return SqlStr.ToString

    End Function
    ''' <summary>
    ''' Returns the total half: a SELECT that sums C_SUR, Z_SUR and SAI_SUR over the work rows
    ''' matched by m_JokenSql and the fixed condition, with blank key columns and a label in HIN_NM.
    ''' It ends inside an open derived table, which GetData_TanaList closes as A1 and groups by
    ''' company and warehouse. Since the WHERE fixes one of each, at most one total row results.
    ''' </summary>
    Public Function SubMakeSql_GetKaisyaKei() As String

        Dim SqlStr As New System.Text.StringBuilder()
        '要素クリア
        SqlStr.Length = 0
        SqlStr.AppendLine(" SELECT")
        ' '1' sorts after the detail rows' 0 under ORDER BY HYOJI_CD ASC, which places the total
        ' last.
        SqlStr.AppendLine(" '1' AS HYOJI_CD,")
        SqlStr.AppendLine(" '' AS KAISYA_CD,")
        SqlStr.AppendLine(" '' AS SOUKO_CD,")
        SqlStr.AppendLine(" '' AS SOUKO_RM,")
        SqlStr.AppendLine(" '' AS HIN_CD,")
        ' The label is the warehouse name between full-width asterisks and ideographic spaces
        ' (ChrW(&H3000)), followed by 計. SoukoRm goes through ToSqlText because it sits inside a
        ' literal.
        SqlStr.AppendLine("('＊" & ChrW(&H3000) & ToSqlText(m_Joken.SoukoRm) & "計" & ChrW(&H3000) & "＊') AS HIN_NM,")
        SqlStr.AppendLine(" SUM(A1.C_SUR) AS C_SUR,")
        SqlStr.AppendLine(" SUM(A1.Z_SUR) AS Z_SUR,")
        SqlStr.AppendLine(" SUM(A1.SAI_SUR) AS SAI_SUR,")
        SqlStr.AppendLine(" '' AS BIKOU,")
        SqlStr.AppendLine(" '' AS CHECK_MK")
        SqlStr.AppendLine(" FROM")
        SqlStr.AppendLine(" (SELECT")
        SqlStr.AppendLine(" WK.KAISYA_CD,")
        SqlStr.AppendLine(" WK.SOUKO_CD,")
        SqlStr.AppendLine(" WK.SOUKO_RM,")
        SqlStr.AppendLine(" WK.HIN_CD,")
        SqlStr.AppendLine(" WK.HIN_NM,")
        SqlStr.AppendLine(" WK.Z_SUR + SAI_SUR AS C_SUR,")
        SqlStr.AppendLine(" WK.Z_SUR,")
        SqlStr.AppendLine(" WK.SAI_SUR,")
        SqlStr.AppendLine(" WK.BIKOU,")
        SqlStr.AppendLine(" WK.CHECK_MK")
        SqlStr.AppendLine(" FROM WLZ31_TANALIST AS WK")
        SqlStr.AppendLine(" LEFT JOIN M52_HIN AS HN ON")
        SqlStr.AppendLine(" HN.HIN_CD=WK.HIN_CD AND")
        SqlStr.AppendLine(" HN.KAISYA_CD=WK.KAISYA_CD")
        SqlStr.AppendLine(" WHERE")

        ' When SubMakeJokenSql has not run, this check lets WHERE be followed directly by the
        ' fixed condition.
        If m_JokenSql.ToString <> "" Then
            SqlStr.Append(m_JokenSql)
        End If

        SqlStr.AppendLine(" WK.SOUKO_CD = '" & ToSqlText(m_Joken.SoukoCd) & "' AND WK.TANID = '" & gstrTanmatu & "' AND WK.KAISYA_CD = '" & gstrKaiCd & "'")

        Return SqlStr.ToString

    End Function

    ''' <summary>
    ''' Rebuilds m_JokenSql from m_Joken for the two report queries. Each clause ends in AND and
    ''' uses the aliases HN for M52_HIN and WK for WLZ31_TANALIST, which match the names
    ''' SubMakeSql_GetData and SubMakeSql_GetKaisyaKei give them. Returns 0 once built; an exception
    ''' is not caught here and reaches the caller's Try.
    ''' </summary>
    Public Function SubMakeJokenSql(ByRef PO_ErrMsg As String) As Integer

        m_JokenSql.Length = 0
        Dim SqlStr As New System.Text.StringBuilder
        Dim ds As New DataSet

        ' Failure result preset, and replaced by 0 only after every clause has been appended.
        SubMakeJokenSql = -255
        With m_Joken

            '使用区分は1固定
            m_JokenSql.AppendLine(" HN.SIYO_KBN = " & 1 & " AND")

            '==品大分類
            If m_Joken.HinKbn1 <> "" Then
                m_JokenSql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            End If
            '==品中分類
            If m_Joken.HinKbn2 <> "" Then
                m_JokenSql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            End If
            '==品小分類
            If m_Joken.HinKbn3 <> "" Then
                m_JokenSql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            End If
            '==品区分4
            If m_Joken.HinKbn4 <> "" Then
                m_JokenSql.AppendLine(" HN.HIN_KBN4 = '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            End If
            '==品区分5
            If m_Joken.HinKbn5 <> "" Then
                m_JokenSql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            End If
            ' MarkAll matches neither case and adds no condition.
            Select Case m_Joken.Mark
                Case Mark.MarkOn
                    m_JokenSql.AppendLine(" WK.CHECK_MK = '1' AND")
                Case Mark.MarkOff
                    m_JokenSql.AppendLine(" WK.CHECK_MK = '0' AND")
            End Select
            '帳票の種類と「現在庫数が０は除外する」がオンなら
            If m_Joken.Tyohyo = TyohyoSyu.TanaList AndAlso .Jogai_Sur0 = True Then
                '現在庫数が０以外にする
                m_JokenSql.AppendLine(" WK.SAI_SUR <> 0 AND")
            End If
            SubMakeJokenSql = 0

        End With

    End Function
    ''・・・フローチャートの「(9)」に対応・・・
    ''' <summary>
    ''' ワークテーブル作成（１）（全ての対象データ→ワークテーブル追加）
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:成功 その他:失敗</returns>
    Public Function FncMakeWkTbl_1(ByRef PO_ErrMsg As String) As Integer
        ' Builds the work rows in a fixed order: conditions, clearing this terminal's rows,
        ' inserting the base rows and adding history movements. For TanaList it then also adds
        ' counted quantities, remarks and check marks. Each step reads what the earlier ones
        ' wrote; for example, FncMakeWk_ZicchiZan adds onto the Z_SUR that FncMakeWk_All inserted,
        ' so the order cannot change.
        Dim SqlStr As New System.Text.StringBuilder()
        Dim Value As Integer

        Try
            PO_ErrMsg = ""

            ' Sets up the processing form's progress bar; CountUp advances it after each completed
            ' stage.
            m_frmSyori.SetBarValue(16, 0, 0)

            ' Rebuilt first so m_JokenSql matches the current m_Joken by the time GetData_TanaList
            ' reuses it.
            If SubMakeJokenSql(PO_ErrMsg) < 0 Then
                GoTo ExitFunc
            End If

            SqlStr.Length = 0
            '2017/04/14  Grapeｶﾞｰﾃﾞｰの置き換え
            '          :前処理追加（WLZ31_TANALEST）直前に追加
            SqlStr.Append("DELETE FROM WLZ31_TANALIST WHERE TANID = '" & gstrTanmatu & "' ")

            ' Here only a negative result counts as failure, whereas the later steps treat any
            ' non-zero result as failure.
            If gcnnMain.RunSql(SqlStr.ToString, 0) < 0 Then
                PO_ErrMsg = "ワークテーブルのクリアに失敗しました"
                GoTo ExitFunc
            End If


            '全対象在庫データ → ワークテーブル追加
            If FncMakeWk_All(PO_ErrMsg) < 0 Then
                GoTo ExitFunc
            End If
            m_frmSyori.CountUp(0)

            ' DoEvents lets the processing form handle a click on its cancel button before
            ' CancelClicked is read. A cancel between stages leaves the work table partly built
            ' and returns -255.
            Application.DoEvents()
            If m_frmSyori.CancelClicked Then
                PO_ErrMsg = "処理を中止しました。"
                GoTo ExitFunc
            End If

            '----------------------------------------------------------------------------- 
            '在庫履歴テーブルから残高データ合算
            '----------------------------------------------------------------------------- 
            If FncMakeWk_ZicchiZan(PO_ErrMsg) < 0 Then
                GoTo ExitFunc
            End If
            m_frmSyori.CountUp(0)

            Application.DoEvents()
            If m_frmSyori.CancelClicked Then
                PO_ErrMsg = "処理を中止しました。"
                GoTo ExitFunc
            End If
            ' The pre-count list stops after the balances. The counted-list steps below only
            ' update SAI_SUR, BIKOU and CHECK_MK on rows that already exist; they add no rows.
            If m_Joken.Tyohyo <> TyohyoSyu.TanaMaeList Then
                '----------------------------------------------------------------------------- 
                '棚卸データから 差異数量 更新 
                '----------------------------------------------------------------------------- 
                If FncMakeWk_Sai(PO_ErrMsg) < 0 Then
                    GoTo ExitFunc
                End If
                m_frmSyori.CountUp(0)

                Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    GoTo ExitFunc
                End If

                '■棚卸画面で矛盾チェックを行っていある前提なので矛盾チェック処理は除外

                If m_Joken.Tyohyo <> TyohyoSyu.TanaMaeList Then
                    '----------------------------------------------------------------------------- 
                    '棚卸データから 備考 更新 
                    '----------------------------------------------------------------------------- 
                    If FncMakeWk_SaiBikou(PO_ErrMsg) < 0 Then
                        GoTo ExitFunc
                    End If
                    m_frmSyori.CountUp(0)

                    Application.DoEvents()
                    If m_frmSyori.CancelClicked Then
                        PO_ErrMsg = "処理を中止しました。"
                        GoTo ExitFunc
                    End If
                    '----------------------------------------------------------------------------- 
                    '棚卸データから チェックマーク 更新 
                    '----------------------------------------------------------------------------- 
                    If FncMakeWk_MK(PO_ErrMsg) < 0 Then
                        GoTo ExitFunc
                    End If
                    m_frmSyori.CountUp(0)

                    Application.DoEvents()
                    If m_frmSyori.CancelClicked Then
                        PO_ErrMsg = "処理を中止しました。"
                        GoTo ExitFunc
                    End If
                End If
            End If
            ' Reached only after every stage for the chosen report has completed without cancel.
            Return 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
        End Try

        '必ず行う終了処理
ExitFunc:


        ' Shared failure exit for SQL errors, cancels and exceptions; PO_ErrMsg tells which one
        ' occurred.
        Return -255

    End Function

    '既存←在庫マスタ 新規フォーマット←品データ
    '■フローチャートの「(10)(12)」に対応

    ''' <summary>
    ''' ワークテーブル作成（２）（全ての対象在庫データ→ワークテーブル追加）
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:成功 その他:失敗</returns>
    Private Function FncMakeWk_All(ByRef PO_ErrMsg As String) As Integer

        Dim SqlStr As New System.Text.StringBuilder()
        Dim Value As Integer

        Try

            '----------------------------------------------------------------------------- 
            '全ての対象在庫データ→ワークテーブル追加
            '------------------- 
            PO_ErrMsg = ""
            SqlStr.Length = 0

            ' Inserts one work row per warehouse-item master row of this company whose item has
            ' ZAIKO_YOUHI = 1 and that matches the optional conditions. Z_SUR starts at
            ' SHM.ST_KAZN_SUR, and ST_KAZN_YMD keeps that balance's date so FncMakeWk_ZicchiZan
            ' can add only the later movements.
            SqlStr.AppendLine("INSERT INTO WLZ31_TANALIST")
            SqlStr.AppendLine(" (")
            SqlStr.AppendLine("TANID, ")
            SqlStr.AppendLine("KAISYA_CD, ")
            SqlStr.AppendLine("SOUKO_CD, ")
            SqlStr.AppendLine("HIN_CD, ")
            SqlStr.AppendLine("SOUKO_RM, ")
            SqlStr.AppendLine("HIN_NM, ")
            SqlStr.AppendLine("HIN_SIYO_KBN, ")
            SqlStr.AppendLine("Z_SUR, ")
            SqlStr.AppendLine("ST_KAZN_YMD, ")
            SqlStr.AppendLine("ST_KAZN_SUR ")
            SqlStr.AppendLine(") ")
            SqlStr.AppendLine("SELECT")
            SqlStr.AppendLine(" '" & gstrTanmatu & "' AS TANID,")
            SqlStr.AppendLine(" '" & gstrKaiCd & "' AS KAISYA_CD,")
            SqlStr.AppendLine(" SHM.SOUKO_CD,")
            SqlStr.AppendLine(" SHM.HIN_CD,")
            SqlStr.AppendLine(" SK.SOUKO_RM, ")
            SqlStr.AppendLine(" HN.HIN_NM,")
            SqlStr.AppendLine(" HN.SIYO_KBN, ")
            ' The insert list is positional, so this ST_KAZN_SUR fills Z_SUR and the last one
            ' fills ST_KAZN_SUR.
            SqlStr.AppendLine(" SHM.ST_KAZN_SUR, ")
            SqlStr.AppendLine(" SHM.ST_KAZN_YMD,")
            SqlStr.AppendLine(" SHM.ST_KAZN_SUR")
            SqlStr.AppendLine("FROM")

            '自社マスタ・・・部門入れないよ
            SqlStr.AppendLine(" M53_SOUKO_HIN AS SHM ")
            ' These INNER JOINs drop warehouse-item rows whose warehouse or item is missing from
            ' its master.
            SqlStr.AppendLine(" INNER JOIN M50_SOUKO AS SK ON  SK.SOUKO_CD = SHM.SOUKO_CD AND SK.KAISYA_CD = SHM.KAISYA_CD ")
            SqlStr.AppendLine(" INNER JOIN M52_HIN AS HN ON HN.HIN_CD = SHM.HIN_CD AND HN.KAISYA_CD = SHM.KAISYA_CD ")

            SqlStr.AppendLine("WHERE ")


            SqlStr.AppendLine(" HN.ZAIKO_YOUHI = " & 1 & " AND")

            '===品コードから
            If m_Joken.HinCdFr <> "" Then
                SqlStr.AppendLine(" SHM.HIN_CD >= '" & ToSqlText(m_Joken.HinCdFr) & "' AND")
            End If
            '===品コードまで
            If m_Joken.HinCdTo <> "" Then
                SqlStr.AppendLine(" SHM.HIN_CD <= '" & ToSqlText(m_Joken.HinCdTo) & "' AND")
            End If
            '===倉庫コード
            If m_Joken.SoukoCd <> "" Then
                SqlStr.AppendLine(" SHM.SOUKO_CD = '" & ToSqlText(m_Joken.SoukoCd) & "' AND")
            End If

            '品分類１～６
            '==品大分類
            If m_Joken.HinKbn1 <> "" Then
                SqlStr.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            End If
            '==品中分類
            If m_Joken.HinKbn2 <> "" Then
                SqlStr.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            End If
            '==品小分類
            If m_Joken.HinKbn3 <> "" Then
                SqlStr.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            End If
            '==品区分4
            If m_Joken.HinKbn4 <> "" Then
                SqlStr.AppendLine(" HN.HIN_KBN4 = '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            End If
            '==品区分5
            If m_Joken.HinKbn5 <> "" Then
                SqlStr.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            End If
            '==品分類コード1
            If m_Joken.HinBnrCd1 <> "" Then
                SqlStr.AppendLine(" HN.HIN_BNR_CD1 = '" & ToSqlText(m_Joken.HinBnrCd1) & "' AND")
            End If
            '==品分類コード2
            If m_Joken.HinBnrCd2 <> "" Then
                SqlStr.AppendLine(" HN.HIN_BNR_CD2 = '" & ToSqlText(m_Joken.HinBnrCd2) & "' AND")
            End If
            '==品分類コード3
            If m_Joken.HinBnrCd3 <> "" Then
                SqlStr.AppendLine(" HN.HIN_BNR_CD3 = '" & ToSqlText(m_Joken.HinBnrCd3) & "' AND")
            End If
            '==品分類コード4
            If m_Joken.HinBnrCd4 <> "" Then
                SqlStr.AppendLine(" HN.HIN_BNR_CD4 = '" & ToSqlText(m_Joken.HinBnrCd4) & "' AND")
            End If
            '==品分類コード5
            If m_Joken.HinBnrCd5 <> "" Then
                SqlStr.AppendLine(" HN.HIN_BNR_CD5 = '" & ToSqlText(m_Joken.HinBnrCd5) & "' AND")
            End If
            '==品分類コード6
            If m_Joken.HinBnrCd6 <> "" Then
                SqlStr.AppendLine(" HN.HIN_BNR_CD6 = '" & ToSqlText(m_Joken.HinBnrCd6) & "' AND")
            End If

            ' This final condition has no AND and closes the chain of optional clauses above it.
            SqlStr.AppendLine(" SHM.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' RunSql is treated as failed on any non-zero result.
            If gcnnMain.RunSql(SqlStr.ToString, 0) <> 0 Then
                PO_ErrMsg = "棚卸リストワークの更新に失敗しました。(残高データ)"
                GoTo ExitFunc
            End If

            Return 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
        End Try

ExitFunc:
        Return -255

    End Function

    ''' <summary>
    ''' ワークテーブル作成３（在庫履歴テーブルから残高データ合算）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncMakeWk_ZicchiZan(ByRef PO_ErrMsg As String) As Integer

        Dim SqlStr As New System.Text.StringBuilder()
        Dim Value As Integer

        Try

            Dim ArySoukoCdHin_R1 As String()
            Dim sw_c As Integer = 0

            '----------------------------------------------------------------------------- 
            '在庫履歴テーブルから残高データ合算
            '------------------- 
            PO_ErrMsg = ""

            SqlStr.Length = 0
            ' Adds to each work row's Z_SUR the summed R31_SOUKO_HIN quantity for its warehouse
            ' and item, over the window after its ST_KAZN_YMD up to TanaYmd. For example, a
            ' balance of 100 and window quantities summing to 15 give 115. Rows with no movement
            ' in the window are absent from R1, so the INNER JOIN leaves their Z_SUR at the
            ' inserted balance.
            SqlStr.AppendLine("UPDATE WLZ31_TANALIST SET")
            SqlStr.AppendLine(" Z_SUR = Z_SUR + R1.SUM_SUR ")
            SqlStr.AppendLine("FROM")
            SqlStr.AppendLine(" WLZ31_TANALIST AS WK1 ")
            SqlStr.AppendLine(" INNER JOIN (")
            SqlStr.AppendLine("SELECT")
            SqlStr.AppendLine(" WK.SOUKO_CD, WK.HIN_CD,")
            SqlStr.AppendLine(" SUM(SHR.SUR) AS SUM_SUR")
            SqlStr.AppendLine("FROM")
            SqlStr.AppendLine(" R31_SOUKO_HIN AS SHR ")
            ' The inner join to the work table limits the sums to items already inserted for this
            ' terminal and company, and gives each history row the window start of its own work
            ' row.
            SqlStr.AppendLine(" INNER JOIN WLZ31_TANALIST AS WK ON ")
            SqlStr.AppendLine(" WK.SOUKO_CD = SHR.SOUKO_CD AND")
            SqlStr.AppendLine(" WK.HIN_CD = SHR.HIN_CD AND ")
            SqlStr.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND WK.KAISYA_CD = '" & gstrKaiCd & "' ")
            SqlStr.AppendLine("WHERE")
            ' The global setting gunyZAIKO_KJN picks the date column: INOUT_YMD for HaitYmd,
            ' DEN_YMD otherwise. The lower bound is exclusive, so movements dated on the balance
            ' date itself are not added again; the upper bound includes TanaYmd.
            If gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then
                SqlStr.AppendLine(" SHR.INOUT_YMD > WK.ST_KAZN_YMD AND")
                '<--------- 2014.10.29  クエリ抽出条件の不備を修正
                SqlStr.AppendLine(" SHR.INOUT_YMD <= '" & ToSqlText(m_Joken.TanaYmd) & "' AND")
                '----------->
            Else
                SqlStr.AppendLine(" SHR.DEN_YMD > WK.ST_KAZN_YMD AND")
                '<--------- 2014.02.21  クエリ抽出条件の不備を修正
                SqlStr.AppendLine(" SHR.DEN_YMD <= '" & ToSqlText(m_Joken.TanaYmd) & "' AND")
                '----------->
            End If


            SqlStr.AppendLine(" SHR.KAISYA_CD = '" & gstrKaiCd & "' ")
            SqlStr.AppendLine("GROUP BY WK.SOUKO_CD, WK.HIN_CD ")

            SqlStr.AppendLine("  ) AS R1 ON ")
            SqlStr.AppendLine(" WK1.SOUKO_CD = R1.SOUKO_CD AND")
            SqlStr.AppendLine(" WK1.HIN_CD = R1.HIN_CD AND ")
            SqlStr.AppendLine(" WK1.TANID = '" & gstrTanmatu & "' AND WK1.KAISYA_CD = '" & gstrKaiCd & "'")

            If gcnnMain.RunSql(SqlStr.ToString, 0) <> 0 Then
                '<------------- 2010/03/01 変更
                PO_ErrMsg = "棚卸リストワークの更新に失敗しました。（発生数量加算）"
                '-------------->
                GoTo ExitFunc
            End If

            Return 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
        End Try

ExitFunc:
        Return -255

    End Function

    ''' <summary>
    ''' ワークテーブル作成４（棚卸データから 差異数量 更新）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncMakeWk_Sai(ByRef PO_ErrMsg As String) As Integer

        Dim SqlStr As New System.Text.StringBuilder()
        Dim Value As Integer

        Try

            Dim ArySoukoCdHin_R1 As String()
            Dim sw_c As Integer = 0

            '----------------------------------------------------------------------------- 
            '棚卸データから 差異数量 更新 
            '------------------- 
            PO_ErrMsg = ""

            SqlStr.Length = 0

            ' Sets SAI_SUR to the summed SUR of D42 detail rows with DENKU_CD '713' whose D41
            ' header has DEN_YMD = TanaYmd and SYUSOUKO_CD = SoukoCd. The sum is grouped and
            ' joined by company and item only, so every work row of that item receives it. Work
            ' rows with no such detail keep their existing SAI_SUR.
            SqlStr.AppendLine(" UPDATE WLZ31_TANALIST SET")
            ' SUR here is the subquery's summed column. For example, detail rows of 4 and 6 for
            ' one item set SAI_SUR to 10, and the report's C_SUR then becomes Z_SUR + 10.
            SqlStr.AppendLine(" SAI_SUR = SUR ")
            SqlStr.AppendLine(" FROM")
            SqlStr.AppendLine(" WLZ31_TANALIST AS WK")
            SqlStr.AppendLine(" INNER JOIN(")
            SqlStr.AppendLine(" SELECT")
            SqlStr.AppendLine(" D42.KAISYA_CD,")
            SqlStr.AppendLine(" D42.HIN_CD,")
            SqlStr.AppendLine(" SUM(D42.SUR)AS SUR")
            SqlStr.AppendLine(" FROM D42_NYUSYU_BD AS D42")
            SqlStr.AppendLine(" INNER JOIN D41_NYUSYU_HD AS D41 ON")
            SqlStr.AppendLine(" D41.KAISYA_CD = D42.KAISYA_CD ")
            SqlStr.AppendLine(" AND D41.DATA_NO = D42.DATA_NO")

            SqlStr.AppendLine(" WHERE ")
            '<--------- 2014.10.29  クエリ抽出条件の不備を修正
            SqlStr.AppendLine(" D41.DEN_YMD = '" & ToSqlText(m_Joken.TanaYmd) & "'")
            '----------->

            SqlStr.AppendLine(" AND D41.SYUSOUKO_CD = '" & ToSqlText(m_Joken.SoukoCd) & "'")


            SqlStr.AppendLine(" AND D42.DENKU_CD ='713'")

            SqlStr.AppendLine(" GROUP BY D42.KAISYA_CD,D42.HIN_CD) AS NSY ON")
            SqlStr.AppendLine(" WK.KAISYA_CD = NSY.KAISYA_CD AND")
            SqlStr.AppendLine(" WK.HIN_CD = NSY.HIN_CD")
            SqlStr.AppendLine(" AND WK.KAISYA_CD ='" & gstrKaiCd & "'")
            SqlStr.AppendLine(" AND WK.TANID ='" & gstrTanmatu & "'")


            If gcnnMain.RunSql(SqlStr.ToString, 0) <> 0 Then
                '<------------- 2010/03/01 変更
                PO_ErrMsg = "棚卸リストワークの更新に失敗しました。（差異データ追加）"
                '-------------->
                GoTo ExitFunc
            End If

            Return 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
        End Try

ExitFunc:
        Return -255

    End Function

    ''' <summary>
    ''' ワークテーブル作成５（棚卸データから 備考 更新 )
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncMakeWk_SaiBikou(ByRef PO_ErrMsg As String) As Integer

        Dim SqlStr As New System.Text.StringBuilder()
        Dim Value As Integer

        Dim ds As System.Data.DataSet = Nothing


        Try

            PO_ErrMsg = ""

            SqlStr.Length = 0


            ' Lists the distinct slip numbers for TanaYmd with DENKU_CD '713' in ascending order.
            ' This list is not limited to the warehouse, but the per-slip update below is.
            SqlStr.AppendLine(" SELECT  DISTINCT D42.DATA_NO AS TANA_DATA_NO ")
            SqlStr.AppendLine(" FROM D42_NYUSYU_BD AS D42")
            SqlStr.AppendLine(" INNER JOIN D41_NYUSYU_HD AS D41 ON")
            SqlStr.AppendLine(" D41.KAISYA_CD = D42.KAISYA_CD ")
            SqlStr.AppendLine(" AND D41.DATA_NO = D42.DATA_NO")
            SqlStr.AppendLine(" WHERE D41.DEN_YMD = '" & ToSqlText(m_Joken.TanaYmd) & "'")
            SqlStr.AppendLine(" AND D42.DENKU_CD ='713'")
            SqlStr.AppendLine(" ORDER BY D42.DATA_NO ASC")

            ds = New System.Data.DataSet()
            'SQL発行　
            Value = gcnnMain.ExecuteAdapter(SqlStr.ToString(), ds, "")
            ' The no-data result also counts as failure, so the whole build stops with -255 when
            ' the date has no such slips.
            If Value < 0 Then
                PO_ErrMsg = "棚卸回数の読み込みに失敗しました"
                GoTo ExitFunc
            ElseIf Value = Com01Def.Com01Err.Inv Then
                PO_ErrMsg = "指定した倉庫、棚卸日での棚卸データはありませんでした"
                GoTo ExitFunc
            End If


            Dim i As Integer


            ' Runs one UPDATE per slip in ascending DATA_NO order. When several slips carry a
            ' remark for the same item, the later slip's update runs last and its remark is the
            ' one that remains.
            For i = 0 To ds.Tables(0).Rows.Count - 1


                '----------------------------------------------------------------------------- 
                '棚卸データから 備考 更新 
                '------------------- 

                SqlStr.Length = 0
                SqlStr.AppendLine(" UPDATE WLZ31_TANALIST SET")
                SqlStr.AppendLine(" BIKOU = NSY.BIKOU")
                SqlStr.AppendLine(" FROM")
                SqlStr.AppendLine(" WLZ31_TANALIST AS WK")
                SqlStr.AppendLine(" INNER JOIN(")
                SqlStr.AppendLine(" SELECT  D42.KAISYA_CD,")
                SqlStr.AppendLine(" D42.HIN_CD,")
                SqlStr.AppendLine(" D42.BIKOU")
                SqlStr.AppendLine(" FROM D42_NYUSYU_BD AS D42")
                SqlStr.AppendLine(" INNER JOIN D41_NYUSYU_HD AS D41 ON")
                SqlStr.AppendLine(" D41.KAISYA_CD = D42.KAISYA_CD ")
                SqlStr.AppendLine(" AND D41.DATA_NO = D42.DATA_NO")
                SqlStr.AppendLine(" WHERE D41.DEN_YMD = '" & ToSqlText(m_Joken.TanaYmd) & "'")

                SqlStr.AppendLine(" AND D41.SYUSOUKO_CD = '" & ToSqlText(m_Joken.SoukoCd) & "'")

                SqlStr.AppendLine(" AND D42.DENKU_CD ='713'")
                ' Limits the update to the current slip; its number is read back as text and
                ' quoted.
                SqlStr.AppendLine(" AND D42.DATA_NO = '" & ToSqlText(CStr(ds.Tables(0).Rows(i)("TANA_DATA_NO"))) & "'")


                '■現在庫数と比べて棚卸データの数量が多いものがあった場合、その後の処理が遅くなる。


                '2008.07.17 棚卸と部門がほぼ値が入らない為、備考もたしかなものを取得するため、備考に値がないものは条件から排除
                SqlStr.AppendLine(" AND D42.BIKOU <> ''")

                ' Joined by company and item only, so every work row of that item takes the
                ' remark.
                SqlStr.AppendLine(" ) AS NSY ON")
                SqlStr.AppendLine(" WK.KAISYA_CD = NSY.KAISYA_CD AND")
                SqlStr.AppendLine(" WK.HIN_CD = NSY.HIN_CD")
                SqlStr.AppendLine(" AND WK.KAISYA_CD ='" & gstrKaiCd & "'")
                SqlStr.AppendLine(" AND WK.TANID ='" & gstrTanmatu & "'")


                Value = gcnnMain.RunSql(SqlStr.ToString, 0)
                If Value <> 0 Then
                    PO_ErrMsg = "棚卸リストワークの更新に失敗しました。（備考）"
                    GoTo ExitFunc
                End If

            Next

            ' Disposed and cleared here so the Finally block finds Nothing and skips its own
            ' Dispose.
            ds.Dispose()
            ds = Nothing

            Return 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
        Finally
            ' Finally also runs when a GoTo ExitFunc or an exception leaves the Try, so the
            ' DataSet is disposed on every path; errors from Dispose are ignored.
            If Not ds Is Nothing Then
                Try
                    ds.Dispose()
                    ds = Nothing
                Catch ex As Exception

                End Try
            End If
        End Try
ExitFunc:
        Return -255

    End Function

    ''' <summary>
    ''' ワークテーブル作成６（棚卸データから チェックマーク 更新 )
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FncMakeWk_MK(ByRef PO_ErrMsg As String) As Integer

        Dim SqlStr As New System.Text.StringBuilder()
        Dim Value As Integer

        Try

            PO_ErrMsg = ""

            SqlStr.Length = 0
            ' Copies CHECK_MK from the day's '713' detail rows for the warehouse, but only from
            ' rows marked '1'. Work rows without such a detail keep whatever CHECK_MK they had,
            ' and the MarkOff filter in SubMakeJokenSql then tests that value.
            SqlStr.AppendLine(" UPDATE WLZ31_TANALIST SET")
            SqlStr.AppendLine(" CHECK_MK = NSY.CHECK_MK")
            SqlStr.AppendLine(" FROM")
            SqlStr.AppendLine(" WLZ31_TANALIST AS WK")
            SqlStr.AppendLine(" INNER JOIN(")
            SqlStr.AppendLine(" SELECT  D42.KAISYA_CD,")
            SqlStr.AppendLine(" D42.HIN_CD,")
            SqlStr.AppendLine(" D42.CHECK_MK ")
            SqlStr.AppendLine(" FROM D42_NYUSYU_BD AS D42")
            SqlStr.AppendLine(" INNER JOIN D41_NYUSYU_HD AS D41 ON")
            SqlStr.AppendLine(" D41.KAISYA_CD = D42.KAISYA_CD")
            SqlStr.AppendLine(" AND D41.DATA_NO = D42.DATA_NO")
            SqlStr.AppendLine(" WHERE D41.DEN_YMD = '" & ToSqlText(m_Joken.TanaYmd) & "'")
            SqlStr.AppendLine(" AND D41.SYUSOUKO_CD = '" & ToSqlText(m_Joken.SoukoCd) & "'")


            SqlStr.AppendLine(" AND D42.DENKU_CD ='713'")
            ' Because only marked rows take part, this step can set a mark on a work row but never
            ' clear one.
            SqlStr.AppendLine(" AND D42.CHECK_MK ='1'")
            SqlStr.AppendLine(" ) AS NSY ON")
            SqlStr.AppendLine(" WK.KAISYA_CD = NSY.KAISYA_CD AND")
            SqlStr.AppendLine(" WK.HIN_CD = NSY.HIN_CD")
            SqlStr.AppendLine(" AND WK.KAISYA_CD ='" & gstrKaiCd & "'")
            SqlStr.AppendLine(" AND WK.TANID ='" & gstrTanmatu & "'")

            ' As in the other update steps, any non-zero RunSql result is treated as failure.
            If gcnnMain.RunSql(SqlStr.ToString, 0) <> 0 Then
                PO_ErrMsg = "棚卸リストワークの更新に失敗しました。（チェックマーク）"
                GoTo ExitFunc
            End If

            Return 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
        End Try

ExitFunc:
        ' Shared failure exit for both the failed UPDATE and an exception caught above.
        Return -255

    End Function

End Module

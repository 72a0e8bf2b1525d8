' Reads production records, each merged with its logged history, and runs a modal lookup form that
' lets the user pick them. ShowSansyo creates the FRM_FK03_PRD form once and keeps it in
' m_SansyoForm for reuse. After the dialog closes, it reads the selection from the shared
' m_SansyoInfo structure. GetOneDenpyoWithLog and GetDenpyoLstWithLog both get their SQL from
' MakeSqlRead, which unions the current table with the log table and adds names from the master
' tables. Each resulting row goes through SetToStruct to become a gtypFK03Prd. Every public
' routine reports success through an integer code: 0 means success, and -255 is the starting value
' that is left in place on failure.
Imports System.Text

Public Module FK03Prd

    ''' <summary>
    ''' Used as the caption of the error message box shown by ShowSansyo.
    ''' </summary>
    Private Const C_MODULE_NAME As String = "FK03Prd"

    ''' <summary>
    ''' One production record in the shape SetToStruct builds from a MakeSqlRead row. The column
    ''' names in MakeSqlRead must match these field names, because SetToStruct reads each column by
    ''' name.
    ''' </summary>
    Public Structure gtypFK03Prd
        Dim KAISYA_CD As String                 '会社コード
        Dim DATA_NO As Integer                  '生産データNO
        Dim SETL_YMD As String                  '生産締処理日時
        Dim MON_SIMYMD As String                '決算処理日時
        Dim DEN_YMD As String                   '生産日付
        Dim DEN_NO As Integer                   '生産伝票番号
        Dim JDATA_NO As Integer                 '受注データNO
        Dim JYU_NO As String                    '受注No.
        Dim JMEI_SEQ As Integer                 '受注明細SEQ
        Dim JLINE_NO As Integer                 '行No（受注データ）
        Dim TAN_CD As String                    '担当者コード
        Dim BUKA_CD As String                   '部課コード
        Dim JIGYOU_CD As String                 '事業所コード
        Dim KANSEIHIN_CD As String              '完成品コード
        Dim LOT_RENBAN As Integer               'ロット連番
        Dim LOT_NO As String                    '制造ロットNo
        Dim SOUKO_CD As String                  '倉庫コード
        Dim SUR As Decimal                      '数量
        Dim JUR As Decimal                      '重量
        Dim TANKA As Decimal                    '単価
        Dim KIN As Decimal                      '金額
        Dim BIKOU As String                     '備考

        Dim PRD_STATE As FKDef.genmPrdState     '生産状態区分
        Dim YOTEI_YMD As String                 '予定日
        Dim START_YMD As String                 '開始日
        Dim END_YMD As String                   '終了日
        Dim MEMO As String                      'メモ
        Dim CHECK_FL As Integer                 'チェックフラグ
        Dim DENH_FL As Integer                  '伝票発行フラグ
        Dim TRK_YMD As String                   '登録日付
        Dim MNT_YMD As String                   '保守日付
        Dim CHG_YMD As String                   '変更日時
        Dim INPMAN As String                    '入力者
        Dim CNTER As Integer                    'カウンタ
        Dim LOG_FL As FKDef.genmLogKbn          '履歴区分

        ''' <summary>
        ''' These seven fields are not stored on the production record itself; they come from the
        ''' LEFT JOINs in MakeSqlRead and hold empty text or 0 when no master row matches.
        ''' </summary>
        Dim KANSEIHIN_NM1 As String
        Dim KANSEIHIN_KIKAKU As String
        Dim KANSEIHIN_LOT_FL As FKDef.genmLotFl
        Dim KANSEIHIN_KNG_HSU_FL As FKDef.genmKngHsuFl
        Dim TAN_RM As String
        Dim JIGYOU_RM As String
        Dim SOUKO_RM As String

        ''' <summary>
        ''' SetToStruct calls this before filling the fields, so no value is carried over from an
        ''' earlier row. Note that the three enum fields reset to Finish, Normal and Down, and CNTER
        ''' resets to -1, not to zero.
        ''' </summary>
        Sub Initialize()
            KAISYA_CD = ""
            DATA_NO = 0
            SETL_YMD = ""
            MON_SIMYMD = ""
            DEN_YMD = ""
            DEN_NO = 0
            JDATA_NO = 0
            JYU_NO = ""
            JMEI_SEQ = 0
            JLINE_NO = 0
            TAN_CD = ""
            BUKA_CD = ""
            JIGYOU_CD = ""
            KANSEIHIN_CD = ""
            LOT_RENBAN = 0
            LOT_NO = ""
            SOUKO_CD = ""
            SUR = 0
            JUR = 0
            TANKA = 0
            KIN = 0
            BIKOU = ""
            PRD_STATE = FKDef.genmPrdState.Finish
            YOTEI_YMD = ""
            START_YMD = ""
            END_YMD = ""
            MEMO = ""
            CHECK_FL = 0
            DENH_FL = 0
            TRK_YMD = ""
            MNT_YMD = ""
            CHG_YMD = ""
            INPMAN = ""
            CNTER = -1
            LOG_FL = 0
            KANSEIHIN_NM1 = ""
            KANSEIHIN_KIKAKU = ""
            KANSEIHIN_LOT_FL = FKDef.genmLotFl.Normal
            KANSEIHIN_KNG_HSU_FL = FKDef.genmKngHsuFl.Down
            TAN_RM = ""
            JIGYOU_RM = ""
            SOUKO_RM = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Shared state between ShowSansyo and the lookup form: ShowSansyo resets it before showing the
    ''' dialog and reads IsSelected and SelLst after the dialog returns.
    ''' </summary>
    Public Structure gtypFK03PrdInfo
        Dim SelLst As List(Of gtypFK03Prd)
        Dim IsSelected As Boolean
        Dim LetFormClose As Boolean

        ''' <summary>
        ''' A new list is assigned each time. A list that an earlier ShowSansyo call handed to its
        ''' caller is therefore not emptied by a later call.
        ''' </summary>
        Sub Initialize()
            SelLst = New List(Of gtypFK03Prd)

            SelLst.Clear()
            IsSelected = False
            LetFormClose = False
        End Sub
    End Structure

    ''' <summary>
    ''' Passed to the form as Default_LogData; ShowSansyo defaults it to OutOfUse.
    ''' </summary>
    Public Enum genmFK03PrdInitialCond_LogData
        OutOfUse = 0
        Include = 1
        Declude = 2
    End Enum

    ''' <summary>
    ''' Options handed to the form constructor. They are built only when a new form is created, so
    ''' they take effect only on the call that creates the form.
    ''' </summary>
    Public Structure gtypFK03PrdInitialCond
        Dim Default_KanseihinCd As String
        Dim IsLock_KanseihinCd As Boolean
        Dim CanMultiSelect As Boolean
        Dim CanUseDenpyoHyouji As Boolean
        Dim Default_LogData As genmFK03PrdInitialCond_LogData
    End Structure

    ''' <summary>
    ''' Survives between ShowSansyo calls; Nothing means the next call constructs a new form.
    ''' EndSansyo and the failure path of ShowSansyo reset it to Nothing.
    ''' </summary>
    Public m_SansyoForm As FRM_FK03_PRD
    ''' <summary>
    ''' Written and read across the modal dialog boundary; see gtypFK03PrdInfo.
    ''' </summary>
    Public m_SansyoInfo As gtypFK03PrdInfo

    ''' <summary>
    ''' Shows the lookup dialog. It returns 0 when something was selected, with PO_SelLst then
    ''' holding the selection, and 100 when nothing was selected. It returns -255 when form
    ''' construction aborted or an exception occurred. Because a surviving form is reused, the
    ''' optional arguments are ignored while m_SansyoForm is already set.
    ''' </summary>
    Public Function ShowSansyo(ByRef PI_OwnerForm As Form,
                               ByRef PO_SelLst As List(Of gtypFK03Prd),
                               Optional PI_CanMultiSelect As Boolean = False,
                               Optional PI_CanUseDenpyoHyouji As Boolean = False,
                               Optional PI_InitialCond_LogData As genmFK03PrdInitialCond_LogData = genmFK03PrdInitialCond_LogData.OutOfUse,
                               Optional PI_Default_KanseihinCd As String = "",
                               Optional PI_IsLock_KanseihinCd As Boolean = False) As Integer

        Dim W_ErrMsg As String = ""
        ' Stays -255 unless the dialog completes; the Finally block uses a negative value as the
        ' signal to discard the form.
        Dim W_Ret As Integer = -255

        Try
            W_ErrMsg = ""

            'リストをクリア
            PO_SelLst.Clear()

            '検索結果退避用構造体を初期化
            m_SansyoInfo.Initialize()

            ' Building a new form happens only here. On later calls the existing form, with its
            ' earlier initial conditions, is shown again.
            If m_SansyoForm Is Nothing Then
                'フォームが開かれていない場合、参照画面を開き、初期化
                Dim W_InitialCond As gtypFK03PrdInitialCond
                With W_InitialCond
                    ' Leading and trailing blanks are removed from the default code before the
                    ' form sees it.
                    .Default_KanseihinCd = Trim(PI_Default_KanseihinCd)
                    .IsLock_KanseihinCd = PI_IsLock_KanseihinCd
                    .CanMultiSelect = PI_CanMultiSelect
                    .CanUseDenpyoHyouji = PI_CanUseDenpyoHyouji
                    .Default_LogData = PI_InitialCond_LogData

                    m_SansyoForm = New FRM_FK03_PRD(W_InitialCond)
                End With

                ' The constructor reports its own error and marks the form Abort. Leaving the Try
                ' here keeps W_Ret at -255, so the Finally disposes the half-built form, and
                ' W_ErrMsg stays empty, so no second message appears.
                If m_SansyoForm.DialogResult = DialogResult.Abort Then
                    'エラーメッセージは、Newの中で既に表示しているため、lErrMaegへの設定は行わない
                    Exit Try
                End If
            End If

            'フォームがオープンされたら、フォーム再表示（フォーカスセット）
            m_SansyoForm.ShowDialog(PI_OwnerForm)

            '処理結果となる構造体を設定
            If m_SansyoInfo.IsSelected Then
                '正常終了
                PO_SelLst = m_SansyoInfo.SelLst
                ' PO_SelLst now refers to the very list held in m_SansyoInfo, not a copy. It
                ' remains valid after the next call because Initialize swaps in a new list rather
                ' than clearing this one.
                W_Ret = 0
            Else
                '取消選択
                W_Ret = 100
            End If
        Catch Ex As Exception
            ' Frame 0 of a stack trace taken here is this method itself, so the message names this
            ' module's type and ShowSansyo.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)

            W_ErrMsg = Ex.Message & vbNewLine & vbNewLine _
                            & sf.GetMethod().ReflectedType.ToString & vbNewLine _
                            & sf.GetMethod().Name
        Finally
            '終了するときはフォームを解放する
            If W_Ret < 0 Then
                ' Runs for both the abort path and exceptions. Any failure while disposing,
                ' including there being no form at all, is swallowed so that the error message
                ' below is still shown.
                Try
                    m_SansyoForm.Dispose()
                    m_SansyoForm = Nothing
                Catch ex As Exception

                End Try
            End If

            ' Shown only for exceptions; the abort path leaves this empty on purpose.
            If W_ErrMsg <> "" Then
                MessageBox.Show(W_ErrMsg, C_MODULE_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ShowSansyo = W_Ret
    End Function

    ''' <summary>
    ''' Closes and forgets the cached form so that the next ShowSansyo builds a fresh one with new
    ''' initial conditions. Does nothing if no form exists, and any exception is swallowed.
    ''' </summary>
    Public Sub EndSansyo()

        Try

            If m_SansyoForm IsNot Nothing Then
                ' Set before Close, so the flag is already True in m_SansyoInfo while the form is
                ' closing.
                m_SansyoInfo.LetFormClose = True
                m_SansyoForm.Close()
                m_SansyoForm = Nothing
            End If

        Catch Ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads one record by DATA_NO from the current and log tables combined and fills PO_Struct. It
    ''' returns 0 on success and 15 when the database layer answers Com01Err.Inv. It returns -255
    ''' with PO_ErrMsg set on any other failure.
    ''' </summary>
    Public Function GetOneDenpyoWithLog(ByVal PI_DataNo As Integer,
                                        ByRef PO_Struct As gtypFK03Prd,
                                        ByRef PO_ErrMsg As String) As Integer

        Dim W_Ret As Integer = -255
        Dim wComErr As Com01Def.Com01Err
        Dim W_Sql As String
        Dim W_DtSet As DataSet = Nothing

        Try
            '初期値を設定
            PO_ErrMsg = ""

            'SQL文の設定
            W_Sql = MakeSqlRead(PI_DataNo, 0)

            '生産データ、生産履歴データを読込

            'データセット生成
            W_DtSet = New DataSet
            'SQL実行
            wComErr = FK01.gcnnMain.ExecuteAdapter(W_Sql, W_DtSet, "")

            ' Inv returns 15 without a message text, unlike other errors, which keep -255 and set
            ' PO_ErrMsg.
            If wComErr <> 0 Then
                If wComErr = Com01Err.Inv Then
                    '中止メッセージで入力を中止させる
                    W_Ret = 15
                    Exit Try
                End If

                PO_ErrMsg = "生産データ、生産履歴データの読み込みに失敗しました。"
                Exit Try
            End If

            '伝票データを設定
            Dim W_dr As DataRow = W_DtSet.Tables(0).Rows(0)
            ' The row taken just above is the first in MakeSqlRead's ordering: among current and
            ' log rows for this DATA_NO, it has the newest DEN_YMD and then the newest MNT_YMD.
            ' When nothing matches, Rows(0) throws, and the Catch turns that into -255 with the
            ' exception text.
            SetToStruct(W_dr, PO_Struct)

            'ここまで来たら、すべて正常終了
            W_Ret = 0

        Catch Ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)

            PO_ErrMsg = Ex.Message & vbNewLine & vbNewLine _
                            & sf.GetMethod().ReflectedType.ToString & vbNewLine _
                            & sf.GetMethod().Name
        Finally
            ' The DataSet is released on every exit path, and a failure during release never
            ' replaces the result code.
            Try
                '終了するときはﾃﾞｰﾀｾｯﾄも解放する
                If W_DtSet IsNot Nothing Then
                    W_DtSet.Dispose()
                    W_DtSet = Nothing
                End If
            Catch

            End Try
        End Try

        GetOneDenpyoWithLog = W_Ret
    End Function

    ''' <summary>
    ''' Fills PO_DataList with every current and logged row sharing the slip number PI_DenNo, in
    ''' MakeSqlRead's order. The return codes follow GetOneDenpyoWithLog, except that an empty
    ''' result succeeds with an empty list.
    ''' </summary>
    Public Function GetDenpyoLstWithLog(ByVal PI_DenNo As Integer,
                                        ByRef PO_DataList As List(Of gtypFK03Prd),
                                        ByRef PO_ErrMsg As String) As Integer

        Dim W_Ret As Integer = -255
        Dim wComErr As Com01Def.Com01Err
        Dim W_Sql As String
        Dim W_DtSet As DataSet = Nothing

        ' A single working structure is reused for every row. Since gtypFK03Prd is a value type,
        ' Add stores a copy, and SetToStruct re-initializes it each time, so list entries never
        ' share data.
        Dim Wk_Struct As New gtypFK03Prd

        Try
            '初期値を設定
            PO_ErrMsg = ""

            'リストが作成されていない場合はエラー
            If PO_DataList Is Nothing Then
                ' The caller must supply an existing list; this check returns -255 instead of
                ' letting Clear throw.
                PO_ErrMsg = "生産データを設定するリストがNothingです"
                Exit Try
            End If

            '同一伝票NOのデータを全量返します
            'クリア
            PO_DataList.Clear()

            'SQL文の設定
            W_Sql = MakeSqlRead(0, PI_DenNo)

            'データセット生成
            W_DtSet = New DataSet
            'SQL実行
            wComErr = FK01.gcnnMain.ExecuteAdapter(W_Sql, W_DtSet, "")

            ' Same error mapping as in GetOneDenpyoWithLog: 15 for Inv, -255 with a message
            ' otherwise.
            If wComErr <> 0 Then
                If wComErr = Com01Err.Inv Then
                    '中止メッセージで入力を中止させる
                    W_Ret = 15
                    Exit Try
                End If

                PO_ErrMsg = "生産データ、生産履歴データの読み込みに失敗しました。"
                Exit Try
            End If

            '1行ずつ取り出し
            With W_DtSet.Tables(0)
                ' Zero rows skips the loop and still returns 0, so callers must check the list
                ' count themselves.
                For i As Integer = 0 To .Rows.Count - 1
                    Dim W_dr As DataRow = .Rows(i)

                    '1行分を取り出し
                    SetToStruct(W_dr, Wk_Struct)

                    'リストに格納
                    PO_DataList.Add(Wk_Struct)
                Next
            End With

            'ここまで来たら、すべて正常終了
            W_Ret = 0
        Catch Ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)

            PO_ErrMsg = Ex.Message & vbNewLine & vbNewLine _
                            & sf.GetMethod().ReflectedType.ToString & vbNewLine _
                            & sf.GetMethod().Name
        Finally
            Try
                '終了するときはﾃﾞｰﾀｾｯﾄも解放する
                If W_DtSet IsNot Nothing Then
                    W_DtSet.Dispose()
                    W_DtSet = Nothing
                End If
            Catch

            End Try
        End Try

        '後処理
        GetDenpyoLstWithLog = W_Ret
    End Function

    ''' <summary>
    ''' Builds a SELECT that unions current production rows with log rows of LOG_FL 4, with master
    ''' names joined into both halves. A nonzero PI_DataNo or PI_DenNo adds a filter; zero means no
    ''' filter on that column. The company filter always applies.
    ''' </summary>
    Private Function MakeSqlRead(PI_DataNo As Integer, _
                                 PI_DenNo As Integer) As String

        Dim strSQL As New StringBuilder

        strSQL.Length = 0

        strSQL.AppendLine("SELECT ")
        strSQL.AppendLine(" D61A.* ")
        strSQL.AppendLine("FROM ")
        ' The two SELECTs are wrapped in a derived table named D61A so that one ORDER BY can sort
        ' the combined result.
        strSQL.AppendLine(" (")
        strSQL.AppendLine("(")
        strSQL.AppendLine("SELECT ")
        strSQL.AppendLine(" D61.KAISYA_CD, ")
        strSQL.AppendLine(" D61.DATA_NO, ")
        strSQL.AppendLine(" D61.SETL_YMD, ")
        strSQL.AppendLine(" D61.MON_SIMYMD, ")
        strSQL.AppendLine(" D61.DEN_YMD, ")
        strSQL.AppendLine(" D61.DEN_NO, ")
        strSQL.AppendLine(" D61.JDATA_NO, ")
        strSQL.AppendLine(" D61.JYU_NO, ")
        strSQL.AppendLine(" D61.JMEI_SEQ, ")
        strSQL.AppendLine(" D61.TAN_CD, ")
        strSQL.AppendLine(" D61.BUKA_CD, ")
        strSQL.AppendLine(" D61.JIGYOU_CD, ")
        strSQL.AppendLine(" D61.KANSEIHIN_CD, ")
        strSQL.AppendLine(" D61.LOT_RENBAN, ")
        strSQL.AppendLine(" D61.LOT_NO, ")
        strSQL.AppendLine(" D61.SOUKO_CD, ")
        strSQL.AppendLine(" D61.SUR, ")
        strSQL.AppendLine(" D61.JUR, ")
        strSQL.AppendLine(" D61.TANKA, ")
        strSQL.AppendLine(" D61.KIN, ")
        strSQL.AppendLine(" D61.BIKOU, ")
        strSQL.AppendLine(" D61.PRD_STATE, ")
        strSQL.AppendLine(" D61.YOTEI_YMD, ")
        strSQL.AppendLine(" D61.START_YMD, ")
        strSQL.AppendLine(" D61.END_YMD, ")
        strSQL.AppendLine(" D61.MEMO, ")
        strSQL.AppendLine(" D61.CHECK_FL, ")
        strSQL.AppendLine(" D61.DENH_FL, ")
        strSQL.AppendLine(" D61.TRK_YMD, ")
        strSQL.AppendLine(" D61.MNT_YMD, ")
        strSQL.AppendLine(" D61.CHG_YMD, ")
        strSQL.AppendLine(" D61.INPMAN, ")
        strSQL.AppendLine(" D61.CNTER, ")
        ' Current rows have no log flag, so a literal 0 fills that column. This keeps the column
        ' list aligned with the log half and lets SetToStruct read LOG_FL from every row.
        strSQL.AppendLine(" 0 AS LOG_FL, ")
        ' The joins are LEFT JOINs, so missing order lines or master rows would give NULL. ISNULL
        ' turns these into 0 or empty text, which SetToStruct can convert without failing.
        strSQL.AppendLine(" ISNULL(D07.LINE_NO, 0) AS JLINE_NO, ")
        strSQL.AppendLine(" ISNULL(M52_H.HIN_NM, '') AS KANSEIHIN_NM1, ")
        strSQL.AppendLine(" ISNULL(M52_H.HIN_NM2, '') AS KANSEIHIN_KIKAKU, ")
        ' The default is concatenated into the SQL text, so the query contains the literal 0.
        strSQL.AppendLine(" ISNULL(M52_H.LOT_FL, " & 0 & ") AS KANSEIHIN_LOT_FL, ")
        strSQL.AppendLine(" ISNULL(M52_H.KNG_HSU_FL, " & 0 & ") AS KANSEIHIN_KNG_HSU_FL, ")
        strSQL.AppendLine(" ISNULL(M29.TAN_RM, '') AS TAN_RM, ")
        strSQL.AppendLine(" ISNULL(M20.JIGYOU_RM, '') AS JIGYOU_RM, ")
        strSQL.AppendLine(" ISNULL(M50_H.SOUKO_RM, '') AS SOUKO_RM ")
        strSQL.AppendLine("FROM ")
        strSQL.AppendLine(" D61_PRD_HD AS D61 ")
        strSQL.AppendLine(" LEFT JOIN D07_JYU_BD AS D07 ON ")
        strSQL.AppendLine("  (D61.KAISYA_CD = D07.KAISYA_CD AND ")
        strSQL.AppendLine("   D61.JDATA_NO = D07.JDATA_NO AND ")
        strSQL.AppendLine("   D61.JMEI_SEQ = D07.JMEI_SEQ) ")
        strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52_H ON ")
        strSQL.AppendLine("  (D61.KAISYA_CD = M52_H.KAISYA_CD AND ")
        strSQL.AppendLine("   D61.KANSEIHIN_CD = M52_H.HIN_CD) ")
        strSQL.AppendLine(" LEFT JOIN M29_TANTO AS M29 ON ")
        strSQL.AppendLine("  (D61.KAISYA_CD = M29.KAISYA_CD AND ")
        strSQL.AppendLine("   D61.TAN_CD = M29.TAN_CD) ")
        strSQL.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS M20 ON ")
        strSQL.AppendLine("  (D61.KAISYA_CD = M20.KAISYA_CD AND ")
        strSQL.AppendLine("   D61.JIGYOU_CD = M20.JIGYOU_CD) ")
        strSQL.AppendLine(" LEFT JOIN M50_SOUKO AS M50_H ON ")
        strSQL.AppendLine("  (D61.KAISYA_CD = M50_H.KAISYA_CD AND ")
        strSQL.AppendLine("   D61.SOUKO_CD = M50_H.SOUKO_CD) ")
        ' Each optional condition ends in AND, and the company condition that always follows
        ' closes the clause. For example, MakeSqlRead(0, 123) yields "D61.DEN_NO = 123 AND
        ' D61.KAISYA_CD = '...'".
        strSQL.AppendLine("WHERE ")
        If PI_DataNo <> 0 Then
            strSQL.AppendLine(" D61.DATA_NO = " & PI_DataNo & " AND ")
        End If
        If PI_DenNo <> 0 Then
            strSQL.AppendLine(" D61.DEN_NO = " & PI_DenNo & " AND ")
        End If
        ' Single quotes in the company code are doubled so that the value stays inside its SQL
        ' string literal.
        strSQL.AppendLine(" D61.KAISYA_CD = '" & FK01.gstrKaiCd.Replace("'", "''") & "' ")
        strSQL.AppendLine(")")
        ' UNION ALL matches columns by position, so any column added or reordered in one SELECT
        ' must be changed the same way in the other. UNION ALL also keeps rows that appear in both
        ' halves.
        strSQL.AppendLine(" UNION ALL ")
        strSQL.AppendLine("(")
        strSQL.AppendLine("SELECT ")
        strSQL.AppendLine(" DR61.KAISYA_CD, ")
        strSQL.AppendLine(" DR61.DATA_NO, ")
        strSQL.AppendLine(" DR61.SETL_YMD, ")
        strSQL.AppendLine(" DR61.MON_SIMYMD, ")
        strSQL.AppendLine(" DR61.DEN_YMD, ")
        strSQL.AppendLine(" DR61.DEN_NO, ")
        strSQL.AppendLine(" DR61.JDATA_NO, ")
        strSQL.AppendLine(" DR61.JYU_NO, ")
        strSQL.AppendLine(" DR61.JMEI_SEQ, ")
        strSQL.AppendLine(" DR61.TAN_CD, ")
        strSQL.AppendLine(" DR61.BUKA_CD, ")
        strSQL.AppendLine(" DR61.JIGYOU_CD, ")
        strSQL.AppendLine(" DR61.KANSEIHIN_CD, ")
        strSQL.AppendLine(" DR61.LOT_RENBAN, ")
        strSQL.AppendLine(" DR61.LOT_NO, ")
        strSQL.AppendLine(" DR61.SOUKO_CD, ")
        strSQL.AppendLine(" DR61.SUR, ")
        strSQL.AppendLine(" DR61.JUR, ")
        strSQL.AppendLine(" DR61.TANKA, ")
        strSQL.AppendLine(" DR61.KIN, ")
        strSQL.AppendLine(" DR61.BIKOU, ")
        strSQL.AppendLine(" DR61.PRD_STATE, ")
        strSQL.AppendLine(" DR61.YOTEI_YMD, ")
        strSQL.AppendLine(" DR61.START_YMD, ")
        strSQL.AppendLine(" DR61.END_YMD, ")
        strSQL.AppendLine(" DR61.MEMO, ")
        strSQL.AppendLine(" DR61.CHECK_FL, ")
        strSQL.AppendLine(" DR61.DENH_FL, ")
        strSQL.AppendLine(" DR61.TRK_YMD, ")
        strSQL.AppendLine(" DR61.MNT_YMD, ")
        strSQL.AppendLine(" DR61.CHG_YMD, ")
        strSQL.AppendLine(" DR61.INPMAN, ")
        strSQL.AppendLine(" DR61.CNTER, ")
        strSQL.AppendLine(" DR61.LOG_FL, ")
        strSQL.AppendLine(" ISNULL(D07.LINE_NO, 0) AS JLINE_NO, ")
        strSQL.AppendLine(" ISNULL(M52_H.HIN_NM, '') AS KANSEIHIN_NM1, ")
        strSQL.AppendLine(" ISNULL(M52_H.HIN_NM2, '') AS KANSEIHIN_KIKAKU, ")
        strSQL.AppendLine(" ISNULL(M52_H.LOT_FL, " & 0 & ") AS KANSEIHIN_LOT_FL, ")
        strSQL.AppendLine(" ISNULL(M52_H.KNG_HSU_FL, " & 0 & ") AS KANSEIHIN_KNG_HSU_FL, ")
        strSQL.AppendLine(" ISNULL(M29.TAN_RM, '') AS TAN_RM, ")
        strSQL.AppendLine(" ISNULL(M20.JIGYOU_RM, '') AS JIGYOU_RM, ")
        strSQL.AppendLine(" ISNULL(M50_H.SOUKO_RM, '') AS SOUKO_RM ")
        strSQL.AppendLine("FROM ")
        ' The log half repeats the current half's joins and defaults, but reads DR61 columns,
        ' including the stored LOG_FL.
        strSQL.AppendLine(" DR61_PRD_HD_LOG AS DR61 ")
        strSQL.AppendLine(" LEFT JOIN D07_JYU_BD AS D07 ON ")
        strSQL.AppendLine("  (DR61.KAISYA_CD = D07.KAISYA_CD AND ")
        strSQL.AppendLine("   DR61.JDATA_NO = D07.JDATA_NO AND ")
        strSQL.AppendLine("   DR61.JMEI_SEQ = D07.JMEI_SEQ) ")
        strSQL.AppendLine(" LEFT JOIN M52_HIN AS M52_H ON ")
        strSQL.AppendLine("  (DR61.KAISYA_CD = M52_H.KAISYA_CD AND ")
        strSQL.AppendLine("   DR61.KANSEIHIN_CD = M52_H.HIN_CD) ")
        strSQL.AppendLine(" LEFT JOIN M29_TANTO AS M29 ON ")
        strSQL.AppendLine("  (DR61.KAISYA_CD = M29.KAISYA_CD AND ")
        strSQL.AppendLine("   DR61.TAN_CD = M29.TAN_CD) ")
        strSQL.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS M20 ON ")
        strSQL.AppendLine("  (DR61.KAISYA_CD = M20.KAISYA_CD AND ")
        strSQL.AppendLine("   DR61.JIGYOU_CD = M20.JIGYOU_CD) ")
        strSQL.AppendLine(" LEFT JOIN M50_SOUKO AS M50_H ON ")
        strSQL.AppendLine("  (DR61.KAISYA_CD = M50_H.KAISYA_CD AND ")
        strSQL.AppendLine("   DR61.SOUKO_CD = M50_H.SOUKO_CD) ")
        strSQL.AppendLine("WHERE ")
        If PI_DataNo <> 0 Then
            strSQL.AppendLine(" DR61.DATA_NO = " & PI_DataNo & " AND ")
        End If
        If PI_DenNo <> 0 Then
            strSQL.AppendLine(" DR61.DEN_NO = " & PI_DenNo & " AND ")
        End If
        ' Only log rows whose LOG_FL equals 4 are included; rows with other flag values never
        ' reach the callers.
        strSQL.AppendLine(" DR61.LOG_FL = " & 4 & " AND ")
        strSQL.AppendLine(" DR61.KAISYA_CD = '" & FK01.gstrKaiCd.Replace("'", "''") & "' ")
        strSQL.AppendLine(")")
        strSQL.AppendLine(" ) AS D61A ")
        ' Newest slip date first, then highest DATA_NO, then newest maintenance time.
        ' GetOneDenpyoWithLog relies on this ordering when it takes the first row.
        strSQL.AppendLine("ORDER BY ")
        strSQL.AppendLine(" D61A.DEN_YMD DESC, D61A.DATA_NO DESC, D61A.MNT_YMD DESC ")

        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' dataRow型の値を、構造体に設定
    ''' </summary>
    ''' <param name="PI_dr"></param>
    ''' <param name="PO_Struct"></param>
    ''' <remarks></remarks>
    Public Sub SetToStruct(ByRef PI_dr As DataRow,
                           ByRef PO_Struct As gtypFK03Prd)

        ' Initializing first ensures that the defaults from gtypFK03Prd.Initialize apply before
        ' any field is overwritten.
        PO_Struct.Initialize()

        ' Columns that come straight from the two tables are not wrapped in ISNULL. A DBNull in
        ' any of them makes CType throw, and the calling routine then fails with -255.
        PO_Struct.KAISYA_CD = CType(PI_dr("KAISYA_CD"), String).Trim
        PO_Struct.DATA_NO = CType(PI_dr("DATA_NO"), Integer)
        PO_Struct.SETL_YMD = CType(PI_dr("SETL_YMD"), String).Trim
        PO_Struct.MON_SIMYMD = CType(PI_dr("MON_SIMYMD"), String).Trim
        PO_Struct.DEN_YMD = CType(PI_dr("DEN_YMD"), String).Trim
        PO_Struct.DEN_NO = CType(PI_dr("DEN_NO"), Integer)
        PO_Struct.JDATA_NO = CType(PI_dr("JDATA_NO"), Integer)
        PO_Struct.JYU_NO = CType(PI_dr("JYU_NO"), String).Trim
        PO_Struct.JMEI_SEQ = CType(PI_dr("JMEI_SEQ"), Integer)
        PO_Struct.JLINE_NO = CType(PI_dr("JLINE_NO"), Integer)
        PO_Struct.TAN_CD = CType(PI_dr("TAN_CD"), String).Trim
        PO_Struct.BUKA_CD = CType(PI_dr("BUKA_CD"), String).Trim
        PO_Struct.JIGYOU_CD = CType(PI_dr("JIGYOU_CD"), String).Trim
        PO_Struct.KANSEIHIN_CD = CType(PI_dr("KANSEIHIN_CD"), String).Trim
        PO_Struct.LOT_RENBAN = CType(PI_dr("LOT_RENBAN"), Integer)
        PO_Struct.LOT_NO = CType(PI_dr("LOT_NO"), String).Trim
        PO_Struct.SOUKO_CD = CType(PI_dr("SOUKO_CD"), String).Trim
        PO_Struct.SUR = CType(PI_dr("SUR"), Decimal)
        PO_Struct.JUR = CType(PI_dr("JUR"), Decimal)
        PO_Struct.TANKA = CType(PI_dr("TANKA"), Decimal)
        PO_Struct.KIN = CType(PI_dr("KIN"), Decimal)
        PO_Struct.BIKOU = CType(PI_dr("BIKOU"), String).Trim
        ' The column value converts to Integer first and is then stored in the enum field; values
        ' the enum does not name are kept as they are.
        PO_Struct.PRD_STATE = CType(PI_dr("PRD_STATE"), Integer)
        PO_Struct.YOTEI_YMD = CType(PI_dr("YOTEI_YMD"), String).Trim
        PO_Struct.START_YMD = CType(PI_dr("START_YMD"), String).Trim
        PO_Struct.END_YMD = CType(PI_dr("END_YMD"), String).Trim
        PO_Struct.MEMO = CType(PI_dr("MEMO"), String).Trim
        PO_Struct.CHECK_FL = CType(PI_dr("CHECK_FL"), Integer)
        PO_Struct.DENH_FL = CType(PI_dr("DENH_FL"), Integer)
        ' Formatting uses the invariant culture, so "/" and ":" stay literal whatever the
        ' machine's regional settings. The result is always 19 characters in the pattern
        ' yyyy/MM/dd HH:mm:ss, which sorts correctly as text.
        PO_Struct.TRK_YMD = CType(CType(PI_dr("TRK_YMD"), Date).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo), String)
        PO_Struct.MNT_YMD = CType(CType(PI_dr("MNT_YMD"), Date).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo), String)
        PO_Struct.CHG_YMD = CType(CType(PI_dr("CHG_YMD"), Date).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo), String)
        PO_Struct.INPMAN = CType(PI_dr("INPMAN"), String).Trim
        PO_Struct.CNTER = CType(PI_dr("CNTER"), Integer)
        PO_Struct.LOG_FL = CType(PI_dr("LOG_FL"), Integer)
        PO_Struct.KANSEIHIN_NM1 = CType(PI_dr("KANSEIHIN_NM1"), String).Trim
        PO_Struct.KANSEIHIN_KIKAKU = CType(PI_dr("KANSEIHIN_KIKAKU"), String).Trim
        PO_Struct.KANSEIHIN_LOT_FL = CType(PI_dr("KANSEIHIN_LOT_FL"), Integer)
        PO_Struct.KANSEIHIN_KNG_HSU_FL = CType(PI_dr("KANSEIHIN_KNG_HSU_FL"), Integer)
        PO_Struct.TAN_RM = CType(PI_dr("TAN_RM"), String).Trim
        PO_Struct.JIGYOU_RM = CType(PI_dr("JIGYOU_RM"), String).Trim
        PO_Struct.SOUKO_RM = CType(PI_dr("SOUKO_RM"), String).Trim

    End Sub

End Module

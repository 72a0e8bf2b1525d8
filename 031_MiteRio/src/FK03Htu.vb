' Reads purchase-order header records, either through a search dialog kept alive across calls or
' directly by data number or order number. ShowSansyo resets the shared result area m_SansyoInfo,
' builds the FRM_FK03_HTU form only when none exists, shows it modally, and then reads IsSelected
' and SelLst from m_SansyoInfo. EndSansyo raises LetFormClose, closes the form and drops the
' reference, so the next ShowSansyo builds a fresh one. GetOneDenpyoWithLog and
' GetDenpyoLstWithLog get one query from MakeSqlRead, run it through gcnnMain.ExecuteAdapter and
' map each row with SetToStruct. The query covers both the main header table and its log table.
Option Explicit On
Option Strict On
Imports System.Text

''' <summary>
''' Module members are shared, so m_SansyoForm and m_SansyoInfo are one instance for every caller
''' until EndSansyo or a failed ShowSansyo clears the form.
''' </summary>
Public Module FK03Htu
    ' 20220308 汎用データから発注データを参照するため、FK03Htu.vbを新規作成した。


    ' 複数の場所から呼ばれるので
    ' 呼出す度に newされるのではなく
    ' 一度だけnewされる（メニューから呼ばれたら終わるまで）
    Private Const C_MODULE_NAME As String = "FK03Htu"


#Region " 変数宣言 "
    ' 発注検索画面（フォーム）
    Public m_SansyoForm As FRM_FK03_HTU

    ' 発注検索結果格納エリア
    Public m_SansyoInfo As gtypFK03HtuInfo
#End Region


#Region " 参照関数 "
#Region " 発注検索用画面呼出し＆終了 "
#Region " 発注検索用画面呼出し "
    ''' <summary>
    ''' 発注検索用画面を開きます
    ''' </summary>
    ''' <param name="PI_OwnerForm">    (INP)親フォーム</param>
    ''' <param name="PO_SelLst">       (OUT)選択された発注データ情報一覧（「検索一覧（明細）で行選択する」の場合、複数レコードになる可能性あり）</param>
    ''' <param name="PI_InitialCond_NyuukaFl">
    '''         (INP,OPT)初期状態として入荷が終了しているものを見るか否か （省略可、省略した場合、「genmFK03InitialCond_NyuukaFl.Any」として扱います、どの入荷状態でも選択可）
    ''' </param>
    ''' <param name="PI_CanMultiSelect">
    '''         (INP,OPT)複数選択を許可するか否か
    ''' </param>
    ''' <param name="PI_CanUseDenpyoHyouji">
    '''         (INP,OPT)伝票一覧を使うかどうか
    ''' </param>
    ''' <param name="PI_InitialCond_LogData">
    '''         (INP,OPT)初期状態としてログデータを「含む」「除く」的初期設定を行うか否か
    '''                   （省略可、省略した場合（=OutOfUseとして渡した場合）、ログデータ的初期設定は行わない
    '''                     Include       : 含む
    '''                     Declude       : 除く
    ''' </param>
    ''' <returns>0 : 選択された
    '''          100: 選択しなかった</returns>
    ''' <remarks></remarks>
    Public Function ShowSansyo(ByRef PI_OwnerForm As Form,
                               ByRef PO_SelLst As List(Of gtypFK03Htu),
                               Optional ByVal PI_InitialCond_NyuukaFl As genmFK03InitialCond_NyuukaFl =
                                                   genmFK03InitialCond_NyuukaFl.Any,
                               Optional ByVal PI_CanMultiSelect As Boolean = False,
                               Optional ByVal PI_CanUseDenpyoHyouji As Boolean = False,
                               Optional ByVal PI_InitialCond_LogData As genmFK03HtuInitialCond_LogData =
                                                  genmFK03HtuInitialCond_LogData.OutOfUse) As Integer
        ' Stays -255 on the Abort path and on any exception. The Finally block treats any negative
        ' value as failure and throws the form away.
        Dim rtn As Integer = -255
        Dim strErr As String = ""

        Try
            strErr = ""

            ' The caller must pass a list instance. Nothing raises here, is caught, and yields
            ' -255 with a warning box.
            PO_SelLst.Clear()

            ' m_SansyoInfo is a module field, so Initialize resets the shared value in place
            ' rather than a copy.
            m_SansyoInfo.Initialize()

            ' Initial conditions are passed only when the form is constructed. A reused form keeps
            ' the conditions of the call that built it.
            If m_SansyoForm Is Nothing Then
                Dim typInitialCond As gtypFK03HtuInitialCond
                typInitialCond.Default_NyuukaFl = PI_InitialCond_NyuukaFl
                typInitialCond.CanMultiSelect = PI_CanMultiSelect
                typInitialCond.CanUseDenpyoHyouji = PI_CanUseDenpyoHyouji
                typInitialCond.Default_LogData = PI_InitialCond_LogData
                m_SansyoForm = New FRM_FK03_HTU(typInitialCond)

                ' A form that already reports Abort after construction is never shown. Leaving
                ' with -255 makes Finally dispose it and set it to Nothing, so the next call tries
                ' construction again.
                If m_SansyoForm.DialogResult = DialogResult.Abort Then
                    Exit Try
                End If
            End If
            ' Blocks until the dialog closes. Whatever fills m_SansyoInfo must do so before this
            ' returns, because the result is read right after.
            m_SansyoForm.ShowDialog(PI_OwnerForm)

            If m_SansyoInfo.IsSelected Then
                ' The caller's ByRef variable now refers to the shared SelLst instead of the list
                ' cleared above. The next Initialize assigns a new list, so this one keeps its
                ' contents.
                PO_SelLst = m_SansyoInfo.SelLst
                rtn = 0
            Else
                ' A dialog closed without a selection returns 100 and keeps the form alive for
                ' reuse.
                rtn = 100
            End If

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is ShowSansyo itself, so the message names this module
            ' and method, not the method that threw.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErr = ex.Message & vbCrLf & vbCrLf _
                   & st.GetMethod().ReflectedType.ToString & vbCrLf _
                   & st.GetMethod().Name()
        Finally
            ' Only failures discard the form; results 0 and 100 keep it. If the form was never
            ' built, Dispose on Nothing throws and the inner Catch swallows it.
            If rtn < 0 Then
                Try
                    m_SansyoForm.Dispose()
                    m_SansyoForm = Nothing
                Catch ex As Exception
                End Try
            End If

            ' Only the exception path fills strErr. The Abort path returns -255 without a message.
            If strErr <> "" Then
                MessageBox.Show(strErr, C_MODULE_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

        Return rtn
    End Function
#End Region


#Region " 発注伝票検索用画面終了処理 "
    ''' <summary>
    ''' 発注伝票検索用画面終了処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EndSansyo()
        ' Every error here is swallowed, so EndSansyo never throws to its caller.
        Try
            If m_SansyoForm Is Nothing Then
            Else
                ' LetFormClose is set before Close, so it is already True while the form is
                ' closing. ShowSansyo's next Initialize puts it back to False.
                m_SansyoInfo.LetFormClose = True
                m_SansyoForm.Close()
                ' After this, the next ShowSansyo constructs a new form with the initial
                ' conditions of that call.
                m_SansyoForm = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region
#End Region
#End Region


#Region " 参照を介さずに呼び出す、データを返す関数 "
#Region " 単一データ読込（ログデータ込） "
    ''' <summary>
    ''' 発注、発注履歴データをログデータ扱いで、単一読み込みを行います。
    ''' （もし対象データが２レコード以上あったら、並び順で先頭のものを返します）
    ''' </summary>
    ''' <param name="PI_DataNo">       (INP)発注データNo</param>
    ''' <param name="PO_Struct">       (OUT)読み込んだ発注データ</param>
    ''' <param name="PO_ErrMsg">       (OUT)エラーが起きた場合、その原因を説明するコメント</param>
    ''' <returns>0 : 読込めた
    '''          15: 対象データが無い
    '''          XX: エラーが起きた</returns>
    ''' <remarks></remarks>
    Public Function GetOneDenpyoWithLog(ByVal PI_DataNo As Integer,
                                        ByRef PO_Struct As gtypFK03Htu,
                                        ByRef PO_ErrMsg As String) As Integer
        ' -255 is returned for read failures and exceptions, always with PO_ErrMsg set. 15 is
        ' returned only for the Inv code, with PO_ErrMsg left empty.
        Dim rtn As Integer = -255
        Dim err As Com01Def.Com01Err
        Dim strSQL As String
        Dim ds As DataSet = Nothing

        Try
            PO_ErrMsg = ""

            ' An empty order number leaves out the HTU_NO filter, so the query matches on HDATA_NO
            ' and company only, across both main and log rows.
            strSQL = MakeSqlRead(PI_DataNo, "")
            ds = New DataSet()
            err = gcnnMain.ExecuteAdapter(strSQL, ds, "")
            If err <> 0 Then
                ' ExecuteAdapter's Inv result is treated as no matching rows and mapped to 15. Any
                ' other nonzero code is reported as a read failure.
                If err = Com01Def.Com01Err.Inv Then
                    rtn = 15
                Else
                    PO_ErrMsg = "発注データ、発注履歴データの読み込みに失敗しました。"
                End If

                Exit Try
            End If

            ' Only the first row is used. Under MakeSqlRead's ORDER BY, that is the row with the
            ' latest DEN_YMD, then the highest HDATA_NO, then the latest MNT_YMD. A main row and a
            ' log row with the same number are ranked by those columns alone.
            SetToStruct(ds.Tables(0).Rows(0), PO_Struct)

            rtn = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                   & st.GetMethod().ReflectedType.ToString & vbCrLf _
                   & st.GetMethod().Name()
        Finally
            ' The DataSet is released on every path, including early exits and exceptions. Errors
            ' during disposal are ignored so they cannot replace the result.
            Try
                If ds Is Nothing Then
                Else
                    ds.Dispose()
                    ds = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

        Return rtn
    End Function
#End Region

#Region " LOG データ含む読込み "
    ''' <summary>
    ''' 発注データをログデータ扱いで、読み込みを行います。
    ''' </summary>
    ''' <param name="PI_HtuNo">        (INP)発注No</param>
    ''' <param name="PO_DataList">     (OUT)読み込んだ発注データ一覧</param>
    ''' <param name="PO_ErrMsg">       (OUT)エラーが起きた場合、その原因を説明するコメント</param>
    ''' <returns>0 : 読込めた
    '''          15: 対象データが無い
    '''          XX: エラーが起きた</returns>
    ''' <remarks></remarks>
    Public Function GetDenpyoLstWithLog(ByVal PI_HtuNo As String,
                                        ByRef PO_DataList As List(Of gtypFK03Htu),
                                        ByRef PO_ErrMsg As String) As Integer
        ' Same return convention as GetOneDenpyoWithLog: 0 read, 15 for the Inv code, -255
        ' otherwise with PO_ErrMsg set.
        Dim rtn As Integer = -255
        Dim err As Com01Def.Com01Err
        Dim strSQL As String
        Dim ds As DataSet = Nothing

        ' gtypFK03Htu is a structure, so each Add below stores a copy. Reusing this one variable
        ' for every row does not make the list entries share data.
        Dim W_typDenpyo As New gtypFK03Htu

        Try
            PO_ErrMsg = ""

            ' The list is not created here. The caller must supply one, and Nothing returns -255
            ' with a message.
            If PO_DataList Is Nothing Then
                PO_ErrMsg = "発注データを設定するリストがNothingです"
                Exit Try
            End If

            ' The list is cleared before querying, so on 15, -255 or an exception the caller gets
            ' an empty list.
            PO_DataList.Clear()

            ' DataNo 0 drops the HDATA_NO filter. Every main and log row with this order number
            ' for the company is returned.
            strSQL = MakeSqlRead(0, PI_HtuNo)
            ds = New DataSet
            err = gcnnMain.ExecuteAdapter(strSQL, ds, "")
            If err <> 0 Then
                If err = Com01Def.Com01Err.Inv Then
                    rtn = 15
                Else
                    PO_ErrMsg = "発注データ、発注履歴データの読み込みに失敗しました。"
                End If

                Exit Try
            End If

            With ds.Tables(0)
                ' Rows are added in the query's ORDER BY order, newest first.
                For i As Integer = 0 To .Rows.Count - 1
                    SetToStruct(CType(.Rows(i), DataRow), W_typDenpyo)
                    PO_DataList.Add(W_typDenpyo)
                Next
            End With

            rtn = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                   & st.GetMethod().ReflectedType.ToString & vbCrLf _
                   & st.GetMethod().Name()
        Finally
            Try
                If ds Is Nothing Then
                Else
                    ds.Dispose()
                    ds = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

        Return rtn
    End Function
#End Region
#End Region

#Region " 内部関数 "
#Region " SQL文作成 "
    ''' <summary>
    ''' SQL文の作成
    ''' </summary>
    ''' <param name="PI_DataNo"></param>
    ''' <param name="PI_HtuNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeSqlRead(ByVal PI_DataNo As Integer, ByVal PI_HtuNo As String) As String
        Dim W_Sql As New StringBuilder

        W_Sql.Length = 0
        ' The outer SELECT wraps a UNION ALL of main-table rows and log-table rows, so the single
        ' ORDER BY at the end sorts both sets together.
        W_Sql.AppendLine("SELECT ")
        W_Sql.AppendLine(" HHA.* ")
        W_Sql.AppendLine("FROM ")
        W_Sql.AppendLine(" (")

        ' 発注本データ
        W_Sql.AppendLine("(")
        W_Sql.AppendLine("SELECT ")
        W_Sql.AppendLine(" HH.KAISYA_CD, ")
        W_Sql.AppendLine(" HH.HDATA_NO, ")
        W_Sql.AppendLine(" HH.HTU_NO, ")
        W_Sql.AppendLine(" HH.JDATA_NO, ")
        W_Sql.AppendLine(" HH.JYU_NO, ")
        W_Sql.AppendLine(" HH.SETL_YMD, ")
        W_Sql.AppendLine(" HH.DEN_YMD, ")
        W_Sql.AppendLine(" HH.NOUKI_YMD, ")
        W_Sql.AppendLine(" HH.TIKU_CD, ")
        W_Sql.AppendLine(" HH.SIRSK_CD, ")
        W_Sql.AppendLine(" HH.SIRSK_NM1, ")
        W_Sql.AppendLine(" HH.SIRSK_NM2, ")
        W_Sql.AppendLine(" HH.GOTANTOU, ")
        W_Sql.AppendLine(" HH.GENKAKE_FL, ")
        W_Sql.AppendLine(" HH.TAX_PROC_FL, ")
        W_Sql.AppendLine(" HH.TAN_CD, ")
        W_Sql.AppendLine(" HH.BUKA_CD, ")
        W_Sql.AppendLine(" HH.JIGYOU_CD, ")
        W_Sql.AppendLine(" HH.KENMEI, ")
        W_Sql.AppendLine(" HH.CHOKUSO_CD, ")
        W_Sql.AppendLine(" HH.CHOKUSO_NM1, ")
        W_Sql.AppendLine(" HH.CHOKUSO_NM2, ")
        W_Sql.AppendLine(" HH.POST_NO, ")
        W_Sql.AppendLine(" HH.ADR1, ")
        W_Sql.AppendLine(" HH.ADR2, ")
        W_Sql.AppendLine(" HH.TELNO, ")
        W_Sql.AppendLine(" HH.FAXNO, ")
        W_Sql.AppendLine(" HH.TEKI_CD, ")
        W_Sql.AppendLine(" HH.TEKI_NM1, ")
        W_Sql.AppendLine(" HH.TEKI_NM2, ")
        W_Sql.AppendLine(" HH.MEMO, ")
        W_Sql.AppendLine(" HH.DENHA_FL, ")
        W_Sql.AppendLine(" HH.TRK_YMD, ")
        W_Sql.AppendLine(" HH.MNT_YMD, ")
        W_Sql.AppendLine(" HH.CHG_YMD, ")
        W_Sql.AppendLine(" HH.INPMAN, ")
        W_Sql.AppendLine(" HH.CNTER, ")
        ' Main-table rows get a constant 0 as LOG_FL. Log rows carry their stored value, which is
        ' limited to 4 further down, so the two sources stay distinguishable.
        W_Sql.AppendLine(" 0 AS LOG_FL, ")
        ' The master joins are LEFT JOINs, so a missing master row gives NULL. ISNULL turns that
        ' into an empty string, because SetToStruct's CStr would throw on DBNull.
        W_Sql.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ")
        W_Sql.AppendLine(" ISNULL(SR.SIRSK_RM, '') AS SIRSK_RM, ")
        W_Sql.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
        W_Sql.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM ")
        W_Sql.AppendLine("FROM ")
        W_Sql.AppendLine(" D21_HTU_HD AS HH ")
        ' Each master is matched on the company code plus its own code, so masters of other
        ' companies are never joined.
        W_Sql.AppendLine(" LEFT JOIN M27_TIKU AS TI ON ") '地区マスタ
        W_Sql.AppendLine("  (HH.KAISYA_CD = TI.KAISYA_CD AND ")
        W_Sql.AppendLine("   HH.TIKU_CD = TI.TIKU_CD) ")
        W_Sql.AppendLine(" LEFT JOIN M42_SIRSK AS SR ON ") '取引先マスタ
        W_Sql.AppendLine("  (HH.KAISYA_CD = SR.KAISYA_CD AND ")
        W_Sql.AppendLine("   HH.SIRSK_CD = SR.SIRSK_CD) ")
        W_Sql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ") '担当者マスタ
        W_Sql.AppendLine("  (HH.KAISYA_CD = TN.KAISYA_CD AND ")
        W_Sql.AppendLine("   HH.TAN_CD = TN.TAN_CD) ")
        W_Sql.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ") '事業所マスタ
        W_Sql.AppendLine("  (HH.KAISYA_CD = JG.KAISYA_CD AND ")
        W_Sql.AppendLine("   HH.JIGYOU_CD = JG.JIGYOU_CD) ")


        ' Each optional condition ends with AND, and the company condition always comes last to
        ' close the chain. With neither filter set, only the company restricts the rows.
        W_Sql.AppendLine("WHERE ")

        ' The number is inserted as a numeric literal. Zero means no filter, so HDATA_NO 0 itself
        ' cannot be searched for.
        If PI_DataNo <> 0 Then
            W_Sql.AppendLine(" HH.HDATA_NO = " & PI_DataNo & " AND ")
        End If

        If PI_HtuNo <> "" Then
            ' The order number is trimmed and left-padded with spaces to nine characters before
            ' comparison: "123" becomes six spaces followed by "123". Values of nine or more
            ' characters are compared as trimmed.
            W_Sql.AppendLine(" HH.HTU_NO = '" & Com06.Com06_ForSql(PI_HtuNo.Trim.PadLeft(9), False) & "' AND ")
        End If
        '(1)は本体dbのみ
        W_Sql.AppendLine(" HH.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
        W_Sql.AppendLine(")")

        ' UNION ALL keeps duplicates, so one document can appear once from the main table and
        ' again for each matching log row.
        W_Sql.AppendLine(" UNION ALL ")
        '(2)はログdbのみ
        W_Sql.AppendLine("(")
        ' The log SELECT must list the same columns in the same order as the main SELECT for the
        ' UNION to line up. Change both halves together.
        W_Sql.AppendLine("SELECT ")
        W_Sql.AppendLine(" HHL.KAISYA_CD, ")
        W_Sql.AppendLine(" HHL.HDATA_NO, ")
        W_Sql.AppendLine(" HHL.HTU_NO, ")
        W_Sql.AppendLine(" HHL.JDATA_NO, ")
        W_Sql.AppendLine(" HHL.JYU_NO, ")
        W_Sql.AppendLine(" HHL.SETL_YMD, ")
        W_Sql.AppendLine(" HHL.DEN_YMD, ")
        W_Sql.AppendLine(" HHL.NOUKI_YMD, ")
        W_Sql.AppendLine(" HHL.TIKU_CD, ")
        W_Sql.AppendLine(" HHL.SIRSK_CD, ")
        W_Sql.AppendLine(" HHL.SIRSK_NM1, ")
        W_Sql.AppendLine(" HHL.SIRSK_NM2, ")
        W_Sql.AppendLine(" HHL.GOTANTOU, ")
        W_Sql.AppendLine(" HHL.GENKAKE_FL, ")
        W_Sql.AppendLine(" HHL.TAX_PROC_FL, ")
        W_Sql.AppendLine(" HHL.TAN_CD, ")
        W_Sql.AppendLine(" HHL.BUKA_CD, ")
        W_Sql.AppendLine(" HHL.JIGYOU_CD, ")
        W_Sql.AppendLine(" HHL.KENMEI, ")
        W_Sql.AppendLine(" HHL.CHOKUSO_CD, ")
        W_Sql.AppendLine(" HHL.CHOKUSO_NM1, ")
        W_Sql.AppendLine(" HHL.CHOKUSO_NM2, ")
        W_Sql.AppendLine(" HHL.POST_NO, ")
        W_Sql.AppendLine(" HHL.ADR1, ")
        W_Sql.AppendLine(" HHL.ADR2, ")
        W_Sql.AppendLine(" HHL.TELNO, ")
        W_Sql.AppendLine(" HHL.FAXNO, ")
        W_Sql.AppendLine(" HHL.TEKI_CD, ")
        W_Sql.AppendLine(" HHL.TEKI_NM1, ")
        W_Sql.AppendLine(" HHL.TEKI_NM2, ")
        W_Sql.AppendLine(" HHL.MEMO, ")
        W_Sql.AppendLine(" HHL.DENHA_FL, ")
        W_Sql.AppendLine(" HHL.TRK_YMD, ")
        W_Sql.AppendLine(" HHL.MNT_YMD, ")
        W_Sql.AppendLine(" HHL.CHG_YMD, ")
        W_Sql.AppendLine(" HHL.INPMAN, ")
        W_Sql.AppendLine(" HHL.CNTER, ")
        W_Sql.AppendLine(" HHL.LOG_FL, ")
        W_Sql.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ")
        W_Sql.AppendLine(" ISNULL(SR.SIRSK_RM, '') AS SIRSK_RM, ")
        W_Sql.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
        W_Sql.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM ")
        W_Sql.AppendLine("FROM ")
        W_Sql.AppendLine(" DR21_HTU_HD_LOG AS HHL ")
        W_Sql.AppendLine(" LEFT JOIN M27_TIKU AS TI ON ") '地区マスタ
        W_Sql.AppendLine("  (HHL.KAISYA_CD = TI.KAISYA_CD AND ")
        W_Sql.AppendLine("   HHL.TIKU_CD = TI.TIKU_CD) ")
        W_Sql.AppendLine(" LEFT JOIN M42_SIRSK AS SR ON ") '取引先マスタ
        W_Sql.AppendLine("  (HHL.KAISYA_CD = SR.KAISYA_CD AND ")
        W_Sql.AppendLine("   HHL.SIRSK_CD = SR.SIRSK_CD) ")
        W_Sql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ") '担当者マスタ
        W_Sql.AppendLine("  (HHL.KAISYA_CD = TN.KAISYA_CD AND ")
        W_Sql.AppendLine("   HHL.TAN_CD = TN.TAN_CD) ")
        W_Sql.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ") '事業所マスタ
        W_Sql.AppendLine("  (HHL.KAISYA_CD = JG.KAISYA_CD AND ")
        W_Sql.AppendLine("   HHL.JIGYOU_CD = JG.JIGYOU_CD) ")
        W_Sql.AppendLine("WHERE ")

        ' The filters repeat the main-side conditions on the log table, so both halves select the
        ' same documents.
        If PI_DataNo <> 0 Then
            W_Sql.AppendLine(" HHL.HDATA_NO = " & PI_DataNo & " AND ")
        End If

        If PI_HtuNo <> "" Then
            W_Sql.AppendLine(" HHL.HTU_NO = '" & Com06.Com06_ForSql(PI_HtuNo.Trim.PadLeft(9), False) & "' AND ")
        End If
        ' Only log rows with LOG_FL equal to 4 are included. Other log rows are never returned by
        ' either read function.
        W_Sql.AppendLine(" HHL.LOG_FL = " & 4 & " AND ")
        W_Sql.AppendLine(" HHL.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
        W_Sql.AppendLine(")")

        W_Sql.AppendLine(" ) AS HHA ")

        W_Sql.AppendLine("ORDER BY ")
        ' Newest DEN_YMD first, then HDATA_NO, then MNT_YMD, all descending. GetOneDenpyoWithLog
        ' relies on this order when it takes row 0.
        W_Sql.AppendLine(" HHA.DEN_YMD DESC, HHA.HDATA_NO DESC, HHA.MNT_YMD DESC ")


        Return W_Sql.ToString
    End Function
#End Region


#Region " DataRow -> gtypFK03Htu "
    ''' <summary>
    ''' DataRow -> gtypFK03Htuへの設定
    ''' </summary>
    ''' <param name="PI_dr"></param>
    ''' <param name="PO_Struct"></param>
    ''' <remarks></remarks>
    Public Sub SetToStruct(ByRef PI_dr As DataRow, ByRef PO_Struct As gtypFK03Htu)
        ' Initialize runs first, and then every field is overwritten from the row. Each column
        ' name must exist in the result, or Item throws.
        With PO_Struct
            .Initialize()

            ' String columns are trimmed, so a padded HTU_NO such as "      123" is stored as
            ' "123".
            .KAISYA_CD = CStr(PI_dr.Item("KAISYA_CD")).Trim
            ' Only the four joined name columns are protected by ISNULL. A NULL in any other
            ' column makes CStr, CInt, CType or CDate throw, and the caller reports it through its
            ' exception path.
            .HDATA_NO = CInt(PI_dr.Item("HDATA_NO"))
            .HTU_NO = CStr(PI_dr.Item("HTU_NO")).Trim
            .JDATA_NO = CInt(PI_dr.Item("JDATA_NO"))
            .JYU_NO = CStr(PI_dr.Item("JYU_NO")).Trim
            .SETL_YMD = CStr(PI_dr.Item("SETL_YMD")).Trim
            .DEN_YMD = CStr(PI_dr.Item("DEN_YMD")).Trim
            .NOUKI_YMD = CStr(PI_dr.Item("NOUKI_YMD")).Trim
            .TIKU_CD = CStr(PI_dr.Item("TIKU_CD")).Trim
            .SIRSK_CD = CStr(PI_dr.Item("SIRSK_CD")).Trim
            .SIRSK_NM1 = CStr(PI_dr.Item("SIRSK_NM1")).Trim
            .SIRSK_NM2 = CStr(PI_dr.Item("SIRSK_NM2")).Trim
            .GOTANTOU = CStr(PI_dr.Item("GOTANTOU")).Trim
            ' The stored integers are cast to the enums without a range check, so an unknown code
            ' becomes an unnamed enum value instead of an error.
            .GENKAKE_FL = CType(PI_dr.Item("GENKAKE_FL"), genmGenKakeFl)
            .TAX_PROC_FL = CType(PI_dr.Item("TAX_PROC_FL"), genmTaxProcFl)
            .TAN_CD = CStr(PI_dr.Item("TAN_CD")).Trim
            .BUKA_CD = CStr(PI_dr.Item("BUKA_CD")).Trim
            .JIGYOU_CD = CStr(PI_dr.Item("JIGYOU_CD")).Trim
            .KENMEI = CStr(PI_dr.Item("KENMEI")).Trim
            .CHOKUSO_CD = CStr(PI_dr.Item("CHOKUSO_CD")).Trim
            .CHOKUSO_NM1 = CStr(PI_dr.Item("CHOKUSO_NM1")).Trim
            .CHOKUSO_NM2 = CStr(PI_dr.Item("CHOKUSO_NM2")).Trim
            .POST_NO = CStr(PI_dr.Item("POST_NO")).Trim
            .ADR1 = CStr(PI_dr.Item("ADR1")).Trim
            .ADR2 = CStr(PI_dr.Item("ADR2")).Trim
            .TELNO = CStr(PI_dr.Item("TELNO")).Trim
            .FAXNO = CStr(PI_dr.Item("FAXNO")).Trim
            .TEKI_CD = CStr(PI_dr.Item("TEKI_CD")).Trim
            .TEKI_NM1 = CStr(PI_dr.Item("TEKI_NM1")).Trim
            .TEKI_NM2 = CStr(PI_dr.Item("TEKI_NM2")).Trim
            .MEMO = CStr(PI_dr.Item("MEMO")).Trim
            .DENHA_FL = CInt(PI_dr.Item("DENHA_FL"))
            ' Timestamps become fixed "yyyy/MM/dd HH:mm:ss" text using the invariant culture, so
            ' separators and digits do not depend on the machine's regional settings.
            .TRK_YMD = CDate(PI_dr.Item("TRK_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            .MNT_YMD = CDate(PI_dr.Item("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            .CHG_YMD = CDate(PI_dr.Item("CHG_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            .INPMAN = CStr(PI_dr.Item("INPMAN")).Trim
            .CNTER = CInt(PI_dr.Item("CNTER"))
            ' Main-table rows arrive with 0 here and log rows with 4, because of the query's
            ' LOG_FL filter.
            .LOG_FL = CType(PI_dr.Item("LOG_FL"), genmLogKbn)
            .TIKU_NM = CStr(PI_dr.Item("TIKU_NM")).Trim
            .SIRSK_RM = CStr(PI_dr.Item("SIRSK_RM")).Trim
            .TAN_RM = CStr(PI_dr.Item("TAN_RM")).Trim
            .JIGYOU_RM = CStr(PI_dr.Item("JIGYOU_RM")).Trim

        End With
    End Sub
#End Region
#End Region


#Region " 構造体・列挙型 "
    ' 発注データ
    Public Structure gtypFK03Htu
        Public KAISYA_CD As String
        Public HDATA_NO As Integer
        Public HTU_NO As String
        Public JDATA_NO As Integer
        Public JYU_NO As String
        Public SETL_YMD As String
        Public DEN_YMD As String
        Public NOUKI_YMD As String
        Public TIKU_CD As String
        Public SIRSK_CD As String
        Public SIRSK_NM1 As String
        Public SIRSK_NM2 As String
        Public GOTANTOU As String
        Public GENKAKE_FL As genmGenKakeFl
        Public TAX_PROC_FL As genmTaxProcFl
        Public TAN_CD As String
        Public BUKA_CD As String
        Public JIGYOU_CD As String
        Public KENMEI As String
        Public CHOKUSO_CD As String
        Public CHOKUSO_NM1 As String
        Public CHOKUSO_NM2 As String
        Public POST_NO As String
        Public ADR1 As String
        Public ADR2 As String
        Public TELNO As String
        Public FAXNO As String
        Public TEKI_CD As String
        Public TEKI_NM1 As String
        Public TEKI_NM2 As String
        Public MEMO As String
        Public DENHA_FL As Integer
        Public TRK_YMD As String
        Public MNT_YMD As String
        Public CHG_YMD As String
        Public INPMAN As String
        Public CNTER As Integer
        Public LOG_FL As genmLogKbn
        Public TIKU_NM As String
        Public SIRSK_RM As String
        Public TAN_RM As String
        Public JIGYOU_RM As String

        ''' <summary>
        ''' Resets the record to defaults. SetToStruct calls this before filling the fields from a
        ''' row.
        ''' </summary>
        Public Sub Initialize()
            KAISYA_CD = ""
            HDATA_NO = 0
            HTU_NO = ""
            JDATA_NO = 0
            JYU_NO = ""
            SETL_YMD = ""
            DEN_YMD = ""
            NOUKI_YMD = ""
            TIKU_CD = ""
            SIRSK_CD = ""
            SIRSK_NM1 = ""
            SIRSK_NM2 = ""
            GOTANTOU = ""
            GENKAKE_FL = genmGenKakeFl.Kake
            TAX_PROC_FL = genmTaxProcFl.SeiqSoto
            TAN_CD = ""
            BUKA_CD = ""
            JIGYOU_CD = ""
            KENMEI = ""
            CHOKUSO_CD = ""
            CHOKUSO_NM1 = ""
            CHOKUSO_NM2 = ""
            POST_NO = ""
            ADR1 = ""
            ADR2 = ""
            TELNO = ""
            FAXNO = ""
            TEKI_CD = ""
            TEKI_NM1 = ""
            TEKI_NM2 = ""
            MEMO = ""
            DENHA_FL = 0
            TRK_YMD = ""
            MNT_YMD = ""
            CHG_YMD = ""
            INPMAN = ""
            ' CNTER starts at -1, unlike the other numeric fields, which start at 0.
            CNTER = -1
            ' LOG_FL resets to 0, the same value the query gives to main-table rows.
            LOG_FL = CType(0, genmLogKbn)
            TIKU_NM = ""
            SIRSK_RM = ""
            TAN_RM = ""
            JIGYOU_RM = ""
        End Sub
    End Structure

    ' 発注検索結果
    Public Structure gtypFK03HtuInfo
        ''' <summary>
        ''' After a selection, ShowSansyo hands this list reference to the caller.
        ''' </summary>
        Public SelLst As List(Of gtypFK03Htu)
        Public IsSelected As Boolean
        ''' <summary>
        ''' EndSansyo sets this to True just before it closes the form.
        ''' </summary>
        Public LetFormClose As Boolean

        Public Sub Initialize()
            ' A new list is created on every reset, so a list already handed to a caller is not
            ' emptied when ShowSansyo runs again.
            SelLst = New List(Of gtypFK03Htu)
            SelLst.Clear()
            IsSelected = False
            LetFormClose = False
        End Sub
    End Structure

    ' ログデータ初期条件
    Public Enum genmFK03HtuInitialCond_LogData As Integer
        ''' <summary>
        ''' OutOfUse, the default in ShowSansyo, means no log-data initial setting is applied.
        ''' </summary>
        OutOfUse = 0
        Include = 1
        Declude = 2
    End Enum

    ' 入荷状態初期条件
    Public Enum genmFK03InitialCond_NyuukaFl As Integer
        Mi = 0
        All = 1
        ''' <summary>
        ''' Any is ShowSansyo's default and allows every arrival state.
        ''' </summary>
        [Any] = -1
    End Enum

    ' 発注検索画面初期条件
    Public Structure gtypFK03HtuInitialCond
        ''' <summary>
        ''' ShowSansyo fills these four fields from its arguments and passes the structure to the
        ''' FRM_FK03_HTU constructor, only when it creates the form.
        ''' </summary>
        Public Default_NyuukaFl As genmFK03InitialCond_NyuukaFl
        Public CanMultiSelect As Boolean
        Public CanUseDenpyoHyouji As Boolean
        Public Default_LogData As genmFK03HtuInitialCond_LogData
    End Structure
#End Region

End Module

Imports System.Text
Imports FarPoint.Win.Spread
Imports GrapeCity.Win.Editors
Imports GrapeCity.Win.Editors.Fields
Imports Microsoft.VisualBasic

Partial Public Class CLS_D41_Nsk
    Const C_CLASS_NAME As String = "CLS_D41_Nsk"
    ''' <summary>
    ''' Database helper passed to the constructor; all three queries in this class run through its
    ''' ExecuteAdapter, and a result of Com01Err.Inv is treated as 'no matching rows'.
    ''' </summary>
    Private m_Com01 As Com01

    ''' <summary>
    ''' Search criteria read by MakeSqlRead. Callers set its fields before GetDenpyoLst, while
    ''' GetOneDenpyo reinitializes it and narrows DataNo to one number, so criteria set earlier are
    ''' lost after that call. Empty strings and zero numbers add no condition.
    ''' </summary>
    Public m_Joken As gtypSearch

    ''' <summary>
    ''' Quantity and stock signs (SUR_FUGO, ZAIK_FUGO) of denku code 711, loaded once in the
    ''' constructor; the next two fields hold the same values for 712 and 713.
    ''' </summary>
    Private m_NyuukoFugo As typDenkuFugo    ' 入庫符号
    Private m_SyukkoFugo As typDenkuFugo    ' 出庫符号
    Private m_TanaFugo As typDenkuFugo      ' 移動符号


    ''' <summary>
    ''' Requires a non-Nothing Com01. Construction fails unless all three denku lookups succeed,
    ''' because any non-zero result, including 15 for a missing code, throws with the lookup's
    ''' message appended.
    ''' </summary>
    Public Sub New(ByRef PI_Com01 As Com01)
        Const C_MY_METHOD_NAME As String = "New"
        Dim strErrMsg As String = ""

        If PI_Com01 Is Nothing Then
            Throw New Exception(C_CLASS_NAME & "初期化エラー  PI_Com01がNothingです")
        Else
            m_Com01 = PI_Com01
        End If

        ' 検索条件クリア
        Call m_Joken.Initialize()

        '----------------------------------------------------------------------
        ' 伝区符号を取得
        '----------------------------------------------------------------------
        If GetDenkuFugo("711", m_NyuukoFugo, strErrMsg) <> 0 Then
            ' A non-zero result covers both 15 (no row for the code) and -255 (read failure or
            ' exception); strErrMsg carries the matching text. Codes are read in the order 711,
            ' 712, 713, and the first failure stops the rest.
            Throw New Exception(C_CLASS_NAME & "初期化エラー" & vbNewLine & strErrMsg)
        End If

        If GetDenkuFugo("712", m_SyukkoFugo, strErrMsg) <> 0 Then
            Throw New Exception(C_CLASS_NAME & "初期化エラー" & vbNewLine & strErrMsg)
        End If

        If GetDenkuFugo("713", m_TanaFugo, strErrMsg) <> 0 Then
            Throw New Exception(C_CLASS_NAME & "初期化エラー" & vbNewLine & strErrMsg)
        End If

    End Sub

    ''' <summary>
    ''' 伝区符号を取得
    ''' </summary>
    ''' <param name="PI_DenkuCd"></param>
    ''' <param name="PO_DenkuFugo"></param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns>0:正常, 15:該当レコード無し, -255:エラー</returns>
    ''' <remarks></remarks>
    Private Function GetDenkuFugo(ByVal PI_DenkuCd As String,
                                  ByRef PO_DenkuFugo As typDenkuFugo, ByRef PO_ErrMsg As String) As Integer
        ' Reads the C06_DENKU row for the code and the current company (FK01.gstrKaiCd) and copies
        ' its two sign columns into PO_DenkuFugo as Integers. PO_DenkuFugo is written only on
        ' success; on 15 or -255 it keeps what the caller passed.
        Const MY_METHOD_NAME As String = "GetDenkuFugo"
        ' Starts at -255 so every Exit Try or exception path returns the error code unless a
        ' branch sets 15 or the end sets 0.
        Dim RtnCode As Integer = -255
        Dim intRtn As Com01Def.Com01Err
        Dim strSQL As String
        Dim dsData As DataSet = Nothing

        Try
            '---------------------------------------------------------------------------
            ' 初期処理
            '---------------------------------------------------------------------------
            PO_ErrMsg = ""
            strSQL = ""

            '---------------------------------------------------------------------------
            ' SQL文の作成
            '---------------------------------------------------------------------------
            strSQL += "SELECT "
            strSQL += " DK.SUR_FUGO, DK.ZAIK_FUGO "
            strSQL += "FROM "
            strSQL += " C06_DENKU AS DK "
            strSQL += "WHERE "
            strSQL += " DK.DENKU_CD = '" & PI_DenkuCd & "' AND "
            strSQL += " DK.KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            '---------------------------------------------------------------------------
            ' SQL文の実行
            '---------------------------------------------------------------------------
            dsData = New DataSet
            intRtn = m_Com01.ExecuteAdapter(strSQL, dsData, "")
            ' Any non-zero result exits. Inv is reported as 15 with the code named in the message;
            ' every other value leaves RtnCode at -255.
            If intRtn <> 0 Then
                If intRtn = Com01Def.Com01Err.Inv Then
                    RtnCode = 15
                    PO_ErrMsg = "伝区マスタに伝区コード＝'" & PI_DenkuCd & "'のレコードがありません。"
                    Exit Try
                Else
                    PO_ErrMsg = "伝区マスタの読み込みに失敗しました。"
                    Exit Try
                End If
            End If

            '----------------------------------------------------------------------
            ' 正常終了
            '----------------------------------------------------------------------
            With PO_DenkuFugo
                ' Only the first row is used. An empty table makes Rows(0) throw, and CType throws
                ' on DBNull or non-numeric text; both end in the Catch with -255.
                .Sur = CType(dsData.Tables(0).Rows(0)("SUR_FUGO"), Integer)
                .Zaik = CType(dsData.Tables(0).Rows(0)("ZAIK_FUGO"), Integer)
            End With

            RtnCode = 0

        Catch ex As Exception
            ' GetFrame(0) of a new StackTrace is the running method, so the message is the
            ' exception text followed by the declaring type and this method's name.
            Dim stFrame As StackFrame = New StackTrace().GetFrame(0)

            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine &
            stFrame.GetMethod.ReflectedType.ToString & vbNewLine &
            stFrame.GetMethod.Name
        Finally
            ' Disposal errors are swallowed so cleanup cannot replace the return code or message
            ' already set.
            Try
                If dsData IsNot Nothing Then
                    dsData.Dispose()
                    dsData = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

        Return RtnCode
    End Function

    ''' <summary>
    ''' 入出庫データ１件読み込み処理（ヘッダとボディを構造体へセット）
    ''' </summary>
    ''' <param name="PI_DataNo"></param>
    ''' <param name="PO_Struct"></param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <param name="PI_GetHdOnly">True=ヘッダのみ Fale=ボディあり</param>
    ''' <returns>0=正常, 15=該当データ無し, -255=エラー</returns>
    ''' <remarks></remarks>
    Public Function GetOneDenpyo(ByVal PI_DataNo As Integer, ByRef PO_Struct As gtypNskHd,
                                 ByRef PO_ErrMsg As String, Optional ByVal PI_GetHdOnly As Boolean = False) As Integer
        ' Fills PO_Struct with one voucher: the header from the first result row and, unless
        ' PI_GetHdOnly, one SetToStructBd call per result row, in the row order of the result.
        Const MY_METHOD_NAME As String = "GetOneDenpyo"
        Dim RtnCode As Integer = -255
        Dim intRtn As Com01Def.Com01Err
        Dim strSQL As String
        Dim dsData As DataSet = Nothing

        Try
            '---------------------------------------------------------------------------
            ' 初期処理
            '---------------------------------------------------------------------------
            PO_ErrMsg = ""

            ' Reinitializing m_Joken discards any caller criteria; setting both bounds to
            ' PI_DataNo produces NSH.DATA_NO >= n AND NSH.DATA_NO <= n. With PI_DataNo = 0 neither
            ' DataNo condition is written.
            With m_Joken
                .Initialize()
                .DataNo_Fr = PI_DataNo
                .DataNo_To = PI_DataNo
            End With

            '---------------------------------------------------------------------------
            ' SQL文の作成
            '---------------------------------------------------------------------------
            strSQL = MakeSqlRead(PI_GetHdOnly)

            '---------------------------------------------------------------------------
            ' SQL文の実行
            '---------------------------------------------------------------------------
            dsData = New DataSet
            intRtn = m_Com01.ExecuteAdapter(strSQL, dsData, "")
            If intRtn <> 0 Then
                ' On 15, PO_ErrMsg stays empty, so callers tell 'not found' from failure by the
                ' return code alone.
                If intRtn = Com01Def.Com01Err.Inv Then
                    RtnCode = 15
                    Exit Try
                Else
                    PO_ErrMsg = "入出庫データの読み込みに失敗しました。"
                    Exit Try
                End If
            End If

            '---------------------------------------------------------------------------
            ' 取得結果を構造体にセット
            '---------------------------------------------------------------------------
            With dsData.Tables(0)
                ' With one DATA_NO selected, every row repeats the same header columns because the
                ' body is a LEFT JOIN onto the header, so row 0 is enough for the header.
                Dim drData As DataRow = .Rows(0)

                '-------------------------------------------------------------------
                ' ヘッダ情報をセット
                '-------------------------------------------------------------------
                SetToStructHd(drData, PO_Struct)

                '-------------------------------------------------------------------
                ' ボディ情報をセット
                '-------------------------------------------------------------------
                If PI_GetHdOnly = False Then
                    ' Header-only queries skip this loop. A header with no body lines still
                    ' returns one row whose body columns are NULL, and that row is passed to
                    ' SetToStructBd like any other.
                    For ii As Integer = 0 To .Rows.Count - 1
                        drData = .Rows(ii)
                        SetToStructBd(drData, PO_Struct)
                    Next
                End If
            End With

            '----------------------------------------------------------------------
            ' 正常終了
            '----------------------------------------------------------------------
            RtnCode = 0

        Catch ex As Exception
            Dim stFrame As StackFrame = New StackTrace().GetFrame(0)

            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine &
            stFrame.GetMethod.ReflectedType.ToString & vbNewLine &
            stFrame.GetMethod.Name
        Finally
            Try
                If dsData IsNot Nothing Then
                    dsData.Dispose()
                    dsData = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

        Return RtnCode
    End Function

    ''' <summary>
    ''' 入出庫データ読み処理（ヘッダとボディを構造体へセット）の一覧取得
    ''' </summary>
    ''' <param name="PO_DataList">データリスト</param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns>0=正常, 15=該当データ無し, -255=エラー</returns>
    ''' <remarks></remarks>
    Public Function GetDenpyoLst(ByRef PO_DataList As List(Of gtypNskHd),
                                 ByRef PO_ErrMsg As String, Optional ByVal PI_GetHdOnly As Boolean = False) As Integer
        Const MY_METHOD_NAME As String = "GetDnpyoList"
        Dim RtnCode As Integer = -255
        Dim intRtn As Com01Def.Com01Err
        Dim strSQL As String
        Dim dsData As DataSet = Nothing
        ' Working header for the group being built; it is added to the list each time DATA_NO
        ' changes and once more after the loop.
        Dim typData As gtypNskHd = Nothing

        Try
            '---------------------------------------------------------------------------
            ' 初期処理
            '---------------------------------------------------------------------------
            PO_ErrMsg = ""
            ' A Nothing list returns -255 with a message instead of throwing. An existing list is
            ' cleared, so after this point a 15 or -255 leaves it empty or partly filled.
            If PO_DataList Is Nothing Then
                PO_ErrMsg = "入出庫データを設定するリストがNothingです"
                Exit Try
            End If
            PO_DataList.Clear()

            '---------------------------------------------------------------------------
            ' SQL文の作成
            '---------------------------------------------------------------------------
            strSQL = MakeSqlRead(PI_GetHdOnly)

            '---------------------------------------------------------------------------
            ' SQL文の実行
            '---------------------------------------------------------------------------
            dsData = New DataSet
            ' Unlike GetOneDenpyo, m_Joken is used exactly as the caller left it, so its DataNo,
            ' voucher, code, date and OrderBy fields decide which vouchers are listed.
            intRtn = m_Com01.ExecuteAdapter(strSQL, dsData, "")
            If intRtn <> 0 Then
                If intRtn = Com01Def.Com01Err.Inv Then
                    RtnCode = 15
                    Exit Try
                Else
                    PO_ErrMsg = "入出庫データの読み込みに失敗しました。"
                    Exit Try
                End If
            End If

            '---------------------------------------------------------------------------
            ' 取得結果を構造体にセット
            '---------------------------------------------------------------------------
            With dsData.Tables(0)
                ' Row 0 seeds the first group so the loop can compare every row, row 0 included,
                ' against a DATA_NO that is already set.
                Dim drData As DataRow = .Rows(0)

                SetToStructHd(drData, typData)                         ' ヘッダセット

                For ii As Integer = 0 To .Rows.Count - 1
                    ' Grouping relies on rows with the same DATA_NO being adjacent, which the
                    ' default ORDER BY NSH.DATA_NO provides. Example: DATA_NO values 5, 5, 7 give
                    ' a header for 5 with bodies from rows 0 and 1; at row 2 the 5 entry is added,
                    ' a 7 header is built and row 2's body attached; the final Add stores 7,
                    ' giving two entries. A custom OrderBy that interleaves numbers yields one
                    ' entry per consecutive run.
                    If CType(.Rows(ii)("DATA_NO"), Integer) <> typData.DATA_NO Then
                        PO_DataList.Add(typData)
                        ' drData is reassigned before SetToStructHd so the new header comes from
                        ' the row that started the group.
                        drData = .Rows(ii)
                        SetToStructHd(drData, typData)                 ' ヘッダセット
                    End If

                    ' This runs after any header reset, so the body of the row that started a new
                    ' group goes into the new entry, not the one just added.
                    If Not PI_GetHdOnly Then
                        drData = .Rows(ii)
                        SetToStructBd(drData, typData)                 ' ボディセット
                    End If
                Next
                ' Adds the last group, which the loop never adds because no later row has a
                ' different DATA_NO.
                PO_DataList.Add(typData)
            End With

            '----------------------------------------------------------------------
            ' 正常終了
            '----------------------------------------------------------------------
            RtnCode = 0

        Catch ex As Exception
            Dim stFrame As StackFrame = New StackTrace().GetFrame(0)

            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine &
            stFrame.GetMethod.ReflectedType.ToString & vbNewLine &
            stFrame.GetMethod.Name
        Finally
            Try
                If dsData IsNot Nothing Then
                    dsData.Dispose()
                    dsData = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

        Return RtnCode
    End Function

    ''' <summary>
    ''' 入出庫データを取得するためのSQL文字列を作成
    ''' </summary>
    ''' <param name="PI_GetHdOnly">True=ヘッダ情報のみを取得</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeSqlRead(Optional ByVal PI_GetHdOnly As Boolean = False) As String
        ' Builds the WHERE text first, then reuses the same StringBuilder for the full statement.
        ' That text is embedded four times when bodies are requested (three aggregate subqueries
        ' plus the outer query) and once for header-only reads.
        Dim sb As New StringBuilder()
        sb.Length = 0

        '------------------------------------------------------------------------------
        ' 検索条件
        '------------------------------------------------------------------------------
        Dim strWhere As String      ' 検索条件が入る
        With m_Joken

            ' Every optional condition ends in AND because the company condition is always
            ' appended last and closes the chain. Example: DataNo_Fr = 100 and DataNo_To = 0 with
            ' nothing else set gives ' NSH.DATA_NO >= 100 AND ' followed by the KAISYA_CD test.
            If .DataNo_Fr <> 0 Then
                sb.AppendLine(" NSH.DATA_NO >= " & .DataNo_Fr & " AND ")
            End If

            If .DataNo_To <> 0 Then
                sb.AppendLine(" NSH.DATA_NO <= " & .DataNo_To & " AND ")
            End If

            ' 伝票№(日、月、年)＝？(自)？(至)
            If .DenNo_Fr <> "" Then
                ' Numeric voucher numbers are compared as integers without quotes, others as
                ' quoted strings with apostrophes doubled. Example: '120' gives NSH.DEN_NO >= 120,
                ' while 'A-12' gives NSH.DEN_NO >= 'A-12'.
                If IsNumeric(.DenNo_Fr) = True Then
                    sb.AppendLine(" NSH.DEN_NO >= " & CType(.DenNo_Fr, Integer) & " AND ")
                Else
                    sb.AppendLine(" NSH.DEN_NO >= '" & .DenNo_Fr.Replace("'", "''") & "' AND ")
                End If
            End If
            If .DenNo_To <> "" Then
                If IsNumeric(.DenNo_To) = True Then
                    sb.AppendLine(" NSH.DEN_NO <= " & CType(.DenNo_To, Integer) & " AND ")
                Else
                    sb.AppendLine(" NSH.DEN_NO <= '" & .DenNo_To.Replace("'", "''") & "' AND ")
                End If
            End If

            ' 伝区コード
            If .DenkuCd <> "" Then
                sb.AppendLine(" NSH.DENKU_CD = '" & .DenkuCd.Replace("'", "''") & "' AND ")
            End If

            ' 入庫倉庫コード
            If .NyuSoukoCd <> "" Then
                sb.AppendLine(" NSH.NYUSOUKO_CD = '" & .NyuSoukoCd.Replace("'", "''") & "' AND ")
            End If

            ' 出庫倉庫コード
            If .SyuSoukoCd <> "" Then
                sb.AppendLine(" NSH.SYUSOUKO_CD = '" & .SyuSoukoCd.Replace("'", "''") & "' AND ")
            End If

            If .TanCd <> "" Then
                sb.AppendLine(" NSH.TAN_CD = '" & .TanCd.Replace("'", "''") & "' AND ")
            End If

            ' 伝票日付
            If .DenYmd_Fr <> "" Then
                sb.AppendLine(" NSH.DEN_YMD >= '" & .DenYmd_Fr.Replace("'", "''") & "' AND ")
            End If

            If .DenYmd_To <> "" Then
                sb.AppendLine(" NSH.DEN_YMD <= '" & .DenYmd_To.Replace("'", "''") & "' AND ")
            End If

            If .Inpman <> "" Then
                sb.AppendLine(" NSH.INPMAN = '" & .Inpman.Replace("'", "''") & "' AND ")
            End If

            ' 会社コード
            sb.AppendLine(" NSH.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
        End With

        ' 検索条件の設定
        strWhere = sb.ToString()

        '---------------------------------------------------------------
        ' SQL文
        '---------------------------------------------------------------

        sb.Length = 0

        ' Column order: header columns, then body and lookup columns when bodies are wanted, then
        ' header lookups. INPMAN_RM comes last without a trailing comma, so any optional block
        ' must go before it.
        sb.AppendLine("SELECT ")
        sb.AppendLine(" NSH.KAISYA_CD, ")
        sb.AppendLine(" NSH.DATA_NO, ")
        sb.AppendLine(" NSH.SETL_YMD, ")
        sb.AppendLine(" NSH.MON_SIMYMD, ")
        sb.AppendLine(" NSH.DEN_YMD, ")
        sb.AppendLine(" NSH.OUT_YMD, ")
        sb.AppendLine(" NSH.IN_YMD, ")
        sb.AppendLine(" NSH.DEN_NO, ")
        sb.AppendLine(" NSH.DENKU_CD, ")
        sb.AppendLine(" NSH.NYUSOUKO_CD, ")
        sb.AppendLine(" NSH.SYUSOUKO_CD, ")
        sb.AppendLine(" NSH.IDOSOUKO_CD, ")
        sb.AppendLine(" NSH.TAN_CD, ")
        sb.AppendLine(" NSH.BUKA_CD, ")
        sb.AppendLine(" NSH.JIGYOU_CD, ")
        sb.AppendLine(" NSH.TEKI_CD, ")
        sb.AppendLine(" NSH.TEKI_NM1, ")
        sb.AppendLine(" NSH.TEKI_NM2, ")
        sb.AppendLine(" NSH.SYOUNIN, ")
        sb.AppendLine(" NSH.CHECK_FL, ")
        sb.AppendLine(" NSH.DENH_FL, ")
        sb.AppendLine(" NSH.IMPORT_FL, ")
        sb.AppendLine(" NSH.TRK_YMD, ")
        sb.AppendLine(" NSH.MNT_YMD, ")
        sb.AppendLine(" NSH.CHG_YMD, ")
        sb.AppendLine(" NSH.INPMAN, ")
        sb.AppendLine(" NSH.CNTER, ")

        ' Body columns sharing a name with header columns (DENKU_CD, TRK_YMD, MNT_YMD, CHG_YMD,
        ' INPMAN, CNTER) are aliased with a Bd_ prefix so both values sit in the same DataRow
        ' under distinct names.
        If Not PI_GetHdOnly Then
            ' ボディ部
            sb.AppendLine(" NSB.MEI_SEQ, ")
            sb.AppendLine(" NSB.LINE_NO, ")
            sb.AppendLine(" NSB.DENKU_CD AS Bd_DENKU_CD, ")
            sb.AppendLine(" NSB.JDATA_NO, ")
            sb.AppendLine(" NSB.JYU_NO, ")
            sb.AppendLine(" NSB.JMEI_SEQ, ")
            sb.AppendLine(" NSB.HIN_CD, ")
            sb.AppendLine(" NSB.LOT_RENBAN, ")
            sb.AppendLine(" NSB.LOT_NO, ")
            sb.AppendLine(" NSB.SELL_BY_YMD, ")           '賞味期限
            sb.AppendLine(" NSB.HIN_NM1, ")
            sb.AppendLine(" NSB.KIKAKU, ")
            sb.AppendLine(" NSB.HIN_SYU_CD, ")
            sb.AppendLine(" NSB.BIKOU, ")
            sb.AppendLine(" NSB.BIKOU2, ")
            sb.AppendLine(" NSB.KAZEI_CD, ")
            sb.AppendLine(" NSB.TANKA_FL, ")
            sb.AppendLine(" NSB.IRI_SUR, ")
            sb.AppendLine(" NSB.CASE_SUR, ")
            sb.AppendLine(" NSB.TANI_JUR, ")
            sb.AppendLine(" NSB.SUR, ")
            sb.AppendLine(" NSB.TANI_NM, ")
            sb.AppendLine(" NSB.JUR, ")
            sb.AppendLine(" NSB.TANKA, ")
            sb.AppendLine(" NSB.TANKA_JUR, ")
            sb.AppendLine(" NSB.KIN, ")
            sb.AppendLine(" NSB.ZEIOFF, ")
            sb.AppendLine(" NSB.ZEI, ")
            sb.AppendLine(" NSB.CHECK_MK, ")
            sb.AppendLine(" NSB.TRK_YMD AS Bd_TRK_YMD, ")
            sb.AppendLine(" NSB.MNT_YMD AS Bd_MNT_YMD, ")
            sb.AppendLine(" NSB.CHG_YMD AS Bd_CHG_YMD, ")
            sb.AppendLine(" NSB.INPMAN AS Bd_INPMAN, ")
            sb.AppendLine(" NSB.CNTER AS Bd_CNTER, ")

            ' ヘッダマスタ
            sb.AppendLine(" ISNULL(DK2.DENKU_RM, '') AS Bd_DENKU_RM, ")

            ' 品種マスタ
            sb.AppendLine(" ISNULL(HS.HIN_SYU_RM, '') AS HIN_SYU_RM, ")
            sb.AppendLine(" ISNULL(HS.HIN_SYU_BNR, '') AS HIN_SYU_BNR, ")

            ' 売上ボディ集計
            sb.AppendLine(" ISNULL(D12_G.LotUriCnt, 0) AS LotUriCnt, ")

            ' 出庫ボディ集計
            sb.AppendLine(" ISNULL(D42_G.LotNskCnt, 0) AS LotNskCnt, ")

            ' 生産ボディ集計
            sb.AppendLine(" ISNULL(D62_G.LotPrdCnt, 0) AS LotPrdCnt, ")

            ' 累計ロット
            sb.AppendLine(" ISNULL(R31_L.LOT_IN_YMD, '') AS LOT_IN_YMD, ")

            ' 品名マスタ
            sb.AppendLine(" ISNULL(HN.JIGYOU_CD, '') AS Hin_JIGYOU_CD, ")
            ' Missing item-master flags fall back to C_DEFAULT_DAMY_0, other numeric lookups to 0
            ' and text lookups to an empty string, so these columns never reach the row as DBNull.
            sb.AppendLine(" ISNULL(HN.LOT_FL, " & C_DEFAULT_DAMY_0 & ") AS Hin_LOT_FL, ")
            sb.AppendLine(" ISNULL(HN.HGEN_TNK_NUKI, 0) AS Hin_HGEN_TNK_NUKI, ")
            sb.AppendLine(" ISNULL(HN.ZAIKO_TNK_NUKI, 0) AS Hin_ZAIKO_TNK_NUKI, ")
            sb.AppendLine(" ISNULL(HN.TANI_JUR, 0) AS Hin_TANI_JUR, ")
            sb.AppendLine(" ISNULL(HN.JUR_TANI_NM, '') AS Hin_JUR_TANI_NM, ")
            sb.AppendLine(" ISNULL(HN.HIRI_SUR, 0) AS Hin_HIRI_SUR, ")
            sb.AppendLine(" ISNULL(HN.ZAIKO_YOUHI, " & C_DEFAULT_DAMY_0 & ") AS Hin_ZAIKO_YOUHI, ")
            sb.AppendLine(" ISNULL(HN.GENKA_HOU, " & C_DEFAULT_DAMY_0 & ") AS Hin_GENKA_HOU, ")
            sb.AppendLine(" ISNULL(HN.TANA_HOU, " & C_DEFAULT_DAMY_0 & ") AS Hin_TANA_HOU, ")
            sb.AppendLine(" ISNULL(HN.KNG_HSU_FL, " & C_DEFAULT_DAMY_0 & ") AS Hin_KNG_HSU_FL, ")

            ' 受注ボディ（明細行番号）
            sb.AppendLine(" ISNULL(JB.LINE_NO, 0) AS JLINE_NO, ")
        End If
        ' ヘッダマスタ
        sb.AppendLine(" ISNULL(DK.DENKU_RM, '') AS DENKU_RM, ")

        ' 倉庫マスタ
        sb.AppendLine(" ISNULL(SK1.SOUKO_RM, '') AS NYUSOUKO_RM, ")
        sb.AppendLine(" ISNULL(SK1.JIGYOU_CD, '') AS NYUSOUKO_JIGYOU_CD, ")
        sb.AppendLine(" ISNULL(SK1.MAIL, '') AS NYUSOUKO_MAIL, ")
        sb.AppendLine(" ISNULL(SK2.SOUKO_RM, '') AS SYUSOUKO_RM, ")
        sb.AppendLine(" ISNULL(SK2.JIGYOU_CD, '') AS SYUSOUKO_JIGYOU_CD, ")
        sb.AppendLine(" ISNULL(SK2.MAIL, '') AS SYUSOUKO_MAIL, ")
        sb.AppendLine(" ISNULL(SK3.SOUKO_RM, '') AS IDOSOUKO_RM, ")

        ' 担当マスタ
        sb.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")

        ' 事業所マスタ
        sb.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ")

        ' 入力者の担当マスタ
        sb.AppendLine(" ISNULL(M29_INP.TAN_RM, '') AS INPMAN_RM ")

        sb.AppendLine("FROM ")
        sb.AppendLine(" D41_NYUSYU_HD AS NSH ")

        ' The body join and every join that references NSB are written only when bodies are
        ' requested, and they precede the header lookups; header-only SQL has no NSB alias,
        ' matching its column list.
        If Not PI_GetHdOnly Then
            ' ボディ
            sb.AppendLine(" LEFT JOIN D42_NYUSYU_BD AS NSB ON ")
            sb.AppendLine("   NSB.DATA_NO = NSH.DATA_NO AND ")
            sb.AppendLine("   NSB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' ヘッダマスタ
            sb.AppendLine(" LEFT JOIN C06_DENKU AS DK2 ON ")
            sb.AppendLine("   DK2.DENKU_CD = NSB.DENKU_CD AND ")
            sb.AppendLine("   DK2.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' 品種マスタ
            sb.AppendLine(" LEFT JOIN M62_HIN_SYU AS HS ON ")
            sb.AppendLine("   HS.HIN_SYU_CD = NSB.HIN_SYU_CD AND ")
            sb.AppendLine("   HS.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' 売上ボディ集計
            sb.AppendLine(" LEFT JOIN ")
            ' Each aggregate subquery repeats the header-body join under the same NSH and NSB
            ' aliases so the shared strWhere applies. Only denku 711 lines take part, so for other
            ' lines the outer LEFT JOIN finds no match and the count becomes 0.
            sb.AppendLine("  (")
            sb.AppendLine()
            sb.AppendLine("--- 売上ボディ_集計 ")
            sb.AppendLine("SELECT ")
            sb.AppendLine(" NSB.KAISYA_CD, NSB.DATA_NO, NSB.MEI_SEQ, ")
            ' COUNT of a column from the joined table counts only matched rows, so a lot with no
            ' sales gives 0 rather than 1. Example: a 711 line whose lot appears on three sales
            ' lines yields LotUriCnt = 3; a line with LOT_RENBAN 0 matches nothing and gives 0.
            sb.AppendLine(" COUNT(D12.MEI_SEQ) AS LotUriCnt ")
            sb.AppendLine("FROM ")
            sb.AppendLine(" D41_NYUSYU_HD AS NSH ")
            sb.AppendLine(" LEFT JOIN D42_NYUSYU_BD AS NSB ON ")
            sb.AppendLine("   NSB.DATA_NO = NSH.DATA_NO AND ")
            sb.AppendLine("   NSB.DENKU_CD = '711' AND ")
            sb.AppendLine("   NSB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            sb.AppendLine(" LEFT JOIN D12_URI_BD AS D12 ON ")
            sb.AppendLine("   D12.LOT_RENBAN = NSB.LOT_RENBAN AND ")
            sb.AppendLine("   D12.LOT_RENBAN <> 0 AND ")
            sb.AppendLine("   D12.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            sb.AppendLine("WHERE ")
            sb.AppendLine(strWhere)
            sb.AppendLine("GROUP BY ")
            sb.AppendLine(" NSB.KAISYA_CD, NSB.DATA_NO, NSB.MEI_SEQ ")
            sb.AppendLine()
            sb.AppendLine("  ) AS D12_G ON ")
            sb.AppendLine("   D12_G.DATA_NO = NSB.DATA_NO AND ")
            sb.AppendLine("   D12_G.MEI_SEQ = NSB.MEI_SEQ  ")

            ' 出庫ボディ集計
            sb.AppendLine(" LEFT JOIN ")
            sb.AppendLine("  (")
            sb.AppendLine()
            sb.AppendLine("--- 出庫ボディ_集計 ")
            sb.AppendLine("SELECT ")
            sb.AppendLine(" NSB.KAISYA_CD, NSB.DATA_NO, NSB.MEI_SEQ, ")
            sb.AppendLine(" COUNT(D42.MEI_SEQ) AS LotNskCnt ")
            sb.AppendLine("FROM ")
            sb.AppendLine(" D41_NYUSYU_HD AS NSH ")
            sb.AppendLine(" LEFT JOIN D42_NYUSYU_BD AS NSB ON ")
            sb.AppendLine("   NSB.DATA_NO = NSH.DATA_NO AND ")
            sb.AppendLine("   NSB.DENKU_CD = '711' AND ")
            sb.AppendLine("   NSB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            sb.AppendLine(" LEFT JOIN D42_NYUSYU_BD AS D42 ON ")
            sb.AppendLine("   D42.LOT_RENBAN = NSB.LOT_RENBAN AND ")
            ' Other D42 body lines with the same lot are counted, but lines with denku 711 are
            ' left out, so a 711 line does not count itself.
            sb.AppendLine("   D42.DENKU_CD <> '711' AND ")
            sb.AppendLine("   D42.LOT_RENBAN <> 0 AND ")
            sb.AppendLine("   D42.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            sb.AppendLine("WHERE ")
            sb.AppendLine(strWhere)
            sb.AppendLine("GROUP BY ")
            sb.AppendLine(" NSB.KAISYA_CD, NSB.DATA_NO, NSB.MEI_SEQ ")
            sb.AppendLine()
            sb.AppendLine("  ) AS D42_G ON ")
            sb.AppendLine("   D42_G.DATA_NO = NSB.DATA_NO AND ")
            sb.AppendLine("   D42_G.MEI_SEQ = NSB.MEI_SEQ ")

            ' 生産ボディ集計
            sb.AppendLine(" LEFT JOIN ")
            sb.AppendLine("  (")
            sb.AppendLine()
            sb.AppendLine("--- 生産ボディ_集計 ")
            sb.AppendLine("SELECT ")
            sb.AppendLine(" NSB.KAISYA_CD, NSB.DATA_NO, NSB.MEI_SEQ, ")
            sb.AppendLine(" COUNT(D62.MEI_SEQ) AS LotPrdCnt ")
            sb.AppendLine("FROM ")
            sb.AppendLine(" D41_NYUSYU_HD AS NSH ")
            sb.AppendLine(" LEFT JOIN D42_NYUSYU_BD AS NSB ON ")
            sb.AppendLine("   NSB.DATA_NO = NSH.DATA_NO AND ")
            sb.AppendLine("   NSB.DENKU_CD = '711'AND ")
            sb.AppendLine("   NSB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            sb.AppendLine(" LEFT JOIN D62_PRD_BD AS D62 ON ")
            sb.AppendLine("   D62.LOT_RENBAN = NSB.LOT_RENBAN AND ")
            sb.AppendLine("   D62.LOT_RENBAN <> 0 AND ")
            sb.AppendLine("   D62.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            sb.AppendLine("WHERE ")
            sb.AppendLine(strWhere)
            sb.AppendLine("GROUP BY ")
            sb.AppendLine(" NSB.KAISYA_CD, NSB.DATA_NO, NSB.MEI_SEQ ")
            sb.AppendLine()
            sb.AppendLine("  ) AS D62_G ON ")
            sb.AppendLine("   D62_G.DATA_NO = NSB.DATA_NO AND ")
            sb.AppendLine("   D62_G.MEI_SEQ = NSB.MEI_SEQ  ")

            ' 累計ロット
            sb.AppendLine(" LEFT JOIN ")
            sb.AppendLine("  (")
            sb.AppendLine()
            sb.AppendLine("--- 累計ロット集計  ")
            sb.AppendLine("SELECT ")
            sb.AppendLine(" KAISYA_CD, ")
            sb.AppendLine(" LOT_RENBAN, ")
            ' Latest LOT_IN_YMD per lot in R31_SOUKO_HIN; the subquery already filters by company,
            ' so the outer join matches on LOT_RENBAN alone, and a lot missing there gives ''.
            sb.AppendLine(" MAX(LOT_IN_YMD) AS LOT_IN_YMD ")
            sb.AppendLine("FROM ")
            sb.AppendLine(" R31_SOUKO_HIN ")
            sb.AppendLine("WHERE ")
            sb.AppendLine(" KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
            sb.AppendLine("GROUP BY ")
            sb.AppendLine(" KAISYA_CD, LOT_RENBAN ")
            sb.AppendLine()
            sb.AppendLine("  ) AS R31_L ON ")
            sb.AppendLine("   R31_L.LOT_RENBAN = NSB.LOT_RENBAN ")

            ' 品名マスタ
            sb.AppendLine(" LEFT JOIN M52_HIN AS HN ON ")
            sb.AppendLine("   HN.HIN_CD = NSB.HIN_CD AND ")
            sb.AppendLine("   HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' 受注ボディ
            sb.AppendLine(" LEFT JOIN D07_JYU_BD AS JB ON ")
            ' Matches on both JDATA_NO and JMEI_SEQ to fetch the order-body LINE_NO as JLINE_NO;
            ' body lines without a matching order line get 0.
            sb.AppendLine("   JB.JDATA_NO = NSB.JDATA_NO AND ")
            sb.AppendLine("   JB.JMEI_SEQ = NSB.JMEI_SEQ AND ")
            sb.AppendLine("   JB.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")
        End If

        ' ヘッダマスタ
        sb.AppendLine(" LEFT JOIN C06_DENKU AS DK ON ")
        sb.AppendLine("   DK.DENKU_CD = NSH.DENKU_CD AND ")
        sb.AppendLine("   DK.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

        ' 倉庫マスタ１
        sb.AppendLine(" LEFT JOIN M50_SOUKO AS SK1 ON ")
        sb.AppendLine("   SK1.SOUKO_CD = NSH.NYUSOUKO_CD AND ")
        sb.AppendLine("   SK1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

        ' 倉庫マスタ２
        sb.AppendLine(" LEFT JOIN M50_SOUKO AS SK2 ON ")
        sb.AppendLine("   SK2.SOUKO_CD = NSH.SYUSOUKO_CD AND ")
        sb.AppendLine("   SK2.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

        ' 倉庫マスタ３
        sb.AppendLine(" LEFT JOIN M50_SOUKO AS SK3 ON ")
        sb.AppendLine("   SK3.SOUKO_CD = NSH.IDOSOUKO_CD AND ")
        sb.AppendLine("   SK3.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

        ' 担当マスタ
        sb.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ")
        sb.AppendLine("   TN.TAN_CD = NSH.TAN_CD AND ")
        sb.AppendLine("   TN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

        ' 事業所マスタ
        sb.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ")
        sb.AppendLine("   JG.JIGYOU_CD = NSH.JIGYOU_CD AND ")
        sb.AppendLine("   JG.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

        ' 入力者の担当マスタ
        sb.AppendLine(" LEFT JOIN M29_TANTO AS M29_INP ON ")
        ' M29_TANTO is joined twice: TN resolves the header's TAN_CD and M29_INP resolves INPMAN.
        sb.AppendLine("   M29_INP.TAN_CD = NSH.INPMAN AND ")
        sb.AppendLine("   M29_INP.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

        sb.AppendLine("WHERE ")
        ' The outer WHERE decides which headers are returned; the subqueries use the same text
        ' only to limit what they aggregate.
        sb.AppendLine(strWhere)
        sb.AppendLine("ORDER BY ")
        With m_Joken
            ' The default order is DATA_NO, then LINE_NO when bodies are read; GetDenpyoLst's
            ' grouping and the body order depend on it. A non-empty OrderBy is inserted as given
            ' and replaces both keys, so it must name columns of this statement, such as
            ' NSH.DATA_NO.
            If .OrderBy = "" Then
                sb.AppendLine(" NSH.DATA_NO ASC ")
                If Not PI_GetHdOnly Then
                    sb.AppendLine(" , NSB.LINE_NO ASC ")
                End If
            Else
                sb.AppendLine(" " & .OrderBy & " ")
            End If
        End With

        Return sb.ToString()
    End Function

End Class

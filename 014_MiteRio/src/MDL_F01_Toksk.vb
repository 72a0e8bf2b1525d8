' Imports customer master records from a tab-separated Shift_JIS text file, and fills a ListView
' with the columns that can be imported. Import_Toksk reads every line and loads lookup masters
' through GetMasterList_NeedAlways and GetOtherMaster. For each data row it then calls
' CheckDataLine to build a customer structure, runs the customer class's pre-registration check,
' and calls Kousin to insert or update. All rows share one transaction on gcnnMain, committed
' after the last row and rolled back on any error, exception or cancel. m_arrID gives the column
' order as MyId values, and SetListTokskItem stores the same values in its item tags.
Option Strict On
Option Explicit On

Imports System.Diagnostics.StackFrame
Imports System.Diagnostics.StackTrace

Module MDL_F01_Toksk

    ''' <summary>
    ''' Identifiers for every importable column. CheckDataLine compares m_arrID entries against
    ''' these members, and SetListTokskItem stores each member's ordinal in ListViewItem.Tag.
    ''' Inserting or reordering members therefore changes the numbers that both sides rely on. The
    ''' blank lines only group the members: FB auto-debit fields, then credit-limit, memo and usage
    ''' fields.
    ''' </summary>
    Private Enum MyId
        TOKSK_CD
        TOKSK_KM
        TOKSK_NM1
        TOKSK_NM2
        KEISYO_NM
        TOKSK_RM
        YAYOI_HJO               '20140110
        BUGYO_TORISK
        DAIJIN_HJO
        TIKU_CD
        POST_NO
        ADR1
        ADR2
        TELNO
        FAXNO
        MAIL
        URL
        GOTANTOU
        SIME_TYPE
        KAISYU_CD_TUDO
        SIME_YMD1
        KAISYU_CD1
        SIME_YMD2
        KAISYU_CD2
        SIME_YMD3
        KAISYU_CD3
        CHUKET_MD
        CHUKET_KAISYU_CD
        HONKET_MD
        HONKET_KAISYU_CD
        TESUURYO_FL
        TEGATA_SITE
        NHN_PRN_FL
        SOKUDEN_FL
        SEK_PRN_FL
        TOKSK_SYUBETU
        TOKSK_KBN1
        TOKSK_KBN2
        TOKSK_KBN3
        TOKSK_KBN4
        TOKSK_KBN5
        KNG_HSU_FL
        JIGYOU_CD
        EIG_TNT_CD
        TOKSK_BNR_CD1
        TOKSK_BNR_CD2
        TOKSK_BNR_CD3
        TOKSK_BNR_CD4
        TOKSK_BNR_CD5
        SEQSK_CD
        NYUKIN_GRP_KBN
        TKA_SYURUI
        TKA_KAKE_RATE
        TAX_PROC_FL
        TAX_HSU_FL
        KOZA_CD
        SOUSAI_SIRSK_CD
        IRAININ_NM

        JIDO_HIKI_YOUHI
        JIDO_HIKI_KOZA_FL
        JIDO_BANK_CD
        JIDO_BANK_NM
        JIDO_SITEN_CD
        JIDO_SITEN_NM
        JIDO_KOZA_SYU
        JIDO_KOZA_NO
        JIDO_MEIGI

        YSN_T_DAY
        YSN_T_GAK
        YSN_R_DAY
        YSN_R_GAK
        BIKOU
        BIKOU2
        BIKOU3
        SIYO_KBN

        ''' <summary>
        ''' Sentinel, not a column. Its ordinal equals the count of the members before it, so
        ''' SetListTokskItem loops from 0 to ListEnd - 1. It must stay the last member.
        ''' </summary>
        ListEnd
    End Enum
    ''' <summary>
    ''' Set by the TOKSK_CD case of CheckDataLine when the code already exists in the customer
    ''' table, and read by Kousin for the same row to choose insert or update. It is module state,
    ''' so CheckDataLine and Kousin must run in that order for each row.
    ''' </summary>
    Private m_existMyRec As Boolean
    ''' <summary>
    ''' True when the short name (TOKSK_RM) is one of the imported columns. CheckDataLine then never
    ''' derives the short name from name 1. GetOtherMaster recomputes it from m_arrID at the start
    ''' of each import.
    ''' </summary>
    Private m_existIdRm As Boolean
    ''' <summary>
    ''' True when YAYOI_HJO is an imported column. When it is false and the accounting software is
    ''' Yayoi, CheckDataLine fills an empty Yayoi sub-code from name 1. Recomputed by GetOtherMaster
    ''' for each import.
    ''' </summary>
    Private m_existIdYayoiHjo As Boolean

    ''' <summary>
    ''' Master access objects, each created on gcnnMain by the loader methods. m_clsToksk serves the
    ''' lock, read, duplicate-check, error-check, insert and update calls. m_clsKaisyu is reused by
    ''' the FB collection-method check in CheckDataLine.
    ''' </summary>
    Private m_clsToksk As CLS_M32_Toksk = Nothing
    Private m_clsJigyou As CLS_M20_Jigyou = Nothing
    Private m_clsKaisyu As CLS_M23_Kaisyu = Nothing
    Private m_clsKoza As CLS_M24_Koza = Nothing
    Private m_clsTiku As CLS_M27_Tiku = Nothing
    Private m_clsTanto As CLS_M29_Tanto = Nothing
    Private m_clsTokskBnr As CLS_M31_TokskBnr = Nothing
    Private m_clsSirsk As CLS_M42_Sirsk = Nothing

    ''' <summary>
    ''' Lookup lists filled once per import. CheckDataLine searches them linearly, comparing each
    ''' trimmed master code with the trimmed input value. Tiku, Jigyou, Koza and Sirsk are loaded
    ''' only when their column is imported. Kaisyu, Tanto and the five category lists are always
    ''' loaded.
    ''' </summary>
    Private m_lstJigyou As New List(Of CLS_M20_Jigyou.gtypJigyou)
    Private m_lstKaisyu As New List(Of CLS_M23_Kaisyu.gtypKaisyu)
    Private m_lstKoza As New List(Of CLS_M24_Koza.gtypKoza)
    Private m_lstTiku As New List(Of MstDef.gtypBnr)
    Private m_lstTanto As New List(Of CLS_M29_Tanto.gtypTanto)
    Private m_lstTokskBnr1 As New List(Of MstDef.gtypBnr)
    Private m_lstTokskBnr2 As New List(Of MstDef.gtypBnr)
    Private m_lstTokskBnr3 As New List(Of MstDef.gtypBnr)
    Private m_lstTokskBnr4 As New List(Of MstDef.gtypBnr)
    Private m_lstTokskBnr5 As New List(Of MstDef.gtypBnr)
    Private m_lstSirsk As New List(Of CLS_M42_Sirsk.gtypSirsk)

    ''' <summary>
    ''' Collection-method code that CheckDataLine puts into every collection-code field before
    ''' parsing. GetMasterList_NeedAlways chooses it: "001" if that code exists, otherwise the first
    ''' loaded code.
    ''' </summary>
    Private m_defaultKaisyuCd As String = ""

    '************************************************************************************************
    '* 機能      : 得意先マスタインポート
    '* 
    '* 機能説明  : 
    '*
    '* 戻り値    : 0=normal, 
    '*
    '* 機能詳細  : 
    '*
    '* 履  歴    : 
    '************************************************************************************************
    Public Function Import_Toksk(ByVal PI_FilePath As String, ByVal PI_IdLineNo As Integer, ByRef PO_ErrMsg As String) As Integer

        Dim I_iRtn As Integer
        ' Starts as C_ERROR so that every Exit Try returns an error and lets the Finally block
        ' roll back. Only the last step of the success path changes it to C_NORMAL.
        Dim wrk_iRtn As Integer = C_ERROR

        ' Tracks whether BeginTrans succeeded, so Finally rolls back only a transaction that is
        ' actually open and never one that failed to start.
        Dim wrkTransaction As Boolean = False
        Try
            PO_ErrMsg = ""

            ' Per-import insert and update counts. Kousin increments them once per row written.
            m_insCnt = 0
            m_updCnt = 0

            'パラメータチェック
            If PI_FilePath = "" Then
                ' Nothing has been read or opened yet, so leaving here returns C_ERROR with only
                ' this message.
                PO_ErrMsg = "得意先マスタインポートのファイルパスが指定されていません"
                Exit Try
            End If

            'プログレスバー表示
            m_frmSyori.SetBarValue(1, 0, 0)

            'ファイルを占有し内容をすべて取得する
            Dim wrkAllLine() As String = System.IO.File.ReadAllLines(PI_FilePath, System.Text.Encoding.GetEncoding(932))

            ' The whole file has just been read into memory with code page 932 (Shift_JIS), before
            ' any database work. A missing or unreadable file therefore throws into the Catch
            ' block while no transaction exists. DoEvents lets a click on the progress form's
            ' cancel button be processed before CancelClicked is tested.
            m_frmSyori.CountUp(0)
            System.Windows.Forms.Application.DoEvents()
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            'マスタリスト取得(必ず使用するマスタのみ）
            I_iRtn = GetMasterList_NeedAlways(PO_ErrMsg)
            ' Masters are loaded before the transaction starts. On failure PO_ErrMsg already holds
            ' the loader's message, and Import_Toksk adds nothing to it.
            If I_iRtn <> C_NORMAL Then
                Exit Try
            End If

            'その他使用マスタリスト取得
            I_iRtn = GetOtherMaster(PO_ErrMsg)
            ' GetOtherMaster depends on m_arrID, so the column layout must be set before
            ' Import_Toksk is called. It also resets the RM and Yayoi column flags that
            ' CheckDataLine reads.
            If I_iRtn <> C_NORMAL Then
                Exit Try
            End If

            'プログレスバー再設定
            m_frmSyori.SetBarValue(wrkAllLine.Length, 0, 0)

            '広域トランザクション
            If gcnnMain.BeginTrans() <> C_NORMAL Then
                PO_ErrMsg = "トランザクションの開始に失敗しました。"
                Exit Try
            End If
            ' From this point, any Exit Try or exception leaves wrk_iRtn at C_ERROR, and Finally
            ' rolls back every row written so far. A failure or cancel on row 500 therefore also
            ' undoes rows 1 to 499.
            wrkTransaction = True

            'データ読込み
            For I_loop As Integer = PI_IdLineNo To wrkAllLine.Length - 1
                ' A new structure for each row keeps values from the previous row out.
                ' CheckDataLine also calls Initialize and applies the defaults.
                Dim wrkToksk As New CLS_M32_Toksk.gtypToksk

                'データチェック（m_arrIDに応じた項目をｸﾗｽ項目にセット）
                I_iRtn = CheckDataLine(I_loop + 1, wrkAllLine(I_loop), wrkToksk, PO_ErrMsg)
                ' C_ERROR_BY_USER means the user answered No to a duplicate sub-code prompt. The
                ' message is then empty on purpose, so no row prefix is added and the caller
                ' receives an empty PO_ErrMsg.
                If I_iRtn < C_NORMAL Then
                    If I_iRtn <> C_ERROR_BY_USER Then       '入力されているデータのエラー"
                        PO_ErrMsg = (I_loop + 1).ToString & "行目" & vbCrLf & PO_ErrMsg
                    End If
                    Exit Try
                End If

                '登録前チェック　同時使用チェック以外
                Dim wrkMstErrCheck As List(Of MstDef.gtypMstErrCheck)
                ' FncErrCheck returns one entry per failed rule; an empty list means the row
                ' passed. Every entry's message is appended as a bullet line under the row number,
                ' so the user sees all problems of the row at once.
                wrkMstErrCheck = m_clsToksk.FncErrCheck(wrkToksk, PO_ErrMsg)
                If wrkMstErrCheck.Count <> 0 Then
                    PO_ErrMsg = (I_loop + 1).ToString & "行目" & vbCrLf & "登録前チェックでエラー"
                    For ii = 0 To wrkMstErrCheck.Count - 1
                        PO_ErrMsg = PO_ErrMsg & vbCrLf & "・" & wrkMstErrCheck.Item(ii).ErrMsg
                    Next
                    Exit Try
                End If

                '得意先テーブル更新
                I_iRtn = Kousin(wrkToksk, PO_ErrMsg)
                ' Kousin inserts or updates depending on m_existMyRec, which CheckDataLine set for
                ' this same row just before.
                If I_iRtn <> C_NORMAL Then
                    PO_ErrMsg = (I_loop + 1).ToString & "行目" & vbCrLf & PO_ErrMsg
                    Exit Try
                End If

                ' Progress and cancel are checked after each written row. A cancel here still
                ' exits with C_ERROR, so Finally rolls back the rows already written.
                m_frmSyori.CountUp(3)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked = True Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Try
                End If
            Next


            ' Commit happens once, only after every row has passed the checks and been written.
            ' Clearing wrkTransaction keeps Finally from rolling back.
            gcnnMain.Commit()
            wrkTransaction = False

            wrk_iRtn = C_NORMAL

        Catch objExcept As Exception
            ' A StackTrace created inside the Catch block has this method as frame 0. The message
            ' therefore ends with the module type and the method name. Every method in this module
            ' uses the same pattern.
            Dim objStackTrace As New System.Diagnostics.StackTrace
            Dim objStack As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)

            PO_ErrMsg = objExcept.Message & vbCrLf & vbCrLf _
                        & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                        & objStack.GetMethod.Name

        Finally
            ' Rolls back only when the method is failing and a transaction was opened. This covers
            ' Exit Try paths and exceptions alike.
            If wrk_iRtn <> C_NORMAL And wrkTransaction = True Then
                gcnnMain.RollBack()
                wrkTransaction = False
            End If
        End Try

        Return wrk_iRtn
    End Function

    '************************************************************************************************
    '* 機能      : マスターリストを取得する（使用するマスタすべて）
    '*             使用するマスタ検索処理（取得済みの場合はスキップする）
    '* 
    '* 機能説明  : 
    '*
    '* 戻り値    : 0=normal, 
    '*
    '* 機能詳細  : 
    '*
    '* 履  歴    : 
    '************************************************************************************************
    Private Function GetMasterList_NeedAlways( _
                    ByRef PO_ErrMsg As String _
                    ) As Integer

        Dim I_iRtn As Integer
        Dim wrk_iRtn As Integer = C_ERROR

        Try
            PO_ErrMsg = ""

            'プログレスバー再設定
            m_frmSyori.SetBarValue(3, 0, 0)

            ' m_clsToksk is created first because every row uses it: CheckDataLine for locking,
            ' reading and duplicate checks, Import_Toksk for FncErrCheck, and Kousin for the
            ' insert or update.
            m_clsToksk = New CLS_M32_Toksk(gcnnMain)
            m_frmSyori.CountUp(1)
            System.Windows.Forms.Application.DoEvents()
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            m_clsKaisyu = New CLS_M23_Kaisyu(gcnnMain)
            ' Fills m_lstKaisyu. A negative result is a failure with the message set by the call.
            ' C_DLG_NOTEXIST means the master has no rows, which must stop the import because each
            ' row gets a default collection code taken from this list.
            I_iRtn = m_clsKaisyu.GetKaisyu(m_lstKaisyu, PO_ErrMsg, "", 0)
            If I_iRtn < C_NORMAL Then
                Exit Try
            ElseIf I_iRtn = C_DLG_NOTEXIST Then
                PO_ErrMsg = "回収方法が１つも登録されていないので得意先登録はできません"
                Exit Try
            End If
            m_frmSyori.CountUp(1)
            System.Windows.Forms.Application.DoEvents()
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If


            m_clsTanto = New CLS_M29_Tanto(gcnnMain)
            ' Fills m_lstTanto for the sales-staff lookups. An empty staff master stops the
            ' import, as with collection methods.
            I_iRtn = m_clsTanto.GetTanto(m_lstTanto, PO_ErrMsg)
            If I_iRtn < C_NORMAL Then
                Exit Try
            ElseIf I_iRtn = C_DLG_NOTEXIST Then
                PO_ErrMsg = "担当者が１つも登録されていないので得意先登録はできません"
                Exit Try
            End If
            m_frmSyori.CountUp(1)
            System.Windows.Forms.Application.DoEvents()
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            m_clsTokskBnr = New CLS_M31_TokskBnr(gcnnMain)
            Dim intBnrKbn As Integer
            ' Loads the five customer-category lists, passing category numbers "1" to "5", each
            ' into its own list. Only a result below C_NORMAL stops the import. An empty category
            ' therefore loads silently, and any non-empty code for it later fails the lookup.
            For intBnrKbn = 1 To 5
                Select Case intBnrKbn
                    Case 1
                        I_iRtn = m_clsTokskBnr.GetTokskBnr("1", m_lstTokskBnr1, PO_ErrMsg)
                    Case 2
                        I_iRtn = m_clsTokskBnr.GetTokskBnr("2", m_lstTokskBnr2, PO_ErrMsg)
                    Case 3
                        I_iRtn = m_clsTokskBnr.GetTokskBnr("3", m_lstTokskBnr3, PO_ErrMsg)
                    Case 4
                        I_iRtn = m_clsTokskBnr.GetTokskBnr("4", m_lstTokskBnr4, PO_ErrMsg)
                    Case 5
                        I_iRtn = m_clsTokskBnr.GetTokskBnr("5", m_lstTokskBnr5, PO_ErrMsg)
                End Select
                If I_iRtn < C_NORMAL Then
                    Exit Try
                End If
            Next
            m_frmSyori.CountUp(1)
            System.Windows.Forms.Application.DoEvents()
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If


            'デフォルトの回収方法を取得する
            Dim bln001Find As Boolean = False
            ' Picks the default collection code. With loaded codes "002" and "001 ", the trimmed
            ' second one matches, so the default becomes "001". With "005" and "010", no code
            ' matches and the fallback below takes "005".
            m_defaultKaisyuCd = ""
            For ii As Integer = 0 To m_lstKaisyu.Count - 1
                If m_lstKaisyu.Item(ii).KAISYU_CD.Trim = "001" Then
                    m_defaultKaisyuCd = "001"
                    bln001Find = True
                    Exit For
                End If
            Next
            ' Takes the first entry's trimmed code. This depends on the earlier C_DLG_NOTEXIST
            ' exit having rejected an empty master.
            If bln001Find = False Then
                m_defaultKaisyuCd = m_lstKaisyu.Item(0).KAISYU_CD.Trim
            End If

            wrk_iRtn = C_NORMAL

        Catch objExcept As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace
            Dim objStack As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)

            PO_ErrMsg = objExcept.Message & vbCrLf & vbCrLf _
                        & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                        & objStack.GetMethod.Name

        End Try

        Return wrk_iRtn
    End Function


    '************************************************************************************************
    '* 機能      : マスターリストを取得する（各項目毎に使用するマスタ）
    '*             使用するマスタ検索処理（取得済みの場合はスキップする）
    '* 
    '* 機能説明  : 
    '*
    '* 戻り値    : 0=normal, 
    '*
    '* 機能詳細  : 
    '*
    '* 履  歴    : 
    '************************************************************************************************
    Private Function GetOtherMaster( _
                    ByRef PO_ErrMsg As String _
                    ) As Integer

        Dim wrk_iRtn As Integer = C_ERROR

        Try
            PO_ErrMsg = ""


            'インポート項目の有無を初期化
            m_existIdRm = False
            ' Both flags are reset before scanning m_arrID, so a previous import's column layout
            ' cannot leak into this one.
            m_existIdYayoiHjo = False

            ' Scans the configured columns once. Besides setting the two flags, it loads only the
            ' masters whose code columns are actually imported.
            For ii As Integer = 0 To m_arrID.Count - 1
                'インポート項目があればtrue
                If m_arrID(ii) = MyId.TOKSK_RM Then
                    m_existIdRm = True
                End If
                If m_arrID(ii) = MyId.YAYOI_HJO Then
                    m_existIdYayoiHjo = True
                End If

                ' Each master here is needed only for its own column's lookup. A column that is
                ' not imported leaves its list unused. If the same ID appears twice, its master
                ' object is recreated and loaded again.
                Select Case m_arrID(ii)
                    Case MyId.TIKU_CD
                        m_clsTiku = New CLS_M27_Tiku(gcnnMain)
                        If m_clsTiku.GetTiku(m_lstTiku, PO_ErrMsg) < C_NORMAL Then
                            Exit Try
                        End If

                    Case MyId.JIGYOU_CD
                        m_clsJigyou = New CLS_M20_Jigyou(gcnnMain)
                        If m_clsJigyou.GetJigyou(m_lstJigyou, PO_ErrMsg) < C_NORMAL Then
                            Exit Try
                        End If

                    Case MyId.KOZA_CD
                        m_clsKoza = New CLS_M24_Koza(gcnnMain)
                        If m_clsKoza.GetKoza(m_lstKoza, PO_ErrMsg) < C_NORMAL Then
                            Exit Try
                        End If

                    Case MyId.SOUSAI_SIRSK_CD
                        m_clsSirsk = New CLS_M42_Sirsk(gcnnMain)
                        If m_clsSirsk.GetSirsk(m_lstSirsk, PO_ErrMsg) < C_NORMAL Then
                            Exit Try
                        End If

                End Select

            Next


            wrk_iRtn = C_NORMAL

        Catch objExcept As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace
            Dim objStack As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)

            PO_ErrMsg = objExcept.Message & vbCrLf & vbCrLf _
                        & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                        & objStack.GetMethod.Name

        End Try

        Return wrk_iRtn
    End Function
    '************************************************************************************************
    '* 機能      : 1行分の内容をチェックし、取得した情報をデータ構造体にセットする
    '* 
    '* 機能説明  : CheckDataLine
    '*
    '* 戻り値    : 
    '*
    '* 機能詳細  : 
    '*
    '* 履  歴    : 
    '************************************************************************************************
    Private Function CheckDataLine( _
                    ByVal PI_LineNo As Integer, _
                    ByVal PI_Line As String, _
                    ByRef PO_Struct As CLS_M32_Toksk.gtypToksk, _
                    ByRef PO_ErrMsg As String _
                    ) As Integer

        Dim I_iRtn As Integer
        Dim wrk_iRtn As Integer = C_ERROR
        Dim wrkItem() As String
        Dim wrkErrItemNm As String
        Dim wrkFindFlg As Boolean

        ' Used for the single-byte rule. GetByteCount equals the character count only when every
        ' character takes one Shift_JIS byte. "A1" gives 2 bytes for 2 characters and passes; a
        ' full-width "Ａ" gives 2 bytes for 1 character and is rejected.
        Dim sjisEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")


        Try
            PO_ErrMsg = ""


            ' Initialize clears the structure, then defaults are applied. For an existing
            ' customer, the TOKSK_CD case later replaces the whole structure with the stored
            ' record, discarding these defaults.
            PO_Struct.Initialize()

            ' The "(名称なし)" placeholder keeps names non-empty for new records. The name-1 case
            ' treats a short name that still holds this placeholder as not yet set.
            PO_Struct.NM1 = "(名称なし)"
            PO_Struct.RM = "(名称なし)"
            ' Every collection-code slot starts with the default code. A collection-code column
            ' that is imported but left empty overwrites its slot with an empty string.
            PO_Struct.KAISYU_CD1 = m_defaultKaisyuCd
            PO_Struct.KAISYU_CD2 = m_defaultKaisyuCd
            PO_Struct.KAISYU_CD3 = m_defaultKaisyuCd
            PO_Struct.CHUKET_KAISYU_CD = m_defaultKaisyuCd
            PO_Struct.HONKET_KAISYU_CD = m_defaultKaisyuCd
            PO_Struct.JIGYOU_CD = gstrInpJigyou                 '画面入力されている事業所をデフォルトセット
            PO_Struct.EIG_TNT_CD = gstrInpMan                   '画面入力されている担当者をデフォルトセット
            PO_Struct.TUKA_CD = "JPY"                           '通貨コード

            wrkItem = Nothing
            ' Splits on tab only. Quotes are not treated as delimiters, so a tab inside a quoted
            ' value still starts a new field.
            wrkItem = PI_Line.Split(CType(vbTab, Char))

            'indexチェック
            If wrkItem.Length < m_arrID.Count Then
                PO_ErrMsg = "ファイルの項目数が足りません"
                Exit Try
            End If

            '先頭、末尾の文字種チェック
            For ii As Integer = 0 To m_arrID.Count - 1

                'トリム
                wrkItem(ii) = wrkItem(ii).Trim

                '先頭と最後が引用符なら、それを除去
                Dim wrkVal As String = wrkItem(ii).Trim
                ' Strips at most one leading and one trailing double quote after trimming: "ABC"
                ' in quotes becomes ABC. A lone quote becomes empty after the first strip, and the
                ' AndAlso guard prevents a Substring call on it. Spaces inside the quotes are
                ' kept.
                If wrkVal <> "" Then
                    If wrkVal.Substring(0, 1) = """" Then
                        wrkVal = wrkVal.Substring(1)
                    End If
                    If wrkVal <> "" AndAlso wrkVal.Substring(wrkVal.Length - 1, 1) = """" Then
                        wrkVal = wrkVal.Substring(0, wrkVal.Length - 1)
                    End If
                End If

                ' One case per column ID. Each case validates wrkVal and writes one structure
                ' field. Any failure sets PO_ErrMsg with the one-based column number and exits
                ' with C_ERROR.
                Select Case m_arrID(ii)

                    ' The code column must come before the other columns in m_arrID. When the code
                    ' exists, this case replaces PO_Struct with the stored record, which discards
                    ' values parsed from earlier columns.
                    Case MyId.TOKSK_CD
                        wrkErrItemNm = "得意先コード " & "(" & CStr(ii + 1) & "列目) "
                        If wrkVal = "" Then
                            PO_ErrMsg = wrkErrItemNm & "が指定されていません"
                            Exit Try
                        End If
                        'バイト数チェック
                        Dim leng As Integer = sjisEnc.GetByteCount(wrkVal)
                        ' Rejects any double-byte character, for example a full-width digit.
                        ' Because only single-byte characters remain after this check, the later
                        ' Length limit of 14 is also a Shift_JIS byte limit.
                        If leng <> wrkVal.Length Then
                            PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                            Exit Try
                        End If
                        'ｼﾝｸﾞﾙｸｧｰﾃｰｼｮﾝ
                        If wrkVal.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wrkErrItemNm & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & wrkVal
                            Exit Try
                        End If
                        '使用禁止文字
                        If wrkVal.IndexOf("*") >= 0 Or wrkVal.IndexOf("/") >= 0 Or wrkVal.IndexOf("!") >= 0 Or wrkVal.IndexOf("#") >= 0 _
                                Or wrkVal.IndexOf("&") >= 0 Or wrkVal.IndexOf("?") >= 0 Or wrkVal.IndexOf("@") >= 0 _
                                Or wrkVal.IndexOf("(") >= 0 Or wrkVal.IndexOf(")") >= 0 Or wrkVal.IndexOf("<") >= 0 _
                                Or wrkVal.IndexOf(">") >= 0 Or wrkVal.IndexOf("[") >= 0 Or wrkVal.IndexOf("]") >= 0 _
                                Or wrkVal.IndexOf("「") >= 0 Or wrkVal.IndexOf("」") >= 0 Or wrkVal.IndexOf("{") >= 0 Or wrkVal.IndexOf("}") >= 0 _
                                Or wrkVal.IndexOf("【") >= 0 Or wrkVal.IndexOf("】") >= 0 Or wrkVal.IndexOf("|") >= 0 Or wrkVal.IndexOf("~") >= 0 _
                                Or wrkVal.IndexOf("`") >= 0 Or wrkVal.IndexOf("^") >= 0 Or wrkVal.IndexOf("_") >= 0 Or wrkVal.IndexOf("=") >= 0 _
                                Or wrkVal.IndexOf(":") >= 0 Or wrkVal.IndexOf(";") >= 0 Then
                            ' Any one of the listed symbols rejects the code. A-01 passes because
                            ' the hyphen is not listed; A_01 fails on the underscore.
                            PO_ErrMsg = wrkErrItemNm & "に下記いずれかの使用禁止記号が入っています" & vbCrLf _
                                    & "* / ! # & ? @  () <> [] 「」{} 【】| ~ ` ^ _ = : ; " & vbCrLf _
                                    & "値 = " & wrkVal
                            Exit Try
                        End If
                        'バイト長チェック
                        If wrkVal.Length > 14 Then
                            PO_ErrMsg = wrkErrItemNm & "が" & 14 & "ﾊﾞｲﾄを超えています     値 = " & wrkVal
                            Exit Try
                        End If

                        ' The billing code defaults to the customer's own code. A SEQSK_CD column
                        ' processed later can override it, and OYA_FL is derived from the
                        ' comparison at the end.
                        PO_Struct.CD = wrkVal
                        PO_Struct.SEQSK_CD = PO_Struct.CD

                        'My表存在チェック
                        m_existMyRec = False
                        ' The lock call's result decides whether the customer exists. C_NORMAL
                        ' means a row exists and is now locked. C_DLG_UNIQUEKEY_VIOLATION means no
                        ' row exists. Any other result, such as a row locked elsewhere, ends the
                        ' row with the message set by the call.
                        I_iRtn = m_clsToksk.FncLockMyRec(PO_Struct.CD, PO_ErrMsg, -1)
                        If I_iRtn = C_NORMAL Then
                            m_existMyRec = True         'My表レコードあり

                            ' Reads the stored record with every usage class included, so
                            ' customers marked as not in use are still updated rather than
                            ' inserted again.
                            I_iRtn = m_clsToksk.GetOneToksk(PO_Struct.CD, PO_ErrMsg, MstDef.defFindSiyoKbn.All)
                            If I_iRtn < C_NORMAL Then
                                Exit Try
                            End If
                            ' Whole-structure replacement. Columns processed after this point
                            ' overwrite the stored values, and columns that are not imported keep
                            ' what the database already has.
                            PO_Struct = m_clsToksk.myData

                        ElseIf I_iRtn = C_DLG_UNIQUEKEY_VIOLATION Then
                            m_existMyRec = False        'My表レコードなし
                        Else
                            Exit Try                    'My表排他エラー等エラー終了
                        End If


                    Case MyId.TOKSK_KM
                        ' Kana name: cut by Com06_StrCut with a limit of 100, and not otherwise
                        ' validated.
                        wrkVal = Com06_StrCut(wrkVal, 100, "L", False)
                        PO_Struct.KM = wrkVal

                    Case MyId.TOKSK_NM1
                        wrkErrItemNm = "得意先名１ " & "(" & CStr(ii + 1) & "列目) "
                        ' Name 1 is optional as a column, but once configured, every row must
                        ' supply it. Rows without this column keep the placeholder or the stored
                        ' name.
                        If wrkVal = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & wrkErrItemNm & "は必ず値を指定してください"
                            Exit Try
                        End If

                        wrkVal = Com06_StrCut(wrkVal, 100, "L", False)
                        PO_Struct.NM1 = wrkVal
                        ' When the short name is not imported and is still the placeholder or
                        ' blank, it is derived from name 1 with a limit of 20. For existing
                        ' customers with a stored short name, that name is left alone.
                        If m_existIdRm = False And (PO_Struct.RM.Trim = "(名称なし)" Or PO_Struct.RM.Trim = "") Then
                            PO_Struct.RM = Com06_StrCut(wrkVal, 20, "L", False)        '取込み項目になければインポート側で強制作成
                        End If

                        '20140110
                        '取込み項目がなく、既存データに弥生補助が設定されていない弥生システムの場合
                        'そのままにしておくとツールの任意得意先コードが使われかぶるので初期処理時は得意先名の一部を弥生補助とする
                        If m_existIdYayoiHjo = False And PO_Struct.YAYOI_HJO.Trim = "" And gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi Then
                            ' Fills only an empty Yayoi sub-code, only when that column is not
                            ' imported and the accounting software is Yayoi. A code already stored
                            ' for an existing customer is kept.
                            PO_Struct.YAYOI_HJO = Com06_StrCut(wrkVal, 24, "L", False)       '弥生補助（24バイト）
                        End If

                    Case MyId.TOKSK_NM2
                        wrkVal = Com06_StrCut(wrkVal, 100, "L", False)
                        PO_Struct.NM2 = wrkVal

                    Case MyId.KEISYO_NM
                        ' Honorific: cut with a limit of 4 and not otherwise checked.
                        wrkVal = Com06_StrCut(wrkVal, 4, "L", False)
                        PO_Struct.KEISYO_NM = wrkVal

                    Case MyId.TOKSK_RM
                        wrkErrItemNm = "得意先略名 " & "(" & CStr(ii + 1) & "列目) "
                        ' When the column is configured, an empty short name is an error rather
                        ' than being derived from name 1.
                        If wrkVal = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & wrkErrItemNm & "は必ず値を指定してください"
                            Exit Try
                        End If

                        wrkVal = Com06_StrCut(wrkVal, 20, "L", False)
                        PO_Struct.RM = wrkVal

                    Case MyId.YAYOI_HJO
                        'バイト長チェック
                        wrkVal = Com06_StrCut(wrkVal, 24, "L", False)

                        '20140110　同一弥生補助を使用していないかのチェック追加
                        Dim wrkExistTokucd As String = ""
                        ' The duplicate check runs only for Yayoi and a non-empty value, and it
                        ' uses the already-cut value. The customer's own code is passed so that
                        ' its own current sub-code does not count as a conflict.
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi And wrkVal <> "" Then
                            I_iRtn = m_clsToksk.FncCheckYayoiHjo(PO_Struct.CD, wrkVal, wrkExistTokucd, PO_ErrMsg)
                            ' A -100 result leads to a prompt saying the value is used by customer
                            ' wrkExistTokucd. Any answer other than No continues with the
                            ' duplicate; other negative results end the row with the call's
                            ' message.
                            If I_iRtn = -100 Then
                                If MessageBox.Show(CStr(PI_LineNo) & "行目" & vbCrLf _
                                                & "弥生補助「" & wrkVal & "」は他の得意先「" & wrkExistTokucd & "」で既に使用されていますがよろしいですか？" & vbCrLf & vbCrLf _
                                                & "続行する場合は「はい」をクリックしてください" _
                                            , "マスタインポート", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> Windows.Forms.DialogResult.No Then
                                    '続行
                                Else
                                    ' Declining stops the whole import. The empty message plus
                                    ' C_ERROR_BY_USER tells Import_Toksk not to add a row prefix.
                                    PO_ErrMsg = ""
                                    wrk_iRtn = C_ERROR_BY_USER
                                    Exit Try                                'Exit
                                End If
                            ElseIf I_iRtn < C_NORMAL Then
                                Exit Try
                            End If
                        End If

                        PO_Struct.YAYOI_HJO = wrkVal

                    Case MyId.BUGYO_TORISK
                        '20140110 奉行取引先　チェック追加
                        wrkErrItemNm = "奉行取引先 " & "(" & CStr(ii + 1) & "列目) "
                        'バイト数チェック
                        Dim leng As Integer = sjisEnc.GetByteCount(wrkVal)
                        ' Bugyo trading-partner code: single-byte only and no single quote,
                        ' checked before the duplicate check and before the value is cut.
                        If leng <> wrkVal.Length Then
                            PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                            Exit Try
                        End If
                        'ｼﾝｸﾞﾙｸｧｰﾃｰｼｮﾝ
                        If wrkVal.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wrkErrItemNm & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & wrkVal
                            Exit Try
                        End If

                        Dim wrkExistTorisk As String = ""
                        ' The duplicate check sees the full value, and the cut to 13 happens
                        ' afterwards. A 15-character input is therefore checked as 15 characters
                        ' but stored as the cut value.
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Bugyo_i And wrkVal <> "" Then
                            I_iRtn = m_clsToksk.FncCheckBugyoTorisk(PO_Struct.CD, wrkVal, wrkExistTorisk, PO_ErrMsg)
                            If I_iRtn = -100 Then
                                If MessageBox.Show(CStr(PI_LineNo) & "行目" & vbCrLf _
                                                & "奉行取引先「" & wrkVal & "」は他の得意先「" & wrkExistTorisk & "」で既に使用されていますがよろしいですか？" & vbCrLf & vbCrLf _
                                                & "続行する場合は「はい」をクリックしてください" _
                                            , "マスタインポート", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> Windows.Forms.DialogResult.No Then
                                    '続行
                                Else
                                    PO_ErrMsg = ""
                                    wrk_iRtn = C_ERROR_BY_USER
                                    Exit Try                                'Exit
                                End If
                            ElseIf I_iRtn < C_NORMAL Then
                                Exit Try
                            End If
                        End If
                        wrkVal = Com06_StrCut(wrkVal, 13, "L", False)
                        PO_Struct.BUGYO_TORISK = wrkVal

                    Case MyId.DAIJIN_HJO
                        '20121030　大臣補助　チェック追加
                        wrkErrItemNm = "大臣補助 " & "(" & CStr(ii + 1) & "列目) "
                        'バイト数チェック
                        Dim leng As Integer = sjisEnc.GetByteCount(wrkVal)
                        If leng <> wrkVal.Length Then
                            PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                            Exit Try
                        End If
                        'ｼﾝｸﾞﾙｸｧｰﾃｰｼｮﾝ
                        If wrkVal.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wrkErrItemNm & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & wrkVal
                            Exit Try
                        End If

                        ' Daijin sub-code: unlike Bugyo, the value is cut to 4 before the
                        ' duplicate check, so checked and stored values match.
                        wrkVal = Com06_StrCut(wrkVal, 4, "L", False)

                        Dim wrkExistTokucd As String = ""
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Daijin And wrkVal <> "" Then
                            I_iRtn = m_clsToksk.FncCheckDaijinHjo(PO_Struct.CD, wrkVal, wrkExistTokucd, PO_ErrMsg)
                            If I_iRtn = -100 Then
                                If MessageBox.Show(CStr(PI_LineNo) & "行目" & vbCrLf _
                                                & "大臣補助「" & wrkVal & "」は他の得意先「" & wrkExistTokucd & "」で既に使用されていますがよろしいですか？" & vbCrLf & vbCrLf _
                                                & "続行する場合は「はい」をクリックしてください" _
                                            , "マスタインポート", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> Windows.Forms.DialogResult.No Then
                                    '続行
                                Else
                                    PO_ErrMsg = ""
                                    wrk_iRtn = C_ERROR_BY_USER
                                    Exit Try                                'Exit
                                End If
                            ElseIf I_iRtn < C_NORMAL Then
                                Exit Try
                            End If
                        End If
                        PO_Struct.DAIJIN_HJO = wrkVal

                    Case MyId.TIKU_CD
                        ' Empty is allowed and stored as empty. A non-empty code must equal a
                        ' trimmed area-master code exactly, so "01" does not match a master code
                        ' "1".
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstTiku.Count - 1
                                If m_lstTiku.Item(jj).CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = "地区コード " & "(" & CStr(ii + 1) & "列目) " & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        ' Assigned even when empty, which clears an area code stored on an
                        ' existing customer.
                        PO_Struct.TIKU_CD = wrkVal

                    Case MyId.POST_NO
                        ' Postal code: cut with a limit of 8, and the format is not checked.
                        wrkVal = Com06_StrCut(wrkVal, 8, "L", False)
                        PO_Struct.POST_NO = wrkVal

                    Case MyId.ADR1
                        wrkVal = Com06_StrCut(wrkVal, 100, "L", False)
                        PO_Struct.ADR1 = wrkVal

                    Case MyId.ADR2
                        wrkVal = Com06_StrCut(wrkVal, 100, "L", False)
                        PO_Struct.ADR2 = wrkVal

                    Case MyId.TELNO
                        wrkVal = Com06_StrCut(wrkVal, 20, "L", False)
                        PO_Struct.TELNO = wrkVal

                    Case MyId.FAXNO
                        wrkVal = Com06_StrCut(wrkVal, 20, "L", False)
                        PO_Struct.FAXNO = wrkVal

                    Case MyId.MAIL
                        wrkVal = Com06_StrCut(wrkVal, 50, "L", False)
                        PO_Struct.MAIL = wrkVal

                    Case MyId.URL
                        wrkVal = Com06_StrCut(wrkVal, 50, "L", False)
                        PO_Struct.URL = wrkVal

                    Case MyId.GOTANTOU
                        wrkVal = Com06_StrCut(wrkVal, 100, "L", False)
                        PO_Struct.GOTANTOU = wrkVal

                    Case MyId.SIME_TYPE
                        ' Exact string match, so "01" or "1.0" is rejected even though it is
                        ' numeric. The string is then converted to the closing-type enum.
                        If wrkVal <> "0" And wrkVal <> "1" And wrkVal <> "2" Then
                            PO_ErrMsg = "締切形式 " & "(" & CStr(ii + 1) & "列目) " & "に " & "0" & "," & "1" & "," & "2" & " 以外の値が指定されています     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.SIME_TYPE = CType(wrkVal, FKDef.genmSimeType)

                    Case MyId.KAISYU_CD_TUDO
                        ' The per-transaction collection code is looked up in the collection
                        ' master. An empty value is allowed and overwrites the default code with
                        ' empty.
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu.Item(jj).KAISYU_CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = "回収方法コード都度請求用 " & "(" & CStr(ii + 1) & "列目) " & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        PO_Struct.KAISYU_CD_TUDO = wrkVal

                    Case MyId.SIME_YMD1
                        wrkErrItemNm = "締日1 " & "(" & CStr(ii + 1) & "列目) "
                        ' IsNumeric("") is False, so once configured this column is required. The
                        ' range is not checked here; FncErrCheck in Import_Toksk handles it.
                        If IsNumeric(wrkVal) = False Then
                            PO_ErrMsg = wrkErrItemNm & "が数値ではありません     値 = " & wrkVal
                            Exit Try
                        End If
                        ' CInt rounds to even, so "2.5" is stored as 2. IsNumeric accepts such
                        ' decimals.
                        PO_Struct.SIME_YMD1 = CInt(wrkVal)

                        'チェックが多いため登録前チェックに任せる

                    Case MyId.KAISYU_CD1
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu.Item(jj).KAISYU_CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = "回収方法コード１ " & "(" & CStr(ii + 1) & "列目) " _
                                            & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        ' An empty value replaces the default code with an empty string. The FB
                        ' check below can later reject that if closing day 1 is non-zero.
                        PO_Struct.KAISYU_CD1 = wrkVal

                    Case MyId.SIME_YMD2
                        wrkErrItemNm = "締日2 " & "(" & CStr(ii + 1) & "列目) "
                        If IsNumeric(wrkVal) = False Then
                            PO_ErrMsg = wrkErrItemNm & "が数値ではありません     値 = " & wrkVal
                            Exit Try
                        End If
                        ' Accepts 0 to 27 and 99. For example, 28 is rejected and 99 accepted.
                        ' Unlike closing day 1, the range for days 2 and 3 is enforced here.
                        If (CInt(wrkVal) < 0 Or CInt(wrkVal) > 27) And CInt(wrkVal) <> 99 Then
                            PO_ErrMsg = wrkErrItemNm & "が範囲外(0～27または99)です     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.SIME_YMD2 = CInt(wrkVal)

                    Case MyId.KAISYU_CD2
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu.Item(jj).KAISYU_CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = "回収方法コード２ " & "(" & CStr(ii + 1) & "列目) " _
                                            & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        PO_Struct.KAISYU_CD2 = wrkVal

                    Case MyId.SIME_YMD3
                        wrkErrItemNm = "締日3 " & "(" & CStr(ii + 1) & "列目) "
                        If IsNumeric(wrkVal) = False Then
                            PO_ErrMsg = wrkErrItemNm & "が数値ではありません     値 = " & wrkVal
                            Exit Try
                        End If
                        ' Same rule as closing day 2: 0 to 27 or 99.
                        If (CInt(wrkVal) < 0 Or CInt(wrkVal) > 27) And CInt(wrkVal) <> 99 Then
                            PO_ErrMsg = wrkErrItemNm & "が範囲外です" & "(指定可能範囲　0～27または99)     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.SIME_YMD3 = CInt(wrkVal)

                    Case MyId.KAISYU_CD3
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu.Item(jj).KAISYU_CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = "回収方法コード３ " & "(" & CStr(ii + 1) & "列目) " _
                                            & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        PO_Struct.KAISYU_CD3 = wrkVal

                    Case MyId.CHUKET_MD
                        ' An empty interim-settlement date is allowed and stored as empty. The FB
                        ' check then skips the interim collection code.
                        If wrkVal <> "" Then
                            wrkErrItemNm = "中間決算月日 " & "(" & CStr(ii + 1) & "列目) "
                            '数値をチェックする 4桁（mmdd)
                            If IsNumeric(wrkVal) = False Then
                                PO_ErrMsg = wrkErrItemNm & "が数値ではありません     値 = " & wrkVal
                                Exit Try
                            End If
                            ' Exactly four characters in mmdd form are required, so "331" is
                            ' rejected and "0331" accepted.
                            If wrkVal.Length <> 4 Then
                                PO_ErrMsg = wrkErrItemNm & "が" & CStr(4) & "桁(mmdd)ありません     値 = " & wrkVal
                                Exit Try
                            End If
                            Dim wrkMonth As Integer, wrkDay As Integer
                            ' Month is the first two characters and day the last two. "0399" gives
                            ' month 3, day 99, which is accepted; "1328" gives month 13, which is
                            ' rejected.
                            wrkMonth = CInt(wrkVal.Substring(0, 2))
                            wrkDay = CInt(wrkVal.Substring(2, 2))
                            If wrkMonth < 1 Or wrkMonth > 12 Then
                                PO_ErrMsg = wrkErrItemNm & "の月部分が" & CStr(1) & "～" & CStr(12) & "ではありません     値 = " & wrkVal
                                Exit Try
                            End If
                            ' And binds tighter than Or, so the test reads day < 1 Or (day > 27
                            ' And day <> 99). Day 00 and day 28 fail; 01 to 27 and 99 pass.
                            If wrkDay < 1 Or wrkDay > 27 And wrkDay <> 99 Then
                                PO_ErrMsg = wrkErrItemNm & "の日部分が" & CStr(1) & "～" & CStr(27) & "または" & CStr(99) & "ではありません     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        ' Stored as the original four-character string, not as numbers.
                        PO_Struct.CHUKET_MD = wrkVal

                    Case MyId.CHUKET_KAISYU_CD
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu.Item(jj).KAISYU_CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = "中間決算　回収方法コード " & "(" & CStr(ii + 1) & "列目) " & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        PO_Struct.CHUKET_KAISYU_CD = wrkVal

                    Case MyId.HONKET_MD
                        If wrkVal <> "" Then
                            wrkErrItemNm = "本決算月日 " & "(" & CStr(ii + 1) & "列目) "
                            '数値をチェックする 4桁（mmdd)
                            If IsNumeric(wrkVal) = False Then
                                PO_ErrMsg = wrkErrItemNm & "が数値ではありません     値 = " & wrkVal
                                Exit Try
                            End If
                            If wrkVal.Length <> 4 Then
                                PO_ErrMsg = wrkErrItemNm & "が" & CStr(4) & "桁(mmdd)ありません     値 = " & wrkVal
                                Exit Try
                            End If
                            Dim wrkMonth As Integer, wrkDay As Integer
                            wrkMonth = CInt(wrkVal.Substring(0, 2))
                            wrkDay = CInt(wrkVal.Substring(2, 2))
                            If wrkMonth < 1 Or wrkMonth > 12 Then
                                PO_ErrMsg = wrkErrItemNm & "の月部分が" & CStr(1) & "～" & CStr(12) & "ではありません     値 = " & wrkVal
                                Exit Try
                            End If
                            ' Same mmdd rules as the interim date: month 1 to 12, day 1 to 27 or
                            ' 99.
                            If wrkDay < 1 Or wrkDay > 27 And wrkDay <> 99 Then
                                PO_ErrMsg = wrkErrItemNm & "の日部分が" & CStr(1) & "～" & CStr(27) & "または" & CStr(99) & "ではありません     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        PO_Struct.HONKET_MD = wrkVal

                    Case MyId.HONKET_KAISYU_CD
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu.Item(jj).KAISYU_CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = "本決算　回収方法コード " & "(" & CStr(ii + 1) & "列目) " & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        PO_Struct.HONKET_KAISYU_CD = wrkVal

                    Case MyId.TESUURYO_FL
                        ' Only the exact strings "0" and "1" are accepted before conversion to the
                        ' fee-bearer enum.
                        If wrkVal <> "0" And wrkVal <> "1" Then
                            PO_ErrMsg = "手数料負担区分 " & "(" & CStr(ii + 1) & "列目) " & "に " & "0" & "," & "1" & " 以外の値が指定されています     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.TESUURYO_FL = CType(wrkVal, FKDef.genmTesuuryoFl)

                    Case MyId.TEGATA_SITE
                        wrkErrItemNm = "手形サイト " & "(" & CStr(ii + 1) & "列目) "
                        If IsNumeric(wrkVal) = False Then
                            PO_ErrMsg = wrkErrItemNm & "が数値ではありません     値 = " & wrkVal
                            Exit Try
                        End If
                        ' Note site in days: 0 to 999 inclusive, with CInt rounding applied to
                        ' decimal input.
                        If CInt(wrkVal) < 0 Or CInt(wrkVal) > 999 Then
                            PO_ErrMsg = wrkErrItemNm & "が範囲外です" & "(指定可能範囲　0～999)     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.TEGATA_SITE = CInt(wrkVal)

                    Case MyId.NHN_PRN_FL
                        ' The accepted set is "0", "1" and "2".
                        If wrkVal <> "0" And wrkVal <> "2" And wrkVal <> "1" Then
                            PO_ErrMsg = "納品書種類 " & "(" & CStr(ii + 1) & "列目) " & "に " & "0" & "," & "1" & ", 以外の値が指定されています     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.NHN_PRN_FL = CType(wrkVal, FKDef.genmNhnPrnFl)

                    Case MyId.SOKUDEN_FL
                        If wrkVal <> "0" And wrkVal <> "1" Then
                            PO_ErrMsg = "即時発行区分 " & "(" & CStr(ii + 1) & "列目) " & "に " & "0" & "," & "1" & " 以外の値が指定されています     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.SOKUDEN_FL = CType(wrkVal, FKDef.genmSokudenFl)

                    Case MyId.SEK_PRN_FL
                        If wrkVal <> "0" And wrkVal <> "1" Then
                            PO_ErrMsg = "請求書種類 " & "(" & CStr(ii + 1) & "列目) " & "に " & "0" & "," & "1" & " 以外の値が指定されています     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.SEK_PRN_FL = CType(wrkVal, FKDef.genmSekPrnFl)

                    Case MyId.TOKSK_SYUBETU
                        If wrkVal <> "0" And wrkVal <> "1" Then
                            PO_ErrMsg = "得意先種別 " & "(" & CStr(ii + 1) & "列目) " & "に " & "0" & "," & "1" & " 以外の値が指定されています     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.TOKSK_SYUBETU = CType(wrkVal, FKDef.genmTokskSyubetu)

                    Case MyId.TOKSK_KBN1

                        ' The five customer-class fields share the same rule: single-byte only, no
                        ' single quote, then cut to one character. "AB" is stored as "A"; an empty
                        ' value is allowed.
                        wrkErrItemNm = "得意先区分１ " & " (" & CStr(ii + 1) & "列目) " & " "

                        'バイト数チェック
                        Dim leng As Integer = sjisEnc.GetByteCount(wrkVal)
                        If leng <> wrkVal.Length Then
                            PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                            Exit Try
                        End If
                        'ｼﾝｸﾞﾙｸｧｰﾃｰｼｮﾝ
                        If wrkVal.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wrkErrItemNm & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & wrkVal
                            Exit Try
                        End If

                        ' Cut to a single character after validation, so only the first character
                        ' of a longer value survives.
                        wrkVal = Com06_StrCut(wrkVal, 1, "L", False)
                        PO_Struct.TOKSK_KBN1 = wrkVal

                    Case MyId.TOKSK_KBN2
                        wrkErrItemNm = "得意先区分２ " & " (" & CStr(ii + 1) & "列目) " & " "

                        'バイト数チェック
                        Dim leng As Integer = sjisEnc.GetByteCount(wrkVal)
                        If leng <> wrkVal.Length Then
                            PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                            Exit Try
                        End If
                        'ｼﾝｸﾞﾙｸｧｰﾃｰｼｮﾝ
                        If wrkVal.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wrkErrItemNm & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & wrkVal
                            Exit Try
                        End If

                        wrkVal = Com06_StrCut(wrkVal, 1, "L", False)
                        PO_Struct.TOKSK_KBN2 = wrkVal

                    Case MyId.TOKSK_KBN3
                        wrkErrItemNm = "得意先区分３ " & " (" & CStr(ii + 1) & "列目) " & " "

                        'バイト数チェック
                        Dim leng As Integer = sjisEnc.GetByteCount(wrkVal)
                        If leng <> wrkVal.Length Then
                            PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                            Exit Try
                        End If
                        'ｼﾝｸﾞﾙｸｧｰﾃｰｼｮﾝ
                        If wrkVal.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wrkErrItemNm & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & wrkVal
                            Exit Try
                        End If

                        wrkVal = Com06_StrCut(wrkVal, 1, "L", False)
                        PO_Struct.TOKSK_KBN3 = wrkVal

                    Case MyId.TOKSK_KBN4
                        wrkErrItemNm = "得意先区分４ " & " (" & CStr(ii + 1) & "列目) " & " "

                        'バイト数チェック
                        Dim leng As Integer = sjisEnc.GetByteCount(wrkVal)
                        If leng <> wrkVal.Length Then
                            PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                            Exit Try
                        End If
                        'ｼﾝｸﾞﾙｸｧｰﾃｰｼｮﾝ
                        If wrkVal.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wrkErrItemNm & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & wrkVal
                            Exit Try
                        End If

                        wrkVal = Com06_StrCut(wrkVal, 1, "L", False)
                        PO_Struct.TOKSK_KBN4 = wrkVal

                    Case MyId.TOKSK_KBN5
                        wrkErrItemNm = "得意先区分５ " & " (" & CStr(ii + 1) & "列目) " & " "

                        'バイト数チェック
                        Dim leng As Integer = sjisEnc.GetByteCount(wrkVal)
                        If leng <> wrkVal.Length Then
                            PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                            Exit Try
                        End If
                        'ｼﾝｸﾞﾙｸｧｰﾃｰｼｮﾝ
                        If wrkVal.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wrkErrItemNm & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & wrkVal
                            Exit Try
                        End If

                        wrkVal = Com06_StrCut(wrkVal, 1, "L", False)
                        PO_Struct.TOKSK_KBN5 = wrkVal

                    Case MyId.KNG_HSU_FL
                        ' Accepted values are "0", "1", "2", "11" and "12", as exact strings,
                        ' before conversion to the rounding enum.
                        If wrkVal <> "0" And wrkVal <> "1" And wrkVal <> "2" And wrkVal <> "11" And wrkVal <> "12" Then
                            PO_ErrMsg = "金額端数区分 " & "(" & CStr(ii + 1) & "列目) " _
                                    & "に " & "0" & "," & "1" & "," & "2" & "," & "11" & "," & "12" & " 以外の値が指定されています     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.KNG_HSU_FL = CType(wrkVal, FKDef.genmKngHsuFl)

                    Case MyId.JIGYOU_CD
                        wrkErrItemNm = "事業所コード " & "(" & CStr(ii + 1) & "列目) " & " "
                        ' When configured, an empty office code is an error rather than a fallback
                        ' to the office entered on screen.
                        If wrkVal = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & wrkErrItemNm & "は必ず値を指定してください"
                            Exit Try
                        End If

                        ' Always true after the empty check above. The lookup runs against the
                        ' office master list loaded by GetOtherMaster.
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstJigyou.Count - 1
                                If m_lstJigyou.Item(jj).CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = wrkErrItemNm & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If

                        End If
                        PO_Struct.JIGYOU_CD = wrkVal

                    Case MyId.EIG_TNT_CD
                        wrkErrItemNm = "営業担当コード " & "(" & CStr(ii + 1) & "列目) " & " "
                        ' A sales-staff code is required when configured and must exist in
                        ' m_lstTanto, which GetMasterList_NeedAlways always loads.
                        If wrkVal = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & wrkErrItemNm & "は必ず値を指定してください"
                            Exit Try
                        End If

                        wrkFindFlg = False
                        For jj As Integer = 0 To m_lstTanto.Count - 1
                            If m_lstTanto.Item(jj).CD.Trim = wrkVal Then
                                '一覧に存在する
                                wrkFindFlg = True
                                Exit For
                            End If
                        Next
                        If wrkFindFlg = False Then
                            PO_ErrMsg = wrkErrItemNm & "に未登録のコードが指定されています     値 = " & wrkVal
                            Exit Try
                        End If

                        PO_Struct.EIG_TNT_CD = wrkVal

                    Case MyId.TOKSK_BNR_CD1
                        wrkErrItemNm = "得意先分類コード " & "(" & CStr(ii + 1) & "列目) " & " "
                        ' Each category column is looked up only in its own list (m_lstTokskBnr1
                        ' to 5), so a code valid in category 2 fails in category 1. Empty values
                        ' are allowed and stored.
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstTokskBnr1.Count - 1
                                If m_lstTokskBnr1.Item(jj).CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = wrkErrItemNm & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If

                        PO_Struct.TOKSK_BNR_CD1 = wrkVal

                    Case MyId.TOKSK_BNR_CD2
                        wrkErrItemNm = "得意先分類コード２ " & "(" & CStr(ii + 1) & "列目) " & " "
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstTokskBnr2.Count - 1
                                If m_lstTokskBnr2.Item(jj).CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = wrkErrItemNm & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If

                        PO_Struct.TOKSK_BNR_CD2 = wrkVal

                    Case MyId.TOKSK_BNR_CD3
                        wrkErrItemNm = "得意先分類コード３ " & "(" & CStr(ii + 1) & "列目) " & " "
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstTokskBnr3.Count - 1
                                If m_lstTokskBnr3.Item(jj).CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = wrkErrItemNm & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If

                        PO_Struct.TOKSK_BNR_CD3 = wrkVal

                    Case MyId.TOKSK_BNR_CD4
                        wrkErrItemNm = "得意先分類コード４ " & "(" & CStr(ii + 1) & "列目) " & " "
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstTokskBnr4.Count - 1
                                If m_lstTokskBnr4.Item(jj).CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = wrkErrItemNm & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If

                        PO_Struct.TOKSK_BNR_CD4 = wrkVal

                    Case MyId.TOKSK_BNR_CD5
                        wrkErrItemNm = "得意先分類コード５ " & "(" & CStr(ii + 1) & "列目) " & " "
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstTokskBnr5.Count - 1
                                If m_lstTokskBnr5.Item(jj).CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = wrkErrItemNm & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If

                        PO_Struct.TOKSK_BNR_CD5 = wrkVal

                    Case MyId.SEQSK_CD
                        wrkErrItemNm = "請求先コード " & "(" & CStr(ii + 1) & "列目) " & " "
                        If wrkVal = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & wrkErrItemNm & "は必ず値を指定してください"
                            Exit Try
                        End If
                        ' A billing code equal to the row's own customer code needs no lookup,
                        ' because that customer is the one being written. Any other code must be
                        ' found through FK02_Search_Seqsk across all usage classes.
                        If wrkVal <> PO_Struct.CD.Trim Then
                            'コードチェック
                            I_iRtn = FK02.FK02_Search_Seqsk(wrkVal, False, FK02.FK02Siyokbn.SiyoAll, "", 0, 0)
                            If I_iRtn <> C_NORMAL Then
                                PO_ErrMsg = wrkErrItemNm & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If

                        End If
                        PO_Struct.SEQSK_CD = wrkVal

                    Case MyId.NYUKIN_GRP_KBN
                        wrkErrItemNm = "入金グループ " & "(" & CStr(ii + 1) & "列目) " & " "

                        ' Deposit group: cut with a limit of 10 and not otherwise validated.
                        wrkVal = Com06_StrCut(wrkVal, 10, "L", False)
                        PO_Struct.NYUKIN_GRP_KBN = wrkVal

                    Case MyId.TKA_SYURUI
                        ' Price type accepts the exact strings "0" to "4".
                        If wrkVal <> "0" And wrkVal <> "1" And wrkVal <> "2" And wrkVal <> "3" And wrkVal <> "4" Then
                            PO_ErrMsg = "単価種類 " & "(" & CStr(ii + 1) & "列目) " _
                                    & "に " & "0" & "," & "1" & "," & "2" & "," & "3" & "," & "4" & " 以外の値が指定されています     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.TKA_SYURUI = CType(wrkVal, FKDef.genmTokskTkaSyurui)

                    Case MyId.TKA_KAKE_RATE
                        wrkErrItemNm = "単価掛率 " & "(" & CStr(ii + 1) & "列目) "
                        If IsNumeric(wrkVal) = False Then
                            PO_ErrMsg = wrkErrItemNm & "が数値ではありません     値 = " & wrkVal
                            Exit Try
                        End If
                        ' Rate range 0 to 255 inclusive, for example 256 is rejected. Empty input
                        ' fails IsNumeric, so the column is required once configured.
                        If CInt(wrkVal) < 0 Or CInt(wrkVal) > 255 Then
                            PO_ErrMsg = wrkErrItemNm & "が範囲外です" & "(指定可能範囲 0～255)     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.TKA_KAKE_RATE = CInt(wrkVal)

                    Case MyId.TAX_PROC_FL
                        ' Accepted values are "0", "1", "2", "3" and "9"; anything else, including
                        ' "4", is rejected.
                        If wrkVal <> "0" And wrkVal <> "1" And wrkVal <> "2" And wrkVal <> "3" And wrkVal <> "9" Then
                            PO_ErrMsg = "税処理区分 " & "(" & CStr(ii + 1) & "列目) " _
                                    & "に " & "0" & "," & "1" & "," & "2" & "," & "3" & "," & "9" & " 以外の値が指定されています     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.TAX_PROC_FL = CType(wrkVal, FKDef.genmTaxProcFl)

                    Case MyId.TAX_HSU_FL
                        ' Tax rounding accepts "0", "1" and "2".
                        If wrkVal <> "0" And wrkVal <> "1" And wrkVal <> "2" Then
                            PO_ErrMsg = "税端数区分 " & "(" & CStr(ii + 1) & "列目) " _
                                    & "に " & "0" & "," & "1" & "," & "2" & " 以外の値が指定されています     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.TAX_HSU_FL = CType(wrkVal, FKDef.genmTaxHsuFl)


                    Case MyId.KOZA_CD
                        ' Account code lookup. The result also matters to the FB check below: FB
                        ' with trading-account debit requires this field to be non-empty.
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstKoza.Count - 1
                                If m_lstKoza.Item(jj).CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = "口座コード " & "(" & CStr(ii + 1) & "列目) " & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If

                        PO_Struct.KOZA_CD = wrkVal

                    Case MyId.SOUSAI_SIRSK_CD
                        ' Offset supplier code: empty allowed, otherwise it must exist in
                        ' m_lstSirsk.
                        If wrkVal <> "" Then
                            wrkFindFlg = False
                            For jj As Integer = 0 To m_lstSirsk.Count - 1
                                If m_lstSirsk.Item(jj).CD.Trim = wrkVal Then
                                    '一覧に存在する
                                    wrkFindFlg = True
                                    Exit For
                                End If
                            Next
                            If wrkFindFlg = False Then
                                PO_ErrMsg = "相殺仕入先コード " & "(" & CStr(ii + 1) & "列目) " & "に未登録のコードが指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If

                        PO_Struct.SOUSAI_SIRSK_CD = wrkVal

                    Case MyId.IRAININ_NM    '20180508
                        If wrkVal <> "" Then    'インポート設定されていても未入力なら設定しない
                            ' Com06_IsZenginString decides whether the value is usable in the
                            ' Zengin bank-transfer format. Unlike the bank and branch names, this
                            ' value is not cut.
                            If Com06_IsZenginString(wrkVal) = False Then
                                PO_ErrMsg = "振込依頼人名 " & "(" & CStr(ii + 1) & "列目) " & "に全銀フォーマットで使用できない値が指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        PO_Struct.IRAININ_NM = wrkVal                   'セットしないと例外がでる、0バイトレングス

                    Case MyId.JIDO_HIKI_YOUHI   'インポート設定されていたらFB有で登録
                        ' Only "0" or "1". The value drives the FB consistency checks after the
                        ' loop.
                        If wrkVal <> "0" And wrkVal <> "1" Then
                            PO_ErrMsg = "FB振替依頼 " & "(" & CStr(ii + 1) & "列目) に " & CStr(0) & "," & "1" & "  以外の値が指定されています"
                            Exit Try
                        End If
                        PO_Struct.JIDO_HIKI_YOUHI = CInt(wrkVal)        'FB振替依頼

                    Case MyId.JIDO_HIKI_KOZA_FL   '20180508
                        ' "0" or "1" selects between the trading account and customer-specific
                        ' debit account in the FB check below.
                        If wrkVal <> "0" And wrkVal <> "1" Then
                            PO_ErrMsg = "引落口座指定 " & "(" & CStr(ii + 1) & "列目) に " & CStr(0) & "," & "1" & "  以外の値が指定されています"
                            Exit Try
                        End If
                        PO_Struct.JIDO_HIKI_KOZA_FL = CInt(wrkVal)        '引落口座指定

                    Case MyId.JIDO_BANK_CD   '20180508
                        wrkErrItemNm = "引落銀行コード " & "(" & CStr(ii + 1) & "列目) "
                        ' Empty is allowed here, and the FB check decides later whether a bank
                        ' code is required. A non-empty value must be single-byte, numeric, and
                        ' exactly 4 bytes: "0005" passes and "123" fails.
                        If wrkVal.Trim <> "" Then      'インポート毛し文字列ありならば
                            '全角、数字チェック
                            Dim byteCount As Integer = sjisEnc.GetByteCount(wrkVal)
                            If byteCount <> wrkVal.Length Then
                                PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                                Exit Try
                            End If
                            If IsNumeric(wrkVal) = False Then
                                PO_ErrMsg = wrkErrItemNm & "に数字以外が含まれています     値 = " & wrkVal
                                Exit Try
                            End If
                            ' After the single-byte check, the byte count equals the digit count,
                            ' so this is a 4-digit rule.
                            If sjisEnc.GetByteCount(wrkVal) <> 4 Then
                                PO_ErrMsg = "指定された" & wrkErrItemNm & "が" & CStr(4) & "桁ではありません     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        PO_Struct.JIDO_BANK_CD = wrkVal

                    Case MyId.JIDO_BANK_NM   '20180508
                        ' Bank name: validated for Zengin characters, then cut with a limit of 15.
                        ' Empty values skip both steps.
                        If wrkVal <> "" Then    'インポート設定されていても未入力なら設定しない
                            If Com06_IsZenginString(wrkVal) = False Then
                                PO_ErrMsg = "引落銀行名 " & "(" & CStr(ii + 1) & "列目) " & "に全銀フォーマットで使用できない値が指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                            wrkVal = Com06_StrCut(wrkVal, 15, "L", False)
                        End If
                        PO_Struct.JIDO_BANK_NM = wrkVal

                    Case MyId.JIDO_SITEN_CD   '20180508
                        wrkErrItemNm = "引落支店コード " & "(" & CStr(ii + 1) & "列目) "
                        If wrkVal.Trim <> "" Then      'インポート毛し文字列ありならば
                            '全角、数字チェック
                            Dim byteCount As Integer = sjisEnc.GetByteCount(wrkVal)
                            If byteCount <> wrkVal.Length Then
                                PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                                Exit Try
                            End If
                            If IsNumeric(wrkVal) = False Then
                                PO_ErrMsg = wrkErrItemNm & "に数字以外が含まれています     値 = " & wrkVal
                                Exit Try
                            End If
                            ' Branch code follows the same rule as the bank code but must be
                            ' exactly 3 digits, for example "001".
                            If sjisEnc.GetByteCount(wrkVal) <> 3 Then
                                PO_ErrMsg = "指定された" & wrkErrItemNm & "が" & CStr(3) & "桁ではありません     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        PO_Struct.JIDO_SITEN_CD = wrkVal

                    Case MyId.JIDO_SITEN_NM   '20180508
                        If wrkVal <> "" Then    'インポート設定されていても未入力なら設定しない
                            If Com06_IsZenginString(wrkVal) = False Then
                                PO_ErrMsg = "引落支店名 " & "(" & CStr(ii + 1) & "列目) " & "に全銀フォーマットで使用できない値が指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                            wrkVal = Com06_StrCut(wrkVal, 15, "L", False)
                        End If
                        PO_Struct.JIDO_SITEN_NM = wrkVal

                    Case MyId.JIDO_KOZA_SYU   '20180508
                        ' Only assigned when non-empty, so an empty cell keeps the initialized
                        ' value or the value stored for an existing customer. The exact strings
                        ' "1" and "2" are accepted.
                        If wrkVal.Trim <> "" Then      'インポート毛し文字列ありならば
                            If wrkVal <> "2" And wrkVal <> "1" Then
                                PO_ErrMsg = "引落口座種別 " & "(" & CStr(ii + 1) & "列目) " & "に " & CStr(2) & "," & CStr(1) & " 以外の値が指定されています"
                                Exit Try
                            End If
                            PO_Struct.JIDO_KOZA_SYU = CType(wrkVal, FKDef.genmKozaSyu)
                        End If

                    Case MyId.JIDO_KOZA_NO   '20180508
                        If wrkVal.Trim <> "" Then      'インポート毛し文字列ありならば
                            wrkErrItemNm = "引落口座番号 " & "(" & CStr(ii + 1) & "列目) "
                            '全角、数字チェック
                            Dim byteCount As Integer = sjisEnc.GetByteCount(wrkVal)
                            If byteCount <> wrkVal.Length Then
                                PO_ErrMsg = wrkErrItemNm & "に全角文字が入っています     値 = " & wrkVal
                                Exit Try
                            End If
                            If IsNumeric(wrkVal) = False Then
                                PO_ErrMsg = wrkErrItemNm & "に数字以外が含まれています     値 = " & wrkVal
                                Exit Try
                            End If
                            ' Account number: exactly 7 single-byte digits, so "1234567" passes
                            ' and "123456" fails.
                            If sjisEnc.GetByteCount(wrkVal) <> 7 Then
                                PO_ErrMsg = "指定された" & wrkErrItemNm & "が" & CStr(7) & "桁ではありません     値 = " & wrkVal
                                Exit Try
                            End If
                        End If
                        PO_Struct.JIDO_KOZA_NO = wrkVal

                    Case MyId.JIDO_MEIGI   '20180508
                        If wrkVal <> "" Then    'インポート設定されていても未入力なら設定しない
                            If Com06_IsZenginString(wrkVal) = False Then
                                PO_ErrMsg = "引落口座名義 " & "(" & CStr(ii + 1) & "列目) " & "に全銀フォーマットで使用できない値が指定されています     値 = " & wrkVal
                                Exit Try
                            End If
                            ' Account holder: Zengin characters only, cut with a limit of 30.
                            wrkVal = Com06_StrCut(wrkVal, 30, "L", False)
                        End If
                        PO_Struct.JIDO_MEIGI = wrkVal


                    Case MyId.YSN_T_DAY
                        ' Empty is allowed; otherwise Com06_CheckYmd must return C_NORMAL. The raw
                        ' string is stored, with no reformatting.
                        If wrkVal <> "" AndAlso Com06_CheckYmd(wrkVal) <> C_NORMAL Then
                            PO_ErrMsg = "与信常備終了日 " & "(" & CStr(ii + 1) & "列目) " & "が正しい日付ではありません     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.YSN_T_DAY = wrkVal

                    Case MyId.YSN_T_GAK
                        wrkErrItemNm = "予信常備限度額 " & "(" & CStr(ii + 1) & "列目) "
                        If IsNumeric(wrkVal) = False Then
                            PO_ErrMsg = wrkErrItemNm & "が数値ではありません     値 = " & wrkVal
                            Exit Try
                        End If
                        ' CDec keeps large amounts exact. The accepted range is 0 to 999999999999
                        ' inclusive. Empty input fails IsNumeric, so the column is required once
                        ' configured.
                        If CDec(wrkVal) < 0 Or CDec(wrkVal) > 999999999999D Then
                            PO_ErrMsg = wrkErrItemNm & "が範囲外です" & "(指定可能範囲 0～" & CStr(999999999D) & ")     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.YSN_T_GAK = CDec(wrkVal)

                    Case MyId.YSN_R_DAY
                        If wrkVal <> "" AndAlso Com06_CheckYmd(wrkVal) <> C_NORMAL Then
                            PO_ErrMsg = "与信臨時終了日 " & "(" & CStr(ii + 1) & "列目) " & "が正しい日付ではありません     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.YSN_R_DAY = wrkVal

                    Case MyId.YSN_R_GAK
                        wrkErrItemNm = "予信臨時限度額 " & "(" & CStr(ii + 1) & "列目) "
                        If IsNumeric(wrkVal) = False Then
                            PO_ErrMsg = wrkErrItemNm & "が数値ではありません     値 = " & wrkVal
                            Exit Try
                        End If
                        If CDec(wrkVal) < 0 Or CDec(wrkVal) > 999999999999D Then
                            PO_ErrMsg = wrkErrItemNm & "が範囲外です" & "(指定可能範囲 0～" & CStr(999999999D) & ")     値 = " & wrkVal
                            Exit Try
                        End If
                        PO_Struct.YSN_R_GAK = CDec(wrkVal)

                    Case MyId.BIKOU
                        ' The three memo fields are cut with a limit of 100 each and not otherwise
                        ' checked.
                        wrkVal = Com06_StrCut(wrkVal, 100, "L", False)
                        PO_Struct.BIKOU = wrkVal

                    Case MyId.BIKOU2
                        wrkVal = Com06_StrCut(wrkVal, 100, "L", False)
                        PO_Struct.BIKOU2 = wrkVal

                    Case MyId.BIKOU3
                        wrkVal = Com06_StrCut(wrkVal, 100, "L", False)
                        PO_Struct.BIKOU3 = wrkVal

                    Case MyId.SIYO_KBN
                        ' Usage class accepts "0", "1" and "2" before conversion to its enum.
                        If wrkVal <> "0" And wrkVal <> "1" And wrkVal <> "2" Then
                            PO_ErrMsg = "使用区分 " & "(" & CStr(ii + 1) & "列目) " _
                                    & "に " & "0" & "," & "1" & "," & "2" & " 以外の値が指定されています"
                            Exit Try
                        End If
                        PO_Struct.SIYO_KBN = CType(wrkVal, FKDef.genmSiyoKbn)


                    Case Else
                        ' Reached for any m_arrID value without a case here, such as ListEnd. The
                        ' numeric ID is reported.
                        PO_ErrMsg = "指定された項目IDが見つかりません ID=" & m_arrID(ii)
                        Exit Try
                End Select

            Next

            '親子ＦＬＧセット
            If PO_Struct.CD.Trim = PO_Struct.SEQSK_CD.Trim Then
                PO_Struct.OYA_FL = FKDef.genmOyaFl.Oya      '親になる
            Else
                PO_Struct.OYA_FL = FKDef.genmOyaFl.Ko       '子になる
            End If


            'FB振替依頼＝1で登録のとき
            'FB振替依頼したい かつ 引落口座＝0（取引口座を使用）のときは取引口座を必須とする
            If PO_Struct.JIDO_HIKI_YOUHI = CInt(FKDef.genmHikiYouhi.Yuu) Then
                ' With the trading account as debit source, an account code must be set. With
                ' customer-specific details, all six bank fields must be present.
                If PO_Struct.JIDO_HIKI_KOZA_FL = CInt(FKDef.genmHikiKoza.Torihiki) Then
                    If PO_Struct.KOZA_CD.Trim = "" Then
                        PO_ErrMsg = "振替依頼をする、かつ、引落口座に取引口座を使用する場合は取引口座の設定が必要です"
                        Exit Try
                    End If
                Else            'FB振替依頼したい かつ 引落口座＝1（得意先で設定）のときは得意先ごとの口座を必須とする
                    If PO_Struct.JIDO_BANK_CD.Trim = "" OrElse PO_Struct.JIDO_BANK_NM.Trim = "" OrElse PO_Struct.JIDO_SITEN_CD.Trim = "" _
                        OrElse PO_Struct.JIDO_SITEN_NM.Trim = "" OrElse PO_Struct.JIDO_KOZA_NO.Trim = "" _
                        OrElse PO_Struct.JIDO_MEIGI.Trim = "" Then
                        PO_ErrMsg = "振替依頼をする、かつ、得意先で口座情報を指定する場合は引落銀行コードから引落口座名義まで指定が必要です"
                        Exit Try
                    Else
                        '20180514　桁数チェック
                        If PO_Struct.JIDO_BANK_CD.Trim.Length <> 4 Then
                            PO_ErrMsg = "引落口座の銀行ｺｰﾄﾞは" & 4 & "桁を指定してください"
                            Exit Try
                        End If
                        If PO_Struct.JIDO_SITEN_CD.Trim.Length <> 3 Then
                            PO_ErrMsg = "引落口座の支店ｺｰﾄﾞは" & 3 & "桁を指定してください"
                            Exit Try
                        End If
                        If PO_Struct.JIDO_KOZA_NO.Trim.Length <> 7 Then
                            PO_ErrMsg = "引落口座の口座番号は" & 7 & "桁を指定してください"
                            Exit Try
                        End If
                    End If

                End If

                'チェック時の締日の値により回収方法のチェックを行う
                For ii As Integer = 0 To 5
                    ' Checks up to six collection-code slots: three closing days, the interim and
                    ' final settlement dates, and the per-transaction code, which applies only
                    ' when the closing type is Tudo. A slot whose date is zero or blank is
                    ' skipped.
                    Dim kaisyuCd As String = ""
                    Select Case ii
                        Case 0
                            If PO_Struct.SIME_YMD1 = 0 Then
                                Continue For
                            End If
                            wrkErrItemNm = "KAISYU_CD1"
                            kaisyuCd = PO_Struct.KAISYU_CD1.Trim
                        Case 1
                            If PO_Struct.SIME_YMD2 = 0 Then
                                Continue For
                            End If
                            wrkErrItemNm = "KAISYU_CD2"
                            kaisyuCd = PO_Struct.KAISYU_CD2.Trim
                        Case 2
                            If PO_Struct.SIME_YMD3 = 0 Then
                                Continue For
                            End If
                            wrkErrItemNm = "KAISYU_CD3"
                            kaisyuCd = PO_Struct.KAISYU_CD3.Trim
                        Case 3
                            If PO_Struct.CHUKET_MD.Trim = "" Then
                                Continue For
                            End If
                            wrkErrItemNm = "CHUKET_KAISYU_CD"
                            kaisyuCd = PO_Struct.CHUKET_KAISYU_CD.Trim
                        Case 4
                            If PO_Struct.HONKET_MD.Trim = "" Then
                                Continue For
                            End If
                            wrkErrItemNm = "HONKET_KAISYU_CD"
                            kaisyuCd = PO_Struct.HONKET_KAISYU_CD.Trim
                        Case 5
                            If PO_Struct.SIME_TYPE <> FKDef.genmSimeType.Tudo Then
                                Continue For
                            End If
                            wrkErrItemNm = "KAISYU_CD_TUDO"
                            kaisyuCd = PO_Struct.KAISYU_CD_TUDO.Trim
                    End Select
                    Dim kaisyuList As New List(Of CLS_M23_Kaisyu.gtypKaisyu)
                    ' A fresh list is queried by code for each slot. The code must resolve to
                    ' exactly one row, and that row's first collection kind must be Koufuri. Code
                    ' "001" with two rows fails on the count check.
                    I_iRtn = m_clsKaisyu.GetKaisyu(kaisyuList, "", kaisyuCd, 0)
                    If I_iRtn <> C_NORMAL Then
                        PO_ErrMsg = "回収方法マスタのチェックに失敗しました。（回収方法ｺｰﾄﾞ＝" & kaisyuCd & ")"
                        Exit Try
                    End If
                    If kaisyuList.Count > 1 Then
                        PO_ErrMsg = "自動引落をする得意先の場合、回収方法コードには回収方法が１行のみのコードを指定してください"
                        Exit Try
                    End If
                    If kaisyuList.Item(0).KAISYU_SYU_FL_1 <> FKDef.genmKaisyuSyuFl.Koufuri Then
                        PO_ErrMsg = "自動引落をする得意先の場合、回収種別が「口振」の回収方法コードを指定してください"
                        Exit Try
                    End If
                Next


            End If

            ' MNT_YMD and INPMAN are set for every row. TRK_YMD is set only for new customers, so
            ' an update keeps its original registration date. Each GetSvrTime call reads the
            ' server time separately.
            If m_existMyRec Then
                PO_Struct.MNT_YMD = gcnnMain.GetSvrTime(False)             'MNY_YMD更新
                PO_Struct.INPMAN = gstrInpMan                   '入力元用の設定(MDI入力担当者)
            Else
                PO_Struct.MNT_YMD = gcnnMain.GetSvrTime(False)             'MNY_YMD更新
                PO_Struct.TRK_YMD = gcnnMain.GetSvrTime(False)             'TRK_YMD更新
                PO_Struct.INPMAN = gstrInpMan                   '入力元用の設定(MDI入力担当者)
            End If

            wrk_iRtn = C_NORMAL

        Catch objExcept As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace
            Dim objStack As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)

            PO_ErrMsg = objExcept.Message & vbCrLf & vbCrLf _
                        & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                        & objStack.GetMethod.Name

        End Try

        Return wrk_iRtn
    End Function

    ''' <summary>
    ''' 得意先テーブルを登録または更新する
    ''' </summary>
    ''' <param name="PI_Struct">得意先情報構造体</param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    Private Function Kousin(ByRef PI_Struct As CLS_M32_Toksk.gtypToksk, _
            ByRef PO_ErrMsg As String) As Integer

        ' Starts as C_ERROR, so a failing insert or update returns an error with the message from
        ' the customer class. The caller prefixes the row number.
        Dim wrk_iRtn As Integer = C_ERROR
        Try
            PO_ErrMsg = ""

            ' Relies on m_existMyRec from the preceding CheckDataLine call for the same row. Both
            ' writes pass False as the second argument, and their outcome stays inside
            ' Import_Toksk's open transaction.
            If m_existMyRec = False Then        'My表レコード無 I/N処理
                If m_clsToksk.FncInsert(PI_Struct, False, PO_ErrMsg) < C_NORMAL Then
                    Exit Try
                End If

                ' Counted only after a successful insert; an update is counted separately below.
                m_insCnt += 1

            Else                                'My表レコード有 U/P処理
                If m_clsToksk.FncUpdate(PI_Struct, False, PO_ErrMsg) < C_NORMAL Then
                    Exit Try
                End If

                m_updCnt += 1
            End If
            wrk_iRtn = C_NORMAL

        Catch objExcept As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace
            Dim objStack As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)

            PO_ErrMsg = objExcept.Message & vbCrLf & vbCrLf _
                        & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                        & objStack.GetMethod.Name

        End Try

        Return wrk_iRtn
    End Function

    ''' <summary>
    ''' アイテムリスト（ヘッダ）に項目名をセットする
    ''' </summary>
    ''' <param name="PO_ListView"></param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    Public Function SetListTokskItem(ByRef PO_ListView As ListView, _
                                ByRef PO_ErrMsg As String) As Integer
        ' Fills the ListView with one item per importable column. Items are filtered by accounting
        ' software and the FB option, and each item's Tag holds its MyId ordinal.
        Dim wrk_iRtn As Integer = C_ERROR

        Try
            PO_ErrMsg = ""

            ' The list is passed ByRef, but only its Items are changed. A missing ListView is
            ' reported instead of throwing.
            If PO_ListView Is Nothing Then
                PO_ErrMsg = "システムエラーです。インポート項目の設定先がNothingです"
                Exit Try
            End If

            ' Clearing first makes repeated calls rebuild the list instead of appending
            ' duplicates.
            PO_ListView.Items.Clear()

            Dim iRow As Integer
            Dim wrkItem As ListViewItem

            ' Walks every MyId ordinal before ListEnd, so a new enum member needs a matching Case
            ' to appear in the list.
            For iRow = 0 To MyId.ListEnd - 1

                wrkItem = New ListViewItem
                ' TOKSK_CD has no Case, so its item keeps empty Text and is not added by the check
                ' at the end of the loop.
                Select Case iRow
                    Case MyId.TOKSK_KM
                        wrkItem.Text = "得意先カナ名"
                        wrkItem.ToolTipText = vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"
                    Case MyId.TOKSK_NM1
                        wrkItem.Text = "得意先名１"
                        wrkItem.ToolTipText = vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"
                    Case MyId.TOKSK_NM2
                        wrkItem.Text = "得意先名２"
                        wrkItem.ToolTipText = vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"
                    Case MyId.KEISYO_NM
                        wrkItem.Text = "敬称"
                        wrkItem.ToolTipText = vbCrLf & CStr(4) & " ﾊﾞｲﾄまで"
                    Case MyId.TOKSK_RM
                        wrkItem.Text = "得意先略名"
                        wrkItem.ToolTipText = vbCrLf & CStr(20) & " ﾊﾞｲﾄまで"

                    Case MyId.YAYOI_HJO
                        ' Continue For skips both the Tag assignment and the Add.
                        ' Accounting-software-specific columns appear only for the matching
                        ' software setting.
                        If gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Yayoi Then Continue For               '経理ソフト別表示チェック
                        wrkItem.Text = "弥生補助"
                        wrkItem.ToolTipText = vbCrLf & CStr(24) & " ﾊﾞｲﾄまで"

                    Case MyId.BUGYO_TORISK
                        If gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Bugyo_i Then Continue For               '経理ソフト別表示チェック '20130724 変更
                        wrkItem.Text = "奉行取引先"
                        wrkItem.ToolTipText = vbCrLf & "半角文字のみ"
                        wrkItem.ToolTipText += vbCrLf & CStr(13) & " ﾊﾞｲﾄまで"

                    Case MyId.DAIJIN_HJO            '大臣補助
                        If gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Daijin Then Continue For               '経理ソフト別表示チェック '20130724 変更
                        wrkItem.Text = "大臣補助"
                        wrkItem.ToolTipText = vbCrLf & "半角文字のみ"
                        wrkItem.ToolTipText += vbCrLf & CStr(4) & " ﾊﾞｲﾄまで"

                    Case MyId.TIKU_CD
                        wrkItem.Text = "地区コード"
                        ' ToolTipText starts empty on a new ListViewItem, so += here gives the
                        ' same result as = elsewhere: a leading line break followed by the hint.
                        wrkItem.ToolTipText += vbCrLf & "地区マスタに登録済みのコードを指定"
                    Case MyId.POST_NO
                        wrkItem.Text = "郵便番号"
                        wrkItem.ToolTipText += vbCrLf & CStr(8) & " ﾊﾞｲﾄまで"
                    Case MyId.ADR1
                        wrkItem.Text = "住所１"
                        wrkItem.ToolTipText += vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"
                    Case MyId.ADR2
                        wrkItem.Text = "住所２"
                        wrkItem.ToolTipText += vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"
                    Case MyId.TELNO
                        wrkItem.Text = "電話番号"
                        wrkItem.ToolTipText += vbCrLf & CStr(20) & " ﾊﾞｲﾄまで"
                    Case MyId.FAXNO
                        wrkItem.Text = "ＦＡＸ番号"
                        wrkItem.ToolTipText += vbCrLf & CStr(20) & " ﾊﾞｲﾄまで"
                    Case MyId.MAIL
                        wrkItem.Text = "メールアドレス"
                        wrkItem.ToolTipText += vbCrLf & CStr(50) & " ﾊﾞｲﾄまで"
                    Case MyId.URL
                        wrkItem.Text = "URL"
                        wrkItem.ToolTipText += vbCrLf & CStr(50) & " ﾊﾞｲﾄまで"
                    Case MyId.GOTANTOU
                        wrkItem.Text = "ご担当者"
                        wrkItem.ToolTipText += vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"

                    Case MyId.SIME_TYPE
                        wrkItem.Text = "締切形式"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":月締め　" _
                                                & CStr(1) & ":週締め　" _
                                                & CStr(2) & ":都度請求"
                    Case MyId.KAISYU_CD_TUDO
                        wrkItem.Text = "回収方法都度請求用"
                        wrkItem.ToolTipText += vbCrLf & "回収・決済方法マスタに登録済みのコードを指定"

                    Case MyId.SIME_YMD1
                        wrkItem.Text = "締日1"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & "月締めの場合1～27または99（末日）、週締めの場合、91～97、都度の場合は0"

                    Case MyId.KAISYU_CD1
                        wrkItem.Text = "回収方法コード1"
                        wrkItem.ToolTipText += vbCrLf & "回収・決済方法マスタに登録済みのコードを指定"

                    Case MyId.SIME_YMD2
                        wrkItem.Text = "締日2"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & "月締めの場合1～27または99（末日）、週締めの場合、91～97、都度の場合は0"

                    Case MyId.KAISYU_CD2
                        wrkItem.Text = "回収方法コード2"
                        wrkItem.ToolTipText += vbCrLf & "回収・決済方法マスタに登録済みのコードを指定"

                    Case MyId.SIME_YMD3
                        wrkItem.Text = "締日3"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & "月締めの場合1～27または99（末日）、週締めの場合、91～97、都度の場合は0"

                    Case MyId.KAISYU_CD3
                        wrkItem.Text = "回収方法コード3"
                        wrkItem.ToolTipText += vbCrLf & "回収・決済方法マスタに登録済みのコードを指定"

                    Case MyId.CHUKET_MD
                        wrkItem.Text = "中間決算月日"
                        wrkItem.ToolTipText += vbCrLf & "数字4桁　mmdd形式　で指定"

                    Case MyId.CHUKET_KAISYU_CD
                        wrkItem.Text = "中間決算　回収方法コード"
                        wrkItem.ToolTipText += vbCrLf & "回収・決済方法マスタに登録済みのコードを指定"

                    Case MyId.HONKET_MD
                        wrkItem.Text = "本決算月日"
                        wrkItem.ToolTipText += vbCrLf & "数字4桁　mmdd形式　で指定"

                    Case MyId.HONKET_KAISYU_CD
                        wrkItem.Text = "本決算　回収方法コード"
                        wrkItem.ToolTipText += vbCrLf & "回収・決済方法マスタに登録済みのコードを指定"

                    Case MyId.TESUURYO_FL
                        wrkItem.Text = "手数料負担区分"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":当方　" _
                                                & CStr(1) & ":先方"
                    Case MyId.TEGATA_SITE
                        wrkItem.Text = "手形サイト"
                        wrkItem.ToolTipText += vbCrLf & "数値を指定"
                        wrkItem.ToolTipText += vbCrLf & "0～999"

                    Case MyId.NHN_PRN_FL
                        wrkItem.Text = "納品書種類"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":不要　" _
                                                & CStr(1) & ":売上伝票タイプ　" _
                                                & CStr(2) & ":請求書タイプ"
                    Case MyId.SOKUDEN_FL
                        wrkItem.Text = "即時発行区分"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":伝票機能による　" _
                                                & CStr(1) & ":即伝発行"
                    Case MyId.SEK_PRN_FL
                        wrkItem.Text = "請求書種類"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & "=不要　" _
                                                & CStr(1) & ":標準"

                    Case MyId.TOKSK_SYUBETU
                        wrkItem.Text = "得意先種別"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":通常得意先　" _
                                                & CStr(1) & ":自社"
                    Case MyId.TOKSK_KBN1, MyId.TOKSK_KBN2, MyId.TOKSK_KBN3, MyId.TOKSK_KBN4, MyId.TOKSK_KBN5
                        ' The number in the label comes from the enum offset. TOKSK_KBN3 gives 3
                        ' because it is the third member counting from TOKSK_KBN1. The five
                        ' members must stay consecutive.
                        wrkItem.Text = "得意先区分" & CStr(iRow - MyId.TOKSK_KBN1 + 1)
                        wrkItem.ToolTipText += vbCrLf & "半角1文字のみ"

                    Case MyId.KNG_HSU_FL
                        wrkItem.Text = "金額端数区分"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":切捨 " _
                                                & CStr(1) & ":切上 " _
                                                & CStr(2) & ":四捨五入"
                    Case MyId.JIGYOU_CD
                        wrkItem.Text = "事業所コード"
                        wrkItem.ToolTipText += vbCrLf & "事業所マスタに登録済みのコードを指定"

                    Case MyId.EIG_TNT_CD
                        wrkItem.Text = "営業担当コード"
                        wrkItem.ToolTipText += vbCrLf & "担当者マスタに登録済みのコードを指定"

                    Case MyId.TOKSK_BNR_CD1, MyId.TOKSK_BNR_CD2, MyId.TOKSK_BNR_CD3, MyId.TOKSK_BNR_CD4, MyId.TOKSK_BNR_CD5
                        ' Same offset rule as the class fields: TOKSK_BNR_CD4 yields "4" in both
                        ' the label and the master name of the hint.
                        wrkItem.Text = "得意先分類コード" & CStr(iRow - MyId.TOKSK_BNR_CD1 + 1)
                        wrkItem.ToolTipText += vbCrLf & "得意先分類マスタ" & CStr(iRow - MyId.TOKSK_BNR_CD1 + 1) & "に登録済みのコードを指定"

                    Case MyId.SEQSK_CD
                        wrkItem.Text = "請求先コード"
                        wrkItem.ToolTipText += vbCrLf & "自得意先コードまたは登録済みの請求先コードを指定"

                    Case MyId.NYUKIN_GRP_KBN
                        wrkItem.Text = "入金グループ"
                        wrkItem.ToolTipText = vbCrLf & CStr(10) & " ﾊﾞｲﾄまで"

                    Case MyId.TKA_SYURUI
                        wrkItem.Text = "単価種類"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":標準売上単価　" _
                                                & CStr(1) & "～" & CStr(4) & ":売上単価1～4"
                    Case MyId.TKA_KAKE_RATE
                        wrkItem.Text = "単価掛率"
                        wrkItem.ToolTipText += vbCrLf & "数値を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & "～" & CStr(255)

                    Case MyId.TAX_PROC_FL
                        wrkItem.Text = "税処理区分"
                        wrkItem.ToolTipText += vbCrLf & "数値を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":請求時外税　" _
                                                & CStr(1) & ":伝票毎外税　" _
                                                & CStr(2) & ":伝票毎内税　" _
                                                & CStr(3) & ":伝票明細毎外税　" _
                                                & CStr(9) & ":税計算なし"

                    Case MyId.TAX_HSU_FL
                        wrkItem.Text = "税端数区分"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":切捨 " _
                                                & CStr(1) & ":切上 " _
                                                & CStr(2) & ":四捨五入"

                    Case MyId.KOZA_CD
                        wrkItem.Text = "口座コード"
                        wrkItem.ToolTipText += vbCrLf & "口座マスタに登録済みのコードを指定"

                    Case MyId.SOUSAI_SIRSK_CD
                        wrkItem.Text = "相殺仕入先コード"
                        wrkItem.ToolTipText += vbCrLf & "仕入先マスタに登録済みのコードを指定"

                    Case MyId.IRAININ_NM   '全銀
                        ' With gunyFB_HIKI_NYUKIN_OPTION = 0, the payer name and every FB
                        ' auto-debit column are left out.
                        If gunyFB_HIKI_NYUKIN_OPTION = 0 Then Continue For   'FB引落入金オプションなしは非表示
                        wrkItem.Text = "振込依頼人名"
                        wrkItem.ToolTipText += vbCrLf & "振込依頼人名のカナを指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(48) & " ﾊﾞｲﾄまで"

                    Case MyId.JIDO_HIKI_YOUHI   '全銀
                        If gunyFB_HIKI_NYUKIN_OPTION = 0 Then Continue For
                        wrkItem.Text = "FB振替依頼"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":しない " _
                                                & CStr(1) & ":する"

                    Case MyId.JIDO_HIKI_KOZA_FL   '全銀
                        If gunyFB_HIKI_NYUKIN_OPTION = 0 Then Continue For
                        wrkItem.Text = "引落口座指定"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":取引口座を使用 " _
                                                & CStr(1) & ":得意先で設定"

                    Case MyId.JIDO_BANK_CD   '全銀
                        If gunyFB_HIKI_NYUKIN_OPTION = 0 Then Continue For
                        wrkItem.Text = "引落銀行コード"
                        wrkItem.ToolTipText += vbCrLf & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                        wrkItem.ToolTipText += vbCrLf & ""
                        wrkItem.ToolTipText += vbCrLf & "銀行コード（半角数字 " & CStr(4) & " 桁）を指定"

                    Case MyId.JIDO_BANK_NM   '全銀
                        If gunyFB_HIKI_NYUKIN_OPTION = 0 Then Continue For
                        wrkItem.Text = "引落銀行名"
                        wrkItem.ToolTipText += vbCrLf & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                        wrkItem.ToolTipText += vbCrLf & ""
                        wrkItem.ToolTipText += vbCrLf & "銀行名（半角カナ " & CStr(15) & " 桁まで）を指定"

                    Case MyId.JIDO_SITEN_CD   '全銀
                        If gunyFB_HIKI_NYUKIN_OPTION = 0 Then Continue For
                        wrkItem.Text = "引落支店コード"
                        wrkItem.ToolTipText += vbCrLf & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                        wrkItem.ToolTipText += vbCrLf & ""
                        wrkItem.ToolTipText += vbCrLf & "支店コード（半角数字 " & CStr(3) & " 桁）を指定"

                    Case MyId.JIDO_SITEN_NM   '全銀
                        If gunyFB_HIKI_NYUKIN_OPTION = 0 Then Continue For
                        wrkItem.Text = "引落支店名"
                        wrkItem.ToolTipText += vbCrLf & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                        wrkItem.ToolTipText += vbCrLf & ""
                        wrkItem.ToolTipText += vbCrLf & "支店名（半角カナ " & CStr(15) & " 桁まで）を指定"

                    Case MyId.JIDO_KOZA_SYU   '全銀
                        If gunyFB_HIKI_NYUKIN_OPTION = 0 Then Continue For
                        wrkItem.Text = "引落口座種別"
                        wrkItem.ToolTipText += vbCrLf & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                        wrkItem.ToolTipText += vbCrLf & ""
                        wrkItem.ToolTipText += vbCrLf & CStr(1) & ":普通、" & CStr(2) & ":当座"

                    Case MyId.JIDO_KOZA_NO   '全銀
                        If gunyFB_HIKI_NYUKIN_OPTION = 0 Then Continue For
                        wrkItem.Text = "引落口座番号"
                        wrkItem.ToolTipText += vbCrLf & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                        wrkItem.ToolTipText += vbCrLf & ""
                        wrkItem.ToolTipText += vbCrLf & "口座番号（半角数字 " & CStr(7) & " 桁）を指定"

                    Case MyId.JIDO_MEIGI   '全銀
                        If gunyFB_HIKI_NYUKIN_OPTION = 0 Then Continue For
                        wrkItem.Text = "引落口座名義"
                        wrkItem.ToolTipText += vbCrLf & "振替依頼する、かつ、引落口座指定が「得意先で設定」の場合は指定必須"
                        wrkItem.ToolTipText += vbCrLf & ""
                        wrkItem.ToolTipText += vbCrLf & "口座名義（半角カナ " & CStr(30) & " 桁まで）を指定"

                    Case MyId.YSN_T_DAY
                        wrkItem.Text = "与信常備終了日"
                        wrkItem.ToolTipText += vbCrLf & "日付を指定　yyyymmdd形式"
                    Case MyId.YSN_T_GAK
                        wrkItem.Text = "与信常備限度額"
                        wrkItem.ToolTipText += vbCrLf & "数値を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & "～ " & CStr(999999999999)
                    Case MyId.YSN_R_DAY
                        wrkItem.Text = "与信臨時終了日"
                        wrkItem.ToolTipText += vbCrLf & "日付を指定　yyyymmdd形式"
                    Case MyId.YSN_R_GAK
                        wrkItem.Text = "与信臨時限度額"
                        wrkItem.ToolTipText += vbCrLf & "数値を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & "～ " & CStr(999999999999)
                    Case MyId.BIKOU
                        wrkItem.Text = "備考"
                        wrkItem.ToolTipText += vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"
                    Case MyId.BIKOU2
                        wrkItem.Text = "備考2"
                        wrkItem.ToolTipText += vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"
                    Case MyId.BIKOU3
                        wrkItem.Text = "備考3"
                        wrkItem.ToolTipText += vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"

                    Case MyId.SIYO_KBN
                        wrkItem.Text = "使用区分"
                        wrkItem.ToolTipText += vbCrLf & "数字を指定"
                        wrkItem.ToolTipText += vbCrLf & CStr(0) & ":使用しない　" _
                                                & CStr(1) & ":使用する　" _
                                                & CStr(2) & ":売上停止"
                End Select
                ' Tag keeps the MyId ordinal, so the list can be mapped back to the values that
                ' CheckDataLine compares with m_arrID.
                wrkItem.Tag = iRow

                ' Filters out ordinals without a Case, which have empty Text, so only named
                ' columns are offered.
                If wrkItem.Text.Trim <> "" Then
                    PO_ListView.Items.Add(wrkItem)
                End If

            Next
            wrk_iRtn = C_NORMAL

        Catch objExcept As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace
            Dim objStack As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)

            PO_ErrMsg = objExcept.Message & vbCrLf & vbCrLf _
                        & objStack.GetMethod.ReflectedType.ToString & vbCrLf _
                        & objStack.GetMethod.Name

        End Try

        Return wrk_iRtn

    End Function

End Module

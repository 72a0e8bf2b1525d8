''' <summary>
''' Supplier master import: reads the file, checks every line against the configured columns and
''' master data, and writes all rows in one transaction. Shared state in this module is reset per
''' run or per line, not per call of the helpers.
''' </summary>
Module MDL_F01_Sirsk

    ''' <summary>
    ''' Created once per run in GetMasterList_NeedAlways. CheckDataLine uses it to lock and read the
    ''' stored record and to run the sub-code in-use checks. Import_Sirsk uses it for the
    ''' pre-registration check, and Kousin uses it for insert and update. Each run replaces the
    ''' instance, so no accessor from an earlier run is reused.
    ''' </summary>
    Private m_clsSirsk As CLS_M42_Sirsk
    ''' <summary>
    ''' The Jigyou, Koza, Tiku and Toksk accessors are created only in GetOtherMaster, and only when
    ''' their column is in m_arrID. The Kaisyu, Tanto and SirskBnr accessors are created on every
    ''' run in GetMasterList_NeedAlways.
    ''' </summary>
    Private m_clsJigyou As CLS_M20_Jigyou
    Private m_clsKaisyu As CLS_M23_Kaisyu
    Private m_clsKoza As CLS_M24_Koza
    Private m_clsTiku As CLS_M27_Tiku
    Private m_clsTanto As CLS_M29_Tanto
    Private m_clsToksk As CLS_M32_Toksk
    Private m_clsSirskBnr As CLS_M41_SirskBnr

    ''' <summary>
    ''' Says whether the code on the current line already exists. The SIRSK_CD case of CheckDataLine
    ''' sets it from the lock result. Later in the same line it is read twice: at the end of
    ''' CheckDataLine to choose which dates to set, and by Kousin to choose insert or update.
    ''' </summary>
    Private m_existMyRec As Boolean
    ''' <summary>
    ''' True when SIRSK_RM is an import column. The short name is then never filled from name 1.
    ''' GetOtherMaster sets it once per run.
    ''' </summary>
    Private m_existIdRm As Boolean
    ''' <summary>
    ''' True when YAYOI_HJO is an import column. The Yayoi sub-code is then never filled from name
    ''' 1, and the imported value goes through the in-use check instead.
    ''' </summary>
    Private m_existIdYayoiHjo As Boolean
    ''' <summary>
    ''' Business-office codes for the JIGYOU_CD lookup. These lists start empty at module load and
    ''' are filled by the accessor Get calls. A list whose column is not imported is never read,
    ''' because its case in CheckDataLine is never reached.
    ''' </summary>
    Private m_lstJigyou As New List(Of CLS_M20_Jigyou.gtypJigyou)
    ''' <summary>
    ''' Payment method codes. They supply the default code and serve the KAISYU_CD_TUDO and
    ''' KAISYU_CD1 to KAISYU_CD3 lookups.
    ''' </summary>
    Private m_lstKaisyu As New List(Of CLS_M23_Kaisyu.gtypKaisyu)
    Private m_lstKoza As New List(Of CLS_M24_Koza.gtypKoza)
    ''' <summary>
    ''' District codes for the TIKU_CD lookup, held in the shared category structure type.
    ''' </summary>
    Private m_lstTiku As New List(Of MstDef.gtypBnr)
    ''' <summary>
    ''' Staff codes checked by the EIG_TNT_CD case.
    ''' </summary>
    Private m_lstTanto As New List(Of CLS_M29_Tanto.gtypTanto)
    ''' <summary>
    ''' One list per supplier category group. The lists are filled with groups "1" to "5" in that
    ''' order and matched one to one with SIRSK_BNR_CD1 to SIRSK_BNR_CD5.
    ''' </summary>
    Private m_lstSirskBnr1 As New List(Of MstDef.gtypBnr)
    Private m_lstSirskBnr2 As New List(Of MstDef.gtypBnr)
    Private m_lstSirskBnr3 As New List(Of MstDef.gtypBnr)
    Private m_lstSirskBnr4 As New List(Of MstDef.gtypBnr)
    Private m_lstSirskBnr5 As New List(Of MstDef.gtypBnr)
    ''' <summary>
    ''' Customer codes for the SOUSAI_TOKSK_CD lookup.
    ''' </summary>
    Private m_lstToksk As New List(Of CLS_M32_Toksk.gtypToksk)
    ''' <summary>
    ''' Chosen at the end of GetMasterList_NeedAlways. It is copied into the three payment method
    ''' codes at the start of every line, before any column is read.
    ''' </summary>
    Private m_defaultKaisyuCd As String = ""

    ''' <summary>
    ''' Column ids kept in m_arrID and in each list item's Tag. The numeric values are the contract
    ''' between the list and the import, so reordering or inserting members changes which column an
    ''' id means. KBN1-5 and BNR_CD1-5 must stay contiguous for the label numbering, and ListEnd
    ''' must stay last.
    ''' </summary>
    Private Enum MyId As Integer
        ''' <summary>
        ''' Zero fixes the base, and each later member is one more than the one before. So TIKU_CD
        ''' is 9, SIRSK_KBN1 is 30, SIRSK_BNR_CD1 is 38 and FB_FURI_HOU_FL is 67.
        ''' </summary>
        SIRSK_CD = 0
        SIRSK_KM
        SIRSK_NM1
        SIRSK_NM2
        KEISYO_NM
        SIRSK_RM
        YAYOI_HJO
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
        GENKAKE_FL
        TESUURYO_FL
        TEGATA_SITE
        SIRSK_SYUBETU
        SIRSK_KBN1
        SIRSK_KBN2
        SIRSK_KBN3
        SIRSK_KBN4
        SIRSK_KBN5
        KNG_HSU_FL
        JIGYOU_CD
        EIG_TNT_CD
        SIRSK_BNR_CD1
        SIRSK_BNR_CD2
        SIRSK_BNR_CD3
        SIRSK_BNR_CD4
        SIRSK_BNR_CD5
        SIHSK_CD
        TKA_SYURUI
        TKA_KAKE_RATE
        TAX_PROC_FL
        TAX_HSU_FL
        KOZA_CD
        SOUSAI_TOKSK_CD
        BIKOU
        BIKOU2
        BIKOU3
        SIYO_KBN
        FB_FL
        FB_BANK_CD
        FB_BANK_NM
        FB_BANK_KN
        FB_SITEN_CD
        FB_SITEN_NM
        FB_SITEN_KN
        FB_KOZA_NO
        FB_KOZA_SYU
        FB_KOZA_KN
        FB_TAKO_FL
        FB_TESURYO_FL
        FB_TESURYO
        FB_FURI_HOU_FL
        ''' <summary>
        ''' ListEnd is 68, one past the last column id. SetListSirskItem loops from 0 to 67 with it.
        ''' </summary>
        ListEnd
    End Enum
    ''' <summary>
    ''' Returns 0 on success, -100 when the user declines an in-use prompt, and -255 otherwise, with
    ''' the reason in PO_ErrMsg. Every error message after the header is prefixed with its file line
    ''' number, except the -100 case.
    ''' </summary>
    Public Function Import_Sirsk(PI_FilePath As String, PI_IdLineNo As Integer, ByRef PO_ErrMsg As String) As Integer

        ' Holds each helper's result, where 0 means success for all of them.
        Dim wkInt As Integer
        Dim ret As Integer = -255
        ' True only between a successful BeginTrans and the Commit. The Finally block therefore
        ' rolls back only a transaction that is really open.
        Dim TraFlg As Boolean = False

        Try

            PO_ErrMsg = ""

            ' The insert and update counters start from zero on each run, and Kousin raises them.
            m_insCnt = 0
            m_updCnt = 0

            ' In Visual Basic, comparing Nothing with "" gives True, so a Nothing path is caught
            ' here as well as an empty one.
            If PI_FilePath = "" Then
                PO_ErrMsg = "仕入先マスタインポートのファイルパスが指定されていません"
                Exit Try
            End If

            m_frmSyori.SetBarValue(1, 0, 0)

            'ファイルのデータを１行ずつ配列に格納
            Dim sr() As String = System.IO.File.ReadAllLines(PI_FilePath, System.Text.Encoding.GetEncoding(932))
            m_frmSyori.CountUp(0)
            ' DoEvents lets the processing form handle a Cancel click before the flag is read.
            Application.DoEvents()
            ' A cancel here exits before any master is loaded or any transaction is begun, so
            ' there is nothing to roll back.
            If m_frmSyori.CancelClicked Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '常に必要なマスタリスト取得
            wkInt = GetMasterList_NeedAlways(PO_ErrMsg)
            If wkInt <> 0 Then
                Exit Try
            End If

            '他のマスタリスト取得
            wkInt = GetOtherMaster(PO_ErrMsg)
            If wkInt <> 0 Then
                Exit Try
            End If

            ' The progress bar is reset to the number of file lines before the per-line loop.
            m_frmSyori.SetBarValue(sr.Length, 0, 0)

            'インポート処理
            If gcnnMain.BeginTrans <> 0 Then
                PO_ErrMsg = "トランザクションの開始に失敗しました。"
                Exit Try
            End If
            TraFlg = True

            ' ii is a zero-based index into sr, and the first PI_IdLineNo lines are skipped. With
            ' PI_IdLineNo = 1 the first line is skipped, and the first data line is reported as
            ' the second. When PI_IdLineNo is at or past sr.Length, the loop does not run and an
            ' empty transaction is committed with ret = 0.
            For ii = PI_IdLineNo To sr.Length - 1

                'データ１行をプロパティに分割
                Dim MyVal As New CLS_M42_Sirsk.gtypSirsk
                ' ii is passed so the in-use prompts inside CheckDataLine can show the same
                ' one-based line number used in the messages here.
                wkInt = CheckDataLine(ii, sr(ii), MyVal, PO_ErrMsg)
                If wkInt <> 0 Then
                    ' A result of -100 means the user answered No to an "already in use" prompt.
                    ' PO_ErrMsg is empty then, so no line-number prefix is added.
                    If wkInt <> -100 Then
                        ' ii + 1 turns the array index into the file line number. For example, an
                        ' error in sr(4) is reported for the fifth line of the file.
                        PO_ErrMsg = CStr(ii + 1) & "行目" & Chr(13) & Chr(10) & PO_ErrMsg
                    End If
                    Exit Try
                End If

                Dim lstMstErrCheck As List(Of MstDef.gtypMstErrCheck)
                ' Each message from the pre-registration check is added as its own bullet under
                ' the line number.
                lstMstErrCheck = m_clsSirsk.FncErrCheck(MyVal, PO_ErrMsg)
                If lstMstErrCheck.Count <> 0 Then
                    ' The text FncErrCheck put in PO_ErrMsg is replaced. Only the list items are
                    ' shown, one per bullet line.
                    PO_ErrMsg = CStr(ii + 1) & "行目" & Chr(13) & Chr(10) & "登録前チェックでエラー"
                    For ie = 0 To lstMstErrCheck.Count - 1
                        PO_ErrMsg = PO_ErrMsg & Chr(13) & Chr(10) & "・" & lstMstErrCheck(ie).ErrMsg
                    Next
                    Exit Try
                End If

                ' The row is written inside the open transaction. It becomes permanent only at the
                ' Commit after the last line.
                wkInt = Kousin(MyVal, PO_ErrMsg)
                If wkInt <> 0 Then
                    PO_ErrMsg = CStr(ii + 1) & "行目" & Chr(13) & Chr(10) & PO_ErrMsg
                    Exit Try
                End If

                m_frmSyori.CountUp(3)
                Application.DoEvents()
                ' A cancel between lines leaves through Exit Try with ret still -255. The Finally
                ' block then rolls back every row written before the cancel.
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Try
                End If

            Next

            ' Commit is reached only when every line from PI_IdLineNo on has passed CheckDataLine,
            ' FncErrCheck and Kousin.
            gcnnMain.Commit()
            ' Cleared right after Commit so the Finally block cannot roll back a committed
            ' transaction.
            TraFlg = False

            ' This is the only place ret becomes 0; every other exit from this method leaves it at
            ' -255. That includes the declined-prompt case, which differs only by its empty
            ' message.
            ret = 0

        Catch ex As Exception
            ' Frame 0 of a stack trace built here is this method, not the throwing one. The
            ' message therefore names the catching method.
            Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            ' The message is the exception text, a blank line, the declaring type and the method
            ' name. No line number is added, because the exception may come from the file read, a
            ' master load or Commit rather than from one line.
            PO_ErrMsg = ex.Message & Chr(13) & Chr(10) & Chr(13) & Chr(10) & sf.GetMethod().ReflectedType.ToString & Chr(13) & Chr(10) & sf.GetMethod().Name
        Finally
            ' Any Exit Try after BeginTrans leaves ret non-zero, so a bad line, a declined prompt,
            ' a cancel or an exception rolls back every row written so far. The import is all or
            ' nothing.
            If ret <> 0 And TraFlg = True Then
                ' This also runs when Commit itself throws: TraFlg is still True and ret is still
                ' -255, so the open transaction is rolled back.
                gcnnMain.RollBack()
                TraFlg = False
            End If
        End Try

        ' -255 with PO_ErrMsg set means an error. -255 with an empty PO_ErrMsg means the user
        ' declined an in-use prompt.
        Return (ret)

    End Function

    ''' <summary>
    ''' Loads the masters every line may use: supplier access, payment methods, staff, and supplier
    ''' categories 1 to 5. It also picks the default payment method code.
    ''' </summary>
    Private Function GetMasterList_NeedAlways(ByRef PO_ErrMsg As String) As Integer

        ' Stays -255 until every master has loaded. A cancel or a load failure returns it with the
        ' reason in PO_ErrMsg.
        Dim ret As Integer = -255
        Dim wkInt As Integer

        Try
            PO_ErrMsg = ""

            ' Resets the progress bar for this loading phase. Each CountUp(1) below advances it
            ' after a group of masters.
            m_frmSyori.SetBarValue(3, 0, 0)
            ' Built on gcnnMain, the same connection Import_Sirsk later begins the transaction on.
            m_clsSirsk = New CLS_M42_Sirsk(gcnnMain)

            m_frmSyori.CountUp(1)
            Application.DoEvents()
            If m_frmSyori.CancelClicked Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            m_clsKaisyu = New CLS_M23_Kaisyu(gcnnMain)
            ' A negative result is a load error. The accessor has already put its text in
            ' PO_ErrMsg, so this method only leaves.
            wkInt = m_clsKaisyu.GetKaisyu(m_lstKaisyu, PO_ErrMsg, "", 0D)
            If wkInt < 0 Then
                Exit Try
            End If
            ' A result of 15 is treated as no entries, as the message says. Stopping here keeps
            ' m_lstKaisyu(0) below from being read on an empty list.
            If wkInt = 15 Then
                PO_ErrMsg = "回収方法が１つも登録されていないので仕入先登録はできません"
                Exit Try
            End If

            m_frmSyori.CountUp(1)
            Application.DoEvents()
            If m_frmSyori.CancelClicked Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            m_clsTanto = New CLS_M29_Tanto(gcnnMain)
            ' Same pattern as the payment methods: a negative result is an error whose message is
            ' already set, and 15 is handled just below.
            wkInt = m_clsTanto.GetTanto(m_lstTanto, PO_ErrMsg)
            If wkInt < 0 Then
                Exit Try
            End If
            ' A result of 15 is treated as no staff registered, and the import cannot continue.
            If wkInt = 15 Then
                PO_ErrMsg = "担当者が１つも登録されていないので仕入先登録はできません"
                Exit Try
            End If

            m_frmSyori.CountUp(1)
            Application.DoEvents()
            If m_frmSyori.CancelClicked Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            m_clsSirskBnr = New CLS_M41_SirskBnr(gcnnMain)
            ' All five category groups are loaded whether or not their columns are imported. A
            ' negative result for any group stops the load.
            For ii = 1 To 5
                ' The Select picks the list for group ii, so group "3" fills m_lstSirskBnr3. A
                ' result of 15 is not tested here, so an empty category group does not stop the
                ' import.
                Select Case ii
                    Case 1
                        wkInt = m_clsSirskBnr.GetSirskBnr("1", m_lstSirskBnr1, PO_ErrMsg)
                    Case 2
                        wkInt = m_clsSirskBnr.GetSirskBnr("2", m_lstSirskBnr2, PO_ErrMsg)
                    Case 3
                        wkInt = m_clsSirskBnr.GetSirskBnr("3", m_lstSirskBnr3, PO_ErrMsg)
                    Case 4
                        wkInt = m_clsSirskBnr.GetSirskBnr("4", m_lstSirskBnr4, PO_ErrMsg)
                    Case 5
                        wkInt = m_clsSirskBnr.GetSirskBnr("5", m_lstSirskBnr5, PO_ErrMsg)
                End Select
                ' Checked after each group, so a failure in group 2 leaves groups 3 to 5 unloaded.
                If wkInt < 0 Then
                    Exit Try
                End If
            Next

            m_frmSyori.CountUp(1)
            Application.DoEvents()
            If m_frmSyori.CancelClicked Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            ' Becomes True once the code 001 is found.
            Dim kaisyuFound = False
            ' Cleared first so a code from an earlier run is not kept when this run's list
            ' differs.
            m_defaultKaisyuCd = ""
            For ii = 0 To m_lstKaisyu.Count - 1
                ' The search looks for the entry 001. When none matches, the first entry in the
                ' list becomes the default for the three payment method columns.
                If m_lstKaisyu(ii).KAISYU_CD.Trim = "001" Then
                    m_defaultKaisyuCd = "001"
                    kaisyuFound = True
                    Exit For
                End If
            Next
            ' Example: codes "002" and " 001 " give "001" after trimming. Codes "003" and "002"
            ' give "003", the first entry as GetKaisyu returned it.
            If kaisyuFound = False Then
                m_defaultKaisyuCd = m_lstKaisyu(0).KAISYU_CD.Trim
            End If

            ret = 0

        Catch ex As Exception
            Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            ' Import_Sirsk adds no line number to failures from here, because this runs before the
            ' line loop.
            PO_ErrMsg = ex.Message & Chr(13) & Chr(10) & Chr(13) & Chr(10) & sf.GetMethod().ReflectedType.ToString & Chr(13) & Chr(10) & sf.GetMethod().Name
        Finally
        End Try

        Return (ret)

    End Function

    ''' <summary>
    ''' Loads only the masters whose column is in m_arrID, so code lookups in CheckDataLine work
    ''' against those lists. It also records whether the short-name and Yayoi columns are imported,
    ''' which decides the automatic filling from name 1.
    ''' </summary>
    Private Function GetOtherMaster(ByRef PO_ErrMsg As String) As Integer

        ' Stays -255 unless every master needed by the chosen columns has loaded.
        Dim ret As Integer = -255
        Dim wkInt As Integer

        Try
            PO_ErrMsg = ""

            'インポート項目にあるマスタのリスト取得
            m_existIdRm = False
            m_existIdYayoiHjo = False
            ' A column listed twice loads its master twice. Columns not listed leave their lists
            ' as they are.
            For ii = 0 To m_arrID.Count - 1
                ' The ids are compared as integers, hence the CInt on each enum member.
                If m_arrID(ii) = CInt(MyId.SIRSK_RM) Then
                    m_existIdRm = True
                End If
                If m_arrID(ii) = CInt(MyId.YAYOI_HJO) Then
                    m_existIdYayoiHjo = True
                End If
                ' Only four masters depend on the chosen columns. Ids without a case here need no
                ' extra master.
                Select Case m_arrID(ii)
                    Case CInt(MyId.TIKU_CD)
                        ' A new accessor per load, built on gcnnMain like the others.
                        m_clsTiku = New CLS_M27_Tiku(gcnnMain)
                        wkInt = m_clsTiku.GetTiku(m_lstTiku, PO_ErrMsg)
                        If wkInt < 0 Then
                            Exit Try
                        End If
                    Case CInt(MyId.JIGYOU_CD)
                        m_clsJigyou = New CLS_M20_Jigyou(gcnnMain)
                        wkInt = m_clsJigyou.GetJigyou(m_lstJigyou, PO_ErrMsg)
                        If wkInt < 0 Then
                            Exit Try
                        End If
                    Case CInt(MyId.KOZA_CD)
                        m_clsKoza = New CLS_M24_Koza(gcnnMain)
                        wkInt = m_clsKoza.GetKoza(m_lstKoza, PO_ErrMsg)
                        If wkInt < 0 Then
                            Exit Try
                        End If
                    Case CInt(MyId.SOUSAI_TOKSK_CD)
                        m_clsToksk = New CLS_M32_Toksk(gcnnMain)
                        wkInt = m_clsToksk.GetToksk(m_lstToksk, PO_ErrMsg)
                        If wkInt < 0 Then
                            Exit Try
                        End If
                End Select
            Next

            ret = 0

        Catch ex As Exception
            Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            ' As in GetMasterList_NeedAlways, the caller adds no line number to this message.
            PO_ErrMsg = ex.Message & Chr(13) & Chr(10) & Chr(13) & Chr(10) & sf.GetMethod().ReflectedType.ToString & Chr(13) & Chr(10) & sf.GetMethod().Name
        Finally
        End Try

        Return (ret)

    End Function

    ''' <summary>
    ''' Splits one tab-separated line into the supplier structure in m_arrID order and validates
    ''' each field. Returns 0, -100 for a declined prompt, or -255.
    ''' </summary>
    Private Function CheckDataLine(PI_LineNo As Integer,
                                   PI_Line As String,
                                   ByRef PO_Struct As CLS_M42_Sirsk.gtypSirsk,
                                   ByRef PO_ErrMsg As String) As Integer

        ' Stays -255 unless every column and the final checks pass. Only a declined in-use prompt
        ' sets -100.
        Dim ret As Integer = -255
        Dim wkInt As Integer
        Dim wkLines() As String = Nothing
        Dim wh As String
        Dim wkBool As Boolean
        ' Used only to count bytes for the half-width checks on code-like columns.
        Dim sjEncode As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        Try

            PO_ErrMsg = ""

            '構造体にセット
            PO_Struct.Initialize()
            PO_Struct.Initialize()
            ' Placeholders and defaults for a new supplier. On an existing supplier they are
            ' replaced by the stored record when SIRSK_CD is read.
            PO_Struct.NM1 = "(名称なし)"
            PO_Struct.RM = "(名称なし)"
            PO_Struct.KAISYU_CD1 = m_defaultKaisyuCd
            PO_Struct.KAISYU_CD2 = m_defaultKaisyuCd
            PO_Struct.KAISYU_CD3 = m_defaultKaisyuCd
            ' The logged-in operator becomes the default sales staff unless EIG_TNT_CD is
            ' imported.
            PO_Struct.EIG_TNT_CD = FK01.gstrInpMan
            ' No import column sets TUKA_CD, so a new supplier always gets JPY. An existing
            ' supplier gets its stored currency when the stored record replaces the structure.
            PO_Struct.TUKA_CD = "JPY"

            'データ１行をインポート項目の数に分割
            wkLines = Nothing
            ' Every tab splits, including tabs inside quotes, and two tabs in a row give an empty
            ' field. A blank line gives one empty field, so it fails the count check below
            ' whenever more than one column is configured.
            wkLines = PI_Line.Split(vbTab)
            ' Fewer fields than configured columns is an error. Extra trailing fields are ignored,
            ' since only the first m_arrID.Count fields are read.
            If wkLines.Length < m_arrID.Count Then
                PO_ErrMsg = "ファイルの項目数が足りません"
                Exit Try
            End If

            ' Field ii is read as column m_arrID(ii), so the file's column order must match the
            ' order chosen in the list.
            For ii = 0 To m_arrID.Count - 1

                ' The trimmed value is written back to wkLines, but vl is what gets checked and
                ' stored from here on.
                wkLines(ii) = wkLines(ii).Trim
                Dim vl = wkLines(ii).Trim

                ' An empty value skips the quote handling, so Substring(0, 1) is never called on
                ' an empty string.
                If vl <> "" Then
                    ' One leading and one trailing double quote are removed, so "ABC" in quotes
                    ' becomes ABC. Quotes inside the value are left as they are.
                    If vl.Substring(0, 1) = """" Then
                        vl = vl.Substring(1)
                    End If
                    ' The vl <> "" guard matters for a field holding a single quote. Removing the
                    ' leading quote empties it, and Substring(-1, 1) would then throw.
                    If vl <> "" AndAlso vl.Substring(vl.Length - 1, 1) = """" Then
                        vl = vl.Substring(0, vl.Length - 1)
                    End If
                End If

                Select Case m_arrID(ii)

                    Case CInt(MyId.SIRSK_CD)
                        ' The one-based column number ii + 1 goes into every message for this
                        ' column; for example, the third field is reported as column 3.
                        wh = "仕入先コード (" & ii + 1 & "列目) "
                        ' An empty supplier code fails the whole line, since the code is the key
                        ' for both the lookup and the write.
                        If vl = "" Then
                            PO_ErrMsg = wh & "が指定されていません"
                            Exit Try
                        End If
                        ' Under Shift_JIS a half-width character is one byte and a full-width one
                        ' is two. The byte count equals the character count only when every
                        ' character is half-width. For example, "AB1" gives 3 = 3, while a single
                        ' full-width letter gives 2 against 1.
                        If sjEncode.GetByteCount(vl) <> vl.Length Then
                            PO_ErrMsg = wh & "に全角文字が入っています     値 = " & vl
                            Exit Try
                        End If
                        ' Checked apart from the symbol list below, with its own message.
                        If vl.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wh & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & vl
                            Exit Try
                        End If
                        ' Or evaluates every IndexOf, so all symbols are tested even after one is
                        ' found. Hyphen, period, comma, plus, percent, dollar and inner spaces are
                        ' not in the list and pass.
                        If vl.IndexOf("*") >= 0 Or vl.IndexOf("/") >= 0 Or
                            vl.IndexOf("!") >= 0 Or vl.IndexOf("#") >= 0 Or
                            vl.IndexOf("&") >= 0 Or vl.IndexOf("?") >= 0 Or
                            vl.IndexOf("@") >= 0 Or
                            vl.IndexOf("(") >= 0 Or vl.IndexOf(")") >= 0 Or
                            vl.IndexOf("<") >= 0 Or vl.IndexOf(">") >= 0 Or
                            vl.IndexOf("[") >= 0 Or vl.IndexOf("]") >= 0 Or
                            vl.IndexOf("「") >= 0 Or vl.IndexOf("」") >= 0 Or
                            vl.IndexOf("{") >= 0 Or vl.IndexOf("}") >= 0 Or
                            vl.IndexOf("【") >= 0 Or vl.IndexOf("】") >= 0 Or
                            vl.IndexOf("|") >= 0 Or
                            vl.IndexOf("~") >= 0 Or vl.IndexOf("`") >= 0 Or
                            vl.IndexOf("^") >= 0 Or vl.IndexOf("_") >= 0 Or
                            vl.IndexOf("=") >= 0 Or
                            vl.IndexOf(":") >= 0 Or vl.IndexOf(";") >= 0 Then
                            PO_ErrMsg = wh & "に下記いずれかの使用禁止記号が入っています" & Chr(13) & Chr(10) &
                                        "* / ! # & ? @ " &
                                        " () <> [] 「」{} 【】| ~ ` ^ _ = : ; " & Chr(13) & Chr(10) &
                                        "値 = " & vl
                            Exit Try
                        End If
                        ' After the half-width check, characters equal bytes, so a length above 14
                        ' also means more than 14 bytes.
                        If vl.Length > 14 Then
                            PO_ErrMsg = wh & "が" & 14 & "ﾊﾞｲﾄを超えています     値 = " & vl
                            Exit Try
                        End If
                        ' Stored as read, after trimming and quote removal.
                        PO_Struct.CD = vl
                        'SIHSK_CDにデフォルト設定（一旦ですが）
                        PO_Struct.SIHSK_CD = PO_Struct.CD
                        ' m_existMyRec is reset only here, and Kousin chooses insert or update
                        ' from it. Each line therefore needs a SIRSK_CD column for that choice to
                        ' belong to the line itself.
                        m_existMyRec = False
                        '排他制御してレコード読み込み
                        wkInt = m_clsSirsk.FncLockMyRec(PO_Struct.CD, PO_ErrMsg, -1)
                        ' A return of 0 means the code already exists, and -150 means it does not.
                        ' Any other value aborts the line with the message FncLockMyRec set.
                        If wkInt = 0 Then
                            m_existMyRec = True
                            ' MstDef.defFindSiyoKbn.All is passed, so the stored record is read
                            ' whatever its usage setting.
                            wkInt = m_clsSirsk.GetOneSirsk(PO_Struct.CD, PO_ErrMsg, MstDef.defFindSiyoKbn.All)
                            ' A read error after a successful lock fails the line with the
                            ' accessor's message.
                            If wkInt < 0 Then
                                Exit Try
                            End If
                            ' Replaces the whole structure with the stored record. On an existing
                            ' supplier this drops the defaults set before the loop and any column
                            ' already read earlier on this line. Only columns after SIRSK_CD in
                            ' m_arrID are applied over the stored values, so imported values
                            ' survive only when SIRSK_CD comes first.
                            PO_Struct = m_clsSirsk.myData
                        ElseIf wkInt = -150 Then
                            ' New supplier: the defaults set before the loop stay in place.
                            m_existMyRec = False
                        Else
                            ' Any other result from FncLockMyRec leaves ret at -255 and fails the
                            ' line.
                            Exit Try
                        End If

                    Case CInt(MyId.SIRSK_KM)
                        ' Text columns like this one go through Com06_StrCut to 100 rather than
                        ' being rejected, so an over-long value still imports.
                        vl = Com06.Com06_StrCut(vl, 100, "L", False)
                        PO_Struct.KM = vl

                    Case CInt(MyId.SIRSK_NM1)
                        wh = "仕入先名１ (" & ii + 1 & "列目) "
                        ' Once NM1 is an import column it must not be blank. The placeholder name
                        ' can therefore remain only when the column is absent.
                        If vl = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & wh & "は必ず値を指定してください"
                            Exit Try
                        End If
                        vl = Com06.Com06_StrCut(vl, 100, "L", False)
                        PO_Struct.NM1 = vl
                        ' The short name is filled from name 1 only when SIRSK_RM is not an import
                        ' column and the current short name is the placeholder or blank. A stored
                        ' short name on an existing supplier is kept. It is cut to 20, so a
                        ' 30-byte name gives a 20-byte short name.
                        If m_existIdRm = False _
                            And (PO_Struct.RM.Trim = "(名称なし)" Or PO_Struct.RM.Trim = "") Then
                            PO_Struct.RM = Com06.Com06_StrCut(vl, 20, "L", False)
                        End If
                        ' The Yayoi sub-code is filled from name 1, cut to 24, only when that
                        ' column is not imported, the stored value is blank and the accounting
                        ' software is Yayoi. This path does not go through FncCheckYayoiHjo and
                        ' its in-use prompt.
                        If m_existIdYayoiHjo = False _
                            And PO_Struct.YAYOI_HJO.Trim = "" _
                            And gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi Then
                            PO_Struct.YAYOI_HJO = Com06.Com06_StrCut(vl, 24, "L", False)
                        End If

                    Case CInt(MyId.SIRSK_NM2)
                        vl = Com06.Com06_StrCut(vl, 100, "L", False)
                        PO_Struct.NM2 = vl

                    Case CInt(MyId.KEISYO_NM)
                        ' The honorific is cut to 4.
                        vl = Com06.Com06_StrCut(vl, 4, "L", False)
                        PO_Struct.KEISYO_NM = vl

                    Case CInt(MyId.SIRSK_RM)
                        wh = "仕入先略名 (" & ii + 1 & "列目) "
                        ' Required once imported, like NM1.
                        If vl = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & wh & "は必ず値を指定してください"
                            Exit Try
                        End If
                        ' Cut to 20, the same limit used when the short name is filled from NM1.
                        vl = Com06.Com06_StrCut(vl, 20, "L", False)
                        PO_Struct.RM = vl

                    Case CInt(MyId.YAYOI_HJO)
                        ' Cut to 24 before the in-use check, so the check and the prompt see the
                        ' value that will be stored.
                        vl = Com06.Com06_StrCut(vl, 24, "L", False)
                        ' Receives the code of the other supplier when the sub-code is already in
                        ' use.
                        Dim wkCd As String = ""
                        ' The in-use check runs only for Yayoi and only for a non-empty value.
                        ' Under other accounting software the value is stored unchecked.
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi And vl <> "" Then
                            ' The code passed is whatever SIRSK_CD set earlier on this line. If
                            ' SIRSK_CD comes later in m_arrID, CD still holds the value it had
                            ' after Initialize.
                            wkInt = m_clsSirsk.FncCheckYayoiHjo(PO_Struct.CD, vl, wkCd, PO_ErrMsg)
                            ' A return of -100 means another supplier already uses this sub-code,
                            ' and wkCd then holds that supplier's code. Answering No ends the
                            ' whole import with ret = -100 and an empty message.
                            If wkInt = -100 Then
                                ' Import_Sirsk adds no line number on a declined prompt, so the
                                ' prompt itself shows PI_LineNo + 1.
                                If System.Windows.Forms.MessageBox.Show(CStr(PI_LineNo + 1) & "行目" & Chr(13) & Chr(10) &
                                                                        "弥生補助「" & vl & "」は他の仕入先「" & wkCd & "」で既に使用されていますがよろしいですか？" & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                                                                        "続行する場合は「はい」をクリックしてください",
                                                                        "マスタインポート",
                                                                        System.Windows.Forms.MessageBoxButtons.YesNo,
                                                                        System.Windows.Forms.MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.No Then
                                    PO_ErrMsg = ""
                                    ret = -100
                                    Exit Try
                                End If
                            ElseIf wkInt < 0 Then
                                Exit Try
                            End If
                        End If
                        ' Reached when there is no conflict, when the software is not Yayoi, when
                        ' the value is empty, or after the user answered Yes.
                        PO_Struct.YAYOI_HJO = vl

                    Case CInt(MyId.BUGYO_TORISK)
                        wh = "奉行取引先 (" & ii + 1 & "列目) "
                        ' The half-width and quote checks run before the cut to 13, so they judge
                        ' the whole field.
                        If sjEncode.GetByteCount(vl) <> vl.Length Then
                            PO_ErrMsg = wh & "に全角文字が入っています     値 = " & vl
                            Exit Try
                        End If
                        If vl.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wh & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & vl
                            Exit Try
                        End If
                        vl = Com06.Com06_StrCut(vl, 13, "L", False)
                        ' The value is stored before the in-use check. The Yes branch can then
                        ' leave the Select with Exit Select and keep it, while No aborts with
                        ' -100.
                        PO_Struct.BUGYO_TORISK = vl
                        Dim wkCd As String = ""
                        ' Checked only under Bugyo_i. Under other software the value is stored
                        ' unchecked.
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Bugyo_i And vl <> "" Then
                            wkInt = m_clsSirsk.FncCheckBugyoTorisk(PO_Struct.CD, vl, wkCd, PO_ErrMsg)
                            If wkInt = -100 Then
                                If System.Windows.Forms.MessageBox.Show(CStr(PI_LineNo + 1) & "行目" & Chr(13) & Chr(10) &
                                                                        "奉行取引先「" & vl & "」は他の仕入先「" & wkCd & "」で既に使用されていますがよろしいですか？" & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                                                                        "続行する場合は「はい」をクリックしてください",
                                                                        "マスタインポート",
                                                                        System.Windows.Forms.MessageBoxButtons.YesNo,
                                                                        System.Windows.Forms.MessageBoxIcon.Warning) <> System.Windows.Forms.DialogResult.No Then
                                    ' Exit Select moves on to the next column; the value was
                                    ' already stored above.
                                    Exit Select
                                Else
                                    PO_ErrMsg = ""
                                    ret = -100
                                    Exit Try
                                End If
                            ElseIf wkInt < 0 Then
                                Exit Try
                            End If
                        End If

                    Case CInt(MyId.DAIJIN_HJO)
                        wh = "大臣補助 (" & ii + 1 & "列目) "
                        ' Same half-width and quote checks as BUGYO_TORISK, followed by a cut to
                        ' 4.
                        If sjEncode.GetByteCount(vl) <> vl.Length Then
                            PO_ErrMsg = wh & "に全角文字が入っています     値 = " & vl
                            Exit Try
                        End If
                        If vl.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wh & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & vl
                            Exit Try
                        End If
                        vl = Com06.Com06_StrCut(vl, 4, "L", False)
                        Dim wkCd As String = ""
                        ' The check applies only when the accounting software is Daijin and the
                        ' value is not blank. A declined prompt aborts the import the same way as
                        ' the other sub-codes.
                        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Daijin And vl <> "" Then
                            wkInt = m_clsSirsk.FncCheckDaijinHjo(PO_Struct.CD, vl, wkCd, PO_ErrMsg)
                            If wkInt = -100 Then
                                If System.Windows.Forms.MessageBox.Show(CStr(PI_LineNo + 1) & "行目" & Chr(13) & Chr(10) &
                                                                        "大臣補助「" & vl & "」は他の仕入先「" & wkCd & "」で既に使用されていますがよろしいですか？" & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                                                                        "続行する場合は「はい」をクリックしてください",
                                                                        "マスタインポート",
                                                                        System.Windows.Forms.MessageBoxButtons.YesNo,
                                                                        System.Windows.Forms.MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.No Then
                                    PO_ErrMsg = ""
                                    ret = -100
                                    Exit Try
                                End If
                            ElseIf wkInt < 0 Then
                                Exit Try
                            End If
                        End If
                        PO_Struct.DAIJIN_HJO = vl

                    Case CInt(MyId.TIKU_CD)
                        ' Example: master codes "01" and "02 " accept "02" and reject "03".
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstTiku.Count - 1
                                ' Codes are compared with the master code trimmed, and vl is
                                ' already trimmed. A blank value skips the lookup and stores
                                ' blank.
                                If m_lstTiku(jj).CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = "地区コード (" & ii + 1 & "列目) に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.TIKU_CD = vl

                    Case CInt(MyId.POST_NO)
                        ' Postal code is cut to 8, with no format check.
                        vl = Com06.Com06_StrCut(vl, 8, "L", False)
                        PO_Struct.POST_NO = vl

                    Case CInt(MyId.ADR1)
                        ' Each address line is cut to 100.
                        vl = Com06.Com06_StrCut(vl, 100, "L", False)
                        PO_Struct.ADR1 = vl

                    Case CInt(MyId.ADR2)
                        vl = Com06.Com06_StrCut(vl, 100, "L", False)
                        PO_Struct.ADR2 = vl

                    Case CInt(MyId.TELNO)
                        ' Phone and fax are cut to 20 each, with no digit check.
                        vl = Com06.Com06_StrCut(vl, 20, "L", False)
                        PO_Struct.TELNO = vl

                    Case CInt(MyId.FAXNO)
                        vl = Com06.Com06_StrCut(vl, 20, "L", False)
                        PO_Struct.FAXNO = vl

                    Case CInt(MyId.MAIL)
                        ' Mail and URL are cut to 50 each.
                        vl = Com06.Com06_StrCut(vl, 50, "L", False)
                        PO_Struct.MAIL = vl

                    Case CInt(MyId.URL)
                        vl = Com06.Com06_StrCut(vl, 50, "L", False)
                        PO_Struct.URL = vl

                    Case CInt(MyId.GOTANTOU)
                        ' Contact person is cut to 100.
                        vl = Com06.Com06_StrCut(vl, 100, "L", False)
                        PO_Struct.GOTANTOU = vl

                    Case CInt(MyId.SIME_TYPE)
                        ' Only the exact strings "0", "1" and "2" pass. An empty value is
                        ' rejected, so this column is effectively required.
                        If vl <> CStr(0) And vl <> CStr(1) And vl <> CStr(2) Then
                            PO_ErrMsg = "締切形式 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) &
                                        " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        ' The string check above guarantees that CInt succeeds here.
                        PO_Struct.SIME_TYPE = CType(CInt(vl), FKDef.genmSimeType)

                    Case CInt(MyId.KAISYU_CD_TUDO)
                        ' Blank is allowed and stored as blank. Only a non-blank code must exist
                        ' in m_lstKaisyu.
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu(jj).KAISYU_CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = "決済方法コード都度支払用 (" & ii + 1 & "列目) に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.KAISYU_CD_TUDO = vl

                    Case CInt(MyId.SIME_YMD1)
                        wh = "締日1 (" & ii + 1 & "列目) "
                        ' SIME_YMD1 is checked only for being numeric, with no range, so 91 passes
                        ' here, unlike SIME_YMD2 and SIME_YMD3. A number too large for Integer
                        ' makes CInt throw, and the line fails through the Catch block.
                        If Not IsNumeric(vl) Then
                            PO_ErrMsg = wh & "が数値ではありません     値 = " & vl
                            Exit Try
                        End If
                        ' CInt rounds decimals half to even, so 10.5 is stored as 10.
                        PO_Struct.SIME_YMD1 = CInt(vl)

                    Case CInt(MyId.KAISYU_CD1)
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu(jj).KAISYU_CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = "決済方法コード１ (" & ii + 1 & "列目) に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        ' A blank field replaces m_defaultKaisyuCd with blank. The default
                        ' survives only when this column is not imported.
                        PO_Struct.KAISYU_CD1 = vl

                    Case CInt(MyId.SIME_YMD2)
                        wh = "締日2 (" & ii + 1 & "列目) "
                        If Not IsNumeric(vl) Then
                            PO_ErrMsg = wh & "が数値ではありません     値 = " & vl
                            Exit Try
                        End If
                        ' Allowed values are 0 to 27 or exactly 99. For example, 28 and 98 are
                        ' rejected.
                        If (CInt(vl) < 0 Or CInt(vl) > 27) And CInt(vl) <> 99 Then
                            PO_ErrMsg = wh & "が範囲外です(指定可能範囲　0～27または99)     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.SIME_YMD2 = CInt(vl)

                    Case CInt(MyId.KAISYU_CD2)
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu(jj).KAISYU_CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = "決済方法コード２ (" & ii + 1 & "列目) に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.KAISYU_CD2 = vl

                    Case CInt(MyId.SIME_YMD3)
                        wh = "締日3 (" & ii + 1 & "列目) "
                        If Not IsNumeric(vl) Then
                            PO_ErrMsg = wh & "が数値ではありません     値 = " & vl
                            Exit Try
                        End If
                        ' Same rule as SIME_YMD2: 27 and 99 pass, 28 fails.
                        If (CInt(vl) < 0 Or CInt(vl) > 27) And CInt(vl) <> 99 Then
                            PO_ErrMsg = wh & "が範囲外です(指定可能範囲　0～27または99)     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.SIME_YMD3 = CInt(vl)

                    Case CInt(MyId.KAISYU_CD3)
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstKaisyu.Count - 1
                                If m_lstKaisyu(jj).KAISYU_CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = "決済方法コード３ (" & ii + 1 & "列目) に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        ' As with KAISYU_CD1, a blank field overwrites the default.
                        PO_Struct.KAISYU_CD3 = vl

                    Case CInt(MyId.GENKAKE_FL)
                        wh = "現掛区分 (" & ii + 1 & "列目) "
                        ' Allowed values are 1, 2 and 3. Zero is rejected here, unlike most flags.
                        If vl <> CStr(1) And vl <> CStr(2) And vl <> CStr(3) Then
                            PO_ErrMsg = wh & "に " & CStr(1) & "," & CStr(2) & "," & CStr(3) & " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.GENKAKE_FL = CType(CInt(vl), FKDef.genmGenKakeFl)

                    Case CInt(MyId.TESUURYO_FL)
                        ' Only "0" or "1" is accepted, so a blank field fails.
                        If vl <> CStr(0) And vl <> CStr(1) Then
                            PO_ErrMsg = "手数料負担区分 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.TESUURYO_FL = CType(CInt(vl), FKDef.genmTesuuryoFl)

                    Case CInt(MyId.TEGATA_SITE)
                        wh = "手形サイト (" & ii + 1 & "列目) "
                        ' IsNumeric is false for an empty string, so numeric columns cannot be
                        ' left empty. Decimals such as 12.5 pass, and CInt then rounds half to
                        ' even, giving 12.
                        If Not IsNumeric(vl) Then
                            PO_ErrMsg = wh & "が数値ではありません     値 = " & vl
                            Exit Try
                        End If
                        ' The bill term must lie within 0 to 999.
                        If CInt(vl) < 0 Or CInt(vl) > 999 Then
                            PO_ErrMsg = wh & "が範囲外です(指定可能範囲　0～999)     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.TEGATA_SITE = CInt(vl)

                    Case CInt(MyId.SIRSK_SYUBETU)
                        ' Only "0" or "1" is accepted; the enum is set from the checked string.
                        If vl <> CStr(0) And vl <> CStr(1) Then
                            PO_ErrMsg = "仕入先種別 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.SIRSK_SYUBETU = CType(CInt(vl), FKDef.genmSirskSyubetu)

                    Case CInt(MyId.SIRSK_KBN1)
                        wh = "仕入先区分１  (" & ii + 1 & "列目)  "
                        ' The half-width check comes before the cut to one character. So "AB"
                        ' passes and is stored as "A", while a single full-width character fails.
                        If sjEncode.GetByteCount(vl) <> vl.Length Then
                            PO_ErrMsg = wh & "に全角文字が入っています     値 = " & vl
                            Exit Try
                        End If
                        If vl.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wh & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & vl
                            Exit Try
                        End If
                        ' Each class column keeps at most one character after the half-width and
                        ' quote checks.
                        vl = Com06.Com06_StrCut(vl, 1, "L", False)
                        PO_Struct.SIRSK_KBN1 = vl

                    ' KBN2 to KBN5 repeat the KBN1 checks; only the target field and the label
                    ' differ.
                    Case CInt(MyId.SIRSK_KBN2)
                        wh = "仕入先区分２  (" & ii + 1 & "列目)  "
                        If sjEncode.GetByteCount(vl) <> vl.Length Then
                            PO_ErrMsg = wh & "に全角文字が入っています     値 = " & vl
                            Exit Try
                        End If
                        If vl.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wh & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & vl
                            Exit Try
                        End If
                        vl = Com06.Com06_StrCut(vl, 1, "L", False)
                        PO_Struct.SIRSK_KBN2 = vl

                    Case CInt(MyId.SIRSK_KBN3)
                        wh = "仕入先区分３  (" & ii + 1 & "列目)  "
                        If sjEncode.GetByteCount(vl) <> vl.Length Then
                            PO_ErrMsg = wh & "に全角文字が入っています     値 = " & vl
                            Exit Try
                        End If
                        If vl.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wh & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & vl
                            Exit Try
                        End If
                        vl = Com06.Com06_StrCut(vl, 1, "L", False)
                        PO_Struct.SIRSK_KBN3 = vl

                    Case CInt(MyId.SIRSK_KBN4)
                        wh = "仕入先区分４  (" & ii + 1 & "列目)  "
                        If sjEncode.GetByteCount(vl) <> vl.Length Then
                            PO_ErrMsg = wh & "に全角文字が入っています     値 = " & vl
                            Exit Try
                        End If
                        If vl.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wh & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & vl
                            Exit Try
                        End If
                        vl = Com06.Com06_StrCut(vl, 1, "L", False)
                        PO_Struct.SIRSK_KBN4 = vl

                    Case CInt(MyId.SIRSK_KBN5)
                        wh = "仕入先区分５  (" & ii + 1 & "列目)  "
                        If sjEncode.GetByteCount(vl) <> vl.Length Then
                            PO_ErrMsg = wh & "に全角文字が入っています     値 = " & vl
                            Exit Try
                        End If
                        If vl.IndexOf("'") >= 0 Then
                            PO_ErrMsg = wh & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています     値 = " & vl
                            Exit Try
                        End If
                        vl = Com06.Com06_StrCut(vl, 1, "L", False)
                        PO_Struct.SIRSK_KBN5 = vl

                    Case CInt(MyId.KNG_HSU_FL)
                        ' Allowed values are 0, 1, 2, 11 and 12. Anything else, including blank,
                        ' is rejected.
                        If vl <> CStr(0) And vl <> CStr(1) And vl <> CStr(2) And vl <> CStr(11) And vl <> CStr(12) Then
                            PO_ErrMsg = "金額端数区分 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) & "," & CStr(11) & "," & CStr(12) &
                                        " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.KNG_HSU_FL = CType(CInt(vl), FKDef.genmKngHsuFl)

                    Case CInt(MyId.JIGYOU_CD)
                        ' Blank is allowed; only a non-blank code must be in m_lstJigyou.
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstJigyou.Count - 1
                                If m_lstJigyou(jj).CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = "事業所コード (" & ii + 1 & "列目) に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.JIGYOU_CD = vl

                    Case CInt(MyId.EIG_TNT_CD)
                        wh = "営業担当コード (" & ii + 1 & "列目)  "
                        If vl = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & wh & "は必ず値を指定してください"
                            Exit Try
                        End If
                        ' Unlike the other code columns, this one is required once imported and
                        ' must exist in the staff master.
                        wkBool = False
                        For jj = 0 To m_lstTanto.Count - 1
                            If m_lstTanto(jj).CD.Trim = vl Then
                                wkBool = True
                                Exit For
                            End If
                        Next
                        If wkBool = False Then
                            PO_ErrMsg = wh & "に未登録のコードが指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.EIG_TNT_CD = vl

                    Case CInt(MyId.SIRSK_BNR_CD1)
                        wh = "仕入先分類コード １(" & ii + 1 & "列目)  "
                        ' Blank is allowed. Each category column is checked only against its own
                        ' group, so a group-1 code is rejected in SIRSK_BNR_CD2 unless group 2
                        ' also has it.
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstSirskBnr1.Count - 1
                                If m_lstSirskBnr1(jj).CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = wh & "に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.SIRSK_BNR_CD1 = vl

                    Case CInt(MyId.SIRSK_BNR_CD2)
                        wh = "仕入先分類２コード (" & ii + 1 & "列目)  "
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstSirskBnr2.Count - 1
                                If m_lstSirskBnr2(jj).CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = wh & "に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.SIRSK_BNR_CD2 = vl

                    Case CInt(MyId.SIRSK_BNR_CD3)
                        wh = "仕入先分類コード３ (" & ii + 1 & "列目)  "
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstSirskBnr3.Count - 1
                                If m_lstSirskBnr3(jj).CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = wh & "に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.SIRSK_BNR_CD3 = vl

                    Case CInt(MyId.SIRSK_BNR_CD4)
                        wh = "仕入先分類コード ４(" & ii + 1 & "列目)  "
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstSirskBnr4.Count - 1
                                If m_lstSirskBnr4(jj).CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = wh & "に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.SIRSK_BNR_CD4 = vl

                    Case CInt(MyId.SIRSK_BNR_CD5)
                        wh = "仕入先分類コード ５(" & ii + 1 & "列目)  "
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstSirskBnr5.Count - 1
                                If m_lstSirskBnr5(jj).CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = wh & "に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.SIRSK_BNR_CD5 = vl

                    Case CInt(MyId.SIHSK_CD)
                        wh = "支払先コード (" & ii + 1 & "列目)  "
                        ' Required once imported.
                        If vl = "" Then
                            PO_ErrMsg = "インポート項目に指定する場合、" & wh & "は必ず値を指定してください"
                            Exit Try
                        End If
                        ' A payee code equal to the supplier's own code is accepted without
                        ' lookup, because the supplier may be created by this same line. Any other
                        ' code must be found by FK02_Search_Sihsk, which returns 0 when found.
                        If vl <> PO_Struct.CD.Trim Then
                            ' FK02_Search_Sihsk is asked only about codes other than the line's
                            ' own. Any non-zero result is reported as an unregistered code.
                            wkInt = FK02.FK02_Search_Sihsk(vl, False, FK02.FK02Siyokbn.SiyoAll, "", 0, 0)
                            If wkInt <> 0 Then
                                PO_ErrMsg = wh & "に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        ' Overwrites the default set with SIRSK_CD, and that value decides OYA_FL
                        ' after the loop.
                        PO_Struct.SIHSK_CD = vl

                    Case CInt(MyId.TKA_SYURUI)
                        ' Only "0" or "1" is accepted; blank fails.
                        If vl <> CStr(0) And vl <> CStr(1) Then
                            PO_ErrMsg = "単価種類 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.TKA_SYURUI = CType(CInt(vl), FKDef.genmSirskTkaSyurui)

                    Case CInt(MyId.TKA_KAKE_RATE)
                        wh = "単価掛率 (" & ii + 1 & "列目) "
                        If Not IsNumeric(vl) Then
                            PO_ErrMsg = wh & "が数値ではありません     値 = " & vl
                            Exit Try
                        End If
                        ' The rate must lie within 0 to 255 after CInt.
                        If CInt(vl) < 0 Or CInt(vl) > 255 Then
                            PO_ErrMsg = wh & "が範囲外です(指定可能範囲　0～255)     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.TKA_KAKE_RATE = CInt(vl)

                    Case CInt(MyId.TAX_PROC_FL)
                        ' Allowed values are 0, 1, 2, 3 and 9, compared as exact strings.
                        If vl <> CStr(0) And vl <> CStr(1) _
                                         And vl <> CStr(2) And vl <> CStr(3) And vl <> CStr(9) Then
                            PO_ErrMsg = "税処理区分 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) & "," & CStr(3) & "," & CStr(9) &
                                        " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.TAX_PROC_FL = CType(CInt(vl), FKDef.genmTaxProcFl)

                    Case CInt(MyId.TAX_HSU_FL)
                        ' Only "0", "1" or "2" is accepted; blank fails.
                        If vl <> CStr(0) And vl <> CStr(1) And vl <> CStr(2) Then
                            PO_ErrMsg = "税端数区分 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) & " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.TAX_HSU_FL = CType(CInt(vl), FKDef.genmTaxHsuFl)

                    Case CInt(MyId.KOZA_CD)
                        ' Blank is allowed; a non-blank code must be in m_lstKoza.
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstKoza.Count - 1
                                If m_lstKoza(jj).CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = "口座コード (" & ii + 1 & "列目) に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.KOZA_CD = vl

                    Case CInt(MyId.SOUSAI_TOKSK_CD)
                        ' Blank is allowed; a non-blank code is looked up in the customer list
                        ' m_lstToksk.
                        If vl <> "" Then
                            wkBool = False
                            For jj = 0 To m_lstToksk.Count - 1
                                If m_lstToksk(jj).CD.Trim = vl Then
                                    wkBool = True
                                    Exit For
                                End If
                            Next
                            If wkBool = False Then
                                PO_ErrMsg = "相殺得意先コード (" & ii + 1 & "列目) に未登録のコードが指定されています     値 = " & vl
                                Exit Try
                            End If
                        End If
                        PO_Struct.SOUSAI_TOKSK_CD = vl

                    Case CInt(MyId.BIKOU)
                        ' Each remark column is cut to 100.
                        vl = Com06.Com06_StrCut(vl, 100, "L", False)
                        PO_Struct.BIKOU = vl

                    Case CInt(MyId.BIKOU2)
                        vl = Com06.Com06_StrCut(vl, 100, "L", False)
                        PO_Struct.BIKOU2 = vl

                    Case CInt(MyId.BIKOU3)
                        vl = Com06.Com06_StrCut(vl, 100, "L", False)
                        PO_Struct.BIKOU3 = vl

                    Case CInt(MyId.SIYO_KBN)
                        ' Only "0", "1" or "2" is accepted, so blank fails.
                        If vl <> CStr(0) And vl <> CStr(1) And vl <> CStr(2) Then
                            PO_ErrMsg = "使用区分 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) & " 以外の値が指定されています"
                            Exit Try
                        End If
                        PO_Struct.SIYO_KBN = CType(CInt(vl), FKDef.genmSiyoKbn)

                    Case CInt(MyId.FB_FL)
                        ' Blank fails, so FB_FL must have a value once imported. Its value decides
                        ' the FB completeness check after the loop.
                        If vl <> CStr(0) And vl <> CStr(1) Then
                            PO_ErrMsg = "FB作成区分 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.FB_FL = CType(CInt(vl), FKDef.genmFbFl)

                    Case CInt(MyId.FB_BANK_CD)
                        If vl <> "" Then
                            ' IsNumeric is false for an empty string, but this branch runs only
                            ' for non-empty values. Leaving the column empty stores an empty bank
                            ' number.
                            If Not IsNumeric(vl) Then
                                PO_ErrMsg = "FB取引銀行番号 (" & ii + 1 & "列目) に数字以外の値が指定されています     値 = " & vl
                                Exit Try
                            End If
                            ' The length counts the value after trimming and quote removal.
                            If vl.Length > 4 Then
                                PO_ErrMsg = "FB取引銀行番号 (" & ii + 1 & "列目) が" & 4 & "文字を超えています     値 = " & vl
                                Exit Try
                            End If
                            ' Bank numbers are zero-padded to 4 digits, so "5" becomes "0005". The
                            ' length check comes first, so "12345" is rejected and never cut.
                            vl = vl.PadLeft(4, "0"c)
                        End If
                        PO_Struct.FB_BANK_CD = vl

                    Case CInt(MyId.FB_BANK_NM)
                        ' Names are cut to 30 without any character check, unlike the kana
                        ' columns.
                        vl = Com06.Com06_StrCut(vl, 30, "L", False)
                        PO_Struct.FB_BANK_NM = vl

                    Case CInt(MyId.FB_BANK_KN)
                        If vl <> "" Then
                            ' The Zengin character check runs on the whole value before the cut to
                            ' 15. A blank value skips both.
                            If Com06.Com06_IsZenginString(vl) = False Then
                                PO_ErrMsg = "FB銀行カナ (" & ii + 1 & "列目) に全銀フォーマットで使用できない値が指定されています     値 = " & vl
                                Exit Try
                            End If
                            vl = Com06.Com06_StrCut(vl, 15, "L", False)
                        End If
                        PO_Struct.FB_BANK_KN = vl

                    Case CInt(MyId.FB_SITEN_CD)
                        If vl <> "" Then
                            If Not IsNumeric(vl) Then
                                PO_ErrMsg = "FB銀行支店番号 (" & ii + 1 & "列目) に数字以外の値が指定されています     値 = " & vl
                                Exit Try
                            End If
                            ' Checked before padding, so "1234" fails here instead of being cut.
                            If vl.Length > 3 Then
                                PO_ErrMsg = "FB銀行支店番号 (" & ii + 1 & "列目) が" & 3 & "文字を超えています     値 = " & vl
                                Exit Try
                            End If
                            ' Branch numbers are padded to 3 digits, so "12" becomes "012".
                            vl = vl.PadLeft(3, "0"c)
                        End If
                        PO_Struct.FB_SITEN_CD = vl

                    Case CInt(MyId.FB_SITEN_NM)
                        vl = Com06.Com06_StrCut(vl, 30, "L", False)
                        PO_Struct.FB_SITEN_NM = vl

                    Case CInt(MyId.FB_SITEN_KN)
                        If vl <> "" Then
                            If Com06.Com06_IsZenginString(vl) = False Then
                                PO_ErrMsg = "FB銀行支店カナ (" & ii + 1 & "列目) に全銀フォーマットで使用できない値が指定されています     値 = " & vl
                                Exit Try
                            End If
                            vl = Com06.Com06_StrCut(vl, 15, "L", False)
                        End If
                        PO_Struct.FB_SITEN_KN = vl

                    Case CInt(MyId.FB_KOZA_NO)
                        If vl <> "" Then
                            If Not IsNumeric(vl) Then
                                PO_ErrMsg = "FB口座番号 (" & ii + 1 & "列目) に数字以外の値が指定されています     値 = " & vl
                                Exit Try
                            End If
                            ' Eight or more characters fail here; seven or fewer are padded below.
                            If vl.Length > 7 Then
                                PO_ErrMsg = "FB口座番号 (" & ii + 1 & "列目) が" & 7 & "文字を超えています     値 = " & vl
                                Exit Try
                            End If
                            ' Account numbers are padded to 7 digits, so "1234" becomes "0001234".
                            vl = vl.PadLeft(7, "0"c)
                        End If
                        PO_Struct.FB_KOZA_NO = vl

                    Case CInt(MyId.FB_KOZA_SYU)
                        ' Only "1" or "2" is accepted, so blank fails too.
                        If vl <> CStr(1) And vl <> CStr(2) Then
                            PO_ErrMsg = "FB口座種別 (" & ii + 1 & "列目) に " & CStr(1) & "," & CStr(2) & " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.FB_KOZA_SYU = CType(CInt(vl), FKDef.genmKozaSyu)

                    Case CInt(MyId.FB_KOZA_KN)
                        If vl <> "" Then
                            If Com06.Com06_IsZenginString(vl) = False Then
                                PO_ErrMsg = "FB口座名義カナ (" & ii + 1 & "列目) に全銀フォーマットで使用できない値が指定されています     値 = " & vl
                                Exit Try
                            End If
                            ' Checked with the Zengin rule before the cut to 30.
                            vl = Com06.Com06_StrCut(vl, 30, "L", False)
                        End If
                        PO_Struct.FB_KOZA_KN = vl

                    Case CInt(MyId.FB_TAKO_FL)
                        If vl <> "" Then
                            If vl <> CStr(0) And vl <> CStr(1) And vl <> CStr(2) Then
                                PO_ErrMsg = "自社口座との関係 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & "," & CStr(2) & " 以外の値が指定されています     値 = " & vl
                                Exit Try
                            End If
                        Else
                            ' An empty value defaults to 2 before conversion. Any other value must
                            ' be 0, 1 or 2.
                            vl = CStr(2)
                        End If
                        PO_Struct.FB_TAKO_FL = CType(CInt(vl), FKDef.genmFbTakoFl)

                    Case CInt(MyId.FB_TESURYO_FL)
                        ' Only "0" or "1" is accepted; blank fails.
                        If vl <> CStr(0) And vl <> CStr(1) Then
                            PO_ErrMsg = "FB手数料計算区分 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.FB_TESURYO_FL = CType(CInt(vl), FKDef.genmFbTesuryoFl)

                    Case CInt(MyId.FB_TESURYO)
                        wh = "FB手数料 (" & ii + 1 & "列目) "
                        If Not IsNumeric(vl) Then
                            PO_ErrMsg = wh & "が数値ではありません     値 = " & vl
                            Exit Try
                        End If
                        ' The fee must lie within 0 to 999999 after CInt.
                        If CInt(vl) < 0 Or CInt(vl) > 999999 Then
                            PO_ErrMsg = wh & "が範囲外です(指定可能範囲　0～999999)     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.FB_TESURYO = CInt(vl)

                    Case CInt(MyId.FB_FURI_HOU_FL)
                        ' Only "0" or "1" is accepted; blank fails.
                        If vl <> CStr(0) And vl <> CStr(1) Then
                            PO_ErrMsg = "FB振込方法 (" & ii + 1 & "列目) に " & CStr(0) & "," & CStr(1) & " 以外の値が指定されています     値 = " & vl
                            Exit Try
                        End If
                        PO_Struct.FB_FURI_HOU_FL = CType(CInt(vl), FKDef.genmFbFuriHouFl)

                    Case Else
                        ' Reached when m_arrID holds an id with no case here. The line fails
                        ' instead of ignoring the column.
                        PO_ErrMsg = "指定された項目IDが見つかりません ID=" & CStr(m_arrID(ii))
                        Exit Try

                End Select

            Next

            '親子区分だけは画面で入力のしようがないので仕入先と支払先が同じなら親としている
            If PO_Struct.CD.Trim = PO_Struct.SIHSK_CD.Trim Then
                PO_Struct.OYA_FL = FKDef.genmOyaFl.Oya
            Else
                PO_Struct.OYA_FL = FKDef.genmOyaFl.Ko
            End If

            'FB作成だけは必須織込み
            If PO_Struct.FB_FL = FKDef.genmFbFl.Suru Then
                ' Checked after the loop on the final structure, so column order does not matter,
                ' and stored values count for an existing supplier. For example, importing only
                ' FB_FL = 1 passes when the stored record already has all eight values.
                ' FB_KOZA_SYU is not among them.
                If PO_Struct.FB_BANK_CD.Trim = "" OrElse PO_Struct.FB_BANK_NM.Trim = "" OrElse PO_Struct.FB_BANK_KN.Trim = "" OrElse PO_Struct.FB_SITEN_CD.Trim = "" OrElse PO_Struct.FB_SITEN_NM.Trim = "" OrElse PO_Struct.FB_SITEN_KN.Trim = "" OrElse PO_Struct.FB_KOZA_NO.Trim = "" OrElse PO_Struct.FB_KOZA_KN.Trim = "" Then
                    PO_ErrMsg = "FBデータを作成する場合はFB取引銀行ｺｰﾄﾞ、銀行名、銀行カナ、支店ｺｰﾄﾞ、支店名、支店カナ、口座番号、口座名義　を指定してください。　仕入先ｺｰﾄﾞ=" & PO_Struct.CD
                    Exit Try
                End If
            End If

            '更新年月日、更新者--------------------------------------------------------------
            If m_existMyRec = True Then
                ' For an existing supplier only MNT_YMD and INPMAN change, so its stored TRK_YMD
                ' is kept.
                PO_Struct.MNT_YMD = gcnnMain.GetSvrTime(False)
                PO_Struct.INPMAN = FK01.gstrInpMan
            Else
                ' A new supplier gets both the maintenance date and the registration date from the
                ' server clock.
                PO_Struct.MNT_YMD = gcnnMain.GetSvrTime(False)
                PO_Struct.TRK_YMD = gcnnMain.GetSvrTime(False)
                PO_Struct.INPMAN = FK01.gstrInpMan
            End If

            ret = 0

        Catch ex As Exception
            Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            ' ret stays -255, so Import_Sirsk puts the line number in front of this message.
            PO_ErrMsg = ex.Message & Chr(13) & Chr(10) & Chr(13) & Chr(10) & sf.GetMethod().ReflectedType.ToString & Chr(13) & Chr(10) & sf.GetMethod().Name
        End Try

        Return (ret)

    End Function

    ''' <summary>
    ''' Inserts when the line's code was not found during locking, otherwise updates. A negative
    ''' result from either call fails the line, leaving the rollback to Import_Sirsk.
    ''' </summary>
    Private Function Kousin(ByRef PI_Struct As CLS_M42_Sirsk.gtypSirsk,
                            ByRef PO_ErrMsg As String) As Integer

        ' Stays -255 unless the insert or update returns a non-negative result.
        Dim ret As Integer = -255

        Try

            PO_ErrMsg = ""

            'Insert / Update 処理-------------------------------------------
            If m_existMyRec = False Then
                ' A negative result keeps ret at -255. Import_Sirsk then adds the line number and
                ' rolls back.
                If m_clsSirsk.FncInsert(PI_Struct, False, PO_ErrMsg) < 0 Then
                    Exit Try
                End If
                ' The counters count rows written inside the open transaction. A later rollback
                ' does not lower them; they are reset only at the start of Import_Sirsk.
                m_insCnt = m_insCnt + 1
            Else
                ' An existing supplier is updated with the structure built from its stored record
                ' plus the imported columns.
                If m_clsSirsk.FncUpdate(PI_Struct, False, PO_ErrMsg) < 0 Then
                    Exit Try
                End If
                m_updCnt = m_updCnt + 1
            End If

            ret = 0

        Catch ex As Exception
            Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            ' As with CheckDataLine, the caller puts the line number in front of this message.
            PO_ErrMsg = ex.Message & Chr(13) & Chr(10) & Chr(13) & Chr(10) & sf.GetMethod().ReflectedType.ToString & Chr(13) & Chr(10) & sf.GetMethod().Name
        End Try

        Return (ret)

    End Function

    ''' <summary>
    ''' Fills the list with the selectable import columns. Each item's Tag holds its MyId value,
    ''' which becomes the id in m_arrID.
    ''' </summary>
    Public Function SetListSirskItem(ByRef PO_ListView As System.Windows.Forms.ListView,
                                          ByRef PO_ErrMsg As String) As Integer

        ' Stays -255 if the list is Nothing or building an item throws.
        Dim ret As Integer = -255
        Dim lvi As System.Windows.Forms.ListViewItem

        Try

            PO_ErrMsg = ""

            '要素チェック
            If PO_ListView Is Nothing Then
                PO_ErrMsg = "システムエラーです。インポート項目の設定先がNothingです"
                Exit Try
            End If

            ' Cleared first, so calling again rebuilds the list instead of adding a second copy.
            PO_ListView.Items.Clear()

            ' Runs over every id from 0 to ListEnd - 1. A new enum member needs a case here, or it
            ' is added with an empty label.
            For ii = 0 To CInt(MyId.ListEnd) - 1
                ' Items built for skipped ids are never added.
                lvi = New System.Windows.Forms.ListViewItem()
                Select Case ii
                    Case CInt(MyId.SIRSK_CD)
                        ' The supplier code is never offered in the list.
                        Continue For
                    Case CInt(MyId.SIRSK_KM)
                        lvi.Text = "仕入先カナ名"
                        ' Every tooltip starts with a line break, whether it is set with = or with
                        ' &=.
                        lvi.ToolTipText = vbCr & vbLf & 100 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.SIRSK_NM1)
                        lvi.Text = "仕入先名１"
                        lvi.ToolTipText = vbCr & vbLf & 100 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.SIRSK_NM2)
                        lvi.Text = "仕入先名２"
                        lvi.ToolTipText = vbCr & vbLf & 100 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.KEISYO_NM)
                        lvi.Text = "敬称"
                        lvi.ToolTipText = vbCr & vbLf & 4 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.SIRSK_RM)
                        lvi.Text = "仕入先略名"
                        lvi.ToolTipText = vbCr & vbLf & 20 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.YAYOI_HJO)
                        ' Accounting-specific columns appear only for the configured accounting
                        ' software. CheckDataLine still accepts them if their id is present in
                        ' m_arrID.
                        If gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Yayoi Then
                            Continue For
                        End If
                        lvi.Text = "弥生補助"
                        lvi.ToolTipText = vbCr & vbLf & 24 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.BUGYO_TORISK)
                        If gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Bugyo_i Then
                            Continue For
                        End If
                        lvi.Text = "奉行取引先"
                        lvi.ToolTipText = vbCr & vbLf & "半角文字のみ"
                        lvi.ToolTipText &= vbCr & vbLf & 13 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.DAIJIN_HJO)
                        If gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Daijin Then
                            Continue For
                        End If
                        lvi.Text = "大臣補助"
                        lvi.ToolTipText = vbCr & vbLf & "半角文字のみ"
                        lvi.ToolTipText &= vbCr & vbLf & 4 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.TIKU_CD)
                        lvi.Text = "地区コード"
                        ' ToolTipText starts empty on a new item, so &= gives the same result as =
                        ' here.
                        lvi.ToolTipText &= vbCr & vbLf & "地区マスタに登録済みのコードを指定"
                    Case CInt(MyId.POST_NO)
                        lvi.Text = "郵便番号"
                        lvi.ToolTipText &= vbCr & vbLf & 8 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.ADR1)
                        lvi.Text = "住所１"
                        lvi.ToolTipText &= vbCr & vbLf & 100 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.ADR2)
                        lvi.Text = "住所２"
                        lvi.ToolTipText &= vbCr & vbLf & 100 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.TELNO)
                        lvi.Text = "電話番号   "
                        lvi.ToolTipText &= vbCr & vbLf & 20 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.FAXNO)
                        lvi.Text = "ＦＡＸ番号"
                        lvi.ToolTipText &= vbCr & vbLf & 20 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.MAIL)
                        lvi.Text = "メールアドレス"
                        lvi.ToolTipText &= vbCr & vbLf & 50 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.URL)
                        lvi.Text = "URL"
                        lvi.ToolTipText &= vbCr & vbLf & 50 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.GOTANTOU)
                        lvi.Text = "ご担当者"
                        lvi.ToolTipText &= vbCr & vbLf & 100 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.SIME_TYPE)
                        lvi.Text = "締切形式"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        ' The tooltip lists the same three values, 0 to 2, that CheckDataLine
                        ' accepts for this column.
                        lvi.ToolTipText &= vbCr & vbLf & "0:月締め　1:週締め　2:都度支払"
                    Case CInt(MyId.KAISYU_CD_TUDO)
                        lvi.Text = "決済方法都度請求用"
                        lvi.ToolTipText &= vbCr & vbLf & "回収・決済方法マスタに登録済みのコードを指定"
                    Case CInt(MyId.SIME_YMD1)
                        lvi.Text = "締日1"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "月締めの場合1～27または99（末日）、週締めの場合、91～97、都度の場合は0"
                    Case CInt(MyId.KAISYU_CD1)
                        lvi.Text = "決済方法コード1"
                        lvi.ToolTipText &= vbCr & vbLf & "回収・決済方法マスタに登録済みのコードを指定"
                    Case CInt(MyId.SIME_YMD2)
                        lvi.Text = "締日2"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "月締めの場合1～27または99（末日）、週締めの場合、91～97、都度の場合は0"
                    Case CInt(MyId.KAISYU_CD2)
                        lvi.Text = "決済方法コード2"
                        lvi.ToolTipText &= vbCr & vbLf & "回収・決済方法マスタに登録済みのコードを指定"
                    Case CInt(MyId.SIME_YMD3)
                        lvi.Text = "締日3"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "月締めの場合1～27または99（末日）、週締めの場合、91～97、都度の場合は0"
                    Case CInt(MyId.KAISYU_CD3)
                        lvi.Text = "決済方法コード3"
                        lvi.ToolTipText &= vbCr & vbLf & "回収・決済方法マスタに登録済みのコードを指定"
                    Case CInt(MyId.GENKAKE_FL)
                        lvi.Text = "現掛区分"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "1:掛仕入　2:現金仕入　3:前払仕入"
                    Case CInt(MyId.TESUURYO_FL)
                        lvi.Text = "手数料負担区分"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0:当方　1:先方"
                    Case CInt(MyId.TEGATA_SITE)
                        lvi.Text = "手形サイト"
                        lvi.ToolTipText &= vbCr & vbLf & "数値を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0～999"
                    Case CInt(MyId.SIRSK_SYUBETU)
                        lvi.Text = "仕入先種別"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0:通常仕入先　1:自社"
                    Case CInt(MyId.SIRSK_KBN1), CInt(MyId.SIRSK_KBN2),
                         CInt(MyId.SIRSK_KBN3), CInt(MyId.SIRSK_KBN4),
                         CInt(MyId.SIRSK_KBN5)
                        ' The label number comes from the position within the enum, so SIRSK_KBN3
                        ' gives 3.
                        lvi.Text = "仕入先区分" & ii - CInt(MyId.SIRSK_KBN1) + 1
                        lvi.ToolTipText &= vbCr & vbLf & "半角1文字のみ"
                    Case CInt(MyId.KNG_HSU_FL)
                        lvi.Text = "金額端数区分"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0:切捨 1:切上 2:四捨五入"
                    Case CInt(MyId.JIGYOU_CD)
                        lvi.Text = "事業所コード"
                        lvi.ToolTipText &= vbCr & vbLf & "事業所マスタに登録済みのコードを指定"
                    Case CInt(MyId.EIG_TNT_CD)
                        lvi.Text = "営業担当コード"
                        lvi.ToolTipText &= vbCr & vbLf & "担当者マスタに登録済みのコードを指定"
                    Case CInt(MyId.SIRSK_BNR_CD1), CInt(MyId.SIRSK_BNR_CD2),
                         CInt(MyId.SIRSK_BNR_CD3), CInt(MyId.SIRSK_BNR_CD4),
                         CInt(MyId.SIRSK_BNR_CD5)
                        ' Example: SIRSK_BNR_CD4 is 41, and 41 - 38 + 1 gives 4. That number is
                        ' used in both the label and the master number in the tooltip.
                        lvi.Text = "仕入先分類コード" &
                                   ii - CInt(MyId.SIRSK_BNR_CD1) + 1
                        lvi.ToolTipText &= vbCr & vbLf & "仕入先分類マスタ" & ii - CInt(MyId.SIRSK_BNR_CD1) + 1 & "に登録済みのコードを指定"
                    Case CInt(MyId.SIHSK_CD)
                        lvi.Text = "支払先コード"
                        lvi.ToolTipText &= vbCr & vbLf & "自仕入先コードまたは登録済みの支払先コードを指定"
                    Case CInt(MyId.TKA_SYURUI)
                        lvi.Text = "単価種類"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0:標準売上単価　1:標準仕入単価"
                    Case CInt(MyId.TKA_KAKE_RATE)
                        lvi.Text = "単価掛率"
                        lvi.ToolTipText &= vbCr & vbLf & "数値を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0～255"
                    Case CInt(MyId.TAX_PROC_FL)
                        lvi.Text = "税処理区分"
                        lvi.ToolTipText &= vbCr & vbLf & "数値を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0:支払時外税　1:伝票毎外税　2:伝票毎内税　3:伝票明細毎外税　9:税計算なし"
                    Case CInt(MyId.TAX_HSU_FL)
                        lvi.Text = "税端数区分"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0:切捨 1:切上 2:四捨五入"
                    Case CInt(MyId.KOZA_CD)
                        lvi.Text = "口座コード"
                        lvi.ToolTipText &= vbCr & vbLf & "口座マスタに登録済みのコードを指定"
                    Case CInt(MyId.SOUSAI_TOKSK_CD)
                        lvi.Text = "相殺得意先コード"
                        lvi.ToolTipText &= vbCr & vbLf & "得意先マスタに登録済みのコードを指定"
                    Case CInt(MyId.BIKOU)
                        lvi.Text = "備考"
                        lvi.ToolTipText &= vbCr & vbLf & 100 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.BIKOU2)
                        lvi.Text = "備考2"
                        lvi.ToolTipText &= vbCr & vbLf & 100 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.BIKOU3)
                        lvi.Text = "備考3"
                        lvi.ToolTipText &= vbCr & vbLf & 100 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.SIYO_KBN)
                        lvi.Text = "使用区分"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0:使用しない　1:使用する　2:仕入停止"
                    Case CInt(MyId.FB_FL)
                        ' FB columns appear only when the payables option is set to Ari.
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB作成区分"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0:作成しない　1:作成する"
                    Case CInt(MyId.FB_BANK_CD)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB取引銀行番号"
                        lvi.ToolTipText &= vbCr & vbLf & "数字のみ"
                        lvi.ToolTipText &= vbCr & vbLf & 4 & " ﾊﾞｲﾄ"
                    Case CInt(MyId.FB_BANK_NM)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB銀行名"
                        lvi.ToolTipText &= vbCr & vbLf & 30 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.FB_BANK_KN)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB銀行カナ"
                        lvi.ToolTipText &= vbCr & vbLf & "半角ｶﾅのみ"
                        lvi.ToolTipText &= vbCr & vbLf & 15 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.FB_SITEN_CD)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB銀行支店番号"
                        lvi.ToolTipText &= vbCr & vbLf & "数字のみ"
                        lvi.ToolTipText &= vbCr & vbLf & 3 & " ﾊﾞｲﾄ"
                    Case CInt(MyId.FB_SITEN_NM)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB銀行支店名"
                        lvi.ToolTipText &= vbCr & vbLf & 30 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.FB_SITEN_KN)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB銀行支店カナ"
                        lvi.ToolTipText &= vbCr & vbLf & "半角ｶﾅのみ"
                        lvi.ToolTipText &= vbCr & vbLf & 15 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.FB_KOZA_NO)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB口座番号"
                        lvi.ToolTipText &= vbCr & vbLf & "数字のみ"
                        lvi.ToolTipText &= vbCr & vbLf & 7 & " ﾊﾞｲﾄ"
                    Case CInt(MyId.FB_KOZA_SYU)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB口座種別"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "1:当座  2:普通"
                    Case CInt(MyId.FB_KOZA_KN)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB口座名義カナ"
                        lvi.ToolTipText &= vbCr & vbLf & "半角ｶﾅのみ"
                        lvi.ToolTipText &= vbCr & vbLf & 30 & " ﾊﾞｲﾄまで"
                    Case CInt(MyId.FB_TAKO_FL)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "自社口座との関係"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        ' The numbers 0, 1 and 2 are joined into the text as strings.
                        lvi.ToolTipText &= vbCr & vbLf & 0 & ":同行同店、" & 1 & ":同行他店、" & 2 & ":他行"
                        lvi.ToolTipText &= vbCr & vbLf & "支払手数料の算出に利用されます。"
                    Case CInt(MyId.FB_TESURYO_FL)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB手数料計算区分"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0:自動、1:固定"
                        lvi.ToolTipText &= vbCr & vbLf & "手数料負担が「1:先方」の場合のみ設定できます。"
                        lvi.ToolTipText &= vbCr & vbLf & "「0:当方」の場合にFB手数料計算区分を設定しても無効です（自動になります）"
                    Case CInt(MyId.FB_TESURYO)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB手数料"
                        lvi.ToolTipText &= vbCr & vbLf & "数値を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0～999999"
                        lvi.ToolTipText &= vbCr & vbLf & "FB手数料計算区分が「1:固定」の場合のみ設定できます。"
                        lvi.ToolTipText &= vbCr & vbLf & "「0:自動」の場合にFB手数料を指定しても無効です（0になります）"
                    Case CInt(MyId.FB_FURI_HOU_FL)
                        If gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then
                            Continue For
                        End If
                        lvi.Text = "FB振込方法"
                        lvi.ToolTipText &= vbCr & vbLf & "数字を指定"
                        lvi.ToolTipText &= vbCr & vbLf & "0:電信、1:文書"
                End Select
                ' The Tag is set for every item added, including those built with an empty label.
                lvi.Tag = ii
                ' Items are added in enum order, skipping the ids excluded above.
                PO_ListView.Items.Add(lvi)
            Next

            ret = 0

        Catch ex As Exception
            Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            ' Any exception while building the list returns -255 with this message, and the list
            ' may then be only partly filled.
            PO_ErrMsg = ex.Message & Chr(13) & Chr(10) & Chr(13) & Chr(10) & sf.GetMethod().ReflectedType.ToString & Chr(13) & Chr(10) & sf.GetMethod().Name
        Finally
        End Try

        Return (ret)

    End Function

End Module

Imports System.Data.SqlClient

''' <summary>
''' マスタクラス共通：SQL の値（SqlParameter）と読み込んだ行の値の取り出し、例外のメッセージ
''' </summary>
Friend Module MDL_MstCls

    ''' <summary>SQL の値。列挙型は数値、Nothing は空文字列にする。</summary>
    Friend Function Prm(ByVal PI_Nm As String, ByVal PI_Val As Object) As SqlParameter
        ' Nothing is bound as "" rather than DBNull, so it writes an empty string, not NULL.
        If PI_Val Is Nothing Then
            PI_Val = ""
        ElseIf TypeOf PI_Val Is [Enum] Then
            ' Enums are turned into Int32 so that SqlParameter infers an int type from the value.
            PI_Val = Convert.ToInt32(PI_Val)
        End If
        Return New SqlParameter(PI_Nm, PI_Val)
    End Function

    ''' <summary>会社コード（@KAISYA_CD）</summary>
    Friend Function KaisyaPrm() As SqlParameter
        ' Reads the global company code at each call, so all reads and writes follow whatever
        ' company is current at that moment.
        Return New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)
    End Function

    ''' <summary>日時の列の値（"yyyy/MM/dd HH:mm:ss"）。空のときはサーバーの現在日時。</summary>
    Friend Function DatePrm(ByVal PI_Nm As String, ByVal PI_Val As String, ByRef PI_Com01 As Com01) As SqlParameter
        If PI_Val Is Nothing OrElse PI_Val.Trim = "" Then
            ' The server time string must parse under the invariant culture as well as a caller
            ' value does.
            PI_Val = PI_Com01.GetSvrTime(False)
        End If
        ' Date.Parse throws FormatException on a malformed string; this function does not catch
        ' it, so the caller's Catch does.
        Return New SqlParameter(PI_Nm, Date.Parse(PI_Val, Globalization.CultureInfo.InvariantCulture))
    End Function

    Friend Function RowStr(ByRef PI_Row As DataRow, ByVal PI_Col As String) As String
        ' An unknown column name throws rather than returning "".
        If IsDBNull(PI_Row(PI_Col)) Then Return ""
        Return CStr(PI_Row(PI_Col))
    End Function

    Friend Function RowInt(ByRef PI_Row As DataRow, ByVal PI_Col As String) As Integer
        ' CInt rounds a non-integer value, for example 2.5 to 2 (to even).
        If IsDBNull(PI_Row(PI_Col)) Then Return 0
        Return CInt(PI_Row(PI_Col))
    End Function

    Friend Function RowDec(ByRef PI_Row As DataRow, ByVal PI_Col As String) As Decimal
        If IsDBNull(PI_Row(PI_Col)) Then Return 0D
        Return CDec(PI_Row(PI_Col))
    End Function

    ''' <summary>日時の列を "yyyy/MM/dd HH:mm:ss" で（NULL は空）</summary>
    Friend Function RowYmd(ByRef PI_Row As DataRow, ByVal PI_Col As String) As String
        If IsDBNull(PI_Row(PI_Col)) Then Return ""
        ' The invariant format info keeps "/" and ":" literal whatever the machine's regional
        ' settings.
        Return CDate(PI_Row(PI_Col)).ToString("yyyy/MM/dd HH:mm:ss", Globalization.DateTimeFormatInfo.InvariantInfo)
    End Function

    ''' <summary>例外のメッセージに、例外を受けたクラスとメソッドの名前を付ける</summary>
    Friend Function ExpMsg(ByVal PI_Exp As Exception) As String
        ' Frame 1 is the method that called ExpMsg, that is, the one with the Catch, which may
        ' differ from where the exception was thrown.
        Dim st As StackFrame = New StackTrace().GetFrame(1)
        Return PI_Exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
    End Function

    ''' <summary>行の値を構造体に入れる（各マスタクラスの SetToStruct）</summary>
    Friend Delegate Sub SetStructFnc(Of T)(ByRef PI_Row As DataRow, ByRef PO_Struct As T)

    ''' <summary>
    ''' 検索の読込：PI_MakeSql が作る SQL（条件の値は渡したリストに入る）の行を PI_SetStruct で構造体にして、空にした
    ''' PO_DataList に入れる。戻り値は ReadRows と同じ（PO_ErrMsg に PI_MstNm の読み込み失敗）。
    ''' </summary>
    Friend Function ReadStructs(Of T)(ByRef PI_Com01 As Com01, ByVal PI_MakeSql As Func(Of List(Of SqlParameter), String),
                                      ByVal PI_SetStruct As SetStructFnc(Of T), ByVal PI_MstNm As String, ByVal PO_DataList As List(Of T),
                                      ByRef PO_ErrMsg As String) As Integer
        ' Clearing happens before the read, so a failed read leaves the list empty. A Nothing list
        ' throws here, and the exception reaches the caller's Try.
        PO_DataList.Clear()
        Dim prms As New List(Of SqlParameter)
        Dim rows As DataRowCollection = Nothing
        ' VB evaluates arguments left to right, so PI_MakeSql fills prms before prms.ToArray() is
        ' taken; reordering these arguments would bind no condition values.
        Dim FncVal As Integer = ReadRows(PI_Com01, PI_MakeSql(prms), rows, PI_MstNm, PO_ErrMsg, prms.ToArray())
        If FncVal <> Com01Def.FNC_OK Then Return FncVal
        For Each row As DataRow In rows
            ' Nothing gives a default-valued struct that PI_SetStruct then fills through ByRef.
            Dim data As T = Nothing
            PI_SetStruct(row, data)
            PO_DataList.Add(data)
        Next
        Return FncVal
    End Function

    ''' <summary>
    ''' 一覧の読込：PI_Sql（@KAISYA_CD ほかの値は PI_Prms）の結果の行を PO_Rows に。
    ''' 戻り値 FNC_OK、行なし FNC_INV、異常 FNC_NG（PO_ErrMsg に PI_MstNm の読み込み失敗）。
    ''' </summary>
    Friend Function ReadRows(ByRef PI_Com01 As Com01, ByVal PI_Sql As String, ByRef PO_Rows As DataRowCollection,
                             ByVal PI_MstNm As String, ByRef PO_ErrMsg As String, ByVal ParamArray PI_Prms() As SqlParameter) As Integer
        Dim ds As New DataSet
        ' The caller's array is copied, then @KAISYA_CD is added on every call, so every SQL here
        ' can use @KAISYA_CD without passing it.
        Dim prms As New List(Of SqlParameter)(PI_Prms)
        prms.Add(KaisyaPrm())
        Dim result As Com01Def.Com01Err = PI_Com01.ExecuteAdapter(PI_Sql, ds, "", prms.ToArray())
        ' Any negative Com01Err is treated as failure, and the helper's own error text is appended
        ' to the message.
        If result < 0 Then
            PO_ErrMsg = PI_MstNm & "の読み込みに失敗しました。" & vbCrLf & PI_Com01.ErrMsg
            Return Com01Def.FNC_NG
        End If
        ' PO_Rows is set for both Ok and Inv; callers look at it only on FNC_OK or when they loop
        ' over it.
        PO_Rows = ds.Tables(0).Rows
        ' Inv (no rows) maps to FNC_INV; every other non-negative result maps to FNC_OK.
        Return If(result = Com01Def.Com01Err.Inv, Com01Def.FNC_INV, Com01Def.FNC_OK)
    End Function

    ''' <summary>
    ''' 区分マスタ（分類・地区）の一覧：PI_Sql の BNR_CD、BNR_NM を MstDef.gtypBnr にする。
    ''' </summary>
    Friend Function GetBnrList(ByRef PI_Com01 As Com01, ByVal PI_Sql As String, ByVal PI_Kbn As String,
                               ByRef PO_DataList As List(Of MstDef.gtypBnr), ByVal PI_MstNm As String,
                               ByRef PO_ErrMsg As String) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Try
            PO_ErrMsg = ""
            ' Returns FNC_NG with a message instead of throwing on Clear.
            If PO_DataList Is Nothing Then
                PO_ErrMsg = PI_MstNm & "のデータを設定するリストがNothingです"
                Exit Try
            End If
            PO_DataList.Clear()
            Dim rows As DataRowCollection = Nothing
            FncVal = ReadRows(PI_Com01, PI_Sql, rows, PI_MstNm, PO_ErrMsg, Prm("@KBN", PI_Kbn))
            If FncVal <> Com01Def.FNC_OK Then Exit Try
            For Each row As DataRow In rows
                Dim bnr As MstDef.gtypBnr = Nothing
                ' Initialize runs before the four fields below are set, so any other field of
                ' gtypBnr keeps what Initialize gives it.
                bnr.Initialize()
                bnr.KBN = PI_Kbn
                bnr.CD = RowStr(row, "BNR_CD")
                bnr.NM = RowStr(row, "BNR_NM")
                bnr.CNTER = RowInt(row, "CNTER")
                PO_DataList.Add(bnr)
            Next
        Catch exp As Exception
            FncVal = Com01Def.FNC_NG
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return FncVal
    End Function

    ''' <summary>ビット和 PI_Bits の条件（ビット ii が PI_Vals(ii) の値を選ぶ）。0 は条件なし。</summary>
    Friend Function BitCondition(ByVal PI_Col As String, ByVal PI_Bits As Integer, ByVal PI_Vals() As Integer) As String
        ' 0 means "no condition", so an empty string is returned and the caller's SQL is
        ' unchanged.
        If PI_Bits = 0 Then Return ""
        Dim vals As New List(Of String)
        For ii As Integer = 0 To PI_Vals.Length - 1
            ' Bit ii selects PI_Vals(ii). For example PI_Bits 6 with values {10, 20, 30} picks 20
            ' and 30. Bits above PI_Vals.Length - 1 are ignored.
            If (PI_Bits And (1 << ii)) <> 0 Then vals.Add(CStr(PI_Vals(ii)))
        Next
        ' Bits set only outside the range, such as 8 with three values, also give no condition.
        If vals.Count = 0 Then Return ""
        ' The trailing " AND " and line break match the lines AppendJoken builds, so the caller
        ' must still close the chain.
        Return " " & PI_Col & " IN (" & String.Join(", ", vals) & ") AND " & vbCrLf
    End Function

    ''' <summary>
    ''' 締切形式と締日・回収（決済）方法：月締めは締日1が1～27または99で締日1＜締日2＜締日3、週締めは91～97、
    ''' 都度は都度の方法が必要。使う締日の方法は必須。
    ''' </summary>
    Friend Sub CheckSime(ByVal PI_Type As genmSimeType, ByVal PI_Ymd1 As Integer, ByVal PI_Ymd2 As Integer, ByVal PI_Ymd3 As Integer,
                                ByVal PI_CdTudo As String, ByVal PI_Cd1 As String, ByVal PI_Cd2 As String, ByVal PI_Cd3 As String,
                                ByVal PI_HouNm As String, ByVal PI_Add As Action(Of String, String))
        Select Case PI_Type
            Case genmSimeType.Tuki
                ' For example 28 or 0 is rejected, while 27 and 99 pass.
                If (PI_Ymd1 < 1 Or PI_Ymd1 > 27) And PI_Ymd1 <> 99 Then PI_Add("SIME_YMD1", "月締めの締日1は1～27または99を指定してください")
                ' A 0 in SIME_YMD2 or SIME_YMD3 means that closing day is not used. For example
                ' (15, 25, 0) passes and (25, 15, 0) is rejected.
                If (PI_Ymd2 <> 0 And PI_Ymd1 >= PI_Ymd2) Or (PI_Ymd3 <> 0 And PI_Ymd2 >= PI_Ymd3) Then
                    PI_Add("SIME_YMD1", "締日は　締日1＜締日2＜締日3　でなければいけません")
                End If
            Case genmSimeType.Syu
                ' For example 90 and 98 are rejected; 91 to 97 pass.
                If PI_Ymd1 < 91 Or PI_Ymd1 > 97 Then PI_Add("SIME_YMD1", "週締めの締日1は91～97を指定してください")
            Case genmSimeType.Tudo
                If PI_CdTudo.Trim = "" Then PI_Add("KAISYU_CD_TUDO", PI_HouNm & "を指定してください")
                ' Exit Sub skips the per-day method checks, which apply only to monthly and weekly
                ' closing and to any other type value, which gets no day check.
                Exit Sub
        End Select
        ' Errors are reported through PI_Add as (column, message), so one call can add several
        ' errors and never stops early.
        If PI_Cd1.Trim = "" Then PI_Add("KAISYU_CD1", "締日１の" & PI_HouNm & "を指定してください")
        If PI_Ymd2 <> 0 And PI_Cd2.Trim = "" Then PI_Add("KAISYU_CD2", "締日２の" & PI_HouNm & "を指定してください")
        If PI_Ymd3 <> 0 And PI_Cd3.Trim = "" Then PI_Add("KAISYU_CD3", "締日３の" & PI_HouNm & "を指定してください")
    End Sub

    ''' <summary>SELECT CNTER … WITH (UPDLOCK) による行ロック（マスタクラス共通）</summary>
    Friend Function LockRec(ByRef PI_Com01 As Com01, ByVal PI_Tbl As String, ByVal PI_Col As String, ByVal PI_Cd As String,
                                   ByVal PI_OldCnter As Integer, ByVal PI_Nm As String, ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            Dim ds As New DataSet
            ' UPDLOCK keeps the row locked against other updaters until the caller's transaction
            ' ends.
            Dim result As Com01Def.Com01Err = PI_Com01.ExecuteAdapter("SELECT CNTER FROM " & PI_Tbl & " WITH (UPDLOCK) WHERE " & PI_Col &
                                                                      " = @CD AND KAISYA_CD = @KAISYA_CD", ds, "", Prm("@CD", PI_Cd), KaisyaPrm())
            Select Case result
                Case Com01Def.Com01Err.Ok
                    ' Rows(0) exists because Ok means at least one row; -1 skips the counter
                    ' comparison.
                    If PI_OldCnter <> -1 AndAlso CInt(ds.Tables(0).Rows(0)("CNTER")) <> PI_OldCnter Then
                        PO_ErrMsg = "他の端末または他の処理から更新処理が行われています。(" & PI_Nm & "[" & PI_Cd & "])"
                        Return Com01Def.FNC_NG_PRCNT
                    End If
                    Return Com01Def.FNC_OK
                Case Com01Def.Com01Err.Inv
                    PO_ErrMsg = "他の端末または他の処理により削除されています。(" & PI_Nm & "[" & PI_Cd & "])"
                    Return Com01Def.FNC_NG_DELETE
                ' LockErr and every other failure fall through to FNC_NG after the message is set.
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。(" & PI_Nm & "[" & PI_Cd & "])"
                Case Else
                    PO_ErrMsg = "ロックに失敗しました。(" & PI_Nm & "[" & PI_Cd & "])" & vbCrLf & PI_Com01.ErrMsg
            End Select
        Catch exp As Exception
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return Com01Def.FNC_NG
    End Function

    ''' <summary>履歴の行を INSERT … SELECT で作る（マスタクラス共通）</summary>
    Friend Function InsertRireki(ByRef PI_Com01 As Com01, ByVal PI_Tbl As String, ByVal PI_LogTbl As String, ByVal PI_KeyCol As String,
                                        ByVal PI_Cols As List(Of String), ByVal PI_Cd As String, ByVal PI_LogKbn As defLogFl,
                                        ByVal PI_NewCnter As Integer, ByVal PI_Nm As String, ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            Dim sel As New List(Of String)
            For Each col As String In PI_Cols
                ' In a delete log, MNT_YMD is taken as the server's current time instead of the
                ' row's stored value; every other column is copied from the row.
                sel.Add(If(col = "MNT_YMD" And PI_LogKbn = defLogFl.Del, "GETDATE()", col))
            Next
            ' INSERT ... SELECT copies the row as it stands now, so the call must come after the
            ' lock and before a delete. NEW_CNTER -1 copies the row's own CNTER instead of a given
            ' value.
            Dim sql As String = "INSERT INTO " & PI_LogTbl & " (KAISYA_CD, LOG_FL, NEW_CNTER, " & String.Join(", ", PI_Cols) & ") " &
                                "SELECT KAISYA_CD, @LOG_FL, " & If(PI_NewCnter = -1, "CNTER", "@NEW_CNTER") & ", " & String.Join(", ", sel) &
                                " FROM " & PI_Tbl & " WHERE " & PI_KeyCol & " = @CD AND KAISYA_CD = @KAISYA_CD"
            ' @NEW_CNTER is bound even when the SQL uses CNTER instead, so the parameter list does
            ' not change between cases.
            Dim result As Com01Def.Com01Err = PI_Com01.RunSql(sql, 0, Prm("@LOG_FL", PI_LogKbn), Prm("@NEW_CNTER", PI_NewCnter),
                                                              Prm("@CD", PI_Cd), KaisyaPrm())
            If result = Com01Def.Com01Err.Ok Then Return Com01Def.FNC_OK
            PO_ErrMsg = PI_LogTbl & "の追加に失敗しました。(" & PI_Nm & "[" & PI_Cd & "])" & vbCrLf & PI_Com01.ErrMsg
            ' Only LockErr gets its own code; every other failure returns FNC_NG.
            If result = Com01Def.Com01Err.LockErr Then Return Com01Def.FNC_NG_LOCK
        Catch exp As Exception
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return Com01Def.FNC_NG
    End Function

    ''' <summary>履歴を作る処理（コード、作成区分、NEW_CNTER、エラー時メッセージ）</summary>
    Friend Delegate Function RirekiFnc(ByVal PI_Cd As String, ByVal PI_LogKbn As defLogFl, ByVal PI_NewCnter As Integer, ByRef PO_ErrMsg As String) As Integer
    ''' <summary>自レコードのロック（コード、エラー時メッセージ、比べる CNTER）</summary>
    Friend Delegate Function LockFnc(ByVal PI_Cd As String, ByRef PO_ErrMsg As String, ByVal PI_OldCnter As Integer) As Integer

    ''' <summary>
    ''' PI_Sql（@CD、@VAL）の行があれば -100 で、PO_Found にその「コード 略名」（CD、RM 列）を改行で並べる。
    ''' PI_CaseOnly は大文字・小文字違いのコードだけを数える（同じコード自身は除く）。
    ''' </summary>
    Friend Function FindOther(ByRef PI_Com01 As Com01, ByVal PI_Sql As String, ByVal PI_Cd As String, ByVal PI_Val As String,
                              ByVal PI_CaseOnly As Boolean, ByVal PI_MstNm As String, ByRef PO_Found As String, ByRef PO_ErrMsg As String) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Try
            PO_ErrMsg = ""
            Dim rows As DataRowCollection = Nothing
            ' @CD and @VAL are both bound on every call, so the SQL may use either or both.
            FncVal = ReadRows(PI_Com01, PI_Sql, rows, PI_MstNm, PO_ErrMsg, Prm("@CD", PI_Cd), Prm("@VAL", PI_Val))
            ' Any non-negative ReadRows result, including no rows, is set to FNC_OK before the
            ' rows are scanned.
            If FncVal < 0 Then Exit Try
            FncVal = Com01Def.FNC_OK
            Dim found As New List(Of String)
            For Each row As DataRow In rows
                ' The ordinal comparison skips only the identical code, so "ab1" against stored
                ' "AB1" is still counted.
                If PI_CaseOnly AndAlso String.Equals(RowStr(row, "CD"), PI_Cd, StringComparison.Ordinal) Then Continue For
                found.Add(RowStr(row, "CD").Trim & " " & RowStr(row, "RM").Trim)
            Next
            If found.Count > 0 Then
                PO_Found = String.Join(vbCrLf, found)
                ' Only the case check writes its own message; the other callers build theirs from
                ' PO_Found.
                If PI_CaseOnly Then PO_ErrMsg = "大文字・小文字違いの同じコードが登録済みです。(" & PO_Found & ")"
                ' Callers compare with the literal -100. PO_Found is left untouched when nothing
                ' is found.
                FncVal = -100
            End If
        Catch exp As Exception
            FncVal = Com01Def.FNC_NG
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return FncVal
    End Function

    ''' <summary>使用チェック：PI_Tbls（表、列、名称）のどれかに PI_Cd の行があれば FNC_NG_USE。</summary>
    Friend Function UseCheck(ByRef PI_Com01 As Com01, ByVal PI_Tbls(,) As String, ByVal PI_Cd As String, ByVal PI_Subject As String,
                             ByVal PI_CdNm As String, ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            ' A PI_Tbls array with zero rows has upper bound -1, so the loop is skipped and FNC_OK
            ' returned.
            For ii As Integer = 0 To PI_Tbls.GetUpperBound(0)
                Dim rows As DataRowCollection = Nothing
                ' The table and column come from PI_Tbls and are spliced into the SQL; only the
                ' code is bound.
                Dim rtn As Integer = ReadRows(PI_Com01, "SELECT " & PI_Tbls(ii, 1) & " FROM " & PI_Tbls(ii, 0) & " WHERE " & PI_Tbls(ii, 1) &
                                              " = @CD AND KAISYA_CD = @KAISYA_CD", rows, PI_Tbls(ii, 2), PO_ErrMsg, Prm("@CD", PI_Cd))
                If rtn < 0 Then Return Com01Def.FNC_NG
                ' FNC_OK means at least one row uses the code; FNC_INV moves on to the next table.
                If rtn = Com01Def.FNC_OK Then
                    PO_ErrMsg = PI_Subject & "は使用されているため削除できません(" & PI_Tbls(ii, 2) & "　" & PI_CdNm & "[" & PI_Cd & "])"
                    Return Com01Def.FNC_NG_USE
                End If
            Next
            Return Com01Def.FNC_OK
        Catch exp As Exception
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return Com01Def.FNC_NG
    End Function

    ''' <summary>
    ''' 追加（PI_Insert、CNTER 0、履歴は追加）または更新（ロックして PI_OldCnter と比べ、更新前の履歴、
    ''' CNTER + 1 で更新、更新後の履歴）。PI_Prms は PI_Cols の値（@列名）と @TRK_YMD、@KAISYA_CD。
    ''' PI_CanCommit が True のときはここでトランザクションを開始・確定する。
    ''' </summary>
    Friend Function WriteRec(ByRef PI_Com01 As Com01, ByVal PI_Tbl As String, ByVal PI_KeyCol As String, ByVal PI_Cols() As String,
                             ByVal PI_Prms As List(Of SqlParameter), ByVal PI_Cd As String, ByVal PI_OldCnter As Integer, ByVal PI_Insert As Boolean,
                             ByVal PI_CanCommit As Boolean, ByVal PI_Nm As String, ByVal PI_Rireki As RirekiFnc, ByVal PI_Lock As LockFnc,
                             ByRef PO_ErrMsg As String) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Dim InTrans As Boolean = False
        Try
            PO_ErrMsg = ""
            ' With PI_CanCommit False the work runs in the caller's transaction, and InTrans stays
            ' False so this function never rolls back or commits it.
            If PI_CanCommit Then
                If PI_Com01.BeginTrans() <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                InTrans = True
            End If

            Dim sql As String
            If PI_Insert Then
                ' For example, with columns {TOKSK_CD, TOKSK_NM} this is INSERT INTO M32_TOKSK
                ' (KAISYA_CD, TOKSK_CD, TOKSK_NM, TRK_YMD, CNTER) VALUES (@KAISYA_CD, @TOKSK_CD,
                ' @TOKSK_NM, @TRK_YMD, 0).
                sql = "INSERT INTO " & PI_Tbl & " (KAISYA_CD, " & String.Join(", ", PI_Cols) & ", TRK_YMD, CNTER) VALUES (@KAISYA_CD, @" &
                      String.Join(", @", PI_Cols) & ", @TRK_YMD, 0)"
            Else
                ' Locking first keeps the row unchanged between the before-image log and the
                ' UPDATE, and it is what compares CNTER.
                Dim rtn As Integer = PI_Lock(PI_Cd, PO_ErrMsg, PI_OldCnter)
                If rtn <> Com01Def.FNC_OK Then
                    FncVal = rtn
                    Exit Try
                End If
                ' The before image is stored with NEW_CNTER = old + 1, the same as the after
                ' image. For example, CNTER 3 logs 4 twice.
                If PI_Rireki(PI_Cd, defLogFl.UpdBefore, PI_OldCnter + 1, PO_ErrMsg) < 0 Then Exit Try
                Dim sets As New List(Of String)
                For Each col As String In PI_Cols
                    ' The key is left out of SET; it is still bound as @<key> from PI_Prms for the
                    ' WHERE clause below.
                    If col <> PI_KeyCol Then sets.Add(col & " = @" & col)
                Next
                ' The WHERE clause uses the bound key value, not PI_Cd, so WriteParams must bind
                ' the same code that PI_Cd holds.
                sql = "UPDATE " & PI_Tbl & " SET " & String.Join(", ", sets) & ", CNTER = (CNTER + 1) WHERE " & PI_KeyCol & " = @" & PI_KeyCol &
                      " AND KAISYA_CD = @KAISYA_CD"
            End If

            Dim cnt As Integer = 0
            ' cnt receives the number of rows affected.
            Dim result As Com01Def.Com01Err = PI_Com01.RunSql(sql, cnt, PI_Prms.ToArray())
            If result = Com01Def.Com01Err.PrKeyErr Then
                PO_ErrMsg = "他の端末または他の処理で同じ主キーをもつデータが登録されたため登録できませんでした。(" & PI_Nm & "[" & PI_Cd & "])"
                FncVal = Com01Def.FNC_NG_PRKEY
                Exit Try
            ElseIf result = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、" & If(PI_Insert, "追加", "更新") & "処理ができませんでした。(" & PI_Nm & "[" & PI_Cd & "])"
                FncVal = Com01Def.FNC_NG_LOCK
                Exit Try
            ElseIf result <> Com01Def.Com01Err.Ok OrElse cnt <> 1 Then
                PO_ErrMsg = PI_Tbl & "の" & If(PI_Insert, "追加", "更新") & "に失敗しました。(" & PI_Nm & "[" & PI_Cd & "])" & vbCrLf & PI_Com01.ErrMsg
                Exit Try
            End If
            If PI_Insert Then
                ' The insert log uses NEW_CNTER 0, matching the CNTER 0 just inserted.
                If PI_Rireki(PI_Cd, defLogFl.Add, 0, PO_ErrMsg) < 0 Then Exit Try
            ElseIf PI_Rireki(PI_Cd, defLogFl.UpdAfter, PI_OldCnter + 1, PO_ErrMsg) < 0 Then
                Exit Try
            End If

            If PI_CanCommit Then
                PI_Com01.Commit()
                ' Clearing InTrans keeps Finally from rolling back a committed transaction.
                InTrans = False
            End If
            FncVal = Com01Def.FNC_OK
        Catch exp As Exception
            PO_ErrMsg = ExpMsg(exp)
        Finally
            ' Rolls back only a transaction begun here; with PI_CanCommit False the caller must
            ' roll back its own transaction on failure.
            If FncVal <> Com01Def.FNC_OK And InTrans Then PI_Com01.RollBack()
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' 削除：ロック、削除前の履歴、PI_Tbl の行と関連マスタ PI_OtherTbls（表、列、名称）の行の削除。
    ''' </summary>
    Friend Function DeleteRec(ByRef PI_Com01 As Com01, ByVal PI_Tbl As String, ByVal PI_KeyCol As String, ByVal PI_OtherTbls(,) As String,
                              ByVal PI_Cd As String, ByVal PI_CanCommit As Boolean, ByVal PI_Nm As String, ByVal PI_Rireki As RirekiFnc,
                              ByVal PI_Lock As LockFnc, ByRef PO_ErrMsg As String) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Dim InTrans As Boolean = False
        Try
            PO_ErrMsg = ""
            If PI_CanCommit Then
                If PI_Com01.BeginTrans() <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                InTrans = True
            End If

            ' -1 skips the counter comparison, so a delete is refused only when the row is missing
            ' or locked.
            Dim rtn As Integer = PI_Lock(PI_Cd, PO_ErrMsg, -1)
            If rtn <> Com01Def.FNC_OK Then
                FncVal = rtn
                Exit Try
            End If
            ' The log is written before the DELETE because INSERT ... SELECT needs the row still
            ' present.
            If PI_Rireki(PI_Cd, defLogFl.Del, -1, PO_ErrMsg) < 0 Then Exit Try

            ' ii = -1 deletes from the main table, then each related table in order; a
            ' PI_OtherTbls array with zero rows deletes only the main row.
            For ii As Integer = -1 To PI_OtherTbls.GetUpperBound(0)
                Dim tbl As String = If(ii < 0, PI_Tbl, PI_OtherTbls(ii, 0))
                Dim col As String = If(ii < 0, PI_KeyCol, PI_OtherTbls(ii, 1))
                ' The affected-row count is not asked for, so a related table with no matching
                ' rows is not an error.
                Dim result As Com01Def.Com01Err = PI_Com01.RunSql("DELETE FROM " & tbl & " WHERE " & col & " = @CD AND KAISYA_CD = @KAISYA_CD", 0,
                                                                  Prm("@CD", PI_Cd), KaisyaPrm())
                If result < 0 Then
                    PO_ErrMsg = If(ii < 0, tbl, PI_OtherTbls(ii, 2)) & "からの削除に失敗しました(" & PI_Nm & "[" & PI_Cd & "])" & vbCrLf & PI_Com01.ErrMsg
                    ' LockErr becomes FNC_NG_LOCK and every other failure FNC_NG; the Finally
                    ' rolls back only when the transaction was begun here.
                    FncVal = If(result = Com01Def.Com01Err.LockErr, Com01Def.FNC_NG_LOCK, Com01Def.FNC_NG)
                    Exit Try
                End If
            Next

            If PI_CanCommit Then
                PI_Com01.Commit()
                InTrans = False
            End If
            FncVal = Com01Def.FNC_OK
        Catch exp As Exception
            PO_ErrMsg = ExpMsg(exp)
        Finally
            If FncVal <> Com01Def.FNC_OK And InTrans Then PI_Com01.RollBack()
        End Try
        Return FncVal
    End Function

End Module

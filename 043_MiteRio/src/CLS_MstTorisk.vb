Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' 取引先マスタ（得意先 CLS_M32_Toksk、仕入先 CLS_M42_Sirsk）共通のデータアクセス：一覧と1件（親を含む）の読込、
''' 重複・使用のチェック、追加・更新・削除とそのロック・履歴。表と列、名称は派生クラスが渡す。
''' 戻り値は FNC_OK、該当なし FNC_INV、異常は負の値で、理由は PO_ErrMsg に入る。
''' 追加・更新・削除は PI_CanCommit が True のとき自分でトランザクションを開始・確定し、
''' False のときは呼び出し元のトランザクションの中で行う。
''' </summary>
Public MustInherit Class CLS_MstTorisk(Of TData As Structure)

    ''' <summary>
    ''' Connection helper shared by every read, check and write below; the constructor rejects
    ''' Nothing.
    ''' </summary>
    Public m_Com01 As Com01
    ''' <summary>GetOne（GetOneToksk・GetOneSirsk）で読んだ取引先</summary>
    Public myData As TData
    ''' <summary>GetOne で読んだ取引先の親（請求先・支払先）。自分が親のときは myData と同じ。</summary>
    Public OyaData As TData

    ''' <summary>マスタの表（M32_TOKSK）。履歴は MR と表の番号以下に _LOG（MR32_TOKSK_LOG）。</summary>
    Private ReadOnly m_Tbl As String
    ''' <summary>列名の頭（TOKSK：コード TOKSK_CD、略名 TOKSK_RM）</summary>
    Private ReadOnly m_ColHead As String
    ''' <summary>親のコードの列（SEQSK_CD）</summary>
    Private ReadOnly m_OyaCol As String
    ''' <summary>取引先の名称（得意先）</summary>
    Private ReadOnly m_Nm As String
    ''' <summary>親の名称（請求先）</summary>
    Private ReadOnly m_OyaNm As String
    ''' <summary>INSERT・UPDATE で書く列</summary>
    Private ReadOnly m_WriteCols() As String
    ''' <summary>履歴に写す、画面・取込では書かない列</summary>
    Private ReadOnly m_OtherCols() As String
    ''' <summary>削除できない：この取引先を使っているデータ（表、列、名称）</summary>
    Private ReadOnly m_UseTbls(,) As String
    ''' <summary>取引先と一緒に削除するマスタ（表、列、名称）</summary>
    Private ReadOnly m_OtherTbls(,) As String

    ''' <summary>
    ''' The table and column names are spliced straight into SQL text rather than bound as
    ''' parameters. Each row of PI_UseTbls and PI_OtherTbls is (table, column, display name).
    ''' </summary>
    Protected Sub New(ByRef PI_Com01 As Com01, ByVal PI_Tbl As String, ByVal PI_ColHead As String, ByVal PI_OyaCol As String,
                      ByVal PI_Nm As String, ByVal PI_OyaNm As String, ByVal PI_WriteCols() As String, ByVal PI_OtherCols() As String,
                      ByVal PI_UseTbls(,) As String, ByVal PI_OtherTbls(,) As String)
        If PI_Com01 Is Nothing Then
            Throw New Exception(Me.GetType().Name & "初期化エラー  PI_Com01がNothingです")
        End If
        m_Com01 = PI_Com01
        m_Tbl = PI_Tbl
        m_ColHead = PI_ColHead
        m_OyaCol = PI_OyaCol
        m_Nm = PI_Nm
        m_OyaNm = PI_OyaNm
        m_WriteCols = PI_WriteCols
        m_OtherCols = PI_OtherCols
        m_UseTbls = PI_UseTbls
        m_OtherTbls = PI_OtherTbls
        ' InitStruct is an override that runs inside the base constructor, before the derived
        ' class's own field initializers, so an override must not depend on derived fields.
        InitStruct(myData)
        InitStruct(OyaData)
    End Sub

#Region "派生クラスの処理"
    ''' <summary>検索の SQL（派生クラスの検索条件 m_Joken による）。条件の値は PO_Prms に入れる。</summary>
    Protected MustOverride Function FncMakeSqlRead(ByRef PO_Prms As List(Of SqlParameter)) As String
    ''' <summary>読み込んだ行の値を構造体に</summary>
    Protected MustOverride Sub SetToStruct(ByRef PI_Row As DataRow, ByRef PO_Struct As TData)
    ''' <summary>m_WriteCols の値</summary>
    Protected MustOverride Function WriteParams(ByRef PI_Struct As TData) As List(Of SqlParameter)
    ''' <summary>構造体の Initialize</summary>
    Protected MustOverride Sub InitStruct(ByRef PO_Struct As TData)
    ''' <summary>構造体のコード、親のコード、CNTER</summary>
    Protected MustOverride Sub GetKeys(ByRef PI_Struct As TData, ByRef PO_Cd As String, ByRef PO_OyaCd As String, ByRef PO_Cnter As Integer)
    ''' <summary>検索条件を初期化して、コード PI_Cd の1件と使用区分 PI_SiyoKbn だけにする</summary>
    Protected MustOverride Sub SetJokenOne(ByVal PI_Cd As String, ByVal PI_SiyoKbn As defFindSiyoKbn)
#End Region

#Region "読込"
    ''' <summary>検索条件に合う取引先を PO_DataList に（コード順）</summary>
    Protected Function GetList(ByRef PO_DataList As List(Of TData), ByRef PO_ErrMsg As String) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Try
            PO_ErrMsg = ""
            ' Checked here because ReadStructs clears the list without a Try, and a Nothing list
            ' would otherwise only surface as an exception message.
            If PO_DataList Is Nothing Then
                PO_ErrMsg = m_Nm & "データを設定するリストがNothingです"
                Exit Try
            End If
            ' ReadStructs empties the list first, so on FNC_INV or FNC_NG the caller gets an empty
            ' list rather than stale rows.
            FncVal = ReadStructs(m_Com01, Function(prms) FncMakeSqlRead(prms), AddressOf SetToStruct, m_Nm & "マスタ", PO_DataList, PO_ErrMsg)
        Catch exp As Exception
            FncVal = Com01Def.FNC_NG
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' 1件読込：取引先 PI_Cd を myData に、その親を OyaData に（検索条件は書き換わる）。
    ''' 戻り値 FNC_OK、該当なし FNC_INV。
    ''' </summary>
    Protected Function GetOne(ByVal PI_Cd As String, ByRef PO_ErrMsg As String, ByVal PI_SiyoKbn As defFindSiyoKbn) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Try
            PO_ErrMsg = ""
            ' Both fields are reset first, so a failed read never leaves the previous record in
            ' myData or OyaData.
            InitStruct(myData)
            InitStruct(OyaData)
            ' ReadOne calls SetJokenOne, so after GetOne the derived class's search condition
            ' holds only this code and use flag, not what the caller set before.
            FncVal = ReadOne(PI_Cd, PI_SiyoKbn, myData, PO_ErrMsg)
            If FncVal <> Com01Def.FNC_OK Then Exit Try

            Dim cd As String = "", oyaCd As String = "", cnter As Integer
            GetKeys(myData, cd, oyaCd, cnter)
            ' The record is its own parent when the parent code is blank or equals its own code
            ' after trimming; for example cd "A001 " with oyaCd "A001" copies myData without a
            ' second read.
            If oyaCd.Trim = "" OrElse oyaCd.Trim = cd.Trim Then
                OyaData = myData
            ElseIf ReadOne(oyaCd, defFindSiyoKbn.All, OyaData, PO_ErrMsg) < 0 Then
                FncVal = Com01Def.FNC_NG
            End If
        Catch exp As Exception
            FncVal = Com01Def.FNC_NG
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' 検索条件のうち得意先・仕入先に共通のもの（PI_Als は表の別名、空文字列・All・0 はその条件なし）。
    ''' 条件ごとに「… AND」の行を PO_Sql に足し、値は PO_Prms に入れる。
    ''' </summary>
    Protected Sub AppendJoken(ByVal PO_Sql As StringBuilder, ByVal PO_Prms As List(Of SqlParameter), ByVal PI_Als As String,
                              ByVal PI_Cd1 As String, ByVal PI_Cd2 As String, ByVal PI_CdLike As String, ByVal PI_KmLike As String,
                              ByVal PI_NmLike As String, ByVal PI_AdrLike As String, ByVal PI_JigyouCd As String, ByVal PI_OyaCd As String,
                              ByVal PI_TikuCd As String, ByVal PI_Bnr() As String, ByVal PI_SimeType As Integer, ByVal PI_TaxProcKbn As Integer,
                              ByVal PI_SimeYmdAny As String, ByVal PI_SiyoKbn As defFindSiyoKbn)
        ' With PI_Als "T" and m_ColHead "TOKSK" this gives "T.TOKSK", and the suffixes below make
        ' T.TOKSK_CD, T.TOKSK_KM and so on.
        Dim cd As String = PI_Als & "." & m_ColHead
        ' Every condition line ends in " AND ", so the caller's SQL must add a final condition
        ' after AppendJoken; otherwise the WHERE clause ends in a dangling AND.
        If PI_Cd1 <> "" Then PO_Sql.AppendLine(" " & cd & "_CD >= @CD1 AND ") : PO_Prms.Add(Prm("@CD1", PI_Cd1))
        If PI_Cd2 <> "" Then PO_Sql.AppendLine(" " & cd & "_CD <= @CD2 AND ") : PO_Prms.Add(Prm("@CD2", PI_Cd2))
        ' The value is wrapped in % for a substring match; any % or _ typed by the user is not
        ' escaped and still acts as a LIKE wildcard.
        If PI_CdLike <> "" Then PO_Sql.AppendLine(" " & cd & "_CD LIKE @CD_LIKE AND ") : PO_Prms.Add(Prm("@CD_LIKE", "%" & PI_CdLike & "%"))
        ' LOWER on both sides makes the match case-insensitive whatever the column collation.
        If PI_KmLike <> "" Then PO_Sql.AppendLine(" LOWER(" & cd & "_KM) LIKE LOWER(@KM_LIKE) AND ") : PO_Prms.Add(Prm("@KM_LIKE", "%" & PI_KmLike & "%"))
        If PI_NmLike <> "" Then
            PO_Sql.AppendLine(" (LOWER(" & cd & "_NM1) LIKE LOWER(@NM_LIKE) OR LOWER(" & cd & "_NM2) LIKE LOWER(@NM_LIKE)) AND ")
            PO_Prms.Add(Prm("@NM_LIKE", "%" & PI_NmLike & "%"))
        End If
        If PI_AdrLike <> "" Then
            ' There is no LOWER here, so case sensitivity of the address match follows the column
            ' collation.
            PO_Sql.AppendLine(" (" & PI_Als & ".ADR1 LIKE @ADR_LIKE OR " & PI_Als & ".ADR2 LIKE @ADR_LIKE) AND ")
            PO_Prms.Add(Prm("@ADR_LIKE", "%" & PI_AdrLike & "%"))
        End If
        ' 事業所のない取引先はどの事業所でも出す
        If PI_JigyouCd <> "" Then
            ' A NULL JIGYOU_CD matches neither side, so only an empty string counts as "no
            ' office".
            PO_Sql.AppendLine(" (" & PI_Als & ".JIGYOU_CD = @JIGYOU_CD OR " & PI_Als & ".JIGYOU_CD = '') AND ") : PO_Prms.Add(Prm("@JIGYOU_CD", PI_JigyouCd))
        End If
        If PI_OyaCd <> "" Then PO_Sql.AppendLine(" " & PI_Als & "." & m_OyaCol & " = @" & m_OyaCol & " AND ") : PO_Prms.Add(Prm("@" & m_OyaCol, PI_OyaCd))
        If PI_TikuCd <> "" Then PO_Sql.AppendLine(" " & PI_Als & ".TIKU_CD = @TIKU_CD AND ") : PO_Prms.Add(Prm("@TIKU_CD", PI_TikuCd))
        ' PI_Bnr must have at least five elements. In VB a Nothing element compares equal to "",
        ' so it adds no condition.
        For ii As Integer = 0 To 4
            If PI_Bnr(ii) <> "" Then
                ' Element ii is matched against column _BNR_CD(ii+1) and bound to @BNR(ii+1); for
                ' example PI_Bnr(0) goes to TOKSK_BNR_CD1 = @BNR1.
                PO_Sql.AppendLine(" " & cd & "_BNR_CD" & (ii + 1) & " = @BNR" & (ii + 1) & " AND ")
                PO_Prms.Add(Prm("@BNR" & (ii + 1), PI_Bnr(ii)))
            End If
        Next
        ' 締切形式はビット和（1:月締め 2:週締め 4:都度）、0 は条件なし
        PO_Sql.Append(BitCondition(PI_Als & ".SIME_TYPE", PI_SimeType, {genmSimeType.Tuki, genmSimeType.Syu, genmSimeType.Tudo}))
        ' 税処理区分はビット和（1:請求時・支払時外税 2:伝票毎外税 4:伝票毎内税 8:伝票明細毎外税 16:税計算なし）
        PO_Sql.Append(BitCondition(PI_Als & ".TAX_PROC_FL", PI_TaxProcKbn, {genmTaxProcFl.SeiqSoto, genmTaxProcFl.DenSoto, genmTaxProcFl.DenUti,
                                                                         genmTaxProcFl.DenMeisaiSoto, genmTaxProcFl.Nasi}))
        ' A non-numeric value is ignored rather than reported, and CInt rounds a decimal such as
        ' "15.4" to 15.
        If PI_SimeYmdAny.Trim <> "" AndAlso IsNumeric(PI_SimeYmdAny) Then
            PO_Sql.AppendLine(" (" & PI_Als & ".SIME_YMD1 = @SIME_YMD OR " & PI_Als & ".SIME_YMD2 = @SIME_YMD OR " & PI_Als & ".SIME_YMD3 = @SIME_YMD) AND ")
            PO_Prms.Add(Prm("@SIME_YMD", CInt(PI_SimeYmdAny)))
        End If
        ' Prm converts the enum to Int32 before binding.
        If PI_SiyoKbn <> defFindSiyoKbn.All Then PO_Sql.AppendLine(" " & PI_Als & ".SIYO_KBN = @SIYO_KBN AND ") : PO_Prms.Add(Prm("@SIYO_KBN", PI_SiyoKbn))
    End Sub

    Private Function ReadOne(ByVal PI_Cd As String, ByVal PI_SiyoKbn As defFindSiyoKbn, ByRef PO_Data As TData, ByRef PO_ErrMsg As String) As Integer
        ' This overwrites the derived class's search condition; GetOne's caller sees it changed.
        SetJokenOne(PI_Cd, PI_SiyoKbn)
        Dim lst As New List(Of TData)
        Dim FncVal As Integer = ReadStructs(m_Com01, Function(prms) FncMakeSqlRead(prms), AddressOf SetToStruct, m_Nm & "マスタ", lst, PO_ErrMsg)
        ' Only the first row is taken; on FNC_INV or FNC_NG PO_Data is left as the caller passed
        ' it.
        If FncVal = Com01Def.FNC_OK Then PO_Data = lst(0)
        Return FncVal
    End Function
#End Region

#Region "チェック"
    ''' <summary>大文字・小文字違いのコードの登録チェック。-100：大文字・小文字だけが違うコードが登録済み。</summary>
    Public Function CheckCd_Lower(ByVal PI_Cd As String, ByRef PO_ErrMsg As String) As Integer
        ' UPPER on both sides also returns the code itself, so PI_CaseOnly makes FindOther drop
        ' the row that equals PI_Cd exactly. For example, with "AB1" stored, PI_Cd "ab1" gives
        ' -100, while PI_Cd "AB1" gives FNC_OK.
        Return CheckOther("SELECT " & m_ColHead & "_CD AS CD, " & m_ColHead & "_RM AS RM FROM " & m_Tbl & " WHERE UPPER(" & m_ColHead &
                          "_CD) = UPPER(@CD) AND KAISYA_CD = @KAISYA_CD", PI_Cd, Nothing, PO_ErrMsg, True)
    End Function

    ''' <summary>親（請求先・支払先）としての使用チェック。-100：他の取引先の親（PO_Users にその取引先）。</summary>
    Public Function FncCheckOyaSiyo(ByVal PI_Cd As String, ByRef PO_Users As String, ByRef PO_ErrMsg As String) As Integer
        ' PO_Users receives one "code short-name" line per record that names PI_Cd as its parent.
        Return CheckOther(SqlOther(m_OyaCol & " = @CD"), PI_Cd, PO_Users, PO_ErrMsg)
    End Function

    ''' <summary>弥生補助の重複チェック。-100：他の取引先（PO_Other）が使用中。</summary>
    Public Function FncCheckYayoiHjo(ByVal PI_Cd As String, ByVal PI_Val As String, ByRef PO_Other As String, ByRef PO_ErrMsg As String) As Integer
        ' PI_Val binds @VAL. SqlOther excludes PI_Cd itself, so a record keeps its own value on
        ' update without clashing.
        Return CheckOther(SqlOther("YAYOI_HJO = @VAL"), PI_Cd, PO_Other, PO_ErrMsg, False, PI_Val)
    End Function

    ''' <summary>奉行取引先の重複チェック。-100：他の取引先（PO_Other）が使用中。</summary>
    Public Function FncCheckBugyoTorisk(ByVal PI_Cd As String, ByVal PI_Val As String, ByRef PO_Other As String, ByRef PO_ErrMsg As String) As Integer
        Return CheckOther(SqlOther("BUGYO_TORISK = @VAL"), PI_Cd, PO_Other, PO_ErrMsg, False, PI_Val)
    End Function

    ''' <summary>大臣補助の重複チェック（前後の空白は比べない）。-100：他の取引先（PO_Other）が使用中。</summary>
    Public Function FncCheckDaijinHjo(ByVal PI_Cd As String, ByVal PI_Val As String, ByRef PO_Other As String, ByRef PO_ErrMsg As String) As Integer
        ' Both sides are trimmed, so "X " and "X" count as the same value.
        Return CheckOther(SqlOther("LTRIM(RTRIM(DAIJIN_HJO)) = LTRIM(RTRIM(@VAL))"), PI_Cd, PO_Other, PO_ErrMsg, False, PI_Val)
    End Function

    ''' <summary>PI_Where に合う、コード @CD 以外の取引先（コード、略名）の SQL</summary>
    Private Function SqlOther(ByVal PI_Where As String) As String
        ' Returns CD and RM aliases because FindOther reads those two column names; ordered by
        ' code so the list of clashes is stable.
        Return "SELECT " & m_ColHead & "_CD AS CD, " & m_ColHead & "_RM AS RM FROM " & m_Tbl & " WHERE " & PI_Where & " AND " & m_ColHead &
               "_CD <> @CD AND KAISYA_CD = @KAISYA_CD ORDER BY " & m_ColHead & "_CD"
    End Function

    Private Function CheckOther(ByVal PI_Sql As String, ByVal PI_Cd As String, ByRef PO_Found As String, ByRef PO_ErrMsg As String,
                                Optional ByVal PI_CaseOnly As Boolean = False, Optional ByVal PI_Val As String = "") As Integer
        ' The master name is used by ReadRows in its read-failure message.
        Return FindOther(m_Com01, PI_Sql, PI_Cd, PI_Val, PI_CaseOnly, m_Nm & "マスタ", PO_Found, PO_ErrMsg)
    End Function
#End Region

#Region "追加・更新・削除"
    ''' <summary>追加（CNTER 0）。履歴に追加を残す。</summary>
    Public Function FncInsert(ByRef PI_Struct As TData, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' PI_CanCommit is passed ByRef but never changed.
        Return WriteStruct(PI_Struct, True, PI_CanCommit, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' 更新：行をロックして CNTER を比べ（違えば FNC_NG_PRCNT、ないときは FNC_NG_DELETE）、
    ''' 更新前を履歴に、更新して CNTER + 1、更新後を履歴に。
    ''' </summary>
    Public Function FncUpdate(ByRef PI_Struct As TData, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        Return WriteStruct(PI_Struct, False, PI_CanCommit, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' GetKeys pulls the code and CNTER out of the struct; the parent code is not needed for
    ''' writing.
    ''' </summary>
    Private Function WriteStruct(ByRef PI_Struct As TData, ByVal PI_Insert As Boolean, ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        Dim cd As String = "", oyaCd As String = "", cnter As Integer
        GetKeys(PI_Struct, cd, oyaCd, cnter)
        ' An insert passes -1 so no counter is compared; an update passes the struct's CNTER,
        ' which FncLockMyRec compares with the row. WriteParams must supply every @column of
        ' m_WriteCols plus @TRK_YMD and @KAISYA_CD, because WriteRec adds no parameters of its
        ' own.
        Return WriteRec(m_Com01, m_Tbl, m_ColHead & "_CD", m_WriteCols, WriteParams(PI_Struct), cd, If(PI_Insert, -1, cnter), PI_Insert, PI_CanCommit,
                        m_Nm & "マスタ　" & m_Nm & "コード", AddressOf FncInsertRireki, AddressOf FncLockMyRec, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' 削除：使用チェック（使用中は FNC_NG_USE）、ロック、削除前を履歴に、削除、関連マスタの削除。
    ''' </summary>
    Public Function FncDelete(ByVal PI_Cd As String, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' Anything other than FNC_OK, including FNC_NG_USE, returns before any transaction, lock
        ' or delete.
        Dim rtn As Integer = FncDeleteCheck(PI_Cd, PO_ErrMsg)
        If rtn <> Com01Def.FNC_OK Then Return rtn
        Return DeleteRec(m_Com01, m_Tbl, m_ColHead & "_CD", m_OtherTbls, PI_Cd, PI_CanCommit, m_Nm & "マスタ　" & m_Nm & "コード",
                         AddressOf FncInsertRireki, AddressOf FncLockMyRec, PO_ErrMsg)
    End Function

    ''' <summary>使用チェック：伝票・納入先（直送先）、または他の取引先の親に使われていれば FNC_NG_USE。</summary>
    Public Function FncDeleteCheck(ByVal PI_Cd As String, ByRef PO_ErrMsg As String) As Integer
        ' UseCheck stops at the first table that contains the code and names that table in
        ' PO_ErrMsg.
        Dim rtn As Integer = UseCheck(m_Com01, m_UseTbls, PI_Cd, "この" & m_Nm, m_Nm & "コード", PO_ErrMsg)
        If rtn <> Com01Def.FNC_OK Then Return rtn
        Dim users As String = ""
        rtn = FncCheckOyaSiyo(PI_Cd, users, PO_ErrMsg)
        ' Only -100 is turned into FNC_NG_USE with a message listing the child records; FNC_OK and
        ' FNC_NG from FindOther pass through unchanged.
        If rtn = -100 Then
            PO_ErrMsg = "この" & m_Nm & "は他の" & m_Nm & "の" & m_OyaNm & "に指定されているため削除できません(" & m_Nm & "コード[" & PI_Cd & "])" & vbCrLf & users
            Return Com01Def.FNC_NG_USE
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' 自レコードをロックする（呼び出し元のトランザクションの中で）。PI_OldCnter が -1 でなければ CNTER を比べる。
    ''' 戻り値 FNC_OK、CNTER 違い FNC_NG_PRCNT、なし FNC_NG_DELETE、異常 FNC_NG。
    ''' </summary>
    Public Function FncLockMyRec(ByVal PI_Cd As String, ByRef PO_ErrMsg As String, Optional ByVal PI_OldCnter As Integer = -1) As Integer
        ' UPDLOCK holds only until the surrounding transaction ends, so this is meaningful only
        ' inside one, as in WriteRec and DeleteRec.
        Return LockRec(m_Com01, m_Tbl, m_ColHead & "_CD", PI_Cd, PI_OldCnter, m_Nm & "マスタ　" & m_Nm & "コード", PO_ErrMsg)
    End Function

    ''' <summary>履歴：マスタの今の行を履歴の表に写す。</summary>
    Private Function FncInsertRireki(ByVal PI_Cd As String, ByVal PI_LogKbn As defLogFl, ByVal PI_NewCnter As Integer, ByRef PO_ErrMsg As String) As Integer
        ' A copy is made so that AddRange does not grow m_WriteCols itself.
        Dim cols As New List(Of String)(m_WriteCols)
        cols.AddRange(m_OtherCols)
        ' The log table name is "MR" plus the table name without its first letter, plus "_LOG":
        ' M32_TOKSK gives MR32_TOKSK_LOG.
        Return InsertRireki(m_Com01, m_Tbl, "MR" & m_Tbl.Substring(1) & "_LOG", m_ColHead & "_CD", cols, PI_Cd, PI_LogKbn, PI_NewCnter,
                            m_Nm & "マスタ履歴　" & m_Nm & "コード", PO_ErrMsg)
    End Function
#End Region

End Class

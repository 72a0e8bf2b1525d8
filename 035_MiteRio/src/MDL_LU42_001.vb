Option Explicit On

Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' 合計集計表の条件、保存した条件（帳票種類：運用設定マスタ C15_UNYO に PG_ID・TAN_CD '' で
''' "Joken&lt;番号&gt;_&lt;項目&gt;" のキーごと）の読み書き、売上伝票（D11・D12）または仕入伝票（D31・D32）の
''' 集計項目ごとの合計（合計集計表形式）と、集計項目１×集計項目２の表（クロス集計表形式）。
''' </summary>
Public Module MDL_LU42_001

    ''' <summary>出力書式（cboSyosiki の Tag、並び）</summary>
    Public Enum enmSyosiki
        ''' <summary>
        ''' The enum values equal the positions in cboSyosiki. SyosikiChanged compares SelectedIndex
        ''' with Cross directly.
        ''' </summary>
        Gokei = 0               '合計集計表形式
        Cross = 1               'クロス集計表形式
    End Enum

    ''' <summary>対象伝票（cboDenpyo の Tag、並び）</summary>
    Public Enum enmDenpyo
        ''' <summary>
        ''' DenpyoChanged compares the combo Tag with Uri. SaveJoken_ToDB stores the value as its
        ''' integer.
        ''' </summary>
        Uri = 0                 '売上
        Sir = 1                 '仕入
    End Enum

    ''' <summary>集計項目（cboSyukei1～4 の Tag）。0 は未選択。</summary>
    Public Enum enmSyukei
        ''' <summary>
        ''' 0 means no selection. LevelCount counts only the leading non-zero items.
        ''' </summary>
        None = 0
        Toksk = 1               '得意先（売上）
        Sirsk = 2               '仕入先（仕入）
        Hin = 3                 '商品
        HinBnr1 = 4             '商品分類１
        Tanto = 5               '担当者
        Buka = 6                '部課
        Jigyou = 7              '事業所
        DenYmd = 8              '伝票日付
        DenYm = 9               '伝票年月
    End Enum

    ''' <summary>集計項目の名前と見出し。CdFmt が 0 ならコードと名称、1 なら値だけ（名称なし）。</summary>
    Public Structure typSyukeiItem
        Public Cd As enmSyukei
        Public Nm As String
        Public CdStr As String
        Public NmStr As String
        Public CdFmt As Integer
        Public Uri As Boolean
        Public Sir As Boolean
    End Structure

    ''' <summary>
    ''' The array order is the order of the aggregation combos after their blank entry. The Uri and
    ''' Sir flags choose which items each document type lists. The two date items have CdFmt 1 and
    ''' no name heading.
    ''' </summary>
    Public ReadOnly SyukeiItems() As typSyukeiItem = {
        New typSyukeiItem With {.Cd = enmSyukei.Toksk, .Nm = "得意先", .CdStr = "得意先コード", .NmStr = "得意先名", .Uri = True},
        New typSyukeiItem With {.Cd = enmSyukei.Sirsk, .Nm = "仕入先", .CdStr = "仕入先コード", .NmStr = "仕入先名", .Sir = True},
        New typSyukeiItem With {.Cd = enmSyukei.Hin, .Nm = "商品", .CdStr = "商品コード", .NmStr = "商品名", .Uri = True, .Sir = True},
        New typSyukeiItem With {.Cd = enmSyukei.HinBnr1, .Nm = "商品分類１", .CdStr = "商品分類１コード", .NmStr = "商品分類１名", .Uri = True, .Sir = True},
        New typSyukeiItem With {.Cd = enmSyukei.Tanto, .Nm = "担当者", .CdStr = "担当者コード", .NmStr = "担当者名", .Uri = True, .Sir = True},
        New typSyukeiItem With {.Cd = enmSyukei.Buka, .Nm = "部課", .CdStr = "部課コード", .NmStr = "部課名", .Uri = True, .Sir = True},
        New typSyukeiItem With {.Cd = enmSyukei.Jigyou, .Nm = "事業所", .CdStr = "事業所コード", .NmStr = "事業所名", .Uri = True, .Sir = True},
        New typSyukeiItem With {.Cd = enmSyukei.DenYmd, .Nm = "伝票日付", .CdStr = "伝票日付", .NmStr = "", .CdFmt = 1, .Uri = True, .Sir = True},
        New typSyukeiItem With {.Cd = enmSyukei.DenYm, .Nm = "伝票年月", .CdStr = "伝票年月", .NmStr = "", .CdFmt = 1, .Uri = True, .Sir = True}}

    ''' <summary>出力項目（lstOutputItem の並び）。累計は表の並びでの累計、率・平均単価は行ごとに計算する。</summary>
    Public ReadOnly OutputItems_Uri() As String = {"純売上数量", "純売上金額", "原価金額", "粗利金額", "粗利率", "平均売上単価", "純売上数量累計", "純売上金額累計", "粗利金額累計"}
    ''' <summary>
    ''' Output names are matched by substring in CanSort, OutputKeta and ItemValue. A renamed item
    ''' must keep words such as 数量, 単価, 率, 平均 and 累計 to be handled the same way.
    ''' </summary>
    Public ReadOnly OutputItems_Sir() As String = {"純仕入数量", "純仕入金額", "平均仕入単価", "純仕入数量累計", "純仕入金額累計"}

    ''' <summary>保存した条件（帳票種類）の名前と番号</summary>
    Public Structure typTyohyo
        Public No As Integer
        Public Nm As String
    End Structure

    ''' <summary>合計集計表の条件（画面・詳細設定が書き、データ取得と出力が読む）</summary>
    Public Class Joken
        Public JokenNm As String
        Public Syosiki As Integer
        Public TaisyoDen As enmDenpyo
        ''' <summary>
        ''' Syukei, CodeOn, SortItem, SortType and the three heading arrays hold four elements (0 to
        ''' 3), one per aggregation level.
        ''' </summary>
        Public Syukei(3) As Integer
        Public CodeOn(3) As Boolean
        ''' <summary>
        ''' GokeiOn(l) asks for a subtotal whenever aggregation item l+1 changes. It only has effect
        ''' when a lower level exists.
        ''' </summary>
        Public GokeiOn(2) As Boolean
        Public KaiSheetOn As Boolean
        Public Zeikomi As Boolean
        Public ZeiSyutuHou As Integer           '1：調整税出力（明細の税）、0：一括税出力（一括税の按分）
        Public OyakoSyuyaku As Boolean          '得意先を親（請求先）にまとめる
        Public OutputItem As List(Of String)
        ''' <summary>
        ''' Holds decimal places as strings, parallel to OutputItem by index.
        ''' </summary>
        Public OutputItemKeta As List(Of String)
        Public SortItem(3) As String            '並び順の列（SYUKEI_CDn または出力項目名）
        Public SortType(3) As String            'ASC / DESC
        Public DenYmdFr As String
        Public DenYmdTo As String
        Public FilePath As String
        Public SyukeiCdFmt(3) As Integer
        Public SyukeiCdStr(3) As String
        Public SyukeiNmStr(3) As String
        '画面の範囲指定
        Public JigyouCd As String
        Public TokskCdFr As String
        Public TokskCdTo As String
        Public HinCdFr As String
        Public HinCdTo As String
        '詳細設定（FRM_LU42_002）
        Public DenkuCd As String
        Public TanCd As String
        Public BukaCd As String

        ''' <summary>
        ''' The arrays are allocated when they are declared, but both lists stay Nothing until
        ''' Initialize runs, so call it before first use.
        ''' </summary>
        Public Sub Initialize()
            JokenNm = ""
            Syosiki = enmSyosiki.Gokei
            TaisyoDen = enmDenpyo.Uri
            For i As Integer = 0 To 3
                Syukei(i) = enmSyukei.None
                CodeOn(i) = False
                SortItem(i) = ""
                SortType(i) = "ASC"
                SyukeiCdFmt(i) = 0
                SyukeiCdStr(i) = ""
                SyukeiNmStr(i) = ""
            Next
            For i As Integer = 0 To 2
                GokeiOn(i) = False
            Next
            KaiSheetOn = False
            Zeikomi = False
            ZeiSyutuHou = 0
            OyakoSyuyaku = False
            OutputItem = New List(Of String)
            OutputItemKeta = New List(Of String)
            DenYmdFr = ""
            DenYmdTo = ""
            FilePath = ""
            JigyouCd = ""
            TokskCdFr = ""
            TokskCdTo = ""
            HinCdFr = ""
            HinCdTo = ""
            DenkuCd = ""
            TanCd = ""
            BukaCd = ""
        End Sub
    End Class

    ''' <summary>出力項目の桁（小数点以下の桁数）：数量は数量の表示桁、単価は単価の表示桁、率は 1、金額は 0</summary>
    Public Function OutputKeta(ByVal PI_Item As String) As String
        ' The order of the checks matters. 純売上数量累計 gets quantity digits, 平均売上単価 gets unit price
        ' digits, 粗利率 gets "1", and 粗利金額累計 falls through to "0".
        If PI_Item.IndexOf("数量") >= 0 Then Return CStr(gKetaSUR_SYOSU_DISP)
        If PI_Item.IndexOf("単価") >= 0 Then Return CStr(gKetaTANKA_SYOSU_DISP)
        If PI_Item.IndexOf("率") >= 0 Then Return "1"
        Return "0"
    End Function

#Region "保存した条件"

    ''' <summary>
    ''' The name row's key is the prefix plus JokenNm. For example, Prefix(3) gives
    ''' "Joken3_JokenNm", the same key SaveJoken_ToDB writes for JokenNm.
    ''' </summary>
    Private Const C_KEY_NM As String = "_JokenNm"

    Private Function Prefix(ByVal PI_No As Integer) As String
        ' The trailing underscore keeps the prefix for condition 1 from matching keys of condition
        ' 12.
        Return "Joken" & PI_No & "_"
    End Function

    ''' <summary>
    ''' 保存した条件 PI_JokenNo を m_joken に読む。保存されていなければ m_jokenNo を 0 にして 0。エラーは -255（PO_ErrMsg）。
    ''' </summary>
    Public Function ReadJoken_FromDB(ByVal PI_JokenNo As Integer, ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            Dim ds As New DataSet
            ' Only rows whose key starts with this condition's prefix are requested.
            Dim ret As Integer = FK12.ReadUserJoken(Prefix(PI_JokenNo), ds, PO_ErrMsg)
            If ret < 0 Then Return -255
            ' This return value takes the not-saved path: m_jokenNo becomes 0 and m_joken is left
            ' unchanged.
            If ret = 15 Then
                m_jokenNo = 0
                Return 0
            End If
            Dim vals As New Dictionary(Of String, String)
            For Each r As DataRow In ds.Tables(0).Rows
                ' The prefix is stripped so lookups use bare names. For example, "Joken3_Syosiki"
                ' becomes "Syosiki".
                vals(CStr(r("UNYO_KEY")).Substring(Prefix(PI_JokenNo).Length)) = r("UNYO_VAL").ToString()
            Next
            ' A missing key reads as "", so conditions saved with fewer keys still load.
            Dim v As Func(Of String, String) = Function(k) If(vals.ContainsKey(k), vals(k), "")
            ' List values are tab-joined. An empty value becomes an empty array rather than one
            ' empty element, so OutputItem does not gain a blank name.
            Dim lst As Func(Of String, String()) = Function(k) If(v(k) = "", New String() {}, v(k).Split(ControlChars.Tab))
            ' Initialize runs first so missing keys keep their defaults. The range fields and the
            ' heading arrays are not stored, so they come back empty until SetJoken fills them.
            m_joken.Initialize()
            With m_joken
                .JokenNm = v("JokenNm")
                ' Val returns 0 for "" or non-numeric text, so missing numbers read as Gokei, Uri
                ' and None.
                .Syosiki = CInt(Val(v("Syosiki")))
                .TaisyoDen = CType(CInt(Val(v("TaisyoDen"))), enmDenpyo)
                For i As Integer = 0 To 3
                    ' ElementAtOrDefault gives Nothing past the end of a short list, which reads
                    ' as 0 here, "" or "ASC" below, and False for the flags.
                    .Syukei(i) = CInt(Val(lst("Syukei").ElementAtOrDefault(i)))
                    .CodeOn(i) = lst("CodeOn").ElementAtOrDefault(i) = "1"
                    .SortItem(i) = If(lst("SortItem").ElementAtOrDefault(i), "")
                    .SortType(i) = If(lst("SortType").ElementAtOrDefault(i), "ASC")
                Next
                For i As Integer = 0 To 2
                    .GokeiOn(i) = lst("GokeiOn").ElementAtOrDefault(i) = "1"
                Next
                .KaiSheetOn = v("KaiSheetOn") = "1"
                .Zeikomi = v("Zeikomi") = "1"
                .ZeiSyutuHou = CInt(Val(v("ZeiSyutuHou")))
                .OyakoSyuyaku = v("OyakoSyuyaku") = "1"
                .OutputItem = lst("OutputItem").ToList()
                .OutputItemKeta = lst("OutputItemKeta").ToList()
                .DenkuCd = v("DenkuCd")
                .TanCd = v("TanCd")
                .BukaCd = v("BukaCd")
            End With
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New StackTrace().GetFrame(0).GetMethod.Name
            Return -255
        End Try
    End Function

    ''' <summary>保存した条件の名前と番号を番号順に PO_List に。0、またはエラー -255（PO_ErrMsg）。</summary>
    Public Function ReadJokenNm_FromDB(ByRef PO_List As List(Of typTyohyo), ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            Dim ds As New DataSet
            ' TAN_CD '' marks conditions shared by every user of this program. The key pattern
            ' selects only the name rows.
            If gcnnMain.ExecuteAdapter("SELECT UNYO_KEY, UNYO_VAL FROM C15_UNYO WHERE KAISYA_CD = @KAISYA_CD AND PG_ID = @PG_ID AND TAN_CD = '' " &
                                       "AND UNYO_KEY LIKE @KEY", ds, "",
                                       New SqlParameter("@KAISYA_CD", gstrKaiCd), New SqlParameter("@PG_ID", gstrPgID),
                                       New SqlParameter("@KEY", "Joken%" & C_KEY_NM)) < 0 Then
                PO_ErrMsg = "運用設定マスタの読込みに失敗しました" & vbCrLf & gcnnMain.ErrMsg
                Return -255
            End If
            ' A fresh list is returned even when no rows match.
            PO_List = New List(Of typTyohyo)
            For Each r As DataRow In ds.Tables(0).Rows
                Dim key As String = CStr(r("UNYO_KEY"))
                Dim no As Integer
                ' "Joken" is 5 characters and C_KEY_NM is 8. For "Joken12_JokenNm" (15 characters)
                ' this takes 15-5-8 = 2 characters, "12". Keys whose middle is not a positive
                ' integer are dropped.
                If Integer.TryParse(key.Substring(5, key.Length - 5 - C_KEY_NM.Length), no) AndAlso no > 0 Then
                    PO_List.Add(New typTyohyo With {.No = no, .Nm = r("UNYO_VAL").ToString()})
                End If
            Next
            ' Rows come back from the query in no guaranteed order, so they are sorted by number
            ' for the menu.
            PO_List.Sort(Function(a, b) a.No.CompareTo(b.No))
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New StackTrace().GetFrame(0).GetMethod.Name
            Return -255
        End Try
    End Function

    ''' <summary>
    ''' m_joken を条件 PIO_JokenNo として保存する（0 なら新しい番号を取って PIO_JokenNo に返す）。PI_Delete なら
    ''' その条件を消す。0、またはエラー -255（PO_ErrMsg）。
    ''' </summary>
    Public Function SaveJoken_ToDB(ByRef PIO_JokenNo As Integer, ByVal PI_Delete As Boolean, ByRef PO_ErrMsg As String) As Integer
        Dim inTran As Boolean = False
        Try
            PO_ErrMsg = ""
            Dim no As Integer = PIO_JokenNo
            ' A new number is taken only when saving an unsaved condition. A delete uses the
            ' number it is given.
            If Not PI_Delete AndAlso no = 0 Then
                If FK12.GetNewJokenNo(no, PO_ErrMsg) < 0 Then Return -255
            End If
            ' The delete and all key writes run in one transaction, so a failure partway leaves
            ' the earlier rows in place after the rollback.
            If gcnnMain.BeginTrans() < 0 Then
                PO_ErrMsg = gcnnMain.ErrMsg
                Return -255
            End If
            inTran = True
            Dim pre As String = Prefix(no)
            ' Every key with the prefix is deleted before writing. Keys that are no longer written
            ' then cannot linger, and a delete removes the whole condition including its name row.
            If gcnnMain.RunSql("DELETE FROM C15_UNYO WHERE KAISYA_CD = @KAISYA_CD AND PG_ID = @PG_ID AND TAN_CD = '' AND LEFT(UNYO_KEY, @LEN) = @PREFIX", 0,
                               New SqlParameter("@KAISYA_CD", gstrKaiCd), New SqlParameter("@PG_ID", gstrPgID),
                               New SqlParameter("@LEN", pre.Length), New SqlParameter("@PREFIX", pre)) < 0 Then
                PO_ErrMsg = "運用設定マスタの削除に失敗しました" & vbCrLf & gcnnMain.ErrMsg
                Return -255
            End If
            If Not PI_Delete Then
                ' Flags are stored as "1" or "0", matching the = "1" tests in ReadJoken_FromDB.
                Dim b As Func(Of Boolean, String) = Function(f) If(f, "1", "0")
                Dim keys As New List(Of String())
                With m_joken
                    keys.Add({"JokenNm", .JokenNm})
                    keys.Add({"Syosiki", CStr(.Syosiki)})
                    keys.Add({"TaisyoDen", CStr(CInt(.TaisyoDen))})
                    ' Integers are joined with tabs. For example, 商品 then 担当者 with two blanks is
                    ' stored as 3, 5, 0, 0 separated by tabs.
                    keys.Add({"Syukei", String.Join(vbTab, .Syukei)})
                    keys.Add({"CodeOn", String.Join(vbTab, .CodeOn.Select(b))})
                    keys.Add({"GokeiOn", String.Join(vbTab, .GokeiOn.Select(b))})
                    keys.Add({"KaiSheetOn", b(.KaiSheetOn)})
                    keys.Add({"Zeikomi", b(.Zeikomi)})
                    keys.Add({"ZeiSyutuHou", CStr(.ZeiSyutuHou)})
                    keys.Add({"OyakoSyuyaku", b(.OyakoSyuyaku)})
                    keys.Add({"OutputItem", String.Join(vbTab, .OutputItem)})
                    keys.Add({"OutputItemKeta", String.Join(vbTab, .OutputItemKeta)})
                    keys.Add({"SortItem", String.Join(vbTab, .SortItem)})
                    keys.Add({"SortType", String.Join(vbTab, .SortType)})
                    keys.Add({"DenkuCd", .DenkuCd})
                    keys.Add({"TanCd", .TanCd})
                    keys.Add({"BukaCd", .BukaCd})
                End With
                For Each kv As String() In keys
                    ' The first failed write returns -255, and Finally rolls back because inTran
                    ' is still True.
                    If FK01_WriteUnyoInfo(gstrPgID, "", pre & kv(0), kv(1), PO_ErrMsg, True, True, "", "", "") < 0 Then Return -255
                Next
            End If
            If gcnnMain.Commit() < 0 Then
                PO_ErrMsg = gcnnMain.ErrMsg
                Return -255
            End If
            ' inTran is cleared only after a successful commit, so Finally does not roll back
            ' committed data.
            inTran = False
            ' The new number reaches the caller only after the commit has succeeded.
            PIO_JokenNo = no
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New StackTrace().GetFrame(0).GetMethod.Name
            Return -255
        Finally
            If inTran Then gcnnMain.RollBack()
        End Try
    End Function

#End Region

#Region "データ取得"

    ''' <summary>集計 1 行分の値</summary>
    Private Class typSum
        ''' <summary>
        ''' Cd and Nm hold four elements, one per aggregation level. Unused levels are set to "" by
        ''' ReadSums.
        ''' </summary>
        Public Cd(3) As String
        Public Nm(3) As String
        Public Sur As Decimal
        Public Kin As Decimal                   '金額（税込の指定なら税込）
        Public Nuki As Decimal                  '税抜金額
        Public Gen As Decimal                   '原価（税抜）
        ''' <summary>
        ''' Subtotal rows show running totals in FillItems but never add to them.
        ''' </summary>
        Public IsKei As Boolean                 '小計の行

        ''' <summary>
        ''' Only the four amounts are added. The codes and names of the target are kept.
        ''' </summary>
        Public Sub Add(ByVal PI_Src As typSum)
            Sur += PI_Src.Sur
            Kin += PI_Src.Kin
            Nuki += PI_Src.Nuki
            Gen += PI_Src.Gen
        End Sub
    End Class

    ''' <summary>集計項目のコードと名称の SQL の式</summary>
    Private Sub SyukeiSql(ByVal PI_Syukei As Integer, ByRef PO_Cd As String, ByRef PO_Nm As String)
        ' The table aliases must match joins in MakeSql. TKO exists only in the sales SQL and SR
        ' only in the purchase SQL, which matches the Uri and Sir flags in SyukeiItems.
        Select Case CType(PI_Syukei, enmSyukei)
            Case enmSyukei.Toksk
                PO_Cd = TokskCdSql()
                PO_Nm = "TKO.TOKSK_RM"
            Case enmSyukei.Sirsk
                PO_Cd = "H.SIRSK_CD"
                PO_Nm = "SR.SIRSK_RM"
            Case enmSyukei.Hin
                PO_Cd = "B.HIN_CD"
                PO_Nm = "HN.HIN_RM"
            Case enmSyukei.HinBnr1
                PO_Cd = "ISNULL(HN.HIN_BNR_CD1, '')"
                PO_Nm = "HB.HIN_BNR_NM"
            Case enmSyukei.Tanto
                PO_Cd = "H.TAN_CD"
                PO_Nm = "TN.TAN_RM"
            Case enmSyukei.Buka
                PO_Cd = "H.BUKA_CD"
                PO_Nm = "BK.BUKA_NM"
            Case enmSyukei.Jigyou
                PO_Cd = "H.JIGYOU_CD"
                PO_Nm = "JG.JIGYOU_RM"
            Case enmSyukei.DenYmd
                PO_Cd = "H.DEN_YMD"
                ' Dates have no name, so a constant empty string stands in as the name expression.
                PO_Nm = "''"
            Case enmSyukei.DenYm
                PO_Cd = "LEFT(H.DEN_YMD, 6)"
                PO_Nm = "''"
            ' None produces empty expressions. Callers only pass levels that have a selection.
            Case Else
                PO_Cd = ""
                PO_Nm = ""
        End Select
    End Sub

    ''' <summary>得意先の式：親子集約なら請求先（あれば）</summary>
    Private Function TokskCdSql() As String
        ' The same expression is used for grouping and for the TKO join, so aggregated rows are
        ' named after the billing customer. TK is the customer row on the document itself.
        If m_joken.OyakoSyuyaku Then Return "CASE WHEN ISNULL(TK.SEQSK_CD, '') <> '' THEN TK.SEQSK_CD ELSE H.TOKSK_CD END"
        Return "H.TOKSK_CD"
    End Function

    ''' <summary>
    ''' 集計項目（PI_Levels 個）ごとの数量・金額・税抜金額・原価を読む SQL（列 CD1～・NM1～・SUR・KIN・NUKI・GEN）。
    ''' 伝票日付・事業所・得意先（仕入先）・商品の範囲、詳細設定の伝区・担当者・部課で絞る。税の伝区の行は入れない。
    ''' </summary>
    Private Function MakeSql(ByVal PI_Levels As Integer, ByVal PO_Prms As List(Of SqlParameter)) As String
        Dim uri As Boolean = (m_joken.TaisyoDen = enmDenpyo.Uri)
        Dim sb As New StringBuilder
        Dim grp As New List(Of String)
        sb.Append("SELECT ")
        For i As Integer = 0 To PI_Levels - 1
            Dim cd As String = "", nm As String = ""
            SyukeiSql(m_joken.Syukei(i), cd, nm)
            ' Names are wrapped in MAX because grouping is only by code. For 商品 at level 1 this
            ' emits "B.HIN_CD AS CD1, MAX(ISNULL(HN.HIN_RM, '')) AS NM1, ".
            sb.Append(cd & " AS CD" & (i + 1) & ", MAX(ISNULL(" & nm & ", '')) AS NM" & (i + 1) & ", ")
            grp.Add(cd)
        Next
        ' The default amount is tax-excluded, and tax is added only when 税込 is on.
        Dim kin As String = "B.ZEIOFF"
        If m_joken.Zeikomi Then
            If m_joken.ZeiSyutuHou = 1 Then
                ' 調整税出力：明細の税（仕入は明細に税の列がないので、税込みの明細金額）
                kin = If(uri, "B.ZEIOFF + B.ZEI", "B.KIN")
            Else
                ' 一括税出力：伝票の一括税の按分
                kin = "B.ZEIOFF + B.IKKATUZEI"
            End If
        End If
        ' NUKI is always tax-excluded, because the margin and margin rate in ItemValue use it.
        ' Purchases have no cost column, so GEN is 0 for them.
        sb.AppendLine(" SUM(B.SUR) AS SUR, SUM(" & kin & ") AS KIN, SUM(B.ZEIOFF) AS NUKI, SUM(" & If(uri, "B.GEN_ZEIOFF", "0") & ") AS GEN ")
        If uri Then
            sb.AppendLine("FROM D11_URI_HD H INNER JOIN D12_URI_BD B ON B.KAISYA_CD = H.KAISYA_CD AND B.DATA_NO = H.DATA_NO ")
            sb.AppendLine(" LEFT JOIN M32_TOKSK TK ON TK.KAISYA_CD = H.KAISYA_CD AND TK.TOKSK_CD = H.TOKSK_CD ")
            sb.AppendLine(" LEFT JOIN M32_TOKSK TKO ON TKO.KAISYA_CD = H.KAISYA_CD AND TKO.TOKSK_CD = " & TokskCdSql() & " ")
        Else
            sb.AppendLine("FROM D31_SIR_HD H INNER JOIN D32_SIR_BD B ON B.KAISYA_CD = H.KAISYA_CD AND B.DATA_NO = H.DATA_NO ")
            sb.AppendLine(" LEFT JOIN M42_SIRSK SR ON SR.KAISYA_CD = H.KAISYA_CD AND SR.SIRSK_CD = H.SIRSK_CD ")
        End If
        sb.AppendLine(" LEFT JOIN C06_DENKU DK ON DK.KAISYA_CD = B.KAISYA_CD AND DK.DENKU_CD = B.DENKU_CD ")
        sb.AppendLine(" LEFT JOIN M52_HIN HN ON HN.KAISYA_CD = B.KAISYA_CD AND HN.HIN_CD = B.HIN_CD ")
        sb.AppendLine(" LEFT JOIN M51_HIN_BNR HB ON HB.KAISYA_CD = B.KAISYA_CD AND HB.HIN_BNR_KBN = '1' AND HB.HIN_BNR_CD = HN.HIN_BNR_CD1 ")
        sb.AppendLine(" LEFT JOIN M29_TANTO TN ON TN.KAISYA_CD = H.KAISYA_CD AND TN.TAN_CD = H.TAN_CD ")
        sb.AppendLine(" LEFT JOIN M28_BUKA BK ON BK.KAISYA_CD = H.KAISYA_CD AND BK.BUKA_CD = H.BUKA_CD ")
        sb.AppendLine(" LEFT JOIN M20_JIGYOUSYO JG ON JG.KAISYA_CD = H.KAISYA_CD AND JG.JIGYOU_CD = H.JIGYOU_CD ")
        ' Rows whose document kind is flagged as a tax kind are excluded. ISNULL keeps rows whose
        ' kind has no master row.
        sb.AppendLine("WHERE H.KAISYA_CD = @KAISYA_CD AND ISNULL(DK.ZEIDEN_FL, 0) = 0 ")
        PO_Prms.Add(New SqlParameter("@KAISYA_CD", gstrKaiCd))
        Dim tok As String = If(uri, "H.TOKSK_CD", "H.SIRSK_CD")
        With m_joken
            ' Each pair is a condition and its value. Pairs with a blank value add neither text
            ' nor parameter.
            For Each c As String() In {New String() {"H.DEN_YMD >= @DEN_YMD_FR", .DenYmdFr}, New String() {"H.DEN_YMD <= @DEN_YMD_TO", .DenYmdTo},
                                       New String() {"H.JIGYOU_CD = @JIGYOU_CD", .JigyouCd},
                                       New String() {tok & " >= @TOK_FR", .TokskCdFr}, New String() {tok & " <= @TOK_TO", .TokskCdTo},
                                       New String() {"B.HIN_CD >= @HIN_FR", .HinCdFr}, New String() {"B.HIN_CD <= @HIN_TO", .HinCdTo},
                                       New String() {"B.DENKU_CD = @DENKU_CD", .DenkuCd}, New String() {"H.TAN_CD = @TAN_CD", .TanCd},
                                       New String() {"H.BUKA_CD = @BUKA_CD", .BukaCd}}
                If If(c(1), "").Trim() = "" Then Continue For
                sb.AppendLine(" AND " & c(0) & " ")
                ' The parameter name is the text from '@' onward. For example, "H.DEN_YMD >=
                ' @DEN_YMD_FR" gives "@DEN_YMD_FR". PO_Prms is the caller's list, so it receives
                ' the parameters.
                PO_Prms.Add(New SqlParameter(c(0).Substring(c(0).IndexOf("@"c)), c(1).Trim()))
            Next
        End With
        ' With no levels there is no GROUP BY, and the query returns a single overall row.
        If grp.Count > 0 Then sb.AppendLine("GROUP BY " & String.Join(", ", grp))
        Return sb.ToString()
    End Function

    ''' <summary>集計項目ごとの合計を読む（PI_Levels 個の集計項目のコード・名称を整えて）</summary>
    Private Function ReadSums(ByVal PI_Levels As Integer, ByRef PO_Sums As List(Of typSum), ByRef PO_ErrMsg As String) As Integer
        Dim prms As New List(Of SqlParameter)
        Dim ds As New DataSet
        ' Arguments are evaluated left to right, so MakeSql has filled prms before prms.ToArray()
        ' runs.
        If gcnnMain.ExecuteAdapter(MakeSql(PI_Levels, prms), ds, "SUM", prms.ToArray()) < 0 Then
            PO_ErrMsg = If(m_joken.TaisyoDen = enmDenpyo.Uri, "売上", "仕入") & "データの読込みに失敗しました" & vbCrLf & gcnnMain.ErrMsg
            Return -255
        End If
        PO_Sums = New List(Of typSum)
        For Each r As DataRow In ds.Tables("SUM").Rows
            Dim s As New typSum With {.Sur = CDec(r("SUR")), .Kin = CDec(r("KIN")), .Nuki = CDec(r("NUKI")), .Gen = CDec(r("GEN"))}
            For i As Integer = 0 To 3
                ' Every level starts as "", so unused levels compare and print as empty strings
                ' rather than Nothing.
                s.Cd(i) = ""
                s.Nm(i) = ""
                If i >= PI_Levels Then Continue For
                s.Cd(i) = r("CD" & (i + 1)).ToString()
                s.Nm(i) = r("NM" & (i + 1)).ToString()
                ' 日付・年月は表示の形に（名称はない）
                Select Case CType(m_joken.Syukei(i), enmSyukei)
                    Case enmSyukei.DenYmd
                        ' An 8-character yyyymmdd value gets slashes after the 4th and 6th
                        ' characters. Other lengths are left as they are.
                        If s.Cd(i).Length = 8 Then s.Cd(i) = s.Cd(i).Substring(0, 4) & "/" & s.Cd(i).Substring(4, 2) & "/" & s.Cd(i).Substring(6, 2)
                    Case enmSyukei.DenYm
                        ' A 6-character year-month value gets a slash after the 4th character.
                        If s.Cd(i).Length = 6 Then s.Cd(i) = s.Cd(i).Substring(0, 4) & "/" & s.Cd(i).Substring(4, 2)
                End Select
            Next
            PO_Sums.Add(s)
        Next
        Return 0
    End Function

    ''' <summary>出力項目の値（累計は呼出元が足す）</summary>
    Private Function ItemValue(ByVal PI_Item As String, ByVal PI_Sum As typSum) As Decimal
        ' The cumulative word is removed so the base value is computed. For example, 純売上金額累計 is
        ' handled as 純売上金額, which gives Kin.
        Dim item As String = PI_Item.Replace("累計", "")
        With PI_Sum
            If item = "粗利率" Then
                ' The margin rate uses tax-excluded amounts. For example, Nuki 1000 and Gen 700
                ' give 30.0. When Nuki is 0 the result is 0.
                Return If(.Nuki = 0D, 0D, Math.Round((.Nuki - .Gen) / .Nuki * 100D, 1, MidpointRounding.AwayFromZero))
            ElseIf item.IndexOf("平均") >= 0 AndAlso item.IndexOf("単価") >= 0 Then
                ' The average price divides Kin, which includes tax when 税込 is on, by quantity and
                ' rounds to the unit price digits. A quantity of 0 gives 0.
                Return If(.Sur = 0D, 0D, Math.Round(.Kin / .Sur, gKetaTANKA_SYOSU_DISP, MidpointRounding.AwayFromZero))
            ElseIf item.IndexOf("数量") >= 0 Then
                Return .Sur
            ElseIf item = "原価金額" Then
                Return .Gen
            ElseIf item = "粗利金額" Then
                Return .Nuki - .Gen
            End If
            ' Names not matched above, such as 純売上金額 and 純仕入金額, return Kin.
            Return .Kin
        End With
    End Function

    ''' <summary>列 PI_KeyCols（文字）と出力項目（Decimal）の表</summary>
    Private Function NewTable(ByVal PI_Name As String, ByVal PI_KeyCols As IEnumerable(Of String)) As DataTable
        Dim dt As New DataTable(PI_Name)
        For Each c As String In PI_KeyCols
            dt.Columns.Add(c, GetType(String))
        Next
        ' Output columns are named after the items themselves, in OutputItem order.
        For Each item As String In m_joken.OutputItem
            dt.Columns.Add(item, GetType(Decimal))
        Next
        Return dt
    End Function

    ''' <summary>PI_Rows の順に出力項目を書く（累計は小計の行を除いて足していく）</summary>
    Private Sub FillItems(ByVal PI_Dt As DataTable, ByVal PI_Rows As List(Of DataRow), ByVal PI_Sums As List(Of typSum))
        ' Running totals start over on each call. PI_Rows and PI_Sums are matched by index.
        Dim rui As New Dictionary(Of String, Decimal)
        For n As Integer = 0 To PI_Rows.Count - 1
            For Each item As String In m_joken.OutputItem
                Dim v As Decimal = ItemValue(item, PI_Sums(n))
                If item.EndsWith("累計") Then
                    If Not rui.ContainsKey(item) Then rui(item) = 0D
                    ' For rows A(100), B(50), a subtotal of 150, then C(20), the cumulative column
                    ' reads 100, 150, 150, 170.
                    If Not PI_Sums(n).IsKei Then rui(item) += v
                    v = rui(item)
                End If
                PI_Rows(n)(item) = v
            Next
        Next
    End Sub

    ''' <summary>並び順（並び順の指定のうち表にある列、なければ集計項目のコード順）で PI_Sums を並べる</summary>
    Private Function SortSums(ByVal PI_Sums As List(Of typSum), ByVal PI_Levels As Integer, ByVal PI_KeyOf As Func(Of String, typSum, Object)) As List(Of typSum)
        Dim keys As New List(Of String())
        For j As Integer = 0 To 3
            Dim col As String = If(m_joken.SortItem(j), "")
            ' A sort choice is used only if the key function returns a value for it on the first
            ' row. Items the function does not handle are dropped. An empty list adds no choices.
            If col <> "" AndAlso PI_KeyOf(col, PI_Sums.FirstOrDefault()) IsNot Nothing Then keys.Add({col, If(m_joken.SortType(j), "ASC")})
        Next
        ' Ascending level codes follow as tie-breakers, after the user's sort choices.
        For i As Integer = 1 To PI_Levels
            keys.Add({"SYUKEI_CD" & i, "ASC"})
        Next
        Dim cmp As Comparison(Of typSum) =
            Function(a, b)
                For Each k As String() In keys
                    Dim x As Object = PI_KeyOf(k(0), a), y As Object = PI_KeyOf(k(0), b)
                    If x Is Nothing OrElse y Is Nothing Then Continue For
                    ' Codes compare ordinally as strings, and amounts compare as Decimal.
                    Dim c As Integer = If(TypeOf x Is String, String.CompareOrdinal(CStr(x), CStr(y)), CDec(x).CompareTo(CDec(y)))
                    If c <> 0 Then Return If(k(1) = "DESC", -c, c)
                Next
                Return 0
            End Function
        Dim lst As List(Of typSum) = PI_Sums.ToList()
        ' 安定した並べ替え（同じ値は読んだ順）
        Dim idx As List(Of Integer) = Enumerable.Range(0, lst.Count).ToList()
        idx.Sort(Function(a, b)
                     Dim c As Integer = cmp(lst(a), lst(b))
                     Return If(c <> 0, c, a.CompareTo(b))
                 End Function)
        Return idx.Select(Function(i) lst(i)).ToList()
    End Function

    ''' <summary>並べ替えのキー：SYUKEI_CDn はコード、出力項目（率・平均単価・累計を除く）はその値、ほかは Nothing</summary>
    Private Function SortKey(ByVal PI_Col As String, ByVal PI_Sum As typSum) As Object
        If PI_Sum Is Nothing Then Return Nothing
        If PI_Col.StartsWith("SYUKEI_CD") Then
            ' "SYUKEI_CD2" gives Substring(9) = "2", so i is 1. Numbers outside 1 to 4 return
            ' Nothing.
            Dim i As Integer = CInt(Val(PI_Col.Substring(9))) - 1
            Return If(i >= 0 AndAlso i <= 3, PI_Sum.Cd(i), Nothing)
        End If
        ' Columns not among the output items, and cumulative columns, return Nothing and are not
        ' used as sort keys.
        If Not m_joken.OutputItem.Contains(PI_Col) OrElse PI_Col.EndsWith("累計") Then Return Nothing
        Return ItemValue(PI_Col, PI_Sum)
    End Function

    ''' <summary>選ばれた集計項目の数（上から詰めて選ぶ）</summary>
    Private Function LevelCount() As Integer
        Dim n As Integer = 0
        ' Counting stops at the first None. For example, {3, 0, 5, 0} gives 1, and levels after a
        ' gap are ignored.
        While n < 4 AndAlso m_joken.Syukei(n) <> enmSyukei.None
            n += 1
        End While
        Return n
    End Function

    ''' <summary>
    ''' 合計集計表形式のデータを PO_Ds の 1 表に入れる。列は SYUKEI_CD1～4・SYUKEI_NM1～4（使わない集計項目は ""）と
    ''' 出力項目ごとの Decimal の列（列名は項目名）。並び順に並べ、合計出力の指定がある集計項目（下にまだ集計項目が
    ''' あるもの）は、その値が変わるところに小計の行（下の集計項目の名称に「小計」）を入れる。0、または -255（PO_ErrMsg）。
    ''' </summary>
    Public Function GetData_Gokei(ByRef PO_Ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            Dim levels As Integer = LevelCount()
            Dim sums As List(Of typSum) = Nothing
            If ReadSums(levels, sums, PO_ErrMsg) < 0 Then Return -255
            sums = SortSums(sums, levels, AddressOf SortKey)

            ' 小計の行を入れる：集計項目 l（とその上）の値が変わるところで、合計出力の指定があり下に集計項目があれば
            Dim rows As New List(Of typSum)
            ' acc(0) to acc(2) accumulate the running group for aggregation items 1 to 3.
            Dim acc(2) As typSum
            For n As Integer = 0 To sums.Count - 1
                rows.Add(sums(n))
                ' Working from the innermost level outward appends lower-level subtotals before
                ' higher-level ones when several groups end on the same row.
                For l As Integer = 2 To 0 Step -1
                    ' ToArray copies the first row's codes and names, so blanking them below does
                    ' not change the detail row.
                    If acc(l) Is Nothing Then acc(l) = New typSum With {.IsKei = True, .Cd = sums(n).Cd.ToArray(), .Nm = sums(n).Nm.ToArray()}
                    acc(l).Add(sums(n))
                    Dim ends As Boolean = (n = sums.Count - 1)
                    For k As Integer = 0 To l
                        ' Group l ends at the last row, or when any code at level 0 to l differs
                        ' on the next row.
                        If Not ends AndAlso sums(n + 1).Cd(k) <> sums(n).Cd(k) Then ends = True
                    Next
                    If Not ends Then Continue For
                    ' With 2 levels, GokeiOn(0) adds a subtotal for each CD1. GokeiOn(1) has no
                    ' effect because l+1 = 2 is not below 2.
                    If m_joken.GokeiOn(l) AndAlso l + 1 < levels Then
                        For k As Integer = l + 1 To 3
                            ' With 3 levels and l = 0, codes and names 1 to 3 are blanked, and
                            ' name 1 becomes 小計.
                            acc(l).Cd(k) = ""
                            acc(l).Nm(k) = ""
                        Next
                        acc(l).Nm(l + 1) = "小計"
                        rows.Add(acc(l))
                    End If
                    ' The accumulator is reset even when no subtotal is written, so the next group
                    ' starts from zero.
                    acc(l) = Nothing
                Next
            Next

            Dim dt As DataTable = NewTable("Gokei", {"SYUKEI_CD1", "SYUKEI_CD2", "SYUKEI_CD3", "SYUKEI_CD4", "SYUKEI_NM1", "SYUKEI_NM2", "SYUKEI_NM3", "SYUKEI_NM4"})
            Dim drs As New List(Of DataRow)
            For Each s As typSum In rows
                Dim dr As DataRow = dt.NewRow()
                For i As Integer = 0 To 3
                    dr("SYUKEI_CD" & (i + 1)) = s.Cd(i)
                    dr("SYUKEI_NM" & (i + 1)) = s.Nm(i)
                Next
                drs.Add(dr)
            Next
            ' Items are filled before the rows are added to the table, with rows and sums matched
            ' by index.
            FillItems(dt, drs, rows)
            For Each dr As DataRow In drs
                dt.Rows.Add(dr)
            Next
            ' PO_Ds must already exist. This adds one table, Gokei.
            PO_Ds.Tables.Add(dt)
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New StackTrace().GetFrame(0).GetMethod.Name
            Return -255
        End Try
    End Function

    ''' <summary>
    ''' クロス集計表形式のデータ（集計項目１が縦、集計項目２が横）を PO_Ds に入れる。表は順に "Meisai"（SYUKEI_CD1・
    ''' SYUKEI_CD2 と出力項目。集計項目１の行ごとに、syu2_Kei と同じ並びで集計項目２のすべての値の行）、"syu1_Kei"
    ''' （SYUKEI_CD1・SYUKEI_NM1 と合計）、"syu2_Kei"（SYUKEI_CD2・SYUKEI_NM2 と合計、集計項目２のコード順で並び順２の
    ''' 昇順・降順）、"kaisyaKei"（全体の合計 1 行）。0、または -255（PO_ErrMsg）。
    ''' </summary>
    Public Function GetData_Cross(ByRef PO_Ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            Dim sums As List(Of typSum) = Nothing
            ' Exactly two levels are read whatever LevelCount gives. SyosikiChanged keeps items 1
            ' and 2 selected for this format.
            If ReadSums(2, sums, PO_ErrMsg) < 0 Then Return -255

            ' 縦（集計項目１）と横（集計項目２）の合計
            Dim syu1 As New List(Of typSum)
            Dim syu2 As New List(Of typSum)
            Dim total As New typSum With {.Cd = {"", "", "", ""}, .Nm = {"", "", "", ""}}
            ' Each result row is added to the totals for its level 1 code, its level 2 code, and
            ' the grand total. The name comes from the first row seen for each code.
            For Each s As typSum In sums
                For Each p As Object() In {New Object() {syu1, 0}, New Object() {syu2, 1}}
                    Dim lst As List(Of typSum) = CType(p(0), List(Of typSum))
                    Dim i As Integer = CInt(p(1))
                    Dim kei As typSum = lst.FirstOrDefault(Function(k) k.Cd(i) = s.Cd(i))
                    If kei Is Nothing Then
                        kei = New typSum With {.Cd = {"", "", "", ""}, .Nm = {"", "", "", ""}}
                        kei.Cd(i) = s.Cd(i)
                        kei.Nm(i) = s.Nm(i)
                        lst.Add(kei)
                    End If
                    kei.Add(s)
                Next
                total.Add(s)
            Next
            ' The vertical totals sort only on SYUKEI_CD1 or output items. Keys for other levels
            ' give Nothing and are skipped.
            syu1 = SortSums(syu1, 1, Function(col, s) If(col = "SYUKEI_CD1" OrElse Not col.StartsWith("SYUKEI_CD"), SortKey(col, s), Nothing))
            Dim desc As Boolean = (m_joken.SortType(1) = "DESC")
            ' The horizontal order is by code alone. SortType(1) chooses the direction, and
            ' SortItem(1) is not consulted.
            syu2.Sort(Function(a, b) If(desc, -1, 1) * String.CompareOrdinal(a.Cd(1), b.Cd(1)))

            Dim dtMei As DataTable = NewTable("Meisai", {"SYUKEI_CD1", "SYUKEI_CD2"})
            For Each s1 As typSum In syu1
                Dim cells As New List(Of typSum)
                Dim drs As New List(Of DataRow)
                For Each s2 As typSum In syu2
                    ' Combinations missing from the data get an empty sum with zero amounts, so
                    ' every row has one cell for each horizontal value.
                    Dim c As typSum = sums.FirstOrDefault(Function(s) s.Cd(0) = s1.Cd(0) AndAlso s.Cd(1) = s2.Cd(1))
                    cells.Add(If(c, New typSum))
                    Dim dr As DataRow = dtMei.NewRow()
                    dr("SYUKEI_CD1") = s1.Cd(0)
                    dr("SYUKEI_CD2") = s2.Cd(1)
                    drs.Add(dr)
                Next
                ' Running totals run across the horizontal values within one vertical row and
                ' restart on each vertical row.
                FillItems(dtMei, drs, cells)
                For Each dr As DataRow In drs
                    dtMei.Rows.Add(dr)
                Next
            Next
            PO_Ds.Tables.Add(dtMei)

            ' The tables are added in this order: syu1_Kei, syu2_Kei, kaisyaKei. Index -1 marks
            ' the grand total, which has no key columns.
            For Each t As Object() In {New Object() {"syu1_Kei", syu1, 0}, New Object() {"syu2_Kei", syu2, 1}, New Object() {"kaisyaKei", New List(Of typSum) From {total}, -1}}
                Dim i As Integer = CInt(t(2))
                Dim lst As List(Of typSum) = CType(t(1), List(Of typSum))
                Dim dt As DataTable = NewTable(CStr(t(0)), If(i < 0, New String() {}, {"SYUKEI_CD" & (i + 1), "SYUKEI_NM" & (i + 1)}))
                Dim drs As New List(Of DataRow)
                For Each s As typSum In lst
                    Dim dr As DataRow = dt.NewRow()
                    If i >= 0 Then
                        ' Positions 0 and 1 are the code and name columns created just above.
                        dr(0) = s.Cd(i)
                        dr(1) = s.Nm(i)
                    End If
                    drs.Add(dr)
                Next
                FillItems(dt, drs, lst)
                For Each dr As DataRow In drs
                    dt.Rows.Add(dr)
                Next
                PO_Ds.Tables.Add(dt)
            Next
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New StackTrace().GetFrame(0).GetMethod.Name
            Return -255
        End Try
    End Function

#End Region

End Module

Imports System.Data.SqlClient

''' <summary>
''' マスタのコード検索：コードで 1 件読み、結果を同じ名前の gusrFK02_* に入れる。戻り値は 0（あり）、
''' 15（なし、結果は空）、-255（エラー）。
''' 第 2 引数と、呼出側がすべて空・0 を渡す条件の引数は検索に使わない。
''' </summary>
Public Module FK02

    ''' <summary>検索する行：使用区分を問わない／使用するものだけ</summary>
    Public Enum FK02Siyokbn
        SiyoAll
        ''' <summary>
        ''' SiyoOn makes ReadOne add a SIYO_KBN condition; SiyoAll adds none.
        ''' </summary>
        SiyoOn
    End Enum

#Region "結果の型"

    Public Structure gtypToksk_Rec
        Public TOKSK_CD As String
        Public TOKSK_NM1 As String
        Public TOKSK_NM2 As String
        Public TOKSK_RM As String
    End Structure

    Public Structure gtypSirsk_Rec
        Public SIRSK_CD As String
        Public SIRSK_NM1 As String
        Public SIRSK_NM2 As String
        Public SIRSK_RM As String
    End Structure

    Public Structure gtypHin_Rec
        Public HIN_CD As String
        Public HIN_NM As String
        Public HIN_NM2 As String
        Public HIN_RM As String
        Public JIGYOU_CD As String
        Public SOUKO_CD As String
        Public M50_SOUKO_RM As String
        Public M50_JIGYOU_CD As String
        Public TANI_NM As String
        Public JUR_TANI_NM As String
        Public CASE_TANI_NM As String
        Public TANKA_FL As Integer
        Public HIRI_SUR As Decimal
        Public TANI_JUR As Decimal
        Public LOT_FL As Integer
        Public JUR_HISSU_FL As Integer
        Public KNG_HSU_FL As Integer
        Public ZAIKO_YOUHI As Integer
        Public KAKERITU_YOUHI As Integer
        Public GENKA_HOU As FKDef.genmGenkaHou
        Public KAZEI_URICD As String
        Public HIN_SYU_CD_URI As String
        Public HGEN_TNK_NUKI As Decimal
        Public HGEN_CASE_TNK_NUKI As Decimal
        Public HGEN_JUR_TNK_NUKI As Decimal
        Public HSIR_TNK_NUKI As Decimal
        Public HSIR_TNK_KOMI As Decimal
        Public HSIR_CASE_TNK_NUKI As Decimal
        Public HSIR_CASE_TNK_KOMI As Decimal
        Public HURI_TNK_NUKI As Decimal
        Public HURI_TNK_KOMI As Decimal
        Public HURI_CASE_TNK_NUKI As Decimal
        Public HURI_CASE_TNK_KOMI As Decimal
        Public HURI_JUR_TNK_NUKI As Decimal
        Public HURI_JUR_TNK_KOMI As Decimal
        Public URI_TNK1_NUKI As Decimal
        Public URI_TNK1_KOMI As Decimal
        Public URI_TNK2_NUKI As Decimal
        Public URI_TNK2_KOMI As Decimal
        Public URI_TNK3_NUKI As Decimal
        Public URI_TNK3_KOMI As Decimal
        Public URI_TNK4_NUKI As Decimal
        Public URI_TNK4_KOMI As Decimal
        Public URI_JUR_TNK1_NUKI As Decimal
        Public URI_JUR_TNK1_KOMI As Decimal
        Public URI_JUR_TNK2_NUKI As Decimal
        Public URI_JUR_TNK2_KOMI As Decimal
        Public URI_JUR_TNK3_NUKI As Decimal
        Public URI_JUR_TNK3_KOMI As Decimal
        Public URI_JUR_TNK4_NUKI As Decimal
        Public URI_JUR_TNK4_KOMI As Decimal

        ''' <summary>文字の項目を ""、数値を 0 にする</summary>
        Public Sub Initialize()
            ' Sets numbers to 0 but GENKA_HOU to StandardCost; a record made with New still has
            ' Nothing strings until this runs.
            TANKA_FL = 0 : LOT_FL = 0 : JUR_HISSU_FL = 0 : ZAIKO_YOUHI = 0 : KNG_HSU_FL = 0
            KAKERITU_YOUHI = 0 : GENKA_HOU = FKDef.genmGenkaHou.StandardCost : HIRI_SUR = 0 : TANI_JUR = 0
            HGEN_TNK_NUKI = 0 : HGEN_CASE_TNK_NUKI = 0 : HGEN_JUR_TNK_NUKI = 0 : HSIR_TNK_NUKI = 0
            HSIR_TNK_KOMI = 0 : HSIR_CASE_TNK_NUKI = 0 : HSIR_CASE_TNK_KOMI = 0 : HURI_TNK_NUKI = 0
            HURI_TNK_KOMI = 0 : HURI_CASE_TNK_NUKI = 0 : HURI_CASE_TNK_KOMI = 0 : HURI_JUR_TNK_NUKI = 0
            HURI_JUR_TNK_KOMI = 0 : URI_TNK1_NUKI = 0 : URI_TNK1_KOMI = 0 : URI_TNK2_NUKI = 0
            URI_TNK2_KOMI = 0 : URI_TNK3_NUKI = 0 : URI_TNK3_KOMI = 0 : URI_TNK4_NUKI = 0
            URI_TNK4_KOMI = 0 : URI_JUR_TNK1_NUKI = 0 : URI_JUR_TNK1_KOMI = 0 : URI_JUR_TNK2_NUKI = 0
            URI_JUR_TNK2_KOMI = 0 : URI_JUR_TNK3_NUKI = 0 : URI_JUR_TNK3_KOMI = 0 : URI_JUR_TNK4_NUKI = 0
            URI_JUR_TNK4_KOMI = 0
            HIN_CD = "" : HIN_NM = "" : HIN_NM2 = "" : HIN_RM = "" : JIGYOU_CD = "" : SOUKO_CD = "" : M50_SOUKO_RM = ""
            M50_JIGYOU_CD = "" : TANI_NM = "" : JUR_TANI_NM = "" : CASE_TANI_NM = "" : KAZEI_URICD = "" : HIN_SYU_CD_URI = ""
        End Sub
    End Structure

    Public Structure gtypSouko_Rec
        Public SOUKO_CD As String
        Public SOUKO_NM As String
        Public SOUKO_RM As String
        Public JIGYOU_CD As String
    End Structure

    Public Structure gtypTanto_Rec
        Public TAN_CD As String
        Public TAN_NM As String
        Public TAN_RM As String
        Public BUKA_CD As String
        Public JIGYOU_CD As String
        Public JIGYOU_RM As String
    End Structure

    Public Structure gtypNounyu_Rec
        Public NOUNYU_CD As String
        Public NOUNYU_NM1 As String
        Public NOUNYU_NM2 As String
        Public NOUNYU_RM As String
        Public POST_NO As String
        Public ADR1 As String
        Public ADR2 As String
        Public TELNO As String
        Public FAXNO As String
    End Structure

    Public Structure gtypChokuso_Rec
        Public CHOKUSO_CD As String
        Public CHOKUSO_NM1 As String
    End Structure

    Public Structure gtypJigyou_Rec
        Public JIGYOU_CD As String
        Public JIGYOU_NM As String
    End Structure

    Public Structure gtypBuka_Rec
        Public BUKA_CD As String
        Public BUKA_NM As String
    End Structure

    Public Structure gtypKoza_Rec
        Public KOZA_CD As String
        Public KOZA_NM As String
    End Structure

    ''' <summary>分類・地区（コードと名称）</summary>
    Public Structure gtypBnr_Rec
        Public BNR_CD As String
        Public BNR_NM As String
    End Structure

#End Region

#Region "結果"

    ''' <summary>
    ''' Each search overwrites its own global even when it finds nothing, which leaves empty
    ''' strings, so read the result right after the call and before any other search of the same
    ''' kind.
    ''' </summary>
    Public gusrFK02_Toksk As gtypToksk_Rec
    ''' <summary>
    ''' Kept apart from gusrFK02_Toksk although both come from the same table, so a Seqsk search
    ''' does not overwrite a Toksk result.
    ''' </summary>
    Public gusrFK02_Seqsk As gtypToksk_Rec
    Public gusrFK02_Sirsk As gtypSirsk_Rec
    ''' <summary>
    ''' Separate from gusrFK02_Sirsk for the same reason, although both read M42_SIRSK.
    ''' </summary>
    Public gusrFK02_Sihsk As gtypSirsk_Rec
    Public gusrFK02_Hin As gtypHin_Rec
    Public gusrFK02_Souko As gtypSouko_Rec
    Public gusrFK02_Tanto As gtypTanto_Rec
    Public gusrFK02_Nounyu As gtypNounyu_Rec
    Public gusrFK02_Chokuso As gtypChokuso_Rec
    Public gusrFK02_Jigyou As gtypJigyou_Rec
    Public gusrFK02_Buka As gtypBuka_Rec
    Public gusrFK02_Koza As gtypKoza_Rec
    Public gusrFK02_TokskBnr As gtypBnr_Rec
    Public gusrFK02_SirskBnr As gtypBnr_Rec
    Public gusrFK02_HinBnr As gtypBnr_Rec
    Public gusrFK02_Tiku As gtypBnr_Rec

#End Region

#Region "検索"

    ''' <summary>得意先</summary>
    Public Function FK02_Search_Toksk(ByVal PI_Cd As String, ByVal PI_Flg As Boolean, ByVal PI_Siyo As FK02Siyokbn,
                                      Optional ByVal PI_Cond1 As String = "", Optional ByVal PI_Cond2 As Integer = 0,
                                      Optional ByVal PI_Cond3 As Integer = 0) As Integer
        Dim row As DataRow = Nothing
        ' PI_Flg and the optional conditions are not used; only the code, the company and PI_Siyo
        ' affect the query.
        Dim ret As Integer = ReadOne("SELECT TOKSK_CD, TOKSK_NM1, TOKSK_NM2, TOKSK_RM FROM M32_TOKSK WHERE TOKSK_CD = @CD", PI_Cd, PI_Siyo, row)
        ' ToToksk of Nothing gives all-empty fields, so a failed search also clears the earlier
        ' result.
        gusrFK02_Toksk = ToToksk(row)
        Return ret
    End Function

    ''' <summary>請求先（得意先マスタ）</summary>
    Public Function FK02_Search_Seqsk(ByVal PI_Cd As String, ByVal PI_Flg As Boolean, ByVal PI_Siyo As FK02Siyokbn,
                                      Optional ByVal PI_Cond1 As String = "", Optional ByVal PI_Cond2 As Integer = 0,
                                      Optional ByVal PI_Cond3 As Integer = 0) As Integer
        Dim row As DataRow = Nothing
        ' Same query as FK02_Search_Toksk; only the global that is filled differs.
        Dim ret As Integer = ReadOne("SELECT TOKSK_CD, TOKSK_NM1, TOKSK_NM2, TOKSK_RM FROM M32_TOKSK WHERE TOKSK_CD = @CD", PI_Cd, PI_Siyo, row)
        gusrFK02_Seqsk = ToToksk(row)
        Return ret
    End Function

    ''' <summary>仕入先</summary>
    Public Function FK02_Search_Sirsk(ByVal PI_Cd As String, ByVal PI_Flg As Boolean, ByVal PI_Siyo As FK02Siyokbn,
                                      Optional ByVal PI_Cond1 As String = "", Optional ByVal PI_Cond2 As Integer = 0,
                                      Optional ByVal PI_Cond3 As Integer = 0) As Integer
        Dim row As DataRow = Nothing
        ' PI_Flg and the conditions are ignored, the same as for Toksk.
        Dim ret As Integer = ReadOne("SELECT SIRSK_CD, SIRSK_NM1, SIRSK_NM2, SIRSK_RM FROM M42_SIRSK WHERE SIRSK_CD = @CD", PI_Cd, PI_Siyo, row)
        gusrFK02_Sirsk = ToSirsk(row)
        Return ret
    End Function

    ''' <summary>支払先（仕入先マスタ）</summary>
    Public Function FK02_Search_Sihsk(ByVal PI_Cd As String, ByVal PI_Flg As Boolean, ByVal PI_Siyo As FK02Siyokbn,
                                      Optional ByVal PI_Cond1 As String = "", Optional ByVal PI_Cond2 As Integer = 0,
                                      Optional ByVal PI_Cond3 As Integer = 0) As Integer
        Dim row As DataRow = Nothing
        ' Same query as FK02_Search_Sirsk, with the result stored in gusrFK02_Sihsk.
        Dim ret As Integer = ReadOne("SELECT SIRSK_CD, SIRSK_NM1, SIRSK_NM2, SIRSK_RM FROM M42_SIRSK WHERE SIRSK_CD = @CD", PI_Cd, PI_Siyo, row)
        gusrFK02_Sihsk = ToSirsk(row)
        Return ret
    End Function

    ''' <summary>商品（既定倉庫の略名・事業所も）</summary>
    Public Function FK02_Search_Hin(ByVal PI_Cd As String, ByVal PI_Flg As Boolean, ByVal PI_Siyo As FK02Siyokbn,
                                    Optional ByVal PI_Cond1 As String = "", Optional ByVal PI_Cond2 As String = "",
                                    Optional ByVal PI_Cond3 As String = "", Optional ByVal PI_Cond4 As Integer = 0,
                                    Optional ByVal PI_Cond5 As Integer = 0, Optional ByVal PI_Cond6 As Integer = 0,
                                    Optional ByVal PI_Cond7 As String = "", Optional ByVal PI_Cond8 As Integer = 0,
                                    Optional ByVal PI_Cond9 As Integer = 0, Optional ByVal PI_Cond10 As Integer = 0,
                                    Optional ByVal PI_Cond11 As Integer = 0) As Integer
        Dim row As DataRow = Nothing
        ' The "HN." alias makes ReadOne qualify KAISYA_CD and SIYO_KBN with the product table. The
        ' LEFT JOIN keeps a product whose default warehouse is missing, and ISNULL then gives ""
        ' for its short name and office.
        Dim ret As Integer = ReadOne("SELECT HN.*, ISNULL(SO.SOUKO_RM, '') AS M50_SOUKO_RM, ISNULL(SO.JIGYOU_CD, '') AS M50_JIGYOU_CD " &
                                     "FROM M52_HIN AS HN LEFT JOIN M50_SOUKO AS SO ON SO.SOUKO_CD = HN.SOUKO_CD AND SO.KAISYA_CD = HN.KAISYA_CD " &
                                     "WHERE HN.HIN_CD = @CD", PI_Cd, PI_Siyo, row, "HN.")
        Dim rec As New gtypHin_Rec
        ' Initialize gives "" and 0 in every field, so with no row the global holds an empty
        ' record instead of Nothing strings.
        rec.Initialize()
        If row IsNot Nothing Then
            With rec
                .HIN_CD = Str(row, "HIN_CD")
                .HIN_NM = Str(row, "HIN_NM")
                .HIN_NM2 = Str(row, "HIN_NM2")
                .HIN_RM = Str(row, "HIN_RM")
                .JIGYOU_CD = Str(row, "JIGYOU_CD")
                .SOUKO_CD = Str(row, "SOUKO_CD")
                .M50_SOUKO_RM = Str(row, "M50_SOUKO_RM")
                .M50_JIGYOU_CD = Str(row, "M50_JIGYOU_CD")
                .TANI_NM = Str(row, "TANI_NM")
                .JUR_TANI_NM = Str(row, "JUR_TANI_NM")
                .CASE_TANI_NM = Str(row, "CASE_TANI_NM")
                .KAZEI_URICD = Str(row, "KAZEI_URICD")
                .HIN_SYU_CD_URI = Str(row, "HIN_SYU_CD_URI")
                ' The flags are read as Decimal through Num and converted with CInt; a missing row
                ' never reaches this block.
                .TANKA_FL = CInt(Num(row, "TANKA_FL"))
                .LOT_FL = CInt(Num(row, "LOT_FL"))
                .JUR_HISSU_FL = CInt(Num(row, "JUR_HISSU_FL"))
                .KNG_HSU_FL = CInt(Num(row, "KNG_HSU_FL"))
                .ZAIKO_YOUHI = CInt(Num(row, "ZAIKO_YOUHI"))
                .KAKERITU_YOUHI = CInt(Num(row, "KAKERITU_YOUHI"))
                .GENKA_HOU = CType(CInt(Num(row, "GENKA_HOU")), FKDef.genmGenkaHou)
                .HIRI_SUR = Num(row, "HIRI_SUR")
                .TANI_JUR = Num(row, "TANI_JUR")
                .HGEN_TNK_NUKI = Num(row, "HGEN_TNK_NUKI")
                .HGEN_CASE_TNK_NUKI = Num(row, "HGEN_CASE_TNK_NUKI")
                .HGEN_JUR_TNK_NUKI = Num(row, "HGEN_JUR_TNK_NUKI")
                .HSIR_TNK_NUKI = Num(row, "HSIR_TNK_NUKI")
                .HSIR_TNK_KOMI = Num(row, "HSIR_TNK_KOMI")
                .HSIR_CASE_TNK_NUKI = Num(row, "HSIR_CASE_TNK_NUKI")
                .HSIR_CASE_TNK_KOMI = Num(row, "HSIR_CASE_TNK_KOMI")
                .HURI_TNK_NUKI = Num(row, "HURI_TNK_NUKI")
                .HURI_TNK_KOMI = Num(row, "HURI_TNK_KOMI")
                .HURI_CASE_TNK_NUKI = Num(row, "HURI_CASE_TNK_NUKI")
                .HURI_CASE_TNK_KOMI = Num(row, "HURI_CASE_TNK_KOMI")
                .HURI_JUR_TNK_NUKI = Num(row, "HURI_JUR_TNK_NUKI")
                .HURI_JUR_TNK_KOMI = Num(row, "HURI_JUR_TNK_KOMI")
                .URI_TNK1_NUKI = Num(row, "URI_TNK1_NUKI")
                .URI_TNK1_KOMI = Num(row, "URI_TNK1_KOMI")
                .URI_TNK2_NUKI = Num(row, "URI_TNK2_NUKI")
                .URI_TNK2_KOMI = Num(row, "URI_TNK2_KOMI")
                .URI_TNK3_NUKI = Num(row, "URI_TNK3_NUKI")
                .URI_TNK3_KOMI = Num(row, "URI_TNK3_KOMI")
                .URI_TNK4_NUKI = Num(row, "URI_TNK4_NUKI")
                .URI_TNK4_KOMI = Num(row, "URI_TNK4_KOMI")
                .URI_JUR_TNK1_NUKI = Num(row, "URI_JUR_TNK1_NUKI")
                .URI_JUR_TNK1_KOMI = Num(row, "URI_JUR_TNK1_KOMI")
                .URI_JUR_TNK2_NUKI = Num(row, "URI_JUR_TNK2_NUKI")
                .URI_JUR_TNK2_KOMI = Num(row, "URI_JUR_TNK2_KOMI")
                .URI_JUR_TNK3_NUKI = Num(row, "URI_JUR_TNK3_NUKI")
                .URI_JUR_TNK3_KOMI = Num(row, "URI_JUR_TNK3_KOMI")
                .URI_JUR_TNK4_NUKI = Num(row, "URI_JUR_TNK4_NUKI")
                .URI_JUR_TNK4_KOMI = Num(row, "URI_JUR_TNK4_KOMI")
            End With
        End If
        ' Assigned even when no row was found, so an earlier product does not remain in the
        ' global.
        gusrFK02_Hin = rec
        Return ret
    End Function

    ''' <summary>倉庫。コードが空なら事業所 PI_JigyouCd の倉庫（コードの最も小さいもの）。</summary>
    Public Function FK02_Search_Souko(ByVal PI_Cd As String, ByVal PI_Flg As Boolean, ByVal PI_Siyo As FK02Siyokbn,
                                      Optional ByVal PI_JigyouCd As String = "", Optional ByVal PI_Cond1 As Integer = -1) As Integer
        Dim row As DataRow = Nothing
        Dim ret As Integer
        Dim sql As String = "SELECT SOUKO_CD, SOUKO_NM, SOUKO_RM, JIGYOU_CD FROM M50_SOUKO WHERE "
        ' A Nothing code counts as empty. An empty code searches by office: PI_JigyouCd is bound
        ' to @CD, and ORDER BY SOUKO_CD makes the first row the smallest warehouse code.
        If If(PI_Cd, "") = "" Then
            ' The order clause is passed separately because ReadOne appends the company and usage
            ' conditions after PI_Sql and the order clause must come after them.
            ret = ReadOne(sql & "JIGYOU_CD = @CD", PI_JigyouCd, PI_Siyo, row, "", " ORDER BY SOUKO_CD")
        Else
            ret = ReadOne(sql & "SOUKO_CD = @CD", PI_Cd, PI_Siyo, row)
        End If
        ' With no row every field is "", so callers can test SOUKO_CD = "" in place of the return
        ' value.
        gusrFK02_Souko = New gtypSouko_Rec With {.SOUKO_CD = Str(row, "SOUKO_CD"), .SOUKO_NM = Str(row, "SOUKO_NM"),
                                                 .SOUKO_RM = Str(row, "SOUKO_RM"), .JIGYOU_CD = Str(row, "JIGYOU_CD")}
        Return ret
    End Function

    ''' <summary>担当者（事業所の略名も）</summary>
    Public Function FK02_Search_Tanto(ByVal PI_Cd As String, ByVal PI_Flg As Boolean, ByVal PI_Siyo As FK02Siyokbn,
                                      Optional ByVal PI_Cond1 As String = "", Optional ByVal PI_Cond2 As String = "") As Integer
        Dim row As DataRow = Nothing
        ' The "TN." alias qualifies the company and usage columns; the office short name is ""
        ' when the office row is missing.
        Dim ret As Integer = ReadOne("SELECT TN.TAN_CD, TN.TAN_NM, TN.TAN_RM, TN.BUKA_CD, TN.JIGYOU_CD, ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM " &
                                     "FROM M29_TANTO AS TN LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = TN.JIGYOU_CD AND JG.KAISYA_CD = TN.KAISYA_CD " &
                                     "WHERE TN.TAN_CD = @CD", PI_Cd, PI_Siyo, row, "TN.")
        gusrFK02_Tanto = New gtypTanto_Rec With {.TAN_CD = Str(row, "TAN_CD"), .TAN_NM = Str(row, "TAN_NM"), .TAN_RM = Str(row, "TAN_RM"),
                                                 .BUKA_CD = Str(row, "BUKA_CD"), .JIGYOU_CD = Str(row, "JIGYOU_CD"), .JIGYOU_RM = Str(row, "JIGYOU_RM")}
        Return ret
    End Function

    ''' <summary>納入先</summary>
    Public Function FK02_Search_Nounyusaki(ByVal PI_Cond1 As String, ByVal PI_Cd As String, ByVal PI_Flg As Boolean,
                                           ByVal PI_Siyo As FK02Siyokbn, Optional ByVal PI_Cond2 As String = "") As Integer
        Dim row As DataRow = Nothing
        ' PI_Cond1 and PI_Cond2 are not used, so the search is by delivery code alone within the
        ' company.
        Dim ret As Integer = ReadOne("SELECT NOUNYU_CD, NOUNYU_NM1, NOUNYU_NM2, NOUNYU_RM, POST_NO, ADR1, ADR2, TELNO, FAXNO FROM M33_NOUNYUSAKI WHERE NOUNYU_CD = @CD",
                                     PI_Cd, PI_Siyo, row)
        gusrFK02_Nounyu = New gtypNounyu_Rec With {.NOUNYU_CD = Str(row, "NOUNYU_CD"), .NOUNYU_NM1 = Str(row, "NOUNYU_NM1"),
            .NOUNYU_NM2 = Str(row, "NOUNYU_NM2"), .NOUNYU_RM = Str(row, "NOUNYU_RM"), .POST_NO = Str(row, "POST_NO"), .ADR1 = Str(row, "ADR1"), .ADR2 = Str(row, "ADR2"),
            .TELNO = Str(row, "TELNO"), .FAXNO = Str(row, "FAXNO")}
        Return ret
    End Function

    ''' <summary>直送先</summary>
    Public Function FK02_Search_Chokuso(ByVal PI_Cond1 As String, ByVal PI_Cd As String, ByVal PI_Flg As Boolean,
                                        ByVal PI_Siyo As FK02Siyokbn, Optional ByVal PI_Cond2 As String = "") As Integer
        Dim row As DataRow = Nothing
        ' PI_Cond1 and PI_Cond2 are not used, the same as for Nounyusaki.
        Dim ret As Integer = ReadOne("SELECT CHOKUSO_CD, CHOKUSO_NM1 FROM M34_CHOKUSOSAKI WHERE CHOKUSO_CD = @CD", PI_Cd, PI_Siyo, row)
        gusrFK02_Chokuso = New gtypChokuso_Rec With {.CHOKUSO_CD = Str(row, "CHOKUSO_CD"), .CHOKUSO_NM1 = Str(row, "CHOKUSO_NM1")}
        Return ret
    End Function

    ''' <summary>事業所</summary>
    Public Function FK02_Search_Jigyou(ByVal PI_Cd As String, ByVal PI_Flg As Boolean) As Integer
        Dim row As DataRow = Nothing
        ' JIGYOU_RM is read under the alias JIGYOU_NM, so the record name holds the short name;
        ' usage is not checked.
        Dim ret As Integer = ReadOne("SELECT JIGYOU_CD, JIGYOU_RM AS JIGYOU_NM FROM M20_JIGYOUSYO WHERE JIGYOU_CD = @CD", PI_Cd, FK02Siyokbn.SiyoAll, row)
        gusrFK02_Jigyou = New gtypJigyou_Rec With {.JIGYOU_CD = Str(row, "JIGYOU_CD"), .JIGYOU_NM = Str(row, "JIGYOU_NM")}
        Return ret
    End Function

    ''' <summary>部課</summary>
    Public Function FK02_Search_Buka(ByVal PI_Cd As String, ByVal PI_Flg As Boolean, Optional ByVal PI_Cond1 As String = "") As Integer
        Dim row As DataRow = Nothing
        ' Always searched with SiyoAll, so the usage setting has no effect on this master.
        Dim ret As Integer = ReadOne("SELECT BUKA_CD, BUKA_NM FROM M28_BUKA WHERE BUKA_CD = @CD", PI_Cd, FK02Siyokbn.SiyoAll, row)
        gusrFK02_Buka = New gtypBuka_Rec With {.BUKA_CD = Str(row, "BUKA_CD"), .BUKA_NM = Str(row, "BUKA_NM")}
        Return ret
    End Function

    ''' <summary>口座</summary>
    Public Function FK02_Search_Koza(ByVal PI_Cd As String, ByVal PI_Flg As Boolean, ByVal PI_Siyo As FK02Siyokbn) As Integer
        Dim row As DataRow = Nothing
        Dim ret As Integer = ReadOne("SELECT KOZA_CD, KOZA_NM FROM M24_KOZA WHERE KOZA_CD = @CD", PI_Cd, PI_Siyo, row)
        gusrFK02_Koza = New gtypKoza_Rec With {.KOZA_CD = Str(row, "KOZA_CD"), .KOZA_NM = Str(row, "KOZA_NM")}
        Return ret
    End Function

    ''' <summary>得意先分類（分類区分 PI_Kbn）</summary>
    Public Function FK02_Search_TokskBnr(ByVal PI_Kbn As String, ByVal PI_Cd As String, ByVal PI_Flg As Boolean) As Integer
        ' PI_Flg is not used; the category code and the master code both go through SearchBnr as
        ' parameters.
        Return SearchBnr("M31_TOKSK_BNR", "TOKSK_BNR", PI_Kbn, PI_Cd, gusrFK02_TokskBnr)
    End Function

    ''' <summary>仕入先分類（分類区分 PI_Kbn）</summary>
    Public Function FK02_Search_SirskBnr(ByVal PI_Kbn As String, ByVal PI_Cd As String, ByVal PI_Flg As Boolean) As Integer
        Return SearchBnr("M41_SIRSK_BNR", "SIRSK_BNR", PI_Kbn, PI_Cd, gusrFK02_SirskBnr)
    End Function

    ''' <summary>商品分類（分類区分 PI_Kbn）</summary>
    Public Function FK02_Search_HinBnr(ByVal PI_Kbn As String, ByVal PI_Cd As String, ByVal PI_Flg As Boolean) As Integer
        Return SearchBnr("M51_HIN_BNR", "HIN_BNR", PI_Kbn, PI_Cd, gusrFK02_HinBnr)
    End Function

    ''' <summary>地区</summary>
    Public Function FK02_Search_Tiku(ByVal PI_Cd As String, ByVal PI_Flg As Boolean) As Integer
        Dim row As DataRow = Nothing
        ' Columns are aliased to BNR_CD/BNR_NM so the category record type can be reused; usage is
        ' not checked.
        Dim ret As Integer = ReadOne("SELECT TIKU_CD AS BNR_CD, TIKU_NM AS BNR_NM FROM M27_TIKU WHERE TIKU_CD = @CD", PI_Cd, FK02Siyokbn.SiyoAll, row)
        gusrFK02_Tiku = New gtypBnr_Rec With {.BNR_CD = Str(row, "BNR_CD"), .BNR_NM = Str(row, "BNR_NM")}
        Return ret
    End Function

#End Region

#Region "内部"

    Private Function SearchBnr(ByVal PI_Table As String, ByVal PI_Prefix As String, ByVal PI_Kbn As String, ByVal PI_Cd As String,
                               ByRef PO_Rec As gtypBnr_Rec) As Integer
        Dim row As DataRow = Nothing
        ' The table and column names are built from the two string arguments, for example
        ' "HIN_BNR" gives HIN_BNR_CD, HIN_BNR_NM and HIN_BNR_KBN. The code and category go in as
        ' parameters, and the empty alias is correct because the query has one table.
        Dim ret As Integer = ReadOne("SELECT " & PI_Prefix & "_CD AS BNR_CD, " & PI_Prefix & "_NM AS BNR_NM FROM " & PI_Table &
                                     " WHERE " & PI_Prefix & "_CD = @CD AND " & PI_Prefix & "_KBN = @KBN", PI_Cd, FK02Siyokbn.SiyoAll, row, "", "",
                                     New SqlParameter("@KBN", If(PI_Kbn, "")))
        ' PO_Rec is always replaced, with "" fields when nothing was found.
        PO_Rec = New gtypBnr_Rec With {.BNR_CD = Str(row, "BNR_CD"), .BNR_NM = Str(row, "BNR_NM")}
        Return ret
    End Function

    ''' <summary>
    ''' PI_Sql（条件 "… = @CD" まで）に会社と使用区分の条件を足して読み、最初の行を PO_Row に。0、なければ 15
    ''' （PO_Row は Nothing）、エラーは -255。PI_Alias は会社・使用区分の列に付ける別名（"HN." など）。
    ''' </summary>
    Private Function ReadOne(ByVal PI_Sql As String, ByVal PI_Cd As String, ByVal PI_Siyo As FK02Siyokbn, ByRef PO_Row As DataRow,
                             Optional ByVal PI_Alias As String = "", Optional ByVal PI_Order As String = "",
                             Optional ByVal PI_Extra As SqlParameter = Nothing) As Integer
        ' Cleared first, so every return except 0 leaves PO_Row as Nothing.
        PO_Row = Nothing
        Try
            ' The company condition is always appended with AND, so PI_Sql must end in a WHERE
            ' condition; for example "… WHERE SOUKO_CD = @CD" becomes "… WHERE SOUKO_CD = @CD AND
            ' KAISYA_CD = @KAISYA_CD".
            Dim sql As String = PI_Sql & " AND " & PI_Alias & "KAISYA_CD = @KAISYA_CD"
            ' The usage value is written into the SQL as the number of the FKDef enum member;
            ' SiyoAll adds nothing.
            If PI_Siyo = FK02Siyokbn.SiyoOn Then sql &= " AND " & PI_Alias & "SIYO_KBN = " & CInt(FKDef.genmSiyoKbn.SiyoOn)
            ' A Nothing code is sent as "", which matches no row; the company comes from
            ' FK01.gstrKaiCd at every call.
            Dim prms As New List(Of SqlParameter) From {New SqlParameter("@CD", If(PI_Cd, "")), New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)}
            If PI_Extra IsNot Nothing Then prms.Add(PI_Extra)
            Dim ds As New DataSet
            ' The order clause goes after the added conditions. A negative result means a read
            ' error, and Inv means no row.
            Dim ret As Com01Def.Com01Err = FK01.gcnnMain.ExecuteAdapter(sql & PI_Order, ds, "", prms.ToArray())
            If ret < 0 Then Return -255
            If ret = Com01Def.Com01Err.Inv Then Return 15
            ' Any other result takes the first row, so if several rows match, the order clause (or
            ' the database order) decides which one is returned.
            PO_Row = ds.Tables(0).Rows(0)
            Return 0
        Catch ex As Exception
            ' Any exception, including one while the SQL is built, gives -255 with PO_Row still
            ' Nothing.
            Return -255
        End Try
    End Function

    Private Function ToToksk(ByVal PI_Row As DataRow) As gtypToksk_Rec
        Return New gtypToksk_Rec With {.TOKSK_CD = Str(PI_Row, "TOKSK_CD"), .TOKSK_NM1 = Str(PI_Row, "TOKSK_NM1"), .TOKSK_NM2 = Str(PI_Row, "TOKSK_NM2"),
                                         .TOKSK_RM = Str(PI_Row, "TOKSK_RM")}
    End Function

    Private Function ToSirsk(ByVal PI_Row As DataRow) As gtypSirsk_Rec
        Return New gtypSirsk_Rec With {.SIRSK_CD = Str(PI_Row, "SIRSK_CD"), .SIRSK_NM1 = Str(PI_Row, "SIRSK_NM1"), .SIRSK_NM2 = Str(PI_Row, "SIRSK_NM2"),
                                         .SIRSK_RM = Str(PI_Row, "SIRSK_RM")}
    End Function

    ''' <summary>列の値を前後の空白を除いた文字列で（行がない・NULL なら ""）</summary>
    Private Function Str(ByVal PI_Row As DataRow, ByVal PI_Col As String) As String
        ' Both a missing row and a NULL give "", so records built from a failed search hold empty
        ' strings, not Nothing.
        If PI_Row Is Nothing OrElse IsDBNull(PI_Row(PI_Col)) Then Return ""
        ' Trimmed on both sides, so a value stored as "AB   " comes back as "AB".
        Return PI_Row(PI_Col).ToString().Trim()
    End Function

    ''' <summary>列の値を Decimal で（行がない・NULL なら 0）</summary>
    Private Function Num(ByVal PI_Row As DataRow, ByVal PI_Col As String) As Decimal
        ' A missing row or a NULL gives 0, which matches what Initialize leaves.
        If PI_Row Is Nothing OrElse IsDBNull(PI_Row(PI_Col)) Then Return 0D
        Return Convert.ToDecimal(PI_Row(PI_Col))
    End Function

#End Region

End Module

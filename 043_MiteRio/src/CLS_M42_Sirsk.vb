Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' 仕入先マスタ M42_SIRSK のデータアクセス（会社 FK01.gstrKaiCd のデータのみ）。
''' 戻り値は FNC_OK、該当なし FNC_INV、異常は負の値で、理由は PO_ErrMsg に入る。
''' 追加・更新・削除は PI_CanCommit が True のとき自分でトランザクションを開始・確定し、
''' False のときは呼び出し元のトランザクションの中で行う。変更の前後は MR42_SIRSK_LOG に残す。
''' </summary>
Public Class CLS_M42_Sirsk
    Inherits CLS_MstTorisk(Of CLS_M42_Sirsk.gtypSirsk)

    ''' <summary>GetSirsk の検索条件（GetOneSirsk は自分のコードで書き換える）</summary>
    Public m_Joken As gtypSearch

    ''' <summary>INSERT・UPDATE で書く列（SIRSK_CD は UPDATE では書かない）</summary>
    Private Shared ReadOnly C_WRITE_COLS() As String = {
        "SIRSK_CD", "SIRSK_KM", "SIRSK_NM1", "SIRSK_NM2", "KEISYO_NM", "SIRSK_RM", "YAYOI_HJO", "BUGYO_TORISK",
        "DAIJIN_HJO", "TIKU_CD", "POST_NO", "ADR1", "ADR2", "TELNO", "FAXNO", "MAIL", "URL", "GOTANTOU",
        "SIME_TYPE", "KAISYU_CD_TUDO", "SIME_YMD1", "KAISYU_CD1", "SIME_YMD2", "KAISYU_CD2", "SIME_YMD3", "KAISYU_CD3",
        "GENKAKE_FL", "TESUURYO_FL", "TEGATA_SITE", "SIRSK_SYUBETU",
        "SIRSK_KBN1", "SIRSK_KBN2", "SIRSK_KBN3", "SIRSK_KBN4", "SIRSK_KBN5", "KNG_HSU_FL", "JIGYOU_CD", "EIG_TNT_CD",
        "SIRSK_BNR_CD1", "SIRSK_BNR_CD2", "SIRSK_BNR_CD3", "SIRSK_BNR_CD4", "SIRSK_BNR_CD5",
        "OYA_FL", "SIHSK_CD", "TKA_SYURUI", "TKA_KAKE_RATE", "TAX_PROC_FL", "TAX_HSU_FL", "KOZA_CD", "SOUSAI_TOKSK_CD", "TUKA_CD",
        "BIKOU", "BIKOU2", "BIKOU3", "SIYO_KBN",
        "FB_FL", "FB_BANK_CD", "FB_BANK_NM", "FB_BANK_KN", "FB_SITEN_CD", "FB_SITEN_NM", "FB_SITEN_KN",
        "FB_KOZA_NO", "FB_KOZA_SYU", "FB_KOZA_KN", "FB_TAKO_FL", "FB_TESURYO_FL", "FB_TESURYO", "FB_FURI_HOU_FL",
        "MNT_YMD", "INPMAN"}

    ''' <summary>履歴に写す、画面・取込では書かない列（支払締切の処理が書く）</summary>
    Private Shared ReadOnly C_OTHER_COLS() As String = {"SOKUDEN_FL", "SHA_SIM_YMD", "SHA_FL", "TRK_YMD", "CNTER"}

    ''' <summary>削除できない：この仕入先を使っているデータ（表、列、名称）</summary>
    Private Shared ReadOnly C_USE_TBLS(,) As String = {
        {"D21_HTU_HD", "SIRSK_CD", "発注データ"},
        {"D31_SIR_HD", "SIRSK_CD", "仕入データ"},
        {"D72_NYUKN_BD", "SIRSK_CD", "入金データ"},
        {"D81_SHA_HD", "SIRSK_CD", "支払データ"},
        {"M34_CHOKUSOSAKI", "SIRSK_CD", "直送先マスタ"}}

    ''' <summary>仕入先と一緒に削除するマスタ（表、列、名称）</summary>
    Private Shared ReadOnly C_OTHER_TBLS(,) As String = {
        {"M10_SIRSK_HIN_INSATU", "SIRSK_CD", "仕入先別印刷用商品コードマスタ"},
        {"M55_SIRSK_HIN_TNK", "SIRSK_CD", "仕入先商品別単価マスタ"},
        {"M64_SIHSK_ZAN", "SIHSK_CD", "支払先残高マスタ"}}

    Public Sub New(ByRef PI_Com01 As Com01)
        ' Hands the base class the table name, column prefix, parent-code column, both display
        ' names and the four shared column and table lists; the Protected Overrides below supply
        ' the parts specific to M42_SIRSK.
        MyBase.New(PI_Com01, "M42_SIRSK", "SIRSK", "SIHSK_CD", "仕入先", "支払先", C_WRITE_COLS, C_OTHER_COLS, C_USE_TBLS, C_OTHER_TBLS)
        ' m_Joken starts with every condition empty, so a GetSirsk made straight after
        ' construction has no search condition of its own set.
        m_Joken.Initialize()
    End Sub

#Region "読込"
    ''' <summary>m_Joken に合う仕入先を PO_DataList に（コード順）</summary>
    Public Function GetSirsk(ByRef PO_DataList As List(Of gtypSirsk), ByRef PO_ErrMsg As String) As Integer
        ' The result depends entirely on m_Joken, so set it before calling; a GetOneSirsk in
        ' between leaves it narrowed to that one code.
        Return GetList(PO_DataList, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' 1件読込：仕入先 PI_Cd を myData に、その支払先を OyaData に（m_Joken は書き換わる）。
    ''' 戻り値 FNC_OK、該当なし FNC_INV。
    ''' </summary>
    Public Function GetOneSirsk(ByVal PI_Cd As String, ByRef PO_ErrMsg As String,
                                Optional ByRef PI_SiyoKbn As defFindSiyoKbn = defFindSiyoKbn.All) As Integer
        ' Because m_Joken is rewritten by this read, a later GetSirsk without setting m_Joken
        ' again searches for this one code only.
        Return GetOne(PI_Cd, PO_ErrMsg, PI_SiyoKbn)
    End Function

    ''' <summary>
    ''' Initialize runs first so conditions from an earlier search don't carry over; then both Cd1
    ''' and Cd2 get the same code, e.g. PI_Cd "A100" gives Cd1 = Cd2 = "A100", and the usage class
    ''' is the only other condition.
    ''' </summary>
    Protected Overrides Sub SetJokenOne(ByVal PI_Cd As String, ByVal PI_SiyoKbn As defFindSiyoKbn)
        m_Joken.Initialize()
        m_Joken.Cd1 = PI_Cd
        m_Joken.Cd2 = PI_Cd
        m_Joken.SiyoKbn = PI_SiyoKbn
    End Sub

    Protected Overrides Sub InitStruct(ByRef PO_Struct As gtypSirsk)
        ' New records take their defaults from the structure, e.g. CNTER = -1 and KousinSiji =
        ' Skip.
        PO_Struct.Initialize()
    End Sub

    ''' <summary>
    ''' Gives the base class the record's own code, its SIHSK_CD and CNTER; by the CNTER field's
    ''' note, -1 means the record was not read from the database and CNTER is not compared on
    ''' update.
    ''' </summary>
    Protected Overrides Sub GetKeys(ByRef PI_Struct As gtypSirsk, ByRef PO_Cd As String, ByRef PO_OyaCd As String, ByRef PO_Cnter As Integer)
        PO_Cd = PI_Struct.CD
        PO_OyaCd = PI_Struct.SIHSK_CD
        PO_Cnter = PI_Struct.CNTER
    End Sub

    ''' <summary>検索の SQL。条件の値は PO_Prms に入れる。</summary>
    Protected Overrides Function FncMakeSqlRead(ByRef PO_Prms As List(Of SqlParameter)) As String
        ' Builds one SELECT that returns every M42_SIRSK column plus display names from the lookup
        ' masters; each lookup is a LEFT JOIN read through ISNULL, so a supplier whose code
        ' matches no master row is still returned, with an empty name.
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT SK.*, ")
        sql.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ISNULL(TN.TAN_RM, '') AS EIG_TNT_RM, ")
        ' Aliases SB1 to SB5 are made here and again in the JOIN loop below from the same counter,
        ' so both loops must keep the same range.
        For ii As Integer = 1 To 5
            sql.AppendLine(" ISNULL(SB" & ii & ".SIRSK_BNR_NM, '') AS SIRSK_BNR_NM" & ii & ", ")
        Next
        sql.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ISNULL(SH.SIRSK_RM, '') AS SIHSK_RM, ")
        sql.AppendLine(" ISNULL(KST.KAISYU_NM, '') AS KAISYU_NM_TUDO, ISNULL(KS1.KAISYU_NM, '') AS KAISYU_NM1, ")
        sql.AppendLine(" ISNULL(KS2.KAISYU_NM, '') AS KAISYU_NM2, ISNULL(KS3.KAISYU_NM, '') AS KAISYU_NM3, ")
        sql.AppendLine(" ISNULL(KZ.KOZA_NM, '') AS KOZA_NM, ISNULL(ST.TOKSK_RM, '') AS SOUSAI_TOKSK_RM ")
        sql.AppendLine("FROM M42_SIRSK AS SK ")
        sql.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = SK.JIGYOU_CD AND JG.KAISYA_CD = SK.KAISYA_CD ")
        sql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = SK.EIG_TNT_CD AND TN.KAISYA_CD = SK.KAISYA_CD ")
        For ii As Integer = 1 To 5
            ' Each slot joins M41_SIRSK_BNR with the division fixed to the slot number, e.g. slot
            ' 3 matches SIRSK_BNR_KBN = '3' against SK.SIRSK_BNR_CD3; the quoted literal comes
            ' from the loop counter only.
            sql.AppendLine(" LEFT JOIN M41_SIRSK_BNR AS SB" & ii & " ON SB" & ii & ".SIRSK_BNR_KBN = '" & ii & "' AND SB" & ii &
                           ".SIRSK_BNR_CD = SK.SIRSK_BNR_CD" & ii & " AND SB" & ii & ".KAISYA_CD = SK.KAISYA_CD ")
        Next
        sql.AppendLine(" LEFT JOIN M27_TIKU AS TI ON TI.TIKU_CD = SK.TIKU_CD AND TI.KAISYA_CD = SK.KAISYA_CD ")
        ' Self-join: the payment destination is itself a row of M42_SIRSK, so its SIRSK_RM comes
        ' back as SIHSK_RM; every join in this query also matches KAISYA_CD, so rows of another
        ' company are never picked up.
        sql.AppendLine(" LEFT JOIN M42_SIRSK AS SH ON SH.SIRSK_CD = SK.SIHSK_CD AND SH.KAISYA_CD = SK.KAISYA_CD ")
        ' The four KAISYU code columns share one join pattern, each matching only its GYO_NO = 1
        ' row of M23_KAISYU, so a code with several GYO_NO rows does not repeat the supplier.
        For Each ks As String() In {New String() {"KST", "KAISYU_CD_TUDO"}, New String() {"KS1", "KAISYU_CD1"},
                                    New String() {"KS2", "KAISYU_CD2"}, New String() {"KS3", "KAISYU_CD3"}}
            sql.AppendLine(" LEFT JOIN M23_KAISYU AS " & ks(0) & " ON " & ks(0) & ".KAISYU_CD = SK." & ks(1) & " AND " & ks(0) & ".GYO_NO = 1 AND " &
                           ks(0) & ".KAISYA_CD = SK.KAISYA_CD ")
        Next
        sql.AppendLine(" LEFT JOIN M24_KOZA AS KZ ON KZ.KOZA_CD = SK.KOZA_CD AND KZ.KAISYA_CD = SK.KAISYA_CD ")
        sql.AppendLine(" LEFT JOIN M32_TOKSK AS ST ON ST.TOKSK_CD = SK.SOUSAI_TOKSK_CD AND ST.KAISYA_CD = SK.KAISYA_CD ")
        ' Whatever AppendJoken writes sits between WHERE and the company test, so the company test
        ' is in the query even when m_Joken sets no condition.
        sql.AppendLine("WHERE ")

        With m_Joken
            ' The five classification codes go in as one array in slot order; SimeType and
            ' TaxProcKbn are bit sums, e.g. SimeType 5 = 1 + 4 asks for the two closing types
            ' documented for bits 1 and 4.
            AppendJoken(sql, PO_Prms, "SK", .Cd1, .Cd2, .Cd_Like, .Km_Like, .Nm_Like, .Adr_Like, .JigyouCd, .SihskCd, .TikuCd,
                        {.SirskBnrCd1, .SirskBnrCd2, .SirskBnrCd3, .SirskBnrCd4, .SirskBnrCd5}, .SimeType, .TaxProcKbn, .SimeYmd_Any, .SiyoKbn)
        End With
        sql.AppendLine(" SK.KAISYA_CD = @KAISYA_CD ")
        ' Sorting by SIRSK_CD gives GetSirsk its code order.
        sql.AppendLine("ORDER BY SK.SIRSK_CD ")
        Return sql.ToString
    End Function

    Protected Overrides Sub SetToStruct(ByRef PI_Row As DataRow, ByRef PO_Struct As gtypSirsk)
        ' Initialize runs first so any field not read below keeps its default rather than a value
        ' from an earlier row; KousinSiji is not a column and stays Skip.
        PO_Struct.Initialize()
        Dim r As DataRow = PI_Row
        With PO_Struct
            .CD = RowStr(r, "SIRSK_CD") : .KM = RowStr(r, "SIRSK_KM") : .NM1 = RowStr(r, "SIRSK_NM1") : .NM2 = RowStr(r, "SIRSK_NM2")
            .KEISYO_NM = RowStr(r, "KEISYO_NM") : .RM = RowStr(r, "SIRSK_RM")
            .YAYOI_HJO = RowStr(r, "YAYOI_HJO") : .BUGYO_TORISK = RowStr(r, "BUGYO_TORISK") : .DAIJIN_HJO = RowStr(r, "DAIJIN_HJO")
            .TIKU_CD = RowStr(r, "TIKU_CD") : .TIKU_NM = RowStr(r, "TIKU_NM")
            .POST_NO = RowStr(r, "POST_NO") : .ADR1 = RowStr(r, "ADR1") : .ADR2 = RowStr(r, "ADR2")
            .TELNO = RowStr(r, "TELNO") : .FAXNO = RowStr(r, "FAXNO") : .MAIL = RowStr(r, "MAIL") : .URL = RowStr(r, "URL")
            .GOTANTOU = RowStr(r, "GOTANTOU")
            ' CType from Integer to an enum does no range check, so a stored number without a
            ' matching member passes through as an undefined enum value; the same holds for every
            ' flag below.
            .SIME_TYPE = CType(RowInt(r, "SIME_TYPE"), genmSimeType)
            .KAISYU_CD_TUDO = RowStr(r, "KAISYU_CD_TUDO") : .KAISYU_NM_TUDO = RowStr(r, "KAISYU_NM_TUDO")
            .SIME_YMD1 = RowInt(r, "SIME_YMD1") : .KAISYU_CD1 = RowStr(r, "KAISYU_CD1") : .KAISYU_NM1 = RowStr(r, "KAISYU_NM1")
            .SIME_YMD2 = RowInt(r, "SIME_YMD2") : .KAISYU_CD2 = RowStr(r, "KAISYU_CD2") : .KAISYU_NM2 = RowStr(r, "KAISYU_NM2")
            .SIME_YMD3 = RowInt(r, "SIME_YMD3") : .KAISYU_CD3 = RowStr(r, "KAISYU_CD3") : .KAISYU_NM3 = RowStr(r, "KAISYU_NM3")
            .GENKAKE_FL = CType(RowInt(r, "GENKAKE_FL"), genmGenKakeFl)
            .TESUURYO_FL = CType(RowInt(r, "TESUURYO_FL"), genmTesuuryoFl) : .TEGATA_SITE = RowInt(r, "TEGATA_SITE")
            .SIRSK_SYUBETU = CType(RowInt(r, "SIRSK_SYUBETU"), genmSirskSyubetu)
            .SIRSK_KBN1 = RowStr(r, "SIRSK_KBN1") : .SIRSK_KBN2 = RowStr(r, "SIRSK_KBN2") : .SIRSK_KBN3 = RowStr(r, "SIRSK_KBN3")
            .SIRSK_KBN4 = RowStr(r, "SIRSK_KBN4") : .SIRSK_KBN5 = RowStr(r, "SIRSK_KBN5")
            .KNG_HSU_FL = CType(RowInt(r, "KNG_HSU_FL"), genmKngHsuFl)
            .JIGYOU_CD = RowStr(r, "JIGYOU_CD") : .JIGYOU_RM = RowStr(r, "JIGYOU_RM")
            .EIG_TNT_CD = RowStr(r, "EIG_TNT_CD") : .EIG_TNT_RM = RowStr(r, "EIG_TNT_RM")
            .SIRSK_BNR_CD1 = RowStr(r, "SIRSK_BNR_CD1") : .SIRSK_BNR_NM1 = RowStr(r, "SIRSK_BNR_NM1")
            .SIRSK_BNR_CD2 = RowStr(r, "SIRSK_BNR_CD2") : .SIRSK_BNR_NM2 = RowStr(r, "SIRSK_BNR_NM2")
            .SIRSK_BNR_CD3 = RowStr(r, "SIRSK_BNR_CD3") : .SIRSK_BNR_NM3 = RowStr(r, "SIRSK_BNR_NM3")
            .SIRSK_BNR_CD4 = RowStr(r, "SIRSK_BNR_CD4") : .SIRSK_BNR_NM4 = RowStr(r, "SIRSK_BNR_NM4")
            .SIRSK_BNR_CD5 = RowStr(r, "SIRSK_BNR_CD5") : .SIRSK_BNR_NM5 = RowStr(r, "SIRSK_BNR_NM5")
            ' SIHSK_RM, like TIKU_NM and the other name fields, exists only because of the joins
            ' in FncMakeSqlRead; WriteParams has no parameter for any of them.
            .OYA_FL = CType(RowInt(r, "OYA_FL"), genmOyaFl) : .SIHSK_CD = RowStr(r, "SIHSK_CD") : .SIHSK_RM = RowStr(r, "SIHSK_RM")
            .TKA_SYURUI = CType(RowInt(r, "TKA_SYURUI"), genmSirskTkaSyurui) : .TKA_KAKE_RATE = RowInt(r, "TKA_KAKE_RATE")
            .TAX_PROC_FL = CType(RowInt(r, "TAX_PROC_FL"), genmTaxProcFl) : .TAX_HSU_FL = CType(RowInt(r, "TAX_HSU_FL"), genmTaxHsuFl)
            .KOZA_CD = RowStr(r, "KOZA_CD") : .KOZA_NM = RowStr(r, "KOZA_NM")
            .SOUSAI_TOKSK_CD = RowStr(r, "SOUSAI_TOKSK_CD") : .SOUSAI_TOKSK_RM = RowStr(r, "SOUSAI_TOKSK_RM")
            .TUKA_CD = RowStr(r, "TUKA_CD")
            .BIKOU = RowStr(r, "BIKOU") : .BIKOU2 = RowStr(r, "BIKOU2") : .BIKOU3 = RowStr(r, "BIKOU3")
            .SIYO_KBN = CType(RowInt(r, "SIYO_KBN"), genmSiyoKbn)
            .FB_FL = CType(RowInt(r, "FB_FL"), genmFbFl)
            .FB_BANK_CD = RowStr(r, "FB_BANK_CD") : .FB_BANK_NM = RowStr(r, "FB_BANK_NM") : .FB_BANK_KN = RowStr(r, "FB_BANK_KN")
            .FB_SITEN_CD = RowStr(r, "FB_SITEN_CD") : .FB_SITEN_NM = RowStr(r, "FB_SITEN_NM") : .FB_SITEN_KN = RowStr(r, "FB_SITEN_KN")
            .FB_KOZA_NO = RowStr(r, "FB_KOZA_NO") : .FB_KOZA_SYU = CType(RowInt(r, "FB_KOZA_SYU"), genmKozaSyu)
            .FB_KOZA_KN = RowStr(r, "FB_KOZA_KN") : .FB_TAKO_FL = CType(RowInt(r, "FB_TAKO_FL"), genmFbTakoFl)
            ' FB_TESURYO is the only Decimal field, hence RowDec.
            .FB_TESURYO_FL = CType(RowInt(r, "FB_TESURYO_FL"), genmFbTesuryoFl) : .FB_TESURYO = RowDec(r, "FB_TESURYO")
            .FB_FURI_HOU_FL = CType(RowInt(r, "FB_FURI_HOU_FL"), genmFbFuriHouFl)
            ' SHA_SIM_YMD and SHA_FL are only read here; WriteParams has no parameter for either,
            ' so saving a record leaves them as they are in the table.
            .SHA_SIM_YMD = RowStr(r, "SHA_SIM_YMD") : .SHA_FL = RowInt(r, "SHA_FL")
            .TRK_YMD = RowYmd(r, "TRK_YMD") : .MNT_YMD = RowYmd(r, "MNT_YMD")
            ' The stored CNTER replaces the -1 default, which marks the record as read from the
            ' database.
            .INPMAN = RowStr(r, "INPMAN") : .CNTER = RowInt(r, "CNTER")
        End With
    End Sub

    ''' <summary>C_WRITE_COLS の値</summary>
    Protected Overrides Function WriteParams(ByRef PI_Struct As gtypSirsk) As List(Of SqlParameter)
        ' Every name in C_WRITE_COLS has a parameter here, so a column added to that list needs a
        ' pair here as well.
        Dim p As New List(Of SqlParameter)
        With PI_Struct
            ' An empty INPMAN is replaced by FK01.gstrInpMan, so a record built without an
            ' operator name still has one written.
            For Each v As Object() In New Object()() {
                    New Object() {"SIRSK_CD", .CD}, New Object() {"SIRSK_KM", .KM}, New Object() {"SIRSK_NM1", .NM1}, New Object() {"SIRSK_NM2", .NM2},
                    New Object() {"KEISYO_NM", .KEISYO_NM}, New Object() {"SIRSK_RM", .RM}, New Object() {"YAYOI_HJO", .YAYOI_HJO},
                    New Object() {"BUGYO_TORISK", .BUGYO_TORISK}, New Object() {"DAIJIN_HJO", .DAIJIN_HJO}, New Object() {"TIKU_CD", .TIKU_CD},
                    New Object() {"POST_NO", .POST_NO}, New Object() {"ADR1", .ADR1}, New Object() {"ADR2", .ADR2}, New Object() {"TELNO", .TELNO},
                    New Object() {"FAXNO", .FAXNO}, New Object() {"MAIL", .MAIL}, New Object() {"URL", .URL}, New Object() {"GOTANTOU", .GOTANTOU},
                    New Object() {"SIME_TYPE", .SIME_TYPE}, New Object() {"KAISYU_CD_TUDO", .KAISYU_CD_TUDO},
                    New Object() {"SIME_YMD1", .SIME_YMD1}, New Object() {"KAISYU_CD1", .KAISYU_CD1},
                    New Object() {"SIME_YMD2", .SIME_YMD2}, New Object() {"KAISYU_CD2", .KAISYU_CD2},
                    New Object() {"SIME_YMD3", .SIME_YMD3}, New Object() {"KAISYU_CD3", .KAISYU_CD3},
                    New Object() {"GENKAKE_FL", .GENKAKE_FL}, New Object() {"TESUURYO_FL", .TESUURYO_FL}, New Object() {"TEGATA_SITE", .TEGATA_SITE},
                    New Object() {"SIRSK_SYUBETU", .SIRSK_SYUBETU}, New Object() {"SIRSK_KBN1", .SIRSK_KBN1}, New Object() {"SIRSK_KBN2", .SIRSK_KBN2},
                    New Object() {"SIRSK_KBN3", .SIRSK_KBN3}, New Object() {"SIRSK_KBN4", .SIRSK_KBN4}, New Object() {"SIRSK_KBN5", .SIRSK_KBN5},
                    New Object() {"KNG_HSU_FL", .KNG_HSU_FL}, New Object() {"JIGYOU_CD", .JIGYOU_CD}, New Object() {"EIG_TNT_CD", .EIG_TNT_CD},
                    New Object() {"SIRSK_BNR_CD1", .SIRSK_BNR_CD1}, New Object() {"SIRSK_BNR_CD2", .SIRSK_BNR_CD2},
                    New Object() {"SIRSK_BNR_CD3", .SIRSK_BNR_CD3}, New Object() {"SIRSK_BNR_CD4", .SIRSK_BNR_CD4},
                    New Object() {"SIRSK_BNR_CD5", .SIRSK_BNR_CD5}, New Object() {"OYA_FL", .OYA_FL}, New Object() {"SIHSK_CD", .SIHSK_CD},
                    New Object() {"TKA_SYURUI", .TKA_SYURUI}, New Object() {"TKA_KAKE_RATE", .TKA_KAKE_RATE},
                    New Object() {"TAX_PROC_FL", .TAX_PROC_FL}, New Object() {"TAX_HSU_FL", .TAX_HSU_FL}, New Object() {"KOZA_CD", .KOZA_CD},
                    New Object() {"SOUSAI_TOKSK_CD", .SOUSAI_TOKSK_CD}, New Object() {"TUKA_CD", .TUKA_CD},
                    New Object() {"BIKOU", .BIKOU}, New Object() {"BIKOU2", .BIKOU2}, New Object() {"BIKOU3", .BIKOU3}, New Object() {"SIYO_KBN", .SIYO_KBN},
                    New Object() {"FB_FL", .FB_FL}, New Object() {"FB_BANK_CD", .FB_BANK_CD}, New Object() {"FB_BANK_NM", .FB_BANK_NM},
                    New Object() {"FB_BANK_KN", .FB_BANK_KN}, New Object() {"FB_SITEN_CD", .FB_SITEN_CD}, New Object() {"FB_SITEN_NM", .FB_SITEN_NM},
                    New Object() {"FB_SITEN_KN", .FB_SITEN_KN}, New Object() {"FB_KOZA_NO", .FB_KOZA_NO}, New Object() {"FB_KOZA_SYU", .FB_KOZA_SYU},
                    New Object() {"FB_KOZA_KN", .FB_KOZA_KN}, New Object() {"FB_TAKO_FL", .FB_TAKO_FL}, New Object() {"FB_TESURYO_FL", .FB_TESURYO_FL},
                    New Object() {"FB_TESURYO", .FB_TESURYO}, New Object() {"FB_FURI_HOU_FL", .FB_FURI_HOU_FL},
                    New Object() {"INPMAN", If(.INPMAN = "", FK01.gstrInpMan, .INPMAN)}}
                ' The first element of each pair is the column name, e.g. {"SIRSK_CD", .CD}
                ' becomes a parameter named @SIRSK_CD holding .CD.
                p.Add(Prm("@" & CStr(v(0)), v(1)))
            Next
            ' The two date strings go through DatePrm with m_Com01 instead of Prm; TRK_YMD gets a
            ' parameter here although it is listed in C_OTHER_COLS, not C_WRITE_COLS.
            p.Add(DatePrm("@MNT_YMD", .MNT_YMD, m_Com01))
            p.Add(DatePrm("@TRK_YMD", .TRK_YMD, m_Com01))
        End With
        ' KaisyaPrm takes nothing from the record, so the company written does not come from
        ' gtypSirsk.
        p.Add(KaisyaPrm())
        Return p
    End Function
#End Region

#Region "チェック"
    ''' <summary>
    ''' 登録前チェック（同時使用のチェックを除く）。誤りの項目名とメッセージの一覧を返す（空なら誤りなし）。
    ''' </summary>
    Public Function FncErrCheck(ByRef PI_Struct As gtypSirsk, ByRef PO_ErrMsg As String) As List(Of MstDef.gtypMstErrCheck)
        ' Every failure is collected instead of stopping at the first, so a caller gets all faulty
        ' fields in one pass; the add lambda wraps SetValue and Add so each check stays on one
        ' line.
        Dim lst As New List(Of MstDef.gtypMstErrCheck)
        Dim add As Action(Of String, String) = Sub(koumoku As String, msg As String)
                                                   Dim e As MstDef.gtypMstErrCheck = Nothing
                                                   e.SetValue(koumoku, msg)
                                                   lst.Add(e)
                                               End Sub
        Try
            ' Cleared first so a message left from an earlier call is not read as a new exception.
            PO_ErrMsg = ""
            With PI_Struct
                ' Required fields are tested after Trim, so a value of only spaces counts as
                ' empty; a Nothing string throws here and ends in the Catch, so the structure must
                ' have been Initialize'd.
                If .CD.Trim = "" Then add("SIRSK_CD", "仕入先コードを入力して下さい。")
                If .NM1.Trim = "" Then add("SIRSK_NM1", "仕入先名を入力して下さい。")
                If .RM.Trim = "" Then add("SIRSK_RM", "仕入先略名を入力して下さい。")
                If .EIG_TNT_CD.Trim = "" Then add("EIG_TNT_CD", "営業担当者を入力して下さい。")
                ' A Ko record must name a different supplier as SIHSK_CD; e.g. CD "100" with
                ' SIHSK_CD " 100 " fails, because both sides are trimmed before comparing.
                If .OYA_FL = genmOyaFl.Ko Then
                    If .SIHSK_CD.Trim = "" Then
                        add("SIHSK_CD", "支払先を指定してください。")
                    ElseIf .SIHSK_CD.Trim = .CD.Trim Then
                        add("SIHSK_CD", "この仕入先を支払先として使用しない場合は別コードの仕入先を支払先に指定してください")
                    End If
                End If
                ' This combination check runs for Oya and Ko records alike, unlike the closing and
                ' FB checks below.
                If .SIME_TYPE = genmSimeType.Tudo And .TAX_PROC_FL = genmTaxProcFl.SeiqSoto Then
                    add("TAX_PROC_FL", "都度支払の場合、税処理区分で支払時外税は選択できません")
                End If
                ' Closing-day and FB checks run only for Oya records; CheckSime gets the same add,
                ' so its findings land in this list under the label 決済方法.
                If .OYA_FL = genmOyaFl.Oya Then
                    CheckSime(.SIME_TYPE, .SIME_YMD1, .SIME_YMD2, .SIME_YMD3, .KAISYU_CD_TUDO, .KAISYU_CD1, .KAISYU_CD2, .KAISYU_CD3, "決済方法", add)
                    ' With FB_FL Suru, each of the six bank fields must have a value; a third
                    ' element of "Z" marks the three kana fields.
                    If .FB_FL = genmFbFl.Suru Then
                        For Each fb As String() In {New String() {.FB_BANK_CD, "FB取引銀行番号", ""}, New String() {.FB_BANK_KN, "FB銀行カナ", "Z"},
                                                    New String() {.FB_SITEN_CD, "FB銀行支店番号", ""}, New String() {.FB_SITEN_KN, "FB銀行支店カナ", "Z"},
                                                    New String() {.FB_KOZA_NO, "FB口座番号", ""}, New String() {.FB_KOZA_KN, "FB口座名義カナ", "Z"}}
                            ' Because of ElseIf, a blank kana field reports only the missing-value
                            ' message, never the character check.
                            If fb(0).Trim = "" Then
                                add(fb(1), "FBデータを作成する場合は" & fb(1) & "を指定してください")
                            ElseIf fb(2) = "Z" AndAlso Not Com06.Com06_IsZenginString(fb(0).Trim) Then
                                add(fb(1), fb(1) & "に全銀ﾌｫｰﾏｯﾄで許可されていない文字が含まれています")
                            End If
                        Next
                    End If
                End If
            End With
        Catch exp As Exception
            ' An exception becomes both PO_ErrMsg and an entry with an empty item name, so the
            ' returned list is never empty after an exception, and the entries found before it are
            ' kept.
            PO_ErrMsg = ExpMsg(exp)
            add("", PO_ErrMsg)
        End Try
        Return lst
    End Function
#End Region

#Region "構造体"
    ''' <summary>仕入先（M42_SIRSK の列と、名称の列）。使う前に Initialize する。</summary>
    Public Structure gtypSirsk
        ''' <summary>
        ''' The supplier's own code; GetKeys returns it as the key and FncErrCheck compares it with
        ''' SIHSK_CD.
        ''' </summary>
        Public CD As String
        Public KM As String
        Public NM1 As String
        Public NM2 As String
        Public KEISYO_NM As String
        Public RM As String
        Public YAYOI_HJO As String
        Public BUGYO_TORISK As String
        Public DAIJIN_HJO As String
        Public TIKU_CD As String
        ''' <summary>
        ''' Name fields like this one are filled only by the read query's joins; changing the
        ''' matching code does not update them until the record is read again.
        ''' </summary>
        Public TIKU_NM As String
        Public POST_NO As String
        Public ADR1 As String
        Public ADR2 As String
        Public TELNO As String
        Public FAXNO As String
        Public MAIL As String
        Public URL As String
        Public GOTANTOU As String
        Public SIME_TYPE As genmSimeType
        Public KAISYU_CD_TUDO As String
        Public KAISYU_NM_TUDO As String
        Public SIME_YMD1 As Integer
        Public KAISYU_CD1 As String
        Public KAISYU_NM1 As String
        Public SIME_YMD2 As Integer
        Public KAISYU_CD2 As String
        Public KAISYU_NM2 As String
        Public SIME_YMD3 As Integer
        Public KAISYU_CD3 As String
        Public KAISYU_NM3 As String
        Public GENKAKE_FL As genmGenKakeFl
        Public TESUURYO_FL As genmTesuuryoFl
        Public TEGATA_SITE As Integer
        Public SIRSK_SYUBETU As genmSirskSyubetu
        Public SIRSK_KBN1 As String
        Public SIRSK_KBN2 As String
        Public SIRSK_KBN3 As String
        Public SIRSK_KBN4 As String
        Public SIRSK_KBN5 As String
        Public KNG_HSU_FL As genmKngHsuFl
        Public JIGYOU_CD As String
        Public JIGYOU_RM As String
        Public EIG_TNT_CD As String
        Public EIG_TNT_RM As String
        Public SIRSK_BNR_CD1 As String
        Public SIRSK_BNR_NM1 As String
        Public SIRSK_BNR_CD2 As String
        Public SIRSK_BNR_NM2 As String
        Public SIRSK_BNR_CD3 As String
        Public SIRSK_BNR_NM3 As String
        Public SIRSK_BNR_CD4 As String
        Public SIRSK_BNR_NM4 As String
        Public SIRSK_BNR_CD5 As String
        Public SIRSK_BNR_NM5 As String
        ''' <summary>
        ''' Decides what FncErrCheck demands: Ko needs a SIHSK_CD naming another supplier, Oya gets
        ''' the closing and FB checks.
        ''' </summary>
        Public OYA_FL As genmOyaFl
        ''' <summary>
        ''' For a Ko record, the code of another supplier; the read query self-joins on it to fill
        ''' SIHSK_RM.
        ''' </summary>
        Public SIHSK_CD As String
        Public SIHSK_RM As String
        Public TKA_SYURUI As genmSirskTkaSyurui
        Public TKA_KAKE_RATE As Integer
        Public TAX_PROC_FL As genmTaxProcFl
        Public TAX_HSU_FL As genmTaxHsuFl
        Public KOZA_CD As String
        Public KOZA_NM As String
        Public SOUSAI_TOKSK_CD As String
        Public SOUSAI_TOKSK_RM As String
        Public TUKA_CD As String
        Public BIKOU As String
        Public BIKOU2 As String
        Public BIKOU3 As String
        Public SIYO_KBN As genmSiyoKbn
        Public FB_FL As genmFbFl
        Public FB_BANK_CD As String
        Public FB_BANK_NM As String
        Public FB_BANK_KN As String
        Public FB_SITEN_CD As String
        Public FB_SITEN_NM As String
        Public FB_SITEN_KN As String
        Public FB_KOZA_NO As String
        Public FB_KOZA_SYU As genmKozaSyu
        Public FB_KOZA_KN As String
        Public FB_TAKO_FL As genmFbTakoFl
        Public FB_TESURYO_FL As genmFbTesuryoFl
        Public FB_TESURYO As Decimal
        Public FB_FURI_HOU_FL As genmFbFuriHouFl
        ''' <summary>読むだけ（支払締切が書く）</summary>
        Public SHA_SIM_YMD As String
        Public SHA_FL As Integer
        Public TRK_YMD As String
        Public MNT_YMD As String
        Public INPMAN As String
        ''' <summary>-1：データベースから読んでいない（更新で CNTER を比べない）</summary>
        Public CNTER As Integer
        ''' <summary>
        ''' Not a table column: SetToStruct does not read it and WriteParams does not write it;
        ''' Initialize sets Skip.
        ''' </summary>
        Public KousinSiji As defKousin

        ''' <summary>
        ''' Must run before use: without it the String fields stay Nothing, and the Trim calls in
        ''' FncErrCheck would throw.
        ''' </summary>
        Public Sub Initialize()
            CD = "" : KM = "" : NM1 = "" : NM2 = "" : KEISYO_NM = "" : RM = ""
            YAYOI_HJO = "" : BUGYO_TORISK = "" : DAIJIN_HJO = "" : TIKU_CD = "" : TIKU_NM = ""
            POST_NO = "" : ADR1 = "" : ADR2 = "" : TELNO = "" : FAXNO = "" : MAIL = "" : URL = "" : GOTANTOU = ""
            ' 新しい仕入先は月末締め
            SIME_TYPE = genmSimeType.Tuki : KAISYU_CD_TUDO = "" : KAISYU_NM_TUDO = ""
            SIME_YMD1 = 99 : KAISYU_CD1 = "" : KAISYU_NM1 = ""
            SIME_YMD2 = 0 : KAISYU_CD2 = "" : KAISYU_NM2 = ""
            SIME_YMD3 = 0 : KAISYU_CD3 = "" : KAISYU_NM3 = ""
            GENKAKE_FL = genmGenKakeFl.Kake : TESUURYO_FL = 0 : TEGATA_SITE = 0 : SIRSK_SYUBETU = 0
            SIRSK_KBN1 = "" : SIRSK_KBN2 = "" : SIRSK_KBN3 = "" : SIRSK_KBN4 = "" : SIRSK_KBN5 = ""
            KNG_HSU_FL = genmKngHsuFl.Down : JIGYOU_CD = "" : JIGYOU_RM = "" : EIG_TNT_CD = "" : EIG_TNT_RM = ""
            SIRSK_BNR_CD1 = "" : SIRSK_BNR_NM1 = "" : SIRSK_BNR_CD2 = "" : SIRSK_BNR_NM2 = "" : SIRSK_BNR_CD3 = "" : SIRSK_BNR_NM3 = ""
            SIRSK_BNR_CD4 = "" : SIRSK_BNR_NM4 = "" : SIRSK_BNR_CD5 = "" : SIRSK_BNR_NM5 = ""
            OYA_FL = genmOyaFl.Oya : SIHSK_CD = "" : SIHSK_RM = ""
            TKA_SYURUI = genmSirskTkaSyurui.HyojunSir : TKA_KAKE_RATE = 100
            TAX_PROC_FL = genmTaxProcFl.SeiqSoto : TAX_HSU_FL = genmTaxHsuFl.Down
            KOZA_CD = "" : KOZA_NM = "" : SOUSAI_TOKSK_CD = "" : SOUSAI_TOKSK_RM = "" : TUKA_CD = "JPY"
            BIKOU = "" : BIKOU2 = "" : BIKOU3 = "" : SIYO_KBN = genmSiyoKbn.SiyoOn
            FB_FL = genmFbFl.Sinai : FB_BANK_CD = "" : FB_BANK_NM = "" : FB_BANK_KN = ""
            FB_SITEN_CD = "" : FB_SITEN_NM = "" : FB_SITEN_KN = "" : FB_KOZA_NO = "" : FB_KOZA_SYU = genmKozaSyu.Futu : FB_KOZA_KN = ""
            FB_TAKO_FL = 0 : FB_TESURYO_FL = 0 : FB_TESURYO = 0 : FB_FURI_HOU_FL = 0
            SHA_SIM_YMD = "" : SHA_FL = 0
            ' CNTER = -1 marks a record not yet read from the database; SetToStruct replaces it
            ' with the stored value.
            TRK_YMD = "" : MNT_YMD = "" : INPMAN = "" : CNTER = -1
            KousinSiji = defKousin.Skip
        End Sub
    End Structure

    ''' <summary>GetSirsk の条件。空文字列・All・0 はその条件なし。</summary>
    Public Structure gtypSearch
        Public Cd1 As String
        Public Cd2 As String
        Public Cd_Like As String
        Public Km_Like As String
        Public Nm_Like As String
        Public Adr_Like As String
        Public JigyouCd As String
        Public SihskCd As String
        Public TikuCd As String
        Public SirskBnrCd1 As String
        Public SirskBnrCd2 As String
        Public SirskBnrCd3 As String
        Public SirskBnrCd4 As String
        Public SirskBnrCd5 As String
        ''' <summary>締切形式のビット和（1:月締め 2:週締め 4:都度）</summary>
        Public SimeType As Integer
        ''' <summary>税処理区分のビット和（1:支払時外税 2:伝票毎外税 4:伝票毎内税 8:伝票明細毎外税 16:税計算なし）</summary>
        Public TaxProcKbn As Integer
        ''' <summary>締日1～3のどれかがこの日</summary>
        Public SimeYmd_Any As String
        ''' <summary>
        ''' All means no usage-class condition; GetOneSirsk sets this through SetJokenOne from its
        ''' PI_SiyoKbn, which defaults to All.
        ''' </summary>
        Public SiyoKbn As defFindSiyoKbn

        ''' <summary>
        ''' SetJokenOne calls this before setting the code, so no condition from an earlier search
        ''' leaks into a single-record read.
        ''' </summary>
        Public Sub Initialize()
            Cd1 = "" : Cd2 = "" : Cd_Like = "" : Km_Like = "" : Nm_Like = "" : Adr_Like = ""
            JigyouCd = "" : SihskCd = "" : TikuCd = ""
            SirskBnrCd1 = "" : SirskBnrCd2 = "" : SirskBnrCd3 = "" : SirskBnrCd4 = "" : SirskBnrCd5 = ""
            SimeType = 0 : TaxProcKbn = 0 : SimeYmd_Any = "" : SiyoKbn = defFindSiyoKbn.All
        End Sub
    End Structure
#End Region

End Class

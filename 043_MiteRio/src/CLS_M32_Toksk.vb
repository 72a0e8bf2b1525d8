Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' 得意先マスタ M32_TOKSK のデータアクセス（会社 FK01.gstrKaiCd のデータのみ）。
''' 戻り値は FNC_OK、該当なし FNC_INV、異常は負の値で、理由は PO_ErrMsg に入る。
''' 追加・更新・削除は PI_CanCommit が True のとき自分でトランザクションを開始・確定し、
''' False のときは呼び出し元のトランザクションの中で行う。変更の前後は MR32_TOKSK_LOG に残す。
''' </summary>
Public Class CLS_M32_Toksk
    Inherits CLS_MstTorisk(Of CLS_M32_Toksk.gtypToksk)

    ''' <summary>GetToksk の検索条件（GetOneToksk は自分のコードで書き換える）</summary>
    Public m_Joken As gtypSearch

    ''' <summary>INSERT・UPDATE で書く列（TOKSK_CD は UPDATE では書かない）</summary>
    Private Shared ReadOnly C_WRITE_COLS() As String = {
        "TOKSK_CD", "TOKSK_KM", "TOKSK_NM1", "TOKSK_NM2", "KEISYO_NM", "TOKSK_RM", "YAYOI_HJO", "BUGYO_TORISK",
        "DAIJIN_HJO", "TIKU_CD", "POST_NO", "ADR1", "ADR2", "TELNO", "FAXNO", "MAIL", "URL", "GOTANTOU",
        "SIME_TYPE", "KAISYU_CD_TUDO", "SIME_YMD1", "KAISYU_CD1", "SIME_YMD2", "KAISYU_CD2", "SIME_YMD3", "KAISYU_CD3",
        "CHUKET_MD", "CHUKET_KAISYU_CD", "HONKET_MD", "HONKET_KAISYU_CD", "TESUURYO_FL", "TEGATA_SITE",
        "NHN_PRN_FL", "SOKUDEN_FL", "SEK_PRN_FL", "TOKSK_SYUBETU",
        "TOKSK_KBN1", "TOKSK_KBN2", "TOKSK_KBN3", "TOKSK_KBN4", "TOKSK_KBN5", "KNG_HSU_FL", "JIGYOU_CD", "EIG_TNT_CD",
        "TOKSK_BNR_CD1", "TOKSK_BNR_CD2", "TOKSK_BNR_CD3", "TOKSK_BNR_CD4", "TOKSK_BNR_CD5",
        "OYA_FL", "SEQSK_CD", "NYUKIN_GRP_KBN", "TKA_SYURUI", "TKA_KAKE_RATE", "TAX_PROC_FL", "TAX_HSU_FL",
        "KOZA_CD", "SOUSAI_SIRSK_CD", "YSN_T_DAY", "YSN_T_GAK", "YSN_R_DAY", "YSN_R_GAK", "IRAININ_NM",
        "JIDO_HIKI_YOUHI", "JIDO_HIKI_KOZA_FL", "JIDO_BANK_CD", "JIDO_BANK_NM", "JIDO_SITEN_CD", "JIDO_SITEN_NM",
        "JIDO_KOZA_SYU", "JIDO_KOZA_NO", "JIDO_MEIGI", "UNSOU_CD", "SOUFU_CD", "TUKA_CD",
        "BIKOU", "BIKOU2", "BIKOU3", "SIYO_KBN", "MNT_YMD", "INPMAN"}

    ''' <summary>履歴に写す、画面・取込では書かない列（請求締切と伝票の処理が書く）</summary>
    Private Shared ReadOnly C_OTHER_COLS() As String = {"GAIKOKU_FL", "HINDO", "SEIQ_SIM_YMD", "SEIQ_FL", "SEIQ_KAKUTEI_YMD", "TRK_YMD", "CNTER"}

    ''' <summary>削除できない：この得意先を使っているデータ（表、列、名称）</summary>
    Private Shared ReadOnly C_USE_TBLS(,) As String = {
        {"D06_JYU_HD", "TOKSK_CD", "受注データ"},
        {"D11_URI_HD", "TOKSK_CD", "売上データ"},
        {"D71_NYUKN_HD", "TOKSK_CD", "入金データ"},
        {"D82_SHA_BD", "TOKSK_CD", "支払データ"},
        {"M33_NOUNYUSAKI", "TOKSK_CD", "納入先マスタ"}}

    ''' <summary>得意先と一緒に削除するマスタ（表、列、名称）</summary>
    Private Shared ReadOnly C_OTHER_TBLS(,) As String = {
        {"M09_TOKSK_HIN_INSATU", "TOKSK_CD", "得意先別印刷用商品コードマスタ"},
        {"M54_TOKSK_HIN_TNK", "TOKSK_CD", "得意先商品別単価マスタ"},
        {"M56_T_N_HIN_SUR_TNK", "TOKSK_CD", "得意先納入先商品数量別単価マスタ"},
        {"M91_TOKSK_YOSAN", "TOKSK_CD", "得意先予算マスタ"},
        {"M63_SEQSK_ZAN", "SEQSK_CD", "請求先残高マスタ"}}

    Public Sub New(ByRef PI_Com01 As Com01)
        ' The base class receives the table, the column prefix, SEQSK_CD as the link to the
        ' billing customer, the two display names and the four lists. Adding a written column or a
        ' dependent table therefore means changing the arrays above, not this call.
        MyBase.New(PI_Com01, "M32_TOKSK", "TOKSK", "SEQSK_CD", "得意先", "請求先", C_WRITE_COLS, C_OTHER_COLS, C_USE_TBLS, C_OTHER_TBLS)
        ' Without this call the strings in m_Joken would be Nothing. Initialize leaves every
        ' condition empty or All, so a GetToksk run before any condition is set filters by company
        ' alone.
        m_Joken.Initialize()
    End Sub

#Region "読込"
    ''' <summary>m_Joken に合う得意先を PO_DataList に（コード順）</summary>
    Public Function GetToksk(ByRef PO_DataList As List(Of gtypToksk), ByRef PO_ErrMsg As String) As Integer
        ' This reads with whatever m_Joken holds at the time. A GetOneToksk call overwrites the
        ' conditions, so set them in full before each list read.
        Return GetList(PO_DataList, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' 1件読込：得意先 PI_Cd を myData に、その請求先を OyaData に（m_Joken は書き換わる）。
    ''' 戻り値 FNC_OK、該当なし FNC_INV。
    ''' </summary>
    Public Function GetOneToksk(ByVal PI_Cd As String, ByRef PO_ErrMsg As String,
                                Optional ByRef PI_SiyoKbn As defFindSiyoKbn = defFindSiyoKbn.All) As Integer
        ' PI_SiyoKbn defaults to All, so when it is omitted the customer is found whatever its
        ' usage state.
        Return GetOne(PI_Cd, PO_ErrMsg, PI_SiyoKbn)
    End Function

    Protected Overrides Sub SetJokenOne(ByVal PI_Cd As String, ByVal PI_SiyoKbn As defFindSiyoKbn)
        ' Initialize runs first so that conditions left by an earlier GetToksk cannot hide the
        ' customer being looked up (name, area, tax or currency filters, for example). Cd1 and Cd2
        ' then both get PI_Cd, e.g. "000100" for each, so the code condition names just that code.
        m_Joken.Initialize()
        m_Joken.Cd1 = PI_Cd
        m_Joken.Cd2 = PI_Cd
        m_Joken.SiyoKbn = PI_SiyoKbn
    End Sub

    Protected Overrides Sub InitStruct(ByRef PO_Struct As gtypToksk)
        ' This lets the base class reset a record through the struct's own Initialize, so the
        ' record gets the same defaults as a new customer.
        PO_Struct.Initialize()
    End Sub

    Protected Overrides Sub GetKeys(ByRef PI_Struct As gtypToksk, ByRef PO_Cd As String, ByRef PO_OyaCd As String, ByRef PO_Cnter As Integer)
        ' It hands the base class three values: the record's own code, its billing customer code
        ' (the column the constructor names as the link) and CNTER.
        PO_Cd = PI_Struct.CD
        PO_OyaCd = PI_Struct.SEQSK_CD
        PO_Cnter = PI_Struct.CNTER
    End Sub

    ''' <summary>検索の SQL。条件の値は PO_Prms に入れる。</summary>
    Protected Overrides Function FncMakeSqlRead(ByRef PO_Prms As List(Of SqlParameter)) As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT TK.*, ")
        ' Every joined name goes through ISNULL(..., ''), so a code with no matching master row
        ' gives an empty name instead of NULL.
        sql.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ISNULL(TN.TAN_RM, '') AS EIG_TNT_RM, ")
        ' This loop adds TOKSK_BNR_NM1 to TOKSK_BNR_NM5 from the aliases TB1 to TB5 joined further
        ' down. Each of these lines ends in a comma because more columns follow.
        For ii As Integer = 1 To 5
            sql.AppendLine(" ISNULL(TB" & ii & ".TOKSK_BNR_NM, '') AS TOKSK_BNR_NM" & ii & ", ")
        Next
        ' SEQSK_RM is the billing customer's short name, taken from the self-join SQ below.
        sql.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ISNULL(SQ.TOKSK_RM, '') AS SEQSK_RM, ")
        sql.AppendLine(" ISNULL(KST.KAISYU_NM, '') AS KAISYU_NM_TUDO, ISNULL(KS1.KAISYU_NM, '') AS KAISYU_NM1, ")
        sql.AppendLine(" ISNULL(KS2.KAISYU_NM, '') AS KAISYU_NM2, ISNULL(KS3.KAISYU_NM, '') AS KAISYU_NM3, ")
        sql.AppendLine(" ISNULL(KSC.KAISYU_NM, '') AS CHUKET_KAISYU_NM, ISNULL(KSH.KAISYU_NM, '') AS HONKET_KAISYU_NM, ")
        sql.AppendLine(" ISNULL(UN.UNSOU_NM, '') AS UNSOU_NM, ISNULL(SF.SOUFU_RM, '') AS SOUFU_RM, ")
        ' This column line has no trailing comma because FROM comes next.
        sql.AppendLine(" ISNULL(KZ.KOZA_NM, '') AS KOZA_NM, ISNULL(SS.SIRSK_RM, '') AS SOUSAI_SIRSK_RM ")
        sql.AppendLine("FROM M32_TOKSK AS TK ")
        ' All joins are LEFT JOINs, so a customer is still returned when a referenced code has no
        ' master row. Each join also matches KAISYA_CD, so another company's master row with the
        ' same code is not picked up.
        sql.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = TK.JIGYOU_CD AND JG.KAISYA_CD = TK.KAISYA_CD ")
        sql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = TK.EIG_TNT_CD AND TN.KAISYA_CD = TK.KAISYA_CD ")
        For ii As Integer = 1 To 5
            ' The category kind is a literal taken from the loop counter. For ii = 3 this gives
            ' TB3.TOKSK_BNR_KBN = '3' AND TB3.TOKSK_BNR_CD = TK.TOKSK_BNR_CD3.
            sql.AppendLine(" LEFT JOIN M31_TOKSK_BNR AS TB" & ii & " ON TB" & ii & ".TOKSK_BNR_KBN = '" & ii & "' AND TB" & ii &
                           ".TOKSK_BNR_CD = TK.TOKSK_BNR_CD" & ii & " AND TB" & ii & ".KAISYA_CD = TK.KAISYA_CD ")
        Next
        sql.AppendLine(" LEFT JOIN M27_TIKU AS TI ON TI.TIKU_CD = TK.TIKU_CD AND TI.KAISYA_CD = TK.KAISYA_CD ")
        ' This self-joins on SEQSK_CD. A customer whose billing customer is itself gets its own
        ' short name as SEQSK_RM.
        sql.AppendLine(" LEFT JOIN M32_TOKSK AS SQ ON SQ.TOKSK_CD = TK.SEQSK_CD AND SQ.KAISYA_CD = TK.KAISYA_CD ")
        ' There are six collection method columns, each paired with an alias. KST is the
        ' per-transaction one, KS1 to KS3 go with closing days 1 to 3, and KSC and KSH go with the
        ' two settlements.
        For Each ks As String() In {New String() {"KST", "KAISYU_CD_TUDO"}, New String() {"KS1", "KAISYU_CD1"}, New String() {"KS2", "KAISYU_CD2"},
                                    New String() {"KS3", "KAISYU_CD3"}, New String() {"KSC", "CHUKET_KAISYU_CD"}, New String() {"KSH", "HONKET_KAISYU_CD"}}
            sql.AppendLine(" LEFT JOIN M23_KAISYU AS " & ks(0) & " ON " & ks(0) & ".KAISYU_CD = TK." & ks(1) & " AND " & ks(0) & ".GYO_NO = 1 AND " &
                           ks(0) & ".KAISYA_CD = TK.KAISYA_CD ")
        Next
        sql.AppendLine(" LEFT JOIN M35_UNSOU AS UN ON UN.UNSOU_CD = TK.UNSOU_CD AND UN.KAISYA_CD = TK.KAISYA_CD ")
        sql.AppendLine(" LEFT JOIN M36_SOUFU AS SF ON SF.SOUFU_CD = TK.SOUFU_CD AND SF.KAISYA_CD = TK.KAISYA_CD ")
        sql.AppendLine(" LEFT JOIN M24_KOZA AS KZ ON KZ.KOZA_CD = TK.KOZA_CD AND KZ.KAISYA_CD = TK.KAISYA_CD ")
        sql.AppendLine(" LEFT JOIN M42_SIRSK AS SS ON SS.SIRSK_CD = TK.SOUSAI_SIRSK_CD AND SS.KAISYA_CD = TK.KAISYA_CD ")
        ' Each condition appended after WHERE ends in AND. The company condition is added last,
        ' and that is what closes the chain, so a new condition must follow the same pattern and
        ' go before it.
        sql.AppendLine("WHERE ")

        With m_Joken
            ' The five category codes are passed as one array, in order 1 to 5.
            AppendJoken(sql, PO_Prms, "TK", .Cd1, .Cd2, .Cd_Like, .Km_Like, .Nm_Like, .Adr_Like, .JigyouCd, .SeqskCd, .TikuCd,
                        {.TokskBnrCd1, .TokskBnrCd2, .TokskBnrCd3, .TokskBnrCd4, .TokskBnrCd5}, .SimeType, .TaxProcKbn, .SimeYmd_Any, .SiyoKbn)
            ' 国内は円、海外は円以外の通貨
            If .GaikokuFl = enmFindGaikokuFl.Uti Then sql.AppendLine(" TK.TUKA_CD = 'JPY' AND ")
            ' With All, neither currency line is added, so both yen and foreign-currency customers
            ' are listed.
            If .GaikokuFl = enmFindGaikokuFl.Soto Then sql.AppendLine(" TK.TUKA_CD <> 'JPY' AND ")
        End With
        sql.AppendLine(" TK.KAISYA_CD = @KAISYA_CD ")
        sql.AppendLine("ORDER BY TK.TOKSK_CD ")
        Return sql.ToString
    End Function

    Protected Overrides Sub SetToStruct(ByRef PI_Row As DataRow, ByRef PO_Struct As gtypToksk)
        ' Initialize runs first so that KousinSiji, which has no column, starts as defKousin.Skip
        ' on every record read.
        PO_Struct.Initialize()
        Dim r As DataRow = PI_Row
        With PO_Struct
            .CD = RowStr(r, "TOKSK_CD") : .KM = RowStr(r, "TOKSK_KM") : .NM1 = RowStr(r, "TOKSK_NM1") : .NM2 = RowStr(r, "TOKSK_NM2")
            .KEISYO_NM = RowStr(r, "KEISYO_NM") : .RM = RowStr(r, "TOKSK_RM")
            .YAYOI_HJO = RowStr(r, "YAYOI_HJO") : .BUGYO_TORISK = RowStr(r, "BUGYO_TORISK") : .DAIJIN_HJO = RowStr(r, "DAIJIN_HJO")
            ' Name fields such as TIKU_NM come only from the aliases in FncMakeSqlRead. A row from
            ' a plain SELECT on M32_TOKSK would not have them.
            .TIKU_CD = RowStr(r, "TIKU_CD") : .TIKU_NM = RowStr(r, "TIKU_NM")
            .POST_NO = RowStr(r, "POST_NO") : .ADR1 = RowStr(r, "ADR1") : .ADR2 = RowStr(r, "ADR2")
            .TELNO = RowStr(r, "TELNO") : .FAXNO = RowStr(r, "FAXNO") : .MAIL = RowStr(r, "MAIL") : .URL = RowStr(r, "URL")
            .GOTANTOU = RowStr(r, "GOTANTOU")
            ' Integer columns are cast to their enums without checking the stored value.
            .SIME_TYPE = CType(RowInt(r, "SIME_TYPE"), genmSimeType)
            .KAISYU_CD_TUDO = RowStr(r, "KAISYU_CD_TUDO") : .KAISYU_NM_TUDO = RowStr(r, "KAISYU_NM_TUDO")
            .SIME_YMD1 = RowInt(r, "SIME_YMD1") : .KAISYU_CD1 = RowStr(r, "KAISYU_CD1") : .KAISYU_NM1 = RowStr(r, "KAISYU_NM1")
            .SIME_YMD2 = RowInt(r, "SIME_YMD2") : .KAISYU_CD2 = RowStr(r, "KAISYU_CD2") : .KAISYU_NM2 = RowStr(r, "KAISYU_NM2")
            .SIME_YMD3 = RowInt(r, "SIME_YMD3") : .KAISYU_CD3 = RowStr(r, "KAISYU_CD3") : .KAISYU_NM3 = RowStr(r, "KAISYU_NM3")
            .CHUKET_MD = RowStr(r, "CHUKET_MD") : .CHUKET_KAISYU_CD = RowStr(r, "CHUKET_KAISYU_CD") : .CHUKET_KAISYU_NM = RowStr(r, "CHUKET_KAISYU_NM")
            .HONKET_MD = RowStr(r, "HONKET_MD") : .HONKET_KAISYU_CD = RowStr(r, "HONKET_KAISYU_CD") : .HONKET_KAISYU_NM = RowStr(r, "HONKET_KAISYU_NM")
            .TESUURYO_FL = CType(RowInt(r, "TESUURYO_FL"), genmTesuuryoFl) : .TEGATA_SITE = RowInt(r, "TEGATA_SITE")
            .NHN_PRN_FL = CType(RowInt(r, "NHN_PRN_FL"), genmNhnPrnFl) : .SOKUDEN_FL = CType(RowInt(r, "SOKUDEN_FL"), genmSokudenFl)
            .SEK_PRN_FL = CType(RowInt(r, "SEK_PRN_FL"), genmSekPrnFl) : .TOKSK_SYUBETU = CType(RowInt(r, "TOKSK_SYUBETU"), genmTokskSyubetu)
            .TOKSK_KBN1 = RowStr(r, "TOKSK_KBN1") : .TOKSK_KBN2 = RowStr(r, "TOKSK_KBN2") : .TOKSK_KBN3 = RowStr(r, "TOKSK_KBN3")
            .TOKSK_KBN4 = RowStr(r, "TOKSK_KBN4") : .TOKSK_KBN5 = RowStr(r, "TOKSK_KBN5")
            .KNG_HSU_FL = CType(RowInt(r, "KNG_HSU_FL"), genmKngHsuFl)
            .JIGYOU_CD = RowStr(r, "JIGYOU_CD") : .JIGYOU_RM = RowStr(r, "JIGYOU_RM")
            .EIG_TNT_CD = RowStr(r, "EIG_TNT_CD") : .EIG_TNT_RM = RowStr(r, "EIG_TNT_RM")
            .TOKSK_BNR_CD1 = RowStr(r, "TOKSK_BNR_CD1") : .TOKSK_BNR_NM1 = RowStr(r, "TOKSK_BNR_NM1")
            .TOKSK_BNR_CD2 = RowStr(r, "TOKSK_BNR_CD2") : .TOKSK_BNR_NM2 = RowStr(r, "TOKSK_BNR_NM2")
            .TOKSK_BNR_CD3 = RowStr(r, "TOKSK_BNR_CD3") : .TOKSK_BNR_NM3 = RowStr(r, "TOKSK_BNR_NM3")
            .TOKSK_BNR_CD4 = RowStr(r, "TOKSK_BNR_CD4") : .TOKSK_BNR_NM4 = RowStr(r, "TOKSK_BNR_NM4")
            .TOKSK_BNR_CD5 = RowStr(r, "TOKSK_BNR_CD5") : .TOKSK_BNR_NM5 = RowStr(r, "TOKSK_BNR_NM5")
            ' In FncErrCheck, OYA_FL decides two things: a child must name SEQSK_CD, and the
            ' closing and settlement checks run only for a parent.
            .OYA_FL = CType(RowInt(r, "OYA_FL"), genmOyaFl) : .SEQSK_CD = RowStr(r, "SEQSK_CD") : .SEQSK_RM = RowStr(r, "SEQSK_RM")
            .NYUKIN_GRP_KBN = RowStr(r, "NYUKIN_GRP_KBN")
            .TKA_SYURUI = CType(RowInt(r, "TKA_SYURUI"), genmTokskTkaSyurui) : .TKA_KAKE_RATE = RowInt(r, "TKA_KAKE_RATE")
            .TAX_PROC_FL = CType(RowInt(r, "TAX_PROC_FL"), genmTaxProcFl) : .TAX_HSU_FL = CType(RowInt(r, "TAX_HSU_FL"), genmTaxHsuFl)
            .KOZA_CD = RowStr(r, "KOZA_CD") : .KOZA_NM = RowStr(r, "KOZA_NM")
            .SOUSAI_SIRSK_CD = RowStr(r, "SOUSAI_SIRSK_CD") : .SOUSAI_SIRSK_RM = RowStr(r, "SOUSAI_SIRSK_RM")
            ' The credit amounts are read as Decimal. The end dates stay yyyyMMdd strings, and
            ' FncErrCheck compares them as text.
            .YSN_T_DAY = RowStr(r, "YSN_T_DAY") : .YSN_T_GAK = RowDec(r, "YSN_T_GAK")
            .YSN_R_DAY = RowStr(r, "YSN_R_DAY") : .YSN_R_GAK = RowDec(r, "YSN_R_GAK")
            .IRAININ_NM = RowStr(r, "IRAININ_NM")
            .JIDO_HIKI_YOUHI = RowInt(r, "JIDO_HIKI_YOUHI") : .JIDO_HIKI_KOZA_FL = RowInt(r, "JIDO_HIKI_KOZA_FL")
            .JIDO_BANK_CD = RowStr(r, "JIDO_BANK_CD") : .JIDO_BANK_NM = RowStr(r, "JIDO_BANK_NM")
            .JIDO_SITEN_CD = RowStr(r, "JIDO_SITEN_CD") : .JIDO_SITEN_NM = RowStr(r, "JIDO_SITEN_NM")
            .JIDO_KOZA_SYU = CType(RowInt(r, "JIDO_KOZA_SYU"), genmKozaSyu) : .JIDO_KOZA_NO = RowStr(r, "JIDO_KOZA_NO")
            .JIDO_MEIGI = RowStr(r, "JIDO_MEIGI")
            .UNSOU_CD = RowStr(r, "UNSOU_CD") : .UNSOU_NM = RowStr(r, "UNSOU_NM")
            .SOUFU_CD = RowStr(r, "SOUFU_CD") : .SOUFU_RM = RowStr(r, "SOUFU_RM")
            .TUKA_CD = RowStr(r, "TUKA_CD")
            .BIKOU = RowStr(r, "BIKOU") : .BIKOU2 = RowStr(r, "BIKOU2") : .BIKOU3 = RowStr(r, "BIKOU3")
            ' HINDO and the SEIQ_ fields are read here, but WriteParams leaves them out, so saving
            ' a record cannot change them.
            .SIYO_KBN = CType(RowInt(r, "SIYO_KBN"), genmSiyoKbn) : .HINDO = RowInt(r, "HINDO")
            .SEIQ_SIM_YMD = RowStr(r, "SEIQ_SIM_YMD") : .SEIQ_FL = RowInt(r, "SEIQ_FL") : .SEIQ_KAKUTEI_YMD = RowStr(r, "SEIQ_KAKUTEI_YMD")
            ' Both dates come through RowYmd as strings, and WriteParams sends them back through
            ' DatePrm.
            .TRK_YMD = RowYmd(r, "TRK_YMD") : .MNT_YMD = RowYmd(r, "MNT_YMD")
            .INPMAN = RowStr(r, "INPMAN") : .CNTER = RowInt(r, "CNTER")
        End With
    End Sub

    ''' <summary>C_WRITE_COLS の値</summary>
    Protected Overrides Function WriteParams(ByRef PI_Struct As gtypToksk) As List(Of SqlParameter)
        ' This builds one @ parameter for each column of C_WRITE_COLS, plus TRK_YMD and the
        ' company. A column added to C_WRITE_COLS needs a matching pair here, or its parameter
        ' will be missing.
        Dim p As New List(Of SqlParameter)
        With PI_Struct
            ' Each pair is a column name and its value, and the name gets an @ in front. INPMAN
            ' falls back to FK01.gstrInpMan when it is empty, so a record with no operator is
            ' stamped with the current one, while a value read from the database is kept.
            For Each v As Object() In New Object()() {
                    New Object() {"TOKSK_CD", .CD}, New Object() {"TOKSK_KM", .KM}, New Object() {"TOKSK_NM1", .NM1}, New Object() {"TOKSK_NM2", .NM2},
                    New Object() {"KEISYO_NM", .KEISYO_NM}, New Object() {"TOKSK_RM", .RM}, New Object() {"YAYOI_HJO", .YAYOI_HJO},
                    New Object() {"BUGYO_TORISK", .BUGYO_TORISK}, New Object() {"DAIJIN_HJO", .DAIJIN_HJO}, New Object() {"TIKU_CD", .TIKU_CD},
                    New Object() {"POST_NO", .POST_NO}, New Object() {"ADR1", .ADR1}, New Object() {"ADR2", .ADR2}, New Object() {"TELNO", .TELNO},
                    New Object() {"FAXNO", .FAXNO}, New Object() {"MAIL", .MAIL}, New Object() {"URL", .URL}, New Object() {"GOTANTOU", .GOTANTOU},
                    New Object() {"SIME_TYPE", .SIME_TYPE}, New Object() {"KAISYU_CD_TUDO", .KAISYU_CD_TUDO},
                    New Object() {"SIME_YMD1", .SIME_YMD1}, New Object() {"KAISYU_CD1", .KAISYU_CD1},
                    New Object() {"SIME_YMD2", .SIME_YMD2}, New Object() {"KAISYU_CD2", .KAISYU_CD2},
                    New Object() {"SIME_YMD3", .SIME_YMD3}, New Object() {"KAISYU_CD3", .KAISYU_CD3},
                    New Object() {"CHUKET_MD", .CHUKET_MD}, New Object() {"CHUKET_KAISYU_CD", .CHUKET_KAISYU_CD},
                    New Object() {"HONKET_MD", .HONKET_MD}, New Object() {"HONKET_KAISYU_CD", .HONKET_KAISYU_CD},
                    New Object() {"TESUURYO_FL", .TESUURYO_FL}, New Object() {"TEGATA_SITE", .TEGATA_SITE},
                    New Object() {"NHN_PRN_FL", .NHN_PRN_FL}, New Object() {"SOKUDEN_FL", .SOKUDEN_FL}, New Object() {"SEK_PRN_FL", .SEK_PRN_FL},
                    New Object() {"TOKSK_SYUBETU", .TOKSK_SYUBETU}, New Object() {"TOKSK_KBN1", .TOKSK_KBN1}, New Object() {"TOKSK_KBN2", .TOKSK_KBN2},
                    New Object() {"TOKSK_KBN3", .TOKSK_KBN3}, New Object() {"TOKSK_KBN4", .TOKSK_KBN4}, New Object() {"TOKSK_KBN5", .TOKSK_KBN5},
                    New Object() {"KNG_HSU_FL", .KNG_HSU_FL}, New Object() {"JIGYOU_CD", .JIGYOU_CD}, New Object() {"EIG_TNT_CD", .EIG_TNT_CD},
                    New Object() {"TOKSK_BNR_CD1", .TOKSK_BNR_CD1}, New Object() {"TOKSK_BNR_CD2", .TOKSK_BNR_CD2},
                    New Object() {"TOKSK_BNR_CD3", .TOKSK_BNR_CD3}, New Object() {"TOKSK_BNR_CD4", .TOKSK_BNR_CD4},
                    New Object() {"TOKSK_BNR_CD5", .TOKSK_BNR_CD5}, New Object() {"OYA_FL", .OYA_FL}, New Object() {"SEQSK_CD", .SEQSK_CD},
                    New Object() {"NYUKIN_GRP_KBN", .NYUKIN_GRP_KBN}, New Object() {"TKA_SYURUI", .TKA_SYURUI},
                    New Object() {"TKA_KAKE_RATE", .TKA_KAKE_RATE}, New Object() {"TAX_PROC_FL", .TAX_PROC_FL}, New Object() {"TAX_HSU_FL", .TAX_HSU_FL},
                    New Object() {"KOZA_CD", .KOZA_CD}, New Object() {"SOUSAI_SIRSK_CD", .SOUSAI_SIRSK_CD},
                    New Object() {"YSN_T_DAY", .YSN_T_DAY}, New Object() {"YSN_T_GAK", .YSN_T_GAK},
                    New Object() {"YSN_R_DAY", .YSN_R_DAY}, New Object() {"YSN_R_GAK", .YSN_R_GAK}, New Object() {"IRAININ_NM", .IRAININ_NM},
                    New Object() {"JIDO_HIKI_YOUHI", .JIDO_HIKI_YOUHI}, New Object() {"JIDO_HIKI_KOZA_FL", .JIDO_HIKI_KOZA_FL},
                    New Object() {"JIDO_BANK_CD", .JIDO_BANK_CD}, New Object() {"JIDO_BANK_NM", .JIDO_BANK_NM},
                    New Object() {"JIDO_SITEN_CD", .JIDO_SITEN_CD}, New Object() {"JIDO_SITEN_NM", .JIDO_SITEN_NM},
                    New Object() {"JIDO_KOZA_SYU", .JIDO_KOZA_SYU}, New Object() {"JIDO_KOZA_NO", .JIDO_KOZA_NO}, New Object() {"JIDO_MEIGI", .JIDO_MEIGI},
                    New Object() {"UNSOU_CD", .UNSOU_CD}, New Object() {"SOUFU_CD", .SOUFU_CD}, New Object() {"TUKA_CD", .TUKA_CD},
                    New Object() {"BIKOU", .BIKOU}, New Object() {"BIKOU2", .BIKOU2}, New Object() {"BIKOU3", .BIKOU3},
                    New Object() {"SIYO_KBN", .SIYO_KBN}, New Object() {"INPMAN", If(.INPMAN = "", FK01.gstrInpMan, .INPMAN)}}
                ' Values, enums included, are handed to Prm as they are, without conversion here.
                p.Add(Prm("@" & CStr(v(0)), v(1)))
            Next
            ' The two date strings go through DatePrm with the connection rather than through the
            ' plain loop.
            p.Add(DatePrm("@MNT_YMD", .MNT_YMD, m_Com01))
            p.Add(DatePrm("@TRK_YMD", .TRK_YMD, m_Com01))
        End With
        ' KaisyaPrm supplies @KAISYA_CD, which ties the write to the current company.
        p.Add(KaisyaPrm())
        Return p
    End Function
#End Region

#Region "チェック"
    ''' <summary>
    ''' 登録前チェック（同時使用のチェックを除く）。誤りの項目名とメッセージの一覧を返す（空なら誤りなし）。
    ''' </summary>
    Public Function FncErrCheck(ByRef PI_Struct As gtypToksk, ByRef PO_ErrMsg As String) As List(Of MstDef.gtypMstErrCheck)
        ' Every failed check adds its own entry instead of stopping at the first one, so a single
        ' call can return several errors.
        Dim lst As New List(Of MstDef.gtypMstErrCheck)
        Dim add As Action(Of String, String) = Sub(koumoku As String, msg As String)
                      ' Assigning Nothing to a Structure gives its default value, which SetValue
                      ' then fills in.
                      Dim e As MstDef.gtypMstErrCheck = Nothing
                      e.SetValue(koumoku, msg)
                      lst.Add(e)
                  End Sub
        Try
            PO_ErrMsg = ""
            With PI_Struct
                ' These Trim calls need every string field to be non-Nothing, which Initialize
                ' ensures. A Nothing field throws and ends in the Catch below.
                If .CD.Trim = "" Then add("TOKSK_CD", "得意先コードを入力して下さい。")
                If .NM1.Trim = "" Then add("TOKSK_NM1", "得意先名を入力して下さい。")
                If .RM.Trim = "" Then add("TOKSK_RM", "得意先略名を入力して下さい。")
                If .EIG_TNT_CD.Trim = "" Then add("EIG_TNT_CD", "営業担当者を入力して下さい。")
                ' A child customer must name a billing customer other than itself. For example, CD
                ' "100" with SEQSK_CD " 100 " compares equal after Trim and is refused.
                If .OYA_FL = genmOyaFl.Ko Then
                    If .SEQSK_CD.Trim = "" Then
                        add("SEQSK_CD", "請求先を指定してください。")
                    ElseIf .SEQSK_CD.Trim = .CD.Trim Then
                        add("SEQSK_CD", "この得意先を請求先として使用しない場合は別コードの得意先を請求先に指定してください")
                    End If
                End If
                ' Initialize sets TAX_PROC_FL to SeiqSoto. A new customer switched to
                ' per-transaction closing without changing the tax setting therefore fails this
                ' check.
                If .SIME_TYPE = genmSimeType.Tudo And .TAX_PROC_FL = genmTaxProcFl.SeiqSoto Then
                    add("TAX_PROC_FL", "都度請求の場合、税処理区分で請求時外税は選択できません")
                End If
                If .OYA_FL = genmOyaFl.Oya Then
                    ' CheckSime reports through the same add callback, so its errors join this
                    ' list.
                    CheckSime(.SIME_TYPE, .SIME_YMD1, .SIME_YMD2, .SIME_YMD3, .KAISYU_CD_TUDO, .KAISYU_CD1, .KAISYU_CD2, .KAISYU_CD3, "回収方法", add)
                    ' Settlement dates are checked only for periodic closing. With per-transaction
                    ' closing they are not checked at all.
                    If .SIME_TYPE <> genmSimeType.Tudo Then
                        For Each ket As String() In {New String() {.CHUKET_MD, .CHUKET_KAISYU_CD, "中間決算"}, New String() {.HONKET_MD, .HONKET_KAISYU_CD, "本決算"}}
                            ' A settlement date, when given, must be four characters (MMdd):
                            ' "0930" passes and "930" fails on length. A valid date with no
                            ' collection code, e.g. "0930" and "", gets the collection message
                            ' instead. An empty date skips both checks.
                            If ket(0).Trim <> "" And ket(0).Trim.Length <> 4 Then
                                add(ket(2), ket(2) & "日を指定してください")
                            ElseIf ket(0).Trim <> "" And ket(1).Trim = "" Then
                                add(ket(2), ket(2) & "の回収方法を指定してください")
                            End If
                        Next
                        ' AndAlso keeps Substring from running unless both dates trim to four
                        ' characters. The first two characters are the month, so "0331" and "0315"
                        ' are refused as the same month.
                        If .CHUKET_MD.Trim.Length = 4 And .HONKET_MD.Trim.Length = 4 AndAlso .CHUKET_MD.Substring(0, 2) = .HONKET_MD.Substring(0, 2) Then
                            add("CHUKET_MD", "中間決算と本決算の月が同じです。別の月を指定してください")
                        End If
                    End If
                End If
                ' Fixed-width yyyyMMdd strings sort in date order, so a text comparison works. The
                ' test is <=, so a temporary end day equal to the regular end day is refused as
                ' well as a later one.
                If .YSN_T_DAY.Trim <> "" AndAlso .YSN_R_DAY.Trim <> "" AndAlso .YSN_T_DAY.Trim <= .YSN_R_DAY.Trim Then
                    add("YSN_R_DAY", "与信臨時終了日には、与信通常終了日より前の日付を指定してください")
                End If
            End With
        Catch exp As Exception
            ' The message is returned both in PO_ErrMsg and as an entry with an empty item name,
            ' so the list is not empty and the caller sees a failure. Entries added before the
            ' exception stay in the list.
            PO_ErrMsg = ExpMsg(exp)
            add("", PO_ErrMsg)
        End Try
        Return lst
    End Function
#End Region

#Region "列挙体・構造体"
    ''' <summary>国内・海外の検索条件（All：条件なし、Uti：円、Soto：円以外）</summary>
    Public Enum enmFindGaikokuFl
        ''' <summary>
        ''' Only Uti and Soto add a TUKA_CD condition in FncMakeSqlRead.
        ''' </summary>
        All = -1
        Uti = 0
        Soto = 1
    End Enum

    ''' <summary>得意先（M32_TOKSK の列と、名称の列）。使う前に Initialize する。</summary>
    Public Structure gtypToksk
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
        Public TIKU_NM As String
        Public POST_NO As String
        Public ADR1 As String
        Public ADR2 As String
        Public TELNO As String
        Public FAXNO As String
        Public MAIL As String
        Public URL As String
        Public GOTANTOU As String
        ''' <summary>
        ''' Per-transaction closing turns off the settlement checks and rules out SeiqSoto in
        ''' FncErrCheck.
        ''' </summary>
        Public SIME_TYPE As genmSimeType
        Public KAISYU_CD_TUDO As String
        Public KAISYU_NM_TUDO As String
        ''' <summary>
        ''' Closing days are integers, and CheckSime checks them only for parent customers.
        ''' </summary>
        Public SIME_YMD1 As Integer
        Public KAISYU_CD1 As String
        Public KAISYU_NM1 As String
        Public SIME_YMD2 As Integer
        Public KAISYU_CD2 As String
        Public KAISYU_NM2 As String
        Public SIME_YMD3 As Integer
        Public KAISYU_CD3 As String
        Public KAISYU_NM3 As String
        ''' <summary>
        ''' MMdd text. FncErrCheck requires the two settlement months to differ.
        ''' </summary>
        Public CHUKET_MD As String
        Public CHUKET_KAISYU_CD As String
        Public CHUKET_KAISYU_NM As String
        Public HONKET_MD As String
        Public HONKET_KAISYU_CD As String
        Public HONKET_KAISYU_NM As String
        Public TESUURYO_FL As genmTesuuryoFl
        Public TEGATA_SITE As Integer
        Public NHN_PRN_FL As genmNhnPrnFl
        Public SOKUDEN_FL As genmSokudenFl
        Public SEK_PRN_FL As genmSekPrnFl
        Public TOKSK_SYUBETU As genmTokskSyubetu
        Public TOKSK_KBN1 As String
        Public TOKSK_KBN2 As String
        Public TOKSK_KBN3 As String
        Public TOKSK_KBN4 As String
        Public TOKSK_KBN5 As String
        Public KNG_HSU_FL As genmKngHsuFl
        Public JIGYOU_CD As String
        Public JIGYOU_RM As String
        Public EIG_TNT_CD As String
        Public EIG_TNT_RM As String
        Public TOKSK_BNR_CD1 As String
        Public TOKSK_BNR_NM1 As String
        Public TOKSK_BNR_CD2 As String
        Public TOKSK_BNR_NM2 As String
        Public TOKSK_BNR_CD3 As String
        Public TOKSK_BNR_NM3 As String
        Public TOKSK_BNR_CD4 As String
        Public TOKSK_BNR_NM4 As String
        Public TOKSK_BNR_CD5 As String
        Public TOKSK_BNR_NM5 As String
        Public OYA_FL As genmOyaFl
        ''' <summary>
        ''' This is the column the constructor names as the link to the billing customer, and
        ''' GetKeys returns it to the base class.
        ''' </summary>
        Public SEQSK_CD As String
        Public SEQSK_RM As String
        Public NYUKIN_GRP_KBN As String
        Public TKA_SYURUI As genmTokskTkaSyurui
        Public TKA_KAKE_RATE As Integer
        Public TAX_PROC_FL As genmTaxProcFl
        Public TAX_HSU_FL As genmTaxHsuFl
        Public KOZA_CD As String
        Public KOZA_NM As String
        Public SOUSAI_SIRSK_CD As String
        Public SOUSAI_SIRSK_RM As String
        ''' <summary>与信常備終了日（yyyyMMdd）</summary>
        Public YSN_T_DAY As String
        Public YSN_T_GAK As Decimal
        ''' <summary>与信臨時終了日（yyyyMMdd）</summary>
        Public YSN_R_DAY As String
        Public YSN_R_GAK As Decimal
        Public IRAININ_NM As String
        Public JIDO_HIKI_YOUHI As Integer
        Public JIDO_HIKI_KOZA_FL As Integer
        Public JIDO_BANK_CD As String
        Public JIDO_BANK_NM As String
        Public JIDO_SITEN_CD As String
        Public JIDO_SITEN_NM As String
        Public JIDO_KOZA_SYU As genmKozaSyu
        Public JIDO_KOZA_NO As String
        Public JIDO_MEIGI As String
        Public UNSOU_CD As String
        Public UNSOU_NM As String
        Public SOUFU_CD As String
        Public SOUFU_RM As String
        ''' <summary>
        ''' 'JPY' counts as domestic for the GaikokuFl search, and any other code counts as
        ''' overseas.
        ''' </summary>
        Public TUKA_CD As String
        Public BIKOU As String
        Public BIKOU2 As String
        Public BIKOU3 As String
        Public SIYO_KBN As genmSiyoKbn
        ''' <summary>読むだけ（伝票の処理が書く）</summary>
        Public HINDO As Integer
        ''' <summary>読むだけ（請求締切が書く）</summary>
        Public SEIQ_SIM_YMD As String
        Public SEIQ_FL As Integer
        Public SEIQ_KAKUTEI_YMD As String
        Public TRK_YMD As String
        Public MNT_YMD As String
        Public INPMAN As String
        ''' <summary>-1：データベースから読んでいない（更新で CNTER を比べない）</summary>
        Public CNTER As Integer
        ''' <summary>
        ''' KousinSiji has no column. It is neither read from a row nor written, and it starts as
        ''' defKousin.Skip.
        ''' </summary>
        Public KousinSiji As defKousin

        ''' <summary>
        ''' This sets every string to "" so that Trim and the comparisons never meet Nothing. It
        ''' also gives a new customer its defaults: parent, JPY, in use, and CNTER -1.
        ''' </summary>
        Public Sub Initialize()
            CD = "" : KM = "" : NM1 = "" : NM2 = "" : KEISYO_NM = "" : RM = ""
            YAYOI_HJO = "" : BUGYO_TORISK = "" : DAIJIN_HJO = "" : TIKU_CD = "" : TIKU_NM = ""
            POST_NO = "" : ADR1 = "" : ADR2 = "" : TELNO = "" : FAXNO = "" : MAIL = "" : URL = "" : GOTANTOU = ""
            ' 新しい得意先は月末締め
            SIME_TYPE = genmSimeType.Tuki : KAISYU_CD_TUDO = "" : KAISYU_NM_TUDO = ""
            SIME_YMD1 = 99 : KAISYU_CD1 = "" : KAISYU_NM1 = ""
            SIME_YMD2 = 0 : KAISYU_CD2 = "" : KAISYU_NM2 = ""
            SIME_YMD3 = 0 : KAISYU_CD3 = "" : KAISYU_NM3 = ""
            CHUKET_MD = "" : CHUKET_KAISYU_CD = "" : CHUKET_KAISYU_NM = ""
            HONKET_MD = "" : HONKET_KAISYU_CD = "" : HONKET_KAISYU_NM = ""
            TESUURYO_FL = 0 : TEGATA_SITE = 0 : NHN_PRN_FL = 0 : SOKUDEN_FL = 0 : SEK_PRN_FL = 0 : TOKSK_SYUBETU = 0
            TOKSK_KBN1 = "" : TOKSK_KBN2 = "" : TOKSK_KBN3 = "" : TOKSK_KBN4 = "" : TOKSK_KBN5 = ""
            KNG_HSU_FL = genmKngHsuFl.Down : JIGYOU_CD = "" : JIGYOU_RM = "" : EIG_TNT_CD = "" : EIG_TNT_RM = ""
            TOKSK_BNR_CD1 = "" : TOKSK_BNR_NM1 = "" : TOKSK_BNR_CD2 = "" : TOKSK_BNR_NM2 = "" : TOKSK_BNR_CD3 = "" : TOKSK_BNR_NM3 = ""
            TOKSK_BNR_CD4 = "" : TOKSK_BNR_NM4 = "" : TOKSK_BNR_CD5 = "" : TOKSK_BNR_NM5 = ""
            OYA_FL = genmOyaFl.Oya : SEQSK_CD = "" : SEQSK_RM = "" : NYUKIN_GRP_KBN = ""
            TKA_SYURUI = genmTokskTkaSyurui.HyojunUri : TKA_KAKE_RATE = 100
            TAX_PROC_FL = genmTaxProcFl.SeiqSoto : TAX_HSU_FL = genmTaxHsuFl.Down
            KOZA_CD = "" : KOZA_NM = "" : SOUSAI_SIRSK_CD = "" : SOUSAI_SIRSK_RM = ""
            YSN_T_DAY = "" : YSN_T_GAK = 0 : YSN_R_DAY = "" : YSN_R_GAK = 0
            IRAININ_NM = "" : JIDO_HIKI_YOUHI = 0 : JIDO_HIKI_KOZA_FL = 0
            JIDO_BANK_CD = "" : JIDO_BANK_NM = "" : JIDO_SITEN_CD = "" : JIDO_SITEN_NM = ""
            JIDO_KOZA_SYU = genmKozaSyu.Futu : JIDO_KOZA_NO = "" : JIDO_MEIGI = ""
            UNSOU_CD = "" : UNSOU_NM = "" : SOUFU_CD = "" : SOUFU_RM = "" : TUKA_CD = "JPY"
            BIKOU = "" : BIKOU2 = "" : BIKOU3 = "" : SIYO_KBN = genmSiyoKbn.SiyoOn : HINDO = 0
            SEIQ_SIM_YMD = "" : SEIQ_FL = 0 : SEIQ_KAKUTEI_YMD = ""
            TRK_YMD = "" : MNT_YMD = "" : INPMAN = "" : CNTER = -1
            KousinSiji = defKousin.Skip
        End Sub
    End Structure

    ''' <summary>GetToksk の条件。空文字列・All・0 はその条件なし。</summary>
    Public Structure gtypSearch
        Public Cd1 As String
        Public Cd2 As String
        Public Cd_Like As String
        Public Km_Like As String
        Public Nm_Like As String
        Public Adr_Like As String
        Public JigyouCd As String
        Public SeqskCd As String
        Public TikuCd As String
        Public TokskBnrCd1 As String
        Public TokskBnrCd2 As String
        Public TokskBnrCd3 As String
        Public TokskBnrCd4 As String
        Public TokskBnrCd5 As String
        ''' <summary>締切形式のビット和（1:月締め 2:週締め 4:都度）</summary>
        Public SimeType As Integer
        ''' <summary>税処理区分のビット和（1:請求時外税 2:伝票毎外税 4:伝票毎内税 8:伝票明細毎外税 16:税計算なし）</summary>
        Public TaxProcKbn As Integer
        Public GaikokuFl As enmFindGaikokuFl
        ''' <summary>締日1～3のどれかがこの日</summary>
        Public SimeYmd_Any As String
        Public SiyoKbn As defFindSiyoKbn

        ''' <summary>
        ''' This resets every condition to "no condition". SetJokenOne calls it before filling in
        ''' the code.
        ''' </summary>
        Public Sub Initialize()
            Cd1 = "" : Cd2 = "" : Cd_Like = "" : Km_Like = "" : Nm_Like = "" : Adr_Like = ""
            JigyouCd = "" : SeqskCd = "" : TikuCd = ""
            TokskBnrCd1 = "" : TokskBnrCd2 = "" : TokskBnrCd3 = "" : TokskBnrCd4 = "" : TokskBnrCd5 = ""
            SimeType = 0 : TaxProcKbn = 0 : GaikokuFl = enmFindGaikokuFl.All : SimeYmd_Any = ""
            SiyoKbn = defFindSiyoKbn.All
        End Sub
    End Structure
#End Region

End Class

Option Explicit On

''' <summary>
''' 仕入先登録（M42）の開始と、画面が使うデータクラス・選択リスト・権限、一覧の列番号
''' </summary>
Module MDL_M42_Main

    ''' <summary>
    ''' The title is handed to PgStart in Main, together with the program ID below.
    ''' </summary>
    Public Const C_MSGBOX_TITLE As String = "仕入先登録"
    ''' <summary>
    ''' This is the program ID that PgStart receives as its first argument.
    ''' </summary>
    Public Const C_PG_ID As String = "M42"

    ''' <summary>正常終了</summary>
    Public Const RTN_OK As Integer = 0

    'データクラス
    Public m_clsSirsk As CLS_M42_Sirsk
    ''' <summary>
    ''' The supplier data class has the M42 type, but this field has the M41 class type. Neither is
    ''' created here, so both stay Nothing until something assigns them.
    ''' </summary>
    Public m_clsSirskBnr As CLS_M41_SirskBnr

    '選択リスト（MakeSentakuList で作る）
    Public m_listSirskSyubetu As New List(Of MstDef.gtypValList)
    ''' <summary>
    ''' Each list is created empty when the module initializes, so callers can Add or Clear without
    ''' a null check. Because the lists are module-level, their contents outlive any single form
    ''' instance. Adding entries again without Clear would leave duplicates.
    ''' </summary>
    Public m_listTaxProcFl As New List(Of MstDef.gtypValList)
    Public m_listTaxHsuFl As New List(Of MstDef.gtypValList)
    Public m_listKngHsuFL As New List(Of MstDef.gtypValList)
    Public m_listTkaSyurui As New List(Of MstDef.gtypValList)
    Public m_listTesuuryoFl As New List(Of MstDef.gtypValList)
    Public m_listSihSiyoKbn As New List(Of MstDef.gtypValList)
    Public m_listSiyoKbn As New List(Of MstDef.gtypValList)
    Public m_listFbFl As New List(Of MstDef.gtypValList)
    Public m_listFbKozaSyu As New List(Of MstDef.gtypValList)
    Public m_listFbTakoFl As New List(Of MstDef.gtypValList)
    Public m_listFbTesuryoFl As New List(Of MstDef.gtypValList)
    Public m_listFbFuriHouFl As New List(Of MstDef.gtypValList)

    '権限（照会・追加・修正・削除）
    Public m_kengenHyj As Boolean
    ''' <summary>
    ''' Boolean fields default to False, so every permission reads as not granted until it is
    ''' assigned.
    ''' </summary>
    Public m_kengenAdd As Boolean
    Public m_kengenEdt As Boolean
    Public m_kengenDel As Boolean

    '帳簿ソフト
    Public m_canUseYayoi As Boolean
    ''' <summary>
    ''' Like the permission flags, these stay False until something sets them.
    ''' </summary>
    Public m_canUseBugyo_i As Boolean
    Public m_canUseDaijin As Boolean

#Region "一覧の列番号（FRM_M42_001.enmCol）"
    ''' <summary>
    ''' Each column constant copies the value of an FRM_M42_001.enmCol member. Reordering that enum
    ''' renumbers these constants with no edits here. A Const can take an enum member because enum
    ''' members are compile-time constants. The delete-check column is the enum's DelBtn member.
    ''' </summary>
    Public Const C_COL_DELCHK As Integer = FRM_M42_001.enmCol.DelBtn
    Public Const C_COL_CD As Integer = FRM_M42_001.enmCol.Cd
    Public Const C_COL_NM1 As Integer = FRM_M42_001.enmCol.Nm1
    Public Const C_COL_NM2 As Integer = FRM_M42_001.enmCol.Nm2
    Public Const C_COL_KEISYO_NM As Integer = FRM_M42_001.enmCol.KeisyoNm
    Public Const C_COL_RM As Integer = FRM_M42_001.enmCol.Rm
    Public Const C_COL_KM As Integer = FRM_M42_001.enmCol.Km
    Public Const C_COL_POSTNO As Integer = FRM_M42_001.enmCol.PostNo
    Public Const C_COL_ADR1 As Integer = FRM_M42_001.enmCol.Adr1
    Public Const C_COL_ADR2 As Integer = FRM_M42_001.enmCol.Adr2
    Public Const C_COL_TELNO As Integer = FRM_M42_001.enmCol.Telno
    Public Const C_COL_FAXNO As Integer = FRM_M42_001.enmCol.Faxno
    Public Const C_COL_MAIL As Integer = FRM_M42_001.enmCol.Mail
    Public Const C_COL_URL As Integer = FRM_M42_001.enmCol.Url
    Public Const C_COL_BIKOU As Integer = FRM_M42_001.enmCol.Bikou
    Public Const C_COL_BIKOU2 As Integer = FRM_M42_001.enmCol.Bikou2
    Public Const C_COL_BIKOU3 As Integer = FRM_M42_001.enmCol.Bikou3
    Public Const C_COL_SIRSK_KBN1 As Integer = FRM_M42_001.enmCol.SirskKbn1
    Public Const C_COL_SIRSK_KBN2 As Integer = FRM_M42_001.enmCol.SirskKbn2
    Public Const C_COL_SIRSK_KBN3 As Integer = FRM_M42_001.enmCol.SirskKbn3
    Public Const C_COL_SIRSK_KBN4 As Integer = FRM_M42_001.enmCol.SirskKbn4
    Public Const C_COL_SIRSK_KBN5 As Integer = FRM_M42_001.enmCol.SirskKbn5
    Public Const C_COL_JIGYOUCD As Integer = FRM_M42_001.enmCol.JigyouCd
    ''' <summary>
    ''' The constant is named with NM but takes JigyouRm. EigTntRm and SousaiTokskRm below are
    ''' paired with NM-named constants in the same way.
    ''' </summary>
    Public Const C_COL_JIGYOUNM As Integer = FRM_M42_001.enmCol.JigyouRm
    Public Const C_COL_SIRSK_BNR_CD1 As Integer = FRM_M42_001.enmCol.SirskBnrCd1
    Public Const C_COL_SIRSK_BNR_NM1 As Integer = FRM_M42_001.enmCol.SirskBnrNm1
    Public Const C_COL_SIRSK_BNR_CD2 As Integer = FRM_M42_001.enmCol.SirskBnrCd2
    Public Const C_COL_SIRSK_BNR_NM2 As Integer = FRM_M42_001.enmCol.SirskBnrNm2
    Public Const C_COL_SIRSK_BNR_CD3 As Integer = FRM_M42_001.enmCol.SirskBnrCd3
    Public Const C_COL_SIRSK_BNR_NM3 As Integer = FRM_M42_001.enmCol.SirskBnrNm3
    Public Const C_COL_SIRSK_BNR_CD4 As Integer = FRM_M42_001.enmCol.SirskBnrCd4
    Public Const C_COL_SIRSK_BNR_NM4 As Integer = FRM_M42_001.enmCol.SirskBnrNm4
    Public Const C_COL_SIRSK_BNR_CD5 As Integer = FRM_M42_001.enmCol.SirskBnrCd5
    Public Const C_COL_SIRSK_BNR_NM5 As Integer = FRM_M42_001.enmCol.SirskBnrNm5
    Public Const C_COL_EIG_TNT_CD As Integer = FRM_M42_001.enmCol.EigTntCd
    Public Const C_COL_EIG_TNT_NM As Integer = FRM_M42_001.enmCol.EigTntRm
    Public Const C_COL_SIRSK_SYU As Integer = FRM_M42_001.enmCol.SirskSyubetu
    Public Const C_COL_SIRSK_SYUNM As Integer = FRM_M42_001.enmCol.SirskSyubetuNm
    Public Const C_COL_TIKU_CD As Integer = FRM_M42_001.enmCol.TikuCd
    Public Const C_COL_TIKU_NM As Integer = FRM_M42_001.enmCol.TikuNm
    ''' <summary>
    ''' C_COL_SIYOU_KBN and its NM partner take OyaFl and OyaFlNm, not SiyoKbn. The SiyoKbn pair is
    ''' C_COL_SIYOU_KBN_SIRE, further down.
    ''' </summary>
    Public Const C_COL_SIYOU_KBN As Integer = FRM_M42_001.enmCol.OyaFl
    Public Const C_COL_SIYOU_KBN_NM As Integer = FRM_M42_001.enmCol.OyaFlNm
    Public Const C_COL_SIHSIRE_CD As Integer = FRM_M42_001.enmCol.SihskCd
    ''' <summary>
    ''' These two are offset from their names. C_COL_SIHSIRE_FL takes SimeType, and C_COL_SIMETYPE
    ''' takes SimeTypeNm.
    ''' </summary>
    Public Const C_COL_SIHSIRE_FL As Integer = FRM_M42_001.enmCol.SimeType
    Public Const C_COL_SIMETYPE As Integer = FRM_M42_001.enmCol.SimeTypeNm
    Public Const C_COL_TAX_PROC_FL As Integer = FRM_M42_001.enmCol.TaxProcFl
    Public Const C_COL_TAX_PROC_FL_NM As Integer = FRM_M42_001.enmCol.TaxProcFlNm
    Public Const C_COL_TAX_HSU_FL As Integer = FRM_M42_001.enmCol.TaxHsuFl
    Public Const C_COL_TAX_HSU_FL_NM As Integer = FRM_M42_001.enmCol.TaxHsuFlNm
    Public Const C_COL_KNG_HSU_FL As Integer = FRM_M42_001.enmCol.KngHsuFl
    Public Const C_COL_KNG_HSU_FL_NM As Integer = FRM_M42_001.enmCol.KngHsuFlNm
    Public Const C_COL_TKA_SYURUI As Integer = FRM_M42_001.enmCol.TkaSyurui
    Public Const C_COL_TKA_SYURUI_NM As Integer = FRM_M42_001.enmCol.TkaSyuruiNm
    Public Const C_COL_TKAGENKA_KAKERATE As Integer = FRM_M42_001.enmCol.TkaKakeRate
    Public Const C_COL_GOTANTOU As Integer = FRM_M42_001.enmCol.Gotantou
    Public Const C_COL_TESURYOFL_SIRE As Integer = FRM_M42_001.enmCol.TesuuryoFl
    Public Const C_COL_TESURYOFL_SIRE_NM As Integer = FRM_M42_001.enmCol.TesuuryoFlNm
    ''' <summary>
    ''' C_COL_TGTSIT takes the enum member TegataSite.
    ''' </summary>
    Public Const C_COL_TGTSIT As Integer = FRM_M42_001.enmCol.TegataSite
    Public Const C_COL_KOZA_CD As Integer = FRM_M42_001.enmCol.KozaCd
    Public Const C_COL_KOZA_NM As Integer = FRM_M42_001.enmCol.KozaNm
    Public Const C_COL_SOUSAI_TOKSK_CD As Integer = FRM_M42_001.enmCol.SousaiTokskCd
    Public Const C_COL_SOUSAI_TOKSK_NM As Integer = FRM_M42_001.enmCol.SousaiTokskRm
    Public Const C_COL_YAYOI_HOZYO As Integer = FRM_M42_001.enmCol.YayoiHjo
    Public Const C_COL_BUGYO_TRISK As Integer = FRM_M42_001.enmCol.BugyoTorisk
    Public Const C_COL_DAIJIN_HOJO As Integer = FRM_M42_001.enmCol.DaijinHjo
    Public Const C_COL_SIYOU_KBN_SIRE As Integer = FRM_M42_001.enmCol.SiyoKbn
    Public Const C_COL_SIYOU_KBN_SIRE_NM As Integer = FRM_M42_001.enmCol.SiyoKbnNm
    Public Const C_COL_FB_FL As Integer = FRM_M42_001.enmCol.FbFl
    Public Const C_COL_FB_FL_NM As Integer = FRM_M42_001.enmCol.FbFlNm
    Public Const C_COL_FB_BANKCD As Integer = FRM_M42_001.enmCol.FbBankCd
    Public Const C_COL_FB_BANKNM As Integer = FRM_M42_001.enmCol.FbBankNm
    Public Const C_COL_FB_BANKKN As Integer = FRM_M42_001.enmCol.FbBankKn
    Public Const C_COL_FB_SITENCD As Integer = FRM_M42_001.enmCol.FbSitenCd
    Public Const C_COL_FB_SITENNM As Integer = FRM_M42_001.enmCol.FbSitenNm
    Public Const C_COL_FB_SITENKN As Integer = FRM_M42_001.enmCol.FbSitenKn
    Public Const C_COL_FB_KOZANO As Integer = FRM_M42_001.enmCol.FbKozaNo
    Public Const C_COL_FB_KOZA_SYU As Integer = FRM_M42_001.enmCol.FbKozaSyu
    Public Const C_COL_FB_KOZA_SYU_NM As Integer = FRM_M42_001.enmCol.FbKozaSyuNm
    Public Const C_COL_FB_KOZAKN As Integer = FRM_M42_001.enmCol.FbKozaKn
    ''' <summary>
    ''' C_COL_FB_TAKONA and its NM partner take the FbTakoFl and FbTakoFlNm members.
    ''' </summary>
    Public Const C_COL_FB_TAKONA As Integer = FRM_M42_001.enmCol.FbTakoFl
    Public Const C_COL_FB_TAKONA_NM As Integer = FRM_M42_001.enmCol.FbTakoFlNm
    Public Const C_COL_FB_TESURYO_FL As Integer = FRM_M42_001.enmCol.FbTesuryoFl
    Public Const C_COL_FB_TESURYO_FL_NM As Integer = FRM_M42_001.enmCol.FbTesuryoFlNm
    Public Const C_COL_FB_TESURYO As Integer = FRM_M42_001.enmCol.FbTesuryo
    Public Const C_COL_FB_FURIHOU_FL As Integer = FRM_M42_001.enmCol.FbFuriHouFl
    Public Const C_COL_FB_FURIHOU_FL_NM As Integer = FRM_M42_001.enmCol.FbFuriHouFlNm
    ''' <summary>
    ''' Each of the last five constants takes an enum member with a different name: ShaSimYmd,
    ''' TrkYmd, MntYmd, Inpman and Cnter.
    ''' </summary>
    Public Const C_COL_SAISYU_S_SIME As Integer = FRM_M42_001.enmCol.ShaSimYmd
    Public Const C_COL_TOUROKU_YMD As Integer = FRM_M42_001.enmCol.TrkYmd
    Public Const C_COL_UPD_YMD As Integer = FRM_M42_001.enmCol.MntYmd
    Public Const C_COL_TANTOUSYACD As Integer = FRM_M42_001.enmCol.Inpman
    Public Const C_COL_TOUROKU_CNT As Integer = FRM_M42_001.enmCol.Cnter
#End Region

    ''' <summary>
    ''' 仕入先登録の開始
    ''' </summary>
    <STAThread()>
    Sub Main()
        ' Main is marked STAThread, which Windows Forms needs. The form is passed as a factory
        ' lambda, so FRM_M42_001 is constructed only when PgStart invokes it, not when Main is
        ' entered.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_M42_001)
    End Sub

End Module

Option Explicit On

''' <summary>
''' 得意先登録（M32）の起動と、画面が使うデータクラス・選択リスト・権限
''' </summary>
Module MDL_M32_Main
    Public Const C_MSGBOX_TITLE As String = "得意先登録"
    ''' <summary>
    ''' ProgramId and C_MSGBOX_TITLE are passed to PgStart in Main.
    ''' </summary>
    Public Const ProgramId As String = "M32"

    'データクラス
    Public m_clsToksk As CLS_M32_Toksk
    ''' <summary>
    ''' Unlike the lists below, the data class fields are declared without New and stay Nothing
    ''' until assigned.
    ''' </summary>
    Public m_clsTokskBnr As CLS_M31_TokskBnr
    Public m_clsKaisyu As CLS_M23_Kaisyu

    '選択リスト（MakeSentakuList が Clear して作り直す）
    Public m_listTokskSyubetu As New List(Of MstDef.gtypValList)
    ''' <summary>
    ''' Each list is created when the module is initialized, so reading one before it is filled
    ''' gives an empty list rather than Nothing.
    ''' </summary>
    Public m_listTaxProcFl As New List(Of MstDef.gtypValList)
    Public m_listTaxHsuFl As New List(Of MstDef.gtypValList)
    Public m_listKngHsuFl As New List(Of MstDef.gtypValList)
    Public m_listTkaSyurui As New List(Of MstDef.gtypValList)
    Public m_listNhnPrnFl As New List(Of MstDef.gtypValList)
    Public m_listSokudenFl As New List(Of MstDef.gtypValList)
    Public m_listSekPrnFl As New List(Of MstDef.gtypValList)
    Public m_listTesuuryoFl As New List(Of MstDef.gtypValList)
    Public m_listSeqSiyoKbn As New List(Of MstDef.gtypValList)
    Public m_listSiyoKbn As New List(Of MstDef.gtypValList)
    Public m_listJidoHikiKozaFl As New List(Of MstDef.gtypValList)
    Public m_listJidoKozaSyu As New List(Of MstDef.gtypValList)

    '画面の機能に対する権限（照会、追加、修正、削除）
    Public m_kengenHyj As Boolean
    ''' <summary>
    ''' Boolean fields start as False, so every right and accounting or carrier option here stays
    ''' off until code sets it.
    ''' </summary>
    Public m_kengenAdd As Boolean
    Public m_kengenEdt As Boolean
    Public m_kengenDel As Boolean

    '会計ソフト連携（弥生、奉行、大蔵大臣）
    Public m_canUseYayoi As Boolean
    Public m_canUseBugyo_i As Boolean
    Public m_canUseDaijin As Boolean

    '運送会社（M35）・送付元（M36）を使うか
    Public m_canUseUnsou As Boolean
    Public m_canUseSoufu As Boolean

    Sub Main()
        ' A lambda is passed rather than a form, so CustomerEntryForm is constructed only when
        ' PgStart invokes that function.
        PgStart(ProgramId, C_MSGBOX_TITLE, Function() New CustomerEntryForm)
    End Sub
End Module

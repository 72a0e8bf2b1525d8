Option Explicit On

''' <summary>
''' 商品登録（M52）の起動と、画面が使うデータクラス・権限・選択リスト
''' </summary>
Module MDL_M52_Main
    Public Const C_MSGBOX_TITLE As String = "商品登録"
    Public Const ProgramId As String = "M52"

    'データクラス
    Public m_clsHin As CLS_M52_Hin
    ''' <summary>
    ''' These data classes are declared without New, so each one stays Nothing until other code
    ''' assigns it.
    ''' </summary>
    Public m_clsKazei As CLS_M01_Kazei
    Public m_clsSouko As CLS_M50_Souko
    Public m_clsHinBnr As CLS_M51_HinBnr

    '画面の機能に対する権限（照会、追加、修正、削除）
    Public m_kengenHyj As Boolean
    ''' <summary>
    ''' All four permissions start as False until other code sets them.
    ''' </summary>
    Public m_kengenAdd As Boolean
    Public m_kengenEdt As Boolean
    Public m_kengenDel As Boolean

    '選択リスト（MakeSentakuList が Clear して作り直す）
    Public m_listKngHsuFl As New List(Of MstDef.gtypValList)
    ''' <summary>
    ''' Each list is created when the module loads, so it exists before MakeSentakuList first clears
    ''' and refills it in place.
    ''' </summary>
    Public m_listKakerituYouhi As New List(Of MstDef.gtypValList)
    Public m_listZaikoYouhi As New List(Of MstDef.gtypValList)
    Public m_listTanaHou As New List(Of MstDef.gtypValList)
    Public m_listGenkaHou As New List(Of MstDef.gtypValList)
    Public m_listTankaFl As New List(Of MstDef.gtypValList)
    Public m_listKazeiUri As New List(Of MstDef.gtypValList)
    Public m_listKazeiSir As New List(Of MstDef.gtypValList)
    Public m_listLotFl As New List(Of MstDef.gtypValList)
    Public m_listJurHissuFl As New List(Of MstDef.gtypValList)
    Public m_listSiyoKbn As New List(Of MstDef.gtypValList)

    ''' <summary>
    ''' Main passes PgStart a lambda rather than a ready form, so FRM_M52_001 is built only when
    ''' PgStart calls that lambda.
    ''' </summary>
    Sub Main()
        PgStart(ProgramId, C_MSGBOX_TITLE, Function() New FRM_M52_001)
    End Sub
End Module

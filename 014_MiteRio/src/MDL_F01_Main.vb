Option Explicit On

''' <summary>
''' マスタインポート（F01）の開始と、取込モジュール MDL_F01_Toksk・Sirsk・Hin が共に使う値
''' </summary>
Module MDL_F01_Main
    ''' <summary>
    ''' Title for every message box in the forms of this program.
    ''' </summary>
    Public Const C_MSGBOX_TITLE As String = "マスタインポート"
    ''' <summary>
    ''' Passed to PgStart as the program id in Main.
    ''' </summary>
    Public Const ProgramId As String = "F01"

    ''' <summary>正常</summary>
    Public Const C_NORMAL As Integer = 0
    ''' <summary>エラー（理由はメッセージに）</summary>
    Public Const C_ERROR As Integer = -255
    ''' <summary>確認で「いいえ」が選ばれた（メッセージなし）</summary>
    Public Const C_ERROR_BY_USER As Integer = -100
    ''' <summary>データなし（マスタクラスの読込の FNC_INV）</summary>
    Public Const C_DLG_NOTEXIST As Integer = Com01Def.FNC_INV
    ''' <summary>自レコードのロックでレコードがない（マスタクラスの FncLockMyRec の FNC_NG_DELETE）</summary>
    Public Const C_DLG_UNIQUEKEY_VIOLATION As Integer = Com01Def.FNC_NG_DELETE

    ''' <summary>取込中の処理中画面</summary>
    Public m_frmSyori As FRM_COM09_001 = Nothing
    ''' <summary>ファイルの列の順の取込項目（各取込モジュールの MyId の値）</summary>
    Public m_arrID As New List(Of Integer)
    ''' <summary>取込で追加・更新した件数</summary>
    Public m_insCnt As Integer = 0
    ''' <summary>
    ''' FRM_F01_001 shows both counts only when the import returns C_NORMAL; nothing in this module
    ''' resets them between runs.
    ''' </summary>
    Public m_updCnt As Integer = 0

    Sub Main()
        ' The form is built through the factory only when PgStart calls it.
        PgStart(ProgramId, C_MSGBOX_TITLE, Function() New FRM_F01_001)
    End Sub
End Module

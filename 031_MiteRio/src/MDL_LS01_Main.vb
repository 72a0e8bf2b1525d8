Option Strict Off
Option Explicit On

''' <summary>
''' 発注明細表（LS01）の開始と、画面 FRM_LS01_001 とデータモジュール MDL_LS01_001 が共に使う定数・条件・処理中画面。
''' </summary>
Module MDL_LS01_Main

    ''' <summary>
    ''' Used as the message box title and passed to both InitMeisai and PgStart.
    ''' </summary>
    Public Const C_MSGBOX_TITLE As String = "発注明細表"
    ''' <summary>
    ''' The program ID given to PgStart.
    ''' </summary>
    Public Const C_PG_ID As String = "LS01"

    ' 標準の条件（MDL_LS01_001.SetDefaultJoken の名前）
    Public Const C_DEFAULT_JOKEN_SIR_2 As String = "仕入先別発注明細表(２行形式)"
    ''' <summary>
    ''' Each name here must match a name that MDL_LS01_001.SetDefaultJoken accepts.
    ''' </summary>
    Public Const C_DEFAULT_JOKEN_HIN_2 As String = "商品別発注明細表　(２行形式)"
    Public Const C_DEFAULT_JOKEN_TAN_2 As String = "担当者別発注明細表　(２行形式)"
    Public Const C_DEFAULT_JOKEN_SIR_1 As String = "仕入先別発注明細表(１行形式)"
    Public Const C_DEFAULT_JOKEN_HIN_1 As String = "商品別発注明細表　(１行形式)"
    Public Const C_DEFAULT_JOKEN_TAN_1 As String = "担当者別発注明細表(１行形式)"
    Public Const C_DEFAULT_JOKEN_ZAN As String = "発注残明細表"
    Public Const C_DEFAULT_JOKEN_GOKEI As String = "発注合計表"
    ''' <summary>保存できる条件の数</summary>
    Public Const C_USER_JOKEN_MAX As Integer = 20

    ''' <summary>ＥＸＣＥＬ変換用：マクロブックとマクロ</summary>
    Public Const C_XLS_CONVERT_FILENM As String = "\FkHb_HenkanMacro.xlsm"
    ''' <summary>
    ''' The macro in C_XLS_CONVERT_FILENM that the Excel conversion runs.
    ''' </summary>
    Public Const C_XLS_CONVERT_MACRONM As String = "gSubConvert_FromVBReport"

    ''' <summary>検索・印刷・保存する条件</summary>
    Public m_Joken As MDL_LS01_001.Joken

    ''' <summary>帳票の一覧：標準の条件（先頭の m_DefaultJokenCount 件）と保存した条件の名前</summary>
    Public m_DefaultJokenCount As Integer
    ''' <summary>
    ''' Created at declaration, so the list already exists when the form first reads it.
    ''' </summary>
    Public m_defaultJoken As List(Of String) = New List(Of String)()

    ''' <summary>帳票のデザインファイル名</summary>
    Public m_ExcelTemplateNm As String

    ''' <summary>処理中画面（集計の進み具合と中止）</summary>
    Public m_frmSyori As FRM_COM09_001 = Nothing

    ''' <summary>
    ''' Windows Forms needs a single-threaded COM apartment on the UI thread.
    ''' </summary>
    <STAThread()>
    Public Sub Main()
        ' The form is built inside a lambda, so it is created only when PgStart calls that lambda.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_LS01_001)
    End Sub

End Module

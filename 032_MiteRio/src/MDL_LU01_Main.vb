Option Strict Off
Option Explicit On

''' <summary>
''' 売上明細表（LU01）の開始と、画面 FRM_LU01_001 とデータモジュール MDL_LU01_001 が共に使う定数・条件・処理中画面。
''' </summary>
Module MDL_LU01_Main

    Public Const C_MSGBOX_TITLE As String = "売上明細表"
    Public Const C_PG_ID As String = "LU01"

    ' 標準の条件（MDL_LU01_001.SetDefaultJoken の名前）
    Public Const C_DEFAULT_JOKEN_TOK_2 As String = "得意先別売上明細表(２行形式)"
    Public Const C_DEFAULT_JOKEN_HIN_2 As String = "商品別売上明細表　(２行形式)"
    Public Const C_DEFAULT_JOKEN_TAN_2 As String = "担当者別売上明細表(２行形式)"
    Public Const C_DEFAULT_JOKEN_TOK_1 As String = "得意先別売上明細表(１行形式)"
    Public Const C_DEFAULT_JOKEN_HIN_1 As String = "商品別売上明細表　(１行形式)"
    Public Const C_DEFAULT_JOKEN_TAN_1 As String = "担当者別売上明細表(１行形式)"
    Public Const C_DEFAULT_JOKEN_GOKEI As String = "売上合計表"
    Public Const C_DEFAULT_JOKEN_GOKEI_ZEI As String = "売上合計表(消費税集計)"
    ''' <summary>保存できる条件の数</summary>
    Public Const C_USER_JOKEN_MAX As Integer = 20

    ''' <summary>ＥＸＣＥＬ変換用：マクロブックとマクロ</summary>
    Public Const C_XLS_CONVERT_FILENM As String = "\FkHb_HenkanMacro.xlsm"
    Public Const C_XLS_CONVERT_MACRONM As String = "gSubConvert_FromVBReport"

    ''' <summary>1つのみ起動制御</summary>
    Private m_mutex As System.Threading.Mutex

    ''' <summary>検索・印刷・保存する条件</summary>
    Public m_Joken As MDL_LU01_001.Joken

    ''' <summary>帳票の一覧：標準の条件（先頭の m_DefaultJokenCount 件）と保存した条件の名前</summary>
    Public m_DefaultJokenCount As Integer
    Public m_defaultJoken As List(Of String) = New List(Of String)()

    ''' <summary>帳票のデザインファイル名</summary>
    Public m_ExcelTemplateNm As String

    ''' <summary>処理中画面（集計の進み具合と中止）</summary>
    Public m_frmSyori As FRM_COM09_001 = Nothing

    <STAThread()>
    Public Sub Main()
        Dim buf As String = ""
        Dim hasMutex As Boolean = False

        Try
            m_mutex = New System.Threading.Mutex(False, Replace(My.Application.Info.DirectoryPath & My.Application.Info.AssemblyName & ".exe", "\", ""))
            If m_mutex.WaitOne(0, False) = False Then
                MessageBox.Show("このアプリケーションを複数起動することはできません", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try
            End If
            hasMutex = True

            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)

            gstrPgID = C_PG_ID
            If FK01_Initialize(True, buf) <> 0 Then Exit Try

            Using oFRM As FRM_LU01_001 = New FRM_LU01_001()
                '初期処理でエラーがあれば実行しない
                If oFRM.DialogResult <> DialogResult.Abort Then
                    Application.Run(oFRM)
                End If
            End Using

            FK01_Finalize()
        Catch ex As Exception
            buf = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(0).GetMethod().ToString()
        Finally
            If buf <> "" Then
                MessageBox.Show(buf, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If hasMutex Then m_mutex.ReleaseMutex()
        End Try
    End Sub

End Module

Option Explicit On

Module MDL_LU42_Main

#Region "変数定義"
    Public Const C_MSGBOX_TITLE As String = "合計集計表"   'MSGBOXに表示するタイトル
    Public Const C_PG_ID As String = "LU42"
    Private m_mutex As System.Threading.Mutex
    ''' <summary>画面・詳細設定・データ取得が共有する条件</summary>
    Public m_joken As New MDL_LU42_001.Joken
    ''' <summary>読み込んでいる保存条件（帳票種類）の番号（0 はなし）</summary>
    Public m_jokenNo As Integer = 0
    ''' <summary>保存条件（帳票種類）の一覧</summary>
    Public m_tyohyoList As New List(Of MDL_LU42_001.typTyohyo)
    Public m_frmSyori As FRM_COM09_001 = Nothing
#End Region

    ''' <summary>
    ''' 合計集計表のメイン処理
    ''' </summary>
    <STAThread()> _
    Sub Main()
        Dim strErrMsg As String = ""
        Dim mutexFlg As Boolean = False
        Try
            ' 実行ファイルのパスで二重起動を防ぐ（\ は名前に使えないので除く）
            m_mutex = New System.Threading.Mutex(False, Replace(My.Application.Info.DirectoryPath & My.Application.Info.AssemblyName & ".exe", "\", ""))
            If m_mutex.WaitOne(0, False) = False Then
                MessageBox.Show("このアプリケーションを複数起動することはできません", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            mutexFlg = True

            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
            FK01.gstrPgID = C_PG_ID
            If FK01.FK01_Initialize(True, strErrMsg) <> 0 Then Exit Sub

            Using frmMain As New FRM_LU42_001
                If frmMain.DialogResult <> DialogResult.Abort Then
                    Application.Run(frmMain)
                End If
            End Using

            '終了処理
            FK01.FK01_Finalize()
        Catch ex As Exception
            strErrMsg = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(0).GetMethod.ToString()
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If mutexFlg Then m_mutex.ReleaseMutex()
        End Try
    End Sub

End Module

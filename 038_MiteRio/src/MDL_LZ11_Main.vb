Option Explicit On

''' <summary>
''' 商品在庫一覧表の起動。画面と集計処理が共有する条件（m_Joken）と処理中画面（m_frmSyori）を持つ。
''' </summary>
Module MDL_LZ11_Main

    Public Const C_MSGBOX_TITLE As String = "商品在庫一覧表"
    Public Const C_PG_ID As String = "LZ11"
    Public Const RTN_OK As Integer = 0
    Public Const RTN_ERR As Integer = -1

    Private m_mutex As System.Threading.Mutex
    Public m_Joken As MDL_LZ11_001.Joken
    Public m_frmSyori As FRM_COM09_001 = Nothing

    <STAThread()> _
    Sub Main()
        Dim strErrMsg As String = ""
        Dim mutexFlg As Boolean = False
        Try
            ' 同じ場所の exe は１つだけ起動する（\ は名前の区切りになるので除く）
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

            Using frmMain As New FRM_LZ11_001
                If frmMain.DialogResult <> DialogResult.Abort Then
                    Application.Run(frmMain)
                End If
            End Using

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

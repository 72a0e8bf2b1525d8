Option Explicit On

''' <summary>
''' 得意先履歴照会（MR32）の開始
''' </summary>
Module MDL_MR32_Main

    Public Const C_MSGBOX_TITLE As String = "得意先履歴照会"
    Public Const C_PG_ID As String = "MR32"

    Private m_mutex As System.Threading.Mutex

    <STAThread()>
    Sub Main()
        Dim strErrMsg As String = ""
        Dim isMutex As Boolean = False

        Try
            ' 同じ場所の exe は一つだけ起動する（"\" は名前空間の区切りになるので除く）
            Dim appName As String = Replace(My.Application.Info.DirectoryPath & My.Application.Info.AssemblyName & ".exe", "\", "")
            m_mutex = New System.Threading.Mutex(False, appName)
            If m_mutex.WaitOne(0, False) = False Then
                MessageBox.Show("このアプリケーションを複数起動することはできません",
                    C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Application.Exit()
            Else
                isMutex = True

                Application.EnableVisualStyles()
                Application.SetCompatibleTextRenderingDefault(False)

                FK01.gstrPgID = C_PG_ID
                If FK01.FK01_Initialize(True, strErrMsg) <> 0 Then
                    Exit Sub
                End If

                Using frmMain As New FRM_MR32_001
                    ' 初期化に失敗した画面（DialogResult = Abort）は開かない
                    If frmMain.DialogResult <> DialogResult.Abort Then
                        Application.Run(frmMain)
                    End If
                End Using

                Call FK01.FK01_Finalize()
            End If

        Catch ex As Exception
            Dim stackFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & stackFrame.GetMethod().ToString()
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            If isMutex Then
                m_mutex.ReleaseMutex()
            End If
        End Try
    End Sub

End Module

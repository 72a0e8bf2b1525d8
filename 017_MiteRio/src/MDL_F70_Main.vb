Option Explicit On

''' <summary>
''' コード変更（F70）の開始と、変更処理（MDL_F70_001）が使う変更リスト・処理日時・処理中画面
''' </summary>
Module MDL_F70_Main

    Public Const C_MSGBOX_TITLE As String = "コード変更"
    Public Const C_PG_ID As String = "F70"

    Private m_mutex As System.Threading.Mutex

    ''' <summary>変更する旧コード・新コードの組（画面の一覧、またはファイルから）</summary>
    Public m_ChgList As New List(Of MDL_F70_001.ChgInfo)
    ''' <summary>処理日時（実行ごとに一つ、履歴の BIKOU_1 に入る）</summary>
    Public m_chgTime As String = ""
    ''' <summary>実行中の処理中画面（組ごとに進め、中止を調べる）</summary>
    Public m_frmSyori As FRM_COM09_001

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

                Using frmMain As New FRM_F70_001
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

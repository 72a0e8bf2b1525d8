' Entry point for the product profit list program. It allows only one running copy by holding a
' named mutex, sets the program ID and initialises the shared FK01 environment. It then runs
' ProductProfitListForm unless the form reported Abort while being built, and calls FK01_Finalize
' afterwards. Any error message is shown in the Finally block, and the mutex is released only if
' this process acquired it.
Option Explicit On

Module MDL_LZ21_Main

#Region "変数定義"
    Public Const C_MSGBOX_TITLE As String = "商品損益一覧表"   'MSGBOXに表示するタイトル
    Public Const C_PG_ID As String = "LZ21"
    Private HinKbn1 As String
    Private HinKbn2 As String
    Private HinKbn3 As String
    Private HinKbn4 As String
    Private HinKbn5 As String
    Private m_mutex As System.Threading.Mutex
    ''' <summary>
    ''' Assigning Nothing to a structure gives all-default fields, so Tyohyo is Bnr1 until
    ''' Joken.Initialize is called.
    ''' </summary>
    Public m_Joken As BalanceUpdateQueries.Joken = Nothing
    Public m_frmSyori As FRM_COM09_001 = Nothing
#End Region


    ''' <summary>
    ''' 商品損益一覧表のメインクラス
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread()> _
    Sub Main()
        Dim strErrMsg As String = ""
        Dim strMutex As String
        Dim mutexFlg As Boolean = False
        Try
            mutexFlg = False
            ' Backslashes are removed because Windows treats a backslash in a mutex name as a
            ' namespace separator; the executable's full path makes the name unique per installed
            ' copy.
            strMutex = Replace(My.Application.Info.DirectoryPath & My.Application.Info.AssemblyName & ".exe", "\", "")
            m_mutex = New System.Threading.Mutex(False, strMutex)
            ' A zero timeout returns at once; False means another instance already owns the mutex.
            If m_mutex.WaitOne(0, False) = False Then
                mutexFlg = False
                System.Windows.Forms.MessageBox.Show("このアプリケーションを複数起動することはできません", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Application.Exit()
            Else
                mutexFlg = True

                Application.EnableVisualStyles()
                Application.SetCompatibleTextRenderingDefault(False)
                FK01.gstrPgID = C_PG_ID
                If FK01.FK01_Initialize(True, strErrMsg) <> 0 Then
                    ' Exit Sub still runs the Finally block, so any message left in strErrMsg is
                    ' shown and the mutex is released.
                    Exit Sub
                End If

                Using frmMain As New ProductProfitListForm
                    ' The form can set DialogResult to Abort while it is being built, and in that
                    ' case it is never shown.
                    If (frmMain.DialogResult <> System.Windows.Forms.DialogResult.Abort) Then
                        Application.Run(frmMain)
                    End If
                End Using

                '終了処理
                FK01.FK01_Finalize()
            End If
        Catch ex As Exception
            Dim objStackFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ToString()
        Finally
            If strErrMsg <> "" Then
                System.Windows.Forms.MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ' ReleaseMutex throws if the calling thread does not own the mutex, so it runs only
            ' after a successful WaitOne.
            If mutexFlg Then
                m_mutex.ReleaseMutex()
            End If
        End Try

    End Sub
End Module

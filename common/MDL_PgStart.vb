Option Explicit On

Imports System.Runtime.CompilerServices

''' <summary>
''' プログラムの開始（Sub Main）の共通の手順。同じ場所の exe は一つだけ起動し（実行ファイルのパスの mutex、
''' "\" は名前空間の区切りになるので除く）、VisualStyles を有効にして FK01.gstrPgID を設定し、FK01_Initialize の後に
''' 主画面を開き（初期化に失敗した画面、DialogResult = Abort は開かない）、FK01_Finalize で終わる。
''' エラーはプログラムの題（PI_MsgTitle）で一度だけ表示する。
''' </summary>
Public Module MDL_PgStart

    ''' <summary>FK01_Initialize の後、主画面の前に行う処理。0、エラーは負の値（PO_ErrMsg）で、主画面も FK01_Finalize もしない。</summary>
    Public Delegate Function PgStartProc(ByRef PO_ErrMsg As String) As Integer

    ''' <summary>
    ''' Kept in a module field so the mutex stays alive while the program runs; it is released in
    ''' Finally.
    ''' </summary>
    Private m_mutex As System.Threading.Mutex

    ''' <summary>
    ''' プログラムの開始。PI_Proc（省略可）を FK01_Initialize の後に行い、PI_NewForm（Nothing なら開かない）が
    ''' 作る主画面を開く。
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub PgStart(ByVal PI_PgID As String, ByVal PI_MsgTitle As String, ByVal PI_NewForm As Func(Of Form),
                       Optional ByVal PI_Proc As PgStartProc = Nothing)
        Dim strErrMsg As String = ""
        Dim isMutex As Boolean = False
        ' NoInlining keeps PgStart as its own stack frame, so frame 1 in the Catch block is the
        ' method that called PgStart.
        Try
            Dim exe As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
            ' The name is the directory, exe name and ".exe" with every "\" removed. For example,
            ' C:\App with X gives "C:AppX.exe". The same exe copied to another folder gets another
            ' name and can run alongside.
            m_mutex = New System.Threading.Mutex(False, Replace(IO.Path.GetDirectoryName(exe.Location) & exe.GetName().Name & ".exe", "\", ""))
            ' A timeout of 0 does not wait. False means another process already owns the mutex.
            If m_mutex.WaitOne(0, False) = False Then
                MessageBox.Show("このアプリケーションを複数起動することはできません", PI_MsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Try
            End If
            ' Set only after ownership is taken, so Finally releases only a mutex this process
            ' owns.
            isMutex = True

            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
            FK01.gstrPgID = PI_PgID
            ' FK01_Initialize's own message is left in strErrMsg and shown in Finally.
            If FK01.FK01_Initialize(True, strErrMsg) <> 0 Then Exit Try

            If PI_Proc IsNot Nothing AndAlso PI_Proc(strErrMsg) < 0 Then Exit Try
            If PI_NewForm IsNot Nothing Then
                ' A form that failed its own setup can set DialogResult to Abort to avoid being
                ' run. Using disposes the form after Application.Run returns.
                Using frmMain As Form = PI_NewForm()
                    If frmMain.DialogResult <> DialogResult.Abort Then
                        Application.Run(frmMain)
                    End If
                End Using
            End If

            ' FK01_Finalize runs only when every earlier step succeeded.
            FK01.FK01_Finalize()
        Catch ex As Exception
            ' エラーの表示には、開始を呼んだメソッド（Sub Main）を添える
            strErrMsg = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(1).GetMethod().ToString()
        Finally
            ' Whichever step failed, its message is shown here once.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, PI_MsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            If isMutex Then m_mutex.ReleaseMutex()
        End Try
    End Sub

End Module

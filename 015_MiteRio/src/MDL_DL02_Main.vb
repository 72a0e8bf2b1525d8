' Starts the DL02 program as a single instance by taking a named mutex built from the executable's
' path, then runs FRM_DL02_001 as the main form between FK01 initialization and finalization. The
' public tables, conditions and progress form are module-level state open to the rest of the
' program. Any error text is shown in the Finally block, and the mutex is released only if this
' instance acquired it.
Option Explicit On

Module MDL_DL02_Main
    Public Const C_MSGBOX_TITLE As String = "出荷指示書"
    Public Const ProgramId As String = "DL02"
    Public Const C_DOCUMENT_TITLE_SYUKKA As String = "出荷指示書"

    Dim m_mutex As System.Threading.Mutex

    Public m_dtDenpyo As DataTable
    Public m_dtPrintOn As DataTable
    Public m_Joken As New MDL_DL02_001.Joken
    Public m_dtMeisai As DataTable

    Public m_frmSyori As FRM_COM09_001 = Nothing

    'イニシャルファイル
    Public m_iniKeyInsatuOn() As String = {"ZenkaiInsatuOn_Syukka"}
    Public m_iniKeyPrinterNm() As String = {"ZenkaiPrinterName_Syukka"}

    Sub Main()
        Dim strErrMsg As String = ""
        Dim isMutex As Boolean = False

        Try
            Dim appName As String
            isMutex = False
            ' Backslashes are stripped because a mutex name treats a backslash as a namespace
            ' separator.
            appName = Replace(My.Application.Info.DirectoryPath & My.Application.Info.AssemblyName & ".exe", "\", "")
            m_mutex = New System.Threading.Mutex(False, appName)
            ' A zero timeout returns at once, so False means another running instance already
            ' holds the mutex.
            If m_mutex.WaitOne(0, False) = False Then
                isMutex = False
                MessageBox.Show("このアプリケーションを複数起動することはできません",
                    C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                System.Windows.Forms.Application.Exit()
            Else
                isMutex = True

                'VisualStylesを有効
                Application.EnableVisualStyles()
                'TextBox等のコントロールの初期描画をVisualStyles対応のものにする
                Application.SetCompatibleTextRenderingDefault(False)

                FK01.gstrPgID = ProgramId
                ' A nonzero result stops startup, and any message it wrote into strErrMsg is shown
                ' in Finally.
                If FK01.FK01_Initialize(True, strErrMsg) <> 0 Then
                    Exit Sub
                End If

                Using frmLogin As New FRM_DL02_001
                    ' The form can set Abort before it is shown, which skips running it.
                    If Not (frmLogin.DialogResult = DialogResult.Abort) Then
                        System.Windows.Forms.Application.Run(frmLogin)
                    End If
                End Using
                Call FK01.FK01_Finalize()
            End If
        Catch ex As Exception
            ' Frame 0 is Main itself, so the message names Main rather than the method that threw.
            Dim stackFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & stackFrame.GetMethod().ToString()
        Finally
            If Not strErrMsg = "" Then
                MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            ' Only the owning instance may release the mutex, because releasing a mutex it does
            ' not own throws.
            If isMutex Then
                m_mutex.ReleaseMutex()
            End If
        End Try
    End Sub
End Module

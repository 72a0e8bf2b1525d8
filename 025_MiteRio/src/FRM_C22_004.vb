''' <summary>
''' Shows a fixed-size dialog owned by the calling form and remembers its screen position between
''' openings. Load reads the saved top and left values from the program's INI file, in a section
''' named after the form, and FormClosing writes the current position back under the same keys.
''' Errors during construction or loading are reported in a message box rather than thrown.
''' </summary>
Public Class FRM_C22_004
    '******************************************************************************
    Const C_GAMEN_NAME As String = "注意事項"


    '******************************************************************************
    'NAME          FRM_C22_004
    'Description   コンストラクタ
    '
    'Argument      
    '     ByRef PI_OwnerForm As Form   : (INP)この画面を所有するウインドウ
    '
    'Return        なし
    '******************************************************************************
    Public Sub New(ByRef PI_OwnerForm As Form)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim strMSG As String = ""

        ' If setting the owner or the border style throws, nothing is rethrown; the dialog result
        ' becomes Abort instead.
        Try
            'Ownerの設定(必ずオーナーを指定する)
            Me.Owner = PI_OwnerForm
            'タイトルバーサイズの固定化
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

        Catch ex As Exception
            Dim st As New StackTrace()
            ' Frame 0 is the method that builds the StackTrace, so the message names this class
            ' and the failing method.
            Dim sf As StackFrame = st.GetFrame(0)

            strMSG = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            If strMSG <> "" Then

                MessageBox.Show(strMSG, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = Windows.Forms.DialogResult.Abort

            End If
        End Try

    End Sub

    Private Sub FRM_C22_003_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strErrMSG As String = ""
        Dim strIniChk As String = ""

        Try
            '前回画面保存位置（上）
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop_M", strIniChk) = 0 And strIniChk <> "" Then
                Me.Top = CInt(strIniChk)
                ' Mono centres on the owner after Load; a restored position stays where it was put.
                Me.StartPosition = FormStartPosition.Manual
            End If

            '前回画面保存位置（左）
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft_M", strIniChk) = 0 And strIniChk <> "" Then
                ' Left is restored on its own, so a file that holds only this key still moves the
                ' form sideways.
                Me.Left = CInt(strIniChk)
            End If

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)

            strErrMSG = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name

        Finally
            If strErrMSG <> "" Then

                MessageBox.Show(strErrMSG, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        End Try
    End Sub

    Private Sub FRM_C22_003_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' These keys match the ones Load reads, so the next opening starts where this one closed.
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop_M", CStr(Me.Top))                    '前回画面保存位置（上）
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft_M", CStr(Me.Left))                  '前回画面保存位置（左）
    End Sub
End Class

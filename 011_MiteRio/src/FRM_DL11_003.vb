''' <summary>
''' Dialog for choosing between two print layouts, a sales-slip type and an invoice type, stored in
''' MDL_DL11_Main.m_Joken.NhnPrnFl. The constructor fills the combo with two items tagged "1" and
''' "2" and preselects one from the stored flag. Closing the form writes the chosen tag back to that
''' flag. Enter or F5 closes with an OK result, and Escape closes without setting one.
''' </summary>
Public Class FRM_DL11_003

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim msg As String = ""
        Dim key As String = ""

        Try
            Call CtlDef.SetShortcuts(Me, Me.GcShortcut1, New String() {"cboNhnPrnType"}, True)

            Me.cboNhnPrnType.Items.Clear()
            key = CStr(1)
            Me.cboNhnPrnType.AddList("売上伝票タイプ", key)
            key = CStr(2)
            Me.cboNhnPrnType.AddList("請求書タイプ", key)
            With MDL_DL11_Main.m_Joken
                Select Case .NhnPrnFl
                    Case FKDef.genmNhnPrnFl.WithSeq
                        ' Only WithSeq selects the second item (tag "2"). Every other flag value
                        ' falls back to the first item.
                        Me.cboNhnPrnType.SelectedIndex = 1
                    Case Else
                        Me.cboNhnPrnType.SelectedIndex = 0
                End Select
            End With

            Me.ActiveControl = Me.cboNhnPrnType

        Catch ex As Exception
            ' Frame 0 is the running method, so the message names this class and the constructor.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            msg = ex.Message & vbCrLf & vbCrLf & st.GetMethod.ReflectedType.ToString & vbCrLf & st.GetMethod.Name
        Finally
            If msg <> "" Then
                MessageBox.Show(msg, "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Abort lets the caller tell a failed setup apart from OK or a plain close.
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Runs on every close, including Escape, so the combo's current choice is always saved.
    ''' </summary>
    Private Sub FRM_DL11_003_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        '選択納品書ﾀｲﾌﾟを退避
        MDL_DL11_Main.m_Joken.NhnPrnFl = CInt(Me.cboNhnPrnType.SelectedItem.Tag.ToString.Trim)

    End Sub

    Private Sub FRM_DL11_003_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Keys are ignored while a dropdown is open, so Enter can pick a list item without closing
        ' the dialog.
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) = False AndAlso Me.Enabled = True Then
            Select Case e.KeyCode
                Case Keys.Enter, Keys.F5
                    ' Tabの移動が遅いため、移動が終わる前にキー入力が行われるとカーソル位置が
                    ' おかしくなってしまう対策
                    e.Handled = True
                    Call btnOk_Click(Nothing, Nothing)
                Case Keys.Escape
                    ' Escapeキー
                    e.Handled = True
                    Call btnCancel_Click(Nothing, Nothing)
            End Select
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim msg As String = ""

        Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            msg = ex.Message & vbCrLf & vbCrLf & st.GetMethod.ReflectedType.ToString & vbCrLf & st.GetMethod.Name
        Finally
            If msg <> "" Then
                MessageBox.Show(msg, "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
End Class

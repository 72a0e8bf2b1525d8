''' <summary>
''' 棚卸リスト　詳細設定。呼出元が帳票種類で使える項目を決めて開く。OK で m_Joken に条件を書き、
''' 呼出元が集計をやり直す。
''' </summary>
Public Class FRM_LZ31_002

    ''' <summary>
    ''' Shows the current m_Joken in the controls; any exception is reported in Finally and marks
    ''' the dialog Abort.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Dim strErrMsg As String = ""
        Try
            'ショートカットキーの設定
            CtlDef.SetShortcuts(Me, GcShortcut1, Nothing, True)

            '現在の条件を表示
            With m_Joken
                ' Any Mark other than MarkOn or MarkOff shows as all.
                Select Case .Mark
                    Case Mark.MarkOn
                        radMarkOn.Checked = True
                    Case Mark.MarkOff
                        radMarkOff.Checked = True
                    Case Else
                        radMarkAll.Checked = True
                End Select
                chkJogai_Sur0.Checked = .Jogai_Sur0
                chkJogai_ThoboSur0.Checked = .Jogai_TyoboSur0
            End With

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            ' strErrMsg is set only in Catch, so an empty message means the display succeeded.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, MDL_LZ31_Main.C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_LZ31_002_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If Me.Enabled = False Then Exit Sub
        ' Escape acts as Cancel and F5 as OK; Handled marks the key as dealt with.
        Select Case e.KeyCode
            Case Keys.Escape
                e.Handled = True
                btnCancel_Click(Nothing, Nothing)
            Case Keys.F5
                e.Handled = True
                btnOk_Click(Nothing, Nothing)
        End Select
    End Sub

    '条件を m_Joken に書いて閉じる
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        With m_Joken
            ' The radio buttons are tested in the same order the constructor sets them, with all
            ' as the fallback.
            If radMarkOn.Checked Then
                .Mark = Mark.MarkOn
            ElseIf radMarkOff.Checked Then
                .Mark = Mark.MarkOff
            Else
                .Mark = Mark.MarkAll
            End If
            .Jogai_Sur0 = chkJogai_Sur0.Checked
            .Jogai_TyoboSur0 = chkJogai_ThoboSur0.Checked
        End With
        ' Setting OK before Close lets the caller tell a confirmed dialog from a cancelled one.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Cancel closes without touching m_Joken, so the previous conditions stay in force.
        Me.Close()
    End Sub

End Class

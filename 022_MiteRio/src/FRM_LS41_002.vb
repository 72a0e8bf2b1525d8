''' <summary>
''' 仕入分析表　詳細設定。呼出元が帳票種別（m_Joken.Tyohyo）を入れて開き、その帳票の項目だけを入力できる。
''' OK で m_Joken に条件を書き、呼出元が集計をやり直す。
''' </summary>
Public Class FRM_LS41_002

    ''' <summary>
    ''' Any failure while setting up the screen sets DialogResult to Abort, so the caller can see
    ''' the failure before it shows the dialog.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Dim strErrMsg As String = ""
        Try
            'ショートカットキーの設定
            CtlDef.SetShortcuts(Me, GcShortcut1, Nothing, True)

            ' The top count allows 4 digits and no decimals, from 0 to 9999; 0 means every row is
            ' kept.
            txtTopKensu.SetInputFields(4, 0)
            txtTopKensu.orgMinValue = 0D
            txtTopKensu.orgMaxValue = 9999D

            '伝票事業所（先頭は全事業所）
            If FK04_SetCombo_Jigyou(True, strErrMsg, cboJigyou) < 0 Then Exit Try

            '現在の条件を表示
            With m_Joken
                ' Selects the combo item that matches the saved office code, falling back to index
                ' 0, the all-offices entry.
                FK04_GetComboSelectIndex(CObj(cboJigyou), .SubJokenJuni.DenJigyouCd, True, 0)
                txtTopKensu.Value = .SubJokenJuni.TopKensu
                chkJogai_0.Checked = .SubJokenJuni.Jogai_0
                chkJogai_All0.Checked = .SubJokenSuii.Jogai_All0

                '帳票の項目だけ入力できる
                Dim juni As Boolean = (.Tyohyo = MDL_LS41_001.TyohyoSyu.Juni)
                cboJigyou.Enabled = juni
                txtTopKensu.Enabled = juni
                chkJogai_0.Enabled = juni
                chkJogai_All0.Enabled = Not juni
            End With

        Catch ex As Exception
            ' Adds the type and method name of the failing code to the message, which the Finally
            ' block then shows.
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, MDL_LS41_Main.C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_LS41_002_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' Keys are ignored while the form is disabled.
        If Me.Enabled = False Then Exit Sub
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
            ' With no selection the code is "", which the data query treats as all offices.
            ' Otherwise the code comes from the item's Tag.
            .SubJokenJuni.DenJigyouCd = If(cboJigyou.SelectedIndex < 0, "", CStr(cboJigyou.SelectedItem.Tag))
            ' An empty numeric box gives Nothing, which becomes 0, i.e. all rows.
            .SubJokenJuni.TopKensu = CInt(If(txtTopKensu.Value, 0D))
            .SubJokenJuni.Jogai_0 = chkJogai_0.Checked
            ' All four values are written whatever the report type. Disabled controls still hold
            ' the values loaded in New, so the other report's settings are kept.
            .SubJokenSuii.Jogai_All0 = chkJogai_All0.Checked
        End With
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Closes without writing to m_Joken. Closing a modal form this way gives the caller a
        ' Cancel result.
        Me.Close()
    End Sub

End Class

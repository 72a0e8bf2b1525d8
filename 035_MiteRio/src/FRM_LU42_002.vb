''' <summary>
''' 合計集計表　詳細画面。呼出元が対象伝票（m_joken.TaisyoDen）を入れて開く。その伝票の伝票区分と、担当者・部課で
''' 集計する伝票を絞る条件を入力し、OK で m_joken に書く（呼出元がエクセル出力を行う）。
''' </summary>
Public Class FRM_LU42_002

    ''' <summary>
    ''' The constructor reads m_joken.TaisyoDen, so the caller must set the document type before
    ''' creating the form.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Dim strErrMsg As String = ""
        Try
            'ショートカットキーの設定
            CtlDef.SetShortcuts(Me, GcShortcut1, Nothing, True)

            '伝票区分（先頭はすべて）：売上は 5、仕入は 1 で始まる伝区
            Dim lst As List(Of FK07.gtypDenkuLst) = Nothing
            Dim noCombo As Ctl_GcColorCombo = Nothing
            Dim kind As String = If(m_joken.TaisyoDen = MDL_LU42_001.enmDenpyo.Uri, "5", "1")
            ' On failure, Exit Try passes control to Finally, which shows the message and marks
            ' the dialog Abort.
            If FK07_SetDenkuLst(kind, lst, noCombo, strErrMsg, 0, "", False) < 0 Then Exit Try
            cboDenku.Items.Clear()
            ' The blank top entry carries Tag "" for all document kinds. MakeSql skips a blank
            ' DenkuCd filter.
            cboDenku.AddList("", "")
            For Each d As FK07.gtypDenkuLst In lst
                cboDenku.AddList(d.DENKU_CD & " " & d.DENKU_RM, d.DENKU_CD)
            Next

            '現在の条件を表示
            With m_joken
                ' The current document kind is reselected by its code from m_joken.
                FK04_GetComboSelectIndex(CObj(cboDenku), .DenkuCd, True, 0)
                txtTanCd.Text = .TanCd
                txtTanCd.CdCheck()
                txtBukaCd.Text = .BukaCd
                txtBukaCd.CdCheck()
            End With

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, MDL_LU42_Main.C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Abort is set while still in the constructor, so the caller can tell that the
                ' list failed to load.
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_LU42_002_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If Me.Enabled = False Then Exit Sub
        ' Esc acts like Cancel and F5 acts like OK. Both are ignored while the form is disabled.
        Select Case e.KeyCode
            Case Keys.Escape
                e.Handled = True
                btnCancel_Click(Nothing, Nothing)
            Case Keys.F5
                e.Handled = True
                btnOk_Click(Nothing, Nothing)
        End Select
    End Sub

    '条件を m_joken に書いて閉じる
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        ' The codes are checked again before they are read, so typed values go through the same
        ' check as when the form loaded.
        txtTanCd.CdCheck()
        txtBukaCd.CdCheck()
        With m_joken
            .DenkuCd = If(cboDenku.SelectedIndex < 0, "", CStr(cboDenku.SelectedItem.Tag))
            .TanCd = txtTanCd.Text.Trim()
            .BukaCd = txtBukaCd.Text.Trim()
        End With
        ' Only OK writes to m_joken. Cancel closes without changing it.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' DialogResult is not set here.
        Me.Close()
    End Sub

End Class

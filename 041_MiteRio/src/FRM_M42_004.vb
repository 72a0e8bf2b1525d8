''' <summary>
''' 複写（個別表示の F11）：複写先の新しい仕入先コードを txtNewSirskCd に入れて OK を返す。
''' </summary>
Public Class FRM_M42_004

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FRM_M42_004_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Focus and select all, so typing replaces any code the box already holds.
        Me.ActiveControl = txtNewSirskCd
        txtNewSirskCd.SelectAll()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The trimmed code is written back, so the caller reads it from txtNewSirskCd without
        ' spaces.
        txtNewSirskCd.Text = txtNewSirskCd.Text.Trim()
        If txtNewSirskCd.Text = "" Then
            MessageBox.Show("仕入先ｺｰﾄﾞを入力して下さい。", "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.ActiveControl = txtNewSirskCd
            Exit Sub
        End If
        ' OK is returned only for a non-empty code; Cancel returns without checking it.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class

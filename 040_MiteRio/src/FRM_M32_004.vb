''' <summary>
''' 複写（個別表示の F11）：複写先の新しい得意先コードを txtNewTokskCd に入れて OK を返す。
''' </summary>
Public Class FRM_M32_004
    Inherits Form

    Friend WithEvents txtNewTokskCd As Ctl_GcColorText
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Private lblNewTokskCd As Label

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblNewTokskCd = New Label()
        Me.txtNewTokskCd = New Ctl_GcColorText()
        Me.btnOK = New Button()
        Me.btnCancel = New Button()
        Me.SuspendLayout()

        Me.lblNewTokskCd.Text = "複写先の得意先ｺｰﾄﾞ"
        Me.lblNewTokskCd.SetBounds(12, 18, 140, 20)
        Me.txtNewTokskCd.Name = "txtNewTokskCd"
        Me.txtNewTokskCd.SetBounds(156, 15, 150, 22)
        Me.txtNewTokskCd.MaxLength = 14
        Me.txtNewTokskCd.Format = gusrEditerCharSet_MstCd.Format
        Me.txtNewTokskCd.ImeMode = gusrEditerCharSet_MstCd.ImeMode
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = "OK"
        Me.btnOK.SetBounds(136, 52, 84, 30)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.SetBounds(224, 52, 84, 30)
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Dim i As Integer = 0
        For Each ctl As Control In New Control() {Me.lblNewTokskCd, Me.txtNewTokskCd, Me.btnOK, Me.btnCancel}
            ctl.TabIndex = i
            i += 1
            Me.Controls.Add(ctl)
        Next

        Me.Name = "FRM_M32_004"
        Me.Text = "得意先登録　複写"
        Me.Font = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.ClientSize = New Size(320, 94)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' When the dialog appears, focus goes to the code box and its text is selected, so typing
    ''' replaces any preset code.
    ''' </summary>
    Private Sub FRM_M32_004_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.ActiveControl = txtNewTokskCd
        txtNewTokskCd.SelectAll()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The trimmed text is written back, so the caller reads the code without surrounding
        ' spaces, and input of only spaces counts as empty.
        txtNewTokskCd.Text = txtNewTokskCd.Text.Trim()
        If txtNewTokskCd.Text = "" Then
            MessageBox.Show("得意先ｺｰﾄﾞを入力して下さい。", "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.ActiveControl = txtNewTokskCd
            Exit Sub
        End If
        ' Setting DialogResult closes the modal dialog with OK. On empty input the dialog stays
        ' open with focus back on the box.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class

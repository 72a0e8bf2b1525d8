<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_M42_004
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblNewSirskCd = New Label()
        Me.txtNewSirskCd = New Ctl_GcColorText(Me.components)
        Me.btnOK = New Button()
        Me.btnCancel = New Button()
        Me.SuspendLayout()
        '
        'lblNewSirskCd
        '
        Me.lblNewSirskCd.Location = New Point(12, 18)
        Me.lblNewSirskCd.Name = "lblNewSirskCd"
        Me.lblNewSirskCd.Size = New Size(130, 21)
        Me.lblNewSirskCd.TabIndex = 0
        Me.lblNewSirskCd.Text = "新しい仕入先ｺｰﾄﾞ"
        Me.lblNewSirskCd.TextAlign = ContentAlignment.MiddleLeft
        '
        'txtNewSirskCd（仕入先コードと同じ桁数と文字）
        '
        Me.txtNewSirskCd.Format = "Aa9@"
        Me.txtNewSirskCd.ImeMode = ImeMode.Disable
        Me.txtNewSirskCd.Location = New Point(146, 18)
        Me.txtNewSirskCd.MaxLength = 14
        Me.txtNewSirskCd.Name = "txtNewSirskCd"
        Me.txtNewSirskCd.Size = New Size(150, 21)
        Me.txtNewSirskCd.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Location = New Point(104, 56)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New Size(92, 28)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New Point(204, 56)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New Size(92, 28)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "キャンセル"
        '
        'FRM_M42_004
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = AutoScaleMode.None
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New Size(312, 98)
        Me.Controls.AddRange(New Control() {Me.lblNewSirskCd, Me.txtNewSirskCd, Me.btnOK, Me.btnCancel})
        Me.Font = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_M42_004"
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "複写"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblNewSirskCd As Label
    Friend WithEvents txtNewSirskCd As Ctl_GcColorText
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LZ31_002
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblMark = New System.Windows.Forms.Label()
        Me.pnlMark = New System.Windows.Forms.Panel()
        Me.radMarkAll = New Global.MiteRio.Ctl_ColorRadio()
        Me.radMarkOn = New Global.MiteRio.Ctl_ColorRadio()
        Me.radMarkOff = New Global.MiteRio.Ctl_ColorRadio()
        Me.lblJogai = New System.Windows.Forms.Label()
        Me.chkJogai_Sur0 = New Global.MiteRio.Ctl_ColorCheck()
        Me.chkJogai_ThoboSur0 = New Global.MiteRio.Ctl_ColorCheck()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(Me.components)
        Me.pnlMark.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMark
        '
        Me.lblMark.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblMark.Location = New System.Drawing.Point(20, 20)
        Me.lblMark.Name = "lblMark"
        Me.lblMark.Size = New System.Drawing.Size(90, 19)
        Me.lblMark.Text = "マーク"
        Me.lblMark.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlMark
        '
        Me.pnlMark.Controls.Add(Me.radMarkAll)
        Me.pnlMark.Controls.Add(Me.radMarkOn)
        Me.pnlMark.Controls.Add(Me.radMarkOff)
        Me.pnlMark.Location = New System.Drawing.Point(116, 17)
        Me.pnlMark.Name = "pnlMark"
        Me.pnlMark.Size = New System.Drawing.Size(300, 25)
        Me.pnlMark.TabIndex = 0
        '
        'radMarkAll
        '
        Me.radMarkAll.Location = New System.Drawing.Point(3, 4)
        Me.radMarkAll.Name = "radMarkAll"
        Me.radMarkAll.Size = New System.Drawing.Size(80, 17)
        Me.radMarkAll.TabIndex = 0
        Me.radMarkAll.TabStop = True
        Me.radMarkAll.Text = "すべて"
        '
        'radMarkOn
        '
        Me.radMarkOn.Location = New System.Drawing.Point(93, 4)
        Me.radMarkOn.Name = "radMarkOn"
        Me.radMarkOn.Size = New System.Drawing.Size(95, 17)
        Me.radMarkOn.TabIndex = 1
        Me.radMarkOn.Text = "マークあり"
        '
        'radMarkOff
        '
        Me.radMarkOff.Location = New System.Drawing.Point(198, 4)
        Me.radMarkOff.Name = "radMarkOff"
        Me.radMarkOff.Size = New System.Drawing.Size(95, 17)
        Me.radMarkOff.TabIndex = 2
        Me.radMarkOff.Text = "マークなし"
        '
        'lblJogai
        '
        Me.lblJogai.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblJogai.Location = New System.Drawing.Point(20, 55)
        Me.lblJogai.Name = "lblJogai"
        Me.lblJogai.Size = New System.Drawing.Size(90, 19)
        Me.lblJogai.Text = "除外項目"
        Me.lblJogai.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkJogai_Sur0
        '
        Me.chkJogai_Sur0.Location = New System.Drawing.Point(119, 57)
        Me.chkJogai_Sur0.Name = "chkJogai_Sur0"
        Me.chkJogai_Sur0.Size = New System.Drawing.Size(180, 17)
        Me.chkJogai_Sur0.TabIndex = 1
        Me.chkJogai_Sur0.Text = "在庫数量0を除く"
        '
        'chkJogai_ThoboSur0
        '
        Me.chkJogai_ThoboSur0.Location = New System.Drawing.Point(119, 82)
        Me.chkJogai_ThoboSur0.Name = "chkJogai_ThoboSur0"
        Me.chkJogai_ThoboSur0.Size = New System.Drawing.Size(180, 17)
        Me.chkJogai_ThoboSur0.TabIndex = 2
        Me.chkJogai_ThoboSur0.Text = "帳簿在庫数量0を除く"
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(206, 120)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(100, 27)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "OK(F5)"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(312, 120)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 27)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "ｷｬﾝｾﾙ(Esc)"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'FRM_LZ31_002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 162)
        Me.Controls.Add(Me.lblMark)
        Me.Controls.Add(Me.pnlMark)
        Me.Controls.Add(Me.lblJogai)
        Me.Controls.Add(Me.chkJogai_Sur0)
        Me.Controls.Add(Me.chkJogai_ThoboSur0)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_LZ31_002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "棚卸リスト　詳細設定"
        Me.pnlMark.ResumeLayout(False)
        Me.pnlMark.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblMark As System.Windows.Forms.Label
    Friend WithEvents pnlMark As System.Windows.Forms.Panel
    Friend WithEvents radMarkAll As Global.MiteRio.Ctl_ColorRadio
    Friend WithEvents radMarkOn As Global.MiteRio.Ctl_ColorRadio
    Friend WithEvents radMarkOff As Global.MiteRio.Ctl_ColorRadio
    Friend WithEvents lblJogai As System.Windows.Forms.Label
    Friend WithEvents chkJogai_Sur0 As Global.MiteRio.Ctl_ColorCheck
    Friend WithEvents chkJogai_ThoboSur0 As Global.MiteRio.Ctl_ColorCheck
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
End Class

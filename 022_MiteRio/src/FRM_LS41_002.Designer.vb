<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LS41_002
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
        Me.lblJuni = New System.Windows.Forms.Label()
        Me.lblJigyou = New System.Windows.Forms.Label()
        Me.cboJigyou = New Global.MiteRio.Ctl_GcColorCombo(Me.components)
        Me.lblTopKensu = New System.Windows.Forms.Label()
        Me.txtTopKensu = New Global.MiteRio.Ctl_GcColorNum(Me.components)
        Me.lblTopKensuHjo = New System.Windows.Forms.Label()
        Me.chkJogai_0 = New Global.MiteRio.Ctl_ColorCheck()
        Me.lblSuii = New System.Windows.Forms.Label()
        Me.chkJogai_All0 = New Global.MiteRio.Ctl_ColorCheck()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(Me.components)
        Me.SuspendLayout()
        '
        'lblJuni
        '
        Me.lblJuni.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblJuni.Location = New System.Drawing.Point(20, 20)
        Me.lblJuni.Name = "lblJuni"
        Me.lblJuni.Size = New System.Drawing.Size(390, 19)
        Me.lblJuni.Text = "順位表"
        Me.lblJuni.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblJigyou
        '
        Me.lblJigyou.Location = New System.Drawing.Point(30, 48)
        Me.lblJigyou.Name = "lblJigyou"
        Me.lblJigyou.Size = New System.Drawing.Size(90, 19)
        Me.lblJigyou.Text = "伝票事業所"
        Me.lblJigyou.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboJigyou
        '
        Me.cboJigyou.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboJigyou.Location = New System.Drawing.Point(126, 48)
        Me.cboJigyou.Name = "cboJigyou"
        Me.cboJigyou.Size = New System.Drawing.Size(180, 19)
        Me.cboJigyou.TabIndex = 0
        '
        'lblTopKensu
        '
        Me.lblTopKensu.Location = New System.Drawing.Point(30, 76)
        Me.lblTopKensu.Name = "lblTopKensu"
        Me.lblTopKensu.Size = New System.Drawing.Size(90, 19)
        Me.lblTopKensu.Text = "上位件数"
        Me.lblTopKensu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTopKensu
        '
        Me.txtTopKensu.Location = New System.Drawing.Point(126, 76)
        Me.txtTopKensu.Name = "txtTopKensu"
        Me.txtTopKensu.Size = New System.Drawing.Size(60, 19)
        Me.txtTopKensu.TabIndex = 1
        '
        'lblTopKensuHjo
        '
        Me.lblTopKensuHjo.Location = New System.Drawing.Point(192, 76)
        Me.lblTopKensuHjo.Name = "lblTopKensuHjo"
        Me.lblTopKensuHjo.Size = New System.Drawing.Size(210, 19)
        Me.lblTopKensuHjo.Text = "件（0：全件、以降は「その他」）"
        Me.lblTopKensuHjo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkJogai_0
        '
        Me.chkJogai_0.Location = New System.Drawing.Point(126, 104)
        Me.chkJogai_0.Name = "chkJogai_0"
        Me.chkJogai_0.Size = New System.Drawing.Size(260, 17)
        Me.chkJogai_0.TabIndex = 2
        Me.chkJogai_0.Text = "集計項目が0のデータを除く"
        '
        'lblSuii
        '
        Me.lblSuii.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblSuii.Location = New System.Drawing.Point(20, 136)
        Me.lblSuii.Name = "lblSuii"
        Me.lblSuii.Size = New System.Drawing.Size(390, 19)
        Me.lblSuii.Text = "推移表"
        Me.lblSuii.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkJogai_All0
        '
        Me.chkJogai_All0.Location = New System.Drawing.Point(126, 164)
        Me.chkJogai_All0.Name = "chkJogai_All0"
        Me.chkJogai_All0.Size = New System.Drawing.Size(260, 17)
        Me.chkJogai_All0.TabIndex = 3
        Me.chkJogai_All0.Text = "全月度が0のデータを除く"
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(204, 200)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(100, 27)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK(F5)"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(310, 200)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 27)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "ｷｬﾝｾﾙ(Esc)"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'FRM_LS41_002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 242)
        Me.Controls.Add(Me.lblJuni)
        Me.Controls.Add(Me.lblJigyou)
        Me.Controls.Add(Me.cboJigyou)
        Me.Controls.Add(Me.lblTopKensu)
        Me.Controls.Add(Me.txtTopKensu)
        Me.Controls.Add(Me.lblTopKensuHjo)
        Me.Controls.Add(Me.chkJogai_0)
        Me.Controls.Add(Me.lblSuii)
        Me.Controls.Add(Me.chkJogai_All0)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_LS41_002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "仕入分析表　詳細設定"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblJuni As System.Windows.Forms.Label
    Friend WithEvents lblJigyou As System.Windows.Forms.Label
    Friend WithEvents cboJigyou As Global.MiteRio.Ctl_GcColorCombo
    Friend WithEvents lblTopKensu As System.Windows.Forms.Label
    Friend WithEvents txtTopKensu As Global.MiteRio.Ctl_GcColorNum
    Friend WithEvents lblTopKensuHjo As System.Windows.Forms.Label
    Friend WithEvents chkJogai_0 As Global.MiteRio.Ctl_ColorCheck
    Friend WithEvents lblSuii As System.Windows.Forms.Label
    Friend WithEvents chkJogai_All0 As Global.MiteRio.Ctl_ColorCheck
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
End Class

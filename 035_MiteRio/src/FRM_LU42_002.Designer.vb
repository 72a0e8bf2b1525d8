<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LU42_002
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
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblDenku = New System.Windows.Forms.Label()
        Me.cboDenku = New Global.MiteRio.Ctl_GcColorCombo(Me.components)
        Me.lblTanto = New System.Windows.Forms.Label()
        Me.txtTanCd = New Global.MiteRio.Ctl_GcCdBox(Me.components)
        Me.lblTanRm = New System.Windows.Forms.Label()
        Me.lblBuka = New System.Windows.Forms.Label()
        Me.txtBukaCd = New Global.MiteRio.Ctl_GcCdBox(Me.components)
        Me.lblBukaRm = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(Me.components)
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblTitle.Location = New System.Drawing.Point(20, 20)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(390, 19)
        Me.lblTitle.Text = "抽出条件"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDenku
        '
        Me.lblDenku.Location = New System.Drawing.Point(30, 48)
        Me.lblDenku.Name = "lblDenku"
        Me.lblDenku.Size = New System.Drawing.Size(80, 19)
        Me.lblDenku.Text = "伝票区分"
        Me.lblDenku.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboDenku
        '
        Me.cboDenku.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDenku.Location = New System.Drawing.Point(116, 48)
        Me.cboDenku.Name = "cboDenku"
        Me.cboDenku.Size = New System.Drawing.Size(180, 19)
        Me.cboDenku.TabIndex = 0
        '
        'lblTanto
        '
        Me.lblTanto.Location = New System.Drawing.Point(30, 76)
        Me.lblTanto.Name = "lblTanto"
        Me.lblTanto.Size = New System.Drawing.Size(80, 19)
        Me.lblTanto.Text = "担当者"
        Me.lblTanto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTanCd
        '
        Me.txtTanCd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTanCd.Location = New System.Drawing.Point(116, 76)
        Me.txtTanCd.MaxLength = 20
        Me.txtTanCd.Name = "txtTanCd"
        Me.txtTanCd.orgInvalidCdClear = True
        Me.txtTanCd.orgLabelRm = Me.lblTanRm
        Me.txtTanCd.orgTargetMaster = Global.MiteRio.Ctl_GcCdBox.CdBoxMstType.Tanto
        Me.txtTanCd.Size = New System.Drawing.Size(100, 19)
        Me.txtTanCd.TabIndex = 1
        '
        'lblTanRm
        '
        Me.lblTanRm.Location = New System.Drawing.Point(222, 76)
        Me.lblTanRm.Name = "lblTanRm"
        Me.lblTanRm.Size = New System.Drawing.Size(190, 19)
        Me.lblTanRm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBuka
        '
        Me.lblBuka.Location = New System.Drawing.Point(30, 104)
        Me.lblBuka.Name = "lblBuka"
        Me.lblBuka.Size = New System.Drawing.Size(80, 19)
        Me.lblBuka.Text = "部課"
        Me.lblBuka.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBukaCd
        '
        Me.txtBukaCd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBukaCd.Location = New System.Drawing.Point(116, 104)
        Me.txtBukaCd.MaxLength = 20
        Me.txtBukaCd.Name = "txtBukaCd"
        Me.txtBukaCd.orgInvalidCdClear = True
        Me.txtBukaCd.orgLabelRm = Me.lblBukaRm
        Me.txtBukaCd.orgTargetMaster = Global.MiteRio.Ctl_GcCdBox.CdBoxMstType.Buka
        Me.txtBukaCd.Size = New System.Drawing.Size(100, 19)
        Me.txtBukaCd.TabIndex = 2
        '
        'lblBukaRm
        '
        Me.lblBukaRm.Location = New System.Drawing.Point(222, 104)
        Me.lblBukaRm.Name = "lblBukaRm"
        Me.lblBukaRm.Size = New System.Drawing.Size(190, 19)
        Me.lblBukaRm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(204, 140)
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
        Me.btnCancel.Location = New System.Drawing.Point(310, 140)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 27)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "ｷｬﾝｾﾙ(Esc)"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'FRM_LU42_002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 182)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblDenku)
        Me.Controls.Add(Me.cboDenku)
        Me.Controls.Add(Me.lblTanto)
        Me.Controls.Add(Me.txtTanCd)
        Me.Controls.Add(Me.lblTanRm)
        Me.Controls.Add(Me.lblBuka)
        Me.Controls.Add(Me.txtBukaCd)
        Me.Controls.Add(Me.lblBukaRm)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_LU42_002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "合計集計表　詳細画面"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblDenku As System.Windows.Forms.Label
    Friend WithEvents cboDenku As Global.MiteRio.Ctl_GcColorCombo
    Friend WithEvents lblTanto As System.Windows.Forms.Label
    Friend WithEvents txtTanCd As Global.MiteRio.Ctl_GcCdBox
    Friend WithEvents lblTanRm As System.Windows.Forms.Label
    Friend WithEvents lblBuka As System.Windows.Forms.Label
    Friend WithEvents txtBukaCd As Global.MiteRio.Ctl_GcCdBox
    Friend WithEvents lblBukaRm As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
End Class

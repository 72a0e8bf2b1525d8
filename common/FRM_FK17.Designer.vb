<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_FK17
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlHead = New System.Windows.Forms.Panel()
        Me.lblOya = New System.Windows.Forms.Label()
        Me.lblOyaCd = New System.Windows.Forms.Label()
        Me.lblOyaNm = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblNone = New System.Windows.Forms.Label()
        Me.dgvYotei = New System.Windows.Forms.DataGridView()
        Me.colSimeYmd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colYoteiYmd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colKaisyu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colYoteiKin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlHead.SuspendLayout()
        CType(Me.dgvYotei, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHead（請求先・支払先のコードと名称、閉じるボタン）
        '
        Me.pnlHead.Controls.Add(Me.lblOya)
        Me.pnlHead.Controls.Add(Me.lblOyaCd)
        Me.pnlHead.Controls.Add(Me.lblOyaNm)
        Me.pnlHead.Controls.Add(Me.btnClose)
        Me.pnlHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHead.Name = "pnlHead"
        Me.pnlHead.Size = New System.Drawing.Size(560, 40)
        Me.pnlHead.TabIndex = 0
        Me.lblOya.Location = New System.Drawing.Point(8, 10)
        Me.lblOya.Name = "lblOya"
        Me.lblOya.Size = New System.Drawing.Size(60, 21)
        Me.lblOya.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblOyaCd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOyaCd.Location = New System.Drawing.Point(70, 10)
        Me.lblOyaCd.Name = "lblOyaCd"
        Me.lblOyaCd.Size = New System.Drawing.Size(110, 21)
        Me.lblOyaCd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblOyaNm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOyaNm.Location = New System.Drawing.Point(184, 10)
        Me.lblOyaNm.Name = "lblOyaNm"
        Me.lblOyaNm.Size = New System.Drawing.Size(270, 21)
        Me.lblOyaNm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(462, 7)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 26)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "閉じる"
        '
        'lblNone（予定がないとき）
        '
        Me.lblNone.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblNone.Name = "lblNone"
        Me.lblNone.Size = New System.Drawing.Size(560, 24)
        Me.lblNone.Text = "予定はありません"
        Me.lblNone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNone.Visible = False
        '
        'dgvYotei
        '
        Me.dgvYotei.AllowUserToAddRows = False
        Me.dgvYotei.AllowUserToDeleteRows = False
        Me.dgvYotei.BackgroundColor = System.Drawing.Color.White
        Me.dgvYotei.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSimeYmd, Me.colYoteiYmd, Me.colKaisyu, Me.colYoteiKin})
        Me.dgvYotei.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvYotei.Name = "dgvYotei"
        Me.dgvYotei.ReadOnly = True
        Me.dgvYotei.RowHeadersVisible = False
        Me.dgvYotei.TabIndex = 2
        Me.colSimeYmd.HeaderText = "締日"
        Me.colSimeYmd.Name = "colSimeYmd"
        Me.colSimeYmd.Width = 100
        Me.colYoteiYmd.HeaderText = "予定日"
        Me.colYoteiYmd.Name = "colYoteiYmd"
        Me.colYoteiYmd.Width = 100
        Me.colKaisyu.HeaderText = "方法"
        Me.colKaisyu.Name = "colKaisyu"
        Me.colKaisyu.Width = 220
        Me.colYoteiKin.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colYoteiKin.HeaderText = "予定額"
        Me.colYoteiKin.Name = "colYoteiKin"
        Me.colYoteiKin.Width = 120
        '
        'FRM_FK17
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(560, 360)
        Me.Controls.Add(Me.dgvYotei)
        Me.Controls.Add(Me.lblNone)
        Me.Controls.Add(Me.pnlHead)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_FK17"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.pnlHead.ResumeLayout(False)
        CType(Me.dgvYotei, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents pnlHead As System.Windows.Forms.Panel
    Friend WithEvents lblOya As System.Windows.Forms.Label
    Friend WithEvents lblOyaCd As System.Windows.Forms.Label
    Friend WithEvents lblOyaNm As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblNone As System.Windows.Forms.Label
    Friend WithEvents dgvYotei As System.Windows.Forms.DataGridView
    Friend WithEvents colSimeYmd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colYoteiYmd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colKaisyu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colYoteiKin As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

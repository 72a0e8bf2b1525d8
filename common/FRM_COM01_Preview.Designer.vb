<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_COM01_Preview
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
        Me.pnlTool = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnExcel = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.lblPage = New System.Windows.Forms.Label()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.dgvPage = New System.Windows.Forms.DataGridView()
        Me.pnlTool.SuspendLayout()
        CType(Me.dgvPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTool
        '
        Me.pnlTool.Controls.Add(Me.btnPrint)
        Me.pnlTool.Controls.Add(Me.btnExcel)
        Me.pnlTool.Controls.Add(Me.btnPrev)
        Me.pnlTool.Controls.Add(Me.lblPage)
        Me.pnlTool.Controls.Add(Me.btnNext)
        Me.pnlTool.Controls.Add(Me.btnClose)
        Me.pnlTool.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTool.Name = "pnlTool"
        Me.pnlTool.Padding = New System.Windows.Forms.Padding(4)
        Me.pnlTool.Size = New System.Drawing.Size(900, 38)
        Me.pnlTool.TabIndex = 0
        '
        'btnPrint
        '
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(90, 26)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.Text = "印刷"
        '
        'btnExcel
        '
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(90, 26)
        Me.btnExcel.TabIndex = 1
        Me.btnExcel.Text = "Excel保存"
        '
        'btnPrev
        '
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(70, 26)
        Me.btnPrev.TabIndex = 2
        Me.btnPrev.Text = "前頁"
        '
        'lblPage
        '
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(80, 26)
        Me.lblPage.TabIndex = 3
        Me.lblPage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNext
        '
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(70, 26)
        Me.btnNext.TabIndex = 4
        Me.btnNext.Text = "次頁"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 26)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "閉じる"
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(900, 22)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvPage
        '
        Me.dgvPage.AllowUserToAddRows = False
        Me.dgvPage.AllowUserToDeleteRows = False
        Me.dgvPage.BackgroundColor = System.Drawing.Color.White
        Me.dgvPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvPage.Name = "dgvPage"
        Me.dgvPage.ReadOnly = True
        Me.dgvPage.TabIndex = 1
        '
        'FRM_COM01_Preview
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(900, 640)
        Me.Controls.Add(Me.dgvPage)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.pnlTool)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MinimizeBox = False
        Me.Name = "FRM_COM01_Preview"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlTool.ResumeLayout(False)
        CType(Me.dgvPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents pnlTool As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnExcel As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents dgvPage As System.Windows.Forms.DataGridView
End Class

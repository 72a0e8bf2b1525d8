<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_FK08
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlTitle As Panel
    Friend WithEvents lblTankaFl As Label
    Friend WithEvents lblKakeRate As Label
    Friend WithEvents spd1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spd1_Main As FarPoint.Win.Spread.SheetView
    Friend WithEvents tlpFoot As TableLayoutPanel
    Friend WithEvents lblNote As Label
    Friend WithEvents btnSelect As Button
    Friend WithEvents btnCancel As Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlTitle = New Panel()
        Me.lblTankaFl = New Label()
        Me.lblKakeRate = New Label()
        Me.spd1 = New FarPoint.Win.Spread.FpSpread()
        Me.spd1_Main = New FarPoint.Win.Spread.SheetView()
        Me.tlpFoot = New TableLayoutPanel()
        Me.lblNote = New Label()
        Me.btnSelect = New Button()
        Me.btnCancel = New Button()
        Me.pnlTitle.SuspendLayout()
        Me.tlpFoot.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTitle
        '
        Me.pnlTitle.Controls.Add(Me.lblTankaFl)
        Me.pnlTitle.Controls.Add(Me.lblKakeRate)
        Me.pnlTitle.Dock = DockStyle.Top
        Me.pnlTitle.Height = 32
        Me.pnlTitle.Name = "pnlTitle"
        Me.lblTankaFl.BorderStyle = BorderStyle.FixedSingle
        Me.lblTankaFl.Location = New Point(8, 6)
        Me.lblTankaFl.Name = "lblTankaFl"
        Me.lblTankaFl.Size = New Size(180, 20)
        Me.lblKakeRate.BorderStyle = BorderStyle.FixedSingle
        Me.lblKakeRate.Location = New Point(196, 6)
        Me.lblKakeRate.Name = "lblKakeRate"
        Me.lblKakeRate.Size = New Size(180, 20)
        '
        'spd1
        '
        Me.spd1.Dock = DockStyle.Fill
        Me.spd1.Name = "spd1"
        Me.spd1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spd1_Main})
        Me.spd1_Main.SheetName = "単価"
        '
        'tlpFoot
        '
        Me.tlpFoot.ColumnCount = 3
        Me.tlpFoot.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        Me.tlpFoot.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 100.0!))
        Me.tlpFoot.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 100.0!))
        Me.tlpFoot.Controls.Add(Me.lblNote, 0, 0)
        Me.tlpFoot.Controls.Add(Me.btnSelect, 1, 0)
        Me.tlpFoot.Controls.Add(Me.btnCancel, 2, 0)
        Me.tlpFoot.Dock = DockStyle.Bottom
        Me.tlpFoot.Height = 40
        Me.tlpFoot.Name = "tlpFoot"
        Me.tlpFoot.RowCount = 1
        Me.lblNote.Dock = DockStyle.Fill
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Text = "※ 掛率適用"
        Me.lblNote.TextAlign = ContentAlignment.MiddleLeft
        Me.btnSelect.Dock = DockStyle.Fill
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Text = "F5 選択"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.btnCancel.Dock = DockStyle.Fill
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Esc 閉じる"
        '
        'FRM_FK08
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New Size(400, 300)
        Me.Controls.Add(Me.spd1)
        Me.Controls.Add(Me.tlpFoot)
        Me.Controls.Add(Me.pnlTitle)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_FK08"
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "単価計算"
        Me.pnlTitle.ResumeLayout(False)
        Me.tlpFoot.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

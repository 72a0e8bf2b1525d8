<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_FK13_LOT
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
    Friend WithEvents Label1 As Label
    Friend WithEvents lblHin As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblSouko As Label
    Friend WithEvents spd1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spd1_Main As FarPoint.Win.Spread.SheetView
    Friend WithEvents tlpFoot As TableLayoutPanel
    Friend WithEvents lblTotal As Label
    Friend WithEvents btnSelect As Button
    Friend WithEvents btnCancel As Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlTitle = New Panel()
        Me.Label1 = New Label()
        Me.lblHin = New Label()
        Me.Label2 = New Label()
        Me.lblSouko = New Label()
        Me.spd1 = New FarPoint.Win.Spread.FpSpread()
        Me.spd1_Main = New FarPoint.Win.Spread.SheetView()
        Me.tlpFoot = New TableLayoutPanel()
        Me.lblTotal = New Label()
        Me.btnSelect = New Button()
        Me.btnCancel = New Button()
        Me.pnlTitle.SuspendLayout()
        Me.tlpFoot.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTitle
        '
        Me.pnlTitle.Controls.Add(Me.Label1)
        Me.pnlTitle.Controls.Add(Me.lblHin)
        Me.pnlTitle.Controls.Add(Me.Label2)
        Me.pnlTitle.Controls.Add(Me.lblSouko)
        Me.pnlTitle.Dock = DockStyle.Top
        Me.pnlTitle.Height = 56
        Me.pnlTitle.Name = "pnlTitle"
        Me.Label1.Location = New Point(8, 8)
        Me.Label1.Size = New Size(48, 20)
        Me.Label1.Text = "商品"
        Me.lblHin.BorderStyle = BorderStyle.FixedSingle
        Me.lblHin.Location = New Point(60, 6)
        Me.lblHin.Name = "lblHin"
        Me.lblHin.Size = New Size(560, 20)
        Me.Label2.Location = New Point(8, 32)
        Me.Label2.Size = New Size(48, 20)
        Me.Label2.Text = "倉庫"
        Me.lblSouko.BorderStyle = BorderStyle.FixedSingle
        Me.lblSouko.Location = New Point(60, 30)
        Me.lblSouko.Name = "lblSouko"
        Me.lblSouko.Size = New Size(560, 20)
        '
        'spd1
        '
        Me.spd1.Dock = DockStyle.Fill
        Me.spd1.Name = "spd1"
        Me.spd1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spd1_Main})
        Me.spd1_Main.SheetName = "ロット別在庫"
        '
        'tlpFoot
        '
        Me.tlpFoot.ColumnCount = 3
        Me.tlpFoot.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        Me.tlpFoot.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 110.0!))
        Me.tlpFoot.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 110.0!))
        Me.tlpFoot.Controls.Add(Me.lblTotal, 0, 0)
        Me.tlpFoot.Controls.Add(Me.btnSelect, 1, 0)
        Me.tlpFoot.Controls.Add(Me.btnCancel, 2, 0)
        Me.tlpFoot.Dock = DockStyle.Bottom
        Me.tlpFoot.Height = 40
        Me.tlpFoot.Name = "tlpFoot"
        Me.tlpFoot.RowCount = 1
        Me.lblTotal.Dock = DockStyle.Fill
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.TextAlign = ContentAlignment.MiddleLeft
        Me.btnSelect.Dock = DockStyle.Fill
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Text = "F5 選択"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.btnCancel.Dock = DockStyle.Fill
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Esc 閉じる"
        '
        'FRM_FK13_LOT
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New Size(900, 420)
        Me.Controls.Add(Me.spd1)
        Me.Controls.Add(Me.tlpFoot)
        Me.Controls.Add(Me.pnlTitle)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "FRM_FK13_LOT"
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.pnlTitle.ResumeLayout(False)
        Me.tlpFoot.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

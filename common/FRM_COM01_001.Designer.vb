<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_COM01_001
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

    'Windows フォーム デザイナーで必要です。派生フォームのデザイナーも使います。
    Protected components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlTitle = New System.Windows.Forms.Panel()
        Me.mnuTitle = New System.Windows.Forms.MenuStrip()
        Me.lblFrmTitle = New System.Windows.Forms.Label()
        Me.pnl1 = New System.Windows.Forms.Panel()
        Me.pnlFoot = New System.Windows.Forms.Panel()
        Me.lblF5 = New System.Windows.Forms.Label()
        Me.lblF6 = New System.Windows.Forms.Label()
        Me.lblF7 = New System.Windows.Forms.Label()
        Me.lblF8 = New System.Windows.Forms.Label()
        Me.lblF9 = New System.Windows.Forms.Label()
        Me.lblF10 = New System.Windows.Forms.Label()
        Me.lblF11 = New System.Windows.Forms.Label()
        Me.lblF12 = New System.Windows.Forms.Label()
        Me.btnF5 = New System.Windows.Forms.Button()
        Me.btnF6 = New System.Windows.Forms.Button()
        Me.btnF7 = New System.Windows.Forms.Button()
        Me.btnF8 = New System.Windows.Forms.Button()
        Me.btnF9 = New System.Windows.Forms.Button()
        Me.btnF10 = New System.Windows.Forms.Button()
        Me.btnF11 = New System.Windows.Forms.Button()
        Me.btnF12 = New System.Windows.Forms.Button()
        Me.pnlTitle.SuspendLayout()
        Me.pnlFoot.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTitle
        '
        Me.pnlTitle.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlTitle.Controls.Add(Me.mnuTitle)
        Me.pnlTitle.Controls.Add(Me.lblFrmTitle)
        Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(792, 34)
        Me.pnlTitle.TabIndex = 0
        '
        'mnuTitle
        '
        Me.mnuTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mnuTitle.AutoSize = False
        Me.mnuTitle.BackColor = System.Drawing.Color.LightSteelBlue
        Me.mnuTitle.Dock = System.Windows.Forms.DockStyle.None
        Me.mnuTitle.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.mnuTitle.Location = New System.Drawing.Point(400, 5)
        Me.mnuTitle.Name = "mnuTitle"
        Me.mnuTitle.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.mnuTitle.Size = New System.Drawing.Size(276, 24)
        Me.mnuTitle.TabIndex = 1
        '
        'lblFrmTitle
        '
        Me.lblFrmTitle.AutoSize = True
        Me.lblFrmTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFrmTitle.ForeColor = System.Drawing.Color.Navy
        Me.lblFrmTitle.Location = New System.Drawing.Point(10, 8)
        Me.lblFrmTitle.Name = "lblFrmTitle"
        Me.lblFrmTitle.Size = New System.Drawing.Size(120, 21)
        Me.lblFrmTitle.TabIndex = 0
        Me.lblFrmTitle.Text = "画面タイトル"
        '
        'pnl1
        '
        Me.pnl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl1.Location = New System.Drawing.Point(12, 40)
        Me.pnl1.Name = "pnl1"
        Me.pnl1.Size = New System.Drawing.Size(768, 478)
        Me.pnl1.TabIndex = 1
        '
        'pnlFoot
        '
        Me.pnlFoot.Controls.Add(Me.lblF5)
        Me.pnlFoot.Controls.Add(Me.lblF6)
        Me.pnlFoot.Controls.Add(Me.lblF7)
        Me.pnlFoot.Controls.Add(Me.lblF8)
        Me.pnlFoot.Controls.Add(Me.lblF9)
        Me.pnlFoot.Controls.Add(Me.lblF10)
        Me.pnlFoot.Controls.Add(Me.lblF11)
        Me.pnlFoot.Controls.Add(Me.lblF12)
        Me.pnlFoot.Controls.Add(Me.btnF5)
        Me.pnlFoot.Controls.Add(Me.btnF6)
        Me.pnlFoot.Controls.Add(Me.btnF7)
        Me.pnlFoot.Controls.Add(Me.btnF8)
        Me.pnlFoot.Controls.Add(Me.btnF9)
        Me.pnlFoot.Controls.Add(Me.btnF10)
        Me.pnlFoot.Controls.Add(Me.btnF11)
        Me.pnlFoot.Controls.Add(Me.btnF12)
        Me.pnlFoot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFoot.Location = New System.Drawing.Point(0, 524)
        Me.pnlFoot.Name = "pnlFoot"
        Me.pnlFoot.Size = New System.Drawing.Size(792, 42)
        Me.pnlFoot.TabIndex = 2
        '
        'lblF5 ... lblF12 (the key names on the buttons' upper left corners)
        '
        InitFKeyLabel(Me.lblF5, "lblF5", "F5", 4)
        InitFKeyLabel(Me.lblF6, "lblF6", "F6", 101)
        InitFKeyLabel(Me.lblF7, "lblF7", "F7", 198)
        InitFKeyLabel(Me.lblF8, "lblF8", "F8", 295)
        InitFKeyLabel(Me.lblF9, "lblF9", "F9", 392)
        InitFKeyLabel(Me.lblF10, "lblF10", "F10", 489)
        InitFKeyLabel(Me.lblF11, "lblF11", "F11", 586)
        InitFKeyLabel(Me.lblF12, "lblF12", "F12", 683)
        '
        'btnF5 ... btnF12
        '
        InitFKeyButton(Me.btnF5, "btnF5", "登録", 3, 5)
        InitFKeyButton(Me.btnF6, "btnF6", "取消", 100, 6)
        InitFKeyButton(Me.btnF7, "btnF7", "新規", 197, 7)
        InitFKeyButton(Me.btnF8, "btnF8", "検索", 294, 8)
        InitFKeyButton(Me.btnF9, "btnF9", "削除", 391, 9)
        InitFKeyButton(Me.btnF10, "btnF10", "出力", 488, 10)
        InitFKeyButton(Me.btnF11, "btnF11", "複写", 585, 11)
        InitFKeyButton(Me.btnF12, "btnF12", "終了", 682, 12)
        '
        'FRM_COM01_001
        '
        ' 倍率（AutoScaleDimensions）は派生画面のデザイナーが決めるので、ここでは拡大しない
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.pnl1)
        Me.Controls.Add(Me.pnlFoot)
        Me.Controls.Add(Me.pnlTitle)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuTitle
        Me.Name = "FRM_COM01_001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FRM_COM01_001"
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlTitle.PerformLayout()
        Me.pnlFoot.ResumeLayout(False)
        Me.pnlFoot.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Private Sub InitFKeyLabel(ByVal lbl As System.Windows.Forms.Label, ByVal nm As String, ByVal txt As String, ByVal x As Integer)
        lbl.AutoSize = True
        lbl.BackColor = System.Drawing.SystemColors.Control
        lbl.Font = New System.Drawing.Font("ＭＳ ゴシック", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        lbl.ForeColor = System.Drawing.Color.DimGray
        lbl.Location = New System.Drawing.Point(x + 2, 6)
        lbl.Name = nm
        lbl.Text = txt
    End Sub

    Private Sub InitFKeyButton(ByVal btn As System.Windows.Forms.Button, ByVal nm As String, ByVal txt As String, ByVal x As Integer, ByVal tabIdx As Integer)
        btn.Location = New System.Drawing.Point(x, 3)
        btn.Name = nm
        btn.Size = New System.Drawing.Size(94, 36)
        btn.TabIndex = tabIdx
        btn.Text = txt
        btn.UseVisualStyleBackColor = True
    End Sub

    Protected Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Protected Friend WithEvents lblFrmTitle As System.Windows.Forms.Label
    Protected Friend WithEvents mnuTitle As System.Windows.Forms.MenuStrip
    Protected Friend WithEvents pnl1 As System.Windows.Forms.Panel
    Protected Friend WithEvents pnlFoot As System.Windows.Forms.Panel
    Protected Friend WithEvents lblF5 As System.Windows.Forms.Label
    Protected Friend WithEvents lblF6 As System.Windows.Forms.Label
    Protected Friend WithEvents lblF7 As System.Windows.Forms.Label
    Protected Friend WithEvents lblF8 As System.Windows.Forms.Label
    Protected Friend WithEvents lblF9 As System.Windows.Forms.Label
    Protected Friend WithEvents lblF10 As System.Windows.Forms.Label
    Protected Friend WithEvents lblF11 As System.Windows.Forms.Label
    Protected Friend WithEvents lblF12 As System.Windows.Forms.Label
    ' WithEvents properties are emitted as overridable, so derived forms (008 in C#) override them.
    Public WithEvents btnF5 As System.Windows.Forms.Button
    Public WithEvents btnF6 As System.Windows.Forms.Button
    Public WithEvents btnF7 As System.Windows.Forms.Button
    Public WithEvents btnF8 As System.Windows.Forms.Button
    Public WithEvents btnF9 As System.Windows.Forms.Button
    Public WithEvents btnF10 As System.Windows.Forms.Button
    Public WithEvents btnF11 As System.Windows.Forms.Button
    Public WithEvents btnF12 As System.Windows.Forms.Button
End Class

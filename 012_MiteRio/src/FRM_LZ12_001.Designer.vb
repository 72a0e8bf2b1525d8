<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LZ12_001
    Inherits MiteRio.FRM_COM_Daicho

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHinNarabi = New System.Windows.Forms.Label()
        Me.cboHinNarabi = New MiteRio.Ctl_GcColorCombo(Me.components)
        Me.lblHinNmFr = New System.Windows.Forms.Label()
        Me.txtHinCdFr = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.lblHinKara = New System.Windows.Forms.Label()
        Me.lblHinNmTo = New System.Windows.Forms.Label()
        Me.txtHinCdTo = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.lblUriTanka = New System.Windows.Forms.Label()
        Me.cboUriTanka = New MiteRio.Ctl_GcColorCombo(Me.components)
        Me.chkNskData = New MiteRio.Ctl_ColorCheck()
        Me.pnlJoken.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFrmTitle
        '
        Me.lblFrmTitle.Text = "商品台帳"
        '
        'pnlJoken
        '
        Me.pnlJoken.Controls.Add(Me.lblHinNarabi)
        Me.pnlJoken.Controls.Add(Me.cboHinNarabi)
        Me.pnlJoken.Controls.Add(Me.lblHinNmFr)
        Me.pnlJoken.Controls.Add(Me.txtHinCdFr)
        Me.pnlJoken.Controls.Add(Me.lblHinKara)
        Me.pnlJoken.Controls.Add(Me.lblHinNmTo)
        Me.pnlJoken.Controls.Add(Me.txtHinCdTo)
        Me.pnlJoken.Controls.Add(Me.lblUriTanka)
        Me.pnlJoken.Controls.Add(Me.cboUriTanka)
        Me.pnlJoken.Controls.Add(Me.chkNskData)
        '
        'lblHinNarabi, cboHinNarabi
        '
        InitJokenLabel(Me.lblHinNarabi, "lblHinNarabi", "並び順", 330, 9)
        InitJokenBox(Me.cboHinNarabi, "cboHinNarabi", 400, 6, 130, 3)
        Me.cboHinNarabi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblHinNmFr, txtHinCdFr, lblHinKara, lblHinNmTo, txtHinCdTo
        '
        InitNameLabel(Me.lblHinNmFr, "lblHinNmFr", 186, 61, 220)
        InitCdBox(Me.txtHinCdFr, "txtHinCdFr", 80, 58, 100, 7, MiteRio.Ctl_GcCdBox.CdBoxMstType.Hin, Me.lblHinNmFr)
        InitJokenLabel(Me.lblHinKara, "lblHinKara", "～", 410, 61)
        InitNameLabel(Me.lblHinNmTo, "lblHinNmTo", 536, 61, 220)
        InitCdBox(Me.txtHinCdTo, "txtHinCdTo", 430, 58, 100, 8, MiteRio.Ctl_GcCdBox.CdBoxMstType.Hin, Me.lblHinNmTo)
        '
        'lblUriTanka, cboUriTanka
        '
        InitJokenLabel(Me.lblUriTanka, "lblUriTanka", "売上単価", 6, 113)
        InitJokenBox(Me.cboUriTanka, "cboUriTanka", 80, 110, 110, 14)
        Me.cboUriTanka.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'chkNskData（除外の指定はその右）
        '
        InitJokenCheck(Me.chkNskData, "chkNskData", "入出庫を含める", 210, 111, 15)
        Me.chkJogai_Hassei0.Location = New System.Drawing.Point(340, 111)
        Me.chkJogai_StartZan0.Location = New System.Drawing.Point(490, 111)
        Me.chkJogai_EndZan0.Location = New System.Drawing.Point(650, 111)
        Me.chkJogai_All0.Location = New System.Drawing.Point(810, 111)
        '
        'spdMain
        '
        Me.spdMain_Sheet1.SheetName = "商品台帳"
        '
        'FRM_LZ12_001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1100, 698)
        Me.Name = "FRM_LZ12_001"
        Me.Text = "商品台帳"
        Me.pnlJoken.ResumeLayout(False)
        Me.pnlJoken.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend lblHinNarabi As System.Windows.Forms.Label
    Friend WithEvents cboHinNarabi As MiteRio.Ctl_GcColorCombo
    Friend lblHinNmFr As System.Windows.Forms.Label
    Friend WithEvents txtHinCdFr As MiteRio.Ctl_GcCdBox
    Friend lblHinKara As System.Windows.Forms.Label
    Friend lblHinNmTo As System.Windows.Forms.Label
    Friend WithEvents txtHinCdTo As MiteRio.Ctl_GcCdBox
    Friend lblUriTanka As System.Windows.Forms.Label
    Friend WithEvents cboUriTanka As MiteRio.Ctl_GcColorCombo
    Friend WithEvents chkNskData As MiteRio.Ctl_ColorCheck
End Class

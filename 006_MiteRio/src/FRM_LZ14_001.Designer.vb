<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LZ14_001
    Inherits MiteRio.FRM_COM_Daicho

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHinNm = New System.Windows.Forms.Label()
        Me.txtHinCd = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.lblLotNo = New System.Windows.Forms.Label()
        Me.txtLotNo = New MiteRio.Ctl_GcColorText(Me.components)
        Me.pnlJoken.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFrmTitle
        '
        Me.lblFrmTitle.Text = "商品ロット別台帳"
        '
        'pnlJoken
        '
        Me.pnlJoken.Controls.Add(Me.lblHinNm)
        Me.pnlJoken.Controls.Add(Me.txtHinCd)
        Me.pnlJoken.Controls.Add(Me.lblLotNo)
        Me.pnlJoken.Controls.Add(Me.txtLotNo)
        '
        'lblHinNm, txtHinCd
        '
        InitNameLabel(Me.lblHinNm, "lblHinNm", 186, 61, 220)
        InitCdBox(Me.txtHinCd, "txtHinCd", 80, 58, 100, 7, MiteRio.Ctl_GcCdBox.CdBoxMstType.Hin, Me.lblHinNm)
        '
        'lblLotNo, txtLotNo
        '
        InitJokenLabel(Me.lblLotNo, "lblLotNo", "ロットNo", 430, 61)
        InitJokenBox(Me.txtLotNo, "txtLotNo", 500, 58, 120, 8)
        '
        'spdMain
        '
        Me.spdMain_Sheet1.SheetName = "商品ロット別台帳"
        '
        'FRM_LZ14_001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1100, 698)
        Me.Name = "FRM_LZ14_001"
        Me.Text = "商品ロット別台帳"
        Me.pnlJoken.ResumeLayout(False)
        Me.pnlJoken.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend lblHinNm As System.Windows.Forms.Label
    Friend WithEvents txtHinCd As MiteRio.Ctl_GcCdBox
    Friend lblLotNo As System.Windows.Forms.Label
    Friend WithEvents txtLotNo As MiteRio.Ctl_GcColorText
End Class

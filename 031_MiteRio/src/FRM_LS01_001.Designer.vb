<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LS01_001
    Inherits MiteRio.FRM_COM_Meisai

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.lblFrmTitle.Text = "発注明細表"
        Me.lblDenYmd.Text = "発注日"
        '
        'FRM_LS01_001
        '
        Me.Name = "FRM_LS01_001"
        Me.Text = "発注明細表"
        Me.ResumeLayout(False)
    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LU01_001
    Inherits MiteRio.FRM_COM_Meisai

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.lblFrmTitle.Text = "売上明細表"
        Me.lblDenYmd.Text = "売上日"
        '
        'FRM_LU01_001
        '
        Me.Name = "FRM_LU01_001"
        Me.Text = "売上明細表"
        Me.ResumeLayout(False)
    End Sub

End Class

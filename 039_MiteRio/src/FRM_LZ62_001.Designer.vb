<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LZ62_001
    Inherits MiteRio.FRM_COM_Meisai

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.lblFrmTitle.Text = "商品振替明細表"
        Me.lblDenYmd.Text = "伝票日付"
        '
        'FRM_LZ62_001
        '
        Me.Name = "FRM_LZ62_001"
        Me.Text = "商品振替明細表"
        Me.ResumeLayout(False)
    End Sub

End Class

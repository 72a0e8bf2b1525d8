<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_FK03_URI
    Inherits FRM_COM_FK03

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlKeijoFl = New System.Windows.Forms.Panel
        Me.radKeijoFl_Mi = New Ctl_ColorRadio
        Me.radKeijoFl_Sumi = New Ctl_ColorRadio
        Me.radKeijoFl_Any = New Ctl_ColorRadio
        '
        '検索条件: 伝票No、得意先、計上状況
        '
        Dim pnl As System.Windows.Forms.Panel = Me.m_Sansyo.pnlJoken1
        Me.m_Sansyo.DenNoRange("伝票No")
        Me.m_Sansyo.PartnerBox("得意先", "Toksk", Ctl_GcCdBox.CdBoxMstType.Toksk)
        FK03Sansyo.TitleLabel(pnl, "計上状況", 6, 100)
        FK03Sansyo.RadioPanel(pnl, Me.pnlKeijoFl, "pnlKeijoFl", 86, 100, 300, 30)
        FK03Sansyo.Radio(Me.pnlKeijoFl, Me.radKeijoFl_Mi, "radKeijoFl_Mi", "未計上", 4, 0, 106, 0)
        FK03Sansyo.Radio(Me.pnlKeijoFl, Me.radKeijoFl_Sumi, "radKeijoFl_Sumi", "計上済", 114, 0, 86, 1)
        FK03Sansyo.Radio(Me.pnlKeijoFl, Me.radKeijoFl_Any, "radKeijoFl_Any", "すべて", 204, 0, 86, 2)
        Me.EndInitializeComponent()
    End Sub

    Friend WithEvents pnlKeijoFl As System.Windows.Forms.Panel
    Friend WithEvents radKeijoFl_Mi As Ctl_ColorRadio
    Friend WithEvents radKeijoFl_Sumi As Ctl_ColorRadio
    Friend WithEvents radKeijoFl_Any As Ctl_ColorRadio
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_FK03_JYU
    Inherits FRM_COM_FK03

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.txtJyuNo = New Ctl_GcColorText(Me.components)
        Me.pnlSyukkaFl = New System.Windows.Forms.Panel
        Me.radSyukkaFl_Mi = New Ctl_ColorRadio
        Me.radSyukkaFl_All = New Ctl_ColorRadio
        Me.radSyukkaFl_Any = New Ctl_ColorRadio
        '
        '検索条件: 受注No、得意先、出荷状況
        '
        Dim pnl As System.Windows.Forms.Panel = Me.m_Sansyo.pnlJoken1
        FK03Sansyo.TitleLabel(pnl, "受注No", 6, 28)
        FK03Sansyo.NoBox(pnl, Me.txtJyuNo, "txtJyuNo", 86, 28, 3)
        Me.m_Sansyo.PartnerBox("得意先", "Toksk", Ctl_GcCdBox.CdBoxMstType.Toksk)
        FK03Sansyo.TitleLabel(pnl, "出荷状況", 6, 100)
        FK03Sansyo.RadioPanel(pnl, Me.pnlSyukkaFl, "pnlSyukkaFl", 86, 100, 300, 30)
        FK03Sansyo.Radio(Me.pnlSyukkaFl, Me.radSyukkaFl_Mi, "radSyukkaFl_Mi", "未出荷あり", 4, 0, 106, 0)
        FK03Sansyo.Radio(Me.pnlSyukkaFl, Me.radSyukkaFl_All, "radSyukkaFl_All", "出荷済", 114, 0, 86, 1)
        FK03Sansyo.Radio(Me.pnlSyukkaFl, Me.radSyukkaFl_Any, "radSyukkaFl_Any", "すべて", 204, 0, 86, 2)
        Me.EndInitializeComponent()
    End Sub

    Friend WithEvents txtJyuNo As Ctl_GcColorText
    Friend WithEvents pnlSyukkaFl As System.Windows.Forms.Panel
    Friend WithEvents radSyukkaFl_Mi As Ctl_ColorRadio
    Friend WithEvents radSyukkaFl_All As Ctl_ColorRadio
    Friend WithEvents radSyukkaFl_Any As Ctl_ColorRadio
End Class

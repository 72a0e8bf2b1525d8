<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_FK03_HTU
    Inherits FRM_COM_FK03

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.txtHtuNo = New Ctl_GcColorText(Me.components)
        Me.pnlNyuukaFl = New System.Windows.Forms.Panel
        Me.radNyuukaFl_Mi = New Ctl_ColorRadio
        Me.radNyuukaFl_All = New Ctl_ColorRadio
        Me.radNyuukaFl_Any = New Ctl_ColorRadio
        '
        '検索条件: 発注No、仕入先、入荷状況
        '
        Dim pnl As System.Windows.Forms.Panel = Me.m_Sansyo.pnlJoken1
        FK03Sansyo.TitleLabel(pnl, "発注No", 6, 28)
        FK03Sansyo.NoBox(pnl, Me.txtHtuNo, "txtHtuNo", 86, 28, 3)
        Me.m_Sansyo.PartnerBox("仕入先", "Sirsk", Ctl_GcCdBox.CdBoxMstType.Sirsk)
        FK03Sansyo.TitleLabel(pnl, "入荷状況", 6, 100)
        FK03Sansyo.RadioPanel(pnl, Me.pnlNyuukaFl, "pnlNyuukaFl", 86, 100, 300, 30)
        FK03Sansyo.Radio(Me.pnlNyuukaFl, Me.radNyuukaFl_Mi, "radNyuukaFl_Mi", "未入荷あり", 4, 0, 106, 0)
        FK03Sansyo.Radio(Me.pnlNyuukaFl, Me.radNyuukaFl_All, "radNyuukaFl_All", "入荷済", 114, 0, 86, 1)
        FK03Sansyo.Radio(Me.pnlNyuukaFl, Me.radNyuukaFl_Any, "radNyuukaFl_Any", "すべて", 204, 0, 86, 2)
        Me.EndInitializeComponent()
    End Sub

    Friend WithEvents txtHtuNo As Ctl_GcColorText
    Friend WithEvents pnlNyuukaFl As System.Windows.Forms.Panel
    Friend WithEvents radNyuukaFl_Mi As Ctl_ColorRadio
    Friend WithEvents radNyuukaFl_All As Ctl_ColorRadio
    Friend WithEvents radNyuukaFl_Any As Ctl_ColorRadio
End Class

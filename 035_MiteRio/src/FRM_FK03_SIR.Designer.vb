<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_FK03_SIR
    Inherits FRM_COM_FK03

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlKeijoFl = New System.Windows.Forms.Panel
        Me.radKeijoFl_Mi = New Ctl_ColorRadio
        Me.radKeijoFl_Sumi = New Ctl_ColorRadio
        Me.radKeijoFl_Any = New Ctl_ColorRadio
        Me.pnlSirDenType = New System.Windows.Forms.Panel
        Me.chkSirDenType_Normal = New Ctl_ColorCheck
        Me.chkSirDenType_ImportCost = New Ctl_ColorCheck
        Me.chkHaifuZumiJogai = New Ctl_ColorCheck
        '
        '検索条件: 伝票No、仕入先、計上状況、伝票種類、配賦済除外
        '
        Dim pnl As System.Windows.Forms.Panel = Me.m_Sansyo.pnlJoken1
        Me.m_Sansyo.DenNoRange("伝票No")
        Me.m_Sansyo.PartnerBox("仕入先", "Sirsk", Ctl_GcCdBox.CdBoxMstType.Sirsk)
        FK03Sansyo.TitleLabel(pnl, "計上状況", 6, 100)
        FK03Sansyo.RadioPanel(pnl, Me.pnlKeijoFl, "pnlKeijoFl", 86, 100, 300, 30)
        FK03Sansyo.Radio(Me.pnlKeijoFl, Me.radKeijoFl_Mi, "radKeijoFl_Mi", "未計上", 4, 0, 106, 0)
        FK03Sansyo.Radio(Me.pnlKeijoFl, Me.radKeijoFl_Sumi, "radKeijoFl_Sumi", "計上済", 114, 0, 86, 1)
        FK03Sansyo.Radio(Me.pnlKeijoFl, Me.radKeijoFl_Any, "radKeijoFl_Any", "すべて", 204, 0, 86, 2)
        FK03Sansyo.TitleLabel(pnl, "伝票種類", 6, 124)
        FK03Sansyo.RadioPanel(pnl, Me.pnlSirDenType, "pnlSirDenType", 86, 124, 210, 31)
        FK03Sansyo.Radio(Me.pnlSirDenType, Me.chkSirDenType_Normal, "chkSirDenType_Normal", "通常仕入", 4, 0, 90, 0)
        FK03Sansyo.Radio(Me.pnlSirDenType, Me.chkSirDenType_ImportCost, "chkSirDenType_ImportCost", "輸入諸掛", 100, 0, 105, 1)
        Me.chkHaifuZumiJogai.Location = New System.Drawing.Point(310, 124)
        Me.chkHaifuZumiJogai.Name = "chkHaifuZumiJogai"
        Me.chkHaifuZumiJogai.Size = New System.Drawing.Size(130, 19)
        Me.chkHaifuZumiJogai.TabIndex = 32
        Me.chkHaifuZumiJogai.Text = "配賦済を除く"
        pnl.Controls.Add(Me.chkHaifuZumiJogai)
        Me.EndInitializeComponent()
    End Sub

    Friend WithEvents pnlKeijoFl As System.Windows.Forms.Panel
    Friend WithEvents radKeijoFl_Mi As Ctl_ColorRadio
    Friend WithEvents radKeijoFl_Sumi As Ctl_ColorRadio
    Friend WithEvents radKeijoFl_Any As Ctl_ColorRadio
    Friend WithEvents pnlSirDenType As System.Windows.Forms.Panel
    Friend WithEvents chkSirDenType_Normal As Ctl_ColorCheck
    Friend WithEvents chkSirDenType_ImportCost As Ctl_ColorCheck
    Friend WithEvents chkHaifuZumiJogai As Ctl_ColorCheck
End Class

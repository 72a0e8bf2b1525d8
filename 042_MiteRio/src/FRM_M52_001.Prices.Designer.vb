Partial Class FRM_M52_001
    Inherits MiteRio.FRM_COM01_001

    Friend WithEvents cboGenkaHou As Ctl_GcColorCombo
    Friend WithEvents Label33 As Label
    Friend WithEvents Label45 As Label
    Friend WithEvents txtHgenTnkNuki As Ctl_GcColorNum
    Friend WithEvents Label11 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents txtHsirCaseTnkKomi As Ctl_GcColorNum
    Friend WithEvents txtHsirTnkKomi As Ctl_GcColorNum
    Friend WithEvents txtUriTnk4_Komi As Ctl_GcColorNum
    Friend WithEvents txtUriTnk3_Komi As Ctl_GcColorNum
    Friend WithEvents txtUriTnk2_Komi As Ctl_GcColorNum
    Friend WithEvents txtUriTnk1_Komi As Ctl_GcColorNum
    Friend WithEvents txtHuriCaseTnkKomi As Ctl_GcColorNum
    Friend WithEvents txtHuriTnkKomi As Ctl_GcColorNum
    Friend WithEvents txtHsirCaseTnkNuki As Ctl_GcColorNum
    Friend WithEvents txtHsirTnkNuki As Ctl_GcColorNum
    Friend WithEvents txtUriTnk4_Nuki As Ctl_GcColorNum
    Friend WithEvents txtUriTnk3_Nuki As Ctl_GcColorNum
    Friend WithEvents txtUriTnk2_Nuki As Ctl_GcColorNum
    Friend WithEvents txtUriTnk1_Nuki As Ctl_GcColorNum
    Friend WithEvents txtHuriCaseTnkNuki As Ctl_GcColorNum
    Friend WithEvents txtHuriTnkNuki As Ctl_GcColorNum
    Friend WithEvents txtHgenCaseTnkNuki As Ctl_GcColorNum
    Friend WithEvents Label72 As Label
    Friend WithEvents Label71 As Label
    Friend WithEvents Label70 As Label
    Friend WithEvents Label69 As Label
    Friend WithEvents Label67 As Label
    Friend WithEvents Label73 As Label
    Friend WithEvents txtSirskCd As Ctl_GcCdBox
    Friend WithEvents lblSirskRm As Label
End Class

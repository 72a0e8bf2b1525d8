Partial Class FRM_M52_001
    Inherits MiteRio.FRM_COM01_001

    Friend WithEvents radJurHissuFl_NotNeed As Ctl_ColorRadio
    Friend WithEvents radJurHissuFl_Need As Ctl_ColorRadio
    Friend WithEvents lblLotUriGenTitle As Label
    Friend WithEvents Panel9 As Panel
    Friend WithEvents chkFindLotFl_Lot As Ctl_ColorCheck
    Friend WithEvents chkFindLotFl_Normal As Ctl_ColorCheck
    Friend WithEvents Label55 As Label
    Friend WithEvents Label57 As Label
    Friend WithEvents txtZaikoCaseTnkNuki As Ctl_GcColorNum
    Friend WithEvents DropDownButton24 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtZaikoTnkNuki As Ctl_GcColorNum
    Friend WithEvents DropDownButton25 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents cboCaseTaniNm As Ctl_GcColorCombo
    Friend WithEvents Label58 As Label
    Friend WithEvents txtJurUriTnk4_Komi As Ctl_GcColorNum
    Friend WithEvents DropDownButton23 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurUriTnk3_Komi As Ctl_GcColorNum
    Friend WithEvents DropDownButton22 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurUriTnk2_Komi As Ctl_GcColorNum
    Friend WithEvents DropDownButton26 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurUriTnk1_Komi As Ctl_GcColorNum
    Friend WithEvents DropDownButton27 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurUriTnk4_Nuki As Ctl_GcColorNum
    Friend WithEvents DropDownButton28 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurUriTnk3_Nuki As Ctl_GcColorNum
    Friend WithEvents DropDownButton29 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurUriTnk2_Nuki As Ctl_GcColorNum
    Friend WithEvents DropDownButton30 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurUriTnk1_Nuki As Ctl_GcColorNum
    Friend WithEvents DropDownButton31 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurHsirTnkKomi As Ctl_GcColorNum
    Friend WithEvents DropDownButton32 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurHuriTnkKomi As Ctl_GcColorNum
    Friend WithEvents DropDownButton33 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurHsirTnkNuki As Ctl_GcColorNum
    Friend WithEvents DropDownButton35 As GrapeCity.Win.Editors.DropDownButton
    Friend WithEvents txtJurHuriTnkNuki As Ctl_GcColorNum
End Class

Partial Class FRM_M42_001
    Inherits MiteRio.FRM_COM01_001

    Friend WithEvents bgWorkerHyoji As System.ComponentModel.BackgroundWorker
    Friend WithEvents cboItiranKeisyoNm As MiteRio.Ctl_GcColorCombo
    Friend WithEvents cboKeisyoNm As MiteRio.Ctl_GcColorCombo
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents txtItiranYayoiHjo As MiteRio.Ctl_GcColorText
    Friend WithEvents lblBugyoTorisk As System.Windows.Forms.Label
    Friend WithEvents txtBugyoTorisk As MiteRio.Ctl_GcColorText
    Friend WithEvents txtItiranBugyoTorisk As MiteRio.Ctl_GcColorText
    Friend WithEvents txtKaisyuCd3 As MiteRio.Ctl_GcCdBox
    Friend WithEvents txtKaisyuCd2 As MiteRio.Ctl_GcCdBox
    Friend WithEvents txtKaisyuCd1 As MiteRio.Ctl_GcCdBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents btnYoteiKakunin As System.Windows.Forms.Button
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents txtSousaiTokskCd As MiteRio.Ctl_GcCdBox
    Friend WithEvents lblSousaiTokskRm As System.Windows.Forms.Label
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    Friend WithEvents chkOyaFl As MiteRio.Ctl_ColorCheck
    Friend WithEvents txtKaisyuCdTudo As MiteRio.Ctl_GcCdBox
    Friend WithEvents lblKaisyuTudo As System.Windows.Forms.Label
    Friend WithEvents lblDaijinHjo As System.Windows.Forms.Label
    Friend WithEvents txtDaijinHjo As MiteRio.Ctl_GcColorText
    Friend WithEvents txtItiranDaijinHjo As MiteRio.Ctl_GcColorText
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txtGotantou As MiteRio.Ctl_GcColorText
    Friend WithEvents txtAdr3 As MiteRio.Ctl_GcColorText
    Friend WithEvents txtAdr4 As MiteRio.Ctl_GcColorText
    Friend WithEvents pnlGaikoku As System.Windows.Forms.Panel
    Friend WithEvents radGaikoku_No As MiteRio.Ctl_ColorRadio
    Friend WithEvents radGaikoku_Yes As MiteRio.Ctl_ColorRadio
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txtTukaCd As MiteRio.Ctl_GcCdBox
    Friend WithEvents txtSirskBnrCd5 As MiteRio.Ctl_GcCdBox
    Friend WithEvents lblSirskBnrNm5 As System.Windows.Forms.Label
    Friend WithEvents txtSirskBnrCd4 As MiteRio.Ctl_GcCdBox
    Friend WithEvents lblSirskBnrNm4 As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_FK03_PRD
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tlpFoot As TableLayoutPanel
    Friend WithEvents btnSelect As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents pnlTitle As Panel
    Friend WithEvents pnl1 As Panel
    Friend WithEvents Ani_ProgressRev1 As Ani_ProgressRev
    Friend WithEvents grpJoken1 As GroupBox
    Friend WithEvents pnlJoken1 As Panel
    Friend WithEvents grpJoken2 As GroupBox
    Friend WithEvents pnlJoken2 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents txtKanseihinCd As Ctl_GcCdBox
    Friend WithEvents lblKanseihinRm As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtDenYmd_Fr As Ctl_GcColorDate
    Friend WithEvents Label6 As Label
    Friend WithEvents txtDenYmd_To As Ctl_GcColorDate
    Friend WithEvents btnSearch As Button
    Friend WithEvents pnlSortField As Panel
    Friend WithEvents pnlSortOrder As Panel
    Friend WithEvents btnSyousai As Button
    Friend WithEvents btnAll As Button
    Friend WithEvents btnNone As Button
    Friend WithEvents btnDenpyo As Button
    Friend WithEvents grpKekka As GroupBox
    Friend WithEvents spd1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spd1_Main As FarPoint.Win.Spread.SheetView
    Friend WithEvents lblTanRm As Label
    Friend WithEvents txtTanCd As Ctl_GcCdBox
    Friend WithEvents Label14 As Label
    Friend WithEvents lblBukaRm As Label
    Friend WithEvents txtBukaCd As Ctl_GcCdBox
    Friend WithEvents Label11 As Label
    Friend WithEvents cboJigyou As Ctl_GcColorCombo
    Friend WithEvents Label9 As Label
    Friend WithEvents pnlJoken2Line_1 As Panel
    Friend WithEvents pnlJoken2Line_7 As Panel
    Friend WithEvents lblInpmanRm As Label
    Friend WithEvents txtInpmanCd As Ctl_GcCdBox
    Friend WithEvents Label27 As Label
    Friend WithEvents pnlJoken2Line_6 As Panel
    Friend WithEvents pnlCheckMk As Panel
    Friend WithEvents Label25 As Label
    Friend WithEvents pnlJoken2Line_4 As Panel
    Friend WithEvents Label20 As Label
    Friend WithEvents txtHinNm_Like As Ctl_GcColorText
    Friend WithEvents Label21 As Label
    Friend WithEvents pnlJoken2Line_3 As Panel
    Friend WithEvents lblHinRm As Label
    Friend WithEvents txtHinCd As Ctl_GcCdBox
    Friend WithEvents Label18 As Label
    Friend WithEvents radSortOrder_Desc As Ctl_ColorRadio
    Friend WithEvents radSortField_DenNo As Ctl_ColorRadio
    Friend WithEvents radSortField_DenYmd As Ctl_ColorRadio
    Friend WithEvents radCheckMk_Off As Ctl_ColorRadio
    Friend WithEvents radCheckMk_On As Ctl_ColorRadio
    Friend WithEvents radCheckMk_Any As Ctl_ColorRadio
    Friend WithEvents radSortOrder_Asc As Ctl_ColorRadio
    Friend WithEvents bgwKnsk As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgwKick As System.ComponentModel.BackgroundWorker
    Friend WithEvents txtDenNo_To As Ctl_GcColorText
    Friend WithEvents Label7 As Label
    Friend WithEvents txtDenNo_Fr As Ctl_GcColorText
    Friend WithEvents Label10 As Label
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    Friend WithEvents pnlLogData As Panel
    Friend WithEvents radLogData_Declude As Ctl_ColorRadio
    Friend WithEvents radLogData_Include As Ctl_ColorRadio
    Friend WithEvents lblLogData_Title As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents txtLastChgYmd_Fr As Ctl_GcColorDate
    Friend WithEvents Label16 As Label
    Friend WithEvents radSortField_ChgYmd As Ctl_ColorRadio
    Friend WithEvents txtDenpyoKin_To As Ctl_GcColorNum
    Friend WithEvents txtDenpyoKin_Fr As Ctl_GcColorNum
    Friend WithEvents Label28 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents btnJokenInit As Button
    Friend WithEvents pnlJoken2Line_2 As Panel
    Friend WithEvents pnlJoken2Line_5 As Panel
    Friend WithEvents txtLotRenban As Ctl_GcColorText
    Friend WithEvents Label12 As Label
    Friend WithEvents txtLotNo As Ctl_GcColorText
    Friend WithEvents Label22 As Label
    Friend WithEvents lblHinBnrNm1 As Label
    Friend WithEvents txtHinBnrCd1 As Ctl_GcCdBox
    Friend WithEvents Label3 As Label
    Friend WithEvents lblMemo_Fukumu As Label
    Friend WithEvents txtMemo_Like As Ctl_GcColorText
    Friend WithEvents lblMemo_Title As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents txtBikou_Like As Ctl_GcColorText
    Friend WithEvents Label24 As Label
    Friend WithEvents lblSrsrchTop As Label
    Friend WithEvents txtJyuNo As Ctl_GcColorText
    Friend WithEvents Label4 As Label
End Class

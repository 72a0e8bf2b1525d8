<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_M42_003
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(Me.components)
        Me.lblSimeType = New Label()
        Me.pnlSime = New Panel()
        Me.radSimeTuki = New Ctl_ColorRadio()
        Me.radSimeSyu = New Ctl_ColorRadio()
        Me.radSimeTudo = New Ctl_ColorRadio()
        Me.lblSimeYmd = New Label()
        Me.lblKaisyu = New Label()
        Me.lblSime1 = New Label()
        Me.lblSime2 = New Label()
        Me.lblSime3 = New Label()
        Me.cboSimeYmd1 = New Ctl_GcColorCombo(Me.components)
        Me.cboSimeYmd2 = New Ctl_GcColorCombo(Me.components)
        Me.cboSimeYmd3 = New Ctl_GcColorCombo(Me.components)
        Me.txtKaisyuCd1 = New Ctl_GcCdBox(Me.components)
        Me.txtKaisyuCd2 = New Ctl_GcCdBox(Me.components)
        Me.txtKaisyuCd3 = New Ctl_GcCdBox(Me.components)
        Me.lblKaisyuNm1 = New Label()
        Me.lblKaisyuNm2 = New Label()
        Me.lblKaisyuNm3 = New Label()
        Me.lblKaisyuTudo = New Label()
        Me.txtKaisyuCdTudo = New Ctl_GcCdBox(Me.components)
        Me.lblKaisyuNmTudo = New Label()
        Me.btnOK = New Button()
        Me.btnCancel = New Button()
        Me.pnlSime.SuspendLayout()
        Me.SuspendLayout()

        SetCtl(Me.lblSimeType, "lblSimeType", 12, 14, 80, 0) : Me.lblSimeType.Text = "締切形式"
        SetCtl(Me.pnlSime, "pnlSime", 96, 10, 240, 1) : Me.pnlSime.Height = 26
        Me.pnlSime.Controls.Add(Me.radSimeTuki)
        Me.pnlSime.Controls.Add(Me.radSimeSyu)
        Me.pnlSime.Controls.Add(Me.radSimeTudo)
        SetCtl(Me.radSimeTuki, "radSimeTuki", 4, 2, 60, 0) : Me.radSimeTuki.Text = "月締"
        SetCtl(Me.radSimeSyu, "radSimeSyu", 70, 2, 60, 1) : Me.radSimeSyu.Text = "週締"
        SetCtl(Me.radSimeTudo, "radSimeTudo", 136, 2, 90, 2) : Me.radSimeTudo.Text = "都度支払"
        SetCtl(Me.lblSimeYmd, "lblSimeYmd", 96, 44, 70, 2) : Me.lblSimeYmd.Text = "締日"
        SetCtl(Me.lblKaisyu, "lblKaisyu", 170, 44, 100, 3) : Me.lblKaisyu.Text = "決済方法"
        SetCtl(Me.lblSime1, "lblSime1", 12, 68, 80, 4) : Me.lblSime1.Text = "締日１"
        SetCtl(Me.cboSimeYmd1, "cboSimeYmd1", 96, 68, 70, 5)
        SetCtl(Me.txtKaisyuCd1, "txtKaisyuCd1", 170, 68, 90, 6)
        SetCtl(Me.lblKaisyuNm1, "lblKaisyuNm1", 264, 68, 160, 7)
        SetCtl(Me.lblSime2, "lblSime2", 12, 94, 80, 8) : Me.lblSime2.Text = "締日２"
        SetCtl(Me.cboSimeYmd2, "cboSimeYmd2", 96, 94, 70, 9)
        SetCtl(Me.txtKaisyuCd2, "txtKaisyuCd2", 170, 94, 90, 10)
        SetCtl(Me.lblKaisyuNm2, "lblKaisyuNm2", 264, 94, 160, 11)
        SetCtl(Me.lblSime3, "lblSime3", 12, 120, 80, 12) : Me.lblSime3.Text = "締日３"
        SetCtl(Me.cboSimeYmd3, "cboSimeYmd3", 96, 120, 70, 13)
        SetCtl(Me.txtKaisyuCd3, "txtKaisyuCd3", 170, 120, 90, 14)
        SetCtl(Me.lblKaisyuNm3, "lblKaisyuNm3", 264, 120, 160, 15)
        SetCtl(Me.lblKaisyuTudo, "lblKaisyuTudo", 12, 152, 150, 16) : Me.lblKaisyuTudo.Text = "決済方法（都度支払）"
        SetCtl(Me.txtKaisyuCdTudo, "txtKaisyuCdTudo", 170, 152, 90, 17)
        SetCtl(Me.lblKaisyuNmTudo, "lblKaisyuNmTudo", 264, 152, 160, 18)
        SetCtl(Me.btnOK, "btnOK", 232, 190, 92, 19) : Me.btnOK.Text = "OK" : Me.btnOK.Height = 28
        SetCtl(Me.btnCancel, "btnCancel", 332, 190, 92, 20) : Me.btnCancel.Text = "キャンセル" : Me.btnCancel.Height = 28
        For Each cbo As Ctl_GcColorCombo In New Ctl_GcColorCombo() {Me.cboSimeYmd1, Me.cboSimeYmd2, Me.cboSimeYmd3}
            cbo.DropDownStyle = ComboBoxStyle.DropDownList
        Next
        For Each box As Ctl_GcCdBox In New Ctl_GcCdBox() {Me.txtKaisyuCd1, Me.txtKaisyuCd2, Me.txtKaisyuCd3, Me.txtKaisyuCdTudo}
            box.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Kaisyu
            box.ImeMode = ImeMode.Disable
        Next
        For Each lbl As Label In New Label() {Me.lblKaisyuNm1, Me.lblKaisyuNm2, Me.lblKaisyuNm3, Me.lblKaisyuNmTudo}
            lbl.BorderStyle = BorderStyle.FixedSingle
        Next
        Me.txtKaisyuCd1.orgLabelNm1 = Me.lblKaisyuNm1
        Me.txtKaisyuCd2.orgLabelNm1 = Me.lblKaisyuNm2
        Me.txtKaisyuCd3.orgLabelNm1 = Me.lblKaisyuNm3
        Me.txtKaisyuCdTudo.orgLabelNm1 = Me.lblKaisyuNmTudo

        Me.AutoScaleMode = AutoScaleMode.None
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New Size(440, 232)
        Me.Controls.AddRange(New Control() {Me.lblSimeType, Me.pnlSime, Me.lblSimeYmd, Me.lblKaisyu,
                                            Me.lblSime1, Me.cboSimeYmd1, Me.txtKaisyuCd1, Me.lblKaisyuNm1,
                                            Me.lblSime2, Me.cboSimeYmd2, Me.txtKaisyuCd2, Me.lblKaisyuNm2,
                                            Me.lblSime3, Me.cboSimeYmd3, Me.txtKaisyuCd3, Me.lblKaisyuNm3,
                                            Me.lblKaisyuTudo, Me.txtKaisyuCdTudo, Me.lblKaisyuNmTudo, Me.btnOK, Me.btnCancel})
        Me.Font = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_M42_003"
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "締切形式"
        Me.pnlSime.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Private Sub SetCtl(ByVal PI_Ctl As Control, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                       ByVal PI_W As Integer, ByVal PI_TabIdx As Integer)
        PI_Ctl.Name = PI_Name
        PI_Ctl.Location = New Point(PI_X, PI_Y)
        PI_Ctl.Size = New Size(PI_W, 21)
        PI_Ctl.TabIndex = PI_TabIdx
        If TypeOf PI_Ctl Is Label Then CType(PI_Ctl, Label).TextAlign = ContentAlignment.MiddleLeft
    End Sub

    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    Friend WithEvents lblSimeType As Label
    Friend WithEvents pnlSime As Panel
    Friend WithEvents radSimeTuki As Ctl_ColorRadio
    Friend WithEvents radSimeSyu As Ctl_ColorRadio
    Friend WithEvents radSimeTudo As Ctl_ColorRadio
    Friend WithEvents lblSimeYmd As Label
    Friend WithEvents lblKaisyu As Label
    Friend WithEvents lblSime1 As Label
    Friend WithEvents lblSime2 As Label
    Friend WithEvents lblSime3 As Label
    Friend WithEvents cboSimeYmd1 As Ctl_GcColorCombo
    Friend WithEvents cboSimeYmd2 As Ctl_GcColorCombo
    Friend WithEvents cboSimeYmd3 As Ctl_GcColorCombo
    Friend WithEvents txtKaisyuCd1 As Ctl_GcCdBox
    Friend WithEvents txtKaisyuCd2 As Ctl_GcCdBox
    Friend WithEvents txtKaisyuCd3 As Ctl_GcCdBox
    Friend WithEvents lblKaisyuNm1 As Label
    Friend WithEvents lblKaisyuNm2 As Label
    Friend WithEvents lblKaisyuNm3 As Label
    Friend WithEvents lblKaisyuTudo As Label
    Friend WithEvents txtKaisyuCdTudo As Ctl_GcCdBox
    Friend WithEvents lblKaisyuNmTudo As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_M42_002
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
        Me.CellReport1 = New AdvanceSoftware.VBReport8.CellReport(Me.components)
        Me.grpOutput = New GroupBox()
        Me.radPrint = New Ctl_ColorRadio()
        Me.radExcel = New Ctl_ColorRadio()
        Me.radText = New Ctl_ColorRadio()
        Me.lblCd = New Label()
        Me.txtCdFr = New Ctl_GcCdBox(Me.components)
        Me.lblKara = New Label()
        Me.txtCdTo = New Ctl_GcCdBox(Me.components)
        Me.btnOutput = New Button()
        Me.btnClose = New Button()
        Me.grpOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpOutput（出力方法）
        '
        Me.grpOutput.Controls.AddRange(New Control() {Me.radPrint, Me.radExcel, Me.radText})
        Me.grpOutput.Location = New Point(12, 10)
        Me.grpOutput.Name = "grpOutput"
        Me.grpOutput.Size = New Size(396, 52)
        Me.grpOutput.TabIndex = 0
        Me.grpOutput.TabStop = False
        Me.grpOutput.Text = "出力方法"
        Me.radPrint.Location = New Point(12, 20)
        Me.radPrint.Name = "radPrint"
        Me.radPrint.Size = New Size(100, 22)
        Me.radPrint.TabIndex = 0
        Me.radPrint.Text = "印刷"
        Me.radExcel.Location = New Point(130, 20)
        Me.radExcel.Name = "radExcel"
        Me.radExcel.Size = New Size(110, 22)
        Me.radExcel.TabIndex = 1
        Me.radExcel.Text = "エクセル出力"
        Me.radText.Location = New Point(258, 20)
        Me.radText.Name = "radText"
        Me.radText.Size = New Size(120, 22)
        Me.radText.TabIndex = 2
        Me.radText.Text = "テキスト出力"
        '
        '仕入先ｺｰﾄﾞの範囲（空は端まで）
        '
        Me.lblCd.Location = New Point(12, 76)
        Me.lblCd.Name = "lblCd"
        Me.lblCd.Size = New Size(90, 21)
        Me.lblCd.TabIndex = 1
        Me.lblCd.Text = "仕入先ｺｰﾄﾞ"
        Me.lblCd.TextAlign = ContentAlignment.MiddleLeft
        Me.txtCdFr.Location = New Point(106, 76)
        Me.txtCdFr.Name = "txtCdFr"
        Me.txtCdFr.Size = New Size(130, 21)
        Me.txtCdFr.TabIndex = 2
        Me.lblKara.Location = New Point(240, 76)
        Me.lblKara.Name = "lblKara"
        Me.lblKara.Size = New Size(24, 21)
        Me.lblKara.TabIndex = 3
        Me.lblKara.Text = "～"
        Me.lblKara.TextAlign = ContentAlignment.MiddleCenter
        Me.txtCdTo.Location = New Point(268, 76)
        Me.txtCdTo.Name = "txtCdTo"
        Me.txtCdTo.Size = New Size(130, 21)
        Me.txtCdTo.TabIndex = 4
        For Each box As Ctl_GcCdBox In New Ctl_GcCdBox() {Me.txtCdFr, Me.txtCdTo}
            box.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Sirsk
            box.orgNeedValidCheck = False
            box.ImeMode = ImeMode.Disable
        Next
        '
        'btnOutput, btnClose
        '
        Me.btnOutput.Location = New Point(216, 114)
        Me.btnOutput.Name = "btnOutput"
        Me.btnOutput.Size = New Size(92, 28)
        Me.btnOutput.TabIndex = 5
        Me.btnOutput.Text = "実行"
        Me.btnClose.Location = New Point(316, 114)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New Size(92, 28)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "閉じる"
        '
        'FRM_M42_002
        '
        Me.AutoScaleMode = AutoScaleMode.None
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New Size(420, 156)
        Me.Controls.AddRange(New Control() {Me.grpOutput, Me.lblCd, Me.txtCdFr, Me.lblKara, Me.txtCdTo, Me.btnOutput, Me.btnClose})
        Me.Font = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_M42_002"
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "仕入先登録　印刷、出力"
        Me.grpOutput.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    Friend WithEvents CellReport1 As AdvanceSoftware.VBReport8.CellReport
    Friend WithEvents grpOutput As GroupBox
    Friend WithEvents radPrint As Ctl_ColorRadio
    Friend WithEvents radExcel As Ctl_ColorRadio
    Friend WithEvents radText As Ctl_ColorRadio
    Friend WithEvents lblCd As Label
    Friend WithEvents txtCdFr As Ctl_GcCdBox
    Friend WithEvents lblKara As Label
    Friend WithEvents txtCdTo As Ctl_GcCdBox
    Friend WithEvents btnOutput As Button
    Friend WithEvents btnClose As Button
End Class

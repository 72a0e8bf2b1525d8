<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_FK12
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblCol = New System.Windows.Forms.Label()
        Me.lstCol = New System.Windows.Forms.CheckedListBox()
        Me.lblSort = New System.Windows.Forms.Label()
        Me.cboSort1 = New System.Windows.Forms.ComboBox()
        Me.cboType1 = New System.Windows.Forms.ComboBox()
        Me.cboSort2 = New System.Windows.Forms.ComboBox()
        Me.cboType2 = New System.Windows.Forms.ComboBox()
        Me.cboSort3 = New System.Windows.Forms.ComboBox()
        Me.cboType3 = New System.Windows.Forms.ComboBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblCol, lstCol（出力する項目）
        '
        Me.lblCol.AutoSize = True
        Me.lblCol.Location = New System.Drawing.Point(12, 10)
        Me.lblCol.Name = "lblCol"
        Me.lblCol.Text = "出力する項目（チェックした順に出力）"
        Me.lstCol.CheckOnClick = True
        Me.lstCol.IntegralHeight = False
        Me.lstCol.Location = New System.Drawing.Point(12, 30)
        Me.lstCol.Name = "lstCol"
        Me.lstCol.Size = New System.Drawing.Size(260, 360)
        Me.lstCol.TabIndex = 0
        '
        'lblSort, cboSort1～3, cboType1～3（並べ替え）
        '
        Me.lblSort.AutoSize = True
        Me.lblSort.Location = New System.Drawing.Point(290, 10)
        Me.lblSort.Name = "lblSort"
        Me.lblSort.Text = "並べ替え"
        Dim y As Integer = 30
        For Each pair As System.Windows.Forms.ComboBox() In {New System.Windows.Forms.ComboBox() {Me.cboSort1, Me.cboType1},
                                                              New System.Windows.Forms.ComboBox() {Me.cboSort2, Me.cboType2},
                                                              New System.Windows.Forms.ComboBox() {Me.cboSort3, Me.cboType3}}
            pair(0).DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            pair(0).Location = New System.Drawing.Point(290, y)
            pair(0).Size = New System.Drawing.Size(170, 21)
            pair(1).DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            pair(1).Items.AddRange(New Object() {"昇順", "降順"})
            pair(1).Location = New System.Drawing.Point(290, y + 26)
            pair(1).Size = New System.Drawing.Size(80, 21)
            y += 64
        Next
        Me.cboSort1.Name = "cboSort1"
        Me.cboType1.Name = "cboType1"
        Me.cboSort2.Name = "cboSort2"
        Me.cboType2.Name = "cboType2"
        Me.cboSort3.Name = "cboSort3"
        Me.cboType3.Name = "cboType3"
        '
        'btnOk, btnCancel
        '
        Me.btnOk.Location = New System.Drawing.Point(290, 360)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 30)
        Me.btnOk.Text = "出力"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(380, 360)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 30)
        Me.btnCancel.Text = "キャンセル"
        '
        'FRM_FK12
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(476, 402)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCol, Me.lstCol, Me.lblSort, Me.cboSort1, Me.cboType1,
                             Me.cboSort2, Me.cboType2, Me.cboSort3, Me.cboType3, Me.btnOk, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_FK12"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblCol As System.Windows.Forms.Label
    Friend WithEvents lstCol As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblSort As System.Windows.Forms.Label
    Friend WithEvents cboSort1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboType1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboSort2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboType2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboSort3 As System.Windows.Forms.ComboBox
    Friend WithEvents cboType3 As System.Windows.Forms.ComboBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class

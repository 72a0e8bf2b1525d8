<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_F01_001
    Inherits MiteRio.FRM_COM01_001

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpMaster = New System.Windows.Forms.GroupBox()
        Me.radToksk = New System.Windows.Forms.RadioButton()
        Me.radSirsk = New System.Windows.Forms.RadioButton()
        Me.radHin = New System.Windows.Forms.RadioButton()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.btnFile = New System.Windows.Forms.Button()
        Me.lblStartLine = New System.Windows.Forms.Label()
        Me.numStartLine = New System.Windows.Forms.NumericUpDown()
        Me.lblItem = New System.Windows.Forms.Label()
        Me.lvwItem = New System.Windows.Forms.ListView()
        Me.colItemNm = New System.Windows.Forms.ColumnHeader()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.lvwSelect = New System.Windows.Forms.ListView()
        Me.colSelectNo = New System.Windows.Forms.ColumnHeader()
        Me.colSelectNm = New System.Windows.Forms.ColumnHeader()
        Me.pnl1.SuspendLayout()
        Me.grpMaster.SuspendLayout()
        CType(Me.numStartLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnl1
        '
        Me.pnl1.Controls.Add(Me.grpMaster)
        Me.pnl1.Controls.Add(Me.lblFile)
        Me.pnl1.Controls.Add(Me.txtFile)
        Me.pnl1.Controls.Add(Me.btnFile)
        Me.pnl1.Controls.Add(Me.lblStartLine)
        Me.pnl1.Controls.Add(Me.numStartLine)
        Me.pnl1.Controls.Add(Me.lblItem)
        Me.pnl1.Controls.Add(Me.lvwItem)
        Me.pnl1.Controls.Add(Me.btnAdd)
        Me.pnl1.Controls.Add(Me.btnRemove)
        Me.pnl1.Controls.Add(Me.btnUp)
        Me.pnl1.Controls.Add(Me.btnDown)
        Me.pnl1.Controls.Add(Me.lblSelect)
        Me.pnl1.Controls.Add(Me.lvwSelect)
        '
        'lblFrmTitle
        '
        Me.lblFrmTitle.Text = "マスタインポート"
        '
        'grpMaster
        '
        Me.grpMaster.Controls.Add(Me.radToksk)
        Me.grpMaster.Controls.Add(Me.radSirsk)
        Me.grpMaster.Controls.Add(Me.radHin)
        Me.grpMaster.Location = New System.Drawing.Point(8, 4)
        Me.grpMaster.Name = "grpMaster"
        Me.grpMaster.Size = New System.Drawing.Size(330, 48)
        Me.grpMaster.TabIndex = 0
        Me.grpMaster.TabStop = False
        Me.grpMaster.Text = "取込マスタ"
        '
        'radToksk
        '
        Me.radToksk.AutoSize = True
        Me.radToksk.Checked = True
        Me.radToksk.Location = New System.Drawing.Point(14, 20)
        Me.radToksk.Name = "radToksk"
        Me.radToksk.TabIndex = 0
        Me.radToksk.TabStop = True
        Me.radToksk.Text = "得意先"
        '
        'radSirsk
        '
        Me.radSirsk.AutoSize = True
        Me.radSirsk.Location = New System.Drawing.Point(118, 20)
        Me.radSirsk.Name = "radSirsk"
        Me.radSirsk.TabIndex = 1
        Me.radSirsk.Text = "仕入先"
        '
        'radHin
        '
        Me.radHin.AutoSize = True
        Me.radHin.Location = New System.Drawing.Point(222, 20)
        Me.radHin.Name = "radHin"
        Me.radHin.TabIndex = 2
        Me.radHin.Text = "商品"
        '
        'lblFile
        '
        Me.lblFile.AutoSize = True
        Me.lblFile.Location = New System.Drawing.Point(8, 66)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Text = "取込ファイル（タブ区切り）"
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(8, 84)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(640, 23)
        Me.txtFile.TabIndex = 1
        '
        'btnFile
        '
        Me.btnFile.Location = New System.Drawing.Point(656, 83)
        Me.btnFile.Name = "btnFile"
        Me.btnFile.Size = New System.Drawing.Size(100, 25)
        Me.btnFile.TabIndex = 2
        Me.btnFile.Text = "参照..."
        '
        'lblStartLine
        '
        Me.lblStartLine.AutoSize = True
        Me.lblStartLine.Location = New System.Drawing.Point(8, 122)
        Me.lblStartLine.Name = "lblStartLine"
        Me.lblStartLine.Text = "データ開始行"
        '
        'numStartLine
        '
        Me.numStartLine.Location = New System.Drawing.Point(110, 119)
        Me.numStartLine.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.numStartLine.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numStartLine.Name = "numStartLine"
        Me.numStartLine.Size = New System.Drawing.Size(80, 23)
        Me.numStartLine.TabIndex = 3
        Me.numStartLine.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblItem
        '
        Me.lblItem.AutoSize = True
        Me.lblItem.Location = New System.Drawing.Point(8, 156)
        Me.lblItem.Name = "lblItem"
        Me.lblItem.Text = "インポート項目"
        '
        'lvwItem
        '
        Me.lvwItem.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colItemNm})
        Me.lvwItem.FullRowSelect = True
        Me.lvwItem.HideSelection = False
        Me.lvwItem.Location = New System.Drawing.Point(8, 174)
        Me.lvwItem.MultiSelect = False
        Me.lvwItem.Name = "lvwItem"
        Me.lvwItem.ShowItemToolTips = True
        Me.lvwItem.Size = New System.Drawing.Size(300, 296)
        Me.lvwItem.TabIndex = 4
        Me.lvwItem.View = System.Windows.Forms.View.Details
        '
        'colItemNm
        '
        Me.colItemNm.Text = "項目"
        Me.colItemNm.Width = 270
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(318, 220)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(100, 28)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "追加 →"
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(318, 256)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(100, 28)
        Me.btnRemove.TabIndex = 6
        Me.btnRemove.Text = "← 削除"
        '
        'btnUp
        '
        Me.btnUp.Location = New System.Drawing.Point(318, 320)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(100, 28)
        Me.btnUp.TabIndex = 7
        Me.btnUp.Text = "↑ 上へ"
        '
        'btnDown
        '
        Me.btnDown.Location = New System.Drawing.Point(318, 356)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(100, 28)
        Me.btnDown.TabIndex = 8
        Me.btnDown.Text = "↓ 下へ"
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(428, 156)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Text = "ファイルの列（左から順に）"
        '
        'lvwSelect
        '
        Me.lvwSelect.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSelectNo, Me.colSelectNm})
        Me.lvwSelect.FullRowSelect = True
        Me.lvwSelect.HideSelection = False
        Me.lvwSelect.Location = New System.Drawing.Point(428, 174)
        Me.lvwSelect.MultiSelect = False
        Me.lvwSelect.Name = "lvwSelect"
        Me.lvwSelect.Size = New System.Drawing.Size(328, 296)
        Me.lvwSelect.TabIndex = 9
        Me.lvwSelect.View = System.Windows.Forms.View.Details
        '
        'colSelectNo
        '
        Me.colSelectNo.Text = "列"
        Me.colSelectNo.Width = 50
        '
        'colSelectNm
        '
        Me.colSelectNm.Text = "項目"
        Me.colSelectNm.Width = 250
        '
        'btnF5 ... btnF12
        '
        Me.btnF5.Text = "実行"
        Me.btnF6.Text = ""
        Me.btnF7.Text = ""
        Me.btnF8.Text = ""
        Me.btnF9.Text = ""
        Me.btnF10.Text = ""
        Me.btnF11.Text = ""
        '
        'FRM_F01_001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.KeyPreview = True
        Me.Name = "FRM_F01_001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "マスタインポート"
        Me.pnl1.ResumeLayout(False)
        Me.pnl1.PerformLayout()
        Me.grpMaster.ResumeLayout(False)
        Me.grpMaster.PerformLayout()
        CType(Me.numStartLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents grpMaster As System.Windows.Forms.GroupBox
    Friend WithEvents radToksk As System.Windows.Forms.RadioButton
    Friend WithEvents radSirsk As System.Windows.Forms.RadioButton
    Friend WithEvents radHin As System.Windows.Forms.RadioButton
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents lblStartLine As System.Windows.Forms.Label
    Friend WithEvents numStartLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblItem As System.Windows.Forms.Label
    Friend WithEvents lvwItem As System.Windows.Forms.ListView
    Friend WithEvents colItemNm As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lvwSelect As System.Windows.Forms.ListView
    Friend WithEvents colSelectNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSelectNm As System.Windows.Forms.ColumnHeader
End Class

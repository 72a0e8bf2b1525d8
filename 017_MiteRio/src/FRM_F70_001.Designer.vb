<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_F70_001
    Inherits FRM_COM01_001

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTaisyo = New System.Windows.Forms.Label()
        Me.cboTaisyo = New System.Windows.Forms.ComboBox()
        Me.lblChg = New System.Windows.Forms.Label()
        Me.btnRead = New System.Windows.Forms.Button()
        Me.chkSkip1Line = New System.Windows.Forms.CheckBox()
        Me.dgvChg = New System.Windows.Forms.DataGridView()
        Me.colOldCd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNewCd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblRireki = New System.Windows.Forms.Label()
        Me.dgvRireki = New System.Windows.Forms.DataGridView()
        Me.colDateInpman = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colInfo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNm = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlFoot.SuspendLayout()
        Me.pnlTitle.SuspendLayout()
        Me.pnl1.SuspendLayout()
        CType(Me.dgvChg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvRireki, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ファンクションキー
        '
        Me.btnF5.Text = "実行"
        Me.btnF6.Text = ""
        Me.btnF7.Text = ""
        Me.btnF8.Text = ""
        Me.btnF9.Text = ""
        Me.btnF10.Text = ""
        Me.btnF11.Text = ""
        Me.lblFrmTitle.Text = "コード変更"
        '
        'pnl1：変更対象、変更するコードの一覧（左）、変更履歴（右）
        '
        Me.pnl1.Controls.Add(Me.lblTaisyo)
        Me.pnl1.Controls.Add(Me.cboTaisyo)
        Me.pnl1.Controls.Add(Me.lblChg)
        Me.pnl1.Controls.Add(Me.btnRead)
        Me.pnl1.Controls.Add(Me.chkSkip1Line)
        Me.pnl1.Controls.Add(Me.dgvChg)
        Me.pnl1.Controls.Add(Me.lblRireki)
        Me.pnl1.Controls.Add(Me.dgvRireki)
        '
        'lblTaisyo
        '
        Me.lblTaisyo.AutoSize = True
        Me.lblTaisyo.Location = New System.Drawing.Point(8, 12)
        Me.lblTaisyo.Name = "lblTaisyo"
        Me.lblTaisyo.Text = "変更対象"
        '
        'cboTaisyo
        '
        Me.cboTaisyo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTaisyo.Location = New System.Drawing.Point(80, 8)
        Me.cboTaisyo.MaxDropDownItems = 27
        Me.cboTaisyo.Name = "cboTaisyo"
        Me.cboTaisyo.Size = New System.Drawing.Size(200, 20)
        Me.cboTaisyo.TabIndex = 0
        '
        'lblChg
        '
        Me.lblChg.AutoSize = True
        Me.lblChg.Location = New System.Drawing.Point(8, 48)
        Me.lblChg.Name = "lblChg"
        Me.lblChg.Text = "変更するコード"
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(120, 42)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(100, 24)
        Me.btnRead.TabIndex = 1
        Me.btnRead.Text = "ファイル読込"
        '
        'chkSkip1Line
        '
        Me.chkSkip1Line.AutoSize = True
        Me.chkSkip1Line.Location = New System.Drawing.Point(228, 46)
        Me.chkSkip1Line.Name = "chkSkip1Line"
        Me.chkSkip1Line.TabIndex = 2
        Me.chkSkip1Line.Text = "1行目を読まない"
        '
        'dgvChg：旧コード・新コード（行を追加して入力、またはファイルから）
        '
        Me.dgvChg.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.dgvChg.AllowUserToAddRows = True
        Me.dgvChg.AllowUserToDeleteRows = True
        Me.dgvChg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOldCd, Me.colNewCd})
        Me.dgvChg.Location = New System.Drawing.Point(8, 72)
        Me.dgvChg.Name = "dgvChg"
        Me.dgvChg.RowHeadersWidth = 30
        Me.dgvChg.Size = New System.Drawing.Size(340, 396)
        Me.dgvChg.TabIndex = 3
        '
        'colOldCd
        '
        Me.colOldCd.HeaderText = "旧コード"
        Me.colOldCd.Name = "colOldCd"
        Me.colOldCd.Width = 150
        '
        'colNewCd
        '
        Me.colNewCd.HeaderText = "新コード"
        Me.colNewCd.Name = "colNewCd"
        Me.colNewCd.Width = 150
        '
        'lblRireki
        '
        Me.lblRireki.AutoSize = True
        Me.lblRireki.Location = New System.Drawing.Point(360, 48)
        Me.lblRireki.Name = "lblRireki"
        Me.lblRireki.Text = "変更履歴"
        '
        'dgvRireki：選んだ対象の変更履歴（新しい順）
        '
        Me.dgvRireki.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvRireki.AllowUserToAddRows = False
        Me.dgvRireki.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvRireki.AllowUserToDeleteRows = False
        Me.dgvRireki.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDateInpman, Me.colInfo, Me.colNm})
        Me.dgvRireki.Location = New System.Drawing.Point(360, 72)
        Me.dgvRireki.Name = "dgvRireki"
        Me.dgvRireki.ReadOnly = True
        Me.dgvRireki.RowHeadersVisible = False
        Me.dgvRireki.Size = New System.Drawing.Size(400, 396)
        Me.dgvRireki.TabIndex = 4
        '
        'colDateInpman
        '
        Me.colDateInpman.HeaderText = "処理日時　担当者"
        Me.colDateInpman.Name = "colDateInpman"
        Me.colDateInpman.FillWeight = 35
        '
        'colInfo
        '
        Me.colInfo.HeaderText = "内容"
        Me.colInfo.Name = "colInfo"
        Me.colInfo.FillWeight = 45
        '
        'colNm
        '
        Me.colNm.HeaderText = "名称"
        Me.colNm.Name = "colNm"
        Me.colNm.FillWeight = 20
        '
        'FRM_F70_001
        '
        Me.Name = "FRM_F70_001"
        Me.Text = "コード変更"
        Me.pnlFoot.ResumeLayout(False)
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlTitle.PerformLayout()
        Me.pnl1.ResumeLayout(False)
        Me.pnl1.PerformLayout()
        CType(Me.dgvChg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvRireki, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblTaisyo As System.Windows.Forms.Label
    Friend WithEvents cboTaisyo As System.Windows.Forms.ComboBox
    Friend WithEvents lblChg As System.Windows.Forms.Label
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents chkSkip1Line As System.Windows.Forms.CheckBox
    Friend WithEvents dgvChg As System.Windows.Forms.DataGridView
    Friend WithEvents colOldCd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNewCd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblRireki As System.Windows.Forms.Label
    Friend WithEvents dgvRireki As System.Windows.Forms.DataGridView
    Friend WithEvents colDateInpman As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colInfo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNm As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

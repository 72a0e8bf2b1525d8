<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_COM_Meisai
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
        Me.components = New System.ComponentModel.Container()
        Me.pnlJoken = New System.Windows.Forms.Panel()
        Me.lblJoken = New System.Windows.Forms.Label()
        Me.cboJoken = New MiteRio.Ctl_GcColorCombo(Me.components)
        Me.lblLayout = New System.Windows.Forms.Label()
        Me.lblDenYmd = New System.Windows.Forms.Label()
        Me.txtDenYmdFr = New MiteRio.Ctl_GcColorDate(Me.components)
        Me.lblKara = New System.Windows.Forms.Label()
        Me.txtDenYmdTo = New MiteRio.Ctl_GcColorDate(Me.components)
        Me.lblKey = New System.Windows.Forms.Label()
        Me.cboKey1 = New MiteRio.Ctl_GcColorCombo(Me.components)
        Me.cboKey2 = New MiteRio.Ctl_GcColorCombo(Me.components)
        Me.cboKey3 = New MiteRio.Ctl_GcColorCombo(Me.components)
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lblJokenNm = New System.Windows.Forms.Label()
        Me.txtJokenNm = New System.Windows.Forms.TextBox()
        Me.btnJokenSave = New System.Windows.Forms.Button()
        Me.btnJokenDel = New System.Windows.Forms.Button()
        Me.chkPreview = New MiteRio.Ctl_ColorCheck()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabList = New System.Windows.Forms.TabPage()
        Me.tabJoken = New System.Windows.Forms.TabPage()
        Me.spdMain = New FarPoint.Win.Spread.FpSpread()
        Me.spdMain_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.spdJoken = New FarPoint.Win.Spread.FpSpread()
        Me.spdJoken_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.XlsxReport1 = New AdvanceSoftware.VBReport8.CellReport(Me.components)
        Me.pnlFoot.SuspendLayout()
        Me.pnlTitle.SuspendLayout()
        Me.pnl1.SuspendLayout()
        Me.pnlJoken.SuspendLayout()
        Me.tabMain.SuspendLayout()
        CType(Me.spdMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spdJoken, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ファンクションキー
        '
        Me.btnF5.Text = ""
        Me.btnF6.Text = ""
        Me.btnF7.Text = ""
        Me.btnF8.Text = ""
        Me.btnF9.Text = "データ出力"
        Me.btnF10.Text = "印刷"
        Me.btnF11.Text = "エクセル"
        '
        'pnl1：条件（上）と、一覧・抽出条件のタブ
        '
        Me.pnl1.Controls.Add(Me.tabMain)
        Me.pnl1.Controls.Add(Me.pnlJoken)
        Me.pnl1.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'pnlJoken：帳票、伝票日付、並べ替え、検索、条件名と保存・削除、プレビュー
        '
        Me.pnlJoken.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblJoken, Me.cboJoken, Me.lblLayout,
            Me.lblDenYmd, Me.txtDenYmdFr, Me.lblKara, Me.txtDenYmdTo, Me.lblKey, Me.cboKey1, Me.cboKey2, Me.cboKey3, Me.btnSearch,
            Me.lblJokenNm, Me.txtJokenNm, Me.btnJokenSave, Me.btnJokenDel, Me.chkPreview})
        Me.pnlJoken.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlJoken.Name = "pnlJoken"
        Me.pnlJoken.Size = New System.Drawing.Size(1000, 90)
        InitLabel(Me.lblJoken, "lblJoken", "帳票", 8, 6, 80)
        InitCombo(Me.cboJoken, "cboJoken", 90, 6, 300, 0)
        Me.lblLayout.AutoSize = True
        Me.lblLayout.Location = New System.Drawing.Point(400, 9)
        Me.lblLayout.Name = "lblLayout"
        InitLabel(Me.lblDenYmd, "lblDenYmd", "伝票日付", 8, 33, 80)
        InitDate(Me.txtDenYmdFr, "txtDenYmdFr", 90, 33, 1)
        Me.lblKara.AutoSize = True
        Me.lblKara.Location = New System.Drawing.Point(196, 36)
        Me.lblKara.Name = "lblKara"
        Me.lblKara.Text = "～"
        InitDate(Me.txtDenYmdTo, "txtDenYmdTo", 218, 33, 2)
        InitLabel(Me.lblKey, "lblKey", "並べ替え", 340, 33, 80)
        InitCombo(Me.cboKey1, "cboKey1", 422, 33, 130, 3)
        InitCombo(Me.cboKey2, "cboKey2", 556, 33, 130, 4)
        InitCombo(Me.cboKey3, "cboKey3", 690, 33, 130, 5)
        Me.btnSearch.Location = New System.Drawing.Point(840, 30)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(100, 26)
        Me.btnSearch.TabIndex = 6
        Me.btnSearch.Text = "検索(F1)"
        Me.btnSearch.UseVisualStyleBackColor = True
        InitLabel(Me.lblJokenNm, "lblJokenNm", "条件名", 8, 61, 80)
        Me.txtJokenNm.Location = New System.Drawing.Point(90, 60)
        Me.txtJokenNm.MaxLength = 40
        Me.txtJokenNm.Name = "txtJokenNm"
        Me.txtJokenNm.Size = New System.Drawing.Size(300, 21)
        Me.txtJokenNm.TabIndex = 7
        Me.btnJokenSave.Location = New System.Drawing.Point(400, 58)
        Me.btnJokenSave.Name = "btnJokenSave"
        Me.btnJokenSave.Size = New System.Drawing.Size(90, 26)
        Me.btnJokenSave.TabIndex = 8
        Me.btnJokenSave.Text = "条件保存"
        Me.btnJokenSave.UseVisualStyleBackColor = True
        Me.btnJokenDel.Location = New System.Drawing.Point(494, 58)
        Me.btnJokenDel.Name = "btnJokenDel"
        Me.btnJokenDel.Size = New System.Drawing.Size(90, 26)
        Me.btnJokenDel.TabIndex = 9
        Me.btnJokenDel.Text = "条件削除"
        Me.btnJokenDel.UseVisualStyleBackColor = True
        Me.chkPreview.AutoSize = True
        Me.chkPreview.Location = New System.Drawing.Point(840, 62)
        Me.chkPreview.Name = "chkPreview"
        Me.chkPreview.TabIndex = 10
        Me.chkPreview.Text = "プレビュー"
        '
        'tabMain：一覧（spdMain）、抽出条件（spdJoken）
        '
        Me.tabMain.Controls.Add(Me.tabList)
        Me.tabMain.Controls.Add(Me.tabJoken)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Name = "tabMain"
        Me.tabMain.TabIndex = 11
        Me.tabList.Controls.Add(Me.spdMain)
        Me.tabList.Name = "tabList"
        Me.tabList.Text = "一覧"
        Me.tabJoken.Controls.Add(Me.spdJoken)
        Me.tabJoken.Name = "tabJoken"
        Me.tabJoken.Text = "抽出条件"
        Me.spdMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdMain.Name = "spdMain"
        Me.spdMain.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdMain_Sheet1})
        Me.spdMain_Sheet1.SheetName = "一覧"
        Me.spdMain_Sheet1.RowCount = 0
        Me.spdMain_Sheet1.ColumnCount = 0
        Me.spdMain_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me.spdJoken.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdJoken.Name = "spdJoken"
        Me.spdJoken.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdJoken_Sheet1})
        Me.spdJoken_Sheet1.SheetName = "抽出条件"
        Me.spdJoken_Sheet1.RowHeader.Visible = False
        Me.spdJoken_Sheet1.ColumnCount = 3
        Me.spdJoken_Sheet1.Columns.Get(0).Label = "項目"
        Me.spdJoken_Sheet1.Columns.Get(0).Width = 260.0!
        Me.spdJoken_Sheet1.Columns.Get(0).Locked = True
        Me.spdJoken_Sheet1.Columns.Get(1).Label = "条件（日付は年月日8桁）"
        Me.spdJoken_Sheet1.Columns.Get(1).Width = 220.0!
        Me.spdJoken_Sheet1.Columns.Get(2).Label = "～（範囲の終わり）"
        Me.spdJoken_Sheet1.Columns.Get(2).Width = 220.0!
        '
        'FRM_COM_Meisai
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1000, 640)
        Me.Name = "FRM_COM_Meisai"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlFoot.ResumeLayout(False)
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlTitle.PerformLayout()
        Me.pnlJoken.ResumeLayout(False)
        Me.pnlJoken.PerformLayout()
        Me.tabMain.ResumeLayout(False)
        Me.pnl1.ResumeLayout(False)
        CType(Me.spdMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spdJoken, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Private Shared Sub InitLabel(ByVal lbl As System.Windows.Forms.Label, ByVal nm As String, ByVal txt As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer)
        lbl.BackColor = System.Drawing.Color.FromArgb(153, 221, 187)
        lbl.Location = New System.Drawing.Point(x, y)
        lbl.Name = nm
        lbl.Size = New System.Drawing.Size(w, 21)
        lbl.Text = txt
        lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    End Sub

    Private Shared Sub InitCombo(ByVal cbo As Ctl_GcColorCombo, ByVal nm As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal tabIdx As Integer)
        cbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cbo.ListHeaderPane.Visible = False
        cbo.Location = New System.Drawing.Point(x, y)
        cbo.Name = nm
        cbo.Size = New System.Drawing.Size(w, 21)
        cbo.TabIndex = tabIdx
    End Sub

    Private Shared Sub InitDate(ByVal txt As Ctl_GcColorDate, ByVal nm As String, ByVal x As Integer, ByVal y As Integer, ByVal tabIdx As Integer)
        txt.Location = New System.Drawing.Point(x, y)
        txt.Name = nm
        txt.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Clear
        txt.Size = New System.Drawing.Size(100, 21)
        txt.TabIndex = tabIdx
    End Sub

    Protected Friend WithEvents pnlJoken As System.Windows.Forms.Panel
    Protected Friend WithEvents lblJoken As System.Windows.Forms.Label
    Protected Friend WithEvents cboJoken As Ctl_GcColorCombo
    Protected Friend WithEvents lblLayout As System.Windows.Forms.Label
    Protected Friend WithEvents lblDenYmd As System.Windows.Forms.Label
    Protected Friend WithEvents txtDenYmdFr As Ctl_GcColorDate
    Protected Friend WithEvents lblKara As System.Windows.Forms.Label
    Protected Friend WithEvents txtDenYmdTo As Ctl_GcColorDate
    Protected Friend WithEvents lblKey As System.Windows.Forms.Label
    Protected Friend WithEvents cboKey1 As Ctl_GcColorCombo
    Protected Friend WithEvents cboKey2 As Ctl_GcColorCombo
    Protected Friend WithEvents cboKey3 As Ctl_GcColorCombo
    Protected Friend WithEvents btnSearch As System.Windows.Forms.Button
    Protected Friend WithEvents lblJokenNm As System.Windows.Forms.Label
    Protected Friend WithEvents txtJokenNm As System.Windows.Forms.TextBox
    Protected Friend WithEvents btnJokenSave As System.Windows.Forms.Button
    Protected Friend WithEvents btnJokenDel As System.Windows.Forms.Button
    Protected Friend WithEvents chkPreview As Ctl_ColorCheck
    Protected Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Protected Friend WithEvents tabList As System.Windows.Forms.TabPage
    Protected Friend WithEvents tabJoken As System.Windows.Forms.TabPage
    Protected Friend WithEvents spdMain As FarPoint.Win.Spread.FpSpread
    Protected Friend WithEvents spdMain_Sheet1 As FarPoint.Win.Spread.SheetView
    Protected Friend WithEvents spdJoken As FarPoint.Win.Spread.FpSpread
    Protected Friend WithEvents spdJoken_Sheet1 As FarPoint.Win.Spread.SheetView
    Protected Friend WithEvents XlsxReport1 As AdvanceSoftware.VBReport8.CellReport
End Class

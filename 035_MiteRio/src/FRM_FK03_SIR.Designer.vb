<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_FK03_SIR
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_FK03_SIR))
        Dim TitleColor As System.Drawing.Color = System.Drawing.Color.FromArgb(153, 221, 187)
        Dim ButtonColor As System.Drawing.Color = System.Drawing.Color.FromArgb(51, 153, 153)
        Dim CellTypeChgYmd As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Me.pnlFoot = New System.Windows.Forms.Panel
        Me.btnAll = New System.Windows.Forms.Button
        Me.btnNone = New System.Windows.Forms.Button
        Me.btnSelect = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnl1 = New System.Windows.Forms.Panel
        Me.grpKekka = New System.Windows.Forms.GroupBox
        Me.spd1 = New FarPoint.Win.Spread.FpSpread
        Me.spd1_Main = New FarPoint.Win.Spread.SheetView
        Me.btnSyousai = New System.Windows.Forms.Button
        Me.grpJoken2 = New System.Windows.Forms.GroupBox
        Me.pnlJoken2 = New System.Windows.Forms.Panel
        Me.pnlJoken2Line_3 = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtKenmei_Like = New Ctl_GcColorText(Me.components)
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtHinCd = New Ctl_GcCdBox(Me.components)
        Me.lblHinRm = New System.Windows.Forms.Label
        Me.pnlJoken2Line_2 = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtTanCd = New Ctl_GcCdBox(Me.components)
        Me.lblTanRm = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtInpmanCd = New Ctl_GcCdBox(Me.components)
        Me.lblInpmanRm = New System.Windows.Forms.Label
        Me.pnlJoken2Line_1 = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.cboJigyou = New Ctl_GcColorCombo(Me.components)
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtBukaCd = New Ctl_GcCdBox(Me.components)
        Me.lblBukaRm = New System.Windows.Forms.Label
        Me.grpJoken1 = New System.Windows.Forms.GroupBox
        Me.pnlJoken1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDenYmd_Fr = New Ctl_GcColorDate(Me.components)
        Me.lblKara = New System.Windows.Forms.Label
        Me.txtDenYmd_To = New Ctl_GcColorDate(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDenNo_Fr = New Ctl_GcColorText(Me.components)
        Me.lblKara2 = New System.Windows.Forms.Label
        Me.txtDenNo_To = New Ctl_GcColorText(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtSirskCd = New Ctl_GcCdBox(Me.components)
        Me.lblSirskRm = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtLastChgYmd_Fr = New Ctl_GcColorDate(Me.components)
        Me.lblIkou = New System.Windows.Forms.Label
        Me.lblLogData_Title = New System.Windows.Forms.Label
        Me.pnlLogData = New System.Windows.Forms.Panel
        Me.radLogData_Include = New Ctl_ColorRadio
        Me.radLogData_Declude = New Ctl_ColorRadio
        Me.Label5 = New System.Windows.Forms.Label
        Me.pnlKeijoFl = New System.Windows.Forms.Panel
        Me.radKeijoFl_Mi = New Ctl_ColorRadio
        Me.radKeijoFl_Sumi = New Ctl_ColorRadio
        Me.radKeijoFl_Any = New Ctl_ColorRadio
        Me.Label13 = New System.Windows.Forms.Label
        Me.pnlSirDenType = New System.Windows.Forms.Panel
        Me.chkSirDenType_Normal = New Ctl_ColorCheck
        Me.chkSirDenType_ImportCost = New Ctl_ColorCheck
        Me.chkHaifuZumiJogai = New Ctl_ColorCheck
        Me.btnSearch = New System.Windows.Forms.Button
        Me.pnlSortField = New System.Windows.Forms.Panel
        Me.radSortField_DenYmd = New Ctl_ColorRadio
        Me.radSortField_DenNo = New Ctl_ColorRadio
        Me.radSortField_ChgYmd = New Ctl_ColorRadio
        Me.pnlSortOrder = New System.Windows.Forms.Panel
        Me.radSortOrder_Desc = New Ctl_ColorRadio
        Me.radSortOrder_Asc = New Ctl_ColorRadio
        Me.lblSrsrchTop = New System.Windows.Forms.Label
        Me.btnJokenInit = New System.Windows.Forms.Button
        Me.GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(Me.components)
        Me.pnlFoot.SuspendLayout()
        Me.pnl1.SuspendLayout()
        Me.grpKekka.SuspendLayout()
        CType(Me.spd1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spd1_Main, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpJoken2.SuspendLayout()
        Me.pnlJoken2.SuspendLayout()
        Me.grpJoken1.SuspendLayout()
        Me.pnlJoken1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFoot: 全選択・全解除（複数選択のとき）、選択、キャンセル
        '
        Me.pnlFoot.Controls.Add(Me.btnAll)
        Me.pnlFoot.Controls.Add(Me.btnNone)
        Me.pnlFoot.Controls.Add(Me.btnSelect)
        Me.pnlFoot.Controls.Add(Me.btnCancel)
        Me.pnlFoot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFoot.Location = New System.Drawing.Point(0, 529)
        Me.pnlFoot.Name = "pnlFoot"
        Me.pnlFoot.Size = New System.Drawing.Size(792, 34)
        Me.pnlFoot.TabIndex = 2
        For Each btn As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Me.btnAll, Me.btnNone, Me.btnSelect, Me.btnCancel, Me.btnSearch, Me.btnJokenInit, Me.btnSyousai}
            btn.BackColor = ButtonColor
            btn.ForeColor = System.Drawing.Color.White
            btn.UseVisualStyleBackColor = False
        Next
        Me.btnAll.Location = New System.Drawing.Point(3, 3)
        Me.btnAll.Name = "btnAll"
        Me.btnAll.Size = New System.Drawing.Size(117, 27)
        Me.btnAll.TabIndex = 0
        Me.btnAll.Text = "全選択(Alt+A)"
        Me.btnNone.Location = New System.Drawing.Point(126, 3)
        Me.btnNone.Name = "btnNone"
        Me.btnNone.Size = New System.Drawing.Size(117, 27)
        Me.btnNone.TabIndex = 1
        Me.btnNone.Text = "全解除(Alt+C)"
        Me.btnSelect.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnSelect.Location = New System.Drawing.Point(549, 3)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(117, 27)
        Me.btnSelect.TabIndex = 2
        Me.btnSelect.Text = "選択(F5)"
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnCancel.Location = New System.Drawing.Point(672, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(117, 27)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "ｷｬﾝｾﾙ(Esc)"
        '
        'pnl1: 検索条件、詳細条件、検索結果
        '
        Me.pnl1.Controls.Add(Me.grpKekka)
        Me.pnl1.Controls.Add(Me.btnSyousai)
        Me.pnl1.Controls.Add(Me.grpJoken2)
        Me.pnl1.Controls.Add(Me.grpJoken1)
        Me.pnl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl1.Name = "pnl1"
        Me.pnl1.Size = New System.Drawing.Size(792, 529)
        Me.pnl1.TabIndex = 1
        '
        'grpJoken1
        '
        Me.grpJoken1.Controls.Add(Me.pnlJoken1)
        Me.grpJoken1.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpJoken1.Name = "grpJoken1"
        Me.grpJoken1.Size = New System.Drawing.Size(792, 186)
        Me.grpJoken1.TabIndex = 0
        Me.grpJoken1.TabStop = False
        Me.grpJoken1.Text = "検索条件"
        Me.pnlJoken1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtDenYmd_Fr, Me.lblKara, Me.txtDenYmd_To, Me.Label2, Me.txtDenNo_Fr, Me.lblKara2, Me.txtDenNo_To,
            Me.Label3, Me.txtSirskCd, Me.lblSirskRm, Me.Label4, Me.txtLastChgYmd_Fr, Me.lblIkou, Me.lblLogData_Title, Me.pnlLogData, Me.Label5, Me.pnlKeijoFl, Me.Label13, Me.pnlSirDenType, Me.chkHaifuZumiJogai,
            Me.btnSearch, Me.pnlSortField, Me.pnlSortOrder, Me.lblSrsrchTop, Me.btnJokenInit})
        Me.pnlJoken1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlJoken1.Name = "pnlJoken1"
        Me.pnlJoken1.Location = New System.Drawing.Point(3, 16)
        Me.pnlJoken1.Size = New System.Drawing.Size(786, 167)
        Me.pnlJoken1.TabIndex = 0
        TitleLabel(Me.Label1, "伝票日付", 6, 4, TitleColor)
        DateBox(Me.txtDenYmd_Fr, "txtDenYmd_Fr", 86, 4, 1)
        Me.lblKara.AutoSize = True
        Me.lblKara.Location = New System.Drawing.Point(185, 7)
        Me.lblKara.Name = "lblKara"
        Me.lblKara.Text = "～"
        DateBox(Me.txtDenYmd_To, "txtDenYmd_To", 206, 4, 2)
        TitleLabel(Me.Label2, "伝票No", 6, 28, TitleColor)
        NoBox(Me.txtDenNo_Fr, "txtDenNo_Fr", 86, 28, 3)
        Me.lblKara2.AutoSize = True
        Me.lblKara2.Location = New System.Drawing.Point(185, 31)
        Me.lblKara2.Name = "lblKara2"
        Me.lblKara2.Text = "～"
        NoBox(Me.txtDenNo_To, "txtDenNo_To", 206, 28, 3)
        TitleLabel(Me.Label3, "仕入先", 6, 52, TitleColor)
        CdBox(Me.txtSirskCd, "txtSirskCd", Ctl_GcCdBox.CdBoxMstType.Sirsk, Me.lblSirskRm, 86, 52, 70, 4)
        RmLabel(Me.lblSirskRm, "lblSirskRm", 160, 52, 200)
        TitleLabel(Me.Label4, "最終更新日", 6, 76, TitleColor)
        DateBox(Me.txtLastChgYmd_Fr, "txtLastChgYmd_Fr", 86, 76, 5)
        Me.lblIkou.AutoSize = True
        Me.lblIkou.Location = New System.Drawing.Point(185, 79)
        Me.lblIkou.Name = "lblIkou"
        Me.lblIkou.Text = "以降"
        TitleLabel(Me.lblLogData_Title, "削除伝票", 250, 76, TitleColor)
        Me.pnlLogData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLogData.Controls.Add(Me.radLogData_Include)
        Me.pnlLogData.Controls.Add(Me.radLogData_Declude)
        Me.pnlLogData.Location = New System.Drawing.Point(330, 76)
        Me.pnlLogData.Name = "pnlLogData"
        Me.pnlLogData.Size = New System.Drawing.Size(170, 21)
        Me.pnlLogData.TabIndex = 6
        Radio(Me.radLogData_Include, "radLogData_Include", "含める", 4, 0, 76)
        Radio(Me.radLogData_Declude, "radLogData_Declude", "含めない", 84, 1, 82)
        TitleLabel(Me.Label5, "計上状況", 6, 100, TitleColor)
        Me.pnlKeijoFl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlKeijoFl.Controls.Add(Me.radKeijoFl_Mi)
        Me.pnlKeijoFl.Controls.Add(Me.radKeijoFl_Sumi)
        Me.pnlKeijoFl.Controls.Add(Me.radKeijoFl_Any)
        Me.pnlKeijoFl.Location = New System.Drawing.Point(86, 100)
        Me.pnlKeijoFl.Name = "pnlKeijoFl"
        Me.pnlKeijoFl.Size = New System.Drawing.Size(300, 21)
        Me.pnlKeijoFl.TabIndex = 7
        Radio(Me.radKeijoFl_Mi, "radKeijoFl_Mi", "未計上", 4, 0, 106)
        Radio(Me.radKeijoFl_Sumi, "radKeijoFl_Sumi", "計上済", 114, 1, 86)
        Radio(Me.radKeijoFl_Any, "radKeijoFl_Any", "すべて", 204, 2, 86)
        TitleLabel(Me.Label13, "伝票種類", 6, 124, TitleColor)
        Me.pnlSirDenType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSirDenType.Controls.Add(Me.chkSirDenType_Normal)
        Me.pnlSirDenType.Controls.Add(Me.chkSirDenType_ImportCost)
        Me.pnlSirDenType.Location = New System.Drawing.Point(86, 124)
        Me.pnlSirDenType.Name = "pnlSirDenType"
        Me.pnlSirDenType.Size = New System.Drawing.Size(210, 21)
        Me.pnlSirDenType.TabIndex = 8
        Me.chkSirDenType_Normal.Location = New System.Drawing.Point(4, 0)
        Me.chkSirDenType_Normal.Name = "chkSirDenType_Normal"
        Me.chkSirDenType_Normal.Size = New System.Drawing.Size(90, 19)
        Me.chkSirDenType_Normal.TabIndex = 0
        Me.chkSirDenType_Normal.Text = "通常仕入"
        Me.chkSirDenType_ImportCost.Location = New System.Drawing.Point(100, 0)
        Me.chkSirDenType_ImportCost.Name = "chkSirDenType_ImportCost"
        Me.chkSirDenType_ImportCost.Size = New System.Drawing.Size(105, 19)
        Me.chkSirDenType_ImportCost.TabIndex = 1
        Me.chkSirDenType_ImportCost.Text = "輸入諸掛"
        Me.chkHaifuZumiJogai.Location = New System.Drawing.Point(310, 124)
        Me.chkHaifuZumiJogai.Name = "chkHaifuZumiJogai"
        Me.chkHaifuZumiJogai.Size = New System.Drawing.Size(130, 19)
        Me.chkHaifuZumiJogai.TabIndex = 9
        Me.chkHaifuZumiJogai.Text = "配賦済を除く"
        Me.btnSearch.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnSearch.Location = New System.Drawing.Point(648, 2)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(135, 26)
        Me.btnSearch.TabIndex = 10
        Me.btnSearch.Text = "検索(F1)"
        Me.pnlSortField.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.pnlSortField.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSortField.Controls.Add(Me.radSortField_DenYmd)
        Me.pnlSortField.Controls.Add(Me.radSortField_DenNo)
        Me.pnlSortField.Controls.Add(Me.radSortField_ChgYmd)
        Me.pnlSortField.Location = New System.Drawing.Point(578, 32)
        Me.pnlSortField.Name = "pnlSortField"
        Me.pnlSortField.Size = New System.Drawing.Size(205, 42)
        Me.pnlSortField.TabIndex = 8
        Radio(Me.radSortField_DenYmd, "radSortField_DenYmd", "伝票日付・伝票No順", 4, 0, 190)
        Radio(Me.radSortField_DenNo, "radSortField_DenNo", "伝票No順", 4, 1, 90)
        Me.radSortField_DenNo.Top = 20
        Radio(Me.radSortField_ChgYmd, "radSortField_ChgYmd", "更新日付順", 96, 2, 104)
        Me.radSortField_ChgYmd.Top = 20
        Me.pnlSortOrder.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.pnlSortOrder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSortOrder.Controls.Add(Me.radSortOrder_Desc)
        Me.pnlSortOrder.Controls.Add(Me.radSortOrder_Asc)
        Me.pnlSortOrder.Location = New System.Drawing.Point(578, 76)
        Me.pnlSortOrder.Name = "pnlSortOrder"
        Me.pnlSortOrder.Size = New System.Drawing.Size(205, 21)
        Me.pnlSortOrder.TabIndex = 9
        Radio(Me.radSortOrder_Desc, "radSortOrder_Desc", "降順", 4, 0, 90)
        Radio(Me.radSortOrder_Asc, "radSortOrder_Asc", "昇順", 96, 1, 90)
        Me.lblSrsrchTop.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.lblSrsrchTop.Location = New System.Drawing.Point(578, 99)
        Me.lblSrsrchTop.Name = "lblSrsrchTop"
        Me.lblSrsrchTop.Size = New System.Drawing.Size(205, 16)
        Me.btnJokenInit.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnJokenInit.Location = New System.Drawing.Point(648, 119)
        Me.btnJokenInit.Name = "btnJokenInit"
        Me.btnJokenInit.Size = New System.Drawing.Size(135, 22)
        Me.btnJokenInit.TabIndex = 11
        Me.btnJokenInit.Text = "条件初期化(&I)"
        '
        'btnSyousai: 詳細条件の表示・非表示
        '
        Me.btnSyousai.Location = New System.Drawing.Point(80, 184)
        Me.btnSyousai.Name = "btnSyousai"
        Me.btnSyousai.Size = New System.Drawing.Size(61, 22)
        Me.btnSyousai.TabIndex = 2
        Me.btnSyousai.Text = "＋(F8)"
        '
        'grpJoken2: 詳細条件
        '
        Me.grpJoken2.Controls.Add(Me.pnlJoken2)
        Me.grpJoken2.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpJoken2.Location = New System.Drawing.Point(0, 186)
        Me.grpJoken2.Name = "grpJoken2"
        Me.grpJoken2.Size = New System.Drawing.Size(792, 96)
        Me.grpJoken2.TabIndex = 3
        Me.grpJoken2.TabStop = False
        Me.grpJoken2.Text = "詳細条件"
        Me.pnlJoken2.Controls.Add(Me.pnlJoken2Line_3)
        Me.pnlJoken2.Controls.Add(Me.pnlJoken2Line_2)
        Me.pnlJoken2.Controls.Add(Me.pnlJoken2Line_1)
        Me.pnlJoken2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlJoken2.Name = "pnlJoken2"
        Me.pnlJoken2.Location = New System.Drawing.Point(3, 16)
        Me.pnlJoken2.Size = New System.Drawing.Size(786, 77)
        Me.pnlJoken2.TabIndex = 0
        JokenLine(Me.pnlJoken2Line_1, "pnlJoken2Line_1", 0, New System.Windows.Forms.Control() {Me.Label6, Me.cboJigyou, Me.Label7, Me.txtBukaCd, Me.lblBukaRm})
        JokenLine(Me.pnlJoken2Line_2, "pnlJoken2Line_2", 1, New System.Windows.Forms.Control() {Me.Label8, Me.txtTanCd, Me.lblTanRm, Me.Label9, Me.txtInpmanCd, Me.lblInpmanRm})
        JokenLine(Me.pnlJoken2Line_3, "pnlJoken2Line_3", 2, New System.Windows.Forms.Control() {Me.Label10, Me.txtKenmei_Like, Me.Label11, Me.Label12, Me.txtHinCd, Me.lblHinRm})
        TitleLabel(Me.Label6, "事業所", 6, 1, TitleColor)
        Me.cboJigyou.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboJigyou.Location = New System.Drawing.Point(86, 1)
        Me.cboJigyou.Name = "cboJigyou"
        Me.cboJigyou.Size = New System.Drawing.Size(150, 19)
        Me.cboJigyou.TabIndex = 1
        TitleLabel(Me.Label7, "部課", 300, 1, TitleColor)
        CdBox(Me.txtBukaCd, "txtBukaCd", Ctl_GcCdBox.CdBoxMstType.Buka, Me.lblBukaRm, 380, 1, 54, 2)
        RmLabel(Me.lblBukaRm, "lblBukaRm", 438, 1, 150)
        TitleLabel(Me.Label8, "担当者", 6, 1, TitleColor)
        CdBox(Me.txtTanCd, "txtTanCd", Ctl_GcCdBox.CdBoxMstType.Tanto, Me.lblTanRm, 86, 1, 54, 1)
        RmLabel(Me.lblTanRm, "lblTanRm", 144, 1, 150)
        TitleLabel(Me.Label9, "入力者", 300, 1, TitleColor)
        CdBox(Me.txtInpmanCd, "txtInpmanCd", Ctl_GcCdBox.CdBoxMstType.Tanto, Me.lblInpmanRm, 380, 1, 54, 2)
        RmLabel(Me.lblInpmanRm, "lblInpmanRm", 438, 1, 150)
        TitleLabel(Me.Label10, "件名", 6, 1, TitleColor)
        Me.txtKenmei_Like.Location = New System.Drawing.Point(86, 1)
        Me.txtKenmei_Like.MaxLength = 60
        Me.txtKenmei_Like.Name = "txtKenmei_Like"
        Me.txtKenmei_Like.Size = New System.Drawing.Size(160, 19)
        Me.txtKenmei_Like.TabIndex = 1
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(250, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "を含む"
        TitleLabel(Me.Label12, "商品", 300, 1, TitleColor)
        CdBox(Me.txtHinCd, "txtHinCd", Ctl_GcCdBox.CdBoxMstType.Hin, Me.lblHinRm, 380, 1, 110, 2)
        RmLabel(Me.lblHinRm, "lblHinRm", 494, 1, 200)
        '
        'grpKekka: 検索結果
        '
        Me.grpKekka.Controls.Add(Me.spd1)
        Me.grpKekka.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpKekka.Name = "grpKekka"
        Me.grpKekka.Location = New System.Drawing.Point(0, 282)
        Me.grpKekka.Size = New System.Drawing.Size(792, 247)
        Me.grpKekka.TabIndex = 4
        Me.grpKekka.TabStop = False
        Me.grpKekka.Text = "検索結果"
        Me.spd1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spd1.Name = "spd1"
        Me.spd1.Location = New System.Drawing.Point(3, 16)
        Me.spd1.Size = New System.Drawing.Size(786, 228)
        Me.spd1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spd1_Main})
        Me.spd1.TabIndex = 0
        Me.spd1_Main.SheetName = "Main"
        Me.spd1_Main.ColumnCount = 9
        Me.spd1_Main.RowCount = 0
        Me.spd1_Main.ColumnHeader.DefaultStyle.BackColor = TitleColor
        Me.spd1_Main.RowHeader.DefaultStyle.BackColor = TitleColor
        Me.spd1_Main.Rows.Default.Height = 20
        Me.spd1_Main.FrozenColumnCount = 2
        SpdColumn(0, "削除", 45, FarPoint.Win.Spread.CellHorizontalAlignment.Center)
        SpdColumn(1, "伝票No", 80, FarPoint.Win.Spread.CellHorizontalAlignment.Right)
        SpdColumn(2, "伝票日付", 90, FarPoint.Win.Spread.CellHorizontalAlignment.Center)
        SpdColumn(3, "仕入先ｺｰﾄﾞ", 90, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        SpdColumn(4, "仕入先名", 180, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        SpdColumn(5, "件名", 160, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        SpdColumn(6, "担当者略名", 85, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        SpdColumn(7, "入力者略名", 85, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        SpdColumn(8, "最終更新日時", 140, FarPoint.Win.Spread.CellHorizontalAlignment.Center)
        CellTypeChgYmd.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        CellTypeChgYmd.UserDefinedFormat = "yyyy/MM/dd HH:mm:ss"
        Me.spd1_Main.Columns.Get(8).CellType = CellTypeChgYmd
        '
        'FRM_FK03_SIR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(240, 245, 240)
        Me.ClientSize = New System.Drawing.Size(792, 563)
        Me.Controls.Add(Me.pnl1)
        Me.Controls.Add(Me.pnlFoot)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 490)
        Me.Name = "FRM_FK03_SIR"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = C_GAMEN_NAME
        Me.pnlFoot.ResumeLayout(False)
        Me.pnl1.ResumeLayout(False)
        Me.grpKekka.ResumeLayout(False)
        CType(Me.spd1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spd1_Main, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpJoken2.ResumeLayout(False)
        Me.pnlJoken2.ResumeLayout(False)
        Me.grpJoken1.ResumeLayout(False)
        Me.pnlJoken1.ResumeLayout(False)
        Me.pnlJoken1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private Shared Sub TitleLabel(ByVal PI_Lbl As System.Windows.Forms.Label, ByVal PI_Text As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Back As System.Drawing.Color)
        PI_Lbl.BackColor = PI_Back
        PI_Lbl.Location = New System.Drawing.Point(PI_X, PI_Y)
        PI_Lbl.Size = New System.Drawing.Size(80, 19)
        PI_Lbl.Text = PI_Text
        PI_Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    End Sub

    Private Shared Sub RmLabel(ByVal PI_Lbl As System.Windows.Forms.Label, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer)
        PI_Lbl.Location = New System.Drawing.Point(PI_X, PI_Y)
        PI_Lbl.Name = PI_Name
        PI_Lbl.Size = New System.Drawing.Size(PI_W, 19)
        PI_Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    End Sub

    Private Shared Sub DateBox(ByVal PI_Ctl As Ctl_GcColorDate, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Tab As Integer)
        PI_Ctl.Location = New System.Drawing.Point(PI_X, PI_Y)
        PI_Ctl.Name = PI_Name
        PI_Ctl.Size = New System.Drawing.Size(95, 19)
        PI_Ctl.TabIndex = PI_Tab
        PI_Ctl.HighlightText = GrapeCity.Win.Editors.HighlightText.All
        PI_Ctl.ImeMode = System.Windows.Forms.ImeMode.Disable
        PI_Ctl.orgMinValue = "1901/01/01"
        PI_Ctl.orgMaxValue = "2999/12/31"
        PI_Ctl.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.SelectResetText
    End Sub

    Private Shared Sub NoBox(ByVal PI_Ctl As Ctl_GcColorText, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Tab As Integer)
        PI_Ctl.Format = "9"
        PI_Ctl.ImeMode = System.Windows.Forms.ImeMode.Disable
        PI_Ctl.Location = New System.Drawing.Point(PI_X, PI_Y)
        PI_Ctl.MaxLength = 9
        PI_Ctl.Name = PI_Name
        PI_Ctl.Size = New System.Drawing.Size(95, 19)
        PI_Ctl.TabIndex = PI_Tab
    End Sub

    Private Shared Sub CdBox(ByVal PI_Ctl As Ctl_GcCdBox, ByVal PI_Name As String, ByVal PI_Mst As Ctl_GcCdBox.CdBoxMstType, ByVal PI_Rm As System.Windows.Forms.Label,
                             ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer, ByVal PI_Tab As Integer)
        PI_Ctl.Location = New System.Drawing.Point(PI_X, PI_Y)
        PI_Ctl.Name = PI_Name
        PI_Ctl.Size = New System.Drawing.Size(PI_W, 19)
        PI_Ctl.TabIndex = PI_Tab
        PI_Ctl.ImeMode = System.Windows.Forms.ImeMode.Disable
        PI_Ctl.orgTargetMaster = PI_Mst
        PI_Ctl.orgLabelRm = PI_Rm
        PI_Ctl.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        PI_Ctl.orgNeedKeyDownSansyo = True
        PI_Ctl.orgNeedValidCheck = True
        PI_Ctl.orgInvalidCdClear = True
    End Sub

    Private Shared Sub Radio(ByVal PI_Rad As Ctl_ColorRadio, ByVal PI_Name As String, ByVal PI_Text As String, ByVal PI_X As Integer, ByVal PI_Tab As Integer, ByVal PI_W As Integer)
        PI_Rad.Location = New System.Drawing.Point(PI_X, 0)
        PI_Rad.Size = New System.Drawing.Size(PI_W, 19)
        PI_Rad.Name = PI_Name
        PI_Rad.TabIndex = PI_Tab
        PI_Rad.Text = PI_Text
    End Sub

    Private Shared Sub JokenLine(ByVal PI_Pnl As System.Windows.Forms.Panel, ByVal PI_Name As String, ByVal PI_Idx As Integer, ByVal PI_Ctls As System.Windows.Forms.Control())
        PI_Pnl.Controls.AddRange(PI_Ctls)
        PI_Pnl.Dock = System.Windows.Forms.DockStyle.Top
        PI_Pnl.Name = PI_Name
        PI_Pnl.Location = New System.Drawing.Point(0, PI_Idx * 22)
        PI_Pnl.Size = New System.Drawing.Size(786, 22)
        PI_Pnl.TabIndex = PI_Idx
    End Sub

    Private Sub SpdColumn(ByVal PI_Col As Integer, ByVal PI_Label As String, ByVal PI_Width As Integer, ByVal PI_Align As FarPoint.Win.Spread.CellHorizontalAlignment)
        Me.spd1_Main.ColumnHeader.Cells.Get(0, PI_Col).Value = PI_Label
        Me.spd1_Main.Columns.Get(PI_Col).Width = PI_Width
        Me.spd1_Main.Columns.Get(PI_Col).HorizontalAlignment = PI_Align
        Me.spd1_Main.Columns.Get(PI_Col).Locked = True
    End Sub

    Friend WithEvents pnlFoot As System.Windows.Forms.Panel
    Friend WithEvents btnAll As System.Windows.Forms.Button
    Friend WithEvents btnNone As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnl1 As System.Windows.Forms.Panel
    Friend WithEvents grpKekka As System.Windows.Forms.GroupBox
    Friend WithEvents spd1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spd1_Main As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnSyousai As System.Windows.Forms.Button
    Friend WithEvents grpJoken2 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlJoken2 As System.Windows.Forms.Panel
    Friend WithEvents pnlJoken2Line_1 As System.Windows.Forms.Panel
    Friend WithEvents pnlJoken2Line_2 As System.Windows.Forms.Panel
    Friend WithEvents pnlJoken2Line_3 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboJigyou As Ctl_GcColorCombo
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtBukaCd As Ctl_GcCdBox
    Friend WithEvents lblBukaRm As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtTanCd As Ctl_GcCdBox
    Friend WithEvents lblTanRm As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtInpmanCd As Ctl_GcCdBox
    Friend WithEvents lblInpmanRm As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtKenmei_Like As Ctl_GcColorText
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtHinCd As Ctl_GcCdBox
    Friend WithEvents lblHinRm As System.Windows.Forms.Label
    Friend WithEvents grpJoken1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlJoken1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDenYmd_Fr As Ctl_GcColorDate
    Friend WithEvents lblKara As System.Windows.Forms.Label
    Friend WithEvents txtDenYmd_To As Ctl_GcColorDate
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDenNo_Fr As Ctl_GcColorText
    Friend WithEvents lblKara2 As System.Windows.Forms.Label
    Friend WithEvents txtDenNo_To As Ctl_GcColorText
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSirskCd As Ctl_GcCdBox
    Friend WithEvents lblSirskRm As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtLastChgYmd_Fr As Ctl_GcColorDate
    Friend WithEvents lblIkou As System.Windows.Forms.Label
    Friend WithEvents lblLogData_Title As System.Windows.Forms.Label
    Friend WithEvents pnlLogData As System.Windows.Forms.Panel
    Friend WithEvents radLogData_Include As Ctl_ColorRadio
    Friend WithEvents radLogData_Declude As Ctl_ColorRadio
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents pnlKeijoFl As System.Windows.Forms.Panel
    Friend WithEvents radKeijoFl_Mi As Ctl_ColorRadio
    Friend WithEvents radKeijoFl_Sumi As Ctl_ColorRadio
    Friend WithEvents radKeijoFl_Any As Ctl_ColorRadio
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents pnlSirDenType As System.Windows.Forms.Panel
    Friend WithEvents chkSirDenType_Normal As Ctl_ColorCheck
    Friend WithEvents chkSirDenType_ImportCost As Ctl_ColorCheck
    Friend WithEvents chkHaifuZumiJogai As Ctl_ColorCheck
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents pnlSortField As System.Windows.Forms.Panel
    Friend WithEvents radSortField_DenYmd As Ctl_ColorRadio
    Friend WithEvents radSortField_DenNo As Ctl_ColorRadio
    Friend WithEvents radSortField_ChgYmd As Ctl_ColorRadio
    Friend WithEvents pnlSortOrder As System.Windows.Forms.Panel
    Friend WithEvents radSortOrder_Desc As Ctl_ColorRadio
    Friend WithEvents radSortOrder_Asc As Ctl_ColorRadio
    Friend WithEvents lblSrsrchTop As System.Windows.Forms.Label
    Friend WithEvents btnJokenInit As System.Windows.Forms.Button
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
End Class

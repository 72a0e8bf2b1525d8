<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LZ31_001
#Region " Windows フォーム デザイナで生成されたコード "
    Inherits FRM_COM01_001
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (components Is Nothing)) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ListItem1 As GrapeCity.Win.Editors.ListItem = New GrapeCity.Win.Editors.ListItem()
        Dim SubItem1 As GrapeCity.Win.Editors.SubItem = New GrapeCity.Win.Editors.SubItem()
        Dim ListItem2 As GrapeCity.Win.Editors.ListItem = New GrapeCity.Win.Editors.ListItem()
        Dim SubItem2 As GrapeCity.Win.Editors.SubItem = New GrapeCity.Win.Editors.SubItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblBnrNm6 = New System.Windows.Forms.Label()
        Me.lblBnrNm5 = New System.Windows.Forms.Label()
        Me.lblBnrNm4 = New System.Windows.Forms.Label()
        Me.lblBnrNm3 = New System.Windows.Forms.Label()
        Me.lblBnrNm2 = New System.Windows.Forms.Label()
        Me.lblBnrNm1 = New System.Windows.Forms.Label()
        Me.txtBnrCd6 = New Ctl_GcCdBox(Me.components)
        Me.txtBnrCd5 = New Ctl_GcCdBox(Me.components)
        Me.txtBnrCd4 = New Ctl_GcCdBox(Me.components)
        Me.txtBnrCd3 = New Ctl_GcCdBox(Me.components)
        Me.txtBnrCd2 = New Ctl_GcCdBox(Me.components)
        Me.txtBnrCd1 = New Ctl_GcCdBox(Me.components)
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblTikuTitle = New System.Windows.Forms.Label()
        Me.lblSoukoNm = New System.Windows.Forms.Label()
        Me.txtSoukoCd = New Ctl_GcCdBox(Me.components)
        Me.lblTokskRmTo = New System.Windows.Forms.Label()
        Me.lblHinRmFr = New System.Windows.Forms.Label()
        Me.txtHinCdTo = New Ctl_GcCdBox(Me.components)
        Me.txtHinCdFr = New Ctl_GcCdBox(Me.components)
        Me.txtTanaYmd = New Ctl_GcColorDate(Me.components)
        Me.btnSyosai = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.chkPreview = New Ctl_ColorCheck()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboTyohyo = New Ctl_GcColorCombo(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.spdMain = New FarPoint.Win.Spread.FpSpread()
        Me.spdMain_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.XlsxReport1 = New AdvanceSoftware.VBReport8.CellReport(Me.components)
        Me.GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(Me.components)
        Me.pnlFoot.SuspendLayout()
        Me.pnlTitle.SuspendLayout()
        Me.pnl1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.txtBnrCd6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBnrCd5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBnrCd4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBnrCd3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBnrCd2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBnrCd1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSoukoCd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHinCdTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHinCdFr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTanaYmd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTyohyo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spdMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spdMain_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnF5
        '
        Me.btnF5.Text = ""
        '
        'btnF6
        '
        Me.btnF6.Text = ""
        '
        'btnF7
        '
        Me.btnF7.Text = ""
        '
        'btnF11
        '
        Me.btnF11.Text = "エクセル"
        '
        'btnF8
        '
        Me.btnF8.Text = ""
        '
        'btnF10
        '
        Me.btnF10.Text = "印刷"
        '
        'btnF9
        '
        Me.btnF9.Text = ""
        '
        'lblFrmTitle
        '
        Me.lblFrmTitle.Text = "棚卸リスト"
        '
        'pnl1
        '
        Me.pnl1.Controls.Add(Me.spdMain)
        Me.pnl1.Controls.Add(Me.Panel1)
        Me.pnl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl1.Location = New System.Drawing.Point(0, 34)
        Me.pnl1.Size = New System.Drawing.Size(792, 490)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblBnrNm6)
        Me.Panel1.Controls.Add(Me.lblBnrNm5)
        Me.Panel1.Controls.Add(Me.lblBnrNm4)
        Me.Panel1.Controls.Add(Me.lblBnrNm3)
        Me.Panel1.Controls.Add(Me.lblBnrNm2)
        Me.Panel1.Controls.Add(Me.lblBnrNm1)
        Me.Panel1.Controls.Add(Me.txtBnrCd6)
        Me.Panel1.Controls.Add(Me.txtBnrCd5)
        Me.Panel1.Controls.Add(Me.txtBnrCd4)
        Me.Panel1.Controls.Add(Me.txtBnrCd3)
        Me.Panel1.Controls.Add(Me.txtBnrCd2)
        Me.Panel1.Controls.Add(Me.txtBnrCd1)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.lblTikuTitle)
        Me.Panel1.Controls.Add(Me.lblSoukoNm)
        Me.Panel1.Controls.Add(Me.txtSoukoCd)
        Me.Panel1.Controls.Add(Me.lblTokskRmTo)
        Me.Panel1.Controls.Add(Me.lblHinRmFr)
        Me.Panel1.Controls.Add(Me.txtHinCdTo)
        Me.Panel1.Controls.Add(Me.txtHinCdFr)
        Me.Panel1.Controls.Add(Me.txtTanaYmd)
        Me.Panel1.Controls.Add(Me.btnSyosai)
        Me.Panel1.Controls.Add(Me.btnSearch)
        Me.Panel1.Controls.Add(Me.chkPreview)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.cboTyohyo)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(788, 135)
        Me.Panel1.TabIndex = 0
        '
        'lblBnrNm6
        '
        Me.lblBnrNm6.AutoSize = True
        Me.lblBnrNm6.Location = New System.Drawing.Point(596, 66)
        Me.lblBnrNm6.Name = "lblBnrNm6"
        Me.lblBnrNm6.Size = New System.Drawing.Size(147, 13)
        Me.lblBnrNm6.TabIndex = 38
        Me.lblBnrNm6.Text = "商品分類名６７８９０"
        '
        'lblBnrNm5
        '
        Me.lblBnrNm5.AutoSize = True
        Me.lblBnrNm5.Location = New System.Drawing.Point(379, 66)
        Me.lblBnrNm5.Name = "lblBnrNm5"
        Me.lblBnrNm5.Size = New System.Drawing.Size(147, 13)
        Me.lblBnrNm5.TabIndex = 37
        Me.lblBnrNm5.Text = "商品分類名６７８９０"
        '
        'lblBnrNm4
        '
        Me.lblBnrNm4.AutoSize = True
        Me.lblBnrNm4.Location = New System.Drawing.Point(169, 66)
        Me.lblBnrNm4.Name = "lblBnrNm4"
        Me.lblBnrNm4.Size = New System.Drawing.Size(147, 13)
        Me.lblBnrNm4.TabIndex = 36
        Me.lblBnrNm4.Text = "商品分類名６７８９０"
        '
        'lblBnrNm3
        '
        Me.lblBnrNm3.AutoSize = True
        Me.lblBnrNm3.Location = New System.Drawing.Point(596, 47)
        Me.lblBnrNm3.Name = "lblBnrNm3"
        Me.lblBnrNm3.Size = New System.Drawing.Size(147, 13)
        Me.lblBnrNm3.TabIndex = 41
        Me.lblBnrNm3.Text = "商品分類名６７８９０"
        '
        'lblBnrNm2
        '
        Me.lblBnrNm2.AutoSize = True
        Me.lblBnrNm2.Location = New System.Drawing.Point(379, 47)
        Me.lblBnrNm2.Name = "lblBnrNm2"
        Me.lblBnrNm2.Size = New System.Drawing.Size(147, 13)
        Me.lblBnrNm2.TabIndex = 40
        Me.lblBnrNm2.Text = "商品分類名６７８９０"
        '
        'lblBnrNm1
        '
        Me.lblBnrNm1.AutoSize = True
        Me.lblBnrNm1.Location = New System.Drawing.Point(168, 47)
        Me.lblBnrNm1.Name = "lblBnrNm1"
        Me.lblBnrNm1.Size = New System.Drawing.Size(147, 13)
        Me.lblBnrNm1.TabIndex = 39
        Me.lblBnrNm1.Text = "商品分類名６７８９０"
        '
        'txtBnrCd6
        '
        Me.txtBnrCd6.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtBnrCd6.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtBnrCd6.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtBnrCd6.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtBnrCd6.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtBnrCd6.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtBnrCd6.Format = "Aa9#"
        Me.txtBnrCd6.HighlightText = True
        Me.txtBnrCd6.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBnrCd6.Location = New System.Drawing.Point(541, 63)
        Me.txtBnrCd6.MaxLength = 4
        Me.txtBnrCd6.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.[Byte]
        Me.txtBnrCd6.Name = "txtBnrCd6"
        Me.txtBnrCd6.orgInvalidCdClear = True
        Me.txtBnrCd6.orgLabelNm1 = Nothing
        Me.txtBnrCd6.orgLabelNm2 = Nothing
        Me.txtBnrCd6.orgLabelRm = Me.lblBnrNm6
        Me.txtBnrCd6.orgNeedKeyDownSansyo = True
        Me.txtBnrCd6.orgNeedValidCheck = True
        Me.txtBnrCd6.orgNeedZaikoYou = False
        Me.txtBnrCd6.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd6.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr6
        Me.txtBnrCd6.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd6.TabIndex = 8
        Me.txtBnrCd6.Text = "1234"
        '
        'txtBnrCd5
        '
        Me.txtBnrCd5.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtBnrCd5.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtBnrCd5.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtBnrCd5.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtBnrCd5.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtBnrCd5.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtBnrCd5.Format = "Aa9#"
        Me.txtBnrCd5.HighlightText = True
        Me.txtBnrCd5.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBnrCd5.Location = New System.Drawing.Point(322, 63)
        Me.txtBnrCd5.MaxLength = 4
        Me.txtBnrCd5.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.[Byte]
        Me.txtBnrCd5.Name = "txtBnrCd5"
        Me.txtBnrCd5.orgInvalidCdClear = True
        Me.txtBnrCd5.orgLabelNm1 = Nothing
        Me.txtBnrCd5.orgLabelNm2 = Nothing
        Me.txtBnrCd5.orgLabelRm = Me.lblBnrNm5
        Me.txtBnrCd5.orgNeedKeyDownSansyo = True
        Me.txtBnrCd5.orgNeedValidCheck = True
        Me.txtBnrCd5.orgNeedZaikoYou = False
        Me.txtBnrCd5.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd5.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr5
        Me.txtBnrCd5.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd5.TabIndex = 7
        Me.txtBnrCd5.Text = "1234"
        '
        'txtBnrCd4
        '
        Me.txtBnrCd4.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtBnrCd4.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtBnrCd4.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtBnrCd4.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtBnrCd4.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtBnrCd4.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtBnrCd4.Format = "Aa9#"
        Me.txtBnrCd4.HighlightText = True
        Me.txtBnrCd4.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBnrCd4.Location = New System.Drawing.Point(114, 63)
        Me.txtBnrCd4.MaxLength = 4
        Me.txtBnrCd4.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.[Byte]
        Me.txtBnrCd4.Name = "txtBnrCd4"
        Me.txtBnrCd4.orgInvalidCdClear = True
        Me.txtBnrCd4.orgLabelNm1 = Nothing
        Me.txtBnrCd4.orgLabelNm2 = Nothing
        Me.txtBnrCd4.orgLabelRm = Me.lblBnrNm4
        Me.txtBnrCd4.orgNeedKeyDownSansyo = True
        Me.txtBnrCd4.orgNeedValidCheck = True
        Me.txtBnrCd4.orgNeedZaikoYou = False
        Me.txtBnrCd4.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd4.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr4
        Me.txtBnrCd4.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd4.TabIndex = 6
        Me.txtBnrCd4.Text = "1234"
        '
        'txtBnrCd3
        '
        Me.txtBnrCd3.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtBnrCd3.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtBnrCd3.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtBnrCd3.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtBnrCd3.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtBnrCd3.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtBnrCd3.Format = "Aa9#"
        Me.txtBnrCd3.HighlightText = True
        Me.txtBnrCd3.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBnrCd3.Location = New System.Drawing.Point(541, 44)
        Me.txtBnrCd3.MaxLength = 4
        Me.txtBnrCd3.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.[Byte]
        Me.txtBnrCd3.Name = "txtBnrCd3"
        Me.txtBnrCd3.orgInvalidCdClear = True
        Me.txtBnrCd3.orgLabelNm1 = Nothing
        Me.txtBnrCd3.orgLabelNm2 = Nothing
        Me.txtBnrCd3.orgLabelRm = Me.lblBnrNm3
        Me.txtBnrCd3.orgNeedKeyDownSansyo = True
        Me.txtBnrCd3.orgNeedValidCheck = True
        Me.txtBnrCd3.orgNeedZaikoYou = False
        Me.txtBnrCd3.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd3.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr3
        Me.txtBnrCd3.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd3.TabIndex = 5
        Me.txtBnrCd3.Text = "1234"
        '
        'txtBnrCd2
        '
        Me.txtBnrCd2.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtBnrCd2.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtBnrCd2.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtBnrCd2.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtBnrCd2.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtBnrCd2.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtBnrCd2.Format = "Aa9#"
        Me.txtBnrCd2.HighlightText = True
        Me.txtBnrCd2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBnrCd2.Location = New System.Drawing.Point(322, 44)
        Me.txtBnrCd2.MaxLength = 4
        Me.txtBnrCd2.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.[Byte]
        Me.txtBnrCd2.Name = "txtBnrCd2"
        Me.txtBnrCd2.orgInvalidCdClear = True
        Me.txtBnrCd2.orgLabelNm1 = Nothing
        Me.txtBnrCd2.orgLabelNm2 = Nothing
        Me.txtBnrCd2.orgLabelRm = Me.lblBnrNm2
        Me.txtBnrCd2.orgNeedKeyDownSansyo = True
        Me.txtBnrCd2.orgNeedValidCheck = True
        Me.txtBnrCd2.orgNeedZaikoYou = False
        Me.txtBnrCd2.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd2.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr2
        Me.txtBnrCd2.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd2.TabIndex = 4
        Me.txtBnrCd2.Text = "1234"
        '
        'txtBnrCd1
        '
        Me.txtBnrCd1.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtBnrCd1.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtBnrCd1.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtBnrCd1.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtBnrCd1.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtBnrCd1.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtBnrCd1.Format = "Aa9#"
        Me.txtBnrCd1.HighlightText = True
        Me.txtBnrCd1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBnrCd1.Location = New System.Drawing.Point(114, 44)
        Me.txtBnrCd1.MaxLength = 4
        Me.txtBnrCd1.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.[Byte]
        Me.txtBnrCd1.Name = "txtBnrCd1"
        Me.txtBnrCd1.orgInvalidCdClear = True
        Me.txtBnrCd1.orgLabelNm1 = Nothing
        Me.txtBnrCd1.orgLabelNm2 = Nothing
        Me.txtBnrCd1.orgLabelRm = Me.lblBnrNm1
        Me.txtBnrCd1.orgNeedKeyDownSansyo = True
        Me.txtBnrCd1.orgNeedValidCheck = True
        Me.txtBnrCd1.orgNeedZaikoYou = False
        Me.txtBnrCd1.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd1.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr1
        Me.txtBnrCd1.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd1.TabIndex = 3
        Me.txtBnrCd1.Text = "1234"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(37, 44)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 19)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "商品分類"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTikuTitle
        '
        Me.lblTikuTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblTikuTitle.Location = New System.Drawing.Point(246, 22)
        Me.lblTikuTitle.Name = "lblTikuTitle"
        Me.lblTikuTitle.Size = New System.Drawing.Size(77, 19)
        Me.lblTikuTitle.TabIndex = 27
        Me.lblTikuTitle.Text = "倉庫"
        Me.lblTikuTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSoukoNm
        '
        Me.lblSoukoNm.AutoSize = True
        Me.lblSoukoNm.Location = New System.Drawing.Point(380, 24)
        Me.lblSoukoNm.Name = "lblSoukoNm"
        Me.lblSoukoNm.Size = New System.Drawing.Size(63, 13)
        Me.lblSoukoNm.TabIndex = 28
        Me.lblSoukoNm.Text = "倉庫略名"
        '
        'txtSoukoCd
        '
        Me.txtSoukoCd.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtSoukoCd.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtSoukoCd.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtSoukoCd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtSoukoCd.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtSoukoCd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtSoukoCd.Format = "Aa9#"
        Me.txtSoukoCd.HighlightText = True
        Me.txtSoukoCd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSoukoCd.Location = New System.Drawing.Point(322, 22)
        Me.txtSoukoCd.MaxLength = 4
        Me.txtSoukoCd.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.[Byte]
        Me.txtSoukoCd.Name = "txtSoukoCd"
        Me.txtSoukoCd.orgInvalidCdClear = True
        Me.txtSoukoCd.orgLabelNm1 = Nothing
        Me.txtSoukoCd.orgLabelNm2 = Nothing
        Me.txtSoukoCd.orgLabelRm = Me.lblSoukoNm
        Me.txtSoukoCd.orgNeedKeyDownSansyo = True
        Me.txtSoukoCd.orgNeedValidCheck = True
        Me.txtSoukoCd.orgNeedZaikoYou = False
        Me.txtSoukoCd.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtSoukoCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Souko
        Me.txtSoukoCd.Size = New System.Drawing.Size(55, 19)
        Me.txtSoukoCd.TabIndex = 1
        Me.txtSoukoCd.Text = "1234"
        '
        'lblTokskRmTo
        '
        Me.lblTokskRmTo.AutoSize = True
        Me.lblTokskRmTo.Location = New System.Drawing.Point(543, 87)
        Me.lblTokskRmTo.Name = "lblTokskRmTo"
        Me.lblTokskRmTo.Size = New System.Drawing.Size(133, 13)
        Me.lblTokskRmTo.TabIndex = 18
        Me.lblTokskRmTo.Text = "商品略名ＫＫＫＫＱ"
        '
        'lblHinRmFr
        '
        Me.lblHinRmFr.AutoSize = True
        Me.lblHinRmFr.Location = New System.Drawing.Point(246, 87)
        Me.lblHinRmFr.Name = "lblHinRmFr"
        Me.lblHinRmFr.Size = New System.Drawing.Size(133, 13)
        Me.lblHinRmFr.TabIndex = 18
        Me.lblHinRmFr.Text = "商品略名ＫＫＫＫＱ"
        '
        'txtHinCdTo
        '
        Me.txtHinCdTo.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtHinCdTo.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtHinCdTo.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtHinCdTo.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtHinCdTo.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtHinCdTo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtHinCdTo.Format = "Aa9#"
        Me.txtHinCdTo.HighlightText = True
        Me.txtHinCdTo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtHinCdTo.Location = New System.Drawing.Point(411, 84)
        Me.txtHinCdTo.MaxLength = 14
        Me.txtHinCdTo.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.[Byte]
        Me.txtHinCdTo.Name = "txtHinCdTo"
        Me.txtHinCdTo.orgInvalidCdClear = True
        Me.txtHinCdTo.orgLabelNm1 = Nothing
        Me.txtHinCdTo.orgLabelNm2 = Nothing
        Me.txtHinCdTo.orgLabelRm = Me.lblTokskRmTo
        Me.txtHinCdTo.orgNeedKeyDownSansyo = True
        Me.txtHinCdTo.orgNeedValidCheck = True
        Me.txtHinCdTo.orgNeedZaikoYou = False
        Me.txtHinCdTo.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtHinCdTo.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Hin
        Me.txtHinCdTo.Size = New System.Drawing.Size(127, 19)
        Me.txtHinCdTo.TabIndex = 10
        Me.txtHinCdTo.Text = "12345678901234"
        '
        'txtHinCdFr
        '
        Me.txtHinCdFr.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtHinCdFr.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtHinCdFr.AllowSpace = GrapeCity.Win.Editors.AllowSpace.None
        Me.txtHinCdFr.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtHinCdFr.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtHinCdFr.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtHinCdFr.Format = "Aa9#"
        Me.txtHinCdFr.HighlightText = True
        Me.txtHinCdFr.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtHinCdFr.Location = New System.Drawing.Point(114, 84)
        Me.txtHinCdFr.MaxLength = 14
        Me.txtHinCdFr.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.[Byte]
        Me.txtHinCdFr.Name = "txtHinCdFr"
        Me.txtHinCdFr.orgInvalidCdClear = True
        Me.txtHinCdFr.orgLabelNm1 = Nothing
        Me.txtHinCdFr.orgLabelNm2 = Nothing
        Me.txtHinCdFr.orgLabelRm = Me.lblHinRmFr
        Me.txtHinCdFr.orgNeedKeyDownSansyo = True
        Me.txtHinCdFr.orgNeedValidCheck = True
        Me.txtHinCdFr.orgNeedZaikoYou = False
        Me.txtHinCdFr.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtHinCdFr.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Hin
        Me.txtHinCdFr.Size = New System.Drawing.Size(127, 19)
        Me.txtHinCdFr.TabIndex = 9
        Me.txtHinCdFr.Text = "12345678901234"
        '
        'txtTanaYmd
        '
        Me.txtTanaYmd.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtTanaYmd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtTanaYmd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtTanaYmd.HighlightText = GrapeCity.Win.Editors.HighlightText.All
        Me.txtTanaYmd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTanaYmd.Location = New System.Drawing.Point(618, 22)
        Me.txtTanaYmd.Name = "txtTanaYmd"
        Me.txtTanaYmd.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.Restore
        Me.txtTanaYmd.orgMaxValue = "9999/12/31"
        Me.txtTanaYmd.orgMinValue = "0001/01/01"
        Me.txtTanaYmd.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtTanaYmd.Size = New System.Drawing.Size(99, 19)
        Me.txtTanaYmd.TabIndex = 2
        Me.txtTanaYmd.Value = New Date(2010, 7, 5, 14, 3, 28, 0)
        '
        'btnSyosai
        '
        Me.btnSyosai.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnSyosai.ForeColor = System.Drawing.Color.White
        Me.btnSyosai.Location = New System.Drawing.Point(673, 105)
        Me.btnSyosai.Name = "btnSyosai"
        Me.btnSyosai.Size = New System.Drawing.Size(100, 27)
        Me.btnSyosai.TabIndex = 13
        Me.btnSyosai.Text = "詳細設定(&S)"
        Me.btnSyosai.UseVisualStyleBackColor = False
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnSearch.ForeColor = System.Drawing.Color.White
        Me.btnSearch.Location = New System.Drawing.Point(567, 105)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(100, 27)
        Me.btnSearch.TabIndex = 12
        Me.btnSearch.Text = "集計(F1)"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'chkPreview
        '
        Me.chkPreview.AutoSize = True
        Me.chkPreview.Location = New System.Drawing.Point(46, 109)
        Me.chkPreview.Name = "chkPreview"
        Me.chkPreview.Size = New System.Drawing.Size(152, 17)
        Me.chkPreview.TabIndex = 11
        Me.chkPreview.Text = "印刷プレビューあり"
        Me.chkPreview.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(384, 87)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(21, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "～"
        '
        'cboTyohyo
        '
        Me.cboTyohyo.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.cboTyohyo.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.cboTyohyo.DropDown.AllowResize = False
        Me.cboTyohyo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTyohyo.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.cboTyohyo.ImeMode = System.Windows.Forms.ImeMode.Off
        SubItem1.Value = "棚卸前リスト"
        ListItem1.SubItems.AddRange(New GrapeCity.Win.Editors.SubItem() {SubItem1})
        SubItem2.Value = "棚卸リスト"
        ListItem2.SubItems.AddRange(New GrapeCity.Win.Editors.SubItem() {SubItem2})
        Me.cboTyohyo.Items.AddRange(New GrapeCity.Win.Editors.ListItem() {ListItem1, ListItem2})
        Me.cboTyohyo.ListHeaderPane.Visible = False
        Me.cboTyohyo.Location = New System.Drawing.Point(114, 22)
        Me.cboTyohyo.Name = "cboTyohyo"
        Me.cboTyohyo.Padding = New System.Windows.Forms.Padding(1, 0, 1, 1)
        Me.cboTyohyo.Size = New System.Drawing.Size(126, 19)
        Me.cboTyohyo.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(37, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 19)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "商品"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(541, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 19)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "棚卸日"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(37, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 19)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "帳票種別"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "出力条件"
        '
        'spdMain
        '
        Me.spdMain.AccessibleDescription = "spdMain, Sheet1, Row 0, Column 0, xxxxqxxxxqxxxx"
        Me.spdMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.spdMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdMain.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.spdMain.Location = New System.Drawing.Point(0, 135)
        Me.spdMain.Name = "spdMain"
        Me.spdMain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.spdMain.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdMain_Sheet1})
        Me.spdMain.Size = New System.Drawing.Size(788, 351)
        Me.spdMain.TabIndex = 0
        Me.spdMain.TabStrip.ActiveSheetTab.BackColor = System.Drawing.Color.White
        Me.spdMain.TabStrip.DefaultSheetTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.spdMain.SetViewportLeftColumn(0, 0, 2)
        Me.spdMain.SetActiveViewport(0, 0, -1)
        '
        'spdMain_Sheet1
        '
        Me.spdMain_Sheet1.Reset()
        Me.spdMain_Sheet1.SheetName = "Sheet1"
        Me.spdMain_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.spdMain_Sheet1.ColumnCount = 7
        Me.spdMain_Sheet1.RowCount = 1
        Me.spdMain_Sheet1.ActiveSkin = New FarPoint.Win.Spread.SheetSkin("FKCommonSkin", System.Drawing.SystemColors.AppWorkspace, System.Drawing.Color.White, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer)), FarPoint.Win.Spread.GridLines.Both, System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer)), System.Drawing.Color.Empty, System.Drawing.Color.Black, System.Drawing.Color.Empty, System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer)), System.Drawing.Color.White, System.Drawing.Color.Empty, System.Drawing.Color.Empty, False, False, False, False, False, True, False, True, "HeaderDefault", "HeaderDefault", "HeaderDefault", "DataAreaDefault", "HeaderDefault")
        Me.spdMain_Sheet1.Cells.Get(0, 0).Value = "xxxxqxxxxqxxxx"
        Me.spdMain_Sheet1.Cells.Get(0, 1).Value = "ＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱＫＫＫＫＱ"
        Me.spdMain_Sheet1.Cells.Get(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.spdMain_Sheet1.Cells.Get(0, 6).Value = "○"
        Me.spdMain_Sheet1.Cells.Get(0, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.spdMain_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.spdMain_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdMain_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.spdMain_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.spdMain_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdMain_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        Me.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "商品コード"
        Me.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "商品名"
        Me.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "帳簿在庫数量"
        Me.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "数量差異"
        Me.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "実地棚卸数量"
        Me.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 5).Value = "備考"
        Me.spdMain_Sheet1.ColumnHeader.Cells.Get(0, 6).Value = "マーク"
        Me.spdMain_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spdMain_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.spdMain_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black
        Me.spdMain_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdMain_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spdMain_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spdMain_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spdMain_Sheet1.ColumnHeader.Rows.Get(0).Height = 19.0!
        Me.spdMain_Sheet1.Columns.Get(0).Label = "商品コード"
        Me.spdMain_Sheet1.Columns.Get(0).Width = 119.0!
        Me.spdMain_Sheet1.Columns.Get(1).Label = "商品名"
        Me.spdMain_Sheet1.Columns.Get(1).Width = 290.0!
        Me.spdMain_Sheet1.Columns.Get(2).Label = "帳簿在庫数量"
        Me.spdMain_Sheet1.Columns.Get(2).Width = 120.0!
        Me.spdMain_Sheet1.Columns.Get(3).Label = "数量差異"
        Me.spdMain_Sheet1.Columns.Get(3).Width = 120.0!
        Me.spdMain_Sheet1.Columns.Get(4).Label = "実地棚卸数量"
        Me.spdMain_Sheet1.Columns.Get(4).Width = 120.0!
        Me.spdMain_Sheet1.Columns.Get(5).Label = "備考"
        Me.spdMain_Sheet1.Columns.Get(5).Width = 113.0!
        Me.spdMain_Sheet1.Columns.Get(6).Label = "マーク"
        Me.spdMain_Sheet1.Columns.Get(6).Width = 54.0!
        Me.spdMain_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
        Me.spdMain_Sheet1.DefaultStyle.ForeColor = System.Drawing.Color.Black
        Me.spdMain_Sheet1.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdMain_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.spdMain_Sheet1.FilterBar.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdMain_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.spdMain_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdMain_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.spdMain_Sheet1.FrozenColumnCount = 2
        Me.spdMain_Sheet1.RowHeader.Columns.Default.Resizable = True
        Me.spdMain_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spdMain_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.spdMain_Sheet1.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Black
        Me.spdMain_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdMain_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spdMain_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spdMain_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spdMain_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.spdMain_Sheet1.SheetCornerStyle.ForeColor = System.Drawing.Color.Black
        Me.spdMain_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdMain_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.spdMain_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        Me.spdMain_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'FRM_LZ31_001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Name = "FRM_LZ31_001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.pnlFoot.ResumeLayout(False)
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlTitle.PerformLayout()
        Me.pnl1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.txtBnrCd6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBnrCd5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBnrCd4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBnrCd3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBnrCd2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBnrCd1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSoukoCd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHinCdTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHinCdFr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTanaYmd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboTyohyo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spdMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spdMain_Sheet1.FilterBarHeaderStyle.Locked = False
        Me.spdMain_Sheet1.FilterBar.DefaultStyle.Locked = False
        Me.spdMain_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
        Me.spdMain_Sheet1.SheetCornerStyle.Locked = False
        Me.spdMain_Sheet1.ColumnFooter.DefaultStyle.Locked = False
        Me.spdMain_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.spdMain_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.spdMain_Sheet1.DefaultStyle.Locked = False
        Me.spdMain_Sheet1.Protect = True
        CType(Me.spdMain_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboTyohyo As Ctl_GcColorCombo
    Friend WithEvents spdMain As FarPoint.Win.Spread.FpSpread
    Friend WithEvents btnSyosai As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents chkPreview As Ctl_ColorCheck
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblHinRmFr As System.Windows.Forms.Label
    Friend WithEvents txtHinCdFr As Ctl_GcCdBox
    Friend WithEvents txtTanaYmd As Ctl_GcColorDate
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblTokskRmTo As System.Windows.Forms.Label
    Friend WithEvents txtHinCdTo As Ctl_GcCdBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents spdMain_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents XlsxReport1 As AdvanceSoftware.VBReport8.CellReport
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    Friend WithEvents lblTikuTitle As System.Windows.Forms.Label
    Friend WithEvents lblSoukoNm As System.Windows.Forms.Label
    Friend WithEvents txtSoukoCd As Ctl_GcCdBox
    Friend WithEvents lblBnrNm6 As System.Windows.Forms.Label
    Friend WithEvents lblBnrNm5 As System.Windows.Forms.Label
    Friend WithEvents lblBnrNm4 As System.Windows.Forms.Label
    Friend WithEvents lblBnrNm3 As System.Windows.Forms.Label
    Friend WithEvents lblBnrNm2 As System.Windows.Forms.Label
    Friend WithEvents lblBnrNm1 As System.Windows.Forms.Label
    Friend WithEvents txtBnrCd6 As Ctl_GcCdBox
    Friend WithEvents txtBnrCd5 As Ctl_GcCdBox
    Friend WithEvents txtBnrCd4 As Ctl_GcCdBox
    Friend WithEvents txtBnrCd3 As Ctl_GcCdBox
    Friend WithEvents txtBnrCd2 As Ctl_GcCdBox
    Friend WithEvents txtBnrCd1 As Ctl_GcCdBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
#End Region

End Class

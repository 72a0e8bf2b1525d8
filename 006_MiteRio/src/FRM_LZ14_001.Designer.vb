<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LZ14_001
    Inherits MiteRio.FRM_COM01_001

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlJoken = New System.Windows.Forms.Panel()
        Me.lblKikan = New System.Windows.Forms.Label()
        Me.txtKikanFr = New MiteRio.Ctl_GcColorDate(Me.components)
        Me.lblKikanKara = New System.Windows.Forms.Label()
        Me.txtKikanTo = New MiteRio.Ctl_GcColorDate(Me.components)
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lblSouko = New System.Windows.Forms.Label()
        Me.lblSoukoNm = New System.Windows.Forms.Label()
        Me.txtSoukoCd = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.lblJigyou = New System.Windows.Forms.Label()
        Me.cboJigyou = New MiteRio.Ctl_GcColorCombo(Me.components)
        Me.lblHin = New System.Windows.Forms.Label()
        Me.lblHinNm = New System.Windows.Forms.Label()
        Me.txtHinCd = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.lblLotNo = New System.Windows.Forms.Label()
        Me.txtLotNo = New MiteRio.Ctl_GcColorText(Me.components)
        Me.lblHinKbn1 = New System.Windows.Forms.Label()
        Me.txtHinKbn1 = New MiteRio.Ctl_GcColorText(Me.components)
        Me.lblHinKbn2 = New System.Windows.Forms.Label()
        Me.txtHinKbn2 = New MiteRio.Ctl_GcColorText(Me.components)
        Me.lblHinKbn3 = New System.Windows.Forms.Label()
        Me.txtHinKbn3 = New MiteRio.Ctl_GcColorText(Me.components)
        Me.lblHinKbn4 = New System.Windows.Forms.Label()
        Me.txtHinKbn4 = New MiteRio.Ctl_GcColorText(Me.components)
        Me.lblHinKbn5 = New System.Windows.Forms.Label()
        Me.txtHinKbn5 = New MiteRio.Ctl_GcColorText(Me.components)
        Me.chkJogai_Hassei0 = New MiteRio.Ctl_ColorCheck()
        Me.chkJogai_StartZan0 = New MiteRio.Ctl_ColorCheck()
        Me.chkJogai_EndZan0 = New MiteRio.Ctl_ColorCheck()
        Me.chkJogai_All0 = New MiteRio.Ctl_ColorCheck()
        Me.spdMain = New FarPoint.Win.Spread.FpSpread()
        Me.spdMain_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.pnl1.SuspendLayout()
        Me.pnlJoken.SuspendLayout()
        CType(Me.spdMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spdMain_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnl1
        '
        Me.pnl1.Controls.Add(Me.spdMain)
        Me.pnl1.Controls.Add(Me.pnlJoken)
        Me.pnl1.Size = New System.Drawing.Size(1076, 610)
        '
        'lblFrmTitle
        '
        Me.lblFrmTitle.Text = "商品ロット別台帳"
        '
        'pnlJoken
        '
        Me.pnlJoken.Controls.Add(Me.lblKikan)
        Me.pnlJoken.Controls.Add(Me.txtKikanFr)
        Me.pnlJoken.Controls.Add(Me.lblKikanKara)
        Me.pnlJoken.Controls.Add(Me.txtKikanTo)
        Me.pnlJoken.Controls.Add(Me.btnSearch)
        Me.pnlJoken.Controls.Add(Me.lblSouko)
        Me.pnlJoken.Controls.Add(Me.lblSoukoNm)
        Me.pnlJoken.Controls.Add(Me.txtSoukoCd)
        Me.pnlJoken.Controls.Add(Me.lblJigyou)
        Me.pnlJoken.Controls.Add(Me.cboJigyou)
        Me.pnlJoken.Controls.Add(Me.lblHin)
        Me.pnlJoken.Controls.Add(Me.lblHinNm)
        Me.pnlJoken.Controls.Add(Me.txtHinCd)
        Me.pnlJoken.Controls.Add(Me.lblLotNo)
        Me.pnlJoken.Controls.Add(Me.txtLotNo)
        Me.pnlJoken.Controls.Add(Me.lblHinKbn1)
        Me.pnlJoken.Controls.Add(Me.txtHinKbn1)
        Me.pnlJoken.Controls.Add(Me.lblHinKbn2)
        Me.pnlJoken.Controls.Add(Me.txtHinKbn2)
        Me.pnlJoken.Controls.Add(Me.lblHinKbn3)
        Me.pnlJoken.Controls.Add(Me.txtHinKbn3)
        Me.pnlJoken.Controls.Add(Me.lblHinKbn4)
        Me.pnlJoken.Controls.Add(Me.txtHinKbn4)
        Me.pnlJoken.Controls.Add(Me.lblHinKbn5)
        Me.pnlJoken.Controls.Add(Me.txtHinKbn5)
        Me.pnlJoken.Controls.Add(Me.chkJogai_Hassei0)
        Me.pnlJoken.Controls.Add(Me.chkJogai_StartZan0)
        Me.pnlJoken.Controls.Add(Me.chkJogai_EndZan0)
        Me.pnlJoken.Controls.Add(Me.chkJogai_All0)
        Me.pnlJoken.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlJoken.Name = "pnlJoken"
        Me.pnlJoken.Size = New System.Drawing.Size(1076, 140)
        Me.pnlJoken.TabIndex = 0
        '
        'lblKikan
        '
        Me.lblKikan.Name = "lblKikan"
        Me.lblKikan.AutoSize = True
        Me.lblKikan.Location = New System.Drawing.Point(6, 9)
        Me.lblKikan.Text = "期間"
        '
        'txtKikanFr
        '
        Me.txtKikanFr.Name = "txtKikanFr"
        Me.txtKikanFr.Location = New System.Drawing.Point(80, 6)
        Me.txtKikanFr.Size = New System.Drawing.Size(100, 19)
        Me.txtKikanFr.TabIndex = 1
        '
        'lblKikanKara
        '
        Me.lblKikanKara.Name = "lblKikanKara"
        Me.lblKikanKara.AutoSize = True
        Me.lblKikanKara.Location = New System.Drawing.Point(186, 9)
        Me.lblKikanKara.Text = "～"
        '
        'txtKikanTo
        '
        Me.txtKikanTo.Name = "txtKikanTo"
        Me.txtKikanTo.Location = New System.Drawing.Point(206, 6)
        Me.txtKikanTo.Size = New System.Drawing.Size(100, 19)
        Me.txtKikanTo.TabIndex = 2
        '
        'btnSearch
        '
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Location = New System.Drawing.Point(900, 4)
        Me.btnSearch.Size = New System.Drawing.Size(110, 27)
        Me.btnSearch.TabIndex = 3
        Me.btnSearch.Text = "検索(F1)"
        '
        'lblSouko
        '
        Me.lblSouko.Name = "lblSouko"
        Me.lblSouko.AutoSize = True
        Me.lblSouko.Location = New System.Drawing.Point(6, 35)
        Me.lblSouko.Text = "倉庫"
        '
        'lblSoukoNm
        '
        Me.lblSoukoNm.Name = "lblSoukoNm"
        Me.lblSoukoNm.Location = New System.Drawing.Point(156, 35)
        Me.lblSoukoNm.Text = ""
        Me.lblSoukoNm.AutoSize = False
        Me.lblSoukoNm.Size = New System.Drawing.Size(170, 19)
        Me.lblSoukoNm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'txtSoukoCd
        '
        Me.txtSoukoCd.Name = "txtSoukoCd"
        Me.txtSoukoCd.Location = New System.Drawing.Point(80, 32)
        Me.txtSoukoCd.Size = New System.Drawing.Size(70, 19)
        Me.txtSoukoCd.TabIndex = 4
        Me.txtSoukoCd.orgTargetMaster = MiteRio.Ctl_GcCdBox.CdBoxMstType.Souko
        Me.txtSoukoCd.orgLabelRm = Me.lblSoukoNm
        Me.txtSoukoCd.orgSiyoFlg = MiteRio.FK02.FK02Siyokbn.SiyoAll
        '
        'lblJigyou
        '
        Me.lblJigyou.Name = "lblJigyou"
        Me.lblJigyou.AutoSize = True
        Me.lblJigyou.Location = New System.Drawing.Point(330, 35)
        Me.lblJigyou.Text = "倉庫事業所"
        '
        'cboJigyou
        '
        Me.cboJigyou.Name = "cboJigyou"
        Me.cboJigyou.Location = New System.Drawing.Point(430, 32)
        Me.cboJigyou.Size = New System.Drawing.Size(160, 19)
        Me.cboJigyou.TabIndex = 5
        Me.cboJigyou.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblHin
        '
        Me.lblHin.Name = "lblHin"
        Me.lblHin.AutoSize = True
        Me.lblHin.Location = New System.Drawing.Point(6, 61)
        Me.lblHin.Text = "商品"
        '
        'lblHinNm
        '
        Me.lblHinNm.Name = "lblHinNm"
        Me.lblHinNm.Location = New System.Drawing.Point(186, 61)
        Me.lblHinNm.Text = ""
        Me.lblHinNm.AutoSize = False
        Me.lblHinNm.Size = New System.Drawing.Size(220, 19)
        Me.lblHinNm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'txtHinCd
        '
        Me.txtHinCd.Name = "txtHinCd"
        Me.txtHinCd.Location = New System.Drawing.Point(80, 58)
        Me.txtHinCd.Size = New System.Drawing.Size(100, 19)
        Me.txtHinCd.TabIndex = 6
        Me.txtHinCd.orgTargetMaster = MiteRio.Ctl_GcCdBox.CdBoxMstType.Hin
        Me.txtHinCd.orgLabelRm = Me.lblHinNm
        Me.txtHinCd.orgSiyoFlg = MiteRio.FK02.FK02Siyokbn.SiyoAll
        '
        'lblLotNo
        '
        Me.lblLotNo.Name = "lblLotNo"
        Me.lblLotNo.AutoSize = True
        Me.lblLotNo.Location = New System.Drawing.Point(430, 61)
        Me.lblLotNo.Text = "ロットNo"
        '
        'txtLotNo
        '
        Me.txtLotNo.Name = "txtLotNo"
        Me.txtLotNo.Location = New System.Drawing.Point(500, 58)
        Me.txtLotNo.Size = New System.Drawing.Size(120, 19)
        Me.txtLotNo.TabIndex = 7
        '
        'lblHinKbn1
        '
        Me.lblHinKbn1.Name = "lblHinKbn1"
        Me.lblHinKbn1.AutoSize = True
        Me.lblHinKbn1.Location = New System.Drawing.Point(6, 87)
        Me.lblHinKbn1.Text = "品区分1"
        '
        'txtHinKbn1
        '
        Me.txtHinKbn1.Name = "txtHinKbn1"
        Me.txtHinKbn1.Location = New System.Drawing.Point(86, 84)
        Me.txtHinKbn1.Size = New System.Drawing.Size(70, 19)
        Me.txtHinKbn1.TabIndex = 8
        '
        'lblHinKbn2
        '
        Me.lblHinKbn2.Name = "lblHinKbn2"
        Me.lblHinKbn2.AutoSize = True
        Me.lblHinKbn2.Location = New System.Drawing.Point(176, 87)
        Me.lblHinKbn2.Text = "品区分2"
        '
        'txtHinKbn2
        '
        Me.txtHinKbn2.Name = "txtHinKbn2"
        Me.txtHinKbn2.Location = New System.Drawing.Point(256, 84)
        Me.txtHinKbn2.Size = New System.Drawing.Size(70, 19)
        Me.txtHinKbn2.TabIndex = 9
        '
        'lblHinKbn3
        '
        Me.lblHinKbn3.Name = "lblHinKbn3"
        Me.lblHinKbn3.AutoSize = True
        Me.lblHinKbn3.Location = New System.Drawing.Point(346, 87)
        Me.lblHinKbn3.Text = "品区分3"
        '
        'txtHinKbn3
        '
        Me.txtHinKbn3.Name = "txtHinKbn3"
        Me.txtHinKbn3.Location = New System.Drawing.Point(426, 84)
        Me.txtHinKbn3.Size = New System.Drawing.Size(70, 19)
        Me.txtHinKbn3.TabIndex = 10
        '
        'lblHinKbn4
        '
        Me.lblHinKbn4.Name = "lblHinKbn4"
        Me.lblHinKbn4.AutoSize = True
        Me.lblHinKbn4.Location = New System.Drawing.Point(516, 87)
        Me.lblHinKbn4.Text = "品区分4"
        '
        'txtHinKbn4
        '
        Me.txtHinKbn4.Name = "txtHinKbn4"
        Me.txtHinKbn4.Location = New System.Drawing.Point(596, 84)
        Me.txtHinKbn4.Size = New System.Drawing.Size(70, 19)
        Me.txtHinKbn4.TabIndex = 11
        '
        'lblHinKbn5
        '
        Me.lblHinKbn5.Name = "lblHinKbn5"
        Me.lblHinKbn5.AutoSize = True
        Me.lblHinKbn5.Location = New System.Drawing.Point(686, 87)
        Me.lblHinKbn5.Text = "品区分5"
        '
        'txtHinKbn5
        '
        Me.txtHinKbn5.Name = "txtHinKbn5"
        Me.txtHinKbn5.Location = New System.Drawing.Point(766, 84)
        Me.txtHinKbn5.Size = New System.Drawing.Size(70, 19)
        Me.txtHinKbn5.TabIndex = 12
        '
        'chkJogai_Hassei0
        '
        Me.chkJogai_Hassei0.Name = "chkJogai_Hassei0"
        Me.chkJogai_Hassei0.AutoSize = True
        Me.chkJogai_Hassei0.Location = New System.Drawing.Point(6, 111)
        Me.chkJogai_Hassei0.TabIndex = 13
        Me.chkJogai_Hassei0.Text = "発生ゼロを除外"
        '
        'chkJogai_StartZan0
        '
        Me.chkJogai_StartZan0.Name = "chkJogai_StartZan0"
        Me.chkJogai_StartZan0.AutoSize = True
        Me.chkJogai_StartZan0.Location = New System.Drawing.Point(156, 111)
        Me.chkJogai_StartZan0.TabIndex = 14
        Me.chkJogai_StartZan0.Text = "期首残ゼロを除外"
        '
        'chkJogai_EndZan0
        '
        Me.chkJogai_EndZan0.Name = "chkJogai_EndZan0"
        Me.chkJogai_EndZan0.AutoSize = True
        Me.chkJogai_EndZan0.Location = New System.Drawing.Point(316, 111)
        Me.chkJogai_EndZan0.TabIndex = 15
        Me.chkJogai_EndZan0.Text = "期末残ゼロを除外"
        '
        'chkJogai_All0
        '
        Me.chkJogai_All0.Name = "chkJogai_All0"
        Me.chkJogai_All0.AutoSize = True
        Me.chkJogai_All0.Location = New System.Drawing.Point(476, 111)
        Me.chkJogai_All0.TabIndex = 16
        Me.chkJogai_All0.Text = "すべてゼロを除外"
        '
        'spdMain
        '
        Me.spdMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdMain.Name = "spdMain"
        Me.spdMain.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdMain_Sheet1})
        Me.spdMain.TabIndex = 1
        Me.spdMain_Sheet1.SheetName = "商品ロット別台帳"
        '
        'FRM_LZ14_001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1100, 698)
        Me.Name = "FRM_LZ14_001"
        Me.Text = "商品ロット別台帳"
        Me.pnl1.ResumeLayout(False)
        Me.pnlJoken.ResumeLayout(False)
        Me.pnlJoken.PerformLayout()
        CType(Me.spdMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spdMain_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend pnlJoken As System.Windows.Forms.Panel
    Friend lblKikan As System.Windows.Forms.Label
    Friend WithEvents txtKikanFr As MiteRio.Ctl_GcColorDate
    Friend lblKikanKara As System.Windows.Forms.Label
    Friend WithEvents txtKikanTo As MiteRio.Ctl_GcColorDate
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend lblSouko As System.Windows.Forms.Label
    Friend lblSoukoNm As System.Windows.Forms.Label
    Friend WithEvents txtSoukoCd As MiteRio.Ctl_GcCdBox
    Friend lblJigyou As System.Windows.Forms.Label
    Friend WithEvents cboJigyou As MiteRio.Ctl_GcColorCombo
    Friend lblHin As System.Windows.Forms.Label
    Friend lblHinNm As System.Windows.Forms.Label
    Friend WithEvents txtHinCd As MiteRio.Ctl_GcCdBox
    Friend lblLotNo As System.Windows.Forms.Label
    Friend WithEvents txtLotNo As MiteRio.Ctl_GcColorText
    Friend lblHinKbn1 As System.Windows.Forms.Label
    Friend WithEvents txtHinKbn1 As MiteRio.Ctl_GcColorText
    Friend lblHinKbn2 As System.Windows.Forms.Label
    Friend WithEvents txtHinKbn2 As MiteRio.Ctl_GcColorText
    Friend lblHinKbn3 As System.Windows.Forms.Label
    Friend WithEvents txtHinKbn3 As MiteRio.Ctl_GcColorText
    Friend lblHinKbn4 As System.Windows.Forms.Label
    Friend WithEvents txtHinKbn4 As MiteRio.Ctl_GcColorText
    Friend lblHinKbn5 As System.Windows.Forms.Label
    Friend WithEvents txtHinKbn5 As MiteRio.Ctl_GcColorText
    Friend WithEvents chkJogai_Hassei0 As MiteRio.Ctl_ColorCheck
    Friend WithEvents chkJogai_StartZan0 As MiteRio.Ctl_ColorCheck
    Friend WithEvents chkJogai_EndZan0 As MiteRio.Ctl_ColorCheck
    Friend WithEvents chkJogai_All0 As MiteRio.Ctl_ColorCheck
    Friend WithEvents spdMain As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdMain_Sheet1 As FarPoint.Win.Spread.SheetView
End Class

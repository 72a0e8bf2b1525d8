<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_COM_Daicho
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
        'pnlJoken（派生画面の条件は、その画面のデザイナーが加える）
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
        'lblKikan, txtKikanFr, lblKikanKara, txtKikanTo
        '
        InitJokenLabel(Me.lblKikan, "lblKikan", "期間", 6, 9)
        InitJokenBox(Me.txtKikanFr, "txtKikanFr", 80, 6, 100, 1)
        InitJokenLabel(Me.lblKikanKara, "lblKikanKara", "～", 186, 9)
        InitJokenBox(Me.txtKikanTo, "txtKikanTo", 206, 6, 100, 2)
        '
        'btnSearch
        '
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Location = New System.Drawing.Point(900, 4)
        Me.btnSearch.Size = New System.Drawing.Size(110, 27)
        Me.btnSearch.TabIndex = 4
        Me.btnSearch.Text = "検索(F1)"
        '
        'lblSouko, lblSoukoNm, txtSoukoCd
        '
        InitJokenLabel(Me.lblSouko, "lblSouko", "倉庫", 6, 35)
        InitNameLabel(Me.lblSoukoNm, "lblSoukoNm", 156, 35, 170)
        InitCdBox(Me.txtSoukoCd, "txtSoukoCd", 80, 32, 70, 5, MiteRio.Ctl_GcCdBox.CdBoxMstType.Souko, Me.lblSoukoNm)
        '
        'lblJigyou, cboJigyou
        '
        InitJokenLabel(Me.lblJigyou, "lblJigyou", "倉庫事業所", 330, 35)
        InitJokenBox(Me.cboJigyou, "cboJigyou", 430, 32, 160, 6)
        Me.cboJigyou.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblHin（商品の欄は派生画面）
        '
        InitJokenLabel(Me.lblHin, "lblHin", "商品", 6, 61)
        '
        'lblHinKbn1 ... txtHinKbn5
        '
        InitJokenLabel(Me.lblHinKbn1, "lblHinKbn1", "品区分1", 6, 87)
        InitJokenBox(Me.txtHinKbn1, "txtHinKbn1", 86, 84, 70, 9)
        InitJokenLabel(Me.lblHinKbn2, "lblHinKbn2", "品区分2", 176, 87)
        InitJokenBox(Me.txtHinKbn2, "txtHinKbn2", 256, 84, 70, 10)
        InitJokenLabel(Me.lblHinKbn3, "lblHinKbn3", "品区分3", 346, 87)
        InitJokenBox(Me.txtHinKbn3, "txtHinKbn3", 426, 84, 70, 11)
        InitJokenLabel(Me.lblHinKbn4, "lblHinKbn4", "品区分4", 516, 87)
        InitJokenBox(Me.txtHinKbn4, "txtHinKbn4", 596, 84, 70, 12)
        InitJokenLabel(Me.lblHinKbn5, "lblHinKbn5", "品区分5", 686, 87)
        InitJokenBox(Me.txtHinKbn5, "txtHinKbn5", 766, 84, 70, 13)
        '
        'chkJogai_Hassei0 ... chkJogai_All0
        '
        InitJokenCheck(Me.chkJogai_Hassei0, "chkJogai_Hassei0", "発生ゼロを除外", 6, 111, 16)
        InitJokenCheck(Me.chkJogai_StartZan0, "chkJogai_StartZan0", "期首残ゼロを除外", 156, 111, 17)
        InitJokenCheck(Me.chkJogai_EndZan0, "chkJogai_EndZan0", "期末残ゼロを除外", 316, 111, 18)
        InitJokenCheck(Me.chkJogai_All0, "chkJogai_All0", "すべてゼロを除外", 476, 111, 19)
        '
        'spdMain
        '
        Me.spdMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdMain.Name = "spdMain"
        Me.spdMain.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdMain_Sheet1})
        Me.spdMain.TabIndex = 1
        '
        'FRM_COM_Daicho
        '
        ' 倍率（AutoScaleDimensions）と大きさは派生画面のデザイナーが決める
        Me.Name = "FRM_COM_Daicho"
        Me.pnl1.ResumeLayout(False)
        Me.pnlJoken.ResumeLayout(False)
        Me.pnlJoken.PerformLayout()
        CType(Me.spdMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spdMain_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>条件の項目名（文字の幅に合わせる）</summary>
    Protected Shared Sub InitJokenLabel(ByVal lbl As System.Windows.Forms.Label, ByVal nm As String, ByVal txt As String, ByVal x As Integer, ByVal y As Integer)
        lbl.Name = nm
        lbl.AutoSize = True
        lbl.Location = New System.Drawing.Point(x, y)
        lbl.Text = txt
    End Sub

    ''' <summary>コードの名称を表示する枠付きの欄</summary>
    Protected Shared Sub InitNameLabel(ByVal lbl As System.Windows.Forms.Label, ByVal nm As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer)
        lbl.Name = nm
        lbl.Location = New System.Drawing.Point(x, y)
        lbl.Text = ""
        lbl.AutoSize = False
        lbl.Size = New System.Drawing.Size(w, 19)
        lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    End Sub

    ''' <summary>条件の入力欄（日付・文字・一覧）</summary>
    Protected Shared Sub InitJokenBox(ByVal ctl As System.Windows.Forms.Control, ByVal nm As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal tabIdx As Integer)
        ctl.Name = nm
        ctl.Location = New System.Drawing.Point(x, y)
        ctl.Size = New System.Drawing.Size(w, 19)
        ctl.TabIndex = tabIdx
    End Sub

    ''' <summary>マスタのコードの入力欄（使用区分を問わず、名称は lblRm）</summary>
    Protected Shared Sub InitCdBox(ByVal txt As MiteRio.Ctl_GcCdBox, ByVal nm As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal tabIdx As Integer,
                                   ByVal mst As MiteRio.Ctl_GcCdBox.CdBoxMstType, ByVal lblRm As System.Windows.Forms.Label)
        InitJokenBox(txt, nm, x, y, w, tabIdx)
        txt.orgTargetMaster = mst
        txt.orgLabelRm = lblRm
        txt.orgSiyoFlg = MiteRio.FK02.FK02Siyokbn.SiyoAll
    End Sub

    ''' <summary>条件のチェック（文字の幅に合わせる）</summary>
    Protected Shared Sub InitJokenCheck(ByVal chk As MiteRio.Ctl_ColorCheck, ByVal nm As String, ByVal txt As String, ByVal x As Integer, ByVal y As Integer, ByVal tabIdx As Integer)
        chk.Name = nm
        chk.AutoSize = True
        chk.Location = New System.Drawing.Point(x, y)
        chk.TabIndex = tabIdx
        chk.Text = txt
    End Sub

    Protected Friend pnlJoken As System.Windows.Forms.Panel
    Protected Friend lblKikan As System.Windows.Forms.Label
    Protected Friend WithEvents txtKikanFr As MiteRio.Ctl_GcColorDate
    Protected Friend lblKikanKara As System.Windows.Forms.Label
    Protected Friend WithEvents txtKikanTo As MiteRio.Ctl_GcColorDate
    Protected Friend WithEvents btnSearch As System.Windows.Forms.Button
    Protected Friend lblSouko As System.Windows.Forms.Label
    Protected Friend lblSoukoNm As System.Windows.Forms.Label
    Protected Friend WithEvents txtSoukoCd As MiteRio.Ctl_GcCdBox
    Protected Friend lblJigyou As System.Windows.Forms.Label
    Protected Friend WithEvents cboJigyou As MiteRio.Ctl_GcColorCombo
    Protected Friend lblHin As System.Windows.Forms.Label
    Protected Friend lblHinKbn1 As System.Windows.Forms.Label
    Protected Friend WithEvents txtHinKbn1 As MiteRio.Ctl_GcColorText
    Protected Friend lblHinKbn2 As System.Windows.Forms.Label
    Protected Friend WithEvents txtHinKbn2 As MiteRio.Ctl_GcColorText
    Protected Friend lblHinKbn3 As System.Windows.Forms.Label
    Protected Friend WithEvents txtHinKbn3 As MiteRio.Ctl_GcColorText
    Protected Friend lblHinKbn4 As System.Windows.Forms.Label
    Protected Friend WithEvents txtHinKbn4 As MiteRio.Ctl_GcColorText
    Protected Friend lblHinKbn5 As System.Windows.Forms.Label
    Protected Friend WithEvents txtHinKbn5 As MiteRio.Ctl_GcColorText
    Protected Friend WithEvents chkJogai_Hassei0 As MiteRio.Ctl_ColorCheck
    Protected Friend WithEvents chkJogai_StartZan0 As MiteRio.Ctl_ColorCheck
    Protected Friend WithEvents chkJogai_EndZan0 As MiteRio.Ctl_ColorCheck
    Protected Friend WithEvents chkJogai_All0 As MiteRio.Ctl_ColorCheck
    Protected Friend WithEvents spdMain As FarPoint.Win.Spread.FpSpread
    Protected Friend WithEvents spdMain_Sheet1 As FarPoint.Win.Spread.SheetView
End Class

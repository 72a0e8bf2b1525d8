<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LZ11_002
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_LZ11_002))
        Me.pnlPrinter = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cboPrinter = New MiteRio.Ctl_GcColorCombo(Me.components)
        Me.btnOk = New System.Windows.Forms.Button()
        Me.lblNoUsed14 = New System.Windows.Forms.Label()
        Me.lblPrinter = New System.Windows.Forms.Label()
        Me.pnlKotei = New System.Windows.Forms.Panel()
        Me.chkJogai_All0 = New MiteRio.Ctl_ColorCheck()
        Me.chkJogai_EndZan0 = New MiteRio.Ctl_ColorCheck()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.radZaikoWare = New MiteRio.Ctl_ColorRadio()
        Me.radZaikoNoCheck = New MiteRio.Ctl_ColorRadio()
        Me.radZaikoKoe = New MiteRio.Ctl_ColorRadio()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblKotei = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkJogai_StartZan0 = New MiteRio.Ctl_ColorCheck()
        Me.chkJogai_Hassei0 = New MiteRio.Ctl_ColorCheck()
        Me.pnlTudo = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblBnrNm = New System.Windows.Forms.Label()
        Me.txtBnrCd6 = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.txtBnrCd4 = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.txtBnrCd5 = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.txtBnrCd3 = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.txtBnrCd2 = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.txtBnrCd1 = New MiteRio.Ctl_GcCdBox(Me.components)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtLastUriYmd = New MiteRio.Ctl_GcColorDate(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtLastSirYmd = New MiteRio.Ctl_GcColorDate(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboJigyou = New MiteRio.Ctl_GcColorCombo(Me.components)
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtKeta = New MiteRio.Ctl_GcColorText(Me.components)
        Me.txtHinKbn1 = New MiteRio.Ctl_GcColorText(Me.components)
        Me.txtHinKbn2 = New MiteRio.Ctl_GcColorText(Me.components)
        Me.txtHinKbn3 = New MiteRio.Ctl_GcColorText(Me.components)
        Me.lblHinKbnNm5 = New System.Windows.Forms.Label()
        Me.txtHinKbn4 = New MiteRio.Ctl_GcColorText(Me.components)
        Me.lblHinKbnNm4 = New System.Windows.Forms.Label()
        Me.txtHinKbn5 = New MiteRio.Ctl_GcColorText(Me.components)
        Me.lblHinKbnNm3 = New System.Windows.Forms.Label()
        Me.lblHinKbnNm2 = New System.Windows.Forms.Label()
        Me.lblHinKbnNm1 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblTudoSitei = New System.Windows.Forms.Label()
        Me.GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(Me.components)
        Me.pnlPrinter.SuspendLayout()
        CType(Me.cboPrinter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlKotei.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlTudo.SuspendLayout()
        CType(Me.txtBnrCd6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBnrCd4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBnrCd5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBnrCd3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBnrCd2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBnrCd1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLastUriYmd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLastSirYmd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboJigyou, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtKeta, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHinKbn1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHinKbn2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHinKbn3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHinKbn4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHinKbn5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlPrinter
        '
        Me.pnlPrinter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPrinter.Controls.Add(Me.btnCancel)
        Me.pnlPrinter.Controls.Add(Me.cboPrinter)
        Me.pnlPrinter.Controls.Add(Me.btnOk)
        Me.pnlPrinter.Controls.Add(Me.lblNoUsed14)
        Me.pnlPrinter.Controls.Add(Me.lblPrinter)
        Me.pnlPrinter.Location = New System.Drawing.Point(2, 261)
        Me.pnlPrinter.Name = "pnlPrinter"
        Me.pnlPrinter.Size = New System.Drawing.Size(687, 88)
        Me.pnlPrinter.TabIndex = 2
        Me.pnlPrinter.TabStop = True
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(579, 56)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 27)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "ｷｬﾝｾﾙ(Esc)"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'cboPrinter
        '
        Me.cboPrinter.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.cboPrinter.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.cboPrinter.DropDown.AllowResize = False
        Me.cboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrinter.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.cboPrinter.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboPrinter.ListHeaderPane.Visible = False
        Me.cboPrinter.Location = New System.Drawing.Point(106, 28)
        Me.cboPrinter.Name = "cboPrinter"
        Me.cboPrinter.Padding = New System.Windows.Forms.Padding(1, 0, 1, 1)
        Me.cboPrinter.Size = New System.Drawing.Size(471, 19)
        Me.cboPrinter.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnOk.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(478, 56)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(100, 27)
        Me.btnOk.TabIndex = 18
        Me.btnOk.Text = "OK(F5)"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'lblNoUsed14
        '
        Me.lblNoUsed14.AutoSize = True
        Me.lblNoUsed14.Location = New System.Drawing.Point(6, 11)
        Me.lblNoUsed14.Name = "lblNoUsed14"
        Me.lblNoUsed14.Size = New System.Drawing.Size(63, 13)
        Me.lblNoUsed14.TabIndex = 0
        Me.lblNoUsed14.Text = "印刷設定"
        '
        'lblPrinter
        '
        Me.lblPrinter.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.lblPrinter.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrinter.ForeColor = System.Drawing.Color.Black
        Me.lblPrinter.Location = New System.Drawing.Point(22, 28)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.Size = New System.Drawing.Size(84, 19)
        Me.lblPrinter.TabIndex = 0
        Me.lblPrinter.Text = "プリンタ"
        Me.lblPrinter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlKotei
        '
        Me.pnlKotei.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlKotei.Controls.Add(Me.chkJogai_All0)
        Me.pnlKotei.Controls.Add(Me.chkJogai_EndZan0)
        Me.pnlKotei.Controls.Add(Me.Panel1)
        Me.pnlKotei.Controls.Add(Me.Label4)
        Me.pnlKotei.Controls.Add(Me.lblKotei)
        Me.pnlKotei.Controls.Add(Me.Label1)
        Me.pnlKotei.Controls.Add(Me.chkJogai_StartZan0)
        Me.pnlKotei.Controls.Add(Me.chkJogai_Hassei0)
        Me.pnlKotei.Location = New System.Drawing.Point(2, 170)
        Me.pnlKotei.Name = "pnlKotei"
        Me.pnlKotei.Size = New System.Drawing.Size(687, 85)
        Me.pnlKotei.TabIndex = 1
        Me.pnlKotei.TabStop = True
        '
        'chkJogai_All0
        '
        Me.chkJogai_All0.AutoSize = True
        Me.chkJogai_All0.Location = New System.Drawing.Point(537, 58)
        Me.chkJogai_All0.Name = "chkJogai_All0"
        Me.chkJogai_All0.Size = New System.Drawing.Size(138, 17)
        Me.chkJogai_All0.TabIndex = 6
        Me.chkJogai_All0.Text = "同時に全て０除外"
        Me.chkJogai_All0.UseVisualStyleBackColor = True
        '
        'chkJogai_EndZan0
        '
        Me.chkJogai_EndZan0.AutoSize = True
        Me.chkJogai_EndZan0.Location = New System.Drawing.Point(407, 58)
        Me.chkJogai_EndZan0.Name = "chkJogai_EndZan0"
        Me.chkJogai_EndZan0.Size = New System.Drawing.Size(124, 17)
        Me.chkJogai_EndZan0.TabIndex = 5
        Me.chkJogai_EndZan0.Text = "残高数量０除外"
        Me.chkJogai_EndZan0.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.radZaikoWare)
        Me.Panel1.Controls.Add(Me.radZaikoNoCheck)
        Me.Panel1.Controls.Add(Me.radZaikoKoe)
        Me.Panel1.Location = New System.Drawing.Point(147, 33)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(415, 19)
        Me.Panel1.TabIndex = 2
        '
        'radZaikoWare
        '
        Me.radZaikoWare.AutoSize = True
        Me.radZaikoWare.Location = New System.Drawing.Point(1, 1)
        Me.radZaikoWare.Name = "radZaikoWare"
        Me.radZaikoWare.Size = New System.Drawing.Size(137, 17)
        Me.radZaikoWare.TabIndex = 0
        Me.radZaikoWare.TabStop = True
        Me.radZaikoWare.Text = "最低在庫割れのみ"
        Me.radZaikoWare.UseVisualStyleBackColor = True
        '
        'radZaikoNoCheck
        '
        Me.radZaikoNoCheck.AutoSize = True
        Me.radZaikoNoCheck.Location = New System.Drawing.Point(312, 1)
        Me.radZaikoNoCheck.Name = "radZaikoNoCheck"
        Me.radZaikoNoCheck.Size = New System.Drawing.Size(67, 17)
        Me.radZaikoNoCheck.TabIndex = 2
        Me.radZaikoNoCheck.TabStop = True
        Me.radZaikoNoCheck.Text = "無条件"
        Me.radZaikoNoCheck.UseVisualStyleBackColor = True
        '
        'radZaikoKoe
        '
        Me.radZaikoKoe.AutoSize = True
        Me.radZaikoKoe.Location = New System.Drawing.Point(159, 1)
        Me.radZaikoKoe.Name = "radZaikoKoe"
        Me.radZaikoKoe.Size = New System.Drawing.Size(123, 17)
        Me.radZaikoKoe.TabIndex = 1
        Me.radZaikoKoe.TabStop = True
        Me.radZaikoKoe.Text = "最大在庫超のみ"
        Me.radZaikoKoe.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(21, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 19)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "在庫状態"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKotei
        '
        Me.lblKotei.AutoSize = True
        Me.lblKotei.Location = New System.Drawing.Point(6, 11)
        Me.lblKotei.Name = "lblKotei"
        Me.lblKotei.Size = New System.Drawing.Size(63, 13)
        Me.lblKotei.TabIndex = 0
        Me.lblKotei.Text = "固定条件"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(21, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "除外項目"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkJogai_StartZan0
        '
        Me.chkJogai_StartZan0.AutoSize = True
        Me.chkJogai_StartZan0.Location = New System.Drawing.Point(277, 58)
        Me.chkJogai_StartZan0.Name = "chkJogai_StartZan0"
        Me.chkJogai_StartZan0.Size = New System.Drawing.Size(124, 17)
        Me.chkJogai_StartZan0.TabIndex = 4
        Me.chkJogai_StartZan0.Text = "繰越数量０除外"
        Me.chkJogai_StartZan0.UseVisualStyleBackColor = True
        '
        'chkJogai_Hassei0
        '
        Me.chkJogai_Hassei0.AutoSize = True
        Me.chkJogai_Hassei0.Location = New System.Drawing.Point(147, 58)
        Me.chkJogai_Hassei0.Name = "chkJogai_Hassei0"
        Me.chkJogai_Hassei0.Size = New System.Drawing.Size(124, 17)
        Me.chkJogai_Hassei0.TabIndex = 3
        Me.chkJogai_Hassei0.Text = "発生数量０除外"
        Me.chkJogai_Hassei0.UseVisualStyleBackColor = True
        '
        'pnlTudo
        '
        Me.pnlTudo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTudo.Controls.Add(Me.Label14)
        Me.pnlTudo.Controls.Add(Me.Label12)
        Me.pnlTudo.Controls.Add(Me.Label13)
        Me.pnlTudo.Controls.Add(Me.Label11)
        Me.pnlTudo.Controls.Add(Me.Label9)
        Me.pnlTudo.Controls.Add(Me.lblBnrNm)
        Me.pnlTudo.Controls.Add(Me.txtBnrCd6)
        Me.pnlTudo.Controls.Add(Me.txtBnrCd4)
        Me.pnlTudo.Controls.Add(Me.txtBnrCd5)
        Me.pnlTudo.Controls.Add(Me.txtBnrCd3)
        Me.pnlTudo.Controls.Add(Me.txtBnrCd2)
        Me.pnlTudo.Controls.Add(Me.txtBnrCd1)
        Me.pnlTudo.Controls.Add(Me.Label7)
        Me.pnlTudo.Controls.Add(Me.Label6)
        Me.pnlTudo.Controls.Add(Me.txtLastUriYmd)
        Me.pnlTudo.Controls.Add(Me.Label3)
        Me.pnlTudo.Controls.Add(Me.txtLastSirYmd)
        Me.pnlTudo.Controls.Add(Me.Label2)
        Me.pnlTudo.Controls.Add(Me.cboJigyou)
        Me.pnlTudo.Controls.Add(Me.Label8)
        Me.pnlTudo.Controls.Add(Me.Label5)
        Me.pnlTudo.Controls.Add(Me.Label10)
        Me.pnlTudo.Controls.Add(Me.txtKeta)
        Me.pnlTudo.Controls.Add(Me.txtHinKbn1)
        Me.pnlTudo.Controls.Add(Me.txtHinKbn2)
        Me.pnlTudo.Controls.Add(Me.txtHinKbn3)
        Me.pnlTudo.Controls.Add(Me.lblHinKbnNm5)
        Me.pnlTudo.Controls.Add(Me.txtHinKbn4)
        Me.pnlTudo.Controls.Add(Me.lblHinKbnNm4)
        Me.pnlTudo.Controls.Add(Me.txtHinKbn5)
        Me.pnlTudo.Controls.Add(Me.lblHinKbnNm3)
        Me.pnlTudo.Controls.Add(Me.lblHinKbnNm2)
        Me.pnlTudo.Controls.Add(Me.lblHinKbnNm1)
        Me.pnlTudo.Controls.Add(Me.Label39)
        Me.pnlTudo.Controls.Add(Me.Label15)
        Me.pnlTudo.Controls.Add(Me.lblTudoSitei)
        Me.pnlTudo.Location = New System.Drawing.Point(2, 3)
        Me.pnlTudo.Name = "pnlTudo"
        Me.pnlTudo.Size = New System.Drawing.Size(687, 161)
        Me.pnlTudo.TabIndex = 0
        Me.pnlTudo.TabStop = True
        Me.pnlTudo.Tag = ""
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(384, 113)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(147, 13)
        Me.Label14.TabIndex = 33
        Me.Label14.Text = "商品分類名６７８９０"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(384, 94)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(147, 13)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "商品分類名６７８９０"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(153, 110)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(147, 13)
        Me.Label13.TabIndex = 33
        Me.Label13.Text = "商品分類名６７８９０"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(153, 91)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(147, 13)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "商品分類名６７８９０"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(384, 75)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(147, 13)
        Me.Label9.TabIndex = 33
        Me.Label9.Text = "商品分類名６７８９０"
        '
        'lblBnrNm
        '
        Me.lblBnrNm.AutoSize = True
        Me.lblBnrNm.Location = New System.Drawing.Point(153, 72)
        Me.lblBnrNm.Name = "lblBnrNm"
        Me.lblBnrNm.Size = New System.Drawing.Size(147, 13)
        Me.lblBnrNm.TabIndex = 33
        Me.lblBnrNm.Text = "商品分類名６７８９０"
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
        Me.txtBnrCd6.Location = New System.Drawing.Point(329, 110)
        Me.txtBnrCd6.MaxLength = 4
        Me.txtBnrCd6.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtBnrCd6.Name = "txtBnrCd6"
        Me.txtBnrCd6.orgInvalidCdClear = True
        Me.txtBnrCd6.orgLabelNm1 = Nothing
        Me.txtBnrCd6.orgLabelNm2 = Nothing
        Me.txtBnrCd6.orgLabelRm = Me.Label14
        Me.txtBnrCd6.orgNeedKeyDownSansyo = True
        Me.txtBnrCd6.orgNeedValidCheck = True
        Me.txtBnrCd6.orgNeedZaikoYou = False
        Me.txtBnrCd6.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd6.orgTargetMaster = MiteRio.Ctl_GcCdBox.CdBoxMstType.HinBnr6
        Me.txtBnrCd6.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd6.TabIndex = 14
        Me.txtBnrCd6.Text = "1234"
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
        Me.txtBnrCd4.Location = New System.Drawing.Point(329, 91)
        Me.txtBnrCd4.MaxLength = 4
        Me.txtBnrCd4.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtBnrCd4.Name = "txtBnrCd4"
        Me.txtBnrCd4.orgInvalidCdClear = True
        Me.txtBnrCd4.orgLabelNm1 = Nothing
        Me.txtBnrCd4.orgLabelNm2 = Nothing
        Me.txtBnrCd4.orgLabelRm = Me.Label12
        Me.txtBnrCd4.orgNeedKeyDownSansyo = True
        Me.txtBnrCd4.orgNeedValidCheck = True
        Me.txtBnrCd4.orgNeedZaikoYou = False
        Me.txtBnrCd4.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd4.orgTargetMaster = MiteRio.Ctl_GcCdBox.CdBoxMstType.HinBnr4
        Me.txtBnrCd4.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd4.TabIndex = 12
        Me.txtBnrCd4.Text = "1234"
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
        Me.txtBnrCd5.Location = New System.Drawing.Point(98, 107)
        Me.txtBnrCd5.MaxLength = 4
        Me.txtBnrCd5.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtBnrCd5.Name = "txtBnrCd5"
        Me.txtBnrCd5.orgInvalidCdClear = True
        Me.txtBnrCd5.orgLabelNm1 = Nothing
        Me.txtBnrCd5.orgLabelNm2 = Nothing
        Me.txtBnrCd5.orgLabelRm = Me.Label13
        Me.txtBnrCd5.orgNeedKeyDownSansyo = True
        Me.txtBnrCd5.orgNeedValidCheck = True
        Me.txtBnrCd5.orgNeedZaikoYou = False
        Me.txtBnrCd5.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd5.orgTargetMaster = MiteRio.Ctl_GcCdBox.CdBoxMstType.HinBnr5
        Me.txtBnrCd5.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd5.TabIndex = 13
        Me.txtBnrCd5.Text = "1234"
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
        Me.txtBnrCd3.Location = New System.Drawing.Point(98, 88)
        Me.txtBnrCd3.MaxLength = 4
        Me.txtBnrCd3.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtBnrCd3.Name = "txtBnrCd3"
        Me.txtBnrCd3.orgInvalidCdClear = True
        Me.txtBnrCd3.orgLabelNm1 = Nothing
        Me.txtBnrCd3.orgLabelNm2 = Nothing
        Me.txtBnrCd3.orgLabelRm = Me.Label11
        Me.txtBnrCd3.orgNeedKeyDownSansyo = True
        Me.txtBnrCd3.orgNeedValidCheck = True
        Me.txtBnrCd3.orgNeedZaikoYou = False
        Me.txtBnrCd3.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd3.orgTargetMaster = MiteRio.Ctl_GcCdBox.CdBoxMstType.HinBnr3
        Me.txtBnrCd3.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd3.TabIndex = 11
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
        Me.txtBnrCd2.Location = New System.Drawing.Point(329, 72)
        Me.txtBnrCd2.MaxLength = 4
        Me.txtBnrCd2.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtBnrCd2.Name = "txtBnrCd2"
        Me.txtBnrCd2.orgInvalidCdClear = True
        Me.txtBnrCd2.orgLabelNm1 = Nothing
        Me.txtBnrCd2.orgLabelNm2 = Nothing
        Me.txtBnrCd2.orgLabelRm = Me.Label9
        Me.txtBnrCd2.orgNeedKeyDownSansyo = True
        Me.txtBnrCd2.orgNeedValidCheck = True
        Me.txtBnrCd2.orgNeedZaikoYou = False
        Me.txtBnrCd2.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd2.orgTargetMaster = MiteRio.Ctl_GcCdBox.CdBoxMstType.HinBnr2
        Me.txtBnrCd2.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd2.TabIndex = 10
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
        Me.txtBnrCd1.Location = New System.Drawing.Point(98, 69)
        Me.txtBnrCd1.MaxLength = 4
        Me.txtBnrCd1.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtBnrCd1.Name = "txtBnrCd1"
        Me.txtBnrCd1.orgInvalidCdClear = True
        Me.txtBnrCd1.orgLabelNm1 = Nothing
        Me.txtBnrCd1.orgLabelNm2 = Nothing
        Me.txtBnrCd1.orgLabelRm = Me.lblBnrNm
        Me.txtBnrCd1.orgNeedKeyDownSansyo = True
        Me.txtBnrCd1.orgNeedValidCheck = True
        Me.txtBnrCd1.orgNeedZaikoYou = False
        Me.txtBnrCd1.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        Me.txtBnrCd1.orgTargetMaster = MiteRio.Ctl_GcCdBox.CdBoxMstType.HinBnr1
        Me.txtBnrCd1.Size = New System.Drawing.Size(54, 19)
        Me.txtBnrCd1.TabIndex = 9
        Me.txtBnrCd1.Text = "1234"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(22, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(77, 19)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "分類"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(622, 27)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "以前"
        Me.Label6.Visible = False
        '
        'txtLastUriYmd
        '
        Me.txtLastUriYmd.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtLastUriYmd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtLastUriYmd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtLastUriYmd.HighlightText = GrapeCity.Win.Editors.HighlightText.All
        Me.txtLastUriYmd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtLastUriYmd.Location = New System.Drawing.Point(302, -1)
        Me.txtLastUriYmd.Name = "txtLastUriYmd"
        Me.txtLastUriYmd.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.RevertValue
        Me.txtLastUriYmd.orgMaxValue = "9999/12/31"
        Me.txtLastUriYmd.orgMinValue = "0001/01/01"
        Me.txtLastUriYmd.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtLastUriYmd.Size = New System.Drawing.Size(99, 19)
        Me.txtLastUriYmd.TabIndex = 8
        Me.txtLastUriYmd.Value = New Date(2010, 7, 5, 14, 3, 52, 0)
        Me.txtLastUriYmd.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(177, -1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(125, 19)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "最終売上日"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label3.Visible = False
        '
        'txtLastSirYmd
        '
        Me.txtLastSirYmd.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtLastSirYmd.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtLastSirYmd.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtLastSirYmd.HighlightText = GrapeCity.Win.Editors.HighlightText.All
        Me.txtLastSirYmd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtLastSirYmd.Location = New System.Drawing.Point(517, 24)
        Me.txtLastSirYmd.Name = "txtLastSirYmd"
        Me.txtLastSirYmd.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.RevertValue
        Me.txtLastSirYmd.orgMaxValue = "9999/12/31"
        Me.txtLastSirYmd.orgMinValue = "0001/01/01"
        Me.txtLastSirYmd.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtLastSirYmd.Size = New System.Drawing.Size(99, 19)
        Me.txtLastSirYmd.TabIndex = 7
        Me.txtLastSirYmd.Value = New Date(2010, 7, 5, 14, 3, 52, 0)
        Me.txtLastSirYmd.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(392, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(125, 19)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "最終仕入日"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label2.Visible = False
        '
        'cboJigyou
        '
        Me.cboJigyou.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.cboJigyou.ContentAlignment = System.Drawing.ContentAlignment.MiddleLeft
        Me.cboJigyou.DropDown.AllowResize = False
        Me.cboJigyou.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboJigyou.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.cboJigyou.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboJigyou.ListHeaderPane.Visible = False
        Me.cboJigyou.Location = New System.Drawing.Point(146, 25)
        Me.cboJigyou.Name = "cboJigyou"
        Me.cboJigyou.Padding = New System.Windows.Forms.Padding(1, 0, 1, 1)
        Me.cboJigyou.Size = New System.Drawing.Size(126, 19)
        Me.cboJigyou.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(383, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(125, 19)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "商品コードの頭"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label8.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(407, 2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "以前"
        Me.Label5.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(540, 11)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(77, 13)
        Me.Label10.TabIndex = 25
        Me.Label10.Text = "桁集計出力"
        Me.Label10.Visible = False
        '
        'txtKeta
        '
        Me.txtKeta.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtKeta.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtKeta.BackColor = System.Drawing.Color.White
        Me.txtKeta.ContentAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.txtKeta.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtKeta.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtKeta.ForeColor = System.Drawing.Color.Black
        Me.txtKeta.Format = "9"
        Me.txtKeta.HighlightText = True
        Me.txtKeta.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtKeta.Location = New System.Drawing.Point(508, 8)
        Me.txtKeta.MaxLength = 2
        Me.txtKeta.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtKeta.Name = "txtKeta"
        Me.txtKeta.Size = New System.Drawing.Size(20, 19)
        Me.txtKeta.TabIndex = 6
        Me.txtKeta.Visible = False
        '
        'txtHinKbn1
        '
        Me.txtHinKbn1.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtHinKbn1.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtHinKbn1.BackColor = System.Drawing.Color.White
        Me.txtHinKbn1.ContentAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.txtHinKbn1.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtHinKbn1.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtHinKbn1.ForeColor = System.Drawing.Color.Black
        Me.txtHinKbn1.Format = "H"
        Me.txtHinKbn1.HighlightText = True
        Me.txtHinKbn1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtHinKbn1.Location = New System.Drawing.Point(180, 47)
        Me.txtHinKbn1.MaxLength = 1
        Me.txtHinKbn1.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtHinKbn1.Name = "txtHinKbn1"
        Me.txtHinKbn1.Size = New System.Drawing.Size(20, 19)
        Me.txtHinKbn1.TabIndex = 1
        '
        'txtHinKbn2
        '
        Me.txtHinKbn2.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtHinKbn2.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtHinKbn2.ContentAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.txtHinKbn2.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtHinKbn2.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtHinKbn2.Format = "H"
        Me.txtHinKbn2.HighlightText = True
        Me.txtHinKbn2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtHinKbn2.Location = New System.Drawing.Point(290, 47)
        Me.txtHinKbn2.MaxLength = 1
        Me.txtHinKbn2.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtHinKbn2.Name = "txtHinKbn2"
        Me.txtHinKbn2.Size = New System.Drawing.Size(20, 19)
        Me.txtHinKbn2.TabIndex = 2
        '
        'txtHinKbn3
        '
        Me.txtHinKbn3.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtHinKbn3.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtHinKbn3.ContentAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.txtHinKbn3.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtHinKbn3.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtHinKbn3.Format = "H"
        Me.txtHinKbn3.HighlightText = True
        Me.txtHinKbn3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtHinKbn3.Location = New System.Drawing.Point(404, 47)
        Me.txtHinKbn3.MaxLength = 1
        Me.txtHinKbn3.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtHinKbn3.Name = "txtHinKbn3"
        Me.txtHinKbn3.Size = New System.Drawing.Size(20, 19)
        Me.txtHinKbn3.TabIndex = 3
        '
        'lblHinKbnNm5
        '
        Me.lblHinKbnNm5.AutoSize = True
        Me.lblHinKbnNm5.Location = New System.Drawing.Point(562, 50)
        Me.lblHinKbnNm5.Name = "lblHinKbnNm5"
        Me.lblHinKbnNm5.Size = New System.Drawing.Size(77, 13)
        Me.lblHinKbnNm5.TabIndex = 20
        Me.lblHinKbnNm5.Text = "ＫＫＫＫＱ"
        '
        'txtHinKbn4
        '
        Me.txtHinKbn4.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtHinKbn4.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtHinKbn4.ContentAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.txtHinKbn4.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtHinKbn4.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtHinKbn4.Format = "H"
        Me.txtHinKbn4.HighlightText = True
        Me.txtHinKbn4.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtHinKbn4.Location = New System.Drawing.Point(523, 47)
        Me.txtHinKbn4.MaxLength = 1
        Me.txtHinKbn4.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtHinKbn4.Name = "txtHinKbn4"
        Me.txtHinKbn4.Size = New System.Drawing.Size(20, 19)
        Me.txtHinKbn4.TabIndex = 4
        '
        'lblHinKbnNm4
        '
        Me.lblHinKbnNm4.AutoSize = True
        Me.lblHinKbnNm4.Location = New System.Drawing.Point(440, 50)
        Me.lblHinKbnNm4.Name = "lblHinKbnNm4"
        Me.lblHinKbnNm4.Size = New System.Drawing.Size(77, 13)
        Me.lblHinKbnNm4.TabIndex = 22
        Me.lblHinKbnNm4.Text = "ＫＫＫＫＱ"
        '
        'txtHinKbn5
        '
        Me.txtHinKbn5.AcceptsCrLf = GrapeCity.Win.Editors.CrLfMode.Cut
        Me.txtHinKbn5.AcceptsTabChar = GrapeCity.Win.Editors.TabCharMode.Cut
        Me.txtHinKbn5.ContentAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.txtHinKbn5.Ellipsis = GrapeCity.Win.Editors.EllipsisMode.EllipsisEnd
        Me.txtHinKbn5.FlatStyle = GrapeCity.Win.Editors.FlatStyleEx.Popup
        Me.txtHinKbn5.Format = "H"
        Me.txtHinKbn5.HighlightText = True
        Me.txtHinKbn5.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtHinKbn5.Location = New System.Drawing.Point(645, 47)
        Me.txtHinKbn5.MaxLength = 1
        Me.txtHinKbn5.MaxLengthUnit = GrapeCity.Win.Editors.LengthUnit.Byte
        Me.txtHinKbn5.Name = "txtHinKbn5"
        Me.txtHinKbn5.Size = New System.Drawing.Size(20, 19)
        Me.txtHinKbn5.TabIndex = 5
        '
        'lblHinKbnNm3
        '
        Me.lblHinKbnNm3.AutoSize = True
        Me.lblHinKbnNm3.Location = New System.Drawing.Point(325, 50)
        Me.lblHinKbnNm3.Name = "lblHinKbnNm3"
        Me.lblHinKbnNm3.Size = New System.Drawing.Size(77, 13)
        Me.lblHinKbnNm3.TabIndex = 23
        Me.lblHinKbnNm3.Text = "ＫＫＫＫＱ"
        '
        'lblHinKbnNm2
        '
        Me.lblHinKbnNm2.AutoSize = True
        Me.lblHinKbnNm2.Location = New System.Drawing.Point(210, 50)
        Me.lblHinKbnNm2.Name = "lblHinKbnNm2"
        Me.lblHinKbnNm2.Size = New System.Drawing.Size(77, 13)
        Me.lblHinKbnNm2.TabIndex = 21
        Me.lblHinKbnNm2.Text = "ＫＫＫＫＱ"
        '
        'lblHinKbnNm1
        '
        Me.lblHinKbnNm1.AutoSize = True
        Me.lblHinKbnNm1.Location = New System.Drawing.Point(102, 50)
        Me.lblHinKbnNm1.Name = "lblHinKbnNm1"
        Me.lblHinKbnNm1.Size = New System.Drawing.Size(77, 13)
        Me.lblHinKbnNm1.TabIndex = 19
        Me.lblHinKbnNm1.Text = "ＫＫＫＫＱ"
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(21, 47)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(77, 19)
        Me.Label39.TabIndex = 15
        Me.Label39.Text = "商品区分"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(21, 25)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(125, 19)
        Me.Label15.TabIndex = 10
        Me.Label15.Text = "倉庫の事業所"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTudoSitei
        '
        Me.lblTudoSitei.AutoSize = True
        Me.lblTudoSitei.Location = New System.Drawing.Point(6, 8)
        Me.lblTudoSitei.Name = "lblTudoSitei"
        Me.lblTudoSitei.Size = New System.Drawing.Size(63, 13)
        Me.lblTudoSitei.TabIndex = 0
        Me.lblTudoSitei.Text = "都度指定"
        '
        'FRM_LZ11_002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(698, 358)
        Me.Controls.Add(Me.pnlPrinter)
        Me.Controls.Add(Me.pnlKotei)
        Me.Controls.Add(Me.pnlTudo)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_LZ11_002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "商品在庫一覧表　詳細設定"
        Me.pnlPrinter.ResumeLayout(False)
        Me.pnlPrinter.PerformLayout()
        CType(Me.cboPrinter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlKotei.ResumeLayout(False)
        Me.pnlKotei.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlTudo.ResumeLayout(False)
        Me.pnlTudo.PerformLayout()
        CType(Me.txtBnrCd6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBnrCd4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBnrCd5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBnrCd3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBnrCd2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBnrCd1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLastUriYmd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLastSirYmd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboJigyou, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtKeta, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHinKbn1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHinKbn2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHinKbn3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHinKbn4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHinKbn5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkJogai_Hassei0 As MiteRio.Ctl_ColorCheck
    Friend WithEvents pnlPrinter As System.Windows.Forms.Panel
    Friend WithEvents cboPrinter As MiteRio.Ctl_GcColorCombo
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents lblNoUsed14 As System.Windows.Forms.Label
    Friend WithEvents lblPrinter As System.Windows.Forms.Label
    Friend WithEvents pnlKotei As System.Windows.Forms.Panel
    Friend WithEvents lblKotei As System.Windows.Forms.Label
    Friend WithEvents pnlTudo As System.Windows.Forms.Panel
    Friend WithEvents lblTudoSitei As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtHinKbn1 As MiteRio.Ctl_GcColorText
    Friend WithEvents txtHinKbn2 As MiteRio.Ctl_GcColorText
    Friend WithEvents txtHinKbn3 As MiteRio.Ctl_GcColorText
    Friend WithEvents lblHinKbnNm5 As System.Windows.Forms.Label
    Friend WithEvents txtHinKbn4 As MiteRio.Ctl_GcColorText
    Friend WithEvents lblHinKbnNm4 As System.Windows.Forms.Label
    Friend WithEvents txtHinKbn5 As MiteRio.Ctl_GcColorText
    Friend WithEvents lblHinKbnNm3 As System.Windows.Forms.Label
    Friend WithEvents lblHinKbnNm2 As System.Windows.Forms.Label
    Friend WithEvents lblHinKbnNm1 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkJogai_StartZan0 As MiteRio.Ctl_ColorCheck
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents radZaikoWare As MiteRio.Ctl_ColorRadio
    Friend WithEvents radZaikoNoCheck As MiteRio.Ctl_ColorRadio
    Friend WithEvents radZaikoKoe As MiteRio.Ctl_ColorRadio
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkJogai_EndZan0 As MiteRio.Ctl_ColorCheck
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtKeta As MiteRio.Ctl_GcColorText
    Friend WithEvents cboJigyou As MiteRio.Ctl_GcColorCombo
    Friend WithEvents chkJogai_All0 As MiteRio.Ctl_ColorCheck
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtLastUriYmd As MiteRio.Ctl_GcColorDate
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLastSirYmd As MiteRio.Ctl_GcColorDate
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblBnrNm As System.Windows.Forms.Label
    Friend WithEvents txtBnrCd6 As MiteRio.Ctl_GcCdBox
    Friend WithEvents txtBnrCd4 As MiteRio.Ctl_GcCdBox
    Friend WithEvents txtBnrCd5 As MiteRio.Ctl_GcCdBox
    Friend WithEvents txtBnrCd3 As MiteRio.Ctl_GcCdBox
    Friend WithEvents txtBnrCd2 As MiteRio.Ctl_GcCdBox
    Friend WithEvents txtBnrCd1 As MiteRio.Ctl_GcCdBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class

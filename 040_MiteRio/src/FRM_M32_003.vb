''' <summary>
''' 締切形式（一覧の「変更、確認」）：締切形式・締日・回収方法と中間決算・本決算を m_* で受け取り、
''' 変えたものを m_* に返す（OK）。
''' </summary>
Public Class FRM_M32_003
    Inherits Form

    ''' <summary>
    ''' The caller fills the m_* fields before ShowDialog. They are overwritten only when OK passes
    ''' every check, so after Cancel they keep the caller's values.
    ''' </summary>
    Public m_SIME_TYPE As Integer
    Public m_KAISYU_CD_TUDO As String = ""
    Public m_KAISYU_NM_TUDO As String = ""
    Public m_SIME_YMD1 As Integer
    Public m_KAISYU_CD1 As String = ""
    Public m_KAISYU_NM1 As String = ""
    Public m_SIME_YMD2 As Integer
    Public m_KAISYU_CD2 As String = ""
    Public m_KAISYU_NM2 As String = ""
    Public m_SIME_YMD3 As Integer
    Public m_KAISYU_CD3 As String = ""
    Public m_KAISYU_NM3 As String = ""
    ''' <summary>
    ''' Month and day as four characters, MM then DD; Load splits them with Left and Right, and OK
    ''' joins the two combo texts.
    ''' </summary>
    Public m_CHUKET_MD As String = ""
    Public m_CHUKET_KAISYU_CD As String = ""
    Public m_CHUKET_KAISYU_NM As String = ""
    Public m_HONKET_MD As String = ""
    Public m_HONKET_KAISYU_CD As String = ""
    Public m_HONKET_KAISYU_NM As String = ""

    Friend WithEvents radSimeTuki As Ctl_ColorRadio
    Friend WithEvents radSimeSyu As Ctl_ColorRadio
    Friend WithEvents radSimeTudo As Ctl_ColorRadio
    Friend WithEvents cboSimeYmd1 As Ctl_GcColorCombo
    Friend WithEvents cboSimeYmd2 As Ctl_GcColorCombo
    Friend WithEvents cboSimeYmd3 As Ctl_GcColorCombo
    Friend WithEvents cboChuketM As Ctl_GcColorCombo
    Friend WithEvents cboChuketD As Ctl_GcColorCombo
    Friend WithEvents cboHonketM As Ctl_GcColorCombo
    Friend WithEvents cboHonketD As Ctl_GcColorCombo
    Friend WithEvents txtKaisyuCdTudo As Ctl_GcCdBox
    Friend WithEvents txtKaisyuCd1 As Ctl_GcCdBox
    Friend WithEvents txtKaisyuCd2 As Ctl_GcCdBox
    Friend WithEvents txtKaisyuCd3 As Ctl_GcCdBox
    Friend WithEvents txtChuketKaisyuCd As Ctl_GcCdBox
    Friend WithEvents txtHonketKaisyuCd As Ctl_GcCdBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Private pnlSime As Panel
    Private lblKaisyuNmTudo As Label
    Private lblKaisyuNm1 As Label
    Private lblKaisyuNm2 As Label
    Private lblKaisyuNm3 As Label
    Private lblChuketKaisyuNm As Label
    Private lblHonketKaisyuNm As Label

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Dim y As Integer = 12
        AddTitle("締切形式", 12, y)
        Me.pnlSime = New Panel()
        Me.pnlSime.SetBounds(110, y - 3, 260, 24)
        Me.Controls.Add(Me.pnlSime)
        Me.radSimeTuki = NewRadio("radSimeTuki", "月締", 0, 68)
        Me.radSimeSyu = NewRadio("radSimeSyu", "週締", 70, 68)
        Me.radSimeTudo = NewRadio("radSimeTudo", "都度請求", 140, 110)
        y += 30
        AddTitle("回収方法(都度)", 12, y)
        Me.txtKaisyuCdTudo = NewKaisyu("txtKaisyuCdTudo", 110, y, Me.lblKaisyuNmTudo)
        y += 30
        AddTitle("締日１", 12, y)
        Me.cboSimeYmd1 = NewCombo("cboSimeYmd1", 110, y, 56)
        Me.txtKaisyuCd1 = NewKaisyu("txtKaisyuCd1", 176, y, Me.lblKaisyuNm1)
        y += 30
        AddTitle("締日２", 12, y)
        Me.cboSimeYmd2 = NewCombo("cboSimeYmd2", 110, y, 56)
        Me.txtKaisyuCd2 = NewKaisyu("txtKaisyuCd2", 176, y, Me.lblKaisyuNm2)
        y += 30
        AddTitle("締日３", 12, y)
        Me.cboSimeYmd3 = NewCombo("cboSimeYmd3", 110, y, 56)
        Me.txtKaisyuCd3 = NewKaisyu("txtKaisyuCd3", 176, y, Me.lblKaisyuNm3)
        y += 30
        AddTitle("中間決算", 12, y)
        Me.cboChuketM = NewMonthDay("cboChuketM", 12, 110, y)
        Me.cboChuketD = NewMonthDay("cboChuketD", 27, 176, y)
        Me.txtChuketKaisyuCd = NewKaisyu("txtChuketKaisyuCd", 242, y, Me.lblChuketKaisyuNm)
        y += 30
        AddTitle("本決算", 12, y)
        Me.cboHonketM = NewMonthDay("cboHonketM", 12, 110, y)
        Me.cboHonketD = NewMonthDay("cboHonketD", 27, 176, y)
        Me.txtHonketKaisyuCd = NewKaisyu("txtHonketKaisyuCd", 242, y, Me.lblHonketKaisyuNm)
        y += 40
        Me.btnOK = New Button()
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Text = "OK"
        Me.btnOK.SetBounds(330, y, 84, 30)
        Me.btnCancel = New Button()
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.SetBounds(420, y, 84, 30)
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)

        Me.Name = "FRM_M32_003"
        Me.Text = "得意先登録　締切形式"
        Me.Font = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.ClientSize = New Size(516, y + 42)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.CancelButton = Me.btnCancel
        Me.ResumeLayout(False)
    End Sub

    Private Sub AddTitle(ByVal PI_Text As String, ByVal PI_X As Integer, ByVal PI_Y As Integer)
        Dim lbl As New Label()
        lbl.Text = PI_Text
        ' Shifted down 3 so the 18-high text sits level with the 22-high inputs beside it.
        lbl.SetBounds(PI_X, PI_Y + 3, 96, 18)
        Me.Controls.Add(lbl)
    End Sub

    Private Function NewRadio(ByVal PI_Name As String, ByVal PI_Text As String, ByVal PI_X As Integer, ByVal PI_Width As Integer) As Ctl_ColorRadio
        Dim rad As New Ctl_ColorRadio()
        rad.Name = PI_Name
        rad.Text = PI_Text
        rad.SetBounds(PI_X, 2, PI_Width, 20)
        Me.pnlSime.Controls.Add(rad)
        Return rad
    End Function

    Private Function NewCombo(ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Width As Integer) As Ctl_GcColorCombo
        Dim cbo As New Ctl_GcColorCombo()
        cbo.Name = PI_Name
        ' DropDownList limits the choice to the listed items.
        cbo.DropDownStyle = ComboBoxStyle.DropDownList
        cbo.SetBounds(PI_X, PI_Y, PI_Width, 22)
        Me.Controls.Add(cbo)
        Return cbo
    End Function

    ''' <summary>月（01～12）または日（01～27、99）。先頭は空白（指定なし）</summary>
    Private Function NewMonthDay(ByVal PI_Name As String, ByVal PI_Max As Integer, ByVal PI_X As Integer, ByVal PI_Y As Integer) As Ctl_GcColorCombo
        Dim cbo As Ctl_GcColorCombo = NewCombo(PI_Name, PI_X, PI_Y, 56)
        cbo.AddList("  ", "  ")
        For i As Integer = 1 To PI_Max
            cbo.AddList(i.ToString("00"), i.ToString("00"))
        Next
        ' PI_Max 12 means a month list. Any other maximum is a day list that gets 99 as well, e.g.
        ' 27 gives blank, 01 to 27 and 99, 29 items in all.
        If PI_Max <> 12 Then cbo.AddList("99", "99")
        Return cbo
    End Function

    ''' <summary>回収方法のコードと、その右の名称</summary>
    Private Function NewKaisyu(ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByRef PO_Label As Label) As Ctl_GcCdBox
        Dim box As New Ctl_GcCdBox()
        box.Name = PI_Name
        box.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Kaisyu
        box.Format = gusrEditerCharSet_MstCd.Format
        box.ImeMode = gusrEditerCharSet_MstCd.ImeMode
        box.SetBounds(PI_X, PI_Y, 70, 22)
        PO_Label = New Label()
        PO_Label.BorderStyle = BorderStyle.FixedSingle
        PO_Label.SetBounds(PI_X + 74, PI_Y, 180, 22)
        PO_Label.TextAlign = ContentAlignment.MiddleLeft
        ' Links the code box to its name label.
        box.orgLabelNm1 = PO_Label
        Me.Controls.Add(box)
        Me.Controls.Add(PO_Label)
        Return box
    End Function

    Private Sub FRM_M32_003_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Checking a radio here raises the type handler, which clears every collection code and
        ' the settlement combos. The saved values must therefore be loaded after this Select. An
        ' unknown type falls back to 月締.
        Select Case m_SIME_TYPE
            Case FKDef.genmSimeType.Syu : radSimeSyu.Checked = True
            Case FKDef.genmSimeType.Tudo : radSimeTudo.Checked = True
            Case Else : radSimeTuki.Checked = True
        End Select
        ' The day lists must match the chosen type before the saved days are selected in them.
        SetSimeList()
        FK04_GetComboSelectIndex(cboSimeYmd1, CStr(m_SIME_YMD1), True, 0, 1)
        FK04_GetComboSelectIndex(cboSimeYmd2, CStr(m_SIME_YMD2), True, 0, 1)
        FK04_GetComboSelectIndex(cboSimeYmd3, CStr(m_SIME_YMD3), True, 0, 1)
        ' "0399" splits into month "03" and day "99".
        FK04_GetComboSelectIndex(cboChuketM, Strings.Left(m_CHUKET_MD, 2), True, 0, 1)
        FK04_GetComboSelectIndex(cboChuketD, Strings.Right(m_CHUKET_MD, 2), True, 0, 1)
        FK04_GetComboSelectIndex(cboHonketM, Strings.Left(m_HONKET_MD, 2), True, 0, 1)
        FK04_GetComboSelectIndex(cboHonketD, Strings.Right(m_HONKET_MD, 2), True, 0, 1)
        SetKaisyu(txtKaisyuCdTudo, lblKaisyuNmTudo, m_KAISYU_CD_TUDO, m_KAISYU_NM_TUDO)
        SetKaisyu(txtKaisyuCd1, lblKaisyuNm1, m_KAISYU_CD1, m_KAISYU_NM1)
        SetKaisyu(txtKaisyuCd2, lblKaisyuNm2, m_KAISYU_CD2, m_KAISYU_NM2)
        SetKaisyu(txtKaisyuCd3, lblKaisyuNm3, m_KAISYU_CD3, m_KAISYU_NM3)
        SetKaisyu(txtChuketKaisyuCd, lblChuketKaisyuNm, m_CHUKET_KAISYU_CD, m_CHUKET_KAISYU_NM)
        SetKaisyu(txtHonketKaisyuCd, lblHonketKaisyuNm, m_HONKET_KAISYU_CD, m_HONKET_KAISYU_NM)
        SetStatus()
    End Sub

    Private Sub SetKaisyu(ByVal PI_Box As Ctl_GcCdBox, ByVal PI_Lbl As Label, ByVal PI_Cd As String, ByVal PI_Nm As String)
        ' Null is treated as empty before trimming.
        PI_Box.Text = If(PI_Cd, "").Trim()
        PI_Lbl.Text = If(PI_Nm, "").Trim()
    End Sub

    ''' <summary>締切形式を変えたときは締日の選択肢を作り直し、回収方法を消す</summary>
    Private Sub radSimeTuki_CheckedChanged(sender As Object, e As EventArgs) Handles radSimeTuki.CheckedChanged, radSimeSyu.CheckedChanged, radSimeTudo.CheckedChanged
        If Not CType(sender, RadioButton).Checked Then Exit Sub
        SetSimeList()
        ' Changing the type discards all collection methods and both settlement dates, so values
        ' chosen for one type do not carry over to another.
        For Each box As Ctl_GcCdBox In New Ctl_GcCdBox() {txtKaisyuCdTudo, txtKaisyuCd1, txtKaisyuCd2, txtKaisyuCd3, txtChuketKaisyuCd, txtHonketKaisyuCd}
            box.Text = ""
            box.CdCheck()
        Next
        cboChuketM.SelectedIndex = 0 : cboChuketD.SelectedIndex = 0
        cboHonketM.SelectedIndex = 0 : cboHonketD.SelectedIndex = 0
        SetStatus()
    End Sub

    ''' <summary>締日の選択肢（FK04_SetSimeYmdList）</summary>
    Private Sub SetSimeList()
        FK04_SetSimeYmdList(SimeType(), cboSimeYmd1, cboSimeYmd2, cboSimeYmd3)
    End Sub

    ''' <summary>選んだ締切形式</summary>
    Private Function SimeType() As FKDef.genmSimeType
        If radSimeTuki.Checked Then Return FKDef.genmSimeType.Tuki
        If radSimeSyu.Checked Then Return FKDef.genmSimeType.Syu
        Return FKDef.genmSimeType.Tudo
    End Function

    ''' <summary>締切形式で使う欄だけを入力可にする（週締は締日１、都度請求は都度の回収方法だけ）</summary>
    Private Sub SetStatus()
        ' 都度請求 leaves only its own collection method editable. 週締 also locks days 2 and 3. 月締
        ' opens everything except the 都度 method.
        Dim tuki As Boolean = radSimeTuki.Checked
        Dim tudo As Boolean = radSimeTudo.Checked
        For Each ctl As GrapeCity.Win.Editors.EditBase In New GrapeCity.Win.Editors.EditBase() {cboSimeYmd1, txtKaisyuCd1, cboChuketM, cboChuketD,
                                                                                                txtChuketKaisyuCd, cboHonketM, cboHonketD, txtHonketKaisyuCd}
            SetReadOnly(ctl, tudo)
        Next
        For Each ctl As GrapeCity.Win.Editors.EditBase In New GrapeCity.Win.Editors.EditBase() {cboSimeYmd2, txtKaisyuCd2, cboSimeYmd3, txtKaisyuCd3}
            SetReadOnly(ctl, Not tuki)
        Next
        SetReadOnly(txtKaisyuCdTudo, Not tudo)
    End Sub

    Private Shared Sub SetReadOnly(ByVal PI_Ctl As GrapeCity.Win.Editors.EditBase, ByVal PI_ReadOnly As Boolean)
        ' A combo is set through its own type's ReadOnly member rather than the EditBase one.
        If TypeOf PI_Ctl Is Ctl_GcColorCombo Then
            CType(PI_Ctl, Ctl_GcColorCombo).ReadOnly = PI_ReadOnly
        Else
            PI_Ctl.ReadOnly = PI_ReadOnly
        End If
        ' Read-only fields also leave the tab order.
        PI_Ctl.TabStop = Not PI_ReadOnly
    End Sub

    ''' <summary>締日は 締日1＜締日2＜締日3、使う締日・決算と都度請求には回収方法が要る（個別表示の登録と同じ）</summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim strMsg As String = ""
        Dim focus As Control = Nothing
        ' Val turns the blank entry into 0, which the checks below treat as an unused day, and
        ' "99" into 99, so month-end sorts last.
        Dim ymd1 As Integer = CInt(Val(cboSimeYmd1.Text))
        Dim ymd2 As Integer = CInt(Val(cboSimeYmd2.Text))
        Dim ymd3 As Integer = CInt(Val(cboSimeYmd3.Text))

        If radSimeTudo.Checked Then
            If txtKaisyuCdTudo.Text.Trim() = "" Then strMsg = "回収方法を指定してください" : focus = txtKaisyuCdTudo
        ElseIf (ymd2 <> 0 AndAlso ymd1 >= ymd2) OrElse (ymd3 <> 0 AndAlso ymd2 >= ymd3) Then
            strMsg = "締日は　締日1＜締日2＜締日3　でなければいけません" : focus = cboSimeYmd1
        ElseIf txtKaisyuCd1.Text.Trim() = "" Then
            strMsg = "締日１の回収方法を指定してください" : focus = txtKaisyuCd1
        ElseIf ymd2 <> 0 AndAlso txtKaisyuCd2.Text.Trim() = "" Then
            strMsg = "締日２の回収方法を指定してください" : focus = txtKaisyuCd2
        ElseIf ymd3 <> 0 AndAlso txtKaisyuCd3.Text.Trim() = "" Then
            strMsg = "締日３の回収方法を指定してください" : focus = txtKaisyuCd3
        ElseIf (cboChuketM.SelectedIndex > 0) <> (cboChuketD.SelectedIndex > 0) Then
            strMsg = "中間決算日を指定してください" : focus = cboChuketD
        ElseIf (cboHonketM.SelectedIndex > 0) <> (cboHonketD.SelectedIndex > 0) Then
            strMsg = "本決算日を指定してください" : focus = cboHonketD
        ElseIf cboChuketM.SelectedIndex > 0 AndAlso cboChuketM.SelectedIndex = cboHonketM.SelectedIndex Then
            strMsg = "中間決算と本決算の月が同じです。別の月を指定してください" : focus = cboChuketM
        ElseIf cboChuketM.SelectedIndex > 0 AndAlso txtChuketKaisyuCd.Text.Trim() = "" Then
            strMsg = "中間決算の回収方法を指定してください" : focus = txtChuketKaisyuCd
        ElseIf cboHonketM.SelectedIndex > 0 AndAlso txtHonketKaisyuCd.Text.Trim() = "" Then
            strMsg = "本決算の回収方法を指定してください" : focus = txtHonketKaisyuCd
        End If
        ' Only the first failing check is reported, and focus moves to its field.
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.ActiveControl = focus
            Exit Sub
        End If

        ' Values are copied back only after every check passes. Setting DialogResult then closes
        ' the modal form with OK.
        m_SIME_TYPE = SimeType()
        m_SIME_YMD1 = ymd1
        m_SIME_YMD2 = ymd2
        m_SIME_YMD3 = ymd3
        m_KAISYU_CD_TUDO = txtKaisyuCdTudo.Text.Trim() : m_KAISYU_NM_TUDO = lblKaisyuNmTudo.Text
        m_KAISYU_CD1 = txtKaisyuCd1.Text.Trim() : m_KAISYU_NM1 = lblKaisyuNm1.Text
        m_KAISYU_CD2 = txtKaisyuCd2.Text.Trim() : m_KAISYU_NM2 = lblKaisyuNm2.Text
        m_KAISYU_CD3 = txtKaisyuCd3.Text.Trim() : m_KAISYU_NM3 = lblKaisyuNm3.Text
        ' Joins the month and day texts into the four-character MMDD value that Load splits.
        m_CHUKET_MD = cboChuketM.Text & cboChuketD.Text
        m_CHUKET_KAISYU_CD = txtChuketKaisyuCd.Text.Trim() : m_CHUKET_KAISYU_NM = lblChuketKaisyuNm.Text
        m_HONKET_MD = cboHonketM.Text & cboHonketD.Text
        m_HONKET_KAISYU_CD = txtHonketKaisyuCd.Text.Trim() : m_HONKET_KAISYU_NM = lblHonketKaisyuNm.Text
        Me.DialogResult = DialogResult.OK
    End Sub

End Class

''' <summary>
''' 締切形式（一覧の「変更、確認」）：締切形式・締日・決済方法を m_* で受け取り、変えたものを m_* に返す（OK）。
''' </summary>
Public Class FRM_M42_003

    ''' <summary>
    ''' Set by the caller before the form is shown and read back after OK, when btnOK_Click has
    ''' rewritten every field; on Cancel or a failed check they keep their incoming values.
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

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FRM_M42_003_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call SetShortcuts(Me, Me.GcShortcut1, Nothing, True)

        ' Setting a radio here can raise CheckedChanged, which clears the code boxes, so the
        ' combos and codes are filled only after it.
        Select Case m_SIME_TYPE
            Case FKDef.genmSimeType.Syu
                radSimeSyu.Checked = True
            Case FKDef.genmSimeType.Tudo
                radSimeTudo.Checked = True
            Case Else
                radSimeTuki.Checked = True
        End Select
        ' Choices are built for the chosen type first, so the stored days can then be selected in
        ' the combos.
        SetSimeList()

        FK04_GetComboSelectIndex(cboSimeYmd1, CStr(m_SIME_YMD1), True, 0, 1)
        FK04_GetComboSelectIndex(cboSimeYmd2, CStr(m_SIME_YMD2), True, 0, 1)
        FK04_GetComboSelectIndex(cboSimeYmd3, CStr(m_SIME_YMD3), True, 0, 1)
        SetKaisyu(txtKaisyuCd1, lblKaisyuNm1, m_KAISYU_CD1, m_KAISYU_NM1)
        SetKaisyu(txtKaisyuCd2, lblKaisyuNm2, m_KAISYU_CD2, m_KAISYU_NM2)
        SetKaisyu(txtKaisyuCd3, lblKaisyuNm3, m_KAISYU_CD3, m_KAISYU_NM3)
        SetKaisyu(txtKaisyuCdTudo, lblKaisyuNmTudo, m_KAISYU_CD_TUDO, m_KAISYU_NM_TUDO)
        SetStatus()
    End Sub

    Private Sub SetKaisyu(ByVal PI_Box As Ctl_GcCdBox, ByVal PI_Lbl As Label, ByVal PI_Cd As String, ByVal PI_Nm As String)
        ' Nothing is treated as empty, so the fields never put Nothing into the box or label.
        PI_Box.Text = If(PI_Cd, "").Trim()
        PI_Lbl.Text = If(PI_Nm, "").Trim()
    End Sub

    ''' <summary>締切形式を変えたときは締日の選択肢を作り直し、決済方法を消す</summary>
    Private Sub radSimeTuki_CheckedChanged(sender As Object, e As EventArgs) Handles radSimeTuki.CheckedChanged, radSimeSyu.CheckedChanged, radSimeTudo.CheckedChanged
        ' Both the unchecked and the newly checked radio raise this event, so only the checked
        ' sender carries on, once per switch.
        If Not CType(sender, RadioButton).Checked Then Exit Sub
        SetSimeList()
        For Each box As Ctl_GcCdBox In New Ctl_GcCdBox() {txtKaisyuCd1, txtKaisyuCd2, txtKaisyuCd3, txtKaisyuCdTudo}
            box.Text = ""
            ' Each emptied box runs its own code check on the empty value.
            box.CdCheck()
        Next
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

    ''' <summary>締切形式で使う欄だけを入力可にする（週締は締日１、都度支払は決済方法だけ）</summary>
    Private Sub SetStatus()
        Dim tuki As Boolean = radSimeTuki.Checked
        Dim tudo As Boolean = radSimeTudo.Checked
        ' Monthly enables all three slots, weekly only slot 1, and 都度支払 only the txtKaisyuCdTudo
        ' box.
        cboSimeYmd1.ReadOnly = tudo
        txtKaisyuCd1.ReadOnly = tudo
        cboSimeYmd2.ReadOnly = Not tuki
        txtKaisyuCd2.ReadOnly = Not tuki
        cboSimeYmd3.ReadOnly = Not tuki
        txtKaisyuCd3.ReadOnly = Not tuki
        txtKaisyuCdTudo.ReadOnly = Not tudo
        For Each ctl As Control In New Control() {cboSimeYmd1, txtKaisyuCd1, cboSimeYmd2, txtKaisyuCd2, cboSimeYmd3, txtKaisyuCd3, txtKaisyuCdTudo}
            ' Read-only fields are dropped from the tab order; the cast expects every listed
            ' control to be an EditBase.
            ctl.TabStop = Not CType(ctl, GrapeCity.Win.Editors.EditBase).ReadOnly
        Next
    End Sub

    ''' <summary>締日は 締日1＜締日2＜締日3（0 は使わない締日）、使う締日と都度支払には決済方法が要る</summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim strMsg As String = ""
        Dim focus As Control = Nothing
        ' Val turns an empty or non-numeric combo into 0, which means an unused day.
        Dim ymd1 As Integer = CInt(Val(cboSimeYmd1.Text))
        Dim ymd2 As Integer = CInt(Val(cboSimeYmd2.Text))
        Dim ymd3 As Integer = CInt(Val(cboSimeYmd3.Text))

        If radSimeTudo.Checked Then
            If txtKaisyuCdTudo.Text.Trim() = "" Then
                strMsg = "決済方法を指定してください" : focus = txtKaisyuCdTudo
            End If
        Else
            ' Checks run only against days in use: 10, 20, 0 passes, while 20, 10 fails because 20
            ' >= 10.
            If (ymd2 <> 0 AndAlso ymd1 >= ymd2) OrElse (ymd3 <> 0 AndAlso ymd2 >= ymd3) Then
                strMsg = "締日は　締日1＜締日2＜締日3　でなければいけません" : focus = cboSimeYmd1
            ElseIf txtKaisyuCd1.Text.Trim() = "" Then
                strMsg = "締日１の決済方法を指定してください" : focus = txtKaisyuCd1
            ElseIf ymd2 <> 0 AndAlso txtKaisyuCd2.Text.Trim() = "" Then
                strMsg = "締日２の決済方法を指定してください" : focus = txtKaisyuCd2
            ElseIf ymd3 <> 0 AndAlso txtKaisyuCd3.Text.Trim() = "" Then
                strMsg = "締日３の決済方法を指定してください" : focus = txtKaisyuCd3
            End If
        End If
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.ActiveControl = focus
            Exit Sub
        End If

        m_SIME_TYPE = SimeType()
        m_SIME_YMD1 = ymd1
        m_SIME_YMD2 = ymd2
        m_SIME_YMD3 = ymd3
        ' A code or name is kept only if its day is set, so days 25, 0, 0 return empty codes and
        ' names for slots 2 and 3.
        m_KAISYU_CD1 = If(ymd1 = 0, "", txtKaisyuCd1.Text.Trim())
        m_KAISYU_NM1 = If(ymd1 = 0, "", lblKaisyuNm1.Text)
        m_KAISYU_CD2 = If(ymd2 = 0, "", txtKaisyuCd2.Text.Trim())
        m_KAISYU_NM2 = If(ymd2 = 0, "", lblKaisyuNm2.Text)
        m_KAISYU_CD3 = If(ymd3 = 0, "", txtKaisyuCd3.Text.Trim())
        m_KAISYU_NM3 = If(ymd3 = 0, "", lblKaisyuNm3.Text)
        m_KAISYU_CD_TUDO = If(radSimeTudo.Checked, txtKaisyuCdTudo.Text.Trim(), "")
        ' Names are copied from the labels as shown, without trimming.
        m_KAISYU_NM_TUDO = If(radSimeTudo.Checked, lblKaisyuNmTudo.Text, "")
        ' Setting DialogResult closes the modal form, and the caller reads the m_* fields.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class

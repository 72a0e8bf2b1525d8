Public Class FRM_LZ11_002
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' strErrMsg collects any failure message; the Finally block below shows it and sets
        ' DialogResult to Abort, so errors from the setup calls reach the user even when the
        ' constructor exits early.
        Dim strErrMsg As String = ""        'エラーメッセージ用変数
        Dim strKoteiPrinter As String = ""

        ' InitializeComponent has already run above, so every control used in this block exists.
        Try
            Dim rtn As Integer = 0
            'ショートカットキーの設定
            CtlDef.SetShortcuts(Me, GcShortcut1, Nothing, True)
            '事業所コンボにセット
            FK04_SetCombo_Jigyou(True, strErrMsg, cboJigyou)
            lblHinKbnNm1.Text = gstrHIN_KBN1
            lblHinKbnNm2.Text = gstrHIN_KBN2
            lblHinKbnNm3.Text = gstrHIN_KBN3
            lblHinKbnNm4.Text = gstrHIN_KBN4
            lblHinKbnNm5.Text = gstrHIN_KBN5
            'コントロールの初期設定
            rtn = InitControl(strErrMsg)
            If rtn < 0 Then
                Exit Sub
            End If
            Dim strOrgPrinter As String = ""
            Dim strKoteiPrinter2 As String = ""


            Dim strPrinterFullDeviceName As String = ""
            ' The section name swaps "002" for "001" in the form name (FRM_LZ11_002 becomes
            ' FRM_LZ11_001), so this dialog reads its printer from the 001 section. The name is
            ' trimmed only when the read returns 0 and the value is non-empty.
            If Com05_IniGet(gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "ZenkaiPrinterName", strKoteiPrinter) = 0 And strKoteiPrinter <> "" Then
                strKoteiPrinter2 = Trim(strKoteiPrinter)
            End If

            ' A blank saved name is passed through as well; a non-empty result is the entry
            ' preferred for selection below.
            strPrinterFullDeviceName = Com02_CheckWanPrinter(strKoteiPrinter2, "", False)

            ' strOrgPrinter is passed in alongside the list request and is used below as the
            ' fallback selection.
            Dim strPrinterNames() As String = FK04_GetPrinter(strOrgPrinter)
            For i As Integer = 0 To strPrinterNames.Length - 1
                cboPrinter.Items.Add(strPrinterNames(i))
            Next
            Dim ctl As Object
            ' Selection order is the checked saved printer first, then strOrgPrinter, then the
            ' first list item if neither matched and the list is not empty.
            If strPrinterFullDeviceName <> "" Then
                ctl = cboPrinter
                FK04_GetComboSelectIndex(ctl, strPrinterFullDeviceName, True, 0, 1)
            Else
                ctl = cboPrinter
                FK04_GetComboSelectIndex(ctl, strOrgPrinter, True, 0, 1)
                If cboPrinter.SelectedIndex = -1 And cboPrinter.Items.Count > 0 Then
                    cboPrinter.SelectedIndex = 0
                End If
            End If

            Me.ActiveControl = cboJigyou
        Catch ex As Exception
            ' Frame 0 is the current method, so the message ends with this form's type name and
            ' the method name.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString & vbNewLine & sf.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品在庫一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_LZ11_002_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Keys are ignored while the active custom control has its drop-down open, so Enter and
        ' Escape act on the list rather than the form, and also while the form is disabled.
        If GetCustomControlIsDroppedDown(Me.ActiveControl) = True Or Me.Enabled = False Then Exit Sub

        Select Case e.KeyCode
            Case Keys.Escape
                e.Handled = True
                btnCancel_Click(Nothing, Nothing)
            Case Keys.Enter
                ' Enter moves focus along a fixed chain: a date radio, then whichever stock radio
                ' is checked, then the four exclusion check boxes in order, then the printer
                ' combo. Controls not listed keep the default Enter handling.
                Select Case Me.ActiveControl.Name
                    Case "radHidukeDen", "radHidukeHait"
                        e.Handled = True
                        If radZaikoWare.Checked Then
                            Me.ActiveControl = radZaikoWare
                        ElseIf radZaikoKoe.Checked Then
                            Me.ActiveControl = radZaikoKoe
                        Else
                            Me.ActiveControl = radZaikoNoCheck
                        End If
                    Case "radZaikoWare", "radZaikoKoe", "radZaikoNoCheck"
                        e.Handled = True
                        Me.ActiveControl = chkJogai_Hassei0
                    Case "chkJogai_Hassei0"
                        e.Handled = True
                        Me.ActiveControl = chkJogai_StartZan0
                    Case "chkJogai_StartZan0"
                        e.Handled = True
                        Me.ActiveControl = chkJogai_EndZan0
                    Case "chkJogai_EndZan0"
                        e.Handled = True
                        Me.ActiveControl = chkJogai_All0
                    Case "chkJogai_All0"
                        e.Handled = True
                        Me.ActiveControl = cboPrinter
                End Select
            ' F5 runs the same path as the OK button.
            Case Keys.F5
                e.Handled = True
                btnOk_Click(Nothing, Nothing)
        End Select
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim strErrMsg As String = ""
        Dim rtn As Integer
        Try
            '項目のセット
            rtn = SetJoken(strErrMsg)
            If rtn < 0 Then
                Exit Sub
            End If
            If Trim(cboPrinter.Text) = "" Then
                Me.ActiveControl = cboPrinter
                MessageBox.Show("プリンタを選択してください", "商品在庫一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' The chosen printer is saved under the same 001-based section the constructor reads,
            ' so the next opening preselects it.
            Com05_IniSet(gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "ZenkaiPrinterName", cboPrinter.SelectedItem.Text)
            ' Setting DialogResult to OK before Close lets the caller tell a confirmed run from
            ' Cancel or Escape, which close without setting it.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString & vbNewLine & sf.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品在庫一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Function InitControl(ByRef PO_ErrMsg As String) As Integer
        ' The result is -255 until every control is filled; only a complete pass reaches the 0
        ' below, and callers treat any negative value as failure.
        InitControl = -255
        Try
            With m_Joken

                Dim ctl As Object = cboJigyou
                FK04_GetComboSelectIndex(ctl, .SokJigyouCd, True, -1, 0)
                txtHinKbn1.Text = .HinKbn1
                txtHinKbn2.Text = .HinKbn2
                txtHinKbn3.Text = .HinKbn3
                txtHinKbn4.Text = .HinKbn4
                txtHinKbn5.Text = .HinKbn5
                txtKeta.Text = .Keta
                txtBnrCd1.Text = .BnrCd(1)
                ' CdCheck runs right after each classification code is loaded, so each box is
                ' checked against its restored value.
                txtBnrCd1.CdCheck()
                txtBnrCd2.Text = .BnrCd(2)
                txtBnrCd2.CdCheck()
                txtBnrCd3.Text = .BnrCd(3)
                txtBnrCd3.CdCheck()
                txtBnrCd4.Text = .BnrCd(4)
                txtBnrCd4.CdCheck()
                txtBnrCd5.Text = .BnrCd(5)
                txtBnrCd5.CdCheck()
                txtBnrCd6.Text = .BnrCd(6)
                txtBnrCd6.CdCheck()
                ' Only WareOnly and KoeOnly have their own radios; any other Zaiko value selects
                ' radZaikoNoCheck.
                If .Zaiko = MDL_LZ11_001.ZaikoJotai.WareOnly Then
                    radZaikoWare.Checked = True
                ElseIf .Zaiko = MDL_LZ11_001.ZaikoJotai.KoeOnly Then
                    radZaikoKoe.Checked = True
                Else
                    radZaikoNoCheck.Checked = True
                End If
                chkJogai_Hassei0.Checked = .Jogai_Hassei0
                chkJogai_StartZan0.Checked = .Jogai_StartZan0
                chkJogai_EndZan0.Checked = .Jogai_EndZan0
                chkJogai_All0.Checked = .Jogai_All0

            End With

            InitControl = 0
        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString & vbNewLine & sf.GetMethod().Name
        End Try
    End Function

    Private Function SetJoken(ByRef PO_ErrMsg As String) As Integer
        ' Like InitControl, the result is -255 on any exception (for example, no office selected,
        ' so SelectedItem is Nothing) and 0 only after every field is copied.
        SetJoken = -255
        Try

            ' All six code boxes are checked again before their Text is read, so values typed
            ' since loading go through the same check as the values restored in InitControl.
            txtBnrCd1.CdCheck()
            txtBnrCd2.CdCheck()
            txtBnrCd3.CdCheck()
            txtBnrCd4.CdCheck()
            txtBnrCd5.CdCheck()
            txtBnrCd6.CdCheck()

            With m_Joken
                ' The office code stored is the selected item's Tag, not its displayed text.
                .SokJigyouCd = CStr(cboJigyou.SelectedItem.Tag)
                .HinKbn1 = txtHinKbn1.Text
                .HinKbn2 = txtHinKbn2.Text
                .HinKbn3 = txtHinKbn3.Text
                .HinKbn4 = txtHinKbn4.Text
                .HinKbn5 = txtHinKbn5.Text
                .Keta = txtKeta.Text
                ' BnrCd is filled at indexes 1 through 6, matching the six text boxes and the
                ' indexes InitControl reads.
                .BnrCd(1) = txtBnrCd1.Text
                .BnrCd(2) = txtBnrCd2.Text
                .BnrCd(3) = txtBnrCd3.Text
                .BnrCd(4) = txtBnrCd4.Text
                .BnrCd(5) = txtBnrCd5.Text
                .BnrCd(6) = txtBnrCd6.Text
                ' This maps the radios back to Zaiko in the same order InitControl uses, so a
                ' value saved here restores the same radio next time.
                If radZaikoWare.Checked Then
                    .Zaiko = MDL_LZ11_001.ZaikoJotai.WareOnly
                ElseIf radZaikoKoe.Checked Then
                    .Zaiko = MDL_LZ11_001.ZaikoJotai.KoeOnly
                Else
                    .Zaiko = MDL_LZ11_001.ZaikoJotai.NoCheck
                End If
                .Jogai_Hassei0 = chkJogai_Hassei0.Checked
                .Jogai_StartZan0 = chkJogai_StartZan0.Checked
                .Jogai_EndZan0 = chkJogai_EndZan0.Checked
                .Jogai_All0 = chkJogai_All0.Checked
            End With

            SetJoken = 0
        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod().ReflectedType.ToString & vbNewLine & sf.GetMethod().Name
        End Try
    End Function

End Class

' Edits the closing-type settings of the customer row being edited in spdMaster, and handles
' several combo, check box and button events on the customer entry form. ShowSimeTypeSubGamen
' copies columns 26 and 28 to 44 of row m_curRow into a FRM_M32_003 dialog. On OK it writes them
' back, rebuilds the first entry of cboItiranCombo, marks the row changed and switches the form
' mode. The other handlers clear collection codes when their combos return to index 0, trim the
' title text, and expand or collapse the detail group. Failures become a message shown from
' Finally.
Imports GrapeCity.Win.Editors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

#Region "メンバー"
#End Region

    'Windows フォーム デザイナーで必要です。

#Region "サブルーチン"
    ''' <summary>
    ''' Needs m_curRow to point at the row being edited and m_curEditor to hold the combo that
    ''' opened the dialog. Cancelling puts that combo back to index 0.
    ''' </summary>
    Private Sub ShowSimeTypeSubGamen()
        Dim fs As FRM_M32_003 = New FRM_M32_003
        ' ①画面遷移先でエラーが発生した場合、このフォームで例外処理(バブル)
        Dim strMsg As String = ""
        Try
            With spdMaster.ActiveSheet
                '②DB値をセットする
                fs.m_SIME_TYPE = CInt(.Cells(m_curRow, 26).Value)
                fs.m_KAISYU_CD_TUDO = .Cells(m_curRow, 28).Text
                fs.m_KAISYU_NM_TUDO = .Cells(m_curRow, 29).Text
                fs.m_SIME_YMD1 = CInt(.Cells(m_curRow, 30).Value)
                fs.m_KAISYU_CD1 = .Cells(m_curRow, 31).Text
                fs.m_KAISYU_NM1 = .Cells(m_curRow, 32).Text
                fs.m_SIME_YMD2 = CInt(.Cells(m_curRow, 33).Value)
                fs.m_KAISYU_CD2 = .Cells(m_curRow, 34).Text
                fs.m_KAISYU_NM2 = .Cells(m_curRow, 35).Text
                fs.m_SIME_YMD3 = CInt(.Cells(m_curRow, 36).Value)
                fs.m_KAISYU_CD3 = .Cells(m_curRow, 37).Text
                fs.m_KAISYU_NM3 = .Cells(m_curRow, 38).Text
                fs.m_CHUKET_MD = .Cells(m_curRow, 39).Text
                fs.m_CHUKET_KAISYU_CD = .Cells(m_curRow, 40).Text
                fs.m_CHUKET_KAISYU_NM = .Cells(m_curRow, 41).Text
                fs.m_HONKET_MD = .Cells(m_curRow, 42).Text
                fs.m_HONKET_KAISYU_CD = .Cells(m_curRow, 43).Text
                fs.m_HONKET_KAISYU_NM = .Cells(m_curRow, 44).Text
            End With

            If fs.ShowDialog() = Windows.Forms.DialogResult.OK Then
                With spdMaster.ActiveSheet
                    '③DB値をセットする
                    .Cells(m_curRow, 26).Value = fs.m_SIME_TYPE
                    .Cells(m_curRow, 28).Text = fs.m_KAISYU_CD_TUDO
                    .Cells(m_curRow, 29).Text = fs.m_KAISYU_NM_TUDO
                    ' The numeric fields are read through Value but written back as text through
                    ' CStr, so 0 returns as "0".
                    .Cells(m_curRow, 30).Text = CStr(fs.m_SIME_YMD1)
                    .Cells(m_curRow, 31).Text = fs.m_KAISYU_CD1
                    .Cells(m_curRow, 32).Text = fs.m_KAISYU_NM1
                    .Cells(m_curRow, 33).Text = CStr(fs.m_SIME_YMD2)
                    .Cells(m_curRow, 34).Text = fs.m_KAISYU_CD2
                    .Cells(m_curRow, 35).Text = fs.m_KAISYU_NM2
                    .Cells(m_curRow, 36).Text = CStr(fs.m_SIME_YMD3)
                    .Cells(m_curRow, 37).Text = fs.m_KAISYU_CD3
                    .Cells(m_curRow, 38).Text = fs.m_KAISYU_NM3
                    .Cells(m_curRow, 39).Text = fs.m_CHUKET_MD
                    .Cells(m_curRow, 40).Text = fs.m_CHUKET_KAISYU_CD
                    .Cells(m_curRow, 41).Text = fs.m_CHUKET_KAISYU_NM
                    .Cells(m_curRow, 42).Text = fs.m_HONKET_MD
                    .Cells(m_curRow, 43).Text = fs.m_HONKET_KAISYU_CD
                    .Cells(m_curRow, 44).Text = fs.m_HONKET_KAISYU_NM
                    ' Entry 0 holds a summary of the row. It is removed and rebuilt only after
                    ' columns 26 to 44 are written, so CreateSimeTypeString runs against the
                    ' updated row. The "0" tag and the selection make it the displayed item.
                    cboItiranCombo.Items.RemoveAt(0)
                    Dim s1 As String = CreateSimeTypeString(m_curRow)
                    cboItiranCombo.Items.Insert(0, New ListItem(New SubItem(s1, "", ContentAlignment.MiddleLeft, False, True)))
                    cboItiranCombo.Items(0).Tag = "0"
                    cboItiranCombo.SelectedIndex = 0
                    ' Column 27 keeps the summary text the combo now shows.
                    .Cells(m_curRow, 27).Text = cboItiranCombo.Text
                    '変更フラグ
                    .Cells(m_curRow, m_chgCol).Value = "1"
                    '変更行情報
                    .RowHeader.Rows(m_curRow).BackColor = FK01.gcolorChangeRow
                    SubChangeMode(MyMode.ItiranChanged)
                End With
            Else
                ' The cast throws if the active editor is not a GcComboBox. The Catch below
                ' reports that.
                CType(m_curEditor, GrapeCity.Win.Editors.GcComboBox).SelectedIndex = 0
            End If


        Catch ex As Exception
            ' Frame 0 is this method, so the message names this form type and
            ' ShowSimeTypeSubGamen, not the place where the exception was thrown.
            Dim stackTrace As New StackTrace() ' スタック情報を取得
            Dim stackFrame As StackFrame = stackTrace.GetFrame(0) ' 一番上のスタック情報を取得
            strMsg = ex.Message & vbCrLf & vbCrLf &
                    stackFrame.GetMethod().ReflectedType.ToString & vbCrLf & stackFrame.GetMethod().Name
        Finally
            ' The dialog is disposed whether it closed normally or threw. The error message is
            ' shown only after that.
            fs.Dispose()
            fs = Nothing
            If strMsg <> "" Then
                ' システム例外時
                MessageBox.Show(strMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Joins columns 2, 3 and 4 with single spaces. Empty cells still leave their separators, for
    ''' example "A  C".
    ''' </summary>
    Private Sub SetCurrentName(PI_Row As Integer)
        ' カレントタイトルへデータをセット
        lblCurrentName.Text = spdMaster.ActiveSheet.Cells(PI_Row, 2).Text & " " & spdMaster.ActiveSheet.Cells(PI_Row, 3).Text & " " & spdMaster.ActiveSheet.Cells(PI_Row, 4).Text
    End Sub

    ''' <summary>
    ''' 前後の空白をトリムする
    ''' </summary>
    Private Sub cboKeisyoNm_Validated(sender As Object, e As EventArgs) Handles cboKeisyoNm.Validated
        ' Writing the trimmed value to txtKeisyoNm and back to the combo keeps both holding the
        ' same trimmed text.
        Dim cboWork As GrapeCity.Win.Editors.GcComboBox = DirectCast(sender, GrapeCity.Win.Editors.GcComboBox)

        Me.txtKeisyoNm.Text = Trim(cboWork.Text)
        cboWork.Text = Me.txtKeisyoNm.Text

    End Sub

    Private Sub cboKeisyoNm_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cboKeisyoNm.KeyPress
        Dim cbo As GrapeCity.Win.Editors.GcComboBox = CType(sender, GrapeCity.Win.Editors.GcComboBox)
        ' A full-width space is swallowed and toggles the drop-down instead. The sender must also
        ' be a Ctl_GcColorCombo, or the DirectCast throws.
        If e.KeyChar = "　" Then
            e.Handled = True
            Dim ctlw As Ctl_GcColorCombo = DirectCast(sender, Ctl_GcColorCombo)
            ctlw.DroppedDown = Not ctlw.DroppedDown
        End If
    End Sub

    ''' <summary>
    ''' Index 0 means no second closing day, so its collection code is cleared.
    ''' </summary>
    Private Sub cboSimeYmd2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSimeYmd2.SelectedIndexChanged
        If cboSimeYmd2.SelectedIndex = 0 Then
            Me.txtKaisyuCd2.Text = ""
        End If
    End Sub

    Private Sub cboSimeYmd3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSimeYmd3.SelectedIndexChanged
        If cboSimeYmd3.SelectedIndex = 0 Then
            Me.txtKaisyuCd3.Text = ""
        End If
    End Sub

    Private Sub cboChuketM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboChuketM.SelectedIndexChanged
        ' The code is cleared only when both month and day are at index 0. This handler runs only
        ' on month changes, so resetting the day alone leaves the code in place.
        If cboChuketM.SelectedIndex = 0 And cboChuketD.SelectedIndex = 0 Then
            Me.txtChuketKaisyuCd.Text = ""
        End If
    End Sub

    Private Sub cboHonketM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboHonketM.SelectedIndexChanged
        If cboHonketM.SelectedIndex = 0 And cboHonketD.SelectedIndex = 0 Then
            Me.txtHonketKaisyuCd.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Updates the parent-dependent fields, then runs the code-change handler with no event args.
    ''' An error aborts the form through DialogResult.
    ''' </summary>
    Private Sub chkOya_CheckedChanged(sender As Object, e As EventArgs) Handles ParentCheck.CheckedChanged
        Dim strMsg As String = ""
        Try
            SetStatusOyaIzonKoumoku(Me.ParentCheck.Checked)
            txtCd_ModifiedChanged(sender, Nothing)
        Catch ex As Exception
            Dim stackTrace As New StackTrace() ' スタック情報を取得
            Dim stackFrame As StackFrame = stackTrace.GetFrame(0) ' 一番上のスタック情報を取得
            strMsg = ex.Message & vbCrLf & vbCrLf &
                      stackFrame.GetMethod().ReflectedType.ToString & vbCrLf & stackFrame.GetMethod().Name
        Finally
            If strMsg <> "" Then
                ' システム例外時はメッセージを表示してアプリケーションエラー終了
                MessageBox.Show(strMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub btnJokenSyosai_Click(sender As Object, e As EventArgs) Handles btnJokenSyosai.Click
        Dim w As System.Windows.Forms.Panel

        ' Height 20 is the collapsed state. For example, with m_grpSyosaiHeight = 120, expanding
        ' grows both panels by 100 and collapsing shrinks them by 100, so each round trip restores
        ' the original heights.
        If Me.grpJokenSyosai.Height = 20 Then
            Me.grpJokenSyosai.Height = m_grpSyosaiHeight
            w = Me.pnlItiranHead
            w.Height = w.Height + m_grpSyosaiHeight - 20
            w = Me.pnlItiranJoken
            w.Height = w.Height + m_grpSyosaiHeight - 20
        Else
            Me.grpJokenSyosai.Height = 20
            w = Me.pnlItiranHead
            w.Height = w.Height - m_grpSyosaiHeight + 20
            w = Me.pnlItiranJoken
            w.Height = w.Height - m_grpSyosaiHeight + 20
        End If

    End Sub
#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Releases the designer components only on an explicit dispose, then lets the base form
        ' clean up.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class

' Builds the text summary of a supplier row's closing type and handles several input-control
' events for this partial form, which inherits from FRM_COM01_001. Columns 44 to 56 of spdMaster's
' active sheet hold the closing type, the per-occasion settlement code and name, and up to three
' day, code and name sets. ShowSimeTypeSubGamen copies those cells into an FRM_M42_003 dialog,
' writes the answers back, and rebuilds the first entry of cboItiranCombo from
' CreateSimeTypeString. The other handlers trim the Keisyo text, collapse or expand the
' detail-condition group, and lock or unlock the split-fee inputs, and edits are passed on to
' txtCd_ModifiedChanged.
Imports MiteRio.FKMD

Partial Public Class FRM_M42_001
    Inherits MiteRio.FRM_COM01_001

    'Required by the Windows Form Designer

    '入力内容を締め状況の文字列にする
    Private Function CreateSimeTypeString(ByVal PI_Row As Integer) As String
        ' Picks one of three formats from column 44: monthly, weekly, or per-occasion payment for
        ' any other value. For the monthly format, "{0, 2}" right-aligns the day to two
        ' characters. For example, column 48 "5", column 49 "01", column 51 value 20 with text
        ' "20", column 52 "02" and column 54 zero give "月締 締１= 5日締め 決済方法:01/締２=20日締め 決済方法:02".
        Dim strSiireSetu As String = ""
        Dim strYoubi As String = ""
        Dim objSpd As FarPoint.Win.Spread.SheetView

        objSpd = spdMaster.ActiveSheet

        With objSpd
            '締めタイプ に応じて、一覧に表示する文字列を作成する
            If CInt(.Cells(PI_Row, 44).Value) = FKDef.genmSimeType.Tuki Then
                strSiireSetu = "月締 "
                strSiireSetu = strSiireSetu & _
                               "締１=" & String.Format("{0, 2}", .Cells(PI_Row, 48).Text) & "日締め " & _
                               "決済方法:" & .Cells(PI_Row, 49).Text
                ' The second and third sets are appended only when their day cell converts to a
                ' nonzero integer, and the third is tested independently of the second.
                If CInt(.Cells(PI_Row, 51).Value) <> 0 Then
                    strSiireSetu = strSiireSetu & "/締２=" & String.Format("{0, 2}", .Cells(PI_Row, 51).Text) & "日締め " & _
                                                  "決済方法:" & .Cells(PI_Row, 52).Text
                End If
                If CInt(.Cells(PI_Row, 54).Value) <> 0 Then
                    strSiireSetu = strSiireSetu & "/締３=" & String.Format("{0, 2}", .Cells(PI_Row, 54).Text) & "日締め " & _
                                                  "決済方法:" & .Cells(PI_Row, 55).Text
                End If
            ElseIf CInt(.Cells(PI_Row, 44).Value) = FKDef.genmSimeType.Syu Then
                strSiireSetu = "週締 "
                ' The weekly branch also rewrites lblSetumei, so building the summary can change
                ' the guidance label.
                Me.lblSetumei.Text = "【締日】リストから選択してください。91=月曜、92=火曜、93=水曜、94=木曜、95=金曜、96=土曜、97=日曜です"
                ' Codes 91 to 97 map to Monday through Sunday, and any other code leaves strYoubi
                ' empty. For example, "93" yields "週締 93水曜締め 決済方法:…", while "90" yields "週締 90締め
                ' 決済方法:…".
                Select Case .Cells(PI_Row, 48).Text
                    Case "91"
                        strYoubi = "月曜"
                    Case "92"
                        strYoubi = "火曜"
                    Case "93"
                        strYoubi = "水曜"
                    Case "94"
                        strYoubi = "木曜"
                    Case "95"
                        strYoubi = "金曜"
                    Case "96"
                        strYoubi = "土曜"
                    Case "97"
                        strYoubi = "日曜"
                    Case Else
                End Select
                strSiireSetu = strSiireSetu & String.Format("{0, 2}", .Cells(PI_Row, 48).Text) & strYoubi & "締め " & _
                               "決済方法:" & .Cells(PI_Row, 49).Text
            Else
                ' Per-occasion payment has no closing day and takes its settlement code from
                ' column 46, not column 49.
                strSiireSetu = "都度支払" & _
                               "決済方法:" & .Cells(PI_Row, 46).Text
            End If
        End With

        CreateSimeTypeString = strSiireSetu

    End Function

    '締タイプの種類により、サブ画面を表示する
    Private Sub ShowSimeTypeSubGamen()

        Dim objSimeType As FRM_M42_003
        Dim objSpd As FarPoint.Win.Spread.SheetView
        Dim strErrMsg As String = ""

        ' The dialog is created before Try so that Finally can dispose it on every path.
        objSimeType = New FRM_M42_003

        Try
            ' Columns 46 to 56 of m_curRow feed the dialog's per-occasion code and name, followed
            ' by the three day, code and name sets in order. Day cells are read through Value, and
            ' codes and names through Text.
            objSpd = spdMaster.ActiveSheet

            '締タイプを設定する
            objSimeType.m_SIME_TYPE = objSpd.Cells(m_curRow, 44).Value
            'ここから締め支払情報を取得
            objSimeType.m_KAISYU_CD_TUDO = objSpd.Cells(m_curRow, 46).Text
            objSimeType.m_KAISYU_NM_TUDO = objSpd.Cells(m_curRow, 47).Text
            objSimeType.m_SIME_YMD1 = objSpd.Cells(m_curRow, 48).Value
            objSimeType.m_KAISYU_CD1 = objSpd.Cells(m_curRow, 49).Text
            objSimeType.m_KAISYU_NM1 = objSpd.Cells(m_curRow, 50).Text
            objSimeType.m_SIME_YMD2 = objSpd.Cells(m_curRow, 51).Value
            objSimeType.m_KAISYU_CD2 = objSpd.Cells(m_curRow, 52).Text
            objSimeType.m_KAISYU_NM2 = objSpd.Cells(m_curRow, 53).Text
            objSimeType.m_SIME_YMD3 = objSpd.Cells(m_curRow, 54).Value
            objSimeType.m_KAISYU_CD3 = objSpd.Cells(m_curRow, 55).Text
            objSimeType.m_KAISYU_NM3 = objSpd.Cells(m_curRow, 56).Text

            ' Only an OK result writes back, using the same column mapping in reverse, but with
            ' the day fields assigned through Text.
            If objSimeType.ShowDialog() = Windows.Forms.DialogResult.OK Then
                With spdMaster.ActiveSheet
                    '返された締タイプを一覧の該当項目に設定
                    .Cells(m_curRow, 44).Value = objSimeType.m_SIME_TYPE

                    .Cells(m_curRow, 46).Text = objSimeType.m_KAISYU_CD_TUDO
                    .Cells(m_curRow, 47).Text = objSimeType.m_KAISYU_NM_TUDO
                    .Cells(m_curRow, 48).Text = objSimeType.m_SIME_YMD1
                    .Cells(m_curRow, 49).Text = objSimeType.m_KAISYU_CD1
                    .Cells(m_curRow, 50).Text = objSimeType.m_KAISYU_NM1
                    .Cells(m_curRow, 51).Text = objSimeType.m_SIME_YMD2
                    .Cells(m_curRow, 52).Text = objSimeType.m_KAISYU_CD2
                    .Cells(m_curRow, 53).Text = objSimeType.m_KAISYU_NM2
                    .Cells(m_curRow, 54).Text = objSimeType.m_SIME_YMD3
                    .Cells(m_curRow, 55).Text = objSimeType.m_KAISYU_CD3
                    .Cells(m_curRow, 56).Text = objSimeType.m_KAISYU_NM3

                    ' Item 0 of cboItiranCombo is the closing-summary entry, so the list must
                    ' already hold at least one item. That entry is replaced with a fresh ListItem
                    ' built from the updated row.
                    Me.cboItiranCombo.Items.RemoveAt(0)
                    Me.cboItiranCombo.Items.Insert(0, New GrapeCity.Win.Editors.ListItem( _
                                 New GrapeCity.Win.Editors.SubItem(CreateSimeTypeString(m_curRow), "", System.Drawing.ContentAlignment.MiddleLeft, False, True) _
                                                                              ) _
                                                  )
                    Me.cboItiranCombo.Items(0).Tag = "0"

                    ' Selecting the rebuilt entry lets column 45 store exactly the text the combo
                    ' now shows.
                    Me.cboItiranCombo.SelectedIndex = 0
                    .Cells(m_curRow, 45).Text = cboItiranCombo.Text

                    'データ項目の更新
                    .Cells(m_curRow, m_chgCol).Value = "1"
                    '行の色変更
                    .RowHeader.Rows(m_curRow).BackColor = FK01.gcolorChangeRow

                    'ボタンの状態
                    SubChangeMode(MyMode.ItiranChanged)

                End With
            Else
                ' When the dialog is cancelled, the editor combo returns to its first entry, the
                ' summary item, so the row data stays untouched.
                CType(m_curEditor, GrapeCity.Win.Editors.GcComboBox).SelectedIndex = 0  'もとに戻す
            End If

        Catch ex As Exception
            ' GetFrame(0) is this method's own frame, so the message names this class and
            ' ShowSimeTypeSubGamen rather than the place where the exception arose.
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & _
                        sf.GetMethod().Name
        Finally
            objSimeType.Dispose()
            objSimeType = Nothing
            ' The message appears only after the dialog is disposed, and only if Catch filled
            ' strErrMsg.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    'タイトルバーに表示する仕入先名を変更する
    Private Sub SetCurrentName(ByVal PI_Row As Integer)
        ' Joins columns 2, 3 and 4 of the row with single spaces, so blank cells still leave their
        ' separating spaces.
        Me.lblCurrentName.Text = _
        spdMaster.ActiveSheet.Cells(PI_Row, 2).Text & " " & _
        spdMaster.ActiveSheet.Cells(PI_Row, 3).Text & " " & _
        spdMaster.ActiveSheet.Cells(PI_Row, 4).Text
    End Sub

    ''' <summary>
    ''' Shared by both Keisyo combos. The trimmed text goes to txtKeisyoNm first and is then written
    ''' back, leaving the combo and the text box with the same trimmed text.
    ''' </summary>
    Private Sub cboKeisyoNm_Validated(sender As Object, e As EventArgs) Handles cboKeisyoNm.Validated, cboItiranKeisyoNm.Validated
        With CType(sender, Ctl_GcColorCombo)
            Me.txtKeisyoNm.Text = Trim(.Text)
            .Text = Me.txtKeisyoNm.Text
        End With
    End Sub

    Private Sub cboKeisyoNm_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboKeisyoNm.KeyPress, cboItiranKeisyoNm.KeyPress
        With CType(sender, Ctl_GcColorCombo)
            ' The comparison is with a full-width space. Pressing it toggles the dropdown and
            ' suppresses the character, so it is never typed.
            If e.KeyChar = "　" Then
                e.Handled = True
                .DroppedDown = Not .DroppedDown
            End If
        End With
    End Sub

    Private Sub cboSimeYmd2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSimeYmd2.SelectedIndexChanged
        '2016/12/20　都度支払以外から都度支払に変更する場合エラーが出る（日付）の対策
        If Me.cboSimeYmd2.SelectedIndex = 0 Then
            ' Moving the second closing-day combo back to its first entry also clears the second
            ' settlement code.
            Me.txtKaisyuCd2.Text = ""
        End If
    End Sub

    Private Sub cboSimeYmd3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSimeYmd3.SelectedIndexChanged
        '2016/12/20　都度支払以外から都度支払に変更する場合エラーが出る（日付）の対策
        If Me.cboSimeYmd3.SelectedIndex = 0 Then
            ' Same handling for the third set: its first entry clears the third settlement code.
            Me.txtKaisyuCd3.Text = ""
        End If
    End Sub

    Private Sub chkOyaFl_CheckedChanged(sender As Object, e As EventArgs) Handles chkOyaFl.CheckedChanged
        Dim strErrMsg As String = ""

        Try
            ' Dependent fields are set first, then the shared change handler runs with Nothing as
            ' its event args, so that handler must not read e.
            SetStatusOyaIzonKoumoku(Me.chkOyaFl.Checked)

            txtCd_ModifiedChanged(sender, Nothing)

            ' Exit Sub still passes through Finally, but with strErrMsg empty nothing is shown.
            Exit Sub
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & _
                        sf.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' A failure here sets DialogResult to Abort, which closes the form when it is
                ' shown modally.
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub btnJokenSyosai_Click(sender As Object, e As EventArgs) Handles btnJokenSyosai.Click
        ' Height 20 is the collapsed state. With m_grpSyosaiHeight at 120, expanding grows both
        ' panels by 100 and collapsing shrinks them by 100. The panels return to their earlier
        ' size only if m_grpSyosaiHeight does not change between clicks.
        If Me.grpJokenSyosai.Height = 20 Then
            Me.grpJokenSyosai.Height = m_grpSyosaiHeight
            Me.pnlItiranHead.Height += m_grpSyosaiHeight - 20
            Me.pnlItiranJoken.Height += m_grpSyosaiHeight - 20
        Else
            Me.grpJokenSyosai.Height = 20
            Me.pnlItiranHead.Height -= m_grpSyosaiHeight - 20
            Me.pnlItiranJoken.Height -= m_grpSyosaiHeight - 20
        End If
    End Sub

    Private Sub chkFbFl_CheckedChanged(sender As Object, e As EventArgs) Handles chkFbFl.CheckedChanged
        Dim strErrMsg As String = ""

        Try

            ' Only forwards to the shared change handler, with the same error flow as
            ' chkOyaFl_CheckedChanged.
            txtCd_ModifiedChanged(sender, Nothing)

            Exit Sub
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & _
                        sf.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    '20190506 分割手数料の追加
    Private Sub cboTesuuryoFl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTesuuryoFl.SelectedIndexChanged
        '手数料利用　＝　有り時
        If CInt(m_listTesuuryoFl.Item(cboTesuuryoFl.SelectedIndex).value) = 1 Then
            '分割手数料利用　を有効化
            cboFbTesuryoFl.ReadOnly = False
            cboFbTesuryoFl.TabStop = True

            ' The split-fee amount is editable only when both combos map to value 1 in their
            ' backing lists. Otherwise it is locked and set to 0.
            If CInt(m_listFbTesuryoFl.Item(cboFbTesuryoFl.SelectedIndex).value) = 1 Then
                '分割手数料を有効化
                txtFbTesuryo.ReadOnly = False
                txtFbTesuryo.TabStop = True
            Else
                '分割手数料を無効化
                txtFbTesuryo.ReadOnly = True
                txtFbTesuryo.TabStop = False
                txtFbTesuryo.Value = 0
            End If
        Else
            '分割手数料利用　を無効化
            cboFbTesuryoFl.ReadOnly = True
            cboFbTesuryoFl.TabStop = False
            ' Turning fee use off forces the split-fee flag back to index 0 and the amount to 0,
            ' so no split fee remains stored.
            cboFbTesuryoFl.SelectedIndex = 0
            '分割手数料を無効化
            txtFbTesuryo.ReadOnly = True
            txtFbTesuryo.TabStop = False
            txtFbTesuryo.Value = 0
        End If

    End Sub

    '分割手数料利用　の行為
    Private Sub cboFbTesuryoFl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFbTesuryoFl.SelectedIndexChanged
        '分割手数料利用　＝　有りの場合
        If CStr(cboFbTesuryoFl.SelectedIndex) = "1" Then
            '分割手数料を有効化
            txtFbTesuryo.ReadOnly = False
            ' This decision uses SelectedIndex itself, not the list value that
            ' cboTesuuryoFl_SelectedIndexChanged reads. Indexes other than 0 and 1, such as -1
            ' when nothing is selected, leave the amount box as it was.
            txtFbTesuryo.TabStop = True
            '分割手数料利用　＝　無しの場合
        ElseIf CStr(cboFbTesuryoFl.SelectedIndex) = "0" Then
            '分割手数料を無効化
            txtFbTesuryo.ReadOnly = True
            txtFbTesuryo.TabStop = False
            txtFbTesuryo.Value = 0
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only when disposing is True, and this happens before
        ' the base form does its own cleanup.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class

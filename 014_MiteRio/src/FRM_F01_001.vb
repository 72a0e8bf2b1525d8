''' <summary>
''' マスタインポート画面：取込マスタ（得意先・仕入先・商品）、タブ区切りの取込ファイル、データ開始行と、
''' ファイルの列の順の取込項目（先頭はコード）を指定して、F5 で取り込む。
''' </summary>
Public Class FRM_F01_001

    Public Sub New()
        InitializeComponent()
        Me.Text = Me.lblFrmTitle.Text
    End Sub

    Private Sub FRM_F01_001_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim strErrMsg As String = ""
        Try
            ' A failure jumps to Finally, which shows the message; the item list stays unfilled
            ' and F6 to F11 stay as they were.
            If FK01_UpdateActivePG(gstrPgID, Me.Handle, strErrMsg) < 0 Then
                Exit Try
            End If
            ' F5 is the only function key this form overrides, so F6 to F11 are set out of use.
            For Each idx As SyoriBtnIdxCom In {SyoriBtnIdxCom.F6, SyoriBtnIdxCom.F7, SyoriBtnIdxCom.F8, SyoriBtnIdxCom.F9, SyoriBtnIdxCom.F10, SyoriBtnIdxCom.F11}
                SyoriBtnChg(idx, SyoriBtnState.OutOfUse)
            Next
            SetItemList()
        Catch ex As Exception
            strErrMsg = ex.Message
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

#Region "取込項目"
    ''' <summary>取込マスタのインポート項目を一覧にし、ファイルの列をコードだけにする</summary>
    Private Sub SetItemList()
        Dim strErrMsg As String = ""
        Dim codeNm As String
        Dim ret As Integer
        ' The customer master is the fallback: whenever neither supplier nor item is checked, the
        ' customer list is loaded.
        If radSirsk.Checked Then
            ret = SetListSirskItem(lvwItem, strErrMsg)
            codeNm = "仕入先コード"
        ElseIf radHin.Checked Then
            ret = SetListHinItem(lvwItem, strErrMsg)
            codeNm = "商品コード"
        Else
            ret = SetListTokskItem(lvwItem, strErrMsg)
            codeNm = "得意先コード"
        End If
        ' コード（項目 ID 0）はどの取込でも必須で、一覧にはないので、ファイルの先頭の列に固定する
        lvwSelect.Items.Clear()
        ' Tags carry the item ids that SubF5Syori copies into m_arrID, so id 0, the code, always
        ' comes first.
        lvwSelect.Items.Add(New ListViewItem({"", codeNm}) With {.Tag = 0})
        NumberSelect()
        ' The code row is placed even when the list failed to load, so the chosen columns always
        ' begin with the code.
        If ret <> 0 Then
            MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub radMaster_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radToksk.CheckedChanged, radSirsk.CheckedChanged, radHin.CheckedChanged
        ' Switching raises CheckedChanged on both the old and the new button. Only the newly
        ' checked one reloads, and reloading drops the columns already chosen.
        If CType(sender, RadioButton).Checked Then SetItemList()
    End Sub

    ''' <summary>ファイルの列の番号を振り直す</summary>
    Private Sub NumberSelect()
        ' Numbers are 1-based text, so the code column is always "1".
        For ii As Integer = 0 To lvwSelect.Items.Count - 1
            lvwSelect.Items(ii).Text = CStr(ii + 1)
        Next
    End Sub

    ''' <summary>選んだインポート項目をファイルの列の最後に加える（同じ項目は一度だけ）</summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click, lvwItem.DoubleClick
        If lvwItem.SelectedItems.Count = 0 Then Exit Sub
        Dim src As ListViewItem = lvwItem.SelectedItems(0)
        For Each item As ListViewItem In lvwSelect.Items
            ' Duplicates are found by Tag, the item id, not by the displayed name.
            If CInt(item.Tag) = CInt(src.Tag) Then Exit Sub
        Next
        Dim added As ListViewItem = lvwSelect.Items.Add(New ListViewItem({"", src.Text}) With {.Tag = src.Tag})
        NumberSelect()
        added.Selected = True
        ' The item below is selected next, so repeated Add or double-click can walk down the list;
        ' the last item has nothing below it.
        If src.Index < lvwItem.Items.Count - 1 Then lvwItem.Items(src.Index + 1).Selected = True
    End Sub

    ''' <summary>選んだ列を外す（先頭のコードは外せない）</summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click, lvwSelect.DoubleClick
        If lvwSelect.SelectedItems.Count = 0 OrElse lvwSelect.SelectedIndices(0) = 0 Then Exit Sub
        lvwSelect.Items.RemoveAt(lvwSelect.SelectedIndices(0))
        NumberSelect()
    End Sub

    Private Sub btnUpDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUp.Click, btnDown.Click
        If lvwSelect.SelectedItems.Count = 0 Then Exit Sub
        Dim idx As Integer = lvwSelect.SelectedIndices(0)
        Dim dest As Integer = If(sender Is btnUp, idx - 1, idx + 1)
        ' 先頭のコードの列は動かさない
        If idx = 0 OrElse dest < 1 OrElse dest > lvwSelect.Items.Count - 1 Then Exit Sub
        Dim item As ListViewItem = lvwSelect.Items(idx)
        lvwSelect.Items.RemoveAt(idx)
        ' Removing and reinserting the same ListViewItem carries its Tag to the new position.
        lvwSelect.Items.Insert(dest, item)
        NumberSelect()
        item.Selected = True
    End Sub
#End Region

    Private Sub btnFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFile.Click
        Using dlg As New OpenFileDialog
            dlg.Title = "取込ファイルを指定してください"
            dlg.Filter = "テキストファイル(*.txt;*.tsv)|*.txt;*.tsv|すべてのファイル(*.*)|*.*"
            ' An existing path is offered as the starting file; a missing one is ignored.
            If txtFile.Text.Trim <> "" AndAlso IO.File.Exists(txtFile.Text.Trim) Then dlg.FileName = txtFile.Text.Trim
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = dlg.FileName
        End Using
    End Sub

    ''' <summary>実行：ファイルの全行を 1 つのトランザクションで取り込み、件数を知らせる。誤りの行があれば何も登録しない。</summary>
    Protected Overrides Sub SubF5Syori()
        Dim strErrMsg As String = ""
        Dim ret As Integer = C_ERROR
        Dim path As String = txtFile.Text.Trim
        If path = "" OrElse Not IO.File.Exists(path) Then
            MessageBox.Show("取込ファイルを指定してください", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.ActiveControl = txtFile
            Exit Sub
        End If
        If MessageBox.Show("インポートを実行します。よろしいですか？", C_MSGBOX_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Exit Sub
        End If

        Try
            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.InUse)
            Me.Cursor = Cursors.WaitCursor
            m_arrID.Clear()
            ' Rebuilt from the screen on every run, in column order, starting with the code id 0.
            For Each item As ListViewItem In lvwSelect.Items
                m_arrID.Add(CInt(item.Tag))
            Next
            m_frmSyori = New FRM_COM09_001(Me, True, "ファイル読込", "マスタ読込", "データ取込")
            If radSirsk.Checked Then
                ' The screen shows a 1-based start line and the import receives it 0-based, so 1
                ' becomes 0.
                ret = Import_Sirsk(path, CInt(numStartLine.Value) - 1, strErrMsg)
            ElseIf radHin.Checked Then
                ret = Import_Hin(path, CInt(numStartLine.Value) - 1, strErrMsg)
            Else
                ret = Import_Toksk(path, CInt(numStartLine.Value) - 1, strErrMsg)
            End If
        Catch ex As Exception
            ret = C_ERROR
            strErrMsg = ex.Message
        Finally
            If m_frmSyori IsNot Nothing Then
                ' Finally closes the progress form and restores F5 and the cursor whether the
                ' import succeeded, returned an error or threw.
                m_frmSyori.Close()
                m_frmSyori = Nothing
            End If
            Me.Cursor = Cursors.Default
            SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.CanUse)
        End Try

        ' The counts come from m_insCnt and m_updCnt, which are filled during the import.
        If ret = C_NORMAL Then
            MessageBox.Show("インポートが終了しました。" & vbCrLf & vbCrLf & "追加　" & m_insCnt & " 件" & vbCrLf & "更新　" & m_updCnt & " 件",
                            C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf strErrMsg = "" Then
            ' A failure with no message is the user's own cancel, so it is reported as information
            ' rather than as an error.
            MessageBox.Show("インポートを中止しました。", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The message says nothing was registered, which rests on the whole file being
            ' imported in one transaction.
            MessageBox.Show(strErrMsg & vbCrLf & vbCrLf & "インポートを中止しました。登録したデータはありません。",
                            C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

End Class

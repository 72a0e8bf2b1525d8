Option Explicit On

''' <summary>
''' コード変更（F70）：変更対象を選び、旧コード・新コードの組を入力するかファイルから読み込み、
''' 調べてから一つのトランザクションで各テーブルのコードを変更する（中止したときは元のまま）。
''' 選んだ対象の変更履歴を表示する。
''' </summary>
Public Class FRM_F70_001

    ''' <summary>変更対象（MDL_F70_001.enmTaisyo の順）の名前と、その履歴（UNYO_VAL）の始まり</summary>
    Private Shared ReadOnly C_TAISYO(,) As String = {
        {"得意先マスタ", "得意先コード"}, {"仕入先マスタ", "仕入先コード"}, {"商品マスタ", "商品コード"},
        {"納入先マスタ", "納入先コード"}, {"直送先マスタ", "直送先コード"}, {"倉庫マスタ", "倉庫コード"},
        {"事業所マスタ", "事業所コード"}, {"部課マスタ", "部課コード"}, {"担当者マスタ", "担当者コード"}, {"口座マスタ", "口座コード"},
        {"得意先分類1マスタ", "得意先分類コード"}, {"得意先分類2マスタ", "得意先分類コード"}, {"得意先分類3マスタ", "得意先分類コード"},
        {"得意先分類4マスタ", "得意先分類コード"}, {"得意先分類5マスタ", "得意先分類コード"},
        {"仕入先分類1マスタ", "仕入先分類コード"}, {"仕入先分類2マスタ", "仕入先分類コード"}, {"仕入先分類3マスタ", "仕入先分類コード"},
        {"仕入先分類4マスタ", "仕入先分類コード"}, {"仕入先分類5マスタ", "仕入先分類コード"},
        {"商品分類1マスタ", "商品分類コード1"}, {"商品分類2マスタ", "商品分類コード2"}, {"商品分類3マスタ", "商品分類コード3"},
        {"商品分類4マスタ", "商品分類コード4"}, {"商品分類5マスタ", "商品分類コード5"}, {"商品分類6マスタ", "商品分類コード6"},
        {"地区マスタ", "地区コード"}}

    Public Sub New()
        InitializeComponent()
        Try
            Me.Text = Me.lblFrmTitle.Text
            Me.pnl1.Dock = DockStyle.Fill
            ' Combo positions follow the C_TAISYO rows, 0 to 26, and SubF5Syori casts the position
            ' to enmTaisyo, so both must keep the same order.
            For ii As Integer = 0 To C_TAISYO.GetUpperBound(0)
                cboTaisyo.Items.Add(C_TAISYO(ii, 0))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.DialogResult = DialogResult.Abort
        End Try
    End Sub

    Private Sub FRM_F70_001_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim errMsg As String = ""
        Try
            If FK01_UpdateActivePG(gstrPgID, Me.Handle, errMsg) < 0 Then Exit Try
            '履歴に残す入力担当者名
            m_inpmanNm = ""
            If FK02.FK02_Search_Tanto(gstrInpMan, False, FK02.FK02Siyokbn.SiyoAll, "", "") = 0 Then
                m_inpmanNm = gusrFK02_Tanto.TAN_NM.Trim
            End If
            ' Moving from -1 to 0 raises SelectedIndexChanged, so the first target's history is
            ' shown on load.
            cboTaisyo.SelectedIndex = 0
        Catch ex As Exception
            errMsg = ex.Message
        Finally
            If errMsg <> "" Then MessageBox.Show(errMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>一覧（DataGridView）はファンクションキーを画面に渡さないので、F5～F12 はここで画面の処理にする</summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' keyData carries modifier bits, so only the bare keys fall between F5 (0x74) and F12
        ' (0x7B). Shift+F5 is 0x10074 and is left to the grid.
        If keyData >= Keys.F5 AndAlso keyData <= Keys.F12 AndAlso (dgvChg.ContainsFocus OrElse dgvRireki.ContainsFocus) Then
            ' Returning True after raising the form's KeyDown keeps the grid from also handling
            ' the key.
            Me.OnKeyDown(New KeyEventArgs(keyData))
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>変更対象を選ぶと、その変更履歴を表示する</summary>
    Private Sub cboTaisyo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTaisyo.SelectedIndexChanged
        ShowRireki()
    End Sub

    ''' <summary>選んだ対象の変更履歴（ReadRireki）を一覧に表示する</summary>
    Private Sub ShowRireki()
        Dim errMsg As String = ""
        Dim dateInpman As New List(Of String), info As New List(Of String), nm As New List(Of String)
        dgvRireki.Rows.Clear()
        ' With no selection the index is -1 and the history stays empty.
        If cboTaisyo.SelectedIndex < 0 Then Exit Sub
        ' Column 1 is passed, so all five customer classification entries pass the same text,
        ' 得意先分類コード.
        If ReadRireki(C_TAISYO(cboTaisyo.SelectedIndex, 1), dateInpman, info, nm, errMsg) < 0 Then
            MessageBox.Show(errMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' The three lists are read index by index, with info.Count setting how many rows are
        ' added.
        For ii As Integer = 0 To info.Count - 1
            dgvRireki.Rows.Add(dateInpman(ii), info(ii), nm(ii))
        Next
    End Sub

    ''' <summary>ファイル読込：タブ区切りの旧コード・新コードのファイルを選んで一覧に読み込む</summary>
    Private Sub btnRead_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRead.Click
        Dim errMsg As String = ""
        Using dlg As New OpenFileDialog
            dlg.Title = "コード変更ファイルの選択"
            dlg.Filter = "テキストファイル(*.txt;*.tsv)|*.txt;*.tsv|すべてのファイル(*.*)|*.*"
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ' Cancelling the dialog keeps the current list; it is cleared only once a file has
            ' been chosen.
            m_ChgList.Clear()
            ' On a read error the grid keeps its old rows, and F5 rebuilds m_ChgList from the
            ' grid, so the grid is what gets run.
            If ReadFile(dlg.FileName, chkSkip1Line.Checked, errMsg) < 0 Then
                MessageBox.Show(errMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End Using
        dgvChg.Rows.Clear()
        For Each info As ChgInfo In m_ChgList
            dgvChg.Rows.Add(info.OldCd, info.NewCd)
        Next
    End Sub

    ''' <summary>
    ''' F5:実行。一覧の組を調べ（ChangeErrCheck）、処理中画面を出して一つのトランザクションでコードを変更する。
    ''' エラーまたは中止のときはすべて元に戻す。
    ''' </summary>
    Protected Overrides Sub SubF5Syori()
        Dim errMsg As String = ""
        Dim inTrans As Boolean = False
        Try
            ' The grid, not the last file read, is the source: SetChgList rebuilds m_ChgList from
            ' it.
            If SetChgList(errMsg) < 0 Then Exit Try
            If m_ChgList.Count = 0 Then
                errMsg = "変更するコードを入力してください"
                Exit Try
            End If
            Dim taisyo As enmTaisyo = CType(cboTaisyo.SelectedIndex, enmTaisyo)
            If ChangeErrCheck(taisyo, errMsg) < 0 Then Exit Try
            If MessageBox.Show(C_TAISYO(taisyo, 0) & "のコードを変更します。よろしいですか？", C_MSGBOX_TITLE,
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Try

            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' Server time is read once, before the transaction begins.
            m_chgTime = gcnnMain.GetSvrTime(False)
            m_frmSyori = New FRM_COM09_001(Me, True, "コード変更中")
            m_frmSyori.SetBarValue(m_ChgList.Count)

            If gcnnMain.BeginTrans() <> Com01Def.Com01Err.Ok Then
                errMsg = "トランザクションの開始に失敗しました。" & vbCrLf & gcnnMain.ErrMsg
                Exit Try
            End If
            ' inTrans is True only while RunChange runs inside the transaction, so Finally rolls
            ' back after a RunChange failure or exception, and not once Commit has been tried.
            inTrans = True
            If RunChange(taisyo, errMsg) < 0 Then Exit Try
            inTrans = False
            If gcnnMain.Commit() <> Com01Def.Com01Err.Ok Then
                errMsg = "コード変更の確定に失敗しました。" & vbCrLf & gcnnMain.ErrMsg
                Exit Try
            End If
            dgvChg.Rows.Clear()
            m_ChgList.Clear()
            ' Closed before the success message; the second call in Finally then finds Nothing and
            ' does nothing.
            CloseSyori()
            MessageBox.Show("コード変更が終了しました", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            errMsg = ex.Message
        Finally
            If inTrans Then gcnnMain.RollBack()
            CloseSyori()
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If errMsg <> "" Then MessageBox.Show(errMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' The history is refreshed after every attempt, whether it succeeded or not.
            ShowRireki()
        End Try
    End Sub

    Private Sub CloseSyori()
        ' Returns at once when no progress form is open, so both the success path and Finally can
        ' call it.
        If m_frmSyori Is Nothing Then Exit Sub
        m_frmSyori.Close()
        m_frmSyori = Nothing
    End Sub

    ''' <summary>一覧の旧コード・新コードを m_ChgList にする（空の行は飛ばし、ReadFile と同じ決まりで調べる）</summary>
    Private Function SetChgList(ByRef PO_ErrMsg As String) As Integer
        m_ChgList.Clear()
        For Each row As DataGridViewRow In dgvChg.Rows
            If row.IsNewRow Then Continue For
            ' If turns a Nothing cell value into "", so empty new cells read as empty codes.
            Dim oldCd As String = CStr(If(row.Cells(0).Value, "")).Trim
            Dim newCd As String = CStr(If(row.Cells(1).Value, "")).Trim
            If oldCd = "" And newCd = "" Then Continue For
            If oldCd = "" Then
                ' Row numbers in messages are 1-based; grid index 0 is reported as 1行目.
                PO_ErrMsg = (row.Index + 1) & "行目の旧コードがありません。"
            ElseIf newCd = "" Then
                PO_ErrMsg = (row.Index + 1) & "行目の新コードがありません。"
            ElseIf oldCd = newCd Then
                PO_ErrMsg = (row.Index + 1) & "行目の旧コードと新コードが同じです。"
            End If
            ' Relies on PO_ErrMsg being empty on entry, as SubF5Syori passes it; a non-empty value
            ' would stop at the first row.
            If PO_ErrMsg <> "" Then Return -255
            Dim info As ChgInfo = Nothing
            info.Initialize(oldCd, newCd)
            m_ChgList.Add(info)
        Next
        Return 0
    End Function

    ''' <summary>変更対象のコード変更（分類は分類区分 "1"～"6"）</summary>
    Private Function RunChange(ByVal PI_Taisyo As enmTaisyo, ByRef PO_ErrMsg As String) As Integer
        Select Case PI_Taisyo
            Case enmTaisyo.TokskCd : Return ChangeTokskCd(PO_ErrMsg)
            Case enmTaisyo.SirskCd : Return ChangeSirskCd(PO_ErrMsg)
            Case enmTaisyo.HinCd : Return ChangeHinCd(PO_ErrMsg)
            Case enmTaisyo.NounyuCd : Return ChangeNounyuCd(PO_ErrMsg)
            Case enmTaisyo.ChokusoCd : Return ChangeChokusoCd(PO_ErrMsg)
            Case enmTaisyo.SoukoCd : Return ChangeSoukoCd(PO_ErrMsg)
            Case enmTaisyo.JigyouCd : Return ChangeJigyouCd(PO_ErrMsg)
            Case enmTaisyo.BukaCd : Return ChangeBukaCd(PO_ErrMsg)
            Case enmTaisyo.TanCd : Return ChangeTanCd(PO_ErrMsg)
            Case enmTaisyo.KozaCd : Return ChangeKozaCd(PO_ErrMsg)
            Case enmTaisyo.TokskBnrCd1 To enmTaisyo.TokskBnrCd5
                ' The number is the offset from the first entry plus one, so TokskBnrCd3 gives
                ' "3".
                Return ChangeTokskBnrCd(CStr(PI_Taisyo - enmTaisyo.TokskBnrCd1 + 1), PO_ErrMsg)
            Case enmTaisyo.SirskBnrCd1 To enmTaisyo.SirskBnrCd5
                Return ChangeSirskBnrCd(CStr(PI_Taisyo - enmTaisyo.SirskBnrCd1 + 1), PO_ErrMsg)
            Case enmTaisyo.HinBnrCd1 To enmTaisyo.HinBnrCd6
                ' Worked example: HinBnrCd4 - HinBnrCd1 + 1 = 4, passed as "4".
                Return ChangeHinBnrCd(CStr(PI_Taisyo - enmTaisyo.HinBnrCd1 + 1), PO_ErrMsg)
            ' Every value not listed above, not only TikuCd, reaches the area-code change.
            Case Else : Return ChangeTikuCd(PO_ErrMsg)
        End Select
    End Function

End Class

''' <summary>
''' データ出力の項目選択。出力する項目をチェックした順に並べ、その中から並べ替えを 3 つまで（昇順・降順）
''' 選ばせる。「出力」で FK12 の gusrFK12_ColSelect・gintFK12_SortCol・gstrFK12_SortType に入れる
''' （FK12_SelectCol が開く）。前に選んだ項目と並べ替えを初めに見せる。
''' </summary>
Public Class FRM_FK12

    ''' <summary>項目：(i, 0) 見出し、(i, 1) SELECT 句の列</summary>
    Private ReadOnly m_Cols As String(,)
    ''' <summary>チェックした項目（m_Cols の行）をチェックした順に</summary>
    Private ReadOnly m_Order As New List(Of Integer)

    ''' <summary>
    ''' List item i is row i of PI_Cols, so a CheckedListBox index can be used directly as a row of
    ''' m_Cols.
    ''' </summary>
    Public Sub New(ByVal PI_Title As String, ByVal PI_Cols As String(,))
        InitializeComponent()
        Me.Text = PI_Title & "　データ出力"
        m_Cols = PI_Cols
        For i As Integer = 0 To PI_Cols.GetLength(0) - 1
            lstCol.Items.Add(PI_Cols(i, 0))
        Next
        ' Index 0 is treated as ascending and index 1 as descending, as btnOk_Click reads them.
        For i As Integer = 0 To 2
            TypeCombo(i).SelectedIndex = 0
        Next
        ' Each SetItemChecked raises ItemCheck, which appends to m_Order, so the previous output
        ' order is rebuilt in the saved order. Saved columns no longer in PI_Cols (-1) are
        ' dropped, and repeated ones are skipped.
        For Each sel As FK12.gtypFK12_ColSelect In FK12.gusrFK12_ColSelect
            Dim idx As Integer = IndexOfCol(sel.SqlColNm)
            If idx >= 0 AndAlso Not m_Order.Contains(idx) Then lstCol.SetItemChecked(idx, True)
        Next
        ' The sort combos need m_Order filled before a previous sort column can be selected in
        ' them.
        RefreshSortItems()
        For i As Integer = 0 To 2
            Dim idx As Integer = -1
            For j As Integer = 0 To m_Cols.GetLength(0) - 1
                ' Saved sort columns are stored without their alias, so each row's SortExpr is
                ' compared. If several rows match, the last one wins.
                If FK12.gintFK12_SortCol(i) <> "" AndAlso SortExpr(m_Cols(j, 1)) = FK12.gintFK12_SortCol(i) Then idx = j
            Next
            ' A previous sort column is restored only if it is still an output item. Its combo
            ' index is its position in m_Order plus one, because index 0 is the blank entry.
            If idx >= 0 AndAlso m_Order.Contains(idx) Then
                SortCombo(i).SelectedIndex = m_Order.IndexOf(idx) + 1
                TypeCombo(i).SelectedIndex = If(FK12.gstrFK12_SortType(i) = "DESC", 1, 0)
            End If
        Next
    End Sub

    Private Function IndexOfCol(ByVal PI_SqlColNm As String) As Integer
        For i As Integer = 0 To m_Cols.GetLength(0) - 1
            ' The SQL column text must match exactly; the first matching row is returned.
            If m_Cols(i, 1) = PI_SqlColNm Then Return i
        Next
        Return -1
    End Function

    ''' <summary>並べ替えに使う式：列の別名（末尾の「AS 名前」）を除いたもの</summary>
    Private Shared Function SortExpr(ByVal PI_SqlColNm As String) As String
        ' The trailing alias is removed whatever its case. For example, "T.HIN_CD AS CD" gives
        ' "T.HIN_CD", while a column with no alias is returned unchanged.
        Return System.Text.RegularExpressions.Regex.Replace(PI_SqlColNm, "\s+AS\s+\w+\s*$", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    Private Function SortCombo(ByVal PI_No As Integer) As ComboBox
        ' PI_No is 0, 1 or 2, for the first, second and third sort slot.
        Return {cboSort1, cboSort2, cboSort3}(PI_No)
    End Function

    Private Function TypeCombo(ByVal PI_No As Integer) As ComboBox
        Return {cboType1, cboType2, cboType3}(PI_No)
    End Function

    Private Sub lstCol_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lstCol.ItemCheck
        ' ItemCheck fires before the state changes, so e.NewValue is read. Removing first means a
        ' re-checked item moves to the end of the output order.
        m_Order.Remove(e.Index)
        If e.NewValue = CheckState.Checked Then m_Order.Add(e.Index)
        RefreshSortItems()
    End Sub

    ''' <summary>並べ替えに選べるのは出力する項目（チェックした順）。選んでいた項目はそのまま残す。</summary>
    Private Sub RefreshSortItems()
        For i As Integer = 0 To 2
            Dim cbo As ComboBox = SortCombo(i)
            ' The kept choice is matched by heading text. If its item was unchecked, IndexOf gives
            ' -1 and Math.Max resets the combo to the blank entry.
            Dim keep As String = If(cbo.SelectedIndex > 0, CStr(cbo.SelectedItem), "")
            cbo.Items.Clear()
            cbo.Items.Add("")
            For Each idx As Integer In m_Order
                cbo.Items.Add(m_Cols(idx, 0))
            Next
            cbo.SelectedIndex = Math.Max(0, cbo.Items.IndexOf(keep))
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        ' At least one output item is required; nothing in FK12 is changed when this fails.
        If m_Order.Count = 0 Then
            MessageBox.Show("出力する項目を選択してください", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Dim sorts As New List(Of Integer)
        For i As Integer = 0 To 2
            If SortCombo(i).SelectedIndex > 0 Then
                ' The combo index minus one gives the position in m_Order, which then gives the
                ' m_Cols row.
                Dim idx As Integer = m_Order(SortCombo(i).SelectedIndex - 1)
                ' One column in two sort slots is rejected before anything is written to FK12.
                If sorts.Contains(idx) Then
                    MessageBox.Show("並べ替えの項目が重複しています", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                sorts.Add(idx)
            End If
        Next
        ' Output columns are stored in the order they were checked.
        Dim cols(m_Order.Count - 1) As FK12.gtypFK12_ColSelect
        For i As Integer = 0 To m_Order.Count - 1
            cols(i).SqlColNm = m_Cols(m_Order(i), 1)
        Next
        FK12.gusrFK12_ColSelect = cols
        ' Slots are kept in their positions and not packed together, so a blank first slot with a
        ' set second slot stays that way.
        For i As Integer = 0 To 2
            If SortCombo(i).SelectedIndex > 0 Then
                FK12.gintFK12_SortCol(i) = SortExpr(m_Cols(m_Order(SortCombo(i).SelectedIndex - 1), 1))
                FK12.gstrFK12_SortType(i) = If(TypeCombo(i).SelectedIndex = 1, "DESC", "ASC")
            Else
                FK12.gintFK12_SortCol(i) = ""
                FK12.gstrFK12_SortType(i) = ""
            End If
        Next
        ' Setting DialogResult closes the dialog. If it is closed any other way, the FK12 values
        ' stay as they were.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class

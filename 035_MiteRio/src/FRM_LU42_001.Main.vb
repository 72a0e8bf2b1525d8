Imports GrapeCity.Win.Editors

''' <summary>
''' 合計集計表の画面：対象伝票に合わせた集計項目・出力項目・並び順の一覧、画面から条件への書き写し、出力項目の
''' 全選択・全解除、出力先フォルダの参照、保存した条件（帳票種類）の一覧と読み込み。
''' </summary>
Partial Public Class FRM_LU42_001

    '処理モード（画面の状態）
    Private Enum MyMode
        InitErr = 0             '初期化失敗
        Init = 1                '条件入力
    End Enum

    ''' <summary>保存した条件（帳票種類）の一覧（帳票種類名の下に出す）</summary>
    Private m_mnuJoken As ContextMenuStrip

    ''' <summary>並び順コンボの先頭（空白）と集計項目１～４の数。出力項目はその後に同じ並びで続く。</summary>
    Private Const C_SORT_ITEM_TOP As Integer = 5

    ''' <summary>並び順にできる出力項目（粗利率・累計・平均単価は明細ごとに計算するので並び順にできない）</summary>
    Private Shared Function CanSort(ByVal PI_Item As String) As Boolean
        ' Substring tests decide the result. For example, 粗利率 gives False, 平均売上単価 gives False
        ' because it contains both 平均 and 単価, 純売上数量累計 gives False, and 純売上金額 gives True.
        ' SetCboSortItem and btnAllSelect_Click use this to decide which output items may appear
        ' in the sort combos.
        Return Not (PI_Item = "粗利率" Or PI_Item.IndexOf("累計") >= 0 Or (PI_Item.IndexOf("平均") >= 0 And PI_Item.IndexOf("単価") >= 0))
    End Function

#Region "画面の条件"

    ''' <summary>画面の入力を m_joken に書き写す（集計項目の見出し、出力項目の桁も）。0、または -255（PO_ErrMsg）。</summary>
    Private Function SetJoken(ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            With m_joken
                .JokenNm = txtJokenNm.Text.Trim()
                ' If no format or document type is selected, SelectedItem is Nothing. The
                ' resulting exception is caught and returned as -255.
                .Syosiki = CInt(cboSyosiki.SelectedItem.Tag)
                .TaisyoDen = CType(CInt(cboDenpyo.SelectedItem.Tag), MDL_LU42_001.enmDenpyo)
                For i As Integer = 0 To 3
                    ' An unselected aggregation combo is stored as 0, which is enmSyukei.None.
                    ' LevelCount later stops counting at the first 0.
                    .Syukei(i) = If(m_ctlCboSyukei(i).SelectedIndex < 0, 0, CInt(m_ctlCboSyukei(i).SelectedItem.Tag))
                    .CodeOn(i) = m_ctlChkCodeOn(i).Checked
                    Dim cd As Integer = .Syukei(i)
                    ' When cd is 0 there is no match. FirstOrDefault then returns an empty
                    ' structure: CdFmt is 0 and both strings are Nothing, which is why the next
                    ' two lines fall back to "".
                    Dim item As MDL_LU42_001.typSyukeiItem = MDL_LU42_001.SyukeiItems.FirstOrDefault(Function(s) s.Cd = cd)
                    .SyukeiCdFmt(i) = item.CdFmt
                    .SyukeiCdStr(i) = If(item.CdStr, "")
                    .SyukeiNmStr(i) = If(item.NmStr, "")
                    ' The sort Tag is "" for the blank top item, SYUKEI_CD1 to SYUKEI_CD4 for
                    ' aggregation items, or the output item name itself.
                    .SortItem(i) = If(m_ctlCboSortItem(i).SelectedIndex < 0, "", CStr(m_ctlCboSortItem(i).SelectedItem.Tag))
                    .SortType(i) = If(m_ctlCboSortType(i).SelectedIndex < 0, "ASC", CStr(m_ctlCboSortType(i).SelectedItem.Tag))
                Next
                ' There are only three subtotal flags. The fourth aggregation item has nothing
                ' below it, so it never gets a subtotal in GetData_Gokei.
                For i As Integer = 0 To 2
                    .GokeiOn(i) = m_ctlChkGokeiOn(i).Checked
                Next
                .KaiSheetOn = chkKaiSheet.Checked
                .Zeikomi = chkZeikomi.Checked
                .ZeiSyutuHou = CInt(cboZeiSyutuHou.SelectedItem.Tag)
                ' Index 1 of the parent-child combo means aggregate to the parent. Index 0, which
                ' DenpyoChanged forces for purchases, means off.
                .OyakoSyuyaku = (cboOyakoSyuyaku.SelectedIndex = 1)
                ' Output items are copied in the order they appear in lstSelectItem, which is the
                ' order they were checked, not the lstOutputItem order.
                .OutputItem = lstSelectItem.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToList()
                ' The digit list is parallel to OutputItem by index, so both must always be
                ' rebuilt together.
                .OutputItemKeta = .OutputItem.Select(Function(s) MDL_LU42_001.OutputKeta(s)).ToList()
                .DenYmdFr = txtDenYmdFr.Text.Trim()
                .DenYmdTo = txtDenYmdTo.Text.Trim()
                .JigyouCd = If(cboJigyou.SelectedIndex < 0, "", CStr(cboJigyou.SelectedItem.Tag))
                .TokskCdFr = txtTokskCdFr.Text.Trim()
                .TokskCdTo = txtTokskCdTo.Text.Trim()
                .HinCdFr = txtHinCdFr.Text.Trim()
                .HinCdTo = txtHinCdTo.Text.Trim()
            End With
            Return 0
        Catch ex As Exception
            ' Frame 0 is the current method, so the message names this class and method after the
            ' exception text.
            Dim sysStackFrame As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sysStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf & sysStackFrame.GetMethod().Name
            Return -255
        End Try
    End Function

    ''' <summary>
    ''' 対象伝票（売上・仕入）に合わせる：取引先の見出しとコード、その伝票の集計項目（選んでいた項目は残せれば残す）、
    ''' 親子集約（売上だけ）、出力項目と並び順の一覧。対象伝票が選ばれていなければ売上。0、または -255（PO_ErrMsg）。
    ''' </summary>
    Private Function DenpyoChanged(ByRef PO_ErrMsg As String) As Integer
        ' The caller's busy flag is saved and restored in Finally. This lets a nested call leave
        ' an outer True intact while the control changes below still skip their own event
        ' handlers.
        Dim syorityu As Boolean = m_Syorityu
        Try
            PO_ErrMsg = ""
            m_Syorityu = True
            ' Setting the index here does not re-enter this method, because m_Syorityu is already
            ' True.
            If cboDenpyo.SelectedIndex < 0 Then cboDenpyo.SelectedIndex = 0
            Dim uri As Boolean = (CInt(cboDenpyo.SelectedItem.Tag) = MDL_LU42_001.enmDenpyo.Uri)

            '取引先
            lblTokskTitle.Text = If(uri, "得意先", "仕入先")
            ' Both range boxes switch master together and are cleared, since a customer code is
            ' not valid as a supplier code or the other way round.
            For Each cd As Ctl_GcCdBox In {txtTokskCdFr, txtTokskCdTo}
                cd.orgTargetMaster = If(uri, Ctl_GcCdBox.CdBoxMstType.Toksk, Ctl_GcCdBox.CdBoxMstType.Sirsk)
                cd.Text = ""
            Next
            lblTokskRmFr.Text = ""
            lblTokskRmTo.Text = ""

            '集計項目（先頭は未選択）
            For Each cbo As Ctl_GcColorCombo In m_ctlCboSyukei
                ' The previous selection is kept as its code. A combo with nothing selected counts
                ' as 0.
                Dim before As Integer = If(cbo.SelectedIndex < 0, 0, CInt(cbo.SelectedItem.Tag))
                cbo.Items.Clear()
                ' The blank top item carries Tag 0, so a cleared combo maps back to
                ' enmSyukei.None.
                cbo.AddList("", 0)
                For Each item As MDL_LU42_001.typSyukeiItem In MDL_LU42_001.SyukeiItems
                    ' Only items flagged for the current document type are added. For example, 得意先
                    ' exists only for 売上 and 仕入先 only for 仕入.
                    If If(uri, item.Uri, item.Sir) Then cbo.AddList(item.Nm, CInt(item.Cd))
                Next
                ' The previous code is passed back in. After switching from 売上 to 仕入, a previous
                ' 得意先 (code 1) is no longer in the list.
                FK04_GetComboSelectIndex(CObj(cbo), CStr(before), True, 0)
            Next

            '親子集約は売上だけ
            If Not uri Then cboOyakoSyuyaku.SelectedIndex = 0
            ' For purchases the combo is reset to off and locked, because parent aggregation is
            ' only built into the sales SQL.
            cboOyakoSyuyaku.ReadOnly = Not uri

            '出力項目
            lstOutputItem.Items.Clear()
            ' Replacing the list leaves every item unchecked. The selection order is cleared next
            ' so it never holds names from the other document type.
            lstOutputItem.Items.AddRange(If(uri, MDL_LU42_001.OutputItems_Uri, MDL_LU42_001.OutputItems_Sir))
            lstSelectItem.Items.Clear()
            ' The sort combos must be rebuilt after the new output list is in place, because their
            ' hidden items mirror that list by position.
            If SetCboSortItem(PO_ErrMsg) < 0 Then Return -255

            ' The cross-table rules are applied again because the aggregation combos were just
            ' refilled.
            SyosikiChanged()
            Return 0
        Catch ex As Exception
            Dim sysStackFrame As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sysStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf & sysStackFrame.GetMethod().Name
            Return -255
        Finally
            m_Syorityu = syorityu
        End Try
    End Function

    ''' <summary>
    ''' 並び順コンボ 4 つ：先頭は空白、1～4 は集計項目１～４（Tag は SYUKEI_CD1～4）、その後に出力項目を同じ並びで
    ''' 隠して入れる（Tag は項目名、チェックされると表示）。0、または -255（PO_ErrMsg）。
    ''' </summary>
    Private Function SetCboSortItem(ByRef PO_ErrMsg As String) As Integer
        ' Each combo has this layout: index 0 is blank, indexes 1 to 4 are the aggregation items,
        ' and output item i sits at index C_SORT_ITEM_TOP + i. btnAllSelect_Click depends on that
        ' offset.
        Try
            PO_ErrMsg = ""
            For Each cbo As Ctl_GcColorCombo In m_ctlCboSortItem
                cbo.Items.Clear()
                cbo.AddList("", "")
                For i As Integer = 1 To 4
                    ' StrConv Wide turns the digit into its full-width form, so the label reads
                    ' 集計項目１ and so on.
                    cbo.AddList("集計項目" & StrConv(CStr(i), VbStrConv.Wide), "SYUKEI_CD" & i)
                Next
                For i As Integer = 0 To lstOutputItem.Items.Count - 1
                    Dim item As String = lstOutputItem.Items(i).ToString().Trim()
                    cbo.AddList(item, item)
                    ' An output item is visible only if it is checked and CanSort allows it.
                    cbo.Items(cbo.Items.Count - 1).Visible = lstOutputItem.GetItemChecked(i) AndAlso CanSort(item)
                Next
                ' Every rebuild resets the sort choices to blank.
                cbo.SelectedIndex = 0
            Next
            Return 0
        Catch ex As Exception
            Dim sysStackFrame As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sysStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf & sysStackFrame.GetMethod().Name
            Return -255
        End Try
    End Function

    ''' <summary>クロス集計表は集計項目１（縦）と２（横）だけ：その 2 つは未選択にできず、３・４は使わない</summary>
    Private Sub SyosikiChanged()
        ' This compares the format combo's position with the enum, so the combo items must stay in
        ' enmSyosiki order.
        Dim cross As Boolean = (cboSyosiki.SelectedIndex = MDL_LU42_001.enmSyosiki.Cross)
        For i As Integer = 0 To 3
            Dim cbo As Ctl_GcColorCombo = m_ctlCboSyukei(i)
            ' Combos that have not been filled yet, before DenpyoChanged has run, are skipped.
            If cbo.Items.Count = 0 Then Continue For
            If i <= 1 Then
                cbo.Items(0).Visible = Not cross
                ' Cross tables cannot leave items 1 and 2 blank. Combo 1 falls back to index 1 and
                ' combo 2 to index 2, so they start on different items; under 売上 those are 得意先 and
                ' 商品.
                If cross AndAlso cbo.SelectedIndex <= 0 AndAlso cbo.Items.Count > i + 1 Then cbo.SelectedIndex = i + 1
            Else
                ' Items 3 and 4 are cleared and disabled for the cross table, because
                ' GetData_Cross reads only two levels.
                If cross Then cbo.SelectedIndex = 0
                cbo.Enabled = Not cross
            End If
        Next
    End Sub

    Private Sub cboDenpyo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboDenpyo.SelectedIndexChanged
        ' Changes made by code while m_Syorityu is True are ignored here.
        If m_Syorityu Then Exit Sub
        Dim strErrMsg As String = ""
        If DenpyoChanged(strErrMsg) < 0 Then
            MessageBox.Show(strErrMsg, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub cboSyosiki_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSyosiki.SelectedIndexChanged
        If m_Syorityu Then Exit Sub
        '対象伝票がまだ選ばれていなければ（起動時）、その一覧から作る
        If cboDenpyo.SelectedIndex < 0 Then
            cboDenpyo.SelectedIndex = 0
        Else
            SyosikiChanged()
        End If
    End Sub

#End Region

#Region "出力項目・出力先"

    ''' <summary>出力項目をすべて選ぶ（一覧の順に選択順へ足し、並び順にできるものは並び順に出す）</summary>
    Private Sub btnAllSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAllSelect.Click
        ' The flag is set so handlers that check m_Syorityu skip the check changes made below.
        m_Syorityu = True
        Try
            For i As Integer = 0 To lstOutputItem.Items.Count - 1
                ' Items that are already checked keep their place in the selection order. Only
                ' newly checked items are appended, in list order.
                If lstOutputItem.GetItemChecked(i) Then Continue For
                Dim item As String = lstOutputItem.Items(i).ToString().Trim()
                lstOutputItem.SetItemChecked(i, True)
                lstSelectItem.Items.Add(item)
                For Each cbo As Ctl_GcColorCombo In m_ctlCboSortItem
                    ' List index i maps to sort combo index C_SORT_ITEM_TOP + i. For example, the
                    ' first output item is at index 5.
                    cbo.Items(C_SORT_ITEM_TOP + i).Visible = CanSort(item)
                Next
            Next
        Finally
            m_Syorityu = False
        End Try
    End Sub

    ''' <summary>出力項目の選択をすべて外す（選択順を空にし、並び順から出力項目を外す）</summary>
    Private Sub btnAllKaijo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAllKaijo.Click
        m_Syorityu = True
        Try
            For i As Integer = 0 To lstOutputItem.Items.Count - 1
                lstOutputItem.SetItemChecked(i, False)
            Next
            lstSelectItem.Items.Clear()
            For Each cbo As Ctl_GcColorCombo In m_ctlCboSortItem
                ' Only output-item entries are hidden. The blank entry and the four aggregation
                ' entries stay visible.
                For i As Integer = C_SORT_ITEM_TOP To cbo.Items.Count - 1
                    cbo.Items(i).Visible = False
                Next
                ' A sort choice that pointed at an output item is reset to blank, while a sort on
                ' an aggregation item is kept.
                If cbo.SelectedIndex >= C_SORT_ITEM_TOP Then cbo.SelectedIndex = 0
            Next
        Finally
            m_Syorityu = False
        End Try
    End Sub

    ''' <summary>出力先フォルダを選ぶ</summary>
    Private Sub btnSansyo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSansyo.Click
        Using fbd As New FolderBrowserDialog
            fbd.Description = "出力先フォルダを指定してください"
            ' The dialog starts in the current folder only when that folder exists.
            If txtDirNm.Text.Trim() <> "" AndAlso System.IO.Directory.Exists(txtDirNm.Text.Trim()) Then fbd.SelectedPath = txtDirNm.Text.Trim()
            If fbd.ShowDialog(Me) = DialogResult.OK Then
                txtDirNm.Text = fbd.SelectedPath
            End If
        End Using
    End Sub

#End Region

#Region "保存した条件"

    ''' <summary>
    ''' 帳票種類名のドロップダウン：保存した条件の一覧を読み直し、名前の下に出す（選ぶとその条件を読む）。
    ''' 呼出元が画面でなければ（削除の後など）一覧を読み直すだけ。
    ''' </summary>
    Private Sub txtJokenNm_DropDownOpen(ByVal sender As Object, ByVal e As DropDownOpeningEventArgs) Handles txtJokenNm.DropDownOpening
        Dim strErrMsg As String = ""
        Try
            ' The control's own dropdown is cancelled, and the saved-condition list is shown as a
            ' context menu instead.
            e.Cancel = True
            ' On a read failure strErrMsg is already set, and Finally shows it.
            If ReadJokenNm_FromDB(m_tyohyoList, strErrMsg) < 0 Then Exit Try
            ' One menu is created and reused. Its items are cleared and rebuilt on every open, so
            ' deleted conditions disappear from it.
            If m_mnuJoken Is Nothing Then m_mnuJoken = New ContextMenuStrip
            m_mnuJoken.Items.Clear()
            For Each t As MDL_LU42_001.typTyohyo In m_tyohyoList
                Dim mi As ToolStripItem = m_mnuJoken.Items.Add(t.Nm)
                mi.Tag = t.No
                AddHandler mi.Click, AddressOf mnuJoken_Click
            Next
            '読み込んでいる条件がなければ追加できる
            If m_jokenNo = 0 Then btnJokenAdd.Enabled = True
            ' When called from code with sender Nothing, only the list is refreshed. An empty list
            ' never shows the menu.
            If sender IsNot Nothing AndAlso m_tyohyoList.Count > 0 Then
                m_mnuJoken.Show(txtJokenNm, New Point(0, txtJokenNm.Height))
            End If
        Catch ex As Exception
            Dim sysStackFrame As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & sysStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf & sysStackFrame.GetMethod().Name
        Finally
            If strErrMsg <> "" Then MessageBox.Show(strErrMsg, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>一覧で選んだ条件を読み、画面に出す</summary>
    Private Sub mnuJoken_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim strErrMsg As String = ""
        Try
            ' The menu item's Tag holds the condition number taken from typTyohyo.No.
            m_jokenNo = CInt(CType(sender, ToolStripItem).Tag)
            ' If nothing is saved under the number, ReadJoken_FromDB sets m_jokenNo to 0, so the
            ' next line does not refill the screen.
            If MDL_LU42_001.ReadJoken_FromDB(m_jokenNo, strErrMsg) < 0 Then Exit Try
            If m_jokenNo <> 0 Then InitControl_FromJoken(strErrMsg)
        Catch ex As Exception
            Dim sysStackFrame As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & sysStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf & sysStackFrame.GetMethod().Name
        Finally
            If strErrMsg <> "" Then MessageBox.Show(strErrMsg, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

#End Region

End Class

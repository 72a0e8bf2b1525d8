' Restores a saved set of report conditions into the screen, validates what was entered, and on
' the output key writes a spreadsheet report. Output runs FncErrCheck, asks for a save path,
' deletes any file already there, checks the template exists, opens a progress form, then fetches
' data into m_ds with GetData. It then writes a work text file and runs a workbook macro that
' reads it. MDL_LU42_Main.m_joken holds the shared conditions, and its Syosiki value picks the
' normal (0) or cross path in both GetData and SubF10Syori. The functions return 0 on success and
' keep -255 on any failure.
Imports GrapeCity.Win.Editors
Imports GrapeCity.Win.Input.Interop

Partial Public Class FRM_LU42_001
    Inherits MiteRio.FRM_COM01_001

#Region " 定数・変数定義 "
    ''' <summary>
    ''' The leading backslash lets this be appended straight to the temp folder path; both report
    ''' formats write to this same work file name.
    ''' </summary>
    Private Const C_WK_TXTFILE_NM As String = "\wk_合計集計表.txt"      'ワークファイル名
    ''' <summary>
    ''' Macro run when Syosiki is 0.
    ''' </summary>
    Private Const C_LST_MACRO_NM_GOKEI As String = "gSubLu42Gokei_MakeExcel"     'マクロ名
    ''' <summary>
    ''' Macro run for any Syosiki other than 0.
    ''' </summary>
    Private Const C_LST_MACRO_NM_CROSS As String = "gSubLu42Cross_MakeExcel"     'マクロ名

    ''' <summary>
    ''' Set True by InitControl_FromJoken only after btnAllKaijo_Click has reset the lists. It is
    ''' cleared both after the restore and in Finally, so an exception or early exit cannot leave it
    ''' set.
    ''' </summary>
    Private m_Syorityu As Boolean               '出力項目リスト操作処理中

    '出力エクセルテンプレート
#End Region

#Region " コントロール "
#End Region

#Region " 条件情報取得 - InitControl_FromJoken "
    ''' <summary>
    ''' 条件情報取得
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0　：　正常終了</returns>
    ''' <remarks></remarks>
    Private Function InitControl_FromJoken(
                    ByRef PO_ErrMsg As String
                    ) As Integer

        ' Stays -255 unless every step completes; each Exit Try leaves this failure value to be
        ' returned.
        Dim FncRtn As Integer = -255

        Try
            ' Cleared first so a caller sees empty text on success.
            PO_ErrMsg = ""

            '条件１固定
            With MDL_LU42_Main.m_joken

                '条件名
                txtJokenNm.Text = .JokenNm

                '書式
                cboSyosiki.SelectedIndex = .Syosiki

                '対象伝票
                cboDenpyo.SelectedIndex = .TaisyoDen

                '伝票非対象項目注意喚起判断
                If DenpyoChanged(PO_ErrMsg) < 0 Then
                    ' Runs after cboDenpyo has its restored index, so it checks against the
                    ' restored slip type; a negative result aborts and leaves its message in
                    ' PO_ErrMsg.
                    Exit Try
                End If

                '集計項目
                For idx As Integer = 0 To 3
                    ' Each aggregate combo is matched on its item Tag, not on its position. Index
                    ' 0 is set first, so a stored code that matches no Tag leaves the combo at
                    ' index 0.
                    Dim cbo As Ctl_GcColorCombo = m_ctlCboSyukei(idx)
                    cbo.SelectedIndex = 0
                    For i As Integer = 0 To cbo.Items.Count - 1
                        If CInt(cbo.Items(i).Tag) = .Syukei(idx) Then
                            cbo.SelectedIndex = i
                            Exit For
                        End If
                    Next

                    'コード表示
                    m_ctlChkCodeOn(idx).Checked = .CodeOn(idx)

                    '集計表示
                    If idx <= 2 Then
                        ' Only the first three levels have a total checkbox, so index 3 is skipped
                        ' here.
                        m_ctlChkGokeiOn(idx).Checked = .GokeiOn(idx)
                    End If

                    '開始シート
                    If idx = 0 Then
                        ' The start-sheet option belongs to level 1 alone.
                        chkKaiSheet.Checked = .KaiSheetOn
                    End If

                Next

                '税込表示
                chkZeikomi.Checked = .Zeikomi

                '税出方法
                FK04.FK04_GetComboSelectIndex(cboZeiSyutuHou, CStr(.ZeiSyutuHou), True, 0, 0)

                '親子集約
                If .OyakoSyuyaku = True Then
                    ' True maps to index 1 and False to index 0.
                    cboOyakoSyuyaku.SelectedIndex = 1
                Else
                    cboOyakoSyuyaku.SelectedIndex = 0
                End If

                '選択・非選択の項目を初期化
                btnAllKaijo_Click(Nothing, Nothing)
                m_Syorityu = True   '設定中

                '出力項目選択処理
                For idx As Integer = 0 To .OutputItem.Count - 1

                    '選択リストにセット
                    For i As Integer = 0 To lstOutputItem.Items.Count - 1
                        If lstOutputItem.Items(i).ToString = .OutputItem(idx) Then
                            lstOutputItem.SetItemChecked(i, True)
                            lstSelectItem.Items.Add(.OutputItem(idx))

                            '明細行表示の出力項目
                            If Not (.OutputItem(idx) = "粗利率" Or _
                                .OutputItem(idx).IndexOf("累計") >= 0 Or _
                                (.OutputItem(idx).IndexOf("平均") >= 0 And _
                                    .OutputItem(idx).IndexOf("単価") >= 0)) Then

                                For j As Integer = 0 To 3
                                    ' Each sort combo entry sits 5 places after its output-list
                                    ' entry; e.g. output item 3 is sort entry 8. As when an item
                                    ' is checked, all but the detail-line items are unhidden, in
                                    ' all four sort combos.
                                    Dim IDX2 As Integer = 5 + i
                                    m_ctlCboSortItem(j).Items(IDX2).Visible = True
                                Next

                            End If

                            ' Stops at the first entry with matching text, so if texts repeat only
                            ' the first is checked.
                            Exit For
                        End If
                    Next
                Next

                '並び順
                For j As Integer = 0 To 3
                    ' Tags and stored keys are both trimmed before comparing. If nothing matches,
                    ' the combo keeps whatever index it already had.
                    For i As Integer = 0 To m_ctlCboSortItem(j).Items.Count - 1
                        If m_ctlCboSortItem(j).Items(i).Tag.ToString.Trim = .SortItem(j).Trim Then
                            m_ctlCboSortItem(j).SelectedIndex = i
                            Exit For
                        End If
                    Next

                    '昇順・降順
                    If .SortType(j) = "ASC" Then
                        ' Only the exact text "ASC" selects ascending; any other value, including
                        ' empty, selects index 1.
                        m_ctlCboSortType(j).SelectedIndex = 0
                    Else
                        m_ctlCboSortType(j).SelectedIndex = 1
                    End If
                Next

                '更新可能
                btnJokenUpd.Enabled = True

                '削除可能
                btnJokenDel.Enabled = True

                '追加不可能
                btnJokenAdd.Enabled = False

            End With

            ' Also done in Finally; here it marks the normal end of the restore before success is
            ' recorded.
            m_Syorityu = False   '設定終了

            FncRtn = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message names its declaring type
            ' and method.
            Dim sysStackFrame As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                            & sysStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf _
                            & sysStackFrame.GetMethod().Name
        Finally
            ' Finally runs on Exit Try and on exceptions too, so the flag is always reset.
            m_Syorityu = False   '設定終了
        End Try

        Return FncRtn

    End Function
#End Region

#Region " データ取得 - GetData "
    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <returns>0　：　正常終了</returns>
    ''' <remarks></remarks>
    Private Function GetData() As Integer

        ' Callees fill this by reference, and Finally shows it once; a failure that leaves it
        ' empty returns -255 without any message.
        Dim strErrMsg As String = "" 'エラーメッセージ
        Dim FncRtn As Integer = -255

        Try
            'データ取得用SQL編集
            If SetJoken(strErrMsg) < 0 Then
                ' The data is only rebuilt after SetJoken succeeds; on failure the previous m_ds
                ' is left in place.
                Exit Try
            End If

            '取得データ用DataSetの再設定
            If Not m_ds Is Nothing Then
                ' The old DataSet is disposed and replaced on each call so tables from an earlier
                ' run cannot remain; SubF10Syori reads Tables(0) of the new one.
                m_ds.Dispose()
                m_ds = Nothing
            End If
            m_ds = New DataSet

            ' 0 takes the normal path; any other format value takes the cross path.
            If MDL_LU42_Main.m_joken.Syosiki = 0 Then
                'データ取得処理（通常）
                If GetData_Gokei(m_ds, strErrMsg) < 0 Then
                    Exit Try
                End If
            Else
                'データ取得処理（クロス）
                If GetData_Cross(m_ds, strErrMsg) < 0 Then
                    Exit Try
                End If
            End If

            FncRtn = 0

        Catch ex As Exception
            Dim sysStackFrame As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf _
                            & sysStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf _
                            & sysStackFrame.GetMethod().Name
        Finally
            ' Shown only when there is text, so the caller does not show this error again.
            If strErrMsg <> "" Then MessageBox.Show(strErrMsg, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return FncRtn

    End Function
#End Region

#Region " エラーチェック - FncErrCheck "
    ''' <summary>
    ''' エラーチェック
    ''' </summary>
    ''' <returns>0　：　正常終了</returns>
    ''' <remarks></remarks>
    Private Function FncErrCheck() As Integer

        Dim ErrMsg As String = ""
        Dim FncRtn As Integer = -255

        Try
            '文字列項目のtrim
            txtJokenNm.Text = txtJokenNm.Text.Trim
            ' Trimmed values are written back, so the save dialog later uses the trimmed condition
            ' name and folder.
            txtDirNm.Text = txtDirNm.Text.Trim

            '日付の整合チェック
            If txtDenYmdFr.Text.Trim <> "" And txtDenYmdTo.Text.Trim <> "" Then
                ' The dates are compared as text, not as dates, and only when both ends are
                ' filled.
                If txtDenYmdFr.Text > txtDenYmdTo.Text Then
                    ActiveControl = txtDenYmdTo
                    ErrMsg = "伝票日付の範囲指定が不正です"

                    ' The form was disabled by SubF10Syori, so it is re-enabled before the message
                    ' box appears.
                    Me.Enabled = True
                    Me.Cursor = System.Windows.Forms.Cursors.Default

                    MessageBox.Show(ErrMsg, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Cleared so Finally does not show the same message a second time.
                    ErrMsg = ""
                    Exit Try
                End If
            End If

            '取引先の整合チェック
            If txtTokskCdFr.Text <> "" And txtTokskCdTo.Text <> "" Then
                ' These codes are not trimmed, unlike the dates. A blank end leaves that side of
                ' the range open and is not checked.
                If txtTokskCdFr.Text > txtTokskCdTo.Text Then
                    ActiveControl = txtTokskCdTo
                    MessageBox.Show(lblTokskTitle.Text & "の範囲指定が不正です", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                End If
            End If

            '商品の整合チェック
            If txtHinCdFr.Text <> "" And txtHinCdTo.Text <> "" Then
                If txtHinCdFr.Text > txtHinCdTo.Text Then
                    ActiveControl = txtHinCdTo
                    MessageBox.Show("商品の範囲指定が不正です", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                End If
            End If

            '集計１～4の4項目が未選択の場合、エラー
            Dim syuItem1 As Integer
            Dim syuItem2 As Integer
            Dim syuItem3 As Integer
            Dim syuItem4 As Integer

            ' A format Tag of 0 means normal; only then must aggregates be filled from the top
            ' without gaps.
            If CInt(cboSyosiki.SelectedItem.Tag) = 0 Then

                '全ての書式が通常の場合、上から詰めて入力する
                syuItem1 = cboSyukei1.SelectedIndex
                syuItem2 = cboSyukei2.SelectedIndex
                syuItem3 = cboSyukei3.SelectedIndex
                syuItem4 = cboSyukei4.SelectedIndex

                If syuItem1 = 0 And (syuItem2 > 0 Or syuItem3 > 0 Or syuItem4 > 0) Then
                    ActiveControl = cboSyukei1
                    MessageBox.Show("集計項目は上から選択してください", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                ElseIf syuItem2 = 0 And (syuItem3 > 0 Or syuItem4 > 0) Then
                    ActiveControl = cboSyukei2
                    MessageBox.Show("集計項目は上から選択してください", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                ElseIf syuItem3 = 0 And syuItem4 > 0 Then
                    ActiveControl = cboSyukei3
                    MessageBox.Show("集計項目は上から選択してください", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                ElseIf syuItem1 = syuItem2 Or syuItem1 = syuItem3 Or syuItem1 = syuItem4 Then
                    ActiveControl = cboSyukei1
                    MessageBox.Show("集計項目が重複しています", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                ElseIf syuItem2 <> 0 And (syuItem2 = syuItem3 Or syuItem2 = syuItem4) Then
                    ActiveControl = cboSyukei2
                    MessageBox.Show("集計項目が重複しています", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                ElseIf syuItem3 <> 0 Then
                    If syuItem3 = syuItem4 Then
                        ActiveControl = cboSyukei3
                        MessageBox.Show("集計項目が重複しています", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Try
                    End If
                End If

            Else
                '通常と集計位置表示の場合、上から詰めて入力する必要なし
                If cboSyukei1.SelectedIndex = cboSyukei2.SelectedIndex Then
                    ActiveControl = cboSyukei2
                    MessageBox.Show("集計項目が重複しています", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                End If
            End If

            '出力項目の選択数チェック
            If lstSelectItem.Items.Count = 0 Then
                ' At least one output item must be in the selected list.
                ActiveControl = lstOutputItem
                MessageBox.Show("出力項目を１つ以上選択してください", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try
            End If

            ' A sort combo with no selection (-1) is forced to 0, so the checks below treat it as
            ' none.
            For i As Integer = 0 To 3
                If m_ctlCboSortItem(i).SelectedIndex < 0 Then
                    m_ctlCboSortItem(i).SelectedIndex = 0
                End If
            Next

            'Sort指定すべてなしならコード昇順
            syuItem1 = cboSortItem1.SelectedIndex
            syuItem2 = cboSortItem2.SelectedIndex
            syuItem3 = cboSortItem3.SelectedIndex
            syuItem4 = cboSortItem4.SelectedIndex

            ' With no sort given, index 1 is set, and indices 2 to 4 only for the aggregate levels
            ' that are selected. For example, levels 1 and 2 give 1, 2, 0, 0. The duplicate check
            ' below still sees the earlier all-zero values, so it passes.
            If syuItem1 = 0 And syuItem2 = 0 And syuItem3 = 0 And syuItem4 = 0 Then
                cboSortItem1.SelectedIndex = 1
                '2番目から詰めて入力。
                If cboSyukei2.SelectedIndex > 0 Then
                    cboSortItem2.SelectedIndex = 2
                End If
                If cboSyukei3.SelectedIndex > 0 Then
                    cboSortItem3.SelectedIndex = 3
                End If
                If cboSyukei4.SelectedIndex > 0 Then
                    cboSortItem4.SelectedIndex = 4
                End If
            Else
                ' The same top-down rule as for the aggregates, applied to the sort combos.
                If syuItem1 = 0 And (syuItem2 > 0 Or syuItem3 > 0 Or syuItem4 > 0) Then
                    ActiveControl = cboSortItem1
                    MessageBox.Show("並び順は上から選択してください", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                ElseIf syuItem2 = 0 And (syuItem3 > 0 Or syuItem4 > 0) Then
                    ActiveControl = cboSortItem2
                    MessageBox.Show("並び順は上から選択してください", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                ElseIf syuItem3 = 0 And syuItem4 > 0 Then
                    ActiveControl = cboSortItem3
                    MessageBox.Show("並び順は上から選択してください", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Try
                End If
            End If

            '並び順の重複チェック
            If (syuItem1 > 0 And (syuItem1 = syuItem2 Or syuItem1 = syuItem3 Or syuItem1 = syuItem4)) _
                Or (syuItem2 > 0 And (syuItem2 = syuItem3 Or syuItem2 = syuItem4)) _
                Or (syuItem3 > 0 And syuItem3 = syuItem4) Then
                ' Entries of 0 are excluded; for example, 2, 5, 2, 0 fails. Focus always goes to
                ' cboSortItem1, whichever pair repeats.
                ActiveControl = cboSortItem1
                MessageBox.Show("並び順が重複しています", "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Try
            End If

            ' Reached only when no check above exited early.
            FncRtn = 0

        Catch ex As Exception
            Dim sysStackFrame As StackFrame = New StackTrace().GetFrame(0)
            ErrMsg = ex.Message & vbCrLf & vbCrLf _
                            & sysStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf _
                            & sysStackFrame.GetMethod().Name
        Finally
            ' Only exception text reaches here, since each check above shows its own message and
            ' exits with ErrMsg empty.
            If ErrMsg <> "" Then MessageBox.Show(ErrMsg, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return FncRtn

    End Function
#End Region

#Region " 各Mode時 - SubChangeMode "
    ''' <summary>
    ''' Sets panel visibility and function-key states for the given mode, then stores the mode in
    ''' m_mode. An unknown mode builds a message, yet m_mode is still assigned because that line
    ''' follows the Select.
    ''' </summary>
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)

        Dim ErrMsg As String = ""

        Try
            Select Case PI_Mode
                'エラー起動時
                Case MyMode.InitErr
                    ' On a startup error the panel is hidden and F5 to F11 are all disabled.
                    pnl1.Visible = False
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                    '初期表示
                Case MyMode.Init
                    pnl1.Visible = True
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    ' In the initial mode only F10 (output) is usable.
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                    'フォーカス
                    ActiveControl = txtJokenNm

                Case Else
                    ErrMsg = "入力パラメータが不正です。" & vbCrLf _
                    & "PI_Mode = " & PI_Mode & "  " & "SubChangeModeプロシージャ"
            End Select

            m_mode = PI_Mode

            ' Exit Sub inside Try still runs Finally, which shows the message for an unknown mode.
            Exit Sub
        Catch ex As Exception
            Dim sysStackFrame As StackFrame = New StackTrace().GetFrame(0)
            ErrMsg = ex.Message & vbCrLf & vbCrLf _
                            & sysStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf _
                            & sysStackFrame.GetMethod().Name
        Finally
            If ErrMsg <> "" Then MessageBox.Show(ErrMsg, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
#End Region


#Region " [F5]条件一覧    "
    ''' <summary>
    ''' [F5][Key]フィールドがF5に設定されているボタン押下時処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF5Syori()

    End Sub
#End Region

#Region " [F6]条件設定    "
    ''' <summary>
    ''' [F6][Key]フィールドがF6に設定されているボタン押下時処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF6Syori()

    End Sub
#End Region

#Region " [F8]明細　　    "
    ''' <summary>
    ''' [F8][Key]フィールドがF8に設定されているボタン押下時処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF8Syori()

    End Sub
#End Region

#Region " [F9]伝票参照　  "
    ''' <summary>
    ''' [F9][Key]フィールドがF9に設定されているボタン押下時処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF9Syori()

    End Sub
#End Region

#Region " [F10]出力　    "
    ''' <summary>
    ''' [F10][Key]フィールドがF10に設定されているボタン押下時処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF10Syori()
        Dim ErrMsg As String = ""
        Dim txtOutFile As String
        Dim guiHandle As System.IntPtr

        Dim objFrm As System.Windows.Forms.Form
        Try
            '画面をDISABLEにする
            Me.Enabled = False
            ' The form stays disabled with a wait cursor for the whole output; Finally restores
            ' both on every path.
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' FncErrCheck shows its own messages, so ErrMsg stays empty here and Finally shows
            ' nothing more.
            If FncErrCheck() < 0 Then
                Exit Try
            End If

            '保存先ファイルを指定するダイアログを作成する
            Dim sfd As New Windows.Forms.SaveFileDialog()

            '初期表示するファイル名を指定する
            sfd.FileName = txtJokenNm.Text
            ' An empty folder field falls back to the desktop.
            If txtDirNm.Text <> "" Then
                '初期表示するフォルダを指定する
                sfd.InitialDirectory = txtDirNm.Text

            Else
                sfd.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop

            End If
            'ファイルの種類を指定する
            sfd.Filter = "エクセルファイル(*.xlsx)|*.xlsx|すべてのファイル(*.*)|*.*"
            'はじめに表示されるファイルの種類を指定する
            sfd.FilterIndex = 1
            'タイトルを設定する
            sfd.Title = "保存先のファイルを指定してください"
            ' Cancelling the dialog leaves without any message.
            If sfd.ShowDialog() <> DialogResult.OK Then

                Exit Try

            End If

            ' The chosen path is stored in the shared conditions and passed both to the work-file
            ' builders and to the macro as the output file.
            MDL_LU42_Main.m_joken.FilePath = sfd.FileName

            '既存ファイルがある場合、ファイルを削除する
            Try
                ' File.Delete raises no error when the file does not exist. Exit Sub from here
                ' still runs the outer Finally, which re-enables the form and shows ErrMsg.
                System.IO.File.Delete(MDL_LU42_Main.m_joken.FilePath)
            Catch ex As Exception
                ErrMsg = "既存ファイルの削除に失敗しました" & vbCrLf & ex.Message
                Exit Sub
            End Try

            'ExcelテンプレートファイルNM必須チェック
            If Com05.Com05_CheckFileExist(FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm, False) <> 0 Then
                ErrMsg = "デザインファイルがありません" & vbCrLf _
                    & "(" & FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm & ")"
                Exit Try
            End If

            '進捗表示を出力
            objFrm = Me
            ' The progress form gets three stage labels. It is held in the module field so Finally
            ' can close it on any exit.
            MDL_LU42_Main.m_frmSyori = New FRM_COM09_001(objFrm, True, {"データ取得中", "データ確認中", "データ出力中"})
            MDL_LU42_Main.m_frmSyori.SetBarValue(1, 0, 0)

            'データ取得
            If GetData() < 0 Then Exit Try

            ' An empty first table ends the run with a message, before any work file is written or
            ' macro run.
            If m_ds.Tables(0).Rows.Count = 0 Then
                ErrMsg = "集計結果は０件でした。"
                Exit Try
            End If

            '===============================================
            '=ワークテキストファイル出力
            '===============================================
            If MDL_LU42_Main.m_joken.Syosiki = 0 Then

                'ワークファイル作成
                txtOutFile = FK01.gstrMyTmpDirNm & C_WK_TXTFILE_NM
                ' The same work file path is used by both formats; a negative result leaves its
                ' reason in ErrMsg.
                If MakeExcelWkTxt_Gokei(txtOutFile, MDL_LU42_Main.m_joken.FilePath, ErrMsg) < 0 Then
                    Exit Try
                End If

                'マクロ実行
                guiHandle = Me.Handle
                ' Called with this form's handle before the macro runs, and again in Finally
                ' before the progress form closes.
                FK01.FK01_FncToTopGamen(guiHandle, "")

                ' The work file path is the only extra macro argument; a non-zero result aborts,
                ' and ErrMsg from the callee is shown in Finally.
                If Com08.COM08_RunMacro(FK01.gstrXlsDirNm, m_ExcelTemplateNm, C_LST_MACRO_NM_GOKEI, MDL_LU42_Main.m_joken.FilePath, ErrMsg, {txtOutFile}) <> 0 Then _
                    Exit Try

            Else

                'ワークファイル作成
                txtOutFile = FK01.gstrMyTmpDirNm & C_WK_TXTFILE_NM
                If MakeExcelWkTxt_Cross(txtOutFile, MDL_LU42_Main.m_joken.FilePath, ErrMsg) < 0 Then
                    Exit Try
                End If

                'マクロ実行
                guiHandle = Me.Handle
                FK01.FK01_FncToTopGamen(guiHandle, "")

                ' The cross path differs from the normal one only in its work-file builder and
                ' macro name.
                If Com08.COM08_RunMacro(FK01.gstrXlsDirNm, m_ExcelTemplateNm, C_LST_MACRO_NM_CROSS, MDL_LU42_Main.m_joken.FilePath, ErrMsg, {txtOutFile}) <> 0 Then _
                    Exit Try
            End If

            ' Restored here on success as well as in Finally.
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default

        Catch ex As Exception
            Dim sysStackFrame As StackFrame = New StackTrace().GetFrame(0)
            ErrMsg = ex.Message & vbCrLf & vbCrLf _
                            & sysStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf _
                            & sysStackFrame.GetMethod().Name

        Finally
            ' Closing the progress form has its own Try, so a failure there cannot stop the form
            ' from being re-enabled or the message from showing. The field is reset to Nothing for
            ' the next run.
            Try
                If Not MDL_LU42_Main.m_frmSyori Is Nothing Then
                    guiHandle = Me.Handle
                    FK01.FK01_FncToTopGamen(guiHandle, "")
                    MDL_LU42_Main.m_frmSyori.Close()
                    MDL_LU42_Main.m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default

            ' One message box at the end carries any error from the steps above, including the
            ' empty-result notice.
            If ErrMsg <> "" Then MessageBox.Show(ErrMsg, "合計集計表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try
    End Sub
#End Region

#Region " [F11]ログアウト "
    ''' <summary>
    ''' [F11][Key]フィールドがF11に設定されているボタン押下時処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF11Syori()

    End Sub
#End Region

End Class

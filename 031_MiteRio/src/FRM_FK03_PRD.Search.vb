' Handles the search side of this form: it sets up and resets the search conditions, checks them,
' starts the background search, and manages the result grid's column widths and row selection.
' Button clicks, Enter in the grid and double-clicks all lead into SearchData, SelectData or the
' detail-condition toggle. SearchData disables the whole form and hands the query to bgwKnsk; it
' re-enables the form itself only when the search could not be started. Column widths are stored
' in the INI file under m_sIniSectionNm, one key per colIdx name for the first twelve columns. A
' floor of five pixels applies both when the user changes a width and when widths are restored.
Option Strict On
Option Explicit On

Imports FarPoint.Win.Spread
Imports GrapeCity.Win.Editors

Partial Public Class FRM_FK03_PRD
    Inherits System.Windows.Forms.Form

    '========================================================================================
    'クラス内変数宣言
    '========================================================================================

    '読込処理で再読込のみを行うか否か

    '現在の処理区分に応じたINIファイルセクションタイトル

    '========================================================================================
    'コントロールのイベント
    '========================================================================================
    Private Sub cboUnEditableFirstBlank_KeyDown(sender As Object, e As KeyEventArgs) Handles cboJigyou.KeyDown
        '-2013.04.02- ADD-S
        If GetCustomControlIsDroppedDown(sender) Then Return

        ' The handler returned above while the dropdown list was open, so Back and Delete only
        ' reach here with the list closed. Both keys are always marked handled, so the combo never
        ' edits its own text; instead they reset the choice to the first entry.
        Select Case e.KeyCode
            Case Keys.Back, Keys.Delete
                e.Handled = True

                Dim cbo As Ctl_GcColorCombo = CType(sender, Ctl_GcColorCombo)
                ' Only an editable combo that is not already on the first entry is changed.
                ' Modified is set together with the index, so the reset is recorded as an edit.
                If cbo.Enabled AndAlso Not cbo.ReadOnly AndAlso cbo.SelectedIndex <> 0 Then
                    cbo.SelectedIndex = 0
                    cbo.Modified = True
                End If

        End Select
        '-2013.04.02- ADD-E
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        SearchData()
    End Sub

    Private Sub btnSyousai_Click(sender As Object, e As EventArgs) Handles btnSyousai.Click
        ' Switches between the shown and hidden detail conditions, using the flag that DispJoken2
        ' keeps current.
        DispJoken2(Not m_IsDispJoken2)
    End Sub

    Private Sub btnJokenInit_Click(sender As Object, e As EventArgs) Handles btnJokenInit.Click
        InitJoken()
    End Sub

    '-2013.02.26- ADD-S
    Private Sub txtInpmanCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtInpmanCd.KeyDown
        ' Returns early while this control's dropdown is open, so Enter is left to the open list.
        If GetCustomControlIsDroppedDown(sender) Then Return

        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True

                ' SelectNextControl is called with forward False, tab stops only, nested
                ' containers included and wrap on. From the first tab stop it therefore wraps to
                ' the last one.
                If e.Shift Then
                    ' Shift+Enterキーの場合は、直前のコントロールにフォーカスを移送
                    Me.SelectNextControl(CType(sender, Control), False, True, True, True)
                Else
                    ' Enterキーの場合は、btnSearchにフォーカスさせる
                    btnSearch.Focus()
                End If
        End Select
    End Sub
    '-2013.02.26- ADD-E

    Private Sub spd1_CellDoubleClick(sender As Object, e As CellClickEventArgs) Handles spd1.CellDoubleClick
        ' A double-click selects only while btnSelect is enabled. SearchData disables that button
        ' whenever a search can't be started, so results that were cleared can't be picked this
        ' way.
        If btnSelect.Enabled Then SelectData()
    End Sub
    '========================================================================================
    '列幅が変わったら見えている列の最小幅はキープする
    '========================================================================================
    Private Sub spd1_ColumnWidthChanged(sender As Object, e As ColumnWidthChangedEventArgs) Handles spd1.ColumnWidthChanged
        With spd1_Main
            For Each ext As ColumnWidthChangeExtents In e.ColumnList
                For nCol As Integer = ext.FirstColumn To ext.LastColumn
                    With .Columns(nCol)
                        ' Five pixels is the floor for a visible column, so a shown column can't
                        ' be dragged down to nothing; hidden columns keep whatever width they
                        ' have. RestoreColWidth ignores saved widths below the same floor.
                        If .Visible AndAlso .Width < 5 Then .Width = 5
                    End With
                Next
            Next
        End With
    End Sub

    Private Sub spd1_KeyDown(sender As Object, e As KeyEventArgs) Handles spd1.KeyDown
        ' Enter acts as the select button only when that button is enabled; otherwise the key is
        ' left unhandled for the grid's own use.
        If e.KeyCode = Keys.Enter AndAlso btnSelect.Enabled Then
            e.Handled = True

            SelectData()
        End If
    End Sub

    '========================================================================================
    '伝票の表示
    '========================================================================================
    Private Sub btnDenpyo_Click(sender As Object, e As EventArgs) Handles btnDenpyo.Click
        DenpyoHyouji()
    End Sub

    '========================================================================================
    '行の全選択、全解除
    '========================================================================================
    Private Sub btnAll_Click(sender As Object, e As EventArgs) Handles btnAll.Click
        SelectRowsAllOrNone(True)
    End Sub

    Private Sub btnNone_Click(sender As Object, e As EventArgs) Handles btnNone.Click
        SelectRowsAllOrNone(False)
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        SelectData()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    '****************************************************************************************
    '*  処理説明   コントロールプロパティ設定（共通項目）
    '****************************************************************************************
    Private Sub SetNrmCtlProperty()

        '******************************************************************************
        'グレープシティコントロールの初期設定
        '******************************************************************************
        With txtDenYmd_Fr
            ' The two document-date controls and the last-change-date control all accept dates
            ' from 1901/01/01 to 2999/12/31.
            .orgMinValue = "1901/01/01"
            .orgMaxValue = "2999/12/31"
        End With
        With txtDenYmd_To
            .orgMinValue = "1901/01/01"
            .orgMaxValue = "2999/12/31"
        End With
        With txtLastChgYmd_Fr
            .orgMinValue = "1901/01/01"
            .orgMaxValue = "2999/12/31"
        End With

        With txtDenpyoKin_Fr
            ' The amount bounds are plus or minus 99,999,999,999, which is eleven digits and
            ' matches the 11 passed to SetInputFields. AllowDeleteToNull lets the user empty the
            ' box, and ErrCheck_Joken treats empty text as no bound on that side.
            .orgMinValue = -99999999999D
            .orgMaxValue = 99999999999D
            .SetDisplayFields(0, ",")
            .AllowDeleteToNull = True
            .SetInputFields(11, 0, "")
        End With

        With txtDenpyoKin_To
            .orgMinValue = -99999999999D
            .orgMaxValue = 99999999999D
            .SetDisplayFields(0, ",")
            .AllowDeleteToNull = True
            .SetInputFields(11, 0, "")
        End With
    End Sub

    ''' <summary>
    ''' Registers keyboard shortcuts on GcShortcut1. It returns 0 on success, or -255 with PO_ErrMsg
    ''' filled when anything throws.
    ''' </summary>
    Private Function SetShortcutsAll(ByRef PO_ErrMsg As String) As Integer

        Const FUNCTION_NAME As String = "SetShortcutsAll"   '現在のプロシージャ名称

        Dim RtnCode As Integer = -255  '関数戻り値

        Dim asJokenNames As New List(Of String) '検索条件のコントロール

        Try
            PO_ErrMsg = ""  'エラーメッセージの初期化

            '********************************************************************************
            '条件部
            '********************************************************************************

            asJokenNames.Clear()

            ' 検索条件内でのショートカットを登録
            asJokenNames.Add(txtInpmanCd.Name)
            ' txtInpmanCd is registered on its own, and its name is collected in asJokenNames.
            ' That list goes to the form-wide registration so the call can leave the control out.
            SetShortcuts_Control(CType(txtInpmanCd, Control), GcShortcut1, Nothing, False)

            ' 上記以外のコントロールを登録
            SetShortcuts(Me, GcShortcut1, asJokenNames.ToArray, True)

            '関数戻り値設定
            RtnCode = 0

        Catch ex As Exception
            'エラーメッセージの設定
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            ' GetFrame(0) is this method's own frame, so after the exception text the message ends
            ' with the declaring type and the method name.
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString() & vbNewLine & st.GetMethod().Name

        End Try

        Return RtnCode
    End Function


    '========================================================================================
    '列幅の復元
    '　INIファイルに保存された列幅を表示中の列に設定する
    '========================================================================================
    Private Sub RestoreColWidth()

        Const FUNCTION_NAME As String = "RestoreColWidth"           '現在のプロシージャ名称

        Dim sErrMsg As String = ""                         'エラーメッセージ

        Dim sbColWidth As String = ""

        Try

            ' Only indexes 0 to 11 are restored. Each key is "ColWidth_" plus the colIdx enum name
            ' for that index, so renaming an enum member detaches it from its saved width.
            For nCol As Integer = 0 To 11
                ' 列幅取得
                With spd1_Main.Columns(nCol)
                    If .Visible Then
                        ' A width is applied only when the INI read returns 0, the column is
                        ' visible, and the text is numeric and at least 5. A saved "120" sets 120
                        ' pixels, while "3" or "abc" leaves the current width.
                        If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "ColWidth_" & CType(nCol, colIdx).ToString(), sbColWidth) = 0 Then
                            If IsNumeric(sbColWidth) AndAlso CInt(sbColWidth) >= 5 Then
                                .Width = CInt(sbColWidth)
                            End If
                        End If
                    End If
                End With
            Next

        Catch ex As Exception
            'エラーメッセージの設定
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            sErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString() & vbNewLine & st.GetMethod().Name

        Finally

            If sErrMsg <> "" Then
                ' An exception stops the loop at the failing column. Earlier columns keep their
                ' restored widths, and the message is shown once.
                MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

    End Sub

    '****************************************************************************************
    '*  処理説明   列幅をINIファイルに保存
    '****************************************************************************************
    Private Sub SaveColWidth()

        ' All twelve columns are written, hidden ones included, so the stored width of a hidden
        ' column is kept until RestoreColWidth can apply it once the column is visible.
        For nCol As Integer = 0 To 11
            ' 列幅保存
            Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, ("ColWidth_" & (CType(nCol, colIdx)).ToString()), CStr(spd1_Main.Columns(nCol).Width))
        Next

    End Sub

    '****************************************************************************************
    '*  処理説明   詳細条件の表示、非表示
    '****************************************************************************************
    Private Sub DispJoken2(ByVal PI_IsDisp As Boolean)

        ' Hiding the panel also disables pnlJoken2, so its controls drop out of focus and the Tab
        ' order. The shown height comes from m_nGrpJoken2Height_Disp, which ShrinkJoken2Panel
        ' computes, so that method should run before the panel is first shown.
        If PI_IsDisp Then
            With pnlJoken2
                .Enabled = True
                .Visible = True
            End With
            grpJoken2.Height = m_nGrpJoken2Height_Disp
            btnSyousai.Text = "－(F8)"
            ' m_IsDispJoken2 is the only record of this state; the F8 toggle and SearchData's
            ' focus handling both read it.
            m_IsDispJoken2 = True
        Else
            With pnlJoken2
                .Enabled = False
                .Visible = False
            End With
            grpJoken2.Height = m_nGrpJoken2Height_Hide
            btnSyousai.Text = "＋(F8)"
            m_IsDispJoken2 = False
        End If

    End Sub

    '****************************************************************************************
    '*  処理説明   検索条件の初期化
    '****************************************************************************************
    Private Sub InitJoken()

        Const FUNCTION_NAME As String = "InitJoken"           '現在のプロシージャ名称

        Dim sErrMsg As String = ""                         'エラーメッセージ

        Try
            ' The dates go back to the stored defaults instead of blank, while the other text
            ' conditions are cleared.
            txtDenYmd_Fr.Text = m_sSearchYmd_1_Def
            txtDenYmd_To.Text = m_sSearchYmd_2_Def
            txtDenNo_Fr.Text = ""
            txtDenNo_To.Text = ""
            txtJyuNo.Text = ""
            With txtKanseihinCd
                ' The finished-product code starts from the initial-condition default. Like each
                ' code box reset here, it has CdCheck run after its text is set.
                .Text = m_InitialCond.Default_KanseihinCd
                .CdCheck()
            End With
            txtLastChgYmd_Fr.Text = ""

            If m_InitialCond.Default_LogData = FK03Prd.genmFK03PrdInitialCond_LogData.Include Then
                radLogData_Include.Checked = True
            Else
                radLogData_Declude.Checked = True
            End If

            ' The business-unit combo follows the login unit when the setting asks for that;
            ' otherwise it falls back to the first entry.
            If FK01.gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                FK04.FK04_GetComboSelectIndex(CType(cboJigyou, Object), FK01.gstrInpJigyou, True, 0, 0)
            Else
                cboJigyou.SelectedIndex = 0
            End If

            With txtBukaCd
                .Text = ""
                .CdCheck()
            End With
            With txtTanCd
                .Text = ""
                .CdCheck()
            End With
            txtBikou_Like.Text = ""
            txtMemo_Like.Text = ""
            With txtHinCd
                .Text = ""
                .CdCheck()
            End With
            txtHinNm_Like.Text = ""
            With txtHinBnrCd1
                .Text = ""
                .CdCheck()
            End With
            txtLotNo.Text = ""
            txtLotRenban.Text = ""
            txtDenpyoKin_Fr.Text = ""
            txtDenpyoKin_To.Text = ""
            radCheckMk_Any.Checked = True
            With txtInpmanCd
                .Text = ""
                .CdCheck()
            End With
            ' The sort order goes back to last-change date, newest first.
            radSortField_ChgYmd.Checked = True
            radSortOrder_Desc.Checked = True

        Catch ex As Exception
            'エラーメッセージの設定
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            sErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString() & vbNewLine & st.GetMethod().Name

        Finally
            'エラーメッセージの表示
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

    End Sub

    '****************************************************************************************
    '*  処理説明   伝票機能による画面設定
    '****************************************************************************************
    Private Function DispSetting_By_DenpyoKinou(ByRef PO_ErrMsg As String) As Integer

        Const FUNCTION_NAME As String = "DispSetting_By_DenpyoKinou"   '現在のプロシージャ名称

        ' Follows the same return contract as the other setup functions: 0 on success, or -255
        ' with a message when an exception is caught.
        Dim RtnCode As Integer = -255  '関数戻り値

        Try
            PO_ErrMsg = ""  'エラーメッセージの初期化

            '関数戻り値設定
            RtnCode = 0

        Catch ex As Exception
            'エラーメッセージの設定
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString() & vbNewLine & st.GetMethod().Name

        End Try

        Return RtnCode
    End Function

    '****************************************************************************************
    '*  処理説明   詳細条件パネルの縮小
    '*              表示中のコントロールがないパネルを詰め、表示時の高さを求める
    '****************************************************************************************
    Private Function ShrinkJoken2Panel(ByRef PO_ErrMsg As String) As Integer

        Const FUNCTION_NAME As String = "ShrinkJoken2Panel"   '現在のプロシージャ名称

        Dim RtnCode As Integer = -255  '関数戻り値

        Dim ctl As Control = New Control
        Dim bVisible As Boolean
        Dim nMaxBottom As Integer = 0

        Try
            PO_ErrMsg = ""  'エラーメッセージの初期化

            '表示中のコントロールがないパネルは高さ０にする
            For Each ctl In pnlJoken2.Controls
                ' Only controls whose runtime type name is exactly Panel count. A derived panel
                ' class, or any other container inside pnlJoken2, is neither collapsed nor
                ' measured.
                If ctl.GetType().Name = "Panel" Then
                    bVisible = False
                    For Each ctlChild As Control In ctl.Controls
                        ' Control.Visible also reads False when any parent is hidden. The check
                        ' therefore reflects each child's own setting only while pnlJoken2 and its
                        ' parents are on screen.
                        If ctlChild.Visible Then
                            bVisible = True
                            Exit For
                        End If
                    Next
                    If Not bVisible Then
                        ' An empty panel is disabled and given zero height; its Top stays
                        ' unchanged.
                        ctl.Enabled = False
                        ctl.Height = 0
                    End If
                End If
            Next

            'パネルの下端の最大値を求める
            For Each ctl In pnlJoken2.Controls
                If ctl.GetType().Name = "Panel" Then
                    With ctl
                        If .Top + .Height > nMaxBottom Then
                            nMaxBottom = .Top + .Height
                        End If
                    End With
                End If
            Next

            ' The shown height is the lowest panel bottom plus a 24-pixel margin. For example,
            ' panels ending at 40 and 96 give 96 + 24 = 120.
            m_nGrpJoken2Height_Disp = nMaxBottom + 24

            '関数戻り値設定
            RtnCode = 0

        Catch ex As Exception
            'エラーメッセージの設定
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString() & vbNewLine & st.GetMethod().Name

        End Try

        Return RtnCode
    End Function

    '****************************************************************************************
    '*  処理説明   検索条件のチェック
    '****************************************************************************************
    Private Function ErrCheck_Joken(ByRef PO_FocusCtl As Control, ByRef PO_ErrMsg As String) As Integer

        Const FUNCTION_NAME As String = "ErrCheck_Joken"   '現在のプロシージャ名称

        Dim RtnCode As Integer = -255  '関数戻り値

        Try
            ' The outputs are reset first, so a caller sees no focus target and an empty message
            ' when every check passes.
            PO_FocusCtl = Nothing
            PO_ErrMsg = ""  'エラーメッセージの初期化

            '前後の空白を除去
            With txtKanseihinCd
                ' The code and free-text boxes are trimmed in place, so the user sees the trimmed
                ' value and any later read of these boxes gets it too.
                .Text = .Text.Trim()
            End With
            With txtBukaCd
                .Text = .Text.Trim()
            End With
            With txtTanCd
                .Text = .Text.Trim()
            End With
            With txtBikou_Like
                .Text = .Text.Trim()
            End With
            With txtMemo_Like
                .Text = .Text.Trim()
            End With
            With txtHinCd
                .Text = .Text.Trim()
            End With
            With txtHinNm_Like
                .Text = .Text.Trim()
            End With
            With txtHinBnrCd1
                .Text = .Text.Trim()
            End With
            With txtInpmanCd
                .Text = .Text.Trim()
            End With

            '伝票日付の範囲
            If Trim(txtDenYmd_Fr.Text) <> "" AndAlso Trim(txtDenYmd_To.Text) <> "" AndAlso txtDenYmd_Fr.Text > txtDenYmd_To.Text Then
                ' A range is rejected only when both ends are filled and the start is after the
                ' end. The focus target is the To box, and Exit Try skips the success assignment,
                ' so -255 is returned.
                PO_ErrMsg = "伝票日付の範囲指定が不正です。"
                PO_FocusCtl = txtDenYmd_To
                Exit Try
            End If

            '伝票Noの範囲
            If txtDenNo_Fr.Text <> "" AndAlso txtDenNo_To.Text <> "" AndAlso CInt(txtDenNo_Fr.Text) > CInt(txtDenNo_To.Text) Then
                ' The numbers are converted with CInt, so text that doesn't fit an Integer throws.
                ' That case is reported through the Catch with -255 and no focus target.
                PO_ErrMsg = "伝票Noの範囲指定が不正です。"
                PO_FocusCtl = txtDenNo_To
                Exit Try
            End If

            '伝票金額の範囲
            If txtDenpyoKin_Fr.Text <> "" AndAlso txtDenpyoKin_To.Text <> "" AndAlso CDec(txtDenpyoKin_Fr.Text) > CDec(txtDenpyoKin_To.Text) Then
                ' Amounts are compared with CDec, so the full eleven-digit range compares exactly;
                ' for example, a From of 5000 with a To of 300 is rejected.
                PO_ErrMsg = "伝票金額の範囲指定が不正です。"
                PO_FocusCtl = txtDenpyoKin_To
                Exit Try
            End If

            '関数戻り値設定
            RtnCode = 0

        Catch ex As Exception
            'エラーメッセージの設定
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString() & vbNewLine & st.GetMethod().Name

        End Try

        Return RtnCode
    End Function

    Private Sub SearchData(Optional ByVal PI_RefreshOnly As Boolean = False)

        Const FUNCTION_NAME As String = "SearchData"           '現在のプロシージャ名称

        Dim sErrMsg As String = ""                         'エラーメッセージ
        Dim FocusedCtl As Control = Nothing
        Dim RtnFlag As Boolean = False

        'まず、現在の検索結果をクリアする

        Try

            '****************************************************************
            '　検索中は入力禁止にする
            '****************************************************************
            Me.Enabled = False

            ' The flag is kept in a field so it is still available after this method returns,
            ' while the background search is running.
            m_RefreshOnly_On_Knsk = PI_RefreshOnly

            '-2015.01.24- ADD-S
            '検索中にクリアしておかないとオートフィルタを勝手にかけられた時に列が確定できないために例外が発生し、フリーズする
            '-2015.01.24- ADD-E
            spd1_Main.RowCount = 0

            ' A refresh-only call skips the condition check and SQL building, and reruns the
            ' statement already held in m_sSql.
            If PI_RefreshOnly = False Then

                '********************************************************************
                '検索条件のチェック
                '********************************************************************
                If ErrCheck_Joken(FocusedCtl, sErrMsg) <> 0 Then
                    ' Exit Sub inside Try still runs Finally. RtnFlag is still False there, so the
                    ' grid is cleared, the form is re-enabled, focus moves to the control
                    ' ErrCheck_Joken named, and the message is shown.
                    Exit Sub
                End If
                '********************************************************************
                'SQL作成　検索用＆更新用
                '********************************************************************
                If MakeSqlRead(m_sSql, sErrMsg) <> 0 Then
                    Exit Sub
                End If
            End If

            ' A zero search limit blanks the notice. Otherwise the notice shows the limit with
            ' thousands separators; for example, 1000 gives 上位1,000件まで表示.
            If FK01.gunyDEN_SEARCH_TOP = 0 Then
                lblSrsrchTop.Text = ""
            Else
                lblSrsrchTop.Text = "上位" & FK01.gunyDEN_SEARCH_TOP.ToString("#,##0") & "件まで表示"
            End If


            ' The previous DataSet is disposed and a new one created before the worker starts, so
            ' each run begins with an empty DataSet.
            If Not m_ds Is Nothing Then
                m_ds.Dispose()
                m_ds = Nothing
            End If
            m_ds = New DataSet
            ' RunWorkerAsync throws if the worker is still busy. That lands in the Catch with
            ' RtnFlag False, so the failure path runs and no second search starts.
            bgwKnsk.RunWorkerAsync()

            'バックグラウンドでの検索を開始した
            RtnFlag = True

        Catch ex As Exception
            'エラーメッセージの設定
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            sErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString() & vbNewLine & st.GetMethod().Name

        Finally

            ' When the worker did start, this block is skipped, and this method leaves the form
            ' disabled.
            If RtnFlag = False Then
                '検索結果のクリアと選択ボタンの無効化を実施する

                Try
                    spd1_Main.RowCount = 0
                    m_ds = Nothing
                    m_sSql = ""

                    btnSelect.Enabled = False
                Catch ex As Exception
                    '無視
                End Try

                Me.Enabled = True
                Try
                    If Not FocusedCtl Is Nothing Then
                        ' Substring(0, 9) compares only the first nine characters of the parent's
                        ' name, so any parent whose name starts with pnlJoken2 counts. A parent
                        ' name shorter than nine characters throws here; the exception is
                        ' swallowed and focus is not moved.
                        If FocusedCtl.Parent.Name.Substring(0, 9) = "pnlJoken2" AndAlso Not m_IsDispJoken2 Then
                            '詳細条件にフォーカスを与える時だけ詳細条件を自動的に表示する
                            DispJoken2(True)
                        End If
                        ' Focus is given only to an enabled control, because the detail panel is
                        ' disabled while it is hidden.
                        If FocusedCtl.Enabled Then FocusedCtl.Focus()
                    End If
                    FocusedCtl = Nothing
                Catch ex As Exception
                    '無視
                End Try

                'エラーメッセージの表示
                If sErrMsg <> "" Then
                    MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End Try

    End Sub


    '****************************************************************************************
    '全行の選択、解除
    '****************************************************************************************
    Private Sub SelectRowsAllOrNone(ByVal PI_Select As Boolean)

        Const FUNCTION_NAME As String = "SelectRowsAllOrNone"           '現在のプロシージャ名称

        Dim sErrMsg As String = ""                         'エラーメッセージ

        Try

            With spd1_Main
                '全クリアで復旧
                .Models.Selection.ClearSelection()

                ' The selection is cleared first in every case, so select-all replaces the
                ' selection instead of adding to it, and on an empty grid both buttons just clear.
                ' AddSelection takes start row, start column, row count and column count, so this
                ' call covers the whole sheet.
                If PI_Select = True AndAlso .RowCount > 0 Then
                    '全選択の時
                    .Models.Selection.AddSelection(0, 0, .RowCount, .ColumnCount)
                End If
            End With

        Catch ex As Exception
            'エラーメッセージの設定
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            sErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetMethod().ReflectedType.ToString() & vbNewLine & st.GetMethod().Name

        Finally
            'エラーメッセージの表示
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub


End Class

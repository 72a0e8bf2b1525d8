' Validates and drives the customer-registration screen's function keys: F8 leaves the current
' view, F9 deletes the shown customer, F10 opens a search dialog and F11 copies a row or starts a
' new customer from the current one. It also holds the row-by-row input check for the list grid.
' FncErrCheckItiran walks the sheet rows and stops at the first failing rule, keeping the failing
' row and column so its Finally block can put the editor on that cell before showing the message.
' The accounting sub-code check ErrCheckItiranYayoiHjo relies on the form field m_targetHjo, which
' it sets before FindSameHjoIdx runs as a List.FindIndex predicate.
Imports VB = Microsoft.VisualBasic
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.DataModel
Imports FarPoint.Win

'****************************************************
'　得意先登録　主項目入力チェック Partial Class
'****************************************************
Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

#Region " 内部処理 "

    '対象　状態
    '現在の行

    '各列

    Protected Overrides Sub SubF8Syori()

        Dim WW_MsgText As String = ""

        Try
            '個別 and 修正モード の時のみ　破棄確認
            Select Case True
                ' The discard prompt is shown only while btnF5 is enabled; when it is disabled,
                ' control goes straight to switching panels.
                Case Me.btnF5.Enabled = True
                    ' Button2 (No) is the default, so pressing Enter keeps the edits. On No, focus
                    ' goes back to where the user was editing: the grid cell in list view, or the
                    ' code box if it is still editable, otherwise the first name box.
                    If MessageBox.Show("入力内容は登録されていません。破棄してもよろしいですか？", "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Select Case m_curTaisyo
                            Case enmTaisyo.Itiran
                                ShowEditor(spdMaster.ActiveSheet.ActiveRowIndex, spdMaster.ActiveSheet.ActiveColumnIndex)
                            Case enmTaisyo.Detail
                                If txtCd.ReadOnly = False Then
                                    Me.ActiveControl = txtCd
                                Else
                                    Me.ActiveControl = txtNm1
                                End If
                        End Select
                        ' Leaving here still runs the Finally block, so the form is re-enabled and
                        ' the cursor reset even though no panel switch happens.
                        Exit Sub
                    End If
            End Select

            ' In list view the shown panel changes to the detail panel; from any other view it
            ' goes back to the list.
            Select Case m_curTaisyo

                Case enmTaisyo.Itiran
                    HideEditor(True)

                    ' m_curRow must be a valid sheet row (0 to RowCount-1) before column 2 is read
                    ' as the code to load. For example, with RowCount 3 only m_curRow 0, 1 or 2
                    ' passes; -1 or 3 opens an empty detail panel.
                    If spdMaster.ActiveSheet.RowCount > m_curRow And m_curRow >= 0 Then

                        '一覧の編集している行があれば
                        Dim WW_Cd As String = SpdComm.GetCellValue_String(spdMaster.ActiveSheet, m_curRow, 2)

                        '一覧表示状態で終了
                        ShowKobetuPanel(WW_Cd)

                    Else
                        '該当データなし 
                        '個別表示状態で終了
                        ShowKobetuPanel("")

                    End If

                Case Else
                    ShowItiranPanel()

            End Select

        Catch ex As Exception
            Dim st As New StackTrace()
            WW_MsgText = ex.Message
            WW_MsgText &= ControlChars.NewLine & ControlChars.NewLine & st.GetFrame(0).GetMethod().ReflectedType.ToString & ControlChars.NewLine & st.GetFrame(0).GetMethod.Name

        Finally
            ' This runs on every exit path, including the early Exit Sub, so the form is never
            ' left disabled or showing the wait cursor, and any text collected in WW_MsgText is
            ' shown once.
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Ani_ProgressRev1.EndDsp()

            If WW_MsgText <> "" Then MessageBox.Show(WW_MsgText, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the customer whose code is in txtCd after the user confirms, then shows an empty
    ''' detail panel.
    ''' </summary>
    Protected Overrides Sub SubF9Syori()

        Dim WW_MsgText As String = ""

        Try
            ' The default button is No. Answering No returns focus to the name box and exits
            ' before the form is disabled.
            If MessageBox.Show("表示中の得意先を削除してもよろしいですか？", "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                Me.ActiveControl = txtNm1
                Exit Sub
            End If

            ' The form is locked and the wait cursor shown only for the length of the delete call.
            Me.Enabled = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' A negative result ends the method. The Finally block then re-enables the form and
            ' shows whatever text is in WW_MsgText.
            If MDL_M32_Main.m_clsToksk.FncDelete(txtCd.Text, True, WW_MsgText) < 0 Then
                Exit Sub
            End If

            ' Restores the form before ShowKobetuPanel runs. The Finally block sets the same state
            ' again.
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default

            '個別表示状態で終了
            ShowKobetuPanel("")

        Catch ex As Exception
            Dim st As New StackTrace()
            WW_MsgText = ex.Message
            WW_MsgText &= ControlChars.NewLine & ControlChars.NewLine & st.GetFrame(0).GetMethod().ReflectedType.ToString & ControlChars.NewLine & st.GetFrame(0).GetMethod.Name

        Finally
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Ani_ProgressRev1.EndDsp()

            If WW_MsgText <> "" Then MessageBox.Show(WW_MsgText, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Protected Overrides Sub SubF10Syori()

        '検索

        Dim frmF10 As New FRM_M32_002

        ' While the modal search form is open, the F10 key is marked as in use. It is marked
        ' usable again only after the dialog closes and is disposed.
        SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, FRM_COM01_001.SyoriBtnState.InUse)
        frmF10.ShowDialog(Me)
        frmF10.Dispose()
        frmF10 = Nothing

        SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, FRM_COM01_001.SyoriBtnState.CanUse)

    End Sub

    Protected Overrides Sub SubF11Syori()

        Dim WW_MsgText As String = ""
        Dim frmF11 As FRM_M32_004 = Nothing
        Try
            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    ' List view: the active row's data is duplicated into the last sheet row, and
                    ' a fresh row is then appended so the copy is no longer the last row.
                    With spdMaster.ActiveSheet
                        '最終行なら処理なし
                        If .ActiveRowIndex = .RowCount - 1 Then Exit Try

                        HideEditor(True)

                        ' Copying onto the last row means that row becomes a real entry. If the
                        ' active row is already the last row, Exit Try ends the work without
                        ' copying, and only the Finally block runs.
                        Dim WW_coRow As Integer = .RowCount - 1
                        Dim WW_coSourceRow As Integer = .ActiveRowIndex

                        '最終行へコピー
                        For i As Integer = 2 To 111
                            ' Columns 2 through 111 are copied value by value. Columns 0 and 1 are
                            ' left as they are on the target row.
                            .Cells(WW_coRow, i).Value = .Cells(WW_coSourceRow, i).Value
                        Next

                        ' The copied row is locked or unlocked before the new row is added. On
                        ' failure, Exit Sub still runs the Finally block, which shows the message.
                        If SetSpdCellLock(WW_coRow, WW_coRow, WW_MsgText) < 0 Then
                            Exit Sub
                        End If

                        '行追加
                        If SpdAddRow() < 0 Then
                            Exit Sub
                        End If

                        '背景色を設定
                        .RowHeader.Rows(WW_coRow).BackColor = FK01.gcolorChangeRow

                        'コピー元の得意先名にｾｯﾄ(Row,Col,v,h)
                        spdMaster.ActiveSheet.SetActiveCell(WW_coRow, 6)
                        ' The view first scrolls so column 6 of the copied row is at the top left,
                        ' then column 1 is made active and scrolled only as far as needed. This
                        ' leaves the row near the top with the leftmost columns visible.
                        spdMaster.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left)
                        spdMaster.ActiveSheet.SetActiveCell(WW_coRow, 1)
                        spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)

                        '同上
                        ShowEditor(WW_coRow, 2)
                        ' The editor opens on column 2 (the code the row is checked under), so the
                        ' user has to enter a new code for the copied row.
                        ShowSetumei(WW_coRow, 2)

                    End With

                    '変更(追加)モード
                    SubChangeMode(MyMode.ItiranChanged)

                Case enmTaisyo.Detail

                    ' Detail view: a second dialog, filled in with the current code, asks for the
                    ' code of the new customer.
                    frmF11 = New FRM_M32_004

                    frmF11.txtNewTokskCd.Text = txtCd.Text

                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.InUse)

                    ' Any result other than OK cancels the copy. The dialog is disposed, F10's
                    ' neighbour F11 is marked usable again, and the detail fields stay unchanged.
                    If frmF11.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                        frmF11.Dispose()
                        frmF11 = Nothing
                        SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.CanUse)
                        Exit Sub
                    End If

                    ' After OK, the screen keeps the field values but switches to new mode under
                    ' the code from the dialog. The maintenance date and input-person labels are
                    ' cleared and the update counter is reset to "0回".
                    lblMode.Text = "新規"
                    lblMode.BackColor = FK01.gcolorModeNew
                    txtCd.Text = frmF11.txtNewTokskCd.Text
                    lblMntYmd.Text = ""
                    lblInpman.Text = ""
                    lblCnter.Text = "0回"

                    frmF11.Dispose()
                    frmF11 = Nothing

                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.CanUse)

                    Me.ActiveControl = txtNm1
                    '変更(追加)モード
                    SubChangeMode(MyMode.KobetuAdd)

            End Select
        Catch ex As Exception
            Dim st As New StackTrace()
            WW_MsgText = ex.Message
            WW_MsgText &= ControlChars.NewLine & ControlChars.NewLine & st.GetFrame(0).GetMethod().ReflectedType.ToString & ControlChars.NewLine & st.GetFrame(0).GetMethod.Name
        Finally
            If WW_MsgText <> "" Then MessageBox.Show(WW_MsgText, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' On the normal paths frmF11 is already Nothing here, so this disposal only takes
            ' effect when an exception left the dialog open.
            If frmF11 IsNot Nothing Then
                frmF11.Dispose()
                frmF11 = Nothing
            End If
        End Try

    End Sub

#End Region

#Region "入力チェック"

    ''' <summary>
    ''' Returns 0 when every checked row passes and -255 otherwise. The first failing rule ends the
    ''' scan. A rule that can name a cell sets WW_ErrRow and WW_ErrColNo, so the Finally block
    ''' reopens the editor on that cell. Errors from callees that do not set them show only the
    ''' message.
    ''' </summary>
    Private Function FncErrCheckItiran() As Integer

        '戻パラのリセット
        FncErrCheckItiran = -255

        Dim WW_MsgText As String = ""
        Dim WW_ReturnCode As Integer

        '----- 共通情報 -----
        'チェックエラーが発生した行を記録
        Dim WW_ErrRow As Integer = -1
        '同上カラムNO記録
        Dim WW_ErrColNo As Integer = -1

        ' Holds the codes of the new rows already checked in this pass. Duplicates are therefore
        ' found only among new rows, with the later row flagged.
        Dim WW_ToksCd As New List(Of String)
        Dim WW_clsToksk As New CLS_M32_Toksk(FK01.gcnnMain)
        ' Collects row index and sub-code pairs for the new and changed rows that have been
        ' reached so far. The later per-row checks compare the current row against this list.
        Dim WW_HjoList As New List(Of hjoCheck)
        Try

            With spdMaster.ActiveSheet

                '行ＮＯ 
                For WW_cnt As Integer = 0 To .RowCount - If(m_kengenAdd, 2, 1)

                    Dim WW_Change As Boolean = False '修正対象
                    Dim WW_OldSyainCg As Boolean = False '修正前担当者変更

                    ' An empty m_trkCol cell marks a row not yet registered. Rows whose m_delCol
                    ' value is true are skipped in both branches, so WW_Change stays False and
                    ' none of the shared checks run for them.
                    If .Cells(WW_cnt, m_trkCol).Text = "" Then '登録時

                        If .Cells(WW_cnt, m_delCol).Value Then
                            '処理なし
                            '削除行
                        Else

                            WW_Change = True

                            If .Cells(WW_cnt, m_cdCol).Text = "" Then
                                WW_MsgText = "得意先ｺｰﾄﾞを入力して下さい。"

                                WW_ErrRow = WW_cnt
                                WW_ErrColNo = m_cdCol

                                Exit Function
                            End If

                            '----- 使用不可ＣＤチェック -----
                            '（99999999999999　システム使用ＣＤはＮＧ）
                            If .Cells(WW_cnt, m_cdCol).Text = "99999999999999" Then
                                WW_MsgText = "99999999999999 はシステムで使用するため登録できません"

                                WW_ErrRow = WW_cnt
                                WW_ErrColNo = m_cdCol

                                Exit Function
                            End If

                            '取先マスタ存在チェック
                            WW_ReturnCode = WW_clsToksk.GetOneToksk(.Cells(WW_cnt, m_cdCol).Text, WW_MsgText, MstDef.defFindSiyoKbn.All)
                            ' A negative result is a lookup failure: the method exits with the
                            ' callee's message and no cell focus. A result of 0 means a customer
                            ' with this code already exists, and it is reported on the code cell.
                            If WW_ReturnCode < 0 Then
                                Exit Function
                            ElseIf WW_ReturnCode = 0 Then
                                WW_MsgText = "指定されたｺｰﾄﾞは既に登録されています。" & vbCrLf
                                WW_MsgText &= "同じｺｰﾄﾞで登録する事は出来ません。" & vbCrLf & vbCrLf
                                WW_MsgText &= "画面に同じｺｰﾄﾞの得意先が表示されていない場合は検索条件に一致しないため表示されていないか、" & vbCrLf
                                WW_MsgText &= "他の端末で登録された可能性があります。" & vbCrLf
                                WW_MsgText &= "検索条件を確認後、表示ボタンをクリックして再表示してください。"

                                WW_ErrRow = WW_cnt
                                WW_ErrColNo = m_cdCol
                                Exit Function
                            End If

                            '同じ大文字小文字違いのコードが登録済みであればエラーとする
                            'Upper(A) = Upper(a) = Upper(Ａ)(全角）の場合はエラーとする
                            WW_ReturnCode = MDL_M32_Main.m_clsToksk.CheckCd_Lower(.Cells(WW_cnt, m_cdCol).Text, WW_MsgText)
                            ' Only -100 is reported as a case-insensitive duplicate on the code
                            ' cell. Other negative results exit with whatever message the call
                            ' left.
                            If WW_ReturnCode < 0 Then
                                If WW_ReturnCode = -100 Then
                                    WW_MsgText = "大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません"
                                    WW_ErrRow = WW_cnt
                                    WW_ErrColNo = m_cdCol
                                End If
                                Exit Function
                            End If

                            ' Each stored code is trimmed and lower-cased, while the current cell
                            ' is only lower-cased. For example, an earlier "ab01" and a current
                            ' "AB01" match, so the second row is rejected.
                            For i As Integer = 0 To WW_ToksCd.Count - 1
                                If WW_ToksCd(i).Trim.ToLower = .Cells(WW_cnt, m_cdCol).Text.ToLower Then
                                    WW_MsgText = "指定されたｺｰﾄﾞの前に同じｺｰﾄﾞが指定されています。" & vbCrLf
                                    WW_MsgText &= "同じｺｰﾄﾞで登録する事は出来ません。"

                                    WW_ErrRow = WW_cnt
                                    WW_ErrColNo = m_cdCol
                                    Exit Function
                                End If
                            Next

                            WW_ToksCd.Add(.Cells(WW_cnt, m_cdCol).Text)

                            ' The sub-code column depends on which accounting link is enabled,
                            ' checked in the order 107, then 108, then 109. Only one column is
                            ' recorded per row even if several flags are on.
                            If m_canUseYayoi Or m_canUseBugyo_i Or m_canUseDaijin Then
                                Dim WW_HjoData As New hjoCheck
                                If m_canUseYayoi Then
                                    WW_HjoData.AccountCode = .Cells(WW_cnt, 107).Text
                                ElseIf m_canUseBugyo_i Then
                                    WW_HjoData.AccountCode = .Cells(WW_cnt, 108).Text
                                Else
                                    WW_HjoData.AccountCode = .Cells(WW_cnt, 109).Text
                                End If

                                WW_HjoData.rowIdx = WW_cnt

                                WW_HjoList.Add(WW_HjoData)
                            End If
                        End If

                    Else
                        If .Cells(WW_cnt, m_delCol).Value Then
                            '処理なし
                            '削除行
                        Else

                            ' Registered rows are validated only when m_chgCol is 1. Unchanged
                            ' rows get no checks and are not added to WW_HjoList.
                            If CInt(.Cells(WW_cnt, m_chgCol).Value) = 1 Then
                                WW_Change = True
                                '編集済行

                                If CInt(.Cells(WW_cnt, 22).Value) = 0 Then
                                    Dim WW_OyaName As String = ""
                                    ' This runs only when column 22 is 0. A result of -100 means
                                    ' another customer names this one as its billing target, and
                                    ' WW_OyaName is put into the message.
                                    WW_ReturnCode = MDL_M32_Main.m_clsToksk.FncCheckOyaSiyo(.Cells(WW_cnt, 2).Text, WW_OyaName, WW_MsgText)
                                    If WW_ReturnCode < 0 Then
                                        If WW_ReturnCode = -100 Then
                                            WW_MsgText = "この得意先は" & vbCrLf & WW_OyaName & vbCrLf & "で請求先に指定されています" & vbCrLf & "他の得意先から請求先に指定されている場合は請求先として「使用しない」にはできません"
                                            WW_ErrRow = WW_cnt
                                            WW_ErrColNo = m_cdCol
                                        End If
                                        Exit Function
                                    End If
                                End If

                                If m_canUseYayoi Or m_canUseBugyo_i Or m_canUseDaijin Then
                                    Dim WW_HjoData As New hjoCheck
                                    If m_canUseYayoi Then
                                        WW_HjoData.AccountCode = .Cells(WW_cnt, 107).Text
                                    ElseIf m_canUseBugyo_i Then
                                        WW_HjoData.AccountCode = .Cells(WW_cnt, 108).Text
                                    ElseIf m_canUseDaijin Then
                                        WW_HjoData.AccountCode = .Cells(WW_cnt, 109).Text
                                    End If

                                    WW_HjoData.rowIdx = WW_cnt

                                    WW_HjoList.Add(WW_HjoData)
                                End If
                            Else
                                '処理なし
                                '新規・修正行なので値が入ればセット対象
                            End If

                        End If
                    End If

                    ' WW_OldSyainCg is never set in this method, so these shared checks run
                    ' exactly for new rows and changed rows.
                    If WW_Change = True Or WW_OldSyainCg = True Then

                        If .Cells(WW_cnt, m_nmCol).Text = "" Then
                            WW_MsgText = "得意先名を入力して下さい。"

                            WW_ErrRow = WW_cnt
                            WW_ErrColNo = m_nmCol

                            Exit Function
                        End If
                        '得意先略名
                        If .Cells(WW_cnt, m_rmCol).Text = "" Then
                            WW_MsgText = "得意先略名を入力して下さい。"

                            WW_ErrRow = WW_cnt
                            WW_ErrColNo = m_rmCol

                            Exit Function
                        End If
                        '営業担当者
                        If .Cells(WW_cnt, 18).Text = "" Then
                            WW_MsgText = "営業担当者を入力して下さい。"

                            WW_ErrRow = WW_cnt
                            WW_ErrColNo = 18

                            Exit Function
                        End If

                        '請求区分が請求先の場合は請求先に自身が表示されるため非表示項目の請求先に自身をセットする
                        If CInt(.Cells(WW_cnt, 22).Value) = 1 Then
                            ' When column 22 is 1, the hidden column 24 is filled with the row's
                            ' own code instead of being checked. In every other case column 24
                            ' must be filled and must differ from column 2, and that error is
                            ' reported on column 23.
                            .Cells(WW_cnt, 24).Text = .Cells(WW_cnt, 2).Text
                        Else
                            '請求先
                            If .Cells(WW_cnt, 24).Text = "" Then
                                WW_MsgText = "請求先を指定してください。"
                                WW_ErrRow = WW_cnt
                                WW_ErrColNo = 24

                                Exit Function
                            End If
                            '請求先は同じコードの得意先にはしない
                            If .Cells(WW_cnt, 2).Text = .Cells(WW_cnt, 24).Text Then
                                WW_MsgText = "請求先として使用する場合は「請求先として使用」で「使用する」を選択してください" & vbCrLf
                                WW_MsgText &= "別の得意先を請求先にする場合は別コードの得意先を請求先に指定してください"

                                WW_ErrRow = WW_cnt
                                WW_ErrColNo = 23

                                Exit Function
                            End If
                        End If

                        '都度請求で時点で外税はありえないので
                        If CInt(.Cells(WW_cnt, 26).Value) = 2 And CInt(.Cells(WW_cnt, 72).Value) = 0 Then
                            WW_MsgText = "都度請求の場合、税処理区分で請求時外税は選択できません"
                            WW_ErrRow = WW_cnt
                            WW_ErrColNo = 73

                            Exit Function
                        End If

                        ' All of the following checks (collection method, accounting sub-codes,
                        ' the two end dates and account transfer) apply only to rows whose column
                        ' 22 is 1.
                        If CInt(.Cells(WW_cnt, 22).Value) = 1 Then

                            '掛け売り
                            If CInt(.Cells(WW_cnt, 26).Value) = 0 And .Cells(WW_cnt, 31).Text = "" Then
                                WW_MsgText = "締日１の回収方法を指定してください"

                                WW_ErrRow = WW_cnt
                                WW_ErrColNo = 27

                                Exit Function
                            End If

                            '弥生補助がシステムで利用されている場合
                            If m_canUseYayoi And Trim(.Cells(WW_cnt, 107).Text) <> "" Then
                                '得意先マスタ連携チェック

                                WW_ReturnCode = ErrCheckItiranYayoiHjo(WW_cnt, WW_HjoList)
                                If WW_ReturnCode < 0 Then
                                    Exit Function
                                End If
                            End If

                            '部課取先がシステムで利用されている場合
                            If m_canUseBugyo_i And Trim(.Cells(WW_cnt, 108).Text) <> "" Then
                                WW_ReturnCode = ErrCheckItiranBugyoTorisk(WW_cnt, WW_HjoList)
                                If WW_ReturnCode < 0 Then
                                    Exit Function
                                End If
                            End If

                            '代振補助がシステムで利用されている場合
                            If m_canUseDaijin And Trim(.Cells(WW_cnt, 109).Text) <> "" Then
                                WW_ReturnCode = ErrCheckItiranDaijinHjo(WW_cnt, WW_HjoList)
                                If WW_ReturnCode < 0 Then
                                    Exit Function
                                End If
                            End If

                            '与信終了日関連チェック
                            '与信終了日を指定したのであれば、通常終了日より前の日付にしないと意味がない
                            If Trim(.Cells(WW_cnt, 45).Text) <> "" AndAlso Trim(.Cells(WW_cnt, 47).Text) <> "" Then
                                ' Both cells are compared as trimmed strings. The row passes only
                                ' when column 45's text sorts after column 47's, so equal texts
                                ' also fail.
                                If Trim(.Cells(WW_cnt, 45).Text) <= Trim(.Cells(WW_cnt, 47).Text) Then
                                    WW_MsgText = "与信臨時終了日には、与信通常終了日より前の日付を指定してください"
                                    WW_ErrRow = WW_cnt
                                    WW_ErrColNo = 47
                                    Exit Function
                                End If
                            End If

                            '口座振替を利用しているのであれば取引口座必須項目をチェック
                            '2020/11/05 追加
                            If .Cells(WW_cnt, 61).Value Then
                                ' Column 62 chooses between checking column 56 alone (value 0) and
                                ' checking the full set of bank fields in columns 64 to 71.
                                If CInt(.Cells(WW_cnt, 62).Value) = 0 Then
                                    If .Cells(WW_cnt, 56).Text.Trim = "" Then
                                        WW_MsgText = "振替依頼で引落の口座に取引口座を使用する場合は取引口座を指定してください"
                                        WW_ErrRow = WW_cnt
                                        WW_ErrColNo = 56
                                        Exit Function
                                    End If
                                Else
                                    ' Columns 64, 65, 66, 67, 70 and 71 must all be non-blank
                                    ' before any length is checked. The missing-field error always
                                    ' points at column 64.
                                    If .Cells(WW_cnt, 64).Text.Trim = "" OrElse
                                       .Cells(WW_cnt, 65).Text.Trim = "" OrElse
                                       .Cells(WW_cnt, 66).Text.Trim = "" OrElse
                                       .Cells(WW_cnt, 67).Text.Trim = "" OrElse
                                       .Cells(WW_cnt, 70).Text.Trim = "" OrElse
                                       .Cells(WW_cnt, 71).Text.Trim = "" Then

                                        WW_MsgText = "引落口座の情報が抜けています。銀行コード～口座名義まで全て指定してください"
                                        WW_ErrRow = WW_cnt
                                        WW_ErrColNo = 64
                                        Exit Function
                                    End If

                                    ' The trimmed lengths must be exactly 4, 3 and 7 for columns
                                    ' 64, 66 and 70. For example, "123" in column 64 fails with
                                    ' the 4-digit message.
                                    If .Cells(WW_cnt, 64).Text.Trim.Length <> 4 Then
                                        WW_MsgText = "引落口座の銀行ｺｰﾄﾞは" & 4 & "桁を指定してください"
                                        WW_ErrRow = WW_cnt
                                        WW_ErrColNo = 64
                                        Exit Function
                                    End If

                                    If .Cells(WW_cnt, 66).Text.Trim.Length <> 3 Then
                                        WW_MsgText = "引落口座の支店ｺｰﾄﾞは" & 3 & "桁を指定してください"
                                        WW_ErrRow = WW_cnt
                                        WW_ErrColNo = 66
                                        Exit Function
                                    End If

                                    If .Cells(WW_cnt, 70).Text.Trim.Length <> 7 Then
                                        WW_MsgText = "引落口座の口座番号は" & 7 & "桁を指定してください"
                                        WW_ErrRow = WW_cnt
                                        WW_ErrColNo = 70
                                        Exit Function
                                    End If
                                End If

                                '口座振替をする得意先の場合、回収方法指定の場合、回収方法コードには１行回収方法を指定する
                                Dim WW_KaisyuTitle As Integer

                                ' Up to six collection-method slots are checked. Each slot has a
                                ' trigger (columns 30, 33 and 36 non-zero, columns 39 and 42
                                ' non-blank, or column 26 equal to 2), and the matching code
                                ' column is 31, 34, 37, 40, 43 or 28. Continue For skips inactive
                                ' slots, so WW_KaisyuTitle is always set before it is used.
                                For i As Integer = 0 To 5
                                    Select Case i
                                        Case 0 : If CInt(.Cells(WW_cnt, 30).Value) = 0 Then Continue For
                                            WW_KaisyuTitle = 31
                                        Case 1 : If CInt(.Cells(WW_cnt, 33).Value) = 0 Then Continue For
                                            WW_KaisyuTitle = 34
                                        Case 2 : If CInt(.Cells(WW_cnt, 36).Value) = 0 Then Continue For
                                            WW_KaisyuTitle = 37
                                        Case 3 : If .Cells(WW_cnt, 39).Text.Trim = "" Then Continue For
                                            WW_KaisyuTitle = 40
                                        Case 4 : If .Cells(WW_cnt, 42).Text.Trim = "" Then Continue For
                                            WW_KaisyuTitle = 43
                                        Case 5 : If CInt(.Cells(WW_cnt, 26).Value) <> 2 Then Continue For
                                            WW_KaisyuTitle = 28
                                    End Select

                                    Dim WW_Kaisyu As New List(Of CLS_M23_Kaisyu.gtypKaisyu)

                                    ' The trimmed code is looked up with 0D as the last argument.
                                    ' Any non-zero return counts as a failed lookup.
                                    WW_ReturnCode = MDL_M32_Main.m_clsKaisyu.GetKaisyu(WW_Kaisyu, WW_MsgText, .Cells(WW_cnt, WW_KaisyuTitle).Text.Trim, 0D)
                                    If WW_ReturnCode <> 0 Then
                                        WW_MsgText = "回収方法マスタのチェックに失敗しました"
                                        WW_ErrRow = WW_cnt
                                        WW_ErrColNo = 27
                                        Exit Function
                                    End If
                                    ' The code must resolve to exactly one method line whose
                                    ' KAISYU_SYU_FL_1 is Koufuri. Every failure in this loop is
                                    ' reported on column 27, whichever slot caused it.
                                    If WW_Kaisyu.Count <> 1 Then
                                        WW_MsgText = "口座振替をする得意先の場合、回収方法コードには回収方法が１行のみのコードを指定してください"
                                        WW_ErrRow = WW_cnt
                                        WW_ErrColNo = 27
                                        Exit Function
                                    End If
                                    If WW_Kaisyu(0).KAISYU_SYU_FL_1 <> FKDef.genmKaisyuSyuFl.Koufuri Then
                                        WW_MsgText = "口座振替をする得意先の場合、回収種別が「口振」の回収方法コードを指定してください"
                                        WW_ErrRow = WW_cnt
                                        WW_ErrColNo = 27
                                        Exit Function
                                    End If
                                Next
                            End If
                        End If
                    End If

                Next

            End With

            '戻り値 - 正常
            FncErrCheckItiran = 0

            Exit Function

        Catch ex As Exception
            Dim st As New StackTrace()
            WW_MsgText = ex.Message
            WW_MsgText &= ControlChars.NewLine & ControlChars.NewLine & st.GetFrame(0).GetMethod().ReflectedType.ToString & ControlChars.NewLine & st.GetFrame(0).GetMethod.Name

            Exit Function

        Finally
            ' Runs after success, failure and exceptions alike. For a cell-specific error, the
            ' form is enabled, the grid is focused and the editor opened on the cell, and the
            ' message is shown then cleared so the next line does not show it again.
            If WW_ErrRow <> -1 And WW_ErrColNo <> -1 Then
                '終了処理
                Me.Enabled = True
                Me.ActiveControl = spdMaster
                ShowEditor(WW_ErrRow, WW_ErrColNo)
                If WW_MsgText <> "" Then
                    MessageBox.Show(WW_MsgText, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    WW_MsgText = ""
                End If
            End If

            If WW_MsgText <> "" Then MessageBox.Show(WW_MsgText, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when the row's column-107 sub-code may be used, and -255 when the user declines or
    ''' a check fails. PI_HjoList comes from FncErrCheckItiran and holds only rows up to the current
    ''' one.
    ''' </summary>
    Private Function ErrCheckItiranYayoiHjo(ByVal PI_RowIdx As Integer, ByRef PI_HjoList As List(Of hjoCheck)) As Integer

        Dim WW_MsgText As String = ""
        Dim WW_ReturnCode As Integer
        Dim WW_MsgValue As String = ""

        '戻パラのリセット
        ErrCheckItiranYayoiHjo = -255

        Dim WW_TargetSameHjoIdx As Integer

        Try

            With spdMaster.ActiveSheet
                ' m_targetHjo has to be set before FindIndex runs, because FindSameHjoIdx reads it
                ' to compare each list entry.
                m_targetHjo = New hjoCheck
                m_targetHjo.AccountCode = .Cells(PI_RowIdx, 107).Text
                m_targetHjo.rowIdx = PI_RowIdx

                WW_ReturnCode = MDL_M32_Main.m_clsToksk.FncCheckYayoiHjo(.Cells(PI_RowIdx, m_cdCol).Text, m_targetHjo.AccountCode, WW_MsgValue, WW_MsgText)
                ' A result of -100 means another stored customer already uses the sub-code. The
                ' user is asked, with the editor on column 107. Any other negative result fails
                ' silently here, apart from a message the call may have left.
                If WW_ReturnCode = -100 Then
                    Me.Enabled = True
                    Me.ActiveControl = spdMaster
                    ShowEditor(PI_RowIdx, 107)
                    If MessageBox.Show("弥生補助「" & m_targetHjo.AccountCode & "」は他の得意先「" & WW_MsgValue & "」で既に使用されていますがよろしいですか？", "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Exit Function
                    Else
                        ' If the user accepts, the editor is closed and the form disabled again,
                        ' so the caller's validation continues in the same state it started in.
                        HideEditor(True)
                        Me.Enabled = False
                    End If
                ElseIf WW_ReturnCode < 0 Then
                    Exit Function
                Else
                    '自分自身以外に同じ補助を使用している得意先がいたら確認する
                    WW_TargetSameHjoIdx = PI_HjoList.FindIndex(AddressOf FindSameHjoIdx)
                    ' When the database check passes, the grid rows collected earlier are searched
                    ' instead. A match shows that row's code (column 2) and name (column 6) and
                    ' asks the same question.
                    If WW_TargetSameHjoIdx <> -1 Then
                        WW_MsgValue = .Cells(PI_HjoList(WW_TargetSameHjoIdx).rowIdx, 2).Text & " " & .Cells(PI_HjoList(WW_TargetSameHjoIdx).rowIdx, 6).Text
                        Me.Enabled = True
                        Me.ActiveControl = spdMaster
                        ShowEditor(PI_RowIdx, 107)
                        If MessageBox.Show("弥生補助「" & m_targetHjo.AccountCode & "」は他の得意先「" & WW_MsgValue & "」で既に使用されていますがよろしいですか？", "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            Exit Function
                        Else
                            HideEditor(True)
                            Me.Enabled = False
                        End If
                    End If
                End If
            End With

            '戻り値 - 正常
            ErrCheckItiranYayoiHjo = 0

            Exit Function

        Catch ex As Exception
            Dim st As New StackTrace()
            WW_MsgText = ex.Message
            WW_MsgText &= ControlChars.NewLine & ControlChars.NewLine & st.GetFrame(0).GetMethod().ReflectedType.ToString & ControlChars.NewLine & st.GetFrame(0).GetMethod.Name

            Exit Function

        Finally

            If WW_MsgText <> "" Then MessageBox.Show(WW_MsgText, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try

    End Function

    Private Function FindSameHjoIdx(ByVal item As hjoCheck) As Boolean

        ' Matches an entry from a different row with the same code. Because And does not
        ' short-circuit, both comparisons are always evaluated. For example, rows 3 and 5 both
        ' holding "100" match when m_targetHjo is row 5.
        Return item.rowIdx <> m_targetHjo.rowIdx And item.AccountCode = m_targetHjo.AccountCode

    End Function

#End Region


End Class

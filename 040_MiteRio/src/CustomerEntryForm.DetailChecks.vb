' Input checks for the customer entry form: two checks of a grid row in list mode and one check of
' the single-record fields. Each check starts from the failure value -255 and returns 0 only when
' it reaches the end of its Try block, so a failed check, a prompt answered No or an exception all
' give -255. Any text left in wMsg at exit is shown in one error box by the Finally block. The
' grid checks read a code from column 108 or 109 of the active sheet of spdMaster and store it
' with the row index in the shared field m_targetHjo. They then ask a customer object whether
' another master uses that code, and after that search the caller's list of rows with
' FindSameHjoIdx. FncErrCheckKobetu stops at the first failing field, puts the problem in wMsg and
' moves ActiveControl to that field.
Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

    '------------------------------------
    'グリッドの得意先コード列
    '------------------------------------
    '------------------------------------
    'チェック対象の部門取引先補助
    '------------------------------------

    '------------------------------------
    ''' <summary>
    ''' 一覧モード入力チェック（奉行得意先補助）
    ''' </summary>
    ''' <param name="PI_RowIdx"></param>
    ''' <param name="PI_HjoList">同じ値がある場合にいずれかの行のリストへのインデックスが返る</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '------------------------------------
    Private Function ErrCheckItiranBugyoTorisk(ByVal PI_RowIdx As Integer, ByRef PI_HjoList As List(Of hjoCheck)) As Integer

        ' Whatever text wMsg holds when the method leaves is shown once by the Finally block.
        Dim wMsg As String = ""
        Dim wRtn As Integer

        Dim wDivTorisk As String = ""           'ｴﾗｰ時に該当した得意先名
        Dim wIdx As Integer

        ' The failure value is set first, so every Exit Function below returns -255; only the end
        ' of the Try block sets 0.
        ErrCheckItiranBugyoTorisk = -255
        Try
            With spdMaster.ActiveSheet

                ' m_targetHjo is replaced on every call and filled before the FindIndex call
                ' below, so it holds this row's code and row index while the list is searched.
                m_targetHjo = New hjoCheck
                ' Column 108 holds the code under test, and the same column is passed to
                ' ShowEditor so the prompt opens on that cell.
                m_targetHjo.AccountCode = .Cells(PI_RowIdx, 108).Text
                m_targetHjo.rowIdx = PI_RowIdx

                'スプレッドのデータはトリムしないため取得する
                wRtn = MDL_M32_Main.m_clsToksk.FncCheckBugyoTorisk( _
                    .Cells(PI_RowIdx, m_cdCol).Text, _
                    m_targetHjo.AccountCode, _
                    wDivTorisk, wMsg)

                ' -100 means another master record already uses the code. Other negative values
                ' end the check with -255 and no prompt. Zero or more goes on to the check against
                ' other grid rows.
                If wRtn = -100 Then
                    'すでに他のマスタで使用されている場合
                    '----------------------------
                    'エラー時の処理
                    '----------------------------
                    Me.Enabled = True               '明示的にセルを選択した時にフォーカススルーを抑止

                    'フォーカスをコード列に移す
                    Me.ActiveControl = spdMaster
                    'フォーカスに沿うように強制的にセルにカーソルを移動する
                    ShowEditor(PI_RowIdx, 108)

                    '同じ奉行取引先を使用している得意先があればメッセージ表示
                    If MessageBox.Show("奉行取引先「" & m_targetHjo.AccountCode & "」は他の得意先「" & wDivTorisk & "」で既に使用されていますがよろしいですか？", _
                                       "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        ' On No the method returns -255 with the form still enabled and the editor
                        ' open on the cell, so the user can correct the code.
                        Exit Function
                    Else
                        ' On Yes the editor is closed and the form disabled again, and control
                        ' falls through to set 0; the list of other rows is not searched on this
                        ' path.
                        HideEditor(True)
                        Me.Enabled = False      'ボタン押下時にフォーカススルーを抑止
                    End If

                ElseIf wRtn < 0 Then
                    Exit Function
                Else
                    '他の行との重複チェック
                    wIdx = PI_HjoList.FindIndex(AddressOf FindSameHjoIdx)
                    ' FindIndex returns -1 when no list entry matches. The list is only searched
                    ' here, never changed. On a match, the prompt names the other row by the texts
                    ' of its columns 2 and 6, joined by one space.
                    If wIdx <> -1 Then
                        'すでに同じ奉行使用コードが存在する場合
                        wDivTorisk = .Cells(PI_HjoList(wIdx).rowIdx, 2).Text & " " & .Cells(PI_HjoList(wIdx).rowIdx, 6).Text

                        '----------------------------
                        'エラー時の処理
                        '----------------------------
                        Me.Enabled = True               '明示的にセルを選択した時にフォーカススルーを抑止

                        'フォーカスをコード列に移す
                        Me.ActiveControl = spdMaster
                        'フォーカスに沿うように強制的にセルにカーソルを移動する
                        ShowEditor(PI_RowIdx, 108)

                        '同じ奉行得意先を使用している得意先があればメッセージ表示
                        If MessageBox.Show("奉行取引先「" & m_targetHjo.AccountCode & "」は他の得意先「" & wDivTorisk & "」で既に使用されていますがよろしいですか？", _
                                           "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            ' As in the branch above, No returns -255 and leaves the editor open
                            ' on this row's cell.
                            Exit Function
                        Else
                            HideEditor(True)
                            Me.Enabled = False      'ボタン押下時にフォーカススルーを抑止
                        End If
                    End If
                End If

            End With

            ' Reached when there was no conflict, or when every prompt was answered Yes.
            ErrCheckItiranBugyoTorisk = 0

        Catch ex As Exception
            ' GetFrame(0) of a stack trace taken here is this method, so the message gives the
            ' class and method name under the exception text.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            wMsg = ex.Message & vbNewLine & vbNewLine & _
                   st.GetMethod.ReflectedType.ToString & vbNewLine & _
                   st.GetMethod.Name
        Finally
            ' Finally runs on every exit, including Exit Function inside the Try, so any text in
            ' wMsg at that point is shown.
            If wMsg <> "" Then
                MessageBox.Show(wMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Function

    '------------------------------------
    ''' <summary>
    ''' 一覧モード入力チェック（大蔵大臣補助）
    ''' </summary>
    ''' <param name="PI_RowIdx"></param>
    ''' <param name="PI_HjoList">同じ値がある場合にいずれかの行のリストへのインデックスが返る</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '------------------------------------
    Private Function ErrCheckItiranDaijinHjo(ByVal PI_RowIdx As Integer, ByRef PI_HjoList As List(Of hjoCheck)) As Integer

        Dim wMsg As String = ""
        Dim wRtn As Integer

        Dim wDivTorisk As String = ""           'ｴﾗｰ時に該当した得意先名
        Dim wIdx As Integer

        ' Same flow as ErrCheckItiranBugyoTorisk, except that the code comes from column 109 and
        ' is checked by FncCheckDaijinHjo; the result is again 0 or -255.
        ErrCheckItiranDaijinHjo = -255
        Try
            With spdMaster.ActiveSheet

                m_targetHjo = New hjoCheck
                m_targetHjo.AccountCode = .Cells(PI_RowIdx, 109).Text
                m_targetHjo.rowIdx = PI_RowIdx

                'スプレッドのデータはトリムしないため取得する
                wRtn = MDL_M32_Main.m_clsToksk.FncCheckDaijinHjo( _
                    .Cells(PI_RowIdx, m_cdCol).Text, _
                    m_targetHjo.AccountCode, _
                    wDivTorisk, wMsg)

                ' Both prompts in this method make No the default button (Button2), so pressing
                ' Enter refuses to reuse the code.
                If wRtn = -100 Then
                    'すでに他のマスタで使用されている場合
                    '----------------------------
                    'エラー時の処理
                    '----------------------------
                    Me.Enabled = True               '明示的にセルを選択した時にフォーカススルーを抑止

                    'フォーカスをコード列に移す
                    Me.ActiveControl = spdMaster
                    'フォーカスに沿うように強制的にセルにカーソルを移動する
                    ShowEditor(PI_RowIdx, 109)

                    '同じ大蔵大臣補助を使用している得意先があればメッセージ表示
                    If MessageBox.Show("大蔵大臣補助「" & m_targetHjo.AccountCode & "」は他の得意先「" & wDivTorisk & "」で既に使用されていますがよろしいですか？", _
                                       "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        ' Leaves with -255, the form enabled and the editor open on column 109 of
                        ' this row.
                        Exit Function
                    Else
                        HideEditor(True)
                        Me.Enabled = False      'ボタン押下時にフォーカススルーを抑止
                    End If

                ElseIf wRtn < 0 Then
                    Exit Function
                Else
                    '他の行との重複チェック
                    wIdx = PI_HjoList.FindIndex(AddressOf FindSameHjoIdx)
                    ' Only reached when FncCheckDaijinHjo returned zero or more. A match here
                    ' means another entry in the caller's list has the same code.
                    If wIdx <> -1 Then
                        'すでに同じ大蔵大臣補助が存在する場合
                        wDivTorisk = .Cells(PI_HjoList(wIdx).rowIdx, 2).Text & " " & .Cells(PI_HjoList(wIdx).rowIdx, 6).Text

                        '----------------------------
                        'エラー時の処理
                        '----------------------------
                        Me.Enabled = True               '明示的にセルを選択した時にフォーカススルーを抑止

                        'フォーカスをコード列に移す
                        Me.ActiveControl = spdMaster
                        'フォーカスに沿うように強制的にセルにカーソルを移動する
                        ShowEditor(PI_RowIdx, 109)

                        '同じ大蔵大臣補助を使用している得意先があればメッセージ表示
                        If MessageBox.Show("大蔵大臣補助「" & m_targetHjo.AccountCode & "」は他の得意先「" & wDivTorisk & "」で既に使用されていますがよろしいですか？", _
                                           "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            Exit Function
                        Else
                            ' Yes keeps the duplicate code and lets the method finish with 0.
                            HideEditor(True)
                            Me.Enabled = False      'ボタン押下時にフォーカススルーを抑止
                        End If
                    End If
                End If

            End With

            ErrCheckItiranDaijinHjo = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            wMsg = ex.Message & vbNewLine & vbNewLine & _
                   st.GetMethod.ReflectedType.ToString & vbNewLine & _
                   st.GetMethod.Name
        Finally
            If wMsg <> "" Then
                MessageBox.Show(wMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Checks the single-record fields in a fixed order and stops at the first problem. It returns
    ''' 0 only when every check that applies passes, and -255 otherwise. Along the way it can
    ''' overwrite BillingCustomerCodeBox and reset the settlement day boxes, and these changes stay
    ''' even when a later check fails.
    ''' </summary>
    Private Function FncErrCheckKobetu() As Integer

        Dim wMsg As String = ""
        Dim wCdMsg As String = ""

        Dim wRtn As Integer
        ' A new object on the main connection, used only for the code lookup when adding a record;
        ' the other checks use the shared m_clsToksk.
        Dim wMstData As New CLS_M32_Toksk(FK01.gcnnMain)

        FncErrCheckKobetu = -255

        Try

            ' The mode label picks the extra checks. New records are checked for code clashes, and
            ' edited records are checked for whether the parent flag may be cleared. Any other
            ' label skips both.
            If lblMode.Text = "新規" Then

                '新規はコード重複チェック
                wRtn = wMstData.GetOneToksk(txtCd.Text, wMsg, MstDef.defFindSiyoKbn.All)
                ' Here 0 means a record with this code was found across all usage kinds, which is
                ' the error. A negative result exits with whatever message the lookup left, and a
                ' positive one lets the code through.
                If wRtn < 0 Then
                    Exit Function
                ElseIf wRtn = 0 Then
                    '既に登録済み
                    wMsg = "指定されたｺｰﾄﾞは既に登録されています。" & vbCrLf & _
                           "同じｺｰﾄﾞで登録する事は出来ません。" & vbCrLf & vbCrLf & _
                           "画面に同じｺｰﾄﾞの得意先が表示されていない場合は他の端末で登録された可能性があります。" & vbCrLf & _
                           "一度、画面を閉じてから再度開いてください。"
                    Me.ActiveControl = txtCd
                    Exit Function
                End If

                '大文字・小文字違いのコードのチェック
                wRtn = m_clsToksk.CheckCd_Lower(txtCd.Text, wMsg)
                ' Only -100 gets its own text, about a code that differs just in letter case.
                ' Other negative results exit without replacing wMsg.
                If wRtn < 0 Then
                    If wRtn = -100 Then
                        wMsg = "大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません"
                        Me.ActiveControl = txtCd
                    End If
                    Exit Function
                End If

            ElseIf lblMode.Text = "修正" Then

                ' Runs only when the box is being unchecked on a record whose stored OYA_FL is
                ' Oya. A record that was not a parent needs no check.
                If ParentCheck.Checked = False And m_clsToksk.myData.OYA_FL = FKDef.genmOyaFl.Oya Then
                    '請求先解除できるか確認
                    wCdMsg = ""
                    wRtn = m_clsToksk.FncCheckOyaSiyo(txtCd.Text, wCdMsg, wMsg)
                    If wRtn < 0 Then
                        If wRtn = -100 Then
                            ' wCdMsg, filled by FncCheckOyaSiyo, lists the customers that use this
                            ' one, and it goes in the middle of the message.
                            wMsg = "この得意先は" & vbCrLf & wCdMsg & vbCrLf & _
                                   "で請求先に指定されています" & vbCrLf & _
                                   "他の得意先から請求先に指定されている場合は請求先として「使用しない」にはできません"
                            Me.ActiveControl = ParentCheck
                        End If
                        Exit Function
                    End If
                End If

            End If

            '得意先名
            If Trim(txtNm1.Text) = "" Then
                ' The name fields are tested after Trim, so a field of only spaces counts as
                ' empty.
                wMsg = "得意先名を入力して下さい。"
                Me.ActiveControl = txtNm1
                Exit Function
            End If

            '得意先略名
            If Trim(txtRm.Text) = "" Then
                wMsg = "得意先略名を入力して下さい。"
                Me.ActiveControl = txtRm
                Exit Function
            End If

            '営業担当者
            If txtEigTntCd.Text = "" Then
                ' This code is compared without Trim, so a value of only spaces passes this test.
                wMsg = "営業担当者を入力して下さい。"
                Me.ActiveControl = txtEigTntCd
                Exit Function
            End If

            '請求先
            If ParentCheck.Checked = True Then
                ' A parent bills itself, so its own code is written into the billing box. This
                ' happens even if a later check fails.
                BillingCustomerCodeBox.Text = txtCd.Text
            Else
                ' A non-parent needs a billing code, and that code must differ from its own code.
                ' Pointing at itself is refused, and the user is sent to ParentCheck instead.
                If BillingCustomerCodeBox.Text = "" Then
                    wMsg = "請求先を指定してください。"
                    Me.ActiveControl = BillingCustomerCodeBox
                    Exit Function
                End If
                If txtCd.Text = BillingCustomerCodeBox.Text Then
                    wMsg = "この得意先を請求先として使用する場合は「" & ParentCheck.Text & "」をチェックONしてください" & vbCrLf & _
                           "別の得意先を請求先にする場合は別コードの得意先を請求先に指定してください"
                    Me.ActiveControl = ParentCheck
                    Exit Function
                End If
            End If

            '都度請求の税処理区分をチェック
            If radSimeTudo.Checked And CInt(cboTaxProcFl.SelectedItem.Tag) = 0 Then
                ' A tax item with Tag 0 is refused for per-invoice closing. And does not
                ' short-circuit, so CInt of the Tag runs on every call, and a missing selection
                ' throws and is reported by the Catch.
                wMsg = "都度請求の場合、税処理区分で請求時外税は選択できません"
                Me.ActiveControl = cboTaxProcFl
                Exit Function
            End If

            ' Every check from here on, including the external code and auto-debit checks, applies
            ' only to a customer marked as a billing parent.
            If ParentCheck.Checked Then
                '締日
                If radSimeTuki.Checked Then
                    ' And binds tighter than Or, so this reads (day2 set And day1 >= day2) Or
                    ' (day3 set And day2 >= day3). All three boxes go through CInt because neither
                    ' operator short-circuits. Example: 10, 20, 0 passes, while 25, 15, 0 fails on
                    ' the first pair.
                    If (cboSimeYmd2.Text <> "0" And CInt(cboSimeYmd1.Text) >= CInt(cboSimeYmd2.Text) Or _
                    cboSimeYmd3.Text <> "0" And CInt(cboSimeYmd2.Text) >= CInt(cboSimeYmd3.Text)) Then
                        wMsg = "締日は　締日1＜締日2＜締日3　でなければいけません"
                        Me.ActiveControl = cboSimeYmd1
                        Exit Function
                    End If
                ElseIf radSimeSyu.Checked Then
                End If

                ' SelectedIndex 0 in a month box means no settlement, and the matching day box is
                ' then forced back to index 0. Otherwise a day is required. After these checks a
                ' day is set exactly when its month is.
                If radSimeTuki.Checked Or radSimeSyu.Checked Then
                    '中間決算日、本決算日
                    If cboChuketM.SelectedIndex <> 0 Then
                        If cboChuketD.SelectedIndex = 0 Then
                            wMsg = "中間決算日を指定してください"
                            Me.ActiveControl = cboChuketD
                            Exit Function
                        End If
                    Else
                        cboChuketD.SelectedIndex = 0
                    End If
                    If cboHonketM.SelectedIndex <> 0 Then
                        If cboHonketD.SelectedIndex = 0 Then
                            wMsg = "本決算日を指定してください"
                            Me.ActiveControl = cboHonketD
                            Exit Function
                        End If
                    Else
                        cboHonketD.SelectedIndex = 0
                    End If
                    ' Two settlements in the same month are refused only when both months are set.
                    If cboChuketM.SelectedIndex <> 0 And cboHonketM.SelectedIndex <> 0 Then
                        If cboChuketM.SelectedIndex = cboHonketM.SelectedIndex Then
                            wMsg = "中間決算と本決算の月が同じです。別の月を指定してください"
                            Me.ActiveControl = cboChuketM
                            Exit Function
                        End If
                    End If

                    ' The first closing day always needs a collection code in this branch. The
                    ' second and third need one only when their day box is off index 0.
                    If (radSimeTuki.Checked Or radSimeSyu.Checked) _
                                            And txtKaisyuCd1.Text = "" Then
                        wMsg = "締日１の回収方法を指定してください"
                        Me.ActiveControl = txtKaisyuCd1
                        Exit Function
                    End If

                    If cboSimeYmd2.SelectedIndex <> 0 _
                                            And txtKaisyuCd2.Text = "" Then
                        wMsg = "締日２の回収方法を指定してください"
                        Me.ActiveControl = txtKaisyuCd2
                        Exit Function
                    End If

                    If cboSimeYmd3.SelectedIndex <> 0 _
                                            And txtKaisyuCd3.Text = "" Then
                        wMsg = "締日３の回収方法を指定してください"
                        Me.ActiveControl = txtKaisyuCd3
                        Exit Function
                    End If

                    ' The interim check keys on the day and the final check on the month; both
                    ' give the same answer because of the reset above.
                    If cboChuketD.SelectedIndex <> 0 _
                                        And txtChuketKaisyuCd.Text = "" Then
                        wMsg = "中間決算の回収方法を指定してください"
                        Me.ActiveControl = txtChuketKaisyuCd
                        Exit Function
                    End If

                    If cboHonketM.SelectedIndex <> 0 _
                                        And txtHonketKaisyuCd.Text = "" Then
                        wMsg = "本決算の回収方法を指定してください"
                        Me.ActiveControl = txtHonketKaisyuCd
                        Exit Function
                    End If
                Else
                    '都度の場合
                    If PerInvoiceCollectionCodeBox.Text = "" Then
                        ' Per-invoice closing has one collection code instead of one for each
                        ' closing day or settlement.
                        wMsg = "回収方法を指定してください"
                        Me.ActiveControl = PerInvoiceCollectionCodeBox
                        Exit Function
                    End If
                End If

                '弥生補助の重複チェック
                Dim wDivTorisk As String = ""           'ｴﾗｰ時に該当した得意先名
                ' Each external code check runs only when its feature flag is on and its text is
                ' not blank. -100 means another customer uses the code, and the user may accept
                ' it. No default button is given, so Yes is the default here, unlike in the grid
                ' checks. Any other negative result ends the method.
                If m_canUseYayoi And Trim(YayoiSubsidiaryText.Text) <> "" Then
                    wRtn = m_clsToksk.FncCheckYayoiHjo(txtCd.Text, YayoiSubsidiaryText.Text, wDivTorisk, wMsg)
                    If wRtn = -100 Then
                        If MessageBox.Show("弥生補助「" & YayoiSubsidiaryText.Text & "」は他の得意先「" & wDivTorisk & "」で既に使用されていますがよろしいですか？", _
                                           "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            Me.ActiveControl = YayoiSubsidiaryText
                            Exit Function
                        End If
                    ElseIf wRtn < 0 Then
                        Exit Function
                    End If
                End If

                '奉行取引先の重複チェック
                If m_canUseBugyo_i And Trim(txtBugyoTorisk.Text) <> "" Then
                    ' wDivTorisk is shared by the three checks and is read only for the prompt
                    ' after a -100 result.
                    wRtn = m_clsToksk.FncCheckBugyoTorisk(txtCd.Text, txtBugyoTorisk.Text, wDivTorisk, wMsg)
                    If wRtn = -100 Then
                        If MessageBox.Show("奉行取引先「" & txtBugyoTorisk.Text & "」は他の得意先「" & wDivTorisk & "」で既に使用されていますがよろしいですか？", _
                                           "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            Me.ActiveControl = txtBugyoTorisk
                            Exit Function
                        End If
                    ElseIf wRtn < 0 Then
                        Exit Function
                    End If
                End If


                '大蔵大臣補助の重複チェック
                If m_canUseDaijin And Trim(TreasurySubsidiaryText.Text) <> "" Then
                    ' A Yes answer to any of the three prompts keeps the value and goes on to the
                    ' next check.
                    wRtn = m_clsToksk.FncCheckDaijinHjo(txtCd.Text, TreasurySubsidiaryText.Text, wDivTorisk, wMsg)
                    If wRtn = -100 Then
                        If MessageBox.Show("大蔵大臣補助「" & TreasurySubsidiaryText.Text & "」は他の得意先「" & wDivTorisk & "」で既に使用されていますがよろしいですか？", _
                                           "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            Me.ActiveControl = TreasurySubsidiaryText
                            Exit Function
                        End If
                    ElseIf wRtn < 0 Then
                        Exit Function
                    End If
                End If


                '与信終了日
                If (Trim(txtYsn_t_day.Text) <> "" AndAlso Trim(txtYsn_r_day.Text) <> "") _
                AndAlso (Trim(txtYsn_t_day.Text) <= Trim(txtYsn_r_day.Text)) Then
                    ' Applies only when both texts are filled. They are trimmed and compared as
                    ' strings, and equal values also fail, so txtYsn_r_day must sort strictly
                    ' before txtYsn_t_day.
                    wMsg = "与信臨時終了日には、与信通常終了日より前の日付を指定してください"
                    Me.ActiveControl = txtYsn_r_day
                    Exit Function
                End If

                ' Auto debit needs either a trading account code or a complete debit account,
                ' depending on which radio button is on.
                If AutoDebitRequiredCheck.Checked Then
                    If radJidoHikiKozaFl_KozaCd.Checked Then
                        If BankAccountCodeBox.Text.Trim = "" Then
                            wMsg = "振替依頼で引落の口座に取引口座を使用する場合は取引口座を指定してください"
                            Me.ActiveControl = BankAccountCodeBox
                            Exit Function
                        End If
                    Else
                        If txtJidoBankCd.Text.Trim = "" OrElse _
                           txtJidoBankNm.Text.Trim = "" OrElse _
                           txtJidoSitenCd.Text.Trim = "" OrElse _
                           txtJidoSitenNm.Text.Trim = "" OrElse _
                           txtJidoKozaNo.Text.Trim = "" OrElse _
                           txtJidoMeigi.Text.Trim = "" Then
                            wMsg = "引落口座の情報が抜けています。引落銀行コード～引落口座名義まで全て指定してください"
                            Me.ActiveControl = txtJidoBankCd
                            Exit Function
                        End If
                        ' Lengths are measured after Trim: the bank code must have 4 characters,
                        ' the branch code 3 and the account number 7. Only the length is checked.
                        If txtJidoBankCd.Text.Trim.Length <> 4 Then
                            wMsg = "引落口座の銀行ｺｰﾄﾞは" & 4 & "桁を指定してください"
                            Me.ActiveControl = txtJidoBankCd
                            Exit Function
                        End If
                        If txtJidoSitenCd.Text.Trim.Length <> 3 Then
                            wMsg = "引落口座の支店ｺｰﾄﾞは" & 3 & "桁を指定してください"
                            Me.ActiveControl = txtJidoSitenCd
                            Exit Function
                        End If
                        If txtJidoKozaNo.Text.Trim.Length <> 7 Then
                            wMsg = "引落口座の口座番号は" & 7 & "桁を指定してください"
                            Me.ActiveControl = txtJidoKozaNo
                            Exit Function
                        End If
                    End If

                    Dim wCtl As Control
                    Dim wKaisyu As List(Of CLS_M23_Kaisyu.gtypKaisyu)

                    ' Each pass picks one collection code box that is in use and skips the rest.
                    ' The three closing days count when their day text is not 0, the settlements
                    ' when a month is chosen, and the per-invoice box only for per-invoice
                    ' closing. Every value of j either sets wCtl or skips the pass.
                    For j As Integer = 0 To 5
                        wCtl = Nothing

                        Select Case j
                            Case 0
                                ' CInt throws on text that is not numeric, and the Catch reports
                                ' the exception.
                                If CInt(cboSimeYmd1.Text) = 0 Then
                                    Continue For
                                End If
                                wCtl = txtKaisyuCd1
                            Case 1
                                If CInt(cboSimeYmd2.Text) = 0 Then
                                    Continue For
                                End If
                                wCtl = txtKaisyuCd2
                            Case 2
                                If CInt(cboSimeYmd3.Text) = 0 Then
                                    Continue For
                                End If
                                wCtl = txtKaisyuCd3
                            Case 3
                                ' Here an unset settlement is found by blank month text, not by
                                ' SelectedIndex as in the checks above.
                                If cboChuketM.Text.Trim = "" Then
                                    Continue For        '中間決算なし
                                End If
                                wCtl = txtChuketKaisyuCd
                            Case 4
                                If cboHonketM.Text.Trim = "" Then
                                    Continue For        '本決算なし
                                End If
                                wCtl = txtHonketKaisyuCd
                            Case 5
                                '都度締めの場合は回収方法
                                If radSimeTudo.Checked = False Then
                                    Continue For
                                End If
                                wCtl = PerInvoiceCollectionCodeBox
                        End Select

                        wKaisyu = New List(Of CLS_M23_Kaisyu.gtypKaisyu)
                        ' Each code in use is looked up into a new list. Any non-zero return
                        ' replaces the lookup's own message with a general failure text.
                        wRtn = m_clsKaisyu.GetKaisyu(wKaisyu, wMsg, wCtl.Text.Trim, 0D)
                        If wRtn <> 0 Then
                            wMsg = "回収方法マスタのチェックに失敗しました"
                            Me.ActiveControl = wCtl
                            Exit Function
                        End If
                        ' An empty result fails this test as well, so wKaisyu(0) is read only
                        ' when exactly one line exists.
                        If wKaisyu.Count <> 1 Then
                            wMsg = "振替依頼する得意先の場合、回収方法コードには回収方法が１行のみのコードを指定してください"
                            Me.ActiveControl = wCtl
                            Exit Function
                        End If
                        ' Only the first line's collection kind is tested, and it must be Koufuri
                        ' for a customer that uses transfer requests.
                        If wKaisyu(0).KAISYU_SYU_FL_1 <> FKDef.genmKaisyuSyuFl.Koufuri Then
                            wMsg = "振替依頼する得意先の場合、回収種別が「口振」の回収方法コードを指定してください"
                            Me.ActiveControl = wCtl
                            Exit Function
                        End If
                    Next

                End If

            End If

            ' Reached only when no check failed, or when every duplicate prompt was answered Yes.
            FncErrCheckKobetu = 0

            ' Leaving from inside the Try still runs Finally, so the wMsg test also happens on
            ' this path.
            Exit Function

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            wMsg = ex.Message & vbNewLine & vbNewLine & _
                   st.GetMethod.ReflectedType.ToString & vbNewLine & _
                   st.GetMethod.Name
        Finally
            If wMsg <> "" Then
                ' The form is re-enabled only when a message is shown; a check that passes leaves
                ' Enabled as it was.
                Me.Enabled = True   'ボタン押下時にフォーカススルーを抑止
                MessageBox.Show(wMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Function

End Class

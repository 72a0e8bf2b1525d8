' Validates the supplier registration screen before it is saved, running one ordered chain of
' checks in which the first failure stops the rest. New mode rejects a code that already exists or
' differs from a registered one only by letter case. Edit mode checks whether the payee flag can
' be cleared and asks for confirmation when transfer fee settings change, using the loaded record
' in m_clsSirsk.myData. Then come required names, payee code, tax and payment-type rules, and, for
' payees only, closing days, settlement methods, accounting-link duplicates and FB bank data. Each
' failing check sets strErrMsg and focus and leaves through Exit Try, and Finally shows any
' message.
Partial Public Class FRM_M42_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' Returns 0 only when every check passes and -255 otherwise, so callers should treat any
    ''' nonzero result as "do not save".
    ''' </summary>
    Private Function FncErrCheckKobetu() As Integer
        Dim strErrMsg As String
        strErrMsg = ""
        Dim clsData As New CLS_M42_Sirsk(FK01.gcnnMain)
        ' Starts as failure; only the assignment after the last check changes it, so every Exit
        ' Try path returns -255.
        Dim intRet As Integer = -255

        Try

            'データ取得
            If lblMode.Text = "新規" Then
                ' Searches with defFindSiyoKbn.All; a negative return is an error, and any text
                ' the call leaves in strErrMsg is shown by Finally.
                Dim intRtn As Integer = clsData.GetOneSirsk(txtCd.Text, strErrMsg, MstDef.defFindSiyoKbn.All)
                If intRtn < 0 Then
                    Exit Try
                ElseIf intRtn = 0 Then
                    strErrMsg = "指定されたｺｰﾄﾞは既に登録されています。" & vbCrLf &
                        "同じｺｰﾄﾞで登録する事は出来ません。" & vbCrLf & vbCrLf &
                        "画面に同じｺｰﾄﾞの仕入先が表示されていない場合は他の端末で登録された可能性があります。" & vbCrLf &
                        "一度、画面を閉じてから再度開いてください。"
                    Me.ActiveControl = txtCd
                    Exit Try
                End If
                ' A return of -100 marks a case-only duplicate and gets its own message; any other
                ' negative result exits with whatever strErrMsg already holds.
                intRtn = m_clsSirsk.CheckCd_Lower(txtCd.Text, strErrMsg)
                If intRtn < 0 Then
                    If intRtn = -100 Then
                        strErrMsg = "大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません"
                        Me.ActiveControl = txtCd
                    End If
                    Exit Try
                End If
            ElseIf lblMode.Text = "修正" Then
                '支払先解除の場合チェック
                If chkOyaFl.Checked = False And m_clsSirsk.myData.OYA_FL = FKDef.genmOyaFl.Oya Then
                    Dim strHold As String = ""
                    ' strHold receives the suppliers that name this one as payee; -100 means at
                    ' least one exists, so the flag cannot be cleared.
                    Dim intRtn As Integer = m_clsSirsk.FncCheckOyaSiyo(txtCd.Text, strHold, strErrMsg)
                    If intRtn < 0 Then
                        If intRtn = -100 Then
                            strErrMsg = "この仕入先は" & vbCrLf & strHold & vbCrLf & "で支払先に指定されています" & vbCrLf &
                                "他の仕入先から支払先に指定されている場合は支払先として「使用しない」にはできません"
                            Me.ActiveControl = chkOyaFl
                        End If
                        Exit Try
                    End If
                End If
                '振込手数料が既存の支払伝票に適用されているものに対して変更している場合、確認（伝票は変わらない）
                If txtFbTesuryo.Value <> m_clsSirsk.myData.FB_TESURYO OrElse CDec(cboFbTakoFl.SelectedItem.Tag) <> m_clsSirsk.myData.FB_TAKO_FL Then
                    ' The default button is No; answering No exits with strErrMsg still empty, so
                    ' the function returns -255 without showing any message.
                    If MessageBox.Show("既に作成済みの支払伝票の振込手数料は再計算されません。" & vbCrLf &
                        "必要に応じて支払伝票を修正してください。" & vbCrLf &
                        "このまま続行してもよろしいですか？", "仕入先登録",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Me.ActiveControl = txtFbTesuryo
                        Exit Try
                    End If
                End If
            End If

            ' Trim means a name made only of spaces counts as empty; the sales staff code below is
            ' not trimmed.
            If Trim(txtNm1.Text) = "" Then
                strErrMsg = "仕入先名を入力して下さい。"
                Me.ActiveControl = txtNm1
                Exit Try
            End If
            If Trim(txtRm.Text) = "" Then
                strErrMsg = "仕入先略名を入力して下さい。"
                Me.ActiveControl = txtRm
                Exit Try
            End If
            If txtEigTntCd.Text = "" Then
                strErrMsg = "営業担当者を入力して下さい。"
                Me.ActiveControl = txtEigTntCd
                Exit Try
            End If

            ' When this supplier is its own payee, the payee field is overwritten with the code
            ' here, even if a later check fails.
            If chkOyaFl.Checked = True Then
                '支払先にコードをセット
                txtSihskCd.Text = txtCd.Text
            Else
                If txtSihskCd.Text = "" Then
                    strErrMsg = "支払先を指定してください。"
                    Me.ActiveControl = txtSihskCd
                    Exit Try
                ElseIf txtCd.Text = txtSihskCd.Text Then
                    strErrMsg = "この仕入先を支払先として使用する場合は「" & chkOyaFl.Text & "」をチェックONしてください" & vbCrLf &
                        "別の仕入先を支払先にする場合は別コードの仕入先を支払先に指定してください"
                    Me.ActiveControl = chkOyaFl
                    Exit Try
                End If
            End If

            '都度支払で税処理区分が外税だと消費税額が計算できない
            If radSimeTudo.Checked And CInt(cboTaxProcFl.SelectedItem.Tag) = 0 Then
                strErrMsg = "都度支払の場合、税処理区分で支払時外税は選択できません"
                Me.ActiveControl = cboTaxProcFl
                Exit Try
            End If

            ' All checks from here to the end of the block apply only when this supplier is a
            ' payee; other suppliers skip them.
            If chkOyaFl.Checked = True Then
                If radSimeTuki.Checked = True Then
                    ' A value of "0" means the closing day is unused; for example 10, 20, 0
                    ' passes, while 20, 10, 0 or 10, 20, 15 fails the ascending-order rule.
                    If (cboSimeYmd2.Text <> "0" And CInt(cboSimeYmd1.Text) >= CInt(cboSimeYmd2.Text)) Or
                        (cboSimeYmd3.Text <> "0" And CInt(cboSimeYmd2.Text) >= CInt(cboSimeYmd3.Text)) Then
                        strErrMsg = "締日は　締日1＜締日2＜締日3　でなければいけません"
                        Me.ActiveControl = cboSimeYmd1
                        Exit Try
                    End If
                ElseIf radSimeSyu.Checked = True Then

                End If

                ' Monthly and weekly closing need a settlement method for each closing day in use,
                ' while per-payment needs the single per-payment method.
                If radSimeTuki.Checked = True Or radSimeSyu.Checked = True Then
                    If (radSimeTuki.Checked Or radSimeSyu.Checked) = True And txtKaisyuCd1.Text = "" Then
                        strErrMsg = "締日１の決済方法を指定してください"
                        Me.ActiveControl = txtKaisyuCd1
                        Exit Try
                    ElseIf cboSimeYmd2.SelectedIndex <> 0 And txtKaisyuCd2.Text = "" Then
                        strErrMsg = "締日２の決済方法を指定してください"
                        Me.ActiveControl = txtKaisyuCd2
                        Exit Try
                    ElseIf cboSimeYmd3.SelectedIndex <> 0 And txtKaisyuCd3.Text = "" Then
                        strErrMsg = "締日３の決済方法を指定してください"
                        Me.ActiveControl = txtKaisyuCd3
                        Exit Try
                    End If
                Else
                    If txtKaisyuCdTudo.Text = "" Then
                        strErrMsg = "決済方法を指定してください"
                        Me.ActiveControl = txtKaisyuCdTudo
                        Exit Try
                    End If
                End If


                '弥生補助の重複チェック
                Dim strDup As String = ""
                ' Runs only when this link is enabled and a code is entered; -100 asks the user,
                ' Yes continues, and any other negative result exits.
                If m_canUseYayoi = True And Trim(txtYayoiHjo.Text) <> "" Then
                    Dim intRtn As Integer = m_clsSirsk.FncCheckYayoiHjo(txtCd.Text, txtYayoiHjo.Text, strDup, strErrMsg)
                    Select Case intRtn
                        Case Is < 0
                            If intRtn = -100 Then
                                If MessageBox.Show("弥生補助「" & txtYayoiHjo.Text & "」は他の仕入先「" & strDup & "」で既に使用されていますがよろしいですか？", "仕入先登録",
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                    Me.ActiveControl = txtYayoiHjo
                                    Exit Try
                                End If
                            Else
                                Exit Try
                            End If
                    End Select
                End If

                '奉行取引先の重複チェック
                If m_canUseBugyo_i = True And Trim(txtBugyoTorisk.Text) <> "" Then
                    Dim intRtn As Integer = m_clsSirsk.FncCheckBugyoTorisk(txtCd.Text, txtBugyoTorisk.Text, strDup, strErrMsg)
                    Select Case intRtn
                        Case Is < 0
                            If intRtn = -100 Then
                                If MessageBox.Show("奉行取引先「" & txtBugyoTorisk.Text & "」は他の仕入先「" & strDup & "」で既に使用されていますがよろしいですか？", "仕入先登録",
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                    Me.ActiveControl = txtBugyoTorisk
                                    Exit Try
                                End If
                            Else
                                Exit Try
                            End If
                    End Select
                End If

                '大蔵大臣補助の重複チェック
                If m_canUseDaijin = True And Trim(txtDaijinHjo.Text) <> "" Then
                    Dim intRtn As Integer = m_clsSirsk.FncCheckDaijinHjo(txtCd.Text, txtDaijinHjo.Text, strDup, strErrMsg)
                    Select Case intRtn
                        Case Is < 0
                            If intRtn = -100 Then
                                If MessageBox.Show("大蔵大臣補助「" & txtDaijinHjo.Text & "」は他の仕入先「" & strDup & "」で既に使用されていますがよろしいですか？", "仕入先登録",
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                    Me.ActiveControl = txtDaijinHjo
                                    Exit Try
                                End If
                            Else
                                Exit Try
                            End If
                    End Select
                End If

                ' With FB data enabled, every bank, branch and account field is required, and the
                ' three kana fields must also pass the Zengin character check on their trimmed
                ' text.
                If chkFbFl.Checked = True Then
                    If txtFbBankCd.Text = "" Then
                        strErrMsg = "FBデータを作成する場合は" & vbCrLf & "FB取引銀行番号を指定してください"
                        Me.ActiveControl = txtFbBankCd
                        Exit Try
                    End If
                    If txtFbBankkn.Text = "" Then
                        strErrMsg = "FBデータを作成する場合は" & vbCrLf & "FB銀行カナを指定してください"
                        Me.ActiveControl = txtFbBankkn
                        Exit Try
                    End If
                    ' Runs after the empty check, so this message only appears for non-empty text
                    ' containing characters outside the Zengin set.
                    If Not Com06_IsZenginString(txtFbBankkn.Text.Trim) Then
                        strErrMsg = "FB銀行カナに全銀ﾌｫｰﾏｯﾄで許可されていない文字が含まれています"
                        Me.ActiveControl = txtFbBankkn
                        Exit Try
                    End If
                    If txtFbSitenCd.Text = "" Then
                        strErrMsg = "FBデータを作成する場合は" & vbCrLf & "FB銀行支店番号を指定してください"
                        Me.ActiveControl = txtFbSitenCd
                        Exit Try
                    End If
                    If txtFbSitenKn.Text = "" Then
                        strErrMsg = "FBデータを作成する場合は" & vbCrLf & "FB銀行支店カナを指定してください"
                        Me.ActiveControl = txtFbSitenKn
                        Exit Try
                    End If
                    If Not Com06_IsZenginString(txtFbSitenKn.Text.Trim) Then
                        strErrMsg = "FB銀行支店カナに全銀ﾌｫｰﾏｯﾄで許可されていない文字が含まれています"
                        Me.ActiveControl = txtFbSitenKn
                        Exit Try
                    End If
                    If txtFbKozaNo.Text = "" Then
                        strErrMsg = "FBデータを作成する場合は" & vbCrLf & "FB口座番号を指定してください"
                        Me.ActiveControl = txtFbKozaNo
                        Exit Try
                    End If
                    If txtFbKozaKn.Text = "" Then
                        strErrMsg = "FBデータを作成する場合は" & vbCrLf & "FB口座名義カナを指定してください"
                        Me.ActiveControl = txtFbKozaKn
                        Exit Try
                    End If
                    If Not Com06_IsZenginString(txtFbKozaKn.Text.Trim) Then
                        strErrMsg = "FB口座名義カナに全銀ﾌｫｰﾏｯﾄで許可されていない文字が含まれています"
                        Me.ActiveControl = txtFbKozaKn
                        Exit Try
                    End If
                End If
            End If

            ' Reached only when every check in the Try passed.
            intRet = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message adds this method's type
            ' and name to the exception text.
            Dim cTrace As New StackTrace
            Dim cFrame As StackFrame
            cFrame = cTrace.GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf &
                cFrame.GetMethod().ReflectedType.ToString() & vbCrLf &
                cFrame.GetMethod().Name
        Finally
            ' Runs on success and on failure; a message is shown only when strErrMsg is non-empty,
            ' and the form is re-enabled first so the user can correct the input.
            If strErrMsg <> "" Then
                Me.Enabled = True
                MessageBox.Show(strErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRet

    End Function

End Class

' Validates product master input before saving, in two forms: one walks the spreadsheet rows and
' the other checks the single-record text boxes. Both apply the same sequence: the code must not
' already be stored or differ only by letter case from a stored code, name and short name must be
' filled, a warehouse code is needed when stock management is on, and account fields depend on the
' configured accounting software. The grid check also rejects codes reserved in FK01 and codes
' repeated earlier in the grid. Each stops at the first failure, moves focus to the offending cell
' or control, shows a message, and returns 0 only when every check passes, otherwise -255.
Option Explicit On
Partial Public Class FRM_M52_001
    Inherits FRM_COM01_001

    '*****************************************************
    '処理概要:一覧入力チェック
    '*****************************************************
    '*****************************************************
    Private Function FncErrCheckItiran() As Integer
        Const THIS_METHOD_NAME As String = "FncErrCheckItiran"
        Dim msg As String = ""
        Dim rtn As Integer, rNO As Integer
        ' rowNO and colNO stay -1 unless a specific cell failed; the Finally block uses them to
        ' decide whether to open that cell's editor.
        Dim rowNO As Integer = -1
        Dim colNO As Integer = -1
        Dim lst As New List(Of CLS_M52_Hin.gtypHin)
        Dim type As Boolean
        Dim flUpd As Boolean
        ' Codes of new rows that already passed every check, so later rows in the same grid can be
        ' compared against them.
        Dim lstCd As New List(Of String)
        ' Stays -255 on any failure or exception; only a full pass through the rows sets it to 0.
        Dim rtnCd As Integer = -255

        Try

            ' When m_kengenAdd is True the loop stops at RowCount - 2, otherwise at RowCount - 1;
            ' with 10 rows and m_kengenAdd True, rows 0 to 8 are checked and the last row is
            ' skipped.
            With spdMaster.ActiveSheet

                'スプレッドの最終データ行まで繰り返す
                For rNO = 0 To .RowCount - If(m_kengenAdd, 2, 1)

                    ' Both flags are reset per row so a previous row's result never carries over;
                    ' type marks a row that needs the field checks further down.
                    type = False
                    flUpd = False
                    ' An empty m_trkCol cell marks a new row; new rows flagged in m_delCol are
                    ' skipped entirely.
                    If .Cells(rNO, m_trkCol).Text = "" Then
                        '新規行の場合

                        If CBool(.Cells(rNO, m_delCol).Value) = False Then

                            '取得
                            type = True

                            'スプレッドのコード列が入力されていない場合
                            If .Cells(rNO, m_cdCol).Text = "" Then
                                ' Each failure records the row and column and uses Exit Try, so
                                ' control jumps straight to Finally and no later row is checked.
                                msg = "商品ｺｰﾄﾞを入力して下さい。"

                                rowNO = rNO
                                colNO = m_cdCol

                                Exit Try
                            End If

                            'システムで使用している管理コードかチェック
                            If .Cells(rNO, m_cdCol).Text = FK01.gunyZEI_CD Or .Cells(rNO, m_cdCol).Text = FK01.gunyNEBIKI_CD Or _
                                .Cells(rNO, m_cdCol).Text = FK01.gunyHIN_CD_KANZEI Or .Cells(rNO, m_cdCol).Text = FK01.gunyHIN_CD_SYOKEIHI Then
                                msg = "指定されたコードはシステムで使用するため、登録できません"
                                rowNO = rNO
                                colNO = m_cdCol

                                Exit Try
                            End If


                            'コードの重複チェック
                            m_clsHin.m_Joken.Initialize()
                            ' Usage category is set to All so the duplicate search is not narrowed
                            ' by usage category.
                            m_clsHin.m_Joken.SiyoKbn = MstDef.defFindSiyoKbn.All        '使用区分の設定
                            m_clsHin.m_Joken.Cd1 = .Cells(rNO, m_cdCol).Text
                            m_clsHin.m_Joken.Cd2 = .Cells(rNO, m_cdCol).Text
                            ' The code treats a negative return as a lookup failure whose text
                            ' GetHin left in msg, and a return of 0 as the code already being
                            ' stored.
                            rtn = m_clsHin.GetHin(lst, msg)

                            'エラーチェック(strSQL:エラーメッセージ)
                            If rtn < 0 Then
                                ' No cell position is recorded here, so Finally shows the failure
                                ' text without moving focus.
                                Exit Try

                            ElseIf rtn = 0 Then
                                '入力されたコードは既に登録されています。"
                                msg = "指定されたｺｰﾄﾞは既に登録されています。" & vbCrLf & _
                                      "同じｺｰﾄﾞで登録する事は出来ません。" & vbCrLf & vbCrLf & _
                                      "画面に同じｺｰﾄﾞの商品が表示されていない場合は条件に一致しないか、他の端末で登録された可能性があります。" & vbCrLf & _
                                      "他の端末で登録された可能性があります。" & vbCrLf & _
                                      "検索条件を確認後、表示ボタンをクリックして再表示してください。"

                                rowNO = rNO
                                colNO = m_cdCol

                                Exit Try
                            End If

                            'コードの大文字・小文字違い同一コードの登録がないかチェック
                            rtn = m_clsHin.CheckCd_Lower(.Cells(rNO, m_cdCol).Text, msg)
                            'エラーチェック(strSQL:エラーメッセージ)
                            If rtn < 0 Then
                                ' Only -100 means a case-only duplicate and gets a cell position;
                                ' any other negative keeps the text CheckCd_Lower put in msg.
                                If rtn = -100 Then
                                    '大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません"
                                    msg = "大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません"
                                    '処理を行わず終了
                                    rowNO = rNO
                                    colNO = m_cdCol
                                End If
                                Exit Try
                            End If

                            'コードの重複チェック（一覧内）
                            For i As Integer = 0 To lstCd.Count - 1
                                ' Comparison is case-insensitive, so "abc" on an earlier row
                                ' blocks "ABC" on this row.
                                If lstCd(i).Trim().ToLower() = .Cells(rNO, m_cdCol).Text.ToLower() Then
                                    '入力されたコードの前に同じコード"
                                    msg = "指定されたｺｰﾄﾞの前に同じｺｰﾄﾞが指定されています。" & vbCrLf & _
                                          "同じｺｰﾄﾞで登録する事は出来ません。"
                                    rowNO = rNO
                                    colNO = m_cdCol

                                    Exit Try
                                End If
                            Next


                            ' Added only after every check above passed, so a rejected code is
                            ' never in the list.
                            lstCd.Add(.Cells(rNO, m_cdCol).Text)


                        End If
                    Else
                        '更新の場合

                        If CBool(.Cells(rNO, m_delCol).Value) = False Then

                            '削除されていない場合、データありであれば更新する
                            If CInt(.Cells(rNO, m_chgCol).Value) = 1 Then
                                '取得
                                type = True
                            End If
                        End If
                    End If     'If.Cells(rNO, m_cdCol) = ""...

                    ' Field checks run for new undeleted rows and for existing undeleted rows
                    ' whose m_chgCol value is 1.
                    If type = True Or flUpd = True Then


                        '個別チェック
                        '品名の入力チェック
                        If .Cells(rNO, m_nmCol).Text = "" Then

                            ' Name, short name and warehouse form one ElseIf chain, so only the
                            ' first empty field among them is reported.
                            msg = "品名を入力して下さい。"
                            rowNO = rNO
                            colNO = m_nmCol

                            Exit Try
                            '商品略名の入力チェック
                        ElseIf .Cells(rNO, m_rmCol).Text = "" Then
                            msg = "商品略名を入力して下さい。"
                            rowNO = rNO
                            colNO = m_rmCol

                            Exit Try
                            '在庫管理ありの時は倉庫コード必須
                        ElseIf CInt(.Cells(rNO, 11).Value) = 1 And .Cells(rNO, 13).Text = "" Then

                            ' Column 11 holding 1 with an empty column 13 is the stock-managed
                            ' case without a warehouse code.
                            msg = "在庫管理が必要な場合は倉庫コードは必須入力です。倉庫コードを入力して下さい。"
                            rowNO = rNO
                            colNO = 13

                            Exit Try

                        End If

                        '勘定科目必須入力対応
                        If CInt(IIf(CBool(.Cells(rNO, 31).Value), 1, 0)) = 1 Then

                            ' When the column 31 flag is set, the debit account column depends on
                            ' the configured software: 32, 33 or 34; any other software value
                            ' skips the check.
                            Select Case FK01.gunyKAIKEI_SOFT
                                Case FKDef.genmKaikeiSoft.Bugyo_i
                                    If .Cells(rNO, 32).Text.Trim = "" Then
                                        msg = "借方科目を指定してください"
                                        rowNO = rNO
                                        colNO = 32
                                        Exit Try
                                    End If

                                Case FKDef.genmKaikeiSoft.Yayoi
                                    If .Cells(rNO, 33).Text.Trim = "" Then
                                        msg = "借方科目を指定してください"
                                        rowNO = rNO
                                        colNO = 33
                                        Exit Try
                                    End If

                                Case FKDef.genmKaikeiSoft.Daijin
                                    If .Cells(rNO, 34).Text.Trim = "" Then
                                        msg = "借方科目を指定してください"
                                        rowNO = rNO
                                        colNO = 34
                                        Exit Try
                                    End If

                            End Select
                        End If

                        ' Same pattern for the sub-account: flag in column 35, required text in
                        ' column 36, 37 or 38 according to the configured software.
                        If CInt(IIf(CBool(.Cells(rNO, 35).Value), 1, 0)) = 1 Then

                            Select Case FK01.gunyKAIKEI_SOFT

                                Case FKDef.genmKaikeiSoft.Bugyo_i
                                    If .Cells(rNO, 36).Text.Trim = "" Then
                                        msg = "補助科目を指定してください"
                                        rowNO = rNO
                                        colNO = 36
                                        Exit Try
                                    End If

                                Case FKDef.genmKaikeiSoft.Yayoi
                                    If .Cells(rNO, 37).Text.Trim = "" Then
                                        msg = "補助科目を指定してください"
                                        rowNO = rNO
                                        colNO = 37
                                        Exit Try
                                    End If

                                Case FKDef.genmKaikeiSoft.Daijin
                                    If .Cells(rNO, 38).Text.Trim = "" Then
                                        msg = "補助科目を指定してください"
                                        rowNO = rNO
                                        colNO = 38
                                        Exit Try
                                    End If

                            End Select

                        End If

                    End If

                Next rNO
            End With
            ' Reached only when every scanned row passed.
            rtnCd = 0
        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            ' Frame 0 of a new StackTrace is this method, so the message ends with this class and
            ' method name after the exception text.
            msg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString() & vbCrLf & sf.GetMethod().Name
        Finally
            ' With a recorded cell, the form is re-enabled and the grid focused before the editor
            ' opens on that cell, then the message is shown.
            If Not (rowNO = -1) And Not (colNO = -1) Then
                Me.Enabled = True
                Me.ActiveControl = spdMaster
                ShowEditor(rowNO, colNO)

                If msg <> "" Then
                    Call MessageBox.Show(msg, "商品登録", _
                                         MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Cleared so the general message block below does not show it a second time.
                    msg = ""
                End If
            End If
            ' Covers messages with no cell position, such as lookup failures and exceptions.
            If msg <> "" Then
                Call MessageBox.Show(msg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return rtnCd
    End Function

    '*****************************************************
    '処理概要:個別入力チェック
    '*****************************************************
    '*****************************************************
    Private Function FncErrCheckKobetu() As Integer
        Const THIS_METHOD_NAME As String = "FncErrCheckKobetu"
        Dim msg As String = ""
        Dim rtn As Integer
        Dim lst As New List(Of CLS_M52_Hin.gtypHin)
        Dim rtnCd As Integer = -255

        Try

            ' The duplicate lookup runs only while the code box is editable; with a read-only code
            ' box it is skipped.
            If Me.txtCd.ReadOnly = False Then
                'コードの重複チェック
                m_clsHin.m_Joken.Initialize()
                m_clsHin.m_Joken.Cd1 = Me.txtCd.Text
                m_clsHin.m_Joken.Cd2 = Me.txtCd.Text
                ' A negative return is a lookup failure with GetHin's text in msg; 0 is treated as
                ' the code already being stored.
                rtn = m_clsHin.GetHin(lst, msg)

                'エラーチェック(strSQL:エラーメッセージ)
                If rtn < 0 Then
                    '抽出処理エラーで終了
                    Exit Try

                ElseIf rtn = 0 Then
                    '入力されたコードは既に登録されています。"
                    msg = "指定されたｺｰﾄﾞは既に登録されています。" & vbCrLf & _
                          "同じｺｰﾄﾞで登録する事は出来ません。" & vbCrLf & vbCrLf & _
                          "画面に同じｺｰﾄﾞの商品が表示されていない場合は他の端末で登録された可能性があります。" & vbCrLf & _
                          "一度、画面を閉じてから再度開いてください。"
                    ' Focus is set before leaving so it is on the code box when Finally shows the
                    ' message.
                    Me.ActiveControl = txtCd

                    Exit Try
                End If
            End If

            'コードの大文字・小文字違い同一コードの登録がないかチェック
            '　※入力不可はちゃんと入れる。
            rtn = m_clsHin.CheckCd_Lower(txtCd.Text, msg)
            'エラーチェック(strSQL:エラーメッセージ)
            If rtn < 0 Then
                ' Only -100 gets the case-duplicate message and focus; other negatives show
                ' whatever text CheckCd_Lower left in msg.
                If rtn = -100 Then
                    '大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません"
                    msg = "大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません"
                    '処理を行わず終了
                    Me.ActiveControl = txtCd
                End If
                Exit Try
            End If

            '品名の入力チェック
            If Trim(txtNm1.Text) = "" Then
                ' Unlike the grid check, name and short name are trimmed first, so a value of only
                ' spaces counts as empty.
                msg = "品名を入力して下さい。"
                Me.ActiveControl = txtNm1

                Exit Try

                '商品略名の入力チェック
            ElseIf Trim(Me.txtRm.Text) = "" Then
                msg = "商品略名を入力して下さい。"
                Me.ActiveControl = txtRm

                Exit Try


                '個別画面で在庫有のみ倉庫を必須にする
            ElseIf CInt(cboZaikoYouhi.SelectedItem.Tag) = 1 And txtSoukoCd.Text = "" Then
                ' The selected item's Tag is converted to an integer, and 1 means a warehouse code
                ' is required.
                msg = "在庫管理が必要な場合は倉庫コードは必須入力です。倉庫コードを入力して下さい。"
                Me.ActiveControl = txtSoukoCd

                Exit Try

            End If


            '勘定科目必須入力対応()
            If chkSyokeihiFl.Checked Then

                ' The checkbox decides whether a debit account is required; the text box checked
                ' follows the configured accounting software, and other software values skip it.
                Select Case FK01.gunyKAIKEI_SOFT

                    Case FKDef.genmKaikeiSoft.Bugyo_i
                        If Me.txtBugyoKariKmk.Text.Trim = "" Then
                            msg = "借方科目を指定してください"
                            Me.ActiveControl = txtBugyoKariKmk
                            Exit Try
                        End If
                    Case FKDef.genmKaikeiSoft.Yayoi
                        If Me.txtYayoiKariKmk.Text.Trim = "" Then
                            msg = "借方科目を指定してください"
                            Me.ActiveControl = txtYayoiKariKmk
                            Exit Try
                        End If
                    Case FKDef.genmKaikeiSoft.Daijin
                        If Me.txtDaijinKariKmk.Text.Trim = "" Then
                            msg = "借方科目を指定してください"
                            Me.ActiveControl = txtDaijinKariKmk
                            Exit Try
                        End If
                End Select
            End If

            ' The sub-account follows the same pattern, controlled by its own checkbox.
            If chkKariHjoFl.Checked Then

                Select Case FK01.gunyKAIKEI_SOFT
                    Case FKDef.genmKaikeiSoft.Bugyo_i
                        If Me.txtBugyoKariHjo.Text.Trim = "" Then
                            msg = "補助科目を指定してください"
                            Me.ActiveControl = txtBugyoKariHjo
                            Exit Try
                        End If
                    Case FKDef.genmKaikeiSoft.Yayoi
                        If Me.txtYayoiKariHjo.Text.Trim = "" Then
                            msg = "補助科目を指定してください"
                            Me.ActiveControl = txtYayoiKariHjo
                            Exit Try
                        End If
                    Case FKDef.genmKaikeiSoft.Daijin
                        If Me.txtDaijinKariHjo.Text.Trim = "" Then
                            msg = "補助科目を指定してください"
                            Me.ActiveControl = txtDaijinKariHjo
                            Exit Try
                        End If
                End Select
            End If
            ' Reached only when every check passed.
            rtnCd = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            ' Frame 0 is this method, so the message names this class and FncErrCheckKobetu.
            msg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString() & vbCrLf & sf.GetMethod().Name
        Finally
            ' No field position is handled here; focus was already set through ActiveControl, and
            ' the form is re-enabled only when there is a message to show.
            If msg <> "" Then
                Me.Enabled = True
                Call MessageBox.Show(msg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ' 0 when all checks passed, -255 on the first failure or an exception.
        Return rtnCd
    End Function

End Class

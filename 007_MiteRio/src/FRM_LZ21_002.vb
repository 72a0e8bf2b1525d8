' Dialog that gathers the conditions for one report run (five category codes, two flags, a rate
' filter, sort order, layout) plus a target printer, and hands them on through the shared
' MDL_LZ21_Main.m_Joken structure and the dialog result. On construction, InitControl restores the
' previous choices from the program's ini file, and the printer combo is filled and preselected.
' OK runs SetJoken to copy and check the controls into m_Joken, writes the choices back to the
' ini, and closes with DialogResult OK. Every ini access uses a section made from the form name
' with "002" replaced by "001", so FRM_LZ21_002 reads and writes section FRM_LZ21_001. A
' construction failure ends with DialogResult Abort.
Imports FarPoint.Win.Spread
Imports System.Drawing.Printing

Public Class FRM_LZ21_002

#Region "変数定義"
#End Region

#Region "パッケージでの定数"
#End Region

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' strErrMsg collects exception text; the Finally shows it and sets Abort only when it is
        ' non-empty.
        Dim strErrMsg As String = ""
        Dim strPrinter As String = ""


        Try
            CtlDef.SetShortcuts(Me, Me.GcShortcut1, Nothing, True)

            '品区分名称をセット
            lblHinKbnNm1.Text = FK01.gstrHIN_KBN1
            lblHinKbnNm2.Text = FK01.gstrHIN_KBN2
            lblHinKbnNm3.Text = FK01.gstrHIN_KBN3
            lblHinKbnNm4.Text = FK01.gstrHIN_KBN4
            lblHinKbnNm5.Text = FK01.gstrHIN_KBN5


            '初期処理
            If InitControl(strErrMsg) < 0 Then
                ' InitControl has already shown strErrMsg, so only DialogResult is set to Abort
                ' here and the message is cleared before the Finally below runs.
                Me.DialogResult = Windows.Forms.DialogResult.Abort
                strErrMsg = ""
                Exit Sub
            End If

            '＊＊＊＊プリンタ関連の初期化処理＊＊＊＊

            Dim strDefaultPrinter As String = ""
            Dim strWkPrinter As String = ""


            Dim strPrinterName As String

            ' The last used printer comes from ZenkaiPrinterName, which btnOk_Click writes; a
            ' failed read or an empty value leaves strWkPrinter empty.
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "ZenkaiPrinterName", strPrinter) = 0 And strPrinter <> "" Then
                strWkPrinter = Trim(strPrinter)
            End If

            ' The saved name is passed through Com02_CheckWanPrinter; an empty result sends the
            ' selection below to the default printer instead.
            strPrinterName = Com02.Com02_CheckWanPrinter(strWkPrinter, "", False)

            '***** プリンタの列挙 *****
            Dim strPrinters() As String
            Dim ctrCount As Integer


            ' The returned names fill the combo; strDefaultPrinter, also handed to this call, is
            ' what the fallback branch below selects.
            strPrinters = (FK04.FK04_GetPrinter(strDefaultPrinter))


            'DefaultPrinterを設定 コンボボックスのセット
            For ctrCount = 0 To strPrinters.Length - 1

                ' Names are added in the order returned, so combo indexes match the array
                ' positions.
                Me.cboPrinter.Items.Add(strPrinters(ctrCount))

            Next

            ' 初期表示時はデフォルトプリンタ名を表示する
            If strPrinterName <> "" Then
                FK04.FK04_GetComboSelectIndex(Me.cboPrinter, strPrinterName, True, 0, 1)
            Else
                FK04.FK04_GetComboSelectIndex(Me.cboPrinter, strDefaultPrinter, True, 0, 1)
                ' In this branch, if the default printer was not matched either, the first entry
                ' is taken; with no printers the index stays -1, the text stays empty and
                ' btnOk_Click refuses to continue.
                If cboPrinter.SelectedIndex = -1 And cboPrinter.Items.Count > 0 Then cboPrinter.SelectedIndex = 0
            End If

            Me.ActiveControl = Me.txtHinKbn1

        Catch ex As Exception
            ' GetFrame(0) of a new StackTrace is the running method, so the message names this
            ' class and the constructor.
            Dim objStackFrame As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf & _
                        objStackFrame.GetMethod().Name
        Finally
            ' Runs on success and failure alike; Abort is set only when a message exists, so a
            ' normal construction leaves DialogResult untouched.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

#Region "メニューイベント"
    '*********************************************************************************
    '   機能：キー制御
    '   引数：なし
    '  戻値：なし
    '
    '   備考：
    '*********************************************************************************
    Private Sub FRM_LZ21_002_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown


        ' While a custom control's drop-down is open, keys are left to it, so Escape closes the
        ' list rather than the dialog.
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) = True Then Exit Sub

        If Me.Enabled = False Then Exit Sub


        Select Case e.KeyCode

            Case Keys.Escape
                ' Escape is marked handled and closes through btnCancel_Click, which sets no
                ' DialogResult of its own.
                e.Handled = True
                'キャンセル
                Call btnCancel_Click(Nothing, Nothing)
                Exit Sub

            Case Keys.Enter
                ' Enter moves focus chkNyuSyu to chkJogaiZero to chkRitu, and from either layout
                ' radio to cboPrinter; on any other control Enter is left unhandled for the
                ' default behaviour.
                Select Case Me.ActiveControl.Name
                    Case "chkJogaiZero"

                        e.Handled = True
                        Me.ActiveControl = Me.chkRitu


                    Case "radKeiri", "radEigyo"

                        e.Handled = True

                        e.Handled = True
                        Me.ActiveControl = Me.cboPrinter

                    Case "chkNyuSyu"

                        e.Handled = True
                        Me.ActiveControl = Me.chkJogaiZero

                    Case Else
                        Exit Sub
                End Select

            ' F5 takes the same path as clicking OK, including all checks and the ini writes.
            Case Keys.F5

                e.Handled = True
                Call btnOk_Click(Nothing, Nothing)


        End Select

    End Sub
#End Region

#Region "ボタンクリック"

    '///////////////////////////////////////////////////////////////////////////////////
    '   btnOk_Click      ＯＫボタン
    '
    '   詳細：実行する
    '///////////////////////////////////////////////////////////////////////////////////
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim strErrMsg As String = ""

        Try


            ' SetJoken has already shown its own message when it fails, so this just stops;
            ' m_Joken may already hold part of the new values.
            If SetJoken(strErrMsg) < 0 Then Exit Sub

            '印刷先機種が未設定の場合はエラー
            If Trim(cboPrinter.Text) = "" Then
                ' The printer is checked after SetJoken, so on this exit m_Joken has already been
                ' updated.
                Me.ActiveControl = Me.cboPrinter
                MessageBox.Show("プリンタを選択してください", "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Exit Sub
            End If


            '印刷先機種をiniへ
            '   10/07/16 Add s
            If MDL_LZ21_Main.m_Joken.NyuSyu = True Then
                ' Flags are stored as the strings "1" and "0", the exact values InitControl tests
                ' for.
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "NyuSyu", "1")
            Else
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "NyuSyu", "0")
            End If
            If MDL_LZ21_Main.m_Joken.JogaiZero = True Then
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "JogaiZero", "1")
            Else
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "JogaiZero", "0")
            End If
            If MDL_LZ21_Main.m_Joken.Ritubasui = True Then
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "chkRitu", "1")
                ' Rate and switch are written only with the filter on; when it is off txtRitu is
                ' stored empty and RituSwitch keeps its old value, which InitControl then does not
                ' read.
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "txtRitu", m_Joken.Ritu)
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "RituSwitch", m_Joken.RituSwitch)
            Else
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "chkRitu", "0")
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "txtRitu", "")
            End If
            ' Sort is stored as "2", "1" or "0", and InitControl maps these digits straight back
            ' to cboSort indexes 2, 1 and 0, while SetJoken stores the combo index as
            ' m_Joken.Sort, so digits, combo order and Sort values must stay aligned.
            If MDL_LZ21_Main.m_Joken.Sort = Sort.SonekiRitu Then
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "Sort", "2")
            ElseIf MDL_LZ21_Main.m_Joken.Sort = Sort.SonekiKin Then
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "Sort", "1")
            Else
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "Sort", "0")
            End If
            If m_Joken.Reyout = Reyout.Keiri Then
                ' Layout is written here, but InitControl sets the layout radios from
                ' m_Joken.Reyout rather than from this key.
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "Layout", "0")
            Else
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "Layout", "1")
            End If

            '   10/07/16 Add e
            Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "ZenkaiPrinterName", Me.cboPrinter.SelectedItem.Text)

            ' DialogResult OK is set before Close so the caller can tell a completed run from
            ' Escape or the back button.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            Dim objStackFrame As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf & _
                        objStackFrame.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

    End Sub

    '///////////////////////////////////////////////////////////////////////////////////
    '   btnCancel_Click      前へボタン
    '
    '   詳細：実行する
    '///////////////////////////////////////////////////////////////////////////////////
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

#End Region

#Region "ユーザファンクション"
    ''' <summary>
    ''' Loads saved settings into the controls; returns 0 on success and -255 after an exception,
    ''' whose text is returned in PO_ErrMsg and already shown here, so the caller does not show it
    ''' again.
    ''' </summary>
    Private Function InitControl(ByRef PO_ErrMsg As String) As Integer
        Dim strValue As String = ""
        InitControl = -255
        Try
            With MDL_LZ21_Main.m_Joken


                '入出庫金額
                If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "NyuSyu", strValue) = 0 And strValue = "1" Then
                    Me.chkNyuSyu.Checked = True
                Else
                    Me.chkNyuSyu.Checked = False
                End If

                '全て0除外
                If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "JogaiZero", strValue) = 0 And strValue = "1" Then
                    Me.chkJogaiZero.Checked = True
                Else
                    Me.chkJogaiZero.Checked = False
                End If

                '利益率で抜粋
                If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "chkRitu", strValue) = 0 And strValue = "1" Then
                    ' ReadOnly is set here as well as in chkRitu_CheckedChanged, because that
                    ' event fires only when Checked actually changes.
                    Me.chkRitu.Checked = True
                    Me.txtRitu.ReadOnly = False
                    Me.cboRituSwitch.ReadOnly = False
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "txtRitu", strValue) = 0 And strValue <> "" Then
                        ' A non-numeric saved rate makes CInt throw; the catch turns that into the
                        ' -255 result and the constructor aborts.
                        Me.txtRitu.Value = CInt(strValue)
                    Else
                        Me.txtRitu.Value = 0
                    End If

                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "RituSwitch", strValue) = 0 And strValue = "1" Then
                        ' Only "1" selects the second switch entry; anything else selects the
                        ' first.
                        Me.cboRituSwitch.SelectedIndex = 1
                    Else
                        Me.cboRituSwitch.SelectedIndex = 0
                    End If
                Else
                    Me.chkRitu.Checked = False
                    Me.txtRitu.ReadOnly = True
                    Me.cboRituSwitch.ReadOnly = True
                    Me.cboRituSwitch.SelectedIndex = 0
                    Me.txtRitu.Value = 0
                End If

                'ソート
                If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "Sort", strValue) = 0 And strValue = "2" Then
                    ' Example: saved "2" gives index 2, "1" gives index 1, and a missing or other
                    ' value gives index 0.
                    Me.cboSort.SelectedIndex = 2
                ElseIf strValue = "1" Then
                    Me.cboSort.SelectedIndex = 1
                Else
                    Me.cboSort.SelectedIndex = 0
                End If

                '経理or営業
                If .Reyout = Reyout.Keiri Then
                    '経理版
                    Me.radKeiri.Checked = True
                Else
                    '営業版
                    Me.radEigyo.Checked = True
                End If


            End With


            ' Success is reported only after every control is set; any exception leaves -255.
            InitControl = 0

        Catch ex As Exception
            Dim objStackFrame As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf & _
                        objStackFrame.GetMethod().Name
        Finally
            ' The constructor passes PO_ErrMsg in empty, so the box appears only when the catch
            ' filled it.
            If PO_ErrMsg <> "" Then
                MessageBox.Show(PO_ErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Function


    '///////////////////////////////////////////////////////////////////////////////////
    '   chkRitu_Checked      利益率で抜粋チェック
    '
    '   詳細：チェックがあれば入力可、なければ入力不可にしてクリア
    '///////////////////////////////////////////////////////////////////////////////////
    Private Sub chkRitu_CheckedChanged(sender As Object, e As EventArgs) Handles chkRitu.CheckedChanged

        ' Unchecking locks both rate controls and clears the text; SetJoken reads txtRitu only
        ' while chkRitu is checked, so the empty text is then never tested.
        If Me.chkRitu.Checked = True Then
            Me.txtRitu.ReadOnly = False
            Me.cboRituSwitch.ReadOnly = False
        Else
            Me.txtRitu.ReadOnly = True
            Me.cboRituSwitch.ReadOnly = True
            Me.txtRitu.Text = ""
        End If
    End Sub

    '///////////////////////////////////////////////////////////////////////////////////
    '   SetJoken      条件設定
    '
    '   詳細：ＯＫボタン押下時の条件設定
    '///////////////////////////////////////////////////////////////////////////////////
    Private Function SetJoken(ByRef PO_ErrMsg As String) As Integer

        Dim strErrMsg As String = ""

        ' -255 remains the result on both the validation and the exception path; only a complete
        ' copy reaches 0.
        SetJoken = -255

        Try


            ' Fields are written one by one into the shared m_Joken, so an early exit leaves the
            ' earlier fields already changed.
            With MDL_LZ21_Main.m_Joken

                .HinKbn1 = Trim(Me.txtHinKbn1.Text)
                .HinKbn2 = Trim(Me.txtHinKbn2.Text)
                .HinKbn3 = Trim(Me.txtHinKbn3.Text)
                .HinKbn4 = Trim(Me.txtHinKbn4.Text)
                .HinKbn5 = Trim(Me.txtHinKbn5.Text)
                .NyuSyu = Me.chkNyuSyu.Checked
                .JogaiZero = Me.chkJogaiZero.Checked

                '利益率
                .Ritubasui = Me.chkRitu.Checked
                If Me.chkRitu.Checked = True Then
                    ' With the filter on, an empty rate is the one validation failure: focus moves
                    ' to txtRitu and the message is shown at the label below.
                    If Me.txtRitu.Text = "" Then
                        Me.ActiveControl = Me.txtRitu
                        strErrMsg = "利益率を入力してください"
                        GoTo GET_JOKEN_ErrProc
                    Else
                        ' Non-numeric text makes CInt throw; the catch below reports it.
                        .Ritu = CInt(Me.txtRitu.Text)
                    End If
                End If
                ' RituSwitch is stored from the combo whether or not the filter is on.
                .RituSwitch = CInt(Me.cboRituSwitch.SelectedIndex)

                '並び順
                .Sort = Me.cboSort.SelectedIndex

                '版
                If radKeiri.Checked = True Then
                    '経理版
                    .Reyout = Reyout.Keiri
                Else
                    '営業版
                    .Reyout = Reyout.Sales
                End If


            End With

            SetJoken = 0

            Exit Function

GET_JOKEN_ErrProc:
            ' Enabled and Cursor are restored so the form is usable again when the message
            ' appears.
            Me.Enabled = True
            Me.Cursor = Cursors.Default

            MessageBox.Show(strErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Cleared so the Finally does not show the same message a second time.
            strErrMsg = ""
            Exit Function

        Catch ex As Exception
            Dim objStackFrame As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & _
                        objStackFrame.GetMethod().ReflectedType.ToString() & vbCrLf & _
                        objStackFrame.GetMethod().Name
        Finally
            ' Also runs after both Exit Function paths, where strErrMsg is empty, so only
            ' exception text is shown here.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Function

#End Region


End Class

' Code-behind for a summary-report condition form. The constructor builds arrays over the numbered
' combos and check boxes, restores the window size, position and output directory from the program
' ini file, resets the shared condition in MDL_LU42_Main and fills the controls through
' InitControl. On Load, a saved condition number read back from operation info either reloads that
' condition from the database into the controls or leaves only the Add button enabled; FormClosing
' writes that number and the window geometry back. The detail button copies the selected slip type
' into the shared condition before opening FRM_LU42_002. Any failure is shown in a message box
' titled with the form's name.
Option Explicit On
Imports System.Windows.Forms
Imports GrapeCity.Win.Editors

Partial Public Class FRM_LU42_001
    Inherits FRM_COM01_001


#Region "拡張Form共通項目"
    ''' <summary>
    ''' Read by FormClosing to decide whether the last condition number is saved. It is only
    ''' compared against MyMode.Init here; SubChangeMode is the one mode change made from this file.
    ''' </summary>
    Dim m_mode As MyMode
    ''' <summary>
    ''' Element 0 refers to cboSyukei1 and element 3 to cboSyukei4. The arrays stay filled with
    ''' Nothing until the constructor assigns the designer controls, so nothing may read them before
    ''' InitializeComponent has run.
    ''' </summary>
    Private m_ctlCboSyukei() As Ctl_GcColorCombo = New Ctl_GcColorCombo(3) {}  '印刷項目のコンボへの参照を配列で保持 1-4
    Private m_ctlChkCodeOn() As Ctl_ColorCheck = New Ctl_ColorCheck(3) {}      'コード表示のチェックボックスへの参照を配列で保持 1-4
    Private m_ctlChkGokeiOn() As Ctl_ColorCheck = New Ctl_ColorCheck(2) {}     '合計表示のチェックボックスへの参照を配列で保持 1-3

    Private m_ctlCboSortItem() As Ctl_GcColorCombo = New Ctl_GcColorCombo(3) {} '第1列〜第4列ソート順のコンボへの参照を配列で保持 1-4
    Private m_ctlCboSortType() As Ctl_GcColorCombo = New Ctl_GcColorCombo(3) {} '第1列〜第4列昇順降順のコンボへの参照を配列で保持 1-4
#End Region

    Private m_ds As DataSet = Nothing
    ''' <summary>
    ''' Built once in the constructor from the program ID and name. For an ID "X" and a name "Y" it
    ''' becomes "FkHb_ListFmtX_Y.xlsm".
    ''' </summary>
    Public m_ExcelTemplateNm As String

    Friend WithEvents cboSortType4 As Ctl_GcColorCombo
    Friend WithEvents cboSortItem3 As Ctl_GcColorCombo
    Friend WithEvents cboSortType3 As Ctl_GcColorCombo
    Friend WithEvents cboSortItem2 As Ctl_GcColorCombo
    Friend WithEvents cboSortType2 As Ctl_GcColorCombo
    Friend WithEvents Label5 As Label
    Friend WithEvents chkGokeiOn3 As Ctl_ColorCheck
    Friend WithEvents cboSyukei4 As Ctl_GcColorCombo
    Friend WithEvents lblSyukei4 As Label
    Friend WithEvents chkCodeOn4 As Ctl_ColorCheck
    Friend WithEvents Label11 As Label
    Friend WithEvents cboJigyou As Ctl_GcColorCombo
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    Friend WithEvents DropDownButton1 As GrapeCity.Win.Editors.DropDownButton

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '________________________________
        ' 変数初期化
        Dim MG_ErrMsg As String = ""      ' エラーメッセージ
        ' Reused as the read buffer for every ini key below, so each read overwrites the previous
        ' value.
        Dim MP_ReadBuf As String = ""

        ' On any exception, or on a message left by InitControl, the Finally block shows it and
        ' sets DialogResult to Abort.
        Try
            ' フォームのタイトルを設定
            Me.Text = lblFrmTitle.Text

            ' メニュー用の子パネルは最初に消しておく
            pnl1.Visible = False
            ' Filling only takes effect once the z-order below is arranged, because WinForms docks
            ' the rearmost control first.
            pnl1.Dock = DockStyle.Fill

            'ココから下にイニシャル処理を記述する =================================== 

            '印刷項目のコンボへの参照を配列で保持 1-4
            m_ctlCboSyukei(0) = cboSyukei1
            m_ctlCboSyukei(1) = cboSyukei2
            m_ctlCboSyukei(2) = cboSyukei3
            m_ctlCboSyukei(3) = cboSyukei4

            'コード表示のチェックボックスへの参照を配列で保持 1-4
            m_ctlChkCodeOn(0) = chkCodeOn1
            m_ctlChkCodeOn(1) = chkCodeOn2
            m_ctlChkCodeOn(2) = chkCodeOn3
            m_ctlChkCodeOn(3) = chkCodeOn4

            '合計表示のチェックボックスへの参照を配列で保持 1-3
            m_ctlChkGokeiOn(0) = chkGokeiOn1
            m_ctlChkGokeiOn(1) = chkGokeiOn2
            m_ctlChkGokeiOn(2) = chkGokeiOn3


            '第1列〜第4列ソート順のコンボへの参照を配列で保持 1-4
            m_ctlCboSortItem(0) = cboSortItem1
            m_ctlCboSortItem(1) = cboSortItem2
            m_ctlCboSortItem(2) = cboSortItem3
            m_ctlCboSortItem(3) = cboSortItem4

            '第1列〜第4列昇順降順のコンボへの参照を配列で保持 1-4
            m_ctlCboSortType(0) = cboSortType1
            m_ctlCboSortType(1) = cboSortType2
            m_ctlCboSortType(2) = cboSortType3
            m_ctlCboSortType(3) = cboSortType4


            ' フォームのウィンドウステータスを復元
            If (Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", MP_ReadBuf) = 0 And
                MP_ReadBuf <> "") Then


                ' The stored state is compared as the text of the enum's numeric value, since
                ' FormClosing wrote it with CStr. Maximized is restored as is, and a saved
                ' Minimized restores nothing. Any other state restores each of the four geometry
                ' keys independently, and only when that key reads back with a return of 0 and is
                ' non-empty.
                If MP_ReadBuf = CStr(Windows.Forms.FormWindowState.Maximized) Then
                    '最大化
                    Me.WindowState = Windows.Forms.FormWindowState.Maximized
                ElseIf MP_ReadBuf <> CStr(Windows.Forms.FormWindowState.Minimized) Then
                    '通常ならば、位置とサイズを復元

                    '幅
                    If (Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", MP_ReadBuf) = 0 And
                        MP_ReadBuf <> "") Then
                        ' CInt throws on non-numeric text, which ends the constructor's setup
                        ' through the Catch block.
                        Me.Width = CInt(MP_ReadBuf)
                    End If

                    '高さ
                    If (Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", MP_ReadBuf) = 0 And
                        MP_ReadBuf <> "") Then
                        Me.Height = CInt(MP_ReadBuf)
                    End If

                    '上の位置（外側の上の座標）
                    If (Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", MP_ReadBuf) = 0 And
                        MP_ReadBuf <> "") Then
                        Me.Top = CInt(MP_ReadBuf)
                    End If

                    '左の位置（外側の左の座標）
                    If (Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", MP_ReadBuf) = 0 And
                        MP_ReadBuf <> "") Then
                        Me.Left = CInt(MP_ReadBuf)
                    End If
                End If
            End If

            'Excel出力ディレクトリの復元
            If (Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "DirNm", MP_ReadBuf) = 0) Then
                ' Unlike the geometry keys, an empty value here is still applied, which clears the
                ' text box.
                txtDirNm.Text = MP_ReadBuf.Trim()
            End If


            m_ExcelTemplateNm = "FkHb_ListFmt" & FK01.gstrPgID & "_" & FK01.gstrPgNm & ".xlsm"

            ' Each call moves the panel to the very back, so after the three calls pnlTitle is
            ' rearmost, then pnlFoot, then pnl1. The title and footer panels therefore dock before
            ' pnl1's Fill takes the remaining area.
            pnl1.SendToBack()      ' ※最後に最少化パネルを一番後ろに移す
            pnlFoot.SendToBack()   '　　最後にfooterパネルを一番後ろに移す
            pnlTitle.SendToBack()


            ' The shared condition is reset before InitControl sets the control defaults. Load may
            ' later overwrite both from a saved condition.
            MDL_LU42_Main.m_joken.Initialize()
            InitControl(MG_ErrMsg)

            '________________________________

        Catch ex As System.Exception
            ' Frame 0 is this method, so the message adds the declaring type and the method name
            ' after the exception text.
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)

            MG_ErrMsg = ex.Message + vbCrLf + vbCrLf +
                        sf.GetMethod().ReflectedType.ToString() + vbCrLf +
                        sf.GetMethod().Name
        Finally
            If MG_ErrMsg <> "" Then
                MessageBox.Show(MG_ErrMsg, "合計集計表",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If

        End Try

    End Sub

    Private Sub FRM_LU42_001_Load(ByVal sender As System.Object,
                                   ByVal e As System.EventArgs) Handles Me.Load

        '________________________________
        ' 変数初期化
        Dim MG_ErrMsg As String = ""      ' エラーメッセージ


        Try
            '--------------------------------
            '稼働情報、画面を更新（直前のPG）
            Dim buf As IntPtr = Me.Handle
            ' Reading Me.Handle creates the window handle if it does not exist yet, so a valid
            ' handle is passed on. A negative return skips the rest of Load, and the Finally block
            ' shows the message and switches to InitErr mode.
            If (FK01.FK01_UpdateActivePG(FK01.gstrPgID, buf, MG_ErrMsg) < 0) Then
                Exit Try
            End If

            CtlDef.SetShortcuts(Me, GcShortcut1, _
                             {"txtJokenNm", "chkZeikomi", "cboZeiSyutuHou", "cboOyakoSyuyaku", "txtDirNm"}, True)

            '前回選択コンボインデックス
            Dim MP_ReadBuf As String = ""

            '稼働情報から条件№取得
            Call FK01.FK01_GetUnyoInfoOne("LU42", FK01.gstrInpMan, "ZenkaiSelectIndex", MP_ReadBuf, MG_ErrMsg, "", "", "")

            ' A blank value means no condition was saved and becomes 0. Non-numeric text makes
            ' CInt throw and lands in the Catch block.
            If MP_ReadBuf.Trim() = "" Then
                MDL_LU42_Main.m_jokenNo = 0
            Else
                MDL_LU42_Main.m_jokenNo = CInt(MP_ReadBuf.Trim())
            End If

            ' A non-zero number reloads that condition from the database and then applies it to
            ' the controls. Either step returning a negative value aborts Load with its message.
            If MDL_LU42_Main.m_jokenNo <> 0 Then
                '条件取得
                If MDL_LU42_001.ReadJoken_FromDB(MDL_LU42_Main.m_jokenNo, MG_ErrMsg) < 0 Then
                    Exit Try
                End If

                If MDL_LU42_Main.m_jokenNo <> 0 Then
                    If InitControl_FromJoken(MG_ErrMsg) < 0 Then
                        Exit Try
                    End If
                End If
            Else
                ' With no saved condition only Add is allowed, since there is no stored condition
                ' to update or delete.
                btnJokenAdd.Enabled = True
                btnJokenUpd.Enabled = False
                btnJokenDel.Enabled = False
            End If

            '--------------------------------
            '最初に画面を初期状態にする(コントロールの制御)
            SubChangeMode(MyMode.Init)


        Catch ex As System.Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)

            MG_ErrMsg = ex.Message + vbCrLf + vbCrLf +
                        sf.GetMethod().ReflectedType.ToString() + vbCrLf +
                        sf.GetMethod().Name
        Finally
            If MG_ErrMsg <> "" Then
                MessageBox.Show(MG_ErrMsg, "合計集計表",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                ' The error mode is set only when a message exists. The normal path already
                ' switched to Init inside the Try.
                SubChangeMode(MyMode.InitErr)
            End If

        End Try

    End Sub


    ''―――――――――――――――――――――――――――――――――――――――――――
    '' <メソッド>
    ''   Form_FormClosing：イベント                   <VB.net>
    '' <機能>
    ''　フォームの前処理   
    ''―――――――――――――――――――――――――――――――――――――――――――
    Private Sub FRM_M32_001_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '________________________________
        ' 変数初期化
        Dim MG_ErrMsg As String = ""    ' エラーメッセージ


        '--------------------------------
        '稼働情報、前回選択コンボを保存
        If (CInt(m_mode) = CInt(MyMode.Init)) Then
            '前回選択コンボ（pg_code）
            FK01.FK01_WriteUnyoInfo("LU42", FK01.gstrInpMan, "ZenkaiSelectIndex", CStr(MDL_LU42_Main.m_jokenNo), MG_ErrMsg, True, True, "", "", "")
        End If

        '________________________________
        '現在のWindowStateを保存する
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", CStr(Me.WindowState))

        '通常時の画面の幅と高さ
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", CStr(Me.Width))
        ' Width, height, top and left are saved even when the form is maximized. The constructor
        ' ignores them in that case and restores only the maximized state.
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", CStr(Me.Height))

        '通常時の画面の位置(外側の上下左右の座標)
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", CStr(Me.Top))
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", CStr(Me.Left))

        'Excel出力ディレクトリ
        Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "DirNm", txtDirNm.Text)

    End Sub


    ''―――――――――――――――――――――――――――――――――――――――――――
    '' <メソッド>
    ''   Form_KeyDown：ファンクションキー制御       <VB.net>
    '' <機能>
    ''　キーイベントのオーバーライド   
    ''―――――――――――――――――――――――――――――――――――――――――――
    Private Sub FRM_LU42_001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Keys are left to an open drop-down, and ignored while the form is disabled.
        If (CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl)) Then Exit Sub
        If (Not Me.Enabled) Then Exit Sub

        Select Case e.KeyCode
            ''―――――――――――――――――――――――――――――――――――――――
            'Enter
            ''―――――――――――――――――――――――――――――――――――――――
            Case Keys.Enter
                ' Enter moves focus explicitly only for the names listed. Other controls keep
                ' their default Enter behaviour.
                Select Case Me.ActiveControl.Name

                    'テキスト項目はそのままのキー動作
                    'Ctl_GcColorDateと印刷項目についてはズームボタン扱いにしてF9を動作させる
                    'チェックボックスでスペースキー以外（Enter）でチェックをONOFFしてしまうため

                    ''―――――――――――――――――――――――――――――――――――――――
                    'テキスト項目、チェック項目、スペースキー以外
                    ''―――――――――――――――――――――――――――――――――――――――
                    Case "txtJokenNm"
                        e.Handled = True
                        Me.ActiveControl = cboSyosiki

                    ''―――――――――――――――――――――――――――――――――――――――
                    '関連項目（税転嫁、親子集約、出力ディレクトリ）
                    ''―――――――――――――――――――――――――――――――――――――――
                    Case "chkZeikomi"
                        ' Enter skips the tax method combo when tax-inclusive is off, and skips
                        ' the parent/child combo when it is read-only. For example, with the box
                        ' unchecked and cboOyakoSyuyaku read-only, focus goes straight to
                        ' lstOutputItem.
                        If chkZeikomi.Checked = True Then
                            e.Handled = True
                            Me.ActiveControl = cboZeiSyutuHou
                        Else
                            If cboOyakoSyuyaku.ReadOnly = False Then
                                e.Handled = True
                                Me.ActiveControl = cboOyakoSyuyaku
                            Else
                                e.Handled = True
                                Me.ActiveControl = lstOutputItem
                            End If
                        End If

                    Case "cboZeiSyutuHou"
                        If cboOyakoSyuyaku.ReadOnly = False Then
                            e.Handled = True
                            Me.ActiveControl = cboOyakoSyuyaku
                        Else
                            e.Handled = True
                            Me.ActiveControl = lstOutputItem
                        End If
                    Case "cboOyakoSyuyaku"
                        e.Handled = True
                        Me.ActiveControl = lstOutputItem
                    Case "txtDirNm"
                        e.Handled = True
                        Me.ActiveControl = txtDenYmdFr
                    Case "lstOutputItem", "lstSelectItem"
                        e.Handled = True
                        ' In the two list boxes Enter moves on in tab order, wrapping at the end,
                        ' instead of being passed to the list.
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                End Select

            ''―――――――――――――――――――――――――――――――――――――――
            'Deleteキー
            ''―――――――――――――――――――――――――――――――――――――――
            Case Keys.Delete
                ' Delete resets the print-item and sort-item combos to their first entry, but only
                ' when that entry is visible.
                Select Case Me.ActiveControl.Name
                    Case "cboSyukei1"
                        If cboSyukei1.Items(0).Visible Then cboSyukei1.SelectedIndex = 0
                    Case "cboSyukei2"
                        If cboSyukei2.Items(0).Visible Then cboSyukei2.SelectedIndex = 0
                    Case "cboSyukei3"
                        If cboSyukei3.Items(0).Visible Then cboSyukei3.SelectedIndex = 0
                    Case "cboSyukei4"
                        If cboSyukei4.Items(0).Visible Then cboSyukei4.SelectedIndex = 0
                    Case "cboSortItem1"
                        If cboSortItem1.Items(0).Visible Then cboSortItem1.SelectedIndex = 0
                    Case "cboSortItem2"
                        If cboSortItem2.Items(0).Visible Then cboSortItem2.SelectedIndex = 0
                    Case "cboSortItem3"
                        If cboSortItem3.Items(0).Visible Then cboSortItem3.SelectedIndex = 0
                    Case "cboSortItem4"
                        If cboSortItem4.Items(0).Visible Then cboSortItem4.SelectedIndex = 0
                End Select

                If Me.ActiveControl Is cboSyukei1 AndAlso cboSyukei1.Items(0).Visible Then
                    cboSyukei1.SelectedIndex = 0
                End If
        End Select

    End Sub

    Private Sub btnSyosai_Click(sender As Object, e As EventArgs) Handles btnSyosai.Click
        Dim MG_ErrMsg As String = ""      ' エラーメッセージ
        Dim MyForm1 As FRM_LU42_002 = Nothing
        Dim resDLog As Windows.Forms.DialogResult

        Try
            '---------------------------------------------------
            '合計集計表　詳細画面
            MDL_LU42_Main.m_joken.TaisyoDen = CType(CInt(cboDenpyo.SelectedItem.Tag), MDL_LU42_001.enmDenpyo)
            MyForm1 = New FRM_LU42_002
            resDLog = MyForm1.ShowDialog(Me)
            ' Only an OK result continues to SubF10Syori; any other result just closes the dialog.
            If (resDLog <> DialogResult.OK) Then
                Exit Try
            End If

            SubF10Syori()

        Catch ex As System.Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)

            MG_ErrMsg = ex.Message + vbCrLf + vbCrLf +
                        sf.GetMethod().ReflectedType.ToString() + vbCrLf +
                        sf.GetMethod().Name
        Finally
            If MG_ErrMsg <> "" Then

                MessageBox.Show(MG_ErrMsg, "合計集計表",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            ' The dialog is disposed in Finally, so it is released on success, on cancel and on
            ' error.
            If MyForm1 IsNot Nothing Then
                MyForm1.Dispose()
                MyForm1 = Nothing
            End If
        End Try

    End Sub


#Region "画面制御"

    ''' <summary>
    ''' Returns 0 after every default is set and -255 otherwise. Errors are shown here in a message
    ''' box rather than passed back, so PO_ErrMsg is left empty on either result.
    ''' </summary>
    Private Function InitControl(ByRef PO_ErrMsg As String) As Integer

        '________________________________
        '戻り値     = 0 :正常
        '           =-255 :エラー(メッセージを表示)
        '
        '   機能 :入力処理用コントロールの初期化（txtは""、num項目は０にする）
        '   備考 :
        '________________________________

        '________________________________
        '変数宣言


        Dim MG_ErrMsg As String = "" 'エラーメッセージ格納

        ' Stays -255 unless the Try block reaches Return 0, so both Exit Try and an exception
        ' return the error code.
        Dim MP_Num As Integer = -255
        Dim MP_idx As Integer

        '________________________________

        Try
            PO_ErrMsg = ""


            '--------------------------------
            '初期化

            '--------------------------------
            txtJokenNm.Text = ""

            With cboSyosiki
                .Items.Clear()
                ' The enum values are stored as item tags, and later code recovers them from the
                ' tag, as btnSyosai_Click does for cboDenpyo.
                .AddList("合計集計表形式", DirectCast(MDL_LU42_001.enmSyosiki.Gokei, Object))
                .AddList("クロス集計表形式", DirectCast(MDL_LU42_001.enmSyosiki.Cross, Object))
            End With

            With cboDenpyo
                .Items.Clear()
                .AddList("売上", DirectCast(MDL_LU42_001.enmDenpyo.Uri, Object))
                .AddList("仕入", DirectCast(MDL_LU42_001.enmDenpyo.Sir, Object))
            End With

            '印刷項目
            chkCodeOn1.Checked = False
            chkCodeOn2.Checked = False
            chkCodeOn3.Checked = False
            chkCodeOn4.Checked = False
            chkGokeiOn1.Checked = False
            chkGokeiOn2.Checked = False
            chkGokeiOn3.Checked = False

            '特殊設定
            chkKaiSheet.Checked = False
            chkZeikomi.Checked = False
            With cboZeiSyutuHou
                .Items.Clear()
                ' The tags are 1 for the first item and 0 for the second, but the setting below is
                ' used as a list index, not as a tag. For example, a setting of 0 selects the
                ' first item, whose tag is 1.
                .AddList("調整税出力", 1)
                .AddList("一括税出力", 0)
                .SelectedIndex = FK01.gunyZEI_SANSYUTU
            End With
            cboOyakoSyuyaku.SelectedIndex = 0

            'ソート項目
            If SetCboSortItem(MG_ErrMsg) < 0 Then
                ' When the sort-item combos cannot be filled, the sort-type combos and every later
                ' default are skipped.
                Exit Try
            End If

            ' Every sort column has the ascending/descending pair and starts at ascending, with
            ' the tags "ASC" and "DESC" as the values.
            For MP_idx = 0 To 3
                With m_ctlCboSortType(MP_idx)
                    .Items.Clear()
                    .AddList("昇順", "ASC")
                    .AddList("降順", "DESC")
                    .SelectedIndex = 0
                End With
            Next
            '--------------------------------

            '対象期間
            txtDenYmdFr.Text = Now.ToString("yyyyMM", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "01"
            txtDenYmdTo.Text = Com06_99toDD(txtDenYmdFr.Text.Substring(0, 6) & "99")

            '仕訳データ_事業
            Call FK04_SetCombo_Jigyou(True, MG_ErrMsg, cboJigyou)

            ' Any message left by filling the business combo is discarded here, so it is not shown
            ' by the Finally block.
            MG_ErrMsg = ""
            '事業設定(1:ログイン事業を設定 2:先頭 3:全設定されている事業をすべて)
            If FK01.gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                ' When the configured initial business is the login one, the operator's business
                ' code is looked up. Otherwise an empty code is passed.
                Call FK04_GetComboSelectIndex(CObj(cboJigyou), FK01.gstrInpJigyou, True, -1, 0)
            Else
                Call FK04_GetComboSelectIndex(CObj(cboJigyou), "", True, -1, 0)
            End If

            txtTokskCdFr.Text = ""
            lblTokskRmFr.Text = ""
            txtTokskCdTo.Text = ""
            lblTokskRmTo.Text = ""

            txtHinCdFr.Text = ""
            lblHinRmFr.Text = ""
            txtHinCdTo.Text = ""
            lblHinRmTo.Text = ""


            ' This replaces the empty name set at the start of the method.
            txtJokenNm.Text = "合計集計表"
            cboSyosiki.SelectedIndex = 0
            ' Applied to panel1's child controls after all defaults are set.
            Call InitChildCtrlAllowDrop({panel1})

            '________________________________
            Return 0


        Catch ex As System.Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)

            MG_ErrMsg = ex.Message + vbCrLf + vbCrLf +
                        sf.GetMethod().ReflectedType.ToString() + vbCrLf +
                        sf.GetMethod().Name

        Finally

            If MG_ErrMsg <> "" Then

                MessageBox.Show(MG_ErrMsg, "合計集計表",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

        ' Reached only after Exit Try or an exception.
        Return MP_Num

    End Function

#End Region

End Class

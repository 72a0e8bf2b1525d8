' Sets up and tears down a master-maintenance form that switches between a spreadsheet list panel
' and a single-record panel, and handles its form-level keys. The constructor lays out the panels,
' reads permissions, defines the Spread grid, creates the data classes that share FK01.gcnnMain,
' fills the combos and sets default search filters. Load restores the window's size and position
' from an INI file and then opens either the record panel, when a third launch parameter is
' present, or the panel saved in the INI file. FormClosing asks for confirmation, then writes the
' current panel and window size and position under the same INI keys that Load reads. m_curTaisyo,
' m_curRow and m_curCol are shared with the rest of the class to decide where focus goes back.
' Exceptions are turned into a message that holds the exception text plus the class and method
' name, and the message is shown in Finally.
Imports System.Diagnostics.StackTrace
Imports System.Reflection.MethodBase
Imports GrapeCity.Win.Editors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Partial Public Class FRM_M52_001
    Inherits FRM_COM01_001

#Region "クラス変数"
    ''' <summary>
    ''' Starts False, and no member in this file changes it.
    ''' </summary>
    Private m_SpdMouseDownFlg As Boolean = False         '一覧にマウスが押されているフラグ（スクロールバーのホイールも含む）

#End Region

#Region "デザイナーより"

#End Region

#Region "イベント処理"

    Public Sub New()
        'ﾌｫｰﾑ設計印刷用に以下を追記
        MyBase.New()

        '0.2 --------- コントロールの設定（フォーム初期表示内容） ===>
        ' フォームの初期表示用のイベントハンドラをコールします。
        InitializeComponent()

        ' Holds error text for the Finally block. It is also passed to the combo setup helpers. A
        ' non-empty value shows a message box and sets DialogResult to Abort, so the caller can
        ' tell that construction failed.
        Dim strMsg As String = ""

        Try
            '　タイトル設定
            Me.Text = lblFrmTitle.Text

            '説明文
            lblSetumei.Text = ""

            'フォーカス処理用（Spread内の処理）
            m_curEditor = Nothing

            'パネル
            pnl1.Visible = False
            ' Both content panels start hidden. Load makes one of them visible through
            ' ShowItiranPanel or ShowKobetuPanel.
            pnlKobetu.Visible = False

            '画面の機能に対する権限を調べる
            m_kengenHyj = FK01_Kengen_CanSyokai(-1)
            ' Each permission check is called with the argument -1.
            m_kengenAdd = FK01_Kengen_CanAdd(-1)
            m_kengenEdt = FK01_Kengen_CanEdit(-1)
            m_kengenDel = FK01_Kengen_CanDelete(-1)

            'パネル配置設定（Create順を 後 -> 前）
            pnlKobetu.SendToBack()
            ' Each SendToBack puts the panel at the back of the z-order, and WinForms docks
            ' back-most controls first. pnlTitle, sent last, therefore takes the outer edge and
            ' pnlKobetu, sent first, is docked innermost.
            pnl1.SendToBack()
            pnlSetumei.SendToBack()
            pnlFoot.SendToBack()
            pnlTitle.SendToBack()

            '個別パネル作成（Dock設定）
            Me.pnlItiran.Dock = DockStyle.Fill

            'Spread作成（Dock設定）
            Me.spdMaster.Dock = DockStyle.Fill

            'スプレッドの定義（列数、タイトル、列幅）
            If SetSpdDefine() <> 0 Then
                ' A non-zero result ends the constructor at this point, so the data classes,
                ' combos and labels below are never set up. strMsg is still empty, so no message
                ' is shown and DialogResult is not set to Abort.
                Exit Sub
            End If

            'クラス変数インスタンス化
            m_clsHin = New CLS_M52_Hin(FK01.gcnnMain)
            m_clsKazei = New CLS_M01_Kazei(FK01.gcnnMain)
            m_clsSouko = New CLS_M50_Souko(FK01.gcnnMain)
            m_clsHinBnr = New CLS_M51_HinBnr(FK01.gcnnMain)

            'VOインスタンス化
            m_hinData = New List(Of CLS_M52_Hin.gtypHin)

            '選択リスト作成
            MakeSentakuList()

            '画面別名称設定
            Me.lblKikakuTitle.Text = FK01.gstrKIKAKU_TITLE
            ' Column header cell (0, 5) gets the same configurable caption as lblKikakuTitle.
            Me.spdMaster.ActiveSheet.ColumnHeader.Cells(0, 5).Text = FK01.gstrKIKAKU_TITLE

            '一覧項目の非表示
            cboItiranCombo.Visible = False
            ' These list editor controls start hidden. They are also listed among the shortcut
            ' controls in Load.
            cboItiranTaniNm.Visible = False
            txtItiranMstCd.Visible = False
            txtItiranNum.Visible = False
            txtItiranCd.Visible = False
            txtItiranStr.Visible = False
            txtItiranDate.Visible = False
            txtItiranKm.Visible = False
            txtItiranBugyoKmk.Visible = False
            txtItiranBugyoHjo.Visible = False
            txtItiranYayoiHjo.Visible = False
            txtItiranDaijinKmk.Visible = False
            txtItiranDaijinHjo.Visible = False

            '入力制限（文字数）
            Me.txtNm1.MaxLength = 40
            ' Maximum input lengths, in characters, for the record panel's text fields.
            Me.txtNm2.MaxLength = 20
            Me.txtRm.MaxLength = 20
            Me.txtKm.MaxLength = 40
            Me.txtTaniNm.MaxLength = 4
            Me.txtBikou.MaxLength = 100
            Me.txtBikou2.MaxLength = 100
            Me.txtBikou3.MaxLength = 100
            Me.txtYayoiKariKmk.MaxLength = 24
            Me.txtYayoiKariHjo.MaxLength = 24
            Me.txtBugyoKariKmk.MaxLength = 4
            Me.txtBugyoKariHjo.MaxLength = 4
            Me.txtDaijinKariKmk.MaxLength = 4
            Me.txtDaijinKariHjo.MaxLength = 4

            '区分項目コンボセット
            FK04_SetCombo_Jigyou(True, strMsg, Me.cboItiranJigyou, Me.cboJigyou)
            ' A single call fills the list unit combo and the three unit combos on the record
            ' panel.
            FK04_SetCombo_Tani(True, strMsg, Me.cboItiranTaniNm, Me.cboTaniNm, Me.cboJurTaniNm, Me.cboCaseTaniNm)

            Call SetComboItem(m_listKngHsuFl, Me.cboKngHsuFl)
            Call SetComboItem(m_listKakerituYouhi, Me.cboKakerituYouhi)
            Call SetComboItem(m_listZaikoYouhi, Me.cboZaikoYouhi)
            Call SetComboItem(m_listTanaHou, Me.cboTanaHou)
            Call SetComboItem(m_listGenkaHou, Me.cboGenkaHou)
            Call SetComboItem(m_listTankaFl, Me.cboTankaFl)
            Call SetComboItem(m_listKazeiUri, Me.cboKazeiUricd)
            Call SetComboItem(m_listKazeiSir, Me.cboKazeiSircd)

            '個別　ボディパネル
            pnlKobetuBody.Dock = DockStyle.Fill

            '個別の検索コントロール･ヒント（一覧テキスト検索）の設定
            txtItiranCd.MaxLength = txtCd.MaxLength
            ' The list's code editor copies the length, IME mode and format of txtCd, so codes
            ' entered in the list follow the same rules as on the record panel.
            txtItiranCd.ImeMode = txtCd.ImeMode
            txtItiranCd.Format = txtCd.Format

            ' The group's height is captured before btnJokenSyosai_Click below is called to hide
            ' the detail conditions.
            m_grpSyosaiHeight = grpJokenSyosai.Height

            '品番BNRラベルセット
            lblItiranHinBnr1.Text = FK01.gstrHIN_BNR1
            lblItiranHinBnr2.Text = FK01.gstrHIN_BNR2
            lblItiranHinBnr3.Text = FK01.gstrHIN_BNR3
            lblItiranHinBnr4.Text = FK01.gstrHIN_BNR4
            lblItiranHinBnr5.Text = FK01.gstrHIN_BNR5
            lblItiranHinBnr6.Text = FK01.gstrHIN_BNR6

            '条件詳細非表示セット
            btnJokenSyosai_Click(Nothing, Nothing)

            ' Clears all the search code boxes.
            txtFindHinBnrCd1.Text = ""
            txtFindHinBnrCd2.Text = ""
            txtFindHinBnrCd3.Text = ""
            txtFindHinBnrCd4.Text = ""
            txtFindHinBnrCd5.Text = ""
            txtFindHinBnrCd6.Text = ""
            txtFindSirskCd.Text = ""
            txtFindSoukoCd.Text = ""
            ' Both boxes of each paired filter start checked, so by default neither side of a pair
            ' is excluded.
            chkFindZaikoYou.Checked = True
            chkFindZaikoHi.Checked = True
            chkFindKoseiIppan.Checked = True
            chkFindKoseiKansei.Checked = True
            chkFindSiyoOn.Checked = True
            chkFindSiyoOff.Checked = True
            chkFindLotFl_Lot.Checked = True
            chkFindLotFl_Normal.Checked = True

            lblHinKbn1.Text = FK01.gstrHIN_KBN1
            lblHinKbn2.Text = FK01.gstrHIN_KBN2
            lblHinKbn3.Text = FK01.gstrHIN_KBN3
            lblHinKbn4.Text = FK01.gstrHIN_KBN4
            lblHinKbn5.Text = FK01.gstrHIN_KBN5

            ' A blank configured name, including one made only of spaces, falls back to the fixed
            ' caption.
            If Trim(lblHinKbn1.Text) = "" Then lblHinKbn1.Text = "名称未設定"
            If Trim(lblHinKbn2.Text) = "" Then lblHinKbn2.Text = "名称未設定"
            If Trim(lblHinKbn3.Text) = "" Then lblHinKbn3.Text = "名称未設定"
            If Trim(lblHinKbn4.Text) = "" Then lblHinKbn4.Text = "名称未設定"
            If Trim(lblHinKbn5.Text) = "" Then lblHinKbn5.Text = "名称未設定"

            'Maxketa_1..5 、Minketa_1..5 に桁数がセットされている状態
            SetMaxMinValueKeta()

            '一覧用の事業所コンボボックスの初期選択をセット
            If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                ' This runs only when the initial-office setting is LoginJigyou; otherwise the
                ' list's office combo keeps its default selection.
                FK04_GetComboSelectIndex(cboItiranJigyou, "", True, 0, 0)
            End If

        Catch ex As Exception
            ' Frame 0 of a trace created here is the current method, so the message names this
            ' class and its constructor.
            Dim trace As New StackTrace()
            Dim sf As StackFrame = trace.GetFrame(0)
            'Typeクラスのインスタンス取得
            strMsg = ex.Message() & vbNewLine & vbNewLine _
                & sf.GetMethod().ReflectedType.ToString() & vbNewLine _
                & sf.GetMethod().Name

        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Abort signals to the code that created the form that initialization failed.
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_M52_001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strMsg As String = ""
        Dim strSyokiGamen As String = ""

        Try
            '２－２．アクティブなプログラムを更新
            If FK01_UpdateActivePG(FK01.gstrPgID, Me.Handle, strMsg) < 0 Then
                Exit Sub
            End If

            'ショートカットキー設定
            Call SetShortcuts(Me, GcShortcut1, New String() {"txtItiranCd", "txtItiranDate", "txtItiranKm", "txtItiranMstCd", "txtItiranNum", _
                              "txtItiranStr", "cboItiranCombo", "cboItiranTaniNm", "txtCd", "txtHsirTnkKomi", "txtHsirCaseTnkKomi", _
                              "txtSoukoCd", "txtItiranBugyoKmk", "txtItiranBugyoHjo", "txtItiranYayoiHjo", "txtItiranDaijinKmk", "txtItiranDaijinHjo"}, True)

            'ウィンドウパラメータ復帰処理
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "WindowState", strSyokiGamen) = 0 _
                And strSyokiGamen <> "" Then
                ' The INI file stores the numeric WindowState written by FormClosing, for example
                ' "2" for Maximized. For "2" only the state is restored. For "1" (Minimized)
                ' nothing is restored. For any other value, such as "0" (Normal), the saved width,
                ' height, top and left are applied.
                If strSyokiGamen = CStr(FormWindowState.Maximized) Then
                    WindowState = FormWindowState.Maximized
                ElseIf strSyokiGamen <> CStr(FormWindowState.Minimized) Then
                    'ウィンドウサイズも復元
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", strSyokiGamen) = 0 _
                        And strSyokiGamen <> "" Then
                        ' CInt throws on a non-numeric INI value, and the exception is reported
                        ' through the Catch block.
                        Me.Width = CInt(strSyokiGamen)
                    End If
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", strSyokiGamen) = 0 _
                        And strSyokiGamen <> "" Then
                        Me.Height = CInt(strSyokiGamen)
                    End If

                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenTop", strSyokiGamen) = 0 _
                        And strSyokiGamen <> "" Then
                        Me.Top = CInt(strSyokiGamen)
                    End If
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", strSyokiGamen) = 0 _
                        And strSyokiGamen <> "" Then
                        Me.Left = CInt(strSyokiGamen)
                    End If
                End If
            End If

            '初期表示処理

            If gstrAddParam.Length > 2 Then
                ' A third launch parameter overrides the saved panel and is passed to
                ' ShowKobetuPanel as the record to open.
                If ShowKobetuPanel(gstrAddParam(2)) < 0 Then
                    Exit Sub
                End If
            Else
                '初期画面パラメータ復帰処理
                If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "SyokiGamen", strSyokiGamen) = 0 _
                    And strSyokiGamen <> "" Then
                    ' The panel value saved by FormClosing is compared as a string with the list
                    ' value.
                    If strSyokiGamen = CStr(enmTaisyo.Itiran) Then
                        If ShowItiranPanel() < 0 Then
                            Exit Sub
                        End If
                    Else
                        ' Any saved value other than the list opens the record panel with no code.
                        Call ShowKobetuPanel("")
                    End If
                Else
                    ' With no saved panel, the form opens the record panel with no code.
                    Call ShowKobetuPanel("")
                End If
            End If

        Catch ex As Exception
            Dim trace As New StackTrace()
            Dim sf As StackFrame = trace.GetFrame(0)
            'Typeクラスのインスタンス取得
            strMsg = ex.Message() & vbNewLine & vbNewLine _
                & sf.GetMethod().ReflectedType.ToString() & vbNewLine _
                & sf.GetMethod().Name

        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Confirmation is asked only while btnF5 is enabled. When it is disabled, closing goes
    ''' straight to saving the settings.
    ''' </summary>
    Private Sub FRM_M52_001_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If btnF5.Enabled Then
            If MessageBox.Show("終了してよろしいですか？", "商品登録", MessageBoxButtons.YesNo _
                                , MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                e.Cancel = True
                ' If the user answers No, the close is cancelled and focus returns to the list
                ' editor or to txtNm1. In the list, a negative m_curRow (no current row) puts the
                ' editor on cell (0, 3).
                Select Case m_curTaisyo
                    Case enmTaisyo.Itiran
                        If m_curRow < 0 Then
                            ShowEditor(0, 3)
                        Else
                            ShowEditor(m_curRow, m_curCol)
                        End If
                    Case enmTaisyo.Kobetu
                        Me.ActiveControl = Me.txtNm1
                End Select
                Exit Sub
            End If
        End If

        'ウィンドウパラメータ保存処理
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "SyokiGamen", m_curTaisyo)
        ' These values are written under the same keys that Load reads. A minimized state is saved
        ' as well, and Load then skips restoring the size and position.
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "WindowState", Me.WindowState)
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", Me.Width)
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", Me.Height)
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenTop", Me.Top)
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", Me.Left)
    End Sub

    Private Sub FRM_M52_001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Keys are left to an open dropdown so that Enter and F1 do not act while a list is
        ' expanded.
        If GetCustomControlIsDroppedDown(Me.ActiveControl) Then
            Exit Sub
        End If

        If Me.Enabled = False Then
            Exit Sub
        End If

        Select Case e.KeyCode
            Case Keys.Enter
                ' On the radio buttons, Enter moves to the next control. On txtZaikoTnkNuki, Enter
                ' moves on only when txtHgenCaseTnkNuki is visible; otherwise it wraps to txtNm1.
                ' txtZaikoCaseTnkNuki also wraps to txtNm1, but there e.Handled is left False.
                Select Case Me.ActiveControl.Name
                    Case "radSearchCd", "radSearchNm", "radSearchKm", "radSiyoOn", "radSiyoOff"
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        e.Handled = True
                    Case "txtZaikoTnkNuki"
                        e.Handled = True
                        If txtHgenCaseTnkNuki.Visible = True Then
                            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        Else
                            Me.ActiveControl = txtNm1
                        End If
                    Case "txtZaikoCaseTnkNuki"
                        Me.ActiveControl = txtNm1
                End Select
            Case Keys.F1
                ' F1 acts as the display button only in list mode and is ignored on the record
                ' panel.
                If m_curTaisyo = enmTaisyo.Itiran Then
                    e.Handled = True
                    btnHyoji_Click(Nothing, Nothing)
                End If
        End Select
    End Sub

#End Region

End Class

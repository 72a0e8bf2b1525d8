' Sets up and runs the form titled "仕入先登録" (supplier registration), which switches between a list
' panel and a detail panel. The constructor caches permission flags and the active
' accounting-software choice, lays out the panels and spread, fills combo boxes, sets input limits
' and search defaults, and reads a default classification code. Load registers the program as
' active, binds shortcuts, restores the saved window geometry from the INI file, and then opens
' either a detail record passed in gstrAddParam or the screen last used. FormClosing asks for
' confirmation, and when the close goes ahead it writes the current screen and geometry back to
' the same INI keys that Load reads. KeyDown adds the Enter and F1 behaviour.
Imports GrapeCity.Win.Editors

Partial Public Class FRM_M42_001
    Inherits FRM_COM01_001

    Private m_SpdMouseDownFlg As Boolean = False

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Dim intRtn As Integer
        ' strErrMsg is also passed to the FK04 combo setters and GetSirskBnr, so any message they
        ' leave in it is shown by the Finally block, which then sets DialogResult to Abort.
        Dim strErrMsg As String = ""

        Try
            ' The window caption is taken from the title label, so the two always match.
            Me.Text = Me.lblFrmTitle.Text

            lblSetumei.Text = ""

            m_curEditor = Nothing

            '権限
            m_kengenHyj = FK01_Kengen_CanSyokai(-1)
            m_kengenAdd = FK01_Kengen_CanAdd(-1)
            m_kengenEdt = FK01_Kengen_CanEdit(-1)
            m_kengenDel = FK01_Kengen_CanDelete(-1)

            '帳簿ソフトによる項目設定
            m_canUseYayoi = False
            m_canUseBugyo_i = False
            m_canUseDaijin = False
            Select Case gunyKAIKEI_SOFT
                Case FKDef.genmKaikeiSoft.Yayoi
                    m_canUseYayoi = True
                Case FKDef.genmKaikeiSoft.Bugyo_i
                    m_canUseBugyo_i = True
                Case FKDef.genmKaikeiSoft.Daijin
                    m_canUseDaijin = True
            End Select

            ' WinForms lays out docked controls starting from the back of the z-order, so the
            ' order of these calls decides which panel claims the outer edge; pnlTitle, sent to
            ' back last, is laid out first.
            pnlKobetu.SendToBack()
            pnl1.SendToBack()
            pnlSetumei.SendToBack()
            pnlFoot.SendToBack()
            pnlTitle.SendToBack()

            pnlItiran.Dock = DockStyle.Fill
            Me.spdMaster.Dock = DockStyle.Fill

            'スプレッド定義のセット
            intRtn = SetSpdDefine()
            ' On failure the rest of setup is skipped; Finally still runs, but with strErrMsg
            ' still empty no message is shown and DialogResult is left unchanged.
            If intRtn <> 0 Then
                Exit Sub
            End If

            ' Both data classes share the gcnnMain connection; m_sirskData starts as an empty
            ' list.
            m_clsSirsk = New CLS_M42_Sirsk(gcnnMain)
            m_clsSirskBnr = New CLS_M41_SirskBnr(gcnnMain)
            m_sirskData = New List(Of CLS_M42_Sirsk.gtypSirsk)

            'コンボボックスのセット（スプレッドの一覧の分を含む）
            Call MakeSentakuList()

            '一覧の背景色クリア（センタリングのため透明な項目を作る）
            Me.cboItiranCombo.Visible = False
            Me.cboItiranKeisyoNm.Visible = False
            Me.txtItiranMstCd.Visible = False
            Me.txtItiranNum.Visible = False
            Me.txtItiranCd.Visible = False
            Me.txtItiranStr.Visible = False
            Me.txtItiranDate.Visible = False
            Me.txtItiranKm.Visible = False
            Me.txtItiranYayoiHjo.Visible = False
            Me.txtItiranBugyoTorisk.Visible = False
            Me.txtItiranDaijinHjo.Visible = False

            Me.txtNm1.MaxLength = 100
            Me.txtNm2.MaxLength = 100
            Me.txtRm.MaxLength = 20
            Me.txtKm.MaxLength = 100
            Me.txtKeisyoNm.MaxLength = 4
            Me.txtPostNo.MaxLength = 8
            Me.txtAdr1.MaxLength = 100
            Me.txtAdr2.MaxLength = 100
            Me.txtTelno.MaxLength = 20
            Me.txtFaxno.MaxLength = 20
            Me.txtMail.MaxLength = 50
            Me.txtUrl.MaxLength = 50
            Me.txtBikou.MaxLength = 100
            Me.txtBikou2.MaxLength = 100
            Me.txtBikou3.MaxLength = 100
            Me.txtGotantou.MaxLength = 100
            Me.txtYayoiHjo.MaxLength = 24
            ' Each list editor gets the same limit as its detail-panel counterpart, so a value
            ' entered in the grid fits the same field.
            Me.txtItiranYayoiHjo.MaxLength = 24
            Me.txtBugyoTorisk.MaxLength = 13
            Me.txtItiranBugyoTorisk.MaxLength = 13
            Me.txtDaijinHjo.MaxLength = 4
            Me.txtItiranDaijinHjo.MaxLength = 4
            Me.txtFbBankCd.MaxLength = 4
            Me.txtFbBankNm.MaxLength = 30
            Me.txtFbBankkn.MaxLength = 15
            Me.txtFbSitenCd.MaxLength = 3
            Me.txtFbSitenNm.MaxLength = 30
            Me.txtFbSitenKn.MaxLength = 15
            Me.txtFbKozaNo.MaxLength = 7
            Me.txtFbKozaKn.MaxLength = 30

            ' 事業
            FK04.FK04_SetCombo_Jigyou(True, strErrMsg, Me.cboItiranJigyou, Me.cboJigyou)
            ' 敬称名
            FK04.FK04_SetCombo_Keisyo(True, strErrMsg, Me.cboItiranKeisyoNm, Me.cboKeisyoNm)

            'コンボで使う配列
            SetComboItem(m_listSirskSyubetu, cboSirskSyubetu)
            SetComboItem(m_listTaxProcFl, cboTaxProcFl)
            SetComboItem(m_listTaxHsuFl, cboTaxHsuFl)
            SetComboItem(m_listKngHsuFL, cboKngHsuFl)
            SetComboItem(m_listTkaSyurui, cboTkaSyurui)
            SetComboItem(m_listTesuuryoFl, cboTesuuryoFl)
            SetComboItem(m_listSiyoKbn, cboSiyoKbn)
            SetComboItem(m_listFbTakoFl, cboFbTakoFl)
            SetComboItem(m_listFbKozaSyu, cboFbKozaSyu)
            SetComboItem(m_listFbTesuryoFl, cboFbTesuryoFl)
            SetComboItem(m_listFbFuriHouFl, cboFbFuriHouFl)


            Me.pnlKobetuBody.Dock = DockStyle.Fill

            ' Copying MaxLength, ImeMode and Format from txtCd means a code typed in the list
            ' follows the same input rules as on the detail panel.
            With Me.txtItiranCd
                .MaxLength = Me.txtCd.MaxLength
                .ImeMode = Me.txtCd.ImeMode
                .Format = Me.txtCd.Format
            End With

            ' The group's height is captured before btnJokenSyosai_Click runs; the handler is
            ' called directly with Nothing for sender and e, so it must not depend on either
            ' argument.
            m_grpSyosaiHeight = Me.grpJokenSyosai.Height
            btnJokenSyosai_Click(Nothing, Nothing)

            '初期値設定
            Me.chkFindSimeSyu.Checked = True
            Me.chkFindSimeTuki.Checked = True
            Me.chkFindSimeTudo.Checked = True
            Me.chkFindTaxProcSoto.Checked = True
            Me.chkFindTaxProcUti.Checked = True
            Me.chkFindTaxProcIkkatu.Checked = True
            Me.chkFindTaxProcNasi.Checked = True
            Me.chkFindGakikokuUti.Checked = True
            Me.chkFindGakikokuSoto.Checked = True

            Me.txtFindSihskCd.Text = ""
            Me.txtFindSimebi.Text = ""
            Me.txtFindAdr.Text = ""
            Me.txtFindSirskBnrCd1.Text = ""
            Me.txtFindSirskBnrCd2.Text = ""
            Me.txtFindSirskBnrCd3.Text = ""
            Me.txtFindSirskBnrCd4.Text = ""
            Me.txtFindSirskBnrCd5.Text = ""
            Me.txtFindTikuCd.Text = ""

            'ラベル名＝各区分名称
            Me.lblSirskKbn1.Text = gstrSIRSK_KBN1
            Me.lblSirskKbn2.Text = gstrSIRSK_KBN2
            Me.lblSirskKbn3.Text = gstrSIRSK_KBN3
            Me.lblSirskKbn4.Text = gstrSIRSK_KBN4
            Me.lblSirskKbn5.Text = gstrSIRSK_KBN5

            '各ラベル名が設定されていない場合は仮表示する
            If Trim(Me.lblSirskKbn1.Text) = "" Then
                Me.lblSirskKbn1.Text = "名称未設定"
            End If

            If Trim(Me.lblSirskKbn2.Text) = "" Then
                Me.lblSirskKbn2.Text = "名称未設定"
            End If

            If Trim(Me.lblSirskKbn3.Text) = "" Then
                Me.lblSirskKbn3.Text = "名称未設定"
            End If

            If Trim(Me.lblSirskKbn4.Text) = "" Then
                Me.lblSirskKbn4.Text = "名称未設定"
            End If

            If Trim(Me.lblSirskKbn5.Text) = "" Then
                Me.lblSirskKbn5.Text = "名称未設定"
            End If

            'ログインユーザー事業コードをデフォルト表示
            If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                FK04_GetComboSelectIndex(Me.cboItiranJigyou, gstrInpJigyou, True, 0, 0)
            End If

            '既存の仕入先分類区分1のデータを取得する

            Dim LstBnr As New List(Of MstDef.gtypBnr)

            m_DefaultSirskBnrCd = ""
            ' A return of 0 takes the first entry's CD as the default, which requires the list to
            ' hold at least one item; a positive return keeps the default empty and setup
            ' continues; a negative return ends setup, and a message appears only if the call
            ' filled strErrMsg.
            intRtn = m_clsSirskBnr.GetSirskBnr("1", LstBnr, strErrMsg)
            If intRtn = 0 Then
                '既存の仕入の分類区分で設定されているか？
                m_DefaultSirskBnrCd = LstBnr(0).CD
            ElseIf intRtn < 0 Then
                Exit Sub
            End If

            '仕入先控えは詳細を選択した場合のみ有効にする
            Me.txtSousaiTokskCd.m_SeqSansyoGamen = True

            ' Only the field pair for the selected accounting software is shown; the other two
            ' pairs stay hidden.
            Me.lblYayoiHjo.Visible = m_canUseYayoi
            Me.txtYayoiHjo.Visible = m_canUseYayoi
            Me.lblBugyoTorisk.Visible = m_canUseBugyo_i
            Me.txtBugyoTorisk.Visible = m_canUseBugyo_i
            Me.lblDaijinHjo.Visible = m_canUseDaijin
            Me.txtDaijinHjo.Visible = m_canUseDaijin

            Me.lblSetumei.Dock = DockStyle.Fill

        Catch ex As Exception
            ' Frame 0 is this constructor itself, so the message names this form's type and "New"
            ' under the exception text.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & _
                st.GetMethod.ReflectedType.ToString & vbCrLf & st.GetMethod.Name

        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If

        End Try

    End Sub

    Private Sub FRM_M42_001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strMsg As String = ""
        Dim strBuf As String = ""

        Try
            Dim intRtn As Integer
            ' A negative result skips the rest of Load; Finally shows strMsg only if the call
            ' filled it.
            intRtn = FK01_UpdateActivePG(gstrPgID, Me.Handle, strMsg)
            If intRtn < 0 Then
                Exit Try
            End If

            Call SetShortcuts(Me, Me.GcShortcut1,
                              {Me.txtItiranDaijinHjo.Name,
                               Me.txtItiranBugyoTorisk.Name,
                               Me.txtItiranCd.Name,
                               Me.txtItiranDate.Name,
                               Me.txtItiranKm.Name,
                               Me.txtItiranKm.Name,
                               Me.txtItiranMstCd.Name,
                               Me.txtItiranNum.Name,
                               Me.txtItiranStr.Name,
                               Me.txtItiranYayoiHjo.Name,
                               Me.cboItiranCombo.Name,
                               Me.cboItiranKeisyoNm.Name,
                               Me.txtCd.Name,
                               Me.txtEigTntCd.Name,
                               Me.txtSihskCd.Name,
                               Me.txtKaisyuCdTudo.Name,
                               Me.txtKaisyuCd1.Name,
                               Me.txtKaisyuCd2.Name,
                               Me.txtKaisyuCd3.Name,
                               Me.txtTikuCd.Name}, True)

            ' FormClosing stores WindowState as CInt, so the string read back compares numerically
            ' with the enum: "2" matches Maximized. A saved Minimized state does nothing, so the
            ' form opens at its default size. Any other value restores width, height, top and
            ' left, and each is applied only if its own key reads successfully and is not empty.
            intRtn = Com05.Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "WindowState", strBuf)
            If intRtn = 0 And strBuf <> "" Then
                '前回と同じ大きさに戻す
                Select Case strBuf
                    Case Me.WindowState.Maximized
                        Me.WindowState = FormWindowState.Maximized
                    Case Me.WindowState.Minimized
                    Case Else
                        '基のサイズに戻す
                        intRtn = Com05.Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", strBuf)
                        If intRtn = 0 And strBuf <> "" Then
                            Me.Width = strBuf
                        End If
                        intRtn = Com05.Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", strBuf)
                        If intRtn = 0 And strBuf <> "" Then
                            Me.Height = strBuf
                        End If
                        intRtn = Com05.Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenTop", strBuf)
                        If intRtn = 0 And strBuf <> "" Then
                            Me.Top = strBuf
                        End If
                        intRtn = Com05.Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", strBuf)
                        If intRtn = 0 And strBuf <> "" Then
                            Me.Left = strBuf
                        End If
                End Select
            End If

            '引数が設定されていてかつ５行目にコード設定されている場合は詳細を表示
            If gstrAddParam.Length > 2 Then
                Dim strTorisk = gstrAddParam(2)


                intRtn = ShowKobetuPanel(strTorisk)
                If intRtn < 0 Then Exit Try

            Else
                ' SyokiGamen holds CInt(m_curTaisyo) from the last close; only the Itiran value
                ' reopens the list. Any other value, or a missing key, opens an empty detail panel
                ' for new input.
                intRtn = Com05.Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "SyokiGamen", strBuf)
                If intRtn = 0 And strBuf <> "" Then
                    '前回と同じ画面を開く
                    Select Case strBuf
                        Case enmTaisyo.Itiran
                            intRtn = ShowItiranPanel()
                            If intRtn < 0 Then Exit Try

                        Case Else
                            '詳細画面を表示する（新規入力）
                            Call ShowKobetuPanel("")

                    End Select
                Else
                    '詳細画面を表示する（新規入力）
                    Call ShowKobetuPanel("")
                End If
            End If

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf &
                    st.GetMethod.ReflectedType.ToString & vbCrLf & st.GetMethod.Name

        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Sub

    Private Sub FRM_M42_001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' AndAlso means no prompt appears while btnF5 is disabled, and the close then proceeds.
        ' Button2 makes "No" the default answer. Answering No cancels the close and puts focus
        ' back: the list returns to cell (0, 2) if no row is current, otherwise to the current
        ' cell, and the detail panel returns to txtNm1.
        If btnF5.Enabled AndAlso MessageBox.Show("終了してよろしいですか？", "仕入先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
            e.Cancel = True
            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    If m_curRow < 0 Then
                        Call ShowEditor(0, 2)
                    Else
                        Call ShowEditor(m_curRow, m_curCol)
                    End If
                Case enmTaisyo.Kobetu
                    Me.ActiveControl = Me.txtNm1
                Case Else
            End Select

        Else
            ' The values are saved on every close that is not cancelled. Width, height, top and
            ' left are written even when the form is maximized, but Load reads them back only for
            ' states other than Maximized and Minimized.
            Call Com05.Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "SyokiGamen", CInt(m_curTaisyo))
            '現在の画面の位置とサイズを保持
            Call Com05.Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "WindowState", CInt(Me.WindowState))
            Call Com05.Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", Me.Width)
            Call Com05.Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", Me.Height)
            Call Com05.Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenTop", Me.Top)
            Call Com05.Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", Me.Left)
        End If

    End Sub

    Private Sub FRM_M42_001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim actCtrlNm As String

        '画面内に一つもコントロールがない場合、以下の判定を行うとエラーになる
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) = True OrElse Me.Enabled = False Then
            Exit Sub
        End If

        Select Case e.KeyCode
            Case Keys.Enter
                actCtrlNm = Me.ActiveControl.Name

                ' Enter on txtTikuCd jumps to txtNm1 and is marked handled; on any other control
                ' Enter is left to the normal handling.
                If actCtrlNm = "txtTikuCd" Then
                    Me.ActiveControl = Me.txtNm1
                    e.Handled = True
                End If

            Case Keys.F1
                ' F1 works as the display button only while the list is shown; on other screens
                ' the key is not handled here.
                If m_curTaisyo = enmTaisyo.Itiran Then
                    e.Handled = True
                    btnHyoji_Click(Nothing, Nothing)
                End If

        End Select

    End Sub


End Class

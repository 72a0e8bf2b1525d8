' Sets up and runs the customer master entry form's lifecycle: the constructor reads permissions
' and the accounting-software setting, docks the panels, prepares the spread and data classes,
' fills combos and sets input limits and search defaults. Load then restores the saved window
' geometry and opens either the detail or the list panel, and FormClosing asks for confirmation
' before writing that same state back to the per-program ini file. The ini keys written at close
' are exactly the ones read at load. Errors in each method go into strErrMsg and are shown once in
' its Finally block.
Option Explicit On
Option Strict On

Imports GrapeCity.Win.Editors
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

#Region "モジュールレベル定数宣言"
#End Region

#Region "モジュールレベル変数宣言"


    Private m_SpdMouseDownFlg As Boolean = False                   'スプレッドのMouseDownで呼ばれたか否か判断
#End Region

#Region "退避データ"

#End Region


#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' Any step that fills strErrMsg or throws ends in the Finally block, which shows the message
    ''' and sets DialogResult to Abort so the caller can tell setup failed.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Shared by the combo setup calls, both permission lookups and the Catch block, so a
        ' message written by any of them is shown in Finally even though setup carries on past it.
        Dim strErrMsg As String = ""
        ' Reused for both the M35 and M36 permission counts; each call overwrites the previous
        ' value before it is tested.
        Dim cntKengen As Integer

        Try
            'ガイダンスをセット
            Me.Text = lblFrmTitle.Text
            lblSetumei.Text = ""

            'フォーカス制御用の現在の操作対象をクリア
            m_curEditor = Nothing

            'pnl1を非表示にする（デザイン時に邪魔にならず、カーソル移動に使えるように、デザイン時は表示にしておく）
            pnl1.Visible = False

            'パネルの縦横ピッタリサイズを確保するために、初期パネルは個別画面に
            _detailPanel.Visible = False

            'アクセス権限
            m_kengenHyj = FK01_Kengen_CanSyokai(-1)
            m_kengenAdd = FK01_Kengen_CanAdd(-1)
            m_kengenEdt = FK01_Kengen_CanEdit(-1)
            m_kengenDel = FK01_Kengen_CanDelete(-1)


            'ユーザー設定
            m_canUseYayoi = False
            m_canUseBugyo_i = False
            m_canUseDaijin = False
            ' At most one of the three flags becomes True; any other setting value leaves all
            ' three False, which later hides every accounting-software field.
            If FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi Then
                m_canUseYayoi = True
            ElseIf FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Bugyo_i Then
                m_canUseBugyo_i = True
            ElseIf FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Daijin Then
                m_canUseDaijin = True
            End If

            ' ***コントロール配置***
            'パネルをドック
            _detailPanel.SendToBack()                                   '個別
            ' Each SendToBack moves a panel to the back of the z-order, and WinForms docks from
            ' the back forward, so pnlTitle (sent last) claims its edge first and _detailPanel,
            ' left frontmost, gets the space that remains.
            pnl1.SendToBack()                                           '一覧
            pnlSetumei.SendToBack()                                     '説明表示
            pnlFoot.SendToBack()                                        'フッダー
            pnlTitle.SendToBack()                                       'タイトル

            '一覧表示部ピッタリサイズ
            pnlItiran.Dock = DockStyle.Fill
            spdMaster.Dock = DockStyle.Fill                             '一覧（ドックを利かせれば行ける）

            ' ***スプレッドを初期化***
            If SetSpdDefine() <> 0 Then Exit Try

            ' ***クラス使用準備***
            MDL_M32_Main.m_clsToksk = New CLS_M32_Toksk(FK01.gcnnMain)
            ' All three data classes share the main connection and are stored as module fields so
            ' other code of the form reaches the same instances.
            MDL_M32_Main.m_clsTokskBnr = New CLS_M31_TokskBnr(FK01.gcnnMain)
            MDL_M32_Main.m_clsKaisyu = New CLS_M23_Kaisyu(FK01.gcnnMain)

            '*****************************************************************************************
            '* 一覧表示関連（一覧表示に必要なレコードセットを保持する変数など）
            '*****************************************************************************************
            '一覧に表示されるデータが存在する
            m_tokskData = New List(Of CLS_M32_Toksk.gtypToksk)


            '*****************************************************************************************
            '* 共通部品セットアップ
            '*****************************************************************************************
            'コンボボックスに使用しているリストを作成
            MakeSentakuList()

            '一覧のコントロールは非表示で始める
            cboItiranCombo.Visible = False
            ' The in-place spread editors all start hidden so none shows over the grid until a
            ' cell is being edited.
            cboItiranKeisyoNm.Visible = False
            cboItiranNyukinGrpKbn.Visible = False
            txtItiranMstCd.Visible = False
            txtItiranNum.Visible = False
            txtItiranCd.Visible = False
            txtItiranStr.Visible = False
            txtItiranDate.Visible = False

            txtItiranKm.Visible = False
            txtItiranYayoiHjo.Visible = False
            txtItiranBugyoTorisk.Visible = False
            txtItiranDaijinHjo.Visible = False

            '桁数制限
            txtNm1.MaxLength = 100
            txtNm2.MaxLength = 100
            txtRm.MaxLength = 20
            _kanaNameText.MaxLength = 100
            txtKeisyoNm.MaxLength = 4
            txtPostNo.MaxLength = 8
            txtAdr1.MaxLength = 100
            txtAdr2.MaxLength = 100
            txtTelno.MaxLength = 20
            _faxText.MaxLength = 20
            txtMail.MaxLength = 50
            txtUrl.MaxLength = 50
            txtBikou.MaxLength = 100
            txtBikou2.MaxLength = 100
            txtBikou3.MaxLength = 100
            txtGotantou.MaxLength = 100
            cboNyukinGrpKbn.MaxLength = 10
            txtIraininNm.MaxLength = 48
            txtJidoBankCd.MaxLength = 4
            txtJidoBankNm.MaxLength = 15
            txtJidoSitenCd.MaxLength = 3
            txtJidoSitenNm.MaxLength = 15
            txtJidoKozaNo.MaxLength = 7
            txtJidoMeigi.MaxLength = 30
            YayoiSubsidiaryText.MaxLength = 24
            ' Each detail field and its list-editor twin get the same limit, for example 24 for
            ' both Yayoi fields, so a value entered in one always fits the other.
            txtItiranYayoiHjo.MaxLength = 24
            txtBugyoTorisk.MaxLength = 13
            txtItiranBugyoTorisk.MaxLength = 13
            TreasurySubsidiaryText.MaxLength = 4
            txtItiranDaijinHjo.MaxLength = 4
            'コンボボックスセットアップ
            FK04_SetCombo_Jigyou(True, strErrMsg, cboItiranJigyou)                        '事業コンボボックスを設定
            FK04_SetCombo_Jigyou(False, strErrMsg, _businessCombo)
            FK04_SetCombo_Keisyo(True, strErrMsg, cboItiranKeisyoNm, cboKeisyoNm)                                                        '敬称コンボボックスを設定（詳細と一覧）
            ' These combos are filled from the m_list* lists, so MakeSentakuList must have run
            ' first.
            SetComboItem(m_listTokskSyubetu, cboTokskSyubetu)
            SetComboItem(m_listTaxProcFl, cboTaxProcFl)
            SetComboItem(m_listTaxHsuFl, _taxRoundingCombo)
            SetComboItem(m_listKngHsuFl, _amountRoundingCombo)
            SetComboItem(m_listTkaSyurui, cboTkaSyurui)
            SetComboItem(m_listNhnPrnFl, _invoicePrintCombo)
            SetComboItem(m_listSokudenFl, cboSokudenFl)
            SetComboItem(m_listSekPrnFl, _sealPrintCombo)
            SetComboItem(m_listTesuuryoFl, cboTesuuryoFl)
            SetComboItem(m_listSiyoKbn, _usageTypeCombo)

            '個別画面の部品配置
            pnlKobetuBody.Dock = DockStyle.Fill                             '個別データ


            With txtItiranCd
                ' The list code editor copies length, IME mode and format from txtCd, so any
                ' change to txtCd's input rules also applies to codes edited in the list.
                .MaxLength = txtCd.MaxLength
                .ImeMode = txtCd.ImeMode
                .Format = txtCd.Format
            End With
            '「詳細条件の表示に必要な高さを控える」
            m_grpSyosaiHeight = grpJokenSyosai.Height
            btnJokenSyosai_Click(Nothing, Nothing)

            ' Every closing, tax and rounding search checkbox starts checked, and every text
            ' criterion below starts empty.
            chkFindSimeSyu.Checked = True
            chkFindSimeTuki.Checked = True
            chkFindSimeTudo.Checked = True
            chkFindTaxProcSoto.Checked = True
            chkFindTaxProcUti.Checked = True
            chkFindTaxProcIkkatu.Checked = True
            chkFindTaxProcNasi.Checked = True
            chkFindGakikokuUti.Checked = True
            chkFindGakikokuSoto.Checked = True

            txtFindSeqskCd.Text = ""
            txtFindSimebi.Text = ""
            txtFindAdr.Text = ""
            txtFindTokskBnrCd1.Text = ""
            txtFindTokskBnrCd2.Text = ""
            txtFindTokskBnrCd3.Text = ""
            txtFindTokskBnrCd4.Text = ""
            txtFindTokskBnrCd5.Text = ""
            txtFindTikuCd.Text = ""


            'ガイダンスセット
            lblTokskKbn1.Text = FK01.gstrTOKSK_KBN1
            lblTokskKbn2.Text = FK01.gstrTOKSK_KBN2
            lblTokskKbn3.Text = FK01.gstrTOKSK_KBN3
            lblTokskKbn4.Text = FK01.gstrTOKSK_KBN4
            lblTokskKbn5.Text = FK01.gstrTOKSK_KBN5
            ' A blank or whitespace-only category name falls back to the placeholder text, so no
            ' label is shown empty.
            If Trim(lblTokskKbn1.Text) = "" Then lblTokskKbn1.Text = "名称未設定"
            If Trim(lblTokskKbn2.Text) = "" Then lblTokskKbn2.Text = "名称未設定"
            If Trim(lblTokskKbn3.Text) = "" Then lblTokskKbn3.Text = "名称未設定"
            If Trim(lblTokskKbn4.Text) = "" Then lblTokskKbn4.Text = "名称未設定"
            If Trim(lblTokskKbn5.Text) = "" Then lblTokskKbn5.Text = "名称未設定"


            '------------------------------------------------------------
            '運送
            '------------------------------------------------------------
            m_canUseUnsou = False
            ' A count of zero or less hides the three shipping-code controls and leaves
            ' m_canUseUnsou False.
            Call FK01_GetKengen("M35", "9999", cntKengen, strErrMsg)
            If cntKengen <= 0 Then
                lblUnsou.Visible = False
                txtUnsouCd.Visible = False
                lblUnsouRm.Visible = False
            Else
                m_canUseUnsou = True
            End If

            '------------------------------------------------------------
            '送付
            '------------------------------------------------------------
            m_canUseSoufu = False
            ' Same rule as the shipping block: no M36 permission hides the sending-code controls
            ' and leaves m_canUseSoufu False.
            Call FK01_GetKengen("M36", "9999", cntKengen, strErrMsg)
            If cntKengen <= 0 Then
                lblSoufu.Visible = False
                txtSoufuCd.Visible = False
                lblSoufuRm.Visible = False
            Else
                m_canUseSoufu = True
            End If
            '------------------------------------------------------------
            If FK01.gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                ' The parentheses make VB pass the combo reference by value, so the call can set
                ' its selection but cannot replace the variable itself.
                FK04_GetComboSelectIndex((cboItiranJigyou), FK01.gstrInpJigyou, True, 0, 0)
            End If
            '相殺先選択から呼ばれるときは、問合先を加える
            txtSousaiSirskCd.m_SeqSansyoGamen = True

            ' These visibility lines reuse the accounting flags set earlier, so only the selected
            ' software's field is shown in the detail panel.
            _yayoiSlipLabel.Visible = m_canUseYayoi
            YayoiSubsidiaryText.Visible = m_canUseYayoi

            lblBugyoTorisk.Visible = m_canUseBugyo_i
            txtBugyoTorisk.Visible = m_canUseBugyo_i

            lblDaijinHjo.Visible = m_canUseDaijin
            TreasurySubsidiaryText.Visible = m_canUseDaijin

            'ガイダンスラベルをドック
            lblSetumei.Dock = DockStyle.Fill

        Catch ex As Exception
            ' Frame 0 is the current method, so the message names this class and the constructor.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)

            strErrMsg = ex.Message & vbNewLine & vbNewLine _
                & sf.GetMethod().ReflectedType.ToString & vbNewLine _
                & sf.GetMethod().Name

        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    '起動タイプとコンポーネントはWindows フォーム デザイナで必要です。
#End Region

    Private Sub FRM_M32_001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strErrMsg As String = ""
        Dim strIniVal As String = ""

        Try
            'アクティブプログラムを更新
            If FK01_UpdateActivePG(FK01.gstrPgID, Me.Handle, strErrMsg) < 0 Then Exit Try

            'ショートカットを設定
            CtlDef.SetShortcuts(Me, GcShortcut1, New String() {txtItiranDaijinHjo.Name, txtItiranBugyoTorisk.Name, txtItiranCd.Name, txtItiranDate.Name, txtItiranKm.Name, txtItiranKm.Name, txtItiranMstCd.Name, txtItiranNum.Name, txtItiranStr.Name, txtItiranYayoiHjo.Name, cboItiranCombo.Name, cboItiranNyukinGrpKbn.Name, cboItiranKeisyoNm.Name, txtCd.Name, txtEigTntCd.Name, BillingCustomerCodeBox.Name, PerInvoiceCollectionCodeBox.Name, txtKaisyuCd1.Name, txtKaisyuCd2.Name, txtKaisyuCd3.Name, txtChuketKaisyuCd.Name, txtHonketKaisyuCd.Name, txtTikuCd.Name}, True)

            '前回の画面状態を復元
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", strIniVal) = 0 And strIniVal <> "" Then
                ' WindowState was saved as its enum number, for example "2" for Maximized; "1"
                ' (Minimized) restores neither state nor size, and any other value applies width,
                ' height, top and left.
                If strIniVal = CStr(FormWindowState.Maximized) Then
                    WindowState = FormWindowState.Maximized
                ElseIf strIniVal <> CStr(FormWindowState.Minimized) Then
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", strIniVal) = 0 And strIniVal <> "" Then
                        ' A stored value that is not a number makes CInt throw, which ends in the
                        ' Catch and the message box.
                        Me.Width = CInt(strIniVal)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", strIniVal) = 0 And strIniVal <> "" Then
                        Me.Height = CInt(strIniVal)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", strIniVal) = 0 And strIniVal <> "" Then
                        Me.Top = CInt(strIniVal)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", strIniVal) = 0 And strIniVal <> "" Then
                        Me.Left = CInt(strIniVal)
                    End If
                End If
            End If

            '初期画面を表示
            If FK01.gstrAddParam.Length > 2 Then
                ' With at least three startup parameters, the third is passed to the detail panel;
                ' otherwise an ini value of "0", the m_curTaisyo value saved at close, opens the
                ' list, and anything else opens an empty detail panel.
                If ShowKobetuPanel(FK01.gstrAddParam(2)) < 0 Then Exit Try
            ElseIf Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "SyokiGamen", strIniVal) = 0 And strIniVal <> "" AndAlso strIniVal = CStr(0) Then
                If ShowItiranPanel() < 0 Then Exit Try
            Else
                ShowKobetuPanel("")
            End If

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)

            strErrMsg = ex.Message & vbNewLine & vbNewLine _
                & sf.GetMethod().ReflectedType.ToString & vbNewLine _
                & sf.GetMethod().Name

        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    Private Sub FRM_M32_001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Confirmation is asked only while btnF5 is enabled; answering No cancels the close and
        ' skips saving the window state.
        If btnF5.Enabled AndAlso MessageBox.Show("終了してよろしいですか？", "得意先登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
            e.Cancel = True
            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    ' With no current list row, the editor goes to row 0, column 2 instead of the
                    ' last remembered cell.
                    If m_curRow < 0 Then
                        ShowEditor(0, 2)
                    Else
                        ShowEditor(m_curRow, m_curCol)
                    End If
                Case enmTaisyo.Detail
                    Me.ActiveControl = txtNm1
            End Select
            Exit Sub
        End If

        '画面状態を保存
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "SyokiGamen", CStr(m_curTaisyo))
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", CStr(WindowState))
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", CStr(Me.Width))
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", CStr(Me.Height))
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", CStr(Me.Top))
        Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", CStr(Me.Left))
    End Sub

    Private Sub FRM_M32_001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Keys are ignored while a custom control's drop-down is open or the form is disabled, so
        ' Return can still pick a drop-down item.
        If Not CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) AndAlso Me.Enabled Then
            Select Case e.KeyCode
                Case Keys.Return
                    Select Case Me.ActiveControl.Name
                        ' Return in the area code field moves focus back to txtNm1 instead of the
                        ' next control.
                        Case "txtTikuCd"
                            Me.ActiveControl = txtNm1
                            e.Handled = True
                    End Select
                Case Keys.F1
                    ' F1 runs the display button's handler only when m_curTaisyo is 0, the same
                    ' value Load treats as the list screen.
                    If m_curTaisyo = 0 Then
                        e.Handled = True
                        btnHyoji_Click(Nothing, Nothing)
                    End If
            End Select
        End If
    End Sub

End Class

' Dialog that collects output conditions and a printer for the 受注No別原価表 report, using the shared
' m_Joken conditions as both source and destination. The constructor fills the combos, copies
' m_Joken into the controls through InitControl, and restores the last printer from the INI file.
' OK runs SetJoken to write the controls back into m_Joken, saves the printer to the INI file and
' closes with DialogResult.OK. Cancel and Escape close without writing anything. Event handlers
' keep the 完納 checkbox and the completion-date fields in step, and fix reversed From/To ranges.
' Errors become a message string that is shown in a Finally block.
Imports GrapeCity.Win.Editors

Public Class FRM_LU51_002

    '*---------------------------------------------------------------------------------*
    '*  機能：コンストラクタ
    '*
    '*  返り： 
    '*
    '*　備考：
    '*---------------------------------------------------------------------------------*
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' g_Msg collects error text from any setup step. If it is non-empty when Finally runs, the
        ' message is shown and DialogResult becomes Abort, so the caller can tell that setup
        ' failed. g_ERR_NO is reused below to receive the value read from the INI file.
        Dim g_Msg As String = ""
        Dim g_ERR_NO As String = ""

        ' An Exit Sub inside this Try still runs Finally, so a failed InitControl is shown and the
        ' dialog is aborted.
        Try
            '個々のコントロールのカスタマイズ 
            CtlDef.SetShortcuts(Me, GcShortcut1, Nothing, True)

            'コンボボックスの設定
            FK04_SetCombo_Jigyou(True, g_Msg, cboJigyou)

            '得意先区分の見出し
            lblTokskKbnNm1.Text = gstrTOKSK_KBN1
            lblTokskKbnNm2.Text = gstrTOKSK_KBN2
            lblTokskKbnNm3.Text = gstrTOKSK_KBN3
            lblTokskKbnNm4.Text = gstrTOKSK_KBN4
            lblTokskKbnNm5.Text = gstrTOKSK_KBN5

            '画面項目の初期表示
            If InitControl(g_Msg) < 0 Then Exit Sub


            '印刷・プレビュー共通
            Dim vbPrinterName As String
            Dim Retcode As String
            Dim sPrinterName As String

            '呼び出しパターンでプリンタの既定値は変える
            'INIファイルに規定プリンタ有り＆有効であればそれを印刷プリンタ名にする。
            'すでにPg001_Unkouからコールされたものである場合はINIファイルにある前回選択時プリンタ名を取得する
            sPrinterName = ""
            vbPrinterName = ""
            ' The INI section is this form's name with "002" replaced by "001". btnOk_Click writes
            ' the same section and key, so the printer chosen last time is offered again. The
            ' saved name is used only if the read returns 0 and the value is non-empty.
            If Com05.Com05_IniGet(gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "ZenkaiPrinterName", g_ERR_NO) = 0 And g_ERR_NO <> "" Then
                vbPrinterName = Trim(g_ERR_NO)
            End If
            'プリンタが有効でない場合は、再設定が必要（ '印刷の事前プリンタ存在チェック)
            Retcode = Com02.Com02_CheckWanPrinter(vbPrinterName, "", False)

            Dim i As Integer

            ' Each name returned by FK04_GetPrinter is added as both the display text and the
            ' value of one combo item.
            Dim Printer_Name() As String = FK04_GetPrinter(sPrinterName)
            'プリンタのセットを行う
            For i = 0 To Printer_Name.Length - 1
                cboPrinter.AddList(Printer_Name(i), Printer_Name(i))
            Next
            ' The printer is chosen in this order: the checked saved printer, then sPrinterName,
            ' then the first item. With an empty list nothing is selected, and btnOk_Click then
            ' refuses to close because the printer text is blank.
            If Retcode <> "" Then
                FK04_GetComboSelectIndex(cboPrinter, Retcode, True, 0, 1)
            Else
                FK04_GetComboSelectIndex(cboPrinter, sPrinterName, True, 0, 1)
                'その設定でもプリンタがない場合は先頭のプリンタを選択する--2018.01.26カスタマイズ
                If cboPrinter.SelectedIndex = -1 And cboPrinter.Items.Count > 0 Then
                    cboPrinter.SelectedIndex = 0
                End If
            End If

            'フォーカス先
            Me.ActiveControl = pnlData

        Catch ex As Exception
            ' The message is the exception text followed by the declaring type and method name of
            ' the current stack frame.
            g_Msg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        Finally
            If g_Msg <> "" Then
                MessageBox.Show(g_Msg, "受注No別原価表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Abort tells the caller that initialisation failed; the form object itself still
                ' exists.
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    '*---------------------------------------------------------------------------------*
    '*　機能：キー押下処理
    '*
    '*　返り：
    '*
    '*　備考：
    '*---------------------------------------------------------------------------------*
    Private Sub FRM_LU51_002_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'ドロップダウンリスト処理中の場合は何もしない
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) = True Then
            ' While a dropdown is open its list owns the keys, so Escape and F5 are not
            ' intercepted.
            Exit Sub
        End If

        'Keyイベントをフックして横取りする
        If Me.Enabled = False Then
            Exit Sub
        End If

        ' Escape acts as Cancel and F5 acts as OK. Passing Nothing works because neither handler
        ' reads sender or e.
        Select Case e.KeyCode
            Case Keys.Escape
                e.Handled = True
                Call btnCancel_Click(Nothing, Nothing)
            Case Keys.F5
                e.Handled = True
                Call btnOk_Click(Nothing, Nothing)
        End Select
    End Sub

    '*-------------------------------------------------------------------------------
    '*  機能：OKボタン押下処理
    '*
    '*   引数：なし
    '*
    '*   戻り値：なし　　
    '*  
    '*  備考:
    '*------------------------------------------------------------------------------- 
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' SetJoken copies the controls into m_Joken before the printer check. m_Joken is therefore
        ' already updated even when a blank printer stops the close.
        Dim sMsg As String = ""
        Try
            '戻り値をセットする
            If SetJoken(sMsg) < 0 Then Exit Sub

            'プリンタ選択チェック
            If Trim(cboPrinter.Text) = "" Then
                Me.ActiveControl = cboPrinter
                MessageBox.Show("プリンタを選択してください", "受注No別原価表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            '前回選択時INIファイルへ書き込み
            Com05.Com05_IniSet(gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "ZenkaiPrinterName", cboPrinter.SelectedItem.Text)

            'ダイアログに「OK」を設定
            Me.DialogResult = DialogResult.OK

            ' DialogResult is set before Close so the caller sees OK.
            Me.Close()

        Catch ex As Exception
            sMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        Finally
            If sMsg <> "" Then
                MessageBox.Show(sMsg, "受注No別原価表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    '*-------------------------------------------------------------------------------
    '*  機能：キャンセルボタン押下処理
    '*
    '*   引数：なし
    '*
    '*   戻り値：なし　　
    '*  
    '*  備考:
    '*------------------------------------------------------------------------------- 
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' m_Joken keeps the values it had when the dialog opened, because SetJoken is not called
        ' on this path.
        Me.Close()
    End Sub

    '*---------------------------------------------------------------------------------*
    '*  機能：画面項目を初期表示する
    '*
    '*  返り：０（正常）、０以外（エラー）
    '*
    '*　備考：
    '*---------------------------------------------------------------------------------*
    Private Function InitControl(ByRef PO_ErrMsg As String) As Integer
        ' The result stays at -255 if an exception occurs; it becomes 0 only after every control
        ' has been set.
        InitControl = -255
        Try

            ' Setting a radio's Checked raises radNouhinSumi_CheckedChanged, and setting
            ' chkKanno.Checked raises chkeKanno_CheckedChanged. The explicit chkKanno block after
            ' the radios decides the checkbox's final state at load.
            With m_Joken
                '*データ選択
                If .UriTiahi Then
                    '売上：仕入
                    radTaihiUri.Checked = True
                Else
                    '受注：仕入
                    radTaihiJyu.Checked = True
                End If

                '*納品状況
                Select Case .NouhinStatus
                    Case NohinStatus.Zan
                        '受注残のみ
                        radNouhinZan.Checked = True
                    Case NohinStatus.Sumi
                        '売上済み
                        radNouhinSumi.Checked = True
                    Case Else
                        'その他
                        radNouhinAll.Checked = True
                End Select

                ' The checkbox is enabled only when the report is neither line-number type and the
                ' status is Sumi. For example, JyuNoGokei with Sumi enables it and restores
                ' NouhinKanno, while JyuLineNoMeisai with Sumi forces it unchecked and locked.
                If .Tyohyo = TyohyoSyu.JyuLineNoGokei Or .Tyohyo = TyohyoSyu.JyuLineNoMeisai _
                    Or .NouhinStatus <> NohinStatus.Sumi Then
                    '【受注行№合計表】、【受注行№明細表】の場合は、完納は選択不可。
                    '選択したのが、売上済み以外の場合は、完納は選択不可。
                    chkKanno.Checked = False
                    chkKanno.Enabled = False
                    chkKanno.BackColor = CtlDef.lockedBackColor
                Else
                    '[納品状況]選択が「売上済み」の場合は、完納指定可能。既定値は「□」
                    chkKanno.Enabled = True
                    chkKanno.BackColor = Color.Transparent
                    '発注完了日の指定
                    If .NouhinKanno Then
                        chkKanno.Checked = True
                    Else
                        chkKanno.Checked = False
                    End If
                End If

                '*都度指定
                '得意先の担当者
                txtTanCd.Text = .TokTanCd
                txtTanCd.CdCheck()
                '得意先の分類（得意先分類１）
                txtTokBnr.Text = .TokBnrCd1
                ' The completion dates are filled just after this point, and the checkbox was set
                ' earlier. Any clearing done by chkeKanno_CheckedChanged therefore happens first,
                ' and the saved dates are still shown, read-only if the box raised its handler
                ' unchecked.
                txtTokBnr.CdCheck()
                '完納日From
                txtSumiYmdFr.Text = .SumiYmdFr
                '完納日To
                txtSumiYmdTo.Text = .SumiYmdTo
                'ラベル表記
                Select Case .Tyohyo
                    ' The label matches the date being filtered: per-line delivery date for the
                    ' two line-number reports, order delivery date for all others.
                    Case TyohyoSyu.JyuLineNoGokei, TyohyoSyu.JyuLineNoMeisai
                        '受注行№別は納期単位
                        lblNoukiYmdTitle.Text = "明細納期"
                    Case Else
                        lblNoukiYmdTitle.Text = "納期"
                End Select
                '（明細）納期From
                txtNoukiYmdFr.Text = .NoukiYmdFr
                '（明細）納期To
                txtNoukiYmdTo.Text = .NoukiYmdTo
                '得意先区分１
                txtTokskKbn1.Text = .TokskKbn1
                '得意先区分２
                txtTokskKbn2.Text = .TokskKbn2
                '得意先区分３
                txtTokskKbn3.Text = .TokskKbn3
                '得意先区分４
                txtTokskKbn4.Text = .TokskKbn4
                '得意先区分５
                txtTokskKbn5.Text = .TokskKbn5
                '商品分類１～６
                '受注行№合計表・受注行№明細表の場合
                If m_Joken.Tyohyo = TyohyoSyu.JyuLineNoGokei Or m_Joken.Tyohyo = TyohyoSyu.JyuLineNoMeisai Then
                    ' Product classification codes 1–6 are editable only for the two line-number
                    ' reports. Otherwise they and their name labels are cleared and locked, so
                    ' SetJoken then stores empty strings.
                    txtHinBnrCd1.ReadOnly = False
                    txtHinBnrCd2.ReadOnly = False
                    txtHinBnrCd3.ReadOnly = False
                    txtHinBnrCd4.ReadOnly = False
                    txtHinBnrCd5.ReadOnly = False
                    txtHinBnrCd6.ReadOnly = False
                    '商品分類１
                    txtHinBnrCd1.Text = .HinBnrCd1
                    txtHinBnrCd1.CdCheck()
                    '商品分類２
                    txtHinBnrCd2.Text = .HinBnrCd2
                    txtHinBnrCd2.CdCheck()
                    '商品分類３
                    txtHinBnrCd3.Text = .HinBnrCd3
                    txtHinBnrCd3.CdCheck()
                    '商品分類４
                    txtHinBnrCd4.Text = .HinBnrCd4
                    txtHinBnrCd4.CdCheck()
                    '商品分類５
                    txtHinBnrCd5.Text = .HinBnrCd5
                    txtHinBnrCd5.CdCheck()
                    '商品分類６
                    txtHinBnrCd6.Text = .HinBnrCd6
                    txtHinBnrCd6.CdCheck()
                Else
                    '上記以外は使用不可とする。
                    txtHinBnrCd1.ReadOnly = True
                    txtHinBnrCd1.Text = ""
                    txtHinBnrCd2.ReadOnly = True
                    txtHinBnrCd2.Text = ""
                    txtHinBnrCd3.ReadOnly = True
                    txtHinBnrCd3.Text = ""
                    txtHinBnrCd4.ReadOnly = True
                    txtHinBnrCd4.Text = ""
                    txtHinBnrCd5.ReadOnly = True
                    txtHinBnrCd5.Text = ""
                    txtHinBnrCd6.ReadOnly = True
                    txtHinBnrCd6.Text = ""
                    lblHinBnrNm1.Text = ""
                    lblHinBnrNm2.Text = ""
                    lblHinBnrNm3.Text = ""
                    lblHinBnrNm4.Text = ""
                    lblHinBnrNm5.Text = ""
                    lblHinBnrNm6.Text = ""

                End If

                '*印刷設定
                '事業所コード
                FK04_GetComboSelectIndex(cboJigyou, .TokJigyouCd, True, -1, 0)

            End With

            InitControl = 0

        Catch ex As Exception
            ' Only the message is set here, so the -255 failure result remains.
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        End Try
    End Function

    '*---------------------------------------------------------------------------------*
    '*  機能：出力条件をセット
    '*
    '*  返り：０（正常）、０以外（エラー）
    '*
    '*　備考：
    '*---------------------------------------------------------------------------------*
    Private Function SetJoken(ByRef PO_ErrMsg As String) As Integer
        ' This follows the same contract as InitControl: -255 on exception, 0 on success.
        SetJoken = -255
        Try
            With m_Joken
                '*データ選択
                If radTaihiUri.Checked Then
                    '売上：仕入 = True
                    .UriTiahi = True
                Else
                    '売上：仕入 = False
                    .UriTiahi = False
                End If

                '*納品状況
                .NouhinKanno = False
                ' Select Case True takes the first checked radio. NouhinKanno is reset just before
                ' it, so it is True only when 売上済み is selected and the box is checked. A box left
                ' checked under another status is ignored.
                Select Case True
                    Case radNouhinZan.Checked
                        '受注残のみ
                        .NouhinStatus = NohinStatus.Zan
                    Case radNouhinSumi.Checked
                        '売上済みのみ
                        .NouhinStatus = NohinStatus.Sumi
                        .NouhinKanno = chkKanno.Checked
                    Case Else
                        '全て
                        .NouhinStatus = NohinStatus.All
                End Select

                '*都度指定
                '得意先の担当者
                .TokTanCd = txtTanCd.Text
                '得意先分類１
                .TokBnrCd1 = txtTokBnr.Text
                '完納日From～To
                .SumiYmdFr = Me.txtSumiYmdFr.Text.Trim()
                ' The date texts are trimmed; the code fields below are stored exactly as typed.
                .SumiYmdTo = Me.txtSumiYmdTo.Text.Trim()
                '（明細）納期From～To
                .NoukiYmdFr = Me.txtNoukiYmdFr.Text.Trim()
                .NoukiYmdTo = Me.txtNoukiYmdTo.Text.Trim()
                '得意先区分１
                .TokskKbn1 = txtTokskKbn1.Text
                '得意先区分２
                .TokskKbn2 = txtTokskKbn2.Text
                '得意先区分３
                .TokskKbn3 = txtTokskKbn3.Text
                '得意先区分４
                .TokskKbn4 = txtTokskKbn4.Text
                '得意先区分５
                .TokskKbn5 = txtTokskKbn5.Text
                '商品分類１～６
                '商品分類１
                .HinBnrCd1 = txtHinBnrCd1.Text
                '商品分類２
                .HinBnrCd2 = txtHinBnrCd2.Text
                '商品分類３
                .HinBnrCd3 = txtHinBnrCd3.Text
                '商品分類４
                .HinBnrCd4 = txtHinBnrCd4.Text
                '商品分類５
                .HinBnrCd5 = txtHinBnrCd5.Text
                '商品分類６
                .HinBnrCd6 = txtHinBnrCd6.Text

                '*印刷設定
                '事業所コード
                .TokJigyouCd = CStr(cboJigyou.SelectedItem.Tag)

            End With

            ' Fields are written in order, so an exception before this line leaves -255 and
            ' m_Joken only partly updated.
            SetJoken = 0

        Catch ex As Exception
            ' The caller, btnOk_Click, shows this text and keeps the dialog open.
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        End Try
    End Function

    '*---------------------------------------------------------------------------------*
    '*  機能：納品状況選択時のチェックボックスの活性、非活性チェック
    '*
    '*  返り：Non
    '*
    '*　備考：
    '*---------------------------------------------------------------------------------*
    Private Sub radNouhinSumi_CheckedChanged(sender As Object, e As EventArgs) Handles radNouhinAll.CheckedChanged, radNouhinSumi.CheckedChanged, radNouhinSumi.CheckedChanged
        '【受注行№合計表】、【受注行№明細表】、ではなく、RadioボタンがONの場合
        If (m_Joken.Tyohyo = TyohyoSyu.JyuNoGokei Or m_Joken.Tyohyo = TyohyoSyu.JyuNoMeisai) _
            And radNouhinSumi.Checked Then
            '[納品状況]選択が「売上済み」の場合は、完納指定可能。既定値は「□」
            chkKanno.Enabled = True
            chkKanno.BackColor = Color.Transparent
        Else
            '[納品状況]選択が「売上済み」以外の場合は、[完納]を非活性にする
            chkKanno.Enabled = False
            ' This branch runs for every report type other than JyuNoGokei and JyuNoMeisai, even
            ' with 売上済み selected. radNouhinZan is not in the Handles list, but selecting it raises
            ' CheckedChanged on whichever of the other two radios is being unchecked. The box
            ' keeps its checked state here; SetJoken ignores it unless 売上済み is selected.
            chkKanno.BackColor = CtlDef.lockedBackColor
        End If
    End Sub

    '*---------------------------------------------------------------------------------*
    '*  機能：完納日ＴＯ、納期ＴＯがＦＲＯＭと入れ替わった場合の対応
    '*
    '*  返り：なし
    '*
    '*　備考：
    '*---------------------------------------------------------------------------------*
    Private Sub txtNoukiYmdFr_Validated(sender As Object, e As EventArgs) Handles txtNoukiYmdFr.Validated, txtSumiYmdFr.Validated
        ' Both From date fields share this handler, and sender selects which From/To pair to
        ' compare.
        Dim ctlFr As Ctl_GcColorDate
        Dim ctlTo As Ctl_GcColorDate
        '完納日、納期のＦＲ～ＴＯを利用者がわかりやすいように入れ替える
        If CType(sender, Control) Is txtSumiYmdFr Then
            ctlFr = txtSumiYmdFr
            ctlTo = txtSumiYmdTo
        Else
            ctlFr = txtNoukiYmdFr
            ctlTo = txtNoukiYmdTo
        End If
        '入れ替え
        If Trim(ctlTo.Text) < Trim(ctlFr.Text) Then
            ' The comparison is on text. An empty To sorts below any non-empty From, so leaving
            ' From with To blank copies From into To. The result follows date order only when both
            ' texts use the same fixed-width format. Only From fields raise this, so a To edited
            ' below From is not corrected here.
            ctlTo.Text = ctlFr.Text
        End If
    End Sub

    '*---------------------------------------------------------------------------------*
    '*  機能：商品分類ＴＯがＦＲＯＭと入れ替わった場合の対応
    '*
    '*  返り：なし
    '*
    '*　備考：
    '*---------------------------------------------------------------------------------*
    Private Sub txtHinCdFr_Validated(sender As Object, e As EventArgs)
        ' The six classification boxes are treated as three From/To pairs, each with its own name
        ' label.
        Dim ctlFr As Ctl_GcCdBox
        Dim ctlTo As Ctl_GcCdBox
        Dim ctlFrLbl As Label
        Dim ctlToLbl As Label
        '商品コードＦＲ～ＴＯを利用者がわかりやすいように入れ替える
        If CType(sender, Control) Is txtHinBnrCd1 Then
            ctlFr = txtHinBnrCd1
            ctlTo = txtHinBnrCd2
            ctlFrLbl = lblHinBnrNm1
            ctlToLbl = lblHinBnrNm2
        ElseIf CType(sender, Control) Is txtHinBnrCd3 Then
            ctlFr = txtHinBnrCd3
            ctlTo = txtHinBnrCd4
            ctlFrLbl = lblHinBnrNm3
            ctlToLbl = lblHinBnrNm4
        Else
            ctlFr = txtHinBnrCd5
            ctlTo = txtHinBnrCd6
            ctlFrLbl = lblHinBnrNm5
            ctlToLbl = lblHinBnrNm6
        End If
        '入れ替え
        If Trim(ctlTo.Text) < Trim(ctlFr.Text) Then
            ctlTo.Text = ctlFr.Text
            ' The name label is copied along with the code, so the To name matches without a new
            ' lookup.
            ctlToLbl.Text = ctlFrLbl.Text
        End If
    End Sub

    Private Sub chkeKanno_CheckedChanged(sender As Object, e As EventArgs) Handles chkKanno.CheckedChanged

        ' Unchecking clears and locks both completion dates, so SetJoken then stores empty
        ' SumiYmdFr and SumiYmdTo.
        If chkKanno.Checked Then
            '完納日・ＦＲ、ＴＯをＯＮにする
            txtSumiYmdFr.ReadOnly = False
            txtSumiYmdTo.ReadOnly = False
        Else
            '完納日をクリアし、日付指定はさせない
            txtSumiYmdFr.Text = ""
            txtSumiYmdFr.ReadOnly = True
            txtSumiYmdTo.Text = ""
            txtSumiYmdTo.ReadOnly = True
        End If

    End Sub
End Class

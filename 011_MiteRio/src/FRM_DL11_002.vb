' Runs a dialog that edits the delivery-note print conditions held in m_Joken and picks the
' printer. New fills the combos, copies m_Joken into the controls (InitControl), loads the printer
' list using the printer name stored in the INI file, then collapses the shared-settings group. OK
' (button or F5) normalizes the order-number and sales-date fields and checks their ranges
' (ErrCheck). It then copies the controls back into m_Joken (SetJoken), saves the chosen printer
' name to the INI file, writes the shared items through FK01_WriteUnyoInfo and closes with
' DialogResult.OK. Cancel and Esc close without touching m_Joken.
Imports GrapeCity.Win.Editors

Public Class FRM_DL11_002

  ''' <summary>
  ''' Expanded height of grpJoken1 as laid out in the designer. DispJoken1 uses it both to restore
  ''' the group and to work out how far the controls below it move.
  ''' </summary>
  Private m_Height_Joken1 As Integer
  ''' <summary>
  ''' Starts False, so the DispJoken1 call in New collapses the group when the dialog opens.
  ''' </summary>
  Private m_IsDispJoken1 As Boolean = False    '共有設定が表示されていればTRUEを保持する。

#Region "初期処理"
  Public Sub New()

    ' この呼び出しは、Windows フォーム デザイナで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化を追加します。

    'variables declaration
    Dim strErrMsg As String = ""
    Dim strCmbKey As String = ""       'コンボボックスキー値用

    Try

      '---------------------------------------------------------
      'フォームのショートカットキー設定
      '---------------------------------------------------------
      Call CtlDef.SetShortcuts(Me, GcShortcut1, Nothing, True)

      '-------------------------------------
      '事業所コンボのリスト作成
      '-------------------------------------
      Call FK04.FK04_SetCombo_Jigyou(True, strErrMsg, cboJigyou)

      '-------------------------------------
      '納品書種類コンボのリスト作成
      '-------------------------------------
      cboNhnPrnType.Items.Clear()
      ' SetJoken converts the selected item's Tag back to genmNhnPrnFl with CType, so these key
      ' strings must be the numeric values of that enum: index 0 carries "1" and index 1 carries
      ' "2".
      strCmbKey = CStr(1)
      cboNhnPrnType.AddList("売上伝票タイプ", strCmbKey)
      strCmbKey = CStr(2)
      cboNhnPrnType.AddList("請求書タイプ", strCmbKey)

      '得意先マスタの納品書種類を初期値にする
      Select Case m_Joken.NhnPrnFl
        ' This preset is replaced soon after, because InitControl sets the same index from the
        ' same NhnPrnFl.
        Case FKDef.genmNhnPrnFl.WithSeq
          Me.cboNhnPrnType.SelectedIndex = 1
        Case Else
          Me.cboNhnPrnType.SelectedIndex = 0
      End Select

      '-------------------------------------
      'コントロールの初期設定
      '-------------------------------------
      If InitControl(strErrMsg) < 0 Then GoTo Exit_f

      '-------------------------------------
      '印刷設定
      '-------------------------------------
      If InitPrinter(strErrMsg) < 0 Then GoTo Exit_f

      '-------------------------------------
      '共有ボタン関連
      '-------------------------------------
      m_Height_Joken1 = grpJoken1.Height
      DispJoken1(m_IsDispJoken1)

      '-------------------------------------
      'フォーカスセット
      '-------------------------------------
      Me.ActiveControl = txtDenYmdFr

    Catch ex As Exception
      ' Frame 0 of a new StackTrace is the current method, so the message ends with this class and
      ' method name.
      Dim stackFrame As StackFrame = New StackTrace().GetFrame(0)
      strErrMsg = ex.Message + vbNewLine + vbNewLine + stackFrame.GetMethod().ReflectedType.ToString + vbNewLine + stackFrame.GetMethod().Name
    Finally
      If strErrMsg <> "" Then
        MessageBox.Show(strErrMsg, "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ' Marks the dialog result as Abort so the caller can tell that initialization failed.
        Me.DialogResult = DialogResult.Abort
      End If
    End Try
Exit_f:

  End Sub


#End Region

#Region "イベントプロシージャ"
  ''' <summary>
  ''' Esc acts as Cancel and F5 acts as OK. Handled is set so the focused control does not also
  ''' process the key.
  ''' </summary>
  Private Sub FRM_DL11_002_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    '---------------------------------------------------------------------------------
    '機能：キーイベント
    '   注意：フォームの「KeyPreview」をTrueに変更しておくことが必要

    'フォーカスのあるコントロールがドロップダウン表示中の場合は処理しない
    If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) = True Then Exit Sub

    ' The keys are also ignored while the form is disabled.
    If Me.Enabled = False Then Exit Sub      '入力不可の場合は終了

    Select Case e.KeyCode
      Case Keys.Escape           'ESC キー　キャンセルボタン押下
        e.Handled = True
        'キャンセルボタンクリックイベント発生
        btnCancel_Click(Nothing, Nothing)

      Case Keys.F5            'F5キー　OKボタン押下
        e.Handled = True
        'OKボタンクリックイベント発生
        btnOk_Click(Nothing, Nothing)

    End Select
  End Sub

  ''' <summary>
  ''' The steps run in a fixed order: normalize, check, copy to m_Joken, then persist. Any failing
  ''' step leaves through Exit Try before DialogResult is set, so the dialog stays open with the
  ''' user's input.
  ''' </summary>
  Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
    'variables declaration
    Dim strErrMsg As String = ""

    Try


      'データチェック
      txtJyuNoFr_Validated(Nothing, Nothing)
      txtJyuNoTo_Validated(Nothing, Nothing)
      txtDenYmdFr_Validated(Nothing, Nothing)
      ' On a range error ErrCheck shows its own message and leaves strErrMsg empty, so Finally
      ' adds no second box.
      If ErrCheck(strErrMsg) < 0 Then Exit Try

      If SetJoken(strErrMsg) < 0 Then Exit Try

      ' DL11_001共有INIへ書き込み
      Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath,
                   Replace(Me.Name, "002", "001"), "ZenkaiPrinterName", cboPrinter.SelectedItem.Text)

      ' DL11_001共有項目を書き込む
      WriteUnyo_Kyoyu()

      ' The result is OK only after m_Joken has been filled and both writes have succeeded.
      Me.DialogResult = Windows.Forms.DialogResult.OK
      Me.Close()
      Exit Sub

    Catch ex As Exception
      Dim stackFrame As StackFrame = New StackTrace().GetFrame(0)
      strErrMsg = ex.Message + vbNewLine + vbNewLine + stackFrame.GetMethod().ReflectedType.ToString + vbNewLine + stackFrame.GetMethod().Name
    Finally
      If strErrMsg <> "" Then
        MessageBox.Show(strErrMsg, "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      End If
    End Try

  End Sub

  ''' <summary>
  ''' Closes without calling SetJoken, so m_Joken keeps its values. Closing a modal form this way
  ''' reports DialogResult.Cancel.
  ''' </summary>
  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

#End Region

#Region "ファンクション"
  ''' <summary>
  ''' Returns 0 when both ranges are valid. It returns -255 either after showing a range message
  ''' (PO_ErrMsg left empty) or after an exception (PO_ErrMsg filled). It also trims the free-text
  ''' fields in place, so SetJoken and the screen both see the trimmed text.
  ''' </summary>
  Private Function ErrCheck(ByRef PO_ErrMsg As String) As Integer
    'variables declaration
    Dim intRtn As Integer = -255
    Try
      'variables initialization
      PO_ErrMsg = ""

      txtTokskNm.Text = Trim(txtTokskNm.Text)
      txtNonyuNm.Text = Trim(txtNonyuNm.Text)
      txtTokskTno.Text = Trim(txtTokskTno.Text)
      txtTekiyo.Text = Trim(txtTekiyo.Text)
      txtHinNm.Text = Trim(txtHinNm.Text)
      txtKenmei.Text = Trim(txtKenmei.Text)
      txtBikou.Text = Trim(txtBikou.Text)

      '------------------------------
      '受注Noチェック
      '------------------------------
      If Trim(txtJyuNoFr.Text) <> "" And Trim(txtJyuNoTo.Text) <> "" Then
        ' The values are compared as strings. Both have been right-padded to width 9, so digit
        ' strings compare in numeric order. Example: "      123" against "       45" differs first
        ' where '1' meets a space, so From is greater and the range is rejected.
        If txtJyuNoFr.Text > txtJyuNoTo.Text Then
          Me.ActiveControl = txtJyuNoTo
          MessageBox.Show("受注Noの範囲指定が不正です", "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          Exit Try
        End If
      End If

      '------------------------------
      '売上日チェック
      '------------------------------
      If Trim(txtDenYmdFr.Text) <> "" And Trim(txtDenYmdTo.Text) <> "" Then
        ' Dates are compared as text, after txtDenYmdFr_Validated has already raised To up to From
        ' where To sorted lower.
        If txtDenYmdFr.Text > txtDenYmdTo.Text Then
          Me.ActiveControl = txtDenYmdTo
          MessageBox.Show("売上日の範囲指定が不正です", "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          Exit Try
        End If
      End If

      ' Reached only when neither range test failed.
      intRtn = 0

    Catch ex As Exception
      Dim stackFrame As StackFrame = New StackTrace().GetFrame(0)
      PO_ErrMsg = ex.Message + vbNewLine + vbNewLine + stackFrame.GetMethod().ReflectedType.ToString + vbNewLine + stackFrame.GetMethod().Name
    End Try

    Return intRtn
  End Function

  ''' <summary>
  ''' Writes the shared items of m_Joken (the 共有設定 group) to the operation settings of DL11,
  ''' shared by all users. A failed write throws, so btnOk shows it and the dialog stays open.
  ''' </summary>
  Private Sub WriteUnyo_Kyoyu()
    ' Receives FK01_WriteUnyoInfo's message and becomes the exception text when a write fails.
    Dim strErrMsg As String = ""
    ' Each key must be the name of a public field of Joken. The value is read by reflection, so
    ' adding a key here needs a matching field there.
    For Each key As String In C_KYOYU_KEYS
      Dim val As Object = GetType(Joken).GetField(key).GetValue(m_Joken)
      ' Boolean fields are stored as "1" or "0". Every other field goes through CInt, so it must
      ' be numeric or an enum. For example, an enum value of 2 is stored as "2".
      Dim strVal As String = If(TypeOf val Is Boolean, If(CBool(val), "1", "0"), CStr(CInt(val)))
      If FK01.FK01_WriteUnyoInfo(C_PG_ID, "", key, strVal, strErrMsg, True, True, "", "", "") < 0 Then
        Throw New Exception(strErrMsg)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Chooses the initial printer in this order: the name returned by Com02_CheckWanPrinter (given
  ''' the name stored in the INI file), then the default printer it reports, then the first list
  ''' entry. Returns 0, or -255 with PO_ErrMsg set when an exception occurs.
  ''' </summary>
  Private Function InitPrinter(ByRef PO_ErrMsg As String) As Integer
    'variables declaration
    Dim intRtn As Integer = -255
    Dim strIniSection As String = ""
    Dim strIniKey As String = ""
    Dim strIniValue As String = ""

    Try
      'variables initialization
      Dim strPrinter As String = ""
      Dim strErrMsg As String = ""
      ' Same section and key that btnOk_Click writes, so the two must stay in step.
      strIniSection = Replace(Me.Name, "002", "001")
      strIniKey = "ZenkaiPrinterName"

      'iniファイルよりプリンタ名取得
      If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath,
                      strIniSection, strIniKey, strIniValue) = 0 Then
        ' An empty or unreadable INI value leaves strPrinter empty.
        If strIniValue <> "" Then
          strPrinter = Trim(strIniValue)
        End If
      End If

      'プリンタの取得 & コンボボックスに格納
      Dim pPrinter As String = strPrinter
      Dim strDefaultPrinter As String = ""
      Dim bLoginPrinter As Boolean = False

      '共有プリンタ取得
      Dim strWanPrinter As String = Com02.Com02_CheckWanPrinter(pPrinter, strDefaultPrinter, bLoginPrinter)
      'PrtName
      Dim strList() As String = FK04.FK04_GetPrinter(strErrMsg)

      'コンボセット
      For i As Integer = 0 To strList.Length - 1
        Me.cboPrinter.AddList(strList(i), strList(i))
      Next i

      'Index移動
      If strWanPrinter <> "" Then
        ' Selects the combo entry matching the returned printer name.
        FK04.FK04_GetComboSelectIndex(cboPrinter, strWanPrinter, True, 0, 1)
      Else
        FK04.FK04_GetComboSelectIndex(cboPrinter, strDefaultPrinter, True, 0, 1)
        ' Falls back to the first printer when the default one is not in the list, so the combo
        ' has a selection for the INI write on OK.
        If cboPrinter.SelectedIndex = -1 And cboPrinter.Items.Count > 0 Then
          cboPrinter.SelectedIndex = 0
        End If
      End If

      intRtn = 0

    Catch ex As Exception
      Dim stackFrame As StackFrame = New StackTrace().GetFrame(0)
      PO_ErrMsg = ex.Message + vbNewLine + vbNewLine + stackFrame.GetMethod().ReflectedType.ToString + vbNewLine + stackFrame.GetMethod().Name
    End Try

    Return intRtn
  End Function

  ''' <summary>
  ''' The reverse of SetJoken: loads every m_Joken condition into its control. For each three-way
  ''' radio group, any value other than Zero or Space selects the Nasi button. Returns 0, or -255
  ''' with PO_ErrMsg set.
  ''' </summary>
  Private Function InitControl(ByRef PO_ErrMsg As String) As Integer
    'variables declaration
    Dim intRtn As Integer = -255

    Try
      With m_Joken
        '数量小数データ時印字NULL時の表示制御
        Select Case .SurInjiDecZero
          Case enmInjiDecimalZero.Zero
            Me.radSurDecInjiZero.Checked = True
          Case enmInjiDecimalZero.Space
            Me.radSurDecInjiSpace.Checked = True
          Case Else
            '初期表示は右詰め
            Me.radSurDecInjiNasi.Checked = True
        End Select

        '重量小数データ時印字NULL時の表示制御
        Select Case .JurInjiDecZero
          Case enmInjiDecimalZero.Zero
            Me.radJurDecInjiZero.Checked = True
          Case enmInjiDecimalZero.Space
            Me.radJurDecInjiSpace.Checked = True
          Case Else
            '初期表示は右詰め
            Me.radJurDecInjiNasi.Checked = True
        End Select

        '単価小数データ時印字NULL時の表示制御
        Select Case .TankaInjiDecZero
          Case enmInjiDecimalZero.Zero
            Me.radTankaDecInjiZero.Checked = True
          Case enmInjiDecimalZero.Space
            Me.radTankaDecInjiSpace.Checked = True
          Case Else
            '初期表示は右詰め
            Me.radTankaDecInjiNasi.Checked = True
        End Select

        '商品コード
        Me.chkInjiHinCd.Checked = .InjiHinCd
        '品名２
        Me.chkInjiHinNm2.Checked = .InjiHinNm2

        ' The caption of this check box is replaced at run time with gstrKIKAKU_TITLE.
        Me.chkInjiHinNm2.Text = FK01.gstrKIKAKU_TITLE

        '区分記載請求書等保存方式で印刷する
        Me.chkInjiKubunKisai.Checked = .injiKubunKisai
        '登録番号を印刷する
        Me.chkInjiTaxInvoiceNo.Checked = .injiTaxInvoiceNo

        '売上日
        Me.txtDenYmdFr.Text = .DenYmdFr.Trim
        Me.txtDenYmdTo.Text = .DenYmdTo.Trim
        '受注No
        Me.txtJyuNoFr.Text = .JyuNoFr
        Me.txtJyuNoTo.Text = .JyuNoTo
        '得意先名
        Me.txtTokskNm.Text = .TokskNm_Like
        '納入先
        Me.txtNonyuCd.Text = .NounyuCd
        Me.txtNonyuCd.CdCheck()
        '納入先名
        Me.txtNonyuNm.Text = .NounyuNm_Like
        '事業所
        FK04.FK04_GetComboSelectIndex(Me.cboJigyou, .JigyouCd, True, -1, 0)
        '部課
        Me.txtBukaCd.Text = .BukaCd
        Me.txtBukaCd.CdCheck()
        '担当者
        Me.txtTantoCd.Text = .TanCd
        Me.txtTantoCd.CdCheck()
        '摘要
        Me.txtTekiyo.Text = .Tekiyou_Like
        '注文先
        Me.txtTokskTno.Text = .TokskTno_Like
        '商品
        Me.txtHinCd.Text = .HinCd
        Me.txtHinCd.CdCheck()
        '品名
        Me.txtHinNm.Text = .HinNm_Like
        '件名
        Me.txtKenmei.Text = .Kenmei_Like
        '備考
        Me.txtBikou.Text = .Bikou_Like
        'マーク
        Select Case .Mark
          Case enmMark.MarkOn
            Me.radMarkOn.Checked = True
          Case enmMark.MarkOff
            Me.radoMarkOff.Checked = True
          Case Else
            Me.radMarkAll.Checked = True
        End Select
        '入力者
        Me.txtInpman.Text = .Inpman
        Me.txtInpman.CdCheck()
        '宛先を納入先で印刷する
        Me.chkPrintAtesaki.Checked = .printAtesaki
        '金額を印字する
        Me.chkPrintKin.Checked = .printKin
        '売上日を印字する
        Me.chkPrintDenYmd.Checked = .printDenYmd
        '得意先の設定に従う
        Me.chkTokskNhnPrnType.Checked = .TokskNhnPrn

        ' Needed even though setting Checked above fires chkSelectNhnPrnType_CheckedChanged. That
        ' event does not fire when the value is unchanged, so the combo state is set explicitly
        ' here.
        If .TokskNhnPrn Then
          Me.cboNhnPrnType.Enabled = False
        Else
          Me.cboNhnPrnType.Enabled = True
        End If

        '納品書種類
        Select Case .NhnPrnFl
          ' Common and any unknown value both select the first entry.
          Case FKDef.genmNhnPrnFl.Common
            Me.cboNhnPrnType.SelectedIndex = 0
          Case FKDef.genmNhnPrnFl.WithSeq
            Me.cboNhnPrnType.SelectedIndex = 1
          Case Else
            Me.cboNhnPrnType.SelectedIndex = 0
        End Select
        '得意先コード順
        Me.chkSortTokskCd.Checked = .SortTokskCd
        '即伝時にプレビューを表示する
        Me.chkSokudenPreviewOn.Checked = .SokudenPreviewOn
      End With

      intRtn = 0

    Catch ex As Exception
      Dim stackFrame As StackFrame = New StackTrace().GetFrame(0)
      PO_ErrMsg = ex.Message + vbNewLine + vbNewLine + stackFrame.GetMethod().ReflectedType.ToString + vbNewLine + stackFrame.GetMethod().Name
    End Try

    Return intRtn
  End Function

  ''' <summary>
  ''' Copies the controls into m_Joken. In each Select Case True, the first checked radio button
  ''' wins, and when none is checked the group falls back to Nasi (or All for the mark). Returns 0,
  ''' or -255 with PO_ErrMsg set.
  ''' </summary>
  Private Function SetJoken(ByRef PO_ErrMsg As String) As Integer
    'variables declaration
    Dim intRtn As Integer = -255

    Try
      With m_Joken
        '数量小数データ時印字NULL時の表示制御
        Select Case True
          Case radSurDecInjiZero.Checked
            .SurInjiDecZero = enmInjiDecimalZero.Zero
          Case radSurDecInjiSpace.Checked
            .SurInjiDecZero = enmInjiDecimalZero.Space
          Case Else
            .SurInjiDecZero = enmInjiDecimalZero.Nasi
        End Select

        '重量小数データ時印字NULL時の表示制御
        Select Case True
          Case radJurDecInjiZero.Checked
            .JurInjiDecZero = enmInjiDecimalZero.Zero
          Case radJurDecInjiSpace.Checked
            .JurInjiDecZero = enmInjiDecimalZero.Space
          Case Else
            .JurInjiDecZero = enmInjiDecimalZero.Nasi
        End Select

        '単価小数データ時印字NULL時の表示制御
        Select Case True
          Case radTankaDecInjiZero.Checked
            .TankaInjiDecZero = enmInjiDecimalZero.Zero
          Case radTankaDecInjiSpace.Checked
            .TankaInjiDecZero = enmInjiDecimalZero.Space
          Case Else
            .TankaInjiDecZero = enmInjiDecimalZero.Nasi
        End Select

        '商品コード
        .InjiHinCd = Me.chkInjiHinCd.Checked
        '品名２
        .InjiHinNm2 = Me.chkInjiHinNm2.Checked
        '区分記載請求書等保存方式で印刷する
        .injiKubunKisai = Me.chkInjiKubunKisai.Checked
        '登録番号を印刷する
        .injiTaxInvoiceNo = Me.chkInjiTaxInvoiceNo.Checked

        '売上日
        .DenYmdFr = Me.txtDenYmdFr.Text.Trim
        .DenYmdTo = Me.txtDenYmdTo.Text.Trim
        '受注No
        .JyuNoFr = Me.txtJyuNoFr.Text
        .JyuNoTo = Me.txtJyuNoTo.Text
        '得意先名
        .TokskNm_Like = Me.txtTokskNm.Text.Trim
        '納入先
        .NounyuCd = Me.txtNonyuCd.Text.Trim
        '納入先名
        .NounyuNm_Like = Me.txtNonyuNm.Text.Trim
        '事業所
        .JigyouCd = CStr(Me.cboJigyou.SelectedItem.Tag).Trim
        '部課
        .BukaCd = Me.txtBukaCd.Text.Trim
        '担当者
        .TanCd = Me.txtTantoCd.Text.Trim
        '摘要
        .Tekiyou_Like = Me.txtTekiyo.Text.Trim
        '注文先
        .TokskTno_Like = Me.txtTokskTno.Text.Trim
        '商品
        .HinCd = Me.txtHinCd.Text.Trim
        '品名
        .HinNm_Like = Me.txtHinNm.Text.Trim
        '件名
        .Kenmei_Like = Me.txtKenmei.Text.Trim
        '備考
        .Bikou_Like = Me.txtBikou.Text.Trim
        'マーク
        Select Case True
          Case radMarkOn.Checked
            .Mark = enmMark.MarkOn
          Case radoMarkOff.Checked
            .Mark = enmMark.MarkOff
          Case Else
            .Mark = enmMark.All
        End Select
        '入力者
        .Inpman = Me.txtInpman.Text.Trim
        '宛先を納入先で印刷する
        .printAtesaki = Me.chkPrintAtesaki.Checked
        '金額を印字する
        .printKin = Me.chkPrintKin.Checked
        '売上日を印字する
        .printDenYmd = Me.chkPrintDenYmd.Checked
        '得意先の設定に従う
        .TokskNhnPrn = Me.chkTokskNhnPrnType.Checked
        '納品書種類
        .NhnPrnFl = CType(CType(Me.cboNhnPrnType.SelectedItem.Tag, Object).ToString.Trim, FKDef.genmNhnPrnFl)
        '得意先コード順
        .SortTokskCd = Me.chkSortTokskCd.Checked
        '即伝時にプレビューを表示する
        .SokudenPreviewOn = Me.chkSokudenPreviewOn.Checked
      End With

      intRtn = 0

    Catch ex As Exception
      Dim stackFrame As StackFrame = New StackTrace().GetFrame(0)
      PO_ErrMsg = ex.Message + vbNewLine + vbNewLine + stackFrame.GetMethod().ReflectedType.ToString + vbNewLine + stackFrame.GetMethod().Name
    End Try

    Return intRtn
  End Function

  ''' <summary>
  ''' Right-aligns the From order number to width 9 (for example "123" becomes "      123"); longer
  ''' input is not cut. If the To text sorts lower than the padded From, To is overwritten with
  ''' From. An empty To is therefore filled with From, because "" sorts below any padded value.
  ''' </summary>
  Private Sub txtJyuNoFr_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJyuNoFr.Validated
    '---------------------------------------------------------------------------------
    '機能：バリデイト
    'variables declaration
    'constants declaration
    Const HIKI As Integer = 9
    Dim ctl1 As Ctl_GcColorText = txtJyuNoFr
    Dim ctl2 As Ctl_GcColorText = txtJyuNoTo
    'variables initialization
    ctl1.Text = Trim(ctl1.Text)
    ctl1.Text = String.Format("{0, " & HIKI & "}", ctl1.Text)
    If ctl2.Text < ctl1.Text Then
      ctl2.Text = ctl1.Text       'TO<FROMなら、TO=FROMにする
    End If

  End Sub
  ''' <summary>
  ''' Pads To the same way as From, so both have equal width when ErrCheck compares them.
  ''' </summary>
  Private Sub txtJyuNoTo_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJyuNoTo.Validated
    '---------------------------------------------------------------------------------
    '機能：バリデイト
    'variables declaration
    'constants declaration
    Const HIKI As Integer = 9
    Dim ctl As Ctl_GcColorText = txtJyuNoTo
    'variables initialization
    ctl.Text = Trim(ctl.Text)
    ctl.Text = String.Format("{0, " & HIKI & "}", ctl.Text)

  End Sub
  ''' <summary>
  ''' Trim is applied only for the comparison, and the dates are not padded. When To sorts below
  ''' From, To takes From's text.
  ''' </summary>
  Private Sub txtDenYmdFr_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDenYmdFr.Validated
    '---------------------------------------------------------------------------------
    '機能：バリデイト
    Dim ctl1 As Ctl_GcColorDate = txtDenYmdFr
    Dim ctl2 As Ctl_GcColorDate = txtDenYmdTo

    If Trim(ctl2.Text) < Trim(ctl1.Text) Then
      ctl2.Text = ctl1.Text       'TO<FROMなら、TO=FROMにする
    End If

  End Sub
#End Region

#Region "共有項目表示"

  ''' <summary>
  ''' Toggles the shared-settings group by always passing the opposite of the current state.
  ''' </summary>
  Private Sub btnKyouyu_Click(sender As Object, e As EventArgs) Handles btnKyouyu.Click
    DispJoken1(Not m_IsDispJoken1)
  End Sub

  ''' <summary>
  ''' The collapsed height is fixed at 20, so the shift is the expanded height minus 20. Example: a
  ''' designer height of 140 gives 120, so showing the group adds 120 to the form height and moves
  ''' grpJoken2 to grpJoken4 and Panel1 down by 120. The form must be designed with the group
  ''' expanded, and calls must alternate states, or the shift is applied twice.
  ''' </summary>
  Private Sub DispJoken1(PI_IsDisp As Boolean)

    Dim P_HeightDiff As Integer = m_Height_Joken1 - 20

    If PI_IsDisp = True Then

      ' 共有設定を表示する
      grpJoken1.Height = m_Height_Joken1
      btnKyouyu.Text = "非表示"

      'フォームの高さを変更
      Me.Height += P_HeightDiff

      '各コントロール位置を下に下げる
      grpJoken2.Location = New Point(grpJoken2.Location.X, grpJoken2.Location.Y + P_HeightDiff)
      grpJoken3.Location = New Point(grpJoken3.Location.X, grpJoken3.Location.Y + P_HeightDiff)
      grpJoken4.Location = New Point(grpJoken4.Location.X, grpJoken4.Location.Y + P_HeightDiff)
      Panel1.Location = New Point(Panel1.Location.X, Panel1.Location.Y + P_HeightDiff)

      m_IsDispJoken1 = True

    Else

      ' 共有設定を非表示にする
      grpJoken1.Height = 20
      btnKyouyu.Text = "表示"

      'フォームの高さを変更
      Me.Height -= P_HeightDiff

      '各コントロール位置を上に上げる
      grpJoken2.Location = New Point(grpJoken2.Location.X, grpJoken2.Location.Y - P_HeightDiff)
      grpJoken3.Location = New Point(grpJoken3.Location.X, grpJoken3.Location.Y - P_HeightDiff)
      grpJoken4.Location = New Point(grpJoken4.Location.X, grpJoken4.Location.Y - P_HeightDiff)
      Panel1.Location = New Point(Panel1.Location.X, Panel1.Location.Y - P_HeightDiff)

      m_IsDispJoken1 = False

    End If

  End Sub

#End Region

#Region "都度指定"
  ''' <summary>
  ''' 納品書種類チェック時
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub chkSelectNhnPrnType_CheckedChanged(sender As Object, e As EventArgs) Handles chkTokskNhnPrnType.CheckedChanged
    '-----------------------------------------------------------------------------
    '機能：納品書タイプチェック処理
    'PARAM：なし
    'RETURN：なし
    '-----------------------------------------------------------------------------
    If Me.chkTokskNhnPrnType.Checked = True Then
      Me.cboNhnPrnType.Enabled = False
    Else
      Me.cboNhnPrnType.Enabled = True
    End If
  End Sub
  ''' <summary>
  ''' 請求書等区分記載方式印刷チェック時
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub chkInjiKubunKisai_CheckedChanged(sender As Object, e As EventArgs) Handles chkInjiKubunKisai.CheckedChanged
    'variables declaration
    Dim strErrMsg As String = ""

    Try
      ' Both branches leave the amount box checked, but only the unchecked branch re-enables it.
      ' This handler also fires when InitControl sets this box. InitControl then assigns
      ' chkPrintKin from m_Joken, so the stored value is what shows, though the box stays disabled
      ' while this one is checked.
      If chkInjiKubunKisai.Checked Then
        '区分記載請求書等保存方式で印刷
        '#1854 返品を含む売上を印字時は、金額を印字する固定
        Me.chkPrintKin.Checked = True
        Me.chkPrintKin.Enabled = False
      Else
        Me.chkPrintKin.Checked = True
        Me.chkPrintKin.Enabled = True
      End If
      Exit Sub

    Catch ex As Exception
      Dim stackFrame As StackFrame = New StackTrace().GetFrame(0)
      strErrMsg = ex.Message + vbNewLine + vbNewLine + stackFrame.GetMethod().ReflectedType.ToString + vbNewLine + stackFrame.GetMethod().Name
    Finally
      If strErrMsg <> "" Then
        MessageBox.Show(strErrMsg, "納品書", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ' Marks the dialog result as Abort after an unexpected error in this handler.
        Me.DialogResult = DialogResult.Abort
      End If
    End Try
  End Sub

#End Region

End Class

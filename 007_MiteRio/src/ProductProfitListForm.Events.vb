' Sets up and drives the product profit list form: restoring saved settings, filling the
' report-type list and default period, and saving settings again on close. The constructor reads
' each setting from the program's ini file under the form's name; the FormClosing handler writes
' the same keys back, so the two must be kept in step. The constructor, Load, the F1 key and the
' report-type change handler all go through Try/Finally blocks or direct calls that show errors in
' a message box titled with the form's name.
Imports FarPoint.Win.Spread
Imports AdvanceSoftware.VBReport8
Imports GrapeCity.Win.Editors

Partial Public Class ProductProfitListForm
    Inherits FRM_COM01_001

    Private m_prtJoken As New System.Text.StringBuilder()

#Region " 変数 "
#End Region

    Dim PrevStockQtyTotal As Decimal = 0
    Dim PrevStockAmountTotal As Decimal = 0
    Dim _purchaseQtyTotal As Decimal = 0
    Dim _purchaseAmountTotal As Decimal = 0
    Dim _receiptQtyTotal As Decimal = 0
    Dim _receiptAmountTotal As Decimal = 0
    Dim m_Uri_Sur_Kei As Decimal = 0
    Dim m_Uri_Kin_Kei As Decimal = 0
    Dim _productionQtyTotal As Decimal = 0
    Dim _productionAmountTotal As Decimal = 0
    Dim CurrStockQtyTotal As Decimal = 0
    Dim CurrStockAmountTotal As Decimal = 0
    Dim m_Genka_Kei As Decimal = 0
    Dim m_Soneki_Kei As Decimal = 0
    Dim m_Ritu_Kei As Decimal = 0


#Region "フォームイベント"
    Public Sub New()
        InitializeComponent()

        ' buff is reused for every ini read, so each Com05_IniGet call overwrites the value from
        ' the previous key.
        Dim ErrMsg As String = ""
        Dim buff As String = ""

        Try
            'フォームのタイトル
            Me.Text = Me.lblFrmTitle.Text
            'パネルを隠す
            Me.pnl1.Visible = False
            Me.pnl1.Dock = DockStyle.Fill

            'ini_前回ウィンドウサイズの取得
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "WindowState", buff) = 0& And buff <> "" Then
                '最大化の場合
                If buff = CStr(FormWindowState.Maximized) Then
                    ' When the saved state is maximized, the stored width, height, top and left
                    ' are not applied.
                    Me.WindowState = FormWindowState.Maximized
                ElseIf buff <> CStr(FormWindowState.Minimized) Then
                    ' Reached only when the saved state is neither maximized nor minimized, so a
                    ' form closed while minimized reopens with its designer size and position. A
                    ' non-numeric stored value makes CInt throw, and the Catch block then aborts
                    ' the form.
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", buff) = 0& And buff <> "" Then
                        Me.Width = CInt(buff)
                    End If
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", buff) = 0& And buff <> "" Then
                        Me.Height = CInt(buff)
                    End If
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenTop", buff) = 0& And buff <> "" Then
                        Me.Top = CInt(buff)
                    End If
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", buff) = 0& And buff <> "" Then
                        Me.Left = CInt(buff)
                    End If
                End If
            End If

            '前回のプレビューチェック
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Preview", buff) = 0& And buff = "0" Then
                ' Preview stays checked unless the stored value is exactly "0", so a missing key
                ' means preview on.
                Me.chkPreview.Checked = False
            Else
                Me.chkPreview.Checked = True
            End If

            ' The Excel template file name is built from the program ID and program name, for
            ' example ID "X" and name "Y" give "FkHb_ListFmtX_Y.xlsx".
            m_ExcelTemplateNm = "FkHb_ListFmt" & gstrPgID & _
                                "_" & gstrPgNm & ".xlsx"

            ' The six classification entries take indexes 0 to 5 and the product-code entry is
            ' index 6, which the SelectedIndexChanged handler depends on.
            With Me.ReportTypeCombo
                'リストのクリア
                .Items.Clear()
                .AddList(gstrHIN_BNR1 & "別", "")
                .AddList(gstrHIN_BNR2 & "別", "")
                .AddList(gstrHIN_BNR3 & "別", "")
                .AddList(gstrHIN_BNR4 & "別", "")
                .AddList(gstrHIN_BNR5 & "別", "")
                .AddList(gstrHIN_BNR6 & "別", "")
                .AddList("商品ｺｰﾄﾞ別", "")
            End With

            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "NyuSyu", buff) = 0& And buff = "1" Then
                m_Joken.NyuSyu = True
            Else
                m_Joken.NyuSyu = False
            End If
            '前回表示していた帳表種
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "TyohyoSyu", buff) = 0& And buff <> "" Then
                ' The saved index is applied directly, so a value outside 0 to 6 throws and is
                ' reported through the Catch block.
                Me.ReportTypeCombo.SelectedIndex = CInt(buff)
            Else
                Me.ReportTypeCombo.SelectedIndex = 0
            End If

            'レイアウト
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Layout", buff) = 0& And buff = "1" Then
                ' Only "1" selects the Sales layout; a missing key or any other value falls back
                ' to Keiri.
                m_Joken.Reyout = Reyout.Sales
            Else
                m_Joken.Reyout = Reyout.Keiri
            End If

            'ZERO除外
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "JogaiZero", buff) = 0& And buff = "1" Then
                m_Joken.JogaiZero = True
            Else
                m_Joken.JogaiZero = False
            End If

            '利率
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "chkRitu", buff) = 0& And buff = "1" Then
                m_Joken.Ritubasui = True
            Else
                m_Joken.Ritubasui = False

                m_Joken.RituSwitch = RituSwitch.Over
            End If

            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "txtRitu", buff) = 0& And buff <> "" Then
                ' A non-empty but non-numeric value throws here; a missing key gives a rate of 0.
                m_Joken.Ritu = CInt(buff)
            Else
                m_Joken.Ritu = 0
            End If

            ' Stored "0" means Over and any other non-empty value means Under, and a missing key
            ' also gives Under.
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "RituSwitch", buff) = 0& And buff <> "" Then
                If buff = "0" Then
                    m_Joken.RituSwitch = RituSwitch.Over
                Else
                    m_Joken.RituSwitch = RituSwitch.Under
                End If
            Else
                m_Joken.RituSwitch = RituSwitch.Under
            End If

            '並び順
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Sort", buff) = 0& And buff <> "" Then
                ' "0" selects code order, "1" selects loss/profit amount, and any other stored
                ' value selects loss/profit rate; a missing key gives code order.
                Select Case buff
                    Case "0"
                        m_Joken.Sort = Sort.ByCode
                    Case "1"
                        m_Joken.Sort = Sort.SonekiKin
                    Case Else
                        m_Joken.Sort = Sort.SonekiRitu

                End Select
            Else
                m_Joken.Sort = Sort.ByCode
            End If

            'Coolバー一旦消す
            Me.pnl1.SendToBack()
            Me.pnlFoot.SendToBack()
            Me.pnlTitle.SendToBack()

            'スプレッドコンバートでスプレッドが追加されるのを隠す
            Me.spdMain.Visible = False
            'スプレッドを変更
            Me.spdMain.Dock = DockStyle.Fill

            '列項目の定義
            If Me.SetSpdDefine() <> 0 Then Exit Sub

            '会計期間データの設定
            Me.txtKikanFr.Text = Now.ToString("yyyyMM", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "01"
            ' The start date is the first day of the current month as yyyyMMdd, using invariant
            ' culture so the digits do not depend on the user's locale. The end date is
            ' Com06_99toDD's result for the same month with day "99".
            Me.txtKikanTo.Text = Com06_99toDD(Me.txtKikanFr.Text.Substring(0, 6) & "99")

            '品目ｺｰﾄﾞFrの初期値
            Me.txtHinCdFr.Text = ""
            Me.txtHinCdFr.CdCheck()

            '品目ｺｰﾄﾞToの初期値
            Me.txtHinCdTo.Text = ""
            Me.txtHinCdTo.CdCheck()

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is the current method, so the message names this
            ' constructor and its type.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString() _
               & vbCrLf & sf.GetMethod().Name
            ' Exit Sub inside Catch still runs the Finally block, which shows the message and sets
            ' DialogResult to Abort.
            Exit Sub
        Finally
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Registers the program and handle for scheduled execution, sets shortcuts, then puts the
    ''' screen in Init mode. If registration returns a negative value, the handler stops before the
    ''' shortcuts and mode are set, and Finally reports whatever text ErrMsg holds.
    ''' </summary>
    Private Sub FRM_LZ21_001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ErrMsg As String = ""
        Try
            '定期実行用オブジェクト登録
            If FK01_UpdateActivePG(gstrPgID, Me.Handle, ErrMsg) < 0 Then Exit Sub

            'ショートカットキーの設定
            SetShortcuts(Me, Me.GcShortcut1, Nothing, True)

            '画面のモードの設定
            Me.SubChangeMode(MyMode.Init)
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString() _
               & vbCrLf & sf.GetMethod().Name
        Finally
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "商品損益一覧表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Any captured error switches the screen to InitErr mode instead of leaving it in
                ' Init.
                Me.SubChangeMode(MyMode.InitErr)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes back the keys the constructor reads. Size and position are saved even when the form
    ''' is maximized, although the constructor ignores them in that state.
    ''' </summary>
    Private Sub FRM_LZ21_001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles MyBase.FormClosing
        'ウィンドウステータス
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "WindowState", CInt(Me.WindowState))
        '画面の幅
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", Me.Width)
        '画面の高さ
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", Me.Height)
        '画面の上
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenTop", Me.Top)
        '画面の左
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", Me.Left)
        'プレビューチェック
        If Me.chkPreview.Checked Then
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Preview", "1")
        Else
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Preview", "0")
        End If

        'レイアウト
        If m_Joken.Reyout = Reyout.Sales Then
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Layout", "1")
        Else
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Layout", "0")
        End If

        'ZERO除外
        If m_Joken.JogaiZero = True Then
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "JogaiZero", "1")
        Else
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "JogaiZero", "0")
        End If

        '利率フラグ
        If m_Joken.Ritubasui Then
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "chkRitu", "1")
        Else
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "chkRitu", "0")
        End If

        ' Ritu and the enum values are written as integers, and the constructor parses them back
        ' with CInt or compares them with "0" and "1".
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "txtRitu", m_Joken.Ritu)
        'セレクトレインジ
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "RituSwitch", CInt(m_Joken.RituSwitch))

        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Sort", CInt(m_Joken.Sort))

        '選択していた帳票種を保存する
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "TyohyoSyu", CInt(m_Joken.Tyohyo))
    End Sub

    '**+******************************************************************************
    '* %機能     : キーダウンイベント
    '**-******************************************************************************
    Private Sub FRM_LZ21_001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' While a custom control's dropdown is open, the form ignores keys so they stay with the
        ' dropdown.
        If GetCustomControlIsDroppedDown(Me.ActiveControl) Then Exit Sub

        If Me.Enabled = False Then Exit Sub

        '**** システムキーの処理 ****
        Select Case e.KeyCode

            Case Keys.F1
                e.Handled = True
                ' The search handler is called with Nothing for sender and e, so it must not rely
                ' on either argument.
                Me.btnSearch_Click(Nothing, Nothing)

        End Select
    End Sub

    Private Sub cboHozonList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportTypeCombo.SelectedIndexChanged
        ' Index 6 is the product-code entry added last in the constructor; only that report type
        ' accepts a code range.
        If Me.ReportTypeCombo.SelectedIndex = 6 Then
            '商品ｺｰﾄﾞ別のときのみ有効
            Me.txtHinCdFr.ReadOnly = False
            Me.txtHinCdTo.ReadOnly = False
            Me.txtHinCdFr.TabStop = True
            Me.txtHinCdTo.TabStop = True
        Else
            Me.txtHinCdFr.ReadOnly = True
            Me.txtHinCdTo.ReadOnly = True
            Me.txtHinCdFr.TabStop = False
            Me.txtHinCdTo.TabStop = False
            ' Clearing the codes and their displayed names leaves no range from the product-code
            ' report behind once the fields are read-only.
            Me.txtHinCdFr.Text = ""
            Me.txtHinCdTo.Text = ""
            Me.ItemNameFrom.Text = ""
            Me.ItemNameTo.Text = ""
        End If
    End Sub

#End Region


End Class

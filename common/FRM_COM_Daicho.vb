Imports FarPoint.Win.Spread

''' <summary>
''' 台帳の画面の共通部分。条件（期間・倉庫・倉庫事業所・品区分1～5・除外の指定）、検索ボタン（F1）と
''' 台帳のシート spdMain を持つ。派生画面は InitializeComponent の後に InitDaicho を呼び、条件の表示（ShowJoken）、
''' 条件の取得（SetJoken）と台帳の行（SetLedger）を受け持つ。
''' </summary>
Partial Public Class FRM_COM_Daicho

    ''' <summary>
    ''' Named styles registered on spdMain by SetSpdDefine: the text style goes on every column,
    ''' then the quantity and unit-price styles are laid over chosen columns.
    ''' </summary>
    Private Const C_STYLENAME_TEXT As String = "styText"
    Private Const C_STYLENAME_SUR As String = "stySur"
    Private Const C_STYLENAME_TANKA As String = "styTanka"

    ''' <summary>メッセージの題（プログラムの C_MSGBOX_TITLE）</summary>
    Private m_MsgTitle As String

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' 画面の初期化（派生画面の InitializeComponent の後）：画面名、倉庫事業所と派生画面の一覧（SetCombo）、
    ''' 品区分の名、台帳のシート（列見出し PI_Titles・幅 PI_Widths、単価の列 PI_TankaCol、数量の列
    ''' PI_SurColFr～PI_SurColTo）、条件の表示（ShowJoken）。誤りはメッセージを表示し、画面は開かない（Abort）。
    ''' </summary>
    Protected Sub InitDaicho(ByVal PI_MsgTitle As String, ByVal PI_Titles() As String, ByVal PI_Widths() As Integer,
                             ByVal PI_TankaCol As Integer, ByVal PI_SurColFr As Integer, ByVal PI_SurColTo As Integer)
        ' Stored before anything can fail, because the Finally block needs it as the message
        ' title.
        m_MsgTitle = PI_MsgTitle
        Dim retMsg As String = ""
        Try
            Me.Text = lblFrmTitle.Text
            ' A negative result leaves its message in retMsg. Exit Try skips the remaining setup,
            ' and Finally shows the message and sets Abort.
            If FK04_SetCombo_Jigyou(True, retMsg, cboJigyou) < 0 Then Exit Try
            SetCombo()
            lblHinKbn1.Text = gstrHIN_KBN1
            lblHinKbn2.Text = gstrHIN_KBN2
            lblHinKbn3.Text = gstrHIN_KBN3
            lblHinKbn4.Text = gstrHIN_KBN4
            lblHinKbn5.Text = gstrHIN_KBN5
            ' Same pattern: a failed style registration stops the setup before ShowJoken runs.
            If SetSpdDefine(PI_Titles, PI_Widths, PI_TankaCol, PI_SurColFr, PI_SurColTo, retMsg) < 0 Then Exit Try
            ShowJoken()
        Catch ex As Exception
            ' TargetSite.Name adds the name of the method that threw.
            retMsg = ex.Message & vbNewLine & vbNewLine & ex.TargetSite.Name
        Finally
            If retMsg <> "" Then
                MessageBox.Show(retMsg, m_MsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    ''' <summary>派生画面の条件の一覧を作る（倉庫事業所の一覧の後）</summary>
    Protected Overridable Sub SetCombo()
    End Sub

    ''' <summary>m_Joken を画面に表示する（派生画面。共通の条件は ShowJokenCom）</summary>
    Protected Overridable Sub ShowJoken()
    End Sub

    ''' <summary>画面の条件を確かめて m_Joken に入れる（派生画面。CheckKikan、SetJokenCom）。誤りはその欄に移ってメッセージ、-1。</summary>
    Protected Overridable Function SetJoken(ByRef PO_ErrMsg As String) As Integer
        ' The base accepts any conditions; derived screens override this.
        Return 0
    End Function

    ''' <summary>台帳を読んでシートを作り直す（派生画面）。読めなければメッセージ、-255。</summary>
    Protected Overridable Function SetLedger(ByRef PO_ErrMsg As String) As Integer
        Return 0
    End Function

    Private Sub FRM_COM_Daicho_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim retMsg As String = ""
        ' 商品在庫一覧表は、この画面のウィンドウが登録されるのを待っている
        FK01_UpdateActivePG(gstrPgID, Me.Handle, retMsg)
        ' Every function button of SyoriBtnIdxCom is set unusable, so the screen searches only
        ' through btnSearch and F1.
        For Each idx As SyoriBtnIdxCom In [Enum].GetValues(GetType(SyoriBtnIdxCom))
            SyoriBtnChg(idx, SyoriBtnState.OutOfUse)
        Next
        If retMsg <> "" Then MessageBox.Show(retMsg, m_MsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Private Sub FRM_COM_Daicho_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' Me.Enabled is False while btnSearch_Click runs, so F1 pressed during a search is
        ' ignored. Handled keeps the key from going further.
        If e.KeyCode = Keys.F1 AndAlso Me.Enabled Then
            e.Handled = True
            btnSearch_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>台帳のシート：列見出し、数量・単価の書式</summary>
    Private Function SetSpdDefine(ByVal PI_Titles() As String, ByVal PI_Widths() As Integer, ByVal PI_TankaCol As Integer,
                                  ByVal PI_SurColFr As Integer, ByVal PI_SurColTo As Integer, ByRef PO_ErrMsg As String) As Integer
        ' Any non-zero result from a style helper becomes -255, with its message left in
        ' PO_ErrMsg.
        If AddNamedStyle_Text(spdMain, C_STYLENAME_TEXT, PO_ErrMsg) <> 0 Then Return -255
        If AddNamedStyle_Currency(spdMain, C_STYLENAME_SUR, gKetaSUR_SYOSU_DISP, -9999999999.0, 9999999999.0, True, PO_ErrMsg) <> 0 Then Return -255
        If AddNamedStyle_Currency(spdMain, C_STYLENAME_TANKA, gKetaTANKA_SYOSU_DISP, -999999999.0, 999999999.0, True, PO_ErrMsg) <> 0 Then Return -255
        With spdMain.Sheets(0)
            ' Rows are cleared and one column is made per title. PI_Widths is read at the same
            ' indexes, so it must be at least as long as PI_Titles.
            .RowCount = 0
            .ColumnCount = PI_Titles.Length
            .RowHeader.Visible = False
            For c As Integer = 0 To PI_Titles.Length - 1
                .ColumnHeader.Cells(0, c).Text = PI_Titles(c)
                .Columns(c).Width = PI_Widths(c)
                .Columns(c).StyleName = C_STYLENAME_TEXT
            Next
            ' The unit-price and quantity styles replace the text style set in the loop. For
            ' example, PI_TankaCol 5 with PI_SurColFr 6 to PI_SurColTo 8 styles columns 5 to 8 as
            ' numbers.
            .Columns(PI_TankaCol).StyleName = C_STYLENAME_TANKA
            For c As Integer = PI_SurColFr To PI_SurColTo
                .Columns(c).StyleName = C_STYLENAME_SUR
            Next
        End With
        Return 0
    End Function

    ''' <summary>共通の条件を画面に表示する（期間がなければ今月にする）</summary>
    Protected Sub ShowJokenCom(ByRef PIO_KikanFr As String, ByRef PIO_KikanTo As String, ByVal PI_SoukoCd As String, ByVal PI_SokJigyouCd As String,
                               ByVal PI_HinKbn1 As String, ByVal PI_HinKbn2 As String, ByVal PI_HinKbn3 As String, ByVal PI_HinKbn4 As String, ByVal PI_HinKbn5 As String,
                               ByVal PI_Jogai_Hassei0 As Boolean, ByVal PI_Jogai_StartZan0 As Boolean, ByVal PI_Jogai_EndZan0 As Boolean, ByVal PI_Jogai_All0 As Boolean)
        ' An empty start becomes the first day of the current month, as yyyyMM01 text. Both dates
        ' are ByRef, so the defaults also go back to the caller's fields.
        If PIO_KikanFr = "" Then PIO_KikanFr = Now.ToString("yyyyMM", Globalization.DateTimeFormatInfo.InvariantInfo) & "01"
        ' The end takes the start's year and month with day 99, passed through Com06_99toDD.
        If PIO_KikanTo = "" Then PIO_KikanTo = Com06_99toDD(PIO_KikanFr.Substring(0, 6) & "99")
        txtKikanFr.Text = PIO_KikanFr
        txtKikanTo.Text = PIO_KikanTo
        txtSoukoCd.Text = PI_SoukoCd
        txtSoukoCd.CdCheck()
        Dim ctl As Object = cboJigyou
        FK04_GetComboSelectIndex(ctl, PI_SokJigyouCd, True, 0, 0)
        txtHinKbn1.Text = PI_HinKbn1
        txtHinKbn2.Text = PI_HinKbn2
        txtHinKbn3.Text = PI_HinKbn3
        txtHinKbn4.Text = PI_HinKbn4
        txtHinKbn5.Text = PI_HinKbn5
        chkJogai_Hassei0.Checked = PI_Jogai_Hassei0
        chkJogai_StartZan0.Checked = PI_Jogai_StartZan0
        chkJogai_EndZan0.Checked = PI_Jogai_EndZan0
        chkJogai_All0.Checked = PI_Jogai_All0
    End Sub

    ''' <summary>期間を確かめる。誤りはその欄に移ってメッセージ、-1。</summary>
    Protected Function CheckKikan(ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        If Trim(txtKikanFr.Text) = "" Then
            ActiveControl = txtKikanFr
            PO_ErrMsg = "期間を指定してください"
        ElseIf Trim(txtKikanTo.Text) = "" Then
            ActiveControl = txtKikanTo
            PO_ErrMsg = "期間を指定してください"
        ElseIf txtKikanFr.Text > txtKikanTo.Text Then
            ActiveControl = txtKikanTo
            PO_ErrMsg = "期間の範囲指定が不正です"
        End If
        ' Each of the three checks puts focus on the field at fault before -1 is returned.
        If PO_ErrMsg <> "" Then Return -1
        Return 0
    End Function

    ''' <summary>画面の共通の条件を m_Joken の項目に入れる</summary>
    Protected Sub SetJokenCom(ByRef PO_KikanFr As String, ByRef PO_KikanTo As String, ByRef PO_SoukoCd As String, ByRef PO_SokJigyouCd As String,
                              ByRef PO_HinKbn1 As String, ByRef PO_HinKbn2 As String, ByRef PO_HinKbn3 As String, ByRef PO_HinKbn4 As String, ByRef PO_HinKbn5 As String,
                              ByRef PO_Jogai_Hassei0 As Boolean, ByRef PO_Jogai_StartZan0 As Boolean, ByRef PO_Jogai_EndZan0 As Boolean, ByRef PO_Jogai_All0 As Boolean)
        PO_KikanFr = Trim(txtKikanFr.Text)
        PO_KikanTo = Trim(txtKikanTo.Text)
        PO_SoukoCd = Trim(txtSoukoCd.Text)
        ' The code is taken from the selected item's Tag; with nothing selected it is "".
        PO_SokJigyouCd = If(cboJigyou.SelectedItem Is Nothing, "", CStr(cboJigyou.SelectedItem.Tag))
        PO_HinKbn1 = Trim(txtHinKbn1.Text)
        PO_HinKbn2 = Trim(txtHinKbn2.Text)
        PO_HinKbn3 = Trim(txtHinKbn3.Text)
        PO_HinKbn4 = Trim(txtHinKbn4.Text)
        PO_HinKbn5 = Trim(txtHinKbn5.Text)
        PO_Jogai_Hassei0 = chkJogai_Hassei0.Checked
        PO_Jogai_StartZan0 = chkJogai_StartZan0.Checked
        PO_Jogai_EndZan0 = chkJogai_EndZan0.Checked
        PO_Jogai_All0 = chkJogai_All0.Checked
    End Sub

    ''' <summary>検索（F1）：条件を読み、台帳を表示する</summary>
    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim retMsg As String = ""
        Try
            ' The form is disabled and the cursor set before any work. Finally restores both, even
            ' when SetJoken or SetLedger throws.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            If SetJoken(retMsg) < 0 Then Exit Try
            ' ShowLedger's result isn't checked here. Its message in retMsg, including the no-data
            ' notice, is what gets shown.
            ShowLedger(retMsg)
        Catch ex As Exception
            retMsg = ex.Message & vbNewLine & vbNewLine & ex.TargetSite.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> "" Then MessageBox.Show(retMsg, m_MsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>台帳を表示する（SetLedger）。行がなければメッセージ、15。</summary>
    Private Function ShowLedger(ByRef PO_ErrMsg As String) As Integer
        ' A negative result from SetLedger becomes -255 and keeps its message.
        If SetLedger(PO_ErrMsg) < 0 Then Return -255
        Dim sv As SheetView = spdMain.Sheets(0)
        If sv.RowCount = 0 Then
            PO_ErrMsg = "該当するデータがありません"
            ' 15 is not negative, but the message alone is enough for btnSearch_Click to show it.
            Return 15
        End If
        ' Moves the active cell to the first row and column.
        sv.SetActiveCell(0, 0)
        Return 0
    End Function

    ''' <summary>
    ''' 除外の指定（SetJoken で m_Joken に入れた画面のチェック）でその台帳を表示しないとき True：
    ''' 発生ゼロ、期首残ゼロ、期末残ゼロ、すべてゼロ。
    ''' </summary>
    Protected Function IsJogai(ByVal PI_Hassei0 As Boolean, ByVal PI_StartZan0 As Boolean, ByVal PI_EndZan0 As Boolean) As Boolean
        ' Each checked box excludes the ledger on its own, while All0 excludes it only when all
        ' three are zero. With only All0 checked and PI_EndZan0 False, the ledger stays.
        If chkJogai_Hassei0.Checked AndAlso PI_Hassei0 Then Return True
        If chkJogai_StartZan0.Checked AndAlso PI_StartZan0 Then Return True
        If chkJogai_EndZan0.Checked AndAlso PI_EndZan0 Then Return True
        Return chkJogai_All0.Checked AndAlso PI_Hassei0 AndAlso PI_StartZan0 AndAlso PI_EndZan0
    End Function

    ''' <summary>数量（DBNull は 0）</summary>
    Protected Shared Function Sur(ByVal PI_Value As Object) As Decimal
        ' Nothing and DBNull both read as 0; any other value goes through CDec.
        If PI_Value Is Nothing OrElse IsDBNull(PI_Value) Then Return 0D
        Return CDec(PI_Value)
    End Function

    ''' <summary>前残・当残の行の色</summary>
    Protected Shared Sub SetGokeiColor(ByVal PI_Sv As SheetView, ByVal PI_Row As Integer)
        ' Colours every column of the row, from 0 to ColumnCount - 1.
        PI_Sv.Cells(PI_Row, 0, PI_Row, PI_Sv.ColumnCount - 1).BackColor = gcolorGokeiBack
        PI_Sv.Cells(PI_Row, 0, PI_Row, PI_Sv.ColumnCount - 1).ForeColor = gcolorGokeiFore
    End Sub

End Class

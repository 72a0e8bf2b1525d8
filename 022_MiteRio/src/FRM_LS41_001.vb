' Purchase-analysis screen: the user picks a period, a report type (ranking or monthly trend), a
' grouping (supplier or product) and an optional classification code, and the form fetches the
' result into the DataSet m_ds, lays it out in the FarPoint spread and can export it to an Excel
' workbook. The condition object m_Joken is filled from the screen just before each fetch and is
' read again by the display and export steps, so export always follows the last fetched
' conditions. A search runs FncErrCheck, then GetJuniData or GetSuiiData, then ShowData_Juni or
' ShowData_Suii, and finally switches to Hyoji mode, which is the only mode that enables F10. F10
' writes a Shift_JIS tab-delimited work file from m_ds and runs a macro in the template workbook
' to build the .xlsx. Window geometry and a few detail settings are stored in the program's ini
' file on closing and read back in the constructor.
Imports System.IO
Imports System.Text
Imports GrapeCity.Win.Editors
Imports FarPoint.Win.Spread

''' <summary>
''' A single progress dialog is shared through MDL_LS41_Main.m_frmSyori; each long step creates it,
''' and whichever Finally block runs first closes it and sets the field back to Nothing.
''' </summary>
Public Class FRM_LS41_001

    '---------------------------------------------
    '   定数定義
    '---------------------------------------------
    'Spreadスタイル名
    Const C_STYLENAME_TEXT As String = "styText"                    '左寄せ文字列
    ''' <summary>
    ''' These four named styles are registered on the spread in SetSpdDefine and assigned per cell
    ''' in ShowData_Juni and ShowData_Suii, so a name used in a cell must first have been registered
    ''' there.
    ''' </summary>
    Const C_STYLENAME_TEXT_RIGHT As String = "styTextRight"         '右寄せ文字列
    Const C_STYLENAME_CURRENCY As String = "styCurrency"            'カレンシー
    Const C_STYLENAME_SUR As String = "stySur"                      '数量スタイル

    '順位表で使うカラムの表示幅
    Const C_JUNI_COLWIDTH_JUNI As Integer = 45          '順位
    Const C_JUNI_COLWIDTH_CD As Integer = 110           '仕入先・商品コード
    Const C_JUNI_COLWIDTH_RM As Integer = 150           '仕入先・商品略名
    Const C_JUNI_COLWIDTH_RITU As Integer = 60          '構成比,累計比,伸率カラムの表示幅

    '推移表で使うカラムの表示幅
    Const C_SUII_COLWIDTH_CD As Integer = 110           '仕入先・商品コード
    Const C_SUII_COLWIDTH_RM As Integer = 150           '仕入先・商品略名
    Const C_SUII_COLWIDTH_KOUMOKU As Integer = 70       '項目
    Const C_SUII_COLWIDTH_KIN As Integer = 117          '金額
    ''' <summary>
    ''' Applied in ShowData_Suii to every generated month column and also to the total and
    ''' monthly-average columns that follow them.
    ''' </summary>
    Const C_COLWIDTH_GATUDO As Integer = 117            '月度

    'ワークテキストファイル名
    Const C_WK_TXTFILE_NM As String = "\wk_仕入分析表.txt"

    'EXCELマクロ名
    Const C_LST_MACRO_NM_JUNI As String = "gSubLS41Juni_MakeExcel"      'マクロ名(順位表用)
    ''' <summary>
    ''' Passed to COM08_RunMacro together with the template workbook; the macro gets the work text
    ''' file path as its only argument and the save path separately.
    ''' </summary>
    Const C_LST_MACRO_NM_SUII As String = "gSubLS41Suii_MakeExcel"      'マクロ名(推移表用)

    '処理モード（画面の状態）
    Private Enum MyMode
        ''' <summary>
        ''' SubChangeMode records the value in m_mode; InitErr hides the condition panel, Init shows
        ''' it, and Hyoji shows the spread and enables F10.
        ''' </summary>
        InitErr = 0             '初期化失敗
        Init = 1                '条件入力
        Hyoji = 2               '表示
    End Enum

    'シート列挙
    Private Enum enmSht
        ''' <summary>
        ''' Sheets 0 and 1 are design-time templates; ShowData_Suii copies sheet 1 for each result
        ''' table, so generated sheets always start at index 2 and are removed from index 2 upward
        ''' before each redraw.
        ''' </summary>
        Juni                                    '順位表
        Suii                                    '推移表
    End Enum
    '順位表項目列挙
    Private Enum enmCol_Juni
        ''' <summary>
        ''' Column indexes of the ranking sheet; ShowData_Juni assigns styles to ranges such as
        ''' GrpCd to Kikaku and KouseiHi to Nobiritu, so reordering members changes which columns
        ''' those ranges cover.
        ''' </summary>
        Juni                                    '順位
        GrpCd                                   '仕入先・商品コード
        GrpRm                                   '仕入先・商品略名
        Kikaku                                  '規格・型番
        KoumokuSel                              '金額 or 数量
        KouseiHi                                '構成比
        RuikeiHi                                '累計比
        Nobiritu                                '伸率
        Zennen                                  '前年
        KoumokuHojo                             '粗利金額 or 仕入金額

        ListEnd                                 '末尾
    End Enum
    '推移表項目列挙
    Private Enum enmCol_Suii
        ''' <summary>
        ''' Column indexes of the trend sheet; ZeroFl, BnrCd and KoumokuCd are hidden on display,
        ''' and Tuki_01 is the first month column, after which the remaining months, the total and
        ''' the monthly average are inserted at run time.
        ''' </summary>
        ZeroFl                                  '数値0フラグ:表示上は0以外が表示された状態 0:0表示 1:0以外表示
        BnrCd                                   '分類コード
        Cd                                      '仕入先・商品コード
        Rm                                      '仕入先・商品略名
        KoumokuCd                               '項目コード
        KoumokuNm                               '項目名
        Tuki_01                                 '先頭月度

        ListEnd                                 '末尾
    End Enum

    '集計対象列挙
    Private Enum enmSyukei
        Sirsk                                   '順位表:仕入先　　推移表:仕入先
        Hin                                     '順位表:商品　    推移表:商品
    End Enum

    '帳票種別
    Private Enum enmTyohyo
        ''' <summary>
        ''' Compared directly with cboTyohyo.SelectedIndex, so the member order must match the order
        ''' in which the constructor adds the combo items.
        ''' </summary>
        Juni                                    '順位表
        Suii                                    '推移表
    End Enum

    Private m_mode As MyMode            '処理モード
    ''' <summary>
    ''' Replaced on each fetch (the previous instance is disposed first); the ranking uses Tables(0)
    ''' only, while the trend produces one table per sheet, and the Excel export reads the same
    ''' DataSet so the file matches the screen.
    ''' </summary>
    Private m_ds As DataSet             '結果取得データセット
    ''' <summary>
    ''' Built in the constructor from gstrPgID and gstrPgNm and looked up under gstrXlsDirNm when
    ''' F10 runs; if that file is absent the export stops with a message.
    ''' </summary>
    Public m_ExcelTemplateNm As String

    ''' <summary>
    ''' Setup order matters: m_Joken.Initialize runs before ReadIni so ini values overlay the
    ''' defaults, the spread styles are registered before any data can be shown, and the date range
    ''' limits are read before the date boxes get their defaults. Any message left in strMSGTITLE is
    ''' shown in Finally and sets DialogResult to Abort.
    ''' </summary>
    Public Sub New()

        '画面を配置されるコンポーネントを初期化
        InitializeComponent()

        Dim strMSGTITLE As String = ""
        Dim strWork As String = ""
        Try

            Text = lblFrmTitle.Text
            pnl1.Visible = False
            pnl1.Dock = DockStyle.Fill

            'ウィンドウ状態復帰
            If Com05_IniGet(gstrMyPgIniFullPath, MyBase.Name, "WindowState", strWork) = 0 And strWork <> "" Then
                If strWork = CStr(FormWindowState.Maximized) Then
                    Me.WindowState = FormWindowState.Maximized 'Minimizedではエラー
                ElseIf strWork <> CStr(FormWindowState.Minimized) Then
                    '画面の大きさ設定
                    If Com05_IniGet(gstrMyPgIniFullPath, MyBase.Name, "GamenWidth", strWork) = 0 And strWork <> "" Then
                        Me.Width = CInt(strWork)
                    End If
                    If Com05_IniGet(gstrMyPgIniFullPath, MyBase.Name, "GamenHeight", strWork) = 0 And strWork <> "" Then
                        Me.Height = CInt(strWork)
                    End If
                    '画面の位置設定
                    If Com05_IniGet(gstrMyPgIniFullPath, MyBase.Name, "GamenTop", strWork) = 0 And strWork <> "" Then
                        Me.Top = CInt(strWork)
                    End If
                    If Com05_IniGet(gstrMyPgIniFullPath, MyBase.Name, "GamenLeft", strWork) = 0 And strWork <> "" Then
                        Me.Left = CInt(strWork)
                    End If
                End If
            End If

            '帳票テンプレート名
            m_ExcelTemplateNm = "FkHb_ListFmt" & gstrPgID & "_" & gstrPgNm & ".xlsm"

            '初期化
            m_Joken.Initialize()

            '前回値の読込み
            Call ReadIni()

            'パネルの大きさは一番後ろへ
            pnl1.SendToBack()

            '無効なパネルは後ろへ
            pnlFoot.SendToBack()
            pnlTitle.SendToBack()

            'スプレッドは先に初期化しておく
            spdMain.Visible = False                                         '初期化の様子を見えないように
            spdMain.Dock = DockStyle.Fill                                   'スプレッドは非表示でも埋める

            'スプレッド初期化
            If Me.SetSpdDefine() <> 0 Then
                ' SetSpdDefine shows its own message on failure, so strMSGTITLE stays empty here
                ' and Finally neither repeats the message nor sets Abort.
                Exit Sub
            End If

            Dim strKessanYmd As String = ""
            Dim typHanbInfo As gtypHanbInfo
            Dim dsHanb As New DataSet
            ' The lower bound of the selectable period is taken from FROM_YMD of the last row and
            ' the upper bound from TO_YMD of the first row, so the table's row order decides the
            ' range shown in lblYmdHani and used as the date boxes' limits.
            If FK01_GetHanbInfoAll(dsHanb, strMSGTITLE) <> 0 Then
                'データセット破棄
                If IsNothing(dsHanb) = False Then
                    dsHanb.Dispose()
                End If
                Exit Sub
            End If
            Dim strFrYmd As String
            Dim strToYmd As String
            With dsHanb.Tables(0)
                ' The yyyyMMdd string is turned into a number and formatted with "####/##/##", so
                ' an eight-digit value becomes four digits, slash, two digits, slash, two digits.
                strFrYmd = Format(CInt(.Rows(.Rows.Count - 1).Item("FROM_YMD")), "####/##/##")
                strToYmd = Format(CInt(.Rows(0).Item("TO_YMD")), "####/##/##")
            End With
            dsHanb.Dispose()
            lblYmdHani.Text = "(指定可能範囲:" & ControlChars.CrLf & strFrYmd & "～" & strToYmd & ")"

            ' Today's date gives a settlement date, and that settlement date's period supplies
            ' FROM_YMD, which becomes the default start of the period.
            If FK01_CalcKessanYmd(Now().ToString("yyyyMMdd", System.Globalization.DateTimeFormatInfo.InvariantInfo), strKessanYmd) <> 0 Then
                strMSGTITLE = "決算年月日の取得に失敗しました"
                Exit Sub
            End If
            If FK01_GetHanbInfo(strKessanYmd, typHanbInfo, strMSGTITLE) <> 0 Then
                Exit Sub
            End If

            txtKikanFr.Text = typHanbInfo.FROM_YMD      '当月度の開始日

            txtKikanFr.orgMaxValue = strToYmd           '最大日付
            txtKikanFr.orgMinValue = strFrYmd           '最低日付

            ' The current year and month with day part "99" are passed to Com06_99toDD, and its
            ' result becomes the default end date.
            txtKikanTo.Text = Com06_99toDD(Now().ToString("yyyyMM", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "99")

            txtKikanTo.orgMaxValue = strToYmd           '最大日付
            txtKikanTo.orgMinValue = strFrYmd           '最低日付

            ' cboTyohyo's index is set before cboSyukei's because the cboSyukei handler checks
            ' cboTyohyo.SelectedIndex = 0 to decide whether the quantity radio can be enabled;
            ' both assignments raise the SelectedIndexChanged handlers that set the date formats
            ' and the sort list.
            cboTyohyo.Items.Clear()
            cboTyohyo.Items.Add("順位表")
            cboTyohyo.Items.Add("推移表")
            cboSyukei.Items.Clear()
            cboSyukei.Items.Add("仕入先")
            cboSyukei.Items.Add("商品")
            cboTyohyo.SelectedIndex = 0
            cboSyukei.SelectedIndex = 0

            txtBassui.Text = ""
            txtBassui.CdCheck()

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is the current method, so the message carries the
            ' exception text plus this method's declaring type and name.
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try

    End Sub

    ''' <summary>
    ''' FK01_UpdateActivePG returning a negative value ends Load; only when a message was set does
    ''' Finally show it and switch to InitErr, otherwise the mode is left as it was.
    ''' </summary>
    Private Sub FRM_LS41_001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim strMSGTITLE As String = ""
        Try

            If FK01_UpdateActivePG(gstrPgID, Me.Handle, strMSGTITLE) < 0 Then
                Exit Sub
            End If

            'ショートカットの設定
            Call SetShortcuts(Me, GcShortcut1, Nothing, True)

            '初期処理モード
            Call SubChangeMode(MyMode.Init)         'ボタン制御も行うのでモードチェンジの際はサブルーチンを使用

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Call SubChangeMode(MyMode.InitErr)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Geometry is saved on every close, including Width and Height when maximized, but the
    ''' constructor applies those values only when the saved state is neither maximized nor
    ''' minimized.
    ''' </summary>
    Private Sub FRM_LS41_001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Windows情報
        Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "WindowState", Me.WindowState)
        Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "GamenWidth", Me.Width)
        Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "GamenHeight", Me.Height)
        Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "GamenTop", Me.Top)
        Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "GamenLeft", Me.Left)

        Call WriteIni()

    End Sub

    ''' <summary>
    ''' Enter moves focus along the condition fields and F1 runs the search; nothing is done while a
    ''' custom drop-down is open or while the form is disabled during processing.
    ''' </summary>
    Private Sub FRM_LS41_001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If GetCustomControlIsDroppedDown(Me.ActiveControl) = True Then
            Exit Sub
        End If
        If Me.Enabled = False Then
            Exit Sub
        End If

        Select Case e.KeyCode
            Case Keys.Enter
                Dim strControlName As String = ""
                'Enter
                strControlName = Me.ActiveControl.Name
                Select Case strControlName
                    Case "txtBassui"
                        e.Handled = True
                        ' Index 0 is the ranking report, the only one where the amount/quantity
                        ' radios are visible, so focus goes to the checked radio; for the trend
                        ' report it goes straight to the search button.
                        If cboTyohyo.SelectedIndex = 0 Then
                            If radKin.Checked Then
                                Me.ActiveControl = radKin
                            Else
                                Me.ActiveControl = radSur
                            End If
                        Else
                            Me.ActiveControl = btnSearch
                        End If
                    Case "radKin", "radSur"
                        e.Handled = True
                        Me.ActiveControl = btnSearch
                    Case Else
                        Exit Sub
                End Select
            Case Keys.F1                                    '検索
                ' The handler does not read sender or e, so passing Nothing runs the same search
                ' as a button click.
                e.Handled = True
                Call btnSearch_Click(Nothing, Nothing)
            Case Else

        End Select

    End Sub

#Region "スプレッドコントロール"
    ''' <summary>
    ''' Returns 0 once every sheet setting and named style is in place; any failed style
    ''' registration leaves -255, and the message is shown here before returning.
    ''' </summary>
    Private Function SetSpdDefine() As Integer

        Dim strMSGTITLE As String = ""
        Dim intRtn As Integer = -255

        Try

            spdMain.TabStripPlacement = FarPoint.Win.Spread.TabStripPlacement.Bottom
            '定番処理
            Call SpdComm.SetFocusIndicator(spdMain)
            Call SpdComm.ChangeInputmap(spdMain)


            With spdMain
                Dim i As Integer
                ' Only the two template sheets exist at this point, and generated trend sheets are
                ' later serialized copies of sheet 1, so they inherit these settings.
                For i = enmSht.Juni To enmSht.Suii
                    .Sheets(i).ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
                    .Sheets(i).OperationMode = OperationMode.Normal
                    .Sheets(i).RowHeader.Visible = False
                Next

                If SpdComm.AddNamedStyle_Text(spdMain, C_STYLENAME_TEXT, strMSGTITLE, 255, True, CellHorizontalAlignment.Left, CellVerticalAlignment.Center) <> 0 Then Exit Try
                If SpdComm.AddNamedStyle_Text(spdMain, C_STYLENAME_TEXT_RIGHT, strMSGTITLE, 255, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center) <> 0 Then Exit Try
                ' Amounts use zero decimal places, while the quantity style below uses
                ' FK01.gKetaSUR_SYOSU_DISP decimals; both accept values between -99999999999999
                ' and 99999999999999.
                If SpdComm.AddNamedStyle_Currency(spdMain, C_STYLENAME_CURRENCY, 0, -99999999999999.0, 99999999999999.0, True, strMSGTITLE, True, True, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.UseRegional) <> 0 Then Exit Try
                If SpdComm.AddNamedStyle_Currency(spdMain, C_STYLENAME_SUR, FK01.gKetaSUR_SYOSU_DISP, -99999999999999.0, 99999999999999.0, True, strMSGTITLE, True, True, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, FarPoint.Win.Spread.CellType.LeadingZero.UseRegional) <> 0 Then Exit Try
            End With

            intRtn = 0

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRtn

    End Function

#End Region

    Private Sub btnSyosai_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyosai.Click

        Dim strMSGTITLE As String = ""
        Dim frmDetail As FRM_LS41_002 = Nothing

        Try

            '画面入力値を設定
            m_Joken.Tyohyo = cboTyohyo.SelectedIndex
            m_Joken.Syukei = cboSyukei.SelectedIndex

            '明細設定画面の表示
            frmDetail = New FRM_LS41_002
            ' Only an OK close re-runs the search so that changed detail settings take effect; any
            ' other result leaves the displayed data unchanged.
            If frmDetail.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            'データの再取得
            btnSearch_Click(Nothing, Nothing)

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
            Me.Enabled = True
            Me.Cursor = Cursors.Default
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If frmDetail IsNot Nothing Then
                frmDetail.Dispose()
                frmDetail = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The form is disabled for the whole run; Finally closes a progress dialog left open by an
    ''' early exit, re-enables the form, shows any message the Syukei step returned through
    ''' strMSGTITLE, and falls back to Init mode whenever the spread is still hidden.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        Dim strMSGTITLE As String = ""
        Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            '入力チェック
            If FncErrCheck() < 0 Then
                Exit Sub
            End If

            ' Hiding the spread first means any failure, empty result or cancel leaves it hidden,
            ' which Finally uses as the signal to return to Init mode.
            spdMain.Visible = False

            If cboTyohyo.SelectedIndex = enmTyohyo.Juni Then                                        '順位表
                If Syukei_Juni(strMSGTITLE) < 0 Then
                    Exit Sub
                End If
            Else                                                                                    '推移表
                If Syukei_Suii(strMSGTITLE) < 0 Then
                    Exit Sub
                End If
            End If

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            Call SubChangeMode(MyMode.Hyoji)

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            Try
                ' Syukei_Juni and Syukei_Suii close the dialog only on success; after a failure or
                ' cancel it is still open and is closed here, with errors from closing ignored.
                If MDL_LS41_Main.m_frmSyori IsNot Nothing Then          '処理中フォームクローズ
                    FK01_FncToTopGamen(Me.Handle, "")
                    MDL_LS41_Main.m_frmSyori.Close()
                    MDL_LS41_Main.m_frmSyori = Nothing
                End If
            Catch ex As Exception

            End Try
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If spdMain.Visible = False Then
                Call SubChangeMode(MyMode.Init)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs the ranking fetch and display behind a three-step progress dialog and returns 0 on
    ''' success or -255 with PO_ErrMsg set for an empty result, a cancel or an exception; on failure
    ''' the dialog is left for the caller to close.
    ''' </summary>
    Private Function Syukei_Juni(ByRef PO_ErrMsg As String) As Integer

        Dim intRtn As Integer = -255

        Try

            PO_ErrMsg = ""

            '処理中フォームのインスタンス生成
            MDL_LS41_Main.m_frmSyori = New FRM_COM09_001(Me, True, New String() {"データ取得中", _
                                                                                 "データ集計中", _
                                                                                 "データ表示中"})
            MDL_LS41_Main.m_frmSyori.SetBarValue(1, 0, 0)

            '=========================================================================
            '集計処理
            '=========================================================================
            If GetJuniData() < 0 Then
                Exit Try
            End If

            ' An empty ranking table stops here, so ShowData_Juni never runs with zero rows and
            ' can treat the last row as the total row.
            If m_ds.Tables(0).Rows.Count = 0 Then
                PO_ErrMsg = "集計結果は０件でした。"
                Exit Try
            End If

            MDL_LS41_Main.m_frmSyori.SetBarValue(1, 0, 0)
            If ShowData_Juni() < 0 Then
                Exit Try
            End If
            spdMain.Visible = True
            MDL_LS41_Main.m_frmSyori.CountUp(2)
            Application.DoEvents()
            ' The cancel flag is read only after the data is already shown, and DoEvents lets a
            ' pending click on the dialog's cancel button be processed before the check.
            If MDL_LS41_Main.m_frmSyori.CancelClicked Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            ' Activating (0,1) with Top/Left scrolls the grid back to its first row and column,
            ' then the active cell is moved to (0,0) with Nearest so no further scrolling happens.
            spdMain.ActiveSheet.SetActiveCell(0, 1)
            spdMain.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)
            spdMain.ActiveSheet.SetActiveCell(0, 0)
            spdMain.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)

            '最前面へ
            Call FK01_FncToTopGamen(Me.Handle, PO_ErrMsg)
            MDL_LS41_Main.m_frmSyori.Close()
            MDL_LS41_Main.m_frmSyori = Nothing

            intRtn = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Same flow as Syukei_Juni but for the trend report, which may return several tables, one per
    ''' sheet.
    ''' </summary>
    Private Function Syukei_Suii(ByRef PO_ErrMsg As String) As Integer

        Dim intRtn As Integer = -255

        Try

            PO_ErrMsg = ""

            '処理中フォームのインスタンス生成
            MDL_LS41_Main.m_frmSyori = New FRM_COM09_001(Me, True, New String() {"データ取得中", _
                                                                                 "データ集計中", _
                                                                                 "データ表示中"})
            MDL_LS41_Main.m_frmSyori.SetBarValue(1, 0, 0)

            '=========================================================================
            '集計処理
            '=========================================================================
            If GetSuiiData() < 0 Then
                Exit Try
            End If
            ' And evaluates both sides, so Tables(0) must exist; the empty-result message is given
            ' only when a single table came back with no rows, and a result split over several
            ' tables is always displayed.
            If m_ds.Tables.Count = 1 And m_ds.Tables(0).Rows.Count = 0 Then
                PO_ErrMsg = "集計結果は０件でした。"
                Exit Try
            End If

            MDL_LS41_Main.m_frmSyori.SetBarValue(1, 0, 0)
            If ShowData_Suii() < 0 Then
                Exit Try
            End If
            spdMain.Visible = True
            MDL_LS41_Main.m_frmSyori.CountUp(2)
            Application.DoEvents()
            If MDL_LS41_Main.m_frmSyori.CancelClicked Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            spdMain.ActiveSheet.SetActiveCell(0, 1)
            spdMain.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)
            spdMain.ActiveSheet.SetActiveCell(0, 0)
            spdMain.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)

            '最前面へ
            Call FK01_FncToTopGamen(Me.Handle, PO_ErrMsg)
            MDL_LS41_Main.m_frmSyori.Close()
            MDL_LS41_Main.m_frmSyori = Nothing

            intRtn = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Returns 0 when the conditions are valid; otherwise it focuses the offending field and shows
    ''' the message itself, re-enabling the form first because btnSearch has disabled it, and
    ''' returns -255.
    ''' </summary>
    Private Function FncErrCheck() As Integer

        Dim strMSGTITLE As String = ""
        Dim intRtn As Integer = -255

        Try

            '入力チェック
            If Trim(txtKikanFr.Text) = "" Then                                  '期間
                Me.ActiveControl = txtKikanFr
                strMSGTITLE = "期間を指定してください"
            ElseIf Trim(txtKikanTo.Text) = "" Then                              '期間
                Me.ActiveControl = txtKikanTo
                strMSGTITLE = "期間を指定してください"
            ElseIf txtKikanFr.Text > txtKikanTo.Text Then                       '期間の大小
                Me.ActiveControl = txtKikanTo
                strMSGTITLE = "期間の範囲指定が不正です"
            ElseIf cboTyohyo.SelectedIndex = 1 AndAlso txtKikanTo.Number > txtKikanFr.Number + 20000000000 Then      '推移表時は最大2年
                Me.ActiveControl = txtKikanTo
                strMSGTITLE = "期間の範囲は２年以内を指定してください"
            Else
                intRtn = 0
                Exit Try
            End If

            '入力エラーを表示
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            strMSGTITLE = ""

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Copies the screen conditions into m_Joken, derives the same period one year earlier for the
    ''' previous-year column, and asks MDL_LS41_002.GetData_Juni to fill a new m_ds; GetData_Juni is
    ''' passed only the DataSet and the message string, so m_Joken must be complete before the call.
    ''' </summary>
    Private Function GetJuniData() As Integer

        Dim strMSGTITLE As String = ""
        Dim intRtn As Integer = -255

        Try

            m_Joken.Tyohyo = MDL_LS41_001.TyohyoSyu.Juni

            '画面入力値を設定
            m_Joken.KikanFr = Trim(txtKikanFr.Text)
            m_Joken.KikanTo = Trim(txtKikanTo.Text)
            m_Joken.Syukei = cboSyukei.SelectedIndex
            ' The classification code is stored in the field that matches the grouping, supplier
            ' classification 1 or product classification 1.
            Select Case m_Joken.Syukei
                Case MDL_LS41_001.SyukeiTaisyo.Sirsk
                    m_Joken.SirskBnrCd1 = txtBassui.Text
                Case MDL_LS41_001.SyukeiTaisyo.Hin
                    m_Joken.HinBnrCd1 = txtBassui.Text
            End Select
            If radSur.Checked Then
                m_Joken.SubJokenJuni.Koumoku = MDL_LS41_001.JuniKoumoku.Sur       '項目:数量
            Else
                m_Joken.SubJokenJuni.Koumoku = MDL_LS41_001.JuniKoumoku.Kin       '項目:金額
            End If

            '前年月度を求める
            Dim ymdWork As DateTime
            ' DateTime.AddYears(-1) keeps month and day, except that a 29 February start or end
            ' becomes 28 February of the previous year.
            ymdWork = Com06_ToDate(m_Joken.KikanFr, DATESTR_TYPE.YMD)
            ymdWork = ymdWork.AddYears(-1)
            m_Joken.SubJokenJuni.KikanFr_Zen = ymdWork.ToString("yyyyMMdd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            ymdWork = Com06_ToDate(m_Joken.KikanTo, DATESTR_TYPE.YMD)
            ymdWork = ymdWork.AddYears(-1)
            m_Joken.SubJokenJuni.KikanTo_Zen = ymdWork.ToString("yyyyMMdd", System.Globalization.DateTimeFormatInfo.InvariantInfo)

            'データの読込み
            If m_ds IsNot Nothing Then
                m_ds.Dispose()
                m_ds = Nothing
            End If
            m_ds = New DataSet                                          '新たにインスタンスを生成
            If MDL_LS41_002.GetData_Juni(m_ds, strMSGTITLE) < 0 Then
                Exit Try
            End If

            intRtn = 0

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Builds the month lists the trend query needs: closing dates and settlement dates for each
    ''' month of the period, the matching closing dates one year earlier, and each month's position
    ''' within its fiscal year. It then asks MDL_LS41_003.GetData_Suii to fill a new m_ds.
    ''' </summary>
    Private Function GetSuiiData() As Integer

        Dim strMSGTITLE As String = ""
        Dim dsHanb As DataSet = Nothing
        Dim dr As DataRow
        Dim intRtn As Integer = -255

        Try

            m_Joken.Tyohyo = MDL_LS41_001.TyohyoSyu.Suii

            '画面入力値を設定
            m_Joken.KikanFr = Trim(txtKikanFr.Text) & "01"
            m_Joken.KikanTo = Trim(txtKikanTo.Text) & "01"

            m_Joken.Syukei = cboSyukei.SelectedIndex
            ' The Tag is the SuiiSortType value stored with each item by
            ' cboSyukei_SelectedIndexChanged through AddList.
            m_Joken.SubJokenSuii.SortType = CInt(cboSort.SelectedItem.Tag)
            Select Case m_Joken.Syukei
                Case MDL_LS41_001.SyukeiTaisyo.Sirsk
                    m_Joken.SirskBnrCd1 = txtBassui.Text
                Case MDL_LS41_001.SyukeiTaisyo.Hin
                    m_Joken.HinBnrCd1 = txtBassui.Text
            End Select

            '対象期間の月次締日を求める
            Dim strSimYmd As String = ""
            m_Joken.SubJokenSuii.monSimYmd.Clear()
            m_Joken.SubJokenSuii.setlYmd.Clear()
            Dim dtWork As DateTime = Com06_ToDate(m_Joken.KikanFr, DATESTR_TYPE.YMD)
            ' Walks month by month from KikanFr, for at most 25 months (the period check allows
            ' KikanTo two years on from KikanFr). For each month it records the monthly closing
            ' date and the settlement date. Example: 202404 to 202406 gives three entries (Apr,
            ' May, Jun), and siteiTukisu becomes 2 when June reaches KikanTo.
            For i = 1 To 25
                ' strSimYmd is reused for both calculations; it is added to its list right after
                ' each call, before the next call overwrites it.
                If FK01_CalcMonSimYmd(dtWork.ToString("yyyyMMdd", System.Globalization.DateTimeFormatInfo.InvariantInfo), strSimYmd) < 0 Then
                    strMSGTITLE = "月次締切日の算出に失敗しました"
                    Exit Try
                End If
                m_Joken.SubJokenSuii.monSimYmd.Add(strSimYmd)

                If FK01_CalcKessanYmd(dtWork.ToString("yyyyMMdd", System.Globalization.DateTimeFormatInfo.InvariantInfo), strSimYmd) < 0 Then
                    strMSGTITLE = "決算年月日の算出に失敗しました"
                    Exit Try
                End If
                m_Joken.SubJokenSuii.setlYmd.Add(strSimYmd)

                ' dtWork is always on the first of a month and KikanTo ends in "01", so comparing
                ' the two yyyyMMdd strings stops exactly on the end month.
                If dtWork.ToString("yyyyMMdd", System.Globalization.DateTimeFormatInfo.InvariantInfo) >= m_Joken.KikanTo Then
                    m_Joken.SubJokenSuii.siteiTukisu = i - 1            '指定月度の期間は終了年月の開始年月−開始年月
                    Exit For
                End If

                dtWork = dtWork.AddMonths(1)
            Next

            '前年月度の取得
            '※２年指定時に１年目の数字は月度ごとにコピーしているため
            m_Joken.SubJokenSuii.zenSimYmd.Clear()
            Dim strSyukeiYmd As String
            For i = 0 To m_Joken.SubJokenSuii.monSimYmd.Count - 1
                strSyukeiYmd = m_Joken.SubJokenSuii.monSimYmd.Item(i)
                ' Arithmetic binds before &, so the year is reduced by one and the month and day
                ' are copied unchanged; unlike AddYears, a 0229 value is kept as 0229 in the
                ' previous year.
                strSyukeiYmd = CInt(strSyukeiYmd.Substring(0, 4)) - 1 & strSyukeiYmd.Substring(4, 4)
                m_Joken.SubJokenSuii.zenSimYmd.Add(strSyukeiYmd)    '月度リストの作成
            Next

            '経過月数計算用(過去データ時の締日の決算日と当期の決算日は異なるので必ず取得しなおす)
            dsHanb = New DataSet
            If FK01_GetHanbInfoAll(dsHanb, strMSGTITLE) < 0 Then
                Exit Try
            End If

            With dsHanb.Tables(0)
                ' A primary key on SETL_YMD allows Rows.Find by settlement date; setting the key
                ' throws if two rows share a SETL_YMD, and that ends in the Catch.
                .PrimaryKey = {.Columns("SETL_YMD")}
            End With

            m_Joken.SubJokenSuii.keikaTukisu.Clear()
            For i = 0 To m_Joken.SubJokenSuii.monSimYmd.Count - 1
                ' A settlement date with no matching period row stops the search with a message
                ' instead of leaving that month without an elapsed-month value.
                dr = dsHanb.Tables(0).Rows.Find(m_Joken.SubJokenSuii.setlYmd.Item(i))
                If dr Is Nothing Then
                    strMSGTITLE = "経過月数の設定に失敗しました"
                    Exit Try
                End If

                ' The month's closing date is compared with MON_SIMYMD_1 to MON_SIMYMD_12, and the
                ' first matching column number is stored as the month's elapsed count; if none
                ' matches, nothing is added for that month, so keikaTukisu can hold fewer entries
                ' than monSimYmd.
                For j = 1 To 12
                    If m_Joken.SubJokenSuii.monSimYmd.Item(i) = CStr(dr.Item("MON_SIMYMD_" & j)) Then
                        m_Joken.SubJokenSuii.keikaTukisu.Add(j)
                        Exit For
                    End If
                Next
            Next

            'データの読込み
            If m_ds IsNot Nothing Then
                m_ds.Dispose()
                m_ds = Nothing
            End If
            m_ds = New DataSet       '新たにインスタンスを生成
            If MDL_LS41_003.GetData_Suii(m_ds, strMSGTITLE) < 0 Then
                Exit Try
            End If

            intRtn = 0

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If dsHanb IsNot Nothing Then
                dsHanb.Dispose()
                dsHanb = Nothing
            End If
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Shows the ranking on template sheet 0 after hiding sheet 1 and removing any sheets generated
    ''' by an earlier trend search, then fills one spread row per result row and freezes the last
    ''' row as the total row.
    ''' </summary>
    Private Function ShowData_Juni() As Integer

        Dim strMSGTITLE As String = ""
        Dim intRtn As Integer = -255

        Try

            '順位表を表示する
            spdMain.TabStripPolicy = TabStripPolicy.Never
            spdMain.Sheets(0).Visible = True
            spdMain.ActiveSheetIndex = 0
            spdMain.Sheets(1).Visible = False

            Dim i As Integer

            '作成済みシートの削除
            For i = spdMain.Sheets.Count - 1 To 2 Step -1
                spdMain.Sheets.RemoveAt(i)
            Next

            With spdMain.ActiveSheet

                '行クリア
                .RowCount = 0

                '規格列は仕入先では非表示
                .Columns(enmCol_Juni.Kikaku).Visible = False

                '見出し設定
                Select Case m_Joken.Syukei
                    Case MDL_LS41_001.SyukeiTaisyo.Sirsk
                        .ColumnHeader.Cells(0, enmCol_Juni.GrpCd).Text = "仕入先コード"
                        .ColumnHeader.Cells(0, enmCol_Juni.GrpRm).Text = "仕入先略名"
                    Case MDL_LS41_001.SyukeiTaisyo.Hin
                        .ColumnHeader.Cells(0, enmCol_Juni.GrpCd).Text = "商品コード"
                        .ColumnHeader.Cells(0, enmCol_Juni.GrpRm).Text = "商品略名"
                        .ColumnHeader.Cells(0, enmCol_Juni.Kikaku).Text = gstrKIKAKU_TITLE
                        .Columns(enmCol_Juni.Kikaku).Visible = True
                End Select
                ' The selected-item heading follows the amount/quantity choice; the auxiliary
                ' column gets a heading only for quantity and is left hidden in both cases.
                Select Case m_Joken.SubJokenJuni.Koumoku
                    Case MDL_LS41_001.JuniKoumoku.Kin
                        .ColumnHeader.Cells(0, enmCol_Juni.KoumokuSel).Text = "仕入金額"
                        .Columns(enmCol_Juni.KoumokuHojo).Visible = False
                    Case MDL_LS41_001.JuniKoumoku.Sur
                        .ColumnHeader.Cells(0, enmCol_Juni.KoumokuSel).Text = "仕入数量"
                        .ColumnHeader.Cells(0, enmCol_Juni.KoumokuHojo).Text = "仕入金額"
                        .Columns(enmCol_Juni.KoumokuHojo).Visible = False
                End Select

                Dim dt As DataTable = m_ds.Tables(0)

                Dim rowIdx As Integer = 0
                For i = 0 To dt.Rows.Count - 1
                    .AddRows(.RowCount, 1)
                    rowIdx = .RowCount - 1

                    ' Styles are set per row before the values because rows added by AddRows start
                    ' without them; the ratio columns use right-aligned text because their values
                    ' are written as strings.
                    .Cells(rowIdx, enmCol_Juni.Juni).StyleName = C_STYLENAME_CURRENCY
                    .Cells(rowIdx, enmCol_Juni.GrpCd, rowIdx, enmCol_Juni.Kikaku).StyleName = C_STYLENAME_TEXT
                    .Cells(rowIdx, enmCol_Juni.KouseiHi, rowIdx, enmCol_Juni.Nobiritu).StyleName = C_STYLENAME_TEXT_RIGHT
                    If m_Joken.SubJokenJuni.Koumoku = MDL_LS41_001.JuniKoumoku.Sur Then '数量時
                        .Cells(rowIdx, enmCol_Juni.KoumokuSel).StyleName = C_STYLENAME_SUR
                    Else
                        .Cells(rowIdx, enmCol_Juni.KoumokuSel).StyleName = C_STYLENAME_CURRENCY
                    End If
                    .Cells(rowIdx, enmCol_Juni.Zennen, rowIdx, enmCol_Juni.KoumokuHojo).StyleName = C_STYLENAME_CURRENCY

                    .Cells(rowIdx, enmCol_Juni.Juni).Value = dt.Rows(i).Item("JUNI")
                    .Cells(rowIdx, enmCol_Juni.GrpCd).Text = dt.Rows(i).Item("GRP_CD").ToString
                    .Cells(rowIdx, enmCol_Juni.GrpRm).Text = dt.Rows(i).Item("GRP_RM").ToString
                    .Cells(rowIdx, enmCol_Juni.Kikaku).Text = dt.Rows(i).Item("KIKAKU").ToString
                    .Cells(rowIdx, enmCol_Juni.KoumokuSel).Value = dt.Rows(i).Item("KOUMOKU_SEL")
                    .Cells(rowIdx, enmCol_Juni.KouseiHi).Text = dt.Rows(i).Item("KOUSEIHI").ToString
                    .Cells(rowIdx, enmCol_Juni.RuikeiHi).Text = dt.Rows(i).Item("RUIKEIHI").ToString
                    .Cells(rowIdx, enmCol_Juni.Nobiritu).Text = dt.Rows(i).Item("NOBIRITU").ToString
                    .Cells(rowIdx, enmCol_Juni.Zennen).Value = dt.Rows(i).Item("KOUMOKU_ZEN")
                    .Cells(rowIdx, enmCol_Juni.KoumokuHojo).Value = dt.Rows(i).Item("KOUMOKU_HOJO")
                Next

                '合計行をFrozen
                .FrozenTrailingRowCount = 1
                'Frozen行の色設定
                .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).BackColor = gcolorGokeiBack
                .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).ForeColor = gcolorGokeiFore

            End With

            ' Also enables F10 and puts focus on the spread; btnSearch calls SubChangeMode(Hyoji)
            ' again after a successful run.
            Call SubChangeMode(MyMode.Hyoji)

            intRtn = 0

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Builds one trend sheet per table in m_ds by copying template sheet 1 through an XML round
    ''' trip, names each sheet from its table name with duplicates resolved by CheckSameSheetNm,
    ''' adds month, total and average columns, fills the rows, bands them in groups of three, and
    ''' freezes the last three rows as totals.
    ''' </summary>
    Private Function ShowData_Suii() As Integer

        Dim tukiCol As Integer
        Dim strMSGTITLE As String = ""
        Dim intRtn As Integer = -255

        Try

            '推移表を表示する
            If m_ds.Tables.Count = 1 Then
                spdMain.TabStripPolicy = TabStripPolicy.Never
            Else
                spdMain.TabStripPolicy = TabStripPolicy.Always      '2シート目以降はタブを表示
            End If
            spdMain.ActiveSheetIndex = 1
            spdMain.Sheets(0).Visible = False

            Dim i As Integer

            '作成済みシートの削除
            For i = spdMain.Sheets.Count - 1 To 2 Step -1
                spdMain.Sheets.RemoveAt(i)
            Next

            For j As Integer = 0 To m_ds.Tables.Count - 1
                'シートを作成する（シートオブジェクトをコピー）
                Dim shtThis As FarPoint.Win.Spread.SheetView
                shtThis = Nothing
                ' Serializing the template and loading it back yields an independent SheetView
                ' with the template's columns, headings and styles; Nothing from the load stops
                ' the display with a message.
                shtThis = FarPoint.Win.Serializer.LoadObjectXml(GetType(FarPoint.Win.Spread.SheetView), FarPoint.Win.Serializer.GetObjectXml(spdMain.Sheets(enmSht.Suii), "CopySheet"), "CopySheet")
                If shtThis Is Nothing Then
                    strMSGTITLE = "シートのコピーに失敗しました"
                    Exit Try
                End If
                'シート名設定
                shtThis.SheetName = SpdComm.CheckSameSheetNm(spdMain, m_ds.Tables(j).TableName, False, 0)
                shtThis.Visible = True

                spdMain.Sheets.Add(shtThis)
                spdMain.ActiveSheet = spdMain.Sheets(spdMain.Sheets.Count - 1)

                With spdMain.ActiveSheet

                    '行クリア
                    .RowCount = 0
                    .RowHeader.Visible = False

                    '見出し設定
                    .Columns(enmCol_Suii.ZeroFl).Visible = False
                    .Columns(enmCol_Suii.BnrCd).Visible = False
                    .Columns(enmCol_Suii.KoumokuCd).Visible = False

                    Select Case m_Joken.Syukei
                        Case MDL_LS41_001.SyukeiTaisyo.Sirsk
                            .ColumnHeader.Cells(0, enmCol_Suii.Cd).Text = "仕入先コード"
                            .ColumnHeader.Cells(0, enmCol_Suii.Rm).Text = "仕入先略名"
                        Case MDL_LS41_001.SyukeiTaisyo.Hin
                            .ColumnHeader.Cells(0, enmCol_Suii.Cd).Text = "商品コード"
                            .ColumnHeader.Cells(0, enmCol_Suii.Rm).Text = "商品略名"
                    End Select

                    '月度の項目を作成
                    .Columns.Add(enmCol_Suii.Tuki_01, m_Joken.SubJokenSuii.monSimYmd.Count - 1 + 2)

                    '月度項目の分だけカラムを追加して見出しを設定する
                    For i = 0 To m_Joken.SubJokenSuii.monSimYmd.Count - 1
                        tukiCol = enmCol_Suii.Tuki_01 + i
                        .Columns(tukiCol).Width = C_COLWIDTH_GATUDO
                        ' The heading is built from the first six characters of the month's
                        ' closing date, four for the year and two for the month, followed by 年, 月
                        ' and 月度.
                        .ColumnHeader.Cells(0, tukiCol).Text = Strings.Left(m_Joken.SubJokenSuii.monSimYmd.Item(i), 4) & "年" _
                                                                & Mid(m_Joken.SubJokenSuii.monSimYmd.Item(i), 5, 2) & "月度"
                    Next
                    ' After the loop tukiCol is the last month column, so the two increments give
                    ' the total column and then the average column.
                    tukiCol += 1
                    .Columns(tukiCol).Width = C_COLWIDTH_GATUDO
                    .ColumnHeader.Cells(0, tukiCol).Text = "合計"
                    tukiCol += 1
                    .Columns(tukiCol).Width = C_COLWIDTH_GATUDO
                    .ColumnHeader.Cells(0, tukiCol).Text = "月平均"


                    Dim dt As DataTable = m_ds.Tables(j)

                    Dim rowIdx As Integer = 0
                    For i = 0 To dt.Rows.Count - 1
                        .AddRows(.RowCount, 1)
                        rowIdx = .RowCount - 1

                        .Cells(rowIdx, enmCol_Suii.Cd, rowIdx, enmCol_Suii.KoumokuNm).StyleName = C_STYLENAME_TEXT
                        .Cells(rowIdx, enmCol_Suii.Tuki_01, rowIdx, .ColumnCount - 1).StyleName = C_STYLENAME_TEXT_RIGHT

                        .Cells(rowIdx, enmCol_Suii.Cd).Text = dt.Rows(i).Item("CD").ToString
                        .Cells(rowIdx, enmCol_Suii.Rm).Text = dt.Rows(i).Item("RM").ToString
                        .Cells(rowIdx, enmCol_Suii.KoumokuNm).Text = dt.Rows(i).Item("KOUMOKU_NM").ToString

                        '月度セルにデータをセット
                        For j2 = 0 To m_Joken.SubJokenSuii.monSimYmd.Count - 1
                            tukiCol = enmCol_Suii.Tuki_01 + j2
                            ' Month columns are filled from TUKI_1 upward, one per entry in
                            ' monSimYmd, so the table must have that many TUKI_ columns; values
                            ' are set as Text, matching the right-aligned text style.
                            .Cells(rowIdx, tukiCol).Text = dt.Rows(i).Item("TUKI_" & j2 + 1).ToString
                        Next

                        '合計、平均
                        tukiCol += 1
                        .Cells(rowIdx, tukiCol).Text = dt.Rows(i).Item("GOUKEI").ToString
                        tukiCol += 1
                        .Cells(rowIdx, tukiCol).Text = dt.Rows(i).Item("HEIKIN").ToString

                    Next

                    If .RowCount <> 0 Then
                        Dim spanCnt As Integer
                        ' Rows are coloured in blocks of three; each block takes the opposite
                        ' colour of the row just before it, so blocks alternate white (rows 0 to
                        ' 2), light blue (3 to 5), white (6 to 8), and so on.
                        For i = 0 To .RowCount - 1 Step 3
                            If i = 0 Then
                                .Cells(i, 0, i + 3 - 1, .ColumnCount - 1).BackColor = Color.White
                            Else
                                If .Cells(i - 1, enmCol_Suii.BnrCd).BackColor = gcolorLightBlue Then
                                    .Cells(i, 0, i + 3 - 1, .ColumnCount - 1).BackColor = Color.White
                                Else
                                    .Cells(i, 0, i + 3 - 1, .ColumnCount - 1).BackColor = gcolorLightBlue
                                End If
                            End If
                        Next
                        ' Code and short name are merged over the three item rows of each entry,
                        ' which assumes every entry occupies exactly three consecutive rows.
                        spanCnt = 3                     '年月度ごとに3行使用
                        For i = 0 To .RowCount - 1 Step spanCnt
                            .Cells(i, enmCol_Suii.Cd).RowSpan = spanCnt
                            .Cells(i, enmCol_Suii.Rm).RowSpan = spanCnt
                        Next

                        ' The last three rows, the total block, are frozen at the bottom and
                        ' recoloured, which replaces the banding colour set above for them.
                        .FrozenTrailingRowCount = 3 '合計行をFrozen

                        'Frozen行の色設定
                        .Cells(.RowCount - 3, 0, .RowCount - 1, .ColumnCount - 1).BackColor = gcolorGokeiBack
                        .Cells(.RowCount - 3, 0, .RowCount - 1, .ColumnCount - 1).ForeColor = gcolorGokeiFore
                    End If

                End With
            Next

            ' Index 2 is the first generated sheet; the last sheet was active while filling, so
            ' this brings the first result table to the front.
            spdMain.ActiveSheetIndex = 2

            Call SubChangeMode(MyMode.Hyoji)

            intRtn = 0

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Sets the panel and function-key states for the requested mode; an unknown value shows a
    ''' message, but m_mode is still assigned after the Select for every value.
    ''' </summary>
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)

        Dim strMSGTITLE As String = ""
        Try

            '画面モードに応じて各項目の入力可能状態を制御する
            Select Case PI_Mode
                Case MyMode.InitErr
                    pnl1.Visible = False

                    'ボタンの状態
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                Case MyMode.Init
                    pnl1.Visible = True

                    'ボタンの状態
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                Case MyMode.Hyoji
                    'ボタンの状態
                    SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    ' F10, the Excel export, is usable only in Hyoji mode, when m_ds and m_Joken
                    ' hold a displayed result.
                    SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                    spdMain.Visible = True
                    Me.ActiveControl = spdMain

                Case Else
                    strMSGTITLE = "入力パラメータが不正です。" & vbCrLf & "PI_Mode = " & PI_Mode & "  SubChangeModeプロシージャ"

            End Select

            m_mode = PI_Mode                                                                                            '現在のモードを記録する

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Enter in either period box moves focus to the next control in tab order, wrapping at the
    ''' end, and is marked handled so it is not processed further.
    ''' </summary>
    Private Sub txtDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKikanFr.KeyDown, txtKikanTo.KeyDown

        If GetCustomControlIsDroppedDown(Me.ActiveControl) = True Then
            Exit Sub
        End If
        If e.KeyCode <> Keys.Enter Then
            Exit Sub
        End If

        Dim strControlName = Me.ActiveControl.Name
        If strControlName = "txtKikanTo" OrElse strControlName = "txtKikanFr" Then
            e.Handled = True
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        Else
            e.Handled = True
            Me.SelectNextControl(DirectCast(sender, Control), True, True, True, True)
        End If

    End Sub

#Region "ファンクションクリック時の処理"

    ''' <summary>
    ''' The F5 to F11 handlers override the base form; only F10 has a body.
    ''' </summary>
    Protected Overrides Sub SubF5Syori()

    End Sub

    Protected Overrides Sub SubF6Syori()

    End Sub

    Protected Overrides Sub SubF8Syori()

    End Sub

    Protected Overrides Sub SubF9Syori()

    End Sub

    ''' <summary>
    ''' Exports the displayed result: checks that the template exists, asks for the save path,
    ''' deletes any existing file there, writes the work text file for the report type, and runs the
    ''' matching template macro. Finally closes a progress dialog left open, re-enables the form and
    ''' shows any message.
    ''' </summary>
    Protected Overrides Sub SubF10Syori()

        Dim strMSGTITLE As String = ""
        Dim strSaveFilePath As String
        Dim sfd As SaveFileDialog
        Dim strWkTextPath As String

        Try

            '画面にてコントロールできないように
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            If Com05_CheckFileExist(gstrXlsDirNm & "\" & m_ExcelTemplateNm, False) <> 0 Then
                strMSGTITLE = "デザインファイルがありません" & vbCrLf & "(" & gstrXlsDirNm & "\" & m_ExcelTemplateNm & ")"
                Exit Try
            End If

            'EXCELファイルの保存先を指定
            sfd = New SaveFileDialog
            ' The default file name comes from m_Joken, that is from the conditions of the last
            ' search, not from the current combo selections.
            If m_Joken.Tyohyo = MDL_LS41_001.TyohyoSyu.Juni Then                                            '順位表
                Select Case m_Joken.Syukei
                    Case MDL_LS41_001.SyukeiTaisyo.Sirsk
                        sfd.FileName = "仕入先別仕入順位表"
                    Case MDL_LS41_001.SyukeiTaisyo.Hin
                        sfd.FileName = "商品別仕入順位表"
                End Select
            Else
                Select Case m_Joken.Syukei
                    Case MDL_LS41_001.SyukeiTaisyo.Sirsk
                        sfd.FileName = "仕入先別仕入推移表"
                    Case MDL_LS41_001.SyukeiTaisyo.Hin
                        sfd.FileName = "商品別仕入推移表"
                End Select
            End If
            sfd.InitialDirectory = gstrMyTmpDirNm
            sfd.Filter = "エクセルファイル(*.xlsx)|*.xlsx|すべてのファイル(*.*)|*.*"
            sfd.FilterIndex = 1
            sfd.Title = "保存先のファイルを指定してください"
            ' Exit Sub inside the Try still runs Finally, which re-enables the form; a cancelled
            ' dialog sets no message, so nothing is shown.
            If sfd.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If

            strSaveFilePath = sfd.FileName

            'ファイル削除
            Try
                ' File.Delete does not throw when the file does not exist; it throws for a file
                ' that is locked or in use, and the message set in the Catch is shown by the outer
                ' Finally after Exit Sub.
                System.IO.File.Delete(strSaveFilePath)
            Catch ex As Exception
                strMSGTITLE = "既存ファイルの削除に失敗しました" & vbCrLf & ex.Message
                Exit Sub
            End Try

            '-----------------------------------------------------------------------
            'ワークテキストファイル作成
            '-----------------------------------------------------------------------
            If m_Joken.Tyohyo = MDL_LS41_001.TyohyoSyu.Juni Then                                           '順位表
                ' Both report types use the same work file name in gstrMyTmpDirNm, and the writer
                ' opens it with append set to False, so each export replaces the previous work
                ' file.
                strWkTextPath = gstrMyTmpDirNm & C_WK_TXTFILE_NM
                If MakeExcelWkTxt_Juni(strWkTextPath, strSaveFilePath, strMSGTITLE) < 0 Then
                    Exit Try
                End If

                '最前面へ
                Call FK01_FncToTopGamen(Me.Handle, "")

                'マクロ実行
                If COM08_RunMacro(gstrXlsDirNm, m_ExcelTemplateNm, C_LST_MACRO_NM_JUNI, strSaveFilePath, strMSGTITLE, New String() {strWkTextPath}) <> 0 Then
                    Exit Try
                End If
            Else
                strWkTextPath = gstrMyTmpDirNm & C_WK_TXTFILE_NM
                If MakeExcelWkTxt_Suii(strWkTextPath, strSaveFilePath, strMSGTITLE) < 0 Then
                    Exit Try
                End If

                '最前面へ
                Call FK01_FncToTopGamen(Me.Handle, "")

                'マクロ実行
                Call COM08_RunMacro(gstrXlsDirNm, m_ExcelTemplateNm, C_LST_MACRO_NM_SUII, strSaveFilePath, strMSGTITLE, New String() {strWkTextPath})
            End If


        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            Try
                If MDL_LS41_Main.m_frmSyori IsNot Nothing Then          '処理中フォームクローズ
                    '最前面へ
                    Call FK01_FncToTopGamen(Me.Handle, "")
                    MDL_LS41_Main.m_frmSyori.Close()
                    MDL_LS41_Main.m_frmSyori = Nothing
                End If
            Catch ex As Exception

            End Try
            Me.Enabled = True
            Me.Cursor = Cursors.Default

            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    Protected Overrides Sub SubF11Syori()

    End Sub

#End Region

    Private Function MakeExcelWkTxt_Juni(ByRef PI_FmtTxtFileNm As String, _
                                         ByRef PI_FileNm As String, _
                                         ByRef PO_ErrMsg As String) As Integer

        Dim sb As New StringBuilder
        Dim intRtn As Integer = -255

        Try

            PO_ErrMsg = ""

            Dim dtJuni As DataTable = m_ds.Tables(0) '順位
            Dim intRows As Integer

            '処理中フォームのインスタンス生成
            MDL_LS41_Main.m_frmSyori = New FRM_COM09_001(Me, True, New String() {"データ出力中"})
            MDL_LS41_Main.m_frmSyori.SetBarValue(dtJuni.Rows.Count - 1, 0, 0)

            Using sw As StreamWriter = New StreamWriter(PI_FmtTxtFileNm, False, Encoding.GetEncoding("shift_jis"))

                sw.WriteLine(PI_FileNm)

                '期間の設定          
                sb.Length = 0
                Select Case m_Joken.Syukei
                    Case MDL_LS41_001.SyukeiTaisyo.Sirsk
                        sb.Append("仕 入 先 別" & ControlChars.Tab)
                    Case MDL_LS41_001.SyukeiTaisyo.Hin
                        sb.Append("商 品 別" & ControlChars.Tab)
                End Select
                ' m_Joken.KikanFr and KikanTo hold eight-digit yyyyMMdd text for the ranking
                ' report, so CInt and the "####/##/##" format give slash-separated dates.
                sb.Append("期間: " & Format(CInt(m_Joken.KikanFr), "####/##/##") & "～" & Format(CInt(m_Joken.KikanTo), "####/##/##") & ControlChars.Tab)
                sb.Append(gstrKaiCd & ControlChars.Tab & gstrKaiRyk & ControlChars.Tab)
                sw.WriteLine(sb)

                'キーデータの出力
                sb.Length = 0
                sb.Append(gstrKIKAKU_TITLE & ControlChars.Tab)
                Select Case m_Joken.SubJokenJuni.Koumoku
                    Case MDL_LS41_001.JuniKoumoku.Kin
                        ' For amounts the auxiliary heading is empty and the decimal count is "0";
                        ' for quantity the auxiliary heading is 仕入金額 and the count is
                        ' gKetaSUR_SYOSU_DISP, the same number of decimals as the quantity style
                        ' on screen.
                        sb.Append("仕入金額" & ControlChars.Tab & ControlChars.Tab & "0" & ControlChars.Tab)
                    Case MDL_LS41_001.JuniKoumoku.Sur
                        sb.Append("仕入数量" & ControlChars.Tab & "仕入金額" & ControlChars.Tab & gKetaSUR_SYOSU_DISP & ControlChars.Tab)
                End Select
                sw.WriteLine(sb)

                'datatable出力
                MDL_LS41_Main.m_frmSyori.SetBarValue(dtJuni.Rows.Count, 0, 0)
                For intRows = 0 To dtJuni.Rows.Count - 1
                    sb.Length = 0
                    ' Only JUNI is checked for DBNull and written as an empty field; the other
                    ' columns go through CStr, which throws on DBNull, so they must hold values or
                    ' the export ends in the Catch.
                    If IsDBNull(dtJuni.Rows(intRows).Item("JUNI")) Then
                        sb.Append(ControlChars.Tab)
                    Else
                        sb.Append(CStr(dtJuni.Rows(intRows).Item("JUNI")) & ControlChars.Tab)
                    End If
                    sb.Append(CStr(dtJuni.Rows(intRows).Item("GRP_CD")) & ControlChars.Tab)
                    sb.Append(CStr(dtJuni.Rows(intRows).Item("GRP_RM")) & ControlChars.Tab)

                    sb.Append(CStr(dtJuni.Rows(intRows).Item("KIKAKU")) & ControlChars.Tab)
                    sb.Append(CStr(dtJuni.Rows(intRows).Item("KOUMOKU_SEL")) & ControlChars.Tab)
                    sb.Append(CStr(dtJuni.Rows(intRows).Item("KOUSEIHI")) & ControlChars.Tab)
                    sb.Append(CStr(dtJuni.Rows(intRows).Item("RUIKEIHI")) & ControlChars.Tab)

                    sb.Append(CStr(dtJuni.Rows(intRows).Item("NOBIRITU")) & ControlChars.Tab)
                    sb.Append(CStr(dtJuni.Rows(intRows).Item("KOUMOKU_ZEN")) & ControlChars.Tab)
                    Select Case m_Joken.SubJokenJuni.Koumoku
                        Case MDL_LS41_001.JuniKoumoku.Kin
                            ' For amounts the column carries the fixed text "---", so every data
                            ' line has the same number of fields in both modes.
                            sb.Append("---" & ControlChars.Tab)
                        Case MDL_LS41_001.JuniKoumoku.Sur
                            sb.Append(CStr(dtJuni.Rows(intRows).Item("KOUMOKU_HOJO")) & ControlChars.Tab)
                    End Select
                    sb.Append(CStr(dtJuni.Rows(intRows).Item("KOUMOKU_HOJO")) & ControlChars.Tab)
                    sw.WriteLine(sb)

                    '処理中フォームのカウントUP/キャンセルチェック   
                    Call MDL_LS41_Main.m_frmSyori.CountUp(enmTyohyo.Juni)
                    Application.DoEvents()
                    If MDL_LS41_Main.m_frmSyori.CancelClicked Then
                        PO_ErrMsg = "処理を中止しました。"
                        Exit Try
                    End If
                Next intRows
            End Using

            intRtn = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            Try
                If MDL_LS41_Main.m_frmSyori IsNot Nothing Then          '処理中フォームクローズ
                    MDL_LS41_Main.m_frmSyori.Close()
                    MDL_LS41_Main.m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Writes the trend work file in Shift_JIS: the save path, a header line with grouping label,
    ''' period as year and month, company code and short name, month count and item count 3, a
    ''' column-heading line, and then the rows of every table in m_ds one after another, with the
    ''' code columns printed only on the first row of each code. Returns 0, or -255 with PO_ErrMsg
    ''' set.
    ''' </summary>
    Private Function MakeExcelWkTxt_Suii(ByRef PI_FmtTxtFileNm As String, _
                                         ByRef PI_FileNm As String, _
                                         ByRef PO_ErrMsg As String) As Integer

        Dim sb As New StringBuilder
        Dim intRtn As Integer = -255

        Try

            PO_ErrMsg = ""

            '処理中フォームのインスタンス生成
            MDL_LS41_Main.m_frmSyori = New FRM_COM09_001(Me, True, New String() {"データ出力中"})
            MDL_LS41_Main.m_frmSyori.SetBarValue(m_ds.Tables.Count - 1, 0, 0)

            Using sw As StreamWriter = New StreamWriter(PI_FmtTxtFileNm, False, Encoding.GetEncoding("shift_jis"))

                sw.WriteLine(PI_FileNm)

                '期間の設定          
                sb.Length = 0
                Select Case m_Joken.Syukei
                    Case MDL_LS41_001.SyukeiTaisyo.Sirsk
                        sb.Append("仕 入 先 別" & ControlChars.Tab)
                    Case MDL_LS41_001.SyukeiTaisyo.Hin
                        sb.Append("商 品 別" & ControlChars.Tab)
                End Select
                ' KikanFr and KikanTo carry a yyyyMM01 value here, so the first six characters are
                ' formatted as year and month for the heading.
                sb.Append("期間: " & Format(CInt(Strings.Left(m_Joken.KikanFr, 6)), "####年##月") & "～" & Format(CInt(Strings.Left(m_Joken.KikanTo, 6)), "####年##月") & ControlChars.Tab)
                sb.Append(gstrKaiCd & ControlChars.Tab & gstrKaiRyk & ControlChars.Tab)
                sb.Append(CStr(m_Joken.SubJokenSuii.monSimYmd.Count) & ControlChars.Tab)
                sb.Append(CStr(3) & ControlChars.Tab) '項目数
                sw.WriteLine(sb)


                'キーデータの出力
                sb.Length = 0
                sb.Append("分類コード" & ControlChars.Tab & "分類名" & ControlChars.Tab)
                Select Case m_Joken.Syukei
                    Case MDL_LS41_001.SyukeiTaisyo.Sirsk
                        sb.Append("仕入先コード" & ControlChars.Tab & "仕入先略名" & ControlChars.Tab)
                    Case MDL_LS41_001.SyukeiTaisyo.Hin
                        sb.Append("商品コード" & ControlChars.Tab & "商品略名" & ControlChars.Tab)
                End Select
                sb.Append(" " & ControlChars.Tab & "項目" & ControlChars.Tab)   '項目コードは出力しない
                For i = 0 To m_Joken.SubJokenSuii.monSimYmd.Count - 1
                    sb.Append(Strings.Left(m_Joken.SubJokenSuii.monSimYmd.Item(i), 4) & "年" & Mid(m_Joken.SubJokenSuii.monSimYmd.Item(i), 5, 2) & "月度" & ControlChars.Tab)
                Next
                sb.Append("合計" & ControlChars.Tab & "月平均" & ControlChars.Tab)
                sw.WriteLine(sb)

                'datatable出力
                Dim dt As DataTable = m_ds.Tables(0)
                For dtLoop = 0 To m_ds.Tables.Count - 1

                    ' Reset for every table so that the first row of each table always prints its
                    ' code, name and SIR_NM; the start value only has to differ from any real
                    ' code.
                    Dim cdBefore As String = "あいうえお" '初期化
                    dt = m_ds.Tables(dtLoop)

                    Dim intRows As Integer
                    For intRows = 0 To dt.Rows.Count - 1
                        sb.Length = 0
                        sb.Append(CStr(dt.Rows(intRows).Item("BNR_CD")) & ControlChars.Tab)
                        sb.Append(CStr(dt.Rows(intRows).Item("BNR_NM")) & ControlChars.Tab)

                        ' Example for one code on three rows: the first line carries CD, RM and
                        ' SIR_NM, and the next two carry empty code and name fields and repeat
                        ' SIR_NM only if it differs from the row above.
                        If cdBefore <> CStr(dt.Rows(intRows).Item("CD")) Then
                            sb.Append(CStr(dt.Rows(intRows).Item("CD")) & ControlChars.Tab)
                            sb.Append(CStr(dt.Rows(intRows).Item("RM")) & ControlChars.Tab)
                            sb.Append(CStr(dt.Rows(intRows).Item("SIR_NM")) & ControlChars.Tab)
                            cdBefore = CStr(dt.Rows(intRows).Item("CD"))
                        Else
                            sb.Append(ControlChars.Tab)
                            sb.Append(ControlChars.Tab)
                            If intRows = 0 Then
                                sb.Append(CStr(dt.Rows(intRows).Item("SIR_NM")) & ControlChars.Tab)
                            Else
                                If CStr(dt.Rows(intRows).Item("SIR_NM")) <> CStr(dt.Rows(intRows - 1).Item("SIR_NM")) Then
                                    sb.Append(CStr(dt.Rows(intRows).Item("SIR_NM")) & ControlChars.Tab)
                                Else
                                    sb.Append(ControlChars.Tab)
                                End If
                            End If
                        End If

                        sb.Append(CStr(dt.Rows(intRows).Item("KOUMOKU_NM")) & ControlChars.Tab)
                        For i = 0 To m_Joken.SubJokenSuii.monSimYmd.Count - 1
                            sb.Append(CStr(dt.Rows(intRows).Item("TUKI_" & i + 1)) & ControlChars.Tab)
                        Next
                        sb.Append(CStr(dt.Rows(intRows).Item("GOUKEI")) & ControlChars.Tab)
                        sb.Append(CStr(dt.Rows(intRows).Item("HEIKIN")) & ControlChars.Tab)
                        sw.WriteLine(sb)
                    Next intRows
                    '処理中フォームのカウントUP/キャンセルチェック   
                    Call MDL_LS41_Main.m_frmSyori.CountUp(enmTyohyo.Juni)
                    Application.DoEvents()
                    If MDL_LS41_Main.m_frmSyori.CancelClicked Then
                        PO_ErrMsg = "処理を中止しました。"
                        Exit Try
                    End If
                Next dtLoop
            End Using

            intRtn = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            Try
                If MDL_LS41_Main.m_frmSyori IsNot Nothing Then          '処理中フォームクローズ
                    MDL_LS41_Main.m_frmSyori.Close()
                    MDL_LS41_Main.m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try

        Return intRtn

    End Function


    ''' <summary>
    ''' Loads the detail conditions into m_Joken: the division code whenever Com05_IniGet returns
    ''' zero or more, the top count only when it returns 0, and each exclusion flag as True unless
    ''' the ini explicitly holds "0", so a missing key or a value of "1" both mean True.
    ''' </summary>
    Private Function ReadIni() As Integer

        Dim strMSGTITLE As String = ""
        Dim strValWork As String = ""
        Dim intRtn As Integer = -255

        Try
            '伝票事業部コード
            If Com05_IniGet(gstrMyPgIniFullPath, MyBase.Name, "Juni_DenJigyouCd", strValWork) >= 0 Then
                m_Joken.SubJokenJuni.DenJigyouCd = strValWork
            End If

            If Com05_IniGet(gstrMyPgIniFullPath, MyBase.Name, "Juni_TopKensu", strValWork) = 0 Then
                ' CInt throws on non-numeric text, and the Catch then shows the message and
                ' returns -255; the flags below are not read in that case.
                m_Joken.SubJokenJuni.TopKensu = CInt(strValWork)
            End If

            If Com05_IniGet(gstrMyPgIniFullPath, MyBase.Name, "Juni_Jogai_0", strValWork) = 0 And strValWork = "0" Then
                m_Joken.SubJokenJuni.Jogai_0 = False
            Else
                m_Joken.SubJokenJuni.Jogai_0 = True
            End If
            If Com05_IniGet(gstrMyPgIniFullPath, MyBase.Name, "Suii_Jogai_All0", strValWork) = 0 And strValWork = "0" Then
                m_Joken.SubJokenSuii.Jogai_All0 = False
            Else
                m_Joken.SubJokenSuii.Jogai_All0 = True
            End If

            intRtn = 0

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' Saves the same four values that ReadIni reads, writing the Boolean flags as "1" or "0" so
    ''' ReadIni's "0"-only test maps them back.
    ''' </summary>
    Private Function WriteIni() As Integer

        Dim strMSGTITLE As String = ""
        Dim intRtn As Integer = -255

        Try

            Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "Juni_DenJigyouCd", m_Joken.SubJokenJuni.DenJigyouCd)

            Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "Juni_TopKensu", m_Joken.SubJokenJuni.TopKensu)
            If m_Joken.SubJokenJuni.Jogai_0 = True Then
                Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "Juni_Jogai_0", "1")
            Else
                Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "Juni_Jogai_0", "0")
            End If
            If m_Joken.SubJokenSuii.Jogai_All0 = True Then
                Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "Suii_Jogai_All0", "1")
            Else
                Com05_IniSet(gstrMyPgIniFullPath, MyBase.Name, "Suii_Jogai_All0", "0")
            End If

            intRtn = 0

        Catch ex As Exception
            strMSGTITLE = ex.Message & vbCrLf & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strMSGTITLE <> "" Then
                MessageBox.Show(strMSGTITLE, "仕入分析表", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRtn

    End Function

    ''' <summary>
    ''' The ranking report works on whole dates with a month-view calendar and shows the
    ''' amount/quantity radios, resetting them to amount; the trend report works on year and month
    ''' with a year-view calendar and shows the sort order instead.
    ''' </summary>
    Private Sub cboTyohyo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTyohyo.SelectedIndexChanged
        If cboTyohyo.SelectedIndex = 0 Then '順位表
            '日付がyyyyMMdd型
            With txtKikanFr
                .DropDownCalendar.CalendarType = CalendarType.MonthView
                .Fields.Clear()
                .Fields.AddRange("yyyMMdd")
                .DisplayFields.Clear()
                .DisplayFields.AddRange("yyyy/MM/dd")
            End With
            With txtKikanTo
                .DropDownCalendar.CalendarType = CalendarType.MonthView
                .Fields.Clear()
                .Fields.AddRange("yyyMMdd")
                .DisplayFields.Clear()
                .DisplayFields.AddRange("yyyy/MM/dd")
            End With
            lblSort.Visible = False
            cboSort.Visible = False
            radKin.Visible = True
            radSur.Visible = True
            radKin.Checked = True
        Else
            '日付がyyyyMM型
            With txtKikanFr
                .DropDownCalendar.CalendarType = CalendarType.YearView
                .Fields.Clear()
                .Fields.AddRange("yyyMM")
                .DisplayFields.Clear()
                .DisplayFields.AddRange("yyyy年MM月度")
            End With
            With txtKikanTo
                .DropDownCalendar.CalendarType = CalendarType.YearView
                .Fields.Clear()
                .Fields.AddRange("yyyMM")
                .DisplayFields.Clear()
                .DisplayFields.AddRange("yyyy年MM月度")
            End With
            lblSort.Visible = True
            cboSort.Visible = True
            radKin.Visible = False
            radSur.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Switching the grouping clears the classification code and its labels, points the code box at
    ''' supplier or product classification 1, and rebuilds the sort list with SuiiSortType tags,
    ''' selecting the first entry. In the ranking report quantity is allowed only for products; for
    ''' suppliers the selection falls back to amount and the quantity radio is locked.
    ''' </summary>
    Private Sub cboSyukei_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSyukei.SelectedIndexChanged
        txtBassui.ReadOnly = False
        txtBassui.Text = ""
        lblBassuiRm.Text = ""
        lblBassuiHjo.Text = ""
        Select Case cboSyukei.SelectedIndex
            Case 0 '仕入先
                txtBassui.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.SirskBnr1
                lblBassuiHjo.Text = "(仕入先分類1)"
                With cboSort
                    .ReadOnly = False
                    .Items.Clear()
                    .AddList("仕入先コード順", MDL_LS41_001.SuiiSortType.CdJun)
                    .AddList("仕入先分類・仕入先コード順", MDL_LS41_001.SuiiSortType.SirBnr)
                    .AddList("仕入先担当者・仕入先コード順", MDL_LS41_001.SuiiSortType.SirTan)
                    .SelectedIndex = 0
                End With
            Case 1 '商品
                txtBassui.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr1
                lblBassuiHjo.Text = "(商品分類１)"
                With cboSort
                    .ReadOnly = False
                    .Items.Clear()
                    .AddList("商品コード順", MDL_LS41_001.SuiiSortType.CdJun)
                    .AddList("商品分類１・商品コード順", MDL_LS41_001.SuiiSortType.HinBnr)
                    .SelectedIndex = 0
                End With
        End Select
        If cboTyohyo.SelectedIndex = 0 Then
            If cboSyukei.SelectedIndex = 1 Then
                radSur.Enabled = True
                radSur.BackColor = BackColor
            Else
                If radSur.Checked Then
                    radKin.Checked = True
                End If
                radSur.Enabled = False
                radSur.BackColor = CtlDef.lockedBackColor
            End If
        End If
    End Sub
End Class

' Drives the stocktaking list screen. The user enters a report type, count date, warehouse, up to
' six classification codes and a product code range; a search fills a grid, and F10 or F11 prints
' those rows or writes them to an Excel file. A search copies the inputs into m_Joken, fills m_ds
' through FncMakeWkTbl_1 and GetData_TanaList, and ShowData clones hidden template sheet 0 once
' for each non-empty DataTable. F10 and F11 both run PrintCommon, which sets the m_Design_* layout
' and the condition text; PrintData then walks m_ds again through KaiPage and PrintKeisen.
' SubChangeMode enables F10 and F11 only after a successful search.
Imports VBReport8
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Public Class FRM_LZ31_001

    '-------------------------------------------------------------------------------
    '　機能：フォームの初期化処理
    '-------------------------------------------------------------------------------
    Public Sub New()

        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Errors below are collected into strErrMsg and shown by the Finally, which also sets
        ' DialogResult to Abort. A failing SetSpdDefine instead exits early with nothing shown
        ' here, because that function shows its own message.
        Dim strErrMsg As String
        Dim strvalue As String

        '初期化
        strErrMsg = ""
        ' strvalue is reused as the output buffer of every Com05_IniGet call below, so each read
        ' overwrites the value of the previous one.
        strvalue = ""

        Try

            'ＭＤＩ子画面どうしの連携を取るため、通信クラスにフォームのタイトルは常にセットしておく
            Me.Text = Me.lblFrmTitle.Text

            'コントロールの設定
            Me.pnl1.Visible = False         '前処理用

            Me.pnl1.Dock = DockStyle.Fill

            '保存した場合のみ表示位置を記録
            'ウィンドウの前回の位置を読込む()
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", strvalue) = 0 And _
                    strvalue <> "" Then
                '前回ウィンドウが最大化ならこのメソッドの内部の保存処理で最大化ボタン等が有効になる
                If strvalue = CStr(FormWindowState.Maximized) Then
                    ' A stored maximized state is applied on its own, without the saved size or
                    ' position. A stored minimized state is skipped entirely, so the form opens at
                    ' its designer size and position instead of reopening minimized.
                    Me.WindowState = FormWindowState.Maximized
                ElseIf strvalue <> CStr(FormWindowState.Minimized) Then
                    'iniファイルに書き込む対象は最小化されたときにnormalにする。
                    '最小化を記憶してiniファイルに書くと、2回めからこのフォームだけ開かなくなる。
                    'このメソッドの中で他の前処理用フォームに制御が移ることは無いため、ここでコードを
                    '実行しても最小化が解除されるように表示されることはない。
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", strvalue) = 0 And _
                            strvalue <> "" Then
                        ' Width, height, top and left are each applied only when their key is read
                        ' with status 0 and non-empty text. CInt throws on non-numeric text, which
                        ' lands in the Catch and skips the rest of the setup.
                        Me.Width = CInt(strvalue)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", strvalue) = 0 And _
                            strvalue <> "" Then
                        Me.Height = CInt(strvalue)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", strvalue) = 0 And _
                            strvalue <> "" Then
                        Me.Top = CInt(strvalue)
                    End If
                    If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", strvalue) = 0 And _
                            strvalue <> "" Then
                        Me.Left = CInt(strvalue)
                    End If
                End If
            End If

            ' Only a stored "0" clears the preview checkbox. A missing key, a failed read or any
            ' other text leaves it checked. FormClosing writes back "1" or "0".
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", strvalue) = 0 And _
                strvalue = "0" Then
                chkPreview.Checked = False
            Else
                chkPreview.Checked = True
            End If

            'Excel出力用テンプレートファイル名
            m_ExcelTemplateNm = "FkHb_ListFmt" _
                                & FK01.gstrPgID & "_" _
                                & FK01.gstrPgNm & ".xlsx"

            '印刷条件
            m_Joken.Initialize()

            ' ReadIni runs after m_Joken.Initialize, so stored Mark and exclusion options override
            ' the initial values. Its return value is not checked here; it shows its own error
            ' message.
            ReadIni()

            'コントロールの設定　2で最前面背面
            Me.pnl1.SendToBack()
            ' These SendToBack calls set the z-order of the docked panels, which WinForms docking
            ' uses when laying out pnl1, the footer and the title panel.
            Me.pnlFoot.SendToBack()
            Me.pnlTitle.SendToBack()
            ' The grid stays hidden until btnSearch_Click has filled it, and it fills the client
            ' area when shown.
            Me.spdMain.Visible = False
            Me.spdMain.Dock = DockStyle.Fill

            'スプレッドの設定
            If SetSpdDefine() <> 0 Then
                '失敗したらもうどうしようも無いです
                Exit Sub
            End If

            '初期設定
            With Me

                ' ドロップダウンリストコンボの初期選択
                cboTyohyo.SelectedIndex = 0

                '当日の日付を表示
                txtTanaYmd.Text = Today.ToString("yyyyMMdd", System.Globalization.DateTimeFormatInfo.InvariantInfo)

                txtSoukoCd.Text = ""
                txtSoukoCd.CdCheck()

                txtBnrCd1.Text = ""
                txtBnrCd1.CdCheck()
                txtBnrCd2.Text = ""
                txtBnrCd2.CdCheck()
                txtBnrCd3.Text = ""
                txtBnrCd3.CdCheck()
                txtBnrCd4.Text = ""
                txtBnrCd4.CdCheck()
                txtBnrCd5.Text = ""
                txtBnrCd5.CdCheck()
                txtBnrCd6.Text = ""
                txtBnrCd6.CdCheck()

                txtHinCdFr.Text = ""
                txtHinCdFr.CdCheck()
                txtHinCdTo.Text = ""
                txtHinCdTo.CdCheck()

            End With

        Catch ex As Exception
            ' GetFrame(0) of a new StackTrace is the current method, so the message ends with the
            ' declaring type and the method name. The same message-building pattern recurs in the
            ' methods below.
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                ' C_XLS_SHEET_NM_TANA doubles as the caption of every message box on this form.
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' A constructor cannot return a status, so construction failure is signalled
                ' through DialogResult.
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try

    End Sub

#Region "自前型定義"
    '型定義
    '----------------------------------------------------------------------
    ' スプレッドの列定数定義
    '----------------------------------------------------------------------
    'メモ：列の順序（visibleindexへ設定する値）
    'ここで定義した列挙体を元に列を可視、不可視にする
    Private Enum enmCol
        ''' <summary>
        ''' Each value is used directly as a column index on every sheet. ShowData hides Sai_Sur,
        ''' Z_Sur, Bikou and Mark for report type 0, which leaves HinCd, HinNm and C_Sur.
        ''' </summary>
        HinCd = 0
        HinNm = 1
        C_Sur = 2
        Sai_Sur = 3
        Z_Sur = 4
        Bikou = 5
        Mark = 6
    End Enum
    '画面表示モード
    Private Enum MyMode
        ''' <summary>
        ''' Set by SubChangeMode. Load moves to Init, a Load failure moves to InitErr, and a
        ''' successful search moves to Hyoji; only Hyoji makes F10 and F11 usable.
        ''' </summary>
        InitErr     '画面初期表示エラー状態
        Init        '初期状態フェイズ  ※主に、コンボボックスと日付 設定
        Hyoji       '表示状態フェイズ    Preview or 印刷の場合の表示状態
    End Enum

#End Region
    '----------------------------------------------------------------------
    '
    '   定数
    '
    '----------------------------------------------------------------------
    '----------------------------------------------------------------------
    ' 画面固有定数
    '----------------------------------------------------------------------
    Private Const C_STYLENAME_TEXT As String = "styText"
    Private Const C_STYLENAME_TEXT_RIGHT As String = "styTextRight"
    ''' <summary>
    ''' Named styles are registered once on spdMain by SetSpdDefine and applied per cell by
    ''' ShowData. stySur shows quantities with FK01.gKetaSUR_SYOSU_DISP decimals and goes on the
    ''' C_Sur, Z_Sur and Sai_Sur cells.
    ''' </summary>
    Private Const C_STYLENAME_SUR As String = "stySur"
    Private Const C_STYLENAME_INTEGER As String = "styInteger"

    '列幅定数
    Private Const C_COLWIDTH_HINCD As Integer = 150
    Private Const C_COLWIDTH_HINNM As Integer = 290
    Private Const C_COLWIDTH_C_SUR As Integer = 100
    Private Const C_COLWIDTH_Z_SUR As Integer = 100
    Private Const C_COLWIDTH_SAI_SUR As Integer = 100
    Private Const C_COLWIDTH_BIKOU As Integer = 160
    Private Const C_COLWIDTH_MARK As Integer = 60

    '帳票種別関連
    Private Const C_XLS_SHEET_NM_TANA As String = "棚卸リスト"
    ''' <summary>
    ''' Report type 0 uses the pre-count name and every other type uses the count-list name. The
    ''' name chosen serves both as the grid sheet base name in ShowData and as the template design
    ''' sheet in PrintCommon.
    ''' </summary>
    Private Const C_XLS_SHEET_NM_TANAMAE As String = "棚卸前リスト"

    ''' <summary>
    ''' C_DSN_PAGEROW becomes m_Design_PageRow in PrintCommon. The other C_DSN values equal the
    ''' literals PrintCommon assigns for the start row, the rows per detail and the border column
    ''' counts.
    ''' </summary>
    Private Const C_DSN_START_ROW As Integer = 8
    Private Const C_DSN_ROWS As Integer = 1         'デザインの明細行数
    Private Const C_DSN_PAGEROW As Integer = 44     'ページの最終行
    Private Const C_DSN_COLS_TANA As Integer = 7    '罫線を付ける列数
    Private Const C_DSN_COLS_TANAMAE As Integer = 5 '罫線を付ける列数
    'マクロ呼び出し関連
    Public Const C_XLS_CONVERT_FILENM As String = "\FkHb_HenkanMacro.xlsm"
    ''' <summary>
    ''' The macro workbook and macro name are passed with FK01.gstrXlsDirNm to Com08.COM08_RunMacro2
    ''' in SubF11Syori, after the report has been written to the chosen file.
    ''' </summary>
    Public Const C_XLS_CONVERT_MACRONM As String = "gSubConvert_FromVBReport"


#Region "自前在庫属性"
    '内部変数定義
    Private m_mode As MyMode    'フォームモード（状態遷移用）
    ''' <summary>
    ''' Holds one DataTable per output group from GetData_TanaList. ShowData turns each non-empty
    ''' table into a sheet and PrintData walks the same tables again, so printing uses the last
    ''' search result, not the cells shown in the grid.
    ''' </summary>
    Private m_ds As DataSet

    '2018/01 オーバーフロー対策
    Private m_prtJoken As Text.StringBuilder = New Text.StringBuilder    '帳票印刷の場合の、条件保持
    ' 詳細設定で設定した条件(マスタイメージ→ワークテーブル作成時の条件) は、
    ' ひとまず投げてる。

    Private m_xlsOutRowCount As Integer

    ''Excel出力用テンプレートファイル名
    Public m_ExcelTemplateNm As String

    'テンプレート定数　ワーク
    Private m_Design_StartRow As Integer
    ''' <summary>
    ''' The m_Design_* values are set by PrintCommon before PrintData runs, and are read by KaiPage,
    ''' PrintKeisen and the macro arguments in SubF11Syori. m_Design_Rows is the number of template
    ''' rows one detail takes (1). m_xlsOutRowCount is the detail offset within the current page.
    ''' </summary>
    Private m_Design_Rows As Integer
    Private m_Design_Cols As Integer
    Private m_Design_PageRow As Integer         'デザインでの最終行
    ''' <summary>
    ''' Names the sheet of the template workbook that PrintData pages through: the pre-count sheet
    ''' for report type 0 and the count-list sheet otherwise.
    ''' </summary>
    Private m_Design_ShtNm As String

#End Region

#Region "フォーム基本処理（イベント）"
    '-------------------------------------------------------------------------------
    '　機能：フォームを閉じようとするイベント
    '　引数：(INP)sender       :イベント発生元
    '　　　：(INP)e            :イベント philoSophy event
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub FRM_LZ31_001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'ウィンドウの位置を保存
        Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", Me.WindowState)
        ' Size and position are saved in every window state. The constructor ignores them when the
        ' stored state is maximized or minimized.
        Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", Me.Width)
        Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", Me.Height)
        Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", Me.Top)
        Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", Me.Left)

        'プレビュー，エクセル出力アリ/なし
        If chkPreview.Checked = True Then
            ' Written as "1" or "0" because the constructor clears the preview checkbox only on
            ' "0".
            Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", "1")
        Else
            Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", "0")
        End If

        'ini保存
        WriteIni()

    End Sub


    '-------------------------------------------------------------------------------
    '　機能：キー押下時のイベント
    '　引数：(INP)sender       :イベント発生元
    '　　　：(INP)e            :キーイベント
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub FRM_LZ31_001_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'アクティブコントロールでのキー下時のイベントが完了してから
        'この下のキー押下時のイベントに移行したいので、アクティブコントロールがドロップダウン
        'されていない、かつ、enableがTrueの場合にのみ処理を行う
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) = True Then Exit Sub
        ' The form is disabled while a search or a print runs, so F1 cannot start a second search
        ' in the middle of one.
        If Me.Enabled = False Then Exit Sub

        Select Case (e.KeyCode)
            Case Keys.F1
                ' Handled stops further processing of the key. F1 runs the same search as the
                ' search button, with Nothing as sender and event arguments.
                e.Handled = True
                Call btnSearch_Click(Nothing, Nothing)
            Case Else
        End Select

    End Sub

    ' イニシャライズ
    Private Sub FRM_LZ31_001_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Load registers this window with FK01_UpdateActivePG before anything else. A negative
        ' result exits, and the Finally still runs; it switches to InitErr only if strErrMsg has
        ' been filled.
        Dim strErrMsg As String = ""

        Try
            'フォーム立ち上げ(アクティブPG更新)  
            If FK01.FK01_UpdateActivePG(FK01.gstrPgID, Me.Handle, strErrMsg) < 0 Then
                Exit Sub
            End If
            'フォーム立ち上げ　完了

            'ショートカットキーカスタマイズ読込
            Call CtlDef.SetShortcuts(Me, GcShortcut1, {Me.txtSoukoCd.Name})


            '初期モードへ移行
            SubChangeMode(MyMode.Init)

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' On any error the form enters InitErr, which hides the input panel and leaves F5
                ' to F11 out of use.
                Call SubChangeMode(MyMode.InitErr)
            End If
        End Try

    End Sub

    ' スプレッドの定義
    Private Function SetSpdDefine() As Integer
        ' Returns 0 only when all four named styles are registered and sheet 0 has been reset. A
        ' failing registration leaves through Exit Try and returns -255.
        Dim strErrMsg As String = ""
        Const FUNCTION_RETURN_OK As Integer = 0
        Const FUNCTION_RETURN_NG As Integer = -255
        Dim rtn As Integer = FUNCTION_RETURN_NG

        Try
            'タブの向き
            Me.spdMain.TabStripPlacement = FarPoint.Win.Spread.TabStripPlacement.Top

            'フォーカスインジケータの表示
            SpdComm.SetFocusIndicator(Me.spdMain)
            '■日本語入力OFF
            SpdComm.ChangeInputmap(Me.spdMain)

            'シートの設定
            'スプレッドの設定
            spdMain.Sheets(0).ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
            ' R1C1 references, Normal operation mode and a hidden row header are set on sheet 0
            ' only. ShowData clones that sheet, so every data sheet inherits these settings.
            spdMain.Sheets(0).OperationMode = FarPoint.Win.Spread.OperationMode.Normal
            spdMain.Sheets(0).RowHeader.Visible = False

            '******************************
            '   style名前定義
            '******************************
            If SpdComm.AddNamedStyle_Text(spdMain, C_STYLENAME_TEXT, strErrMsg, 255, True, _
                FarPoint.Win.Spread.CellHorizontalAlignment.Left, FarPoint.Win.Spread.CellVerticalAlignment.Center) _
                    <> FUNCTION_RETURN_OK Then
                ' Exit Try jumps past the Return below, so the function falls through to Return
                ' rtn with -255. Any text left in strErrMsg is shown by the Finally.
                Exit Try
            End If
            If SpdComm.AddNamedStyle_Text(spdMain, C_STYLENAME_TEXT_RIGHT, strErrMsg, 255, True, _
                FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center) _
                    <> FUNCTION_RETURN_OK Then
                Exit Try
            End If
            ' The quantity style uses FK01.gKetaSUR_SYOSU_DISP decimal places within -9999999 to
            ' 9999999.
            If SpdComm.AddNamedStyle_Currency(spdMain, C_STYLENAME_SUR, FK01.gKetaSUR_SYOSU_DISP, _
                -9999999, 9999999, True, strErrMsg) _
                    <> FUNCTION_RETURN_OK Then
                Exit Try
            End If
            ' The integer style has no decimals and a range of plus or minus 99999999999999.
            If SpdComm.AddNamedStyle_Currency(spdMain, C_STYLENAME_INTEGER, 0, _
                -99999999999999, 99999999999999, True, strErrMsg) _
                    <> FUNCTION_RETURN_OK Then
                Exit Try
            End If

            'シートの非表示設定
            With spdMain.Sheets(0)
                ' Sheet 0 is kept hidden and empty as a template. ShowData serializes it to clone
                ' one visible sheet per data table, so settings made on it carry over to every
                ' clone.
                .Visible = False
                .RowCount = 0
            End With

            Return FUNCTION_RETURN_OK

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return rtn

    End Function

#End Region

#Region "詳細設定ボタン　詳細設定ボタンクリック"

    '-------------------------------------------------------------------------------
    '　機能：詳細設定ボタンクリックイベント
    '　引数：(INP)sender       :イベント発生元
    '　　　：(INP)e            :イベント philoSophy event
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub btnSyosai_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyosai.Click
        Dim strErrMsg As String = ""
        Dim frmSyosai As FRM_LZ31_002 = Nothing

        Try
            '詳細設定の活性制御
            frmSyosai = New FRM_LZ31_002

            ' Report type 0 is the type for which ShowData hides the mark and counted-quantity
            ' columns. For it, the mark filter is forced to MarkAll and the zero-quantity
            ' exclusion is cleared; for other types, the book-quantity exclusion is cleared
            ' instead.
            If cboTyohyo.SelectedIndex = 0 Then
                frmSyosai.radMarkAll.Enabled = False       '全てラジオボタンの非活性化
                frmSyosai.radMarkOn.Enabled = False
                frmSyosai.radMarkOff.Enabled = False
                frmSyosai.chkJogai_Sur0.Enabled = False       '数量0を除く 非活性化
                frmSyosai.chkJogai_ThoboSur0.Enabled = True      '数量0を除く 活性化
                ' These m_Joken changes are made before the dialog opens, so they stay in effect
                ' even when it is cancelled, and WriteIni stores them on close.
                m_Joken.Mark = Mark.MarkAll
                m_Joken.Jogai_Sur0 = False
            Else
                frmSyosai.radMarkAll.Enabled = True
                frmSyosai.radMarkOn.Enabled = True
                frmSyosai.radMarkOff.Enabled = True
                frmSyosai.chkJogai_Sur0.Enabled = True       '数量0を除く 活性化
                frmSyosai.chkJogai_ThoboSur0.Enabled = False     '数量0を除く 非活性化
                frmSyosai.chkJogai_ThoboSur0.Checked = False     '数量0を除く クリア
                m_Joken.Jogai_TyoboSur0 = False
            End If

            '条件詳細設定
            If frmSyosai.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                'OK以外は何もせず終了 既に取得した一覧をそのまま表示(現状維持)
                Exit Try
            End If

            '取得（条件が選択された時）
            Call btnSearch_Click(Nothing, Nothing)

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name

            ' Re-enables the form and restores the cursor in case the failure happened inside the
            ' search started from this handler.
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If frmSyosai IsNot Nothing Then
                ' The dialog is disposed on every outcome, because a form shown with ShowDialog is
                ' not disposed when it closes.
                frmSyosai.Dispose()
                frmSyosai = Nothing
            End If
        End Try

    End Sub

#End Region

#Region "集計ボタン　集計ボタンクリック"
    '-------------------------------------------------------------------------------
    '　機能：集計ボタンクリック
    '　引数：(INP)sender       :イベント発生元
    '　　　：(INP)e            :イベント philoSophy event
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' Runs validation, data retrieval and display in that order; each step shows its own
        ' message and returns a negative value on failure. Exit Sub on failure still runs the
        ' Finally, which closes the progress form and re-enables this form.
        Dim strErrMsg As String = ""

        Try
            'ローディング中にする
            Me.Enabled = False
            ' Disabling the form blocks F1 and the buttons while the search runs; the Finally
            ' re-enables it on every exit.
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            'エラーチェック
            '未入力や値不備があればFALSE　ある場合はメッセージ出力、Enable=True,回帰を行っている
            If FncErrCheck() < 0 Then Exit Sub

            '一覧表示エリアを非表示
            Me.spdMain.Visible = False

            '改シートの制御 シート数1を超える分を消す
            For i1 As Integer = 1 To spdMain.Sheets.Count - 1
                ' Index 1 is removed on each pass, so template sheet 0 survives. With four sheets,
                ' i1 runs from 1 to 3 and three sheets are removed. ShowData relies on this and
                ' writes the n-th added sheet as Sheets(n).
                spdMain.Sheets.RemoveAt(1)
            Next

            '進捗画面呼び出し
            m_frmSyori = New FRM_COM09_001(Me, True, _
                                           New String() {"ワーク１作成中", _
                                                         "データ取得中", _
                                                         "データ表示中"})
            '第1引数→確認メッセージの表示フラグ(True/指定なし :ダイアログボックス表示,Falseダイアログボックス非表示)
            '第2引数→定数配列、指定したプログレスパーメッセージを表示し、カウントアップ処理に応じて使い分ける

            '棚卸データを取得
            m_frmSyori.SetBarValue(1)
            'ワークテーブル作成　2016/09/29
            If GetTanaListData() < 0 Then Exit Sub

            'データをスプレッドに取得　2016/03/29
            If ShowData() < 0 Then Exit Sub

            '一覧表示
            If Me.spdMain.Sheets.Count > 1 Then
                '2枚目のシートを隠してからもう一度表示するための処理
                Me.spdMain.ActiveSheet = Me.spdMain.Sheets(1)
                ' Activating cell (0,1) with top/left positioning and then cell (0,0) with nearest
                ' positioning scrolls the first data sheet to its top-left corner and leaves the
                ' focus on its first cell.
                Me.spdMain.ActiveSheet.SetActiveCell(0, 1)
                Me.spdMain.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, _
                                          FarPoint.Win.Spread.HorizontalPosition.Left)
                Me.spdMain.ActiveSheet.SetActiveCell(0, 0)
                Me.spdMain.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, _
                                          FarPoint.Win.Spread.HorizontalPosition.Nearest)
            Else
                ' No table had rows, so no sheet was added and the empty template sheet is shown.
                ' SubF11Syori then finds no rows and reports that there is nothing to output.
                Me.spdMain.Sheets(0).Visible = True
                Me.spdMain.ActiveSheet = Me.spdMain.Sheets(0)
            End If

            '一覧表示エリアを表示
            Me.spdMain.Visible = True


            '全てを表示した時点で、入力フォームにフォーカスを戻す処理
            FK01.FK01_FncToTopGamen(Me.Handle, strErrMsg)

            'メッセージ画面終了
            m_frmSyori.Close()
            ' Closed and cleared on success. The Finally closes the progress form only while it is
            ' still set, so it handles just the early-exit and error paths.
            m_frmSyori = Nothing

            '一覧表示は使用可
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default

            ' Hyoji is entered only on this success path, which makes F10 and F11 usable.
            SubChangeMode(MyMode.Hyoji)


        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally

            Try
                ' Errors while closing the progress form are ignored, so this form is still
                ' re-enabled and any message is still shown.
                If m_frmSyori IsNot Nothing Then

                    FK01.FK01_FncToTopGamen(Me.Handle, "")
                    'メッセージ画面終了
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            '一覧表示は使用可
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default


            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

#End Region

#Region "各種データ取得処理　FncErrCheck()"
    '-------------------------------------------------------------------------------
    '　機能：エラーチェック処理
    '　引数：(INP)無し
    '　　　：(OUT)無し
    '　戻値：正常   ： 0
    '　　　：エラー ： 負数  =>    -255　を設定
    '-------------------------------------------------------------------------------
    Private Function FncErrCheck() As Integer

        ' Returns 0 when all checks pass. At the first failing check it focuses the offending box,
        ' re-enables the form, shows the message and returns -255. The checks run in order: count
        ' date, then warehouse, then product range.
        Dim strErrMsg As String = ""

        Const FUNCTION_RETURN_OK As Integer = 0
        Const FUNCTION_RETURN_NG As Integer = -255
        Dim rtn As Integer = FUNCTION_RETURN_NG

        Try
            '棚卸日
            If Trim(Me.txtTanaYmd.Text) = "" Then
                Me.ActiveControl = Me.txtTanaYmd
                strErrMsg = "棚卸日を指定してください"
            '倉庫
            ElseIf Trim(Me.txtSoukoCd.Text) = "" Then
                Me.ActiveControl = Me.txtSoukoCd
                strErrMsg = "倉庫を指定してください"
            '商品範囲(開始＞終了ならエラー)
            ElseIf Trim(Me.txtHinCdFr.Text) <> "" And Trim(Me.txtHinCdTo.Text) <> "" _
                    AndAlso Me.txtHinCdFr.Text > Me.txtHinCdTo.Text Then
                ' The range check applies only when both ends are filled, and it compares text,
                ' not numbers. From "9" with To "10" counts as reversed because "9" sorts after
                ' "1".
                Me.ActiveControl = Me.txtHinCdFr
                strErrMsg = "商品の範囲指定が不正です"
            Else
                Return FUNCTION_RETURN_OK
            End If

            '一覧表示は使用可
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Cleared after being shown, so the Finally does not show it a second time; from here
            ' on the Finally reports only exceptions.
            strErrMsg = ""

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return rtn

    End Function


#End Region

#Region "棚卸リスト作成処理"
    '-------------------------------------------------------------------------------
    '　機能：棚卸リストのデータ取得
    '　戻値：正常   ： 0
    '　　　：エラー ： -255
    '-------------------------------------------------------------------------------
    Private Function GetTanaListData() As Integer

        Dim strErrMsg As String = ""

        Const FUNCTION_RETURN_OK As Integer = 0
        Const FUNCTION_RETURN_NG As Integer = -255
        Dim rtn As Integer = FUNCTION_RETURN_NG


        Try

            ' m_Joken receives the trimmed inputs and the displayed warehouse name.
            ' FncMakeWkTbl_1, GetData_TanaList, ShowData and the print methods read from it, so it
            ' holds the conditions of the last search.
            m_Joken.Tyohyo = cboTyohyo.SelectedIndex
            m_Joken.TanaYmd = Trim(txtTanaYmd.Text)
            m_Joken.SoukoCd = Trim(txtSoukoCd.Text)
            m_Joken.SoukoRm = Trim(lblSoukoNm.Text)
            m_Joken.HinBnrCd1 = Trim(txtBnrCd1.Text)
            m_Joken.HinBnrCd2 = Trim(txtBnrCd2.Text)
            m_Joken.HinBnrCd3 = Trim(txtBnrCd3.Text)
            m_Joken.HinBnrCd4 = Trim(txtBnrCd4.Text)
            m_Joken.HinBnrCd5 = Trim(txtBnrCd5.Text)
            m_Joken.HinBnrCd6 = Trim(txtBnrCd6.Text)
            m_Joken.HinCdFr = Trim(txtHinCdFr.Text)
            m_Joken.HinCdTo = Trim(txtHinCdTo.Text)

            'ワークテーブル作成　2016/09/28
            If FncMakeWkTbl_1(strErrMsg) <> FUNCTION_RETURN_OK Then Exit Try

            m_frmSyori.SetBarValue(1)

            ' The previous DataSet is disposed and replaced by a fresh one, so the earlier result
            ' is gone even if this retrieval fails.
            If m_ds IsNot Nothing Then
                m_ds.Dispose()
                m_ds = Nothing
            End If
            m_ds = New DataSet
            If GetData_TanaList(m_ds, strErrMsg) < FUNCTION_RETURN_OK Then Exit Try

            'プログレスバーをカウントアップ
            m_frmSyori.CountUp(1)

            'メッセージキュー呼び出し　2017/08
            Application.DoEvents()

            '中止
            If m_frmSyori.CancelClicked = True Then
                ' DoEvents above lets the progress form process a cancel click. A cancel returns
                ' -255 with the cancel message.
                strErrMsg = "処理を中止しました。"
                Exit Try
            End If

            Return FUNCTION_RETURN_OK

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                ' Only this exact no-data text is shown as information rather than as a warning,
                ' so the wording must match the text that ends up in strErrMsg.
                If strErrMsg = "指定した倉庫、棚卸日での棚卸データはありませんでした" Then
                    MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        End Try

        Return rtn

    End Function

#End Region

#Region "スプレッドにデータを取得"
    '-------------------------------------------------------------------------------
    '　機能：取得したデータをスプレッドに表示する
    '　戻値：正常   ： 0
    '　　　：エラー ： 負数  =>    -255　を設定
    '-------------------------------------------------------------------------------
    Private Function ShowData() As Integer

        Dim strErrMsg As String = ""

        Dim cntTable As Integer = 0

        Const FUNCTION_RETURN_OK As Integer = 0
        Const FUNCTION_RETURN_NG As Integer = -255
        Dim rtn As Integer = FUNCTION_RETURN_NG

        Try
            '元のシートを非表示にすることで、シート追加時に画面が反応する「ちらつき」を押さえる
            With Me.spdMain.Sheets(0)
                ' Hiding the template first avoids repainting while sheets are added. Column
                ' visibility set here is carried into every clone made below.
                .Visible = False

                If (m_Joken.Tyohyo = 0) Then
                    ' Report type 0 shows only product code, product name and book quantity.
                    .Columns(enmCol.Z_Sur).Visible = False
                    .Columns(enmCol.Sai_Sur).Visible = False
                    .Columns(enmCol.Bikou).Visible = False
                    .Columns(enmCol.Mark).Visible = False
                Else
                    .Columns(enmCol.Z_Sur).Visible = True
                    .Columns(enmCol.Sai_Sur).Visible = True
                    .Columns(enmCol.Bikou).Visible = True
                    .Columns(enmCol.Mark).Visible = True
                End If

            End With

            'プログレスバーの最大値を設定する
            '棚卸リスト1件ごとにカウントアップする
            m_frmSyori.SetBarValue(m_ds.Tables.Count - 1)

            '2018/01 条件で取得したデータの件数だけ行う処理のため
            'min-max処理に変更しました。

            cntTable = 0

            For i As Integer = 0 To m_ds.Tables.Count - 1

                ' Empty tables produce no sheet, but they still count toward progress and still
                ' pass through the cancel check below.
                If Not m_ds.Tables(i).Rows.Count = 0 Then

                    cntTable += 1
                    Dim wkSheet As FarPoint.Win.Spread.SheetView = Nothing

                    '値がある場合は、シートの追加、データセットを行う処理
                    wkSheet = DirectCast(FarPoint.Win.Serializer.LoadObjectXml(GetType(FarPoint.Win.Spread.SheetView), _
                                                FarPoint.Win.Serializer.GetObjectXml(spdMain.Sheets(0), "CopySheet"), "CopySheet"), _
                                                FarPoint.Win.Spread.SheetView)

                    ' Cloning serializes sheet 0 to XML under the name CopySheet and loads it back
                    ' as a new SheetView. A null result is reported as a copy failure.
                    If wkSheet Is Nothing Then
                        strErrMsg = "シートのコピーに失敗しました"
                        Exit Try
                    End If

                    If (m_Joken.Tyohyo = 0) Then
                        ' SpdComm.CheckSameSheetNm derives the sheet name from the base name and
                        ' from the sheets already in spdMain.
                        wkSheet.SheetName = SpdComm.CheckSameSheetNm(spdMain, C_XLS_SHEET_NM_TANAMAE, False)
                    Else
                        wkSheet.SheetName = SpdComm.CheckSameSheetNm(spdMain, C_XLS_SHEET_NM_TANA, False)
                    End If
                    wkSheet.Visible = True

                    '新しいシートを末尾に追加する
                    Me.spdMain.Sheets.Add(wkSheet)

                    Dim cntRow As Integer = 0
                    Dim iRow As Integer = 0
                    ' Sheets.Add appends at the end, and btnSearch_Click left only sheet 0, so the
                    ' sheet just added sits at index cntTable: the first non-empty table at 1, the
                    ' second at 2.
                    With Me.spdMain.Sheets(cntTable)

                        '棚卸リストの条件からワークに登録した明細数分行う

                        For cntRow = 0 To m_ds.Tables(i).Rows.Count - 1

                            ' Rows are appended one at a time, so iRow is always the new last row.
                            ' Styles are set before the values so that the quantities get stySur
                            ' formatting.
                            .AddRows(.RowCount, 1)
                            iRow = .RowCount - 1

                            'スタイル設定
                            .Cells(iRow, enmCol.HinCd, iRow, enmCol.HinNm).StyleName = C_STYLENAME_TEXT
                            .Cells(iRow, enmCol.Bikou).StyleName = C_STYLENAME_TEXT
                            .Cells(iRow, enmCol.Mark).StyleName = C_STYLENAME_TEXT
                            .Cells(iRow, enmCol.C_Sur).StyleName = C_STYLENAME_SUR
                            .Cells(iRow, enmCol.Z_Sur).StyleName = C_STYLENAME_SUR
                            .Cells(iRow, enmCol.Sai_Sur).StyleName = C_STYLENAME_SUR

                            '商品コード・商品名
                            .Cells(iRow, enmCol.HinCd).Text = m_ds.Tables(i).Rows(cntRow)("HIN_CD").ToString
                            .Cells(iRow, enmCol.HinNm).Text = m_ds.Tables(i).Rows(cntRow)("HIN_NM").ToString

                            '帳簿在庫数
                            .Cells(iRow, enmCol.C_Sur).Value = m_ds.Tables(i).Rows(cntRow)("C_SUR")

                            ' The extra columns are filled only for the TanaList type; for type 0
                            ' they stay hidden and empty. SAI_SUR is negated for display, so a
                            ' stored 3 shows as -3.
                            If m_Joken.Tyohyo = TyohyoSyu.TanaList Then
                                '実地棚卸数
                                .Cells(iRow, enmCol.Z_Sur).Value = m_ds.Tables(i).Rows(cntRow)("Z_SUR")
                                '差異数
                                .Cells(iRow, enmCol.Sai_Sur).Value = CDec(m_ds.Tables(i).Rows(cntRow)("SAI_SUR")) * -1
                                '備考
                                .Cells(iRow, enmCol.Bikou).Value = m_ds.Tables(i).Rows(cntRow)("BIKOU")
                                'マーク
                                If m_ds.Tables(i).Rows(cntRow)("CHECK_MK").ToString = "1" Then
                                    ' A CHECK_MK of "1" shows a circle. Anything else, including a
                                    ' null value, takes the else branch.
                                    .Cells(iRow, enmCol.Mark).Value = "○"
                                Else
                                    .Cells(iRow, enmCol.Mark).Value = " "   '消えるセルだと罫線が消えてしまうので空白を入力
                                End If
                            End If
                        Next

                        '合計行を浮かせる
                        .FrozenTrailingRowCount = 1

                        '合計行に色付け
                        .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1) _
                            .BackColor = FK01.gcolorGokeiBack
                        ' Together with the frozen trailing row and the back color above, the last
                        ' row added is pinned below the scrolling area and painted with FK01's
                        ' total-row colors. Every sheet built here has at least one row, because
                        ' empty tables are skipped.
                        .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1) _
                            .ForeColor = FK01.gcolorGokeiFore

                    End With

                End If

                'プログレスバーをカウントアップ
                m_frmSyori.CountUp(2)
                'メッセージキュー呼び出し　2017/08
                Application.DoEvents()
                '中止
                If m_frmSyori.CancelClicked = True Then
                    ' A cancel leaves the sheets already added in place and returns -255.
                    ' btnSearch_Click then exits with spdMain still hidden and the mode unchanged.
                    strErrMsg = "処理を中止しました。"
                    Exit Try
                End If

            Next

            'スプレッド表示
            Return FUNCTION_RETURN_OK

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
  
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return rtn

    End Function

#End Region

#Region "画面モード設定処理　SubChangeMode()　入力モード設定"
    '-------------------------------------------------------------------------------
    '　機能：画面モードの設定
    '　引数：(INP)PI_Mode     :フォームモード
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)
        ' F5 to F9 are out of use in every mode; F10 and F11 become usable only in Hyoji.
        Dim strErrMsg As String = ""

        Try
            'アクティブ遷移質
            Select Case PI_Mode
                Case MyMode.InitErr
                    ' InitErr hides the input panel, so nothing can be entered after a failed
                    ' Load.
                    Me.pnl1.Visible = False

                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                ' Init shows the input panel and puts the focus on the report type combo.
                Case MyMode.Init
                    '入力フォームの表示を行う

                    '入力フォーム表示
                    Me.pnl1.Visible = True

                    'ボタンの活性非活性制御
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)


                    'アクティブコントロールの設定
                    Me.ActiveControl = cboTyohyo

                Case MyMode.Hyoji
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    ' Printing and Excel output open up here, once m_ds and m_Joken hold a search
                    ' result.
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Call Me.SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)
                    'スプレッドを表示
                    Me.spdMain.Visible = True
                    'アクティブコントロールの設定
                    Me.ActiveControl = Me.spdMain

                ' An unknown mode is reported, but m_mode is still assigned after the Select.
                Case Else
                    '入力パラメータが不正の場合はエラーとする
                    strErrMsg = "入力パラメータが不正です。" & vbCrLf & _
                                "PI_Mode = " & PI_Mode & "  SubChangeModeプロシージャ"
            End Select
            'フォームのモード変更（データを渡す情報黒枠制御等･･･。）
            m_mode = PI_Mode
        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

#End Region

#Region "棚卸リスト "
    ''' <summary>
    ''' F5, F6, F8 and F9 are overridden with empty bodies, matching SubChangeMode, which keeps
    ''' their buttons out of use.
    ''' </summary>
    Protected Overrides Sub SubF5Syori()
    End Sub

    Protected Overrides Sub SubF6Syori()
    End Sub

    Protected Overrides Sub SubF8Syori()
    End Sub

    Protected Overrides Sub SubF9Syori()
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：印刷処理
    '　引数：(INP)無し
    '　戻値：なし
    '------------------------------------------------------------------------------
    Protected Overrides Sub SubF10Syori()
        '20171204 印刷プレビューダイアログを使用した印刷処理に変更
        Dim strErrMsg As String = ""

        ' Prints the last search result through the preview form, either shown as a dialog or
        ' printed directly depending on chkPreview. The system default printer is switched for the
        ' job and restored in the Finally.
        Try
            'ローディング中にする
            Me.Enabled = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            'ワンプリンターセットアップ処理
            Dim prtName As String = ""
            Dim wanUseFlg As Boolean = False
            Dim wanName As String = ""

            ' The printer used last time is read from the ini; a failed read leaves prtName empty.
            Call Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "ZenkaiPrinterName", prtName)

            Dim rtnWan As String = ""
            ' A non-empty result from Com02_CheckWanPrinter is used as the printer. When the
            ' result is empty, wanName, filled by the same call, is used instead.
            rtnWan = Com02.Com02_CheckWanPrinter(prtName, wanName, wanUseFlg)


            If rtnWan = "" Then
                rtnWan = wanName
                ' With no printer at all, direct printing is refused, while preview still goes
                ' ahead with an empty printer name. Exit Sub here still runs the Finally, which
                ' restores the default printer.
                If chkPreview.Checked = False And rtnWan = "" Then
                    MessageBox.Show("使えるプリンタがありませんでした。印刷を中止します" & vbCrLf & "プリンタを設定してください", _
                                    C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK)
                    Exit Sub
                End If
            End If

            'ワンシステムでは、プレビューの UsePostScriptMode=False で固定なので
            'ワンプリンタ関連の処理はすべてWインタフェース設定用に統一します
            'プリンタ設定

            Call FK01.FK01_SetDefaultPrinter(rtnWan)

            '印刷処理
            If PrintCommon(False, strErrMsg) < 0 Then
                Exit Try
            End If

            ' The preview receives the report name, a path under FK01.gstrMyTmpDirNm, and the
            ' printer name to use as its default.
            Dim frmPreview As FRM_COM01_Preview = New FRM_COM01_Preview(C_XLS_SHEET_NM_TANA, FK01.gstrMyTmpDirNm & "\棚卸リスト", rtnWan)
            '第3引数→frmPreview内で印刷を行う時にデフォルトにする印刷先プリンタ名を渡す。
            frmPreview.SetDocument(Me.XlsxReport1.GetDocument(C_XLS_SHEET_NM_TANA))

            If chkPreview.Checked Then
                frmPreview.ShowDialog(Me)
            Else
                frmPreview.PrintDirect()
            End If
            ' Reached only when PrintCommon succeeded; on failure its message is left in strErrMsg
            ' and shown in the Finally.
            frmPreview.Dispose()
            frmPreview = Nothing

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            '終了時に初期プリンタに戻す
            FK01.FK01_SetDefaultPrinter(FK01.gstrDefaultPrinterNm)

            Try
                If m_frmSyori IsNot Nothing Then
                    FK01.FK01_FncToTopGamen(Me.Handle, "")
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            '一覧表示は使用可
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default

            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Sub

    '-------------------------------------------------------------------------------
    '　機能：エクセル印刷処理
    '　引数：(INP)無し
    '　戻値：なし
    '------------------------------------------------------------------------------
    Protected Overrides Sub SubF11Syori()

        ' Writes the last search result to an .xlsx file chosen by the user, runs the conversion
        ' macro on it, and opens it with Process.Start. Any progress form still open is closed in
        ' the Finally on every exit.
        Dim strErrMsg As String = ""

        Try
            ' The active sheet is the empty template when the search found nothing, so that case
            ' stops here with a message.
            If Me.spdMain.ActiveSheet.RowCount = 0 Then
                strErrMsg = "出力するデータがありません"
                Exit Try
            End If

            '保存ファイルを選択
            Dim baseFile As Integer
            Dim outPath As String = ""

            '2018 初回追加
            If cboTyohyo.SelectedIndex = 0 Then
                ' baseFile only carries status codes: first the dialog result, then PrintCommon's
                ' result, then the macro's. A negative value, or for the macro any non-zero value,
                ' ends the export. The suggested file name follows the report type.
                baseFile = Com08.COM08_ShowOpenFileDialog( _
                                                "保存先のファイルを指定してください", _
                                                "棚卸前リスト.xlsx", _
                                                FK01.gstrMyTmpDirNm, _
                                                outPath, strErrMsg)
            Else
                baseFile = Com08.COM08_ShowOpenFileDialog( _
                                               "保存先のファイルを指定してください", _
                                               "棚卸リスト.xlsx", _
                                               FK01.gstrMyTmpDirNm, _
                                               outPath, strErrMsg)
            End If
            If baseFile < 0 Then Exit Try
            ' The form is disabled only after the file dialog has closed; the Finally re-enables
            ' it.
            Me.Enabled = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            '印刷の共通処理
            '帳票種別、印刷条件、改頁項目（あれば）、棚卸データをスプレッドに
            '読込みます
            baseFile = PrintCommon(True, strErrMsg)
            If baseFile < 0 Then Exit Try

            '401 レポート呼び出し形式を変更→印刷プレビューコントロールを呼び出す
            Dim frmPreview As FRM_COM01_Preview = New FRM_COM01_Preview(C_XLS_SHEET_NM_TANA, outPath)
            frmPreview.SetDocument(Me.XlsxReport1.GetDocument(C_XLS_SHEET_NM_TANA))

            ' ExcelOutDirect is called on the preview form built with outPath, without showing the
            ' form.
            frmPreview.ExcelOutDirect()
            frmPreview.Dispose()

            FK01.FK01_FncToTopGamen(Me.Handle, "")

            'メッセージ画面
            m_frmSyori = New FRM_COM09_001(Me, True, New String() {"エクセル編集中"})

            'プログレスバー(1)セット
            m_frmSyori.SetBarValue(1)

            'マクロの呼び出し
            baseFile = Com08.COM08_RunMacro2(FK01.gstrXlsDirNm, C_XLS_CONVERT_FILENM, C_XLS_CONVERT_MACRONM, _
                                            outPath, strErrMsg, _
                                            New String() {outPath, m_Design_PageRow, m_Design_StartRow})
            ' After the path, the page row and the start row are passed to the macro as strings,
            ' in that order, matching the layout PrintCommon set.
            If baseFile <> 0 Then Exit Try
            'プログレスバー(2)
            m_frmSyori.CountUp(0)

            FK01.FK01_FncToTopGamen(Me.Handle, strErrMsg)
            'メッセージ画面終了
            m_frmSyori.Close()
            ' With the progress form gone, Process.Start opens the finished file with the
            ' application associated with its extension.
            m_frmSyori = Nothing

            '作成ファイルの表示
            System.Diagnostics.Process.Start(outPath)

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            Try
                If m_frmSyori IsNot Nothing Then
                    FK01.FK01_FncToTopGamen(Me.Handle, "")
                    'メッセージ画面終了
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            '処理はOKでも失敗でもメニューに戻る
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Sub

    '-------------------------------------------------------------------------------
    '　機能：印刷処理　プレビュー・直接印刷両方共通処理
    '　引数：(INP)PI_ForExcel エクセル出力の場合：True
    '　引数：(OUT)エラーメッセージ　第一引数エラーの場合に中身が入る
    '　戻値：処理の戻り値　成功 = 0 失敗 = 負値
    '------------------------------------------------------------------------------
    Protected Function PrintCommon(ByVal PI_ForExcel As Boolean, ByRef PO_ErrMsg As String) As Integer

        ' Returns 0 only after PrintData succeeds. Template-check failures and exceptions come
        ' back in PO_ErrMsg for the caller to show. PrintData shows its own messages and leaves
        ' PO_ErrMsg empty.
        Const FUNCTION_RETURN_OK As Integer = 0
        Const FUNCTION_RETURN_NG As Integer = -255
        Dim rtn As Integer = FUNCTION_RETURN_NG

        Try
            PO_ErrMsg = ""

            '帳票用EXCELファイルの存在チェック
            If Com05.Com05_CheckFileExist(FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm, False) <> 0 Then
                ' The template is looked up in FK01.gstrXlsDirNm under the name built in the
                ' constructor from the program ID and the program name.
                PO_ErrMsg = "デザインファイルがありません" & vbCrLf & _
                            "(" & FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm & ")"
                Exit Try
            End If

            '2018/01 新棚卸リスト処理
            'スプレッドに作成したデータをEXCELレポート用の構造に変換しながらコピーしていきます
            m_frmSyori = New FRM_COM09_001(Me, True, New String() {"データ出力中"})
            ' m_frmSyori is closed below only on success; on failure, the Finally of SubF10Syori
            ' or SubF11Syori closes it.
            m_frmSyori.SetBarValue(1)

            ' m_prtJoken is cleared and rebuilt for each print, and PrintData and KaiPage copy it
            ' into the **条件 cell of every page. It holds the report type text, the formatted count
            ' date and the warehouse name, then any classifications, then the product range.
            m_prtJoken.Length = 0
            m_prtJoken.Append(Me.cboTyohyo.SelectedItem.Text & " ")
            m_prtJoken.Append("棚卸日: " & Com06_DayFmt(m_Joken.TanaYmd))
            m_prtJoken.Append(" 倉庫: " & Me.lblSoukoNm.Text)

            '2018/01 取得条件　商品分類追加
            If Not m_Joken.HinBnrCd1 = "" Then
                ' A classification segment is added only for a code set in the last search, using
                ' the m_Rm text of its box.
                m_prtJoken.Append(" " & FK01.gstrHIN_BNR1 & ": " & Me.txtBnrCd1.m_Rm)
            End If
            If Not m_Joken.HinBnrCd2 = "" Then
                m_prtJoken.Append(" " & FK01.gstrHIN_BNR2 & ": " & Me.txtBnrCd2.m_Rm)
            End If
            If Not m_Joken.HinBnrCd3 = "" Then
                m_prtJoken.Append(" " & FK01.gstrHIN_BNR3 & ": " & Me.txtBnrCd3.m_Rm)
            End If
            If Not m_Joken.HinBnrCd4 = "" Then
                m_prtJoken.Append(" " & FK01.gstrHIN_BNR4 & ": " & Me.txtBnrCd4.m_Rm)
            End If
            If Not m_Joken.HinBnrCd5 = "" Then
                m_prtJoken.Append(" " & FK01.gstrHIN_BNR5 & ": " & Me.txtBnrCd5.m_Rm)
            End If
            If Not m_Joken.HinBnrCd6 = "" Then
                m_prtJoken.Append(" " & FK01.gstrHIN_BNR6 & ": " & Me.txtBnrCd6.m_Rm)
            End If
            ' The product range is appended unconditionally, even when both ends are empty.
            m_prtJoken.Append(" 商品: " & Me.txtHinCdFr.Text & " " & Me.lblHinRmFr.Text & "～" & Me.txtHinCdTo.Text & " " & Me.lblTokskRmTo.Text)

            'デザインシートの明細開始位置(行)
            m_Design_StartRow = 8

            ' Type 0 uses the pre-count design sheet with borders on five columns; other types use
            ' the count-list sheet with seven. Details start at design row 8, take one row each,
            ' and the page ends at C_DSN_PAGEROW (44).
            If (m_Joken.Tyohyo = 0) Then
                m_Design_ShtNm = C_XLS_SHEET_NM_TANAMAE
                m_Design_Cols = 5
            Else
                m_Design_ShtNm = C_XLS_SHEET_NM_TANA
                m_Design_Cols = 7
            End If
            m_Design_Rows = 1
            m_Design_PageRow = C_DSN_PAGEROW

            ' PrintData reads the m_Design_* values set just above, so they must be assigned
            ' before this call.
            If PrintData(PI_ForExcel) < 0 Then
                Exit Try
            End If

            '画面フォーカスを最前面へ戻す
            FK01.FK01_FncToTopGamen(Me.Handle, PO_ErrMsg)
            'メッセージ画面終了
            m_frmSyori.Close()
            m_frmSyori = Nothing

            rtn = FUNCTION_RETURN_OK

        Catch ex As Exception
            ' Exceptions are only stored in PO_ErrMsg, not shown here, because the callers display
            ' it.
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & _
                        New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & _
                        New StackTrace().GetFrame(0).GetMethod.Name
        End Try

        Return rtn

    End Function
#End Region

#Region "帳票制御　帳票印刷処理"
    '-------------------------------------------------------------------------------
    '　機能：印刷処理
    '　引数：(INP)PI_ForExcel エクセル出力の場合：True
    '　戻値：正常 = 0 エラー = 負値
    '------------------------------------------------------------------------------
    Private Function PrintData(ByVal PI_ForExcel As Boolean) As Integer

        ' Fills XlsxReport1 from m_ds using the m_Design_* values PrintCommon just set, then ends
        ' the report. The callers fetch the result with GetDocument under the name
        ' C_XLS_SHEET_NM_TANA.
        Dim strErrMsg As String = ""
        Dim rcvTbl As DataTable
        Dim outRow As Integer

        Const FUNCTION_RETURN_OK As Integer = 0
        Const FUNCTION_RETURN_NG As Integer = -255
        Dim rtn As Integer = FUNCTION_RETURN_NG


        Try
            Dim xlsRep As AdvanceSoftware.VBReport8.CellReport = Me.XlsxReport1

            'プログレスバーの最大値を設定する
            m_frmSyori.SetBarValue(m_ds.Tables.Count - 1)

            'EXCELレポートのデータセット
            xlsRep.FileName = FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm

            ' Report.Start uses the same name that SubF10Syori and SubF11Syori later pass to
            ' GetDocument. File() is called right after Start, before any page is started.
            xlsRep.Report.Start(C_XLS_SHEET_NM_TANA)
            xlsRep.Report.File()

            'xlsRep.Page.Start(shtNm, "1")で開始ページNo.を指定
            'xlsRep.Page.Repeat(1, 最終行)を行うと、フッダー下端から押し出された行から次ページへ
            'この繰り返しのためのデータは**で始まるセルに設定する
            'xlsRep.Cell("**項目名", 0, 0).Value = データーテーブル.Rows(行No)("列名")の形式で
            'データをセットする
            'KaiPage関数をコールし、最終行を越えた場合に改頁
            xlsRep.Page.Start(m_Design_ShtNm, "1")
            ' Page.Repeat(1, m_Design_PageRow) sets rows 1 to 44 of the design sheet as the block
            ' repeated for each page; KaiPage makes the same call after every Page.Next.
            xlsRep.Page.Repeat(1, m_Design_PageRow)

            'Excel出力用
            m_xlsOutRowCount = 0

            ' Tables are written back to back, and a new table does not force a page break. Its
            ' rows continue on the current page until KaiPage finds the page full. The header
            ' cells are rewritten for each non-empty table.
            For iT As Integer = 0 To m_ds.Tables.Count - 1

                rcvTbl = m_ds.Tables(iT)

                If Not rcvTbl.Rows.Count = 0 Then

                    ' Header cells are written at offset (0,0), so they take one value per page
                    ' rather than one per detail.
                    xlsRep.Cell("**会社コード", 0, 0).Value = FK01.gstrKaiCd
                    xlsRep.Cell("**会社略名", 0, 0).Value = FK01.gstrKaiRyk
                    xlsRep.Cell("**倉庫コード", 0, 0).Value = Me.txtSoukoCd.Text
                    xlsRep.Cell("**倉庫略名", 0, 0).Value = Me.lblSoukoNm.Text
                    xlsRep.Cell("**条件", 0, 0).Value = m_prtJoken.ToString()
                    xlsRep.Cell("**作成日", 0, 0).Value = Now.ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "作成"

                    'エクセル出力時は改シートシート名を変更する
                    If PI_ForExcel = True Then
                        ' For Excel output, the warehouse name is written into the sheet-name
                        ' cell.
                        xlsRep.Cell("**エクセル出力時改シート名", 0, 0).Value = Me.lblSoukoNm.Text
                    End If

                    For cntRow As Integer = 0 To rcvTbl.Rows.Count - 1

                        ' KaiPage runs before each row, so a full page is advanced first. After a
                        ' page break m_xlsOutRowCount is 0, which makes outRow the detail's offset
                        ' within the current page.
                        Call KaiPage(False, PI_ForExcel)
                        outRow = m_xlsOutRowCount

                        '数値セルに number書式
                        xlsRep.Cell("**帳簿在庫数量", 0, outRow).Attr.Format = FK01.gstrFmtSurSyosuDisp
                        xlsRep.Cell("**実地棚卸数量", 0, outRow).Attr.Format = FK01.gstrFmtSurSyosuDisp
                        xlsRep.Cell("**差異数量", 0, outRow).Attr.Format = FK01.gstrFmtSurSyosuDisp
                        xlsRep.Cell("**商品コード", 0, outRow).Value = rcvTbl.Rows(cntRow)("HIN_CD")
                        xlsRep.Cell("**商品名", 0, outRow).Value = rcvTbl.Rows(cntRow)("HIN_NM")
                        xlsRep.Cell("**帳簿在庫数量", 0, outRow).Value = rcvTbl.Rows(cntRow)("C_SUR")

                        If m_Joken.Tyohyo = TyohyoSyu.TanaList Then
                            xlsRep.Cell("**実地棚卸数量", 0, outRow).Value = rcvTbl.Rows(cntRow)("Z_SUR")
                            ' As in ShowData, SAI_SUR is written negated, and the extra columns
                            ' are filled only for the TanaList type.
                            xlsRep.Cell("**差異数量", 0, outRow).Value = CDec(rcvTbl.Rows(cntRow)("SAI_SUR")) * -1
                            'EXCELテンプレート備考は、数量の右に
                            xlsRep.Cell("**備考", 0, outRow).Value = rcvTbl.Rows(cntRow)("BIKOU")

                            ' Excel output uses an empty string when there is no mark, where the
                            ' grid uses a space.
                            If rcvTbl.Rows(cntRow)("CHECK_MK").ToString <> "1" Then
                                xlsRep.Cell("**マーク", 0, outRow).Value = ""
                            Else
                                xlsRep.Cell("**マーク", 0, outRow).Value = "○"
                            End If
                        End If

                        '罫線
                        If PrintKeisen() < 0 Then Exit Try

                        ' PrintKeisen above used the offset before it is advanced here; each
                        ' detail advances it by m_Design_Rows, which is 1.
                        m_xlsOutRowCount += m_Design_Rows

                    Next

                End If

                'プログレスバーをカウントアップ
                m_frmSyori.CountUp(0)
                'メッセージキュー呼び出し
                Application.DoEvents()
                '中止
                If m_frmSyori.CancelClicked = True Then
                    ' A cancel returns -255; the Finally still ends the page and the report.
                    strErrMsg = "処理を中止しました。"
                    Exit Try
                End If
            Next

            'ページのエンド
            xlsRep.Page.End()
            ' Ending the page and then the report completes the document. xlsRep is only a local
            ' reference, so clearing it leaves XlsxReport1 intact.
            xlsRep.Report.End()

            xlsRep = Nothing

            rtn = FUNCTION_RETURN_OK

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & _
                        New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & _
                        New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            Try
                ' Ends the page and the report again on every exit, so an early exit or an
                ' exception does not leave the report open. Exceptions from this second End after
                ' a successful run are ignored.
                XlsxReport1.Page.End()
                XlsxReport1.Report.End()
            Catch ex As Exception
            End Try

            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return rtn

    End Function

    '-------------------------------------------------------------------------------
    '　機能：改シート設定
    '　引数：(INP)PI_MustKaiPage 改頁を必ず行う場合：True
    '　　　：(INP)PI_ReplaceKaiSheetNm エクセル出力の場合：True
    '------------------------------------------------------------------------------
    '改頁制御関数
    '戻り値がTRUEの場合は、直前の明細行が改頁された行、FALSEの場合は、未改頁行を表す
    Private Function KaiPage(ByVal PI_MustKaiPage As Boolean, ByVal PI_ReplaceKaiSheetNm As Boolean) As Boolean
        ' Returns True when it starts a new page. A break happens when it is forced, or when the
        ' next detail would start at or past the last page row, or would run beyond it.
        KaiPage = False

        Dim tmpRowCount As Integer

        Dim xlsRep As AdvanceSoftware.VBReport8.CellReport = Me.XlsxReport1

        ' tmpRowCount is the next detail's offset plus the design start row. With start row 8 and
        ' last row 44, offsets 0 to 35 fit; offset 36 gives 44 and triggers a new page, so 36
        ' details fit on each page.
        tmpRowCount = m_xlsOutRowCount + m_Design_StartRow

        ' The second test matters only for details taller than one row; with m_Design_Rows = 1 it
        ' can be true only when the first test is also true.
        If PI_MustKaiPage Or tmpRowCount >= m_Design_PageRow Or _
            tmpRowCount + (m_Design_Rows - 1) > m_Design_PageRow Then

            With xlsRep
                ' Page.Next(True) starts the next page, and Repeat registers the repeat block
                ' again for it. The header cells below must then be filled again for the new page.
                .Page.Next(True)
                .Page.Repeat(1, m_Design_PageRow)

                .Cell("**会社コード", 0, 0).Value = FK01.gstrKaiCd
                .Cell("**会社略名", 0, 0).Value = FK01.gstrKaiRyk
                .Cell("**倉庫コード", 0, 0).Value = Me.txtSoukoCd.Text
                .Cell("**倉庫略名", 0, 0).Value = Me.lblSoukoNm.Text
                .Cell("**条件", 0, 0).Value = m_prtJoken.ToString()
                .Cell("**作成日", 0, 0).Value = Now.ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "作成"

                'エクセル出力時は改シートシート名を変更する
                If PI_MustKaiPage And PI_ReplaceKaiSheetNm Then
                    .Cell("**エクセル出力時改シート名", 0, 0).Value = Me.lblSoukoNm.Text
                End If

                ' Resetting the offset makes the next detail land on the first detail row of the
                ' new page.
                m_xlsOutRowCount = 0
                KaiPage = True

            End With
        End If

        xlsRep = Nothing

        Return KaiPage

    End Function

    '-------------------------------------------------------------------------------
    '　機能：罫線印刷
    '　引数：なし
    '　戻値：正常 = 0 エラー = 負値
    '------------------------------------------------------------------------------
    Private Function PrintKeisen() As Integer

        Dim strErrMsg As String = ""
        Const FUNCTION_RETURN_OK As Integer = 0
        Const FUNCTION_RETURN_NG As Integer = -255
        Dim rtn As Integer = FUNCTION_RETURN_NG

        Try

            With XlsxReport1

                ' Draws a thin box around the current detail. Right borders on every cell of the
                ' block give the inner column lines; then come the top border, the bottom border,
                ' the left border of column 1 and the right border of the last column. The row is
                ' m_Design_StartRow + m_xlsOutRowCount - 1; for offset 3 that is row 10, spanning
                ' columns 1 to 7 for the count list.
                .Pos(1, m_Design_StartRow + m_xlsOutRowCount - 1, m_Design_Cols, _
                     m_Design_StartRow + m_xlsOutRowCount - 1 + (m_Design_Rows - 1)).Attr _
                     .LineRight(AdvanceSoftware.VBReport8.BorderStyle.Thin, AdvanceSoftware.VBReport8.xlColor.Automatic)
                .Pos(1, m_Design_StartRow + m_xlsOutRowCount - 1, m_Design_Cols, m_Design_StartRow + _
                     m_xlsOutRowCount - 1).Attr.LineTop(AdvanceSoftware.VBReport8.BorderStyle.Thin, _
                     AdvanceSoftware.VBReport8.xlColor.Automatic)
                .Pos(1, m_Design_StartRow + m_xlsOutRowCount - 1 + (m_Design_Rows - 1), m_Design_Cols, _
                     m_Design_StartRow + m_xlsOutRowCount - 1 + (m_Design_Rows - 1)).Attr _
                     .LineBottom(AdvanceSoftware.VBReport8.BorderStyle.Thin, AdvanceSoftware.VBReport8.xlColor.Automatic)
                .Pos(1, m_Design_StartRow + m_xlsOutRowCount - 1, 1, m_Design_StartRow + _
                     m_xlsOutRowCount - 1 + (m_Design_Rows - 1)).Attr.LineLeft _
                     (AdvanceSoftware.VBReport8.BorderStyle.Thin, AdvanceSoftware.VBReport8.xlColor.Automatic)
                .Pos(m_Design_Cols, m_Design_StartRow + m_xlsOutRowCount - 1, m_Design_Cols, _
                     m_Design_StartRow + m_xlsOutRowCount - 1 + (m_Design_Rows - 1)).Attr _
                     .LineRight(AdvanceSoftware.VBReport8.BorderStyle.Thin, AdvanceSoftware.VBReport8.xlColor.Automatic)

                ' Reached only when every border call succeeded; an exception leaves -255 and
                ' shows its message.
                rtn = FUNCTION_RETURN_OK

            End With

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
        Return rtn

    End Function

    '-------------------------------------------------------------------------------
    '　機能：帳票エラー発生時の処理
    '------------------------------------------------------------------------------
    Private Sub XlsxReport1_Error(ByVal sender As System.Object, ByVal e As AdvanceSoftware.VBReport8.ReportErrorEventArgs) Handles XlsxReport1.Error
        ' Report errors raised by XlsxReport1 are passed, with their event arguments, to
        ' Com02_JudgeVBReportError.
        Com02.Com02_JudgeVBReportError(Me.XlsxReport1, e)
    End Sub

#End Region

#Region "Iniファイル関連"

    '-------------------------------------------------------------------------------
    '　機能：商品コード(開始)確定時、終了が開始より小さければ終了に開始をセットする
    '-------------------------------------------------------------------------------
    Private Sub txtTokskCdFr_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHinCdFr.Validated
        ' Compares text, and an empty To sorts before any From. Leaving To blank and entering
        ' "A001" as From therefore copies "A001" and its name into the To side. A To already at or
        ' above From is kept.
        If Me.txtHinCdTo.Text < Me.txtHinCdFr.Text Then
            Me.txtHinCdTo.Text = Me.txtHinCdFr.Text
            Me.lblTokskRmTo.Text = Me.lblHinRmFr.Text
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　機能：INIの内容をクラス変数＆コントロールにセットする
    '　引数：（なし）
    '　戻値：int 0=正常終了 0以外=異常終了
    '-------------------------------------------------------------------------------
    Private Function ReadIni() As Integer
        ' Loads the detail-dialog options into m_Joken. If a key cannot be read, Mark keeps its
        ' value from m_Joken.Initialize, while both exclusion flags are set to False.
        Const FUNCTION_RETURN_OK As Integer = 0
        Const FUNCTION_RETURN_NG As Integer = -255
        Dim intRtn As Integer = FUNCTION_RETURN_NG                'このメソッドでの戻り値

        Dim strErrMsg As String = ""
        Dim strvalue As String = ""

        Try

            'マーク
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "Mark", strvalue) = 0 And _
                strvalue <> "" Then

                ' CInt throws on non-numeric text; the exception is caught and shown, and the
                ' exclusion flags below are then not read.
                m_Joken.Mark = CInt(strvalue)
            End If
            '数量0を除く
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "Jogai_Sur0", strvalue) = 0 And _
                strvalue = "1" Then

                ' Only "1" turns the flag on, and WriteIni always writes "1" or "0".
                m_Joken.Jogai_Sur0 = True
            Else
                m_Joken.Jogai_Sur0 = False
            End If

            '数量0を除く 帳簿在庫数
            If Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "Jogai_TyoboSur0", strvalue) = 0 And _
                strvalue = "1" Then

                m_Joken.Jogai_TyoboSur0 = True
            Else
                m_Joken.Jogai_TyoboSur0 = False
            End If

            intRtn = FUNCTION_RETURN_OK

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRtn

    End Function


    '-------------------------------------------------------------------------------
    '　機能：現在の状態をIniファイル書き込む
    '　引数：なし
    '　戻値：int 0=正常終了 0以外=異常終了
    '-------------------------------------------------------------------------------
    Private Function WriteIni() As Integer

        ' Stores the options under this form's section. It is called from FormClosing, so the
        ' m_Joken values at close time are kept, including those forced by btnSyosai_Click.
        Dim strErrMsg As String = ""

        Const FUNCTION_RETURN_OK As Integer = 0
        Const FUNCTION_RETURN_NG As Integer = -255
        Dim rtn As Integer = FUNCTION_RETURN_NG

        Try

            'マーク
            Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Mark", m_Joken.Mark)

            '数量0を除く
            If m_Joken.Jogai_Sur0 = True Then
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Jogai_Sur0", "1")
            Else
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Jogai_Sur0", "0")
            End If

            '数量0を除く 帳簿在庫数
            If m_Joken.Jogai_TyoboSur0 = True Then
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Jogai_TyoboSur0", "1")
            Else
                Call Com05.Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Jogai_TyoboSur0", "0")
            End If

            rtn = FUNCTION_RETURN_OK

        Catch ex As Exception
            strErrMsg = ex.Message & vbNewLine & vbNewLine & New StackTrace().GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & New StackTrace().GetFrame(0).GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_XLS_SHEET_NM_TANA, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
        Return rtn

    End Function
#End Region

#Region "倉庫　入力後処理　KeyDown"
    Private Sub txtSoukoCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSoukoCd.KeyDown
        ' Only Enter is handled. With a code entered, focus moves on; with an empty box,
        ' ShowSansyo is called as if F4 had been pressed.
        If e.KeyCode <> System.Windows.Forms.Keys.Enter Then Exit Sub

        If txtSoukoCd.Text <> "" Then
            ' The arguments select the next control forward, stopping only at tab stops, including
            ' nested controls and wrapping around at the end.
            Call SelectNextControl(txtSoukoCd, True, True, True, True)
        Else
            Call txtSoukoCd.ShowSansyo(New KeyEventArgs(Keys.F4))
        End If
    End Sub

#End Region


End Class

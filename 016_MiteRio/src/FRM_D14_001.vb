' Lets a user with execute permission pick an office and a sales-date range, then recalculate
' sales cost and shipment amounts in that order, each step writing its own run log. The
' constructor checks permission and creates the shared g_clsUri and g_clsNsk components on
' gcnnMain. Load registers the running program, restores the saved window placement, fills the
' office combo and default dates, then switches to condition mode. F5 leads to SubMainProc, which
' validates through ErrCheck_Joken, calls RecalcUriageGenka and then RecalcNskKin, and summarizes
' both results. The form is disabled while the run lasts, and closing saves the placement back to
' the same ini keys that Load reads.
#Region "Option & Import"

Option Explicit On
Option Infer Off
Option Strict On

Imports GrapeCity.Win.Editors
Imports FarPoint.Win.Spread

Imports FarPoint.Win
Imports GrapeCity.Win
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports System.ComponentModel

#End Region

Partial Public Class FRM_D14_001
    Inherits FRM_COM01_001

#Region "定数定義"
    ''' <summary>
    ''' Caption used for every message box this form shows, whether it reports an error or a
    ''' completion.
    ''' </summary>
    Private Const C_GAMEN_NAME As String = "売上原価再計算"
    ''' <summary>
    ''' Log file names joined to gstrMyLogDirNm by Com05_PathBuild: the first is for the sales cost
    ''' step, the second for the shipment amount step.
    ''' </summary>
    Private Const C_JIKKOLOG_FILENAME As String = "売上原価再計算_実行ログ.log"
    Private Const C_JIKKOLOG_FILENAME_NSK As String = "出庫金額再計算_実行ログ.log"
#End Region

#Region "列挙体定義"
    ''' <summary>
    ''' InitErr hides the condition group and puts F5 to F11 out of use; Joken shows and enables the
    ''' inputs, with F5 as the only usable process key.
    ''' </summary>
    Private Enum MyMode
        InitErr = 0
        Joken = 1
    End Enum
#End Region

#Region "構造体定義"
#Region "非同期版"
    ''' <summary>
    ''' Raised only through RaiseEvent_AfterBgwKick, which passes the form itself as the sender.
    ''' </summary>
    Public Event AfterBgwKick(ByRef sender As Object)
    Public Sub RaiseEvent_AfterBgwKick()
        RaiseEvent AfterBgwKick(Me)
    End Sub
#End Region
#End Region

#Region "変数宣言"
    ''' <summary>
    ''' Assigned at the end of SubChangeMode even when the requested mode is not recognized.
    ''' </summary>
    Private m_Mode As MyMode                            'モード
    ''' <summary>
    ''' When nonzero, FormClosing brings the window with this handle back to the top.
    ''' </summary>
    Private m_Yobidasimoto_Handle As Integer = 0        '飛び先から呼ばれた場合の、飛び元のハンドル。
    Private m_HanbInfo As gtypHanbInfo = Nothing        '版情報(バージョン1.0)
#End Region

#Region "コンストラクタ"
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim strErrMsg As String = ""

        ' Failures are collected in strErrMsg rather than thrown, so Finally can show one message
        ' and mark the result as Abort.
        Try
            '変数を初期化 ---------------------------------------------------------------------------
            Me.Text = Me.lblFrmTitle.Text
            Me.lblSetumei.Text = ""
            'コントロールの設定------------------------------------------------------------------------------------
            SetNrmCtlProperty()

            '権限チェック 売上原価再計算----------------------------------------------------------------------------------------
            If FK01_Kengen_CanExecute(-1) = False Then
                '権限なし
                strErrMsg = "売上原価再計算の実行権限がありません。"
                ' Leaving here skips creating the components, so no recalculation objects exist
                ' without permission.
                Exit Try
            End If
            '------------------------------------------------------------------------------------------
            '動作に必要となるコンポーネントのインスタンスを作成する
            g_clsUri = New CLS_D11_Uri(gcnnMain)
            g_clsNsk = New CLS_D41_Nsk(gcnnMain)

        Catch ex As Exception
            ' Frame 0 is the method that is running, so its class and name are appended to the
            ' exception text; the same pattern is repeated in the other handlers below.
            Dim stkTrace As New StackTrace
            Dim stkFrame As StackFrame = stkTrace.GetFrame(0)
            strErrMsg = ex.Message + vbCrLf + vbCrLf + stkFrame.GetMethod.ReflectedType.ToString + vbCrLf + stkFrame.GetMethod.Name    '呼出し元関数を追記
        Finally
            If strErrMsg <> "" Then
                Dim strMsg As String = strErrMsg
                MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub
#End Region

#Region "イベント制御関数"
    ''' <summary>
    ''' Any failing step sets strErrMsg and leaves the Try; blnInitFormOpenOK becomes True only
    ''' after every step succeeds, so any early exit puts the form into InitErr mode in Finally.
    ''' </summary>
    Private Sub FRM_D14_001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strErrMsg As String = ""
        Dim strIniBuf As String = ""
        Dim intIniBuf As Integer
        Dim blnInitFormOpenOK As Boolean = False
        Try
            '自PGの起動中状態設定をする。（同時起動禁止でない場合でも、Timer更新の関係上、最初に1回呼び出しておく）
            If FK01_UpdateActivePG(gstrPgID, Me.Handle, strErrMsg) < 0 Then
                Exit Try
            End If

            'ショートカットの設定
            If SetShortcutsAll(strErrMsg) <> 0 Then
                Exit Try
            End If
            '画面位置再現
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "WindowState", strIniBuf) = 0 _
                    AndAlso IsNumeric(strIniBuf) Then
                intIniBuf = CInt(strIniBuf)
                ' A stored Minimized state is ignored so the form does not open minimized; Normal
                ' and unrecognized values restore each bound separately, and each missing key is
                ' skipped on its own.
                Select Case intIniBuf
                    Case System.Windows.Forms.FormWindowState.Minimized
                        '最小化の場合、何もしない
                    Case System.Windows.Forms.FormWindowState.Maximized
                        '最大化
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Case Else
                        '標準の場合と意味不明の場合、前回の位置に復元
                        If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", strIniBuf) = 0 _
                                AndAlso IsNumeric(strIniBuf) Then
                            Me.Left = CInt(strIniBuf)
                        End If
                        If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenTop", strIniBuf) = 0 _
                                AndAlso IsNumeric(strIniBuf) Then
                            Me.Top = CInt(strIniBuf)
                        End If
                        If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", strIniBuf) = 0 _
                                AndAlso IsNumeric(strIniBuf) Then
                            Me.Width = CInt(strIniBuf)
                        End If
                        If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", strIniBuf) = 0 _
                                AndAlso IsNumeric(strIniBuf) Then
                            Me.Height = CInt(strIniBuf)
                        End If
                End Select
            End If
            'コンボボックス
            Dim strJigyou As String = ""
            ' Preselects the office entered earlier (gstrInpJigyou) once the combo has been
            ' filled.
            strJigyou = gstrInpJigyou
            FK04_SetCombo_Jigyou(False, strErrMsg, cboJigyou)
            FK04_GetComboSelectIndex(CType(cboJigyou, Object), strJigyou, True, 0, 0)

            'フォームの設定--------------------------------------------------------------------------
            txtDenYmd_Fr.Text = Now.ToString("yyyyMM", System.Globalization.DateTimeFormatInfo.InvariantInfo) + "01"
            txtDenYmd_To.Text = Com06_99toDD(Now.ToString("yyyyMM", System.Globalization.DateTimeFormatInfo.InvariantInfo) + "99")

            'フォームオープン可否チェック
            SubChangeMode(MyMode.Joken)
            ' Reached only after every step above completes without exiting early.
            blnInitFormOpenOK = True
        Catch ex As Exception
            Dim stkTrace As New StackTrace
            Dim stkFrame As StackFrame = stkTrace.GetFrame(0)
            strErrMsg = ex.Message + vbCrLf + vbCrLf + stkFrame.GetMethod.ReflectedType.ToString + vbCrLf + stkFrame.GetMethod.Name    '呼出し元関数を追記
            Exit Try
        Finally
            ' Hides the conditions and blocks processing whenever Load did not finish.
            If blnInitFormOpenOK = False Then
                SubChangeMode(MyMode.InitErr)
            End If

            If strErrMsg <> "" Then
                ' Shows the form first so the message appears over a visible window while Load is
                ' still running.
                Me.Show()
                Dim strMsg As String = strErrMsg
                MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    '2013.11.1　ｶｰｿﾙを砂時計に
    Private Sub FRM_D14_001_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        ' SubMainProc disables the form for the whole run, so the wait cursor and the animation
        ' last exactly as long as the form stays disabled.
        If Me.Enabled = True Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Ani_ProgressRev1.EndDsp()         'アニメーション停止
        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Me.Ani_ProgressRev1.StartDsp()       'アニメーション開始
        End If
    End Sub

    ''' <summary>
    ''' No key currently gets special handling.
    ''' </summary>
    Private Sub FRM_D14_001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Exceptions are swallowed, so a failure to write the log or the ini never stops the form from
    ''' closing.
    ''' </summary>
    Private Sub FRM_D14_001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            FK01_WriteOpeLog("終了", "")

            '画面位置保存
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "WindowState", CStr(Me.WindowState))
            ' The bounds are saved in every window state, but Load applies them only when the
            ' saved state is neither minimized nor maximized.
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", CStr(Me.Left))
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenTop", CStr(Me.Top))
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", CStr(Me.Width))
            Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", CStr(Me.Height))
            If m_Yobidasimoto_Handle <> 0 Then
                FK01_FncToTopGamenEx(New IntPtr(m_Yobidasimoto_Handle), "")
            End If
        Catch ex As Exception
        End Try
    End Sub

    'GotFocusイベント(各テキストボックスのフォーカスを取得した時に発生するイベント）
    Private Sub NrmCtl_GotFocus(sender As Object, e As System.EventArgs) Handles cboJigyou.GotFocus, txtDenYmd_Fr.GotFocus, txtDenYmd_To.GotFocus, btnF5.GotFocus, btnF6.GotFocus, btnF7.GotFocus, btnF8.GotFocus, btnF9.GotFocus, btnF10.GotFocus, btnF11.GotFocus, btnF12.GotFocus
        ' Updates the help label for whichever control has just received focus.
        ShowSetumei(CType(sender, Control).Name)

        ' For a date control that holds a value, selects the two characters starting at index 4;
        ' an empty date keeps the default selection.
        If TypeName(sender) = "Ctl_GcColorDate" Then
            With CType(sender, Ctl_GcColorDate)
                If IsNothing(.Value) = False Then
                    .SelectionStart = 4
                    .SelectionLength = 2
                End If
            End With
        End If
    End Sub

    'validatingイベント(各テキストボックスのフォーカスがコントロール外へ移動する前に発生するイベント）
    Private Sub txtNrmCtl_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs)
        ' The cast requires a GcTextBox sender; surrounding spaces are removed before validation
        ' continues.
        With CType(sender, GcTextBox)
            .Text = .Text.Trim
        End With
    End Sub

#Region "F5_実行処理"

    ''' <summary>
    ''' Only F5 does work; F6 to F11 are empty and are also set out of use by SubChangeMode.
    ''' </summary>
    Protected Overrides Sub SubF5Syori()
        SubMainProc()
    End Sub

    Protected Overrides Sub SubF6Syori()
    End Sub

    Protected Overrides Sub SubF7Syori()

    End Sub

    Protected Overrides Sub SubF8Syori()

    End Sub

    Protected Overrides Sub SubF9Syori()

    End Sub

    Protected Overrides Sub SubF10Syori()

    End Sub

    Protected Overrides Sub SubF11Syori()

    End Sub

#End Region
#End Region

#Region "内部制御関数"
    'コントロールのプロパティ設定
    Private Sub SetNrmCtlProperty()
        ' Both range fields share the same allowed bounds; ErrCheck_Joken adds the configured
        ' limits on top of these.
        With txtDenYmd_Fr
            .orgMinValue = "1901/01/01"
            .orgMaxValue = "2999/12/31"
        End With
        With txtDenYmd_To
            .orgMinValue = "1901/01/01"
            .orgMaxValue = "2999/12/31"
        End With
    End Sub

    'ショートカットキーの設定
    Private Function SetShortcutsAll(ByRef PO_ErrMsg As String) As Integer
        ' Starts at -255 and becomes 0 only if SetShortcuts completes without an exception.
        SetShortcutsAll = -255
        Dim lstKeys As New List(Of String)

        Try
            PO_ErrMsg = ""
            lstKeys.Clear()
            ' Registers an empty key list with the shortcut component.
            CtlDef.SetShortcuts(Me, GcShortcut1, lstKeys.ToArray, True)

            SetShortcutsAll = 0
        Catch ex As Exception
            Dim stkTrace As New StackTrace
            Dim stkFrame As StackFrame = stkTrace.GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + stkFrame.GetMethod.ReflectedType.ToString + vbCrLf + stkFrame.GetMethod.Name    '呼出し元関数を追記
        End Try
    End Function

    'モード変更（画面項目制御）----------------------------------------------------------------------------------------
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)
        ' Messages are shown here rather than returned, so callers never learn whether the switch
        ' failed.
        Dim strErrMsg As String = ""
        Try
            Select Case PI_Mode
                Case MyMode.InitErr
                    With grpJoken
                        .Enabled = False
                        .Visible = False
                    End With

                    ' F12 is not changed, so the exit action is left as it was even when
                    ' initialization fails.
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.OutOfUse)
                Case MyMode.Joken
                    With grpJoken
                        .Enabled = True
                        .Visible = True
                    End With
                    ' Re-enables every input nested in pnlJoken, including those inside inner
                    ' panels and group boxes.
                    SetChildCtrlEnabled(CType(pnlJoken, Control), True)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, FRM_COM01_001.SyoriBtnState.CanUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, FRM_COM01_001.SyoriBtnState.OutOfUse)
                    SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.OutOfUse)
                Case Else
                    ' An unrecognized mode changes no controls but still reports the error, and
                    ' m_Mode is still set.
                    strErrMsg = "入力パラメータが不正です。" + vbCrLf + "PI_Mode = " + CStr(PI_Mode) + "  SubChangeModeプロシージャ"
            End Select
            m_Mode = PI_Mode
        Catch ex As Exception
            Dim stkTrace As New StackTrace
            Dim stkFrame As StackFrame = stkTrace.GetFrame(0)
            strErrMsg = ex.Message + vbCrLf + vbCrLf + stkFrame.GetMethod.ReflectedType.ToString + vbCrLf + stkFrame.GetMethod.Name    '呼出し元関数を追記
            Exit Try
        Finally
            If strErrMsg <> "" Then
                Dim strMsg As String = strErrMsg
                MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    '子コントロール(Panel, GroupBox)上の様々なクラスを配下のコントロールを含めて、一括でEnabledを設定する（再帰的に自分自身を呼ぶ）
    Private Sub SetChildCtrlEnabled(ByRef PI_Container As Control,
                                    ByVal PI_ChildEnabled As Boolean)
        ' Matches exact runtime type names: the listed input types and Button are switched
        ' directly, Panel and GroupBox are walked recursively, and any other type, including a
        ' subclass with a different name, is left alone.
        For Each C As Control In PI_Container.Controls
            Select Case TypeName(C)
                Case "Ctl_GcColorText", "Ctl_GcColorNum", "Ctl_GcColorDate", "Ctl_GcColorCombo",
                     "Ctl_GcCdBox", "Ctl_ColorCheck", "Ctl_ColorRadio",
                     "Button"
                    C.Enabled = PI_ChildEnabled
                Case "Panel", "GroupBox"
                    If C.HasChildren Then
                        SetChildCtrlEnabled(C, PI_ChildEnabled)
                    End If
                Case Else
            End Select
        Next
    End Sub

    '説明文表示----------------------------------------------------------------------------------------
    Private Sub ShowSetumei(ByVal PI_CtrlName As String)

        ' Cleared first so that any control without a text, including the empty F6 to F11 cases,
        ' leaves the label blank.
        Me.lblSetumei.Text = ""
        Select Case PI_CtrlName

            Case cboJigyou.Name
                Me.lblSetumei.Text = "【事業所】再計算対象の事業所を入力します"
            Case txtDenYmd_Fr.Name, txtDenYmd_To.Name
                Me.lblSetumei.Text = "【売上日】再計算対象の売上日の範囲を入力します"
            Case btnF5.Name
                Me.lblSetumei.Text = "【実行】再計算処理を行います"
            Case btnF6.Name
            Case btnF7.Name
            Case btnF8.Name
            Case btnF9.Name
            Case btnF10.Name
            Case btnF11.Name
            Case btnF12.Name
                Me.lblSetumei.Text = "【終了】この画面を終了します"
            Case Else
                '説明文は表示しない
        End Select
        Exit Sub
    End Sub
#End Region

#Region "出力処理"
    ' プロシージャ名  ：SubMainProc   C_GAMEN_NAME実行処理
    Private Sub SubMainProc()
        ' The counts and flags are filled through ByRef by the two recalculation calls and are
        ' read only to build the completion message.
        Dim intRtn As Integer
        Dim strErrMsg As String = ""
        Dim objFocusCtl As Control = Nothing
        Dim strJikkoLogFullPath As String = ""
        Dim gtypSijiJoken_Uri As New gtypSijiJoken
        Dim intUriageUpdHon As Integer = 0
        Dim intUriageUpdDen As Integer = 0
        Dim blnUriageKoushinAri As Boolean = False
        Dim blnNisyukaKoushinAri As Boolean = False
        Dim intNsk_Hon As Integer = 0
        Dim intNsk_Den As Integer = 0
        Dim strKanryouMsg As String = ""

        Try
            ' Disabling triggers the wait cursor and animation; Finally always re-enables the
            ' form.
            Me.Enabled = False
            'まず、入力項目に対してエラーチェックを行う-----------------------------------------------
            intRtn = ErrCheck_Joken(objFocusCtl, strErrMsg)
            If intRtn <> 0 Then Exit Try
            ' The combo item's Tag holds the office code; the log records the code, the displayed
            ' name and the range.
            FK01_WriteOpeLog("実行", ", 事業所: " + CStr(cboJigyou.SelectedItem.Tag) + " " + cboJigyou.Text + ", 売上日: " + txtDenYmd_Fr.Text + " ～ " + txtDenYmd_To.Text)

            Com05_PathBuild(gstrMyLogDirNm, C_JIKKOLOG_FILENAME, strJikkoLogFullPath)

            '売上原価再計算
            gtypSijiJoken_Uri.Initialize()
            ' The same condition structure is passed to both recalculations, so the shipment step
            ' uses the same office and dates.
            gtypSijiJoken_Uri.JIGYOSYO_CD = CType(cboJigyou.SelectedItem.Tag, String)
            gtypSijiJoken_Uri.DEN_YMD_Fr = txtDenYmd_Fr.Text
            gtypSijiJoken_Uri.DEN_YMD_To = txtDenYmd_To.Text

            ' A value of -100 or below aborts, and -150 or -100 also add a note asking the user to
            ' press Run again; any other nonzero value aborts without that note; only 0 lets the
            ' run continue.
            intRtn = RecalcUriageGenka(Me, gtypSijiJoken_Uri, strJikkoLogFullPath,
                                       blnUriageKoushinAri, intUriageUpdHon, intUriageUpdDen,
                                       strErrMsg)
            If intRtn <= -100 Then
                Select Case intRtn
                    Case -150, -100
                        strErrMsg = strErrMsg + vbCrLf + vbCrLf + "再度実行ボタンを押して下さい。"
                End Select
                Exit Try
            ElseIf intRtn <> 0 Then
                Exit Try
            End If

            '出庫の金額再計算
            Com05_PathBuild(gstrMyLogDirNm, C_JIKKOLOG_FILENAME_NSK, strJikkoLogFullPath)
            intRtn = RecalcNskKin(Me, gtypSijiJoken_Uri, strJikkoLogFullPath,
                                  blnNisyukaKoushinAri, intNsk_Hon, intNsk_Den,
                                  strErrMsg)
            If intRtn <= -100 Then
                Select Case intRtn
                    Case -150, -100
                        strErrMsg = strErrMsg + vbCrLf + vbCrLf + "再度実行ボタンを押して下さい。"
                End Select
                Exit Try
            ElseIf intRtn <> 0 Then
                Exit Try
            End If

            '終了処理
            If blnUriageKoushinAri = False Then
                strKanryouMsg = strKanryouMsg + "【売上原価再計算】" + vbCrLf + "更新対象となる売上データがありませんでした。" + vbCrLf + vbCrLf
            Else
                If intUriageUpdHon > 0 Then
                    strKanryouMsg = strKanryouMsg + "【売上原価再計算】" + vbCrLf + CStr(intUriageUpdHon) + "件の売上明細の原単価と原価を再計算値で更新しました。" + _
                                    vbCrLf + "（売上伝票は" + CStr(intUriageUpdDen) + "件）" + vbCrLf + vbCrLf
                ElseIf intUriageUpdHon = 0 Then
                    strKanryouMsg = strKanryouMsg + "【売上原価再計算】" + vbCrLf + "更新対象となる売上データの原価を再計算しましたが、" + vbCrLf + _
                                   "原単価もしくは原価が変わるデータはありませんでした。" + vbCrLf + vbCrLf   '2013.5.2
                End If
            End If

            If blnNisyukaKoushinAri = False Then
                strKanryouMsg = strKanryouMsg + "【出庫の金額再計算】" + vbCrLf + "更新対象となる出庫データがありませんでした。"
            Else
                If intNsk_Hon > 0 Then
                    strKanryouMsg = strKanryouMsg + "【出庫の金額再計算】" + vbCrLf + CStr(intNsk_Hon) + "件の入出庫明細の単価と重量単価と金額を再計算値で更新しました。" + _
                                    vbCrLf + "（入出庫伝票は" + CStr(intNsk_Den) + "件）"
                ElseIf intNsk_Hon = 0 Then
                    strKanryouMsg = strKanryouMsg + "【出庫の金額再計算】" + vbCrLf + "更新対象となる出庫データの金額を再計算しましたが、" + vbCrLf + _
                                    "単価もしくは重量単価もしくは金額が変わるデータはありませんでした。"
                End If
            End If

            ' Completion uses the information icon; errors are shown with the exclamation icon in
            ' Finally.
            MessageBox.Show(strKanryouMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        Catch ex As Exception
            Dim stkTrace As New StackTrace
            Dim stkFrame As StackFrame = stkTrace.GetFrame(0)
            strErrMsg = ex.Message + vbCrLf + vbCrLf + stkFrame.GetMethod.ReflectedType.ToString + vbCrLf + stkFrame.GetMethod.Name    '呼出し元関数を追記
            Exit Try
        Finally
            '最大化されていた場合は自分より上の画面があるかも知れないので、トップにする。
            FK01_FncToTopGamenEx(Me.Handle, "")

            ' The form is shown and re-enabled before focus is restored, and focus goes only to an
            ' enabled control; any exception from focusing is ignored.
            Me.Show()
            Me.Enabled = True
            Try
                If IsNothing(objFocusCtl) = False Then
                    If objFocusCtl.Enabled = True Then
                        objFocusCtl.Focus()
                    End If
                End If
                objFocusCtl = Nothing
            Catch ex As Exception

            End Try
            ' The error appears after the form is usable again, and the focused field stays ready
            ' for correction.
            If strErrMsg <> "" Then
                Dim strMsg As String = strErrMsg
                MessageBox.Show(strMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub
#End Region

#Region "チェック関数"
    '"売上原価再計算"の条件項目におけるエラー
    Private Function ErrCheck_Joken(ByRef PO_FocusCtl As Control,
                                    ByRef PO_ErrMsg As String) As Integer

        ' Returns 0 only when every check passes; a validation failure leaves -255 with a message
        ' and a focus target, and SubMainProc treats any nonzero as a stop.
        ErrCheck_Joken = -255  '初期値はシステムエラー
        PO_FocusCtl = Nothing
        PO_ErrMsg = ""

        Try
            If txtDenYmd_Fr.Value Is Nothing Then
                PO_FocusCtl = txtDenYmd_Fr
                PO_ErrMsg = "売上日の範囲を入力して下さい。"
                Exit Try
            End If
            If txtDenYmd_To.Value Is Nothing Then
                PO_FocusCtl = txtDenYmd_To
                PO_ErrMsg = "売上日の範囲を入力して下さい。"
                Exit Try
            End If
            ' The range is compared as strings, so the order is correct only while both texts use
            ' the same fixed-width, year-first digit form.
            If txtDenYmd_Fr.Text > txtDenYmd_To.Text Then
                PO_FocusCtl = txtDenYmd_To
                PO_ErrMsg = "売上日の範囲指定が不正です。"
                Exit Try
            End If
            'Ｓ最小入力可能年月日
            If Trim(gunyINP_MIN_YMD) <> "" Then
                If gunyINP_MIN_YMD > txtDenYmd_Fr.Text Then
                    PO_FocusCtl = txtDenYmd_Fr
                    PO_ErrMsg = "売上日の範囲は、入力可能年月日自(" + Com06.ToYMDFormat(gunyINP_MIN_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD) + ")以降の日付のみ入力可能です。"
                    Exit Try
                End If
            End If
            'Ｅ最大入力可能年月日
            If Trim(gunyINP_MAX_YMD) <> "" Then
                ' The upper limit works the same way against the To value, and it is skipped when
                ' gunyINP_MAX_YMD is blank.
                If txtDenYmd_To.Text > gunyINP_MAX_YMD Then
                    PO_FocusCtl = txtDenYmd_To
                    PO_ErrMsg = "売上日の範囲は、入力可能年月日至(" + Com06.ToYMDFormat(gunyINP_MAX_YMD, Com06.FORMAT_DATE_TYPE.SLASH_YMD) + ")以下の日付のみ入力可能です。"
                    Exit Try
                End If
            End If

            ErrCheck_Joken = 0
        Catch ex As Exception
            Dim stkTrace As New StackTrace
            Dim stkFrame As StackFrame = stkTrace.GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + stkFrame.GetMethod.ReflectedType.ToString + vbCrLf + stkFrame.GetMethod.Name    '呼出し元関数を追記
            Exit Try
        End Try
    End Function

#End Region

End Class

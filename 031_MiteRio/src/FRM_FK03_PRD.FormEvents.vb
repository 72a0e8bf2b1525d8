' Sets up a selection screen whose Spread grid shows search results in 12 bound columns, and
' applies the caller's initial conditions: multi-select, a preset and optionally locked code, the
' log-data column and the extra buttons. The constructor stores those conditions and runs
' MyInitialize. The first Load builds an INI section name from the form and its owner, restores
' column widths and window placement from it, and may run an initial search. A user close only
' records the selected row, so a later Load can reuse the kept query and data set. Disposed saves
' widths and placement back to the same section.
Option Explicit On
Option Strict On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports MiteRio.SpdComm
Imports MiteRio.Com05
Imports MiteRio.Com09

Imports FarPoint.Win
Imports System.Runtime.InteropServices

Partial Public Class FRM_FK03_PRD
    Inherits System.Windows.Forms.Form

#Region "Modul  Properties"

    ''' <summary>
    ''' Set in MyInitialize to the first day of the month before the server's current month, as
    ''' yyyyMMdd.
    ''' </summary>
    Private m_sSearchYmd_1_Def As String = "" ' 取引年月日(自) 初期値
    Private m_sSearchYmd_2_Def As String = "" ' 取引年月日(至) 初期値

    Private m_nGrpJoken2Height_Disp As Integer = 171
    Private m_nGrpJoken2Height_Hide As Integer = 20

    ''' <summary>
    ''' Load passes this to DispJoken2, and F8 passes its negation, so it decides whether the second
    ''' condition group is shown.
    ''' </summary>
    Private m_IsDispJoken2 As Boolean = False

    ''' <summary>
    ''' A later Load that finds this non-empty and m_ds still present calls SearchData(True) instead
    ''' of the plain initial search.
    ''' </summary>
    Private m_sSql As String = ""

    ''' <summary>
    ''' Recorded on a user close: the first selection's row in multi-select mode, otherwise the
    ''' active row; -1 when nothing is selected.
    ''' </summary>
    Private m_nSelectRowIdx As Integer = -1

    ''' <summary>
    ''' True until the end of the first Load, so the INI section name, width restore and window
    ''' placement happen once per instance.
    ''' </summary>
    Private m_IsFirstCall As Boolean = True
    Private m_RefreshOnly_On_Knsk As Boolean = False

    ''' <summary>
    ''' Filled only on the first Load, as the form name, " &lt;= " and the owner's name, e.g.
    ''' "FRM_FK03_PRD &lt;= Owner1". While it is empty, Disposed saves nothing to the INI file.
    ''' </summary>
    Private m_sIniSectionNm As String = ""

    Private m_sBgErrMsg As String = ""

#End Region

#Region "Constructor"
    '========================================================================
    '   名称    :FRM_FK03_PRD			コンストラクタ
    '	機能    :コンストラクタ
    '	備考    :
    '   --------------------------------------------------------------------
    '   変更履歴
    '       Ver     :2014.04.05
    '       作成日  :2014.04.05
    '       変更日  :
    '   --------------------------------------------------------------------
    '========================================================================
    Public Sub New(ByVal PI_InitialCond As FK03Prd.gtypFK03PrdInitialCond)

        ' Must run first, because MyInitialize configures spd1, spd1_Main and the other designer
        ' controls.
        Call InitializeComponent()

        Dim sMyErrMsg As String = ""

        Try

            ' Stored before MyInitialize, which reads CanMultiSelect, the log-data mode, the
            ' default code and the button flags from it.
            m_InitialCond = PI_InitialCond

            Call MyInitialize(sMyErrMsg)

        Catch ex As Exception
            Dim st As New StackTrace() : Dim sf As StackFrame = st.GetFrame(0)
            sMyErrMsg = ex.Message & vbCrLf & vbCrLf _
                & sf.GetMethod.ReflectedType.ToString & vbCrLf _
                & sf.GetMethod.Name
        Finally
            ' The return value of MyInitialize is ignored; only a non-empty message counts as
            ' failure. The form is still constructed, but with DialogResult set to Abort.
            If sMyErrMsg <> "" Then
                MessageBox.Show(sMyErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 only when every step runs to the end. An Exit Try after a failing helper keeps
    ''' -255 and leaves that helper's message in PO_ErrMsg, and an exception fills it with the
    ''' message plus the type and method name.
    ''' </summary>
    Private Function MyInitialize(ByRef PO_ErrMsg As String) As Integer

        '   戻り値

        Const FUNCTION_RETURN_NG As Integer = -255

        MyInitialize = FUNCTION_RETURN_NG

        Try

            PO_ErrMsg = ""

            'フォームコントロール


            ' Set Spread
            spd1.TabStripPolicy = TabStripPolicy.Always
            spd1.Dock = DockStyle.Fill
            SpdComm.SetFocusIndicator(spd1)
            SpdComm.ChangeInputmap(spd1)

            With spd1_Main
                .Columns(-1).Resizable = True
                .RowHeader.Columns(-1).Resizable = False
                .Rows.Default.Height = 20
                .Rows(-1).Resizable = False
                .ColumnHeader.Rows(-1).Resizable = False

                ' Selection blocks cover whole rows, matching the row-based modes chosen below.
                spd1.SelectionBlockOptions = SelectionBlockOptions.Rows

                If m_InitialCond.CanMultiSelect Then
                    .OperationMode = OperationMode.MultiSelect
                Else
                    .OperationMode = OperationMode.RowMode
                End If

                ' 列数を設定する
                .AutoGenerateColumns = False
                ' With generation and auto cell types off, the grid has only the 12 columns
                ' defined here, keeping their designer cell types.
                .DataAutoCellTypes = False
                .DataAutoSizeColumns = False

                .ColumnCount = 12

                Dim idx As Integer

                ' Each column's DataField is the name of the colIdx member with the same value, so
                ' the enum's order must follow the grid's column order. Columns 7 and 8 must be
                ' currency cells; their decimal places come from FK01's display digit settings.
                For idx = 0 To 11 Step 1
                    .Columns(idx).DataField = CType(idx, colIdx).ToString
                    If idx = 7 Then
                        DirectCast(.Columns(idx).CellType, CurrencyCellType).DecimalPlaces = FK01.gKetaSUR_SYOSU_DISP
                    ElseIf idx = 8 Then
                        DirectCast(.Columns(idx).CellType, CurrencyCellType).DecimalPlaces = FK01.gKetaJUR_SYOSU_DISP
                    End If
                Next

                ' The grid starts unbound and empty; rows appear only after a search.
                .DataSource = Nothing
                .RowCount = 0

            End With

            Call SetNrmCtlProperty()

            'ショートカットキーの設定
            If SetShortcutsAll(PO_ErrMsg) <> 0 Then Exit Try

            ' A negative result means the business-unit combo could not be filled, and
            ' initialization stops.
            If FK04.FK04_SetCombo_Jigyou(True, PO_ErrMsg, New Object() {cboJigyou}) < 0 Then Exit Try

            '取引年月日(自)(至)の初期値を取得
            '取引年月日(自)の初期値は当月の先月1日になる
            m_sSearchYmd_1_Def = Format(CDate(FK01.gcnnMain.GetSvrTime(False)), "yyyy/MM") & "/01"
            ' Rounds the server time down to the first of its month, then steps back one month. In
            ' January, DateAdd gives December 1 of the previous year.
            m_sSearchYmd_1_Def = Format(DateAdd("m", -1, CDate(m_sSearchYmd_1_Def)), "yyyyMMdd")

            '取引年月日(至)=""
            m_sSearchYmd_2_Def = ""

            ' 選択条件のテキストボックスをクリア
            Call InitJoken()

            ' A non-zero result stops initialization; the helper supplies the message.
            If DispSetting_By_DenpyoKinou(PO_ErrMsg) <> 0 Then Exit Try

            ' When log data is out of use, its title, its panel and grid column 0 are all hidden,
            ' and the panel is disabled so it cannot take focus.
            If m_InitialCond.Default_LogData = FK03Prd.genmFK03PrdInitialCond_LogData.OutOfUse Then
                Me.lblLogData_Title.Visible = False
                With Me.pnlLogData
                    .Enabled = False
                    .Visible = False
                End With
                Me.spd1_Main.Columns(0).Visible = False
            Else
                Me.lblLogData_Title.Visible = True
                With Me.pnlLogData
                    .Enabled = True
                    .Visible = True
                End With
                Me.spd1_Main.Columns(0).Visible = True
            End If

            Me.txtKanseihinCd.Text = m_InitialCond.Default_KanseihinCd
            ' CdCheck runs against the preset value, so a preset code is validated as if it had
            ' been typed.
            Me.txtKanseihinCd.CdCheck()
            ' ReadOnly is only ever set here, never cleared, so without the lock flag the designer
            ' setting stays.
            If m_InitialCond.IsLock_KanseihinCd Then
                Me.txtKanseihinCd.ReadOnly = True
            End If

            ' Select-all and select-none apply only to a grid in MultiSelect mode.
            If m_InitialCond.CanMultiSelect Then
                Me.btnAll.Visible = True
                Me.btnNone.Visible = True
            Else
                Me.btnAll.Visible = False
                Me.btnNone.Visible = False
            End If

            If m_InitialCond.CanUseDenpyoHyouji Then
                Me.btnDenpyo.Visible = True
            Else
                Me.btnDenpyo.Visible = False
            End If

            ' Selecting starts disabled, since the grid has no rows yet.
            Me.btnSelect.Enabled = False

            Me.lblSrsrchTop.Text = ""

            MyInitialize = 0

        Catch ex As Exception
            Dim st As New StackTrace() : Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                & sf.GetMethod.ReflectedType.ToString & vbCrLf _
                & sf.GetMethod.Name
        End Try

    End Function
#End Region

#Region "FormEvents"

    'フォームロード
    Private Sub FRM_FK03_PRD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Const C_MYMETHOD_NAME As String = "FRM_FK03_PRD_Load"

        Dim sMyErrMsg As String = ""

        Dim sValue As String = ""

        If m_IsFirstCall Then

            ' Requires the form to be shown with an owner, because Owner.Name is read here outside
            ' any Try.
            m_sIniSectionNm = Me.Name & " <= " & Me.Owner.Name

            ' 各カラムの幅を復元する
            Call RestoreColWidth()

            ' 選択条件-2を最小化にする
            If ShrinkJoken2Panel(sMyErrMsg) <> 0 Then
                ' A failure to shrink the panel is reported, but loading continues.
                MessageBox.Show(sMyErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Call DispJoken2(m_IsDispJoken2)

            ' A saved Minimized state is not restored; like a missing or non-numeric value, it
            ' places the form at the right-top position. Maximized is restored as such. A normal
            ' state applies each of left, top, width and height only when that key reads
            ' successfully and is numeric.
            If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "WindowState", sValue) = 0 Then

                If IsNumeric(sValue) Then

                    Select Case CInt(sValue)

                        Case FormWindowState.Minimized
                            Com09_LocateForm(Me, Com09.Com09_PosH.Right, Com09.Com09_PosV.Top)

                        Case FormWindowState.Maximized
                            Me.WindowState = FormWindowState.Maximized

                        Case Else
                            If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenLeft", sValue) = 0 Then
                                If IsNumeric(sValue) Then
                                    Me.Left = CInt(sValue)
                                End If
                            End If

                            If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenTop", sValue) = 0 Then
                                If IsNumeric(sValue) Then
                                    Me.Top = CInt(sValue)
                                End If
                            End If

                            If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenWidth", sValue) = 0 Then
                                If IsNumeric(sValue) Then
                                    Me.Width = CInt(sValue)
                                End If
                            End If


                            If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenHeight", sValue) = 0 Then
                                If IsNumeric(sValue) Then
                                    Me.Height = CInt(sValue)
                                End If
                            End If

                    End Select

                Else
                    Com09_LocateForm(Me, Com09.Com09_PosH.Right, Com09.Com09_PosV.Top)
                End If

            Else
                Com09_LocateForm(Me, Com09.Com09_PosH.Right, Com09.Com09_PosV.Top)

            End If

            ' Searches automatically on first display only when the FK01 setting is Ari.
            If FK01.gunyDENPYO_KENSAKU_INIT_ON = FKDef.genmKyokaKbn.Ari Then
                SearchData(False)
            End If

        ElseIf m_sSql <> "" AndAlso m_ds IsNot Nothing Then
            ' Refreshes with the kept query when an earlier search left both the SQL and the data
            ' set; otherwise the same Ari rule as the first call applies.
            SearchData(True)
        Else
            If FK01.gunyDENPYO_KENSAKU_INIT_ON = FKDef.genmKyokaKbn.Ari Then
                SearchData(False)
            End If
        End If

        ' Cleared only after all first-call work, so any later Load takes the refresh branch.
        m_IsFirstCall = False
    End Sub

    '===============================================================================
    '   フォームの状態 (Enabled 値) が変更されたときに発生します。
    '===============================================================================
    Private Sub FRM_FK03_PRD_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged
        ' Disabling the form shows a wait cursor and starts the progress animation, and enabling
        ' it stops them, so disabling the form around long work is enough to signal it.
        If Me.Enabled Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Call Ani_ProgressRev1.EndDsp()
        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Call Ani_ProgressRev1.StartDsp()
        End If
    End Sub

    ' キーボードショートカット
    Private Sub FRM_FK03_PRD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Each shortcut acts only while its button is enabled, and moves focus to that button
        ' first. Alt+A selects all rows and Alt+C clears the selection.
        Select Case e.KeyCode
            Case Keys.F1
                If btnSearch.Enabled = True Then
                    e.Handled = True
                    btnSearch.Focus()
                    Call SearchData(False)
                End If
            Case Keys.F8
                If btnSyousai.Enabled = True Then
                    e.Handled = True
                    btnSyousai.Focus()
                    ' F8 toggles the second condition group between shown and hidden.
                    Call DispJoken2(Not m_IsDispJoken2)
                End If
            Case Keys.F10
                If btnDenpyo.Enabled = True Then
                    e.Handled = True
                    btnDenpyo.Focus()
                    DenpyoHyouji()
                End If
            Case Keys.Escape
                If btnCancel.Enabled = True Then
                    e.Handled = True
                    btnCancel.Focus()
                    Me.Close()
                End If
            Case Keys.A
                If e.Alt = True And btnAll.Enabled = True Then
                    e.Handled = True
                    btnAll.Focus()
                    Call SelectRowsAllOrNone(True)
                End If
            Case Keys.C
                If e.Alt = True And btnNone.Enabled = True Then
                    e.Handled = True
                    btnNone.Focus()
                    Call SelectRowsAllOrNone(False)
                End If
            Case Keys.F5
                If btnSelect.Enabled = True Then
                    e.Handled = True
                    btnSelect.Focus()
                    Call SelectData()
                End If
            Case Else

        End Select

    End Sub

    Private Sub FRM_FK03_PRD_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closes started by the system, the MDI parent, Task Manager or the owner pass through
        ' untouched, and no row is recorded.
        Select Case e.CloseReason

            Case CloseReason.WindowsShutDown, CloseReason.MdiFormClosing, CloseReason.TaskManagerClosing, CloseReason.FormOwnerClosing

            Case Else
                ' When the shared reference info allows closing, the close proceeds without
                ' recording a row or hiding.
                If FK03Prd.m_SansyoInfo.LetFormClose Then Exit Select

                With spd1_Main

                    If m_InitialCond.CanMultiSelect Then
                        If .SelectionCount > 0 Then
                            ' Only the first selection block's row is kept, even when several rows
                            ' are selected.
                            m_nSelectRowIdx = .GetSelection(0).Row
                        Else
                            m_nSelectRowIdx = -1
                        End If
                    Else
                        If .ActiveRowIndex >= 0 Then
                            m_nSelectRowIdx = .ActiveRowIndex
                        Else
                            m_nSelectRowIdx = -1
                        End If
                    End If

                End With

                ' Closing by the user is cancelled and the form is only hidden, so the same
                ' instance, its data set and its last query survive until the owner disposes it.
                ' A modal dialog's close goes through: it only hides the form all the same, and
                ' it is what enables the calling screen again.
                If Not Me.Modal Then
                    e.Cancel = True

                    Me.Hide()
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Releases the kept data set and then, only if the first Load ran, saves column widths and the
    ''' window state, position and size under that Load's INI section. Any exception is swallowed,
    ''' so disposal always completes.
    ''' </summary>
    Private Sub FRM_FK03_PRD_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed

        Try

            If m_ds IsNot Nothing Then
                m_ds.Dispose()
                m_ds = Nothing
            End If

            If m_sIniSectionNm <> "" Then

                Call SaveColWidth()

                ' Stored as the enum's integer, which Load compares with the FormWindowState
                ' values when it reads it back.
                Call Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "WindowState", CStr(CInt(Me.WindowState)))

                Call Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenLeft", CStr(Me.Left))
                Call Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenTop", CStr(Me.Top))
                Call Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenWidth", CStr(Me.Width))
                Call Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenHeight", CStr(Me.Height))

            End If

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Only Ctl_GcColorDate senders are handled. When a value is present, focus selects the two
    ''' characters starting at index 4 of the text; an empty control keeps the default caret.
    ''' </summary>
    Private Sub NrmCtl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDenYmd_Fr.GotFocus, txtDenYmd_To.GotFocus, txtLastChgYmd_Fr.GotFocus

        Select Case TypeName(sender)

            Case "Ctl_GcColorDate"
                Dim ctl As Ctl_GcColorDate = CType(sender, Ctl_GcColorDate)
                With ctl
                    If Not IsNothing(.Value) Then ' 値が入っている時
                        .SelectionStart = 4
                        .SelectionLength = 2
                    End If
                End With

        End Select

    End Sub

#End Region

End Class

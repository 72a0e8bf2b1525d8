Imports System.ComponentModel
Imports System.Data.SqlClient
Imports FarPoint.Win.Spread

''' <summary>What a slip lookup dialog gives FK03Sansyo: its own conditions, its search and its pick.</summary>
Public Interface IFK03Sansyo
    ''' <summary>Fills the dialog's own condition lists, once, before the first InitJoken. 0, or -255 with PO_ErrMsg.</summary>
    Function PrepareJoken(ByRef PO_ErrMsg As String) As Integer
    ''' <summary>Sets the dialog's own conditions to their start values.</summary>
    Sub InitJoken()
    ''' <summary>Checks the dialog's own conditions. 0, or -255 with PO_ErrMsg and the control to focus.</summary>
    Function ErrCheck_Joken(ByRef PO_FocusCtl As Control, ByRef PO_ErrMsg As String) As Integer
    ''' <summary>The search of the conditions on the screen, with its parameters. 0, or -255 with PO_ErrMsg.</summary>
    Function MakeSqlRead(ByRef PO_Sql As String, ByRef PO_Prms As List(Of SqlParameter), ByRef PO_ErrMsg As String) As Integer
    ''' <summary>Hands the picked rows to the dialog's module and closes the form.</summary>
    Sub SelectData()
    ''' <summary>True when the module's EndSansyo closes the form for good.</summary>
    ReadOnly Property LetFormClose As Boolean
End Interface

''' <summary>
''' The part that the slip lookup dialogs FRM_FK03_JYU, _HTU, _URI, _SIR, _NSK and _NYK share: the
''' controls that all of them show (slip date, last change, deleted slips, sort, 事業所・部課・担当者・
''' 入力者, the result grid and the keys) and what they do with them. Search (F1), details shown or
''' hidden (F8), conditions reset, pick (F5, double-click, Enter, Alt+A/Alt+C), Esc; a user's close
''' only hides the form, which the module keeps for its next ShowSansyo; column widths and window
''' placement are kept per calling screen in the program's ini. The dialog adds its own conditions and
''' columns and answers IFK03Sansyo.
''' </summary>
Partial Public Class FK03Sansyo

    Private ReadOnly m_Form As Form
    Private m_Dlg As IFK03Sansyo
    Private ReadOnly m_GamenName As String
    Private ReadOnly m_DataName As String
    Private ReadOnly m_DateTitle As String
    Private m_CanMultiSelect As Boolean
    Private m_LogInclude As Boolean
    Private m_ds As DataSet
    Private m_sSql As String = ""
    Private m_Prms As New List(Of SqlParameter)
    Private m_sSearchYmd_1_Def As String = ""
    Private m_nGrpJoken2Height_Disp As Integer
    Private Const C_GRPJOKEN2_HEIGHT_HIDE As Integer = 20
    Private m_IsDispJoken2 As Boolean = False
    Private m_IsFirstCall As Boolean = True
    Private m_sIniSectionNm As String = ""

    ''' <summary>The rows of the last search (the grid shows them in their order).</summary>
    Public ReadOnly Property Data As DataSet
        Get
            Return m_ds
        End Get
    End Property

    ''' <summary>
    ''' Readies the dialog after its controls are built: the grid, the shortcuts, the conditions with
    ''' their start values, the deleted slips offered when PI_LogUsed (含める first when PI_LogInclude).
    ''' An error is shown and leaves the form's DialogResult Abort.
    ''' </summary>
    Public Sub Start(ByVal PI_Dlg As IFK03Sansyo, ByVal PI_CanMultiSelect As Boolean, ByVal PI_LogUsed As Boolean, ByVal PI_LogInclude As Boolean)
        Dim sMyErrMsg As String = ""
        Try
            m_Dlg = PI_Dlg
            m_CanMultiSelect = PI_CanMultiSelect
            m_LogInclude = PI_LogInclude
            Call MyInitialize(PI_LogUsed, sMyErrMsg)
        Catch ex As Exception
            sMyErrMsg = ErrText(ex)
        Finally
            If sMyErrMsg <> "" Then
                MessageBox.Show(sMyErrMsg, m_GamenName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                m_Form.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    Private Function MyInitialize(ByVal PI_LogUsed As Boolean, ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""

        spd1.SelectionBlockOptions = SelectionBlockOptions.Rows
        SpdComm.SetFocusIndicator(spd1)
        SpdComm.ChangeInputmap(spd1)
        With spd1_Main
            .OperationMode = If(m_CanMultiSelect, OperationMode.MultiSelect, OperationMode.RowMode)
            .AutoGenerateColumns = False
            .DataAutoCellTypes = False
            .DataAutoSizeColumns = False
            .RowCount = 0
        End With

        SetShortcuts(m_Form, GcShortcut1, New String() {txtInpmanCd.Name}, True)

        If FK04.FK04_SetCombo_Jigyou(True, PO_ErrMsg, New Object() {cboJigyou}) < 0 Then Return -255
        If m_Dlg.PrepareJoken(PO_ErrMsg) <> 0 Then Return -255

        '伝票日付(自)の初期値は前月の1日
        m_sSearchYmd_1_Def = Format(DateAdd("m", -1, CDate(Format(CDate(FK01.gcnnMain.GetSvrTime(False)), "yyyy/MM") & "/01")), "yyyyMMdd")

        m_nGrpJoken2Height_Disp = pnlJoken2.Controls.Cast(Of Control).Sum(Function(c) c.Height) + 24
        Call InitJoken()

        ' The deleted slips are offered only when the caller asks for the log data.
        lblLogData_Title.Visible = PI_LogUsed
        pnlLogData.Visible = PI_LogUsed
        pnlLogData.Enabled = PI_LogUsed
        spd1_Main.Columns(0).Visible = PI_LogUsed

        btnAll.Visible = m_CanMultiSelect
        btnNone.Visible = m_CanMultiSelect
        btnSelect.Enabled = False
        lblSrsrchTop.Text = ""
        Return 0
    End Function

    ''' <summary>An exception's message with the type and method that caught it.</summary>
    Friend Shared Function ErrText(ByVal ex As Exception) As String
        Dim sf As StackFrame = New StackTrace().GetFrame(1)
        Return ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
    End Function

#Region "FormEvents"
    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs)

        Dim sValue As String = ""

        If m_IsFirstCall Then
            ' Each calling screen keeps its own placement and column widths.
            m_sIniSectionNm = m_Form.Name & " <= " & m_Form.Owner.Name
            Call RestoreColWidth()
            Call DispJoken2(m_IsDispJoken2)

            If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "WindowState", sValue) = 0 AndAlso IsNumeric(sValue) Then
                If CInt(sValue) = FormWindowState.Maximized Then
                    m_Form.WindowState = FormWindowState.Maximized
                ElseIf CInt(sValue) = FormWindowState.Minimized Then
                    Com09_LocateForm(m_Form, Com09.Com09_PosH.Right, Com09.Com09_PosV.Top)
                Else
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenLeft", sValue) = 0 AndAlso IsNumeric(sValue) Then m_Form.Left = CInt(sValue)
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenTop", sValue) = 0 AndAlso IsNumeric(sValue) Then m_Form.Top = CInt(sValue)
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenWidth", sValue) = 0 AndAlso IsNumeric(sValue) Then m_Form.Width = CInt(sValue)
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenHeight", sValue) = 0 AndAlso IsNumeric(sValue) Then m_Form.Height = CInt(sValue)
                End If
            Else
                Com09_LocateForm(m_Form, Com09.Com09_PosH.Right, Com09.Com09_PosV.Top)
            End If

            If FK01.gunyDENPYO_KENSAKU_INIT_ON = FKDef.genmKyokaKbn.Ari Then SearchData(False)

        ElseIf m_sSql <> "" AndAlso m_ds IsNot Nothing Then
            ' Shown again: the last search is read anew.
            SearchData(True)
        ElseIf FK01.gunyDENPYO_KENSAKU_INIT_ON = FKDef.genmKyokaKbn.Ari Then
            SearchData(False)
        End If

        m_IsFirstCall = False
    End Sub

    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.F1
                If btnSearch.Enabled Then
                    e.Handled = True
                    btnSearch.Focus()
                    Call SearchData(False)
                End If
            Case Keys.F8
                If btnSyousai.Enabled Then
                    e.Handled = True
                    btnSyousai.Focus()
                    Call DispJoken2(Not m_IsDispJoken2)
                End If
            Case Keys.F5
                If btnSelect.Enabled Then
                    e.Handled = True
                    btnSelect.Focus()
                    m_Dlg.SelectData()
                End If
            Case Keys.Escape
                If btnCancel.Enabled Then
                    e.Handled = True
                    m_Form.Close()
                End If
            Case Keys.A
                If e.Alt AndAlso btnAll.Visible Then
                    e.Handled = True
                    Call SelectRowsAllOrNone(True)
                End If
            Case Keys.C
                If e.Alt AndAlso btnNone.Visible Then
                    e.Handled = True
                    Call SelectRowsAllOrNone(False)
                End If
        End Select
    End Sub

    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Select Case e.CloseReason
            Case CloseReason.WindowsShutDown, CloseReason.MdiFormClosing, CloseReason.TaskManagerClosing, CloseReason.FormOwnerClosing
            Case Else
                If m_Dlg.LetFormClose Then Exit Select
                ' A user's close only hides the form, which stays for the next ShowSansyo. Shown
                ' modally, the close itself does that and enables the calling screen again.
                If Not m_Form.Modal Then
                    e.Cancel = True
                    m_Form.Hide()
                End If
        End Select
    End Sub

    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If m_ds IsNot Nothing Then
                m_ds.Dispose()
                m_ds = Nothing
            End If
            If m_sIniSectionNm <> "" Then
                Call SaveColWidth()
                Call Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "WindowState", CStr(CInt(m_Form.WindowState)))
                Call Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenLeft", CStr(m_Form.Left))
                Call Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenTop", CStr(m_Form.Top))
                Call Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenWidth", CStr(m_Form.Width))
                Call Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenHeight", CStr(m_Form.Height))
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Events"
    Private Sub WireEvents()
        AddHandler m_Form.Load, AddressOf Form_Load
        AddHandler m_Form.KeyDown, AddressOf Form_KeyDown
        AddHandler m_Form.FormClosing, AddressOf Form_FormClosing
        AddHandler m_Form.Disposed, AddressOf Form_Disposed
        AddHandler btnSearch.Click, Sub() SearchData(False)
        AddHandler btnSyousai.Click, Sub() DispJoken2(Not m_IsDispJoken2)
        AddHandler btnJokenInit.Click, Sub() InitJoken()
        AddHandler btnAll.Click, Sub() SelectRowsAllOrNone(True)
        AddHandler btnNone.Click, Sub() SelectRowsAllOrNone(False)
        AddHandler btnSelect.Click, Sub() m_Dlg.SelectData()
        AddHandler btnCancel.Click, Sub() m_Form.Close()
        AddHandler txtInpmanCd.KeyDown, AddressOf txtInpmanCd_KeyDown
        AddHandler cboJigyou.KeyDown, AddressOf cboUnEditableFirstBlank_KeyDown
        AddHandler spd1.CellDoubleClick, Sub() If btnSelect.Enabled Then m_Dlg.SelectData()
        AddHandler spd1.KeyDown, AddressOf spd1_KeyDown
    End Sub

    Private Sub txtInpmanCd_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If GetCustomControlIsDroppedDown(sender) Then Return
        ' Enter on the last condition goes to the search button.
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            If e.Shift Then
                m_Form.SelectNextControl(CType(sender, Control), False, True, True, True)
            Else
                btnSearch.Focus()
            End If
        End If
    End Sub

    ''' <summary>Back or Delete in a list whose first entry is the blank "all" goes back to that entry.</summary>
    Public Sub cboUnEditableFirstBlank_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If GetCustomControlIsDroppedDown(sender) Then Return
        Dim cbo As Ctl_GcColorCombo = CType(sender, Ctl_GcColorCombo)
        If (e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.Delete) AndAlso cbo.SelectedIndex <> 0 Then
            e.Handled = True
            cbo.SelectedIndex = 0
        End If
    End Sub

    Private Sub spd1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter AndAlso btnSelect.Enabled Then
            e.Handled = True
            m_Dlg.SelectData()
        End If
    End Sub
#End Region

#Region "条件"
    Private Sub InitJoken()
        txtDenYmd_Fr.Text = m_sSearchYmd_1_Def
        txtDenYmd_To.Text = ""
        txtLastChgYmd_Fr.Text = ""
        For Each t As Control In New Control() {txtDenNo_Fr, txtDenNo_To, txtKenmei_Like}
            If t IsNot Nothing Then t.Text = ""
        Next
        If m_LogInclude Then
            radLogData_Include.Checked = True
        Else
            radLogData_Declude.Checked = True
        End If
        If FK01.gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
            FK04.FK04_GetComboSelectIndex(CType(cboJigyou, Object), FK01.gstrInpJigyou, True, 0, 0)
        Else
            cboJigyou.SelectedIndex = 0
        End If
        For Each cd As Ctl_GcCdBox In CdBoxes()
            cd.Text = ""
            cd.CdCheck()
        Next
        radSortField_ChgYmd.Checked = True
        radSortOrder_Desc.Checked = True
        m_Dlg.InitJoken()
    End Sub

    ''' <summary>The code boxes of the shared conditions that the dialog shows.</summary>
    Private Function CdBoxes() As Ctl_GcCdBox()
        Return New Ctl_GcCdBox() {txtPartnerCd, txtBukaCd, txtTanCd, txtInpmanCd, txtHinCd}.Where(Function(c) c IsNot Nothing).ToArray()
    End Function

    Private Sub DispJoken2(ByVal PI_IsDisp As Boolean)
        pnlJoken2.Enabled = PI_IsDisp
        pnlJoken2.Visible = PI_IsDisp
        grpJoken2.Height = If(PI_IsDisp, m_nGrpJoken2Height_Disp, C_GRPJOKEN2_HEIGHT_HIDE)
        btnSyousai.Text = If(PI_IsDisp, "－(F8)", "＋(F8)")
        m_IsDispJoken2 = PI_IsDisp
    End Sub

    Private Function ErrCheck_Joken(ByRef PO_FocusCtl As Control, ByRef PO_ErrMsg As String) As Integer
        PO_FocusCtl = Nothing
        PO_ErrMsg = ""
        For Each cd As Ctl_GcCdBox In CdBoxes()
            cd.Text = cd.Text.Trim()
        Next
        If txtKenmei_Like IsNot Nothing Then txtKenmei_Like.Text = txtKenmei_Like.Text.Trim()
        If txtDenYmd_Fr.Text <> "" AndAlso txtDenYmd_To.Text <> "" AndAlso txtDenYmd_Fr.Text > txtDenYmd_To.Text Then
            PO_ErrMsg = m_DateTitle & "の範囲指定が不正です。"
            PO_FocusCtl = txtDenYmd_To
            Return -255
        End If
        Return m_Dlg.ErrCheck_Joken(PO_FocusCtl, PO_ErrMsg)
    End Function

    ''' <summary>The check of the slip No range (伝票No): the first No may not be above the last.</summary>
    Public Function ErrCheck_DenNo(ByRef PO_FocusCtl As Control, ByRef PO_ErrMsg As String) As Integer
        If txtDenNo_Fr.Text <> "" AndAlso txtDenNo_To.Text <> "" AndAlso CInt(txtDenNo_Fr.Text) > CInt(txtDenNo_To.Text) Then
            PO_ErrMsg = "伝票Noの範囲指定が不正です。"
            PO_FocusCtl = txtDenNo_To
            Return -255
        End If
        Return 0
    End Function

    ''' <summary>Fills PI_Cbo with the slip types of kind PI_Kind (FK07), after a blank entry for "all". 0, or -255 with PO_ErrMsg.</summary>
    Public Shared Function SetDenkuCombo(ByVal PI_Cbo As Ctl_GcColorCombo, ByVal PI_Kind As String, ByRef PO_ErrMsg As String) As Integer
        Dim lstDenku As List(Of FK07.gtypDenkuLst) = Nothing
        If FK07.FK07_SetDenkuLst(PI_Kind, lstDenku, Nothing, PO_ErrMsg, 1, "", False) < 0 Then Return -255
        PI_Cbo.Items.Clear()
        PI_Cbo.AddList("", "")
        For Each denku As FK07.gtypDenkuLst In lstDenku
            PI_Cbo.AddList(denku.DENKU_RM, denku.DENKU_CD)
        Next
        Return 0
    End Function
#End Region

#Region "検索と選択"
    Private Sub SearchData(ByVal PI_RefreshOnly As Boolean)

        Dim sErrMsg As String = ""
        Dim FocusedCtl As Control = Nothing
        Dim bSuccess As Boolean = False

        Try
            m_Form.Cursor = Cursors.WaitCursor
            spd1_Main.DataSource = Nothing
            spd1_Main.RowCount = 0

            ' A refresh reads the last search again, whatever the screen shows now.
            If Not PI_RefreshOnly OrElse m_sSql = "" Then
                If ErrCheck_Joken(FocusedCtl, sErrMsg) <> 0 Then Exit Try
                If m_Dlg.MakeSqlRead(m_sSql, m_Prms, sErrMsg) <> 0 Then Exit Try
            End If

            lblSrsrchTop.Text = If(FK01.gunyDEN_SEARCH_TOP = 0, "", "上位" & FK01.gunyDEN_SEARCH_TOP.ToString("#,##0") & "件まで表示")

            Dim ds As New DataSet
            If FK01.gcnnMain.ExecuteAdapter(m_sSql, ds, "", m_Prms.ToArray()) < 0 Then
                sErrMsg = m_DataName & "データ、" & m_DataName & "履歴データの読み込みに失敗しました。" & vbCrLf & FK01.gcnnMain.ErrMsg
                Exit Try
            End If
            If m_ds IsNot Nothing Then m_ds.Dispose()
            m_ds = ds
            spd1_Main.DataSource = m_ds

            If spd1_Main.RowCount > 0 Then
                If m_CanMultiSelect Then
                    SelectRowsAllOrNone(True)
                Else
                    spd1_Main.SetActiveCell(0, 0)
                End If
            End If
            btnSelect.Enabled = spd1_Main.RowCount > 0
            bSuccess = True

        Catch ex As Exception
            sErrMsg = ErrText(ex)
        Finally
            m_Form.Cursor = Cursors.Default
            If Not bSuccess Then
                spd1_Main.RowCount = 0
                m_ds = Nothing
                m_sSql = ""
                btnSelect.Enabled = False
            End If
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, m_GamenName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Try
                If FocusedCtl IsNot Nothing Then
                    If pnlJoken2.Contains(FocusedCtl) AndAlso Not m_IsDispJoken2 Then DispJoken2(True)
                    FocusedCtl.Focus()
                ElseIf spd1_Main.RowCount > 0 Then
                    spd1.Focus()
                End If
            Catch ex As Exception
            End Try
        End Try

    End Sub

    Private Sub SelectRowsAllOrNone(ByVal PI_Select As Boolean)
        With spd1_Main
            .Models.Selection.ClearSelection()
            If PI_Select AndAlso .RowCount > 0 Then .Models.Selection.AddSelection(0, 0, .RowCount, .ColumnCount)
        End With
    End Sub

    ''' <summary>A module's SetToStruct: one row of the search into the slip structure.</summary>
    Public Delegate Sub SetToStructHandler(Of T)(ByRef PI_dr As DataRow, ByRef PO_Struct As T)

    ''' <summary>
    ''' Puts the picked rows (the selected ones, or the active row) into PO_SelLst, emptied first, through
    ''' the module's SetToStruct. True when a row was picked; an error is shown and gives False.
    ''' </summary>
    Public Function PickRows(Of T)(ByVal PO_SelLst As List(Of T), ByVal PI_SetToStruct As SetToStructHandler(Of T)) As Boolean
        Dim colData As T = Nothing
        Try
            PO_SelLst.Clear()
            If m_ds Is Nothing OrElse m_ds.Tables.Count = 0 OrElse m_ds.Tables(0).Rows.Count = 0 Then Return False

            Dim rows As New List(Of Integer)
            If m_CanMultiSelect Then
                For Each sr As FarPoint.Win.Spread.Model.CellRange In spd1_Main.GetSelections()
                    rows.AddRange(Enumerable.Range(sr.Row, sr.RowCount))
                Next
            ElseIf spd1_Main.ActiveRowIndex >= 0 Then
                rows.Add(spd1_Main.ActiveRowIndex)
            End If
            For Each R As Integer In rows
                PI_SetToStruct(m_ds.Tables(0).Rows(R), colData)
                PO_SelLst.Add(colData)
            Next
            Return PO_SelLst.Count > 0
        Catch ex As Exception
            MessageBox.Show(ErrText(ex), m_GamenName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "列幅"
    Private Sub RestoreColWidth()
        Dim sValue As String = ""
        For i As Integer = 0 To m_ColNames.Length - 1
            If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "ColWidth_" & m_ColNames(i), sValue) = 0 AndAlso IsNumeric(sValue) AndAlso CInt(sValue) >= 5 Then
                spd1_Main.Columns(i).Width = CInt(sValue)
            End If
        Next
    End Sub

    Private Sub SaveColWidth()
        For i As Integer = 0 To m_ColNames.Length - 1
            Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "ColWidth_" & m_ColNames(i), CStr(CInt(spd1_Main.Columns(i).Width)))
        Next
    End Sub
#End Region

#Region "保持される画面"
    ''' <summary>
    ''' ShowSansyo of a module that keeps its lookup form between calls: builds the form by PI_NewForm
    ''' when PIO_Form holds none, shows it modally to PI_Owner. 0 when PI_IsSelected says a slip was
    ''' picked, 100 when the form was closed without a pick, -255 on an error (shown; the form is dropped).
    ''' </summary>
    Public Shared Function ShowKept(Of TForm As Form)(ByRef PIO_Form As TForm, ByVal PI_NewForm As Func(Of TForm), ByVal PI_Owner As Form,
                                                       ByVal PI_IsSelected As Func(Of Boolean), ByVal PI_ModuleName As String) As Integer
        Dim sErrMsg As String = ""
        Dim iRet As Integer = -255
        Try
            If PIO_Form Is Nothing Then
                PIO_Form = PI_NewForm()
                If PIO_Form.DialogResult = System.Windows.Forms.DialogResult.Abort Then Return iRet
            End If
            PIO_Form.ShowDialog(PI_Owner)
            iRet = If(PI_IsSelected(), 0, 100)
        Catch ex As Exception
            sErrMsg = ErrText(ex)
        Finally
            If iRet < 0 Then
                Try
                    PIO_Form.Dispose()
                    PIO_Form = Nothing
                Catch ex As Exception
                End Try
            End If
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, PI_ModuleName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
        Return iRet
    End Function

    ''' <summary>EndSansyo of such a module: PI_LetFormClose lets the kept form close for good; the next ShowSansyo builds a new one.</summary>
    Public Shared Sub EndKept(Of TForm As Form)(ByRef PIO_Form As TForm, ByVal PI_LetFormClose As Action)
        Try
            If PIO_Form IsNot Nothing Then
                PI_LetFormClose()
                PIO_Form.Close()
                PIO_Form = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class

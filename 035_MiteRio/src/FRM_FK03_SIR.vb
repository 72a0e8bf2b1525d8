Imports System.Data.SqlClient
Imports System.Text
Imports FarPoint.Win.Spread

''' <summary>
''' 仕入伝票参照: searches the purchase slips (D31_SIR_HD, and the deleted ones kept in DR31_SIR_HD_LOG
''' when asked) and hands the picked ones back to FK03Sir.ShowSansyo through
''' FK03Sir.m_SansyoInfo. A user's close only hides the form, so its conditions and results stay
''' for the next ShowSansyo; EndSansyo closes it for good.
''' </summary>
Partial Public Class FRM_FK03_SIR

    Private Const C_GAMEN_NAME As String = "仕入伝票参照"

    ''' <summary>Grid columns, in the sheet's order; each shows the query column of its name.</summary>
    Private Enum colIdx
        LOG_FL_Dsp
        DEN_NO
        DEN_YMD_Dsp
        SIRSK_CD
        SIRSK_NM1
        KENMEI
        TAN_RM
        INPMAN_RM
        CHG_YMD
    End Enum

    ''' <summary>The purchase slip header columns that FK03Sir.SetToStruct reads, in one order for both tables of the union.</summary>
    Private Const C_HD_COLS As String = "KAISYA_CD, DATA_NO, SETL_YMD, MON_SIMYMD, DEN_YMD, HAIT_YMD, TIKU_CD, DEN_NO, SIHSK_CD, SIRSK_CD, SIRSK_NM1, SIRSK_NM2, " &
        "GOTANTOU, GENKAKE_FL, TAX_PROC_FL, JDATA_NO, JYU_NO, HDATA_NO, HTU_NO, TAN_CD, BUKA_CD, JIGYOU_CD, PROJ_CD, KENMEI, CHOKUSO_CD, " &
        "CHOKUSO_NM1, CHOKUSO_NM2, POST_NO, ADR1, ADR2, ADR3, ADR4, TELNO, FAXNO, SIME_YMD, KEIJO_FL, TEKI_CD, TEKI_NM1, TEKI_NM2, " &
        "SIR_DEN_TYPE_FL, SIR_DATA_NO, SIR_DEN_NO, HAIFU_SUMI_FL, MEMO, CHECK_FL, DEN_FL, TENSO_FL, SIH_FL, TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER"

    Private m_InitialCond As FK03Sir.gtypFK03SirInitialCond
    Private m_ds As DataSet
    Private m_sSql As String = ""
    Private m_Prms As New List(Of SqlParameter)
    Private m_sSearchYmd_1_Def As String = ""
    Private m_nGrpJoken2Height_Disp As Integer
    Private m_nGrpJoken2Height_Hide As Integer = 20
    Private m_IsDispJoken2 As Boolean = False
    Private m_IsFirstCall As Boolean = True
    Private m_sIniSectionNm As String = ""

#Region "Constructor"
    Public Sub New(ByVal PI_InitialCond As FK03Sir.gtypFK03SirInitialCond)

        Call InitializeComponent()

        Dim sMyErrMsg As String = ""
        Try
            m_InitialCond = PI_InitialCond
            Call MyInitialize(sMyErrMsg)
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            sMyErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If sMyErrMsg <> "" Then
                MessageBox.Show(sMyErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End Try

    End Sub

    Private Function MyInitialize(ByRef PO_ErrMsg As String) As Integer

        MyInitialize = -255
        Try
            PO_ErrMsg = ""

            spd1.SelectionBlockOptions = SelectionBlockOptions.Rows
            SpdComm.SetFocusIndicator(spd1)
            SpdComm.ChangeInputmap(spd1)
            With spd1_Main
                .OperationMode = If(m_InitialCond.CanMultiSelect, OperationMode.MultiSelect, OperationMode.RowMode)
                .AutoGenerateColumns = False
                .DataAutoCellTypes = False
                .DataAutoSizeColumns = False
                For Each col As colIdx In [Enum].GetValues(GetType(colIdx))
                    .Columns(col).DataField = col.ToString()
                Next
                .RowCount = 0
            End With

            SetShortcuts(Me, GcShortcut1, New String() {txtInpmanCd.Name}, True)

            If FK04.FK04_SetCombo_Jigyou(True, PO_ErrMsg, New Object() {cboJigyou}) < 0 Then Exit Try

            '伝票日付(自)の初期値は前月の1日
            m_sSearchYmd_1_Def = Format(DateAdd("m", -1, CDate(Format(CDate(FK01.gcnnMain.GetSvrTime(False)), "yyyy/MM") & "/01")), "yyyyMMdd")

            m_nGrpJoken2Height_Disp = pnlJoken2.Controls.Cast(Of Control).Sum(Function(c) c.Height) + 24
            Call InitJoken()

            ' The deleted slips are offered only when the caller asks for the log data.
            Dim bLog As Boolean = m_InitialCond.Default_LogData <> FK03Sir.genmFK03SirInitialCond_LogData.OutOfUse
            lblLogData_Title.Visible = bLog
            pnlLogData.Visible = bLog
            pnlLogData.Enabled = bLog
            spd1_Main.Columns(colIdx.LOG_FL_Dsp).Visible = bLog

            ' 伝票種類 and 配賦済除外 start as the caller's bits say: checked, locked (Lock), hidden (Hide).
            Dim nType As Integer = m_InitialCond.Default_SirDenType
            chkSirDenType_Normal.Enabled = (nType And FK03Sir.genmFK03SirDenTypeBit.Lock) = 0
            chkSirDenType_ImportCost.Enabled = chkSirDenType_Normal.Enabled
            Dim nHaifu As Integer = m_InitialCond.Default_HaifuZumiJogai
            chkHaifuZumiJogai.Enabled = (nHaifu And FK03Sir.genmFK03HaifuZumiJogaiBit.Lock) = 0
            chkHaifuZumiJogai.Visible = (nHaifu And FK03Sir.genmFK03HaifuZumiJogaiBit.Hide) = 0

            btnAll.Visible = m_InitialCond.CanMultiSelect
            btnNone.Visible = m_InitialCond.CanMultiSelect
            btnSelect.Enabled = False
            lblSrsrchTop.Text = ""

            MyInitialize = 0
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try

    End Function
#End Region

#Region "FormEvents"
    Private Sub FRM_FK03_SIR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sValue As String = ""

        If m_IsFirstCall Then
            ' Each calling screen keeps its own placement and column widths.
            m_sIniSectionNm = Me.Name & " <= " & Me.Owner.Name
            Call RestoreColWidth()
            Call DispJoken2(m_IsDispJoken2)

            If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "WindowState", sValue) = 0 AndAlso IsNumeric(sValue) Then
                If CInt(sValue) = FormWindowState.Maximized Then
                    Me.WindowState = FormWindowState.Maximized
                ElseIf CInt(sValue) = FormWindowState.Minimized Then
                    Com09_LocateForm(Me, Com09.Com09_PosH.Right, Com09.Com09_PosV.Top)
                Else
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenLeft", sValue) = 0 AndAlso IsNumeric(sValue) Then Me.Left = CInt(sValue)
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenTop", sValue) = 0 AndAlso IsNumeric(sValue) Then Me.Top = CInt(sValue)
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenWidth", sValue) = 0 AndAlso IsNumeric(sValue) Then Me.Width = CInt(sValue)
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "GamenHeight", sValue) = 0 AndAlso IsNumeric(sValue) Then Me.Height = CInt(sValue)
                End If
            Else
                Com09_LocateForm(Me, Com09.Com09_PosH.Right, Com09.Com09_PosV.Top)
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

    Private Sub FRM_FK03_SIR_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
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
                    Call SelectData()
                End If
            Case Keys.Escape
                If btnCancel.Enabled Then
                    e.Handled = True
                    Me.Close()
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

    Private Sub FRM_FK03_SIR_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.WindowsShutDown, CloseReason.MdiFormClosing, CloseReason.TaskManagerClosing, CloseReason.FormOwnerClosing
            Case Else
                If FK03Sir.m_SansyoInfo.LetFormClose Then Exit Select
                ' A user's close only hides the form, which stays for the next ShowSansyo. Shown
                ' modally, the close itself does that and enables the calling screen again.
                If Not Me.Modal Then
                    e.Cancel = True
                    Me.Hide()
                End If
        End Select
    End Sub

    Private Sub FRM_FK03_SIR_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            If m_ds IsNot Nothing Then
                m_ds.Dispose()
                m_ds = Nothing
            End If
            If m_sIniSectionNm <> "" Then
                Call SaveColWidth()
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
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        SearchData(False)
    End Sub

    Private Sub btnSyousai_Click(sender As Object, e As EventArgs) Handles btnSyousai.Click
        DispJoken2(Not m_IsDispJoken2)
    End Sub

    Private Sub btnJokenInit_Click(sender As Object, e As EventArgs) Handles btnJokenInit.Click
        InitJoken()
    End Sub

    Private Sub btnAll_Click(sender As Object, e As EventArgs) Handles btnAll.Click
        SelectRowsAllOrNone(True)
    End Sub

    Private Sub btnNone_Click(sender As Object, e As EventArgs) Handles btnNone.Click
        SelectRowsAllOrNone(False)
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        SelectData()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub txtInpmanCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtInpmanCd.KeyDown
        If GetCustomControlIsDroppedDown(sender) Then Return
        ' Enter on the last condition goes to the search button.
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            If e.Shift Then
                Me.SelectNextControl(CType(sender, Control), False, True, True, True)
            Else
                btnSearch.Focus()
            End If
        End If
    End Sub

    Private Sub cboJigyou_KeyDown(sender As Object, e As KeyEventArgs) Handles cboJigyou.KeyDown
        If GetCustomControlIsDroppedDown(sender) Then Return
        If (e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.Delete) AndAlso cboJigyou.SelectedIndex <> 0 Then
            e.Handled = True
            cboJigyou.SelectedIndex = 0
        End If
    End Sub

    Private Sub spd1_CellDoubleClick(sender As Object, e As CellClickEventArgs) Handles spd1.CellDoubleClick
        If btnSelect.Enabled Then SelectData()
    End Sub

    Private Sub spd1_KeyDown(sender As Object, e As KeyEventArgs) Handles spd1.KeyDown
        If e.KeyCode = Keys.Enter AndAlso btnSelect.Enabled Then
            e.Handled = True
            SelectData()
        End If
    End Sub
#End Region

#Region "条件"
    Private Sub InitJoken()
        txtDenYmd_Fr.Text = m_sSearchYmd_1_Def
        txtDenYmd_To.Text = ""
        txtDenNo_Fr.Text = ""
        txtDenNo_To.Text = ""
        txtSirskCd.Text = ""
        txtSirskCd.CdCheck()
        txtLastChgYmd_Fr.Text = ""
        chkSirDenType_Normal.Checked = (m_InitialCond.Default_SirDenType And FK03Sir.genmFK03SirDenTypeBit.Normal) <> 0
        chkSirDenType_ImportCost.Checked = (m_InitialCond.Default_SirDenType And FK03Sir.genmFK03SirDenTypeBit.ImportCost) <> 0
        chkHaifuZumiJogai.Checked = (m_InitialCond.Default_HaifuZumiJogai And FK03Sir.genmFK03HaifuZumiJogaiBit.Checked) <> 0
        Select Case m_InitialCond.Default_KeijoFl
            Case FK03Sir.genmFK03InitialCond_KeijoFl.Mi : radKeijoFl_Mi.Checked = True
            Case FK03Sir.genmFK03InitialCond_KeijoFl.Sumi : radKeijoFl_Sumi.Checked = True
            Case Else : radKeijoFl_Any.Checked = True
        End Select
        If m_InitialCond.Default_LogData = FK03Sir.genmFK03SirInitialCond_LogData.Include Then
            radLogData_Include.Checked = True
        Else
            radLogData_Declude.Checked = True
        End If
        If FK01.gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
            FK04.FK04_GetComboSelectIndex(CType(cboJigyou, Object), FK01.gstrInpJigyou, True, 0, 0)
        Else
            cboJigyou.SelectedIndex = 0
        End If
        For Each cd As Ctl_GcCdBox In New Ctl_GcCdBox() {txtBukaCd, txtTanCd, txtInpmanCd, txtHinCd}
            cd.Text = ""
            cd.CdCheck()
        Next
        txtKenmei_Like.Text = ""
        radSortField_ChgYmd.Checked = True
        radSortOrder_Desc.Checked = True
    End Sub

    Private Sub DispJoken2(ByVal PI_IsDisp As Boolean)
        pnlJoken2.Enabled = PI_IsDisp
        pnlJoken2.Visible = PI_IsDisp
        grpJoken2.Height = If(PI_IsDisp, m_nGrpJoken2Height_Disp, m_nGrpJoken2Height_Hide)
        btnSyousai.Text = If(PI_IsDisp, "－(F8)", "＋(F8)")
        m_IsDispJoken2 = PI_IsDisp
    End Sub

    Private Function ErrCheck_Joken(ByRef PO_FocusCtl As Control, ByRef PO_ErrMsg As String) As Integer
        PO_FocusCtl = Nothing
        PO_ErrMsg = ""
        For Each cd As Ctl_GcCdBox In New Ctl_GcCdBox() {txtSirskCd, txtBukaCd, txtTanCd, txtInpmanCd, txtHinCd}
            cd.Text = cd.Text.Trim()
        Next
        txtKenmei_Like.Text = txtKenmei_Like.Text.Trim()
        If txtDenYmd_Fr.Text <> "" AndAlso txtDenYmd_To.Text <> "" AndAlso txtDenYmd_Fr.Text > txtDenYmd_To.Text Then
            PO_ErrMsg = "伝票日付の範囲指定が不正です。"
            PO_FocusCtl = txtDenYmd_To
            Return -255
        End If
        If txtDenNo_Fr.Text <> "" AndAlso txtDenNo_To.Text <> "" AndAlso CInt(txtDenNo_Fr.Text) > CInt(txtDenNo_To.Text) Then
            PO_ErrMsg = "伝票Noの範囲指定が不正です。"
            PO_FocusCtl = txtDenNo_To
            Return -255
        End If
        If Not chkSirDenType_Normal.Checked AndAlso Not chkSirDenType_ImportCost.Checked Then
            PO_ErrMsg = "伝票種類を選択してください。"
            PO_FocusCtl = chkSirDenType_Normal
            Return -255
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Builds the search: the current purchase slips, and with 削除伝票 含める also the deleted ones of the
    ''' history table (LOG_FL 4), under the same conditions, as one sorted list (at most
    ''' gunyDEN_SEARCH_TOP rows when that is set). The screen's values go in as parameters.
    ''' </summary>
    Private Function MakeSqlRead(ByRef PO_Sql As String, ByRef PO_Prms As List(Of SqlParameter), ByRef PO_ErrMsg As String) As Integer
        Dim iRet As Integer = -255
        Try
            PO_Sql = ""
            PO_ErrMsg = ""
            PO_Prms = New List(Of SqlParameter)
            PO_Prms.Add(New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd))
            AddPrm(PO_Prms, "@DEN_YMD_FR", txtDenYmd_Fr.Text)
            AddPrm(PO_Prms, "@DEN_YMD_TO", txtDenYmd_To.Text)
            If txtDenNo_Fr.Text <> "" Then PO_Prms.Add(New SqlParameter("@DEN_NO_FR", CInt(txtDenNo_Fr.Text)))
            If txtDenNo_To.Text <> "" Then PO_Prms.Add(New SqlParameter("@DEN_NO_TO", CInt(txtDenNo_To.Text)))
            AddPrm(PO_Prms, "@SIRSK_CD", txtSirskCd.Text)
            If txtLastChgYmd_Fr.Value.HasValue Then PO_Prms.Add(New SqlParameter("@CHG_YMD_FR", txtLastChgYmd_Fr.Value.Value.Date))
            If cboJigyou.SelectedIndex > 0 Then AddPrm(PO_Prms, "@JIGYOU_CD", Trim(CStr(cboJigyou.SelectedItem.Tag)))
            AddPrm(PO_Prms, "@BUKA_CD", txtBukaCd.Text)
            AddPrm(PO_Prms, "@TAN_CD", txtTanCd.Text)
            AddPrm(PO_Prms, "@INPMAN", txtInpmanCd.Text)
            If txtKenmei_Like.Text <> "" Then AddPrm(PO_Prms, "@KENMEI", "%" & txtKenmei_Like.Text & "%")
            AddPrm(PO_Prms, "@HIN_CD", txtHinCd.Text)

            Dim sb As New StringBuilder
            sb.Append("SELECT ")
            If FK01.gunyDEN_SEARCH_TOP <> 0 Then
                sb.Append("TOP (@TOP) ")
                PO_Prms.Add(New SqlParameter("@TOP", FK01.gunyDEN_SEARCH_TOP))
            End If
            sb.AppendLine("SHA.* FROM (")
            sb.AppendLine("(" & MakeSqlSelect(False, PO_Prms) & ")")
            If radLogData_Include.Checked Then
                sb.AppendLine(" UNION ALL ")
                sb.AppendLine("(" & MakeSqlSelect(True, PO_Prms) & ")")
            End If
            sb.AppendLine(") AS SHA ")
            Dim sDir As String = If(radSortOrder_Desc.Checked, " DESC", " ASC")
            If radSortField_DenYmd.Checked Then
                sb.AppendLine("ORDER BY SHA.DEN_YMD" & sDir & ", SHA.DEN_NO" & sDir & ", SHA.DATA_NO" & sDir)
            ElseIf radSortField_ChgYmd.Checked Then
                sb.AppendLine("ORDER BY SHA.CHG_YMD" & sDir & ", SHA.DATA_NO" & sDir)
            Else
                sb.AppendLine("ORDER BY SHA.DEN_NO" & sDir & ", SHA.DATA_NO" & sDir)
            End If

            PO_Sql = sb.ToString()
            iRet = 0
        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return iRet
    End Function

    ''' <summary>A parameter for a condition that is entered; an empty value adds none (and no condition).</summary>
    Private Shared Sub AddPrm(ByVal PO_Prms As List(Of SqlParameter), ByVal PI_Name As String, ByVal PI_Value As String)
        If PI_Value <> "" Then PO_Prms.Add(New SqlParameter(PI_Name, PI_Value))
    End Sub

    Private Shared Function HasPrm(ByVal PI_Prms As List(Of SqlParameter), ByVal PI_Name As String) As Boolean
        Return PI_Prms.Exists(Function(p) p.ParameterName = PI_Name)
    End Function

    ''' <summary>One half of the search: the current table, or the deleted slips of the history table.</summary>
    Private Function MakeSqlSelect(ByVal PI_Log As Boolean, ByVal PI_Prms As List(Of SqlParameter)) As String
        Dim sb As New StringBuilder
        sb.AppendLine("SELECT " & String.Join(", ", C_HD_COLS.Split(","c).Select(Function(s) "SH." & s.Trim())) & ", ")
        If PI_Log Then
            sb.AppendLine(" SH.LOG_FL, '■' AS LOG_FL_Dsp, ")
        Else
            sb.AppendLine(" 0 AS LOG_FL, '□' AS LOG_FL_Dsp, ")
        End If
        sb.AppendLine(" (SUBSTRING(SH.DEN_YMD, 1, 4) + '/' + SUBSTRING(SH.DEN_YMD, 5, 2) + '/' + SUBSTRING(SH.DEN_YMD, 7, 2)) AS DEN_YMD_Dsp, ")
        sb.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ISNULL(SR.SIRSK_RM, '') AS SIRSK_RM, ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
        sb.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ISNULL(TN2.TAN_RM, '') AS INPMAN_RM ")
        sb.AppendLine("FROM " & If(PI_Log, "DR31_SIR_HD_LOG", "D31_SIR_HD") & " AS SH ")
        sb.AppendLine(" LEFT JOIN M27_TIKU AS TI ON TI.KAISYA_CD = SH.KAISYA_CD AND TI.TIKU_CD = SH.TIKU_CD ")
        sb.AppendLine(" LEFT JOIN M42_SIRSK AS SR ON SR.KAISYA_CD = SH.KAISYA_CD AND SR.SIRSK_CD = SH.SIRSK_CD ")
        sb.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.KAISYA_CD = SH.KAISYA_CD AND TN.TAN_CD = SH.TAN_CD ")
        sb.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON JG.KAISYA_CD = SH.KAISYA_CD AND JG.JIGYOU_CD = SH.JIGYOU_CD ")
        sb.AppendLine(" LEFT JOIN M29_TANTO AS TN2 ON TN2.KAISYA_CD = SH.KAISYA_CD AND TN2.TAN_CD = SH.INPMAN ")
        sb.AppendLine("WHERE SH.KAISYA_CD = @KAISYA_CD ")
        If PI_Log Then sb.AppendLine(" AND SH.LOG_FL = " & CInt(Com06.LogFilter.onlyDelete) & " ")
        If HasPrm(PI_Prms, "@DEN_YMD_FR") Then sb.AppendLine(" AND SH.DEN_YMD >= @DEN_YMD_FR ")
        If HasPrm(PI_Prms, "@DEN_YMD_TO") Then sb.AppendLine(" AND SH.DEN_YMD <= @DEN_YMD_TO ")
        If HasPrm(PI_Prms, "@DEN_NO_FR") Then sb.AppendLine(" AND SH.DEN_NO >= @DEN_NO_FR ")
        If HasPrm(PI_Prms, "@DEN_NO_TO") Then sb.AppendLine(" AND SH.DEN_NO <= @DEN_NO_TO ")
        If HasPrm(PI_Prms, "@SIRSK_CD") Then sb.AppendLine(" AND SH.SIRSK_CD = @SIRSK_CD ")
        If HasPrm(PI_Prms, "@CHG_YMD_FR") Then sb.AppendLine(" AND SH.CHG_YMD >= @CHG_YMD_FR ")
        ' 伝票種類: one of the two kinds, or both (no condition).
        If chkSirDenType_Normal.Checked <> chkSirDenType_ImportCost.Checked Then
            sb.AppendLine(" AND SH.SIR_DEN_TYPE_FL = " & CInt(If(chkSirDenType_Normal.Checked, FKDef.genmSirDenTypeFl.Normal, FKDef.genmSirDenTypeFl.ImportCost)) & " ")
        End If
        If chkHaifuZumiJogai.Visible AndAlso chkHaifuZumiJogai.Checked Then sb.AppendLine(" AND SH.HAIFU_SUMI_FL = 0 ")
        If radKeijoFl_Mi.Checked Then sb.AppendLine(" AND SH.KEIJO_FL = " & CInt(FKDef.genmKeijoFl.Mi) & " ")
        If radKeijoFl_Sumi.Checked Then sb.AppendLine(" AND SH.KEIJO_FL = " & CInt(FKDef.genmKeijoFl.Sumi) & " ")
        If HasPrm(PI_Prms, "@JIGYOU_CD") Then sb.AppendLine(" AND SH.JIGYOU_CD = @JIGYOU_CD ")
        If HasPrm(PI_Prms, "@BUKA_CD") Then sb.AppendLine(" AND SH.BUKA_CD = @BUKA_CD ")
        If HasPrm(PI_Prms, "@TAN_CD") Then sb.AppendLine(" AND SH.TAN_CD = @TAN_CD ")
        If HasPrm(PI_Prms, "@INPMAN") Then sb.AppendLine(" AND SH.INPMAN = @INPMAN ")
        If HasPrm(PI_Prms, "@KENMEI") Then sb.AppendLine(" AND LOWER(SH.KENMEI) LIKE LOWER(@KENMEI) ")
        If HasPrm(PI_Prms, "@HIN_CD") Then sb.AppendLine(" AND " & LineExists(PI_Log, "SB.HIN_CD = @HIN_CD"))
        Return sb.ToString()
    End Function

    ''' <summary>"The slip has a line with PI_Cond" (a deleted slip: a line of the same history entry).</summary>
    Private Shared Function LineExists(ByVal PI_Log As Boolean, ByVal PI_Cond As String) As String
        Return "EXISTS (SELECT * FROM " & If(PI_Log, "DR32_SIR_BD_LOG", "D32_SIR_BD") & " AS SB " &
               "WHERE SB.KAISYA_CD = SH.KAISYA_CD AND SB.DATA_NO = SH.DATA_NO" &
               If(PI_Log, " AND SB.MNT_YMD = SH.MNT_YMD", "") & " AND " & PI_Cond & ") "
    End Function
#End Region

#Region "検索と選択"
    Private Sub SearchData(Optional ByVal PI_RefreshOnly As Boolean = False)

        Dim sErrMsg As String = ""
        Dim FocusedCtl As Control = Nothing
        Dim bSuccess As Boolean = False

        Try
            Me.Cursor = Cursors.WaitCursor
            spd1_Main.DataSource = Nothing
            spd1_Main.RowCount = 0

            ' A refresh reads the last search again, whatever the screen shows now.
            If Not PI_RefreshOnly OrElse m_sSql = "" Then
                If ErrCheck_Joken(FocusedCtl, sErrMsg) <> 0 Then Exit Try
                If MakeSqlRead(m_sSql, m_Prms, sErrMsg) <> 0 Then Exit Try
            End If

            lblSrsrchTop.Text = If(FK01.gunyDEN_SEARCH_TOP = 0, "", "上位" & FK01.gunyDEN_SEARCH_TOP.ToString("#,##0") & "件まで表示")

            Dim ds As New DataSet
            If FK01.gcnnMain.ExecuteAdapter(m_sSql, ds, "", m_Prms.ToArray()) < 0 Then
                sErrMsg = "仕入データ、仕入履歴データの読み込みに失敗しました。" & vbCrLf & FK01.gcnnMain.ErrMsg
                Exit Try
            End If
            If m_ds IsNot Nothing Then m_ds.Dispose()
            m_ds = ds
            spd1_Main.DataSource = m_ds

            If spd1_Main.RowCount > 0 Then
                If m_InitialCond.CanMultiSelect Then
                    SelectRowsAllOrNone(True)
                Else
                    spd1_Main.SetActiveCell(0, 0)
                End If
            End If
            btnSelect.Enabled = spd1_Main.RowCount > 0
            bSuccess = True

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            sErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Me.Cursor = Cursors.Default
            If Not bSuccess Then
                spd1_Main.RowCount = 0
                m_ds = Nothing
                m_sSql = ""
                btnSelect.Enabled = False
            End If
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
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

    ''' <summary>The picked rows (the selected ones, or the active row) go to FK03Sir.m_SansyoInfo and the form closes.</summary>
    Private Sub SelectData()

        Dim sErrMsg As String = ""
        Dim colData As FK03Sir.gtypFK03Sir = Nothing

        Try
            FK03Sir.m_SansyoInfo.SelLst.Clear()
            If m_ds Is Nothing OrElse m_ds.Tables.Count = 0 OrElse m_ds.Tables(0).Rows.Count = 0 Then Exit Sub

            If m_InitialCond.CanMultiSelect Then
                For Each sr As FarPoint.Win.Spread.Model.CellRange In spd1_Main.GetSelections()
                    For R As Integer = sr.Row To sr.Row + sr.RowCount - 1
                        FK03Sir.SetToStruct(m_ds.Tables(0).Rows(R), colData)
                        FK03Sir.m_SansyoInfo.SelLst.Add(colData)
                    Next
                Next
            ElseIf spd1_Main.ActiveRowIndex >= 0 Then
                FK03Sir.SetToStruct(m_ds.Tables(0).Rows(spd1_Main.ActiveRowIndex), colData)
                FK03Sir.m_SansyoInfo.SelLst.Add(colData)
            End If

            If FK03Sir.m_SansyoInfo.SelLst.Count > 0 Then
                FK03Sir.m_SansyoInfo.IsSelected = True
                Me.Close()
            End If

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            sErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, C_GAMEN_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

    End Sub
#End Region

#Region "列幅"
    Private Sub RestoreColWidth()
        Dim sValue As String = ""
        For Each col As colIdx In [Enum].GetValues(GetType(colIdx))
            If Com05_IniGet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "ColWidth_" & col.ToString(), sValue) = 0 AndAlso IsNumeric(sValue) AndAlso CInt(sValue) >= 5 Then
                spd1_Main.Columns(col).Width = CInt(sValue)
            End If
        Next
    End Sub

    Private Sub SaveColWidth()
        For Each col As colIdx In [Enum].GetValues(GetType(colIdx))
            Com05_IniSet(FK01.gstrMyPgIniFullPath, m_sIniSectionNm, "ColWidth_" & col.ToString(), CStr(CInt(spd1_Main.Columns(col).Width)))
        Next
    End Sub
#End Region

End Class

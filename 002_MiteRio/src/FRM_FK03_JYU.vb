Imports System.Data.SqlClient

''' <summary>
''' 受注参照: searches the order slips (D06_JYU_HD, and the deleted ones kept in DR06_JYU_HD_LOG
''' when asked) and hands the picked ones back to FK03Jyu.ShowSansyo through
''' FK03Jyu.m_SansyoInfo. The conditions, keys and grid that all the slip lookups share are
''' FK03Sansyo's and FRM_COM_FK03's; this form adds 受注No, 出荷状況 and the order's columns.
''' </summary>
Partial Public Class FRM_FK03_JYU

    Private Const C_GAMEN_NAME As String = "受注参照"

    ''' <summary>The order headers that FK03Jyu.SetToStruct reads, and their lines.</summary>
    Private Shared ReadOnly C_SQL As New FK03Sansyo.HeaderSql With {
        .HdTbl = "D06_JYU_HD", .BdTbl = "D07_JYU_BD", .HdAlias = "JH", .BdAlias = "JB", .KeyCol = "JDATA_NO", .NoCol = "JYU_NO",
        .Partner = "TOKSK", .PartnerMst = "M32_TOKSK",
        .Cols = "KAISYA_CD, JDATA_NO, JYU_NO, SETL_YMD, DEN_YMD, NOUKI_YMD, TIKU_CD, TOKSK_TNO, TOKSK_CD, TOKSK_NM1, TOKSK_NM2, " &
            "GOTANTOU, GENKAKE_FL, TAX_PROC_FL, TAN_CD, BUKA_CD, JIGYOU_CD, KENMEI, NOUNYU_CD, NOUNYU_NM1, NOUNYU_NM2, POST_NO, ADR1, ADR2, " &
            "TELNO, FAXNO, TEKI_CD, TEKI_NM1, TEKI_NM2, MEMO, CHECK_FL, DEN_FL, TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER"}

    Private m_InitialCond As FK03Jyu.gtypFK03JyuInitialCond

    Public Sub New(ByVal PI_InitialCond As FK03Jyu.gtypFK03JyuInitialCond)
        MyBase.New(C_GAMEN_NAME, C_SQL, "受注", "受注日", "受注No", "得意先")
        Call InitializeComponent()
        m_InitialCond = PI_InitialCond
        m_Sansyo.Start(Me, m_InitialCond.CanMultiSelect, m_InitialCond.Default_LogData <> FK03Jyu.genmFK03JyuInitialCond_LogData.OutOfUse,
                       m_InitialCond.Default_LogData = FK03Jyu.genmFK03JyuInitialCond_LogData.Include)
    End Sub

    Protected Overrides Sub InitJoken()
        txtJyuNo.Text = ""
        Select Case m_InitialCond.Default_SyukkaFl
            Case FK03Jyu.genmFK03InitialCond_SyukkaFl.Mi : radSyukkaFl_Mi.Checked = True
            Case FK03Jyu.genmFK03InitialCond_SyukkaFl.All : radSyukkaFl_All.Checked = True
            Case Else : radSyukkaFl_Any.Checked = True
        End Select
    End Sub

    Protected Overrides Function ErrCheck_Joken(ByRef PO_FocusCtl As Control, ByRef PO_ErrMsg As String) As Integer
        txtJyuNo.Text = txtJyuNo.Text.Trim()
        Return 0
    End Function

    ''' <summary>受注No, and 出荷状況: an order is not fully shipped while one of its lines is not (SYUKKA_FL below 完了).</summary>
    Protected Overrides Function Joken(ByVal PI_Log As Boolean, ByVal PI_Prms As List(Of SqlParameter)) As String
        Dim s As String = ""
        If FK03Sansyo.AddPrm(PI_Prms, "@JYU_NO", txtJyuNo.Text) Then s &= " AND LTRIM(RTRIM(JH.JYU_NO)) = @JYU_NO "
        Dim sMi As String = C_SQL.LineExists(PI_Log, "JB.SYUKKA_FL <> " & CInt(FKDef.genmSyukkaFl.All))
        If radSyukkaFl_Mi.Checked Then s &= " AND " & sMi
        If radSyukkaFl_All.Checked Then s &= " AND NOT " & sMi
        Return s
    End Function

    ''' <summary>The picked rows (the selected ones, or the active row) go to FK03Jyu.m_SansyoInfo and the form closes.</summary>
    Protected Overrides Sub SelectData()
        If m_Sansyo.PickRows(FK03Jyu.m_SansyoInfo.SelLst, AddressOf FK03Jyu.SetToStruct) Then
            FK03Jyu.m_SansyoInfo.IsSelected = True
            Me.Close()
        End If
    End Sub

    Protected Overrides ReadOnly Property LetFormClose As Boolean
        Get
            Return FK03Jyu.m_SansyoInfo.LetFormClose
        End Get
    End Property

End Class

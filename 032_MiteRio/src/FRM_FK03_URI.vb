Imports System.Data.SqlClient

''' <summary>
''' 売上伝票検索: searches the sales slips (D11_URI_HD, and the deleted ones kept in DR11_URI_HD_LOG
''' when asked) and hands the picked ones back to FK03Uri.ShowSansyo through FK03Uri.m_SansyoInfo.
''' The conditions, keys and grid that all the slip lookups share are FK03Sansyo's and FRM_COM_FK03's; this form adds
''' 計上状況 and the sales slip's columns.
''' </summary>
Partial Public Class FRM_FK03_URI

    Private Const C_GAMEN_NAME As String = "売上伝票検索"

    ''' <summary>The sales slip headers that FK03Uri.SetToStruct reads, and their lines.</summary>
    Private Shared ReadOnly C_SQL As New FK03Sansyo.HeaderSql With {
        .HdTbl = "D11_URI_HD", .BdTbl = "D12_URI_BD", .HdAlias = "UH", .BdAlias = "UB", .KeyCol = "DATA_NO", .NoCol = "DEN_NO",
        .Partner = "TOKSK", .PartnerMst = "M32_TOKSK",
        .Cols = "KAISYA_CD, DATA_NO, SETL_YMD, MON_SIMYMD, DEN_YMD, HAIT_YMD, TIKU_CD, DEN_NO, SEQSK_CD, TOKSK_CD, TOKSK_NM1, TOKSK_NM2, " &
            "UNSOU_CD, SOUFU_CD, KOSUU, MAISUU, GOTANTOU, GENKAKE_FL, TAX_PROC_FL, JDATA_NO, JYU_NO, TOKSK_TNO, TAN_CD, BUKA_CD, JIGYOU_CD, " &
            "PROJ_CD, KENMEI, NOUNYU_CD, NOUNYU_NM1, NOUNYU_NM2, POST_NO, ADR1, ADR2, ADR3, ADR4, TELNO, FAXNO, NOUNYU_GOTANTOU, BUSYO_CD, " &
            "BUSYO_NM, SIME_YMD, KEIJO_FL, TEKI_CD, TEKI_NM1, TEKI_NM2, TUKA_CD, RATE, SHIP_VIA, VESSEL_NAME_TITLE, VESSEL_NAME, MEMO, CHECK_FL, " &
            "DEN_FL, OKURI_FL, RABEL_FL, PACKLIST_FL, INVOICE_FL, TENSO_FL, SEIQ_FL, TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER"}

    Private m_InitialCond As FK03Uri.gtypFK03UriInitialCond

    Public Sub New(ByVal PI_InitialCond As FK03Uri.gtypFK03UriInitialCond)
        MyBase.New(C_GAMEN_NAME, C_SQL, "売上", "伝票日付", "伝票No", "得意先")
        Call InitializeComponent()
        m_InitialCond = PI_InitialCond
        m_Sansyo.Start(Me, m_InitialCond.CanMultiSelect, m_InitialCond.Default_LogData <> FK03Uri.genmFK03UriInitialCond_LogData.OutOfUse,
                       m_InitialCond.Default_LogData = FK03Uri.genmFK03UriInitialCond_LogData.Include)
    End Sub

    Protected Overrides Sub InitJoken()
        Select Case m_InitialCond.Default_KeijoFl
            Case FK03Uri.genmFK03InitialCond_KeijoFl.Mi : radKeijoFl_Mi.Checked = True
            Case FK03Uri.genmFK03InitialCond_KeijoFl.Sumi : radKeijoFl_Sumi.Checked = True
            Case Else : radKeijoFl_Any.Checked = True
        End Select
    End Sub

    Protected Overrides Function ErrCheck_Joken(ByRef PO_FocusCtl As Control, ByRef PO_ErrMsg As String) As Integer
        Return m_Sansyo.ErrCheck_DenNo(PO_FocusCtl, PO_ErrMsg)
    End Function

    ''' <summary>計上状況 of the slip.</summary>
    Protected Overrides Function Joken(ByVal PI_Log As Boolean, ByVal PI_Prms As List(Of SqlParameter)) As String
        If radKeijoFl_Mi.Checked Then Return " AND UH.KEIJO_FL = " & CInt(FKDef.genmKeijoFl.Mi) & " "
        If radKeijoFl_Sumi.Checked Then Return " AND UH.KEIJO_FL = " & CInt(FKDef.genmKeijoFl.Sumi) & " "
        Return ""
    End Function

    ''' <summary>The picked rows (the selected ones, or the active row) go to FK03Uri.m_SansyoInfo and the form closes.</summary>
    Protected Overrides Sub SelectData()
        If m_Sansyo.PickRows(FK03Uri.m_SansyoInfo.SelLst, AddressOf FK03Uri.SetToStruct) Then
            FK03Uri.m_SansyoInfo.IsSelected = True
            Me.Close()
        End If
    End Sub

    Protected Overrides ReadOnly Property LetFormClose As Boolean
        Get
            Return FK03Uri.m_SansyoInfo.LetFormClose
        End Get
    End Property

End Class

Imports System.Data.SqlClient

''' <summary>
''' 仕入伝票参照: searches the purchase slips (D31_SIR_HD, and the deleted ones kept in DR31_SIR_HD_LOG
''' when asked) and hands the picked ones back to FK03Sir.ShowSansyo through FK03Sir.m_SansyoInfo.
''' The conditions, keys and grid that all the slip lookups share are FK03Sansyo's and FRM_COM_FK03's; this form adds
''' 計上状況, 伝票種類, 配賦済除外 and the purchase slip's columns.
''' </summary>
Partial Public Class FRM_FK03_SIR

    Private Const C_GAMEN_NAME As String = "仕入伝票参照"

    ''' <summary>The purchase slip headers that FK03Sir.SetToStruct reads, and their lines.</summary>
    Private Shared ReadOnly C_SQL As New FK03Sansyo.HeaderSql With {
        .HdTbl = "D31_SIR_HD", .BdTbl = "D32_SIR_BD", .HdAlias = "SH", .BdAlias = "SB", .KeyCol = "DATA_NO", .NoCol = "DEN_NO",
        .Partner = "SIRSK", .PartnerMst = "M42_SIRSK",
        .Cols = "KAISYA_CD, DATA_NO, SETL_YMD, MON_SIMYMD, DEN_YMD, HAIT_YMD, TIKU_CD, DEN_NO, SIHSK_CD, SIRSK_CD, SIRSK_NM1, SIRSK_NM2, " &
            "GOTANTOU, GENKAKE_FL, TAX_PROC_FL, JDATA_NO, JYU_NO, HDATA_NO, HTU_NO, TAN_CD, BUKA_CD, JIGYOU_CD, PROJ_CD, KENMEI, CHOKUSO_CD, " &
            "CHOKUSO_NM1, CHOKUSO_NM2, POST_NO, ADR1, ADR2, ADR3, ADR4, TELNO, FAXNO, SIME_YMD, KEIJO_FL, TEKI_CD, TEKI_NM1, TEKI_NM2, " &
            "SIR_DEN_TYPE_FL, SIR_DATA_NO, SIR_DEN_NO, HAIFU_SUMI_FL, MEMO, CHECK_FL, DEN_FL, TENSO_FL, SIH_FL, TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER"}

    Private m_InitialCond As FK03Sir.gtypFK03SirInitialCond

    Public Sub New(ByVal PI_InitialCond As FK03Sir.gtypFK03SirInitialCond)
        MyBase.New(C_GAMEN_NAME, C_SQL, "仕入", "伝票日付", "伝票No", "仕入先", PI_Joken1Height:=186)
        Call InitializeComponent()
        m_InitialCond = PI_InitialCond
        m_Sansyo.Start(Me, m_InitialCond.CanMultiSelect, m_InitialCond.Default_LogData <> FK03Sir.genmFK03SirInitialCond_LogData.OutOfUse,
                       m_InitialCond.Default_LogData = FK03Sir.genmFK03SirInitialCond_LogData.Include)
    End Sub

    ''' <summary>伝票種類 and 配賦済除外 are locked (Lock) or hidden (Hide) as the caller's bits say.</summary>
    Protected Overrides Function PrepareJoken(ByRef PO_ErrMsg As String) As Integer
        Dim nType As Integer = m_InitialCond.Default_SirDenType
        chkSirDenType_Normal.Enabled = (nType And FK03Sir.genmFK03SirDenTypeBit.Lock) = 0
        chkSirDenType_ImportCost.Enabled = chkSirDenType_Normal.Enabled
        Dim nHaifu As Integer = m_InitialCond.Default_HaifuZumiJogai
        chkHaifuZumiJogai.Enabled = (nHaifu And FK03Sir.genmFK03HaifuZumiJogaiBit.Lock) = 0
        chkHaifuZumiJogai.Visible = (nHaifu And FK03Sir.genmFK03HaifuZumiJogaiBit.Hide) = 0
        Return 0
    End Function

    ''' <summary>伝票種類 and 配賦済除外 are checked as the caller's bits say.</summary>
    Protected Overrides Sub InitJoken()
        chkSirDenType_Normal.Checked = (m_InitialCond.Default_SirDenType And FK03Sir.genmFK03SirDenTypeBit.Normal) <> 0
        chkSirDenType_ImportCost.Checked = (m_InitialCond.Default_SirDenType And FK03Sir.genmFK03SirDenTypeBit.ImportCost) <> 0
        chkHaifuZumiJogai.Checked = (m_InitialCond.Default_HaifuZumiJogai And FK03Sir.genmFK03HaifuZumiJogaiBit.Checked) <> 0
        Select Case m_InitialCond.Default_KeijoFl
            Case FK03Sir.genmFK03InitialCond_KeijoFl.Mi : radKeijoFl_Mi.Checked = True
            Case FK03Sir.genmFK03InitialCond_KeijoFl.Sumi : radKeijoFl_Sumi.Checked = True
            Case Else : radKeijoFl_Any.Checked = True
        End Select
    End Sub

    Protected Overrides Function ErrCheck_Joken(ByRef PO_FocusCtl As Control, ByRef PO_ErrMsg As String) As Integer
        If m_Sansyo.ErrCheck_DenNo(PO_FocusCtl, PO_ErrMsg) <> 0 Then Return -255
        If Not chkSirDenType_Normal.Checked AndAlso Not chkSirDenType_ImportCost.Checked Then
            PO_ErrMsg = "伝票種類を選択してください。"
            PO_FocusCtl = chkSirDenType_Normal
            Return -255
        End If
        Return 0
    End Function

    ''' <summary>伝票種類 (one of the two kinds, or both: no condition), 配賦済除外 when shown, 計上状況.</summary>
    Protected Overrides Function Joken(ByVal PI_Log As Boolean, ByVal PI_Prms As List(Of SqlParameter)) As String
        Dim s As String = ""
        If chkSirDenType_Normal.Checked <> chkSirDenType_ImportCost.Checked Then
            s &= " AND SH.SIR_DEN_TYPE_FL = " & CInt(If(chkSirDenType_Normal.Checked, FKDef.genmSirDenTypeFl.Normal, FKDef.genmSirDenTypeFl.ImportCost)) & " "
        End If
        If chkHaifuZumiJogai.Visible AndAlso chkHaifuZumiJogai.Checked Then s &= " AND SH.HAIFU_SUMI_FL = 0 "
        If radKeijoFl_Mi.Checked Then s &= " AND SH.KEIJO_FL = " & CInt(FKDef.genmKeijoFl.Mi) & " "
        If radKeijoFl_Sumi.Checked Then s &= " AND SH.KEIJO_FL = " & CInt(FKDef.genmKeijoFl.Sumi) & " "
        Return s
    End Function

    ''' <summary>The picked rows (the selected ones, or the active row) go to FK03Sir.m_SansyoInfo and the form closes.</summary>
    Protected Overrides Sub SelectData()
        If m_Sansyo.PickRows(FK03Sir.m_SansyoInfo.SelLst, AddressOf FK03Sir.SetToStruct) Then
            FK03Sir.m_SansyoInfo.IsSelected = True
            Me.Close()
        End If
    End Sub

    Protected Overrides ReadOnly Property LetFormClose As Boolean
        Get
            Return FK03Sir.m_SansyoInfo.LetFormClose
        End Get
    End Property

End Class

Imports System.Data.SqlClient

''' <summary>
''' 発注検索: searches the purchase orders (D21_HTU_HD, and the deleted ones kept in DR21_HTU_HD_LOG
''' when asked) and hands the picked ones back to FK03Htu.ShowSansyo through
''' FK03Htu.m_SansyoInfo. The conditions, keys and grid that all the slip lookups share are
''' FK03Sansyo's and FRM_COM_FK03's; this form adds 発注No, 入荷状況 and the purchase order's columns.
''' </summary>
Partial Public Class FRM_FK03_HTU

    Private Const C_GAMEN_NAME As String = "発注検索"

    ''' <summary>The purchase order headers that FK03Htu.SetToStruct reads, and their lines.</summary>
    Private Shared ReadOnly C_SQL As New FK03Sansyo.HeaderSql With {
        .HdTbl = "D21_HTU_HD", .BdTbl = "D22_HTU_BD", .HdAlias = "HH", .BdAlias = "HB", .KeyCol = "HDATA_NO", .NoCol = "HTU_NO",
        .Partner = "SIRSK", .PartnerMst = "M42_SIRSK",
        .Cols = "KAISYA_CD, HDATA_NO, HTU_NO, JDATA_NO, JYU_NO, SETL_YMD, DEN_YMD, NOUKI_YMD, TIKU_CD, SIRSK_CD, SIRSK_NM1, SIRSK_NM2, " &
            "GOTANTOU, GENKAKE_FL, TAX_PROC_FL, TAN_CD, BUKA_CD, JIGYOU_CD, KENMEI, CHOKUSO_CD, CHOKUSO_NM1, CHOKUSO_NM2, POST_NO, ADR1, ADR2, " &
            "TELNO, FAXNO, TEKI_CD, TEKI_NM1, TEKI_NM2, MEMO, DENHA_FL, TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER"}

    Private m_InitialCond As FK03Htu.gtypFK03HtuInitialCond

    Public Sub New(ByVal PI_InitialCond As FK03Htu.gtypFK03HtuInitialCond)
        MyBase.New(C_GAMEN_NAME, C_SQL, "発注", "発注日", "発注No", "仕入先")
        Call InitializeComponent()
        m_InitialCond = PI_InitialCond
        m_Sansyo.Start(Me, m_InitialCond.CanMultiSelect, m_InitialCond.Default_LogData <> FK03Htu.genmFK03HtuInitialCond_LogData.OutOfUse,
                       m_InitialCond.Default_LogData = FK03Htu.genmFK03HtuInitialCond_LogData.Include)
    End Sub

    Protected Overrides Sub InitJoken()
        txtHtuNo.Text = ""
        Select Case m_InitialCond.Default_NyuukaFl
            Case FK03Htu.genmFK03InitialCond_NyuukaFl.Mi : radNyuukaFl_Mi.Checked = True
            Case FK03Htu.genmFK03InitialCond_NyuukaFl.All : radNyuukaFl_All.Checked = True
            Case Else : radNyuukaFl_Any.Checked = True
        End Select
    End Sub

    Protected Overrides Function ErrCheck_Joken(ByRef PO_FocusCtl As Control, ByRef PO_ErrMsg As String) As Integer
        txtHtuNo.Text = txtHtuNo.Text.Trim()
        Return 0
    End Function

    ''' <summary>発注No, and 入荷状況: a purchase order is not fully received while one of its lines is not (NYUUKA_FL 1 is 入荷済).</summary>
    Protected Overrides Function Joken(ByVal PI_Log As Boolean, ByVal PI_Prms As List(Of SqlParameter)) As String
        Dim s As String = ""
        If FK03Sansyo.AddPrm(PI_Prms, "@HTU_NO", txtHtuNo.Text) Then s &= " AND LTRIM(RTRIM(HH.HTU_NO)) = @HTU_NO "
        Dim sMi As String = C_SQL.LineExists(PI_Log, "HB.NYUUKA_FL <> 1")
        If radNyuukaFl_Mi.Checked Then s &= " AND " & sMi
        If radNyuukaFl_All.Checked Then s &= " AND NOT " & sMi
        Return s
    End Function

    ''' <summary>The picked rows (the selected ones, or the active row) go to FK03Htu.m_SansyoInfo and the form closes.</summary>
    Protected Overrides Sub SelectData()
        If m_Sansyo.PickRows(FK03Htu.m_SansyoInfo.SelLst, AddressOf FK03Htu.SetToStruct) Then
            FK03Htu.m_SansyoInfo.IsSelected = True
            Me.Close()
        End If
    End Sub

    Protected Overrides ReadOnly Property LetFormClose As Boolean
        Get
            Return FK03Htu.m_SansyoInfo.LetFormClose
        End Get
    End Property

End Class

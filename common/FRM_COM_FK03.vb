Imports System.Data.SqlClient

''' <summary>
''' The base form of the slip lookup dialogs FRM_FK03_JYU, _HTU, _URI and _SIR, which search the
''' slip headers of FK03Sansyo.MakeSqlHeader: the shared controls (FK03Sansyo) built before the
''' dialog's own, the 件名・商品 line and the grid of the header query's columns after them, and the
''' search. The dialog adds its own conditions (InitJoken, ErrCheck_Joken, Joken) and hands the
''' picked slips to its module (SelectData, LetFormClose).
''' </summary>
Partial Public MustInherit Class FRM_COM_FK03
    Implements IFK03Sansyo

    ''' <summary>The slip headers searched, and their lines</summary>
    Private ReadOnly m_Sql As FK03Sansyo.HeaderSql
    ''' <summary>The titles of the slip date, the slip No and the customer or supplier (受注日, 受注No, 得意先)</summary>
    Private ReadOnly m_DateTitle As String, m_NoTitle As String, m_PartnerTitle As String

    ''' <summary>
    ''' Builds the shared controls: PI_GamenName is the title, PI_Sql the slip headers searched,
    ''' PI_DataName names the slips in the read error (受注 …), PI_DateTitle, PI_NoTitle and
    ''' PI_PartnerTitle title the slip date, No and partner; the conditions are PI_Joken1Height high.
    ''' The dialog's InitializeComponent then adds its own and ends with EndInitializeComponent.
    ''' </summary>
    Protected Sub New(ByVal PI_GamenName As String, ByVal PI_Sql As FK03Sansyo.HeaderSql, ByVal PI_DataName As String, ByVal PI_DateTitle As String,
                      ByVal PI_NoTitle As String, ByVal PI_PartnerTitle As String, Optional ByVal PI_Joken1Height As Integer = 162)
        m_Sql = PI_Sql
        m_DateTitle = PI_DateTitle
        m_NoTitle = PI_NoTitle
        m_PartnerTitle = PI_PartnerTitle
        Call InitializeComponent(PI_GamenName, PI_DataName, PI_Joken1Height)
    End Sub

    ''' <summary>The dialog's own condition lists: none, unless the dialog says otherwise.</summary>
    Protected Overridable Function PrepareJoken(ByRef PO_ErrMsg As String) As Integer Implements IFK03Sansyo.PrepareJoken
        Return 0
    End Function

    Protected MustOverride Sub InitJoken() Implements IFK03Sansyo.InitJoken

    Protected MustOverride Function ErrCheck_Joken(ByRef PO_FocusCtl As Control, ByRef PO_ErrMsg As String) As Integer Implements IFK03Sansyo.ErrCheck_Joken

    Private Function MakeSqlRead(ByRef PO_Sql As String, ByRef PO_Prms As List(Of SqlParameter), ByRef PO_ErrMsg As String) As Integer Implements IFK03Sansyo.MakeSqlRead
        Return m_Sansyo.MakeSqlHeader(m_Sql, AddressOf Joken, PO_Sql, PO_Prms, PO_ErrMsg)
    End Function

    ''' <summary>The dialog's own conditions of the search, on the current or the history table (PI_Log), adding their parameters.</summary>
    Protected MustOverride Function Joken(ByVal PI_Log As Boolean, ByVal PI_Prms As List(Of SqlParameter)) As String

    Protected MustOverride Sub SelectData() Implements IFK03Sansyo.SelectData

    Protected MustOverride ReadOnly Property LetFormClose As Boolean Implements IFK03Sansyo.LetFormClose

End Class

Imports System.Windows.Forms

Namespace Lookups

    ''' <summary>
    ''' A test class of one slip lookup driven from a calling screen: the test masters put in, its
    ''' slips taken out before and after (the tables as LookupRows.RemoveRows takes them), the lookup
    ''' opened through its module's ShowSansyo with the slips it hands back in m_Picked, and its kept
    ''' form ended after each test.
    ''' </summary>
    Public MustInherit Class LookupTestBase(Of T)
        Implements IDisposable

        Friend ReadOnly m_Caller As New LookupCaller()
        ''' <summary>The slips picked by the last Show</summary>
        Protected m_Picked As List(Of T)
        Private ReadOnly m_TblKeys As String()

        ''' <summary>A module's ShowSansyo with the test's conditions, called by the screen PI_Owner.</summary>
        Protected Delegate Function ShowSansyo(ByVal PI_Owner As Form, ByRef PO_SelLst As List(Of T)) As Integer

        Protected Sub New(ByVal ParamArray PI_TblKeys() As String)
            m_TblKeys = PI_TblKeys
            LookupRows.PutMasters()
            LookupRows.RemoveRows(PI_TblKeys)
        End Sub

        ''' <summary>The module's EndSansyo.</summary>
        Protected MustOverride Sub EndSansyo()

        Public Sub Dispose() Implements IDisposable.Dispose
            EndSansyo()
            m_Caller.Dispose()
            LookupRows.RemoveRows(m_TblKeys)
            LookupRows.RemoveMasters()
        End Sub

        ''' <summary>Opens the lookup by PI_Show and runs PI_Script on its dialog. Returns what ShowSansyo returns.</summary>
        Protected Function Show(ByVal PI_Show As ShowSansyo, ByVal PI_Script As Action(Of Form)) As Integer
            Dim lst As New List(Of T)
            Dim ret As Integer = m_Caller.Open(Function(owner) PI_Show(owner, lst), PI_Script)
            m_Picked = lst
            Return ret
        End Function

    End Class

End Namespace

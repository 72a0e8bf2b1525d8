Imports MiteRio.Tests.Framework

Namespace M42

    ''' <summary>The supplier registration screen FRM_M42_001; codes in column 2.</summary>
    Friend NotInheritable Class M42Screen
        Inherits MasterScreen(Of MiteRio.FRM_M42_001)

        ''' <summary>Opens the screen with the settings in PI_Ini (a file of the test).</summary>
        Public Sub New(ByVal PI_Ini As String)
            MyBase.New("M42", PI_Ini, 2, AddressOf ClearLists)
        End Sub

        ''' <summary>The lists MakeSentakuList fills without clearing belong to the one screen of a run.</summary>
        Private Shared Sub ClearLists()
            Dim main As Type = GetType(MiteRio.FRM_M42_001).Assembly.GetType("MiteRio.MDL_M42_Main")
            For Each nm As String In New String() {"m_listSirskSyubetu", "m_listTaxProcFl", "m_listTaxHsuFl", "m_listKngHsuFL", "m_listTkaSyurui", "m_listTesuuryoFl"}
                CType(main.GetField(nm, C_ANY).GetValue(Nothing), IList).Clear()
            Next
        End Sub

    End Class

End Namespace

Imports MiteRio.Tests.Framework

Namespace M32

    ''' <summary>The customer registration screen (CustomerEntryForm, ini section FRM_M32_001); codes in column 2.</summary>
    Friend NotInheritable Class M32Screen
        Inherits MasterScreen(Of MiteRio.CustomerEntryForm)

        ''' <summary>Opens the screen with the settings in PI_Ini (a file of the test).</summary>
        Public Sub New(ByVal PI_Ini As String)
            MyBase.New("M32", PI_Ini, 2)
        End Sub

    End Class

End Namespace

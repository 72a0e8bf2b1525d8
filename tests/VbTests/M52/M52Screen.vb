Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports MiteRio.Tests.Framework

Namespace M52

    ''' <summary>The product registration screen FRM_M52_001; codes in column 3.</summary>
    Friend NotInheritable Class M52Screen
        Inherits MasterScreen(Of MiteRio.FRM_M52_001)

        ''' <summary>Opens the screen with the settings in PI_Ini (a file of the test).</summary>
        Public Sub New(ByVal PI_Ini As String)
            MyBase.New("M52", PI_Ini, 3)
        End Sub

        ''' <summary>A key pressed on a control (its KeyDown handlers run as for a typed key).</summary>
        Public Sub KeyOn(ByVal PI_Ctl As Control, ByVal PI_Key As Keys)
            GetType(Control).GetMethod("OnKeyDown", C_ANY).Invoke(PI_Ctl, New Object() {New KeyEventArgs(PI_Key)})
            Pump()
        End Sub

        ''' <summary>The product codes listed in the grid, in order</summary>
        Public Function Codes() As List(Of String)
            Dim lst As New List(Of String)
            For r As Integer = 0 To Sheet.RowCount - 1
                If Cell(r, 3) <> "" Then lst.Add(Cell(r, 3))
            Next
            Return lst
        End Function

        ''' <summary>Clicks the check box of a grid cell as the user does (the grid toggles it and tells the screen).</summary>
        Public Sub ClickCheck(ByVal PI_Row As Integer, ByVal PI_Col As Integer)
            Dim spd As FpSpread = Ctl(Of FpSpread)("spdMaster")
            GetType(FpSpread).GetMethod("Toggle", C_ANY).Invoke(spd, New Object() {Sheet, PI_Row, PI_Col})
            Pump()
        End Sub

        ''' <summary>A detail field changed by the user</summary>
        Public Sub Type(ByVal PI_Name As String, ByVal PI_Text As String)
            Dim box As GrapeCity.Win.Editors.EditBase = Ctl(Of GrapeCity.Win.Editors.EditBase)(PI_Name)
            box.Text = PI_Text
            box.Modified = True
            Pump()
        End Sub

    End Class

End Namespace

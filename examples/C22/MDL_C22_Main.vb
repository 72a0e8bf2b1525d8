''' <summary>
''' Example of the cautions window of C22: a calling screen (in C22's place, with its PG_ID, so the
''' window keeps its position in FkHb_C22.ini) whose button opens FRM_C22_004 with the screen as its
''' owner. Close the window, move it, open it again: it comes back where it was closed.
''' </summary>
Module MDL_C22_Main

    <STAThread()>
    Sub Main()
        Application.EnableVisualStyles()
        Dim msg As String = ""
        FK01.gstrPgID = "C22"
        If FK01.FK01_Initialize(False, msg) <> 0 Then
            MessageBox.Show(msg)
            Exit Sub
        End If
        Application.Run(New FRM_C22Example())
    End Sub

    ''' <summary>The calling screen: one button that opens the cautions window.</summary>
    Private Class FRM_C22Example
        Inherits Form

        Private m_Cautions As FRM_C22_004

        Public Sub New()
            Me.Text = "C22 の例"
            Me.ClientSize = New Size(800, 500)
            Dim btn As New Button With {.Text = "注意事項", .Location = New Point(20, 20), .Size = New Size(120, 30)}
            AddHandler btn.Click, AddressOf ShowCautions
            Me.Controls.Add(btn)
        End Sub

        Private Sub ShowCautions(ByVal sender As Object, ByVal e As EventArgs)
            If m_Cautions IsNot Nothing AndAlso Not m_Cautions.IsDisposed Then
                m_Cautions.Activate()
                Exit Sub
            End If
            m_Cautions = New FRM_C22_004(Me)
            If m_Cautions.DialogResult <> DialogResult.Abort Then m_Cautions.Show()
        End Sub
    End Class

End Module

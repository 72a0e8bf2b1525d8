Imports System.Windows.Forms
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace DL02

    ''' <summary>FkHb_DL02 出荷指示書: the screen its Sub Main runs opens with its title and F12 closes it.</summary>
    Public Class DL02Tests

        <Fact>
        Public Sub TheScreenOpensTitledAndF12ClosesIt()
            StartSession()
            Using scr As New ReportScreen(Function() New FRM_DL02_001())
                Assert.Equal("出荷指示書", scr.Ctl(Of Label)("lblFrmTitle").Text)
                Assert.Equal("出荷指示書", scr.Form.Text)
                Assert.Equal("", scr.Form.btnF5.Text)
                scr.Press(Keys.F12)
                Assert.True(scr.Form.IsDisposed)
                Assert.Empty(scr.Messages)
            End Using
        End Sub

    End Class

End Namespace

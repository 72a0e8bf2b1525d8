Imports System.Windows.Forms
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace DL02

    ''' <summary>FkHb_DL02 出荷指示書: the screen its Sub Main runs opens with its title, is registered as running, and F12 closes it.</summary>
    Public Class DL02Tests

        <Fact>
        Public Sub TheScreenOpensTitledAndF12ClosesIt()
            StartSession()
            Dim restore As Action = KeepGlobals("gstrPgID")
            FK01.gstrPgID = "DL02"
            Try
                Using scr As New ReportScreen(Function() New FRM_DL02_001())
                    Assert.Equal("出荷指示書", scr.Ctl(Of Label)("lblFrmTitle").Text)
                    Assert.Equal("出荷指示書", scr.Form.Text)
                    Assert.Equal("", scr.Form.btnF5.Text)
                    ' The shown screen is registered, so the menu brings it to the front instead of starting it again.
                    Dim hwnd As IntPtr = IntPtr.Zero
                    Assert.Equal(15, FK01.FK01_FncCheckHyojiPG("DL02", hwnd, ""))
                    Assert.Equal(scr.Form.Handle, hwnd)
                    scr.Press(Keys.F12)
                    Assert.True(scr.Form.IsDisposed)
                    Assert.Empty(scr.Messages)
                End Using
            Finally
                restore()
                Exec("DELETE FROM C14_ACTIVE_PG WHERE PG_ID = 'DL02' AND TANID = @p0 AND KAISYA_CD = @KAISYA_CD", FK01.gstrTanmatu)
            End Try
        End Sub

    End Class

End Namespace

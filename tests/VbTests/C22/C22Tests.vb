Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports MiteRio.Tests.DataClasses
Imports Xunit

Namespace C22

    ''' <summary>
    ''' The cautions window of C22 (FRM_C22_004) opened as C22 (and the example) opens it, with its
    ''' calling screen as owner: it keeps its position in the program's ini across openings.
    ''' </summary>
    Public Class C22Tests

        <Fact>
        Public Sub TheCautionsWindowOpensOverItsOwnerAndComesBackWhereItWasClosed()
            ' The ini sits in the temp folder and is deleted before the window opens, so the
            ' positions read back below can only have been written by this first window's close.
            Dim ini As String = Path.Combine(Path.GetTempPath(), "C22Tests.ini")
            Dim restore As Action = KeepGlobals("gstrMyPgIniFullPath")
            FK01.gstrMyPgIniFullPath = ini
            File.Delete(ini)
            Try
                Using owner As New Form With {.Text = "C22", .ClientSize = New Size(800, 500)}
                    owner.Show()
                    Dim first As New FRM_C22_004(owner)
                    Assert.Same(owner, first.Owner)
                    Assert.Equal(FormBorderStyle.FixedSingle, first.FormBorderStyle)
                    first.Show()
                    ' DoEvents lets the shown window handle its pending messages before Location
                    ' is set, and the second call lets the close finish before the ini is read.
                    Application.DoEvents()
                    first.Location = New Point(150, 120)
                    first.Close()
                    Application.DoEvents()
                    Dim val As String = ""
                    ' Top and left are stored as text under keys ending in _M, so the 150, 120 set
                    ' above come back as "120" and "150".
                    Com05.Com05_IniGet(ini, "FRM_C22_004", "GamenTop_M", val)
                    Assert.Equal("120", val)
                    Com05.Com05_IniGet(ini, "FRM_C22_004", "GamenLeft_M", val)
                    Assert.Equal("150", val)

                    Using again As New FRM_C22_004(owner)
                        again.Show()
                        ' Ten passes of DoEvents with 20 ms sleeps, about 200 ms, give the second
                        ' window time to load and take its stored place before Location is
                        ' checked.
                        For ii As Integer = 1 To 10
                            Application.DoEvents()
                            Threading.Thread.Sleep(20)
                        Next
                        Assert.Equal(New Point(150, 120), again.Location)
                    End Using
                End Using
            Finally
                ' The action KeepGlobals returned is run in Finally with the ini deletion, so both
                ' happen even when an assertion fails.
                restore()
                File.Delete(ini)
            End Try
        End Sub

    End Class

End Namespace

Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

Namespace Framework

    ''' <summary>The base form FRM_COM01_001: function keys routed to SubFnSyori and their states.</summary>
    Public Class FormsBaseTests

        ''' <summary>
        ''' Checks that the base form routes function keys to its SubF…Syori overrides according to
        ''' the state of each button. KeyForm logs which override ran, Press raises a key through
        ''' OnKeyDown and then pumps pending messages, and SetState exposes SyoriBtnChg, so the test
        ''' can read the log along with each button's Enabled and BackColor.
        ''' </summary>
        Private Class KeyForm
            Inherits FRM_COM01_001

            Public ReadOnly Log As New List(Of String)

            Protected Overrides Sub SubF5Syori()
                Log.Add("F5")
            End Sub

            Protected Overrides Sub SubF9Syori()
                Log.Add("F9")
            End Sub

            Protected Overrides Sub SubF11Syori()
                Log.Add("F11")
            End Sub

            Public Sub Press(ByVal key As Keys)
                OnKeyDown(New KeyEventArgs(key))
                ' DoEvents lets anything queued by the key handling run before the log is read.
                Application.DoEvents()
            End Sub

            Public Sub SetState(ByVal idx As SyoriBtnIdxCom, ByVal state As SyoriBtnState)
                SyoriBtnChg(idx, state)
            End Sub
        End Class

        <Fact>
        Public Sub FunctionKeysRunTheirSyoriOnlyWhileUsableAndF12Closes()
            Using frm As New KeyForm()
                frm.Show()
                Application.DoEvents()

                frm.Press(Keys.F5)
                frm.btnF9.PerformClick()
                Assert.Equal(New String() {"F5", "F9"}, frm.Log.ToArray())

                frm.SetState(FRM_COM01_001.SyoriBtnIdxCom.F9, FRM_COM01_001.SyoriBtnState.OutOfUse)
                frm.SetState(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.InUse)
                ' Under these states neither key reaches its override, so the log stays at two
                ' entries.
                frm.Press(Keys.F9)
                frm.Press(Keys.F11)
                Assert.Equal(2, frm.Log.Count)
                Assert.False(frm.btnF9.Enabled)
                Assert.NotEqual(frm.btnF9.BackColor, frm.btnF11.BackColor)

                ' After CanUse, F11 runs and its colour matches the still OutOfUse F9, so those
                ' two states share a colour.
                frm.SetState(FRM_COM01_001.SyoriBtnIdxCom.F11, FRM_COM01_001.SyoriBtnState.CanUse)
                frm.Press(Keys.F11)
                Assert.Equal("F11", frm.Log(2))
                Assert.Equal(frm.btnF9.BackColor, frm.btnF11.BackColor)

                ' With a modifier the key is not a function key of the screen.
                frm.Press(Keys.F5 Or Keys.Shift)
                Assert.Equal(3, frm.Log.Count)

                ' F12 needs no override because the base form hides itself.
                frm.Press(Keys.F12)
                Assert.False(frm.Visible)
            End Using
        End Sub

    End Class

End Namespace

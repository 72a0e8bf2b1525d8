Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

Namespace Lookups

    ''' <summary>
    ''' A calling screen for the slip lookups: an owner form that opens a lookup through its module's
    ''' ShowSansyo as an entry program does, while the test drives the lookup dialog once it shows
    ''' (conditions typed, keys pressed, rows picked). Message boxes are answered with OK and told in
    ''' Messages. The lookups keep their places in a settings file of the test.
    ''' </summary>
    Friend NotInheritable Class LookupCaller
        Implements IDisposable

        Private Const C_ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

        Public ReadOnly Owner As Form
        Public ReadOnly Messages As New List(Of String)
        Public ReadOnly IniPath As String
        ''' <summary>The program's ini before the test, restored at its end</summary>
        Private ReadOnly m_IniPathBefore As String

        Private ReadOnly m_Timer As New Timer With {.Interval = 40}
        Private ReadOnly m_Seen As New HashSet(Of Form)
        Private m_Script As Action(Of Form)
        Private m_ScriptError As Exception

        Public Sub New()
            DataClasses.StartSession()
            IniPath = IO.Path.Combine(IO.Path.GetTempPath(), "FkHb_LookupTests.ini")
            m_IniPathBefore = FK01.gstrMyPgIniFullPath
            FK01.gstrMyPgIniFullPath = IniPath
            For Each f As Form In Application.OpenForms
                m_Seen.Add(f)
            Next
            Owner = New Form With {.Name = "FRM_TEST_CALLER", .Text = "caller"}
            Owner.Show()
            AddHandler m_Timer.Tick, AddressOf OnTick
            m_Timer.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Timer.Stop()
            Owner.Dispose()
            Application.DoEvents()
            FK01.gstrMyPgIniFullPath = m_IniPathBefore
        End Sub

        ''' <summary>
        ''' Opens a lookup by PI_Show (its ShowSansyo with this owner) and runs PI_Script on its
        ''' dialog once that shows. Returns what ShowSansyo returns.
        ''' </summary>
        Public Function Open(ByVal PI_Show As Func(Of Form, Integer), ByVal PI_Script As Action(Of Form)) As Integer
            m_Script = PI_Script
            m_ScriptError = Nothing
            Dim ret As Integer = PI_Show(Owner)
            m_Script = Nothing
            If m_ScriptError IsNot Nothing Then Throw New InvalidOperationException("the test's steps in the dialog failed", m_ScriptError)
            Return ret
        End Function

        Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If f Is Owner OrElse Not f.Visible OrElse m_Seen.Contains(f) Then Continue For
                If f.GetType().Name = "MessageBoxForm" Then
                    m_Seen.Add(f)
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", C_ANY).GetValue(f)))
                    f.DialogResult = DialogResult.OK
                    Exit Sub
                End If
                If m_Script IsNot Nothing Then
                    ' The kept lookup form is shown again by a later Open, so it is not remembered.
                    Dim script As Action(Of Form) = m_Script
                    m_Script = Nothing
                    f.BeginInvoke(New Action(Sub() RunScript(script, f)))
                    Exit Sub
                End If
            Next
        End Sub

        Private Sub RunScript(ByVal PI_Script As Action(Of Form), ByVal PI_Dlg As Form)
            Try
                Pump(PI_Dlg)
                PI_Script(PI_Dlg)
            Catch ex As Exception
                m_ScriptError = ex
                If PI_Dlg.Visible Then PI_Dlg.Close()
            End Try
        End Sub

        ''' <summary>Lets queued events run until the dialog is idle (its search done, enabled again).</summary>
        Public Shared Sub Pump(ByVal PI_Dlg As Form)
            Dim until As Date = Now.AddSeconds(30)
            Do
                Application.DoEvents()
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop While Now < until AndAlso Not PI_Dlg.IsDisposed AndAlso PI_Dlg.Visible AndAlso Not PI_Dlg.Enabled
        End Sub

        Public Shared Function Ctl(Of T As Control)(ByVal PI_Dlg As Form, ByVal PI_Name As String) As T
            Dim found() As Control = PI_Dlg.Controls.Find(PI_Name, True)
            If found.Length <> 1 Then Throw New InvalidOperationException("no control " & PI_Name)
            Return CType(found(0), T)
        End Function

        Public Shared Function Sheet(ByVal PI_Dlg As Form) As SheetView
            Return Ctl(Of FpSpread)(PI_Dlg, "spd1").Sheets(0)
        End Function

        ''' <summary>Presses a key on the dialog (its KeyDown, as the key reaches a form with KeyPreview), then waits for it.</summary>
        Public Shared Sub Press(ByVal PI_Dlg As Form, ByVal PI_Key As Keys)
            GetType(Control).GetMethod("OnKeyDown", C_ANY).Invoke(PI_Dlg, New Object() {New KeyEventArgs(PI_Key)})
            Pump(PI_Dlg)
        End Sub

        ''' <summary>The texts of one grid column, from the top.</summary>
        Public Shared Function Column(ByVal PI_Dlg As Form, ByVal PI_Col As Integer) As String()
            Dim sh As SheetView = Sheet(PI_Dlg)
            Return Enumerable.Range(0, sh.RowCount).Select(Function(r) sh.Cells(r, PI_Col).Text.Trim()).ToArray()
        End Function

        ''' <summary>Makes row PI_Row the active (picked) row.</summary>
        Public Shared Sub PickRow(ByVal PI_Dlg As Form, ByVal PI_Row As Integer)
            Sheet(PI_Dlg).SetActiveCell(PI_Row, 0)
        End Sub

    End Class

End Namespace

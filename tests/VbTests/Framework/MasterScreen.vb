Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

Namespace Framework

    ''' <summary>
    ''' A master registration screen (customers M32, suppliers M42, products M52: the list grid
    ''' spdMaster, the detail view and the workers bgWorkerHyoji/bgWorkerKousin) driven as its user
    ''' does: built after the FK01 session as Sub Main builds it, its controls found by name, its
    ''' function keys pressed, its handlers run, and the message boxes and dialogs it opens answered
    ''' (<see cref="Answer"/>).
    ''' </summary>
    Friend Class MasterScreen(Of TForm As {Form, New})
        Implements IDisposable

        Private Shared ReadOnly FormType As Type = GetType(TForm)
        Protected Const C_ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

        Public ReadOnly Form As TForm
        ''' <summary>Texts of the message boxes shown so far, in order</summary>
        Public ReadOnly Messages As New List(Of String)

        Private ReadOnly m_PgId As String
        Private ReadOnly m_CdCol As Integer
        Private ReadOnly m_Answers As New Queue(Of DialogResult)
        Private ReadOnly m_Dialogs As New List(Of KeyValuePair(Of Type, Action(Of Form)))
        Private ReadOnly m_Timer As New Timer With {.Interval = 40}
        Private ReadOnly m_Seen As New HashSet(Of Form)

        ''' <summary>
        ''' Opens the screen of program PI_PgId with the settings in PI_Ini (a file of the test);
        ''' the grid lists the codes in column PI_CdCol. PI_BeforeOpen runs just before the form is built.
        ''' </summary>
        Public Sub New(ByVal PI_PgId As String, ByVal PI_Ini As String, ByVal PI_CdCol As Integer, Optional ByVal PI_BeforeOpen As Action = Nothing)
            m_PgId = PI_PgId
            m_CdCol = PI_CdCol
            FK01.gstrPgID = PI_PgId
            FK01.gstrMyPgIniFullPath = PI_Ini
            If PI_BeforeOpen IsNot Nothing Then PI_BeforeOpen()
            For Each f As Form In Application.OpenForms
                m_Seen.Add(f)
            Next
            AddHandler m_Timer.Tick, AddressOf AnswerOpenForms
            m_Timer.Start()
            Form = New TForm()
            If Form.DialogResult = DialogResult.Abort Then
                Dispose()
                Throw New InvalidOperationException("the screen did not start: " & String.Join(" / ", Messages))
            End If
            Form.Show()
            Pump()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Timer.Stop()
            If Not Form.IsDisposed Then Form.Dispose()
            Pump()
        End Sub

        Private Shared Sub Assert(ByVal PI_Ok As Boolean, ByVal PI_Msg As String)
            If Not PI_Ok Then Throw New InvalidOperationException(PI_Msg)
        End Sub

#Region "controls, fields and handlers"
        Public Function Ctl(Of T As Control)(ByVal PI_Name As String) As T
            Dim found() As Control = Form.Controls.Find(PI_Name, True)
            Assert(found.Length = 1, "no control " & PI_Name)
            Return CType(found(0), T)
        End Function

        Public ReadOnly Property Sheet As SheetView
            Get
                Return Ctl(Of FpSpread)("spdMaster").ActiveSheet
            End Get
        End Property

        ''' <summary>A field of the screen (a WithEvents control through its property)</summary>
        Public Function Field(ByVal PI_Name As String) As Object
            Dim fld As FieldInfo = FormType.GetField(PI_Name, C_ANY)
            If fld IsNot Nothing Then Return fld.GetValue(Form)
            Return FormType.GetProperty(PI_Name, C_ANY).GetValue(Form, Nothing)
        End Function

        ''' <summary>Runs a method or handler of the screen, then lets the screen finish its work.</summary>
        Public Function Run(ByVal PI_Name As String, ByVal ParamArray PI_Args() As Object) As Object
            Dim ret As Object = FormType.GetMethod(PI_Name, C_ANY).Invoke(Form, PI_Args)
            Pump()
            Return ret
        End Function

        ''' <summary>Presses a function key button of the screen (F5～F12), or F1 (its search).</summary>
        Public Sub Press(ByVal PI_Key As Keys)
            If PI_Key = Keys.F1 Then
                Run("FRM_" & m_PgId & "_001_KeyDown", Form, New KeyEventArgs(Keys.F1))
            Else
                Dim btn As Button = Ctl(Of Button)("btn" & PI_Key.ToString())
                Assert(btn.Enabled, PI_Key.ToString() & " is not usable")
                btn.PerformClick()
            End If
            Pump()
        End Sub

        ''' <summary>Lets queued events run until the screen is idle (background work done, enabled again).</summary>
        Public Sub Pump()
            Dim until As Date = Now.AddSeconds(30)
            Do
                Application.DoEvents()
                Threading.Thread.Sleep(10)
                Application.DoEvents()
                If Form.IsDisposed Then Exit Do
                Dim busy As Boolean = CType(Field("bgWorkerHyoji"), System.ComponentModel.BackgroundWorker).IsBusy OrElse
                                      CType(Field("bgWorkerKousin"), System.ComponentModel.BackgroundWorker).IsBusy
                If Not busy AndAlso Form.Enabled Then Exit Do
            Loop While Now < until
        End Sub

        Public Function Cell(ByVal PI_Row As Integer, ByVal PI_Col As Integer) As String
            Return Sheet.Cells(PI_Row, PI_Col).Text
        End Function

        ''' <summary>The grid row of a code (-1 when not listed)</summary>
        Public Function RowOf(ByVal PI_Cd As String) As Integer
            For r As Integer = 0 To Sheet.RowCount - 1
                If Cell(r, m_CdCol) = PI_Cd Then Return r
            Next
            Return -1
        End Function

        ''' <summary>Presses Space on the delete tick (column 1) of a row, as the user does.</summary>
        Public Sub TickDelete(ByVal PI_Row As Integer)
            Sheet.SetActiveCell(PI_Row, 1)
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(
                Ctl(Of FarPoint.Win.Spread.FpSpread)("spdMaster"), New Object() {New KeyEventArgs(Keys.Space)})
        End Sub

        ''' <summary>Opens the editor on a cell as entering the cell does, and gives it back.</summary>
        Public Function OpenEditor(ByVal PI_Row As Integer, ByVal PI_Col As Integer) As Control
            Run("ShowEditor", PI_Row, PI_Col)
            Dim editor As Control = CType(Field("m_curEditor"), Control)
            Assert(editor IsNot Nothing, "no editor on " & PI_Row & "," & PI_Col)
            Return editor
        End Function

        ''' <summary>Types into a grid cell as its editor does (a combo takes the item of that text) and leaves it.</summary>
        Public Sub EditCell(ByVal PI_Row As Integer, ByVal PI_Col As Integer, ByVal PI_Text As String)
            Dim editor As Control = OpenEditor(PI_Row, PI_Col)
            If TypeOf editor Is GrapeCity.Win.Editors.GcComboBox Then
                FK04_GetComboSelectIndex(editor, PI_Text, True, -1, 1)
            ElseIf TypeOf editor Is GrapeCity.Win.Editors.GcNumber Then
                CType(editor, GrapeCity.Win.Editors.GcNumber).Value = CDec(PI_Text)
            Else
                editor.Text = PI_Text
            End If
            Run("HideEditor", True)
        End Sub

        ''' <summary>The detail view loads the code typed into txtCd when the box is left.</summary>
        Public Sub LoadDetail(ByVal PI_Cd As String)
            Dim cd As Ctl_GcCdBox = Ctl(Of Ctl_GcCdBox)("txtCd")
            cd.Text = PI_Cd
            Run("txtCd_Validated", cd, EventArgs.Empty)
        End Sub
#End Region

#Region "message boxes and dialogs"
        ''' <summary>The next message boxes are answered with these buttons (OK/Yes when none is left).</summary>
        Public Sub Answer(ByVal ParamArray PI_Answers() As DialogResult)
            For Each a As DialogResult In PI_Answers
                m_Answers.Enqueue(a)
            Next
        End Sub

        ''' <summary>
        ''' The next dialog of type T is handed to PI_Handler once it shows (which closes it). The
        ''' handler runs in the dialog's own message loop, so the boxes and dialogs it opens are
        ''' answered too.
        ''' </summary>
        Public Sub OnDialog(Of T As Form)(ByVal PI_Handler As Action(Of T))
            m_Dialogs.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f As Form) PI_Handler(CType(f, T))))
        End Sub

        ''' <summary>Finds a control of an open dialog by name</summary>
        Public Shared Function DlgCtl(Of T As Control)(ByVal PI_Dlg As Form, ByVal PI_Name As String) As T
            Return CType(PI_Dlg.Controls.Find(PI_Name, True)(0), T)
        End Function

        Private Sub AnswerOpenForms(ByVal sender As Object, ByVal e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If f Is Form OrElse Not f.Visible OrElse m_Seen.Contains(f) Then Continue For
                m_Seen.Add(f)
                If f.GetType().Name = "MessageBoxForm" Then
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", C_ANY).GetValue(f)))
                    Dim buttons As MessageBoxButtons = CType(f.GetType().GetField("msgbox_buttons", C_ANY).GetValue(f), MessageBoxButtons)
                    f.DialogResult = If(m_Answers.Count > 0, m_Answers.Dequeue(),
                                        If(buttons = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK))
                    Exit Sub
                End If
                For ii As Integer = 0 To m_Dialogs.Count - 1
                    If m_Dialogs(ii).Key.IsInstanceOfType(f) Then
                        Dim handler As Action(Of Form) = m_Dialogs(ii).Value
                        m_Dialogs.RemoveAt(ii)
                        f.BeginInvoke(handler, f)
                        Exit Sub
                    End If
                Next
                ' A window the test did not expect is closed, and told in Messages.
                Messages.Add("(" & f.Text & ")")
                f.DialogResult = DialogResult.Cancel
                f.Close()
                Exit Sub
            Next
        End Sub
#End Region

    End Class

End Namespace

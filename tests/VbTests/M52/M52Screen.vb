Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

Namespace M52

    ''' <summary>
    ''' The product registration screen FRM_M52_001 driven as its user does: built after the FK01
    ''' session as Sub Main builds it, its controls found by name, its function keys pressed, its
    ''' handlers run, and the message boxes and dialogs it opens answered (<see cref="Answer"/>).
    ''' Same way of driving as M42Screen, for this screen's type.
    ''' </summary>
    Friend NotInheritable Class M52Screen
        Implements IDisposable

        Private Shared ReadOnly FormType As Type = GetType(MiteRio.FRM_M52_001)
        Private Const C_ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

        Public ReadOnly Form As MiteRio.FRM_M52_001
        ''' <summary>Texts of the message boxes shown so far, in order</summary>
        Public ReadOnly Messages As New List(Of String)

        Private ReadOnly m_Answers As New Queue(Of DialogResult)
        Private ReadOnly m_Dialogs As New List(Of KeyValuePair(Of Type, Action(Of Form)))
        Private ReadOnly m_Timer As New Timer With {.Interval = 40}
        Private ReadOnly m_Seen As New HashSet(Of Form)

        ''' <summary>Opens the screen with the settings in PI_Ini (a file of the test).</summary>
        Public Sub New(ByVal PI_Ini As String)
            FK01.gstrPgID = "M52"
            FK01.gstrMyPgIniFullPath = PI_Ini
            For Each f As Form In Application.OpenForms
                m_Seen.Add(f)
            Next
            AddHandler m_Timer.Tick, AddressOf AnswerOpenForms
            m_Timer.Start()
            Form = New MiteRio.FRM_M52_001()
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

        ''' <summary>A field of the screen (a WithEvents control is a property)</summary>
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
                Run("FRM_M52_001_KeyDown", Form, New KeyEventArgs(Keys.F1))
            Else
                Dim btn As Button = Ctl(Of Button)("btn" & PI_Key.ToString())
                Assert(btn.Enabled, PI_Key.ToString() & " is not usable")
                btn.PerformClick()
            End If
            Pump()
        End Sub

        ''' <summary>A key pressed on a control (its KeyDown handlers run as for a typed key).</summary>
        Public Sub KeyOn(ByVal PI_Ctl As Control, ByVal PI_Key As Keys)
            GetType(Control).GetMethod("OnKeyDown", C_ANY).Invoke(PI_Ctl, New Object() {New KeyEventArgs(PI_Key)})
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

        ''' <summary>The grid row of a product code (column 3), or -1</summary>
        Public Function RowOf(ByVal PI_Cd As String) As Integer
            For r As Integer = 0 To Sheet.RowCount - 1
                If Cell(r, 3) = PI_Cd Then Return r
            Next
            Return -1
        End Function

        ''' <summary>The product codes listed in the grid, in order</summary>
        Public Function Codes() As List(Of String)
            Dim lst As New List(Of String)
            For r As Integer = 0 To Sheet.RowCount - 1
                If Cell(r, 3) <> "" Then lst.Add(Cell(r, 3))
            Next
            Return lst
        End Function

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

        ''' <summary>Clicks the check box of a grid cell as the user does (the grid toggles it and tells the screen).</summary>
        Public Sub ClickCheck(ByVal PI_Row As Integer, ByVal PI_Col As Integer)
            Dim spd As FpSpread = Ctl(Of FpSpread)("spdMaster")
            GetType(FpSpread).GetMethod("Toggle", C_ANY).Invoke(spd, New Object() {Sheet, PI_Row, PI_Col})
            Pump()
        End Sub

        ''' <summary>The detail view loads the code typed into txtCd when the box is left.</summary>
        Public Sub LoadDetail(ByVal PI_Cd As String)
            Dim cd As Ctl_GcCdBox = Ctl(Of Ctl_GcCdBox)("txtCd")
            cd.Text = PI_Cd
            Run("txtCd_Validated", cd, EventArgs.Empty)
        End Sub

        ''' <summary>A detail field changed by the user</summary>
        Public Sub Type(ByVal PI_Name As String, ByVal PI_Text As String)
            Dim box As GrapeCity.Win.Editors.EditBase = Ctl(Of GrapeCity.Win.Editors.EditBase)(PI_Name)
            box.Text = PI_Text
            box.Modified = True
            Pump()
        End Sub

#Region "message boxes and dialogs"
        ''' <summary>The next message boxes are answered with these buttons (OK/Yes when none is left).</summary>
        Public Sub Answer(ByVal ParamArray PI_Answers() As DialogResult)
            For Each a As DialogResult In PI_Answers
                m_Answers.Enqueue(a)
            Next
        End Sub

        ''' <summary>
        ''' The next dialog of type T is handed to PI_Handler once it shows (which closes it). The handler
        ''' runs from the dialog's message loop, so the message boxes it causes are answered too.
        ''' </summary>
        Public Sub OnDialog(Of T As Form)(ByVal PI_Handler As Action(Of T))
            m_Dialogs.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f As Form) PI_Handler(CType(f, T))))
        End Sub

        Public Shared Function DlgCtl(Of T As Control)(ByVal PI_Dlg As Form, ByVal PI_Name As String) As T
            Return CType(PI_Dlg.Controls.Find(PI_Name, True)(0), T)
        End Function

        Private Sub AnswerOpenForms(ByVal sender As Object, ByVal e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If f Is Form OrElse Not f.Visible OrElse m_Seen.Contains(f) Then Continue For
                If f.GetType().Name = "MessageBoxForm" Then
                    m_Seen.Add(f)
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", C_ANY).GetValue(f)))
                    Dim buttons As MessageBoxButtons = CType(f.GetType().GetField("msgbox_buttons", C_ANY).GetValue(f), MessageBoxButtons)
                    Dim ans As DialogResult
                    If m_Answers.Count > 0 Then
                        ans = m_Answers.Dequeue()
                    Else
                        ans = If(buttons = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK)
                    End If
                    f.DialogResult = ans
                    Exit For
                End If
                m_Seen.Add(f)
                For ii As Integer = 0 To m_Dialogs.Count - 1
                    If Not m_Dialogs(ii).Key.IsInstanceOfType(f) Then Continue For
                    Dim handler As Action(Of Form) = m_Dialogs(ii).Value
                    Dim dlg As Form = f
                    m_Dialogs.RemoveAt(ii)
                    f.BeginInvoke(New MethodInvoker(Sub() handler(dlg)))
                    Exit Sub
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

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports AdvanceSoftware.VBReport8
Imports FarPoint.Win.Spread

Namespace LZ21

    ''' <summary>
    ''' A list screen (a FRM_COM01_001 with its conditions and the grid spdMain) driven as its user
    ''' does: built after the FK01 session as its Sub Main builds it, its keys pressed, its message
    ''' boxes answered (OK/Yes) and written down, the dialogs it opens handed to the test. The
    ''' progress window is left alone unless a test asks for it. Used by the LZ21 and LZ31 tests.
    ''' </summary>
    Friend NotInheritable Class ReportScreen
        Implements IDisposable

        Private Const C_ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

        Public ReadOnly Form As FRM_COM01_001
        ''' <summary>Texts of the message boxes shown so far, in order</summary>
        Public ReadOnly Messages As New List(Of String)
        ''' <summary>Kind of each message box (Information, Warning, ...), in the same order</summary>
        Public ReadOnly Kinds As New List(Of String)

        Private ReadOnly m_Dialogs As New List(Of Func(Of Form, Boolean))
        Private ReadOnly m_Timer As New Timer With {.Interval = 40}
        Private ReadOnly m_Seen As New HashSet(Of Form)

        Public Sub New(ByVal PI_NewForm As Func(Of FRM_COM01_001))
            For Each f As Form In Application.OpenForms
                m_Seen.Add(f)
            Next
            AddHandler m_Timer.Tick, AddressOf AnswerOpenForms
            m_Timer.Start()
            Form = PI_NewForm()
            If Form.DialogResult = DialogResult.Abort Then
                Dispose()
                Throw New InvalidOperationException("the screen did not start: " & String.Join(" / ", Messages))
            End If
            Form.Show()
            Pump()
        End Sub

        ''' <summary>
        ''' The screen as its Sub Main opens it with start arguments: the conditions m_Joken of module
        ''' PI_JokenModule initialised, then taken by PI_MainModule.SetJokenFromParam from the arguments
        ''' after company and user (modules of the program that holds PI_Of).
        ''' </summary>
        Public Shared Function OpenWithParam(ByVal PI_Of As Type, ByVal PI_JokenModule As String, ByVal PI_MainModule As String,
                                             ByVal PI_NewForm As Func(Of FRM_COM01_001), ByVal PI_AddParam() As String) As ReportScreen
            Dim fld As FieldInfo = PI_Of.Assembly.GetType("MiteRio." & PI_JokenModule).GetField("m_Joken")
            ' Held as ValueType so that the structure is changed in its box and not in a copy
            Dim joken As ValueType = CType(fld.GetValue(Nothing), ValueType)
            fld.FieldType.GetMethod("Initialize").Invoke(joken, Nothing)
            fld.SetValue(Nothing, joken)
            Dim main As Type = PI_Of.Assembly.GetType("MiteRio." & PI_MainModule)
            main.GetField("m_StartWithJoken").SetValue(Nothing, main.GetMethod("SetJokenFromParam").Invoke(Nothing, New Object() {PI_AddParam}))
            Return New ReportScreen(PI_NewForm)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Form Is Nothing AndAlso Not Form.IsDisposed Then Form.Dispose()
            Pump()
            m_Timer.Stop()
        End Sub

        Public Function Ctl(Of T As Control)(ByVal PI_Name As String) As T
            Return CType(Form.Controls.Find(PI_Name, True).Single(), T)
        End Function

        Public Shared Function DlgCtl(Of T As Control)(ByVal PI_Dlg As Form, ByVal PI_Name As String) As T
            Return CType(PI_Dlg.Controls.Find(PI_Name, True).Single(), T)
        End Function

        ''' <summary>The grid sheet on show</summary>
        Public ReadOnly Property Sheet As SheetView
            Get
                Return Ctl(Of FpSpread)("spdMain").ActiveSheet
            End Get
        End Property

        ''' <summary>The values of one grid row from column 0 (texts as shown for text cells)</summary>
        Public Function Row(ByVal PI_Row As Integer) As Object()
            Dim vals As New List(Of Object)
            For c As Integer = 0 To Sheet.ColumnCount - 1
                Dim v As Object = Sheet.Cells(PI_Row, c).Value
                vals.Add(If(v Is Nothing OrElse TypeOf v Is String, CObj(Sheet.Cells(PI_Row, c).Text), CObj(CDec(v))))
            Next
            Return vals.ToArray()
        End Function

        ''' <summary>
        ''' A field of a module of the program that holds PI_Of, or a field of it ("m_Joken.Sort");
        ''' the modules of a program are not public.
        ''' </summary>
        Public Shared Function ModuleValue(ByVal PI_Of As Type, ByVal PI_Module As String, ByVal PI_Path As String) As Object
            Dim names() As String = PI_Path.Split("."c)
            Dim v As Object = PI_Of.Assembly.GetType("MiteRio." & PI_Module).GetField(names(0), C_ANY Or BindingFlags.Static).GetValue(Nothing)
            If names.Length > 1 Then v = v.GetType().GetField(names(1), C_ANY).GetValue(v)
            Return v
        End Function

        ''' <summary>Sets such a field; Nothing for a whole structure resets it.</summary>
        Public Shared Sub SetModuleValue(ByVal PI_Of As Type, ByVal PI_Module As String, ByVal PI_Path As String, ByVal PI_Value As Object)
            Dim names() As String = PI_Path.Split("."c)
            Dim fld As FieldInfo = PI_Of.Assembly.GetType("MiteRio." & PI_Module).GetField(names(0), C_ANY Or BindingFlags.Static)
            If names.Length > 1 Then
                ' Held as ValueType: an Object variable would be copied at each use, as VB copies boxed structures.
                Dim boxed As ValueType = CType(fld.GetValue(Nothing), ValueType)
                Dim member As FieldInfo = boxed.GetType().GetField(names(1), C_ANY)
                member.SetValue(boxed, If(member.FieldType.IsEnum, [Enum].ToObject(member.FieldType, PI_Value), PI_Value))
                fld.SetValue(Nothing, boxed)
                Exit Sub
            End If
            fld.SetValue(Nothing, PI_Value)
        End Sub

        ''' <summary>F1 goes through the screen's key handling; F5～F12 press their buttons.</summary>
        Public Sub Press(ByVal PI_Key As Keys)
            If PI_Key = Keys.F1 Then
                GetType(Control).GetMethod("OnKeyDown", C_ANY).Invoke(Form, New Object() {New KeyEventArgs(PI_Key)})
            Else
                Dim btn As Button = Ctl(Of Button)("btn" & PI_Key.ToString())
                If Not btn.Enabled Then Throw New InvalidOperationException(PI_Key.ToString() & " is not usable")
                btn.PerformClick()
            End If
            Pump()
        End Sub

        ''' <summary>Lets queued events run until the screen is usable again.</summary>
        Public Sub Pump()
            Dim until As Date = Now.AddSeconds(60)
            Do
                Application.DoEvents()
                Threading.Thread.Sleep(20)
                Application.DoEvents()
                If Form Is Nothing OrElse Form.IsDisposed OrElse Form.Enabled Then Exit Do
            Loop While Now < until
        End Sub

        ''' <summary>The next window of type T is handed to PI_Handler once it shows.</summary>
        Public Sub OnDialog(Of T As Form)(ByVal PI_Handler As Action(Of T))
            m_Dialogs.Add(Function(f As Form)
                              If Not TypeOf f Is T Then Return False
                              PI_Handler(CType(f, T))
                              Return True
                          End Function)
        End Sub

        ''' <summary>F10 with the preview: its pages, a line each, the cells joined by "," and the lines by "|".</summary>
        Public Function PreviewF10() As String
            Dim pages As DataTable = Nothing
            OnDialog(Of FRM_COM01_Preview)(
                Sub(prv)
                    pages = CType(DlgCtl(Of DataGridView)(prv, "dgvPage").DataSource, DataTable).Copy()
                    prv.Close()
                End Sub)
            Ctl(Of CheckBox)("chkPreview").Checked = True
            Press(Keys.F10)
            Return String.Join("|", pages.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",", r.ItemArray)))
        End Function

        ''' <summary>F10 printed without the preview: the file the printer wrote (named PI_Name_*).</summary>
        Public Function PrintF10(ByVal PI_Name As String) As String
            Ctl(Of CheckBox)("chkPreview").Checked = False
            Dim before() As String = Directory.GetFiles(Directory.CreateDirectory(PrintDevice.PrintDir).FullName, PI_Name & "_*")
            Press(Keys.F10)
            Return Directory.GetFiles(PrintDevice.PrintDir, PI_Name & "_*").Except(before).Single()
        End Function

        ''' <summary>Answers the save dialog of a file choice with PI_Path.</summary>
        Public Sub OnSaveDialog(ByVal PI_Path As String)
            m_Dialogs.Add(Function(dlg As Form)
                                  If dlg.GetType().Name <> "DialogForm" Then Return False
                                  Dim all As New List(Of Control)
                                  Dim walk As Action(Of Control) = Sub(c)
                                                                       all.Add(c)
                                                                       For Each k As Control In c.Controls
                                                                           walk(k)
                                                                       Next
                                                                   End Sub
                                  walk(dlg)
                                  all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = PI_Path
                                  all.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
                                  Return True
                              End Function)
        End Sub

        Private Sub AnswerOpenForms(ByVal sender As Object, ByVal e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If f Is Form OrElse Not f.Visible OrElse m_Seen.Contains(f) Then Continue For
                If f.GetType().Name = "MessageBoxForm" Then
                    m_Seen.Add(f)
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", C_ANY).GetValue(f)))
                    Kinds.Add(CStr(f.GetType().GetField("alert_type", C_ANY).GetValue(f).ToString()))
                    Dim buttons As MessageBoxButtons = CType(f.GetType().GetField("msgbox_buttons", C_ANY).GetValue(f), MessageBoxButtons)
                    f.DialogResult = If(buttons = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK)
                    Exit Sub
                End If
                For ii As Integer = 0 To m_Dialogs.Count - 1
                    Dim handler As Func(Of Form, Boolean) = m_Dialogs(ii)
                    m_Dialogs.RemoveAt(ii)
                    If handler(f) Then
                        m_Seen.Add(f)
                        Exit Sub
                    End If
                    m_Dialogs.Insert(ii, handler)
                Next
                ' The progress window belongs to the job; any other window the test did not ask for is closed.
                If TypeOf f Is FRM_COM09_001 Then Continue For
                m_Seen.Add(f)
                Messages.Add("(" & f.Text & ")")
                Kinds.Add("")
                f.DialogResult = DialogResult.Cancel
                f.Close()
                Exit Sub
            Next
        End Sub

    End Class

End Namespace

''' <summary>
''' 処理中（進捗）画面。処理の段階名を並べ、今の段階を示し、プログレスバーで進み具合を表示する。
''' 中止ボタンが押されたかは CancelClicked で呼び出し元が調べる。作ると同時に表示される。
''' </summary>
Public Class FRM_COM09_001

    ''' <summary>
    ''' Chosen once. When True, a cancel click counts only after the user confirms with Yes.
    ''' </summary>
    Private ReadOnly m_ConfirmCancel As Boolean
    ''' <summary>
    ''' One label per stage, in PI_Captions order. SetStep indexes this list with the stage number.
    ''' </summary>
    Private ReadOnly m_Captions As New List(Of Label)
    ''' <summary>
    ''' Set only by the cancel button and never reset, so once True it stays True for this form.
    ''' </summary>
    Private m_CancelClicked As Boolean = False

    ''' <param name="PI_Owner">呼び出し元画面（この画面の上に表示する）</param>
    ''' <param name="PI_ConfirmCancel">True：中止ボタンで確認メッセージを出す</param>
    ''' <param name="PI_Captions">処理の段階名（CountUp・ShowProgress の段階番号の順）</param>
    Public Sub New(ByRef PI_Owner As Form, ByVal PI_ConfirmCancel As Boolean, ByVal ParamArray PI_Captions() As String)
        InitializeComponent()
        m_ConfirmCancel = PI_ConfirmCancel
        If PI_Captions IsNot Nothing Then
            For Each caption As String In PI_Captions
                Dim lbl As New Label With {.AutoSize = True, .Text = "　　" & caption, .Margin = New Padding(0, 2, 0, 2)}
                lbl.Tag = caption
                m_Captions.Add(lbl)
                pnlCaption.Controls.Add(lbl)
            Next
        End If
        ' 段階名の行数に合わせてバーとボタンを下げる
        pnlCaption.PerformLayout()
        ' Layout runs first so the panel's Bottom reflects the added labels. The bar, count and
        ' button are then stacked under it, and the window height is fitted to the button.
        prgBar.Top = pnlCaption.Bottom + 10
        lblCount.Top = prgBar.Bottom + 8
        btnCancel.Top = prgBar.Bottom + 6
        Me.ClientSize = New Size(Me.ClientSize.Width, btnCancel.Bottom + 12)
        ' Marks the first stage before the form is shown.
        SetStep(0)

        If PI_Owner IsNot Nothing Then
            ' Centres the form on the owner: an owner with Left 100 and Width 800, and this form
            ' 300 wide, give Left 350.
            Me.Location = New Point(PI_Owner.Left + (PI_Owner.Width - Me.Width) \ 2, PI_Owner.Top + (PI_Owner.Height - Me.Height) \ 2)
            Me.Show(PI_Owner)
        Else
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Show()
        End If
        ' Paints at once so the form is visible before the caller starts its work.
        Me.Refresh()
    End Sub

    ''' <summary>中止ボタンが押された（確認ありのときは「はい」が選ばれた）</summary>
    Public ReadOnly Property CancelClicked As Boolean
        Get
            Return m_CancelClicked
        End Get
    End Property

    ''' <summary>プログレスバーの最大値・最小値・現在値を設定する</summary>
    Public Sub SetBarValue(ByVal PI_Max As Integer, Optional ByVal PI_Min As Integer = 0, Optional ByVal PI_Value As Integer = 0)
        ' Minimum is kept at 0 or more and Maximum at no less than Minimum, so SetBarValue(5, 10)
        ' gives a range of 10 to 10.
        prgBar.Minimum = Math.Max(0, PI_Min)
        prgBar.Maximum = Math.Max(prgBar.Minimum, PI_Max)
        SetValue(PI_Value)
    End Sub

    ''' <summary>段階 PI_Step を表示し、バーを PI_Value / PI_Max にする</summary>
    Public Sub ShowProgress(ByVal PI_Step As Integer, ByVal PI_Value As Integer, ByVal PI_Max As Integer)
        SetStep(PI_Step)
        SetBarValue(PI_Max, 0, PI_Value)
    End Sub

    ''' <summary>段階 PI_Step を表示し、バーを一つ進める</summary>
    Public Sub CountUp(ByVal PI_Step As Integer)
        SetStep(PI_Step)
        ' SetValue clamps, so CountUp at Maximum leaves the bar full.
        SetValue(prgBar.Value + 1)
    End Sub

    Private Sub SetValue(ByVal PI_Value As Integer)
        prgBar.Value = Math.Min(prgBar.Maximum, Math.Max(prgBar.Minimum, PI_Value))
        ' The count is relative to Minimum: Minimum 2, Maximum 12 and value 7 show "5 / 10".
        lblCount.Text = CStr(prgBar.Value - prgBar.Minimum) & " / " & CStr(prgBar.Maximum - prgBar.Minimum)
        Me.Refresh()
    End Sub

    ''' <summary>今の段階の名前に印を付ける（範囲外の番号は最後の段階とする）</summary>
    Private Sub SetStep(ByVal PI_Step As Integer)
        If m_Captions.Count = 0 Then Exit Sub
        ' Out-of-range steps are clamped: with 3 stages, 7 marks the last one and -1 the first.
        Dim idx As Integer = Math.Min(Math.Max(PI_Step, 0), m_Captions.Count - 1)
        For i As Integer = 0 To m_Captions.Count - 1
            Dim lbl As Label = m_Captions(i)
            lbl.Text = If(i = idx, "▶　", "　　") & CStr(lbl.Tag)
            ' Stages before the current one turn gray, the current one blue, and later ones keep
            ' the normal colour.
            lbl.ForeColor = If(i = idx, Color.Blue, If(i < idx, Color.Gray, SystemColors.ControlText))
        Next
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        If m_ConfirmCancel Then
            If MessageBox.Show(Me, "処理を中止しますか？", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
                Exit Sub
            End If
        End If
        m_CancelClicked = True
        ' Disabling the button stops a second click. The caller reads CancelClicked to stop its
        ' work.
        btnCancel.Enabled = False
    End Sub

End Class

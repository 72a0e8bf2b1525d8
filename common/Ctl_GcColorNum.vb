Imports System.ComponentModel
Imports GrapeCity.Win.Editors

''' <summary>
''' 数値入力欄。orgMinValue～orgMaxValue の範囲と桁数（SetInputFields）で入力を受け、範囲外の値は
''' orgInvalidValueAction に従って扱う。フォーカスがある間は入力中の色、ReadOnly の間はロック色、
''' 値が正しくない間はエラー色で表示する。
''' </summary>
Public Class Ctl_GcColorNum
    Inherits GcNumber

    ''' <summary>
    ''' Created first in New, before the base range is widened.
    ''' </summary>
    Private m_Color As CtlColor
    ''' <summary>
    ''' Value when the field took focus, used by the Reset/Revert/Restore actions; Nothing when the
    ''' field was empty.
    ''' </summary>
    Private m_EnterValue As Decimal?
    ''' <summary>
    ''' Both bounds start at the full Decimal range, so no value is out of range until
    ''' orgMinValue/orgMaxValue are set.
    ''' </summary>
    Private m_MinValue As Decimal = Decimal.MinValue
    Private m_MaxValue As Decimal = Decimal.MaxValue

    ''' <summary>上下キーで値を変えない（orgDisableArrowKeys）ときなど、欄が使わなかった上下キー</summary>
    Public Event KeyDownArrow As KeyEventHandler

    Public Sub New()
        MyBase.New()
        m_Color = New CtlColor(Me, Function() Me.ReadOnly, AddressOf PaintBack)
        ' 範囲は orgMinValue/orgMaxValue で確定時に調べるので、入力中は桁数だけで制限する
        MyBase.MinValue = Decimal.MinValue
        MyBase.MaxValue = Decimal.MaxValue
    End Sub

    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    ''' <summary>正しい値の最小値（確定時に調べる）</summary>
    Public Property orgMinValue As Decimal
        Get
            Return m_MinValue
        End Get
        Set(ByVal value As Decimal)
            ' Only stored; the current value is not checked again until the next Validating.
            m_MinValue = value
        End Set
    End Property

    ''' <summary>正しい値の最大値（確定時に調べる）</summary>
    Public Property orgMaxValue As Decimal
        Get
            Return m_MaxValue
        End Get
        Set(ByVal value As Decimal)
            ' Only stored, the same as orgMinValue; the new bound applies from the next
            ' Validating.
            m_MaxValue = value
        End Set
    End Property

    ''' <summary>範囲外の値の扱い（Clear 系：消す、SetMin：最小値、Reset/Revert/Restore 系：入る前の値、Error：エラー色、Allow/Display：そのまま）</summary>
    Public Property orgInvalidValueAction As ValueProcessOption = ValueProcessOption.Allow

    ''' <summary>True：上下キーで値を変えない（キーは KeyDown と KeyDownArrow に渡す）</summary>
    Public Property orgDisableArrowKeys As Boolean

    ''' <summary>SetInputFields で設定した整数部の桁数</summary>
    Public Property orgInputIntKeta As Integer = 9

    ''' <summary>SetInputFields で設定した小数部の桁数</summary>
    Public Property orgInputDecKeta As Integer = 0

    ''' <summary>True：全部消したとき空（Nothing）のままにする。False：0 にする</summary>
    Public Property AllowDeleteToNull As Boolean

    ''' <summary>入力できる整数部・小数部の桁数を設定する（PI_Dummy は呼び出し元がいつも "" を渡す）</summary>
    Public Sub SetInputFields(ByVal PI_IntKeta As Integer, ByVal PI_DecKeta As Integer, Optional ByVal PI_Dummy As String = "")
        ' The org values only record the settings; the limit on typing comes from the base field
        ' MaxDigits set next.
        orgInputIntKeta = PI_IntKeta
        orgInputDecKeta = PI_DecKeta
        ' For example SetInputFields(5, 2) allows at most five integer digits and two decimals, so
        ' the largest value that can be typed is 99999.99.
        Me.Fields.IntegerPart.MaxDigits = PI_IntKeta
        Me.Fields.DecimalPart.MaxDigits = PI_DecKeta
    End Sub

    ''' <summary>表示する小数部の桁数と、3 桁ごとの区切り文字（"" は区切らない）を設定する</summary>
    Public Sub SetDisplayFields(ByVal PI_DecKeta As Integer, ByVal PI_GroupSeparator As String)
        Me.DisplayFields.DecimalPart.MaxDigits = PI_DecKeta
        Me.DisplayFields.DecimalPart.MinDigits = PI_DecKeta
        ' An empty or Nothing separator becomes ChrW(0); otherwise only the first character is
        ' used, so ",." groups with ','.
        Me.DisplayFields.IntegerPart.GroupSeparator = If(String.IsNullOrEmpty(PI_GroupSeparator), ChrW(0), PI_GroupSeparator(0))
        ' Groups of three: with "," a value of 1234567 is shown as 1,234,567.
        Me.DisplayFields.IntegerPart.GroupSizes = New Integer() {3}
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        Dim isArrow As Boolean = (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) AndAlso e.Modifiers = Keys.None
        ' Spinning is turned off only for this base call and restored in Finally, even if a
        ' handler throws; the key still reaches KeyDown handlers.
        If isArrow AndAlso orgDisableArrowKeys Then
            Dim spinOnKeys As Boolean = Me.Spin.SpinOnKeys
            Me.Spin.SpinOnKeys = False
            Try
                MyBase.OnKeyDown(e)
            Finally
                Me.Spin.SpinOnKeys = spinOnKeys
            End Try
        Else
            MyBase.OnKeyDown(e)
        End If
        ' Raised only for a plain Up or Down that is still unhandled after the base call and the
        ' KeyDown handlers.
        If isArrow AndAlso Not e.Handled Then RaiseEvent KeyDownArrow(Me, e)
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        ' An empty box becomes 0 only if the user changed it and AllowDeleteToNull is False; a box
        ' that was never touched stays Nothing.
        If Me.Value Is Nothing AndAlso Not AllowDeleteToNull AndAlso Me.Modified Then Me.Value = 0D
        Dim isError As Boolean = False
        ' This runs after the 0 above, so the 0 is also checked: with orgMinValue 1, clearing the
        ' box gives 0, which is out of range. Both bounds are inclusive.
        If Me.Value.HasValue AndAlso (Me.Value.Value < m_MinValue OrElse Me.Value.Value > m_MaxValue) Then
            Select Case orgInvalidValueAction
                Case ValueProcessOption.Clear, ValueProcessOption.ClearValue, ValueProcessOption.SelectResetText
                    Me.Value = Nothing
                Case ValueProcessOption.SetMin
                    Me.Value = m_MinValue
                Case ValueProcessOption.ResetValue, ValueProcessOption.RevertValue, ValueProcessOption.Restore, ValueProcessOption.ResetDefault
                    ' Goes back to the value on Enter, which empties the box if it was empty then.
                    Me.Value = m_EnterValue
                Case ValueProcessOption.Error
                    isError = True
            End Select
        End If
        ' Set on every validation, so a value in range or a non-Error action removes an earlier
        ' error colour; e.Cancel is not set.
        m_Color.IsError = isError
        MyBase.OnValidating(e)
    End Sub

    ''' <summary>通常時（入力中・ロック・エラー以外）の背景色</summary>
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            If m_Color Is Nothing Then MyBase.BackColor = value Else m_Color.Normal = value
        End Set
    End Property

    Private Sub PaintBack(ByVal PI_Color As Color)
        MyBase.BackColor = PI_Color
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        ' Captured before the base handler runs.
        m_EnterValue = Me.Value
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        ' Any edit removes the error colour, except while IsSettingText is set.
        If m_Color IsNot Nothing AndAlso m_Color.IsError AndAlso Not IsSettingText Then m_Color.IsError = False
        MyBase.OnTextChanged(e)
    End Sub

End Class

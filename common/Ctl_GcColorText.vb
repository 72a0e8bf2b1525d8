Imports System.ComponentModel
Imports GrapeCity.Win.Editors

''' <summary>
''' 文字入力欄。フォーカスがある間は入力中の色、ReadOnly の間はロック色で表示する。
''' </summary>
Public Class Ctl_GcColorText
    Inherits GcTextBox

    ''' <summary>
    ''' Created in New; the BackColor setter depends on it.
    ''' </summary>
    Private m_Color As CtlColor

    Public Sub New()
        MyBase.New()
        ' CtlColor hooks Enter, Leave, ReadOnlyChanged and EnabledChanged on this box, so this
        ' class needs no overrides of its own for them.
        m_Color = New CtlColor(Me, Function() Me.ReadOnly, AddressOf PaintBack)
    End Sub

    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    ''' <summary>通常時（入力中・ロック以外）の背景色</summary>
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            ' Before m_Color exists the colour goes to the base; afterwards it is stored as Normal
            ' and shown only when no focus or lock colour takes precedence.
            If m_Color Is Nothing Then MyBase.BackColor = value Else m_Color.Normal = value
        End Set
    End Property

    Private Sub PaintBack(ByVal PI_Color As Color)
        ' Writes to the base property directly so the colour is painted instead of being stored as
        ' Normal again.
        MyBase.BackColor = PI_Color
    End Sub

End Class

''' <summary>
''' 入力欄の色（入力中・エラー）と、状態から表示する背景色の決め方。New で入力欄につなぐと、通常の色（Normal）と
''' エラー（IsError）を覚え、入る・離れる・ReadOnly・Enabled が変わるたびに表示する色を付け直す。
''' </summary>
Friend NotInheritable Class CtlColor
    ''' <summary>フォーカスがある入力欄の背景色</summary>
    Friend Shared ReadOnly FocusBackColor As Color = Color.FromArgb(255, 255, 192)
    ''' <summary>値が正しくない入力欄の背景色</summary>
    Friend Shared ReadOnly ErrorBackColor As Color = Color.FromArgb(255, 192, 192)

    ''' <summary>
    ''' Only its Enabled flag is read, to decide whether Apply paints.
    ''' </summary>
    Private ReadOnly m_Box As Control
    ''' <summary>
    ''' Called on every Apply, so the lock state is always read fresh from the control.
    ''' </summary>
    Private ReadOnly m_Locked As Func(Of Boolean)
    ''' <summary>
    ''' Paints through the control's base BackColor, bypassing its BackColor override.
    ''' </summary>
    Private ReadOnly m_Paint As Action(Of Color)
    ''' <summary>
    ''' Used until the owner sets BackColor.
    ''' </summary>
    Private m_Normal As Color = SystemColors.Window
    ''' <summary>
    ''' Tracked only through the Enter and Leave handlers below.
    ''' </summary>
    Private m_HasFocus As Boolean
    Private m_Error As Boolean

    ''' <summary>入力欄 PI_Box の色を受け持つ。PI_Locked はロック中か、PI_Paint は入力欄自身の背景色を塗る。</summary>
    Friend Sub New(ByVal PI_Box As TextBoxBase, ByVal PI_Locked As Func(Of Boolean), ByVal PI_Paint As Action(Of Color))
        m_Box = PI_Box
        m_Locked = PI_Locked
        m_Paint = PI_Paint
        ' The lambdas capture this object, so it stays attached for as long as the control raises
        ' these events.
        AddHandler PI_Box.Enter, Sub(s, e)
                                     m_HasFocus = True
                                     Apply()
                                 End Sub
        AddHandler PI_Box.Leave, Sub(s, e)
                                     m_HasFocus = False
                                     Apply()
                                 End Sub
        ' A change to ReadOnly or Enabled repaints at once; re-enabling shows the colour for the
        ' current state.
        AddHandler PI_Box.ReadOnlyChanged, Sub(s, e) Apply()
        AddHandler PI_Box.EnabledChanged, Sub(s, e) Apply()
    End Sub

    ''' <summary>通常時（入力中・ロック・エラー以外）の背景色</summary>
    Friend Property Normal As Color
        Get
            Return m_Normal
        End Get
        Set(ByVal value As Color)
            m_Normal = value
            ' Every change repaints immediately, so callers never need to call Apply after setting
            ' it.
            Apply()
        End Set
    End Property

    ''' <summary>値が正しくない（エラー色で表示する）</summary>
    Friend Property IsError As Boolean
        Get
            Return m_Error
        End Get
        Set(ByVal value As Boolean)
            m_Error = value
            ' Setting it repaints even when the value is the same as before.
            Apply()
        End Set
    End Property

    ''' <summary>今の状態の色を付ける（使えない間は付けない）</summary>
    Friend Sub Apply()
        ' A disabled control is not painted and keeps its last colour until EnabledChanged calls
        ' Apply again.
        If m_Box.Enabled Then m_Paint(Pick(m_Normal, m_HasFocus, m_Locked(), m_Error))
    End Sub

    ''' <summary>エラー ＞ ロック（ReadOnly） ＞ 入力中 ＞ 通常 の順に表示する色を選ぶ</summary>
    Friend Shared Function Pick(ByVal normal As Color, ByVal hasFocus As Boolean, ByVal locked As Boolean, ByVal isError As Boolean) As Color
        ' For example, a focused read-only box with an error shows the error colour, and a focused
        ' read-only box without an error shows the lock colour.
        If isError Then Return ErrorBackColor
        If locked Then Return CtlDef.lockedBackColor
        If hasFocus Then Return FocusBackColor
        Return normal
    End Function
End Class

Imports System.ComponentModel
Imports GrapeCity.Win.Editors

''' <summary>
''' 文字入力欄。フォーカスがある間は入力中の色、ReadOnly の間はロック色で表示する。
''' </summary>
Public Class Ctl_GcColorText
    Inherits GcTextBox

    Private m_NormalBackColor As Color = SystemColors.Window
    Private m_HasFocus As Boolean

    Public Sub New()
        MyBase.New()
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
            m_NormalBackColor = value
            ApplyColor()
        End Set
    End Property

    Private Sub ApplyColor()
        If Me.Enabled Then MyBase.BackColor = CtlColor.Pick(m_NormalBackColor, m_HasFocus, Me.ReadOnly, False)
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        m_HasFocus = True
        ApplyColor()
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        m_HasFocus = False
        ApplyColor()
        MyBase.OnLeave(e)
    End Sub

    Protected Overrides Sub OnReadOnlyChanged(ByVal e As EventArgs)
        ApplyColor()
        MyBase.OnReadOnlyChanged(e)
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ApplyColor()
    End Sub

End Class

''' <summary>入力欄の色（入力中・エラー）と、状態から表示する背景色の決め方</summary>
Friend NotInheritable Class CtlColor
    ''' <summary>フォーカスがある入力欄の背景色</summary>
    Friend Shared ReadOnly FocusBackColor As Color = Color.FromArgb(255, 255, 192)
    ''' <summary>値が正しくない入力欄の背景色</summary>
    Friend Shared ReadOnly ErrorBackColor As Color = Color.FromArgb(255, 192, 192)

    Private Sub New()
    End Sub

    ''' <summary>エラー ＞ ロック（ReadOnly） ＞ 入力中 ＞ 通常 の順に表示する色を選ぶ</summary>
    Friend Shared Function Pick(ByVal normal As Color, ByVal hasFocus As Boolean, ByVal locked As Boolean, ByVal isError As Boolean) As Color
        If isError Then Return ErrorBackColor
        If locked Then Return CtlDef.lockedBackColor
        If hasFocus Then Return FocusBackColor
        Return normal
    End Function
End Class

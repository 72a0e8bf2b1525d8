Imports System.ComponentModel
Imports GrapeCity.Win.Editors

''' <summary>
''' コンボ。AddList で表示文字とキー（Tag）の組を加える。フォーカスがある間は入力中の色、
''' ReadOnly の間はロック色で表示する。
''' </summary>
Public Class Ctl_GcColorCombo
    Inherits GcComboBox

    ''' <summary>
    ''' Created in New; ReadOnly and BackColor below depend on it.
    ''' </summary>
    Private m_Color As CtlColor

    Public Sub New()
        MyBase.New()
        m_Color = New CtlColor(Me, Function() Me.ReadOnly, AddressOf PaintBack)
    End Sub

    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    ''' <summary>表示文字 PI_Text、キー PI_Tag の項目を一覧の最後に加える</summary>
    Public Sub AddList(ByVal PI_Text As String, ByVal PI_Tag As Object)
        ' Items.Add returns the new item, and Tag is set on it; duplicate texts or keys are
        ' accepted.
        Me.Items.Add(PI_Text).Tag = PI_Tag
    End Sub

    ''' <summary>読取専用（入力も選択もできない）。ロック色で表示する</summary>
    Public Shadows Property [ReadOnly] As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            MyBase.ReadOnly = value
            ' Repaints at once so the lock colour matches; the property is Shadows, so setting
            ' ReadOnly through a base-type reference skips this line.
            m_Color.Apply()
        End Set
    End Property

    ''' <summary>通常時（入力中・ロック以外）の背景色</summary>
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            ' Before m_Color exists the colour goes straight to the base; afterwards it becomes
            ' the Normal colour and is repainted according to state.
            If m_Color Is Nothing Then MyBase.BackColor = value Else m_Color.Normal = value
        End Set
    End Property

    Private Sub PaintBack(ByVal PI_Color As Color)
        MyBase.BackColor = PI_Color
    End Sub

End Class

''' <summary>フォーカスがある間、背景を入力中の色にするラジオボタン</summary>
Public Class Ctl_ColorRadio
    Inherits RadioButton

    ''' <summary>
    ''' Back colour saved on each Enter, so Leave can put back whatever colour the button had just
    ''' before it took focus.
    ''' </summary>
    Private m_NormalBackColor As Color

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        m_NormalBackColor = Me.BackColor
        Me.BackColor = CtlColor.FocusBackColor
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        ' Put back only if the focus colour is still on, so a colour assigned during focus
        ' survives leaving.
        If Me.BackColor = CtlColor.FocusBackColor Then Me.BackColor = m_NormalBackColor
        MyBase.OnLeave(e)
    End Sub

End Class

Imports System.ComponentModel
Imports GrapeCity.Win.Editors

''' <summary>
''' 日付入力欄。入力と Text は yyyyMMdd（SQL にそのまま使う）、フォーカスがないときは yyyy/MM/dd で
''' 表示する。日付でない入力や orgMinValue～orgMaxValue の範囲外の値は orgInvalidValueAction に従って
''' 扱う。フォーカスがある間は入力中の色、ReadOnly の間はロック色、値が正しくない間はエラー色で表示する。
''' </summary>
Public Class Ctl_GcColorDate
    Inherits GcDateTime

    ''' <summary>
    ''' Created first in New, before the field formats are changed.
    ''' </summary>
    Private m_Color As CtlColor
    ''' <summary>
    ''' Value when the field took focus; the Reset/Revert/Restore actions bring it back, and it may
    ''' be Nothing.
    ''' </summary>
    Private m_EnterValue As Date?

    Public Sub New()
        MyBase.New()
        m_Color = New CtlColor(Me, Function() Me.ReadOnly, AddressOf PaintBack)
        Me.Fields.Clear()
        ' Typing and Text both use yyyyMMdd, while DisplayFields alone governs the unfocused
        ' display.
        Me.Fields.AddRange("yyyyMMdd")
        Me.DisplayFields.Clear()
        Me.DisplayFields.AddRange("yyyy/MM/dd")
    End Sub

    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    ''' <summary>正しい日付の最小値（"yyyy/MM/dd"）</summary>
    Public Property orgMinValue As String = "0001/01/01"

    ''' <summary>正しい日付の最大値（"yyyy/MM/dd"）</summary>
    Public Property orgMaxValue As String = "9999/12/31"

    ''' <summary>正しくない値の扱い（Clear 系：消す、SetMin：最小値、Reset/Revert/Restore 系：入る前の値、Error：エラー色、Allow/Display：そのまま）</summary>
    Public Property orgInvalidValueAction As ValueProcessOption = ValueProcessOption.Allow

    ''' <summary>
    ''' Parses only the exact "yyyy/MM/dd" pattern with the invariant culture; a bound in any other
    ''' form falls back, so that side of the range no longer limits anything.
    ''' </summary>
    Private Shared Function ToDate(ByVal s As String, ByVal fallback As Date) As Date
        Dim d As Date
        If Date.TryParseExact(s, "yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
        Return fallback
    End Function

    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        Dim isError As Boolean = False
        ' Nullable snapshot; Nothing means no complete date, which counts as invalid only when
        ' text remains.
        Dim v As Date? = Me.Value
        ' 入力中の文字が日付にならなかった、または範囲外
        Dim invalid As Boolean = (v Is Nothing AndAlso Me.Text.Trim <> "") OrElse
            (v.HasValue AndAlso (v.Value.Date < ToDate(orgMinValue, Date.MinValue) OrElse v.Value.Date > ToDate(orgMaxValue, Date.MaxValue)))
        ' Only the date part is compared and both bounds are inclusive.
        If invalid Then
            Select Case orgInvalidValueAction
                ' Actions not listed (Allow, Display and any others) leave the value as it is and
                ' set no error.
                Case ValueProcessOption.Clear, ValueProcessOption.ClearValue, ValueProcessOption.SelectResetText
                    Me.Value = Nothing
                Case ValueProcessOption.SetMin
                    ' Uses the parsed minimum, or Date.MinValue when orgMinValue cannot be parsed.
                    Me.Value = ToDate(orgMinValue, Date.MinValue)
                Case ValueProcessOption.ResetValue, ValueProcessOption.RevertValue, ValueProcessOption.Restore, ValueProcessOption.ResetDefault
                    ' If the field was empty on Enter, this empties it again.
                    Me.Value = m_EnterValue
                Case ValueProcessOption.Error
                    isError = True
            End Select
        End If
        ' Set on every validation, so a valid value or a non-Error action removes an earlier error
        ' colour; e.Cancel is not touched, so focus can still leave.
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
        ' Taken before the base handler runs, so the value saved is the one present before this
        ' visit.
        m_EnterValue = Me.Value
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        ' Any edit removes the error colour, except while IsSettingText is set.
        If m_Color IsNot Nothing AndAlso m_Color.IsError AndAlso Not IsSettingText Then m_Color.IsError = False
        MyBase.OnTextChanged(e)
    End Sub

End Class

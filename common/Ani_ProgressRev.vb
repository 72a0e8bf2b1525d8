Imports System.ComponentModel

''' <summary>
''' 処理中アニメーション。横に並んだ点の先頭（TopDotColor）が StepInterval ミリ秒ごとに一つずつ進み、
''' StartDsp で表示・開始、EndDsp で停止・非表示にする。
''' </summary>
Public Class Ani_ProgressRev
    Inherits Control

    ''' <summary>
    ''' Number of dots drawn. m_Pos cycles through 0 to DOT_COUNT - 1, and OnPaint divides the width
    ''' into this many equal slots.
    ''' </summary>
    Private Const DOT_COUNT As Integer = 8
    ''' <summary>
    ''' Declared WithEvents so that m_Timer_Tick can handle its Tick. Tick runs on the UI thread, so
    ''' the handler can call Invalidate directly.
    ''' </summary>
    Private WithEvents m_Timer As New Timer()
    ''' <summary>
    ''' Index of the lead dot, counted from the left. Only StartDsp and the tick change it.
    ''' </summary>
    Private m_Pos As Integer = 0
    Private m_TopDotColor As Color = Color.OrangeRed

    Public Sub New()
        ' Double buffering with AllPaintingInWmPaint keeps the dots from flickering on each tick.
        ' ResizeRedraw repaints on resize, so the dot size in OnPaint is worked out again.
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        m_Timer.Interval = 100
    End Sub

    ''' <summary>点が一つ進む間隔（ミリ秒）</summary>
    <DefaultValue(100)>
    Public Property StepInterval As Integer
        Get
            Return m_Timer.Interval
        End Get
        Set(ByVal value As Integer)
            ' Values below 1 are raised to 1, because the timer does not accept an interval under
            ' 1.
            m_Timer.Interval = Math.Max(1, value)
        End Set
    End Property

    ''' <summary>先頭の点の色（後ろの点はこの色から薄くなる）</summary>
    Public Property TopDotColor As Color
        Get
            Return m_TopDotColor
        End Get
        Set(ByVal value As Color)
            m_TopDotColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>アニメーションを表示して開始する</summary>
    Public Sub StartDsp()
        ' Each start begins again from the leftmost dot. EndDsp leaves m_Pos where it stopped.
        m_Pos = 0
        Me.Visible = True
        ' Brought to the front so the indicator is drawn over sibling controls that share its
        ' parent.
        Me.BringToFront()
        m_Timer.Start()
        Invalidate()
    End Sub

    ''' <summary>アニメーションを止めて隠す</summary>
    Public Sub EndDsp()
        m_Timer.Stop()
        Me.Visible = False
    End Sub

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        ' Wraps around: at DOT_COUNT 8, position 7 goes back to 0.
        m_Pos = (m_Pos + 1) Mod DOT_COUNT
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' Dot diameter is the slot width less 2, capped by the height less 2, and never below 2.
        ' Example: Width 160 and Height 20 give min(18, 18) = 18.
        Dim d As Integer = Math.Max(2, Math.Min(Me.Height - 2, Me.Width \ DOT_COUNT - 2))
        Dim pitch As Single = CSng(Me.Width) / DOT_COUNT
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        For i As Integer = 0 To DOT_COUNT - 1
            ' 先頭から離れた（先に通り過ぎた）点ほど薄くする
            Dim behind As Integer = (m_Pos - i + DOT_COUNT) Mod DOT_COUNT
            ' While running, alpha falls by 60 per step behind and stops at 40: 255, 195, 135, 75,
            ' then 40. When stopped, every dot is drawn at 80.
            Dim alpha As Integer = If(m_Timer.Enabled, Math.Max(40, 255 - behind * 60), 80)
            ' Only the lead dot uses TopDotColor. All others are gray, and only their alpha
            ' differs.
            Using br As New SolidBrush(Color.FromArgb(alpha, If(behind = 0, m_TopDotColor, Color.Gray)))
                ' Centres each dot in its slot, both across and down.
                e.Graphics.FillEllipse(br, i * pitch + (pitch - d) / 2, (Me.Height - d) / 2.0F, d, d)
            End Using
        Next
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The timer is released only on an explicit Dispose, not when called from the finalizer.
        If disposing Then m_Timer.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class

''' <summary>画面の操作：フォーカスの移動、画面の配置</summary>
Public Module Com09

    ''' <summary>Com09_LocateForm の横位置</summary>
    Public Enum Com09_PosH
        Left
        Center
        Right
    End Enum

    ''' <summary>Com09_LocateForm の縦位置</summary>
    Public Enum Com09_PosV
        Top
        Middle
        Bottom
    End Enum

    ''' <summary>
    ''' PI_Ctl の次（PI_Forward が False なら前）のコントロールにフォーカスを移す。PI_TabStopOnly は
    ''' TabStop のものだけを、PI_Nested は入れ子のコントロールも対象にする。最後まで行けば先頭に戻る。
    ''' </summary>
    Public Sub SetFocusToNextControl(ByVal PI_Form As Form, ByVal PI_Ctl As Control, ByVal PI_Forward As Boolean,
                                     ByVal PI_TabStopOnly As Boolean, Optional ByVal PI_Nested As Boolean = True)
        ' The last argument, True, wraps the search, so moving past the last control returns to
        ' the first.
        PI_Form.SelectNextControl(PI_Ctl, PI_Forward, PI_TabStopOnly, PI_Nested, True)
    End Sub

    ''' <summary>画面を、それが表示される画面の作業領域の指定の位置に置く</summary>
    Public Sub Com09_LocateForm(ByVal PI_Form As Form, ByVal PI_PosH As Com09_PosH, ByVal PI_PosV As Com09_PosV)
        ' WorkingArea is the screen that currently holds the form, without the taskbar.
        Dim area As Rectangle = Screen.FromControl(PI_Form).WorkingArea
        Dim x As Integer = area.Left
        Dim y As Integer = area.Top
        Select Case PI_PosH
            ' Example: a working area 1920 wide and a form 800 wide give x = area.Left + 560.
            Case Com09_PosH.Center : x = area.Left + (area.Width - PI_Form.Width) \ 2
            Case Com09_PosH.Right : x = area.Right - PI_Form.Width
        End Select
        Select Case PI_PosV
            Case Com09_PosV.Middle : y = area.Top + (area.Height - PI_Form.Height) \ 2
            Case Com09_PosV.Bottom : y = area.Bottom - PI_Form.Height
        End Select
        ' Manual start position is needed for Location to take effect when the form has not been
        ' shown yet.
        PI_Form.StartPosition = FormStartPosition.Manual
        ' Clamped to the left and top edges, so a form larger than the area keeps its title bar on
        ' the screen.
        PI_Form.Location = New Point(Math.Max(area.Left, x), Math.Max(area.Top, y))
    End Sub

End Module

Imports FarPoint.Win.Spread
Imports GrapeCity.Win.Editors

''' <summary>画面コントロールの共通定義：ショートカットキー、ドロップダウンの判定、共通色</summary>
Public Module CtlDef

    ''' <summary>入力できない（ロックした）項目の背景色</summary>
    Public ReadOnly lockedBackColor As Color = Color.FromArgb(224, 224, 224)
    ''' <summary>メモがあるときのメモボタンの背景色</summary>
    Public ReadOnly btnColorMemoOn As Color = Color.FromArgb(255, 255, 128)
    ''' <summary>メモがないときのメモボタンの背景色</summary>
    Public ReadOnly btnColorMemoOff As Color = SystemColors.Control

    ''' <summary>単価区分コンボの値（FKDef.genmTankaFl と同じ：数量・ケース・重量）</summary>
    Public Enum enmCboTanKbn
        ''' <summary>
        ''' The values equal the FKDef unit-price kinds, so a combo value can be cast straight to
        ''' FKDef.genmTankaFl.
        ''' </summary>
        gcboTanKbn_001 = FKDef.genmTankaFl.parSur
        gcboTanKbn_002 = FKDef.genmTankaFl.parCase
        gcboTanKbn_003 = FKDef.genmTankaFl.parJur
    End Enum

    ''' <summary>
    ''' 画面の入力コントロールに Enter キーで次のコントロールへ進むショートカットを付ける
    ''' （Enter キーをタブキーに置き換える）。PI_Names に名前のあるコントロールは対象外（自分で Enter を
    ''' 処理するもの、デザイナで付けたショートカットを持つもの）。PI_EnterNext が False なら何も付けない。
    ''' </summary>
    Public Sub SetShortcuts(ByRef PI_Form As Form, ByRef PI_Shortcut As GcShortcut, ByVal PI_Names As String(),
                            Optional ByVal PI_EnterNext As Boolean = True)
        ' Only top-level controls are visited here. SetShortcuts_Control walks down into
        ' containers.
        For Each ctl As Control In PI_Form.Controls
            SetShortcuts_Control(ctl, PI_Shortcut, PI_Names, PI_EnterNext)
        Next
    End Sub

    ''' <summary>SetShortcuts を一つのコントロール（とその中のコントロール）に対して行う</summary>
    Public Sub SetShortcuts_Control(ByVal PI_Ctl As Control, ByVal PI_Shortcut As GcShortcut, ByVal PI_Names As String(),
                                    ByVal PI_EnterNext As Boolean)
        ' An excluded name also skips everything inside that control, because the recursion below
        ' is never reached.
        If PI_Names IsNot Nothing AndAlso Array.IndexOf(PI_Names, PI_Ctl.Name) >= 0 Then Exit Sub
        ' Spread sheets and all their children are skipped, leaving Enter to the sheet's own
        ' handling.
        If TypeOf PI_Ctl Is FpSpread Then Exit Sub
        ' With PI_EnterNext False, every call returns here, so nothing anywhere on the form gets a
        ' shortcut.
        If Not PI_EnterNext Then Exit Sub
        ' Text, check, radio and list controls get the shortcut, and their children are not
        ' visited. Any other control is treated as a container and searched recursively.
        If TypeOf PI_Ctl Is TextBoxBase OrElse TypeOf PI_Ctl Is CheckBox OrElse TypeOf PI_Ctl Is RadioButton OrElse TypeOf PI_Ctl Is ListControl Then
            ' Enter is bound to the NextControl action with the control itself as the target. This
            ' is how Enter behaves like Tab.
            PI_Shortcut.SetShortcuts(PI_Ctl, New ShortcutCollection(New Keys() {Keys.Enter}, New Object() {PI_Ctl}, New String() {"NextControl"}))
            Exit Sub
        End If
        For Each child As Control In PI_Ctl.Controls
            SetShortcuts_Control(child, PI_Shortcut, PI_Names, PI_EnterNext)
        Next
    End Sub

    ''' <summary>コントロールが一覧（ドロップダウン）を開いているか</summary>
    Public Function GetCustomControlIsDroppedDown(ByVal PI_Ctl As Object) As Boolean
        ' EditBase is checked before ComboBox. Any other type, including Nothing, returns False.
        If TypeOf PI_Ctl Is EditBase Then Return DirectCast(PI_Ctl, EditBase).DroppedDown
        If TypeOf PI_Ctl Is ComboBox Then Return DirectCast(PI_Ctl, ComboBox).DroppedDown
        Return False
    End Function

    ''' <summary>
    ''' 一覧から選ぶダイアログのキー：選択ボタン、一覧のダブルクリック、一覧での Enter、F5 で PI_Select を行い、
    ''' 閉じるボタンと Esc で閉じる（F5・Esc はフォームの KeyPreview で受ける）。
    ''' </summary>
    Public Sub SetSelectKeys(ByVal PI_Form As Form, ByVal PI_Spd As FpSpread, ByVal PI_BtnSelect As Button, ByVal PI_BtnCancel As Button,
                             ByVal PI_Select As Action)
        ' Each call adds a new set of handlers. Calling this twice on the same form would run
        ' PI_Select twice for each action.
        AddHandler PI_BtnSelect.Click, Sub(s, e) PI_Select()
        AddHandler PI_BtnCancel.Click, Sub(s, e) PI_Form.Close()
        AddHandler PI_Spd.CellDoubleClick, Sub(s, e) PI_Select()
        AddHandler PI_Spd.KeyDown, Sub(s As Object, e As KeyEventArgs)
                                       If e.KeyCode = Keys.Enter Then
                                           ' Marked as handled before PI_Select runs, so Enter in
                                           ' the list is treated as consumed by the selection.
                                           e.Handled = True
                                           PI_Select()
                                       End If
                                   End Sub
        ' These keys reach the form first only when KeyPreview is on. Without it, F5 and Esc
        ' pressed in a child control do not arrive here.
        AddHandler PI_Form.KeyDown, Sub(s As Object, e As KeyEventArgs)
                                        Select Case e.KeyCode
                                            Case Keys.F5
                                                e.Handled = True
                                                PI_Select()
                                            Case Keys.Escape
                                                e.Handled = True
                                                PI_Form.Close()
                                        End Select
                                    End Sub
    End Sub

End Module

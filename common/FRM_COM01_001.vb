''' <summary>
''' 共通基本画面。タイトル（画面名と処理画面メニュー）、本体 pnl1、ファンクションキー F5～F12 の
''' フッターを持ち、ボタンの押下と F5～F12 キーで SubF5Syori～SubF12Syori を呼ぶ。F12 は画面を閉じる。
''' </summary>
Partial Public Class FRM_COM01_001

    ''' <summary>SyoriBtnChg で状態を変えるファンクションキー</summary>
    Public Enum SyoriBtnIdxCom
        ''' <summary>
        ''' SyoriBtnChg adds the value of this enum to Keys.F5, so the members must stay in order
        ''' from F5 with no gaps. F12 is not listed, so the close key cannot be changed through
        ''' SyoriBtnChg.
        ''' </summary>
        F5
        F6
        F7
        F8
        F9
        F10
        F11
    End Enum

    ''' <summary>ファンクションキーの状態（使用可、使用不可、処理中）</summary>
    Public Enum SyoriBtnState
        CanUse
        OutOfUse
        InUse
    End Enum

    ''' <summary>処理中（InUse）のボタンの背景色</summary>
    Private Shared ReadOnly InUseBackColor As Color = Color.LightSkyBlue

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "ファンクションキー"
    ''' <summary>
    ''' The base does nothing, so an F key does nothing until a derived screen overrides its method.
    ''' </summary>
    Protected Overridable Sub SubF5Syori()
    End Sub

    Protected Overridable Sub SubF6Syori()
    End Sub

    Protected Overridable Sub SubF7Syori()
    End Sub

    Protected Overridable Sub SubF8Syori()
    End Sub

    Protected Overridable Sub SubF9Syori()
    End Sub

    Protected Overridable Sub SubF10Syori()
    End Sub

    Protected Overridable Sub SubF11Syori()
    End Sub

    ''' <summary>終了：画面を閉じる</summary>
    Protected Overridable Sub SubF12Syori()
        ' A derived screen can override this to change what F12 does instead of closing.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Key presses also arrive here through PerformClick, so an override runs the same way whether
    ''' the key or the button was used.
    ''' </summary>
    Private Sub btnF5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnF5.Click
        SubF5Syori()
    End Sub

    Private Sub btnF6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnF6.Click
        SubF6Syori()
    End Sub

    Private Sub btnF7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnF7.Click
        SubF7Syori()
    End Sub

    Private Sub btnF8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnF8.Click
        SubF8Syori()
    End Sub

    Private Sub btnF9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnF9.Click
        SubF9Syori()
    End Sub

    Private Sub btnF10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnF10.Click
        SubF10Syori()
    End Sub

    Private Sub btnF11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnF11.Click
        SubF11Syori()
    End Sub

    Private Sub btnF12_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnF12.Click
        SubF12Syori()
    End Sub

    ''' <summary>ボタン上のキー名ラベルを押したときは、そのボタンを押したことにする</summary>
    Private Sub lblF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblF5.Click, lblF6.Click, lblF7.Click, lblF8.Click, lblF9.Click, lblF10.Click, lblF11.Click, lblF12.Click
        ' The label text must be exactly a Keys name such as "F5"; otherwise Enum.Parse throws.
        Dim btn As Button = GetFKeyButton(CType([Enum].Parse(GetType(Keys), CType(sender, Label).Text), Keys))
        ' The label follows the same visible and enabled check as the keys, so a disabled or InUse
        ' button cannot be triggered through its label.
        If btn IsNot Nothing AndAlso btn.Visible AndAlso btn.Enabled Then btn.PerformClick()
    End Sub

    ''' <summary>F5～F12 キーは、そのキーのボタンが使用可のときにボタンの処理を行う（KeyPreview）</summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' The base runs first, so the form's own KeyDown handlers can set Handled and take the key
        ' before it is mapped to a button.
        MyBase.OnKeyDown(e)
        ' Keys with a modifier, such as Shift+F5, are left to the focused control.
        If e.Handled OrElse e.Modifiers <> Keys.None Then Exit Sub
        Dim btn As Button = GetFKeyButton(e.KeyCode)
        If btn Is Nothing Then Exit Sub
        ' The key is marked handled even when the button is disabled, so the F key never reaches
        ' the focused control.
        e.Handled = True
        If btn.Visible AndAlso btn.Enabled Then
            ' フォーカスを移してから処理するので、入力中の項目の検証（Validating/Validated）が先に行われる
            If btn.CanFocus Then
                btn.Focus()
                ' If focus did not move, for example because Validating was cancelled, the
                ' button's processing is skipped.
                If Not btn.Focused Then Exit Sub
            End If
            btn.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Only F5 to F12 map to buttons; every other key returns Nothing, which OnKeyDown ignores.
    ''' </summary>
    Private Function GetFKeyButton(ByVal key As Keys) As Button
        Select Case key
            Case Keys.F5 : Return btnF5
            Case Keys.F6 : Return btnF6
            Case Keys.F7 : Return btnF7
            Case Keys.F8 : Return btnF8
            Case Keys.F9 : Return btnF9
            Case Keys.F10 : Return btnF10
            Case Keys.F11 : Return btnF11
            Case Keys.F12 : Return btnF12
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' ファンクションキーの状態を変える。CanUse：使用可、OutOfUse：使用不可、InUse：処理中（押せず、色で示す）
    ''' </summary>
    Protected Sub SyoriBtnChg(ByVal PI_Idx As SyoriBtnIdxCom, ByVal PI_State As SyoriBtnState)
        ' Example: F8 has value 3, and Keys.F5 + 3 is Keys.F8 because the WinForms Keys values for
        ' F5 to F12 are consecutive.
        Dim btn As Button = GetFKeyButton(CType(Keys.F5 + CInt(PI_Idx), Keys))
        Select Case PI_State
            Case SyoriBtnState.CanUse
                btn.Enabled = True
                btn.BackColor = SystemColors.Control
                ' Turning the visual-style color back on undoes the InUse color set in the third
                ' case.
                btn.UseVisualStyleBackColor = True
            Case SyoriBtnState.OutOfUse
                btn.Enabled = False
                btn.BackColor = SystemColors.Control
                btn.UseVisualStyleBackColor = True
            Case SyoriBtnState.InUse
                ' InUse disables the button and only changes its color, so it cannot be pressed
                ' again until the state is set back.
                btn.Enabled = False
                btn.BackColor = InUseBackColor
        End Select
    End Sub
#End Region

#Region "タイトルメニュー"
    ''' <summary>処理画面メニューを作り、項目の Tag（PG_ID）のプログラムを開けるようにする</summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Skipped in the designer, so building the menu and the location handling run only at run
        ' time.
        If Not Me.DesignMode Then
            FK01.FK01_SetTitleMenu(Me.mnuTitle)
            For Each item As ToolStripItem In Me.mnuTitle.Items
                If TypeOf item Is ToolStripMenuItem Then
                    ' Handlers are attached only to top-level menu items; their drop-down clicks
                    ' open the program.
                    AddHandler CType(item, ToolStripMenuItem).DropDownItemClicked, AddressOf mnuTitle_DropDownItemClicked
                End If
            Next
            ' 項目の幅に合わせ、右端（右上の処理中表示の左）はそのままにする
            Dim right As Integer = Me.mnuTitle.Right
            ' The menu shrinks or grows to fit its items, and its left edge moves so the right
            ' edge stays where it was.
            Me.mnuTitle.Width = Me.mnuTitle.PreferredSize.Width
            Me.mnuTitle.Left = right - Me.mnuTitle.Width
            ' Load で復元した画面位置を、その後の中央寄せ（Mono は Load の後に行う）で動かさない
            m_LoadLocation = Me.Location
            ' This handler is attached inside OnLoad, after handlers wired when the form was
            ' built.
            AddHandler Me.Load, AddressOf KeepLoadLocation
        End If
        MyBase.OnLoad(e)
    End Sub

    Private m_LoadLocation As Point

    ''' <summary>Load の最後のハンドラ：画面の Load が位置を変えたら、その位置のままにする</summary>
    Private Sub KeepLoadLocation(ByVal sender As Object, ByVal e As EventArgs)
        ' The handler removes itself, so it runs only once.
        RemoveHandler Me.Load, AddressOf KeepLoadLocation
        ' FormStartPosition.Manual keeps a location changed during Load; if Load did not move the
        ' form, the start position is left as it was.
        If Me.Location <> m_LoadLocation Then Me.StartPosition = FormStartPosition.Manual
    End Sub

    Private Sub mnuTitle_DropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        ' Items whose Tag is not a String, such as separators, do nothing when clicked.
        If TypeOf e.ClickedItem.Tag Is String Then
            FK01.FK01_OpenPg(CStr(e.ClickedItem.Tag))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' 指定したコンテナの子コントロール（孫以下も）の AllowDrop を、そのコンテナの AllowDrop に揃える。
    ''' </summary>
    Protected Sub InitChildCtrlAllowDrop(ByVal PI_Containers() As Control)
        For Each parent As Control In PI_Containers
            ' Each container's own AllowDrop is used as the value, so it must be set before this
            ' call.
            SetChildAllowDrop(parent, parent.AllowDrop)
        Next
    End Sub

    Private Sub SetChildAllowDrop(ByVal parent As Control, ByVal allow As Boolean)
        For Each c As Control In parent.Controls
            c.AllowDrop = allow
            ' Recursion reaches grandchildren and deeper; the container's own AllowDrop is not
            ' changed.
            If c.HasChildren Then SetChildAllowDrop(c, allow)
        Next
    End Sub

End Class

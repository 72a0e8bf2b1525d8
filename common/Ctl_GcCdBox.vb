Imports System.ComponentModel
Imports GrapeCity.Win.Editors

''' <summary>
''' マスタのコード入力欄。CdCheck でコードを orgTargetMaster のマスタ（FK02 の検索）で調べ、名称を
''' orgLabelRm / orgLabelNm1 / orgLabelNm2 に出す。見つからないコードはエラー色（orgInvalidCdClear なら消す）。
''' F4・スペース・空での Enter でマスタ参照画面を開き（orgNeedKeyDownSansyo）、選んだコードを入れて
''' SansyoSelected を起こす。フォーカスを離れるとき CdCheck する（orgNeedValidCheck）。
''' </summary>
Public Class Ctl_GcCdBox
    Inherits GcTextBox

    ''' <summary>コードを調べるマスタ</summary>
    Public Enum CdBoxMstType
        Sirsk
        Toksk
        Hin
        Souko
        ''' <summary>
        ''' HinBnr1 to HinBnr6 must stay consecutive and in order, because SearchMaster matches them
        ''' as one range and takes the category number from the offset to HinBnr1.
        ''' </summary>
        HinBnr1
        HinBnr2
        HinBnr3
        HinBnr4
        HinBnr5
        HinBnr6
        Tanto
        Buka
        Nounyu
        Tiku
        ''' <summary>
        ''' TokskBnr1 to TokskBnr5 must stay consecutive, because SearchMaster matches them as a
        ''' range and derives the category number by subtracting TokskBnr1.
        ''' </summary>
        TokskBnr1
        TokskBnr2
        TokskBnr3
        TokskBnr4
        TokskBnr5
        ''' <summary>
        ''' SirskBnr1 to SirskBnr5 must stay consecutive for the same range match and subtraction in
        ''' SearchMaster.
        ''' </summary>
        SirskBnr1
        SirskBnr2
        SirskBnr3
        SirskBnr4
        SirskBnr5
        Seqsk
        Sihsk
        Unsou
        Soufu
        Koza
        Kaisyu
    End Enum

    ''' <summary>マスタ参照画面でコードが選ばれた（Text は選ばれたコード、名称は表示済み）</summary>
    Public Event SansyoSelected(ByRef sender As Object, ByVal Cd As String)

    ''' <summary>CdCheck で読んだ略名（略名のないマスタは名称）</summary>
    Public m_Rm As String = ""
    ''' <summary>CdCheck で読んだ名称</summary>
    Public m_Nm1 As String = ""
    ''' <summary>True：参照画面は請求先の一覧を出す</summary>
    Public m_SeqSansyoGamen As Boolean

    ''' <summary>
    ''' Second name from the last CdCheck; it is kept private and reaches the screen only through
    ''' orgLabelNm2.
    ''' </summary>
    Private m_Nm2 As String = ""
    ''' <summary>
    ''' Stays Nothing while the base constructor runs, which is why the BackColor setter checks for
    ''' it.
    ''' </summary>
    Private m_Color As CtlColor
    ''' <summary>
    ''' Set by ShowSansyo and cleared at the start of each OnKeyDown, so OnKeyDown can tell that a
    ''' KeyDown handler already opened the lookup and must not open a second one.
    ''' </summary>
    Private m_SansyoShown As Boolean

    Public Sub New()
        MyBase.New()
        ' The ReadOnly lambda is re-read on every repaint, so the lock colour follows the current
        ' ReadOnly value.
        m_Color = New CtlColor(Me, Function() Me.ReadOnly, AddressOf PaintBack)
    End Sub

    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    Public Property orgTargetMaster As CdBoxMstType
    ''' <summary>略名を出すラベル</summary>
    Public Property orgLabelRm As Control
    ''' <summary>名称を出すラベル</summary>
    Public Property orgLabelNm1 As Control
    ''' <summary>名称２を出すラベル</summary>
    Public Property orgLabelNm2 As Control
    ''' <summary>使用するものだけを正しいコードとする（SiyoOn）か</summary>
    Public Property orgSiyoFlg As FK02.FK02Siyokbn = FK02.FK02Siyokbn.SiyoAll
    ''' <summary>F4・スペース・空での Enter で参照画面を開く</summary>
    Public Property orgNeedKeyDownSansyo As Boolean = True
    ''' <summary>フォーカスを離れるとき CdCheck する</summary>
    Public Property orgNeedValidCheck As Boolean = True
    ''' <summary>商品は在庫を持つもの（ZAIKO_YOUHI）だけを正しいコードとする</summary>
    Public Property orgNeedZaikoYou As Boolean
    ''' <summary>見つからないコードを消す</summary>
    Public Property orgInvalidCdClear As Boolean

    ''' <summary>
    ''' コードをマスタで調べ、名称（m_Rm, m_Nm1）とラベルを更新する。空のコードは名称を消すだけ。
    ''' 見つからなければエラー色にし、orgInvalidCdClear ならコードを消す。
    ''' </summary>
    Public Sub CdCheck()
        ' Trimmed first, so a code of only spaces counts as empty and no lookup is made.
        Dim cd As String = Me.Text.Trim()
        ' Names are cleared before the lookup so that an empty code leaves every label blank.
        m_Rm = "" : m_Nm1 = "" : m_Nm2 = ""
        Dim isError As Boolean = False
        ' Any non-zero result is handled the same way: 15 (not found) and -255 (read error) both
        ' give blank names and either a cleared box or the error colour.
        If cd <> "" AndAlso SearchMaster(cd) <> 0 Then
            ' Cleared again because SearchMaster has already copied names; for example, a
            ' stocked-only product box given an item whose ZAIKO_YOUHI is 0 gets ret 15 while its
            ' real names were copied.
            m_Rm = "" : m_Nm1 = "" : m_Nm2 = ""
            ' With orgInvalidCdClear the box is emptied and isError stays False, so the cleared
            ' box is not shown in the error colour.
            If orgInvalidCdClear Then Me.Text = "" Else isError = True
        End If
        ' Labels are optional and are written even for an empty code, so names from an earlier
        ' code never stay on screen.
        If orgLabelRm IsNot Nothing Then orgLabelRm.Text = m_Rm
        If orgLabelNm1 IsNot Nothing Then orgLabelNm1.Text = m_Nm1
        If orgLabelNm2 IsNot Nothing Then orgLabelNm2.Text = m_Nm2
        ' Set on every call, so a valid or empty code also removes an earlier error colour; the
        ' setter repaints at once.
        m_Color.IsError = isError
    End Sub

    ''' <summary>コードを読み、名称を入れる。0（あり）、15（なし）、負（エラー）</summary>
    Private Function SearchMaster(ByVal PI_Cd As String) As Integer
        Dim siyo As FK02.FK02Siyokbn = orgSiyoFlg
        Dim ret As Integer
        Select Case orgTargetMaster
            Case CdBoxMstType.Toksk
                ret = FK02.FK02_Search_Toksk(PI_Cd, False, siyo)
                SetNames(gusrFK02_Toksk.TOKSK_NM1, gusrFK02_Toksk.TOKSK_NM2, gusrFK02_Toksk.TOKSK_RM)
            Case CdBoxMstType.Seqsk
                ret = FK02.FK02_Search_Seqsk(PI_Cd, False, siyo)
                SetNames(gusrFK02_Seqsk.TOKSK_NM1, gusrFK02_Seqsk.TOKSK_NM2, gusrFK02_Seqsk.TOKSK_RM)
            Case CdBoxMstType.Sirsk
                ret = FK02.FK02_Search_Sirsk(PI_Cd, False, siyo)
                SetNames(gusrFK02_Sirsk.SIRSK_NM1, gusrFK02_Sirsk.SIRSK_NM2, gusrFK02_Sirsk.SIRSK_RM)
            Case CdBoxMstType.Sihsk
                ret = FK02.FK02_Search_Sihsk(PI_Cd, False, siyo)
                SetNames(gusrFK02_Sihsk.SIRSK_NM1, gusrFK02_Sihsk.SIRSK_NM2, gusrFK02_Sihsk.SIRSK_RM)
            Case CdBoxMstType.Hin
                ret = FK02.FK02_Search_Hin(PI_Cd, False, siyo)
                ' With orgNeedZaikoYou, a product that exists but has ZAIKO_YOUHI 0 is turned into
                ' "not found" (15), and CdCheck then clears its names.
                If ret = 0 AndAlso orgNeedZaikoYou AndAlso gusrFK02_Hin.ZAIKO_YOUHI = 0 Then ret = 15
                SetNames(gusrFK02_Hin.HIN_NM, gusrFK02_Hin.HIN_NM2, gusrFK02_Hin.HIN_RM)
            Case CdBoxMstType.Souko
                ret = FK02.FK02_Search_Souko(PI_Cd, False, siyo)
                SetNames(gusrFK02_Souko.SOUKO_NM, "", gusrFK02_Souko.SOUKO_RM)
            Case CdBoxMstType.Tanto
                ret = FK02.FK02_Search_Tanto(PI_Cd, False, siyo)
                SetNames(gusrFK02_Tanto.TAN_NM, "", gusrFK02_Tanto.TAN_RM)
            Case CdBoxMstType.Buka
                ret = FK02.FK02_Search_Buka(PI_Cd, False)
                ' This master has only one name, so that name serves as both name and short name;
                ' Tiku and Koza below do the same.
                SetNames(gusrFK02_Buka.BUKA_NM, "", gusrFK02_Buka.BUKA_NM)
            Case CdBoxMstType.Nounyu
                ' The first argument is passed empty, so the search uses only the code.
                ret = FK02.FK02_Search_Nounyusaki("", PI_Cd, False, siyo)
                SetNames(gusrFK02_Nounyu.NOUNYU_NM1, gusrFK02_Nounyu.NOUNYU_NM2, gusrFK02_Nounyu.NOUNYU_RM)
            Case CdBoxMstType.Tiku
                ret = FK02.FK02_Search_Tiku(PI_Cd, False)
                SetNames(gusrFK02_Tiku.BNR_NM, "", gusrFK02_Tiku.BNR_NM)
            Case CdBoxMstType.Koza
                ret = FK02.FK02_Search_Koza(PI_Cd, False, siyo)
                SetNames(gusrFK02_Koza.KOZA_NM, "", gusrFK02_Koza.KOZA_NM)
            Case CdBoxMstType.HinBnr1 To CdBoxMstType.HinBnr6
                ' Category number is the offset from the first member plus one; for example
                ' HinBnr3 gives HinBnr3 - HinBnr1 + 1 = 3, sent as "3".
                ret = FK02.FK02_Search_HinBnr(CStr(orgTargetMaster - CdBoxMstType.HinBnr1 + 1), PI_Cd, False)
                SetNames(gusrFK02_HinBnr.BNR_NM, "", gusrFK02_HinBnr.BNR_NM)
            Case CdBoxMstType.TokskBnr1 To CdBoxMstType.TokskBnr5
                ret = FK02.FK02_Search_TokskBnr(CStr(orgTargetMaster - CdBoxMstType.TokskBnr1 + 1), PI_Cd, False)
                SetNames(gusrFK02_TokskBnr.BNR_NM, "", gusrFK02_TokskBnr.BNR_NM)
            Case CdBoxMstType.SirskBnr1 To CdBoxMstType.SirskBnr5
                ret = FK02.FK02_Search_SirskBnr(CStr(orgTargetMaster - CdBoxMstType.SirskBnr1 + 1), PI_Cd, False)
                SetNames(gusrFK02_SirskBnr.BNR_NM, "", gusrFK02_SirskBnr.BNR_NM)
            Case Else ' Unsou, Soufu：FK02 に検索がないので参照画面の読み方で読む
                Dim nm As String = "", rm As String = ""
                ' The Boolean passed is True only for SiyoOn. A blank short name falls back to the
                ' name, so the short-name label is never blank for a code that was found.
                ret = FRM_COM_MstSansyo.FindOne(orgTargetMaster, PI_Cd, siyo = FK02.FK02Siyokbn.SiyoOn, nm, rm)
                SetNames(nm, "", If(rm = "", nm, rm))
        End Select
        Return ret
    End Function

    Private Sub SetNames(ByVal PI_Nm1 As String, ByVal PI_Nm2 As String, ByVal PI_Rm As String)
        ' If(..., "") keeps the fields non-Nothing even when a record field was never filled, so
        ' the label assignments always get a string.
        m_Nm1 = If(PI_Nm1, "")
        m_Nm2 = If(PI_Nm2, "")
        m_Rm = If(PI_Rm, "")
    End Sub

    ''' <summary>
    ''' マスタ参照画面を開き、選ばれたコードを入れて名称を出し、SansyoSelected を起こす。
    ''' PI_e（開くきっかけのキー）は処理済みにする。
    ''' </summary>
    Public Sub ShowSansyo(ByVal PI_e As KeyEventArgs)
        ' Set before the ReadOnly/Enabled check, so a key that reaches this call counts as used
        ' even when no dialog opens.
        m_SansyoShown = True
        If PI_e IsNot Nothing Then
            ' The key is consumed whether or not the dialog opens or is cancelled, so F4, Space or
            ' Enter never reaches the base editor after this call.
            PI_e.Handled = True
            PI_e.SuppressKeyPress = True
        End If
        If Me.ReadOnly OrElse Not Me.Enabled Then Exit Sub

        Dim cd As String
        ' m_SeqSansyoGamen makes the dialog list the Seqsk master whatever orgTargetMaster is; the
        ' current text is passed as the starting value.
        Using frm As New FRM_COM_MstSansyo(If(m_SeqSansyoGamen, CdBoxMstType.Seqsk, orgTargetMaster),
                                          orgSiyoFlg = FK02.FK02Siyokbn.SiyoOn, orgNeedZaikoYou, Me.Text)
            ' Cancelling leaves Text, the names and the error colour as they were, and no event is
            ' raised.
            If frm.ShowDialog(Me.FindForm()) <> DialogResult.OK Then Exit Sub
            ' The code is read while the dialog is still inside Using, before it is disposed.
            cd = frm.SelectedCd
        End Using
        Me.Text = cd
        ' Marks the text as changed, the same as typing would.
        Me.Modified = True
        ' Runs whether or not orgNeedValidCheck is set, so the names are already shown when
        ' SansyoSelected fires.
        CdCheck()
        RaiseEvent SansyoSelected(Me, cd)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Cleared before the base call, so a ShowSansyo call made by a KeyDown handler during the
        ' base call can be seen below.
        m_SansyoShown = False
        MyBase.OnKeyDown(e)
        ' The lookup is skipped if the key was already handled, a lookup already opened, the
        ' option is off, or any modifier is held (for example Shift+F4).
        If e.Handled OrElse m_SansyoShown OrElse Not orgNeedKeyDownSansyo OrElse e.Modifiers <> Keys.None Then Exit Sub
        ' Enter opens the lookup only in a blank box; Enter with a code typed passes on unchanged.
        If e.KeyCode = Keys.F4 OrElse e.KeyCode = Keys.Space OrElse (e.KeyCode = Keys.Enter AndAlso Me.Text.Trim() = "") Then
            ShowSansyo(e)
        End If
    End Sub

    Protected Overrides Sub OnValidated(ByVal e As EventArgs)
        ' Runs after validation has passed, just before the base Validated event; turning off
        ' orgNeedValidCheck leaves the names as they were.
        If orgNeedValidCheck Then CdCheck()
        MyBase.OnValidated(e)
    End Sub

#Region "色"
    ''' <summary>通常時（入力中・ロック・エラー以外）の背景色</summary>
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            ' The value is stored as Normal, and CtlColor chooses the colour actually painted, so
            ' the getter can return the focus or error colour instead of what was set.
            If m_Color Is Nothing Then MyBase.BackColor = value Else m_Color.Normal = value
        End Set
    End Property

    Private Sub PaintBack(ByVal PI_Color As Color)
        ' Writes to the base property directly; going through the override would store the colour
        ' as Normal again instead of painting it.
        MyBase.BackColor = PI_Color
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        ' Any edit removes the error colour, except while IsSettingText is set.
        If m_Color IsNot Nothing AndAlso m_Color.IsError AndAlso Not IsSettingText Then m_Color.IsError = False
        MyBase.OnTextChanged(e)
    End Sub
#End Region

End Class

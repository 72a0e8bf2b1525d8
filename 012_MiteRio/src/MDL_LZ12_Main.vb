Option Explicit On

''' <summary>
''' 商品台帳の起動。台帳の条件（m_Joken）を持ち、商品在庫一覧表（LZ11）から起動されたときは
''' その引数を条件にして、画面を開くとすぐ台帳を表示する。
''' </summary>
Module MDL_LZ12_Main

    Public Const C_MSGBOX_TITLE As String = "商品台帳"
    Public Const C_PG_ID As String = "LZ12"
    ''' <summary>LZ11 が空の値の代わりに渡す文字</summary>
    Public Const C_NO_VALUE As String = "Blank"

    ''' <summary>
    ''' Shared with FRM_LZ12_001, which shows it in ShowJoken and fills it in SetJoken.
    ''' </summary>
    Public m_Joken As MDL_LZ12_001.Joken
    ''' <summary>起動引数で条件を受け取ったとき True（画面は開くとすぐ台帳を表示する）</summary>
    Public m_StartWithJoken As Boolean = False

    <STAThread()> _
    Sub Main()
        ' Conditions are reset and filled from the launch parameters before the form is created,
        ' so the form already sees them when it opens.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function()
                                             m_Joken.Initialize()
                                             m_StartWithJoken = SetJokenFromParam(FK01.gstrAddParam)
                                             Return New FRM_LZ12_001
                                         End Function)
    End Sub

    ''' <summary>
    ''' LZ11 の引数（端末種別・端末名の後に 起動時表示・倉庫・商品・期間自・期間至・並び順・倉庫事業所・
    ''' 賞味期限自・至）を m_Joken に入れる。商品は自・至の両方になる。賞味期限は台帳の条件にない。
    ''' 引数がないとき（メニューからの起動）は何もせず False。
    ''' </summary>
    Public Function SetJokenFromParam(ByVal PI_Param() As String) As Boolean
        ' With fewer than nine entries, indexes 3 to 8 are not all present, so the launch is
        ' treated as one from the menu.
        If PI_Param Is Nothing OrElse PI_Param.Length < 9 Then Return False
        m_Joken.SoukoCd = ParamValue(PI_Param(3))
        m_Joken.HinCdFr = ParamValue(PI_Param(4))
        m_Joken.HinCdTo = m_Joken.HinCdFr
        m_Joken.KikanFr = ParamValue(PI_Param(5))
        m_Joken.KikanTo = ParamValue(PI_Param(6))
        ' The sort order does not pass through ParamValue and must be a number; for example, "1"
        ' maps to the HinNarabi member with value 1.
        m_Joken.HinJun = CType(CInt(PI_Param(7)), MDL_LZ12_001.HinNarabi)
        m_Joken.SokJigyouCd = ParamValue(PI_Param(8))
        Return True
    End Function

    Private Function ParamValue(ByVal PI_Value As String) As String
        ' Only the exact text Blank is emptied.
        If PI_Value = C_NO_VALUE Then Return ""
        Return PI_Value
    End Function

End Module

Option Explicit On

''' <summary>
''' 商品ロット別台帳の起動。条件は MDL_LZ14_001.m_Joken。商品在庫一覧表（LZ11）から起動されたときは
''' その引数を条件にして、画面を開くとすぐ台帳を表示する。
''' </summary>
Module MDL_LZ14_Main

    Public Const C_MSGBOX_TITLE As String = "商品ロット別台帳"
    Public Const C_PG_ID As String = "LZ14"
    ''' <summary>LZ11 が空の値の代わりに渡す文字</summary>
    Public Const C_NO_VALUE As String = "Blank"

    ''' <summary>起動引数で条件を受け取ったとき True（画面は開くとすぐ台帳を表示する）</summary>
    Public m_StartWithJoken As Boolean = False

    <STAThread()> _
    Sub Main()
        ' When PgStart calls it, m_Joken is reset, then the parameters overwrite it before the
        ' form is built.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function()
                                             m_Joken.Initialize()
                                             ' m_StartWithJoken is True only when enough
                                             ' parameters arrived, and FRM_LZ14_001 then searches
                                             ' on Shown.
                                             m_StartWithJoken = SetJokenFromParam(FK01.gstrAddParam)
                                             Return New FRM_LZ14_001
                                         End Function)
    End Sub

    ''' <summary>
    ''' LZ11 の引数（端末種別・端末名の後に 起動時表示・倉庫・商品・ロットNo・期間自・期間至・並び順・
    ''' 倉庫事業所）を m_Joken に入れる。並び順はロット別台帳の条件にない。
    ''' 引数がないとき（メニューからの起動）は何もせず False。
    ''' </summary>
    Public Function SetJokenFromParam(ByVal PI_Param() As String) As Boolean
        ' Ten entries are needed because index 9 is read; indexes 2 (起動時表示) and 8 (並び順) are
        ' skipped.
        If PI_Param Is Nothing OrElse PI_Param.Length < 10 Then Return False
        m_Joken.SoukoCd = ParamValue(PI_Param(3))
        m_Joken.HinCd = ParamValue(PI_Param(4))
        m_Joken.LotNo = ParamValue(PI_Param(5))
        ' Period values are copied as received, with no format check.
        m_Joken.KikanFr = ParamValue(PI_Param(6))
        m_Joken.KikanTo = ParamValue(PI_Param(7))
        m_Joken.SokJigyouCd = ParamValue(PI_Param(9))
        Return True
    End Function

    Private Function ParamValue(ByVal PI_Value As String) As String
        ' Example: "Blank" becomes "", and any other value, including an empty one, passes through
        ' unchanged.
        If PI_Value = C_NO_VALUE Then Return ""
        Return PI_Value
    End Function

End Module

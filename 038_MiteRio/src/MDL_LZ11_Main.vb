Option Explicit On

''' <summary>
''' 商品在庫一覧表の起動。画面と集計処理が共有する条件（m_Joken）と処理中画面（m_frmSyori）を持つ。
''' </summary>
Module MDL_LZ11_Main

    Public Const C_MSGBOX_TITLE As String = "商品在庫一覧表"
    Public Const C_PG_ID As String = "LZ11"
    ''' <summary>
    ''' Status codes: 0 means success and -1 means failure.
    ''' </summary>
    Public Const RTN_OK As Integer = 0
    Public Const RTN_ERR As Integer = -1

    Public m_Joken As MDL_LZ11_001.Joken
    Public m_frmSyori As FRM_COM09_001 = Nothing

    <STAThread()> _
    Sub Main()
        ' PgStart gets a lambda, so FRM_LZ11_001 is created only when PgStart calls it.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_LZ11_001)
    End Sub

End Module

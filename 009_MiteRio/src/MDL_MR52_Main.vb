Option Explicit On

''' <summary>
''' 商品履歴照会（MR52）の開始
''' </summary>
Module MDL_MR52_Main

    ''' <summary>
    ''' Title shown on every message box raised for this program.
    ''' </summary>
    Public Const C_MSGBOX_TITLE As String = "商品履歴照会"
    Public Const C_PG_ID As String = "MR52"

    <STAThread()>
    Sub Main()
        ' PgStart gets a factory, so FRM_MR52_001 is built only when PgStart invokes it.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_MR52_001)
    End Sub

End Module

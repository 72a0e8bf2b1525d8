Option Explicit On

''' <summary>
''' 得意先履歴照会（MR32）の開始
''' </summary>
Module MDL_MR32_Main

    Public Const C_MSGBOX_TITLE As String = "得意先履歴照会"
    Public Const C_PG_ID As String = "MR32"

    <STAThread()>
    Sub Main()
        ' The form is passed as a lambda, so it is built when PgStart calls it.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_MR32_001)
    End Sub

End Module

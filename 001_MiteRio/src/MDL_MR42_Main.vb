Option Explicit On

''' <summary>
''' 仕入先履歴照会（MR42）の開始
''' </summary>
Module MDL_MR42_Main

    Public Const C_MSGBOX_TITLE As String = "仕入先履歴照会"
    Public Const C_PG_ID As String = "MR42"

    <STAThread()>
    Sub Main()
        ' The form is passed as a lambda, so it is built when PgStart calls it.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_MR42_001)
    End Sub

End Module

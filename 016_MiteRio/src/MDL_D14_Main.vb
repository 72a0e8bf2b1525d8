Option Explicit On

Module MDL_D14_Main

    Public Const C_MSGBOX_TITLE As String = "売上原価再計算"
    Public Const C_PG_ID As String = "D14"

    ''' <summary>
    ''' 売上原価再計算のメイン処理
    ''' </summary>
    <STAThread()> _
    Sub Main()
        ' PgStart gets a factory, so FRM_D14_001 is created only when PgStart invokes it.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_D14_001)
    End Sub

End Module

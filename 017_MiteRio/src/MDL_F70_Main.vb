Option Explicit On

''' <summary>
''' コード変更（F70）の開始と、変更処理（MDL_F70_001）が使う変更リスト・処理日時・処理中画面
''' </summary>
Module MDL_F70_Main

    Public Const C_MSGBOX_TITLE As String = "コード変更"
    Public Const C_PG_ID As String = "F70"

    ''' <summary>変更する旧コード・新コードの組（画面の一覧、またはファイルから）</summary>
    Public m_ChgList As New List(Of MDL_F70_001.ChgInfo)
    ''' <summary>処理日時（実行ごとに一つ、履歴の BIKOU_1 に入る）</summary>
    Public m_chgTime As String = ""
    ''' <summary>実行中の処理中画面（組ごとに進め、中止を調べる）</summary>
    Public m_frmSyori As FRM_COM09_001

    <STAThread()>
    Sub Main()
        ' The main form is passed as a lambda, so FRM_F70_001 is created inside PgStart when it
        ' calls the lambda rather than here.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_F70_001)
    End Sub

End Module

Option Explicit On

Module MDL_LS41_Main

#Region "変数定義"
    Public Const C_MSGBOX_TITLE As String = "仕入分析表"   'MSGBOXに表示するタイトル
    Public Const C_PG_ID As String = "LS41"
    ''' <summary>
    ''' Assigning Nothing to a structure gives its default: Juni and Sirsk, with strings and the
    ''' SubJokenSuii lists left as Nothing until Initialize runs.
    ''' </summary>
    Public m_Joken As MDL_LS41_001.Joken = Nothing
    Public m_frmSyori As FRM_COM09_001 = Nothing
#End Region

    ''' <summary>
    ''' 仕入分析表のメイン処理
    ''' </summary>
    <STAThread()> _
    Sub Main()
        ' FRM_LS41_001 is created only inside PgStart, through the factory lambda.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_LS41_001)
    End Sub

End Module

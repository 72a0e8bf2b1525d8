Option Explicit On

Module MDL_LZ31_Main

#Region "変数定義"
    Public Const C_MSGBOX_TITLE As String = "棚卸リスト"   'MSGBOXに表示するタイトル
    Public Const C_PG_ID As String = "LZ31"
    ''' <summary>
    ''' Shared conditions: FRM_LZ31_002 reads them when it is constructed and writes them only when
    ''' OK is pressed.
    ''' </summary>
    Public m_Joken As MDL_LZ31_001.Joken = Nothing
    Public m_frmSyori As FRM_COM09_001 = Nothing
#End Region

    ''' <summary>
    ''' 棚卸リストのメイン処理
    ''' </summary>
    <STAThread()> _
    Sub Main()
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_LZ31_001)
    End Sub

End Module

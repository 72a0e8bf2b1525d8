Option Explicit On

Module MDL_LU42_Main

#Region "変数定義"
    ''' <summary>
    ''' Title passed to PgStart together with the program ID on the next line.
    ''' </summary>
    Public Const C_MSGBOX_TITLE As String = "合計集計表"   'MSGBOXに表示するタイトル
    Public Const C_PG_ID As String = "LU42"
    ''' <summary>画面・詳細設定・データ取得が共有する条件</summary>
    Public m_joken As New MDL_LU42_001.Joken
    ''' <summary>読み込んでいる保存条件（帳票種類）の番号（0 はなし）</summary>
    Public m_jokenNo As Integer = 0
    ''' <summary>保存条件（帳票種類）の一覧</summary>
    Public m_tyohyoList As New List(Of MDL_LU42_001.typTyohyo)
    Public m_frmSyori As FRM_COM09_001 = Nothing
#End Region

    ''' <summary>
    ''' 合計集計表のメイン処理
    ''' </summary>
    <STAThread()> _
    Sub Main()
        ' The form is passed as a factory lambda, so FRM_LU42_001 is built only when PgStart
        ' invokes it.
        PgStart(C_PG_ID, C_MSGBOX_TITLE, Function() New FRM_LU42_001)
    End Sub

End Module

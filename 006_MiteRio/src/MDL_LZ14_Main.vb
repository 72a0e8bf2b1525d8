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

    Private m_mutex As System.Threading.Mutex
    ''' <summary>起動引数で条件を受け取ったとき True（画面は開くとすぐ台帳を表示する）</summary>
    Public m_StartWithJoken As Boolean = False

    <STAThread()> _
    Sub Main()
        Dim strErrMsg As String = ""
        Dim mutexFlg As Boolean = False
        Try
            ' 同じ場所の exe は１つだけ起動する（\ は名前の区切りになるので除く）
            m_mutex = New System.Threading.Mutex(False, Replace(My.Application.Info.DirectoryPath & My.Application.Info.AssemblyName & ".exe", "\", ""))
            If m_mutex.WaitOne(0, False) = False Then
                MessageBox.Show("このアプリケーションを複数起動することはできません", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            mutexFlg = True

            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
            FK01.gstrPgID = C_PG_ID
            If FK01.FK01_Initialize(True, strErrMsg) <> 0 Then Exit Sub

            m_Joken.Initialize()
            m_StartWithJoken = SetJokenFromParam(FK01.gstrAddParam)

            Using frmMain As New FRM_LZ14_001
                If frmMain.DialogResult <> DialogResult.Abort Then
                    Application.Run(frmMain)
                End If
            End Using

            FK01.FK01_Finalize()
        Catch ex As Exception
            strErrMsg = ex.Message & vbCrLf & vbCrLf & New StackTrace().GetFrame(0).GetMethod.ToString()
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If mutexFlg Then m_mutex.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' LZ11 の引数（端末種別・端末名の後に 起動時表示・倉庫・商品・ロットNo・期間自・期間至・並び順・
    ''' 倉庫事業所）を m_Joken に入れる。並び順はロット別台帳の条件にない。
    ''' 引数がないとき（メニューからの起動）は何もせず False。
    ''' </summary>
    Public Function SetJokenFromParam(ByVal PI_Param() As String) As Boolean
        If PI_Param Is Nothing OrElse PI_Param.Length < 10 Then Return False
        m_Joken.SoukoCd = ParamValue(PI_Param(3))
        m_Joken.HinCd = ParamValue(PI_Param(4))
        m_Joken.LotNo = ParamValue(PI_Param(5))
        m_Joken.KikanFr = ParamValue(PI_Param(6))
        m_Joken.KikanTo = ParamValue(PI_Param(7))
        m_Joken.SokJigyouCd = ParamValue(PI_Param(9))
        Return True
    End Function

    Private Function ParamValue(ByVal PI_Value As String) As String
        If PI_Value = C_NO_VALUE Then Return ""
        Return PI_Value
    End Function

End Module

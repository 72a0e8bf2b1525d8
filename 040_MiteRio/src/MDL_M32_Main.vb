Option Explicit On

''' <summary>
''' 得意先登録（M32）の起動と、画面が使うデータクラス・選択リスト・権限
''' </summary>
Module MDL_M32_Main
    Public Const C_MSGBOX_TITLE As String = "得意先登録"
    Public Const ProgramId As String = "M32"

    Dim m_mutex As System.Threading.Mutex

    'データクラス
    Public m_clsToksk As CLS_M32_Toksk
    Public m_clsTokskBnr As CLS_M31_TokskBnr
    Public m_clsKaisyu As CLS_M23_Kaisyu

    '選択リスト（MakeSentakuList が Clear して作り直す）
    Public m_listTokskSyubetu As New List(Of MstDef.gtypValList)
    Public m_listTaxProcFl As New List(Of MstDef.gtypValList)
    Public m_listTaxHsuFl As New List(Of MstDef.gtypValList)
    Public m_listKngHsuFl As New List(Of MstDef.gtypValList)
    Public m_listTkaSyurui As New List(Of MstDef.gtypValList)
    Public m_listNhnPrnFl As New List(Of MstDef.gtypValList)
    Public m_listSokudenFl As New List(Of MstDef.gtypValList)
    Public m_listSekPrnFl As New List(Of MstDef.gtypValList)
    Public m_listTesuuryoFl As New List(Of MstDef.gtypValList)
    Public m_listSeqSiyoKbn As New List(Of MstDef.gtypValList)
    Public m_listSiyoKbn As New List(Of MstDef.gtypValList)
    Public m_listJidoHikiKozaFl As New List(Of MstDef.gtypValList)
    Public m_listJidoKozaSyu As New List(Of MstDef.gtypValList)

    '画面の機能に対する権限（照会、追加、修正、削除）
    Public m_kengenHyj As Boolean
    Public m_kengenAdd As Boolean
    Public m_kengenEdt As Boolean
    Public m_kengenDel As Boolean

    '会計ソフト連携（弥生、奉行、大蔵大臣）
    Public m_canUseYayoi As Boolean
    Public m_canUseBugyo_i As Boolean
    Public m_canUseDaijin As Boolean

    '運送会社（M35）・送付元（M36）を使うか
    Public m_canUseUnsou As Boolean
    Public m_canUseSoufu As Boolean

    Sub Main()
        Dim strErrMsg As String = ""
        Dim isMutex As Boolean = False

        Try
            Dim appName As String
            appName = Replace(My.Application.Info.DirectoryPath & My.Application.Info.AssemblyName & ".exe", "\", "")
            m_mutex = New System.Threading.Mutex(False, appName)
            If m_mutex.WaitOne(0, False) = False Then
                MessageBox.Show("このアプリケーションを複数起動することはできません",
                    C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                System.Windows.Forms.Application.Exit()
            Else
                isMutex = True

                'VisualStylesを有効
                Application.EnableVisualStyles()
                Application.SetCompatibleTextRenderingDefault(False)

                FK01.gstrPgID = ProgramId
                If FK01.FK01_Initialize(True, strErrMsg) <> 0 Then
                    Exit Sub
                End If

                Using frm As New CustomerEntryForm
                    If Not (frm.DialogResult = DialogResult.Abort) Then
                        System.Windows.Forms.Application.Run(frm)
                    End If
                End Using
                Call FK01.FK01_Finalize()
            End If
        Catch ex As Exception
            Dim stackFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf & stackFrame.GetMethod().ToString()
        Finally
            If Not strErrMsg = "" Then
                MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            If isMutex Then
                m_mutex.ReleaseMutex()
            End If
        End Try
    End Sub
End Module

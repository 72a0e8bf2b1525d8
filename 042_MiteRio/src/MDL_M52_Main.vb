Option Explicit On

''' <summary>
''' 商品登録（M52）の起動と、画面が使うデータクラス・権限・選択リスト
''' </summary>
Module MDL_M52_Main
    Public Const C_MSGBOX_TITLE As String = "商品登録"
    Public Const ProgramId As String = "M52"

    Dim m_mutex As System.Threading.Mutex

    'データクラス
    Public m_clsHin As CLS_M52_Hin
    Public m_clsKazei As CLS_M01_Kazei
    Public m_clsSouko As CLS_M50_Souko
    Public m_clsHinBnr As CLS_M51_HinBnr

    '画面の機能に対する権限（照会、追加、修正、削除）
    Public m_kengenHyj As Boolean
    Public m_kengenAdd As Boolean
    Public m_kengenEdt As Boolean
    Public m_kengenDel As Boolean

    '選択リスト（MakeSentakuList が Clear して作り直す）
    Public m_listKngHsuFl As New List(Of MstDef.gtypValList)
    Public m_listKakerituYouhi As New List(Of MstDef.gtypValList)
    Public m_listZaikoYouhi As New List(Of MstDef.gtypValList)
    Public m_listTanaHou As New List(Of MstDef.gtypValList)
    Public m_listGenkaHou As New List(Of MstDef.gtypValList)
    Public m_listTankaFl As New List(Of MstDef.gtypValList)
    Public m_listKazeiUri As New List(Of MstDef.gtypValList)
    Public m_listKazeiSir As New List(Of MstDef.gtypValList)
    Public m_listLotFl As New List(Of MstDef.gtypValList)
    Public m_listJurHissuFl As New List(Of MstDef.gtypValList)
    Public m_listSiyoKbn As New List(Of MstDef.gtypValList)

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

                Using frm As New FRM_M52_001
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

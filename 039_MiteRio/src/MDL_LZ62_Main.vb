' Starts the single-instance LZ62 report program and holds its shared report titles, sheet names
' and settings state. Main claims a named mutex built from the executable path, initializes the
' FK01 common layer, runs FRM_LZ62_001 modally, then finalizes FK01. Any message left in buf,
' whether from initialization or a caught exception, is shown once in the Finally block before the
' mutex is released. typKinouInfo carries one setting entry, filled from raw values or copied from
' FK01.gtypUnyoInfo.
Option Strict Off
Option Explicit On

Module MDL_LZ62_Main

    '   商品振替明細表：プログラムＩＤ
    Public Const C_MSGBOX_TITLE As String = "商品振替明細表"
    ''' <summary>
    ''' Main copies this into FK01.gstrPgID before FK01_Initialize runs, so the common layer has the
    ''' program ID during setup.
    ''' </summary>
    Public Const C_PG_ID As String = "LZ62"

    ' 2段(明細表形式)
    Public Const C_DEFAULT_JOKEN_KAN_2 As String = "振替先別振替明細表(２行形式)"
    Public Const C_DEFAULT_JOKEN_BHN_2 As String = "振替元別振替明細表(２行形式)"

    ' 1段(一覧表形式)
    Public Const C_DEFAULT_JOKEN_KAN_1 As String = "振替先別振替明細表(１行形式)"
    Public Const C_DEFAULT_JOKEN_BHN_1 As String = "振替元別振替明細表(１行形式)"

    Public Const C_DEFAULT_JOKEN_GOKEI_KAN As String = "振替先合計表"
    Public Const C_DEFAULT_JOKEN_GOKEI_BHN As String = "振替元合計表"
    '
    ' EXCELのシート名
    '
    ' 2段(明細表形式)	
    Public Const C_XLS_SHEET_NM_KAN_2 As String = "振替先別振替明細表２"
    Public Const C_XLS_SHEET_NM_BHN_2 As String = "振替元別振替明細表２"

    ' 1段(一覧表形式)	
    Public Const C_XLS_SHEET_NM_KAN_1 As String = "振替先別振替明細表１"
    Public Const C_XLS_SHEET_NM_BHN_1 As String = "振替元別振替明細表１"
    '
    Public Const C_XLS_SHEET_NM_GOKEI As String = "振替合計表"

    '   汎用項目保存用のJOKEN_NO
    Public Const C_USER_JOKEN_MAX As Integer = 20
    '
    '   ＥＸＣＥＬ変換用
    Public Const C_XLS_CONVERT_FILENM As String = "\FkHb_HenkanMacro.xlsm"              'ローカルファイル
    Public Const C_XLS_CONVERT_MACRONM As String = "gSubConvert_FromVBReport"           'マクロモジュール名

    '1つのみ起動制御 Mutexオブジェクト
    Private m_mutex As System.Threading.Mutex

    Public m_Joken As TransferReport.Joken

    Public m_DefaultJokenCount As Integer
    Public m_ExcelTemplateNm As String

    ''' <summary>
    ''' Created at declaration, so callers can Add to it without a Nothing check unless it is
    ''' reassigned.
    ''' </summary>
    Public m_defaultJoken As List(Of String) = New List(Of String)()

    ''' <summary>
    ''' 呼び出し元情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure typKinouInfo

        Public PGID As String
        Public TAN_CD As String '単位コード
        Public UNYO_KEY As String 'キー運用キー
        Public KEY_NM As String 'キー表示名
        Public CAPTION As String '登録時キャプション
        Public UNYO_VAL As String '運用換算値
        Public HENKO_OK As Boolean '変更可？
        Public HYOJI_OK As Boolean '表示可？
        Public UNYO_VAL_New As String '運用換算値
        Public BIKOU_1 As String '備考/(セットグループ名) メニューの表示は 22 - 1
        Public BIKOU_2 As String '備考/(反映先)          メニューの表示は 22 - 3
        Public BIKOU_3 As String '備考/(設定キー)        メニューの表示は 22 - 4

        ''' <summary>
        ''' 情報設定処理
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetItem(ByVal PI_TanCd As String _
                            , ByVal PI_PGID As String _
                            , ByVal PI_Key As String _
                            , ByVal PI_KeyNm As String _
                            , ByVal PI_Val As String _
                            , ByVal PI_HenkoOk As Integer _
                            , ByVal PI_HyojiOk As Integer _
                            , Optional ByVal PI_Bikou1 As String = "" _
                            , Optional ByVal PI_Bikou2 As String = "" _
                            , Optional ByVal PI_Bikou3 As String = "" _
                            )

            TAN_CD = PI_TanCd
            PGID = PI_PGID
            KEY_NM = PI_KeyNm
            UNYO_KEY = PI_Key
            UNYO_VAL = PI_Val
            ' Both values start equal, so a difference between UNYO_VAL and UNYO_VAL_New appears
            ' only after UNYO_VAL_New is changed elsewhere.
            UNYO_VAL_New = PI_Val
            ' Only exactly 1 maps to True; 0, 2 or -1 all give False. HYOJI_OK below follows the
            ' same rule.
            If (PI_HenkoOk = 1) Then
                HENKO_OK = True
            Else
                HENKO_OK = False
            End If
            If (PI_HyojiOk = 1) Then
                HYOJI_OK = True
            Else
                HYOJI_OK = False
            End If
            BIKOU_1 = PI_Bikou1
            BIKOU_2 = PI_Bikou2
            BIKOU_3 = PI_Bikou3
        End Sub

        Public Sub CopyItem(ByRef PI_Unyo As FK01.gtypUnyoInfo)
            TAN_CD = PI_Unyo.TAN_CD
            PGID = PI_Unyo.PGID
            KEY_NM = PI_Unyo.KEY_NM
            UNYO_KEY = PI_Unyo.UNYO_KEY
            UNYO_VAL = PI_Unyo.UNYO_VAL
            ' UNYO_VAL_New is reset to the incoming UNYO_VAL rather than copied from a separate
            ' field, so any pending edit in this structure is discarded.
            UNYO_VAL_New = PI_Unyo.UNYO_VAL
            HENKO_OK = PI_Unyo.HENKO_OK
            HYOJI_OK = PI_Unyo.HYOJI_OK
            BIKOU_1 = PI_Unyo.BIKOU_1
            BIKOU_2 = PI_Unyo.BIKOU_2
            BIKOU_3 = PI_Unyo.BIKOU_3
        End Sub

    End Structure
    Public m_frmSyori As FRM_COM09_001 = Nothing

    <STAThread()>
    Public Sub Main()
        Dim buf As String = ""
        Dim appName As String
        Dim hasMutex As Boolean = False

        Try
            hasMutex = False
            ' No separator is added between the folder and the name, and every backslash is then
            ' removed. For example, "C:\Work\Bin" and "Prog" give "C:WorkBinProg.exe". Copies
            ' started from different folders therefore get different mutex names.
            appName = Replace(My.Application.Info.DirectoryPath & My.Application.Info.AssemblyName & ".exe", "\", "")
            ' The mutex is created unowned; ownership is taken only by the WaitOne(0) test below.
            m_mutex = New System.Threading.Mutex(False, appName)

            'ミューテックスの所有権を要求する 
            If (m_mutex.WaitOne(0, False) = False) Then
                '受け取れなかった場合は、すでに起動していると判断する 
                hasMutex = False
                ' WaitOne(0) returns at once, so a second launch reports the conflict instead of
                ' blocking.
                System.Windows.Forms.MessageBox.Show(
                    "このアプリケーションを複数起動することはできません",
                    C_MSGBOX_TITLE,
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Exclamation)
                ' No form has been started yet, so Main falls through to Finally. hasMutex stays
                ' False there, so no release is attempted.
                System.Windows.Forms.Application.Exit()
            Else
                hasMutex = True

                ' Both calls must run before any form is created, which is why they precede the
                ' FK01 setup and the form constructor.
                System.Windows.Forms.Application.EnableVisualStyles()
                System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)

                FK01.gstrPgID = C_PG_ID
                '   初期処理
                If (FK01.FK01_Initialize(True, buf) <> 0) Then
                    ' Skips the form and FK01_Finalize. Any message that initialization left in
                    ' buf is shown in Finally.
                    Exit Try
                End If

                ' The constructor can set DialogResult to Abort to signal a setup failure. Using
                ' disposes the form after Run returns.
                Using oFRM As FRM_LZ62_001 = New FRM_LZ62_001()
                    '初期処理でエラーがあれば実行しない
                    If (oFRM.DialogResult <> System.Windows.Forms.DialogResult.Abort) Then
                        System.Windows.Forms.Application.Run(oFRM)
                    End If
                End Using

                ' Reached only on the normal path; an exception thrown earlier skips finalization.
                FK01.FK01_Finalize()
            End If
        Catch ex As Exception
            ' Frame 0 of a newly created StackTrace is Main itself, so the message names Main, not
            ' the method that threw.
            Dim errorStack As StackFrame = New StackTrace().GetFrame(0)
            buf = ex.Message & vbCrLf & vbCrLf & errorStack.GetMethod().ToString()
        Finally
            If buf <> "" Then
                MessageBox.Show(buf, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            If hasMutex Then
                ' ReleaseMutex may be called only by the owning thread, so it is guarded by
                ' hasMutex.
                m_mutex.ReleaseMutex()
            End If
        End Try
    End Sub

End Module

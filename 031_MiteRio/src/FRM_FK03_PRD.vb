' Holds shared members of the product transfer slip search form: its title, a minimum display
' column width, identifiers of the detail inquiry program, a Win32 Sleep import, the initial
' conditions read from common ini entries, and the DataSet that carries search results from the
' background process to the display.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports GrapeCity.Win
Imports GrapeCity.Win.Editors
Imports GrapeCity.Win.Editors.Fields


Partial Public Class FRM_FK03_PRD

#Region "定数"

    ''' <summary>
    ''' 画面名称
    ''' </summary>
    Private Const C_GAMEN_NAME As String = "商品振替伝票検索"

    ''' <summary>
    ''' 画面のスプレッド(表示用)の 列幅の 最小のpixel
    ''' </summary>
    Private Const C_DISPCOL_WIDTH_MIN As Integer = 5

    '明細照会画面
    Private Const C_PRDDSP_PGID As String = "D61S"       'プログラムID(6H)
    ''' <summary>
    ''' Paired with C_PRDDSP_PGID as identifiers of the detail inquiry program, and includes the
    ''' .exe extension.
    ''' </summary>
    Private Const C_PRDDSP_EXENAME As String = "FkHb_D61S.exe"  'プログラム名(.exeファイルの名称)

#End Region

#Region "Win API"
    ''' <summary>
    ''' Win32 Sleep blocks the calling thread for the given milliseconds, so calling it on the UI
    ''' thread freezes the form meanwhile.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32", SetLastError:=True)>
    Private Shared Sub Sleep(ByVal dwMilliseconds As Integer)
    End Sub
#End Region

#Region "定数"
    ''' <summary>
    ''' 以下共通iniエントリで取得した値を保存するメンバ変数(エントリのADD・iniファイル(AP_CONF.xls)への値の設定が必要)
    ''' </summary>
    ''' <history>入力支援記入済みチェック内容用の項目追加</history>
    Private m_InitialCond As FK03Prd.gtypFK03PrdInitialCond

#End Region

    ''' <summary>
    ''' バックグランドプロセスと「画面表示」間の引数用（検索結果）
    ''' </summary>
    Private m_ds As DataSet

#Region "共通iniエントリ"
#End Region

End Class

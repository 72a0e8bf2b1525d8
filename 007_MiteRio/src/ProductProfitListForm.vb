' Declares the designer half of a Windows Forms screen that inherits from FRM_COM01_001. It holds
' the screen's controls: a report-type combo, a preview check box, code and date From/To inputs,
' search and detail buttons, a four-sheet spreadsheet grid, a cell-report object and a shortcut
' component. It also holds the constants that give the Excel sheet names and data-row layouts. The
' fields at the end keep the loaded data sets, the Excel output state and the layout currently in
' use. The code shown here only declares these members and disposes of the component container.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ProductProfitListForm
    Inherits FRM_COM01_001

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only when disposing is True, so the finalizer path (False)
        ' does not touch managed objects. The Nothing check covers a form whose designer created
        ' no container components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed on both paths, after this form's own container.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ReportTypeCombo As MiteRio.Ctl_GcColorCombo
    Friend WithEvents chkPreview As MiteRio.Ctl_ColorCheck
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ItemNameFrom As System.Windows.Forms.Label
    Friend WithEvents txtHinCdFr As MiteRio.Ctl_GcCdBox
    Friend WithEvents txtKikanFr As MiteRio.Ctl_GcColorDate
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ItemNameTo As System.Windows.Forms.Label
    Friend WithEvents txtHinCdTo As MiteRio.Ctl_GcCdBox
    Friend WithEvents txtKikanTo As MiteRio.Ctl_GcColorDate
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents XlsxReport1 As AdvanceSoftware.VBReport8.CellReport
    Friend WithEvents GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    Friend WithEvents btnSyosai As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents spdMain As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdMain_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents spdMain_Sheet2 As FarPoint.Win.Spread.SheetView
    Friend WithEvents spdMain_Sheet3 As FarPoint.Win.Spread.SheetView
    Friend WithEvents spdMain_Sheet4 As FarPoint.Win.Spread.SheetView

#Region "定数定義"

    '' *** スタイル名 ***
    Const C_STYLENAME_TEXT_CNTER As String = "styTextCnter"           'テキスト：中央寄せ時

    Const C_URIDAI_PGID As String = "LZ12"
    Const C_URIDAI_EXENAME As String = "SeldaFen_LZ12.exe"

    '' *** 売上一覧表ハードコピーのシート名とそのシートのデータの開始行、セル結合範囲 ***
    '商品

    '商品(在庫残数)

    '分類

    '分類(在庫残数)

    '商品[倉庫別]
    Const C_XLS_SHEET_NM_SOUKO_HIN As String = "商品損益一覧表_商品別_倉庫別"

    '商品(在庫残数)[倉庫別]
    Const C_XLS_SHEET_NM_SOUKO_HIN_NS As String = "商品損益一覧表_商品別_倉庫別(入出庫)"

    '分類[倉庫別]
    Const C_XLS_SHEET_NM_SOUKO_BNR As String = "商品損益一覧表_分類別_倉庫別"

    '分類(在庫残数)[倉庫別]
    Const C_XLS_SHEET_NM_SOUKO_BNR_NS As String = "商品損益一覧表_分類別_倉庫別(入出庫)"

    '商品(営業)

    '商品(営業)(在庫残数)

    '分類(営業)

    '分類(営業)(在庫残数)

    '商品[倉庫別](営業)
    Const C_XLS_SHEET_NM_SOUKO_HIN_EIGYO As String = "商品損益一覧表_商品別_倉庫別(営業)"

    '商品(在庫残数)[倉庫別](営業)
    Const C_XLS_SHEET_NM_SOUKO_HIN_EIGYO_NS As String = "商品損益一覧表_商品別_倉庫別(営業)(入出庫)"

    '分類[倉庫別](営業)
    Const C_XLS_SHEET_NM_SOUKO_BNR_EIGYO As String = "商品損益一覧表_分類別_倉庫別(営業)"

    '分類(在庫残数)[倉庫別](営業)
    Const C_XLS_SHEET_NM_SOUKO_BNR_EIGYO_NS As String = "商品損益一覧表_分類別_倉庫別(営業)(入出庫)"

    ''' <summary>
    ''' Each record's template row starts at sheet row 9 and takes one row, so record n (from 0) is
    ''' written at row 9 + n × 1.
    ''' </summary>
    Const C_DSN_START_ROW As Integer = 9                 'データ定義開始行
    Const C_DSN_ROWS As Integer = 1                      'データ定義行数
    ''' <summary>
    ''' The layouts with 入出庫 columns are four columns wider than their plain counterparts (18 vs 14,
    ''' 17 vs 13). The product layouts are always one column wider than the matching category
    ''' layouts.
    ''' </summary>
    Const C_DSN_COLS_HIN As Integer = 14                 '列数（商品別一覧）
    Const C_DSN_COLS_BNR As Integer = 13                 '列数（分類別一覧）
    Const C_DSN_COLS_SOUKO_HIN As Integer = 14           '列数（商品別一覧）(倉庫別)
    Const C_DSN_COLS_SOUKO_BNR As Integer = 13           '列数（分類別一覧）(倉庫別)
    Const C_DSN_COLS_HIN_NS As Integer = 18              '列数（商品別一覧）(入出庫)
    Const C_DSN_COLS_BNR_NS As Integer = 17              '列数（分類別一覧）(入出庫)
    Const C_DSN_COLS_SOUKO_HIN_NS As Integer = 18        '列数（商品別一覧）(倉庫別)(入出庫)
    Const C_DSN_COLS_SOUKO_BNR_NS As Integer = 17        '列数（分類別一覧）(倉庫別)(入出庫)

    ''' <summary>
    ''' The 営業 column counts match the non-営業 counts one for one, so the 営業 layouts differ from the
    ''' others only in their sheet names.
    ''' </summary>
    Const C_DSN_COLS_HIN_EIGYO As Integer = 14                 '列数（商品別一覧）
    Const C_DSN_COLS_BNR_EIGYO As Integer = 13                 '列数（分類別一覧）
    Const C_DSN_COLS_SOUKO_HIN_EIGYO As Integer = 14           '列数（商品別一覧）(倉庫別)
    Const C_DSN_COLS_SOUKO_BNR_EIGYO As Integer = 13           '列数（分類別一覧）(倉庫別)
    Const C_DSN_COLS_HIN_EIGYO_NS As Integer = 18              '列数（商品別一覧）(入出庫)
    Const C_DSN_COLS_BNR_EIGYO_NS As Integer = 17              '列数（分類別一覧）(入出庫)
    Const C_DSN_COLS_SOUKO_HIN_EIGYO_NS As Integer = 18        '列数（商品別一覧）(倉庫別)(入出庫)
    Const C_DSN_COLS_SOUKO_BNR_EIGYO_NS As Integer = 17        '列数（分類別一覧）(倉庫別)(入出庫)

    ''' <summary>
    ''' The name begins with a backslash, so it can be appended to a folder path that has no
    ''' trailing separator. A folder path that already ends in a separator would give a doubled one.
    ''' </summary>
    Public Const C_XLS_CONVERT_FILENM As String = "\FkHb_HenkanMacro.xlsm"
    Public Const C_XLS_CONVERT_MACRONM As String = "gSubConvert_FromVBReport"

#End Region

#Region "プロパティ"
    ''' <summary>
    ''' 印刷条件
    ''' </summary>
    Private m_mode As MyMode
    Private _dataSet As DataSet
    Private t_ds As DataSet
    Private m_ExcelOut As Boolean                   'Excel出力
    Private m_xlsOutRowCount As Integer             '印字データ数
    Public m_ExcelTemplateNm As String              'エクセルテンプレート名
    ''' <summary>
    ''' Together these describe one layout in the same terms as the C_DSN_ constants (start row,
    ''' rows per record, column count), plus the rows per page and the target sheet name.
    ''' </summary>
    Private m_Design_StartRow As Integer           ' データ定義開始行
    Private m_Design_Rows As Integer               ' データ定義行数
    Private m_Design_Cols As Integer               ' 列数
    Private m_Design_PageRow As Integer            ' 1ページあたりの行数
    Private m_Design_ShtNm As String               '処理シート名
    ''' <summary>
    ''' Holds the running totals in a KeiStruct, as the field's own comment labels it.
    ''' </summary>
    Private _subtotals As KeiStruct                '合計用クラス


#End Region
End Class

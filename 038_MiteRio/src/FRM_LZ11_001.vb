' Builds a stock-movement list per product, warehouse, lot or classification, shows it in spdMain,
' and prints or exports it through a spreadsheet template. A search validates the inputs, copies
' them into m_Joken, and fills m_ds with one DataTable per group. ShowData then clones the hidden
' template sheet 0 into one tab for each non-empty table. F10 and F11 go through PrintCommon,
' which must set the m_Design_* layout before PrintData writes rows; KaiPage breaks pages and
' PrintKeisen draws borders. Double-clicking a detail row launches a ledger program and polls
' until it registers.
Imports AdvanceSoftware.VBReport8
Imports System.Text
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports GrapeCity.Win.Editors

''' <summary>
''' The SubF5Syori to SubF11Syori members are Overrides, so the base form decides when they run.
''' This class only supplies their bodies, and SubChangeMode switches the matching buttons on or
''' off.
''' </summary>
Public Class FRM_LZ11_001

    '**************************************************************
    '*  [処理名]  在庫一覧表 メイン画面
    '*  
    '*  [機能]    
    '*  [備考]    
    '*  
    '*  @since    2010/09/01
    '*  
    '**************************************************************
    ''' <summary>
    ''' フォームモード用（InitErr →初期化失敗。Init→起動後初回表示。Hyoji→シートシート表示中。)
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum MyMode
        ''' <summary>
        ''' Load sets Init, and sets InitErr when its Finally holds a message. btnSearch sets Hyoji
        ''' only after a search has fully succeeded. SubChangeMode stores the value in m_mode.
        ''' </summary>
        InitErr = 0
        Init = 1
        Hyoji = 2
    End Enum


    ''' <summary>
    ''' These names link the styles registered once in SetSpdDefine to the per-row StyleName
    ''' assignments in ShowData, so a renamed constant must still match in both places.
    ''' </summary>
    Private Const C_STYLENAME_TEXT As String = "styText"
    Private Const C_STYLENAME_TEXT_RIGHT As String = "styTextRight"
    Private Const C_STYLENAME_SUR As String = "stySur"
    Private Const C_STYLENAME_TANKA As String = "styTanka"
    Private Const C_STYLENAME_INTEGER As String = "styInteger"


    ''' <summary>
    ''' The program ID is used three ways: for the permission lookup in the constructor, for the
    ''' already-shown check, and for the launch registration in spdMain_CellDoubleClick.
    ''' </summary>
    Private Const C_HINDAI_PGID As String = "LZ12"        '商品台帳
    ''' <summary>
    ''' This name is joined to gstrExeDirNm in the constructor to form m_exePath_Zaidai, which
    ''' Process.Start runs on double-click.
    ''' </summary>
    Private Const C_HINDAI_EXENAME As String = "FkHb_LZ12.exe"        '商品台帳起動exe名

    ''' <summary>
    ''' This ID is used only when the lot report is shown. In every other report type, a
    ''' double-click opens the product ledger instead.
    ''' </summary>
    Private Const C_LOTDAI_PGID As String = "LZ14"        '商品ロット別台帳
    Private Const C_LOTDAI_EXENAME As String = "FkHb_LZ14.exe"        '商品ロット別台帳起動exe名


    ''' <summary>
    ''' This one string serves as the default sheet name, the VBReport report name that GetDocument
    ''' later looks up, every message box caption, and the template sheet for non-lot layouts.
    ''' </summary>
    Protected Const C_XLS_SHEET_NM As String = "商品在庫一覧表"    'エクセルの管理用シートのシート名(置換用)
    ''' <summary>
    ''' In the normal layout each record takes one row, starting at template row 10, and a page ends
    ''' at row 36. KaiPage breaks once the start row reaches 36, so a page holds record offsets 0 to
    ''' 25, which is 26 records.
    ''' </summary>
    Protected Const C_DSN_START_ROW As Integer = 10
    Protected Const C_DSN_ROWS As Integer = 1
    Protected Const C_DSN_COLS As Integer = 17
    Protected Const C_DSN_PAGEROW As Integer = 36

    '20140618 @@@ ロット別追加
    Protected Const C_XLS_SHEET_NM_LOT As String = "商品在庫一覧表_ﾛｯﾄ別"    'エクセルの管理用シートのシート名(置換用)
    ''' <summary>
    ''' The lot layout uses three rows per record starting at row 11, with the page ending at row
    ''' 58. Offsets 0, 3, …, 45 start at rows 11 to 56 and end no later than row 58. Offset 48 would
    ''' end at row 61, so a page holds 16 records.
    ''' </summary>
    Protected Const C_DSN_START_ROW_LOT As Integer = 11
    Protected Const C_DSN_ROWS_LOT As Integer = 3
    Protected Const C_DSN_COLS_LOT As Integer = 17
    Protected Const C_DSN_PAGEROW_LOT As Integer = 58


    ''' <summary>
    ''' The file name starts with a backslash because SubF11Syori passes it next to gstrXlsDirNm.
    ''' The macro receives the saved path, the page row and the start row of the layout that
    ''' PrintCommon chose.
    ''' </summary>
    Public Const C_XLS_CONVERT_FILENM As String = "\FkHb_HenkanMacro.xlsm"    '変換用マクロ保管ファイル名
    Public Const C_XLS_CONVERT_MACRONM As String = "gSubConvert_FromVBReport"    '変換用マクロ実行マクロ名

    ''' <summary>
    ''' ＤＢアクセス等の失敗以外による初期化失敗時や、初期表示時など
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_mode As MyMode

    ''' <summary>
    ''' シート表示するデータセットを保持
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_ds As DataSet

    ''' <summary>
    ''' 起動するPGの起動権限（Zaidai：在庫台帳、Lotdai：ロット別在庫台帳）
    ''' </summary>
    ''' <remarks></remarks>
    Private m_nKyokaKbn_Zaidai As Integer
    ''' <summary>
    ''' Permission levels are filled once in the constructor by FK01_GetKengen. They are tested with
    ''' FK01_Kengen_CanUse just before a ledger launch, so a change in rights takes effect only
    ''' after the form is reopened.
    ''' </summary>
    Private m_nKyokaKbn_Lotdai As Integer

    ''' <summary>
    ''' 起動するPGのパス名（Zaidai：在庫台帳、Lotdai：ロット別在庫台帳）
    ''' </summary>
    ''' <remarks></remarks>
    Private m_exePath_Zaidai As String
    ''' <summary>
    ''' These launch paths are built once in the constructor. If the constructor exits early, they
    ''' stay Nothing.
    ''' </summary>
    Private m_exePath_Lotdai As String
    ''' <summary>
    ''' PrintCommon clears and rebuilds this condition line for every print run. PrintData and
    ''' KaiPage then copy it into the header of every page.
    ''' </summary>
    Private m_prtJoken As New System.Text.StringBuilder

    '20140322 Excel 改ページ対応
    Private m_outPageCount As Integer
    ''' <summary>
    ''' This is the row offset from m_Design_StartRow on the current page. It grows by m_Design_Rows
    ''' per record and goes back to 0 on each page break. m_outPageCount is 0 until PrintData writes
    ''' the first page header.
    ''' </summary>
    Private m_xlsOutRowCount As Integer

    ''' <summary>
    ''' 出力するデザインテンプレートファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Public m_ExcelTemplateNm As String

    ''' <summary>
    ''' 通常
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Design_StartRow As Integer
    ''' <summary>
    ''' PrintCommon sets these fields from either the lot constants or the normal constants.
    ''' PrintData, KaiPage, PrintKeisen and the macro call in SubF11Syori all read them, so
    ''' PrintCommon must run first.
    ''' </summary>
    Private m_Design_Rows As Integer
    Private m_Design_Cols As Integer
    Private m_Design_PageRow As Integer
    Private m_Design_ShtNm As String

    ''' <summary>
    ''' These are the spreadsheet column indexes, numbered 0 to 25. ShowData also styles cells by
    ''' raw index ranges: 2 to 7 (HinCd_Hihyoji to LotNo) and 13 to 24 (Sur_Zan_Start to
    ''' Jur_Zan_End). Inserting or reordering a member silently shifts those ranges.
    ''' </summary>
    Private Enum enmCol
        SortKey1 = 0
        SortKey2
        HinCd_Hihyoji      'A 【商品コード】 商品マスタ.表示用商品コード
        GrpCd              'B 【グループコード】 商品マスタ
        GrpNm              'C 【グループ名】 商品マスタ
        HinCd              'F 【商品コード】 商品マスタ.表示用商品コード
        HinNm              'G 【商品名】 SHOWMODE＝０　の場合：商品マスタ・商品名+SPACE+規格、SHOWMODE＝１・２の場合：商品マスタ.規格
        LotNo              'H 【管理№】 
        Lot_Renban
        LotInYmd           'J 【入庫日】 
        Sell_By_Ymd
        TanaHou            'K 【棚卸評価法】 
        Sur_Tanka          'L 【単価】 
        Sur_Zan_Start      'M 【繰越数量】数量 
        Jur_Zan_Start      'N 【繰越数量】重量 
        Sur_Sir            'O 【仕入数量】数量 
        Jur_Sir            'P 【仕入数量】重量 
        Sur_Uri            'Q 【売上数量】数量 
        Jur_Uri            'R 【売上数量】重量 
        Sur_Nyuuko         'S 【入庫数量】数量 
        Jur_Nyuuko         'T 【入庫数量】重量 
        Sur_Syukko         'U 【出庫数量】数量 
        Jur_Syukko         'V 【出庫数量】重量 
        Sur_Zan_End        'W 【残高数量】数量 
        Jur_Zan_End        'X 【残高数量】重量 
        Sur_ZanKin         'Y 【残高金額】 
        ListEnd            ' この行の数値がそのまま列数
    End Enum

    ''' <summary>
    ''' フォーム初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim retMsg As String = Space(0)    'エラータイトル
        ' iniPara is reused for each key. Every read below checks both the return code and a
        ' non-empty value before using it.
        Dim iniPara As String = Space(0)

        ' Any exception here becomes retMsg. Finally then shows it and marks the form with
        ' DialogResult.Abort.
        Try
            Me.Text = lblFrmTitle.Text
            pnl1.Visible = False
            pnl1.Dock = DockStyle.Fill

            ' The window state is read first. A stored Maximized state maximizes the form. A
            ' stored Minimized state is ignored, so the form opens at its designer size. Any other
            ' state restores width, height, top and left, each only if its own key reads back
            ' non-empty. A non-numeric value makes CInt throw into the Catch.
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "WindowState", iniPara) = 0 And iniPara <> Space(0) Then
                If iniPara = CStr(FormWindowState.Maximized) Then
                    Me.WindowState = FormWindowState.Maximized
                ElseIf iniPara <> CStr(FormWindowState.Minimized) Then
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", iniPara) = 0 And iniPara <> Space(0) Then
                        Me.Width = CInt(iniPara)
                    End If
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", iniPara) = 0 And iniPara <> Space(0) Then
                        Me.Height = CInt(iniPara)
                    End If
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenTop", iniPara) = 0 And iniPara <> Space(0) Then
                        Me.Top = CInt(iniPara)
                    End If
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", iniPara) = 0 And iniPara <> Space(0) Then
                        Me.Left = CInt(iniPara)
                    End If
                End If
            End If

            ' Preview is on unless the key reads back exactly "0". A missing key or any other
            ' value leaves the preview box checked.
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Preview", iniPara) = 0 And iniPara = "0" Then
                chkPreview.Checked = False
            Else
                chkPreview.Checked = True
            End If

            ' The template name is built from the program ID and program name. PrintCommon later
            ' checks that this file exists under gstrXlsDirNm before printing.
            m_ExcelTemplateNm = "FkHb_ListFmt" & gstrPgID & "_" & gstrPgNm & ".xlsx"

            ' Initialize runs before ReadIni, so the zero-exclusion flags and the stock state
            ' stored in the settings file overwrite the defaults.
            m_Joken.Initialize()

            ReadIni()

            'Spread
            pnl1.SendToBack()
            pnlFoot.SendToBack()
            pnlTitle.SendToBack()
            spdMain.Visible = False
            spdMain.Dock = DockStyle.Fill
            ' SetSpdDefine shows its own message, so a non-zero result simply stops construction.
            ' In that case permissions, launch paths and the report list are never set up.
            If SetSpdDefine() <> 0 Then
                Exit Sub
            End If

            '起動権限チェック （自動で起動するため、起動権限がなければ実施しない）
            '在庫台帳
            If FK01_GetKengen(C_HINDAI_PGID, gstrInpMan, m_nKyokaKbn_Zaidai, retMsg) <> 0 Then Exit Sub
            Com05_PathBuild(gstrExeDirNm, C_HINDAI_EXENAME, m_exePath_Zaidai)
            'ロット別在庫台帳
            If FK01_GetKengen(C_LOTDAI_PGID, gstrInpMan, m_nKyokaKbn_Lotdai, retMsg) <> 0 Then Exit Sub
            Com05_PathBuild(gstrExeDirNm, C_LOTDAI_EXENAME, m_exePath_Lotdai)

            '帳票種別追加
            cboTyohyo.Items.Clear()
            ' The position of each item is cast directly to TyohyoSyu in GetZanItiranData and
            ' cboTyohyo_SelectedIndexChanged. The order product, warehouse-product,
            ' warehouse-product-lot, six classification-product items, then six classification
            ' items must stay aligned with that enum.
            cboTyohyo.AddList("商品順", Space(0))
            cboTyohyo.AddList("倉庫別商品順", Space(0))
            cboTyohyo.AddList("倉庫別商品・ﾛｯﾄ順", Space(0)) '20140618 @@@ ロット順別 追加
            cboTyohyo.AddList(gstrHIN_BNR1 & "別商品順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR2 & "別商品順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR3 & "別商品順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR4 & "別商品順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR5 & "別商品順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR6 & "別商品順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR1 & "順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR2 & "順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR3 & "順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR4 & "順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR5 & "順", Space(0))
            cboTyohyo.AddList(gstrHIN_BNR6 & "順", Space(0))
            ' Index 1 selects the second item, the warehouse-by-product report, as the default.
            cboTyohyo.SelectedIndex = 1

            cboHinNarabi.SelectedIndex = 0
            cboHinNarabi2.SelectedIndex = 0

            ' The invariant culture keeps the digits fixed. The start of the period becomes the
            ' current year and month followed by "01", an eight-digit string.
            txtKikanFr.Text = Now.ToString("yyyyMM", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "01"
            ' The same year and month with day part 99 is passed to Com06_99toDD, and its result
            ' becomes the default end of the period.
            txtKikanTo.Text = Com06_99toDD(txtKikanFr.Text.Substring(0, 6) & "99")

            '賞味期限
            txtSellFr.Text = ""
            txtSellTo.Text = ""

            '倉庫は入力事業所を初期値にする
            If FK02_Search_Souko("", False, FK02.FK02Siyokbn.SiyoOn, gstrInpJigyou, -1) = 0 Then
                txtSoukoCd.Text = Trim(gusrFK02_Souko.SOUKO_CD)
            Else
                txtSoukoCd.Text = Space(0)
            End If
            txtSoukoCd.CdCheck()
            txtHinCdFr.Text = Space(0)
            txtHinCdFr.CdCheck()
            txtHinCdTo.Text = Space(0)
            txtHinCdTo.CdCheck()
        Catch ex As Exception
            ' Frame 0 of a fresh StackTrace is the current method. The message therefore ends with
            ' the declaring type and method name, a pattern every handler in this form repeats.
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_LZ11_001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim retMsg As String = Space(0)    'エラータイトル
        Try
            ' A negative result ends loading before the shortcuts are set or Init mode is entered.
            ' Finally switches to InitErr only when retMsg holds text.
            If FK01_UpdateActivePG(gstrPgID, Me.Handle, retMsg) < 0 Then Exit Sub

            CtlDef.SetShortcuts(Me, GcShortcut1, Nothing, True)

            ' Init shows the condition panel, turns off F5 to F11, and gives focus to the
            ' report-type combo.
            Call SubChangeMode(MyMode.Init)

        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Call SubChangeMode(MyMode.InitErr)
            End If
        End Try
    End Sub


    Private Sub FRM_LZ11_001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Geometry is saved as it currently is, even when the form is minimized or maximized. The
        ' constructor reads only the saved WindowState in those cases and ignores the stored
        ' sizes.
        Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "WindowState", CStr(Me.WindowState))
        Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", CStr(Me.Width))
        Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", CStr(Me.Height))
        Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenTop", CStr(Me.Top))
        Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", CStr(Me.Left))
        ' The preview flag is written as "1" or "0", matching the constructor's test for "0".
        If chkPreview.Checked = True Then
            Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Preview", "1")
        Else
            Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Preview", "0")
        End If
        ' WriteIni saves the detail settings last, so they persist even if nothing was searched in
        ' this session.
        Call WriteIni()
    End Sub

    ''' <summary>
    ''' キー押し下げイベント
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FRM_LZ11_001_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 runs a search only when no dropdown is open and the form is enabled. btnSearch_Click
        ' disables the form while it works, so holding F1 cannot start a second search.
        If CtlDef.GetCustomControlIsDroppedDown(ActiveControl) = False AndAlso Enabled = True Then
            Select Case e.KeyCode
                Case Keys.F1
                    e.Handled = True
                    btnSearch_Click(Nothing, Nothing)
            End Select
        End If
    End Sub


    ''' <summary>
    ''' シート設定処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SetSpdDefine() As Integer
        ' Prepares sheet 0 as the template that ShowData serializes for each result tab. Every
        ' setting made here is inherited by those copies. The result is RTN_OK only if all five
        ' styles were registered.
        Dim retMsg As String = Space(0)
        Dim ret As Integer = RTN_ERR
        Dim sv1 As SheetView = Nothing

        Try
            ' Each result group becomes its own sheet, so the tab strip at the bottom is the
            ' user's way to move between groups.
            spdMain.TabStripPlacement = TabStripPlacement.Bottom
            ' [Fp]Spread内でフォーカスのあるシート内のひとつのセルだけ色を変える
            SetFocusIndicator(spdMain)
            ' [Fp]Enterキー設定用のメソッド
            ChangeInputmap(spdMain)
            'Common1.SpreadInitializeを使用するかわりに、フォーカス時の不具合を修正した下二行を使用する。
            'メニュー/編集メニューを押している間で0列０行にフォーカスが移ってしまう不具合等があった
            spdMain.Sheets(0).ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
            spdMain.Sheets(0).OperationMode = FarPoint.Win.Spread.OperationMode.Normal

            '行ヘッダーは非表示
            spdMain.Sheets(0).RowHeader.Visible = False

            'セル型設定
            If AddNamedStyle_Text(spdMain, C_STYLENAME_TEXT, retMsg, 255, True, CellHorizontalAlignment.Left, CellVerticalAlignment.Center) <> 0 Then
                'retMsg表示はAddNamedStyle_Text内で行う
                Exit Try
            End If

            ' Exit Try leaves ret at RTN_ERR. Because retMsg stays empty here, Finally shows
            ' nothing more.
            If AddNamedStyle_Text(spdMain, C_STYLENAME_TEXT_RIGHT, retMsg, 255, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center) <> 0 Then
                'retMsg表示はAddNamedStyle_Text内で行う
                Exit Try
            End If
            ' The quantity style allows values up to ±9,999,999 with gKetaSUR_SYOSU_DISP decimals.
            ' ShowData also applies it to the weight columns, because they fall inside its 13 to
            ' 24 index range.
            If AddNamedStyle_Currency(spdMain, C_STYLENAME_SUR, gKetaSUR_SYOSU_DISP, _
                                  -9999999.0, 9999999.0, True, retMsg, True, True, True, _
                                  CellHorizontalAlignment.Right, CellVerticalAlignment.Center, LeadingZero.UseRegional) <> 0 Then
                'retMsg表示はAddNamedStyle_Currency内で行う
                Exit Try
            End If

            ' The unit-price style allows values up to ±999,999,999 with gKetaTANKA_SYOSU_DISP
            ' decimals.
            If AddNamedStyle_Currency(spdMain, C_STYLENAME_TANKA, gKetaTANKA_SYOSU_DISP, _
                                  -999999999.0, 999999999.0, True, retMsg, True, True, True, _
                                  CellHorizontalAlignment.Right, CellVerticalAlignment.Center, LeadingZero.UseRegional) <> 0 Then
                'retMsg表示はAddNamedStyle_Currency内で行う
                Exit Try
            End If
            ' The balance amount uses zero decimals with a much wider range of
            ' ±99,999,999,999,999.
            If AddNamedStyle_Currency(spdMain, C_STYLENAME_INTEGER, 0, _
                                  -99999999999999.0, 99999999999999.0, True, retMsg, True, True, True, _
                                  CellHorizontalAlignment.Right, CellVerticalAlignment.Center, LeadingZero.UseRegional) <> 0 Then
                'retMsg表示はAddNamedStyle_Currency内で行う
                Exit Try
            End If

            ' Hiding the sort keys, the hidden product code and the group columns here hides them
            ' in every copied sheet. The cells still hold data that spdMain_CellDoubleClick reads.
            sv1 = spdMain.Sheets(0)
            'ソートキー・商品コード(非表示項目)・グループエリアを非表示に
            sv1.Columns(enmCol.SortKey1).Visible = False
            sv1.Columns(enmCol.SortKey2).Visible = False
            sv1.Columns(enmCol.HinCd_Hihyoji).Visible = False
            sv1.Columns(enmCol.GrpCd).Visible = False
            sv1.Columns(enmCol.GrpNm).Visible = False

            ' The template is emptied and hidden so that each copy starts with no rows, and only
            ' the copies are visible after a search.
            sv1.Visible = False
            sv1.RowCount = 0

            ret = RTN_OK
        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' シート表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ShowData() As Integer
        ' Builds one visible tab per non-empty table in m_ds by copying sheet 0, then writes one
        ' row per DataRow with styles, values and total-row colours. It returns RTN_ERR if a copy
        ' fails, on an exception, or when the user cancels.
        Dim retMsg As String = Space(0)
        Dim crrRow As Integer
        Dim sv1 As SheetView = Nothing
        Dim wkSheetIndex As Integer         'ワークテーブルのシートインデックス
        Dim ret As Integer = RTN_ERR
        Dim svCopy As SheetView = Nothing   'コピー用シート

        Dim dtWk As DataTable       '読み込んだデータの入れ物
        Dim idx As Integer

        Try

            ' The headers and column visibility are changed on the template before any copy is
            ' made. Each serialized copy therefore carries the labels for the current report type.
            sv1 = spdMain.Sheets(0)
            sv1.Visible = False
            sv1.SheetName = C_XLS_SHEET_NM

            ' Classification reports title the code and name columns with the classification
            ' label. All other reports title the code column by sort order (product code or kana)
            ' and the name column as product name.
            Select Case m_Joken.Tyohyo
                Case TyohyoSyu.Bnr1
                    sv1.ColumnHeader.Cells(0, enmCol.HinCd).Text = gstrHIN_BNR1 & "ｺｰﾄﾞ"
                    sv1.ColumnHeader.Cells(0, enmCol.HinNm).Text = gstrHIN_BNR1 & "名"
                Case TyohyoSyu.Bnr2
                    sv1.ColumnHeader.Cells(0, enmCol.HinCd).Text = gstrHIN_BNR2 & "ｺｰﾄﾞ"
                    sv1.ColumnHeader.Cells(0, enmCol.HinNm).Text = gstrHIN_BNR2 & "名"
                Case TyohyoSyu.Bnr3
                    sv1.ColumnHeader.Cells(0, enmCol.HinCd).Text = gstrHIN_BNR3 & "ｺｰﾄﾞ"
                    sv1.ColumnHeader.Cells(0, enmCol.HinNm).Text = gstrHIN_BNR3 & "名"
                Case TyohyoSyu.Bnr4
                    sv1.ColumnHeader.Cells(0, enmCol.HinCd).Text = gstrHIN_BNR4 & "ｺｰﾄﾞ"
                    sv1.ColumnHeader.Cells(0, enmCol.HinNm).Text = gstrHIN_BNR4 & "名"
                Case TyohyoSyu.Bnr5
                    sv1.ColumnHeader.Cells(0, enmCol.HinCd).Text = gstrHIN_BNR5 & "ｺｰﾄﾞ"
                    sv1.ColumnHeader.Cells(0, enmCol.HinNm).Text = gstrHIN_BNR5 & "名"
                Case TyohyoSyu.Bnr6
                    sv1.ColumnHeader.Cells(0, enmCol.HinCd).Text = gstrHIN_BNR6 & "ｺｰﾄﾞ"
                    sv1.ColumnHeader.Cells(0, enmCol.HinNm).Text = gstrHIN_BNR6 & "名"
                Case Else
                    If m_Joken.HinJun = HinNarabi.Cd Then
                        sv1.ColumnHeader.Cells(0, enmCol.HinCd).Text = "商品コード"
                    Else
                        sv1.ColumnHeader.Cells(0, enmCol.HinCd).Text = "商品カナ"
                    End If
                    sv1.ColumnHeader.Cells(0, enmCol.HinNm).Text = "商品名"
            End Select

            '20140618 @@@ ロット別 表示項目追加
            If m_Joken.Tyohyo = TyohyoSyu.SoukoHinLot Then
                ' Lot number, lot sequence, receipt date and sell-by date are shown only for the
                ' lot report, and the valuation-method column is hidden there. Every other report
                ' does the reverse.
                sv1.Columns(enmCol.LotNo).Visible = True
                sv1.Columns(enmCol.Lot_Renban).Visible = True
                sv1.Columns(enmCol.LotInYmd).Visible = True
                sv1.Columns(enmCol.Sell_By_Ymd).Visible = True
                sv1.Columns(enmCol.TanaHou).Visible = False
            Else
                sv1.Columns(enmCol.LotNo).Visible = False
                sv1.Columns(enmCol.Lot_Renban).Visible = False
                sv1.Columns(enmCol.LotInYmd).Visible = False
                sv1.Columns(enmCol.Sell_By_Ymd).Visible = False
                sv1.Columns(enmCol.TanaHou).Visible = True
            End If

            sv1 = Nothing

            ' The bar's maximum is the table count, and each loop pass advances it with
            ' CountUp(2), including passes over empty tables.
            m_frmSyori.SetBarValue(m_ds.Tables.Count, 0, 0)

            ' wkSheetIndex counts only the tabs added, so it drifts from idx when tables are
            ' empty. For example, if table 1 of three is empty, table 0 goes to sheet 1 and table
            ' 2 to sheet 2. This relies on btnSearch_Click having left sheet 0 as the only sheet.
            wkSheetIndex = 0
            For idx = 0 To m_ds.Tables.Count - 1
                If m_ds.Tables(idx).Rows.Count <> 0 Then

                    dtWk = m_ds.Tables(idx)
                    wkSheetIndex = wkSheetIndex + 1

                    '追加するシートをコピーで作成
                    svCopy = Nothing
                    ' The copy is a full XML round trip of sheet 0 under the tag "CopySheet". That
                    ' duplicates styles, headers and hidden columns, which row operations alone
                    ' could not do.
                    svCopy = CType(Serializer.LoadObjectXml(GetType(SheetView), _
                            Serializer.GetObjectXml(spdMain.Sheets(0), "CopySheet"), _
                            "CopySheet"), SheetView)
                    If svCopy Is Nothing Then
                        retMsg = "シートのコピーに失敗しました"
                        Exit Try
                    End If

                    ' Hin and Bnr1 to Bnr6 sheets are named with a full-width space. Other
                    ' reports use the first row's GROUP_NM, falling back to the full-width space
                    ' when it is blank.
                    Select Case m_Joken.Tyohyo
                        Case TyohyoSyu.Hin, TyohyoSyu.Bnr1 To TyohyoSyu.Bnr6
                            'シート名は全角スペース
                            svCopy.SheetName = CheckSameSheetNm(spdMain, "　", False, 0)
                        Case Else
                            'シート名にグループ名を設定
                            If CStr(m_ds.Tables(idx).Rows(0).Item("GROUP_NM")).Trim() = "" Then
                                svCopy.SheetName = CheckSameSheetNm(spdMain, "　", False, 0)
                            Else
                                svCopy.SheetName = CheckSameSheetNm(spdMain, CStr(m_ds.Tables(idx).Rows(0).Item("GROUP_NM")), False, 0)
                            End If
                    End Select

                    ' The copy is made visible even though the template is hidden. Adding it
                    ' appends it, so it is reached below as Sheets(wkSheetIndex).
                    svCopy.Visible = True
                    spdMain.Sheets.Add(svCopy)

                    With spdMain.Sheets(wkSheetIndex)
                        Dim crrRow2 As Integer = 0

                        For crrRow = 0 To dtWk.Rows.Count - 1

                            ' Rows are added one at a time at the end. Because each copy starts
                            ' empty, crrRow2 always equals crrRow.
                            .AddRows(.RowCount, 1)

                            crrRow2 = .RowCount - 1

                            ' The range 2 to 7 covers the hidden code, group code, group name,
                            ' code, name and lot number. The range 13 to 24 covers all six
                            ' quantity and weight pairs. Unit price and amount get their own
                            ' styles afterwards.
                            .Cells(crrRow2, 2, crrRow2, 7).StyleName = C_STYLENAME_TEXT '商品コード,商品名,管理№
                            .Cells(crrRow2, enmCol.TanaHou).StyleName = C_STYLENAME_TEXT  '棚卸評価法
                            .Cells(crrRow2, enmCol.LotInYmd).StyleName = C_STYLENAME_TEXT  '入庫日
                            .Cells(crrRow2, enmCol.Sell_By_Ymd).StyleName = C_STYLENAME_TEXT  '賞味期限
                            .Cells(crrRow2, enmCol.Lot_Renban).StyleName = C_STYLENAME_TEXT_RIGHT  'Lot連番
                            .Cells(crrRow2, 13, crrRow2, 24).StyleName = C_STYLENAME_SUR    '繰越,仕入,売上,入庫,出庫,残高数量
                            .Cells(crrRow2, enmCol.Sur_Tanka).StyleName = C_STYLENAME_TANKA   '単価
                            .Cells(crrRow2, enmCol.Sur_ZanKin).StyleName = C_STYLENAME_INTEGER   '残高金額

                            ' These hidden cells hold the real product code and group code.
                            ' spdMain_CellDoubleClick reads them, so the ledger receives the code
                            ' even when the visible column shows kana.
                            .Cells(crrRow2, enmCol.HinCd_Hihyoji).Text = dtWk.Rows(crrRow).Item("HIN_CD_HIHYOJI").ToString  '商品コード
                            .Cells(crrRow2, enmCol.GrpCd).Text = dtWk.Rows(crrRow).Item("GROUP_CD").ToString    'グループコード
                            .Cells(crrRow2, enmCol.GrpNm).Text = dtWk.Rows(crrRow).Item("GROUP_NM").ToString    'グループ名
                            ' The code column shows MEISAI_CD, or HIN_KM with kana ordering.
                            ' Bnr1 to Bnr6 always show MEISAI_CD.
                            Select Case m_Joken.Tyohyo
                                Case TyohyoSyu.Hin, TyohyoSyu.SoukoHin, TyohyoSyu.SoukoHinLot, _
                                    TyohyoSyu.Bnr1Hin, TyohyoSyu.Bnr2Hin, TyohyoSyu.Bnr3Hin, _
                                    TyohyoSyu.Bnr4Hin, TyohyoSyu.Bnr5Hin, TyohyoSyu.Bnr6Hin

                                    If m_Joken.HinJun = HinNarabi.Cd Then
                                        .Cells(crrRow2, enmCol.HinCd).Text = dtWk.Rows(crrRow).Item("MEISAI_CD").ToString  '商品コード
                                    Else
                                        .Cells(crrRow2, enmCol.HinCd).Text = dtWk.Rows(crrRow).Item("HIN_KM").ToString  '商品カナ
                                    End If

                                Case Else
                                    .Cells(crrRow2, enmCol.HinCd).Text = dtWk.Rows(crrRow).Item("MEISAI_CD").ToString  'コード
                            End Select

                            ' Only MEISAI_NM is trimmed before the space and KIKAKU are appended.
                            ' PrintData trims both parts.
                            .Cells(crrRow2, enmCol.HinNm).Text = _
                                dtWk.Rows(crrRow).Item("MEISAI_NM").ToString.Trim & " " & _
                                dtWk.Rows(crrRow).Item("KIKAKU").ToString   '商品名

                            '20140618 @@@ ロット別追加
                            If m_Joken.Tyohyo = TyohyoSyu.SoukoHinLot Then
                                .Cells(crrRow2, enmCol.LotNo).Text = dtWk.Rows(crrRow).Item("LOT_NO").ToString  '管理番号
                                ' A lot sequence of 0 leaves the cell blank. A GOKEI_ROW of 0
                                ' marks a detail row, and only detail rows get the receipt and
                                ' sell-by dates, shown with slashes. CInt throws on DBNull, which
                                ' ends the method through Catch.
                                If CInt(dtWk.Rows(crrRow).Item("LOT_RENBAN")) <> 0 Then
                                    .Cells(crrRow2, enmCol.Lot_Renban).Text = dtWk.Rows(crrRow).Item("LOT_RENBAN").ToString  'Lot連番
                                End If
                                If CInt(dtWk.Rows(crrRow).Item("GOKEI_ROW")) = 0 Then
                                    .Cells(crrRow2, enmCol.LotInYmd).Text = ToYMDFormat(CStr(dtWk.Rows(crrRow).Item("LOT_IN_YMD")), FORMAT_DATE_TYPE.SLASH_YMD)  '入庫日
                                    .Cells(crrRow2, enmCol.Sell_By_Ymd).Text = ToYMDFormat(CStr(dtWk.Rows(crrRow).Item("SELL_BY_YMD")), FORMAT_DATE_TYPE.SLASH_YMD)  '賞味期限
                                End If
                            End If

                            .Cells(crrRow2, enmCol.TanaHou).Text = dtWk.Rows(crrRow).Item("TANA_HOU_NM").ToString  '棚卸評価法

                            ' Total rows leave the unit price empty, so only detail rows show a
                            ' price.
                            If CInt(dtWk.Rows(crrRow).Item("GOKEI_ROW")) = 0 Then
                                .Cells(crrRow2, enmCol.Sur_Tanka).Value = dtWk.Rows(crrRow).Item("TANKA")  '単価
                            End If
                            .Cells(crrRow2, enmCol.Sur_Zan_Start).Value = dtWk.Rows(crrRow).Item("ZEN_ZAN_SUR")  '繰越数量
                            .Cells(crrRow2, enmCol.Jur_Zan_Start).Value = dtWk.Rows(crrRow).Item("ZEN_ZAN_JUR")    '繰越重量
                            .Cells(crrRow2, enmCol.Sur_Sir).Value = dtWk.Rows(crrRow).Item("SIR_SUR") '仕入数量
                            .Cells(crrRow2, enmCol.Jur_Sir).Value = dtWk.Rows(crrRow).Item("SIR_JUR") '仕入重量
                            .Cells(crrRow2, enmCol.Sur_Uri).Value = dtWk.Rows(crrRow).Item("URI_SUR") '売上数量
                            .Cells(crrRow2, enmCol.Jur_Uri).Value = dtWk.Rows(crrRow).Item("URI_JUR") '売上重量
                            .Cells(crrRow2, enmCol.Sur_Nyuuko).Value = dtWk.Rows(crrRow).Item("NYU_SUR") '入庫数量
                            .Cells(crrRow2, enmCol.Jur_Nyuuko).Value = dtWk.Rows(crrRow).Item("NYU_JUR") '入庫重量
                            .Cells(crrRow2, enmCol.Sur_Syukko).Value = dtWk.Rows(crrRow).Item("SYU_SUR") '出庫数量
                            .Cells(crrRow2, enmCol.Jur_Syukko).Value = dtWk.Rows(crrRow).Item("SYU_JUR") '出庫重量
                            .Cells(crrRow2, enmCol.Sur_Zan_End).Value = dtWk.Rows(crrRow).Item("KON_ZAN_SUR") '残高数量
                            .Cells(crrRow2, enmCol.Jur_Zan_End).Value = dtWk.Rows(crrRow).Item("KON_ZAN_JUR") '残高重量
                            .Cells(crrRow2, enmCol.Sur_ZanKin).Value = dtWk.Rows(crrRow).Item("KON_ZAN_KIN") '残高金額

                            ' The whole row, from column 0 to the last, is coloured by its
                            ' GOKEI_ROW flag. Meisai gets light gray with blue text. Gropu and
                            ' Kaisya use the shared total colours. Any other value keeps the
                            ' default colours.
                            Select Case CType(CInt(dtWk.Rows(crrRow).Item("GOKEI_ROW")), GokeiRowFl)
                                Case GokeiRowFl.Meisai
                                    .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).BackColor = Color.LightGray
                                    .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).ForeColor = Color.Blue
                                Case GokeiRowFl.Gropu, GokeiRowFl.Kaisya
                                    .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).BackColor = gcolorGokeiBack
                                    .Cells(.RowCount - 1, 0, .RowCount - 1, .ColumnCount - 1).ForeColor = gcolorGokeiFore
                            End Select

                        Next

                        ' Freezing trailing rows keeps the totals visible while scrolling. Product
                        ' and classification reports pin one row. The other reports pin two rows
                        ' on the last table and one elsewhere, matching the two trailing total
                        ' rows that EditData_Tanka_SoukoBetu expects in the final table.
                        Select Case m_Joken.Tyohyo
                            Case TyohyoSyu.Hin, TyohyoSyu.Bnr1 To TyohyoSyu.Bnr6
                                .FrozenTrailingRowCount = 1
                            Case Else
                                If idx = m_ds.Tables.Count - 1 Then
                                    .FrozenTrailingRowCount = 2
                                Else
                                    .FrozenTrailingRowCount = 1
                                End If
                        End Select

                    End With

                End If

                ' DoEvents lets the progress form handle a Cancel click between tables. A cancel
                ' returns RTN_ERR, and the tabs already added stay in place.
                m_frmSyori.CountUp(2)

                Application.DoEvents()
                If m_frmSyori.CancelClicked = True Then
                    retMsg = "処理を中止しました。"
                    Exit Try
                End If

            Next

            ret = RTN_OK
        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' シートダブルクリック時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub spdMain_CellDoubleClick(ByVal sender As Object, ByVal e As CellClickEventArgs) Handles spdMain.CellDoubleClick

        ' Opens the product ledger, or the lot ledger for the lot report, for the double-clicked
        ' row. The ledger receives a space-separated argument list. Afterwards the method waits
        ' for the launched program to register a window handle.
        Dim wkHwnd As IntPtr
        Dim retMsg As String = Space(0)
        ' Empty values are replaced by this word so that the space-separated arguments keep fixed
        ' positions. For example, an empty warehouse is sent as "Blank", so the product code is
        ' still the next argument.
        Const wkNoVal As String = "Blank"
        Dim wkLotNo As String
        Dim wkTitle As String
        Dim wkPgId As String
        Dim wkExePath As String
        Dim wkPara As String
        Dim wkLockKey As String
        Dim wkLockNm As String
        Dim wkLockFl As Boolean
        Dim ret As Integer

        Dim wkSoukoCd As String
        Dim wkSokJigyCd As String
        Dim wkHinCd As String

        Try
            '呼び出し時の引数の仕様は 詳細設定画面の引数と同一であること

            '倉庫
            Select Case m_Joken.Tyohyo
                ' Product and classification reports have no warehouse per row, so the entered
                ' warehouse code is sent. Warehouse reports send the group code of the clicked
                ' row, which holds that row's warehouse.
                Case TyohyoSyu.Hin, TyohyoSyu.Bnr1Hin, _
                        TyohyoSyu.Bnr2Hin, TyohyoSyu.Bnr3Hin, _
                        TyohyoSyu.Bnr4Hin, TyohyoSyu.Bnr5Hin, TyohyoSyu.Bnr6Hin, _
                        TyohyoSyu.Bnr1, TyohyoSyu.Bnr2, TyohyoSyu.Bnr3, _
                        TyohyoSyu.Bnr4, TyohyoSyu.Bnr5, TyohyoSyu.Bnr6
                    wkSoukoCd = Trim(txtSoukoCd.Text)
                Case TyohyoSyu.SoukoHin, TyohyoSyu.SoukoHinLot
                    '選択行のレコードより倉庫コードを取得
                    wkSoukoCd = Trim(spdMain.ActiveSheet.Cells(e.Row, enmCol.GrpCd).Text)
                Case Else
                    wkSoukoCd = Space(0)
            End Select
            If wkSoukoCd = Space(0) Then
                wkSoukoCd = wkNoVal
            End If

            '商品コード
            wkHinCd = Trim(spdMain.ActiveSheet.Cells(e.Row, enmCol.HinCd_Hihyoji).Text)

            ' Rows with no hidden product code, such as total rows, return before the form is
            ' disabled, so nothing is launched.
            If wkHinCd = Space(0) Then
                'ここが空白の場合は詳細情報は作成されていないため必要なし
                Exit Sub
            End If

            'LotNo
            wkLotNo = Trim(spdMain.ActiveSheet.Cells(e.Row, enmCol.LotNo).Text)
            ' On non-lot sheets the lot column is empty, so "Blank" is sent. Only the lot ledger's
            ' arguments use the lot number.
            If wkLotNo = Space(0) Then
                wkLotNo = wkNoVal
            End If

            ' From here on, every exit, including the permission checks and the polling exits,
            ' passes through Finally, which enables the form again and restores the cursor.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            '倉庫マスタ参照経由事業所
            wkSokJigyCd = Space(0)
            ' The warehouse-office condition from the detail settings is sent as-is, or as "Blank"
            ' when empty.
            If m_Joken.SokJigyouCd = Space(0) Then
                wkSokJigyCd = wkNoVal
            Else
                wkSokJigyCd = m_Joken.SokJigyouCd
            End If

            Select Case m_Joken.Tyohyo
                ' The lot ledger receives the lot number before the period. The product ledger
                ' receives no lot, but appends the sell-by range. Both send the sort order as its
                ' enum number.
                Case TyohyoSyu.SoukoHinLot
                    wkTitle = "商品ﾛｯﾄ別台帳"
                    wkPgId = C_LOTDAI_PGID
                    wkExePath = m_exePath_Lotdai

                    '起動権限チェック
                    If FK01_Kengen_CanUse(m_nKyokaKbn_Lotdai) = False Then Exit Sub

                    '引数：会社コード・ユーザーＩＤ・端末種別・端末名・起動時表示・倉庫・商品・LotNo・期間・並び順・事業所
                    wkPara = gstrKaiCd & " " & gstrInpMan & " " & gstrTanmatu & " " & gstrTanmatuName & " 0 " & wkSoukoCd & " " & wkHinCd & " " & _
                        wkLotNo & " " & m_Joken.KikanFr & " " & m_Joken.KikanTo & " " & CInt(m_Joken.HinJun) & " " & wkSokJigyCd
                Case Else

                    wkTitle = "商品台帳"
                    wkPgId = C_HINDAI_PGID
                    wkExePath = m_exePath_Zaidai

                    '起動権限チェック
                    If FK01_Kengen_CanUse(m_nKyokaKbn_Zaidai) = False Then Exit Sub

                    '引数：会社コード・ユーザーＩＤ・端末種別・端末名・起動時表示・倉庫・商品・期間・並び順・事業所・賞味期限
                    wkPara = gstrKaiCd & " " & gstrInpMan & " " & gstrTanmatu & " " & gstrTanmatuName & " 0 " & wkSoukoCd & " " & wkHinCd & " " & _
                        m_Joken.KikanFr & " " & m_Joken.KikanTo & " " & CInt(m_Joken.HinJun) & " " & wkSokJigyCd & " " & _
                        m_Joken.SellFr & " " & m_Joken.SellTo
            End Select


            ' A negative result aborts. A result of 15 is treated as the target program already
            ' being shown, so the user is asked to close it first.
            ret = FK01_FncCheckHyojiPG(wkPgId, wkHwnd, retMsg)
            If ret < 0 Then Exit Sub
            If ret = 15 Then
                MessageBox.Show(wkTitle & "は表示中です。先に閉じてください", C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            '起動PGを登録
            wkLockKey = Space(0)
            wkLockNm = Space(0)
            wkLockFl = False
            ' Registration can fail in two ways. A positive result means another terminal holds
            ' the lock named in wkLockNm, and the message is replaced with one that names it. A
            ' negative result keeps whatever retMsg the call left.
            ret = FK01_FncEntry_PGID(wkPgId, wkLockKey, wkLockNm, retMsg, wkLockFl)
            If ret <> 0 Then

                If ret > 0 Then
                    retMsg = "他の端末で 『" & wkLockNm & "』 が起動されているため、" & vbCrLf & _
                            "この端末で 『" & wkTitle & "』 を起動することはできません。"
                End If

                Exit Sub
            End If

            '起動
            If System.Diagnostics.Process.Start(wkExePath, wkPara) Is Nothing Then
                retMsg = "プログラムの起動に失敗しました。" & vbCrLf & retMsg
                Exit Sub
            End If

            '台帳の起動チェック
            Dim cnt As Integer = 0
            ' Every 100 ms the table is checked for the program's handle. A result of 0 ends the
            ' wait, and 15 retries. The 51st consecutive 15 gives up silently after about 5.1
            ' seconds. The UI thread sleeps throughout, so the form stays disabled while waiting.
            While True

                Threading.Thread.Sleep(100)

                ret = ReadPgHandle(wkPgId, retMsg)

                Select Case ret
                    Case 0

                        '起動完了

                        Exit While
                    Case 15

                        cnt = cnt + 1

                        If cnt > 50 Then
                            '待ちが長すぎる場合は終了
                            Exit While
                        Else
                            Continue While
                        End If
                    Case Else

                        '異常

                        Exit Sub
                End Select

            End While

        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 when ExecuteAdapter reports a non-negative code other than Inv for a non-zero HWND
    ''' row with this program, terminal and company. It returns 15 for Inv, and -255 for an empty
    ''' ID, a negative code or an exception. Errors are shown here and also returned through
    ''' PO_ErrMsg.
    ''' </summary>
    Private Function ReadPgHandle(ByVal PI_PgId As String, ByRef PO_ErrMsg As String) As Integer
        Dim errCd As Com01Def.Com01Err
        Dim sSql As String
        Dim ds As DataSet = Nothing
        Dim acsRet As Integer = -255
        Dim CurrentMethod As System.Reflection.MethodBase = Nothing

        Try
            PO_ErrMsg = Space(0)
            PI_PgId = Trim(PI_PgId)

            PO_ErrMsg = Space(0)
            If PI_PgId = Space(0) Then
                PO_ErrMsg = "プログラムIDが指定されていません。"
                Exit Try
            End If

            sSql = Space(0)
            sSql = sSql & "SELECT HWND FROM C14_ACTIVE_PG "
            sSql = sSql & " WHERE"
            sSql = sSql & "   HWND <> 0 AND "
            ' Each value is embedded in a quoted SQL literal with single quotes doubled, so a
            ' quote inside a value cannot end the literal early.
            sSql = sSql & "   PG_ID = '" & Replace(PI_PgId, "'", "''") & "' AND "
            sSql = sSql & "   TANID = '" & Replace(gstrTanmatu, "'", "''") & "' AND "
            sSql = sSql & "   KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' "

            ds = New DataSet

            errCd = gcnnMain.ExecuteAdapter(sSql, ds, "")
            If errCd < 0 Then
                PO_ErrMsg = "起動PGテーブルの読み込みに失敗しました。"
                Exit Try
            End If

            ' The caller's polling loop treats 15 as "not yet registered" and keeps waiting. Any
            ' other non-negative code counts as the program being up.
            If errCd = Com01Def.Com01Err.Inv Then
                acsRet = 15
            Else
                acsRet = 0
            End If

        Catch ex As Exception
            CurrentMethod = (New StackTrace).GetFrame(0).GetMethod
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If PO_ErrMsg <> Space(0) Then
                MessageBox.Show(PO_ErrMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ReadPgHandle = acsRet

    End Function


    ''' <summary>
    '''在庫一覧情報を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetZanItiranData() As Integer
        ' Copies the screen inputs into m_Joken, builds the work tables, and loads m_ds for the
        ' chosen report type. When a digit count is set, it then merges rows by code prefix. It
        ' returns RTN_ERR on any failure or on cancel.
        Dim retMsg As String = Space(0)
        Dim fncRet As Integer
        Dim ret As Integer = RTN_ERR
        Try
            '--------------------------------------------------
            ' 条件指定の設定
            '--------------------------------------------------
            txtSoukoCd.CdCheck()
            txtHinCdFr.CdCheck()
            txtHinCdTo.CdCheck()

            ' Display, double-click and printing all read this snapshot rather than the controls.
            ' Inputs edited after a search have no effect until the next search, except the texts
            ' that PrintCommon reads directly.
            m_Joken.Tyohyo = CType(cboTyohyo.SelectedIndex, TyohyoSyu)
            m_Joken.HinJun = CType(cboHinNarabi.SelectedIndex, HinNarabi)
            m_Joken.HinJun2 = CType(cboHinNarabi2.SelectedIndex, HinNarabi2)
            m_Joken.KikanFr = Trim(txtKikanFr.Text)
            m_Joken.KikanTo = Trim(txtKikanTo.Text)
            m_Joken.SellFr = Trim(txtSellFr.Text)
            m_Joken.SellTo = Trim(txtSellTo.Text)
            m_Joken.SoukoCd = Trim(txtSoukoCd.Text)
            m_Joken.HinCdFr = Trim(txtHinCdFr.Text)
            m_Joken.HinCdTo = Trim(txtHinCdTo.Text)
            m_Joken.LotNo = Trim(txtLotNo.Text)

            '--------------------------------------------------
            ' ワークテーブル１の構築
            '--------------------------------------------------
            If m_Joken.Tyohyo <> TyohyoSyu.SoukoHinLot Then
                ' Work table 1 is built only for non-lot reports. The lot work table is built for
                ' every type and then copied into work table 1.
                fncRet = FncMakeWkTbl_1(retMsg)
                If fncRet <> RTN_OK Then
                    Exit Try
                End If
            End If

            '--------------------------------------------------
            ' ワークテーブル２（未出庫の在庫ロット情報）の構築　20140613 @@@ Lot
            '--------------------------------------------------
            fncRet = FncMakeWkTbl_2_Lot(retMsg)
            If fncRet <> RTN_OK Then
                Exit Try
            End If

            '--------------------------------------------------
            ' ワークテーブル１にワークテーブル２データ挿入
            '--------------------------------------------------
            fncRet = FncCopyWkTbl_To1_From2Lot(retMsg)
            If fncRet <> RTN_OK Then
                Exit Try
            End If

            ' The bar is reset to a single step for the data-fetch stage, which ends with
            ' CountUp(1).
            m_frmSyori.SetBarValue(1, 0, 0)

            ' The previous dataset is disposed before the new one replaces it. A failure after
            ' this point leaves m_ds empty rather than holding stale data.
            If Not m_ds Is Nothing Then
                m_ds.Dispose()
                m_ds = Nothing
            End If

            m_ds = New DataSet

            Select Case m_Joken.Tyohyo
                Case TyohyoSyu.Hin         ' 倉庫集計ではなく、商品単位の総合計を表示したとき
                    ret = RTN_ERR
                    fncRet = GetData_Hin(m_ds, retMsg)
                Case TyohyoSyu.SoukoHin
                    fncRet = GetData_SoukoHin(m_ds, retMsg)
                Case TyohyoSyu.SoukoHinLot
                    fncRet = GetData_SoukoHinLot(m_ds, retMsg)
                Case TyohyoSyu.Bnr1Hin, TyohyoSyu.Bnr2Hin, TyohyoSyu.Bnr3Hin, TyohyoSyu.Bnr4Hin, _
                     TyohyoSyu.Bnr5Hin, TyohyoSyu.Bnr6Hin
                    ' Bnr1Hin to Bnr6Hin map to numbers 1 to 6; for example Bnr3Hin gives (Bnr3Hin - Bnr1Hin) + 1
                    ' = 3. Bnr1 to Bnr6 use the same offset, which relies on the members being
                    ' consecutive.
                    fncRet = GetData_BnrHin((m_Joken.Tyohyo - TyohyoSyu.Bnr1Hin) + 1, m_ds, retMsg)
                Case TyohyoSyu.Bnr1 To TyohyoSyu.Bnr6
                    fncRet = GetData_Bnr((m_Joken.Tyohyo - TyohyoSyu.Bnr1) + 1, m_ds, retMsg)
            End Select

            ' Only a negative result aborts. A zero or positive result continues, and the table
            ' count is checked later in btnSearch_Click.
            If fncRet < RTN_OK Then
                Exit Try
            End If

            m_frmSyori.CountUp(1)

            Application.DoEvents()
            If m_frmSyori.CancelClicked = True Then
                retMsg = "処理を中止しました。"
                Exit Try
            End If

            '--------------------------------------------------
            ' 詳細設定の桁数指定がある場合は桁単位に集計する
            '--------------------------------------------------
            If m_Joken.Keta <> "" Then
                '商品単位の合計
                Select Case m_Joken.Tyohyo
                    ' Keta merging is skipped for the lot report and for Bnr1 to Bnr6.
                    Case TyohyoSyu.Hin, _
                         TyohyoSyu.SoukoHin, _
                         TyohyoSyu.Bnr1Hin, TyohyoSyu.Bnr2Hin, TyohyoSyu.Bnr3Hin, _
                         TyohyoSyu.Bnr4Hin, TyohyoSyu.Bnr5Hin, TyohyoSyu.Bnr6Hin

                        ' This merge runs only for product, warehouse-product and
                        ' classification-product reports. The lot report and the pure
                        ' classification reports keep their rows unmerged.
                        EditData_KetaSyukei()
                End Select
            End If

            ret = RTN_OK

        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 商品コードを指定桁数までで同一と判断し、それより下の桁が異なる行を集計する。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EditData_KetaSyukei()

        ' Within each table, consecutive rows whose HIN_CD share the first Keta characters are
        ' folded into the first row of the run. The thirteen quantity, weight and amount columns
        ' are summed, and HIN_CD is then cut to Keta characters. For example, with Keta 3, codes
        ' 10001, 10002, 20001 become 100 (two rows summed) and 200.
        Dim oldHINCD As String = "12345678901234567890"
        Dim crrRow As Integer = 0
        Dim tblIdx As Integer
        Dim lastRow As Integer

        With m_ds
            'グループコード単位にテーブルを分割
            For tblIdx = 0 To m_ds.Tables.Count - 1
                With m_ds.Tables(tblIdx)

                    ' 積み上げる行を「0」に

                    crrRow = 0
                    ' Row 0 is read without a check, so each table must hold at least one row, and
                    ' Keta must be numeric for CInt.
                    oldHINCD = Strings.Left(CStr(.Rows(0).Item("HIN_CD")), CInt(m_Joken.Keta))
                    '商品単位に行の値を集約
                    lastRow = 1
                    While lastRow < .Rows.Count
                        ' The fold stops at the first row with a blank code. Rows after it, such
                        ' as trailing totals, are left unmerged.
                        If Trim(CStr(.Rows(lastRow).Item("HIN_CD"))) = Space(0) Then
                            Exit While
                        End If

                        If oldHINCD = Strings.Left(CStr(.Rows(lastRow).Item("HIN_CD")), CInt(m_Joken.Keta)) Then
                            .Rows(crrRow).Item("ZEN_ZAN_SUR") = CDec(.Rows(crrRow).Item("ZEN_ZAN_SUR")) + CDec(.Rows(lastRow).Item("ZEN_ZAN_SUR"))         '繰越数量
                            .Rows(crrRow).Item("ZEN_ZAN_JUR") = CDec(.Rows(crrRow).Item("ZEN_ZAN_JUR")) + CDec(.Rows(lastRow).Item("ZEN_ZAN_JUR"))     '繰越重量
                            .Rows(crrRow).Item("SIR_SUR") = CDec(.Rows(crrRow).Item("SIR_SUR")) + CDec(.Rows(lastRow).Item("SIR_SUR"))         '仕入数量
                            .Rows(crrRow).Item("SIR_JUR") = CDec(.Rows(crrRow).Item("SIR_JUR")) + CDec(.Rows(lastRow).Item("SIR_JUR"))         '仕入重量
                            .Rows(crrRow).Item("URI_SUR") = CDec(.Rows(crrRow).Item("URI_SUR")) + CDec(.Rows(lastRow).Item("URI_SUR"))         '売上数量
                            .Rows(crrRow).Item("URI_JUR") = CDec(.Rows(crrRow).Item("URI_JUR")) + CDec(.Rows(lastRow).Item("URI_JUR"))     '売上重量
                            .Rows(crrRow).Item("NYU_SUR") = CDec(.Rows(crrRow).Item("NYU_SUR")) + CDec(.Rows(lastRow).Item("NYU_SUR"))         '入庫数量
                            .Rows(crrRow).Item("NYU_JUR") = CDec(.Rows(crrRow).Item("NYU_JUR")) + CDec(.Rows(lastRow).Item("NYU_JUR"))         '入庫重量
                            .Rows(crrRow).Item("SYU_SUR") = CDec(.Rows(crrRow).Item("SYU_SUR")) + CDec(.Rows(lastRow).Item("SYU_SUR"))         '出庫数量
                            .Rows(crrRow).Item("SYU_JUR") = CDec(.Rows(crrRow).Item("SYU_JUR")) + CDec(.Rows(lastRow).Item("SYU_JUR"))     '出庫重量
                            .Rows(crrRow).Item("KON_ZAN_SUR") = CDec(.Rows(crrRow).Item("KON_ZAN_SUR")) + CDec(.Rows(lastRow).Item("KON_ZAN_SUR"))     '残高数量
                            .Rows(crrRow).Item("KON_ZAN_JUR") = CDec(.Rows(crrRow).Item("KON_ZAN_JUR")) + CDec(.Rows(lastRow).Item("KON_ZAN_JUR")) '残高重量
                            .Rows(crrRow).Item("KON_ZAN_KIN") = CDec(.Rows(crrRow).Item("KON_ZAN_KIN")) + CDec(.Rows(lastRow).Item("KON_ZAN_KIN"))     '残高金額
                            ' The row is removed after being added into the anchor row. lastRow
                            ' stays the same because the next row has moved into its index.
                            .Rows.RemoveAt(lastRow)
                        Else
                            ' A differing row becomes the new anchor only when it is before the
                            ' last two rows. A differing row among the last two is stepped over,
                            ' and later comparisons keep using the old prefix.
                            If lastRow < .Rows.Count - 2 Then
                                crrRow = lastRow
                                oldHINCD = Strings.Left(CStr(.Rows(crrRow).Item("HIN_CD")), CInt(m_Joken.Keta))
                            End If
                            lastRow = lastRow + 1
                        End If
                    End While

                    ' 商品コードを桁まで書き換え
                    '単価再計算
                    For lastRow = 0 To .Rows.Count - 1
                        ' Every remaining row is cut to the prefix. A blank code stays blank.
                        .Rows(lastRow).Item("HIN_CD") = Strings.Left(CStr(.Rows(lastRow).Item("HIN_CD")), CInt(m_Joken.Keta))
                        ' The unit price is recomputed as amount divided by quantity, rounded down
                        ' to gKetaTANKA_SYOSU_DISP decimals. For example, 1000 / 3 gives 333.33
                        ' with two decimals. A zero quantity keeps the old price, which avoids
                        ' dividing by zero.
                        If CDec(.Rows(lastRow).Item("KON_ZAN_SUR")) <> 0 Then
                            .Rows(lastRow).Item("TANKA") = COM07_RoundDecimal( _
                                CDec(.Rows(lastRow).Item("KON_ZAN_KIN")) / CDec(.Rows(lastRow).Item("KON_ZAN_SUR")), gKetaTANKA_SYOSU_DISP, Com07_RoundKbn.Down, False)      '単価
                        End If
                    Next
                End With
            Next
        End With

    End Sub

    ''' <summary>
    ''' 単価計算（倉庫別）
    ''' 単価 = 残高金額 / 残高数量
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EditData_Tanka_SoukoBetu()

        ' Recomputes the unit price of the trailing total rows only: the last two rows of the
        ' final table and the last row of every other table. Each is amount over quantity, rounded
        ' down, and skipped when the quantity is DBNull or zero. The final table must have at
        ' least two rows, and the others at least one.
        Dim bytLastRow As Integer

        Dim tblIdx As Integer

        With m_ds

            'テーブル単位の商品行が対象
            For tblIdx = 0 To m_ds.Tables.Count - 1

                With m_ds.Tables(tblIdx)
                    ' 行数取得
                    If tblIdx = m_ds.Tables.Count - 1 Then
                        '最終テーブルは最後の２行が合計行
                        bytLastRow = .Rows.Count - 2
                        If Not IsDBNull(.Rows(bytLastRow).Item("KON_ZAN_SUR")) AndAlso _
                            CDec(.Rows(bytLastRow).Item("KON_ZAN_SUR")) <> 0 Then
                            .Rows(bytLastRow).Item("TANKA") = COM07_RoundDecimal( _
                                            CDec(.Rows(bytLastRow).Item("KON_ZAN_KIN")) / CDec(.Rows(bytLastRow).Item("KON_ZAN_SUR")), _
                                            gKetaTANKA_SYOSU_DISP, Com07_RoundKbn.Down, False)      '単価
                        End If

                        bytLastRow = .Rows.Count - 1
                        If Not IsDBNull(.Rows(bytLastRow).Item("KON_ZAN_SUR")) AndAlso _
                            CDec(.Rows(bytLastRow).Item("KON_ZAN_SUR")) <> 0 Then
                            .Rows(bytLastRow).Item("TANKA") = COM07_RoundDecimal( _
                                            CDec(.Rows(bytLastRow).Item("KON_ZAN_KIN")) / CDec(.Rows(bytLastRow).Item("KON_ZAN_SUR")), _
                                            gKetaTANKA_SYOSU_DISP, Com07_RoundKbn.Down, False)      '単価
                        End If

                    Else
                        bytLastRow = .Rows.Count - 1

                        If Not IsDBNull(.Rows(bytLastRow).Item("KON_ZAN_SUR")) AndAlso _
                            CDec(.Rows(bytLastRow).Item("KON_ZAN_SUR")) <> 0 Then
                            .Rows(bytLastRow).Item("TANKA") = COM07_RoundDecimal( _
                                            CDec(.Rows(bytLastRow).Item("KON_ZAN_KIN")) / CDec(.Rows(bytLastRow).Item("KON_ZAN_SUR")), _
                                            gKetaTANKA_SYOSU_DISP, Com07_RoundKbn.Down, False)      '単価
                        End If

                    End If

                End With

            Next

        End With

    End Sub


    ''' <summary>
    ''' 単価の計算
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EditData_Tanka()

        ' Recomputes the unit price of every row. Rows valued by warehouse moving average or lot
        ' cost are rounded by their KNG_HSU_FL setting. Total rows of other methods are rounded
        ' down. All other rows keep their fetched price.
        Dim tblIdx As Integer
        For tblIdx = 0 To m_ds.Tables.Count - 1
            With m_ds.Tables(tblIdx)
                For lastRow = 0 To .Rows.Count - 1
                    '単価再計算
                    If Not IsDBNull(.Rows(lastRow).Item("KON_ZAN_SUR")) AndAlso _
                        CDec(.Rows(lastRow).Item("KON_ZAN_SUR")) <> 0 AndAlso _
                        (CStr(.Rows(lastRow).Item("TANA_HOU_NM")) = "倉庫移動平均" Or _
                         CStr(.Rows(lastRow).Item("TANA_HOU_NM")) = "ﾛｯﾄ原価") Then
                        ' KNG_HSU_FL is compared with the enum's member name, as ToString gives
                        ' it. The column must therefore hold text such as "Up" or "UpDown". Any
                        ' other value, including a number, falls to rounding down.
                        If .Rows(lastRow).Item("KNG_HSU_FL").ToString = genmKngHsuFl.Up.ToString Then
                            '20140527 単価端数処理対応
                            .Rows(lastRow).Item("TANKA") = COM07_RoundDecimal( _
                            CDec(.Rows(lastRow).Item("KON_ZAN_KIN")) / CDec(.Rows(lastRow).Item("KON_ZAN_SUR")), gKetaTANKA_SYOSU_DISP, Com07_RoundKbn.Up, False)      '単価

                        ElseIf .Rows(lastRow).Item("KNG_HSU_FL").ToString = genmKngHsuFl.UpDown.ToString Then
                            .Rows(lastRow).Item("TANKA") = COM07_RoundDecimal( _
                            CDec(.Rows(lastRow).Item("KON_ZAN_KIN")) / CDec(.Rows(lastRow).Item("KON_ZAN_SUR")), gKetaTANKA_SYOSU_DISP, Com07_RoundKbn.UpDown, False)      '単価
                        Else
                            .Rows(lastRow).Item("TANKA") = COM07_RoundDecimal( _
                            CDec(.Rows(lastRow).Item("KON_ZAN_KIN")) / CDec(.Rows(lastRow).Item("KON_ZAN_SUR")), gKetaTANKA_SYOSU_DISP, Com07_RoundKbn.Down, False)      '単価
                        End If

                    ElseIf CInt(.Rows(lastRow).Item("GOKEI_ROW")) <> 0 AndAlso _
                        Not IsDBNull(.Rows(lastRow).Item("KON_ZAN_SUR")) AndAlso _
                        CDec(.Rows(lastRow).Item("KON_ZAN_SUR")) <> 0 Then

                        '20140616 @@@ ロット別 小計行の単価を再計算
                        .Rows(lastRow).Item("TANKA") = COM07_RoundDecimal( _
                            CDec(.Rows(lastRow).Item("KON_ZAN_KIN")) / CDec(.Rows(lastRow).Item("KON_ZAN_SUR")), gKetaTANKA_SYOSU_DISP, Com07_RoundKbn.Down, False)      '単価

                    End If

                Next
            End With
        Next

    End Sub


    ''' <summary>
    ''' シート内容を印刷する
    ''' </summary>
    ''' <param name="PI_ForExcel">Excelへの出力を行う場合 True</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrintData(ByVal PI_ForExcel As Boolean) As Integer

        ' Writes every non-empty table into the VBReport template that PrintCommon chose. The
        ' first table's header goes onto the page already open, and each later table starts a new
        ' page. Within a table, pages break when full.
        Dim retMsg As String = Space(0)
        Dim dt As DataTable
        Dim crrRow As Integer
        Dim ret As Integer = RTN_ERR
        Try
            With XlsxReport1

                ' The maximum is taken from the table count, and each table pass advances it with
                ' CountUp(0).
                m_frmSyori.SetBarValue(m_ds.Tables.Count - 1, 0, 0)

                '帳票オープン
                .FileName = gstrXlsDirNm & "\" & m_ExcelTemplateNm

                ' The report is opened under C_XLS_SHEET_NM, which is the same name SubF10Syori
                ' and SubF11Syori later pass to GetDocument. The first page uses the layout sheet
                ' in m_Design_ShtNm.
                .Report.Start(C_XLS_SHEET_NM)
                .Report.File()
                .Page.Start(m_Design_ShtNm, "1")

                '2014/03/04 改ページ
                .Page.Repeat(1, m_Design_PageRow)
                '各シートにデータを書き込む
                m_xlsOutRowCount = 0
                m_outPageCount = 0

                For i As Integer = 0 To m_ds.Tables.Count - 1

                    dt = m_ds.Tables(i)
                    If dt.Rows.Count <> 0 Then

                        ' The first data sheet writes its header straight onto the open page. The
                        ' sheet-name marker is written only for Excel output.
                        If m_outPageCount = 0 Then
                            'この枚が１枚目の場合
                            m_outPageCount = 1
                            'データあり
                            .Cell("**会社コード", 0, 0).Value = gstrKaiCd
                            .Cell("**会社略名", 0, 0).Value = gstrKaiRyk '会社略名
                            .Cell("**条件", 0, 0).Value = m_prtJoken.ToString
                            .Cell("**作成日", 0, 0).Value = Now.ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "作成"
                            .Cell("**グループコード", 0, 0).Value = dt.Rows(0).Item("GROUP_CD")        '並び順が「商品台帳」以外の場合使用
                            .Cell("**グループ略名", 0, 0).Value = dt.Rows(0).Item("GROUP_NM")        '並び順が「商品台帳」以外の場合使用
                            If m_Joken.HinJun = HinNarabi.Cd Then
                                .Cell("**商品コードタイトル", 0, 0).Value = "商品コード"
                            Else
                                .Cell("**商品コードタイトル", 0, 0).Value = "商品カナ"
                            End If
                            .Cell("**商品名タイトル", 0, 0).Value = "商品名"

                            If PI_ForExcel = True Then
                                ' In Excel mode, each group's name is written into this marker.
                                ' SubF11Syori's conversion macro can then split the pages into
                                ' sheets named after the groups.
                                .Cell("**エクセル出力時改シート名", 0, 0).Value = dt.Rows(0).Item("GROUP_NM")  'グループ名を参照して改シート名を変更
                            End If

                        Else
                            'この枚が既にデータ書き込み済みのシートの場合
                            KaiPage(CStr(dt.Rows(0).Item("GROUP_CD")), CStr(dt.Rows(0).Item("GROUP_NM")), True, PI_ForExcel)
                        End If

                        For j As Integer = 0 To dt.Rows.Count - 1

                            ' This call breaks the page only when the next record would not fit.
                            ' It must come before crrRow is read, because a break resets
                            ' m_xlsOutRowCount to 0.
                            KaiPage(CStr(dt.Rows(j).Item("GROUP_CD")), CStr(dt.Rows(j).Item("GROUP_NM")), False, False)
                            crrRow = m_xlsOutRowCount

                            ' The third argument is the offset from the named template cell, so
                            ' crrRow places the record. Formats are set per record because each
                            ' record lands on fresh cells.
                            .Cell("**単価", 0, crrRow).Attr.Format = gstrFmtTankaSyosuDisp
                            .Cell("**繰越数量", 0, crrRow).Attr.Format = gstrFmtSurSyosuDisp
                            .Cell("**仕入数量", 0, crrRow).Attr.Format = gstrFmtSurSyosuDisp
                            .Cell("**売上数量", 0, crrRow).Attr.Format = gstrFmtSurSyosuDisp
                            .Cell("**入庫数量", 0, crrRow).Attr.Format = gstrFmtSurSyosuDisp
                            .Cell("**出庫数量", 0, crrRow).Attr.Format = gstrFmtSurSyosuDisp
                            .Cell("**残高数量", 0, crrRow).Attr.Format = gstrFmtSurSyosuDisp

                            .Cell("**繰越重量", 0, crrRow).Attr.Format = gstrFmtJurSyosuDisp
                            .Cell("**仕入重量", 0, crrRow).Attr.Format = gstrFmtJurSyosuDisp
                            .Cell("**売上重量", 0, crrRow).Attr.Format = gstrFmtJurSyosuDisp
                            .Cell("**入庫重量", 0, crrRow).Attr.Format = gstrFmtJurSyosuDisp
                            .Cell("**出庫重量", 0, crrRow).Attr.Format = gstrFmtJurSyosuDisp
                            .Cell("**残高重量", 0, crrRow).Attr.Format = gstrFmtJurSyosuDisp

                            .Cell("**残高金額", 0, crrRow).Attr.Format = "#,##0"

                            ' Data1用
                            .Cell("**商品コード", 0, crrRow).Value = dt.Rows(j).Item("MEISAI_CD") '商品コード
                            ' Unlike the screen, both the name and the specification are trimmed
                            ' here.
                            .Cell("**商品名", 0, crrRow).Value = CStr(dt.Rows(j).Item("MEISAI_NM")).Trim & " " & CStr(dt.Rows(j).Item("KIKAKU")).Trim '商品名
                            .Cell("**棚卸評価法", 0, crrRow).Value = dt.Rows(j).Item("TANA_HOU_NM")

                            ' The lot layout also receives the lot number and sequence. Only
                            ' detail rows get dates, in the dotted two-digit-year format, while
                            ' the screen uses slashes.
                            If m_Joken.Tyohyo = TyohyoSyu.SoukoHinLot Then
                                ' - Data2用
                                .Cell("**LOTNo", 0, crrRow).Value = dt.Rows(j).Item("LOT_NO") 'Lot
                                If CInt(dt.Rows(j).Item("LOT_RENBAN")) <> 0 Then
                                    .Cell("**LOT連番", 0, crrRow).Value = dt.Rows(j).Item("LOT_RENBAN") 'Lot連番
                                End If
                                If CInt(dt.Rows(j).Item("GOKEI_ROW")) = 0 Then
                                    .Cell("**入庫日", 0, crrRow).Value = ToYMDFormat(CStr(dt.Rows(j).Item("LOT_IN_YMD")), FORMAT_DATE_TYPE.DOT_YMD_2Y) '入庫日
                                    .Cell("**賞味期限", 0, crrRow).Value = ToYMDFormat(CStr(dt.Rows(j).Item("SELL_BY_YMD")), FORMAT_DATE_TYPE.DOT_YMD_2Y) '賞味期限
                                End If
                            End If

                            ' - Data3用
                            If CInt(dt.Rows(j).Item("GOKEI_ROW")) = 0 Then
                                .Cell("**単価", 0, crrRow).Value = dt.Rows(j).Item("TANKA") '単価
                            End If
                            ' - Data4用
                            .Cell("**繰越数量", 0, crrRow).Value = dt.Rows(j).Item("ZEN_ZAN_SUR") '繰越数量
                            ' - Data5用
                            .Cell("**仕入数量", 0, crrRow).Value = dt.Rows(j).Item("SIR_SUR") '仕入数量
                            ' - Data6用
                            .Cell("**売上数量", 0, crrRow).Value = dt.Rows(j).Item("URI_SUR") '売上数量
                            ' - Data7用
                            .Cell("**入庫数量", 0, crrRow).Value = dt.Rows(j).Item("NYU_SUR") '入庫数量
                            ' - Data8用
                            .Cell("**出庫数量", 0, crrRow).Value = dt.Rows(j).Item("SYU_SUR") '出庫数量
                            ' - Data9用
                            .Cell("**残高数量", 0, crrRow).Value = dt.Rows(j).Item("KON_ZAN_SUR") '残高数量
                            ' - Data10用
                            .Cell("**繰越重量", 0, crrRow).Value = dt.Rows(j).Item("ZEN_ZAN_JUR") '繰越重量
                            ' - Data11用
                            .Cell("**仕入重量", 0, crrRow).Value = dt.Rows(j).Item("SIR_JUR") '仕入重量
                            ' - Data12用
                            .Cell("**売上重量", 0, crrRow).Value = dt.Rows(j).Item("URI_JUR") '売上重量
                            ' - Data13用
                            .Cell("**入庫重量", 0, crrRow).Value = dt.Rows(j).Item("NYU_JUR") '入庫重量
                            ' - Data14用
                            .Cell("**出庫重量", 0, crrRow).Value = dt.Rows(j).Item("SYU_JUR") '出庫重量
                            ' - Data15用
                            .Cell("**残高重量", 0, crrRow).Value = dt.Rows(j).Item("KON_ZAN_JUR") '残高重量
                            ' - Data16用
                            .Cell("**残高金額", 0, crrRow).Value = dt.Rows(j).Item("KON_ZAN_KIN") '残高金額

                            '合計行は太字
                            If CInt(dt.Rows(j).Item("GOKEI_ROW")) <> 0 Then
                                Dim crrRow1 As Integer = m_Design_StartRow + m_xlsOutRowCount - 1
                                .Pos(1, crrRow1, m_Design_Cols, crrRow1 + (m_Design_Rows - 1)).Attr.FontStyle = AdvanceSoftware.VBReport8.FontStyle.Bold
                            End If

                            '2014/03/13 行の枠を書き込み
                            If PrintKeisen() < 0 Then
                                Exit Try
                            End If
                            ' The offset advances by the rows one record uses: 1 in the normal
                            ' layout and 3 in the lot layout.
                            m_xlsOutRowCount += m_Design_Rows
                        Next j
                    End If

                    m_frmSyori.CountUp(0)

                    Application.DoEvents()
                    If m_frmSyori.CancelClicked = True Then
                        retMsg = "処理を中止しました。"
                        Exit Try
                    End If
                Next i

                ' The normal path closes the page and the report. Finally closes them again inside
                ' a Try that swallows errors, so an exception part-way through still ends the
                ' report.
                .Page.End()

                .Report.End()
            End With

            ret = RTN_OK

        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            'エラーも含め出力中の帳票を閉じる
            Try
                XlsxReport1.Page.End()
                XlsxReport1.Report.End()
            Catch ex As Exception
            End Try
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return ret
    End Function


    '20140322 Excel 改ページ対応 ここから
    Private Function KaiPage(ByVal PI_GroupCd As String, ByVal PI_GroupRm As String, _
                             ByVal PI_MustKaiPage As Boolean, ByVal PI_ReplaceKaiSheetNm As Boolean) As Boolean
        ' Breaks to a new page when forced, or when the next record would start at or past
        ' m_Design_PageRow, or would end past it. The header is then rewritten for the new group
        ' and the offset reset to 0. It returns True only when it broke.
        Dim ret As Boolean = False
        ' This is the template row where the next record would start. In the normal layout, offset
        ' 26 gives 36.
        Dim wkDataStartRow As Integer = m_xlsOutRowCount + m_Design_StartRow

        With XlsxReport1
            ' For the normal layout, the second test ends a page after 26 records. For the lot
            ' layout, offset 48 starts at 59, which fails both tests, while offset 45 starts at 56
            ' and ends at 58, which still fits.
            If PI_MustKaiPage = True Or _
                wkDataStartRow >= m_Design_PageRow Or _
                wkDataStartRow + (m_Design_Rows - 1) > m_Design_PageRow Then

                '改頁および次ページ繰り返し開始
                .Page.Next(True)
                ' Each new page repeats the same 1 to m_Design_PageRow range that PrintData set up
                ' for the first page.
                .Page.Repeat(1, m_Design_PageRow)

                'ヘッダを書き込む
                .Cell("**会社コード", 0, 0).Value = gstrKaiCd
                .Cell("**会社略名", 0, 0).Value = gstrKaiRyk

                .Cell("**条件", 0, 0).Value = m_prtJoken.ToString
                .Cell("**作成日", 0, 0).Value = Now.ToString("yyyy/MM/dd", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "作成"
                .Cell("**グループコード", 0, 0).Value = PI_GroupCd        '並び順が「商品台帳」以外の場合使用
                .Cell("**グループ略名", 0, 0).Value = PI_GroupRm        '並び順が「商品台帳」以外の場合使用
                .Cell("**商品コードタイトル", 0, 0).Value = "商品コード"
                .Cell("**商品名タイトル", 0, 0).Value = "商品名"

                ' The sheet-name marker is written only on forced breaks for Excel output.
                ' PrintData's per-row calls pass False, so pages within a group keep their group's
                ' name.
                If PI_ReplaceKaiSheetNm = True Then
                    .Cell("**エクセル出力時改シート名", 0, 0).Value = PI_GroupRm  'グループ名を参照して改シート名を変更
                End If

                ' The offset restarts on the new page, so the next record goes to
                ' m_Design_StartRow. m_outPageCount counts the pages opened.
                m_xlsOutRowCount = 0
                m_outPageCount += 1
                ret = True

            End If
        End With

        Return ret
    End Function
    '20140322 Excel 改ページ対応 ここまで

    Private Function PrintKeisen() As Integer
        ' Draws thin black borders around the record block at the current offset: columns 1 to
        ' m_Design_Cols, and rows from m_Design_StartRow+m_xlsOutRowCount-1 through m_Design_Rows
        ' rows. In the lot layout, offset 3 gives rows 13 to 15.
        Dim retMsg As String = Space(0)
        Dim ret As Integer = RTN_ERR

        Try
            With XlsxReport1

                Dim llyn As AdvanceSoftware.VBReport8.BorderStyle = AdvanceSoftware.VBReport8.BorderStyle.ThinLine
                Dim lTitleg As Integer = 1
                Dim lTitlep As Integer = m_Design_StartRow + m_xlsOutRowCount - 1
                Dim lTitleSg As Integer = lTitleg + m_Design_Cols - 1
                Dim lTitleSp As Integer = lTitlep + (m_Design_Rows - 1)

                '行の枠を書き込み
                .Pos(lTitleg, lTitlep, lTitleSg, lTitleSp).Attr.LineRight(llyn, xlColor.BLACK)
                '上線
                .Pos(lTitleg, lTitlep, lTitleSg, lTitlep).Attr.LineTop(llyn, xlColor.BLACK)
                '下線
                .Pos(lTitleg, lTitleSp, lTitleSg, lTitleSp).Attr.LineBottom(llyn, xlColor.BLACK)
                '左線
                .Pos(lTitleg, lTitlep, lTitleg, lTitleSp).Attr.LineLeft(llyn, xlColor.BLACK)
                '右線
                .Pos(lTitleSg, lTitlep, lTitleSg, lTitleSp).Attr.LineRight(llyn, xlColor.BLACK)
            End With

            ret = RTN_OK
        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' 帳票作成時のエラーをユーザーに報告するかを判定する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub XlsxReport1_Error(ByVal sender As Object, ByVal e As AdvanceSoftware.VBReport8.ReportErrorEventArgs) Handles XlsxReport1.Error

        ' Whether a report error reaches the user is decided entirely by Com02_JudgeVBReportError.
        Com02_JudgeVBReportError(XlsxReport1, e)

    End Sub


    ''' <summary>
    ''' 詳細設定ボタン押下時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnSyosai_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyosai.Click
        ' Opens the detail-settings dialog modally. OK starts a new search at once, so the new
        ' settings take effect immediately. The dialog is disposed in Finally.
        Dim retMsg As String = Space(0)
        Dim dlg As FRM_LZ11_002 = Nothing
        Try
            dlg = New FRM_LZ11_002

            If dlg.ShowDialog(Me) = DialogResult.OK Then
                Call btnSearch_Click(Nothing, Nothing)
            End If
        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
            Me.Enabled = True
            Me.Cursor = Cursors.Default
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            If dlg IsNot Nothing Then
                dlg.Dispose()
                dlg = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 集計ボタン押下時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' Runs a full search, then displays the result. The steps are: validate, clear the old
        ' tabs, fetch into m_ds, and build one tab per group. Hyoji mode, which enables printing
        ' and export, is reached only when every step succeeds.
        Dim retMsg As String = Space(0)
        Dim idx As Integer

        Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' FncErrCheck has already shown its message and focused the bad control, so this path
            ' just returns.
            If FncErrCheck() < 0 Then
                'エラー時は処理終了
                Exit Sub
            End If


            ' Every sheet after the template is deleted by removing index 1 repeatedly. The loop
            ' bound is evaluated once, so it runs once for each sheet beyond the template.
            spdMain.Visible = False

            'シートオブジェクトのクリアは spdMain.Sheets(0)以外を削除
            For idx = 1 To spdMain.Sheets.Count - 1
                'spdMain.Sheets(0).Rows.Removeは行のみしか削除できないため、シートごと削除する
                spdMain.Sheets.RemoveAt(1)
            Next

            '処理開始メッセージの表示
            m_frmSyori = New FRM_COM09_001(Me, True, "ワーク１作成中", "データ取得中", "データ表示中")
            m_frmSyori.SetBarValue(1, 0, 0)

            If GetZanItiranData() < 0 Then
                'エラー時は処理終了
                Exit Sub
            End If

            ' A dataset can have tables that are all empty. That case is not stopped here, so
            ' ShowData adds no tabs and the else branch below shows the empty template.
            If m_ds.Tables.Count = 0 Then
                retMsg = "集計結果は０件でした。"
                'エラー時は処理終了
                Exit Sub
            End If

            '一覧データ出力
            If ShowData() < 0 Then
                'エラー時は処理終了
                Exit Sub
            End If

            '//一覧を先頭に
            If spdMain.Sheets.Count > 1 Then
                ' The first result tab is shown scrolled to the top-left, and then focus is placed
                ' on cell 0,0.
                spdMain.ActiveSheet = spdMain.Sheets(1)
                spdMain.ActiveSheet.SetActiveCell(0, 1)
                spdMain.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left)
                spdMain.ActiveSheet.SetActiveCell(0, 0)
                spdMain.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
            Else
                ' With no result tabs, the template sheet is made visible so that the grid is not
                ' blank.
                spdMain.Sheets(0).Visible = True
                spdMain.ActiveSheet = spdMain.Sheets(0)
            End If

            '最前面へ移動
            spdMain.Visible = True

            FK01_FncToTopGamen(Me.Handle, retMsg)


            ' The progress form is closed here on success. Finally closes it on every error path.
            m_frmSyori.Close()
            m_frmSyori = Nothing

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            ' Hyoji enables F10 and F11 only now, so printing and export require a completed
            ' search.
            Call SubChangeMode(MyMode.Hyoji)

        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            Try

                If m_frmSyori IsNot Nothing Then
                    FK01_FncToTopGamen(Me.Handle, Space(0))
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If

            Catch exIg As Exception
                '無視
            End Try

            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try


    End Sub

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns>エラー有りの場合-1</returns>
    ''' <remarks></remarks>
    Private Function FncErrCheck() As Integer
        ' Checks the inputs in order and stops at the first problem: missing period, reversed
        ' period, reversed sell-by range, reversed product range. It focuses the field and shows
        ' the message, then returns RTN_ERR. Ranges are compared as strings, which orders the
        ' fixed-width digit dates correctly, and only when both ends are filled.
        Dim retMsg As String = Space(0)
        Dim ret As Integer = RTN_ERR

        Try

            If Trim(txtKikanFr.Text) = Space(0) Then
                ActiveControl = txtKikanFr

                retMsg = "期間を指定してください"

            ElseIf Trim(txtKikanTo.Text) = Space(0) Then
                ActiveControl = txtKikanTo

                retMsg = "期間を指定してください"
            ElseIf (Trim(txtKikanFr.Text) <> Space(0) And Trim(txtKikanTo.Text) <> Space(0)) AndAlso _
                    txtKikanFr.Text > txtKikanTo.Text Then

                ActiveControl = txtKikanTo

                retMsg = "期間の範囲指定が不正です"

            ElseIf (Trim(txtSellFr.Text) <> Space(0) And Trim(txtSellTo.Text) <> Space(0)) AndAlso _
                    txtSellFr.Text > txtSellTo.Text Then

                ActiveControl = txtSellTo

                retMsg = "賞味期限の範囲指定が不正です"

            ElseIf (Trim(txtHinCdFr.Text) <> Space(0) And Trim(txtHinCdTo.Text) <> Space(0)) AndAlso _
                    txtHinCdFr.Text > txtHinCdTo.Text Then

                ActiveControl = txtHinCdFr

                retMsg = "商品の範囲指定が不正です"

            Else

                ret = RTN_OK

                Exit Try
            End If

            ' The form is enabled again before the message box, because btnSearch_Click returns
            ' without doing so on this path.
            Me.Enabled = True
            Me.Cursor = Cursors.Default

            MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' Clearing the message stops Finally from showing it a second time.
            retMsg = Space(0)


        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        FncErrCheck = ret

    End Function

    '===============================================================================
    '   Modulｅ Name    :   SubChangeMode
    '   Action          :   フォームの状態を検索前と後で切り替える
    '   Parameter
    '       PI_Mode     :   今の状態
    '
    '===============================================================================
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)
        ' Switches the panel, the function-key buttons and the focus for the given mode. F10 and
        ' F11 are usable only in Hyoji. An unknown mode shows an error, but it is still stored in
        ' m_mode.
        Dim retMsg As String = Space(0)
        Try

            Select Case PI_Mode
                Case MyMode.InitErr
                    '初期化一番最初のエラーの場合

                    pnl1.Visible = False

                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                Case MyMode.Init

                    pnl1.Visible = True

                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                    ActiveControl = cboTyohyo

                Case MyMode.Hyoji

                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Call SyoriBtnChg(FRM_COM01_001.SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)

                    spdMain.Visible = True

                    ActiveControl = spdMain


                Case Else
                    retMsg = "入力パラメータが不正です。" & vbNewLine & _
                            "PI_Mode = " & CInt(PI_Mode) & _
                            "  SubChangeModeプロシージャ"
            End Select

            ' The mode is recorded after the switch has run, for both valid and invalid values.
            m_mode = PI_Mode

        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    '===============================================================================
    '   Modulｅ Name    :   SubF5Syori
    '   Action          :   F5ボタン処理
    '===============================================================================
    Protected Overrides Sub SubF5Syori()

    End Sub

    '===============================================================================
    '   Modulｅ Name    :   SubF6Syori
    '   Action          :   F6ボタン処理
    '===============================================================================
    Protected Overrides Sub SubF6Syori()

    End Sub

    '===============================================================================
    '   Modulｅ Name    :   SubF8Syori
    '   Action          :   F8ボタン処理
    '===============================================================================
    Protected Overrides Sub SubF8Syori()

    End Sub

    '===============================================================================
    '   Modulｅ Name    :   SubF9Syori
    '   Action          :   F9ボタン処理
    '===============================================================================
    Protected Overrides Sub SubF9Syori()

    End Sub


    '===============================================================================
    '   Modulｅ Name    :   SubF10Syori
    '   Action          :   F10ボタン処理
    '===============================================================================
    Protected Overrides Sub SubF10Syori()

        ' Prints the current result or shows it in preview. The system default printer is switched
        ' to the chosen printer while printing, and Finally sets it back to gstrDefaultPrinterNm
        ' on every path.
        Dim retMsg As String = Space(0)

        Try

            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            Dim selectPrinter As String = Space(0)
            Dim useWPFPrinter As Boolean = False
            Dim defPrinter As String = Space(0)

            ' The last printer is read from the settings file. Com02_CheckWanPrinter returns it if
            ' usable, or an empty string, and reports the default printer through defPrinter.
            Call Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "ZenkaiPrinterName", selectPrinter)

            Dim usePrinter As String = Space(0)
            usePrinter = Com02_CheckWanPrinter(selectPrinter, defPrinter, useWPFPrinter)
            If usePrinter = Space(0) Then
                usePrinter = defPrinter
                ' With no usable printer, only direct printing is refused. Preview still opens,
                ' with an empty printer name.
                If chkPreview.Checked = False And usePrinter = Space(0) Then
                    MessageBox.Show("使えるプリンタがありませんでした。印刷を中止します" & vbCrLf & "プリンタを設定してください", _
                    C_XLS_SHEET_NM, _
                    MessageBoxButtons.OK)
                    Exit Sub
                End If
            End If
            FK01_SetDefaultPrinter(usePrinter)

            ' PrintCommon builds the document in XlsxReport1. On failure its message is in retMsg,
            ' and Finally shows it.
            If PrintCommon(False, retMsg) < 0 Then
                Exit Sub
            End If

            ' The document is fetched by the same name PrintData used for Report.Start. The path
            ' under the temp folder is handed to the preview form.
            Using frmPreview As New FRM_COM01_Preview(C_XLS_SHEET_NM, gstrMyTmpDirNm & "\" & "商品在庫一覧表", usePrinter)
                frmPreview.SetDocument(XlsxReport1.GetDocument(C_XLS_SHEET_NM))

                If chkPreview.Checked = True Then
                    'プレビュー画面から「印刷ボタン」によるダイレクト印刷はオプションで制御中。
                    frmPreview.ShowDialog(Me)
                Else
                    'ダイレクト印刷ありの場合
                    frmPreview.PrintDirect()
                End If
            End Using

        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally

            FK01_SetDefaultPrinter(gstrDefaultPrinterNm) '/////システムデフォルトプリンタ設定を元に戻す

            Try
                ' PrintCommon closes its progress form only on success. This closes the one left
                ' open after a failure.
                If m_frmSyori IsNot Nothing Then
                    FK01_FncToTopGamen(Me.Handle, Space(0))
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If

            Catch exIg As Exception
                '無視
            End Try

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    Protected Overrides Sub SubF11Syori()

        ' Exports the result to a chosen .xlsx path, then runs the conversion macro on it and
        ' opens the file.
        Dim retMsg As String = Space(0)

        Try


            ' Before a search, the active sheet is the empty template, so this stops export when
            ' nothing has been searched.
            If spdMain.ActiveSheet.RowCount = 0 Then
                retMsg = "出力するデータがありません"
                Exit Sub
            End If

            Dim wkPath As String = Space(0)

            If COM08_ShowOpenFileDialog("保存先のファイルを指定してください", _
                       "商品在庫一覧表.xlsx", gstrMyTmpDirNm, wkPath, retMsg) < 0 Then
                Exit Sub
            End If

            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' True makes PrintData write each group's name into the sheet-name marker for the
            ' macro.
            If PrintCommon(True, retMsg) < 0 Then
                Exit Sub
            End If

            ' The preview form is used only to write the document to wkPath. It is never shown
            ' here.
            Using frmPreview As New FRM_COM01_Preview(C_XLS_SHEET_NM, wkPath, "")

                frmPreview.SetDocument(XlsxReport1.GetDocument(C_XLS_SHEET_NM))

                frmPreview.ExcelOutDirect()

            End Using

            FK01_FncToTopGamen(Me.Handle, "")

            '処理開始メッセージの表示
            m_frmSyori = New FRM_COM09_001(Me, True, "エクセル編集中")
            m_frmSyori.SetBarValue(1, 0, 0)


            ' The macro receives the path, page row and start row as strings. These values come
            ' from the layout that PrintCommon just selected.
            If COM08_RunMacro2(gstrXlsDirNm, C_XLS_CONVERT_FILENM, C_XLS_CONVERT_MACRONM, wkPath, retMsg, New String() {wkPath, CStr(m_Design_PageRow), CStr(m_Design_StartRow)}) <> RTN_OK Then
                Exit Sub
            End If
            m_frmSyori.CountUp(0)

            FK01_FncToTopGamen(Me.Handle, retMsg)

            m_frmSyori.Close()
            m_frmSyori = Nothing

            ' Process.Start with a file path opens it in the program associated with .xlsx.
            System.Diagnostics.Process.Start(wkPath)


        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            '処理中メッセージのクローズ
            Try
                If m_frmSyori IsNot Nothing Then
                    FK01_FncToTopGamen(Me.Handle, Space(0))
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If

            Catch exIg As Exception
                '無視
            End Try

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 印刷共通処理
    ''' </summary>
    ''' <param name="PI_ForExcel">Excel出力のための実行の場合True </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function PrintCommon(ByVal PI_ForExcel As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' Checks that the template exists, builds the header condition text, picks the lot or
        ' normal layout, and runs PrintData. Errors are returned in PO_ErrMsg for the caller to
        ' show. The progress form is closed here only when everything succeeds.
        Dim ret As Integer = RTN_ERR

        Try
            PO_ErrMsg = Space(0)
            If Com05_CheckFileExist(gstrXlsDirNm & "\" & m_ExcelTemplateNm, False) <> RTN_OK Then
                PO_ErrMsg = "デザインファイルがありません" & vbCrLf & "(" & gstrXlsDirNm & "\" & m_ExcelTemplateNm & ")"
                Exit Try
            End If

            m_frmSyori = New FRM_COM09_001(Me, True, "データ出力中")
            m_frmSyori.SetBarValue(1, 0, 0)

            m_outPageCount = 0
            '帳票出力用引数の設定
            m_prtJoken.Length = 0
            ' The report-type text and the product range come from the controls as they are now.
            ' The period comes from the last search's m_Joken, so the header can mix values from
            ' different moments.
            m_prtJoken.Append(cboTyohyo.SelectedItem.Text & " ")
            m_prtJoken.Append("期間: " & Com06_DayFmt(m_Joken.KikanFr) & "～" & Com06_DayFmt(m_Joken.KikanTo) & " ")
            m_prtJoken.Append("商品: " & txtHinCdFr.Text & " " & lblHinRmFr.Text & _
                "～" & txtHinCdTo.Text & " " & lblTokskRmTo.Text)

            ' The layout must be chosen before PrintData, because PrintData, KaiPage and
            ' PrintKeisen compute every row position from these fields.
            If m_Joken.Tyohyo = TyohyoSyu.SoukoHinLot Then
                m_Design_ShtNm = C_XLS_SHEET_NM_LOT
                m_Design_StartRow = C_DSN_START_ROW_LOT
                m_Design_Cols = C_DSN_COLS_LOT
                m_Design_Rows = C_DSN_ROWS_LOT
                m_Design_PageRow = C_DSN_PAGEROW_LOT
            Else
                m_Design_ShtNm = C_XLS_SHEET_NM
                m_Design_StartRow = C_DSN_START_ROW
                m_Design_Cols = C_DSN_COLS
                m_Design_Rows = C_DSN_ROWS
                m_Design_PageRow = C_DSN_PAGEROW
            End If

            ' PrintData shows its own message, so PO_ErrMsg stays empty on this failure.
            If PrintData(PI_ForExcel) < 0 Then
                Exit Try
            End If


            FK01_FncToTopGamen(Me.Handle, PO_ErrMsg)

            m_frmSyori.Close()
            m_frmSyori = Nothing

            ret = RTN_OK
        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' If the end code sorts below the start code, the start code and its name are copied into the
    ''' end. An empty end always sorts lower, so leaving from "A100" with the end blank makes the
    ''' range A100 to A100.
    ''' </summary>
    Private Sub txtTokskCdFr_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHinCdFr.Validated
        If txtHinCdTo.Text < txtHinCdFr.Text Then
            '終了コードに開始コードを設定
            txtHinCdTo.Text = txtHinCdFr.Text
            lblTokskRmTo.Text = lblHinRmFr.Text
        End If
    End Sub

    ''' <summary>
    ''' Loads the stock state and the four zero-exclusion flags into m_Joken. The state changes only
    ''' if its key is present. Each flag is True only for the exact value "1" and False otherwise,
    ''' including when missing. A non-numeric state makes CInt throw into the Catch.
    ''' </summary>
    Private Function ReadIni() As Integer
        Dim retMsg As String = Space(0)
        Dim iniPara As String = Space(0)
        Dim ret As Integer = RTN_ERR

        Try
            'INIから読み込み

            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Zaiko", iniPara) = 0 And iniPara <> Space(0) Then
                m_Joken.Zaiko = CType(CInt(iniPara), ZaikoJotai)
            End If

            '発生０、初期残高０、当月残高０、全て０を読み込む
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Jogai_Hassei0", iniPara) = 0 And iniPara = "1" Then
                m_Joken.Jogai_Hassei0 = True
            Else
                m_Joken.Jogai_Hassei0 = False
            End If
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Jogai_StartZan0", iniPara) = 0 And iniPara = "1" Then
                m_Joken.Jogai_StartZan0 = True
            Else
                m_Joken.Jogai_StartZan0 = False
            End If
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Jogai_EndZan0", iniPara) = 0 And iniPara = "1" Then
                m_Joken.Jogai_EndZan0 = True
            Else
                m_Joken.Jogai_EndZan0 = False
            End If
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Jogai_All0", iniPara) = 0 And iniPara = "1" Then
                m_Joken.Jogai_All0 = True
            Else
                m_Joken.Jogai_All0 = False
            End If

            ret = RTN_OK

        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ReadIni = ret
    End Function

    ''' <summary>
    ''' Writes the same five keys ReadIni reads, with the flags as "1" or "0", so a save followed by
    ''' a load gives the same values back.
    ''' </summary>
    Private Function WriteIni() As Integer
        Dim retMsg As String = Space(0)
        Dim ret As Integer = RTN_ERR

        Try
            '詳細設定項目をＩＮＩファイルに記録
            Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Zaiko", CStr(CInt(m_Joken.Zaiko)))
            If m_Joken.Jogai_Hassei0 = True Then
                Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Jogai_Hassei0", "1")
            Else
                Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Jogai_Hassei0", "0")
            End If
            If m_Joken.Jogai_StartZan0 = True Then
                Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Jogai_StartZan0", "1")
            Else
                Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Jogai_StartZan0", "0")
            End If
            If m_Joken.Jogai_EndZan0 = True Then
                Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Jogai_EndZan0", "1")
            Else
                Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Jogai_EndZan0", "0")
            End If
            If m_Joken.Jogai_All0 = True Then
                Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Jogai_All0", "1")
            Else
                Call Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Jogai_All0", "0")
            End If

            ret = RTN_OK

        Catch ex As Exception
            Dim CurrentMethod As System.Reflection.MethodBase = (New StackTrace).GetFrame(0).GetMethod
            retMsg = ex.Message & vbNewLine & vbNewLine & CurrentMethod.ReflectedType.ToString & vbNewLine & CurrentMethod.Name
        Finally
            If retMsg <> Space(0) Then
                MessageBox.Show(retMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        WriteIni = ret
    End Function

    ''' <summary>
    ''' The lot report unlocks lot number, sell-by range and second sort order. Other reports clear
    ''' only the lot number and lock the rest. The sell-by text stays, and GetZanItiranData still
    ''' copies it, so it reaches the product-ledger launch arguments.
    ''' </summary>
    Private Sub cboTyohyo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTyohyo.SelectedIndexChanged

        '帳票種別で変わるコントロール
        '20140610 @@@ Lot
        If CType(cboTyohyo.SelectedIndex, TyohyoSyu) = TyohyoSyu.SoukoHinLot Then
            'ロットコード入力可能
            txtLotNo.ReadOnly = False
            txtSellFr.ReadOnly = False
            txtSellTo.ReadOnly = False
            cboHinNarabi2.ReadOnly = False
        Else
            'ロットコードはクリア
            txtLotNo.Text = Space(0)
            txtLotNo.ReadOnly = True
            txtSellFr.ReadOnly = True
            txtSellTo.ReadOnly = True
            cboHinNarabi2.ReadOnly = True
        End If

    End Sub

End Class

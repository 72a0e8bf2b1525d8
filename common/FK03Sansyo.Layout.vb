Imports System.ComponentModel
Imports System.Drawing
Imports FarPoint.Win.Spread

' The controls of the slip lookup dialogs: the ones they all show, built here, and the helpers that
' lay out each dialog's own conditions in the same way.
Partial Public Class FK03Sansyo

    Public Shared ReadOnly TitleColor As Color = Color.FromArgb(153, 221, 187)
    Private Shared ReadOnly ButtonColor As Color = Color.FromArgb(51, 153, 153)

    ''' <summary>
    ''' The constructor keeps this container so that controls made later by DenNoRange, PartnerBox
    ''' and KenmeiHinLine are created with the same container as the shared ones.
    ''' </summary>
    Private ReadOnly m_Components As IContainer
    ''' <summary>
    ''' JokenLine adds each detail line panel here. EndInit later adds them to pnlJoken2 and sizes
    ''' grpJoken2 by their count, so every line must be made before EndInit.
    ''' </summary>
    Private ReadOnly m_Lines As New List(Of Panel)
    ''' <summary>
    ''' EndInit reads this back to place grpKekka below both condition groups.
    ''' </summary>
    Private ReadOnly m_Joken1Height As Integer
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so it holds a usable value before SetColumns
    ''' runs.
    ''' </summary>
    Private m_ColNames As String() = {}

    Public ReadOnly pnlFoot As New Panel, btnAll As New Button, btnNone As New Button, btnSelect As New Button, btnCancel As New Button
    Public ReadOnly pnl1 As New Panel, grpKekka As New GroupBox, spd1 As New FpSpread, spd1_Main As New SheetView
    Public ReadOnly btnSyousai As New Button, grpJoken2 As New GroupBox, pnlJoken2 As New Panel
    Public ReadOnly grpJoken1 As New GroupBox, pnlJoken1 As New Panel
    ''' <summary>
    ''' These controls take the container in their constructors, so they are declared without New
    ''' and built in Sub New.
    ''' </summary>
    Public ReadOnly txtDenYmd_Fr As Ctl_GcColorDate, txtDenYmd_To As Ctl_GcColorDate, txtLastChgYmd_Fr As Ctl_GcColorDate
    Public ReadOnly lblLogData_Title As New Label, pnlLogData As New Panel, radLogData_Include As New Ctl_ColorRadio, radLogData_Declude As New Ctl_ColorRadio
    Public ReadOnly btnSearch As New Button, btnJokenInit As New Button, lblSrsrchTop As New Label
    Public ReadOnly pnlSortField As New Panel, radSortField_DenYmd As New Ctl_ColorRadio, radSortField_DenNo As New Ctl_ColorRadio, radSortField_ChgYmd As New Ctl_ColorRadio
    Public ReadOnly pnlSortOrder As New Panel, radSortOrder_Desc As New Ctl_ColorRadio, radSortOrder_Asc As New Ctl_ColorRadio
    Public ReadOnly cboJigyou As Ctl_GcColorCombo, txtBukaCd As Ctl_GcCdBox, lblBukaRm As New Label
    Public ReadOnly txtTanCd As Ctl_GcCdBox, lblTanRm As New Label, txtInpmanCd As Ctl_GcCdBox, lblInpmanRm As New Label
    Public ReadOnly GcShortcut1 As GrapeCity.Win.Editors.GcShortcut
    ''' <summary>伝票No 自・至, when the dialog asks for them (DenNoRange)</summary>
    Public txtDenNo_Fr, txtDenNo_To As Ctl_GcColorText
    ''' <summary>得意先 or 仕入先, when the dialog asks for it (PartnerBox)</summary>
    Public txtPartnerCd As Ctl_GcCdBox
    ''' <summary>件名 and 商品 of the detail conditions, when the dialog asks for them (KenmeiHinLine)</summary>
    Public txtKenmei_Like As Ctl_GcColorText, txtHinCd As Ctl_GcCdBox

    ''' <summary>
    ''' Builds the shared controls on PI_Form (its layout suspended until EndInit): PI_GamenName is the
    ''' title, PI_DataName names the slips in the read error (受注 …), PI_DateTitle and PI_NoTitle the
    ''' slip date and No (受注日, 受注No). 最終更新日 and 削除伝票 stand at PI_LastChgTop of the
    ''' conditions, which are PI_Joken1Height high; 事業所・部課 is detail line PI_JigyouLine, 担当者・入力者
    ''' the next.
    ''' </summary>
    Public Sub New(ByVal PI_Form As Form, ByVal PI_Components As IContainer, ByVal PI_GamenName As String, ByVal PI_DataName As String,
                   ByVal PI_DateTitle As String, ByVal PI_NoTitle As String, Optional ByVal PI_LastChgTop As Integer = 76,
                   Optional ByVal PI_Joken1Height As Integer = 162, Optional ByVal PI_JigyouLine As Integer = 1)
        m_Form = PI_Form
        m_Components = PI_Components
        m_GamenName = PI_GamenName
        m_DataName = PI_DataName
        m_DateTitle = PI_DateTitle
        m_Joken1Height = PI_Joken1Height
        txtDenYmd_Fr = New Ctl_GcColorDate(PI_Components)
        txtDenYmd_To = New Ctl_GcColorDate(PI_Components)
        txtLastChgYmd_Fr = New Ctl_GcColorDate(PI_Components)
        cboJigyou = New Ctl_GcColorCombo(PI_Components)
        txtBukaCd = New Ctl_GcCdBox(PI_Components)
        txtTanCd = New Ctl_GcCdBox(PI_Components)
        txtInpmanCd = New Ctl_GcCdBox(PI_Components)
        GcShortcut1 = New GrapeCity.Win.Editors.GcShortcut(PI_Components)

        ' The layout of each container and of the form stays suspended until EndInit resumes it,
        ' so the dialog can add its own controls in between without a relayout on each one.
        For Each c As Control In New Control() {pnlFoot, pnl1, grpKekka, grpJoken2, pnlJoken2, grpJoken1, pnlJoken1, m_Form}
            c.SuspendLayout()
        Next
        ' BeginInit on both the spread and its sheet is balanced by the EndInit calls in EndInit.
        CType(spd1, ISupportInitialize).BeginInit()
        CType(spd1_Main, ISupportInitialize).BeginInit()

        'pnlFoot: 全選択・全解除（複数選択のとき）、選択、キャンセル
        pnlFoot.Controls.AddRange(New Control() {btnAll, btnNone, btnSelect, btnCancel})
        pnlFoot.Dock = DockStyle.Bottom
        ' 529 is the 563-pixel client height set in EndInit minus this panel's 34. Dock.Bottom
        ' decides the real position once layout runs.
        pnlFoot.Location = New Point(0, 529)
        pnlFoot.Name = "pnlFoot"
        pnlFoot.Size = New Size(792, 34)
        pnlFoot.TabIndex = 2
        FuncButton(btnAll, "btnAll", "全選択(Alt+A)", 3, 3, 117, 27, 0)
        FuncButton(btnNone, "btnNone", "全解除(Alt+C)", 126, 3, 117, 27, 1)
        FuncButton(btnSelect, "btnSelect", "選択(F5)", 549, 3, 117, 27, 2)
        FuncButton(btnCancel, "btnCancel", "ｷｬﾝｾﾙ(Esc)", 672, 3, 117, 27, 3)
        ' Select and Cancel stay at the right edge when the form widens. They are placed so that
        ' 672 + 117 = 789 fits the 792-pixel width.
        btnSelect.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnCancel.Anchor = AnchorStyles.Top Or AnchorStyles.Right

        'pnl1: 検索条件、詳細条件、検索結果
        pnl1.Controls.AddRange(New Control() {grpKekka, btnSyousai, grpJoken2, grpJoken1})
        pnl1.Dock = DockStyle.Fill
        pnl1.Name = "pnl1"
        pnl1.Size = New Size(792, 529)
        pnl1.TabIndex = 1

        'grpJoken1: 検索条件
        grpJoken1.Controls.Add(pnlJoken1)
        grpJoken1.Dock = DockStyle.Top
        grpJoken1.Name = "grpJoken1"
        grpJoken1.Size = New Size(792, PI_Joken1Height)
        grpJoken1.TabIndex = 0
        grpJoken1.TabStop = False
        grpJoken1.Text = "検索条件"
        pnlJoken1.Dock = DockStyle.Fill
        pnlJoken1.Location = New Point(3, 16)
        pnlJoken1.Name = "pnlJoken1"
        ' The inner panel is 19 pixels shorter than its group, for the group's caption and border;
        ' with the default 162 it is 143 high.
        pnlJoken1.Size = New Size(786, PI_Joken1Height - 19)
        pnlJoken1.TabIndex = 0
        ' The dialog's own conditions take the tab indexes between these.
        TitleLabel(pnlJoken1, PI_DateTitle, 6, 4)
        DateBox(pnlJoken1, txtDenYmd_Fr, "txtDenYmd_Fr", 86, 4, 1)
        TextLabel(pnlJoken1, "～", 185, 4)
        DateBox(pnlJoken1, txtDenYmd_To, "txtDenYmd_To", 206, 4, 2)
        ' With the default 76, this is the fourth condition row after rows 4, 28 and 52.
        ' DenNoRange and PartnerBox fill rows 28 and 52.
        TitleLabel(pnlJoken1, "最終更新日", 6, PI_LastChgTop)
        DateBox(pnlJoken1, txtLastChgYmd_Fr, "txtLastChgYmd_Fr", 86, PI_LastChgTop, 20)
        TextLabel(pnlJoken1, "以降", 185, PI_LastChgTop)
        lblLogData_Title.BackColor = TitleColor
        lblLogData_Title.Location = New Point(250, PI_LastChgTop)
        lblLogData_Title.Name = "lblLogData_Title"
        lblLogData_Title.Size = New Size(80, 19)
        lblLogData_Title.Text = "削除伝票"
        lblLogData_Title.TextAlign = ContentAlignment.MiddleCenter
        ' RadioPanel's last argument is a tab index, so 21 here is pnlLogData's tab order, not a
        ' height. RadioPanel always makes the panel 21 high.
        RadioPanel(pnlJoken1, pnlLogData, "pnlLogData", 330, PI_LastChgTop, 170, 21)
        Radio(pnlLogData, radLogData_Include, "radLogData_Include", "含める", 4, 0, 76, 0)
        Radio(pnlLogData, radLogData_Declude, "radLogData_Declude", "含めない", 84, 0, 82, 1)
        pnlJoken1.Controls.AddRange(New Control() {lblLogData_Title, btnSearch, lblSrsrchTop, btnJokenInit})
        FuncButton(btnSearch, "btnSearch", "検索(F1)", 648, 2, 135, 26, 42)
        btnSearch.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ' The trailing 40 is again the tab index, which puts the sort panels (40, 41) just before
        ' 検索 (42) and 条件初期化 (43).
        RadioPanel(pnlJoken1, pnlSortField, "pnlSortField", 578, 32, 205, 40)
        ' This overrides RadioPanel's fixed 21-pixel height because the sort-field radios stand on
        ' two rows, at y 0 and y 20.
        pnlSortField.Height = 42
        pnlSortField.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ' With the titles 受注日 and 受注No, for example, the label reads 受注日・受注No順.
        Radio(pnlSortField, radSortField_DenYmd, "radSortField_DenYmd", PI_DateTitle & "・" & PI_NoTitle & "順", 4, 0, 190, 0)
        Radio(pnlSortField, radSortField_DenNo, "radSortField_DenNo", PI_NoTitle & "順", 4, 20, 90, 1)
        Radio(pnlSortField, radSortField_ChgYmd, "radSortField_ChgYmd", "更新日付順", 96, 20, 104, 2)
        RadioPanel(pnlJoken1, pnlSortOrder, "pnlSortOrder", 578, 76, 205, 41)
        pnlSortOrder.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Radio(pnlSortOrder, radSortOrder_Desc, "radSortOrder_Desc", "降順", 4, 0, 90, 0)
        Radio(pnlSortOrder, radSortOrder_Asc, "radSortOrder_Asc", "昇順", 96, 0, 90, 1)
        lblSrsrchTop.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ' The label sits between the sort-order panel, which ends at 76 + 21 = 97, and the 条件初期化
        ' button at 119. No text is set for it here.
        lblSrsrchTop.Location = New Point(578, 99)
        lblSrsrchTop.Name = "lblSrsrchTop"
        lblSrsrchTop.Size = New Size(205, 16)
        FuncButton(btnJokenInit, "btnJokenInit", "条件初期化(&I)", 648, 119, 135, 22, 43)
        btnJokenInit.Anchor = AnchorStyles.Top Or AnchorStyles.Right

        'btnSyousai: 詳細条件の表示・非表示
        FuncButton(btnSyousai, "btnSyousai", "＋(F8)", 80, PI_Joken1Height - 2, 61, 22, 2)

        'grpJoken2: 詳細条件
        grpJoken2.Controls.Add(pnlJoken2)
        grpJoken2.Dock = DockStyle.Top
        ' Docking overrides this Location. EndInit still computes grpKekka's position from the
        ' same heights.
        grpJoken2.Location = New Point(0, PI_Joken1Height)
        grpJoken2.Name = "grpJoken2"
        grpJoken2.TabIndex = 3
        grpJoken2.TabStop = False
        grpJoken2.Text = "詳細条件"
        pnlJoken2.Dock = DockStyle.Fill
        pnlJoken2.Location = New Point(3, 16)
        pnlJoken2.Name = "pnlJoken2"
        pnlJoken2.TabIndex = 0
        ' Combo and CdBox never add their controls to a parent. The line panel gets them here,
        ' through JokenLine's argument list, and TitleLabel adds the titles afterwards.
        Dim line As Panel = JokenLine(PI_JigyouLine, cboJigyou, txtBukaCd, lblBukaRm)
        TitleLabel(line, "事業所", 6, 1)
        Combo(cboJigyou, "cboJigyou", 86, 1, 1)
        TitleLabel(line, "部課", 300, 1)
        ' Tab indexes 1 and 2 count within the line panel, so every detail line can reuse the same
        ' small numbers.
        CdBox(txtBukaCd, "txtBukaCd", Ctl_GcCdBox.CdBoxMstType.Buka, lblBukaRm, "lblBukaRm", 380, 1, 54, 150, 2)
        line = JokenLine(PI_JigyouLine + 1, txtTanCd, lblTanRm, txtInpmanCd, lblInpmanRm)
        TitleLabel(line, "担当者", 6, 1)
        CdBox(txtTanCd, "txtTanCd", Ctl_GcCdBox.CdBoxMstType.Tanto, lblTanRm, "lblTanRm", 86, 1, 54, 150, 1)
        TitleLabel(line, "入力者", 300, 1)
        CdBox(txtInpmanCd, "txtInpmanCd", Ctl_GcCdBox.CdBoxMstType.Tanto, lblInpmanRm, "lblInpmanRm", 380, 1, 54, 150, 2)

        'grpKekka: 検索結果
        grpKekka.Controls.Add(spd1)
        grpKekka.Dock = DockStyle.Fill
        grpKekka.Name = "grpKekka"
        grpKekka.TabIndex = 4
        grpKekka.TabStop = False
        grpKekka.Text = "検索結果"
        spd1.Dock = DockStyle.Fill
        spd1.Location = New Point(3, 16)
        spd1.Name = "spd1"
        spd1.Sheets.AddRange(New SheetView() {spd1_Main})
        spd1.TabIndex = 0
        spd1_Main.SheetName = "Main"
        ' The grid starts with no rows.
        spd1_Main.RowCount = 0
        spd1_Main.ColumnHeader.DefaultStyle.BackColor = TitleColor
        spd1_Main.RowHeader.DefaultStyle.BackColor = TitleColor
        spd1_Main.Rows.Default.Height = 20
        ' Two frozen columns keep 削除 and the slip No (columns 0 and 1 as SetColumns sets them up)
        ' in view during horizontal scrolling.
        spd1_Main.FrozenColumnCount = 2

        Call WireEvents()
    End Sub

    ''' <summary>
    ''' The grid's columns, in the sheet's order, each showing the query column of its name (and kept
    ''' in the ini under it): 削除 first, then the slip No; 担当者略名, 入力者略名 and 最終更新日時 last.
    ''' </summary>
    Public Sub SetColumns(ByVal PI_Names As String(), ByVal PI_NoTitle As String)
        ' The caller's array itself is stored, not a copy, so later changes to its elements show
        ' through m_ColNames.
        m_ColNames = PI_Names
        ' The array needs at least five names so that positions 0, 1 and n-3 to n-1 are distinct.
        ' With n = 4, n-3 is 1, and the 担当者略名 call would overwrite the slip No column set just
        ' before.
        Dim n As Integer = PI_Names.Length
        spd1_Main.ColumnCount = n
        For i As Integer = 0 To n - 1
            ' Each column is bound to the data field of the same name, so the order of PI_Names is
            ' the order on screen.
            spd1_Main.Columns(i).DataField = PI_Names(i)
        Next
        SpdColumn(0, "削除", 45, CellHorizontalAlignment.Center)
        ' Columns between 2 and n-4 are left to the dialog, which can set them with SpdColumn or
        ' SpdColumnKin after this call.
        SpdColumn(1, PI_NoTitle, 80, CellHorizontalAlignment.Right)
        SpdColumn(n - 3, "担当者略名", 85, CellHorizontalAlignment.Left)
        SpdColumn(n - 2, "入力者略名", 85, CellHorizontalAlignment.Left)
        SpdColumn(n - 1, "最終更新日時", 140, CellHorizontalAlignment.Center)
        Dim cellTypeChgYmd As New CellType.DateTimeCellType
        cellTypeChgYmd.DateTimeFormat = CellType.DateTimeFormat.UserDefined
        cellTypeChgYmd.UserDefinedFormat = "yyyy/MM/dd HH:mm:ss"
        ' Only the last column gets the date-time format; the other columns keep the sheet's
        ' default cell type.
        spd1_Main.Columns.Get(n - 1).CellType = cellTypeChgYmd
    End Sub

    Public Sub SpdColumn(ByVal PI_Col As Integer, ByVal PI_Label As String, ByVal PI_Width As Integer, ByVal PI_Align As CellHorizontalAlignment)
        ' Row 0 of the column header holds the caption. Setting Locked makes every styled column
        ' read-only in the grid.
        spd1_Main.ColumnHeader.Cells.Get(0, PI_Col).Value = PI_Label
        spd1_Main.Columns.Get(PI_Col).Width = PI_Width
        spd1_Main.Columns.Get(PI_Col).HorizontalAlignment = PI_Align
        spd1_Main.Columns.Get(PI_Col).Locked = True
    End Sub

    ''' <summary>An amount column (no decimals, thousands separated).</summary>
    Public Sub SpdColumnKin(ByVal PI_Col As Integer, ByVal PI_Label As String)
        ' For example, 1234567 shows as 1,234,567, right-aligned in a 100-pixel column.
        SpdColumn(PI_Col, PI_Label, 100, CellHorizontalAlignment.Right)
        Dim cellTypeKin As New CellType.CurrencyCellType
        cellTypeKin.DecimalPlaces = 0
        cellTypeKin.ShowCurrencySymbol = False
        cellTypeKin.ShowSeparator = True
        spd1_Main.Columns.Get(PI_Col).CellType = cellTypeKin
    End Sub

    ''' <summary>伝票No 自～至 on the second line of the conditions.</summary>
    Public Sub DenNoRange(ByVal PI_NoTitle As String)
        ' These fields stay Nothing unless the dialog calls this method. Their tab indexes 3 and 4
        ' fall between the slip dates (1, 2) and the last-change date (20).
        txtDenNo_Fr = New Ctl_GcColorText(m_Components)
        txtDenNo_To = New Ctl_GcColorText(m_Components)
        TitleLabel(pnlJoken1, PI_NoTitle, 6, 28)
        NoBox(pnlJoken1, txtDenNo_Fr, "txtDenNo_Fr", 86, 28, 3)
        TextLabel(pnlJoken1, "～", 185, 28)
        NoBox(pnlJoken1, txtDenNo_To, "txtDenNo_To", 206, 28, 4)
    End Sub

    ''' <summary>The customer or supplier (PI_Name Toksk, Sirsk: txtTokskCd with lblTokskRm) on the third line of the conditions.</summary>
    Public Sub PartnerBox(ByVal PI_Title As String, ByVal PI_Name As String, ByVal PI_Mst As Ctl_GcCdBox.CdBoxMstType)
        txtPartnerCd = New Ctl_GcCdBox(m_Components)
        TitleLabel(pnlJoken1, PI_Title, 6, 52)
        ' A fresh Label becomes the name label. With PI_Name "Toksk", the controls are named
        ' txtTokskCd and lblTokskRm, and the label starts at 86 + 70 + 4 = 160.
        CdBox(txtPartnerCd, "txt" & PI_Name & "Cd", PI_Mst, New Label, "lbl" & PI_Name & "Rm", 86, 52, 70, 200, 5)
        ' The label is read back through orgLabelRm because no other reference to it is kept. Both
        ' controls go on pnlJoken1 because CdBox adds neither.
        pnlJoken1.Controls.AddRange(New Control() {txtPartnerCd, txtPartnerCd.orgLabelRm})
    End Sub

    ''' <summary>件名 (part of it) and 商品 (of a line) as detail line PI_No.</summary>
    Public Sub KenmeiHinLine(ByVal PI_No As Integer)
        txtKenmei_Like = New Ctl_GcColorText(m_Components)
        txtHinCd = New Ctl_GcCdBox(m_Components)
        ' The name label is local; CdBox keeps it in txtHinCd.orgLabelRm, and JokenLine places it
        ' on the line.
        Dim lblHinRm As New Label
        Dim line As Panel = JokenLine(PI_No, txtKenmei_Like, txtHinCd, lblHinRm)
        TitleLabel(line, "件名", 6, 1)
        TextBox(txtKenmei_Like, "txtKenmei_Like", 86, 1, 160, 60, 1)
        TextLabel(line, "を含む", 250, 1)
        TitleLabel(line, "商品", 300, 1)
        ' Product codes get a 110-pixel box, so the name label starts at 380 + 110 + 4 = 494.
        CdBox(txtHinCd, "txtHinCd", Ctl_GcCdBox.CdBoxMstType.Hin, lblHinRm, "lblHinRm", 380, 1, 110, 200, 2)
    End Sub

    ''' <summary>摘要 and 備考 (part of them) as detail line PI_No.</summary>
    Public Sub TekiBikouLine(ByVal PI_No As Integer, ByVal PI_Teki As Ctl_GcColorText, ByVal PI_Bikou As Ctl_GcColorText)
        ' The caller owns the two text boxes. Their names are fixed here, so each dialog can call
        ' this method only once without duplicate control names.
        Dim line As Panel = JokenLine(PI_No, PI_Teki, PI_Bikou)
        TitleLabel(line, "摘要", 6, 1)
        TextBox(PI_Teki, "txtTekiNm_Like", 86, 1, 160, 60, 1)
        TextLabel(line, "を含む", 250, 1)
        TitleLabel(line, "備考", 300, 1)
        TextBox(PI_Bikou, "txtBikou_Like", 380, 1, 160, 60, 2)
        TextLabel(line, "を含む", 544, 1)
    End Sub

    ''' <summary>チェック (of a line): すべて・あり・なし in PI_Pnl at PI_X of detail line PI_Line.</summary>
    Public Shared Sub CheckMkPanel(ByVal PI_Line As Panel, ByVal PI_X As Integer, ByVal PI_Tab As Integer, ByVal PI_Pnl As Panel,
                                   ByVal PI_Any As Ctl_ColorRadio, ByVal PI_On As Ctl_ColorRadio, ByVal PI_Off As Ctl_ColorRadio)
        ' The 80-pixel title is placed at PI_X - 80 so that it ends exactly where the radio panel
        ' begins.
        TitleLabel(PI_Line, "チェック", PI_X - 80, 1)
        RadioPanel(PI_Line, PI_Pnl, "pnlCheckMk", PI_X, 1, 200, PI_Tab)
        Radio(PI_Pnl, PI_Any, "radCheckMk_Any", "すべて", 4, 0, 66, 0)
        Radio(PI_Pnl, PI_On, "radCheckMk_On", "あり", 72, 0, 60, 1)
        Radio(PI_Pnl, PI_Off, "radCheckMk_Off", "なし", 134, 0, 60, 2)
    End Sub

    ''' <summary>Detail line PI_No (1 at the top) with its controls; the lines stand in the order of their numbers.</summary>
    Public Function JokenLine(ByVal PI_No As Integer, ByVal ParamArray PI_Ctls As Control()) As Panel
        ' Dock.Top decides the real position, so the computed Location is only the starting point.
        ' TabIndex keeps PI_No - 1, which EndInit uses to order the lines.
        Dim pnl As New Panel With {.Dock = DockStyle.Top, .Location = New Point(0, (PI_No - 1) * 22), .Name = "pnlJoken2Line_" & PI_No,
                                   .Size = New Size(786, 22), .TabIndex = PI_No - 1}
        pnl.Controls.AddRange(PI_Ctls)
        ' Lines are only collected here; they reach pnlJoken2 in EndInit.
        m_Lines.Add(pnl)
        Return pnl
    End Function

    ''' <summary>
    ''' Ends the layout once the dialog has added its own controls: the detail lines in their order
    ''' (a docked line that comes later in the list stands higher), the form's own settings, its icon.
    ''' </summary>
    Public Sub EndInit(ByVal PI_Icon As Icon)
        For Each pnl As Panel In m_Lines.OrderByDescending(Function(p) p.TabIndex)
            pnlJoken2.Controls.Add(pnl)
        Next
        ' Height follows the count, not the highest number. Three lines, for example, give a group
        ' of 3 × 22 + 24 = 90 and an inner panel of 71.
        grpJoken2.Size = New Size(792, m_Lines.Count * 22 + 24)
        pnlJoken2.Size = New Size(786, m_Lines.Count * 22 + 5)
        ' With the defaults and three lines, grpKekka starts at 162 + 90 = 252 and is 529 - 252 =
        ' 277 high, leaving 258 for the grid.
        grpKekka.Location = New Point(0, m_Joken1Height + grpJoken2.Height)
        grpKekka.Size = New Size(792, 529 - grpKekka.Top)
        spd1.Size = New Size(786, grpKekka.Height - 19)

        With m_Form
            .AutoScaleDimensions = New SizeF(7.0!, 13.0!)
            .AutoScaleMode = AutoScaleMode.Font
            .BackColor = Color.FromArgb(240, 245, 240)
            ' 563 is pnl1's 529 plus pnlFoot's 34.
            .ClientSize = New Size(792, 563)
            ' pnlFoot is added after pnl1, so it docks to the bottom first and pnl1 fills the
            ' rest.
            .Controls.Add(pnl1)
            .Controls.Add(pnlFoot)
            ' Character set 128 is the GDI Shift JIS set that this Japanese font needs.
            .Font = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
            .Icon = PI_Icon
            ' With KeyPreview on, the form sees key presses before the focused control does, such
            ' as the keys named on the buttons.
            .KeyPreview = True
            .MinimizeBox = False
            .MinimumSize = New Size(800, 490)
            .ShowInTaskbar = False
            ' The window opens at the form's Location instead of a position the system chooses.
            .StartPosition = FormStartPosition.Manual
            .Text = m_GamenName
        End With
        ' Layout resumes on each container suspended in Sub New, and each spread BeginInit gets
        ' its EndInit, before the form itself resumes last.
        pnlFoot.ResumeLayout(False)
        pnl1.ResumeLayout(False)
        grpKekka.ResumeLayout(False)
        CType(spd1, ISupportInitialize).EndInit()
        CType(spd1_Main, ISupportInitialize).EndInit()
        grpJoken2.ResumeLayout(False)
        pnlJoken2.ResumeLayout(False)
        grpJoken1.ResumeLayout(False)
        pnlJoken1.ResumeLayout(False)
        ' Only pnlJoken1 is laid out explicitly, which applies the anchors of its right-anchored
        ' sort panels and buttons.
        pnlJoken1.PerformLayout()
        m_Form.ResumeLayout(False)
    End Sub

#Region "レイアウトの部品"
    ''' <summary>
    ''' Title labels have no name and are not kept, so they cannot be found or changed after they
    ''' are added.
    ''' </summary>
    Public Shared Sub TitleLabel(ByVal PI_Parent As Control, ByVal PI_Text As String, ByVal PI_X As Integer, ByVal PI_Y As Integer)
        PI_Parent.Controls.Add(New Label With {.BackColor = TitleColor, .Location = New Point(PI_X, PI_Y), .Size = New Size(80, 19), .Text = PI_Text,
                                               .TextAlign = ContentAlignment.MiddleCenter})
    End Sub

    Public Shared Sub TextLabel(ByVal PI_Parent As Control, ByVal PI_Text As String, ByVal PI_X As Integer, ByVal PI_Y As Integer)
        ' The three-pixel drop lines the auto-sized text up with the 19-pixel boxes in the same
        ' row.
        PI_Parent.Controls.Add(New Label With {.AutoSize = True, .Location = New Point(PI_X, PI_Y + 3), .Text = PI_Text})
    End Sub

    Private Shared Sub FuncButton(ByVal PI_Btn As Button, ByVal PI_Name As String, ByVal PI_Text As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                                  ByVal PI_W As Integer, ByVal PI_H As Integer, ByVal PI_Tab As Integer)
        PI_Btn.BackColor = ButtonColor
        PI_Btn.ForeColor = Color.White
        ' Without turning off the visual-style background, BackColor would not show on the button.
        PI_Btn.UseVisualStyleBackColor = False
        PI_Btn.Location = New Point(PI_X, PI_Y)
        PI_Btn.Name = PI_Name
        PI_Btn.Size = New Size(PI_W, PI_H)
        PI_Btn.TabIndex = PI_Tab
        PI_Btn.Text = PI_Text
    End Sub

    ''' <summary>A date box on PI_Parent (Nothing: the caller adds it).</summary>
    Public Shared Sub DateBox(ByVal PI_Parent As Control, ByVal PI_Ctl As Ctl_GcColorDate, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Tab As Integer)
        PI_Ctl.Location = New Point(PI_X, PI_Y)
        PI_Ctl.Name = PI_Name
        PI_Ctl.Size = New Size(95, 19)
        PI_Ctl.TabIndex = PI_Tab
        PI_Ctl.HighlightText = GrapeCity.Win.Editors.HighlightText.All
        PI_Ctl.ImeMode = ImeMode.Disable
        ' The date range is given as strings through the control's own properties. An out-of-range
        ' or invalid value is handled by the SelectResetText action set next.
        PI_Ctl.orgMinValue = "1901/01/01"
        PI_Ctl.orgMaxValue = "2999/12/31"
        PI_Ctl.orgInvalidValueAction = GrapeCity.Win.Editors.ValueProcessOption.SelectResetText
        ' With Nothing as the parent, the box is only configured, and the caller must add it
        ' somewhere.
        If PI_Parent IsNot Nothing Then PI_Parent.Controls.Add(PI_Ctl)
    End Sub

    ''' <summary>A slip No box (9 digits) on PI_Parent (Nothing: the caller adds it).</summary>
    Public Shared Sub NoBox(ByVal PI_Parent As Control, ByVal PI_Ctl As Ctl_GcColorText, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Tab As Integer)
        ' The slip No box is 95 pixels wide and takes at most 9 characters.
        TextBox(PI_Ctl, PI_Name, PI_X, PI_Y, 95, 9, PI_Tab)
        PI_Ctl.Format = "9"
        PI_Ctl.ImeMode = ImeMode.Disable
        If PI_Parent IsNot Nothing Then PI_Parent.Controls.Add(PI_Ctl)
    End Sub

    ''' <summary>
    ''' Unlike DateBox and NoBox, TextBox never adds the control to a parent, so callers pass it to
    ''' JokenLine or add it themselves.
    ''' </summary>
    Public Shared Sub TextBox(ByVal PI_Ctl As Ctl_GcColorText, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer,
                              ByVal PI_Max As Integer, ByVal PI_Tab As Integer)
        PI_Ctl.Location = New Point(PI_X, PI_Y)
        PI_Ctl.MaxLength = PI_Max
        PI_Ctl.Name = PI_Name
        PI_Ctl.Size = New Size(PI_W, 19)
        PI_Ctl.TabIndex = PI_Tab
    End Sub

    Public Shared Sub Combo(ByVal PI_Ctl As Ctl_GcColorCombo, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Tab As Integer)
        ' DropDownList lets the user pick only from the list, without typing.
        PI_Ctl.DropDownStyle = ComboBoxStyle.DropDownList
        PI_Ctl.Location = New Point(PI_X, PI_Y)
        PI_Ctl.Name = PI_Name
        PI_Ctl.Size = New Size(150, 19)
        PI_Ctl.TabIndex = PI_Tab
    End Sub

    ''' <summary>A master code box with the label of its name PI_Rm (PI_RmW wide) beside it.</summary>
    Public Shared Sub CdBox(ByVal PI_Ctl As Ctl_GcCdBox, ByVal PI_Name As String, ByVal PI_Mst As Ctl_GcCdBox.CdBoxMstType, ByVal PI_Rm As Label, ByVal PI_RmName As String,
                            ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer, ByVal PI_RmW As Integer, ByVal PI_Tab As Integer)
        ' CdBox adds neither the box nor the label to a parent. The label is placed four pixels
        ' after the box; for example, 380 + 54 + 4 = 438.
        PI_Ctl.Location = New Point(PI_X, PI_Y)
        PI_Ctl.Name = PI_Name
        PI_Ctl.Size = New Size(PI_W, 19)
        PI_Ctl.TabIndex = PI_Tab
        PI_Ctl.ImeMode = ImeMode.Disable
        PI_Ctl.orgTargetMaster = PI_Mst
        PI_Ctl.orgLabelRm = PI_Rm
        PI_Ctl.orgSiyoFlg = FK02.FK02Siyokbn.SiyoAll
        PI_Ctl.orgNeedKeyDownSansyo = True
        PI_Ctl.orgNeedValidCheck = True
        PI_Ctl.orgInvalidCdClear = True
        PI_Rm.Location = New Point(PI_X + PI_W + 4, PI_Y)
        PI_Rm.Name = PI_RmName
        PI_Rm.Size = New Size(PI_RmW, 19)
        PI_Rm.TextAlign = ContentAlignment.MiddleLeft
    End Sub

    ''' <summary>A bordered panel of radio buttons or check boxes on PI_Parent.</summary>
    Public Shared Sub RadioPanel(ByVal PI_Parent As Control, ByVal PI_Pnl As Panel, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_W As Integer, ByVal PI_Tab As Integer)
        ' The height is always 21, a single row of buttons. Callers with two rows, like
        ' pnlSortField, set Height afterwards.
        PI_Pnl.BorderStyle = BorderStyle.FixedSingle
        PI_Pnl.Location = New Point(PI_X, PI_Y)
        PI_Pnl.Name = PI_Name
        PI_Pnl.Size = New Size(PI_W, 21)
        PI_Pnl.TabIndex = PI_Tab
        PI_Parent.Controls.Add(PI_Pnl)
    End Sub

    ''' <summary>A radio button or check box in PI_Pnl.</summary>
    Public Shared Sub Radio(ByVal PI_Pnl As Panel, ByVal PI_Rad As ButtonBase, ByVal PI_Name As String, ByVal PI_Text As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                            ByVal PI_W As Integer, ByVal PI_Tab As Integer)
        ' Every radio button or check box is 19 high. X and Y count inside the bordered panel,
        ' where the button is added at once.
        PI_Rad.Location = New Point(PI_X, PI_Y)
        PI_Rad.Name = PI_Name
        PI_Rad.Size = New Size(PI_W, 19)
        PI_Rad.TabIndex = PI_Tab
        PI_Rad.Text = PI_Text
        PI_Pnl.Controls.Add(PI_Rad)
    End Sub
#End Region

End Class

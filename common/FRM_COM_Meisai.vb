Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' 明細表（発注明細表・売上明細表・商品振替明細表など）のメイン画面の共通部分。帳票（標準の条件・保存した
''' 条件）を選び、伝票日付・並べ替え・抽出条件を指定して検索（F1）し、明細（帳票の表示項目）または合計
''' （計・会社計の行つき）を一覧に出す。条件の保存・削除、データ出力（F9、項目は FK12 で選ぶ）、
''' 印刷（F10）、エクセル（F11）。各プログラムの画面はこれを継承し、抽出条件の行・データ出力の項目・
''' 標準の条件を InitMeisai に渡し、条件（Joken）とデータモジュールの呼び出しを MustOverride で与える。
''' </summary>
Public MustInherit Class FRM_COM_Meisai

    ''' <summary>
    ''' The screen's state. InitErr follows a failed load (condition panel and F9 off). Init has
    ''' conditions only (F9 on). Hyoji means a list is shown (F10 and F11 on when a design sheet is
    ''' named).
    ''' </summary>
    Private Enum MyMode
        InitErr
        Init
        Hyoji
    End Enum

    ''' <summary>デザイン（テンプレートのシート）：明細表の明細の先頭行、合計表の先頭行、1 ページの行数</summary>
    Private Const C_DSN_START_ROW As Integer = 7
    Private Const C_DSN_GOKEI_START_ROW As Integer = 6
    Private Const C_DSN_PAGEROW As Integer = 60

    ''' <summary>合計表の値の列：結果の列名|見出し（帳票の名前付きセル「**見出し」）。結果にある列だけ出す。</summary>
    Private Shared ReadOnly C_GOKEI_VALUES As String() = {"SUR|数量", "TARGET_KIN|金額", "TARGET_ZEI|消費税", "ARARI|粗利", "ARARI_RITU|粗利率"}

    ''' <summary>メッセージの題名、保存できる条件の数、ＥＸＣＥＬ変換のマクロブックとマクロ（プログラムの定数）</summary>
    Private m_MsgBoxTitle As String
    Private m_UserJokenMax As Integer
    Private m_XlsConvertFileNm As String
    Private m_XlsConvertMacroNm As String
    ''' <summary>抽出条件の行：見出し、条件（From）の項目、範囲の終わり（To）の項目（Joken の名前）</summary>
    Private m_JokenItems As String(,)
    ''' <summary>データ出力の項目：見出し、SQL の列（GetExportData の表の別名で）</summary>
    Private m_ExportCols As String(,)

    ''' <summary>
    ''' Set only by SubChangeMode. ClearList reads it to drop back from Hyoji to Init.
    ''' </summary>
    Private m_mode As MyMode
    ''' <summary>一覧に出したデータ（印刷・エクセルも）</summary>
    Private m_ds As DataSet
    ''' <summary>帳票の見出しに書く条件</summary>
    Private ReadOnly m_prtJoken As New StringBuilder
    ''' <summary>印刷中のページに書いた行数</summary>
    Private m_xlsOutRowCount As Integer
    ''' <summary>印刷するデザインの明細の先頭行（明細表・合計表）</summary>
    Private m_Design_StartRow As Integer

#Region "プログラムごとの条件・データモジュール"
    ''' <summary>
    ''' 検索・印刷・保存する条件（プログラムの m_Joken、Joken の構造体）。ValueType で受けて、項目を入れるときに
    ''' 写しでなくその箱を変える（Object の変数に移すと VB は構造体を写す）。
    ''' </summary>
    Protected MustOverride Property JokenData As ValueType
    ''' <summary>帳票の一覧：標準の条件（先頭の DefaultJokenCount 件）と保存した条件の名前（プログラムの m_defaultJoken）</summary>
    Protected MustOverride ReadOnly Property DefaultJoken As List(Of String)
    ''' <summary>プログラムの m_DefaultJokenCount</summary>
    Protected MustOverride Property DefaultJokenCount As Integer
    ''' <summary>帳票のデザインファイル名（プログラムの m_ExcelTemplateNm）</summary>
    Protected MustOverride Property ExcelTemplateNm As String
    ''' <summary>処理中画面（プログラムの m_frmSyori。集計の進み具合と中止）</summary>
    Protected MustOverride Property FrmSyori As FRM_COM09_001
    ''' <summary>並べ替えのコンボにデータモジュールの並べ替えの項目を入れる</summary>
    Protected MustOverride Sub SetSortCombo()
    Protected MustOverride Function SetUserJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
    Protected MustOverride Function SetDefaultJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
    ''' <summary>条件（JokenData）を条件名 PI_JokenNm で保存する</summary>
    Protected MustOverride Function SaveUserJoken(ByRef PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
    Protected MustOverride Function GetData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
    Protected MustOverride Function GetGokeiData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
    Protected MustOverride Function GetExportData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
    ''' <summary>合計表（GetGokeiData）の帳票か</summary>
    Protected MustOverride Function IsGokei() As Boolean

    ''' <summary>条件の項目 PI_Field の値（そのまま）</summary>
    Private Function JokenField(ByVal PI_Field As String) As Object
        ' Reads a public field by name from the boxed structure through reflection. A name that
        ' isn't a field makes GetField return Nothing, and the call then throws.
        Dim jk As ValueType = JokenData
        Return jk.GetType().GetField(PI_Field).GetValue(jk)
    End Function

    ''' <summary>条件の項目 PI_Field に値をそのまま入れる</summary>
    Private Sub SetJokenField(ByVal PI_Field As String, ByVal PI_Value As Object)
        ' FieldInfo.SetValue changes the box itself. Assigning the box back through JokenData
        ' stores the change in the program's structure.
        Dim boxed As ValueType = JokenData
        boxed.GetType().GetField(PI_Field).SetValue(boxed, PI_Value)
        JokenData = boxed
    End Sub

    ''' <summary>条件の並べ替え（1～3）</summary>
    Private ReadOnly Property JokenKey As String()
        Get
            ' Arrays are reference types, so writing JokenKey(i) changes the structure's own
            ' array. Index 0 is unused; 1 to 3 are the sort keys.
            Return CType(JokenField("Key"), String())
        End Get
    End Property

    ''' <summary>帳票の表示項目の１つ（プログラムの CellDef の写し。cellType・format は列挙の名前）</summary>
    Private Structure CellDef
        Public pt As Point
        Public JpnNm As String
        Public fieldNm As String
        Public cellType As String
        Public cellWidth As Integer
        Public format As String
    End Structure

    ''' <summary>条件の表示項目（Hyoji_1 または Hyoji_2）</summary>
    Private Function HyojiCells(ByVal PI_Field As String) As List(Of CellDef)
        Dim cells As New List(Of CellDef)
        ' Each element of the program's own type is copied into CellDef field by field, by name.
        ' cellType and format are enums read as their names, such as "Sur" or "LeftTxt", which is
        ' what NumFormat and CellAlign match.
        For Each src As Object In CType(JokenField(PI_Field), IEnumerable)
            Dim t As Type = src.GetType()
            cells.Add(New CellDef With {.pt = CType(t.GetField("pt").GetValue(src), Point), .JpnNm = CStr(t.GetField("JpnNm").GetValue(src)),
                .fieldNm = CStr(t.GetField("fieldNm").GetValue(src)), .cellType = t.GetField("cellType").GetValue(src).ToString(),
                .cellWidth = CInt(t.GetField("cellWidth").GetValue(src)), .format = t.GetField("format").GetValue(src).ToString()})
        Next
        Return cells
    End Function

    ''' <summary>表示項目：１行目と、２行形式なら２行目</summary>
    Private Function HyojiAll() As List(Of CellDef)
        ' Only LineCount 2 adds the second row's items; any other value uses the first row alone.
        Return HyojiCells("Hyoji_1").Concat(If(CInt(JokenField("LineCount")) = 2, HyojiCells("Hyoji_2"), New List(Of CellDef))).ToList()
    End Function
#End Region

#Region "開始・終了"
    Protected Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' 画面の初期処理（各プログラムの画面の New が InitializeComponent の後で呼ぶ）：前回の位置・大きさ、
    ''' 伝票日付（今月）、並べ替え、抽出条件の一覧、帳票の一覧。エラーは知らせて DialogResult.Abort。
    ''' </summary>
    ''' <param name="PI_MsgBoxTitle">メッセージの題名</param>
    ''' <param name="PI_UserJokenMax">保存できる条件の数</param>
    ''' <param name="PI_XlsConvertFileNm">ＥＸＣＥＬ変換のマクロブック</param>
    ''' <param name="PI_XlsConvertMacroNm">ＥＸＣＥＬ変換のマクロ</param>
    ''' <param name="PI_JokenItems">抽出条件の行：見出し、条件（From）の項目、範囲の終わり（To）の項目</param>
    ''' <param name="PI_ExportCols">データ出力の項目：見出し、SQL の列</param>
    ''' <param name="PI_DefaultJoken">標準の条件の名前</param>
    Protected Sub InitMeisai(ByVal PI_MsgBoxTitle As String, ByVal PI_UserJokenMax As Integer, ByVal PI_XlsConvertFileNm As String,
                             ByVal PI_XlsConvertMacroNm As String, ByVal PI_JokenItems As String(,), ByVal PI_ExportCols As String(,),
                             ByVal PI_DefaultJoken As String())
        ' Stored before the Try so the Finally block has the title even when setup fails early.
        m_MsgBoxTitle = PI_MsgBoxTitle
        m_UserJokenMax = PI_UserJokenMax
        m_XlsConvertFileNm = PI_XlsConvertFileNm
        m_XlsConvertMacroNm = PI_XlsConvertMacroNm
        m_JokenItems = PI_JokenItems
        m_ExportCols = PI_ExportCols
        Dim retMsg As String = ""
        Dim iniPara As String = ""
        Try
            Me.Text = lblFrmTitle.Text
            Dim jk As ValueType = JokenData
            ' The structure's Initialize method is invoked on the box and the box is written back,
            ' so JokenData starts from its initial values.
            jk.GetType().GetMethod("Initialize").Invoke(jk, Nothing)
            JokenData = jk
            ' 前回の画面の位置・大きさ（最小化で閉じたときは戻さない）、プレビューの有無
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "WindowState", iniPara) = 0 AndAlso iniPara <> "" Then
                ' FormClosing stores the state as the enum's number, so CStr of the enum gives the
                ' same text to compare with.
                If iniPara = CStr(FormWindowState.Maximized) Then
                    Me.WindowState = FormWindowState.Maximized
                ElseIf iniPara <> CStr(FormWindowState.Minimized) Then
                    Me.StartPosition = FormStartPosition.Manual
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", iniPara) = 0 AndAlso iniPara <> "" Then Me.Width = CInt(iniPara)
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", iniPara) = 0 AndAlso iniPara <> "" Then Me.Height = CInt(iniPara)
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenTop", iniPara) = 0 AndAlso iniPara <> "" Then Me.Top = CInt(iniPara)
                    If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", iniPara) = 0 AndAlso iniPara <> "" Then Me.Left = CInt(iniPara)
                End If
            End If
            ' Preview stays checked unless the ini says "0"; a missing key also leaves it checked.
            chkPreview.Checked = Not (Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Preview", iniPara) = 0 AndAlso iniPara = "0")

            ' The template name is built from the program ID and program name.
            ExcelTemplateNm = "FkHb_ListFmt" & gstrPgID & "_" & gstrPgNm & ".xlsx"

            ' 伝票日付は今月
            txtDenYmdFr.Text = Now.ToString("yyyyMM", Globalization.DateTimeFormatInfo.InvariantInfo) & "01"
            ' The end date is the start's month with day 99, passed through Com06_99toDD.
            txtDenYmdTo.Text = Com06_99toDD(txtDenYmdFr.Text.Substring(0, 6) & "99")

            SetSortCombo()
            SetSpdDefine()

            ' DefaultJoken holds the standard names first. DefaultJokenCount marks where saved
            ' names will start in the same list.
            DefaultJoken.Clear()
            DefaultJoken.AddRange(PI_DefaultJoken)
            DefaultJokenCount = DefaultJoken.Count
            ' SetCboJoken appends the saved names and selects the first entry. That selection goes
            ' through cboJoken_SelectedIndexChanged, which loads that report's conditions.
            If SetCboJoken("", retMsg) < 0 Then Exit Try
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            If retMsg <> "" Then
                MessageBox.Show(retMsg, m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_COM_Meisai_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim retMsg As String = ""
        Try
            ' A negative result stops before the mode change. The Finally block then shows the
            ' message and sets InitErr.
            If FK01_UpdateActivePG(gstrPgID, Me.Handle, retMsg) < 0 Then Exit Try
            SubChangeMode(MyMode.Init)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            If retMsg <> "" Then
                MessageBox.Show(retMsg, m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                SubChangeMode(MyMode.InitErr)
            End If
        End Try
    End Sub

    Private Sub FRM_COM_Meisai_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Size and position are saved even when the window is maximized. On the next start,
        ' InitMeisai restores them only for the normal state.
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "WindowState", CStr(Me.WindowState))
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", CStr(Me.Width))
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", CStr(Me.Height))
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenTop", CStr(Me.Top))
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", CStr(Me.Left))
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Preview", If(chkPreview.Checked, "1", "0"))
    End Sub

    ''' <summary>F1：検索</summary>
    Private Sub FRM_COM_Meisai_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' F1 is skipped while a drop-down is open and while the form is disabled during a search.
        If e.KeyCode = Keys.F1 AndAlso Me.Enabled AndAlso Not CtlDef.GetCustomControlIsDroppedDown(ActiveControl) Then
            e.Handled = True
            btnSearch_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)
        ' F5 to F8 are never used on this screen.
        For Each idx As FRM_COM01_001.SyoriBtnIdxCom In {SyoriBtnIdxCom.F5, SyoriBtnIdxCom.F6, SyoriBtnIdxCom.F7, SyoriBtnIdxCom.F8}
            SyoriBtnChg(idx, SyoriBtnState.OutOfUse)
        Next
        ' データ出力は条件だけで行える。印刷・エクセルは一覧を出した後、帳票がデザインシートを名指すとき。
        Dim canPrint As Boolean = PI_Mode = MyMode.Hyoji AndAlso CStr(JokenField("DesignSheetNm")) <> ""
        ' F9 works in both Init and Hyoji, since export needs only the conditions.
        SyoriBtnChg(SyoriBtnIdxCom.F9, If(PI_Mode = MyMode.InitErr, SyoriBtnState.OutOfUse, SyoriBtnState.CanUse))
        SyoriBtnChg(SyoriBtnIdxCom.F10, If(canPrint, SyoriBtnState.CanUse, SyoriBtnState.OutOfUse))
        SyoriBtnChg(SyoriBtnIdxCom.F11, If(canPrint, SyoriBtnState.CanUse, SyoriBtnState.OutOfUse))
        pnl1.Enabled = PI_Mode <> MyMode.InitErr
        m_mode = PI_Mode
    End Sub
#End Region

#Region "帳票（条件）の選択・保存・削除"
    ''' <summary>
    ''' 帳票の一覧：標準の条件の後に保存した条件（m_UserJokenMax まで）。PI_SelNm を選ぶ（なければ先頭）。
    ''' </summary>
    Private Function SetCboJoken(ByVal PI_SelNm As String, ByRef PO_ErrMsg As String) As Integer
        Dim names As New List(Of String)
        ' A negative result from FK12 leaves the list unchanged and returns -255.
        If FK12.GetJokenNmList(names, PO_ErrMsg) < 0 Then Return -255
        ' Drops the previously loaded saved names and keeps the standard ones. With 3 standard
        ' names and 5 entries, 2 are removed starting at index 3.
        DefaultJoken.RemoveRange(DefaultJokenCount, DefaultJoken.Count - DefaultJokenCount)
        DefaultJoken.AddRange(names)
        cboJoken.Items.Clear()
        For Each nm As String In DefaultJoken
            cboJoken.AddList(nm, nm)
        Next
        ' IndexOf gives -1 for "" or for a name no longer listed, and Math.Max turns that into the
        ' first entry.
        cboJoken.SelectedIndex = Math.Max(0, DefaultJoken.IndexOf(PI_SelNm))
        Return 0
    End Function

    ''' <summary>帳票を選んだら、その条件を JokenData に読んで画面に出す</summary>
    Private Sub cboJoken_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboJoken.SelectedIndexChanged
        Dim retMsg As String = ""
        Dim idx As Integer = cboJoken.SelectedIndex
        ' The index is -1 while the list is being cleared and refilled.
        If idx < 0 Then Exit Sub
        Try
            Dim nm As String = DefaultJoken(idx)
            ' Indexes at or past DefaultJokenCount are saved conditions and load through
            ' SetUserJoken; the others load through SetDefaultJoken.
            Dim isUser As Boolean = idx >= DefaultJokenCount
            Dim ret As Integer = If(isUser, SetUserJoken(nm, retMsg), SetDefaultJoken(nm, retMsg))
            If ret < 0 Then Exit Try
            ShowJoken()
            ' The name box is filled only for saved conditions, so saving again overwrites the
            ' same name. Delete is enabled only for them.
            txtJokenNm.Text = If(isUser, nm, "")
            btnJokenDel.Enabled = isUser
            ' The shown list no longer matches the conditions, so it is cleared and the mode falls
            ' back to Init.
            ClearList()
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            If retMsg <> "" Then MessageBox.Show(retMsg, m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>条件保存：画面の条件を条件名で保存する（同じ名前は上書き）</summary>
    Private Sub btnJokenSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnJokenSave.Click
        Dim retMsg As String = ""
        Dim inTrans As Boolean = False
        Try
            Dim nm As String = txtJokenNm.Text.Trim()
            If nm = "" Then
                retMsg = "条件名を入力してください"
                ActiveControl = txtJokenNm
                Exit Try
            End If
            ' A saved name may not match a standard name, since both share one list and the index
            ' decides which loader runs.
            If DefaultJoken.IndexOf(nm) >= 0 AndAlso DefaultJoken.IndexOf(nm) < DefaultJokenCount Then
                retMsg = "標準の帳票と同じ条件名は使えません"
                Exit Try
            End If
            ' The limit applies only to new names. With m_UserJokenMax 10 and 10 saved, a new name
            ' is refused but an existing one can still be overwritten.
            If DefaultJoken.IndexOf(nm) < 0 AndAlso DefaultJoken.Count - DefaultJokenCount >= m_UserJokenMax Then
                retMsg = "保存できる条件は " & m_UserJokenMax & " 件までです"
                Exit Try
            End If
            ' The screen is read into JokenData first, so what is saved is what the user sees. A
            ' rejected screen stops here.
            If ReadJoken(retMsg) < 0 Then Exit Try
            SetJokenField("JokenNm", nm)
            If gcnnMain.BeginTrans() < 0 Then
                retMsg = "トランザクションの開始に失敗しました"
                Exit Try
            End If
            ' From here until Commit, any exit by error or exception reaches the rollback in
            ' Finally.
            inTrans = True
            If SaveUserJoken(nm, retMsg) < 0 Then Exit Try
            gcnnMain.Commit()
            inTrans = False
            ' Reloading the list reselects the saved name, which reloads its conditions and clears
            ' the list.
            If SetCboJoken(nm, retMsg) < 0 Then Exit Try
            MessageBox.Show("条件を保存しました", m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            If inTrans Then gcnnMain.RollBack()
            If retMsg <> "" Then MessageBox.Show(retMsg, m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>条件削除：選んでいる保存した条件を消す</summary>
    Private Sub btnJokenDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnJokenDel.Click
        Dim retMsg As String = ""
        Try
            Dim idx As Integer = cboJoken.SelectedIndex
            ' Standard entries and no selection (-1) are both below DefaultJokenCount, so nothing
            ' happens.
            If idx < DefaultJokenCount Then Exit Try
            Dim nm As String = DefaultJoken(idx)
            If MessageBox.Show("条件「" & nm & "」を削除しますか？", m_MsgBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Try
            If FK12.DeleteUserJoken(nm, retMsg) < 0 Then Exit Try
            ' After deletion the list is rebuilt and the first entry is selected.
            SetCboJoken("", retMsg)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            If retMsg <> "" Then MessageBox.Show(retMsg, m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>JokenData を画面（並べ替え、抽出条件、帳票の形式）に出す</summary>
    Private Sub ShowJoken()
        ' Slot 0 is Nothing so that cbos(i) lines up with JokenKey(i) for keys 1 to 3.
        Dim cbos() As Ctl_GcColorCombo = {Nothing, cboKey1, cboKey2, cboKey3}
        For i As Integer = 1 To 3
            ' Each combo starts on its first item and moves to the one whose Tag equals the key.
            ' An unknown key leaves the first item selected.
            cbos(i).SelectedIndex = 0
            For j As Integer = 0 To cbos(i).Items.Count - 1
                If CStr(cbos(i).Items(j).Tag) = JokenKey(i) Then cbos(i).SelectedIndex = j
            Next
        Next
        ' Blank dates in the condition keep the screen's dates, which start as the current month.
        If CStr(JokenField("DenYmdFr")) <> "" Then txtDenYmdFr.Text = CStr(JokenField("DenYmdFr"))
        If CStr(JokenField("DenYmdTo")) <> "" Then txtDenYmdTo.Text = CStr(JokenField("DenYmdTo"))
        Dim sv As SheetView = spdJoken_Sheet1
        ' Row r of m_JokenItems is row r of the sheet. Column 1 is the From field, column 2 the To
        ' field, and "" means none.
        For r As Integer = 0 To m_JokenItems.GetLength(0) - 1
            For c As Integer = 1 To 2
                If m_JokenItems(r, c) <> "" Then sv.Cells(r, c).Value = JokenValue(m_JokenItems(r, c))
            Next
        Next
        ' Shows 合計表 when IsGokei is True, otherwise the one- or two-line layout, followed by the
        ' design sheet name when one is set.
        lblLayout.Text = If(IsGokei(), "合計表", If(CInt(JokenField("LineCount")) = 1, "明細表（１行形式）", "明細表（２行形式）")) &
            If(CStr(JokenField("DesignSheetNm")) = "", "", "　デザイン：" & CStr(JokenField("DesignSheetNm")))
    End Sub

    ''' <summary>画面の条件を JokenData に入れる。入力の誤りは -255（PO_ErrMsg）。</summary>
    Private Function ReadJoken(ByRef PO_ErrMsg As String) As Integer
        Dim cbos() As Ctl_GcColorCombo = {Nothing, cboKey1, cboKey2, cboKey3}
        Dim keys(3) As String
        For i As Integer = 1 To 3
            keys(i) = If(cbos(i).SelectedItem Is Nothing, "", CStr(cbos(i).SelectedItem.Tag))
        Next
        ' Key 3 can't be set without key 2.
        If keys(2) = "" AndAlso keys(3) <> "" Then
            PO_ErrMsg = "並べ替え３を指定する場合は並べ替え２を指定してください"
            ActiveControl = cboKey2
            Return -255
        End If
        ' Keys 1 and 2 are compared as they stand, so leaving both blank also counts as a
        ' duplicate. Key 3 is checked only when set.
        If keys(1) = keys(2) OrElse (keys(3) <> "" AndAlso (keys(3) = keys(1) OrElse keys(3) = keys(2))) Then
            PO_ErrMsg = "並べ替えが重複しています"
            ActiveControl = cboKey1
            Return -255
        End If
        ' Checked only when both dates are filled; the yyyyMMdd text compares in date order.
        If txtDenYmdFr.Text <> "" AndAlso txtDenYmdTo.Text <> "" AndAlso txtDenYmdFr.Text > txtDenYmdTo.Text Then
            PO_ErrMsg = lblDenYmd.Text & "の範囲指定が不正です"
            ActiveControl = txtDenYmdFr
            Return -255
        End If
        ' Nothing is written until every check passes, so a rejected screen leaves JokenData as it
        ' was.
        For i As Integer = 1 To 3
            JokenKey(i) = keys(i)
        Next
        SetJokenField("DenYmdFr", txtDenYmdFr.Text)
        SetJokenField("DenYmdTo", txtDenYmdTo.Text)
        Dim sv As SheetView = spdJoken_Sheet1
        For r As Integer = 0 To m_JokenItems.GetLength(0) - 1
            For c As Integer = 1 To 2
                If m_JokenItems(r, c) <> "" Then SetJokenValue(m_JokenItems(r, c), sv.Cells(r, c).Value)
            Next
        Next
        Return 0
    End Function

    ''' <summary>JokenData の項目 PI_Field の値（文字はそのまま、True/False はチェック）</summary>
    Private Function JokenValue(ByVal PI_Field As String) As Object
        Dim v As Object = JokenField(PI_Field)
        ' Enums go to the sheet as their number in text, e.g. a value of 2 as "2"; other values go
        ' as they are.
        Return If(TypeOf v Is [Enum], CObj(CStr(CInt(v))), v)
    End Function

    ''' <summary>JokenData の項目 PI_Field に、一覧のセルの値を入れる</summary>
    Private Sub SetJokenValue(ByVal PI_Field As String, ByVal PI_Value As Object)
        Dim fld As Reflection.FieldInfo = JokenData.GetType().GetField(PI_Field)
        ' The cell value is converted by the field's type. Booleans come from the check, with
        ' Nothing as False. Enums come from Val of the text, so "2" gives 2 and blank gives 0.
        ' Anything else is stored as trimmed text, with Nothing as "".
        If fld.FieldType Is GetType(Boolean) Then
            SetJokenField(PI_Field, PI_Value IsNot Nothing AndAlso CBool(PI_Value))
        ElseIf fld.FieldType.IsEnum Then
            SetJokenField(PI_Field, [Enum].ToObject(fld.FieldType, CInt(Val(PI_Value))))
        Else
            SetJokenField(PI_Field, If(PI_Value Is Nothing, "", CStr(PI_Value).Trim()))
        End If
    End Sub
#End Region

#Region "検索・一覧"
    Private Sub SetSpdDefine()
        Dim sv As SheetView = spdJoken_Sheet1
        ' One sheet row per condition item, headed from column 0 of m_JokenItems.
        sv.RowCount = m_JokenItems.GetLength(0)
        For r As Integer = 0 To sv.RowCount - 1
            Dim nm As String = m_JokenItems(r, 0)
            ' 商品分類の見出しは運用設定の名称
            If m_JokenItems(r, 1).StartsWith("HinBnrCd") Then
                ' The digit after "HinBnrCd" picks the name: "HinBnrCd3" gives index 2, which is
                ' gstrHIN_BNR3. Only 1 to 6 have a name.
                nm = {gstrHIN_BNR1, gstrHIN_BNR2, gstrHIN_BNR3, gstrHIN_BNR4, gstrHIN_BNR5, gstrHIN_BNR6}(CInt(m_JokenItems(r, 1).Substring(8)) - 1)
            End If
            sv.Cells(r, 0).Value = nm
            sv.Cells(r, 0).BackColor = Color.FromArgb(153, 221, 187)
            ' Boolean fields get a check box in the From column.
            If JokenValue(m_JokenItems(r, 1)).GetType() Is GetType(Boolean) Then sv.Cells(r, 1).CellType = New CheckBoxCellType()
            ' Items without a To field get a locked, greyed To cell.
            If m_JokenItems(r, 2) = "" Then
                sv.Cells(r, 2).Locked = True
                sv.Cells(r, 2).BackColor = SystemColors.Control
            End If
        Next
    End Sub

    ''' <summary>一覧を空にする（条件を変えたとき）</summary>
    Private Sub ClearList()
        ' Clearing the columns as well lets ShowMeisai and ShowGokei rebuild them for a different
        ' layout.
        spdMain_Sheet1.RowCount = 0
        spdMain_Sheet1.ColumnCount = 0
        m_ds = Nothing
        ' Only Hyoji drops back, so an InitErr screen stays as it is.
        If m_mode = MyMode.Hyoji Then SubChangeMode(MyMode.Init)
    End Sub

    ''' <summary>検索：明細表は GetData、合計表は GetGokeiData（計・会社計の行つき）の結果を一覧に出す</summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim retMsg As String = ""
        Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' The old list is cleared first, so a failed search leaves an empty list and Init
            ' mode.
            ClearList()
            If ReadJoken(retMsg) < 0 Then Exit Try

            ' The progress form is kept in FrmSyori so the data module can report progress and see
            ' a cancel. CloseSyori in Finally closes it on every exit.
            FrmSyori = New FRM_COM09_001(Me, True, "データ取得中")
            FrmSyori.SetBarValue(1, 0, 0)
            m_ds = New DataSet
            If IsGokei() Then
                If GetGokeiData(m_ds, retMsg) < 0 Then
                    ' 集計中の中止・エラーは GetGokeiData（SetOtherValue）が知らせている
                    If m_ds.Tables.Count > 0 AndAlso m_ds.Tables(0).Rows.Count > 0 Then retMsg = ""
                    m_ds = Nothing
                    Exit Try
                End If
            ElseIf GetData(m_ds, retMsg) < 0 Then
                m_ds = Nothing
                Exit Try
            End If
            ' A result with no rows shows the no-data message and leaves the mode unchanged.
            If m_ds.Tables(0).Rows.Count = 0 Then
                m_ds = Nothing
                retMsg = "該当するデータがありません"
                Exit Try
            End If
            If IsGokei() Then
                ShowGokei()
            Else
                ShowMeisai()
            End If
            tabMain.SelectedTab = tabList
            ' Hyoji turns on F10 and F11 when the report names a design sheet.
            SubChangeMode(MyMode.Hyoji)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            CloseSyori()
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> "" Then MessageBox.Show(retMsg, m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>明細：帳票の表示項目を列に、２行形式は１件を２行で</summary>
    Private Sub ShowMeisai()
        Dim sv As SheetView = spdMain_Sheet1
        Dim lines As Integer = CInt(JokenField("LineCount"))
        Dim cells As List(Of CellDef) = HyojiAll()
        Dim dt As DataTable = m_ds.Tables(0)
        sv.ColumnHeader.RowCount = lines
        ' One column per X position: items at X 0 to 7 give 8 columns. Y picks the header row.
        sv.ColumnCount = If(cells.Count = 0, 0, cells.Max(Function(c) c.pt.X) + 1)
        ' 列の幅は１行目の項目の幅、２行目の項目のほうが広ければその幅
        For Each cd As CellDef In HyojiCells("Hyoji_1")
            sv.Columns(cd.pt.X).Width = cd.cellWidth
        Next
        For Each cd As CellDef In cells
            sv.ColumnHeader.Cells(cd.pt.Y, cd.pt.X).Value = cd.JpnNm
            ' A second-row item widens its column when it is wider than the first-row item.
            If cd.pt.Y = 1 AndAlso sv.Columns(cd.pt.X).Width < cd.cellWidth Then sv.Columns(cd.pt.X).Width = cd.cellWidth
        Next
        ' Each record takes LineCount rows. With 2 lines, record 3's second-row item goes to row 3
        ' * 2 + 1 = 7.
        sv.RowCount = dt.Rows.Count * lines
        For r As Integer = 0 To dt.Rows.Count - 1
            For Each cd As CellDef In cells
                Dim cel As Cell = sv.Cells(r * lines + cd.pt.Y, cd.pt.X)
                cel.Value = CellText(dt.Rows(r), cd)
                cel.HorizontalAlignment = CellAlign(cd.cellType)
            Next
        Next
    End Sub

    ''' <summary>合計：並べ替えのコード・名称、数量、金額。計と会社計の行は色を変える。</summary>
    Private Sub ShowGokei()
        Dim sv As SheetView = spdMain_Sheet1
        Dim dt As DataTable = m_ds.Tables(0)
        Dim cols As New List(Of DataColumn)
        For Each col As DataColumn In dt.Columns
            ' KEY_KEI_FL is used only for colouring and is never shown.
            If col.ColumnName = "KEY_KEI_FL" Then Continue For
            ' KEYn columns of unused keys are dropped. For "KEY3_CD" the fourth character gives 3,
            ' and a blank JokenKey(3) hides the column.
            If col.ColumnName.StartsWith("KEY") AndAlso JokenKey(CInt(col.ColumnName.Substring(3, 1))) = "" Then Continue For
            cols.Add(col)
        Next
        sv.ColumnHeader.RowCount = 1
        sv.ColumnCount = cols.Count
        sv.RowCount = dt.Rows.Count
        For c As Integer = 0 To cols.Count - 1
            Dim nm As String = cols(c).ColumnName
            sv.ColumnHeader.Cells(0, c).Value = GokeiTitle(nm)
            ' Widths follow the suffix: _NM gets 160, _CD gets 110, and all others 100.
            sv.Columns(c).Width = If(nm.EndsWith("_NM"), 160, If(nm.EndsWith("_CD"), 110, 100))
            ' Every non-KEY column is treated as a number. SUR uses the quantity format and the
            ' rest use "#,##0".
            Dim isNum As Boolean = Not nm.StartsWith("KEY")
            For r As Integer = 0 To dt.Rows.Count - 1
                Dim v As Object = dt.Rows(r)(nm)
                sv.Cells(r, c).Value = If(IsDBNull(v), "", If(isNum, NumText(v, If(nm = "SUR", gstrFmtSurSyosuDisp, "#,##0")), CStr(v)))
                sv.Cells(r, c).HorizontalAlignment = If(isNum, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
            Next
        Next
        For r As Integer = 0 To dt.Rows.Count - 1
            ' Rows that IsKeiRow picks get the total background colour.
            If IsKeiRow(dt.Rows(r)) Then sv.Rows(r).BackColor = gcolorGokeiBack
        Next
    End Sub

    ''' <summary>合計表の列の見出し</summary>
    Private Function GokeiTitle(ByVal PI_ColNm As String) As String
        If PI_ColNm.StartsWith("KEY") Then
            ' KEYn_CD is headed by the key's name and KEYn_NM by 名称. Value columns take their
            ' heading from C_GOKEI_VALUES; any other column keeps its name.
            Return If(PI_ColNm.EndsWith("_CD"), JokenKey(CInt(PI_ColNm.Substring(3, 1))), "名称")
        End If
        For Each v As String In C_GOKEI_VALUES
            If v.Split("|"c)(0) = PI_ColNm Then Return v.Split("|"c)(1)
        Next
        Return PI_ColNm
    End Function

    ''' <summary>計の行（KEY_KEI_FL 1）と最後の会社計の行</summary>
    Private Function IsKeiRow(ByVal PI_Row As DataRow) As Boolean
        ' The last row counts as a total row, compared by reference, whatever its KEY_KEI_FL.
        Return CInt(PI_Row("KEY_KEI_FL")) = 1 OrElse PI_Row Is PI_Row.Table.Rows(PI_Row.Table.Rows.Count - 1)
    End Function

    ''' <summary>明細の１項目の表示（日付は yyyy/MM/dd、数値は書式つき）</summary>
    Private Shared Function CellText(ByVal PI_Row As DataRow, ByVal PI_Def As CellDef) As String
        ' A blank field name, or a column absent from the result, shows as empty.
        If PI_Def.fieldNm = "" OrElse Not PI_Row.Table.Columns.Contains(PI_Def.fieldNm) Then Return ""
        Dim v As Object = PI_Row(PI_Def.fieldNm)
        If IsDBNull(v) Then Return ""
        ' The format "day" takes priority over the cell type. Numeric types are formatted; any
        ' other value is shown as text.
        If PI_Def.format = "day" Then Return Com06_DayFmt(CStr(v).Trim())
        If NumFormat(PI_Def.cellType) <> "" Then Return NumText(v, NumFormat(PI_Def.cellType))
        Return CStr(v)
    End Function

    ''' <summary>数値の項目の書式（数値でなければ ""）</summary>
    Private Shared Function NumFormat(ByVal PI_Type As String) As String
        Select Case PI_Type
            Case "Sur" : Return gstrFmtSurSyosuDisp
            Case "Jur" : Return gstrFmtJurSyosuDisp
            Case "Tnk" : Return gstrFmtTankaSyosuDisp
            Case "Kin" : Return "#,##0"
        End Select
        Return ""
    End Function

    Private Shared Function NumText(ByVal PI_Value As Object, ByVal PI_Format As String) As String
        Dim d As Decimal
        ' The value's text is parsed first, so 12345 with "#,##0" gives "12,345". Text that isn't
        ' a number comes back unchanged.
        If Decimal.TryParse(CStr(PI_Value), d) Then Return d.ToString(PI_Format)
        Return CStr(PI_Value)
    End Function

    Private Shared Function CellAlign(ByVal PI_Type As String) As CellHorizontalAlignment
        Select Case PI_Type
            Case "LeftTxt" : Return CellHorizontalAlignment.Left
            Case "CenterTxt" : Return CellHorizontalAlignment.Center
        End Select
        ' Anything other than LeftTxt or CenterTxt, numbers included, is right-aligned.
        Return CellHorizontalAlignment.Right
    End Function
#End Region

#Region "列の幅"
    ''' <summary>
    ''' 明細の１行目の列の幅を帳票ごとに ini に残す（その帳票を次に選ぶと AddHyoji が使う）。幅を残すプログラムの
    ''' 画面が spdMain.ColumnWidthChanged で呼ぶ。
    ''' </summary>
    Protected Sub SaveColumnWidth(ByVal e As ColumnWidthChangedEventArgs)
        ' Nothing is saved for 合計表, or before a list is shown.
        If m_ds Is Nothing OrElse IsGokei() Then Exit Sub
        For Each ext As ColumnWidthChangeExtents In e.ColumnList
            For c As Integer = ext.FirstColumn To ext.LastColumn
                ' The section is the title, condition name and 幅; the key is the column index and
                ' the value is the width as a whole number.
                Com05_IniSet(gstrMyPgIniFullPath, m_MsgBoxTitle & "_" & CStr(JokenField("JokenNm")) & "_幅", CStr(c), CStr(CInt(spdMain_Sheet1.Columns(c).Width)))
            Next
        Next
    End Sub
#End Region

#Region "データ出力（F9）"
    ''' <summary>データ出力：出力する項目と並べ替えを選び（FK12）、条件に合うデータを CSV に書く</summary>
    Protected Overrides Sub SubF9Syori()
        Dim retMsg As String = ""
        Try
            ' Export reads the screen afresh, so it works without a search.
            If ReadJoken(retMsg) < 0 Then Exit Try
            ' Any result other than 0 from the column picker stops the export.
            If FK12.FK12_SelectCol(Me, m_MsgBoxTitle, m_ExportCols) <> 0 Then Exit Try
            Dim outPath As String = ""
            If COM08_ShowOpenFileDialog("保存先のファイルを指定してください", m_MsgBoxTitle & ".csv", gstrMyTmpDirNm, outPath, retMsg) < 0 Then Exit Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' False: this progress form asks for no confirmation on cancel.
            FrmSyori = New FRM_COM09_001(Me, False, "データ出力中")
            FrmSyori.SetBarValue(1, 0, 0)
            Dim ds As New DataSet
            If GetExportData(ds, retMsg) < 0 Then Exit Try
            WriteCsv(ds.Tables(0), outPath)
            ' Closed before the message so it doesn't stay behind it. The Finally call then finds
            ' FrmSyori Nothing and does nothing.
            CloseSyori()
            MessageBox.Show(ds.Tables(0).Rows.Count & " 件を出力しました" & vbCrLf & outPath, m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            CloseSyori()
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> "" Then MessageBox.Show(retMsg, m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>選んだ項目（先頭の伝票・行の番号の後の列）を見出しつきの CSV（Shift_JIS）に書く</summary>
    Private Sub WriteCsv(ByVal PI_Dt As DataTable, ByVal PI_Path As String)
        Dim heads As New List(Of String)
        ' Headings follow the order of the picked columns. Each is matched by SQL column against
        ' column 1 of m_ExportCols and titled from column 0.
        For Each sel As FK12.gtypFK12_ColSelect In FK12.gusrFK12_ColSelect
            For i As Integer = 0 To m_ExportCols.GetLength(0) - 1
                If m_ExportCols(i, 1) = sel.SqlColNm Then heads.Add(m_ExportCols(i, 0))
            Next
        Next
        Using sw As New StreamWriter(PI_Path.Replace("\"c, Path.DirectorySeparatorChar), False, Encoding.GetEncoding("shift_jis"))
            sw.WriteLine(String.Join(",", heads.Select(AddressOf CsvField)))
            For Each row As DataRow In PI_Dt.Rows
                Dim vals As New List(Of String)
                ' Data starts at column 2 of the result, past the leading slip and line number
                ' columns.
                For c As Integer = 2 To PI_Dt.Columns.Count - 1
                    Dim v As Object = row(c)
                    ' Decimals drop trailing zeros and keep at most four decimals: 12.5000 becomes
                    ' "12.5" and 3.0000 becomes "3". DBNull becomes empty.
                    vals.Add(CsvField(If(TypeOf v Is Decimal, CDec(v).ToString("0.####"), If(IsDBNull(v), "", CStr(v)))))
                Next
                sw.WriteLine(String.Join(",", vals))
            Next
        End Using
    End Sub

    Private Shared Function CsvField(ByVal PI_Text As String) As String
        ' Only fields holding a comma, quote, CR or LF are quoted, with inner quotes doubled: a"b
        ' becomes "a""b".
        If PI_Text.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return PI_Text
        Return """" & PI_Text.Replace("""", """""") & """"
    End Function
#End Region

#Region "印刷（F10）・エクセル（F11）"
    Protected Overrides Sub SubF10Syori()
        Dim retMsg As String = ""
        Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Dim selectPrinter As String = ""
            Dim defPrinter As String = ""
            Dim found As Boolean = False
            ' The last printer comes from the ini. Com02_CheckWanPrinter returns the printer to
            ' use or "", with defPrinter as the fallback.
            Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "ZenkaiPrinterName", selectPrinter)
            Dim usePrinter As String = Com02_CheckWanPrinter(selectPrinter, defPrinter, found)
            If usePrinter = "" Then
                usePrinter = defPrinter
                ' With preview checked, the report can still be shown without any printer.
                If Not chkPreview.Checked AndAlso usePrinter = "" Then
                    retMsg = "使えるプリンタがありませんでした。印刷を中止します" & vbCrLf & "プリンタを設定してください"
                    Exit Try
                End If
            End If
            ' The default printer is switched for this print and set back to gstrDefaultPrinterNm
            ' in Finally on every exit.
            FK01_SetDefaultPrinter(usePrinter)
            If PrintCommon(False, retMsg) < 0 Then Exit Try
            ' The save path is the temp folder plus the title; the preview form adds .xlsx when it
            ' saves.
            Using frmPreview As New FRM_COM01_Preview(m_MsgBoxTitle, gstrMyTmpDirNm & "\" & m_MsgBoxTitle, usePrinter)
                ' The document name matches the one PrintCommon passed to Report.Start.
                frmPreview.SetDocument(XlsxReport1.GetDocument(m_MsgBoxTitle))
                If chkPreview.Checked Then
                    frmPreview.ShowDialog(Me)
                Else
                    frmPreview.PrintDirect()
                End If
            End Using
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            FK01_SetDefaultPrinter(gstrDefaultPrinterNm)
            CloseSyori()
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> "" Then MessageBox.Show(retMsg, m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Protected Overrides Sub SubF11Syori()
        Dim retMsg As String = ""
        Try
            Dim wkPath As String = ""
            ' The file is chosen before any work, so a cancelled dialog changes nothing.
            If COM08_ShowOpenFileDialog("保存先のファイルを指定してください", m_MsgBoxTitle & ".xlsx", gstrMyTmpDirNm, wkPath, retMsg) < 0 Then Exit Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            If PrintCommon(True, retMsg) < 0 Then Exit Try
            Using frmPreview As New FRM_COM01_Preview(m_MsgBoxTitle, wkPath, "")
                frmPreview.SetDocument(XlsxReport1.GetDocument(m_MsgBoxTitle))
                ' The report is saved to the chosen file first; the macro then works on that file.
                frmPreview.ExcelOutDirect()
            End Using
            FrmSyori = New FRM_COM09_001(Me, True, "エクセル編集中")
            FrmSyori.SetBarValue(1, 0, 0)
            ' The macro gets the file, the page row count and the design's first data row. A
            ' non-zero result stops before the file is opened.
            If COM08_RunMacro2(gstrXlsDirNm, m_XlsConvertFileNm, m_XlsConvertMacroNm, wkPath, retMsg,
                               New String() {wkPath, CStr(C_DSN_PAGEROW), CStr(m_Design_StartRow)}) <> 0 Then Exit Try
            CloseSyori()
            ' Opens the finished file with the program associated with it.
            Process.Start(wkPath)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            CloseSyori()
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> "" Then MessageBox.Show(retMsg, m_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>一覧のデータを帳票のデザインシート（JokenData の DesignSheetNm）に書く</summary>
    Private Function PrintCommon(ByVal PI_ForExcel As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' A missing template stops before the progress form or the report is started.
        If Com05_CheckFileExist(gstrXlsDirNm & "\" & ExcelTemplateNm, False) <> 0 Then
            PO_ErrMsg = "デザインファイルがありません" & vbCrLf & "(" & gstrXlsDirNm & "\" & ExcelTemplateNm & ")"
            Return -255
        End If
        FrmSyori = New FRM_COM09_001(Me, True, "データ出力中")
        ' The bar runs from 0 to the row count and advances once per row in the loop.
        FrmSyori.SetBarValue(m_ds.Tables(0).Rows.Count, 0, 0)
        ' Setting Length to 0 empties the builder, so every print starts with a fresh header.
        m_prtJoken.Length = 0
        m_prtJoken.Append(CStr(JokenField("JokenNm")) & "　" & lblDenYmd.Text & ": " & Com06_DayFmt(CStr(JokenField("DenYmdFr"))) & "～" & Com06_DayFmt(CStr(JokenField("DenYmdTo"))))
        ' Skip(1) drops slot 0 and blanks are left out: keys "", "A", "B", "" give "A・B".
        m_prtJoken.Append("　並べ替え: " & String.Join("・", JokenKey.Skip(1).Where(Function(k) k <> "")))
        m_Design_StartRow = If(IsGokei(), C_DSN_GOKEI_START_ROW, C_DSN_START_ROW)
        Dim ret As Integer = -255
        Try
            With XlsxReport1
                .FileName = gstrXlsDirNm & "\" & ExcelTemplateNm
                .Report.Start(m_MsgBoxTitle)
                .Report.File()
                .Page.Start(CStr(JokenField("DesignSheetNm")), "1")
                .Page.Repeat(1, C_DSN_PAGEROW)
                m_xlsOutRowCount = 0
                Dim dt As DataTable = m_ds.Tables(0)
                ' The first row supplies the key value for the first page's header.
                PrintHeader(dt.Rows(0))
                For i As Integer = 0 To dt.Rows.Count - 1
                    If IsGokei() Then
                        ' newKey1 is True on the first row or when KEY1_CD changes. newKey2 is
                        ' True when KEY2_CD changes, and also whenever newKey1 is True.
                        Dim newKey1 As Boolean = i = 0 OrElse CStr(dt.Rows(i)("KEY1_CD")) <> CStr(dt.Rows(i - 1)("KEY1_CD"))
                        Dim newKey2 As Boolean = newKey1 OrElse CStr(dt.Rows(i)("KEY2_CD")) <> CStr(dt.Rows(i - 1)("KEY2_CD"))
                        ' The key-change break isn't requested on the first or the last row. After
                        ' any break, both key codes are written again at the top of the new page.
                        If KaiPage(dt.Rows(i), i > 0 AndAlso i < dt.Rows.Count - 1 AndAlso newKey1) Then
                            newKey1 = True
                            newKey2 = True
                        End If
                        PrintRowGokei(dt.Rows(i), newKey1, newKey2)
                    Else
                        ' The break result doesn't matter here, since every 明細 row writes all its
                        ' items.
                        KaiPage(dt.Rows(i), i > 0 AndAlso KeyValue(dt.Rows(i)) <> KeyValue(dt.Rows(i - 1)))
                        PrintRowMeisai(dt.Rows(i))
                    End If
                    FrmSyori.SetBarValue(dt.Rows.Count, 0, i + 1)
                    ' DoEvents lets the cancel button's click be handled between rows.
                    Application.DoEvents()
                    If FrmSyori.CancelClicked Then
                        PO_ErrMsg = "処理を中止しました。"
                        ' Exit Try leaves ret at -255, with the cancel message in PO_ErrMsg.
                        Exit Try
                    End If
                Next
                .Page.End()
                .Report.End()
            End With
            CloseSyori()
            ret = 0
        Catch ex As Exception
            PO_ErrMsg = ErrText(ex)
        Finally
            ' The page and report are ended again on every exit, cancel and errors included.
            ' Failures here are ignored, so PO_ErrMsg keeps the first message.
            Try
                XlsxReport1.Page.End()
                XlsxReport1.Report.End()
            Catch
            End Try
        End Try
        Return ret
    End Function

    ''' <summary>並べ替え１の値（明細の改ページの判定）</summary>
    Private Function KeyValue(ByVal PI_Row As DataRow) As String
        Dim colNmKey() As String = CType(JokenField("ColNm_Key"), String())
        ' With key 1 unset, every row gives "" and no key break happens.
        If colNmKey(1) = "" Then Return ""
        Return CStr(PI_Row(colNmKey(1)))
    End Function

    ''' <summary>ページの見出し：会社、条件、作成日、並べ替え１（そのページの先頭の値）、表示項目の見出し</summary>
    Private Sub PrintHeader(ByVal PI_Row As DataRow)
        With XlsxReport1
            .Cell("**会社略名").Value = gstrKaiRyk
            .Cell("**条件").Value = m_prtJoken.ToString()
            ' The invariant culture keeps the yyyy/MM/dd form regardless of the user's settings.
            .Cell("**作成日").Value = Now.ToString("yyyy/MM/dd", Globalization.DateTimeFormatInfo.InvariantInfo) & "作成"
            If IsGokei() Then
                For i As Integer = 1 To 3
                    ' The full-width digit picks the named cell: i = 2 gives **並べ替え２タイトル.
                    .Cell("**並べ替え" & "１２３".Substring(i - 1, 1) & "タイトル").Value = JokenKey(i)
                Next
            Else
                Dim colNmKey() As String = CType(JokenField("ColNm_Key"), String())
                Dim colNmKeyRm() As String = CType(JokenField("ColNm_KeyRm"), String())
                ' Shows the key name, a colon and the row's key-1 value, plus the name column when
                ' it differs from the code column.
                .Cell("**並べ替え").Value = If(colNmKey(1) = "", "",
                    JokenKey(1) & "：" & CStr(PI_Row(colNmKey(1))) &
                    If(colNmKeyRm(1) = colNmKey(1), "", "　" & CStr(PI_Row(colNmKeyRm(1)))))
                For Each cd As CellDef In HyojiAll()
                    .Cell("**見出し", cd.pt.X, cd.pt.Y).Value = cd.JpnNm
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' 改ページ：並べ替え１改ページで並べ替え１が変わったとき（PI_KeyChanged）か、次の行がページに入らない
    ''' とき。改ページしたら True。
    ''' </summary>
    Private Function KaiPage(ByVal PI_Row As DataRow, ByVal PI_KeyChanged As Boolean) As Boolean
        Dim lines As Integer = If(IsGokei(), 1, CInt(JokenField("LineCount")))
        ' Breaks when the next record wouldn't end by row 60. For a two-line 明細 starting at row 7,
        ' 54 rows written gives 7 + 54 + 1 = 62 and breaks, while 52 gives 60 and fits. A 合計表
        ' starting at row 6 fits 55 rows.
        If Not ((CBool(JokenField("KaiPage")) AndAlso PI_KeyChanged) OrElse m_Design_StartRow + m_xlsOutRowCount + lines - 1 > C_DSN_PAGEROW) Then Return False
        XlsxReport1.Page.Next(True)
        XlsxReport1.Page.Repeat(1, C_DSN_PAGEROW)
        ' The header uses the row about to be printed, so the key value at the top belongs to the
        ' new page.
        PrintHeader(PI_Row)
        m_xlsOutRowCount = 0
        Return True
    End Function

    ''' <summary>明細の１件（２行形式は２行）</summary>
    Private Sub PrintRowMeisai(ByVal PI_Row As DataRow)
        For Each cd As CellDef In HyojiAll()
            ' The row offset is the rows already written on the page plus the item's Y.
            Dim cel As AdvanceSoftware.VBReport8.CellRange = XlsxReport1.Cell("**明細", cd.pt.X, m_xlsOutRowCount + cd.pt.Y)
            Dim fmt As String = NumFormat(cd.cellType)
            Dim d As Decimal
            ' 数値は書式つきの数値として（右に寄る）、ほかは表示のとおりの文字で
            If fmt <> "" AndAlso Decimal.TryParse(CellText(PI_Row, cd).Replace(",", ""), d) Then
                cel.Attr.Format = fmt
                cel.Value = d
            Else
                cel.Value = CellText(PI_Row, cd)
            End If
        Next
        ' The counter moves by LineCount, matching the page-full test in KaiPage.
        m_xlsOutRowCount += CInt(JokenField("LineCount"))
    End Sub

    ''' <summary>
    ''' 合計の１行：並べ替え１・２のコードと名称は変わったとき（とページの先頭）だけ書き、「計」は必ず書く。
    ''' 計の行は太字。
    ''' </summary>
    Private Sub PrintRowGokei(ByVal PI_Row As DataRow, ByVal PI_PrintKey1 As Boolean, ByVal PI_PrintKey2 As Boolean)
        Dim row As Integer = m_xlsOutRowCount
        With XlsxReport1
            For i As Integer = 1 To 3
                Dim no As String = "１２３".Substring(i - 1, 1)
                ' Key 3 is written on every row.
                Dim print As Boolean = If(i = 1, PI_PrintKey1, If(i = 2, PI_PrintKey2, True))
                If print Then
                    .Cell("**並べ替え" & no & "コード", 0, row).Value = CStr(PI_Row("KEY" & i & "_CD"))
                    .Cell("**並べ替え" & no & "名称", 0, row).Value = CStr(PI_Row("KEY" & i & "_NM"))
                ElseIf CStr(PI_Row("KEY" & i & "_NM")) = "計" Then
                    .Cell("**並べ替え" & no & "名称", 0, row).Value = "計"
                End If
            Next
            ' cols starts at 6 and grows by one for each value column present. With SUR,
            ' TARGET_KIN and TARGET_ZEI it ends at 9, the last column of the bold range.
            Dim cols As Integer = 6
            For Each v As String In C_GOKEI_VALUES
                Dim nm() As String = v.Split("|"c)
                If Not PI_Row.Table.Columns.Contains(nm(0)) Then Continue For
                cols += 1
                If TypeOf PI_Row(nm(0)) Is Decimal Then
                    .Cell("**" & nm(1), 0, row).Attr.Format = If(nm(0) = "SUR", gstrFmtSurSyosuDisp, "#,##0")
                End If
                ' Value columns missing from the result are skipped, and Decimals get their format
                ' before the value is written.
                .Cell("**" & nm(1), 0, row).Value = PI_Row(nm(0))
            Next
            If IsKeiRow(PI_Row) Then
                ' The bold range's row is m_Design_StartRow + row - 1, so start 6 and row 0 give
                ' 5. The range runs from 1 to cols.
                .Pos(1, m_Design_StartRow + row - 1, cols, m_Design_StartRow + row - 1).Attr.FontStyle = AdvanceSoftware.VBReport8.FontStyle.Bold
            End If
        End With
        m_xlsOutRowCount += 1
    End Sub

    Private Sub XlsxReport1_Error(ByVal sender As Object, ByVal e As AdvanceSoftware.VBReport8.ReportErrorEventArgs) Handles XlsxReport1.Error
        ' Report errors are passed on to Com02_JudgeVBReportError.
        Com02_JudgeVBReportError(XlsxReport1, e)
    End Sub
#End Region

    Private Sub CloseSyori()
        ' Can be called repeatedly: once FrmSyori is Nothing, later calls return at once. Errors
        ' while closing are ignored.
        If FrmSyori Is Nothing Then Exit Sub
        Try
            FK01_FncToTopGamen(Me.Handle, "")
            FrmSyori.Close()
        Catch
        End Try
        FrmSyori = Nothing
    End Sub

    ''' <summary>エラーの知らせ：メッセージ、画面のクラス、呼んだメソッド</summary>
    Private Function ErrText(ByVal ex As Exception) As String
        ' Frame 1 is the method that called ErrText, so the name given is the handler that caught
        ' the exception, not where it was thrown.
        Dim m As Reflection.MethodBase = New StackTrace().GetFrame(1).GetMethod()
        Return ex.Message & vbCrLf & vbCrLf & Me.GetType().ToString() & vbCrLf & m.Name
    End Function

End Class

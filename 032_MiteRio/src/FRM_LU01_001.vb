Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' 売上明細表 メイン画面。帳票（標準の条件・保存した条件）を選び、売上日・並べ替え・抽出条件を
''' 指定して検索（F1）し、明細（帳票の表示項目）または合計（計・会社計の行つき）を一覧に出す。
''' 条件の保存・削除、データ出力（F9、項目は FK12 で選ぶ）、印刷（F10）、エクセル（F11）。
''' </summary>
Public Class FRM_LU01_001

    Private Enum MyMode
        InitErr
        Init
        Hyoji
    End Enum

    ''' <summary>デザイン（テンプレートのシート）：明細表の明細の先頭行、合計表の先頭行、1 ページの行数</summary>
    Private Const C_DSN_START_ROW As Integer = 7
    Private Const C_DSN_GOKEI_START_ROW As Integer = 6
    Private Const C_DSN_PAGEROW As Integer = 60

    ''' <summary>抽出条件の行：見出し、条件（From）の項目、範囲の終わり（To）の項目（Joken の名前）</summary>
    Private Shared ReadOnly C_JOKEN_ITEMS As String(,) = {
        {"伝票No", "DenNoFr", "DenNoTo"}, {"売上計上済", "KeijoOn", ""}, {"売上未計上", "KeijoOff", ""}, {"事業所", "JigyouCd", ""}, {"部課", "BukaCd", ""},
        {"担当者", "TanCd", ""}, {"得意先", "TokskCd", ""}, {"納入先", "NounyuCd", ""}, {"請求締日", "SimeYmd", ""}, {"ご担当者", "Gotantou_Like", ""},
        {"先方注文No", "TokskTno_Like", ""}, {"地区", "TikuCd", ""}, {"件名", "Kenmei_Like", ""}, {"摘要", "Tekiyou_Like", ""}, {"メモ", "Memo_Like", ""},
        {"入力者", "InpmanCd", ""}, {"更新日", "ChgYmdFr", "ChgYmdTo"}, {"伝区", "DenkuCd", ""}, {"倉庫", "SoukoCd", ""}, {"受注No", "JyuNoFr", "JyuNoTo"},
        {"商品", "HinCdFr", "HinCdTo"}, {"品名", "Hinmei_Like", ""}, {"規格・型番", "HinNm2_Like", ""}, {"賞味期限", "SellByYmdFr", "SellByYmdTo"},
        {"入数", "IriSurFr", "IriSurTo"}, {"ケース数", "CaseSurFr", "CaseSurTo"}, {"課税区分", "KazeiCd", ""}, {"重量", "JurFr", "JurTo"},
        {"数量", "SurFr", "SurTo"}, {"単価", "TankaFr", "TankaTo"}, {"金額", "KinFr", "KinTo"}, {"LotNo", "LotNoFr", "LotNoTo"},
        {"Lot連番", "LotRenbanFr", "LotRenbanTo"}, {"備考", "Bikou_Like", ""}, {"マーク（1:あり 0:なし）", "Mark", ""},
        {"得意先区分１", "TokskKbn1", ""}, {"得意先区分２", "TokskKbn2", ""}, {"得意先区分３", "TokskKbn3", ""}, {"得意先区分４", "TokskKbn4", ""}, {"得意先区分５", "TokskKbn5", ""},
        {"得意先分類１", "TokskBnrCd1", ""}, {"得意先分類２", "TokskBnrCd2", ""}, {"得意先分類３", "TokskBnrCd3", ""}, {"得意先分類４", "TokskBnrCd4", ""}, {"得意先分類５", "TokskBnrCd5", ""},
        {"得意先締日", "TokskSime", ""}, {"入金グループ", "NyukinGrpKbn", ""}, {"得意先事業所", "TokJigyouCd", ""}, {"得意先部課", "TokBukaCd", ""}, {"得意先担当者", "TokTanCd", ""},
        {"ﾛｯﾄ区分（通常商品）", "LotFl_Normal", ""}, {"ﾛｯﾄ区分（ﾛｯﾄ商品）", "LotFl_Lot", ""},
        {"商品区分１", "HinKbn1", ""}, {"商品区分２", "HinKbn2", ""}, {"商品区分３", "HinKbn3", ""}, {"商品区分４", "HinKbn4", ""}, {"商品区分５", "HinKbn5", ""},
        {"商品分類１", "HinBnrCd1", ""}, {"商品分類２", "HinBnrCd2", ""}, {"商品分類３", "HinBnrCd3", ""},
        {"商品分類４", "HinBnrCd4", ""}, {"商品分類５", "HinBnrCd5", ""}, {"商品分類６", "HinBnrCd6", ""},
        {"消込　全額消込済", "KesiAll", ""}, {"消込　未消込", "KesiZan", ""}, {"税込み", "ZeiKomi", ""},
        {"請求時一括税出力法（0:伝票 1:行）", "ZeiSyutuHou", ""}, {"メモ行表示", "MeisaiMemo", ""}, {"並べ替え1改ページ", "KaiPage", ""}}

    ''' <summary>データ出力の項目：見出し、SQL の列（GetExportData の表の別名で）</summary>
    Private Shared ReadOnly C_EXPORT_COLS As String(,) = {
        {"伝票No", "H.DEN_NO"}, {"売上日", "H.DEN_YMD"}, {"請求締日", "H.SIME_YMD"}, {"得意先ｺｰﾄﾞ", "H.TOKSK_CD"}, {"得意先名１", "H.TOKSK_NM1"},
        {"得意先略名", "TK.TOKSK_RM"}, {"請求先ｺｰﾄﾞ", "H.SEQSK_CD"}, {"請求先略名", "SEQ.TOKSK_RM"}, {"事業所", "JG.JIGYOU_RM"}, {"部課", "BK.BUKA_NM"},
        {"担当者ｺｰﾄﾞ", "H.TAN_CD"}, {"担当者名", "TN.TAN_RM"}, {"納入先名１", "H.NOUNYU_NM1"}, {"地区名", "TI.TIKU_NM"}, {"件名", "H.KENMEI"},
        {"メモ", "H.MEMO"}, {"行No", "B.LINE_NO"}, {"伝区", "DN.DENKU_RM"}, {"商品ｺｰﾄﾞ", "B.HIN_CD"}, {"品名", "B.HIN_NM1"}, {"型番・規格", "B.KIKAKU"},
        {"倉庫", "SO.SOUKO_RM"}, {"LotNo", "B.LOT_NO"}, {"数量", "B.SUR"}, {"重量", "B.JUR"}, {"単位", "B.TANI_NM"}, {"単価", "B.TANKA"},
        {"税抜金額", "B.ZEIOFF"}, {"金額", "B.KIN"}, {"原価", "B.GEN_ZEIOFF"}, {"粗利", "(B.ZEIOFF - B.GEN_ZEIOFF) AS ARARI"},
        {"未消込額", "ISNULL(KESI.MIKESI_KIN, 0) AS MIKESI_KIN"}, {"受注No", "B.JYU_NO"}, {"備考１", "B.BIKOU"}, {"備考２", "B.BIKOU2"},
        {"商品分類１", "HNB1.HIN_BNR_NM"}, {"得意先分類１", "TKB1.TOKSK_BNR_NM"}}

    ''' <summary>合計表の値の列：結果の列名|見出し（帳票の名前付きセル「**見出し」）。結果にある列だけ出す。</summary>
    Private Shared ReadOnly C_GOKEI_VALUES As String() = {"SUR|数量", "TARGET_KIN|金額", "TARGET_ZEI|消費税", "ARARI|粗利", "ARARI_RITU|粗利率"}

    Private m_mode As MyMode
    ''' <summary>一覧に出したデータ（印刷・エクセルも）</summary>
    Private m_ds As DataSet
    ''' <summary>帳票の見出しに書く条件</summary>
    Private ReadOnly m_prtJoken As New StringBuilder
    ''' <summary>印刷中のページに書いた行数</summary>
    Private m_xlsOutRowCount As Integer
    ''' <summary>印刷するデザインの明細の先頭行（明細表・合計表）</summary>
    Private m_Design_StartRow As Integer

#Region "開始・終了"
    Public Sub New()
        InitializeComponent()
        Dim retMsg As String = ""
        Dim iniPara As String = ""
        Try
            Me.Text = lblFrmTitle.Text
            m_Joken.Initialize()
            ' 前回の画面の位置・大きさ（最小化で閉じたときは戻さない）、プレビューの有無
            If Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "WindowState", iniPara) = 0 AndAlso iniPara <> "" Then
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
            chkPreview.Checked = Not (Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "Preview", iniPara) = 0 AndAlso iniPara = "0")

            m_ExcelTemplateNm = "FkHb_ListFmt" & gstrPgID & "_" & gstrPgNm & ".xlsx"

            ' 伝票日付は今月
            txtDenYmdFr.Text = Now.ToString("yyyyMM", Globalization.DateTimeFormatInfo.InvariantInfo) & "01"
            txtDenYmdTo.Text = Com06_99toDD(txtDenYmdFr.Text.Substring(0, 6) & "99")

            SetSortCombo(cboKey1, cboKey2, cboKey3)
            SetSpdDefine()

            m_defaultJoken.Clear()
            m_defaultJoken.AddRange({C_DEFAULT_JOKEN_TOK_2, C_DEFAULT_JOKEN_HIN_2, C_DEFAULT_JOKEN_TAN_2, C_DEFAULT_JOKEN_TOK_1,
                                     C_DEFAULT_JOKEN_HIN_1, C_DEFAULT_JOKEN_TAN_1, C_DEFAULT_JOKEN_GOKEI, C_DEFAULT_JOKEN_GOKEI_ZEI})
            m_DefaultJokenCount = m_defaultJoken.Count
            If SetCboJoken("", retMsg) < 0 Then Exit Try
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            If retMsg <> "" Then
                MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_LU01_001_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim retMsg As String = ""
        Try
            If FK01_UpdateActivePG(gstrPgID, Me.Handle, retMsg) < 0 Then Exit Try
            SubChangeMode(MyMode.Init)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            If retMsg <> "" Then
                MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                SubChangeMode(MyMode.InitErr)
            End If
        End Try
    End Sub

    Private Sub FRM_LU01_001_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "WindowState", CStr(Me.WindowState))
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenWidth", CStr(Me.Width))
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenHeight", CStr(Me.Height))
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenTop", CStr(Me.Top))
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "GamenLeft", CStr(Me.Left))
        Com05_IniSet(gstrMyPgIniFullPath, Me.Name, "Preview", If(chkPreview.Checked, "1", "0"))
    End Sub

    ''' <summary>F1：検索</summary>
    Private Sub FRM_LU01_001_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 AndAlso Me.Enabled AndAlso Not CtlDef.GetCustomControlIsDroppedDown(ActiveControl) Then
            e.Handled = True
            btnSearch_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)
        For Each idx As FRM_COM01_001.SyoriBtnIdxCom In {SyoriBtnIdxCom.F5, SyoriBtnIdxCom.F6, SyoriBtnIdxCom.F7, SyoriBtnIdxCom.F8}
            SyoriBtnChg(idx, SyoriBtnState.OutOfUse)
        Next
        ' データ出力は条件だけで行える。印刷・エクセルは一覧を出した後、帳票がデザインシートを名指すとき。
        Dim canPrint As Boolean = PI_Mode = MyMode.Hyoji AndAlso m_Joken.DesignSheetNm <> ""
        SyoriBtnChg(SyoriBtnIdxCom.F9, If(PI_Mode = MyMode.InitErr, SyoriBtnState.OutOfUse, SyoriBtnState.CanUse))
        SyoriBtnChg(SyoriBtnIdxCom.F10, If(canPrint, SyoriBtnState.CanUse, SyoriBtnState.OutOfUse))
        SyoriBtnChg(SyoriBtnIdxCom.F11, If(canPrint, SyoriBtnState.CanUse, SyoriBtnState.OutOfUse))
        pnl1.Enabled = PI_Mode <> MyMode.InitErr
        m_mode = PI_Mode
    End Sub
#End Region

#Region "帳票（条件）の選択・保存・削除"
    ''' <summary>
    ''' 帳票の一覧：標準の条件の後に保存した条件（C_USER_JOKEN_MAX まで）。PI_SelNm を選ぶ（なければ先頭）。
    ''' </summary>
    Private Function SetCboJoken(ByVal PI_SelNm As String, ByRef PO_ErrMsg As String) As Integer
        Dim names As New List(Of String)
        If FK12.GetJokenNmList(names, PO_ErrMsg) < 0 Then Return -255
        m_defaultJoken.RemoveRange(m_DefaultJokenCount, m_defaultJoken.Count - m_DefaultJokenCount)
        m_defaultJoken.AddRange(names)
        cboJoken.Items.Clear()
        For Each nm As String In m_defaultJoken
            cboJoken.AddList(nm, nm)
        Next
        cboJoken.SelectedIndex = Math.Max(0, m_defaultJoken.IndexOf(PI_SelNm))
        Return 0
    End Function

    ''' <summary>帳票を選んだら、その条件を m_Joken に読んで画面に出す</summary>
    Private Sub cboJoken_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboJoken.SelectedIndexChanged
        Dim retMsg As String = ""
        Dim idx As Integer = cboJoken.SelectedIndex
        If idx < 0 Then Exit Sub
        Try
            Dim nm As String = m_defaultJoken(idx)
            Dim isUser As Boolean = idx >= m_DefaultJokenCount
            Dim ret As Integer = If(isUser, SetUserJoken(nm, retMsg), SetDefaultJoken(nm, retMsg))
            If ret < 0 Then Exit Try
            ShowJoken()
            txtJokenNm.Text = If(isUser, nm, "")
            btnJokenDel.Enabled = isUser
            ClearList()
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            If retMsg <> "" Then MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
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
            If m_defaultJoken.IndexOf(nm) >= 0 AndAlso m_defaultJoken.IndexOf(nm) < m_DefaultJokenCount Then
                retMsg = "標準の帳票と同じ条件名は使えません"
                Exit Try
            End If
            If m_defaultJoken.IndexOf(nm) < 0 AndAlso m_defaultJoken.Count - m_DefaultJokenCount >= C_USER_JOKEN_MAX Then
                retMsg = "保存できる条件は " & C_USER_JOKEN_MAX & " 件までです"
                Exit Try
            End If
            If ReadJoken(retMsg) < 0 Then Exit Try
            m_Joken.JokenNm = nm
            If gcnnMain.BeginTrans() < 0 Then
                retMsg = "トランザクションの開始に失敗しました"
                Exit Try
            End If
            inTrans = True
            If SaveUserJoken(nm, m_Joken, retMsg) < 0 Then Exit Try
            gcnnMain.Commit()
            inTrans = False
            If SetCboJoken(nm, retMsg) < 0 Then Exit Try
            MessageBox.Show("条件を保存しました", C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            If inTrans Then gcnnMain.RollBack()
            If retMsg <> "" Then MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>条件削除：選んでいる保存した条件を消す</summary>
    Private Sub btnJokenDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnJokenDel.Click
        Dim retMsg As String = ""
        Try
            Dim idx As Integer = cboJoken.SelectedIndex
            If idx < m_DefaultJokenCount Then Exit Try
            Dim nm As String = m_defaultJoken(idx)
            If MessageBox.Show("条件「" & nm & "」を削除しますか？", C_MSGBOX_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Try
            If FK12.DeleteUserJoken(nm, retMsg) < 0 Then Exit Try
            SetCboJoken("", retMsg)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            If retMsg <> "" Then MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>m_Joken を画面（並べ替え、抽出条件、帳票の形式）に出す</summary>
    Private Sub ShowJoken()
        Dim cbos() As Ctl_GcColorCombo = {Nothing, cboKey1, cboKey2, cboKey3}
        For i As Integer = 1 To 3
            cbos(i).SelectedIndex = 0
            For j As Integer = 0 To cbos(i).Items.Count - 1
                If CStr(cbos(i).Items(j).Tag) = m_Joken.Key(i) Then cbos(i).SelectedIndex = j
            Next
        Next
        If m_Joken.DenYmdFr <> "" Then txtDenYmdFr.Text = m_Joken.DenYmdFr
        If m_Joken.DenYmdTo <> "" Then txtDenYmdTo.Text = m_Joken.DenYmdTo
        Dim sv As SheetView = spdJoken_Sheet1
        For r As Integer = 0 To C_JOKEN_ITEMS.GetLength(0) - 1
            For c As Integer = 1 To 2
                If C_JOKEN_ITEMS(r, c) <> "" Then sv.Cells(r, c).Value = JokenValue(C_JOKEN_ITEMS(r, c))
            Next
        Next
        lblLayout.Text = If(IsGokei(), "合計表", If(m_Joken.LineCount = 1, "明細表（１行形式）", "明細表（２行形式）")) &
            If(m_Joken.DesignSheetNm = "", "", "　デザイン：" & m_Joken.DesignSheetNm)
    End Sub

    ''' <summary>画面の条件を m_Joken に入れる。入力の誤りは -255（PO_ErrMsg）。</summary>
    Private Function ReadJoken(ByRef PO_ErrMsg As String) As Integer
        Dim cbos() As Ctl_GcColorCombo = {Nothing, cboKey1, cboKey2, cboKey3}
        Dim keys(3) As String
        For i As Integer = 1 To 3
            keys(i) = If(cbos(i).SelectedItem Is Nothing, "", CStr(cbos(i).SelectedItem.Tag))
        Next
        If keys(2) = "" AndAlso keys(3) <> "" Then
            PO_ErrMsg = "並べ替え３を指定する場合は並べ替え２を指定してください"
            ActiveControl = cboKey2
            Return -255
        End If
        If keys(1) = keys(2) OrElse (keys(3) <> "" AndAlso (keys(3) = keys(1) OrElse keys(3) = keys(2))) Then
            PO_ErrMsg = "並べ替えが重複しています"
            ActiveControl = cboKey1
            Return -255
        End If
        If txtDenYmdFr.Text <> "" AndAlso txtDenYmdTo.Text <> "" AndAlso txtDenYmdFr.Text > txtDenYmdTo.Text Then
            PO_ErrMsg = lblDenYmd.Text & "の範囲指定が不正です"
            ActiveControl = txtDenYmdFr
            Return -255
        End If
        For i As Integer = 1 To 3
            m_Joken.Key(i) = keys(i)
        Next
        m_Joken.DenYmdFr = txtDenYmdFr.Text
        m_Joken.DenYmdTo = txtDenYmdTo.Text
        Dim sv As SheetView = spdJoken_Sheet1
        For r As Integer = 0 To C_JOKEN_ITEMS.GetLength(0) - 1
            For c As Integer = 1 To 2
                If C_JOKEN_ITEMS(r, c) <> "" Then SetJokenValue(C_JOKEN_ITEMS(r, c), sv.Cells(r, c).Value)
            Next
        Next
        Return 0
    End Function

    ''' <summary>m_Joken の項目 PI_Field の値（文字はそのまま、True/False はチェック）</summary>
    Private Function JokenValue(ByVal PI_Field As String) As Object
        Dim v As Object = GetType(MDL_LU01_001.Joken).GetField(PI_Field).GetValue(m_Joken)
        Return If(TypeOf v Is [Enum], CObj(CStr(CInt(v))), v)
    End Function

    ''' <summary>m_Joken の項目 PI_Field に、一覧のセルの値を入れる</summary>
    Private Sub SetJokenValue(ByVal PI_Field As String, ByVal PI_Value As Object)
        Dim fld As Reflection.FieldInfo = GetType(MDL_LU01_001.Joken).GetField(PI_Field)
        Dim boxed As ValueType = m_Joken
        If fld.FieldType Is GetType(Boolean) Then
            fld.SetValue(boxed, PI_Value IsNot Nothing AndAlso CBool(PI_Value))
        ElseIf fld.FieldType.IsEnum Then
            fld.SetValue(boxed, [Enum].ToObject(fld.FieldType, CInt(Val(PI_Value))))
        Else
            fld.SetValue(boxed, If(PI_Value Is Nothing, "", CStr(PI_Value).Trim()))
        End If
        m_Joken = CType(boxed, MDL_LU01_001.Joken)
    End Sub
#End Region

#Region "検索・一覧"
    Private Sub SetSpdDefine()
        Dim sv As SheetView = spdJoken_Sheet1
        sv.RowCount = C_JOKEN_ITEMS.GetLength(0)
        For r As Integer = 0 To sv.RowCount - 1
            Dim nm As String = C_JOKEN_ITEMS(r, 0)
            ' 商品分類の見出しは運用設定の名称
            If C_JOKEN_ITEMS(r, 1).StartsWith("HinBnrCd") Then
                nm = {gstrHIN_BNR1, gstrHIN_BNR2, gstrHIN_BNR3, gstrHIN_BNR4, gstrHIN_BNR5, gstrHIN_BNR6}(CInt(C_JOKEN_ITEMS(r, 1).Substring(8)) - 1)
            End If
            sv.Cells(r, 0).Value = nm
            sv.Cells(r, 0).BackColor = Color.FromArgb(153, 221, 187)
            If JokenValue(C_JOKEN_ITEMS(r, 1)).GetType() Is GetType(Boolean) Then sv.Cells(r, 1).CellType = New CheckBoxCellType()
            If C_JOKEN_ITEMS(r, 2) = "" Then
                sv.Cells(r, 2).Locked = True
                sv.Cells(r, 2).BackColor = SystemColors.Control
            End If
        Next
    End Sub

    ''' <summary>一覧を空にする（条件を変えたとき）</summary>
    Private Sub ClearList()
        spdMain_Sheet1.RowCount = 0
        spdMain_Sheet1.ColumnCount = 0
        m_ds = Nothing
        If m_mode = MyMode.Hyoji Then SubChangeMode(MyMode.Init)
    End Sub

    ''' <summary>検索：明細表は GetData、合計表は GetGokeiData（計・会社計の行つき）の結果を一覧に出す</summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim retMsg As String = ""
        Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ClearList()
            If ReadJoken(retMsg) < 0 Then Exit Try

            m_frmSyori = New FRM_COM09_001(Me, True, "データ取得中")
            m_frmSyori.SetBarValue(1, 0, 0)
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
            SubChangeMode(MyMode.Hyoji)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            CloseSyori()
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> "" Then MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>明細：帳票の表示項目を列に、２行形式は１件を２行で</summary>
    Private Sub ShowMeisai()
        Dim sv As SheetView = spdMain_Sheet1
        Dim lines As Integer = m_Joken.LineCount
        Dim cells As List(Of MDL_LU01_001.CellDef) = m_Joken.Hyoji_1.Concat(If(lines = 2, m_Joken.Hyoji_2, New List(Of MDL_LU01_001.CellDef))).ToList()
        Dim dt As DataTable = m_ds.Tables(0)
        sv.ColumnHeader.RowCount = lines
        sv.ColumnCount = If(cells.Count = 0, 0, cells.Max(Function(c) c.pt.X) + 1)
        ' 列の幅は１行目の項目の幅、２行目の項目のほうが広ければその幅
        For Each cd As MDL_LU01_001.CellDef In m_Joken.Hyoji_1
            sv.Columns(cd.pt.X).Width = cd.cellWidth
        Next
        For Each cd As MDL_LU01_001.CellDef In cells
            sv.ColumnHeader.Cells(cd.pt.Y, cd.pt.X).Value = cd.JpnNm
            If cd.pt.Y = 1 AndAlso sv.Columns(cd.pt.X).Width < cd.cellWidth Then sv.Columns(cd.pt.X).Width = cd.cellWidth
        Next
        sv.RowCount = dt.Rows.Count * lines
        For r As Integer = 0 To dt.Rows.Count - 1
            For Each cd As MDL_LU01_001.CellDef In cells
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
            If col.ColumnName = "KEY_KEI_FL" Then Continue For
            If col.ColumnName.StartsWith("KEY") AndAlso m_Joken.Key(CInt(col.ColumnName.Substring(3, 1))) = "" Then Continue For
            cols.Add(col)
        Next
        sv.ColumnHeader.RowCount = 1
        sv.ColumnCount = cols.Count
        sv.RowCount = dt.Rows.Count
        For c As Integer = 0 To cols.Count - 1
            Dim nm As String = cols(c).ColumnName
            sv.ColumnHeader.Cells(0, c).Value = GokeiTitle(nm)
            sv.Columns(c).Width = If(nm.EndsWith("_NM"), 160, If(nm.EndsWith("_CD"), 110, 100))
            Dim isNum As Boolean = Not nm.StartsWith("KEY")
            For r As Integer = 0 To dt.Rows.Count - 1
                Dim v As Object = dt.Rows(r)(nm)
                sv.Cells(r, c).Value = If(IsDBNull(v), "", If(isNum, NumText(v, If(nm = "SUR", gstrFmtSurSyosuDisp, "#,##0")), CStr(v)))
                sv.Cells(r, c).HorizontalAlignment = If(isNum, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
            Next
        Next
        For r As Integer = 0 To dt.Rows.Count - 1
            If IsKeiRow(dt.Rows(r)) Then sv.Rows(r).BackColor = gcolorGokeiBack
        Next
    End Sub

    ''' <summary>合計表の列の見出し</summary>
    Private Function GokeiTitle(ByVal PI_ColNm As String) As String
        If PI_ColNm.StartsWith("KEY") Then
            Return If(PI_ColNm.EndsWith("_CD"), m_Joken.Key(CInt(PI_ColNm.Substring(3, 1))), "名称")
        End If
        For Each v As String In C_GOKEI_VALUES
            If v.Split("|"c)(0) = PI_ColNm Then Return v.Split("|"c)(1)
        Next
        Return PI_ColNm
    End Function

    ''' <summary>計の行（KEY_KEI_FL 1）と最後の会社計の行</summary>
    Private Function IsKeiRow(ByVal PI_Row As DataRow) As Boolean
        Return CInt(PI_Row("KEY_KEI_FL")) = 1 OrElse PI_Row Is PI_Row.Table.Rows(PI_Row.Table.Rows.Count - 1)
    End Function

    ''' <summary>明細の１項目の表示（日付は yyyy/MM/dd、数値は書式つき）</summary>
    Private Shared Function CellText(ByVal PI_Row As DataRow, ByVal PI_Def As MDL_LU01_001.CellDef) As String
        If PI_Def.fieldNm = "" OrElse Not PI_Row.Table.Columns.Contains(PI_Def.fieldNm) Then Return ""
        Dim v As Object = PI_Row(PI_Def.fieldNm)
        If IsDBNull(v) Then Return ""
        If PI_Def.format = MDL_LU01_001.enmOutFormat.day Then Return Com06_DayFmt(CStr(v).Trim())
        If NumFormat(PI_Def.cellType) <> "" Then Return NumText(v, NumFormat(PI_Def.cellType))
        Return CStr(v)
    End Function

    ''' <summary>数値の項目の書式（数値でなければ ""）</summary>
    Private Shared Function NumFormat(ByVal PI_Type As MDL_LU01_001.enmCellType) As String
        Select Case PI_Type
            Case MDL_LU01_001.enmCellType.Sur : Return gstrFmtSurSyosuDisp
            Case MDL_LU01_001.enmCellType.Jur : Return gstrFmtJurSyosuDisp
            Case MDL_LU01_001.enmCellType.Tnk : Return gstrFmtTankaSyosuDisp
            Case MDL_LU01_001.enmCellType.Kin : Return "#,##0"
        End Select
        Return ""
    End Function

    Private Shared Function NumText(ByVal PI_Value As Object, ByVal PI_Format As String) As String
        Dim d As Decimal
        If Decimal.TryParse(CStr(PI_Value), d) Then Return d.ToString(PI_Format)
        Return CStr(PI_Value)
    End Function

    Private Shared Function CellAlign(ByVal PI_Type As MDL_LU01_001.enmCellType) As CellHorizontalAlignment
        Select Case PI_Type
            Case MDL_LU01_001.enmCellType.LeftTxt : Return CellHorizontalAlignment.Left
            Case MDL_LU01_001.enmCellType.CenterTxt : Return CellHorizontalAlignment.Center
        End Select
        Return CellHorizontalAlignment.Right
    End Function
#End Region

#Region "列の幅"
    ''' <summary>明細の１行目の列の幅を帳票ごとに ini に残す（その帳票を次に選ぶと AddHyoji が使う）</summary>
    Private Sub spdMain_ColumnWidthChanged(ByVal sender As Object, ByVal e As ColumnWidthChangedEventArgs) Handles spdMain.ColumnWidthChanged
        If m_ds Is Nothing OrElse IsGokei() Then Exit Sub
        For Each ext As ColumnWidthChangeExtents In e.ColumnList
            For c As Integer = ext.FirstColumn To ext.LastColumn
                Com05_IniSet(gstrMyPgIniFullPath, C_MSGBOX_TITLE & "_" & m_Joken.JokenNm & "_幅", CStr(c), CStr(CInt(spdMain_Sheet1.Columns(c).Width)))
            Next
        Next
    End Sub
#End Region

#Region "データ出力（F9）"
    ''' <summary>データ出力：出力する項目と並べ替えを選び（FK12）、条件に合うデータを CSV に書く</summary>
    Protected Overrides Sub SubF9Syori()
        Dim retMsg As String = ""
        Try
            If ReadJoken(retMsg) < 0 Then Exit Try
            If FK12.FK12_SelectCol(Me, C_MSGBOX_TITLE, C_EXPORT_COLS) <> 0 Then Exit Try
            Dim outPath As String = ""
            If COM08_ShowOpenFileDialog("保存先のファイルを指定してください", C_MSGBOX_TITLE & ".csv", gstrMyTmpDirNm, outPath, retMsg) < 0 Then Exit Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            m_frmSyori = New FRM_COM09_001(Me, False, "データ出力中")
            m_frmSyori.SetBarValue(1, 0, 0)
            Dim ds As New DataSet
            If GetExportData(ds, retMsg) < 0 Then Exit Try
            WriteCsv(ds.Tables(0), outPath)
            CloseSyori()
            MessageBox.Show(ds.Tables(0).Rows.Count & " 件を出力しました" & vbCrLf & outPath, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            CloseSyori()
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> "" Then MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>選んだ項目（先頭の伝票・行の番号の後の列）を見出しつきの CSV（Shift_JIS）に書く</summary>
    Private Shared Sub WriteCsv(ByVal PI_Dt As DataTable, ByVal PI_Path As String)
        Dim heads As New List(Of String)
        For Each sel As FK12.gtypFK12_ColSelect In FK12.gusrFK12_ColSelect
            For i As Integer = 0 To C_EXPORT_COLS.GetLength(0) - 1
                If C_EXPORT_COLS(i, 1) = sel.SqlColNm Then heads.Add(C_EXPORT_COLS(i, 0))
            Next
        Next
        Using sw As New StreamWriter(PI_Path.Replace("\"c, Path.DirectorySeparatorChar), False, Encoding.GetEncoding("shift_jis"))
            sw.WriteLine(String.Join(",", heads.Select(AddressOf CsvField)))
            For Each row As DataRow In PI_Dt.Rows
                Dim vals As New List(Of String)
                For c As Integer = 2 To PI_Dt.Columns.Count - 1
                    Dim v As Object = row(c)
                    vals.Add(CsvField(If(TypeOf v Is Decimal, CDec(v).ToString("0.####"), If(IsDBNull(v), "", CStr(v)))))
                Next
                sw.WriteLine(String.Join(",", vals))
            Next
        End Using
    End Sub

    Private Shared Function CsvField(ByVal PI_Text As String) As String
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
            Com05_IniGet(gstrMyPgIniFullPath, Me.Name, "ZenkaiPrinterName", selectPrinter)
            Dim usePrinter As String = Com02_CheckWanPrinter(selectPrinter, defPrinter, found)
            If usePrinter = "" Then
                usePrinter = defPrinter
                If Not chkPreview.Checked AndAlso usePrinter = "" Then
                    retMsg = "使えるプリンタがありませんでした。印刷を中止します" & vbCrLf & "プリンタを設定してください"
                    Exit Try
                End If
            End If
            FK01_SetDefaultPrinter(usePrinter)
            If PrintCommon(False, retMsg) < 0 Then Exit Try
            Using frmPreview As New FRM_COM01_Preview(C_MSGBOX_TITLE, gstrMyTmpDirNm & "\" & C_MSGBOX_TITLE, usePrinter)
                frmPreview.SetDocument(XlsxReport1.GetDocument(C_MSGBOX_TITLE))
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
            If retMsg <> "" Then MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Protected Overrides Sub SubF11Syori()
        Dim retMsg As String = ""
        Try
            Dim wkPath As String = ""
            If COM08_ShowOpenFileDialog("保存先のファイルを指定してください", C_MSGBOX_TITLE & ".xlsx", gstrMyTmpDirNm, wkPath, retMsg) < 0 Then Exit Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            If PrintCommon(True, retMsg) < 0 Then Exit Try
            Using frmPreview As New FRM_COM01_Preview(C_MSGBOX_TITLE, wkPath, "")
                frmPreview.SetDocument(XlsxReport1.GetDocument(C_MSGBOX_TITLE))
                frmPreview.ExcelOutDirect()
            End Using
            m_frmSyori = New FRM_COM09_001(Me, True, "エクセル編集中")
            m_frmSyori.SetBarValue(1, 0, 0)
            If COM08_RunMacro2(gstrXlsDirNm, C_XLS_CONVERT_FILENM, C_XLS_CONVERT_MACRONM, wkPath, retMsg,
                               New String() {wkPath, CStr(C_DSN_PAGEROW), CStr(m_Design_StartRow)}) <> 0 Then Exit Try
            CloseSyori()
            Process.Start(wkPath)
        Catch ex As Exception
            retMsg = ErrText(ex)
        Finally
            CloseSyori()
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> "" Then MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>一覧のデータを帳票のデザインシート（m_Joken.DesignSheetNm）に書く</summary>
    Private Function PrintCommon(ByVal PI_ForExcel As Boolean, ByRef PO_ErrMsg As String) As Integer
        If Com05_CheckFileExist(gstrXlsDirNm & "\" & m_ExcelTemplateNm, False) <> 0 Then
            PO_ErrMsg = "デザインファイルがありません" & vbCrLf & "(" & gstrXlsDirNm & "\" & m_ExcelTemplateNm & ")"
            Return -255
        End If
        m_frmSyori = New FRM_COM09_001(Me, True, "データ出力中")
        m_frmSyori.SetBarValue(m_ds.Tables(0).Rows.Count, 0, 0)
        m_prtJoken.Length = 0
        m_prtJoken.Append(m_Joken.JokenNm & "　" & lblDenYmd.Text & ": " & Com06_DayFmt(m_Joken.DenYmdFr) & "～" & Com06_DayFmt(m_Joken.DenYmdTo))
        m_prtJoken.Append("　並べ替え: " & String.Join("・", m_Joken.Key.Skip(1).Where(Function(k) k <> "")))
        m_Design_StartRow = If(IsGokei(), C_DSN_GOKEI_START_ROW, C_DSN_START_ROW)
        Dim ret As Integer = -255
        Try
            With XlsxReport1
                .FileName = gstrXlsDirNm & "\" & m_ExcelTemplateNm
                .Report.Start(C_MSGBOX_TITLE)
                .Report.File()
                .Page.Start(m_Joken.DesignSheetNm, "1")
                .Page.Repeat(1, C_DSN_PAGEROW)
                m_xlsOutRowCount = 0
                Dim dt As DataTable = m_ds.Tables(0)
                PrintHeader(dt.Rows(0))
                For i As Integer = 0 To dt.Rows.Count - 1
                    If IsGokei() Then
                        Dim newKey1 As Boolean = i = 0 OrElse CStr(dt.Rows(i)("KEY1_CD")) <> CStr(dt.Rows(i - 1)("KEY1_CD"))
                        Dim newKey2 As Boolean = newKey1 OrElse CStr(dt.Rows(i)("KEY2_CD")) <> CStr(dt.Rows(i - 1)("KEY2_CD"))
                        If KaiPage(dt.Rows(i), i > 0 AndAlso i < dt.Rows.Count - 1 AndAlso newKey1) Then
                            newKey1 = True
                            newKey2 = True
                        End If
                        PrintRowGokei(dt.Rows(i), newKey1, newKey2)
                    Else
                        KaiPage(dt.Rows(i), i > 0 AndAlso KeyValue(dt.Rows(i)) <> KeyValue(dt.Rows(i - 1)))
                        PrintRowMeisai(dt.Rows(i))
                    End If
                    m_frmSyori.SetBarValue(dt.Rows.Count, 0, i + 1)
                    Application.DoEvents()
                    If m_frmSyori.CancelClicked Then
                        PO_ErrMsg = "処理を中止しました。"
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
        If m_Joken.ColNm_Key(1) = "" Then Return ""
        Return CStr(PI_Row(m_Joken.ColNm_Key(1)))
    End Function

    ''' <summary>ページの見出し：会社、条件、作成日、並べ替え１（そのページの先頭の値）、表示項目の見出し</summary>
    Private Sub PrintHeader(ByVal PI_Row As DataRow)
        With XlsxReport1
            .Cell("**会社略名").Value = gstrKaiRyk
            .Cell("**条件").Value = m_prtJoken.ToString()
            .Cell("**作成日").Value = Now.ToString("yyyy/MM/dd", Globalization.DateTimeFormatInfo.InvariantInfo) & "作成"
            If IsGokei() Then
                For i As Integer = 1 To 3
                    .Cell("**並べ替え" & "１２３".Substring(i - 1, 1) & "タイトル").Value = m_Joken.Key(i)
                Next
            Else
                .Cell("**並べ替え").Value = If(m_Joken.ColNm_Key(1) = "", "",
                    m_Joken.Key(1) & "：" & CStr(PI_Row(m_Joken.ColNm_Key(1))) &
                    If(m_Joken.ColNm_KeyRm(1) = m_Joken.ColNm_Key(1), "", "　" & CStr(PI_Row(m_Joken.ColNm_KeyRm(1)))))
                For Each cd As MDL_LU01_001.CellDef In m_Joken.Hyoji_1.Concat(If(m_Joken.LineCount = 2, m_Joken.Hyoji_2, New List(Of MDL_LU01_001.CellDef)))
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
        Dim lines As Integer = If(IsGokei(), 1, m_Joken.LineCount)
        If Not ((m_Joken.KaiPage AndAlso PI_KeyChanged) OrElse m_Design_StartRow + m_xlsOutRowCount + lines - 1 > C_DSN_PAGEROW) Then Return False
        XlsxReport1.Page.Next(True)
        XlsxReport1.Page.Repeat(1, C_DSN_PAGEROW)
        PrintHeader(PI_Row)
        m_xlsOutRowCount = 0
        Return True
    End Function

    ''' <summary>明細の１件（２行形式は２行）</summary>
    Private Sub PrintRowMeisai(ByVal PI_Row As DataRow)
        For Each cd As MDL_LU01_001.CellDef In m_Joken.Hyoji_1.Concat(If(m_Joken.LineCount = 2, m_Joken.Hyoji_2, New List(Of MDL_LU01_001.CellDef)))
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
        m_xlsOutRowCount += m_Joken.LineCount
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
                Dim print As Boolean = If(i = 1, PI_PrintKey1, If(i = 2, PI_PrintKey2, True))
                If print Then
                    .Cell("**並べ替え" & no & "コード", 0, row).Value = CStr(PI_Row("KEY" & i & "_CD"))
                    .Cell("**並べ替え" & no & "名称", 0, row).Value = CStr(PI_Row("KEY" & i & "_NM"))
                ElseIf CStr(PI_Row("KEY" & i & "_NM")) = "計" Then
                    .Cell("**並べ替え" & no & "名称", 0, row).Value = "計"
                End If
            Next
            Dim cols As Integer = 6
            For Each v As String In C_GOKEI_VALUES
                Dim nm() As String = v.Split("|"c)
                If Not PI_Row.Table.Columns.Contains(nm(0)) Then Continue For
                cols += 1
                If TypeOf PI_Row(nm(0)) Is Decimal Then
                    .Cell("**" & nm(1), 0, row).Attr.Format = If(nm(0) = "SUR", gstrFmtSurSyosuDisp, "#,##0")
                End If
                .Cell("**" & nm(1), 0, row).Value = PI_Row(nm(0))
            Next
            If IsKeiRow(PI_Row) Then
                .Pos(1, m_Design_StartRow + row - 1, cols, m_Design_StartRow + row - 1).Attr.FontStyle = AdvanceSoftware.VBReport8.FontStyle.Bold
            End If
        End With
        m_xlsOutRowCount += 1
    End Sub

    Private Sub XlsxReport1_Error(ByVal sender As Object, ByVal e As AdvanceSoftware.VBReport8.ReportErrorEventArgs) Handles XlsxReport1.Error
        Com02_JudgeVBReportError(XlsxReport1, e)
    End Sub
#End Region

    Private Sub CloseSyori()
        If m_frmSyori Is Nothing Then Exit Sub
        Try
            FK01_FncToTopGamen(Me.Handle, "")
            m_frmSyori.Close()
        Catch
        End Try
        m_frmSyori = Nothing
    End Sub

    ''' <summary>合計表（GetGokeiData）の帳票か</summary>
    Private Function IsGokei() As Boolean
        Return m_Joken.SyukeiGokei <> MDL_LU01_001.enmSyukei.meisai
    End Function

    Private Shared Function ErrText(ByVal ex As Exception) As String
        Dim m As Reflection.MethodBase = New StackTrace().GetFrame(1).GetMethod()
        Return ex.Message & vbCrLf & vbCrLf & m.ReflectedType.ToString() & vbCrLf & m.Name
    End Function

End Class

Imports FarPoint.Win.Spread

''' <summary>
''' 商品ロット別台帳の画面。条件（MDL_LZ14_001.m_Joken）で GetData と GetZandaka を読み、
''' 倉庫・商品・ロットごとに前残、期間内の入庫・出庫を日付順に残高とともに、当残を表示する。
''' 除外の指定（発生ゼロ・期首残ゼロ・期末残ゼロ・すべてゼロ）はそのロットを表示しない。
''' </summary>
Public Class FRM_LZ14_001

    Private Const C_STYLENAME_TEXT As String = "styText"
    Private Const C_STYLENAME_SUR As String = "stySur"
    Private Const C_STYLENAME_TANKA As String = "styTanka"

    ''' <summary>台帳の列。前残の行は日付にロットの入庫日、取引先に仕入先、単価にロット原価を表示する。</summary>
    Public Enum enmCol
        SoukoCd = 0
        SoukoNm
        HinCd
        HinNm
        LotRenban
        LotNo
        Ymd
        DenNo
        DenkuRm
        SakiNm
        Tanka
        InSur
        OutSur
        ZanSur
        SellByYmd
        Bikou
        ListEnd
    End Enum

    Public Sub New()
        InitializeComponent()
        Dim retMsg As String = ""
        Try
            Me.Text = lblFrmTitle.Text
            If FK04_SetCombo_Jigyou(True, retMsg, cboJigyou) < 0 Then Exit Try
            lblHinKbn1.Text = gstrHIN_KBN1
            lblHinKbn2.Text = gstrHIN_KBN2
            lblHinKbn3.Text = gstrHIN_KBN3
            lblHinKbn4.Text = gstrHIN_KBN4
            lblHinKbn5.Text = gstrHIN_KBN5
            If SetSpdDefine(retMsg) < 0 Then Exit Try
            ShowJoken()
        Catch ex As Exception
            retMsg = ex.Message & vbNewLine & vbNewLine & ex.TargetSite.Name
        Finally
            If retMsg <> "" Then
                MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    Private Sub FRM_LZ14_001_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim retMsg As String = ""
        ' 商品在庫一覧表は、この画面のウィンドウが登録されるのを待っている
        FK01_UpdateActivePG(gstrPgID, Me.Handle, retMsg)
        For Each idx As SyoriBtnIdxCom In [Enum].GetValues(GetType(SyoriBtnIdxCom))
            SyoriBtnChg(idx, SyoriBtnState.OutOfUse)
        Next
        If retMsg <> "" Then MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Private Sub FRM_LZ14_001_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        If m_StartWithJoken Then btnSearch_Click(Nothing, Nothing)
    End Sub

    Private Sub FRM_LZ14_001_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 AndAlso Me.Enabled Then
            e.Handled = True
            btnSearch_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>台帳のシート：列見出し、数量・単価の書式</summary>
    Private Function SetSpdDefine(ByRef PO_ErrMsg As String) As Integer
        If AddNamedStyle_Text(spdMain, C_STYLENAME_TEXT, PO_ErrMsg) <> 0 Then Return -255
        If AddNamedStyle_Currency(spdMain, C_STYLENAME_SUR, gKetaSUR_SYOSU_DISP, -9999999999.0, 9999999999.0, True, PO_ErrMsg) <> 0 Then Return -255
        If AddNamedStyle_Currency(spdMain, C_STYLENAME_TANKA, gKetaTANKA_SYOSU_DISP, -999999999.0, 999999999.0, True, PO_ErrMsg) <> 0 Then Return -255
        Dim titles() As String = {"倉庫", "倉庫名", "商品コード", "商品名", "ロット連番", "ロットNo", "日付", "伝票No", "伝区", "取引先",
                                  "単価", "入庫", "出庫", "残高", "賞味期限", "備考"}
        Dim widths() As Integer = {50, 90, 90, 170, 70, 90, 80, 60, 60, 140, 80, 70, 70, 80, 80, 120}
        With spdMain.Sheets(0)
            .RowCount = 0
            .ColumnCount = enmCol.ListEnd
            .RowHeader.Visible = False
            For c As Integer = 0 To enmCol.ListEnd - 1
                .ColumnHeader.Cells(0, c).Text = titles(c)
                .Columns(c).Width = widths(c)
                .Columns(c).StyleName = C_STYLENAME_TEXT
            Next
            .Columns(enmCol.Tanka).StyleName = C_STYLENAME_TANKA
            For c As Integer = enmCol.InSur To enmCol.ZanSur
                .Columns(c).StyleName = C_STYLENAME_SUR
            Next
        End With
        Return 0
    End Function

    ''' <summary>m_Joken を画面に表示する（期間がなければ今月）</summary>
    Private Sub ShowJoken()
        With m_Joken
            If .KikanFr = "" Then .KikanFr = Now.ToString("yyyyMM", Globalization.DateTimeFormatInfo.InvariantInfo) & "01"
            If .KikanTo = "" Then .KikanTo = Com06_99toDD(.KikanFr.Substring(0, 6) & "99")
            txtKikanFr.Text = .KikanFr
            txtKikanTo.Text = .KikanTo
            txtSoukoCd.Text = .SoukoCd
            txtSoukoCd.CdCheck()
            txtHinCd.Text = .HinCd
            txtHinCd.CdCheck()
            txtLotNo.Text = .LotNo
            Dim ctl As Object = cboJigyou
            FK04_GetComboSelectIndex(ctl, .SokJigyouCd, True, 0, 0)
            txtHinKbn1.Text = .HinKbn1
            txtHinKbn2.Text = .HinKbn2
            txtHinKbn3.Text = .HinKbn3
            txtHinKbn4.Text = .HinKbn4
            txtHinKbn5.Text = .HinKbn5
            chkJogai_Hassei0.Checked = .Jogai_Hassei0
            chkJogai_StartZan0.Checked = .Jogai_StartZan0
            chkJogai_EndZan0.Checked = .Jogai_EndZan0
            chkJogai_All0.Checked = .Jogai_All0
        End With
    End Sub

    ''' <summary>画面の条件を確かめて m_Joken に入れる。誤りはその欄に移ってメッセージ、-1。</summary>
    Private Function SetJoken(ByRef PO_ErrMsg As String) As Integer
        PO_ErrMsg = ""
        If Trim(txtKikanFr.Text) = "" Then
            ActiveControl = txtKikanFr
            PO_ErrMsg = "期間を指定してください"
        ElseIf Trim(txtKikanTo.Text) = "" Then
            ActiveControl = txtKikanTo
            PO_ErrMsg = "期間を指定してください"
        ElseIf txtKikanFr.Text > txtKikanTo.Text Then
            ActiveControl = txtKikanTo
            PO_ErrMsg = "期間の範囲指定が不正です"
        End If
        If PO_ErrMsg <> "" Then Return -1

        With m_Joken
            .KikanFr = Trim(txtKikanFr.Text)
            .KikanTo = Trim(txtKikanTo.Text)
            .SoukoCd = Trim(txtSoukoCd.Text)
            .HinCd = Trim(txtHinCd.Text)
            .LotNo = Trim(txtLotNo.Text)
            .SokJigyouCd = If(cboJigyou.SelectedItem Is Nothing, "", CStr(cboJigyou.SelectedItem.Tag))
            .HinKbn1 = Trim(txtHinKbn1.Text)
            .HinKbn2 = Trim(txtHinKbn2.Text)
            .HinKbn3 = Trim(txtHinKbn3.Text)
            .HinKbn4 = Trim(txtHinKbn4.Text)
            .HinKbn5 = Trim(txtHinKbn5.Text)
            .Jogai_Hassei0 = chkJogai_Hassei0.Checked
            .Jogai_StartZan0 = chkJogai_StartZan0.Checked
            .Jogai_EndZan0 = chkJogai_EndZan0.Checked
            .Jogai_All0 = chkJogai_All0.Checked
        End With
        Return 0
    End Function

    ''' <summary>検索（F1）：条件を読み、台帳を表示する</summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim retMsg As String = ""
        Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            If SetJoken(retMsg) < 0 Then Exit Try
            ShowLedger(retMsg)
        Catch ex As Exception
            retMsg = ex.Message & vbNewLine & vbNewLine & ex.TargetSite.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If retMsg <> "" Then MessageBox.Show(retMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Shared Function Sur(ByVal PI_Value As Object) As Decimal
        If PI_Value Is Nothing OrElse IsDBNull(PI_Value) Then Return 0D
        Return CDec(PI_Value)
    End Function

    ''' <summary>
    ''' 台帳を読んで表示する。残高は前残に入庫を足し出庫を引いたもの、当残は GetZandaka の期末残。
    ''' </summary>
    Private Function ShowLedger(ByRef PO_ErrMsg As String) As Integer
        Dim dsData As New DataSet
        Dim dsZan As New DataSet
        If GetData(dsData, PO_ErrMsg) < 0 Then Return -255
        If GetZandaka(dsZan, PO_ErrMsg) < 0 Then Return -255
        Dim dtData As DataTable = dsData.Tables(0)
        Dim sv As SheetView = spdMain.Sheets(0)
        sv.RowCount = 0

        For Each zan As DataRow In dsZan.Tables(0).Rows
            Dim soukoCd As String = CStr(zan("SOUKO_CD"))
            Dim hinCd As String = CStr(zan("HIN_CD"))
            Dim renban As Integer = CInt(zan("LOT_RENBAN"))
            Dim moves() As DataRow = dtData.Select("SOUKO_CD = '" & Replace(soukoCd, "'", "''") & "' AND HIN_CD = '" & Replace(hinCd, "'", "''") &
                                                   "' AND LOT_RENBAN = " & renban, "YMD, SORT_KEY, DEN_NO, LINE_NO")
            Dim inSur As Decimal = 0D, outSur As Decimal = 0D
            For Each mv As DataRow In moves
                inSur += Sur(mv("IN_SUR"))
                outSur += Sur(mv("OUT_SUR"))
            Next
            Dim hassei0 As Boolean = (inSur = 0D AndAlso outSur = 0D)
            Dim start0 As Boolean = (Sur(zan("START_ZAN_SUR")) = 0D)
            Dim end0 As Boolean = (Sur(zan("END_ZAN_SUR")) = 0D)
            If m_Joken.Jogai_Hassei0 AndAlso hassei0 Then Continue For
            If m_Joken.Jogai_StartZan0 AndAlso start0 Then Continue For
            If m_Joken.Jogai_EndZan0 AndAlso end0 Then Continue For
            If m_Joken.Jogai_All0 AndAlso hassei0 AndAlso start0 AndAlso end0 Then Continue For

            '前残（ロットの入庫日・仕入先・ロット原価・賞味期限）
            Dim r As Integer = AddLedgerRow(sv, zan, "前残")
            sv.Cells(r, enmCol.SoukoNm).Text = CStr(zan("SOUKO_RM"))
            sv.Cells(r, enmCol.HinNm).Text = (CStr(zan("HIN_NM")).Trim & " " & zan("KIKAKU").ToString).Trim
            sv.Cells(r, enmCol.Ymd).Text = ToYMDFormat(zan("LOT_IN_YMD").ToString, FORMAT_DATE_TYPE.SLASH_YMD)
            sv.Cells(r, enmCol.SakiNm).Text = zan("SIRSK_NM1").ToString
            sv.Cells(r, enmCol.Tanka).Value = zan("LOT_GENTANKA")
            sv.Cells(r, enmCol.SellByYmd).Text = ToYMDFormat(zan("SELL_BY_YMD").ToString, FORMAT_DATE_TYPE.SLASH_YMD)
            Dim zanSur As Decimal = Sur(zan("START_ZAN_SUR"))
            sv.Cells(r, enmCol.ZanSur).Value = zanSur
            SetGokeiColor(sv, r)

            '入出庫（日付順）
            For Each mv As DataRow In moves
                r = AddLedgerRow(sv, zan, CStr(mv("DENKU_RM")))
                sv.Cells(r, enmCol.Ymd).Text = ToYMDFormat(CStr(mv("YMD")), FORMAT_DATE_TYPE.SLASH_YMD)
                sv.Cells(r, enmCol.DenNo).Text = mv("DEN_NO").ToString
                sv.Cells(r, enmCol.SakiNm).Text = mv("SAKI_NM").ToString
                sv.Cells(r, enmCol.Tanka).Value = mv("TANKA")
                If Not IsDBNull(mv("IN_SUR")) Then sv.Cells(r, enmCol.InSur).Value = Sur(mv("IN_SUR"))
                If Not IsDBNull(mv("OUT_SUR")) Then sv.Cells(r, enmCol.OutSur).Value = Sur(mv("OUT_SUR"))
                zanSur += Sur(mv("IN_SUR")) - Sur(mv("OUT_SUR"))
                sv.Cells(r, enmCol.ZanSur).Value = zanSur
                sv.Cells(r, enmCol.SellByYmd).Text = ToYMDFormat(mv("SELL_BY_YMD").ToString, FORMAT_DATE_TYPE.SLASH_YMD)
                sv.Cells(r, enmCol.Bikou).Text = mv("BIKOU").ToString
            Next

            '当残
            r = AddLedgerRow(sv, zan, "当残")
            sv.Cells(r, enmCol.InSur).Value = inSur
            sv.Cells(r, enmCol.OutSur).Value = outSur
            sv.Cells(r, enmCol.ZanSur).Value = Sur(zan("END_ZAN_SUR"))
            SetGokeiColor(sv, r)
        Next

        If sv.RowCount = 0 Then
            PO_ErrMsg = "該当するデータがありません"
            Return 15
        End If
        sv.SetActiveCell(0, 0)
        Return 0
    End Function

    Private Function AddLedgerRow(ByVal PI_Sv As SheetView, ByVal PI_Zan As DataRow, ByVal PI_Kbn As String) As Integer
        Dim r As Integer = PI_Sv.RowCount
        PI_Sv.AddRows(r, 1)
        PI_Sv.Cells(r, enmCol.SoukoCd).Text = CStr(PI_Zan("SOUKO_CD"))
        PI_Sv.Cells(r, enmCol.HinCd).Text = CStr(PI_Zan("HIN_CD"))
        PI_Sv.Cells(r, enmCol.LotRenban).Text = PI_Zan("LOT_RENBAN").ToString
        PI_Sv.Cells(r, enmCol.LotNo).Text = PI_Zan("LOT_NO").ToString
        PI_Sv.Cells(r, enmCol.DenkuRm).Text = PI_Kbn
        Return r
    End Function

    Private Shared Sub SetGokeiColor(ByVal PI_Sv As SheetView, ByVal PI_Row As Integer)
        PI_Sv.Cells(PI_Row, 0, PI_Row, PI_Sv.ColumnCount - 1).BackColor = gcolorGokeiBack
        PI_Sv.Cells(PI_Row, 0, PI_Row, PI_Sv.ColumnCount - 1).ForeColor = gcolorGokeiFore
    End Sub

End Class

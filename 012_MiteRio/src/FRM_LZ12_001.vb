Imports FarPoint.Win.Spread

''' <summary>
''' 商品台帳の画面。条件（MDL_LZ12_Main.m_Joken）で MDL_LZ12_001 の GetData と GetZandaka を読み、
''' 倉庫・商品ごとに前残、期間内の仕入・売上・入庫・出庫を日付順に残高とともに、当残を表示する。
''' 除外の指定（発生ゼロ・期首残ゼロ・期末残ゼロ・すべてゼロ）はその倉庫・商品を表示しない。
''' </summary>
Public Class FRM_LZ12_001

    ''' <summary>台帳の列。前残・当残の行は伝区の列に「前残」「当残」を表示する。</summary>
    Public Enum enmCol
        ''' <summary>
        ''' Values 0 to 16 index both the header and the width arrays given to InitDaicho in the
        ''' constructor, so a new column needs an entry in each at the same position. ListEnd is 17,
        ''' the column count.
        ''' </summary>
        SoukoCd = 0
        SoukoNm
        HinCd
        HinNm
        Ymd
        DenNo
        DenkuRm
        SakiNm
        Tanka
        SirSur
        UriSur
        NyuSur
        SyuSur
        ZanSur
        LotNo
        JyuNo
        Bikou
        ListEnd
    End Enum

    Public Sub New()
        InitializeComponent()
        ' Both arrays hold 17 entries in enmCol order; the three enmCol values at the end are
        ' passed to InitDaicho by position.
        InitDaicho(C_MSGBOX_TITLE, {"倉庫", "倉庫名", "商品コード", "商品名", "日付", "伝票No", "伝区", "取引先", "単価",
                                    "仕入", "売上", "入庫", "出庫", "残高", "ロットNo", "受注No", "備考"},
                   {50, 90, 90, 180, 80, 60, 60, 140, 80, 70, 70, 70, 70, 80, 80, 80, 120}, enmCol.Tanka, enmCol.SirSur, enmCol.ZanSur)
    End Sub

    ''' <summary>並び順と売上単価の一覧</summary>
    Protected Overrides Sub SetCombo()
        ' 項目の位置が MDL_LZ12_001.HinNarabi と売上単価区分（0：単価、1：原価単価）の値
        cboHinNarabi.AddList("商品コード順", MDL_LZ12_001.HinNarabi.Cd)
        cboHinNarabi.AddList("商品カナ順", MDL_LZ12_001.HinNarabi.Km)
        ' SetJoken stores the selected index itself as UriTankaKbn, and ShowJoken maps any value
        ' other than 0 back to index 1.
        cboUriTanka.AddList("単価", 0)
        cboUriTanka.AddList("原価単価", 1)
    End Sub

    Private Sub FRM_LZ12_001_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' Runs after the form is visible, so a launch carrying conditions from LZ11 shows the
        ' ledger at once. A menu launch waits for the search button.
        If m_StartWithJoken Then btnSearch_Click(Nothing, Nothing)
    End Sub

    ''' <summary>m_Joken を画面に表示する（期間がなければ今月）</summary>
    Protected Overrides Sub ShowJoken()
        With m_Joken
            ShowJokenCom(.KikanFr, .KikanTo, .SoukoCd, .SokJigyouCd, .HinKbn1, .HinKbn2, .HinKbn3, .HinKbn4, .HinKbn5,
                         .Jogai_Hassei0, .Jogai_StartZan0, .Jogai_EndZan0, .Jogai_All0)
            txtHinCdFr.Text = .HinCdFr
            txtHinCdFr.CdCheck()
            txtHinCdTo.Text = .HinCdTo
            txtHinCdTo.CdCheck()
            ' The enum value is used as the list position, which depends on SetCombo adding the
            ' entries in HinNarabi order.
            cboHinNarabi.SelectedIndex = CInt(.HinJun)
            cboUriTanka.SelectedIndex = If(.UriTankaKbn = 0, 0, 1)
            chkNskData.Checked = .NskData
        End With
    End Sub

    ''' <summary>画面の条件を確かめて m_Joken に入れる。誤りはその欄に移ってメッセージ、-1。</summary>
    Protected Overrides Function SetJoken(ByRef PO_ErrMsg As String) As Integer
        If CheckKikan(PO_ErrMsg) < 0 Then Return -1
        ' Checked only when both ends are filled, and compared as strings. For example, "9" to
        ' "10" is rejected because "9" sorts after "10".
        If Trim(txtHinCdFr.Text) <> "" AndAlso Trim(txtHinCdTo.Text) <> "" AndAlso txtHinCdFr.Text > txtHinCdTo.Text Then
            ActiveControl = txtHinCdFr
            PO_ErrMsg = "商品の範囲指定が不正です"
            Return -1
        End If

        With m_Joken
            SetJokenCom(.KikanFr, .KikanTo, .SoukoCd, .SokJigyouCd, .HinKbn1, .HinKbn2, .HinKbn3, .HinKbn4, .HinKbn5,
                        .Jogai_Hassei0, .Jogai_StartZan0, .Jogai_EndZan0, .Jogai_All0)
            .HinCdFr = Trim(txtHinCdFr.Text)
            .HinCdTo = Trim(txtHinCdTo.Text)
            .HinJun = CType(cboHinNarabi.SelectedIndex, MDL_LZ12_001.HinNarabi)
            .UriTankaKbn = cboUriTanka.SelectedIndex
            .NskData = chkNskData.Checked
        End With
        Return 0
    End Function

    ''' <summary>
    ''' 台帳を読んで表示する。残高は前残に仕入・入庫を足し売上・出庫を引いたもの、当残は GetZandaka の期末残。
    ''' </summary>
    Protected Overrides Function SetLedger(ByRef PO_ErrMsg As String) As Integer
        Dim dsData As New DataSet
        Dim dsZan As New DataSet
        ' If either read fails, the function returns -255 with the message and the sheet keeps its
        ' rows, because it is cleared only after both reads succeed.
        If GetData(dsData, PO_ErrMsg) < 0 Then Return -255
        If GetZandaka(dsZan, PO_ErrMsg) < 0 Then Return -255
        Dim dtData As DataTable = dsData.Tables("AllData")
        Dim sv As SheetView = spdMain.Sheets(0)
        sv.RowCount = 0

        ' One group per row of the balance table; movements for a warehouse and item with no
        ' balance row are never shown.
        For Each zan As DataRow In dsZan.Tables(0).Rows
            Dim soukoCd As String = CStr(zan("SOUKO_CD"))
            Dim hinCd As String = CStr(zan("HIN_CD"))
            ' Single quotes in codes are doubled so the filter stays valid, e.g. A'1 becomes
            ' 'A''1'. Movements on the same day follow SORT_KEY, then slip and line number.
            Dim moves() As DataRow = dtData.Select("SOUKO_CD = '" & Replace(soukoCd, "'", "''") & "' AND HIN_CD = '" & Replace(hinCd, "'", "''") & "'",
                                                   "YMD, SORT_KEY, DEN_NO, LINE_NO")
            Dim sir As Decimal = 0D, uri As Decimal = 0D, nyu As Decimal = 0D, syu As Decimal = 0D
            For Each mv As DataRow In moves
                sir += Sur(mv("SIR_SUR"))
                uri += Sur(mv("URI_SUR"))
                nyu += Sur(mv("NYU_SUR"))
                syu += Sur(mv("SYU_SUR"))
            Next
            ' An item counts as having no movement only when all four period totals are zero. A
            ' balance counts as zero only when both its SUR and JUR amounts are zero.
            Dim hassei0 As Boolean = (sir = 0D AndAlso uri = 0D AndAlso nyu = 0D AndAlso syu = 0D)
            Dim start0 As Boolean = (Sur(zan("START_ZAN_SUR")) = 0D AndAlso Sur(zan("START_ZAN_JUR")) = 0D)
            Dim end0 As Boolean = (Sur(zan("END_ZAN_SUR")) = 0D AndAlso Sur(zan("END_ZAN_JUR")) = 0D)
            If IsJogai(hassei0, start0, end0) Then Continue For

            '前残
            Dim r As Integer = AddLedgerRow(sv, soukoCd, hinCd, "前残")
            sv.Cells(r, enmCol.SoukoNm).Text = CStr(zan("SOUKO_RM"))
            ' The name and KIKAKU are joined by a space and trimmed, so with an empty KIKAKU only
            ' the name remains.
            sv.Cells(r, enmCol.HinNm).Text = (CStr(zan("HIN_NM")).Trim & " " & zan("KIKAKU").ToString).Trim
            ' The running balance starts from the opening balance and is carried through every
            ' movement row below.
            Dim zanSur As Decimal = Sur(zan("START_ZAN_SUR"))
            sv.Cells(r, enmCol.ZanSur).Value = zanSur
            SetGokeiColor(sv, r)

            '入出庫（日付順）
            For Each mv As DataRow In moves
                r = AddLedgerRow(sv, soukoCd, hinCd, CStr(mv("DENKU_RM")))
                sv.Cells(r, enmCol.Ymd).Text = ToYMDFormat(CStr(mv("YMD")), FORMAT_DATE_TYPE.SLASH_YMD)
                sv.Cells(r, enmCol.DenNo).Text = mv("DEN_NO").ToString
                sv.Cells(r, enmCol.SakiNm).Text = mv("SAKI_NM").ToString
                sv.Cells(r, enmCol.Tanka).Value = mv("TANKA")
                Dim cols() As enmCol = {enmCol.SirSur, enmCol.UriSur, enmCol.NyuSur, enmCol.SyuSur}
                Dim names() As String = {"SIR_SUR", "URI_SUR", "NYU_SUR", "SYU_SUR"}
                For ii As Integer = 0 To cols.Length - 1
                    ' A null quantity leaves its cell empty instead of showing 0.
                    If Not IsDBNull(mv(names(ii))) Then sv.Cells(r, cols(ii)).Value = Sur(mv(names(ii)))
                Next
                ' Worked example: an opening 10, a purchase of 5 and then a sale of 3 give 15 and
                ' then 12 in the balance column.
                zanSur += Sur(mv("SIR_SUR")) + Sur(mv("NYU_SUR")) - Sur(mv("URI_SUR")) - Sur(mv("SYU_SUR"))
                sv.Cells(r, enmCol.ZanSur).Value = zanSur
                sv.Cells(r, enmCol.LotNo).Text = mv("LOT_NO").ToString
                sv.Cells(r, enmCol.JyuNo).Text = mv("JYU_NO_LINE_NO").ToString
                sv.Cells(r, enmCol.Bikou).Text = mv("BIKOU").ToString
            Next

            '当残
            r = AddLedgerRow(sv, soukoCd, hinCd, "当残")
            sv.Cells(r, enmCol.SirSur).Value = sir
            sv.Cells(r, enmCol.UriSur).Value = uri
            sv.Cells(r, enmCol.NyuSur).Value = nyu
            sv.Cells(r, enmCol.SyuSur).Value = syu
            ' The closing figure comes from END_ZAN_SUR in the balance table, not from zanSur; the
            ' four totals are the sums accumulated above.
            sv.Cells(r, enmCol.ZanSur).Value = Sur(zan("END_ZAN_SUR"))
            SetGokeiColor(sv, r)
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Always appends at the bottom and returns the new row index, so callers fill the rest of that
    ''' row through it.
    ''' </summary>
    Private Function AddLedgerRow(ByVal PI_Sv As SheetView, ByVal PI_SoukoCd As String, ByVal PI_HinCd As String, ByVal PI_Kbn As String) As Integer
        Dim r As Integer = PI_Sv.RowCount
        PI_Sv.AddRows(r, 1)
        PI_Sv.Cells(r, enmCol.SoukoCd).Text = PI_SoukoCd
        PI_Sv.Cells(r, enmCol.HinCd).Text = PI_HinCd
        PI_Sv.Cells(r, enmCol.DenkuRm).Text = PI_Kbn
        Return r
    End Function

    ''' <summary>
    ''' Compared as strings: an empty 至 sorts before any 自 and is filled. For example, 自 "A100" with
    ''' 至 "" or "A050" copies "A100", while an empty 自 leaves 至 alone.
    ''' </summary>
    Private Sub txtHinCdFr_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtHinCdFr.Validated
        ' 至が空（または自より前）なら自を写す
        If txtHinCdTo.Text < txtHinCdFr.Text Then
            txtHinCdTo.Text = txtHinCdFr.Text
            txtHinCdTo.CdCheck()
        End If
    End Sub

End Class

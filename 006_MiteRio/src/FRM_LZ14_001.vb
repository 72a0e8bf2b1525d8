Imports FarPoint.Win.Spread

''' <summary>
''' 商品ロット別台帳の画面。条件（MDL_LZ14_001.m_Joken）で GetData と GetZandaka を読み、
''' 倉庫・商品・ロットごとに前残、期間内の入庫・出庫を日付順に残高とともに、当残を表示する。
''' 除外の指定（発生ゼロ・期首残ゼロ・期末残ゼロ・すべてゼロ）はそのロットを表示しない。
''' </summary>
Public Class FRM_LZ14_001

    ''' <summary>台帳の列。前残の行は日付にロットの入庫日、取引先に仕入先、単価にロット原価を表示する。</summary>
    Public Enum enmCol
        ''' <summary>
        ''' Column indexes start at 0 and follow declaration order; ListEnd is 16, the column count,
        ''' matching the 16 headers and 16 widths passed in New.
        ''' </summary>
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
        ' The header and width arrays must list columns in enmCol order, one entry each, or titles
        ' shift against the data.
        InitDaicho(C_MSGBOX_TITLE, {"倉庫", "倉庫名", "商品コード", "商品名", "ロット連番", "ロットNo", "日付", "伝票No", "伝区", "取引先",
                                    "単価", "入庫", "出庫", "残高", "賞味期限", "備考"},
                   {50, 90, 90, 170, 70, 90, 80, 60, 60, 140, 80, 70, 70, 80, 80, 120}, enmCol.Tanka, enmCol.InSur, enmCol.ZanSur)
    End Sub

    Private Sub FRM_LZ14_001_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' When MDL_LZ14_Main took conditions from the launch parameters, the ledger is searched as
        ' soon as the form first appears.
        If m_StartWithJoken Then btnSearch_Click(Nothing, Nothing)
    End Sub

    ''' <summary>m_Joken を画面に表示する（期間がなければ今月）</summary>
    Protected Overrides Sub ShowJoken()
        With m_Joken
            ShowJokenCom(.KikanFr, .KikanTo, .SoukoCd, .SokJigyouCd, .HinKbn1, .HinKbn2, .HinKbn3, .HinKbn4, .HinKbn5,
                         .Jogai_Hassei0, .Jogai_StartZan0, .Jogai_EndZan0, .Jogai_All0)
            txtHinCd.Text = .HinCd
            txtHinCd.CdCheck()
            txtLotNo.Text = .LotNo
        End With
    End Sub

    ''' <summary>画面の条件を確かめて m_Joken に入れる。誤りはその欄に移ってメッセージ、-1。</summary>
    Protected Overrides Function SetJoken(ByRef PO_ErrMsg As String) As Integer
        ' A bad period returns -1 before any condition is written to m_Joken.
        If CheckKikan(PO_ErrMsg) < 0 Then Return -1
        With m_Joken
            SetJokenCom(.KikanFr, .KikanTo, .SoukoCd, .SokJigyouCd, .HinKbn1, .HinKbn2, .HinKbn3, .HinKbn4, .HinKbn5,
                        .Jogai_Hassei0, .Jogai_StartZan0, .Jogai_EndZan0, .Jogai_All0)
            .HinCd = Trim(txtHinCd.Text)
            .LotNo = Trim(txtLotNo.Text)
        End With
        Return 0
    End Function

    ''' <summary>
    ''' 台帳を読んで表示する。残高は前残に入庫を足し出庫を引いたもの、当残は GetZandaka の期末残。
    ''' </summary>
    Protected Overrides Function SetLedger(ByRef PO_ErrMsg As String) As Integer
        Dim dsData As New DataSet
        Dim dsZan As New DataSet
        ' Both reads finish before the grid is cleared, so a failed read leaves the previous
        ' ledger on screen.
        If GetData(dsData, PO_ErrMsg) < 0 Then Return -255
        If GetZandaka(dsZan, PO_ErrMsg) < 0 Then Return -255
        Dim dtData As DataTable = dsData.Tables(0)
        Dim sv As SheetView = spdMain.Sheets(0)
        sv.RowCount = 0

        ' Each GetZandaka row makes one block; movements of a lot that has no balance row are
        ' never shown.
        For Each zan As DataRow In dsZan.Tables(0).Rows
            Dim soukoCd As String = CStr(zan("SOUKO_CD"))
            Dim hinCd As String = CStr(zan("HIN_CD"))
            Dim renban As Integer = CInt(zan("LOT_RENBAN"))
            ' Single quotes are doubled for the DataTable.Select filter; the sort gives date
            ' order, then SORT_KEY, slip and line.
            Dim moves() As DataRow = dtData.Select("SOUKO_CD = '" & Replace(soukoCd, "'", "''") & "' AND HIN_CD = '" & Replace(hinCd, "'", "''") &
                                                   "' AND LOT_RENBAN = " & renban, "YMD, SORT_KEY, DEN_NO, LINE_NO")
            ' Period totals are summed first because the exclusion test needs them before any row
            ' is drawn.
            Dim inSur As Decimal = 0D, outSur As Decimal = 0D
            For Each mv As DataRow In moves
                inSur += Sur(mv("IN_SUR"))
                outSur += Sur(mv("OUT_SUR"))
            Next
            ' Example: IN_SUR 0 and OUT_SUR 0 on every movement, or no movements at all, make
            ' hassei0 True.
            Dim hassei0 As Boolean = (inSur = 0D AndAlso outSur = 0D)
            Dim start0 As Boolean = (Sur(zan("START_ZAN_SUR")) = 0D)
            Dim end0 As Boolean = (Sur(zan("END_ZAN_SUR")) = 0D)
            If IsJogai(hassei0, start0, end0) Then Continue For

            '前残（ロットの入庫日・仕入先・ロット原価・賞味期限）
            Dim r As Integer = AddLedgerRow(sv, zan, "前残")
            sv.Cells(r, enmCol.SoukoNm).Text = CStr(zan("SOUKO_RM"))
            ' KIKAKU is appended after a space; the outer Trim drops that space when KIKAKU is
            ' empty.
            sv.Cells(r, enmCol.HinNm).Text = (CStr(zan("HIN_NM")).Trim & " " & zan("KIKAKU").ToString).Trim
            sv.Cells(r, enmCol.Ymd).Text = ToYMDFormat(zan("LOT_IN_YMD").ToString, FORMAT_DATE_TYPE.SLASH_YMD)
            sv.Cells(r, enmCol.SakiNm).Text = zan("SIRSK_NM1").ToString
            sv.Cells(r, enmCol.Tanka).Value = zan("LOT_GENTANKA")
            sv.Cells(r, enmCol.SellByYmd).Text = ToYMDFormat(zan("SELL_BY_YMD").ToString, FORMAT_DATE_TYPE.SLASH_YMD)
            ' The running balance starts at the opening quantity: start 10, receipt 5 and issue 3
            ' show 10, 15, 12.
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
                ' A null quantity leaves its cell blank instead of showing a number.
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
        Return 0
    End Function

    Private Function AddLedgerRow(ByVal PI_Sv As SheetView, ByVal PI_Zan As DataRow, ByVal PI_Kbn As String) As Integer
        ' The new row is always appended at the end, and its index is returned for the caller to
        ' fill the remaining cells.
        Dim r As Integer = PI_Sv.RowCount
        PI_Sv.AddRows(r, 1)
        PI_Sv.Cells(r, enmCol.SoukoCd).Text = CStr(PI_Zan("SOUKO_CD"))
        PI_Sv.Cells(r, enmCol.HinCd).Text = CStr(PI_Zan("HIN_CD"))
        PI_Sv.Cells(r, enmCol.LotRenban).Text = PI_Zan("LOT_RENBAN").ToString
        PI_Sv.Cells(r, enmCol.LotNo).Text = PI_Zan("LOT_NO").ToString
        ' PI_Kbn fills the 伝区 column with 前残, the slip type name or 当残.
        PI_Sv.Cells(r, enmCol.DenkuRm).Text = PI_Kbn
        Return r
    End Function

End Class

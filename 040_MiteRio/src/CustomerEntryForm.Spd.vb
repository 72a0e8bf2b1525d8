Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

    '''=========================================================================
    '''<summary>スプレッド定義（列は enmCol の並び）</summary>
    '''<returns>0:成功, マイナス:失敗</returns>
    '''=========================================================================
    Private Function SetSpdDefine() As Integer

        ' Every failure path leaves the function at this value, because the return value is only
        ' set to 0 after all styles and columns are defined.
        Const ConstErrorThrow As Integer = -255

        Dim strErrMsg As String = ""
        ' Assigning to the function name sets the return value early, so each later Exit Function
        ' returns -255 without further code.
        SetSpdDefine = ConstErrorThrow

        ' Inside this Try, an Exit Function still runs the Finally block, so a style-helper
        ' failure can still report through strErrMsg.
        Try
            With Me.spdMaster
                ' With the tab strip hidden, the grid shows one sheet, and all code here and in
                ' SpdAddRow works only on ActiveSheet.
                .TabStripPolicy = TabStripPolicy.Never

                SpdComm.SetFocusIndicator(Me.spdMaster)          'ﾌｫｰｶｽｲﾝｼﾞｹｰﾀﾌｫﾝﾄ色変更
                SpdComm.ChangeInputmap(Me.spdMaster)             'spdの日本語入力の後確定で下矢印キーを有効にする

                ' Block selection is turned off and the selection model is limited to one cell, so
                ' a click or keystroke always targets a single cell.
                .SelectionBlockOptions = SelectionBlockOptions.None
                ' R1C1 referencing matches the row-and-column numbers used everywhere else in this
                ' class.
                .ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
                With .ActiveSheet.Models.Selection
                    .SelectionPolicy = SelectionPolicy.Single
                    .SelectionUnit = SelectionUnit.Cell
                End With
                .ActiveSheet.OperationMode = OperationMode.Normal

                'チェックボックス（削除、FB振替依頼）
                If SpdComm.AddNamedStyle_CheckBox(Me.spdMaster, C_STYLENAME_DELCHK, strErrMsg, False, CellHorizontalAlignment.Center, CellVerticalAlignment.Center) <> 0 Then
                    ' The four named styles must exist before rows are added, because SpdAddRow
                    ' assigns them by name to each new row's cells; any helper that returns
                    ' nonzero stops the definition here.
                    Exit Function
                End If
                '文字列（左寄せ）
                If SpdComm.AddNamedStyle_Text(Me.spdMaster, C_STYLENAME_TEXT, strErrMsg, 255, True, CellHorizontalAlignment.Left, CellVerticalAlignment.Center) <> 0 Then
                    Exit Function
                End If
                '文字列（右寄せ）
                If SpdComm.AddNamedStyle_Text(Me.spdMaster, C_STYLENAME_TEXT_RIGHT, strErrMsg, 255, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center) <> 0 Then
                    Exit Function
                End If
                '数値(ﾏｲﾅｽ表示可 3桁区切)
                If SpdComm.AddNamedStyle_Currency(Me.spdMaster, C_STYLENAME_INTEGER, 0, 0, 999999999999, True, strErrMsg, True, True, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, LeadingZero.No) <> 0 Then
                    Exit Function
                End If

                With .ActiveSheet
                    ' Cnter is the last enum member, and columns are zero-based, so Cnter + 1
                    ' columns cover every enum position.
                    .ColumnCount = enmCol.Cnter + 1
                    ' Zero rows clears the sheet, so rows come only from later calls such as
                    ' SpdAddRow.
                    .RowCount = 0
                    'コードと名称１までは横に動かさない
                    .FrozenColumnCount = enmCol.Nm2

                    ' The change-flag column stays hidden; its index is kept in m_chgCol below.
                    .Columns(enmCol.HenkoFlg).Visible = False
                    SetSpdColumn(enmCol.DelBtn, "削除", 40)
                    SetSpdColumn(enmCol.Cd, "ｺｰﾄﾞ", 110)
                    SetSpdColumn(enmCol.Nm1, "名称１", 250)
                    SetSpdColumn(enmCol.Nm2, "名称２", 200)
                    SetSpdColumn(enmCol.KeisyoNm, "敬称", 60)
                    SetSpdColumn(enmCol.Rm, "略名", 150)
                    SetSpdColumn(enmCol.Km, "カナ", 180)
                    SetSpdColumn(enmCol.PostNo, "郵便番号", 80)
                    SetSpdColumn(enmCol.Adr1, "住所１", 250)
                    SetSpdColumn(enmCol.Adr2, "住所２", 250)
                    SetSpdColumn(enmCol.Telno, "電話番号", 120)
                    SetSpdColumn(enmCol.Faxno, "FAX", 120)
                    SetSpdColumn(enmCol.Mail, "メール", 180)
                    SetSpdColumn(enmCol.Url, "URL", 180)
                    SetSpdColumn(enmCol.Bikou, "備考", 250)
                    SetSpdColumn(enmCol.Bikou2, "備考2", 250)
                    SetSpdColumn(enmCol.Bikou3, "備考3", 250)
                    ' A span of 2 stretches this header over the code column and the name column
                    ' beside it, which is why the name column's label is empty.
                    SetSpdColumn(enmCol.EigTntCd, "営業担当", 70, 2)
                    SetSpdColumn(enmCol.EigTntRm, "", 100)
                    .Columns(enmCol.JigyouCd).Visible = False
                    SetSpdColumn(enmCol.JigyouRm, "事業所", 110)
                    .Columns(enmCol.OyaFl).Visible = False
                    SetSpdColumn(enmCol.OyaFlNm, "請求先として使用", 110)
                    SetSpdColumn(enmCol.SeqskCd, "請求先", 110)
                    SetSpdColumn(enmCol.NyukinGrpKbn, "入金ｸﾞﾙｰﾌﾟ", 90)
                    .Columns(enmCol.SimeType).Visible = False
                    SetSpdColumn(enmCol.SimeTypeNm, "締切形式", 330)
                    ' This loop hides every column from KaisyuCdTudo to HonketKaisyuNm, so it
                    ' depends on the enum keeping those members contiguous and in that order.
                    For intCol As Integer = enmCol.KaisyuCdTudo To enmCol.HonketKaisyuNm
                        .Columns(intCol).Visible = False
                    Next
                    SetSpdColumn(enmCol.Ysn_t_day, "与信常備終了日", 110)
                    SetSpdColumn(enmCol.Ysn_t_gak, "与信常備限度額", 120)
                    SetSpdColumn(enmCol.Ysn_r_day, "与信臨時終了日", 110)
                    SetSpdColumn(enmCol.Ysn_r_gak, "与信臨時限度額", 120)
                    .Columns(enmCol.SekPrnFl).Visible = False
                    SetSpdColumn(enmCol.SekPrnFlNm, "請求書種類", 100)
                    .Columns(enmCol.TokskSyubetu).Visible = False
                    SetSpdColumn(enmCol.TokskSyubetuNm, "得意先種別", 100)
                    .Columns(enmCol.TesuuryoFl).Visible = False
                    SetSpdColumn(enmCol.TesuuryoFlNm, "手数料負担区分", 110)
                    SetSpdColumn(enmCol.TegataSite, "手形ｻｲﾄ", 70)
                    SetSpdColumn(enmCol.KozaCd, "取引口座", 80, 2)
                    SetSpdColumn(enmCol.KozaNm, "", 180)
                    SetSpdColumn(enmCol.SousaiSirskCd, "相殺仕入先", 110, 2)
                    SetSpdColumn(enmCol.SousaiSirskRm, "", 140)

                    '振込依頼人名・FB振替依頼（入金の FB オプションがないときは出さない）
                    SetSpdColumn(enmCol.IraininNm, "振込依頼人名", 200)
                    SetSpdColumn(enmCol.JidoHikiYouhi, "FB振替依頼", 80)
                    .Columns(enmCol.JidoHikiKozaFl).Visible = False
                    SetSpdColumn(enmCol.JidoHikiKozaFlNm, "引落口座指定", 110)
                    SetSpdColumn(enmCol.JidoBankCd, "引落銀行ｺｰﾄﾞ", 90)
                    SetSpdColumn(enmCol.JidoBankNm, "引落銀行名", 140)
                    SetSpdColumn(enmCol.JidoSitenCd, "引落支店ｺｰﾄﾞ", 90)
                    SetSpdColumn(enmCol.JidoSitenNm, "引落支店名", 140)
                    .Columns(enmCol.JidoKozaSyu).Visible = False
                    SetSpdColumn(enmCol.JidoKozaSyuNm, "引落口座種別", 90)
                    SetSpdColumn(enmCol.JidoKozaNo, "引落口座番号", 100)
                    SetSpdColumn(enmCol.JidoMeigi, "引落口座名義", 200)
                    ' When the option value is 0, the whole IraininNm to JidoMeigi range is
                    ' hidden, including columns already hidden above; any other value leaves the
                    ' settings made just before unchanged.
                    If FK01.gunyFB_HIKI_NYUKIN_OPTION = 0 Then
                        For intCol As Integer = enmCol.IraininNm To enmCol.JidoMeigi
                            .Columns(intCol).Visible = False
                        Next
                    End If

                    .Columns(enmCol.TaxProcFl).Visible = False
                    SetSpdColumn(enmCol.TaxProcFlNm, "税処理区分", 110)
                    .Columns(enmCol.TaxHsuFl).Visible = False
                    SetSpdColumn(enmCol.TaxHsuFlNm, "税端数区分", 90)
                    .Columns(enmCol.KngHsuFl).Visible = False
                    SetSpdColumn(enmCol.KngHsuFlNm, "金額端数区分", 95)
                    .Columns(enmCol.TkaSyurui).Visible = False
                    SetSpdColumn(enmCol.TkaSyuruiNm, "単価種類", 110)
                    SetSpdColumn(enmCol.TkaKakeRate, "単価掛率", 70)
                    SetSpdColumn(enmCol.Gotantou, "ご担当者", 150)
                    .Columns(enmCol.NhnPrnFl).Visible = False
                    SetSpdColumn(enmCol.NhnPrnFlNm, "納品書種類", 110)
                    .Columns(enmCol.SokudenFl).Visible = False
                    SetSpdColumn(enmCol.SokudenFlNm, "即時発行区分", 110)
                    ' A span of 5 lets one header cover TokskKbn1 to TokskKbn5, and the loop below
                    ' gives the other four their width with blank labels.
                    SetSpdColumn(enmCol.TokskKbn1, "得意先区分1～5", 25, 5)
                    For intCol As Integer = enmCol.TokskKbn2 To enmCol.TokskKbn5
                        SetSpdColumn(intCol, "", 25)
                    Next
                    SetSpdColumn(enmCol.TokskBnrCd1, "得意先分類１", 60, 2)
                    SetSpdColumn(enmCol.TokskBnrNm1, "", 130)
                    SetSpdColumn(enmCol.TokskBnrCd2, "得意先分類２", 60, 2)
                    SetSpdColumn(enmCol.TokskBnrNm2, "", 130)
                    SetSpdColumn(enmCol.TokskBnrCd3, "得意先分類３", 60, 2)
                    SetSpdColumn(enmCol.TokskBnrNm3, "", 130)
                    SetSpdColumn(enmCol.TokskBnrCd4, "得意先分類４", 60, 2)
                    SetSpdColumn(enmCol.TokskBnrNm4, "", 130)
                    SetSpdColumn(enmCol.TokskBnrCd5, "得意先分類５", 60, 2)
                    SetSpdColumn(enmCol.TokskBnrNm5, "", 130)
                    SetSpdColumn(enmCol.TikuCd, "地区", 60, 2)
                    SetSpdColumn(enmCol.TikuNm, "", 100)
                    SetSpdColumn(enmCol.UnsouCd, "運送会社", 60, 2)
                    SetSpdColumn(enmCol.UnsouNm, "", 120)
                    SetSpdColumn(enmCol.SoufuCd, "送付元", 60, 2)
                    SetSpdColumn(enmCol.SoufuRm, "", 120)
                    SetSpdColumn(enmCol.YayoiHjo, "弥生補助", 200)
                    ' Visibility is set after SetSpdColumn, so these three columns exist with a
                    ' header and width even when the flag hides them.
                    .Columns(enmCol.YayoiHjo).Visible = m_canUseYayoi
                    SetSpdColumn(enmCol.BugyoTorisk, "奉行取引先", 130)
                    .Columns(enmCol.BugyoTorisk).Visible = m_canUseBugyo_i
                    SetSpdColumn(enmCol.DaijinHjo, "大蔵大臣補助", 100)
                    .Columns(enmCol.DaijinHjo).Visible = m_canUseDaijin
                    .Columns(enmCol.SiyoKbn).Visible = False
                    SetSpdColumn(enmCol.SiyoKbnNm, "使用区分", 100)
                    SetSpdColumn(enmCol.SeiqSimYmd, "最終請求締切日", 280)
                    SetSpdColumn(enmCol.SeiqKakuteiYmd, "最終請求確定日", 200)
                    SetSpdColumn(enmCol.Hindo, "使用頻度", 70)
                    SetSpdColumn(enmCol.TrkYmd, "登録日時", 140)
                    SetSpdColumn(enmCol.MntYmd, "更新日時", 140)
                    SetSpdColumn(enmCol.Inpman, "入力担当者", 80)
                    SetSpdColumn(enmCol.Cnter, "更新回数", 70)
                End With

                '変更(0)、削除(1)、コード(2)、名称１(3)、略名(6)、登録日時(115)の列
                Me.m_chgCol = enmCol.HenkoFlg
                Me.m_delCol = enmCol.DelBtn
                Me.m_cdCol = enmCol.Cd
                Me.m_nmCol = enmCol.Nm1
                Me.m_rmCol = enmCol.Rm
                Me.m_trkCol = enmCol.TrkYmd
            End With
            SetSpdDefine = 0

        Catch ex As Exception
            ' Frame 0 of a fresh StackTrace is this method, so the message names SetSpdDefine and
            ' its class rather than the method that threw.
            Dim objStackTraceHead = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf & objStackTraceHead.GetMethod.ReflectedType.ToString & vbCrLf & objStackTraceHead.GetMethod().Name
        Finally
            ' A message is shown only when text is present, so a clean run stays silent and both
            ' helper failures and exceptions can report.
            If strErrMsg <> "" Then Call MessageBox.Show(strErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function

    ''' <summary>列の見出しと幅（見出しを PI_Span 列にまたがらせる）</summary>
    Private Sub SetSpdColumn(ByVal PI_Col As Integer, ByVal PI_Label As String, ByVal PI_Width As Integer, Optional ByVal PI_Span As Integer = 1)
        With Me.spdMaster.ActiveSheet
            ' The span is set on header row 0 of the starting column only, so the spanned columns
            ' need their own width calls.
            If PI_Span > 1 Then .ColumnHeader.Cells(0, PI_Col).ColumnSpan = PI_Span
            .Columns(PI_Col).Label = PI_Label
            .Columns(PI_Col).Width = PI_Width
        End With
    End Sub

    '''=========================================================================
    '''<summary>行のセルの入力可否（権限、新規行か、請求先として使用するか）</summary>
    '''<param name="PI_FirstRow">  (INP)TOP行位置   </param>
    '''<param name="PI_LastRow">   (INP)LAST行位置  </param>
    '''=========================================================================
    Private Function SetSpdCellLock(ByVal PI_FirstRow As Integer, ByVal PI_LastRow As Integer, ByRef PO_ErrMsg As String) As Integer

        Const ConstErrorThrow As Integer = -255
        ' No Finally block shows errors here; the caller receives the message through PO_ErrMsg
        ' and -255 as the result.
        SetSpdCellLock = ConstErrorThrow

        Try
            ' Clearing the message first lets a caller treat non-empty text as an error report, as
            ' SpdAddRow does.
            PO_ErrMsg = ""
            With Me.spdMaster.ActiveSheet
                '削除権限があるか、新規行ならば削除チェックを付けられる
                If m_kengenDel = True Or .Cells(PI_FirstRow, m_trkCol).Text = "" Then
                    Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, m_delCol, PI_LastRow, m_delCol, SpdComm.genmCellState.Editable_Skip)
                Else
                    Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, m_delCol, PI_LastRow, m_delCol, SpdComm.genmCellState.UnEditable_Skip)
                End If

                '新規行は追加権限、登録済みの行は修正権限があれば入力できる
                If ((m_kengenAdd = True) And .Cells(PI_FirstRow, m_trkCol).Text = "") Or
                    ((m_kengenEdt = True) And (.Cells(PI_FirstRow, m_trkCol).Text <> "")) Then
                    ' The whole range from the code column to the last column is opened first, so
                    ' the relocking steps after it must come later or they would be undone.
                    Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, m_cdCol, PI_LastRow, .ColumnCount - 1, SpdComm.genmCellState.Editable_NoSkip)
                    ' For an existing row the code column is relocked, so a saved code cannot be
                    ' changed, while a new row keeps it editable.
                    If .Cells(PI_FirstRow, m_trkCol).Text <> "" Then
                        '登録済みのコードは変えられない
                        Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, m_cdCol, PI_LastRow, m_cdCol, SpdComm.genmCellState.UnEditable_Skip)
                    End If
                    'コードの右の名称と、最終請求締切日から後ろの列は常に入力不可
                    For Each intCol As Integer In New Integer() {enmCol.EigTntRm, enmCol.KozaNm, enmCol.SousaiSirskRm,
                                                                 enmCol.TokskBnrNm1, enmCol.TokskBnrNm2, enmCol.TokskBnrNm3, enmCol.TokskBnrNm4, enmCol.TokskBnrNm5,
                                                                 enmCol.TikuNm, enmCol.UnsouNm, enmCol.SoufuRm}
                        Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intCol, PI_LastRow, intCol, SpdComm.genmCellState.UnEditable_Skip)
                    Next
                    ' This range relies on the enum order, locking SeiqSimYmd through Cnter, the
                    ' last column.
                    Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, enmCol.SeiqSimYmd, PI_LastRow, enmCol.Cnter, SpdComm.genmCellState.UnEditable_Skip)

                    ' Row-level rules run last so they can override the general states set above;
                    ' on failure the result stays -255 and the message from SetSpdCellLock_ByLine
                    ' is passed through unchanged.
                    If SetSpdCellLock_ByLine(PI_FirstRow, PI_LastRow, PO_ErrMsg) < 0 Then Exit Function
                Else
                    '権限がない場合は削除チェックの後ろをすべてロック
                    Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, m_cdCol, PI_LastRow, .ColumnCount - 1, SpdComm.genmCellState.UnEditable_Skip)
                End If
                '削除の色を戻す
                .Cells(PI_FirstRow, m_cdCol, PI_LastRow, .ColumnCount - 1).BackColor = Color.Empty
            End With

            SetSpdCellLock = 0

        Catch ex As Exception
            Dim objStackTraceHead = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message() & vbCrLf & vbCrLf & objStackTraceHead.GetMethod.ReflectedType.ToString & vbCrLf & objStackTraceHead.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' 行ごとに変わるセルのロック：請求先として使用（列22）する行だけが請求先依存の項目を入力でき、
    ''' 使用しない行は請求先（列24）を入力する。引落口座指定（列62）が取引口座（0）の行は引落口座を入力しない。
    ''' </summary>
    Private Function SetSpdCellLock_ByLine(ByVal PI_FirstRow As Integer, ByVal PI_LastRow As Integer, ByRef PO_ErrMsg As String) As Integer
        Const ConstErrorThrow As Integer = -255
        ' The return value starts at -255 and becomes 0 only after every row in the range is
        ' processed.
        SetSpdCellLock_ByLine = ConstErrorThrow

        '請求先依存の項目
        Dim oyaCols() As Integer = {enmCol.NyukinGrpKbn, enmCol.SimeTypeNm, enmCol.Ysn_t_day, enmCol.Ysn_t_gak, enmCol.Ysn_r_day, enmCol.Ysn_r_gak,
                                    enmCol.SekPrnFlNm, enmCol.TokskSyubetuNm, enmCol.TesuuryoFlNm, enmCol.TegataSite, enmCol.KozaCd, enmCol.SousaiSirskCd,
                                    enmCol.IraininNm, enmCol.JidoHikiYouhi, enmCol.JidoHikiKozaFlNm, enmCol.JidoBankCd, enmCol.JidoBankNm,
                                    enmCol.JidoSitenCd, enmCol.JidoSitenNm, enmCol.JidoKozaSyuNm, enmCol.JidoKozaNo, enmCol.JidoMeigi,
                                    enmCol.YayoiHjo, enmCol.BugyoTorisk, enmCol.DaijinHjo}
        '引落口座
        Dim kozaCols() As Integer = {enmCol.JidoBankCd, enmCol.JidoBankNm, enmCol.JidoSitenCd, enmCol.JidoSitenNm, enmCol.JidoKozaNo, enmCol.JidoMeigi}

        Try
            PO_ErrMsg = ""
            With Me.spdMaster.ActiveSheet
                For i As Integer = PI_FirstRow To PI_LastRow
                    ' CInt turns a text "1" into 1, so a new row from SpdAddRow, which puts "1" in
                    ' column 22, counts as a billing customer; an empty Value converts to 0, which
                    ' counts as not.
                    Dim isOya As Boolean = (CInt(.Cells(i, enmCol.OyaFl).Value) <> 0)
                    ' The billing-customer cell and the billing-customer flag work as opposites: a
                    ' row that is its own billing customer locks SeqskCd, and any other row opens
                    ' it.
                    SpdComm.SetCellState_Editable(Me.spdMaster.ActiveSheet, i, enmCol.SeqskCd, Not isOya)
                    ' Every column that depends on the billing customer follows the flag, so
                    ' switching a row's flag and calling this again switches all of them together.
                    For Each intCol As Integer In oyaCols
                        SpdComm.SetCellState_Editable(Me.spdMaster.ActiveSheet, i, intCol, isOya)
                    Next
                    ' The koza columns are also in oyaCols, so for a billing row they were just
                    ' opened and are locked again when column 62 holds 0; a new row starts at "1"
                    ' in column 62, so they stay open.
                    If isOya AndAlso CInt(.Cells(i, enmCol.JidoHikiKozaFl).Value) = 0 Then
                        For Each intCol As Integer In kozaCols
                            SpdComm.SetCellState_Editable(Me.spdMaster.ActiveSheet, i, intCol, False)
                        Next
                    End If
                Next
            End With

            SetSpdCellLock_ByLine = 0

        Catch ex As Exception
            Dim objStackTraceHead = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message() & vbCrLf & vbCrLf & objStackTraceHead.GetMethod.ReflectedType.ToString & vbCrLf & objStackTraceHead.GetMethod().Name
        End Try

        ' This returns the value assigned to the function name: 0 after the loop finishes, or -255
        ' after an exception.
        Return SetSpdCellLock_ByLine
    End Function

End Class

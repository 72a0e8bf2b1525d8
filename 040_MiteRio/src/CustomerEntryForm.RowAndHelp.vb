' Adds rows to the spdMaster customer sheet and shows help text for its columns. SpdAddRow appends
' one row at the bottom and fills it with starting values: cell styles, the office chosen in
' cboItiranJigyou, and code/name pairs in which each name is looked up from the code through
' MstDef.GetValListNm. It then locks that row's cells through SetSpdCellLock. ShowSetumei writes a
' help message into lblSetumei for a given column. It uses the same column numbers as SpdAddRow,
' and for a code/name pair the message is usually keyed to the name column.
Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

    ''' <summary>
    ''' Returns 0 on success, and also when m_kengenAdd is False, in which case no row is added.
    ''' Returns -255 after an exception or when SetSpdCellLock returns a negative value. So a result
    ''' of 0 does not by itself mean that a row exists.
    ''' </summary>
    Private Function SpdAddRow() As Integer
        ' This string serves as the error message: if it is non-empty when Finally runs, a warning
        ' box is shown.
        Dim strProcName As String = ""
        ' Starts as a failure value, so any exit from Try before the assignment to 0 reports
        ' failure.
        Dim intStatus As Integer = -255
        Try
            ' Without add permission the sheet is left unchanged and the call still counts as
            ' successful.
            If m_kengenAdd = False Then
                intStatus = 0
                Exit Try
            End If
            ' Inserting at index RowCount appends after the last row. With 5 rows, the new row is
            ' index 5, which equals RowCount - 1 after the add.
            With spdMaster.ActiveSheet
                '行追加
                .AddRows(.RowCount, 1)

                '行単位の設定処理
                Dim intRow As Integer = .RowCount - 1
                '取引先スプレッド
                .Cells(intRow, 1).StyleName = C_STYLENAME_DELCHK
                ' Sets text style for column 2 through the last column first. The lines that
                ' follow override single columns, so they must stay after this line or their
                ' styles are overwritten.
                .Cells(intRow, 2, intRow, .ColumnCount - 1).StyleName = C_STYLENAME_TEXT

                ' Columns 46, 48, 55, 80, 114 and 118 get integer style, and several of them are
                ' later given numeric values through Value rather than Text.
                .Cells(intRow, 46).StyleName = C_STYLENAME_INTEGER
                .Cells(intRow, 48).StyleName = C_STYLENAME_INTEGER
                .Cells(intRow, 55).StyleName = C_STYLENAME_INTEGER
                .Cells(intRow, 80).StyleName = C_STYLENAME_INTEGER
                .Cells(intRow, 114).StyleName = C_STYLENAME_INTEGER
                .Cells(intRow, 118).StyleName = C_STYLENAME_INTEGER

                ' Columns 108 and 109 keep text content but are right-aligned.
                .Cells(intRow, 108).StyleName = C_STYLENAME_TEXT_RIGHT
                .Cells(intRow, 109).StyleName = C_STYLENAME_TEXT_RIGHT

                ' Column 61 uses the same check style as the delete column 1, replacing the text
                ' style from above; its value is set to False further down.
                .Cells(intRow, 61).StyleName = C_STYLENAME_DELCHK

                ' The office tag is stored as the code in column 20 and its display text in column
                ' 21. This needs an item to be selected; a Nothing SelectedItem raises an
                ' exception that the Catch block reports.
                .Cells(intRow, 20).Text = CStr(cboItiranJigyou.SelectedItem.Tag)
                .Cells(intRow, 21).Text = cboItiranJigyou.SelectedItem.Text
                ' Code/name pairs follow this pattern: the code goes in one column and the next
                ' column gets the name looked up from the matching list. When changing a default,
                ' keep both cells in step.
                Dim intTokskSyu As String = 0
                .Cells(intRow, 51).Text = intTokskSyu
                .Cells(intRow, 52).Text = MstDef.GetValListNm(m_listTokskSyubetu, intTokskSyu)
                Dim intSeiKbn As String = 1
                .Cells(intRow, 22).Text = intSeiKbn
                .Cells(intRow, 23).Text = MstDef.GetValListNm(m_listSeqSiyoKbn, intSeiKbn)
                .Cells(intRow, 26).Text = 0
                .Cells(intRow, 30).Text = "99"
                .Cells(intRow, 33).Text = "0"
                .Cells(intRow, 36).Text = "0"
                .Cells(intRow, 39).Text = "    "
                .Cells(intRow, 42).Text = "    "
                '締切形式リスト
                .Cells(intRow, 27).Text = CreateSimeTypeString(intRow)
                .Cells(intRow, 45).Text = "        "
                .Cells(intRow, 46).Value = 0
                .Cells(intRow, 47).Text = "        "
                .Cells(intRow, 48).Value = 0
                Dim strZeiKeisan As String
                ' Converts the company tax setting into a code: DenpyoUti gives 2, DenpyoSoto 1,
                ' DenMeisaiSoto 3, Nasi 9, and anything else 0. For DenpyoSoto, column 72 gets "1"
                ' and column 73 gets the m_listTaxProcFl name for "1".
                Select Case FK01.gunyZEI_KEISAN
                    Case FKDef.genmZeiKeisan.DenpyoUti
                        strZeiKeisan = 2
                    Case FKDef.genmZeiKeisan.DenpyoSoto
                        strZeiKeisan = 1
                    Case FKDef.genmZeiKeisan.DenMeisaiSoto
                        strZeiKeisan = 3
                    Case FKDef.genmZeiKeisan.Nasi
                        strZeiKeisan = 9
                    Case Else
                        strZeiKeisan = 0
                End Select
                .Cells(intRow, 72).Text = strZeiKeisan
                .Cells(intRow, 73).Text = MstDef.GetValListNm(m_listTaxProcFl, strZeiKeisan)
                Dim strZeiHsu As String = 0
                .Cells(intRow, 74).Text = strZeiHsu
                .Cells(intRow, 75).Text = MstDef.GetValListNm(m_listTaxHsuFl, strZeiHsu)
                Dim strKngHsu As String = 0
                .Cells(intRow, 76).Text = strKngHsu
                .Cells(intRow, 77).Text = MstDef.GetValListNm(m_listKngHsuFl, strKngHsu)
                Dim strTkaSyu As String = 0
                .Cells(intRow, 78).Text = strTkaSyu
                .Cells(intRow, 79).Text = MstDef.GetValListNm(m_listTkaSyurui, strTkaSyu)

                ' The default rate is 100. The help for column 80 reports the allowed range from
                ' txtTkaKakeRate.
                .Cells(intRow, 80).Value = 100
                Dim strNohPri As String = 1
                .Cells(intRow, 82).Text = strNohPri
                .Cells(intRow, 83).Text = MstDef.GetValListNm(m_listNhnPrnFl, strNohPri)
                Dim strSokusi As String = 0
                .Cells(intRow, 84).Text = strSokusi
                .Cells(intRow, 85).Text = MstDef.GetValListNm(m_listSokudenFl, strSokusi)
                Dim strSeikyu As String = 1
                .Cells(intRow, 49).Text = strSeikyu
                .Cells(intRow, 50).Text = MstDef.GetValListNm(m_listSekPrnFl, strSeikyu)
                Dim strTesuu As String = 0
                .Cells(intRow, 53).Text = strTesuu
                .Cells(intRow, 54).Text = MstDef.GetValListNm(m_listTesuuryoFl, strTesuu)
                .Cells(intRow, 55).Value = 0
                Dim strSiyou As String = 1
                .Cells(intRow, 110).Text = strSiyou
                .Cells(intRow, 111).Text = MstDef.GetValListNm(m_listSiyoKbn, strSiyou)
                ' Leaves the column 61 check box unchecked for a new row.
                .Cells(intRow, 61).Value = False
                Dim strHikiKzSitei As String = "1"
                ' Columns 62 and 68 are set through Value instead of Text, but each is still
                ' paired with a name lookup in the next column.
                .Cells(intRow, 62).Value = strHikiKzSitei
                .Cells(intRow, 63).Text = MstDef.GetValListNm(m_listJidoHikiKozaFl, strHikiKzSitei)
                Dim strSyu As String = 1
                .Cells(intRow, 68).Value = strSyu
                .Cells(intRow, 69).Text = MstDef.GetValListNm(m_listJidoKozaSyu, strSyu)

                ' Columns 112 and 113 are built from empty inputs (and 0), since a new row has no
                ' closing or confirmation history.
                .Cells(intRow, 112).Text = CreateSeiqSimString("", 0)
                .Cells(intRow, 113).Text = CreateSeiqKakuteiString("")
                .Cells(intRow, 118).Text = "0"

                ' Locks only the new row (start and end are both intRow). A negative result leaves
                ' Try with intStatus still -255.
                If SetSpdCellLock(intRow, intRow, strProcName) < 0 Then Exit Try
            End With
            intStatus = 0
        Catch ex As Exception
            ' A StackTrace created inside this Catch has this method at frame 0, so the message
            ' shows the exception text followed by this class and method name.
            Dim errSt As StackFrame = New StackTrace().GetFrame(0)
            strProcName = ex.Message & vbCrLf & vbCrLf & errSt.GetMethod().ReflectedType.ToString() & vbCrLf & errSt.GetMethod().Name
        Finally
            ' Covers both the exception message and any text left in strProcName when Try is
            ' exited.
            If strProcName <> "" Then
                MessageBox.Show(strProcName, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

        ' Returns 0 or -255, as described for the function.
        Return intStatus
    End Function


    ''' <summary>
    ''' 操作説明の表示
    ''' </summary>
    ''' <param name="PI_Row">対象の行</param>
    ''' <param name="PI_Col">対象の列</param>
    Private Sub ShowSetumei(ByVal PI_Row As Integer, ByVal PI_Col As Integer)
        ' Chooses the message from the column alone; PI_Row is not used. Limits are read live from
        ' the detail controls' MaxLength. For example, a MaxLength of 40 shows full-width 20 and
        ' half-width 40, so changing a control's limit changes the text here.
        Select Case PI_Col
            Case 1
                lblSetumei.Text = "【削除】この行を削除する場合はチェックをつけてください"
            Case 2
                lblSetumei.Text = "【ｺｰﾄﾞ】新規登録時のみ半角英数字記号" & txtCd.MaxLength & "文字まで指定できます。登録後の変更はできません"
            Case 3
                lblSetumei.Text = "【名称１】必須入力です。全角" & txtNm1.MaxLength / 2 & "文字、半角" & txtNm1.MaxLength & "文字まで指定できます"
            Case 4
                lblSetumei.Text = "【名称２】全角" & txtNm2.MaxLength / 2 & "文字、半角" & txtNm2.MaxLength & "文字まで指定できます"
            Case 5
                lblSetumei.Text = "【敬称】全角" & txtKeisyoNm.MaxLength / 2 & "文字、半角" & txtKeisyoNm.MaxLength & "文字まで指定できます"
            Case 6
                lblSetumei.Text = "【略名】必須入力です。全角" & txtRm.MaxLength / 2 & "文字、半角" & txtRm.MaxLength & "文字まで指定できます"
            Case 9
                lblSetumei.Text = "【住所１】全角" & txtAdr1.MaxLength / 2 & "文字、半角" & txtAdr1.MaxLength & "文字まで指定できます"
            Case 10
                lblSetumei.Text = "【住所２】全角" & txtAdr2.MaxLength / 2 & "文字、半角" & txtAdr2.MaxLength & "文字まで指定できます"
            ' The cases are not in numeric order. Select Case compares by value, so the order does
            ' not matter as long as no column appears twice.
            Case 7
                lblSetumei.Text = "【カナ】全角" & _kanaNameText.MaxLength / 2 & "文字、半角" & _kanaNameText.MaxLength & "文字まで指定できます"
            Case 8
                lblSetumei.Text = "【郵便番号】" & txtPostNo.MaxLength & "文字まで指定できます"
            Case 11
                lblSetumei.Text = "【電話番号】" & txtTelno.MaxLength & "文字まで指定できます"
            Case 12
                lblSetumei.Text = "【FAX】" & _faxText.MaxLength & "文字まで指定できます"
            Case 13
                lblSetumei.Text = "【メール】" & txtMail.MaxLength & "文字まで指定できます"
            Case 14
                lblSetumei.Text = "【URL】" & txtUrl.MaxLength & "文字まで指定できます"
            Case 15
                lblSetumei.Text = "【備考】全角" & txtBikou.MaxLength / 2 & "文字、半角" & txtBikou.MaxLength & "文字まで指定できます"
            Case 16
                lblSetumei.Text = "【備考】全角" & txtBikou2.MaxLength / 2 & "文字、半角" & txtBikou2.MaxLength & "文字まで指定できます"
            Case 17
                lblSetumei.Text = "【備考】全角" & txtBikou3.MaxLength / 2 & "文字、半角" & txtBikou3.MaxLength & "文字まで指定できます"
            ' A Case listing several columns gives one shared message to a group of classification
            ' fields or to a code/name pair.
            Case 86, 87, 88, 89, 90
                lblSetumei.Text = "【得意先区分】半角1文字を指定できます。検索に利用します"
            Case 21
                lblSetumei.Text = "【事業所】事業所を指定すると検索の絞込みに利用できます。帳票によっては事業所ごとに出力・集計されます"
            Case 91, 92, 93, 94, 95, 96, 97, 98, 99, 100
                lblSetumei.Text = "【得意先分類】帳票によっては得意先分類ごとに出力・集計されます"
            Case 18, 19
                lblSetumei.Text = "【営業担当】必須入力です。得意先の主担当者です。帳票によってはこの担当者ごとに出力・集計されます"
            Case 52
                lblSetumei.Text = "【得意先種別】リストから選択してください。請求先依存の項目です。請求先として使用する得意先のみ設定できます。"
            Case 101, 102
                lblSetumei.Text = "【地区】帳票によっては地区ごとに出力・集計されます"
            Case 24
                lblSetumei.Text = "【請求先】必須入力です。請求書の宛先や残高（売掛/前受/請求）の集計単位になります。別得意先を請求先にする場合は登録済みの得意先コードを指定してください。"
            Case 25
                lblSetumei.Text = "【入金ｸﾞﾙｰﾌﾟ】本社がまとめて入金するなど、本社・支店に同じ値を設定してグループ化すると、合計請求書の発行や入金振替処理ができます。"
            Case 27
                lblSetumei.Text = "【締切形式】締切形式を選択してください。変更、確認する場合はリストの「変更、確認」を選択してください。請求先依存の項目です。請求先として使用する得意先のみ設定できます。"
            Case 45
                lblSetumei.Text = "【与信常備終了日】通常の与信管理終了日を入力してください。請求先として使用する得意先のみ設定できます。"
            Case 46
                ' orgMinValue and orgMaxValue are formatted with N0, which adds group separators
                ' and no decimals (1000000 becomes "1,000,000" under the current culture).
                lblSetumei.Text = "【与信常備限度額】入力画面に表示されます。請求先として使用する得意先のみ設定できます。" + String.Format("{0:N0}", txtYsn_t_gak.orgMinValue) + "～" + String.Format("{0:N0}", txtYsn_t_gak.orgMaxValue) + "が指定できます"
            Case 47
                lblSetumei.Text = "【与信臨時終了日】臨時の与信管理終了日を入力してください。請求先として使用する得意先のみ設定できます。"
            Case 48
                lblSetumei.Text = "【与信臨時限度額】入力画面に表示されます。請求先として使用する得意先のみ設定できます。" + String.Format("{0:N0}", txtYsn_r_gak.orgMinValue) + "～" + String.Format("{0:N0}", txtYsn_r_gak.orgMaxValue) + "が指定できます"
            Case 73
                lblSetumei.Text = "【税処理区分】リストから選択してください。請求時外税を選択した場合は現掛区分に現金は設定できません"
            Case 75
                lblSetumei.Text = "【税端数区分】消費税の端数処理方法をリストから選択してください"
            Case 77
                lblSetumei.Text = "【金額端数区分】金額の端数処理方法をリストから選択してください"
            Case 79
                lblSetumei.Text = "【単価種類】売上時に商品に登録されているどの単価を採用するか、リストから選択してください"
            Case 80
                ' The range is joined without formatting, so the values appear in their default
                ' string form, unlike the N0 form used for columns 46 and 48.
                lblSetumei.Text = "【単価掛率】採用単価への掛率を設定します。" & txtTkaKakeRate.orgMinValue & "～" & txtTkaKakeRate.orgMaxValue & "が指定できます"
            Case 81
                lblSetumei.Text = "【ご担当者】全角" & txtGotantou.MaxLength / 2 & "文字、半角" & txtGotantou.MaxLength & "文字まで指定できます"
            Case 83
                lblSetumei.Text = "【納品書種類】リストから選択してください。"
            Case 85
                lblSetumei.Text = "【即時発行区分】リストから選択してください。"
            Case 50
                lblSetumei.Text = "【請求書種類】リストから選択してください。請求先依存の項目です。請求先として使用する得意先のみ設定できます。国内得意先のみ利用します。"
            Case 103, 104
                lblSetumei.Text = "【運送会社】売上入力時に初期設定される運送会社です"
            Case 105, 106
                lblSetumei.Text = "【送付元】売上入力時に初期設定される送付元です"
            Case 54
                lblSetumei.Text = "【手数料負担区分】リストから選択してください。"
            Case 55
                lblSetumei.Text = "【手形ｻｲﾄ】" & txtTegataSite.orgMinValue & "日～" & txtTegataSite.orgMaxValue & "日が指定できます"
            Case 56, 57
                lblSetumei.Text = "【取引口座】指定した口座が入金入力で初期表示されます"
            Case 58, 59
                lblSetumei.Text = "【相殺仕入先】入金入力で相殺指定時に初期表示される仕入先です。請求先として使用する得意先のみ設定できます。"
            Case 60
                lblSetumei.Text = "【振込依頼人名】FB入金ｲﾝﾎﾟｰﾄで請求先引当に利用します。半角" & txtIraininNm.MaxLength & "文字まで指定できます"
            Case 61
                lblSetumei.Text = "【FB振替依頼】FB振替依頼作成を作成する得意先の場合はチェックをつけます"
            Case 62, 63
                lblSetumei.Text = "【引落口座指定】振替依頼（引落）をする口座の指定方法を選択します"
            Case 64
                lblSetumei.Text = "【引落銀行ｺｰﾄﾞ】振替依頼（引落）をする口座の銀行ｺｰﾄﾞを指定します。半角数字 " & txtJidoBankCd.MaxLength & "文字を指定します"
            Case 65
                lblSetumei.Text = "【引落銀行名】振替依頼（引落）をする口座の銀行名を指定します。半角英数字ｶﾅ " & txtJidoBankNm.MaxLength & "文字まで指定できます"
            Case 66
                lblSetumei.Text = "【引落支店ｺｰﾄﾞ】振替依頼（引落）をする口座の支店ｺｰﾄﾞを指定します。半角数字 " & txtJidoSitenCd.MaxLength & "文字を指定します"
            Case 67
                lblSetumei.Text = "【引落支店名】振替依頼（引落）をする口座の支店名を指定します。半角英数字ｶﾅ " & txtJidoSitenNm.MaxLength & "文字まで指定できます"
            Case 68, 69
                lblSetumei.Text = "【引落口座種別】振替依頼（引落）をする口座の種別を指定します"
            Case 70
                lblSetumei.Text = "【引落口座番号】振替依頼（引落）をする口座の口座番号を指定します。半角数字 " & txtJidoKozaNo.MaxLength & "文字まで指定できます"
            Case 71
                lblSetumei.Text = "【引落口座名義】振替依頼（引落）をする口座の名義を指定します。半角英数字ｶﾅ " & txtJidoMeigi.MaxLength & "文字まで指定できます"
            Case 107
                lblSetumei.Text = "【弥生補助】弥生会計に転記する際の補助科目です。請求先依存の項目です。請求先として使用する得意先のみ設定できます。"
            Case 108
                lblSetumei.Text = "【奉行取引先】勘定奉行に転記する際の取引先コードです。請求先依存の項目です。請求先として使用する得意先のみ設定できます。"
            Case 109
                lblSetumei.Text = "【大蔵大臣補助】大蔵大臣行に転記する際の補助科目です。請求先依存の項目です。請求先として使用する得意先のみ設定できます。"
            Case 110, 111
                lblSetumei.Text = "【使用区分】「売上停止」は見積受注・売上入力時に検索表示されません。「使用しない」にすると全ての伝票入力時や検索時に表示されません。"
            Case 112
                lblSetumei.Text = "【最終請求締切日】最終請求締切日と請求書発行状況です"
            Case 113
                lblSetumei.Text = "【最終請求確定日】最終請求確定日です"
            ' Column 114 shows only its heading, with no explanation after it.
            Case 114
                lblSetumei.Text = "【使用頻度】"
            Case 115
                lblSetumei.Text = "【登録日時】登録日時です"
            Case 116
                lblSetumei.Text = "【更新日時】最終更新日時です"
            Case 117
                lblSetumei.Text = "【入力担当者】このデータを登録した担当者のコードです"
            Case 118
                lblSetumei.Text = "【更新回数】更新された回数です"

            ' Any other column clears the label so that help from a previously selected column
            ' does not stay visible.
            Case Else
                lblSetumei.Text = ""
        End Select

    End Sub


End Class

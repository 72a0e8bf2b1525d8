' Appends new supplier rows with default values to the spdMaster grid and shows a help sentence in
' lblSetumei for whichever grid column or entry control is focused. SpdAddRow adds one row at the
' end of the active sheet, styles its cells, and fills code/name column pairs from the selected
' office, m_DefaultSirskBnrCd, the tax-calculation option and the module value lists. It then
' locks the new row's cells through SetSpdCellLock. ShowSetumei maps a column constant to its help
' text, building several texts from a detail control's MaxLength or orgMinValue/orgMaxValue.
' txtCd_Enter is one Enter handler for many detail controls; it maps most of them onto the same
' column constants, so the form and the grid show the same help.
Option Explicit On

Imports GrapeCity.Win.Editors

Partial Public Class FRM_M42_001
    Inherits FRM_COM01_001


    ''' <summary>
    ''' 行追加
    ''' </summary>
    ''' <returns>0=正常　1以上=キャンセル　-255予期せぬエラー</returns>
    ''' <remarks></remarks>
    Private Function SpdAddRow() As Integer

        ' Any text left here when the method ends is shown by the Finally block, whether it came
        ' from the exception handler or from SetSpdCellLock.
        Dim strMsg As String = ""
        ' Starts as -255 and becomes 0 only when the whole row is built and locked (or on the
        ' no-permission exit), so every early exit returns -255.
        Dim iRtn As Integer = -255
        Try

            '権限がない場合は何もしない
            If m_kengenAdd = False Then
                ' A user without add permission gets 0, the same as success, and no row is added.
                ' Exit Try still passes through Finally, where strMsg is empty, so nothing is
                ' shown.
                iRtn = 0
                Exit Try
            End If

            ' AddRows at index RowCount appends after the last row, so after the call the new row
            ' is RowCount - 1. An exception anywhere after AddRows leaves that partly filled row
            ' in the sheet.
            With spdMaster.ActiveSheet

                '行追加
                .AddRows(.RowCount, 1)

                'スタイルセット
                Dim Row As Integer = .RowCount - 1
                .Cells(Row, C_COL_DELCHK).StyleName = C_STYLENAME_DELCHK                        '削除チェック
                ' This range style covers every column from C_COL_CD to the last one. The
                ' single-cell styles on the lines after it must come later, because running the
                ' range last would turn the integer and right-aligned columns back into plain
                ' text.
                .Cells(Row, C_COL_CD, Row, .ColumnCount - 1).StyleName = C_STYLENAME_TEXT       'テキスト
                .Cells(Row, C_COL_TGTSIT).StyleName = C_STYLENAME_INTEGER                       '手形ｻｲﾄ
                .Cells(Row, C_COL_TKAGENKA_KAKERATE).StyleName = C_STYLENAME_INTEGER            '単価原価掛率
                .Cells(Row, C_COL_TOUROKU_CNT).StyleName = C_STYLENAME_INTEGER                  '更新回数
                .Cells(Row, C_COL_FB_TESURYO).StyleName = C_STYLENAME_INTEGER                   'FB手数料
                .Cells(Row, C_COL_BUGYO_TRISK).StyleName = C_STYLENAME_TEXT_RIGHT               '奉行取引先
                .Cells(Row, C_COL_DAIJIN_HOJO).StyleName = C_STYLENAME_TEXT_RIGHT               '大蔵大臣補助
                '規定値設定
                .Cells(Row, C_COL_JIGYOUCD).Text = cboItiranJigyou.SelectedItem.Tag.ToString
                ' The line above copies the Tag of cboItiranJigyou.SelectedItem as the office
                ' code, and this line copies its Text as the name. Both read SelectedItem, so if
                ' no item is selected the Catch block reports the failure and the method returns
                ' -255.
                .Cells(Row, C_COL_JIGYOUNM).Text = cboItiranJigyou.SelectedItem.Text
                ' The default classification code is written to the grid and also to the detail
                ' box txtSirskBnrCd1, which changes that box's content as a side effect.
                Dim strCd As String = m_DefaultSirskBnrCd
                .Cells(Row, C_COL_SIRSK_BNR_CD1).Text = strCd
                ' CdCheck has to run before the next line reads lblSirskBnrNm1. If this order is
                ' swapped, the grid receives whatever name the label showed before.
                txtSirskBnrCd1.Text = strCd : txtSirskBnrCd1.CdCheck()    '未入力(CdCheck後)の場合に短縮名を表示してもらう
                .Cells(Row, C_COL_SIRSK_BNR_NM1).Text = lblSirskBnrNm1.Text
                ' Every code is stored as text: CType(0, String) gives "0". Each code cell is
                ' paired with a name cell that GetValListNm fills from the matching value list, so
                ' the two always describe the same entry.
                strCd = CType(0, String)                                '仕入先種別は標準
                .Cells(Row, C_COL_SIRSK_SYU).Text = strCd
                .Cells(Row, C_COL_SIRSK_SYUNM).Text = GetValListNm(m_listSirskSyubetu, strCd)
                strCd = CType(1, String)                                '使用区分は使用する
                .Cells(Row, C_COL_SIYOU_KBN).Text = strCd
                .Cells(Row, C_COL_SIYOU_KBN_NM).Text = GetValListNm(m_listSihSiyoKbn, strCd)
                .Cells(Row, C_COL_SIHSIRE_FL).Text = CType(0, String)   '支払先として使用はFALSE
                .Cells(Row, 48).Text = "99"
                .Cells(Row, 51).Text = "0"
                .Cells(Row, 54).Text = "0"
                ' The closing-type text is built from the row index only after the office,
                ' classification and type cells above have been filled.
                .Cells(Row, C_COL_SIMETYPE).Text = CreateSimeTypeString(Row)
                'システムオプション　税、切捨て区分設定から表示計算
                Select Case gunyZEI_KEISAN
                    ' The tax-processing code follows the system option gunyZEI_KEISAN. For
                    ' example, DenpyoSoto gives "1", which goes to C_COL_TAX_PROC_FL, and its name
                    ' is looked up in m_listTaxProcFl. Any option value not listed falls through
                    ' to "0".
                    Case genmZeiKeisan.DenpyoUti '-------------- 伝票内消費税計算（税込計算）
                        strCd = CType(2, String)
                    Case genmZeiKeisan.DenpyoSoto '-------------- 伝票外消費税計算（税抜計算）
                        strCd = CType(1, String)
                    Case genmZeiKeisan.DenMeisaiSoto '------------- 伝票明細外消費税計算
                        strCd = CType(3, String)
                    Case genmZeiKeisan.Nasi '--------------------- 消費税計算無し
                        strCd = CType(9, String)
                    Case Else
                        strCd = CType(0, String)
                End Select
                ' The code from the Select Case and its display name are written as a pair.
                ' Changing the mapping above therefore also changes the name, provided the code
                ' exists in m_listTaxProcFl.
                .Cells(Row, C_COL_TAX_PROC_FL).Text = strCd
                .Cells(Row, C_COL_TAX_PROC_FL_NM).Text = GetValListNm(m_listTaxProcFl, strCd)
                strCd = CType(0, String)                                '切り上げ
                .Cells(Row, C_COL_TAX_HSU_FL).Text = strCd
                .Cells(Row, C_COL_TAX_HSU_FL_NM).Text = GetValListNm(m_listTaxHsuFl, strCd)
                strCd = CType(0, String)                                '切り上げ
                .Cells(Row, C_COL_KNG_HSU_FL).Text = strCd
                .Cells(Row, C_COL_KNG_HSU_FL_NM).Text = GetValListNm(m_listKngHsuFl, strCd)
                strCd = CType(1, String)                                '単価元区分は標準単価
                .Cells(Row, C_COL_TKA_SYURUI).Text = strCd
                .Cells(Row, C_COL_TKA_SYURUI_NM).Text = GetValListNm(m_listTkaSyurui, strCd)
                ' Numeric cells such as this rate, the bill term and the FB fee are set through
                ' Value, not Text, so the integer cell style receives a number.
                .Cells(Row, C_COL_TKAGENKA_KAKERATE).Value = 100        '単価原価掛率
                strCd = CType(1, String)                                '支払先負担にする
                .Cells(Row, C_COL_TESURYOFL_SIRE).Text = strCd
                .Cells(Row, C_COL_TESURYOFL_SIRE_NM).Text = GetValListNm(m_listTesuuryoFl, strCd)
                .Cells(Row, C_COL_TGTSIT).Value = 0                     '手形ｻｲﾄ
                strCd = CType(1, String)                                '使用する-2020/10/23-
                .Cells(Row, C_COL_SIYOU_KBN_SIRE).Text = strCd
                .Cells(Row, C_COL_SIYOU_KBN_SIRE_NM).Text = GetValListNm(m_listSiyoKbn, strCd)
                strCd = CType(0, String)                                '使用していない
                .Cells(Row, C_COL_FB_FL).Text = strCd
                .Cells(Row, C_COL_FB_FL_NM).Text = GetValListNm(m_listFbFl, strCd)
                strCd = CType(2, String)                                '別
                .Cells(Row, C_COL_FB_TAKONA).Text = strCd
                .Cells(Row, C_COL_FB_TAKONA_NM).Text = GetValListNm(m_listFbTakoFl, strCd)
                strCd = CType(0, String)                                '先方
                .Cells(Row, C_COL_FB_TESURYO_FL).Text = strCd
                .Cells(Row, C_COL_FB_TESURYO_FL_NM).Text = GetValListNm(m_listFbTesuryoFl, strCd)
                strCd = CType(0, String)                                '先方
                .Cells(Row, C_COL_FB_FURIHOU_FL).Text = strCd
                .Cells(Row, C_COL_FB_FURIHOU_FL_NM).Text = GetValListNm(m_listFbFuriHouFl, strCd)
                strCd = CType(2, String)                                '別
                .Cells(Row, C_COL_FB_KOZA_SYU).Text = strCd
                .Cells(Row, C_COL_FB_KOZA_SYU_NM).Text = GetValListNm(m_listFbKozaSyu, strCd)
                .Cells(Row, C_COL_FB_TESURYO).Value = 0                 'FB手数料
                ' The last payment closing cell starts from CreateSeiqSimString with an empty
                ' string and 0, and the update-count cell starts at "0".
                .Cells(Row, C_COL_SAISYU_S_SIME).Text = CreateSeiqSimString("", 0)
                .Cells(Row, C_COL_TOUROKU_CNT).Text = "0"

                ' Locking covers only the new row (Row to Row). A negative result skips iRtn = 0,
                ' so the method returns -255 and Finally shows any message left in strMsg.
                If SetSpdCellLock(Row, Row, strMsg) < 0 Then
                    Exit Try
                End If

            End With
            ' This is reached only after every default and the lock succeeded.
            iRtn = 0

        Catch ex As Exception

            ' Frame 0 of a new StackTrace is the method that creates it. The message therefore
            ' names this form's type and SpdAddRow after the exception text.
            Dim myST As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & myST.GetMethod().ReflectedType.ToString & vbCrLf & myST.GetMethod().Name
        Finally
            ' Finally runs on every path, including Exit Try, so a single MessageBox covers
            ' exception messages and messages from SetSpdCellLock.
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ' 0 means a row was added or the user lacks add permission. -255 means an exception or a
        ' lock failure.
        Return iRtn
    End Function

    ''' <summary>
    ''' 各項目にカーソルがあたると説明文を設定
    ''' </summary>
    ''' <param name="PI_Row"></param>
    ''' <param name="PI_Col"></param>
    ''' <remarks></remarks>
    Private Sub ShowSetumei(ByVal PI_Row As Integer, ByVal PI_Col As Integer)

        ' Only the column decides the text; the row argument plays no part, which is why
        ' txtCd_Enter always passes 0.
        Select Case PI_Col

            Case C_COL_DELCHK
                lblSetumei.Text = "【削除】この行を削除する場合はチェックをつけてください"

            Case C_COL_CD
                ' Limits are read from the detail controls at run time, so a changed MaxLength
                ' updates the help text without further edits.
                lblSetumei.Text = "【ｺｰﾄﾞ】新規登録時のみ半角英数字記号" & CType(txtCd.MaxLength, String) & "文字まで指定できます。登録後の変更はできません"

            Case C_COL_NM1
                ' The full-width limit is MaxLength / 2 and the half-width limit is MaxLength. For
                ' example, MaxLength 40 gives "全角20文字、半角40文字".
                lblSetumei.Text = "【名称１】必須入力です。全角" _
                    & CType(txtNm1.MaxLength / 2, String) & "文字、半角" _
                    & CType(txtNm1.MaxLength, String) & "文字まで指定できます"

            Case C_COL_NM2
                lblSetumei.Text = "【名称２】全角" _
                    & CType(txtNm2.MaxLength / 2, String) & "文字、半角" _
                    & CType(txtNm2.MaxLength, String) & "文字まで指定できます"

            Case C_COL_KEISYO_NM
                lblSetumei.Text = "【敬称】全角" _
                    & CType(txtKeisyoNm.MaxLength / 2, String) & "文字、半角" _
                    & CType(txtKeisyoNm.MaxLength, String) & "文字まで指定できます"

            Case C_COL_RM
                lblSetumei.Text = "【略名】必須入力です。全角" _
                    & CType(txtRm.MaxLength / 2, String) & "文字、半角" _
                    & CType(txtRm.MaxLength, String) & "文字まで指定できます"

            Case C_COL_ADR1
                lblSetumei.Text = "【住所１】全角" _
                    & CType(txtAdr1.MaxLength / 2, String) & "文字、半角" _
                    & CType(txtAdr1.MaxLength, String) & "文字まで指定できます"

            Case C_COL_ADR2
                lblSetumei.Text = "【住所２】全角" _
                    & CType(txtAdr2.MaxLength / 2, String) & "文字、半角" _
                    & CType(txtAdr2.MaxLength, String) & "文字まで指定できます"

            Case C_COL_KM
                lblSetumei.Text = "【カナ】全角" _
                    & CType(txtKm.MaxLength / 2, String) & "文字、半角" _
                    & CType(txtKm.MaxLength, String) & "文字まで指定できます"

            Case C_COL_POSTNO
                lblSetumei.Text = "【郵便番号】" & CType(txtPostNo.MaxLength, String) & "文字まで指定できます"

            Case C_COL_TELNO
                lblSetumei.Text = "【電話番号】" & CType(txtTelno.MaxLength, String) & "文字まで指定できます"

            Case C_COL_FAXNO
                lblSetumei.Text = "【FAX】" & CType(txtFaxno.MaxLength, String) & "文字まで指定できます"

            Case C_COL_MAIL
                lblSetumei.Text = "【メール】" & CType(txtMail.MaxLength, String) & "文字まで指定できます"

            Case C_COL_URL
                lblSetumei.Text = "【URL】" & CType(txtUrl.MaxLength, String) & "文字まで指定できます"

            Case C_COL_BIKOU
                lblSetumei.Text = "【備考】全角" _
                    & CType(txtBikou.MaxLength / 2, String) & "文字、半角" _
                    & CType(txtBikou.MaxLength, String) & "文字まで指定できます"

            Case C_COL_BIKOU2
                lblSetumei.Text = "【備考】全角" _
                    & CType(txtBikou2.MaxLength / 2, String) & "文字、半角" _
                    & CType(txtBikou2.MaxLength, String) & "文字まで指定できます"

            Case C_COL_BIKOU3
                lblSetumei.Text = "【備考】全角" _
                    & CType(txtBikou3.MaxLength / 2, String) & "文字、半角" _
                    & CType(txtBikou3.MaxLength, String) & "文字まで指定できます"

            ' All five classification columns share one text, so txtCd_Enter only needs to pass
            ' C_COL_SIRSK_KBN1 for any of the five boxes.
            Case C_COL_SIRSK_KBN1, C_COL_SIRSK_KBN2, C_COL_SIRSK_KBN3, C_COL_SIRSK_KBN4, C_COL_SIRSK_KBN5
                lblSetumei.Text = "【仕入先区分】半角1文字を指定できます。検索に利用できます"

            Case C_COL_JIGYOUNM '(引数：Row,Col)
                lblSetumei.Text = "【事業所】事業所を指定すると検索の絞込みに利用できます。帳票によっては事業所ごとに出力・集計されます"

            ' Code and name columns of one lookup share a case, so focus on either column shows
            ' the same help.
            Case C_COL_SIRSK_BNR_CD1, C_COL_SIRSK_BNR_NM1
                lblSetumei.Text = "【仕入先分類１】必須入力です。帳票によっては仕入先分類ごとに出力・集計されます。"

            Case C_COL_SIRSK_BNR_CD2, C_COL_SIRSK_BNR_NM2, C_COL_SIRSK_BNR_CD3, C_COL_SIRSK_BNR_NM3, C_COL_SIRSK_BNR_CD4, C_COL_SIRSK_BNR_NM4, C_COL_SIRSK_BNR_CD5, C_COL_SIRSK_BNR_NM5
                lblSetumei.Text = "【仕入先分類２～５】帳票によっては仕入先分類ごとに出力・集計されます。"

            Case C_COL_EIG_TNT_CD, C_COL_EIG_TNT_NM
                lblSetumei.Text = "【営業担当】必須入力です。仕入先の主担当者です。帳票によってはこの担当者ごとに出力・集計されます"

            Case C_COL_SIRSK_SYUNM
                lblSetumei.Text = "【仕入先種別】リストから選択してください。支払先依存の項目です。支払先として使用する仕入先のみ設定できます。"

            Case C_COL_TIKU_CD, C_COL_TIKU_NM
                lblSetumei.Text = "【地区】帳票によっては地区ごとに出力・集計されます"

            Case C_COL_SIHSIRE_CD
                lblSetumei.Text = "【支払先】必須入力です。残高（買掛/前払/支払）の集計先になります。別仕入先を支払先にする場合は登録済みの仕入先コードを指定してください。"

            Case C_COL_SIMETYPE    '締切形式
                lblSetumei.Text = "【締切形式】締切形式を選択してください。変更、確認する場合はリストの「変更、確認」を選択してください。支払先依存の項目です。支払先として使用する仕入先のみ設定できます。"

            Case C_COL_TAX_PROC_FL_NM '消費税処理区分　　（作り）
                lblSetumei.Text = "【税処理区分】リストから選択してください。支払時外税を選択した場合は現掛区分に現金は設定できません"

            Case C_COL_TAX_HSU_FL_NM '消費税端数区分
                lblSetumei.Text = "【税端数区分】消費税の端数処理方法をリストから選択してください"

            Case C_COL_KNG_HSU_FL_NM '金額端数区分　　（作り）
                lblSetumei.Text = "【金額端数区分】金額の端数処理方法をリストから選択してください"

            Case C_COL_TKA_SYURUI_NM '単価種類　　（作り）
                lblSetumei.Text = "【単価種類】仕入時に商品に登録されているどの単価を採用するか、リストから選択してください"

            Case C_COL_TKAGENKA_KAKERATE   '単価掛率
                ' The range comes from txtTkaKakeRate's orgMinValue and orgMaxValue, so the help
                ' text follows the limits set on that control.
                lblSetumei.Text = "【単価掛率】採用単価への掛率を設定します。" & CType(txtTkaKakeRate.orgMinValue, String) & "～" & CType(txtTkaKakeRate.orgMaxValue, String) & "が指定できます"

            Case C_COL_GOTANTOU
                lblSetumei.Text = "【ご担当者】全角" _
                                & CType(txtGotantou.MaxLength / 2, String) & "文字、半角" _
                                & CType(txtGotantou.MaxLength, String) & "文字まで指定できます"

            Case C_COL_TESURYOFL_SIRE_NM
                lblSetumei.Text = "【手数料負担区分】リストから選択してください。"

            Case C_COL_TGTSIT
                ' Like the rate, the bill-term range in days is read from txtTegataSite's
                ' orgMinValue and orgMaxValue.
                lblSetumei.Text = "【手形ｻｲﾄ】" & CType(txtTegataSite.orgMinValue, String) & "日～" & CType(txtTegataSite.orgMaxValue, String) & "日が指定できます"

            Case C_COL_KOZA_CD, C_COL_KOZA_NM
                lblSetumei.Text = "【取引口座】指定した口座が支払入力で初期表示されます"

            Case C_COL_SOUSAI_TOKSK_CD, C_COL_SOUSAI_TOKSK_NM
                lblSetumei.Text = "【相殺得意先】支払入力で相殺指定時に初期表示される得意先です。支払先として使用する仕入先のみ設定できます。"

            Case C_COL_YAYOI_HOZYO
                lblSetumei.Text = "【弥生補助】弥生会計に転記する際の補助科目です。支払先依存の項目です。支払先として使用する仕入先のみ設定できます。"

            Case C_COL_BUGYO_TRISK
                lblSetumei.Text = "【奉行取引先】勘定奉行に転記する際の取引先コードです。支払先依存の項目です。支払先として使用する仕入先のみ設定できます。"

            Case C_COL_DAIJIN_HOJO
                lblSetumei.Text = "【大蔵大臣補助】大蔵大臣行に転記する際の補助科目です。支払先依存の項目です。支払先として使用する仕入先のみ設定できます。"

            Case C_COL_SIYOU_KBN_SIRE, C_COL_SIYOU_KBN_SIRE_NM                         '使用区分
                lblSetumei.Text = "【使用区分】「仕入停止」は発注・仕入入力時に検索表示されません。「使用しない」にすると全ての伝票入力時や検索時に表示されません。"

            Case C_COL_FB_FL, C_COL_FB_FL_NM                           'FB作成区分
                lblSetumei.Text = "【FB作成区分】FB作成する場合はチェックをつけます。"

            Case C_COL_FB_BANKCD                                       'FB取引銀行番号
                ' These FB texts join strings with +, which concatenates here because every
                ' operand has been converted to String.
                lblSetumei.Text = "【FB取引銀行番号】FB取引銀行番号を入力します。数字" + CType(txtFbBankCd.MaxLength, String) + "桁を指定します。"

            Case C_COL_FB_BANKNM                                       'FB取引銀行名
                lblSetumei.Text = "【FB取引銀行名】FB取引銀行名を入力します。全角" _
                                  + CType(txtFbBankNm.MaxLength / 2, String) + "文字、半角" _
                                  + CType(txtFbBankNm.MaxLength, String) + "文字まで指定できます。"

            Case C_COL_FB_BANKKN                                       'FB取引銀行カナ
                ' For the kana fields, half of MaxLength is passed through Com07_RoundDecimal with
                ' 0 places and Com07_RoundKbn.Down before conversion. The text shows that
                ' function's result, not the raw quotient used by the other fields.
                lblSetumei.Text = "【FB取引銀行カナ】FB取引銀行カナ名を入力します。全角" _
                                  + CType(CType(Com07_RoundDecimal(txtFbBankkn.MaxLength / 2, 0, Com07_RoundKbn.Down, False), Decimal), String) + "文字、半角" _
                                  + CType(txtFbBankkn.MaxLength, String) + "文字まで指定できます。"

            Case C_COL_FB_SITENCD                                      'FB取引支店番号
                lblSetumei.Text = "【FB取引支店番号】FB取引支店番号を入力します。数字" + CType(txtFbSitenCd.MaxLength, String) + "桁を指定します。"

            Case C_COL_FB_SITENNM                                      'FB取引支店名
                lblSetumei.Text = "【FB取引支店名】FB取引支店名を入力します。全角" _
                                  + CType(txtFbSitenNm.MaxLength / 2, String) + "文字、半角" _
                                  + CType(txtFbSitenNm.MaxLength, String) + "文字まで指定できます。"

            Case C_COL_FB_SITENKN                                      'FB取引支店カナ
                ' Same rounding as the bank kana text, applied to txtFbSitenKn.MaxLength.
                lblSetumei.Text = "【FB取引支店カナ】FB取引支店カナ名を入力します。全角" _
                                  + CType(CType(Com07_RoundDecimal(txtFbSitenKn.MaxLength / 2, 0, Com07_RoundKbn.Down, False), Decimal), String) + "文字、半角" _
                                  + CType(txtFbSitenKn.MaxLength, String) + "文字まで指定できます。"

            Case C_COL_FB_KOZANO                                       'FB取引口座番号
                lblSetumei.Text = "【FB取引口座番号】FB取引口座番号を入力します。数字" + CType(txtFbKozaNo.MaxLength, String) + "桁を指定します。"

            Case C_COL_FB_KOZA_SYU, C_COL_FB_KOZA_SYU_NM                                'FB取引口座種別
                lblSetumei.Text = "【FB取引口座種別】FB取引口座種別をリストから選択してください。"

            Case C_COL_FB_KOZAKN                                       'FB口座名義カナ
                ' The & and + operators are mixed here, but every operand is already a String, so
                ' the result is the same plain concatenation.
                lblSetumei.Text = "【FB口座名義カナ】FB口座名義カナ名を入力します。全角" _
                                    & CType(txtFbKozaKn.MaxLength / 2, String) + "文字、半角" _
                                    & CType(txtFbKozaKn.MaxLength, String) + "文字まで指定できます。"

            Case C_COL_FB_TAKONA, C_COL_FB_TAKONA_NM               'FB別標準区分
                lblSetumei.Text = "【自社口座との関係】仕入先のFB口座と自社口座との関係をリストから選択してください。支払手数料の算出に利用されます。"

            Case C_COL_FB_TESURYO_FL, C_COL_FB_TESURYO_FL_NM                        'FB振込手数料計算区分
                lblSetumei.Text = "【FB手数料計算区分】手数料負担が「先方」の場合のみ指定できます。リストから選択してください。"

            Case C_COL_FB_TESURYO                                       'FB手数料
                lblSetumei.Text = "【FB手数料】FB手数料計算区分が「固定」の場合のみ指定できます。"

            Case C_COL_FB_FURIHOU_FL, C_COL_FB_FURIHOU_FL_NM                           'FB振込方法
                lblSetumei.Text = "【FB振込方法】FB振込方法ををリストから選択してください。"

            Case C_COL_SAISYU_S_SIME  '最終支払締切日　（作り）
                lblSetumei.Text = "【最終支払締切日】最終支払締切日です"

            Case C_COL_TOUROKU_YMD '登録日時
                lblSetumei.Text = "【登録日時】登録日時です"

            Case C_COL_UPD_YMD '更新日時
                lblSetumei.Text = "【更新日時】最終更新日時です"

            Case C_COL_TANTOUSYACD '入力担当者
                lblSetumei.Text = "【入力担当者】このデータを登録した担当者のコードです"

            Case C_COL_TOUROKU_CNT '更新回数
                lblSetumei.Text = "【更新回数】更新された回数です"

            ' Any column without a case clears the label, so no help from a previous cell stays
            ' visible.
            Case Else
                lblSetumei.Text = ""

        End Select

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     フォーカスが設定されたときのイベント処理です。
    ''' </summary>
    ''' <param name="sender"> イベントソース。</param>
    ''' <param name="e">      イベントパラメータ。</param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub txtCd_Enter(sender As Object, e As EventArgs) _
        Handles txtCd.Enter, txtNm1.Enter, txtNm2.Enter, cboKeisyoNm.Enter,
                txtRm.Enter, txtKm.Enter, txtPostNo.Enter, txtAdr1.Enter,
                txtAdr2.Enter, txtAdr3.Enter, txtAdr4.Enter,
                txtTelno.Enter, txtFaxno.Enter, txtMail.Enter,
                txtUrl.Enter, txtBikou.Enter, txtBikou2.Enter, txtBikou3.Enter,
                cboSiyoKbn.Enter,
                txtSirskKbn1.Enter, txtSirskKbn2.Enter, txtSirskKbn3.Enter,
                txtSirskKbn4.Enter, txtSirskKbn5.Enter,
                txtSirskBnrCd1.Enter, txtSirskBnrCd2.Enter, txtSirskBnrCd3.Enter,
                txtSirskBnrCd4.Enter, txtSirskBnrCd5.Enter,
                txtEigTntCd.Enter, cboSirskSyubetu.Enter, txtTikuCd.Enter,
                chkOyaFl.Enter, txtSihskCd.Enter,
                radSimeTuki.Enter, radSimeSyu.Enter, radSimeTudo.Enter,
                cboSimeYmd1.Enter, cboSimeYmd2.Enter, cboSimeYmd3.Enter,
                txtKaisyuCdTudo.Enter, txtKaisyuCd1.Enter, txtKaisyuCd2.Enter,
                txtKaisyuCd3.Enter, txtSousaiTokskCd.Enter,
                cboTaxProcFl.Enter, cboGenkakeFl.Enter, cboTaxHsuFl.Enter, cboChuPrnFl.Enter,
                cboKngHsuFl.Enter, cboTkaSyurui.Enter, txtTkaKakeRate.Enter,
                txtGotantou.Enter, cboTesuuryoFl.Enter, txtTegataSite.Enter,
                txtKozaCd.Enter, txtYayoiHjo.Enter, txtBugyoTorisk.Enter,
                txtDaijinHjo.Enter, radGaikoku_No.Enter, radGaikoku_Yes.Enter, txtTukaCd.Enter,
                chkFbFl.Enter, txtFbBankCd.Enter, txtFbBankNm.Enter, txtFbBankkn.Enter,
                txtFbSitenCd.Enter, txtFbSitenNm.Enter, txtFbSitenKn.Enter, txtFbKozaNo.Enter,
                cboFbFuriHouFl.Enter, cboFbKozaSyu.Enter, txtFbKozaKn.Enter, cboFbTakoFl.Enter,
                cboFbTesuryoFl.Enter, txtFbTesuryo.Enter
        ' bolKengen is always True, so each test below, True = (control Is sender), reduces to an
        ' identity check on the sender. The first matching branch wins.
        Dim bolKengen As Boolean = True
        ' Most branches pass the grid column that matches the control to ShowSetumei, so editing a
        ' help text there changes it for both the grid and the detail form.
        If bolKengen = (txtCd Is sender) Then
            ShowSetumei(0, C_COL_CD)
        ElseIf bolKengen = (txtNm1 Is sender) Then
            ShowSetumei(0, C_COL_NM1)

            ' On each Enter, txtNm1 is registered with ImeComp so that the IME reading of typed
            ' text goes to txtKm, converted to hiragana.
            ImeComp.SetReadingStringOutput(txtNm1, New ReadingStringOutput(txtKm, ReadingStringOutputMode.ConvertHiragana))
        ElseIf bolKengen = (txtNm2 Is sender) Then
            ShowSetumei(0, C_COL_NM2)
            ' txtNm2 is given the same IME reading target, txtKm, as txtNm1.
            ImeComp.SetReadingStringOutput(txtNm2, New ReadingStringOutput(txtKm, ReadingStringOutputMode.ConvertHiragana))
        ElseIf bolKengen = (cboKeisyoNm Is sender) Then
            ShowSetumei(0, C_COL_KEISYO_NM)
        ElseIf bolKengen = (txtRm Is sender) Then
            ShowSetumei(0, C_COL_RM)
        ElseIf bolKengen = (txtKm Is sender) Then
            ShowSetumei(0, C_COL_KM)
        ElseIf bolKengen = (txtPostNo Is sender) Then
            ShowSetumei(0, C_COL_POSTNO)
        ElseIf bolKengen = (txtAdr1 Is sender) Then
            ShowSetumei(0, C_COL_ADR1)
        ElseIf bolKengen = (txtAdr2 Is sender) Then
            ShowSetumei(0, C_COL_ADR2)
        ElseIf bolKengen = (txtTelno Is sender) Then
            ShowSetumei(0, C_COL_TELNO)
        ElseIf bolKengen = (txtFaxno Is sender) Then
            ShowSetumei(0, C_COL_FAXNO)
        ElseIf bolKengen = (txtMail Is sender) Then
            ShowSetumei(0, C_COL_MAIL)
        ElseIf bolKengen = (txtUrl Is sender) Then
            ShowSetumei(0, C_COL_URL)
        ElseIf bolKengen = (txtBikou Is sender) Then
            ShowSetumei(0, C_COL_BIKOU)
        ElseIf bolKengen = (txtBikou2 Is sender) Then
            ShowSetumei(0, C_COL_BIKOU2)
        ElseIf bolKengen = (txtBikou3 Is sender) Then
            ShowSetumei(0, C_COL_BIKOU3)
        ElseIf bolKengen = (cboSiyoKbn Is sender) Then
            ShowSetumei(0, C_COL_SIYOU_KBN_SIRE)
        ElseIf bolKengen = (txtSirskKbn1 Is sender) OrElse bolKengen = (txtSirskKbn2 Is sender) _
            OrElse bolKengen = (txtSirskKbn3 Is sender) OrElse bolKengen = (txtSirskKbn4 Is sender) _
            OrElse bolKengen = (txtSirskKbn5 Is sender) Then
            ' Any of the five classification boxes maps to C_COL_SIRSK_KBN1, whose case in
            ' ShowSetumei covers all five columns.
            ShowSetumei(0, C_COL_SIRSK_KBN1)
        ElseIf bolKengen = (cboJigyou Is sender) Then
            ShowSetumei(0, C_COL_JIGYOUNM)
        ElseIf bolKengen = (txtSirskBnrCd1 Is sender) Then
            ShowSetumei(0, C_COL_SIRSK_BNR_CD1)
        ElseIf bolKengen = (txtSirskBnrCd2 Is sender) Then
            ShowSetumei(0, C_COL_SIRSK_BNR_CD2)
        ElseIf bolKengen = (txtSirskBnrCd3 Is sender) Then
            ShowSetumei(0, C_COL_SIRSK_BNR_CD3)

        ElseIf bolKengen = (txtSirskBnrCd4 Is sender) Then
            ShowSetumei(0, C_COL_SIRSK_BNR_CD4)

        ElseIf bolKengen = (txtSirskBnrCd5 Is sender) Then

            ShowSetumei(0, C_COL_SIRSK_BNR_CD5)

        ElseIf bolKengen = (txtEigTntCd Is sender) Then
            ShowSetumei(0, C_COL_EIG_TNT_CD)
        ElseIf bolKengen = (cboSirskSyubetu Is sender) Then
            ShowSetumei(0, C_COL_SIRSK_SYUNM)
        ElseIf bolKengen = (txtTikuCd Is sender) Then
            ShowSetumei(0, C_COL_TIKU_CD)
        ElseIf bolKengen = (chkOyaFl Is sender) Then
            ' The pay-to checkbox has no matching grid case in ShowSetumei, so its text is set
            ' directly here.
            lblSetumei.Text = "【支払先として使用】この仕入先を支払先としても使用する場合はチェックをONにしてください。別の仕入先を支払先にする場合はその仕入先コードを右に指定して下さい。"
        ElseIf bolKengen = (txtSihskCd Is sender) Then
            ShowSetumei(0, C_COL_SIHSIRE_CD)
        ElseIf bolKengen = (radSimeTuki Is sender) OrElse bolKengen = (radSimeSyu Is sender) OrElse bolKengen = (radSimeTudo Is sender) Then
            ' The radio buttons get their own text without the list instruction that ShowSetumei
            ' gives for C_COL_SIMETYPE.
            lblSetumei.Text = "【締切形式】締切形式を選択してください。支払先依存の項目です。支払先として使用する仕入先のみ設定できます。"
        ElseIf bolKengen = (cboSimeYmd1 Is sender) OrElse bolKengen = (cboSimeYmd2 Is sender) OrElse bolKengen = (cboSimeYmd3 Is sender) Then
            ' Help exists only for monthly or weekly closing. If neither radSimeTuki nor
            ' radSimeSyu is checked, the label keeps whatever text it already had.
            If radSimeTuki.Checked Then
                lblSetumei.Text = "【締日】リストから選択してください。末日は99です。締日１は必須入力です。支払先依存の項目です。支払先として使用する仕入先のみ設定できます。"
            ElseIf radSimeSyu.Checked Then
                lblSetumei.Text = "【締日】リストから選択してください。91=月曜、92=火曜、93=水曜、94=木曜、95=金曜、96=土曜、" _
                                & "97=日曜です。支払先依存の項目です。支払先として使用する仕入先のみ設定できます。"
            End If
        ElseIf bolKengen = (txtKaisyuCdTudo Is sender) Then
            ' The sender is cast to Ctl_GcCdBox to append its m_Rm as the current setting, so this
            ' branch requires that control type.
            lblSetumei.Text = "【決済方法方法】決済方法を選択してください。支払先依存の項目です。支払先として使用する仕入先のみ設定できます。" _
                              & "[現在の設定]" + CType(sender, Ctl_GcCdBox).m_Rm
        ElseIf bolKengen = (txtKaisyuCd1 Is sender) OrElse bolKengen = (txtKaisyuCd2 Is sender) OrElse bolKengen = (txtKaisyuCd3 Is sender) Then
            ' The three settlement boxes share one text, and each appends its own m_Rm through the
            ' same cast.
            lblSetumei.Text = "【決済方法】締めに対応する決済方法を選択してください。支払先依存の項目です。支払先として使用する仕入先のみ設定できます。。" _
                            + "[現在の設定]" + CType(sender, Ctl_GcCdBox).m_Rm
        ElseIf bolKengen = (cboTaxProcFl Is sender) Then
            ShowSetumei(0, C_COL_TAX_PROC_FL_NM)
        ElseIf bolKengen = (cboTaxHsuFl Is sender) Then
            ShowSetumei(0, C_COL_TAX_HSU_FL_NM)
        ElseIf bolKengen = (cboKngHsuFl Is sender) Then
            ShowSetumei(0, C_COL_KNG_HSU_FL_NM)
        ElseIf bolKengen = (cboTkaSyurui Is sender) Then
            ShowSetumei(0, C_COL_TKA_SYURUI_NM)
        ElseIf bolKengen = (txtTkaKakeRate Is sender) Then '単価掛率　（作り）
            ShowSetumei(0, C_COL_TKAGENKA_KAKERATE)
        ElseIf bolKengen = (txtGotantou Is sender) Then
            ShowSetumei(0, C_COL_GOTANTOU)
        ElseIf bolKengen = (cboTesuuryoFl Is sender) Then
            ShowSetumei(0, C_COL_TESURYOFL_SIRE_NM)
        ElseIf bolKengen = (txtTegataSite Is sender) Then
            ShowSetumei(0, C_COL_TGTSIT)
        ElseIf bolKengen = (txtKozaCd Is sender) Then
            ShowSetumei(0, C_COL_KOZA_CD)
        ElseIf bolKengen = (txtSousaiTokskCd Is sender) Then
            ShowSetumei(0, C_COL_SOUSAI_TOKSK_CD)
        ElseIf bolKengen = (txtYayoiHjo Is sender) Then
            ShowSetumei(0, C_COL_YAYOI_HOZYO)
        ElseIf bolKengen = (txtBugyoTorisk Is sender) Then
            ShowSetumei(0, C_COL_BUGYO_TRISK)
        ElseIf bolKengen = (txtDaijinHjo Is sender) Then
            ShowSetumei(0, C_COL_DAIJIN_HOJO)
        ElseIf bolKengen = (chkFbFl Is sender) Then
            ' The checkbox maps to C_COL_FB_FL_NM, which shares a case with C_COL_FB_FL.
            ShowSetumei(0, C_COL_FB_FL_NM)
        ElseIf bolKengen = (txtFbBankCd Is sender) Then
            ShowSetumei(0, C_COL_FB_BANKCD)
        ElseIf bolKengen = (txtFbBankNm Is sender) Then
            ShowSetumei(0, C_COL_FB_BANKNM)
        ElseIf bolKengen = (txtFbBankkn Is sender) Then
            ShowSetumei(0, C_COL_FB_BANKKN)
        ElseIf bolKengen = (txtFbSitenCd Is sender) Then
            ShowSetumei(0, C_COL_FB_SITENCD)
        ElseIf bolKengen = (txtFbSitenNm Is sender) Then
            ShowSetumei(0, C_COL_FB_SITENNM)
        ElseIf bolKengen = (txtFbSitenKn Is sender) Then
            ShowSetumei(0, C_COL_FB_SITENKN)
        ElseIf bolKengen = (txtFbKozaNo Is sender) Then
            ShowSetumei(0, C_COL_FB_KOZANO)
        ElseIf bolKengen = (cboFbKozaSyu Is sender) Then
            ShowSetumei(0, C_COL_FB_KOZA_SYU_NM)
        ElseIf bolKengen = (txtFbKozaKn Is sender) Then
            ShowSetumei(0, C_COL_FB_KOZAKN)
        ElseIf bolKengen = (cboFbTakoFl Is sender) Then
            ShowSetumei(0, C_COL_FB_TAKONA_NM)
        ElseIf bolKengen = (cboFbTesuryoFl Is sender) Then
            ShowSetumei(0, C_COL_FB_TESURYO_FL_NM)
        ElseIf bolKengen = (txtFbTesuryo Is sender) Then
            ShowSetumei(0, C_COL_FB_TESURYO)
        ElseIf bolKengen = (cboFbFuriHouFl Is sender) Then
            ShowSetumei(0, C_COL_FB_FURIHOU_FL_NM)
        Else
            ' Handled controls without a branch, such as txtAdr3, txtAdr4, cboGenkakeFl,
            ' cboChuPrnFl, radGaikoku_No, radGaikoku_Yes and txtTukaCd, end up here and clear the
            ' label.
            lblSetumei.Text = ""                                    '-2020/10/15-
        End If
    End Sub

End Class

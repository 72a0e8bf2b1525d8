' Saves customer master edits to the database and resets the single-customer entry panel.
' KousinToksk turns the pending changes into a list of records tagged Add, Upd or Del, taking them
' either from the edited rows of the grid sheet or from the detail panel's controls, chosen by
' m_curTaisyo. It hands that list to TokskWriteList, which applies each record in list order
' inside one transaction and rolls back on the first failure. KobetuInitContorl puts the detail
' panel back into new-entry mode with default values; the "新規" mode label it sets is what later
' makes KousinToksk insert instead of update.
Imports VBReport8.Document
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports GrapeCity.Win.Editors

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

#Region "メソッド"
    ''' <summary>
    ''' Returns 0 when every pending change was written and -255 otherwise. Any error text is shown
    ''' in a message box before returning, so callers only need to test the return value.
    ''' </summary>
    Private Function KousinToksk() As Integer

        ' Filled either by TokskWriteList through its ByRef argument or by the Catch block below;
        ' any non-empty value at the end makes Finally show it to the user.
        Dim wrkErrInf As String = ""        'エラー情報

        Dim wrkTaisyoRow As Integer
        Dim wrkList As New List(Of CLS_M32_Toksk.gtypToksk)
        Dim wrkM08_ToksDeta As New CLS_M32_Toksk.gtypToksk
        ' Stays -255 on every exit path and becomes 0 only after the write step succeeds.
        Dim wrkRtn As Integer = -255
        Try
            ' The grid branch may queue many rows, while the detail branch always queues exactly
            ' one record. If m_curTaisyo matches neither case, the list stays empty,
            ' TokskWriteList returns 0 without opening a transaction, and this method reports
            ' success.
            Select Case m_curTaisyo
                '一覧時は、一覧での編集内容を元に更新準備
                Case enmTaisyo.Itiran
                    With spdMaster.ActiveSheet
                        ' With the add right the last sheet row is the blank entry row, so the
                        ' loop stops one short of it; without that right there is no such row.
                        For wrkTaisyoRow = 0 To .RowCount - If(m_kengenAdd, 2, 1)
                            ' The instruction is reset for every row, so a row only carries Add,
                            ' Del or Upd if the checks below set it. Otherwise it keeps the value
                            ' Initialize gives it.
                            wrkM08_ToksDeta.Initialize()

                            ' A blank tracking cell marks a row that was added in the grid. Such a
                            ' row becomes Add only when its delete box is unchecked; a new row
                            ' that is also ticked for deletion gets no instruction.
                            If .Cells(wrkTaisyoRow, m_trkCol).Text = "" Then
                                '行追加時
                                If CBool(.Cells(wrkTaisyoRow, m_delCol).Value) = False Then
                                    wrkM08_ToksDeta.KousinSiji = MstDef.defKousin.Add   '追加
                                End If
                            Else
                                ' For an existing row the delete mark takes priority over the
                                ' change mark, so a row that is both edited and ticked for
                                ' deletion is deleted rather than updated.
                                If CBool(.Cells(wrkTaisyoRow, m_delCol).Value) = True Then
                                    wrkM08_ToksDeta.KousinSiji = MstDef.defKousin.Del   '削除
                                Else
                                    ' A change-column value of 1 marks an edited row. Existing
                                    ' rows with any other value and no delete mark are left out of
                                    ' the write.
                                    If CInt(.Cells(wrkTaisyoRow, m_chgCol).Value) = 1 Then
                                        wrkM08_ToksDeta.KousinSiji = MstDef.defKousin.Upd   '更新
                                    End If
                                End If
                            End If

                            ' Only rows given an instruction above are queued. Unchanged rows
                            ' never reach the database.
                            If wrkM08_ToksDeta.KousinSiji <> MstDef.defKousin.Skip Then

                                ' The code is read for all three instructions. A delete record
                                ' carries only this code, because TokskWriteList deletes by code
                                ' alone.
                                wrkM08_ToksDeta.CD = .Cells(wrkTaisyoRow, 2).Text   '得意先コード

                                ' The full field set is copied only for inserts and updates.
                                If wrkM08_ToksDeta.KousinSiji = MstDef.defKousin.Add Or wrkM08_ToksDeta.KousinSiji = MstDef.defKousin.Upd Then

                                    wrkM08_ToksDeta.NM1 = .Cells(wrkTaisyoRow, 3).Text             '得意先名1
                                    wrkM08_ToksDeta.NM2 = .Cells(wrkTaisyoRow, 4).Text             '得意先名2
                                    wrkM08_ToksDeta.KEISYO_NM = .Cells(wrkTaisyoRow, 5).Text       '敬称
                                    wrkM08_ToksDeta.RM = .Cells(wrkTaisyoRow, 6).Text              '得意先略称
                                    wrkM08_ToksDeta.KM = .Cells(wrkTaisyoRow, 7).Text              '得意先カナ
                                    wrkM08_ToksDeta.POST_NO = .Cells(wrkTaisyoRow, 8).Text         '郵便番号
                                    wrkM08_ToksDeta.ADR1 = .Cells(wrkTaisyoRow, 9).Text            '住所1
                                    wrkM08_ToksDeta.ADR2 = .Cells(wrkTaisyoRow, 10).Text           '住所2
                                    wrkM08_ToksDeta.TELNO = .Cells(wrkTaisyoRow, 11).Text          '電話番号
                                    wrkM08_ToksDeta.FAXNO = .Cells(wrkTaisyoRow, 12).Text          'FAX番号
                                    wrkM08_ToksDeta.MAIL = .Cells(wrkTaisyoRow, 13).Text           'e-mailアドレス
                                    wrkM08_ToksDeta.URL = .Cells(wrkTaisyoRow, 14).Text            'URL
                                    wrkM08_ToksDeta.BIKOU = .Cells(wrkTaisyoRow, 15).Text          '備考
                                    wrkM08_ToksDeta.BIKOU2 = .Cells(wrkTaisyoRow, 16).Text         '備考2
                                    wrkM08_ToksDeta.BIKOU3 = .Cells(wrkTaisyoRow, 17).Text         '備考3
                                    ' Numeric columns go through CInt or CDec. An empty cell Value
                                    ' converts to 0, while non-numeric content throws and ends up
                                    ' in the Catch block, so nothing is written.
                                    wrkM08_ToksDeta.SIYO_KBN = CInt(.Cells(wrkTaisyoRow, 110).Value)             '利用区分
                                    wrkM08_ToksDeta.TOKSK_KBN1 = .Cells(wrkTaisyoRow, 86).Text     '得意先区分1
                                    wrkM08_ToksDeta.TOKSK_KBN2 = .Cells(wrkTaisyoRow, 87).Text     '得意先区分2
                                    wrkM08_ToksDeta.TOKSK_KBN3 = .Cells(wrkTaisyoRow, 88).Text     '得意先区分3
                                    wrkM08_ToksDeta.TOKSK_KBN4 = .Cells(wrkTaisyoRow, 89).Text     '得意先区分4
                                    wrkM08_ToksDeta.TOKSK_KBN5 = .Cells(wrkTaisyoRow, 90).Text     '得意先区分5
                                    wrkM08_ToksDeta.JIGYOU_CD = .Cells(wrkTaisyoRow, 20).Text       '事業所
                                    wrkM08_ToksDeta.TOKSK_BNR_CD1 = .Cells(wrkTaisyoRow, 91).Text  '得意先分類コード1
                                    wrkM08_ToksDeta.TOKSK_BNR_CD2 = .Cells(wrkTaisyoRow, 93).Text  '得意先分類コード2
                                    wrkM08_ToksDeta.TOKSK_BNR_CD3 = .Cells(wrkTaisyoRow, 95).Text  '得意先分類コード3
                                    wrkM08_ToksDeta.TOKSK_BNR_CD4 = .Cells(wrkTaisyoRow, 97).Text  '得意先分類コード4
                                    wrkM08_ToksDeta.TOKSK_BNR_CD5 = .Cells(wrkTaisyoRow, 99).Text  '得意先分類コード5
                                    wrkM08_ToksDeta.EIG_TNT_CD = .Cells(wrkTaisyoRow, 18).Text      '営業担当者コード
                                    wrkM08_ToksDeta.TOKSK_SYUBETU = CInt(.Cells(wrkTaisyoRow, 51).Value)         '得意先種別
                                    wrkM08_ToksDeta.TIKU_CD = .Cells(wrkTaisyoRow, 101).Text       '地区コード
                                    wrkM08_ToksDeta.OYA_FL = CInt(.Cells(wrkTaisyoRow, 22).Value)                '親フラグ
                                    wrkM08_ToksDeta.SEQSK_CD = .Cells(wrkTaisyoRow, 24).Text       '請求先コード
                                    wrkM08_ToksDeta.NYUKIN_GRP_KBN = .Cells(wrkTaisyoRow, 25).Text '入金グループ区分
                                    wrkM08_ToksDeta.SIME_TYPE = CInt(.Cells(wrkTaisyoRow, 26).Value)             '締めタイプ
                                    wrkM08_ToksDeta.KAISYU_CD_TUDO = .Cells(wrkTaisyoRow, 28).Text '回収コード(締め日毎)
                                    wrkM08_ToksDeta.SIME_YMD1 = CInt(.Cells(wrkTaisyoRow, 30).Value)             '請求締め日1
                                    wrkM08_ToksDeta.KAISYU_CD1 = .Cells(wrkTaisyoRow, 31).Text     '回収コード1
                                    wrkM08_ToksDeta.SIME_YMD2 = CInt(.Cells(wrkTaisyoRow, 33).Value)             '請求締め日2
                                    wrkM08_ToksDeta.KAISYU_CD2 = .Cells(wrkTaisyoRow, 34).Text     '回収コード2
                                    wrkM08_ToksDeta.SIME_YMD3 = CInt(.Cells(wrkTaisyoRow, 36).Value)             '請求締め日3
                                    wrkM08_ToksDeta.KAISYU_CD3 = .Cells(wrkTaisyoRow, 37).Text     '回収コード3
                                    wrkM08_ToksDeta.CHUKET_MD = .Cells(wrkTaisyoRow, 39).Text      '中間決算
                                    wrkM08_ToksDeta.CHUKET_KAISYU_CD = .Cells(wrkTaisyoRow, 40).Text '中間決算回収コード
                                    wrkM08_ToksDeta.HONKET_MD = .Cells(wrkTaisyoRow, 42).Text      '本決算
                                    wrkM08_ToksDeta.HONKET_KAISYU_CD = .Cells(wrkTaisyoRow, 43).Text '本決算回収コード
                                    ' The slash separators shown in the grid are removed, so the
                                    ' stored text contains only the characters between them.
                                    wrkM08_ToksDeta.YSN_T_DAY = Replace(.Cells(wrkTaisyoRow, 45).Text, "/", "")     '予算初回発生日
                                    wrkM08_ToksDeta.YSN_T_GAK = CDec(.Cells(wrkTaisyoRow, 46).Value)   '予算初回発生額
                                    wrkM08_ToksDeta.YSN_R_DAY = Replace(.Cells(wrkTaisyoRow, 47).Text, "/", "")    '予算継続発生日
                                    wrkM08_ToksDeta.YSN_R_GAK = CDec(.Cells(wrkTaisyoRow, 48).Value)   '予算継続発生額
                                    wrkM08_ToksDeta.TAX_PROC_FL = CInt(.Cells(wrkTaisyoRow, 72).Value)           '税計算区分
                                    wrkM08_ToksDeta.TAX_HSU_FL = CInt(.Cells(wrkTaisyoRow, 74).Value)            '税端数処理区分
                                    wrkM08_ToksDeta.KNG_HSU_FL = CInt(.Cells(wrkTaisyoRow, 76).Value)            '金額端数処理区分
                                    wrkM08_ToksDeta.TKA_SYURUI = CInt(.Cells(wrkTaisyoRow, 78).Value)            '単価種類
                                    wrkM08_ToksDeta.TKA_KAKE_RATE = CInt(.Cells(wrkTaisyoRow, 80).Value)         '単価掛率
                                    wrkM08_ToksDeta.GOTANTOU = .Cells(wrkTaisyoRow, 81).Text       '御担当
                                    wrkM08_ToksDeta.NHN_PRN_FL = CInt(.Cells(wrkTaisyoRow, 82).Value)            '納品書印刷区分
                                    wrkM08_ToksDeta.SOKUDEN_FL = CInt(.Cells(wrkTaisyoRow, 84).Value)            '速達区分
                                    wrkM08_ToksDeta.SEK_PRN_FL = CInt(.Cells(wrkTaisyoRow, 49).Value)            '請求書印刷区分
                                    wrkM08_ToksDeta.UNSOU_CD = .Cells(wrkTaisyoRow, 103).Text      '運送会社コード
                                    wrkM08_ToksDeta.SOUFU_CD = .Cells(wrkTaisyoRow, 105).Text      '送付先コード
                                    wrkM08_ToksDeta.TESUURYO_FL = CInt(.Cells(wrkTaisyoRow, 53).Value)           '手数料区分
                                    wrkM08_ToksDeta.TEGATA_SITE = CInt(.Cells(wrkTaisyoRow, 55).Value)           '手形サイト
                                    wrkM08_ToksDeta.KOZA_CD = .Cells(wrkTaisyoRow, 56).Text        '前引用口座コード
                                    wrkM08_ToksDeta.SOUSAI_SIRSK_CD = .Cells(wrkTaisyoRow, 58).Text '前引 相殺仕入先コード
                                    wrkM08_ToksDeta.IRAININ_NM = .Cells(wrkTaisyoRow, 60).Text      '振込依頼主名
                                    ' The checkbox cell's Boolean becomes 1 when ticked and 0
                                    ' otherwise, the same encoding the detail branch uses for the
                                    ' check box.
                                    wrkM08_ToksDeta.JIDO_HIKI_YOUHI = If(CBool(.Cells(wrkTaisyoRow, 61).Value), 1, 0)   '自動引去要否
                                    wrkM08_ToksDeta.JIDO_HIKI_KOZA_FL = CInt(.Cells(wrkTaisyoRow, 62).Value)     '自動引去指定口座FL
                                    wrkM08_ToksDeta.JIDO_BANK_CD = .Cells(wrkTaisyoRow, 64).Text   '自動引去銀行コード
                                    wrkM08_ToksDeta.JIDO_BANK_NM = .Cells(wrkTaisyoRow, 65).Text   '自動引去銀行名
                                    wrkM08_ToksDeta.JIDO_SITEN_CD = .Cells(wrkTaisyoRow, 66).Text   '自動引去支店コード
                                    wrkM08_ToksDeta.JIDO_SITEN_NM = .Cells(wrkTaisyoRow, 67).Text   '自動引去支店名
                                    wrkM08_ToksDeta.JIDO_KOZA_SYU = CInt(.Cells(wrkTaisyoRow, 68).Value)         '自動引去口座種類
                                    wrkM08_ToksDeta.JIDO_KOZA_NO = .Cells(wrkTaisyoRow, 70).Text   '自動引去口座番号
                                    wrkM08_ToksDeta.JIDO_MEIGI = .Cells(wrkTaisyoRow, 71).Text     '自動引去名義人
                                    wrkM08_ToksDeta.YAYOI_HJO = .Cells(wrkTaisyoRow, 107).Text     '弥生：補助科目ID
                                    wrkM08_ToksDeta.BUGYO_TORISK = .Cells(wrkTaisyoRow, 108).Text  '部門：取引先コード
                                    wrkM08_ToksDeta.DAIJIN_HJO = .Cells(wrkTaisyoRow, 109).Text    '台帳：補助科目ID
                                    ' Grid rows and the detail record are both stamped with the
                                    ' same global input-user code, not a value taken from the row.
                                    wrkM08_ToksDeta.INPMAN = FK01.gstrInpMan              '更新者CD
                                    wrkM08_ToksDeta.CNTER = CInt(.Cells(wrkTaisyoRow, 118).Value) 'カウンター

                                End If
                                ' Records are queued in sheet row order, and TokskWriteList
                                ' applies them in that order.
                                wrkList.Add(wrkM08_ToksDeta)
                            End If
                        Next wrkTaisyoRow
                    End With
                Case enmTaisyo.Detail
                    '個別時は、個別画面の入力内容で更新準備
                    wrkM08_ToksDeta.Initialize()

                    ' This compares against the literal label text that KobetuInitContorl sets.
                    ' Any other label text, including a blank one, is treated as an update of an
                    ' existing customer.
                    If lblMode.Text = "新規" Then
                        wrkM08_ToksDeta.KousinSiji = MstDef.defKousin.Add
                    Else
                        wrkM08_ToksDeta.KousinSiji = MstDef.defKousin.Upd       '更新対象
                    End If

                    wrkM08_ToksDeta.CD = txtCd.Text                             '得意先コード
                    ' Name and address fields are trimmed before saving, unlike the code fields
                    ' below, which are copied exactly as typed.
                    wrkM08_ToksDeta.NM1 = Trim(txtNm1.Text)                     '得意先名1
                    wrkM08_ToksDeta.NM2 = Trim(txtNm2.Text)                     '得意先名2
                    wrkM08_ToksDeta.KEISYO_NM = Trim(cboKeisyoNm.Text)          '敬称
                    wrkM08_ToksDeta.RM = Trim(txtRm.Text)                       '得意先略称
                    wrkM08_ToksDeta.KM = Trim(_kanaNameText.Text)               '得意先カナ
                    wrkM08_ToksDeta.POST_NO = Trim(txtPostNo.Text)              '郵便番号
                    wrkM08_ToksDeta.ADR1 = Trim(txtAdr1.Text)                   '住所1
                    wrkM08_ToksDeta.ADR2 = Trim(txtAdr2.Text)                   '住所2
                    wrkM08_ToksDeta.TELNO = Trim(txtTelno.Text)                 '電話番号
                    wrkM08_ToksDeta.FAXNO = Trim(_faxText.Text)                 'FAX番号
                    wrkM08_ToksDeta.MAIL = Trim(txtMail.Text)                   'e-mailアドレス
                    wrkM08_ToksDeta.URL = Trim(txtUrl.Text)                     'URL
                    wrkM08_ToksDeta.BIKOU = Trim(txtBikou.Text)                 '備考
                    wrkM08_ToksDeta.BIKOU2 = Trim(txtBikou2.Text)               '備考2
                    wrkM08_ToksDeta.BIKOU3 = Trim(txtBikou3.Text)               '備考3
                    ' These values come from the Tag of the selected combo item, not its display
                    ' text. If no item is selected, SelectedItem is Nothing, the access throws,
                    ' and the Catch block reports it.
                    wrkM08_ToksDeta.SIYO_KBN = CInt(_usageTypeCombo.SelectedItem.Tag) '利用区分
                    wrkM08_ToksDeta.TOKSK_KBN1 = Trim(txtTokskKbn1.Text)        '得意先区分1
                    wrkM08_ToksDeta.TOKSK_KBN2 = Trim(txtTokskKbn2.Text)        '得意先区分2
                    wrkM08_ToksDeta.TOKSK_KBN3 = Trim(txtTokskKbn3.Text)        '得意先区分3
                    wrkM08_ToksDeta.TOKSK_KBN4 = Trim(txtTokskKbn4.Text)        '得意先区分4
                    wrkM08_ToksDeta.TOKSK_KBN5 = Trim(txtTokskKbn5.Text)        '得意先区分5
                    wrkM08_ToksDeta.JIGYOU_CD = CStr(_businessCombo.SelectedItem.Tag)                       '事業所
                    wrkM08_ToksDeta.TOKSK_BNR_CD1 = txtTokskBnrCd1.Text         '得意先分類コード1
                    wrkM08_ToksDeta.TOKSK_BNR_CD2 = txtTokskBnrCd2.Text         '得意先分類コード2
                    wrkM08_ToksDeta.TOKSK_BNR_CD3 = txtTokskBnrCd3.Text         '得意先分類コード3
                    wrkM08_ToksDeta.TOKSK_BNR_CD4 = txtTokskBnrCd4.Text         '得意先分類コード4
                    wrkM08_ToksDeta.TOKSK_BNR_CD5 = txtTokskBnrCd5.Text         '得意先分類コード5
                    wrkM08_ToksDeta.EIG_TNT_CD = txtEigTntCd.Text               '営業担当者コード
                    wrkM08_ToksDeta.TOKSK_SYUBETU = CInt(cboTokskSyubetu.SelectedItem.Tag)    '得意先種別
                    wrkM08_ToksDeta.TIKU_CD = txtTikuCd.Text                    '地区コード
                    ' The check box maps onto the two parent/child flag values instead of a 1/0
                    ' Boolean.
                    If ParentCheck.Checked = True Then                          '親フラグ
                        wrkM08_ToksDeta.OYA_FL = FKDef.genmOyaFl.Oya
                    Else
                        wrkM08_ToksDeta.OYA_FL = FKDef.genmOyaFl.Ko
                    End If
                    wrkM08_ToksDeta.SEQSK_CD = BillingCustomerCodeBox.Text      '請求先コード
                    wrkM08_ToksDeta.NYUKIN_GRP_KBN = cboNyukinGrpKbn.Text.Trim  '入金グループ区分
                    ' Month and week are tested in turn. If neither radio button is checked, the
                    ' third closing type is used.
                    If radSimeTuki.Checked = True Then                          '締めタイプ
                        wrkM08_ToksDeta.SIME_TYPE = FKDef.genmSimeType.Tuki
                    ElseIf radSimeSyu.Checked = True Then
                        wrkM08_ToksDeta.SIME_TYPE = FKDef.genmSimeType.Syu
                    Else
                        wrkM08_ToksDeta.SIME_TYPE = FKDef.genmSimeType.Tudo
                    End If
                    wrkM08_ToksDeta.KAISYU_CD_TUDO = PerInvoiceCollectionCodeBox.Text       '回収コード(締め日毎)
                    ' CInt on the combo text throws when the text is empty or not numeric. That
                    ' abandons the whole save through the Catch block.
                    wrkM08_ToksDeta.SIME_YMD1 = CInt(cboSimeYmd1.Text)          '請求締め日1
                    wrkM08_ToksDeta.KAISYU_CD1 = txtKaisyuCd1.Text              '回収コード1
                    wrkM08_ToksDeta.SIME_YMD2 = CInt(cboSimeYmd2.Text)          '請求締め日2
                    wrkM08_ToksDeta.KAISYU_CD2 = txtKaisyuCd2.Text              '回収コード2
                    wrkM08_ToksDeta.SIME_YMD3 = CInt(cboSimeYmd3.Text)          '請求締め日3
                    wrkM08_ToksDeta.KAISYU_CD3 = txtKaisyuCd3.Text              '回収コード3
                    ' Month and day texts are joined with no separator, so a month of "03" and a
                    ' day of "31" are stored as "0331".
                    wrkM08_ToksDeta.CHUKET_MD = cboChuketM.Text & cboChuketD.Text  '中間決算
                    wrkM08_ToksDeta.CHUKET_KAISYU_CD = txtChuketKaisyuCd.Text   '中間決算回収コード
                    wrkM08_ToksDeta.HONKET_MD = cboHonketM.Text & cboHonketD.Text  '本決算
                    wrkM08_ToksDeta.HONKET_KAISYU_CD = txtHonketKaisyuCd.Text   '本決算回収コード
                    wrkM08_ToksDeta.YSN_T_DAY = Trim(txtYsn_t_day.Text)         '予算初回発生日
                    wrkM08_ToksDeta.YSN_T_GAK = txtYsn_t_gak.Value.Value        '予算初回発生額
                    wrkM08_ToksDeta.YSN_R_DAY = Trim(txtYsn_r_day.Text)         '予算継続発生日
                    wrkM08_ToksDeta.YSN_R_GAK = txtYsn_r_gak.Value.Value        '予算継続発生額
                    wrkM08_ToksDeta.TAX_PROC_FL = CInt(cboTaxProcFl.SelectedItem.Tag)             '税計算区分
                    wrkM08_ToksDeta.TAX_HSU_FL = CInt(_taxRoundingCombo.SelectedItem.Tag)         '税端数処理区分
                    wrkM08_ToksDeta.KNG_HSU_FL = CInt(_amountRoundingCombo.SelectedItem.Tag)      '金額端数処理区分
                    wrkM08_ToksDeta.TKA_SYURUI = CInt(cboTkaSyurui.SelectedItem.Tag)              '単価種類
                    wrkM08_ToksDeta.TKA_KAKE_RATE = CInt(txtTkaKakeRate.Value.Value)  '単価掛率
                    wrkM08_ToksDeta.GOTANTOU = Trim(txtGotantou.Text)           '御担当
                    wrkM08_ToksDeta.NHN_PRN_FL = CInt(_invoicePrintCombo.SelectedItem.Tag)        '納品書印刷区分
                    wrkM08_ToksDeta.SOKUDEN_FL = CInt(cboSokudenFl.SelectedItem.Tag)              '速達区分
                    wrkM08_ToksDeta.SEK_PRN_FL = CInt(_sealPrintCombo.SelectedItem.Tag)   '請求書印刷区分
                    wrkM08_ToksDeta.UNSOU_CD = txtUnsouCd.Text                  '運送会社コード
                    wrkM08_ToksDeta.SOUFU_CD = txtSoufuCd.Text                  '送付先コード
                    wrkM08_ToksDeta.TESUURYO_FL = CInt(cboTesuuryoFl.SelectedItem.Tag)             '手数料区分
                    wrkM08_ToksDeta.TEGATA_SITE = CInt(txtTegataSite.Value.Value)     '手形サイト
                    wrkM08_ToksDeta.KOZA_CD = BankAccountCodeBox.Text           '口座コード
                    wrkM08_ToksDeta.SOUSAI_SIRSK_CD = txtSousaiSirskCd.Text     '相殺仕入先コード
                    wrkM08_ToksDeta.IRAININ_NM = txtIraininNm.Text.Trim         '振込依頼主名
                    wrkM08_ToksDeta.JIDO_HIKI_YOUHI = If(AutoDebitRequiredCheck.Checked, 1, 0)                       '自動引去要否
                    ' The fixed-account radio button stores 0. Any other choice stores 1.
                    wrkM08_ToksDeta.JIDO_HIKI_KOZA_FL = If(radJidoHikiKozaFl_KozaCd.Checked, 0, 1)       '自動引去指定口座FL
                    wrkM08_ToksDeta.JIDO_BANK_CD = txtJidoBankCd.Text           '自動引去銀行コード
                    wrkM08_ToksDeta.JIDO_BANK_NM = txtJidoBankNm.Text           '自動引去銀行名
                    wrkM08_ToksDeta.JIDO_SITEN_CD = txtJidoSitenCd.Text         '自動引去支店コード
                    wrkM08_ToksDeta.JIDO_SITEN_NM = txtJidoSitenNm.Text         '自動引去支店名
                    ' If the ordinary-account radio button is not checked, the other account type
                    ' is stored.
                    wrkM08_ToksDeta.JIDO_KOZA_SYU = If(radJidoKozaSyu_Futu.Checked, FKDef.genmKozaSyu.Futu, FKDef.genmKozaSyu.Toza)         '自動引去口座種類
                    wrkM08_ToksDeta.JIDO_KOZA_NO = txtJidoKozaNo.Text           '自動引去口座番号
                    wrkM08_ToksDeta.JIDO_MEIGI = txtJidoMeigi.Text              '自動引去名義人
                    wrkM08_ToksDeta.YAYOI_HJO = YayoiSubsidiaryText.Text        '弥生：補助科目ID
                    wrkM08_ToksDeta.BUGYO_TORISK = txtBugyoTorisk.Text          '部門：取引先コード
                    ' The ID is right-aligned to width 4 with leading spaces, so "12" becomes "
                    ' 12". Text of four or more characters is left unchanged.
                    wrkM08_ToksDeta.DAIJIN_HJO = TreasurySubsidiaryText.Text.PadLeft(4)   '台帳：補助科目ID
                    wrkM08_ToksDeta.INPMAN = FK01.gstrInpMan          'INPMAN
                    ' The counter label is shown as a number followed by "回". Removing that suffix
                    ' lets "3回" become 3, and the "0回" set by KobetuInitContorl becomes 0.
                    wrkM08_ToksDeta.CNTER = CInt(Replace(lblCnter.Text, "回", ""))    'カウンター

                    wrkList.Add(wrkM08_ToksDeta)
            End Select

            ' On failure TokskWriteList has already filled wrkErrInf, so leaving the Try here lets
            ' Finally show its message while wrkRtn is still -255.
            If TokskWriteList(wrkList, wrkErrInf) < 0 Then
                Exit Try
            End If

            wrkRtn = 0

        Catch exp As Exception
            ' Frame 0 of a fresh stack trace is this method itself, so the message names this
            ' method and its class, not the place where the exception was raised.
            Dim stack = New StackTrace()                                    ' 現在のコード行を示す StackTrace オブジェクトを生成
            Dim frame = stack.GetFrame(0)                                   ' コード行を示す StackFrame を取得
            wrkErrInf = exp.Message & vbCrLf & vbCrLf _
                & frame.GetMethod().ReflectedType.ToString() & vbCrLf _
                & frame.GetMethod().Name
        Finally
            ' The same box reports both write failures and exceptions raised while collecting the
            ' data.
            If wrkErrInf <> "" Then
                MessageBox.Show(wrkErrInf, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return wrkRtn

    End Function


    ''' <summary>
    ''' 得意先登録
    ''' </summary>
    ''' <param name="PI_WriteData">登録データ</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>
    '''      0   ：  登録成功
    '''      0以外：  エラー
    ''' </returns>
    ''' <remarks>トランザクション</remarks>
    Private Function TokskWriteList(ByRef PI_WriteData As List(Of CLS_M32_Toksk.gtypToksk), ByRef PO_ErrMsg As String) As Integer

        ' Stays -255 unless the loop finishes and Commit returns normally. Every Exit Try below
        ' therefore counts as failure, and Finally rolls back.
        Dim RET_VALUE As Integer = -255 '関数戻り値
        ' Set only after BeginTrans succeeds, so Finally never rolls back a transaction that was
        ' not opened.
        Dim wrkTransFlg As Boolean      'BeginTransした場合True
        Dim wrkDeta As Integer
        Dim wrkRtn As Integer
        Dim wrkM09_CHG_CNT As CLS_M32_Toksk.gtypToksk


        Try
            PO_ErrMsg = ""

            ' A missing or empty list counts as success and opens no transaction at all.
            If PI_WriteData Is Nothing Then
                RET_VALUE = 0
                Exit Try
            End If

            If PI_WriteData.Count = 0 Then
                RET_VALUE = 0
                Exit Try
            End If

            'トランザクション開始
            If MDL_M32_Main.m_clsToksk.m_Com01.BeginTrans() <> 0 Then
                PO_ErrMsg = "トランザクションの開始に失敗しました。"
                Exit Try
            End If

            '開始が成功した場合、フラグを立てる
            wrkTransFlg = True

            ' Records are applied one by one in list order. The first failing call stops the loop
            ' and discards all earlier writes in this batch through the rollback.
            For wrkDeta = 0 To PI_WriteData.Count - 1
                wrkM09_CHG_CNT = PI_WriteData.Item(wrkDeta)

                ' Records with any instruction other than these three are passed over without
                ' error.
                Select Case wrkM09_CHG_CNT.KousinSiji
                    Case MstDef.defKousin.Del
                        ' Each call passes False as its second argument and may fill PO_ErrMsg.
                        ' That text is what the caller later shows when the call returns nonzero.
                        wrkRtn = MDL_M32_Main.m_clsToksk.FncDelete(wrkM09_CHG_CNT.CD, False, PO_ErrMsg)
                        '異常時には、処理を抜ける
                        If wrkRtn <> 0 Then
                            Exit Try
                        End If
                    Case MstDef.defKousin.Add
                        wrkRtn = MDL_M32_Main.m_clsToksk.FncInsert(wrkM09_CHG_CNT, False, PO_ErrMsg)
                        '異常時には、処理を抜ける
                        If wrkRtn <> 0 Then
                            Exit Try
                        End If
                    Case MstDef.defKousin.Upd
                        wrkRtn = MDL_M32_Main.m_clsToksk.FncUpdate(wrkM09_CHG_CNT, False, PO_ErrMsg)
                        '異常時には、処理を抜ける
                        If wrkRtn <> 0 Then
                            Exit Try
                        End If
                End Select
            Next wrkDeta

            ' Commit is reached only when every record succeeded, so the batch is stored all
            ' together or not at all.
            MDL_M32_Main.m_clsToksk.m_Com01.Commit()
            ' Clearing the flag stops Finally from rolling back a committed transaction. If Commit
            ' itself throws, the flag stays True and RET_VALUE stays -255, so a rollback follows.
            wrkTransFlg = False
            RET_VALUE = 0

        Catch exp As Exception
            Dim stack = New StackTrace()                    ' 現在のコード行を示す StackTrace オブジェクトを生成
            Dim frame = stack.GetFrame(0)                   ' コード行を示す StackFrame を取得
            PO_ErrMsg = exp.Message & vbCrLf & vbCrLf _
           & frame.GetMethod().ReflectedType.ToString() & vbCrLf _
           & frame.GetMethod().Name

        Finally
            ' This covers every failure path, including Exit Try after a failed call and a caught
            ' exception, as long as BeginTrans had succeeded.
            If RET_VALUE <> 0 And wrkTransFlg = True Then
                '異常時、トランザクションが開始されている場合ロールバック実行
                MDL_M32_Main.m_clsToksk.m_Com01.RollBack()
                wrkTransFlg = False
            End If
        End Try

        Return RET_VALUE

    End Function

#End Region

#Region "ClickEvent"
    '**********************************************************************
    '*  [関数名]    cboItiranCombo_DropDownClosed
    '*
    '*  [機能]      一覧コンボのドロップ時に締めタイプの場合サブ画面呼び出し
    '*
    '*  [備考]      なし
    '*
    '*  [戻り値]    なし
    '*
    '**********************************************************************
    Private Sub cboItiranCombo_DropDownClosed(sender As Object, e As EventArgs) Handles cboItiranCombo.DropDownClosed

        ' The sub-screen opens only when the combo is editing column 27 of the grid and the item
        ' at index 1 was picked. Any other column or item does nothing here.
        If m_curCol = 27 AndAlso cboItiranCombo.SelectedIndex = 1 Then
            ShowSimeTypeSubGamen()
        End If

    End Sub

#End Region

#Region "画面内の初期処理"
    '**********************************************************************
    '*  [関数名]    KobetuInitContorl
    '*
    '*  [機能]      個別画面関連コントロールの初期処理
    '*
    '*  [備考]      なし
    '*
    '*  [戻り値]    なし
    '*
    '**********************************************************************
    Private Sub KobetuInitContorl()
        ' This collects exceptions and also any text FK04_SetCombo_NyukinGrp reports, so a
        ' non-empty value at the end shows a message even without an exception.
        Dim PO_ErrMsg As String = ""        'エラーメッセージ
        Try
            ' The "新規" text is the value KousinToksk tests to choose Add over Upd for the detail
            ' record.
            lblMode.Text = "新規" 'モード（初期値：新規）
            lblMode.BackColor = FK01.gcolorModeNew

            ' The mode label and the panel body are hidden by this reset. Showing them again is
            ' left to the caller.
            lblMode.Visible = False
            pnlKobetuBody.Visible = False
            InitContainer(pnlKobetuBody)
            txtCd.Text = ""
            ' In new mode the code box is editable and reachable with Tab, so a code can be
            ' entered for the new customer.
            txtCd.ReadOnly = False                               'コード
            txtCd.TabStop = True
            ' GetValListIdx turns a stored value into the combo index for that value. Here it
            ' selects the entry whose value is 1.
            _usageTypeCombo.SelectedIndex = _
                MstDef.GetValListIdx(MDL_M32_Main.m_listSiyoKbn, 1)    '利用区分（初期値：利用）
            ' The business combo is preset to the logged-in user's business only under this
            ' setting. Otherwise it keeps its current selection.
            If FK01.gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
                FK04.FK04_GetComboSelectIndex(_businessCombo, FK01.gstrInpJigyou, True, 0, 0)
            End If
            lblTokskBnrNm1.Text = ""                                          '得意先分類1
            lblTokskBnrNm2.Text = ""                                          '得意先分類2  
            lblTokskBnrNm3.Text = ""                                          '得意先分類3
            lblTokskBnrNm4.Text = ""                                          '得意先分類4
            lblTokskBnrNm5.Text = ""                                          '得意先分類5
            lblTanRm.Text = ""                                                   '営業担当者
            cboTokskSyubetu.SelectedIndex = _
                MstDef.GetValListIdx(MDL_M32_Main.m_listTokskSyubetu, 0) '得意先種別
            lblTikuRm.Text = ""                                                '地区
            ' Going through False ensures the final assignment is an actual change to True. A
            ' handler for the changed state then runs even when the box was already checked.
            ParentCheck.Checked = False                                 '一時的にFalseに
            ParentCheck.Checked = True                                          '親
            lblSeqskRm.Text = ""                                               '請求先

            '入金グループコード（初期値：Null）
            cboNyukinGrpKbn.Items.Clear()
            FK04.FK04_SetCombo_NyukinGrp(True, PO_ErrMsg, cboNyukinGrpKbn)

            ' Clearing both the text and the index leaves the deposit-group combo with no
            ' selection after it is reloaded.
            cboNyukinGrpKbn.Text = ""
            cboNyukinGrpKbn.SelectedIndex = -1
            lblSeiqSim.Text = ""
            lblSeiqKakutei.Text = ""
            radSimeTuki.Checked = True
            ' The handler is called directly because setting Checked to a value it already has
            ' raises no change event. Calling it makes the dependent controls match monthly
            ' closing every time.
            radSimeTuki_CheckedChanged(radSimeTuki, Nothing)
            ' The default tax calculation follows the global tax setting. Each known setting picks
            ' its matching combo value, and any other setting falls back to the SeiqSoto value.
            Select Case FK01.gunyZEI_KEISAN
                Case FKDef.genmZeiKeisan.DenpyoUti
                    cboTaxProcFl.SelectedIndex = _
                        MstDef.GetValListIdx(MDL_M32_Main.m_listTaxProcFl, FKDef.genmTaxProcFl.DenUti)            '税計算区分(初期値：単価明細)
                Case FKDef.genmZeiKeisan.DenpyoSoto
                    cboTaxProcFl.SelectedIndex = _
                        MstDef.GetValListIdx(MDL_M32_Main.m_listTaxProcFl, FKDef.genmTaxProcFl.DenSoto)      '税計算区分(初期値：伝票単位請求内計算)
                Case FKDef.genmZeiKeisan.DenMeisaiSoto
                    cboTaxProcFl.SelectedIndex = _
                        MstDef.GetValListIdx(MDL_M32_Main.m_listTaxProcFl, FKDef.genmTaxProcFl.DenMeisaiSoto)      '税計算区分(初期値：伝票単位明細単位)
                Case FKDef.genmZeiKeisan.Nasi
                    cboTaxProcFl.SelectedIndex = _
                        MstDef.GetValListIdx(MDL_M32_Main.m_listTaxProcFl, FKDef.genmTaxProcFl.Nasi)            '税計算区分(初期値：無し)
                Case Else
                    cboTaxProcFl.SelectedIndex = _
                        MstDef.GetValListIdx(MDL_M32_Main.m_listTaxProcFl, FKDef.genmTaxProcFl.SeiqSoto)         '税計算区分
            End Select

            _invoicePrintCombo.SelectedIndex = _
                MstDef.GetValListIdx(MDL_M32_Main.m_listNhnPrnFl, FKDef.genmNhnPrnFl.Common)           '納品書印刷区分(初期値：必要)
            _sealPrintCombo.SelectedIndex = _
                MstDef.GetValListIdx(MDL_M32_Main.m_listSekPrnFl, FKDef.genmSekPrnFl.Hituyou)           '請求書印刷区分(初期値：必要)
            ' A rate of 100 is the default value for the unit-price rate box.
            txtTkaKakeRate.Value = 100D                                         '単価掛率（初期値：100）
            lblUnsouRm.Text = ""                                                '運送会社名
            lblSoufuRm.Text = ""                                                '送付先名
            lblKozaNm.Text = ""                                                 '口座名
            lblSousaiSirskRm.Text = ""                                          '相殺仕入先名

            AutoDebitRequiredCheck.Checked = False                              '自動引去要否(初期値：OFF)
            radJidoHikiKozaFl_Toksk.Checked = True                             '自動引去指定口座FL(初期値：得意先)
            ' As with the closing type, the handler is invoked explicitly so the auto-debit
            ' account controls always reflect the customer-account choice.
            radSiyoOn_CheckedChanged(radJidoHikiKozaFl_Toksk, Nothing)
            radJidoKozaSyu_Futu.Checked = True                                  '自動引去口座種類(初期値：普通)

            ' When this option is 0, the transfer-requester fields are hidden. When it is nonzero,
            ' their visibility is left as it is rather than set here.
            If FK01.gunyFB_HIKI_NYUKIN_OPTION = 0 Then
                lblTitle_IraininNm.Visible = False      '振込依頼主表示
                txtIraininNm.Visible = False            '振込依頼主テキストボックス
                pnlFurikae.Visible = False              '振込指定パネル
            End If

            lblMntYmd.Text = ""
            lblInpman.Text = ""
            ' "0回" keeps the counter in the number-plus-"回" format that KousinToksk strips before
            ' converting it with CInt.
            lblCnter.Text = "0回"

            InitKobetuModified()

        Catch exp As Exception
            Dim stack = New StackTrace()                    ' 現在のコード行を示す StackTrace オブジェクトを生成
            Dim frame = stack.GetFrame(0)                   ' コード行を示す StackFrame を取得
            PO_ErrMsg = exp.Message & vbCrLf & vbCrLf _
           & frame.GetMethod().ReflectedType.ToString() & vbCrLf _
           & frame.GetMethod().Name

        Finally
            ' An error is shown here rather than passed back, since this Sub has no return value.
            If PO_ErrMsg <> "" Then
                MessageBox.Show(PO_ErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub
#End Region

End Class

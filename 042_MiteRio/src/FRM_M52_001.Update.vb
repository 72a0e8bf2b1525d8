' Turns product edits made on this form into database writes. KousinHin builds a list of records,
' either from every row of the spdMaster grid in list mode or from the single-record input
' controls in individual mode. Each record is marked as add, update or delete, and the list is
' then passed to HinWriteList. HinWriteList applies the list through m_clsHin inside one
' transaction, committing only when every record succeeds and rolling back otherwise. Update
' records start from the loaded rows in m_hinData, so stored fields that the screen does not show
' keep their values. Error text from either method ends up in one warning box shown by KousinHin.
Partial Public Class FRM_M52_001
    Inherits MiteRio.FRM_COM01_001

    '列インデックス

#Region "商品 更新"

    ''' <summary>商品更新メイン</summary>
    ''' <returns>0:正常 -255:異常</returns>
    ''' <remarks></remarks>
    Private Function KousinHin() As Integer

        ' Filled either by HinWriteList or by the Catch block; the Finally block shows it only
        ' when it is non-empty.
        Dim strErrMsg As String = ""
        ' Collects every record to be written, in sheet row order for list mode or as a single
        ' entry for individual mode, so that all of them go to the database in one transaction.
        Dim lstHinWrite As New List(Of CLS_M52_Hin.gtypHin)
        Dim wHin As New CLS_M52_Hin.gtypHin

        ' Starts as failure, so every Exit Function path (for example, a failed HinWriteList)
        ' returns -255; only the explicit Return reports success.
        KousinHin = -255

        Try

            ' m_curTaisyo picks the source of the data: the whole grid (Itiran) or the
            ' single-record controls (Kobetu).
            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    With spdMaster.ActiveSheet
                        ' With the add right the last sheet row is the blank entry row, so the
                        ' loop stops one short of it; without that right there is no such row.
                        For intRow As Integer = 0 To .RowCount - If(m_kengenAdd, 2, 1)

                            ' Resets the shared working record for each row, so no instruction or
                            ' field value carries over from the previous row.
                            wHin.Initialize()
                            ' An empty registration column marks a row not yet in the database; an
                            ' empty delete cell converts through CBool to False, so an unticked
                            ' new row becomes an add.
                            If .Cells(intRow, m_trkCol).Text = "" Then
                                ' A new row that is ticked for deletion gets no instruction, so it
                                ' is dropped below instead of being sent to the database.
                                If CBool(.Cells(intRow, m_delCol).Value) = False Then
                                    wHin.KousinSiji = MstDef.defKousin.Add
                                End If
                            Else
                                ' For a registered row, the delete tick wins over the change flag,
                                ' so a row that was both edited and ticked is only deleted.
                                If CBool(.Cells(intRow, m_delCol).Value) = True Then
                                    wHin.KousinSiji = MstDef.defKousin.Del
                                ElseIf CInt(.Cells(intRow, m_chgCol).Value) = 1 Then
                                    wHin.KousinSiji = MstDef.defKousin.Upd
                                End If
                            End If

                            ' Rows with no instruction set above keep the Skip value that
                            ' Initialize left and are never written. These are unchanged
                            ' registered rows and new rows ticked for deletion.
                            If wHin.KousinSiji = MstDef.defKousin.Skip Then Continue For
                            ' Delete records carry only this code from column 3. For updates, the
                            ' record is next replaced by m_hinData at the same row index, so the
                            ' grid rows must stay aligned with m_hinData.
                            wHin.CD = .Cells(intRow, 3).Text
                            '画面にない項目は読み込んだ値のまま更新する
                            If wHin.KousinSiji = MstDef.defKousin.Upd Then wHin = m_hinData(intRow) : wHin.KousinSiji = MstDef.defKousin.Upd

                            ' Add and update records both take every editable value from the grid.
                            ' Grid columns are read by fixed index, so moving a sheet column means
                            ' changing the index here.
                            If wHin.KousinSiji = MstDef.defKousin.Add Or wHin.KousinSiji = MstDef.defKousin.Upd Then
                                wHin.NM1 = .Cells(intRow, 4).Text
                                wHin.NM2 = .Cells(intRow, 5).Text
                                wHin.KM = .Cells(intRow, 6).Text
                                wHin.RM = .Cells(intRow, 7).Text
                                wHin.TANI_NM = .Cells(intRow, 8).Text
                                ' The usage category is read from column 97, apart from the other
                                ' columns near it. A blank cell converts through CInt to 0.
                                wHin.SIYO_KBN = CInt(.Cells(intRow, 97).Value)
                                wHin.JIGYOU_CD = .Cells(intRow, 9).Text
                                wHin.ZAIKO_YOUHI = CInt(.Cells(intRow, 11).Value)
                                wHin.SOUKO_CD = .Cells(intRow, 13).Text
                                wHin.LOT_FL = CInt(.Cells(intRow, 15).Value)
                                wHin.JUR_HISSU_FL = CInt(.Cells(intRow, 17).Value)
                                wHin.HIN_BNR_CD1 = .Cells(intRow, 19).Text
                                wHin.HIN_BNR_CD2 = .Cells(intRow, 21).Text
                                wHin.HIN_BNR_CD3 = .Cells(intRow, 23).Text
                                wHin.HIN_BNR_CD4 = .Cells(intRow, 25).Text
                                wHin.HIN_BNR_CD5 = .Cells(intRow, 27).Text
                                wHin.HIN_BNR_CD6 = .Cells(intRow, 29).Text
                                ' Checkbox cells are stored as 1 when ticked and 0 otherwise. An
                                ' empty cell converts through CBool to False, giving 0.
                                wHin.SYOKEIHI_FL = CInt(IIf(CBool(.Cells(intRow, 31).Value), 1, 0))
                                wHin.BUGYO_KARI_KMK = .Cells(intRow, 32).Text
                                wHin.YAYOI_KARI_KMK = .Cells(intRow, 33).Text
                                wHin.DAIJIN_KARI_KMK = .Cells(intRow, 34).Text
                                ' One checkbox column supplies all three HJO flags, matching the
                                ' single chkKariHjoFl box used in individual mode.
                                wHin.BUGYO_KARI_HJO_FL = CInt(IIf(CBool(.Cells(intRow, 35).Value), 1, 0))
                                wHin.YAYOI_KARI_HJO_FL = CInt(IIf(CBool(.Cells(intRow, 35).Value), 1, 0))
                                wHin.DAIJIN_KARI_HJO_FL = CInt(IIf(CBool(.Cells(intRow, 35).Value), 1, 0))
                                wHin.BUGYO_KARI_HJO = .Cells(intRow, 36).Text
                                wHin.YAYOI_KARI_HJO = .Cells(intRow, 37).Text
                                wHin.DAIJIN_KARI_HJO = .Cells(intRow, 38).Text

                                wHin.KAZEI_URICD = .Cells(intRow, 39).Text
                                wHin.KAZEI_SIRCD = .Cells(intRow, 41).Text
                                wHin.HIN_KBN1 = .Cells(intRow, 43).Text
                                wHin.HIN_KBN2 = .Cells(intRow, 44).Text
                                wHin.HIN_KBN3 = .Cells(intRow, 45).Text
                                wHin.HIN_KBN4 = .Cells(intRow, 46).Text
                                wHin.HIN_KBN5 = .Cells(intRow, 47).Text

                                ' Numeric cells go through CDec on the cell Value. An empty cell
                                ' yields 0 rather than an error.
                                wHin.TANI_JUR = CDec(.Cells(intRow, 62).Value)
                                wHin.JUR_TANI_NM = .Cells(intRow, 63).Text

                                wHin.HIRI_SUR = CDec(.Cells(intRow, 64).Value)
                                wHin.CASE_TANI_NM = .Cells(intRow, 65).Text

                                wHin.KNG_HSU_FL = CInt(.Cells(intRow, 48).Value)
                                wHin.KAKERITU_YOUHI = CInt(.Cells(intRow, 50).Value)
                                wHin.TANA_HOU = CInt(.Cells(intRow, 52).Value)
                                wHin.GENKA_HOU = CInt(.Cells(intRow, 54).Value)
                                wHin.TANKA_FL = CInt(.Cells(intRow, 56).Value)
                                wHin.TOKSK_CD = .Cells(intRow, 58).Text
                                wHin.SIRSK_CD = .Cells(intRow, 60).Text
                                wHin.HGEN_TNK_NUKI = CDec(.Cells(intRow, 66).Value)
                                wHin.HGEN_CASE_TNK_NUKI = CDec(.Cells(intRow, 67).Value)
                                wHin.HGEN_JUR_TNK_NUKI = CDec(.Cells(intRow, 68).Value)
                                wHin.HURI_TNK_NUKI = CDec(.Cells(intRow, 69).Value)
                                wHin.HURI_TNK_KOMI = CDec(.Cells(intRow, 70).Value)
                                wHin.HURI_CASE_TNK_NUKI = CDec(.Cells(intRow, 71).Value)
                                wHin.HURI_CASE_TNK_KOMI = CDec(.Cells(intRow, 72).Value)
                                wHin.HURI_JUR_TNK_NUKI = CDec(.Cells(intRow, 73).Value)
                                wHin.HURI_JUR_TNK_KOMI = CDec(.Cells(intRow, 74).Value)
                                wHin.URI_TNK1_NUKI = CDec(.Cells(intRow, 75).Value)
                                wHin.URI_TNK1_KOMI = CDec(.Cells(intRow, 76).Value)
                                wHin.URI_TNK2_NUKI = CDec(.Cells(intRow, 77).Value)
                                wHin.URI_TNK2_KOMI = CDec(.Cells(intRow, 78).Value)
                                wHin.URI_TNK3_NUKI = CDec(.Cells(intRow, 79).Value)
                                wHin.URI_TNK3_KOMI = CDec(.Cells(intRow, 80).Value)
                                wHin.URI_TNK4_NUKI = CDec(.Cells(intRow, 81).Value)
                                wHin.URI_TNK4_KOMI = CDec(.Cells(intRow, 82).Value)
                                wHin.URI_JUR_TNK1_NUKI = CDec(.Cells(intRow, 83).Value)
                                wHin.URI_JUR_TNK1_KOMI = CDec(.Cells(intRow, 84).Value)
                                wHin.URI_JUR_TNK2_NUKI = CDec(.Cells(intRow, 85).Value)
                                wHin.URI_JUR_TNK2_KOMI = CDec(.Cells(intRow, 86).Value)
                                wHin.URI_JUR_TNK3_NUKI = CDec(.Cells(intRow, 87).Value)
                                wHin.URI_JUR_TNK3_KOMI = CDec(.Cells(intRow, 88).Value)
                                wHin.URI_JUR_TNK4_NUKI = CDec(.Cells(intRow, 89).Value)
                                wHin.URI_JUR_TNK4_KOMI = CDec(.Cells(intRow, 90).Value)
                                wHin.HSIR_TNK_NUKI = CDec(.Cells(intRow, 91).Value)
                                wHin.HSIR_TNK_KOMI = CDec(.Cells(intRow, 92).Value)
                                wHin.ZAIKO_TNK_NUKI = CDec(.Cells(intRow, 93).Value)
                                wHin.BIKOU = .Cells(intRow, 94).Text
                                wHin.BIKOU2 = .Cells(intRow, 95).Text
                                wHin.BIKOU3 = .Cells(intRow, 96).Text
                                ' The input operator always comes from the global gstrInpMan,
                                ' never from the sheet.
                                wHin.INPMAN = gstrInpMan
                                ' The counter is taken from column 103 of the row for both added
                                ' and updated records.
                                wHin.CNTER = CInt(.Cells(intRow, 103).Value)
                            End If
                            ' Delete records are added with only the instruction and code set.
                            lstHinWrite.Add(wHin)
                        Next
                    End With
                Case enmTaisyo.Kobetu
                    ' Individual mode always produces exactly one record.
                    wHin.Initialize()
                    ' When the mode label reads 新規 the record is a new add. Otherwise it starts
                    ' from the first loaded record m_hinData(0), so fields not on the form keep
                    ' their stored values, and it is marked as an update.
                    If lblMode.Text = "新規" Then wHin.KousinSiji = MstDef.defKousin.Add Else wHin = m_hinData(0) : wHin.KousinSiji = MstDef.defKousin.Upd
                    wHin.CD = txtCd.Text
                    ' Name-like text fields are trimmed, while code fields such as txtCd are
                    ' stored exactly as typed.
                    wHin.NM1 = Trim(txtNm1.Text)
                    wHin.NM2 = Trim(txtNm2.Text)
                    wHin.KM = Trim(txtKm.Text)
                    wHin.RM = Trim(txtRm.Text)
                    wHin.TANI_NM = Trim(cboTaniNm.Text)
                    ' Combo values come from the Tag of the selected item. If no item is selected,
                    ' SelectedItem is Nothing and reading Tag throws, which the Catch block below
                    ' reports.
                    wHin.JIGYOU_CD = CStr(cboJigyou.SelectedItem.Tag)
                    wHin.ZAIKO_YOUHI = CInt(cboZaikoYouhi.SelectedItem.Tag)
                    wHin.SOUKO_CD = txtSoukoCd.Text
                    ' The lot flag and the order-required flag come from paired radio buttons. Any
                    ' state other than the named button checked stores the alternative value.
                    If radLotFl_Lot.Checked = True Then wHin.LOT_FL = FKDef.genmLotFl.Lot Else wHin.LOT_FL = FKDef.genmLotFl.Normal
                    If radJurHissuFl_Need.Checked = True Then wHin.JUR_HISSU_FL = FKDef.genmJurHissuFl.Need Else wHin.JUR_HISSU_FL = FKDef.genmJurHissuFl.NotNeed
                    wHin.HIN_BNR_CD1 = txtHinBnrCd1.Text
                    wHin.HIN_BNR_CD2 = txtHinBnrCd2.Text
                    wHin.HIN_BNR_CD3 = txtHinBnrCd3.Text
                    wHin.HIN_BNR_CD4 = txtHinBnrCd4.Text
                    wHin.HIN_BNR_CD5 = txtHinBnrCd5.Text
                    wHin.HIN_BNR_CD6 = txtHinBnrCd6.Text
                    wHin.SYOKEIHI_FL = CInt(IIf(chkSyokeihiFl.Checked, 1, 0))
                    wHin.BUGYO_KARI_KMK = txtBugyoKariKmk.Text
                    wHin.YAYOI_KARI_KMK = txtYayoiKariKmk.Text
                    wHin.DAIJIN_KARI_KMK = txtDaijinKariKmk.Text
                    ' The single checkbox sets the same 1 or 0 for all three HJO flags.
                    wHin.BUGYO_KARI_HJO_FL = CInt(IIf(chkKariHjoFl.Checked, 1, 0))
                    wHin.YAYOI_KARI_HJO_FL = CInt(IIf(chkKariHjoFl.Checked, 1, 0))
                    wHin.DAIJIN_KARI_HJO_FL = CInt(IIf(chkKariHjoFl.Checked, 1, 0))
                    wHin.BUGYO_KARI_HJO = txtBugyoKariHjo.Text
                    wHin.YAYOI_KARI_HJO = txtYayoiKariHjo.Text
                    wHin.DAIJIN_KARI_HJO = txtDaijinKariHjo.Text
                    wHin.KAZEI_URICD = CStr(cboKazeiUricd.SelectedItem.Tag)
                    wHin.KAZEI_SIRCD = CStr(cboKazeiSircd.SelectedItem.Tag)
                    wHin.HIN_KBN1 = txtHinKbn1.Text
                    wHin.HIN_KBN2 = txtHinKbn2.Text
                    wHin.HIN_KBN3 = txtHinKbn3.Text
                    wHin.HIN_KBN4 = txtHinKbn4.Text
                    wHin.HIN_KBN5 = txtHinKbn5.Text
                    wHin.TANI_JUR = txtTaniJur.Value.Value
                    wHin.JUR_TANI_NM = Trim(cboJurTaniNm.Text)
                    wHin.HIRI_SUR = txtHiriSur.Value.Value
                    wHin.CASE_TANI_NM = Trim(cboCaseTaniNm.Text)
                    wHin.KNG_HSU_FL = CInt(cboKngHsuFl.SelectedItem.Tag)
                    wHin.KAKERITU_YOUHI = CInt(cboKakerituYouhi.SelectedItem.Tag)
                    wHin.TANA_HOU = CInt(cboTanaHou.SelectedItem.Tag)
                    wHin.GENKA_HOU = CInt(cboGenkaHou.SelectedItem.Tag)
                    wHin.TANKA_FL = CInt(cboTankaFl.SelectedItem.Tag)
                    wHin.TOKSK_CD = txtTokskCd.Text
                    wHin.SIRSK_CD = txtSirskCd.Text
                    wHin.HGEN_TNK_NUKI = txtHgenTnkNuki.Value.Value
                    wHin.HGEN_CASE_TNK_NUKI = txtHgenCaseTnkNuki.Value.Value
                    wHin.HGEN_JUR_TNK_NUKI = txtJurHgenTnkNuki.Value.Value
                    wHin.HURI_TNK_NUKI = txtHuriTnkNuki.Value.Value
                    wHin.HURI_TNK_KOMI = txtHuriTnkKomi.Value.Value
                    wHin.HURI_CASE_TNK_NUKI = txtHuriCaseTnkNuki.Value.Value
                    wHin.HURI_CASE_TNK_KOMI = txtHuriCaseTnkKomi.Value.Value
                    wHin.HURI_JUR_TNK_NUKI = txtJurHuriTnkNuki.Value.Value
                    wHin.HURI_JUR_TNK_KOMI = txtJurHuriTnkKomi.Value.Value
                    wHin.URI_TNK1_NUKI = txtUriTnk1_Nuki.Value.Value
                    wHin.URI_TNK1_KOMI = txtUriTnk1_Komi.Value.Value
                    wHin.URI_TNK2_NUKI = txtUriTnk2_Nuki.Value.Value
                    wHin.URI_TNK2_KOMI = txtUriTnk2_Komi.Value.Value
                    wHin.URI_TNK3_NUKI = txtUriTnk3_Nuki.Value.Value
                    wHin.URI_TNK3_KOMI = txtUriTnk3_Komi.Value.Value
                    wHin.URI_TNK4_NUKI = txtUriTnk4_Nuki.Value.Value
                    wHin.URI_TNK4_KOMI = txtUriTnk4_Komi.Value.Value
                    wHin.URI_JUR_TNK1_NUKI = txtJurUriTnk1_Nuki.Value.Value
                    wHin.URI_JUR_TNK1_KOMI = txtJurUriTnk1_Komi.Value.Value
                    wHin.URI_JUR_TNK2_NUKI = txtJurUriTnk2_Nuki.Value.Value
                    wHin.URI_JUR_TNK2_KOMI = txtJurUriTnk2_Komi.Value.Value
                    wHin.URI_JUR_TNK3_NUKI = txtJurUriTnk3_Nuki.Value.Value
                    wHin.URI_JUR_TNK3_KOMI = txtJurUriTnk3_Komi.Value.Value
                    wHin.URI_JUR_TNK4_NUKI = txtJurUriTnk4_Nuki.Value.Value
                    wHin.URI_JUR_TNK4_KOMI = txtJurUriTnk4_Komi.Value.Value
                    wHin.HSIR_TNK_NUKI = txtHsirTnkNuki.Value.Value
                    wHin.HSIR_TNK_KOMI = txtHsirTnkKomi.Value.Value
                    wHin.ZAIKO_TNK_NUKI = txtZaikoTnkNuki.Value.Value
                    wHin.BIKOU = txtBikou.Text
                    wHin.BIKOU2 = txtBikou2.Text
                    wHin.BIKOU3 = txtBikou3.Text
                    ' The usage category is set last from the radio pair. It is not read from
                    ' m_hinData, so it always reflects the form.
                    If radSiyoOn.Checked = True Then wHin.SIYO_KBN = FKDef.genmSiyoKbn.SiyoOn Else wHin.SIYO_KBN = FKDef.genmSiyoKbn.SiyoOff
                    wHin.INPMAN = gstrInpMan
                    ' The counter label carries a 回 suffix, for example "3回", which becomes "3"
                    ' and then 3. Text that is not a number after removing the suffix makes CInt
                    ' throw into the Catch block.
                    wHin.CNTER = CInt(Replace(lblCnter.Text, "回", ""))
                    lstHinWrite.Add(wHin)
            End Select

            ' A negative result leaves the function with -255. The message HinWriteList wrote into
            ' strErrMsg is shown in Finally.
            If HinWriteList(lstHinWrite, strErrMsg) < 0 Then Exit Function

            ' Success is reported only after the whole list has been committed.
            Return MstDef.defCom.Err_Normal '書込み成功

        Catch ex As Exception

            ' Frame 0 of a new StackTrace is this method itself, so the message names KousinHin
            ' and its class, not the method where the exception was raised.
            Dim st As StackFrame = New StackTrace().GetFrame(0)

            strErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name

        Finally

            ' This runs on every exit, so both write errors and caught exceptions reach the user
            ' through this one warning box.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        End Try

    End Function
    ''' <summary>商品リスト登録処理</summary>
    ''' <param name="PI_WriteData">書込みデータ</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常完了　負：対象エラー</returns>
    ''' <remarks></remarks>
    Private Function HinWriteList(ByRef PI_WriteData As List(Of CLS_M52_Hin.gtypHin), ByRef PO_ErrMsg As String) As Integer
        ' True only while a transaction opened here is still open. Finally uses it to decide
        ' whether a rollback is needed.
        Dim blnTrans As Boolean
        ' Defaults to failure, so every early Exit Function returns -255 and Finally treats the
        ' transaction as failed.
        HinWriteList = -255

        Try

            ' Cleared first, so the caller sees a message only if this call fails.
            PO_ErrMsg = ""
            ' A missing or empty list counts as success and never opens a transaction.
            If PI_WriteData Is Nothing Then Return MstDef.defCom.Err_Normal
            If PI_WriteData.Count = 0 Then Return MstDef.defCom.Err_Normal

            '****************************
            'トランザクション開始 
            '****************************
            If m_clsHin.m_Com01.BeginTrans <> MstDef.defCom.Err_Normal Then
                ' Leaves with -255 and blnTrans still False, so Finally does not try a rollback
                ' for a transaction that was never opened.
                PO_ErrMsg = "トランザクションの開始に失敗しました。"
                Exit Function
            End If
            ' Set only after BeginTrans has succeeded.
            blnTrans = True
            Dim intRtn As Integer
            ' Records are applied in list order. The first failure stops the loop, and Finally
            ' rolls back every write made before it.
            For intCnt As Integer = 0 To PI_WriteData.Count - 1
                Dim wHin As CLS_M52_Hin.gtypHin = PI_WriteData(intCnt)
                ' Records whose instruction is none of these three are passed over without a
                ' database call.
                Select Case wHin.KousinSiji
                    Case MstDef.defKousin.Del
                        ' Deletion needs only the code. The False argument is passed the same way
                        ' for all three calls.
                        intRtn = m_clsHin.FncDelete(wHin.CD, False, PO_ErrMsg)
                        ' PO_ErrMsg already holds the message from FncDelete. Leaving here keeps
                        ' the return value at -255, which makes Finally roll back.
                        If intRtn <> MstDef.defCom.Err_Normal Then Exit Function
                    Case MstDef.defKousin.Add
                        intRtn = m_clsHin.FncInsert(wHin, False, PO_ErrMsg)
                        If intRtn <> MstDef.defCom.Err_Normal Then Exit Function
                    Case MstDef.defKousin.Upd
                        intRtn = m_clsHin.FncUpdate(wHin, False, PO_ErrMsg)
                        If intRtn <> MstDef.defCom.Err_Normal Then Exit Function
                End Select
            Next
            ' If Commit throws, blnTrans is still True and the return value is still -255, so
            ' Finally rolls back.
            m_clsHin.m_Com01.Commit()
            ' Cleared before the return, so the open-transaction flag no longer claims a
            ' transaction exists.
            blnTrans = False

            Return MstDef.defCom.Err_Normal '書込み成功

        Catch ex As Exception

            ' As in KousinHin, frame 0 names this method, not the place where the exception was
            ' raised.
            Dim st As StackFrame = New StackTrace().GetFrame(0)

            ' Any exception leaves the return value at -255, so Finally rolls back when a
            ' transaction is open.
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString & vbCrLf & st.GetMethod().Name

        Finally

            ' Finally reads the function's own return value: a transaction is rolled back only if
            ' one was opened and the method is not returning success.
            If HinWriteList <> MstDef.defCom.Err_Normal And blnTrans Then
                ' Undoes every delete, insert and update made in this call, so a failure never
                ' leaves part of the list written.
                m_clsHin.m_Com01.RollBack()
                blnTrans = False
            End If

        End Try

    End Function

#End Region

End Class

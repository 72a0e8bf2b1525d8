' Runs the customer search on a background worker, shows the results in the spread grid, and
' handles the F5, F6 and F7 actions of the customer entry form. FncShowItiran asks before throwing
' away unsaved edits, locks the form, starts the progress animation, empties the grid and starts
' bgWorkerHyoji. Its DoWork builds the conditions on m_clsToksk.m_Joken from the find controls and
' fills the shared m_tokskData. RunWorkerCompleted writes m_tokskData into the sheet, adds a blank
' row at the end and switches to list mode. Throughout, an enabled btnF5 is taken to mean there
' are unsaved changes.
Imports GrapeCity.Win.Editors
Imports GrapeCity.Win.Editors.Fields

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

#Region "BackgroundWorker 一覧表示"
    '-----------------------------------------------------------------
    '機能　：一覧モードで表示処理スタート（検索処理）
    '引数　：なし
    '戻り値：0=正常、0以外=エラー
    '備考　：別ワーカー
    '-----------------------------------------------------------------
    Private Function FncShowItiran() As Integer
        ' Stays empty unless the Catch fills it, so the Finally shows an error dialog only after
        ' an exception.
        Dim strErr As String = ""
        ' Starts at -255, so every early exit (the user keeps the edits, or an exception) returns
        ' a negative value; only a successful start of the worker returns 0.
        FncShowItiran = -255

        Try
            '保存されていないデータがあった場合、破棄していいか確認
            If (btnF5.Enabled = True) Then
                ' The default button is No (Button2), so pressing Enter keeps the edits; this
                ' differs from the F6 prompt, whose default is Yes.
                If (MessageBox.Show("入力内容は登録されていません。破棄してもよろしいですか？", _
                                    "得意先登録", _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No) Then
                    ' Puts the editor back on the cell that was active, because the user chose to
                    ' keep editing and no search is run.
                    Call ShowEditor(spdMaster.ActiveSheet.ActiveRowIndex, _
                                    spdMaster.ActiveSheet.ActiveColumnIndex)
                    Exit Function
                End If
            End If

            '一覧表示中エディタを隠す
            Call HideEditor(True)
            '説明表示行を消す
            lblSetumei.Text = ""

            '常温進捗表示開始
            Me.Enabled = False
            ' The form stays disabled with a wait cursor until bgWorkerHyoji_RunWorkerCompleted
            ' restores it in its Finally; this method never re-enables the form on the normal
            ' path.
            Me.Cursor = Cursors.WaitCursor
            Ani_ProgressRev1.StartDsp()

            '一覧をクリアする
            spdMaster.ActiveSheet.RowCount = 0
            ' The grid and the current-name label are cleared before the worker starts, so a
            ' failed search leaves an empty list instead of stale rows.
            lblCurrentName.Text = ""

            '実行
            bgWorkerHyoji.RunWorkerAsync()

            ' This 0 means only that the worker was started; the outcome of the search reaches
            ' bgWorkerHyoji_RunWorkerCompleted through e.Result.
            FncShowItiran = 0

        Catch ex As Exception
            ' Frame 0 of a new stack trace is the method now running, so the message names the
            ' failing class and method after the exception text.
            Dim currentMethod As System.Reflection.MethodBase = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod
            strErr = ex.Message & vbNewLine & vbNewLine _
                    & currentMethod.ReflectedType.ToString & vbNewLine _
                    & currentMethod.Name

            ' Undoes the lock and animation here because the worker never started, so no
            ' completion handler will run to restore them.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()
        Finally
            If (strErr <> "") Then
                MessageBox.Show(strErr, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Any exception puts the form into the InitErr mode after the user has seen the
                ' message.
                Call SubChangeMode(MyMode.InitErr)
            End If
        End Try
    End Function

    '-----------------------------------------------------------------
    '機能　：表示処理（検索処理）スレッド
    '引数　：なし
    '戻り値：なし
    '備考　：別ワーカー
    '-----------------------------------------------------------------
    Private Sub bgWorkerHyoji_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkerHyoji.DoWork
        ' Any text left here at the end is shown in a dialog by the Finally.
        Dim strErr As String = ""

        Try
            ' Set to -255 first, so a failing GetToksk or an exception reaches the completion
            ' handler as a negative result, which sends the form to InitErr.
            e.Result = -255

            '検索条件をセット
            With m_clsToksk.m_Joken
                ' Resets the shared condition object, so conditions from an earlier search do not
                ' carry over; any field not assigned below keeps the value Initialize gives it.
                Call .Initialize()
                ' The search always covers every SiyoKbn value; no control narrows it.
                .SiyoKbn = MstDef.defFindSiyoKbn.All
                ' SimeType is a bit sum: chkFindSimeTuki adds 1, chkFindSimeSyu adds 2 and
                ' chkFindSimeTudo adds 4, so checking the first and the third gives 5, and
                ' checking none leaves whatever Initialize set.
                If (chkFindSimeTuki.Checked = True) Then .SimeType += 1
                If (chkFindSimeSyu.Checked = True) Then .SimeType += 2
                If (chkFindSimeTudo.Checked = True) Then .SimeType += 4
                ' The bits do not follow the order of the boxes: chkFindTaxProcIkkatu 1, Soto
                ' 2, Uti 4, Nasi 16 (8 is the per-line tax, which has no box). For example, Soto
                ' and Nasi together give 18.
                If (chkFindTaxProcSoto.Checked = True) Then .TaxProcKbn += 2
                If (chkFindTaxProcUti.Checked = True) Then .TaxProcKbn += 4
                If (chkFindTaxProcIkkatu.Checked = True) Then .TaxProcKbn += 1
                If (chkFindTaxProcNasi.Checked = True) Then .TaxProcKbn += 16
                ' Both foreign-flag boxes checked selects All, a single box selects its own value,
                ' and with neither checked GaikokuFl keeps its initialized value.
                If (chkFindGakikokuUti.Checked = True And chkFindGakikokuSoto.Checked = True) Then
                    .GaikokuFl = CLS_M32_Toksk.enmFindGaikokuFl.All
                ElseIf (chkFindGakikokuUti.Checked = True) Then
                    .GaikokuFl = CLS_M32_Toksk.enmFindGaikokuFl.Uti
                ElseIf (chkFindGakikokuSoto.Checked = True) Then
                    .GaikokuFl = CLS_M32_Toksk.enmFindGaikokuFl.Soto
                End If
                .SeqskCd = Me.txtFindSeqskCd.Text
                .SimeYmd_Any = Me.txtFindSimebi.Text
                .Adr_Like = Me.txtFindAdr.Text.Trim
                .TokskBnrCd1 = Me.txtFindTokskBnrCd1.Text
                .TokskBnrCd2 = Me.txtFindTokskBnrCd2.Text
                .TokskBnrCd3 = Me.txtFindTokskBnrCd3.Text
                .TokskBnrCd4 = Me.txtFindTokskBnrCd4.Text
                .TokskBnrCd5 = Me.txtFindTokskBnrCd5.Text
                .TikuCd = Me.txtFindTikuCd.Text
                ' A business-unit filter is set only when the selected combo item carries a
                ' non-blank Tag; a blank Tag means no JigyouCd condition.
                If (CStr(Me.cboItiranJigyou.SelectedItem.Tag).Trim <> "") Then
                    .JigyouCd = CStr(Me.cboItiranJigyou.SelectedItem.Tag)
                End If

                ' The text is trimmed and written back through Invoke so the box itself shows the
                ' trimmed value; the checks below then read the trimmed box.
                Dim strJoken As String = Trim(Me.txtJoken.Text)
                Me.Invoke(New MethodInvoker(Sub() Me.txtJoken.Text = strJoken))
                ' A blank keyword adds no keyword condition, and the radio buttons choose the
                ' target: radSearchCd fills Cd_Like, radSearchKm fills Km_Like, and any other
                ' choice fills Nm_Like.
                If (Me.txtJoken.Text <> "") Then
                    If (Me.radSearchCd.Checked = True) Then
                        .Cd_Like = Me.txtJoken.Text
                    ElseIf (Me.radSearchKm.Checked = True) Then
                        .Km_Like = Me.txtJoken.Text
                    Else
                        .Nm_Like = Me.txtJoken.Text
                    End If
                End If
            End With

            '得意先データを取得する
            If (m_clsToksk.GetToksk(m_tokskData, strErr) < 0) Then
                ' Leaves e.Result at -255, and strErr as GetToksk left it, so the Finally reports
                ' that message and the completion handler takes the error path.
                Exit Sub
            End If

            'パラメータ設定
            e.Result = 0

        Catch ex As Exception
            ' Builds the same message layout as the other handlers: the exception text, then the
            ' class and method names from the current stack frame.
            Dim currentMethod As System.Reflection.MethodBase = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod
            strErr = ex.Message & vbNewLine & vbNewLine _
                    & currentMethod.ReflectedType.ToString & vbNewLine _
                    & currentMethod.Name
        Finally
            If (strErr <> "") Then
                MessageBox.Show(strErr, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    '-----------------------------------------------------------------
    '機能　：検索進行状況表示
    '引数　：なし
    '戻り値：なし
    '備考　：別ワーカー
    '-----------------------------------------------------------------
    Private Sub bgWorkerHyoji_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorkerHyoji.ProgressChanged
    End Sub

    '-----------------------------------------------------------------
    '機能　：表示完了
    '引数　：なし
    '戻り値：なし
    '備考　：別ワーカー
    '-----------------------------------------------------------------
    Private Sub bgWorkerHyoji_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkerHyoji.RunWorkerCompleted
        ' Holds error text from SetSpdCellLock, the combo fill or an exception; the Finally shows
        ' it when it is not empty.
        Dim strErr As String = ""
        Dim r As Integer

        Try
            ' A negative result from DoWork leads to InitErr mode and a call to
            ' FK01_FncToTopGamenEx with the form handle; the grid is not filled, but the Finally
            ' still re-enables the form.
            If (CType(e.Result, Integer) < 0) Then
                Call SubChangeMode(MyMode.InitErr)
                Call FK01.FK01_FncToTopGamenEx(Me.Handle, strErr)
                Exit Sub
            End If

            '結果を一覧に表示
            With spdMaster.ActiveSheet
                ' One grid row per record, in the same order as m_tokskData, so row r always shows
                ' m_tokskData(r).
                .RowCount = m_tokskData.Count
                ' With no records the styling, filling and locking are skipped, and the grid holds
                ' only the blank row that SpdAddRow adds below.
                If (.RowCount <> 0) Then
                    ' Column 1 gets the delete check style, columns 2 to the last get text style,
                    ' and the assignments after that override single columns, so this order must
                    ' stay: with 3 rows, Cells(0, 2, 2, ColumnCount - 1) first makes every data
                    ' column text, and then column 46 becomes integer.
                    .Cells(0, 1, .RowCount - 1, 1).StyleName = C_STYLENAME_DELCHK
                    .Cells(0, 2, .RowCount - 1, .ColumnCount - 1).StyleName = C_STYLENAME_TEXT
                    .Cells(0, 46, .RowCount - 1, 46).StyleName = C_STYLENAME_INTEGER
                    .Cells(0, 48, .RowCount - 1, 48).StyleName = C_STYLENAME_INTEGER
                    .Cells(0, 55, .RowCount - 1, 55).StyleName = C_STYLENAME_INTEGER
                    .Cells(0, 80, .RowCount - 1, 80).StyleName = C_STYLENAME_INTEGER
                    .Cells(0, 114, .RowCount - 1, 114).StyleName = C_STYLENAME_INTEGER
                    .Cells(0, 118, .RowCount - 1, 118).StyleName = C_STYLENAME_INTEGER
                    .Cells(0, 108, .RowCount - 1, 108).StyleName = C_STYLENAME_TEXT_RIGHT
                    .Cells(0, 109, .RowCount - 1, 109).StyleName = C_STYLENAME_TEXT_RIGHT
                    ' Column 61 also uses the check style; it holds the JIDO_HIKI_YOUHI value set
                    ' below.
                    .Cells(0, 61, .RowCount - 1, 61).StyleName = C_STYLENAME_DELCHK
                    ' Columns are filled per field, not in column order; most strings are trimmed,
                    ' and each coded flag goes into one column with its name from the matching
                    ' list in the next column through MstDef.GetValListNm.
                    For r = 0 To m_tokskData.Count - 1
                        .Cells(r, 2).Text = Trim(m_tokskData(r).CD)
                        .Cells(r, 3).Text = Trim(m_tokskData(r).NM1)
                        .Cells(r, 4).Text = Trim(m_tokskData(r).NM2)
                        .Cells(r, 5).Text = Trim(m_tokskData(r).KEISYO_NM)
                        .Cells(r, 6).Text = Trim(m_tokskData(r).RM)
                        .Cells(r, 7).Text = Trim(m_tokskData(r).KM)
                        .Cells(r, 8).Text = Trim(m_tokskData(r).POST_NO)
                        .Cells(r, 9).Text = Trim(m_tokskData(r).ADR1)
                        .Cells(r, 10).Text = Trim(m_tokskData(r).ADR2)
                        .Cells(r, 11).Text = Trim(m_tokskData(r).TELNO)
                        .Cells(r, 12).Text = Trim(m_tokskData(r).FAXNO)
                        .Cells(r, 13).Text = Trim(m_tokskData(r).MAIL)
                        .Cells(r, 14).Text = Trim(m_tokskData(r).URL)
                        .Cells(r, 15).Text = Trim(m_tokskData(r).BIKOU)
                        .Cells(r, 16).Text = Trim(m_tokskData(r).BIKOU2)
                        .Cells(r, 17).Text = Trim(m_tokskData(r).BIKOU3)
                        .Cells(r, 86).Text = Trim(m_tokskData(r).TOKSK_KBN1)
                        .Cells(r, 87).Text = Trim(m_tokskData(r).TOKSK_KBN2)
                        .Cells(r, 88).Text = Trim(m_tokskData(r).TOKSK_KBN3)
                        .Cells(r, 89).Text = Trim(m_tokskData(r).TOKSK_KBN4)
                        .Cells(r, 90).Text = Trim(m_tokskData(r).TOKSK_KBN5)
                        .Cells(r, 20).Text = Trim(m_tokskData(r).JIGYOU_CD)
                        .Cells(r, 21).Text = Trim(m_tokskData(r).JIGYOU_RM)
                        .Cells(r, 91).Text = Trim(m_tokskData(r).TOKSK_BNR_CD1)
                        .Cells(r, 92).Text = Trim(m_tokskData(r).TOKSK_BNR_NM1)
                        .Cells(r, 93).Text = Trim(m_tokskData(r).TOKSK_BNR_CD2)
                        .Cells(r, 94).Text = Trim(m_tokskData(r).TOKSK_BNR_NM2)
                        .Cells(r, 95).Text = Trim(m_tokskData(r).TOKSK_BNR_CD3)
                        .Cells(r, 96).Text = Trim(m_tokskData(r).TOKSK_BNR_NM3)
                        .Cells(r, 97).Text = Trim(m_tokskData(r).TOKSK_BNR_CD4)
                        .Cells(r, 98).Text = Trim(m_tokskData(r).TOKSK_BNR_NM4)
                        .Cells(r, 99).Text = Trim(m_tokskData(r).TOKSK_BNR_CD5)
                        .Cells(r, 100).Text = Trim(m_tokskData(r).TOKSK_BNR_NM5)
                        .Cells(r, 18).Text = Trim(m_tokskData(r).EIG_TNT_CD)
                        .Cells(r, 19).Text = Trim(m_tokskData(r).EIG_TNT_RM)
                        ' The code goes in as text in column 51 and is converted with CInt to look
                        ' up its name for column 52; the same pairing repeats for the other flags
                        ' below.
                        .Cells(r, 51).Text = CStr(m_tokskData(r).TOKSK_SYUBETU)
                        .Cells(r, 52).Text = MstDef.GetValListNm(m_listTokskSyubetu, CInt(m_tokskData(r).TOKSK_SYUBETU))
                        .Cells(r, 101).Text = Trim(m_tokskData(r).TIKU_CD)
                        .Cells(r, 102).Text = Trim(m_tokskData(r).TIKU_NM)
                        .Cells(r, 22).Text = CStr(m_tokskData(r).OYA_FL)
                        .Cells(r, 23).Text = MstDef.GetValListNm(m_listSeqSiyoKbn, CInt(m_tokskData(r).OYA_FL))
                        .Cells(r, 24).Text = Trim(m_tokskData(r).SEQSK_CD)
                        .Cells(r, 25).Text = Trim(m_tokskData(r).NYUKIN_GRP_KBN)
                        ' Numeric and date fields are assigned through Value instead of Text, so
                        ' the integer style of columns such as 46 and 48 applies to the number
                        ' itself.
                        .Cells(r, 26).Value = m_tokskData(r).SIME_TYPE
                        .Cells(r, 28).Text = m_tokskData(r).KAISYU_CD_TUDO.Trim
                        .Cells(r, 29).Text = m_tokskData(r).KAISYU_NM_TUDO.Trim
                        .Cells(r, 30).Value = m_tokskData(r).SIME_YMD1
                        .Cells(r, 31).Text = m_tokskData(r).KAISYU_CD1.Trim
                        .Cells(r, 32).Text = m_tokskData(r).KAISYU_NM1.Trim
                        .Cells(r, 33).Value = m_tokskData(r).SIME_YMD2
                        .Cells(r, 34).Text = m_tokskData(r).KAISYU_CD2.Trim
                        .Cells(r, 35).Text = m_tokskData(r).KAISYU_NM2.Trim
                        .Cells(r, 36).Value = m_tokskData(r).SIME_YMD3
                        .Cells(r, 37).Text = m_tokskData(r).KAISYU_CD3.Trim
                        .Cells(r, 38).Text = m_tokskData(r).KAISYU_NM3.Trim
                        .Cells(r, 39).Value = m_tokskData(r).CHUKET_MD
                        .Cells(r, 40).Text = m_tokskData(r).CHUKET_KAISYU_CD.Trim
                        .Cells(r, 41).Text = m_tokskData(r).CHUKET_KAISYU_NM.Trim
                        .Cells(r, 42).Value = m_tokskData(r).HONKET_MD
                        .Cells(r, 43).Text = m_tokskData(r).HONKET_KAISYU_CD.Trim
                        .Cells(r, 44).Text = m_tokskData(r).HONKET_KAISYU_NM.Trim
                        ' Column 27 holds a text summary built from row r by CreateSimeTypeString,
                        ' next to the raw SIME_TYPE value in column 26.
                        .Cells(r, 27).Text = CreateSimeTypeString(r)
                        ' The two YSN day strings are trimmed and then formatted with Com06_DayFmt
                        ' before display.
                        .Cells(r, 45).Text = Com06.Com06_DayFmt(Trim(m_tokskData(r).YSN_T_DAY))
                        .Cells(r, 46).Value = m_tokskData(r).YSN_T_GAK
                        .Cells(r, 47).Text = Com06.Com06_DayFmt(Trim(m_tokskData(r).YSN_R_DAY))
                        .Cells(r, 48).Value = m_tokskData(r).YSN_R_GAK
                        .Cells(r, 72).Text = CStr(m_tokskData(r).TAX_PROC_FL)
                        .Cells(r, 73).Text = MstDef.GetValListNm(m_listTaxProcFl, CInt(m_tokskData(r).TAX_PROC_FL))
                        .Cells(r, 74).Text = CStr(m_tokskData(r).TAX_HSU_FL)
                        .Cells(r, 75).Text = MstDef.GetValListNm(m_listTaxHsuFl, CInt(m_tokskData(r).TAX_HSU_FL))
                        .Cells(r, 76).Text = CStr(m_tokskData(r).KNG_HSU_FL)
                        .Cells(r, 77).Text = MstDef.GetValListNm(m_listKngHsuFl, CInt(m_tokskData(r).KNG_HSU_FL))
                        .Cells(r, 78).Text = CStr(m_tokskData(r).TKA_SYURUI)
                        .Cells(r, 79).Text = MstDef.GetValListNm(m_listTkaSyurui, CInt(m_tokskData(r).TKA_SYURUI))
                        .Cells(r, 80).Value = m_tokskData(r).TKA_KAKE_RATE
                        .Cells(r, 81).Text = Trim(m_tokskData(r).GOTANTOU)
                        .Cells(r, 82).Text = CStr(m_tokskData(r).NHN_PRN_FL)
                        .Cells(r, 83).Text = MstDef.GetValListNm(m_listNhnPrnFl, CInt(m_tokskData(r).NHN_PRN_FL))
                        .Cells(r, 84).Text = CStr(m_tokskData(r).SOKUDEN_FL)
                        .Cells(r, 85).Text = MstDef.GetValListNm(m_listSokudenFl, CInt(m_tokskData(r).SOKUDEN_FL))
                        .Cells(r, 49).Text = CStr(m_tokskData(r).SEK_PRN_FL)
                        .Cells(r, 50).Text = MstDef.GetValListNm(m_listSekPrnFl, CInt(m_tokskData(r).SEK_PRN_FL))
                        .Cells(r, 103).Text = Trim(m_tokskData(r).UNSOU_CD)
                        .Cells(r, 104).Text = Trim(m_tokskData(r).UNSOU_NM)
                        .Cells(r, 105).Text = Trim(m_tokskData(r).SOUFU_CD)
                        .Cells(r, 106).Text = Trim(m_tokskData(r).SOUFU_RM)
                        .Cells(r, 53).Text = CStr(m_tokskData(r).TESUURYO_FL)
                        .Cells(r, 54).Text = MstDef.GetValListNm(m_listTesuuryoFl, CInt(m_tokskData(r).TESUURYO_FL))
                        .Cells(r, 55).Value = m_tokskData(r).TEGATA_SITE
                        .Cells(r, 56).Text = Trim(m_tokskData(r).KOZA_CD)
                        .Cells(r, 57).Text = Trim(m_tokskData(r).KOZA_NM)
                        .Cells(r, 58).Text = Trim(m_tokskData(r).SOUSAI_SIRSK_CD)
                        .Cells(r, 59).Text = Trim(m_tokskData(r).SOUSAI_SIRSK_RM)
                        .Cells(r, 60).Text = Trim(m_tokskData(r).IRAININ_NM)
                        .Cells(r, 61).Value = m_tokskData(r).JIDO_HIKI_YOUHI
                        .Cells(r, 62).Value = m_tokskData(r).JIDO_HIKI_KOZA_FL
                        .Cells(r, 63).Text = MstDef.GetValListNm(m_listJidoHikiKozaFl, m_tokskData(r).JIDO_HIKI_KOZA_FL)
                        .Cells(r, 64).Text = m_tokskData(r).JIDO_BANK_CD.Trim
                        .Cells(r, 65).Text = m_tokskData(r).JIDO_BANK_NM.Trim
                        .Cells(r, 66).Text = m_tokskData(r).JIDO_SITEN_CD.Trim
                        .Cells(r, 67).Text = m_tokskData(r).JIDO_SITEN_NM.Trim
                        .Cells(r, 68).Text = CStr(m_tokskData(r).JIDO_KOZA_SYU)
                        .Cells(r, 69).Text = MstDef.GetValListNm(m_listJidoKozaSyu, CInt(m_tokskData(r).JIDO_KOZA_SYU))
                        .Cells(r, 70).Text = m_tokskData(r).JIDO_KOZA_NO.Trim
                        .Cells(r, 71).Text = m_tokskData(r).JIDO_MEIGI.Trim
                        .Cells(r, 107).Text = m_tokskData(r).YAYOI_HJO
                        .Cells(r, 108).Text = Trim(m_tokskData(r).BUGYO_TORISK)
                        .Cells(r, 109).Text = m_tokskData(r).DAIJIN_HJO
                        .Cells(r, 110).Text = CStr(m_tokskData(r).SIYO_KBN)
                        .Cells(r, 111).Text = MstDef.GetValListNm(m_listSiyoKbn, CInt(m_tokskData(r).SIYO_KBN))
                        ' Columns 112 and 113 show strings built from the request date and flag,
                        ' and from the confirmation date, by the helpers named here, not the raw
                        ' values.
                        .Cells(r, 112).Text = CreateSeiqSimString(m_tokskData(r).SEIQ_SIM_YMD, m_tokskData(r).SEIQ_FL)
                        .Cells(r, 113).Text = CreateSeiqKakuteiString(m_tokskData(r).SEIQ_KAKUTEI_YMD)
                        .Cells(r, 114).Value = m_tokskData(r).HINDO
                        .Cells(r, 115).Text = m_tokskData(r).TRK_YMD
                        .Cells(r, 116).Text = m_tokskData(r).MNT_YMD
                        .Cells(r, 117).Text = m_tokskData(r).INPMAN
                        .Cells(r, 118).Value = m_tokskData(r).CNTER
                    Next
                    ' Locks cells across every loaded row, 0 through RowCount - 1; a failure exits
                    ' with strErr set, which the Finally reports.
                    If (SetSpdCellLock(0, .RowCount - 1, strErr) < 0) Then
                        Exit Sub
                    End If
                End If
            End With

            ' The combo is emptied before FK04_SetCombo_NyukinGrp refills it, so repeated searches
            ' do not add duplicate entries.
            cboItiranNyukinGrpKbn.Items.Clear()
            Call FK04.FK04_SetCombo_NyukinGrp(True, strErr, cboItiranNyukinGrpKbn)

            '終端に新規行追加
            If (SpdAddRow() < 0) Then
                Exit Sub
            End If
            ' Shows the name for whichever row is active after the blank row was added.
            Call SetCurrentName(spdMaster.ActiveSheet.ActiveRowIndex)

            '表示モードを「一覧モード」へ変移
            spdMaster.ActiveSheet.SetActiveCell(0, spdMaster.ActiveSheet.FrozenColumnCount)
            Me.spdMaster.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left)
            spdMaster.ActiveSheet.SetActiveCell(0, 1)
            Me.spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
            ' The editor and the description line are shown for cell (0, 1), matching the active
            ' cell set just above.
            Call ShowEditor(0, 1)
            Call ShowSetumei(0, 1)

            ' List mode is entered only after the grid is fully built; any early Exit Sub above
            ' skips this.
            Call SubChangeMode(MyMode.ItiranInit)

        Catch ex As Exception
            Dim currentMethod As System.Reflection.MethodBase = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod
            strErr = ex.Message & vbNewLine & vbNewLine _
                    & currentMethod.ReflectedType.ToString & vbNewLine _
                    & currentMethod.Name
        Finally
            ' Runs on every path, including a negative result or an exception, and ends the lock
            ' that FncShowItiran started.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()
            If (strErr <> "") Then
                MessageBox.Show(strErr, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub
#End Region

#Region "オーバーライド"
    ''' <summary>
    ''' Checks the current view and starts bgWorkerKousin to save it. The form stays locked while
    ''' the worker runs, and it is unlocked here only when the worker was never started.
    ''' </summary>
    Protected Overrides Sub SubF5Syori()
        Dim strErr As String = ""
        ' Becomes True just before the worker starts, and the Finally then leaves the form locked
        ' instead of re-enabling it.
        Dim bgFlg As Boolean = False

        Try
            '一覧表示中エディタを隠す
            Call HideEditor(True)
            '説明表示行を消す
            lblSetumei.Text = ""

            '常温進捗表示開始
            Me.Enabled = False
            ' The form is locked before validation; if a check fails, the Exit Sub still reaches
            ' the Finally, which unlocks it because bgFlg is still False.
            Me.Cursor = Cursors.WaitCursor
            Ani_ProgressRev1.StartDsp()

            'エラーチェック
            Select Case m_curTaisyo
                ' The list view is checked with FncErrCheckItiran and the detail view with
                ' FncErrCheckKobetu; any other m_curTaisyo value skips checking and goes on to the
                ' update.
                Case enmTaisyo.Itiran
                    If (FncErrCheckItiran() < 0) Then
                        Exit Sub
                    End If
                Case enmTaisyo.Detail
                    If (FncErrCheckKobetu() < 0) Then
                        Exit Sub
                    End If
            End Select

            ' Set before RunWorkerAsync; an exception thrown by RunWorkerAsync itself would still
            ' leave bgFlg True, so the Finally would not unlock the form.
            bgFlg = True
            '更新処理を行う（一覧-行挿入・更新・削除/個別-更新）
            bgWorkerKousin.RunWorkerAsync()

        Catch ex As Exception
            Dim currentMethod As System.Reflection.MethodBase = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod
            strErr = ex.Message & vbNewLine & vbNewLine _
                    & currentMethod.ReflectedType.ToString & vbNewLine _
                    & currentMethod.Name
        Finally
            If (strErr <> "") Then
                MessageBox.Show(strErr, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ' Unlocking is skipped once the worker has started, so the form stays disabled while
            ' the update runs.
            If (bgFlg = False) Then
                Me.Enabled = True
                Me.Cursor = Cursors.Default
                Ani_ProgressRev1.EndDsp()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears the current view: in list view it empties the grid down to one blank row, and in
    ''' detail view it resets the entry controls. Both views ask first when btnF5 shows unsaved
    ''' changes.
    ''' </summary>
    Protected Overrides Sub SubF6Syori()
        Dim strErr As String = ""

        Try
            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    ' The editor is hidden before the prompt, and it is shown again on a No
                    ' answer.
                    HideEditor(True)
                    If (btnF5.Enabled = True) Then
                        '保存されていないデータがあった場合、破棄していいか確認
                        If (MessageBox.Show("表示内容を破棄してよろしいですか？", _
                                            "得意先登録", _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No) Then
                            ' With no current row recorded (m_curRow below 0), the editor goes
                            ' back to (0, 2) instead of the stored cell.
                            If (m_curRow < 0) Then
                                Call ShowEditor(0, 2)
                            Else
                                Call ShowEditor(m_curRow, m_curCol)
                            End If
                            Exit Sub
                        End If
                    End If
                    'クリア
                    spdMaster.ActiveSheet.RowCount = 0
                    Call SpdAddRow()
                    ' As after a search, scrolling to column 4 at top-left and then activating
                    ' column 1 shows the left edge with the first row's check cell selected.
                    spdMaster.ActiveSheet.SetActiveCell(0, 4)
                    Me.spdMaster.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left)
                    spdMaster.ActiveSheet.SetActiveCell(0, 1)
                    Me.spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
                    Call ShowEditor(0, 1)
                    lblSetumei.Text = ""
                    lblCurrentName.Text = ""
                    ' Clearing the keyword and focusing it means the next search starts with no
                    ' keyword condition.
                    Me.txtJoken.Text = ""
                    Me.ActiveControl = Me.txtJoken
                    Call SubChangeMode(MyMode.ItiranInit)
                Case enmTaisyo.Detail
                    If (btnF5.Enabled = True) Then
                        '保存されていないデータがあった場合、破棄していいか確認
                        If (MessageBox.Show("表示内容を破棄してよろしいですか？", _
                                            "得意先登録", _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No) Then
                            ' On No, focus goes to txtNm1 and the detail entry stays as it was.
                            Me.ActiveControl = Me.txtNm1
                            Exit Sub
                        End If
                    End If
                    ' The detail controls are reset, focus goes to the code box, and the form
                    ' enters KobetuInit mode, ready for a new code.
                    Call KobetuInitContorl()
                    Me.ActiveControl = Me.txtCd
                    Call SubChangeMode(MyMode.KobetuInit)
            End Select

        Catch ex As Exception
            Dim currentMethod As System.Reflection.MethodBase = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod
            strErr = ex.Message & vbNewLine & vbNewLine _
                    & currentMethod.ReflectedType.ToString & vbNewLine _
                    & currentMethod.Name
        Finally
            ' Re-enables the form and stops the animation on every path, even though this method
            ' does not lock the form itself.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()
            If (strErr <> "") Then
                MessageBox.Show(strErr, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Has no body, so F7 does nothing on this form.
    ''' </summary>
    Protected Overrides Sub SubF7Syori()
    End Sub
#End Region
End Class

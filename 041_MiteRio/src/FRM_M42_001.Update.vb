' Saves supplier master edits and prepares the single-record entry panel. KousinSirsk gathers
' changes from one of two places: the edited rows of the list sheet, or the single-record panel.
' It builds a list of gtypSirsk records, each tagged with an add, update or delete instruction,
' and hands it to SirskWriteList. SirskWriteList applies the whole list inside one transaction and
' rolls back on the first failure. Error text comes back through a ByRef string and is shown once
' by KousinSirsk. KobetuInitContorl blanks the panel through the recursive InitContainer before
' laying down its defaults, so that order must be kept.
Option Strict Off
Option Explicit On

Partial Public Class FRM_M42_001
    Inherits MiteRio.FRM_COM01_001

#Region " データ書き込み処理 "

    ''' <summary>
    ''' データ書き込み処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function KousinSirsk() As Integer

        ' Any non-empty text here at the end is shown by the Finally block, whether the exception
        ' handler wrote it or SirskWriteList filled it through its ByRef argument.
        Dim ErrMsg As String = ""

        Dim wList As New List(Of CLS_M42_Sirsk.gtypSirsk)
        ' One record variable is reused; Initialize resets it before each sheet row and before the
        ' panel is read.
        Dim sirsk As New CLS_M42_Sirsk.gtypSirsk

        ' Stays -255 unless the Return below runs, so any early exit or exception reports failure
        ' to the caller.
        KousinSirsk = -255

        Try

            '一覧表示モード
            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    With spdMaster.ActiveSheet

                        ' With the add right the last sheet row is the blank entry row, so the
                        ' loop stops one short of it; without that right there is no such row.
                        For row As Integer = 0 To .RowCount - If(m_kengenAdd, 2, 1)

                            sirsk.Initialize()

                            ' An empty m_trkCol cell marks a row not yet stored, which becomes an
                            ' insert unless its delete box is ticked, in which case the row is
                            ' dropped. A stored row is deleted when ticked, updated when the
                            ' m_chgCol cell holds 1, and otherwise left alone.
                            If .Cells(row, m_trkCol).Text = "" Then
                                If CBool(.Cells(row, m_delCol).Value) = False Then
                                    sirsk.KousinSiji = MstDef.defKousin.Add
                                End If
                            Else
                                If CBool(.Cells(row, m_delCol).Value) Then
                                    sirsk.KousinSiji = MstDef.defKousin.Del
                                Else
                                    If CInt(.Cells(row, m_chgCol).Value) = 1 Then
                                        sirsk.KousinSiji = MstDef.defKousin.Upd
                                    End If
                                End If
                            End If

                            ' Passes only when KousinSiji converts to True, i.e. is non-zero, so
                            ' rows for which no instruction was set above are not queued.
                            If sirsk.KousinSiji Then
                                '削除の場合には、一覧のコードをキーとして取得する必要がある
                                sirsk.CD = .Cells(row, 2).Text()

                                ' Only inserts and updates need the remaining fields, while a
                                ' delete carries just the code. Column numbers are fixed sheet
                                ' positions, so any change to the sheet layout must be mirrored
                                ' here. SIYO_KBN is read from column 77, out of sequence, and the
                                ' counter from column 102.
                                If sirsk.KousinSiji = MstDef.defKousin.Add Or sirsk.KousinSiji = MstDef.defKousin.Upd Then
                                    sirsk.NM1 = .Cells(row, 3).Text()
                                    sirsk.NM2 = .Cells(row, 4).Text()
                                    sirsk.KEISYO_NM = .Cells(row, 5).Text()
                                    sirsk.RM = .Cells(row, 6).Text()
                                    sirsk.KM = .Cells(row, 7).Text()
                                    sirsk.POST_NO = .Cells(row, 8).Text()
                                    sirsk.ADR1 = .Cells(row, 9).Text()
                                    sirsk.ADR2 = .Cells(row, 10).Text()
                                    sirsk.TELNO = .Cells(row, 11).Text()
                                    sirsk.FAXNO = .Cells(row, 12).Text()
                                    sirsk.MAIL = .Cells(row, 13).Text()
                                    sirsk.URL = .Cells(row, 14).Text()
                                    sirsk.BIKOU = .Cells(row, 15).Text()
                                    sirsk.BIKOU2 = .Cells(row, 16).Text()
                                    sirsk.BIKOU3 = .Cells(row, 17).Text()
                                    sirsk.SIYO_KBN = CInt(.Cells(row, 77).Value)
                                    sirsk.SIRSK_KBN1 = .Cells(row, 18).Text()
                                    sirsk.SIRSK_KBN2 = .Cells(row, 19).Text()
                                    sirsk.SIRSK_KBN3 = .Cells(row, 20).Text()
                                    sirsk.SIRSK_KBN4 = .Cells(row, 21).Text()
                                    sirsk.SIRSK_KBN5 = .Cells(row, 22).Text()
                                    sirsk.JIGYOU_CD = .Cells(row, 23).Text()
                                    sirsk.SIRSK_BNR_CD1 = .Cells(row, 25).Text()
                                    sirsk.SIRSK_BNR_CD2 = .Cells(row, 27).Text()
                                    sirsk.SIRSK_BNR_CD3 = .Cells(row, 29).Text()
                                    sirsk.SIRSK_BNR_CD4 = .Cells(row, 31).Text()
                                    sirsk.SIRSK_BNR_CD5 = .Cells(row, 33).Text()
                                    sirsk.EIG_TNT_CD = .Cells(row, 35).Text()
                                    sirsk.SIRSK_SYUBETU = CInt(.Cells(row, 37).Value)
                                    sirsk.TIKU_CD = .Cells(row, 39).Text()
                                    sirsk.OYA_FL = CInt(.Cells(row, 41).Value)
                                    sirsk.SIHSK_CD = .Cells(row, 43).Text()
                                    sirsk.SIME_TYPE = CInt(.Cells(row, 44).Value)
                                    sirsk.KAISYU_CD_TUDO = .Cells(row, 46).Text()
                                    sirsk.SIME_YMD1 = CInt(.Cells(row, 48).Value)
                                    sirsk.KAISYU_CD1 = .Cells(row, 49).Text()
                                    sirsk.SIME_YMD2 = CInt(.Cells(row, 51).Value)
                                    sirsk.KAISYU_CD2 = .Cells(row, 52).Text()
                                    sirsk.SIME_YMD3 = CInt(.Cells(row, 54).Value)
                                    sirsk.KAISYU_CD3 = .Cells(row, 55).Text()
                                    sirsk.TAX_PROC_FL = CInt(.Cells(row, 57).Value)
                                    sirsk.TAX_HSU_FL = CInt(.Cells(row, 59).Value)
                                    sirsk.KNG_HSU_FL = CInt(.Cells(row, 61).Value)
                                    sirsk.TKA_SYURUI = CInt(.Cells(row, 63).Value)
                                    sirsk.TKA_KAKE_RATE = CInt(.Cells(row, 65).Value)
                                    sirsk.GOTANTOU = .Cells(row, 66).Text()
                                    sirsk.TESUURYO_FL = CInt(.Cells(row, 67).Value)
                                    sirsk.TEGATA_SITE = CInt(.Cells(row, 69).Value)
                                    sirsk.KOZA_CD = .Cells(row, 70).Text()
                                    sirsk.SOUSAI_TOKSK_CD = .Cells(row, 72).Text()
                                    sirsk.YAYOI_HJO = .Cells(row, 74).Text()
                                    sirsk.BUGYO_TORISK = .Cells(row, 75).Text()
                                    sirsk.DAIJIN_HJO = .Cells(row, 76).Text()
                                    sirsk.FB_FL = CInt(.Cells(row, 79).Value)
                                    sirsk.FB_BANK_CD = .Cells(row, 81).Text()
                                    sirsk.FB_BANK_NM = .Cells(row, 82).Text()
                                    sirsk.FB_BANK_KN = .Cells(row, 83).Text()
                                    sirsk.FB_SITEN_CD = .Cells(row, 84).Text()
                                    sirsk.FB_SITEN_NM = .Cells(row, 85).Text()
                                    sirsk.FB_SITEN_KN = .Cells(row, 86).Text()
                                    sirsk.FB_KOZA_NO = .Cells(row, 87).Text()
                                    sirsk.FB_KOZA_SYU = CInt(.Cells(row, 88).Value)
                                    sirsk.FB_KOZA_KN = .Cells(row, 90).Text()
                                    sirsk.FB_TAKO_FL = CInt(.Cells(row, 91).Value)
                                    sirsk.FB_TESURYO_FL = CInt(.Cells(row, 93).Value)
                                    sirsk.FB_TESURYO = CDec(.Cells(row, 95).Value)
                                    sirsk.FB_FURI_HOU_FL = CInt(.Cells(row, 96).Value)
                                    sirsk.INPMAN = gstrInpMan
                                    sirsk.CNTER = CInt(.Cells(row, 102).Value)
                                End If

                                'ワークへ編集内容を格納
                                wList.Add(sirsk)

                            End If

                        Next

                    End With

                ' The single-record panel always yields exactly one record.
                Case enmTaisyo.Kobetu
                    sirsk.Initialize()

                    ' The mode label decides insert versus update: KobetuInitContorl sets it to
                    ' 新規, and any other text means update.
                    If Me.lblMode.Text = "新規" Then
                        sirsk.KousinSiji = MstDef.defKousin.Add
                    Else
                        sirsk.KousinSiji = MstDef.defKousin.Upd
                    End If

                    sirsk.CD = Me.txtCd.Text
                    ' Free-text fields are trimmed here, unlike the sheet path, which copies cell
                    ' text as it stands.
                    sirsk.NM1 = Trim(Me.txtNm1.Text)
                    sirsk.NM2 = Trim(Me.txtNm2.Text)
                    sirsk.KEISYO_NM = Trim(Me.cboKeisyoNm.Text)
                    sirsk.RM = Trim(Me.txtRm.Text)
                    sirsk.KM = Trim(Me.txtKm.Text)
                    sirsk.POST_NO = Trim(Me.txtPostNo.Text)
                    sirsk.ADR1 = Trim(Me.txtAdr1.Text)
                    sirsk.ADR2 = Trim(Me.txtAdr2.Text)
                    sirsk.TELNO = Trim(Me.txtTelno.Text)
                    sirsk.FAXNO = Trim(Me.txtFaxno.Text)
                    sirsk.MAIL = Trim(Me.txtMail.Text)
                    sirsk.URL = Trim(Me.txtUrl.Text)
                    sirsk.BIKOU = Trim(Me.txtBikou.Text)
                    sirsk.BIKOU2 = Trim(Me.txtBikou2.Text)
                    sirsk.BIKOU3 = Trim(Me.txtBikou3.Text)
                    sirsk.SIYO_KBN = CInt(cboSiyoKbn.SelectedItem.Tag)
                    sirsk.SIRSK_KBN1 = Trim(Me.txtSirskKbn1.Text)
                    sirsk.SIRSK_KBN2 = Trim(Me.txtSirskKbn2.Text)
                    sirsk.SIRSK_KBN3 = Trim(Me.txtSirskKbn3.Text)
                    sirsk.SIRSK_KBN4 = Trim(Me.txtSirskKbn4.Text)
                    sirsk.SIRSK_KBN5 = Trim(Me.txtSirskKbn5.Text)
                    sirsk.JIGYOU_CD = CStr(cboJigyou.SelectedItem.Tag)
                    sirsk.SIRSK_BNR_CD1 = Me.txtSirskBnrCd1.Text
                    sirsk.SIRSK_BNR_CD2 = Me.txtSirskBnrCd2.Text
                    sirsk.SIRSK_BNR_CD3 = Me.txtSirskBnrCd3.Text
                    sirsk.SIRSK_BNR_CD4 = Me.txtSirskBnrCd4.Text
                    sirsk.SIRSK_BNR_CD5 = Me.txtSirskBnrCd5.Text
                    sirsk.EIG_TNT_CD = Me.txtEigTntCd.Text
                    ' The combo position indexes the matching value list directly. Each combo's
                    ' items must be in the same order as its list, and an item must be selected;
                    ' an index of -1 raises an exception that the Catch turns into a message.
                    sirsk.SIRSK_SYUBETU = m_listSirskSyubetu(Me.cboSirskSyubetu.SelectedIndex).value
                    sirsk.TIKU_CD = Me.txtTikuCd.Text
                    If Me.chkOyaFl.Checked = True Then
                        sirsk.OYA_FL = FKDef.genmOyaFl.Oya
                    Else
                        sirsk.OYA_FL = FKDef.genmOyaFl.Ko
                    End If
                    sirsk.SIHSK_CD = Me.txtSihskCd.Text
                    If Me.radSimeTuki.Checked = True Then
                        sirsk.SIME_TYPE = FKDef.genmSimeType.Tuki
                    ElseIf Me.radSimeSyu.Checked = True Then
                        sirsk.SIME_TYPE = FKDef.genmSimeType.Syu
                    Else
                        sirsk.SIME_TYPE = FKDef.genmSimeType.Tudo
                    End If
                    sirsk.KAISYU_CD_TUDO = Me.txtKaisyuCdTudo.Text
                    ' With Option Strict Off the combo text is converted implicitly into the
                    ' numeric field, and non-numeric text raises an exception handled by the
                    ' Catch.
                    sirsk.SIME_YMD1 = Me.cboSimeYmd1.Text
                    sirsk.KAISYU_CD1 = Me.txtKaisyuCd1.Text
                    sirsk.SIME_YMD2 = Me.cboSimeYmd2.Text
                    sirsk.KAISYU_CD2 = Me.txtKaisyuCd2.Text
                    sirsk.SIME_YMD3 = Me.cboSimeYmd3.Text
                    sirsk.KAISYU_CD3 = Me.txtKaisyuCd3.Text
                    sirsk.TAX_PROC_FL = m_listTaxProcFl(CInt(Me.cboTaxProcFl.SelectedIndex)).value
                    sirsk.TAX_HSU_FL = m_listTaxHsuFl(CInt(Me.cboTaxHsuFl.SelectedIndex)).value
                    sirsk.KNG_HSU_FL = m_listKngHsuFL(CInt(Me.cboKngHsuFl.SelectedIndex)).value
                    sirsk.TKA_SYURUI = m_listTkaSyurui(CInt(Me.cboTkaSyurui.SelectedIndex)).value
                    sirsk.TKA_KAKE_RATE = CInt(Me.txtTkaKakeRate.Value)
                    sirsk.GOTANTOU = Trim(Me.txtGotantou.Text)
                    sirsk.TESUURYO_FL = m_listTesuuryoFl(CInt(Me.cboTesuuryoFl.SelectedIndex)).value
                    sirsk.TEGATA_SITE = CInt(Me.txtTegataSite.Value)
                    sirsk.KOZA_CD = Me.txtKozaCd.Text
                    sirsk.SOUSAI_TOKSK_CD = Me.txtSousaiTokskCd.Text
                    sirsk.YAYOI_HJO = Me.txtYayoiHjo.Text
                    sirsk.BUGYO_TORISK = Me.txtBugyoTorisk.Text
                    ' PadLeft(4) right-aligns the code in four characters with leading spaces,
                    ' e.g. "12" becomes "  12". Text of four or more characters is left unchanged.
                    sirsk.DAIJIN_HJO = Me.txtDaijinHjo.Text.PadLeft(4)
                    If Me.chkFbFl.Checked Then
                        sirsk.FB_FL = FKDef.genmFbFl.Suru
                    Else
                        sirsk.FB_FL = FKDef.genmFbFl.Sinai
                    End If
                    sirsk.FB_BANK_CD = Me.txtFbBankCd.Text
                    sirsk.FB_BANK_NM = Me.txtFbBankNm.Text
                    sirsk.FB_BANK_KN = Me.txtFbBankkn.Text
                    sirsk.FB_SITEN_CD = Me.txtFbSitenCd.Text
                    sirsk.FB_SITEN_NM = Me.txtFbSitenNm.Text
                    sirsk.FB_SITEN_KN = Me.txtFbSitenKn.Text
                    sirsk.FB_KOZA_NO = Me.txtFbKozaNo.Text
                    sirsk.FB_KOZA_SYU = m_listFbKozaSyu(CInt(Me.cboFbKozaSyu.SelectedIndex)).value
                    sirsk.FB_KOZA_KN = Me.txtFbKozaKn.Text
                    sirsk.FB_TAKO_FL = m_listFbTakoFl(CInt(Me.cboFbTakoFl.SelectedIndex)).value
                    sirsk.FB_TESURYO_FL = m_listFbTesuryoFl(CInt(Me.cboFbTesuryoFl.SelectedIndex)).value
                    sirsk.FB_TESURYO = Me.txtFbTesuryo.Value
                    sirsk.FB_FURI_HOU_FL = m_listFbFuriHouFl(CInt(Me.cboFbFuriHouFl.SelectedIndex)).value
                    sirsk.INPMAN = gstrInpMan
                    ' Strips the 回 suffix from the counter label, e.g. "3回" gives 3; the "0回" set
                    ' by KobetuInitContorl gives 0.
                    sirsk.CNTER = CInt(Replace(Me.lblCnter.Text, "回", ""))

                    wList.Add(sirsk)

            End Select

            'ワークリストを（メンバ関数に委譲）
            '書き込み処理
            If SirskWriteList(wList, ErrMsg) < 0 Then Exit Try

            ' Reached only when the write succeeded. A negative result skips it, leaving the -255
            ' return with ErrMsg already filled by the writer.
            Return RTN_OK

        Catch ex As Exception
            ' Frame 0 is this method, so the message names the class and method that caught the
            ' exception.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            ErrMsg = ex.Message & ControlChars.NewLine & ControlChars.NewLine & _
                sf.GetMethod.ReflectedType.ToString & ControlChars.NewLine & _
                sf.GetMethod.Name

        Finally
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Function

    ''' <summary>
    ''' 仕入先書き込み処理
    ''' </summary>
    ''' <param name="PI_WriteData">読込データリスト</param>
    ''' <param name="PO_ErrMsg">エラー時メッセージ</param>
    ''' <returns>0:正常,-1:エラー</returns>
    ''' <remarks></remarks>
    Private Function SirskWriteList(ByRef PI_WriteData As List(Of CLS_M42_Sirsk.gtypSirsk), _
                ByRef PO_ErrMsg As String) As Integer

        ' True only between a successful BeginTrans and the Commit; the Finally block uses it to
        ' decide whether a rollback is owed.
        Dim TransFlg As Boolean
        Dim rtn As Integer
        Dim work As CLS_M42_Sirsk.gtypSirsk

        ' Left at -255 on every path except the two Returns, and that value is what the Finally
        ' block tests.
        SirskWriteList = -255

        Try

            PO_ErrMsg = ""
            ' A missing or empty list counts as success and opens no transaction.
            If PI_WriteData Is Nothing Then Return RTN_OK
            If PI_WriteData.Count = 0 Then Return RTN_OK

            'トランザクション開始
            If m_clsSirsk.m_Com01.BeginTrans <> RTN_OK Then
                PO_ErrMsg = "トランザクションの開始に失敗しました。"
                Exit Try
            Else
                TransFlg = True
            End If

            'データの更新処理を行う
            For row As Integer = 0 To PI_WriteData.Count - 1

                work = PI_WriteData(row)

                ' Records are applied in list order, and an instruction other than the three below
                ' is passed over without error.
                Select Case work.KousinSiji
                    Case MstDef.defKousin.Del

                        ' A delete needs only the code.
                        rtn = m_clsSirsk.FncDelete(work.CD, False, PO_ErrMsg)

                        ' The first failure abandons the loop with the callee's message in
                        ' PO_ErrMsg. Nothing has been committed yet, so the Finally block rolls
                        ' back the earlier rows too.
                        If rtn <> RTN_OK Then Exit Try

                    Case MstDef.defKousin.Add

                        '書き込み処理
                        rtn = m_clsSirsk.FncInsert(work, False, PO_ErrMsg)

                        If rtn <> RTN_OK Then Exit Try

                    Case MstDef.defKousin.Upd

                        '更新処理
                        rtn = m_clsSirsk.FncUpdate(work, False, PO_ErrMsg)

                        If rtn <> RTN_OK Then Exit Try

                End Select

            Next

            ' Clearing the flag after Commit keeps the Finally block from rolling back a committed
            ' transaction.
            m_clsSirsk.m_Com01.Commit()
            TransFlg = False

            Return RTN_OK

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & ControlChars.NewLine & ControlChars.NewLine & _
                sf.GetMethod.ReflectedType.ToString & ControlChars.NewLine & _
                sf.GetMethod.Name

        Finally
            'トランザクション終了
            If Not (SirskWriteList = RTN_OK) And TransFlg Then
                ' Runs when the result is not RTN_OK and a transaction is open. For example, if
                ' the third of five records fails, the first two writes are undone and -255 is
                ' returned.
                m_clsSirsk.m_Com01.RollBack()
                TransFlg = False
            End If

        End Try

    End Function

#End Region

    ''' <summary>
    ''' １覧SHEETサブ画面表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboItiranCombo_DropDownClose(sender As Object, e As EventArgs) Handles cboItiranCombo.DropDownClosed

        ' Acts only when the current sheet column m_curCol is 45 and the second item (index 1) is
        ' selected as the drop-down closes.
        If m_curCol = 45 AndAlso Me.cboItiranCombo.SelectedIndex = 1 Then
            ShowSimeTypeSubGamen()
        End If

    End Sub


#Region "単体メンテ関連)"

    ''' <summary>
    ''' 単体メンテ画面画面初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub KobetuInitContorl()

        ' Puts the panel back into insert mode; KousinSirsk reads this label text to choose
        ' between insert and update.
        Me.lblMode.Text = "新規"
        Me.lblMode.BackColor = FK01.gcolorModeNew
        Me.lblMode.Visible = False

        Me.pnlKobetuBody.Visible = False

        ' Clears all editors first and sets each combo to its first item; the specific defaults
        ' below overwrite those values, so they must come after this call.
        Call InitContainer(Me.pnlKobetuBody)
        Me.txtCd.Text = ""
        ' The code box is reopened for typing, since a new record needs its code entered.
        Me.txtCd.ReadOnly = False
        Me.txtCd.TabStop = True

        ' GetValListIdx turns a stored value into a combo position, so defaults are given as
        ' values rather than positions.
        Me.cboSiyoKbn.SelectedIndex = MstDef.GetValListIdx(m_listSiyoKbn, CStr(1))
        If gunyKNSK_INIT_JIGYOU = FKDef.genmKnskInitJigyou.LoginJigyou Then
            ' The combo is preset to the login value only under this setting; otherwise it keeps
            ' the first item chosen by InitContainer.
            FK04.FK04_GetComboSelectIndex(cboJigyou, gstrInpJigyou, True, 0, 0)
        End If

        Me.txtSirskBnrCd1.Text = m_DefaultSirskBnrCd
        ' Runs the code box's own check on the default code just assigned.
        Me.txtSirskBnrCd1.CdCheck()
        ' InitContainer skips labels, so these name labels are cleared one by one.
        Me.lblSirskBnrNm2.Text = ""
        Me.lblSirskBnrNm3.Text = ""
        Me.lblSirskBnrNm4.Text = ""
        Me.lblSirskBnrNm5.Text = ""
        Me.lblTanRm.Text = ""

        Me.cboSirskSyubetu.SelectedIndex = MstDef.GetValListIdx(m_listSirskSyubetu, CStr(0))

        Me.lblTikuRm.Text = ""

        Me.chkOyaFl.Checked = True
        ' Called explicitly with the new flag so the fields that depend on it match the ticked
        ' box.
        SetStatusOyaIzonKoumoku(Me.chkOyaFl.Checked)

        Me.lblSihskRm.Text = ""

        Me.lblShaSim.Text = ""
        Me.radSimeTuki.Checked = True
        ' The handler is called directly so the closing-date fields match the monthly choice, even
        ' if setting Checked raised no change event.
        radSimeTuki_CheckedChanged(Me.radSimeTuki, Nothing)

        ' The default tax handling follows the global tax-calculation setting, e.g. DenpyoSoto
        ' selects the item whose value is 1; any unlisted setting falls back to value 0.
        Select Case FK01.gunyZEI_KEISAN
            Case FKDef.genmZeiKeisan.DenpyoUti
                '初期値は伝票内集計
                Me.cboTaxProcFl.SelectedIndex = MstDef.GetValListIdx(m_listTaxProcFl, CStr(2))
            Case FKDef.genmZeiKeisan.DenpyoSoto
                '初期値は伝票外集計
                Me.cboTaxProcFl.SelectedIndex = MstDef.GetValListIdx(m_listTaxProcFl, CStr(1))
            Case FKDef.genmZeiKeisan.DenMeisaiSoto
                '初期値は明細ごと
                Me.cboTaxProcFl.SelectedIndex = MstDef.GetValListIdx(m_listTaxProcFl, CStr(3))
            Case FKDef.genmZeiKeisan.Nasi
                '初期値は処理しない
                Me.cboTaxProcFl.SelectedIndex = MstDef.GetValListIdx(m_listTaxProcFl, CStr(9))
            Case Else
                Me.cboTaxProcFl.SelectedIndex = MstDef.GetValListIdx(m_listTaxProcFl, CStr(0))
        End Select

        Me.cboTkaSyurui.SelectedIndex = MstDef.GetValListIdx(m_listTkaSyurui, CStr(1))
        ' Set after InitContainer has zeroed every number box.
        Me.txtTkaKakeRate.Value = 100

        Me.lblKozaNm.Text = ""

        Me.lblSousaiTokskRm.Text = ""

        ' The panel is only hidden here, never re-shown, so its visibility for other settings
        ' depends on its state before this call.
        If gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Nasi Then
            pnlKobetu_Kaikei.Visible = False
        End If

        ' The FB panel is shown only when the option is Ari.
        If gunyMIHARAI_OPTION = FKDef.genmMiharaiOption.Ari Then
            pnlKobetu_Fb.Visible = True
        Else
            pnlKobetu_Fb.Visible = False
        End If

        Me.chkFbFl.Checked = False
        Me.txtFbTesuryo.ReadOnly = True
        FK04.FK04_GetComboSelectIndex(cboFbTakoFl, CStr(2), True, 0, 0)
        FK04.FK04_GetComboSelectIndex(cboFbKozaSyu, CStr(2), True, 0, 0)
        ' The handler is invoked with Nothing arguments to apply the state that follows from the
        ' current fee selection.
        cboTesuuryoFl_SelectedIndexChanged(Nothing, Nothing)

        Me.lblMntYmd.Text = ""
        Me.lblInpman.Text = ""
        ' KousinSirsk later parses this text into a zero counter.
        Me.lblCnter.Text = "0回"

        ' Called last, after every default above has been applied.
        Call InitKobetuModified()

    End Sub

    ''' <summary>
    ''' コントール初期化
    ''' </summary>
    ''' <param name="PI_Container">初期化対象コンテナ</param>
    ''' <remarks></remarks>
    Private Sub InitContainer(ByRef PI_Container As Control)

        Dim ErrMsg As String = ""

        Try
            ' Only immediate children are visited. Panel and GroupBox children are reached through
            ' the recursive call, so nested editors at any depth are reset. Labels, check boxes
            ' and other control types are left as they are.
            For Each ctl As Control In PI_Container.Controls

                Select Case True
                    Case TypeOf ctl Is GrapeCity.Win.Editors.GcTextBox
                        CType(ctl, GrapeCity.Win.Editors.GcTextBox).Text = ""
                        CType(ctl, GrapeCity.Win.Editors.GcTextBox).ReadOnly = False
                        CType(ctl, GrapeCity.Win.Editors.GcTextBox).TabStop = True
                    Case TypeOf ctl Is GrapeCity.Win.Editors.GcNumber
                        CType(ctl, GrapeCity.Win.Editors.GcNumber).Value = 0
                        CType(ctl, GrapeCity.Win.Editors.GcNumber).ReadOnly = False
                        CType(ctl, GrapeCity.Win.Editors.GcNumber).TabStop = True
                    Case TypeOf ctl Is GrapeCity.Win.Editors.GcDateTime
                        CType(ctl, GrapeCity.Win.Editors.GcDateTime).Text = ""
                        CType(ctl, GrapeCity.Win.Editors.GcDateTime).ReadOnly = False
                        CType(ctl, GrapeCity.Win.Editors.GcDateTime).TabStop = True
                    Case TypeOf ctl Is GrapeCity.Win.Editors.GcComboBox
                        ' A combo goes to its first item, or to no selection when it is empty.
                        If CType(ctl, GrapeCity.Win.Editors.GcComboBox).Items.Count > 0 Then
                            CType(ctl, GrapeCity.Win.Editors.GcComboBox).SelectedIndex = 0
                        Else
                            CType(ctl, GrapeCity.Win.Editors.GcComboBox).SelectedIndex = -1
                        End If
                        CType(ctl, GrapeCity.Win.Editors.GcComboBox).ReadOnly = False
                        CType(ctl, GrapeCity.Win.Editors.GcComboBox).TabStop = True
                        ' 扱わずとも多分いいが、Labelだけだと初期化してくれないので一応。
                    Case TypeOf ctl Is Panel, TypeOf ctl Is GroupBox
                        Call InitContainer(ctl)
                End Select
            Next

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            ErrMsg = ex.Message & ControlChars.NewLine & ControlChars.NewLine & _
                sf.GetMethod.ReflectedType.ToString & ControlChars.NewLine & _
                sf.GetMethod.Name

        Finally
            ' Errors are shown here rather than returned, so the caller carries on after a failed
            ' reset.
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Shared by txtEigTntCd and txtSihskCd, both of which must be Ctl_GcCdBox for the cast below
    ''' to succeed.
    ''' </summary>
    Private Sub txtEigTntCd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtEigTntCd.KeyDown, txtSihskCd.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter on a box that holds a code moves focus forward; Enter on an empty box opens
            ' the lookup as if F4 had been pressed.
            If CType(sender, Control).Text <> "" Then
                Me.SelectNextControl(CType(sender, Control), True, True, True, True)
            Else
                CType(sender, Ctl_GcCdBox).ShowSansyo(New KeyEventArgs(Keys.F4))
            End If
        End If
    End Sub

#End Region

End Class

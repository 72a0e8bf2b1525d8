' Supports the supplier form's closing-day and parent-linked fields. It builds value/name lists
' for the drop-downs and copies them into combo boxes. It switches the three closing-day combo
' boxes when the closing-type radio buttons change, and reads a parent code's closing, collection
' and payment settings into either the form controls or a spreadsheet row. Parent mode locks or
' unlocks the dependent fields and clears some of them. Modified flags are reset recursively
' inside a panel, and a stored closing date is formatted as display text. Setting a radio button
' from loaded data runs the radio handler, which rebuilds the combo items and clears the
' collection codes, so loaded values must be written after the radio is set.
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win

Partial Public Class FRM_M42_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' プルダウンの項目を作成
    ''' </summary>
    Private Sub MakeSentakuList()
        ' One typVal variable is reused for every entry. Each list's order becomes the combo's
        ' item order when passed to SetComboItem, so the item index matches the stored value only
        ' where values run 0, 1, 2… in order.
        Dim typVal As MstDef.gtypValList

        ' The first six lists are appended without Clear, so running this method twice would add a
        ' second copy of their entries; the lists from m_listSihSiyoKbn on are cleared first.
        With m_listSirskSyubetu
            typVal.value = 0
            typVal.nm = "通常仕入先"
            .Add(typVal)
            typVal.value = 1
            typVal.nm = "自社"
            .Add(typVal)
        End With
        With m_listTaxProcFl
            typVal.value = 0
            typVal.nm = "支払時外税"
            .Add(typVal)

            typVal.value = 1
            typVal.nm = "伝票毎外税"
            .Add(typVal)

            typVal.value = 2
            typVal.nm = "伝票毎内税"
            .Add(typVal)

            typVal.value = 3
            typVal.nm = "伝票明細毎外税"
            .Add(typVal)

            typVal.value = 9
            typVal.nm = "税計算なし"
            .Add(typVal)
        End With
        With m_listTaxHsuFl
            typVal.value = 0
            typVal.nm = "切り捨て"
            .Add(typVal)
            typVal.value = 1
            typVal.nm = "切り上げ"
            .Add(typVal)
            typVal.value = 2
            typVal.nm = "四捨五入"
            .Add(typVal)
        End With
        With m_listKngHsuFL
            typVal.value = 0
            typVal.nm = "切り捨て"
            .Add(typVal)
            typVal.value = 1
            typVal.nm = "切り上げ"
            .Add(typVal)
            typVal.value = 2
            typVal.nm = "四捨五入"
            .Add(typVal)
        End With
        With m_listTkaSyurui
            typVal.value = 0
            typVal.nm = "標準売上単価"
            .Add(typVal)
            typVal.value = 1
            typVal.nm = "標準仕入単価"
            .Add(typVal)
        End With

        ' Value 1 is listed first, so combo index 0 holds value 1 and index 1 holds value 0; index
        ' and value are not interchangeable for this list.
        With m_listTesuuryoFl
            typVal.value = 1
            typVal.nm = "先方"
            .Add(typVal)
            typVal.value = 0
            typVal.nm = "当方"
            .Add(typVal)
        End With

        With m_listSihSiyoKbn
            .Clear()
            typVal.value = 1
            typVal.nm = "使用する"
            .Add(typVal)
            typVal.value = 0
            typVal.nm = "使用しない"
            .Add(typVal)
        End With

        With m_listSiyoKbn
            .Clear()
            typVal.value = 1
            typVal.nm = "使用する"
            .Add(typVal)
            ' The order is 1, 2, 0, so value 2 sits at index 1 and value 0 at index 2.
            typVal.value = 2
            typVal.nm = "仕入停止"
            .Add(typVal)
            typVal.value = 0
            typVal.nm = "使用しない"
            .Add(typVal)
        End With
        With m_listFbFl
            .Clear()
            typVal.value = 0
            typVal.nm = "作成しない"
            .Add(typVal)
            typVal.value = 1
            typVal.nm = "作成する"
            .Add(typVal)
        End With
        With m_listFbKozaSyu
            .Clear()
            typVal.value = 1
            typVal.nm = "普通"
            .Add(typVal)
            typVal.value = 2
            typVal.nm = "当座"
            .Add(typVal)
        End With
        With m_listFbTakoFl
            .Clear()
            typVal.value = 0
            typVal.nm = "同行同店"
            .Add(typVal)
            typVal.value = 1
            typVal.nm = "同行他店"
            .Add(typVal)
            typVal.value = 2
            typVal.nm = "他行"
            .Add(typVal)
        End With
        With m_listFbTesuryoFl
            .Clear()
            typVal.value = 0
            typVal.nm = "自動"
            .Add(typVal)
            typVal.value = 1
            typVal.nm = "固定"
            .Add(typVal)
        End With
        With m_listFbFuriHouFl
            .Clear()
            typVal.value = 0
            typVal.nm = "電信"
            .Add(typVal)
            typVal.value = 1
            typVal.nm = "文書"
            .Add(typVal)
        End With
    End Sub

    ''' <summary>
    ''' コンボボックスの項目をセット
    ''' </summary>
    Private Sub SetComboItem(ByRef PI_List As List(Of MstDef.gtypValList),
                             ByRef PO_Cbo As Ctl_GcColorCombo)
        Dim ii As Integer
        ' Existing items are removed first, so repeated calls do not accumulate entries; an empty
        ' list leaves the combo empty. Items are added in list order with the name shown and the
        ' value attached.
        PO_Cbo.Items.Clear()
        For ii = 0 To PI_List.Count - 1
            PO_Cbo.AddList(PI_List(ii).nm, PI_List(ii).value)
        Next
    End Sub

    ''' <summary>
    '''     締タイプ切り替え処理 
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">  EventArgs</param>
    ''' <history>
    '''   Created 2019/10/01
    ''' </history>
    Private Sub radSimeTuki_CheckedChanged(sender As Object, e As EventArgs) Handles radSimeTuki.CheckedChanged, radSimeSyu.CheckedChanged, radSimeTudo.CheckedChanged
        ' Switching radios raises CheckedChanged on both the button being unchecked and the one
        ' being checked; leaving early for the unchecked one means the body runs once per switch.
        With CType(sender, RadioButton)
            If Not .Checked Then Exit Sub
        End With

        ' Every branch clears and refills all three combo items, and the month and week branches
        ' also clear the three collection codes and their names. Switching type therefore discards
        ' what was entered.
        If radSimeTuki.Checked Then
            ' 月締め
            '
            '   1行目 1～27,99
            '   2行目 0～27,99
            '   3行目 0～27,99
            '
            lblKaisyuTudo.Visible = False
            With txtKaisyuCdTudo
                .Text = ""
                .Visible = False
            End With

            cboSimeYmd1.Items.Clear()
            cboSimeYmd2.Items.Clear()
            cboSimeYmd3.Items.Clear()
            Dim ii As Integer
            ' Row 1 gets 1 to 27 plus 99, which is 28 items; rows 2 and 3 get 0 to 27 plus 99,
            ' which is 29 items each.
            For ii = 1 To 27
                cboSimeYmd1.Items.Add(CStr(ii))
            Next
            cboSimeYmd1.Items.Add("99")
            For ii = 0 To 27
                cboSimeYmd2.Items.Add(CStr(ii))
                cboSimeYmd3.Items.Add(CStr(ii))
            Next
            cboSimeYmd2.Items.Add("99")
            cboSimeYmd3.Items.Add("99")

            ' デフォルトセット
            With cboSimeYmd1
                ' Fields are only unlocked here when chkOyaFl is checked. Otherwise their ReadOnly
                ' and TabStop stay as SetStatusOyaIzonKoumoku or an earlier branch left them.
                If chkOyaFl.Checked Then
                    .ReadOnly = False
                    .TabStop = True
                End If
                ' Count − 1 selects the last item, "99", so row 1 defaults to 99. Rows 2 and 3
                ' default to index 0, which is "0".
                .SelectedIndex = .Items.Count - 1
            End With

            With txtKaisyuCd1
                If chkOyaFl.Checked Then
                    .ReadOnly = False
                    .TabStop = True
                End If
                .Text = ""
                .m_Rm = ""
            End With

            With cboSimeYmd2
                If chkOyaFl.Checked Then
                    .ReadOnly = False
                    .TabStop = True
                End If
                .SelectedIndex = 0
            End With

            With txtKaisyuCd2
                If chkOyaFl.Checked Then
                    .ReadOnly = False
                    .TabStop = True
                End If
                .Text = ""
                .m_Rm = ""
            End With

            With cboSimeYmd3
                If chkOyaFl.Checked Then
                    .ReadOnly = False
                    .TabStop = True
                End If
                .SelectedIndex = 0
            End With

            With txtKaisyuCd3
                If chkOyaFl.Checked Then
                    .ReadOnly = False
                    .TabStop = True
                End If
                .Text = ""
                .m_Rm = ""
            End With

        ElseIf (radSimeSyu.Checked) Then
            ' 週締め
            '
            '   1行目 91（月）～ 97（日）　
            '   2行目 「次週」（０）　　　　　
            '   3行目 「次次週」（０）　　　　　
            '
            lblKaisyuTudo.Visible = False
            With txtKaisyuCdTudo
                .Text = ""
                .Visible = False
            End With

            cboSimeYmd1.Items.Clear()
            cboSimeYmd2.Items.Clear()
            cboSimeYmd3.Items.Clear()
            Dim ii As Integer
            ' Row 1 gets the seven values 91 to 97, and index 0 selects "91"; rows 2 and 3 hold
            ' only "0".
            For ii = 91 To 97
                cboSimeYmd1.Items.Add(CType(ii, String))
            Next
            cboSimeYmd2.Items.Add("0")
            cboSimeYmd3.Items.Add("0")

            ' デフォルトセット
            With cboSimeYmd1
                If chkOyaFl.Checked Then
                    .ReadOnly = False
                    .TabStop = True
                End If
                .SelectedIndex = 0
            End With

            With txtKaisyuCd1
                If chkOyaFl.Checked Then
                    .ReadOnly = False
                    .TabStop = True
                End If
                .Text = ""
                .m_Rm = ""
            End With

            ' Rows 2 and 3 are locked whatever chkOyaFl says, because the week type uses only row
            ' 1.
            With cboSimeYmd2
                .ReadOnly = True
                .TabStop = False
                .SelectedIndex = 0
            End With
            With txtKaisyuCd2
                .ReadOnly = True
                .TabStop = False
                .Text = ""
                .m_Rm = ""
            End With

            With cboSimeYmd3
                .ReadOnly = True
                .TabStop = False
                .SelectedIndex = 0
            End With
            With txtKaisyuCd3
                .ReadOnly = True
                .TabStop = False
                .Text = ""
                .m_Rm = ""
            End With
        Else
            '           締め逐次
            lblKaisyuTudo.Visible = True
            ' In this type only the separate collection code is used. Its text is not cleared
            ' here, so a value loaded just before the switch stays visible.
            With txtKaisyuCdTudo
                If chkOyaFl.Checked Then
                    .ReadOnly = False
                    .TabStop = True
                End If
                .Visible = True
            End With

            ' All three rows hold a single "0" and are locked, since this type uses no closing
            ' days.
            cboSimeYmd1.Items.Clear()
            cboSimeYmd2.Items.Clear()
            cboSimeYmd3.Items.Clear()
            cboSimeYmd1.Items.Add("0")
            cboSimeYmd2.Items.Add("0")
            cboSimeYmd3.Items.Add("0")

            ' デフォルトセット
            With cboSimeYmd1
                .ReadOnly = True
                .TabStop = False
                .SelectedIndex = 0
            End With

            With txtKaisyuCd1
                .ReadOnly = True
                .TabStop = False
                .Text = ""
                .m_Rm = ""
            End With

            With cboSimeYmd2
                .ReadOnly = True
                .TabStop = False
                .SelectedIndex = 0
            End With

            With txtKaisyuCd2
                .ReadOnly = True
                .TabStop = False
                .Text = ""
                .m_Rm = ""
            End With

            With cboSimeYmd3
                .ReadOnly = True
                .TabStop = False
                .SelectedIndex = 0
            End With

            With txtKaisyuCd3
                .ReadOnly = True
                .TabStop = False
                .Text = ""
                .m_Rm = ""
            End With
        End If
    End Sub

    ''' <summary>
    ''' 親コード入力時に下位項目をセット
    ''' </summary>
    ''' <history>
    '''   2019/10/2　作成
    ''' </history>
    Private Sub txtSihskCd_Validated(sender As Object, e As EventArgs) Handles txtSihskCd.Validated
        ' An empty sErrMsg means success; the Finally block treats any text as an error.
        Dim sErrMsg As String = ""

        Try

            ' 親登録中は対象外
            If chkOyaFl.Checked Then GoTo PROC_EXIT
            txtSihskCd.CdCheck()

            ' お相手コード
            If txtSihskCd.Text <> "" Then
                ' A row number of −1 makes the load write to the form controls rather than the
                ' spreadsheet. The return code is ignored; failure is detected only through
                ' sErrMsg.
                ReadOyaIzonKoumoku(txtSihskCd.Text, -1, sErrMsg)
            End If

        Catch ex As Exception
            ' Frame 0 is the current method, so the message ends with this class and method name.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            sErrMsg = ex.Message & vbCrLf & vbCrLf _
                    & sf.GetMethod().ReflectedType.ToString() & vbCrLf _
                    & sf.GetMethod().Name
            GoTo PROC_EXIT

        Finally

            ' エラーが発生したならメッセージを表示して異常終了
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, "仕入先登録",
                       MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' After any error the dialog result is set to Abort, in addition to showing the
                ' message.
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
PROC_EXIT:

    End Sub

    ''' <summary>
    ''' 親コードをインクリメントして入力した際に下位項目の項目をロード
    ''' </summary>
    ''' <param name="PI_OyaCd">データをロード元コード</param>
    ''' <param name="PI_SpdRowNo">ロード先行番号（-1:デフォルトコントロール）</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <remarks>インクリメント時処理</remarks>
    ''' <history>
    '''   2019/10/2　作成
    ''' </history>
    Private Function ReadOyaIzonKoumoku(ByVal PI_OyaCd As String,
                                        ByVal PI_SpdRowNo As Integer,
                                        ByRef PO_ErrMsg As String) As Integer

        ' The result stays −255 unless the code reaches the success line below. Early exits and
        ' exceptions therefore both return −255.
        ReadOyaIzonKoumoku = -255

        Try
            ' The form is disabled with a wait cursor during the lookup. The Finally block
            ' restores both, including after the GoTo exit and after an exception.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            Dim cls_Sirsk As New CLS_M42_Sirsk(gcnnMain)
            ' A non-zero result skips every update; whatever GetOneSirsk left in PO_ErrMsg is what
            ' the caller shows.
            If cls_Sirsk.GetOneSirsk(PI_OyaCd, PO_ErrMsg, MstDef.defFindSiyoKbn.All) <> 0 Then GoTo PROC_EXIT

            If PI_SpdRowNo = -1 Then

                ' デフォルトコントロール更新
                With cls_Sirsk.OyaData

                    ' Setting a radio here runs radSimeTuki_CheckedChanged, which rebuilds the
                    ' combo items and clears the collection codes. That is why closing days and
                    ' codes are written after this Select. If the radio was already checked, no
                    ' event fires and the existing items are reused.
                    Select Case .SIME_TYPE
                        Case genmSimeType.Tuki
                            radSimeTuki.Checked = True
                        Case genmSimeType.Syu
                            radSimeSyu.Checked = True
                        Case Else
                            radSimeTudo.Checked = True
                            txtKaisyuCdTudo.Text = .KAISYU_CD_TUDO
                            txtKaisyuCdTudo.m_Rm = .KAISYU_NM_TUDO
                    End Select

                    ' Each combo is selected by matching the loaded value as a string against the
                    ' items the radio handler just created.
                    FK04_GetComboSelectIndex(cboSimeYmd1,
                                             CType(.SIME_YMD1, String), True, 0, 1)
                    txtKaisyuCd1.Text = .KAISYU_CD1
                    txtKaisyuCd1.m_Rm = .KAISYU_NM1

                    FK04_GetComboSelectIndex(cboSimeYmd2,
                                             CType(.SIME_YMD2, String), True, 0, 1)
                    txtKaisyuCd2.Text = .KAISYU_CD2
                    txtKaisyuCd2.m_Rm = .KAISYU_NM2

                    FK04_GetComboSelectIndex(cboSimeYmd3,
                                             CType(.SIME_YMD3, String), True, 0, 1)
                    txtKaisyuCd3.Text = .KAISYU_CD3
                    txtKaisyuCd3.m_Rm = .KAISYU_NM3


                    ' SIRSK_SYUBETU is used directly as an index. This matches m_listSirskSyubetu,
                    ' where value 0 is at index 0 and value 1 at index 1.
                    cboSirskSyubetu.SelectedIndex = .SIRSK_SYUBETU

                End With

            Else
                ' プライマリスプレッド
                Dim sheet As SheetView = spdMaster.ActiveSheet
                With cls_Sirsk.OyaData
                    ' Column positions in the active sheet are fixed numbers. Codes and numbers go
                    ' in through Value and names through Text, so the sheet layout and these
                    ' indexes must change together.
                    sheet.Cells(PI_SpdRowNo, 44).Value = .SIME_TYPE
                    sheet.Cells(PI_SpdRowNo, 46).Value = .KAISYU_CD_TUDO
                    sheet.Cells(PI_SpdRowNo, 47).Text = .KAISYU_NM_TUDO

                    sheet.Cells(PI_SpdRowNo, 48).Value = .SIME_YMD1
                    sheet.Cells(PI_SpdRowNo, 49).Text = .KAISYU_CD1
                    sheet.Cells(PI_SpdRowNo, 50).Text = .KAISYU_NM1
                    sheet.Cells(PI_SpdRowNo, 51).Value = .SIME_YMD2
                    sheet.Cells(PI_SpdRowNo, 52).Text = .KAISYU_CD2
                    sheet.Cells(PI_SpdRowNo, 53).Text = .KAISYU_NM2
                    sheet.Cells(PI_SpdRowNo, 54).Value = .SIME_YMD3
                    sheet.Cells(PI_SpdRowNo, 55).Text = .KAISYU_CD3
                    sheet.Cells(PI_SpdRowNo, 56).Text = .KAISYU_NM3

                    sheet.Cells(PI_SpdRowNo, 37).Value = .SIRSK_SYUBETU
                    ' The display name is looked up from the list built in MakeSentakuList, so
                    ' that method must have run before a spreadsheet load.
                    sheet.Cells(PI_SpdRowNo, 38).Text = _
                        GetValListNm(m_listSirskSyubetu, .SIRSK_SYUBETU)

                    sheet.Cells(PI_SpdRowNo, 88).Value = .FB_KOZA_SYU
                    sheet.Cells(PI_SpdRowNo, 89).Text = GetValListNm(m_listFbKozaSyu, .FB_KOZA_SYU)

                End With

            End If


            ' 正常終了
            ReadOyaIzonKoumoku = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                    & sf.GetMethod().ReflectedType.ToString() & vbCrLf _
                    & sf.GetMethod().Name

        Finally
            ' The form is re-enabled on every path out of the Try, including a failed lookup.
            Me.Enabled = True
            Me.Cursor = Cursors.Default

        End Try

PROC_EXIT:

    End Function


    ''' <summary>
    ''' 親項目としてステータスを更新する
    ''' </summary>
    ''' <remarks>トランザクション中、親コード入力中以外はFalse</remarks>
    Private Sub SetStatusOyaIzonKoumoku(ByVal PI_IsOya As Boolean)

        ' Two opposite flags let each field below take ReadOnly = Not parent and TabStop = parent
        ' in one line.
        Dim bln_NoOya As Boolean = Not PI_IsOya
        Dim bln_IsOya As Boolean = PI_IsOya

        If PI_IsOya Then

            '*** 親コードは入力無効 ***
            ' 仕入先
            With txtSihskCd
                .ReadOnly = True
                ' A parent record is its own parent, so the parent code field shows this record's
                ' own code and cannot be edited.
                .Text = txtCd.Text
                .TabStop = False
            End With
            ' 締タイプ
            radSimeTuki.Enabled = True
            radSimeSyu.Enabled = True
            radSimeTudo.Enabled = True
            pnlSime.BackColor = Color.Transparent

            chkFbFl.Enabled = True

        Else

            '*** 親コードは入力無効 ***
            ' 仕入先
            With txtSihskCd
                ' Leaving parent mode makes the parent code editable again and clears it along
                ' with its name label.
                .ReadOnly = False
                .Text = ""
                .TabStop = True
            End With

            lblSihskRm.Text = ""
            ' 締タイプ
            radSimeTuki.Enabled = False
            radSimeSyu.Enabled = False
            radSimeTudo.Enabled = False
            pnlSime.BackColor = CtlDef.lockedBackColor

            ' 相殺相手方
            txtSousaiTokskCd.Text = ""
            lblSousaiTokskRm.Text = ""

            ' Outside parent mode the bank-transfer flag and all its account fields are cleared
            ' and their combos reset, so stale values are not kept for a non-parent record.
            chkFbFl.Enabled = False
            chkFbFl.Checked = False
            txtFbBankCd.Text = ""
            txtFbBankNm.Text = ""
            txtFbBankkn.Text = ""
            txtFbSitenCd.Text = ""
            txtFbSitenNm.Text = ""
            txtFbSitenKn.Text = ""
            txtFbKozaNo.Text = ""
            txtFbKozaKn.Text = ""
            FK04_GetComboSelectIndex(cboFbTakoFl, CStr(2), True, 0, 0)
            FK04_GetComboSelectIndex(cboFbTesuryoFl, CStr(0), True, 0, 0)
            txtFbTesuryo.Value = CType(0, Decimal?)
            FK04_GetComboSelectIndex(cboFbFuriHouFl, CStr(0), True, 0, 0)
            txtFbTesuryo.Value = CType(0, Decimal?)
        End If

        ' 逐日の場合は回収条件も入力終了
        txtKaisyuCdTudo.ReadOnly = bln_NoOya
        txtKaisyuCdTudo.TabStop = bln_IsOya

        ' Month and week unlock row 1, and month also unlocks rows 2 and 3. For the per-occurrence
        ' type nothing is changed here, so the rows keep the lock applied by the radio handler.
        If radSimeTuki.Checked = True Or radSimeSyu.Checked = True Then
            ' 月か週の場合は 一行目まで入力
            cboSimeYmd1.ReadOnly = bln_NoOya
            cboSimeYmd1.TabStop = bln_IsOya
            txtKaisyuCd1.ReadOnly = bln_NoOya
            txtKaisyuCd1.TabStop = bln_IsOya

            If radSimeTuki.Checked = True Then
                ' 月の場合は 二行目以降も入力
                cboSimeYmd2.ReadOnly = bln_NoOya
                cboSimeYmd2.TabStop = bln_IsOya
                txtKaisyuCd2.ReadOnly = bln_NoOya
                txtKaisyuCd2.TabStop = bln_IsOya
                cboSimeYmd3.ReadOnly = bln_NoOya
                cboSimeYmd3.TabStop = bln_IsOya
                txtKaisyuCd3.ReadOnly = bln_NoOya
                txtKaisyuCd3.TabStop = bln_IsOya
            End If
        Else
            ' 逐次の場合は入力無効
        End If

        ' These fields follow parent mode for every closing type. Only cboSirskSyubetu also
        ' changes TabStop; the rest change ReadOnly only.
        txtYayoiHjo.ReadOnly = bln_NoOya

        txtBugyoTorisk.ReadOnly = bln_NoOya
        txtDaijinHjo.ReadOnly = bln_NoOya
        txtSousaiTokskCd.ReadOnly = bln_NoOya

        cboSirskSyubetu.ReadOnly = bln_NoOya
        cboSirskSyubetu.TabStop = bln_IsOya

        txtFbBankCd.ReadOnly = bln_NoOya
        txtFbBankNm.ReadOnly = bln_NoOya
        txtFbBankkn.ReadOnly = bln_NoOya
        txtFbSitenCd.ReadOnly = bln_NoOya
        txtFbSitenNm.ReadOnly = bln_NoOya
        txtFbSitenKn.ReadOnly = bln_NoOya
        txtFbKozaNo.ReadOnly = bln_NoOya
        cboFbKozaSyu.ReadOnly = bln_NoOya
        txtFbKozaKn.ReadOnly = bln_NoOya
        cboFbTakoFl.ReadOnly = bln_NoOya
        cboFbTesuryoFl.ReadOnly = bln_NoOya
        txtFbTesuryo.ReadOnly = bln_NoOya
        cboFbFuriHouFl.ReadOnly = bln_NoOya



    End Sub

    ''' <summary>
    ''' 個別項目変更フラグ初期化
    ''' </summary>
    Private Sub InitKobetuModified()
        ' Resetting all flags under the individual-item panel means any Modified flag seen later
        ' reflects only edits made after this call.
        InitContainerModified(pnlKobetuBody)
    End Sub

    ''' <summary>
    ''' コンテナ内部の変更フラグ初期化
    ''' </summary>
    Private Sub InitContainerModified(ByRef PI_Container As Control)
        Dim sErrMsg As String = ""
        Try
            ' Only direct children are scanned. Panels and GroupBoxes are entered by recursion,
            ' but other container types and their contents are left untouched.
            For Each ctlObj As Control In PI_Container.Controls
                Select Case True
                    ' Only these four editor types have their Modified flag reset; any other
                    ' control type is ignored.
                    Case TypeOf ctlObj Is GrapeCity.Win.Editors.GcTextBox
                        CType(ctlObj, GrapeCity.Win.Editors.GcTextBox).Modified = False
                    Case TypeOf ctlObj Is GrapeCity.Win.Editors.GcNumber
                        CType(ctlObj, GrapeCity.Win.Editors.GcNumber).Modified = False
                    Case TypeOf ctlObj Is GrapeCity.Win.Editors.GcDateTime
                        CType(ctlObj, GrapeCity.Win.Editors.GcDateTime).Modified = False
                    Case TypeOf ctlObj Is GrapeCity.Win.Editors.GcComboBox
                        CType(ctlObj, GrapeCity.Win.Editors.GcComboBox).Modified = False
                    Case TypeOf ctlObj Is Panel OrElse TypeOf ctlObj Is GroupBox
                        InitContainerModified(ctlObj)
                End Select
            Next

            ' 正常終了
            GoTo PROC_EXIT

        Catch ex As Exception
            ' An error is shown in a message box and not rethrown, so the caller continues with
            ' some flags possibly left unreset.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            sErrMsg = ex.Message & vbCrLf & vbCrLf _
                    & sf.GetMethod().ReflectedType.ToString() & vbCrLf _
                    & sf.GetMethod().Name
            GoTo PROC_EXIT

        Finally
            If sErrMsg <> "" Then
                MessageBox.Show(sErrMsg, "仕入先登録",
                           MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

PROC_EXIT:
    End Sub

    ''' <summary> 請求データ作成用・文字列を取得する </summary>
    ''' <param name="PI_ShaSimYmd">社内締日付　　（yyyyMMdd形式）</param>
    ''' <param name="PI_ShaFl">得意先　　0:請求締対象　　1:請求締対象外</param>
    ''' <returns>　（ｙｙｙｙ/MM/dd形式）</returns>
    ''' <remarks>未締処理適用</remarks>
    Private Function CreateSeiqSimString(PI_ShaSimYmd As String, PI_ShaFl As Integer) As String
        ' A blank or whitespace-only date gives the fixed "not yet closed" text. Otherwise
        ' characters 1–4, 5–6 and 7–8 are joined with slashes after the prefix.
        If Trim(PI_ShaSimYmd) = "" Then
            CreateSeiqSimString = "最終締切　未締処理"
        ElseIf PI_ShaFl = 1 Then
            ' Both values of PI_ShaFl produce the same text. A string shorter than eight
            ' characters does not raise an error, because Left and Mid return only the characters
            ' available.
            CreateSeiqSimString = "最終締切　" & Strings.Left(PI_ShaSimYmd, 4) & "/" & Mid(PI_ShaSimYmd, 5, 2) & "/" & Mid(PI_ShaSimYmd, 7, 2)
        Else
            CreateSeiqSimString = "最終締切　" & Strings.Left(PI_ShaSimYmd, 4) & "/" & Mid(PI_ShaSimYmd, 5, 2) & "/" & Mid(PI_ShaSimYmd, 7, 2)
        End If
    End Function


End Class

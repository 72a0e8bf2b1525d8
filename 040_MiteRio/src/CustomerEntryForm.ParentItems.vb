' Loads a parent customer's dependent billing fields from the customer master into either the
' single-record controls or one row of spdMaster. It also switches those fields between editable
' and locked for parent and child customers, and clears the Modified flags on the detail panel's
' editors. The remaining functions turn closing dates, billing status and a spread row's closing
' type into display text. SetStatusOyaIzonKoumoku reads the radSimeTuki and radSimeSyu radio state
' to decide which closing fields to toggle, so the closing type must already be shown in those
' radios before it runs. CreateSimeTypeString reads only spread cells addressed by enmCol, so it
' works on whatever ReadOyaIzonKoumoku or other code last wrote into that row.
Option Explicit On

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

	''' <summary>親得意先に依存する項目を読み込み設定する</summary>
	''' <param name="PI_OyaCd">親得意先コード</param>
	''' <param name="PI_SpdRowNo">スプレッドに設定する行No(-1はコントロールに設定)</param>
	''' <param name="PO_ErrMsg">エラーが発生時のメッセージ</param>
	''' <returns>0:正常、0以外:異常</returns>
	Private Function ReadOyaIzonKoumoku(PI_OyaCd As String, PI_SpdRowNo As Integer, ByRef PO_ErrMsg As String) As Integer

		' Starts as -255 and becomes 0 only after every assignment has finished, so an early Exit
		' Try or a caught exception returns -255.
		Dim r_ErrNum As Integer = -255

		Try
			' The form is disabled and the wait cursor shown while the master is read; Finally
			' restores both on success, early exit or exception.
			Me.Enabled = False
			Me.Cursor = Cursors.WaitCursor
            Dim l_ClsToksk As New CLS_M32_Toksk(FK01.gcnnMain)
            '得意先マスタの情報を取得
            If l_ClsToksk.GetOneToksk(PI_OyaCd, PO_ErrMsg, MstDef.defFindSiyoKbn.All) <> 0 Then
                Exit Try
            End If
            '自身の得意先情報の親データ項目をコントロールに設定する
            If PI_SpdRowNo = -1 Then
                With l_ClsToksk.OyaData
					'単一レコード（子）のコントロールに設定する
					FK04.FK04_GetComboSelectIndex(Me.cboNyukinGrpKbn, .NYUKIN_GRP_KBN, True, 0, 1)

					'締め区分,請求締日1,2,3,回収予定日1,2,3,集金予定日
					If .SIME_TYPE = FKDef.genmSimeType.Tuki Then
						radSimeTuki.Checked = True
					ElseIf .SIME_TYPE = FKDef.genmSimeType.Syu Then
						radSimeSyu.Checked = True
					Else
						radSimeTudo.Checked = True
						PerInvoiceCollectionCodeBox.Text = .KAISYU_CD_TUDO
						PerInvoiceCollectionCodeBox.m_Rm = .KAISYU_NM_TUDO
					End If
                    ' The three closing days are converted to strings to match combo items, and
                    ' all three collection codes and names are copied whatever the closing type
                    ' is.
                    FK04.FK04_GetComboSelectIndex(Me.cboSimeYmd1, CStr(.SIME_YMD1), True, 0, 1)
                    txtKaisyuCd1.Text = .KAISYU_CD1
                    txtKaisyuCd1.m_Rm = .KAISYU_NM1
                    FK04.FK04_GetComboSelectIndex(Me.cboSimeYmd2, CStr(.SIME_YMD2), True, 0, 1)
                    txtKaisyuCd2.Text = .KAISYU_CD2
                    txtKaisyuCd2.m_Rm = .KAISYU_NM2
                    FK04.FK04_GetComboSelectIndex(Me.cboSimeYmd3, CStr(.SIME_YMD3), True, 0, 1)
                    txtKaisyuCd3.Text = .KAISYU_CD3
                    txtKaisyuCd3.m_Rm = .KAISYU_NM3
					'請求起算日
                    FK04.FK04_GetComboSelectIndex(Me.cboChuketM, Strings.Left(.CHUKET_MD, 2), True, 0, 1)
                    FK04.FK04_GetComboSelectIndex(Me.cboChuketD, Strings.Right(.CHUKET_MD, 2), True, 0, 1)
                    txtChuketKaisyuCd.Text = .CHUKET_KAISYU_CD
                    txtChuketKaisyuCd.m_Rm = .CHUKET_KAISYU_NM
					'本来請求起算日
                    FK04.FK04_GetComboSelectIndex(Me.cboHonketM, Strings.Left(.HONKET_MD, 2), True, 0, 1)
                    FK04.FK04_GetComboSelectIndex(Me.cboHonketD, Strings.Right(.HONKET_MD, 2), True, 0, 1)
                    txtHonketKaisyuCd.Text = .HONKET_KAISYU_CD
                    txtHonketKaisyuCd.m_Rm = .HONKET_KAISYU_NM

                    ' The stored code is used directly as the item index, so the combo items must
                    ' be in code order: a TOKSK_SYUBETU of 2 selects the third item.
                    cboTokskSyubetu.SelectedIndex = CInt(.TOKSK_SYUBETU)
                    _sealPrintCombo.SelectedIndex = CInt(.SEK_PRN_FL)
                    ''自動引き落としデータ
                    txtIraininNm.Text = .IRAININ_NM.Trim()
                    ' Only a value of 1 checks the box. A JIDO_HIKI_KOZA_FL of 0 checks the
                    ' account-code radio, and any other value just unchecks it.
                    AutoDebitRequiredCheck.Checked = (.JIDO_HIKI_YOUHI = 1)
                    radJidoHikiKozaFl_KozaCd.Checked = .JIDO_HIKI_KOZA_FL = 0
                    txtJidoBankCd.Text = .JIDO_BANK_CD.Trim()
                    txtJidoBankNm.Text = .JIDO_BANK_NM.Trim()
                    txtJidoSitenCd.Text = .JIDO_SITEN_CD.Trim()
                    txtJidoSitenNm.Text = .JIDO_SITEN_NM.Trim()
                    ' The ordinary-account radio is checked only when JIDO_KOZA_SYU equals
                    ' genmKozaSyu.Futu.
                    radJidoKozaSyu_Futu.Checked = .JIDO_KOZA_SYU = FKDef.genmKozaSyu.Futu
                    txtJidoKozaNo.Text = .JIDO_KOZA_NO.Trim()
                    txtJidoMeigi.Text = .JIDO_MEIGI.Trim()
                End With
            Else
                '複数レコードの行に設定
                Dim l_Sheet As FarPoint.Win.Spread.SheetView = Me.spdMaster.ActiveSheet
                With l_ClsToksk.OyaData
					' Code columns receive raw values through Value, and the matching name columns
					' receive text, so each row shows both without a lookup.
					l_Sheet.Cells(PI_SpdRowNo, enmCol.NyukinGrpKbn).Value = .NYUKIN_GRP_KBN
					l_Sheet.Cells(PI_SpdRowNo, enmCol.SimeType).Value = .SIME_TYPE
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.KaisyuCdTudo).Value = .KAISYU_CD_TUDO
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.KaisyuNmTudo).Text = .KAISYU_NM_TUDO
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.SimeYmd1).Value = .SIME_YMD1
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.KaisyuCd1).Text = .KAISYU_CD1
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.KaisyuNm1).Text = .KAISYU_NM1
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.SimeYmd2).Value = .SIME_YMD2
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.KaisyuCd2).Text = .KAISYU_CD2
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.KaisyuNm2).Text = .KAISYU_NM2
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.SimeYmd3).Value = .SIME_YMD3
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.KaisyuCd3).Text = .KAISYU_CD3
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.KaisyuNm3).Text = .KAISYU_NM3
                    ' In the spread the month-day values are stored unsplit, as the original
                    ' four-character text.
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.ChuketMd).Text = .CHUKET_MD
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.ChuketKaisyuCd).Text = .CHUKET_KAISYU_CD
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.ChuketKaisyuNm).Text = .CHUKET_KAISYU_NM
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.HonketMd).Text = .HONKET_MD
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.HonketKaisyuCd).Text = .HONKET_KAISYU_CD
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.HonketKaisyuNm).Text = .HONKET_KAISYU_NM

                    ' The spread branch also updates these two form combos, so they show the most
                    ' recently read row.
                    cboTokskSyubetu.SelectedIndex = CInt(.TOKSK_SYUBETU)
                    _sealPrintCombo.SelectedIndex = CInt(.SEK_PRN_FL)

                    ' The display names for customer type, seal print flag and account kind are
                    ' looked up from the MDL_M32_Main lists by code, next to the raw value.
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.TokskSyubetu).Value = .TOKSK_SYUBETU
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.TokskSyubetuNm).Text =
                                            MstDef.GetValListNm(MDL_M32_Main.m_listTokskSyubetu, CInt(.TOKSK_SYUBETU))
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.SekPrnFl).Value = .SEK_PRN_FL
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.SekPrnFlNm).Text =
                                           MstDef.GetValListNm(MDL_M32_Main.m_listSekPrnFl, CInt(.SEK_PRN_FL))
                    ''自動引き落としデータ
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.IraininNm).Text = .IRAININ_NM.Trim()
                    ' Stores True or False, not the raw flag, so the cell holds True only for a
                    ' flag of 1.
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.JidoHikiYouhi).Value = (.JIDO_HIKI_YOUHI = 1)
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.JidoHikiKozaFl).Value = .JIDO_HIKI_KOZA_FL
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.JidoBankCd).Text = .JIDO_BANK_CD
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.JidoBankNm).Text = .JIDO_BANK_NM
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.JidoSitenCd).Text = .JIDO_SITEN_CD
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.JidoSitenNm).Text = .JIDO_SITEN_NM
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.JidoKozaSyu).Value = .JIDO_KOZA_SYU
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.JidoKozaSyuNm).Text =
                                            MstDef.GetValListNm(MDL_M32_Main.m_listJidoKozaSyu, CInt(.JIDO_KOZA_SYU))
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.JidoKozaNo).Text = .JIDO_KOZA_NO.Trim()
                    l_Sheet.Cells(PI_SpdRowNo, enmCol.JidoMeigi).Text = .JIDO_MEIGI.Trim()
                End With
            End If
            ' Reached only when every assignment in the chosen branch completed without an
            ' exception.
            r_ErrNum = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message carries the exception
            ' text plus this class and method name.
            Dim stack As New System.Diagnostics.StackTrace
            Dim stackFrame As System.Diagnostics.StackFrame = stack.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stackFrame.GetMethod.ReflectedType.ToString & vbCrLf & stackFrame.GetMethod.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
        End Try
        Return r_ErrNum
    End Function

    ''' <summary>
    ''' True unlocks every parent-dependent field, and False locks them. ReadOnly and TabStop are
    ''' always set as a pair from opposite flags, so locked fields are also skipped by the Tab key.
    ''' </summary>
    Private Sub SetStatusOyaIzonKoumoku(PI_IsOya As Boolean)
        Dim IsReadOnly As Boolean = Not PI_IsOya
        Dim IsTabStop As Boolean = PI_IsOya

        If PI_IsOya Then
            '親
            BillingCustomerCodeBox.ReadOnly = True
            BillingCustomerCodeBox.Text = txtCd.Text
            BillingCustomerCodeBox.TabStop = False
            cboNyukinGrpKbn.ReadOnly = False
            cboNyukinGrpKbn.TabStop = True

            radSimeTuki.Enabled = True
            radSimeSyu.Enabled = True
            radSimeTudo.Enabled = True
            pnlSime.BackColor = Color.Transparent
        Else
            '子
            BillingCustomerCodeBox.ReadOnly = False
            BillingCustomerCodeBox.Text = ""
            BillingCustomerCodeBox.TabStop = True
            lblSeqskRm.Text = ""
            cboNyukinGrpKbn.ReadOnly = True
            cboNyukinGrpKbn.TabStop = False

            radSimeTuki.Enabled = False
            radSimeSyu.Enabled = False
            radSimeTudo.Enabled = False
            ' The radios are locked through Enabled, so the panel behind them is given the locked
            ' color to look like the other read-only fields.
            pnlSime.BackColor = CtlDef.lockedBackColor
            '子はクリアする(現場確認)
            txtYsn_t_day.Text = ""              '請求予算相殺予定日
            txtYsn_t_gak.Value = 0              '請求予算相殺予定額
            txtYsn_r_day.Text = ""              '請求履行相殺済日
            txtYsn_r_gak.Value = 0              '請求履行相殺済額
            txtSousaiSirskCd.Text = ""          '相殺仕入先コード
            lblSousaiSirskRm.Text = ""          '相殺仕入先略称
        End If
        PerInvoiceCollectionCodeBox.ReadOnly = IsReadOnly
		PerInvoiceCollectionCodeBox.TabStop = IsTabStop

		'回収日１の時、請求締日１、回収方法１、請求締日２、回収方法２、請求締日３、回収方法３を入力可
		If (radSimeTuki.Checked Or radSimeSyu.Checked) Then
			cboSimeYmd1.ReadOnly = IsReadOnly
			cboSimeYmd1.TabStop = IsTabStop
			txtKaisyuCd1.ReadOnly = IsReadOnly
			txtKaisyuCd1.TabStop = IsTabStop

			If (radSimeTuki.Checked) Then
				cboSimeYmd2.ReadOnly = IsReadOnly
				cboSimeYmd2.TabStop = IsTabStop
				txtKaisyuCd2.ReadOnly = IsReadOnly
				txtKaisyuCd2.TabStop = IsTabStop
				cboSimeYmd3.ReadOnly = IsReadOnly
				cboSimeYmd3.TabStop = IsTabStop
				txtKaisyuCd3.ReadOnly = IsReadOnly
				txtKaisyuCd3.TabStop = IsTabStop
			End If

			cboChuketM.ReadOnly = IsReadOnly
			cboChuketM.TabStop = IsTabStop
			cboChuketD.ReadOnly = IsReadOnly
			cboChuketD.TabStop = IsTabStop
			txtChuketKaisyuCd.ReadOnly = IsReadOnly
			txtChuketKaisyuCd.TabStop = IsTabStop
			cboHonketM.ReadOnly = IsReadOnly
			cboHonketM.TabStop = IsTabStop
			cboHonketD.ReadOnly = IsReadOnly
			cboHonketD.TabStop = IsTabStop
			txtHonketKaisyuCd.ReadOnly = IsReadOnly
			txtHonketKaisyuCd.TabStop = IsTabStop
		End If

        txtYsn_t_day.ReadOnly = IsReadOnly
        txtYsn_t_day.TabStop = IsTabStop
        txtYsn_t_gak.ReadOnly = IsReadOnly
        txtYsn_t_gak.TabStop = IsTabStop
        txtYsn_r_day.ReadOnly = IsReadOnly
        txtYsn_r_day.TabStop = IsTabStop
        txtYsn_r_gak.ReadOnly = IsReadOnly
        txtYsn_r_gak.TabStop = IsTabStop

        ' These four fields get only ReadOnly, so their TabStop setting is left as it was.
        YayoiSubsidiaryText.ReadOnly = IsReadOnly
        txtBugyoTorisk.ReadOnly = IsReadOnly
        TreasurySubsidiaryText.ReadOnly = IsReadOnly
        txtSousaiSirskCd.ReadOnly = IsReadOnly

        cboTokskSyubetu.ReadOnly = IsReadOnly
        cboTokskSyubetu.TabStop = IsTabStop
        _sealPrintCombo.ReadOnly = IsReadOnly
        _sealPrintCombo.TabStop = IsTabStop
        cboTesuuryoFl.ReadOnly = IsReadOnly
        cboTesuuryoFl.TabStop = IsTabStop
        txtTegataSite.ReadOnly = IsReadOnly
        txtTegataSite.TabStop = IsTabStop
        BankAccountCodeBox.ReadOnly = IsReadOnly
        BankAccountCodeBox.TabStop = IsTabStop

        txtIraininNm.ReadOnly = IsReadOnly
        txtIraininNm.TabStop = IsTabStop
        ' The checkbox and radio groups cannot be ReadOnly, so they are locked through Enabled and
        ' marked with the locked background color.
        AutoDebitRequiredCheck.Enabled = Not IsReadOnly
        If IsReadOnly Then
            AutoDebitRequiredCheck.BackColor = CtlDef.lockedBackColor
        Else
            AutoDebitRequiredCheck.BackColor = Color.Transparent
        End If
        radJidoHikiKozaFl_KozaCd.Enabled = Not IsReadOnly
        radJidoHikiKozaFl_Toksk.Enabled = Not IsReadOnly
        If IsReadOnly Then
            pnlJidoHikiKozaFl.BackColor = CtlDef.lockedBackColor
        Else
            pnlJidoHikiKozaFl.BackColor = Color.Transparent
        End If

        txtJidoBankCd.ReadOnly = IsReadOnly
        txtJidoBankCd.TabStop = IsTabStop
        txtJidoBankCd.ReadOnly = IsReadOnly
        txtJidoBankCd.TabStop = IsTabStop
        txtJidoBankNm.ReadOnly = IsReadOnly
        txtJidoBankNm.TabStop = IsTabStop
        txtJidoSitenCd.ReadOnly = IsReadOnly
        txtJidoSitenCd.TabStop = IsTabStop
        txtJidoSitenNm.ReadOnly = IsReadOnly
        txtJidoSitenNm.TabStop = IsTabStop
        radJidoKozaSyu_Toza.Enabled = Not IsReadOnly
        radJidoKozaSyu_Futu.Enabled = Not IsReadOnly
        If IsReadOnly Then
            pnlJidoKozaSyu.BackColor = CtlDef.lockedBackColor
        Else
            pnlJidoKozaSyu.BackColor = Color.Transparent
        End If
        txtJidoKozaNo.ReadOnly = IsReadOnly
        txtJidoKozaNo.TabStop = IsTabStop
        txtJidoMeigi.ReadOnly = IsReadOnly
        txtJidoMeigi.TabStop = IsTabStop
    End Sub

    ''' <summary>
	''' 画面上詳細に配置されているコントロールを初期値化する
	''' </summary>
	Private Sub InitKobetuModified()
		' Only the editors inside pnlKobetuBody, including nested panels and group boxes, have
		' their Modified flag cleared.
		InitContainerModified(pnlKobetuBody)

	End Sub

	''' <summary>
	''' 指定コンテナ内のコントロールを初期値化する
	''' </summary>
	''' <param name="PI_Container">対象コンテナ</param>
	Private Sub InitContainerModified(ByRef PI_Container As Control)
		Dim l_ErrMsg As String = ""

		Try
			' Select Case True runs the first matching case. The four GrapeCity editor types are
			' reset, Panel and GroupBox are searched recursively, and any other control type,
			' including other containers, is skipped.
			For Each r_Ctl As Control In PI_Container.Controls
				Select Case True
					Case TypeOf r_Ctl Is GrapeCity.Win.Editors.GcTextBox
						CType(r_Ctl, GrapeCity.Win.Editors.GcTextBox).Modified = False

					Case TypeOf r_Ctl Is GrapeCity.Win.Editors.GcNumber
						CType(r_Ctl, GrapeCity.Win.Editors.GcNumber).Modified = False

					Case TypeOf r_Ctl Is GrapeCity.Win.Editors.GcDateTime
						CType(r_Ctl, GrapeCity.Win.Editors.GcDateTime).Modified = False

					Case TypeOf r_Ctl Is GrapeCity.Win.Editors.GcComboBox
						CType(r_Ctl, GrapeCity.Win.Editors.GcComboBox).Modified = False

					Case TypeOf r_Ctl Is Panel OrElse TypeOf r_Ctl Is GroupBox
						InitContainerModified(r_Ctl)

				End Select
			Next
		Catch ex As Exception
			Dim stack As New System.Diagnostics.StackTrace
			Dim stackFrame As System.Diagnostics.StackFrame = stack.GetFrame(0)
            l_ErrMsg = ex.Message & vbCrLf & vbCrLf & stackFrame.GetMethod.ReflectedType.ToString & vbCrLf & stackFrame.GetMethod.Name
        Finally
            ' An exception stops the loop where it happened, and the message is shown to the user
            ' rather than returned to the caller.
            If l_ErrMsg <> "" Then
                MessageBox.Show(l_ErrMsg, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
	End Sub

	'''<summary>
	''' 最終請求締、状態を表示用の文字列にする
	''' </summary>
	''' <param name="PI_SeiqSimYmd">請求締YMD</param>
	''' <param name="PI_SeiqFl">請求フラグ</param>
	''' <returns>請求締文字列</returns>
    Private Function CreateSeiqSimString(PI_SeiqSimYmd As String, PI_SeiqFl As Integer) As String
        Dim r_Str As String

        ' Blank or whitespace-only input shows the not-yet-closed text. Otherwise the value is
        ' read as YYYYMMDD and shown as YYYY/MM/DD.
        If Trim(PI_SeiqSimYmd) = "" Then
            r_Str = "最終締切" & "　" & "未締処理"
        Else
            Dim l_Year As String = Strings.Left(PI_SeiqSimYmd, 4)
            Dim l_Month As String = Mid(PI_SeiqSimYmd, 5, 2)
            Dim l_Day As String = Mid(PI_SeiqSimYmd, 7, 2)
            ' A flag of 1 means the invoice has been issued, and any other value is shown as not
            ' issued.
            If PI_SeiqFl = 1 Then
                r_Str = "最終締切" & "　" & l_Year & "/" & l_Month & "/" & l_Day & " " & "請求書発行済み"
            Else
                r_Str = "最終締切" & "　" & l_Year & "/" & l_Month & "/" & l_Day & " " & "請求書未発行"
            End If
        End If

        Return r_Str
    End Function

    '''<summary>
    ''' 最終請求確定処理日を表示用の文字列にする
    ''' </summary>
    ''' <param name="PI_SeiqSimYmd">請求確定処理YMD</param>
    ''' <returns>請求締文字列</returns>
    Private Function CreateSeiqKakuteiString(PI_SeiqSimYmd As String) As String
        Dim r_Str As String

        ' A blank value shows the unconfirmed text. Otherwise the YYYYMMDD value is reformatted as
        ' YYYY/MM/DD, the same way as in CreateSeiqSimString.
        If Trim(PI_SeiqSimYmd) = "" Then
            r_Str = "最終請求確定" & "　" & "未確定"
        Else
            Dim l_Year As String = Strings.Left(PI_SeiqSimYmd, 4)
            Dim l_Month As String = Mid(PI_SeiqSimYmd, 5, 2)
            Dim l_Day As String = Mid(PI_SeiqSimYmd, 7, 2)

            r_Str = "最終請求確定" & "　" & l_Year & "/" & l_Month & "/" & l_Day
        End If

        Return r_Str
    End Function

    ''' <summary>
    ''' Builds a one-line summary of a spread row's closing type, closing days and collection codes,
    ''' all read from the row's cells.
    ''' </summary>
    Private Function CreateSimeTypeString(PI_Row As Integer) As String

        Dim r_Str_Type As String
        Dim r_WeekSimeStr As String = ""

        With Me.spdMaster.ActiveSheet
            ' CInt of an empty cell value gives 0, so a blank closing type falls through to the
            ' per-invoice text.
            If CInt(.Cells(PI_Row, enmCol.SimeType).Value) = FKDef.genmSimeType.Tuki Then
                r_Str_Type = "月締 "
                ' The format string pads the day text right-aligned to two characters, for example
                ' "5" becomes " 5".
                r_Str_Type &= "締１=" & String.Format("{0, 2}", .Cells(PI_Row, enmCol.SimeYmd1).Text) & "日締め 回収方法:" & .Cells(PI_Row, enmCol.KaisyuCd1).Text
                '締め2
                If CInt(.Cells(PI_Row, enmCol.SimeYmd2).Value) <> 0 Then
                    r_Str_Type &= "/締２=" & String.Format("{0, 2}", .Cells(PI_Row, enmCol.SimeYmd2).Text) & "日締め 回収方法:" & .Cells(PI_Row, enmCol.KaisyuCd2).Text
                End If
                '締め3
                If CInt(.Cells(PI_Row, enmCol.SimeYmd3).Value) <> 0 Then
                    r_Str_Type &= "/締３=" & String.Format("{0, 2}", .Cells(PI_Row, enmCol.SimeYmd3).Text) & "日締め 回収方法:" & .Cells(PI_Row, enmCol.KaisyuCd3).Text
                End If

            ElseIf CInt(.Cells(PI_Row, enmCol.SimeType).Value) = FKDef.genmSimeType.Syu Then
                r_Str_Type = "週締 "
                ' Besides returning text, the weekly branch also overwrites the lblSetumei help
                ' label.
                lblSetumei.Text = "【締日】リストから選択してください。91=月曜、92=火曜、93=水曜、94=木曜、95=金曜、96=土曜、97=日曜です"

                ' Codes 91 to 97 map to Monday through Sunday. Any other code leaves the weekday
                ' name empty, but the raw code is still printed.
                Select Case .Cells(PI_Row, enmCol.SimeYmd1).Text
                    Case "91"
                        r_WeekSimeStr = "月曜"
                    Case "92"
                        r_WeekSimeStr = "火曜"
                    Case "93"
                        r_WeekSimeStr = "水曜"
                    Case "94"
                        r_WeekSimeStr = "木曜"
                    Case "95"
                        r_WeekSimeStr = "金曜"
                    Case "96"
                        r_WeekSimeStr = "土曜"
                    Case "97"
                        r_WeekSimeStr = "日曜"
                End Select
                r_Str_Type &= String.Format("{0, 2}", .Cells(PI_Row, enmCol.SimeYmd1).Text) & r_WeekSimeStr & "締め 回収方法:" & .Cells(PI_Row, enmCol.KaisyuCd1).Text
            Else
                ' The per-invoice text shows only the per-invoice collection code. No closing days
                ' are listed.
                r_Str_Type = "都度請求 回収方法:" & .Cells(PI_Row, enmCol.KaisyuCdTudo).Text
            End If

        End With

        Return r_Str_Type

    End Function

End Class

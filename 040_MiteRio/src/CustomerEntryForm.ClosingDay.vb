' Drives part of the customer entry form. Radio-button and check-box handlers lock, unlock and
' reset dependent inputs. A background worker runs the customer master update and then moves to
' the list or detail panel. Fixed code/label lists are loaded into shared module lists that fill
' combo boxes. The closing-day type radios rebuild and lock the closing-date and collection
' fields, and validating the billing-customer code loads values that depend on it. The option
' handler marks the form as edited only while the mode label reads "修正", and the worker's
' completion handler undoes the disabled state, wait cursor and progress display.
Option Explicit On

Imports COM.FM.LornefenFk

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

#Region " 変数宣言 "

    '対象

#End Region


#Region " 外貨計算無フラグ | 地銀振込優先フラグ | 地銀継続引落区分 | 時間外割増無フラグ   変更時 "

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''      ラジオボタン   変更時 </summary>
    ''' --------------------------------------------------------------------------------
    Private Sub radSiyoOn_CheckedChanged(sender As Object, e As EventArgs) Handles radGaikoku_No.CheckedChanged, radJidoHikiKozaFl_KozaCd.CheckedChanged, AutoDebitRequiredCheck.CheckedChanged
            ' One handler serves two radio buttons and a check box, so it branches first on the
            ' sender's type and then on which control raised the event.
            If TypeOf sender Is Ctl_ColorRadio Then
                If DirectCast(sender, Ctl_ColorRadio) Is radGaikoku_No Then     '外国利用フラグ
                    If CType(sender, Ctl_ColorRadio).Checked = True Then
                        ' When the "no foreign currency" option is checked, the currency code is
                        ' forced to JPY and locked out of editing and tab order. Unchecking
                        ' unlocks it but leaves JPY in place.
                        txtTukaCd.Text = "JPY"
                        txtTukaCd.ReadOnly = True
                        txtTukaCd.TabStop = False
                    Else
                        txtTukaCd.ReadOnly = False
                        txtTukaCd.TabStop = True
                    End If
                ElseIf DirectCast(sender, Ctl_ColorRadio) Is radJidoHikiKozaFl_KozaCd Then   '自動引落用　口座区分
                    ' her is True while the "set on customer" account option is checked. It drives
                    ' all six auto-debit bank fields at once.
                    Dim her As Boolean
                    If CType(sender, Ctl_ColorRadio).Checked = True Then
                        her = True
                    Else
                        her = False
                    End If
                    Dim pc() As Ctl_GcColorText = {txtJidoBankCd, txtJidoBankNm, txtJidoSitenCd, txtJidoSitenNm _
                        , txtJidoKozaNo, txtJidoMeigi}
                    ' Checked locks each bank field, removes it from the tab order and blanks it.
                    ' Unchecked unlocks the fields but keeps whatever text they hold.
                    For i As Integer = 0 To pc.Count - 1
                        pc(i).ReadOnly = her
                        pc(i).TabStop = Not her
                        If her = True Then
                            pc(i).Text = ""
                        End If
                    Next i
                End If
            ElseIf DirectCast(sender, Ctl_ColorCheck) Is AutoDebitRequiredCheck Then  '自動引落用　要否フラグ
                Dim bfl As Boolean = AutoDebitRequiredCheck.Checked
            End If

            '更新後処理
            If lblMode.Text = "修正" Then
                SubChangeMode(MyMode.KobetuEditChanged)
            End If
    End Sub

#End Region

#Region " 得意先マスタ　更新処理 "

    '' -----------------------------------------------------------------
    ''' <summary>
    '''     得意先マスタ　更新処理実行</summary>
    ''' -----------------------------------------------------------------
    Private Sub bgWorkerKousin_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkerKousin.DoWork
        ' rtn collects any exception text so that the Finally block can show it once.
        Dim rtn As String = ""
        Try
            ' e.Result is preset to -255 so that if KousinToksk throws, the completion handler
            ' still receives -255 and treats the run as failed.
            e.Result = -255
            Dim nRtn As Integer = -255

            '処理実行
            nRtn = KousinToksk()

            '処理結果をe.Resultに返す
            e.Result = nRtn

        Catch ex As Exception
            ' The StackTrace is built inside this handler, so frame 0 is this handler itself. The
            ' message names this form type and bgWorkerKousin_DoWork, not the method that threw.
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            rtn = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If rtn <> "" Then
                ' The exception is caught and shown here, so RunWorkerCompleted still runs, with
                ' e.Result left at -255.
                MessageBox.Show(rtn, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    Private Sub bgWorkerKousin_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorkerKousin.ProgressChanged

    End Sub

    Private Sub bgWorkerKousin_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkerKousin.RunWorkerCompleted
        Dim rtn As String = ""
        Try
            ' A result of -255 (preset value or exception) sends the form to the top screen
            ' through FK01_FncToTopGamenEx. Any other value counts as done, and the form returns
            ' to the list panel when m_curTaisyo is 0, otherwise to the detail panel.
            If CInt(e.Result) = -255 Then
                ' rtn is passed into the call, and whatever text it holds afterwards is displayed
                ' by the Finally block below.
                Call FK01_FncToTopGamenEx(Me.Handle, rtn)
            Else
                Select Case m_curTaisyo
                    Case 0  '対象:一覧
                        Call ShowItiranPanel()
                    Case Else
                        Call ShowKobetuPanel("")
                End Select
            End If

        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            rtn = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            ' These resets sit in Finally so the form is re-enabled, the cursor restored and the
            ' progress animation stopped even when the branch above throws.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()
            If rtn <> "" Then
                MessageBox.Show(rtn, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

#End Region

#Region " 選択リスト作成 "

    '''----------------------------------------------------------------------------------
    '''     選択リスト作成
    '''----------------------------------------------------------------------------------
    Private Sub MakeSentakuList()
        ' One v is reassigned before every Add. Each entry takes the value and nm set just before
        ' its Add.
        Dim v As MstDef.gtypValList

        '得意先種別
        With MDL_M32_Main.m_listTokskSyubetu
            .Clear()
            v.value = CStr(0) : v.nm = "通常得意先" : .Add(v)
            v.value = CStr(1) : v.nm = "自社" : .Add(v)
        End With
        '税処理フラグ
        With MDL_M32_Main.m_listTaxProcFl
            .Clear()
            v.value = CStr(0) : v.nm = "請求時外税" : .Add(v)
            v.value = CStr(1) : v.nm = "伝票毎外税" : .Add(v)
            v.value = CStr(2) : v.nm = "伝票毎内税" : .Add(v)
            v.value = CStr(3) : v.nm = "伝票明細毎外税" : .Add(v)
            ' The "no tax calculation" entry uses code 9 rather than 4, so code ranges cannot be
            ' assumed contiguous.
            v.value = CStr(9) : v.nm = "税計算なし" : .Add(v)
        End With
        '税計算方法
        With MDL_M32_Main.m_listTaxHsuFl
            .Clear()
            v.value = CStr(0) : v.nm = "切り捨て" : .Add(v)
            v.value = CStr(1) : v.nm = "切り上げ" : .Add(v)
            v.value = CStr(2) : v.nm = "四捨五入" : .Add(v)
        End With
        '金額端数区分
        With MDL_M32_Main.m_listKngHsuFl
            .Clear()
            v.value = CStr(0) : v.nm = "切り捨て" : .Add(v)
            v.value = CStr(1) : v.nm = "切り上げ" : .Add(v)
            v.value = CStr(2) : v.nm = "四捨五入" : .Add(v)
        End With
        '売上単価種類
        With MDL_M32_Main.m_listTkaSyurui
            .Clear()
            v.value = CStr(0) : v.nm = "標準売上単価" : .Add(v)
            v.value = CStr(1) : v.nm = "売上単価1" : .Add(v)
            v.value = CStr(2) : v.nm = "売上単価2" : .Add(v)
            v.value = CStr(3) : v.nm = "売上単価3" : .Add(v)
            v.value = CStr(4) : v.nm = "売上単価4" : .Add(v)
        End With
        '納品書印刷フラグ
        With MDL_M32_Main.m_listNhnPrnFl
            .Clear()
            v.value = CStr(0) : v.nm = "不要" : .Add(v)
            v.value = CStr(1) : v.nm = "売上伝票タイプ" : .Add(v)
            v.value = CStr(2) : v.nm = "請求書タイプ" : .Add(v)
        End With
        '即伝発行フラグ
        With MDL_M32_Main.m_listSokudenFl
            .Clear()
            v.value = CStr(0) : v.nm = "伝票機能による" : .Add(v)
            v.value = CStr(1) : v.nm = "即伝発行" : .Add(v)
        End With
        'ｿｰﾄｲﾝｸﾞｼｰﾄ印刷フラグ
        With MDL_M32_Main.m_listSekPrnFl
            .Clear()
            v.value = CStr(0) : v.nm = "不要" : .Add(v)
            v.value = CStr(1) : v.nm = "標準" : .Add(v)
        End With
        '手数料負担区分
        With MDL_M32_Main.m_listTesuuryoFl
            .Clear()
            v.value = CStr(0) : v.nm = "当方" : .Add(v)
            v.value = CStr(1) : v.nm = "先方" : .Add(v)
        End With
        'シーケンス使用フラグ
        With MDL_M32_Main.m_listSeqSiyoKbn
            .Clear()
            ' Entries are added in display order, not code order. Here 1 comes before 0, so a
            ' combo filled from this list shows "use" first.
            v.value = CStr(1) : v.nm = "使用する" : .Add(v)
            v.value = CStr(0) : v.nm = "使用しない" : .Add(v)
        End With
        '使用停止区分
        With MDL_M32_Main.m_listSiyoKbn
            .Clear()
            ' Display order is 1, 2, 0, so the first entry is code 1 and code 0 comes last.
            v.value = CStr(1) : v.nm = "使用する" : .Add(v)
            v.value = CStr(2) : v.nm = "売上停止" : .Add(v)
            v.value = CStr(0) : v.nm = "使用しない" : .Add(v)
        End With
        '自動引落時　口座区分
        With MDL_M32_Main.m_listJidoHikiKozaFl
            .Clear()
            ' String literals give the same values as CStr(0) and CStr(1) in the other lists.
            v.value = "0" : v.nm = "取引口座を使用" : .Add(v)
            v.value = "1" : v.nm = "得意先で設定" : .Add(v)
        End With
        '自動引落用　口座種類
        With MDL_M32_Main.m_listJidoKozaSyu
            .Clear()
            ' Code 2 is listed before code 1, so the first combo entry is code 2.
            v.value = CStr(2) : v.nm = "当座" : .Add(v)
            v.value = CStr(1) : v.nm = "普通" : .Add(v)
        End With
    End Sub

    ''' <summary>
    '''     コンボボックス要素設定</summary>
    ''' <param name="PI_List"></param>
    ''' <param name="PO_Cbo"></param>
    Private Sub SetComboItem(ByRef PI_List As List(Of MstDef.gtypValList), ByRef PO_Cbo As Ctl_GcColorCombo)
        ' The combo is emptied and then refilled in list order, with nm as the text and value as
        ' the code. An empty list leaves an empty combo.
        PO_Cbo.Items.Clear()
        For i As Integer = 0 To PI_List.Count - 1
            PO_Cbo.AddList(PI_List(i).nm, PI_List(i).value)
        Next
    End Sub

#End Region

#Region " 締日コントロール   変更時 "

    ''' <summary>
    ''' Switching radios raises CheckedChanged once for the button being unchecked and once for the
    ''' one being checked. The Checked guard below lets only the newly checked button run the body.
    ''' </summary>
    Private Sub radSimeTuki_CheckedChanged(sender As Object, e As EventArgs) Handles radSimeTuki.CheckedChanged, radSimeSyu.CheckedChanged, radSimeTudo.CheckedChanged

        'CHECKEDのときのみ処理を実行するように修正（不動産対応）
        If CType(sender, RadioButton).Checked = True Then
            Dim i As Integer

            ' Monthly closing: cboSimeYmd1 gets 1 to 27 plus "99" (28 items), and cboSimeYmd2 and
            ' cboSimeYmd3 get 0 to 27 plus "99" (29 items each).
            If radSimeTuki.Checked = True Then

                '締日種別0：月毎
                lblKaisyuTudo.Visible = False
                With PerInvoiceCollectionCodeBox
                    .Text = ""
                    .Visible = False
                End With
                cboSimeYmd1.Items.Clear()
                cboSimeYmd2.Items.Clear()
                cboSimeYmd3.Items.Clear()
                For i = 1 To 27
                    cboSimeYmd1.Items.Add(CStr(i))
                Next
                cboSimeYmd1.Items.Add("99")
                For i = 0 To 27
                    cboSimeYmd2.Items.Add(CStr(i))
                    cboSimeYmd3.Items.Add(CStr(i))
                Next
                cboSimeYmd2.Items.Add("99")
                cboSimeYmd3.Items.Add("99")
                '締日1
                With cboSimeYmd1
                    ' Fields are unlocked only when ParentCheck is checked. Otherwise their
                    ' ReadOnly and TabStop states are left as they were, but their values are
                    ' still reset.
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    ' Count - 1 selects the last item. With 28 items that is index 27, so the
                    ' first closing day defaults to "99", while closing days 2 and 3 default to
                    ' "0" at index 0.
                    .SelectedIndex = .Items.Count - 1
                End With
                '回収月1
                With txtKaisyuCd1
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    ' The collection code text and its m_Rm value are cleared together so that the
                    ' two stay in step.
                    .Text = ""
                    .m_Rm = ""
                End With
                '締日2
                With cboSimeYmd2
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .SelectedIndex = 0
                End With
                '回収月2
                With txtKaisyuCd2
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .Text = ""
                    .m_Rm = ""
                End With
                '締日3
                With cboSimeYmd3
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .SelectedIndex = 0
                End With
                '回収月3
                With txtKaisyuCd3
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .Text = ""
                    .m_Rm = ""
                End With
                '中決定  回収月
                With cboChuketM
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    ' The middle and final collection month and day combos are reset to their
                    ' first item. Their items are not rebuilt in this handler.
                    .SelectedIndex = 0
                End With
                '中決定  回収日
                With cboChuketD
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .SelectedIndex = 0
                End With
                '中決定  回収月コンボ
                With txtChuketKaisyuCd
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .Text = ""
                    .m_Rm = ""
                End With
                '本決定  回収月
                With cboHonketM
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .SelectedIndex = 0
                End With
                '本決定  回収日
                With cboHonketD
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .SelectedIndex = 0
                End With
                '本決定  回収月コンボ
                With txtHonketKaisyuCd
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .Text = ""
                    .m_Rm = ""
                End With
            ElseIf radSimeSyu.Checked = True Then

                '締日種別1：個別
                lblKaisyuTudo.Visible = False
                With PerInvoiceCollectionCodeBox
                    .Text = ""
                    .Visible = False
                End With

                cboSimeYmd1.Items.Clear()
                cboSimeYmd2.Items.Clear()
                cboSimeYmd3.Items.Clear()
                For i = 91 To 97
                    cboSimeYmd1.Items.Add(CStr(i))
                Next
                cboSimeYmd2.Items.Add("0")
                cboSimeYmd3.Items.Add("0")
                '締日1
                With cboSimeYmd1
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .SelectedIndex = 0
                End With
                '回収月1
                With txtKaisyuCd1
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .Text = ""
                    .m_Rm = ""
                End With
                '締日2
                With cboSimeYmd2
                    ' In this mode closing day 2 and collection 2 are always locked, whatever the
                    ' state of ParentCheck.
                    .ReadOnly = True
                    .TabStop = False
                    .SelectedIndex = 0
                End With
                '回収月2
                With txtKaisyuCd2
                    .ReadOnly = True
                    .TabStop = False
                    .Text = ""
                    .m_Rm = ""
                End With
                '締日3
                With cboSimeYmd3
                    ' Closing day 3 and collection 3 are locked on the same rule as closing day 2.
                    .ReadOnly = True
                    .TabStop = False
                    .SelectedIndex = 0
                End With
                '回収月3
                With txtKaisyuCd3
                    .ReadOnly = True
                    .TabStop = False
                    .Text = ""
                    .m_Rm = ""
                End With
                '中決定  回収月
                With cboChuketM
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .SelectedIndex = 0
                End With
                '中決定  回収日
                With cboChuketD
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .SelectedIndex = 0
                End With
                '中決定  回収月コンボ
                With txtChuketKaisyuCd
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .Text = ""
                    .m_Rm = ""
                End With
                '本決定  回収月
                With cboHonketM
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .SelectedIndex = 0
                End With
                '本決定  回収日
                With cboHonketD
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .SelectedIndex = 0
                End With
                '本決定  回収月コンボ
                With txtHonketKaisyuCd
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .Text = ""
                    .m_Rm = ""
                End With

            Else
                '締日種別0：月毎と1：個別以外の処理　不動産用
                lblKaisyuTudo.Visible = True
                With PerInvoiceCollectionCodeBox
                    If ParentCheck.Checked = True Then
                        .ReadOnly = False
                        .TabStop = True
                    End If
                    .Visible = True
                End With
                '締日1
                cboSimeYmd1.Items.Clear()
                cboSimeYmd2.Items.Clear()
                cboSimeYmd3.Items.Clear()
                ' Every closing-day combo holds only "0" in this mode, so each SelectedIndex = 0
                ' below selects "0".
                cboSimeYmd1.Items.Add("0")
                cboSimeYmd2.Items.Add("0")
                cboSimeYmd3.Items.Add("0")

                ' Here every closing-day and collection field is locked and cleared, regardless of
                ' ParentCheck.
                cboSimeYmd1.ReadOnly = True
                cboSimeYmd1.TabStop = False
                cboSimeYmd1.SelectedIndex = 0
                '回収月1
                txtKaisyuCd1.ReadOnly = True
                txtKaisyuCd1.TabStop = False
                txtKaisyuCd1.Text = ""
                txtKaisyuCd1.m_Rm = ""
                '締日2
                cboSimeYmd2.ReadOnly = True
                cboSimeYmd2.TabStop = False
                cboSimeYmd2.SelectedIndex = 0
                '回収月2
                txtKaisyuCd2.ReadOnly = True
                txtKaisyuCd2.TabStop = False
                txtKaisyuCd2.Text = ""
                txtKaisyuCd2.m_Rm = ""
                '締日3
                cboSimeYmd3.ReadOnly = True
                cboSimeYmd3.TabStop = False
                cboSimeYmd3.SelectedIndex = 0
                '回収月3
                txtKaisyuCd3.ReadOnly = True
                txtKaisyuCd3.TabStop = False
                txtKaisyuCd3.Text = ""
                txtKaisyuCd3.m_Rm = ""

                '中決定  回収月
                cboChuketM.ReadOnly = True
                cboChuketM.TabStop = False
                cboChuketM.SelectedIndex = 0
                '中決定  回収日
                cboChuketD.ReadOnly = True
                cboChuketD.TabStop = False
                cboChuketD.SelectedIndex = 0
                '中決定  回収月コンボ
                txtChuketKaisyuCd.ReadOnly = True
                txtChuketKaisyuCd.TabStop = False
                txtChuketKaisyuCd.Text = ""
                txtChuketKaisyuCd.m_Rm = ""


                '本決定  回収月
                cboHonketM.ReadOnly = True
                cboHonketM.TabStop = False
                cboHonketM.SelectedIndex = 0
                '本決定  回収日
                cboHonketD.ReadOnly = True
                cboHonketD.TabStop = False
                cboHonketD.SelectedIndex = 0
                '本決定  回収月コンボ
                txtHonketKaisyuCd.ReadOnly = True
                txtHonketKaisyuCd.TabStop = False
                txtHonketKaisyuCd.Text = ""
                txtHonketKaisyuCd.m_Rm = ""
            End If
        End If
    End Sub

#End Region

#Region " シーケンスコード   入力後処理 "

    ''' <summary>
    ''' Runs after the billing-customer code box passes validation and loads the values that depend
    ''' on the entered code.
    ''' </summary>
    Private Sub txtSeqskCd_Validated(sender As Object, e As EventArgs) Handles BillingCustomerCodeBox.Validated

        Dim rtn As String = ""
        Try

            ' When ParentCheck is checked the handler returns at once. The Finally block still
            ' runs, re-enabling the form and restoring the cursor, and rtn is empty, so no message
            ' appears.
            If ParentCheck.Checked = True Then
                Return
            End If

            ' The form is disabled with a wait cursor while the code is checked and read. The
            ' Finally block restores both whatever happens.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' CdCheck runs first. The dependent values are read only when the box is not empty,
            ' and -1 and rtn are passed with the code.
            BillingCustomerCodeBox.CdCheck()
            '2018/01/11 ｼｰｹﾝｽコード入力時に親子関係をチェックする位置に設置
            If BillingCustomerCodeBox.Text <> "" Then
                '' 親のシーケンスコードから子の値を読み込み
                Call ReadOyaIzonKoumoku(BillingCustomerCodeBox.Text, -1, rtn)    'Ver2.1.7
            End If

        Catch ex As Exception
            ' Frame 0 is this handler, so the message names this form and txtSeqskCd_Validated
            ' rather than the method that failed.
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            rtn = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            If rtn <> "" Then
                ' Any text in rtn, whether from the read or from an exception, is shown and then
                ' DialogResult is set to Abort. On a form shown with ShowDialog, this closes the
                ' form.
                MessageBox.Show(rtn, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub

#End Region

End Class

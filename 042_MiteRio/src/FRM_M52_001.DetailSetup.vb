' Holds the detail-screen setup and event handling of a product registration form. A background
' worker calls KousinHin; its completion handler either goes back to the top screen or re-shows
' the list or individual panel, depending on the result code and m_curTaisyo. MakeSentakuList
' fills the member value/name lists, and SetComboItem copies one such list into a combo in list
' order, so list order is combo index order. Other handlers set numeric digit ranges, move focus
' on Enter between price fields, and lock or unlock the accounting-subject fields. The checkbox
' handlers finish by calling SubChangeMode so the form's edit mode follows each toggle.
Imports FarPoint.Win.Spread
Imports GrapeCity.Win.Editors
Partial Public Class FRM_M52_001
    Inherits FRM_COM01_001

#Region "メンバー"

#End Region

    'Windows フォーム デザイナーで必要です。

#Region "バックグラウンドワーカー"

    ' ----------------------------------------------------------------------------
    ' 機能　　: 登録・更新バックグラウンドワーカー
    ' 備考　　:
    ' 　　　　：
    ' ----------------------------------------------------------------------------
    Private Sub bgWorkerKousin_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorkerKousin.DoWork
        Try
            ' The result is preset to -255 so that if KousinHin throws, the caught exception
            ' leaves -255 in place, and the completion handler reads that as a failure.
            e.Result = -255
            Dim ret As Integer = -255

            ret = KousinHin()

            ' Whatever KousinHin returns is passed on unchanged; only -255 is treated specially on
            ' completion.
            e.Result = ret
            Return

        Catch ex As Exception
            Return
        End Try
    End Sub

    Private Sub bgWorkerKousin_ProgressChanged(sender As Object, e As ComponentModel.ProgressChangedEventArgs) Handles bgWorkerKousin.ProgressChanged
        Return
    End Sub

    'ワーカー完了時
    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkerKousin.RunWorkerCompleted
        ' BasyoID is passed empty to the top-screen call, and it is also reused to hold the error
        ' text when this handler itself throws.
        Dim BasyoID As String = ""
        Try
            ' -255 is either the preset from DoWork or a KousinHin return of that value; both lead
            ' back to the top screen instead of redrawing a panel.
            If CInt(e.Result) = -255 Then
                FK01.FK01_FncToTopGamenEx(Me.Handle, BasyoID)
            Else
                ' m_curTaisyo decides which view is rebuilt after a successful update: the list
                ' panel, or the individual panel with an empty argument.
                If m_curTaisyo = enmTaisyo.Itiran Then
                    ShowItiranPanel()
                Else
                    ShowKobetuPanel("")
                End If
            End If

        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            BasyoID = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            ' The Finally block runs on success and on failure, so the form is re-enabled, the
            ' cursor reset and the progress animation stopped in every case before any message is
            ' shown.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Me.Ani_ProgressRev1.EndDsp()

            If Not BasyoID = "" Then
                MessageBox.Show(BasyoID, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

#End Region

#Region "初期処理"
    Private Sub MakeSentakuList()
        Dim tmpValList As gtypValList
        Dim tmpKazeiList As List(Of CLS_M01_Kazei.gtypKazeiHd) = New List(Of CLS_M01_Kazei.gtypKazeiHd)
        Dim wsWhere As String = ""
        Dim tmpCbo As Ctl_GcColorCombo = New Ctl_GcColorCombo
        Dim ii As Integer
        Dim tmpList As List(Of gtypValList)

        ' tmpList is only another reference to the member list, so Clear and Add here change
        ' m_listKngHsuFl itself; the same holds for each later assignment of tmpList.
        tmpList = m_listKngHsuFl
        tmpList.Clear()
        ' tmpValList is a reused structure; each Add stores the value/name pair it holds at that
        ' moment, so reassigning both fields before each Add is what keeps the entries distinct.
        tmpValList.value = CStr(0)
        tmpValList.nm = "切り捨て"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(1)
        tmpValList.nm = "切り上げ"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(2)
        tmpValList.nm = "四捨五入"
        tmpList.Add(tmpValList)

        '掛率可否フラグ
        tmpList = m_listKakerituYouhi
        tmpList.Clear()
        tmpValList.value = CStr(0)
        tmpValList.nm = "不要"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(1)
        tmpValList.nm = "必要"
        tmpList.Add(tmpValList)

        '在庫管理有無
        tmpList = m_listZaikoYouhi
        tmpList.Clear()
        tmpValList.value = CStr(0)
        tmpValList.nm = "不要"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(1)
        tmpValList.nm = "必要"
        tmpList.Add(tmpValList)

        'メニュー.標準単価格納方法(MST.STAKA_HOU)
        tmpList = m_listTanaHou
        ' Values here do not follow list position: 12 sits at index 2, 21 at index 3 and 3 at
        ' index 4, so code that selects by value must map value to index, as GetValListIdx does
        ' elsewhere.
        tmpList.Clear()
        tmpValList.value = CStr(0)
        tmpValList.nm = "標準原価"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(1)
        tmpValList.nm = "最終仕入"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(12)
        tmpValList.nm = "倉庫別移動平均"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(21)
        tmpValList.nm = "ﾛｯﾄ原価"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(3)
        tmpValList.nm = "在庫単価"
        tmpList.Add(tmpValList)

        '原価算出方法
        tmpList = m_listGenkaHou
        tmpList.Clear()
        tmpValList.value = CStr(0)
        tmpValList.nm = "標準原価"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(1)
        tmpValList.nm = "最終仕入"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(12)
        tmpValList.nm = "倉庫別移動平均"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(21)
        tmpValList.nm = "ﾛｯﾄ原価"
        tmpList.Add(tmpValList)

        '指定単価選択
        tmpList = m_listTankaFl
        tmpList.Clear()
        tmpValList.value = CStr(0)
        tmpValList.nm = "0:数量"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(1)
        tmpValList.nm = "1:ケース"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(2)
        tmpValList.nm = "2:重量"
        tmpList.Add(tmpValList)

        '課税率（売上、仕入）
        m_listKazeiUri.Clear()
        m_listKazeiSir.Clear()
        ' Fills tmpKazeiList from the tax master using the empty where clause; the rows are added
        ' in the order GetMstLst returns them.
        Call m_clsKazei.GetMstLst(tmpKazeiList, False, wsWhere, True)
        For ii = 0 To tmpKazeiList.Count() - 1
            If tmpKazeiList(ii).ZEIBUN = 1 Then
                tmpList = m_listKazeiUri
            ElseIf tmpKazeiList(ii).ZEIBUN = 2 Then
                tmpList = m_listKazeiSir
            End If
            tmpValList.value = tmpKazeiList(ii).KAZEI
            tmpValList.nm = tmpKazeiList(ii).KAZEI_RM
            tmpList.Add(tmpValList)

        Next
        tmpList = m_listLotFl
        tmpList.Clear()
        tmpValList.value = CStr(0)
        tmpValList.nm = "通常"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(1)
        tmpValList.nm = "ﾛｯﾄ"
        tmpList.Add(tmpValList)

        tmpList = m_listJurHissuFl
        tmpList.Clear()
        tmpValList.value = CStr(0)
        tmpValList.nm = "数量単価"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(1)
        tmpValList.nm = "重量単価"
        tmpList.Add(tmpValList)

        '使用区分
        tmpList = m_listSiyoKbn
        tmpList.Clear()
        ' Value 1 (使用する) is placed first, so combo index 0 means "use" and index 1 means "do not
        ' use", the reverse of value order.
        tmpValList.value = CStr(1)
        tmpValList.nm = "使用する"
        tmpList.Add(tmpValList)
        tmpValList.value = CStr(0)
        tmpValList.nm = "使用しない"
        tmpList.Add(tmpValList)

    End Sub

    ' ----------------------------------------------------------------------------
    ' 機能  : 複数名称ありコンボにアイテム設定
    ' 返り値: 
    ' 機能説: 
    ' 備考  : 
    ' ----------------------------------------------------------------------------
    Private Sub SetComboItem(ByRef PI_List As List(Of gtypValList), ByRef PO_Cbo As Ctl_GcColorCombo)
        Dim ii As Integer
        ' The combo is cleared first, so calling this again replaces its items rather than
        ' appending to them.
        PO_Cbo.Items.Clear()

        For ii = 0 To PI_List.Count() - 1
            ' Each entry is added with its display name first and its code value second, keeping
            ' the list's order.
            PO_Cbo.AddList(PI_List(ii).nm, PI_List(ii).value)
        Next

    End Sub

#End Region

#Region "Modifiedの初期化処理"
    ' ----------------------------------------------------------------------------
    ' 機能  : 個別パネルのModifiedをfalseにする
    ' 返り値: 
    ' 機能説: 
    ' 備考  : 
    ' ----------------------------------------------------------------------------
    Private Sub InitKobetuModified()
        ' Resets the change flags of every editor under the individual-entry body panel, so later
        ' Modified checks see only edits made after this call.
        Call InitModifiedOnContainer(pnlKobetuBody)
    End Sub

    ' ----------------------------------------------------------------------------
    ' 機能  : コンテナ内のModifiedを初期化
    ' 返り値: 
    ' 機能説: 
    ' 備考  : 
    ' ----------------------------------------------------------------------------
    Private Sub InitModifiedOnContainer(ByRef PI_Container As Control)
        Dim ctl As Control

        ' Only direct children are visited at each level; the method calls itself for Panel and
        ' GroupBox children to reach nested editors.
        For Each ctl In PI_Container.Controls
            ' TypeOf also matches subclasses, so custom controls derived from these GrapeCity
            ' editors are reset as well.
            If TypeOf ctl Is GrapeCity.Win.Editors.GcTextBox Then
                CType(ctl, GrapeCity.Win.Editors.GcTextBox).Modified = False
            ElseIf TypeOf ctl Is GrapeCity.Win.Editors.GcNumber Then
                CType(ctl, GrapeCity.Win.Editors.GcNumber).Modified = False
            ElseIf TypeOf ctl Is GrapeCity.Win.Editors.GcDateTime Then
                CType(ctl, GrapeCity.Win.Editors.GcDateTime).Modified = False
            ElseIf TypeOf ctl Is GrapeCity.Win.Editors.GcComboBox Then
                CType(ctl, GrapeCity.Win.Editors.GcComboBox).Modified = False
            ElseIf TypeOf ctl Is System.Windows.Forms.Panel OrElse TypeOf ctl Is System.Windows.Forms.GroupBox Then
                InitModifiedOnContainer(ctl)
            End If
        Next

    End Sub

#End Region

    ' ----------------------------------------------------------------------------
    ' 機能  : 桁数設定
    ' 返り値: 
    ' 機能説: 
    ' 備考  : 
    ' ----------------------------------------------------------------------------
    Private Sub SetMaxMinValueKeta()
        '桁数は若めに設定
        With txtHiriSur
            ' In each With block the input digit count matches the digits of orgMaxValue: 999999
            ' has six digits and takes SetInputFields(6, 0, ...).
            .orgMaxValue = 999999
            .orgMinValue = 0
            .SetDisplayFields(0, ",")
            .SetInputFields(6, 0, "")
        End With
        '桁数はマスタから取ってくる
        With txtTaniJur
            .orgMaxValue = 9999999
            .orgMinValue = 0
            ' Decimal places come from gKetaJUR_SYOSU_DISP for both display and input, so the
            ' integer part stays at seven digits (max 9999999) whatever the decimal setting is.
            .SetDisplayFields(gKetaJUR_SYOSU_DISP, ",")
            .SetInputFields(7, gKetaJUR_SYOSU_DISP, "")
        End With
        '桁数は若めに設定
        With txtLeadTime
            .orgMaxValue = 9999
            .orgMinValue = 0
            .SetDisplayFields(0, ",")
            .SetInputFields(4, 0, "")
        End With


        ' Gathering the price fields in one list lets the loop below give all of them the same
        ' nine-digit range and the same decimal count from gKetaTANKA_SYOSU_DISP.
        Dim listTanka As List(Of Ctl_GcColorNum) = New List(Of Ctl_GcColorNum)
        '--------------------------------------------------
        ' 単価関連項目
        '--------------------------------------------------
        listTanka.Add(txtHgenTnkNuki)               '@１原単価（抜）
        listTanka.Add(txtHgenCaseTnkNuki)           '@１原ケース単価（抜）

        listTanka.Add(txtHuriTnkNuki)               '@２仕入単価／振替（抜）
        listTanka.Add(txtHuriTnkKomi)               '@２仕入単価／振替（込）
        listTanka.Add(txtHuriCaseTnkNuki)           '@２仕入ケース単価／振替（抜）
        listTanka.Add(txtHuriCaseTnkKomi)           '@２仕入ケース単価／振替（込）

        listTanka.Add(txtUriTnk1_Nuki)              '@３売単価①（抜）
        listTanka.Add(txtUriTnk1_Komi)              '@３売単価①（込）
        listTanka.Add(txtUriTnk2_Nuki)              '@３売単価②（抜）
        listTanka.Add(txtUriTnk2_Komi)              '@３売単価②（込）
        listTanka.Add(txtUriTnk3_Nuki)              '@３売単価③（抜）
        listTanka.Add(txtUriTnk3_Komi)              '@３売単価③（込）
        listTanka.Add(txtUriTnk4_Nuki)              '@３売単価④（抜）
        listTanka.Add(txtUriTnk4_Komi)              '@３売単価④（込）

        listTanka.Add(txtHsirTnkNuki)               '@４必須伝票仕入単価（抜）
        listTanka.Add(txtHsirTnkKomi)               '@４必須伝票仕入単価（込）
        listTanka.Add(txtHsirCaseTnkNuki)           '@４必須伝票仕入ケース単価（抜）
        listTanka.Add(txtHsirCaseTnkKomi)           '@４必須伝票仕入ケース単価（込）

        listTanka.Add(txtJurHgenTnkNuki)            '重量単価用の商品単価項目
        listTanka.Add(txtJurHuriTnkNuki)            '重量単価用の商品単価項目
        listTanka.Add(txtJurHuriTnkKomi)            '重量単価用の商品単価項目
        listTanka.Add(txtJurUriTnk1_Nuki)
        listTanka.Add(txtJurUriTnk1_Komi)
        listTanka.Add(txtJurUriTnk2_Nuki)
        listTanka.Add(txtJurUriTnk2_Komi)
        listTanka.Add(txtJurUriTnk3_Nuki)
        listTanka.Add(txtJurUriTnk3_Komi)
        listTanka.Add(txtJurUriTnk4_Nuki)
        listTanka.Add(txtJurUriTnk4_Komi)
        listTanka.Add(txtJurHsirTnkNuki)
        listTanka.Add(txtJurHsirTnkKomi)

        listTanka.Add(txtZaikoTnkNuki)
        listTanka.Add(txtZaikoCaseTnkNuki)
        For ii As Integer = 0 To listTanka.Count() - 1
            With listTanka(ii)
                ' 999999999 has nine digits, matching the 9 passed to SetInputFields; changing one
                ' without the other makes them disagree.
                .orgMaxValue = 999999999
                .orgMinValue = 0
                .SetDisplayFields(gKetaTANKA_SYOSU_DISP, ",")
                .SetInputFields(9, gKetaTANKA_SYOSU_DISP, "")
            End With
        Next

    End Sub

#Region "現在編集中の行を表示する処理"

    ' ----------------------------------------------------------------------------
    ' 機能  : 現在編集中行のカレントコード＆名称SET
    ' 返り値: 
    ' 機能説: 
    ' 備考  : 
    ' ----------------------------------------------------------------------------
    Private Sub SetCurrentName(PI_Row As Integer)

        ' Builds the caption by joining the text of columns 3, 4 and 5 of the given row on the
        ' active sheet, separated by single spaces.
        lblCurrentName.Text = spdMaster.ActiveSheet.Cells(PI_Row, 3).Text & " " & spdMaster.ActiveSheet.Cells(PI_Row, 4).Text & " " & spdMaster.ActiveSheet.Cells(PI_Row, 5).Text


    End Sub

#End Region

    ''' <summary>
    ''' Shared by four unit-name combos: the trimmed text of whichever combo was validated is copied
    ''' into txtTaniNm and then written back, so the combo and txtTaniNm end up with the same
    ''' trimmed value.
    ''' </summary>
    Private Sub cboTaniNm_Validated(sender As Object, e As EventArgs) Handles cboTaniNm.Validated, cboJurTaniNm.Validated, cboItiranTaniNm.Validated, cboCaseTaniNm.Validated
        Dim cbo As GcComboBox = CType(sender, GcComboBox)
        txtTaniNm.Text = Trim(cbo.Text)
        cbo.Text = txtTaniNm.Text
    End Sub

    Private Sub cboTaniNm_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboTaniNm.KeyPress, cboJurTaniNm.KeyPress, cboItiranTaniNm.KeyPress, cboCaseTaniNm.KeyPress
        Dim cbo As GcComboBox = CType(sender, GcComboBox)
        ' A full-width space opens or closes the dropdown instead of being typed; marking it
        ' handled keeps it out of the text.
        If e.KeyChar = "　" Then
            e.Handled = True
            ' This cast requires every attached combo to be a Ctl_GcColorCombo, not just a
            ' GcComboBox.
            Dim colorCbo As Ctl_GcColorCombo = CType(sender, Ctl_GcColorCombo)
            colorCbo.DroppedDown = Not colorCbo.DroppedDown
        End If
    End Sub

    Private Sub txtDateNum_KeyDown(sender As Object, e As KeyEventArgs) Handles txtHgenTnkNuki.KeyDown, txtHsirCaseTnkKomi.KeyDown, txtHsirTnkKomi.KeyDown, txtUriTnk4_Komi.KeyDown, txtUriTnk3_Komi.KeyDown, txtUriTnk2_Komi.KeyDown, txtUriTnk1_Komi.KeyDown, txtHuriCaseTnkKomi.KeyDown, txtHuriTnkKomi.KeyDown, txtHsirCaseTnkNuki.KeyDown, txtHsirTnkNuki.KeyDown, txtUriTnk4_Nuki.KeyDown, txtUriTnk3_Nuki.KeyDown, txtUriTnk2_Nuki.KeyDown, txtUriTnk1_Nuki.KeyDown, txtHuriCaseTnkNuki.KeyDown, txtHuriTnkNuki.KeyDown, txtHgenCaseTnkNuki.KeyDown, txtZaikoCaseTnkNuki.KeyDown, txtZaikoTnkNuki.KeyDown, txtJurUriTnk4_Komi.KeyDown, txtJurUriTnk3_Komi.KeyDown, txtJurUriTnk2_Komi.KeyDown, txtJurUriTnk1_Komi.KeyDown, txtJurUriTnk4_Nuki.KeyDown, txtJurUriTnk3_Nuki.KeyDown, txtJurUriTnk2_Nuki.KeyDown, txtJurUriTnk1_Nuki.KeyDown, txtJurHsirTnkKomi.KeyDown, txtJurHuriTnkKomi.KeyDown, txtJurHsirTnkNuki.KeyDown, txtJurHuriTnkNuki.KeyDown, txtJurHgenTnkNuki.KeyDown
        ' Enter is handled only while no dropdown is open, so Enter inside an open dropdown keeps
        ' its normal behaviour.
        If Not CtlDef.GetCustomControlIsDroppedDown(sender) AndAlso e.KeyCode = Keys.Enter Then
            Select Case Me.ActiveControl.Name
                Case "txtZaikoTnkNuki"
                    ' From the per-unit stock price, focus goes to txtHgenCaseTnkNuki when the
                    ' case stock price field is visible, otherwise straight to txtNm1.
                    If Not txtZaikoCaseTnkNuki.Visible Then
                        e.Handled = True
                        Me.ActiveControl = txtNm1
                    Else
                        e.Handled = True
                        Me.ActiveControl = txtHgenCaseTnkNuki
                    End If
                Case "txtZaikoCaseTnkNuki"
                    e.Handled = True
                    Me.ActiveControl = txtNm1
                Case Else
                    e.Handled = True
                    ' All other price fields move to the next control in tab order, wrapping
                    ' around and including nested controls; e.Handled stops any further Enter
                    ' processing.
                    Me.SelectNextControl(CType(sender, Control), True, True, True, True)
            End Select
        End If
    End Sub

    ' ----------------------------------------------------------------------------
    ' 機能  : 倉庫登録処理
    ' 返り値: 
    ' 機能説: 
    ' 備考  : 
    ' ----------------------------------------------------------------------------
    Private Sub btnSoukoTouroku_Click(sender As Object, e As EventArgs) Handles btnSoukoTouroku.Click
        Dim wst_ErrMsg As String = ""
        Try

            '倉庫登録画面起動


            Dim frmK19 As New FRM_FK19

            ' The warehouse registration dialog is modal, so this handler waits until it closes
            ' and then disposes it.
            frmK19.ShowDialog(Me)
            frmK19.Dispose()

        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            ' The message joins the exception text with the declaring type and method name of the
            ' current stack frame.
            wst_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If Not wst_ErrMsg = "" Then
                MessageBox.Show(wst_ErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    Private Sub txtSoukoCd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSoukoCd.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' When the selected inventory-management item's Tag equals 1, a warehouse code is
            ' required, so Enter only moves on once the code is non-empty.
            If CInt(cboZaikoYouhi.SelectedItem.Tag) = 1 Then
                If Not txtSoukoCd.Text = "" Then
                    Me.SelectNextControl(txtSoukoCd, True, True, True, True)
                Else

                    'F4キーを強制的にｾｯﾄして、参照呼出し
                    txtSoukoCd.ShowSansyo(New System.Windows.Forms.KeyEventArgs(Keys.F4))
                End If
            Else
                Me.SelectNextControl(txtSoukoCd, True, True, True, True)
            End If
            Return
        End If
    End Sub

    Private Sub btnJokenSyosai_Click(sender As Object, e As EventArgs) Handles btnJokenSyosai.Click
        ' A height of 20 marks the collapsed state. Expanding grows both header panels by
        ' m_grpSyosaiHeight minus 20; if m_grpSyosaiHeight were 120, each panel would grow by 100,
        ' and collapsing takes back the same amount.
        If grpJokenSyosai.Height = 20 Then
            grpJokenSyosai.Height = m_grpSyosaiHeight
            pnlItiranHead.Height += m_grpSyosaiHeight - 20
            pnlItiranJoken.Height += m_grpSyosaiHeight - 20
        Else
            grpJokenSyosai.Height = 20
            pnlItiranHead.Height -= m_grpSyosaiHeight - 20
            pnlItiranJoken.Height -= m_grpSyosaiHeight - 20
        End If
    End Sub

#Region "端数処理相殺科目可否フラグＣｈｅｃｋ時の処理"
    Private Sub chkSyokeihiFl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSyokeihiFl.CheckedChanged

        ' When checked, the three subject-code fields become editable. Inventory management is
        ' forced to value 0 (不要) and locked, and the warehouse code is cleared, so a checked row
        ' never keeps a warehouse.
        If chkSyokeihiFl.Checked Then
            '来月未収・未払科目
            txtYayoiKariKmk.ReadOnly = False
            txtYayoiKariKmk.TabStop = True
            txtBugyoKariKmk.ReadOnly = False
            txtBugyoKariKmk.TabStop = True
            'ver3.00-260の対応-------------------------------------------------
            txtDaijinKariKmk.ReadOnly = False
            txtDaijinKariKmk.TabStop = True
            '------------------------------------------------------------------
            chkKariHjoFl.Enabled = True
            chkKariHjoFl.BackColor = Color.Transparent
            ' GetValListIdx turns value 0 into its list index, because combo items are selected by
            ' position and not by code.
            Me.cboZaikoYouhi.SelectedIndex = GetValListIdx(m_listZaikoYouhi, CStr(0))
            Me.cboZaikoYouhi.ReadOnly = True
            cboZaikoYouhi.TabStop = False
            '倉庫クリア
            txtSoukoCd.Text = ""
        Else
            '来月未収・未払科目
            txtYayoiKariKmk.Text = ""
            txtYayoiKariKmk.ReadOnly = True
            txtYayoiKariKmk.TabStop = False
            txtBugyoKariKmk.Text = ""
            txtBugyoKariKmk.ReadOnly = True
            txtBugyoKariKmk.TabStop = False
            'ver3.00-260の対応-------------------------------------------------
            txtDaijinKariKmk.Text = ""
            txtDaijinKariKmk.ReadOnly = True
            txtDaijinKariKmk.TabStop = False
            '------------------------------------------------------------------
            chkKariHjoFl.Enabled = False
            ' Setting Checked to False raises no CheckedChanged event when the box is already
            ' unchecked, so the explicit call below is still needed to clear and lock the
            ' sub-account fields.
            chkKariHjoFl.Checked = False
            chkKariHjoFl.BackColor = CtlDef.lockedBackColor
            Me.cboZaikoYouhi.ReadOnly = False
            cboZaikoYouhi.TabStop = True
        End If
        'チェックイベント処理
        Call chkKariHjoFl_CheckedChanged(chkKariHjoFl, Nothing)

        '行変更のロジック変更のため参照モードに変えるタイミング要注意
        Call SubChangeMode(MyMode.KobetuEditChanged)

    End Sub
#End Region

#Region "仮□(仮)科目可否フラグCheck時の処理"
    Private Sub chkKariHjoFl_CheckedChanged(sender As Object, e As EventArgs) Handles chkKariHjoFl.CheckedChanged
        ' Checked makes the three sub-account fields editable and reachable by Tab; unchecked
        ' clears them, makes them read-only and removes them from the tab order.
        If chkKariHjoFl.Checked Then
            '来月未収・未払科目
            txtYayoiKariHjo.ReadOnly = False
            txtYayoiKariHjo.TabStop = True
            txtBugyoKariHjo.ReadOnly = False
            txtBugyoKariHjo.TabStop = True
            'ver3.00-260の対応-------------------------------------------------
            txtDaijinKariHjo.ReadOnly = False
            txtDaijinKariHjo.TabStop = True
            '------------------------------------------------------------------
        Else
            '来月未収・未払科目（補助）
            txtYayoiKariHjo.Text = ""
            txtYayoiKariHjo.ReadOnly = True
            txtYayoiKariHjo.TabStop = False
            txtBugyoKariHjo.Text = ""
            txtBugyoKariHjo.ReadOnly = True
            txtBugyoKariHjo.TabStop = False
            'ver3.00-260の対応-------------------------------------------------
            txtDaijinKariHjo.Text = ""
            txtDaijinKariHjo.ReadOnly = True
            txtDaijinKariHjo.TabStop = False
            '------------------------------------------------------------------
        End If

        '行変更のロジック変更のため参照モードに変えるタイミング要注意
        Call SubChangeMode(MyMode.KobetuEditChanged)


    End Sub
#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components created by the designer are released only on an explicit dispose, not during
        ' finalization, before the base form releases its own resources.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class

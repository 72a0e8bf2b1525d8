' Places one shared edit control over the active cell of the spdMaster grid and writes its value
' back into the sheet. SetEditor reads the shared position m_curRow and m_curCol and picks the
' editor for that column: a text, number, date, master-code or combo control. For text and number
' editors it copies input limits from the matching single-record control. CellUpdateFromEditor
' compares the editor with the cell, writes back any change, marks the row in m_chgCol and updates
' dependent columns. HideEditor runs that write-back before hiding the editor, and
' SetLineBackColor styles rows whose column 1 is true.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread

Imports System.Data.SqlClient

Partial Public Class CustomerEntryForm
    Inherits FRM_COM01_001

    'グリッドアクティブセル行列番号

    '入力中コントロール

    '変更列　内部管理列のクラス変数

    '略称列のクラス変数

    Private Sub SetEditor()
        'グリッドセル位置へのコントロール配置

        Dim blnEditable As Boolean

        ' SpdComm decides editability from the cell's state. A cell that cannot be edited leaves
        ' m_curEditor as Nothing, which makes HideEditor and CellUpdateFromEditor return at once.
        With spdMaster
            blnEditable = SpdComm.GetCellState_Editable(.ActiveSheet, m_curRow, m_curCol)
        End With

        If blnEditable = False Then
            m_curEditor = Nothing
            Exit Sub
        End If

        Select Case m_curCol
            Case 2
                ' The code column is editable only while column 115 of the row is blank. Once
                ' column 115 holds text, no editor is assigned and the code cannot be changed in
                ' the grid.
                If spdMaster.ActiveSheet.Cells(m_curRow, 115).Text = "" Then
                    'コードを入力済みの場合、変更操作不可
                    m_curEditor = txtItiranCd
                Else
                    m_curEditor = Nothing
                End If

            Case 3
                '得意先名称設定
                With txtNm1
                    ' Most text columns share txtItiranStr, so each case must copy MaxLength,
                    ' ImeMode and Format from its own single-record control. Without this, the
                    ' limits of the previously edited column would carry over.
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With

                m_curEditor = txtItiranStr

                '得意先カナ設定
                txtItiranKm.Text = ""
                ' The IME reading of the typed name is routed into txtItiranKm, which is cleared
                ' first. CellUpdateFromEditor later appends that captured reading to column 7 when
                ' column 3 changes.
                ImeComp.SetReadingStringOutput(txtItiranStr, New GrapeCity.Win.Editors.ReadingStringOutput(Me.txtItiranKm))

            Case 4
                '得意先名称２設定
                With txtNm2
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With

                m_curEditor = txtItiranStr

                '得意先カナ設定
                txtItiranKm.Text = ""
                ImeComp.SetReadingStringOutput(txtItiranStr, New GrapeCity.Win.Editors.ReadingStringOutput(Me.txtItiranKm))

            Case 5
                '敬称
                m_curEditor = cboItiranKeisyoNm

            Case 6
                '略称
                With txtRm
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 7
                '得意カナ
                With _kanaNameText
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 8
                '郵便番号
                With txtPostNo
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 9
                '住所1
                With txtAdr1
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 10
                '住所2
                With txtAdr2
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 11
                '電話番号
                With txtTelno
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 12
                'FAX番号
                With _faxText
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 13
                'メールアドレス

                With txtMail
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 14
                'ＵＲＬ
                With txtUrl
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 15
                '備考1
                With txtBikou
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 16
                '備考2
                With txtBikou2
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 17
                '備考3
                With txtBikou3
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            ' Columns 86 to 90 all take their limits from txtTokskKbn1.
            Case 86, 87, 88, 89, 90
                '得意先区分１
                With txtTokskKbn1
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr

            Case 21
                '処理対象得意先
                SetItiranCboList(m_curRow, m_curCol)
                ' SetItiranCboList fills the shared cboItiranCombo with the items for this row and
                ' column before it becomes the editor. Every combo case uses this same
                ' call-then-assign order.
                m_curEditor = cboItiranCombo

            Case 91
                '得意先区分１
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.TokskBnr1
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd

            Case 93
                '得意先区分２
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.TokskBnr2
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd

            Case 95
                '得意先区分３
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.TokskBnr3
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd

            Case 97
                '得意先区分４
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.TokskBnr4
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd

            Case 99
                '得意先区分５
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.TokskBnr5
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 18
                '担当者
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Tanto
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 101
                '地区
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Tiku
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd

            Case 24
                '請求先
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Seqsk
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd

            Case 25
                '入金グループ
                cboItiranNyukinGrpKbn.ImeMode = cboNyukinGrpKbn.ImeMode
                cboItiranNyukinGrpKbn.MaxLength = cboNyukinGrpKbn.MaxLength
                m_curEditor = cboItiranNyukinGrpKbn
            Case 27
                '請求書分割基準
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo
            ' Columns 45 and 47 share the date editor. On write-back, Com06_DayFmt reformats its
            ' text.
            Case 45, 47
                '与信更新日
                m_curEditor = txtItiranDate
            Case 46
                '与信上限額
                With txtYsn_t_gak
                    ' txtItiranNum takes its integer digits, decimal digits and min/max range from
                    ' txtYsn_t_gak. The same three settings are copied for every number column.
                    txtItiranNum.SetInputFields(.orgInputIntKeta, .orgInputDecKeta, "")
                    txtItiranNum.orgMaxValue = .orgMaxValue
                    txtItiranNum.orgMinValue = .orgMinValue
                End With
                m_curEditor = txtItiranNum
            Case 48
                '与信残額
                With txtYsn_r_gak
                    txtItiranNum.SetInputFields(.orgInputIntKeta, .orgInputDecKeta, "")
                    txtItiranNum.orgMaxValue = .orgMaxValue
                    txtItiranNum.orgMinValue = .orgMinValue
                End With
                m_curEditor = txtItiranNum
            Case 50, 52, 54, 73, 75, 77, 79, 83, 85
                '取消未請求書出力区分
                '掛取引終了区分
                '帳票請求書出力区分
                '帳票納品書・受領書出力区分
                '確定納品書・受領書出力区分
                '取消納品書・受領書出力区分
                '納品書出力区分
                '担当者表示
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo
            Case 61
            Case 80
                '掛取引率
                With txtTkaKakeRate
                    txtItiranNum.SetInputFields(.orgInputIntKeta, .orgInputDecKeta, "")
                    txtItiranNum.orgMaxValue = .orgMaxValue
                    txtItiranNum.orgMinValue = .orgMinValue
                End With
                m_curEditor = txtItiranNum
            Case 81
                '御担当者
                With txtGotantou
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 103
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Unsou
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd

            Case 105
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Soufu
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 55
                '手形サイト
                With txtTegataSite
                    txtItiranNum.SetInputFields(.orgInputIntKeta, .orgInputDecKeta, "")
                    txtItiranNum.orgMaxValue = .orgMaxValue
                    txtItiranNum.orgMinValue = .orgMinValue
                End With
                m_curEditor = txtItiranNum
            Case 56
                '手形口座
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Koza
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 58
                '請求書送付先住所
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Sirsk
                ' Column 58 is the only code-box column that sets m_SeqSansyoGamen to True. All
                ' other code-box columns set it to False.
                txtItiranMstCd.m_SeqSansyoGamen = True
                m_curEditor = txtItiranMstCd
            Case 60
                '依頼人名
                With txtIraininNm
                    ' AllowSpace is copied only in the cases for columns 60, 64, 65, 67, 70 and
                    ' 71. Other text columns leave it as last set.
                    txtItiranStr.AllowSpace = .AllowSpace
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 63
                '自動引落区分
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo
            Case 64
                '銀行コード
                With txtJidoBankCd
                    txtItiranStr.AllowSpace = .AllowSpace
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 65
                '銀行名称
                With txtJidoBankNm
                    txtItiranStr.AllowSpace = .AllowSpace
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 66
                '支店コード
                With txtJidoSitenCd
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 67
                '支店名
                With txtJidoSitenNm
                    txtItiranStr.AllowSpace = .AllowSpace
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 69
                '預金種類
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo
            Case 70
                '口座番号
                With txtJidoKozaNo
                    txtItiranStr.AllowSpace = .AllowSpace
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 71
                '口座名義
                With txtJidoMeigi
                    txtItiranStr.AllowSpace = .AllowSpace
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 107
                ' Columns 107 to 109 use dedicated editors and copy no settings.
                m_curEditor = txtItiranYayoiHjo
            Case 108
                m_curEditor = txtItiranBugyoTorisk
            Case 109
                m_curEditor = txtItiranDaijinHjo
            Case 23, 111
                '対象の更新方法
                '一覧作成日付更新区分

                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo

            Case Else
                ' Any column not listed gets no editor.
                m_curEditor = Nothing
        End Select
    End Sub

    Private Sub HideEditor(Optional ByVal PI_SpdFocus As Boolean = True)
        '概要：入力コントロールを隠す
        '引数：PI_SpdFocus　True：スプレッドにフォーカスセットする　False:スプレッドにフォーカスセットしない（デフォルトTrue）
        '戻値：

        Dim strMSG As String = ""

        Try
            ' m_curEditor is Nothing when no editor is shown or the cell was not editable. Because
            ' the last step clears it, a second call does nothing.
            If m_curEditor Is Nothing Then Exit Sub
            ' The value is written back first, while m_curEditor still points at the editor that
            ' holds it.
            CellUpdateFromEditor()
            Me.ActiveControl = spdMaster
            ' Focus has already moved to spdMaster, so hiding the editor does not remove the
            ' active control.
            m_curEditor.Hide()
            If PI_SpdFocus = True Then
                Me.ActiveControl = spdMaster
            End If
            m_curEditor = Nothing
        Catch thr As System.Exception
            ' Any exception is turned into a message naming this method's type and name. The
            ' Finally block shows it, so no error propagates to the caller.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strMSG = thr.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
        Finally
            If strMSG <> "" Then
                MessageBox.Show(strMSG, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    Private Sub CellUpdateFromEditor()
        '概要：入力コントロールの値をセルに反映させる
        '      （編集コントロールのLostFocus、Click、入力コントロールを隠すとき等を検出して呼び出す）
        '　　　LostFocusでコントロールを隠すと、他のLostFocusは発生しない'
        '引数：
        '戻値：

        Dim strMSG As String = ""
        ' Only a true value here triggers the change marker, the row colour and the
        ' dependent-column updates below.
        Dim blnChanged As Boolean = False 'データが変更されたことを表す

        Try
            If m_curEditor Is Nothing Then Exit Sub

            '対象コントロールのフォーカスの移動を検出して処理を行う

            Me.ActiveControl = txtPostNo
            ' Moving focus to txtPostNo and back to the editor triggers the editor's focus-change
            ' handling before its Text is read.
            Me.ActiveControl = m_curEditor

            With spdMaster.ActiveSheet

                ' Select Case True dispatches on the runtime type of m_curEditor, checking combo,
                ' then date, then number, then the remaining text and code boxes.
                Select Case True
                    Case TypeOf m_curEditor Is GrapeCity.Win.Editors.GcComboBox
                        'Combo

                        Dim cbo As GrapeCity.Win.Editors.GcComboBox = CType(m_curEditor, GrapeCity.Win.Editors.GcComboBox)
                        ' For column 27 the combo value is neither written nor flagged as a
                        ' change. That column is instead rebuilt by CreateSimeTypeString when
                        ' column 24 changes.
                        If m_curCol = 27 Then
                            '処理対象得意先

                        ElseIf m_curCol = 5 OrElse m_curCol = 25 Then
                            ' Columns 5 and 25 store only the trimmed display text, and the change
                            ' test compares text.
                            If .Cells(m_curRow, m_curCol).Text <> Trim(cbo.Text) Then
                                blnChanged = True
                                .Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)
                            End If
                        Else
                            ' Other combos keep the code in the column to their left and the
                            ' display text in their own column. Editing column 23 stores its Tag
                            ' in column 22, and column 63 stores into column 62. A change is
                            ' detected by comparing the Tag with that code cell. If nothing is
                            ' selected, SelectedItem is Nothing and the resulting error is
                            ' reported through the Catch.
                            If .Cells(m_curRow, m_curCol - 1).Text <> CStr(cbo.SelectedItem.Tag) Then
                                blnChanged = True
                                .Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)
                                .Cells(m_curRow, m_curCol - 1).Text = CStr(cbo.SelectedItem.Tag)
                            End If
                        End If
                    Case TypeOf m_curEditor Is GrapeCity.Win.Editors.GcDateTime
                        '日付
                        'ハイフン等の編集文字を除外している、数値が同一か否かの比較を行う

                        If Replace(Trim(.Cells(m_curRow, m_curCol).Text), "/", "") <> Trim(m_curEditor.Text) Then
                            blnChanged = True
                            .Cells(m_curRow, m_curCol).Text = Com06.Com06_DayFmt(Trim(m_curEditor.Text))
                        End If

                    Case TypeOf m_curEditor Is GrapeCity.Win.Editors.GcNumber
                        '数値
                        'カンマ等の編集文字を除外している、数値が同一か否かの比較を行う

                        If Replace(Trim(.Cells(m_curRow, m_curCol).Text), ",", "") <> Trim(m_curEditor.Text) Then
                            blnChanged = True
                            .Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)
                        End If

                    Case Else

                        If m_curEditor Is txtItiranMstCd Then
                            ' CdCheck is skipped only for column 24 when the row's column 115 is
                            ' blank and the billing code equals the row's own code in column 2.
                            ' That code is written as is, without a lookup.
                            If (m_curCol = 24 And .Cells(m_curRow, 115).Text = "" And .Cells(m_curRow, 2).Text = m_curEditor.Text) = False Then
                                txtItiranMstCd.CdCheck()
                                ' After the check, the looked-up name fills the next column to the
                                ' right. Column 56 gets m_Nm1, other code columns get m_Rm, and
                                ' column 24 gets neither.
                                If m_curCol <> 24 Then
                                    If m_curCol = 56 Then
                                        .Cells(m_curRow, m_curCol + 1).Value = txtItiranMstCd.m_Nm1
                                    Else
                                        .Cells(m_curRow, m_curCol + 1).Value = txtItiranMstCd.m_Rm
                                    End If

                                End If

                            End If

                        End If

                        'その他
                        If Trim(.Cells(m_curRow, m_curCol).Text) <> Trim(m_curEditor.Text) Then
                            blnChanged = True
                            ' The Yayoi subsidiary value is stored untrimmed, keeping any leading
                            ' or trailing spaces. Every other text value is trimmed.
                            If m_curEditor Is txtItiranYayoiHjo Then
                                .Cells(m_curRow, m_curCol).Text = m_curEditor.Text
                            Else
                                .Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)
                            End If
                        End If
                End Select

                If blnChanged = True Then
                    ' Writing "1" to m_chgCol marks the row as modified. The row header takes the
                    ' changed-row colour.
                    .Cells(m_curRow, m_chgCol).Value = "1"

                    '行の背景色を設定する()
                    .RowHeader.Rows(m_curRow).BackColor = FK01.gcolorChangeRow
                    If m_curCol = 2 Then
                        ' When the code is edited and column 22 is 1, the new code is also copied
                        ' into billing column 24. This matches the rule applied when column 23
                        ' changes.
                        If CInt(.Cells(m_curRow, 22).Value) = 1 Then
                            .Cells(m_curRow, 24).Text = m_curEditor.Text
                        End If
                    ElseIf m_curCol = 3 Then
                        '得意先名称１をセットした際、得意先略称が未入力の場合、得意先名称１をセットする。
                        If Trim(m_curEditor.Text) <> "" And Trim(.Cells(m_curRow, m_rmCol).Text) = "" Then
                            ' An empty short name (m_rmCol) is filled from name 1. txtRm is
                            ' updated too, so the single-record view stays in step.
                            txtRm.Text = Trim(m_curEditor.Text)
                            .Cells(m_curRow, m_rmCol).Text = txtRm.Text
                        End If
                        ' The reading captured from the IME is appended to the existing kana in
                        ' column 7. For example, existing "AB" plus captured "C" gives "ABC". If
                        ' nothing was captured, column 7 keeps its text unchanged.
                        txtItiranKm.Text = .Cells(m_curRow, 7).Text & txtItiranKm.Text
                        .Cells(m_curRow, 7).Text = txtItiranKm.Text

                        ' While column 115 is blank, name 1 is also copied into column 107 through
                        ' YayoiSubsidiaryText.
                        If .Cells(m_curRow, 115).Text = "" Then
                            YayoiSubsidiaryText.Text = Trim(m_curEditor.Text)
                            .Cells(m_curRow, 107).Text = YayoiSubsidiaryText.Text
                        End If
                    ElseIf m_curCol = 23 Then
                        ' The row's cell locks are recomputed after the target type changes. A
                        ' negative result leaves strMSG set and exits, and the Finally block shows
                        ' the message.
                        If SetSpdCellLock_ByLine(m_curRow, m_curRow, strMSG) < 0 Then
                            Exit Sub
                        End If
                        ' Code 0 in column 22 clears the billing code (24) and columns 58 and 59.
                        ' Any other code makes the row bill itself by copying its code from column
                        ' 2.
                        If CInt(.Cells(m_curRow, 22).Value) = 0 Then
                            '処理対象区分をクリアする場合、請求先も合わせクリアする。

                            spdMaster.ActiveSheet.Cells(m_curRow, 24).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 58).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 59).Text = ""
                        Else
                            'それ以外の場合、得意先コードを請求先に設定する。

                            spdMaster.ActiveSheet.Cells(m_curRow, 24).Text = spdMaster.ActiveSheet.Cells(m_curRow, 2).Text

                        End If
                    ElseIf m_curCol = 24 Then
                        If .Cells(m_curRow, 24).Text <> "" Then
                            ' A non-blank billing code loads the values that depend on that parent
                            ' record. A failure exits before column 27 is rebuilt from the row.
                            If ReadOyaIzonKoumoku(.Cells(m_curRow, 24).Text, m_curRow, strMSG) < 0 Then
                                Exit Sub
                            End If
                            .Cells(m_curRow, 27).Text = Me.CreateSimeTypeString(m_curRow)
                        End If
                    ElseIf m_curCol = 63 Then
                        If SetSpdCellLock_ByLine(m_curRow, m_curRow, strMSG) < 0 Then
                            Exit Sub
                        End If
                        ' Code 0 in column 62 clears the bank and account columns 64 to 67, 70 and
                        ' 71.
                        If CInt(.Cells(m_curRow, 62).Value) = 0 Then
                            '自動引落区分をクリアする場合、下段項目もクリアする。

                            spdMaster.ActiveSheet.Cells(m_curRow, 64).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 65).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 66).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 67).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 70).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 71).Text = ""

                        End If
                    End If

                    ' A change on the last row appends a row, so a blank entry row stays at the
                    ' bottom.
                    If m_curRow = .RowCount - 1 Then SpdAddRow()

                    ' The code and name columns 2 to 4 feed SetCurrentName, so it is refreshed
                    ' only when one of them changes.
                    If m_curCol = 2 Or m_curCol = 3 Or m_curCol = 4 Then SetCurrentName(m_curRow)
                    Call SubChangeMode(MyMode.ItiranChanged)

                End If
            End With

        Catch thr As System.Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strMSG = thr.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
        Finally
            If strMSG <> "" Then
                MessageBox.Show(strMSG, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    Private Sub SetLineBackColor(ByVal PI_Row As Integer)
        '概要：抹消データのみの行色指定を行う
        '　　　（抹消データのみ抹消色を指定）
        '引数：行番号
        '戻値：

        Dim strMSG As String = ""

        Try
            With spdMaster.ActiveSheet

                ' A true value in column 1 marks the row as deleted. Its columns from 2 to the
                ' last become UnEditable_Skip and take the deleted-row colour, and the header
                ' takes the changed-row colour. Any other value sends the row to SetSpdCellLock
                ' instead.
                If CBool(.Cells(PI_Row, 1).Value) Then
                    ''セル色設定
                    Call SpdComm.SetCellState(spdMaster.ActiveSheet, PI_Row, 2, PI_Row, .ColumnCount - 1, SpdComm.genmCellState.UnEditable_Skip)

                    .Cells(PI_Row, 2, PI_Row, .ColumnCount - 1).BackColor = SpdComm.spdDeathRowBackColor

                    .RowHeader.Rows(PI_Row).BackColor = FK01.gcolorChangeRow

                Else
                    ' A negative result from SetSpdCellLock leaves its message in strMSG, which
                    ' the Finally block shows.
                    If SetSpdCellLock(PI_Row, PI_Row, strMSG) < 0 Then
                        Exit Sub
                    End If
                End If

            End With

        Catch thr As System.Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strMSG = thr.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString & vbCrLf & sf.GetMethod().Name
        Finally
            If strMSG <> "" Then
                MessageBox.Show(strMSG, "得意先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

End Class

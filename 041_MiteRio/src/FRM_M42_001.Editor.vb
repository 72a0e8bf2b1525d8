' Edits the supplier master grid through overlay controls that sit over the active cell, and
' writes each edit back into the grid. SetEditor picks the overlay for m_curRow and m_curCol and
' copies its input limits from the matching detail control. HideEditor commits through
' CellUpdateFromEditor, then hides the overlay and clears m_curEditor. CellUpdateFromEditor copies
' the value into the cell, and into the code column beside it where there is one, then marks the
' row as changed and updates the columns that depend on it. SetEditor must run before the other
' two, because they do nothing while m_curEditor is Nothing. SetLineBackColor either locks and
' colours a row or applies the normal lock rules to it.
Partial Public Class FRM_M42_001
    Inherits MiteRio.FRM_COM01_001

    ''' <summary>
    ''' スプレッドの選択列と列編集属性の候補コントロールを関連付ける
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetEditor()
        ' A cell that is not editable gets no overlay, so a later HideEditor or
        ' CellUpdateFromEditor finds m_curEditor as Nothing and writes nothing back to the grid.
        If SpdComm.GetCellState_Editable(Me.spdMaster.ActiveSheet, m_curRow, m_curCol) = False Then
            m_curEditor = Nothing
            Exit Sub
        End If

        ' Text columns all share the single overlay txtItiranStr. Each time, it borrows MaxLength,
        ' ImeMode and Format from the detail control for that field, so grid input keeps the same
        ' limits as the form. Columns with no case here, such as 23, 26 and 41, fall to Case Else
        ' and get no overlay.
        Select Case m_curCol
            Case 2 '仕入先コード
                ' The code column gets an editor only while column 99 of the row is empty. Once
                ' column 99 holds any text, the code stays read-only even if the cell itself is
                ' editable.
                If Me.spdMaster.ActiveSheet.Cells(m_curRow, 99).Text = "" Then
                    m_curEditor = txtItiranCd
                Else
                    m_curEditor = Nothing
                End If
            Case 3 '仕入先略称
                With txtNm1
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
                ' The reading box is cleared before the IME reading output is wired to it, so it
                ' holds only the kana typed during this edit. CellUpdateFromEditor later appends
                ' it to column 7 for column 3.
                Me.txtItiranKm.Text = ""
                ImeComp.SetReadingStringOutput(txtItiranStr, New GrapeCity.Win.Editors.ReadingStringOutput(txtItiranKm, GrapeCity.Win.Editors.ReadingStringOutputMode.Katakana))
            Case 4 '仕入先正式名称
                With txtNm2
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
                Me.txtItiranKm.Text = ""
                ImeComp.SetReadingStringOutput(txtItiranStr, New GrapeCity.Win.Editors.ReadingStringOutput(txtItiranKm, GrapeCity.Win.Editors.ReadingStringOutputMode.Katakana))
            Case 5 '敬称
                ' The honorific column uses its own combo, and it is written back by display text
                ' instead of by item tag.
                m_curEditor = cboItiranKeisyoNm
            Case 6 '略称
                With txtRm
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 7 'カナ名
                With txtKm
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 8 '郵便番号
                With txtPostNo
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 9 '住所1
                With txtAdr1
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 10 '住所2
                With txtAdr2
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 11 '電話番号
                With txtTelno
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 12 'FAX番号
                With txtFaxno
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 13 'メールアドレス
                With txtMail
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 14 'URL
                With txtUrl
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 15 '備考1
                With txtBikou
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 16 '備考2
                With txtBikou2
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 17 '備考3
                With txtBikou3
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            ' Five classification columns share one set of limits, all taken from txtSirskKbn1.
            Case 18, 19, 20, 21, 22 '分類3～分類7
                With txtSirskKbn1
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 24 '適請書区分
                ' The shared combo is refilled for this row and column before it is shown, because
                ' each combo column has its own item list.
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo
            Case 25 '適請書備考1
                ' txtItiranMstCd is a single code box that is re-targeted for each column. The
                ' target master and m_SeqSansyoGamen are set on every selection, since otherwise
                ' the settings from the last column would remain; only column 72 sets the flag to
                ' True.
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.SirskBnr1
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 27 '適請書備考2
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.SirskBnr2
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 29 '適請書備考3
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.SirskBnr3
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 31 '適請書備考4
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.SirskBnr4
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 33 '適請書備考5
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.SirskBnr5
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 35 '担当者
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Tanto
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 39 '地区
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Tiku
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 43 '親仕入先
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Sihsk
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 45 '締日種別
                '一覧の選択リスト取得
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo
            Case 38, 58, 60, 62, 64, 68, 89, 94, 97 '約手紙区分、支払いサイト種別、手形区分、支払手数料負担区分、仕入消費税端数区分、手数料設定、振込元口座番号設定、振込手数料負担区分、振込不能時処理
                '一覧の選択リスト取得
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo

            Case 65 '掛率
                With txtTkaKakeRate
                    ' The numeric overlay copies the integer and decimal digit counts and the
                    ' min/max range from the detail control, so rate, site and fee cells accept
                    ' the same range as the form.
                    txtItiranNum.SetInputFields(.orgInputIntKeta, .orgInputDecKeta, "")
                    txtItiranNum.orgMaxValue = .orgMaxValue
                    txtItiranNum.orgMinValue = .orgMinValue
                End With
                m_curEditor = txtItiranNum
            Case 66 '御担当者
                With txtGotantou
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 69 '手形サイト
                With txtTegataSite
                    txtItiranNum.SetInputFields(.orgInputIntKeta, .orgInputDecKeta, "")
                    txtItiranNum.orgMaxValue = .orgMaxValue
                    txtItiranNum.orgMinValue = .orgMinValue
                End With
                m_curEditor = txtItiranNum
            Case 70 '振込元口座
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Koza
                txtItiranMstCd.m_SeqSansyoGamen = False
                m_curEditor = txtItiranMstCd
            Case 72 '督促状発行先口座
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Toksk
                txtItiranMstCd.m_SeqSansyoGamen = True
                m_curEditor = txtItiranMstCd
            Case 74 '弥生補助科目
                ' The three accounting code columns have their own dedicated overlays, and no
                ' limits are copied to them here.
                m_curEditor = txtItiranYayoiHjo
            Case 75 '奉行取引先
                m_curEditor = txtItiranBugyoTorisk
            Case 76 '大臣補助科目
                m_curEditor = txtItiranDaijinHjo
            Case 42, 78, 80, 92 '郵便振込有無、適用コード有無、振込先口座有無、振込手数料有無
                '一覧の選択リスト取得
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo


            Case 81 '銀行コード
                With txtFbBankCd
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 82 '銀行名
                With txtFbBankNm
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 83 '銀行名カナ
                With txtFbBankkn
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 84 '支店コード
                With txtFbSitenCd
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 85 '支店名
                With txtFbSitenNm
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 86 '支店名カナ
                With txtFbSitenKn
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 87 '口座番号
                With txtFbKozaNo
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 90 '口座名
                With txtFbKozaKn
                    Me.txtItiranStr.MaxLength = .MaxLength
                    Me.txtItiranStr.ImeMode = .ImeMode
                    Me.txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            Case 95 '手数料
                With txtFbTesuryo
                    txtItiranNum.SetInputFields(.orgInputIntKeta, .orgInputDecKeta, "")
                    txtItiranNum.orgMaxValue = .orgMaxValue
                    txtItiranNum.orgMinValue = .orgMinValue
                End With
                m_curEditor = txtItiranNum
            Case Else
                m_curEditor = Nothing

        End Select
    End Sub

    ''' <summary>
    ''' 現在のコントロールを非表示にする
    ''' </summary>
    ''' <param name="PI_SpdFocus"></param>
    ''' <remarks></remarks>
    Private Sub HideEditor(Optional ByVal PI_SpdFocus As Boolean = True)

        Dim ErrMsg As String = ""

        Try

            If m_curEditor Is Nothing = True Then Exit Sub

            'カーソル表示を更新する編集コントロールならセル編集を行う
            Call CellUpdateFromEditor()

            ' The value is committed first, while the overlay still holds it; after that, focus
            ' goes to the grid before Hide, so the control being hidden does not keep focus. The
            ' PI_SpdFocus check then sets the grid as active again.
            Me.ActiveControl = Me.spdMaster
            m_curEditor.Hide()
            If PI_SpdFocus = True Then
                Me.ActiveControl = Me.spdMaster
            End If
            ' Clearing the reference marks that no overlay is active for the next
            ' SetEditor/HideEditor cycle.
            m_curEditor = Nothing
        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message names HideEditor and its
            ' class. The message is shown in Finally only when ErrMsg is not empty.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                     sf.GetMethod.ReflectedType.ToString & vbCrLf & _
                     sf.GetMethod.Name
        Finally
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' gcベースエディタと Cell の編集内容を同期させる
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CellUpdateFromEditor()

        Dim ErrMsg As String = ""
        ' Records whether any cell changed. Only then is the row flagged, are dependent columns
        ' updated, does the last row get a new row after it, and does the form mode switch.
        Dim blnChg As Boolean = False

        Try

            If m_curEditor Is Nothing = True Then Exit Sub

            'エディタ本体でフォーカスを持っている場合、Leaveイベントが発生しないため
            '強制的に発生させる 
            Me.ActiveControl = txtPostNo
            Me.ActiveControl = m_curEditor

            ' The focus bounce through txtPostNo above fires the overlay's Leave handling before
            ' its value is read here.
            Dim spd As FarPoint.Win.Spread.SheetView = Me.spdMaster.ActiveSheet

            'コンボボックスならアイテムタグの値と Cell に設定されている値と異なっていたら
            'アイテムタグの値を Cell に設定する
            If TypeOf m_curEditor Is GrapeCity.Win.Editors.GcComboBox Then
                Dim cbo As GrapeCity.Win.Editors.GcComboBox = m_curEditor


                ' Column 45 combos are never written back here. Column 5 compares and stores only
                ' the trimmed display text. Every other combo keeps its code in the column to its
                ' left. For example, editing column 24 compares column 23 with the selected item's
                ' Tag, and if they differ, column 24 gets the display text and column 23 gets the
                ' Tag.
                If m_curCol <> 45 Then
                    If m_curCol = 5 Then
                        If spd.Cells(m_curRow, m_curCol).Text <> Trim(cbo.Text) Then
                            blnChg = True
                            spd.Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)
                        End If
                    Else '45（締め日）以降が濃色の時、通常コードで処理を行うとエラーになる
                        If spd.Cells(m_curRow, m_curCol - 1).Text <> CStr(cbo.SelectedItem.Tag) Then
                            blnChg = True
                            spd.Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)
                            spd.Cells(m_curRow, m_curCol - 1).Text = CStr(cbo.SelectedItem.Tag)
                        End If
                    End If
                End If
            Else
                ' For the master-code box, CdCheck looks up the entered code and fills m_Rm or
                ' m_Nm1, which goes into the name column just right of the code. For example,
                ' column 35 fills 36 with m_Rm, and column 70 fills 71 with m_Nm1. Column 43
                ' writes no name. Its lookup is skipped when column 99 is empty and the entered
                ' code equals the row's own code in column 2.
                If m_curEditor.Name = "txtItiranMstCd" Then
                    If (m_curCol = 43 And spd.Cells(m_curRow, 99).Text = "" And spd.Cells(m_curRow, 2).Text = m_curEditor.Text) = False Then
                        txtItiranMstCd.CdCheck()
                        If m_curCol <> 43 Then
                            If m_curCol = 70 Then
                                spd.Cells(m_curRow, m_curCol + 1).Value = txtItiranMstCd.m_Nm1 '振込元口座の場合、NM1をセット
                            Else
                                spd.Cells(m_curRow, m_curCol + 1).Value = txtItiranMstCd.m_Rm
                            End If
                        End If
                    End If
                End If
                'コンボボックス以外でCellの値とエディタの値が異なっていたら
                'エディタの値を Cell に設定する

                If Trim(spd.Cells(m_curRow, m_curCol).Text) <> Trim(m_curEditor.Text) Then
                    blnChg = True

                    '彌生補助科目はそのまま設定
                    If m_curEditor Is txtItiranYayoiHjo Then
                        spd.Cells(m_curRow, m_curCol).Text = m_curEditor.Text

                    Else
                        spd.Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)

                    End If
                End If
            End If

            If blnChg = True Then
                ' The change column is set to "1" and the row header is recoloured; together these
                ' mark the row as edited.
                spd.Cells(m_curRow, m_chgCol).Value = "1" '変更有り
                spd.RowHeader.Rows(m_curRow).BackColor = gcolorChangeRow

                'コントロールを非表示にする前に入力された値で処理を行う
                Select Case m_curCol
                    ' When column 41, the code for column 42, is 1, column 43 follows the code
                    ' just entered in column 2.
                    Case 2
                        If CInt(spd.Cells(m_curRow, 41).Value) = 1 Then
                            spd.Cells(m_curRow, 43).Text = m_curEditor.Text
                        End If

                    Case 3
                        ' The short-name column is filled from the new name only when it is empty,
                        ' so a short name already typed is kept. The detail control txtRm is
                        ' updated as well.
                        If Trim(m_curEditor.Text) <> "" And Trim(spd.Cells(m_curRow, m_rmCol).Text) = "" Then
                            txtRm.Text = Trim(m_curEditor.Text)
                            spd.Cells(m_curRow, m_rmCol).Text = txtRm.Text
                        End If
                        ' The kana reading is appended to the existing column 7 text, not put in
                        ' its place. For example, "ア" already in column 7 plus the reading "イ"
                        ' gives "アイ".
                        txtItiranKm.Text = spd.Cells(m_curRow, 7).Text & txtItiranKm.Text
                        spd.Cells(m_curRow, 7).Text = txtItiranKm.Text
                        ' Column 74 is defaulted from the name only while column 99 is empty.
                        If spd.Cells(m_curRow, 99).Text = "" Then
                            txtYayoiHjo.Text = Trim(m_curEditor.Text)
                            spd.Cells(m_curRow, 74).Text = txtYayoiHjo.Text
                        End If

                    Case 42
                        ' Lock rules for the row are reapplied first. A negative result exits, but
                        ' Finally still shows any ErrMsg that was set.
                        If SetSpdCellLock_ByLine(m_curRow, m_curRow, ErrMsg) < 0 Then Exit Sub
                        ' With column 41 at 0, the columns from 43 to 90 are emptied and the fee
                        ' in column 95 is reset to 0. With any other value, column 43 takes the
                        ' row's own code from column 2.
                        If CInt(spd.Cells(m_curRow, 41).Value) = 0 Then '郵便振込有無 0:無 1：有
                            spdMaster.ActiveSheet.Cells(m_curRow, 43).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 72).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 73).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 81).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 82).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 83).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 84).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 85).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 86).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 87).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 90).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 95).Value = 0
                        Else
                            spdMaster.ActiveSheet.Cells(m_curRow, 43).Text = spdMaster.ActiveSheet.Cells(m_curRow, 2).Text '仕入先コードを設定
                        End If


                    Case 43
                        If Not spd.Cells(m_curRow, 43).Text = "" Then
                            ' A non-empty code in column 43 loads the items that depend on it.
                            ' Column 45 is rebuilt by CreateSimeTypeString only after that load
                            ' succeeds; a negative return leaves column 45 as it was.
                            If ReadOyaIzonKoumoku(spd.Cells(m_curRow, 43).Text, m_curRow, ErrMsg) < 0 Then
                                Exit Sub
                            End If
                            spd.Cells(m_curRow, 45).Text = CreateSimeTypeString(m_curRow)
                        End If

                    Case 68
                        ' The fee-setting lock rules are reapplied. When column 67 is 0, the bank
                        ' and account columns from 81 to 90 are emptied and column 95 is reset to
                        ' 0.
                        If SetSpdCellLock_ByLine_Tesu(m_curRow, m_curRow, ErrMsg) < 0 Then Exit Sub
                        If CInt(spd.Cells(m_curRow, 67).Value) = 0 Then
                            spdMaster.ActiveSheet.Cells(m_curRow, 81).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 82).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 83).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 84).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 85).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 86).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 87).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 90).Text = ""
                            spdMaster.ActiveSheet.Cells(m_curRow, 95).Value = 0
                        End If

                    Case 94
                        ' When column 93 is 0, after the lock rules are reapplied, the fee in
                        ' column 95 is reset to 0.
                        If SetSpdCellLock_ByLine_FBTesu(m_curRow, m_curRow, ErrMsg) < 0 Then Exit Sub
                        If CInt(spd.Cells(m_curRow, 93).Value) = 0 Then
                            spdMaster.ActiveSheet.Cells(m_curRow, 95).Value = 0
                        End If
                End Select

                '最終行なら行追加
                If m_curRow = spd.RowCount - 1 Then Call SpdAddRow()

                ' Columns 2, 3 and 4 hold the code and the names, so only an edit to one of them
                ' refreshes the current-name display.
                If m_curCol = 2 Or m_curCol = 3 Or m_curCol = 4 Then
                    Call SetCurrentName(m_curRow)
                End If
                ' The form switches to the grid-changed mode only after all the dependent columns
                ' above are updated.
                Call SubChangeMode(MyMode.ItiranChanged)
            End If

            spd = Nothing

        Catch ex As Exception

            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                     sf.GetMethod.ReflectedType.ToString & vbCrLf & _
                     sf.GetMethod.Name
        Finally
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Uses the boolean in column 1 to decide how a row is shown. When it is true, every column
    ''' from 2 to the last is set to UnEditable_Skip and coloured with spdDeathRowBackColor, and the
    ''' row header gets the changed-row colour. When it is false, SetSpdCellLock applies the normal
    ''' lock rules to that one row.
    ''' </summary>
    Private Sub SetLineBackColor(PI_Row As Integer)

        Dim ErrMsg As String = ""
        Dim ArrTesukin As New List(Of Drawing.Point)

        Try

            Dim spd As FarPoint.Win.Spread.SheetView = Me.spdMaster.ActiveSheet

            ' CBool turns an empty (Nothing) cell value into False, so a row with no value in
            ' column 1 takes the normal lock branch.
            If CBool(spd.Cells(PI_Row, 1).Value) Then

                ' The lock starts at column 2, so columns 0 and 1 stay as they are and column 1
                ' can still be changed back.
                SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_Row, 2, PI_Row, spd.ColumnCount - 1, SpdComm.genmCellState.UnEditable_Skip)
                spd.Cells(PI_Row, 2, PI_Row, spd.ColumnCount - 1).BackColor = SpdComm.spdDeathRowBackColor

                spd.RowHeader.Rows(PI_Row).BackColor = gcolorChangeRow

            Else
                '郵便振込の協定開始日欄
                If SetSpdCellLock(PI_Row, PI_Row, ErrMsg) < 0 Then Exit Sub

            End If

            spd = Nothing
        Catch ex As Exception
            Dim st As New StackTrace()
            ' As in the other methods, frame 0 names this method, and the message box appears only
            ' when ErrMsg is not empty.
            Dim sf As StackFrame = st.GetFrame(0)
            ErrMsg = ex.Message & vbCrLf & vbCrLf & _
                     sf.GetMethod.ReflectedType.ToString & vbCrLf & _
                     sf.GetMethod.Name
        Finally
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

End Class

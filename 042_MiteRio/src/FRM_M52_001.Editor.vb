' Edits the product grid spdMaster in place: one shared editor control is placed over the current
' cell, and its value is written back to the cell. SetEditor picks the editor for m_curRow and
' m_curCol and copies input limits onto it from the matching single-record field.
' CellUpdateFromEditor compares the editor's text with the cell, writes any change, marks the row
' as changed and may append a row through SpdAddRow. HideEditor commits the value and then hides
' the editor. SetEditor must run before the other two, because both exit at once while m_curEditor
' is Nothing. SpdAddRow fills a new last row with default codes and names, and SetLineBackColor
' locks or unlocks a row depending on its column 2 value.
Partial Public Class FRM_M52_001
    Inherits MiteRio.FRM_COM01_001

#Region "定数定義"
    'Spread用 スタイル定数
#End Region

#Region "変数定義"
    'スプレットカレントセル情報

    'スプレットカレントセルエディター用

#End Region

#Region "スプレット共通サブ（編集）"
    ''' <summary>
    ''' スプレッド編集用のエディターをセット
    ''' </summary>
    ''' <remarks>スプレッドのカレントセルを更新したときより読みだし</remarks>
    Private Sub SetEditor()

        ' The editor choice is based on the grid's own cell state for m_curRow and m_curCol, so
        ' locked cells, such as those in deleted rows, never get an editor.
        Dim blnEdit As Boolean
        With spdMaster
            blnEdit = SpdComm.GetCellState_Editable(.ActiveSheet, m_curRow, m_curCol)
        End With

        ' Clearing m_curEditor here makes the later CellUpdateFromEditor and HideEditor calls exit
        ' at once, so nothing is written back for a cell that cannot be edited.
        If blnEdit = False Then
            m_curEditor = Nothing
            Exit Sub
        End If

        Select Case m_curCol
            Case 3          '品名コード--------------------------------------------------
                ' Column 3 gets txtItiranCd only while column 100 of the same row is blank; a row
                ' whose column 100 has text gets no editor for column 3.
                If spdMaster.ActiveSheet.Cells(m_curRow, 100).Text = "" Then
                    m_curEditor = txtItiranCd
                Else
                    m_curEditor = Nothing
                End If

            Case 4  '品名..品名変換用ｷｰ列

                '品名入力時の文字制御
                With txtNm1
                    ' txtItiranStr is one control shared by columns 4 to 7, 43 to 47 and 94 to 96.
                    ' Its MaxLength, ImeMode and Format are copied from the matching single-record
                    ' field each time, so the grid enforces the same input rules as the field.
                    ' Without the copy, the limits of the previously edited column would stay in
                    ' force.
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With

                ' After this assignment, txtItiranKm is cleared and ImeComp routes the hiragana
                ' reading of whatever is typed into txtItiranStr into txtItiranKm.
                ' CellUpdateFromEditor later appends that reading to column 6, and the reset means
                ' the reading covers only this edit of the name column.
                m_curEditor = txtItiranStr

                ''かなKEY情報リセット
                txtItiranKm.Text = ""

                'かな入力時一覧変換
                ImeComp.SetReadingStringOutput(txtItiranStr, _
                                             New GrapeCity.Win.Editors.ReadingStringOutput(txtItiranKm, GrapeCity.Win.Editors.ReadingStringOutputMode.Hiragana))

            ' Unlike column 4, columns 5, 6 and 7 set no reading output, so typing there leaves
            ' txtItiranKm untouched.
            Case 5          '品名ｶﾅ-------------------------------------------------------

                '品名入力時の文字制御
                With txtNm2
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With

                m_curEditor = txtItiranStr

            Case 6          '検索用カナ---------------------------------------------------

                '品名入力時の文字制御
                With txtKm
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With

                m_curEditor = txtItiranStr

            Case 7      '略名----------------------------------
                '品名入力時の文字制御
                With txtRm
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With
                m_curEditor = txtItiranStr
            ' Unit-name columns 8, 56, 63 and 65 all use cboItiranTaniNm. For columns 8, 63 and
            ' 65, CellUpdateFromEditor stores the combo text itself rather than a code and name
            ' pair.
            Case 8  '単位名

                m_curEditor = cboItiranTaniNm

            ' SetItiranCboList fills cboItiranCombo with the list that belongs to this column
            ' before the combo becomes the editor. The same shared combo serves columns 10, 12,
            ' 16, 18, 40, 42, 49, 51, 53, 55, 57 and 98, so it has to be refilled on every switch.
            Case 10         '事業区分------------------------------------------------------

                '定数コンボデータセット
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo

            Case 13         '倉庫コード----------------------------------------------------

                ' txtItiranMstCd is shared by every master-code column. orgTargetMaster must be
                ' set before each use so that the later CdCheck looks the code up in the right
                ' master: Souko here, HinBnr1 to HinBnr6 for columns 19 to 29, Toksk for 58 and
                ' Sirsk for 60.
                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Souko
                m_curEditor = txtItiranMstCd

            Case 16     　　'物品分類区分コード
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo

            Case 18         'ロット管理区分------------------------------------------------------------------

                '定数コンボデータセット
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo

            Case 40, 42     '消費税率区分------------------------------------------------------------------

                '定数コンボデータセット
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo

            Case 19         '品名グル１---------------------------------------------------------------------

                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr1
                m_curEditor = txtItiranMstCd

            Case 21         '品名グル２---------------------------------------------------------------------

                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr2
                m_curEditor = txtItiranMstCd

            Case 23         '品名グル３---------------------------------------------------------------------

                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr3
                m_curEditor = txtItiranMstCd

            Case 25         '品名グル４---------------------------------------------------------------------

                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr4
                m_curEditor = txtItiranMstCd

            Case 27         '品名グル５---------------------------------------------------------------------

                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr5
                m_curEditor = txtItiranMstCd

            Case 29         '品名グル６---------------------------------------------------------------------

                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.HinBnr6
                m_curEditor = txtItiranMstCd

            ' Account-code columns 32 to 38 each use their own grid editor, and each copies
            ' MaxLength, ImeMode and Format from a single-record account field in the same way as
            ' the text columns.
            Case 32         '引当（部）科目コード-----------------------------------------------------------
                '科目コード入力時の文字制御
                With txtBugyoKariKmk
                    txtItiranBugyoKmk.MaxLength = .MaxLength
                    txtItiranBugyoKmk.ImeMode = .ImeMode
                    txtItiranBugyoKmk.Format = .Format
                End With
                m_curEditor = txtItiranBugyoKmk
            Case 33         '引当（弥)科目コード-----------------------------------------------------------
                '科目コード入力時の文字制御
                With txtYayoiKariKmk
                    txtItiranYayoiHjo.MaxLength = .MaxLength
                    txtItiranYayoiHjo.ImeMode = .ImeMode
                    txtItiranYayoiHjo.Format = .Format
                End With
                m_curEditor = txtItiranYayoiHjo
            Case 34         '引当（大）科目コード-----------------------------------------------------------
                '科目コード入力時の文字制御
                With txtDaijinKariKmk
                    txtItiranDaijinKmk.MaxLength = .MaxLength
                    txtItiranDaijinKmk.ImeMode = .ImeMode
                    txtItiranDaijinKmk.Format = .Format
                End With
                m_curEditor = txtItiranDaijinKmk

            Case 36
                '科目コード入力時の文字制御
                With txtBugyoKariHjo
                    txtItiranBugyoHjo.MaxLength = .MaxLength
                    txtItiranBugyoHjo.ImeMode = .ImeMode
                    txtItiranBugyoHjo.Format = .Format
                End With
                m_curEditor = txtItiranBugyoHjo

            Case 37
                '科目コード入力時の文字制御
                With txtYayoiKariHjo
                    txtItiranYayoiHjo.MaxLength = .MaxLength
                    txtItiranYayoiHjo.ImeMode = .ImeMode
                    txtItiranYayoiHjo.Format = .Format
                End With
                m_curEditor = txtItiranYayoiHjo

            Case 38
                '科目コード入力時の文字制御
                With txtDaijinKariHjo
                    txtItiranDaijinHjo.MaxLength = .MaxLength
                    txtItiranDaijinHjo.ImeMode = .ImeMode
                    txtItiranDaijinHjo.Format = .Format
                End With
                m_curEditor = txtItiranDaijinHjo

            Case 43, 44, 45, 46, 47         '品物区分----------------------------------------------------

                '品物区分入力時の文字制御
                With txtHinKbn1
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With

                m_curEditor = txtItiranStr

            Case 62         '単位重量 ------------------------------------------------------------------------

                With txtTaniJur
                    ' txtItiranNum is shared by columns 62, 64 and 66 to 93. SetInputFields resets
                    ' its integer and decimal digit counts, and the min and max values are copied
                    ' as well, so each numeric column keeps the range of its own single-record
                    ' field.
                    txtItiranNum.SetInputFields(.orgInputIntKeta, .orgInputDecKeta, "")
                    txtItiranNum.orgMaxValue = .orgMaxValue
                    txtItiranNum.orgMinValue = .orgMinValue
                End With
                m_curEditor = txtItiranNum

            Case 63         '単位名称 ------------------------------------------------------------------------
                m_curEditor = cboItiranTaniNm

            Case 64         '入数 ------------------------------

                With txtHiriSur
                    txtItiranNum.SetInputFields(.orgInputIntKeta, .orgInputDecKeta, "")
                    txtItiranNum.orgMaxValue = .orgMaxValue
                    txtItiranNum.orgMinValue = .orgMinValue
                End With
                m_curEditor = txtItiranNum

            Case 56
                m_curEditor = cboItiranTaniNm
            Case 65
                m_curEditor = cboItiranTaniNm
            Case 12, 49, 51, 53, 55, 57
                '定数コンボデータセット
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo

            Case 58         '得意先コード----------------------------------------------------

                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Toksk
                m_curEditor = txtItiranMstCd

            Case 60         '仕入先コード----------------------------------------------------

                txtItiranMstCd.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Sirsk
                m_curEditor = txtItiranMstCd

            Case 66, 67, 68, 69, 70, 71, 72, 73, 74, 75, 76, 77, 78, 79, 80, 81, 82, 83, 84, 85, 86, 87, 88, 89, 90, 91, 92, 93    '価格--------

                ' All 28 price columns, 66 to 93, take their digit counts and range from
                ' txtHgenTnkNuki.
                With txtHgenTnkNuki

                    txtItiranNum.SetInputFields(.orgInputIntKeta, .orgInputDecKeta, "")
                    txtItiranNum.orgMaxValue = .orgMaxValue
                    txtItiranNum.orgMinValue = .orgMinValue

                End With
                m_curEditor = txtItiranNum

            Case 94 '商品分類1----------------------------------------------

                '商品分類入力時の文字制御
                With txtBikou
                    ' Columns 94, 95 and 96 copy their limits from txtBikou, txtBikou2 and
                    ' txtBikou3 respectively.
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With

                m_curEditor = txtItiranStr
            Case 95 '商品分類2----------------------------------------------

                '商品分類入力時の文字制御
                With txtBikou2
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With

                m_curEditor = txtItiranStr
            Case 96 '商品分類3----------------------------------------------

                '商品分類入力時の文字制御
                With txtBikou3
                    txtItiranStr.MaxLength = .MaxLength
                    txtItiranStr.ImeMode = .ImeMode
                    txtItiranStr.Format = .Format
                End With

                m_curEditor = txtItiranStr

            Case 98         '使用区分

                '定数コンボデータセット
                SetItiranCboList(m_curRow, m_curCol)
                m_curEditor = cboItiranCombo
            ' Columns 31 and 35 match empty cases, so no assignment happens and m_curEditor keeps
            ' whatever value it had. SpdAddRow gives these columns the same style as column 2 and
            ' a False default.
            Case 31
            Case 35
            Case Else
                ' Any column not listed, including code columns such as 9 or 11, gets no editor.
                m_curEditor = Nothing

        End Select

    End Sub
    ''' <summary>
    ''' エディタをhide
    ''' コントロールのリンクは同時には機能しないためマスタエディタをHideしてスプレットとリンク
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HideEditor(Optional PI_SpdFocus As Boolean = True)

        ' An empty strErrMsg means success. Any exception text is shown once in Finally.
        Dim strErrMsg As String = ""

        Try
            ' Nothing is shown, so there is nothing to commit or hide.
            If m_curEditor Is Nothing = True Then
                Exit Try
            End If

            'Enterキー無しにセルから移動した場合にもデータを取得
            CellUpdateFromEditor()

            ' Focus moves to the grid before Hide, so the control being hidden does not keep
            ' focus.
            Me.ActiveControl = spdMaster
            m_curEditor.Hide()

            If PI_SpdFocus Then
                Me.ActiveControl = spdMaster
            End If

            ' Clearing the editor makes a repeated HideEditor or CellUpdateFromEditor call a no-op
            ' until SetEditor runs again.
            m_curEditor = Nothing

        Catch ex As Exception
            ' A new StackTrace's frame 0 is the current method, so the message names this class
            ' and method under the exception text. The same pattern is repeated in every method
            ' below.
            Dim stack As New StackTrace()
            Dim stFrame As StackFrame = stack.GetFrame(0)
            strErrMsg = ex.Message & ControlChars.NewLine & ControlChars.NewLine & _
                        stFrame.GetMethod().ReflectedType.ToString() & ControlChars.NewLine & _
                        stFrame.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' 共通エディタの値をスプレット側に反映
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CellUpdateFromEditor()

        Dim strErrMsg As String = ""
        ' bolUp becomes True only when the cell value really changes. Only then are the row marks,
        ' row addition and mode change applied.
        Dim bolUp As Boolean = False

        Try
            If m_curEditor Is Nothing = True Then Exit Try

            'Enterキー無しにセルから移動した場合にもデータを取得
            Me.ActiveControl = txtRm
            ' Focus goes to txtRm and then back to the editor, so the editor loses and regains
            ' focus and runs its focus-change handling before its Text is read below.
            Me.ActiveControl = m_curEditor

            With spdMaster.ActiveSheet

                If TypeOf m_curEditor Is GrapeCity.Win.Editors.GcComboBox Then
                    Dim cbo As GrapeCity.Win.Editors.GcComboBox = CType(m_curEditor, GrapeCity.Win.Editors.GcComboBox)

                    ' Most combo columns hold the display name in m_curCol and its code in
                    ' m_curCol - 1. For example, column 10 holds the name and column 9 holds the
                    ' Tag, as SpdAddRow sets them. Unit columns keep only the text.
                    If m_curCol = 8 Or m_curCol = 63 Or m_curCol = 65 Then         '単位名称の場合は直接セルに入る
                        If .Cells(m_curRow, m_curCol).Text <> Trim(cbo.Text) Then
                            '変更フラグ
                            bolUp = True

                            .Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)

                        End If
                    Else
                        ' The change test compares codes, not names. If the combo has no selected
                        ' item, reading Tag throws, and the catch reports the error without
                        ' changing the cell.
                        If .Cells(m_curRow, m_curCol - 1).Text <> CType(cbo.SelectedItem.Tag, String) Then

                            '変更フラグ
                            bolUp = True

                            .Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)
                            .Cells(m_curRow, m_curCol - 1).Text = CType(cbo.SelectedItem.Tag, String)
                            ' A change in column 16 also resets columns 55/54 and 53/52 to the
                            ' item the combo holds after refilling it for those columns, so both
                            ' dependent pairs follow the new column 16 value.
                            If m_curCol = 16 Then
                                '仮払項目(弥)-------------------------------------------------------------
                                SetItiranCboList(m_curRow, 55)
                                .Cells(m_curRow, 55).Text = Trim(cboItiranCombo.SelectedItem.Text)
                                .Cells(m_curRow, 54).Text = CType(cboItiranCombo.SelectedItem.Tag, String)
                                '仮払項目(大)-------------------------------------------------------------
                                SetItiranCboList(m_curRow, 53)
                                .Cells(m_curRow, 53).Text = Trim(cboItiranCombo.SelectedItem.Text)
                                .Cells(m_curRow, 52).Text = CType(cboItiranCombo.SelectedItem.Tag, String)
                                m_curCol = 16   'SetItiranCboList が移した編集中の列を戻す
                            End If
                        End If
                    End If
                ElseIf TypeOf m_curEditor Is GrapeCity.Win.Editors.GcNumber Then
                    ' Commas are stripped from the cell text before the comparison. For example, a
                    ' cell showing 1,200 and an editor holding 1200 count as equal, so no change
                    ' is flagged.
                    If Replace(Trim(.Cells(m_curRow, m_curCol).Text), ",", "") <> Trim(m_curEditor.Text) Then
                        '変更フラグ
                        bolUp = True

                        .Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)
                    End If
                Else
                    ' CdCheck runs before the comparison, so the code is checked against the
                    ' master chosen by orgTargetMaster in SetEditor. Its m_Rm value is then
                    ' written to the column next to the code.
                    If m_curEditor.Name = "txtItiranMstCd" Then txtItiranMstCd.CdCheck()
                    '入力文字列と確定文字列を比較できるようにTrimをかけた
                    If Trim(.Cells(m_curRow, m_curCol).Text) <> Trim(m_curEditor.Text) Then

                        '変更フラグ
                        bolUp = True

                        .Cells(m_curRow, m_curCol).Text = Trim(m_curEditor.Text)

                        ' An edit to the name column fills the abbreviation column only when that
                        ' column is blank, so an abbreviation the user has already typed is kept.
                        If m_curCol = m_nmCol Then
                            '****** ｸﾞﾘｯﾄﾞ以外の項目を同時チェンジ ******

                            '略名
                            If Trim(m_curEditor.Text) <> "" And Trim(.Cells(m_curRow, m_rmCol).Text) = "" Then
                                txtRm.Text = Trim(m_curEditor.Text)
                                .Cells(m_curRow, m_rmCol).Text = txtRm.Text
                            End If
                            ' The hiragana reading collected in txtItiranKm during this edit is
                            ' appended to the existing column 6 text. For example, あい plus a
                            ' reading of うえ gives あいうえ.
                            txtItiranKm.Text = .Cells(m_curRow, 6).Text & txtItiranKm.Text
                            .Cells(m_curRow, 6).Text = txtItiranKm.Text

                        End If
                        If m_curEditor.Name = "txtItiranMstCd" Then
                            ' The master code goes in m_curCol and the m_Rm value in m_curCol + 1.
                            ' For example, a code in column 13 places its m_Rm in column 14.
                            .Cells(m_curRow, m_curCol + 1).Value = txtItiranMstCd.m_Rm

                        End If
                    End If
                End If

                If bolUp Then

                    'あとの処理で空行をチェックするため
                    '値の変更をシート上へ反映
                    .Cells(m_curRow, m_chgCol).Value = "1"
                    .RowHeader.Rows(m_curRow).BackColor = FK01.gcolorChangeRow

                    '最終行に達している場合は行追加
                    If m_curRow = .RowCount - 1 Then
                        SpdAddRow()
                    End If

                    ' Columns 3, 4 and 5 feed SetCurrentName, so it is refreshed for this row only
                    ' when one of them changes.
                    If m_curCol = 3 Or m_curCol = 4 Or m_curCol = 5 Then
                        SetCurrentName(m_curRow)
                    End If

                    '処理モード変更
                    SubChangeMode(MyMode.ItiranChanged)

                End If
            End With

        Catch ex As Exception
            Dim stack As New StackTrace()
            Dim stFrame As StackFrame = stack.GetFrame(0)
            strErrMsg = ex.Message & ControlChars.NewLine & ControlChars.NewLine & _
                        stFrame.GetMethod().ReflectedType.ToString() & ControlChars.NewLine & _
                        stFrame.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' A row whose column 2 value is true is locked from column 3 to the last column as
    ''' UnEditable_Skip and colored as a deleted row. Otherwise SetSpdCellLock resets the locks for
    ''' that row alone. A negative result from SetSpdCellLock ends the Try, and whatever strErrMsg
    ''' then holds is shown in Finally.
    ''' </summary>
    Private Sub SetLineBackColor(ByVal PI_Row As Integer)

        Dim strErrMsg As String = ""

        Try
            With Me.spdMaster.ActiveSheet
                '削除の場合----------------------------------------------------------------------
                '無効チェックは 2列目
                If .Cells(PI_Row, 2).Value Then
                    '削除行「変更後」項目をロック
                    SpdComm.SetCellState(spdMaster.ActiveSheet, PI_Row, 3, PI_Row, .ColumnCount - 1, SpdComm.genmCellState.UnEditable_Skip)

                    '読み取り専用にする
                    .Cells(PI_Row, 3, PI_Row, .ColumnCount - 1).BackColor = SpdComm.spdDeathRowBackColor

                    '行ロックをかけた為、値の変更をシート上へ反映
                    .RowHeader.Rows(PI_Row).BackColor = FK01.gcolorChangeRow

                Else
                    If SetSpdCellLock(PI_Row, PI_Row, strErrMsg) < 0 Then Exit Try

                End If
            End With

        Catch ex As Exception
            Dim stack As New StackTrace()
            Dim stFrame As StackFrame = stack.GetFrame(0)
            strErrMsg = ex.Message & ControlChars.NewLine & ControlChars.NewLine & _
                        stFrame.GetMethod().ReflectedType.ToString() & ControlChars.NewLine & _
                        stFrame.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' スプレッドの行追加
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SpdAddRow() As Integer

        Dim strErrMsg As String = ""
        ' RtnCode starts at -255 and becomes 0 only on success or when m_kengenAdd is False. In
        ' the latter case no row is added, yet 0 is still returned. An exception or a negative
        ' SetSpdCellLock result leaves it at -255.
        Dim RtnCode As Integer = -255

        Try
            If m_kengenAdd = False Then
                RtnCode = 0
                Exit Try
            End If

            With Me.spdMaster.ActiveSheet
                Dim Val As String
                '行追加
                .AddRows(.RowCount, 1)

                'シートの最終行をカレント行にする
                Dim CurRow As Integer = .RowCount - 1

                'セルスタイル設定
                .Cells(CurRow, 2).StyleName = C_STYLENAME_DELCHK
                ' The general text style is applied to columns 3 through the last column first,
                ' and the following lines then override single columns. Reversing the order would
                ' wipe out those overrides.
                .Cells(CurRow, 3, CurRow, .ColumnCount - 1).StyleName = C_STYLENAME_TEXT '全般
                .Cells(CurRow, 62).StyleName = C_STYLENAME_JUR
                .Cells(CurRow, 64).StyleName = C_STYLENAME_IRISUR
                '
                .Cells(CurRow, 31).StyleName = C_STYLENAME_DELCHK
                .Cells(CurRow, 32).StyleName = C_STYLENAME_TEXT_RIGHT
                .Cells(CurRow, 34).StyleName = C_STYLENAME_TEXT_RIGHT
                '
                .Cells(CurRow, 35).StyleName = C_STYLENAME_DELCHK
                .Cells(CurRow, 36).StyleName = C_STYLENAME_TEXT_RIGHT
                .Cells(CurRow, 38).StyleName = C_STYLENAME_TEXT_RIGHT
                ' Unlike the other style lines, this one restyles columns 66 to 93 in every row of
                ' the sheet, not only in the new row.
                .Cells(0, 66, .RowCount - 1, 93).StyleName = C_STYLENAME_TANKA
                .Cells(CurRow, 103).StyleName = C_STYLENAME_INTEGER

                'デフォルト行データ
                .Cells(CurRow, 9).Text = cboItiranJigyou.SelectedItem.Tag
                .Cells(CurRow, 10).Text = cboItiranJigyou.SelectedItem.Text
                Val = "1"
                .Cells(CurRow, 11).Text = Val
                .Cells(CurRow, 12).Text = MstDef.GetValListNm(m_listZaikoYouhi, Val)
                Val = "0"
                .Cells(CurRow, 15).Text = Val
                .Cells(CurRow, 16).Text = MstDef.GetValListNm(m_listLotFl, Val)
                Val = "0"
                .Cells(CurRow, 17).Text = Val
                .Cells(CurRow, 18).Text = MstDef.GetValListNm(m_listJurHissuFl, Val)
                .Cells(CurRow, 31).Value = False
                .Cells(CurRow, 35).Value = False
                ' The tax, stock-count and cost defaults come from FK01 values rather than
                ' literals. Each is still paired with its name looked up in the matching list.
                Val = FK01.gunyKAZEI_URI_CD
                .Cells(CurRow, 39).Text = Val
                .Cells(CurRow, 40).Text = MstDef.GetValListNm(m_listKazeiUri, Val)
                Val = FK01.gunyKAZEI_SIR_CD
                .Cells(CurRow, 41).Text = Val
                .Cells(CurRow, 42).Text = MstDef.GetValListNm(m_listKazeiSir, Val)
                Val = "0"
                .Cells(CurRow, 48).Text = Val
                .Cells(CurRow, 49).Text = MstDef.GetValListNm(m_listKngHsuFl, Val)
                Val = "1"
                .Cells(CurRow, 50).Text = Val
                .Cells(CurRow, 51).Text = MstDef.GetValListNm(m_listKakerituYouhi, Val)
                Val = FK01.gunyTANA_HOU
                .Cells(CurRow, 52).Text = Val
                .Cells(CurRow, 53).Text = MstDef.GetValListNm(m_listTanaHou, Val)
                Val = FK01.gunyGENKA_HOU
                .Cells(CurRow, 54).Text = Val
                .Cells(CurRow, 55).Text = MstDef.GetValListNm(m_listGenkaHou, Val)
                Val = "0"
                .Cells(CurRow, 56).Text = Val
                .Cells(CurRow, 57).Text = MstDef.GetValListNm(m_listTankaFl, Val)
                .Cells(CurRow, 62).Value = 0
                .Cells(CurRow, 64).Value = 0

                '価格をクリア
                .Cells(CurRow, 66).Value = 0
                .Cells(CurRow, 67).Value = 0
                .Cells(CurRow, 68).Value = 0
                .Cells(CurRow, 69).Value = 0
                .Cells(CurRow, 70).Value = 0
                .Cells(CurRow, 71).Value = 0
                .Cells(CurRow, 72).Value = 0
                .Cells(CurRow, 73).Value = 0
                .Cells(CurRow, 74).Value = 0
                .Cells(CurRow, 75).Value = 0
                .Cells(CurRow, 76).Value = 0
                .Cells(CurRow, 77).Value = 0
                .Cells(CurRow, 78).Value = 0
                .Cells(CurRow, 79).Value = 0
                .Cells(CurRow, 80).Value = 0
                .Cells(CurRow, 81).Value = 0
                .Cells(CurRow, 82).Value = 0
                .Cells(CurRow, 83).Value = 0
                .Cells(CurRow, 84).Value = 0
                .Cells(CurRow, 85).Value = 0
                .Cells(CurRow, 86).Value = 0
                .Cells(CurRow, 87).Value = 0
                .Cells(CurRow, 88).Value = 0
                .Cells(CurRow, 89).Value = 0
                .Cells(CurRow, 90).Value = 0
                .Cells(CurRow, 91).Value = 0
                .Cells(CurRow, 92).Value = 0
                .Cells(CurRow, 93).Value = 0

                Val = "1"
                .Cells(CurRow, 97).Text = Val
                .Cells(CurRow, 98).Text = MstDef.GetValListNm(m_listSiyoKbn, Val)
                ' Column 99 gets fixed text instead of a list lookup.
                .Cells(CurRow, 99).Text = "関係なし"        '源泉税区分
                ' SetSpdCellLock applies the lock state for the new row only. It runs after all
                ' the defaults have been written.
                If SetSpdCellLock(CurRow, CurRow, strErrMsg) < 0 Then Exit Try
            End With

            RtnCode = 0
        Catch ex As Exception
            Dim stack As New StackTrace()
            Dim stFrame As StackFrame = stack.GetFrame(0)
            strErrMsg = ex.Message & ControlChars.NewLine & ControlChars.NewLine & _
                        stFrame.GetMethod().ReflectedType.ToString() & ControlChars.NewLine & _
                        stFrame.GetMethod().Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return RtnCode
    End Function


#End Region

End Class

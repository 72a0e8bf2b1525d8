' Fills the record grid once a background load ends, and handles the function keys for this form.
' The F5 to F11 handlers branch on m_curTaisyo, which says whether the list grid or the
' single-record panel is active. btnF5.Enabled is read as the sign that there are unsaved edits,
' so F6 and F8 ask before discarding. Each handler gathers any failure text in strErrInfo and
' shows it once in its Finally block. Handlers that disable the form re-enable it there, except F5
' once its background update has started.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class FRM_M42_001
    Inherits FRM_COM01_001

    '-------------------------------------------------------------------------------
    ' 【モジュール名】  
    '       仕入先登録
    '-------------------------------------------------------------------------------
#Region "変数定数宣言"
    '仕入先登録―Private定数宣言	
    '仕入先登録―Private変数宣言
#End Region

#Region "イベントプロシージャ定義"

    ''' <summary>
    ''' Runs on the UI thread after bgWorkerHyoji finishes. It copies m_sirskData into spdMaster one
    ''' record per row, locks those rows, and appends the trailing blank entry row. It then
    ''' positions the editor at row 0, column 1. The mode changes to ItiranInit only if every step
    ''' succeeds.
    ''' </summary>
    Private Sub bgWorkerHyoji_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkerHyoji.RunWorkerCompleted
        Dim strErrInfo As String = ""

        ' If the worker ended with an exception, reading e.Result throws, and that lands in the
        ' Catch below. A Nothing result converts to 0 through CInt and counts as success.
        Try
            '処理結果の判定（正常以外なら終了）
            If CInt(e.Result) < 0 Then
                ' A negative result marks the load as failed. The form goes to InitErr mode and
                ' FK01_FncToTopGamenEx is handed strErrInfo. Whatever text that leaves in
                ' strErrInfo is shown by the Finally block.
                SubChangeMode(MyMode.InitErr)
                FK01_FncToTopGamenEx(Me.Handle, strErrInfo)
                Exit Try
            End If

            With spdMaster.ActiveSheet
                ' With zero records the styling and fill are skipped, so the sheet ends up with
                ' just the blank row added by SpdAddRow.
                .RowCount = m_sirskData.Count

                If .RowCount <> 0 Then
                    ' Order matters here. Column 1 gets the delete-check style and columns 2 to
                    ' last get plain text. The later lines then override single numeric and
                    ' right-aligned columns, so moving the broad text line below them would undo
                    ' those overrides. The column indexes are fixed, so inserting a column shifts
                    ' every number in this block and the loop below.
                    .Cells(0, 1, .RowCount - 1, 1).StyleName = C_STYLENAME_DELCHK
                    .Cells(0, 2, .RowCount - 1, .ColumnCount - 1).StyleName = C_STYLENAME_TEXT
                    .Cells(0, 69, .RowCount - 1, 69).StyleName = C_STYLENAME_INTEGER    '手形サイト
                    .Cells(0, 65, .RowCount - 1, 65).StyleName = C_STYLENAME_INTEGER    '単価掛率
                    .Cells(0, 102, .RowCount - 1, 102).StyleName = C_STYLENAME_INTEGER  'カウンター
                    .Cells(0, 95, .RowCount - 1, 95).StyleName = C_STYLENAME_INTEGER    '手数料
                    .Cells(0, 75, .RowCount - 1, 75).StyleName = C_STYLENAME_TEXT_RIGHT '奉行取引先
                    .Cells(0, 76, .RowCount - 1, 76).StyleName = C_STYLENAME_TEXT_RIGHT '大陣補助科目

                    ' Record i goes to row i, and each field has a fixed column from 2 to 102.
                    ' Coded fields are written as a pair: the raw code in one column and its
                    ' display name, looked up with GetValListNm, in the next (for example 37/38
                    ' and 41/42).
                    For i As Integer = 0 To m_sirskData.Count - 1
                        .Cells(i, 2).Text = Trim(m_sirskData(i).CD)                 'コード
                        .Cells(i, 3).Text = Trim(m_sirskData(i).NM1)                '名称１
                        .Cells(i, 4).Text = Trim(m_sirskData(i).NM2)                '名称２
                        .Cells(i, 5).Text = Trim(m_sirskData(i).KEISYO_NM)          '敬称
                        .Cells(i, 6).Text = Trim(m_sirskData(i).RM)                 '略称
                        .Cells(i, 7).Text = Trim(m_sirskData(i).KM)                 '（略称）カナ
                        .Cells(i, 8).Text = Trim(m_sirskData(i).POST_NO)            '郵便番号
                        .Cells(i, 9).Text = Trim(m_sirskData(i).ADR1)               '住所１
                        .Cells(i, 10).Text = Trim(m_sirskData(i).ADR2)               '住所２
                        .Cells(i, 11).Text = Trim(m_sirskData(i).TELNO)              '電話番号
                        .Cells(i, 12).Text = Trim(m_sirskData(i).FAXNO)              'FAX番号
                        .Cells(i, 13).Text = Trim(m_sirskData(i).MAIL)               'メールアドレス
                        .Cells(i, 14).Text = Trim(m_sirskData(i).URL)                'ＵＲＬ
                        .Cells(i, 15).Text = Trim(m_sirskData(i).BIKOU)              '備考（名刺画像）
                        .Cells(i, 16).Text = Trim(m_sirskData(i).BIKOU2)             '備考２（名刺画像）
                        .Cells(i, 17).Text = Trim(m_sirskData(i).BIKOU3)             '備考３（名刺画像）
                        .Cells(i, 18).Text = Trim(m_sirskData(i).SIRSK_KBN1)         '仕入先区分１
                        .Cells(i, 19).Text = Trim(m_sirskData(i).SIRSK_KBN2)         '仕入先区分２
                        .Cells(i, 20).Text = Trim(m_sirskData(i).SIRSK_KBN3)         '仕入先区分３
                        .Cells(i, 21).Text = Trim(m_sirskData(i).SIRSK_KBN4)         '仕入先区分４
                        .Cells(i, 22).Text = Trim(m_sirskData(i).SIRSK_KBN5)         '仕入先区分５
                        .Cells(i, 23).Text = Trim(m_sirskData(i).JIGYOU_CD)          '事業所コード
                        .Cells(i, 24).Text = Trim(m_sirskData(i).JIGYOU_RM)          '事業所名称
                        .Cells(i, 25).Text = Trim(m_sirskData(i).SIRSK_BNR_CD1)      '仕入先分類１コード
                        .Cells(i, 26).Text = Trim(m_sirskData(i).SIRSK_BNR_NM1)      '仕入先分類１名称
                        .Cells(i, 27).Text = Trim(m_sirskData(i).SIRSK_BNR_CD2)      '仕入先分類２コード
                        .Cells(i, 28).Text = Trim(m_sirskData(i).SIRSK_BNR_NM2)      '仕入先分類２名称
                        .Cells(i, 29).Text = Trim(m_sirskData(i).SIRSK_BNR_CD3)      '仕入先分類３コード
                        .Cells(i, 30).Text = Trim(m_sirskData(i).SIRSK_BNR_NM3)      '仕入先分類３名称
                        .Cells(i, 31).Text = Trim(m_sirskData(i).SIRSK_BNR_CD4)      '仕入先分類４コード
                        .Cells(i, 32).Text = Trim(m_sirskData(i).SIRSK_BNR_NM4)      '仕入先分類４名称
                        .Cells(i, 33).Text = Trim(m_sirskData(i).SIRSK_BNR_CD5)      '仕入先分類５コード
                        .Cells(i, 34).Text = Trim(m_sirskData(i).SIRSK_BNR_NM5)      '仕入先分類５名称
                        .Cells(i, 35).Text = Trim(m_sirskData(i).EIG_TNT_CD)         '営業担当コード
                        .Cells(i, 36).Text = Trim(m_sirskData(i).EIG_TNT_RM)         '営業担当名称
                        ' This field is written untrimmed, unlike the Trim() fields around it.
                        .Cells(i, 37).Text = m_sirskData(i).SIRSK_SYUBETU        '仕入先種別
                        .Cells(i, 38).Text = GetValListNm(m_listSirskSyubetu, m_sirskData(i).SIRSK_SYUBETU)
                        .Cells(i, 39).Text = Trim(m_sirskData(i).TIKU_CD)           '地区コード
                        .Cells(i, 40).Text = Trim(m_sirskData(i).TIKU_NM)           '地区名称
                        .Cells(i, 41).Text = m_sirskData(i).OYA_FL                    '親使用区分
                        .Cells(i, 42).Text = GetValListNm(m_listSihSiyoKbn, m_sirskData(i).OYA_FL)
                        .Cells(i, 43).Text = Trim(m_sirskData(i).SIHSK_CD)          '親仕入先コード
                        ' Numeric fields go into .Value rather than .Text, so the cell holds a
                        ' number that the integer style can format.
                        .Cells(i, 44).Value = m_sirskData(i).SIME_TYPE             '締日タイプ
                        ' These fields use the String.Trim method, not the Trim() function. A
                        ' Nothing value here throws and ends the fill through the Catch block,
                        ' where Trim() would have given "".
                        .Cells(i, 46).Text = m_sirskData(i).KAISYU_CD_TUDO.Trim  '回収コード(定期)
                        .Cells(i, 47).Text = m_sirskData(i).KAISYU_NM_TUDO.Trim  '回収コード(定期)
                        .Cells(i, 48).Value = m_sirskData(i).SIME_YMD1             '締日１
                        .Cells(i, 49).Text = m_sirskData(i).KAISYU_CD1.Trim      '回収コード１
                        .Cells(i, 50).Text = m_sirskData(i).KAISYU_NM1.Trim      '回収コード１(名称)
                        .Cells(i, 51).Value = m_sirskData(i).SIME_YMD2             '締日２
                        .Cells(i, 52).Text = m_sirskData(i).KAISYU_CD2.Trim      '回収コード２
                        .Cells(i, 53).Text = m_sirskData(i).KAISYU_NM2.Trim      '回収コード２(名称)
                        .Cells(i, 54).Value = m_sirskData(i).SIME_YMD3             '締日3
                        .Cells(i, 55).Text = m_sirskData(i).KAISYU_CD3.Trim      '回収コード３
                        .Cells(i, 56).Text = m_sirskData(i).KAISYU_NM3.Trim      '回収コード３(名称)
                        ' Column 45 is written after the closing-type and collection columns 44 to
                        ' 56. Moving it earlier is only safe if CreateSimeTypeString(i) does not
                        ' read those cells.
                        .Cells(i, 45).Text = CreateSimeTypeString(i)
                        .Cells(i, 57).Text = m_sirskData(i).TAX_PROC_FL     '課税方式
                        .Cells(i, 58).Text = GetValListNm(m_listTaxProcFl, m_sirskData(i).TAX_PROC_FL)
                        .Cells(i, 59).Text = m_sirskData(i).TAX_HSU_FL     '端数処理方式
                        .Cells(i, 60).Text = GetValListNm(m_listTaxHsuFl, m_sirskData(i).TAX_HSU_FL)
                        .Cells(i, 61).Text = m_sirskData(i).KNG_HSU_FL     '金額端数処理
                        .Cells(i, 62).Text = GetValListNm(m_listKngHsuFL, m_sirskData(i).KNG_HSU_FL)
                        .Cells(i, 63).Text = m_sirskData(i).TKA_SYURUI     '単価種類
                        .Cells(i, 64).Text = GetValListNm(m_listTkaSyurui, m_sirskData(i).TKA_SYURUI)
                        .Cells(i, 65).Value = m_sirskData(i).TKA_KAKE_RATE         '単価掛率
                        .Cells(i, 66).Text = Trim(m_sirskData(i).GOTANTOU)          '御担当
                        .Cells(i, 67).Text = m_sirskData(i).TESUURYO_FL     '手数料区分
                        .Cells(i, 68).Text = GetValListNm(m_listTesuuryoFl, m_sirskData(i).TESUURYO_FL)
                        .Cells(i, 69).Value = m_sirskData(i).TEGATA_SITE           '手形サイト
                        .Cells(i, 70).Text = Trim(m_sirskData(i).KOZA_CD)           '口座コード
                        .Cells(i, 71).Text = Trim(m_sirskData(i).KOZA_NM)           '口座名称
                        .Cells(i, 72).Text = Trim(m_sirskData(i).SOUSAI_TOKSK_CD)   '相殺得意先コード
                        .Cells(i, 73).Text = Trim(m_sirskData(i).SOUSAI_TOKSK_RM)    '相殺得意先名称
                        .Cells(i, 74).Text = m_sirskData(i).YAYOI_HJO            '弥生補助科目
                        .Cells(i, 75).Text = Trim(m_sirskData(i).BUGYO_TORISK)   '奉行取引先
                        .Cells(i, 76).Text = m_sirskData(i).DAIJIN_HJO           '大陣補助科目
                        .Cells(i, 77).Text = m_sirskData(i).SIYO_KBN             '使用区分
                        .Cells(i, 78).Text = GetValListNm(m_listSiyoKbn, m_sirskData(i).SIYO_KBN)
                        .Cells(i, 79).Text = m_sirskData(i).FB_FL                '除外区分
                        .Cells(i, 80).Text = GetValListNm(m_listFbFl, m_sirskData(i).FB_FL)
                        .Cells(i, 81).Text = Trim(m_sirskData(i).FB_BANK_CD)        '銀行コード
                        .Cells(i, 82).Text = Trim(m_sirskData(i).FB_BANK_NM)        '銀行名
                        .Cells(i, 83).Text = Trim(m_sirskData(i).FB_BANK_KN)        '銀行名カナ
                        .Cells(i, 84).Text = Trim(m_sirskData(i).FB_SITEN_CD)       '支店コード
                        .Cells(i, 85).Text = Trim(m_sirskData(i).FB_SITEN_NM)       '支店名
                        .Cells(i, 86).Text = Trim(m_sirskData(i).FB_SITEN_KN)       '支店名カナ
                        .Cells(i, 87).Text = Trim(m_sirskData(i).FB_KOZA_NO)        '振込口座番号
                        .Cells(i, 88).Text = m_sirskData(i).FB_KOZA_SYU          '振込口座種類
                        .Cells(i, 89).Text = GetValListNm(m_listFbKozaSyu, m_sirskData(i).FB_KOZA_SYU)
                        .Cells(i, 90).Text = Trim(m_sirskData(i).FB_KOZA_KN)        '受取人カナ
                        .Cells(i, 91).Text = m_sirskData(i).FB_TAKO_FL           'タコ区分
                        .Cells(i, 92).Text = GetValListNm(m_listFbTakoFl, m_sirskData(i).FB_TAKO_FL)
                        .Cells(i, 93).Text = m_sirskData(i).FB_TESURYO_FL        '手数料負担バンク区分
                        .Cells(i, 94).Text = GetValListNm(m_listFbTesuryoFl, m_sirskData(i).FB_TESURYO_FL)
                        .Cells(i, 95).Value = CStr(m_sirskData(i).FB_TESURYO)    '手数料
                        .Cells(i, 96).Text = m_sirskData(i).FB_FURI_HOU_FL       '振込方法区分
                        .Cells(i, 97).Text = GetValListNm(m_listFbFuriHouFl, m_sirskData(i).FB_FURI_HOU_FL)
                        ' A single display string is built from two fields, the date value and its
                        ' flag.
                        .Cells(i, 98).Text = CreateSeiqSimString(m_sirskData(i).SHA_SIM_YMD, m_sirskData(i).SHA_FL)                       '請求締日
                        .Cells(i, 99).Text = CStr(m_sirskData(i).TRK_YMD)        '登録年月日 
                        .Cells(i, 100).Text = CStr(m_sirskData(i).MNT_YMD)        '最終更新日
                        .Cells(i, 101).Text = m_sirskData(i).INPMAN              '最終作業者
                        .Cells(i, 102).Value = m_sirskData(i).CNTER             'カウンター
                    Next

                    ' Only the loaded rows 0 to RowCount-1 are locked. A negative result skips the
                    ' rest, leaving strErrInfo for the Finally message.
                    If SetSpdCellLock(0, .RowCount - 1, strErrInfo) < 0 Then Exit Try
                End If
            End With

            ' Appends the blank entry row after the data rows. F11 relies on the last row being
            ' this blank row.
            If SpdAddRow() < 0 Then Exit Try

            'コントロールを使用可能にする
            Me.Enabled = True
            ' The form is enabled here as well as in Finally, so the focus and editor calls below
            ' run on an enabled form.
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()

            With spdMaster.ActiveSheet
                SetCurrentName(.ActiveRowIndex)
            End With

            ' Two steps: first scroll so the first non-frozen column sits at top-left, then select
            ' column 1 with Nearest. That way the final selection does not scroll the view again.
            spdMaster.ActiveSheet.SetActiveCell(0, spdMaster.ActiveSheet.FrozenColumnCount)
            spdMaster.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left)

            spdMaster.ActiveSheet.SetActiveCell(0, 1)
            spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)

            ShowEditor(0, 1)
            ShowSetumei(0, 1)

            ' Reached only on full success. An early Exit Try leaves the mode unchanged.
            SubChangeMode(MyMode.ItiranInit)

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message names the form type and
            ' this handler.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strErrInfo = ex.Message & vbCrLf & vbCrLf &
                    sf.GetMethod.ReflectedType.ToString & vbCrLf &
                    sf.GetMethod.Name

        Finally
            'コントロールを使用可能にする
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()

            ' An empty strErrInfo means success or a silent exit, so no dialog is shown.
            If strErrInfo <> "" Then
                MessageBox.Show(strErrInfo, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Disables the form and runs the check for the active view. It then starts bgWorkerKousin for
    ''' the update. When m_curTaisyo is neither value, no check runs and the update starts directly.
    ''' </summary>
    Protected Overrides Sub SubF5Syori()
        Dim strErrInfo As String = ""
        ' Set only once the update is about to start. While it is True, Finally leaves the form
        ' disabled and the wait cursor showing during the background run.
        Dim blnStartKoushin As Boolean = False

        Try
            'コントロールを使用不可にする
            HideEditor(True)
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Ani_ProgressRev1.EndDsp()

            ' A negative check result exits before the worker starts. Finally then re-enables the
            ' form because blnStartKoushin is still False.
            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    'コントロールエラーチェック
                    If FncErrCheckItiran() < 0 Then Exit Try

                Case enmTaisyo.Kobetu
                    'コントロールエラーチェック
                    If FncErrCheckKobetu() < 0 Then Exit Try
            End Select

            '更新処理開始(バックグラウンド処理開始)
            blnStartKoushin = True
            bgWorkerKousin.RunWorkerAsync()
            ' Jumps straight to Finally. No message is shown, since strErrInfo is still "".
            Exit Try

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strErrInfo = ex.Message & vbCrLf & vbCrLf &
                    sf.GetMethod.ReflectedType.ToString & vbCrLf &
                    sf.GetMethod.Name
        Finally
            If strErrInfo <> "" Then
                MessageBox.Show(strErrInfo, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            If Not blnStartKoushin Then
                'コントロールを使用可能にする
                Me.Enabled = True
                Me.Cursor = Cursors.Default
                Ani_ProgressRev1.EndDsp()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Discards the current content. In list view it empties the grid back to one blank entry row
    ''' and clears the search condition and labels. In single view it resets the panel controls. In
    ''' both cases, when btnF5 is enabled it asks first, and answering No restores the editor or
    ''' focus and changes nothing.
    ''' </summary>
    Protected Overrides Sub SubF6Syori()
        Dim strErrInfo As String = ""

        Try
            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    'コントロールを使用不可にする
                    HideEditor(True)
                    If btnF5.Enabled = True Then
                        If MessageBox.Show("表示内容を破棄してよろしいですか？",
                                           "仕入先登録",
                                           MessageBoxButtons.YesNo,
                                           MessageBoxIcon.Question,
                                           MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then

                            ' A negative m_curRow means no remembered cell, so the editor returns
                            ' to row 0, column 2.
                            If m_curRow < 0 Then
                                ShowEditor(0, 2)
                            Else
                                ShowEditor(m_curRow, m_curCol)
                            End If
                            Exit Try
                        End If
                    End If
                    '表示内容を破棄
                    spdMaster.ActiveSheet.RowCount = 0
                    'スプレッドに初期表示用の行を追加
                    SpdAddRow()
                    'ロックを外す
                    spdMaster.ActiveSheet.SetActiveCell(0, spdMaster.ActiveSheet.FrozenColumnCount + 1)
                    ' Same two-step positioning as after loading. The first step scrolls to the
                    ' column just past the frozen ones.
                    spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
                    '最初のセルを選択
                    spdMaster.ActiveSheet.SetActiveCell(0, 1)
                    spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
                    '最初のセルを表示
                    ShowEditor(0, 1)
                    ' Clears the description, current-name label and search condition, then puts
                    ' focus in the condition box for the next search.
                    lblSetumei.Text = ""
                    lblCurrentName.Text = ""
                    txtJoken.Text = ""
                    Me.ActiveControl = txtJoken
                    SubChangeMode(MyMode.ItiranInit)

                Case enmTaisyo.Kobetu
                    If btnF5.Enabled = True Then
                        If MessageBox.Show("表示内容を破棄してよろしいですか？",
                                           "仕入先登録",
                                           MessageBoxButtons.YesNo,
                                           MessageBoxIcon.Question,
                                           MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                            ' On No, focus returns to txtNm1 and the panel is left as it was.
                            Me.ActiveControl = txtNm1
                            Exit Try
                        End If
                    End If
                    '表示内容をクリア
                    KobetuInitContorl()
                    ' After the reset, focus starts at the code box so a new code can be typed.
                    Me.ActiveControl = txtCd
                    SubChangeMode(MyMode.KobetuInit)
            End Select


        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strErrInfo = ex.Message & vbCrLf & vbCrLf &
                    sf.GetMethod.ReflectedType.ToString & vbCrLf &
                    sf.GetMethod.Name

        Finally
            'コントロールを使用可能にする
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()

            If strErrInfo <> "" Then
                MessageBox.Show(strErrInfo, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    Protected Overrides Sub SubF7Syori()
    End Sub

    ''' <summary>
    ''' Switches between the list grid and the single-record panel. If there are unsaved edits it
    ''' asks first, defaulting to No. On No, the editor or focus goes back where the user was and no
    ''' switch happens.
    ''' </summary>
    Protected Overrides Sub SubF8Syori()
        Dim strErrInfo As String = ""
        Try
            If btnF5.Enabled = True Then
                If MessageBox.Show("入力内容は登録されていません。破棄してもよろしいですか？",
                           "仕入先登録",
                           MessageBoxButtons.YesNo,
                           MessageBoxIcon.Question,
                           MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then

                    Select Case m_curTaisyo
                        Case enmTaisyo.Itiran
                            ShowEditor(spdMaster.ActiveSheet.ActiveRowIndex, spdMaster.ActiveSheet.ActiveColumnIndex)

                        Case enmTaisyo.Kobetu
                            ' A read-only code box means an existing record is shown, so focus
                            ' goes to the name box instead.
                            If txtCd.ReadOnly = False Then
                                Me.ActiveControl = txtCd
                            Else
                                Me.ActiveControl = txtNm1
                            End If
                    End Select

                    Exit Try
                End If
            End If

            If m_curTaisyo = enmTaisyo.Itiran Then
                HideEditor(True)
                ' Opens the single panel on the code in column 2 of the remembered row. If
                ' m_curRow is outside 0 to RowCount-1 it passes "" instead.
                If spdMaster.ActiveSheet.RowCount > m_curRow And m_curRow >= 0 Then
                    ShowKobetuPanel(SpdComm.GetCellValue_String(spdMaster.ActiveSheet, m_curRow, 2))
                Else
                    ShowKobetuPanel("")
                End If
            Else
                ' Any view other than the list returns to the list panel.
                ShowItiranPanel()
            End If

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strErrInfo = ex.Message & vbCrLf & vbCrLf &
                    sf.GetMethod.ReflectedType.ToString & vbCrLf &
                    sf.GetMethod.Name

        Finally
            'コントロールを使用可能にする
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()

            If strErrInfo <> "" Then
                MessageBox.Show(strErrInfo, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the record whose code is in txtCd after a confirmation that defaults to No. On
    ''' success the single panel is reopened with "". A negative FncDelete result leaves its error
    ''' text in strErrInfo for Finally to show.
    ''' </summary>
    Protected Overrides Sub SubF9Syori()
        Dim strErrInfo As String = ""

        Try
            If MessageBox.Show("表示中の仕入先を削除してもよろしいですか？",
                                "仕入先登録",
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Question,
                                MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                Me.ActiveControl = txtNm1
                Exit Try
            End If

            'コントロールを使用不可にする
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' The form is disabled only for the delete call. Finally re-enables it whether the
            ' call succeeds or fails.
            With m_clsSirsk
                If .FncDelete(txtCd.Text, True, strErrInfo) < 0 Then
                    Exit Try
                End If
            End With

            'コントロールを使用可能にする
            Me.Enabled = True
            Me.Cursor = Cursors.Default

            ' Reached only after a successful delete. It runs on an enabled form.
            ShowKobetuPanel("")

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strErrInfo = ex.Message & vbCrLf & vbCrLf &
                    sf.GetMethod.ReflectedType.ToString & vbCrLf &
                    sf.GetMethod.Name

        Finally
            'コントロールを使用可能にする
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Ani_ProgressRev1.EndDsp()

            If strErrInfo <> "" Then
                MessageBox.Show(strErrInfo, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens FRM_M42_002 modally. The F10 button shows as in use until the dialog closes and is
    ''' disposed.
    ''' </summary>
    Protected Overrides Sub SubF10Syori()
        '一般　一覧出力
        Dim frmGamen As New FRM_M42_002

        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.InUse)
        frmGamen.ShowDialog(Me)
        frmGamen.Dispose()
        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)

    End Sub

    ''' <summary>
    ''' In list view, duplicates the active row into the trailing blank row and adds a new blank
    ''' row. In single view, asks for a code through FRM_M42_004 and turns the current panel into a
    ''' new entry under that code, keeping the other field values. Nothing happens when the active
    ''' row is the blank last row.
    ''' </summary>
    Protected Overrides Sub SubF11Syori()
        Dim strErrInfo As String = ""

        Dim frmGamen As FRM_M42_004 = Nothing

        Try
            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    With spdMaster.ActiveSheet
                        'if bottom Then
                        If .ActiveRowIndex = .RowCount - 1 Then Exit Try

                        'コントロールを使用不可にする
                        HideEditor(True)

                        ' Example: with 4 data rows plus the blank row (RowCount 5) and row 1
                        ' active, columns 2 to 78 of row 1 are copied into row 4. Row 4 is then
                        ' locked and marked with gcolorChangeRow, and SpdAddRow makes RowCount 6
                        ' with a blank row 5. Columns 79 to 102 (transfer details, dates, author,
                        ' counter) are not copied.
                        Dim intAddRow As Integer = .RowCount - 1
                        Dim intCopyRow As Integer = .ActiveRowIndex
                        '選択中の行を最終行にコピー（2列目から78列目まで）
                        For i As Integer = 2 To 78
                            .Cells(intAddRow, i).Value = .Cells(intCopyRow, i).Value
                        Next
                        'ロックをかける
                        If SetSpdCellLock(intAddRow, intAddRow, strErrInfo) < 0 Then Exit Try

                        'スプレッドに空白の行を追加
                        If SpdAddRow() < 0 Then Exit Try
                        'スプレッド行見出し背景色を設定
                        .RowHeader.Rows(intAddRow).BackColor = gcolorChangeRow
                        'ロックを外す
                        spdMaster.ActiveSheet.SetActiveCell(intAddRow, 6)
                        ' Scrolls so the copied row is at the top, then selects column 1 of it
                        ' without further scrolling. The editor then opens on its code column.
                        spdMaster.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left)
                        spdMaster.ActiveSheet.SetActiveCell(intAddRow, 1)
                        spdMaster.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
                        'エディタ表示
                        ShowEditor(intAddRow, 2)
                        ShowSetumei(intAddRow, 2)
                    End With

                    '一覧変更中
                    SubChangeMode(MyMode.ItiranChanged)

                Case enmTaisyo.Kobetu
                    frmGamen = New FRM_M42_004
                    frmGamen.txtNewSirskCd.Text = txtCd.Text
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.InUse)
                    ' Anything but OK cancels. The dialog is disposed and set to Nothing here, so
                    ' Finally does not dispose it again.
                    If frmGamen.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                        frmGamen.Dispose()
                        frmGamen = Nothing
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)
                        Exit Try
                    End If

                    ' Marks the panel as a new entry with the chosen code. Last-update date and
                    ' author are cleared and the counter is reset to "0回". The other field values
                    ' on the panel stay as they were.
                    lblMode.Text = "新規"
                    lblMode.BackColor = gcolorModeNew

                    txtCd.Text = frmGamen.txtNewSirskCd.Text
                    lblMntYmd.Text = ""
                    lblInpman.Text = ""
                    lblCnter.Text = "0回"

                    frmGamen.Dispose()
                    frmGamen = Nothing
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)

                    Me.ActiveControl = txtNm1
                    SubChangeMode(MyMode.KobetuAdd)
            End Select

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            strErrInfo = ex.Message & vbCrLf & vbCrLf &
                    sf.GetMethod.ReflectedType.ToString & vbCrLf &
                    sf.GetMethod.Name

        Finally
            If strErrInfo <> "" Then
                MessageBox.Show(strErrInfo, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            ' Disposes the dialog only when an exception skipped the normal cleanup.
            If frmGamen IsNot Nothing Then
                frmGamen.Dispose()
                frmGamen = Nothing
            End If
        End Try
    End Sub

#End Region

End Class

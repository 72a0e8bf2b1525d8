' Handles the product registration screen's function keys and the end of the background list load.
' When bgWorkerHyoji finishes, its completion handler copies m_hinData into the spdMaster grid,
' styles and locks the cells, appends a blank entry row and switches to the list's initial mode.
' F5 validates input, then starts bgWorkerKousin; F6 clears, F8 switches between the list and
' single-item panels, F9 deletes, F10 opens another dialog and F11 copies a row or starts a new
' item. m_curTaisyo picks the list or single-item branch in each key handler, btnF5.Enabled
' decides whether to ask before discarding input, and m_curRow/m_curCol remember the cell to
' return to. Each handler clears the busy state (disabled form, wait cursor, progress animation)
' in its Finally block, except F5 once its worker has started and F10, which has no Try.
Option Strict On
Option Explicit On

Imports FK01
Imports System.Reflection
Imports FarPoint.Win.Spread

'************************************************************************************************
'　クラス名：商品登録
'*************************************************************************************************
Partial Public Class FRM_M52_001
    Inherits FRM_COM01_001


#Region "一覧用BGW"
    ''' <summary>
    ''' BackgroundWorker raises this on the form's thread. A negative e.Result marks a failed load;
    ''' any other result means m_hinData is taken as ready to render.
    ''' </summary>
    Private Sub bgWorkerHyoji_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorkerHyoji.RunWorkerCompleted

        ' Whatever text strMsg holds when Finally runs is shown in one message box, so it must
        ' stay empty on success.
        Dim strMsg As String = ""

        Try
            ' If the worker threw, reading e.Result itself throws and the Catch below reports it.
            ' A Nothing result converts to 0 with CInt and counts as success.
            If CInt(e.Result) < 0 Then
                'エラーの場合初期化状態に戻す
                SubChangeMode(MyMode.InitErr)
                ' The form handle and strMsg go to the shared FK01 routine after the mode change.
                ' Exit Try skips all grid work, but Finally still restores the form.
                FK01.FK01_FncToTopGamenEx(Me.Handle, strMsg)
                Exit Try
            End If

            ' An empty m_hinData gives zero rows, so styling and filling are skipped and the code
            ' goes straight to adding the entry row.
            With spdMaster.ActiveSheet

                '行数設定
                .RowCount = m_hinData.Count

                '罫線設定（一旦行設定して、スタイル解除）
                If .RowCount <> 0 Then

                    ' Column 2 gets the check style, and column 3 to the last column gets the text
                    ' style first. The narrower ranges below must come after this broad one, or
                    ' the text style would overwrite them.
                    .Cells(0, 2, .RowCount - 1, 2).StyleName = C_STYLENAME_DELCHK                   '削除チェックスタイル
                    .Cells(0, 3, .RowCount - 1, .ColumnCount - 1).StyleName = C_STYLENAME_TEXT      '文字列

                    ' Only the weight-unit and quantity columns get numeric styles here; their
                    ' names in columns 63 and 65 keep the text style.
                    .Cells(0, 62, .RowCount - 1, 62).StyleName = C_STYLENAME_JUR                    '重量単位
                    .Cells(0, 64, .RowCount - 1, 64).StyleName = C_STYLENAME_IRISUR                 '入数

                    ' Columns 31 and 35 get the check style and are filled with Value below, so
                    ' their flags show as check boxes, not text.
                    .Cells(0, 31, .RowCount - 1, 31).StyleName = C_STYLENAME_DELCHK                 '小計品フラグ
                    .Cells(0, 32, .RowCount - 1, 32).StyleName = C_STYLENAME_TEXT_RIGHT             '部門仮科目
                    .Cells(0, 34, .RowCount - 1, 34).StyleName = C_STYLENAME_TEXT_RIGHT             '代理部門仮科目
                    .Cells(0, 35, .RowCount - 1, 35).StyleName = C_STYLENAME_DELCHK                 '起票単位優先フラグ
                    .Cells(0, 36, .RowCount - 1, 36).StyleName = C_STYLENAME_TEXT_RIGHT             '部門補助科目
                    .Cells(0, 38, .RowCount - 1, 38).StyleName = C_STYLENAME_TEXT_RIGHT             '代理部門仮補助科目

                    ' One range covers the price columns 66 through 93, which is 28 columns.
                    .Cells(0, 66, .RowCount - 1, 93).StyleName = C_STYLENAME_TANKA                  '単価
                    ' The counter column 103 is styled as an integer and is filled with Value at
                    ' the end of each row.
                    .Cells(0, 103, .RowCount - 1, 103).StyleName = C_STYLENAME_INTEGER              '回数

                    'データ設定
                    For i As Integer = 0 To m_hinData.Count - 1

                        ' Column 1 takes denCount as a raw value. Column 0 and the delete check in
                        ' column 2 are not written here.
                        .Cells(i, 1).Value = m_hinData(i).denCount
                        ' Trim strips leading and trailing spaces from each stored string before
                        ' it is shown.
                        .Cells(i, 3).Text = Trim(m_hinData(i).CD)
                        .Cells(i, 4).Text = Trim(m_hinData(i).NM1)
                        .Cells(i, 5).Text = Trim(m_hinData(i).NM2)
                        .Cells(i, 6).Text = Trim(m_hinData(i).KM)
                        .Cells(i, 7).Text = Trim(m_hinData(i).RM)
                        .Cells(i, 8).Text = Trim(m_hinData(i).TANI_NM)
                        .Cells(i, 9).Text = Trim(m_hinData(i).JIGYOU_CD)
                        .Cells(i, 10).Text = Trim(m_hinData(i).JIGYOU_RM)
                        ' Coded fields fill two columns: the raw number as text, then its display
                        ' name. MstDef.GetValListNm looks the name up in the matching MDL_M52_Main
                        ' list; for example, ZAIKO_YOUHI goes into columns 11 and 12.
                        .Cells(i, 11).Text = CStr(m_hinData(i).ZAIKO_YOUHI)
                        .Cells(i, 12).Text = MstDef.GetValListNm(MDL_M52_Main.m_listZaikoYouhi, CInt(m_hinData(i).ZAIKO_YOUHI))
                        .Cells(i, 13).Text = Trim(m_hinData(i).SOUKO_CD)
                        .Cells(i, 14).Text = Trim(m_hinData(i).SOUKO_RM)
                        .Cells(i, 15).Text = CStr(m_hinData(i).LOT_FL)
                        .Cells(i, 16).Text = MstDef.GetValListNm(MDL_M52_Main.m_listLotFl, CInt(m_hinData(i).LOT_FL))
                        .Cells(i, 17).Text = CStr(m_hinData(i).JUR_HISSU_FL)
                        .Cells(i, 18).Text = MstDef.GetValListNm(MDL_M52_Main.m_listJurHissuFl, CInt(m_hinData(i).JUR_HISSU_FL))

                        ' Six category code/name pairs fill columns 19 to 30 in order, code in the
                        ' even column and name in the odd one.
                        .Cells(i, 19).Text = Trim(m_hinData(i).HIN_BNR_CD1)
                        .Cells(i, 20).Text = Trim(m_hinData(i).HIN_BNR_NM1)
                        .Cells(i, 21).Text = Trim(m_hinData(i).HIN_BNR_CD2)
                        .Cells(i, 22).Text = Trim(m_hinData(i).HIN_BNR_NM2)
                        .Cells(i, 23).Text = Trim(m_hinData(i).HIN_BNR_CD3)
                        .Cells(i, 24).Text = Trim(m_hinData(i).HIN_BNR_NM3)
                        .Cells(i, 25).Text = Trim(m_hinData(i).HIN_BNR_CD4)
                        .Cells(i, 26).Text = Trim(m_hinData(i).HIN_BNR_NM4)
                        .Cells(i, 27).Text = Trim(m_hinData(i).HIN_BNR_CD5)
                        .Cells(i, 28).Text = Trim(m_hinData(i).HIN_BNR_NM5)
                        .Cells(i, 29).Text = Trim(m_hinData(i).HIN_BNR_CD6)
                        .Cells(i, 30).Text = Trim(m_hinData(i).HIN_BNR_NM6)
                        ' Columns 31 to 47 hold the flags, account codes, tax class code/name
                        ' pairs and the five item classes.
                        .Cells(i, 31).Value = m_hinData(i).SYOKEIHI_FL                                  '小計品フラグ
                        .Cells(i, 32).Text = Trim(m_hinData(i).BUGYO_KARI_KMK)                          '部門仮科目
                        .Cells(i, 33).Text = Trim(m_hinData(i).YAYOI_KARI_KMK)                          '代理部門仮科目
                        .Cells(i, 34).Text = Trim(m_hinData(i).DAIJIN_KARI_KMK)                         '代行部門仮科目
                        .Cells(i, 35).Value = m_hinData(i).YAYOI_KARI_HJO_FL                            '起票単位優先フラグ
                        .Cells(i, 36).Text = Trim(m_hinData(i).BUGYO_KARI_HJO)                          '部門仮補助科目
                        .Cells(i, 37).Text = Trim(m_hinData(i).YAYOI_KARI_HJO)                          '代理部門仮補助科目
                        .Cells(i, 38).Text = Trim(m_hinData(i).DAIJIN_KARI_HJO)                         '代行部門仮補助科目
                        .Cells(i, 39).Text = Trim(m_hinData(i).KAZEI_URICD)                             '課税売上区分
                        .Cells(i, 40).Text = Trim(m_hinData(i).KAZEI_URIRM)
                        .Cells(i, 41).Text = Trim(m_hinData(i).KAZEI_SIRCD)                             '課税仕入区分
                        .Cells(i, 42).Text = Trim(m_hinData(i).KAZEI_SIRRM)
                        .Cells(i, 43).Text = Trim(m_hinData(i).HIN_KBN1)                                '品区分1
                        .Cells(i, 44).Text = Trim(m_hinData(i).HIN_KBN2)                                '品区分2
                        .Cells(i, 45).Text = Trim(m_hinData(i).HIN_KBN3)                                '品区分3
                        .Cells(i, 46).Text = Trim(m_hinData(i).HIN_KBN4)                                '品区分4
                        .Cells(i, 47).Text = Trim(m_hinData(i).HIN_KBN5)                                '品区分5

                        ' Columns 62 to 65 are filled out of index order (65 before 64); each
                        ' write targets its own cell, so the order has no effect.
                        .Cells(i, 62).Value = m_hinData(i).TANI_JUR                                     '重量単位
                        .Cells(i, 63).Text = Trim(m_hinData(i).JUR_TANI_NM)
                        .Cells(i, 65).Text = Trim(m_hinData(i).CASE_TANI_NM)                            'ケース単位名
                        .Cells(i, 64).Value = m_hinData(i).HIRI_SUR                                     '入数
                        ' The code/name pattern resumes for the management digits, rate need,
                        ' stocktaking method, cost method and price setting flags in columns 48 to
                        ' 57.
                        .Cells(i, 48).Text = CStr(m_hinData(i).KNG_HSU_FL)                              '管理桁数フラグ
                        .Cells(i, 49).Text = MstDef.GetValListNm(MDL_M52_Main.m_listKngHsuFl, CInt(m_hinData(i).KNG_HSU_FL))
                        .Cells(i, 50).Text = CStr(m_hinData(i).KAKERITU_YOUHI)                          '掛率要否
                        .Cells(i, 51).Text = MstDef.GetValListNm(MDL_M52_Main.m_listKakerituYouhi, CInt(m_hinData(i).KAKERITU_YOUHI))
                        .Cells(i, 52).Text = CStr(m_hinData(i).TANA_HOU)                                '棚卸方法
                        .Cells(i, 53).Text = MstDef.GetValListNm(MDL_M52_Main.m_listTanaHou, CInt(m_hinData(i).TANA_HOU))
                        .Cells(i, 54).Text = CStr(m_hinData(i).GENKA_HOU)                               '原価方法
                        .Cells(i, 55).Text = MstDef.GetValListNm(MDL_M52_Main.m_listGenkaHou, CInt(m_hinData(i).GENKA_HOU))
                        .Cells(i, 56).Text = CStr(m_hinData(i).TANKA_FL)                                '単価設定区分
                        .Cells(i, 57).Text = MstDef.GetValListNm(MDL_M52_Main.m_listTankaFl, CInt(m_hinData(i).TANKA_FL))
                        ' Customer and supplier code/name pairs fill columns 58 to 61.
                        .Cells(i, 58).Text = Trim(m_hinData(i).TOKSK_CD)                                '得意先CD
                        .Cells(i, 59).Text = Trim(m_hinData(i).TOKSK_RM)
                        .Cells(i, 60).Text = Trim(m_hinData(i).SIRSK_CD)                                '仕入先CD
                        .Cells(i, 61).Text = Trim(m_hinData(i).SIRSK_RM)
                        ' The prices go in with Value, so the price style on columns 66 to 93
                        ' formats them as numbers. Each tax-excluded/tax-included pair sits in
                        ' adjacent columns.
                        .Cells(i, 66).Value = m_hinData(i).HGEN_TNK_NUKI                                '包装 原 単価 抜
                        .Cells(i, 67).Value = m_hinData(i).HGEN_CASE_TNK_NUKI                           '包装 原 ケース単価 抜
                        .Cells(i, 68).Value = m_hinData(i).HGEN_JUR_TNK_NUKI                            '包装 原 重量単価 抜
                        .Cells(i, 69).Value = m_hinData(i).HURI_TNK_NUKI                                '普通 単価 抜
                        .Cells(i, 70).Value = m_hinData(i).HURI_TNK_KOMI                                '普通 単価 込
                        .Cells(i, 71).Value = m_hinData(i).HURI_CASE_TNK_NUKI                           '普通 ケース 単価 抜
                        .Cells(i, 72).Value = m_hinData(i).HURI_CASE_TNK_KOMI                           '普通 ケース 単価 込
                        .Cells(i, 73).Value = m_hinData(i).HURI_JUR_TNK_NUKI                            '普通 重量 単価 抜
                        .Cells(i, 74).Value = m_hinData(i).HURI_JUR_TNK_KOMI                            '普通 重量 単価 込
                        .Cells(i, 75).Value = m_hinData(i).URI_TNK1_NUKI                                '売上単価1 抜
                        .Cells(i, 76).Value = m_hinData(i).URI_TNK1_KOMI                                '売上単価1 込
                        .Cells(i, 77).Value = m_hinData(i).URI_TNK2_NUKI                                '売上単価2 抜
                        .Cells(i, 78).Value = m_hinData(i).URI_TNK2_KOMI                                '売上単価2 込
                        .Cells(i, 79).Value = m_hinData(i).URI_TNK3_NUKI                                '売上単価3 抜
                        .Cells(i, 80).Value = m_hinData(i).URI_TNK3_KOMI                                '売上単価3 込
                        .Cells(i, 81).Value = m_hinData(i).URI_TNK4_NUKI                                '売上単価4 抜
                        .Cells(i, 82).Value = m_hinData(i).URI_TNK4_KOMI                                '売上単価4 込
                        .Cells(i, 83).Value = m_hinData(i).URI_JUR_TNK1_NUKI                            '売上重量単価1 抜
                        .Cells(i, 84).Value = m_hinData(i).URI_JUR_TNK1_KOMI                            '売上重量単価1 込
                        .Cells(i, 85).Value = m_hinData(i).URI_JUR_TNK2_NUKI                            '売上重量単価2 抜
                        .Cells(i, 86).Value = m_hinData(i).URI_JUR_TNK2_KOMI                            '売上重量単価2 込
                        .Cells(i, 87).Value = m_hinData(i).URI_JUR_TNK3_NUKI                            '売上重量単価3 抜
                        .Cells(i, 88).Value = m_hinData(i).URI_JUR_TNK3_KOMI                            '売上重量単価3 込
                        .Cells(i, 89).Value = m_hinData(i).URI_JUR_TNK4_NUKI                            '売上重量単価4 抜
                        .Cells(i, 90).Value = m_hinData(i).URI_JUR_TNK4_KOMI                            '売上重量単価4 込
                        .Cells(i, 91).Value = m_hinData(i).HSIR_TNK_NUKI                                '包装仕入単価 抜
                        .Cells(i, 92).Value = m_hinData(i).HSIR_TNK_KOMI                                '包装仕入単価 込
                        .Cells(i, 93).Value = m_hinData(i).ZAIKO_TNK_NUKI                               '在庫単価 抜
                        ' The three remark fields fill columns 94 to 96 as trimmed text.
                        .Cells(i, 94).Text = Trim(m_hinData(i).BIKOU)                                   '備考
                        .Cells(i, 95).Text = Trim(m_hinData(i).BIKOU2)
                        .Cells(i, 96).Text = Trim(m_hinData(i).BIKOU3)
                        ' The usage class follows the code/name pattern in columns 97 and 98.
                        .Cells(i, 97).Text = CStr(m_hinData(i).SIYO_KBN)                                '使用区分
                        .Cells(i, 98).Text = MstDef.GetValListNm(MDL_M52_Main.m_listSiyoKbn, CInt(m_hinData(i).SIYO_KBN))
                        ' Only KanseiHin and SetHin get their own labels. Every other value of
                        ' KOUSEI_FL shows the third label.
                        Select Case m_hinData(i).KOUSEI_FL                                      '構成区分
                            Case FKDef.genmKouseiFl.KanseiHin : .Cells(i, 99).Text = "完成品"
                            Case FKDef.genmKouseiFl.SetHin : .Cells(i, 99).Text = "セット品"
                            Case Else : .Cells(i, 99).Text = "関係なし"
                        End Select
                        ' The dates and the input person are copied without Trim, unlike the other
                        ' text fields.
                        .Cells(i, 100).Text = m_hinData(i).TRK_YMD                              '登録日付
                        .Cells(i, 101).Text = m_hinData(i).MNT_YMD                              '更新日付
                        .Cells(i, 102).Text = m_hinData(i).INPMAN                               '入力者
                        .Cells(i, 103).Value = m_hinData(i).CNTER                               '回数

                    Next

                    'セルの編集制御設定
                    If Me.SetSpdCellLock(0, .RowCount - 1, strMsg) < 0 Then
                        Exit Try
                    End If

                End If
            End With

            '末行追加
            If Me.SpdAddRow() < 0 Then
                Exit Try
            End If

            '終了時の処理

            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Me.Ani_ProgressRev1.EndDsp()

            ' This reads ActiveRowIndex before the SetActiveCell calls below move the active cell
            ' to row 0.
            SetCurrentName(spdMaster.ActiveSheet.ActiveRowIndex)

            '一覧モードへ切り替え
            spdMaster.ActiveSheet.SetActiveCell(0, spdMaster.ActiveSheet.FrozenColumnCount)
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, HorizontalPosition.Left)
            spdMaster.ActiveSheet.SetActiveCell(0, 2)
            spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, HorizontalPosition.Nearest)

            ' The editor opens on row 0, column 2, which is the delete check column styled above.
            ShowEditor(0, 2)

            ' The list initial mode is set only after a fully successful load. Every Exit Try path
            ' leaves the mode unchanged, except the error path, which sets InitErr.
            SubChangeMode(MyMode.ItiranInit)

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this handler, so the message names this method and
            ' its class, not the place the exception came from.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message + vbCrLf + vbCrLf + st.GetMethod.ReflectedType.ToString + vbCrLf + st.GetMethod.Name

        Finally
            ' This runs on every path, including Exit Try and exceptions, so the form is never
            ' left disabled.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Me.Ani_ProgressRev1.EndDsp()

            ' An Exit Try path that leaves strMsg empty shows no message at all.
            If strMsg <> "" Then
                '以外の場合エラーメッセージ表示
                MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub
#End Region

#Region "頭カット　共通処理　データ保存"
    ''' <summary>
    ''' 頭カット共通処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SubF5Syori()

        ' Any error text from the checks or an exception ends up here and is shown once in
        ' Finally.
        Dim strMsg As String = ""
        ' blnBgwCall is True only once the update worker has been started. Finally then leaves the
        ' form disabled and the progress animation running.
        Dim blnBgwCall As Boolean = False

        Try
            ' The form is locked and progress shown before validation. Every early exit below
            ' depends on Finally to unlock it, because blnBgwCall is still False.
            Me.HideEditor(True)
            lblSetumei.Text = ""
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Me.Ani_ProgressRev1.StartDsp()

            '入力チェック
            Select Case m_curTaisyo

                Case enmTaisyo.Itiran
                    '一覧登録処理
                    If Me.FncErrCheckItiran() < 0 Then
                        Exit Try
                    End If

                Case enmTaisyo.Kobetu
                    '個別登録処理
                    If Me.FncErrCheckKobetu() < 0 Then
                        Exit Try
                    End If

            End Select

            ' The flag is set just before the start, so a failed check never marks the worker as
            ' running.
            blnBgwCall = True
            ' RunWorkerAsync returns at once; the saving runs in bgWorkerKousin on another thread.
            bgWorkerKousin.RunWorkerAsync()

        Catch ex As Exception
            ' The message names SubF5Syori because frame 0 is this method.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message + vbCrLf + vbCrLf + st.GetMethod.ReflectedType.ToString + vbCrLf + st.GetMethod.Name
        Finally
            '例外処理発生時にメッセージ表示
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            ' The busy state is cleared only when no worker run was started.
            If blnBgwCall = False Then
                Me.Enabled = True
                Me.Cursor = Cursors.Default
                Me.Ani_ProgressRev1.EndDsp()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' In list mode, F6 empties the grid down to the entry row and focuses the search box. In
    ''' single-item mode, it resets the item controls and focuses the code box. In both modes it
    ''' asks first if btnF5 is enabled.
    ''' </summary>
    Protected Overrides Sub SubF6Syori()

        Dim strMsg As String = ""

        Try

            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    Me.HideEditor(True)
                    ' An enabled F5 button counts as having unsaved input, so confirmation is
                    ' asked only then. On No, the editor returns to the remembered cell, or to
                    ' (0,3) when m_curRow is negative.
                    If btnF5.Enabled = True Then
                        If MessageBox.Show("表示内容を破棄してよろしいですか？", "商品登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                            If m_curRow < 0 Then
                                Me.ShowEditor(0, 3)
                            Else
                                Me.ShowEditor(m_curRow, m_curCol)
                            End If
                            Exit Try
                        End If
                    End If

                    '末行追加
                    Me.spdMaster.ActiveSheet.RowCount = 0
                    Me.SpdAddRow()
                    '一覧モードへ切り替え
                    spdMaster.ActiveSheet.SetActiveCell(0, 5)
                    spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, HorizontalPosition.Left)
                    spdMaster.ActiveSheet.SetActiveCell(0, 2)
                    spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, HorizontalPosition.Nearest)
                    Me.ShowEditor(0, 2)

                    ' The description, the current name label and the search box are cleared, so
                    ' nothing from the discarded list remains on screen.
                    lblSetumei.Text = ""

                    lblCurrentName.Text = ""

                    '条件にフォーカス
                    txtJoken.Text = ""
                    Me.ActiveControl = txtJoken

                    SubChangeMode(MyMode.ItiranInit)


                ' Answering No in single-item mode returns focus to the name box and leaves the
                ' panel unchanged.
                Case enmTaisyo.Kobetu
                    If btnF5.Enabled = True Then
                        If MessageBox.Show("表示内容を破棄してよろしいですか？", "商品登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                            Me.ActiveControl = txtNm1
                            Exit Try
                        End If
                    End If

                    'コントロール初期化（取引先コード以外）
                    KobetuInitContorl()

                    '取引先コード
                    Me.ActiveControl = txtCd

                    ' Focus is on the code box before the mode changes to the single-item initial
                    ' mode.
                    SubChangeMode(MyMode.KobetuInit)

            End Select

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message + vbCrLf + vbCrLf + st.GetMethod.ReflectedType.ToString + vbCrLf + st.GetMethod.Name
        Finally
            ' F6 never disables the form, so this Finally only makes sure the idle state holds
            ' after any path.
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Me.Ani_ProgressRev1.EndDsp()
            '例外処理発生時にメッセージ表示
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub
#End Region

#Region "頭カット"
    Protected Overrides Sub SubF7Syori()

        'なにもしない
        '商品登録は確定ボタンがないため

    End Sub

    ''' <summary>
    ''' F8 switches panels. From the list it opens the single-item panel for the item in the
    ''' remembered row; from any other mode it returns to the list.
    ''' </summary>
    Protected Overrides Sub SubF8Syori()

        Dim strMsg As String = ""

        Try
            '入力中データ確認
            If btnF5.Enabled = True Then
                If MessageBox.Show("入力内容は登録されていません。破棄してもよろしいですか？", "商品登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    ' On No, focus goes back where the user was: the grid editor at the active
                    ' cell, or the code box if it is editable and the name box otherwise.
                    Select Case m_curTaisyo
                        Case enmTaisyo.Itiran
                            ShowEditor(spdMaster.ActiveSheet.ActiveRowIndex, spdMaster.ActiveSheet.ActiveColumnIndex)

                        Case enmTaisyo.Kobetu
                            If txtCd.ReadOnly = False Then
                                Me.ActiveControl = txtCd
                            Else
                                Me.ActiveControl = txtNm1
                            End If
                    End Select
                    Exit Try
                End If
            End If

            Select Case m_curTaisyo
                Case enmTaisyo.Itiran
                    Me.HideEditor(True)
                    ' The product code is taken from column 3 of m_curRow only when the index is
                    ' in range. For example, with RowCount 5, m_curRow 4 qualifies, while -1 or 5
                    ' opens an empty panel.
                    If spdMaster.ActiveSheet.RowCount > Me.m_curRow And Me.m_curRow >= 0 Then
                        '単一表示
                        ShowKobetuPanel(SpdComm.GetCellValue_String(spdMaster.ActiveSheet, Me.m_curRow, 3))
                    Else
                        ShowKobetuPanel("")
                    End If
                ' Any target other than Itiran, Kobetu included, goes back to the list panel.
                Case Else
                    ShowItiranPanel()
            End Select

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message + vbCrLf + vbCrLf + st.GetMethod.ReflectedType.ToString + vbCrLf + st.GetMethod.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Me.Ani_ProgressRev1.EndDsp()
            '例外処理発生時にメッセージ表示
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' F9 deletes the item shown in the single-item panel. It asks first with No as the default
    ''' button, and the code to delete is taken from txtCd.
    ''' </summary>
    Protected Overrides Sub SubF9Syori()

        '個別モードの時のみ有効

        Dim strMsg As String = ""

        Try
            ' On No, focus returns to the name box and nothing is deleted.
            If MessageBox.Show("表示中の商品を削除してもよろしいですか？", "商品登録", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Me.ActiveControl = txtNm1
                Exit Try
            End If

            ' The form is locked only after confirmation, so the dialog is answered while the form
            ' is still enabled.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' A negative result skips clearing the panel, and Finally shows whatever text
            ' FncDelete put in strMsg.
            If MDL_M52_Main.m_clsHin.FncDelete(txtCd.Text, True, strMsg) < 0 Then
                Exit Try
            End If

            ' The form is re-enabled before the panel is cleared with an empty code after a
            ' successful delete.
            Me.Enabled = True
            Me.Cursor = Cursors.Default

            ShowKobetuPanel("")

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message + vbCrLf + vbCrLf + st.GetMethod.ReflectedType.ToString + vbCrLf + st.GetMethod.Name
        Finally
            Me.Enabled = True
            Me.Cursor = Cursors.Default
            Me.Ani_ProgressRev1.EndDsp()
            '例外処理発生時にメッセージ表示
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' ShowDialog blocks until FRM_M52_002 closes, so F10 stays marked InUse for the whole dialog.
    ''' Dispose is needed because a modal form is not disposed when it closes.
    ''' </summary>
    Protected Overrides Sub SubF10Syori()
        Dim pFrm As New FRM_M52_002
        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.InUse)
        pFrm.ShowDialog(Me)
        pFrm.Dispose()
        SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
    End Sub

    ''' <summary>
    ''' F11 copies the active list row into the entry row, or in single-item mode opens the new-code
    ''' dialog and turns the panel into a new item.
    ''' </summary>
    Protected Overrides Sub SubF11Syori()

        Dim strMsg As String = ""
        ' pFrm is declared outside Try, so Finally can dispose a dialog that an exception left
        ' open.
        Dim pFrm As FRM_M52_004 = Nothing

        Try

            Select Case m_curTaisyo

                Case enmTaisyo.Itiran
                    'F11:複写
                    With Me.spdMaster.ActiveSheet
                        ' The last row is the blank entry row, so when it is active there is
                        ' nothing to copy and F11 exits silently.
                        If .ActiveRowIndex = .RowCount - 1 Then
                            Exit Try
                        End If
                        HideEditor(True)

                        ' The copy lands in the current entry row, and a fresh one is added after
                        ' it. For example, with RowCount 6 and active row 2, columns 3 to 98 of
                        ' row 2 go into row 5, and SpdAddRow then adds row 6.
                        Dim newRow As Integer = .RowCount - 1
                        Dim srcRow As Integer = .ActiveRowIndex
                        ' Columns 0 to 2 and 99 to 103 (composition label, dates, input person and
                        ' counter) are not copied, so the copy carries no registration history.
                        For i As Integer = 3 To 98

                            .Cells(newRow, i).Value = .Cells(srcRow, i).Value

                        Next

                        '末行追加
                        If SpdAddRow() < 0 Then
                            Exit Try
                        End If

                        ' The row header colour marks the copied row as changed.
                        .RowHeader.Rows(newRow).BackColor = gcolorChangeRow

                        Me.spdMaster.ActiveSheet.SetActiveCell(newRow, 5)
                        Me.spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, HorizontalPosition.Left)
                        Me.spdMaster.ActiveSheet.SetActiveCell(newRow, 2)
                        Me.spdMaster.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, HorizontalPosition.Nearest)
                        Me.ShowEditor(newRow, 3)

                        Me.ShowSetumei(newRow, 3)       ' 変更時にBG消してるので再設定
                    End With

                    ' The mode changes to the list-changed state only after a successful copy.
                    SubChangeMode(MyMode.ItiranChanged)

                Case enmTaisyo.Kobetu
                    'F11:追加
                    pFrm = New FRM_M52_004
                    pFrm.txtNewHinCd.Text = Me.txtCd.Text
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.InUse)
                    If pFrm.ShowDialog(Me) <> DialogResult.OK Then
                        'Cancelの場合元に戻す
                        Call pFrm.Dispose()
                        pFrm = Nothing
                        SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)
                        Exit Try


                    End If

                    ' After OK, the panel shows new-item mode with the code chosen in the dialog.
                    ' The previous update date and input person are cleared and the counter is
                    ' reset to "0回".
                    lblMode.Text = "新規"
                    lblMode.BackColor = gcolorModeNew
                    '品ｺｰﾄﾞをセット
                    txtCd.Text = pFrm.txtNewHinCd.Text
                    '更新日付/入力者をクリア
                    lblMntYmd.Text = ""
                    lblInpman.Text = ""
                    lblCnter.Text = "0回"

                    ' The check box handler is called directly with Nothing for sender and e so
                    ' the controls that depend on it refresh; it must not rely on either argument.
                    chkSyokeihiFl.Enabled = True
                    chkSyokeihiFl.BackColor = Color.Transparent
                    chkSyokeihiFl_CheckedChanged(Nothing, Nothing)

                    ' Setting pFrm to Nothing after Dispose stops Finally from disposing the
                    ' dialog a second time.
                    Call pFrm.Dispose()
                    pFrm = Nothing
                    SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.CanUse)


                    Me.ActiveControl = txtNm1

                    SubChangeMode(MyMode.KobetuAdd)

            End Select

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            strMsg = ex.Message + vbCrLf + vbCrLf + st.GetMethod.ReflectedType.ToString + vbCrLf + st.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ' This disposes the dialog only when an exception left it undisposed.
            If pFrm IsNot Nothing Then
                Call pFrm.Dispose()
                pFrm = Nothing
            End If
        End Try

    End Sub


#End Region



End Class

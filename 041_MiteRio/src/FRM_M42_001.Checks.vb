' Validates the supplier rows in the spdMaster grid before they are saved, and asks the user to
' confirm accounting sub-codes that are already in use. FncErrCheckItiran walks the rows from top
' to bottom and stops at the first failure. New rows get code checks against the database and
' against earlier new rows; new and changed rows then get field, payee and bank-transfer checks.
' During the walk it builds a list of (sub-code, row) pairs and hands it to
' ErrCheckItiranYayoiHjo, ErrCheckItiranBugyoTorisk or ErrCheckItiranDaijinHjo, each of which
' stores the row under check in the shared field m_targetHjo, read by the FindIndex predicate
' FindSameHjoIdx. Each function returns 0 to continue, otherwise keeps -255, and shows its own
' messages.
Partial Public Class FRM_M42_001
    Inherits FRM_COM01_001

    '4/27 弥生会計用補助等の重複チェック
#Region " 一覧検証 "

    ''' <summary>
    ''' 一覧検証
    ''' </summary>
    ''' <returns>0:正常　それ以外は異常</returns>
    ''' <remarks></remarks>
    Private Function FncErrCheckItiran() As Integer

        ' Also passed to the class check methods; whatever text it holds when Finally runs is
        ' shown to the user.
        Dim strMsg As String = ""        'エラーメッセージ
        Dim intRow As Integer            'ループカウンタ(行)
        Dim rtn As Integer

        ' Both stay -1 unless a check names a cell; Finally moves the grid editor only when both
        ' row and column were set.
        Dim ErrRowIndex As Integer = -1  '警告のある行番号
        Dim ErrColIndex As Integer = -1  '警告のある列番号

        Dim i As Integer

        '新規追加データのコード一覧
        Dim PV_lstSirskCd As New List(Of String)

        '検証に必要なクラス
        Dim clsSirsk As New CLS_M42_Sirsk(FK01.gcnnMain)

        '4/27 弥生会計用補助等の重複チェック
        Dim l_HjoList As New List(Of hjoCheck)

        ' Default result: every Exit Try leaves it at -255, so only the Return 0 after the loop
        ' reports success.
        FncErrCheckItiran = -255
        Try

            With spdMaster.ActiveSheet

                ' With the add right the last sheet row is the blank entry row, so the loop
                ' stops one short of it; without that right there is no such row.
                For intRow = 0 To .RowCount - If(m_kengenAdd, 2, 1)

                    Dim bolNewAdd As Boolean = False    '新規追加のフラグ
                    Dim BolChange As Boolean = False    '変更されたデータのフラグ

                    ' An empty m_trkCol cell marks a row typed in on this screen rather than
                    ' loaded; rows ticked in m_delCol are skipped in both branches.
                    If .Cells(intRow, m_trkCol).Text = "" Then     '明細新規追加行

                        '新規追加データ
                        If Not CBool(.Cells(intRow, m_delCol).Value) Then

                            ' bolNewAdd gates the common checks further down; the existing-row
                            ' branch also sets it when a row was changed, so those checks cover
                            ' both kinds of row.
                            bolNewAdd = True

                            '検証１：コードが空はエラー
                            If .Cells(intRow, m_cdCol).Text = "" Then
                                strMsg = "仕入先ｺｰﾄﾞを入力して下さい。"
                                ErrRowIndex = intRow : ErrColIndex = m_cdCol
                                ' Exit Try jumps to Finally, which opens the editor on the code
                                ' cell and shows strMsg.
                                Exit Try
                            End If

                            '検証２：コード登録区分のチェック（99999999999999 はシステムで使用するため登録できません)
                            If .Cells(intRow, m_cdCol).Text = "99999999999999" Then
                                strMsg = "99999999999999 はシステムで使用するため登録できません"
                                ErrRowIndex = intRow : ErrColIndex = m_cdCol
                                Exit Try
                            End If

                            '検証３：コード重複のチェック
                            rtn = clsSirsk.GetOneSirsk(.Cells(intRow, m_cdCol).Text, strMsg, MstDef.defFindSiyoKbn.All)

                            ' A negative rtn ends validation with whatever strMsg holds and no
                            ' cell position; rtn of 0 is taken as the code already being on file,
                            ' searched across all usage states with defFindSiyoKbn.All.
                            If rtn < 0 Then
                                Exit Try

                            ElseIf rtn = 0 Then

                                strMsg = "指定されたｺｰﾄﾞは既に登録されています。" & vbNewLine &
                                         "同じｺｰﾄﾞで登録する事は出来ません。" & vbNewLine & vbNewLine &
                                         "画面に同じｺｰﾄﾞの仕入先が表示されていない場合は条件に一致しないか、他の端末で登録された可能性があります。" & vbNewLine &
                                         "一度、画面を閉じてから再度開いてください。"
                                ErrRowIndex = intRow : ErrColIndex = m_cdCol
                                Exit Try
                            End If

                            '検証４：コードの大文字・小文字違いの重複チェック
                            rtn = m_clsSirsk.CheckCd_Lower(.Cells(intRow, m_cdCol).Text, strMsg)

                            ' Only -100 becomes the case-variant message tied to the code cell;
                            ' any other negative value ends validation with strMsg as the call
                            ' left it.
                            If rtn < 0 Then
                                If rtn = -100 Then
                                    strMsg = "大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません"
                                    ErrRowIndex = intRow : ErrColIndex = m_cdCol
                                End If
                                Exit Try
                            End If

                            '検証５：新規追加データの中での重複チェック
                            For i = 0 To PV_lstSirskCd.Count - 1
                                ' Both sides are lower-cased, so "AB01" on an earlier new row and
                                ' "ab01" on a later one clash, and the error lands on the later
                                ' row; codes enter the list only after passing every earlier
                                ' check.
                                If PV_lstSirskCd(i).Trim.ToLower = .Cells(intRow, m_cdCol).Text.ToLower Then
                                    strMsg = "指定されたｺｰﾄﾞの前に同じｺｰﾄﾞが指定されています。" & vbNewLine &
                                                            "同じｺｰﾄﾞで登録する事は出来ません。"
                                    ErrRowIndex = intRow : ErrColIndex = m_cdCol
                                    Exit Try
                                End If
                            Next

                            'コードをリストに追加
                            PV_lstSirskCd.Add(.Cells(intRow, m_cdCol).Text)

                            '4/27 弥生会計用補助等の重複チェック
                            If m_canUseYayoi Or m_canUseBugyo_i Or m_canUseDaijin Then
                                ' One pair is collected per row, taking column 74 when
                                ' m_canUseYayoi is on, otherwise column 75 for m_canUseBugyo_i,
                                ' otherwise column 76; the helper methods later search this list
                                ' for another row with the same code.
                                Dim l_hjoCheck As New hjoCheck

                                If m_canUseYayoi Then
                                    l_hjoCheck.hjoCd = .Cells(intRow, 74).Text

                                ElseIf m_canUseBugyo_i Then
                                    l_hjoCheck.hjoCd = .Cells(intRow, 75).Text

                                Else
                                    l_hjoCheck.hjoCd = .Cells(intRow, 76).Text

                                End If

                                ' The row index lets FindSameHjoIdx skip the row under check,
                                ' which is already in the list when its own helper runs.
                                l_hjoCheck.rowIdx = intRow
                                l_HjoList.Add(l_hjoCheck)
                            End If
                        End If
                    Else
                        '既存データで、削除していない行
                        If Not CBool(.Cells(intRow, m_delCol).Value) Then
                            '更新されたデータの場合はフラグを立てる
                            If CInt(.Cells(intRow, m_chgCol).Value) = 1 Then

                                '4/7 仕入先修正時、他の仕入先の支払先に指定されている場合に「使用しない」への変更はエラー
                                '3/26 支払先変更チェックの呼び出し方をFrmからCLSにクラス化

                                bolNewAdd = True

                                ' Column 41 of 0 is the state that later requires a separate
                                ' payee; before such a change is accepted, FncCheckOyaSiyo looks
                                ' for other suppliers naming column 2's code as payee, and on -100
                                ' their names come back in l_str支払先使用中仕入先.
                                If CInt(.Cells(intRow, 41).Value) = 0 Then
                                    Dim l_str支払先使用中仕入先 As String = ""

                                    rtn = MDL_M42_Main.m_clsSirsk.FncCheckOyaSiyo(.Cells(intRow, 2).Text,
                                                                                      l_str支払先使用中仕入先,
                                                                                      strMsg)

                                    If rtn < 0 Then
                                        If rtn = -100 Then
                                            strMsg = "この仕入先は" & vbNewLine & l_str支払先使用中仕入先 & vbNewLine & "で支払先に指定されています" & vbNewLine &
                                                     "他の仕入先から支払先に指定されている場合は支払先として「使用しない」にはできません"
                                            ' The cursor goes to the code cell because it is this
                                            ' row's code that other suppliers use as payee.
                                            ErrRowIndex = intRow : ErrColIndex = m_cdCol
                                        End If
                                        Exit Try
                                    End If
                                End If
                                ' Compares the fee cells 95 and 91 with the values in m_sirskData
                                ' at the same row index, so m_sirskData must stay aligned with the
                                ' grid rows; any difference asks for confirmation, with No as the
                                ' default button.
                                If CDec(.Cells(intRow, 95).Value) <> m_sirskData(intRow).FB_TESURYO OrElse
                                    CDec(.Cells(intRow, 91).Value) <> m_sirskData(intRow).FB_TAKO_FL Then

                                    If MessageBox.Show("既に作成済みの支払伝票の振込手数料は再計算されません。" & vbNewLine &
                                                                        "必要に応じて支払伝票を修正してください。" & vbNewLine &
                                                                        "このまま続行してもよろしいですか？",
                                                                        "仕入先登録",
                                                                        MessageBoxButtons.YesNo,
                                                                        MessageBoxIcon.Question,
                                                                        MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then

                                        ' Answering No ends validation at -255 with no cell
                                        ' position, leaving focus on the fee text box.
                                        ActiveControl = txtFbTesuryo
                                        Exit Try
                                    End If
                                End If

                                '4/27 弥生会計用補助等の重複チェック
                                If m_canUseYayoi Or m_canUseBugyo_i Or m_canUseDaijin Then
                                    ' Same collection as for new rows, so the duplicate search
                                    ' also sees changed existing rows.
                                    Dim l_hjoCheck As New hjoCheck

                                    If m_canUseYayoi Then
                                        l_hjoCheck.hjoCd = .Cells(intRow, 74).Text

                                    ElseIf m_canUseBugyo_i Then
                                        l_hjoCheck.hjoCd = .Cells(intRow, 75).Text

                                    ElseIf m_canUseDaijin Then
                                        l_hjoCheck.hjoCd = .Cells(intRow, 76).Text

                                    End If

                                    l_hjoCheck.rowIdx = intRow
                                    l_HjoList.Add(l_hjoCheck)
                                End If
                            End If
                        End If
                    End If

                    '新規追加データ・変更データの場合の検証
                    If bolNewAdd Or BolChange Then

                        '検証１：名称
                        If .Cells(intRow, m_nmCol).Text = "" Then
                            ' These checks run for new rows and changed existing rows; unchanged
                            ' existing rows are only walked past.
                            strMsg = "仕入先名を入力して下さい。"
                            ErrRowIndex = intRow : ErrColIndex = m_nmCol
                            Exit Try
                        End If

                        '検証２：略称
                        If .Cells(intRow, m_rmCol).Text = "" Then
                            strMsg = "仕入先略名を入力して下さい。"
                            ErrRowIndex = intRow : ErrColIndex = m_rmCol
                            Exit Try
                        End If

                        '検証３：営業担当者
                        If .Cells(intRow, 35).Text = "" Then
                            strMsg = "営業担当者を入力して下さい。"
                            ErrRowIndex = intRow : ErrColIndex = 35
                            Exit Try
                        End If

                        '検証５：締日３
                        If CInt(.Cells(intRow, 41).Value) = 1 Then

                            '自身が支払先となる
                            .Cells(intRow, 43).Text = .Cells(intRow, 2).Text
                        Else
                            ' When column 41 is 1, the row becomes its own payee by copying column
                            ' 2 into column 43; otherwise column 43 must hold a payee, and it may
                            ' not be the row itself.
                            If .Cells(intRow, 43).Text = "" Then
                                strMsg = "支払先を指定してください。"
                                ErrRowIndex = intRow : ErrColIndex = 43
                                Exit Try
                            End If

                            '2015/1/8追加
                            If .Cells(intRow, 2).Text = .Cells(intRow, 43).Text Then
                                strMsg = "支払先として使用する場合は「支払先として使用」で「使用する」を選択してください" & vbNewLine _
                                            & "別の仕入先を支払先にする場合は別コードの仕入先を支払先に指定してください"
                                ' The cursor goes to column 42 rather than 43, so the user changes
                                ' the payee-usage choice that the message refers to.
                                ErrRowIndex = intRow : ErrColIndex = 42
                                Exit Try
                            End If
                        End If

                        '検証６：自動入力があり、都度支払に外税は不可
                        If CInt(.Cells(intRow, 44).Value) = 2 And CInt(.Cells(intRow, 57).Value) = 0 Then
                            ' Column 44 of 2 together with column 57 of 0 is rejected, and the
                            ' editor opens on column 58.
                            strMsg = "都度支払の場合、税処理区分で支払時外税は選択できません"
                            ErrRowIndex = intRow : ErrColIndex = 58
                            Exit Try
                        End If

                        ' The closing-method, sub-code and bank-transfer checks below apply only
                        ' to rows that act as their own payee.
                        If CInt(.Cells(intRow, 41).Value) = 1 Then
                            '締日3が「使用する」で相殺がない場合、本締め決済方法１の入力必須チェック
                            If CInt(.Cells(intRow, 44).Value) = 0 And .Cells(intRow, 49).Text = "" Then
                                ' Column 44 of 0 with an empty column 49 fails, and the cursor
                                ' opens on column 45.
                                strMsg = "締日１の決済方法を指定してください"
                                ErrRowIndex = intRow : ErrColIndex = 45
                                Exit Try
                            End If

                            'Add Start 4/27 弥生会計用補助等の重複チェック
                            If m_canUseYayoi And Not Trim(.Cells(intRow, 74).Text) = "" Then
                                ' Each sub-code check runs only when its flag is on and the row's
                                ' column is not blank; a negative return means the user declined
                                ' or the lookup failed, and the helper has already shown any
                                ' message.
                                rtn = ErrCheckItiranYayoiHjo(intRow, l_HjoList)
                                If rtn < 0 Then
                                    Exit Try
                                End If
                            End If

                            If m_canUseBugyo_i And Not Trim(.Cells(intRow, 75).Text) = "" Then
                                rtn = ErrCheckItiranBugyoTorisk(intRow, l_HjoList)
                                If rtn < 0 Then
                                    Exit Try
                                End If
                            End If

                            If m_canUseDaijin And Not Trim(.Cells(intRow, 76).Text) = "" Then
                                rtn = ErrCheckItiranDaijinHjo(intRow, l_HjoList)
                                If rtn < 0 Then
                                    Exit Try
                                End If
                            End If
                            'Add End

                            'FB作成フラグがONの場合、各項目必須チェック
                            If CInt(.Cells(intRow, 79).Value) = 1 Then
                                '検証１：FB取引銀行番号が未入力の場合エラー
                                If .Cells(intRow, 81).Text = "" Then
                                    ' Column 79 of 1 turns on the transfer-data checks; the fields
                                    ' are checked in a fixed order, and the first blank or invalid
                                    ' one stops validation.
                                    strMsg = "FBデータを作成する場合は" & vbNewLine & "FB取引銀行番号を指定してください"
                                    ErrRowIndex = intRow : ErrColIndex = 81
                                    Exit Try
                                End If

                                '検証２：FB銀行カナが未入力の場合エラー
                                If .Cells(intRow, 83).Text = "" Then
                                    strMsg = "FBデータを作成する場合は" & vbNewLine & "FB銀行カナを指定してください"
                                    ErrRowIndex = intRow : ErrColIndex = 83
                                    Exit Try
                                End If

                                '全銀協フォーマットでの文字チェック
                                If Not Com06_IsZenginString(.Cells(intRow, 83).Text) Then
                                    ' Com06_IsZenginString is applied to the three kana fields
                                    ' (83, 86 and 90), each after its blank check.
                                    strMsg = "FB銀行カナに全銀ﾌｫｰﾏｯﾄで許可されていない文字が含まれています"
                                    ErrRowIndex = intRow : ErrColIndex = 83
                                    Exit Try
                                End If

                                '検証３：FB銀行支店番号が未入力の場合エラー
                                If .Cells(intRow, 84).Text = "" Then
                                    strMsg = "FBデータを作成する場合は" & vbNewLine & "FB銀行支店番号を指定してください"
                                    ErrRowIndex = intRow : ErrColIndex = 84
                                    Exit Try
                                End If

                                '検証４：FB銀行支店カナが未入力の場合エラー
                                If .Cells(intRow, 86).Text = "" Then
                                    strMsg = "FBデータを作成する場合は" & vbNewLine & "FB銀行支店カナを指定してください"
                                    ErrRowIndex = intRow : ErrColIndex = 86
                                    Exit Try
                                End If

                                '全銀協フォーマットでの文字チェック
                                If Not Com06_IsZenginString(.Cells(intRow, 86).Text) Then
                                    strMsg = "FB銀行支店カナに全銀ﾌｫｰﾏｯﾄで許可されていない文字が含まれています"
                                    ErrRowIndex = intRow : ErrColIndex = 86
                                    Exit Try
                                End If

                                '検証５：FB口座番号が未入力の場合エラー
                                If .Cells(intRow, 87).Text = "" Then
                                    strMsg = "FBデータを作成する場合は" & vbNewLine & "FB口座番号を指定してください"
                                    ErrRowIndex = intRow : ErrColIndex = 87
                                    Exit Try
                                End If

                                '検証６：FB口座種別が未入力の場合エラー
                                If .Cells(intRow, 89).Text = "" Then
                                    strMsg = "FBデータを作成する場合は" & vbNewLine & "FB口座種別を指定してください"
                                    ErrRowIndex = intRow : ErrColIndex = 89
                                    Exit Try
                                End If

                                '検証７：FB口座名義カナが未入力の場合エラー
                                If .Cells(intRow, 90).Text = "" Then
                                    strMsg = "FBデータを作成する場合は" & vbNewLine & "FB口座名義カナを指定してください"
                                    ErrRowIndex = intRow : ErrColIndex = 90
                                    Exit Try
                                End If

                                '全銀協フォーマットでの文字チェック
                                If Not Com06_IsZenginString(.Cells(intRow, 90).Text) Then
                                    strMsg = "FB口座名義カナに全銀ﾌｫｰﾏｯﾄで許可されていない文字が含まれています"
                                    ErrRowIndex = intRow : ErrColIndex = 90
                                    Exit Try
                                End If

                                '検証８：振込手数料計算が空はエラー
                                If .Cells(intRow, 94).Text = "" Then
                                    strMsg = "FBデータを作成する場合は" & vbNewLine & "振込手数料計算を指定してください"
                                    ErrRowIndex = intRow : ErrColIndex = 94
                                    Exit Try
                                End If

                                '検証９：振込方法が空はエラー
                                If .Cells(intRow, 97).Text = "" Then
                                    strMsg = "FBデータを作成する場合は" & vbNewLine & "振込方法を指定してください"
                                    ErrRowIndex = intRow : ErrColIndex = 97
                                    Exit Try
                                End If
                            End If
                        End If
                    End If
                Next intRow

            End With

            ' Reached only when every row passed; Finally still runs and shows strMsg if any call
            ' left text in it.
            Return 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message names this form's type
            ' and this method; the result stays -255.
            Dim stFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strMsg = ex.Message & vbNewLine & vbNewLine & stFrame.GetMethod.ReflectedType.ToString & vbNewLine & stFrame.GetMethod.Name
        Finally
            ' With a cell position, the form is re-enabled, the grid focused and its editor opened
            ' on the failing cell before the message appears; strMsg is then cleared so the block
            ' below does not show it a second time.
            If ErrRowIndex <> -1 And ErrColIndex <> -1 Then
                Enabled = True
                ActiveControl = spdMaster
                ShowEditor(ErrRowIndex, ErrColIndex)

                If strMsg <> "" Then
                    MessageBox.Show(strMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    strMsg = ""
                End If
            End If

            ' Handles failures without a cell position: exceptions and text left by the class
            ' check calls.
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Function
    ''' <summary>
    ''' 弥生補助重複時警告
    ''' </summary>
    ''' <returns>0:正常　それ以外は異常</returns>
    ''' <remarks></remarks>
    Private Function ErrCheckItiranYayoiHjo(ByVal PI_RowIdx As Integer, ByRef PI_HjoList As List(Of hjoCheck)) As Integer
        Dim strMsg As String = ""
        Dim rtn As Integer
        Dim strSikomPage As String = ""

        Dim ErrIndex As Integer

        ' -255 is kept on every early Exit Function, and the caller treats it as a reason to stop.
        ErrCheckItiranYayoiHjo = -255
        Try
            '一覧から使用する領域を設定
            With spdMaster.ActiveSheet

                ' Resetting m_targetHjo drops the previous row's values; it must be filled before
                ' FindIndex below, because FindSameHjoIdx reads this field instead of taking a
                ' parameter.
                m_targetHjo = Nothing
                m_targetHjo.hjoCd = .Cells(PI_RowIdx, 74).Text
                m_targetHjo.rowIdx = PI_RowIdx

                ' The row's supplier code and sub-code go to FncCheckYayoiHjo; -100 is treated as
                ' a clash with a saved supplier, named in strSikomPage.
                rtn = m_clsSirsk.FncCheckYayoiHjo(.Cells(PI_RowIdx, m_cdCol).Text,
                                                  m_targetHjo.hjoCd,
                                                  strSikomPage, strMsg)

                ' A clash is only a warning: the editor opens on column 74 and the user may keep
                ' the code.
                If rtn = -100 Then

                    '確認警告表示
                    Enabled = True
                    ActiveControl = spdMaster
                    ' The form is enabled and the grid focused first, so the clashing cell is
                    ' visible while the question is open.
                    ShowEditor(PI_RowIdx, 74)

                    If MessageBox.Show("弥生補助「" & m_targetHjo.hjoCd & "」は他の仕入先「" & strSikomPage & "」で既に使用されていますがよろしいですか？",
                                       "仕入先登録",
                                       MessageBoxButtons.YesNo,
                                       MessageBoxIcon.Question,
                                       MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        ' Leaves the result at -255, so the row loop stops.
                        Exit Function

                    Else
                        ' Yes closes the editor, disables the form again and reaches Return 0, so
                        ' the row loop goes on.
                        HideEditor(True)
                        Enabled = False
                    End If

                ElseIf rtn < 0 Then
                    ' Any other negative result ends validation; Finally shows whatever strMsg
                    ' holds.
                    Exit Function

                Else
                    '本処理内でも入力中のデータで重複チェック
                    ErrIndex = PI_HjoList.FindIndex(AddressOf FindSameHjoIdx)
                    ' Runs only when the saved data shows no clash. The list holds rows up to and
                    ' including this one, so a pair is caught at its later row: if rows 1 and 4
                    ' both carry "A", row 1 finds no match, while row 4 finds row 1's entry and
                    ' shows its columns 2 and 6.
                    If ErrIndex <> -1 Then

                        strSikomPage = .Cells(PI_HjoList.Item(ErrIndex).rowIdx, 2).Text & " " & _
                                       .Cells(PI_HjoList.Item(ErrIndex).rowIdx, 6).Text

                        '確認警告表示
                        Enabled = True
                        ActiveControl = spdMaster
                        ShowEditor(PI_RowIdx, 74)

                        If MessageBox.Show("弥生補助「" & m_targetHjo.hjoCd & "」は他の仕入先「" & strSikomPage & "」で既に使用されていますがよろしいですか？",
                                                               "仕入先登録",
                                                               MessageBoxButtons.YesNo,
                                                               MessageBoxIcon.Question,
                                                               MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            Exit Function

                        Else
                            HideEditor(True)
                            Enabled = False
                        End If
                    End If
                End If

            End With
            ' Returning 0 covers no clash, a clash accepted with Yes, and a list match accepted
            ' with Yes alike.
            Return 0

        Catch ex As Exception
            Dim stFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strMsg = ex.Message & vbNewLine & vbNewLine & stFrame.GetMethod.ReflectedType.ToString & vbNewLine & stFrame.GetMethod.Name
        Finally
            ' Shows only failures from the class call or from an exception; the confirmation
            ' dialogs above do not go through strMsg.
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "仕入先登録",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Predicate for List.FindIndex: it matches an entry with the same code on a different row,
    ''' using the target the calling helper stored in m_targetHjo.
    ''' </summary>
    Private Function FindSameHjoIdx(ByVal item As hjoCheck) As Boolean
        Return (Not item.rowIdx = m_targetHjo.rowIdx) And
                item.hjoCd = m_targetHjo.hjoCd

    End Function

    ''' <summary>
    ''' Same flow as ErrCheckItiranYayoiHjo, applied to column 75 and FncCheckBugyoTorisk.
    ''' </summary>
    Private Function ErrCheckItiranBugyoTorisk(ByVal PI_RowIdx As Integer, ByRef PI_HjoList As List(Of hjoCheck)) As Integer
        Dim strMsg As String = ""
        Dim rtn As Integer
        Dim strSikomPage As String = ""

        Dim ErrIndex As Integer

        ErrCheckItiranBugyoTorisk = -255
        Try

            With spdMaster.ActiveSheet

                ' The column 75 code stored here is what the list search compares against each
                ' entry.
                m_targetHjo = Nothing
                m_targetHjo.hjoCd = .Cells(PI_RowIdx, 75).Text
                m_targetHjo.rowIdx = PI_RowIdx

                rtn = m_clsSirsk.FncCheckBugyoTorisk(.Cells(PI_RowIdx, m_cdCol).Text,
                                                     m_targetHjo.hjoCd,
                                                     strSikomPage, strMsg)

                ' -100 warns and lets the user keep the code; No keeps -255 and Yes goes on to
                ' Return 0.
                If rtn = -100 Then
                    '取引先が重複している場合は警告
                    '確認警告表示
                    Enabled = True
                    ActiveControl = spdMaster
                    ShowEditor(PI_RowIdx, 75)

                    If MessageBox.Show("奉行取引先「" & m_targetHjo.hjoCd & "」は他の仕入先「" & strSikomPage & "」で既に使用されていますがよろしいですか？", "仕入先登録",
                                                           MessageBoxButtons.YesNo,
                                                           MessageBoxIcon.Question,
                                                           MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Exit Function

                    Else
                        HideEditor(True)
                        Enabled = False
                    End If

                ElseIf rtn < 0 Then
                    Exit Function

                Else
                    '本処理内でも入力中のデータで重複チェック
                    ErrIndex = PI_HjoList.FindIndex(AddressOf FindSameHjoIdx)
                    ' Searches the rows already walked, as in the column 74 check, and runs only
                    ' when the saved data shows no clash.
                    If ErrIndex <> -1 Then

                        ' The confirmation names the other row by its column 2 and column 6 text.
                        strSikomPage = .Cells(PI_HjoList.Item(ErrIndex).rowIdx, 2).Text & " " & _
                                       .Cells(PI_HjoList.Item(ErrIndex).rowIdx, 6).Text

                        '確認警告表示
                        Enabled = True
                        ActiveControl = spdMaster
                        ShowEditor(PI_RowIdx, 75)

                        If MessageBox.Show("奉行取引先「" & m_targetHjo.hjoCd & "」は他の仕入先「" & strSikomPage & "」で既に使用されていますがよろしいですか？",
                                                               "仕入先登録",
                                                               MessageBoxButtons.YesNo,
                                                               MessageBoxIcon.Question,
                                                               MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            Exit Function

                        Else
                            HideEditor(True)
                            Enabled = False
                        End If
                    End If
                End If

            End With

            Return 0

        Catch ex As Exception
            Dim stFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strMsg = ex.Message & vbNewLine & vbNewLine & stFrame.GetMethod.ReflectedType.ToString & vbNewLine & stFrame.GetMethod.Name

        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "仕入先登録",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Same flow as the other two helpers, applied to column 76 and FncCheckDaijinHjo.
    ''' </summary>
    Private Function ErrCheckItiranDaijinHjo(ByVal PI_RowIdx As Integer, ByRef PI_HjoList As List(Of hjoCheck)) As Integer
        Dim strMsg As String = ""
        Dim rtn As Integer
        Dim strSikomPage As String = ""

        Dim ErrIndex As Integer

        ErrCheckItiranDaijinHjo = -255
        Try

            With spdMaster.ActiveSheet

                ' Must be filled before FindIndex, because FindSameHjoIdx compares against this
                ' column 76 code and row.
                m_targetHjo = Nothing
                m_targetHjo.hjoCd = .Cells(PI_RowIdx, 76).Text
                m_targetHjo.rowIdx = PI_RowIdx

                rtn = m_clsSirsk.FncCheckDaijinHjo(.Cells(PI_RowIdx, m_cdCol).Text,
                                                   m_targetHjo.hjoCd,
                                                   strSikomPage, strMsg)

                ' -100 warns, with the editor on column 76; No keeps -255.
                If rtn = -100 Then
                    '補助コードが重複している場合は警告
                    Enabled = True
                    ActiveControl = spdMaster
                    ShowEditor(PI_RowIdx, 76)

                    If MessageBox.Show("大蔵大臣補助「" & m_targetHjo.hjoCd & "」は他の仕入先「" & strSikomPage & "」で既に使用されていますがよろしいですか？", "仕入先登録",
                                                           MessageBoxButtons.YesNo,
                                                           MessageBoxIcon.Question,
                                                           MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Exit Function
                    Else
                        HideEditor(True)
                        Enabled = False
                    End If

                ElseIf rtn < 0 Then
                    Exit Function

                Else
                    '本処理内でも入力中のデータで重複チェック
                    ErrIndex = PI_HjoList.FindIndex(AddressOf FindSameHjoIdx)
                    ' A match means an earlier row in this run carries the same column 76 code.
                    If ErrIndex <> -1 Then

                        strSikomPage = .Cells(PI_HjoList.Item(ErrIndex).rowIdx, 2).Text & " " & _
                                       .Cells(PI_HjoList.Item(ErrIndex).rowIdx, 6).Text

                        '確認警告表示
                        Enabled = True
                        ActiveControl = spdMaster
                        ShowEditor(PI_RowIdx, 76)

                        If MessageBox.Show("大蔵大臣補助「" & m_targetHjo.hjoCd & "」は他の仕入先「" & strSikomPage & "」で既に使用されていますがよろしいですか？", "仕入先登録",
                                                               MessageBoxButtons.YesNo,
                                                               MessageBoxIcon.Question,
                                                               MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            Exit Function

                        Else
                            HideEditor(True)
                            Enabled = False
                        End If

                    End If
                End If

            End With
            Return 0

        Catch ex As Exception
            Dim stFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            strMsg = ex.Message & vbNewLine & vbNewLine & stFrame.GetMethod.ReflectedType.ToString & vbNewLine & stFrame.GetMethod.Name

        Finally
            ' Shows failures from FncCheckDaijinHjo or from an exception; the Yes/No dialogs are
            ' shown directly.
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "仕入先登録",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Function

#End Region

End Class

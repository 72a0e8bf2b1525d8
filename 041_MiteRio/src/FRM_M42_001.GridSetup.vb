' Lays out the spdMaster grid of FRM_M42_001 and decides, row by row, which of its cells can be
' edited. SetSpdDefine runs first: it registers the named cell styles, builds the 103 columns with
' their header labels, widths, spans and visibility, and records key column indexes in the m_*Col
' fields. SetSpdCellLock is then called on a range of rows. It sets the delete column and the data
' columns from the permission flags m_kengenDel, m_kengenAdd and m_kengenEdt and from whether the
' first row already has text in column 99. It then passes the range to SetSpdCellLock_ByLine,
' SetSpdCellLock_ByLine_Tesu and SetSpdCellLock_ByLine_FBTesu in that order, and each later
' SetCellState call overwrites earlier ones for the same cell. Each function returns 0 on success
' and -255 on failure; SetSpdDefine shows its error text in a message box, while the lock
' functions hand it back through PO_ErrMsg.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Partial Public Class FRM_M42_001
    Inherits FRM_COM01_001

    '''=========================================================================
    '''<summary>スプレッド定義</summary>
    '''<returns>0:成功, マイナス:失敗</returns>
    '''=========================================================================
    Private Function SetSpdDefine() As Integer

        '正常:0, エラー:マイナス
        Const ConstErrorThrow As Integer = -255 'Try～Catchでのスロー時

        ' strErrMsg is passed to every SpdComm style call and is also filled by the Catch block.
        ' The Finally block shows a dialog whenever any text is left in it, so it must start
        ' empty.
        Dim strErrMsg As String = ""
        ' Preset to -255 so that every Exit Function after a failed style registration, and any
        ' exception, returns failure. Only reaching the end of the Try block sets 0.
        SetSpdDefine = ConstErrorThrow

        Try
            With Me.spdMaster
                'ｽﾌﾟﾚｯﾄﾞ定義
                .TabStripPolicy = TabStripPolicy.Always

                SpdComm.SetFocusIndicator(Me.spdMaster)          'ﾌｫｰｶｽｲﾝｼﾞｹｰﾀﾌｫﾝﾄ色変更

                SpdComm.ChangeInputmap(Me.spdMaster)             'spdの日本語入力の後確定で下矢印キーを有効にする

                .SelectionBlockOptions = SelectionBlockOptions.None

                'スタイルの定義
                '-------------------------
                'ｾﾙの参照形式をR1C1に設定
                .ActiveSheet.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1

                ' Together with SelectionBlockOptions.None above, this lets the user select only
                ' one cell at a time, never a block of cells, rows or columns.
                With .ActiveSheet.Models.Selection
                    .SelectionPolicy = SelectionPolicy.Single
                    .SelectionUnit = SelectionUnit.Cell
                End With

                .ActiveSheet.OperationMode = OperationMode.Normal

                'チェックボックス                
                If SpdComm.AddNamedStyle_CheckBox(Me.spdMaster, Me.C_STYLENAME_DELCHK, strErrMsg, False, FarPoint.Win.Spread.CellHorizontalAlignment.Center, FarPoint.Win.Spread.CellVerticalAlignment.Center) <> 0 Then
                    ' A nonzero result from any of the five style registrations aborts setup with
                    ' -255. The columns are then never built, and the Finally block reports
                    ' whatever text strErrMsg holds.
                    Exit Function
                End If

                '文字列（左寄せ）
                If SpdComm.AddNamedStyle_Text(Me.spdMaster, Me.C_STYLENAME_TEXT, strErrMsg, 255, True, FarPoint.Win.Spread.CellHorizontalAlignment.Left, FarPoint.Win.Spread.CellVerticalAlignment.Center) <> 0 Then
                    Exit Function
                End If

                '文字列（右寄せ）
                If SpdComm.AddNamedStyle_Text(Me.spdMaster, Me.C_STYLENAME_TEXT_RIGHT, strErrMsg, 255, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center) <> 0 Then
                    Exit Function
                End If

                '日付
                If SpdComm.AddNamedStyle_DateTime(Me.spdMaster, Me.C_STYLENAME_YMD, strErrMsg, DateTimeFormat.LongDate, True, FarPoint.Win.Spread.CellHorizontalAlignment.Center, FarPoint.Win.Spread.CellVerticalAlignment.Center) <> 0 Then
                    Exit Function
                End If

                '数値(ﾏｲﾅｽ表示可 3桁区切)
                If SpdComm.AddNamedStyle_Currency(Me.spdMaster, Me.C_STYLENAME_INTEGER, 0, 0, 999999999, True, strErrMsg, True, True, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, LeadingZero.No) <> 0 Then
                    Exit Function
                End If

                ' Columns are indexed 0 to 102. Every hard-coded index below and in the lock
                ' methods refers to this layout, and SetSpdCellLock uses ColumnCount - 1 as its
                ' last column, so inserting a column shifts every index after it.
                With .ActiveSheet
                    '列数設定
                    .ColumnCount = 103
                    ' The grid starts with no rows, so the column setup does not depend on any
                    ' data.
                    .RowCount = 0

                    '非表示列
                    .Columns(0).Visible = False             'No

                    ' Column 1 gets no label or width here. Its index is stored in m_delCol below,
                    ' and SetSpdCellLock switches its lock depending on m_kengenDel.
                    .Columns(2).Label = "ｺｰﾄﾞ"
                    .Columns(2).Width = 110

                    .Columns(3).Label = "名称１"
                    .Columns(3).Width = 290

                    .Columns(4).Label = "名称２"
                    .Columns(4).Width = 290

                    .Columns(5).Label = "敬称"
                    .Columns(5).Width = 60

                    .Columns(6).Label = "略名"
                    .Columns(6).Width = 150

                    .Columns(7).Label = "カナ"
                    .Columns(7).Width = 180

                    .Columns(8).Label = "郵便番号"
                    .Columns(8).Width = 70

                    .Columns(9).Label = "住所１"
                    .Columns(9).Width = 290

                    .Columns(10).Label = "住所２"
                    .Columns(10).Width = 290

                    .Columns(11).Label = "電話番号"
                    .Columns(11).Width = 170

                    .Columns(12).Label = "FAX"
                    .Columns(12).Width = 170

                    .Columns(13).Label = "メール"
                    .Columns(13).Width = 200

                    .Columns(14).Label = "URL"
                    .Columns(14).Width = 200

                    .Columns(15).Label = "備考"
                    .Columns(15).Width = 290

                    .Columns(16).Label = "備考2"
                    .Columns(16).Width = 290

                    .Columns(17).Label = "備考3"
                    .Columns(17).Width = 290

                    ' A header span of 5 puts the single label of column 18 over columns 18 to 22,
                    ' which are each 25 wide. The other four header cells are covered by the span,
                    ' so only column 18 needs text.
                    .ColumnHeader.Cells(0, 18).ColumnSpan = 5
                    .Columns(18).Label = "仕入先区分1～5"

                    .Columns(18).Width = 25
                    .Columns(19).Width = 25
                    .Columns(20).Width = 25
                    .Columns(21).Width = 25
                    .Columns(22).Width = 25

                    .Columns(23).Visible = False
                    .Columns(24).Label = "事業所"
                    .Columns(24).Width = 100

                    ' This span and the two-column spans that follow pair a narrower first column
                    ' with a wider second one. SetSpdCellLock makes the second column of each pair
                    ' (26, 28, 30, 32, 34, 36, 40, 71, 73) uneditable on every call.
                    .ColumnHeader.Cells(0, 25).ColumnSpan = 2
                    .Columns(25).Label = "仕入先分類１"
                    .Columns(25).Width = 60
                    .Columns(26).Width = 150

                    .ColumnHeader.Cells(0, 27).ColumnSpan = 2
                    .Columns(27).Label = "仕入先分類２"
                    .Columns(27).Width = 60
                    .Columns(28).Width = 150

                    .ColumnHeader.Cells(0, 29).ColumnSpan = 2
                    .Columns(29).Label = "仕入先分類３"
                    .Columns(29).Width = 60
                    .Columns(30).Width = 150

                    .ColumnHeader.Cells(0, 31).ColumnSpan = 2
                    .Columns(31).Label = "仕入先分類４"
                    .Columns(31).Width = 60
                    .Columns(32).Width = 150

                    .ColumnHeader.Cells(0, 33).ColumnSpan = 2
                    .Columns(33).Label = "仕入先分類５"
                    .Columns(33).Width = 60
                    .Columns(34).Width = 150

                    .ColumnHeader.Cells(0, 35).ColumnSpan = 2
                    .Columns(35).Label = "営業担当"
                    .Columns(35).Width = 60
                    .Columns(36).Width = 100
                    .Columns(37).Visible = False

                    .Columns(38).Label = "仕入先種別"
                    .Columns(38).Width = 95

                    .ColumnHeader.Cells(0, 39).ColumnSpan = 2
                    .Columns(39).Label = "地区"
                    .Columns(39).Width = 60
                    .Columns(40).Width = 100
                    .Columns(41).Visible = False

                    .Columns(42).Label = "支払先として使用"
                    .Columns(42).Width = 100

                    .Columns(43).Label = "支払先"
                    .Columns(43).Width = 125

                    ' Column 45 carries the label and hidden column 44 sits beside it.
                    ' SetSpdCellLock_ByLine always gives 44 and 45 the same state.
                    .Columns(45).Label = "締切形式"
                    .Columns(45).Width = 300
                    .Columns(44).Visible = False

                    ' Columns 46 to 57 get no labels and stay hidden whatever the options are, and
                    ' none of the lock methods shown here singles them out.
                    .Columns(46).Visible = False
                    .Columns(47).Visible = False
                    .Columns(48).Visible = False
                    .Columns(49).Visible = False
                    .Columns(50).Visible = False
                    .Columns(51).Visible = False
                    .Columns(52).Visible = False
                    .Columns(53).Visible = False
                    .Columns(54).Visible = False
                    .Columns(55).Visible = False
                    .Columns(56).Visible = False
                    .Columns(57).Visible = False

                    .Columns(58).Label = "税処理区分"
                    .Columns(58).Width = 110
                    .Columns(59).Visible = False

                    .Columns(60).Label = "税端数区分"
                    .Columns(60).Width = 90
                    .Columns(61).Visible = False

                    .Columns(62).Label = "金額端数区分"
                    .Columns(62).Width = 95
                    .Columns(63).Visible = False

                    .Columns(64).Label = "単価種類"
                    .Columns(64).Width = 120
                    .Columns(65).Label = "単価掛率"
                    .Columns(65).Width = 70
                    .Columns(66).Label = "ご担当"
                    .Columns(66).Width = 100
                    .Columns(67).Visible = False

                    ' Only this header cell is bottom-aligned. Its label below spans two lines
                    ' through vbCrLf.
                    .ColumnHeader.Cells(0, 68).VerticalAlignment = CellVerticalAlignment.Bottom

                    .Columns(68).Label = "手数料" & vbCrLf & "負担区分"
                    .Columns(68).Width = 85

                    .Columns(69).Label = "手形ｻｲﾄ"
                    .Columns(69).Width = 60

                    .ColumnHeader.Cells(0, 70).ColumnSpan = 2
                    .Columns(70).Label = "取引口座"
                    .Columns(70).Width = 80
                    .Columns(71).Width = 220

                    .ColumnHeader.Cells(0, 72).ColumnSpan = 2
                    .Columns(72).Label = "相殺得意先"
                    .Columns(72).Width = 110
                    .Columns(73).Width = 140

                    .Columns(74).Label = "弥生補助"
                    .Columns(74).Width = 200
                    ' Columns 74 to 76 are visible only when m_canUseYayoi, m_canUseBugyo_i or
                    ' m_canUseDaijin respectively is True. Visibility is read once here, so these
                    ' flags must be set before SetSpdDefine runs.
                    .Columns(74).Visible = m_canUseYayoi

                    .Columns(75).Label = "奉行取引先"
                    .Columns(75).Width = 130
                    .Columns(75).Visible = m_canUseBugyo_i

                    .Columns(76).Label = "大蔵大臣補助"
                    .Columns(76).Width = 100
                    .Columns(76).Visible = m_canUseDaijin

                    .Columns(77).Visible = False

                    .Columns(78).Label = "使用区分"
                    .Columns(78).Width = 100


                    ' When gunyMIHARAI_OPTION equals FKDef.genmMiharaiOption.Ari, columns 80 to 97
                    ' get labels and widths, and 79, 88, 91, 93 and 96 stay hidden. Otherwise
                    ' every column from 79 to 97 is hidden. In both cases SetSpdCellLock_ByLine
                    ' and SetSpdCellLock_ByLine_Tesu still set edit states on these columns.
                    If gunyMIHARAI_OPTION = FKDef.genmMiharaiOption.Ari Then
                        '末払オプション有の場合

                        .Columns(79).Visible = False            '末払区分
                        .Columns(80).Label = "FB作成区分"
                        .Columns(80).Width = 100

                        .Columns(81).Label = "FB取引銀行番号"
                        .Columns(81).Width = 80

                        .Columns(82).Label = "FB銀行名"
                        .Columns(82).Width = 220

                        .Columns(83).Label = "FB銀行カナ"
                        .Columns(83).Width = 120

                        .Columns(84).Label = "FB銀行支店番号"
                        .Columns(84).Width = 80

                        .Columns(85).Label = "FB銀行支店名"
                        .Columns(85).Width = 220

                        .Columns(86).Label = "FB銀行支店カナ"
                        .Columns(86).Width = 120

                        .Columns(87).Label = "FB口座番号"
                        .Columns(87).Width = 100

                        .Columns(88).Visible = False            '不明
                        .Columns(89).Label = "FB口座種別"
                        .Columns(89).Width = 100

                        .Columns(90).Label = "FB口座名義カナ"
                        .Columns(90).Width = 120

                        .Columns(91).Visible = False          '不明
                        .Columns(92).Label = "自社口座との関係"
                        .Columns(92).Width = 120

                        .Columns(93).Visible = False            '不明
                        .Columns(94).Label = "FB手数料計算区分"
                        .Columns(94).Width = 120

                        .Columns(95).Label = "FB手数料"
                        .Columns(95).Width = 100

                        .Columns(96).Visible = False            '不明
                        .Columns(97).Label = "FB振込方法"
                        .Columns(97).Width = 100

                    Else
                        '末払オプション無しの場合
                        .Columns(79).Visible = False            '末払区分
                        .Columns(80).Visible = False            'FB作成区分   
                        .Columns(80).Visible = False            '不明
                        .Columns(81).Visible = False            'FB取引銀行番号
                        .Columns(82).Visible = False            'FB銀行名
                        .Columns(83).Visible = False            'FB銀行カナ
                        .Columns(84).Visible = False            'FB銀行支店番号
                        .Columns(85).Visible = False            'FB銀行支店名
                        .Columns(86).Visible = False            'FB銀行支店カナ
                        .Columns(87).Visible = False            'FB口座番号
                        .Columns(88).Visible = False            '不明
                        .Columns(89).Visible = False            'FB口座種別
                        .Columns(90).Visible = False            'FB口座名義カナ
                        .Columns(91).Visible = False            '不明
                        .Columns(92).Visible = False            '自社口座との関係
                        .Columns(93).Visible = False            '不明
                        .Columns(94).Visible = False            'FB手数料計算区分
                        .Columns(95).Visible = False            'FB手数料
                        .Columns(96).Visible = False            '不明
                        .Columns(97).Visible = False            'FB振込方法
                    End If


                    .Columns(98).Label = "最終支払締切日"
                    .Columns(98).Width = 200

                    .Columns(99).Label = "登録日時"
                    .Columns(99).Width = 140

                    .Columns(100).Label = "更新日時"
                    .Columns(100).Width = 140

                    .Columns(101).Label = "入力担当者"
                    .Columns(101).Width = 95

                    .Columns(102).Label = "更新回数"
                    .Columns(102).Width = 70

                End With
                ' Stores the indexes 0, 1, 2, 3, 6 and 99 in the m_*Col fields. They must match
                ' the layout above, where 2 is labelled as the code, 3 as the first name, 6 as the
                ' short name and 99 as the registration date-time.
                Me.m_chgCol = 0
                Me.m_delCol = 1
                Me.m_cdCol = 2
                Me.m_nmCol = 3
                Me.m_rmCol = 6
                Me.m_trkCol = 99

            End With
            ' Reached only when all five styles registered and the whole layout was applied
            ' without an exception.
            SetSpdDefine = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is the running method. The message therefore adds the
            ' reflected class name and the method name after the exception text.
            Dim objStackTraceHead = New StackTrace().GetFrame(0)
            strErrMsg = ex.Message() & vbCrLf & vbCrLf & objStackTraceHead.GetMethod.ReflectedType.ToString & vbCrLf & objStackTraceHead.GetMethod().Name
        Finally
            ' Runs on success and on failure alike. It shows a dialog titled 仕入先登録 only when text
            ' was left in strErrMsg; the caller gets just the return code.
            If strErrMsg <> "" Then Call MessageBox.Show(strErrMsg, "仕入先登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Function


    '''=========================================================================
    '''<summary>ＳＰＲＥＡＤ制御関数（摘要入力行用）</summary>
    '''<param name="PI_FirstRow">  (INP)TOP行位置   </param>
    '''<param name="PI_LastRow">   (INP)LAST行位置  </param>
    '''=========================================================================
    Private Function SetSpdCellLock(ByVal PI_FirstRow As Integer, ByVal PI_LastRow As Integer, ByRef PO_ErrMsg As String) As Integer

        '正常:0, エラー:マイナス
        Const ConstErrorThrow As Integer = -255 'Try～Catchでのスロー時

        ' Stays -255 if an exception occurs or if any per-row method below reports a negative
        ' result.
        SetSpdCellLock = ConstErrorThrow                    '失敗

        Dim AO_LockFalseCell As New Generic.List(Of Point)
        Dim AO_LockTrueCell As New Generic.List(Of Point)
        Dim intColumn As Integer
        Dim intColumnLast As Integer

        Try
            ' Cleared up front so the caller never sees text from an earlier call when this call
            ' succeeds.
            PO_ErrMsg = ""

            '削除権限があるか、新規行ならば
            If m_kengenDel = True Or spdMaster.ActiveSheet.Cells(PI_FirstRow, 99).Text = "" Then
                ' Column 1 is editable when the user holds m_kengenDel, or when the first row has
                ' empty text in column 99, which marks a row not yet registered. Both the SpdComm
                ' cell state and the Locked property are set, and the result applies to every row
                ' from PI_FirstRow to PI_LastRow. Example: with m_kengenDel False and column 99
                ' empty, column 1 becomes editable.
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, 1, PI_LastRow, 1, SpdComm.genmCellState.Editable_Skip)
                spdMaster.ActiveSheet.Cells(PI_FirstRow, 1, PI_LastRow, 1).Locked = False
            Else
                ' Rows that already have a registration date-time get column 1 uneditable when the
                ' user lacks m_kengenDel.
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, 1, PI_LastRow, 1, SpdComm.genmCellState.UnEditable_Skip)
                spdMaster.ActiveSheet.Cells(PI_FirstRow, 1, PI_LastRow, 1).Locked = True
            End If

            ' Whether a row is new or existing is read from the first row's column 99
            ' (registration date-time) text alone, so the whole range from PI_FirstRow to
            ' PI_LastRow is treated alike; pass rows that are all new or all existing. Adding
            ' needs m_kengenAdd on a new row and editing needs m_kengenEdt on an existing one.
            ' Otherwise columns 2 to the last are all made uneditable, and columns 0 and 1 keep
            ' their states.
            If ((m_kengenAdd = True) And spdMaster.ActiveSheet.Cells(PI_FirstRow, 99).Text = "") Or _
                ((m_kengenEdt = True) And (spdMaster.ActiveSheet.Cells(PI_FirstRow, 99).Text <> "")) Then
                ' Makes columns 2 to the last editable as a base, and the calls after it narrow
                ' that down. Order matters here, because each later SetCellState call overwrites
                ' the state of the cells it covers.
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, 2, PI_LastRow, Me.spdMaster.ActiveSheet.ColumnCount - 1, SpdComm.genmCellState.Editable_NoSkip)
                If spdMaster.ActiveSheet.Cells(PI_FirstRow, 99).Text <> "" Then
                    ' For a row that is already registered, the code in column 2 is fixed, even
                    ' though adding and editing are allowed.
                    Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, 2, PI_LastRow, 2, SpdComm.genmCellState.UnEditable_Skip)
                End If
                '常に入力不可とする項目
                intColumn = 36
                ' The per-row methods called below never touch these columns, so the uneditable
                ' state set here is the final one.
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intColumn, PI_LastRow, intColumn, SpdComm.genmCellState.UnEditable_Skip)
                intColumn = 26
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intColumn, PI_LastRow, intColumn, SpdComm.genmCellState.UnEditable_Skip)
                intColumn = 28
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intColumn, PI_LastRow, intColumn, SpdComm.genmCellState.UnEditable_Skip)
                intColumn = 30
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intColumn, PI_LastRow, intColumn, SpdComm.genmCellState.UnEditable_Skip)
                intColumn = 32
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intColumn, PI_LastRow, intColumn, SpdComm.genmCellState.UnEditable_Skip)
                intColumn = 34
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intColumn, PI_LastRow, intColumn, SpdComm.genmCellState.UnEditable_Skip)
                intColumn = 40
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intColumn, PI_LastRow, intColumn, SpdComm.genmCellState.UnEditable_Skip)
                intColumn = 71
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intColumn, PI_LastRow, intColumn, SpdComm.genmCellState.UnEditable_Skip)
                intColumn = 73
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intColumn, PI_LastRow, intColumn, SpdComm.genmCellState.UnEditable_Skip)


                ' Columns 98 to 102 hold the last payment closing date, the registration and
                ' update date-times, the input person and the update count. They are shown but
                ' never typed into.
                intColumn = 98
                intColumnLast = 102
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, intColumn, PI_LastRow, intColumnLast, SpdComm.genmCellState.UnEditable_Skip)

                ' These run after the base states and override them cell by cell.
                ' SetSpdCellLock_ByLine_Tesu runs after SetSpdCellLock_ByLine and can change
                ' columns 93 to 95 again. A negative result exits with -255 and leaves that
                ' method's PO_ErrMsg for the caller.
                If SetSpdCellLock_ByLine(PI_FirstRow, PI_LastRow, PO_ErrMsg) < 0 Then Exit Function
                If SetSpdCellLock_ByLine_Tesu(PI_FirstRow, PI_LastRow, PO_ErrMsg) < 0 Then Exit Function
                If SetSpdCellLock_ByLine_FBTesu(PI_FirstRow, PI_LastRow, PO_ErrMsg) < 0 Then Exit Function
            Else
                '権限がない場合はすべてロック
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, PI_FirstRow, 2, PI_LastRow, Me.spdMaster.ActiveSheet.ColumnCount - 1, SpdComm.genmCellState.UnEditable_Skip)
            End If

            ' Set only after the chosen branch and all three per-row calls have finished.
            SetSpdCellLock = 0

        Catch ex As Exception
            ' Same message format as SetSpdDefine, but it is returned through PO_ErrMsg instead of
            ' being shown.
            Dim objStackTraceHead = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message() & vbCrLf & vbCrLf & objStackTraceHead.GetMethod.ReflectedType.ToString & vbCrLf & objStackTraceHead.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' 行ごとに変わるセルのロックを設定する
    ''' </summary>
    Private Function SetSpdCellLock_ByLine(ByVal PI_FirstRow As Integer, ByVal PI_LastRow As Integer, ByRef PO_ErrMsg As String) As Integer
        '正常:0, エラー:マイナス
        Const ConstErrorThrow As Integer = -255 'Try～Catchでのスロー時

        ' Returned as is if reading a cell or setting a state throws.
        SetSpdCellLock_ByLine = ConstErrorThrow                    '失敗

        Dim AO_LockFalseCell As New Generic.List(Of Point)
        Dim AO_LockTrueCell As New Generic.List(Of Point)
        Dim LI_SpdIntegerVal As Integer
        Dim i As Integer

        Try
            PO_ErrMsg = ""

            ' Each row in the range is judged on its own column 41 value, unlike SetSpdCellLock,
            ' which judges the whole range by the first row.
            For i = PI_FirstRow To PI_LastRow
                ' The cell Value is converted to Integer implicitly. An empty cell (Nothing) gives
                ' 0, and text that cannot be converted throws, which the Catch turns into -255.
                LI_SpdIntegerVal = spdMaster.ActiveSheet.Cells(i, 41).Value

                ' A value of 0 makes only column 43 editable and makes 37, 38, 44, 45, 72, 74 to
                ' 76 and 79 to 97 uneditable. Any other value reverses every one of those states.
                ' Example: row 5 with 0 adds Point(43, 5) to AO_LockFalseCell, and Point(44, 5)
                ' onward go to AO_LockTrueCell.
                If LI_SpdIntegerVal = 0 Then
                    ''支払先使用しない場合、ロック
                    AO_LockFalseCell.Add(New Point(43, i)) '支払先
                    ' Each Point stores the column in X and the row in Y, which is how the loops
                    ' below read them back.
                    AO_LockTrueCell.Add(New Point(44, i)) '締切形式 
                    AO_LockTrueCell.Add(New Point(45, i)) '締切形式 
                    AO_LockTrueCell.Add(New Point(37, i))
                    AO_LockTrueCell.Add(New Point(38, i))
                    AO_LockTrueCell.Add(New Point(72, i)) '相殺得意先
                    AO_LockTrueCell.Add(New Point(74, i)) '弥生補助科目
                    AO_LockTrueCell.Add(New Point(75, i)) '奉行取引先
                    AO_LockTrueCell.Add(New Point(76, i)) '大蔵大臣補助
                    AO_LockTrueCell.Add(New Point(79, i)) '末払区分
                    AO_LockTrueCell.Add(New Point(80, i)) 'FB作成区分
                    AO_LockTrueCell.Add(New Point(81, i)) 'FB取引銀行番号
                    AO_LockTrueCell.Add(New Point(82, i)) 'FB銀行名
                    AO_LockTrueCell.Add(New Point(83, i)) 'FB銀行カナ
                    AO_LockTrueCell.Add(New Point(84, i)) 'FB銀行支店番号
                    AO_LockTrueCell.Add(New Point(85, i)) 'FB銀行支店名
                    AO_LockTrueCell.Add(New Point(86, i)) 'FB銀行支店カナ
                    AO_LockTrueCell.Add(New Point(87, i))
                    AO_LockTrueCell.Add(New Point(88, i))
                    AO_LockTrueCell.Add(New Point(89, i))
                    AO_LockTrueCell.Add(New Point(90, i))
                    AO_LockTrueCell.Add(New Point(91, i))
                    AO_LockTrueCell.Add(New Point(92, i))
                    AO_LockTrueCell.Add(New Point(93, i))
                    AO_LockTrueCell.Add(New Point(94, i))
                    AO_LockTrueCell.Add(New Point(95, i))
                    AO_LockTrueCell.Add(New Point(96, i))
                    AO_LockTrueCell.Add(New Point(97, i))

                Else
                    ''支払先使用する場合、ロック解除
                    AO_LockFalseCell.Add(New Point(44, i)) '締切形式 
                    ' These cells go to AO_LockFalseCell whether or not the columns are visible,
                    ' so hidden columns such as 37, 44 and 79 also become editable.
                    AO_LockFalseCell.Add(New Point(45, i)) '締切形式 
                    AO_LockFalseCell.Add(New Point(37, i))
                    AO_LockFalseCell.Add(New Point(38, i))
                    AO_LockFalseCell.Add(New Point(72, i)) '相殺得意先
                    AO_LockFalseCell.Add(New Point(74, i)) '弥生補助科目
                    AO_LockFalseCell.Add(New Point(75, i)) '奉行取引先
                    AO_LockFalseCell.Add(New Point(76, i)) '大蔵大臣補助
                    ' Column 43 is the only cell made uneditable in this branch.
                    AO_LockTrueCell.Add(New Point(43, i)) '支払先
                    AO_LockFalseCell.Add(New Point(79, i)) '末払区分
                    AO_LockFalseCell.Add(New Point(80, i)) 'FB作成区分
                    AO_LockFalseCell.Add(New Point(81, i)) 'FB取引銀行番号
                    AO_LockFalseCell.Add(New Point(82, i)) 'FB銀行名
                    AO_LockFalseCell.Add(New Point(83, i)) 'FB銀行カナ
                    AO_LockFalseCell.Add(New Point(84, i)) 'FB銀行支店番号
                    AO_LockFalseCell.Add(New Point(85, i)) 'FB銀行支店名
                    AO_LockFalseCell.Add(New Point(86, i)) 'FB銀行支店カナ
                    AO_LockFalseCell.Add(New Point(87, i))
                    AO_LockFalseCell.Add(New Point(88, i))
                    AO_LockFalseCell.Add(New Point(89, i))
                    AO_LockFalseCell.Add(New Point(90, i))
                    AO_LockFalseCell.Add(New Point(91, i))
                    AO_LockFalseCell.Add(New Point(92, i))
                    AO_LockFalseCell.Add(New Point(93, i))
                    AO_LockFalseCell.Add(New Point(94, i))
                    AO_LockFalseCell.Add(New Point(95, i))
                    AO_LockFalseCell.Add(New Point(96, i))
                    AO_LockFalseCell.Add(New Point(97, i))
                End If

            Next

            ' States are applied only after the whole range is scanned: uneditable cells first,
            ' then editable ones. Within one row each column lands in exactly one list, so
            ' swapping the two loops would not change the outcome.
            For i = 0 To AO_LockTrueCell.Count - 1
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, AO_LockTrueCell(i).Y, AO_LockTrueCell(i).X, SpdComm.genmCellState.UnEditable_Skip)
            Next

            For i = 0 To AO_LockFalseCell.Count - 1
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, AO_LockFalseCell(i).Y, AO_LockFalseCell(i).X, SpdComm.genmCellState.Editable_NoSkip)
            Next

            ' Reached only after both lists were applied without an exception.
            SetSpdCellLock_ByLine = 0

        Catch ex As Exception
            Dim objStackTraceHead = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message() & vbCrLf & vbCrLf & objStackTraceHead.GetMethod.ReflectedType.ToString & vbCrLf & objStackTraceHead.GetMethod().Name
        End Try

        ' Returns the function-name variable, so the caller gets 0 after the loops or -255 if an
        ' exception was caught.
        Return SetSpdCellLock_ByLine
    End Function


    ''' <summary>
    ''' 手数料計算区分・負担区分に応じて自社口座との関係やFB手数料のロックを設定する
    ''' </summary>
    Private Function SetSpdCellLock_ByLine_Tesu(ByVal PI_FirstRow As Integer, ByVal PI_LastRow As Integer, ByRef PO_ErrMsg As String) As Integer
        '正常:0, エラー:マイナス
        Const ConstErrorThrow As Integer = -255 'Try～Catchでのスロー時

        ' Returned as is if any cell read or state change throws.
        SetSpdCellLock_ByLine_Tesu = ConstErrorThrow                    '失敗

        Dim AO_LockFalseCell As New Generic.List(Of Point)
        Dim AO_LockTrueCell As New Generic.List(Of Point)
        Dim LI_TesuyoKeisan As Integer
        Dim LI_Futan As Integer
        Dim LI_ShikinCD As Integer
        Dim i As Integer

        Try
            PO_ErrMsg = ""

            ' Only rows whose column 41 value is 1 are handled. Other rows add nothing, so the
            ' states SetSpdCellLock_ByLine gave them stand.
            For i = PI_FirstRow To PI_LastRow
                ' Reads column 41, the same cell SetSpdCellLock_ByLine reads. An empty cell
                ' converts to 0 and is skipped.
                LI_TesuyoKeisan = spdMaster.ActiveSheet.Cells(i, 41).Value
                If LI_TesuyoKeisan = 1 Then
                    ' Hidden column 67 decides the first branch. A value of 0, or an empty cell,
                    ' takes it.
                    LI_Futan = spdMaster.ActiveSheet.Cells(i, 67).Value
                    If LI_Futan = 0 Then
                        '負担区分が自社負担の場合
                        AO_LockFalseCell.Add(New Point(93, i)) '自社口座との関係
                        ' In this branch columns 93, 94 and 95 all go to AO_LockFalseCell, which
                        ' the loops at the end make uneditable.
                        AO_LockFalseCell.Add(New Point(94, i)) 'FB手数料計算区分 
                        AO_LockFalseCell.Add(New Point(95, i)) 'FB手数料 
                    Else
                        '負担区分が自社負担以外の場合
                        LI_ShikinCD = spdMaster.ActiveSheet.Cells(i, 93).Value

                        ' The row's own column 93 value picks the case. A value of 0 makes 93 and
                        ' 94 editable and 95 uneditable, and any other value makes all three
                        ' editable. Example: column 41 = 1, column 67 = 2 and column 93 = 0 leave
                        ' 95 uneditable, replacing the editable state that SetSpdCellLock_ByLine
                        ' gave it.
                        If LI_ShikinCD = 0 Then
                            '自社口座との関係が自己資金の場合
                            AO_LockTrueCell.Add(New Point(93, i)) '自社口座との関係
                            AO_LockTrueCell.Add(New Point(94, i)) 'FB手数料計算区分 
                            AO_LockFalseCell.Add(New Point(95, i)) 'FB手数料 


                        Else
                            '自社口座との関係が自己資金以外の場合
                            AO_LockTrueCell.Add(New Point(93, i)) '自社口座との関係
                            AO_LockTrueCell.Add(New Point(94, i)) 'FB手数料計算区分 
                            AO_LockTrueCell.Add(New Point(95, i)) 'FB手数料 
                        End If
                    End If
                End If
            Next

            ' Cells gathered in AO_LockFalseCell become UnEditable_Skip, and those in
            ' AO_LockTrueCell become Editable_NoSkip. The lists share no cell within a row, so the
            ' order of the two loops does not matter.
            For i = 0 To AO_LockFalseCell.Count - 1
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, AO_LockFalseCell(i).Y, AO_LockFalseCell(i).X, SpdComm.genmCellState.UnEditable_Skip)
            Next

            For i = 0 To AO_LockTrueCell.Count - 1
                Call SpdComm.SetCellState(Me.spdMaster.ActiveSheet, AO_LockTrueCell(i).Y, AO_LockTrueCell(i).X, SpdComm.genmCellState.Editable_NoSkip)
            Next

            ' Reached only when both loops finished. SetSpdCellLock reads this 0 before it calls
            ' SetSpdCellLock_ByLine_FBTesu.
            SetSpdCellLock_ByLine_Tesu = 0

        Catch ex As Exception
            Dim objStackTraceHead = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message() & vbCrLf & vbCrLf & objStackTraceHead.GetMethod.ReflectedType.ToString & vbCrLf & objStackTraceHead.GetMethod().Name
        End Try

        ' Returns the function-name variable, so the caller gets 0 after the loops or -255 if an
        ' exception was caught.
        Return SetSpdCellLock_ByLine_Tesu
    End Function

End Class

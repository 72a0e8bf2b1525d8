' Builds the column layout and per-row edit locks of the FarPoint Spread grid `spdMaster` used for
' item master entry. `SetSpdDefine` runs once per sheet setup. It registers the named cell styles,
' sets the sheet to 104 columns and 0 rows, labels, sizes and hides columns, and records key
' column indexes in the `m_*Col` fields. `SetSpdCellLock` is then called for a range of rows. It
' reads the permission flags in `MDL_M52_Main` and the row's column 100, and decides which of
' those columns stay editable. Both return 0 on success and -255 otherwise, so the hard-coded
' column indexes in the two methods must stay in step.
Option Explicit On

Imports FarPoint.Win.Spread

Partial Public Class FRM_M52_001
    Inherits FRM_COM01_001

    '********************************************************************************
    '*  総称処理（スプレッドスタイル定義  紐付け　定数）
    '********************************************************************************

    '********************************************************************************
    '*  総称処理（スプレッド初期処理（列固定、セル結合、ロック等も））
    '********************************************************************************
    Private Function SetSpdDefine() As Integer

        ' Error text buffer. It is handed to each style helper, and it is set by the Catch block;
        ' the Finally block shows it to the user whenever it is not empty.
        Dim strWk As String = ""

        ' Pessimistic default: every early `Exit Function` and every caught exception leaves the
        ' result at -255, and only the final assignment after the layout is complete sets 0.
        SetSpdDefine = -255

        ' `Exit Function` inside this Try still runs the Finally block, so a failed style
        ' registration can still surface a message through `strWk`.
        Try
            'タブを表示（シートが1枚でも使用する）
            spdMaster.TabStripPolicy = FarPoint.Win.Spread.TabStripPolicy.Always

            'フォーカスインジケータセット
            SpdComm.SetFocusIndicator(spdMaster)

            'マスタースプレッドに対する入力マップの変更
            SpdComm.ChangeInputmap(spdMaster)

            '選択状態
            spdMaster.SelectionBlockOptions = SelectionBlockOptions.None

            '参照形式
            spdMaster.ActiveSheet.ReferenceStyle = Model.ReferenceStyle.R1C1

            'セル選択 
            With spdMaster.ActiveSheet.Models.Selection
                '1セル選択
                .SelectionPolicy = Model.SelectionPolicy.Single
                ' With `SelectionBlockOptions.None` and single-cell selection, the user always
                ' works on exactly one cell at a time rather than on row or column blocks.
                .SelectionUnit = Model.SelectionUnit.Cell
            End With

            '初期入力モード
            spdMaster.ActiveSheet.OperationMode = OperationMode.Normal


            '-------------------------------------------------------------
            'スプレッドの名前付きセル定義

            'DELチェックボックス
            If SpdComm.AddNamedStyle_CheckBox(spdMaster, C_STYLENAME_DELCHK, strWk, False, CellHorizontalAlignment.Center, CellVerticalAlignment.Center) <> 0 Then
                ' Each named style is registered in turn, and the first non-zero return aborts the
                ' whole setup with -255, so the styles registered after it are never created.
                Exit Function
            End If

            '文字
            If SpdComm.AddNamedStyle_Text(spdMaster, C_STYLENAME_TEXT, strWk, 255, True, CellHorizontalAlignment.Left, CellVerticalAlignment.Center) <> 0 Then
                Exit Function
            End If

            '文字（右寄せ）
            If SpdComm.AddNamedStyle_Text(spdMaster, C_STYLENAME_TEXT_RIGHT, strWk, 255, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center) <> 0 Then
                Exit Function
            End If

            '日付（YYYY/MM/DD）
            If SpdComm.AddNamedStyle_DateTime(spdMaster, C_STYLENAME_YMD, strWk, CellType.DateTimeFormat.LongDate, True, CellHorizontalAlignment.Center, CellVerticalAlignment.Center) <> 0 Then
                Exit Function
            End If

            '整数(数字専用)
            If SpdComm.AddNamedStyle_Currency(spdMaster, C_STYLENAME_INTEGER, 0, 0, 999999999, True, strWk,
                                              True, True, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, CellType.LeadingZero.UseRegional) <> 0 Then
                ' The two integer styles pass 0 as the third argument and differ only in the upper
                ' bound: 999999999 for plain integers, 999999 for the item-count style.
                Exit Function
            End If
            '入数（整数 下２桁表示）  '## 2021.02.12 ADD
            If SpdComm.AddNamedStyle_Currency(spdMaster, C_STYLENAME_IRISUR, 0, 0, 999999, True, strWk,
                                              True, True, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, CellType.LeadingZero.UseRegional) <> 0 Then
                Exit Function
            End If


            '数量（小数あり７桁の数字）
            If SpdComm.AddNamedStyle_Currency(spdMaster, C_STYLENAME_SUR, FK01.gKetaSUR_SYOSU_DISP,
                                              0, 9999999, True, strWk,
                                              True, True, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, CellType.LeadingZero.UseRegional) <> 0 Then
                ' Quantity, weight and unit-price styles take their third argument from FK01
                ' display-decimal settings instead of 0, so their decimal display follows those
                ' settings; the labelled seven-digit limit is the 9999999 upper bound.
                Exit Function
            End If
            '重量（小数あり７桁の数字）
            If SpdComm.AddNamedStyle_Currency(spdMaster, C_STYLENAME_JUR, FK01.gKetaJUR_SYOSU_DISP,
                                              0, 9999999, True, strWk,
                                              True, True, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, CellType.LeadingZero.UseRegional) <> 0 Then
                Exit Function
            End If
            '単価（小数あり７桁の数字）
            If SpdComm.AddNamedStyle_Currency(spdMaster, C_STYLENAME_TANKA, FK01.gKetaTANKA_SYOSU_DISP,
                                              0, 999999999, True, strWk,
                                              True, True, True, CellHorizontalAlignment.Right, CellVerticalAlignment.Center, CellType.LeadingZero.UseRegional) <> 0 Then
                Exit Function
            End If

            '-------------------------------------------------------------

            'シート設定
            With spdMaster.ActiveSheet
                'スプレッドの列数・行数定義
                .ColumnCount = 104
                ' 104 columns gives indexes 0 to 103; every hard-coded index below and in
                ' `SetSpdCellLock` must stay within this count. Rows start at zero and are added
                ' later.
                .RowCount = 0

                'Hidden列の設定
                .Columns(0).Visible = False
                ' Columns 0 and 1 are hidden. Column 2 is left visible, unlabelled and unstyled
                ' here; `m_delCol` later records it and `SetSpdCellLock` toggles it separately.
                .Columns(1).Visible = False

                'コード
                With .Columns(3)
                    .Label = "ｺｰﾄﾞ"
                    .Width = 110
                End With

                '商品名
                With .Columns(4)
                    .Label = "品名"
                    .Width = 300
                End With

                '規格
                With .Columns(5)
                    .Label = FK01.gstrKIKAKU_TITLE
                    .Width = 150
                End With

                '商品カナ
                With .Columns(6)
                    .Label = "カナ"
                    .Width = 300
                End With

                '商品略称
                With .Columns(7)
                    .Label = "略名"
                    .Width = 150
                End With

                '単位
                With .Columns(8)
                    .Label = "単位"
                    .Width = 60
                End With

                '事業所
                .Columns(9).Visible = False
                With .Columns(10)
                    .Label = "事業所"
                    .Width = 100
                End With

                '在庫管理有無
                .Columns(11).Visible = False
                With .Columns(12)
                    .Label = "在庫管理要否"
                    .Width = 95
                End With

                '親倉庫CD
                .ColumnHeader.Cells(0, 13).ColumnSpan = 2
                '倉庫
                With .Columns(13)
                    ' The `ColumnSpan = 2` set on header cell 13 stretches this label over columns
                    ' 13 and 14, so column 14 only gets a width. The same pattern repeats for
                    ' 19/20 through 29/30, 58/59, 60/61 and the price pairs from 69 onward.
                    .Label = "倉庫"
                    .Width = 55
                End With
                ' Column 14 is the second half of a spanned pair. It has no label of its own, and
                ' `SetSpdCellLock` makes it non-editable.
                .Columns(14).Width = 100

                'ロット区分
                .Columns(15).Visible = False
                With .Columns(16)
                    .Label = "ﾛｯﾄ区分"
                    .Width = 80
                End With

                '0##直送品　2013.2.6
                '売上原単価()
                .Columns(17).Visible = False
                With .Columns(18)
                    .Label = "売上原単価"
                    .Width = 105
                End With

                '品番(旧)
                .ColumnHeader.Cells(0, 19).ColumnSpan = 2
                With .Columns(19)
                    .Label = FK01.gstrHIN_BNR1
                    .Width = 60
                End With
                .Columns(20).Width = 150
                '自由入力欄２
                .ColumnHeader.Cells(0, 21).ColumnSpan = 2
                With .Columns(21)
                    .Label = FK01.gstrHIN_BNR2
                    .Width = 60
                End With
                .Columns(22).Width = 150
                '自由入力欄３
                .ColumnHeader.Cells(0, 23).ColumnSpan = 2
                With .Columns(23)
                    .Label = FK01.gstrHIN_BNR3
                    .Width = 60
                End With
                .Columns(24).Width = 150
                '自由入力欄４
                .ColumnHeader.Cells(0, 25).ColumnSpan = 2
                With .Columns(25)
                    .Label = FK01.gstrHIN_BNR4
                    .Width = 60
                End With
                .Columns(26).Width = 150
                '自由入力欄５
                .ColumnHeader.Cells(0, 27).ColumnSpan = 2
                With .Columns(27)
                    .Label = FK01.gstrHIN_BNR5
                    .Width = 60
                End With
                .Columns(28).Width = 150
                '自由入力欄６
                .ColumnHeader.Cells(0, 29).ColumnSpan = 2
                With .Columns(29)
                    .Label = FK01.gstrHIN_BNR6
                    .Width = 60
                End With
                .Columns(30).Width = 100
                '諸経費区分
                With .Columns(31)
                    .Label = "諸経費区分"
                    .Width = 50
                End With
                '借方科目
                With .Columns(32)
                    .Label = "借方科目"
                    .Width = 60
                End With
                With .Columns(33)
                    .Label = "借方科目"
                    .Width = 160
                End With
                With .Columns(34)
                    .Label = "借方科目"
                    .Width = 60
                End With
                '借方補助
                With .Columns(35)
                    .Label = "借方補助使用"
                    .Width = 60
                End With
                With .Columns(36)
                    .Label = "借方補助"
                    .Width = 60
                End With
                With .Columns(37)
                    .Label = "借方補助"
                    .Width = 160
                End With
                With .Columns(38)
                    .Label = "借方補助"
                    .Width = 60
                End With
                'SAP2013直送　借方科目を表示　2013.12
                '諸経費区分クリア
                If (FK01.gunyMIHARAI_OPTION = FKDef.genmMiharaiOption.Ari) Then
                    ' Columns 31 to 38 are shown only when `gunyMIHARAI_OPTION` is `Ari` and
                    ' `gunyKAIKEI_SOFT` is one of three listed values; every other combination
                    ' hides the whole block.
                    If (FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi) OrElse
                        (FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Bugyo_i) OrElse
                        (FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Daijin) Then
                        ' Each case hides two of the account columns 32/33/34 and the matching two
                        ' of 36/37/38, leaving one of each pair visible. For example, the
                        ' `Bugyo_i` case keeps 32 and 36, and the `Yayoi` case keeps 33 and 37.
                        ' Columns 31 and 35 stay visible in all three cases.
                        .Columns(31).Visible = True
                        Select Case FK01.gunyKAIKEI_SOFT
                            Case FKDef.genmKaikeiSoft.Bugyo_i
                                .Columns(33).Visible = False
                                .Columns(37).Visible = False
                                .Columns(34).Visible = False
                                .Columns(38).Visible = False
                            Case FKDef.genmKaikeiSoft.Yayoi
                                .Columns(32).Visible = False
                                .Columns(36).Visible = False
                                .Columns(34).Visible = False
                                .Columns(38).Visible = False
                            Case FKDef.genmKaikeiSoft.Daijin
                                .Columns(32).Visible = False
                                .Columns(36).Visible = False
                                .Columns(33).Visible = False
                                .Columns(37).Visible = False
                        End Select

                    Else
                        ' `Columns(31, 38)` addresses the inclusive range, so all eight columns
                        ' from 31 to 38 are hidden in one call.
                        .Columns(31, 38).Visible = False
                    End If
                Else
                    .Columns(31, 38).Visible = False
                End If
                '科目枝番(旧)
                .Columns(39).Visible = False

                ' Header cells whose labels contain `vbCrLf` (columns 40, 42, 63 and 65) are
                ' bottom-aligned, so the two-line text sits on the same baseline as single-line
                ' headers.
                .ColumnHeader.Cells(0, 40).VerticalAlignment = CellVerticalAlignment.Bottom

                '課税区分（売）
                With .Columns(40)
                    .Label = "課税区分" & vbCrLf & "(売上)"
                    .Width = 70
                End With
                .Columns(41).Visible = False

                '課税区分（仕）
                .ColumnHeader.Cells(0, 42).VerticalAlignment = CellVerticalAlignment.Bottom
                With .Columns(42)
                    .Label = "課税区分" & vbCrLf & "(仕入)"
                    .Width = 70
                End With
                '取扱商品区分　ST'## 2019.03.12 解除 2019.03.15
                .ColumnHeader.Cells(0, 43).ColumnSpan = 5
                With .Columns(43)
                    .Label = "商品区分1～5"
                    .Width = 25
                End With
                ' Header cell 43 spans five columns, so the single label covers columns 43 to 47.
                ' Those columns each get a narrow width of 25 and no label.
                .Columns(44).Width = 25
                .Columns(45).Width = 25
                .Columns(46).Width = 25
                .Columns(47).Width = 25
                .Columns(48).Visible = False
                '金額端数区分　ST'## 2019.03.12  復活 2019.04.15
                With .Columns(49)
                    .Label = "金額端数区分"
                    .Width = 95
                End With
                .Columns(50).Visible = False
                '掛率使用要否
                With .Columns(51)
                    .Label = "掛率使用要否"
                    .Width = 95
                End With
                .Columns(52).Visible = False
                '棚卸評価法
                With .Columns(53)
                    .Label = "棚卸評価法"
                    .Width = 130
                End With
                .Columns(54).Visible = False
                '売上原価計算法
                With .Columns(55)
                    .Label = "売上原価計算法"
                    .Width = 130
                End With
                .Columns(56).Visible = False
                '売上単価区分
                With .Columns(57)
                    .Label = "売上単価区分"
                    .Width = 75
                End With
                ' When `gunyUSE_IRISU_CASE` is False, the case-related columns are hidden: 57
                ' here, 67 in the cost-price group, and 71 and 72 below. The column-header spans
                ' stay in place.
                If FK01.gunyUSE_IRISU_CASE = False Then
                    .Columns(57).Visible = False
                End If
                '主要得意先CD
                .ColumnHeader.Cells(0, 58).ColumnSpan = 2
                With .Columns(58)
                    .Label = "得意先"
                    .Width = 125
                End With
                .Columns(59).Width = 160
                '主要仕入先CD
                .ColumnHeader.Cells(0, 60).ColumnSpan = 2
                With .Columns(60)
                    .Label = "仕入先"
                    .Width = 125
                End With
                .Columns(61).Width = 160
                '単位重量
                With .Columns(62)
                    .Label = "単位重量"
                    .Width = 90
                End With
                .ColumnHeader.Cells(0, 63).VerticalAlignment = CellVerticalAlignment.Bottom
                '重量単位
                With .Columns(63)
                    .Label = "重量" & vbCrLf & "単位"
                    .Width = 60
                End With

                '標準入数
                With .Columns(64)
                    .Label = "標準入数"
                    .Width = 90
                End With
                .ColumnHeader.Cells(0, 65).VerticalAlignment = CellVerticalAlignment.Bottom
                'ｹｰｽ単位
                With .Columns(65)
                    .Label = "ｹｰｽ" & vbCrLf & "単位"
                    .Width = 60
                End With
                '標準数量単価(抜)　ケース販売 2012.10.15
                .ColumnHeader.Cells(0, 66).ColumnSpan = 3
                With .Columns(66)
                    .Label = "標準原価単価(抜)"
                    .Width = 100
                End With
                .Columns(67).Width = 100
                .Columns(68).Width = 100
                ' Only the middle column of the three-column span starting at 66 is hidden;
                ' columns 66 and 68 stay visible whatever the flag is.
                If FK01.gunyUSE_IRISU_CASE = False Then
                    .Columns(67).Visible = False
                End If
                '標準売上単価(抜、込)  ケース販売 2012.10.15
                .ColumnHeader.Cells(0, 69).ColumnSpan = 2
                With .Columns(69)
                    .Label = "標準売上単価(抜、込)"
                    .Width = 100
                End With
                .Columns(70).Width = 100
                '標準売上ケース単価(抜、込)
                .ColumnHeader.Cells(0, 71).ColumnSpan = 2
                With .Columns(71)
                    .Label = "標準売上ｹｰｽ単価(抜、込)"
                    .Width = 100
                End With
                .Columns(72).Width = 100
                If FK01.gunyUSE_IRISU_CASE = False Then
                    .Columns(71).Visible = False
                    .Columns(72).Visible = False
                End If

                '標準売上重量単価(抜、込)
                .ColumnHeader.Cells(0, 73).ColumnSpan = 2
                With .Columns(73)
                    .Label = "標準売上重量単価(抜、込)"
                    .Width = 100
                End With
                .Columns(74).Width = 100

                '売上単価１(抜、込)
                .ColumnHeader.Cells(0, 75).ColumnSpan = 2
                With .Columns(75)
                    .Label = "売上単価１(抜、込)"
                    .Width = 100
                End With
                .Columns(76).Width = 100
                '売上単価２(抜、込)
                .ColumnHeader.Cells(0, 77).ColumnSpan = 2
                With .Columns(77)
                    .Label = "売上単価２(抜、込)"
                    .Width = 100
                End With
                .Columns(78).Width = 100
                '売上単価３(抜、込)
                .ColumnHeader.Cells(0, 79).ColumnSpan = 2
                With .Columns(79)
                    .Label = "売上単価３(抜、込)"
                    .Width = 100
                End With
                .Columns(80).Width = 100
                '売上単価４(抜、込)
                .ColumnHeader.Cells(0, 81).ColumnSpan = 2
                With .Columns(81)
                    .Label = "売上単価４(抜、込)"
                    .Width = 100
                End With
                .Columns(82).Width = 100
                '売上重量単価１(抜、込)
                .ColumnHeader.Cells(0, 83).ColumnSpan = 2
                With .Columns(83)
                    .Label = "売上重量単価１(抜、込)"
                    .Width = 100
                End With
                .Columns(84).Width = 100
                '売上重量単価２(抜、込)
                .ColumnHeader.Cells(0, 85).ColumnSpan = 2
                With .Columns(85)
                    .Label = "売上重量単価２(抜、込)"
                    .Width = 100
                End With
                .Columns(86).Width = 100
                '売上重量単価３(抜、込)
                .ColumnHeader.Cells(0, 87).ColumnSpan = 2
                With .Columns(87)
                    .Label = "売上重量単価３(抜、込)"
                    .Width = 100
                End With
                .Columns(88).Width = 100
                '売上重量単価４(抜、込)
                .ColumnHeader.Cells(0, 89).ColumnSpan = 2
                With .Columns(89)
                    .Label = "売上重量単価４(抜、込)"
                    .Width = 100
                End With
                .Columns(90).Width = 100

                '標準仕入単価（抜、込）
                .ColumnHeader.Cells(0, 91).ColumnSpan = 2
                With .Columns(91)
                    .Label = "標準仕入単価(抜、込)"
                    .Width = 100
                End With
                .Columns(92).Width = 100

                '2013/02/25　在庫単価を追加　在庫評価で使用　その後　仮使用に変更。
                With .Columns(93)
                    .Label = "在庫単価(抜)"
                    .Width = 100
                End With
                '備考'## 2019.03.26復活 2019.04.15
                With .Columns(94)
                    .Label = "備考"
                    .Width = 300
                End With
                '備考2'## 2019.03.26復活 2019.04.15
                With .Columns(95)
                    .Label = "備考2"
                    .Width = 300
                End With
                '備考3'## 2019.03.26復活 2019.04.15
                With .Columns(96)
                    .Label = "備考3"
                    .Width = 300
                End With

                ' Column 97 is hidden, but its neighbours 96 and 98 keep their labels.
                .Columns(97).Visible = False
                '使用区分'## 2019.03.15復活
                With .Columns(98)
                    .Label = "使用区分"
                    .Width = 100
                End With

                '完成品／セット品
                With .Columns(99)
                    .Label = "完成品/ｾｯﾄ品"
                    .Width = 100
                End With


                '登録日時
                With .Columns(100)
                    .Label = "登録日時"
                    .Width = 140
                End With
                '更新日時
                With .Columns(101)
                    .Label = "更新日時"
                    .Width = 140
                End With
                '入力担当者
                With .Columns(102)
                    .Label = "入力担当者"
                    .Width = 95
                End With
                '更新回数
                With .Columns(103)
                    .Label = "更新回数"
                    .Width = 70
                End With

            End With

            '列固定位置
            m_chgCol = 0
            ' These indexes mirror the layout above: 2 is the unlabelled column that
            ' `SetSpdCellLock` toggles, 3 is the code, 4 the item name, 7 the short name, and 100
            ' the registration-datetime column that `SetSpdCellLock` tests. If any column is
            ' moved, these values and the literals in `SetSpdCellLock` must change together.
            m_delCol = 2
            m_cdCol = 3
            m_nmCol = 4
            m_rmCol = 7
            m_trkCol = 100

            ' Reached only after every style was registered and the layout ran without exception.
            SetSpdDefine = 0

        Catch ex As Exception
            ' Frame 0 of a new stack trace is this method, so the message names `SetSpdDefine` and
            ' its class after the exception text. The result stays -255.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            strWk = ex.Message + vbCrLf + vbCrLf +
                    sf.GetMethod().ReflectedType.ToString() + vbCrLf +
                    sf.GetMethod().Name
        Finally
            ' Runs on success, on style failure and on exception. The box appears only if `strWk`
            ' was filled.
            If strWk <> "" Then
                System.Windows.Forms.MessageBox.Show(strWk, "商品登録", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Function

    '********************************************************************************
    '*  総称処理（スプレッドセルロック設定）
    '*                                          
    '*  【説明】
    '*      商品マスター入力画面及びＦ４マスターメンテ用
    '********************************************************************************
    Private Function SetSpdCellLock(ByVal PI_FirstRow As Integer,
                                    ByVal PI_LastRow As Integer,
                                    ByRef PO_ErrMsg As String) As Integer

        ' `intLeftCol` and `intRightCol` are reused as the column bounds for each `SetCellState`
        ' call below.
        Dim intLeftCol As Integer
        Dim intRightCol As Integer

        ' Kept at -255 when an exception is caught or `SetSpdCellLock_ByVal` fails; callers should
        ' treat any non-zero value as failure and read `PO_ErrMsg`.
        SetSpdCellLock = -255

        Try
            ' Cleared first, so a caller never sees a message left over from an earlier call. It
            ' is filled here only by the Catch block, or by `SetSpdCellLock_ByVal` through the
            ' shared parameter.
            PO_ErrMsg = ""

            '*********************************************
            '権限チェック
            '*********************************************
            If MDL_M52_Main.m_kengenDel <> False Or spdMaster.ActiveSheet.Cells(PI_FirstRow, 100).Text = "" Then
                '##ADD ST 2012/7/3 SAP?
                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, 2, PI_LastRow, 2, SpdComm.genmCellState.Editable_Skip)
                ' Column 2 becomes editable when the delete flag is set or when column 100 of
                ' `PI_FirstRow` is empty. Both the helper's cell state and the Spread `Locked`
                ' property are set so they agree. Only `PI_FirstRow` is inspected, and its result
                ' is applied to every row up to `PI_LastRow`.
                spdMaster.ActiveSheet.Cells(PI_FirstRow, 2, PI_LastRow, 2).Locked = False
            Else
                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, 2, PI_LastRow, 2, SpdComm.genmCellState.UnEditable_Skip)
                ' Otherwise column 2 is locked and skipped. The Else branch of the next `If` may
                ' lock it again regardless.
                spdMaster.ActiveSheet.Cells(PI_FirstRow, 2, PI_LastRow, 2).Locked = True
            End If

            ' The row range is editable when the add flag is set and column 100 is empty, or when
            ' the edit flag is set and column 100 is filled. For example, with add True, edit
            ' False and a filled column 100, both terms are False. The Else branch then locks
            ' columns 2 to 103, overriding a column 2 that the delete check had just made
            ' editable.
            If (MDL_M52_Main.m_kengenAdd And spdMaster.ActiveSheet.Cells(PI_FirstRow, 100).Text = "") Or
                       (MDL_M52_Main.m_kengenEdt And spdMaster.ActiveSheet.Cells(PI_FirstRow, 100).Text <> "") Then

                ' All columns from 3 to the last are opened first, then specific columns are
                ' re-locked below. The calls must keep this order, because a later `SetCellState`
                ' overrides an earlier one for the same cells.
                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, 3, PI_LastRow, spdMaster.ActiveSheet.ColumnCount - 1, SpdComm.genmCellState.Editable_NoSkip)

                If Not (spdMaster.ActiveSheet.Cells(PI_FirstRow, 100).Text = "") Then
                    ' On a row whose column 100 is filled, the code column 3 becomes read-only, so
                    ' an existing record's code cannot be changed.
                    SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, 3, PI_LastRow, 3, SpdComm.genmCellState.UnEditable_Skip)
                End If

                ' Columns 14, 20, 22, 24, 26, 28, 30, 59 and 61 are the second halves of the
                ' spanned header pairs set up in `SetSpdDefine`, and each is made non-editable and
                ' skipped by focus movement.
                intLeftCol = 14

                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intLeftCol, SpdComm.genmCellState.UnEditable_Skip)

                intLeftCol = 20

                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intLeftCol, SpdComm.genmCellState.UnEditable_Skip)

                intLeftCol = 22

                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intLeftCol, SpdComm.genmCellState.UnEditable_Skip)

                intLeftCol = 24

                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intLeftCol, SpdComm.genmCellState.UnEditable_Skip)

                intLeftCol = 26

                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intLeftCol, SpdComm.genmCellState.UnEditable_Skip)

                intLeftCol = 28

                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intLeftCol, SpdComm.genmCellState.UnEditable_Skip)

                intLeftCol = 30

                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intLeftCol, SpdComm.genmCellState.UnEditable_Skip)

                intLeftCol = 59

                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intLeftCol, SpdComm.genmCellState.UnEditable_Skip)

                intLeftCol = 61
                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intLeftCol, SpdComm.genmCellState.UnEditable_Skip)

                ' Column 99 (labelled 完成品/ｾｯﾄ品) is locked on every row that reaches this branch,
                ' both new and filled ones.
                intLeftCol = 99

                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intLeftCol, SpdComm.genmCellState.UnEditable_Skip)

                '追加）更新回数を参照
                intLeftCol = 100
                intRightCol = 103

                ' Columns 100 to 103 (registration time, update time, entry person, update count)
                ' are locked as one range.
                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, intLeftCol, PI_LastRow, intRightCol, SpdComm.genmCellState.UnEditable_Skip)

                '追加）スプレッドのロック設定（ByVal）
                '       　(画面ロックとは？） No.516
                If SetSpdCellLock_ByVal(PI_FirstRow, PI_LastRow, PO_ErrMsg) <> 0 Then
                    ' `SetSpdCellLock_ByVal` runs last, so its settings can override the states
                    ' set above. If it returns non-zero, this method exits with -255 and with the
                    ' message it placed in `PO_ErrMsg`.
                    Exit Function
                End If


            Else
                'ロック
                SpdComm.SetCellState(spdMaster.ActiveSheet, PI_FirstRow, 2, PI_LastRow, spdMaster.ActiveSheet.ColumnCount - 1, SpdComm.genmCellState.UnEditable_Skip)

            End If

            ' This is reached only when SetSpdCellLock_ByVal succeeded or was not called. On its
            ' failure the method leaves above and keeps the -255 result.
            SetSpdCellLock = 0

        Catch ex As Exception
            ' The exception text plus this method's class and name go into `PO_ErrMsg`, not a
            ' message box, so the caller decides how to report it.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf +
                        sf.GetMethod().ReflectedType.ToString() + vbCrLf +
                        sf.GetMethod().Name
        End Try
    End Function

End Class

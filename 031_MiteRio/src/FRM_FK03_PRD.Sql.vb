' Builds the SQL statement for the form's production-slip list search from its filter controls and
' returns it through a ByRef string. One WHERE fragment is first assembled from the filled-in
' controls and placed under the main select over the header table. When the log option is checked,
' a second select over the log tables with a mirrored set of filters is built, and both are
' combined with UNION ALL under an outer select that applies the row limit and the sort. A flag
' set while the conditions are built decides whether the detail and detail-item joins are emitted
' in both selects. Failures are caught and reported through a return code and a message, not
' thrown.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports GrapeCity.Win.Editors
Imports GrapeCity.Win.Input
Imports GrapeCity.Win.Spread
Imports GrapeCity.Win.Spread.InputMan

Partial Public Class FRM_FK03_PRD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 0 with the finished statement in PO_Sql and an empty PO_ErrMsg. Returns -255 with
    ''' PO_Sql left empty and PO_ErrMsg filled when any step throws, for example when a slip-number
    ''' box holds text that CInt cannot convert. Every filter value is read from the form's controls
    ''' at call time, so the statement reflects the screen as it is when this runs.
    ''' </summary>
    Private Function MakeSqlRead(ByRef PO_Sql As String, ByRef PO_ErrMsg As String) As Integer

        Dim strSQLMain As New StringBuilder()
        ' Starts at the failure code and becomes 0 only after PO_Sql has been assigned, so every
        ' exception path returns -255.
        Dim iRet As Integer = -255
        Dim strSQL1 As String = ""
        Dim strSQL2 As String = ""
        Dim strSqlWhere As String = ""
        ' Set by each filter that names the detail alias (D62/DR62) or the detail item master
        ' M52_B. It decides whether those LEFT JOINs are written into the main select and the log
        ' select, because a condition naming an alias that is not joined could not be resolved.
        Dim JoinD62 As Boolean = False

        Try

            PO_Sql = ""
            PO_ErrMsg = ""

            ' One builder is reused in turn for the WHERE fragment, the main select, the log
            ' select and the final statement, so it is cleared before each use.
            strSQLMain.Length = 0

            '受注伝票一覧行条件
            If CStr(Trim(txtDenYmd_Fr.Text)) <> "" Then
                ' Each condition ends with AND, and the company clause is appended last without
                ' one, so any subset of filled-in filters yields a well-formed chain. Single
                ' quotes in the typed text are doubled before it goes inside the literal, so AB'C
                ' becomes 'AB''C'. The slip date is compared as quoted text.
                strSQLMain.AppendLine("" & _
                " D61.DEN_YMD >= '" & Replace(CStr(txtDenYmd_Fr.Text), "'", "''") & "' AND " _
                )
            End If
            ' Inclusive upper bound; with both date boxes filled the two conditions form a closed
            ' range.
            If CStr(Trim(txtDenYmd_To.Text)) <> "" Then
                strSQLMain.AppendLine("" & _
                " D61.DEN_YMD <= '" & Replace(CStr(txtDenYmd_To.Text), "'", "''") & "' AND " _
                )
            End If
            ' Unlike most filters this test does not Trim. The value is converted with CInt and
            ' emitted without quotes, so "12" yields D61.DEN_NO >= 12 AND, while non-numeric text
            ' makes CInt throw and the method return -255.
            If txtDenNo_Fr.Text <> "" Then
                strSQLMain.AppendLine("" & _
                " D61.DEN_NO >= " & CInt(txtDenNo_Fr.Text) & " AND " _
                )
            End If
            If txtJyuNo.Text <> "" Then
                ' Both sides are trimmed, the column through LTRIM/RTRIM and the input through
                ' Trim, so surrounding spaces do not stop an exact match.
                strSQLMain.AppendLine("" & _
                " LTRIM(RTRIM(D61.JYU_NO)) = '" & Replace(Trim(txtJyuNo.Text), "'", "''") & "' AND " _
                )
            End If
            If txtDenNo_To.Text <> "" Then
                ' Inclusive upper slip number, converted the same way as the lower bound.
                strSQLMain.AppendLine("" & _
                " D61.DEN_NO <= " & CInt(txtDenNo_To.Text) & " AND " _
                )
            End If
            If CStr(Trim(txtKanseihinCd.Text)) <> "" Then
                strSQLMain.AppendLine("" & _
                " D61.KANSEIHIN_CD = '" & Replace(Trim(txtKanseihinCd.Text), "'", "''") & "' AND " _
                )
            End If
            If CStr(Trim(txtLastChgYmd_Fr.Text)) <> "" Then
                ' The entered date is reformatted by Com06.ToYMDFormat into its slash form and
                ' given a midnight time, so rows whose CHG_YMD falls on or after the start of that
                ' day are kept.
                strSQLMain.AppendLine("" & _
                " D61.CHG_YMD >= '" & Replace(Com06.ToYMDFormat(CStr(txtLastChgYmd_Fr.Text), Com06.FORMAT_DATE_TYPE.SLASH_YMD), "'", "''") & " 00:00:00' AND " _
                )
            End If
            '事業所コード
            If (cboJigyou.SelectedIndex > 0) Then
                ' Index 0 is treated as no filter, so only a later entry restricts the result. The
                ' code comes from the selected item's Tag, not its display text.
                strSQLMain.AppendLine("" & _
                " D61.JIGYOU_CD = '" & Trim(CStr(cboJigyou.SelectedItem.Tag)) & "' AND " _
                )
            End If
            '部課コード
            If CStr(Trim(txtBukaCd.Text)) <> "" Then
                strSQLMain.AppendLine("" & _
                " D61.BUKA_CD = '" & Replace(Trim(txtBukaCd.Text), "'", "''") & "' AND " _
                )
            End If
            '担当者コード
            If CStr(Trim(txtTanCd.Text)) <> "" Then
                strSQLMain.AppendLine("" & _
                " D61.TAN_CD = '" & Replace(Trim(txtTanCd.Text), "'", "''") & "' AND " _
                )
            End If
            '摘要(LIKE検索)
            If CStr(Trim(txtBikou_Like.Text)) <> "" Then
                ' Matches when the header remark or any detail line's remark contains the text.
                ' LOWER on both sides makes the match case-insensitive. The text passes through
                ' Com06.Com06_ForSql before being wrapped in % wildcards, and because the detail
                ' table is named, JoinD62 is set.
                strSQLMain.AppendLine("" & _
                " (LOWER(D61.BIKOU) LIKE LOWER('%" & Com06.Com06_ForSql(Trim(txtBikou_Like.Text), False) & "%') " & _
                " OR LOWER(D62.BIKOU) LIKE LOWER('%" & Com06.Com06_ForSql(Trim(txtBikou_Like.Text), False) & "%')) AND " _
                )
                JoinD62 = True
            End If
            'メモ(LIKE検索)
            If CStr(Trim(txtMemo_Like.Text)) <> "" Then
                ' The memo search uses only header columns, so it leaves JoinD62 unchanged.
                strSQLMain.AppendLine("" & _
                " (LOWER(D61.MEMO) LIKE LOWER('%" & Com06.Com06_ForSql(Trim(txtMemo_Like.Text), False) & "%')) AND " _
                )
            End If
            '品コード
            If CStr(Trim(txtHinCd.Text)) <> "" Then
                ' Item codes are stored on detail lines, so a slip matches when at least one of
                ' its lines carries the code.
                strSQLMain.AppendLine("" & _
                " D62.HIN_CD = '" & Replace(Trim(txtHinCd.Text), "'", "''") & "' AND " _
                )
                JoinD62 = True
            End If
            '品名・規格(LIKE検索)
            If CStr(Trim(txtHinNm_Like.Text)) <> "" Then
                ' Matches on either the item name or the specification column of any detail line.
                strSQLMain.AppendLine("" & _
                " (LOWER(D62.HIN_NM1) LIKE LOWER('%" & Com06.Com06_ForSql(Trim(txtHinNm_Like.Text), False) & "%') " & _
                " OR LOWER(D62.KIKAKU) LIKE LOWER('%" & Com06.Com06_ForSql(Trim(txtHinNm_Like.Text), False) & "%')) AND " _
                )
                JoinD62 = True
            End If
            '品分類コード（集計用）
            If CStr(Trim(txtHinBnrCd1.Text)) <> "" Then
                ' The classification code is checked on the finished product's master (M52_H,
                ' always joined) and on the master of each detail item (M52_B, joined only with
                ' the detail table), so a slip matches if either carries the code.
                strSQLMain.AppendLine("" & _
                " ((M52_H.HIN_BNR_CD1 = '" & Replace(Trim(txtHinBnrCd1.Text), "'", "''") & "') " & _
                " OR (M52_B.HIN_BNR_CD1 = '" & Replace(Trim(txtHinBnrCd1.Text), "'", "''") & "')) AND " _
                )
                JoinD62 = True
            End If
            'ロット番号
            If CStr(Trim(txtLotNo.Text)) <> "" Then
                ' A slip matches when the lot number is on the header or on any of its detail
                ' lines.
                strSQLMain.AppendLine("" & _
                " ((D61.LOT_NO = '" & Replace(Trim(txtLotNo.Text), "'", "''") & "') " & _
                " OR (D62.LOT_NO = '" & Replace(Trim(txtLotNo.Text), "'", "''") & "')) AND " _
                )
                JoinD62 = True
            End If
            'ロット連番
            If CStr(Trim(txtLotRenban.Text)) <> "" Then
                ' CLng followed by CStr normalises the number, so " 007 " is written as 7.
                ' Non-numeric input throws and the method returns -255.
                strSQLMain.AppendLine("" & _
                " ((D61.LOT_RENBAN = " & CStr(CLng(Trim(txtLotRenban.Text))) & ") " & _
                " OR (D62.LOT_RENBAN = " & CStr(CLng(Trim(txtLotRenban.Text))) & ")) AND " _
                )
                JoinD62 = True
            End If
            'チェックマーク
            Select Case True
                ' Select Case True runs the first branch whose button is checked. When neither the
                ' On nor the Off button is checked, no condition is added and the detail join is
                ' not forced by this filter.
                Case radCheckMk_On.Checked
                    strSQLMain.AppendLine("" & _
                    " D62.CHECK_MK = 1 AND " _
                    )
                    JoinD62 = True
                Case radCheckMk_Off.Checked
                    strSQLMain.AppendLine("" & _
                    " D62.CHECK_MK = 0 AND " _
                    )
                    JoinD62 = True
            End Select
            '入力者
            If CStr(Trim(txtInpmanCd.Text)) <> "" Then
                strSQLMain.AppendLine("" & _
                " D61.INPMAN = '" & Replace(Trim(txtInpmanCd.Text), "'", "''") & "' AND " _
                )
            End If
            '伝票金額
            If CStr(Trim(txtDenpyoKin_Fr.Text)) <> "" Then
                ' The amount bounds are written inside quotes, unlike the slip-number bounds,
                ' which are bare numbers.
                strSQLMain.AppendLine("" & _
                " D61.KIN >='" & Replace(CStr(txtDenpyoKin_Fr.Text), "'", "''") & "'  AND " _
                )
            End If
            If CStr(Trim(txtDenpyoKin_To.Text)) <> "" Then
                strSQLMain.AppendLine("" & _
                " D61.KIN <='" & Replace(CStr(txtDenpyoKin_To.Text), "'", "''") & "'  AND " _
                )
            End If
            ' Always appended, so WHERE is never empty and rows are limited to the company in
            ' gstrKaiCd. It is the only clause without a trailing AND.
            strSQLMain.AppendLine(" D61.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' The fragment is captured here because it has to follow the FROM and JOIN lines of
            ' the main select, which are built next in the cleared builder.
            strSqlWhere = strSQLMain.ToString()
            strSQLMain.Length = 0

            '/**** メイン読込用SQL文 - 通常/削除データ ****/
            If gunyDEN_SEARCH_TOP = 0 OrElse radLogData_Include.Checked Then
                ' TOP is left off the inner select when log data is included, because the outer
                ' select applies the limit once after the UNION ALL. Otherwise a
                ' gunyDEN_SEARCH_TOP of 500 gives SELECT DISTINCT TOP 500 here, and 0 means no
                ' limit. DISTINCT collapses the repeated header rows the detail join produces when
                ' several lines of one slip match.
                strSQLMain.AppendLine("SELECT DISTINCT ")
            Else
                strSQLMain.AppendLine("SELECT DISTINCT TOP " & gunyDEN_SEARCH_TOP & " ")
            End If
            '会社コード
            strSQLMain.AppendLine(" D61.KAISYA_CD, ")
            '連番
            strSQLMain.AppendLine(" D61.DATA_NO, ")
            '決済年月
            strSQLMain.AppendLine(" D61.SETL_YMD, ")
            '売上締年月日
            strSQLMain.AppendLine(" D61.MON_SIMYMD, ")
            '伝票日付
            strSQLMain.AppendLine(" D61.DEN_YMD, ")
            ' Builds a display date from the first eight characters of DEN_YMD, so a yyyyMMdd
            ' value becomes yyyy/MM/dd.
            strSQLMain.AppendLine(" (SUBSTRING(D61.DEN_YMD, 1, 4) + '/' + ")
            strSQLMain.AppendLine("  SUBSTRING(D61.DEN_YMD, 5, 2) + '/' + ")
            strSQLMain.AppendLine("  SUBSTRING(D61.DEN_YMD, 7, 2)) AS DEN_YMD_Dsp, ")
            '伝票№
            strSQLMain.AppendLine(" D61.DEN_NO, ")
            '受注伝票連番／注文№／受注連番
            strSQLMain.AppendLine(" D61.JDATA_NO, ")
            strSQLMain.AppendLine(" D61.JYU_NO, ")
            strSQLMain.AppendLine(" D61.JMEI_SEQ, ")
            '担当者コード
            strSQLMain.AppendLine(" D61.TAN_CD, ")
            '部課コード
            strSQLMain.AppendLine(" D61.BUKA_CD, ")
            '事業所コード
            strSQLMain.AppendLine(" D61.JIGYOU_CD, ")
            '完成品コード
            strSQLMain.AppendLine(" D61.KANSEIHIN_CD, ")
            'ロット連番／商品ロット番号
            strSQLMain.AppendLine(" D61.LOT_RENBAN, ")
            strSQLMain.AppendLine(" D61.LOT_NO, ")
            '倉庫コード
            strSQLMain.AppendLine(" D61.SOUKO_CD, ")
            '数量／重量
            strSQLMain.AppendLine(" D61.SUR, ")
            strSQLMain.AppendLine(" D61.JUR, ")
            '単価／金額
            strSQLMain.AppendLine(" D61.TANKA, ")
            strSQLMain.AppendLine(" D61.KIN, ")
            '摘要
            strSQLMain.AppendLine(" D61.BIKOU, ")
            '生産状況／名称（表示用）／納品予定日
            strSQLMain.AppendLine(" D61.PRD_STATE, ")
            ' Turns state 0, 1 or 2 into a fixed display label. Any other value, including NULL,
            ' yields an empty string.
            strSQLMain.AppendLine(" (CASE D61.PRD_STATE ")
            strSQLMain.AppendLine("   WHEN " & 0 & " THEN '未着手' ")
            strSQLMain.AppendLine("   WHEN " & 1 & " THEN '生産中' ")
            strSQLMain.AppendLine("   WHEN " & 2 & " THEN '完了' ")
            strSQLMain.AppendLine("   ELSE '' ")
            strSQLMain.AppendLine("  END) AS PRD_STATE_NM, ") '伝票状態名称
            strSQLMain.AppendLine(" D61.YOTEI_YMD, ")
            '子画面起動用項目
            strSQLMain.AppendLine(" D61.START_YMD, ")
            strSQLMain.AppendLine(" D61.END_YMD, ")
            'その他子画面で使用する変数
            strSQLMain.AppendLine(" D61.MEMO, ")
            '承認No.
            strSQLMain.AppendLine(" D61.CHECK_FL, ")
            '転送フラグ／行数
            strSQLMain.AppendLine(" D61.DENH_FL, ")
            strSQLMain.AppendLine(" D61.LINE_CNT, ")
            '（登録年月日／最終処理年月日／入力者／CNTER）
            strSQLMain.AppendLine(" D61.TRK_YMD, ")
            strSQLMain.AppendLine(" D61.MNT_YMD, ")
            strSQLMain.AppendLine(" D61.CHG_YMD, ")
            strSQLMain.AppendLine(" D61.INPMAN, ")
            strSQLMain.AppendLine(" D61.CNTER, ")
            'ログ区分／名称（表示用）
            strSQLMain.AppendLine(" 0 AS LOG_FL, ")
            ' The main select emits a constant LOG_FL of 0 with one marker, and the log select
            ' emits the stored LOG_FL with a different marker, so rows from the two sources can be
            ' told apart. This column list must keep the same count and order as the log select,
            ' because UNION ALL pairs columns by position.
            strSQLMain.AppendLine(" '□' AS LOG_FL_Dsp, ") 'ログ区分名称
            '受注行番号
            strSQLMain.AppendLine(" ISNULL(D07.LINE_NO, 0) AS JLINE_NO, ")
            '商品情報関連 - M52_HIN
            strSQLMain.AppendLine(" ISNULL(M52_H.HIN_NM, '') AS KANSEIHIN_NM1, ")
            ' ISNULL keeps these columns non-null when the finished product has no master row. The
            ' two flag columns fall back to emOnOff.Off.
            strSQLMain.AppendLine(" ISNULL(M52_H.HIN_NM2, '') AS KANSEIHIN_KIKAKU, ")
            strSQLMain.AppendLine(" ISNULL(M52_H.LOT_FL, " & emOnOff.Off & ") AS KANSEIHIN_LOT_FL, ")
            strSQLMain.AppendLine(" ISNULL(M52_H.KNG_HSU_FL, " & emOnOff.Off & ") AS KANSEIHIN_KNG_HSU_FL, ")
            '担当者
            strSQLMain.AppendLine(" ISNULL(M29.TAN_RM, '') AS TAN_RM, ")
            '売上事業所名略称
            strSQLMain.AppendLine(" ISNULL(M20.JIGYOU_RM, '') AS JIGYOU_RM, ")
            '倉庫名略称
            strSQLMain.AppendLine(" ISNULL(M50_H.SOUKO_RM, '') AS SOUKO_RM, ")
            '入力者
            strSQLMain.AppendLine(" ISNULL(M29_2.TAN_RM, '') AS INPMAN_RM ")


            'FROM句
            strSQLMain.AppendLine("FROM ")
            ' The header table drives the result, and every other table is attached by LEFT JOIN,
            ' so a header is never dropped for lack of a matching row elsewhere.
            strSQLMain.AppendLine(" D61_PRD_HD AS D61 ")

            If JoinD62 = True Then
                ' A header can match many detail rows, which is why the select uses DISTINCT.
                ' M52_B resolves each detail line's item so the classification filter can test it.
                strSQLMain.AppendLine(" LEFT JOIN D62_PRD_BD AS D62 ON ")
                strSQLMain.AppendLine("   D62.DATA_NO = D61.DATA_NO AND ")
                strSQLMain.AppendLine("   D62.KAISYA_CD = '" & gstrKaiCd & "' ")
                strSQLMain.AppendLine(" LEFT JOIN M52_HIN AS M52_B ON ")
                strSQLMain.AppendLine("   M52_B.HIN_CD = D62.HIN_CD AND ")
                strSQLMain.AppendLine("   M52_B.KAISYA_CD = '" & gstrKaiCd & "' ")
            End If
            ' The order-detail row is found through the header's JDATA_NO and JMEI_SEQ. When none
            ' exists, JLINE_NO comes out as 0.
            strSQLMain.AppendLine(" LEFT JOIN D07_JYU_BD AS D07 ON ")
            strSQLMain.AppendLine("   D07.JDATA_NO = D61.JDATA_NO AND ")
            strSQLMain.AppendLine("   D07.JMEI_SEQ = D61.JMEI_SEQ AND ")
            strSQLMain.AppendLine("   D07.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSQLMain.AppendLine(" LEFT JOIN M52_HIN AS M52_H ON ")
            strSQLMain.AppendLine("   M52_H.HIN_CD = D61.KANSEIHIN_CD AND ")
            strSQLMain.AppendLine("   M52_H.KAISYA_CD = '" & gstrKaiCd & "' ")

            '担当者マスタ
            strSQLMain.AppendLine(" LEFT JOIN M29_TANTO AS M29 ON ")
            strSQLMain.AppendLine("   M29.TAN_CD = D61.TAN_CD AND ")
            strSQLMain.AppendLine("   M29.KAISYA_CD = '" & gstrKaiCd & "' ")

            '事業所マスタ情報
            strSQLMain.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS M20 ON ")
            strSQLMain.AppendLine("   M20.JIGYOU_CD = D61.JIGYOU_CD AND ")
            strSQLMain.AppendLine("   M20.KAISYA_CD = '" & gstrKaiCd & "' ")

            '倉庫マスタ情報
            strSQLMain.AppendLine(" LEFT JOIN M50_SOUKO AS M50_H ON ")
            strSQLMain.AppendLine("   M50_H.SOUKO_CD = D61.SOUKO_CD AND ")
            strSQLMain.AppendLine("   M50_H.KAISYA_CD = '" & gstrKaiCd & "' ")

            '担当者マスタ
            strSQLMain.AppendLine(" LEFT JOIN M29_TANTO AS M29_2 ON ")
            ' The staff master is joined a second time under its own alias, this time on INPMAN,
            ' so the input person's name is resolved independently of the person in charge.
            strSQLMain.AppendLine("   M29_2.TAN_CD = D61.INPMAN AND ")
            strSQLMain.AppendLine("   M29_2.KAISYA_CD = '" & gstrKaiCd & "' ")

            'WHERE句（基本）
            strSQLMain.AppendLine("WHERE ")
            ' The shared fragment completes strSQL1, which is used either on its own or as the
            ' first operand of the UNION ALL.
            strSQLMain.AppendLine(strSqlWhere)

            strSQL1 = strSQLMain.ToString()

            'ログデータ
            If radLogData_Include.Checked = True Then
                ' The log select is built from scratch in the cleared builder, so strSQL1 is
                ' unaffected.
                strSQLMain.Length = 0
                ' 完成品日付チェック時に重複データ抽出を防ぐためTOP㎜を使わない
                strSQLMain.AppendLine("SELECT DISTINCT ")
                '会社コード
                strSQLMain.AppendLine(" DR61.KAISYA_CD, ")
                '連番
                strSQLMain.AppendLine(" DR61.DATA_NO, ")
                '決済年月
                strSQLMain.AppendLine(" DR61.SETL_YMD, ")
                '売上締年月日
                strSQLMain.AppendLine(" DR61.MON_SIMYMD, ")
                '伝票日付
                strSQLMain.AppendLine(" DR61.DEN_YMD, ")
                ' Same display-date derivation as the main select, so DEN_YMD_Dsp is identical in
                ' form for both sources.
                strSQLMain.AppendLine(" (SUBSTRING(DR61.DEN_YMD, 1, 4) + '/' + ")
                strSQLMain.AppendLine("  SUBSTRING(DR61.DEN_YMD, 5, 2) + '/' + ")
                strSQLMain.AppendLine("  SUBSTRING(DR61.DEN_YMD, 7, 2)) AS DEN_YMD_Dsp, ")
                '伝票№
                strSQLMain.AppendLine(" DR61.DEN_NO, ")
                '受注伝票連番／注文№／受注連番
                strSQLMain.AppendLine(" DR61.JDATA_NO, ")
                strSQLMain.AppendLine(" DR61.JYU_NO, ")
                strSQLMain.AppendLine(" DR61.JMEI_SEQ, ")
                '担当者コード
                strSQLMain.AppendLine(" DR61.TAN_CD, ")
                '部課コード
                strSQLMain.AppendLine(" DR61.BUKA_CD, ")
                '事業所コード
                strSQLMain.AppendLine(" DR61.JIGYOU_CD, ")
                '完成品コード
                strSQLMain.AppendLine(" DR61.KANSEIHIN_CD, ")
                'ロット連番／商品ロット番号
                strSQLMain.AppendLine(" DR61.LOT_RENBAN, ")
                strSQLMain.AppendLine(" DR61.LOT_NO, ")
                '倉庫コード
                strSQLMain.AppendLine(" DR61.SOUKO_CD, ")
                '数量／重量
                strSQLMain.AppendLine(" DR61.SUR, ")
                strSQLMain.AppendLine(" DR61.JUR, ")
                '単価／金額
                strSQLMain.AppendLine(" DR61.TANKA, ")
                strSQLMain.AppendLine(" DR61.KIN, ")
                '摘要
                strSQLMain.AppendLine(" DR61.BIKOU, ")
                '生産状況／名称（表示用）／納品予定日
                strSQLMain.AppendLine(" DR61.PRD_STATE, ")
                strSQLMain.AppendLine(" (CASE DR61.PRD_STATE ")
                strSQLMain.AppendLine("   WHEN " & 0 & " THEN '未着手' ")
                strSQLMain.AppendLine("   WHEN " & 1 & " THEN '生産中' ")
                strSQLMain.AppendLine("   WHEN " & 2 & " THEN '完了' ")
                strSQLMain.AppendLine("   ELSE '' ")
                strSQLMain.AppendLine("  END) AS PRD_STATE_NM, ") '伝票状態名称
                strSQLMain.AppendLine(" DR61.YOTEI_YMD, ")
                '子画面起動用項目
                strSQLMain.AppendLine(" DR61.START_YMD, ")
                strSQLMain.AppendLine(" DR61.END_YMD, ")
                'その他子画面で使用する変数
                strSQLMain.AppendLine(" DR61.MEMO, ")
                '承認No.
                strSQLMain.AppendLine(" DR61.CHECK_FL, ")
                '転送フラグ／行数
                strSQLMain.AppendLine(" DR61.DENH_FL, ")
                strSQLMain.AppendLine(" DR61.LINE_CNT, ")
                '（登録年月日／最終処理年月日／入力者／CNTER）
                strSQLMain.AppendLine(" DR61.TRK_YMD, ")
                strSQLMain.AppendLine(" DR61.MNT_YMD, ")
                strSQLMain.AppendLine(" DR61.CHG_YMD, ")
                strSQLMain.AppendLine(" DR61.INPMAN, ")
                strSQLMain.AppendLine(" DR61.CNTER, ")
                'ログ区分／名称（表示用）
                strSQLMain.AppendLine(" DR61.LOG_FL, ")
                ' The stored LOG_FL is selected in place of the constant used by the main select,
                ' and the marker column differs so the list can show which rows come from the log.
                strSQLMain.AppendLine(" '■' AS LOG_FL_Dsp, ") 'ログ区分名称
                '受注行番号
                strSQLMain.AppendLine(" ISNULL(D07.LINE_NO, 0) AS JLINE_NO, ")
                '商品情報関連 - M52_HIN
                strSQLMain.AppendLine(" ISNULL(M52_H.HIN_NM, '') AS KANSEIHIN_NM1, ")
                strSQLMain.AppendLine(" ISNULL(M52_H.HIN_NM2, '') AS KANSEIHIN_KIKAKU, ")
                ' Same ISNULL fallbacks as the main select, keeping the column types aligned for
                ' the UNION ALL.
                strSQLMain.AppendLine(" ISNULL(M52_H.LOT_FL, " & emOnOff.Off & ") AS KANSEIHIN_LOT_FL, ")
                strSQLMain.AppendLine(" ISNULL(M52_H.KNG_HSU_FL, " & emOnOff.Off & ") AS KANSEIHIN_KNG_HSU_FL, ")
                '担当者
                strSQLMain.AppendLine(" ISNULL(M29.TAN_RM, '') AS TAN_RM, ")
                '売上事業所名略称
                strSQLMain.AppendLine(" ISNULL(M20.JIGYOU_RM, '') AS JIGYOU_RM, ")
                '倉庫名略称
                strSQLMain.AppendLine(" ISNULL(M50_H.SOUKO_RM, '') AS SOUKO_RM, ")
                '入力者
                strSQLMain.AppendLine(" ISNULL(M29_2.TAN_RM, '') AS INPMAN_RM ")

                'FROM句
                strSQLMain.AppendLine("FROM ")
                ' Log header rows come from a separate table but are selected under the same
                ' output column names.
                strSQLMain.AppendLine(" DR61_PRD_HD_LOG AS DR61 ")

                ' Log detail rows are tied to their header by both DATA_NO and MNT_YMD, so each
                ' logged header version meets only the detail rows with the same maintenance
                ' timestamp. JoinD62 comes from the main filter pass, which sets it for exactly
                ' the filters that name DR62 or M52_B below.
                If JoinD62 = True Then
                    strSQLMain.AppendLine(" LEFT JOIN DR62_PRD_BD_LOG AS DR62 ON ")
                    strSQLMain.AppendLine("   DR62.DATA_NO = DR61.DATA_NO AND ")
                    strSQLMain.AppendLine("   DR62.MNT_YMD = DR61.MNT_YMD AND ")
                    strSQLMain.AppendLine("   DR62.KAISYA_CD = '" & gstrKaiCd & "' ")
                    strSQLMain.AppendLine(" LEFT JOIN M52_HIN AS M52_B ON ")
                    strSQLMain.AppendLine("   M52_B.HIN_CD = DR62.HIN_CD AND ")
                    strSQLMain.AppendLine("   M52_B.KAISYA_CD = '" & gstrKaiCd & "' ")
                End If

                strSQLMain.AppendLine(" LEFT JOIN D07_JYU_BD AS D07 ON ")
                strSQLMain.AppendLine("   D07.JDATA_NO = DR61.JDATA_NO AND ")
                strSQLMain.AppendLine("   D07.JMEI_SEQ = DR61.JMEI_SEQ AND ")
                strSQLMain.AppendLine("   D07.KAISYA_CD = '" & gstrKaiCd & "' ")
                strSQLMain.AppendLine(" LEFT JOIN M52_HIN AS M52_H ON ")
                strSQLMain.AppendLine("   M52_H.HIN_CD = DR61.KANSEIHIN_CD AND ")
                strSQLMain.AppendLine("   M52_H.KAISYA_CD = '" & gstrKaiCd & "' ")

                '担当者マスタ
                strSQLMain.AppendLine(" LEFT JOIN M29_TANTO AS M29 ON ")
                strSQLMain.AppendLine("   M29.TAN_CD = DR61.TAN_CD AND ")
                strSQLMain.AppendLine("   M29.KAISYA_CD = '" & gstrKaiCd & "' ")

                '事業所マスタ情報
                strSQLMain.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS M20 ON ")
                strSQLMain.AppendLine("   M20.JIGYOU_CD = DR61.JIGYOU_CD AND ")
                strSQLMain.AppendLine("   M20.KAISYA_CD = '" & gstrKaiCd & "' ")

                '倉庫マスタ情報
                strSQLMain.AppendLine(" LEFT JOIN M50_SOUKO AS M50_H ON ")
                strSQLMain.AppendLine("   M50_H.SOUKO_CD = DR61.SOUKO_CD AND ")
                strSQLMain.AppendLine("   M50_H.KAISYA_CD = '" & gstrKaiCd & "' ")

                '担当者マスタ
                strSQLMain.AppendLine(" LEFT JOIN M29_TANTO AS M29_2 ON ")
                strSQLMain.AppendLine("   M29_2.TAN_CD = DR61.INPMAN AND ")
                strSQLMain.AppendLine("   M29_2.KAISYA_CD = '" & gstrKaiCd & "' ")

                'ログの場合 - 削除区分／操作
                strSQLMain.AppendLine("WHERE ")
                ' Only log rows with LOG_FL = 4 are included. The conditions that follow repeat
                ' the main filters against the DR61/DR62 aliases, so a change to one list must be
                ' mirrored in the other to keep both halves of the union filtered alike.
                strSQLMain.AppendLine(" DR61.LOG_FL = " & 4 & " AND ")

                '受注伝票一覧行条件
                If CStr(Trim(txtDenYmd_Fr.Text)) <> "" Then
                    ' Same trailing-AND pattern as the main WHERE; the company clause below closes
                    ' the chain.
                    strSQLMain.AppendLine("" & _
                    " DR61.DEN_YMD >= '" & Replace(CStr(txtDenYmd_Fr.Text), "'", "''") & "' AND " _
                    )
                End If
                If CStr(Trim(txtDenYmd_To.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR61.DEN_YMD <= '" & Replace(CStr(txtDenYmd_To.Text), "'", "''") & "' AND " _
                    )
                End If
                ' Same CInt conversion as the main filter, so bad input fails here too if it has
                ' not already.
                If txtDenNo_Fr.Text <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR61.DEN_NO >= " & CInt(txtDenNo_Fr.Text) & " AND " _
                    )
                End If
                If txtDenNo_To.Text <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR61.DEN_NO <= " & CInt(txtDenNo_To.Text) & " AND " _
                    )
                End If
                If txtJyuNo.Text <> "" Then
                    strSQLMain.AppendLine("" & _
                    " LTRIM(RTRIM(DR61.JYU_NO)) = '" & Replace(Trim(txtJyuNo.Text), "'", "''") & "' AND " _
                    )
                End If
                If CStr(Trim(txtKanseihinCd.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR61.KANSEIHIN_CD = '" & Replace(Trim(txtKanseihinCd.Text), "'", "''") & "' AND " _
                    )
                End If
                If CStr(Trim(txtLastChgYmd_Fr.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR61.CHG_YMD >= '" & Replace(Com06.ToYMDFormat(CStr(txtLastChgYmd_Fr.Text), Com06.FORMAT_DATE_TYPE.SLASH_YMD), "'", "''") & " 00:00:00' AND " _
                    )
                End If
                '事業所コード
                If (cboJigyou.SelectedIndex > 0) Then
                    strSQLMain.AppendLine("" & _
                    " DR61.JIGYOU_CD = '" & Trim(CStr(cboJigyou.SelectedItem.Tag)) & "' AND " _
                    )
                End If
                '部課コード
                If CStr(Trim(txtBukaCd.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR61.BUKA_CD = '" & Replace(Trim(txtBukaCd.Text), "'", "''") & "' AND " _
                    )
                End If
                '担当者コード
                If CStr(Trim(txtTanCd.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR61.TAN_CD = '" & Replace(Trim(txtTanCd.Text), "'", "''") & "' AND " _
                    )
                End If
                '摘要(LIKE検索)
                If CStr(Trim(txtBikou_Like.Text)) <> "" Then
                    ' References DR62, whose join was emitted above because the main pass set
                    ' JoinD62 for this same filter.
                    strSQLMain.AppendLine("" & _
                    " (LOWER(DR61.BIKOU) LIKE LOWER('%" & Com06.Com06_ForSql(Trim(txtBikou_Like.Text), False) & "%') " & _
                    " OR LOWER(DR62.BIKOU) LIKE LOWER('%" & Com06.Com06_ForSql(Trim(txtBikou_Like.Text), False) & "%')) AND " _
                    )
                End If
                'メモ(LIKE検索)
                If CStr(Trim(txtMemo_Like.Text)) <> "" Then
                    ' Header-only search, so it needs no detail join.
                    strSQLMain.AppendLine("" & _
                    " (LOWER(DR61.MEMO) LIKE LOWER('%" & Com06.Com06_ForSql(Trim(txtMemo_Like.Text), False) & "%')) AND " _
                    )
                End If
                '品コード
                If CStr(Trim(txtHinCd.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR62.HIN_CD = '" & Replace(Trim(txtHinCd.Text), "'", "''") & "' AND " _
                    )
                End If
                '品名・規格(LIKE検索)
                If CStr(Trim(txtHinNm_Like.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " (LOWER(DR62.HIN_NM1) LIKE LOWER('%" & Com06.Com06_ForSql(Trim(txtHinNm_Like.Text), False) & "%') " & _
                    " OR LOWER(DR62.KIKAKU) LIKE LOWER('%" & Com06.Com06_ForSql(Trim(txtHinNm_Like.Text), False) & "%')) AND " _
                    )
                End If
                '品分類コード（集計用）
                If CStr(Trim(txtHinBnrCd1.Text)) <> "" Then
                    ' Uses the same M52_H/M52_B pair as the main select, here joined to the log
                    ' header and log detail rows.
                    strSQLMain.AppendLine("" & _
                    " ((M52_H.HIN_BNR_CD1 = '" & Replace(Trim(txtHinBnrCd1.Text), "'", "''") & "') " & _
                    " OR (M52_B.HIN_BNR_CD1 = '" & Replace(Trim(txtHinBnrCd1.Text), "'", "''") & "')) AND " _
                    )
                End If
                'ロット番号
                If CStr(Trim(txtLotNo.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " ((DR61.LOT_NO = '" & Replace(Trim(txtLotNo.Text), "'", "''") & "') " & _
                    " OR (DR62.LOT_NO = '" & Replace(Trim(txtLotNo.Text), "'", "''") & "')) AND " _
                    )
                End If
                'ロット連番
                If CStr(Trim(txtLotRenban.Text)) <> "" Then
                    ' Same CLng normalisation as the main lot-sequence filter.
                    strSQLMain.AppendLine("" & _
                    " ((DR61.LOT_RENBAN = " & CStr(CLng(Trim(txtLotRenban.Text))) & ") " & _
                    " OR (DR62.LOT_RENBAN = " & CStr(CLng(Trim(txtLotRenban.Text))) & ")) AND " _
                    )
                End If

                'チェックマーク
                Select Case True
                    ' Same first-checked rule as the main check-mark filter, applied to the log
                    ' detail rows.
                    Case radCheckMk_On.Checked
                        strSQLMain.AppendLine("" & _
                        " DR62.CHECK_MK = 1 AND " _
                        )
                    Case radCheckMk_Off.Checked
                        strSQLMain.AppendLine("" & _
                        " DR62.CHECK_MK = 0 AND " _
                        )
                End Select
                '入力者
                If CStr(Trim(txtInpmanCd.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR61.INPMAN = '" & Replace(Trim(txtInpmanCd.Text), "'", "''") & "' AND " _
                    )
                End If
                '伝票金額
                If CStr(Trim(txtDenpyoKin_Fr.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR61.KIN >='" & Replace(CStr(txtDenpyoKin_Fr.Text), "'", "''") & "'  AND " _
                    )
                End If
                If CStr(Trim(txtDenpyoKin_To.Text)) <> "" Then
                    strSQLMain.AppendLine("" & _
                    " DR61.KIN <='" & Replace(CStr(txtDenpyoKin_To.Text), "'", "''") & "'  AND " _
                    )
                End If
                ' Company restriction and chain terminator, as in the main WHERE fragment.
                strSQLMain.AppendLine(" DR61.KAISYA_CD = '" & gstrKaiCd & "' ")
                strSQL2 = strSQLMain.ToString()
            Else
                ' No log select is needed when log data is excluded; the final statement then uses
                ' strSQL1 alone.
                strSQL2 = ""
            End If

            'TOP句と行条件の付加
            If radLogData_Include.Checked = True Then
                strSQLMain.Length = 0
                ' The limit applies to the combined set after sorting. With a limit of 100, 60
                ' main rows and 70 log rows, only the first 100 by the ORDER BY below are
                ' returned.
                If gunyDEN_SEARCH_TOP = 0 Then
                    strSQLMain.AppendLine("SELECT DISTINCT ")
                Else
                    strSQLMain.AppendLine("SELECT DISTINCT TOP " & (gunyDEN_SEARCH_TOP) & " ")
                End If
                ' The derived table's column names come from the main select, because UNION takes
                ' them from its first operand.
                strSQLMain.AppendLine(" D61A.* ")
                '抽出データの利用
                strSQLMain.AppendLine("FROM ")
                ' Each select is parenthesised and the union is given the alias D61A, which the
                ' outer ORDER BY refers to.
                strSQLMain.AppendLine(" (")
                strSQLMain.AppendLine("(" & strSQL1 & ")")
                strSQLMain.AppendLine(" UNION ALL ")
                strSQLMain.AppendLine("(" & strSQL2 & ")")
                strSQLMain.AppendLine(" ) AS D61A ")
                'ORDER BY
                strSQLMain.AppendLine("ORDER BY ")
                ' The date radio sorts by slip date, then slip number, then DATA_NO. The
                ' change-date radio sorts by CHG_YMD, then DATA_NO. Anything else sorts by slip
                ' number, then DATA_NO. DATA_NO comes last so rows with equal keys keep a fixed
                ' order, and the Desc radio flips every key together.
                If radSortField_DenYmd.Checked = True Then
                    If radSortOrder_Desc.Checked = True Then
                        strSQLMain.AppendLine(" D61A.DEN_YMD DESC, D61A.DEN_NO DESC, D61A.DATA_NO DESC ")
                    Else
                        strSQLMain.AppendLine(" D61A.DEN_YMD ASC, D61A.DEN_NO ASC, D61A.DATA_NO ASC ")
                    End If
                ElseIf radSortField_ChgYmd.Checked = True Then
                    If radSortOrder_Desc.Checked = True Then
                        strSQLMain.AppendLine(" D61A.CHG_YMD DESC, D61A.DATA_NO DESC ")
                    Else
                        strSQLMain.AppendLine(" D61A.CHG_YMD ASC, D61A.DATA_NO ASC ")
                    End If
                Else
                    If radSortOrder_Desc.Checked = True Then
                        strSQLMain.AppendLine(" D61A.DEN_NO DESC, D61A.DATA_NO DESC ")
                    Else
                        strSQLMain.AppendLine(" D61A.DEN_NO ASC, D61A.DATA_NO ASC ")
                    End If
                End If
            Else
                ' Without log data the main select is used as it is: any TOP is already inside
                ' strSQL1, and the ORDER BY refers to the D61 alias directly.
                strSQLMain.Length = 0
                strSQLMain.AppendLine(strSQL1)
                'ORDER BY
                strSQLMain.AppendLine("ORDER BY ")
                ' Same sort choices as the union path, written against D61 instead of D61A.
                If radSortField_DenYmd.Checked = True Then
                    If radSortOrder_Desc.Checked = True Then
                        strSQLMain.AppendLine(" D61.DEN_YMD DESC, D61.DEN_NO DESC, D61.DATA_NO DESC ")
                    Else
                        strSQLMain.AppendLine(" D61.DEN_YMD ASC, D61.DEN_NO ASC, D61.DATA_NO ASC ")
                    End If
                ElseIf radSortField_ChgYmd.Checked = True Then
                    If radSortOrder_Desc.Checked = True Then
                        strSQLMain.AppendLine(" D61.CHG_YMD DESC, D61.DATA_NO DESC ")
                    Else
                        strSQLMain.AppendLine(" D61.CHG_YMD ASC, D61.DATA_NO ASC ")
                    End If
                Else
                    If radSortOrder_Desc.Checked = True Then
                        strSQLMain.AppendLine(" D61.DEN_NO DESC, D61.DATA_NO DESC ")
                    Else
                        strSQLMain.AppendLine(" D61.DEN_NO ASC, D61.DATA_NO ASC ")
                    End If
                End If
            End If

            '最終的に使用されるSQL
            PO_Sql = strSQLMain.ToString()

            ' Reached only after PO_Sql is assigned, so a 0 return always comes with a complete
            ' statement.
            iRet = 0

        Catch ex As Exception

            ' Frame 0 of a StackTrace created here is this method's own frame, so the message is
            ' the exception text, a blank line, then the declaring form class and this method's
            ' name.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod.ReflectedType().ToString & vbCrLf & st.GetMethod.Name

        End Try

        ' Callers should check for 0 before using PO_Sql and show PO_ErrMsg otherwise.
        Return iRet

    End Function
End Class

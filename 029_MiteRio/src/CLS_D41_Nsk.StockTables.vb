' Builds and runs SQL statements for warehouse stock tables. Two of them copy the lot-managed
' lines of one in/out slip into R31_SOUKO_HIN. They do this by joining the D42_NYUSYU_BD lines
' with the D41_NYUSYU_HD header, the C06_DENKU code table and the M52_HIN item master. Other
' methods delete a slip's R31 rows, test whether an M53_SOUKO_HIN row exists for a warehouse and
' item, and add a zeroed M53 row. Every method returns 0 on success and leaves -255 (15 for no
' data in the read) otherwise, passing the reason back through the ByRef PO_ErrMsg. String values
' are escaped by SqlText and concatenated into the SQL, while integer arguments are concatenated
' as they are.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Public Class CLS_D41_Nsk

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, for example A'B
    ''' becomes A''B. A Nothing value becomes an empty string, so a missing argument is written as
    ''' ''.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' R31_SOUKO_HIN Insert処理
    ''' </summary>
    ''' <param name="PI_KaisyaCd">会社コード</param>
    ''' <param name="PI_DataNo">入出庫番号</param>
    ''' <param name="PI_SoukoCd">倉庫コード</param>
    ''' <param name="PI_InOutYmd">伝票日付</param>
    ''' <param name="PI_DenkuCd">伝区コード</param>
    ''' <param name="PI_SurFugo">数量符号</param>
    ''' <param name="PI_ZaikFugo">在庫符号</param>
    ''' <param name="PI_MntYmd">メンテナンス日付</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>正常終了=0 エラー時その他</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function Insert_R31_SOUKO_HIN_Lot(ByVal PI_KaisyaCd As String, ByVal PI_DataNo As Integer,
                                              ByVal PI_SoukoCd As String, ByVal PI_InOutYmd As String,
                                              ByVal PI_DenkuCd As String, ByVal PI_SurFugo As Integer,
                                              ByVal PI_ZaikFugo As Integer, ByVal PI_MntYmd As String,
                                              ByRef PO_ErrMsg As String) As Integer
        ' The result stays -255 unless the statement reports Ok. A key conflict, a lock, any
        ' other status or an exception leaves -255, with PO_ErrMsg set.
        Dim iRtn As Integer = -255

        Dim udtRet As Com01Def.Com01Err
        Dim sbSQL As New StringBuilder()

        ' Builds one INSERT ... SELECT, so the database writes one R31 row per result row of the
        ' joined query and no rows are read into the program. Zero matching lines insert nothing.
        Try
            PO_ErrMsg = ""

            sbSQL.Length = 0
            ' Columns are matched by position, so this list and the SELECT list below must stay in
            ' the same order and have the same count.
            sbSQL.AppendLine("INSERT INTO R31_SOUKO_HIN (")
            sbSQL.AppendLine(" KAISYA_CD, ")
            sbSQL.AppendLine(" SOUKO_CD, ")
            sbSQL.AppendLine(" HIN_CD, ")
            sbSQL.AppendLine(" LOT_RENBAN, ")
            sbSQL.AppendLine(" LOT_NO, ")
            sbSQL.AppendLine(" SELL_BY_YMD, ")
            sbSQL.AppendLine(" DEN_YMD, ")
            sbSQL.AppendLine(" INOUT_YMD, ")
            sbSQL.AppendLine(" DEN_BNR_CD, ")
            sbSQL.AppendLine(" DATA_NO, ")
            sbSQL.AppendLine(" DENKU_CD, ")
            sbSQL.AppendLine(" SUR, ")
            sbSQL.AppendLine(" JUR, ")
            sbSQL.AppendLine(" ZEIOFF, ")
            sbSQL.AppendLine(" LOT_IN_YMD, ")
            sbSQL.AppendLine(" KIKAKU, ")
            sbSQL.AppendLine(" BIKOU, ")
            sbSQL.AppendLine(" BIKOU2, ")
            sbSQL.AppendLine(" TANI_NM, ")
            sbSQL.AppendLine(" JUR_TANI_NM, ")
            sbSQL.AppendLine(" LOT_GENTANKA, ")
            sbSQL.AppendLine(" LOT_GENTANKA_JUR, ")

            sbSQL.AppendLine(" TRK_YMD, ")
            sbSQL.AppendLine(" MNT_YMD, ")
            sbSQL.AppendLine(" INPMAN ")
            sbSQL.AppendLine(") ")
            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine(" D41.KAISYA_CD, ")
            ' The warehouse code comes from the argument for every row, not from the slip lines or
            ' header.
            sbSQL.AppendLine(" '" & SqlText(PI_SoukoCd) & "' AS SOUKO_CD, ")
            sbSQL.AppendLine(" D42.HIN_CD, ")
            sbSQL.AppendLine(" D42.LOT_RENBAN, ")
            sbSQL.AppendLine(" D42.LOT_NO, ")
            sbSQL.AppendLine(" D42.SELL_BY_YMD, ")
            ' The slip date argument is written to both DEN_YMD and INOUT_YMD.
            sbSQL.AppendLine(" '" & SqlText(PI_InOutYmd) & "' AS DEN_YMD, ")
            sbSQL.AppendLine(" '" & SqlText(PI_InOutYmd) & "' AS INOUT_YMD, ")
            ' DEN_BNR_CD is the first character of the denku code, for example 711 gives 7.
            ' Delete_R31_SOUKO_HIN later removes only rows where this value is 7.
            sbSQL.AppendLine(" '" & SqlText(Left(PI_DenkuCd, 1)) & "' AS DEN_BNR_CD, ")
            sbSQL.AppendLine(" D41.DATA_NO, ")
            sbSQL.AppendLine(" '" & SqlText(PI_DenkuCd) & "' AS DENKU_CD, ")
            'ADD START 20151215
            If PI_DenkuCd = "711" Then
                ' For denku 711, each body line becomes its own row and is not summed. Quantities
                ' and amounts are multiplied by both sign arguments, for example SUR 5 with
                ' PI_SurFugo -1 and PI_ZaikFugo 1 is stored as -5.
                sbSQL.AppendLine(" (D42.SUR * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS SUR, ")
                sbSQL.AppendLine(" (D42.JUR * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS JUR, ")
                sbSQL.AppendLine(" ((D42.RECALC_ZEIOFF) * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS ZEIOFF, ")
                ' In both branches the descriptive text columns are blank and the lot cost columns
                ' are zero, unlike the lot-receipt insert further down.
                sbSQL.AppendLine(" '' AS LOT_IN_YMD, ")
                sbSQL.AppendLine(" '' AS KIKAKU, ")
                sbSQL.AppendLine(" '' AS BIKOU, ")
                sbSQL.AppendLine(" '' AS BIKOU2, ")
                sbSQL.AppendLine(" '' AS TANI_NM, ")
                sbSQL.AppendLine(" '' AS JUR_TANI_NM, ")
                sbSQL.AppendLine(" 0 AS LOT_GENTANKA, ")
                sbSQL.AppendLine(" 0 AS LOT_GENTANKA_JUR, ")
            Else
                'ADD END   20151215
                sbSQL.AppendLine(" (SUM(D42.SUR) * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS SUR, ")
                ' For every other denku code, lines that share an item, lot serial, lot number and
                ' sell-by date are summed into one row. For example, two lines of 3 and 4 for the
                ' same lot with both signs at 1 store SUR 7.
                sbSQL.AppendLine(" (SUM(D42.JUR) * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS JUR, ")
                sbSQL.AppendLine(" (SUM(D42.RECALC_ZEIOFF) * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS ZEIOFF, ")
                sbSQL.AppendLine(" '' AS LOT_IN_YMD, ")
                sbSQL.AppendLine(" '' AS KIKAKU, ")
                sbSQL.AppendLine(" '' AS BIKOU, ")
                sbSQL.AppendLine(" '' AS BIKOU2, ")
                sbSQL.AppendLine(" '' AS TANI_NM, ")
                sbSQL.AppendLine(" '' AS JUR_TANI_NM, ")
                sbSQL.AppendLine(" 0 AS LOT_GENTANKA, ")
                sbSQL.AppendLine(" 0 AS LOT_GENTANKA_JUR, ")
            End If 'ADD  20151215
            ' Registration and maintenance dates both take PI_MntYmd. The operator comes from the
            ' shared FK01.gstrInpMan value rather than from an argument.
            sbSQL.AppendLine(" '" & SqlText(PI_MntYmd) & "' AS TRK_YMD, ")
            sbSQL.AppendLine(" '" & SqlText(PI_MntYmd) & "' AS MNT_YMD, ")
            sbSQL.AppendLine(" '" & SqlText(FK01.gstrInpMan) & "' AS INPMAN ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine(" D41_NYUSYU_HD AS D41 ")
            ' The derived table reads the slip lines and adds RECALC_ZEIOFF, which the outer
            ' SELECT uses in place of the stored ZEIOFF.
            sbSQL.AppendLine(" INNER JOIN ( ")
            sbSQL.AppendLine("")
            sbSQL.AppendLine("/* ↓ 端数処理前の税抜金額を再計算した入出庫ボディの結果セット ↓ */ ")
            sbSQL.AppendLine("SELECT")
            sbSQL.AppendLine(" D42.KAISYA_CD, D42.DATA_NO, D42.HIN_CD, D42.DENKU_CD, ")
            ' ↓↓↓↓↓↓ 2019/05/24 標準版修正 ↓↓↓↓↓↓
            sbSQL.AppendLine(" D42.SUR, D42.JUR, D42.LOT_RENBAN, D42.LOT_NO, D42.SELL_BY_YMD, ")
            sbSQL.AppendLine(" D42.KIKAKU, ")
            sbSQL.AppendLine(" D42.TANI_NM, ")
            ' ↑↑↑↑↑↑ 2019/05/24 標準版修正 ↑↑↑↑↑↑
            sbSQL.AppendLine(" D42.BIKOU, D42.TANKA, ")
            sbSQL.AppendLine(" D42.BIKOU2, ")
            sbSQL.AppendLine(" D42.TANKA_JUR, ")
            sbSQL.AppendLine(" (CASE ")
            ' When quantity or unit price is zero, the stored ZEIOFF is kept. Otherwise the amount
            ' is SUR times TANKA before any rounding, for example SUR 3 and TANKA 120.5 give
            ' 361.5.
            sbSQL.AppendLine("   WHEN ((D42.SUR = 0) OR (D42.TANKA = 0)) THEN D42.ZEIOFF ")
            sbSQL.AppendLine("   ELSE (D42.SUR * D42.TANKA) ")
            sbSQL.AppendLine("  END) AS RECALC_ZEIOFF ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine(" D42_NYUSYU_BD AS D42 ")
            sbSQL.AppendLine("WHERE ")
            ' Only lines with a non-blank item code and a nonzero lot serial are copied, so lines
            ' without a lot are left out.
            sbSQL.AppendLine(" RTRIM(D42.HIN_CD) <> '' AND ")
            sbSQL.AppendLine(" D42.LOT_RENBAN <> 0 AND ")
            ' The slip number and company code are filtered in both the derived table and the
            ' outer WHERE.
            sbSQL.AppendLine(" D42.DATA_NO = " & PI_DataNo & " AND ")
            sbSQL.AppendLine(" D42.KAISYA_CD = '" & SqlText(PI_KaisyaCd) & "' ")
            sbSQL.AppendLine("/* ↑ 端数処理前の税抜金額を再計算した入出庫ボディの結果セット ↑ */ ")
            sbSQL.AppendLine("")
            sbSQL.AppendLine(" ) AS D42 ON ")
            sbSQL.AppendLine("  (D41.KAISYA_CD = D42.KAISYA_CD AND ")
            sbSQL.AppendLine("   D41.DATA_NO = D42.DATA_NO) ")
            ' Each line is joined to C06 on its own denku code, and the outer WHERE drops lines
            ' whose C06 quantity or stock sign is zero. The signs actually applied are the
            ' arguments, not these C06 values.
            sbSQL.AppendLine(" INNER JOIN C06_DENKU AS C06 ON ")
            sbSQL.AppendLine("  (D42.KAISYA_CD = C06.KAISYA_CD AND ")
            sbSQL.AppendLine("   D42.DENKU_CD = C06.DENKU_CD) ")
            ' The item join, together with ZAIKO_YOUHI = 1 below, keeps only items flagged with
            ' that value in the item master.
            sbSQL.AppendLine(" INNER JOIN M52_HIN AS M52 ON ")
            sbSQL.AppendLine("  (D42.KAISYA_CD = M52.KAISYA_CD AND ")
            sbSQL.AppendLine("   D42.HIN_CD = M52.HIN_CD) ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine(" D41.DATA_NO = " & PI_DataNo & " AND ")
            ' A line whose denku or item has no matching C06 or M52 row is dropped by the inner
            ' joins, not reported.
            sbSQL.AppendLine(" C06.SUR_FUGO <> 0 AND ")
            sbSQL.AppendLine(" C06.ZAIK_FUGO <> 0 AND ")
            sbSQL.AppendLine(" M52.ZAIKO_YOUHI = " & 1 & " AND ")
            sbSQL.AppendLine(" D41.KAISYA_CD = '" & SqlText(PI_KaisyaCd) & "' ")
            'ADD START 20151215
            If PI_DenkuCd <> "711" Then
                ' Every SELECT column that is not a SUM or a literal must appear here. A new
                ' column from D41 or D42 in the non-711 branch needs adding to this list, or the
                ' statement fails.
                sbSQL.AppendLine("GROUP BY ")
                sbSQL.AppendLine(" D41.KAISYA_CD, ")
                sbSQL.AppendLine(" D42.HIN_CD, ")
                sbSQL.AppendLine(" D42.LOT_RENBAN, ")
                sbSQL.AppendLine(" D42.LOT_NO, ")
                sbSQL.AppendLine(" D42.SELL_BY_YMD, ")
                sbSQL.AppendLine(" D41.DATA_NO ")
            End If
            'ADD END   20151215
            udtRet = m_Com01.RunSql(sbSQL.ToString(), 0)
            ' Ok falls through so the method reaches iRtn = 0. Each other status sets a message
            ' naming the slip number.
            Select Case udtRet
                Case Com01Def.Com01Err.Ok
                Case Com01Def.Com01Err.PrKeyErr
                    PO_ErrMsg = "他端末もしくは自端末で同じ主キーをもつデータが登録されたため登録できませんでした。" & vbCrLf & _
                                "(倉庫商品累計(ロット商品分)　入出庫データNo[" & PI_DataNo & "])"
                    ' Exit Try skips the success assignment, so the result stays -255.
                    Exit Try
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、追加処理ができませんでした。" & vbCrLf & _
                                "(倉庫商品累計(ロット商品分)　入出庫データNo[" & PI_DataNo & "])"
                    Exit Try
                Case Else
                    PO_ErrMsg = "倉庫商品累計の追加に失敗しました。" & vbCrLf & _
                                "(倉庫商品累計(ロット商品分)　入出庫データNo[" & PI_DataNo & "])"
                    Exit Try
            End Select

            ' Reached only when RunSql returned Ok.
            iRtn = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is the method running now, so the message carries this
            ' class and method name after the exception text.
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStack.GetMethod.ReflectedType.ToString & vbCrLf & objStack.GetMethod.Name

        Finally

        End Try

        ' The result is returned by assigning the function name after the Try block, so every path
        ' returns iRtn.
        Insert_R31_SOUKO_HIN_Lot = iRtn

    End Function

    ''' <summary>
    ''' Inserts lot-receipt rows into R31_SOUKO_HIN from one slip. It differs from
    ''' Insert_R31_SOUKO_HIN_Lot in three ways: there is no grouping, every line keeps its own
    ''' quantities, and the lot text, units and unit prices are copied from the line and item
    ''' master. Its return code and PO_ErrMsg contract are the same.
    ''' </summary>
    Private Function Insert_R31_SOUKO_HIN_LotNyuuko(ByVal PI_KaisyaCd As String, ByVal PI_DataNo As Integer, _
                                                    ByVal PI_SoukoCd As String, ByVal PI_InYmd As String, _
                                                    ByVal PI_DenkuCd As String, ByVal PI_SurFugo As Integer, _
                                                    ByVal PI_ZaikFugo As Integer, ByVal PI_MntYmd As String, _
                                                    ByRef PO_ErrMsg As String) As Integer

        ' Stays -255 unless RunSql reports Ok.
        Dim iRtn As Integer = -255

        Dim udtRet As Com01Def.Com01Err
        Dim sbSQL As New StringBuilder()

        Try
            PO_ErrMsg = ""

            sbSQL.Length = 0
            sbSQL.AppendLine("INSERT INTO R31_SOUKO_HIN (")
            sbSQL.AppendLine(" KAISYA_CD, ")
            sbSQL.AppendLine(" SOUKO_CD, ")
            sbSQL.AppendLine(" HIN_CD, ")
            sbSQL.AppendLine(" LOT_RENBAN, ")
            sbSQL.AppendLine(" LOT_NO, ")

            sbSQL.AppendLine(" DEN_YMD, ")
            sbSQL.AppendLine(" INOUT_YMD, ")
            sbSQL.AppendLine(" DEN_BNR_CD, ")
            sbSQL.AppendLine(" DATA_NO, ")
            sbSQL.AppendLine(" DENKU_CD, ")
            sbSQL.AppendLine(" SUR, ")
            sbSQL.AppendLine(" JUR, ")
            sbSQL.AppendLine(" ZEIOFF, ")
            sbSQL.AppendLine(" LOT_IN_YMD, ")
            sbSQL.AppendLine(" KIKAKU, ")
            sbSQL.AppendLine(" BIKOU, ")
            sbSQL.AppendLine(" BIKOU2, ")
            sbSQL.AppendLine(" TANI_NM, ")
            sbSQL.AppendLine(" JUR_TANI_NM, ")
            sbSQL.AppendLine(" LOT_GENTANKA, ")
            sbSQL.AppendLine(" LOT_GENTANKA_JUR, ")
            ' SELL_BY_YMD is placed near the end of this column list. The SELECT below puts
            ' D42.SELL_BY_YMD at the matching position, and the two must be moved together.
            sbSQL.AppendLine(" SELL_BY_YMD, ")

            sbSQL.AppendLine(" TRK_YMD, ")
            sbSQL.AppendLine(" MNT_YMD, ")
            sbSQL.AppendLine(" INPMAN ")
            sbSQL.AppendLine(") ")
            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine(" D41.KAISYA_CD, ")
            sbSQL.AppendLine(" '" & SqlText(PI_SoukoCd) & "' AS SOUKO_CD, ")
            sbSQL.AppendLine(" D42.HIN_CD, ")
            sbSQL.AppendLine(" D42.LOT_RENBAN, ")
            sbSQL.AppendLine(" D42.LOT_NO, ")

            ' PI_InYmd fills DEN_YMD, INOUT_YMD and LOT_IN_YMD, so the lot receipt date equals the
            ' slip date given.
            sbSQL.AppendLine(" '" & SqlText(PI_InYmd) & "' AS DEN_YMD, ")
            sbSQL.AppendLine(" '" & SqlText(PI_InYmd) & "' AS INOUT_YMD, ")
            sbSQL.AppendLine(" '" & SqlText(Left(PI_DenkuCd, 1)) & "' AS DEN_BNR_CD, ")
            sbSQL.AppendLine(" D41.DATA_NO, ")
            sbSQL.AppendLine(" '" & SqlText(PI_DenkuCd) & "' AS DENKU_CD, ")
            ' Each line is signed on its own, for example JUR 2 with PI_SurFugo 1 and PI_ZaikFugo
            ' -1 stores -2.
            sbSQL.AppendLine(" (D42.SUR * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS SUR, ")
            sbSQL.AppendLine(" (D42.JUR * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS JUR, ")
            sbSQL.AppendLine(" (D42.RECALC_ZEIOFF * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS ZEIOFF, ")
            sbSQL.AppendLine(" '" & SqlText(PI_InYmd) & "' AS LOT_IN_YMD, ")
            sbSQL.AppendLine(" D42.KIKAKU, ")
            sbSQL.AppendLine(" D42.BIKOU, ")
            sbSQL.AppendLine(" D42.BIKOU2, ")
            sbSQL.AppendLine(" D42.TANI_NM, ")
            ' The second unit name comes from the item master, while the other text columns come
            ' from the slip line.
            sbSQL.AppendLine(" M52.JUR_TANI_NM, ")
            ' The line's unit prices become the lot cost prices.
            sbSQL.AppendLine(" D42.TANKA AS LOT_GENTANKA, ")
            sbSQL.AppendLine(" D42.TANKA_JUR AS LOT_GENTANKA_JUR, ")
            sbSQL.AppendLine(" D42.SELL_BY_YMD, ")

            sbSQL.AppendLine(" '" & SqlText(PI_MntYmd) & "' AS TRK_YMD, ")
            sbSQL.AppendLine(" '" & SqlText(PI_MntYmd) & "' AS MNT_YMD, ")
            sbSQL.AppendLine(" '" & SqlText(FK01.gstrInpMan) & "' AS INPMAN ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine(" D41_NYUSYU_HD AS D41 ")
            sbSQL.AppendLine(" INNER JOIN ( ")
            sbSQL.AppendLine("")
            sbSQL.AppendLine("/* ↓ 端数処理前の税抜金額を再計算した入出庫ボディの結果セット ↓ */ ")
            sbSQL.AppendLine("SELECT")
            sbSQL.AppendLine(" D42.KAISYA_CD, D42.DATA_NO, D42.HIN_CD, D42.DENKU_CD, ")
            sbSQL.AppendLine(" D42.KIKAKU, ")
            sbSQL.AppendLine(" D42.TANI_NM, ")
            ' The derived table must expose KIKAKU, TANI_NM, BIKOU, BIKOU2, TANKA and TANKA_JUR,
            ' because the outer SELECT reads them through the D42 alias.
            sbSQL.AppendLine(" D42.SUR, D42.JUR, D42.LOT_RENBAN, D42.LOT_NO,D42.SELL_BY_YMD, D42.BIKOU, D42.TANKA, ")
            sbSQL.AppendLine(" D42.BIKOU2, ")
            sbSQL.AppendLine(" D42.TANKA_JUR, ")
            sbSQL.AppendLine(" (CASE ")
            ' Same recalculation as in the lot insert: stored ZEIOFF when SUR or TANKA is zero,
            ' otherwise SUR times TANKA.
            sbSQL.AppendLine("   WHEN ((D42.SUR = 0) OR (D42.TANKA = 0)) THEN D42.ZEIOFF ")
            sbSQL.AppendLine("   ELSE (D42.SUR * D42.TANKA) ")
            sbSQL.AppendLine("  END) AS RECALC_ZEIOFF ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine(" D42_NYUSYU_BD AS D42 ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine(" D42.DATA_NO = " & PI_DataNo & " AND ")
            sbSQL.AppendLine(" RTRIM(D42.HIN_CD) <> '' AND ")
            sbSQL.AppendLine(" D42.LOT_RENBAN <> 0 AND ")
            sbSQL.AppendLine(" D42.KAISYA_CD = '" & SqlText(PI_KaisyaCd) & "' ")
            sbSQL.AppendLine("/* ↑ 端数処理前の税抜金額を再計算した入出庫ボディの結果セット ↑ */ ")
            sbSQL.AppendLine("")
            sbSQL.AppendLine(" ) AS D42 ON ")
            sbSQL.AppendLine("  (D41.KAISYA_CD = D42.KAISYA_CD AND ")
            sbSQL.AppendLine("   D41.DATA_NO = D42.DATA_NO) ")
            sbSQL.AppendLine(" INNER JOIN C06_DENKU AS C06 ON ")
            sbSQL.AppendLine("  (D42.KAISYA_CD = C06.KAISYA_CD AND ")
            sbSQL.AppendLine("   D42.DENKU_CD = C06.DENKU_CD) ")
            sbSQL.AppendLine(" INNER JOIN M52_HIN AS M52 ON ")
            sbSQL.AppendLine("  (D42.KAISYA_CD = M52.KAISYA_CD AND ")
            sbSQL.AppendLine("   D42.HIN_CD = M52.HIN_CD) ")
            sbSQL.AppendLine("WHERE ")
            ' Besides the slip number and company code, lines are kept only when their C06 signs
            ' are nonzero and the item has ZAIKO_YOUHI = 1.
            sbSQL.AppendLine(" D41.DATA_NO = " & PI_DataNo & " AND ")
            sbSQL.AppendLine(" C06.SUR_FUGO <> 0 AND ")
            sbSQL.AppendLine(" C06.ZAIK_FUGO <> 0 AND ")
            sbSQL.AppendLine(" M52.ZAIKO_YOUHI = " & 1 & " AND ")
            sbSQL.AppendLine(" D41.KAISYA_CD = '" & SqlText(PI_KaisyaCd) & "' ")

            udtRet = m_Com01.RunSql(sbSQL.ToString(), 0)
            ' The status mapping matches the lot insert, but the messages name the lot-receipt
            ' portion of the stock ledger.
            Select Case udtRet
                Case Com01Def.Com01Err.Ok
                Case Com01Def.Com01Err.PrKeyErr
                    PO_ErrMsg = "他端末もしくは自端末で同じ主キーをもつデータが登録されたため登録できませんでした。" & vbCrLf & _
                                "(倉庫商品累計(ロット入庫商品分)　入出庫データNo[" & PI_DataNo & "])"
                    Exit Try
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、追加処理ができませんでした。" & vbCrLf & _
                                "(倉庫商品累計(ロット入庫商品分)　入出庫データNo[" & PI_DataNo & "])"
                    Exit Try
                Case Else
                    PO_ErrMsg = "倉庫商品累計の追加に失敗しました。" & vbCrLf & _
                                "(倉庫商品累計(ロット入庫商品分)　入出庫データNo[" & PI_DataNo & "])"
                    Exit Try
            End Select

            ' Reached only when the INSERT returned Ok.
            iRtn = 0

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStack.GetMethod.ReflectedType.ToString & vbCrLf & objStack.GetMethod.Name

        Finally

        End Try

        ' Returns 0 on success or -255 on any failure or exception.
        Insert_R31_SOUKO_HIN_LotNyuuko = iRtn

    End Function
    ''' <summary>
    ''' R31_SOUKO_HIN Delete処理
    ''' </summary>
    ''' <param name="PI_KaisyaCd">会社コード</param>
    ''' <param name="PI_DataNo">入出庫番号</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>正常終了=0 エラー時その他</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function Delete_R31_SOUKO_HIN(ByVal PI_KaisyaCd As String, ByVal PI_DataNo As Integer, ByRef PO_ErrMsg As String) As Integer
        ' Stays -255 unless the DELETE reports Ok.
        Dim iRtn As Integer = -255
        Try
            PO_ErrMsg = ""
            Dim udtRet As Com01Def.Com01Err

            Dim strSQL As String

            strSQL = ""

            ' Removes the company's R31 rows for the slip number whose DEN_BNR_CD is 7. Rows of
            ' the same slip with another first character of the denku code are kept.
            strSQL = strSQL & "DELETE FROM R31_SOUKO_HIN "
            strSQL = strSQL & "WHERE "
            strSQL = strSQL & " DEN_BNR_CD = '7' AND "
            strSQL = strSQL & " DATA_NO = " & PI_DataNo & " AND "
            strSQL = strSQL & " KAISYA_CD = '" & SqlText(PI_KaisyaCd) & "' "

            udtRet = m_Com01.RunSql(strSQL, 0)
            ' Case order does not matter here. Ok is the only case that reaches iRtn = 0.
            Select Case udtRet
                Case Com01Def.Com01Err.LockErr
                    ' LockErr means another terminal or this one is processing the same rows.
                    ' Every other status except Ok is reported as an update failure.
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、更新処理ができませんでした。"
                    PO_ErrMsg = PO_ErrMsg & vbCrLf & "(倉庫商品累計　入出庫データNo[" & PI_DataNo & "])"
                    Exit Try
                Case Com01Def.Com01Err.Ok
                Case Else
                    PO_ErrMsg = "倉庫商品累計の更新に失敗しました。"
                    PO_ErrMsg = PO_ErrMsg & vbCrLf & "(倉庫商品累計　入出庫データNo[" & PI_DataNo & "])"
                    Exit Try
            End Select
            ' Reached only after an Ok status.
            iRtn = 0
        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStack.GetMethod.ReflectedType.ToString & vbCrLf & objStack.GetMethod.Name
        End Try
        ' Returns 0 when the DELETE succeeded, otherwise -255 with PO_ErrMsg set.
        Delete_R31_SOUKO_HIN = iRtn
    End Function

    ''' <summary>
    ''' M53_SOUKO_HIN Read処理
    ''' </summary>
    ''' <param name="PI_KaisyaCd">会社コード</param>
    ''' <param name="PI_SoukoCd">倉庫コード</param>
    ''' <param name="PI_HinCd">商品コード</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>正常終了=0 データなし=15 エラー時その他</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function Seek_M53_SOUKO_HIN(ByVal PI_KaisyaCd As String, _
                                        ByVal PI_SoukoCd As String, _
                                        ByVal PI_HinCd As String, _
                                        ByRef PO_ErrMsg As String) As Integer

        ' Three outcomes are possible: 0 when a row exists, 15 when the query reports no data, and
        ' -255 on any other status or exception.
        Dim iRtn As Integer = -255

        Dim udtRet As Com01Def.Com01Err
        Dim sbSQL As New System.Text.StringBuilder()
        Dim daData As System.Data.DataSet = Nothing

        Try

            PO_ErrMsg = ""

            sbSQL.Length = 0
            sbSQL.AppendLine("SELECT ")

            'SELECT内容
            sbSQL.AppendLine(" M53.HIN_CD ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine(" M53_SOUKO_HIN AS M53 ")
            sbSQL.AppendLine("WHERE ")
            ' The company filter reads the shared FK01.gstrKaiCd, while warehouse and item codes
            ' come from the arguments.
            sbSQL.AppendLine(" M53.SOUKO_CD = '" & SqlText(PI_SoukoCd) & "' AND ")
            sbSQL.AppendLine(" M53.HIN_CD = '" & SqlText(PI_HinCd) & "' AND ")
            sbSQL.AppendLine(" M53.KAISYA_CD = '" & SqlText(FK01.gstrKaiCd) & "' ")


            daData = New System.Data.DataSet

            ' Runs the query through FK01.gcnnMain rather than m_Com01 and fills a DataSet. Only
            ' the returned status is examined, so the call works as an existence test.
            udtRet = FK01.gcnnMain.ExecuteAdapter(sbSQL.ToString(), daData, "")

            If udtRet <> Com01Def.Com01Err.Ok Then
                ' Inv is treated as no matching row: the result is 15 and PO_ErrMsg stays empty,
                ' so a caller can tell a missing row from a failure by the code alone.
                If udtRet = Com01Def.Com01Err.Inv Then  ' データなし
                    iRtn = 15
                    Exit Try
                Else
                    PO_ErrMsg = "倉庫別商品在庫マスタの読み込みに失敗しました。"
                    Exit Try
                End If
            End If

            ' Reached only when ExecuteAdapter returned Ok.
            iRtn = 0

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)

            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStack.GetMethod.ReflectedType.ToString & vbCrLf & objStack.GetMethod.Name
        Finally

            ' The inner Try keeps a failure while disposing the DataSet from replacing the result
            ' already in iRtn.
            Try
                If Not daData Is Nothing Then
                    daData.Dispose()
                    daData = Nothing
                End If
            Catch ex As Exception

            End Try
        End Try

        ' Returns the code set above: 0, 15 or -255.
        Seek_M53_SOUKO_HIN = iRtn

    End Function

    ''' <summary>
    ''' M53_SOUKO_HIN 追加処理
    ''' </summary>
    ''' <param name="PI_KaisyaCd"> 会社コード    </param>
    ''' <param name="PI_SoukoCd">  倉庫コード</param>
    ''' <param name="PI_HinCd">    商品コード</param>
    ''' <param name="PI_MntYmd">   現在年月日</param>
    ''' <param name="PO_ErrMsg">   エラーメッセージ </param>
    ''' <returns>正常終了=0 エラー時その他  </returns>
    ''' <remarks>
    ''' </remarks>
    Private Function Insert_M53_SOUKO_HIN(ByVal PI_KaisyaCd As String, _
                                          ByVal PI_SoukoCd As String, _
                                          ByVal PI_HinCd As String, _
                                          ByVal PI_MntYmd As String, _
                                          ByVal PI_InpMan As String, _
                                          ByRef PO_ErrMsg As String) As Integer

        ' Stays -255 unless the INSERT reports Ok.
        Dim iRtn As Integer = -255

        Dim udtRet As Com01Def.Com01Err
        Dim sbSQL As New StringBuilder()

        Try
            PO_ErrMsg = ""

            sbSQL.Length = 0

            'INSERT
            sbSQL.AppendLine("INSERT INTO M53_SOUKO_HIN ( ")
            ' Creates a warehouse-item row with all stock limits, opening stock and SYR quantities
            ' and amounts at 0, both date fields at '' and CNTER at 0. Only the keys, the dates
            ' from PI_MntYmd and the operator vary.
            sbSQL.AppendLine(" KAISYA_CD, ")
            sbSQL.AppendLine(" SOUKO_CD, ")
            sbSQL.AppendLine(" HIN_CD, ")
            sbSQL.AppendLine(" SAITEI_ZAI, ")
            sbSQL.AppendLine(" TEKISEI_ZAI, ")
            sbSQL.AppendLine(" SAIDAI_ZAI, ")
            sbSQL.AppendLine(" ST_KAZN_YMD, ")
            sbSQL.AppendLine(" ST_KAZN_SUR, ")
            sbSQL.AppendLine(" ST_KAZN_JUR, ")
            sbSQL.AppendLine(" ST_KAZN_KIN_NUKI, ")
            'ADD START 20140618
            sbSQL.AppendLine(" SYR_YMD, ")
            sbSQL.AppendLine(" SYR_SUR, ")
            sbSQL.AppendLine(" SYR_JUR, ")
            sbSQL.AppendLine(" SYR_KIN_NUKI, ")
            'ADD END   20140618
            sbSQL.AppendLine(" TRK_YMD, ")
            sbSQL.AppendLine(" MNT_YMD, ")
            sbSQL.AppendLine(" INPMAN, ")
            sbSQL.AppendLine(" CNTER ")
            sbSQL.AppendLine(") VALUES ( ")
            ' The VALUES list is positional. There are 18 columns and 18 values, and adding a
            ' column means adding a value at the same position.
            sbSQL.AppendLine(" '" & SqlText(PI_KaisyaCd) & "', ")
            sbSQL.AppendLine(" '" & SqlText(PI_SoukoCd) & "', ")
            sbSQL.AppendLine(" '" & SqlText(PI_HinCd) & "', ")
            sbSQL.AppendLine(" " & "0" & ", ")
            sbSQL.AppendLine(" " & "0" & ", ")
            sbSQL.AppendLine(" " & "0" & ", ")
            sbSQL.AppendLine(" " & "''" & ", ")
            sbSQL.AppendLine(" " & "0" & ", ")
            sbSQL.AppendLine(" " & "0" & ", ")
            sbSQL.AppendLine(" " & "0" & ", ")
            'ADD START 20140618
            sbSQL.AppendLine(" " & "''" & ", ")
            sbSQL.AppendLine(" " & "0" & ", ")
            sbSQL.AppendLine(" " & "0" & ", ")
            sbSQL.AppendLine(" " & "0" & ", ")
            'ADD END   20140618
            sbSQL.AppendLine(" '" & SqlText(PI_MntYmd) & "', ")
            sbSQL.AppendLine(" '" & SqlText(PI_MntYmd) & "', ")
            'ADD START　20110609
            sbSQL.AppendLine(" '" & SqlText(PI_InpMan) & "', ")
            'ADD START　20110609
            sbSQL.AppendLine(" " & "0" & " ")
            sbSQL.AppendLine(") ")
            udtRet = m_Com01.RunSql(sbSQL.ToString(), 0)
            ' Ok falls through to success. A duplicate key, a lock or any other status sets a
            ' message naming the warehouse and item codes.
            Select Case udtRet
                Case Com01Def.Com01Err.Ok
                ' PrKeyErr means a row with this company, warehouse and item already exists at the
                ' time of the INSERT.
                Case Com01Def.Com01Err.PrKeyErr
                    PO_ErrMsg = "他端末もしくは自端末で同じ主キーをもつデータが登録されたため登録できませんでした。" & vbCrLf & _
                                "(倉庫別商品在庫マスタ　倉庫コード[" & PI_SoukoCd & "]　商品コード[" & PI_HinCd & "])"
                    Exit Try
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、追加処理ができませんでした。" & vbCrLf & _
                                "(倉庫別商品在庫マスタ　倉庫コード[" & PI_SoukoCd & "]　商品コード[" & PI_HinCd & "])"
                    Exit Try
                Case Else
                    PO_ErrMsg = "倉庫別商品在庫マスタの追加に失敗しました。" & vbCrLf & _
                                "(倉庫別商品在庫マスタ　倉庫コード[" & PI_SoukoCd & "]　商品コード[" & PI_HinCd & "])"
                    Exit Try
            End Select

            ' Reached only when the INSERT returned Ok.
            iRtn = 0

        Catch ex As Exception
            Dim objStack As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStack.GetMethod.ReflectedType.ToString & vbCrLf & objStack.GetMethod.Name

        Finally
        End Try

        ' Returns 0 when the row was added, otherwise -255 with PO_ErrMsg explaining why.
        Insert_M53_SOUKO_HIN = iRtn

    End Function
End Class

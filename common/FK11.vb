Imports System.Data.SqlClient

''' <summary>倉庫品（倉庫・商品の入出庫 R31_SOUKO_HIN）の累計</summary>
Public Module FK11

    ''' <summary>入出庫の累計（数量・重量・税抜金額）</summary>
    Public Structure gtypFK11RuikeiSum
        Public SUR As Decimal
        Public JUR As Decimal
        Public ZEIOFF As Decimal
    End Structure

    ''' <summary>
    ''' 倉庫 PI_SoukoCd・商品 PI_HinCd の、伝票日付 PI_FromYmd～PI_ToYmd の入出庫（繰越行を除く）の累計を PO_Sum に。
    ''' PI_WithSelf が False なら、伝票分類 PI_DenBnrCd・データNo PI_DataNo の伝票の行を除く。PI_LotNo（空なら全ロット）・
    ''' PI_LotRenban（0 なら全連番）で絞る。累計した行数、エラーは -255（PO_ErrMsg）。
    ''' </summary>
    Public Function GetRuikeiSum(ByVal PI_SoukoCd As String, ByVal PI_HinCd As String, ByVal PI_FromYmd As String, ByVal PI_ToYmd As String,
                                 ByRef PO_Sum As gtypFK11RuikeiSum, ByRef PO_ErrMsg As String, ByVal PI_DenBnrCd As String,
                                 ByVal PI_DataNo As Integer, ByVal PI_WithSelf As Boolean, ByVal PI_LotNo As String,
                                 ByVal PI_LotRenban As Integer) As Integer
        ' PO_Sum is reset before the query, so on failure the caller gets zeros.
        PO_ErrMsg = ""
        PO_Sum = New gtypFK11RuikeiSum
        ' COUNT and SUM with no GROUP BY always return exactly one row, and ISNULL turns the sums
        ' of an empty match into 0. Rows with an empty voucher class and DATA_NO 0 are the ones
        ' excluded.
        Dim sql As String = "SELECT COUNT(*) AS CNT, ISNULL(SUM(SUR), 0) AS SUR, ISNULL(SUM(JUR), 0) AS JUR, ISNULL(SUM(ZEIOFF), 0) AS ZEIOFF " &
            "FROM R31_SOUKO_HIN WHERE KAISYA_CD = @KAISYA_CD AND SOUKO_CD = @SOUKO_CD AND HIN_CD = @HIN_CD AND " &
            "DEN_YMD >= @FROM_YMD AND DEN_YMD <= @TO_YMD AND NOT (DEN_BNR_CD = '' AND DATA_NO = 0)"
        ' Leaves out the lines of the one voucher identified by PI_DenBnrCd and PI_DataNo, so a
        ' total can be taken without that voucher.
        If Not PI_WithSelf Then sql &= " AND NOT (DEN_BNR_CD = @DEN_BNR_CD AND DATA_NO = @DATA_NO)"
        If If(PI_LotNo, "").Trim() <> "" Then sql &= " AND LOT_NO = @LOT_NO"
        If PI_LotRenban <> 0 Then sql &= " AND LOT_RENBAN = @LOT_RENBAN"
        Dim ds As New DataSet
        ' Every parameter is bound even when its condition was not added; a parameter that the SQL
        ' does not use has no effect. The lot number is trimmed both for the test and for the
        ' bound value.
        If FK01.gcnnMain.ExecuteAdapter(sql, ds, "", New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd), New SqlParameter("@SOUKO_CD", If(PI_SoukoCd, "")),
                                        New SqlParameter("@HIN_CD", If(PI_HinCd, "")), New SqlParameter("@FROM_YMD", If(PI_FromYmd, "")),
                                        New SqlParameter("@TO_YMD", If(PI_ToYmd, "")), New SqlParameter("@DEN_BNR_CD", If(PI_DenBnrCd, "")),
                                        New SqlParameter("@DATA_NO", PI_DataNo), New SqlParameter("@LOT_NO", If(PI_LotNo, "").Trim()),
                                        New SqlParameter("@LOT_RENBAN", PI_LotRenban)) < 0 Then
            PO_ErrMsg = "倉庫品の累計の読み込みに失敗しました。" & vbCrLf & FK01.gcnnMain.ErrMsg
            Return -255
        End If
        ' Rows(0) always exists because the aggregate query returns one row.
        Dim row As DataRow = ds.Tables(0).Rows(0)
        PO_Sum.SUR = CDec(row("SUR"))
        PO_Sum.JUR = CDec(row("JUR"))
        PO_Sum.ZEIOFF = CDec(row("ZEIOFF"))
        ' Example: two matching rows with SUR 10 and -3 give SUR 7 and return 2; no matching rows
        ' give zero sums and return 0.
        Return CInt(row("CNT"))
    End Function

End Module

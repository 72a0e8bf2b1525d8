''' <summary>
''' 回収（決済）方法マスタ M23_KAISYU の読込（会社 FK01.gstrKaiCd のデータのみ）。
''' 1 つの回収方法コードは行番号 GYO_NO 1, 2, … の行を持つ。
''' </summary>
Public Class CLS_M23_Kaisyu

    Public m_Com01 As Com01

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then
            Throw New Exception("CLS_M23_Kaisyu初期化エラー  PI_Com01がNothingです")
        End If
        m_Com01 = PI_Com01
    End Sub

    ''' <summary>
    ''' 回収方法の行の一覧（コード・行番号順）。PI_KaisyuCd が空ならすべてのコード、PI_GyoNo が 0 ならすべての行。
    ''' 戻り値 FNC_OK、なし FNC_INV、異常 FNC_NG。
    ''' </summary>
    Public Function GetKaisyu(ByRef PO_DataList As List(Of gtypKaisyu), ByRef PO_ErrMsg As String,
                              ByVal PI_KaisyuCd As String, ByVal PI_GyoNo As Decimal) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Try
            PO_ErrMsg = ""
            PO_DataList.Clear()
            ' The WHERE clause grows only for the filters actually given. For example, PI_KaisyuCd
            ' "A" with PI_GyoNo 0 adds just the KAISYU_CD condition, and every line of code A
            ' comes back.
            Dim sql As String = "SELECT * FROM M23_KAISYU WHERE KAISYA_CD = @KAISYA_CD"
            ' If() turns Nothing into "", so Nothing and an empty string both mean every code.
            If If(PI_KaisyuCd, "") <> "" Then sql &= " AND KAISYU_CD = @KAISYU_CD"
            If PI_GyoNo <> 0 Then sql &= " AND GYO_NO = @GYO_NO"
            Dim rows As DataRowCollection = Nothing
            ' Both parameters are passed even when their condition was not appended. CInt rounds
            ' the Decimal line number to an Integer.
            FncVal = ReadRows(m_Com01, sql & " ORDER BY KAISYU_CD, GYO_NO", rows, "回収方法マスタ", PO_ErrMsg,
                              Prm("@KAISYU_CD", PI_KaisyuCd), Prm("@GYO_NO", CInt(PI_GyoNo)))
            If FncVal <> Com01Def.FNC_OK Then Exit Try
            For Each row As DataRow In rows
                ' The stored integer is cast to genmKaisyuSyuFl without a range check, so an
                ' unknown value is kept as a plain number.
                PO_DataList.Add(New gtypKaisyu With {.KAISYU_CD = RowStr(row, "KAISYU_CD"), .GYO_NO = RowInt(row, "GYO_NO"),
                                                     .KAISYU_NM = RowStr(row, "KAISYU_NM"),
                                                     .KAISYU_SYU_FL_1 = CType(RowInt(row, "KAISYU_SYU_FL_1"), genmKaisyuSyuFl),
                                                     .CNTER = RowInt(row, "CNTER")})
            Next
        Catch exp As Exception
            FncVal = Com01Def.FNC_NG
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return FncVal
    End Function

    Public Structure gtypKaisyu
        Public KAISYU_CD As String
        Public GYO_NO As Integer
        Public KAISYU_NM As String
        ''' <summary>回収種別（口振など）</summary>
        Public KAISYU_SYU_FL_1 As genmKaisyuSyuFl
        Public CNTER As Integer
    End Structure

End Class

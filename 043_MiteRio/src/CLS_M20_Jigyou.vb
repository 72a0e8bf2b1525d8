''' <summary>事業所マスタ M20_JIGYOUSYO の読込（会社 FK01.gstrKaiCd のデータのみ）</summary>
Public Class CLS_M20_Jigyou

    Public m_Com01 As Com01

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then
            Throw New Exception("CLS_M20_Jigyou初期化エラー  PI_Com01がNothingです")
        End If
        m_Com01 = PI_Com01
    End Sub

    ''' <summary>事業所の一覧（コード順）。戻り値 FNC_OK、なし FNC_INV、異常 FNC_NG。</summary>
    Public Function GetJigyou(ByRef PO_DataList As List(Of gtypJigyou), ByRef PO_ErrMsg As String) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Try
            PO_ErrMsg = ""
            PO_DataList.Clear()
            Dim rows As DataRowCollection = Nothing
            ' No parameters are passed here, so the value for @KAISYA_CD is left to ReadRows. Rows
            ' come back in JIGYOU_CD order.
            FncVal = ReadRows(m_Com01, "SELECT * FROM M20_JIGYOUSYO WHERE KAISYA_CD = @KAISYA_CD ORDER BY JIGYOU_CD", rows, "事業所マスタ", PO_ErrMsg)
            If FncVal <> Com01Def.FNC_OK Then Exit Try
            For Each row As DataRow In rows
                ' Only the code, the short name and CNTER are kept. Every other column of the row
                ' is dropped.
                PO_DataList.Add(New gtypJigyou With {.CD = RowStr(row, "JIGYOU_CD"), .RM = RowStr(row, "JIGYOU_RM"), .CNTER = RowInt(row, "CNTER")})
            Next
        Catch exp As Exception
            ' Any exception ends as FNC_NG with the ExpMsg text, including one thrown by Clear on
            ' a Nothing list.
            FncVal = Com01Def.FNC_NG
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return FncVal
    End Function

    Public Structure gtypJigyou
        Public CD As String
        Public RM As String
        Public CNTER As Integer
    End Structure

End Class

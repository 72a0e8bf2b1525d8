''' <summary>担当者マスタ M29_TANTO の読込（会社 FK01.gstrKaiCd のデータのみ）</summary>
Public Class CLS_M29_Tanto

    Public m_Com01 As Com01

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then
            Throw New Exception("CLS_M29_Tanto初期化エラー  PI_Com01がNothingです")
        End If
        m_Com01 = PI_Com01
    End Sub

    ''' <summary>担当者の一覧（コード順）。戻り値 FNC_OK、なし FNC_INV、異常 FNC_NG。</summary>
    Public Function GetTanto(ByRef PO_DataList As List(Of gtypTanto), ByRef PO_ErrMsg As String) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Try
            PO_ErrMsg = ""
            PO_DataList.Clear()
            Dim rows As DataRowCollection = Nothing
            ' This lists all staff of the company in TAN_CD order, whatever their SIYO_KBN.
            FncVal = ReadRows(m_Com01, "SELECT * FROM M29_TANTO WHERE KAISYA_CD = @KAISYA_CD ORDER BY TAN_CD", rows, "担当者マスタ", PO_ErrMsg)
            If FncVal <> Com01Def.FNC_OK Then Exit Try
            For Each row As DataRow In rows
                ' JIGYOU_CD is kept as a bare code because this query joins nothing. TAN_RM is the
                ' same column that CLS_M32_Toksk joins as EIG_TNT_RM for the sales staff name.
                PO_DataList.Add(New gtypTanto With {.CD = RowStr(row, "TAN_CD"), .NM = RowStr(row, "TAN_NM"), .RM = RowStr(row, "TAN_RM"),
                                                    .JIGYOU_CD = RowStr(row, "JIGYOU_CD"), .SIYO_KBN = CType(RowInt(row, "SIYO_KBN"), genmSiyoKbn),
                                                    .CNTER = RowInt(row, "CNTER")})
            Next
        Catch exp As Exception
            ' Any exception ends as FNC_NG, and the message comes from ExpMsg.
            FncVal = Com01Def.FNC_NG
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return FncVal
    End Function

    Public Structure gtypTanto
        Public CD As String
        Public NM As String
        Public RM As String
        Public JIGYOU_CD As String
        Public SIYO_KBN As genmSiyoKbn
        Public CNTER As Integer
    End Structure

End Class

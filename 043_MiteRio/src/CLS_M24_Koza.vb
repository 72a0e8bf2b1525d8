''' <summary>口座マスタ M24_KOZA の読込（会社 FK01.gstrKaiCd のデータのみ）</summary>
Public Class CLS_M24_Koza

    Public m_Com01 As Com01

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then
            Throw New Exception("CLS_M24_Koza初期化エラー  PI_Com01がNothingです")
        End If
        m_Com01 = PI_Com01
    End Sub

    ''' <summary>口座の一覧（コード順）。戻り値 FNC_OK、なし FNC_INV、異常 FNC_NG。</summary>
    Public Function GetKoza(ByRef PO_DataList As List(Of gtypKoza), ByRef PO_ErrMsg As String) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Try
            PO_ErrMsg = ""
            PO_DataList.Clear()
            Dim rows As DataRowCollection = Nothing
            ' Nothing filters on SIYO_KBN, so accounts in every usage state are listed. Callers
            ' that want only accounts in use must filter the list themselves.
            FncVal = ReadRows(m_Com01, "SELECT * FROM M24_KOZA WHERE KAISYA_CD = @KAISYA_CD ORDER BY KOZA_CD", rows, "口座マスタ", PO_ErrMsg)
            If FncVal <> Com01Def.FNC_OK Then Exit Try
            For Each row As DataRow In rows
                ' SIYO_KBN is cast to genmSiyoKbn without checking the stored value.
                PO_DataList.Add(New gtypKoza With {.CD = RowStr(row, "KOZA_CD"), .NM = RowStr(row, "KOZA_NM"),
                                                   .SIYO_KBN = CType(RowInt(row, "SIYO_KBN"), genmSiyoKbn), .CNTER = RowInt(row, "CNTER")})
            Next
        Catch exp As Exception
            ' Any exception, including one from a Nothing list, ends as FNC_NG with the ExpMsg
            ' text.
            FncVal = Com01Def.FNC_NG
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return FncVal
    End Function

    Public Structure gtypKoza
        Public CD As String
        Public NM As String
        Public SIYO_KBN As genmSiyoKbn
        Public CNTER As Integer
    End Structure

End Class

''' <summary>地区マスタ M27_TIKU の読込（会社 FK01.gstrKaiCd のデータのみ）</summary>
Public Class CLS_M27_Tiku

    Public m_Com01 As Com01

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then
            Throw New Exception("CLS_M27_Tiku初期化エラー  PI_Com01がNothingです")
        End If
        m_Com01 = PI_Com01
    End Sub

    ''' <summary>地区の一覧（コード順、CD・NM）。戻り値 FNC_OK、なし FNC_INV、異常 FNC_NG。</summary>
    Public Function GetTiku(ByRef PO_DataList As List(Of MstDef.gtypBnr), ByRef PO_ErrMsg As String) As Integer
        ' The columns are aliased to BNR_CD and BNR_NM so the shared GetBnrList can fill
        ' MstDef.gtypBnr. The third argument is empty because this query has no @KBN, unlike the
        ' customer category lookup.
        Return GetBnrList(m_Com01, "SELECT TIKU_CD AS BNR_CD, TIKU_NM AS BNR_NM, CNTER FROM M27_TIKU WHERE KAISYA_CD = @KAISYA_CD ORDER BY TIKU_CD",
                          "", PO_DataList, "地区マスタ", PO_ErrMsg)
    End Function

End Class

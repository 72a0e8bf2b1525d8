''' <summary>商品分類マスタ M51_HIN_BNR の読込（会社 FK01.gstrKaiCd のデータのみ）</summary>
Public Class CLS_M51_HinBnr

    Public m_Com01 As Com01

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then
            Throw New Exception("CLS_M51_HinBnr初期化エラー  PI_Com01がNothingです")
        End If
        m_Com01 = PI_Com01
    End Sub

    ''' <summary>分類区分 PI_Kbn（"1"～）の分類の一覧（コード順、KBN・CD・NM）。戻り値 FNC_OK、なし FNC_INV、異常 FNC_NG。</summary>
    Public Function GetHinBnr(ByVal PI_Kbn As String, ByRef PO_DataList As List(Of MstDef.gtypBnr), ByRef PO_ErrMsg As String) As Integer
        ' The columns are aliased to BNR_CD and BNR_NM because GetBnrList reads those names.
        ' PI_Kbn binds @KBN, and each returned item gets KBN = PI_Kbn.
        Return GetBnrList(m_Com01, "SELECT HIN_BNR_CD AS BNR_CD, HIN_BNR_NM AS BNR_NM, CNTER FROM M51_HIN_BNR " &
                          "WHERE HIN_BNR_KBN = @KBN AND KAISYA_CD = @KAISYA_CD ORDER BY HIN_BNR_CD", PI_Kbn, PO_DataList, "商品分類マスタ", PO_ErrMsg)
    End Function

End Class

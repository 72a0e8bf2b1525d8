''' <summary>課税区分マスタ M01_KAZEI_HD の読込（会社によらない）</summary>
Public Class CLS_M01_Kazei

    ''' <summary>
    ''' The constructor refuses Nothing, so this connection is set before GetMstLst can run a query
    ''' through it.
    ''' </summary>
    Public m_Com01 As Com01

    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then
            Throw New Exception("CLS_M01_Kazei初期化エラー  PI_Com01がNothingです")
        End If
        m_Com01 = PI_Com01
    End Sub

    ''' <summary>
    ''' 課税区分の一覧（税分類 ZEIBUN 1:売上 2:仕入、課税区分コードの順）。PI_Flg1・PI_Flg2 は呼び出し元の指定で、一覧は変えない。
    ''' 戻り値 FNC_OK、なし FNC_INV（15）、異常 FNC_NG。
    ''' </summary>
    Public Function GetMstLst(ByRef PO_DataList As List(Of gtypKazeiHd), ByVal PI_Flg1 As Boolean, ByRef PO_ErrMsg As String,
                              ByVal PI_Flg2 As Boolean) As Integer
        Dim FncVal As Integer = Com01Def.FNC_NG
        Try
            PO_ErrMsg = ""
            ' The list is cleared before the read, so on FNC_INV or a failure the caller gets an
            ' empty list rather than rows from an earlier call. A Nothing list throws here and
            ' comes back as FNC_NG.
            PO_DataList.Clear()
            Dim rows As DataRowCollection = Nothing
            ' The query has no company condition and no parameters, so every row of M01_KAZEI_HD
            ' is returned, with ZEIBUN 1 rows before ZEIBUN 2 rows.
            FncVal = ReadRows(m_Com01, "SELECT * FROM M01_KAZEI_HD ORDER BY ZEIBUN, KAZEI", rows, "課税区分マスタ", PO_ErrMsg)
            ' Any code from ReadRows other than FNC_OK, including FNC_INV, is returned unchanged
            ' with the list left empty.
            If FncVal <> Com01Def.FNC_OK Then Exit Try
            For Each row As DataRow In rows
                PO_DataList.Add(New gtypKazeiHd With {.KAZEI = RowStr(row, "KAZEI"), .ZEIBUN = RowInt(row, "ZEIBUN"),
                                                      .KAZEI_RM = RowStr(row, "KAZEI_RM"), .ZEIRIT_KBN = RowInt(row, "ZEIRIT_KBN")})
            Next
        Catch exp As Exception
            FncVal = Com01Def.FNC_NG
            PO_ErrMsg = ExpMsg(exp)
        End Try
        Return FncVal
    End Function

    Public Structure gtypKazeiHd
        Public KAZEI As String
        ''' <summary>1:売上 2:仕入</summary>
        Public ZEIBUN As Integer
        Public KAZEI_RM As String
        Public ZEIRIT_KBN As Integer
    End Structure

End Class

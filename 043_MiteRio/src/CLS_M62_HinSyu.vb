''' <summary>品種マスタ M62_HIN_SYU（品種の行の型）</summary>
Public Class CLS_M62_HinSyu

    ''' <summary>
    ''' Value type: assigning it copies all three fields.
    ''' </summary>
    Public Structure gtypHinSyu
        Public CD As String
        Public RM As String
        Public BNR As Integer
    End Structure

End Class

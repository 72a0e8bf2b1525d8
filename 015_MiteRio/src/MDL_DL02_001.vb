Option Explicit On

''' <summary>
''' 出荷指示書の条件。出荷指示書を作る処理はここにない。前回の印刷の有無とプリンタは ini（m_iniKeyInsatuOn、
''' m_iniKeyPrinterNm）に残す。
''' </summary>
Module MDL_DL02_001

    Public Structure Joken
        ''' <summary>
        ''' These are plain fields with no defaults: InsatuOn starts False and PrinterNm starts as
        ''' Nothing.
        ''' </summary>
        Public InsatuOn As Boolean
        Public PrinterNm As String
    End Structure

End Module

''' <summary>税率</summary>
Public Module MDL_FK14

    ''' <summary>
    ''' 課税区分 PI_KazeiCd の、日付 PI_Ymd（yyyyMMdd）に施行されている税率（%）。一覧 PI_List（課税区分と施行日
    ''' ごとの税率）の中で施行日 SEKOU が PI_Ymd 以前の最も新しい行の ZEIRIT。該当がなければ 0。
    ''' </summary>
    Public Function FK14_GetZeirit(ByRef PI_List As List(Of FK01.gtypKazei), ByVal PI_KazeiCd As String, ByVal PI_Ymd As String) As Integer
        Dim cd As String = If(PI_KazeiCd, "").Trim()
        Dim found As Boolean = False
        Dim best As FK01.gtypKazei = Nothing
        For Each k As FK01.gtypKazei In PI_List
            ' Skips rows of other tax classes and rows that take effect after PI_Ymd. Ordinal
            ' comparison orders same-length yyyyMMdd strings by date.
            If If(k.KAZEI, "").Trim() <> cd OrElse String.CompareOrdinal(If(k.SEKOU, ""), If(PI_Ymd, "")) > 0 Then Continue For
            ' The latest qualifying SEKOU wins. For example, with starts 20140401 and 20191001 and
            ' PI_Ymd 20200101, the 20191001 row is chosen.
            If Not found OrElse String.CompareOrdinal(k.SEKOU, best.SEKOU) > 0 Then
                best = k
                found = True
            End If
        Next
        Return If(found, CInt(best.ZEIRIT), 0)
    End Function

End Module

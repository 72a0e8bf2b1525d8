Namespace Lookups

    ''' <summary>
    ''' The rows of the lookup tests: their own masters (codes TLK*) and slips (data numbers
    ''' 980001-980009), a slip of the history table DR.._LOG standing for a deleted one.
    ''' </summary>
    Friend Module LookupRows

        Public Const C_NO1 As Integer = 980001
        Public Const C_NO2 As Integer = 980002
        ''' <summary>A deleted slip: only in the history table, with LOG_FL 4</summary>
        Public Const C_NO_DEL As Integer = 980009

        Public ReadOnly Today As String = Date.Today.ToString("yyyyMMdd")
        Private ReadOnly m_Now As Date = Date.Now

        Private ReadOnly m_Masters As String() = {
            "M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TLKT1', '試験得意先', '試験得', 1)",
            "M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TLKS1', '試験仕入先', '試験仕', 1)",
            "M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TLKH1', '試験商品1', '試験商品1', 1)",
            "M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TLKH2', '試験商品2', '試験商品2', 1)",
            "M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_NM, SOUKO_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'TLKW1', '試験倉庫1', '試験倉庫1', 1)",
            "M24_KOZA (KAISYA_CD, KOZA_CD, KOZA_NM, SIYO_KBN) VALUES (@KAISYA_CD, 'TLKK1', '試験口座', 1)"}

        Public Sub PutMasters()
            RemoveMasters()
            For Each m As String In m_Masters
                DataClasses.Exec("INSERT INTO " & m)
            Next
        End Sub

        Public Sub RemoveMasters()
            For Each m As String In m_Masters
                Dim tbl As String = m.Split(" "c)(0)
                Dim col As String = m.Split("("c, ","c)(2).Trim()
                Dim cd As String = m.Substring(m.IndexOf("'TLK") + 1, 5)
                DataClasses.Exec("DELETE FROM " & tbl & " WHERE " & col & " = @p0 AND KAISYA_CD = @KAISYA_CD", cd)
            Next
        End Sub

        ''' <summary>A row of PI_Tbl, or of its history table as a deleted slip (LOG_FL 4), or with PI_LogFl of another history kind.</summary>
        Public Sub PutRow(ByVal PI_Tbl As String, ByVal PI_LogFl As Integer, ByVal PI_Cols As String, ByVal ParamArray PI_Vals() As Object)
            Dim isLog As Boolean = PI_LogFl <> 0
            Dim tbl As String = If(isLog, "DR" & PI_Tbl.Substring(1) & "_LOG", PI_Tbl)
            Dim vals As New List(Of Object)(PI_Vals)
            vals.Add(m_Now)
            Dim n As String = "@p" & PI_Vals.Length
            DataClasses.Exec("INSERT INTO " & tbl & " (KAISYA_CD, " & PI_Cols & ", TRK_YMD, MNT_YMD, CHG_YMD, INPMAN, CNTER" & If(isLog, ", LOG_FL", "") &
                             ") VALUES (@KAISYA_CD, " & String.Join(", ", Enumerable.Range(0, PI_Vals.Length).Select(Function(i) "@p" & i)) &
                             ", " & n & ", " & n & ", " & n & ", '9999', 0" & If(isLog, ", " & PI_LogFl, "") & ")", vals.ToArray())
        End Sub

        ''' <summary>Takes the test slips (980001-980009) out of the tables and their history tables, as "TABLE KEY_COLUMN".</summary>
        Public Sub RemoveRows(ByVal ParamArray PI_TblKeys() As String)
            For Each tk As String In PI_TblKeys
                Dim a As String() = tk.Split(" "c)
                For Each tbl As String In New String() {a(0), "DR" & a(0).Substring(1) & "_LOG"}
                    DataClasses.Exec("DELETE FROM " & tbl & " WHERE " & a(1) & " BETWEEN @p0 AND @p1 AND KAISYA_CD = @KAISYA_CD", C_NO1, C_NO_DEL)
                Next
            Next
        End Sub

    End Module

End Namespace

Imports System.Data.SqlClient

Namespace DataClasses

    ''' <summary>
    ''' The database side of the data-class tests: one session through FK01 on the stand-in, and
    ''' rows put in and read back with parameters (@p0, @p1, ... and @KAISYA_CD).
    ''' </summary>
    Friend Module DataClassDb

        Sub StartSession()
            If FK01.gcnnMain IsNot Nothing Then Exit Sub
            Dim msg As String = ""
            If FK01.FK01_Initialize(True, msg) <> 0 Then Throw New InvalidOperationException(msg)
            ' The screens the tests open register on a terminal of their own, not on the users' one.
            FK01.gstrTanmatu = "TTEST"
        End Sub

        ''' <summary>Keeps the values of the FK01 session fields named; the Action returned puts them back.</summary>
        Function KeepGlobals(ByVal ParamArray PI_Names() As String) As Action
            Dim flds() As Reflection.FieldInfo = PI_Names.Select(Function(n) GetType(FK01).GetField(n)).ToArray()
            Dim vals() As Object = flds.Select(Function(f) f.GetValue(Nothing)).ToArray()
            Return Sub()
                       For ii As Integer = 0 To flds.Length - 1
                           flds(ii).SetValue(Nothing, vals(ii))
                       Next
                   End Sub
        End Function

        Private Function Prms(ByVal PI_Values() As Object) As SqlParameter()
            Dim lst As New List(Of SqlParameter)
            For ii As Integer = 0 To PI_Values.Length - 1
                lst.Add(New SqlParameter("@p" & ii, If(PI_Values(ii), DBNull.Value)))
            Next
            lst.Add(New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd))
            Return lst.ToArray()
        End Function

        Sub Exec(ByVal PI_Sql As String, ByVal ParamArray PI_Values() As Object)
            If FK01.gcnnMain.RunSql(PI_Sql, 0, Prms(PI_Values)) < 0 Then
                Throw New InvalidOperationException(FK01.gcnnMain.ErrMsg & vbCrLf & PI_Sql)
            End If
        End Sub

        Function Rows(ByVal PI_Sql As String, ByVal ParamArray PI_Values() As Object) As DataTable
            Dim ds As New DataSet
            If FK01.gcnnMain.ExecuteAdapter(PI_Sql, ds, "", Prms(PI_Values)) < 0 Then
                Throw New InvalidOperationException(FK01.gcnnMain.ErrMsg & vbCrLf & PI_Sql)
            End If
            Return ds.Tables(0)
        End Function

        Function Count(ByVal PI_Table As String, ByVal PI_Where As String, ByVal ParamArray PI_Values() As Object) As Integer
            Return CInt(Rows("SELECT COUNT(*) AS CNT FROM " & PI_Table & " WHERE " & PI_Where & " AND KAISYA_CD = @KAISYA_CD", PI_Values).Rows(0)(0))
        End Function

        ''' <summary>A product of the tests: stock kept (ZAIKO_YOUHI 1), with or without lots.</summary>
        Sub PutHin(ByVal PI_HinCd As String, ByVal PI_Lot As Boolean, Optional ByVal PI_HsirTnk As Decimal = 100D, Optional ByVal PI_HuriTnk As Decimal = 150D)
            Exec("DELETE FROM M52_HIN WHERE HIN_CD = @p0 AND KAISYA_CD = @KAISYA_CD", PI_HinCd)
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_RM, LOT_FL, ZAIKO_YOUHI, HSIR_TNK_NUKI, HSIR_TNK_KOMI, HURI_TNK_NUKI, HURI_TNK_KOMI, TRK_YMD, MNT_YMD, INPMAN, CNTER) " &
                 "VALUES (@KAISYA_CD, @p0, @p0, @p0, @p1, 1, @p2, @p2, @p3, @p3, GETDATE(), GETDATE(), '', 0)",
                 PI_HinCd, If(PI_Lot, 1, 0), PI_HsirTnk, PI_HuriTnk)
        End Sub

    End Module

End Namespace

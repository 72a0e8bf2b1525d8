Imports System.IO
Imports MiteRio.Tests.DataClasses

Namespace Masters

    ''' <summary>
    ''' The frame of a master screen test class (M32, M42, M52): the FK01 session on the stand-in
    ''' database, a settings file of the test's own, the program id and settings path put back after
    ''' the test, and the test's rows removed before and after it (<see cref="Cleanup"/>).
    ''' </summary>
    Public MustInherit Class MasterTestsBase
        Implements IDisposable

        Protected ReadOnly m_Ini As String
        Private ReadOnly m_IniOld As String = FK01.gstrMyPgIniFullPath
        Private ReadOnly m_PgIdOld As String = FK01.gstrPgID

        ''' <summary>The settings file is named after the program PI_PgId (M32Tests_….ini).</summary>
        Protected Sub New(ByVal PI_PgId As String)
            m_Ini = Path.Combine(Path.GetTempPath(), PI_PgId & "Tests_" & Guid.NewGuid().ToString("N") & ".ini")
            StartSession()
            Cleanup()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            FK01.gstrMyPgIniFullPath = m_IniOld
            FK01.gstrPgID = m_PgIdOld
            If File.Exists(m_Ini) Then File.Delete(m_Ini)
            Cleanup()
        End Sub

        ''' <summary>Removes the rows of the tests (it runs before the test class's own constructor).</summary>
        Protected MustOverride Sub Cleanup()

        ''' <summary>Runs PI_Body as the staff PI_TanCd with the rights PI_Kyoka on PI_PgId (a row of M30_KENGEN that the class's Cleanup removes), then puts the session's staff back.</summary>
        Protected Shared Sub AsUser(ByVal PI_TanCd As String, ByVal PI_PgId As String, ByVal PI_Kyoka As Integer, ByVal PI_Body As Action)
            Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KYOKA_KBN) VALUES (@KAISYA_CD, @p0, @p1, @p2)", PI_TanCd, PI_PgId, PI_Kyoka)
            Dim inpMan As String = FK01.gstrInpMan
            FK01.gstrInpMan = PI_TanCd
            Try
                PI_Body()
            Finally
                FK01.gstrInpMan = inpMan
            End Try
        End Sub

        ''' <summary>A column of the row of code PI_Cd in the master table PI_Tbl (Nothing when there is no such row)</summary>
        Friend Shared Function MstCol(ByVal PI_Tbl As String, ByVal PI_KeyCol As String, ByVal PI_Cd As String, ByVal PI_Col As String) As Object
            Dim tbl As DataTable = Rows("SELECT " & PI_Col & " FROM " & PI_Tbl & " WHERE " & PI_KeyCol & " = @p0 AND KAISYA_CD = @KAISYA_CD", PI_Cd)
            Return If(tbl.Rows.Count = 0, Nothing, tbl.Rows(0)(0))
        End Function

    End Class

End Namespace

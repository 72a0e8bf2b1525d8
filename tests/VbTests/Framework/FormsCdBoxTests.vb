Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Xunit

Namespace Framework

    ''' <summary>The code box Ctl_GcCdBox checking codes against its master (database through the stand-in).</summary>
    Public Class FormsCdBoxTests

        Private Shared Sub Exec(ByVal PI_Sql As String, ByVal ParamArray PI_Values() As Object)
            DataClasses.StartSession()
            Dim prms As New List(Of SqlParameter) From {New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)}
            For ii As Integer = 0 To PI_Values.Length - 1
                prms.Add(New SqlParameter("@p" & ii, PI_Values(ii)))
            Next
            If FK01.gcnnMain.RunSql(PI_Sql, 0, prms.ToArray()) < 0 Then Throw New InvalidOperationException(FK01.gcnnMain.ErrMsg)
        End Sub

        <Fact>
        Public Sub CdCheckShowsTheNameOfAFoundCodeAndMarksOrClearsAnUnknownOne()
            ' Deleting first means that a row left by an earlier failed run cannot break the
            ' insert.
            Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD = @p0 AND KAISYA_CD = @KAISYA_CD", "ZTCB1")
            Exec("DELETE FROM M35_UNSOU WHERE UNSOU_CD = @p0 AND KAISYA_CD = @KAISYA_CD", "ZTCB2")
            ' SIRSK_RM, SIRSK_NM1 and SIRSK_NM2 hold the values that the three labels must show
            ' after a check.
            Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_NM2, SIRSK_RM, SIYO_KBN) VALUES (@KAISYA_CD, @p0, @p1, @p2, @p3, 1)", "ZTCB1", "仕入先甲", "二行目", "甲")
            Exec("INSERT INTO M35_UNSOU (KAISYA_CD, UNSOU_CD, UNSOU_NM) VALUES (@KAISYA_CD, @p0, @p1)", "ZTCB2", "運送乙")
            Try
                Using box As New Ctl_GcCdBox(), lblRm As New Label(), lblNm1 As New Label(), lblNm2 As New Label()
                    box.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Sirsk
                    box.orgLabelRm = lblRm
                    box.orgLabelNm1 = lblNm1
                    box.orgLabelNm2 = lblNm2
                    Dim normal As Drawing.Color = box.BackColor

                    box.Text = "ZTCB1"
                    box.CdCheck()
                    Assert.Equal("甲", lblRm.Text)
                    Assert.Equal("仕入先甲", lblNm1.Text)
                    Assert.Equal("二行目", lblNm2.Text)
                    Assert.Equal(normal, box.BackColor)

                    ' An unknown code empties the labels and m_Rm, keeps the typed text and marks
                    ' the box with a changed background.
                    box.Text = "ZTCB9"
                    box.CdCheck()
                    Assert.Equal("", lblRm.Text)
                    Assert.Equal("", box.m_Rm)
                    Assert.Equal("ZTCB9", box.Text)
                    Assert.NotEqual(normal, box.BackColor)

                    ' With orgInvalidCdClear set, the same unknown code is removed and the
                    ' background returns to normal.
                    box.orgInvalidCdClear = True
                    box.CdCheck()
                    Assert.Equal("", box.Text)
                    Assert.Equal(normal, box.BackColor)

                    ' A master that FK02 has no search for is read by the lookup's own query.
                    box.orgTargetMaster = Ctl_GcCdBox.CdBoxMstType.Unsou
                    box.Text = "ZTCB2"
                    box.CdCheck()
                    Assert.Equal("運送乙", lblRm.Text)
                End Using
            Finally
                ' Running in Finally removes the rows even when an assertion fails.
                Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD = @p0 AND KAISYA_CD = @KAISYA_CD", "ZTCB1")
                Exec("DELETE FROM M35_UNSOU WHERE UNSOU_CD = @p0 AND KAISYA_CD = @KAISYA_CD", "ZTCB2")
            End Try
        End Sub

    End Class

End Namespace

Imports Xunit
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.Framework

Namespace Masters

    ''' <summary>
    ''' The cases that the customer (M32) and supplier (M42) screen tests share, on rows of both made
    ''' alike: A (its own parent, monthly on the 20th, 青山商事T), B (A is its parent, 井上工業T), C
    ''' (weekly, 上田物産T), staff and collection method Pfx & "01"; the codes all start with Pfx. What
    ''' the two screens name differently (table, columns, words, grid columns) is given by the test class.
    ''' </summary>
    Friend NotInheritable Class PartnerMasterCases(Of TForm As {FRM_COM01_001, New})

        ''' <summary>Opens the screen with the test's settings file</summary>
        Public Open As Func(Of MasterScreen(Of TForm))
        ''' <summary>The head of the test codes (T32)</summary>
        Public Pfx As String
        ''' <summary>The master table (M32_TOKSK); the history table is MR and its number on (MR32_TOKSK_LOG).</summary>
        Public Tbl As String
        ''' <summary>The head of the code and name columns (TOKSK: TOKSK_CD, TOKSK_NM1, TOKSK_RM)</summary>
        Public Head As String
        ''' <summary>The parent code column (SEQSK_CD)</summary>
        Public OyaCol As String
        ''' <summary>The words for a row and its parent in the messages (得意先, 請求先)</summary>
        Public Nm As String
        Public OyaNm As String
        ''' <summary>The panel of the detail view</summary>
        Public DetailPanel As String
        ''' <summary>The box of the new code in the copy dialog of F11</summary>
        Public NewCdBox As String
        ''' <summary>The output dialog of F10 (FRM_M32_002)</summary>
        Public ListDialog As String
        ''' <summary>Grid columns of the list: staff code (its name follows), parent flag, parent code, closing text, closing day 1, its method, the last column</summary>
        Public ColTanto As Integer
        Public ColOyaFl As Integer
        Public ColOyaCd As Integer
        Public ColSime As Integer
        Public ColSimeYmd1 As Integer
        Public ColKaisyuCd1 As Integer
        Public ColLast As Integer

        ''' <summary>A column of the master row of a code (Nothing when there is no such row)</summary>
        Public Function Mst(ByVal PI_Cd As String, ByVal PI_Col As String) As Object
            Return MasterTestsBase.MstCol(Tbl, Head & "_CD", PI_Cd, PI_Col)
        End Function

        ''' <summary>The history rows of a code</summary>
        Private Function LogCount(ByVal PI_Where As String) As Integer
            Return Count("MR" & Tbl.Substring(1) & "_LOG", PI_Where)
        End Function

        ''' <summary>The list view searched for the codes with Pfx, or with PI_Joken as typed when given</summary>
        Public Sub Search(ByVal PI_Scr As MasterScreen(Of TForm), Optional ByVal PI_Joken As String = Nothing)
            If PI_Scr.Ctl(Of Panel)(DetailPanel).Visible Then PI_Scr.Press(Keys.F8)
            PI_Scr.Ctl(Of RadioButton)("radSearchCd").Checked = True
            PI_Scr.Ctl(Of Control)("txtJoken").Text = If(PI_Joken, Pfx)
            PI_Scr.Press(Keys.F1)
        End Sub

        ''' <summary>The detail view shows the stored row B, closing day 20, and waits for a change.</summary>
        Public Shared Sub ShowsTheStoredRow(ByVal PI_Scr As MasterScreen(Of TForm))
            Assert.Equal("20", PI_Scr.Ctl(Of Control)("cboSimeYmd1").Text)
            Assert.Equal("0回", PI_Scr.Ctl(Of Label)("lblCnter").Text)
            Assert.True(PI_Scr.Form.btnF9.Enabled)
            Assert.False(PI_Scr.Form.btnF5.Enabled)
            Assert.Empty(PI_Scr.Messages)
        End Sub

        ''' <summary>F1 without the weekly closings lists A and B, not C; gives A's row.</summary>
        Public Function SearchWithoutWeekly(ByVal PI_Scr As MasterScreen(Of TForm)) As Integer
            PI_Scr.Ctl(Of CheckBox)("chkFindSimeSyu").Checked = False
            Search(PI_Scr)

            Assert.True(PI_Scr.RowOf(Pfx & "A") >= 0)
            Assert.True(PI_Scr.RowOf(Pfx & "B") >= 0)
            Assert.Equal(-1, PI_Scr.RowOf(Pfx & "C"))
            Dim rowA As Integer = PI_Scr.RowOf(Pfx & "A")
            Assert.Equal("青山商事T", PI_Scr.Cell(rowA, 3))
            Return rowA
        End Function

        ''' <summary>
        ''' F1 with the keyword between spaces while the controls refuse a call from another thread, as
        ''' under a debugger: the search runs and the box shows the trimmed keyword.
        ''' </summary>
        Public Sub SearchWritesTheTrimmedKeywordBackOnTheScreensThread()
            Dim check As Boolean = Control.CheckForIllegalCrossThreadCalls
            Control.CheckForIllegalCrossThreadCalls = True
            Try
                Using scr As MasterScreen(Of TForm) = Open()
                    Search(scr, "  " & Pfx & " ")
                    Assert.Empty(scr.Messages)
                    Assert.Equal(Pfx, scr.Ctl(Of Control)("txtJoken").Text)
                    Assert.True(scr.RowOf(Pfx & "B") >= 0)
                End Using
            Finally
                Control.CheckForIllegalCrossThreadCalls = check
            End Try
        End Sub

        ''' <summary>
        ''' F5 of the list writes A's new name, deletes C and adds N with A as its parent, each with its
        ''' history. PI_SimeText, when given, is the closing text N takes from A.
        ''' </summary>
        Public Sub ListSaveWritesTheRowsWithTheirHistory(Optional ByVal PI_SimeText As String = Nothing)
            Using scr As MasterScreen(Of TForm) = Open()
                Search(scr)
                scr.EditCell(scr.RowOf(Pfx & "A"), 3, "青山商事T2")
                scr.Sheet.Cells(scr.RowOf(Pfx & "C"), 1).Value = True

                ' A new row on the blank last row with A as its parent takes A's closing.
                Dim r As Integer = scr.Sheet.RowCount - 1
                scr.EditCell(r, 2, Pfx & "N")
                scr.EditCell(r, 3, "新規" & Nm & "T")
                scr.EditCell(r, ColTanto, Pfx & "01")
                scr.EditCell(r, ColOyaFl, "使用しない")
                scr.EditCell(r, ColOyaCd, Pfx & "A")
                Assert.Equal("田中", scr.Cell(r, ColTanto + 1))
                Assert.Equal("新規" & Nm & "T", scr.Cell(r, 6))
                Assert.Equal("20", scr.Cell(r, ColSimeYmd1))
                Assert.Equal(Pfx & "01", scr.Cell(r, ColKaisyuCd1))
                If PI_SimeText IsNot Nothing Then Assert.Equal(PI_SimeText, scr.Cell(r, ColSime))
                Assert.True(scr.Form.btnF5.Enabled)

                scr.Press(Keys.F5)
                Assert.Empty(scr.Messages)
            End Using

            Assert.Equal("青山商事T2", Mst(Pfx & "A", Head & "_NM1"))
            Assert.Equal(1, CInt(Mst(Pfx & "A", "CNTER")))
            Assert.Null(Mst(Pfx & "C", Head & "_CD"))
            Assert.Equal(0, CInt(Mst(Pfx & "N", "OYA_FL")))
            Assert.Equal(Pfx & "A", Mst(Pfx & "N", OyaCol))
            Assert.Equal(Pfx & "01", Mst(Pfx & "N", "KAISYU_CD1"))
            Assert.Equal("新規" & Nm & "T", Mst(Pfx & "N", Head & "_RM"))
            Assert.Equal(2, LogCount(Head & "_CD = '" & Pfx & "A'"))
            Assert.Equal(1, LogCount(Head & "_CD = '" & Pfx & "C'"))
            Assert.Equal(1, LogCount(Head & "_CD = '" & Pfx & "N'"))
        End Sub

        ''' <summary>
        ''' F5 of the list writes nothing when another changed B after the search, and keeps the list as
        ''' typed. PI_F5StaysOn: F5 is still usable for another try.
        ''' </summary>
        Public Sub ListSaveWritesNothingWhenARowWasChangedByAnother(Optional ByVal PI_F5StaysOn As Boolean = False)
            Using scr As MasterScreen(Of TForm) = Open()
                Search(scr)
                scr.EditCell(scr.RowOf(Pfx & "A"), 3, "変更A")
                scr.EditCell(scr.RowOf(Pfx & "B"), 3, "変更B")
                Exec("UPDATE " & Tbl & " SET CNTER = CNTER + 1 WHERE " & Head & "_CD = '" & Pfx & "B' AND KAISYA_CD = @KAISYA_CD")

                scr.Press(Keys.F5)
                Assert.Contains(scr.Messages, Function(m) m.Contains("他の端末または他の処理から更新処理が行われています") AndAlso m.Contains(Pfx & "B"))
                ' The list stays as typed for another try.
                Assert.Equal("変更A", scr.Cell(scr.RowOf(Pfx & "A"), 3))
                If PI_F5StaysOn Then Assert.True(scr.Form.btnF5.Enabled)
            End Using

            Assert.Equal("青山商事T", Mst(Pfx & "A", Head & "_NM1"))
            Assert.Equal("井上工業T", Mst(Pfx & "B", Head & "_NM1"))
            Assert.Equal(0, LogCount(Head & "_CD IN ('" & Pfx & "A', '" & Pfx & "B')"))
        End Sub

        ''' <summary>
        ''' The first checks of F5 on a new list row: the name is needed, and a registered code is
        ''' refused. Gives the row; the screen stays open for the test's own checks.
        ''' </summary>
        Public Function ListSaveChecksNameAndCode(ByVal PI_Scr As MasterScreen(Of TForm)) As Integer
            Search(PI_Scr)
            Dim r As Integer = PI_Scr.Sheet.RowCount - 1
            PI_Scr.EditCell(r, 2, Pfx & "N")
            PI_Scr.Press(Keys.F5)
            Assert.Equal(Nm & "名を入力して下さい。", PI_Scr.Messages.Last())

            PI_Scr.EditCell(r, 2, Pfx & "A")
            PI_Scr.EditCell(r, 3, "重複T")
            PI_Scr.EditCell(r, ColTanto, Pfx & "01")
            PI_Scr.Press(Keys.F5)
            Assert.StartsWith("指定されたｺｰﾄﾞは既に登録されています。", PI_Scr.Messages.Last())
            Return r
        End Function

        ''' <summary>A new code D opened in the detail view, named 江藤製作所T with staff Pfx & "01"</summary>
        Public Sub NewInTheDetail(ByVal PI_Scr As MasterScreen(Of TForm))
            PI_Scr.LoadDetail(Pfx & "D")
            Assert.Equal("新規", PI_Scr.Ctl(Of Label)("lblMode").Text)
            Assert.True(PI_Scr.Form.btnF5.Enabled)
            PI_Scr.Ctl(Of Control)("txtNm1").Text = "江藤製作所T"
            PI_Scr.Run("txtKobetuNm1_Validated", Nothing, EventArgs.Empty)
            Dim tanto As Ctl_GcCdBox = PI_Scr.Ctl(Of Ctl_GcCdBox)("txtEigTntCd")
            tanto.Text = Pfx & "01"
            tanto.CdCheck()
        End Sub

        ''' <summary>F6 discards the changed list only when the user confirms it.</summary>
        Public Sub DiscardsTheListOnlyWhenConfirmed()
            Using scr As MasterScreen(Of TForm) = Open()
                Search(scr)
                Dim a As Integer = scr.RowOf(Pfx & "A")
                scr.EditCell(a, 3, "捨てる名前")

                scr.Answer(DialogResult.No)
                scr.Press(Keys.F6)
                Assert.Equal("表示内容を破棄してよろしいですか？", scr.Messages.Last())
                Assert.Equal("捨てる名前", scr.Cell(a, 3))

                scr.Press(Keys.F6)
                Assert.Equal(1, scr.Sheet.RowCount)
                Assert.Equal("", scr.Cell(0, 2))
                Assert.False(scr.Form.btnF5.Enabled)
            End Using
            Assert.Equal("青山商事T", Mst(Pfx & "A", Head & "_NM1"))
        End Sub

        ''' <summary>F8 shows the current list row (C) in the detail view and goes back to the list.</summary>
        Public Sub TogglesBetweenTheListAndTheCurrentRowsDetail()
            Using scr As MasterScreen(Of TForm) = Open()
                Search(scr)
                Assert.True(scr.Ctl(Of Panel)("pnl1").Visible)
                Assert.Equal("個別表示", scr.Form.btnF8.Text)
                scr.Run("ShowEditor", scr.RowOf(Pfx & "C"), 3)

                scr.Press(Keys.F8)
                Assert.True(scr.Ctl(Of Panel)(DetailPanel).Visible)
                Assert.Equal("一覧表示", scr.Form.btnF8.Text)
                Assert.Equal("上田物産T", scr.Ctl(Of Control)("txtNm1").Text)
                Assert.True(scr.Ctl(Of RadioButton)("radSimeSyu").Checked)

                scr.Press(Keys.F8)
                Assert.True(scr.Ctl(Of Panel)("pnl1").Visible)
            End Using
        End Sub

        ''' <summary>F9 deletes the shown row C after confirmation, with its history; A, the parent of B, stays.</summary>
        Public Sub DeletesTheShownRowAfterConfirmation()
            Using scr As MasterScreen(Of TForm) = Open()
                scr.LoadDetail(Pfx & "C")
                scr.Answer(DialogResult.No)
                scr.Press(Keys.F9)
                Assert.Equal("表示中の" & Nm & "を削除してもよろしいですか？", scr.Messages.Last())
                Assert.NotNull(Mst(Pfx & "C", Head & "_CD"))

                scr.Press(Keys.F9)
                Assert.Equal(2, scr.Messages.Count)
                Assert.Equal("", scr.Ctl(Of Control)("txtCd").Text)

                ' A parent of another row stays.
                scr.LoadDetail(Pfx & "A")
                scr.Press(Keys.F9)
                Assert.StartsWith("この" & Nm & "は他の" & Nm & "の" & OyaNm & "に指定されているため削除できません", scr.Messages.Last())
            End Using
            Assert.Null(Mst(Pfx & "C", Head & "_CD"))
            Assert.Equal(1, LogCount(Head & "_CD = '" & Pfx & "C'"))
            Assert.NotNull(Mst(Pfx & "A", Head & "_CD"))
        End Sub

        ''' <summary>
        ''' F10 with the code range A to B: PI_Output presses the buttons of the output dialog, whose
        ''' preview is kept and closed. The preview lists A and B, not C; gives its rows joined as text.
        ''' </summary>
        Public Function PrintsTheListOfTheCodeRange(ByVal PI_Scr As MasterScreen(Of TForm), ByVal PI_Output As Action(Of Form)) As String
            Dim pages As DataTable = Nothing
            PI_Scr.OnDialog(Of Form)(
                Sub(dlg)
                    Assert.Equal(ListDialog, dlg.Name)
                    MasterScreen(Of TForm).DlgCtl(Of Control)(dlg, "txtCdFr").Text = Pfx & "A"
                    MasterScreen(Of TForm).DlgCtl(Of Control)(dlg, "txtCdTo").Text = Pfx & "B"
                    PI_Scr.OnDialog(Of FRM_COM01_Preview)(
                        Sub(prv)
                            pages = CType(MasterScreen(Of TForm).DlgCtl(Of DataGridView)(prv, "dgvPage").DataSource, DataTable).Copy()
                            prv.Close()
                        End Sub)
                    PI_Output(dlg)
                    dlg.Close()
                End Sub)
            PI_Scr.Press(Keys.F10)

            Dim text As String = String.Join("|", pages.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",", r.ItemArray)))
            Assert.Contains(Nm & "一覧表", text)
            Assert.Contains(Pfx & "A,青山商事T", text)
            Assert.Contains(Pfx & "B,井上工業T", text)
            Assert.DoesNotContain(Pfx & "C", text)
            Return text
        End Function

        ''' <summary>
        ''' F11 copies A's list row onto the blank last row, and in the detail view A to the new code E
        ''' that F5 then adds. PI_F6Asks: the F6 after the list copy asked its one question.
        ''' </summary>
        Public Sub CopiesTheListRowAndTheDetailToANewCode(Optional ByVal PI_F6Asks As Boolean = False)
            Using scr As MasterScreen(Of TForm) = Open()
                Search(scr)
                Dim a As Integer = scr.RowOf(Pfx & "A")
                Dim last As Integer = scr.Sheet.RowCount - 1
                scr.Run("ShowEditor", a, 3)
                scr.Press(Keys.F11)
                Assert.Equal(Pfx & "A", scr.Cell(last, 2))
                Assert.Equal("青山商事T", scr.Cell(last, 3))
                Assert.Equal(scr.Cell(a, ColSime), scr.Cell(last, ColSime))
                Assert.Equal("", scr.Cell(last, ColLast))
                Assert.Equal(last + 2, scr.Sheet.RowCount)
                Assert.True(scr.Form.btnF5.Enabled)
                scr.Press(Keys.F6)
                If PI_F6Asks Then Assert.Equal(New String() {"表示内容を破棄してよろしいですか？"}, scr.Messages.ToArray())

                scr.Press(Keys.F8)
                scr.LoadDetail(Pfx & "A")
                scr.OnDialog(Of Form)(
                    Sub(dlg)
                        Dim cd As Control = MasterScreen(Of TForm).DlgCtl(Of Control)(dlg, NewCdBox)
                        Assert.Equal(Pfx & "A", cd.Text)
                        cd.Text = Pfx & "E"
                        MasterScreen(Of TForm).DlgCtl(Of Button)(dlg, "btnOK").PerformClick()
                    End Sub)
                scr.Press(Keys.F11)
                Assert.Equal("新規", scr.Ctl(Of Label)("lblMode").Text)
                Assert.Equal(Pfx & "E", scr.Ctl(Of Control)("txtCd").Text)
                Assert.Equal("0回", scr.Ctl(Of Label)("lblCnter").Text)
                scr.Press(Keys.F5)
                Assert.Equal(1, scr.Messages.Count)
            End Using
            Assert.Equal("青山商事T", Mst(Pfx & "E", Head & "_NM1"))
            Assert.Equal(20, CInt(Mst(Pfx & "E", "SIME_YMD1")))
            Assert.Equal(Pfx & "E", Mst(Pfx & "E", OyaCol))
        End Sub

    End Class

End Namespace

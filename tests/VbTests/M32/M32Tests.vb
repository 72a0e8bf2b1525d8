Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.DataClasses

Namespace M32

    ''' <summary>
    ''' 得意先登録 M32 on the stand-in database, driven through its keys and handlers: start and
    ''' detail load, F1 search, list and detail save (F5) with the checks and the lock on a row
    ''' changed by another, F6, F8, F9, F10 output, F11 copy, the closing-type dialog of column 27,
    ''' the column lookups, 予定確認 and closing with unsaved input. Rows: customers T32A (its own
    ''' billing customer, monthly on the 20th), T32B (billed to T32A), T32C (weekly); office T32,
    ''' staff T3201, collection methods T3201 (transfer) and T3202 (account debit); customers
    ''' added by the tests start with T32.
    ''' </summary>
    Public Class M32Tests
        Implements IDisposable

        Private ReadOnly m_Ini As String = Path.Combine(Path.GetTempPath(), "M32Tests_" & Guid.NewGuid().ToString("N") & ".ini")
        Private ReadOnly m_IniOld As String = FK01.gstrMyPgIniFullPath
        Private ReadOnly m_PgIdOld As String = FK01.gstrPgID

        Public Sub New()
            StartSession()
            Cleanup()
            Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@KAISYA_CD, 'T32', N'本社T')")
            Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'T3201', N'田中一郎', N'田中', 1)")
            Exec("INSERT INTO M23_KAISYU (KAISYA_CD, KAISYU_CD, GYO_NO, KAISYU_NM, KAISYU_SYU_FL_1) VALUES " &
                 "(@KAISYA_CD, 'T3201', 1, N'翌月末振込', 0), (@KAISYA_CD, 'T3202', 1, N'口座振替', 1)")
            PutToksk("T32A", "青山商事T", 1, "T32A", FKDef.genmSimeType.Tuki, 20)
            PutToksk("T32B", "井上工業T", 0, "T32A", FKDef.genmSimeType.Tuki, 20)
            PutToksk("T32C", "上田物産T", 1, "T32C", FKDef.genmSimeType.Syu, 95)
            Exec("INSERT INTO R13_KAISYU_YOTEI (KAISYA_CD, SEQSK_CD, SIME_YMD, YOTEI_YMD, KAISYU_CD, YOTEI_KIN) VALUES " &
                 "(@KAISYA_CD, 'T32A', '20260120', '20260228', 'T3201', 125000)")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            FK01.gstrMyPgIniFullPath = m_IniOld
            FK01.gstrPgID = m_PgIdOld
            If File.Exists(m_Ini) Then File.Delete(m_Ini)
            Cleanup()
        End Sub

        Private Sub Cleanup()
            For Each tbl As String In New String() {"M32_TOKSK", "MR32_TOKSK_LOG"}
                Exec("DELETE FROM " & tbl & " WHERE TOKSK_CD LIKE 'T32%' AND KAISYA_CD = @KAISYA_CD")
            Next
            Exec("DELETE FROM R13_KAISYU_YOTEI WHERE SEQSK_CD LIKE 'T32%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD = 'T32' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M29_TANTO WHERE TAN_CD = 'T3201' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M23_KAISYU WHERE KAISYU_CD LIKE 'T32%' AND KAISYA_CD = @KAISYA_CD")
        End Sub

        ''' <summary>A customer of the tests (office T32, staff T3201, collection T3201, taxes per slip)</summary>
        Private Sub PutToksk(ByVal PI_Cd As String, ByVal PI_Nm As String, ByVal PI_OyaFl As Integer, ByVal PI_SeqskCd As String,
                             ByVal PI_SimeType As Integer, ByVal PI_SimeYmd1 As Integer)
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, TOKSK_KM, EIG_TNT_CD, JIGYOU_CD, OYA_FL, SEQSK_CD, " &
                 "SIME_TYPE, SIME_YMD1, KAISYU_CD1, TAX_PROC_FL, TKA_KAKE_RATE, NHN_PRN_FL, SEK_PRN_FL, SIYO_KBN, JIDO_HIKI_KOZA_FL, " &
                 "JIDO_KOZA_SYU, TUKA_CD, TRK_YMD, MNT_YMD, INPMAN, CNTER) VALUES (@KAISYA_CD, @p0, @p1, @p1, '', 'T3201', 'T32', @p2, @p3, " &
                 "@p4, @p5, 'T3201', 1, 100, 1, 1, 1, 1, 1, 'JPY', GETDATE(), GETDATE(), '9999', 0)",
                 PI_Cd, PI_Nm, PI_OyaFl, PI_SeqskCd, PI_SimeType, PI_SimeYmd1)
        End Sub

        Private Function Toksk(ByVal PI_Cd As String, ByVal PI_Col As String) As Object
            Dim tbl As DataTable = Rows("SELECT " & PI_Col & " FROM M32_TOKSK WHERE TOKSK_CD = @p0 AND KAISYA_CD = @KAISYA_CD", PI_Cd)
            Return If(tbl.Rows.Count = 0, Nothing, tbl.Rows(0)(0))
        End Function

        Private Function Open() As M32Screen
            Return New M32Screen(m_Ini)
        End Function

        ''' <summary>The list view searched for codes containing T32</summary>
        Private Shared Sub SearchT32(ByVal PI_Scr As M32Screen)
            If PI_Scr.Ctl(Of Panel)("_detailPanel").Visible Then PI_Scr.Press(Keys.F8)
            PI_Scr.Ctl(Of RadioButton)("radSearchCd").Checked = True
            PI_Scr.Ctl(Of Control)("txtJoken").Text = "T32"
            PI_Scr.Press(Keys.F1)
        End Sub

        <Fact>
        Public Sub StartsInTheDetailViewAndLoadsACustomerByItsCode()
            Using scr As M32Screen = Open()
                Assert.True(scr.Ctl(Of Panel)("_detailPanel").Visible)
                Assert.False(scr.Ctl(Of Panel)("pnlKobetuBody").Visible)

                scr.LoadDetail("T32B")
                Assert.Equal("修正", scr.Ctl(Of Label)("lblMode").Text)
                Assert.Equal("井上工業T", scr.Ctl(Of Control)("txtNm1").Text)
                Assert.False(scr.Ctl(Of CheckBox)("ParentCheck").Checked)
                Assert.Equal("T32A", scr.Ctl(Of Control)("BillingCustomerCodeBox").Text)
                ' A customer billed to another takes its closing from it and cannot change it.
                Assert.True(scr.Ctl(Of Ctl_GcColorCombo)("cboSimeYmd1").ReadOnly)
                Assert.False(scr.Ctl(Of RadioButton)("radSimeTuki").Enabled)
                Assert.Equal("20", scr.Ctl(Of Control)("cboSimeYmd1").Text)
                Assert.Equal("本社T", scr.Ctl(Of Control)("_businessCombo").Text)
                Assert.Equal("0回", scr.Ctl(Of Label)("lblCnter").Text)
                Assert.True(scr.Form.btnF9.Enabled)
                Assert.False(scr.Form.btnF5.Enabled)
                Assert.Empty(scr.Messages)
            End Using
        End Sub

        <Fact>
        Public Sub F1SearchListsTheCustomersOfTheConditions()
            Using scr As M32Screen = Open()
                scr.Ctl(Of CheckBox)("chkFindSimeSyu").Checked = False
                SearchT32(scr)

                Assert.True(scr.RowOf("T32A") >= 0)
                Assert.True(scr.RowOf("T32B") >= 0)
                Assert.Equal(-1, scr.RowOf("T32C"))
                Dim rowA As Integer = scr.RowOf("T32A")
                Assert.Equal("青山商事T", scr.Cell(rowA, 3))
                Assert.Equal("月締 締１=20日締め 回収方法:T3201", scr.Cell(rowA, 27))
                Assert.Equal("使用する", scr.Cell(rowA, 23))
                Assert.Equal("田中", scr.Cell(rowA, 19))
                ' Billing-dependent cells are open on a billing customer and shut on a customer billed to another.
                Assert.False(scr.Sheet.Cells(rowA, 27).Locked)
                Assert.True(scr.Sheet.Cells(scr.RowOf("T32B"), 27).Locked)
                Assert.False(scr.Sheet.Cells(scr.RowOf("T32B"), 24).Locked)
                Assert.Equal("", scr.Cell(scr.Sheet.RowCount - 1, 2))

                ' 税計算なし selects the customers without tax calculation.
                Exec("UPDATE M32_TOKSK SET TAX_PROC_FL = @p0 WHERE TOKSK_CD = 'T32B' AND KAISYA_CD = @KAISYA_CD", CInt(FKDef.genmTaxProcFl.Nasi))
                scr.Press(Keys.F1)
                Assert.Equal("税計算なし", scr.Cell(scr.RowOf("T32B"), 73))
                scr.Ctl(Of CheckBox)("chkFindTaxProcNasi").Checked = False
                scr.Press(Keys.F1)
                Assert.Equal(-1, scr.RowOf("T32B"))
                Assert.True(scr.RowOf("T32A") >= 0)
                Assert.Empty(scr.Messages)
            End Using
        End Sub

        <Fact>
        Public Sub F5SavesTheListsAddedChangedAndDeletedRowsWithTheirHistory()
            Using scr As M32Screen = Open()
                SearchT32(scr)
                scr.EditCell(scr.RowOf("T32A"), 3, "青山商事T2")
                scr.Sheet.Cells(scr.RowOf("T32C"), 1).Value = True

                ' A new customer on the blank last row billed to T32A takes T32A's closing.
                Dim r As Integer = scr.Sheet.RowCount - 1
                scr.EditCell(r, 2, "T32N")
                scr.EditCell(r, 3, "新規得意先T")
                scr.EditCell(r, 18, "T3201")
                scr.EditCell(r, 23, "使用しない")
                scr.EditCell(r, 24, "T32A")
                Assert.Equal("田中", scr.Cell(r, 19))
                Assert.Equal("新規得意先T", scr.Cell(r, 6))
                Assert.Equal("20", scr.Cell(r, 30))
                Assert.Equal("T3201", scr.Cell(r, 31))
                Assert.Equal("月締 締１=20日締め 回収方法:T3201", scr.Cell(r, 27))
                Assert.True(scr.Form.btnF5.Enabled)

                scr.Press(Keys.F5)
                Assert.Empty(scr.Messages)
            End Using

            Assert.Equal("青山商事T2", Toksk("T32A", "TOKSK_NM1"))
            Assert.Equal(1, CInt(Toksk("T32A", "CNTER")))
            Assert.Null(Toksk("T32C", "TOKSK_CD"))
            Assert.Equal(0, CInt(Toksk("T32N", "OYA_FL")))
            Assert.Equal("T32A", Toksk("T32N", "SEQSK_CD"))
            Assert.Equal("T3201", Toksk("T32N", "KAISYU_CD1"))
            Assert.Equal("新規得意先T", Toksk("T32N", "TOKSK_RM"))
            Assert.Equal(2, Count("MR32_TOKSK_LOG", "TOKSK_CD = 'T32A'"))
            Assert.Equal(1, Count("MR32_TOKSK_LOG", "TOKSK_CD = 'T32C'"))
            Assert.Equal(1, Count("MR32_TOKSK_LOG", "TOKSK_CD = 'T32N'"))
        End Sub

        <Fact>
        Public Sub F5WritesNothingWhenARowWasChangedByAnother()
            Using scr As M32Screen = Open()
                SearchT32(scr)
                scr.EditCell(scr.RowOf("T32A"), 3, "変更A")
                scr.EditCell(scr.RowOf("T32B"), 3, "変更B")
                Exec("UPDATE M32_TOKSK SET CNTER = CNTER + 1 WHERE TOKSK_CD = 'T32B' AND KAISYA_CD = @KAISYA_CD")

                scr.Press(Keys.F5)
                Assert.Contains(scr.Messages, Function(m) m.Contains("他の端末または他の処理から更新処理が行われています") AndAlso m.Contains("T32B"))
                ' The list stays as typed for another try.
                Assert.Equal("変更A", scr.Cell(scr.RowOf("T32A"), 3))
                Assert.True(scr.Form.btnF5.Enabled)
            End Using

            Assert.Equal("青山商事T", Toksk("T32A", "TOKSK_NM1"))
            Assert.Equal("井上工業T", Toksk("T32B", "TOKSK_NM1"))
            Assert.Equal(0, Count("MR32_TOKSK_LOG", "TOKSK_CD IN ('T32A', 'T32B')"))
        End Sub

        <Fact>
        Public Sub F5ChecksTheListRowsBeforeWriting()
            Using scr As M32Screen = Open()
                SearchT32(scr)
                Dim r As Integer = scr.Sheet.RowCount - 1
                scr.EditCell(r, 2, "T32N")
                scr.Press(Keys.F5)
                Assert.Equal("得意先名を入力して下さい。", scr.Messages.Last())

                scr.EditCell(r, 2, "T32A")
                scr.EditCell(r, 3, "重複T")
                scr.EditCell(r, 18, "T3201")
                scr.Press(Keys.F5)
                Assert.StartsWith("指定されたｺｰﾄﾞは既に登録されています。", scr.Messages.Last())

                ' A code differing only in letter case from a registered one is refused too.
                scr.EditCell(r, 2, "t32a")
                scr.Press(Keys.F5)
                Assert.Equal("大文字・小文字違いの同じコードが登録済みのため、このコードは登録できません", scr.Messages.Last())

                ' A billing customer may not stop billing while another customer is billed to it.
                scr.Sheet.Cells(r, 1).Value = True
                scr.EditCell(scr.RowOf("T32A"), 23, "使用しない")
                scr.EditCell(scr.RowOf("T32A"), 24, "T32C")
                scr.Press(Keys.F5)
                Assert.StartsWith("この得意先は" & vbCrLf & "T32B 井上工業T", scr.Messages.Last())
                Assert.Equal(4, scr.Messages.Count)
            End Using
            Assert.Equal(1, CInt(Toksk("T32A", "OYA_FL")))
            Assert.Null(Toksk("t32a", "TOKSK_CD"))
        End Sub

        <Fact>
        Public Sub F5AddsTheCustomerEnteredInTheDetailViewAfterItsChecks()
            Using scr As M32Screen = Open()
                scr.LoadDetail("T32D")
                Assert.Equal("新規", scr.Ctl(Of Label)("lblMode").Text)
                Assert.True(scr.Form.btnF5.Enabled)
                scr.Ctl(Of Control)("txtNm1").Text = "江藤製作所T"
                scr.Run("txtKobetuNm1_Validated", Nothing, EventArgs.Empty)
                Dim tanto As Ctl_GcCdBox = scr.Ctl(Of Ctl_GcCdBox)("txtEigTntCd")
                tanto.Text = "T3201"
                tanto.CdCheck()
                FK04_GetComboSelectIndex(scr.Ctl(Of Ctl_GcColorCombo)("cboSimeYmd1"), "25", True, 0, 1)

                scr.Press(Keys.F5)
                Assert.Equal("締日１の回収方法を指定してください", scr.Messages.Last())

                ' An account-debit customer needs a collection method of the kind 口振.
                scr.Ctl(Of Control)("txtKaisyuCd1").Text = "T3201"
                scr.Ctl(Of CheckBox)("AutoDebitRequiredCheck").Checked = True
                scr.Ctl(Of RadioButton)("radJidoHikiKozaFl_KozaCd").Checked = True
                scr.Ctl(Of Control)("BankAccountCodeBox").Text = "T32K"
                scr.Press(Keys.F5)
                Assert.Equal("振替依頼する得意先の場合、回収種別が「口振」の回収方法コードを指定してください", scr.Messages.Last())

                scr.Ctl(Of Control)("txtKaisyuCd1").Text = "T3202"
                scr.Press(Keys.F5)
                Assert.Equal(2, scr.Messages.Count)
                Assert.Equal("", scr.Ctl(Of Control)("txtCd").Text)
            End Using

            Assert.Equal("江藤製作所T", Toksk("T32D", "TOKSK_RM"))
            Assert.Equal(1, CInt(Toksk("T32D", "OYA_FL")))
            Assert.Equal("T32D", Toksk("T32D", "SEQSK_CD"))
            Assert.Equal(25, CInt(Toksk("T32D", "SIME_YMD1")))
            Assert.Equal("T3202", Toksk("T32D", "KAISYU_CD1"))
            Assert.Equal(1, CInt(Toksk("T32D", "JIDO_HIKI_YOUHI")))
            Assert.Equal(0, CInt(Toksk("T32D", "JIDO_HIKI_KOZA_FL")))
            Assert.Equal(100, CInt(Toksk("T32D", "TKA_KAKE_RATE")))
            Assert.Equal(CInt(FKDef.genmNhnPrnFl.Common), CInt(Toksk("T32D", "NHN_PRN_FL")))
            Assert.Equal(1, CInt(Toksk("T32D", "SIYO_KBN")))
            Assert.Equal(1, Count("MR32_TOKSK_LOG", "TOKSK_CD = 'T32D'"))
        End Sub

        <Fact>
        Public Sub F6DiscardsTheListOnlyWhenConfirmed()
            Using scr As M32Screen = Open()
                SearchT32(scr)
                Dim a As Integer = scr.RowOf("T32A")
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
            Assert.Equal("青山商事T", Toksk("T32A", "TOKSK_NM1"))
        End Sub

        <Fact>
        Public Sub F8TogglesBetweenTheListAndTheCurrentRowsDetail()
            Using scr As M32Screen = Open()
                SearchT32(scr)
                Assert.True(scr.Ctl(Of Panel)("pnl1").Visible)
                Assert.Equal("個別表示", scr.Form.btnF8.Text)
                scr.Run("ShowEditor", scr.RowOf("T32C"), 3)

                scr.Press(Keys.F8)
                Assert.True(scr.Ctl(Of Panel)("_detailPanel").Visible)
                Assert.Equal("一覧表示", scr.Form.btnF8.Text)
                Assert.Equal("上田物産T", scr.Ctl(Of Control)("txtNm1").Text)
                Assert.True(scr.Ctl(Of RadioButton)("radSimeSyu").Checked)

                scr.Press(Keys.F8)
                Assert.True(scr.Ctl(Of Panel)("pnl1").Visible)
            End Using
        End Sub

        <Fact>
        Public Sub F9DeletesTheShownCustomerAfterConfirmation()
            Using scr As M32Screen = Open()
                scr.LoadDetail("T32C")
                scr.Answer(DialogResult.No)
                scr.Press(Keys.F9)
                Assert.Equal("表示中の得意先を削除してもよろしいですか？", scr.Messages.Last())
                Assert.NotNull(Toksk("T32C", "TOKSK_CD"))

                scr.Press(Keys.F9)
                Assert.Equal(2, scr.Messages.Count)
                Assert.Equal("", scr.Ctl(Of Control)("txtCd").Text)

                ' A billing customer that another customer is billed to stays.
                scr.LoadDetail("T32A")
                scr.Press(Keys.F9)
                Assert.StartsWith("この得意先は他の得意先の請求先に指定されているため削除できません", scr.Messages.Last())
            End Using
            Assert.Null(Toksk("T32C", "TOKSK_CD"))
            Assert.Equal(1, Count("MR32_TOKSK_LOG", "TOKSK_CD = 'T32C'"))
            Assert.NotNull(Toksk("T32A", "TOKSK_CD"))
        End Sub

        <Fact>
        Public Sub F10PrintsAndWritesTheCustomerListOfTheCodeRange()
            Dim pages As DataTable = Nothing
            Dim csv As String = Path.Combine(Path.GetTempPath(), "M32Tests_" & Guid.NewGuid().ToString("N") & ".csv")
            Using scr As M32Screen = Open()
                scr.OnDialog(Of Form)(
                    Sub(dlg)
                        Assert.Equal("FRM_M32_002", dlg.Name)
                        M32Screen.DlgCtl(Of Control)(dlg, "txtCdFr").Text = "T32A"
                        M32Screen.DlgCtl(Of Control)(dlg, "txtCdTo").Text = "T32B"
                        scr.OnDialog(Of FRM_COM01_Preview)(
                            Sub(prv)
                                pages = CType(M32Screen.DlgCtl(Of DataGridView)(prv, "dgvPage").DataSource, DataTable).Copy()
                                prv.Close()
                            End Sub)
                        M32Screen.DlgCtl(Of Button)(dlg, "btnJikkou").PerformClick()
                        M32Screen.DlgCtl(Of RadioButton)(dlg, "radText").Checked = True
                        M32Screen.DlgCtl(Of Control)(dlg, "txtFilePath").Text = csv
                        M32Screen.DlgCtl(Of Button)(dlg, "btnJikkou").PerformClick()
                        dlg.Close()
                    End Sub)
                scr.Press(Keys.F10)
                Assert.Equal(New String() {"出力しました：" & csv}, scr.Messages.ToArray())
                Assert.True(scr.Form.btnF10.Enabled)
            End Using

            Dim text As String = String.Join("|", pages.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",", r.ItemArray)))
            Assert.Contains("得意先一覧表", text)
            Assert.Contains("T32A,青山商事T", text)
            Assert.Contains("T32B,井上工業T", text)
            Assert.DoesNotContain("T32C", text)
            Dim lines() As String = File.ReadAllLines(csv, System.Text.Encoding.GetEncoding("shift_jis"))
            File.Delete(csv)
            Assert.Equal(3, lines.Length)
            Assert.StartsWith("T32B,井上工業T,,井上工業T,", lines(2))
            Assert.EndsWith(",T32A,月締 20日,使用する", lines(2))
        End Sub

        <Fact>
        Public Sub F11CopiesTheListRowAndTheDetailToANewCode()
            Using scr As M32Screen = Open()
                SearchT32(scr)
                Dim a As Integer = scr.RowOf("T32A")
                Dim last As Integer = scr.Sheet.RowCount - 1
                scr.Run("ShowEditor", a, 3)
                scr.Press(Keys.F11)
                Assert.Equal("T32A", scr.Cell(last, 2))
                Assert.Equal("青山商事T", scr.Cell(last, 3))
                Assert.Equal(scr.Cell(a, 27), scr.Cell(last, 27))
                Assert.Equal("", scr.Cell(last, 115))
                Assert.Equal(last + 2, scr.Sheet.RowCount)
                Assert.True(scr.Form.btnF5.Enabled)
                scr.Press(Keys.F6)
                Assert.Equal(New String() {"表示内容を破棄してよろしいですか？"}, scr.Messages.ToArray())

                scr.Press(Keys.F8)
                scr.LoadDetail("T32A")
                scr.OnDialog(Of Form)(
                    Sub(dlg)
                        Dim cd As Control = M32Screen.DlgCtl(Of Control)(dlg, "txtNewTokskCd")
                        Assert.Equal("T32A", cd.Text)
                        cd.Text = "T32E"
                        M32Screen.DlgCtl(Of Button)(dlg, "btnOK").PerformClick()
                    End Sub)
                scr.Press(Keys.F11)
                Assert.Equal("新規", scr.Ctl(Of Label)("lblMode").Text)
                Assert.Equal("T32E", scr.Ctl(Of Control)("txtCd").Text)
                Assert.Equal("0回", scr.Ctl(Of Label)("lblCnter").Text)
                scr.Press(Keys.F5)
                Assert.Equal(1, scr.Messages.Count)
            End Using
            Assert.Equal("青山商事T", Toksk("T32E", "TOKSK_NM1"))
            Assert.Equal(20, CInt(Toksk("T32E", "SIME_YMD1")))
            Assert.Equal("T32E", Toksk("T32E", "SEQSK_CD"))
        End Sub

        <Fact>
        Public Sub ClosingTypeDialogOfColumn27WritesTheRowsClosingBack()
            Using scr As M32Screen = Open()
                SearchT32(scr)
                Dim a As Integer = scr.RowOf("T32A")
                scr.OnDialog(Of FRM_M32_003)(
                    Sub(dlg)
                        Assert.Equal("20", M32Screen.DlgCtl(Of Control)(dlg, "cboSimeYmd1").Text)
                        Assert.Equal("T3201", M32Screen.DlgCtl(Of Control)(dlg, "txtKaisyuCd1").Text)
                        M32Screen.DlgCtl(Of RadioButton)(dlg, "radSimeSyu").Checked = True
                        FK04_GetComboSelectIndex(M32Screen.DlgCtl(Of Ctl_GcColorCombo)(dlg, "cboSimeYmd1"), "93", True, 0, 1)
                        ' A weekly closing still needs its collection method.
                        M32Screen.DlgCtl(Of Button)(dlg, "btnOK").PerformClick()
                        M32Screen.DlgCtl(Of Control)(dlg, "txtKaisyuCd1").Text = "T3201"
                        M32Screen.DlgCtl(Of Button)(dlg, "btnOK").PerformClick()
                    End Sub)
                scr.Run("ShowEditor", a, 27)
                Dim cbo As Ctl_GcColorCombo = scr.Ctl(Of Ctl_GcColorCombo)("cboItiranCombo")
                cbo.SelectedIndex = 1
                scr.Run("cboItiranCombo_DropDownClosed", cbo, EventArgs.Empty)

                Assert.Equal(New String() {"締日１の回収方法を指定してください"}, scr.Messages.ToArray())
                Assert.Equal("1", scr.Cell(a, 26))
                Assert.Equal("93", scr.Cell(a, 30))
                Assert.Equal("週締 93水曜締め 回収方法:T3201", scr.Cell(a, 27))
                Assert.Equal("1", scr.Cell(a, 0))
                Assert.True(scr.Form.btnF5.Enabled)
                scr.Press(Keys.F5)
            End Using
            Assert.Equal(1, CInt(Toksk("T32A", "SIME_TYPE")))
            Assert.Equal(93, CInt(Toksk("T32A", "SIME_YMD1")))
        End Sub

        <Fact>
        Public Sub YoteiKakuninShowsTheBillingCustomersCollectionSchedule()
            Dim oya As String = Nothing
            Dim lines As Integer = -1
            Using scr As M32Screen = Open()
                scr.LoadDetail("T32B")
                scr.OnDialog(Of FRM_FK17)(
                    Sub(dlg)
                        oya = M32Screen.DlgCtl(Of Label)(dlg, "lblOyaCd").Text
                        lines = M32Screen.DlgCtl(Of DataGridView)(dlg, "dgvYotei").Rows.Count
                        dlg.Close()
                    End Sub)
                scr.Ctl(Of Button)("btnYoteiKakunin").PerformClick()
                scr.Pump()

                ' Without a billing customer there is nothing to show.
                scr.Ctl(Of Control)("BillingCustomerCodeBox").Text = ""
                scr.Ctl(Of Button)("btnYoteiKakunin").PerformClick()
                Assert.Equal(New String() {"請求先コードを指定してください"}, scr.Messages.ToArray())
            End Using
            Assert.Equal("T32A", oya)
            Assert.Equal(1, lines)
        End Sub

        <Fact>
        Public Sub ClosingAsksWhileInputIsUnsavedAndKeepsTheWindowInTheIni()
            Using scr As M32Screen = Open()
                scr.LoadDetail("T32A")
                Dim rm As Ctl_GcColorText = scr.Ctl(Of Ctl_GcColorText)("txtRm")
                rm.Text = "略名を変更"
                rm.Modified = True
                Assert.True(scr.Form.btnF5.Enabled)

                scr.Answer(DialogResult.No)
                scr.Form.Close()
                scr.Pump()
                Assert.Equal("終了してよろしいですか？", scr.Messages.Last())
                Assert.False(scr.Form.IsDisposed)

                scr.Form.Close()
                scr.Pump()
                Assert.Equal(2, scr.Messages.Count)
                Assert.True(scr.Form.IsDisposed)
            End Using
            Dim ini As String = File.ReadAllText(m_Ini)
            Assert.Contains("[FRM_M32_001]", ini)
            Assert.Contains("SyokiGamen=1", ini)
            Assert.Equal("青山商事T", Toksk("T32A", "TOKSK_RM"))
        End Sub

    End Class

End Namespace

Imports System.IO
Imports System.Windows.Forms
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace F70

    ''' <summary>
    ''' FkHb_F70 コード変更 driven through its screen: the target chosen, pairs typed into the list or
    ''' read from a file, F5. Rows (codes TF7…, slips 9707001～9707005): customers TF7A (billing
    ''' itself, with a child TF7C) and TF7B; supplier TF7S offsetting TF7A; products TF7H1, TF7H2 (a set
    ''' of TF7H1) with category TF73 in sets 1 and 3; staff TF71 with a right and a setting; sales,
    ''' order, purchase-order, purchase and payment slips holding them; history rows of the masters.
    ''' </summary>
    Public Class CodeChangeTests
        Implements IDisposable

        ''' <summary>
        ''' Indexes of entries in cboTaisyo. The messages asserted show what each selects: 0 gives
        ''' the customer-master question, 2 product history, 8 staff history and 22 history for
        ''' category code 3.
        ''' </summary>
        Private Const C_TOKSK As Integer = 0, C_HIN As Integer = 2, C_TANTO As Integer = 8, C_HIN_BNR3 As Integer = 22
        ''' <summary>
        ''' Global values read before any test changes them. Open sets gstrPgID and the constructor
        ''' sets gstrTanmatu; Dispose writes both back.
        ''' </summary>
        Private ReadOnly m_PgIdOld As String = FK01.gstrPgID
        Private ReadOnly m_TanmatuOld As String = FK01.gstrTanmatu
        ''' <summary>
        ''' Used only by the file-reading test. File.Delete in Dispose does not throw when the file
        ''' was never written.
        ''' </summary>
        Private ReadOnly m_File As String = Path.Combine(Path.GetTempPath(), "CodeChangeTests.txt")

        ''' <summary>
        ''' Cleanup runs before the inserts, so rows left by a run that stopped early do not clash
        ''' with the fixture's keys.
        ''' </summary>
        Public Sub New()
            StartSession()
            ' Terminal id for this class; Cleanup removes the C14_ACTIVE_PG rows recorded under
            ' it.
            FK01.gstrTanmatu = "TF70"
            Cleanup()
            ' TF71 is its own input staff, so the staff rename must change both TAN_CD and INPMAN
            ' of this row.
            Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, SIYO_KBN, INPMAN) VALUES (@KAISYA_CD, 'TF71', N'変更担当', 1, 'TF71')")
            Exec("INSERT INTO M30_KENGEN (KAISYA_CD, TAN_CD, PG_ID, KYOKA_KBN) VALUES (@KAISYA_CD, 'TF71', 'F70', 31)")
            ' A setting of staff TF71 under PG_ID 'TF70'. The staff test expects its TAN_CD to
            ' follow the rename.
            Exec("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, UNYO_VAL) VALUES (@KAISYA_CD, 'TF70', 'TF71', 'KEY', 'VAL')")
            ' TF7C's billing customer is TF7A, so renaming TF7A must also reach TF7C's SEQSK_CD.
            ' TF7A's input staff is TF71, while TF7B and TF7C have '9999', which the staff rename
            ' must leave as it is.
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_NM2, TOKSK_RM, SEQSK_CD, EIG_TNT_CD, SIYO_KBN, INPMAN) VALUES " &
                 "(@KAISYA_CD, 'TF7A', N'変更商店', N'本店', N'変更', 'TF7A', 'TF71', 1, 'TF71'), (@KAISYA_CD, 'TF7B', N'別商店', '', N'別', 'TF7B', '', 1, '9999'), " &
                 "(@KAISYA_CD, 'TF7C', N'子商店', '', N'子', 'TF7A', '', 1, '9999')")
            ' The supplier offsets against TF7A, so SOUSAI_TOKSK_CD must follow a customer rename.
            Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_RM, SOUSAI_TOKSK_CD, EIG_TNT_CD, SIYO_KBN) VALUES (@KAISYA_CD, 'TF7S', N'相殺仕入', N'相殺', 'TF7A', 'TF71', 1)")
            Exec("INSERT INTO M33_NOUNYUSAKI (KAISYA_CD, TOKSK_CD, NOUNYU_CD, NOUNYU_NM1) VALUES (@KAISYA_CD, 'TF7A', 'TF7N1', N'納入先')")
            ' TF7H1 has category TF73 in both slot 1 and slot 3; TF7H2 has it only in slot 3.
            ' TF7H1 also refers to customer TF7A.
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_NM2, HIN_RM, HIN_BNR_CD1, HIN_BNR_CD3, TOKSK_CD, SIYO_KBN, INPMAN) VALUES " &
                 "(@KAISYA_CD, 'TF7H1', N'変更商品', N'一', N'変品', 'TF73', 'TF73', 'TF7A', 1, 'TF71'), (@KAISYA_CD, 'TF7H2', N'セット', '', N'セ', '', 'TF73', '', 1, '9999')")
            ' The same code TF73 exists in sets 1 and 3, so renaming it in set 3 must leave the
            ' set 1 row alone.
            Exec("INSERT INTO M51_HIN_BNR (KAISYA_CD, HIN_BNR_KBN, HIN_BNR_CD, HIN_BNR_NM) VALUES (@KAISYA_CD, '1', 'TF73', N'分類一'), (@KAISYA_CD, '3', 'TF73', N'分類三')")
            ' TF7H2 is the set product and TF7H1 its component, so a product rename must reach
            ' both columns.
            Exec("INSERT INTO M59_KOUSEI_BD (KAISYA_CD, KANSEIHIN_CD, HIN_CD) VALUES (@KAISYA_CD, 'TF7H2', 'TF7H1')")
            Exec("INSERT INTO R31_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, DATA_NO, SUR) VALUES (@KAISYA_CD, 'TF7W', 'TF7H1', 9707001, 5)")
            ' One history row for each master holding the codes, with LOG_FL 0.
            Exec("INSERT INTO MR32_TOKSK_LOG (KAISYA_CD, LOG_FL, TOKSK_CD, SEQSK_CD, EIG_TNT_CD) VALUES (@KAISYA_CD, 0, 'TF7A', 'TF7A', 'TF71')")
            Exec("INSERT INTO MR42_SIRSK_LOG (KAISYA_CD, LOG_FL, SIRSK_CD, SOUSAI_TOKSK_CD) VALUES (@KAISYA_CD, 0, 'TF7S', 'TF7A')")
            Exec("INSERT INTO MR52_HIN_LOG (KAISYA_CD, LOG_FL, HIN_CD, HIN_BNR_CD3) VALUES (@KAISYA_CD, 0, 'TF7H1', 'TF73')")
            ' Slips: sales 9707001, order 9707002, purchase order 9707003, purchase 9707004, payment 9707005.
            Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, TOKSK_CD, SEQSK_CD, TAN_CD, INPMAN, CNTER) VALUES (@KAISYA_CD, 9707001, 'TF7A', 'TF7A', 'TF71', 'TF71', 0)")
            Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, HIN_CD, INPMAN) VALUES (@KAISYA_CD, 9707001, 1, 'TF7H1', 'TF71')")
            Exec("INSERT INTO D06_JYU_HD (KAISYA_CD, JDATA_NO, TOKSK_CD, CNTER) VALUES (@KAISYA_CD, 9707002, 'TF7A', 0)")
            Exec("INSERT INTO D07_JYU_BD (KAISYA_CD, JDATA_NO, JMEI_SEQ, HIN_CD) VALUES (@KAISYA_CD, 9707002, 1, 'TF7H1')")
            ' The purchase-order header holds no code; only its body refers to a product (TF7H2).
            Exec("INSERT INTO D21_HTU_HD (KAISYA_CD, HDATA_NO, CNTER) VALUES (@KAISYA_CD, 9707003, 0)")
            Exec("INSERT INTO D22_HTU_BD (KAISYA_CD, HDATA_NO, HMEI_SEQ, HIN_CD) VALUES (@KAISYA_CD, 9707003, 1, 'TF7H2')")
            Exec("INSERT INTO D31_SIR_HD (KAISYA_CD, DATA_NO, CNTER) VALUES (@KAISYA_CD, 9707004, 0)")
            Exec("INSERT INTO D32_SIR_BD (KAISYA_CD, DATA_NO, MEI_SEQ, HIN_CD) VALUES (@KAISYA_CD, 9707004, 1, 'TF7H1')")
            Exec("INSERT INTO D81_SHA_HD (KAISYA_CD, DATA_NO, TAN_CD, CNTER) VALUES (@KAISYA_CD, 9707005, 'TF71', 0)")
            Exec("INSERT INTO D82_SHA_BD (KAISYA_CD, DATA_NO, TOKSK_CD) VALUES (@KAISYA_CD, 9707005, 'TF7A')")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
            File.Delete(m_File)
            FK01.gstrPgID = m_PgIdOld
            FK01.gstrTanmatu = m_TanmatuOld
        End Sub

        ''' <summary>
        ''' Each pair is a table and the column it is cleared by. 'TF7%' matches the fixture codes
        ''' and also every new code the tests rename to (TF7Z, TF72, TF74, TF7J1…). M33, R31 and M59
        ''' are cleared by their own codes, which stay fixed, while their customer or product
        ''' columns get renamed.
        ''' </summary>
        Private Shared Sub Cleanup()
            For Each t As String() In {New String() {"M29_TANTO", "TAN_CD"}, New String() {"M30_KENGEN", "TAN_CD"}, New String() {"C15_UNYO", "TAN_CD"},
                                       New String() {"M32_TOKSK", "TOKSK_CD"}, New String() {"M42_SIRSK", "SIRSK_CD"}, New String() {"M33_NOUNYUSAKI", "NOUNYU_CD"},
                                       New String() {"M52_HIN", "HIN_CD"}, New String() {"M51_HIN_BNR", "HIN_BNR_CD"}, New String() {"M59_KOUSEI_BD", "KANSEIHIN_CD"},
                                       New String() {"R31_SOUKO_HIN", "SOUKO_CD"}, New String() {"MR32_TOKSK_LOG", "TOKSK_CD"},
                                       New String() {"MR42_SIRSK_LOG", "SIRSK_CD"}, New String() {"MR52_HIN_LOG", "HIN_CD"}}
                Exec("DELETE FROM " & t(0) & " WHERE " & t(1) & " LIKE 'TF7%' AND KAISYA_CD = @KAISYA_CD")
            Next
            ' History entries of the code change are stored under PG_ID 'F70' with an empty
            ' TAN_CD, so the TAN_CD loop above does not reach them; they are found by the codes in
            ' their text.
            Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'F70' AND UNYO_VAL LIKE '%TF7%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM C14_ACTIVE_PG WHERE TANID = 'TF70' AND KAISYA_CD = @KAISYA_CD")
            ' Slip rows are cleared by the number range the fixture uses, whatever codes they hold
            ' after a rename.
            For Each t As String() In {New String() {"D11_URI_HD", "DATA_NO"}, New String() {"D12_URI_BD", "DATA_NO"}, New String() {"D06_JYU_HD", "JDATA_NO"},
                                       New String() {"D07_JYU_BD", "JDATA_NO"}, New String() {"D21_HTU_HD", "HDATA_NO"}, New String() {"D22_HTU_BD", "HDATA_NO"},
                                       New String() {"D31_SIR_HD", "DATA_NO"}, New String() {"D32_SIR_BD", "DATA_NO"}, New String() {"D81_SHA_HD", "DATA_NO"},
                                       New String() {"D82_SHA_BD", "DATA_NO"}}
                Exec("DELETE FROM " & t(0) & " WHERE " & t(1) & " BETWEEN 9707001 AND 9707999 AND KAISYA_CD = @KAISYA_CD")
            Next
        End Sub

        ''' <summary>The one value of a query (@KAISYA_CD and @p0…)</summary>
        Private Shared Function Val(ByVal sql As String, ByVal ParamArray prms() As Object) As String
            ' A missing row gives Nothing. A NULL column gives "", because DBNull's ToString
            ' returns an empty string.
            Dim tbl As DataTable = Rows(sql, prms)
            Return If(tbl.Rows.Count = 0, Nothing, tbl.Rows(0)(0).ToString())
        End Function

        Private Shared Function Open(ByVal taisyo As Integer) As ReportScreen
            ' Set before the form is built, so the screen is created under program id F70.
            FK01.gstrPgID = "F70"
            Dim scr As New ReportScreen(Function() New MiteRio.FRM_F70_001())
            ' Pump lets the handlers of the target change run, so the history list is filled for
            ' the chosen master before the caller reads it.
            scr.Ctl(Of ComboBox)("cboTaisyo").SelectedIndex = taisyo
            scr.Pump()
            Return scr
        End Function

        ''' <summary>Types the pairs into the list and presses F5</summary>
        Private Shared Sub Run(ByVal scr As ReportScreen, ByVal ParamArray pairs() As String)
            ' Pairs are read as (old, new): "TF7A", "TF7Z", "TF7X", "TF7Y" adds two rows. An odd
            ' count throws at pairs(ii + 1).
            Dim grid As DataGridView = scr.Ctl(Of DataGridView)("dgvChg")
            For ii As Integer = 0 To pairs.Length - 1 Step 2
                grid.Rows.Add(pairs(ii), pairs(ii + 1))
            Next
            scr.Press(Keys.F5)
        End Sub

        ''' <summary>The history list: (date and staff, text, name) of each row</summary>
        Private Shared Function Rireki(ByVal scr As ReportScreen) As String()()
            ' Cells 0 to 2 of each row; empty cells become Nothing through CStr.
            Return scr.Ctl(Of DataGridView)("dgvRireki").Rows.Cast(Of DataGridViewRow)().
                Select(Function(r) New String() {CStr(r.Cells(0).Value), CStr(r.Cells(1).Value), CStr(r.Cells(2).Value)}).ToArray()
        End Function

        <Fact>
        Public Sub ACustomerCodeTypedInIsRenamedInItsSlipsMastersAndHistories()
            Using scr As ReportScreen = Open(C_TOKSK)
                Run(scr, "TF7A", "TF7Z")
                ' The confirmation question comes first, then the completion message; no other box
                ' may appear.
                Assert.Equal({"得意先マスタのコードを変更します。よろしいですか？", "コード変更が終了しました"}, scr.Messages.ToArray())
            End Using
            ' The old code no longer exists.
            Assert.Null(Val("SELECT TOKSK_CD FROM M32_TOKSK WHERE TOKSK_CD = 'TF7A' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7Z", Val("SELECT SEQSK_CD FROM M32_TOKSK WHERE TOKSK_CD = 'TF7Z' AND KAISYA_CD = @KAISYA_CD"))
            ' Child TF7C now bills TF7Z.
            Assert.Equal("TF7Z", Val("SELECT SEQSK_CD FROM M32_TOKSK WHERE TOKSK_CD = 'TF7C' AND KAISYA_CD = @KAISYA_CD"))
            ' Both columns are checked at once: 'TF7Z' + 'TF7Z'.
            Assert.Equal("TF7ZTF7Z", Val("SELECT TOKSK_CD + SEQSK_CD FROM D11_URI_HD WHERE DATA_NO = 9707001 AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7Z", Val("SELECT TOKSK_CD FROM D06_JYU_HD WHERE JDATA_NO = 9707002 AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7Z", Val("SELECT TOKSK_CD FROM D82_SHA_BD WHERE DATA_NO = 9707005 AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7Z", Val("SELECT TOKSK_CD FROM M33_NOUNYUSAKI WHERE NOUNYU_CD = 'TF7N1' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7Z", Val("SELECT SOUSAI_TOKSK_CD FROM M42_SIRSK WHERE SIRSK_CD = 'TF7S' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7Z", Val("SELECT TOKSK_CD FROM M52_HIN WHERE HIN_CD = 'TF7H1' AND KAISYA_CD = @KAISYA_CD"))
            ' The history row is found by its staff, because its customer code has changed.
            Assert.Equal("TF7ZTF7Z", Val("SELECT TOKSK_CD + SEQSK_CD FROM MR32_TOKSK_LOG WHERE EIG_TNT_CD = 'TF71' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7Z", Val("SELECT SOUSAI_TOKSK_CD FROM MR42_SIRSK_LOG WHERE SIRSK_CD = 'TF7S' AND KAISYA_CD = @KAISYA_CD"))
            ' Another customer's rows stay.
            Assert.Equal("TF7B", Val("SELECT SEQSK_CD FROM M32_TOKSK WHERE TOKSK_CD = 'TF7B' AND KAISYA_CD = @KAISYA_CD"))
        End Sub

        <Fact>
        Public Sub ProductPairsReadFromAFileAreRenamedInTheSlipBodiesTheSetAndTheStock()
            ' A header line and two pairs; chkSkip1Line makes the reader skip the header.
            File.WriteAllText(m_File, "旧コード" & vbTab & "新コード" & vbCrLf & "TF7H1" & vbTab & "TF7J1" & vbCrLf & "TF7H2" & vbTab & "TF7J2" & vbCrLf,
                              Text.Encoding.GetEncoding("Shift_JIS"))
            Using scr As ReportScreen = Open(C_HIN)
                scr.Ctl(Of CheckBox)("chkSkip1Line").Checked = True
                ' The handler is registered before btnRead opens the file dialog.
                scr.OnDialog(Of Form)(
                    Sub(dlg)
                        Dim all As New List(Of Control)
                        Dim walk As Action(Of Control) = Sub(c)
                                                             all.Add(c)
                                                             For Each k As Control In c.Controls
                                                                 walk(k)
                                                             Next
                                                         End Sub
                        walk(dlg)
                        ' A file picked in the folder list (filled in the background) would win over the typed name.
                        For Each lv As ListView In all.OfType(Of ListView)()
                            lv.SelectedItems.Clear()
                        Next
                        ' The first DropDown-style combo box is taken as the dialog's file-name
                        ' box.
                        all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = m_File
                        all.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                    End Sub)
                scr.Ctl(Of Button)("btnRead").PerformClick()
                scr.Pump()
                Dim grid As DataGridView = scr.Ctl(Of DataGridView)("dgvChg")
                ' Rows keep the file's order, old code in cell 0 and new code in cell 1.
                Assert.Equal({"TF7H1", "TF7J1", "TF7H2", "TF7J2"}, {grid.Rows(0).Cells(0).Value, grid.Rows(0).Cells(1).Value, grid.Rows(1).Cells(0).Value, grid.Rows(1).Cells(1).Value})
                scr.Press(Keys.F5)
                Assert.Equal("コード変更が終了しました", scr.Messages.Last())
                ' The history of products: an entry a pair, with the run's time and staff and the product's name.
                Assert.Equal({"商品コードを[TF7H1]から[TF7J1]に変更", "商品コードを[TF7H2]から[TF7J2]に変更"},
                             Rireki(scr).Where(Function(r) r(1).Contains("TF7")).Select(Function(r) r(1)).OrderBy(Function(t) t).ToArray())
                Assert.Contains(Rireki(scr), Function(r) r(1).Contains("TF7H1") AndAlso r(2) = "変更商品 一" AndAlso r(0).EndsWith(" 管理者"))
            End Using
            ' Both products exist under their new codes.
            Assert.Equal(2, Count("M52_HIN", "HIN_CD IN ('TF7J1', 'TF7J2')"))
            ' The bodies whose headers are locked by their data numbers.
            Assert.Equal("TF7J1", Val("SELECT HIN_CD FROM D12_URI_BD WHERE DATA_NO = 9707001 AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7J1", Val("SELECT HIN_CD FROM D07_JYU_BD WHERE JDATA_NO = 9707002 AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7J2", Val("SELECT HIN_CD FROM D22_HTU_BD WHERE HDATA_NO = 9707003 AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7J1", Val("SELECT HIN_CD FROM D32_SIR_BD WHERE DATA_NO = 9707004 AND KAISYA_CD = @KAISYA_CD"))
            ' In the set row both columns are renamed: set TF7J2 of component TF7J1.
            Assert.Equal("TF7J2TF7J1", Val("SELECT KANSEIHIN_CD + HIN_CD FROM M59_KOUSEI_BD WHERE KANSEIHIN_CD LIKE 'TF7%' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF7J1", Val("SELECT HIN_CD FROM R31_SOUKO_HIN WHERE SOUKO_CD = 'TF7W' AND KAISYA_CD = @KAISYA_CD"))
            ' The history row is found by its category, because its product code has changed.
            Assert.Equal("TF7J1", Val("SELECT HIN_CD FROM MR52_HIN_LOG WHERE HIN_BNR_CD3 = 'TF73' AND KAISYA_CD = @KAISYA_CD"))
        End Sub

        <Fact>
        Public Sub AStaffCodeIsRenamedWithTheInputStaffOfEveryTable()
            Using scr As ReportScreen = Open(C_TANTO)
                Run(scr, "TF71", "TF72")
                Assert.Equal("コード変更が終了しました", scr.Messages.Last())
                Assert.Contains(Rireki(scr), Function(r) r(1) = "担当者コードを[TF71]から[TF72]に変更" AndAlso r(2) = "変更担当")
            End Using
            Assert.Equal("TF72", Val("SELECT INPMAN FROM M29_TANTO WHERE TAN_CD = 'TF72' AND KAISYA_CD = @KAISYA_CD"))
            ' The old staff row is gone, not copied.
            Assert.Equal(0, Count("M29_TANTO", "TAN_CD = 'TF71'"))
            ' The right for F70 moves to the new code.
            Assert.Equal("TF72", Val("SELECT TAN_CD FROM M30_KENGEN WHERE PG_ID = 'F70' AND TAN_CD LIKE 'TF7%' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF72", Val("SELECT TAN_CD FROM C15_UNYO WHERE PG_ID = 'TF70' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF72TF72", Val("SELECT TAN_CD + INPMAN FROM D11_URI_HD WHERE DATA_NO = 9707001 AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF72", Val("SELECT TAN_CD FROM D81_SHA_HD WHERE DATA_NO = 9707005 AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF72TF72", Val("SELECT EIG_TNT_CD + INPMAN FROM M32_TOKSK WHERE TOKSK_CD = 'TF7A' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF72", Val("SELECT EIG_TNT_CD FROM M42_SIRSK WHERE SIRSK_CD = 'TF7S' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF72", Val("SELECT EIG_TNT_CD FROM MR32_TOKSK_LOG WHERE TOKSK_CD = 'TF7A' AND KAISYA_CD = @KAISYA_CD"))
            ' The input staff column of tables that hold no other staff code.
            Assert.Equal("TF72", Val("SELECT INPMAN FROM M52_HIN WHERE HIN_CD = 'TF7H1' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF72", Val("SELECT INPMAN FROM D12_URI_BD WHERE DATA_NO = 9707001 AND KAISYA_CD = @KAISYA_CD"))
            ' A row whose input staff was not TF71 keeps its value.
            Assert.Equal("9999", Val("SELECT INPMAN FROM M32_TOKSK WHERE TOKSK_CD = 'TF7B' AND KAISYA_CD = @KAISYA_CD"))
        End Sub

        <Fact>
        Public Sub ACategoryCodeIsRenamedInItsOwnSetOnly()
            Using scr As ReportScreen = Open(C_HIN_BNR3)
                Run(scr, "TF73", "TF74")
                Assert.Equal("コード変更が終了しました", scr.Messages.Last())
                Assert.Contains(Rireki(scr), Function(r) r(1) = "商品分類コード3を[TF73]から[TF74]に変更" AndAlso r(2) = "分類三")
            End Using
            ' Set number and code are concatenated and ordered by set: set 1 still holds TF73 and
            ' set 3 now holds TF74.
            Assert.Equal("1TF73,3TF74", String.Join(",", Rows("SELECT HIN_BNR_KBN + HIN_BNR_CD AS K FROM M51_HIN_BNR WHERE HIN_BNR_CD LIKE 'TF7%' AND KAISYA_CD = @KAISYA_CD ORDER BY HIN_BNR_KBN").
                                                      Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0)))))
            ' TF7H1's slot 1 keeps TF73 while its slot 3 becomes TF74.
            Assert.Equal("TF73TF74", Val("SELECT HIN_BNR_CD1 + HIN_BNR_CD3 FROM M52_HIN WHERE HIN_CD = 'TF7H1' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF74", Val("SELECT HIN_BNR_CD3 FROM M52_HIN WHERE HIN_CD = 'TF7H2' AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal("TF74", Val("SELECT HIN_BNR_CD3 FROM MR52_HIN_LOG WHERE HIN_CD = 'TF7H1' AND KAISYA_CD = @KAISYA_CD"))
        End Sub

        <Fact>
        Public Sub BadPairsAreRefusedWithTheirMessageAndTheRunChangesNothing()
            ' Each case is the target index, the pairs and the expected last message. The cases
            ' cover full-width characters, a new code longer than 14 characters, an empty new
            ' code, an unknown old code in the second pair, a new code already in use, one
            ' differing only in case, and the administrator's staff code as an old code.
            For Each c As Object() In {
                    New Object() {C_TOKSK, New String() {"TF7A", "ＴＦ7Z"}, "新コード [ ＴＦ7Z ] に全角文字が入っています"},
                    New Object() {C_TOKSK, New String() {"TF7A", "TF7ZZZZZZZZZZZZ"}, "新コード [ TF7ZZZZZZZZZZZZ ] の桁数が14桁を超えています"},
                    New Object() {C_TOKSK, New String() {"TF7A", ""}, "1行目の新コードがありません。"},
                    New Object() {C_TOKSK, New String() {"TF7A", "TF7Z", "TF7X", "TF7Y"}, "旧コード [ TF7X] は登録されていません"},
                    New Object() {C_TOKSK, New String() {"TF7A", "TF7B"}, "新コード [ TF7B] は既に登録されているため指定できません"},
                    New Object() {C_TOKSK, New String() {"TF7A", "tf7b"}, "[tf7b]は大文字・小文字違いの同じコードで登録済みのため、このコードは登録できません"},
                    New Object() {C_TANTO, New String() {"9999", "TF72"}, "旧コードに管理者の担当者コード [ 9999] は指定できません"}}
                ' A new screen for each case, so messages from earlier cases are not in
                ' scr.Messages.
                Using scr As ReportScreen = Open(CInt(c(0)))
                    Run(scr, CType(c(1), String()))
                    Assert.Equal(CStr(c(2)), scr.Messages.Last())
                End Using
                ' The first pair of the run that stopped at its second pair is rolled back with it.
                Assert.Equal(1, Count("M32_TOKSK", "TOKSK_CD = 'TF7A'"))
                Assert.Equal("TF7A", Val("SELECT TOKSK_CD FROM D11_URI_HD WHERE DATA_NO = 9707001 AND KAISYA_CD = @KAISYA_CD"))
                ' No case may leave a new code behind, or a history entry of the change in
                ' C15_UNYO.
                Assert.Equal(0, Count("M32_TOKSK", "TOKSK_CD IN ('TF7Z', 'tf7b')"))
                Assert.Equal(0, Count("C15_UNYO", "PG_ID = 'F70' AND UNYO_VAL LIKE '%TF7%'"))
            Next
        End Sub

        <Fact>
        Public Sub ACancelledRunLeavesEverythingAsItWas()
            Using scr As ReportScreen = Open(C_TOKSK)
                Dim shown As Boolean = False
                ' The handler fires for the FRM_COM09_001 window shown during the run; shown
                ' proves it appeared.
                scr.OnDialog(Of FRM_COM09_001)(
                    Sub(dlg)
                        shown = True
                        ' Clicked from the window's own queue, so that the timer answers the question it asks.
                        dlg.BeginInvoke(New MethodInvoker(Sub() ReportScreen.DlgCtl(Of Button)(dlg, "btnCancel").PerformClick()))
                    End Sub)
                ' Six pairs: TF7A to TF7P, TF7B to TF7Q and TF7C to TF7R, then TF7P, TF7Q and TF7R
                ' renamed back to TF7A, TF7B and TF7C.
                Run(scr, "TF7A", "TF7P", "TF7B", "TF7Q", "TF7C", "TF7R", "TF7P", "TF7A", "TF7Q", "TF7B", "TF7R", "TF7C")
                Assert.True(shown)
                ' Skip(1) passes over the confirmation question, leaving the cancel question and
                ' the cancelled message.
                Assert.Equal({"処理を中止しますか？", "処理を中止しました。"}, scr.Messages.Skip(1).ToArray())
            End Using
            ' All three old codes remain and none of the new ones exist, so the pairs already run
            ' were undone.
            Assert.Equal(3, Count("M32_TOKSK", "TOKSK_CD IN ('TF7A', 'TF7B', 'TF7C')"))
            Assert.Equal(0, Count("M32_TOKSK", "TOKSK_CD IN ('TF7P', 'TF7Q', 'TF7R')"))
            Assert.Equal("TF7A", Val("SELECT TOKSK_CD FROM D82_SHA_BD WHERE DATA_NO = 9707005 AND KAISYA_CD = @KAISYA_CD"))
            Assert.Equal(0, Count("C15_UNYO", "PG_ID = 'F70' AND UNYO_VAL LIKE '%TF7%'"))
        End Sub

        <Fact>
        Public Sub TheChosenMastersHistoryIsListedNewestFirst()
            ' Rows 1 and 3 are customer entries and row 2 a product entry. The key suffix and the
            ' time both grow from 1 to 3.
            For Each h As String() In {New String() {"1", "得意先コードを[TF7O1]から[TF7N1]に変更", "2024/05/01 10:00:00 管理者", "得意先一"},
                                       New String() {"2", "商品コードを[TF7O2]から[TF7N2]に変更", "2024/05/02 10:00:00 管理者", "商品二"},
                                       New String() {"3", "得意先コードを[TF7O3]から[TF7N3]に変更", "2024/05/03 10:00:00 管理者", "得意先三"}}
                ' Stored like entries of the screen itself: PG_ID F70, empty staff, the text in
                ' UNYO_VAL, the time and staff in BIKOU_1 and the name in BIKOU_2.
                Exec("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, UNYO_VAL, BIKOU_1, BIKOU_2) VALUES (@KAISYA_CD, 'F70', '', @p0, @p1, @p2, @p3)",
                     "コード変更履歴(TF7" & h(0) & ")", h(1), h(2), h(3))
            Next
            Using scr As ReportScreen = Open(C_TOKSK)
                ' Only this test's rows are kept; entries from other runs may also be listed.
                Dim mine As String()() = Rireki(scr).Where(Function(r) r(1).Contains("TF7")).ToArray()
                Assert.Equal({"2024/05/03 10:00:00 管理者", "得意先コードを[TF7O3]から[TF7N3]に変更", "得意先三"}, mine(0))
                Assert.Equal({"2024/05/01 10:00:00 管理者", "得意先コードを[TF7O1]から[TF7N1]に変更", "得意先一"}, mine(1))
                ' The product entry is left out of the customer list.
                Assert.Equal(2, mine.Length)
                ' Switching the target refills the history list once Pump has run.
                scr.Ctl(Of ComboBox)("cboTaisyo").SelectedIndex = C_HIN
                scr.Pump()
                Assert.Equal({"商品コードを[TF7O2]から[TF7N2]に変更"}, Rireki(scr).Where(Function(r) r(1).Contains("TF7")).Select(Function(r) r(1)).ToArray())
                ' Neither opening nor switching shows a message box.
                Assert.Empty(scr.Messages)
            End Using
        End Sub

    End Class

End Namespace

Imports System.IO
Imports System.Windows.Forms
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace LU51

    ''' <summary>
    ''' FkHb_LU51 受注No別原価表: 詳細設定 (FRM_LU51_002) opened by the program's start
    ''' (MDL_LU51_Main.OpenDialog) or on conditions put into m_Joken as the report screen would, on a
    ''' calling screen that answers the message boxes.
    ''' </summary>
    Public Class LU51Tests
        Implements IDisposable

        ''' <summary>
        ''' The dialog saves its printer in this temporary ini, so Printer() sees only what a test
        ''' run wrote; the file is deleted before and after each test.
        ''' </summary>
        Private ReadOnly m_Ini As String = Path.Combine(Path.GetTempPath(), "LU51Tests.ini")
        Private ReadOnly m_Restore As Action

        ''' <summary>
        ''' KeepGlobals saves the globals before they are overwritten, and Dispose calls the
        ''' returned action to put them back. Because the ini is deleted here, Printer() returns ""
        ''' unless the dialog saves a printer during the test.
        ''' </summary>
        Public Sub New()
            StartSession()
            m_Restore = KeepGlobals("gstrPgID", "gstrMyPgIniFullPath")
            FK01.gstrPgID = "LU51"
            FK01.gstrMyPgIniFullPath = m_Ini
            File.Delete(m_Ini)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Restore()
            File.Delete(m_Ini)
        End Sub

        ''' <summary>
        ''' The main module is found by name in the dialog's assembly. OpenDialog is invoked on it
        ''' and m_Joken is written on it through reflection.
        ''' </summary>
        Private Shared ReadOnly MainModule As Type = GetType(FRM_LU51_002).Assembly.GetType("MiteRio.MDL_LU51_Main")

        Private Shared Function Joken(ByVal PI_Field As String) As Object
            ' The dotted path reads one member of the shared m_Joken structure, for example
            ' "m_Joken.NouhinStatus".
            Return ReportScreen.ModuleValue(GetType(FRM_LU51_002), "MDL_LU51_Main", "m_Joken." & PI_Field)
        End Function

        ''' <summary>m_Joken as the report screen sets it: the empty conditions, then these fields (name, value, ...)</summary>
        Private Shared Sub PutJoken(ByVal ParamArray PI_FieldValues() As Object)
            ' m_Joken is a structure. It is created boxed, so Initialize and each SetValue change
            ' that one box and not a copy; the box is then stored back into the shared field.
            Dim fld As Reflection.FieldInfo = MainModule.GetField("m_Joken")
            Dim boxed As ValueType = CType(Activator.CreateInstance(fld.FieldType), ValueType)
            fld.FieldType.GetMethod("Initialize").Invoke(boxed, Nothing)
            ' The arguments are read as name/value pairs, so an odd count makes PI_FieldValues(ii
            ' + 1) go out of range. With no arguments, m_Joken holds only the initialized
            ' conditions.
            For ii As Integer = 0 To PI_FieldValues.Length - 1 Step 2
                Dim f As Reflection.FieldInfo = fld.FieldType.GetField(CStr(PI_FieldValues(ii)))
                ' Enum fields take the member name as text and parse it, so "Sumi" becomes that
                ' member of NouhinStatus's enum. Other fields take the value as given.
                f.SetValue(boxed, If(f.FieldType.IsEnum, [Enum].Parse(f.FieldType, CStr(PI_FieldValues(ii + 1))), PI_FieldValues(ii + 1)))
            Next
            fld.SetValue(Nothing, boxed)
        End Sub

        Private Shared Function Printer() As String
            Dim val As String = ""
            ' The section is the report screen's, not the dialog's. A test that closes the dialog
            ' without saving expects "".
            Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, "FRM_LU51_001", "ZenkaiPrinterName", val)
            Return val
        End Function

        Private Shared Function C(Of T As Control)(ByVal PI_Dlg As Form, ByVal PI_Name As String) As T
            Return ReportScreen.DlgCtl(Of T)(PI_Dlg, PI_Name)
        End Function

        <Fact>
        Public Sub TheStartOpensDetailSettingsAndOkWritesTheConditionsBack()
            Dim shown As New List(Of Object)
            Using scr As New ReportScreen(Function() New FRM_COM01_001())
                ' The handler posts its work with BeginInvoke, so the clicks run after the modal
                ' dialog is shown and loaded rather than before it.
                scr.OnDialog(Of FRM_LU51_002)(
                    Sub(dlg) dlg.BeginInvoke(New Action(
                        Sub()
                            ' The first reading is taken before 売上済み is chosen; the assert on
                            ' shown expects it False.
                            shown.Add(C(Of Ctl_ColorCheck)(dlg, "chkKanno").Enabled)
                            C(Of Ctl_ColorRadio)(dlg, "radTaihiUri").Checked = True
                            C(Of Ctl_ColorRadio)(dlg, "radNouhinSumi").Checked = True
                            ' 完納 can be chosen for the order-number reports once 売上済み is chosen.
                            shown.Add(C(Of Ctl_ColorCheck)(dlg, "chkKanno").Enabled)
                            C(Of Ctl_ColorCheck)(dlg, "chkKanno").Checked = True
                            C(Of Control)(dlg, "txtSumiYmdFr").Text = "20250101"
                            C(Of Control)(dlg, "txtSumiYmdTo").Text = "20250131"
                            C(Of Control)(dlg, "txtTokskKbn1").Text = "A"
                            C(Of Button)(dlg, "btnOk").PerformClick()
                        End Sub)))
                ' OpenDialog is shared and returns only after the dialog closes, which btnOk does
                ' here. The calling screen records the single message it answered.
                MainModule.GetMethod("OpenDialog").Invoke(Nothing, Nothing)
                Assert.StartsWith("受注No別原価表　詳細設定：OK", scr.Messages.Single())
            End Using
            Assert.Equal(New Object() {False, True}, shown.ToArray())
            Assert.True(CBool(Joken("UriTiahi")))
            Assert.Equal("Sumi", Joken("NouhinStatus").ToString())
            Assert.True(CBool(Joken("NouhinKanno")))
            Assert.Equal({"20250101", "20250131", "A"}, {Joken("SumiYmdFr"), Joken("SumiYmdTo"), Joken("TokskKbn1")})
            ' OK also saves the printer that was selected in the dialog.
            Assert.Equal("Printer1", Printer())
        End Sub

        <Fact>
        Public Sub ALineNoReportShowsItsConditionsAndCancelLeavesThem()
            ' The row is deleted before it is inserted, so a run that failed before its cleanup
            ' does not leave a duplicate key. The row gives the dialog the name to show for code
            ' TBX51.
            Exec("DELETE FROM M51_HIN_BNR WHERE HIN_BNR_KBN = '1' AND HIN_BNR_CD = 'TBX51' AND KAISYA_CD = @KAISYA_CD")
            Exec("INSERT INTO M51_HIN_BNR (KAISYA_CD, HIN_BNR_KBN, HIN_BNR_CD, HIN_BNR_NM) VALUES (@KAISYA_CD, '1', 'TBX51', '原価表分類')")
            PutJoken("Tyohyo", "JyuLineNoMeisai", "NouhinStatus", "Sumi", "NouhinKanno", True, "HinBnrCd1", "TBX51", "NoukiYmdFr", "20250301")
            Using scr As New ReportScreen(Function() New FRM_COM01_001())
                scr.OnDialog(Of FRM_LU51_002)(Sub(dlg) Return)
                Using dlg As New FRM_LU51_002
                    dlg.Show()
                    ' The dialog loads its controls from the m_Joken that PutJoken set, not from
                    ' any earlier run.
                    Assert.True(C(Of Ctl_ColorRadio)(dlg, "radNouhinSumi").Checked)
                    ' 完納 is not for line-number reports; their product classes and 明細納期 are.
                    Assert.False(C(Of Ctl_ColorCheck)(dlg, "chkKanno").Enabled)
                    Assert.Equal("明細納期", C(Of Label)(dlg, "lblNoukiYmdTitle").Text)
                    Assert.False(C(Of Ctl_GcCdBox)(dlg, "txtHinBnrCd1").ReadOnly)
                    Assert.Equal("TBX51", C(Of Ctl_GcCdBox)(dlg, "txtHinBnrCd1").Text)
                    Assert.Equal("原価表分類", C(Of Label)(dlg, "lblHinBnrNm1").Text)
                    Assert.Equal("20250301", C(Of Control)(dlg, "txtNoukiYmdFr").Text)
                    ' The edits are made only to show that Cancel discards them: m_Joken keeps
                    ' TBX51, Sumi and 完納, and no printer is saved.
                    C(Of Ctl_GcCdBox)(dlg, "txtHinBnrCd1").Text = "BX2"
                    C(Of Ctl_ColorRadio)(dlg, "radNouhinZan").Checked = True
                    C(Of Button)(dlg, "btnCancel").PerformClick()
                    Assert.False(dlg.Visible)
                End Using
                Assert.Empty(scr.Messages)
            End Using
            ' The master row is removed before the asserts, so a failing assert does not leave it
            ' behind.
            Exec("DELETE FROM M51_HIN_BNR WHERE HIN_BNR_KBN = '1' AND HIN_BNR_CD = 'TBX51' AND KAISYA_CD = @KAISYA_CD")
            Assert.Equal("TBX51", Joken("HinBnrCd1"))
            Assert.Equal("Sumi", Joken("NouhinStatus").ToString())
            Assert.True(CBool(Joken("NouhinKanno")))
            Assert.Equal("", Printer())
        End Sub

        <Fact>
        Public Sub OkWithoutAPrinterIsRefusedAndTheDialogStaysOpen()
            ' Empty conditions are enough here; only the printer matters.
            PutJoken()
            Using scr As New ReportScreen(Function() New FRM_COM01_001())
                scr.OnDialog(Of FRM_LU51_002)(Sub(dlg) Return)
                Using dlg As New FRM_LU51_002
                    dlg.Show()
                    ' SelectedIndex -1 leaves the combo with no printer chosen.
                    C(Of Ctl_GcColorCombo)(dlg, "cboPrinter").SelectedIndex = -1
                    C(Of Button)(dlg, "btnOk").PerformClick()
                    ' Pumping lets the refusal message be shown and answered before the dialog's
                    ' state is checked.
                    scr.Pump()
                    Assert.True(dlg.Visible)
                    Assert.Equal(DialogResult.None, dlg.DialogResult)
                End Using
                Assert.Equal({"プリンタを選択してください"}, scr.Messages.ToArray())
            End Using
            Assert.Equal("", Printer())
        End Sub

    End Class

End Namespace

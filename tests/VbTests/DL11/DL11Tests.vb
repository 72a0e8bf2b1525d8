Imports System.IO
Imports System.Windows.Forms
Imports MiteRio.Tests.DataClasses
Imports MiteRio.Tests.LZ21
Imports Xunit

Namespace DL11

    ''' <summary>
    ''' FkHb_DL11 納品書: its start (MDL_DL11_Main.OpenDialogs) opens 詳細設定 (FRM_DL11_002) and the
    ''' delivery-note type (FRM_DL11_003) as the missing main screen would, on a calling screen that
    ''' answers the message boxes. The shared settings are the C15_UNYO rows of DL11 (kept and put back).
    ''' </summary>
    Public Class DL11Tests
        Implements IDisposable

        ''' <summary>
        ''' The program ini for these tests, in the temp folder. It is deleted in the constructor
        ''' and in Dispose, so a printer name read from it was saved during the test.
        ''' </summary>
        Private ReadOnly m_Ini As String = Path.Combine(Path.GetTempPath(), "DL11Tests.ini")
        Private ReadOnly m_Restore As Action
        ''' <summary>
        ''' Shared DL11 settings (empty TAN_CD) as they were before the test. The constructor then
        ''' deletes them, so each test starts with none stored.
        ''' </summary>
        Private ReadOnly m_Saved As DataTable

        Public Sub New()
            StartSession()
            m_Restore = KeepGlobals("gstrPgID", "gstrMyPgIniFullPath")
            FK01.gstrPgID = "DL11"
            FK01.gstrMyPgIniFullPath = m_Ini
            File.Delete(m_Ini)
            m_Saved = Rows("SELECT UNYO_KEY, UNYO_VAL FROM C15_UNYO WHERE PG_ID = 'DL11' AND TAN_CD = '' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'DL11' AND TAN_CD = '' AND KAISYA_CD = @KAISYA_CD")
        End Sub

        ''' <summary>
        ''' Rows the test wrote are deleted first. Then each saved key and value is written back
        ''' through FK01_WriteUnyoInfo with the same arguments the tests use.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'DL11' AND TAN_CD = '' AND KAISYA_CD = @KAISYA_CD")
            For Each row As DataRow In m_Saved.Rows
                FK01.FK01_WriteUnyoInfo("DL11", "", CStr(row("UNYO_KEY")), CStr(row("UNYO_VAL")), "", True, True, "", "", "")
            Next
            m_Restore()
            File.Delete(m_Ini)
        End Sub

        ''' <summary>
        ''' Reads a field of the module-level m_Joken of MDL_DL11_Main through
        ''' ReportScreen.ModuleValue, locating it from FRM_DL11_002. The module keeps these values
        ''' after the dialogs close, so they are checked outside Using.
        ''' </summary>
        Private Shared Function Joken(ByVal PI_Field As String) As Object
            Return ReportScreen.ModuleValue(GetType(FRM_DL11_002), "MDL_DL11_Main", "m_Joken." & PI_Field)
        End Function

        Private Shared Function Kyoyu(ByVal PI_Key As String) As String
            Dim tbl As DataTable = Rows("SELECT UNYO_VAL FROM C15_UNYO WHERE PG_ID = 'DL11' AND TAN_CD = '' AND UNYO_KEY = @p0 AND KAISYA_CD = @KAISYA_CD", PI_Key)
            ' Returns Nothing when the key has no row, so a setting never written can be told
            ' apart from one written as "0".
            Return If(tbl.Rows.Count = 0, Nothing, CStr(tbl.Rows(0)(0)))
        End Function

        Private Shared Function Printer() As String
            Dim val As String = ""
            ' The last printer is stored in the ini section of FRM_DL11_001, not in the detail
            ' dialog's section.
            Com05.Com05_IniGet(FK01.gstrMyPgIniFullPath, "FRM_DL11_001", "ZenkaiPrinterName", val)
            Return val
        End Function

        ''' <summary>Runs the program's start with its dialogs handed to the handlers (each run after the dialog shows).</summary>
        Private Shared Sub Start(ByVal PI_Scr As ReportScreen, ByVal PI_Detail As Action(Of FRM_DL11_002), ByVal PI_Type As Action(Of FRM_DL11_003))
            ' Handlers are registered before OpenDialogs runs, because the call does not return
            ' until the dialogs close. BeginInvoke queues each handler, so it runs inside the
            ' dialog's modal loop once the dialog is showing.
            PI_Scr.OnDialog(Of FRM_DL11_002)(Sub(dlg) dlg.BeginInvoke(PI_Detail, dlg))
            PI_Scr.OnDialog(Of FRM_DL11_003)(Sub(dlg) dlg.BeginInvoke(PI_Type, dlg))
            Dim args() As Object = {""}
            ' OpenDialogs is reached by reflection on MiteRio.MDL_DL11_Main and called with a
            ' single empty-string argument. The test expects it to return 0 once both dialogs have
            ' been answered.
            Dim ret As Object = GetType(FRM_DL11_002).Assembly.GetType("MiteRio.MDL_DL11_Main").GetMethod("OpenDialogs").Invoke(Nothing, args)
            Assert.Equal(0, CInt(ret))
        End Sub

        ''' <summary>
        ''' Short form of ReportScreen.DlgCtl: finds a dialog's control by name as type T.
        ''' </summary>
        Private Shared Function C(Of T As Control)(ByVal PI_Dlg As Form, ByVal PI_Name As String) As T
            Return ReportScreen.DlgCtl(Of T)(PI_Dlg, PI_Name)
        End Function

        <Fact>
        Public Sub DetailSettingsShowTheSharedSettingsAndOkWritesTheConditionsBackAndTheTypeIsChosen()
            ' Shared settings saved earlier: quantity decimals as spaces, product code printed.
            FK01.FK01_WriteUnyoInfo("DL11", "", "SurInjiDecZero", "2", "", True, True, "", "", "")
            FK01.FK01_WriteUnyoInfo("DL11", "", "InjiHinCd", "1", "", True, True, "", "", "")
            Dim shown As New List(Of Object)
            Using scr As New ReportScreen(Function() New FRM_COM01_001())
                Start(scr,
                      Sub(dlg)
                          ' The stored shared value 2 shows as the space radio for quantity
                          ' decimals. The unstored weight decimals show as none, and the stored 1
                          ' checks the product-code box.
                          shown.Add(C(Of Ctl_ColorRadio)(dlg, "radSurDecInjiSpace").Checked)
                          shown.Add(C(Of Ctl_ColorRadio)(dlg, "radJurDecInjiNasi").Checked)
                          shown.Add(C(Of Ctl_ColorCheck)(dlg, "chkInjiHinCd").Checked)
                          shown.Add(C(Of Ctl_GcColorCombo)(dlg, "cboPrinter").Text)
                          ' Choosing the zero radio for weight decimals stores 1 as its shared
                          ' value, and unchecking product code stores 0, as read back after the
                          ' run: {"2", "1", "0", "0"}.
                          C(Of Ctl_ColorRadio)(dlg, "radJurDecInjiZero").Checked = True
                          C(Of Ctl_ColorCheck)(dlg, "chkInjiHinCd").Checked = False
                          C(Of Ctl_GcColorText)(dlg, "txtJyuNoFr").Text = "12"
                          ' Blanks are entered around the customer name to check that the
                          ' condition is trimmed to the bare name.
                          C(Of Ctl_GcColorText)(dlg, "txtTokskNm").Text = " 丸得 "
                          C(Of Ctl_ColorRadio)(dlg, "radMarkOn").Checked = True
                          C(Of Ctl_ColorCheck)(dlg, "chkTokskNhnPrnType").Checked = True
                          ' Ticking the customer's own delivery-note type disables the type combo,
                          ' so the expected value is False.
                          shown.Add(C(Of Ctl_GcColorCombo)(dlg, "cboNhnPrnType").Enabled)
                          C(Of Button)(dlg, "btnOk").PerformClick()
                      End Sub,
                      Sub(dlg)
                          ' The type dialog opens at index 0. Picking 1 gives the second message
                          ' and NhnPrnFl WithSeq.
                          shown.Add(C(Of Ctl_GcColorCombo)(dlg, "cboNhnPrnType").SelectedIndex)
                          C(Of Ctl_GcColorCombo)(dlg, "cboNhnPrnType").SelectedIndex = 1
                          C(Of Button)(dlg, "btnOk").PerformClick()
                      End Sub)
                Assert.Equal(New Object() {True, True, True, "Printer1", False, 0}, shown.ToArray())
                Assert.Equal(2, scr.Messages.Count)
                Assert.StartsWith("納品書　詳細設定：OK", scr.Messages(0))
                ' The OK message lists the conditions, with order number 12 padded to a width of
                ' 9.
                Assert.Contains("JyuNoFr =        12", scr.Messages(0))
                Assert.Equal("納品書の種類：請求書タイプ", scr.Messages(1))
            End Using

            ' The order numbers are padded to 9 and To takes From; texts are trimmed.
            Assert.Equal("       12", Joken("JyuNoFr"))
            ' To was left empty and takes From's padded value.
            Assert.Equal("       12", Joken("JyuNoTo"))
            Assert.Equal("丸得", Joken("TokskNm_Like"))
            Assert.Equal("MarkOn", Joken("Mark").ToString())
            Assert.True(CBool(Joken("TokskNhnPrn")))
            Assert.Equal("Zero", Joken("JurInjiDecZero").ToString())
            Assert.False(CBool(Joken("InjiHinCd")))
            Assert.Equal(FKDef.genmNhnPrnFl.WithSeq, CType(Joken("NhnPrnFl"), FKDef.genmNhnPrnFl))
            ' Shared settings and the printer are kept for the next time.
            Assert.Equal({"2", "1", "0", "0"}, {Kyoyu("SurInjiDecZero"), Kyoyu("JurInjiDecZero"), Kyoyu("TankaInjiDecZero"), Kyoyu("InjiHinCd")})
            ' The combo's Printer1 is saved as the last printer once OK is pressed.
            Assert.Equal("Printer1", Printer())
        End Sub

        <Fact>
        Public Sub CancelLeavesTheConditionsAndTheSettings()
            Using scr As New ReportScreen(Function() New FRM_COM01_001())
                Start(scr,
                      Sub(dlg)
                          ' Changes made before Cancel must leave no trace. The title condition
                          ' stays empty, quantity decimals stay Nasi, and neither a shared row nor
                          ' a printer is written.
                          C(Of Ctl_ColorRadio)(dlg, "radSurDecInjiZero").Checked = True
                          C(Of Ctl_GcColorText)(dlg, "txtKenmei").Text = "件名"
                          C(Of Button)(dlg, "btnCancel").PerformClick()
                      End Sub,
                      Sub(dlg) C(Of Button)(dlg, "btnOk").PerformClick())
                Assert.StartsWith("納品書　詳細設定：キャンセル", scr.Messages(0))
            End Using
            Assert.Equal("", Joken("Kenmei_Like"))
            Assert.Equal("Nasi", Joken("SurInjiDecZero").ToString())
            Assert.Null(Kyoyu("SurInjiDecZero"))
            Assert.Equal("", Printer())
        End Sub

        <Fact>
        Public Sub AnOrderNoRangeTheWrongWayRoundIsRefusedAndTheDialogStaysOpen()
            Dim stayed As Boolean
            Using scr As New ReportScreen(Function() New FRM_COM01_001())
                Start(scr,
                      Sub(dlg)
                          C(Of Ctl_GcColorText)(dlg, "txtJyuNoFr").Text = "200"
                          C(Of Ctl_GcColorText)(dlg, "txtJyuNoTo").Text = "100"
                          C(Of Button)(dlg, "btnOk").PerformClick()
                          ' Read inside the handler while the dialog's modal loop is still
                          ' running. After the refused OK the dialog stays visible with no
                          ' DialogResult set, and Cancel then closes it so Start can return.
                          stayed = dlg.Visible AndAlso dlg.DialogResult = DialogResult.None
                          C(Of Button)(dlg, "btnCancel").PerformClick()
                      End Sub,
                      Sub(dlg) C(Of Button)(dlg, "btnOk").PerformClick())
                ' The range error comes first, then the cancel message.
                Assert.Equal("受注Noの範囲指定が不正です", scr.Messages(0))
                Assert.StartsWith("納品書　詳細設定：キャンセル", scr.Messages(1))
            End Using
            Assert.True(stayed)
            ' The refused range never reaches the conditions, so JyuNoFr is still empty.
            Assert.Equal("", Joken("JyuNoFr"))
            Assert.Null(Kyoyu("SurInjiDecZero"))
        End Sub

    End Class

End Namespace

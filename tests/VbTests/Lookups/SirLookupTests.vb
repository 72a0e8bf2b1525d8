Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.Lookups.LookupCaller

Namespace Lookups

    ''' <summary>
    ''' 仕入伝票参照 (FK03Sir with FRM_FK03_SIR): purchase slips of the test supplier TLKS1: an open
    ''' usual one, a booked and allocated one, an open import-cost one, and a deleted one in the
    ''' history table.
    ''' </summary>
    Public Class SirLookupTests
        Inherits LookupTestBase(Of FK03Sir.gtypFK03Sir)

        ''' <summary>
        ''' Slip number of the import-cost slip; every listing the tests read puts it ahead of C_NO2
        ''' and C_NO1.
        ''' </summary>
        Private Const C_NO3 As Integer = 980003

        Public Sub New()
            ' The base receives the header and body tables, each with DATA_NO, the key that every
            ' row seeded below carries.
            MyBase.New("D31_SIR_HD DATA_NO", "D32_SIR_BD DATA_NO")
            ' Product codes go only into the body rows. Slips 1 and 3 carry TLKH1 and slip 2
            ' carries TLKH2, which is why the product search in the second test keeps C_NO3 and
            ' C_NO1.
            PutSlip(C_NO1, 0, "TLKH1", "仕入試験1", FKDef.genmSirDenTypeFl.Normal, 0, FKDef.genmKeijoFl.Mi)
            ' This is the only slip with HAIFU_SUMI_FL 1 and KEIJO_FL Sumi. The allocated-slip
            ' exclusion therefore drops it, and the booked filter keeps it alone.
            PutSlip(C_NO2, 0, "TLKH2", "仕入試験2", FKDef.genmSirDenTypeFl.Normal, 1, FKDef.genmKeijoFl.Sumi)
            ' This is the only import-cost slip. It alone remains once the Normal kind box is
            ' cleared, and any search limited to Normal leaves it out.
            PutSlip(C_NO3, 0, "TLKH1", "仕入試験3", FKDef.genmSirDenTypeFl.ImportCost, 0, FKDef.genmKeijoFl.Mi)
            ' A Delete log flag goes to PutRow for both rows. Only the test that passes Include as
            ' the log condition lists this slip.
            PutSlip(C_NO_DEL, FKDef.genmLogKbn.Delete, "TLKH1", "仕入試験9", FKDef.genmSirDenTypeFl.Normal, 0, FKDef.genmKeijoFl.Mi)
        End Sub

        Protected Overrides Sub EndSansyo()
            FK03Sir.EndSansyo()
        End Sub

        ''' <summary>
        ''' Writes one header row and one single-line body row (MEI_SEQ 1, LINE_NO 1, quantity 1)
        ''' for supplier TLKS1, with DEN_NO equal to the data number. No SIRSK_RM is written here,
        ''' yet the first test reads 試験仕 back as the SIRSK_RM of its picked slip.
        ''' </summary>
        Private Shared Sub PutSlip(ByVal PI_No As Integer, ByVal PI_LogFl As Integer, ByVal PI_HinCd As String, ByVal PI_Kenmei As String,
                                   ByVal PI_Type As Integer, ByVal PI_Haifu As Integer, ByVal PI_KeijoFl As Integer)
            LookupRows.PutRow("D31_SIR_HD", PI_LogFl, "DATA_NO, DEN_NO, DEN_YMD, SIRSK_CD, SIRSK_NM1, KENMEI, TAN_CD, SIR_DEN_TYPE_FL, HAIFU_SUMI_FL, KEIJO_FL",
                              PI_No, PI_No, LookupRows.Today, "TLKS1", "試験仕入先", PI_Kenmei, "9999", PI_Type, PI_Haifu, PI_KeijoFl)
            LookupRows.PutRow("D32_SIR_BD", PI_LogFl, "DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, SUR", PI_No, 1, 1, PI_HinCd, 1)
        End Sub

        ''' <summary>
        ''' Wraps the base Show with a ShowSansyo call whose booked condition always starts at Any,
        ''' so the tests change it only through the radio buttons. The script runs against the open
        ''' dialog.
        ''' </summary>
        Private Overloads Function Show(ByVal PI_Type As Integer, ByVal PI_Haifu As Integer, ByVal PI_Log As FK03Sir.genmFK03SirInitialCond_LogData,
                                        ByVal PI_Script As Action(Of Form)) As Integer
            Return Show(Function(owner As Form, ByRef lst As List(Of FK03Sir.gtypFK03Sir)) FK03Sir.ShowSansyo(owner, lst, PI_Type, PI_Haifu,
                            FK03Sir.genmFK03InitialCond_KeijoFl.Any, True, False, PI_Log), PI_Script)
        End Function

        ''' <summary>
        ''' Every seeded slip belongs to TLKS1, so this F1 search lists each slip that the dialog's
        ''' other conditions allow.
        ''' </summary>
        Private Shared Sub SearchSupplier(ByVal PI_Dlg As Form)
            Ctl(Of Ctl_GcCdBox)(PI_Dlg, "txtSirskCd").Text = "TLKS1"
            Press(PI_Dlg, Keys.F1)
        End Sub

        <Fact>
        Public Sub PicksUsualSlipsLeavingOutTheAllocatedOnesAsTheCallersLockedBitsSay()
            Dim locked As Boolean() = Nothing
            Dim listed As String() = Nothing
            ' Adding Lock to Normal and to Checked makes the dialog show those choices as fixed.
            ' The kind box is disabled, and the exclusion box is ticked and disabled.
            Dim ret As Integer = Show(FK03Sir.genmFK03SirDenTypeBit.Normal Or FK03Sir.genmFK03SirDenTypeBit.Lock,
                                      FK03Sir.genmFK03HaifuZumiJogaiBit.Checked Or FK03Sir.genmFK03HaifuZumiJogaiBit.Lock,
                                      FK03Sir.genmFK03SirInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    ' Read before the search, so the captured state is the one ShowSansyo set up
                    ' from the bits.
                    locked = New Boolean() {Ctl(Of CheckBox)(dlg, "chkSirDenType_Normal").Enabled, Ctl(Of CheckBox)(dlg, "chkHaifuZumiJogai").Enabled,
                                            Ctl(Of CheckBox)(dlg, "chkHaifuZumiJogai").Checked}
                    SearchSupplier(dlg)
                    listed = Column(dlg, 1)
                    ' F5 takes the listed row; ShowSansyo then returns 0 and fills m_Picked.
                    Press(dlg, Keys.F5)
                End Sub)

            Assert.Equal(New Boolean() {False, False, True}, locked)
            ' C_NO2 drops out as allocated and C_NO3 as import-cost. The deleted slip drops out
            ' because log data is OutOfUse, which leaves C_NO1 alone.
            Assert.Equal(New String() {CStr(C_NO1)}, listed)
            Assert.Equal(0, ret)
            Assert.Equal(C_NO1, m_Picked.Single().DATA_NO)
            Assert.Equal("試験仕", m_Picked(0).SIRSK_RM)
            Assert.Equal(FKDef.genmSirDenTypeFl.Normal, m_Picked(0).SIR_DEN_TYPE_FL)
        End Sub

        <Fact>
        Public Sub SlipKindsBookedStateAndTheProductOfALineNarrowTheSearch()
            Dim hidden As Boolean = False
            Dim all, importOnly, noKind, booked, byHin As String()
            all = Nothing : importOnly = Nothing : noKind = Nothing : booked = Nothing : byHin = Nothing
            ' Any leaves both kind boxes ticked and Hide takes the allocated exclusion off the
            ' dialog, so the first search lists all three live slips.
            Dim ret As Integer = Show(FK03Sir.genmFK03SirDenTypeBit.Any, FK03Sir.genmFK03HaifuZumiJogaiBit.Hide,
                                      FK03Sir.genmFK03SirInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    hidden = Not Ctl(Of CheckBox)(dlg, "chkHaifuZumiJogai").Visible
                    SearchSupplier(dlg)
                    all = Column(dlg, 1)
                    Ctl(Of CheckBox)(dlg, "chkSirDenType_Normal").Checked = False
                    Press(dlg, Keys.F1)
                    importOnly = Column(dlg, 1)
                    ' With neither kind ticked the search does not run: the grid comes back empty
                    ' and the dialog reports a message.
                    Ctl(Of CheckBox)(dlg, "chkSirDenType_ImportCost").Checked = False
                    Press(dlg, Keys.F1)
                    noKind = Column(dlg, 1)
                    Ctl(Of CheckBox)(dlg, "chkSirDenType_Normal").Checked = True
                    Ctl(Of CheckBox)(dlg, "chkSirDenType_ImportCost").Checked = True
                    ' Booked only: of the live slips, just C_NO2 has KEIJO_FL Sumi.
                    Ctl(Of RadioButton)(dlg, "radKeijoFl_Sumi").Checked = True
                    Press(dlg, Keys.F1)
                    booked = Column(dlg, 1)
                    ' Back to any booked state, so the product search below differs from the first
                    ' full listing only by the product code.
                    Ctl(Of RadioButton)(dlg, "radKeijoFl_Any").Checked = True
                    Press(dlg, Keys.F8)
                    Ctl(Of Ctl_GcCdBox)(dlg, "txtHinCd").Text = "TLKH1"
                    Press(dlg, Keys.F1)
                    byHin = Column(dlg, 1)
                    ' Escape closes without a pick, and ShowSansyo returns 100 instead of the 0
                    ' seen after F5.
                    Press(dlg, Keys.Escape)
                End Sub)

            Assert.True(hidden)
            Assert.Equal(New String() {CStr(C_NO3), CStr(C_NO2), CStr(C_NO1)}, all)
            Assert.Equal(New String() {CStr(C_NO3)}, importOnly)
            Assert.Empty(noKind)
            Assert.Contains("伝票種類を選択してください。", m_Caller.Messages)
            Assert.Equal(New String() {CStr(C_NO2)}, booked)
            Assert.Equal(New String() {CStr(C_NO3), CStr(C_NO1)}, byHin)
            Assert.Equal(100, ret)
        End Sub

        <Fact>
        Public Sub DeletedSlipsAreListedWithTheCurrentOnesAndReadByDataNumber()
            Dim marks As String() = Nothing
            ' Normal only, with no allocated exclusion and log data included. C_NO3 drops out as
            ' import-cost, while the deleted slip joins C_NO2 and C_NO1.
            Show(FK03Sir.genmFK03SirDenTypeBit.Normal, 0, FK03Sir.genmFK03SirInitialCond_LogData.Include,
                Sub(dlg)
                    SearchSupplier(dlg)
                    marks = Column(dlg, 0)
                    Press(dlg, Keys.F5)
                End Sub)
            ' Column 0 marks the history slip with ■ and the current ones with □, in the same
            ' order as the picked list.
            Assert.Equal(New String() {"■", "□", "□"}, marks)
            Assert.Equal(New Integer() {C_NO_DEL, C_NO2, C_NO1}, m_Picked.Select(Function(d) d.DATA_NO).ToArray())
            Assert.Equal(FKDef.genmLogKbn.Delete, m_Picked(0).LOG_FL)

            Dim one As New FK03Sir.gtypFK03Sir
            Dim msg As String = ""
            ' GetOneDenpyoWithLog also reaches the deleted slip by its data number. It returns 0
            ' and the KENMEI the slip was seeded with.
            Assert.Equal(0, FK03Sir.GetOneDenpyoWithLog(C_NO_DEL, one, msg))
            Assert.Equal("仕入試験9", one.KENMEI)
            Dim lst As New List(Of FK03Sir.gtypFK03Sir)
            ' The list reader returns 0 for the current allocated slip, and the row carries its
            ' seeded HAIFU_SUMI_FL of 1.
            Assert.Equal(0, FK03Sir.GetDenpyoLstWithLog(C_NO2, lst, msg))
            Assert.Equal(1, lst(0).HAIFU_SUMI_FL)
        End Sub

    End Class

End Namespace

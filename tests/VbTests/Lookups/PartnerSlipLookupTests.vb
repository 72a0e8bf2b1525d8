Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.Lookups.LookupCaller

Namespace Lookups

    ''' <summary>
    ''' The tests that the lookups of a partner's slips with a state (orders shipped or not, purchase
    ''' orders received or not, sales slips booked or not) share: slips of the test partner, the first
    ''' not done yet, the second done, a deleted one in the history table, and a history row of a
    ''' change (LOG_FL 2), which is no deleted slip and never listed.
    ''' </summary>
    Public MustInherit Class PartnerSlipLookupTests(Of T)
        Inherits LookupTestBase(Of T)

        Private ReadOnly m_PartnerBox, m_PartnerCd, m_Rm, m_StateRadio, m_DoneRadio, m_Kenmei As String

        ''' <param name="PI_TblKeys">the header and line tables with their data No (D06_JYU_HD JDATA_NO …)</param>
        ''' <param name="PI_PartnerBox">the partner's code box (txtTokskCd) and code (TLKT1), whose short name the slips carry</param>
        ''' <param name="PI_StateRadio">the state's radio buttons (radSyukkaFl: _Any and PI_DoneRadio, _All for shipped)</param>
        ''' <param name="PI_Kenmei">件名 of the slips before their number (受注試験: 受注試験1 …)</param>
        Protected Sub New(ByVal PI_TblKeys As String(), ByVal PI_PartnerBox As String, ByVal PI_PartnerCd As String, ByVal PI_Rm As String,
                          ByVal PI_StateRadio As String, ByVal PI_DoneRadio As String, ByVal PI_Kenmei As String)
            MyBase.New(PI_TblKeys)
            m_PartnerBox = PI_PartnerBox
            m_PartnerCd = PI_PartnerCd
            m_Rm = PI_Rm
            m_StateRadio = PI_StateRadio
            m_DoneRadio = PI_DoneRadio
            m_Kenmei = PI_Kenmei
            PutSlip(C_NO1, 0, "TLKH1", m_Kenmei & "1", False)
            PutSlip(C_NO2, 0, "TLKH2", m_Kenmei & "2", True)
            PutSlip(C_NO_DEL, FKDef.genmLogKbn.Delete, "TLKH1", m_Kenmei & "3", False)
            PutSlip(C_NO1, FKDef.genmLogKbn.Update, "TLKH1", m_Kenmei & "1", False)
        End Sub

        ''' <summary>A slip of the partner (its header and one line of product PI_HinCd), done or not.</summary>
        Protected MustOverride Sub PutSlip(ByVal PI_No As Integer, ByVal PI_LogFl As Integer, ByVal PI_HinCd As String, ByVal PI_Kenmei As String, ByVal PI_Done As Boolean)

        ''' <summary>Show with the module's conditions: only the slips not done yet (or all), several picked, the deleted slips offered.</summary>
        Protected MustOverride Function ShowLookup(ByVal PI_NotDoneOnly As Boolean, ByVal PI_Multi As Boolean, ByVal PI_LogData As Boolean,
                                                   ByVal PI_Script As Action(Of Form)) As Integer

        ''' <summary>What the tests read of a picked slip.</summary>
        Protected MustOverride Function Fields(ByVal PI_Slip As T) As (DataNo As Integer, Rm As String, Kenmei As String, LogFl As FKDef.genmLogKbn)

        ''' <summary>The module's GetOneDenpyoWithLog and GetDenpyoLstWithLog (by the slip No of data No PI_No).</summary>
        Protected MustOverride Function ReadOne(ByVal PI_DataNo As Integer, ByRef PO_Slip As T, ByRef PO_ErrMsg As String) As Integer
        Protected MustOverride Function ReadLst(ByVal PI_No As Integer, ByRef PO_Lst As List(Of T), ByRef PO_ErrMsg As String) As Integer

        Protected Sub SearchPartner(ByVal PI_Dlg As Form)
            Ctl(Of Ctl_GcCdBox)(PI_Dlg, m_PartnerBox).Text = m_PartnerCd
            Press(PI_Dlg, Keys.F1)
        End Sub

        <Fact>
        Public Sub PicksASlipNotDoneYetOfThePartner()
            Dim listed As String() = Nothing
            Dim ret As Integer = ShowLookup(True, False, False,
                Sub(dlg)
                    SearchPartner(dlg)
                    listed = Column(dlg, 1)
                    PickRow(dlg, 0)
                    Press(dlg, Keys.F5)
                End Sub)

            Assert.Equal(New String() {CStr(C_NO1)}, listed)
            Assert.Equal(0, ret)
            Assert.Equal(1, m_Picked.Count)
            Assert.Equal(C_NO1, Fields(m_Picked(0)).DataNo)
            Assert.Equal(m_Rm, Fields(m_Picked(0)).Rm)
            Assert.Equal(m_Kenmei & "1", Fields(m_Picked(0)).Kenmei)
            Assert.Equal(CType(0, FKDef.genmLogKbn), Fields(m_Picked(0)).LogFl)
        End Sub

        <Fact>
        Public Sub DetailConditionsNarrowByTheProductOfALineAndEscClosesWithoutAPick()
            Dim all As String() = Nothing, done As String() = Nothing, byHin As String() = Nothing
            Dim ret As Integer = ShowLookup(False, False, False,
                Sub(dlg)
                    SearchPartner(dlg)
                    all = Column(dlg, 1)
                    Ctl(Of RadioButton)(dlg, m_StateRadio & m_DoneRadio).Checked = True
                    Press(dlg, Keys.F1)
                    done = Column(dlg, 1)
                    Ctl(Of RadioButton)(dlg, m_StateRadio & "_Any").Checked = True
                    Press(dlg, Keys.F8)
                    Assert.True(Ctl(Of Panel)(dlg, "pnlJoken2").Visible)
                    Ctl(Of Ctl_GcCdBox)(dlg, "txtHinCd").Text = "TLKH1"
                    Press(dlg, Keys.F1)
                    byHin = Column(dlg, 1)
                    Press(dlg, Keys.Escape)
                End Sub)

            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, all)
            Assert.Equal(New String() {CStr(C_NO2)}, done)
            Assert.Equal(New String() {CStr(C_NO1)}, byHin)
            Assert.Equal(100, ret)
            Assert.Empty(m_Picked)
        End Sub

        <Fact>
        Public Sub DeletedSlipsAreListedWithTheCurrentOnesOrLeftOut()
            Dim logShown As Boolean = False
            Dim listed As String() = Nothing
            Dim marks As String() = Nothing, declude As String() = Nothing
            Dim ret As Integer = ShowLookup(False, True, True,
                Sub(dlg)
                    logShown = Ctl(Of Panel)(dlg, "pnlLogData").Visible
                    SearchPartner(dlg)
                    listed = Column(dlg, 1)
                    marks = Column(dlg, 0)
                    Press(dlg, Keys.F5)
                End Sub)
            Assert.True(logShown)
            Assert.Equal(New String() {CStr(C_NO_DEL), CStr(C_NO2), CStr(C_NO1)}, listed)
            Assert.Equal(New String() {"■", "□", "□"}, marks)
            Assert.Equal(0, ret)
            Assert.Equal(New Integer() {C_NO_DEL, C_NO2, C_NO1}, m_Picked.Select(Function(d) Fields(d).DataNo).ToArray())
            Assert.Equal(FKDef.genmLogKbn.Delete, Fields(m_Picked(0)).LogFl)

            ' The kept form again: 含めない leaves the deleted slip out.
            ShowLookup(False, True, True,
                Sub(dlg)
                    Ctl(Of RadioButton)(dlg, "radLogData_Declude").Checked = True
                    Press(dlg, Keys.F1)
                    declude = Column(dlg, 1)
                    Press(dlg, Keys.Escape)
                End Sub)
            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, declude)
        End Sub

        <Fact>
        Public Sub ReadsOneSlipOrThoseOfASlipNumberWithTheDeletedOnes()
            Dim one As T = Nothing
            Dim msg As String = ""
            Assert.Equal(FNC_OK, ReadOne(C_NO_DEL, one, msg))
            Assert.Equal(m_Kenmei & "3", Fields(one).Kenmei)
            Assert.Equal(FKDef.genmLogKbn.Delete, Fields(one).LogFl)

            Dim lst As New List(Of T)
            Assert.Equal(FNC_OK, ReadLst(C_NO2, lst, msg))
            Assert.Equal(1, lst.Count)
            Assert.Equal(m_Rm, Fields(lst(0)).Rm)
        End Sub

    End Class

End Namespace

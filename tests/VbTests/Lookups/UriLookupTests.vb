Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.Lookups.LookupCaller

Namespace Lookups

    ''' <summary>
    ''' 売上伝票検索 (FK03Uri with FRM_FK03_URI): sales slips of the test customer TLKT1, the first not
    ''' booked yet, the second booked, and a deleted one in the history table.
    ''' </summary>
    Public Class UriLookupTests
        Implements IDisposable

        Private ReadOnly m_Caller As New LookupCaller()

        Public Sub New()
            LookupRows.PutMasters()
            LookupRows.RemoveRows("D11_URI_HD DATA_NO", "D12_URI_BD DATA_NO")
            PutSlip(C_NO1, 0, "TLKH1", "売上試験1", 0)
            PutSlip(C_NO2, 0, "TLKH2", "売上試験2", FKDef.genmKeijoFl.Sumi)
            PutSlip(C_NO_DEL, FKDef.genmLogKbn.Delete, "TLKH1", "売上試験3", 0)
            ' A history row of a change (LOG_FL 2) is no deleted slip and never listed.
            PutSlip(C_NO1, FKDef.genmLogKbn.Update, "TLKH1", "売上試験1", 0)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            FK03Uri.EndSansyo()
            m_Caller.Dispose()
            LookupRows.RemoveRows("D11_URI_HD DATA_NO", "D12_URI_BD DATA_NO")
            LookupRows.RemoveMasters()
        End Sub

        Private Shared Sub PutSlip(ByVal PI_No As Integer, ByVal PI_LogFl As Integer, ByVal PI_HinCd As String, ByVal PI_Kenmei As String, ByVal PI_KeijoFl As Integer)
            LookupRows.PutRow("D11_URI_HD", PI_LogFl, "DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, TOKSK_NM1, KENMEI, TAN_CD, KEIJO_FL",
                              PI_No, PI_No, LookupRows.Today, "TLKT1", "試験得意先", PI_Kenmei, "9999", PI_KeijoFl)
            LookupRows.PutRow("D12_URI_BD", PI_LogFl, "DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, SUR", PI_No, 1, 1, PI_HinCd, 1)
        End Sub

        ''' <summary>The orders picked by the last Show</summary>
        Private m_Picked As List(Of FK03Uri.gtypFK03Uri)

        Private Function Show(ByVal PI_KeijoFl As FK03Uri.genmFK03InitialCond_KeijoFl, ByVal PI_Multi As Boolean,
                              ByVal PI_Log As FK03Uri.genmFK03UriInitialCond_LogData, ByVal PI_Script As Action(Of Form)) As Integer
            Dim lst As New List(Of FK03Uri.gtypFK03Uri)
            Dim ret As Integer = m_Caller.Open(Function(owner) FK03Uri.ShowSansyo(owner, lst, PI_KeijoFl, PI_Multi, False, PI_Log), PI_Script)
            m_Picked = lst
            Return ret
        End Function

        Private Shared Sub SearchCustomer(ByVal PI_Dlg As Form)
            Ctl(Of Ctl_GcCdBox)(PI_Dlg, "txtTokskCd").Text = "TLKT1"
            Press(PI_Dlg, Keys.F1)
        End Sub

        <Fact>
        Public Sub PicksASalesSlipNotBookedYetOfTheCustomer()
            Dim listed As String() = Nothing
            Dim ret As Integer = Show(FK03Uri.genmFK03InitialCond_KeijoFl.Mi, False, FK03Uri.genmFK03UriInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    SearchCustomer(dlg)
                    listed = Column(dlg, 1)
                    PickRow(dlg, 0)
                    Press(dlg, Keys.F5)
                End Sub)

            Assert.Equal(New String() {CStr(C_NO1)}, listed)
            Assert.Equal(0, ret)
            Assert.Equal(1, m_Picked.Count)
            Assert.Equal(C_NO1, m_Picked(0).DATA_NO)
            Assert.Equal("試験得", m_Picked(0).TOKSK_RM)
            Assert.Equal("売上試験1", m_Picked(0).KENMEI)
            Assert.Equal(CType(0, FKDef.genmLogKbn), m_Picked(0).LOG_FL)
        End Sub

        <Fact>
        Public Sub DetailConditionsNarrowByTheProductOfALineAndEscClosesWithoutAPick()
            Dim all As String() = Nothing, booked As String() = Nothing, byHin As String() = Nothing
            Dim ret As Integer = Show(FK03Uri.genmFK03InitialCond_KeijoFl.Any, False, FK03Uri.genmFK03UriInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    SearchCustomer(dlg)
                    all = Column(dlg, 1)
                    Ctl(Of RadioButton)(dlg, "radKeijoFl_Sumi").Checked = True
                    Press(dlg, Keys.F1)
                    booked = Column(dlg, 1)
                    Ctl(Of RadioButton)(dlg, "radKeijoFl_Any").Checked = True
                    Press(dlg, Keys.F8)
                    Assert.True(Ctl(Of Panel)(dlg, "pnlJoken2").Visible)
                    Ctl(Of Ctl_GcCdBox)(dlg, "txtHinCd").Text = "TLKH1"
                    Press(dlg, Keys.F1)
                    byHin = Column(dlg, 1)
                    Press(dlg, Keys.Escape)
                End Sub)

            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, all)
            Assert.Equal(New String() {CStr(C_NO2)}, booked)
            Assert.Equal(New String() {CStr(C_NO1)}, byHin)
            Assert.Equal(100, ret)
            Assert.Empty(m_Picked)
        End Sub

        <Fact>
        Public Sub DeletedSalesSlipsAreListedWithTheCurrentOnesOrLeftOut()
            Dim logShown As Boolean = False
            Dim listed As String() = Nothing
            Dim marks As String() = Nothing, declude As String() = Nothing
            Dim ret As Integer = Show(FK03Uri.genmFK03InitialCond_KeijoFl.Any, True, FK03Uri.genmFK03UriInitialCond_LogData.Include,
                Sub(dlg)
                    logShown = Ctl(Of Panel)(dlg, "pnlLogData").Visible
                    SearchCustomer(dlg)
                    listed = Column(dlg, 1)
                    marks = Column(dlg, 0)
                    Press(dlg, Keys.F5)
                End Sub)
            Assert.True(logShown)
            Assert.Equal(New String() {CStr(C_NO_DEL), CStr(C_NO2), CStr(C_NO1)}, listed)
            Assert.Equal(New String() {"■", "□", "□"}, marks)
            Assert.Equal(0, ret)
            Assert.Equal(New Integer() {C_NO_DEL, C_NO2, C_NO1}, m_Picked.Select(Function(d) d.DATA_NO).ToArray())
            Assert.Equal(FKDef.genmLogKbn.Delete, m_Picked(0).LOG_FL)

            ' The kept form again: 含めない leaves the deleted slip out.
            Show(FK03Uri.genmFK03InitialCond_KeijoFl.Any, True, FK03Uri.genmFK03UriInitialCond_LogData.Include,
                Sub(dlg)
                    Ctl(Of RadioButton)(dlg, "radLogData_Declude").Checked = True
                    Press(dlg, Keys.F1)
                    declude = Column(dlg, 1)
                    Press(dlg, Keys.Escape)
                End Sub)
            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, declude)
        End Sub

        <Fact>
        Public Sub ReadsOneSalesSlipOrThoseOfASlipNumberWithTheDeletedOnes()
            Dim one As New FK03Uri.gtypFK03Uri
            Dim msg As String = ""
            Assert.Equal(0, FK03Uri.GetOneDenpyoWithLog(C_NO_DEL, one, msg))
            Assert.Equal("売上試験3", one.KENMEI)
            Assert.Equal(FKDef.genmLogKbn.Delete, one.LOG_FL)

            Dim lst As New List(Of FK03Uri.gtypFK03Uri)
            Assert.Equal(0, FK03Uri.GetDenpyoLstWithLog(C_NO2, lst, msg))
            Assert.Equal(1, lst.Count)
            Assert.Equal("試験得", lst(0).TOKSK_RM)
        End Sub

    End Class

End Namespace

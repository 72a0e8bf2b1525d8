Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.Lookups.LookupCaller

Namespace Lookups

    ''' <summary>
    ''' 受注参照 (FK03Jyu with FRM_FK03_JYU): orders of the test customer TLKT1, the first not
    ''' shipped yet, the second shipped, and a deleted one in the history table.
    ''' </summary>
    Public Class JyuLookupTests
        Implements IDisposable

        Private ReadOnly m_Caller As New LookupCaller()

        Public Sub New()
            LookupRows.PutMasters()
            LookupRows.RemoveRows("D06_JYU_HD JDATA_NO", "D07_JYU_BD JDATA_NO")
            PutOrder(C_NO1, 0, "TLKH1", "受注試験1", 0)
            PutOrder(C_NO2, 0, "TLKH2", "受注試験2", FKDef.genmSyukkaFl.All)
            PutOrder(C_NO_DEL, FKDef.genmLogKbn.Delete, "TLKH1", "受注試験3", 0)
            ' A history row of a change (LOG_FL 2) is no deleted slip and never listed.
            PutOrder(C_NO1, FKDef.genmLogKbn.Update, "TLKH1", "受注試験1", 0)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            FK03Jyu.EndSansyo()
            m_Caller.Dispose()
            LookupRows.RemoveRows("D06_JYU_HD JDATA_NO", "D07_JYU_BD JDATA_NO")
            LookupRows.RemoveMasters()
        End Sub

        Private Shared Sub PutOrder(ByVal PI_No As Integer, ByVal PI_LogFl As Integer, ByVal PI_HinCd As String, ByVal PI_Kenmei As String, ByVal PI_SyukkaFl As Integer)
            LookupRows.PutRow("D06_JYU_HD", PI_LogFl, "JDATA_NO, JYU_NO, DEN_YMD, TOKSK_CD, TOKSK_NM1, KENMEI, TAN_CD",
                              PI_No, CStr(PI_No).PadLeft(9), LookupRows.Today, "TLKT1", "試験得意先", PI_Kenmei, "9999")
            LookupRows.PutRow("D07_JYU_BD", PI_LogFl, "JDATA_NO, JMEI_SEQ, LINE_NO, HIN_CD, SUR, SYUKKA_FL", PI_No, 1, 1, PI_HinCd, 1, PI_SyukkaFl)
        End Sub

        ''' <summary>The orders picked by the last Show</summary>
        Private m_Picked As List(Of FK03Jyu.gtypFK03Jyu)

        Private Function Show(ByVal PI_SyukkaFl As FK03Jyu.genmFK03InitialCond_SyukkaFl, ByVal PI_Multi As Boolean,
                              ByVal PI_Log As FK03Jyu.genmFK03JyuInitialCond_LogData, ByVal PI_Script As Action(Of Form)) As Integer
            Dim lst As New List(Of FK03Jyu.gtypFK03Jyu)
            Dim ret As Integer = m_Caller.Open(Function(owner) FK03Jyu.ShowSansyo(owner, lst, PI_SyukkaFl, PI_Multi, False, PI_Log), PI_Script)
            m_Picked = lst
            Return ret
        End Function

        Private Shared Sub SearchCustomer(ByVal PI_Dlg As Form)
            Ctl(Of Ctl_GcCdBox)(PI_Dlg, "txtTokskCd").Text = "TLKT1"
            Press(PI_Dlg, Keys.F1)
        End Sub

        <Fact>
        Public Sub PicksAnOrderNotShippedYetOfTheCustomer()
            Dim listed As String() = Nothing
            Dim ret As Integer = Show(FK03Jyu.genmFK03InitialCond_SyukkaFl.Mi, False, FK03Jyu.genmFK03JyuInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    SearchCustomer(dlg)
                    listed = Column(dlg, 1)
                    PickRow(dlg, 0)
                    Press(dlg, Keys.F5)
                End Sub)

            Assert.Equal(New String() {CStr(C_NO1)}, listed)
            Assert.Equal(0, ret)
            Assert.Equal(1, m_Picked.Count)
            Assert.Equal(C_NO1, m_Picked(0).JDATA_NO)
            Assert.Equal("試験得", m_Picked(0).TOKSK_RM)
            Assert.Equal("受注試験1", m_Picked(0).KENMEI)
            Assert.Equal(CType(0, FKDef.genmLogKbn), m_Picked(0).LOG_FL)
        End Sub

        <Fact>
        Public Sub DetailConditionsNarrowByTheProductOfALineAndEscClosesWithoutAPick()
            Dim all As String() = Nothing, shipped As String() = Nothing, byHin As String() = Nothing
            Dim ret As Integer = Show(FK03Jyu.genmFK03InitialCond_SyukkaFl.Any, False, FK03Jyu.genmFK03JyuInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    SearchCustomer(dlg)
                    all = Column(dlg, 1)
                    Ctl(Of RadioButton)(dlg, "radSyukkaFl_All").Checked = True
                    Press(dlg, Keys.F1)
                    shipped = Column(dlg, 1)
                    Ctl(Of RadioButton)(dlg, "radSyukkaFl_Any").Checked = True
                    Press(dlg, Keys.F8)
                    Assert.True(Ctl(Of Panel)(dlg, "pnlJoken2").Visible)
                    Ctl(Of Ctl_GcCdBox)(dlg, "txtHinCd").Text = "TLKH1"
                    Press(dlg, Keys.F1)
                    byHin = Column(dlg, 1)
                    Press(dlg, Keys.Escape)
                End Sub)

            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, all)
            Assert.Equal(New String() {CStr(C_NO2)}, shipped)
            Assert.Equal(New String() {CStr(C_NO1)}, byHin)
            Assert.Equal(100, ret)
            Assert.Empty(m_Picked)
        End Sub

        <Fact>
        Public Sub DeletedOrdersAreOfferedOnlyWhenTheCallerAsksForTheLogData()
            Dim logShown As Boolean = True
            Dim listed As String() = Nothing
            Show(FK03Jyu.genmFK03InitialCond_SyukkaFl.Any, True, FK03Jyu.genmFK03JyuInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    logShown = Ctl(Of Panel)(dlg, "pnlLogData").Visible
                    SearchCustomer(dlg)
                    listed = Column(dlg, 1)
                    Press(dlg, Keys.Escape)
                End Sub)
            Assert.False(logShown)
            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, listed)

            ' A new form after EndSansyo takes the new initial conditions: deleted slips included.
            FK03Jyu.EndSansyo()
            Dim marks As String() = Nothing, declude As String() = Nothing
            Dim ret As Integer = Show(FK03Jyu.genmFK03InitialCond_SyukkaFl.Any, True, FK03Jyu.genmFK03JyuInitialCond_LogData.Include,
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
            Assert.Equal(New Integer() {C_NO_DEL, C_NO2, C_NO1}, m_Picked.Select(Function(d) d.JDATA_NO).ToArray())
            Assert.Equal(FKDef.genmLogKbn.Delete, m_Picked(0).LOG_FL)

            ' The kept form again: 含めない leaves the deleted slip out.
            Show(FK03Jyu.genmFK03InitialCond_SyukkaFl.Any, True, FK03Jyu.genmFK03JyuInitialCond_LogData.Include,
                Sub(dlg)
                    Ctl(Of RadioButton)(dlg, "radLogData_Declude").Checked = True
                    Press(dlg, Keys.F1)
                    declude = Column(dlg, 1)
                    Press(dlg, Keys.Escape)
                End Sub)
            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, declude)
        End Sub

        <Fact>
        Public Sub ReadsOneOrderOrTheOrdersOfAnOrderNumberWithTheDeletedOnes()
            Dim one As New FK03Jyu.gtypFK03Jyu
            Dim msg As String = ""
            Assert.Equal(FNC_OK, FK03Jyu.GetOneDenpyoWithLog(C_NO_DEL, one, msg))
            Assert.Equal("受注試験3", one.KENMEI)
            Assert.Equal(FKDef.genmLogKbn.Delete, one.LOG_FL)

            Dim lst As New List(Of FK03Jyu.gtypFK03Jyu)
            Assert.Equal(FNC_OK, FK03Jyu.GetDenpyoLstWithLog(CStr(C_NO2), lst, msg))
            Assert.Equal(1, lst.Count)
            Assert.Equal("試験得", lst(0).TOKSK_RM)
        End Sub

    End Class

End Namespace

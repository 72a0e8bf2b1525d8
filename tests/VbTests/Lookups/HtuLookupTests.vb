Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.Lookups.LookupCaller

Namespace Lookups

    ''' <summary>
    ''' 発注検索 (FK03Htu with FRM_FK03_HTU): purchase orders of the test supplier TLKS1, the first
    ''' not received yet, the second received, and a deleted one in the history table.
    ''' </summary>
    Public Class HtuLookupTests
        Implements IDisposable

        Private ReadOnly m_Caller As New LookupCaller()

        Public Sub New()
            LookupRows.PutMasters()
            LookupRows.RemoveRows("D21_HTU_HD HDATA_NO", "D22_HTU_BD HDATA_NO")
            PutOrder(C_NO1, 0, "TLKH1", "発注試験1", 0)
            PutOrder(C_NO2, 0, "TLKH2", "発注試験2", 1)
            PutOrder(C_NO_DEL, FKDef.genmLogKbn.Delete, "TLKH1", "発注試験3", 0)
            ' A history row of a change (LOG_FL 2) is no deleted slip and never listed.
            PutOrder(C_NO1, FKDef.genmLogKbn.Update, "TLKH1", "発注試験1", 0)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            FK03Htu.EndSansyo()
            m_Caller.Dispose()
            LookupRows.RemoveRows("D21_HTU_HD HDATA_NO", "D22_HTU_BD HDATA_NO")
            LookupRows.RemoveMasters()
        End Sub

        Private Shared Sub PutOrder(ByVal PI_No As Integer, ByVal PI_LogFl As Integer, ByVal PI_HinCd As String, ByVal PI_Kenmei As String, ByVal PI_NyuukaFl As Integer)
            LookupRows.PutRow("D21_HTU_HD", PI_LogFl, "HDATA_NO, HTU_NO, DEN_YMD, SIRSK_CD, SIRSK_NM1, KENMEI, TAN_CD",
                              PI_No, CStr(PI_No).PadLeft(9), LookupRows.Today, "TLKS1", "試験仕入先", PI_Kenmei, "9999")
            LookupRows.PutRow("D22_HTU_BD", PI_LogFl, "HDATA_NO, HMEI_SEQ, LINE_NO, HIN_CD, SUR, NYUUKA_FL", PI_No, 1, 1, PI_HinCd, 1, PI_NyuukaFl)
        End Sub

        ''' <summary>The orders picked by the last Show</summary>
        Private m_Picked As List(Of FK03Htu.gtypFK03Htu)

        Private Function Show(ByVal PI_NyuukaFl As FK03Htu.genmFK03InitialCond_NyuukaFl, ByVal PI_Multi As Boolean,
                              ByVal PI_Log As FK03Htu.genmFK03HtuInitialCond_LogData, ByVal PI_Script As Action(Of Form)) As Integer
            Dim lst As New List(Of FK03Htu.gtypFK03Htu)
            Dim ret As Integer = m_Caller.Open(Function(owner) FK03Htu.ShowSansyo(owner, lst, PI_NyuukaFl, PI_Multi, False, PI_Log), PI_Script)
            m_Picked = lst
            Return ret
        End Function

        Private Shared Sub SearchSupplier(ByVal PI_Dlg As Form)
            Ctl(Of Ctl_GcCdBox)(PI_Dlg, "txtSirskCd").Text = "TLKS1"
            Press(PI_Dlg, Keys.F1)
        End Sub

        <Fact>
        Public Sub PicksAPurchaseOrderNotReceivedYetOfTheSupplier()
            Dim listed As String() = Nothing
            Dim ret As Integer = Show(FK03Htu.genmFK03InitialCond_NyuukaFl.Mi, False, FK03Htu.genmFK03HtuInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    SearchSupplier(dlg)
                    listed = Column(dlg, 1)
                    PickRow(dlg, 0)
                    Press(dlg, Keys.F5)
                End Sub)

            Assert.Equal(New String() {CStr(C_NO1)}, listed)
            Assert.Equal(0, ret)
            Assert.Equal(1, m_Picked.Count)
            Assert.Equal(C_NO1, m_Picked(0).HDATA_NO)
            Assert.Equal("試験仕", m_Picked(0).SIRSK_RM)
            Assert.Equal("発注試験1", m_Picked(0).KENMEI)
            Assert.Equal(CType(0, FKDef.genmLogKbn), m_Picked(0).LOG_FL)
        End Sub

        <Fact>
        Public Sub DetailConditionsNarrowByTheProductOfALineAndEscClosesWithoutAPick()
            Dim all As String() = Nothing, received As String() = Nothing, byHin As String() = Nothing
            Dim ret As Integer = Show(FK03Htu.genmFK03InitialCond_NyuukaFl.Any, False, FK03Htu.genmFK03HtuInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    SearchSupplier(dlg)
                    all = Column(dlg, 1)
                    Ctl(Of RadioButton)(dlg, "radNyuukaFl_All").Checked = True
                    Press(dlg, Keys.F1)
                    received = Column(dlg, 1)
                    Ctl(Of RadioButton)(dlg, "radNyuukaFl_Any").Checked = True
                    Press(dlg, Keys.F8)
                    Assert.True(Ctl(Of Panel)(dlg, "pnlJoken2").Visible)
                    Ctl(Of Ctl_GcCdBox)(dlg, "txtHinCd").Text = "TLKH1"
                    Press(dlg, Keys.F1)
                    byHin = Column(dlg, 1)
                    Press(dlg, Keys.Escape)
                End Sub)

            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, all)
            Assert.Equal(New String() {CStr(C_NO2)}, received)
            Assert.Equal(New String() {CStr(C_NO1)}, byHin)
            Assert.Equal(100, ret)
            Assert.Empty(m_Picked)
        End Sub

        <Fact>
        Public Sub DeletedPurchaseOrdersAreListedWithTheCurrentOnesOrLeftOut()
            Dim logShown As Boolean = False
            Dim listed As String() = Nothing
            Dim marks As String() = Nothing, declude As String() = Nothing
            Dim ret As Integer = Show(FK03Htu.genmFK03InitialCond_NyuukaFl.Any, True, FK03Htu.genmFK03HtuInitialCond_LogData.Include,
                Sub(dlg)
                    logShown = Ctl(Of Panel)(dlg, "pnlLogData").Visible
                    SearchSupplier(dlg)
                    listed = Column(dlg, 1)
                    marks = Column(dlg, 0)
                    Press(dlg, Keys.F5)
                End Sub)
            Assert.True(logShown)
            Assert.Equal(New String() {CStr(C_NO_DEL), CStr(C_NO2), CStr(C_NO1)}, listed)
            Assert.Equal(New String() {"■", "□", "□"}, marks)
            Assert.Equal(0, ret)
            Assert.Equal(New Integer() {C_NO_DEL, C_NO2, C_NO1}, m_Picked.Select(Function(d) d.HDATA_NO).ToArray())
            Assert.Equal(FKDef.genmLogKbn.Delete, m_Picked(0).LOG_FL)

            ' The kept form again: 含めない leaves the deleted slip out.
            Show(FK03Htu.genmFK03InitialCond_NyuukaFl.Any, True, FK03Htu.genmFK03HtuInitialCond_LogData.Include,
                Sub(dlg)
                    Ctl(Of RadioButton)(dlg, "radLogData_Declude").Checked = True
                    Press(dlg, Keys.F1)
                    declude = Column(dlg, 1)
                    Press(dlg, Keys.Escape)
                End Sub)
            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, declude)
        End Sub

        <Fact>
        Public Sub ReadsOnePurchaseOrderOrThoseOfAnOrderNumberWithTheDeletedOnes()
            Dim one As New FK03Htu.gtypFK03Htu
            Dim msg As String = ""
            Assert.Equal(0, FK03Htu.GetOneDenpyoWithLog(C_NO_DEL, one, msg))
            Assert.Equal("発注試験3", one.KENMEI)
            Assert.Equal(FKDef.genmLogKbn.Delete, one.LOG_FL)

            Dim lst As New List(Of FK03Htu.gtypFK03Htu)
            Assert.Equal(0, FK03Htu.GetDenpyoLstWithLog(CStr(C_NO2), lst, msg))
            Assert.Equal(1, lst.Count)
            Assert.Equal("試験仕", lst(0).SIRSK_RM)
        End Sub

    End Class

End Namespace

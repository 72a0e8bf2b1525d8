Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.Lookups.LookupCaller

Namespace Lookups

    ''' <summary>
    ''' 受注参照 (FK03Jyu with FRM_FK03_JYU): orders of the test customer TLKT1, the first not
    ''' shipped yet, the second shipped, and a deleted one in the history table.
    ''' </summary>
    Public Class JyuLookupTests
        Inherits PartnerSlipLookupTests(Of FK03Jyu.gtypFK03Jyu)

        ''' <summary>
        ''' This follows the same pattern as the purchase-order tests, with customer TLKT1, short
        ''' name 試験得 and the shipping radio group radSyukkaFl, whose _All choice means shipped.
        ''' </summary>
        Public Sub New()
            MyBase.New({"D06_JYU_HD JDATA_NO", "D07_JYU_BD JDATA_NO"}, "txtTokskCd", "TLKT1", "試験得", "radSyukkaFl", "_All", "受注試験")
        End Sub

        Protected Overrides Sub EndSansyo()
            FK03Jyu.EndSansyo()
        End Sub

        ''' <summary>
        ''' A shipped line gets SYUKKA_FL FKDef.genmSyukkaFl.All and an unshipped one gets 0. JYU_NO
        ''' is the data number padded on the left to 9 characters, and a nonzero PI_LogFl writes
        ''' both rows to the history tables.
        ''' </summary>
        Protected Overrides Sub PutSlip(ByVal PI_No As Integer, ByVal PI_LogFl As Integer, ByVal PI_HinCd As String, ByVal PI_Kenmei As String, ByVal PI_Done As Boolean)
            LookupRows.PutRow("D06_JYU_HD", PI_LogFl, "JDATA_NO, JYU_NO, DEN_YMD, TOKSK_CD, TOKSK_NM1, KENMEI, TAN_CD",
                              PI_No, CStr(PI_No).PadLeft(9), LookupRows.Today, "TLKT1", "試験得意先", PI_Kenmei, "9999")
            LookupRows.PutRow("D07_JYU_BD", PI_LogFl, "JDATA_NO, JMEI_SEQ, LINE_NO, HIN_CD, SUR, SYUKKA_FL", PI_No, 1, 1, PI_HinCd, 1,
                              If(PI_Done, FKDef.genmSyukkaFl.All, 0))
        End Sub

        ''' <summary>
        ''' Mi limits the first search to unshipped orders, while Any lists both. Include offers
        ''' deleted slips and OutOfUse leaves them out.
        ''' </summary>
        Protected Overrides Function ShowLookup(ByVal PI_NotDoneOnly As Boolean, ByVal PI_Multi As Boolean, ByVal PI_LogData As Boolean,
                                                ByVal PI_Script As Action(Of Form)) As Integer
            Return Show(Function(owner As Form, ByRef lst As List(Of FK03Jyu.gtypFK03Jyu)) FK03Jyu.ShowSansyo(owner, lst,
                            If(PI_NotDoneOnly, FK03Jyu.genmFK03InitialCond_SyukkaFl.Mi, FK03Jyu.genmFK03InitialCond_SyukkaFl.Any), PI_Multi, False,
                            If(PI_LogData, FK03Jyu.genmFK03JyuInitialCond_LogData.Include, FK03Jyu.genmFK03JyuInitialCond_LogData.OutOfUse)), PI_Script)
        End Function

        Protected Overrides Function Fields(ByVal PI_Slip As FK03Jyu.gtypFK03Jyu) As (DataNo As Integer, Rm As String, Kenmei As String, LogFl As FKDef.genmLogKbn)
            Return (PI_Slip.JDATA_NO, PI_Slip.TOKSK_RM, PI_Slip.KENMEI, PI_Slip.LOG_FL)
        End Function

        Protected Overrides Function ReadOne(ByVal PI_DataNo As Integer, ByRef PO_Slip As FK03Jyu.gtypFK03Jyu, ByRef PO_ErrMsg As String) As Integer
            Return FK03Jyu.GetOneDenpyoWithLog(PI_DataNo, PO_Slip, PO_ErrMsg)
        End Function

        ''' <summary>
        ''' The slip number is passed as the data number's text, because each test slip's JYU_NO is
        ''' built from its data number.
        ''' </summary>
        Protected Overrides Function ReadLst(ByVal PI_No As Integer, ByRef PO_Lst As List(Of FK03Jyu.gtypFK03Jyu), ByRef PO_ErrMsg As String) As Integer
            Return FK03Jyu.GetDenpyoLstWithLog(CStr(PI_No), PO_Lst, PO_ErrMsg)
        End Function

        <Fact>
        Public Sub DeletedOrdersAreOfferedOnlyWhenTheCallerAsksForTheLogData()
            ' This starts True so the first assertion can pass only if the script really ran and
            ' found the panel hidden.
            Dim logShown As Boolean = True
            Dim listed As String() = Nothing
            ' Several picks are allowed here but log data is not, so the search lists only the
            ' current orders, C_NO2 then C_NO1. The deleted C_NO_DEL does not appear, and Escape
            ' closes the dialog without a pick.
            ShowLookup(False, True, False,
                Sub(dlg)
                    logShown = Ctl(Of Panel)(dlg, "pnlLogData").Visible
                    SearchPartner(dlg)
                    listed = Column(dlg, 1)
                    Press(dlg, Keys.Escape)
                End Sub)
            Assert.False(logShown)
            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, listed)

            ' A new form after EndSansyo takes the new initial conditions: deleted slips offered.
            FK03Jyu.EndSansyo()
            ' Only the panel's visibility is read on the new form. No search is run before Escape
            ' closes it.
            ShowLookup(False, True, True,
                Sub(dlg)
                    logShown = Ctl(Of Panel)(dlg, "pnlLogData").Visible
                    Press(dlg, Keys.Escape)
                End Sub)
            Assert.True(logShown)
        End Sub

    End Class

End Namespace

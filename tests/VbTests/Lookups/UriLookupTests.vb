Imports System.Windows.Forms

Namespace Lookups

    ''' <summary>
    ''' 売上伝票検索 (FK03Uri with FRM_FK03_URI): sales slips of the test customer TLKT1, the first not
    ''' booked yet, the second booked, and a deleted one in the history table.
    ''' </summary>
    Public Class UriLookupTests
        Inherits PartnerSlipLookupTests(Of FK03Uri.gtypFK03Uri)

        Public Sub New()
            ' Besides the tables with DATA_NO, the base gets several values. They are the customer
            ' code box with the code TLKT1, the short name 試験得 expected back, and the booked radio
            ' button split into radKeijoFl and _Sumi. The last is the prefix 売上試験 shared by the
            ' seeded KENMEI values.
            MyBase.New({"D11_URI_HD DATA_NO", "D12_URI_BD DATA_NO"}, "txtTokskCd", "TLKT1", "試験得", "radKeijoFl", "_Sumi", "売上試験")
        End Sub

        Protected Overrides Sub EndSansyo()
            FK03Uri.EndSansyo()
        End Sub

        Protected Overrides Sub PutSlip(ByVal PI_No As Integer, ByVal PI_LogFl As Integer, ByVal PI_HinCd As String, ByVal PI_Kenmei As String, ByVal PI_Done As Boolean)
            ' PI_Done chooses KEIJO_FL Sumi; otherwise 0 is written, the not-booked state. The
            ' body gets one line with the product code.
            LookupRows.PutRow("D11_URI_HD", PI_LogFl, "DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, TOKSK_NM1, KENMEI, TAN_CD, KEIJO_FL",
                              PI_No, PI_No, LookupRows.Today, "TLKT1", "試験得意先", PI_Kenmei, "9999", If(PI_Done, FKDef.genmKeijoFl.Sumi, 0))
            LookupRows.PutRow("D12_URI_BD", PI_LogFl, "DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, SUR", PI_No, 1, 1, PI_HinCd, 1)
        End Sub

        Protected Overrides Function ShowLookup(ByVal PI_NotDoneOnly As Boolean, ByVal PI_Multi As Boolean, ByVal PI_LogData As Boolean,
                                                ByVal PI_Script As Action(Of Form)) As Integer
            ' Maps the base's switches onto ShowSansyo. Not-done-only starts the booked condition
            ' at Mi instead of Any, and the log switch chooses Include or OutOfUse.
            Return Show(Function(owner As Form, ByRef lst As List(Of FK03Uri.gtypFK03Uri)) FK03Uri.ShowSansyo(owner, lst,
                            If(PI_NotDoneOnly, FK03Uri.genmFK03InitialCond_KeijoFl.Mi, FK03Uri.genmFK03InitialCond_KeijoFl.Any), PI_Multi, False,
                            If(PI_LogData, FK03Uri.genmFK03UriInitialCond_LogData.Include, FK03Uri.genmFK03UriInitialCond_LogData.OutOfUse)), PI_Script)
        End Function

        ''' <summary>
        ''' The generic base cannot read the members of gtypFK03Uri, so this hands it the four
        ''' values it checks as a named tuple.
        ''' </summary>
        Protected Overrides Function Fields(ByVal PI_Slip As FK03Uri.gtypFK03Uri) As (DataNo As Integer, Rm As String, Kenmei As String, LogFl As FKDef.genmLogKbn)
            Return (PI_Slip.DATA_NO, PI_Slip.TOKSK_RM, PI_Slip.KENMEI, PI_Slip.LOG_FL)
        End Function

        ''' <summary>
        ''' Routes the base's single read to the reader that also finds slips kept in the history
        ''' table.
        ''' </summary>
        Protected Overrides Function ReadOne(ByVal PI_DataNo As Integer, ByRef PO_Slip As FK03Uri.gtypFK03Uri, ByRef PO_ErrMsg As String) As Integer
            Return FK03Uri.GetOneDenpyoWithLog(PI_DataNo, PO_Slip, PO_ErrMsg)
        End Function

        Protected Overrides Function ReadLst(ByVal PI_No As Integer, ByRef PO_Lst As List(Of FK03Uri.gtypFK03Uri), ByRef PO_ErrMsg As String) As Integer
            Return FK03Uri.GetDenpyoLstWithLog(PI_No, PO_Lst, PO_ErrMsg)
        End Function

    End Class

End Namespace

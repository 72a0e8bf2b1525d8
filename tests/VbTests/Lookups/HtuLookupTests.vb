Imports System.Windows.Forms

Namespace Lookups

    ''' <summary>
    ''' 発注検索 (FK03Htu with FRM_FK03_HTU): purchase orders of the test supplier TLKS1, the first
    ''' not received yet, the second received, and a deleted one in the history table.
    ''' </summary>
    Public Class HtuLookupTests
        Inherits PartnerSlipLookupTests(Of FK03Htu.gtypFK03Htu)

        ''' <summary>
        ''' The base constructor gets the header and line tables with their key column, so
        ''' RemoveRows can clear 980001-980009 from them and from their DR.._LOG history tables. It
        ''' also gets the supplier code box and code TLKS1, the short name 試験仕 that picked slips
        ''' must carry in SIRSK_RM, the receipt radio group with _All as its received choice, and
        ''' the 件名 prefix 発注試験. It then writes its four slips through PutSlip.
        ''' </summary>
        Public Sub New()
            MyBase.New({"D21_HTU_HD HDATA_NO", "D22_HTU_BD HDATA_NO"}, "txtSirskCd", "TLKS1", "試験仕", "radNyuukaFl", "_All", "発注試験")
        End Sub

        Protected Overrides Sub EndSansyo()
            FK03Htu.EndSansyo()
        End Sub

        ''' <summary>
        ''' A nonzero PI_LogFl sends both rows to the history tables instead. HTU_NO is the data
        ''' number right-aligned to 9 characters, for example 980001 becomes "   980001". NYUUKA_FL
        ''' 1 marks the single line as received and 0 as not received.
        ''' </summary>
        Protected Overrides Sub PutSlip(ByVal PI_No As Integer, ByVal PI_LogFl As Integer, ByVal PI_HinCd As String, ByVal PI_Kenmei As String, ByVal PI_Done As Boolean)
            LookupRows.PutRow("D21_HTU_HD", PI_LogFl, "HDATA_NO, HTU_NO, DEN_YMD, SIRSK_CD, SIRSK_NM1, KENMEI, TAN_CD",
                              PI_No, CStr(PI_No).PadLeft(9), LookupRows.Today, "TLKS1", "試験仕入先", PI_Kenmei, "9999")
            LookupRows.PutRow("D22_HTU_BD", PI_LogFl, "HDATA_NO, HMEI_SEQ, LINE_NO, HIN_CD, SUR, NYUUKA_FL", PI_No, 1, 1, PI_HinCd, 1, If(PI_Done, 1, 0))
        End Sub

        ''' <summary>
        ''' PI_NotDoneOnly chooses the Mi initial receipt condition over Any, and PI_LogData chooses
        ''' Include over OutOfUse for deleted slips. The fourth ShowSansyo argument is always False
        ''' here.
        ''' </summary>
        Protected Overrides Function ShowLookup(ByVal PI_NotDoneOnly As Boolean, ByVal PI_Multi As Boolean, ByVal PI_LogData As Boolean,
                                                ByVal PI_Script As Action(Of Form)) As Integer
            Return Show(Function(owner As Form, ByRef lst As List(Of FK03Htu.gtypFK03Htu)) FK03Htu.ShowSansyo(owner, lst,
                            If(PI_NotDoneOnly, FK03Htu.genmFK03InitialCond_NyuukaFl.Mi, FK03Htu.genmFK03InitialCond_NyuukaFl.Any), PI_Multi, False,
                            If(PI_LogData, FK03Htu.genmFK03HtuInitialCond_LogData.Include, FK03Htu.genmFK03HtuInitialCond_LogData.OutOfUse)), PI_Script)
        End Function

        Protected Overrides Function Fields(ByVal PI_Slip As FK03Htu.gtypFK03Htu) As (DataNo As Integer, Rm As String, Kenmei As String, LogFl As FKDef.genmLogKbn)
            Return (PI_Slip.HDATA_NO, PI_Slip.SIRSK_RM, PI_Slip.KENMEI, PI_Slip.LOG_FL)
        End Function

        Protected Overrides Function ReadOne(ByVal PI_DataNo As Integer, ByRef PO_Slip As FK03Htu.gtypFK03Htu, ByRef PO_ErrMsg As String) As Integer
            Return FK03Htu.GetOneDenpyoWithLog(PI_DataNo, PO_Slip, PO_ErrMsg)
        End Function

        ''' <summary>
        ''' Each test slip's number is its own data number, so the data number is handed over as
        ''' text.
        ''' </summary>
        Protected Overrides Function ReadLst(ByVal PI_No As Integer, ByRef PO_Lst As List(Of FK03Htu.gtypFK03Htu), ByRef PO_ErrMsg As String) As Integer
            Return FK03Htu.GetDenpyoLstWithLog(CStr(PI_No), PO_Lst, PO_ErrMsg)
        End Function

    End Class

End Namespace

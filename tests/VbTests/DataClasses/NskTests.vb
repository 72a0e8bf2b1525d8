Imports Xunit

Namespace DataClasses

    ''' <summary>
    ''' CLS_D41_Nsk (029) on the stand-in database: registering by slip type with the ledger rows
    ''' R31_SOUKO_HIN, the M53 rows and the history it writes; update; delete; lock conflicts;
    ''' search; writing a list in one transaction; and the lot stock list with its pick dialog.
    ''' Warehouses Z91 (out), Z92 (in), Z93 (transit); products ZT9001 (plain) and ZT9002 (lots).
    ''' </summary>
    Public Class NskTests
        Implements IDisposable

        ''' <summary>
        ''' NewSlip picks warehouses by slip type. Every type but 711 has the out warehouse, 711 and
        ''' 710 have the in warehouse, and only 710 has the transit one.
        ''' </summary>
        Private Const C_SYU As String = "Z91"
        Private Const C_NYU As String = "Z92"
        Private Const C_IDO As String = "Z93"
        Private Const C_HIN As String = "ZT9001"
        Private Const C_HIN_LOT As String = "ZT9002"
        ''' <summary>
        ''' The out date is also the default slip date. Ledger rows are dated by side: out-warehouse
        ''' rows take the out date and in-warehouse rows take the in date.
        ''' </summary>
        Private Const C_OUT_YMD As String = "20240501"
        Private Const C_IN_YMD As String = "20240503"

        Private ReadOnly m_Nsk As CLS_D41_Nsk
        ''' <summary>
        ''' This list collects every DATA_NO a test got, including the one from a rolled-back write.
        ''' Cleanup deletes by these numbers from D41, D42 and their log tables.
        ''' </summary>
        Private ReadOnly m_DataNoLst As New List(Of Integer)
        Private ReadOnly m_RirekiKbn As FKDef.genmRirekiKbn
        ''' <summary>
        ''' The counter starts at 0 for each test, because xUnit makes a new instance for each one.
        ''' </summary>
        Private m_Sec As Integer

        ''' <summary>
        ''' The first Cleanup runs while m_DataNoLst is still empty, so it clears only the
        ''' product-keyed tables. History is switched on so the log row counts in the tests can be
        ''' checked.
        ''' </summary>
        Public Sub New()
            StartSession()
            Cleanup()
            PutHin(C_HIN, False)
            PutHin(C_HIN_LOT, True)
            m_RirekiKbn = FK01.gunyRIREKI_KBN
            FK01.gunyRIREKI_KBN = FKDef.genmRirekiKbn.Yes
            m_Nsk = New CLS_D41_Nsk(FK01.gcnnMain)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            FK01.gunyRIREKI_KBN = m_RirekiKbn
            Cleanup()
        End Sub

        Private Sub Cleanup()
            For Each dataNo As Integer In m_DataNoLst
                For Each tbl As String In New String() {"D41_NYUSYU_HD", "D42_NYUSYU_BD", "DR41_NYUSYU_HD_LOG", "DR42_NYUSYU_BD_LOG"}
                    Exec("DELETE FROM " & tbl & " WHERE DATA_NO = @p0 AND KAISYA_CD = @KAISYA_CD", dataNo)
                Next
            Next
            ' R31 and M53 are cleared by product code, not by slip number, so rows from any
            ' earlier slip of these products go too.
            Exec("DELETE FROM R31_SOUKO_HIN WHERE HIN_CD IN (@p0, @p1) AND KAISYA_CD = @KAISYA_CD", C_HIN, C_HIN_LOT)
            Exec("DELETE FROM M53_SOUKO_HIN WHERE HIN_CD IN (@p0, @p1) AND KAISYA_CD = @KAISYA_CD", C_HIN, C_HIN_LOT)
            Exec("DELETE FROM M52_HIN WHERE HIN_CD IN (@p0, @p1) AND KAISYA_CD = @KAISYA_CD", C_HIN, C_HIN_LOT)
        End Sub

        ''' <summary>A new maintenance time for each write, so history rows never share one.</summary>
        Private Function MntYmd() As String
            ' Each call gives a later seconds value; the first ends in ":01" and the second in
            ' ":02".
            m_Sec += 1
            Return "2024/05/10 10:00:" & m_Sec.ToString("00")
        End Function

        ''' <summary>A slip of one plain line (10 at 100) and one lot line (4 at 50, lot ZL-1).</summary>
        Private Function NewSlip(ByVal PI_DenkuCd As String, Optional ByVal PI_DenYmd As String = C_OUT_YMD) As CLS_D41_Nsk.gtypNskHd
            Dim hd As CLS_D41_Nsk.gtypNskHd = Nothing
            hd.Initialize()
            hd.KAISYA_CD = FK01.gstrKaiCd
            hd.DENKU_CD = PI_DenkuCd
            hd.DEN_YMD = PI_DenYmd
            hd.OUT_YMD = C_OUT_YMD
            hd.IN_YMD = C_IN_YMD
            hd.TAN_CD = FK01.gstrInpMan
            hd.INPMAN = FK01.gstrInpMan
            ' A 710 slip gets all three warehouses, a 711 slip gets only the in warehouse, and 712
            ' and 713 slips get only the out warehouse.
            If PI_DenkuCd <> "711" Then hd.SYUSOUKO_CD = C_SYU
            If PI_DenkuCd = "711" OrElse PI_DenkuCd = "710" Then hd.NYUSOUKO_CD = C_NYU
            If PI_DenkuCd = "710" Then hd.IDOSOUKO_CD = C_IDO
            hd.KousinSiji = CLS_D41_Nsk.enmKouSiji.Add
            ' The amounts come out as 10 × 100 = 1000 and 4 × 50 = 200, the quantities and amounts
            ' that Post expects.
            hd.Bd.Add(NewLine(1, PI_DenkuCd, C_HIN, "", 10D, 100D))
            hd.Bd.Add(NewLine(2, PI_DenkuCd, C_HIN_LOT, "ZL-1", 4D, 50D))
            Return hd
        End Function

        Private Function NewLine(ByVal PI_MeiSeq As Integer, ByVal PI_DenkuCd As String, ByVal PI_HinCd As String, ByVal PI_LotNo As String,
                                 ByVal PI_Sur As Decimal, ByVal PI_Tanka As Decimal) As CLS_D41_Nsk.gtypNskBd
            Dim bd As CLS_D41_Nsk.gtypNskBd = Nothing
            bd.Initialize()
            bd.MEI_SEQ = PI_MeiSeq
            bd.LINE_NO = PI_MeiSeq
            bd.DENKU_CD = PI_DenkuCd
            bd.HIN_CD = PI_HinCd
            bd.HIN_NM1 = PI_HinCd
            bd.LOT_NO = PI_LotNo
            bd.SUR = PI_Sur
            bd.TANKA = PI_Tanka
            ' ZEIOFF is copied from KIN, and it is the amount the ledger rows carry.
            bd.KIN = PI_Sur * PI_Tanka
            bd.ZEIOFF = bd.KIN
            bd.INPMAN = FK01.gstrInpMan
            bd.KousinSiji = CLS_D41_Nsk.enmKouSiji.Add
            Return bd
        End Function

        ''' <summary>
        ''' hd is passed ByRef so the DATA_NO and lot serials set by InsertOneDenpyo reach the
        ''' caller. The number is recorded before the assert, so an insert that failed after getting
        ''' a number is still cleaned up.
        ''' </summary>
        Private Function Insert(ByRef hd As CLS_D41_Nsk.gtypNskHd) As Integer
            Dim msg As String = "", denNoMsg As String = "", wrn As String = ""
            Dim rtn As Integer = m_Nsk.InsertOneDenpyo(hd, MntYmd(), True, msg, denNoMsg, wrn)
            If hd.DATA_NO <> 0 Then m_DataNoLst.Add(hd.DATA_NO)
            Assert.True(rtn = 0, msg)
            Return hd.DATA_NO
        End Function

        Private Function Read(ByVal PI_DataNo As Integer) As CLS_D41_Nsk.gtypNskHd
            Dim hd As CLS_D41_Nsk.gtypNskHd = Nothing
            Dim msg As String = ""
            Assert.True(m_Nsk.GetOneDenpyo(PI_DataNo, hd, msg) = 0, msg)
            Return hd
        End Function

        ''' <summary>The slip's ledger rows as "warehouse product lot date code quantity amount".</summary>
        Private Function Ledger(ByVal PI_DataNo As Integer) As List(Of String)
            Dim lst As New List(Of String)
            ' Only rows of this slip with DEN_BNR_CD '7' are read. A lot serial shows as "L" and 0
            ' shows as "-", because serial values differ from run to run. With "0.##", for
            ' example, 10.00 prints as "10" and -1000.00 as "-1000", the same form Post builds.
            For Each dr As DataRow In Rows("SELECT SOUKO_CD, HIN_CD, LOT_RENBAN, INOUT_YMD, DENKU_CD, SUR, ZEIOFF FROM R31_SOUKO_HIN " &
                                           "WHERE DATA_NO = @p0 AND DEN_BNR_CD = '7' AND KAISYA_CD = @KAISYA_CD ORDER BY SOUKO_CD, INOUT_YMD, DENKU_CD, HIN_CD", PI_DataNo).Rows
                lst.Add(String.Join(" ", CStr(dr("SOUKO_CD")).Trim, CStr(dr("HIN_CD")).Trim, If(CInt(dr("LOT_RENBAN")) = 0, "-", "L"),
                                    CStr(dr("INOUT_YMD")).Trim, CStr(dr("DENKU_CD")).Trim, CDec(dr("SUR")).ToString("0.##"), CDec(dr("ZEIOFF")).ToString("0.##")))
            Next
            Return lst
        End Function

        Private Shared Function Sign(ByVal PI_DenkuCd As String) As Integer
            ' The direction of a 713 slip is read from the sign columns of its slip type rather
            ' than fixed in the test, so the expected quantity and amount follow the table.
            Dim dr As DataRow = Rows("SELECT SUR_FUGO, ZAIK_FUGO FROM C06_DENKU WHERE DENKU_CD = @p0 AND KAISYA_CD = @KAISYA_CD", PI_DenkuCd).Rows(0)
            Return CInt(dr("SUR_FUGO")) * CInt(dr("ZAIK_FUGO"))
        End Function

        Private Shared Function Post(ByVal PI_Souko As String, ByVal PI_Ymd As String, ByVal PI_Denku As String, ByVal PI_Sign As Integer) As String()
            ' Builds the two expected rows for one warehouse, date and type: the plain line with
            ' 10 and 1000 and the lot line with 4 and 200, each times the sign. With Z91, the out
            ' date, 712 and sign -1, for example, the plain row ends in "712 -10 -1000".
            Return {String.Join(" ", PI_Souko, C_HIN, "-", PI_Ymd, PI_Denku, (10 * PI_Sign).ToString(), (1000 * PI_Sign).ToString()),
                    String.Join(" ", PI_Souko, C_HIN_LOT, "L", PI_Ymd, PI_Denku, (4 * PI_Sign).ToString(), (200 * PI_Sign).ToString())}
        End Function

        <Theory>
        <InlineData("711")>
        <InlineData("712")>
        <InlineData("710")>
        <InlineData("713")>
        Public Sub InsertOneDenpyo_PostsTheLedgerOfItsSlipType(ByVal denku As String)
            Dim hd As CLS_D41_Nsk.gtypNskHd = NewSlip(denku)
            Dim dataNo As Integer = Insert(hd)

            Dim expected As New List(Of String)
            Select Case denku
                Case "711"
                    expected.AddRange(Post(C_NYU, C_IN_YMD, "711", 1))
                Case "712"
                    expected.AddRange(Post(C_SYU, C_OUT_YMD, "712", -1))
                Case "710"
                    ' out of Z91 at the issue date, into Z92 at the receipt date, through Z93
                    expected.AddRange(Post(C_SYU, C_OUT_YMD, "712", -1))
                    expected.AddRange(Post(C_NYU, C_IN_YMD, "711", 1))
                    ' The transit warehouse takes the goods in at the out date and gives them out
                    ' at the in date, so its +10 and -10 cancel over the two dates.
                    expected.AddRange(Post(C_IDO, C_OUT_YMD, "711", 1))
                    expected.AddRange(Post(C_IDO, C_IN_YMD, "712", -1))
                Case "713"
                    expected.AddRange(Post(C_SYU, C_OUT_YMD, "713", Sign("713")))
            End Select
            ' Both lists are sorted ordinally because the ledger query's order differs from the
            ' order in which the expected rows were added.
            expected.Sort(StringComparer.Ordinal)
            Dim actual As List(Of String) = Ledger(dataNo)
            actual.Sort(StringComparer.Ordinal)
            Assert.Equal(expected, actual)

            ' the lot line got a lot serial; a receipt stamps the lot with its date and cost
            Assert.Equal(0, hd.Bd(0).LOT_RENBAN)
            Assert.True(hd.Bd(1).LOT_RENBAN > 0)
            If denku = "711" Then
                Dim lot As DataRow = Rows("SELECT LOT_IN_YMD, LOT_GENTANKA FROM R31_SOUKO_HIN WHERE DATA_NO = @p0 AND LOT_RENBAN = @p1 AND KAISYA_CD = @KAISYA_CD", dataNo, hd.Bd(1).LOT_RENBAN).Rows(0)
                Assert.Equal(C_IN_YMD, CStr(lot("LOT_IN_YMD")).Trim)
                Assert.Equal(50D, CDec(lot("LOT_GENTANKA")))
            End If

            ' each warehouse of the slip has both products in M53; the slip and its history are there
            Dim soukoCnt As Integer = If(denku = "710", 3, 1)
            Assert.Equal(soukoCnt * 2, Count("M53_SOUKO_HIN", "HIN_CD IN (@p0, @p1)", C_HIN, C_HIN_LOT))
            Assert.Equal(2, Count("D42_NYUSYU_BD", "DATA_NO = @p0", dataNo))
            Assert.Equal(1, Count("DR41_NYUSYU_HD_LOG", "DATA_NO = @p0 AND LOG_FL = @p1", dataNo, CInt(FKDef.genmLogKbn.Insert)))
            Assert.Equal(2, Count("DR42_NYUSYU_BD_LOG", "DATA_NO = @p0", dataNo))
        End Sub

        <Fact>
        Public Sub UpdateOneDenpyo_ChangesLinesAndPostsTheLedgerAgain()
            ' Only the DATA_NO of this slip is kept; the test works from a fresh read.
            Dim dataNo As Integer = Insert(NewSlip("711"))
            Dim hd As CLS_D41_Nsk.gtypNskHd = Read(dataNo)
            Assert.Equal(0, hd.CNTER)
            Assert.Equal(2, hd.Bd.Count)

            ' Each line is copied out of the list, changed and set back in.
            Dim bd As CLS_D41_Nsk.gtypNskBd = hd.Bd(0)
            bd.SUR = 7D : bd.ZEIOFF = 700D : bd.KousinSiji = CLS_D41_Nsk.enmKouSiji.Upd
            hd.Bd(0) = bd
            bd = hd.Bd(1)
            bd.DelChk = True : bd.KousinSiji = CLS_D41_Nsk.enmKouSiji.Del
            hd.Bd(1) = bd
            hd.Bd.Add(NewLine(3, "711", C_HIN, "", 2D, 100D))

            Dim msg As String = ""
            Assert.True(m_Nsk.UpdateOneDenpyo(hd, MntYmd(), True, msg) = 0, msg)

            Dim after As CLS_D41_Nsk.gtypNskHd = Read(dataNo)
            Assert.Equal(1, after.CNTER)
            Assert.Equal({1, 3}, after.Bd.Select(Function(b) b.MEI_SEQ).ToArray())
            Assert.Equal({C_NYU & " " & C_HIN & " - " & C_IN_YMD & " 711 9 900"}, Ledger(dataNo))
            Assert.Equal(1, Count("DR41_NYUSYU_HD_LOG", "DATA_NO = @p0 AND LOG_FL = @p1", dataNo, CInt(FKDef.genmLogKbn.Update)))
        End Sub

        <Fact>
        Public Sub DeleteOneDenpyo_RemovesSlipLinesAndLedger()
            ' After the delete, the header, its lines and the ledger rows are all gone. One delete
            ' log row records who deleted it, and a read returns 15.
            Dim dataNo As Integer = Insert(NewSlip("712"))
            Dim hd As CLS_D41_Nsk.gtypNskHd = Read(dataNo)
            Dim msg As String = ""

            Assert.True(m_Nsk.DeleteOneDenpyo(hd, MntYmd(), True, msg) = 0, msg)

            Assert.Equal(0, Count("D41_NYUSYU_HD", "DATA_NO = @p0", dataNo))
            Assert.Equal(0, Count("D42_NYUSYU_BD", "DATA_NO = @p0", dataNo))
            Assert.Empty(Ledger(dataNo))
            Dim log As DataTable = Rows("SELECT INPMAN FROM DR41_NYUSYU_HD_LOG WHERE DATA_NO = @p0 AND LOG_FL = @p1 AND KAISYA_CD = @KAISYA_CD", dataNo, CInt(FKDef.genmLogKbn.Delete))
            Assert.Equal(1, log.Rows.Count)
            Assert.Equal(FK01.gstrInpMan, CStr(log.Rows(0)("INPMAN")).Trim)
            Assert.Equal(15, m_Nsk.GetOneDenpyo(dataNo, hd, msg))
        End Sub

        <Fact>
        Public Sub UpdateAndDelete_RefuseASlipChangedOrDeletedByAnother()
            Dim dataNo As Integer = Insert(NewSlip("711"))
            Dim mine As CLS_D41_Nsk.gtypNskHd = Read(dataNo)
            Dim other As CLS_D41_Nsk.gtypNskHd = Read(dataNo)
            Dim msg As String = ""

            ' The other copy's update succeeds and moves the stored CNTER to 1, and its ledger row
            ' becomes 8 and 800.
            Dim bd As CLS_D41_Nsk.gtypNskBd = other.Bd(0)
            bd.SUR = 8D : bd.ZEIOFF = 800D : bd.KousinSiji = CLS_D41_Nsk.enmKouSiji.Upd
            other.Bd(0) = bd
            Assert.True(m_Nsk.UpdateOneDenpyo(other, MntYmd(), True, msg) = 0, msg)

            ' my copy still has CNTER 0: refused, and the other's change stays whole
            bd = mine.Bd(0)
            bd.SUR = 1D : bd.KousinSiji = CLS_D41_Nsk.enmKouSiji.Upd
            mine.Bd(0) = bd
            ' Both the update and the delete of the stale copy are refused with -100, and the
            ' message says another update has been made.
            Assert.Equal(-100, m_Nsk.UpdateOneDenpyo(mine, MntYmd(), True, msg))
            Assert.Contains("更新処理が行われています", msg)
            Assert.Equal(-100, m_Nsk.DeleteOneDenpyo(mine, MntYmd(), True, msg))
            Assert.Equal(1, Read(dataNo).CNTER)
            Assert.Contains(C_NYU & " " & C_HIN & " - " & C_IN_YMD & " 711 8 800", Ledger(dataNo))

            ' A fresh read carries the current CNTER, so this delete goes through. After it, both
            ' an update and a lock of the missing slip return -150.
            Dim fresh As CLS_D41_Nsk.gtypNskHd = Read(dataNo)
            Assert.True(m_Nsk.DeleteOneDenpyo(fresh, MntYmd(), True, msg) = 0, msg)
            Assert.Equal(-150, m_Nsk.UpdateOneDenpyo(fresh, MntYmd(), True, msg))
            Assert.Equal(-150, m_Nsk.Lock_D41_NYUSYU_HD(FK01.gstrKaiCd, dataNo, msg))
        End Sub

        <Fact>
        Public Sub GetDenpyoLst_FindsSlipsByTheSearchFields()
            ' Three slips are added: two 711 slips on consecutive dates and a 712 slip on the
            ' later date. The type filter leaves out the 712 slip, and the two 711 slips come in
            ' DATA_NO order.
            Dim first As Integer = Insert(NewSlip("711", "20240510"))
            Dim second As Integer = Insert(NewSlip("711", "20240511"))
            Insert(NewSlip("712", "20240511"))
            Dim lst As New List(Of CLS_D41_Nsk.gtypNskHd)
            Dim msg As String = ""

            m_Nsk.m_Joken.Initialize()
            m_Nsk.m_Joken.DenkuCd = "711"
            m_Nsk.m_Joken.NyuSoukoCd = C_NYU
            m_Nsk.m_Joken.DenYmd_Fr = "20240510"
            m_Nsk.m_Joken.DenYmd_To = "20240511"
            Assert.True(m_Nsk.GetDenpyoLst(lst, msg) = 0, msg)
            Assert.Equal({first, second}, lst.Select(Function(h) h.DATA_NO).ToArray())
            ' The lines come with lot details: the receipt date stamped on the lot and the
            ' product's lot flag from M52, set by PutHin with True.
            Assert.Equal(2, lst(1).Bd.Count)
            Assert.Equal(C_HIN_LOT, lst(1).Bd(1).HIN_CD)
            Assert.Equal(C_IN_YMD, lst(1).Bd(1).LOT_IN_YMD.Trim)
            Assert.Equal(FKDef.genmLotFl.Lot, lst(1).Bd(1).Hin_LOT_FL)

            ' With the third argument True, the same headers come back with no lines loaded.
            Assert.True(m_Nsk.GetDenpyoLst(lst, msg, True) = 0, msg)
            Assert.Equal(2, lst.Count)
            Assert.Empty(lst(0).Bd)

            ' m_Joken keeps its other values, so narrowing the start date leaves only the second
            ' slip.
            m_Nsk.m_Joken.DenYmd_Fr = "20240511"
            Assert.True(m_Nsk.GetDenpyoLst(lst, msg) = 0, msg)
            Assert.Equal({second}, lst.Select(Function(h) h.DATA_NO).ToArray())

            ' No 711 slip has Z93 as its in warehouse, so the call returns 15 and the list it
            ' fills comes back empty.
            m_Nsk.m_Joken.NyuSoukoCd = C_IDO
            Assert.Equal(15, m_Nsk.GetDenpyoLst(lst, msg))
            Assert.Empty(lst)
        End Sub

        <Fact>
        Public Sub WriteFromList_WritesAllOrNothing()
            ' CNTER is forced to 5 while the stored value is 0, so this update must be refused and
            ' take the whole list with it.
            Dim old As Integer = Insert(NewSlip("711"))
            Dim stale As CLS_D41_Nsk.gtypNskHd = Read(old)
            stale.CNTER = 5
            stale.KousinSiji = CLS_D41_Nsk.enmKouSiji.Upd
            Dim msg As String = "", wrn As String = ""

            ' an added slip and a refused update: the added slip is rolled back too
            Dim lst As New List(Of CLS_D41_Nsk.gtypNskHd) From {NewSlip("712"), stale}
            Assert.Equal(-100, m_Nsk.WriteFromList(lst, MntYmd(), True, msg, wrn))
            ' The added slip's number is recorded for cleanup, although the count below shows it
            ' left no header row.
            m_DataNoLst.Add(lst(0).DATA_NO)
            Assert.Equal(0, Count("D41_NYUSYU_HD", "DATA_NO = @p0", lst(0).DATA_NO))

            ' an added slip and a deleted one
            Dim del As CLS_D41_Nsk.gtypNskHd = Read(old)
            del.KousinSiji = CLS_D41_Nsk.enmKouSiji.Del
            lst = New List(Of CLS_D41_Nsk.gtypNskHd) From {NewSlip("712"), del}
            Assert.True(m_Nsk.WriteFromList(lst, MntYmd(), True, msg, wrn) = 0, msg)
            m_DataNoLst.Add(lst(0).DATA_NO)
            Assert.Equal(1, Count("D41_NYUSYU_HD", "DATA_NO = @p0", lst(0).DATA_NO))
            Assert.Equal(0, Count("D41_NYUSYU_HD", "DATA_NO = @p0", old))
        End Sub

        <Fact>
        Public Sub LotStock_IsListedAndPickedInTheLotDialog()
            Dim nyu As CLS_D41_Nsk.gtypNskHd = NewSlip("711")
            Insert(nyu)
            ' This issue slip takes from the receipt's warehouse a single lot line that points at
            ' the receipt's lot serial: 1 of the 4 received at 50, which leaves 3 in stock.
            Dim syu As CLS_D41_Nsk.gtypNskHd = NewSlip("712")
            syu.SYUSOUKO_CD = C_NYU
            syu.Bd.RemoveAt(0)
            Dim bd As CLS_D41_Nsk.gtypNskBd = syu.Bd(0)
            bd.LOT_RENBAN = nyu.Bd(1).LOT_RENBAN
            bd.SUR = 1D : bd.ZEIOFF = 50D
            syu.Bd(0) = bd
            Insert(syu)

            Dim arg As FK13Lot.gtypFK13LotZaikoArg = Nothing
            arg.Initialize()
            Dim msg As String = ""
            ' Z92 holds one lot of the lot product, with 3 remaining and the receipt's date and
            ' unit cost.
            Assert.True(FK13Lot.GetAllLotZaiko(C_NYU, C_HIN_LOT, arg.LotLst, msg) = 0, msg)
            Assert.Single(arg.LotLst)
            Assert.Equal("ZL-1", arg.LotLst(0).LOT_NO)
            Assert.Equal(3D, arg.LotLst(0).JituSur)
            Assert.Equal(C_IN_YMD, arg.LotLst(0).LOT_IN_YMD)
            Assert.Equal(50D, arg.LotLst(0).LOT_GENTANKA)

            ' the dialog shows the list; its select key hands the lot back
            arg.HIN_CD = C_HIN_LOT
            arg.SOUKO_CD = C_NYU
            ' CanSelect allows a pick, and InitSel_LOT_RENBAN names the lot the dialog starts on.
            arg.CanSelect = True
            arg.InitSel_LOT_RENBAN = nyu.Bd(1).LOT_RENBAN
            Dim sel As FK13Lot.gtypFK13SelLot = Nothing
            ' Clicking select returns 0 and fills sel with the lot the dialog started on.
            Assert.Equal(0, ShowLotDialog(arg, sel, "btnSelect"))
            Assert.Equal(nyu.Bd(1).LOT_RENBAN, sel.LOT_RENBAN)
            Assert.Equal("ZL-1", sel.LOT_NO)
            Assert.Equal(50D, sel.LOT_GENTANKA)

            ' closed without a pick, or where no pick is allowed: 100
            Assert.Equal(100, ShowLotDialog(arg, sel, "btnCancel"))
            ' With picking turned off, even the select button gives 100, and sel is not checked.
            arg.CanSelect = False
            Assert.Equal(100, ShowLotDialog(arg, sel, "btnSelect"))
        End Sub

        ''' <summary>Opens the lot dialog through FK13Lot.ShowSansyo and clicks one of its buttons.</summary>
        Private Shared Function ShowLotDialog(ByVal arg As FK13Lot.gtypFK13LotZaikoArg, ByRef sel As FK13Lot.gtypFK13SelLot, ByVal PI_Button As String) As Integer
            ' The timer is started before ShowSansyo is called, so it acts on the dialog while
            ' that call is still open. Every 100 ms it looks for the lot dialog among the open
            ' forms, stops itself so it acts only once, clicks the named button, and closes the
            ' form if the click left it showing. That way the call returns whichever button was
            ' clicked.
            Using tmr As New Timer With {.Interval = 100}
                AddHandler tmr.Tick,
                    Sub()
                        For Each frm As Form In Application.OpenForms
                            If TypeOf frm Is FRM_FK13_LOT Then
                                tmr.Stop()
                                ' Find searches nested controls too; if no control has that name,
                                ' the index throws.
                                DirectCast(frm.Controls.Find(PI_Button, True)(0), Button).PerformClick()
                                If frm.Visible Then frm.Close()
                                Exit Sub
                            End If
                        Next
                    End Sub
                tmr.Start()
                ' The timer is disposed only when ShowSansyo has returned, because the Return sits
                ' inside the Using block.
                Return FK13Lot.ShowSansyo(Nothing, arg, sel)
            End Using
        End Function

    End Class

End Namespace

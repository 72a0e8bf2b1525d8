Imports Xunit
Imports MiteRio.Tests.DataClasses.DataClassDb

Namespace FK08Tests

    ''' <summary>
    ''' FK08 (028) on the stand-in database: the sales price by its priority (quantity tier of the
    ''' delivery point, tier without one, customer-item price or rate, the item's list price by the
    ''' customer's price kind and rate), the purchase price, the unit weight, and the price dialog.
    ''' Codes V08C/V08D (customers), V08S (supplier), V08H1/V08H2 (products).
    ''' </summary>
    Public Class FK08Tests
        Implements IDisposable

        ''' <summary>
        ''' Tests FK08's price lookups against rows that the constructor writes for the V08-prefixed
        ''' codes and that Dispose deletes again. xUnit builds a new instance for every test, so
        ''' each test runs after Cleanup and the inserts and before Dispose, which also restores the
        ''' shared FK01 value saved in m_Keta. UriArg builds a sales-price argument, and Uri calls
        ''' GetUriTnk and joins the price and its source into one string. PickTimer works the price
        ''' dialog by finding it among the open forms and clicking one of its buttons.
        ''' </summary>
        Private ReadOnly m_Keta As Integer = FK01.gKetaTANKA_SYOSU_DISP

        Public Sub New()
            StartSession()
            ' Cleanup runs before the inserts so that rows left by an interrupted earlier run
            ' cannot clash with the new ones.
            Cleanup()
            ' FK01.gKetaTANKA_SYOSU_DISP is shared global state; the field initializer has already
            ' saved it in m_Keta.
            FK01.gKetaTANKA_SYOSU_DISP = 0
            ' V08H1: standard 1000, price 1 980, price 2 960, purchase 450, unit weight 0.5;
            ' V08H2: 500, 490, 480, 450 and weight 0.
            Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, SIYO_KBN, KAKERITU_YOUHI, HURI_TNK_NUKI, URI_TNK1_NUKI, URI_TNK2_NUKI, HSIR_TNK_NUKI, TANI_JUR) VALUES " &
                 "(@KAISYA_CD, 'V08H1', 'V08H1', 1, 1, 1000, 980, 960, 450, 0.5), (@KAISYA_CD, 'V08H2', 'V08H2', 1, 1, 500, 490, 480, 450, 0)")
            ' For V08C, V08H1 has a fixed price of 900 and no rate, while V08H2 has no price but a
            ' rate of 80.
            Exec("INSERT INTO M54_TOKSK_HIN_TNK (KAISYA_CD, TOKSK_CD, HIN_CD, TANKA_FL, KAKE_RATE, URI_TNK_NUKI, URI_TNK_KOMI) VALUES " &
                 "(@KAISYA_CD, 'V08C', 'V08H1', 0, 0, 900, 990), (@KAISYA_CD, 'V08C', 'V08H2', 0, 80, 0, 0)")
            ' Both tiers reach quantity 50. The second is keyed by fourteen spaces, and a call
            ' with an empty delivery point is expected to find it.
            Exec("INSERT INTO M56_T_N_HIN_SUR_TNK (KAISYA_CD, TOKSK_CD, NOUNYU_CD, HIN_CD, TANKA_FL, TO_SUR, URI_TNK_NUKI, URI_TNK_KOMI) VALUES " &
                 "(@KAISYA_CD, 'V08C', 'N1', 'V08H1', 0, 50, 800, 880), (@KAISYA_CD, 'V08C', @p0, 'V08H1', 0, 50, 850, 935)", Space(14))
            Exec("INSERT INTO M55_SIRSK_HIN_TNK (KAISYA_CD, SIRSK_CD, HIN_CD, TANKA_FL, SIR_TNK_NUKI, SIR_TNK_KOMI) VALUES (@KAISYA_CD, 'V08S', 'V08H1', 0, 700, 770)")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            FK01.gKetaTANKA_SYOSU_DISP = m_Keta
            Cleanup()
        End Sub

        Private Shared Sub Cleanup()
            Exec("DELETE FROM M55_SIRSK_HIN_TNK WHERE SIRSK_CD = 'V08S' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M56_T_N_HIN_SUR_TNK WHERE TOKSK_CD = 'V08C' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M54_TOKSK_HIN_TNK WHERE TOKSK_CD = 'V08C' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M52_HIN WHERE HIN_CD LIKE 'V08H%' AND KAISYA_CD = @KAISYA_CD")
        End Sub

        Private Shared Function UriArg(ByVal PI_TokskCd As String, ByVal PI_Kbn As genmTokhinTankaKbn,
                                       Optional ByVal PI_Syurui As genmTokskTkaSyurui = genmTokskTkaSyurui.HyojunUri,
                                       Optional ByVal PI_Rate As Integer = 100) As FK08.gtypFK08UriTnkArg
            Dim arg As New FK08.gtypFK08UriTnkArg
            arg.Initialize()
            arg.TOKSK_CD = PI_TokskCd
            arg.TOKHIN_TANKA_KBN = PI_Kbn
            arg.TKA_SYURUI = PI_Syurui
            arg.TKA_KAKE_RATE = PI_Rate
            Return arg
        End Function

        ''' <summary>The price and its source for one call of GetUriTnk.</summary>
        Private Shared Function Uri(ByVal arg As FK08.gtypFK08UriTnkArg, ByVal PI_Nounyu As String, ByVal PI_Hin As String, ByVal PI_Sur As Decimal,
                                    Optional ByVal PI_Kake As genmKakerituYouhi = genmKakerituYouhi.Need) As String
            Dim tnk As Decimal
            Dim src As FK08.FK08GetUriTnk_SorceTable
            ' GetUriTnk must return 0, so a failed lookup fails the test before the price is read.
            Assert.Equal(0, FK08.GetUriTnk(arg, PI_Nounyu, PI_Hin, genmTankaFl.parSur, PI_Sur, 0, tnk, src, PI_Kake))
            ' Price and source are joined so that one equality checks both, e.g. "800 SurTnk".
            Return CInt(tnk) & " " & src.ToString()
        End Function

        <Fact>
        Public Sub GetUriTnk_TakesTheFirstPriceByPriority()
            Dim arg As FK08.gtypFK08UriTnkArg = UriArg("V08C", genmTokhinTankaKbn.TokHinTnk)
            ' the tier of the delivery point, then the tier without one, then the customer-item price
            Assert.Equal("800 SurTnk", Uri(arg, "N1", "V08H1", 10))
            Assert.Equal("850 SurTnk", Uri(arg, "", "V08H1", 10))
            ' Quantity 60 is above both tiers' limit of 50, so the customer-item price of 900 is
            ' taken.
            Assert.Equal("900 TokHinTnk", Uri(arg, "N1", "V08H1", 60))
            ' tiers only from TokHinTnk on; a customer-item rate applies to the list price
            Assert.Equal("900 TokHinTnk", Uri(UriArg("V08C", genmTokhinTankaKbn.TokHin), "N1", "V08H1", 10))
            ' V08H2's customer row has no price, so its rate of 80 applies to the standard price:
            ' 500 × 80 / 100 = 400.
            Assert.Equal("400 Hin", Uri(arg, "", "V08H2", 10))
            ' no customer price: the list price of the customer's kind times the customer's rate, unless no rate is wanted
            Dim other As FK08.gtypFK08UriTnkArg = UriArg("V08D", genmTokhinTankaKbn.TokHinTnk, genmTokskTkaSyurui.UriTka2, 90)
            ' V08D has no customer rows, so price 2 of V08H1 is used: 960 × 90 / 100 = 864.
            Assert.Equal("864 Hin", Uri(other, "", "V08H1", 10))
            Assert.Equal("960 Hin", Uri(other, "", "V08H1", 10, genmKakerituYouhi.NotNeed))
            ' Kind 0 with the default standard kind and rate 100 leaves the standard price of 1000
            ' unchanged.
            Assert.Equal("1000 Hin", Uri(UriArg("V08D", 0), "", "V08H1", 10))
        End Sub

        <Fact>
        Public Sub GetSirTnk_TakesTheSupplierItemPriceElseTheStandardPriceOfTheKind_GetTnJyuTheUnitWeight()
            Dim arg As New FK08.gtypFK08SirTnkArg
            arg.Initialize()
            arg.SIRSK_CD = "V08S"
            arg.TKA_SYURUI = genmSirskTkaSyurui.HyojunSir
            arg.TKA_KAKE_RATE = 90
            Dim tnk As Decimal
            ' The supplier-item price of 700 is taken as it is; the rate of 90 does not touch it.
            Assert.Equal(0, FK08.GetSirTnk(arg, "V08H1", genmTankaFl.parSur, tnk))
            Assert.Equal(700D, tnk)
            ' V08H2 has no supplier row, so the standard purchase price of 450 is returned,
            ' without the rate unless it is asked for.
            Assert.Equal(0, FK08.GetSirTnk(arg, "V08H2", genmTankaFl.parJur, tnk))
            Assert.Equal(450D, tnk)
            ' With the rate wanted: 450 × 90 / 100 = 405.
            Assert.Equal(0, FK08.GetSirTnk(arg, "V08H2", genmTankaFl.parSur, tnk, genmKakerituYouhi.Need))
            Assert.Equal(405D, tnk)

            Assert.Equal(0, FK08.GetTnJyu("V08H1", tnk))
            Assert.Equal(0.5D, tnk)
            ' An unknown product still returns 0 and sets the weight to 0.
            Assert.Equal(0, FK08.GetTnJyu("V08NONE", tnk))
            Assert.Equal(0D, tnk)
        End Sub

        <Fact>
        Public Sub ShowUriTnkBox_ListsTheCandidatesAndReturnsThePickedPrice()
            Dim arg As FK08.gtypFK08UriTnkArg = UriArg("V08C", genmTokhinTankaKbn.TokHin, genmTokskTkaSyurui.UriTka1, 90)
            Dim tnk As Decimal
            ' preselected: the customer-item price
            Assert.Equal(0, ShowBox(arg, "btnSelect", -1, tnk))
            Assert.Equal(900D, tnk)
            ' the first row (price 1) with the customer's rate
            Assert.Equal(0, ShowBox(arg, "btnSelect", 0, tnk))
            Assert.Equal(882D, tnk)
            Assert.Equal(100, ShowBox(arg, "btnCancel", 0, tnk))

            Dim sir As New FK08.gtypFK08SirTnkArg
            sir.Initialize()
            sir.SIRSK_CD = "V08S"
            Using tmr As Timer = PickTimer("btnSelect", -1)
                Assert.Equal(0, FK08.ShowSirTnkBox(Nothing, sir, "V08H1", genmTankaFl.parSur, tnk))
            End Using
            Assert.Equal(700D, tnk)
        End Sub

        Private Shared Function ShowBox(ByVal arg As FK08.gtypFK08UriTnkArg, ByVal PI_Button As String, ByVal PI_Row As Integer, ByRef PO_Tnk As Decimal) As Integer
            Using tmr As Timer = PickTimer(PI_Button, PI_Row)
                Return FK08.ShowUriTnkBox(Nothing, arg, "", "V08H1", genmTankaFl.parSur, 10, 0, PO_Tnk)
            End Using
        End Function

        ''' <summary>A timer that, once the price dialog is open, selects row PI_Row (-1: leaves the preselection) and clicks PI_Button.</summary>
        Private Shared Function PickTimer(ByVal PI_Button As String, ByVal PI_Row As Integer) As Timer
            ' The timer polls every 100 ms because the dialog does not exist yet when the timer
            ' starts; the caller's Using disposes it after the Show call returns.
            Dim tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick,
                Sub()
                    For Each frm As Form In Application.OpenForms
                        If TypeOf frm Is FRM_FK08 Then
                            ' Stopping first keeps a later tick from clicking again.
                            tmr.Stop()
                            ' Controls.Find searches nested controls; indexing with (0) throws if
                            ' no spd1 grid exists.
                            If PI_Row >= 0 Then DirectCast(frm.Controls.Find("spd1", True)(0), FarPoint.Win.Spread.FpSpread).ActiveSheet.SetActiveCell(PI_Row, 0)
                            DirectCast(frm.Controls.Find(PI_Button, True)(0), Button).PerformClick()
                            ' If the click left the dialog open, closing it lets the Show call
                            ' return so the test cannot hang.
                            If frm.Visible Then frm.Close()
                            Exit Sub
                        End If
                    Next
                End Sub
            tmr.Start()
            Return tmr
        End Function

    End Class

End Namespace

Imports MiteRio.Tests.DataClasses

Namespace LZ11

    ''' <summary>
    ''' The stock of the LZ11, LZ12 and LZ14 tests (March 2025, company of the session), put in as the
    ''' slips and the stock ledger R31 hold it. Warehouses LZW1, LZW2 (office LZJ1) and the transit
    ''' warehouse LZWT; categories LZB1, LZB2; supplier LZS1, customer LZC1; slips 991101-991199.
    ''' LZT01 (standard cost 100, LZB1): LZW1 10 carried at 2025/01/31, +5 bought 02/10; in March
    '''   +20.5 bought 03/03, -8 sold 03/05, +4 made 03/07, -1 issued (712) 03/11, -2 moved to LZW2
    '''   via LZWT (out 03/12, in 03/14), -1 sold 04/02. LZW2: +2 bought on slip date 02/28, arrival
    '''   03/01; +3 received (711) 03/10.
    ''' LZT02 (last purchase price, LZB2): LZW1 50 carried, +10 bought 03/04 at 210, -6 used by the
    '''   production of 03/07, -3 sold 03/20; LZW2 5 carried.
    ''' LZT03 (lots, LZB1): L-A bought 10 at 300 into LZW1 02/20, -4 sold 03/15, -1 moved to LZW2 via
    '''   LZWT (out 03/20, in 03/22); L-B bought 6 at 320 03/06, -2 moved to LZW2 03/18; L-C 3 at 310
    '''   in LZW2 since 02/25; L-D in and out of LZW2 in February.
    ''' </summary>
    Friend Module StockRows

        ''' <summary>
        ''' Slip header and detail tables of purchases, sales, production and stock slips. Cleanup
        ''' clears each of them by the range 991100-991199, which covers every DATA_NO that PutData
        ''' writes to them (991101-991106).
        ''' </summary>
        Private ReadOnly Tables() As String = {"D31_SIR_HD", "D32_SIR_BD", "D11_URI_HD", "D12_URI_BD", "D61_PRD_HD", "D62_PRD_BD", "D41_NYUSYU_HD", "D42_NYUSYU_BD"}

        Sub Cleanup()
            Exec("DELETE FROM M50_SOUKO WHERE SOUKO_CD LIKE 'LZW%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M20_JIGYOUSYO WHERE JIGYOU_CD = 'LZJ1' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M51_HIN_BNR WHERE HIN_BNR_CD LIKE 'LZB%' AND KAISYA_CD = @KAISYA_CD")
            ' The stock ledger R31 is cleared together with the product tables by the LZT prefix
            ' rather than by slip number. This also catches ledger rows, such as those of L-C and
            ' L-D, that no slip carries.
            For Each t As String In {"M52_HIN", "M53_SOUKO_HIN", "R31_SOUKO_HIN"}
                Exec("DELETE FROM " & t & " WHERE HIN_CD LIKE 'LZT%' AND KAISYA_CD = @KAISYA_CD")
            Next
            Exec("DELETE FROM M42_SIRSK WHERE SIRSK_CD = 'LZS1' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM M32_TOKSK WHERE TOKSK_CD = 'LZC1' AND KAISYA_CD = @KAISYA_CD")
            For Each t As String In Tables
                Exec("DELETE FROM " & t & " WHERE DATA_NO BETWEEN 991100 AND 991199 AND KAISYA_CD = @KAISYA_CD")
            Next
            ' The active-program row and the two work tables are keyed by terminal. The TLZ1
            ' prefix covers TLZ12 and TLZ14, the terminals set by the LZ12 and LZ14 tests.
            Exec("DELETE FROM C14_ACTIVE_PG WHERE TANID LIKE 'TLZ1%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM WLZ11_ZAIKO_1 WHERE TANID LIKE 'TLZ1%' AND KAISYA_CD = @KAISYA_CD")
            Exec("DELETE FROM WLZ11_ZAIKO_2_LOT WHERE TANID LIKE 'TLZ1%' AND KAISYA_CD = @KAISYA_CD")
        End Sub

        ''' <summary>
        ''' Writes the masters first, then the slips, then the ledger rows. The R31 rows are written
        ''' by hand rather than derived from the slips, so a changed slip needs the matching change
        ''' in R31, or the tests' expected movements and balances stop agreeing.
        ''' </summary>
        Sub PutData()
            Cleanup()
            Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_RM) VALUES (@KAISYA_CD, 'LZJ1', '台帳事業所')")
            ' The transit warehouse LZWT has an empty office code, so only LZW1 and LZW2 belong to
            ' LZJ1.
            Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_NM, SOUKO_RM, JIGYOU_CD, SIYO_KBN) VALUES " &
                 "(@KAISYA_CD, 'LZW1', '第一倉庫', '第一倉庫', 'LZJ1', 1), (@KAISYA_CD, 'LZW2', '第二倉庫', '第二倉庫', 'LZJ1', 1), (@KAISYA_CD, 'LZWT', '移動中', '移動中', '', 1)")
            Exec("INSERT INTO M51_HIN_BNR (KAISYA_CD, HIN_BNR_KBN, HIN_BNR_CD, HIN_BNR_NM) VALUES (@KAISYA_CD, '1', 'LZB1', '分類甲'), (@KAISYA_CD, '1', 'LZB2', '分類乙')")
            ' Each array fills @p0-@p7: code, name, second name, HIN_KM, lot flag, TANA_HOU,
            ' HGEN_TNK_NUKI and category. The name also goes into HIN_RM, and LZT03 is the only
            ' product with the lot flag set. The screens show the name and second name joined by a
            ' space, as in 台帳商品Ａ 規格A.
            For Each h As Object() In {New Object() {"LZT01", "台帳商品Ａ", "規格A", "ﾀﾞｲﾁｮｳB", 0, 0, 100D, "LZB1"},
                                       New Object() {"LZT02", "台帳商品Ｂ", "規格B", "ﾀﾞｲﾁｮｳA", 0, 1, 200D, "LZB2"},
                                       New Object() {"LZT03", "ロット商品Ｃ", "規格C", "ﾛｯﾄC", 1, 21, 300D, "LZB1"}}
                Exec("INSERT INTO M52_HIN (KAISYA_CD, HIN_CD, HIN_NM, HIN_NM2, HIN_KM, HIN_RM, LOT_FL, ZAIKO_YOUHI, TANA_HOU, KNG_HSU_FL, HGEN_TNK_NUKI, HIN_BNR_CD1, HIN_KBN1, SIYO_KBN) " &
                     "VALUES (@KAISYA_CD, @p0, @p1, @p2, @p3, @p1, @p4, 1, @p5, 0, @p6, @p7, 'K1', 1)", h)
            Next
            ' Sets the stock carried at 2025/01/31 for LZT01 and LZT02 in every warehouse, with
            ' zero where none is held. LZT03 gets no rows here; its stock comes only from its lot
            ' ledger rows. LZWT/LZT02 has no ledger rows at all, yet LZ12 lists it as a group.
            For Each m As Object() In {New Object() {"LZW1", "LZT01", 10D}, New Object() {"LZW2", "LZT01", 0D}, New Object() {"LZWT", "LZT01", 0D},
                                       New Object() {"LZW1", "LZT02", 50D}, New Object() {"LZW2", "LZT02", 5D}, New Object() {"LZWT", "LZT02", 0D}}
                Exec("INSERT INTO M53_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, ST_KAZN_YMD, ST_KAZN_SUR) VALUES (@KAISYA_CD, @p0, @p1, '20250131', @p2)", m)
            Next
            Exec("INSERT INTO M42_SIRSK (KAISYA_CD, SIRSK_CD, SIRSK_NM1, SIRSK_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'LZS1', '台帳仕入先', '台帳仕入先', 1)")
            Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'LZC1', '台帳得意先', '台帳得意先', 1)")

            ' 仕入
            Sir(991101, "20250210", "", "LZW1", "LZT01", 5D, 100D, 0, "")
            ' The fractional 20.5 carries through LZ12's balances: 15 + 20.5 = 35.5.
            Sir(991102, "20250303", "", "LZW1", "LZT01", 20.5D, 100D, 0, "")
            Sir(991103, "20250304", "", "LZW1", "LZT02", 10D, 210D, 0, "")
            ' Lot purchases carry a lot serial separate from their slip number: 991101 for L-A and
            ' 991102 for L-B. R31 uses the same serial to look up the lot's cost and receipt day.
            Sir(991104, "20250220", "", "LZW1", "LZT03", 10D, 300D, 991101, "L-A")
            Sir(991105, "20250306", "", "LZW1", "LZT03", 6D, 320D, 991102, "L-B")
            ' This is the only purchase whose arrival day follows its slip day: 02/28 against
            ' 03/01. Its ledger row keeps both days, so the stock-date setting decides whether
            ' these 2 count as opening stock or as a March purchase.
            Sir(991106, "20250228", "20250301", "LZW2", "LZT01", 2D, 100D, 0, "")
            ' 売上
            Uri(991101, "20250305", "LZW1", "LZT01", 8D, 0, "")
            Uri(991102, "20250320", "LZW1", "LZT02", 3D, 0, "")
            Uri(991103, "20250315", "LZW1", "LZT03", 4D, 991101, "L-A")
            ' This sale is dated April, outside the tests' March period, so LZW1/LZT01 closes
            ' March at 28.5 rather than 27.5.
            Uri(991104, "20250402", "LZW1", "LZT01", 1D, 0, "")
            ' 生産：LZT01 を 4 作り LZT02 を 6 使う
            Exec("INSERT INTO D61_PRD_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, START_YMD, END_YMD, PRD_STATE, SOUKO_CD, KANSEIHIN_CD, HIN_CD, SUR, TANKA) " &
                 "VALUES (@KAISYA_CD, 991101, 991101, '20250307', '20250307', '20250307', 2, 'LZW1', 'LZT01', 'LZT01', 4, 100)")
            ' The production line consumes 6 of LZT02 in LZW1 under slip type A11, while the
            ' header makes 4 of LZT01 there.
            Exec("INSERT INTO D62_PRD_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, SOUKO_CD, HIN_CD, SUR, TANKA, DENKU_CD) VALUES (@KAISYA_CD, 991101, 1, 1, 'LZW1', 'LZT02', 6, 200, 'A11')")
            ' 入出庫伝票：入庫、出庫、経由倉庫のある移動、同日の移動
            Nsk(991101, "711", "20250310", "20250310", "", "LZW2", "", "", "LZT01", 3D, 0, "")
            ' A plain issue names only the issuing warehouse, just as the receipt above names only
            ' the receiving one.
            Nsk(991102, "712", "20250311", "", "20250311", "", "LZW1", "", "LZT01", 1D, 0, "")
            ' A move through the transit warehouse: issued from LZW1 on 03/12 and received in LZW2
            ' on 03/14.
            Nsk(991103, "710", "20250312", "20250314", "20250312", "LZW2", "LZW1", "LZWT", "LZT01", 2D, 0, "")
            ' A same-day lot move with no transit warehouse, so its ledger has only one issue row
            ' and one receipt row.
            Nsk(991104, "710", "20250318", "20250318", "20250318", "LZW2", "LZW1", "", "LZT03", 2D, 991102, "L-B")
            ' A lot move through LZWT, out on 03/20 and in on 03/22; LZ14 shows LZWT holding L-A
            ' between those two days.
            Nsk(991105, "710", "20250320", "20250322", "20250320", "LZW2", "LZW1", "LZWT", "LZT03", 1D, 991101, "L-A")

            ' 在庫台帳（伝区の在庫符号で符号を付けた数量）
            R31("LZW1", "LZT01", 0, "1", 991101, "110", "20250210", "20250210", 5D)
            ' Purchases use category 1 and slip type 110, matching the purchase slips above. Sales
            ' follow with 5 and 510, production with A, and stock slips with 7.
            R31("LZW1", "LZT01", 0, "1", 991102, "110", "20250303", "20250303", 20.5D)
            R31("LZW1", "LZT02", 0, "1", 991103, "110", "20250304", "20250304", 10D)
            R31("LZW1", "LZT03", 991101, "1", 991104, "110", "20250220", "20250220", 10D)
            R31("LZW1", "LZT03", 991102, "1", 991105, "110", "20250306", "20250306", 6D)
            ' The slip day is 02/28 but the in-out day is 03/01, mirroring purchase slip 991106.
            R31("LZW2", "LZT01", 0, "1", 991106, "110", "20250228", "20250301", 2D)
            ' Outgoing rows are negative, so a balance is the plain sum of a warehouse's rows up
            ' to a day.
            R31("LZW1", "LZT01", 0, "5", 991101, "510", "20250305", "20250305", -8D)
            R31("LZW1", "LZT02", 0, "5", 991102, "510", "20250320", "20250320", -3D)
            R31("LZW1", "LZT03", 991101, "5", 991103, "510", "20250315", "20250315", -4D)
            R31("LZW1", "LZT01", 0, "5", 991104, "510", "20250402", "20250402", -1D)
            ' Both production rows share data number 991101: A10 adds the 4 made and A11 takes out
            ' the 6 parts.
            R31("LZW1", "LZT01", 0, "A", 991101, "A10", "20250307", "20250307", 4D)
            R31("LZW1", "LZT02", 0, "A", 991101, "A11", "20250307", "20250307", -6D)
            R31("LZW2", "LZT01", 0, "7", 991101, "711", "20250310", "20250310", 3D)
            R31("LZW1", "LZT01", 0, "7", 991102, "712", "20250311", "20250311", -1D)
            ' Move 991103 takes four rows, each with slip day 03/12. It goes out of LZW1 and into
            ' LZWT on 03/12, then out of LZWT and into LZW2 on the in-out day 03/14, so LZWT nets
            ' 2 - 2 = 0.
            R31("LZW1", "LZT01", 0, "7", 991103, "712", "20250312", "20250312", -2D)
            R31("LZWT", "LZT01", 0, "7", 991103, "711", "20250312", "20250312", 2D)
            R31("LZWT", "LZT01", 0, "7", 991103, "712", "20250312", "20250314", -2D)
            R31("LZW2", "LZT01", 0, "7", 991103, "711", "20250312", "20250314", 2D)
            ' Same-day move 991104 of L-B takes two rows, out of LZW1 and into LZW2 on 03/18.
            R31("LZW1", "LZT03", 991102, "7", 991104, "712", "20250318", "20250318", -2D)
            R31("LZW2", "LZT03", 991102, "7", 991104, "711", "20250318", "20250318", 2D)
            ' Lot move 991105 of L-A repeats the four-row pattern of 991103 with a quantity of 1,
            ' going out on 03/20 and in on 03/22.
            R31("LZW1", "LZT03", 991101, "7", 991105, "712", "20250320", "20250320", -1D)
            R31("LZWT", "LZT03", 991101, "7", 991105, "711", "20250320", "20250320", 1D)
            R31("LZWT", "LZT03", 991101, "7", 991105, "712", "20250320", "20250322", -1D)
            R31("LZW2", "LZT03", 991101, "7", 991105, "711", "20250320", "20250322", 1D)
            ' L-C and L-D have only ledger rows, under data numbers 991106-991108 that no stock
            ' slip carries. L-C's 3 have been in LZW2 since 02/25.
            R31("LZW2", "LZT03", 991103, "7", 991106, "711", "20250225", "20250225", 3D)
            ' L-D comes in on 02/10 and goes out on 02/15, so every March figure for LZW2/L-D is
            ' zero.
            R31("LZW2", "LZT03", 991104, "7", 991107, "711", "20250210", "20250210", 2D)
            R31("LZW2", "LZT03", 991104, "7", 991108, "712", "20250215", "20250215", -2D)
        End Sub

        ''' <summary>
        ''' Writes one purchase slip with a single line. The slip day also serves as the purchase
        ''' day, and the arrival day stays empty unless given.
        ''' </summary>
        Private Sub Sir(ByVal PI_No As Integer, ByVal PI_Ymd As String, ByVal PI_HaitYmd As String, ByVal PI_Souko As String, ByVal PI_Hin As String,
                        ByVal PI_Sur As Decimal, ByVal PI_Tanka As Decimal, ByVal PI_Renban As Integer, ByVal PI_LotNo As String)
            Exec("INSERT INTO D31_SIR_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, HAIT_YMD, SIR_YMD, SIRSK_CD, CHG_YMD) VALUES (@KAISYA_CD, @p0, @p0, @p1, @p2, @p1, 'LZS1', GETDATE())",
                 PI_No, PI_Ymd, PI_HaitYmd)
            ' The amount is quantity times price, for example 20.5 × 100 = 2050, and the price is
            ' also written as the allocated price.
            Exec("INSERT INTO D32_SIR_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, SOUKO_CD, HIN_CD, SUR, TANKA, HAIFU_TANKA, KIN, DENKU_CD, TANKA_FL, LOT_RENBAN, LOT_NO) " &
                 "VALUES (@KAISYA_CD, @p0, 1, 1, @p1, @p2, @p3, @p4, @p4, @p5, '110', 0, @p6, @p7)", PI_No, PI_Souko, PI_Hin, PI_Sur, PI_Tanka, PI_Sur * PI_Tanka, PI_Renban, PI_LotNo)
        End Sub

        ''' <summary>
        ''' Writes one sale with a single line at a fixed price of 150 and a cost of 100 under slip
        ''' type 510. The serial and lot number are 0 and empty for products without lots.
        ''' </summary>
        Private Sub Uri(ByVal PI_No As Integer, ByVal PI_Ymd As String, ByVal PI_Souko As String, ByVal PI_Hin As String, ByVal PI_Sur As Decimal,
                        ByVal PI_Renban As Integer, ByVal PI_LotNo As String)
            Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, TOKSK_CD, TAX_PROC_FL) VALUES (@KAISYA_CD, @p0, @p0, @p1, 'LZC1', 1)", PI_No, PI_Ymd)
            Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, SOUKO_CD, HIN_CD, SUR, TANKA, GENTANKA, DENKU_CD, LOT_RENBAN, LOT_NO) " &
                 "VALUES (@KAISYA_CD, @p0, 1, 1, @p1, @p2, @p3, 150, 100, '510', @p4, @p5)", PI_No, PI_Souko, PI_Hin, PI_Sur, PI_Renban, PI_LotNo)
        End Sub

        ''' <summary>
        ''' Writes one stock slip with a single line. PI_Denku goes on both the header and the line.
        ''' The receiving, issuing and transit warehouses sit only on the header and are empty where
        ''' the slip type has none.
        ''' </summary>
        Private Sub Nsk(ByVal PI_No As Integer, ByVal PI_Denku As String, ByVal PI_Ymd As String, ByVal PI_InYmd As String, ByVal PI_OutYmd As String,
                        ByVal PI_Nyu As String, ByVal PI_Syu As String, ByVal PI_Ido As String, ByVal PI_Hin As String, ByVal PI_Sur As Decimal,
                        ByVal PI_Renban As Integer, ByVal PI_LotNo As String)
            Exec("INSERT INTO D41_NYUSYU_HD (KAISYA_CD, DATA_NO, DEN_NO, DEN_YMD, DENKU_CD, IN_YMD, OUT_YMD, NYUSOUKO_CD, SYUSOUKO_CD, IDOSOUKO_CD) " &
                 "VALUES (@KAISYA_CD, @p0, @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)", PI_No, PI_Ymd, PI_Denku, PI_InYmd, PI_OutYmd, PI_Nyu, PI_Syu, PI_Ido)
            Exec("INSERT INTO D42_NYUSYU_BD (KAISYA_CD, DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, SUR, TANKA, DENKU_CD, LOT_RENBAN, LOT_NO) " &
                 "VALUES (@KAISYA_CD, @p0, 1, 1, @p1, @p2, 100, @p3, @p4, @p5)", PI_No, PI_Hin, PI_Sur, PI_Denku, PI_Renban, PI_LotNo)
        End Sub

        ''' <summary>
        ''' Writes one signed row of the stock ledger R31, filling its lot columns from the lot
        ''' serial.
        ''' </summary>
        Private Sub R31(ByVal PI_Souko As String, ByVal PI_Hin As String, ByVal PI_Renban As Integer, ByVal PI_Bnr As String, ByVal PI_No As Integer,
                        ByVal PI_Denku As String, ByVal PI_DenYmd As String, ByVal PI_InOutYmd As String, ByVal PI_Sur As Decimal)
            ' The lot's number, cost and receipt day as the lot slips carry them
            Dim lot() As Object = {"", 0D, "", ""}
            ' The known serials 991101-991104 give L-A to L-D with their cost, receipt day and
            ' sell-by day. Any other serial, such as 0 for a product without lots, keeps the empty
            ' strings and zero cost.
            Select Case PI_Renban
                Case 991101 : lot = {"L-A", 300D, "20250220", "20251231"}
                Case 991102 : lot = {"L-B", 320D, "20250306", "20260131"}
                Case 991103 : lot = {"L-C", 310D, "20250225", "20251130"}
                Case 991104 : lot = {"L-D", 330D, "20250210", "20251031"}
            End Select
            ' @p9-@p12 come from the lot array, so a lot's cost and receipt day are the same on
            ' each of its rows. LZ14's opening row shows them, for example 300 and 2025/02/20 for
            ' L-A.
            Exec("INSERT INTO R31_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD, LOT_RENBAN, DEN_BNR_CD, DATA_NO, DENKU_CD, DEN_YMD, INOUT_YMD, SUR, LOT_NO, LOT_GENTANKA, LOT_IN_YMD, SELL_BY_YMD) " &
                 "VALUES (@KAISYA_CD, @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12)",
                 PI_Souko, PI_Hin, PI_Renban, PI_Bnr, PI_No, PI_Denku, PI_DenYmd, PI_InOutYmd, PI_Sur, lot(0), lot(1), lot(2), lot(3))
        End Sub

    End Module

End Namespace

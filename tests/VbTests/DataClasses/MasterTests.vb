Imports Xunit

Namespace DataClasses

    ''' <summary>
    ''' CLS_M33_Nounyu (019) and CLS_M55_SirskTnk (020) on the stand-in database: read found and
    ''' not found, write, a row changed or deleted by another, and the delete of a destination in
    ''' use. Codes ZN91/ZN92 (destinations), ZS91 (supplier), ZT9101/ZT9102 (products).
    ''' </summary>
    Public Class MasterTests
        Implements IDisposable

        ''' <summary>
        ''' Codes used only by these tests. Cleanup deletes rows under exactly these codes from M33,
        ''' M56, D06, M55 and M52, so each test starts without them and leaves none behind. C_TOKSK
        ''' is only written into rows and used as a filter; no customer row is made for it.
        ''' </summary>
        Private Const C_NOUNYU As String = "ZN91"
        Private Const C_NOUNYU2 As String = "ZN92"
        Private Const C_TOKSK As String = "ZK91"
        Private Const C_SIRSK As String = "ZS91"
        Private Const C_HIN As String = "ZT9101"
        Private Const C_HIN2 As String = "ZT9102"

        ''' <summary>
        ''' xUnit makes a new instance of the class for each test, so both data-class objects and
        ''' their search conditions start fresh every time.
        ''' </summary>
        Private ReadOnly m_Nounyu As CLS_M33_Nounyu
        Private ReadOnly m_Tnk As CLS_M55_SirskTnk
        ''' <summary>
        ''' The field initializer runs before the constructor body sets the shared value to 0. That
        ''' lets Dispose put back whatever the session had before.
        ''' </summary>
        Private ReadOnly m_Keta As Integer = FK01.gKetaTANKA_SYOSU_DISP

        ''' <summary>
        ''' StartSession must come first, because Cleanup and PutHin go through FK01.gcnnMain.
        ''' Cleanup runs before the inserts to clear rows left by a run that stopped before Dispose.
        ''' The prices 1250 and 333 on C_HIN are the ones the rate test expects to see scaled.
        ''' </summary>
        Public Sub New()
            StartSession()
            Cleanup()
            PutHin(C_HIN, False, 1250D, 333D)
            PutHin(C_HIN2, False)
            m_Nounyu = New CLS_M33_Nounyu(FK01.gcnnMain)
            m_Tnk = New CLS_M55_SirskTnk(FK01.gcnnMain)
            ' These are the defaults for the supplier price reads: rate 100, the standard purchase
            ' price as the reference, and rounding down. The rate test changes the rate and the
            ' reference on this instance only.
            m_Tnk.m_sirTKA_KAKE_RATE = 100
            m_Tnk.m_sirTKA_SYURUI = FKDef.genmSirskTkaSyurui.HyojunSir
            m_Tnk.m_sirKNG_HSU_FL = FKDef.genmKngHsuFl.Down
            ' Set to 0 so the expected prices are whole numbers; for example, 333 at 80 % is 266.4
            ' and the test expects 266.
            FK01.gKetaTANKA_SYOSU_DISP = 0
        End Sub

        ''' <summary>
        ''' xUnit calls Dispose after each test, even a failed one. The shared setting is restored
        ''' first, so a failing cleanup cannot leave it changed for other classes.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            FK01.gKetaTANKA_SYOSU_DISP = m_Keta
            Cleanup()
        End Sub

        Private Sub Cleanup()
            ' Every delete is limited to the session's company code. The D06 row added by the
            ' in-use test is removed here as well.
            Exec("DELETE FROM M33_NOUNYUSAKI WHERE NOUNYU_CD IN (@p0, @p1) AND KAISYA_CD = @KAISYA_CD", C_NOUNYU, C_NOUNYU2)
            Exec("DELETE FROM M56_T_N_HIN_SUR_TNK WHERE NOUNYU_CD IN (@p0, @p1) AND KAISYA_CD = @KAISYA_CD", C_NOUNYU, C_NOUNYU2)
            Exec("DELETE FROM D06_JYU_HD WHERE NOUNYU_CD IN (@p0, @p1) AND KAISYA_CD = @KAISYA_CD", C_NOUNYU, C_NOUNYU2)
            Exec("DELETE FROM M55_SIRSK_HIN_TNK WHERE SIRSK_CD = @p0 AND KAISYA_CD = @KAISYA_CD", C_SIRSK)
            Exec("DELETE FROM M52_HIN WHERE HIN_CD IN (@p0, @p1) AND KAISYA_CD = @KAISYA_CD", C_HIN, C_HIN2)
        End Sub

        ''' <summary>
        ''' The destination is written through FncInsert, and a non-zero return fails the test with
        ''' the message the class gave. The record is returned as it was sent, so callers read the
        ''' row again when they need the stored CNTER.
        ''' </summary>
        Private Function AddNounyu(ByVal PI_Cd As String, ByVal PI_Nm As String, ByVal PI_Hindo As Integer) As CLS_M33_Nounyu.gtypNounyu
            Dim data As CLS_M33_Nounyu.gtypNounyu = Nothing
            data.Initialize()
            data.CD = PI_Cd
            data.NM1 = PI_Nm
            data.RM = PI_Nm
            data.TOKSK_CD = C_TOKSK
            data.ADR1 = "東京都千代田区1-1"
            data.HINDO = PI_Hindo
            data.INPMAN = FK01.gstrInpMan
            Dim msg As String = ""
            Assert.True(m_Nounyu.FncInsert(data, True, msg) = 0, msg)
            Return data
        End Function

        ''' <summary>
        ''' Asserts the read finds the row (0). Updates are checked against the CNTER this read
        ''' returns.
        ''' </summary>
        Private Function ReadNounyu(ByVal PI_Cd As String) As CLS_M33_Nounyu.gtypNounyu
            Dim data As CLS_M33_Nounyu.gtypNounyu = Nothing
            Dim msg As String = ""
            Assert.True(m_Nounyu.GetOneNounyu(PI_Cd, data, msg) = 0, msg)
            Return data
        End Function

        Private Function AddTnk(ByVal PI_HinCd As String, ByVal PI_Tnk As Decimal) As CLS_M55_SirskTnk.gtypSirskTnk
            Dim data As CLS_M55_SirskTnk.gtypSirskTnk = Nothing
            data.Initialize()
            data.SIRSK_CD = C_SIRSK
            data.HIN_CD = PI_HinCd
            data.SIR_TNK_NUKI = PI_Tnk
            data.SIR_TNK_KOMI = PI_Tnk
            data.INPMAN = FK01.gstrInpMan
            Dim msg As String = ""
            Assert.True(m_Tnk.FncInsert(data, True, msg) = 0, msg)
            Return data
        End Function

        Private Function ReadTnk(ByVal PI_HinCd As String) As CLS_M55_SirskTnk.gtypSirskTnk
            Dim data As CLS_M55_SirskTnk.gtypSirskTnk = Nothing
            Dim msg As String = ""
            Assert.True(m_Tnk.GetOneSirskTnk(C_SIRSK, PI_HinCd, data, msg) = 0, msg)
            Return data
        End Function

        ''' <summary>
        ''' Before any row exists, GetOneNounyu returns 15 for the code; after an insert it returns
        ''' 0, with CNTER starting at 0.
        ''' </summary>
        <Fact>
        Public Sub Nounyu_ReadsOneOrAListByConditions()
            Dim data As CLS_M33_Nounyu.gtypNounyu = Nothing
            Dim msg As String = ""
            Assert.Equal(15, m_Nounyu.GetOneNounyu(C_NOUNYU, data, msg))

            AddNounyu(C_NOUNYU, "見本納入先一", 1)
            AddNounyu(C_NOUNYU2, "見本納入先二", 5)
            data = ReadNounyu(C_NOUNYU)
            Assert.Equal("見本納入先一", data.NM1.Trim)
            Assert.Equal(C_TOKSK, data.TOKSK_CD.Trim)
            Assert.Equal(0, data.CNTER)

            ' by customer, most used first
            Dim lst As New List(Of CLS_M33_Nounyu.gtypNounyu)
            ' m_Joken keeps its values between calls. It is reset once here; later steps add
            ' Nm_Like and SiyoKbn on top of the customer filter, so each search narrows the one
            ' before.
            m_Nounyu.m_Joken.Initialize()
            m_Nounyu.m_Joken.TokskCd = C_TOKSK
            ' HINDO was set to 1 for ZN91 and 5 for ZN92, so with this order ZN92 comes first.
            m_Nounyu.m_Joken.Junjo = 2
            Assert.True(m_Nounyu.GetNounyu(lst, msg) = 0, msg)
            Assert.Equal({C_NOUNYU2, C_NOUNYU}, lst.Select(Function(d) d.CD.Trim).ToArray())

            ' Only ZN92's name contains this character, so the list shrinks to that row.
            m_Nounyu.m_Joken.Nm_Like = "二"
            Assert.True(m_Nounyu.GetNounyu(lst, msg) = 0, msg)
            Assert.Equal({C_NOUNYU2}, lst.Select(Function(d) d.CD.Trim).ToArray())

            ' With this usage condition added, the list call returns 15, the same value a read of
            ' a missing code gives.
            m_Nounyu.m_Joken.SiyoKbn = MstDef.defFindSiyoKbn.SiyoOff
            Assert.Equal(15, m_Nounyu.GetNounyu(lst, msg))
        End Sub

        <Fact>
        Public Sub Nounyu_InsertsUpdatesAndDeletes()
            ' A second insert of the same code is refused with -100.
            Dim data As CLS_M33_Nounyu.gtypNounyu = AddNounyu(C_NOUNYU, "見本納入先", 0)
            Dim msg As String = ""
            Assert.Equal(-100, m_Nounyu.FncInsert(data, True, msg))

            data = ReadNounyu(C_NOUNYU)
            data.ADR1 = "大阪府大阪市2-2"
            Assert.True(m_Nounyu.FncUpdate(data, True, msg) = 0, msg)
            data = ReadNounyu(C_NOUNYU)
            Assert.Equal("大阪府大阪市2-2", data.ADR1.Trim)
            ' One update moves CNTER from 0 to 1.
            Assert.Equal(1, data.CNTER)

            ' the delete takes the destination's rows of M56 with it
            Exec("INSERT INTO M56_T_N_HIN_SUR_TNK (KAISYA_CD, TOKSK_CD, NOUNYU_CD, HIN_CD, TANKA_FL, TO_SUR, URI_TNK_NUKI) " &
                 "VALUES (@KAISYA_CD, @p0, @p1, @p2, 0, 10, 100)", C_TOKSK, C_NOUNYU, C_HIN)
            ' Deleting by code also removes the M56 row just inserted, as the Count below checks;
            ' the read that follows returns 15.
            Assert.True(m_Nounyu.FncDelete(C_NOUNYU, True, msg) = 0, msg)
            Assert.Equal(15, m_Nounyu.GetOneNounyu(C_NOUNYU, data, msg))
            Assert.Equal(0, Count("M56_T_N_HIN_SUR_TNK", "NOUNYU_CD = @p0", C_NOUNYU))
        End Sub

        <Fact>
        Public Sub Nounyu_RefusesARowChangedOrDeletedByAnother()
            ' Both copies are read with CNTER 0. The other's update moves the stored counter to 1,
            ' so the copy still holding 0 is refused with -100 and the other's name stays.
            AddNounyu(C_NOUNYU, "見本納入先", 0)
            Dim mine As CLS_M33_Nounyu.gtypNounyu = ReadNounyu(C_NOUNYU)
            Dim other As CLS_M33_Nounyu.gtypNounyu = ReadNounyu(C_NOUNYU)
            Dim msg As String = ""
            other.NM1 = "他の変更"
            Assert.True(m_Nounyu.FncUpdate(other, True, msg) = 0, msg)

            mine.NM1 = "私の変更"
            Assert.Equal(-100, m_Nounyu.FncUpdate(mine, True, msg))
            Assert.Equal("他の変更", ReadNounyu(C_NOUNYU).NM1.Trim)

            ' Once the row is gone, an update returns -150, a value kept apart from the -100 given
            ' for a changed row.
            Assert.True(m_Nounyu.FncDelete(C_NOUNYU, True, msg) = 0, msg)
            Assert.Equal(-150, m_Nounyu.FncUpdate(other, True, msg))
        End Sub

        <Fact>
        Public Sub Nounyu_DeleteOfADestinationInUseIsRefused()
            AddNounyu(C_NOUNYU, "見本納入先", 0)
            ' The order header points at the destination, so the delete below is refused with -105
            ' and a message naming what holds it. Cleanup removes this row by NOUNYU_CD.
            Exec("INSERT INTO D06_JYU_HD (KAISYA_CD, JDATA_NO, NOUNYU_CD) VALUES (@KAISYA_CD, @p0, @p1)", 999991, C_NOUNYU)
            Dim msg As String = ""

            Assert.Equal(-105, m_Nounyu.FncDelete(C_NOUNYU, True, msg))
            Assert.Contains("使用されているため削除できません", msg)
            Assert.Contains("受注データ", msg)
            ' ReadNounyu asserts a found read, which proves the refused delete left the row in
            ' place.
            ReadNounyu(C_NOUNYU)
        End Sub

        <Fact>
        Public Sub SirskTnk_ReadsOneOrTheSuppliersListWithRateAndRounding()
            Dim data As CLS_M55_SirskTnk.gtypSirskTnk = Nothing
            Dim msg As String = ""
            Assert.Equal(15, m_Tnk.GetOneSirskTnk(C_SIRSK, C_HIN, data, msg))

            ' The read joins the product: the supplier price 95.5 comes back along with the
            ' product's own purchase price of 1250 set by PutHin in the constructor.
            AddTnk(C_HIN, 95.5D)
            data = ReadTnk(C_HIN)
            Assert.Equal(95.5D, data.SIR_TNK_NUKI)
            Assert.Equal(1250D, data.HSIR_TNK_NUKI)
            Assert.Equal(0, data.CNTER)

            ' rate 80 %, sales price as the reference, rounded down: 1250 -> 1000, 333 -> 266
            m_Tnk.m_sirTKA_KAKE_RATE = 80
            m_Tnk.m_sirTKA_SYURUI = FKDef.genmSirskTkaSyurui.HyojunUri
            Dim lst As New List(Of CLS_M55_SirskTnk.gtypSirskTnk)
            m_Tnk.m_Joken.Initialize()
            m_Tnk.m_Joken.SirskCd = C_SIRSK
            m_Tnk.m_Joken.HinCd1 = C_HIN
            m_Tnk.m_Joken.HinCd2 = C_HIN2
            Assert.True(m_Tnk.GetSirskTnk(lst, msg) = 0, msg)
            ' HinCd1 and HinCd2 span both products, but only ZT9101 has a supplier price, so
            ' without AllHin one row comes back.
            Assert.Single(lst)
            Assert.Equal(1000D, lst(0).HSIR_TNK_NUKI)
            Assert.Equal(266D, lst(0).HANB_TNK_NUKI)
        End Sub

        <Fact>
        Public Sub SirskTnk_ListsEveryProductWithTheSuppliersPrices()
            AddTnk(C_HIN, 95.5D)
            Dim lst As New List(Of CLS_M55_SirskTnk.gtypSirskTnk)
            Dim msg As String = ""
            m_Tnk.m_Joken.Initialize()
            m_Tnk.m_Joken.SirskCd = C_SIRSK
            m_Tnk.m_Joken.HinCd1 = C_HIN
            m_Tnk.m_Joken.HinCd2 = C_HIN2
            ' AllHin asks for every product in the range, not only those with a price of this
            ' supplier. The rows come in product code order.
            m_Tnk.m_Joken.AllHin = True

            ' the product without a price of the supplier comes at 0 and CNTER -1
            Assert.True(m_Tnk.GetSirskTnk(lst, msg) = 0, msg)
            Assert.Equal({C_HIN, C_HIN2}, lst.Select(Function(d) d.HIN_CD.Trim).ToArray())
            Assert.Equal({0, -1}, lst.Select(Function(d) d.CNTER).ToArray())
            Assert.Equal(0D, lst(1).SIR_TNK_NUKI)
        End Sub

        <Fact>
        Public Sub SirskTnk_InsertsUpdatesAndDeletes()
            Dim data As CLS_M55_SirskTnk.gtypSirskTnk = AddTnk(C_HIN, 95D)
            Dim msg As String = ""
            ' Inserting the same supplier and product again is refused with -100.
            Assert.Equal(-100, m_Tnk.FncInsert(data, True, msg))

            data = ReadTnk(C_HIN)
            data.SIR_TNK_NUKI = 90D
            Assert.True(m_Tnk.FncUpdate(data, True, msg) = 0, msg)
            data = ReadTnk(C_HIN)
            Assert.Equal(90D, data.SIR_TNK_NUKI)
            Assert.Equal(1, data.CNTER)

            ' This delete takes the whole record, where the destination delete takes only the
            ' code. The read after it returns 15.
            Assert.True(m_Tnk.FncDelete(data, True, msg) = 0, msg)
            Assert.Equal(15, m_Tnk.GetOneSirskTnk(C_SIRSK, C_HIN, data, msg))
        End Sub

        <Fact>
        Public Sub SirskTnk_RefusesARowChangedOrDeletedByAnother()
            ' Same pattern as the destination test: two copies with CNTER 0, and the other's
            ' update wins, so the stale copy gets -100 and the price stays 80.
            AddTnk(C_HIN, 95D)
            Dim mine As CLS_M55_SirskTnk.gtypSirskTnk = ReadTnk(C_HIN)
            Dim other As CLS_M55_SirskTnk.gtypSirskTnk = ReadTnk(C_HIN)
            Dim msg As String = ""
            other.SIR_TNK_NUKI = 80D
            Assert.True(m_Tnk.FncUpdate(other, True, msg) = 0, msg)

            mine.SIR_TNK_NUKI = 70D
            Assert.Equal(-100, m_Tnk.FncUpdate(mine, True, msg))
            Assert.Equal(80D, ReadTnk(C_HIN).SIR_TNK_NUKI)

            ' After the delete through the other copy, updating that copy returns -150.
            Assert.True(m_Tnk.FncDelete(other, True, msg) = 0, msg)
            Assert.Equal(-150, m_Tnk.FncUpdate(other, True, msg))
        End Sub

    End Class

End Namespace

Imports MiteRio.Tests.DataClasses
Imports Xunit

Namespace MstCls

    ''' <summary>
    ''' The master classes of MiteRio.MstCls (043) on the stand-in database: a customer read with its
    ''' names and billing parent, insert with its history row, update against a row changed by
    ''' another (-100), delete of a customer in use, a supplier's fields through insert, read and
    ''' update, the pre-registration check, and the product class's case-only duplicate, remarks and
    ''' read with warehouses. Codes MCT*, MCS*, MCH*, category MCB1, collection method MCK, warehouses MCW*.
    ''' </summary>
    Public Class MasterClassTests
        Implements IDisposable

        ''' <summary>
        ''' Customer class under test, built in the constructor on the main connection, so each test
        ''' starts with a fresh instance and fresh m_Joken conditions.
        ''' </summary>
        Private ReadOnly m_Toksk As CLS_M32_Toksk

        Public Sub New()
            StartSession()
            Cleanup()
            ' MCB1's name 卸売 is what a customer read resolves into TOKSK_BNR_NM1, and MCK's name
            ' 手形 is what customer and supplier reads resolve into their collection method names.
            Exec("INSERT INTO M31_TOKSK_BNR (KAISYA_CD, TOKSK_BNR_KBN, TOKSK_BNR_CD, TOKSK_BNR_NM) VALUES (@KAISYA_CD, '1', 'MCB1', N'卸売')")
            Exec("INSERT INTO M23_KAISYU (KAISYA_CD, KAISYU_CD, GYO_NO, KAISYU_NM, KAISYU_SYU_FL_1) VALUES (@KAISYA_CD, 'MCK', 1, N'手形', 0)")
            m_Toksk = New CLS_M32_Toksk(FK01.gcnnMain)
        End Sub

        ''' <summary>
        ''' Clears the same code prefixes after every test, so customers, log rows, prices and slips
        ''' a test adds do not reach the next test.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Cleanup()
        End Sub

        Private Sub Cleanup()
            ' Each triple is table, code column and LIKE pattern. Only the pattern is a parameter;
            ' the table and column names come from this fixed list. D11_URI_HD is included so a
            ' slip from a test that failed before its own delete is still removed.
            For Each t As String() In {New String() {"M32_TOKSK", "TOKSK_CD", "MCT%"}, New String() {"MR32_TOKSK_LOG", "TOKSK_CD", "MCT%"},
                                       New String() {"M54_TOKSK_HIN_TNK", "TOKSK_CD", "MCT%"}, New String() {"D11_URI_HD", "TOKSK_CD", "MCT%"},
                                       New String() {"M42_SIRSK", "SIRSK_CD", "MCS%"}, New String() {"MR42_SIRSK_LOG", "SIRSK_CD", "MCS%"},
                                       New String() {"M52_HIN", "HIN_CD", "MCH%"}, New String() {"MR52_HIN_LOG", "HIN_CD", "MCH%"},
                                       New String() {"M31_TOKSK_BNR", "TOKSK_BNR_CD", "MCB%"}, New String() {"M23_KAISYU", "KAISYU_CD", "MCK%"},
                                       New String() {"M53_SOUKO_HIN", "HIN_CD", "MCH%"}, New String() {"M50_SOUKO", "SOUKO_CD", "MCW%"}}
                ' Every delete is also limited to the session company, so rows of other companies
                ' with the same prefixes stay.
                Exec("DELETE FROM " & t(0) & " WHERE " & t(1) & " LIKE @p0 AND KAISYA_CD = @KAISYA_CD", t(2))
            Next
        End Sub

        ''' <summary>
        ''' Builds the smallest customer the insert accepts and fails the calling test with the
        ''' returned message unless FncInsert gives 0. The parent flag is derived from the billing
        ''' code: AddToksk("MCT1", "MCT1") makes a parent, while AddToksk("MCT2", "MCT1") makes a
        ''' child billed by MCT1. The closing type defaults to Tuki.
        ''' </summary>
        Private Function AddToksk(ByVal PI_Cd As String, ByVal PI_SeqskCd As String, Optional ByVal PI_Type As FKDef.genmSimeType = FKDef.genmSimeType.Tuki) As CLS_M32_Toksk.gtypToksk
            Dim data As CLS_M32_Toksk.gtypToksk = Nothing
            ' Initialize sets the defaults before any field is assigned; the structure starts as
            ' Nothing and only then gets its values.
            data.Initialize()
            data.CD = PI_Cd : data.NM1 = "得意先" & PI_Cd : data.RM = "略" & PI_Cd : data.EIG_TNT_CD = FK01.gstrInpMan
            data.SEQSK_CD = PI_SeqskCd : data.OYA_FL = If(PI_SeqskCd = PI_Cd, FKDef.genmOyaFl.Oya, FKDef.genmOyaFl.Ko)
            data.SIME_TYPE = PI_Type : data.KAISYU_CD1 = "MCK" : data.TOKSK_BNR_CD1 = "MCB1" : data.YSN_T_DAY = "20301231"
            Dim msg As String = ""
            Assert.True(m_Toksk.FncInsert(data, True, msg) = 0, msg)
            Return data
        End Function

        ''' <summary>
        ''' MCT1 is a parent with Tuki closing, and MCT2 is its child with Syu closing. Reading the
        ''' child fills the billing customer's short name, the category name and OyaData from MCT1.
        ''' An unknown code returns 15 rather than throwing.
        ''' </summary>
        <Fact>
        Public Sub Customer_ReadsNamesAndParentAndSearchesByConditions()
            AddToksk("MCT1", "MCT1")
            AddToksk("MCT2", "MCT1", FKDef.genmSimeType.Syu)
            Dim msg As String = ""

            Assert.Equal(0, m_Toksk.GetOneToksk("MCT2", msg, MstDef.defFindSiyoKbn.All))
            Assert.Equal("略MCT1", m_Toksk.myData.SEQSK_RM)
            Assert.Equal("卸売", m_Toksk.myData.TOKSK_BNR_NM1)
            Assert.Equal("20301231", m_Toksk.myData.YSN_T_DAY)
            Assert.Equal("MCT1", m_Toksk.OyaData.CD)
            Assert.Equal("手形", m_Toksk.OyaData.KAISYU_NM1)
            Assert.Equal(15, m_Toksk.GetOneToksk("MCTX", msg, MstDef.defFindSiyoKbn.All))

            Dim lst As New List(Of CLS_M32_Toksk.gtypToksk)
            ' Resets search conditions that an earlier search on the same instance may have left.
            m_Toksk.m_Joken.Initialize()
            m_Toksk.m_Joken.Cd_Like = "MCT"
            ' With Cd_Like "MCT", SimeType 2 must select only MCT2, the one customer given Syu
            ' closing here.
            m_Toksk.m_Joken.SimeType = 2
            Assert.Equal(0, m_Toksk.GetToksk(lst, msg))
            Assert.Equal({"MCT2"}, lst.Select(Function(t) t.CD).ToArray())
            ' SimeType 0 drops the closing filter, and SeqskCd selects by billing code, so parent
            ' and child both match. The list is reused, and the assertion expects exactly two
            ' entries.
            m_Toksk.m_Joken.SimeType = 0
            m_Toksk.m_Joken.SeqskCd = "MCT1"
            Assert.Equal(0, m_Toksk.GetToksk(lst, msg))
            Assert.Equal({"MCT1", "MCT2"}, lst.Select(Function(t) t.CD).ToArray())
        End Sub

        ''' <summary>
        ''' One insert is expected to leave one history row, flagged Add, with NEW_CNTER 0 and the
        ''' new name. Inserting the same data again must return FNC_NG_PRKEY and leave the row count
        ''' at 1.
        ''' </summary>
        <Fact>
        Public Sub Customer_InsertWritesRowAndAddHistoryAndRefusesTheSameCode()
            Dim data As CLS_M32_Toksk.gtypToksk = AddToksk("MCT3", "MCT3")
            Dim log As DataTable = Rows("SELECT LOG_FL, NEW_CNTER, CNTER, TOKSK_NM1 FROM MR32_TOKSK_LOG WHERE TOKSK_CD = 'MCT3' AND KAISYA_CD = @KAISYA_CD")
            Assert.Equal(1, log.Rows.Count)
            Assert.Equal(CInt(MstDef.defLogFl.Add), CInt(log.Rows(0)("LOG_FL")))
            Assert.Equal(0, CInt(log.Rows(0)("NEW_CNTER")))
            Assert.Equal("得意先MCT3", log.Rows(0)("TOKSK_NM1"))

            Dim msg As String = ""
            Assert.Equal(Com01Def.FNC_NG_PRKEY, m_Toksk.FncInsert(data, True, msg))
            Assert.Equal(1, Count("M32_TOKSK", "TOKSK_CD = 'MCT3'"))
        End Sub

        <Fact>
        Public Sub Customer_UpdateOfARowChangedByAnotherIsMinus100AndLogsBeforeAndAfter()
            AddToksk("MCT4", "MCT4")
            Dim msg As String = ""
            Assert.Equal(0, m_Toksk.GetOneToksk("MCT4", msg))
            ' myData is copied twice as a value, so first and second both carry the counter read
            ' here, and editing one does not change the other.
            Dim first As CLS_M32_Toksk.gtypToksk = m_Toksk.myData
            Dim second As CLS_M32_Toksk.gtypToksk = m_Toksk.myData
            first.NM1 = "一人目の変更"
            Assert.True(m_Toksk.FncUpdate(first, True, msg) = 0, msg)
            second.NM1 = "二人目の変更"
            ' The first update raised the row's counter to 1 while second still holds 0. This
            ' second update is refused with -100 and writes nothing.
            Assert.Equal(-100, m_Toksk.FncUpdate(second, True, msg))

            Dim row As DataRow = Rows("SELECT TOKSK_NM1, CNTER FROM M32_TOKSK WHERE TOKSK_CD = 'MCT4' AND KAISYA_CD = @KAISYA_CD").Rows(0)
            Assert.Equal("一人目の変更", row("TOKSK_NM1"))
            Assert.Equal(1, CInt(row("CNTER")))
            ' Filtering LOG_FL <> 0 leaves the update's two rows, and ordering by LOG_FL puts the
            ' before image (old name, CNTER 0) ahead of the after image (new name, CNTER 1). Both
            ' are expected to carry NEW_CNTER 1.
            Dim log As DataTable = Rows("SELECT LOG_FL, NEW_CNTER, CNTER, TOKSK_NM1 FROM MR32_TOKSK_LOG WHERE TOKSK_CD = 'MCT4' AND KAISYA_CD = @KAISYA_CD AND LOG_FL <> 0 ORDER BY LOG_FL")
            Assert.Equal(2, log.Rows.Count)
            Assert.Equal({"得意先MCT4", "一人目の変更"}, {CStr(log.Rows(0)("TOKSK_NM1")), CStr(log.Rows(1)("TOKSK_NM1"))})
            Assert.Equal({1, 1}, {CInt(log.Rows(0)("NEW_CNTER")), CInt(log.Rows(1)("NEW_CNTER"))})
            Assert.Equal({0, 1}, {CInt(log.Rows(0)("CNTER")), CInt(log.Rows(1)("CNTER"))})

            ' An update whose code matches no row is reported as FNC_NG_DELETE, the result for a
            ' row that no longer exists.
            second.CD = "MCTX"
            Assert.Equal(Com01Def.FNC_NG_DELETE, m_Toksk.FncUpdate(second, True, msg))
        End Sub

        <Fact>
        Public Sub Customer_DeleteIsRefusedWhileInUseThenDeletesWithItsPrices()
            ' MCT5 bills MCT6, so MCT5 is in use as a billing customer. MCT6 gets a price row and
            ' a sales slip, making it in use too.
            AddToksk("MCT5", "MCT5")
            AddToksk("MCT6", "MCT5")
            Exec("INSERT INTO M54_TOKSK_HIN_TNK (KAISYA_CD, TOKSK_CD, HIN_CD, TANKA_FL) VALUES (@KAISYA_CD, 'MCT6', 'MCH1', 0)")
            Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, TOKSK_CD) VALUES (@KAISYA_CD, 987654, 'MCT6')")
            Dim msg As String = ""

            ' MCT5 bills MCT6, and MCT6 has a sales slip.
            Assert.Equal(Com01Def.FNC_NG_USE, m_Toksk.FncDelete("MCT5", True, msg))
            ' The refusal message names the child that still points at MCT5.
            Assert.Contains("MCT6", msg)
            Assert.Equal(Com01Def.FNC_NG_USE, m_Toksk.FncDelete("MCT6", True, msg))
            Assert.Contains("売上データ", msg)
            Assert.Equal(2, Count("M32_TOKSK", "TOKSK_CD IN ('MCT5', 'MCT6')"))

            ' Once the slip is gone, nothing blocks MCT6. Its delete must also remove its price
            ' rows and write one Del history row.
            Exec("DELETE FROM D11_URI_HD WHERE DATA_NO = 987654 AND KAISYA_CD = @KAISYA_CD")
            Assert.True(m_Toksk.FncDelete("MCT6", True, msg) = 0, msg)
            Assert.Equal(0, Count("M32_TOKSK", "TOKSK_CD = 'MCT6'"))
            Assert.Equal(0, Count("M54_TOKSK_HIN_TNK", "TOKSK_CD = 'MCT6'"))
            Assert.Equal(1, Count("MR32_TOKSK_LOG", "TOKSK_CD = 'MCT6' AND LOG_FL = @p0", CInt(MstDef.defLogFl.Del)))
        End Sub

        <Fact>
        Public Sub Supplier_FieldsSurviveInsertReadAndUpdate()
            ' Supplier round trip. SIHSK_CD equals the supplier's own code, so after the read
            ' OyaData is the supplier itself. KAISYU_CD_TUDO "MCK" comes back as the name 手形 in
            ' KAISYU_NM_TUDO.
            Dim cls As New CLS_M42_Sirsk(FK01.gcnnMain)
            Dim data As CLS_M42_Sirsk.gtypSirsk = Nothing
            data.Initialize()
            data.CD = "MCS1" : data.NM1 = "仕入先" : data.RM = "仕" : data.KM = "ｼｲﾚｻｷ" : data.SIHSK_CD = "MCS1" : data.EIG_TNT_CD = FK01.gstrInpMan
            data.SIME_TYPE = FKDef.genmSimeType.Tudo : data.KAISYU_CD_TUDO = "MCK" : data.GENKAKE_FL = FKDef.genmGenKakeFl.Cash
            data.FB_FL = FKDef.genmFbFl.Suru : data.FB_BANK_CD = "0001" : data.FB_KOZA_SYU = FKDef.genmKozaSyu.Toza : data.FB_TESURYO = 660D
            data.BIKOU3 = "備考三" : data.TUKA_CD = "USD"
            Dim msg As String = ""
            Assert.True(cls.FncInsert(data, True, msg) = 0, msg)

            Assert.Equal(0, cls.GetOneSirsk("MCS1", msg))
            With cls.myData
                Assert.Equal({"仕入先", "仕", "ｼｲﾚｻｷ", "MCS1", "手形", "0001", "備考三", "USD"},
                             {.NM1, .RM, .KM, .SIHSK_CD, .KAISYU_NM_TUDO, .FB_BANK_CD, .BIKOU3, .TUKA_CD})
                Assert.Equal(FKDef.genmSimeType.Tudo, .SIME_TYPE)
                Assert.Equal(FKDef.genmGenKakeFl.Cash, .GENKAKE_FL)
                Assert.Equal(FKDef.genmKozaSyu.Toza, .FB_KOZA_SYU)
                Assert.Equal(660D, .FB_TESURYO)
                Assert.Equal("MCS1", cls.OyaData.CD)
            End With

            Dim upd As CLS_M42_Sirsk.gtypSirsk = cls.myData
            upd.FB_TESURYO = 440D
            Assert.True(cls.FncUpdate(upd, True, msg) = 0, msg)
            Assert.Equal(440D, CDec(Rows("SELECT FB_TESURYO FROM M42_SIRSK WHERE SIRSK_CD = 'MCS1' AND KAISYA_CD = @KAISYA_CD").Rows(0)(0)))
            ' Three history rows: one from the insert plus the before and after rows from this
            ' update.
            Assert.Equal(3, Count("MR42_SIRSK_LOG", "SIRSK_CD = 'MCS1'"))
        End Sub

        <Fact>
        Public Sub ErrCheck_ClosingDaysAndTheirMethodsFollowTheClosingType()
            Dim data As CLS_M32_Toksk.gtypToksk = Nothing
            data.Initialize()
            data.CD = "MCT7" : data.NM1 = "名" : data.RM = "略" : data.EIG_TNT_CD = FK01.gstrInpMan : data.KAISYU_CD1 = "MCK"
            Dim msg As String = ""
            ' An initialized customer with name, short name, staff and one collection method
            ' passes the check with no errors.
            Assert.Empty(m_Toksk.FncErrCheck(data, msg))

            data.SIME_YMD1 = 28
            data.SIME_YMD2 = 15
            Dim errs As List(Of MstDef.gtypMstErrCheck) = m_Toksk.FncErrCheck(data, msg)
            ' Errors are listed by item name in check order. With both closing days set, SIME_YMD1
            ' is reported twice, and the second closing day is reported as lacking its collection
            ' method KAISYU_CD2.
            Assert.Equal({"SIME_YMD1", "SIME_YMD1", "KAISYU_CD2"}, errs.Select(Function(e) e.Koumoku).ToArray())

            data.SIME_TYPE = FKDef.genmSimeType.Syu
            ' Under Syu closing, 91 in SIME_YMD1 passes the check, so the accepted range of
            ' closing days depends on the closing type.
            data.SIME_YMD1 = 91 : data.SIME_YMD2 = 0
            Assert.Empty(m_Toksk.FncErrCheck(data, msg))
            ' A child takes its closing from its billing customer, but must name one.
            data.OYA_FL = FKDef.genmOyaFl.Ko : data.SIME_YMD1 = 0 : data.SEQSK_CD = ""
            ' With the parent flag set to child, a zero closing day is not reported; the empty
            ' billing code is the only error.
            Assert.Equal({"SEQSK_CD"}, m_Toksk.FncErrCheck(data, msg).Select(Function(e) e.Koumoku).ToArray())
        End Sub

        <Fact>
        Public Sub Product_CodeInAnotherCaseIsRefusedAndRemarksAreKeptAndLogged()
            Dim cls As New CLS_M52_Hin(FK01.gcnnMain)
            Dim hin As CLS_M52_Hin.gtypHin = Nothing
            hin.Initialize()
            hin.CD = "MCHa" : hin.NM1 = "品" : hin.RM = "品" : hin.ZAIKO_YOUHI = FKDef.genmZaikoYouhi.NotNeed
            hin.BIKOU2 = "二" : hin.BIKOU3 = "三" : hin.JUR_HISSU_FL = FKDef.genmJurHissuFl.Need
            Dim msg As String = ""
            ' Two remarks and the order-required flag are set so the read and the history rows can
            ' be checked against them.
            Assert.True(cls.FncInsert(hin, True, msg) = 0, msg)

            ' CheckCd_Lower returns -100 for a code that differs from an existing one only in
            ' case. It passes the existing code itself and an unused code with 0, so it can also
            ' run on the record being edited.
            Assert.Equal(-100, cls.CheckCd_Lower("MCHA", msg))
            Assert.Equal(0, cls.CheckCd_Lower("MCHa", msg))
            Assert.Equal(0, cls.CheckCd_Lower("MCHb", msg))

            Dim read As CLS_M52_Hin.gtypHin = Nothing
            Assert.Equal(0, cls.GetOneHin("MCHa", read, msg))
            Assert.Equal({"二", "三"}, {read.BIKOU2, read.BIKOU3})
            read.BIKOU3 = "三の改"
            Assert.True(cls.FncUpdate(read, True, msg) = 0, msg)
            Dim log As DataTable = Rows("SELECT BIKOU3, JUR_HISSU_FL FROM MR52_HIN_LOG WHERE HIN_CD = 'MCHa' AND KAISYA_CD = @KAISYA_CD ORDER BY LOG_FL")
            ' Ordered by LOG_FL: the insert row, the before image and the after image of the
            ' update, so only the last row holds the changed remark.
            Assert.Equal({"三", "三", "三の改"}, log.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("BIKOU3"))).ToArray())
            ' The after image keeps JUR_HISSU_FL stored as 1 for Need, so an update of one remark
            ' does not reset other fields.
            Assert.Equal(1, CInt(log.Rows(2)("JUR_HISSU_FL")))
        End Sub

        <Fact>
        Public Sub Product_WithWarehousesListsEveryStockRowOfEachProduct()
            Dim cls As New CLS_M52_Hin(FK01.gcnnMain)
            Dim msg As String = ""
            For Each cd As String In {"MCHw", "MCHx"}
                Dim hin As CLS_M52_Hin.gtypHin = Nothing
                hin.Initialize()
                hin.CD = cd : hin.NM1 = "品" : hin.RM = "品" : hin.ZAIKO_YOUHI = FKDef.genmZaikoYouhi.NotNeed
                Assert.True(cls.FncInsert(hin, True, msg) = 0, msg)
            Next
            Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_RM, SIYO_KBN) VALUES (@KAISYA_CD, 'MCW1', N'第一', 1), (@KAISYA_CD, 'MCW2', N'第二', 1)")
            ' MCHw is stocked in both warehouses and MCHx only in MCW2. That gives one product
            ' with several stock rows and one with a single row.
            Exec("INSERT INTO M53_SOUKO_HIN (KAISYA_CD, SOUKO_CD, HIN_CD) VALUES (@KAISYA_CD, 'MCW1', 'MCHw'), (@KAISYA_CD, 'MCW2', 'MCHw'), (@KAISYA_CD, 'MCW2', 'MCHx')")

            ' Cd1 and Cd2 bound the product code range, so only the two products inserted here are
            ' read.
            cls.m_Joken.Cd1 = "MCHw" : cls.m_Joken.Cd2 = "MCHx"
            Dim lst As New List(Of CLS_M52_Hin.gtypHin)
            Assert.True(cls.GetHinWithSouko(lst, msg) = 0, msg)
            ' Each product appears once even though MCHw has two stock rows. Its warehouses come
            ' back as parallel code and short-name lists in warehouse code order.
            Assert.Equal({"MCHw", "MCHx"}, lst.Select(Function(h) h.CD).ToArray())
            Assert.Equal({"MCW1", "MCW2"}, lst(0).TrkSoukoCd.ToArray())
            Assert.Equal({"第一", "第二"}, lst(0).TrkSoukoRm.ToArray())
            Assert.Equal({"MCW2"}, lst(1).TrkSoukoCd.ToArray())
        End Sub

    End Class

End Namespace

Imports System.Windows.Forms
Imports Xunit
Imports MiteRio.Tests.Lookups.LookupCaller

Namespace Lookups

    ''' <summary>
    ''' 商品振替伝票検索 (FK03Prd with FRM_FK03_PRD): two transfer slips of the test finished product
    ''' TLKH1 (component TLKH2 in lots TL-LOT-1 and TL-LOT-2) and a deleted one in the history tables.
    ''' </summary>
    Public Class PrdLookupTests
        Inherits LookupTestBase(Of FK03Prd.gtypFK03Prd)

        ''' <summary>
        ''' The base first clears the D61/D62 test rows and their history, and puts the masters in.
        ''' The three slips then get distinct amounts, 1000, 2000 and 9000, so a picked slip's KIN
        ''' shows which row it came from.
        ''' </summary>
        Public Sub New()
            MyBase.New("D61_PRD_HD DATA_NO", "D62_PRD_BD DATA_NO")
            PutSlip(C_NO1, 0, 1000)
            PutSlip(C_NO2, 0, 2000)
            PutSlip(C_NO_DEL, FKDef.genmLogKbn.Delete, 9000)
        End Sub

        Protected Overrides Sub EndSansyo()
            FK03Prd.EndSansyo()
        End Sub

        ''' <summary>
        ''' The header uses DEN_NO equal to the data number, product TLKH1 in warehouse TLKW1, and
        ''' PRD_STATE 2. The one line holds component TLKH2 with quantity 2 and a lot built as
        ''' "TL-LOT-" &amp; (PI_No - C_NO1 + 1). So 980001 gets TL-LOT-1, 980002 gets TL-LOT-2, and
        ''' the deleted 980009 gets TL-LOT-9.
        ''' </summary>
        Private Shared Sub PutSlip(ByVal PI_No As Integer, ByVal PI_LogFl As Integer, ByVal PI_Kin As Decimal)
            LookupRows.PutRow("D61_PRD_HD", PI_LogFl, "DATA_NO, DEN_NO, DEN_YMD, KANSEIHIN_CD, TAN_CD, SOUKO_CD, SUR, KIN, LINE_CNT, PRD_STATE",
                              PI_No, PI_No, LookupRows.Today, "TLKH1", "9999", "TLKW1", 1, PI_Kin, 1, 2)
            LookupRows.PutRow("D62_PRD_BD", PI_LogFl, "DATA_NO, MEI_SEQ, LINE_NO, HIN_CD, SUR, LOT_NO", PI_No, 1, 1, "TLKH2", 2, "TL-LOT-" & (PI_No - C_NO1 + 1))
        End Sub

        ''' <summary>
        ''' Every test here passes finished product TLKH1 and True after PI_Log. The first test
        ''' expects the product box to come up read-only under these arguments.
        ''' </summary>
        Private Overloads Function Show(ByVal PI_Multi As Boolean, ByVal PI_Denpyo As Boolean, ByVal PI_Log As FK03Prd.genmFK03PrdInitialCond_LogData,
                                        ByVal PI_Script As Action(Of Form)) As Integer
            Return Show(Function(owner As Form, ByRef lst As List(Of FK03Prd.gtypFK03Prd)) FK03Prd.ShowSansyo(owner, lst, PI_Multi, PI_Denpyo, PI_Log,
                            "TLKH1", True), PI_Script)
        End Function

        <Fact>
        Public Sub PicksATransferSlipOfTheLockedFinishedProduct()
            Dim locked As Boolean = False
            Dim listed As String() = Nothing
            Dim ret As Integer = Show(False, False, FK03Prd.genmFK03PrdInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    locked = Ctl(Of Ctl_GcCdBox)(dlg, "txtKanseihinCd").ReadOnly
                    ' F1 searches with no condition typed. Because OutOfUse leaves the deleted
                    ' slip out, the list is C_NO2 then C_NO1.
                    Press(dlg, Keys.F1)
                    listed = Column(dlg, 1)
                    ' Row 1 is the second listed slip, C_NO1. It is confirmed below by its amount
                    ' 1000 and by the product name taken from the M52_HIN master.
                    PickRow(dlg, 1)
                    Press(dlg, Keys.F5)
                End Sub)

            Assert.True(locked)
            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, listed)
            Assert.Equal(0, ret)
            Assert.Equal(C_NO1, m_Picked.Single().DATA_NO)
            Assert.Equal("試験商品1", m_Picked(0).KANSEIHIN_NM1)
            Assert.Equal(1000D, m_Picked(0).KIN)
        End Sub

        <Fact>
        Public Sub DetailConditionsShowHideNarrowByTheLotOfALineAndAreReset()
            Dim shown, hidden As Boolean
            Dim byLot As String() = Nothing, afterReset As String() = Nothing
            Dim ret As Integer = Show(False, False, FK03Prd.genmFK03PrdInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    ' F8 toggles the detail panel, so this press shows it and the later one hides
                    ' it again.
                    Press(dlg, Keys.F8)
                    shown = Ctl(Of Panel)(dlg, "pnlJoken2").Visible
                    ' Only C_NO2 has a line in lot TL-LOT-2, so the search narrows to that one
                    ' slip.
                    Ctl(Of Ctl_GcColorText)(dlg, "txtLotNo").Text = "TL-LOT-2"
                    Press(dlg, Keys.F1)
                    byLot = Column(dlg, 1)
                    ' The reset clears the lot condition, so the next F1 lists both slips again.
                    Ctl(Of Button)(dlg, "btnJokenInit").PerformClick()
                    Press(dlg, Keys.F1)
                    afterReset = Column(dlg, 1)
                    Press(dlg, Keys.F8)
                    hidden = Not Ctl(Of Panel)(dlg, "pnlJoken2").Visible
                    ' Escape makes ShowSansyo return 100 and leaves the pick list empty.
                    Press(dlg, Keys.Escape)
                End Sub)

            Assert.True(shown)
            Assert.Equal(New String() {CStr(C_NO2)}, byLot)
            Assert.Equal(New String() {CStr(C_NO2), CStr(C_NO1)}, afterReset)
            Assert.True(hidden)
            Assert.Equal(100, ret)
            Assert.Empty(m_Picked)
        End Sub

        <Fact>
        Public Sub SeveralSlipsArePickedAfterAltAAndNoneAfterAltC()
            Dim openAfterNone As Boolean = False
            Dim ret As Integer = Show(True, False, FK03Prd.genmFK03PrdInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    Press(dlg, Keys.F1)
                    ' Alt+C unchecks every row, so the F5 that follows picks nothing and the
                    ' dialog stays open. After Alt+A checks all rows, F5 returns both slips in
                    ' list order.
                    Press(dlg, Keys.C Or Keys.Alt)
                    Press(dlg, Keys.F5)
                    openAfterNone = dlg.Visible
                    Press(dlg, Keys.A Or Keys.Alt)
                    Press(dlg, Keys.F5)
                End Sub)

            Assert.True(openAfterNone)
            Assert.Equal(0, ret)
            Assert.Equal(New Integer() {C_NO2, C_NO1}, m_Picked.Select(Function(d) d.DATA_NO).ToArray())
        End Sub

        <Fact>
        Public Sub DeletedSlipsAreListedWhenAskedAndReadByDataOrSlipNumber()
            Dim marks As String() = Nothing
            ' With Include, the deleted slip is listed first with the ■ mark and comes back first
            ' among the picks. Its amount of 9000 confirms it is the history row.
            Show(True, False, FK03Prd.genmFK03PrdInitialCond_LogData.Include,
                Sub(dlg)
                    Press(dlg, Keys.F1)
                    marks = Column(dlg, 0)
                    Press(dlg, Keys.F5)
                End Sub)
            Assert.Equal(New String() {"■", "□", "□"}, marks)
            Assert.Equal(FKDef.genmLogKbn.Delete, m_Picked(0).LOG_FL)
            Assert.Equal(9000D, m_Picked(0).KIN)

            Dim one As New FK03Prd.gtypFK03Prd
            Dim msg As String = ""
            ' The deleted slip exists only in the history table, yet reading it by data number
            ' still finds it, with LOG_FL Delete.
            Assert.Equal(0, FK03Prd.GetOneDenpyoWithLog(C_NO_DEL, one, msg))
            Assert.Equal(FKDef.genmLogKbn.Delete, one.LOG_FL)
            Dim lst As New List(Of FK03Prd.gtypFK03Prd)
            ' Reading by slip number C_NO2 returns exactly one slip, the one worth 2000.
            Assert.Equal(0, FK03Prd.GetDenpyoLstWithLog(C_NO2, lst, msg))
            Assert.Equal(2000D, lst.Single().KIN)
        End Sub

        <Fact>
        Public Sub ColumnWidthsAndPlacementAreKeptForTheCallingScreen()
            Show(False, False, FK03Prd.genmFK03PrdInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    ' Column 1 of the grid is the one stored under the ColWidth_DEN_NO key.
                    Sheet(dlg).Columns(1).Width = 123
                    dlg.Left = 40
                    Press(dlg, Keys.Escape)
                End Sub)
            ' EndSansyo drops the kept form, so the second open builds a new form. That form must
            ' read the width and position back from the ini file set up by LookupCaller.
            FK03Prd.EndSansyo()

            Dim width As Single = 0
            Dim left As Integer = 0
            Show(False, False, FK03Prd.genmFK03PrdInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    width = Sheet(dlg).Columns(1).Width
                    left = dlg.Left
                    Press(dlg, Keys.Escape)
                End Sub)
            Dim saved As String = ""
            ' The section name pairs the lookup form with the calling form FRM_TEST_CALLER, so
            ' each calling screen keeps its own layout.
            Com05.Com05_IniGet(m_Caller.IniPath, "FRM_FK03_PRD <= FRM_TEST_CALLER", "ColWidth_DEN_NO", saved)
            Assert.Equal("123", saved)
            Assert.Equal(123.0F, width)
            Assert.Equal(40, left)
        End Sub

        <Fact>
        Public Sub SlipViewerThatIsNotThereIsToldAndItsProgramEntryReleased()
            Dim stillOpen As Boolean = False
            ' The True passed as PI_Denpyo makes F10 on a listed slip try to open the slip viewer.
            ' The resulting message box is answered OK by LookupCaller and recorded in Messages.
            Show(False, True, FK03Prd.genmFK03PrdInitialCond_LogData.OutOfUse,
                Sub(dlg)
                    Press(dlg, Keys.F1)
                    Press(dlg, Keys.F10)
                    stillOpen = dlg.Visible AndAlso dlg.Enabled
                    Press(dlg, Keys.Escape)
                End Sub)
            Assert.True(stillOpen)
            Assert.Single(m_Caller.Messages)
            ' No C14_ACTIVE_PG row for D61S may remain for this terminal once the viewer could not
            ' be opened.
            Assert.Equal(0, DataClasses.Count("C14_ACTIVE_PG", "PG_ID = 'D61S' AND TANID = @p0", FK01.gstrTanmatu))
        End Sub

    End Class

End Namespace

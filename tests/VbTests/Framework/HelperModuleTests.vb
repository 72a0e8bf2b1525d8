Imports FarPoint.Win.Spread
Imports Xunit
Imports MiteRio.Tests.DataClasses

Namespace Framework

    ''' <summary>
    ''' The helper modules of the framework that the jobs' amounts, dates, SQL and grid moves rest on:
    ''' rounding kinds, date conversions, text cut by bytes, SQL quoting, master searches, saved
    ''' conditions and the grid navigation of SpdComm2.
    ''' </summary>
    Public Class HelperModuleTests

        <Theory>
        <InlineData(FKDef.genmKngHsuFl.Down, "2.341", 2, "2.34")>
        <InlineData(FKDef.genmKngHsuFl.Down, "-2.349", 2, "-2.34")>
        <InlineData(FKDef.genmKngHsuFl.Up, "2.341", 2, "2.35")>
        <InlineData(FKDef.genmKngHsuFl.Up, "-2.341", 2, "-2.35")>
        <InlineData(FKDef.genmKngHsuFl.Up, "987.000", 0, "987")>
        <InlineData(FKDef.genmKngHsuFl.UpDown, "987.65", 0, "988")>
        <InlineData(FKDef.genmKngHsuFl.UpDown, "-2.345", 2, "-2.35")>
        <InlineData(FKDef.genmKngHsuFl.UpDown, "2.344", 2, "2.34")>
        Public Sub RoundingKindOfTheMasterRoundsOnTheAbsoluteValue(ByVal kbn As FKDef.genmKngHsuFl, ByVal value As String, ByVal keta As Integer, ByVal expected As String)
            ' Callers cast the master's KNG_HSU_FL to Com07_RoundKbn, as 016 and 028 do.
            Dim result As Decimal = COM07_RoundDecimal(Decimal.Parse(value, Globalization.CultureInfo.InvariantCulture), keta, CType(kbn, Com07_RoundKbn), False)
            Assert.Equal(Decimal.Parse(expected, Globalization.CultureInfo.InvariantCulture), result)
        End Sub

        <Fact>
        Public Sub MonthEndClosingDatesConvertBothWays()
            Assert.Equal("20240229", Com06_99toDD("20240299"))
            Assert.Equal("20230228", Com06_99toDD("20230299"))
            Assert.Equal("20240299", Com06_DDto99("20240229"))
            ' A day that is not the month's last stays as it is, so a read and a write keep it.
            Assert.Equal("20240228", Com06_DDto99("20240228"))
            Assert.Equal("20240220", Com06_99toDD("20240220"))
            Assert.Equal("2024/02/29", Com06_DayFmt(Com06_99toDD("20240299")))
            Assert.Equal("24.02.09", ToYMDFormat("20240209", FORMAT_DATE_TYPE.DOT_YMD_2Y))
            Assert.Equal("", ToYMDFormat("", FORMAT_DATE_TYPE.SLASH_YMD))
            Assert.Equal(New Date(2024, 2, 9), Com06_ToDate("2024/02/09", DATESTR_TYPE.SLASH_YMD))
            Assert.Equal(0, Com06_CheckYmd("20240229"))
            Assert.NotEqual(0, Com06_CheckYmd("20230229"))
        End Sub

        <Fact>
        Public Sub ImportedTextIsCutByShiftJisBytesAndCheckedForZengin()
            ' Half-width kana take one byte, kanji two; a kanji is never cut in half.
            Assert.Equal("ｱｲｳ漢", Com06_StrCut("ｱｲｳ漢字", 6, "L", False))
            Assert.Equal("ｳ漢字", Com06_StrCut("ｱｲｳ漢字", 5, "R", False))
            Assert.True(Com06_IsZenginString("ﾔﾏﾀﾞ ﾀﾛｳ(ｶ)-1"))
            Assert.False(Com06_IsZenginString("ｷｬﾉﾝ"))
            Assert.False(Com06_IsZenginString("yamada"))
        End Sub

        <Fact>
        Public Sub QuotedTextFindsItsRowAndMasterSearchesFillTheirResult()
            DataClassDb.StartSession()
            DataClassDb.Exec("DELETE FROM M50_SOUKO WHERE SOUKO_CD IN ('VS1', 'VS2') AND KAISYA_CD = @KAISYA_CD")
            DataClassDb.Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_NM, SOUKO_RM, JIGYOU_CD) VALUES (@KAISYA_CD, 'VS2', 'W2', 'R2', 'VJ'), (@KAISYA_CD, 'VS1', 'W1', 'R1', 'VJ')")
            DataClassDb.PutHin("VT'HIN1", False)
            DataClassDb.Exec("UPDATE M52_HIN SET HIN_NM = @p1, SOUKO_CD = 'VS2', SIYO_KBN = 0, TANKA_FL = 2, GENKA_HOU = 21 WHERE HIN_CD = @p0 AND KAISYA_CD = @KAISYA_CD", "VT'HIN1", "O'Brien 品")

            Dim dt As DataTable = DataClassDb.Rows("SELECT HIN_CD FROM M52_HIN WHERE HIN_NM = '" & Com06_ForSql("O'Brien 品", False) & "' AND KAISYA_CD = @KAISYA_CD")
            Assert.Equal("VT'HIN1", dt.Rows(0)("HIN_CD").ToString().Trim())

            Assert.Equal(0, FK02.FK02_Search_Hin("VT'HIN1", False, FK02.FK02Siyokbn.SiyoAll, "", "", "", 0, 0, 0, "", 0, 0, 0, 0))
            Assert.Equal("O'Brien 品", FK02.gusrFK02_Hin.HIN_NM)
            Assert.Equal("R2", FK02.gusrFK02_Hin.M50_SOUKO_RM)
            Assert.Equal(FKDef.genmGenkaHou.Lot, FK02.gusrFK02_Hin.GENKA_HOU)
            Assert.Equal(150D, FK02.gusrFK02_Hin.HURI_TNK_NUKI)

            ' A product not in use is not found when only products in use are asked for, and the
            ' result is emptied so no earlier product is left in it.
            Assert.Equal(15, FK02.FK02_Search_Hin("VT'HIN1", False, FK02.FK02Siyokbn.SiyoOn, ""))
            Assert.Equal("", FK02.gusrFK02_Hin.HIN_NM)
            Assert.Equal(15, FK02.FK02_Search_Hin("VT-NONE", False, FK02.FK02Siyokbn.SiyoAll, ""))

            ' Without a code, the warehouse search takes the business unit's first warehouse.
            Assert.Equal(0, FK02.FK02_Search_Souko("", False, FK02.FK02Siyokbn.SiyoAll, "VJ", -1))
            Assert.Equal("VS1", FK02.gusrFK02_Souko.SOUKO_CD)
        End Sub

        <Fact>
        Public Sub SavedConditionsAreFoundByNameAndReadByTheirOwnPrefixOnly()
            DataClassDb.StartSession()
            Dim pgId As String = FK01.gstrPgID
            FK01.gstrPgID = "VT12"
            Try
                DataClassDb.Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'VT12' AND KAISYA_CD = @KAISYA_CD")
                For Each kv As String() In {New String() {"Joken1_JokenNm", "A"}, New String() {"Joken1_Key1", "x"},
                                            New String() {"Joken11_JokenNm", "B"}, New String() {"Joken11_Key1", "y"}}
                    DataClassDb.Exec("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, UNYO_VAL) VALUES (@KAISYA_CD, 'VT12', '', @p0, @p1)", kv(0), kv(1))
                Next
                Dim no As Integer = 0
                Dim msg As String = ""
                Assert.Equal(0, GetJokenNo("B", no, msg))
                Assert.Equal(11, no)
                Assert.Equal(15, GetJokenNo("Z", no, msg))
                Assert.Equal(0, GetNewJokenNo(no, msg))
                Assert.Equal(12, no)

                Dim ds As New DataSet
                Assert.Equal(0, ReadUserJoken("Joken1_", ds, msg))
                Assert.Equal({"Joken1_JokenNm", "Joken1_Key1"}, ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r("UNYO_KEY").ToString()).ToArray())
                Assert.Equal(15, ReadUserJoken("Joken2_", New DataSet, msg))
            Finally
                FK01.gstrPgID = pgId
            End Try
        End Sub

        ''' <summary>
        ''' Two lines a record: a skipped check over both lines at column 0, then code (1,0), name (1,1),
        ''' quantity (2,1) before price (2,0) in the input order, and a hidden field at column 3.
        ''' </summary>
        Private Shared Function TwoRecordGrid(ByRef info As SpdComm2.gtypSpdInfo) As SheetView
            Dim sheet As New SheetView()
            sheet.RowCount = 0
            sheet.ColumnCount = 4
            info.DanSuu = 2
            info.ColCnt_Dsp = 3
            info.ColCnt_All = 4
            info.FldCnt_All = 6
            info.BlankCellValue = ""
            ReDim info.Fld(5)
            Dim layout As Integer()() = {New Integer() {0, 0, 2}, New Integer() {1, 0, 1}, New Integer() {1, 1, 1},
                                         New Integer() {2, 1, 1}, New Integer() {2, 0, 1}, New Integer() {3, 0, 1}}
            For i As Integer = 0 To 5
                info.Fld(i).Initialize()
                info.Fld(i).Retu = layout(i)(0)
                info.Fld(i).Dan = layout(i)(1)
                info.Fld(i).RowSpan = layout(i)(2)
                info.Fld(i).CanEditAsNewRow = (i <> 2)
            Next
            info.Fld(0).IsSkip = True
            info.Fld(5).IsDisp = False
            SpdComm2.AddNewRow(info, sheet, 0, SpdComm2.cellBorderType.None, "*")
            SpdComm2.AddNewRow(info, sheet, 2, SpdComm2.cellBorderType.None, "*")
            Return sheet
        End Function

        Private Shared Function NextCell(ByRef info As SpdComm2.gtypSpdInfo, ByVal sheet As SheetView, ByVal r As Integer, ByVal c As Integer,
                                         ByVal dir As SpdComm2.SearchDirection) As String
            Dim nr, nc As Integer
            SpdComm2.SearchNextCell(info, sheet, r, c, dir, nr, nc)
            Return nr & "," & nc
        End Function

        <Fact>
        Public Sub EnterFollowsTheFieldOrderThroughEditableCellsIntoTheNextRecord()
            Dim info As New SpdComm2.gtypSpdInfo
            Dim sheet As SheetView = TwoRecordGrid(info)
            Assert.Equal(4, sheet.RowCount)
            Dim nextEnter As SpdComm2.SearchDirection = SpdComm2.SearchDirection.NextEditableNoSkip
            Assert.Equal("1,2", NextCell(info, sheet, 0, 1, nextEnter))
            Assert.Equal("0,2", NextCell(info, sheet, 1, 2, nextEnter))
            Assert.Equal("2,1", NextCell(info, sheet, 0, 2, nextEnter))
            ' A cell made uneditable is passed over; at the end nothing is left and the cell stays.
            SpdComm.SetCellState_Editable(sheet, 3, 2, False)
            Assert.Equal("2,2", NextCell(info, sheet, 2, 1, nextEnter))
            Assert.Equal("2,2", NextCell(info, sheet, 2, 2, nextEnter))
            SpdComm.SetCellState(sheet, 0, 0, 3, 3, SpdComm.genmCellState.UnEditable_Skip)
            Assert.Equal("0,0", NextCell(info, sheet, 0, 0, nextEnter))
        End Sub

        <Fact>
        Public Sub ArrowsMoveToTheNeighbouringFieldAcrossSpansAndRecords()
            Dim info As New SpdComm2.gtypSpdInfo
            Dim sheet As SheetView = TwoRecordGrid(info)
            Assert.Equal("0,2", NextCell(info, sheet, 1, 2, SpdComm2.SearchDirection.Up))
            Assert.Equal("2,1", NextCell(info, sheet, 1, 1, SpdComm2.SearchDirection.Down))
            ' Left of the name is the check box that spans both lines; its cell is the top one.
            Assert.Equal("0,0", NextCell(info, sheet, 1, 1, SpdComm2.SearchDirection.Left))
            ' Right of the last shown column there is only the hidden field: no move.
            Assert.Equal("0,2", NextCell(info, sheet, 0, 2, SpdComm2.SearchDirection.Right))
            Dim fld, dan As Integer
            SpdComm2.GetSpdFldIdx(info, 3, 0, fld, dan)
            Assert.Equal(0, fld)
            SpdComm2.GetSpdFldIdx(info, -1, -1, fld, dan)
            Assert.Equal(-1, fld)
        End Sub

        <Fact>
        Public Sub NumberStyleWithoutZeroShowsAZeroAsAnEmptyCell()
            ' 010 and 030 show their quantities with such a style (INTEGER_HIDE_ZERO).
            Dim spd As New FpSpread()
            Dim sheet As New SheetView()
            spd.Sheets.Add(sheet)
            Dim msg As String = ""
            Assert.Equal(0, SpdComm.AddNamedStyle_Currency(spd, "HIDE_ZERO", 0, -999999999.0, 999999999.0, False, msg, False))
            sheet.RowCount = 1
            sheet.ColumnCount = 1
            sheet.Cells(0, 0).StyleName = "HIDE_ZERO"
            sheet.Cells(0, 0).Value = 0
            Assert.Equal("", sheet.Cells(0, 0).Text)
            sheet.Cells(0, 0).Value = -1234
            Assert.Equal("-1,234", sheet.Cells(0, 0).Text)
        End Sub

    End Class

End Namespace

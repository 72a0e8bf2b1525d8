' Builds and runs the report queries for the condition set held in the module-level m_Joken, and
' saves, restores or presets that condition set. GetData returns line-level rows, GetGokeiData
' returns grouped totals and GetExportData returns user-chosen columns. All three assemble their
' SQL the same way: a join list (MakeJoinTblSQL or an equivalent), the WHERE fragments from
' MakeJokenSQL, each ending in " AND ", and a closing company test on gstrKaiCd. When a clearing
' filter or the "未消込額" cell is in play, MakeWkTbl_Kesi first rebuilds the per-terminal work table
' WLU01_URI_MIKESI, which the main query then left-joins as KESI. SetOtherValue inserts subtotal
' rows using GoukeiStruct accumulators, while SaveUserJoken, SetUserJoken and SetDefaultJoken fill
' m_Joken and build its display cells through MakeCellDef and Joken.AddHyoji.
Imports MiteRio.FK01
Imports MiteRio.FKDef
Imports MiteRio.FK12
Imports MiteRio.Com01Def
Imports System.Text

''' <summary>
''' The module shares its state through m_Joken. A caller must fill or load m_Joken (with
''' SetUserJoken, SetDefaultJoken or its own code) before calling any of the Get functions. Each Get
''' call can itself rewrite parts of m_Joken: NeedKesiSyukei, the trimmed display lists and the
''' ColNm_Key arrays.
''' </summary>
Module MDL_LU01_001

    ''' <summary>
    ''' Selects the shape of the grouped query. gokei sums amounts only. gokei_zei also sums a
    ''' separate TARGET_ZEI column and carries it into subtotal rows. meisai is the default that
    ''' Initialize sets. SaveUserJoken stores the value as its numeric text.
    ''' </summary>
    Public Enum enmSyukei
        meisai
        gokei
        gokei_zei
    End Enum

    ''' <summary>
    ''' Holds one complete condition set: filter values (mostly strings, where "" means no filter),
    ''' sort keys, display cell lists and output options. It is a Structure, so assigning it makes a
    ''' copy. Hyoji_1 and Hyoji_2 are List references, though, so a copy made without calling
    ''' Initialize shares those two lists with the original.
    ''' </summary>
    Public Structure Joken
        Public DenYmdFr As String
        Public DenYmdTo As String

        ''' <summary>
        ''' These arrays use indexes 1 to 3, like Key; index 0 is left unused. For each sort level
        ''' GetData stores the result column that holds the key code, the column that holds its
        ''' display name, and whether the key is a date.
        ''' </summary>
        Public ColNm_Key As String()
        Public ColNm_KeyRm As String()
        Public ColNm_KeyIsDate As Boolean()

        ''' <summary>
        ''' GetData and GetGokeiData recompute this flag on entry. When it is True, the work table
        ''' is rebuilt and MakeJoinTblSQL adds the KESI join, so the flag must be final before
        ''' MakeJoinTblSQL runs.
        ''' </summary>
        Public NeedKesiSyukei As Boolean

        Public JokenNm As String
        ''' <summary>
        ''' Sort or grouping labels for levels 1 to 3; index 0 is unused and "" turns a level off.
        ''' Each label must match a Case label in GetData and MakeGokeiSQL. Those are the same texts
        ''' SetSortCombo offers.
        ''' </summary>
        Public Key As String()
        ''' <summary>
        ''' Stored per index 0 to 3 as "1" or "0". Initialize sets the first two to True and the
        ''' last two to False.
        ''' </summary>
        Public GokeiOn As Boolean()
        Public SyukeiGokei As enmSyukei
        ''' <summary>
        ''' A value of 1 means a single display row (Hyoji_1 only). GetData's column trimming treats
        ''' any other value as the two-row layout. Initialize sets 2.
        ''' </summary>
        Public LineCount As Integer
        Public MeisaiMemo As Boolean
        ''' <summary>
        ''' With both True, the default, no clearing filter applies. KesiAll alone keeps lines whose
        ''' remainder is 0. KesiZan alone keeps lines whose remainder is not 0. With both False no
        ''' filter is added either, but the work-table build is still triggered.
        ''' </summary>
        Public KesiAll As Boolean
        Public KesiZan As Boolean
        ''' <summary>
        ''' Together these choose the expression used for KIN and TARGET_KIN, and which tax-slip
        ''' lines MakeJokenSQL drops. The effect of each combination is traced in GetData and
        ''' MakeGokeiSQL.
        ''' </summary>
        Public ZeiKomi As Boolean
        Public ZeiSyutuHou As genmZeiSansyutu
        ''' <summary>
        ''' Display cells for the first and second output rows. AddHyoji stamps each cell's pt as
        ''' (index, row), so list order is column order. Two-row layouts keep the two lists
        ''' index-aligned.
        ''' </summary>
        Public Hyoji_1 As List(Of CellDef)
        Public Hyoji_2 As List(Of CellDef)
        ''' <summary>
        ''' An empty bound in any Fr/To pair is skipped, so either end of a range can be left open.
        ''' Fields ending in _Like become case-insensitive substring tests. The numeric ranges
        ''' (IriSur, CaseSur, Jur, Sur, Tanka, Kin, LotRenban) and Mark go through CDec when the SQL
        ''' is built, so non-numeric text raises an exception at that point.
        ''' </summary>
        Public DenNoFr As String
        Public DenNoTo As String
        ''' <summary>
        ''' A KEIJO_FL filter applies only when exactly one of these flags is True. KeijoOn alone
        ''' gives KEIJO_FL = 1 and KeijoOff alone gives 0. Both True or both False leave the column
        ''' unfiltered.
        ''' </summary>
        Public KeijoOn As Boolean
        Public KeijoOff As Boolean
        Public JigyouCd As String
        Public BukaCd As String
        Public TanCd As String
        Public TokskCd As String
        Public NounyuCd As String
        Public SimeYmd As String

        Public Gotantou_Like As String
        Public TokskTno_Like As String
        Public TikuCd As String
        Public Kenmei_Like As String
        Public Tekiyou_Like As String
        Public Memo_Like As String
        Public InpmanCd As String
        Public ChgYmdFr As String
        Public ChgYmdTo As String
        Public DenkuCd As String
        Public SoukoCd As String
        Public JyuNoFr As String
        Public JyuNoTo As String
        Public HinCdFr As String
        Public HinCdTo As String
        Public Hinmei_Like As String
        Public HinNm2_Like As String
        Public SellByYmdFr As String
        Public SellByYmdTo As String
        Public IriSurFr As String
        Public IriSurTo As String
        Public CaseSurFr As String
        Public CaseSurTo As String
        Public KazeiCd As String
        Public JurFr As String
        Public JurTo As String
        Public SurFr As String
        Public SurTo As String
        Public TankaFr As String
        Public TankaTo As String
        Public KinFr As String
        Public KinTo As String
        Public LotNoFr As String
        Public LotNoTo As String
        Public LotRenbanFr As String
        Public LotRenbanTo As String
        Public Bikou_Like As String
        Public Mark As String
        Public TokskKbn1 As String
        Public TokskKbn2 As String
        Public TokskKbn3 As String
        Public TokskKbn4 As String
        Public TokskKbn5 As String
        Public TokskBnrCd1 As String
        Public TokskBnrCd2 As String
        Public TokskBnrCd3 As String
        Public TokskBnrCd4 As String
        Public TokskBnrCd5 As String
        Public TokskSime As String
        Public NyukinGrpKbn As String
        Public TokJigyouCd As String
        Public TokBukaCd As String
        Public TokTanCd As String
        ''' <summary>
        ''' Same one-of-two rule as KeijoOn and KeijoOff, applied to HN.LOT_FL. LotFl_Normal alone
        ''' gives LOT_FL = 0 and LotFl_Lot alone gives 1.
        ''' </summary>
        Public LotFl_Normal As Boolean
        Public LotFl_Lot As Boolean
        Public HinKbn1 As String
        Public HinKbn2 As String
        Public HinKbn3 As String
        Public HinKbn4 As String
        Public HinKbn5 As String
        Public HinBnrCd1 As String
        Public HinBnrCd2 As String
        Public HinBnrCd3 As String
        Public HinBnrCd4 As String
        Public HinBnrCd5 As String
        Public HinBnrCd6 As String
        Public KaiPage As Boolean
        Public DesignSheetNm As String


        ''' <summary>
        ''' Resets every field to the no-filter state. The arrays become new four-element instances
        ''' with index 0 unused. The display lists become new empty lists, so a copy taken earlier
        ''' keeps its old lists. The flag pairs both start True, so no one-sided filter applies.
        ''' </summary>
        Public Sub Initialize()
            DenYmdFr = ""
            DenYmdTo = ""
            ColNm_Key = {"", "", "", ""}
            ColNm_KeyRm = {"", "", "", ""}
            ColNm_KeyIsDate = New Boolean(3) {}

            NeedKesiSyukei = False

            JokenNm = ""
            Key = {"", "", "", ""}
            GokeiOn = {True, True, False, False}
            SyukeiGokei = enmSyukei.meisai
            LineCount = 2
            MeisaiMemo = False
            KesiAll = True
            KesiZan = True
            ZeiKomi = True
            ZeiSyutuHou = genmZeiSansyutu.Denpyo

            Hyoji_1 = New List(Of CellDef)
            Hyoji_2 = New List(Of CellDef)
            DenNoFr = ""
            DenNoTo = ""
            KeijoOn = True
            KeijoOff = True
            JigyouCd = ""
            BukaCd = ""
            TanCd = ""
            TokskCd = ""
            NounyuCd = ""
            SimeYmd = ""
            Gotantou_Like = ""
            TokskTno_Like = ""
            TikuCd = ""
            Kenmei_Like = ""
            Tekiyou_Like = ""
            Memo_Like = ""
            InpmanCd = ""
            ChgYmdFr = ""
            ChgYmdTo = ""
            DenkuCd = ""
            SoukoCd = ""
            JyuNoFr = ""
            JyuNoTo = ""
            HinCdFr = ""
            HinCdTo = ""
            Hinmei_Like = ""
            HinNm2_Like = ""
            SellByYmdFr = ""
            SellByYmdTo = ""
            IriSurFr = ""
            IriSurTo = ""
            CaseSurFr = ""
            CaseSurTo = ""
            KazeiCd = ""
            JurFr = ""
            JurTo = ""
            SurFr = ""
            SurTo = ""
            TankaFr = ""
            TankaTo = ""
            KinFr = ""
            KinTo = ""
            LotNoFr = ""
            LotNoTo = ""
            LotRenbanFr = ""
            LotRenbanTo = ""
            Bikou_Like = ""
            Mark = ""
            TokskKbn1 = ""
            TokskKbn2 = ""
            TokskKbn3 = ""
            TokskKbn4 = ""
            TokskKbn5 = ""
            TokskBnrCd1 = ""
            TokskBnrCd2 = ""
            TokskBnrCd3 = ""
            TokskBnrCd4 = ""
            TokskBnrCd5 = ""
            TokskSime = ""
            NyukinGrpKbn = ""
            TokJigyouCd = ""
            TokBukaCd = ""
            TokTanCd = ""
            LotFl_Normal = True
            LotFl_Lot = True
            HinKbn1 = ""
            HinKbn2 = ""
            HinKbn3 = ""
            HinKbn4 = ""
            HinKbn5 = ""
            HinBnrCd1 = ""
            HinBnrCd2 = ""
            HinBnrCd3 = ""
            HinBnrCd4 = ""
            HinBnrCd5 = ""
            HinBnrCd6 = ""
            KaiPage = False
            DesignSheetNm = ""
        End Sub

        ''' <summary>
        ''' Appends a cell to display row 2 when PI_hyojiNo is 2; any other number appends it to row
        ''' 1. The cell's slot is stamped before the cell is added. CellDef is a Structure passed
        ''' ByVal, so the changes to pt and cellWidth are made on the local copy that is stored, not
        ''' on the caller's value.
        ''' </summary>
        Public Sub AddHyoji(PI_hyojiNo As Integer, PI_cellDef As CellDef)

            If PI_hyojiNo = 2 Then
                ' X is the cell's column index within its row. For example, the third cell added
                ' to row 2 gets pt (2, 1).
                PI_cellDef.pt.X = Hyoji_2.Count
                PI_cellDef.pt.Y = 1
                Hyoji_2.Add(PI_cellDef)
            Else
                PI_cellDef.pt.X = Hyoji_1.Count
                PI_cellDef.pt.Y = 0

                ' The first row-1 cell (index 0) never takes a stored width. From the second cell
                ' on, a width may be looked up, using the column index as the entry key.
                If Hyoji_1.Count > 0 Then

                    Dim Mode_Width As String = ""
                    ' The lookup name is built from m_Joken.JokenNm, the module-level value,
                    ' rather than from this instance's own field. The name must therefore already
                    ' be in m_Joken before cells are added, which SetUserJoken and SetDefaultJoken
                    ' ensure.
                    Com05_IniGet(gstrMyPgIniFullPath, "売上明細表_" & m_Joken.JokenNm & "_幅", Hyoji_1.Count, Mode_Width)
                    If Mode_Width <> "" Then
                        Dim con As Integer
                        ' con is set to 0 before the conversion, and a value CInt cannot convert
                        ' is swallowed, leaving con at 0. Together with the > 0 test below, this
                        ' keeps the default width for text such as "abc", "0" or "-5", while "120"
                        ' sets cellWidth to 120.
                        Try
                            con = 0
                            con = CInt(Mode_Width)
                        Catch ex As Exception

                        End Try
                        If con > 0 Then
                            PI_cellDef.cellWidth = con
                        End If
                    End If
                End If

                Hyoji_1.Add(PI_cellDef)
            End If
        End Sub


    End Structure

    Public Enum enmJokenTorihiki
        All
        Kake
        Cash
        Mae
    End Enum

    ''' <summary>
    ''' The alignment or numeric kind of a display cell. MakeCellDef assigns RightTxt to number-like
    ''' text columns and Jur, Sur, Tnk or Kin to quantity, price and amount columns. LeftTxt is the
    ''' default that Initialize sets.
    ''' </summary>
    Public Enum enmCellType
        LeftTxt
        RightTxt
        CenterTxt
        Jur
        Sur
        Tnk
        Kin
    End Enum

    ''' <summary>
    ''' MakeCellDef sets day on the cells it binds to date columns.
    ''' </summary>
    Public Enum enmOutFormat
        none
        day
    End Enum
    ''' <summary>
    ''' One display column. pt is its (column, row) slot, set by AddHyoji. ID is the item label that
    ''' SaveUserJoken stores. JpnNm is the heading and fieldNm is the result column the cell shows.
    ''' </summary>
    Public Structure CellDef
        Public pt As Point
        Public ID As String
        Public JpnNm As String
        Public fieldNm As String
        Public cellType As enmCellType
        Public cellWidth As Integer
        Public format As enmOutFormat

        ''' <summary>
        ''' Gives a left-aligned, width-50 cell whose heading is a single space. An initialised
        ''' heading is therefore never "", so GetData's trailing trim does not remove such a cell.
        ''' </summary>
        Public Sub Initialize()
            pt = New Point(0, 0)
            ID = ""
            JpnNm = " "
            fieldNm = ""
            cellType = enmCellType.LeftTxt
            cellWidth = 50
            format = enmOutFormat.none
        End Sub

    End Structure


    ''' <summary>
    ''' Returns 0 with the line-level rows in PO_ds, or -255 with PO_ErrMsg set. It first decides
    ''' whether the clearing work table is needed and trims empty display columns from the right
    ''' end. It then rebuilds the work table if needed and builds one SELECT from a fixed column
    ''' list, MakeJoinTblSQL and MakeJokenSQL(False). Finally it adds an ORDER BY from Key(1..3) and
    ''' records the matching column names for each level.
    ''' </summary>
    Public Function GetData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim SQLSTR As New StringBuilder
        Dim RetVal As Integer = -255

        Try
            PO_ErrMsg = ""

            ' Reset first so that a True value left by an earlier run does not keep the KESI join
            ' when nothing needs it.
            m_Joken.NeedKesiSyukei = False
            ' A one-sided clearing filter puts KESI.MIKESI_KIN into the WHERE clause, so both the
            ' work table and the join are required.
            If m_Joken.KesiAll = False OrElse m_Joken.KesiZan = False Then
                m_Joken.NeedKesiSyukei = True
            Else

                Dim i As Integer
                ' Even without a clearing filter, the work table is needed when a cell shows
                ' "未消込額". That ID maps to MIKESI_KIN, which is selected below only when
                ' NeedKesiSyukei is set.
                For i = 0 To m_Joken.Hyoji_1.Count - 1
                    If m_Joken.Hyoji_1(i).ID = "未消込額" Then
                        m_Joken.NeedKesiSyukei = True
                        Exit For
                    End If
                Next

                If m_Joken.NeedKesiSyukei = False Then
                    For i = 0 To m_Joken.Hyoji_2.Count - 1
                        If m_Joken.Hyoji_2(i).ID = "未消込額" Then
                            m_Joken.NeedKesiSyukei = True
                            Exit For
                        End If
                    Next

                End If
            End If


            If m_Joken.Hyoji_1.Count > 0 Then

                Dim i As Integer = m_Joken.Hyoji_1.Count - 1
                Do
                    ' In one-row mode, each removal from row 1 also clears Hyoji_2 entirely.
                    If m_Joken.LineCount = 1 Then
                        If m_Joken.Hyoji_1(i).JpnNm = "" Then
                            m_Joken.Hyoji_1.RemoveAt(i)
                            m_Joken.Hyoji_2.Clear()

                        Else
                            Exit Do
                        End If
                    ElseIf m_Joken.Hyoji_1(i).JpnNm = "" And
                        m_Joken.Hyoji_2(i).JpnNm = "" Then
                        m_Joken.Hyoji_1.RemoveAt(i)
                        m_Joken.Hyoji_2.RemoveAt(i)

                    Else
                        Exit Do
                    End If
                    i = i - 1
                    If i < 0 Then
                        Exit Do
                    End If
                Loop
            End If

            ' Must run before the main query, which left-joins this terminal's rows of
            ' WLU01_URI_MIKESI. If it fails, GetData returns -255 with the work-table message.
            If m_Joken.NeedKesiSyukei Then
                If MakeWkTbl_Kesi(PO_ErrMsg) < 0 Then
                    GoTo Exit_Function
                End If
            End If


            ' The column list ends with KAZEI_RM, which has no trailing comma. Any column added
            ' later must therefore be placed before it.
            SQLSTR.AppendLine("SELECT ")

            SQLSTR.AppendLine(" H.DATA_NO, H.DEN_NO, H.DEN_YMD, H.SIME_YMD, H.HAIT_YMD, ")
            SQLSTR.AppendLine(" H.TOKSK_CD, H.TAN_CD, H.SEQSK_CD, ")
            SQLSTR.AppendLine(" H.NOUNYU_CD, H.POST_NO, H.NOUNYU_NM1, H.NOUNYU_NM2, H.ADR1, H.ADR2, H.ADR3, H.ADR4, H.TELNO, H.FAXNO, ")
            SQLSTR.AppendLine(" H.TUKA_CD, H.RATE, H.SHIP_VIA, H.VESSEL_NAME, ")
            SQLSTR.AppendLine(" H.GOTANTOU, H.TOKSK_TNO, H.TEKI_NM1, H.TEKI_NM2, H.KENMEI, H.MEMO, ")
            SQLSTR.AppendLine(" H.BUSYO_NM, ")
            ' A KEIJO_FL of 1 shows '計上' and any other value shows '未計上'. GENKAKE_FL 2 and 3 have
            ' their own texts, and every other value falls through to '掛売上'.
            SQLSTR.AppendLine(" (CASE H.KEIJO_FL WHEN 1 THEN '計上' ELSE '未計上' END) AS  KEIJO_NM, ")
            SQLSTR.AppendLine(" (CASE H.GENKAKE_FL WHEN 2 THEN '現金' WHEN 3 THEN '前受' ELSE '掛売上' END) AS  GENKAKE_NM, ")

            SQLSTR.AppendLine(" B.LINE_NO, B.JYU_NO, B.HIN_CD, B.HIN_NM1, B.KIKAKU, ")
            SQLSTR.AppendLine(" B.LOT_NO, ")
            ' A LOT_RENBAN of 0 becomes '' so that a missing sequence number shows blank; other
            ' values are converted to text.
            SQLSTR.AppendLine(" (CASE B.LOT_RENBAN WHEN 0 THEN '' ELSE CONVERT(VARCHAR(12), B.LOT_RENBAN) END) AS LOT_RENBAN, ")
            SQLSTR.AppendLine(" B.JUR, ")
            SQLSTR.AppendLine(" B.TANKA_FL,B.SELL_BY_YMD, B.IRI_SUR, B.CASE_SUR,B.CASE_TANI_NM, ")
            SQLSTR.AppendLine(" CASE B.TANKA_FL ")
            SQLSTR.AppendLine("   WHEN 2 THEN '重量' ")
            SQLSTR.AppendLine("   WHEN 1 THEN 'ケース' ")
            SQLSTR.AppendLine("   ELSE '数量' END AS TANKA_FL_NM,")
            SQLSTR.AppendLine(" B.SOUKO_CD, B.SUR, B.TANI_NM, B.HIN_SYU_CD, ")
            SQLSTR.AppendLine(" B.TANKA, B.GENTANKA, B.BIKOU, ")
            SQLSTR.AppendLine(" B.BIKOU2, ")
            SQLSTR.AppendLine(" (CASE B.CHECK_MK WHEN 1 THEN '○' ELSE '' END) AS CHECK_MK, ")
            ' Style 111 of CONVERT gives yyyy/mm/dd text, so CHG_YMD arrives already formatted.
            SQLSTR.AppendLine(" CONVERT(VARCHAR,B.CHG_YMD,111) AS CHG_YMD, ")

            ' KIN depends on ZeiKomi and ZeiSyutuHou. Take ZEIOFF 1000 and ZEI 100: Gyou gives
            ' 1100. Any other method uses B.KIN when the header's TAX_PROC_FL is 2 and ZEIOFF +
            ' IKKATUZEI otherwise. With ZeiKomi off, KIN is 1000 and GENKA comes from GEN_ZEIOFF
            ' instead of GENKA.
            If m_Joken.ZeiKomi Then
                If m_Joken.ZeiSyutuHou = genmZeiSansyutu.Gyou Then
                    SQLSTR.AppendLine(" (B.ZEIOFF + B.ZEI) AS KIN, ")
                Else
                    SQLSTR.AppendLine("CASE H.TAX_PROC_FL WHEN 2 THEN B.KIN ELSE (B.ZEIOFF+B.IKKATUZEI) END AS KIN,")
                End If
                SQLSTR.AppendLine(" GENKA AS GENKA, ")
            Else
                SQLSTR.AppendLine(" (B.ZEIOFF) AS KIN, ")
                SQLSTR.AppendLine(" GEN_ZEIOFF AS GENKA, ")
            End If

            ' ARARI is always based on ZEIOFF and GEN_ZEIOFF, whichever expression was chosen for
            ' KIN above.
            SQLSTR.AppendLine(" (B.ZEIOFF - B.GEN_ZEIOFF) AS ARARI, ")
            SQLSTR.AppendLine(" B.KAZEI_CD, ")
            SQLSTR.AppendLine(" B.ZEIRIT, ")
            SQLSTR.AppendLine(" B.GAI_TANKA, B.GAI_KIN, ")
            ' This column is valid only while the KESI join exists, which MakeJoinTblSQL adds
            ' under the same flag. IsNull turns lines missing from the work table into 0.
            If m_Joken.NeedKesiSyukei Then
                SQLSTR.AppendLine(" IsNull(KESI.MIKESI_KIN, 0) AS MIKESI_KIN,")
            End If
            SQLSTR.AppendLine(" (CASE WHEN H.IMPORT_FL = 1 THEN '伝票ｲﾝﾎﾟｰﾄ' ELSE '' END) AS IMPORT_STR, ")
            SQLSTR.AppendLine(" TK.TOKSK_RM, H.TOKSK_NM1, H.TOKSK_NM2, ")
            SQLSTR.AppendLine(" TK.GAIKOKU_FL, ")
            SQLSTR.AppendLine(" ISNULL(TK.NYUKIN_GRP_KBN, ' ') AS NYUKIN_GRP_KBN,")

            SQLSTR.AppendLine(" ISNULL(TN.TAN_RM, ' ') AS TAN_RM,")
            SQLSTR.AppendLine(" ISNULL(SEQ.TOKSK_RM, ' ') AS SEQSK_RM,")
            SQLSTR.AppendLine(" ISNULL(SEQ.TOKSK_NM1, ' ') AS SEQSK_NM1,")
            SQLSTR.AppendLine(" ISNULL(SEQ.TOKSK_NM2, ' ') AS SEQSK_NM2,")
            SQLSTR.AppendLine(" ISNULL(NN.NOUNYU_RM, ' ') AS NOUNYU_RM,")

            SQLSTR.AppendLine(" ISNULL(TI.TIKU_NM, ' ') AS TIKU_NM,")
            SQLSTR.AppendLine(" ISNULL(SO.SOUKO_RM, ' ') AS SOUKO_RM,")
            SQLSTR.AppendLine(" DN.DENKU_RM, DN.ZEIDEN_FL, ")
            SQLSTR.AppendLine(" ISNULL(HN.HIN_KM, ' ') AS HIN_KM,")
            SQLSTR.AppendLine(" ISNULL(HN.HIN_RM, ' ') AS HIN_RM,")
            SQLSTR.AppendLine(" ISNULL(HNS.HIN_SYU_RM, ' ') AS HIN_SYU_RM, ")
            SQLSTR.AppendLine(" ISNULL(HN.JUR_TANI_NM, ' ') AS JUR_TANI_NM, ")

            ' These columns read the HNB1..HNB6 and TKB1..TKB5 aliases that MakeJoinTblSQL creates
            ' with the same loop bounds. Changing either count here means changing it there too.
            For i As Integer = 1 To 6
                SQLSTR.AppendLine(" ISNULL(HN.HIN_BNR_CD" & i & ", ' ') AS HIN_BNR_CD" & i & ", ")
                SQLSTR.AppendLine(" ISNULL(HNB" & i & ".HIN_BNR_NM, ' ') AS HIN_BNR_NM" & i & ", ")
            Next

            For i As Integer = 1 To 5
                SQLSTR.AppendLine(" ISNULL(TK.TOKSK_BNR_CD" & i & ", ' ') AS TOKSK_BNR_CD" & i & ", ")
                SQLSTR.AppendLine(" ISNULL(TKB" & i & ".TOKSK_BNR_NM, ' ') AS TOKSK_BNR_NM" & i & ", ")
            Next

            SQLSTR.AppendLine(" ISNULL(KZ.KAZEI_RM, ' ') AS KAZEI_RM ")

            SQLSTR.AppendLine("FROM ")
            ' MakeJokenSQL returns conditions that each end in "AND ", so the company test
            ' appended next closes the WHERE clause. MakeJoinTblSQL is called here, after
            ' NeedKesiSyukei has its final value.
            SQLSTR.Append(MakeJoinTblSQL)
            SQLSTR.Append("WHERE " & MakeJokenSQL(False))

            SQLSTR.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' Builds the sort from Key(1..3). A comma is written only before levels 2 and 3, which
            ' assumes Key(1) is set; SetSortCombo's first list has no blank entry. For example,
            ' Key(1) "得意先", Key(2) "伝票No" and Key(3) "" give ORDER BY H.TOKSK_CD ASC , H.DEN_NO
            ' ASC , H.DATA_NO ASC, B.LINE_NO ASC.
            SQLSTR.Append("ORDER BY ")

            For i As Integer = 1 To 3

                ' An unused level has its column names cleared, so names stored by an earlier run
                ' are not read for it.
                If m_Joken.Key(i) = "" Then
                    m_Joken.ColNm_Key(i) = ""
                    m_Joken.ColNm_KeyRm(i) = ""
                Else
                    If i <> 1 Then
                        SQLSTR.Append(", ")
                    End If

                    ' Each case appends the SQL sort column and records the result column for the
                    ' key code and for its display name. Date, number and lot keys reuse the code
                    ' column as the name. The two date keys also set ColNm_KeyIsDate.
                    Select Case m_Joken.Key(i)

                        Case "得意先"
                            SQLSTR.Append("H.TOKSK_CD ASC ")

                            m_Joken.ColNm_Key(i) = "TOKSK_CD"
                            m_Joken.ColNm_KeyRm(i) = "TOKSK_RM"

                        Case "倉庫"
                            SQLSTR.Append("B.SOUKO_CD ASC ")

                            m_Joken.ColNm_Key(i) = "SOUKO_CD"
                            m_Joken.ColNm_KeyRm(i) = "SOUKO_RM"

                        Case "商品"
                            SQLSTR.Append("B.HIN_CD ASC ")

                            m_Joken.ColNm_Key(i) = "HIN_CD"
                            m_Joken.ColNm_KeyRm(i) = "HIN_RM"

                        Case "売上日"
                            SQLSTR.Append("H.DEN_YMD ASC ")

                            m_Joken.ColNm_Key(i) = "DEN_YMD"
                            m_Joken.ColNm_KeyRm(i) = "DEN_YMD"
                            m_Joken.ColNm_KeyIsDate(i) = True

                        Case "請求締日"
                            SQLSTR.Append("H.SIME_YMD ASC ")

                            m_Joken.ColNm_Key(i) = "SIME_YMD"
                            m_Joken.ColNm_KeyRm(i) = "SIME_YMD"
                            m_Joken.ColNm_KeyIsDate(i) = True

                        Case "納入先"
                            SQLSTR.Append("H.NOUNYU_CD ASC ")

                            m_Joken.ColNm_Key(i) = "NOUNYU_CD"
                            m_Joken.ColNm_KeyRm(i) = "NOUNYU_RM"

                        Case "伝票No"
                            SQLSTR.Append("H.DEN_NO ASC ")

                            m_Joken.ColNm_Key(i) = "DEN_NO"
                            m_Joken.ColNm_KeyRm(i) = "DEN_NO"

                        Case "担当者"
                            SQLSTR.Append("H.TAN_CD ASC ")

                            m_Joken.ColNm_Key(i) = "TAN_CD"
                            m_Joken.ColNm_KeyRm(i) = "TAN_RM"

                        Case "入金ｸﾞﾙｰﾌﾟ"
                            SQLSTR.Append("TK.NYUKIN_GRP_KBN ASC ")

                            m_Joken.ColNm_Key(i) = "NYUKIN_GRP_KBN"
                            m_Joken.ColNm_KeyRm(i) = "NYUKIN_GRP_KBN"

                        Case "LotNo"
                            SQLSTR.Append("B.LOT_NO ASC ")

                            m_Joken.ColNm_Key(i) = "LOT_NO"
                            m_Joken.ColNm_KeyRm(i) = "LOT_NO"

                        Case "Lot連番"
                            SQLSTR.Append("B.LOT_RENBAN ASC ")

                            m_Joken.ColNm_Key(i) = "LOT_RENBAN"
                            m_Joken.ColNm_KeyRm(i) = "LOT_RENBAN"

                        Case "商品カナ名"
                            SQLSTR.Append("HN.HIN_KM ASC ")

                            m_Joken.ColNm_Key(i) = "HIN_KM"
                            m_Joken.ColNm_KeyRm(i) = "HIN_KM"

                        ' These cases compare against runtime label variables rather than
                        ' literals. If a variable held the same text as an earlier case label,
                        ' Select Case would take the earlier case.
                        Case gstrHIN_BNR1
                            SQLSTR.Append("HN.HIN_BNR_CD1 ASC ")

                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD1"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM1"

                        Case gstrHIN_BNR2
                            SQLSTR.Append("HN.HIN_BNR_CD2 ASC ")

                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD2"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM2"

                        Case gstrHIN_BNR3
                            SQLSTR.Append("HN.HIN_BNR_CD3 ASC ")

                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD3"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM3"

                        Case gstrHIN_BNR4
                            SQLSTR.Append("HN.HIN_BNR_CD4 ASC ")

                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD4"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM4"

                        Case gstrHIN_BNR5
                            SQLSTR.Append("HN.HIN_BNR_CD5 ASC ")

                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD5"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM5"

                        Case gstrHIN_BNR6
                            SQLSTR.Append("HN.HIN_BNR_CD6 ASC ")

                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD6"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM6"

                        Case "得意先分類１"
                            SQLSTR.Append("TK.TOKSK_BNR_CD1 ASC ")

                            m_Joken.ColNm_Key(i) = "TOKSK_BNR_CD1"
                            m_Joken.ColNm_KeyRm(i) = "TOKSK_BNR_NM1"

                        Case "得意先分類２"
                            SQLSTR.Append("TK.TOKSK_BNR_CD2 ASC ")

                            m_Joken.ColNm_Key(i) = "TOKSK_BNR_CD2"
                            m_Joken.ColNm_KeyRm(i) = "TOKSK_BNR_NM2"

                        Case "得意先分類３"
                            SQLSTR.Append("TK.TOKSK_BNR_CD3 ASC ")

                            m_Joken.ColNm_Key(i) = "TOKSK_BNR_CD3"
                            m_Joken.ColNm_KeyRm(i) = "TOKSK_BNR_NM3"

                        Case "得意先分類４"
                            SQLSTR.Append("TK.TOKSK_BNR_CD4 ASC ")

                            m_Joken.ColNm_Key(i) = "TOKSK_BNR_CD4"
                            m_Joken.ColNm_KeyRm(i) = "TOKSK_BNR_NM4"

                        Case "得意先分類５"
                            SQLSTR.Append("TK.TOKSK_BNR_CD5 ASC ")

                            m_Joken.ColNm_Key(i) = "TOKSK_BNR_CD5"
                            m_Joken.ColNm_KeyRm(i) = "TOKSK_BNR_NM5"

                        Case "税区分"
                            SQLSTR.Append("B.KAZEI_CD ASC ")

                            m_Joken.ColNm_Key(i) = "KAZEI_CD"
                            m_Joken.ColNm_KeyRm(i) = "KAZEI_RM"

                        Case "税率"
                            SQLSTR.Append("B.ZEIRIT ASC ")

                            m_Joken.ColNm_Key(i) = "ZEIRIT"
                            m_Joken.ColNm_KeyRm(i) = "ZEIRIT"

                    End Select
                End If
            Next

            ' DATA_NO and then LINE_NO break ties, so each header's lines stay together in line
            ' order beneath the chosen keys.
            SQLSTR.AppendLine(", H.DATA_NO ASC, B.LINE_NO ASC ")

            ' A negative return from ExecuteAdapter is treated as failure and reported with a
            ' fixed message.
            If gcnnMain.ExecuteAdapter(SQLSTR.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "売上データの読み込みに失敗しました"
                GoTo Exit_Function
            End If

            RetVal = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is the current method, so the message ends with this
            ' module's type name and the method name, after the exception text.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name

        Finally

        End Try

Exit_Function:
        GetData = RetVal
    End Function

    ''' <summary>
    ''' Returns the WHERE body built from m_Joken, without the WHERE keyword. Each condition ends in
    ''' AND and a line break, and the caller appends one last condition to close it.
    ''' PI_Nasi_KesiJoken = True leaves out the KESI.MIKESI_KIN test, as MakeWkTbl_Kesi needs. The
    ''' text can refer to the aliases H, B, TK, DN, HN, TokTN and, conditionally, KESI, so each
    ''' caller's FROM list must define them.
    ''' </summary>
    Public Function MakeJokenSQL(ByVal PI_Nasi_KesiJoken As Boolean) As String

        Dim SQL_Joken As New StringBuilder
        With m_Joken

            ' Lines with DENKU_CD '590' are always excluded. Lines with '591' are excluded only
            ' while MeisaiMemo is off.
            SQL_Joken.AppendLine("B.DENKU_CD <> '590' AND ")

            If Not .MeisaiMemo Then
                SQL_Joken.AppendLine(" B.DENKU_CD <> '591' AND ")
            End If

            If (PI_Nasi_KesiJoken = False) Then
                '消込あり（又は片方あり）の場合のみ消込条件を見る
                If .KesiAll = False OrElse .KesiZan = False Then
                    ' Example: KesiAll True with KesiZan False gives KESI.MIKESI_KIN = 0, and the
                    ' reverse gives <> 0. KESI is left-joined, so a line with no work-table row
                    ' has a NULL MIKESI_KIN and fails either test.
                    If (.KesiAll = True) Then
                        SQL_Joken.AppendLine(" KESI.MIKESI_KIN = 0 AND ")
                    ElseIf (.KesiZan = True) Then
                        SQL_Joken.AppendLine(" KESI.MIKESI_KIN <> 0 AND ")
                    End If
                End If
            End If
            ' Date and slip-number bounds are compared as quoted text. An empty bound adds
            ' nothing, so giving only the From value leaves the upper end open.
            If .DenYmdFr <> "" Then
                SQL_Joken.AppendLine("H.DEN_YMD >= '" & Com06_ForSql(.DenYmdFr, False) & "' AND ")
            End If
            If .DenYmdTo <> "" Then
                SQL_Joken.AppendLine("H.DEN_YMD <= '" & Com06_ForSql(.DenYmdTo, False) & "' AND ")
            End If
            If .DenNoFr <> "" Then
                SQL_Joken.AppendLine("H.DEN_NO >= '" & Com06_ForSql(.DenNoFr, False) & "' AND ")
            End If
            If .DenNoTo <> "" Then
                SQL_Joken.AppendLine("H.DEN_NO <= '" & Com06_ForSql(.DenNoTo, False) & "' AND ")
            End If
            ' Both flags True, or both False, add no KEIJO_FL condition.
            If .KeijoOn = True AndAlso .KeijoOff = False Then
                SQL_Joken.AppendLine("H.KEIJO_FL = 1 AND ")
            ElseIf .KeijoOn = False AndAlso .KeijoOff = True Then
                SQL_Joken.AppendLine("H.KEIJO_FL = 0 AND ")
            End If
            If .JigyouCd <> "" Then
                SQL_Joken.AppendLine("H.JIGYOU_CD = '" & Com06_ForSql(.JigyouCd, False) & "' AND ")
            End If
            If .BukaCd <> "" Then
                SQL_Joken.AppendLine("H.BUKA_CD = '" & Com06_ForSql(.BukaCd, False) & "' AND ")
            End If
            If .TanCd <> "" Then
                SQL_Joken.AppendLine("H.TAN_CD = '" & Com06_ForSql(.TanCd, False) & "' AND ")
            End If
            If .TokskCd <> "" Then
                SQL_Joken.AppendLine("H.TOKSK_CD = '" & Com06_ForSql(.TokskCd, False) & "' AND ")
            End If
            If .NounyuCd <> "" Then
                SQL_Joken.AppendLine("H.NOUNYU_CD = '" & Com06_ForSql(.NounyuCd, False) & "' AND ")
            End If
            ' SimeYmd is an exact match after conversion by Com06_DDto99, unlike the ranged date
            ' fields.
            If .SimeYmd <> "" Then
                SQL_Joken.AppendLine("H.SIME_YMD = '" & Com06_ForSql(Com06_DDto99(.SimeYmd), False) & "' AND ")
            End If
            ' LIKE patterns wrap the value in % on both sides and lower-case both sides, so "abc"
            ' matches a value such as "xxABCyy".
            If .Gotantou_Like <> "" Then
                SQL_Joken.AppendLine("(LOWER(H.GOTANTOU) LIKE LOWER('%" & Com06_ForSql(.Gotantou_Like, False) & "%')) AND ")
            End If
            If .TokskTno_Like <> "" Then
                SQL_Joken.AppendLine("(LOWER(H.TOKSK_TNO) LIKE LOWER('%" & Com06_ForSql(.TokskTno_Like, False) & "%')) AND ")
            End If
            If .TikuCd <> "" Then
                SQL_Joken.AppendLine("H.TIKU_CD = '" & Com06_ForSql(.TikuCd, False) & "' AND ")
            End If
            If .Kenmei_Like <> "" Then
                SQL_Joken.AppendLine("LOWER(H.KENMEI) LIKE LOWER('%" & Com06_ForSql(.Kenmei_Like, False) & "%') AND ")
            End If
            If .Tekiyou_Like <> "" Then
                ' Matches when either TEKI_NM1 or TEKI_NM2 contains the text. The OR is
                ' parenthesised so it stays inside the surrounding ANDs.
                SQL_Joken.AppendLine("(LOWER(H.TEKI_NM1) LIKE LOWER('%" & Com06_ForSql(.Tekiyou_Like, False) & "%') OR LOWER(H.TEKI_NM2) LIKE LOWER('%" & Com06_ForSql(.Tekiyou_Like, False) & "%')) AND ")
            End If
            If .Memo_Like <> "" Then
                SQL_Joken.AppendLine("(LOWER(H.MEMO) LIKE LOWER('%" & Com06_ForSql(.Memo_Like, False) & "%')) AND ")
            End If
            If .InpmanCd <> "" Then
                SQL_Joken.AppendLine("H.INPMAN = '" & Com06_ForSql(.InpmanCd, False) & "' AND ")
            End If
            ' The change-date bounds are widened to whole days. The From date starts at 00:00:00
            ' and the To date ends at 23:59:59, so a range of one day keeps every change made on
            ' that day.
            If .ChgYmdFr <> "" Then
                SQL_Joken.AppendLine("H.CHG_YMD >= '" & Com06_ForSql(Com06_DayFmt(.ChgYmdFr), False) & " 00:00:00' AND ")
            End If
            If .ChgYmdTo <> "" Then
                SQL_Joken.AppendLine("H.CHG_YMD <= '" & Com06_ForSql(Com06_DayFmt(.ChgYmdTo), False) & " 23:59:59' AND ")
            End If
            If .DenkuCd <> "" Then
                SQL_Joken.AppendLine("B.DENKU_CD = '" & Com06_ForSql(.DenkuCd, False) & "' AND ")
            End If
            If .SoukoCd <> "" Then
                SQL_Joken.AppendLine("B.SOUKO_CD = '" & Com06_ForSql(.SoukoCd, False) & "' AND ")
            End If
            ' Trim here means a value made only of spaces counts as empty. The other text fields
            ' are tested without Trim.
            If Trim(.JyuNoFr) <> "" Then
                SQL_Joken.AppendLine("H.JYU_NO >= '" & Com06_ForSql(.JyuNoFr, False) & "' AND ")
            End If
            If Trim(.JyuNoTo) <> "" Then
                SQL_Joken.AppendLine("H.JYU_NO <= '" & Com06_ForSql(.JyuNoTo, False) & "' AND ")
            End If
            If .HinCdFr <> "" Then
                SQL_Joken.AppendLine("B.HIN_CD >= '" & Com06_ForSql(.HinCdFr, False) & "' AND ")
            End If
            If .HinCdTo <> "" Then
                SQL_Joken.AppendLine("B.HIN_CD <= '" & Com06_ForSql(.HinCdTo, False) & "' AND ")
            End If
            If .Hinmei_Like <> "" Then
                SQL_Joken.AppendLine("(LOWER(B.HIN_NM1) LIKE LOWER('%" & Com06_ForSql(.Hinmei_Like, False) & "%')) AND ")
            End If
            If .HinNm2_Like <> "" Then
                SQL_Joken.AppendLine("(LOWER(B.KIKAKU) LIKE LOWER('%" & Com06_ForSql(.HinNm2_Like, False) & "%')) AND ")
            End If
            If .KazeiCd <> "" Then
                SQL_Joken.AppendLine("B.KAZEI_CD = '" & Com06_ForSql(.KazeiCd, False) & "' AND ")
            End If
            If .SellByYmdFr <> "" Then
                SQL_Joken.AppendLine("B.SELL_BY_YMD >= '" & Com06_ForSql(.SellByYmdFr, False) & "' AND ")
            End If
            If .SellByYmdTo <> "" Then
                SQL_Joken.AppendLine("B.SELL_BY_YMD <= '" & Com06_ForSql(.SellByYmdTo, False) & "' AND ")
            End If
            ' Numeric bounds are written unquoted after CDec. Text that CDec cannot convert throws
            ' here, and because this function has no handler, the exception reaches the caller's
            ' Catch.
            If .IriSurFr <> "" Then
                SQL_Joken.AppendLine("B.IRI_SUR >= " & CDec(.IriSurFr) & " AND ")
            End If
            If .IriSurTo <> "" Then
                SQL_Joken.AppendLine("B.IRI_SUR <= " & CDec(.IriSurTo) & " AND ")
            End If
            If .CaseSurFr <> "" Then
                SQL_Joken.AppendLine("B.CASE_SUR >= " & CDec(.CaseSurFr) & " AND ")
            End If
            If .CaseSurTo <> "" Then
                SQL_Joken.AppendLine("B.CASE_SUR <= " & CDec(.CaseSurTo) & " AND ")
            End If
            If .JurFr <> "" Then
                SQL_Joken.AppendLine("B.JUR >= " & CDec(.JurFr) & " AND ")
            End If
            If .JurTo <> "" Then
                SQL_Joken.AppendLine("B.JUR <= " & CDec(.JurTo) & " AND ")
            End If
            If .SurFr <> "" Then
                SQL_Joken.AppendLine("B.SUR >= " & CDec(.SurFr) & " AND ")
            End If
            If .SurTo <> "" Then
                SQL_Joken.AppendLine("B.SUR <= " & CDec(.SurTo) & " AND ")
            End If
            If .TankaFr <> "" Then
                SQL_Joken.AppendLine("B.TANKA >= " & CDec(.TankaFr) & " AND ")
            End If
            If .TankaTo <> "" Then
                SQL_Joken.AppendLine("B.TANKA <= " & CDec(.TankaTo) & " AND ")
            End If
            If .KinFr <> "" Then
                SQL_Joken.AppendLine("B.KIN >= " & CDec(.KinFr) & " AND ")
            End If
            If .KinTo <> "" Then
                SQL_Joken.AppendLine("B.KIN <= " & CDec(.KinTo) & " AND ")
            End If
            If .LotNoFr <> "" Then
                SQL_Joken.AppendLine("B.LOT_NO >= '" & Com06_ForSql(.LotNoFr, False) & "' AND ")
            End If
            If .LotNoTo <> "" Then
                SQL_Joken.AppendLine("B.LOT_NO <= '" & Com06_ForSql(.LotNoTo, False) & "' AND ")
            End If
            If .LotRenbanFr <> "" Then
                SQL_Joken.AppendLine("B.LOT_RENBAN >= " & CDec(.LotRenbanFr) & " AND ")
            End If
            If .LotRenbanTo <> "" Then
                SQL_Joken.AppendLine("B.LOT_RENBAN <= " & CDec(.LotRenbanTo) & " AND ")
            End If
            ' The text is matched against either BIKOU or BIKOU2, with the OR parenthesised as for
            ' the Tekiyou filter.
            If .Bikou_Like <> "" Then
                SQL_Joken.AppendLine(" (LOWER(B.BIKOU) LIKE LOWER('%" & Com06_ForSql(.Bikou_Like, False) & "%') OR ")
                SQL_Joken.AppendLine("  LOWER(B.BIKOU2) LIKE LOWER('%" & Com06_ForSql(.Bikou_Like, False) & "%')) AND ")
            End If
            ' Mark goes through CDec and is compared to CHECK_MK as a number, so it must be
            ' numeric text.
            If .Mark <> "" Then
                SQL_Joken.AppendLine("B.CHECK_MK = " & CDec(.Mark) & " AND ")
            End If
            If .TokskKbn1 <> "" Then
                SQL_Joken.AppendLine("TK.TOKSK_KBN1 = '" & Com06_ForSql(.TokskKbn1, False) & "' AND ")
            End If
            If .TokskKbn2 <> "" Then
                SQL_Joken.AppendLine("TK.TOKSK_KBN2 = '" & Com06_ForSql(.TokskKbn2, False) & "' AND ")
            End If
            If .TokskKbn3 <> "" Then
                SQL_Joken.AppendLine("TK.TOKSK_KBN3 = '" & Com06_ForSql(.TokskKbn3, False) & "' AND ")
            End If
            If .TokskKbn4 <> "" Then
                SQL_Joken.AppendLine("TK.TOKSK_KBN4 = '" & Com06_ForSql(.TokskKbn4, False) & "' AND ")
            End If
            If .TokskKbn5 <> "" Then
                SQL_Joken.AppendLine("TK.TOKSK_KBN5 = '" & Com06_ForSql(.TokskKbn5, False) & "' AND ")
            End If
            If .TokskBnrCd1 <> "" Then
                SQL_Joken.AppendLine("TK.TOKSK_BNR_CD1 = '" & Com06_ForSql(.TokskBnrCd1, False) & "' AND ")
            End If
            If .TokskBnrCd2 <> "" Then
                SQL_Joken.AppendLine("TK.TOKSK_BNR_CD2 = '" & Com06_ForSql(.TokskBnrCd2, False) & "' AND ")
            End If
            If .TokskBnrCd3 <> "" Then
                SQL_Joken.AppendLine("TK.TOKSK_BNR_CD3 = '" & Com06_ForSql(.TokskBnrCd3, False) & "' AND ")
            End If
            If .TokskBnrCd4 <> "" Then
                SQL_Joken.AppendLine("TK.TOKSK_BNR_CD4 = '" & Com06_ForSql(.TokskBnrCd4, False) & "' AND ")
            End If
            If .TokskBnrCd5 <> "" Then
                SQL_Joken.AppendLine("TK.TOKSK_BNR_CD5 = '" & Com06_ForSql(.TokskBnrCd5, False) & "' AND ")
            End If
            ' A TokskSime of "0" or "00" is normalised to '0'. Any other text is used as entered;
            ' "20", for example, gives TK.SIME_YMD1 = '20'.
            If .TokskSime <> "" Then
                If .TokskSime = "0" Or .TokskSime = "00" Then
                    SQL_Joken.AppendLine("TK.SIME_YMD1 = '0' AND ")
                Else
                    SQL_Joken.AppendLine("TK.SIME_YMD1 = '" & Com06_ForSql(.TokskSime, False) & "' AND ")
                End If
            End If
            If .NyukinGrpKbn <> "" Then
                SQL_Joken.AppendLine("TK.NYUKIN_GRP_KBN = '" & Com06_ForSql(.NyukinGrpKbn, False) & "' AND ")
            End If
            If .TokJigyouCd <> "" Then
                SQL_Joken.AppendLine("TK.JIGYOU_CD = '" & Com06_ForSql(.TokJigyouCd, False) & "' AND ")
            End If
            ' TokBukaCd is tested on TokTN, the M29_TANTO row joined on TK.EIG_TNT_CD. Every FROM
            ' list that uses this WHERE must therefore join TokTN.
            If .TokBukaCd <> "" Then
                SQL_Joken.AppendLine("TokTN.BUKA_CD = '" & Com06_ForSql(.TokBukaCd, False) & "' AND ")
            End If
            If .TokTanCd <> "" Then
                SQL_Joken.AppendLine("TK.EIG_TNT_CD = '" & Com06_ForSql(.TokTanCd, False) & "' AND ")
            End If
            ' Same one-of-two rule as the KEIJO_FL pair. Normal alone gives HN.LOT_FL = 0, Lot
            ' alone gives 1, and otherwise no condition is added.
            If .LotFl_Normal = True AndAlso .LotFl_Lot = False Then
                SQL_Joken.AppendLine("HN.LOT_FL = 0 AND ")
            ElseIf .LotFl_Normal = False AndAlso .LotFl_Lot = True Then
                SQL_Joken.AppendLine("HN.LOT_FL = 1 AND ")
            End If
            If .HinKbn1 <> "" Then
                SQL_Joken.AppendLine("HN.HIN_KBN1 = '" & Com06_ForSql(.HinKbn1, False) & "' AND ")
            End If
            If .HinKbn2 <> "" Then
                SQL_Joken.AppendLine("HN.HIN_KBN2 = '" & Com06_ForSql(.HinKbn2, False) & "' AND ")
            End If
            If .HinKbn3 <> "" Then
                SQL_Joken.AppendLine("HN.HIN_KBN3 = '" & Com06_ForSql(.HinKbn3, False) & "' AND ")
            End If
            If .HinKbn4 <> "" Then
                SQL_Joken.AppendLine("HN.HIN_KBN4 = '" & Com06_ForSql(.HinKbn4, False) & "' AND ")
            End If
            If .HinKbn5 <> "" Then
                SQL_Joken.AppendLine("HN.HIN_KBN5 = '" & Com06_ForSql(.HinKbn5, False) & "' AND ")
            End If
            If .HinBnrCd1 <> "" Then
                SQL_Joken.AppendLine("HN.HIN_BNR_CD1 = '" & Com06_ForSql(.HinBnrCd1, False) & "' AND ")
            End If
            If .HinBnrCd2 <> "" Then
                SQL_Joken.AppendLine("HN.HIN_BNR_CD2 = '" & Com06_ForSql(.HinBnrCd2, False) & "' AND ")
            End If
            If .HinBnrCd3 <> "" Then
                SQL_Joken.AppendLine("HN.HIN_BNR_CD3 = '" & Com06_ForSql(.HinBnrCd3, False) & "' AND ")
            End If
            If .HinBnrCd4 <> "" Then
                SQL_Joken.AppendLine(" HN.HIN_BNR_CD4 = '" & Com06_ForSql(.HinBnrCd4, False) & "' AND ")
            End If
            If .HinBnrCd5 <> "" Then
                SQL_Joken.AppendLine(" HN.HIN_BNR_CD5 = '" & Com06_ForSql(.HinBnrCd5, False) & "' AND ")
            End If
            If .HinBnrCd6 <> "" Then
                SQL_Joken.AppendLine(" HN.HIN_BNR_CD6 = '" & Com06_ForSql(.HinBnrCd6, False) & "' AND ")
            End If

            ' With ZeiKomi off, lines whose DN.ZEIDEN_FL is 1 are dropped. With ZeiKomi on and
            ' Gyou, such lines are dropped only when both B.ZEIOFF and B.ZEI are 0. With ZeiKomi
            ' on and any other ZeiSyutuHou, they are kept.
            If .ZeiKomi = False Then
                SQL_Joken.AppendLine(" NOT DN.ZEIDEN_FL = 1 AND ")
            Else
                If .ZeiSyutuHou = genmZeiSansyutu.Gyou Then
                    SQL_Joken.AppendLine(" NOT (DN.ZEIDEN_FL = 1 AND B.ZEIOFF = 0 AND B.ZEI = 0 ) AND ")
                End If
            End If

        End With

        Return SQL_Joken.ToString

    End Function

    ''' <summary>
    ''' Returns the FROM body, without the FROM keyword, starting at D11_URI_HD AS H. Detail lines,
    ''' the TK row and the DN row are inner joins, so a line missing any of them is not returned.
    ''' The other tables are left joins, and the SELECT wraps their columns in ISNULL. Every join
    ''' except KZ also matches KAISYA_CD to gstrKaiCd.
    ''' </summary>
    Public Function MakeJoinTblSQL() As String
        MakeJoinTblSQL = ""

        Dim SQL_Join As New StringBuilder

        SQL_Join.AppendLine("D11_URI_HD AS H ")

        SQL_Join.AppendLine("INNER JOIN D12_URI_BD AS B ON ")
        SQL_Join.AppendLine(" B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")

        SQL_Join.AppendLine("INNER JOIN M32_TOKSK AS TK ON ")
        SQL_Join.AppendLine(" TK.TOKSK_CD = H.TOKSK_CD AND TK.KAISYA_CD = '" & gstrKaiCd & "' ")

        SQL_Join.AppendLine("INNER JOIN C06_DENKU AS DN ON ")
        SQL_Join.AppendLine(" DN.DENKU_CD = B.DENKU_CD AND DN.KAISYA_CD = '" & gstrKaiCd & "' ")

        ' Added only while NeedKesiSyukei is True. It matches the work-table rows that
        ' MakeWkTbl_Kesi wrote for this DATA_NO and MEI_SEQ, this terminal (TANID = gstrTanmatu)
        ' and this company.
        If m_Joken.NeedKesiSyukei Then
            SQL_Join.AppendLine("LEFT JOIN WLU01_URI_MIKESI AS KESI ON ")
            SQL_Join.AppendLine(" KESI.DATA_NO = B.DATA_NO AND KESI.MEI_SEQ = B.MEI_SEQ AND ")
            SQL_Join.AppendLine(" KESI.TANID = '" & gstrTanmatu & "' AND KESI.KAISYA_CD = '" & gstrKaiCd & "' ")
        End If

        SQL_Join.AppendLine("LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")

        SQL_Join.AppendLine("LEFT JOIN M32_TOKSK AS SEQ ON SEQ.TOKSK_CD = H.SEQSK_CD AND SEQ.KAISYA_CD = '" & gstrKaiCd & "' ")

        SQL_Join.AppendLine("LEFT JOIN M33_NOUNYUSAKI AS NN ON NN.NOUNYU_CD = H.NOUNYU_CD AND NN.KAISYA_CD = '" & gstrKaiCd & "' ")

        SQL_Join.AppendLine("LEFT JOIN M27_TIKU AS TI ON " &
                            " TI.TIKU_CD = H.TIKU_CD AND TI.KAISYA_CD = '" & gstrKaiCd & "' ")

        SQL_Join.AppendLine("LEFT JOIN M62_HIN_SYU AS HNS ON " &
                            " HNS.HIN_SYU_CD = B.HIN_SYU_CD AND HNS.KAISYA_CD = '" & gstrKaiCd & "' ")

        SQL_Join.AppendLine("LEFT JOIN M50_SOUKO AS SO ON " &
                            " SO.SOUKO_CD = B.SOUKO_CD AND SO.KAISYA_CD = '" & gstrKaiCd & "' ")

        SQL_Join.AppendLine("LEFT JOIN M52_HIN AS HN ON " &
                            " HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")

        ' Each alias HNBi looks up the name for HN.HIN_BNR_CDi with HIN_BNR_KBN equal to i as
        ' text. HNB3, for example, joins on HIN_BNR_KBN = '3' and HIN_BNR_CD = HN.HIN_BNR_CD3.
        For i As Integer = 1 To 6
            SQL_Join.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB" & i & " ON " &
                                " HNB" & i & ".HIN_BNR_KBN = '" & i & "' AND " &
                                " HNB" & i & ".HIN_BNR_CD = HN.HIN_BNR_CD" & i & " AND HNB" & i & ".KAISYA_CD = '" & gstrKaiCd & "' ")
        Next

        ' Same pattern for customer classifications: TKBi joins on TOKSK_BNR_KBN = 'i' and
        ' TK.TOKSK_BNR_CDi, for i from 1 to 5.
        For i As Integer = 1 To 5
            SQL_Join.AppendLine("LEFT JOIN M31_TOKSK_BNR AS TKB" & i & " ON " &
                                " TKB" & i & ".TOKSK_BNR_KBN = '" & i & "' AND " &
                                " TKB" & i & ".TOKSK_BNR_CD = TK.TOKSK_BNR_CD" & i & " AND TKB" & i & ".KAISYA_CD = '" & gstrKaiCd & "' ")
        Next

        ' KZ is joined on ZEIBUN = 1 and the line's KAZEI_CD, with no company condition.
        SQL_Join.AppendLine("LEFT JOIN M01_KAZEI_HD AS KZ ON " &
                            " KZ.ZEIBUN = 1 AND KZ.KAZEI = B.KAZEI_CD ")

        ' Eig Tnt_Cd
        SQL_Join.AppendLine("LEFT JOIN M29_TANTO AS TokTN ON " &
                            "TokTN.TAN_CD = TK.EIG_TNT_CD AND TokTN.KAISYA_CD = '" & gstrKaiCd & "' ")


        Return SQL_Join.ToString

    End Function

    ''' <summary>
    ''' Rebuilds this terminal's rows in WLU01_URI_MIKESI. It deletes the rows for gstrTanmatu and
    ''' gstrKaiCd, then inserts one row per detail line that passes the current conditions. Each row
    ''' holds that line's amount less all of its D16_URI_KESI records. Returns 0, or -255 with
    ''' PO_ErrMsg. Callers run it before any query that left-joins the work table as KESI.
    ''' </summary>
    Public Function MakeWkTbl_Kesi(ByRef PO_ErrMsg As String) As Integer

        Dim SQL As New StringBuilder
        Dim RetVal As Integer = -255

        Try
            PO_ErrMsg = ""

            SQL.AppendLine("DELETE FROM WLU01_URI_MIKESI WHERE")
            SQL.AppendLine(" TANID = '" & gstrTanmatu & "' AND ")
            SQL.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' ")

            ' The delete comes first so lines that no longer match the conditions do not linger
            ' from an earlier run. If the delete fails, nothing is inserted.
            If gcnnMain.RunSql(SQL.ToString, 0) < 0 Then
                PO_ErrMsg = "売上明細未消込ワークの削除に失敗しました"
                GoTo Exit_Function
            End If


            ' Setting Length to 0 empties the builder so it can be reused for the insert.
            SQL.Length = 0
            SQL.AppendLine("INSERT INTO WLU01_URI_MIKESI (")
            SQL.AppendLine(" TANID, KAISYA_CD, ")
            SQL.AppendLine(" DATA_NO, ")
            SQL.AppendLine(" MEI_SEQ, ")
            SQL.AppendLine(" MIKESI_KIN ")
            SQL.AppendLine(" ) ")
            SQL.AppendLine(" SELECT ")
            SQL.AppendLine(" '" & gstrTanmatu & "', ")
            SQL.AppendLine(" '" & gstrKaiCd & "', ")
            SQL.AppendLine(" B.DATA_NO, ")
            SQL.AppendLine(" B.MEI_SEQ, ")
            ' Example: with TAX_PROC_FL 2, B.KIN 10800 and clearing records of 5000 and 3000, the
            ' row gets 2800. A line with no clearing records gets its full amount, because IsNull
            ' turns the NULL SUM into 0. Other TAX_PROC_FL values start from ZEIOFF + IKKATUZEI,
            ' the same base GetData uses for KIN.
            SQL.AppendLine("CASE H.TAX_PROC_FL WHEN 2 THEN (B.KIN - IsNull(SUM(KESI.KESI_KIN), 0)) ELSE ((B.ZEIOFF+B.IKKATUZEI) - IsNull(SUM(KESI.KESI_KIN), 0)) END AS MIKESI_KIN ")
            SQL.AppendLine("FROM ")
            SQL.AppendLine("D12_URI_BD AS B ")

            ' A left join, so lines with nothing cleared are still inserted. The join repeats a
            ' line once per clearing record, and the GROUP BY folds those repeats back into one
            ' row.
            SQL.AppendLine("LEFT JOIN D16_URI_KESI AS KESI ON " &
                           " KESI.DATA_NO = B.DATA_NO AND KESI.MEI_SEQ = B.MEI_SEQ AND KESI.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' Together with B, these joins supply every alias that MakeJokenSQL(True) can refer
            ' to: H, TK, DN, HN and TokTN.
            SQL.AppendLine("INNER JOIN D11_URI_HD AS H ON " &
                           " H.DATA_NO = B.DATA_NO AND H.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQL.AppendLine("INNER JOIN M32_TOKSK AS TK ON " &
                           " TK.TOKSK_CD = H.TOKSK_CD AND TK.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQL.AppendLine("INNER JOIN C06_DENKU AS DN ON " &
                           " DN.DENKU_CD = B.DENKU_CD AND DN.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQL.AppendLine("LEFT JOIN M52_HIN AS HN ON " &
                           " HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")
            SQL.AppendLine(" LEFT JOIN M29_TANTO AS TokTN ON") ' Join先は必ず最後にすること！
            SQL.AppendLine(" TokTN.TAN_CD = TK.EIG_TNT_CD AND TokTN.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' True drops the MIKESI_KIN test. In this statement KESI is the D16 clearing-record
            ' table, and the work table is the one being built.
            SQL.AppendLine("WHERE " & MakeJokenSQL(True))
            SQL.AppendLine(" B.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' Grouping by the line key plus every ungrouped column used in the MIKESI_KIN
            ' expression yields exactly one row per DATA_NO and MEI_SEQ.
            SQL.AppendLine("GROUP BY H.TAX_PROC_FL, B.DATA_NO, B.MEI_SEQ, B.KIN, B.ZEIOFF, B.IKKATUZEI ")

            If gcnnMain.RunSql(SQL.ToString, 0) < 0 Then
                PO_ErrMsg = "売上明細未消込ワークの更新に失敗しました"
                GoTo Exit_Function
            End If


            RetVal = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name

        Finally

        End Try

Exit_Function:
        MakeWkTbl_Kesi = RetVal

    End Function

#Region " 集計表用SQL等 "

    ''' <summary>
    ''' Returns grouped totals in PO_ds, or -255 with PO_ErrMsg. It rebuilds the work table when a
    ''' clearing filter is set, runs MakeGokeiSQL, and lets SetOtherValue add margin columns plus
    ''' subtotal and total rows. Unlike GetData, it does not look for a "未消込額" cell, since the
    ''' grouped query never selects MIKESI_KIN. An empty result comes back without the added columns
    ''' or the total row.
    ''' </summary>
    Public Function GetGokeiData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim RetVal As Integer = -255

        Try
            PO_ErrMsg = ""

            ' NeedKesiSyukei must be final before MakeGokeiSQL runs, because MakeJoinTblSQL reads
            ' it to decide on the KESI join.
            m_Joken.NeedKesiSyukei = False
            If m_Joken.KesiAll = False OrElse m_Joken.KesiZan = False Then
                m_Joken.NeedKesiSyukei = True
            End If

            If (m_Joken.NeedKesiSyukei) Then
                If MakeWkTbl_Kesi(PO_ErrMsg) < 0 Then
                    GoTo Exit_Function
                End If
            End If


            If gcnnMain.ExecuteAdapter(MakeGokeiSQL, PO_ds, "") < 0 Then
                PO_ErrMsg = "売上データの読み込みに失敗しました"
                GoTo Exit_Function
            End If

            ' If SetOtherValue fails or is cancelled, this returns -255. SetOtherValue has already
            ' shown its message by then.
            If PO_ds.Tables(0).Rows.Count > 0 Then
                If SetOtherValue(PO_ds.Tables(0), PO_ErrMsg) < 0 Then
                    GoTo Exit_Function
                End If
            End If

            RetVal = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name

        Finally

        End Try

Exit_Function:
        GetGokeiData = RetVal

    End Function

    ''' <summary>
    ''' Builds a two-level query. The inner SELECT yields one row per detail line, with KEY1..KEY3
    ''' code and name columns chosen from Key(1..3) plus the amounts. The outer SELECT groups on
    ''' those six columns and sums the amounts. Every outer row has KEY_KEI_FL 0. The outer column
    ''' order fixes the positions that SetOtherValue's final Rows.Add calls fill.
    ''' </summary>
    Public Function MakeGokeiSQL() As String

        Dim sql As New StringBuilder


        sql.AppendLine("SELECT 0 AS KEY_KEI_FL, ")
        sql.AppendLine(" A.KEY1_CD, A.KEY1_NM, A.KEY2_CD, A.KEY2_NM, A.KEY3_CD, A.KEY3_NM, ")

        ' The gokei result has no TARGET_ZEI column. Any other SyukeiGokei value also sums
        ' TARGET_ZEI, which GoukeiStruct reads only in gokei_zei mode.
        If m_Joken.SyukeiGokei = enmSyukei.gokei Then
            sql.AppendLine(" SUM(A.SUR) AS SUR, SUM(A.TARGET_KIN) AS TARGET_KIN, ")
        Else
            sql.AppendLine(" SUM(A.SUR) AS SUR, SUM(A.TARGET_KIN) AS TARGET_KIN, SUM(A.TARGET_ZEI) AS TARGET_ZEI, ")
        End If

        sql.AppendLine(" SUM(A.ZEIOFF) AS ZEIOFF, SUM(A.GEN_ZEIOFF) AS GEN_ZEIOFF ")

        sql.AppendLine("FROM ")
        sql.AppendLine("(SELECT ")

        ' Each level always produces both KEYi_CD and KEYi_NM, filled with ' ' when the level is
        ' unset or has no name. The GROUP BY and ORDER BY below are therefore valid for any
        ' combination of keys.
        For i As Integer = 1 To 3

            Dim KeyCd As String
            Dim KeyNm As String

            Select Case m_Joken.Key(i)

                ' Each case gives one SQL expression for the code and one for the name. Names are
                ' wrapped in IsNull(..., ' ') so that a failed left join still groups under a
                ' blank rather than NULL.
                Case "得意先"
                    KeyCd = "H.TOKSK_CD"
                    KeyNm = "IsNull(TK.TOKSK_RM, ' ')"

                Case "倉庫"
                    KeyCd = "B.SOUKO_CD"
                    KeyNm = "IsNull(SO.SOUKO_RM, ' ')"

                Case "商品"
                    KeyCd = "B.HIN_CD"
                    KeyNm = "IsNull(HN.HIN_RM, ' ')"

                ' Date keys have no name column. SetOtherValue reformats their codes after the
                ' query has run.
                Case "売上日"
                    KeyCd = "H.DEN_YMD"
                    KeyNm = ""

                Case "請求締日"
                    KeyCd = "H.SIME_YMD"
                    KeyNm = ""

                Case "納入先"
                    KeyCd = "H.NOUNYU_CD"
                    KeyNm = "IsNull(NN.NOUNYU_RM, ' ')"

                Case "伝票No"
                    ' Left-pads the number to nine characters so that a text sort follows number
                    ' order. 42 becomes seven spaces then "42", which sorts before "      100"
                    ' because a space is lower than "1".
                    KeyCd = "RIGHT('         ' + CAST(H.DEN_NO AS varchar), 9)"
                    KeyNm = ""

                Case "担当者"
                    KeyCd = "H.TAN_CD"
                    KeyNm = "IsNull(TN.TAN_RM, ' ')"

                Case "入金ｸﾞﾙｰﾌﾟ"
                    ' For this key the code and the name are both the NYUKIN_GRP_KBN value.
                    KeyCd = "IsNull(TK.NYUKIN_GRP_KBN, ' ')"
                    KeyNm = "IsNull(TK.NYUKIN_GRP_KBN, ' ')"

                Case "LotNo"
                    KeyCd = "RIGHT('         ' + CAST(B.LOT_NO AS varchar), 9)"
                    KeyNm = ""

                Case "Lot連番"
                    ' A sequence number of 0 becomes ' ', so such lines group together under a
                    ' blank.
                    KeyCd = "(CASE B.LOT_RENBAN WHEN 0 THEN ' ' ELSE CONVERT(VARCHAR(12), B.LOT_RENBAN) END)"
                    KeyNm = ""

                Case "商品カナ名"
                    KeyCd = "IsNull(HN.HIN_KM, ' ')"
                    KeyNm = ""

                Case gstrHIN_BNR1
                    KeyCd = "IsNull(HN.HIN_BNR_CD1, ' ')"
                    KeyNm = "IsNull(HNB1.HIN_BNR_NM, ' ')"

                Case gstrHIN_BNR2
                    KeyCd = "IsNull(HN.HIN_BNR_CD2, ' ')"
                    KeyNm = "IsNull(HNB2.HIN_BNR_NM, ' ')"

                Case gstrHIN_BNR3
                    KeyCd = "IsNull(HN.HIN_BNR_CD3, ' ')"
                    KeyNm = "IsNull(HNB3.HIN_BNR_NM, ' ')"

                Case gstrHIN_BNR4
                    KeyCd = "IsNull(HN.HIN_BNR_CD4, ' ')"
                    KeyNm = "IsNull(HNB4.HIN_BNR_NM, ' ')"

                Case gstrHIN_BNR5
                    KeyCd = "IsNull(HN.HIN_BNR_CD5, ' ')"
                    KeyNm = "IsNull(HNB5.HIN_BNR_NM, ' ')"

                Case gstrHIN_BNR6
                    KeyCd = "IsNull(HN.HIN_BNR_CD6, ' ')"
                    KeyNm = "IsNull(HNB6.HIN_BNR_NM, ' ')"

                Case "得意先分類１"
                    KeyCd = "IsNull(TK.TOKSK_BNR_CD1, ' ')"
                    KeyNm = "IsNull(TKB1.TOKSK_BNR_NM, ' ')"

                Case "得意先分類２"
                    KeyCd = "IsNull(TK.TOKSK_BNR_CD2, ' ')"
                    KeyNm = "IsNull(TKB2.TOKSK_BNR_NM, ' ')"

                Case "得意先分類３"
                    KeyCd = "IsNull(TK.TOKSK_BNR_CD3, ' ')"
                    KeyNm = "IsNull(TKB3.TOKSK_BNR_NM, ' ')"

                Case "得意先分類４"
                    KeyCd = "IsNull(TK.TOKSK_BNR_CD4, ' ')"
                    KeyNm = "IsNull(TKB4.TOKSK_BNR_NM, ' ')"

                Case "得意先分類５"
                    KeyCd = "IsNull(TK.TOKSK_BNR_CD5, ' ')"
                    KeyNm = "IsNull(TKB5.TOKSK_BNR_NM, ' ')"

                Case "税区分"
                    KeyCd = "B.KAZEI_CD"
                    KeyNm = "ISNULL(KZ.KAZEI_RM, ' ')"

                Case "税率"
                    ' The rate is converted to text so it fits the string KEY columns. Its name
                    ' column is a fixed literal, not a lookup.
                    KeyCd = "CONVERT(VARCHAR, B.ZEIRIT)"
                    KeyNm = "'　　'"

                ' An unrecognised label, including "", ends up here and becomes the ' '
                ' placeholder for both columns.
                Case Else
                    KeyCd = ""
                    KeyNm = ""
            End Select

            If KeyCd = "" Then
                sql.AppendLine(" ' ' AS KEY" & i & "_CD, ")
            Else
                sql.AppendLine(" " & KeyCd & " AS KEY" & i & "_CD, ")
            End If


            If KeyNm = "" Then
                sql.AppendLine(" ' ' AS KEY" & i & "_NM, ")
            Else
                sql.AppendLine(" " & KeyNm & " AS KEY" & i & "_NM, ")
            End If

        Next

        sql.AppendLine(" (B.SUR) AS SUR, ")
        ' Per-line amounts, shown with ZEIOFF 1000, ZEI 80 and IKKATUZEI 70. With ZeiKomi on and
        ' gokei: Gyou gives TARGET_KIN 1080; other methods give B.KIN or 1070, depending on
        ' TAX_PROC_FL. With ZeiKomi on and not gokei: TARGET_KIN is 1000 and TARGET_ZEI is 80
        ' under Gyou, otherwise 70. With ZeiKomi off: 1000 and 0.
        If m_Joken.ZeiKomi = True Then
            If m_Joken.SyukeiGokei = enmSyukei.gokei Then
                If m_Joken.ZeiSyutuHou = genmZeiSansyutu.Gyou Then
                    sql.AppendLine(" (B.ZEIOFF + B.ZEI) AS TARGET_KIN, ")
                Else
                    sql.AppendLine("CASE H.TAX_PROC_FL WHEN 2 THEN B.KIN ELSE (B.ZEIOFF+B.IKKATUZEI) END AS TARGET_KIN,")
                End If
            Else
                sql.AppendLine(" (B.ZEIOFF) AS TARGET_KIN, ")
                If m_Joken.ZeiSyutuHou = genmZeiSansyutu.Gyou Then
                    sql.AppendLine(" (B.ZEI) AS TARGET_ZEI,  ")
                Else
                    sql.AppendLine(" (B.IKKATUZEI) AS TARGET_ZEI, ")
                End If
            End If
        Else
            sql.AppendLine(" (B.ZEIOFF) AS TARGET_KIN, ")
            sql.AppendLine(" 0 AS TARGET_ZEI, ")
        End If

        ' ZEIOFF and GEN_ZEIOFF are carried as separate columns so SetOtherValue can compute the
        ' margin. SetOtherValue removes both once all rows are processed.
        sql.AppendLine(" (B.ZEIOFF) AS ZEIOFF, ")
        sql.AppendLine(" (B.GEN_ZEIOFF) AS GEN_ZEIOFF ")

        sql.AppendLine("FROM ")
        ' Uses the same joins and WHERE as the detail query, so the totals cover the same lines
        ' GetData would list.
        sql.Append(MakeJoinTblSQL())
        sql.Append("WHERE " & MakeJokenSQL(False))
        sql.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")

        sql.AppendLine(") AS A ")

        ' Groups on names as well as codes, so rows that share a code but carry different name
        ' text form separate groups.
        sql.AppendLine("GROUP BY KEY1_CD, KEY1_NM, KEY2_CD, KEY2_NM, KEY3_CD, KEY3_NM ")
        ' SetOtherValue detects a group change by comparing each row with the previous one, so
        ' this sort order is required.
        sql.AppendLine("ORDER BY KEY1_CD ASC, KEY2_CD ASC, KEY3_CD ASC ")


        Return sql.ToString

    End Function

    ''' <summary>
    ''' Walks the sorted grouped rows once. It formats date keys and adds ARARI and ARARI_RITU to
    ''' each row. It inserts a subtotal row whenever the KEY1+KEY2 group or the KEY1 group changes.
    ''' Three GoukeiStruct accumulators hold the sums for the open level-2 group, the open level-1
    ''' group and the whole table. Afterwards it drops ZEIOFF and GEN_ZEIOFF and appends the last
    ''' subtotals and a grand total. It shows any error itself and returns 0 or -255.
    ''' </summary>
    Private Function SetOtherValue(ByRef PO_dt As DataTable, ByRef PO_ErrMsg As String) As Integer

        Dim RetVal As Integer = -255

        Dim row As DataRow

        Try

            ' L2 sums the current KEY1/KEY2 group, L1 the current KEY1 group and L0 every row. All
            ' three start with blank keys and zero sums.
            Dim WorkGouk_L0 As GoukeiStruct
            WorkGouk_L0 = New GoukeiStruct
            Dim WorkGouk_L1 As GoukeiStruct
            WorkGouk_L1 = New GoukeiStruct
            Dim WorkGouk_L2 As GoukeiStruct
            WorkGouk_L2 = New GoukeiStruct
            WorkGouk_L2.Initialize()
            WorkGouk_L0.Initialize()
            WorkGouk_L1.Initialize()


            ' The added columns come after the query's own columns. That position matters to the
            ' positional Rows.Add calls at the end.
            PO_dt.Columns.Add("ARARI", Type.GetType("System.Decimal"))
            PO_dt.Columns.Add("ARARI_RITU", Type.GetType("System.String"))

            Dim i As Integer = 0
            ' A While loop is used instead of For, because the bound must be re-read on every
            ' pass: inserted subtotal rows lengthen the table, and i is moved past each insertion.
            While i < PO_dt.Rows.Count

                'フィールドの成形
                row = PO_dt.Rows(i)

                For ji As Integer = 1 To 3

                    ' Date keys are reformatted in place before any comparison, so the
                    ' accumulators store and compare the formatted text. A blank code becomes a
                    ' single space.
                    If (m_Joken.Key(ji) = "売上日" Or m_Joken.Key(ji) = "請求締日") Then

                        If row("KEY" & ji & "_CD").ToString.Trim = "" Then
                            row("KEY" & ji & "_CD") = " "
                        Else
                            row("KEY" & ji & "_CD") = Com06_DayFmt(Com06_99toDD(row("KEY" & ji & "_CD").ToString))
                        End If

                    End If

                Next

                ' Margin for a query row. For example, ZEIOFF 5000 and GEN_ZEIOFF 3500 give ARARI
                ' 1500 and, through CalcArariRituStr, ARARI_RITU "30%".
                row("ARARI") = Decimal.Subtract(row("ZEIOFF"), row("GEN_ZEIOFF"))
                row("ARARI_RITU") = CalcArariRituStr(row("ZEIOFF"), CDec(row("GEN_ZEIOFF")))


                '小計の計算
                If m_Joken.Key(3) <> "" Then

                    ' Level 2 closes when KEY1 or KEY2 changes. The finished subtotal is inserted
                    ' at index i, just before the current row, and i moves forward so it still
                    ' points at that row. At i = 0 nothing has been summed yet, so the accumulator
                    ' is only re-opened with the new keys.
                    If row("KEY1_CD") <> WorkGouk_L2.Key1Cd OrElse (row("KEY2_CD") <> WorkGouk_L2.Key2Cd) Then
                        If i <> 0 Then
                            Dim row2 As DataRow = PO_dt.NewRow
                            WorkGouk_L2.SetDataRow(2, row2)
                            PO_dt.Rows.InsertAt(row2, i)
                            i = i + 1
                        End If

                        ' Trace with Key(3) set and rows (A,x), (A,y), (B,x). At (A,y) an (A,x)
                        ' subtotal is inserted. At (B,x) an (A,y) subtotal is inserted, then the
                        ' level-1 block below inserts an A subtotal, so level 2 comes out before
                        ' level 1.
                        WorkGouk_L2.Initialize(row("KEY1_CD"), row("KEY1_NM"), row("KEY2_CD"), row("KEY2_NM"))
                    End If
                    WorkGouk_L2.SetValueFromDataRow(row)
                End If


                '中計の計算
                If m_Joken.Key(2) <> "" Then

                    ' Level 1 closes only when KEY1 changes. Because this block runs after the
                    ' level-2 block, its subtotal lands after the level-2 subtotal at the same
                    ' boundary.
                    If row("KEY1_CD") <> WorkGouk_L1.Key1Cd Then
                        If i <> 0 Then
                            Dim row1 As DataRow = PO_dt.NewRow
                            WorkGouk_L1.SetDataRow(1, row1)
                            PO_dt.Rows.InsertAt(row1, i)
                            i = i + 1
                        End If
                        WorkGouk_L1.Initialize(row("KEY1_CD"), row("KEY1_NM"))
                    End If
                    WorkGouk_L1.SetValueFromDataRow(row)

                End If


                'ベース計の計算
                WorkGouk_L0.SetValueFromDataRow(row)

                ' Only query rows reach the accumulators, since the extra increments step over the
                ' inserted subtotal rows. Each line is therefore counted once in every total.
                i = i + 1

                ' The progress maximum is the current row count, which grows as subtotal rows are
                ' inserted.
                m_frmSyori.SetBarValue(PO_dt.Rows.Count, 0, i)
                Windows.Forms.Application.DoEvents()    '他の処理に制御を移す

                ' On cancel, PO_ErrMsg is set and control jumps out of the Try. Finally still runs
                ' and shows the message. The function returns -255 with the table only partly
                ' processed.
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    GoTo Exit_Function
                End If

            End While

            ' With these two columns removed, the remaining order is KEY_KEI_FL, the three
            ' code/name pairs, SUR, TARGET_KIN, TARGET_ZEI when present, ARARI and ARARI_RITU.
            ' That is the order the positional Rows.Add calls below supply: 11 values in gokei
            ' mode, 12 otherwise.
            PO_dt.Columns.Remove("ZEIOFF")
            PO_dt.Columns.Remove("GEN_ZEIOFF")

            ' 末尾に小計・中計・ベース計を追加

            If m_Joken.Key(3) <> "" Then
                ' The last level-2 group never met a key change inside the loop, so its subtotal
                ' is appended here, with "計" in KEY2_NM.
                If m_Joken.SyukeiGokei = enmSyukei.gokei Then
                    PO_dt.Rows.Add(1, WorkGouk_L2.Key1Cd, WorkGouk_L2.Key1Nm, WorkGouk_L2.Key2Cd, "計", "", "", WorkGouk_L2.Sur, WorkGouk_L2.Kin, Decimal.Subtract(WorkGouk_L2.Zeioff, WorkGouk_L2.GenZeioff), CalcArariRituStr(WorkGouk_L2.Zeioff, WorkGouk_L2.GenZeioff))
                Else
                    PO_dt.Rows.Add(1, WorkGouk_L2.Key1Cd, WorkGouk_L2.Key1Nm, WorkGouk_L2.Key2Cd, "計", "", "", WorkGouk_L2.Sur, WorkGouk_L2.Kin, WorkGouk_L2.Zei, Decimal.Subtract(WorkGouk_L2.Zeioff, WorkGouk_L2.GenZeioff), CalcArariRituStr(WorkGouk_L2.Zeioff, WorkGouk_L2.GenZeioff))
                End If
            End If
            ' Likewise the last level-1 group is closed here, with "計" in KEY1_NM and the other
            ' key columns blank.
            If m_Joken.Key(2) <> "" Then
                If m_Joken.SyukeiGokei = enmSyukei.gokei Then
                    PO_dt.Rows.Add(1, WorkGouk_L1.Key1Cd, "計", "", "", "", "", WorkGouk_L1.Sur, WorkGouk_L1.Kin, Decimal.Subtract(WorkGouk_L1.Zeioff, WorkGouk_L1.GenZeioff), CalcArariRituStr(WorkGouk_L1.Zeioff, WorkGouk_L1.GenZeioff))
                Else
                    PO_dt.Rows.Add(1, WorkGouk_L1.Key1Cd, "計", "", "", "", "", WorkGouk_L1.Sur, WorkGouk_L1.Kin, WorkGouk_L1.Zei, Decimal.Subtract(WorkGouk_L1.Zeioff, WorkGouk_L1.GenZeioff), CalcArariRituStr(WorkGouk_L1.Zeioff, WorkGouk_L1.GenZeioff))
                End If
            End If

            ' The grand-total row uses KEY_KEI_FL 0, like query rows, and puts "＊" & gstrKaiRyk &
            ' "計＊" in KEY1_CD. It is appended whatever levels are set.
            If m_Joken.SyukeiGokei = enmSyukei.gokei Then
                PO_dt.Rows.Add(0, "＊" & gstrKaiRyk & "計＊", "", "", "", "", "", WorkGouk_L0.Sur, WorkGouk_L0.Kin, Decimal.Subtract(WorkGouk_L0.Zeioff, WorkGouk_L0.GenZeioff), CalcArariRituStr(WorkGouk_L0.Zeioff, WorkGouk_L0.GenZeioff))
            Else
                PO_dt.Rows.Add(0, "＊" & gstrKaiRyk & "計＊", "", "", "", "", "", WorkGouk_L0.Sur, WorkGouk_L0.Kin, WorkGouk_L0.Zei, Decimal.Subtract(WorkGouk_L0.Zeioff, WorkGouk_L0.GenZeioff), CalcArariRituStr(WorkGouk_L0.Zeioff, WorkGouk_L0.GenZeioff))
            End If

            RetVal = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name
            GoTo Exit_Function

        Finally

            ' Finally shows PO_ErrMsg after both an exception and a cancel. When GetGokeiData
            ' returns -255 for either reason, the message has already been shown.
            If PO_ErrMsg <> "" Then
                MessageBox.Show(PO_ErrMsg, "売上明細表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        End Try


Exit_Function:
        SetOtherValue = RetVal

    End Function

    ''' <summary>
    ''' Returns the margin as percentage text. (Zeioff − GenZeioff) / Zeioff × 100 goes to
    ''' Com07_RoundDecimal with 0 places and Com07_RoundKbn.Down, and "%" is appended. A Zeioff of 0
    ''' returns "" instead of dividing by zero. Examples: 8000 and 6000 give "25%"; 1000 and 1200
    ''' give "-20%".
    ''' </summary>
    Private Function CalcArariRituStr(ByVal PI_Zeioff As Decimal, ByRef PI_GenZeioff As Decimal) As String
        Dim out As String

        If PI_Zeioff = 0 Then
            out = ""
        Else
            out = Com07_RoundDecimal((PI_Zeioff - PI_GenZeioff) / PI_Zeioff * 100, 0, Com07_RoundKbn.Down, False) & "%"
        End If

        CalcArariRituStr = out
    End Function

#End Region


    ''' <summary>
    ''' Writes every field of PI_Joken into C15_UNYO as one row per key, named
    ''' "Joken&lt;n&gt;_&lt;field&gt;", under PG_ID 'LU01' and TAN_CD ''. The number n comes from
    ''' GetJokenNo for the name, or from GetNewJokenNo when that lookup returns 15. Each row is
    ''' written with an UPDATE, followed by an INSERT if no row changed. Returns 0, or -255 with
    ''' PO_ErrMsg; a failure partway leaves the keys already written in place.
    ''' </summary>
    Public Function SaveUserJoken(ByRef PI_JokenNm As String, ByRef PI_Joken As Joken, ByRef PO_ErrMsg As String) As Integer

        'NonQuery用
        Dim IntSQLCnt As Integer
        Dim RetVal As Integer = -255
        Dim RtnVal As Integer
        Dim strSQL As New StringBuilder
        Dim UnyoRtnVal As Com01Def.Com01Err

        Dim ds As DataSet = Nothing
        Dim key As New List(Of String)
        Dim unyKeyNm As New List(Of String)
        Dim unyVal As New List(Of String)

        Dim JokenNo As Integer = 0
        Try
            ' A return of 15 from GetJokenNo leads to a new number being allocated. Any other
            ' non-negative return keeps the number that was found.
            RtnVal = GetJokenNo(PI_JokenNm, JokenNo, PO_ErrMsg)
            If RtnVal < 0 Then
                GoTo Exit_Function
            ElseIf RtnVal = 15 Then
                RtnVal = GetNewJokenNo(JokenNo, PO_ErrMsg)
                If RtnVal < 0 Then
                    GoTo Exit_Function
                End If
            End If

            Dim JokenNm As String = "Joken" & JokenNo & "_"

            ' Reads the program's shared rows with an UPDLOCK hint before writing. Only the
            ' success of the read is checked, and the DataSet is disposed straight afterwards.
            strSQL.AppendLine("SELECT * FROM C15_UNYO WITH (UPDLOCK) WHERE ")
            strSQL.AppendLine(" TAN_CD = '' AND ")
            strSQL.AppendLine(" PG_ID = 'LU01' AND ")
            strSQL.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' ")
            ds = New DataSet
            UnyoRtnVal = gcnnMain.ExecuteAdapter(strSQL.ToString, ds, "")
            If UnyoRtnVal < 0 Then
                PO_ErrMsg = "運用設定マスタのロックに失敗しました。"
                GoTo Exit_Function
            End If

            ds.Dispose()
            ds = Nothing

            ' key, unyKeyNm and unyVal are parallel lists. Every Add to one must be matched by an
            ' Add to the other two, so that index i describes one row in the write loop.
            key.Add(JokenNm & "JokenNm")
            unyKeyNm.Add("条件名")
            unyVal.Add(PI_Joken.JokenNm)
            ' Key(0) is not stored; levels 1 to 3 are saved as Key1 to Key3. GokeiOn, by contrast,
            ' is saved from index 0.
            For i As Integer = 1 To PI_Joken.Key.Length - 1
                key.Add(JokenNm & "Key" & i)
                unyKeyNm.Add("並べ替え順" & i)
                unyVal.Add(PI_Joken.Key(i))

            Next

            For i As Integer = 0 To PI_Joken.GokeiOn.Length - 1
                key.Add(JokenNm & "GokeiOn" & i)
                unyKeyNm.Add("合計行表示" & i)
                ' Booleans are stored as "1" or "0", the exact text SetUserJoken tests for.
                If PI_Joken.GokeiOn(i) Then
                    unyVal.Add("1")
                Else
                    unyVal.Add("0")
                End If
            Next

            key.Add(JokenNm & "SyukeiGokei")
            unyKeyNm.Add("集計タイプ")
            ' Adding the enum to a string list stores its numeric text. SetUserJoken reads it back
            ' through the same kind of implicit conversion.
            unyVal.Add(PI_Joken.SyukeiGokei)

            key.Add(JokenNm & "LineCount")
            unyKeyNm.Add("出力形式")
            unyVal.Add(PI_Joken.LineCount.ToString)

            key.Add(JokenNm & "MeisaiMemo")
            unyKeyNm.Add("メモ行表示")
            If PI_Joken.MeisaiMemo = True Then
                unyVal.Add("1")
            Else
                unyVal.Add("0")
            End If

            key.Add(JokenNm & "kesiAll")
            unyKeyNm.Add("消込_全額消込済")
            If PI_Joken.KesiAll = True Then
                unyVal.Add("1")
            Else
                unyVal.Add("0")
            End If

            key.Add(JokenNm & "KesiZan")
            unyKeyNm.Add("消込_未消込")
            If PI_Joken.KesiZan = True Then
                unyVal.Add("1")
            Else
                unyVal.Add("0")
            End If

            key.Add(JokenNm & "ZeiKomi")
            unyKeyNm.Add("税込み")
            If PI_Joken.ZeiKomi = True Then
                unyVal.Add("1")
            Else
                unyVal.Add("0")
            End If


            key.Add(JokenNm & "ZeiSyutuHou")
            unyKeyNm.Add("請求時一括税出力法")
            unyVal.Add(PI_Joken.ZeiSyutuHou)

            key.Add(JokenNm & "Hyoji_1")
            unyKeyNm.Add("表示項目１行目")
            ' Each display row is stored as its cell IDs, each followed by a comma. For example,
            ' "伝票No", "" and "金額" become "伝票No,,金額,". The empty ID keeps its slot, so the spacer
            ' comes back on load.
            Dim hyoji As String = ""
            For i As Integer = 0 To PI_Joken.Hyoji_1.Count - 1
                hyoji = hyoji & PI_Joken.Hyoji_1(i).ID & ","
            Next
            unyVal.Add(hyoji)

            key.Add(JokenNm & "Hyoji_2")
            unyKeyNm.Add("表示項目２行目")
            hyoji = ""

            For i As Integer = 0 To PI_Joken.Hyoji_2.Count - 1
                hyoji = hyoji & PI_Joken.Hyoji_2(i).ID & ","
            Next
            unyVal.Add(hyoji)

            key.Add(JokenNm & "DenNoFr")
            unyKeyNm.Add("伝票NoFrom")
            unyVal.Add(PI_Joken.DenNoFr)

            key.Add(JokenNm & "DenNoTo")
            unyKeyNm.Add("伝票NoTo")
            unyVal.Add(PI_Joken.DenNoTo)

            key.Add(JokenNm & "KeijoOn")
            unyKeyNm.Add("売上計上ON")
            If PI_Joken.KeijoOn = True Then
                unyVal.Add("1")
            Else
                unyVal.Add("0")
            End If

            key.Add(JokenNm & "KeijoOff")
            unyKeyNm.Add("売上計上OFF")
            If PI_Joken.KeijoOff = True Then
                unyVal.Add("1")
            Else
                unyVal.Add("0")
            End If

            key.Add(JokenNm & "JigyouCd")
            unyKeyNm.Add("事業所")
            unyVal.Add(PI_Joken.JigyouCd)

            key.Add(JokenNm & "BukaCd")
            unyKeyNm.Add("部課")
            unyVal.Add(PI_Joken.BukaCd)

            key.Add(JokenNm & "TanCd")
            unyKeyNm.Add("担当者")
            unyVal.Add(PI_Joken.TanCd)

            key.Add(JokenNm & "TokskCd")
            unyKeyNm.Add("得意先")
            unyVal.Add(PI_Joken.TokskCd)

            key.Add(JokenNm & "NounyuCd")
            unyKeyNm.Add("納入先")
            unyVal.Add(PI_Joken.NounyuCd)

            key.Add(JokenNm & "SimeYmd")
            unyKeyNm.Add("請求締日")
            unyVal.Add(PI_Joken.SimeYmd)

            key.Add(JokenNm & "Gotantou_Like")
            unyKeyNm.Add("ご担当者")
            unyVal.Add(PI_Joken.Gotantou_Like)

            key.Add(JokenNm & "TokskTno_Like")
            unyKeyNm.Add("先方注文No")
            unyVal.Add(PI_Joken.TokskTno_Like)

            key.Add(JokenNm & "TikuCd")
            unyKeyNm.Add("地区")
            unyVal.Add(PI_Joken.TikuCd)

            key.Add(JokenNm & "Kenmei_Like")
            unyKeyNm.Add("件名")
            unyVal.Add(PI_Joken.Kenmei_Like)

            key.Add(JokenNm & "Tekiyou_Like")
            unyKeyNm.Add("摘要")
            unyVal.Add(PI_Joken.Tekiyou_Like)

            key.Add(JokenNm & "Memo_Like")
            unyKeyNm.Add("メモ")
            unyVal.Add(PI_Joken.Memo_Like)

            key.Add(JokenNm & "InpmanCd")
            unyKeyNm.Add("入力者")
            unyVal.Add(PI_Joken.InpmanCd)

            key.Add(JokenNm & "ChgYmdFr")
            unyKeyNm.Add("更新日From")
            unyVal.Add(PI_Joken.ChgYmdFr)

            key.Add(JokenNm & "ChgYmdTo")
            unyKeyNm.Add("更新日To")
            unyVal.Add(PI_Joken.ChgYmdTo)

            key.Add(JokenNm & "DenkuCd")
            unyKeyNm.Add("伝区")
            unyVal.Add(PI_Joken.DenkuCd)

            key.Add(JokenNm & "SoukoCd")
            unyKeyNm.Add("倉庫")
            unyVal.Add(PI_Joken.SoukoCd)

            key.Add(JokenNm & "JyuNoFr")
            unyKeyNm.Add("受注NoFrom")
            unyVal.Add(PI_Joken.JyuNoFr)

            key.Add(JokenNm & "JyuNoTo")
            unyKeyNm.Add("受注NoTo")
            unyVal.Add(PI_Joken.JyuNoTo)

            key.Add(JokenNm & "HinCdFr")
            unyKeyNm.Add("商品From")
            unyVal.Add(PI_Joken.HinCdFr)

            key.Add(JokenNm & "HinCdTo")
            unyKeyNm.Add("商品To")
            unyVal.Add(PI_Joken.HinCdTo)

            key.Add(JokenNm & "Hinmei_Like")
            unyKeyNm.Add("品名")
            unyVal.Add(PI_Joken.Hinmei_Like)

            key.Add(JokenNm & "HinNm2_Like")
            unyKeyNm.Add("規格・型番")
            unyVal.Add(PI_Joken.HinNm2_Like)

            key.Add(JokenNm & "SellByYmdFr")
            unyKeyNm.Add("賞味期限From")
            unyVal.Add(PI_Joken.SellByYmdFr)

            key.Add(JokenNm & "SellByYmdTo")
            unyKeyNm.Add("賞味期限To")
            unyVal.Add(PI_Joken.SellByYmdTo)

            key.Add(JokenNm & "JyuNoFr")
            unyKeyNm.Add("受注From")
            unyVal.Add(PI_Joken.JyuNoFr)

            key.Add(JokenNm & "JyuNoTo")
            unyKeyNm.Add("受注To")
            unyVal.Add(PI_Joken.JyuNoTo)

            key.Add(JokenNm & "IriSurFr")
            unyKeyNm.Add("入数From")
            unyVal.Add(PI_Joken.IriSurFr)

            key.Add(JokenNm & "IriSurTo")
            unyKeyNm.Add("入数To")
            unyVal.Add(PI_Joken.IriSurTo)

            key.Add(JokenNm & "CaseSurFr")
            unyKeyNm.Add("ケース数From")
            unyVal.Add(PI_Joken.CaseSurFr)

            key.Add(JokenNm & "CaseSurTo")
            unyKeyNm.Add("ケース数To")
            unyVal.Add(PI_Joken.CaseSurTo)

            key.Add(JokenNm & "KazeiCd")
            unyKeyNm.Add("課税区分")
            unyVal.Add(PI_Joken.KazeiCd)

            key.Add(JokenNm & "JurFr")
            unyKeyNm.Add("重量From")
            unyVal.Add(PI_Joken.JurFr)

            key.Add(JokenNm & "JurTo")
            unyKeyNm.Add("重量To")
            unyVal.Add(PI_Joken.JurTo)

            key.Add(JokenNm & "SurFr")
            unyKeyNm.Add("数量From")
            unyVal.Add(PI_Joken.SurFr)

            key.Add(JokenNm & "SurTo")
            unyKeyNm.Add("数量To")
            unyVal.Add(PI_Joken.SurTo)

            key.Add(JokenNm & "TankaFr")
            unyKeyNm.Add("単価From")
            unyVal.Add(PI_Joken.TankaFr)

            key.Add(JokenNm & "TankaTo")
            unyKeyNm.Add("単価To")
            unyVal.Add(PI_Joken.TankaTo)

            key.Add(JokenNm & "KinFr")
            unyKeyNm.Add("金額From")
            unyVal.Add(PI_Joken.KinFr)

            key.Add(JokenNm & "KinTo")
            unyKeyNm.Add("金額To")
            unyVal.Add(PI_Joken.KinTo)

            key.Add(JokenNm & "LotNoFr")
            unyKeyNm.Add("LotNoFrom")
            unyVal.Add(PI_Joken.LotNoFr)

            key.Add(JokenNm & "LotNoTo")
            unyKeyNm.Add("LotNoTo")
            unyVal.Add(PI_Joken.LotNoTo)

            key.Add(JokenNm & "LotRenbanFr")
            unyKeyNm.Add("Lot連番From")
            unyVal.Add(PI_Joken.LotRenbanFr)

            key.Add(JokenNm & "LotRenbanTo")
            unyKeyNm.Add("Lot連番To")
            unyVal.Add(PI_Joken.LotRenbanTo)

            key.Add(JokenNm & "Bikou_Like")
            unyKeyNm.Add("備考")
            unyVal.Add(PI_Joken.Bikou_Like)

            key.Add(JokenNm & "Mark")
            unyKeyNm.Add("マーク")
            unyVal.Add(PI_Joken.Mark)

            key.Add(JokenNm & "TokskKbn1")
            unyKeyNm.Add("得意先区分１")
            unyVal.Add(PI_Joken.TokskKbn1)

            key.Add(JokenNm & "TokskKbn2")
            unyKeyNm.Add("得意先区分２")
            unyVal.Add(PI_Joken.TokskKbn2)

            key.Add(JokenNm & "TokskKbn3")
            unyKeyNm.Add("得意先区分３")
            unyVal.Add(PI_Joken.TokskKbn3)

            key.Add(JokenNm & "TokskKbn4")
            unyKeyNm.Add("得意先区分４")
            unyVal.Add(PI_Joken.TokskKbn4)

            key.Add(JokenNm & "TokskKbn5")
            unyKeyNm.Add("得意先区分５")
            unyVal.Add(PI_Joken.TokskKbn5)

            key.Add(JokenNm & "TokskBnrCd1")
            unyKeyNm.Add("得意先分類１")
            unyVal.Add(PI_Joken.TokskBnrCd1)

            key.Add(JokenNm & "TokskBnrCd2")
            unyKeyNm.Add("得意先分類２")
            unyVal.Add(PI_Joken.TokskBnrCd2)

            key.Add(JokenNm & "TokskBnrCd3")
            unyKeyNm.Add("得意先分類３")
            unyVal.Add(PI_Joken.TokskBnrCd3)

            key.Add(JokenNm & "TokskBnrCd4")
            unyKeyNm.Add("得意先分類４")
            unyVal.Add(PI_Joken.TokskBnrCd4)

            key.Add(JokenNm & "TokskBnrCd5")
            unyKeyNm.Add("得意先分類５")
            unyVal.Add(PI_Joken.TokskBnrCd5)

            key.Add(JokenNm & "TokskSime")
            unyKeyNm.Add("得意先締日")
            unyVal.Add(PI_Joken.TokskSime)

            key.Add(JokenNm & "NyukinGrpKbn")
            unyKeyNm.Add("入金グループ")
            unyVal.Add(PI_Joken.NyukinGrpKbn)

            key.Add(JokenNm & "TokJigyouCd")
            unyKeyNm.Add("得意先事業所")
            unyVal.Add(PI_Joken.TokJigyouCd)

            key.Add(JokenNm & "TokBukaCd")
            unyKeyNm.Add("得意先部課")
            unyVal.Add(PI_Joken.TokBukaCd)

            key.Add(JokenNm & "TokTanCd")
            unyKeyNm.Add("得意先担当者")
            unyVal.Add(PI_Joken.TokTanCd)

            key.Add(JokenNm & "LotFl_Normal")
            unyKeyNm.Add("ﾛｯﾄ区分（通常商品）")
            If PI_Joken.LotFl_Normal = True Then
                unyVal.Add("1")
            Else
                unyVal.Add("0")
            End If

            key.Add(JokenNm & "LotFl_Lot")
            unyKeyNm.Add("ﾛｯﾄ区分（ﾛｯﾄ商品）")
            If PI_Joken.LotFl_Lot = True Then
                unyVal.Add("1")
            Else
                unyVal.Add("0")
            End If


            key.Add(JokenNm & "HinKbn1")
            unyKeyNm.Add("商品区分１")
            unyVal.Add(PI_Joken.HinKbn1)

            key.Add(JokenNm & "HinKbn2")
            unyKeyNm.Add("商品区分２")
            unyVal.Add(PI_Joken.HinKbn2)

            key.Add(JokenNm & "HinKbn3")
            unyKeyNm.Add("商品区分３")
            unyVal.Add(PI_Joken.HinKbn3)

            key.Add(JokenNm & "HinKbn4")
            unyKeyNm.Add("商品区分４")
            unyVal.Add(PI_Joken.HinKbn4)

            key.Add(JokenNm & "HinKbn5")
            unyKeyNm.Add("商品区分５")
            unyVal.Add(PI_Joken.HinKbn5)

            key.Add(JokenNm & "HinBnrCd1")
            unyKeyNm.Add("商品分類１")
            unyVal.Add(PI_Joken.HinBnrCd1)

            key.Add(JokenNm & "HinBnrCd2")
            unyKeyNm.Add("商品分類２")
            unyVal.Add(PI_Joken.HinBnrCd2)

            key.Add(JokenNm & "HinBnrCd3")
            unyKeyNm.Add("商品分類３")
            unyVal.Add(PI_Joken.HinBnrCd3)

            key.Add(JokenNm & "HinBnrCd4")
            unyKeyNm.Add("商品分類４")
            unyVal.Add(PI_Joken.HinBnrCd4)

            key.Add(JokenNm & "HinBnrCd5")
            unyKeyNm.Add("商品分類５")
            unyVal.Add(PI_Joken.HinBnrCd5)

            key.Add(JokenNm & "HinBnrCd6")
            unyKeyNm.Add("商品分類６")
            unyVal.Add(PI_Joken.HinBnrCd6)

            key.Add(JokenNm & "KaiPage")
            unyKeyNm.Add("並べ替え1改ﾍﾟｰｼﾞ")
            If PI_Joken.KaiPage = True Then
                unyVal.Add("1")
            Else
                unyVal.Add("0")
            End If

            key.Add(JokenNm & "DesignSheetNm")
            unyKeyNm.Add("デザインシート名")
            unyVal.Add(PI_Joken.DesignSheetNm)

            ' One upsert per key. The count argument of RunSql receives the number of rows the
            ' UPDATE changed. An OK result with a count other than 1 is treated as a missing row
            ' and inserted. A non-OK UPDATE result ends the save with the update message.
            For i As Integer = 0 To key.Count - 1
                strSQL.Length = 0
                strSQL.AppendLine("UPDATE C15_UNYO SET ")
                strSQL.AppendLine(" KEY_NM = '" & Com06_ForSql(unyKeyNm(i), False) & "', ")
                strSQL.AppendLine(" UNYO_VAL = '" & Com06_ForSql(unyVal(i), False) & "', ")
                ' Each update sets MNT_YMD to the server time from GetSvrTime and increments
                ' CNTER.
                strSQL.AppendLine(" MNT_YMD ='" & gcnnMain.GetSvrTime(False) & "', ")
                strSQL.AppendLine(" INPMAN = '" & gstrInpMan & "', ")
                strSQL.AppendLine(" CNTER = CNTER+1 ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine(" UNYO_KEY = '" & Com06_ForSql(key(i), False) & "' AND ")
                strSQL.AppendLine(" TAN_CD = '' AND ")
                strSQL.AppendLine(" PG_ID = 'LU01' AND ")
                strSQL.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' ")
                UnyoRtnVal = gcnnMain.RunSql(strSQL.ToString, IntSQLCnt)
                If UnyoRtnVal = Com01Def.Com01Err.Ok AndAlso IntSQLCnt <> 1 Then
                    strSQL.Length = 0
                    strSQL.AppendLine("INSERT INTO C15_UNYO ")
                    strSQL.AppendLine("(")
                    strSQL.AppendLine(" KAISYA_CD, PG_ID, ")
                    strSQL.AppendLine(" UNYO_KEY, ")
                    strSQL.AppendLine(" KEY_NM, ")
                    strSQL.AppendLine(" UNYO_VAL, ")
                    strSQL.AppendLine(" TRK_YMD, ")
                    strSQL.AppendLine(" MNT_YMD, ")
                    strSQL.AppendLine(" INPMAN ")
                    strSQL.AppendLine(") VALUES ( ")
                    strSQL.AppendLine("'" & gstrKaiCd & "', 'LU01', ")
                    strSQL.AppendLine("'" & Com06_ForSql(key(i), False) & "', ")
                    strSQL.AppendLine("'" & Com06_ForSql(unyKeyNm(i), False) & "', ")
                    strSQL.AppendLine("'" & Com06_ForSql(unyVal(i), False) & "', ")
                    ' On insert, TRK_YMD and MNT_YMD both take the server time.
                    strSQL.AppendLine("'" & gcnnMain.GetSvrTime(False) & "', ")
                    strSQL.AppendLine("'" & gcnnMain.GetSvrTime(False) & "', ")
                    strSQL.AppendLine("'" & gstrInpMan & "' ")
                    strSQL.AppendLine(")")
                    UnyoRtnVal = gcnnMain.RunSql(strSQL.ToString, 0)
                    If UnyoRtnVal <> 0 Then
                        PO_ErrMsg = "運用設定マスタの追加に失敗しました。"
                        GoTo Exit_Function
                    End If
                ElseIf UnyoRtnVal <> 0 Then
                    PO_ErrMsg = "運用設定マスタの更新に失敗しました。"
                    GoTo Exit_Function
                End If

            Next


            RetVal = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name
        End Try

Exit_Function:
        SaveUserJoken = RetVal

    End Function


    ''' <summary>
    ''' Loads the saved condition set named PI_JokenNm into m_Joken. Returns 0 on success. Returns
    ''' 15 when ReadUserJoken reports 15 for the prefix, after resetting m_Joken to defaults.
    ''' Returns -255 with PO_ErrMsg on failure, or when GetJokenNo returns 15 for the name.
    ''' </summary>
    Public Function SetUserJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer

        SetUserJoken = -255

        Dim ds As DataSet = Nothing

        Dim RtnVal As Integer
        Dim JokenNo As Integer
        Dim dt As DataTable
        Dim dr As DataRow
        Dim SharenKosei As String

        Try
            PO_ErrMsg = ""
            RtnVal = GetJokenNo(PI_JokenNm, JokenNo, PO_ErrMsg)
            If RtnVal < 0 Then
                GoTo Exit_Function
            ElseIf RtnVal = 15 Then
                PO_ErrMsg = "指定した条件は削除されています"
                GoTo Exit_Function
            End If

            SharenKosei = "Joken" & JokenNo & "_"

            ds = New DataSet
            ' The early Return of 15 below still runs the Finally block, which disposes ds.
            RtnVal = ReadUserJoken(SharenKosei, ds, PO_ErrMsg)
            If RtnVal < 0 Then
                GoTo Exit_Function
            ElseIf RtnVal = 15 Then
                m_Joken.Initialize()
                Return 15
            End If

            dt = ds.Tables(0)

            ' UNYO_KEY is made the primary key so that each setting can be found with Rows.Find.
            ' Find returns Nothing for a key with no stored row, and that field keeps its default.
            dt.PrimaryKey = New DataColumn() {dt.Columns("UNYO_KEY")}

            With m_Joken
                ' Initialize runs first, so any key without a stored row falls back to its default
                ' rather than to the value of the previously loaded condition set.
                .Initialize()

                ' JokenNm is loaded before the display rows because AddHyoji builds its
                ' width-entry name from m_Joken.JokenNm.
                dr = dt.Rows.Find(SharenKosei & "JokenNm")
                If Not dr Is Nothing Then
                    .JokenNm = dr("UNYO_VAL")
                End If

                For i As Integer = 1 To .Key.Length - 1
                    dr = dt.Rows.Find(SharenKosei & "Key" & i)
                    If Not dr Is Nothing Then
                        .Key(i) = dr("UNYO_VAL")
                    End If
                Next

                For i As Integer = 0 To .GokeiOn.Length - 1
                    dr = dt.Rows.Find(SharenKosei & "GokeiOn" & i)
                    If Not dr Is Nothing Then
                        ' Any value other than "1", including "0" or unexpected text, reads as
                        ' False. The same rule applies to every flag below.
                        If dr("UNYO_VAL") = "1" Then
                            .GokeiOn(i) = True
                        Else
                            .GokeiOn(i) = False
                        End If
                    End If
                Next

                dr = dt.Rows.Find(SharenKosei & "SyukeiGokei")
                If Not dr Is Nothing Then
                    ' The stored numeric text is converted implicitly back to the enum.
                    ' Non-numeric text throws, and the load ends in the Catch with -255.
                    .SyukeiGokei = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "LineCount")
                If Not dr Is Nothing Then
                    ' Implicit conversion of the stored text to Integer. Any value other than 1
                    ' gives the two-row trimming rule in GetData.
                    .LineCount = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "MeisaiMemo")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .MeisaiMemo = True
                    Else
                        .MeisaiMemo = False
                    End If
                End If

                dr = dt.Rows.Find(SharenKosei & "KesiAll")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .KesiAll = True
                    Else
                        .KesiAll = False
                    End If
                End If

                dr = dt.Rows.Find(SharenKosei & "KesiZan")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .KesiZan = True
                    Else
                        .KesiZan = False
                    End If
                End If

                dr = dt.Rows.Find(SharenKosei & "ZeiKomi")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .ZeiKomi = True
                    Else
                        .ZeiKomi = False
                    End If
                End If

                dr = dt.Rows.Find(SharenKosei & "ZeiSyutuHou")
                If Not dr Is Nothing Then
                    .ZeiSyutuHou = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "Hyoji_1")
                If Not dr Is Nothing Then
                    ' Splits the saved ID list. "伝票No,,金額," gives {"伝票No", "", "金額", ""}. Only the
                    ' final empty piece, left by the trailing comma, is skipped, so the middle ""
                    ' is rebuilt as a spacer by MakeCellDef. Positions and widths are recomputed
                    ' by AddHyoji rather than restored from storage.
                    Dim hyoji As String() = CStr(dr("UNYO_VAL")).Split({","}, StringSplitOptions.None)
                    For i As Integer = 0 To hyoji.Length - 1
                        If i = hyoji.Length - 1 And hyoji(i) = "" Then
                            Exit For
                        End If

                        .AddHyoji(1, MakeCellDef(hyoji(i)))
                    Next
                End If


                dr = dt.Rows.Find(SharenKosei & "Hyoji_2")
                If Not dr Is Nothing Then
                    Dim hyoji As String() = CStr(dr("UNYO_VAL")).Split({","}, StringSplitOptions.None)
                    ' Row 2 is parsed the same way, except that AddHyoji reads no stored widths
                    ' for its cells.
                    For i As Integer = 0 To hyoji.Length - 1
                        If i = hyoji.Length - 1 And hyoji(i) = "" Then
                            Exit For
                        End If
                        .AddHyoji(2, MakeCellDef(hyoji(i)))
                    Next
                End If

                dr = dt.Rows.Find(SharenKosei & "DenNoFr")
                If Not dr Is Nothing Then
                    .DenNoFr = dr("UNYO_VAL")
                End If


                dr = dt.Rows.Find(SharenKosei & "DenNoTo")
                If Not dr Is Nothing Then
                    .DenNoTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "KeijoOn")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .KeijoOn = True
                    Else
                        .KeijoOn = False
                    End If
                End If

                dr = dt.Rows.Find(SharenKosei & "KeijoOff")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .KeijoOff = True
                    Else
                        .KeijoOff = False
                    End If
                End If

                dr = dt.Rows.Find(SharenKosei & "JigyouCd")
                If Not dr Is Nothing Then
                    .JigyouCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "BukaCd")
                If Not dr Is Nothing Then
                    .BukaCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(SharenKosei & "TanCd")
                If Not dr Is Nothing Then
                    .TanCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(SharenKosei & "TokskCd")
                If Not dr Is Nothing Then
                    .TokskCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(SharenKosei & "NounyuCd")
                If Not dr Is Nothing Then
                    .NounyuCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(SharenKosei & "SimeYmd")
                If Not dr Is Nothing Then
                    .SimeYmd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "Gotantou_Like")
                If Not dr Is Nothing Then
                    .Gotantou_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskTno_Like")
                If Not dr Is Nothing Then
                    .TokskTno_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TikuCd")
                If Not dr Is Nothing Then
                    .TikuCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "Kenmei_Like")
                If Not dr Is Nothing Then
                    .Kenmei_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "Tekiyou_Like")
                If Not dr Is Nothing Then
                    .Tekiyou_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "Memo_Like")
                If Not dr Is Nothing Then
                    .Memo_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "InpmanCd")
                If Not dr Is Nothing Then
                    .InpmanCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "ChgYmdFr")
                If Not dr Is Nothing Then
                    .ChgYmdFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "ChgYmdTo")
                If Not dr Is Nothing Then
                    .ChgYmdTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "DenkuCd")
                If Not dr Is Nothing Then
                    .DenkuCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "SoukoCd")
                If Not dr Is Nothing Then
                    .SoukoCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "JyuNoFr")
                If Not dr Is Nothing Then
                    .JyuNoFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "JyuNoTo")
                If Not dr Is Nothing Then
                    .JyuNoTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinCdFr")
                If Not dr Is Nothing Then
                    .HinCdFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinCdTo")
                If Not dr Is Nothing Then
                    .HinCdTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "Hinmei_Like")
                If Not dr Is Nothing Then
                    .Hinmei_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinNm2_Like")
                If Not dr Is Nothing Then
                    .HinNm2_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "SellByYmdFr")
                If Not dr Is Nothing Then
                    .SellByYmdFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "SellByYmdTo")
                If Not dr Is Nothing Then
                    .SellByYmdTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "JyuNoFr")
                If Not dr Is Nothing Then
                    .JyuNoFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "JyuNoTo")
                If Not dr Is Nothing Then
                    .JyuNoTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "IriSurFr")
                If Not dr Is Nothing Then
                    .IriSurFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "IriSurTo")
                If Not dr Is Nothing Then
                    .IriSurTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "CaseSurFr")
                If Not dr Is Nothing Then
                    .CaseSurFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "CaseSurTo")
                If Not dr Is Nothing Then
                    .CaseSurTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "KazeiCd")
                If Not dr Is Nothing Then
                    .KazeiCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "JurFr")
                If Not dr Is Nothing Then
                    .JurFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "JurTo")
                If Not dr Is Nothing Then
                    .JurTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "SurFr")
                If Not dr Is Nothing Then
                    .SurFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "SurTo")
                If Not dr Is Nothing Then
                    .SurTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TankaFr")
                If Not dr Is Nothing Then
                    .TankaFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TankaTo")
                If Not dr Is Nothing Then
                    .TankaTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "KinFr")
                If Not dr Is Nothing Then
                    .KinFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "KinTo")
                If Not dr Is Nothing Then
                    .KinTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "LotNoFr")
                If Not dr Is Nothing Then
                    .LotNoFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "LotNoTo")
                If Not dr Is Nothing Then
                    .LotNoTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "LotRenbanFr")
                If Not dr Is Nothing Then
                    .LotRenbanFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "LotRenbanTo")
                If Not dr Is Nothing Then
                    .LotRenbanTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "Bikou_Like")
                If Not dr Is Nothing Then
                    .Bikou_Like = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "Mark")
                If Not dr Is Nothing Then
                    .Mark = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskKbn1")
                If Not dr Is Nothing Then
                    .TokskKbn1 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskKbn2")
                If Not dr Is Nothing Then
                    .TokskKbn2 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskKbn3")
                If Not dr Is Nothing Then
                    .TokskKbn3 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskKbn4")
                If Not dr Is Nothing Then
                    .TokskKbn4 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskKbn5")
                If Not dr Is Nothing Then
                    .TokskKbn5 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskBnrCd1")
                If Not dr Is Nothing Then
                    .TokskBnrCd1 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskBnrCd2")
                If Not dr Is Nothing Then
                    .TokskBnrCd2 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskBnrCd3")
                If Not dr Is Nothing Then
                    .TokskBnrCd3 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskBnrCd4")
                If Not dr Is Nothing Then
                    .TokskBnrCd4 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskBnrCd5")
                If Not dr Is Nothing Then
                    .TokskBnrCd5 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokskSime")
                If Not dr Is Nothing Then
                    .TokskSime = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "NyukinGrpKbn")
                If Not dr Is Nothing Then
                    .NyukinGrpKbn = dr("UNYO_VAL")
                End If


                dr = dt.Rows.Find(SharenKosei & "TokJigyouCd")
                If Not dr Is Nothing Then
                    .TokJigyouCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokBukaCd")
                If Not dr Is Nothing Then
                    .TokBukaCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "TokTanCd")
                If Not dr Is Nothing Then
                    .TokTanCd = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "LotFl_Normal")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .LotFl_Normal = True
                    Else
                        .LotFl_Normal = False
                    End If
                End If
                dr = dt.Rows.Find(SharenKosei & "LotFl_Lot")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .LotFl_Lot = True
                    Else
                        .LotFl_Lot = False
                    End If
                End If

                dr = dt.Rows.Find(SharenKosei & "HinKbn1")
                If Not dr Is Nothing Then
                    .HinKbn1 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinKbn2")
                If Not dr Is Nothing Then
                    .HinKbn2 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinKbn3")
                If Not dr Is Nothing Then
                    .HinKbn3 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinKbn4")
                If Not dr Is Nothing Then
                    .HinKbn4 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinKbn5")
                If Not dr Is Nothing Then
                    .HinKbn5 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinBnrCd1")
                If Not dr Is Nothing Then
                    .HinBnrCd1 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinBnrCd2")
                If Not dr Is Nothing Then
                    .HinBnrCd2 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinBnrCd3")
                If Not dr Is Nothing Then
                    .HinBnrCd3 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinBnrCd4")
                If Not dr Is Nothing Then
                    .HinBnrCd4 = dr("UNYO_VAL")
                End If


                dr = dt.Rows.Find(SharenKosei & "HinBnrCd5")
                If Not dr Is Nothing Then
                    .HinBnrCd5 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "HinBnrCd6")
                If Not dr Is Nothing Then
                    .HinBnrCd6 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(SharenKosei & "KaiPage")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .KaiPage = True
                    Else
                        .KaiPage = False
                    End If
                End If

                dr = dt.Rows.Find(SharenKosei & "DesignSheetNm")
                If Not dr Is Nothing Then
                    .DesignSheetNm = dr("UNYO_VAL")
                End If

            End With


            SetUserJoken = 0


        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name
        Finally
            Try
                ' Runs on every exit path, including the early Return of 15.
                If Not ds Is Nothing Then
                    ds.Dispose()
                End If
            Catch ex As Exception

            End Try
        End Try


Exit_Function:


    End Function


    ''' <summary>
    ''' Builds a display cell for an item ID. The ID and the heading both start as the ID itself.
    ''' The matching Case then sets the result column (fieldNm), the cell type, the width and, for
    ''' dates, the format. fieldNm must name a column that GetData selects. An ID with no Case shows
    ''' a message box and still returns a cell with an empty fieldNm.
    ''' </summary>
    Public Function MakeCellDef(ByVal PI_KoumokuID As String) As CellDef
        Dim NewCell As CellDef
        NewCell = New CellDef
        NewCell.Initialize()
        NewCell.ID = PI_KoumokuID
        ' Most headings stay as the ID. A few cases replace the heading with a configurable title
        ' from gstrKIKAKU_TITLE or gstrHIN_BNR1..6.
        NewCell.JpnNm = PI_KoumokuID

        Select Case PI_KoumokuID
            Case "伝票No"
                NewCell.fieldNm = "DEN_NO"
                NewCell.cellType = enmCellType.RightTxt
                NewCell.cellWidth = 70
            Case "現掛区分"
                NewCell.fieldNm = "GENKAKE_NM"
                NewCell.cellWidth = 80
            Case "売上日"
                NewCell.fieldNm = "DEN_YMD"
                NewCell.cellWidth = 84
                ' day is set on the date columns DEN_YMD, SIME_YMD, HAIT_YMD and SELL_BY_YMD.
                ' "更新日" is not given it, because GetData already returns CHG_YMD as text.
                NewCell.format = enmOutFormat.day
            Case "請求締日"
                NewCell.fieldNm = "SIME_YMD"
                NewCell.cellWidth = 84
                NewCell.format = enmOutFormat.day
            Case "計上"
                NewCell.fieldNm = "KEIJO_NM"
                NewCell.cellWidth = 40

            Case "得意先ｺｰﾄﾞ"
                NewCell.fieldNm = "TOKSK_CD"
                NewCell.cellWidth = 110

            Case "得意先略名"
                NewCell.fieldNm = "TOKSK_RM"
                NewCell.cellWidth = 150

            Case "得意先名１"
                NewCell.fieldNm = "TOKSK_NM1"
                NewCell.cellWidth = 180

            Case "得意先名２"
                NewCell.fieldNm = "TOKSK_NM2"
                NewCell.cellWidth = 100

            Case "担当者ｺｰﾄﾞ"
                NewCell.fieldNm = "TAN_CD"
                NewCell.cellWidth = 40

            Case "担当者名"
                NewCell.fieldNm = "TAN_RM"
                NewCell.cellWidth = 90

            Case "納入先名１"
                NewCell.fieldNm = "NOUNYU_NM1"
                NewCell.cellWidth = 180

            Case "納入先名２"
                NewCell.fieldNm = "NOUNYU_NM2"
                NewCell.cellWidth = 100

            Case "納入先〒"
                NewCell.fieldNm = "POST_NO"
                NewCell.cellWidth = 80

            Case "納入先住所１"
                NewCell.fieldNm = "ADR1"
                NewCell.cellWidth = 180

            Case "納入先住所２"
                NewCell.fieldNm = "ADR2"
                NewCell.cellWidth = 120

            Case "納入先住所３"
                NewCell.fieldNm = "ADR3"
                NewCell.cellWidth = 120

            Case "納入先住所４"
                NewCell.fieldNm = "ADR4"
                NewCell.cellWidth = 120

            Case "納入先TEL"
                NewCell.fieldNm = "TELNO"
                NewCell.cellWidth = 100

            Case "納入先FAX"
                NewCell.fieldNm = "FAXNO"
                NewCell.cellWidth = 100

            Case "出庫日"
                NewCell.fieldNm = "HAIT_YMD"
                NewCell.cellWidth = 84
                NewCell.format = enmOutFormat.day

            Case "地区名"
                NewCell.fieldNm = "TIKU_NM"
                NewCell.cellWidth = 80

            Case "ご担当者名"
                NewCell.fieldNm = "GOTANTOU"
                NewCell.cellWidth = 150

            Case "先方注文No"
                NewCell.fieldNm = "TOKSK_TNO"
                NewCell.cellWidth = 150

            Case "摘要１"
                NewCell.fieldNm = "TEKI_NM1"
                NewCell.cellWidth = 150

            Case "摘要２"
                NewCell.fieldNm = "TEKI_NM2"
                NewCell.cellWidth = 150

            Case "件名"
                NewCell.fieldNm = "KENMEI"
                NewCell.cellWidth = 150

            Case "メモ"
                NewCell.fieldNm = "MEMO"
                NewCell.cellWidth = 150

            Case "部署"
                NewCell.fieldNm = "BUSYO_NM"
                NewCell.cellWidth = 150

            Case "インポート"
                NewCell.JpnNm = "インポート"
                NewCell.fieldNm = "IMPORT_STR"
                NewCell.cellWidth = 100

            Case "受注No"
                NewCell.fieldNm = "JYU_NO"
                NewCell.cellType = enmCellType.RightTxt
                NewCell.cellWidth = 70

            Case "行No"
                NewCell.fieldNm = "LINE_NO"
                NewCell.cellType = enmCellType.RightTxt
                NewCell.cellWidth = 54

            Case "伝区"
                NewCell.fieldNm = "DENKU_RM"
                NewCell.cellWidth = 54


            Case "商品ｺｰﾄﾞ"
                NewCell.fieldNm = "HIN_CD"
                NewCell.cellWidth = 110

            Case "品名"
                NewCell.fieldNm = "HIN_NM1"
                NewCell.cellWidth = 150


            Case "型番・規格"
                NewCell.JpnNm = gstrKIKAKU_TITLE
                NewCell.fieldNm = "KIKAKU"
                NewCell.cellWidth = 84

            Case "単価区分"
                NewCell.fieldNm = "TANKA_FL_NM"
                NewCell.cellWidth = 70

            Case "賞味期限"
                NewCell.fieldNm = "SELL_BY_YMD"
                NewCell.cellWidth = 84
                NewCell.format = enmOutFormat.day

            Case "入数"
                NewCell.fieldNm = "IRI_SUR"
                ' "入数" and "ケース" use the Kin cell type, like the amount columns, even though they
                ' hold counts.
                NewCell.cellType = enmCellType.Kin
                NewCell.cellWidth = 60

            Case "ケース"
                NewCell.fieldNm = "CASE_SUR"
                NewCell.cellType = enmCellType.Kin
                NewCell.cellWidth = 60

            Case "ｹｰｽ単位"
                NewCell.fieldNm = "CASE_TANI_NM"
                NewCell.cellWidth = 84

            Case "重単"
                NewCell.fieldNm = "JUR_TANI_NM"
                NewCell.cellWidth = 60

            Case "重量"
                NewCell.fieldNm = "JUR"
                NewCell.cellType = enmCellType.Jur
                NewCell.cellWidth = 85

            Case "倉庫"
                NewCell.fieldNm = "SOUKO_RM"
                NewCell.cellWidth = 80

            Case "数量"
                NewCell.fieldNm = "SUR"
                NewCell.cellType = enmCellType.Sur
                NewCell.cellWidth = 85

            Case "LotNo"
                NewCell.fieldNm = "LOT_NO"
                NewCell.cellWidth = 80

            Case "Lot連番"
                NewCell.fieldNm = "LOT_RENBAN"
                NewCell.cellType = enmCellType.RightTxt
                NewCell.cellWidth = 80

            Case "単位"
                NewCell.fieldNm = "TANI_NM"
                NewCell.cellWidth = 60

            Case "単価"
                NewCell.fieldNm = "TANKA"
                NewCell.cellType = enmCellType.Tnk
                NewCell.cellWidth = 85

            Case "原単価"
                NewCell.fieldNm = "GENTANKA"
                NewCell.cellType = enmCellType.Tnk
                NewCell.cellWidth = 85

            Case "原価"
                NewCell.fieldNm = "GENKA"
                NewCell.cellType = enmCellType.Kin
                NewCell.cellWidth = 85

            Case "種別"
                NewCell.fieldNm = "HIN_SYU_RM"
                NewCell.cellWidth = 60

            Case "金額"
                NewCell.fieldNm = "KIN"
                NewCell.cellType = enmCellType.Kin
                NewCell.cellWidth = 85

            Case "備考１"
                NewCell.fieldNm = "BIKOU"
                NewCell.cellWidth = 150

            Case "備考２"
                NewCell.fieldNm = "BIKOU2"
                NewCell.cellWidth = 150

            Case "ﾏｰｸ"
                NewCell.fieldNm = "CHECK_MK"
                NewCell.cellWidth = 60


            Case "粗利"
                NewCell.fieldNm = "ARARI"
                NewCell.cellType = enmCellType.Kin
                NewCell.cellWidth = 100

            Case "更新日"
                NewCell.fieldNm = "CHG_YMD"
                NewCell.cellWidth = 84


            Case "請求先ｺｰﾄﾞ"
                NewCell.fieldNm = "SEQSK_CD"
                NewCell.cellWidth = 110

            Case "請求先略名"
                NewCell.fieldNm = "SEQSK_RM"
                NewCell.cellWidth = 150

            Case "請求先名１"
                NewCell.fieldNm = "SEQSK_NM1"
                NewCell.cellWidth = 180

            Case "請求先名２"
                NewCell.fieldNm = "SEQSK_NM2"
                NewCell.cellWidth = 100


            Case "入金ｸﾞﾙｰﾌﾟ"
                NewCell.fieldNm = "NYUKIN_GRP_KBN"
                NewCell.cellWidth = 150

            ' This is the ID GetData scans for when deciding whether to build the work table and
            ' select MIKESI_KIN.
            Case "未消込額"
                NewCell.fieldNm = "MIKESI_KIN"
                NewCell.cellType = enmCellType.Kin
                NewCell.cellWidth = 85

            Case "商品分類１"
                NewCell.JpnNm = gstrHIN_BNR1
                NewCell.fieldNm = "HIN_BNR_NM1"
                NewCell.cellWidth = 100

            Case "商品分類２"
                NewCell.JpnNm = gstrHIN_BNR2
                NewCell.fieldNm = "HIN_BNR_NM2"
                NewCell.cellWidth = 100

            Case "商品分類３"
                NewCell.JpnNm = gstrHIN_BNR3
                NewCell.fieldNm = "HIN_BNR_NM3"
                NewCell.cellWidth = 100

            Case "商品分類４"
                NewCell.JpnNm = gstrHIN_BNR4
                NewCell.fieldNm = "HIN_BNR_NM4"
                NewCell.cellWidth = 100

            Case "商品分類５"
                NewCell.JpnNm = gstrHIN_BNR5
                NewCell.fieldNm = "HIN_BNR_NM5"
                NewCell.cellWidth = 100

            Case "商品分類６"
                NewCell.JpnNm = gstrHIN_BNR6
                NewCell.fieldNm = "HIN_BNR_NM6"
                NewCell.cellWidth = 100


            Case "得意先分類１"
                NewCell.fieldNm = "TOKSK_BNR_NM1"
                NewCell.cellWidth = 110

            Case "得意先分類２"
                NewCell.fieldNm = "TOKSK_BNR_NM2"
                NewCell.cellWidth = 110

            Case "得意先分類３"
                NewCell.fieldNm = "TOKSK_BNR_NM3"
                NewCell.cellWidth = 110

            Case "得意先分類４"
                NewCell.fieldNm = "TOKSK_BNR_NM4"
                NewCell.cellWidth = 110

            Case "得意先分類５"
                NewCell.fieldNm = "TOKSK_BNR_NM5"
                NewCell.cellWidth = 110

            Case "税区分"
                NewCell.fieldNm = "KAZEI_RM"
                NewCell.cellWidth = 80

            Case "税率"
                NewCell.fieldNm = "ZEIRIT"
                NewCell.cellWidth = 60
            Case ""
                NewCell.JpnNm = "　"

            Case Else
                MessageBox.Show(PI_KoumokuID & "は定義されていません")
        End Select

        Return NewCell
    End Function

    ''' <summary>
    ''' Resets m_Joken and fills it from one of the named presets: detail layouts in one-row or
    ''' two-row form, keyed first by "得意先", "商品" or "担当者", or one of the two grouped-total layouts.
    ''' Returns 0, or -255 with PO_ErrMsg for an unknown name. In that case m_Joken has already been
    ''' reset.
    ''' </summary>
    Public Function SetDefaultJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        SetDefaultJoken = -255
        Try
            PO_ErrMsg = ""

            m_Joken.Initialize()

            Select Case PI_JokenNm
                Case "得意先別売上明細表(２行形式)"
                    With m_Joken
                        ' JokenNm is set before the AddHyoji calls because AddHyoji reads
                        ' m_Joken.JokenNm to find stored widths.
                        .JokenNm = "得意先別売上明細表(２行形式)"
                        .DesignSheetNm = "得意先別売上明細表２"
                        .Key(1) = "得意先"
                        .Key(2) = "伝票No"
                        .Key(3) = ""
                        .LineCount = 2
                        ' When gunyKNSK_INIT_JIGYOU is LoginJigyou, the preset starts filtered to
                        ' gstrInpJigyou. Otherwise JigyouCd stays empty and adds no filter.
                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        ' Two-row presets add cells in row-1/row-2 pairs, so both lists grow to
                        ' the same length and stay index-aligned, as GetData's paired trim
                        ' requires. MakeCellDef("") fills an empty slot with a spacer.
                        .AddHyoji(1, MakeCellDef("得意先ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("得意先略名"))

                        .AddHyoji(1, MakeCellDef("伝票No"))
                        .AddHyoji(2, MakeCellDef("売上日"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(2, MakeCellDef(""))

                        .AddHyoji(1, MakeCellDef("伝区"))
                        .AddHyoji(2, MakeCellDef("行No"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("品名"))

                        .AddHyoji(1, MakeCellDef("倉庫"))
                        .AddHyoji(2, MakeCellDef("型番・規格"))
                        .AddHyoji(1, MakeCellDef("LotNo"))
                        .AddHyoji(2, MakeCellDef("Lot連番"))

                        .AddHyoji(1, MakeCellDef(""))
                        .AddHyoji(2, MakeCellDef("賞味期限"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(2, MakeCellDef("数量"))

                        .AddHyoji(1, MakeCellDef("原単価"))
                        .AddHyoji(2, MakeCellDef("単価"))

                        .AddHyoji(1, MakeCellDef("原価"))
                        .AddHyoji(2, MakeCellDef("金額"))

                        .AddHyoji(1, MakeCellDef("備考１"))
                        .AddHyoji(2, MakeCellDef("納入先名１"))

                        .AddHyoji(1, MakeCellDef("ケース"))
                        .AddHyoji(2, MakeCellDef("単価区分"))
                    End With
                Case "商品別売上明細表　(２行形式)"
                    With m_Joken
                        .JokenNm = "商品別売上明細表　(２行形式)"
                        .DesignSheetNm = "商品別売上明細表２"
                        .Key(1) = "商品"
                        .Key(2) = "伝票No"
                        .Key(3) = ""
                        .LineCount = 2

                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If


                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("品名"))

                        .AddHyoji(1, MakeCellDef("倉庫"))
                        .AddHyoji(2, MakeCellDef("型番・規格"))

                        .AddHyoji(1, MakeCellDef("得意先ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("得意先略名"))

                        .AddHyoji(1, MakeCellDef("伝票No"))
                        .AddHyoji(2, MakeCellDef("売上日"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(2, MakeCellDef(""))

                        .AddHyoji(1, MakeCellDef("伝区"))
                        .AddHyoji(2, MakeCellDef("行No"))
                        .AddHyoji(1, MakeCellDef("LotNo"))
                        .AddHyoji(2, MakeCellDef("Lot連番"))

                        .AddHyoji(1, MakeCellDef(""))
                        .AddHyoji(2, MakeCellDef("賞味期限"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(2, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("原単価"))
                        .AddHyoji(2, MakeCellDef("単価"))

                        .AddHyoji(1, MakeCellDef("原価"))
                        .AddHyoji(2, MakeCellDef("金額"))

                        .AddHyoji(1, MakeCellDef("備考１"))
                        .AddHyoji(2, MakeCellDef("納入先名１"))

                        .AddHyoji(1, MakeCellDef("ケース"))
                        .AddHyoji(2, MakeCellDef("単価区分"))

                    End With
                Case "担当者別売上明細表(２行形式)"
                    With m_Joken
                        .JokenNm = "担当者別売上明細表(２行形式)"
                        .DesignSheetNm = "担当者別売上明細表２"
                        .Key(1) = "担当者"
                        .Key(2) = "得意先"
                        .Key(3) = ""
                        .LineCount = 2
                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(2, MakeCellDef(""))
                        .AddHyoji(1, MakeCellDef("得意先ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("得意先略名"))
                        .AddHyoji(1, MakeCellDef("伝票No"))
                        .AddHyoji(2, MakeCellDef("売上日"))

                        .AddHyoji(1, MakeCellDef("伝区"))
                        .AddHyoji(2, MakeCellDef("行No"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("品名"))
                        .AddHyoji(1, MakeCellDef("倉庫"))
                        .AddHyoji(2, MakeCellDef("型番・規格"))
                        .AddHyoji(1, MakeCellDef("LotNo"))
                        .AddHyoji(2, MakeCellDef("Lot連番"))
                        .AddHyoji(1, MakeCellDef(""))
                        .AddHyoji(2, MakeCellDef("賞味期限"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(2, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("原単価"))
                        .AddHyoji(2, MakeCellDef("単価"))

                        .AddHyoji(1, MakeCellDef("原価"))
                        .AddHyoji(2, MakeCellDef("金額"))

                        .AddHyoji(1, MakeCellDef("備考１"))
                        .AddHyoji(2, MakeCellDef("納入先名１"))

                        .AddHyoji(1, MakeCellDef("ケース"))
                        .AddHyoji(2, MakeCellDef("単価区分"))

                    End With


                Case "得意先別売上明細表(１行形式)"
                    With m_Joken
                        .JokenNm = "得意先別売上明細表(１行形式)"
                        .DesignSheetNm = "得意先別売上明細表１"
                        .Key(1) = "得意先"
                        .Key(2) = "伝票No"
                        .Key(3) = ""
                        ' One-row presets fill only Hyoji_1 and leave Hyoji_2 empty.
                        .LineCount = 1
                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("得意先ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("得意先略名"))

                        .AddHyoji(1, MakeCellDef("伝票No"))
                        .AddHyoji(1, MakeCellDef("売上日"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("品名"))
                        .AddHyoji(1, MakeCellDef("型番・規格"))
                        .AddHyoji(1, MakeCellDef("LotNo"))
                        .AddHyoji(1, MakeCellDef("Lot連番"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(1, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("金額"))
                    End With
                Case "商品別売上明細表　(１行形式)"
                    With m_Joken
                        .JokenNm = "商品別売上明細表　(１行形式)"
                        .DesignSheetNm = "商品別売上明細表１"
                        .Key(1) = "商品"
                        .Key(2) = "伝票No"
                        .Key(3) = ""
                        .LineCount = 1
                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("品名"))
                        .AddHyoji(1, MakeCellDef("型番・規格"))

                        .AddHyoji(1, MakeCellDef("伝票No"))
                        .AddHyoji(1, MakeCellDef("売上日"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("得意先ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("得意先略名"))
                        .AddHyoji(1, MakeCellDef("LotNo"))
                        .AddHyoji(1, MakeCellDef("Lot連番"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(1, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("金額"))
                    End With
                Case "担当者別売上明細表(１行形式)"
                    With m_Joken
                        .JokenNm = "担当者別売上明細表(１行形式)"
                        .DesignSheetNm = "担当者別売上明細表１"
                        .Key(1) = "担当者"
                        .Key(2) = "得意先"
                        .Key(3) = ""
                        .LineCount = 1
                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("得意先ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("得意先略名"))
                        .AddHyoji(1, MakeCellDef("伝票No"))
                        .AddHyoji(1, MakeCellDef("売上日"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("品名"))
                        .AddHyoji(1, MakeCellDef("型番・規格"))
                        .AddHyoji(1, MakeCellDef("LotNo"))
                        .AddHyoji(1, MakeCellDef("Lot連番"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(1, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("金額"))
                    End With
                Case "売上合計表"
                    With m_Joken
                        .JokenNm = "売上合計表"
                        .DesignSheetNm = "売上合計表"
                        .Key(1) = "得意先"
                        .Key(2) = "商品"
                        .Key(3) = ""
                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        ' Grouped presets add no display cells. gokei with ZeiKomi off makes
                        ' TARGET_KIN the ZEIOFF sum, with no TARGET_ZEI column.
                        .SyukeiGokei = enmSyukei.gokei
                        .ZeiKomi = False

                    End With
                Case "売上合計表(消費税集計)"
                    With m_Joken
                        .JokenNm = "売上合計表(消費税集計)"
                        .DesignSheetNm = "売上合計表(消費税集計)"
                        .Key(1) = "税区分"
                        .Key(2) = "税率"
                        .Key(3) = ""
                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        ' gokei_zei with ZeiKomi on and Denpyo gives TARGET_KIN as the ZEIOFF sum
                        ' and TARGET_ZEI as the IKKATUZEI sum, grouped by the KAZEI_CD and ZEIRIT
                        ' keys.
                        .SyukeiGokei = enmSyukei.gokei_zei
                        .ZeiKomi = True
                        .ZeiSyutuHou = genmZeiSansyutu.Denpyo

                    End With

                Case Else
                    PO_ErrMsg = "指定されたデフォルト条件はありません"
                    GoTo Exit_Function
            End Select

            SetDefaultJoken = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name
        End Try

Exit_Function:
    End Function

    ''' <summary>
    ''' Fills the three sort-level combos with the same labels, which must match the Case labels in
    ''' GetData and MakeGokeiSQL. Levels 2 and 3 get a leading blank entry so they can be left
    ''' unset; level 1 has none. SelectedIndex 0 therefore picks "得意先" for level 1 and the blank for
    ''' the other two. Errors are shown in a message box rather than returned.
    ''' </summary>
    Public Sub SetSortCombo(ByRef PO_Combo1 As Ctl_GcColorCombo, ByRef PO_Combo2 As Ctl_GcColorCombo, ByRef PO_Combo3 As Ctl_GcColorCombo)
        Dim ErrMsg As String = ""
        Try
            Dim cmb As Ctl_GcColorCombo
            For i As Integer = 1 To 3
                Select Case i
                    Case 1
                        cmb = PO_Combo1
                    Case 2
                        cmb = PO_Combo2
                    Case Else
                        cmb = PO_Combo3
                End Select
                With cmb
                    .Items.Clear()


                    If i <> 1 Then
                        .AddList("", "")
                    End If
                    .AddList("得意先", "得意先")
                    .AddList("倉庫", "倉庫")
                    .AddList("商品", "商品")
                    .AddList("売上日", "売上日")
                    .AddList("請求締日", "請求締日")
                    ' "納入先" is offered only when gkinoURI_USE_NOUNYUSAKI is set, so the positions
                    ' of the entries after it depend on that setting.
                    If gkinoURI_USE_NOUNYUSAKI Then .AddList("納入先", "納入先")
                    .AddList("伝票No", "伝票No")
                    .AddList("担当者", "担当者")
                    .AddList("入金ｸﾞﾙｰﾌﾟ", "入金ｸﾞﾙｰﾌﾟ")
                    .AddList("LotNo", "LotNo")
                    .AddList("Lot連番", "Lot連番")
                    .AddList("商品カナ名", "商品カナ名")
                    .AddList(gstrHIN_BNR1, gstrHIN_BNR1)
                    .AddList(gstrHIN_BNR2, gstrHIN_BNR2)
                    .AddList(gstrHIN_BNR3, gstrHIN_BNR3)
                    .AddList(gstrHIN_BNR4, gstrHIN_BNR4)
                    .AddList(gstrHIN_BNR5, gstrHIN_BNR5)
                    .AddList(gstrHIN_BNR6, gstrHIN_BNR6)
                    .AddList("得意先分類１", "得意先分類１")
                    .AddList("得意先分類２", "得意先分類２")
                    .AddList("得意先分類３", "得意先分類３")
                    .AddList("得意先分類４", "得意先分類４")
                    .AddList("得意先分類５", "得意先分類５")
                    .AddList("税区分", "税区分")
                    .AddList("税率", "税率")
                End With
            Next
            PO_Combo1.SelectedIndex = 0
            PO_Combo2.SelectedIndex = 0
            PO_Combo3.SelectedIndex = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name
        Finally
            If ErrMsg <> "" Then
                MessageBox.Show(ErrMsg, "売上明細表", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns line rows for the user's column choice in gusrFK12_ColSelect and sort choice in
    ''' gintFK12_SortCol and gstrFK12_SortType, filtered by MakeJokenSQL(False). It uses its own
    ''' join list: most of MakeJoinTblSQL's aliases plus BK, JG and JH, and no KZ. The SqlColNm
    ''' expressions can therefore refer to those aliases. Returns 0, or -255 with PO_ErrMsg.
    ''' </summary>
    Public Function GetExportData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        Dim SQLSTR As New StringBuilder
        Dim RetVal As Integer = -255

        Try
            PO_ErrMsg = ""

            Dim ColNmStr As String = ""
            ' Joins every SqlColNm with ", ". The list is written after "B.DATA_NO, B.LINE_NO, ",
            ' so at least one column must be chosen.
            For i As Integer = 0 To UBound(gusrFK12_ColSelect)
                If ColNmStr <> "" Then
                    ColNmStr &= ", "
                End If
                ColNmStr &= gusrFK12_ColSelect(i).SqlColNm
            Next

            ' Substring test on the combined column text: any chosen column that mentions
            ' MIKESI_KIN, or a clearing-state filter, triggers the work table build and the
            ' KESI join.
            If ColNmStr.IndexOf("MIKESI_KIN") >= 0 OrElse m_Joken.KesiAll = False OrElse m_Joken.KesiZan = False Then
                If MakeWkTbl_Kesi(PO_ErrMsg) < 0 Then
                    GoTo Exit_Function
                End If
            End If


            ' DISTINCT removes repeats produced by the joins. B.DATA_NO and B.LINE_NO are always
            ' selected, so distinct lines stay separate.
            SQLSTR.AppendLine("SELECT DISTINCT ")

            SQLSTR.AppendLine(" B.DATA_NO, B.LINE_NO, ")
            SQLSTR.AppendLine(ColNmStr)

            SQLSTR.AppendLine("FROM ")
            SQLSTR.AppendLine("D11_URI_HD AS H ")

            SQLSTR.AppendLine("INNER JOIN D12_URI_BD AS B ON " &
                              " B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQLSTR.AppendLine("INNER JOIN M32_TOKSK AS TK ON " &
                              " TK.TOKSK_CD = H.TOKSK_CD AND TK.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQLSTR.AppendLine("LEFT JOIN M32_TOKSK AS SEQ ON " &
                              " SEQ.TOKSK_CD = H.SEQSK_CD AND SEQ.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQLSTR.AppendLine("INNER JOIN C06_DENKU AS DN ON " &
                              " DN.DENKU_CD = B.DENKU_CD AND DN.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQLSTR.AppendLine("LEFT JOIN M33_NOUNYUSAKI AS NN ON NN.NOUNYU_CD = H.NOUNYU_CD AND NN.KAISYA_CD = '" & gstrKaiCd & "' ")
            SQLSTR.AppendLine("LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
            SQLSTR.AppendLine("LEFT JOIN M28_BUKA AS BK ON BK.BUKA_CD = H.BUKA_CD AND BK.KAISYA_CD = '" & gstrKaiCd & "' ")
            SQLSTR.AppendLine("LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = H.JIGYOU_CD AND JG.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQLSTR.AppendLine("LEFT JOIN M27_TIKU AS TI ON " &
                              " TI.TIKU_CD = H.TIKU_CD AND TI.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQLSTR.AppendLine("LEFT JOIN M62_HIN_SYU AS HNS ON " &
                              " HNS.HIN_SYU_CD = B.HIN_SYU_CD AND HNS.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQLSTR.AppendLine("LEFT JOIN M50_SOUKO AS SO ON " &
                              " SO.SOUKO_CD = B.SOUKO_CD AND SO.KAISYA_CD = '" & gstrKaiCd & "' ")

            SQLSTR.AppendLine("LEFT JOIN M52_HIN AS HN ON " &
                              " HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")

            For i As Integer = 1 To 6
                SQLSTR.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB" & i & " ON " &
                                  " HNB" & i & ".HIN_BNR_KBN = '" & i & "' AND " &
                                  " HNB" & i & ".HIN_BNR_CD = HN.HIN_BNR_CD" & i & " AND HNB" & i & ".KAISYA_CD = '" & gstrKaiCd & "' ")
            Next

            For i As Integer = 1 To 5
                SQLSTR.AppendLine("LEFT JOIN M31_TOKSK_BNR AS TKB" & i & " ON " &
                                  " TKB" & i & ".TOKSK_BNR_KBN = '" & i & "' AND " &
                                  " TKB" & i & ".TOKSK_BNR_CD = TK.TOKSK_BNR_CD" & i & " AND TKB" & i & ".KAISYA_CD = '" & gstrKaiCd & "' ")
            Next

            SQLSTR.AppendLine("LEFT JOIN M29_TANTO AS TokTN ON " &
                              " TokTN.TAN_CD = TK.EIG_TNT_CD AND TokTN.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' JH joins the header's JDATA_NO and exists only for the chosen columns; the WHERE
            ' never refers to it.
            SQLSTR.AppendLine("LEFT JOIN D06_JYU_HD AS JH ON " &
                              " JH.JDATA_NO = H.JDATA_NO AND JH.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' Same test as the work-table build above, so KESI is defined exactly when the table
            ' was rebuilt, and always when MakeJokenSQL(False) adds a MIKESI_KIN condition.
            If ColNmStr.IndexOf("MIKESI_KIN") >= 0 OrElse m_Joken.KesiAll = False OrElse m_Joken.KesiZan = False Then
                SQLSTR.AppendLine("LEFT JOIN WLU01_URI_MIKESI AS KESI ON " &
                                  " KESI.DATA_NO = B.DATA_NO AND KESI.MEI_SEQ = B.MEI_SEQ AND " &
                                  " KESI.TANID = '" & gstrTanmatu & "' AND KESI.KAISYA_CD = '" & gstrKaiCd & "' ")
            End If

            SQLSTR.AppendLine("WHERE " & MakeJokenSQL(False))

            SQLSTR.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' The user's sort columns come first, each followed by ", ". B.DATA_NO follows, then
            ' B.LINE_NO unless a user column is exactly B.LINE_NO after Trim. Example: columns
            ' {"H.TOKSK_CD", "", ""} with type "DESC" give ORDER BY H.TOKSK_CD DESC, B.DATA_NO ASC
            ' , B.LINE_NO ASC.
            SQLSTR.AppendLine("ORDER BY ")
            For i As Integer = 0 To 2
                If gintFK12_SortCol(i) <> "" Then
                    SQLSTR.AppendLine(gintFK12_SortCol(i) & " " & gstrFK12_SortType(i) & ", ")
                End If
            Next
            SQLSTR.AppendLine(" B.DATA_NO ASC ")
            If Trim(gintFK12_SortCol(0)) <> "B.LINE_NO" And Trim(gintFK12_SortCol(1)) <> "B.LINE_NO" And Trim(gintFK12_SortCol(2)) <> "B.LINE_NO" Then
                SQLSTR.AppendLine(" , B.LINE_NO ASC")
            End If

            If gcnnMain.ExecuteAdapter(SQLSTR.ToString, PO_ds, "") < 0 Then
                PO_ErrMsg = "売上データの読み込みに失敗しました"
                GoTo Exit_Function
            End If

            RetVal = 0

        Catch ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetMethod().ReflectedType.ToString() & vbCrLf & st.GetMethod().Name

        Finally

        End Try

Exit_Function:
        GetExportData = RetVal

    End Function

    ''' <summary>
    ''' Running totals for one open group in SetOtherValue: the group's key codes and names, plus
    ''' the sums of SUR, TARGET_KIN, ZEIOFF and GEN_ZEIOFF, and of TARGET_ZEI in gokei_zei mode.
    ''' Fields declared with Dim in a Structure are Public, which lets SetOtherValue read them when
    ''' it appends the final rows.
    ''' </summary>
    Public Structure GoukeiStruct

        Dim Key1Cd As String
        Dim Key1Nm As String
        Dim Key2Cd As String
        Dim Key2Nm As String
        Dim Key3Cd As String
        Dim Key3Nm As String
        Dim Sur As Decimal
        Dim Kin As Decimal
        Dim Zeioff As Decimal
        Dim GenZeioff As Decimal
        Dim Zei As Decimal

        ''' <summary>
        ''' Opens a new group: stores the keys that identify it and zeroes every sum. Called with no
        ''' arguments, it gives blank keys.
        ''' </summary>
        Public Sub Initialize(Optional ByVal PI_Key1Cd As String = "",
                              Optional ByVal PI_Key1Nm As String = "",
                              Optional ByVal PI_Key2Cd As String = "",
                              Optional ByVal PI_Key2Nm As String = "",
                              Optional ByVal PI_Key3Cd As String = "",
                              Optional ByVal PI_Key3Nm As String = "")

            Key1Cd = PI_Key1Cd
            Key1Nm = PI_Key1Nm
            Key2Cd = PI_Key2Cd
            Key2Nm = PI_Key2Nm
            Key3Cd = PI_Key3Cd
            Key3Nm = PI_Key3Nm

            Sur = New Decimal()
            Kin = New Decimal()
            Zeioff = New Decimal()
            GenZeioff = New Decimal()
            Zei = New Decimal()
        End Sub

        ''' <summary>
        ''' Adds one query row into the sums. TARGET_ZEI is read only in gokei_zei mode, because the
        ''' gokei query has no such column.
        ''' </summary>
        Public Sub SetValueFromDataRow(ByRef PI_DataRow As DataRow)

            Sur += PI_DataRow("SUR")
            Kin += PI_DataRow("TARGET_KIN")

            If m_Joken.SyukeiGokei = enmSyukei.gokei_zei Then
                Zei += PI_DataRow("TARGET_ZEI")
            End If


            Zeioff += PI_DataRow("ZEIOFF")
            GenZeioff += PI_DataRow("GEN_ZEIOFF")
        End Sub

        ''' <summary>
        ''' Fills a new row as a subtotal: KEY_KEI_FL 1, this group's keys, "計" in the name column
        ''' of level PI_KeyNo, the sums and the margin. For example, Zeioff 8000 and GenZeioff 6000
        ''' give ARARI 2000 and ARARI_RITU "25%". ZEIOFF and GEN_ZEIOFF are left empty, since
        ''' SetOtherValue removes those columns later.
        ''' </summary>
        Public Sub SetDataRow(ByVal PI_KeyNo As Integer, ByRef PO_DataRow As DataRow)
            PO_DataRow("KEY_KEI_FL") = 1
            PO_DataRow("KEY1_CD") = Key1Cd
            PO_DataRow("KEY1_NM") = Key1Nm
            PO_DataRow("KEY2_CD") = Key2Cd
            PO_DataRow("KEY2_NM") = Key2Nm
            PO_DataRow("KEY3_CD") = Key3Cd
            PO_DataRow("KEY3_NM") = Key3Nm

            Select Case PI_KeyNo
                Case 1
                    PO_DataRow("KEY1_NM") = "計"
                Case 2
                    PO_DataRow("KEY2_NM") = "計"
                Case 3
                    PO_DataRow("KEY3_NM") = "計"
            End Select

            PO_DataRow("SUR") = Sur
            PO_DataRow("TARGET_KIN") = Kin
            PO_DataRow("ARARI") = Decimal.Subtract(Zeioff, GenZeioff)
            PO_DataRow("ARARI_RITU") = CalcArariRituStr(Zeioff, GenZeioff)
            If m_Joken.SyukeiGokei = enmSyukei.gokei_zei Then
                PO_DataRow("TARGET_ZEI") = Zei
            End If

        End Sub
    End Structure

End Module

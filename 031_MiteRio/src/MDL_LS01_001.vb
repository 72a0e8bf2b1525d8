Option Explicit On
Imports System.Data.SqlClient
Imports Com
Imports GrapeCity.Win.Editors
Imports VBReportWinForm
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports GrapeCity.Win.InputMan
Imports GrapeCity.Win.InputMan.Primitives
Imports GrapeCity.Win.InputMan.Validation
''' <summary>
''' Builds and runs the SQL for an order detail listing and its grouped totals listing, all driven
''' by the shared condition variable m_Joken. GetData and MakeGokeiSQL take their FROM clause from
''' MakeJoinTblSQL and their filters from MakeJokenSQL, then close its trailing "AND " with a
''' company test. When outstanding quantities are needed, MakeWkTbl_Nyuuka first rebuilds this
''' terminal's receipt totals, which those queries join as NYUUKA, and SetOtherValue adds subtotal
''' rows to the totals listing. Presets come from SetDefaultJoken or from C15_UNYO through
''' SaveUserJoken and SetUserJoken, with columns rebuilt by MakeCellDef and AddHyoji.
''' </summary>
Module MDL_LS01_001
    ''' <summary>
    ''' 生産No（PH.DEN_NO）の生産伝票：発注明細と同じ受注明細の生産（商品振替）ヘッダ。生産Noの条件と「生産No-行No」の列が読む。
    ''' </summary>
    Private Const C_JOIN_PH As String = "LEFT JOIN D61_PRD_HD AS PH ON PH.JDATA_NO = B.JDATA_NO AND PH.JMEI_SEQ = B.JMEI_SEQ AND B.JDATA_NO <> 0 AND PH.KAISYA_CD = H.KAISYA_CD "
    ''' <summary>
    ''' Running totals for one control-break level of the totals listing. It is a Structure, so
    ''' assigning it to another variable copies the totals. SetOtherValue keeps one variable per
    ''' level and calls these methods on it directly.
    ''' </summary>
    Public Structure GoukeiStruct
        ''' <summary>
        ''' These are the codes and names of the group being summed. SetDataRow copies all six into
        ''' the subtotal row, so levels the group does not cover must hold empty strings, which
        ''' Initialize's defaults provide.
        ''' </summary>
        Public Key1Cd As String
        Public Key1Nm As String
        Public Key2Cd As String
        Public Key2Nm As String
        Public Key3Cd As String
        Public Key3Nm As String
        ''' <summary>
        ''' Sur accumulates the SUR column and Kin the TARGET_KIN column of MakeGokeiSQL's grouped
        ''' rows. Both are Decimal, so quantities and amounts are summed without binary rounding.
        ''' </summary>
        Public Sur As Decimal
        Public Kin As Decimal
        ''' <summary>
        ''' Starts a new group: the given codes and names replace the old ones and both totals go
        ''' back to zero. SetOtherValue passes only the levels the group covers, so the deeper
        ''' levels fall back to "".
        ''' </summary>
        Public Sub Initialize(Optional ByVal PI_Key1Cd As String = "",
                              Optional PI_Key1Nm As String = "",
                              Optional PI_Key2Cd As String = "",
                              Optional PI_Key2Nm As String = "",
                              Optional PI_Key3Cd As String = "",
                              Optional PI_Key3Nm As String = "")
            Key1Cd = PI_Key1Cd
            Key1Nm = PI_Key1Nm
            Key2Cd = PI_Key2Cd
            Key2Nm = PI_Key2Nm
            Key3Cd = PI_Key3Cd
            Key3Nm = PI_Key3Nm
            Sur = 0
            Kin = 0
        End Sub
        ''' <summary>
        ''' Each call adds to the totals and never replaces them, so passing the same row twice
        ''' counts it twice.
        ''' </summary>
        Public Sub SetValueFromDataRow(ByRef PI_DataRow As DataRow)

            ' CDec throws on DBNull, so SUR and TARGET_KIN must be non-null in every row passed
            ' in.
            Sur += CDec(PI_DataRow("SUR"))
            Kin += CDec(PI_DataRow("TARGET_KIN"))
        End Sub
        ''' <summary>
        ''' Fills a subtotal row. KEY_KEI_FL 1 marks it as a total, and the name column at level
        ''' PI_KeyNo is replaced by 計. Any other PI_KeyNo leaves the names as stored.
        ''' </summary>
        Public Sub SetDataRow(ByVal PI_KeyNo As Integer, ByRef PO_DataRow As DataRow)
            ' This column and the others written below must exist in PO_DataRow's table, which
            ' MakeGokeiSQL's select list provides.
            PO_DataRow("KEY_KEI_FL") = 1
            PO_DataRow("KEY1_CD") = Key1Cd
            PO_DataRow("KEY1_NM") = Key1Nm
            PO_DataRow("KEY2_CD") = Key2Cd
            PO_DataRow("KEY2_NM") = Key2Nm
            PO_DataRow("KEY3_CD") = Key3Cd
            PO_DataRow("KEY3_NM") = Key3Nm
            ' Example: a level-2 subtotal for supplier A and item x keeps KEY1_NM as A's name and
            ' writes 計 into KEY2_NM. KEY3_CD and KEY3_NM stay empty because Initialize received no
            ' third level.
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

        End Sub
    End Structure

    ''' <summary>
    ''' MakeCellDef sets day for the 発注日, 納期 and 明細納期 columns, and CellDef.Initialize leaves every
    ''' other column at none.
    ''' </summary>
    Public Enum enmOutFormat
        none
        day
    End Enum
    ''' <summary>
    ''' All adds no condition. Zan keeps lines not fully received and also switches on the
    ''' outstanding-quantity work table, and Sumi keeps only fully received lines. SaveUserJoken
    ''' stores the value as its integer text and SetUserJoken maps it back, so reordering the
    ''' members would change what saved presets mean.
    ''' </summary>
    Public Enum enmJokenNouhin
        [All]
        Zan
        Sumi
    End Enum
    Public Enum enmJokenTorihiki
        [All]
        Kake
        Cash
        Mae
    End Enum
    ''' <summary>
    ''' One display column. pt.X is its position within its row and pt.Y is 0 for the first row or 1
    ''' for the second; AddHyoji sets both. fieldNm names the result column it reads.
    ''' </summary>
    Public Structure CellDef
        Public pt As Point
        Public ID As String
        Public JpnNm As String
        Public fieldNm As String
        ''' <summary>
        ''' MakeCellDef sets this per column ID, and LeftTxt is the default from Initialize.
        ''' </summary>
        Public cellType As enmCellType
        ''' <summary>
        ''' Initialize gives 50, and MakeCellDef overrides it per ID. AddHyoji may then replace it
        ''' with a saved width for row-1 columns after the first.
        ''' </summary>
        Public cellWidth As Integer
        Public format As enmOutFormat
        Public Sub Initialize()
            pt = New Point(0, 0)
            ID = ""
            ' The default heading is a half-width space rather than "", so a default CellDef is
            ' not taken as blank by GetData's trimming.
            JpnNm = " "
            fieldNm = ""
            cellType = enmCellType.LeftTxt
            cellWidth = 50
            format = enmOutFormat.none
        End Sub

    End Structure
    ''' <summary>
    ''' MakeCellDef uses the three Txt members for text alignment and Sur, Jur and Tnk for the SUR,
    ''' JUR and TANKA fields. Kin goes to KIN and also to the 入数 and ケース columns.
    ''' </summary>
    Public Enum enmCellType
        LeftTxt
        RightTxt
        CenterTxt
        Sur
        Jur
        Tnk
        Kin
    End Enum
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="PO_ds"></param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        ' Loads the detail listing into PO_ds for the current m_Joken. Returns 0 on success, or
        ' -255 with PO_ErrMsg set. The call also changes m_Joken: it sets NeedZanSyukei, trims the
        ' display columns and fills ColNm_Key and ColNm_KeyRm.
        Dim strSql As New System.Text.StringBuilder
        ' The result stays -255 unless the query finishes, because each Exit Try jumps straight to
        ' the Return.
        Dim li_Ret As Integer = -255
        Try
            PO_ErrMsg = ""
            Dim i As Integer
            ' NeedZanSyukei must be settled before MakeWkTbl_Nyuuka and MakeJoinTblSQL run. It
            ' decides whether the work table is rebuilt and whether it is joined, and the ZAN_SUR
            ' column below reads from that join.
            m_Joken.NeedZanSyukei = False
            If m_Joken.NouhinState = enmJokenNouhin.Zan Then
                m_Joken.NeedZanSyukei = True
            Else
                ' Outstanding quantity is also needed when the 発注残 column is shown in either row,
                ' even without the 残 filter. The match is on CellDef.ID, not on the heading.
                For i = 0 To m_Joken.Hyoji_1.Count - 1
                    If m_Joken.Hyoji_1(i).ID = "発注残" Then
                        m_Joken.NeedZanSyukei = True
                        Exit For
                    End If
                Next
                If Not m_Joken.NeedZanSyukei Then
                    For i = 0 To m_Joken.Hyoji_2.Count - 1
                        If m_Joken.Hyoji_2(i).ID = "発注残" Then
                            m_Joken.NeedZanSyukei = True
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Trailing columns with an empty heading are dropped, working back from the last one
            ' and stopping at the first column that is not blank. In the two-line layout a
            ' position counts as blank only when both rows are blank there, and both rows lose it
            ' together. Spacer columns from MakeCellDef("") have a full-width-space heading, so
            ' they are kept.
            If m_Joken.Hyoji_1.Count > 0 Then
                ' Example with one-line output and headings 発注No, 品名, "", "": indexes 3 and 2 are
                ' removed, the loop reaches 品名 at index 1 and stops, and two columns remain. When
                ' the last heading is filled nothing is removed, and Hyoji_2 is then not cleared
                ' either.
                i = m_Joken.Hyoji_1.Count - 1
                Do While i >= 0
                    If m_Joken.LineCount = 1 Then
                        If m_Joken.Hyoji_1(i).JpnNm = "" Then
                            m_Joken.Hyoji_1.RemoveAt(i)
                            ' With one-line output the second row is not used, so it is emptied
                            ' here.
                            m_Joken.Hyoji_2.Clear()
                            ' After RemoveAt, the next index to test is the one just before, which
                            ' is now the last element.
                            i -= 1
                            Continue Do
                        End If
                    Else
                        ' This reads Hyoji_2 at every index of Hyoji_1, so the two-line layout
                        ' expects both lists to have the same length.
                        If m_Joken.Hyoji_1(i).JpnNm = "" And m_Joken.Hyoji_2(i).JpnNm = "" Then
                            m_Joken.Hyoji_1.RemoveAt(i)
                            m_Joken.Hyoji_2.RemoveAt(i)
                            i -= 1
                            Continue Do
                        End If
                    End If

                    Exit Do
                Loop
            End If

            ' The rebuild filters with MakeJokenSQL on the same m_Joken, so the work table covers
            ' the lines this query will return. On failure PO_ErrMsg keeps MakeWkTbl_Nyuuka's
            ' message and -255 is returned without running the listing.
            If m_Joken.NeedZanSyukei Then
                If MakeWkTbl_Nyuuka(PO_ErrMsg) < 0 Then
                    Exit Try
                End If
            End If
            ' The select list is fixed. The display columns in Hyoji_1 and Hyoji_2 only choose
            ' which of these result columns are read, through CellDef.fieldNm.
            strSql.AppendLine("SELECT ")

            strSql.AppendLine(" H.HDATA_NO, H.HTU_NO, H.DEN_YMD, H.NOUKI_YMD, ")
            strSql.AppendLine(" H.SIRSK_CD, H.TAN_CD,  ")
            strSql.AppendLine(" H.CHOKUSO_CD, H.POST_NO, H.CHOKUSO_NM1, H.CHOKUSO_NM2, H.ADR1, H.ADR2, H.TELNO, H.FAXNO, ")
            strSql.AppendLine(" H.GOTANTOU, H.TEKI_NM1, H.TEKI_NM2, H.KENMEI, H.MEMO, ")
            ' GENKAKE_FL 2 shows 現金 and 3 shows 前払. Any other value, NULL included, falls to ELSE
            ' and shows 掛. The trade filters in MakeJokenSQL test the same flag values.
            strSql.AppendLine(" (CASE H.GENKAKE_FL " &
                                "WHEN 2 THEN '現金' " &
                                "WHEN 3 THEN '前払' ELSE '掛' " &
                                "END) AS  GENKAKE_NM, ")
            ' The line's own due date is aliased MEI_NOUKI_YMD so it does not clash with the
            ' header's NOUKI_YMD. The 明細納期 key and column read this alias.
            strSql.AppendLine(" B.LINE_NO, B.HIN_CD, B.HIN_NM1, B.KIKAKU, B.NOUKI_YMD AS MEI_NOUKI_YMD, ")
            strSql.AppendLine(" B.IRI_SUR, B.CASE_SUR, ")
            ' NYUUKA_FL 0 shows 未入荷 and 2 shows 一部. A value of 1, or any other value including
            ' NULL, shows 全入荷. The 残 and 済 filters in MakeJokenSQL compare this flag with 1 only.
            strSql.AppendLine(" (CASE B.NYUUKA_FL " &
                                "WHEN 0 THEN '未入荷' " &
                                "WHEN 2 THEN '一部' " &
                                "ELSE '全入荷' " &
                                "END) AS  NYUUKA_FL, ")
            strSql.AppendLine(" B.SOUKO_CD, B.SUR,B.JUR, B.TANI_NM, B.HIN_SYU_CD, ")
            strSql.AppendLine(" B.TANKA, B.BIKOU, ")
            strSql.AppendLine(" B.BIKOU2, ")
            ' TANKA_FL 0, 1 and 2 show 数量, ケース and 重量. Any other value shows an empty string.
            strSql.AppendLine(" CASE B.TANKA_FL " &
                                "WHEN 0 THEN '数量' " & "WHEN 1 THEN 'ケース' " & "WHEN 2" & " THEN " & "'重量'　" & " ELSE '' END AS TANKAFL_NM,")
            ' Only CHECK_MK 1 gets the ○ mark, while the マーク filter in MakeJokenSQL compares the
            ' raw number.
            strSql.AppendLine(" (CASE B.CHECK_MK WHEN 1 THEN '○' ELSE '' END) AS CHECK_MK, ")
            ' Style 111 formats the date as yyyy/mm/dd.
            strSql.AppendLine(" CONVERT(VARCHAR,B.CHG_YMD,111) AS CHG_YMD, ")
            ' In tax-included mode the amount is B.KIN as stored when TAX_PROC_FL is 2. Otherwise
            ' it is the tax-excluded amount plus IKKATUZEI; for example, ZEIOFF 1000 and IKKATUZEI
            ' 80 give 1080.
            If m_Joken.ZeiKomi Then
                strSql.AppendLine("CASE H.TAX_PROC_FL WHEN 2 THEN B.KIN ELSE" & _
                                  " (B.ZEIOFF+B.IKKATUZEI) END AS KIN,")
            Else
                ' In tax-excluded mode the amount is the line's ZEIOFF alone. In this mode
                ' MakeJoinTblSQL keeps only ZEIDEN_FL 0 slip classes, and MakeJokenSQL drops
                ' ZEIDEN_FL 1.
                strSql.AppendLine(" (B.ZEIOFF) AS KIN, ")
            End If
            ' Outstanding quantity is the ordered quantity minus the summed receipts from the work
            ' table. A line with no receipt has no work-table row, so ISNULL leaves the full
            ' quantity. Example: SUR 10 with 4 received gives 6; SUR 10 with nothing received
            ' gives 10.
            If m_Joken.NeedZanSyukei Then
                strSql.AppendLine(" (B.SUR - ISNULL(NYUUKA.SIR_SUR, 0)) AS ZAN_SUR,")
            End If

            strSql.AppendLine(" B.KAZEI_CD, ")
            ' Example: JYU_NO 'J10' with JB.LINE_NO 7 gives 'J10-007'. When JB has no matching
            ' row, IsNull yields '' and RIGHT('000', 3) gives 'J10-000'. An empty or NULL JYU_NO
            ' falls to ELSE and gives ''.
            strSql.AppendLine(" (CASE WHEN B.JYU_NO <> '' THEN B.JYU_NO + '-' + RIGHT('000' + IsNull(CONVERT(VARCHAR(3), JB.LINE_NO), '') , 3) ELSE '' END) AS JYU_NO_LINE_NO, ")
            ' Here the whole concatenation sits inside ISNULL, so a missing PH or JB row makes it
            ' NULL and then ''. Example: DEN_NO 55 with JB.LINE_NO 3 gives '55-003'. The line
            ' number comes from the order-received line JB, not from B.
            strSql.AppendLine(" ISNULL(CAST(PH.DEN_NO AS varchar) + '-' + RIGHT('000' + CONVERT(VARCHAR(3), JB.LINE_NO), 3), '') AS PRD_NO_LINE_NO, ")

            ' IMPORT_FL 1 shows 伝票ｲﾝﾎﾟｰﾄ, and any other value shows ''.
            strSql.AppendLine(" (CASE WHEN H.IMPORT_FL = 1 THEN '伝票ｲﾝﾎﾟｰﾄ' ELSE '' END) AS IMPORT_STR, ")


            ' SK is an inner join, so SIRSK_RM needs no ISNULL fallback. The two name columns come
            ' from the order header, not the supplier master.
            strSql.AppendLine(" SK.SIRSK_RM, H.SIRSK_NM1, H.SIRSK_NM2, ")
            ' Missing master names come back as a single space rather than NULL.
            strSql.AppendLine(" ISNULL(SK.SIHSK_CD, ' ') AS SIHSK_CD,")
            strSql.AppendLine(" ISNULL(TN.TAN_RM, ' ') AS TAN_RM,")
            strSql.AppendLine(" ISNULL(SEQ.SIRSK_RM, ' ') AS SIHSK_RM,")
            strSql.AppendLine(" ISNULL(SEQ.SIRSK_NM1, ' ') AS SIHSK_NM1,")
            strSql.AppendLine(" ISNULL(SEQ.SIRSK_NM2, ' ') AS SIHSK_NM2,")
            strSql.AppendLine(" ISNULL(CS.CHOKUSO_RM, ' ') AS CHOKUSO_RM,")
            strSql.AppendLine(" ISNULL(TI.TIKU_NM, ' ') AS TIKU_NM,")
            strSql.AppendLine(" ISNULL(SO.SOUKO_RM, ' ') AS SOUKO_RM,")
            ' DN is an inner join too, so these two columns come back without a fallback.
            strSql.AppendLine(" DN.DENKU_RM, DN.ZEIDEN_FL, ")
            ' HIN_KM is also the column the 商品カナ名 key sorts on.
            strSql.AppendLine(" ISNULL(HN.HIN_KM, ' ') AS HIN_KM,")
            strSql.AppendLine(" ISNULL(HN.HIN_RM, ' ') AS HIN_RM,")
            strSql.AppendLine(" ISNULL(HN.JUR_TANI_NM, ' ') AS JUR_TANI_NM,")
            strSql.AppendLine(" ISNULL(HNS.HIN_SYU_RM, ' ') AS HIN_SYU_RM, ")
            ' These loop counts must match the HNB1–6 and SKB1–5 joins in MakeJoinTblSQL, because
            ' each column reads alias HNB<i> or SKB<i>.
            For i = 1 To 6
                ' Example: i = 3 yields HIN_BNR_CD3 and HIN_BNR_NM3. These are the columns named
                ' for the matching item-class key in ORDER BY and by MakeCellDef's 商品分類３ column.
                strSql.AppendLine(" ISNULL(HN.HIN_BNR_CD" & i & ", ' ') AS HIN_BNR_CD" & i & ", ")
                strSql.AppendLine(" ISNULL(HNB" & i & ".HIN_BNR_NM, ' ') AS HIN_BNR_NM" & i & ", ")
            Next
            For i = 1 To 5
                strSql.AppendLine(" ISNULL(SK.SIRSK_BNR_CD" & i & ", ' ') AS SIRSK_BNR_CD" & i & ", ")
                strSql.AppendLine(" ISNULL(SKB" & i & ".SIRSK_BNR_NM, ' ') AS SIRSK_BNR_NM" & i & ", ")
            Next
            ' This column has no trailing comma, so it must stay last in the select list.
            strSql.AppendLine(" ISNULL(KZ.KAZEI_RM, ' ') AS KAZEI_RM ")

            ' MakeJoinTblSQL reads m_Joken.NeedZanSyukei, settled above, so the NYUUKA alias
            ' behind ZAN_SUR is joined exactly when that column was selected.
            strSql.AppendLine("FROM ")
            strSql.Append(MakeJoinTblSQL())

            '条件
            strSql.Append("WHERE " & MakeJokenSQL())
            ' MakeJokenSQL ends every condition with "AND ". This company test closes the WHERE
            ' clause and has to follow it directly.
            strSql.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")

            'SQL生成
            strSql.Append("ORDER BY ")
            ' Only the first key is written without a leading comma, and the fixed tail further
            ' down starts with one, so Key(1) is expected to be set. Keys 2 and 3 may be blank.
            ' For an unused key the display column names are cleared.
            For i = 1 To 3
                If m_Joken.Key(i) = "" Then
                    m_Joken.ColNm_Key(i) = ""
                    m_Joken.ColNm_KeyRm(i) = ""
                Else
                    If i <> 1 Then
                        strSql.Append(", ")
                    End If
                    ' ColNm_Key names the result column that holds the key code, and ColNm_KeyRm
                    ' the column that holds its display name. For dates, order numbers and the
                    ' kana key both point at the same column.
                    Select Case m_Joken.Key(i)
                        ' The key texts are the entries SetSortCombo offers. Sorting always uses
                        ' the code column, while ColNm_KeyRm may point at a name column. For 仕入先,
                        ' rows are ordered by H.SIRSK_CD but the label is read from SIRSK_RM.
                        Case "発注日"
                            strSql.Append("H.DEN_YMD ASC ")
                            m_Joken.ColNm_Key(i) = "DEN_YMD"
                            m_Joken.ColNm_KeyRm(i) = "DEN_YMD"
                        Case "納期"
                            strSql.Append("H.NOUKI_YMD ASC ")
                            m_Joken.ColNm_Key(i) = "NOUKI_YMD"
                            m_Joken.ColNm_KeyRm(i) = "NOUKI_YMD"
                        Case "明細納期"
                            strSql.Append("B.NOUKI_YMD ASC ")
                            m_Joken.ColNm_Key(i) = "MEI_NOUKI_YMD"
                            m_Joken.ColNm_KeyRm(i) = "MEI_NOUKI_YMD"
                        Case "仕入先"
                            strSql.Append("H.SIRSK_CD ASC ")
                            m_Joken.ColNm_Key(i) = "SIRSK_CD"
                            m_Joken.ColNm_KeyRm(i) = "SIRSK_RM"
                        Case "倉庫"
                            strSql.Append("B.SOUKO_CD ASC ")
                            m_Joken.ColNm_Key(i) = "SOUKO_CD"
                            m_Joken.ColNm_KeyRm(i) = "SOUKO_RM"
                        Case "商品"
                            strSql.Append("B.HIN_CD ASC ")
                            m_Joken.ColNm_Key(i) = "HIN_CD"
                            m_Joken.ColNm_KeyRm(i) = "HIN_RM"
                        Case "直送先"
                            strSql.Append("H.CHOKUSO_CD ASC ")
                            m_Joken.ColNm_Key(i) = "CHOKUSO_CD"
                            m_Joken.ColNm_KeyRm(i) = "CHOKUSO_RM"
                        Case "発注No"
                            strSql.Append("H.HTU_NO ASC ")
                            m_Joken.ColNm_Key(i) = "HTU_NO"
                            m_Joken.ColNm_KeyRm(i) = "HTU_NO"
                        Case "担当者"
                            strSql.Append("H.TAN_CD ASC ")
                            m_Joken.ColNm_Key(i) = "TAN_CD"
                            m_Joken.ColNm_KeyRm(i) = "TAN_RM"
                        Case "商品カナ名"
                            ' The kana key sorts on the raw master column. Items with no master
                            ' row have NULL there and come first in SQL Server's ascending order,
                            ' even though the result column shows them as ' '.
                            strSql.Append("HN.HIN_KM ASC ")
                            m_Joken.ColNm_Key(i) = "HIN_KM"
                            m_Joken.ColNm_KeyRm(i) = "HIN_KM"
                        ' Item class keys match on the configured labels gstrHIN_BNR1 to 6, the
                        ' same strings SetSortCombo offers. If a label equals one of the literal
                        ' names above, the earlier Case wins.
                        Case gstrHIN_BNR1 '"商品分類１"
                            strSql.Append("HN.HIN_BNR_CD1 ASC ")
                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD1"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM1"
                        Case gstrHIN_BNR2 '"商品分類２"
                            strSql.Append("HN.HIN_BNR_CD2 ASC ")
                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD2"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM2"
                        Case gstrHIN_BNR3 '"商品分類３"
                            strSql.Append("HN.HIN_BNR_CD3 ASC ")
                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD3"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM3"
                        Case gstrHIN_BNR4 '"商品分類４"
                            strSql.Append("HN.HIN_BNR_CD4 ASC ")
                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD4"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM4"
                        Case gstrHIN_BNR5 '"商品分類５"
                            strSql.Append("HN.HIN_BNR_CD5 ASC ")
                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD5"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM5"
                        Case gstrHIN_BNR6 '"商品分類６"
                            strSql.Append("HN.HIN_BNR_CD6 ASC ")
                            m_Joken.ColNm_Key(i) = "HIN_BNR_CD6"
                            m_Joken.ColNm_KeyRm(i) = "HIN_BNR_NM6"
                        ' Supplier class keys match fixed literal labels, unlike the item class
                        ' keys above, which match configured ones.
                        Case "仕入先分類１"
                            strSql.Append("SK.SIRSK_BNR_CD1 ASC ")
                            m_Joken.ColNm_Key(i) = "SIRSK_BNR_CD1"
                            m_Joken.ColNm_KeyRm(i) = "SIRSK_BNR_NM1"
                        Case "仕入先分類２"
                            strSql.Append("SK.SIRSK_BNR_CD2 ASC ")
                            m_Joken.ColNm_Key(i) = "SIRSK_BNR_CD2"
                            m_Joken.ColNm_KeyRm(i) = "SIRSK_BNR_NM2"
                        Case "仕入先分類３"
                            strSql.Append("SK.SIRSK_BNR_CD3 ASC ")
                            m_Joken.ColNm_Key(i) = "SIRSK_BNR_CD3"
                            m_Joken.ColNm_KeyRm(i) = "SIRSK_BNR_NM3"
                        Case "仕入先分類４"
                            strSql.Append("SK.SIRSK_BNR_CD4 ASC ")
                            m_Joken.ColNm_Key(i) = "SIRSK_BNR_CD4"
                            m_Joken.ColNm_KeyRm(i) = "SIRSK_BNR_NM4"
                        Case "仕入先分類５"
                            strSql.Append("SK.SIRSK_BNR_CD5 ASC ")
                            m_Joken.ColNm_Key(i) = "SIRSK_BNR_CD5"
                            m_Joken.ColNm_KeyRm(i) = "SIRSK_BNR_NM5"
                    End Select
                End If
            Next
            'マルチレコードの場合は2次キーに明細行Noを指定
            strSql.AppendLine(", H.HDATA_NO ASC, B.LINE_NO ASC ")

            'オンラインデータ検索
            If gcnnMain.ExecuteAdapter(strSql.ToString(), PO_ds, "") < 0 Then
                ' A negative return from ExecuteAdapter counts as a read failure, and the result
                ' stays -255.
                PO_ErrMsg = "発注データの読み込みに失敗しました"
                Exit Try
            End If
            li_Ret = 0

        Catch ex As Exception
            ' Frame 0 of a StackTrace built here is this method, so the message names the class
            ' and method where the failure was caught. The other functions in this module use the
            ' same pattern.
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)

            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
            & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally

        End Try
        Return li_Ret
    End Function
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeJokenSQL() As String
        ' Builds the WHERE conditions from m_Joken. Every condition ends with "AND ", so the
        ' caller must append one more predicate. The conditions use aliases such as H, B, DN, SK,
        ' HN and SirTN, which the caller's FROM clause has to define. The first condition is
        ' always written, so the result is never empty.
        Dim strSql As New System.Text.StringBuilder
        ' jk is a copy of the structure. Its arrays and lists are shared with m_Joken, but nothing
        ' here changes them.
        Dim jk As Joken = m_Joken

        '//20150217 削除処理済み追加
        strSql.AppendLine(" B.DENKU_CD <> '090' AND ")
        'メモ行表示に「する」とした場合、区分が「メモ」の伝区も処理対象にする
        '便宜上、あるものを無いことにしているだけなのでメモ行の区分自体を消してはいけない
        If jk.MeisaiMemo = False Then
            strSql.AppendLine(" B.DENKU_CD <> '091' AND ")
        End If
        ' Both ends of each range are inclusive, and an empty end leaves that side open. For
        ' example, DenYmdFr alone keeps every line dated on or after it. The values are compared
        ' in quoted form with the stored columns.
        If jk.DenYmdFr <> "" Then
            strSql.AppendLine(" H.DEN_YMD >= '" & Com06_ForSql(jk.DenYmdFr, False) & "' AND ")
        End If
        If jk.DenYmdTo <> "" Then
            strSql.AppendLine(" H.DEN_YMD <= '" & Com06_ForSql(jk.DenYmdTo, False) & "' AND ")
        End If
        If jk.NoukiYmdFr <> "" Then
            ' The header due date and the line due date are separate ranges, and both may apply at
            ' once.
            strSql.AppendLine("H.NOUKI_YMD >= '" & Com06_ForSql(jk.NoukiYmdFr, False) & "' AND ")
        End If
        If jk.NoukiYmdTo <> "" Then
            strSql.AppendLine("H.NOUKI_YMD <= '" & Com06_ForSql(jk.NoukiYmdTo, False) & "' AND ")
        End If
        If jk.MeiNoukiYmdFr <> "" Then
            strSql.AppendLine("B.NOUKI_YMD >= '" & Com06_ForSql(jk.MeiNoukiYmdFr, False) & "' AND ")
        End If
        If jk.MeiNoukiYmdTo <> "" Then
            strSql.AppendLine("B.NOUKI_YMD <= '" & Com06_ForSql(jk.MeiNoukiYmdTo, False) & "' AND ")
        End If
        ' All adds no condition. Zan keeps lines whose NYUUKA_FL is not 1; Sumi keeps only lines
        ' where it is 1.
        Select Case jk.NouhinState
            Case enmJokenNouhin.Zan
                strSql.AppendLine(" B.NYUUKA_FL <> 1 AND ")
            Case enmJokenNouhin.Sumi
                strSql.AppendLine(" B.NYUUKA_FL = 1 AND ")
        End Select
        ' Order-number and order-line ranges ignore values made only of spaces. The other text
        ' filters treat any non-empty value as set.
        If Trim(jk.HtuNoFr) <> "" Then
            strSql.AppendLine(" H.HTU_NO >= '" & Com06_ForSql(jk.HtuNoFr, False) & "' AND ")
        End If
        If Trim(jk.HtuNoTo) <> "" Then
            strSql.AppendLine(" H.HTU_NO <= '" & Com06_ForSql(jk.HtuNoTo, False) & "' AND ")
        End If
        ' Code filters are exact matches, and an empty code adds nothing. These test header
        ' columns, while DenkuCd and SoukoCd further down test line columns.
        If jk.JigyouCd <> "" Then
            strSql.AppendLine(" H.JIGYOU_CD = '" & Com06_ForSql(jk.JigyouCd, False) & "' AND ")
        End If
        If jk.BukaCd <> "" Then
            strSql.AppendLine(" H.BUKA_CD = '" & Com06_ForSql(jk.BukaCd, False) & "' AND ")
        End If
        If jk.TanCd <> "" Then
            strSql.AppendLine(" H.TAN_CD = '" & Com06_ForSql(jk.TanCd, False) & "' AND ")
        End If
        If jk.SirskCd <> "" Then
            strSql.AppendLine(" H.SIRSK_CD = '" & Com06_ForSql(jk.SirskCd, False) & "' AND ")
        End If
        If jk.ChokusoCd <> "" Then
            strSql.AppendLine(" H.CHOKUSO_CD = '" & Com06_ForSql(jk.ChokusoCd, False) & "' AND ")
        End If

        If jk.Gotantou_Like <> "" Then
            ' Partial match: the value is wrapped in % and both sides are lowered, so letter case
            ' does not matter.
            strSql.AppendLine(" LOWER(H.GOTANTOU) LIKE LOWER('%" & Com06_ForSql(jk.Gotantou_Like, False) & "%') AND ")
        End If

        If jk.TikuCd <> "" Then
            strSql.AppendLine(" H.TIKU_CD = '" & Com06_ForSql(jk.TikuCd, False) & "' AND ")
        End If
        '件名 
        If jk.Kenmei_Like <> "" Then
            strSql.AppendLine(" LOWER(H.KENMEI) LIKE LOWER('%" & Com06_ForSql(jk.Kenmei_Like, False) & "%') AND ")
        End If
        '摘要
        If jk.Tekiyou_Like <> "" Then
            ' One 摘要 value is tested against both description fields. Either one matching is
            ' enough.
            strSql.AppendLine(" (LOWER(H.TEKI_NM1) LIKE LOWER('%" & Com06_ForSql(jk.Tekiyou_Like, False) & "%') OR " _
                              & "LOWER(H.TEKI_NM2) LIKE LOWER('%" & Com06_ForSql(jk.Tekiyou_Like, False) & "%')) AND ")
        End If
        'メモ
        If jk.Memo_Like <> "" Then
            strSql.AppendLine(" (LOWER(H.MEMO) LIKE LOWER('%" & Com06_ForSql(jk.Memo_Like, False) & "%')) AND ")
        End If

        '取引対象
        If jk.Torihiki_Kake = True And jk.Torihiki_Miha = True And jk.Torihiki_Gen = True And jk.Torihiki_Mae = True Then
        Else
            ' Reached unless all four trade flags are set. In that case nothing is added and every
            ' line passes. Example: only Kake and Gen set gives ((H.GENKAKE_FL = 1 AND B.DENKU_CD
            ' <> '014') OR H.GENKAKE_FL = 2) AND.
            Dim strTorihiki As New System.Text.StringBuilder
            strTorihiki.Length = 0
            If jk.Torihiki_Kake Then
                ' A '014' line never passes through the Kake term. It can still pass through Gen
                ' or Mae when its header has GENKAKE_FL 2 or 3.
                strTorihiki.AppendLine(" (H.GENKAKE_FL = 1 AND B.DENKU_CD <> '014') ")
            End If
            If jk.Torihiki_Miha Then
                If strTorihiki.Length <> 0 Then
                    strTorihiki.Append(" OR ")
                End If
                strTorihiki.AppendLine(" B.DENKU_CD = '014' ")
            End If
            If jk.Torihiki_Gen Then
                If strTorihiki.Length <> 0 Then
                    strTorihiki.Append(" OR ")
                End If
                strTorihiki.AppendLine(" H.GENKAKE_FL = 2 ")
            End If
            If jk.Torihiki_Mae Then
                If strTorihiki.Length <> 0 Then
                    strTorihiki.Append(" OR ")
                End If
                strTorihiki.AppendLine(" H.GENKAKE_FL = 3 ")
            End If
            ' With all four flags cleared, the builder stays empty and no condition is added, so
            ' the result is the same as having all four set.
            If strTorihiki.Length <> 0 Then
                ' The outer parentheses keep the ORs together. Without them, AND binds tighter
                ' than OR, and a line matching one trade term would bypass the other filters.
                strSql.Append("(" & strTorihiki.ToString & ") AND ")
            End If
        End If
        ' This is an exact match on the header's input-person code.
        If jk.InpmanCd <> "" Then
            strSql.AppendLine(" H.INPMAN = '" & Com06_ForSql(jk.InpmanCd, False) & "' AND ")
        End If
        If jk.ChgYmdFr <> "" Then
            ' The from-date starts at 00:00:00 and the to-date ends at 23:59:59, so changes made
            ' at any time on either end day are included.
            strSql.AppendLine(" H.CHG_YMD >= '" & Com06_ForSql(Com06_DayFmt(jk.ChgYmdFr), False) & " 00:00:00' AND ")
        End If
        If jk.ChgYmdTo <> "" Then
            strSql.AppendLine(" H.CHG_YMD <= '" & Com06_ForSql(Com06_DayFmt(jk.ChgYmdTo), False) & " 23:59:59' AND ")
        End If
        ' Slip class and warehouse codes are tested on the order line B, not on the header.
        If jk.DenkuCd <> "" Then
            strSql.AppendLine(" B.DENKU_CD = '" & Com06_ForSql(jk.DenkuCd, False) & "' AND ")
        End If
        If jk.SoukoCd <> "" Then
            strSql.AppendLine(" B.SOUKO_CD = '" & Com06_ForSql(jk.SoukoCd, False) & "' AND ")
        End If
        If Trim(jk.JyuNoFr) <> "" Then
            strSql.AppendLine(" B.JYU_NO >= '" & Com06_ForSql(jk.JyuNoFr, False) & "' AND ")
        End If
        If Trim(jk.JyuNoTo) <> "" Then
            strSql.AppendLine(" B.JYU_NO <= '" & Com06_ForSql(jk.JyuNoTo, False) & "' AND ")
        End If
        ' A numeric range is added only when IsNumeric accepts the text, and the value goes into
        ' the SQL unquoted. An empty field is not numeric, so it adds nothing.
        If IsNumeric(jk.PrdNoFr) Then
            ' PH comes from C_JOIN_PH. A line with no production slip has NULL PH.DEN_NO, which
            ' fails the comparison, so any 生産No bound keeps only linked lines.
            strSql.AppendLine(" PH.DEN_NO >= " & jk.PrdNoFr & " AND ")
        End If
        If IsNumeric(jk.PrdNoTo) Then
            strSql.AppendLine(" PH.DEN_NO <= " & jk.PrdNoTo & " AND ")
        End If
        ' Item code bounds are compared as text and are inclusive.
        If jk.HinCdFr <> "" Then
            strSql.AppendLine(" B.HIN_CD >= '" & Com06_ForSql(jk.HinCdFr, False) & "' AND ")
        End If
        If jk.HinCdTo <> "" Then
            strSql.AppendLine(" B.HIN_CD <= '" & Com06_ForSql(jk.HinCdTo, False) & "' AND ")
        End If

        '品名 
        If jk.Hinmei_Like <> "" Then
            strSql.AppendLine(" (LOWER(B.HIN_NM1) LIKE LOWER('%" & Com06_ForSql(jk.Hinmei_Like, False) & "%')) AND ")
        End If
        '規格・型番
        If jk.HinNm2_Like <> "" Then
            strSql.AppendLine(" (LOWER(B.KIKAKU) LIKE LOWER('%" & Com06_ForSql(jk.HinNm2_Like, False) & "%')) AND ")
        End If

        ' Example: IriSurFr "12" adds B.IRI_SUR >= 12, while "abc" or "" adds nothing.
        If IsNumeric(jk.IriSurFr) Then
            strSql.AppendLine("B.IRI_SUR >= " & jk.IriSurFr & " AND ")
        End If
        If IsNumeric(jk.IriSurTo) Then
            strSql.AppendLine("B.IRI_SUR <= " & jk.IriSurTo & " AND ")
        End If
        If IsNumeric(jk.CaseSurFr) Then
            strSql.AppendLine("B.CASE_SUR >= " & jk.CaseSurFr & " AND ")
        End If
        If IsNumeric(jk.CaseSurTo) Then
            strSql.AppendLine("B.CASE_SUR <= " & jk.CaseSurTo & " AND ")
        End If
        If jk.HinSyuCd <> "" Then
            strSql.AppendLine("B.HIN_SYU_CD = '" & Com06_ForSql(jk.HinSyuCd, False) & "' AND ")
        End If
        If jk.KazeiCd <> "" Then
            strSql.AppendLine("B.KAZEI_CD = '" & Com06_ForSql(jk.KazeiCd, False) & "' AND ")
        End If
        If IsNumeric(jk.SurFr) Then
            strSql.AppendLine(" B.SUR >= " & jk.SurFr & " AND ")
        End If
        If IsNumeric(jk.SurTo) Then
            strSql.AppendLine(" B.SUR <= " & jk.SurTo & " AND ")
        End If
        If IsNumeric(jk.JurFr) Then
            strSql.AppendLine(" B.JUR >= " & jk.JurFr & " AND ")
        End If
        If IsNumeric(jk.JurTo) Then
            strSql.AppendLine(" B.JUR <= " & jk.JurTo & " AND ")
        End If
        If IsNumeric(jk.TankaFr) Then
            strSql.AppendLine(" B.TANKA >= " & jk.TankaFr & " AND ")
        End If
        If IsNumeric(jk.TankaTo) Then
            strSql.AppendLine(" B.TANKA <= " & jk.TankaTo & " AND ")
        End If
        ' These bounds test B.KIN as stored, not the KIN column GetData computes. In tax-excluded
        ' mode the filtered value and the shown amount can therefore differ.
        If IsNumeric(jk.KinFr) Then
            strSql.AppendLine(" B.KIN >= " & jk.KinFr & " AND ")
        End If
        If IsNumeric(jk.KinTo) Then
            strSql.AppendLine(" B.KIN <= " & jk.KinTo & " AND ")
        End If
        '備考
        If jk.Bikou_Like <> "" Then
            ' One 備考 value is tested against both remark fields. Either one matching is enough.
            strSql.AppendLine(" (LOWER(B.BIKOU) LIKE LOWER('%" & Com06_ForSql(jk.Bikou_Like, False) & "%') OR ")
            strSql.AppendLine("  LOWER(B.BIKOU2) LIKE LOWER('%" & Com06_ForSql(jk.Bikou_Like, False) & "%')) AND ")
        End If
        ' CHECK_MK is compared as a number here. GetData shows ○ only when it is 1.
        If IsNumeric(jk.Mark) Then
            strSql.AppendLine(" B.CHECK_MK = " & jk.Mark & " AND ")
        End If

        ' Supplier categories and classes test SK, which every caller joins as an inner join, so
        ' these tests never meet NULL from a missing supplier row.
        If jk.SirskKbn1 <> "" Then
            strSql.AppendLine(" SK.SIRSK_KBN1 = '" & Com06_ForSql(jk.SirskKbn1, False) & "' AND ")
        End If
        If jk.SirskKbn2 <> "" Then
            strSql.AppendLine(" SK.SIRSK_KBN2 = '" & Com06_ForSql(jk.SirskKbn2, False) & "' AND ")
        End If
        If jk.SirskKbn3 <> "" Then
            strSql.AppendLine(" SK.SIRSK_KBN3 = '" & Com06_ForSql(jk.SirskKbn3, False) & "' AND ")
        End If
        If jk.SirskKbn4 <> "" Then
            strSql.AppendLine(" SK.SIRSK_KBN4 = '" & Com06_ForSql(jk.SirskKbn4, False) & "' AND ")
        End If
        If jk.SirskKbn5 <> "" Then
            strSql.AppendLine(" SK.SIRSK_KBN5 = '" & Com06_ForSql(jk.SirskKbn5, False) & "' AND ")
        End If

        If jk.SirskBnrCd1 <> "" Then
            strSql.AppendLine(" SK.SIRSK_BNR_CD1 = '" & Com06_ForSql(jk.SirskBnrCd1, False) & "' AND ")
        End If
        If jk.SirskBnrCd2 <> "" Then
            strSql.AppendLine(" SK.SIRSK_BNR_CD2 = '" & Com06_ForSql(jk.SirskBnrCd2, False) & "' AND ")
        End If
        If jk.SirskBnrCd3 <> "" Then
            strSql.AppendLine(" SK.SIRSK_BNR_CD3 = '" & Com06_ForSql(jk.SirskBnrCd3, False) & "' AND ")
        End If
        If jk.SirskBnrCd4 <> "" Then
            strSql.AppendLine(" SK.SIRSK_BNR_CD4 = '" & Com06_ForSql(jk.SirskBnrCd4, False) & "' AND ")
        End If
        If jk.SirskBnrCd5 <> "" Then
            strSql.AppendLine(" SK.SIRSK_BNR_CD5 = '" & Com06_ForSql(jk.SirskBnrCd5, False) & "' AND ")
        End If
        If jk.SirskSime <> "" Then
            ' "0" and "00" are both sent as '0'. Any other closing day is compared exactly as
            ' entered.
            If jk.SirskSime = "0" Or jk.SirskSime = "00" Then
                strSql.AppendLine(" SK.SIME_YMD1 = '0' AND ")
            Else
                strSql.AppendLine("SK.SIME_YMD1 = '" & Com06_ForSql(jk.SirskSime, False) & "' AND ")
            End If
        End If
        If jk.SirJigyouCd <> "" Then
            strSql.AppendLine(" SK.JIGYOU_CD = '" & Com06_ForSql(jk.SirJigyouCd, False) & "' AND ")
        End If
        If jk.SirBukaCd <> "" Then
            ' This filters on the department of the supplier's staff member, which comes through
            ' the SirTN join.
            strSql.AppendLine(" SirTN.BUKA_CD = '" & Com06_ForSql(jk.SirBukaCd, False) & "' AND ")
        End If
        ' The staff filter reads SK.EIG_TNT_CD directly. Only the department filter above needs
        ' the SirTN join on the same code.
        If jk.SirTanCd <> "" Then
            strSql.AppendLine(" SK.EIG_TNT_CD = '" & Com06_ForSql(jk.SirTanCd, False) & "' AND ")
        End If
        ' HN is a LEFT JOIN, so a line whose item code has no master row has NULL here. Such a
        ' line drops out as soon as any item category or class filter is set.
        If jk.HinKbn1 <> "" Then
            strSql.AppendLine(" HN.HIN_KBN1 = '" & Com06_ForSql(jk.HinKbn1, False) & "' AND ")
        End If
        If jk.HinKbn2 <> "" Then
            strSql.AppendLine(" HN.HIN_KBN2 = '" & Com06_ForSql(jk.HinKbn2, False) & "' AND ")
        End If
        If jk.HinKbn3 <> "" Then
            strSql.AppendLine(" HN.HIN_KBN3 = '" & Com06_ForSql(jk.HinKbn3, False) & "' AND ")
        End If
        If jk.HinKbn4 <> "" Then
            strSql.AppendLine(" HN.HIN_KBN4 = '" & Com06_ForSql(jk.HinKbn4, False) & "' AND ")
        End If
        If jk.HinKbn5 <> "" Then
            strSql.AppendLine(" HN.HIN_KBN5 = '" & Com06_ForSql(jk.HinKbn5, False) & "' AND ")
        End If
        If jk.HinBnrCd1 <> "" Then
            strSql.AppendLine(" HN.HIN_BNR_CD1 = '" & Com06_ForSql(jk.HinBnrCd1, False) & "' AND ")
        End If
        If jk.HinBnrCd2 <> "" Then
            strSql.AppendLine(" HN.HIN_BNR_CD2 = '" & Com06_ForSql(jk.HinBnrCd2, False) & "' AND ")
        End If
        If jk.HinBnrCd3 <> "" Then
            strSql.AppendLine(" HN.HIN_BNR_CD3 = '" & Com06_ForSql(jk.HinBnrCd3, False) & "' AND ")
        End If
        If jk.HinBnrCd4 <> "" Then
            strSql.AppendLine(" HN.HIN_BNR_CD4 = '" & Com06_ForSql(jk.HinBnrCd4, False) & "' AND ")
        End If
        If jk.HinBnrCd5 <> "" Then
            strSql.AppendLine(" HN.HIN_BNR_CD5 = '" & Com06_ForSql(jk.HinBnrCd5, False) & "' AND ")
        End If
        If jk.HinBnrCd6 <> "" Then
            strSql.AppendLine(" HN.HIN_BNR_CD6 = '" & Com06_ForSql(jk.HinBnrCd6, False) & "' AND ")
        End If

        ' In tax-excluded mode, lines whose slip class has ZEIDEN_FL 1 are left out.
        If jk.ZeiKomi = False Then
            ' In GetData and MakeGokeiSQL the join already requires ZEIDEN_FL = 0 in this mode.
            ' This test therefore matters where the join does not add that, as in MakeWkTbl_Nyuuka
            ' and GetExportData. A NULL ZEIDEN_FL also fails, because NOT of an unknown comparison
            ' stays unknown.
            strSql.AppendLine(" NOT DN.ZEIDEN_FL = 1 AND ")
        End If

        Return strSql.ToString
    End Function
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeJoinTblSQL() As String
        ' Builds the FROM clause shared by GetData and MakeGokeiSQL. Every alias used by
        ' MakeJokenSQL or by those select lists has to be joined here. Each join is limited to
        ' gstrKaiCd.
        Dim strSql As New System.Text.StringBuilder
        ' The header H is the driving table and is not limited to the company here. Each caller's
        ' WHERE clause ends with an H.KAISYA_CD test instead.
        strSql.AppendLine("D21_HTU_HD AS H ")
        ' On an inner join, a company test in ON filters lines exactly as it would in WHERE.
        strSql.AppendLine("INNER JOIN D22_HTU_BD AS B ON " &
                          " B.HDATA_NO = H.HDATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")
        ' Because SK is an inner join, an order whose supplier has no master row for this company
        ' drops out of every listing built from this clause.
        strSql.AppendLine("INNER JOIN M42_SIRSK AS SK ON " &
                          " SK.SIRSK_CD = H.SIRSK_CD AND SK.KAISYA_CD = '" & gstrKaiCd & "' ")
        ' The same applies to a line whose slip class is missing from C06_DENKU.
        strSql.AppendLine("INNER JOIN C06_DENKU AS DN ON " &
                          " DN.DENKU_CD = B.DENKU_CD AND DN.KAISYA_CD = '" & gstrKaiCd & "' ")
        ' This text is appended to the ON clause of the C06_DENKU inner join just above it, so it
        ' must stay directly after that line. Under the 残 or 済 filter, or in tax-excluded mode,
        ' lines whose slip class has ZEIDEN_FL other than 0 drop out.
        If m_Joken.NouhinState = enmJokenNouhin.Zan Or
            m_Joken.NouhinState = enmJokenNouhin.Sumi Or
            Not m_Joken.ZeiKomi Then
            strSql.AppendLine(" AND DN.ZEIDEN_FL = 0 ")
        End If
        ' The work table is joined only when outstanding figures are needed. NYUUKA columns in the
        ' select lists are valid only under the same condition. The join also matches on terminal
        ' and company, so each terminal reads only the rows it built itself.
        If m_Joken.NouhinState = enmJokenNouhin.Zan Or
            m_Joken.NeedZanSyukei Then

            strSql.AppendLine("LEFT JOIN WLS01_HATTYU_NYUUKA AS NYUUKA ON ")
            ' The work table holds one row per HDATA_NO and HMEI_SEQ for each terminal and
            ' company. At most one NYUUKA row matches each line, so the join never repeats lines.
            strSql.AppendLine(" NYUUKA.HDATA_NO = B.HDATA_NO AND NYUUKA.HMEI_SEQ = B.HMEI_SEQ AND ")
            strSql.AppendLine(" NYUUKA.TANID = '" & gstrTanmatu & "' AND NYUUKA.KAISYA_CD = '" & gstrKaiCd & "' ")
        End If
        ' From here on the master joins are LEFT JOINs. A missing master row gives NULL names,
        ' which GetData turns into a single space, instead of dropping the line.
        strSql.AppendLine("LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
        ' SEQ is a second join to M42_SIRSK, on the pay-to code SK.SIHSK_CD; the SIHSK_* columns
        ' come from it.
        strSql.AppendLine("LEFT JOIN M42_SIRSK AS SEQ ON SEQ.SIRSK_CD = SK.SIHSK_CD AND SEQ.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSql.AppendLine("LEFT JOIN M34_CHOKUSOSAKI AS CS ON CS.CHOKUSO_CD = H.CHOKUSO_CD AND CS.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSql.AppendLine("LEFT JOIN M27_TIKU AS TI ON " &
                             " TI.TIKU_CD = H.TIKU_CD AND TI.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSql.AppendLine("LEFT JOIN M62_HIN_SYU AS HNS ON " &
                          " HNS.HIN_SYU_CD = B.HIN_SYU_CD AND HNS.KAISYA_CD = '" & gstrKaiCd & "' ")
        strSql.AppendLine("LEFT JOIN M50_SOUKO AS SO ON " &
                          " SO.SOUKO_CD = B.SOUKO_CD AND SO.KAISYA_CD = '" & gstrKaiCd & "' ")
        ' HN must come before the HNB joins, which read its class codes.
        strSql.AppendLine("LEFT JOIN M52_HIN AS HN ON " &
                          " HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")
        ' The alias number is the class number; for example, HNB3 joins class '3' on
        ' HN.HIN_BNR_CD3.
        For i As Integer = 1 To 6
            strSql.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB" & i & " ON " &
                              " HNB" & i & ".HIN_BNR_KBN = '" & i & "' AND " &
                              " HNB" & i & ".HIN_BNR_CD = HN.HIN_BNR_CD" & i & " AND HNB" & i & ".KAISYA_CD = '" & gstrKaiCd & "' ")
        Next
        ' Supplier classes follow the same pattern on SK.SIRSK_BNR_CD1 to 5, with class numbers
        ' '1' to '5' and aliases SKB1 to SKB5.
        For i As Integer = 1 To 5
            strSql.AppendLine("LEFT JOIN M41_SIRSK_BNR AS SKB" & i & " ON " &
                              " SKB" & i & ".SIRSK_BNR_KBN = '" & i & "' AND " &
                              " SKB" & i & ".SIRSK_BNR_CD = SK.SIRSK_BNR_CD" & i & " AND SKB" & i & ".KAISYA_CD = '" & gstrKaiCd & "' ")
        Next
        ' This join has no company test. It matches on ZEIBUN 2 and the line's tax code, and
        ' KAZEI_RM feeds the 税区分 column.
        strSql.AppendLine("LEFT JOIN M01_KAZEI_HD AS KZ ON " &
                             " KZ.ZEIBUN = 2 AND KZ.KAZEI = B.KAZEI_CD ")
        ' JB supplies the line number shown in JYU_NO_LINE_NO and PRD_NO_LINE_NO.
        strSql.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON JB.JDATA_NO = B.JDATA_NO AND JB.JMEI_SEQ = B.JMEI_SEQ AND JB.KAISYA_CD = '" & gstrKaiCd & "' ")
        ' C_JOIN_PH reads B and H, and both are joined above.
        strSql.AppendLine(C_JOIN_PH)
        ' SirTN joins the supplier's staff member, and MakeJokenSQL's SirBukaCd filter reads its
        ' BUKA_CD.
        strSql.AppendLine("LEFT JOIN M29_TANTO AS SirTN ON SirTN.TAN_CD = SK.EIG_TNT_CD AND SirTN.KAISYA_CD = '" & gstrKaiCd & "' ")

        Return strSql.ToString
    End Function
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeWkTbl_Nyuuka(ByRef PO_ErrMsg As String) As Integer
        ' Rebuilds WLS01_HATTYU_NYUUKA for this terminal and company: one row per order line, with
        ' receipt quantity and purchase amounts summed. It must run before any query that joins
        ' NYUUKA. Returns 0, or -255 with PO_ErrMsg set.
        Dim strSql As New System.Text.StringBuilder
        Dim li_Ret As Integer = -255
        Try
            PO_ErrMsg = ""


            ' Only this terminal's rows for this company are removed, so other terminals using the
            ' same table are not touched. The rows stay until the next rebuild.
            strSql.AppendLine("DELETE FROM WLS01_HATTYU_NYUUKA WHERE")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' AND ")
            strSql.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' ")

            ' A failed delete stops before the insert, so new totals are never added on top of old
            ' rows.
            If gcnnMain.RunSql(strSql.ToString, 0) < 0 Then
                PO_ErrMsg = "発注入荷集計ワークの削除に失敗しました"
                Exit Try
            End If
            strSql.Length = 0
            ' The column list and the SELECT below must stay in the same order, because INSERT ...
            ' SELECT pairs them by position.
            strSql.AppendLine("INSERT INTO WLS01_HATTYU_NYUUKA (")

            strSql.AppendLine(" TANID, KAISYA_CD, ")
            strSql.AppendLine(" HDATA_NO, ")
            strSql.AppendLine(" HMEI_SEQ, ")
            strSql.AppendLine(" SIR_SUR, ")
            '仕入金額
            strSql.AppendLine(" SIR_KIN, ")
            strSql.AppendLine(" SIR_ZEIOFF, ")
            strSql.AppendLine(" SIR_IKKATUZEI ")
            strSql.AppendLine(" ) ")

            strSql.AppendLine(" SELECT ")
            ' Terminal and company are written as literals, so each row is stamped with its owner
            ' and the join in MakeJoinTblSQL finds it.
            strSql.AppendLine(" '" & gstrTanmatu & "', ")
            strSql.AppendLine(" '" & gstrKaiCd & "', ")

            strSql.AppendLine(" NYUUKA.HDATA_NO, ")
            ' Example: two receipts of 4 and 3 on one line give SIR_SUR 7, which GetData's ZAN_SUR
            ' subtracts from the ordered quantity.
            strSql.AppendLine(" NYUUKA.HMEI_SEQ, ")
            '入荷数量
            strSql.AppendLine(" SUM(NYUUKA.SIR_SUR), ")
            '仕入合計金額
            strSql.AppendLine(" IsNull(SUM(SB.KIN),0), ")
            ' SB is a LEFT JOIN, so receipts without a matching purchase line add NULL, which SUM
            ' skips. When none match, SUM is NULL and IsNull turns it into 0, so the later
            ' subtractions stay numeric.
            strSql.AppendLine(" IsNull(SUM(SB.ZEIOFF),0), ")
            strSql.AppendLine(" IsNull(SUM(SB.IKKATUZEI),0) ")

            strSql.AppendLine("FROM")
            ' Rows come from the receipt table, so an order line with no receipt gets no work row.
            ' The consuming queries read such a line through ISNULL as nothing received.
            strSql.AppendLine("D23_HTU_NYUUKA AS NYUUKA ")
            strSql.AppendLine("INNER JOIN D22_HTU_BD AS B ON " &
                              " B.HDATA_NO = NYUUKA.HDATA_NO AND " &
                              " B.HMEI_SEQ = NYUUKA.HMEI_SEQ AND " &
                              " B.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("INNER JOIN D21_HTU_HD AS H ON " &
                              " H.HDATA_NO = B.HDATA_NO AND " &
                              " H.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("INNER JOIN M42_SIRSK AS SK ON " &
                              " SK.SIRSK_CD = H.SIRSK_CD AND SK.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' Unlike MakeJoinTblSQL, this DN join never adds ZEIDEN_FL = 0. Here only
            ' MakeJokenSQL's tax-excluded test limits slip classes.
            strSql.AppendLine("INNER JOIN C06_DENKU AS DN ON " &
                              " DN.DENKU_CD = B.DENKU_CD AND DN.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' These joins provide the aliases MakeJokenSQL may use (H, B, SK, DN, HN, SirTN, PH), so
            ' the work table is limited by the same filters as the listing.
            strSql.AppendLine("LEFT JOIN M52_HIN AS HN ON " &
                              " HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' The purchase line is matched on its own data number and sequence and also on the
            ' order line it came from.
            strSql.AppendLine("LEFT JOIN D32_SIR_BD AS SB ON " &
                              " SB.DATA_NO = NYUUKA.SIR_DATA_NO AND " &
                              " SB.MEI_SEQ = NYUUKA.MEI_SEQ AND " &
                              " SB.HDATA_NO = NYUUKA.HDATA_NO AND " &
                              " SB.HMEI_SEQ = NYUUKA.HMEI_SEQ AND " &
                              " SB.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' The item-class joins are written out one per class, in the same form as
            ' MakeJoinTblSQL's loop.
            strSql.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB1 ON " &
                              " HNB1.HIN_BNR_KBN = '1' AND " &
                              " HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND HNB1.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB2 ON " &
                              " HNB2.HIN_BNR_KBN = '2' AND " &
                              " HNB2.HIN_BNR_CD = HN.HIN_BNR_CD2 AND HNB2.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB3 ON " &
                              " HNB3.HIN_BNR_KBN = '3' AND " &
                              " HNB3.HIN_BNR_CD = HN.HIN_BNR_CD3 AND HNB3.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB4 ON " &
                              " HNB4.HIN_BNR_KBN = '4' AND " &
                              " HNB4.HIN_BNR_CD = HN.HIN_BNR_CD4 AND HNB4.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB5 ON " &
                              " HNB5.HIN_BNR_KBN = '5' AND " &
                              " HNB5.HIN_BNR_CD = HN.HIN_BNR_CD5 AND HNB5.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB6 ON " &
                              " HNB6.HIN_BNR_KBN = '6' AND " &
                              " HNB6.HIN_BNR_CD = HN.HIN_BNR_CD6 AND HNB6.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine(" LEFT JOIN M29_TANTO AS SirTN ON")
            strSql.AppendLine(" SirTN.TAN_CD = SK.EIG_TNT_CD AND SirTN.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' PH is needed for the 生産No range in MakeJokenSQL.
            strSql.AppendLine(C_JOIN_PH)
            ' Because the listing's filters apply, the 残 filter also limits this table to lines
            ' that are not fully received.
            strSql.AppendLine("WHERE " & MakeJokenSQL())

            ' Closes the trailing "AND " left by MakeJokenSQL.
            strSql.AppendLine(" NYUUKA.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' This gives one row per order line for this terminal and company, which keeps the
            ' NYUUKA joins one-to-one.
            strSql.AppendLine("GROUP BY NYUUKA.HDATA_NO, NYUUKA.HMEI_SEQ ")

            If gcnnMain.RunSql(strSql.ToString, 0) < 0 Then
                PO_ErrMsg = "発注入荷集計ワークの更新に失敗しました"
                Exit Try
            End If
            li_Ret = 0
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()

            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)

            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
            & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
        End Try
        Return li_Ret
    End Function
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="PO_ds"></param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGokeiData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        ' Loads the grouped totals listing and inserts the subtotal and grand-total rows. Returns
        ' 0, or -255 with PO_ErrMsg set.
        Dim li_Ret As Integer = -255
        Try
            PO_ErrMsg = ""
            '未納品分発注残集計したら
            If m_Joken.NouhinState = enmJokenNouhin.Zan Then
                ' Only the 残 state rebuilds the work table here, because MakeGokeiSQL reads NYUUKA
                ' columns only in that state.
                If MakeWkTbl_Nyuuka(PO_ErrMsg) < 0 Then
                    Exit Try
                End If
            End If
            'SQL実行
            If gcnnMain.ExecuteAdapter(MakeGokeiSQL, PO_ds, "") < 0 Then
                ' MakeGokeiSQL is built at the call above, so it reflects m_Joken as it stands. A
                ' negative return keeps -255.
                PO_ErrMsg = "発注データの読み込みに失敗しました"
                Exit Try
            End If

            'データを加工
            If PO_ds.Tables(0).Rows.Count > 0 Then
                ' An empty result skips this call, so no grand-total row is added and the caller
                ' gets an empty table. SetOtherValue shows its own message box and passes the
                ' message back through PO_ErrMsg.
                If SetOtherValue(PO_ds.Tables(0), PO_ErrMsg) < 0 Then
                    Exit Try
                End If
            End If

            li_Ret = 0
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()

            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)

            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
            & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally

        End Try
        Return li_Ret
    End Function
    Public Function MakeGokeiSQL() As String
        ' The inner query gives each line its three key codes, its key names, its quantity and its
        ' amount. The outer query sums these per key combination. Rows come out sorted by key
        ' code, and the control break in SetOtherValue depends on that order.
        Dim strSql As New System.Text.StringBuilder
        Dim strKey As String
        Dim strKeyRm As String
        ' KEY_KEI_FL 0 marks a grouped row. SetOtherValue adds subtotal rows with 1.
        strSql.AppendLine("SELECT 0 AS KEY_KEI_FL, ")
        ' The outer list reads the inner columns by their KEY<n>_CD and KEY<n>_NM aliases and sums
        ' the two measures.
        strSql.AppendLine(" A.KEY1_CD, A.KEY1_NM, A.KEY2_CD, A.KEY2_NM, A.KEY3_CD, A.KEY3_NM, ")
        strSql.AppendLine(" SUM(A.SUR) AS SUR, SUM(A.TARGET_KIN) AS TARGET_KIN ")

        strSql.AppendLine("FROM ")
        strSql.AppendLine("(SELECT ")
        ' Example: Key(1) 仕入先 and Key(2) 商品 with Key(3) blank give KEY1_CD H.SIRSK_CD, KEY1_NM
        ' IsNull(SK.SIRSK_RM, ''), KEY2_CD B.HIN_CD and KEY2_NM IsNull(HN.HIN_RM, ''). Both KEY3
        ' columns get ' '.
        For i As Integer = 1 To 3
            strKey = ""
            strKeyRm = ""
            Select Case m_Joken.Key(i)
                ' Date keys select the raw column with no name, and SetOtherValue formats the code
                ' afterwards.
                Case "発注日"
                    strKey = "H.DEN_YMD"
                    strKeyRm = ""
                Case "納期"
                    strKey = "H.NOUKI_YMD"
                    strKeyRm = ""
                Case "明細納期"
                    strKey = "B.NOUKI_YMD"
                    strKeyRm = ""
                ' Master names here fall back to '', while the kana and class keys fall back to '
                ' '.
                Case "仕入先"
                    strKey = "H.SIRSK_CD"
                    strKeyRm = "IsNull(SK.SIRSK_RM, '')"
                Case "倉庫"
                    strKey = "B.SOUKO_CD"
                    strKeyRm = "IsNull(SO.SOUKO_RM, '')"
                Case "商品"
                    strKey = "B.HIN_CD"
                    strKeyRm = "IsNull(HN.HIN_RM, '')"
                Case "直送先"
                    strKey = "H.CHOKUSO_CD"
                    strKeyRm = "IsNull(CS.CHOKUSO_RM, '')"
                Case "発注No"
                    strKey = "H.HTU_NO"
                    strKeyRm = ""
                Case "担当者"
                    strKey = "H.TAN_CD"
                    strKeyRm = "IsNull(TN.TAN_RM, '')"
                Case "商品カナ名"
                    strKey = "IsNull(HN.HIN_KM, ' ')"
                    strKeyRm = ""
                Case gstrHIN_BNR1 '"商品分類１"
                    strKey = "IsNull(HN.HIN_BNR_CD1, ' ')"
                    strKeyRm = "IsNull(HNB1.HIN_BNR_NM, ' ')"
                Case gstrHIN_BNR2 '"商品分類２"
                    strKey = "IsNull(HN.HIN_BNR_CD2, ' ')"
                    strKeyRm = "IsNull(HNB2.HIN_BNR_NM, ' ')"
                Case gstrHIN_BNR3 '"商品分類３"
                    strKey = "IsNull(HN.HIN_BNR_CD3, ' ')"
                    strKeyRm = "IsNull(HNB3.HIN_BNR_NM, ' ')"
                Case gstrHIN_BNR4 '"商品分類４"
                    strKey = "IsNull(HN.HIN_BNR_CD4, ' ')"
                    strKeyRm = "IsNull(HNB4.HIN_BNR_NM, ' ')"
                Case gstrHIN_BNR5 '"商品分類５"
                    strKey = "IsNull(HN.HIN_BNR_CD5, ' ')"
                    strKeyRm = "IsNull(HNB5.HIN_BNR_NM, ' ')"
                Case gstrHIN_BNR6 '"商品分類６"
                    strKey = "IsNull(HN.HIN_BNR_CD6, ' ')"
                    strKeyRm = "IsNull(HNB6.HIN_BNR_NM, ' ')"
                Case "仕入先分類１"
                    strKey = "IsNull(SK.SIRSK_BNR_CD1, ' ')"
                    strKeyRm = "IsNull(SKB1.SIRSK_BNR_NM, ' ')"
                Case "仕入先分類２"
                    strKey = "IsNull(SK.SIRSK_BNR_CD2, ' ')"
                    strKeyRm = "IsNull(SKB2.SIRSK_BNR_NM, ' ')"
                Case "仕入先分類３"
                    strKey = "IsNull(SK.SIRSK_BNR_CD3, ' ')"
                    strKeyRm = "IsNull(SKB3.SIRSK_BNR_NM, ' ')"
                Case "仕入先分類４"
                    strKey = "IsNull(SK.SIRSK_BNR_CD4, ' ')"
                    strKeyRm = "IsNull(SKB4.SIRSK_BNR_NM, ' ')"
                Case "仕入先分類５"
                    strKey = "IsNull(SK.SIRSK_BNR_CD5, ' ')"
                    strKeyRm = "IsNull(SKB5.SIRSK_BNR_NM, ' ')"
                Case Else
                    strKey = ""
                    strKeyRm = ""
            End Select
            ' Unused keys, and keys that have no name column, get a single space so grouping and
            ' sorting still work on those columns.
            If strKey = "" Then
                strSql.AppendLine(" ' ' AS KEY" & i & "_CD, ")
            Else
                strSql.AppendLine(" " & strKey & " AS KEY" & i & "_CD, ")
            End If
            If strKeyRm = "" Then
                strSql.AppendLine(" ' ' AS KEY" & i & "_NM, ")
            Else
                strSql.AppendLine(" " & strKeyRm & " AS KEY" & i & "_NM, ")
            End If
        Next
        '未納品分発注残集計したら
        If m_Joken.NouhinState = enmJokenNouhin.Zan Then
            ' Under 残, both measures are outstanding values. Example: SUR 10 with SIR_SUR 4 gives
            ' 6. In tax-excluded mode, ZEIOFF 5000 with SIR_ZEIOFF 2000 gives 3000.
            strSql.AppendLine(" (B.SUR - ISNULL(NYUUKA.SIR_SUR, 0)) AS SUR, ")
            If m_Joken.ZeiKomi Then
                ' With TAX_PROC_FL 2, the received KIN is subtracted from B.KIN. Otherwise the
                ' received ZEIOFF plus IKKATUZEI is subtracted from the line's own. The work
                ' columns are stored through IsNull, so ISNULL here only covers lines with no work
                ' row.
                strSql.AppendLine("CASE H.TAX_PROC_FL WHEN 2 THEN (B.KIN - ISNULL(NYUUKA.SIR_KIN, 0)) " &
                                  "ELSE ((B.ZEIOFF + B.IKKATUZEI) - ISNULL((NYUUKA.SIR_ZEIOFF + NYUUKA.SIR_IKKATUZEI), 0)) END AS TARGET_KIN ")
            Else
                strSql.AppendLine(" (B.ZEIOFF - ISNULL(NYUUKA.SIR_ZEIOFF, 0)) AS TARGET_KIN ")
            End If
        Else
            ' Outside 残, the full line quantity is summed, and the amount follows the same tax
            ' rules as GetData's KIN.
            strSql.AppendLine(" (B.SUR) AS SUR, ")
            If m_Joken.ZeiKomi Then
                strSql.AppendLine("CASE H.TAX_PROC_FL WHEN 2 THEN B.KIN " &
                                  "ELSE (B.ZEIOFF+B.IKKATUZEI) END AS TARGET_KIN ")
            Else
                strSql.AppendLine(" (B.ZEIOFF) AS TARGET_KIN ")
            End If
        End If

        strSql.AppendLine("FROM ")
        ' This is the same FROM and WHERE as GetData, so both listings select the same lines.
        strSql.Append(MakeJoinTblSQL())

        '条件
        strSql.Append("WHERE " & MakeJokenSQL())
        ' This closes MakeJokenSQL's trailing AND inside the derived table.
        strSql.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")

        ' The outer select and GROUP BY read the derived table through alias A.
        strSql.AppendLine(") AS A ")
        ' Names are part of the grouping, so one code that yields two different names produces two
        ' rows.
        strSql.AppendLine("GROUP BY KEY1_CD, KEY1_NM, KEY2_CD, KEY2_NM, KEY3_CD, KEY3_NM ")
        'order by
        strSql.AppendLine("ORDER BY KEY1_CD ASC, KEY2_CD ASC, KEY3_CD ASC ")

        Return strSql.ToString
    End Function
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="PO_dt"></param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetOtherValue(ByRef PO_dt As DataTable, ByRef PO_ErrMsg As String) As Integer
        Dim dr As DataRow
        Dim li_Ret As Integer = -255
        ' One accumulator per level: typKeiKey2 for KEY1+KEY2 groups, typKeiKey1 for KEY1 groups,
        ' and typKeyAllKei for everything.
        Dim typKeiKey1 As New GoukeiStruct
        Dim typKeiKey2 As New GoukeiStruct
        Dim typKeyAllKei As New GoukeiStruct
        Try
            ' Keys start empty. SQL gives blank keys as ' ', so the first row normally differs
            ' from these and opens its groups.
            typKeyAllKei.Initialize("", "", "", "", "", "")
            typKeiKey1.Initialize("", "", "", "", "", "")
            typKeiKey2.Initialize("", "", "", "", "", "")

            Dim i As Integer = 0
            ' The table is walked with a hand-kept index because subtotal rows are inserted into
            ' it while it is being read. A For Each, or a For loop with a fixed upper bound, would
            ' skip rows or read the same row twice.
            Do While i < PO_dt.Rows.Count

                ' dr refers to the row inside PO_dt, so the date formatting below changes the
                ' table itself.
                dr = PO_dt.Rows(i)
                ' Date keys arrive as digit strings without slashes. They are formatted before the
                ' break test, so comparisons and the subtotal rows both use the formatted date. A
                ' blank date becomes a single space.
                If (m_Joken.Key(1) = "発注日" Or m_Joken.Key(1) = "納期" Or m_Joken.Key(1) = "明細納期") _
                    Then
                    If dr("KEY1_CD").ToString.Trim = "" Then
                        dr("KEY1_CD") = " "
                    Else
                        'スラッシュなしの日付文字列にスラッシュをつける
                        dr("KEY1_CD") = Com06_DayFmt(Com06_99toDD(dr("KEY1_CD").ToString))
                    End If
                End If
                ' The second and third keys are formatted the same way.
                If (m_Joken.Key(2) = "発注日" Or m_Joken.Key(2) = "納期" Or m_Joken.Key(2) = "明細納期") _
                    Then
                    If dr("KEY2_CD").ToString.Trim = "" Then
                        dr("KEY2_CD") = " "
                    Else
                        'スラッシュなしの日付文字列にスラッシュをつける
                        dr("KEY2_CD") = Com06_DayFmt(Com06_99toDD(dr("KEY2_CD").ToString))
                    End If
                End If
                If (m_Joken.Key(3) = "発注日" Or m_Joken.Key(3) = "納期" Or m_Joken.Key(3) = "明細納期") _
                    Then
                    If dr("KEY3_CD").ToString.Trim = "" Then
                        dr("KEY3_CD") = " "
                    Else
                        'スラッシュなしの日付文字列にスラッシュをつける
                        dr("KEY3_CD") = Com06_DayFmt(Com06_99toDD(dr("KEY3_CD").ToString))
                    End If
                End If


                ' Level-2 breaks are handled before level-1 breaks. When both keys change at once,
                ' the KEY2 subtotal therefore lands above the KEY1 subtotal. Example with three
                ' keys and rows (A,x), (A,y), (B,x): the result is A/x, A/x 計, A/y, A/y 計, A 計,
                ' B/x, then the trailing B/x 計, B 計 and the grand total.
                If m_Joken.Key(3) <> "" Then

                    ' With three keys, each grouped row is one KEY1+KEY2+KEY3 combination, so the
                    ' KEY1+KEY2 level needs its own subtotal. With two keys, that level is the
                    ' grouped row itself and is skipped. A change in KEY1 alone also closes this
                    ' group, because both codes are compared.
                    If CStr(dr("KEY1_CD")) <> typKeiKey2.Key1Cd _
                        Or CStr(dr("KEY2_CD")) <> typKeiKey2.Key2Cd Then
                        ' The previous group's subtotal goes in directly above the current row. On
                        ' the first row there is no previous group, so nothing is inserted while i
                        ' is 0.
                        If i <> 0 Then

                            ' NewRow gives a row with the table's columns that is not yet in the
                            ' table, so InsertAt can place it.
                            Dim drk As DataRow = PO_dt.NewRow()
                            ' The subtotal row takes typKeiKey2's codes and names, with 計 in
                            ' KEY2_NM and empty KEY3 values from Initialize.
                            typKeiKey2.SetDataRow(2, drk)
                            ' InsertAt moves the current row and every later row down by one.
                            PO_dt.Rows.InsertAt(drk, i)

                            ' Steps past the subtotal just inserted so that i points at dr again,
                            ' the row being processed.
                            i += 1
                        End If

                        ' Totals restart with the current row's codes and names.
                        ' SetValueFromDataRow below then counts the current row, so every group
                        ' includes its own first row.
                        typKeiKey2.Initialize(dr("KEY1_CD"), dr("KEY1_NM"), dr("KEY2_CD"), dr("KEY2_NM"), , )
                    End If
                    ' This runs after any reset, so the current row counts toward its new group.
                    typKeiKey2.SetValueFromDataRow(dr)
                End If

                ' The KEY1 level needs at least two keys. With only Key(1) set, each grouped row
                ' is already a KEY1 group and only the grand total is added.
                If m_Joken.Key(2) <> "" Then

                    ' Only the code is compared, so rows with the same KEY1_CD but different names
                    ' stay in one group.
                    If CStr(dr("KEY1_CD")) <> typKeiKey1.Key1Cd Then
                        If i <> 0 Then

                            Dim drk As DataRow = PO_dt.NewRow()
                            ' The row goes in at i, which has already moved past any level-2
                            ' subtotal. It therefore lands below that subtotal and directly above
                            ' the new group's first row.
                            typKeiKey1.SetDataRow(1, drk)
                            PO_dt.Rows.InsertAt(drk, i)

                            ' After both inserts, i has moved by two and still points at dr.
                            i += 1
                        End If
                        ' Only the KEY1 code and name are kept, so this level's subtotal row has
                        ' empty KEY2 and KEY3 values and 計 in KEY1_NM.
                        typKeiKey1.Initialize(dr("KEY1_CD"), dr("KEY1_NM"), , , , )
                    End If
                    typKeiKey1.SetValueFromDataRow(dr)
                End If

                ' The grand total adds up every row returned by the query. Inserted subtotal rows
                ' are never read back, because i always skips past them.
                typKeyAllKei.SetValueFromDataRow(dr)

                ' Moves on to the next grouped row.
                i += 1
                'プログレスバー表示
                m_frmSyori.SetBarValue(PO_dt.Rows.Count, 0, i)
                ' Lets the progress form repaint and handle a cancel click while the loop runs.
                ' The bar total passed above is the current row count, which grows as subtotals
                ' are inserted.
                Application.DoEvents()
                ' A cancel leaves the subtotal rows inserted so far in PO_dt, skips the trailing
                ' totals and returns -255.
                If m_frmSyori.CancelClicked = True Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Try
                End If

            Loop
            ' The last group never meets a key change inside the loop, so its subtotals are
            ' appended here, deepest level first.
            If m_Joken.Key(3) <> "" Then
                ' Values are positional. They follow MakeGokeiSQL's select order: KEY_KEI_FL,
                ' KEY1_CD, KEY1_NM, KEY2_CD, KEY2_NM, KEY3_CD, KEY3_NM, SUR, TARGET_KIN. Changing
                ' that column list means changing these calls too.
                PO_dt.Rows.Add(1, typKeiKey2.Key1Cd, typKeiKey2.Key1Nm, typKeiKey2.Key2Cd, "計", "", "",
                                typKeiKey2.Sur, typKeiKey2.Kin)
            End If

            ' This row matches what SetDataRow(1, …) would build for typKeiKey1.
            If m_Joken.Key(2) <> "" Then
                PO_dt.Rows.Add(1, typKeiKey1.Key1Cd, "計", "", "", "", "",
                                typKeiKey1.Sur, typKeiKey1.Kin)
            End If
            ' The grand total row carries KEY_KEI_FL 0, the same flag as an ordinary grouped row,
            ' and puts its label in KEY1_CD.
            PO_dt.Rows.Add(0, "＊" & gstrKaiRyk & "計＊", "", "", "", "", "",
                                typKeyAllKei.Sur, typKeyAllKei.Kin)

            li_Ret = 0
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
            & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            ' Any message set in this function, including the cancel message, is shown here and
            ' also returned to the caller through PO_ErrMsg.
            If PO_ErrMsg <> "" Then
                MessageBox.Show(PO_ErrMsg, "発注明細表",
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Exclamation)
            End If
        End Try
        Return li_Ret
    End Function
    ''' <summary>
    ''' 条件保存（更新）
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveUserJoken(ByRef PI_JokenNm As String, ByRef PI_Joken As Joken, ByRef PO_ErrMsg As String) As Integer
        ' Saves one preset into C15_UNYO as one row per setting. Keys have the form
        ' "Joken<n>_<field>", with PG_ID 'LS01' and TAN_CD '', so presets are shared by all users
        ' of the company. Returns 0, or -255 with PO_ErrMsg set.
        Dim li_Ret As Integer = -255
        Dim al As Integer
        Dim strSql As New System.Text.StringBuilder
        Dim uErr As Com01Def.Com01Err
        Dim ds As DataSet = Nothing
        Dim li_UpCnt As Integer
        Dim lst_UserJokenKey As New List(Of String)
        Dim lst_JokenName As New List(Of String)
        Dim lst_JokenVal As New List(Of String)
        Dim li_JokenNo As Integer = 0
        Try


            ' A return of 15 means no preset has this name yet. GetNewJokenNo then supplies the
            ' number to use.
            al = FK12_Joken.GetJokenNo(PI_JokenNm, li_JokenNo, PO_ErrMsg)
            If al < 0 Then
                Exit Try
            End If
            '新規
            If al = 15 Then
                al = FK12_Joken.GetNewJokenNo(li_JokenNo, PO_ErrMsg)
                If al < 0 Then
                    Exit Try
                End If
            End If

            ' Example: preset number 3 gives keys such as "Joken3_Key1" and "Joken3_Hyoji_1".
            Dim strGamenBunruiKey As String = "Joken" & li_JokenNo & "_"
            '運用設定ロック
            '排他（update lockヒント）
            strSql.AppendLine("SELECT * FROM C15_UNYO WITH (UPDLOCK) WHERE ")
            strSql.AppendLine(" TAN_CD = '" & "" & "' AND ")
            strSql.AppendLine(" PG_ID = 'LS01' AND ")
            strSql.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' ")
            ' UPDLOCK locks last until the current transaction ends. They hold back other savers
            ' only if gcnnMain keeps that transaction open across the writes below. The rows read
            ' are not used.
            ds = New DataSet
            'オンラインデータ検索
            uErr = gcnnMain.ExecuteAdapter(strSql.ToString, ds, "")

            If uErr < 0 Then
                PO_ErrMsg = "運用設定マスタのロックに失敗しました。"
                Exit Try
            End If
            ' The dataset served only to take the locks, so it is released at once.
            ds.Dispose()
            ds = Nothing

            'Keyと項目名のセットに
            lst_UserJokenKey.Add(strGamenBunruiKey & "JokenNm")
            ' The key, label and value lists are parallel. Each setting adds one entry to all
            ' three, and the write loop pairs them by index, so an Add missing from one list
            ' shifts every later value.
            lst_JokenName.Add("条件名")
            lst_JokenVal.Add(PI_Joken.JokenNm)
            ' Key(0) is unused, so keys 1 to 3 are saved.
            For i As Integer = 1 To PI_Joken.Key.Length - 1
                lst_UserJokenKey.Add(strGamenBunruiKey & "Key" & i)
                lst_JokenName.Add("並べ替え順" & i)
                lst_JokenVal.Add(PI_Joken.Key(i))
            Next

            ' Initialize sizes GokeiOn to four entries, so keys GokeiOn0 to GokeiOn3 are written.
            For i As Integer = 0 To PI_Joken.GokeiOn.Length - 1
                lst_UserJokenKey.Add(strGamenBunruiKey & "GokeiOn" & i)
                lst_JokenName.Add("合計行表示" & i)
                ' Booleans are saved as "1" or "0". SetUserJoken treats only "1" as True.
                If PI_Joken.GokeiOn(i) Then
                    lst_JokenVal.Add("1")
                Else
                    lst_JokenVal.Add("0")
                End If
            Next
            lst_UserJokenKey.Add(strGamenBunruiKey & "SyukeiGokei")
            lst_JokenName.Add("集計タイプ")
            If PI_Joken.SyukeiGokei = True Then
                lst_JokenVal.Add("1")
            Else
                lst_JokenVal.Add("0")
            End If
            lst_UserJokenKey.Add(strGamenBunruiKey & "LineCount")
            lst_JokenName.Add("出力形式")
            ' LineCount is saved as its digit text, for example "2". SetUserJoken assigns it back
            ' to the Integer field.
            lst_JokenVal.Add(PI_Joken.LineCount.ToString)

            lst_UserJokenKey.Add(strGamenBunruiKey & "MeisaiMemo")
            lst_JokenName.Add("メモ行表示")
            If PI_Joken.MeisaiMemo = True Then
                lst_JokenVal.Add("1")
            Else
                lst_JokenVal.Add("0")
            End If
            lst_UserJokenKey.Add(strGamenBunruiKey & "ZeiKomi")
            lst_JokenName.Add("税込み")

            If PI_Joken.ZeiKomi = True Then
                lst_JokenVal.Add("1")
            Else
                lst_JokenVal.Add("0")
            End If
            lst_UserJokenKey.Add(strGamenBunruiKey & "NouhinState")
            lst_JokenName.Add("納入状況")
            ' The enum is saved as its integer text and read back the same way.
            lst_JokenVal.Add(CInt(PI_Joken.NouhinState).ToString)
            lst_UserJokenKey.Add(strGamenBunruiKey & "Hyoji_1")
            lst_JokenName.Add("表示項目１行目")
            ' Column IDs are written each followed by a comma; for example, 発注No, a spacer and 品名
            ' give "発注No,,品名,". Only IDs are kept. Widths and fields are rebuilt by MakeCellDef
            ' when the preset is loaded.
            Dim Hyoji As String = ""
            ' Spacer columns have the ID "", which is why they leave empty entries between the
            ' commas.
            For i As Integer = 0 To PI_Joken.Hyoji_1.Count - 1
                Hyoji &= PI_Joken.Hyoji_1(i).ID & ","
            Next
            lst_JokenVal.Add(Hyoji)
            lst_UserJokenKey.Add(strGamenBunruiKey & "Hyoji_2")
            lst_JokenName.Add("表示項目２行目")
            Hyoji = ""
            For i As Integer = 0 To PI_Joken.Hyoji_2.Count - 1
                Hyoji &= PI_Joken.Hyoji_2(i).ID & ","
            Next
            lst_JokenVal.Add(Hyoji)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HtuNoFr")
            lst_JokenName.Add("発注NoFrom")
            lst_JokenVal.Add(PI_Joken.HtuNoFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HtuNoTo")
            lst_JokenName.Add("発注NoTo")
            lst_JokenVal.Add(PI_Joken.HtuNoTo)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HtuStateMitumori")
            lst_JokenName.Add("発注状況_見積")

            If PI_Joken.HtuStateMitumori Then
                lst_JokenVal.Add("1")
            Else
                lst_JokenVal.Add("0")
            End If
            lst_UserJokenKey.Add(strGamenBunruiKey & "HtuStateHattyu")
            lst_JokenName.Add("発注状況_発注")
            If PI_Joken.HtuStateHattyu Then
                lst_JokenVal.Add("1")
            Else
                lst_JokenVal.Add("0")
            End If
            lst_UserJokenKey.Add(strGamenBunruiKey & "HtuStateSittyu")
            lst_JokenName.Add("発注状況_失注")
            If PI_Joken.HtuStateSittyu Then
                lst_JokenVal.Add("1")
            Else
                lst_JokenVal.Add("0")
            End If
            lst_UserJokenKey.Add(strGamenBunruiKey & "JigyouCd")
            lst_JokenName.Add("事業所")
            lst_JokenVal.Add(PI_Joken.JigyouCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "BukaCd")
            lst_JokenName.Add("部課")
            lst_JokenVal.Add(PI_Joken.BukaCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "TanCd")
            lst_JokenName.Add("担当者")
            lst_JokenVal.Add(PI_Joken.TanCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskCd")
            lst_JokenName.Add("仕入先")
            lst_JokenVal.Add(PI_Joken.SirskCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "ChokusoCd")
            lst_JokenName.Add("直送先")
            lst_JokenVal.Add(PI_Joken.ChokusoCd)

            lst_UserJokenKey.Add(strGamenBunruiKey & "ShipVia_Like")
            lst_JokenName.Add("Ship Via")
            lst_JokenVal.Add(PI_Joken.ShipVia_Like)

            lst_UserJokenKey.Add(strGamenBunruiKey & "TukaCd")
            lst_JokenName.Add("通貨")
            lst_JokenVal.Add(PI_Joken.TukaCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "RateFr")
            lst_JokenName.Add("レートFrom")
            lst_JokenVal.Add(PI_Joken.RateFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "RateTo")
            lst_JokenName.Add("レートTo")
            lst_JokenVal.Add(PI_Joken.RateTo)

            lst_UserJokenKey.Add(strGamenBunruiKey & "Gotantou_Like")
            lst_JokenName.Add("ご担当者")
            lst_JokenVal.Add(PI_Joken.Gotantou_Like)

            lst_UserJokenKey.Add(strGamenBunruiKey & "TikuCd")
            lst_JokenName.Add("地区")
            lst_JokenVal.Add(PI_Joken.TikuCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "Kenmei_Like")
            lst_JokenName.Add("件名")
            lst_JokenVal.Add(PI_Joken.Kenmei_Like)
            lst_UserJokenKey.Add(strGamenBunruiKey & "Tekiyou_Like")
            lst_JokenName.Add("摘要")
            lst_JokenVal.Add(PI_Joken.Tekiyou_Like)
            lst_UserJokenKey.Add(strGamenBunruiKey & "Memo_Like")
            lst_JokenName.Add("メモ")
            lst_JokenVal.Add(PI_Joken.Memo_Like)
            lst_UserJokenKey.Add(strGamenBunruiKey & "Torihiki_Kake")
            lst_JokenName.Add("取引対象　掛")
            ' IIf returns an Object holding "1" or "0", which Add converts to String.
            lst_JokenVal.Add(IIf(PI_Joken.Torihiki_Kake, "1", "0"))
            lst_UserJokenKey.Add(strGamenBunruiKey & "Torihiki_Miha")
            lst_JokenName.Add("取引対象　未払")
            lst_JokenVal.Add(IIf(PI_Joken.Torihiki_Miha, "1", "0"))
            lst_UserJokenKey.Add(strGamenBunruiKey & "Torihiki_Gen")
            lst_JokenName.Add("取引対象　現金")
            lst_JokenVal.Add(IIf(PI_Joken.Torihiki_Gen, "1", "0"))
            lst_UserJokenKey.Add(strGamenBunruiKey & "Torihiki_Mae")
            lst_JokenName.Add("取引対象　前")
            lst_JokenVal.Add(IIf(PI_Joken.Torihiki_Mae, "1", "0"))
            lst_UserJokenKey.Add(strGamenBunruiKey & "InpmanCd")
            lst_JokenName.Add("入力者")
            lst_JokenVal.Add(PI_Joken.InpmanCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "ChgYmdFr")
            lst_JokenName.Add("更新日From")
            lst_JokenVal.Add(PI_Joken.ChgYmdFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "ChgYmdTo")
            lst_JokenName.Add("更新日To")
            lst_JokenVal.Add(PI_Joken.ChgYmdTo)
            lst_UserJokenKey.Add(strGamenBunruiKey & "DenkuCd")
            lst_JokenName.Add("伝区")
            lst_JokenVal.Add(PI_Joken.DenkuCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SoukoCd")
            lst_JokenName.Add("倉庫")
            lst_JokenVal.Add(PI_Joken.SoukoCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "JyuNoFr")
            lst_JokenName.Add("受注NoFrom")
            lst_JokenVal.Add(PI_Joken.JyuNoFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "JyuNoTo")
            lst_JokenName.Add("受注NoTo")
            lst_JokenVal.Add(PI_Joken.JyuNoTo)
            lst_UserJokenKey.Add(strGamenBunruiKey & "PrdNoFr")
            lst_JokenName.Add("生産NoFrom")
            lst_JokenVal.Add(PI_Joken.PrdNoFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "PrdNoTo")
            lst_JokenName.Add("生産NoTo")
            lst_JokenVal.Add(PI_Joken.PrdNoTo)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinCdFr")
            lst_JokenName.Add("商品From")
            lst_JokenVal.Add(PI_Joken.HinCdFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinCdTo")
            lst_JokenName.Add("商品To")
            lst_JokenVal.Add(PI_Joken.HinCdTo)

            lst_UserJokenKey.Add(strGamenBunruiKey & "Hinmei_Like")
            lst_JokenName.Add("品名")
            lst_JokenVal.Add(PI_Joken.Hinmei_Like)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinNm2_Like")
            lst_JokenName.Add("規格・型番")
            lst_JokenVal.Add(PI_Joken.HinNm2_Like)

            lst_UserJokenKey.Add(strGamenBunruiKey & "Hinmei_Like")
            lst_JokenName.Add("品名")
            lst_JokenVal.Add(PI_Joken.Hinmei_Like)
            lst_UserJokenKey.Add(strGamenBunruiKey & "IriSurFr")
            lst_JokenName.Add("入数From")
            lst_JokenVal.Add(PI_Joken.IriSurFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "IriSurTo")
            lst_JokenName.Add("入数To")
            lst_JokenVal.Add(PI_Joken.IriSurTo)
            lst_UserJokenKey.Add(strGamenBunruiKey & "CaseSurFr")
            lst_JokenName.Add("ケース数From")
            lst_JokenVal.Add(PI_Joken.CaseSurFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "CaseSurTo")
            lst_JokenName.Add("ケース数To")
            lst_JokenVal.Add(PI_Joken.CaseSurTo)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinSyuCd")
            lst_JokenName.Add("商品種別")
            lst_JokenVal.Add(PI_Joken.HinSyuCd)


            lst_UserJokenKey.Add(strGamenBunruiKey & "KazeiCd")
            lst_JokenName.Add("課税区分")
            lst_JokenVal.Add(PI_Joken.KazeiCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SurFr")
            lst_JokenName.Add("数量From")
            lst_JokenVal.Add(PI_Joken.SurFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SurTo")
            lst_JokenName.Add("数量To")
            lst_JokenVal.Add(PI_Joken.SurTo)
            lst_UserJokenKey.Add(strGamenBunruiKey & "JurFr")
            lst_JokenName.Add("重量From")
            lst_JokenVal.Add(PI_Joken.JurFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "JurTo")
            lst_JokenName.Add("重量To")
            lst_JokenVal.Add(PI_Joken.JurTo)
            lst_UserJokenKey.Add(strGamenBunruiKey & "TankaFr")
            lst_JokenName.Add("単価From")
            lst_JokenVal.Add(PI_Joken.TankaFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "TankaTo")
            lst_JokenName.Add("単価To")
            lst_JokenVal.Add(PI_Joken.TankaTo)
            lst_UserJokenKey.Add(strGamenBunruiKey & "KinFr")
            lst_JokenName.Add("金額From")
            lst_JokenVal.Add(PI_Joken.KinFr)
            lst_UserJokenKey.Add(strGamenBunruiKey & "KinTo")
            lst_JokenName.Add("金額To")
            lst_JokenVal.Add(PI_Joken.KinTo)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskCd")
            lst_JokenName.Add("仕入先")
            lst_JokenVal.Add(PI_Joken.SirskCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "Bikou_Like")
            lst_JokenName.Add("備考")
            lst_JokenVal.Add(PI_Joken.Bikou_Like)
            lst_UserJokenKey.Add(strGamenBunruiKey & "Mark")
            lst_JokenName.Add("マーク")
            lst_JokenVal.Add(PI_Joken.Mark)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskKbn1")
            lst_JokenName.Add("仕入先区分１")
            lst_JokenVal.Add(PI_Joken.SirskKbn1)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskKbn2")
            lst_JokenName.Add("仕入先区分２")
            lst_JokenVal.Add(PI_Joken.SirskKbn2)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskKbn3")
            lst_JokenName.Add("仕入先区分３")
            lst_JokenVal.Add(PI_Joken.SirskKbn3)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskKbn4")
            lst_JokenName.Add("仕入先区分４")
            lst_JokenVal.Add(PI_Joken.SirskKbn4)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskKbn5")
            lst_JokenName.Add("仕入先区分５")
            lst_JokenVal.Add(PI_Joken.SirskKbn5)

            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskBnrCd1")
            lst_JokenName.Add("仕入先分類１")
            lst_JokenVal.Add(PI_Joken.SirskBnrCd1)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskBnrCd2")
            lst_JokenName.Add("仕入先分類２")
            lst_JokenVal.Add(PI_Joken.SirskBnrCd2)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskBnrCd3")
            lst_JokenName.Add("仕入先分類３")
            lst_JokenVal.Add(PI_Joken.SirskBnrCd3)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskBnrCd4")
            lst_JokenName.Add("仕入先分類４")
            lst_JokenVal.Add(PI_Joken.SirskBnrCd4)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskBnrCd5")
            lst_JokenName.Add("仕入先分類５")
            lst_JokenVal.Add(PI_Joken.SirskBnrCd5)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirskSime")
            lst_JokenName.Add("仕入先締日")
            lst_JokenVal.Add(PI_Joken.SirskSime)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirJigyouCd")
            lst_JokenName.Add("仕入先事業所")
            lst_JokenVal.Add(PI_Joken.SirJigyouCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirBukaCd")
            lst_JokenName.Add("仕入先部課")
            lst_JokenVal.Add(PI_Joken.SirBukaCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "SirTanCd")
            lst_JokenName.Add("仕入先担当者")
            lst_JokenVal.Add(PI_Joken.SirTanCd)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinKbn1")
            lst_JokenName.Add("商品区分１")
            lst_JokenVal.Add(PI_Joken.HinKbn1)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinKbn2")
            lst_JokenName.Add("商品区分２")
            lst_JokenVal.Add(PI_Joken.HinKbn2)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinKbn3")
            lst_JokenName.Add("商品区分３")
            lst_JokenVal.Add(PI_Joken.HinKbn3)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinKbn4")
            lst_JokenName.Add("商品区分４")
            lst_JokenVal.Add(PI_Joken.HinKbn4)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinKbn5")
            lst_JokenName.Add("商品区分５")
            lst_JokenVal.Add(PI_Joken.HinKbn5)

            lst_UserJokenKey.Add(strGamenBunruiKey & "HinBnrCd1")
            lst_JokenName.Add("商品分類１")
            lst_JokenVal.Add(PI_Joken.HinBnrCd1)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinBnrCd2")
            lst_JokenName.Add("商品分類２")
            lst_JokenVal.Add(PI_Joken.HinBnrCd2)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinBnrCd3")
            lst_JokenName.Add("商品分類３")
            lst_JokenVal.Add(PI_Joken.HinBnrCd3)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinBnrCd4")
            lst_JokenName.Add("商品分類４")
            lst_JokenVal.Add(PI_Joken.HinBnrCd4)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinBnrCd5")
            lst_JokenName.Add("商品分類５")
            lst_JokenVal.Add(PI_Joken.HinBnrCd5)
            lst_UserJokenKey.Add(strGamenBunruiKey & "HinBnrCd6")
            lst_JokenName.Add("商品分類６")
            lst_JokenVal.Add(PI_Joken.HinBnrCd6)
            lst_UserJokenKey.Add(strGamenBunruiKey & "KaiPage")
            lst_JokenName.Add("並べ替え1改ﾍﾟｰｼﾞ")
            If PI_Joken.KaiPage = True Then
                lst_JokenVal.Add("1")
            Else
                lst_JokenVal.Add("0")
            End If

            lst_UserJokenKey.Add(strGamenBunruiKey & "DesignSheetNm")
            lst_JokenName.Add("デザインシート名")
            lst_JokenVal.Add(PI_Joken.DesignSheetNm)
            ' One UPDATE runs per setting. KEY_NM receives the Japanese label and UNYO_VAL the
            ' text value.
            For li_KeyLoop As Integer = 0 To lst_UserJokenKey.Count - 1
                strSql.Length = 0
                strSql.AppendLine("UPDATE C15_UNYO SET ")
                strSql.AppendLine(" KEY_NM = '" & Com06_ForSql(lst_JokenName(li_KeyLoop), False) & "', ")
                strSql.AppendLine(" UNYO_VAL = '" & Com06_ForSql(lst_JokenVal(li_KeyLoop), False) & "', ")
                ' Server time is read again for each setting.
                strSql.AppendLine(" MNT_YMD = '" & gcnnMain.GetSvrTime(False) & "', ")
                strSql.AppendLine(" INPMAN = '" & gstrInpMan & "', ")
                ' CNTER counts the updates made to the row.
                strSql.AppendLine(" CNTER = CNTER+1 ")

                strSql.AppendLine("WHERE ")
                strSql.AppendLine(" UNYO_KEY = '" & Com06_ForSql(lst_UserJokenKey(li_KeyLoop), False) & "' AND ")
                strSql.AppendLine(" TAN_CD = '" & "" & "' AND ")
                strSql.AppendLine(" PG_ID = 'LS01' AND ")
                strSql.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' ")

                ' li_UpCnt receives the number of rows the UPDATE changed, and the test below uses
                ' it.
                uErr = gcnnMain.RunSql(strSql.ToString, li_UpCnt)
                ' When the UPDATE succeeds but does not hit exactly one row, the key is treated as
                ' new and inserted. CNTER is not set by the insert.
                If uErr = Com01Def.Com01Err.Ok And Not li_UpCnt = 1 Then
                    '新規にレコードを作る
                    strSql.Length = 0
                    ' The new row records the same server time for registration and maintenance.
                    strSql.AppendLine("INSERT INTO C15_UNYO ")
                    strSql.AppendLine("(")

                    strSql.AppendLine(" KAISYA_CD, PG_ID, ")
                    strSql.AppendLine(" UNYO_KEY, ")
                    strSql.AppendLine(" KEY_NM, ")
                    strSql.AppendLine(" UNYO_VAL, ")
                    strSql.AppendLine(" TRK_YMD , ")
                    strSql.AppendLine(" MNT_YMD , ")
                    strSql.AppendLine(" INPMAN ")
                    strSql.AppendLine(") VALUES ( ")
                    strSql.AppendLine("'" & gstrKaiCd & "', 'LS01', ")
                    strSql.AppendLine("'" & Com06_ForSql(lst_UserJokenKey(li_KeyLoop), False) & "', ")
                    strSql.AppendLine("'" & Com06_ForSql(lst_JokenName(li_KeyLoop), False) & "', ")
                    strSql.AppendLine("'" & Com06_ForSql(lst_JokenVal(li_KeyLoop), False) & "', ")
                    strSql.AppendLine("'" & gcnnMain.GetSvrTime(False) & "', ")
                    strSql.AppendLine("'" & gcnnMain.GetSvrTime(False) & "', ")
                    strSql.AppendLine("'" & gstrInpMan & "' ")
                    strSql.AppendLine(")")

                    uErr = gcnnMain.RunSql(strSql.ToString, 0)
                    If uErr = 0 Then
                    Else
                        PO_ErrMsg = "運用設定マスタの追加に失敗しました。"
                        Exit Try
                    End If
                Else
                    ' A failed UPDATE stops the loop. Settings written before it stay written.
                    If uErr <> 0 Then
                        PO_ErrMsg = "運用設定マスタの更新に失敗しました。"
                        Exit Try
                    End If
                End If
            Next

            li_Ret = 0
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
            & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
        End Try
        Return li_Ret
    End Function
    ''' <summary>
    '''条件読込
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetUserJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        ' Loads a saved preset into m_Joken. Returns 0 on success and -255 on failure. Returns 15
        ' when the preset has no saved rows, after resetting m_Joken to its defaults.
        Dim li_Ret As Integer = -255
        Dim al As Integer
        Dim ds As DataSet = Nothing
        Dim dt As DataTable
        Dim dr As DataRow
        Dim strBunrui As String
        Dim li_JokenNo As Integer = 0
        Try
            PO_ErrMsg = ""
            ' As in SaveUserJoken, the name is first turned into its preset number.
            al = FK12_Joken.GetJokenNo(PI_JokenNm, li_JokenNo, PO_ErrMsg)
            If al < 0 Then
                Exit Try
            End If
            ' Here a 15 from GetJokenNo means the name no longer exists.
            If al = 15 Then
                PO_ErrMsg = "指定した条件は削除されています"
                Exit Try
            End If
            ' This is the same prefix form SaveUserJoken writes, so a preset is read back from the
            ' keys it was saved under.
            strBunrui = "Joken" & li_JokenNo & "_"

            ds = New DataSet
            'データ取得
            al = FK12_Joken.ReadUserJoken(strBunrui, ds, PO_ErrMsg)

            If al < 0 Then
                Exit Try
            End If

            ' ReadUserJoken returns 15 when nothing is stored under this prefix.
            If al = 15 Then
                '初期値をセット
                m_Joken.Initialize()
                ' A Return inside Try still runs Finally, so ds is disposed on this path as well.
                Return 15
            End If

            ' Only the first table of the result is used.
            dt = ds.Tables(0)
            ' UNYO_KEY is made the primary key so each setting can be found by name. A duplicate
            ' key in the result would make this line throw, which fails the load.
            dt.PrimaryKey = New DataColumn() {dt.Columns("UNYO_KEY")}
            With m_Joken
                ' Reset first, so any setting missing from storage keeps its default.
                .Initialize()
                '条件名
                dr = dt.Rows.Find(strBunrui & "JokenNm")
                If Not dr Is Nothing Then
                    ' UNYO_VAL is converted implicitly to the field's type. A NULL value cannot be
                    ' converted, and the load then fails through the Catch.
                    .JokenNm = dr("UNYO_VAL")
                End If
                'KEY1 KEY2 KEY3
                For i As Integer = 1 To .Key.Length - 1
                    ' Key(0) is skipped, as it is in SaveUserJoken.
                    dr = dt.Rows.Find(strBunrui & "Key" & i)
                    If Not dr Is Nothing Then
                        .Key(i) = dr("UNYO_VAL")
                    End If
                Next
                '計を表示するかOn/Off
                For i As Integer = 0 To .GokeiOn.Length - 1
                    dr = dt.Rows.Find(strBunrui & "GokeiOn" & i)
                    ' Only "1" turns a flag on, and any other stored text turns it off.
                    If Not dr Is Nothing Then
                        'True or False）
                        If dr("UNYO_VAL") = "1" Then
                            .GokeiOn(i) = True
                        Else
                            .GokeiOn(i) = False
                        End If
                    End If
                Next
                '計のみ表示 On/Off
                dr = dt.Rows.Find(strBunrui & "SyukeiGokei")
                If Not dr Is Nothing Then
                    'True or False）
                    If dr("UNYO_VAL") = "1" Then
                        .SyukeiGokei = True
                    Else
                        .SyukeiGokei = False
                    End If
                End If
                dr = dt.Rows.Find(strBunrui & "LineCount")
                If Not dr Is Nothing Then
                    ' Stored as text and converted on assignment. Text that is not numeric throws
                    ' and fails the load.
                    .LineCount = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strBunrui & "MeisaiMemo")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .MeisaiMemo = True
                    Else
                        .MeisaiMemo = False
                    End If
                End If
                dr = dt.Rows.Find(strBunrui & "ZeiKomi")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .ZeiKomi = True
                    Else
                        .ZeiKomi = False
                    End If
                End If
                dr = dt.Rows.Find(strBunrui & "NouhinState")
                If Not dr Is Nothing Then
                    ' The integer text maps back to the enum; for example, "1" gives Zan.
                    .NouhinState = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "Hyoji_1")
                If Not dr Is Nothing Then
                    ' StringSplitOptions.None keeps empty entries, which is what lets spacer
                    ' columns survive the round trip.
                    Dim hi As String() = CStr(dr("UNYO_VAL")).Split({","}, StringSplitOptions.None)
                    For i As Integer = 0 To hi.Length - 1
                        ' The trailing comma leaves an empty last entry, which is skipped. Empty
                        ' entries in the middle are spacer columns and are kept. Example:
                        ' "発注No,,品名," gives 発注No, a spacer and 品名.
                        If i = hi.Length - 1 And hi(i) = "" Then
                            Exit For
                        End If
                        ' AddHyoji looks up row-1 widths by m_Joken.JokenNm, which was loaded at
                        ' the top, so the widths come from this preset's INI entry. MakeCellDef
                        ' shows a message for an ID it does not know but still adds the column.
                        .AddHyoji(1, MakeCellDef(hi(i)))
                    Next
                End If

                dr = dt.Rows.Find(strBunrui & "Hyoji_2")
                If Not dr Is Nothing Then
                    Dim hi As String() = CStr(dr("UNYO_VAL")).Split({","}, StringSplitOptions.None)
                    For i As Integer = 0 To hi.Length - 1
                        If i = hi.Length - 1 And hi(i) = "" Then
                            Exit For
                        End If
                        ' Row-2 columns are added with their default widths.
                        .AddHyoji(2, MakeCellDef(hi(i)))
                    Next
                End If

                dr = dt.Rows.Find(strBunrui & "HtuNoFr")
                If Not dr Is Nothing Then
                    .HtuNoFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HtuNoTo")
                If Not dr Is Nothing Then
                    .HtuNoTo = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strBunrui & "HtuStateMitumori")
                If Not dr Is Nothing Then
                    'True or False）
                    If dr("UNYO_VAL") = "1" Then
                        .HtuStateMitumori = True
                    Else
                        .HtuStateMitumori = False
                    End If
                End If
                dr = dt.Rows.Find(strBunrui & "HtuStateHattyu")
                If Not dr Is Nothing Then
                    'True or False）
                    If dr("UNYO_VAL") = "1" Then
                        .HtuStateHattyu = True
                    Else
                        .HtuStateHattyu = False
                    End If
                End If
                dr = dt.Rows.Find(strBunrui & "HtuStateSittyu")
                If Not dr Is Nothing Then
                    'True or False）
                    If dr("UNYO_VAL") = "1" Then
                        .HtuStateSittyu = True
                    Else
                        .HtuStateSittyu = False
                    End If
                End If
                dr = dt.Rows.Find(strBunrui & "JigyouCd")
                If Not dr Is Nothing Then
                    .JigyouCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "BukaCd")
                If Not dr Is Nothing Then
                    .BukaCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "TanCd")
                If Not dr Is Nothing Then
                    .TanCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskCd")
                If Not dr Is Nothing Then
                    .SirskCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "ChokusoCd")
                If Not dr Is Nothing Then
                    .ChokusoCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "ShipVia_Like")
                If Not dr Is Nothing Then
                    .ShipVia_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "TukaCd")
                If Not dr Is Nothing Then
                    .TukaCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "RateFr")
                If Not dr Is Nothing Then
                    .RateFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "RateTo")
                If Not dr Is Nothing Then
                    .RateTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "Gotantou_Like")
                If Not dr Is Nothing Then
                    .Gotantou_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "TikuCd")
                If Not dr Is Nothing Then
                    .TikuCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "Kenmei_Like")
                If Not dr Is Nothing Then
                    .Kenmei_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "Tekiyou_Like")
                If Not dr Is Nothing Then
                    .Tekiyou_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "Memo_Like")
                If Not dr Is Nothing Then
                    .Memo_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "Torihiki_Kake")
                If Not dr Is Nothing Then
                    ' IIf returns Object, and the Boolean is unboxed on assignment.
                    .Torihiki_Kake = IIf(dr("UNYO_VAL") = "1", True, False)
                End If
                dr = dt.Rows.Find(strBunrui & "Torihiki_Miha")
                If Not dr Is Nothing Then
                    .Torihiki_Miha = IIf(dr("UNYO_VAL") = "1", True, False)
                End If
                dr = dt.Rows.Find(strBunrui & "Torihiki_Gen")
                If Not dr Is Nothing Then
                    .Torihiki_Gen = IIf(dr("UNYO_VAL") = "1", True, False)
                End If
                dr = dt.Rows.Find(strBunrui & "Torihiki_Mae")
                If Not dr Is Nothing Then
                    .Torihiki_Mae = IIf(dr("UNYO_VAL") = "1", True, False)
                End If
                dr = dt.Rows.Find(strBunrui & "InpmanCd")
                If Not dr Is Nothing Then
                    .InpmanCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "ChgYmdFr")
                If Not dr Is Nothing Then
                    .ChgYmdFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "ChgYmdTo")
                If Not dr Is Nothing Then
                    .ChgYmdTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "DenkuCd")
                If Not dr Is Nothing Then
                    .DenkuCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SoukoCd")
                If Not dr Is Nothing Then
                    .SoukoCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "JyuNoFr")
                If Not dr Is Nothing Then
                    .JyuNoFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "JyuNoTo")
                If Not dr Is Nothing Then
                    .JyuNoTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "PrdNoFr")
                If Not dr Is Nothing Then
                    .PrdNoFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "PrdNoTo")
                If Not dr Is Nothing Then
                    .PrdNoTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinCdFr")
                If Not dr Is Nothing Then
                    .HinCdFr = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strBunrui & "HinCdTo")
                If Not dr Is Nothing Then
                    .HinCdTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "Hinmei_Like")
                If Not dr Is Nothing Then
                    .Hinmei_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinNm2_Like")
                If Not dr Is Nothing Then
                    .HinNm2_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "IriSurFr")
                If Not dr Is Nothing Then
                    .IriSurFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "IriSurTo")
                If Not dr Is Nothing Then
                    .IriSurTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "CaseSurFr")
                If Not dr Is Nothing Then
                    .CaseSurFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "CaseSurTo")
                If Not dr Is Nothing Then
                    .CaseSurTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinSyuCd")
                If Not dr Is Nothing Then
                    .HinSyuCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "KazeiCd")
                If Not dr Is Nothing Then
                    .KazeiCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SurFr")
                If Not dr Is Nothing Then
                    .SurFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SurTo")
                If Not dr Is Nothing Then
                    .SurTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "JurFr")
                If Not dr Is Nothing Then
                    .JurFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "JurTo")
                If Not dr Is Nothing Then
                    .JurTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "TankaFr")
                If Not dr Is Nothing Then
                    .TankaFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "TankaTo")
                If Not dr Is Nothing Then
                    .TankaTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "KinFr")
                If Not dr Is Nothing Then
                    .KinFr = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "KinTo")
                If Not dr Is Nothing Then
                    .KinTo = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "Bikou_Like")
                If Not dr Is Nothing Then
                    .Bikou_Like = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "Mark")
                If Not dr Is Nothing Then
                    .Mark = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskKbn1")
                If Not dr Is Nothing Then
                    .SirskKbn1 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskKbn2")
                If Not dr Is Nothing Then
                    .SirskKbn2 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskKbn3")
                If Not dr Is Nothing Then
                    .SirskKbn3 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskKbn4")
                If Not dr Is Nothing Then
                    .SirskKbn4 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskKbn5")
                If Not dr Is Nothing Then
                    .SirskKbn5 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strBunrui & "SirskBnrCd1")
                If Not dr Is Nothing Then
                    .SirskBnrCd1 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskBnrCd2")
                If Not dr Is Nothing Then
                    .SirskBnrCd2 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskBnrCd3")
                If Not dr Is Nothing Then
                    .SirskBnrCd3 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskBnrCd4")
                If Not dr Is Nothing Then
                    .SirskBnrCd4 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskBnrCd5")
                If Not dr Is Nothing Then
                    .SirskBnrCd5 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirskSime")
                If Not dr Is Nothing Then
                    .SirskSime = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirJigyouCd")
                If Not dr Is Nothing Then
                    .SirJigyouCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirBukaCd")
                If Not dr Is Nothing Then
                    .SirBukaCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "SirTanCd")
                If Not dr Is Nothing Then
                    .SirTanCd = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinKbn1")
                If Not dr Is Nothing Then
                    .HinKbn1 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinKbn2")
                If Not dr Is Nothing Then
                    .HinKbn2 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinKbn3")
                If Not dr Is Nothing Then
                    .HinKbn3 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinKbn4")
                If Not dr Is Nothing Then
                    .HinKbn4 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinKbn5")
                If Not dr Is Nothing Then
                    .HinKbn5 = dr("UNYO_VAL")
                End If

                dr = dt.Rows.Find(strBunrui & "HinBnrCd1")
                If Not dr Is Nothing Then
                    .HinBnrCd1 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinBnrCd2")
                If Not dr Is Nothing Then
                    .HinBnrCd2 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinBnrCd3")
                If Not dr Is Nothing Then
                    .HinBnrCd3 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinBnrCd4")
                If Not dr Is Nothing Then
                    .HinBnrCd4 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinBnrCd5")
                If Not dr Is Nothing Then
                    .HinBnrCd5 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "HinBnrCd6")
                If Not dr Is Nothing Then
                    .HinBnrCd6 = dr("UNYO_VAL")
                End If
                dr = dt.Rows.Find(strBunrui & "KaiPage")
                If Not dr Is Nothing Then
                    If dr("UNYO_VAL") = "1" Then
                        .KaiPage = True
                    Else
                        .KaiPage = False
                    End If

                End If
                dr = dt.Rows.Find(strBunrui & "DesignSheetNm")
                If Not dr Is Nothing Then
                    .DesignSheetNm = dr("UNYO_VAL")
                End If
            End With
            li_Ret = 0
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
            & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            ' Errors from Dispose are swallowed, so they cannot replace the result or the message.
            Try
                If Not ds Is Nothing Then
                    ds.Dispose()
                End If
            Catch ex As Exception
            End Try
        End Try
        Return li_Ret
    End Function
    ''' <summary>
    ''' Holds every filter, sort key and layout choice for one run. Initialize must be called first,
    ''' because the arrays and lists are Nothing until it runs. Key and the ColNm arrays have four
    ''' slots with index 0 unused; keys 1 to 3 are used.
    ''' </summary>
    Public Structure Joken
        ''' <summary>
        ''' Sets every field to its default and allocates the arrays and lists. SetUserJoken and
        ''' SetDefaultJoken both call it before filling in values.
        ''' </summary>
        Public Sub Initialize()
            DenYmdFr = ""
            DenYmdTo = ""
            NoukiYmdFr = ""
            NoukiYmdTo = ""
            MeiNoukiYmdFr = ""
            MeiNoukiYmdTo = ""
            ' ReDim with upper bound 3 gives four slots, 0 to 3.
            ReDim ColNm_Key(3)
            ColNm_Key(0) = ""
            ColNm_Key(1) = ""
            ColNm_Key(2) = ""
            ColNm_Key(3) = ""
            ReDim ColNm_KeyRm(3)
            ColNm_KeyRm(0) = ""
            ColNm_KeyRm(1) = ""
            ColNm_KeyRm(2) = ""
            ColNm_KeyRm(3) = ""
            ' ReDim fills the new Boolean slots with False.
            ReDim ColNm_KeyIsDate(3)
            NeedZanSyukei = False
            JokenNm = ""
            ReDim Key(3)
            Key(0) = ""
            Key(1) = ""
            Key(2) = ""
            Key(3) = ""
            ' By default slots 0 and 1 are on and slots 2 and 3 are off.
            ReDim GokeiOn(3)
            GokeiOn(0) = True
            GokeiOn(1) = True
            GokeiOn(2) = False
            GokeiOn(3) = False
            SyukeiGokei = False
            ' Two-line output is the default.
            LineCount = 2
            MeisaiMemo = False
            ' Tax-included amounts are the default. The ZEIDEN_FL limits in MakeJoinTblSQL and
            ' MakeJokenSQL therefore stay off unless the receipt filter is 残 or 済.
            ZeiKomi = True
            NouhinState = enmJokenNouhin.All
            ' New lists replace the old ones, and a copy of the structure taken earlier keeps
            ' pointing at the old lists.
            Hyoji_1 = New List(Of CellDef)
            Hyoji_2 = New List(Of CellDef)
            HtuNoFr = ""
            HtuNoTo = ""
            HtuStateMitumori = True
            HtuStateHattyu = True
            HtuStateSittyu = False
            JigyouCd = ""
            BukaCd = ""
            TanCd = ""
            SirskCd = ""
            ChokusoCd = ""
            ShipVia_Like = ""
            TukaCd = ""
            RateFr = ""
            RateTo = ""
            Gotantou_Like = ""
            TikuCd = ""
            Kenmei_Like = ""
            Tekiyou_Like = ""
            Memo_Like = ""
            ' With all four trade flags on, MakeJokenSQL adds no trade condition.
            Torihiki_Kake = True
            Torihiki_Miha = True
            Torihiki_Gen = True
            Torihiki_Mae = True
            InpmanCd = ""
            ChgYmdFr = ""
            ChgYmdTo = ""
            DenkuCd = ""
            SoukoCd = ""
            JyuNoFr = ""
            JyuNoTo = ""
            PrdNoFr = ""
            PrdNoTo = ""
            HinCdFr = ""
            HinCdTo = ""
            Hinmei_Like = ""
            HinNm2_Like = ""
            IriSurFr = ""
            IriSurTo = ""
            CaseSurFr = ""
            CaseSurTo = ""
            HinSyuCd = ""
            KazeiCd = ""
            SurFr = ""
            SurTo = ""
            JurFr = ""
            JurTo = ""
            TankaFr = ""
            TankaTo = ""
            KinFr = ""
            KinTo = ""

            SirskCd = ""
            Bikou_Like = ""
            Mark = ""

            SirskKbn1 = ""
            SirskKbn2 = ""
            SirskKbn3 = ""
            SirskKbn4 = ""
            SirskKbn5 = ""

            SirskBnrCd1 = ""
            SirskBnrCd2 = ""
            SirskBnrCd3 = ""
            SirskBnrCd4 = ""
            SirskBnrCd5 = ""
            SirskSime = ""
            SirJigyouCd = ""
            SirBukaCd = ""
            SirTanCd = ""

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
        Public DenYmdFr As String
        Public DenYmdTo As String
        Public NoukiYmdFr As String
        Public NoukiYmdTo As String
        Public MeiNoukiYmdFr As String
        Public MeiNoukiYmdTo As String
        ''' <summary>
        ''' GetData fills ColNm_Key and ColNm_KeyRm with the result column names for each key's code
        ''' and label.
        ''' </summary>
        Public ColNm_Key As String()
        Public ColNm_KeyRm As String()
        Public ColNm_KeyIsDate As Boolean()
        ''' <summary>
        ''' GetData sets this and MakeJoinTblSQL reads it to decide whether NYUUKA is joined.
        ''' </summary>
        Public NeedZanSyukei As Boolean

        Public JokenNm As String
        ''' <summary>
        ''' Sort and grouping key names, in the texts SetSortCombo offers. Slot 0 is never read.
        ''' </summary>
        Public Key As String()
        Public GokeiOn As Boolean()
        Public SyukeiGokei As Boolean
        ''' <summary>
        ''' 1 means one-line output, and GetData treats any other value as the two-line layout.
        ''' </summary>
        Public LineCount As Integer
        Public MeisaiMemo As Boolean
        Public ZeiKomi As Boolean
        Public NouhinState As enmJokenNouhin
        ''' <summary>
        ''' The display columns of the first and second output rows, in order. AddHyoji makes each
        ''' CellDef's pt.X equal its index.
        ''' </summary>
        Public Hyoji_1 As List(Of CellDef)
        Public Hyoji_2 As List(Of CellDef)

        Public HtuNoFr As String
        Public HtuNoTo As String
        Public HtuStateMitumori As Boolean
        Public HtuStateHattyu As Boolean
        Public HtuStateSittyu As Boolean
        Public JigyouCd As String
        Public BukaCd As String
        Public TanCd As String
        Public SirskCd As String
        Public ChokusoCd As String

        Public ShipVia_Like As String
        Public TukaCd As String
        Public RateFr As String
        Public RateTo As String
        Public Gotantou_Like As String
        Public TikuCd As String
        Public Kenmei_Like As String
        Public Tekiyou_Like As String
        Public Memo_Like As String
        Public Torihiki_Kake As Boolean
        Public Torihiki_Miha As Boolean
        Public Torihiki_Gen As Boolean
        Public Torihiki_Mae As Boolean
        Public InpmanCd As String
        Public ChgYmdFr As String
        Public ChgYmdTo As String
        Public DenkuCd As String
        Public SoukoCd As String
        Public JyuNoFr As String
        Public JyuNoTo As String
        ''' <summary>
        ''' Kept as text. MakeJokenSQL uses it only when IsNumeric accepts it.
        ''' </summary>
        Public PrdNoFr As String
        Public PrdNoTo As String
        Public HinCdFr As String
        Public HinCdTo As String
        Public Hinmei_Like As String
        Public HinNm2_Like As String
        Public IriSurFr As String
        Public IriSurTo As String
        Public CaseSurFr As String
        Public CaseSurTo As String
        Public HinSyuCd As String
        Public KazeiCd As String
        Public SurFr As String
        Public SurTo As String
        Public JurFr As String
        Public JurTo As String
        Public TankaFr As String
        Public TankaTo As String

        Public KinFr As String
        Public KinTo As String

        Public Bikou_Like As String
        ''' <summary>
        ''' Mark is kept as text. MakeJokenSQL adds its filter only when the text is numeric.
        ''' </summary>
        Public Mark As String
        Public SirskKbn1 As String
        Public SirskKbn2 As String
        Public SirskKbn3 As String
        Public SirskKbn4 As String
        Public SirskKbn5 As String

        Public SirskBnrCd1 As String
        Public SirskBnrCd2 As String
        Public SirskBnrCd3 As String
        Public SirskBnrCd4 As String
        Public SirskBnrCd5 As String
        Public SirskSime As String
        Public SirJigyouCd As String
        Public SirBukaCd As String
        Public SirTanCd As String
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
        ''' Appends a column to row 1 or 2 and sets its position. Row-1 columns after the first take
        ''' a saved width from the INI key "発注明細表_&lt;JokenNm&gt;_幅", indexed by column position.
        ''' Text that is not a positive integer keeps the default width. Row-2 columns always keep
        ''' the default.
        ''' </summary>
        Public Sub AddHyoji(ByVal PI_hyojiNo As Integer, ByVal PI_cellDef As CellDef)
            ' Any row number other than 2 goes to row 1.
            If PI_hyojiNo = 2 Then
                ' X is the count before adding, so it equals the new column's index.
                PI_cellDef.pt.X = Hyoji_2.Count
                PI_cellDef.pt.Y = 1
                Hyoji_2.Add(PI_cellDef)
            Else
                PI_cellDef.pt.X = Hyoji_1.Count
                PI_cellDef.pt.Y = 0
                ' The first row-1 column never reads a saved width. Example: the fourth column has
                ' index 3 and reads entry 3 of the preset's width key.
                If Hyoji_1.Count > 0 Then
                    Dim strVal As String = ""
                    Dim li_wd As Integer
                    ' The lookup uses m_Joken.JokenNm, not this instance's own name, so the name
                    ' has to be set on m_Joken before columns are added.
                    Com05_IniGet(gstrMyPgIniFullPath, "発注明細表_" & m_Joken.JokenNm & "_幅", Hyoji_1.Count, strVal)
                    If strVal <> "" Then
                        Try
                            ' li_wd is reset first, so a failed conversion leaves 0 and the
                            ' default width stays.
                            li_wd = 0
                            ' Non-numeric text makes CInt throw. The empty Catch absorbs the
                            ' error, and li_wd stays at 0.
                            li_wd = CInt(strVal)
                        Catch ex As Exception

                        End Try
                        If li_wd > 0 Then
                            PI_cellDef.cellWidth = li_wd
                        End If
                    End If
                End If
                ' The column is added after its width is settled, so the Count read above was
                ' still the new index.
                Hyoji_1.Add(PI_cellDef)
            End If
        End Sub
    End Structure
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="PI_KoumokuID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeCellDef(ByVal PI_KoumokuID As String) As CellDef
        ' Builds a column definition from its ID. The ID and the heading both default to the ID
        ' itself, and a few headings are replaced by configured labels. fieldNm names the result
        ' column to read.
        Dim typCellDef As New CellDef
        ' Initialize sets the fallback values that an unknown or blank ID keeps.
        typCellDef.Initialize()

        typCellDef.ID = PI_KoumokuID
        typCellDef.JpnNm = PI_KoumokuID
        ' Example: "数量" gives the heading 数量, field SUR, type Sur and width 85.
        Select Case PI_KoumokuID
            Case "発注No"
                typCellDef.fieldNm = "HTU_NO"
                typCellDef.cellType = enmCellType.RightTxt
                typCellDef.cellWidth = 70
            Case "発注日"
                typCellDef.fieldNm = "DEN_YMD"
                typCellDef.cellWidth = 84
                typCellDef.format = enmOutFormat.day
            Case "納期"
                typCellDef.fieldNm = "NOUKI_YMD"
                typCellDef.cellWidth = 84
                typCellDef.format = enmOutFormat.day
            Case "現掛区分"
                typCellDef.fieldNm = "GENKAKE_NM"
                typCellDef.cellWidth = 80
            Case "仕入先ｺｰﾄﾞ"
                typCellDef.fieldNm = "SIRSK_CD"
                typCellDef.cellWidth = 110
            Case "仕入先略名"
                typCellDef.fieldNm = "SIRSK_RM"
                typCellDef.cellWidth = 150
            Case "仕入先名１"
                typCellDef.fieldNm = "SIRSK_NM1"
                typCellDef.cellWidth = 180
            Case "仕入先名２"
                typCellDef.fieldNm = "SIRSK_NM2"
                typCellDef.cellWidth = 100
            Case "担当者ｺｰﾄﾞ"
                typCellDef.fieldNm = "TAN_CD"
                typCellDef.cellWidth = 40
            Case "担当者名"
                typCellDef.fieldNm = "TAN_RM"
                typCellDef.cellWidth = 90
            Case "直送先名１"
                typCellDef.fieldNm = "CHOKUSO_NM1"
                typCellDef.cellWidth = 180
            Case "直送先名２"
                typCellDef.fieldNm = "CHOKUSO_NM2"
                typCellDef.cellWidth = 100
            Case "直送先〒"
                typCellDef.fieldNm = "POST_NO"
                typCellDef.cellWidth = 80
            Case "直送先住所１"
                typCellDef.fieldNm = "ADR1"
                typCellDef.cellWidth = 180
            Case "直送先住所２"
                typCellDef.fieldNm = "ADR2"
                typCellDef.cellWidth = 120
            Case "直送先TEL"
                typCellDef.fieldNm = "TELNO"
                typCellDef.cellWidth = 100
            Case "直送先FAX"
                typCellDef.fieldNm = "FAXNO"
                typCellDef.cellWidth = 100
            Case "地区名"
                typCellDef.fieldNm = "TIKU_NM"
                typCellDef.cellWidth = 80
            Case "ご担当者名"
                typCellDef.fieldNm = "GOTANTOU"
                typCellDef.cellWidth = 150
            Case "摘要１"
                typCellDef.fieldNm = "TEKI_NM1"
                typCellDef.cellWidth = 150
            Case "摘要２"
                typCellDef.fieldNm = "TEKI_NM2"
                typCellDef.cellWidth = 150
            Case "件名"
                typCellDef.fieldNm = "KENMEI"
                typCellDef.cellWidth = 150
            Case "メモ"
                typCellDef.fieldNm = "MEMO"
                typCellDef.cellWidth = 150
            Case "インポート"
                typCellDef.JpnNm = "インポート"
                typCellDef.fieldNm = "IMPORT_STR"
                typCellDef.cellWidth = 100
            Case "行No"
                typCellDef.fieldNm = "LINE_NO"
                typCellDef.cellType = enmCellType.RightTxt
                typCellDef.cellWidth = 54
            Case "生産No-行No"
                typCellDef.fieldNm = "PRD_NO_LINE_NO"
                typCellDef.cellType = enmCellType.RightTxt
                typCellDef.cellWidth = 100
            Case "入荷"
                typCellDef.fieldNm = "NYUUKA_FL"
                typCellDef.cellWidth = 54
            Case "伝区"
                typCellDef.fieldNm = "DENKU_RM"
                typCellDef.cellWidth = 54
            Case "商品ｺｰﾄﾞ"
                typCellDef.fieldNm = "HIN_CD"
                typCellDef.cellWidth = 110
            Case "品名"
                typCellDef.fieldNm = "HIN_NM1"
                typCellDef.cellWidth = 150
            Case "型番・規格"
                ' The heading comes from gstrKIKAKU_TITLE while the ID stays 型番・規格, so saved
                ' presets still load when the label changes.
                typCellDef.JpnNm = gstrKIKAKU_TITLE '"型番・規格"
                typCellDef.fieldNm = "KIKAKU"
                typCellDef.cellWidth = 84
            Case "明細納期"
                typCellDef.fieldNm = "MEI_NOUKI_YMD"
                typCellDef.cellWidth = 84
                typCellDef.format = enmOutFormat.day
            Case "入数"
                typCellDef.fieldNm = "IRI_SUR"
                typCellDef.cellType = enmCellType.Kin
                typCellDef.cellWidth = 60
            Case "ケース"
                typCellDef.fieldNm = "CASE_SUR"
                typCellDef.cellType = enmCellType.Kin
                typCellDef.cellWidth = 80
            Case "単価区分"
                typCellDef.fieldNm = "TANKAFL_NM"
                typCellDef.cellWidth = 90
            Case "倉庫"
                typCellDef.fieldNm = "SOUKO_RM"
                typCellDef.cellWidth = 80
            Case "数量"
                typCellDef.fieldNm = "SUR"
                typCellDef.cellType = enmCellType.Sur
                typCellDef.cellWidth = 85
            Case "重量"
                typCellDef.fieldNm = "JUR"
                typCellDef.cellType = enmCellType.Jur
                typCellDef.cellWidth = 85
            Case "重単"
                typCellDef.fieldNm = "JUR_TANI_NM"
                typCellDef.cellWidth = 60
            Case "単位"
                typCellDef.fieldNm = "TANI_NM"
                typCellDef.cellWidth = 60
            Case "単価"
                typCellDef.fieldNm = "TANKA"
                typCellDef.cellType = enmCellType.Tnk
                typCellDef.cellWidth = 85
            Case "種別"
                typCellDef.fieldNm = "HIN_SYU_RM"
                typCellDef.cellWidth = 60
            Case "金額"
                typCellDef.fieldNm = "KIN"
                typCellDef.cellType = enmCellType.Kin
                typCellDef.cellWidth = 85
            Case "仕入先"
                typCellDef.fieldNm = "SIRSK_RM"
                typCellDef.cellWidth = 150
            Case "備考１"
                typCellDef.fieldNm = "BIKOU"
                typCellDef.cellWidth = 150
            Case "備考２"
                typCellDef.fieldNm = "BIKOU2"
                typCellDef.cellWidth = 150
            Case "ﾏｰｸ"
                typCellDef.fieldNm = "CHECK_MK"
                typCellDef.cellWidth = 60
            Case "受注No-行No"
                typCellDef.fieldNm = "JYU_NO_LINE_NO"
                typCellDef.cellType = enmCellType.RightTxt
                typCellDef.cellWidth = 100
            ' ZAN_SUR is in GetData's result only when NeedZanSyukei is set. GetData sets it when
            ' a column with this ID is displayed.
            Case "発注残"
                typCellDef.fieldNm = "ZAN_SUR"
                typCellDef.cellType = enmCellType.Sur
                typCellDef.cellWidth = 85
            ' CHG_YMD is already formatted by GetData's CONVERT style 111, so its format stays
            ' none, unlike the other date columns.
            Case "更新日"
                typCellDef.fieldNm = "CHG_YMD"
                typCellDef.cellWidth = 84
            Case "支払先ｺｰﾄﾞ"
                typCellDef.fieldNm = "SIHSK_CD"
                typCellDef.cellWidth = 110
            Case "支払先略名"
                typCellDef.fieldNm = "SIHSK_RM"
                typCellDef.cellWidth = 150
            Case "支払先名１"
                typCellDef.fieldNm = "SIHSK_NM1"
                typCellDef.cellWidth = 180
            Case "支払先名２"
                typCellDef.fieldNm = "SIHSK_NM2"
                typCellDef.cellWidth = 100
            ' Item class columns keep a fixed ID but take their heading from the configured label.
            Case "商品分類１"
                typCellDef.JpnNm = gstrHIN_BNR1 '"商品分類１"
                typCellDef.fieldNm = "HIN_BNR_NM1"
                typCellDef.cellWidth = 100
            Case "商品分類２"
                typCellDef.JpnNm = gstrHIN_BNR2 '"商品分類２"
                typCellDef.fieldNm = "HIN_BNR_NM2"
                typCellDef.cellWidth = 100
            Case "商品分類３"
                typCellDef.JpnNm = gstrHIN_BNR3 '"商品分類３"
                typCellDef.fieldNm = "HIN_BNR_NM3"
                typCellDef.cellWidth = 100
            Case "商品分類４"
                typCellDef.JpnNm = gstrHIN_BNR4 '"商品分類４"
                typCellDef.fieldNm = "HIN_BNR_NM4"
                typCellDef.cellWidth = 100
            Case "商品分類５"
                typCellDef.JpnNm = gstrHIN_BNR5 '"商品分類５"
                typCellDef.fieldNm = "HIN_BNR_NM5"
                typCellDef.cellWidth = 100
            Case "商品分類６"
                typCellDef.JpnNm = gstrHIN_BNR6 '"商品分類６"
                typCellDef.fieldNm = "HIN_BNR_NM6"
                typCellDef.cellWidth = 100
            ' Supplier class headings stay the same as the ID text.
            Case "仕入先分類１"
                typCellDef.fieldNm = "SIRSK_BNR_NM1"
                typCellDef.cellWidth = 110
            Case "仕入先分類２"
                typCellDef.fieldNm = "SIRSK_BNR_NM2"
                typCellDef.cellWidth = 110
            Case "仕入先分類３"
                typCellDef.fieldNm = "SIRSK_BNR_NM3"
                typCellDef.cellWidth = 110
            Case "仕入先分類４"
                typCellDef.fieldNm = "SIRSK_BNR_NM4"
                typCellDef.cellWidth = 110
            Case "仕入先分類５"
                typCellDef.fieldNm = "SIRSK_BNR_NM5"
                typCellDef.cellWidth = 110
            Case "税区分"
                typCellDef.fieldNm = "KAZEI_RM"
                typCellDef.cellWidth = 80
            ' A blank ID makes a spacer: a full-width-space heading and no field.
            Case ""
                typCellDef.JpnNm = "　"

            ' An unknown ID shows a message but still returns a column with no field, so loading
            ' carries on.
            Case Else
                MessageBox.Show(PI_KoumokuID & "は定義されていません")
        End Select
        Return typCellDef
    End Function
    ''' <summary>
    '''デフォルト条件セット
    ''' </summary>
    ''' <param name="PI_JokenNm">条件名</param>
    ''' <param name="PO_ErrMsg">クラスエラーメッセージ（オプション）</param>
    ''' <returns>正常：0、異常：ー1</returns>
    ''' <remarks></remarks>
    Public Function SetDefaultJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        ' Fills m_Joken with the built-in preset chosen by name. Returns 0, or -255 with a message
        ' for an unknown name. Each preset sets JokenNm before adding columns, because AddHyoji
        ' looks up saved widths by that name.
        Dim li_Ret As Integer = -255

        Try
            PO_ErrMsg = ""
            ' The reset runs before the name is checked, so an unknown name still leaves m_Joken
            ' at its defaults.
            m_Joken.Initialize()

            Select Case PI_JokenNm
                ' The Case texts must match the caller's names exactly, and some of them contain a
                ' full-width space before the parenthesis.
                Case "仕入先別発注明細表(２行形式)"
                    With m_Joken
                        .JokenNm = "仕入先別発注明細表(２行形式)"

                        ' DesignSheetNm is saved and restored with the preset like any other
                        ' setting.
                        .DesignSheetNm = "仕入先別発注明細表２"
                        ' Key(1) and Key(2) set the sort order and the control breaks, and Key(3)
                        ' stays blank.
                        .Key(1) = "仕入先"
                        .Key(2) = "発注No"
                        .Key(3) = ""
                        .LineCount = 2

                        ' The office filter starts at the login office only when
                        ' gunyKNSK_INIT_JIGYOU is set to LoginJigyou.
                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        ' Two-line presets add to row 1 and row 2 in turn, so both lists keep the
                        ' same length; GetData's trimming relies on this.
                        .AddHyoji(1, MakeCellDef("仕入先ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("仕入先略名"))

                        .AddHyoji(1, MakeCellDef("発注No"))

                        .AddHyoji(2, MakeCellDef("発注日"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(2, MakeCellDef("倉庫"))
                        .AddHyoji(1, MakeCellDef("伝区"))
                        .AddHyoji(2, MakeCellDef("行No"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("品名"))

                        .AddHyoji(1, MakeCellDef("明細納期"))
                        .AddHyoji(2, MakeCellDef("型番・規格"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(2, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("重単"))
                        .AddHyoji(2, MakeCellDef("単位"))
                        ' This blank row-1 column pairs with 単価 in row 2.
                        .AddHyoji(1, MakeCellDef(""))
                        .AddHyoji(2, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("受注No-行No"))
                        .AddHyoji(2, MakeCellDef("金額"))
                        .AddHyoji(1, MakeCellDef("備考１"))
                        .AddHyoji(2, MakeCellDef("備考２"))

                    End With
                Case "商品別発注明細表　(２行形式)"
                    With m_Joken
                        .JokenNm = "商品別発注明細表　(２行形式)"

                        .DesignSheetNm = "商品別発注明細表２"
                        .Key(1) = "商品"
                        .Key(2) = "発注No"
                        .Key(3) = ""
                        .LineCount = 2

                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("品名"))
                        .AddHyoji(1, MakeCellDef("倉庫"))
                        .AddHyoji(2, MakeCellDef("型番・規格"))

                        .AddHyoji(1, MakeCellDef("仕入先ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("仕入先略名"))
                        .AddHyoji(1, MakeCellDef("発注No"))

                        .AddHyoji(2, MakeCellDef("発注日"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(2, MakeCellDef("明細納期"))
                        .AddHyoji(1, MakeCellDef("伝区"))
                        .AddHyoji(2, MakeCellDef("行No"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(2, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("重単"))
                        .AddHyoji(2, MakeCellDef("単位"))
                        ' This blank row-1 column pairs with 単価 in row 2, as in the supplier
                        ' preset.
                        .AddHyoji(1, MakeCellDef(""))
                        .AddHyoji(2, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("受注No-行No"))
                        .AddHyoji(2, MakeCellDef("金額"))
                        .AddHyoji(1, MakeCellDef("備考１"))
                        .AddHyoji(2, MakeCellDef("備考２"))
                    End With
                Case "担当者別発注明細表　(２行形式)"
                    With m_Joken
                        .JokenNm = "担当者別発注明細表　(２行形式)"

                        .DesignSheetNm = "担当者別発注明細表２"
                        .Key(1) = "担当者"
                        .Key(2) = "仕入先"
                        .Key(3) = ""
                        .LineCount = 2

                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(2, MakeCellDef("倉庫"))
                        .AddHyoji(1, MakeCellDef("仕入先ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("仕入先略名"))
                        .AddHyoji(1, MakeCellDef("発注No"))

                        .AddHyoji(2, MakeCellDef("発注日"))

                        .AddHyoji(1, MakeCellDef("伝区"))
                        .AddHyoji(2, MakeCellDef("行No"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(2, MakeCellDef("品名"))
                        .AddHyoji(1, MakeCellDef("明細納期"))
                        .AddHyoji(2, MakeCellDef("型番・規格"))
                        .AddHyoji(1, MakeCellDef("重量"))
                        .AddHyoji(2, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("重単"))
                        .AddHyoji(2, MakeCellDef("単位"))
                        .AddHyoji(1, MakeCellDef(""))
                        .AddHyoji(2, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("受注No-行No"))
                        .AddHyoji(2, MakeCellDef("金額"))
                        .AddHyoji(1, MakeCellDef("備考１"))
                        .AddHyoji(2, MakeCellDef("備考２"))
                    End With
                Case "仕入先別発注明細表(１行形式)"
                    With m_Joken
                        .JokenNm = "仕入先別発注明細表(１行形式)"

                        .DesignSheetNm = "仕入先別発注明細表１"
                        .Key(1) = "仕入先"
                        .Key(2) = "発注No"
                        .Key(3) = ""
                        .LineCount = 1

                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        ' One-line presets add only to row 1, so Hyoji_2 stays empty, as GetData's
                        ' one-line trimming expects.
                        .AddHyoji(1, MakeCellDef("仕入先ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("仕入先略名"))

                        .AddHyoji(1, MakeCellDef("発注No"))

                        .AddHyoji(1, MakeCellDef("発注日"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("品名"))

                        .AddHyoji(1, MakeCellDef("型番・規格"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("金額"))
                        .AddHyoji(1, MakeCellDef("受注No-行No"))

                    End With
                Case "商品別発注明細表　(１行形式)"
                    With m_Joken
                        .JokenNm = "商品別発注明細表　(１行形式)"

                        .DesignSheetNm = "商品別発注明細表１"
                        .Key(1) = "商品"
                        .Key(2) = "発注No"
                        .Key(3) = ""
                        .LineCount = 1

                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("品名"))
                        .AddHyoji(1, MakeCellDef("型番・規格"))

                        .AddHyoji(1, MakeCellDef("発注No"))
                        .AddHyoji(1, MakeCellDef("発注日"))

                        .AddHyoji(1, MakeCellDef("仕入先ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("仕入先略名"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("明細納期"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("金額"))
                        .AddHyoji(1, MakeCellDef("受注No-行No"))

                    End With
                Case "担当者別発注明細表(１行形式)"
                    With m_Joken
                        .JokenNm = "担当者別発注明細表(１行形式)"

                        .DesignSheetNm = "担当者別発注明細表１"
                        .Key(1) = "担当者"
                        .Key(2) = "仕入先"
                        .Key(3) = ""
                        .LineCount = 1

                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        .AddHyoji(1, MakeCellDef("担当者名"))

                        .AddHyoji(1, MakeCellDef("仕入先ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("仕入先略名"))

                        .AddHyoji(1, MakeCellDef("発注No"))
                        .AddHyoji(1, MakeCellDef("発注日"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("品名"))

                        .AddHyoji(1, MakeCellDef("型番・規格"))
                        .AddHyoji(1, MakeCellDef("明細納期"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("単価"))
                        .AddHyoji(1, MakeCellDef("金額"))
                        .AddHyoji(1, MakeCellDef("受注No-行No"))

                    End With
                Case "発注残明細表"
                    With m_Joken
                        .JokenNm = "発注残明細表"

                        .DesignSheetNm = "発注残明細表"
                        .Key(1) = "発注No"
                        .Key(2) = ""
                        .Key(3) = ""
                        .LineCount = 1
                        ' This preset keeps only open lines. GetData therefore computes
                        ' outstanding quantities, which the 発注残 column needs.
                        .NouhinState = enmJokenNouhin.Zan
                        ' Only the 発注 status flag stays on for this preset.
                        .HtuStateMitumori = False
                        .HtuStateHattyu = True
                        .HtuStateSittyu = False
                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If

                        .AddHyoji(1, MakeCellDef("発注No"))
                        .AddHyoji(1, MakeCellDef("発注日"))
                        .AddHyoji(1, MakeCellDef("商品ｺｰﾄﾞ"))
                        .AddHyoji(1, MakeCellDef("品名"))

                        .AddHyoji(1, MakeCellDef("型番・規格"))
                        .AddHyoji(1, MakeCellDef("数量"))
                        .AddHyoji(1, MakeCellDef("発注残"))

                        .AddHyoji(1, MakeCellDef("仕入先ｺｰﾄﾞ"))

                        .AddHyoji(1, MakeCellDef("仕入先略名"))
                        .AddHyoji(1, MakeCellDef("明細納期"))
                        .AddHyoji(1, MakeCellDef("担当者名"))
                        .AddHyoji(1, MakeCellDef("受注No-行No"))

                    End With
                Case "発注合計表"
                    With m_Joken
                        .Initialize()
                        .JokenNm = "発注合計表"

                        .DesignSheetNm = "発注合計表"
                        ' With Key(3) blank, SetOtherValue adds one subtotal per supplier plus the
                        ' grand total.
                        .Key(1) = "仕入先"
                        .Key(2) = "商品"
                        .Key(3) = ""
                        If gunyKNSK_INIT_JIGYOU = genmKnskInitJigyou.LoginJigyou Then
                            .JigyouCd = gstrInpJigyou
                        End If
                        ' The totals preset adds no display columns. Its output is grouped by
                        ' supplier and then by item.
                        .SyukeiGokei = True
                    End With
                Case Else
                    PO_ErrMsg = "指定されたデフォルト条件はありません"
                    Exit Try
            End Select
            li_Ret = 0
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace(True)
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
            & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return li_Ret
    End Function

    Public Sub SetSortCombo(ByRef PO_Combo1 As Ctl_GcColorCombo,
                            ByRef PO_Combo2 As Ctl_GcColorCombo,
                            ByRef PO_Combo3 As Ctl_GcColorCombo)

        Dim strErrMsg As String = ""
        ' Fills the three sort-key combos with the names GetData and MakeGokeiSQL recognise. Only
        ' combos 2 and 3 get a blank entry, so the first key always has a value. Index 0 selects
        ' 発注日 in combo 1 and the blank entry in the others. Errors are shown in a message box, not
        ' returned.
        Try
            Dim cmb As Ctl_GcColorCombo
            ' The loop fills all three combos with the same entries.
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
                    ' Clearing first keeps repeated calls from doubling the entries.
                    .Items.Clear()
                    If i <> 1 Then
                        ' Each entry passes the same text twice.
                        .AddList("", "")
                    End If
                    .AddList("発注日", "発注日")
                    ' Only one of the two due-date keys is offered, depending on
                    ' gkinoHTU_USE_NOUKIMEISAI.
                    If gkinoHTU_USE_NOUKIMEISAI Then
                        .AddList("明細納期", "明細納期")
                    Else
                        .AddList("納期", "納期")
                    End If
                    .AddList("仕入先", "仕入先")
                    .AddList("倉庫", "倉庫")
                    .AddList("商品", "商品")
                    ' 直送先 is offered only when gkinoHTU_USE_CHOKUSOSAKI is on.
                    If gkinoHTU_USE_CHOKUSOSAKI Then
                        .AddList("直送先", "直送先")
                    End If
                    .AddList("発注No", "発注No")
                    .AddList("担当者", "担当者")
                    .AddList("商品カナ名", "商品カナ名")

                    ' The item class entries use the configured labels, which GetData and
                    ' MakeGokeiSQL match against gstrHIN_BNR1 to 6.
                    .AddList(gstrHIN_BNR1, gstrHIN_BNR1)
                    .AddList(gstrHIN_BNR2, gstrHIN_BNR2)
                    .AddList(gstrHIN_BNR3, gstrHIN_BNR3)
                    .AddList(gstrHIN_BNR4, gstrHIN_BNR4)
                    .AddList(gstrHIN_BNR5, gstrHIN_BNR5)
                    .AddList(gstrHIN_BNR6, gstrHIN_BNR6)

                    .AddList("仕入先分類１", "仕入先分類１")
                    .AddList("仕入先分類２", "仕入先分類２")
                    .AddList("仕入先分類３", "仕入先分類３")
                    .AddList("仕入先分類４", "仕入先分類４")
                    .AddList("仕入先分類５", "仕入先分類５")
                End With
            Next
            PO_Combo1.SelectedIndex = 0
            PO_Combo2.SelectedIndex = 0
            PO_Combo3.SelectedIndex = 0

        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            strErrMsg = ex.Message & vbCrLf & vbCrLf _
            & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, "発注明細表",
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="PO_ds"></param>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetExportData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        ' Loads export rows for the columns listed in gusrFK12_ColSelect, using the same filters
        ' as the listing. Returns 0, or -255 with PO_ErrMsg set.
        Dim strSql As New System.Text.StringBuilder
        Dim li_Ret As Integer = -255
        Try
            PO_ErrMsg = ""
            Dim li_cnt As Integer
            Dim strCol As String = ""
            ' Joins each selected column's SqlColNm with ", ". Example: entries H.HTU_NO and B.SUR
            ' give "H.HTU_NO, B.SUR".
            For li_cnt = 0 To UBound(gusrFK12_ColSelect)
                If strCol <> "" Then
                    strCol = strCol & ", "
                End If
                strCol = strCol & gusrFK12_ColSelect(li_cnt).SqlColNm
            Next li_cnt

            ' This is a substring match. Any selected column whose SQL text contains ZAN_SUR
            ' triggers the work-table rebuild here and the join below.
            If strCol.IndexOf("ZAN_SUR") >= 0 Then
                ' The rebuild filters with MakeJokenSQL, so it uses the same filters as the export
                ' query below.
                If MakeWkTbl_Nyuuka(PO_ErrMsg) < 0 Then
                    Exit Try
                End If
            End If

            ' Order data number and line number are always selected, so DISTINCT does not merge
            ' separate lines that happen to have equal values.
            strSql.AppendLine("SELECT DISTINCT ")

            '基本キー
            strSql.AppendLine(" B.HDATA_NO, B.LINE_NO, ")

            'データ項目
            strSql.AppendLine(strCol)

            strSql.AppendLine("FROM ")
            ' This FROM clause is written here instead of taken from MakeJoinTblSQL. It adds the
            ' BK and JG joins and has no KZ join. It adds ZEIDEN_FL = 0 only under 残, not in
            ' tax-excluded mode.
            strSql.AppendLine("D21_HTU_HD AS H ")
            strSql.AppendLine("INNER JOIN D22_HTU_BD AS B ON " &
                              " B.HDATA_NO = H.HDATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("INNER JOIN M42_SIRSK AS SK ON " &
                              " SK.SIRSK_CD = H.SIRSK_CD AND SK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M42_SIRSK AS SEQ ON SEQ.SIRSK_CD = SK.SIHSK_CD AND SEQ.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("INNER JOIN C06_DENKU AS DN ON " &
                              " DN.DENKU_CD = B.DENKU_CD AND DN.KAISYA_CD = '" & gstrKaiCd & "' ")
            '未納品分発注残集計したら
            If m_Joken.NouhinState = enmJokenNouhin.Zan Then
                ' Here only the 残 filter adds the ZEIDEN_FL 0 condition. It must stay directly
                ' after the C06_DENKU join line.
                strSql.AppendLine(" AND DN.ZEIDEN_FL = 0 ")
            End If
            '発注残を出力する場合
            If strCol.IndexOf("ZAN_SUR") >= 0 Then
                strSql.AppendLine("LEFT JOIN WLS01_HATTYU_NYUUKA AS NYUUKA ON " &
                                  " NYUUKA.HDATA_NO = B.HDATA_NO AND NYUUKA.HMEI_SEQ = B.HMEI_SEQ AND " &
                                  " NYUUKA.TANID = '" & gstrTanmatu & "' AND NYUUKA.KAISYA_CD = '" & gstrKaiCd & "' ")
            End If
            strSql.AppendLine("LEFT JOIN M34_CHOKUSOSAKI AS CS ON CS.CHOKUSO_CD = H.CHOKUSO_CD AND CS.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' BK and JG join the department and office masters for the export column list.
            strSql.AppendLine("LEFT JOIN M28_BUKA AS BK ON BK.BUKA_CD = H.BUKA_CD AND BK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M20_JIGYOUSYO AS JG ON JG.JIGYOU_CD = H.JIGYOU_CD AND JG.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M27_TIKU AS TI ON " &
                             " TI.TIKU_CD = H.TIKU_CD AND TI.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M62_HIN_SYU AS HNS ON " &
                              " HNS.HIN_SYU_CD = B.HIN_SYU_CD AND HNS.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M50_SOUKO AS SO ON " &
                              " SO.SOUKO_CD = B.SOUKO_CD AND SO.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = B.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")
            For i As Integer = 1 To 6
                strSql.AppendLine("LEFT JOIN M51_HIN_BNR AS HNB" & i & " ON " &
                                  " HNB" & i & ".HIN_BNR_KBN = '" & i & "' AND " &
                                  " HNB" & i & ".HIN_BNR_CD = HN.HIN_BNR_CD" & i & " AND HNB" & i & ".KAISYA_CD = '" & gstrKaiCd & "' ")
            Next
            For i As Integer = 1 To 5
                strSql.AppendLine("LEFT JOIN M41_SIRSK_BNR AS SKB" & i & " ON " &
                                  " SKB" & i & ".SIRSK_BNR_KBN = '" & i & "' AND " &
                                  " SKB" & i & ".SIRSK_BNR_CD = SK.SIRSK_BNR_CD" & i & " AND SKB" & i & ".KAISYA_CD = '" & gstrKaiCd & "' ")
            Next
            strSql.AppendLine("LEFT JOIN M29_TANTO AS SirTN ON " &
                              " SirTN.TAN_CD = SK.EIG_TNT_CD AND SirTN.KAISYA_CD = '" & gstrKaiCd & "' ")

            strSql.AppendLine("LEFT JOIN D07_JYU_BD AS JB ON JB.JDATA_NO = B.JDATA_NO AND JB.JMEI_SEQ = B.JMEI_SEQ AND JB.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine(C_JOIN_PH)

            ' The joins above define the aliases MakeJokenSQL may use. Its trailing "AND " is
            ' closed by the company test below.
            strSql.AppendLine("WHERE " & MakeJokenSQL())
            strSql.AppendLine("H.KAISYA_CD = '" & gstrKaiCd & "' ")

            'SQL生成
            strSql.AppendLine("ORDER BY ")
            ' Each chosen sort column is followed by a comma, which the fixed B.HDATA_NO term then
            ' completes. With SELECT DISTINCT, SQL Server requires every ORDER BY item to appear
            ' in the select list, so these columns must also be among the selected ones.
            For i As Integer = 0 To 2
                ' Each slot holds column text, and gstrFK12_SortType holds its direction; both are
                ' appended as they are, and empty slots are skipped. Example: slot 0 'H.SIRSK_CD'
                ' with 'ASC' gives 'H.SIRSK_CD ASC, ' before B.HDATA_NO ASC.
                If gintFK12_SortCol(i) <> "" Then
                    strSql.AppendLine(gintFK12_SortCol(i) & " " & gstrFK12_SortType(i) & ", ")
                End If
            Next
            'マルチレコードの場合は2次キーに行Noを指定
            strSql.AppendLine(" B.HDATA_NO ASC ")
            ' The line number is added only when it is not already a sort column, because SQL
            ' Server rejects the same column twice in ORDER BY.
            If Trim(gintFK12_SortCol(0)) <> "B.LINE_NO" _
                And Trim(gintFK12_SortCol(1)) <> "B.LINE_NO" _
                And Trim(gintFK12_SortCol(2)) <> "B.LINE_NO" Then
                strSql.AppendLine(" , B.LINE_NO ASC")
            End If

            'オンラインデータ検索
            If gcnnMain.ExecuteAdapter(strSql.ToString(), PO_ds, "") < 0 Then
                PO_ErrMsg = "発注データの読み込みに失敗しました"
                Exit Try
            End If
            li_Ret = 0
        Catch ex As Exception
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
            & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try

        Return li_Ret
    End Function
End Module

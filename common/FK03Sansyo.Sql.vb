Imports System.Data.SqlClient
Imports System.Text

' The search of the slip headers that the order, purchase order, sales and purchase slip lookups share.
Partial Public Class FK03Sansyo

    ''' <summary>The tables and columns of one kind of slip for MakeSqlHeader.</summary>
    Public Class HeaderSql
        ''' <summary>The header table (D06_JYU_HD); its deleted slips are in DR06_JYU_HD_LOG.</summary>
        Public HdTbl As String
        ''' <summary>The line table (D07_JYU_BD); the lines of the deleted slips are in DR07_JYU_BD_LOG.</summary>
        Public BdTbl As String
        ''' <summary>The alias of the header (JH) and of a line (JB) in the conditions.</summary>
        Public HdAlias As String, BdAlias As String
        ''' <summary>The data No (JDATA_NO) and the slip No (JYU_NO).</summary>
        Public KeyCol As String, NoCol As String
        ''' <summary>The header columns that the module's SetToStruct reads, in one order for both tables.</summary>
        Public Cols As String
        ''' <summary>The customer or supplier (TOKSK) and its master (M32_TOKSK), whose short name comes with the row.</summary>
        Public Partner As String, PartnerMst As String

        Private Shared Function LogTbl(ByVal PI_Tbl As String) As String
            Return "DR" & PI_Tbl.Substring(1) & "_LOG"
        End Function

        ''' <summary>"The slip has a line with PI_Cond" (a deleted slip: a line of the same history entry).</summary>
        Public Function LineExists(ByVal PI_Log As Boolean, ByVal PI_Cond As String) As String
            Return "EXISTS (SELECT * FROM " & If(PI_Log, LogTbl(BdTbl), BdTbl) & " AS " & BdAlias & " " &
                   "WHERE " & BdAlias & ".KAISYA_CD = " & HdAlias & ".KAISYA_CD AND " & BdAlias & "." & KeyCol & " = " & HdAlias & "." & KeyCol &
                   If(PI_Log, " AND " & BdAlias & ".MNT_YMD = " & HdAlias & ".MNT_YMD", "") & " AND " & PI_Cond & ") "
        End Function

        Friend Function FromTbl(ByVal PI_Log As Boolean) As String
            Return If(PI_Log, LogTbl(HdTbl), HdTbl)
        End Function
    End Class

    ''' <summary>Adds the parameter of a condition that is entered (an empty value adds none); True when the parameter is there.</summary>
    Public Shared Function AddPrm(ByVal PO_Prms As List(Of SqlParameter), ByVal PI_Name As String, ByVal PI_Value As Object) As Boolean
        If PO_Prms.Exists(Function(p) p.ParameterName = PI_Name) Then Return True
        If PI_Value Is Nothing OrElse TypeOf PI_Value Is String AndAlso CStr(PI_Value) = "" Then Return False
        PO_Prms.Add(New SqlParameter(PI_Name, PI_Value))
        Return True
    End Function

    ''' <summary>
    ''' Builds the search: the current slips, and with 削除伝票 含める also the deleted ones of the
    ''' history table (LOG_FL 4), under the same conditions, as one sorted list (at most
    ''' gunyDEN_SEARCH_TOP rows when that is set). The shared conditions come from the screen, the
    ''' dialog's own from PI_Joken (for the current or the history table, adding its parameters). The
    ''' screen's values go in as parameters.
    ''' </summary>
    Public Function MakeSqlHeader(ByVal PI_Spec As HeaderSql, ByVal PI_Joken As Func(Of Boolean, List(Of SqlParameter), String),
                                  ByRef PO_Sql As String, ByRef PO_Prms As List(Of SqlParameter), ByRef PO_ErrMsg As String) As Integer
        Try
            PO_Sql = ""
            PO_ErrMsg = ""
            PO_Prms = New List(Of SqlParameter)
            PO_Prms.Add(New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd))

            Dim a As String = PI_Spec.HdAlias & "A"
            Dim sb As New StringBuilder
            sb.Append("SELECT ")
            If FK01.gunyDEN_SEARCH_TOP <> 0 Then
                sb.Append("TOP (@TOP) ")
                PO_Prms.Add(New SqlParameter("@TOP", FK01.gunyDEN_SEARCH_TOP))
            End If
            sb.AppendLine(a & ".* FROM (")
            sb.AppendLine("(" & MakeSqlSelect(PI_Spec, False, PI_Joken, PO_Prms) & ")")
            If radLogData_Include.Checked Then
                sb.AppendLine(" UNION ALL ")
                sb.AppendLine("(" & MakeSqlSelect(PI_Spec, True, PI_Joken, PO_Prms) & ")")
            End If
            sb.AppendLine(") AS " & a & " ")
            Dim sDir As String = If(radSortOrder_Desc.Checked, " DESC", " ASC")
            Dim sNo As String = ", " & a & "." & PI_Spec.NoCol & sDir
            Dim sKey As String = ", " & a & "." & PI_Spec.KeyCol & sDir
            If radSortField_DenYmd.Checked Then
                sb.AppendLine("ORDER BY " & a & ".DEN_YMD" & sDir & sNo & sKey)
            ElseIf radSortField_ChgYmd.Checked Then
                sb.AppendLine("ORDER BY " & a & ".CHG_YMD" & sDir & sKey)
            Else
                sb.AppendLine("ORDER BY " & sNo.Substring(2) & sKey)
            End If

            PO_Sql = sb.ToString()
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ErrText(ex)
            Return -255
        End Try
    End Function

    ''' <summary>One half of the search: the current table, or the deleted slips of the history table.</summary>
    Private Function MakeSqlSelect(ByVal PI_Spec As HeaderSql, ByVal PI_Log As Boolean, ByVal PI_Joken As Func(Of Boolean, List(Of SqlParameter), String),
                                   ByVal PI_Prms As List(Of SqlParameter)) As String
        Dim h As String = PI_Spec.HdAlias & "."
        Dim pt As String = PI_Spec.Partner
        Dim sb As New StringBuilder
        sb.AppendLine("SELECT " & String.Join(", ", PI_Spec.Cols.Split(","c).Select(Function(s) h & s.Trim())) & ", ")
        If PI_Log Then
            sb.AppendLine(" " & h & "LOG_FL, '■' AS LOG_FL_Dsp, ")
        Else
            sb.AppendLine(" 0 AS LOG_FL, '□' AS LOG_FL_Dsp, ")
        End If
        sb.AppendLine(" (SUBSTRING(" & h & "DEN_YMD, 1, 4) + '/' + SUBSTRING(" & h & "DEN_YMD, 5, 2) + '/' + SUBSTRING(" & h & "DEN_YMD, 7, 2)) AS DEN_YMD_Dsp, ")
        sb.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ISNULL(PT." & pt & "_RM, '') AS " & pt & "_RM, ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
        sb.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM, ISNULL(TN2.TAN_RM, '') AS INPMAN_RM ")
        sb.AppendLine("FROM " & PI_Spec.FromTbl(PI_Log) & " AS " & PI_Spec.HdAlias & " ")
        sb.AppendLine(" LEFT JOIN M27_TIKU AS TI ON TI.KAISYA_CD = " & h & "KAISYA_CD AND TI.TIKU_CD = " & h & "TIKU_CD ")
        sb.AppendLine(" LEFT JOIN " & PI_Spec.PartnerMst & " AS PT ON PT.KAISYA_CD = " & h & "KAISYA_CD AND PT." & pt & "_CD = " & h & pt & "_CD ")
        sb.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.KAISYA_CD = " & h & "KAISYA_CD AND TN.TAN_CD = " & h & "TAN_CD ")
        sb.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON JG.KAISYA_CD = " & h & "KAISYA_CD AND JG.JIGYOU_CD = " & h & "JIGYOU_CD ")
        sb.AppendLine(" LEFT JOIN M29_TANTO AS TN2 ON TN2.KAISYA_CD = " & h & "KAISYA_CD AND TN2.TAN_CD = " & h & "INPMAN ")
        sb.AppendLine("WHERE " & h & "KAISYA_CD = @KAISYA_CD ")
        If PI_Log Then sb.AppendLine(" AND " & h & "LOG_FL = " & CInt(Com06.LogFilter.onlyDelete) & " ")
        If AddPrm(PI_Prms, "@DEN_YMD_FR", txtDenYmd_Fr.Text) Then sb.AppendLine(" AND " & h & "DEN_YMD >= @DEN_YMD_FR ")
        If AddPrm(PI_Prms, "@DEN_YMD_TO", txtDenYmd_To.Text) Then sb.AppendLine(" AND " & h & "DEN_YMD <= @DEN_YMD_TO ")
        If txtDenNo_Fr IsNot Nothing Then
            If AddPrm(PI_Prms, "@DEN_NO_FR", If(txtDenNo_Fr.Text = "", Nothing, CObj(CInt(txtDenNo_Fr.Text)))) Then sb.AppendLine(" AND " & h & "DEN_NO >= @DEN_NO_FR ")
            If AddPrm(PI_Prms, "@DEN_NO_TO", If(txtDenNo_To.Text = "", Nothing, CObj(CInt(txtDenNo_To.Text)))) Then sb.AppendLine(" AND " & h & "DEN_NO <= @DEN_NO_TO ")
        End If
        If AddPrm(PI_Prms, "@" & pt & "_CD", txtPartnerCd.Text) Then sb.AppendLine(" AND " & h & pt & "_CD = @" & pt & "_CD ")
        If AddPrm(PI_Prms, "@CHG_YMD_FR", If(txtLastChgYmd_Fr.Value.HasValue, CObj(txtLastChgYmd_Fr.Value.Value.Date), Nothing)) Then sb.AppendLine(" AND " & h & "CHG_YMD >= @CHG_YMD_FR ")
        sb.Append(PI_Joken(PI_Log, PI_Prms))
        If AddPrm(PI_Prms, "@JIGYOU_CD", If(cboJigyou.SelectedIndex > 0, Trim(CStr(cboJigyou.SelectedItem.Tag)), "")) Then sb.AppendLine(" AND " & h & "JIGYOU_CD = @JIGYOU_CD ")
        If AddPrm(PI_Prms, "@BUKA_CD", txtBukaCd.Text) Then sb.AppendLine(" AND " & h & "BUKA_CD = @BUKA_CD ")
        If AddPrm(PI_Prms, "@TAN_CD", txtTanCd.Text) Then sb.AppendLine(" AND " & h & "TAN_CD = @TAN_CD ")
        If AddPrm(PI_Prms, "@INPMAN", txtInpmanCd.Text) Then sb.AppendLine(" AND " & h & "INPMAN = @INPMAN ")
        If AddPrm(PI_Prms, "@KENMEI", If(txtKenmei_Like.Text = "", "", "%" & txtKenmei_Like.Text & "%")) Then sb.AppendLine(" AND LOWER(" & h & "KENMEI) LIKE LOWER(@KENMEI) ")
        If AddPrm(PI_Prms, "@HIN_CD", txtHinCd.Text) Then sb.AppendLine(" AND " & PI_Spec.LineExists(PI_Log, PI_Spec.BdAlias & ".HIN_CD = @HIN_CD"))
        Return sb.ToString()
    End Function

End Class

' Reads and maintains rows of the M33_NOUNYUSAKI table for the KAISYA_CD value held in
' FK01.gstrKaiCd, working through the Com01 object passed to the constructor. FncMakeSqlRead
' builds the SELECT from the shared m_Joken conditions. The rows it returns are either copied into
' gtypNounyu values by SetToStruct or left in a DataSet supplied by the caller. Insert, update and
' delete build their SQL text directly, can own their own transaction, and report results as
' integers: 0 for success, -255 for general failure, and specific negative codes for key, lock,
' counter and in-use conflicts. Updates and deletes first lock the row through FncLockMyRec.
' Deletes also run FncDeleteCheck beforehand and FncDeleteOtherMst afterwards.
Option Strict On
Option Explicit On

Public Class CLS_M33_Nounyu
    Private Const C_CLASS_NAME As String = "CLS_M33_Nounyu"

    '=====================================================
    'Com01へのポインタ
    '=====================================================
    Public m_Com01 As Com01

    ''' <summary>
    ''' Search conditions read by FncMakeSqlRead. Callers of either GetNounyu overload must set this
    ''' first, because GetOneNounyu resets it and overwrites the code and usage fields, discarding
    ''' any conditions set earlier.
    ''' </summary>
    Public m_Joken As gtypSearch

    ''' <summary>
    ''' Rejects a missing Com01 at once, because every read and write in this class goes through
    ''' m_Com01.
    ''' </summary>
    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then
            Throw New Exception("CLS_M33_Nounyu初期化エラー  PI_Com01がNothingです")
        End If

        m_Com01 = PI_Com01

        ' After Initialize every text condition is empty, SiyoKbn is All, Cnter is -1 and Junjo is
        ' 0. A read with untouched conditions therefore returns every row for the company, ordered
        ' by code ascending.
        m_Joken.Initialize()
    End Sub

    ''' <summary>
    ''' One row of M33_NOUNYUSAKI. It also carries TOKSK_RM, JIGYOU_RM, UNSOU_NM and TAN_NM, which
    ''' come from the joined tables and are never written back by FncInsert or FncUpdate.
    ''' </summary>
    Public Structure gtypNounyu
        Public CD As String
        Public NM1 As String
        Public NM2 As String
        Public KEISYO_NM As String
        Public RM As String
        Public KM As String
        Public TOKSK_CD As String
        Public TOKSK_RM As String
        Public POST_NO As String
        Public ADR1 As String
        Public ADR2 As String
        Public ADR3 As String
        Public ADR4 As String
        Public TELNO As String
        Public FAXNO As String
        Public MAIL As String
        Public URL As String
        Public GOTANTOU As String
        Public UNSOU_CD As String
        Public UNSOU_NM As String
        Public JIGYOU_CD As String
        Public JIGYOU_RM As String
        Public BIKOU As String
        Public SIYO_KBN As FKDef.genmSiyoKbn
        Public HINDO As Integer
        Public TRK_YMD As String
        Public MNT_YMD As String
        Public INPMAN As String
        Public TAN_NM As String
        ''' <summary>
        ''' Update counter read from the row. FncUpdate passes it to FncLockMyRec, which rejects the
        ''' update if the stored value has changed since the read.
        ''' </summary>
        Public CNTER As Integer

        Public KousinSiji As MstDef.defKousin

        ''' <summary>
        ''' Resets every field so that SetToStruct and GetOneNounyu start from known values. BIKOU
        ''' is not reset here and keeps its previous content.
        ''' </summary>
        Public Sub Initialize()
            CD = ""
            NM1 = ""
            NM2 = ""
            KEISYO_NM = ""
            RM = ""
            KM = ""
            TOKSK_CD = ""
            TOKSK_RM = ""
            POST_NO = ""
            ADR1 = ""
            ADR2 = ""
            ADR3 = ""
            ADR4 = ""
            TELNO = ""
            FAXNO = ""
            MAIL = ""
            URL = ""
            GOTANTOU = ""
            UNSOU_CD = ""
            UNSOU_NM = ""
            JIGYOU_CD = ""
            JIGYOU_RM = ""
            SIYO_KBN = FKDef.genmSiyoKbn.SiyoOn
            HINDO = 0
            TRK_YMD = ""
            MNT_YMD = ""
            INPMAN = ""
            TAN_NM = ""
            ' -1 marks "no counter known". FncLockMyRec treats -1 as "skip the counter
            ' comparison".
            CNTER = -1

            KousinSiji = MstDef.defKousin.Skip
        End Sub
    End Structure

    ''' <summary>
    ''' Filter and sort options for FncMakeSqlRead. An empty string, SiyoKbn All or Cnter -1 leaves
    ''' that condition out of the WHERE clause.
    ''' </summary>
    Public Structure gtypSearch
        Public Cd1 As String
        Public Cd2 As String
        Public Cd_Not As String
        Public Cd_Like As String
        Public Nm_Like As String
        Public Km_Like As String
        Public Rm_Like As String
        Public TokskCd As String
        Public PostNo As String
        Public Adr_Like As String
        Public TelNo As String
        Public FaxNo As String
        Public Mail As String
        Public Url As String
        Public JigyouCd As String
        Public UnsouCd As String
        Public SiyoKbn As MstDef.defFindSiyoKbn
        Public TrkDate1 As String
        Public TrkDate2 As String
        Public MntDate1 As String
        Public MntDate2 As String
        Public Inpman As String
        Public Cnter As Integer
        ''' <summary>
        ''' Sort selector: 1 sorts by code descending, 2 by HINDO descending then code ascending,
        ''' and any other value by code ascending.
        ''' </summary>
        Public Junjo As Integer

        Public Sub Initialize()
            Cd1 = ""
            Cd2 = ""
            Cd_Not = ""
            Cd_Like = ""
            Nm_Like = ""
            Km_Like = ""
            Rm_Like = ""
            TokskCd = ""
            PostNo = ""
            Adr_Like = ""
            TelNo = ""
            FaxNo = ""
            Mail = ""
            Url = ""
            JigyouCd = ""
            UnsouCd = ""
            SiyoKbn = MstDef.defFindSiyoKbn.All
            TrkDate1 = ""
            TrkDate2 = ""
            MntDate1 = ""
            MntDate2 = ""
            Inpman = ""
            Cnter = -1
            Junjo = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Runs the query built from m_Joken and appends one gtypNounyu per result row to the caller's
    ''' list. Returns 0 when rows were read, 15 when the query reported Com01Err.Inv (handled in
    ''' this class as "no matching row"), and -255 on any failure, with PO_ErrMsg filled in.
    ''' </summary>
    Public Function GetNounyu(ByRef PO_DataList As List(Of gtypNounyu), ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "GetNounyu"

        Dim rtn As Com01Def.Com01Err

        Dim strSQL As String
        Dim ds As DataSet = Nothing
        Dim row As DataRow
        Dim myStruct As New gtypNounyu

        Dim i As Integer


        ' The return value starts as the failure code, so every Exit Function before the success
        ' assignment reports -255.
        GetNounyu = -255

        Try
            PO_ErrMsg = ""

            ' A Nothing list cannot be filled, so the method returns -255 with a message instead
            ' of throwing.
            If PO_DataList Is Nothing Then
                PO_ErrMsg = "納入先データを設定するリストがNothingです"
                Exit Function
            End If

            ' The list is emptied even if the query later fails or finds nothing, so the caller
            ' never sees stale rows.
            PO_DataList.Clear()

            strSQL = ""
            strSQL = FncMakeSqlRead()

            ds = New DataSet
            rtn = m_Com01.ExecuteAdapter(strSQL, ds, "")
            If rtn < 0 Then
                PO_ErrMsg = "納入先マスタの読み込みに失敗しました。"
                Exit Function
            End If

            ' The no-row case releases the DataSet here and returns 15 with an empty PO_ErrMsg,
            ' which lets callers tell "nothing found" apart from an error.
            If rtn = Com01Def.Com01Err.Inv Then
                GetNounyu = 15
                ds.Dispose()
                ds = Nothing
                Exit Function
            End If

            For i = 0 To ds.Tables(0).Rows.Count - 1
                row = ds.Tables(0).Rows(i)
                Call SetToStruct(row, myStruct)
                ' gtypNounyu is a Structure, so Add stores a copy. Reusing myStruct on the next
                ' row does not change entries already in the list.
                PO_DataList.Add(myStruct)
            Next

            ds.Dispose()
            ds = Nothing

            GetNounyu = 0

        Catch ex As Exception
            ' GetFrame(0) is the frame of the method running this code. The message is therefore
            ' the exception text, a blank line, the declaring type name and this method's name.
            Dim objTrace As New StackTrace()
            Dim objFrame As StackFrame = objTrace.GetFrame(0)
            PO_ErrMsg = ex.Message() + ControlChars.CrLf _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.ReflectedType.ToString() _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.Name

        Finally
            ' Disposes the DataSet on every path, including exceptions. The inner Try keeps a
            ' failing Dispose from replacing the original result.
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch ex As Exception
            End Try

        End Try
    End Function

    ''' <summary>
    ''' Copies one joined result row into PO_Struct by column name. A DBNull in any column read with
    ''' CStr, CInt or CDate makes the conversion throw, which the calling method's Catch turns into
    ''' a -255 result.
    ''' </summary>
    Private Sub SetToStruct(ByRef PI_DataRow As DataRow, ByRef PO_Struct As gtypNounyu)
        PO_Struct.Initialize()

        With PI_DataRow
            PO_Struct.CD = CStr(.Item("NOUNYU_CD"))
            PO_Struct.NM1 = CStr(.Item("NOUNYU_NM1"))
            PO_Struct.NM2 = CStr(.Item("NOUNYU_NM2"))
            PO_Struct.KEISYO_NM = CStr(.Item("KEISYO_NM"))
            PO_Struct.KM = CStr(.Item("NOUNYU_KM"))
            PO_Struct.RM = CStr(.Item("NOUNYU_RM"))

            PO_Struct.POST_NO = CStr(.Item("POST_NO"))
            PO_Struct.ADR1 = CStr(.Item("ADR1"))
            PO_Struct.ADR2 = CStr(.Item("ADR2"))
            PO_Struct.ADR3 = CStr(.Item("ADR3"))
            PO_Struct.ADR4 = CStr(.Item("ADR4"))
            PO_Struct.TELNO = CStr(.Item("TELNO"))
            PO_Struct.FAXNO = CStr(.Item("FAXNO"))
            PO_Struct.MAIL = CStr(.Item("MAIL"))
            PO_Struct.URL = CStr(.Item("URL"))
            PO_Struct.GOTANTOU = CStr(.Item("GOTANTOU"))
            PO_Struct.BIKOU = CStr(.Item("BIKOU"))
            ' TOKSK_RM, UNSOU_NM, JIGYOU_RM and TAN_NM come from LEFT JOINs wrapped in IsNull.
            ' They hold an empty string rather than DBNull when no partner row exists.
            PO_Struct.TOKSK_CD = CStr(.Item("TOKSK_CD"))
            PO_Struct.TOKSK_RM = CStr(.Item("TOKSK_RM"))
            PO_Struct.UNSOU_CD = CStr(.Item("UNSOU_CD"))
            PO_Struct.UNSOU_NM = CStr(.Item("UNSOU_NM"))
            PO_Struct.JIGYOU_CD = CStr(.Item("JIGYOU_CD"))
            PO_Struct.JIGYOU_RM = CStr(.Item("JIGYOU_RM"))
            ' SIYO_KBN is stored as an integer and cast back to the enum. Values outside the
            ' enum's defined members still pass through unchanged.
            PO_Struct.SIYO_KBN = CType(CInt(.Item("SIYO_KBN")), FKDef.genmSiyoKbn)
            PO_Struct.HINDO = CInt(.Item("HINDO"))
            ' The dates are rendered with the invariant culture in the fixed pattern yyyy/MM/dd
            ' HH:mm:ss, so the text does not depend on the machine's regional settings. FncInsert
            ' and FncUpdate send this same text back when the field is not blank.
            PO_Struct.TRK_YMD = CDate(.Item("TRK_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            PO_Struct.MNT_YMD = CDate(.Item("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            PO_Struct.INPMAN = CStr(.Item("INPMAN"))
            PO_Struct.TAN_NM = CStr(.Item("TAN_NM"))
            PO_Struct.CNTER = CInt(.Item("CNTER"))
        End With
    End Sub

    ''' <summary>
    ''' Same query as the list overload, but the rows stay in the caller's DataSet under the table
    ''' name PI_TableNm. The caller owns that DataSet, so nothing is disposed here. Returns 0, 15 on
    ''' no rows, or -255 on failure.
    ''' </summary>
    Public Function GetNounyu(ByRef PO_Ds As DataSet, ByRef PI_TableNm As String, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "GetNounyu"

        Dim rtn As Com01Def.Com01Err
        Dim strSQL As String

        GetNounyu = -255

        Try
            PO_ErrMsg = ""

            If PO_Ds Is Nothing Then
                PO_ErrMsg = "納入先データを設定するDataSetがNothingです"
                Exit Function
            End If

            strSQL = ""
            strSQL = FncMakeSqlRead()

            ' The caller's DataSet is filled directly, so on the 15 result it may still hold
            ' whatever table content ExecuteAdapter left.
            rtn = m_Com01.ExecuteAdapter(strSQL, PO_Ds, PI_TableNm)
            If rtn < 0 Then
                PO_ErrMsg = "納入先マスタの読み込みに失敗しました。"
                Exit Function
            End If

            If rtn = Com01Def.Com01Err.Inv Then
                GetNounyu = 15
                Exit Function
            End If

            GetNounyu = 0

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            Dim objFrame As StackFrame = objTrace.GetFrame(0)
            PO_ErrMsg = ex.Message() + ControlChars.CrLf _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.ReflectedType.ToString() _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.Name

        End Try
    End Function

    ''' <summary>
    ''' Builds the SELECT over M33_NOUNYUSAKI with its lookup joins, adds a WHERE condition for each
    ''' non-empty field of m_Joken, and ends with the company condition and an ORDER BY chosen by
    ''' Junjo.
    ''' </summary>
    Private Function FncMakeSqlRead() As String
        Dim strWRK As String
        With m_Joken
            strWRK = ""
            strWRK = "SELECT "
            ' NN.* supplies every M33 column that SetToStruct reads by name. The four aliased
            ' IsNull columns supply the joined names.
            strWRK = strWRK & " NN.* , "
            strWRK = strWRK & " IsNull(TK.TOKSK_RM, '') AS TOKSK_RM, "
            strWRK = strWRK & " IsNull(JG.JIGYOU_RM, '') AS JIGYOU_RM, "
            strWRK = strWRK & " IsNull(UN.UNSOU_NM, '') AS UNSOU_NM, "
            strWRK = strWRK & " IsNull(TN.TAN_NM, '') AS TAN_NM "
            strWRK = strWRK & "FROM "
            strWRK = strWRK & " M33_NOUNYUSAKI AS NN"
            ' Each join matches on KAISYA_CD as well as the code, so a partner row from another
            ' company is never picked up. Using LEFT JOIN keeps delivery rows that have no partner
            ' row.
            strWRK = strWRK & " LEFT JOIN M32_TOKSK AS TK ON "
            strWRK = strWRK & "  TK.TOKSK_CD = NN.TOKSK_CD AND "
            strWRK = strWRK & "  TK.KAISYA_CD = NN.KAISYA_CD "
            strWRK = strWRK & " LEFT JOIN M20_JIGYOUSYO AS JG ON "
            strWRK = strWRK & "  JG.JIGYOU_CD = NN.JIGYOU_CD AND "
            strWRK = strWRK & "  JG.KAISYA_CD = NN.KAISYA_CD "
            strWRK = strWRK & " LEFT JOIN M35_UNSOU AS UN ON "
            strWRK = strWRK & "  UN.UNSOU_CD = NN.UNSOU_CD AND "
            strWRK = strWRK & "  UN.KAISYA_CD = NN.KAISYA_CD "
            strWRK = strWRK & " LEFT JOIN M29_TANTO AS TN ON "
            strWRK = strWRK & "  TN.TAN_CD = NN.INPMAN AND "
            strWRK = strWRK & "  TN.KAISYA_CD = NN.KAISYA_CD "

            strWRK = strWRK & "WHERE "

            '納入先コード
            If .Cd1 <> "" Then
                ' Every optional condition ends with " AND ". This is valid SQL only because the
                ' company condition is always appended last. For example, Cd1 = "A1" and Cd2 =
                ' "A9" produce NOUNYU_CD >= 'A1' AND NOUNYU_CD <= 'A9' AND NN.KAISYA_CD = '...'.
                ' Each text value goes through Com06.Com06_ForSql before being placed between
                ' quotes.
                strWRK = strWRK & " NN.NOUNYU_CD >= '" & Com06.Com06_ForSql(.Cd1, False) & "' AND "
            End If
            If .Cd2 <> "" Then
                strWRK = strWRK & " NN.NOUNYU_CD <= '" & Com06.Com06_ForSql(.Cd2, False) & "' AND "
            End If

            If .Cd_Not <> "" Then
                strWRK = strWRK & " NN.NOUNYU_CD <> '" & Com06.Com06_ForSql(.Cd_Not, False) & "' AND "
            End If

            If .Cd_Like <> "" Then
                strWRK = strWRK & " NN.NOUNYU_CD LIKE '%" & Com06.Com06_ForSql(.Cd_Like, False) & "%' AND "
            End If

            If .Nm_Like <> "" Then
                ' A single name filter matches either name column, so the OR group is wrapped in
                ' parentheses to keep it from splitting the surrounding AND chain.
                strWRK = strWRK & " (NN.NOUNYU_NM1 LIKE '%" & Com06.Com06_ForSql(.Nm_Like, False) & "%' OR NN.NOUNYU_NM2 LIKE '%" & Com06.Com06_ForSql(.Nm_Like, False) & "%') AND "
            End If
            If .Km_Like <> "" Then
                strWRK = strWRK & " NN.NOUNYU_KM LIKE '%" & Com06.Com06_ForSql(.Km_Like, False) & "%' AND "
            End If
            If .Rm_Like <> "" Then
                ' Rm_Like filters on the joined TK.TOKSK_RM, not on NN.NOUNYU_RM. Rows whose
                ' TOKSK_CD has no match in M32_TOKSK have a NULL TK.TOKSK_RM and drop out whenever
                ' this filter is set.
                strWRK = strWRK & " TK.TOKSK_RM LIKE '%" & Com06.Com06_ForSql(.Rm_Like, False) & "%' AND "
            End If
            '得意先コード
            If .TokskCd <> "" Then
                strWRK = strWRK & " NN.TOKSK_CD = '" & Com06.Com06_ForSql(.TokskCd, False) & "' AND "
            End If

            '郵便番号
            If .PostNo <> "" Then
                strWRK = strWRK & " NN.POST_NO = '" & Com06.Com06_ForSql(.PostNo, False) & "' AND "
            End If
            If .Adr_Like <> "" Then
                ' The address text is searched as a substring of each of the four address columns,
                ' and a row matches if any one of them contains it.
                strWRK = strWRK & " (NN.ADR1 LIKE '%" & Com06.Com06_ForSql(.Adr_Like, False) & "%' OR NN.ADR2 LIKE '%" & Com06.Com06_ForSql(.Adr_Like, False) & "%' OR NN.ADR3 LIKE '%" & Com06.Com06_ForSql(.Adr_Like, False) & "%' OR NN.ADR4 LIKE '%" & Com06.Com06_ForSql(.Adr_Like, False) & "%') AND "
            End If
            If .TelNo <> "" Then
                strWRK = strWRK & " NN.TELNO = '" & Com06.Com06_ForSql(.TelNo, False) & "' AND "
            End If
            If .FaxNo <> "" Then
                strWRK = strWRK & " NN.FAXNO = '" & Com06.Com06_ForSql(.FaxNo, False) & "' AND "
            End If
            If .Mail <> "" Then
                strWRK = strWRK & " NN.MAIL = '" & Com06.Com06_ForSql(.Mail, False) & "' AND "
            End If
            If .Url <> "" Then
                strWRK = strWRK & " NN.URL = '" & Com06.Com06_ForSql(.Url, False) & "' AND "
            End If

            '運送会社コード
            If .UnsouCd <> "" Then
                strWRK = strWRK & " NN.UNSOU_CD = '" & Com06.Com06_ForSql(.UnsouCd, False) & "' AND "
            End If

            '事業所コード
            If .JigyouCd <> "" Then
                strWRK = strWRK & " NN.JIGYOU_CD = '" & Com06.Com06_ForSql(.JigyouCd, False) & "' AND "
            End If

            '使用区分
            If .SiyoKbn <> MstDef.defFindSiyoKbn.All Then
                ' SiyoKbn and Cnter are written as bare numbers without quotes. The filter applies
                ' only when SiyoKbn is not All and Cnter is not -1.
                strWRK = strWRK & " NN.SIYO_KBN = " & CInt(.SiyoKbn) & " AND "
            End If

            '登録日付
            If .TrkDate1 <> "" Then
                strWRK = strWRK & " NN.TRK_YMD >= '" & Com06.Com06_ForSql(.TrkDate1, False) & "' AND "
            End If
            If .TrkDate2 <> "" Then
                strWRK = strWRK & " NN.TRK_YMD <= '" & Com06.Com06_ForSql(.TrkDate2, False) & "' AND "
            End If

            '変更日付
            If .MntDate1 <> "" Then
                strWRK = strWRK & " NN.MNT_YMD >= '" & Com06.Com06_ForSql(.MntDate1, False) & "' AND "
            End If
            If .MntDate2 <> "" Then
                strWRK = strWRK & " NN.MNT_YMD <= '" & Com06.Com06_ForSql(.MntDate2, False) & "' AND "
            End If

            '入力者
            If .Inpman <> "" Then
                strWRK = strWRK & " NN.INPMAN = '" & Com06.Com06_ForSql(.Inpman, False) & "' AND "
            End If

            '更新カウンタ
            If .Cnter <> -1 Then
                strWRK = strWRK & " NN.CNTER = " & .Cnter & " AND "
            End If

            '会社コード
            strWRK = strWRK & " NN.KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            '並び順
            Select Case .Junjo
                ' Junjo 2 uses the code as a tie-breaker, so rows with equal HINDO still come back
                ' in a stable order.
                Case 1
                    strWRK = strWRK & "ORDER BY NN.NOUNYU_CD DESC "
                Case 2
                    strWRK = strWRK & "ORDER BY NN.HINDO DESC, NN.NOUNYU_CD ASC "
                Case Else 'コード順
                    strWRK = strWRK & "ORDER BY NN.NOUNYU_CD ASC "
            End Select

        End With

        ' The returned text contains no line breaks; every fragment carries its own leading or
        ' trailing space so adjacent parts do not run together.
        FncMakeSqlRead = strWRK

    End Function

    ''' <summary>
    ''' Fetches one row by exact code into PO_Data, optionally limited to a usage category. Returns
    ''' 0, 15 when no row matches (PO_Data then stays initialized), or -255 on failure. It replaces
    ''' m_Joken as a side effect.
    ''' </summary>
    Public Function GetOneNounyu(ByVal PI_Cd As String, ByRef PO_Data As gtypNounyu, ByRef PO_ErrMsg As String, Optional ByRef PI_SiyoKbn As MstDef.defFindSiyoKbn = MstDef.defFindSiyoKbn.All) As Integer
        Const THIS_METHOD_NAME As String = "GetOneNounyu"

        Dim rtn As Com01Def.Com01Err
        Dim strSQL As String
        Dim ds As DataSet = Nothing

        GetOneNounyu = -255

        Try
            PO_ErrMsg = ""
            PO_Data.Initialize()


            ' Setting Cd1 and Cd2 to the same code turns the range test into an exact match.
            ' Clearing first ensures no filter left over from an earlier search narrows the
            ' result.
            m_Joken.Initialize()
            m_Joken.Cd1 = PI_Cd
            m_Joken.Cd2 = PI_Cd
            m_Joken.SiyoKbn = PI_SiyoKbn

            strSQL = ""
            strSQL = FncMakeSqlRead()

            ds = New DataSet
            rtn = m_Com01.ExecuteAdapter(strSQL, ds, "")
            If rtn < 0 Then
                PO_ErrMsg = "納入先マスタの読み込みに失敗しました。"
                Exit Function
            End If

            If rtn = Com01Def.Com01Err.Inv Then
                GetOneNounyu = 15
                ds.Dispose()
                ds = Nothing
                Exit Function
            End If

            ' Only the first returned row is used. On the Ok path at least one row exists, because
            ' the no-row result was handled just above.
            Call SetToStruct(ds.Tables(0).Rows(0), PO_Data)
            ds.Dispose()
            ds = Nothing

            GetOneNounyu = 0

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            Dim objFrame As StackFrame = objTrace.GetFrame(0)
            PO_ErrMsg = ex.Message() + ControlChars.CrLf _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.ReflectedType.ToString() _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.Name

        Finally
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch ex As Exception
            End Try

        End Try
    End Function

    ''' <summary>
    ''' Inserts one row with CNTER 0. With PI_CanCommit True it begins and commits its own
    ''' transaction; with False it runs inside whatever transaction the caller holds and leaves
    ''' commit or rollback to the caller. Returns 0, -100 on a duplicate primary key, -115 on a lock
    ''' conflict, and -255 otherwise.
    ''' </summary>
    Public Function FncInsert(ByRef PI_AddStruct As gtypNounyu, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "FncInsert"

        Dim TransActionStart As Boolean = False

        Dim udtSqlErr As Com01Def.Com01Err
        Dim strSQL As String

        FncInsert = -255

        Try
            PO_ErrMsg = ""

            'トランザクション開始
            If PI_CanCommit = True Then
                ' TransActionStart records that this call opened the transaction, so the Finally
                ' block rolls back only what it started.
                udtSqlErr = m_Com01.BeginTrans()
                If udtSqlErr <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Function
                End If
                TransActionStart = True
            End If

            strSQL = ""
            ' The column list and the VALUES list must stay in the same order, 27 entries each.
            ' Adding a column means adding it at the same position in both.
            strSQL = "INSERT INTO M33_NOUNYUSAKI ("
            strSQL = strSQL & " KAISYA_CD, "
            strSQL = strSQL & " NOUNYU_CD, "              '納入先コード 
            strSQL = strSQL & " NOUNYU_KM, "              '納入先カナ名称
            strSQL = strSQL & " NOUNYU_NM1, "             '納入先名称１
            strSQL = strSQL & " NOUNYU_NM2, "             '納入先名称２
            strSQL = strSQL & " KEISYO_NM, "              '敬省略名称 
            strSQL = strSQL & " NOUNYU_RM, "              '納入先略名 
            strSQL = strSQL & " TOKSK_CD, "               '得意先コード 
            strSQL = strSQL & " POST_NO, "                '郵便番号 
            strSQL = strSQL & " ADR1, "                   '住所１ 
            strSQL = strSQL & " ADR2, "                   '住所２ 
            strSQL = strSQL & " ADR3, "                   '住所３ 
            strSQL = strSQL & " ADR4, "                   '住所４ 
            strSQL = strSQL & " TELNO, "                  '電話番号 
            strSQL = strSQL & " FAXNO, "                  'FAX番号 
            strSQL = strSQL & " MAIL, "                   'メールアドレス 
            strSQL = strSQL & " URL, "                    'URLアドレス 
            strSQL = strSQL & " GOTANTOU, "               '御担当 
            strSQL = strSQL & " UNSOU_CD, "               '運送会社コード 
            strSQL = strSQL & " JIGYOU_CD, "              '事業所コード 
            strSQL = strSQL & " SIYO_KBN, "               '使用区分 
            strSQL = strSQL & " BIKOU, "                  '備考 
            strSQL = strSQL & " HINDO, "                  '頻度 
            strSQL = strSQL & " TRK_YMD, "                '登録日 
            strSQL = strSQL & " MNT_YMD, "                '変更日 
            strSQL = strSQL & " INPMAN, "                 '入力者 
            strSQL = strSQL & " CNTER "
            strSQL = strSQL & ") VALUES ("

            ' The company code comes from FK01.gstrKaiCd, not from the structure, so a row is
            ' always created for the current company.
            strSQL = strSQL & "'" & FK01.gstrKaiCd & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.CD, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.KM, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.NM1, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.NM2, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.KEISYO_NM, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.RM, False) & "', "

            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.TOKSK_CD, False) & "', "

            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.POST_NO, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.ADR1, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.ADR2, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.ADR3, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.ADR4, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.TELNO, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.FAXNO, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.MAIL, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.URL, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.GOTANTOU, False) & "', "

            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.UNSOU_CD, False) & "', "

            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.JIGYOU_CD, False) & "', "

            ' SIYO_KBN is written as the enum's integer value, matching how SetToStruct reads it
            ' back with CInt.
            strSQL = strSQL & CInt(PI_AddStruct.SIYO_KBN) & ", "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.BIKOU, False) & "', "
            strSQL = strSQL & PI_AddStruct.HINDO & ", "
            ' A blank TRK_YMD or MNT_YMD is filled with the text returned by
            ' FK01.gcnnMain.GetSvrTime(False). A non-blank value, such as one formatted by
            ' SetToStruct, is stored as given.
            If PI_AddStruct.TRK_YMD <> "" Then        '登録日
                strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.TRK_YMD, False) & "', "
            Else
                strSQL = strSQL & " '" & FK01.gcnnMain.GetSvrTime(False) & "',"
            End If
            If PI_AddStruct.MNT_YMD <> "" Then        '変更日
                strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.MNT_YMD, False) & "', "
            Else
                strSQL = strSQL & " '" & FK01.gcnnMain.GetSvrTime(False) & "',"
            End If
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.INPMAN, False) & "', "
            ' New rows always start with counter 0; FncUpdate raises it by one on each successful
            ' update.
            strSQL = strSQL & "0 "
            strSQL = strSQL & ") "

            ' The second argument 0 is passed because the affected-row count is not checked for an
            ' insert.
            udtSqlErr = m_Com01.RunSql(strSQL, 0)
            ' The three failure branches leave specific codes: -100 for a duplicate key, -115 for
            ' a lock conflict, and -255 for anything else. Each message names the code involved.
            If udtSqlErr = Com01Def.Com01Err.PrKeyErr Then
                PO_ErrMsg = "他の端末または他の処理で同じ主キーをもつデータが登録されたため登録できませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_AddStruct.CD & "])"
                FncInsert = -100
                Exit Function

            ElseIf udtSqlErr = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、追加処理ができませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_AddStruct.CD & "])"
                FncInsert = -115
                Exit Function

            ElseIf udtSqlErr <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "納入先マスタの追加に失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_AddStruct.CD & "])"
                Exit Function

            End If

            ' Commit runs only after a successful RunSql. Clearing TransActionStart keeps the
            ' Finally block from rolling back a committed transaction.
            If PI_CanCommit Then
                m_Com01.Commit()
                TransActionStart = False
            End If

            FncInsert = 0

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            Dim objFrame As StackFrame = objTrace.GetFrame(0)
            PO_ErrMsg = ex.Message() + ControlChars.CrLf _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.ReflectedType.ToString() _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.Name
            Exit Function

        Finally
            ' Finally also runs after every Exit Function and after the Catch. Any nonzero result
            ' with a transaction still owned here is rolled back.
            If FncInsert <> 0 And
                PI_CanCommit = True And
                TransActionStart = True Then
                m_Com01.RollBack()
                TransActionStart = False
            End If

        End Try

    End Function

    ''' <summary>
    ''' Overwrites the editable columns of the row whose code matches PI_UpdStruct.CD, provided its
    ''' counter still equals PI_UpdStruct.CNTER. CD, KAISYA_CD and TRK_YMD are never changed.
    ''' Transaction handling matches FncInsert. Returns 0, the FncLockMyRec code (-100, -150 or
    ''' -255), -115 on a lock conflict, or -255.
    ''' </summary>
    Public Function FncUpdate(ByRef PI_UpdStruct As gtypNounyu, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "FncUpdate"

        Dim TransActionStart As Boolean = False

        Dim udtSqlErr As Com01Def.Com01Err
        Dim strSQL As String
        Dim intUpdCount As Integer
        Dim intWork As Integer

        FncUpdate = -255

        Try
            PO_ErrMsg = ""

            'トランザクション開始
            If PI_CanCommit = True Then
                udtSqlErr = m_Com01.BeginTrans()
                If udtSqlErr <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Function
                End If
                TransActionStart = True
            End If

            'レコードロック
            intWork = FncLockMyRec(PI_UpdStruct.CD, PO_ErrMsg, PI_UpdStruct.CNTER)
            ' The lock comes before the UPDATE so the counter check and the write happen under the
            ' same row lock. For example, a structure read with CNTER 3, while another process has
            ' since moved it to 4, is rejected here with -100 before anything is written.
            If intWork <> 0 Then
                FncUpdate = intWork
                Exit Function
            End If

            strSQL = ""
            strSQL = "UPDATE M33_NOUNYUSAKI SET "

            ' Each text field goes through Com06.Com06_ForSql and is quoted. Numbers and the enum
            ' are written unquoted.
            strSQL = strSQL & " NOUNYU_KM = '" & Com06.Com06_ForSql(PI_UpdStruct.KM, False) & "', "
            strSQL = strSQL & " NOUNYU_NM1 = '" & Com06.Com06_ForSql(PI_UpdStruct.NM1, False) & "', "
            strSQL = strSQL & " NOUNYU_NM2 = '" & Com06.Com06_ForSql(PI_UpdStruct.NM2, False) & "', "
            strSQL = strSQL & " KEISYO_NM = '" & Com06.Com06_ForSql(PI_UpdStruct.KEISYO_NM, False) & "', "
            strSQL = strSQL & " NOUNYU_RM = '" & Com06.Com06_ForSql(PI_UpdStruct.RM, False) & "', "

            strSQL = strSQL & " TOKSK_CD = '" & Com06.Com06_ForSql(PI_UpdStruct.TOKSK_CD, False) & "', "

            strSQL = strSQL & " POST_NO = '" & Com06.Com06_ForSql(PI_UpdStruct.POST_NO, False) & "', "
            strSQL = strSQL & " ADR1 = '" & Com06.Com06_ForSql(PI_UpdStruct.ADR1, False) & "', "
            strSQL = strSQL & " ADR2 = '" & Com06.Com06_ForSql(PI_UpdStruct.ADR2, False) & "', "
            strSQL = strSQL & " ADR3 = '" & Com06.Com06_ForSql(PI_UpdStruct.ADR3, False) & "', "
            strSQL = strSQL & " ADR4 = '" & Com06.Com06_ForSql(PI_UpdStruct.ADR4, False) & "', "
            strSQL = strSQL & " TELNO = '" & Com06.Com06_ForSql(PI_UpdStruct.TELNO, False) & "', "
            strSQL = strSQL & " FAXNO = '" & Com06.Com06_ForSql(PI_UpdStruct.FAXNO, False) & "', "
            strSQL = strSQL & " MAIL = '" & Com06.Com06_ForSql(PI_UpdStruct.MAIL, False) & "', "
            strSQL = strSQL & " URL = '" & Com06.Com06_ForSql(PI_UpdStruct.URL, False) & "', "
            strSQL = strSQL & " GOTANTOU = '" & Com06.Com06_ForSql(PI_UpdStruct.GOTANTOU, False) & "', "

            strSQL = strSQL & " UNSOU_CD = '" & Com06.Com06_ForSql(PI_UpdStruct.UNSOU_CD, False) & "', "

            strSQL = strSQL & " JIGYOU_CD = '" & Com06.Com06_ForSql(PI_UpdStruct.JIGYOU_CD, False) & "', "

            strSQL = strSQL & " BIKOU = '" & Com06.Com06_ForSql(PI_UpdStruct.BIKOU, False) & "', "
            strSQL = strSQL & " SIYO_KBN = " & CInt(PI_UpdStruct.SIYO_KBN) & ", "
            strSQL = strSQL & " HINDO = " & PI_UpdStruct.HINDO & ", "

            ' MNT_YMD follows the same rule as in FncInsert: a blank value takes the server time,
            ' and any other value is stored as given.
            If PI_UpdStruct.MNT_YMD <> "" Then        '変更日
                strSQL = strSQL & " MNT_YMD = '" & Com06.Com06_ForSql(PI_UpdStruct.MNT_YMD, False) & "', "
            Else
                strSQL = strSQL & " MNT_YMD = '" & FK01.gcnnMain.GetSvrTime(False) & "',"
            End If
            strSQL = strSQL & " INPMAN = '" & Com06.Com06_ForSql(PI_UpdStruct.INPMAN, False) & "', "
            ' The database increments the counter itself. After success the stored value is one
            ' higher than PI_UpdStruct.CNTER, so a second update from the same structure fails its
            ' lock check until the row is read again.
            strSQL = strSQL & " CNTER = (CNTER + 1) "
            strSQL = strSQL & "WHERE "
            ' Matching on code and company targets exactly the row locked above.
            strSQL = strSQL & " NOUNYU_CD = '" & Com06.Com06_ForSql(PI_UpdStruct.CD, False) & "' AND "
            strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            ' intUpdCount receives the number of affected rows.
            udtSqlErr = m_Com01.RunSql(strSQL, intUpdCount)
            If udtSqlErr = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、更新処理ができませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_UpdStruct.CD & "])"
                FncUpdate = -115
                Exit Function

            ElseIf udtSqlErr <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "納入先マスタの更新に失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_UpdStruct.CD & "])"
                Exit Function

            ElseIf intUpdCount <> 1 Then
                ' Zero rows, or more than one, counts as failure with -255. The Finally block then
                ' rolls back any change made under a transaction this call owns.
                PO_ErrMsg = "更新データがありませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_UpdStruct.CD & "])"
                Exit Function

            End If

            If PI_CanCommit Then
                m_Com01.Commit()
                TransActionStart = False
            End If

            FncUpdate = 0

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            Dim objFrame As StackFrame = objTrace.GetFrame(0)
            PO_ErrMsg = ex.Message() + ControlChars.CrLf _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.ReflectedType.ToString() _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.Name
            Exit Function

        Finally
            ' Same rollback rule as FncInsert: a transaction opened here is rolled back for any
            ' nonzero result.
            If FncUpdate <> 0 And
                PI_CanCommit = True And
                TransActionStart = True Then
                m_Com01.RollBack()
                TransActionStart = False
            End If

        End Try
    End Function

    ''' <summary>
    ''' Deletes a row and its dependent rows in M56_T_N_HIN_SUR_TNK. The delete is refused with -105
    ''' when D06_JYU_HD or D11_URI_HD still refer to the code. Returns 0, -105, the FncLockMyRec
    ''' codes, -115, or -255.
    ''' </summary>
    Public Function FncDelete(ByVal PI_Cd As String, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "FncDelete"

        Dim TransActionStart As Boolean = False

        Dim udtSqlErr As Com01Def.Com01Err
        Dim strSQL As String
        Dim intWork As Integer

        FncDelete = -255

        Try
            PO_ErrMsg = ""

            '使用チェック
            intWork = FncDeleteCheck(PI_Cd, PO_ErrMsg)
            ' The usage check runs before any transaction starts, so a code still in use never
            ' opens one. A negative result keeps -255, and FncDeleteCheck's message stays in
            ' PO_ErrMsg.
            If intWork < 0 Then
                Exit Function
            End If

            '使用されている
            If intWork = 15 Then
                ' FncDeleteCheck's 15 ("in use") is mapped to -105, and its message naming the
                ' referencing table is passed on.
                FncDelete = -105
                Exit Function
            End If

            'トランザクション開始
            If PI_CanCommit = True Then
                ' Transaction handling matches FncInsert.
                udtSqlErr = m_Com01.BeginTrans()
                If udtSqlErr <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Function
                End If
                TransActionStart = True
            End If

            'レコードロック
            intWork = FncLockMyRec(PI_Cd, PO_ErrMsg, -1)
            ' Passing -1 skips the counter comparison, so the delete goes ahead however often the
            ' row was updated. It still fails with -150 if the row is already gone.
            If intWork <> 0 Then
                FncDelete = intWork
                Exit Function
            End If

            strSQL = ""
            strSQL = "DELETE FROM M33_NOUNYUSAKI "
            strSQL = strSQL & "WHERE "
            strSQL = strSQL & " NOUNYU_CD = '" & Com06.Com06_ForSql(PI_Cd, False) & "' AND "
            strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            ' The affected-row count is not checked here. The lock above has already confirmed
            ' that the row exists.
            udtSqlErr = m_Com01.RunSql(strSQL, 0)
            If udtSqlErr = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、削除処理ができませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_Cd & "])"
                FncDelete = -115
                Exit Function

            ElseIf udtSqlErr <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "納入先マスタの削除に失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_Cd & "])"
                Exit Function

            End If

            '他マスタからも削除
            intWork = FncDeleteOtherMst(PI_Cd, PO_ErrMsg)
            ' If the dependent delete fails, the Finally block rolls back both deletes, provided
            ' this call owns the transaction. With PI_CanCommit False the caller must roll back.
            If intWork < 0 Then
                Exit Function
            End If

            If PI_CanCommit Then
                m_Com01.Commit()
                TransActionStart = False
            End If

            FncDelete = 0

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            Dim objFrame As StackFrame = objTrace.GetFrame(0)
            PO_ErrMsg = ex.Message() + ControlChars.CrLf _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.ReflectedType.ToString() _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.Name
            Exit Function

        Finally
            ' Same rollback rule as FncInsert: a transaction opened here is rolled back for any
            ' nonzero result.
            If FncDelete <> 0 And
                PI_CanCommit = True And
                TransActionStart = True Then
                m_Com01.RollBack()
                TransActionStart = False
            End If

        End Try
    End Function

    ''' <summary>
    ''' Reads CNTER of one row with an update lock and, when PI_OldCnter is not -1, compares it with
    ''' the stored value. Returns 0 on success, -150 when the row does not exist, -100 on a counter
    ''' mismatch, and -255 for a lock conflict or any other failure. The lock lasts as long as the
    ''' surrounding transaction, which is why FncUpdate and FncDelete call it after BeginTrans.
    ''' </summary>
    Public Function FncLockMyRec(ByVal PI_Cd As String, ByRef PO_ErrMsg As String, Optional ByVal PI_OldCnter As Integer = -1) As Integer
        Const THIS_METHOD_NAME As String = "FncLockMyRec"

        Dim udtSqlErr As Com01Def.Com01Err
        Dim strSQL As String
        Dim ds As DataSet = Nothing


        FncLockMyRec = -255

        Try
            PO_ErrMsg = ""

            strSQL = ""
            ' WITH (UPDLOCK) is the SQL Server table hint that holds an update lock on the rows
            ' read. A second caller trying to lock the same row waits or gets a lock error instead
            ' of reading it concurrently.
            strSQL = "SELECT CNTER FROM M33_NOUNYUSAKI WITH (UPDLOCK) "
            strSQL = strSQL & "WHERE "
            strSQL = strSQL & " NOUNYU_CD = '" & Com06.Com06_ForSql(PI_Cd, False) & "' AND "
            strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            ds = New DataSet
            udtSqlErr = m_Com01.ExecuteAdapter(strSQL, ds, "")
            Select Case udtSqlErr
                ' A lock conflict leaves -255 with a lock message. Unlike FncUpdate's own -115,
                ' this path returns no separate code.
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。"
                    PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_Cd & "])"
                    Exit Function

                ' No row means the code was removed, or never existed, for this company. -150 lets
                ' callers tell that case apart from a counter conflict.
                Case Com01Def.Com01Err.Inv
                    PO_ErrMsg = "他の端末または他の処理により削除されています。"
                    PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_Cd & "])"
                    FncLockMyRec = -150
                    Exit Function

                Case Com01Def.Com01Err.Ok
                    ' OrElse keeps Rows(0) from being read when the check is skipped with -1. On
                    ' the Ok path a row is present, since the no-row result returned above.
                    If PI_OldCnter = -1 OrElse
                                CInt(ds.Tables(0).Rows(0)("CNTER")) = PI_OldCnter Then
                        '削除のケース
                        'ロック成功
                        Exit Select
                    End If
                    ' The stored counter differs from the one the caller read, so another update
                    ' landed in between. -100 signals that the caller's data is stale.
                    PO_ErrMsg = "他の端末または他の処理から更新処理が行われています。"
                    PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_Cd & "])"
                    FncLockMyRec = -100
                    Exit Function

                Case Else
                    PO_ErrMsg = "ロックに失敗しました。"
                    PO_ErrMsg = PO_ErrMsg & "(納入先マスタ　納入先コード[" & PI_Cd & "])"
                    Exit Function

            End Select

            ' The Finally block also disposes ds. Setting it to Nothing here keeps that second
            ' Dispose from running on the success path.
            ds.Dispose()
            ds = Nothing

            FncLockMyRec = 0

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            Dim objFrame As StackFrame = objTrace.GetFrame(0)
            PO_ErrMsg = ex.Message() + ControlChars.CrLf _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.ReflectedType.ToString() _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.Name
            Exit Function

        Finally
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch ex As Exception
            End Try

        End Try
    End Function

    ''' <summary>
    ''' Checks whether any order or sales header row for the company still refers to the delivery
    ''' code. Returns 15 at the first table with a match, with a message naming it; 0 when none
    ''' match; or -255 when a query fails.
    ''' </summary>
    Public Function FncDeleteCheck(ByVal PI_DelCd As String, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "FncDeleteCheck"

        Dim rtn As Com01Def.Com01Err
        Dim strSQL As String
        Dim ds As DataSet = Nothing

        Dim i As Integer
        Dim strTableNm As String        'テーブル名
        Dim strDispNm As String         'テーブル表示名
        Dim strColumnNm As String       'カラム名

        FncDeleteCheck = -255

        Try
            PO_ErrMsg = ""

            strTableNm = ""
            strDispNm = ""
            ' Both checked tables use the same column name, so only the table name changes from
            ' pass to pass.
            strColumnNm = "NOUNYU_CD"

            i = 0
            ' Pass 0 checks D06_JYU_HD, pass 1 checks D11_URI_HD, and pass 2 leaves the loop
            ' through Exit Do. Another table is added as a new Case with the next number.
            Do
                Select Case i
                    Case 0
                        strTableNm = "D06_JYU_HD"
                        strDispNm = "受注データ"
                    Case 1
                        strTableNm = "D11_URI_HD"
                        strDispNm = "売上データ"
                    Case Is > 1
                        Exit Do
                End Select

                strSQL = ""
                ' Only existence matters, so the selected column is just the code. For example, if
                ' the code appears only in D11_URI_HD, pass 0 returns Inv and continues, and pass
                ' 1 returns Ok, giving 15 with the sales message.
                strSQL = "SELECT " & strColumnNm & " FROM " & strTableNm & " WHERE " & strColumnNm & " = '" & Com06.Com06_ForSql(PI_DelCd, False) & "' "
                strSQL = strSQL & " AND KAISYA_CD = '" & FK01.gstrKaiCd & "' "

                ds = New DataSet
                rtn = m_Com01.ExecuteAdapter(strSQL, ds, "")
                ' Ok means at least one referencing row was found.
                If rtn = Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "この納入先は使用されているため削除できません(" & strDispNm & "　納入先コード[" & PI_DelCd & "])"
                    FncDeleteCheck = 15
                    Exit Function

                ElseIf rtn <> Com01Def.Com01Err.Inv Then
                    ' Any result other than Ok or Inv is a query failure. It returns -255 rather
                    ' than being taken as "not used".
                    PO_ErrMsg = "使用チェックに失敗しました(" & strDispNm & "　納入先コード[" & PI_DelCd & "])"
                    Exit Function

                End If

                ' Each pass creates a new DataSet, so the previous one is disposed before the next
                ' pass.
                ds.Dispose()

                i = i + 1

            Loop Until (i > 20)

            FncDeleteCheck = 0

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            Dim objFrame As StackFrame = objTrace.GetFrame(0)
            PO_ErrMsg = ex.Message() + ControlChars.CrLf _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.ReflectedType.ToString() _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.Name
            Exit Function

        End Try
    End Function

    ''' <summary>
    ''' Removes the rows in dependent tables that refer to the deleted code for this company.
    ''' FncDelete calls it inside its transaction after the main delete. Returns 0, or -255 with a
    ''' message naming the table.
    ''' </summary>
    Public Function FncDeleteOtherMst(ByRef PI_DelCd As String, ByRef PO_ErrMsg As String) As Integer
        Const THIS_METHOD_NAME As String = "FncDeleteOtherMst"

        Dim udtSqlErr As Com01Def.Com01Err
        Dim strSQL As String

        Dim i As Integer
        Dim strTblNm As String
        Dim strTblDNm As String


        FncDeleteOtherMst = -255

        Try
            PO_ErrMsg = ""

            i = 0
            ' Pass 0 handles M56_T_N_HIN_SUR_TNK and pass 1 leaves through Case Else. Further
            ' tables are added as new Case entries before it.
            Do
                Select Case i
                    Case 0
                        strTblNm = "M56_T_N_HIN_SUR_TNK"    '得意先納入先商品数量別単価
                        strTblDNm = "得意先納入先商品数量別単価マスタ"

                    Case Else
                        Exit Do
                End Select

                strSQL = ""

                ' The DELETE may match zero rows; this is not an error, since a code with no
                ' dependent rows is normal.
                strSQL = strSQL & "DELETE FROM " & strTblNm & " WHERE "
                strSQL = strSQL & " NOUNYU_CD = '" & Com06.Com06_ForSql(PI_DelCd, False) & "' AND "
                strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

                udtSqlErr = m_Com01.RunSql(strSQL, 0)
                ' Only a negative RunSql result counts as failure, so any non-negative status is
                ' accepted as success.
                If udtSqlErr < 0 Then

                    PO_ErrMsg = strTblDNm & "からの削除に失敗しました(納入先コード[" & PI_DelCd & "])"
                    Exit Function

                End If

                i = i + 1

            Loop Until (i > 1)

            ' Reached only after every listed table has been cleared without a negative status.
            FncDeleteOtherMst = 0

        Catch ex As Exception
            Dim objTrace As New StackTrace()
            Dim objFrame As StackFrame = objTrace.GetFrame(0)
            PO_ErrMsg = ex.Message() + ControlChars.CrLf _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.ReflectedType.ToString() _
                        + ControlChars.CrLf _
                        + objFrame.GetMethod.Name
        End Try
    End Function
End Class

' Provides a modal lookup for sales header records and the database reads that feed it. ShowSansyo
' keeps one lookup form alive in m_SansyoForm across calls, resets the shared m_SansyoInfo, shows
' the form modally and then reads the selection back from m_SansyoInfo; EndSansyo closes and drops
' the cached form. GetOneDenpyoWithLog and GetDenpyoLstWithLog build one query through MakeSqlRead
' that unions current header rows with log rows, then map each result row into gtypFK03Uri through
' SetToStruct. Both readers return 0 on success, 15 when the data layer reports Com01Err.Inv, and
' -255 otherwise with a message in PO_ErrMsg.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Globalization
Imports Com01Def
Imports FKCom.FK01
Imports FKDef.FKDef

Public Module FK03Uri
    ''' <summary>
    ''' Used as the message box caption when ShowSansyo reports an exception.
    ''' </summary>
    Private Const C_MODULE_NAME As String = "FK03Uri"

    ''' <summary>
    ''' Cached lookup form, shown again by later ShowSansyo calls; it is set back to Nothing by
    ''' EndSansyo and whenever ShowSansyo ends with a negative result, so the next call builds a
    ''' fresh one.
    ''' </summary>
    Public m_SansyoForm As FRM_FK03_URI

    ''' <summary>
    ''' Initial KEIJO_FL condition handed to the form; Mi and Sumi are 0 and 1, while Any is -1 and
    ''' is ShowSansyo's default.
    ''' </summary>
    Public Enum genmFK03InitialCond_KeijoFl
        Mi = 0
        Sumi = 1
        Any = -1
    End Enum

    Public Enum genmFK03UriInitialCond_LogData
        OutOfUse = 0   '運用外
        Include = 1   '含む
        Declude = 2   '含まない
    End Enum

    ''' <summary>
    ''' Bundles ShowSansyo's optional arguments for the FRM_FK03_URI constructor; it is built only
    ''' when no form is cached, so a reused form keeps the conditions it was created with.
    ''' </summary>
    Public Structure gtypFK03UriInitialCond
        Dim Default_KeijoFl As genmFK03InitialCond_KeijoFl
        Dim CanMultiSelect As Boolean
        Dim CanUseDenpyoHyouji As Boolean
        Dim Default_LogData As genmFK03UriInitialCond_LogData
    End Structure

    ''' <summary>
    ''' One sales header row as returned by MakeSqlRead, from either D11_URI_HD or DR11_URI_HD_LOG;
    ''' the last four fields hold names from the master joins and are empty when a join finds no
    ''' match.
    ''' </summary>
    Public Structure gtypFK03Uri
        Public KAISYA_CD As String
        Public DATA_NO As Integer
        Public SETL_YMD As String
        Public MON_SIMYMD As String
        Public DEN_YMD As String
        Public HAIT_YMD As String
        Public TIKU_CD As String
        Public DEN_NO As Integer
        Public SEQSK_CD As String
        Public TOKSK_CD As String
        Public TOKSK_NM1 As String
        Public TOKSK_NM2 As String
        Public UNSOU_CD As String
        Public SOUFU_CD As String
        Public KOSUU As Integer
        Public MAISUU As Integer
        Public GOTANTOU As String
        Public GENKAKE_FL As genmGenKakeFl
        Public TAX_PROC_FL As genmTaxProcFl
        Public JDATA_NO As Integer
        Public JYU_NO As String
        Public TOKSK_TNO As String
        Public TAN_CD As String
        Public BUKA_CD As String
        Public JIGYOU_CD As String
        Public PROJ_CD As String
        Public KENMEI As String
        Public NOUNYU_CD As String
        Public NOUNYU_NM1 As String
        Public NOUNYU_NM2 As String
        Public POST_NO As String
        Public ADR1 As String
        Public ADR2 As String
        Public ADR3 As String
        Public ADR4 As String
        Public TELNO As String
        Public FAXNO As String
        Public NOUNYU_GOTANTOU As String
        Public BUSYO_CD As String
        Public BUSYO_NM As String
        Public SIME_YMD As String
        Public KEIJO_FL As genmKeijoFl
        Public TEKI_CD As String
        Public TEKI_NM1 As String
        Public TEKI_NM2 As String
        Public TUKA_CD As String
        Public RATE As Decimal
        Public SHIP_VIA As String
        Public VESSEL_NAME_TITLE As String
        Public VESSEL_NAME As String
        Public MEMO As String
        Public CHECK_FL As Integer
        Public DEN_FL As Integer
        Public OKURI_FL As Integer
        Public RABEL_FL As Integer
        Public PACKLIST_FL As Integer
        Public INVOICE_FL As Integer
        Public TENSO_FL As genmTensoFl
        Public SEIQ_FL As Integer
        Public TRK_YMD As String
        Public MNT_YMD As String
        Public CHG_YMD As String
        Public INPMAN As String
        Public CNTER As Integer
        Public LOG_FL As genmLogKbn
        Public TIKU_NM As String
        Public TOKSK_RM As String
        Public TAN_RM As String
        Public JIGYOU_RM As String
        ''' <summary>
        ''' Resets strings to empty, numbers to 0 and enum fields to fixed defaults, except CNTER
        ''' which starts at -1. SetToStruct calls this first, so no value from a previously mapped
        ''' row survives in a reused structure.
        ''' </summary>
        Public Sub Initialize()
            KAISYA_CD = ""
            DATA_NO = 0
            SETL_YMD = ""
            MON_SIMYMD = ""
            DEN_YMD = ""
            HAIT_YMD = ""
            TIKU_CD = ""
            DEN_NO = 0
            SEQSK_CD = ""
            TOKSK_CD = ""
            TOKSK_NM1 = ""
            TOKSK_NM2 = ""
            UNSOU_CD = ""
            SOUFU_CD = ""
            KOSUU = 0
            MAISUU = 0
            GOTANTOU = ""
            GENKAKE_FL = genmGenKakeFl.Kake
            TAX_PROC_FL = genmTaxProcFl.SeiqSoto
            JDATA_NO = 0
            JYU_NO = ""
            TOKSK_TNO = ""
            TAN_CD = ""
            BUKA_CD = ""
            JIGYOU_CD = ""
            PROJ_CD = ""
            KENMEI = ""
            NOUNYU_CD = ""
            NOUNYU_NM1 = ""
            NOUNYU_NM2 = ""
            POST_NO = ""
            ADR1 = ""
            ADR2 = ""
            ADR3 = ""
            ADR4 = ""
            TELNO = ""
            FAXNO = ""
            NOUNYU_GOTANTOU = ""
            BUSYO_CD = ""
            BUSYO_NM = ""
            SIME_YMD = ""
            KEIJO_FL = genmKeijoFl.Mi
            TEKI_CD = ""
            TEKI_NM1 = ""
            TEKI_NM2 = ""
            TUKA_CD = ""
            RATE = 0
            SHIP_VIA = ""
            VESSEL_NAME_TITLE = ""
            VESSEL_NAME = ""
            MEMO = ""
            CHECK_FL = 0
            DEN_FL = 0
            OKURI_FL = 0
            RABEL_FL = 0
            PACKLIST_FL = 0
            INVOICE_FL = 0
            TENSO_FL = genmTensoFl.Mi
            SEIQ_FL = 0
            TRK_YMD = ""
            MNT_YMD = ""
            CHG_YMD = ""
            INPMAN = ""
            CNTER = -1
            LOG_FL = 0
            TIKU_NM = ""
            TOKSK_RM = ""
            TAN_RM = ""
            JIGYOU_RM = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Result shared between ShowSansyo and the form: ShowSansyo reads IsSelected and SelLst after
    ''' the dialog returns, and EndSansyo raises LetFormClose before closing the form.
    ''' </summary>
    Public Structure gtypFK03UriInfo
        Dim SelLst As List(Of gtypFK03Uri)     '選択した請求がセットされる
        Dim IsSelected As Boolean
        Dim LetFormClose As Boolean
        Public Sub Initialize()
            ' A new list is created on each reset, so a list handed to a caller by an earlier
            ' ShowSansyo call is not the one the next selection fills.
            SelLst = New List(Of gtypFK03Uri)
            SelLst.Clear()
            IsSelected = False
            LetFormClose = False
        End Sub
    End Structure

    ''' <summary>
    ''' Module-level, so it outlives any form instance; ShowSansyo reinitialises it at the start of
    ''' each call.
    ''' </summary>
    Public m_SansyoInfo As gtypFK03UriInfo


    '           機能：フォームを表示する
    '           引数：PI_OwnerForm  （IN）アクティブフォーム
    '                 PI_InitialCond_LogData,PI_CanUseDenpyoHyouji,PO_SenderInfo
    '           戻値：0            選択した
    '                 100          選択しなかった
    '                 エラーの場合：負値
    Public Function ShowSansyo(ByRef PI_OwnerForm As Form, _
                               ByRef PO_SelLst As List(Of gtypFK03Uri), _
                               Optional ByVal PI_InitialCond_KeijoFl As genmFK03InitialCond_KeijoFl = genmFK03InitialCond_KeijoFl.Any, _
                               Optional ByVal PI_CanMultiSelect As Boolean = False, _
                               Optional PI_CanUseDenpyoHyouji As Boolean = False, _
                               Optional ByVal PI_InitialCond_LogData As genmFK03UriInitialCond_LogData = genmFK03UriInitialCond_LogData.OutOfUse) As Integer
        Dim strErrMsg As String = ""
        ' Starts negative so that any early exit, including the Abort return and a caught
        ' exception, counts as an error in the Finally block.
        Dim intRtn As Integer = -255

        Try
            strErrMsg = ""
            ' Once this runs, the caller's list is empty on the 100 and error paths rather than
            ' holding an earlier selection.
            PO_SelLst.Clear()
            m_SansyoInfo.Initialize()

            ' Only a missing form is built here; an existing instance is shown again without
            ' applying this call's optional arguments.
            If m_SansyoForm Is Nothing Then
                Dim tInitialCond As gtypFK03UriInitialCond

                With tInitialCond
                    .Default_KeijoFl = PI_InitialCond_KeijoFl
                    .CanMultiSelect = PI_CanMultiSelect
                    .CanUseDenpyoHyouji = PI_CanUseDenpyoHyouji
                    .Default_LogData = PI_InitialCond_LogData
                End With

                m_SansyoForm = New FRM_FK03_URI(tInitialCond)
                ' Abort right after construction is treated as a failed setup: Return leaves with
                ' -255, the Finally block still runs and discards the form, and no message appears
                ' because strErrMsg stays empty.
                If m_SansyoForm.DialogResult = DialogResult.Abort Then Return intRtn
            End If

            ' Blocks until the form is hidden or closed; the selection has to be in m_SansyoInfo
            ' by then, since it is read only after this call returns.
            m_SansyoForm.ShowDialog(PI_OwnerForm)

            If m_SansyoInfo.IsSelected Then
                ' Hands over the list held in m_SansyoInfo itself, not a copy; the ByRef parameter
                ' is repointed, so the list cleared above is simply left empty.
                PO_SelLst = m_SansyoInfo.SelLst
                intRtn = 0
            Else
                intRtn = 100
            End If

        Catch ex As Exception
            ' Frame 0 of a StackTrace created here is this method, so the message ends with the
            ' module's type name and the method name.
            Dim st As New StackTrace()
            strErrMsg = ex.Message + vbCrLf + vbCrLf + st.GetFrame(0).GetMethod.ReflectedType.ToString + vbCrLf + st.GetFrame(0).GetMethod.Name

        Finally
            ' Any negative result discards the cached form; the inner Try keeps a failing Dispose,
            ' including one on a form that was never created, from escaping the Finally block.
            If intRtn < 0 Then
                Try
                    m_SansyoForm.Dispose()
                    m_SansyoForm = Nothing
                Catch ex As Exception
                End Try
            End If
            ' Only the Catch sets strErrMsg, so the box appears for exceptions alone.
            If strErrMsg <> "" Then
                MessageBox.Show(strErrMsg, C_MODULE_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRtn
    End Function

    '           機能：フォームを終了する
    '           引数：なし
    '           戻値：無し
    Public Sub EndSansyo()
        Try
            If Not m_SansyoForm Is Nothing Then
                ' The flag is raised before Close so it is already True while the form's closing
                ' events run, which Close raises before it returns.
                m_SansyoInfo.LetFormClose = True
                m_SansyoForm.Close()
                ' Clearing the reference makes the next ShowSansyo build a new form with that
                ' call's arguments.
                m_SansyoForm = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub

#Region "Log対応"

    '           機能：売上データ、売上履歴データを読む
    '           引数：PI_DataNo =データNo (0=未設定（売上データ、売上履歴データを検索する）)
    '                 PO_Struct =売上データ、売上履歴データ
    '                 PO_ErrMsg（OUT）エラーメッセージ
    '           戻値：0            正常
    '                 15           該当するデータ無し
    '                 エラーの場合：エラーコード（負値）
    Public Function GetOneDenpyoWithLog(ByVal PI_DataNo As Integer, _
                                        ByRef PO_Struct As gtypFK03Uri, _
                                        ByRef PO_ErrMsg As String) As Integer

        Dim strSql As String
        Dim ds As DataSet = Nothing
        Dim eRet As Com01Err

        GetOneDenpyoWithLog = -255
        Try
            PO_ErrMsg = ""

            ' A DataNo of 0 adds no DATA_NO filter, so the query covers every current and log row
            ' of the company, and only the first row of the ordered result is kept. Example: a
            ' current row and a log row both with DATA_NO 57 and the same DEN_YMD tie on the first
            ' two sort keys, so the one with the later MNT_YMD is returned.
            strSql = MakeSqlRead(PI_DataNo, 0)
            ds = New DataSet
            eRet = gcnnMain.ExecuteAdapter(strSql, ds, "")
            If eRet <> 0 Then
                ' Com01Err.Inv maps to 15 with PO_ErrMsg left empty; any other nonzero code keeps
                ' -255 and sets a message.
                If eRet = Com01Def.Com01Err.Inv Then
                    GetOneDenpyoWithLog = 15
                Else
                    PO_ErrMsg = "売上データ、売上履歴データの読み込みに失敗しました。"
                End If
                Exit Function
            End If

            ' Reading Rows(0) requires at least one row whenever ExecuteAdapter returns 0;
            ' otherwise the access throws and the Catch leaves -255 with the exception text.
            SetToStruct(ds.Tables(0).Rows(0), PO_Struct)
            GetOneDenpyoWithLog = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + st.GetFrame(0).GetMethod.ReflectedType.ToString + vbCrLf + st.GetFrame(0).GetMethod.Name
            Exit Function

        Finally
            ' Finally also runs for the Exit Function paths, so the DataSet is disposed on every
            ' route out.
            Try
                If Not ds Is Nothing Then
                    ds.Dispose()
                    ds = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try
    End Function

    '           機能：売上データ、売上履歴データを読む
    '           引数：PI_DenNo =伝票NO (0=未設定（売上データ、売上履歴データを検索する）)
    '                 PO_DataList =売上データ、売上履歴データ
    '                 PO_ErrMsg（OUT）エラーメッセージ
    '           戻値：0            正常
    '                 15           該当するデータ無し
    '                 エラーの場合：エラーコード（負値）
    Public Function GetDenpyoLstWithLog(ByVal PI_DenNo As Integer, _
                                        ByRef PO_DataList As List(Of gtypFK03Uri), _
                                        ByRef PO_ErrMsg As String) As Integer

        Dim strSql As String
        Dim ds As DataSet = Nothing
        Dim eRet As Com01Err
        ' One working structure serves every row; because gtypFK03Uri is a structure, Add stores a
        ' copy, and SetToStruct reinitialises it before each row.
        Dim wStruct As New gtypFK03Uri

        GetDenpyoLstWithLog = -255
        Try
            PO_ErrMsg = ""

            ' A Nothing list is reported through PO_ErrMsg and returns -255; the list is never
            ' created here.
            If PO_DataList Is Nothing Then
                PO_ErrMsg = "売上データを設定するリストがNothingです"
                Exit Function
            Else
                PO_DataList.Clear()
            End If

            ' A DenNo of 0 drops the DEN_NO filter and returns all rows of the company; otherwise
            ' the list holds every current and log row with that DEN_NO.
            strSql = MakeSqlRead(0, PI_DenNo)
            ds = New DataSet
            eRet = gcnnMain.ExecuteAdapter(strSql, ds, "")
            If eRet <> 0 Then
                If eRet = Com01Def.Com01Err.Inv Then
                    GetDenpyoLstWithLog = 15
                Else
                    PO_ErrMsg = "売上データ、売上履歴データの読み込みに失敗しました。"
                End If
                Exit Function
            End If

            ' Rows are added in the query's order, newest DEN_YMD, then DATA_NO, then MNT_YMD
            ' first; on the 15 path the list stays empty because it was cleared above.
            With ds.Tables(0)
                For i As Integer = 0 To .Rows.Count - 1
                    SetToStruct(.Rows(i), wStruct)
                    PO_DataList.Add(wStruct)
                Next
            End With
            GetDenpyoLstWithLog = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + st.GetFrame(0).GetMethod.ReflectedType.ToString + vbCrLf + st.GetFrame(0).GetMethod.Name
            Exit Function

        Finally
            Try
                If Not ds Is Nothing Then
                    ds.Dispose()
                    ds = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try
    End Function

    '           機能：売上データ、売上履歴データを読むSQL文作成
    '           引数：PI_DataNo =データNo (0=全件)
    '                 PI_DenNo =伝票NO (0=全件)
    '           戻値：作成したSQL文
    Private Function MakeSqlRead(ByVal PI_DataNo As Integer, _
                                 ByVal PI_DenNo As Integer) As String
        ' Builds a UNION ALL of D11_URI_HD and DR11_URI_HD_LOG wrapped as the derived table UHA so
        ' one ORDER BY applies to the combined rows. Both branches must list the same columns in
        ' the same order, because UNION ALL matches them by position; a new column needs the same
        ' change in both branches, in gtypFK03Uri and in SetToStruct.
        Dim strSql As New StringBuilder()

        strSql.Length = 0
        strSql.AppendLine("SELECT ")
        strSql.AppendLine(" UHA.* ")
        strSql.AppendLine("FROM ")
        strSql.AppendLine(" (")

        strSql.AppendLine("(")
        strSql.AppendLine("SELECT ")
        strSql.AppendLine(" UH.KAISYA_CD, ")
        strSql.AppendLine(" UH.DATA_NO, ")
        strSql.AppendLine(" UH.SETL_YMD, ")
        strSql.AppendLine(" UH.MON_SIMYMD, ")
        strSql.AppendLine(" UH.DEN_YMD, ")
        strSql.AppendLine(" UH.HAIT_YMD, ")
        strSql.AppendLine(" UH.TIKU_CD, ")
        strSql.AppendLine(" UH.DEN_NO, ")
        strSql.AppendLine(" UH.SEQSK_CD, ")
        strSql.AppendLine(" UH.TOKSK_CD, ")
        strSql.AppendLine(" UH.TOKSK_NM1, ")
        strSql.AppendLine(" UH.TOKSK_NM2, ")
        strSql.AppendLine(" UH.UNSOU_CD, ")
        strSql.AppendLine(" UH.SOUFU_CD, ")
        strSql.AppendLine(" UH.KOSUU, ")
        strSql.AppendLine(" UH.MAISUU, ")
        strSql.AppendLine(" UH.GOTANTOU, ")
        strSql.AppendLine(" UH.GENKAKE_FL, ")
        strSql.AppendLine(" UH.TAX_PROC_FL, ")
        strSql.AppendLine(" UH.JDATA_NO, ")
        strSql.AppendLine(" UH.JYU_NO, ")
        strSql.AppendLine(" UH.TOKSK_TNO, ")
        strSql.AppendLine(" UH.TAN_CD, ")
        strSql.AppendLine(" UH.BUKA_CD, ")
        strSql.AppendLine(" UH.JIGYOU_CD, ")
        strSql.AppendLine(" UH.PROJ_CD, ")
        strSql.AppendLine(" UH.KENMEI, ")
        strSql.AppendLine(" UH.NOUNYU_CD, ")
        strSql.AppendLine(" UH.NOUNYU_NM1, ")
        strSql.AppendLine(" UH.NOUNYU_NM2, ")
        strSql.AppendLine(" UH.POST_NO, ")
        strSql.AppendLine(" UH.ADR1, ")
        strSql.AppendLine(" UH.ADR2, ")
        strSql.AppendLine(" UH.ADR3, ")
        strSql.AppendLine(" UH.ADR4, ")
        strSql.AppendLine(" UH.TELNO, ")
        strSql.AppendLine(" UH.FAXNO, ")
        strSql.AppendLine(" UH.NOUNYU_GOTANTOU, ")
        strSql.AppendLine(" UH.BUSYO_CD, ")
        strSql.AppendLine(" UH.BUSYO_NM, ")
        strSql.AppendLine(" UH.SIME_YMD, ")
        strSql.AppendLine(" UH.KEIJO_FL, ")
        strSql.AppendLine(" UH.TEKI_CD, ")
        strSql.AppendLine(" UH.TEKI_NM1, ")
        strSql.AppendLine(" UH.TEKI_NM2, ")
        strSql.AppendLine(" UH.TUKA_CD, ")
        strSql.AppendLine(" UH.RATE, ")
        strSql.AppendLine(" UH.SHIP_VIA, ")
        strSql.AppendLine(" UH.VESSEL_NAME_TITLE, ")
        strSql.AppendLine(" UH.VESSEL_NAME, ")
        strSql.AppendLine(" UH.MEMO, ")
        strSql.AppendLine(" UH.CHECK_FL, ")
        strSql.AppendLine(" UH.DEN_FL, ")
        strSql.AppendLine(" UH.OKURI_FL, ")
        strSql.AppendLine(" UH.RABEL_FL, ")
        strSql.AppendLine(" UH.PACKLIST_FL, ")
        strSql.AppendLine(" UH.INVOICE_FL, ")
        strSql.AppendLine(" UH.TENSO_FL, ")
        strSql.AppendLine(" UH.SEIQ_FL, ")
        strSql.AppendLine(" UH.TRK_YMD, ")
        strSql.AppendLine(" UH.MNT_YMD, ")
        strSql.AppendLine(" UH.CHG_YMD, ")
        strSql.AppendLine(" UH.INPMAN, ")
        strSql.AppendLine(" UH.CNTER, ")
        ' A constant 0 fills the LOG_FL slot for current rows so both branches line up and callers
        ' can tell the two sources apart.
        strSql.AppendLine(" 0 AS LOG_FL, ")
        ' ISNULL turns an unmatched LEFT JOIN name into an empty string, which SetToStruct can
        ' pass through CStr; CStr on DBNull throws.
        strSql.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ")
        strSql.AppendLine(" ISNULL(TK.TOKSK_RM, '') AS TOKSK_RM, ")
        strSql.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
        strSql.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM ")
        strSql.AppendLine("FROM ")
        strSql.AppendLine(" D11_URI_HD AS UH ")
        ' Each master join also matches on KAISYA_CD, so a code only resolves to a name within the
        ' same company.
        strSql.AppendLine(" LEFT JOIN M27_TIKU AS TI ON ")
        strSql.AppendLine("  (UH.KAISYA_CD = TI.KAISYA_CD AND ")
        strSql.AppendLine("   UH.TIKU_CD = TI.TIKU_CD) ")
        strSql.AppendLine(" LEFT JOIN M32_TOKSK AS TK ON ")
        strSql.AppendLine("  (UH.KAISYA_CD = TK.KAISYA_CD AND ")
        strSql.AppendLine("   UH.TOKSK_CD = TK.TOKSK_CD) ")
        strSql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ")
        strSql.AppendLine("  (UH.KAISYA_CD = TN.KAISYA_CD AND ")
        strSql.AppendLine("   UH.TAN_CD = TN.TAN_CD) ")
        strSql.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ")
        strSql.AppendLine("  (UH.KAISYA_CD = JG.KAISYA_CD AND ")
        strSql.AppendLine("   UH.JIGYOU_CD = JG.JIGYOU_CD) ")
        strSql.AppendLine("WHERE ")
        ' Each optional filter ends with AND and the company condition is always appended last, so
        ' the WHERE clause is well formed for any mix of filters. Example: DataNo 123 with DenNo 0
        ' yields UH.DATA_NO = 123 AND followed by the KAISYA_CD test.
        If PI_DataNo <> 0 Then
            strSql.AppendLine(" UH.DATA_NO = " & PI_DataNo & " AND ")
        End If
        If PI_DenNo <> 0 Then
            strSql.AppendLine(" UH.DEN_NO = " & PI_DenNo & " AND ")
        End If
        ' The company code comes from gstrKaiCd with single quotes doubled so it stays inside the
        ' SQL string literal; the number filters are integers and are concatenated as they are.
        strSql.AppendLine(" UH.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
        strSql.AppendLine(")")

        strSql.AppendLine(" UNION ALL ")

        strSql.AppendLine("(")
        strSql.AppendLine("SELECT ")
        strSql.AppendLine(" UHL.KAISYA_CD, ")
        strSql.AppendLine(" UHL.DATA_NO, ")
        strSql.AppendLine(" UHL.SETL_YMD, ")
        strSql.AppendLine(" UHL.MON_SIMYMD, ")
        strSql.AppendLine(" UHL.DEN_YMD, ")
        strSql.AppendLine(" UHL.HAIT_YMD, ")
        strSql.AppendLine(" UHL.TIKU_CD, ")
        strSql.AppendLine(" UHL.DEN_NO, ")
        strSql.AppendLine(" UHL.SEQSK_CD, ")
        strSql.AppendLine(" UHL.TOKSK_CD, ")
        strSql.AppendLine(" UHL.TOKSK_NM1, ")
        strSql.AppendLine(" UHL.TOKSK_NM2, ")
        strSql.AppendLine(" UHL.UNSOU_CD, ")
        strSql.AppendLine(" UHL.SOUFU_CD, ")
        strSql.AppendLine(" UHL.KOSUU, ")
        strSql.AppendLine(" UHL.MAISUU, ")
        strSql.AppendLine(" UHL.GOTANTOU, ")
        strSql.AppendLine(" UHL.GENKAKE_FL, ")
        strSql.AppendLine(" UHL.TAX_PROC_FL, ")
        strSql.AppendLine(" UHL.JDATA_NO, ")
        strSql.AppendLine(" UHL.JYU_NO, ")
        strSql.AppendLine(" UHL.TOKSK_TNO, ")
        strSql.AppendLine(" UHL.TAN_CD, ")
        strSql.AppendLine(" UHL.BUKA_CD, ")
        strSql.AppendLine(" UHL.JIGYOU_CD, ")
        strSql.AppendLine(" UHL.PROJ_CD, ")
        strSql.AppendLine(" UHL.KENMEI, ")
        strSql.AppendLine(" UHL.NOUNYU_CD, ")
        strSql.AppendLine(" UHL.NOUNYU_NM1, ")
        strSql.AppendLine(" UHL.NOUNYU_NM2, ")
        strSql.AppendLine(" UHL.POST_NO, ")
        strSql.AppendLine(" UHL.ADR1, ")
        strSql.AppendLine(" UHL.ADR2, ")
        strSql.AppendLine(" UHL.ADR3, ")
        strSql.AppendLine(" UHL.ADR4, ")
        strSql.AppendLine(" UHL.TELNO, ")
        strSql.AppendLine(" UHL.FAXNO, ")
        strSql.AppendLine(" UHL.NOUNYU_GOTANTOU, ")
        strSql.AppendLine(" UHL.BUSYO_CD, ")
        strSql.AppendLine(" UHL.BUSYO_NM, ")
        strSql.AppendLine(" UHL.SIME_YMD, ")
        strSql.AppendLine(" UHL.KEIJO_FL, ")
        strSql.AppendLine(" UHL.TEKI_CD, ")
        strSql.AppendLine(" UHL.TEKI_NM1, ")
        strSql.AppendLine(" UHL.TEKI_NM2, ")
        strSql.AppendLine(" UHL.TUKA_CD, ")
        strSql.AppendLine(" UHL.RATE, ")
        strSql.AppendLine(" UHL.SHIP_VIA, ")
        strSql.AppendLine(" UHL.VESSEL_NAME_TITLE, ")
        strSql.AppendLine(" UHL.VESSEL_NAME, ")
        strSql.AppendLine(" UHL.MEMO, ")
        strSql.AppendLine(" UHL.CHECK_FL, ")
        strSql.AppendLine(" UHL.DEN_FL, ")
        strSql.AppendLine(" UHL.OKURI_FL, ")
        strSql.AppendLine(" UHL.RABEL_FL, ")
        strSql.AppendLine(" UHL.PACKLIST_FL, ")
        strSql.AppendLine(" UHL.INVOICE_FL, ")
        strSql.AppendLine(" UHL.TENSO_FL, ")
        strSql.AppendLine(" UHL.SEIQ_FL, ")
        strSql.AppendLine(" UHL.TRK_YMD, ")
        strSql.AppendLine(" UHL.MNT_YMD, ")
        strSql.AppendLine(" UHL.CHG_YMD, ")
        strSql.AppendLine(" UHL.INPMAN, ")
        strSql.AppendLine(" UHL.CNTER, ")
        strSql.AppendLine(" UHL.LOG_FL, ")
        strSql.AppendLine(" ISNULL(TI.TIKU_NM, '') AS TIKU_NM, ")
        strSql.AppendLine(" ISNULL(TK.TOKSK_RM, '') AS TOKSK_RM, ")
        strSql.AppendLine(" ISNULL(TN.TAN_RM, '') AS TAN_RM, ")
        strSql.AppendLine(" ISNULL(JG.JIGYOU_RM, '') AS JIGYOU_RM ")
        strSql.AppendLine("FROM ")
        strSql.AppendLine(" DR11_URI_HD_LOG AS UHL ")
        strSql.AppendLine(" LEFT JOIN M27_TIKU AS TI ON ")
        strSql.AppendLine("  (UHL.KAISYA_CD = TI.KAISYA_CD AND ")
        strSql.AppendLine("   UHL.TIKU_CD = TI.TIKU_CD) ")
        strSql.AppendLine(" LEFT JOIN M32_TOKSK AS TK ON ")
        strSql.AppendLine("  (UHL.KAISYA_CD = TK.KAISYA_CD AND ")
        strSql.AppendLine("   UHL.TOKSK_CD = TK.TOKSK_CD) ")
        strSql.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ")
        strSql.AppendLine("  (UHL.KAISYA_CD = TN.KAISYA_CD AND ")
        strSql.AppendLine("   UHL.TAN_CD = TN.TAN_CD) ")
        strSql.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ")
        strSql.AppendLine("  (UHL.KAISYA_CD = JG.KAISYA_CD AND ")
        strSql.AppendLine("   UHL.JIGYOU_CD = JG.JIGYOU_CD) ")
        strSql.AppendLine("WHERE ")
        If PI_DataNo <> 0 Then
            strSql.AppendLine(" UHL.DATA_NO = " & PI_DataNo & " AND ")
        End If
        If PI_DenNo <> 0 Then
            strSql.AppendLine(" UHL.DEN_NO = " & PI_DenNo & " AND ")
        End If
        ' Only log rows whose LOG_FL is 4 are included; the current-table branch has no such
        ' filter.
        strSql.AppendLine(" UHL.LOG_FL = " & 4 & " AND ")
        strSql.AppendLine(" UHL.KAISYA_CD = '" & Replace(gstrKaiCd, "'", "''") & "' ")
        strSql.AppendLine(")")

        strSql.AppendLine(" ) AS UHA ")
        strSql.AppendLine("ORDER BY ")
        ' Sorting the outer derived table orders current and log rows together: newest DEN_YMD
        ' first, then higher DATA_NO, then later MNT_YMD. GetOneDenpyoWithLog depends on this
        ' order to pick its single row.
        strSql.AppendLine(" UHA.DEN_YMD DESC, UHA.DATA_NO DESC, UHA.MNT_YMD DESC ")

        Return strSql.ToString
    End Function

    '           機能：売上データ、売上履歴データをDataRowからgtypeに移し変える
    '           引数：PI_dr =データレコード
    '                 PO_Struct =売上データ、売上履歴データ
    Public Sub SetToStruct(ByRef PI_dr As DataRow, _
                           ByRef PO_Struct As gtypFK03Uri)

        ' Starts from Initialize so every field is reset before the row is read.
        PO_Struct.Initialize()
        With PI_dr
            ' Columns are looked up by name, so the row must carry each one read here; CStr and
            ' CInt throw on DBNull, so these columns must be non-null, while the four name columns
            ' are covered by ISNULL in MakeSqlRead. Trim removes leading and trailing spaces from
            ' each text value.
            PO_Struct.KAISYA_CD = CStr(.Item("KAISYA_CD")).Trim
            PO_Struct.DATA_NO = CInt(.Item("DATA_NO"))
            PO_Struct.SETL_YMD = CStr(.Item("SETL_YMD")).Trim
            PO_Struct.MON_SIMYMD = CStr(.Item("MON_SIMYMD")).Trim
            PO_Struct.DEN_YMD = CStr(.Item("DEN_YMD")).Trim
            PO_Struct.HAIT_YMD = CStr(.Item("HAIT_YMD")).Trim
            PO_Struct.TIKU_CD = CStr(.Item("TIKU_CD")).Trim
            PO_Struct.DEN_NO = CInt(.Item("DEN_NO"))
            PO_Struct.SEQSK_CD = CStr(.Item("SEQSK_CD")).Trim
            PO_Struct.TOKSK_CD = CStr(.Item("TOKSK_CD")).Trim
            PO_Struct.TOKSK_NM1 = CStr(.Item("TOKSK_NM1")).Trim
            PO_Struct.TOKSK_NM2 = CStr(.Item("TOKSK_NM2")).Trim
            PO_Struct.UNSOU_CD = CStr(.Item("UNSOU_CD")).Trim
            PO_Struct.SOUFU_CD = CStr(.Item("SOUFU_CD")).Trim
            PO_Struct.KOSUU = CInt(.Item("KOSUU"))
            PO_Struct.MAISUU = CInt(.Item("MAISUU"))
            PO_Struct.GOTANTOU = CStr(.Item("GOTANTOU")).Trim
            ' Under Option Strict Off the integer converts to the enum implicitly with no range
            ' check, so an unlisted code is stored as its raw value.
            PO_Struct.GENKAKE_FL = CInt(.Item("GENKAKE_FL"))
            PO_Struct.TAX_PROC_FL = CInt(.Item("TAX_PROC_FL"))
            PO_Struct.JDATA_NO = CInt(.Item("JDATA_NO"))
            PO_Struct.JYU_NO = CStr(.Item("JYU_NO")).Trim
            PO_Struct.TOKSK_TNO = CStr(.Item("TOKSK_TNO")).Trim
            PO_Struct.TAN_CD = CStr(.Item("TAN_CD")).Trim
            PO_Struct.BUKA_CD = CStr(.Item("BUKA_CD")).Trim
            PO_Struct.JIGYOU_CD = CStr(.Item("JIGYOU_CD")).Trim
            PO_Struct.PROJ_CD = CStr(.Item("PROJ_CD")).Trim
            PO_Struct.KENMEI = CStr(.Item("KENMEI")).Trim
            PO_Struct.NOUNYU_CD = CStr(.Item("NOUNYU_CD")).Trim
            PO_Struct.NOUNYU_NM1 = CStr(.Item("NOUNYU_NM1")).Trim
            PO_Struct.NOUNYU_NM2 = CStr(.Item("NOUNYU_NM2")).Trim
            PO_Struct.POST_NO = CStr(.Item("POST_NO")).Trim
            PO_Struct.ADR1 = CStr(.Item("ADR1")).Trim
            PO_Struct.ADR2 = CStr(.Item("ADR2")).Trim
            PO_Struct.ADR3 = CStr(.Item("ADR3")).Trim
            PO_Struct.ADR4 = CStr(.Item("ADR4")).Trim
            PO_Struct.TELNO = CStr(.Item("TELNO")).Trim
            PO_Struct.FAXNO = CStr(.Item("FAXNO")).Trim
            PO_Struct.NOUNYU_GOTANTOU = CStr(.Item("NOUNYU_GOTANTOU")).Trim
            PO_Struct.BUSYO_CD = CStr(.Item("BUSYO_CD")).Trim
            PO_Struct.BUSYO_NM = CStr(.Item("BUSYO_NM")).Trim
            PO_Struct.SIME_YMD = CStr(.Item("SIME_YMD")).Trim
            PO_Struct.KEIJO_FL = CInt(.Item("KEIJO_FL"))
            PO_Struct.TEKI_CD = CStr(.Item("TEKI_CD")).Trim
            PO_Struct.TEKI_NM1 = CStr(.Item("TEKI_NM1")).Trim
            PO_Struct.TEKI_NM2 = CStr(.Item("TEKI_NM2")).Trim
            PO_Struct.TUKA_CD = CStr(.Item("TUKA_CD")).Trim
            PO_Struct.RATE = CDec(.Item("RATE"))
            PO_Struct.SHIP_VIA = CStr(.Item("SHIP_VIA")).Trim
            PO_Struct.VESSEL_NAME_TITLE = CStr(.Item("VESSEL_NAME_TITLE")).Trim
            PO_Struct.VESSEL_NAME = CStr(.Item("VESSEL_NAME")).Trim
            PO_Struct.MEMO = CStr(.Item("MEMO")).Trim
            PO_Struct.CHECK_FL = CInt(.Item("CHECK_FL"))
            PO_Struct.DEN_FL = CInt(.Item("DEN_FL"))
            PO_Struct.OKURI_FL = CInt(.Item("OKURI_FL"))
            PO_Struct.RABEL_FL = CInt(.Item("RABEL_FL"))
            PO_Struct.PACKLIST_FL = CInt(.Item("PACKLIST_FL"))
            PO_Struct.INVOICE_FL = CInt(.Item("INVOICE_FL"))
            PO_Struct.TENSO_FL = CInt(.Item("TENSO_FL"))
            PO_Struct.SEIQ_FL = CInt(.Item("SEIQ_FL"))
            ' The invariant culture and a fixed pattern give text in the form yyyy/MM/dd HH:mm:ss,
            ' with slashes and a 24-hour clock, whatever the machine's regional settings.
            PO_Struct.TRK_YMD = CDate(.Item("TRK_YMD")).ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
            PO_Struct.MNT_YMD = CDate(.Item("MNT_YMD")).ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
            PO_Struct.CHG_YMD = CDate(.Item("CHG_YMD")).ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
            PO_Struct.INPMAN = CStr(.Item("INPMAN")).Trim
            PO_Struct.CNTER = CInt(.Item("CNTER"))
            ' Holds 0 for rows from D11_URI_HD and 4 for rows from the log table, following the
            ' two query branches.
            PO_Struct.LOG_FL = CInt(.Item("LOG_FL"))
            PO_Struct.TIKU_NM = CStr(.Item("TIKU_NM")).Trim
            PO_Struct.TOKSK_RM = CStr(.Item("TOKSK_RM")).Trim
            PO_Struct.TAN_RM = CStr(.Item("TAN_RM")).Trim
            PO_Struct.JIGYOU_RM = CStr(.Item("JIGYOU_RM")).Trim
        End With
    End Sub

#End Region

End Module

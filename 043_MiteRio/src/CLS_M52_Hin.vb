' Reads and maintains the product master table M52_HIN and its per-warehouse stock table
' M53_SOUKO_HIN, always scoped to the company code in FK01.gstrKaiCd. Searches work in two steps:
' the caller first fills the shared m_Joken conditions, then calls a GetHin variant, which has
' FncMakeSqlRead turn those conditions into one SELECT and has SetToStruct map each row into a
' gtypHin. Writes follow a fixed order: optional transaction, row lock with counter check, history
' row in MR52_HIN_LOG, the change itself, then commit, or rollback in Finally. Every public method
' returns a Com01Def code and puts a message in PO_ErrMsg instead of throwing.
Imports System.Text

Public Class CLS_M52_Hin
    Private Const C_CLASS_NAME As String = "CLS_M52_Hin"

    ''' <summary>
    ''' Database gateway for every query, statement and transaction in the class. BeginTrans, Commit
    ''' and RollBack are called on this same object, so statements run through it between those
    ''' calls join the open transaction.
    ''' </summary>
    Public m_Com01 As Com01
    ''' <summary>
    ''' Search conditions read by FncMakeSqlRead. Callers set its fields before calling GetHin or
    ''' GetHinWithSouko. GetOneHin and GetOneHinNm overwrite it with a single-code filter, so
    ''' conditions a caller set earlier do not survive those calls.
    ''' </summary>
    Public m_Joken As gtypSearch

    ''' <summary>
    ''' Rejects a missing gateway at once, so no method has to check m_Com01 for Nothing later.
    ''' </summary>
    Public Sub New(ByRef PI_Com01 As Com01)
        If PI_Com01 Is Nothing Then
            Throw New Exception("CLS_M52_Hin初期化エラー  PI_Com01がNothingです")
        End If

        m_Com01 = PI_Com01
        ' Starts with every filter at its "no condition" value: empty strings, All = -1 for the
        ' enums, and -1 for Cnter. A GetHin call made before any condition is set therefore
        ' returns every product of the current company.
        m_Joken.Initialize()
    End Sub

#Region "マスタ読込系処理"
    ''' <summary>
    ''' 読込処理
    ''' </summary>
    ''' <param name="PO_DataList">取得データの格納先</param>
    ''' <param name="PO_ErrMsg">エラー時メッセージ</param>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Public Function GetHin(ByRef PO_DataList As List(Of gtypHin),
                           ByRef PO_ErrMsg As String) As Integer
        ' Builds the SELECT from m_Joken without warehouse columns and fills a temporary DataSet.
        ' Each row becomes a gtypHin appended to the caller's list. Returns FNC_OK with rows,
        ' FNC_INV when nothing matched, and FNC_NG with PO_ErrMsg set on any failure, including a
        ' conversion error raised inside SetToStruct.
        Dim CLASS_NAME As String = "GetHin"
        Dim strSQL As String
        Dim result As Com01Def.Com01Err
        Dim ds As DataSet = Nothing
        Dim strOut As gtypHin
        strOut = New gtypHin
        ' FncVal starts as failure, so every Exit Try that does not set it returns FNC_NG. The
        ' same pattern runs through every method in the class.
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""

            ' A missing list is reported as FNC_NG with a message rather than an exception. An
            ' existing list is cleared first, so rows from an earlier call never mix with the new
            ' result.
            If PO_DataList Is Nothing Then
                PO_ErrMsg = "商品データを設定するリストがNothingです"
                Exit Try
            End If
            PO_DataList.Clear()

            '一覧表示データを取得
            strSQL = ""
            ' Passing False leaves out the M53_SOUKO_HIN join and its columns, so each product
            ' comes back as exactly one row.
            strSQL = FncMakeSqlRead(False)

            ds = New DataSet
            result = m_Com01.ExecuteAdapter(strSQL, ds, "")
            ' Negative gateway results are hard failures. The list stays cleared, and no rows are
            ' kept from a partial read.
            If result < 0 Then
                PO_ErrMsg = "商品マスタの読み込みに失敗しました。"
                Exit Try
            End If

            ' Inv is the result this class treats as "no matching rows"; FncDeleteCheck and
            ' FncLockMyRec read it the same way. The list stays empty, and FNC_INV lets the caller
            ' tell "nothing found" apart from an error.
            If result = Com01Def.Com01Err.Inv Then
                FncVal = Com01Def.FNC_INV
                ds.Dispose()
                ds = Nothing
                Exit Try
            End If

            ' strOut is reused, but SetToStruct calls Initialize for every row, which creates
            ' fresh TrkSoukoCd and TrkSoukoRm lists. As a result, each copy added to the list owns
            ' its own lists, unlike the grouping done in GetHinWithSouko.
            For ii As Integer = 0 To ds.Tables(0).Rows.Count - 1
                SetToStruct(ds.Tables(0).Rows(ii), strOut)
                PO_DataList.Add(strOut)
            Next

            ds.Dispose()
            ds = Nothing

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            ' GetFrame(0) is the frame of the current method. The message therefore ends with this
            ' class's type name and the method name, under the exception text and a blank line.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            ' Disposes the DataSet when an Exit Try or an exception skipped the normal Dispose.
            ' The inner Try discards any error from Dispose, so cleanup can never replace the
            ' return value already decided.
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch exp As Exception
            End Try
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' Copies one result row of FncMakeSqlRead into a gtypHin, keyed by column names. HN.* columns
    ''' are converted with CType directly, so a DBNull in any of them throws. The calling method
    ''' catches that and returns FNC_NG. Names taken from joined masters are wrapped in IsNull in
    ''' the SQL, so they arrive as '' when the referenced row is missing.
    ''' </summary>
    Private Sub SetToStruct(ByRef PI_DataRow As DataRow, ByRef PO_Struct As gtypHin)
        ' Resets the struct first. Fields with no source column, such as KousinSiji, get their
        ' defaults, and TrkSoukoCd and TrkSoukoRm become new empty lists instead of keeping the
        ' previous row's.
        PO_Struct.Initialize()

        With PI_DataRow
            PO_Struct.CD = CType(.Item("HIN_CD"), String)
            PO_Struct.KM = CType(.Item("HIN_KM"), String)
            PO_Struct.NM1 = CType(.Item("HIN_NM"), String)
            PO_Struct.NM2 = CType(.Item("HIN_NM2"), String)
            PO_Struct.RM = CType(.Item("HIN_RM"), String)
            PO_Struct.JIGYOU_CD = CType(.Item("JIGYOU_CD"), String)
            PO_Struct.JIGYOU_RM = CType(.Item("JIGYOU_RM"), String)
            PO_Struct.SOUKO_CD = CType(.Item("SOUKO_CD"), String)
            PO_Struct.SOUKO_RM = CType(.Item("SOUKO_RM"), String)
            ' Integer columns are cast straight to the FKDef enums with no range check, so any
            ' number stored in the table is passed through unchanged.
            PO_Struct.LOT_FL = CType(.Item("LOT_FL"), FKDef.genmLotFl)
            PO_Struct.HIN_BNR_CD1 = CType(.Item("HIN_BNR_CD1"), String)
            PO_Struct.HIN_BNR_NM1 = CType(.Item("HIN_BNR_NM1"), String)
            PO_Struct.HIN_BNR_CD2 = CType(.Item("HIN_BNR_CD2"), String)
            PO_Struct.HIN_BNR_NM2 = CType(.Item("HIN_BNR_NM2"), String)
            PO_Struct.HIN_BNR_CD3 = CType(.Item("HIN_BNR_CD3"), String)
            PO_Struct.HIN_BNR_NM3 = CType(.Item("HIN_BNR_NM3"), String)
            PO_Struct.HIN_BNR_CD4 = CType(.Item("HIN_BNR_CD4"), String)
            PO_Struct.HIN_BNR_NM4 = CType(.Item("HIN_BNR_NM4"), String)
            PO_Struct.HIN_BNR_CD5 = CType(.Item("HIN_BNR_CD5"), String)
            PO_Struct.HIN_BNR_NM5 = CType(.Item("HIN_BNR_NM5"), String)
            PO_Struct.HIN_BNR_CD6 = CType(.Item("HIN_BNR_CD6"), String)
            PO_Struct.HIN_BNR_NM6 = CType(.Item("HIN_BNR_NM6"), String)
            PO_Struct.TUKA_CD = CType(.Item("TUKA_CD"), String)
            PO_Struct.SYOKEIHI_FL = CType(.Item("SYOKEIHI_FL"), Integer)
            PO_Struct.BUGYO_KARI_KMK = CType(.Item("BUGYO_KARI_KMK"), String)
            PO_Struct.BUGYO_KARI_HJO_FL = CType(.Item("BUGYO_KARI_HJO_FL"), Integer)
            PO_Struct.BUGYO_KARI_HJO = CType(.Item("BUGYO_KARI_HJO"), String)
            PO_Struct.YAYOI_KARI_KMK = CType(.Item("YAYOI_KARI_KMK"), String)
            PO_Struct.YAYOI_KARI_HJO_FL = CType(.Item("YAYOI_KARI_HJO_FL"), Integer)
            PO_Struct.YAYOI_KARI_HJO = CType(.Item("YAYOI_KARI_HJO"), String)
            PO_Struct.DAIJIN_KARI_KMK = CType(.Item("DAIJIN_KARI_KMK"), String)
            PO_Struct.DAIJIN_KARI_HJO_FL = CType(.Item("DAIJIN_KARI_HJO_FL"), Integer)
            PO_Struct.DAIJIN_KARI_HJO = CType(.Item("DAIJIN_KARI_HJO"), String)
            PO_Struct.JUR_HISSU_FL = CType(.Item("JUR_HISSU_FL"), FKDef.genmJurHissuFl)
            PO_Struct.ZAIKO_YOUHI = CType(.Item("ZAIKO_YOUHI"), FKDef.genmZaikoYouhi)
            PO_Struct.KAKERITU_YOUHI = CType(.Item("KAKERITU_YOUHI"), FKDef.genmKakerituYouhi)
            PO_Struct.HIN_SYU_CD_HTU = CType(.Item("HIN_SYU_CD_HTU"), String)
            PO_Struct.HIN_SYU_RM_HTU = CType(.Item("HIN_SYU_RM_HTU"), String)
            PO_Struct.HIN_SYU_CD_SIR = CType(.Item("HIN_SYU_CD_SIR"), String)
            PO_Struct.HIN_SYU_RM_SIR = CType(.Item("HIN_SYU_RM_SIR"), String)
            PO_Struct.HIN_SYU_CD_JYU = CType(.Item("HIN_SYU_CD_JYU"), String)
            PO_Struct.HIN_SYU_RM_JYU = CType(.Item("HIN_SYU_RM_JYU"), String)
            PO_Struct.HIN_SYU_CD_URI = CType(.Item("HIN_SYU_CD_URI"), String)
            PO_Struct.HIN_SYU_RM_URI = CType(.Item("HIN_SYU_RM_URI"), String)
            PO_Struct.HIN_SYU_CD_NSK = CType(.Item("HIN_SYU_CD_NSK"), String)
            PO_Struct.HIN_SYU_RM_NSK = CType(.Item("HIN_SYU_RM_NSK"), String)
            PO_Struct.HIN_SYU_CD_PRD = CType(.Item("HIN_SYU_CD_PRD"), String)
            PO_Struct.HIN_SYU_RM_PRD = CType(.Item("HIN_SYU_RM_PRD"), String)
            PO_Struct.KOUSEI_FL = CType(.Item("KOUSEI_FL"), FKDef.genmKouseiFl)
            PO_Struct.HIN_KBN1 = CType(.Item("HIN_KBN1"), String)
            PO_Struct.HIN_KBN2 = CType(.Item("HIN_KBN2"), String)
            PO_Struct.HIN_KBN3 = CType(.Item("HIN_KBN3"), String)
            PO_Struct.HIN_KBN4 = CType(.Item("HIN_KBN4"), String)
            PO_Struct.HIN_KBN5 = CType(.Item("HIN_KBN5"), String)
            PO_Struct.KAZEI_URICD = CType(.Item("KAZEI_URICD"), String)
            PO_Struct.KAZEI_URIRM = CType(.Item("KAZEI_URIRM"), String)
            PO_Struct.KAZEI_SIRCD = CType(.Item("KAZEI_SIRCD"), String)
            PO_Struct.KAZEI_SIRRM = CType(.Item("KAZEI_SIRRM"), String)
            PO_Struct.TANA_HOU = CType(.Item("TANA_HOU"), FKDef.genmTanaHou)
            PO_Struct.GENKA_HOU = CType(.Item("GENKA_HOU"), FKDef.genmGenkaHou)
            PO_Struct.YOTEI_SUR_YOUHI = CType(.Item("YOTEI_SUR_YOUHI"), FKDef.genmYoteiSurYouhi)
            PO_Struct.YOTEI_SUR = CType(.Item("YOTEI_SUR"), Decimal)
            PO_Struct.HGEN_TNK_NUKI = CType(.Item("HGEN_TNK_NUKI"), Decimal)
            PO_Struct.HGEN_TNK_KOMI = CType(.Item("HGEN_TNK_KOMI"), Decimal)
            PO_Struct.HGEN_CASE_TNK_NUKI = CType(.Item("HGEN_CASE_TNK_NUKI"), Decimal)
            PO_Struct.HGEN_CASE_TNK_KOMI = CType(.Item("HGEN_CASE_TNK_KOMI"), Decimal)
            PO_Struct.HGEN_JUR_TNK_NUKI = CType(.Item("HGEN_JUR_TNK_NUKI"), Decimal)
            PO_Struct.HGEN_JUR_TNK_KOMI = CType(.Item("HGEN_JUR_TNK_KOMI"), Decimal)
            PO_Struct.HSIR_TNK_NUKI = CType(.Item("HSIR_TNK_NUKI"), Decimal)
            PO_Struct.HSIR_TNK_KOMI = CType(.Item("HSIR_TNK_KOMI"), Decimal)
            PO_Struct.ZAIKO_TNK_NUKI = CType(.Item("ZAIKO_TNK_NUKI"), Decimal)
            PO_Struct.ZAIKO_TNK_KOMI = CType(.Item("ZAIKO_TNK_KOMI"), Decimal)
            PO_Struct.HURI_TNK_NUKI = CType(.Item("HURI_TNK_NUKI"), Decimal)
            PO_Struct.HURI_TNK_KOMI = CType(.Item("HURI_TNK_KOMI"), Decimal)
            PO_Struct.HURI_CASE_TNK_NUKI = CType(.Item("HURI_CASE_TNK_NUKI"), Decimal)
            PO_Struct.HURI_CASE_TNK_KOMI = CType(.Item("HURI_CASE_TNK_KOMI"), Decimal)
            PO_Struct.HURI_JUR_TNK_NUKI = CType(.Item("HURI_JUR_TNK_NUKI"), Decimal)
            PO_Struct.HURI_JUR_TNK_KOMI = CType(.Item("HURI_JUR_TNK_KOMI"), Decimal)
            PO_Struct.URI_TNK1_NUKI = CType(.Item("URI_TNK1_NUKI"), Decimal)
            PO_Struct.URI_TNK1_KOMI = CType(.Item("URI_TNK1_KOMI"), Decimal)
            PO_Struct.URI_TNK2_NUKI = CType(.Item("URI_TNK2_NUKI"), Decimal)
            PO_Struct.URI_TNK2_KOMI = CType(.Item("URI_TNK2_KOMI"), Decimal)
            PO_Struct.URI_TNK3_NUKI = CType(.Item("URI_TNK3_NUKI"), Decimal)
            PO_Struct.URI_TNK3_KOMI = CType(.Item("URI_TNK3_KOMI"), Decimal)
            PO_Struct.URI_TNK4_NUKI = CType(.Item("URI_TNK4_NUKI"), Decimal)
            PO_Struct.URI_TNK4_KOMI = CType(.Item("URI_TNK4_KOMI"), Decimal)
            PO_Struct.URI_JUR_TNK1_NUKI = CType(.Item("URI_JUR_TNK1_NUKI"), Decimal)
            PO_Struct.URI_JUR_TNK1_KOMI = CType(.Item("URI_JUR_TNK1_KOMI"), Decimal)
            PO_Struct.URI_JUR_TNK2_NUKI = CType(.Item("URI_JUR_TNK2_NUKI"), Decimal)
            PO_Struct.URI_JUR_TNK2_KOMI = CType(.Item("URI_JUR_TNK2_KOMI"), Decimal)
            PO_Struct.URI_JUR_TNK3_NUKI = CType(.Item("URI_JUR_TNK3_NUKI"), Decimal)
            PO_Struct.URI_JUR_TNK3_KOMI = CType(.Item("URI_JUR_TNK3_KOMI"), Decimal)
            PO_Struct.URI_JUR_TNK4_NUKI = CType(.Item("URI_JUR_TNK4_NUKI"), Decimal)
            PO_Struct.URI_JUR_TNK4_KOMI = CType(.Item("URI_JUR_TNK4_KOMI"), Decimal)
            PO_Struct.TANI_NM = CType(.Item("TANI_NM"), String)
            PO_Struct.TOKSK_CD = CType(.Item("TOKSK_CD"), String)
            PO_Struct.TOKSK_RM = CType(.Item("TOKSK_RM"), String)
            PO_Struct.SIRSK_CD = CType(.Item("SIRSK_CD"), String)
            PO_Struct.SIRSK_RM = CType(.Item("SIRSK_RM"), String)
            PO_Struct.HATU_LOTTO = CType(.Item("HATU_LOTTO"), Decimal)
            PO_Struct.LEAD_TIME = CType(.Item("LEAD_TIME"), Integer)
            PO_Struct.TANKA_FL = CType(.Item("TANKA_FL"), FKDef.genmTankaFl)
            PO_Struct.HIRI_SUR = CType(.Item("HIRI_SUR"), Decimal)
            PO_Struct.TANI_JUR = CType(.Item("TANI_JUR"), Decimal)
            PO_Struct.JUR_TANI_NM = CType(.Item("JUR_TANI_NM"), String)
            PO_Struct.CASE_TANI_NM = CType(.Item("CASE_TANI_NM"), String)
            PO_Struct.KNG_HSU_FL = CType(.Item("KNG_HSU_FL"), FKDef.genmKngHsuFl)
            PO_Struct.BIKOU = CType(.Item("BIKOU"), String)
            PO_Struct.BIKOU2 = CType(.Item("BIKOU2"), String)
            PO_Struct.BIKOU3 = CType(.Item("BIKOU3"), String)
            PO_Struct.SIYO_KBN = CType(.Item("SIYO_KBN"), FKDef.genmSiyoKbn)
            PO_Struct.HINDO = CType(.Item("HINDO"), String)
            ' Dates are turned into fixed "yyyy/MM/dd HH:mm:ss" text with the invariant format
            ' info, so the separators do not depend on the thread culture. FncInsert and FncUpdate
            ' write this text back as given whenever these fields are not empty.
            PO_Struct.TRK_YMD = CType(.Item("TRK_YMD"), Date).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            PO_Struct.MNT_YMD = CType(.Item("MNT_YMD"), Date).ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            PO_Struct.INPMAN = CType(.Item("INPMAN"), String)
            PO_Struct.INPMAN_RM = CType(.Item("INPMAN_RM"), String)
            PO_Struct.CNTER = CType(.Item("CNTER"), Integer)
            ' DenCount is the computed usage total built in FncMakeSqlRead, not a column of
            ' M52_HIN.
            PO_Struct.denCount = CType(.Item("DenCount"), Integer)
        End With
    End Sub

    ''' <summary>
    ''' Runs the same search as the list overload, but fills the caller's DataSet under table name
    ''' PI_TableNm instead of building structs. The DataSet belongs to the caller, so it is neither
    ''' created nor disposed here, and its rows keep the raw SQL column names and types.
    ''' </summary>
    Public Function GetHin(ByRef PO_Ds As DataSet,
                                   ByRef PI_TableNm As String,
                                   ByRef PO_ErrMsg As String) As Integer
        Dim CLASS_NAME As String = "GetHin"
        Dim strSQL As String
        Dim result As Com01Def.Com01Err
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""

            If PO_Ds Is Nothing Then
                PO_ErrMsg = "商品データを設定するDataSetがNothingです"
                Exit Try
            End If

            strSQL = ""
            strSQL = FncMakeSqlRead(False)

            ' ExecuteAdapter loads the result straight into the caller's DataSet, so rows already
            ' stored under that table name are handled by the gateway's own rules, not by this
            ' method.
            result = m_Com01.ExecuteAdapter(strSQL, PO_Ds, PI_TableNm)
            If result < 0 Then
                PO_ErrMsg = "商品マスタの読み込みに失敗しました。"
                Exit Try
            End If

            ' An empty result still returns FNC_INV. Whatever the DataSet held before is left as
            ' the gateway left it.
            If result = Com01Def.Com01Err.Inv Then
                FncVal = Com01Def.FNC_INV
                Exit Try
            End If
            FncVal = Com01Def.FNC_OK
        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' Returns one complete SELECT statement: product columns, display names from eleven lookup
    ''' joins, a usage count from five detail tables, and optionally the per-warehouse columns. It
    ''' then adds a WHERE built from m_Joken and an ORDER BY on the product code. PI_NeedSouko
    ''' switches the warehouse columns, the warehouse join and the TrkSouko condition on or off
    ''' together.
    ''' </summary>
    Private Function FncMakeSqlRead(Optional PI_NeedSouko As Boolean = False) As String
        ' 戻り値 ： 検索SQL

        Dim strWhere As New StringBuilder
        Dim strOdr As New StringBuilder

        strWhere.Length = 0
        strWhere.AppendLine("SELECT ")
        ' HN.* supplies every raw product column that SetToStruct reads. The aliases below must
        ' match the names SetToStruct uses, such as HIN_BNR_NM1 and KAZEI_URIRM.
        strWhere.AppendLine(" HN.* , ")
        ' IsNull turns a missing lookup row into '', so SetToStruct's string conversions never see
        ' DBNull for these names.
        strWhere.AppendLine(" IsNull(JG.JIGYOU_RM, '') AS JIGYOU_RM, ")
        strWhere.AppendLine(" IsNull(SO.SOUKO_RM, '') AS SOUKO_RM, ")
        strWhere.AppendLine(" IsNull(HNB1.HIN_BNR_NM, '') AS HIN_BNR_NM1, ")
        strWhere.AppendLine(" IsNull(HNB2.HIN_BNR_NM, '') AS HIN_BNR_NM2, ")
        strWhere.AppendLine(" IsNull(HNB3.HIN_BNR_NM, '') AS HIN_BNR_NM3, ")
        strWhere.AppendLine(" IsNull(HNB4.HIN_BNR_NM, '') AS HIN_BNR_NM4, ")
        strWhere.AppendLine(" IsNull(HNB5.HIN_BNR_NM, '') AS HIN_BNR_NM5, ")
        strWhere.AppendLine(" IsNull(HNB6.HIN_BNR_NM, '') AS HIN_BNR_NM6, ")
        strWhere.AppendLine(" IsNull(HNS_HTU.HIN_SYU_RM, '') AS HIN_SYU_RM_HTU, ")
        strWhere.AppendLine(" IsNull(HNS_SIR.HIN_SYU_RM, '') AS HIN_SYU_RM_SIR, ")
        strWhere.AppendLine(" IsNull(HNS_JYU.HIN_SYU_RM, '') AS HIN_SYU_RM_JYU, ")
        strWhere.AppendLine(" IsNull(HNS_URI.HIN_SYU_RM, '') AS HIN_SYU_RM_URI, ")
        strWhere.AppendLine(" IsNull(HNS_NSK.HIN_SYU_RM, '') AS HIN_SYU_RM_NSK, ")
        strWhere.AppendLine(" IsNull(HNS_PRD.HIN_SYU_RM, '') AS HIN_SYU_RM_PRD, ")
        strWhere.AppendLine(" IsNull(KZ_URI.KAZEI_RM, '') AS KAZEI_URIRM, ")
        strWhere.AppendLine(" IsNull(KZ_SIR.KAZEI_RM, '') AS KAZEI_SIRRM, ")
        ' The warehouse columns carry a SOHN_ prefix because HN.* already provides SOUKO_CD,
        ' TRK_YMD, MNT_YMD, INPMAN and CNTER. Without the prefix, the row would hold two columns
        ' with the same name.
        If PI_NeedSouko Then
            strWhere.AppendLine(" IsNull(SOHN.SOUKO_CD, '') AS SOHN_SOUKO_CD, ")
            strWhere.AppendLine(" IsNull(SO2.SOUKO_RM, '') AS SOHN_SOUKO_RM, ")
            strWhere.AppendLine(" IsNull(SOHN.SAITEI_ZAI, 0) AS SAITEI_ZAI, ")
            strWhere.AppendLine(" IsNull(SOHN.TEKISEI_ZAI, 0) AS TEKISEI_ZAI, ")
            strWhere.AppendLine(" IsNull(SOHN.SAIDAI_ZAI, 0) AS SAIDAI_ZAI, ")
            strWhere.AppendLine(" IsNull(SOHN.ST_KAZN_YMD, '') AS ST_KAZN_YMD, ")
            strWhere.AppendLine(" IsNull(SOHN.ST_KAZN_SUR, 0) AS ST_KAZN_SUR, ")
            strWhere.AppendLine(" IsNull(SOHN.ST_KAZN_JUR, 0) AS ST_KAZN_JUR, ")
            strWhere.AppendLine(" IsNull(SOHN.ST_KAZN_KIN_NUKI, 0) AS ST_KAZN_KIN_NUKI, ")
            strWhere.AppendLine(" IsNull(SOHN.TRK_YMD, '') AS SOHN_TRK_YMD, ")
            strWhere.AppendLine(" IsNull(SOHN.MNT_YMD, '') AS SOHN_MNT_YMD, ")
            strWhere.AppendLine(" IsNull(SOHN.INPMAN, '') AS SOHN_INPMAN, ")
            strWhere.AppendLine(" IsNull(SOHN.CNTER, 0) AS SOHN_CNTER, ")
        End If
        ' Adds the number of detail rows that reference the product in five transaction tables,
        ' each defaulting to 0. For example, 3 sales lines, 2 order lines and nothing else give
        ' DenCount = 5. Each line ends in a comma so the optional warehouse block above can sit
        ' between the other columns.
        strWhere.AppendLine(" ISNULL(D12.UB_CNT,0) + ISNULL(D32.SB_CNT,0) + ISNULL(D42.NB_CNT,0) + ISNULL(D07.JB_CNT,0) + ISNULL(D22.HB_CNT,0) AS DenCount, ")
        strWhere.AppendLine(" IsNull(TK.TOKSK_RM, '') AS TOKSK_RM, ")
        strWhere.AppendLine(" IsNull(SK.SIRSK_RM, '') AS SIRSK_RM, ")
        ' Last item of the select list, so it carries no trailing comma. Any column added after it
        ' needs a comma moved onto this line.
        strWhere.AppendLine(" IsNull(TN.TAN_RM, '') AS INPMAN_RM ")
        strWhere.AppendLine("FROM ")
        ' Each lookup join also matches KAISYA_CD, so a code defined under another company never
        ' supplies a name here.
        strWhere.AppendLine(" M52_HIN AS HN ")
        strWhere.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS JG ON ")
        strWhere.AppendLine("  JG.JIGYOU_CD = HN.JIGYOU_CD AND ")
        strWhere.AppendLine("  JG.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M50_SOUKO AS SO ON ")
        strWhere.AppendLine("  SO.SOUKO_CD = HN.SOUKO_CD AND ")
        strWhere.AppendLine("  SO.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M29_TANTO AS TN ON ")
        strWhere.AppendLine("  TN.TAN_CD = HN.INPMAN AND ")
        strWhere.AppendLine("  TN.KAISYA_CD = HN.KAISYA_CD ")
        ' M51_HIN_BNR is joined six times, each copy pinned to one HIN_BNR_KBN value from '1' to
        ' '6'. The same code used at two classification levels therefore resolves to the name
        ' defined for each level.
        strWhere.AppendLine(" LEFT JOIN M51_HIN_BNR AS HNB1 ON ")
        strWhere.AppendLine("  HNB1.HIN_BNR_KBN = '1' AND HNB1.HIN_BNR_CD = HN.HIN_BNR_CD1 AND ")
        strWhere.AppendLine("  HNB1.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M51_HIN_BNR AS HNB2 ON ")
        strWhere.AppendLine("  HNB2.HIN_BNR_KBN = '2' AND HNB2.HIN_BNR_CD = HN.HIN_BNR_CD2 AND ")
        strWhere.AppendLine("  HNB2.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M51_HIN_BNR AS HNB3 ON ")
        strWhere.AppendLine("  HNB3.HIN_BNR_KBN = '3' AND HNB3.HIN_BNR_CD = HN.HIN_BNR_CD3 AND ")
        strWhere.AppendLine("  HNB3.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M51_HIN_BNR AS HNB4 ON ")
        strWhere.AppendLine("  HNB4.HIN_BNR_KBN = '4' AND HNB4.HIN_BNR_CD = HN.HIN_BNR_CD4 AND ")
        strWhere.AppendLine("  HNB4.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M51_HIN_BNR AS HNB5 ON ")
        strWhere.AppendLine("  HNB5.HIN_BNR_KBN = '5' AND HNB5.HIN_BNR_CD = HN.HIN_BNR_CD5 AND ")
        strWhere.AppendLine("  HNB5.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M51_HIN_BNR AS HNB6 ON ")
        strWhere.AppendLine("  HNB6.HIN_BNR_KBN = '6' AND HNB6.HIN_BNR_CD = HN.HIN_BNR_CD6 AND ")
        strWhere.AppendLine("  HNB6.KAISYA_CD = HN.KAISYA_CD ")
        ' M62_HIN_SYU is joined once for each of the six HIN_SYU_CD_* columns, so each role code
        ' gets its own name column.
        strWhere.AppendLine(" LEFT JOIN M62_HIN_SYU AS HNS_HTU ON ")
        strWhere.AppendLine("  HNS_HTU.HIN_SYU_CD = HN.HIN_SYU_CD_HTU AND ")
        strWhere.AppendLine("  HNS_HTU.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M62_HIN_SYU AS HNS_SIR ON ")
        strWhere.AppendLine("  HNS_SIR.HIN_SYU_CD = HN.HIN_SYU_CD_SIR AND ")
        strWhere.AppendLine("  HNS_SIR.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M62_HIN_SYU AS HNS_JYU ON ")
        strWhere.AppendLine("  HNS_JYU.HIN_SYU_CD = HN.HIN_SYU_CD_JYU AND ")
        strWhere.AppendLine("  HNS_JYU.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M62_HIN_SYU AS HNS_URI ON ")
        strWhere.AppendLine("  HNS_URI.HIN_SYU_CD = HN.HIN_SYU_CD_URI AND ")
        strWhere.AppendLine("  HNS_URI.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M62_HIN_SYU AS HNS_NSK ON ")
        strWhere.AppendLine("  HNS_NSK.HIN_SYU_CD = HN.HIN_SYU_CD_NSK AND ")
        strWhere.AppendLine("  HNS_NSK.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M62_HIN_SYU AS HNS_PRD ON ")
        strWhere.AppendLine("  HNS_PRD.HIN_SYU_CD = HN.HIN_SYU_CD_PRD AND ")
        strWhere.AppendLine("  HNS_PRD.KAISYA_CD = HN.KAISYA_CD ")
        ' Both tax joins match on the tax code alone, without the KAISYA_CD condition used by the
        ' other lookups.
        strWhere.AppendLine(" LEFT JOIN M01_KAZEI_HD AS KZ_URI ON ")
        strWhere.AppendLine("  KZ_URI.KAZEI = HN.KAZEI_URICD ")
        strWhere.AppendLine(" LEFT JOIN M01_KAZEI_HD AS KZ_SIR ON ")
        strWhere.AppendLine("  KZ_SIR.KAZEI = HN.KAZEI_SIRCD ")
        strWhere.AppendLine(" LEFT JOIN M32_TOKSK AS TK ON ")
        strWhere.AppendLine("  TK.TOKSK_CD = HN.TOKSK_CD AND ")
        strWhere.AppendLine("  TK.KAISYA_CD = HN.KAISYA_CD ")
        strWhere.AppendLine(" LEFT JOIN M42_SIRSK AS SK ON ")
        strWhere.AppendLine("  SK.SIRSK_CD = HN.SIRSK_CD AND ")
        strWhere.AppendLine("  SK.KAISYA_CD = HN.KAISYA_CD ")
        ' The M53_SOUKO_HIN join matches every warehouse row of the product. A product stocked in
        ' three warehouses therefore yields three result rows, which GetHinWithSouko folds back
        ' into one entry.
        If PI_NeedSouko Then
            strWhere.AppendLine(" LEFT JOIN M53_SOUKO_HIN AS SOHN ON ")
            strWhere.AppendLine("  SOHN.HIN_CD = HN.HIN_CD AND ")
            strWhere.AppendLine("  SOHN.KAISYA_CD = HN.KAISYA_CD ")
            ' This INNER JOIN compares against SOHN columns, which are NULL for a product with no
            ' M53_SOUKO_HIN row. Such products drop out of the warehouse search, and so do rows
            ' whose warehouse code has no M50_SOUKO entry.
            strWhere.AppendLine(" INNER JOIN M50_SOUKO AS SO2 ON ")
            strWhere.AppendLine("  SO2.SOUKO_CD = SOHN.SOUKO_CD AND ")
            strWhere.AppendLine("  SO2.KAISYA_CD = SOHN.KAISYA_CD ")
        End If
        ' Each derived table counts detail rows per HIN_CD inside the current company. The outer
        ' join then only needs HIN_CD, and a product with no details gets NULL, which the ISNULL
        ' above turns into 0.
        strWhere.AppendLine(" LEFT JOIN ")
        strWhere.AppendLine("  (SELECT HIN_CD ,COUNT(HIN_CD) AS UB_CNT FROM D12_URI_BD WHERE KAISYA_CD='" & FK01.gstrKaiCd & "' GROUP BY HIN_CD) AS D12 ON ")
        strWhere.AppendLine("  D12.HIN_CD = HN.HIN_CD ")
        strWhere.AppendLine(" LEFT JOIN ")
        strWhere.AppendLine("  (SELECT HIN_CD ,COUNT(HIN_CD) AS SB_CNT FROM D32_SIR_BD WHERE KAISYA_CD='" & FK01.gstrKaiCd & "' GROUP BY HIN_CD) AS D32 ON ")
        strWhere.AppendLine("  D32.HIN_CD = HN.HIN_CD ")
        strWhere.AppendLine(" LEFT JOIN ")
        strWhere.AppendLine("  (SELECT HIN_CD ,COUNT(HIN_CD) AS NB_CNT FROM D42_NYUSYU_BD WHERE KAISYA_CD='" & FK01.gstrKaiCd & "' GROUP BY HIN_CD) AS D42 ON ")
        strWhere.AppendLine("  D42.HIN_CD = HN.HIN_CD ")
        strWhere.AppendLine(" LEFT JOIN ")
        strWhere.AppendLine("  (SELECT HIN_CD ,COUNT(HIN_CD) AS JB_CNT FROM D07_JYU_BD WHERE KAISYA_CD='" & FK01.gstrKaiCd & "' GROUP BY HIN_CD) AS D07 ON ")
        strWhere.AppendLine("  D07.HIN_CD = HN.HIN_CD ")
        strWhere.AppendLine(" LEFT JOIN ")
        strWhere.AppendLine("  (SELECT HIN_CD ,COUNT(HIN_CD) AS HB_CNT FROM D22_HTU_BD WHERE KAISYA_CD='" & FK01.gstrKaiCd & "' GROUP BY HIN_CD) AS D22 ON ")
        strWhere.AppendLine("  D22.HIN_CD = HN.HIN_CD ")

        With m_Joken
            ' Every optional condition ends in "AND", and the company condition always closes the
            ' chain. The WHERE clause is therefore valid with any mix of conditions set, including
            ' none.
            strWhere.AppendLine("WHERE ")
            ' Cd1 and Cd2 form an inclusive range compared as strings. GetOneHin sets both to the
            ' same code to pick out exactly that code.
            If .Cd1 <> "" Then
                strWhere.AppendLine(" HN.HIN_CD >= '" & Com06.Com06_ForSql(.Cd1, False) & "' AND ")
            End If
            If .Cd2 <> "" Then
                strWhere.AppendLine(" HN.HIN_CD <= '" & Com06.Com06_ForSql(.Cd2, False) & "' AND ")
            End If
            If .Cd_Not <> "" Then
                strWhere.AppendLine(" HN.HIN_CD <> '" & Com06.Com06_ForSql(.Cd_Not, False) & "' AND ")
            End If
            If .Cd_Like <> "" Then
                ' Each "like" condition is wrapped in % on both sides, so it matches anywhere in
                ' the value. The name and short-name conditions apply LOWER to both sides and
                ' ignore case; the code condition does not.
                strWhere.AppendLine(" HN.HIN_CD LIKE '%" & Com06.Com06_ForSql(.Cd_Like, False) & "%' AND ")
            End If
            If .Km_Like <> "" Then
                strWhere.AppendLine(" LOWER(HN.HIN_KM) LIKE LOWER('%" & Com06.Com06_ForSql(.Km_Like, False) & "%') AND ")
            End If
            If .Nm_Like <> "" Then
                ' One search text matches either product name, so "abc" finds rows where HIN_NM or
                ' HIN_NM2 contains it.
                strWhere.AppendLine(" (LOWER(HN.HIN_NM) LIKE LOWER('%" & Com06.Com06_ForSql(.Nm_Like, False) & "%') OR LOWER(HN.HIN_NM2) LIKE LOWER('%" & Com06.Com06_ForSql(.Nm_Like, False) & "%')) AND ")
            End If
            If .Rm_Like <> "" Then
                strWhere.AppendLine(" LOWER(HN.HIN_RM) LIKE LOWER('%" & Com06.Com06_ForSql(.Rm_Like, False) & "%') AND ")
            End If
            If .JigyouCd <> "" Then
                ' Products with an empty JIGYOU_CD also pass this filter, so they show up under
                ' every business-office search.
                strWhere.AppendLine(" (HN.JIGYOU_CD = '" & Com06.Com06_ForSql(.JigyouCd, False) & "' OR HN.JIGYOU_CD = '') AND ")
            End If
            If .SoukoCd <> "" Then
                strWhere.AppendLine(" HN.SOUKO_CD = '" & Com06.Com06_ForSql(.SoukoCd, False) & "' AND ")
            End If
            ' Each enum filter uses All = -1 to mean "no condition". Any other value is put into
            ' the SQL as its integer.
            If .LotFl <> enmFindLotFl.All Then
                strWhere.AppendLine(" HN.LOT_FL = " & CInt(.LotFl) & " AND ")
            End If
            If .HinBnrCd1 <> "" Then
                strWhere.AppendLine(" HN.HIN_BNR_CD1 = '" & Com06.Com06_ForSql(.HinBnrCd1, False) & "' AND ")
            End If
            If .HinBnrCd2 <> "" Then
                strWhere.AppendLine(" HN.HIN_BNR_CD2 = '" & Com06.Com06_ForSql(.HinBnrCd2, False) & "' AND ")
            End If
            If .HinBnrCd3 <> "" Then
                strWhere.AppendLine(" HN.HIN_BNR_CD3 = '" & Com06.Com06_ForSql(.HinBnrCd3, False) & "' AND ")
            End If
            If .HinBnrCd4 <> "" Then
                strWhere.AppendLine(" HN.HIN_BNR_CD4 = '" & Com06.Com06_ForSql(.HinBnrCd4, False) & "' AND ")
            End If
            If .HinBnrCd5 <> "" Then
                strWhere.AppendLine(" HN.HIN_BNR_CD5 = '" & Com06.Com06_ForSql(.HinBnrCd5, False) & "' AND ")
            End If
            If .HinBnrCd6 <> "" Then
                strWhere.AppendLine(" HN.HIN_BNR_CD6 = '" & Com06.Com06_ForSql(.HinBnrCd6, False) & "' AND ")
            End If
            If .TukaCd <> "" Then
                strWhere.AppendLine(" HN.TUKA_CD = '" & Com06.Com06_ForSql(.TukaCd, False) & "' AND ")
            End If
            If .SyokeihiFl <> enmFindSyokeihiKbn.All Then
                strWhere.AppendLine(" HN.SYOKEIHI_FL = " & CInt(.SyokeihiFl) & " AND ")
            End If
            If .BugyoKariKmk <> "" Then
                strWhere.AppendLine(" HN.BUGYO_KARI_KMK = '" & Com06.Com06_ForSql(.BugyoKariKmk, False) & "' AND ")
            End If
            If .BugyoKariHjo <> "" Then
                strWhere.AppendLine(" HN.BUGYO_KARI_HJO = '" & Com06.Com06_ForSql(.BugyoKariHjo, False) & "' AND ")
            End If
            If .YayoiKariKmk <> "" Then
                strWhere.AppendLine(" HN.YAYOI_KARI_KMK = '" & Com06.Com06_ForSql(.YayoiKariKmk, False) & "' AND ")
            End If
            If .YayoiKariHjo <> "" Then
                strWhere.AppendLine(" HN.YAYOI_KARI_HJO = '" & Com06.Com06_ForSql(.YayoiKariHjo, False) & "' AND ")
            End If
            If .DaijinKariKmk <> "" Then
                strWhere.AppendLine(" HN.DAIJIN_KARI_KMK = '" & Com06.Com06_ForSql(.DaijinKariKmk, False) & "' AND ")
            End If
            If .DaijinKariHjo <> "" Then
                strWhere.AppendLine(" HN.DAIJIN_KARI_HJO = '" & Com06.Com06_ForSql(.DaijinKariHjo, False) & "' AND ")
            End If
            If .JurHissuFl <> enmFindJurHissuFl.All Then
                strWhere.AppendLine(" HN.JUR_HISSU_FL = " & CInt(.JurHissuFl) & " AND ")
            End If
            If .ZaikoYouhi <> enmFindZaikoYouhi.All Then
                strWhere.AppendLine(" HN.ZAIKO_YOUHI = " & CInt(.ZaikoYouhi) & " AND ")
            End If
            If .KakerituYouhi <> enmFindKakerituYouhi.All Then
                strWhere.AppendLine(" HN.KAKERITU_YOUHI = " & CInt(.KakerituYouhi) & " AND ")
            End If
            If .HinSyuCdHtu <> "" Then
                strWhere.AppendLine(" HN.HIN_SYU_CD_HTU = '" & Com06.Com06_ForSql(.HinSyuCdHtu, False) & "' AND ")
            End If
            If .HinSyuCdSir <> "" Then
                strWhere.AppendLine(" HN.HIN_SYU_CD_SIR = '" & Com06.Com06_ForSql(.HinSyuCdSir, False) & "' AND ")
            End If
            If .HinSyuCdJyu <> "" Then
                strWhere.AppendLine(" HN.HIN_SYU_CD_JYU = '" & Com06.Com06_ForSql(.HinSyuCdJyu, False) & "' AND ")
            End If
            If .HinSyuCdUri <> "" Then
                strWhere.AppendLine(" HN.HIN_SYU_CD_URI = '" & Com06.Com06_ForSql(.HinSyuCdUri, False) & "' AND ")
            End If
            If .HinSyuCdNsk <> "" Then
                strWhere.AppendLine(" HN.HIN_SYU_CD_NSK = '" & Com06.Com06_ForSql(.HinSyuCdNsk, False) & "' AND ")
            End If
            If .HinSyuCdPrd <> "" Then
                strWhere.AppendLine(" HN.HIN_SYU_CD_PRD = '" & Com06.Com06_ForSql(.HinSyuCdPrd, False) & "' AND ")
            End If
            If .HinKbn1 <> "" Then
                strWhere.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(.HinKbn1, False) & "' AND ")
            End If
            If .HinKbn2 <> "" Then
                strWhere.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(.HinKbn2, False) & "' AND ")
            End If
            If .HinKbn3 <> "" Then
                strWhere.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(.HinKbn3, False) & "' AND ")
            End If
            If .HinKbn4 <> "" Then
                strWhere.AppendLine(" HN.HIN_KBN4 = '" & Com06.Com06_ForSql(.HinKbn4, False) & "' AND ")
            End If
            If .HinKbn5 <> "" Then
                strWhere.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(.HinKbn5, False) & "' AND ")
            End If
            ' KouseiFl is a bit set of enmFindKouseiFl values, combined with OR. For example, 3
            ' (Nasi + KanseiHin) produces "( HN.KOUSEI_FL = 0 OR HN.KOUSEI_FL = 1 ) AND", and 0
            ' adds no condition.
            If .KouseiFl <> 0 Then
                Dim sch_fl As String = ""
                If (.KouseiFl And enmFindKouseiFl.Nasi) > 0 Then
                    sch_fl = " HN.KOUSEI_FL = 0 "
                End If
                If (.KouseiFl And enmFindKouseiFl.KanseiHin) > 0 Then
                    If sch_fl <> "" Then
                        sch_fl = sch_fl & " OR "
                    End If
                    sch_fl = sch_fl & " HN.KOUSEI_FL = 1 "
                End If
                If (.KouseiFl And enmFindKouseiFl.SetHin) > 0 Then
                    If sch_fl <> "" Then
                        sch_fl = sch_fl & " OR "
                    End If
                    sch_fl = sch_fl & " HN.KOUSEI_FL = 2 "
                End If
                strWhere.AppendLine(" (" & sch_fl & ") AND ")
            End If
            If .TanaHou <> enmFindTanaHou.All Then
                strWhere.AppendLine(" HN.TANA_HOU = " & CInt(.TanaHou) & " AND ")
            End If
            If .GenkaHou <> enmFindGenkaHou.All Then
                strWhere.AppendLine(" HN.GENKA_HOU = " & CInt(.GenkaHou) & " AND ")
            End If
            If .YoteiSurYouhi <> enmFindYoteiSurYouhi.All Then
                strWhere.AppendLine(" HN.YOTEI_SUR_YOUHI = " & CInt(.YoteiSurYouhi) & " AND ")
            End If
            If .TokskCd <> "" Then
                strWhere.AppendLine(" HN.TOKSK_CD = '" & Com06.Com06_ForSql(.TokskCd, False) & "' AND ")
            End If
            If .SirskCd <> "" Then
                strWhere.AppendLine(" HN.SIRSK_CD = '" & Com06.Com06_ForSql(.SirskCd, False) & "' AND ")
            End If
            If .TankaFl <> enmFindTankaFl.All Then
                strWhere.AppendLine(" HN.TANKA_FL = " & CInt(.TankaFl) & " AND ")
            End If
            If .SiyoKbn <> defFindSiyoKbn.All Then
                strWhere.AppendLine(" HN.SIYO_KBN = " & CInt(.SiyoKbn) & " AND ")
            End If
            If .Hindo <> "" Then
                strWhere.AppendLine(" HN.HINDO = '" & Com06.Com06_ForSql(.Hindo, False) & "' AND ")
            End If
            ' The TrkSouko condition refers to the SOHN alias. It is only added when the warehouse
            ' join is present; otherwise SOHN does not exist in FROM.
            If PI_NeedSouko Then
                If .TrkSouko <> "" Then
                    strWhere.AppendLine(" SOHN.SOUKO_CD = '" & Com06.Com06_ForSql(.TrkSouko, False) & "' AND ")
                End If
            End If
            ' Registration and update dates are compared as text against the stored column.
            ' Callers must pass a format that sorts the same way as the stored values.
            If .TrkDate1 <> "" Then
                strWhere.AppendLine(" HN.TRK_YMD >= '" & Com06.Com06_ForSql(.TrkDate1, False) & "' AND ")
            End If
            If .TrkDate2 <> "" Then
                strWhere.AppendLine(" HN.TRK_YMD <= '" & Com06.Com06_ForSql(.TrkDate2, False) & "' AND ")
            End If
            If .MntDate1 <> "" Then
                strWhere.AppendLine(" HN.MNT_YMD >= '" & Com06.Com06_ForSql(.MntDate1, False) & "' AND ")
            End If
            If .MntDate2 <> "" Then
                strWhere.AppendLine(" HN.MNT_YMD <= '" & Com06.Com06_ForSql(.MntDate2, False) & "' AND ")
            End If
            If .Inpman <> "" Then
                strWhere.AppendLine(" HN.INPMAN = '" & Com06.Com06_ForSql(.Inpman, False) & "' AND ")
            End If
            ' A Cnter of -1 means "any counter". Any other value keeps only rows whose CNTER
            ' equals it.
            If .Cnter <> -1 Then
                strWhere.AppendLine(" HN.CNTER = " & .Cnter & " AND ")
            End If
            ' The company condition is always added last, with no trailing AND, which closes the
            ' chain built above.
            strWhere.AppendLine(" HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            ' ソート順
            If .Junjo = 0 Then
                strWhere.AppendLine("ORDER BY HN.HIN_CD ASC ")
            Else
                strWhere.AppendLine("ORDER BY HN.HIN_CD DESC ")
            End If
            ' The second sort key lists each product's warehouse rows in warehouse-code order.
            If PI_NeedSouko Then
                strWhere.AppendLine(",SOHN.SOUKO_CD ASC ")
            End If

        End With

        Return strWhere.ToString
    End Function

    ''' <summary>
    ''' Reads one product by exact code into PO_Data. It does this by resetting the shared m_Joken
    ''' to Cd1 = Cd2 = PI_Cd plus the usage filter, so any search conditions set earlier are
    ''' replaced. It returns FNC_INV when no such product exists for the company, or when its
    ''' SIYO_KBN fails the filter.
    ''' </summary>
    Public Function GetOneHin(ByVal PI_Cd As String,
                              ByRef PO_Data As CLS_M52_Hin.gtypHin,
                              ByRef PO_ErrMsg As String,
                              Optional ByRef PI_SiyoKbn As defFindSiyoKbn = defFindSiyoKbn.All) As Integer
        Dim CLASS_NAME As String = "GetOneHin"
        Dim strSQL As String
        Dim result As Com01Def.Com01Err
        Dim ds As DataSet = Nothing
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""
            m_Joken.Initialize()
            m_Joken.Cd1 = PI_Cd
            m_Joken.Cd2 = PI_Cd
            ' The default All applies no usage filter. With a specific value, a product whose
            ' SIYO_KBN differs returns FNC_INV as if it were missing.
            m_Joken.SiyoKbn = PI_SiyoKbn
            ' PO_Data is reset before the query, so on FNC_INV or a failure the caller gets
            ' defaults, including CNTER -1, rather than stale data.
            PO_Data.Initialize()

            '一覧表示データを取得
            strSQL = ""
            strSQL = FncMakeSqlRead(False)

            ds = New DataSet
            result = m_Com01.ExecuteAdapter(strSQL, ds, "")
            If result < 0 Then
                PO_ErrMsg = "商品マスタの読み込みに失敗しました。"
                Exit Try
            End If

            If result = Com01Def.Com01Err.Inv Then
                FncVal = Com01Def.FNC_INV
                ds.Dispose()
                ds = Nothing
                Exit Try
            End If

            ' Only the first row is mapped; the exact-code range is expected to yield a single
            ' product.
            SetToStruct(ds.Tables(0).Rows(0), PO_Data)
            ds.Dispose()
            ds = Nothing

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch exp As Exception
            End Try
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' Same single-code lookup as GetOneHin, but it returns only the two names and the short name.
    ''' As in GetOneHin, m_Joken is overwritten with this lookup's filter.
    ''' </summary>
    Public Function GetOneHinNm(ByVal PI_Cd As String,
                                ByVal PI_SiyoKbn As defFindSiyoKbn,
                              ByRef PO_Nm1 As String,
                              ByRef PO_Nm2 As String,
                              ByRef PO_Rm As String,
                              ByRef PO_ErrMsg As String) As Integer
        Dim CLASS_NAME As String = "GetOneHinNm"
        Dim strSQL As String
        Dim result As Com01Def.Com01Err
        Dim ds As DataSet = Nothing
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""
            m_Joken.Initialize()
            m_Joken.Cd1 = PI_Cd
            m_Joken.Cd2 = PI_Cd
            m_Joken.SiyoKbn = PI_SiyoKbn
            ' An output argument passed as Nothing opts out. It stays Nothing and its column is
            ' never read, while any non-Nothing argument is cleared now and filled only on
            ' success.
            If PO_Nm1 IsNot Nothing Then
                PO_Nm1 = ""
            End If
            If PO_Nm2 IsNot Nothing Then
                PO_Nm2 = ""
            End If
            If PO_Rm IsNot Nothing Then
                PO_Rm = ""
            End If

            '一覧表示データを取得
            strSQL = ""
            strSQL = FncMakeSqlRead(False)

            ds = New DataSet
            result = m_Com01.ExecuteAdapter(strSQL, ds, "")
            If result < 0 Then
                PO_ErrMsg = "商品マスタの読み込みに失敗しました。"
                Exit Try
            End If

            If result = Com01Def.Com01Err.Inv Then
                FncVal = Com01Def.FNC_INV
                ds.Dispose()
                ds = Nothing
                Exit Try
            End If

            ' Only outputs the caller asked for are filled, all from the first result row.
            If PO_Nm1 IsNot Nothing Then
                PO_Nm1 = CType(ds.Tables(0).Rows(0).Item("HIN_NM"), String)
            End If
            If PO_Nm2 IsNot Nothing Then
                PO_Nm2 = CType(ds.Tables(0).Rows(0).Item("HIN_NM2"), String)
            End If
            If PO_Rm IsNot Nothing Then
                PO_Rm = CType(ds.Tables(0).Rows(0).Item("HIN_RM"), String)
            End If
            ds.Dispose()
            ds = Nothing

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch exp As Exception
            End Try
        End Try
        Return FncVal
    End Function

#End Region

#Region "データセット追加系処理"
    ''' <summary>
    ''' 追加処理
    ''' </summary>
    ''' <param name="PI_Struct">追加データ</param>
    ''' <param name="PI_CanCommit">True ： 関数内でトランザクション開始、コミットを行う</param>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Public Function FncInsert(ByRef PI_Struct As gtypHin, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' Adds one product. Steps in order: StructCheck normalizes the input, an optional
        ' transaction opens, the INSERT runs, a warehouse row is added when needed, an Add history
        ' row is written, and the transaction commits. A failure after BeginTrans is rolled back
        ' in Finally, but only when this method opened the transaction.
        Dim CLASS_NAME As String = "FncInsert"
        Dim result As Com01Def.Com01Err
        Dim InTrans As Boolean = False
        Dim strSQL As New StringBuilder
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""
            ' StructCheck takes the struct ByRef, and PI_Struct is itself ByRef. Its changes, such
            ' as the default currency or cleared warehouse, reach both the INSERT and the caller's
            ' variable.
            If StructCheck(PI_Struct,
                           PO_ErrMsg) < 0 Then
                Exit Try
            End If

            ' With PI_CanCommit True, the method owns the transaction. With False, the caller's
            ' open transaction (if any) is used, and on failure nothing is rolled back here.
            If PI_CanCommit Then
                '処理開始
                result = m_Com01.BeginTrans()
                If result <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                InTrans = True
            End If

            strSQL.Length = 0
            ' The column list and the VALUES list are matched by position. Adding or removing a
            ' column means editing both in the same place.
            strSQL.AppendLine("INSERT INTO M52_HIN (")
            strSQL.AppendLine(" KAISYA_CD, ")
            strSQL.AppendLine(" HIN_CD, ")
            strSQL.AppendLine(" HIN_KM, ")
            strSQL.AppendLine(" HIN_NM, ")
            strSQL.AppendLine(" HIN_NM2, ")
            strSQL.AppendLine(" HIN_RM, ")
            strSQL.AppendLine(" JIGYOU_CD, ")
            strSQL.AppendLine(" SOUKO_CD, ")
            strSQL.AppendLine(" LOT_FL, ")
            strSQL.AppendLine(" HIN_BNR_CD1, ")
            strSQL.AppendLine(" HIN_BNR_CD2, ")
            strSQL.AppendLine(" HIN_BNR_CD3, ")
            strSQL.AppendLine(" HIN_BNR_CD4, ")
            strSQL.AppendLine(" HIN_BNR_CD5, ")
            strSQL.AppendLine(" HIN_BNR_CD6, ")
            strSQL.AppendLine(" TUKA_CD, ")
            strSQL.AppendLine(" SYOKEIHI_FL, ")
            strSQL.AppendLine(" BUGYO_KARI_KMK, ")
            strSQL.AppendLine(" BUGYO_KARI_HJO_FL, ")
            strSQL.AppendLine(" BUGYO_KARI_HJO, ")
            strSQL.AppendLine(" YAYOI_KARI_KMK, ")
            strSQL.AppendLine(" YAYOI_KARI_HJO_FL, ")
            strSQL.AppendLine(" YAYOI_KARI_HJO, ")
            strSQL.AppendLine(" DAIJIN_KARI_KMK, ")
            strSQL.AppendLine(" DAIJIN_KARI_HJO_FL, ")
            strSQL.AppendLine(" DAIJIN_KARI_HJO, ")
            strSQL.AppendLine(" JUR_HISSU_FL, ")
            strSQL.AppendLine(" ZAIKO_YOUHI, ")
            strSQL.AppendLine(" KAKERITU_YOUHI, ")
            strSQL.AppendLine(" HIN_SYU_CD_HTU, ")
            strSQL.AppendLine(" HIN_SYU_CD_SIR, ")
            strSQL.AppendLine(" HIN_SYU_CD_JYU, ")
            strSQL.AppendLine(" HIN_SYU_CD_URI, ")
            strSQL.AppendLine(" HIN_SYU_CD_NSK, ")
            strSQL.AppendLine(" HIN_SYU_CD_PRD, ")
            strSQL.AppendLine(" HIN_KBN1, ")
            strSQL.AppendLine(" HIN_KBN2, ")
            strSQL.AppendLine(" HIN_KBN3, ")
            strSQL.AppendLine(" HIN_KBN4, ")
            strSQL.AppendLine(" HIN_KBN5, ")
            strSQL.AppendLine(" KAZEI_URICD, ")
            strSQL.AppendLine(" KAZEI_SIRCD, ")
            strSQL.AppendLine(" TANA_HOU, ")
            strSQL.AppendLine(" GENKA_HOU, ")
            strSQL.AppendLine(" YOTEI_SUR_YOUHI, ")
            strSQL.AppendLine(" YOTEI_SUR, ")
            strSQL.AppendLine(" HGEN_TNK_NUKI, ")
            strSQL.AppendLine(" HGEN_TNK_KOMI, ")
            strSQL.AppendLine(" HGEN_CASE_TNK_NUKI, ")
            strSQL.AppendLine(" HGEN_CASE_TNK_KOMI, ")
            strSQL.AppendLine(" HGEN_JUR_TNK_NUKI, ")
            strSQL.AppendLine(" HGEN_JUR_TNK_KOMI, ")
            strSQL.AppendLine(" HSIR_TNK_NUKI, ")
            strSQL.AppendLine(" HSIR_TNK_KOMI, ")
            strSQL.AppendLine(" ZAIKO_TNK_NUKI, ")
            strSQL.AppendLine(" ZAIKO_TNK_KOMI, ")
            strSQL.AppendLine(" HURI_TNK_NUKI, ")
            strSQL.AppendLine(" HURI_TNK_KOMI, ")
            strSQL.AppendLine(" HURI_CASE_TNK_NUKI, ")
            strSQL.AppendLine(" HURI_CASE_TNK_KOMI, ")
            strSQL.AppendLine(" HURI_JUR_TNK_NUKI, ")
            strSQL.AppendLine(" HURI_JUR_TNK_KOMI, ")
            strSQL.AppendLine(" URI_TNK1_NUKI, ")
            strSQL.AppendLine(" URI_TNK1_KOMI, ")
            strSQL.AppendLine(" URI_TNK2_NUKI, ")
            strSQL.AppendLine(" URI_TNK2_KOMI, ")
            strSQL.AppendLine(" URI_TNK3_NUKI, ")
            strSQL.AppendLine(" URI_TNK3_KOMI, ")
            strSQL.AppendLine(" URI_TNK4_NUKI, ")
            strSQL.AppendLine(" URI_TNK4_KOMI, ")
            strSQL.AppendLine(" URI_JUR_TNK1_NUKI, ")
            strSQL.AppendLine(" URI_JUR_TNK1_KOMI, ")
            strSQL.AppendLine(" URI_JUR_TNK2_NUKI, ")
            strSQL.AppendLine(" URI_JUR_TNK2_KOMI, ")
            strSQL.AppendLine(" URI_JUR_TNK3_NUKI, ")
            strSQL.AppendLine(" URI_JUR_TNK3_KOMI, ")
            strSQL.AppendLine(" URI_JUR_TNK4_NUKI, ")
            strSQL.AppendLine(" URI_JUR_TNK4_KOMI, ")
            strSQL.AppendLine(" TANI_NM, ")
            strSQL.AppendLine(" TOKSK_CD, ")
            strSQL.AppendLine(" SIRSK_CD, ")
            strSQL.AppendLine(" HATU_LOTTO, ")
            strSQL.AppendLine(" LEAD_TIME, ")
            strSQL.AppendLine(" TANKA_FL, ")
            strSQL.AppendLine(" HIRI_SUR, ")
            strSQL.AppendLine(" CASE_TANI_NM, ")
            strSQL.AppendLine(" TANI_JUR, ")
            strSQL.AppendLine(" JUR_TANI_NM, ")
            strSQL.AppendLine(" KNG_HSU_FL, ")
            strSQL.AppendLine(" BIKOU, ")
            strSQL.AppendLine(" BIKOU2, ")
            strSQL.AppendLine(" BIKOU3, ")
            strSQL.AppendLine(" SIYO_KBN, ")
            strSQL.AppendLine(" TRK_YMD, ")
            strSQL.AppendLine(" MNT_YMD, ")
            strSQL.AppendLine(" INPMAN, ")
            strSQL.AppendLine(" CNTER ")
            strSQL.AppendLine(") VALUES (")
            ' The company code always comes from FK01.gstrKaiCd, never from the struct.
            strSQL.AppendLine("'" & FK01.gstrKaiCd & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.CD, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.KM, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.NM1, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.NM2, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.RM, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.JIGYOU_CD, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.SOUKO_CD, False) & "', ")
            ' Enum and numeric fields are put into the SQL unquoted as numbers. Text fields go
            ' through Com06.Com06_ForSql and are placed inside quotes.
            strSQL.AppendLine(PI_Struct.LOT_FL & ", ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD1, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD2, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD3, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD4, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD5, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD6, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.TUKA_CD, False) & "', ")
            strSQL.AppendLine(PI_Struct.SYOKEIHI_FL & ", ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.BUGYO_KARI_KMK, False) & "', ")
            strSQL.AppendLine(PI_Struct.BUGYO_KARI_HJO_FL & ", ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.BUGYO_KARI_HJO, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.YAYOI_KARI_KMK, False) & "', ")
            strSQL.AppendLine(PI_Struct.YAYOI_KARI_HJO_FL & ", ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.YAYOI_KARI_HJO, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.DAIJIN_KARI_KMK, False) & "', ")
            strSQL.AppendLine(PI_Struct.DAIJIN_KARI_HJO_FL & ", ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.DAIJIN_KARI_HJO, False) & "', ")
            strSQL.AppendLine(PI_Struct.JUR_HISSU_FL & ", ")
            strSQL.AppendLine(PI_Struct.ZAIKO_YOUHI & ", ")
            strSQL.AppendLine(PI_Struct.KAKERITU_YOUHI & ", ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_HTU, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_SIR, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_JYU, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_URI, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_NSK, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_PRD, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_KBN1, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_KBN2, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_KBN3, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_KBN4, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.HIN_KBN5, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.KAZEI_URICD, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.KAZEI_SIRCD, False) & "', ")
            strSQL.AppendLine(PI_Struct.TANA_HOU & ", ")
            strSQL.AppendLine(PI_Struct.GENKA_HOU & ", ")
            strSQL.AppendLine(PI_Struct.YOTEI_SUR_YOUHI & ", ")
            strSQL.AppendLine(PI_Struct.YOTEI_SUR & ", ")
            strSQL.AppendLine(PI_Struct.HGEN_TNK_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.HGEN_TNK_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.HGEN_CASE_TNK_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.HGEN_CASE_TNK_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.HGEN_JUR_TNK_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.HGEN_JUR_TNK_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.HSIR_TNK_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.HSIR_TNK_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.ZAIKO_TNK_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.ZAIKO_TNK_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.HURI_TNK_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.HURI_TNK_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.HURI_CASE_TNK_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.HURI_CASE_TNK_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.HURI_JUR_TNK_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.HURI_JUR_TNK_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.URI_TNK1_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.URI_TNK1_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.URI_TNK2_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.URI_TNK2_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.URI_TNK3_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.URI_TNK3_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.URI_TNK4_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.URI_TNK4_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.URI_JUR_TNK1_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.URI_JUR_TNK1_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.URI_JUR_TNK2_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.URI_JUR_TNK2_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.URI_JUR_TNK3_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.URI_JUR_TNK3_KOMI & ", ")
            strSQL.AppendLine(PI_Struct.URI_JUR_TNK4_NUKI & ", ")
            strSQL.AppendLine(PI_Struct.URI_JUR_TNK4_KOMI & ", ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.TANI_NM, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.TOKSK_CD, False) & "', ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.SIRSK_CD, False) & "', ")
            strSQL.AppendLine(PI_Struct.HATU_LOTTO & ", ")
            strSQL.AppendLine(PI_Struct.LEAD_TIME & ", ")
            strSQL.AppendLine(PI_Struct.TANKA_FL & ", ")
            strSQL.AppendLine(PI_Struct.HIRI_SUR & ", ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.CASE_TANI_NM, False) & "', ")
            strSQL.AppendLine(PI_Struct.TANI_JUR & ", ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.JUR_TANI_NM, False) & "', ")
            strSQL.AppendLine(PI_Struct.KNG_HSU_FL & ", ")
            strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.BIKOU, False) & "', ")
            ' BIKOU2 and BIKOU3 are sent as SQL parameters from BikouParams, which turns Nothing
            ' into "". Every other value is placed in the statement text.
            strSQL.AppendLine("@BIKOU2, @BIKOU3, ")
            strSQL.AppendLine(PI_Struct.SIYO_KBN & ", ")
            ' An empty TRK_YMD takes the server time from FK01.gcnnMain.GetSvrTime. A value
            ' carried over from SetToStruct is stored as given.
            If PI_Struct.TRK_YMD <> "" Then
                strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.TRK_YMD, False) & "', ")
            Else
                strSQL.AppendLine(" '" & FK01.gcnnMain.GetSvrTime(False) & "',")
            End If
            If PI_Struct.MNT_YMD <> "" Then
                strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.MNT_YMD, False) & "', ")
            Else
                strSQL.AppendLine(" '" & FK01.gcnnMain.GetSvrTime(False) & "',")
            End If
            ' An empty INPMAN falls back to the logged-in operator FK01.gstrInpMan.
            If PI_Struct.INPMAN <> "" Then
                strSQL.AppendLine("'" & Com06.Com06_ForSql(PI_Struct.INPMAN, False) & "', ")
            Else
                strSQL.AppendLine("'" & FK01.gstrInpMan & "', ")
            End If
            ' A new row starts with CNTER 0, the value FncLockMyRec later compares against on the
            ' first update.
            strSQL.AppendLine("0 ")
            strSQL.AppendLine(") ")

            result = m_Com01.RunSql(strSQL.ToString, 0, BikouParams(PI_Struct))
            ' Each RunSql outcome maps to its own return code: PrKeyErr to FNC_NG_PRKEY, LockErr
            ' to FNC_NG_LOCK, anything else that is not Ok to FNC_NG. The message always names the
            ' product code.
            If result = Com01Def.Com01Err.PrKeyErr Then
                PO_ErrMsg = "他の端末または他の処理で同じ主キーをもつデータが登録されたため登録できませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Struct.CD & "])"
                FncVal = Com01Def.FNC_NG_PRKEY
                Exit Try
            ElseIf result = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、追加処理ができませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Struct.CD & "])"
                FncVal = Com01Def.FNC_NG_LOCK
                Exit Try
            ElseIf result <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "商品マスタの追加に失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Struct.CD & "])"
                Exit Try
            End If
            ' A stock-managed product with a home warehouse also gets an M53_SOUKO_HIN row with
            ' zero values. False is passed so that insert joins this transaction, and a failure
            ' there rolls back the product insert as well when this method owns the transaction.
            If PI_Struct.ZAIKO_YOUHI = genmZaikoYouhi.Need And PI_Struct.SOUKO_CD <> "" Then
                If FncInsertSoukoHin(PI_Struct.CD, PI_Struct.SOUKO_CD, False, PO_ErrMsg) < 0 Then
                    Exit Try
                End If
            End If

            ' The history row copies the row just inserted, so it must run after the INSERT.
            ' NEW_CNTER 0 matches the new row's CNTER.
            If FncInsertRireki(PI_Struct.CD, defLogFl.Add, 0, PO_ErrMsg) < 0 Then
                Exit Try
            End If


            If PI_CanCommit Then
                m_Com01.Commit()
                InTrans = False
            End If

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            ' Rolls back only when the result is not FNC_OK, this method opened the transaction,
            ' and it is still open. A successful commit clears InTrans, so it is never rolled back
            ' afterwards.
            If FncVal <> Com01Def.FNC_OK And PI_CanCommit And InTrans = True Then
                m_Com01.RollBack()
                InTrans = False
            End If
        End Try
        Return FncVal
    End Function
#End Region

#Region "データセット更新系処理"
    ''' <summary>
    ''' 更新処理
    ''' </summary>
    ''' <param name="PI_Struct">更新データ</param>
    ''' <param name="PI_CanCommit">True ： 関数内でトランザクション開始、コミットを行う</param>
    Public Function FncUpdate(ByRef PI_Struct As gtypHin, ByRef PI_CanCommit As Boolean,
                              ByRef PO_ErrMsg As String) As Integer
        ' Updates one product under optimistic locking. Steps: StructCheck, optional transaction,
        ' lock with a counter check against PI_Struct.CNTER, a history row of the old values, the
        ' UPDATE, a history row of the new values, and commit. The UPDATE must change exactly one
        ' row, or the whole step fails.
        Dim CLASS_NAME As String = "FncUpdate"
        Dim result As Com01Def.Com01Err
        Dim InTrans As Boolean = False
        Dim strSQL As New StringBuilder
        Dim FncVal As Integer = Com01Def.FNC_NG
        Dim rtn As Integer
        Dim UpdCnt As Integer

        Try
            PO_ErrMsg = ""

            ' 項目チェック
            rtn = StructCheck(PI_Struct,
                              PO_ErrMsg)
            If rtn < 0 Then
                Exit Try
            End If
            If PI_CanCommit Then
                '処理開始
                result = m_Com01.BeginTrans()
                If result <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                ' The lock comes after BeginTrans because the UPDLOCK in FncLockMyRec is held only
                ' until the current transaction ends.
                InTrans = True
            End If


            ' レコードロック
            rtn = FncLockMyRec(PI_Struct.CD,
                               PO_ErrMsg,
                               PI_Struct.CNTER)
            ' FncLockMyRec's own code (FNC_NG_PRCNT, FNC_NG_DELETE or FNC_NG) is passed through
            ' unchanged. The caller can then tell a stale counter from a deleted row.
            If rtn <> Com01Def.FNC_OK Then
                FncVal = rtn
                Exit Try
            End If

            ' 更新前（削除）履歴作成 
            rtn = FncInsertRireki(PI_Struct.CD,
                                  defLogFl.UpdBefore,
                                  PI_Struct.CNTER + 1,
                                  PO_ErrMsg)
            ' The old values are logged with NEW_CNTER = CNTER + 1, the counter the row will have
            ' after this update. For example, a row read with CNTER 5 is locked at 5, logged
            ' before and after as 6, and left at 6.
            If rtn < 0 Then
                Exit Try
            End If


            ' 更新処理
            strSQL.Length = 0
            ' TRK_YMD, KOUSEI_FL, HINDO, HIN_CD and KAISYA_CD are not in this SET list and keep
            ' their stored values. Unlike FncInsert, no M53_SOUKO_HIN row is created here when
            ' SOUKO_CD changes.
            strSQL.AppendLine("UPDATE M52_HIN SET ")

            strSQL.AppendLine(" HIN_KM = '" & Com06.Com06_ForSql(PI_Struct.KM, False) & "', ")
            strSQL.AppendLine(" HIN_NM = '" & Com06.Com06_ForSql(PI_Struct.NM1, False) & "', ")
            strSQL.AppendLine(" HIN_NM2 = '" & Com06.Com06_ForSql(PI_Struct.NM2, False) & "', ")
            strSQL.AppendLine(" HIN_RM = '" & Com06.Com06_ForSql(PI_Struct.RM, False) & "', ")
            strSQL.AppendLine(" JIGYOU_CD = '" & Com06.Com06_ForSql(PI_Struct.JIGYOU_CD, False) & "', ")
            strSQL.AppendLine(" SOUKO_CD = '" & Com06.Com06_ForSql(PI_Struct.SOUKO_CD, False) & "', ")
            strSQL.AppendLine(" LOT_FL = " & PI_Struct.LOT_FL & ", ")
            strSQL.AppendLine(" HIN_BNR_CD1 = '" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD1, False) & "', ")
            strSQL.AppendLine(" HIN_BNR_CD2 = '" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD2, False) & "', ")
            strSQL.AppendLine(" HIN_BNR_CD3 = '" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD3, False) & "', ")
            strSQL.AppendLine(" HIN_BNR_CD4 = '" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD4, False) & "', ")
            strSQL.AppendLine(" HIN_BNR_CD5 = '" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD5, False) & "', ")
            strSQL.AppendLine(" HIN_BNR_CD6 = '" & Com06.Com06_ForSql(PI_Struct.HIN_BNR_CD6, False) & "', ")
            strSQL.AppendLine(" TUKA_CD = '" & Com06.Com06_ForSql(PI_Struct.TUKA_CD, False) & "', ")
            strSQL.AppendLine(" SYOKEIHI_FL = " & PI_Struct.SYOKEIHI_FL & ", ")
            strSQL.AppendLine(" BUGYO_KARI_KMK = '" & Com06.Com06_ForSql(PI_Struct.BUGYO_KARI_KMK, False) & "', ")
            strSQL.AppendLine(" BUGYO_KARI_HJO_FL = " & PI_Struct.BUGYO_KARI_HJO_FL & ", ")
            strSQL.AppendLine(" BUGYO_KARI_HJO = '" & Com06.Com06_ForSql(PI_Struct.BUGYO_KARI_HJO, False) & "', ")
            strSQL.AppendLine(" YAYOI_KARI_KMK = '" & Com06.Com06_ForSql(PI_Struct.YAYOI_KARI_KMK, False) & "', ")
            strSQL.AppendLine(" YAYOI_KARI_HJO_FL = " & PI_Struct.YAYOI_KARI_HJO_FL & ", ")
            strSQL.AppendLine(" YAYOI_KARI_HJO = '" & Com06.Com06_ForSql(PI_Struct.YAYOI_KARI_HJO, False) & "', ")
            strSQL.AppendLine(" DAIJIN_KARI_KMK = '" & Com06.Com06_ForSql(PI_Struct.DAIJIN_KARI_KMK, False) & "', ")
            strSQL.AppendLine(" DAIJIN_KARI_HJO_FL = " & PI_Struct.DAIJIN_KARI_HJO_FL & ", ")
            strSQL.AppendLine(" DAIJIN_KARI_HJO = '" & Com06.Com06_ForSql(PI_Struct.DAIJIN_KARI_HJO, False) & "', ")
            strSQL.AppendLine(" JUR_HISSU_FL = " & PI_Struct.JUR_HISSU_FL & ", ")
            strSQL.AppendLine(" ZAIKO_YOUHI = " & PI_Struct.ZAIKO_YOUHI & ", ")
            strSQL.AppendLine(" KAKERITU_YOUHI = " & PI_Struct.KAKERITU_YOUHI & ", ")
            strSQL.AppendLine(" HIN_SYU_CD_HTU = '" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_HTU, False) & "', ")
            strSQL.AppendLine(" HIN_SYU_CD_SIR = '" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_SIR, False) & "', ")
            strSQL.AppendLine(" HIN_SYU_CD_JYU = '" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_JYU, False) & "', ")
            strSQL.AppendLine(" HIN_SYU_CD_URI = '" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_URI, False) & "', ")
            strSQL.AppendLine(" HIN_SYU_CD_NSK = '" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_NSK, False) & "', ")
            strSQL.AppendLine(" HIN_SYU_CD_PRD = '" & Com06.Com06_ForSql(PI_Struct.HIN_SYU_CD_PRD, False) & "', ")
            strSQL.AppendLine(" HIN_KBN1 = '" & Com06.Com06_ForSql(PI_Struct.HIN_KBN1, False) & "', ")
            strSQL.AppendLine(" HIN_KBN2 = '" & Com06.Com06_ForSql(PI_Struct.HIN_KBN2, False) & "', ")
            strSQL.AppendLine(" HIN_KBN3 = '" & Com06.Com06_ForSql(PI_Struct.HIN_KBN3, False) & "', ")
            strSQL.AppendLine(" HIN_KBN4 = '" & Com06.Com06_ForSql(PI_Struct.HIN_KBN4, False) & "', ")
            strSQL.AppendLine(" HIN_KBN5 = '" & Com06.Com06_ForSql(PI_Struct.HIN_KBN5, False) & "', ")
            strSQL.AppendLine(" KAZEI_URICD = '" & Com06.Com06_ForSql(PI_Struct.KAZEI_URICD, False) & "', ")
            strSQL.AppendLine(" KAZEI_SIRCD = '" & Com06.Com06_ForSql(PI_Struct.KAZEI_SIRCD, False) & "', ")
            strSQL.AppendLine(" TANA_HOU = " & PI_Struct.TANA_HOU & ", ")
            strSQL.AppendLine(" GENKA_HOU = " & PI_Struct.GENKA_HOU & ", ")
            strSQL.AppendLine(" YOTEI_SUR_YOUHI = " & PI_Struct.YOTEI_SUR_YOUHI & ", ")
            strSQL.AppendLine(" YOTEI_SUR = " & PI_Struct.YOTEI_SUR & ", ")
            strSQL.AppendLine(" HGEN_TNK_NUKI = " & PI_Struct.HGEN_TNK_NUKI & ", ")
            strSQL.AppendLine(" HGEN_TNK_KOMI = " & PI_Struct.HGEN_TNK_KOMI & ", ")
            strSQL.AppendLine(" HGEN_CASE_TNK_NUKI = " & PI_Struct.HGEN_CASE_TNK_NUKI & ", ")
            strSQL.AppendLine(" HGEN_CASE_TNK_KOMI = " & PI_Struct.HGEN_CASE_TNK_KOMI & ", ")
            strSQL.AppendLine(" HGEN_JUR_TNK_NUKI = " & PI_Struct.HGEN_JUR_TNK_NUKI & ", ")
            strSQL.AppendLine(" HGEN_JUR_TNK_KOMI = " & PI_Struct.HGEN_JUR_TNK_KOMI & ", ")
            strSQL.AppendLine(" HSIR_TNK_NUKI = " & PI_Struct.HSIR_TNK_NUKI & ", ")
            strSQL.AppendLine(" HSIR_TNK_KOMI = " & PI_Struct.HSIR_TNK_KOMI & ", ")
            strSQL.AppendLine(" ZAIKO_TNK_NUKI = " & PI_Struct.ZAIKO_TNK_NUKI & ", ")
            strSQL.AppendLine(" ZAIKO_TNK_KOMI = " & PI_Struct.ZAIKO_TNK_KOMI & ", ")
            strSQL.AppendLine(" HURI_TNK_NUKI = " & PI_Struct.HURI_TNK_NUKI & ", ")
            strSQL.AppendLine(" HURI_TNK_KOMI = " & PI_Struct.HURI_TNK_KOMI & ", ")
            strSQL.AppendLine(" HURI_CASE_TNK_NUKI = " & PI_Struct.HURI_CASE_TNK_NUKI & ", ")
            strSQL.AppendLine(" HURI_CASE_TNK_KOMI = " & PI_Struct.HURI_CASE_TNK_KOMI & ", ")
            strSQL.AppendLine(" HURI_JUR_TNK_NUKI = " & PI_Struct.HURI_JUR_TNK_NUKI & ", ")
            strSQL.AppendLine(" HURI_JUR_TNK_KOMI = " & PI_Struct.HURI_JUR_TNK_KOMI & ", ")
            strSQL.AppendLine(" URI_TNK1_NUKI = " & PI_Struct.URI_TNK1_NUKI & ", ")
            strSQL.AppendLine(" URI_TNK1_KOMI = " & PI_Struct.URI_TNK1_KOMI & ", ")
            strSQL.AppendLine(" URI_TNK2_NUKI = " & PI_Struct.URI_TNK2_NUKI & ", ")
            strSQL.AppendLine(" URI_TNK2_KOMI = " & PI_Struct.URI_TNK2_KOMI & ", ")
            strSQL.AppendLine(" URI_TNK3_NUKI = " & PI_Struct.URI_TNK3_NUKI & ", ")
            strSQL.AppendLine(" URI_TNK3_KOMI = " & PI_Struct.URI_TNK3_KOMI & ", ")
            strSQL.AppendLine(" URI_TNK4_NUKI = " & PI_Struct.URI_TNK4_NUKI & ", ")
            strSQL.AppendLine(" URI_TNK4_KOMI = " & PI_Struct.URI_TNK4_KOMI & ", ")
            strSQL.AppendLine(" URI_JUR_TNK1_NUKI = " & PI_Struct.URI_JUR_TNK1_NUKI & ", ")
            strSQL.AppendLine(" URI_JUR_TNK1_KOMI = " & PI_Struct.URI_JUR_TNK1_KOMI & ", ")
            strSQL.AppendLine(" URI_JUR_TNK2_NUKI = " & PI_Struct.URI_JUR_TNK2_NUKI & ", ")
            strSQL.AppendLine(" URI_JUR_TNK2_KOMI = " & PI_Struct.URI_JUR_TNK2_KOMI & ", ")
            strSQL.AppendLine(" URI_JUR_TNK3_NUKI = " & PI_Struct.URI_JUR_TNK3_NUKI & ", ")
            strSQL.AppendLine(" URI_JUR_TNK3_KOMI = " & PI_Struct.URI_JUR_TNK3_KOMI & ", ")
            strSQL.AppendLine(" URI_JUR_TNK4_NUKI = " & PI_Struct.URI_JUR_TNK4_NUKI & ", ")
            strSQL.AppendLine(" URI_JUR_TNK4_KOMI = " & PI_Struct.URI_JUR_TNK4_KOMI & ", ")
            strSQL.AppendLine(" TANI_NM = '" & Com06.Com06_ForSql(PI_Struct.TANI_NM, False) & "', ")
            strSQL.AppendLine(" TOKSK_CD = '" & Com06.Com06_ForSql(PI_Struct.TOKSK_CD, False) & "', ")
            strSQL.AppendLine(" SIRSK_CD = '" & Com06.Com06_ForSql(PI_Struct.SIRSK_CD, False) & "', ")
            strSQL.AppendLine(" HATU_LOTTO = " & PI_Struct.HATU_LOTTO & ", ")
            strSQL.AppendLine(" LEAD_TIME = " & PI_Struct.LEAD_TIME & ", ")
            strSQL.AppendLine(" TANKA_FL = " & PI_Struct.TANKA_FL & ", ")
            strSQL.AppendLine(" HIRI_SUR = " & PI_Struct.HIRI_SUR & ", ")
            strSQL.AppendLine(" CASE_TANI_NM = '" & Com06.Com06_ForSql(PI_Struct.CASE_TANI_NM, False) & "', ")
            strSQL.AppendLine(" TANI_JUR = " & PI_Struct.TANI_JUR & ", ")
            strSQL.AppendLine(" JUR_TANI_NM = '" & Com06.Com06_ForSql(PI_Struct.JUR_TANI_NM, False) & "', ")
            strSQL.AppendLine(" KNG_HSU_FL = " & PI_Struct.KNG_HSU_FL & ", ")
            strSQL.AppendLine(" BIKOU = '" & Com06.Com06_ForSql(PI_Struct.BIKOU, False) & "', ")
            strSQL.AppendLine(" BIKOU2 = @BIKOU2, BIKOU3 = @BIKOU3, ")
            strSQL.AppendLine(" SIYO_KBN = " & PI_Struct.SIYO_KBN & ", ")
            ' A non-empty MNT_YMD is stored as given, including text carried over from
            ' SetToStruct. Only an empty MNT_YMD gets the server time.
            If PI_Struct.MNT_YMD <> "" Then
                strSQL.AppendLine(" MNT_YMD = '" & Com06.Com06_ForSql(PI_Struct.MNT_YMD, False) & "', ")
            Else
                strSQL.AppendLine(" MNT_YMD = '" & FK01.gcnnMain.GetSvrTime(False) & "',")
            End If
            If PI_Struct.INPMAN <> "" Then
                strSQL.AppendLine(" INPMAN = '" & Com06.Com06_ForSql(PI_Struct.INPMAN, False) & "', ")
            Else
                strSQL.AppendLine(" INPMAN = '" & FK01.gstrInpMan & "', ")
            End If
            ' The counter is increased in SQL from the stored value, so two updates that both pass
            ' the lock still step it one at a time.
            strSQL.AppendLine(" CNTER = (CNTER + 1) ")

            strSQL.AppendLine("WHERE ")
            ' The row is identified by product code and company; CNTER is not part of the WHERE.
            strSQL.AppendLine(" HIN_CD = '" & Com06.Com06_ForSql(PI_Struct.CD, False) & "' AND ")
            strSQL.AppendLine(" KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            result = m_Com01.RunSql(strSQL.ToString,
                                    UpdCnt, BikouParams(PI_Struct))
            ' Only lock and general errors are mapped here; the key columns are never changed, so
            ' no duplicate-key case is expected.
            If result = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、更新処理ができませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Struct.CD & "])"
                FncVal = Com01Def.FNC_NG_LOCK
                Exit Try
            ElseIf result <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "商品マスタの更新に失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Struct.CD & "])"
                Exit Try
            End If
            ' Anything other than exactly one changed row is a failure. The after-change history
            ' row is written only when exactly one row changed.
            If UpdCnt <> 1 Then
                PO_ErrMsg = "更新データがありませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Struct.CD & "])"
                Exit Try
            ElseIf UpdCnt = 1 Then

                ' 更新後（追加）履歴作成 
                rtn = FncInsertRireki(PI_Struct.CD,
                                      defLogFl.UpdAfter,
                                      PI_Struct.CNTER + 1,
                                      PO_ErrMsg)
                If rtn < 0 Then
                    Exit Try
                End If


            End If
            ' Commits only a transaction this method opened. Otherwise the caller's transaction
            ' stays open for the caller to finish.
            If PI_CanCommit Then
                m_Com01.Commit()
                InTrans = False
            End If

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            If FncVal <> Com01Def.FNC_OK And PI_CanCommit And InTrans = True Then
                m_Com01.RollBack()
                InTrans = False
            End If
        End Try
        Return FncVal
    End Function
#End Region

#Region "データセット削除系処理 "
    ''' <summary>
    ''' 削除処理群
    ''' </summary>
    ''' <param name="PI_CanCommit">True ： 関数内でトランザクション開始、コミットを行う</param>
    Public Function FncDelete(ByVal PI_Cd As String,
                              ByRef PI_CanCommit As Boolean,
                              ByRef PO_ErrMsg As String) As Integer
        ' Deletes one product. Steps: a usage check across transaction and assembly tables, which
        ' runs before any transaction opens; then lock, a history row of the final values, the
        ' DELETE, removal of related master rows, and commit.
        Dim CLASS_NAME As String = "FncDelete"
        Dim result As Com01Def.Com01Err
        Dim InTrans As Boolean = False
        Dim strSQL As String
        Dim FncVal As Integer = Com01Def.FNC_NG
        Dim rtn As Integer

        Try
            PO_ErrMsg = ""

            '使用チェック
            rtn = FncDeleteCheck(PI_Cd,
                                 PO_ErrMsg)
            If rtn < 0 Then '1件以上見つかったら中止
                Exit Try
            End If
            If rtn = Com01Def.FNC_INV Then
                FncVal = Com01Def.FNC_NG_USE
                Exit Try
            End If

            If PI_CanCommit Then
                '処理開始
                result = m_Com01.BeginTrans()
                If result <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                InTrans = True
            End If


            ' レコードロック
            rtn = FncLockMyRec(PI_Cd,
                               PO_ErrMsg,
                               -1)
            ' Passing -1 skips the counter check, so a delete works on whatever version of the row
            ' is stored.
            If rtn <> Com01Def.FNC_OK Then
                FncVal = rtn
                Exit Try
            End If


            ' 削除前の履歴を作成 
            rtn = FncInsertRireki(PI_Cd,
                                  defLogFl.Del,
                                  -1,
                                  PO_ErrMsg)
            ' The history row is copied from M52_HIN with INSERT ... SELECT, so it must be written
            ' while the row still exists.
            If rtn < 0 Then
                Exit Try
            End If


            strSQL = ""
            ' Deletes by product code and company, the same key used for the lock.
            strSQL = "DELETE FROM M52_HIN "
            strSQL = strSQL & "WHERE "
            strSQL = strSQL & " HIN_CD = '" & Com06.Com06_ForSql(PI_Cd, False) & "' AND "
            strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            result = m_Com01.RunSql(strSQL)
            If result = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、更新処理ができませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Cd & "])"
                FncVal = Com01Def.FNC_NG_LOCK
                Exit Try
            ElseIf result <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "商品マスタの更新に失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Cd & "])"
                Exit Try
            End If

            ' Related master rows are deleted after the product row, in the same transaction, so a
            ' failure there rolls back the product delete as well when this method owns the
            ' transaction.
            rtn = FncDeleteOtherMst(PI_Cd, PO_ErrMsg)

            If rtn < 0 Then
                Exit Try
            End If

            If PI_CanCommit Then
                m_Com01.Commit()
                InTrans = False
            End If

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            If FncVal <> Com01Def.FNC_OK And PI_CanCommit And InTrans = True Then
                m_Com01.RollBack()
                InTrans = False
            End If
        End Try
        Return FncVal
    End Function

#End Region

#Region "データセットロック系処理"
    ''' <summary>
    ''' 自レコードをロックする
    ''' </summary>
    Public Function FncLockMyRec(ByVal PI_Cd As String,
                                 ByRef PO_ErrMsg As String,
                                 Optional ByVal PI_OldCnter As Integer = -1) As Integer
        ' Locks one product row and checks its version. The UPDLOCK select holds the row until the
        ' current transaction ends. The result is FNC_OK, FNC_NG_PRCNT when the stored CNTER
        ' differs from PI_OldCnter, FNC_NG_DELETE when the row is gone, or FNC_NG for a lock
        ' conflict or other error.
        Dim CLASS_NAME As String = "FncLockMyRec"
        Dim result As Com01Def.Com01Err
        Dim strSQL As String
        Dim ds As DataSet = Nothing
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""
            strSQL = ""
            strSQL = "SELECT CNTER FROM M52_HIN WITH (UPDLOCK) "
            strSQL = strSQL & "WHERE "
            strSQL = strSQL & " HIN_CD = '" & Com06.Com06_ForSql(PI_Cd, False) & "' AND "
            strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            ds = New DataSet

            result = m_Com01.ExecuteAdapter(strSQL, ds, "")
            ' A lock conflict leaves FncVal at FNC_NG, with a message saying another terminal or
            ' process is working on the row.
            If result = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Cd & "])"
                Exit Try
            ElseIf result = Com01Def.Com01Err.Ok Then
                ' Example: the caller read CNTER 5. If another terminal has since updated the row
                ' to 6, the stored 6 no longer matches, and the method returns FNC_NG_PRCNT
                ' without changing anything. A PI_OldCnter of -1 skips this comparison.
                If PI_OldCnter <> -1 Then
                    If CInt(ds.Tables(0).Rows(0).Item("CNTER")) <> PI_OldCnter Then
                        PO_ErrMsg = "他の端末または他の処理から更新処理が行われています。"
                        PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Cd & "])"
                        FncVal = Com01Def.FNC_NG_PRCNT
                        Exit Try
                    End If
                End If
            ElseIf result = Com01Def.Com01Err.Inv Then
                ' An empty lock result means the row was removed after the caller read it.
                PO_ErrMsg = "他の端末または他の処理により削除されています。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Cd & "])"
                FncVal = Com01Def.FNC_NG_DELETE
                Exit Try
            Else
                ' Any other gateway result is a plain failure with FncVal left at FNC_NG.
                PO_ErrMsg = "ロックに失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ　商品コード[" & PI_Cd & "])"
                Exit Try
            End If

            ds.Dispose()
            ds = Nothing
            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch exp As Exception
            End Try
        End Try
        Return FncVal
    End Function

#End Region

#Region "商品マスタ、倉庫別商品在庫マスタ紐付いての読込系処理"
    ''' <summary>
    ''' 読込処理
    ''' </summary>
    ''' <param name="PO_DataList">取得データの格納先</param>
    ''' <param name="PO_ErrMsg">エラー時メッセージ</param>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Public Function GetHinWithSouko(ByRef PO_DataList As List(Of gtypHin),
                           ByRef PO_ErrMsg As String) As Integer
        ' Returns one entry per product, with the codes and short names of its warehouses in
        ' TrkSoukoCd and TrkSoukoRm. It runs the warehouse variant of the m_Joken search, which
        ' also applies the TrkSouko filter and sorts by product and then warehouse.
        Dim CLASS_NAME As String = "GetHinWithSouko"
        Dim strSQL As String
        Dim result As Com01Def.Com01Err
        Dim ds As DataSet = Nothing
        Dim i As Integer
        Dim strOut As gtypHin
        strOut = New gtypHin
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""

            If PO_DataList Is Nothing Then
                PO_ErrMsg = "商品データを設定するリストがNothingです"
                Exit Try
            End If
            PO_DataList.Clear()

            '一覧表示データを取得
            strSQL = ""
            ' True adds the M53_SOUKO_HIN and M50_SOUKO joins, the SOHN_* columns, the TrkSouko
            ' condition and the warehouse sort key.
            strSQL = FncMakeSqlRead(True)

            ds = New DataSet
            result = m_Com01.ExecuteAdapter(strSQL, ds, "")
            If result < 0 Then
                PO_ErrMsg = "商品マスタの読み込みに失敗しました。"
                Exit Try
            End If

            For i = 0 To ds.Tables(0).Rows.Count - 1
                ' Rows arrive sorted by HIN_CD, so all warehouse rows of one product sit next
                ' to each other. A new HIN_CD starts a new entry, and every row's warehouse
                ' goes to the entry added last. Without that ORDER BY, one product would be split
                ' across several list entries.
                If i = 0 Or (i <> 0 And (strOut.CD <> CType(ds.Tables(0).Rows(i).Item("HIN_CD"), String))) Then
                    SetToStruct(ds.Tables(0).Rows(i), strOut)
                    ' gtypHin is a Structure, so Add stores a copy of strOut. The copy's
                    ' TrkSoukoCd and TrkSoukoRm still point to the same List objects as
                    ' strOut. Appending to strOut's lists below therefore also fills the
                    ' entry already stored in PO_DataList.
                    PO_DataList.Add(strOut)
                End If
                With ds.Tables(0)
                    ' Each row contributes one warehouse code and one name. The list indexes stay
                    ' aligned, so TrkSoukoRm(k) names TrkSoukoCd(k).
                    strOut.TrkSoukoCd.Add(CType(.Rows(i).Item("SOHN_SOUKO_CD"), String))
                    strOut.TrkSoukoRm.Add(CType(.Rows(i).Item("SOHN_SOUKO_RM"), String))
                End With
            Next

            ds.Dispose()
            ds = Nothing

            If result = Com01Def.Com01Err.Inv Then
                FncVal = Com01Def.FNC_INV
                Exit Try
            End If

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch exp As Exception
            End Try
        End Try
        Return FncVal
    End Function

#End Region

#Region "使用チェック系処理"
    ''' <summary>
    ''' 使用チェック
    ''' </summary>
    ''' <param name="PI_DelCd">削除対象の商品コード</param>
    ''' <param name="PO_ErrMsg">エラー時メッセージ</param>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Public Function FncDeleteCheck(ByVal PI_DelCd As String,
                                   ByRef PO_ErrMsg As String) As Integer
        ' Blocks deletion of a product that is still referenced. It checks each listed table for a
        ' row with this code in the current company, and stops at the first hit with a message
        ' naming that table. FNC_OK means no reference was found.
        Dim CLASS_NAME As String = "FncDeleteCheck"
        Dim result As Com01Def.Com01Err
        Dim strSQL As String
        Dim ds As DataSet = Nothing
        Dim ii As Integer
        Dim StrTbl As String
        Dim StrTblNm As String
        Dim StrKey As String
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""

            StrTbl = ""
            StrTblNm = ""
            StrKey = ""
            For ii = 0 To 20
                Select Case ii
                    ' Most tables are searched by HIN_CD. The production header is searched by
                    ' KANSEIHIN_CD, so a product used as a finished item there also blocks
                    ' deletion.
                    Case 0
                        StrTbl = "M59_KOUSEI_BD" '構成品マスタボディ 0以上
                        StrKey = "HIN_CD"
                        StrTblNm = "構成品マスタボディ"
                    Case 1
                        StrTbl = "D07_JYU_BD" '受注データボディ 0以上
                        StrKey = "HIN_CD"
                        StrTblNm = "受注データ"
                    Case 2
                        StrTbl = "D12_URI_BD" '売上データボディ 0以上
                        StrKey = "HIN_CD"
                        StrTblNm = "売上データ"
                    Case 3
                        StrTbl = "D22_HTU_BD" '発注データボディ 0以上
                        StrKey = "HIN_CD"
                        StrTblNm = "発注データ"
                    Case 4
                        StrTbl = "D32_SIR_BD" '仕入データボディ 0以上
                        StrKey = "HIN_CD"
                        StrTblNm = "仕入データ"
                    Case 5
                        StrTbl = "D42_NYUSYU_BD" '入出庫データボディ 0以上
                        StrKey = "HIN_CD"
                        StrTblNm = "入出庫データ"
                    Case 6
                        StrTbl = "D61_PRD_HD"
                        StrKey = "KANSEIHIN_CD"
                        StrTblNm = "生産データ"
                    Case 7
                        StrTbl = "D62_PRD_BD"
                        StrKey = "HIN_CD"
                        StrTblNm = "生産データ"
                End Select

                strSQL = ""
                ' Only the presence of rows matters; the selected key column is never read.
                strSQL = "SELECT " & StrKey & " FROM " & StrTbl & " WHERE " & StrKey & " = '" & Com06.Com06_ForSql(PI_DelCd, False) & "' "
                strSQL = strSQL & " AND KAISYA_CD = '" & FK01.gstrKaiCd & "' "

                ds = New DataSet
                result = m_Com01.ExecuteAdapter(strSQL, ds, "")
                ' Ok (0) means at least one referencing row exists. Inv means none, so the loop
                ' goes on to the next table, and any other result stops the check as a failure.
                If result = 0 Then
                    PO_ErrMsg = "この商品は使用されているため削除できません(" & StrTblNm & "　商品コード[" & PI_DelCd & "])"
                    Exit Try
                ElseIf result <> Com01Def.Com01Err.Inv Then
                    PO_ErrMsg = "使用チェックに失敗しました(" & StrTblNm & "　商品コード[" & PI_DelCd & "])"
                    Exit Try
                End If
                ds.Dispose()

            Next
            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        End Try

        Return FncVal
    End Function
#End Region

#Region " 他テーブル削除処理 "
    ''' <summary>
    ''' 関連テーブル削除
    ''' </summary>
    ''' <param name="PI_DelCd">削除対象の商品コード</param>
    ''' <param name="PO_ErrMsg">エラー時メッセージ</param>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Public Function FncDeleteOtherMst(ByRef PI_DelCd As String,
                                      ByRef PO_ErrMsg As String) As Integer
        ' Removes the rows that belong to a deleted product from the listed master and summary
        ' tables, in the current company. Each table is first read with UPDLOCK. Rows are deleted
        ' only if some exist, and a table with no rows is skipped.
        Dim CLASS_NAME As String = "FncDeleteOtherMst"
        Dim result As Com01Def.Com01Err
        Dim strSQL As String
        Dim StrTbl As String
        Dim StrTblNm As String
        Dim StrKey As String
        Dim ds As DataSet = Nothing
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""
            StrTbl = ""
            StrTblNm = ""
            StrKey = ""
            For ii As Integer = 0 To 9
                Select Case ii
                    Case 0
                        StrTbl = "M09_TOKSK_HIN_INSATU" '得意先別印刷用商品コードマスタ
                        StrKey = "HIN_CD"
                        StrTblNm = "得意先別印刷用商品コードマスタ"
                    Case 1
                        StrTbl = "M10_SIRSK_HIN_INSATU" '仕入先別印刷用商品コードマスタ
                        StrKey = "HIN_CD"
                        StrTblNm = "仕入先別印刷用商品コードマスタ"
                    Case 2
                        StrTbl = "M53_SOUKO_HIN" '倉庫別商品在庫マスタ
                        StrKey = "HIN_CD"
                        StrTblNm = "倉庫別商品在庫マスタ"
                    Case 3
                        StrTbl = "M54_TOKSK_HIN_TNK" '得意先商品別単価マスタ
                        StrKey = "HIN_CD"
                        StrTblNm = "得意先商品別単価マスタ"
                    Case 4
                        StrTbl = "M55_SIRSK_HIN_TNK" '仕入先商品別単価マスタ
                        StrKey = "HIN_CD"
                        StrTblNm = "仕入先商品別単価マスタ"
                    Case 5
                        StrTbl = "M56_T_N_HIN_SUR_TNK" '得意先納入先商品数量別単価マスタ
                        StrKey = "HIN_CD"
                        StrTblNm = "得意先納入先商品数量別単価マスタ"
                    Case 6
                        StrTbl = "M95_HIN_YOSAN" '商品予算マスタ
                        StrKey = "HIN_CD"
                        StrTblNm = "商品予算マスタ"
                    Case 7
                        StrTbl = "M59_KOUSEI_HD" '構成品マスタヘッダ
                        StrKey = "KANSEIHIN_CD"
                        StrTblNm = "構成品マスタヘッダ"
                    ' Here M59_KOUSEI_BD is matched by KANSEIHIN_CD, which removes the component
                    ' lines of an assembly being deleted. FncDeleteCheck matches the same table by
                    ' HIN_CD, so a product still used as a component never reaches this point.
                    Case 8
                        StrTbl = "M59_KOUSEI_BD" '構成品マスタボディ
                        StrKey = "KANSEIHIN_CD"
                        StrTblNm = "構成品マスタボディ"
                    Case 9
                        StrTbl = "R31_SOUKO_HIN" '倉庫別商品累計
                        StrKey = "HIN_CD"
                        StrTblNm = "倉庫別商品累計"
                End Select

                strSQL = ""
                ' The locking read tells whether the table has rows for this product, and holds
                ' them until the transaction ends, before the DELETE runs.
                strSQL = "SELECT " & StrKey & " FROM " & StrTbl & " WITH (UPDLOCK) WHERE "
                strSQL = strSQL & " " & StrKey & " = '" & Com06.Com06_ForSql(PI_DelCd, False) & "' AND "
                strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

                ' The DataSet from the previous table is disposed before a new one is created.
                ' Finally disposes the last one.
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
                ds = New DataSet
                result = m_Com01.ExecuteAdapter(strSQL, ds, "")
                If result = Com01Def.Com01Err.Ok Then
                    strSQL = ""
                    strSQL = "DELETE FROM " & StrTbl & " WHERE "
                    strSQL = strSQL & " " & StrKey & " = '" & Com06.Com06_ForSql(PI_DelCd, False) & "' AND "
                    strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

                    result = m_Com01.RunSql(strSQL)
                    ' Only a negative result counts as a delete failure.
                    If result < Com01Def.Com01Err.Ok Then
                        PO_ErrMsg = StrTblNm & "からの削除に失敗しました(商品コード[" & PI_DelCd & "])"
                        Exit Try
                    End If
                ElseIf result <> Com01Def.Com01Err.Inv Then
                    PO_ErrMsg = StrTblNm & "からの削除に失敗しました(商品コード[" & PI_DelCd & "])"
                    Exit Try
                End If
            Next

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch exp As Exception
            End Try
        End Try

        Return FncVal
    End Function
#End Region

    ''' <summary>
    ''' 履歴作成処理
    ''' </summary>
    ''' <param name="PI_LogKbn">作成区分</param>
    ''' <param name="PO_ErrMsg">エラー時メッセージ</param>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Private Function FncInsertRireki(ByVal PI_HinCd As String,
                                     ByVal PI_LogKbn As defLogFl,
                                     ByVal PI_NewCnter As Integer,
                                     ByRef PO_ErrMsg As String) As Integer
        ' Writes one history row by copying the current M52_HIN row with INSERT ... SELECT, tagged
        ' with the company, PI_LogKbn and a NEW_CNTER value. The product row must exist when this
        ' runs, which is why FncDelete logs before deleting and FncInsert logs after inserting.
        Dim CLASS_NAME As String = "FncInsertRireki"
        Dim result As Com01Def.Com01Err
        Dim strSQL As String
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""

            strSQL = ""
            strSQL = "INSERT INTO MR52_HIN_LOG ("
            strSQL = strSQL & " KAISYA_CD, "
            strSQL = strSQL & " LOG_FL, "
            strSQL = strSQL & " NEW_CNTER, "

            ' The history column list and the SELECT list are matched by position. They include
            ' columns that FncInsert and FncUpdate never write, such as KOUSEI_FL, HINDO and the
            ' HSIR_/ZAIKO_ case prices, which are copied as stored.
            strSQL = strSQL & " HIN_CD, "
            strSQL = strSQL & " HIN_KM, "
            strSQL = strSQL & " HIN_NM, "
            strSQL = strSQL & " HIN_NM2, "
            strSQL = strSQL & " HIN_RM, "
            strSQL = strSQL & " JIGYOU_CD, "
            strSQL = strSQL & " SOUKO_CD, "
            strSQL = strSQL & " HIN_BNR_CD1, "
            strSQL = strSQL & " HIN_BNR_CD2, "
            strSQL = strSQL & " HIN_BNR_CD3, "
            strSQL = strSQL & " HIN_BNR_CD4, "
            strSQL = strSQL & " HIN_BNR_CD5, "
            strSQL = strSQL & " HIN_BNR_CD6, "
            strSQL = strSQL & " LOT_FL, "
            strSQL = strSQL & " TUKA_CD, "
            strSQL = strSQL & " SYOKEIHI_FL, "
            strSQL = strSQL & " BUGYO_KARI_KMK, "
            strSQL = strSQL & " BUGYO_KARI_HJO_FL, "
            strSQL = strSQL & " BUGYO_KARI_HJO, "
            strSQL = strSQL & " YAYOI_KARI_KMK, "
            strSQL = strSQL & " YAYOI_KARI_HJO_FL, "
            strSQL = strSQL & " YAYOI_KARI_HJO, "
            strSQL = strSQL & " DAIJIN_KARI_KMK, "
            strSQL = strSQL & " DAIJIN_KARI_HJO_FL, "
            strSQL = strSQL & " DAIJIN_KARI_HJO, "
            strSQL = strSQL & " JUR_HISSU_FL, "
            strSQL = strSQL & " ZAIKO_YOUHI, "
            strSQL = strSQL & " KAKERITU_YOUHI, "
            strSQL = strSQL & " HIN_SYU_CD_HTU, "
            strSQL = strSQL & " HIN_SYU_CD_SIR, "
            strSQL = strSQL & " HIN_SYU_CD_JYU, "
            strSQL = strSQL & " HIN_SYU_CD_URI, "
            strSQL = strSQL & " HIN_SYU_CD_NSK, "
            strSQL = strSQL & " HIN_SYU_CD_PRD, "
            strSQL = strSQL & " KOUSEI_FL, "
            strSQL = strSQL & " HIN_KBN1, "
            strSQL = strSQL & " HIN_KBN2, "
            strSQL = strSQL & " HIN_KBN3, "
            strSQL = strSQL & " HIN_KBN4, "
            strSQL = strSQL & " HIN_KBN5, "
            strSQL = strSQL & " KAZEI_URICD, "
            strSQL = strSQL & " KAZEI_SIRCD, "
            strSQL = strSQL & " TANA_HOU, "
            strSQL = strSQL & " GENKA_HOU, "
            strSQL = strSQL & " YOTEI_SUR_YOUHI, "
            strSQL = strSQL & " YOTEI_SUR, "
            strSQL = strSQL & " HGEN_TNK_NUKI, "
            strSQL = strSQL & " HGEN_TNK_KOMI, "
            strSQL = strSQL & " HGEN_CASE_TNK_NUKI, "
            strSQL = strSQL & " HGEN_CASE_TNK_KOMI, "
            strSQL = strSQL & " HGEN_JUR_TNK_NUKI, "
            strSQL = strSQL & " HGEN_JUR_TNK_KOMI, "
            strSQL = strSQL & " HSIR_TNK_NUKI, "
            strSQL = strSQL & " HSIR_TNK_KOMI, "
            strSQL = strSQL & " HSIR_CASE_TNK_NUKI, "
            strSQL = strSQL & " HSIR_CASE_TNK_KOMI, "
            strSQL = strSQL & " HSIR_JUR_TNK_NUKI, "
            strSQL = strSQL & " HSIR_JUR_TNK_KOMI, "
            strSQL = strSQL & " ZAIKO_TNK_NUKI, "
            strSQL = strSQL & " ZAIKO_TNK_KOMI, "
            strSQL = strSQL & " ZAIKO_CASE_TNK_NUKI, "
            strSQL = strSQL & " ZAIKO_CASE_TNK_KOMI, "
            strSQL = strSQL & " HURI_TNK_NUKI, "
            strSQL = strSQL & " HURI_TNK_KOMI, "
            strSQL = strSQL & " HURI_CASE_TNK_NUKI, "
            strSQL = strSQL & " HURI_CASE_TNK_KOMI, "
            strSQL = strSQL & " HURI_JUR_TNK_NUKI, "
            strSQL = strSQL & " HURI_JUR_TNK_KOMI, "
            strSQL = strSQL & " URI_TNK1_NUKI, "
            strSQL = strSQL & " URI_TNK1_KOMI, "
            strSQL = strSQL & " URI_TNK2_NUKI, "
            strSQL = strSQL & " URI_TNK2_KOMI, "
            strSQL = strSQL & " URI_TNK3_NUKI, "
            strSQL = strSQL & " URI_TNK3_KOMI, "
            strSQL = strSQL & " URI_TNK4_NUKI, "
            strSQL = strSQL & " URI_TNK4_KOMI, "
            strSQL = strSQL & " URI_JUR_TNK1_NUKI, "
            strSQL = strSQL & " URI_JUR_TNK1_KOMI, "
            strSQL = strSQL & " URI_JUR_TNK2_NUKI, "
            strSQL = strSQL & " URI_JUR_TNK2_KOMI, "
            strSQL = strSQL & " URI_JUR_TNK3_NUKI, "
            strSQL = strSQL & " URI_JUR_TNK3_KOMI, "
            strSQL = strSQL & " URI_JUR_TNK4_NUKI, "
            strSQL = strSQL & " URI_JUR_TNK4_KOMI, "
            strSQL = strSQL & " TANI_NM, "
            strSQL = strSQL & " TOKSK_CD, "
            strSQL = strSQL & " SIRSK_CD, "
            strSQL = strSQL & " HATU_LOTTO, "
            strSQL = strSQL & " LEAD_TIME, "
            strSQL = strSQL & " TANKA_FL, "
            strSQL = strSQL & " HIRI_SUR, "
            strSQL = strSQL & " CASE_TANI_NM, "
            strSQL = strSQL & " TANI_JUR, "
            strSQL = strSQL & " JUR_TANI_NM, "
            strSQL = strSQL & " KNG_HSU_FL, "
            strSQL = strSQL & " BIKOU, "
            strSQL = strSQL & " BIKOU2, "
            strSQL = strSQL & " BIKOU3, "
            strSQL = strSQL & " SIYO_KBN, "
            strSQL = strSQL & " HINDO, "
            strSQL = strSQL & " TRK_YMD, "
            strSQL = strSQL & " MNT_YMD, "
            strSQL = strSQL & " INPMAN, "

            strSQL = strSQL & " CNTER "
            strSQL = strSQL & ") "

            strSQL = strSQL & " SELECT "
            strSQL = strSQL & "'" & FK01.gstrKaiCd & "', "
            strSQL = strSQL & " " & PI_LogKbn & ", "
            ' -1 copies the row's own CNTER, as FncDelete uses. For example, deleting a row at
            ' CNTER 7 logs NEW_CNTER 7; any other value is written as the literal number.
            If PI_NewCnter = -1 Then
                strSQL += " CNTER, "
            Else
                strSQL = strSQL & " " & PI_NewCnter & ", "
            End If
            strSQL = strSQL & " HIN_CD, "
            strSQL = strSQL & " HIN_KM, "
            strSQL = strSQL & " HIN_NM, "
            strSQL = strSQL & " HIN_NM2, "
            strSQL = strSQL & " HIN_RM, "
            strSQL = strSQL & " JIGYOU_CD, "
            strSQL = strSQL & " SOUKO_CD, "
            strSQL = strSQL & " HIN_BNR_CD1, "
            strSQL = strSQL & " HIN_BNR_CD2, "
            strSQL = strSQL & " HIN_BNR_CD3, "
            strSQL = strSQL & " HIN_BNR_CD4, "
            strSQL = strSQL & " HIN_BNR_CD5, "
            strSQL = strSQL & " HIN_BNR_CD6, "
            strSQL = strSQL & " LOT_FL, "
            strSQL = strSQL & " TUKA_CD, "
            strSQL = strSQL & " SYOKEIHI_FL, "
            strSQL = strSQL & " BUGYO_KARI_KMK, "
            strSQL = strSQL & " BUGYO_KARI_HJO_FL, "
            strSQL = strSQL & " BUGYO_KARI_HJO, "
            strSQL = strSQL & " YAYOI_KARI_KMK, "
            strSQL = strSQL & " YAYOI_KARI_HJO_FL, "
            strSQL = strSQL & " YAYOI_KARI_HJO, "
            strSQL = strSQL & " DAIJIN_KARI_KMK, "
            strSQL = strSQL & " DAIJIN_KARI_HJO_FL, "
            strSQL = strSQL & " DAIJIN_KARI_HJO, "
            strSQL = strSQL & " JUR_HISSU_FL, "
            strSQL = strSQL & " ZAIKO_YOUHI, "
            strSQL = strSQL & " KAKERITU_YOUHI, "
            strSQL = strSQL & " HIN_SYU_CD_HTU, "
            strSQL = strSQL & " HIN_SYU_CD_SIR, "
            strSQL = strSQL & " HIN_SYU_CD_JYU, "
            strSQL = strSQL & " HIN_SYU_CD_URI, "
            strSQL = strSQL & " HIN_SYU_CD_NSK, "
            strSQL = strSQL & " HIN_SYU_CD_PRD, "
            strSQL = strSQL & " KOUSEI_FL, "
            strSQL = strSQL & " HIN_KBN1, "
            strSQL = strSQL & " HIN_KBN2, "
            strSQL = strSQL & " HIN_KBN3, "
            strSQL = strSQL & " HIN_KBN4, "
            strSQL = strSQL & " HIN_KBN5, "
            strSQL = strSQL & " KAZEI_URICD, "
            strSQL = strSQL & " KAZEI_SIRCD, "
            strSQL = strSQL & " TANA_HOU, "
            strSQL = strSQL & " GENKA_HOU, "
            strSQL = strSQL & " YOTEI_SUR_YOUHI, "
            strSQL = strSQL & " YOTEI_SUR, "
            strSQL = strSQL & " HGEN_TNK_NUKI, "
            strSQL = strSQL & " HGEN_TNK_KOMI, "
            strSQL = strSQL & " HGEN_CASE_TNK_NUKI, "
            strSQL = strSQL & " HGEN_CASE_TNK_KOMI, "
            strSQL = strSQL & " HGEN_JUR_TNK_NUKI, "
            strSQL = strSQL & " HGEN_JUR_TNK_KOMI, "
            strSQL = strSQL & " HSIR_TNK_NUKI, "
            strSQL = strSQL & " HSIR_TNK_KOMI, "
            strSQL = strSQL & " HSIR_CASE_TNK_NUKI, "
            strSQL = strSQL & " HSIR_CASE_TNK_KOMI, "
            strSQL = strSQL & " HSIR_JUR_TNK_NUKI, "
            strSQL = strSQL & " HSIR_JUR_TNK_KOMI, "
            strSQL = strSQL & " ZAIKO_TNK_NUKI, "
            strSQL = strSQL & " ZAIKO_TNK_KOMI, "
            strSQL = strSQL & " ZAIKO_CASE_TNK_NUKI, "
            strSQL = strSQL & " ZAIKO_CASE_TNK_KOMI, "
            strSQL = strSQL & " HURI_TNK_NUKI, "
            strSQL = strSQL & " HURI_TNK_KOMI, "
            strSQL = strSQL & " HURI_CASE_TNK_NUKI, "
            strSQL = strSQL & " HURI_CASE_TNK_KOMI, "
            strSQL = strSQL & " HURI_JUR_TNK_NUKI, "
            strSQL = strSQL & " HURI_JUR_TNK_KOMI, "
            strSQL = strSQL & " URI_TNK1_NUKI, "
            strSQL = strSQL & " URI_TNK1_KOMI, "
            strSQL = strSQL & " URI_TNK2_NUKI, "
            strSQL = strSQL & " URI_TNK2_KOMI, "
            strSQL = strSQL & " URI_TNK3_NUKI, "
            strSQL = strSQL & " URI_TNK3_KOMI, "
            strSQL = strSQL & " URI_TNK4_NUKI, "
            strSQL = strSQL & " URI_TNK4_KOMI, "
            strSQL = strSQL & " URI_JUR_TNK1_NUKI, "
            strSQL = strSQL & " URI_JUR_TNK1_KOMI, "
            strSQL = strSQL & " URI_JUR_TNK2_NUKI, "
            strSQL = strSQL & " URI_JUR_TNK2_KOMI, "
            strSQL = strSQL & " URI_JUR_TNK3_NUKI, "
            strSQL = strSQL & " URI_JUR_TNK3_KOMI, "
            strSQL = strSQL & " URI_JUR_TNK4_NUKI, "
            strSQL = strSQL & " URI_JUR_TNK4_KOMI, "
            strSQL = strSQL & " TANI_NM, "
            strSQL = strSQL & " TOKSK_CD, "
            strSQL = strSQL & " SIRSK_CD, "
            strSQL = strSQL & " HATU_LOTTO, "
            strSQL = strSQL & " LEAD_TIME, "
            strSQL = strSQL & " TANKA_FL, "
            strSQL = strSQL & " HIRI_SUR, "
            strSQL = strSQL & " CASE_TANI_NM, "
            strSQL = strSQL & " TANI_JUR, "
            strSQL = strSQL & " JUR_TANI_NM, "
            strSQL = strSQL & " KNG_HSU_FL, "
            strSQL = strSQL & " BIKOU, "
            strSQL = strSQL & " BIKOU2, "
            strSQL = strSQL & " BIKOU3, "
            strSQL = strSQL & " SIYO_KBN, "
            strSQL = strSQL & " HINDO, "
            strSQL = strSQL & " TRK_YMD, "
            ' A delete entry stores the server time in MNT_YMD, so the log records when the
            ' deletion happened rather than the last edit.
            If PI_LogKbn = defLogFl.Del Then
                strSQL = strSQL & " '" & FK01.gcnnMain.GetSvrTime(False) & "',"
            Else
                strSQL = strSQL & " MNT_YMD, "
            End If
            strSQL = strSQL & " INPMAN, "

            strSQL = strSQL & " CNTER "
            strSQL = strSQL & "FROM M52_HIN "
            strSQL = strSQL & "WHERE "
            ' The copied row is chosen by product code and company, the same key used by the lock
            ' and the write statements.
            strSQL = strSQL & " HIN_CD = '" & Com06.Com06_ForSql(PI_HinCd, False) & "' AND "
            strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            result = m_Com01.RunSql(strSQL)
            ' Results map to the same codes FncInsert uses (FNC_NG_PRKEY, FNC_NG_LOCK, FNC_NG).
            ' The messages name the history table.
            If result = Com01Def.Com01Err.PrKeyErr Then
                PO_ErrMsg = "他の端末または他の処理で同じ主キーをもつデータが登録されたため登録できませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ履歴　商品コード[" & PI_HinCd & "])"
                FncVal = Com01Def.FNC_NG_PRKEY
                Exit Try
            ElseIf result = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、追加処理ができませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ履歴　商品コード[" & PI_HinCd & "])"
                FncVal = Com01Def.FNC_NG_LOCK
                Exit Try
            ElseIf result <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "商品マスタ履歴の追加に失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(商品マスタ履歴　商品コード[" & PI_HinCd & "])"
                Exit Try
            End If

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        End Try
        Return FncVal
    End Function

#Region "倉庫別商品在庫マスタ読込系処理"
    ''' <summary>
    ''' 読込処理
    ''' </summary>
    ''' <param name="PO_DataList">取得データの格納先</param>
    ''' <param name="PO_ErrMsg">エラー時メッセージ</param>
    Public Function GetSoukoHin(ByRef PI_HinCdFr As String,
                                ByRef PI_HinCdTo As String,
                                ByRef PI_SoukoCd As String,
                                ByRef PO_DataList As List(Of gtypSoukoHin),
                                ByRef PO_ErrMsg As String) As Integer
        ' Reads M53_SOUKO_HIN rows for one warehouse, optionally limited to a product code range,
        ' into a list of gtypSoukoHin with product and warehouse names attached. Returns FNC_INV
        ' when nothing matched.
        Dim CLASS_NAME As String = "GetSoukoHin"
        Dim strSQL As String
        Dim result As Com01Def.Com01Err
        Dim ds As DataSet = Nothing
        Dim strOut As gtypSoukoHin
        strOut = New gtypSoukoHin
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""

            If PO_DataList Is Nothing Then
                PO_ErrMsg = "倉庫別商品在庫データを設定するDataSetがNothingです"
                Exit Try
            End If
            ' This overload requires a warehouse code. An empty code is rejected before the list
            ' is touched.
            If PI_SoukoCd = "" Then
                PO_ErrMsg = "倉庫コードが指定されていません"
                Exit Try
            End If

            PO_DataList.Clear()

            '倉庫別商品在庫データを取得
            strSQL = ""
            strSQL = FncMakeSqlReadSoukoHin(PI_HinCdFr, PI_HinCdTo, PI_SoukoCd)

            ds = New DataSet
            result = m_Com01.ExecuteAdapter(strSQL, ds, "")
            If result < 0 Then
                PO_ErrMsg = "倉庫別商品在庫マスタの読み込みに失敗しました。"
                Exit Try
            End If

            If result = Com01Def.Com01Err.Inv Then
                FncVal = Com01Def.FNC_INV
                ds.Dispose()
                ds = Nothing
                Exit Try
            End If

            ' SetToStructSoukoHin resets strOut for every row, so each list entry is a clean copy
            ' with no values from the previous row.
            For ii As Integer = 0 To ds.Tables(0).Rows.Count - 1
                SetToStructSoukoHin(ds.Tables(0).Rows(ii), strOut)
                PO_DataList.Add(strOut)
            Next

            ds.Dispose()
            ds = Nothing

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch exp As Exception
            End Try
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' Same query as the list overload, loaded into the caller's DataSet under PI_TableNm. This
    ''' overload does not check PI_SoukoCd, so an empty code reads every warehouse.
    ''' </summary>
    Public Function GetSoukoHin(ByRef PI_HinCdFr As String,
                                ByRef PI_HinCdTo As String,
                                ByRef PI_SoukoCd As String,
                                ByRef PO_Ds As DataSet,
                                ByRef PI_TableNm As String,
                                ByRef PO_ErrMsg As String) As Integer
        Dim CLASS_NAME As String = "GetSoukoHin"
        Dim strSQL As String
        Dim result As Com01Def.Com01Err
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""

            If PO_Ds Is Nothing Then
                PO_ErrMsg = "倉庫別商品在庫データを設定するDataSetがNothingです"
                Exit Try
            End If

            strSQL = ""
            strSQL = FncMakeSqlReadSoukoHin(PI_HinCdFr, PI_HinCdTo, PI_SoukoCd)

            result = m_Com01.ExecuteAdapter(strSQL, PO_Ds, PI_TableNm)
            If result < 0 Then
                PO_ErrMsg = "倉庫別商品在庫マスタの読み込みに失敗しました。"
                Exit Try
            End If

            If result = Com01Def.Com01Err.Inv Then
                FncVal = Com01Def.FNC_INV
                Exit Try
            End If
            FncVal = Com01Def.FNC_OK
        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' Builds the SELECT over M53_SOUKO_HIN with product and warehouse names. Each argument that is
    ''' not empty adds a condition, the company condition is always added, and rows are sorted by
    ''' warehouse and then product.
    ''' </summary>
    Private Function FncMakeSqlReadSoukoHin(ByVal PI_HinCdFr As String,
                                            ByVal PI_HinCdTo As String,
                                            ByVal PI_SoukoCd As String) As String
        ' 戻り値 ： 検索SQL

        Dim strWhere As String = ""

        strWhere = ""
        strWhere = "SELECT "
        strWhere = strWhere & " ZN.*, "
        strWhere = strWhere & " HN.HIN_NM, HN.HIN_RM, HN.HIN_NM2, "
        strWhere = strWhere & " SO.SOUKO_NM, SO.SOUKO_RM "
        strWhere = strWhere & "FROM "
        strWhere = strWhere & "  M53_SOUKO_HIN AS ZN "
        ' Both joins are INNER, so a stock row whose product or warehouse no longer exists is left
        ' out.
        strWhere = strWhere & " INNER JOIN M52_HIN AS HN ON "
        strWhere = strWhere & "  HN.HIN_CD = ZN.HIN_CD AND "
        strWhere = strWhere & "  HN.KAISYA_CD = ZN.KAISYA_CD "
        strWhere = strWhere & " INNER JOIN M50_SOUKO AS SO ON "
        strWhere = strWhere & "  SO.SOUKO_CD = ZN.SOUKO_CD AND "
        strWhere = strWhere & "  SO.KAISYA_CD = ZN.KAISYA_CD "
        strWhere = strWhere & "WHERE "
        ' Products with LOT_FL equal to enmFindLotFl.Lot (1) are always excluded from this read.
        strWhere = strWhere & " HN.LOT_FL <> " & CInt(enmFindLotFl.Lot) & " AND "
        If PI_HinCdFr <> "" Then
            strWhere = strWhere & " ZN.HIN_CD >= '" & Com06.Com06_ForSql(PI_HinCdFr, False) & "' AND "
        End If
        If PI_HinCdTo <> "" Then
            strWhere = strWhere & " ZN.HIN_CD <= '" & Com06.Com06_ForSql(PI_HinCdTo, False) & "' AND "
        End If
        ' An empty warehouse code adds no condition, so every warehouse of the company is
        ' included.
        If PI_SoukoCd <> "" Then
            strWhere = strWhere & "  ZN.SOUKO_CD = '" & Com06.Com06_ForSql(PI_SoukoCd, False) & "' AND "
        End If
        strWhere = strWhere & " ZN.KAISYA_CD = '" & FK01.gstrKaiCd & "' "

        ' ソート順
        strWhere = strWhere & "ORDER BY ZN.SOUKO_CD, ZN.HIN_CD ASC "


        Return strWhere
    End Function

    ''' <summary>
    ''' Maps one row of FncMakeSqlReadSoukoHin into a gtypSoukoHin. Every column is converted with
    ''' CType, so a DBNull throws and the calling method returns FNC_NG.
    ''' </summary>
    Private Sub SetToStructSoukoHin(ByRef PI_DataRow As DataRow, ByRef PO_Struct As gtypSoukoHin)
        PO_Struct.Initialize()

        With PI_DataRow
            PO_Struct.SOUKO_CD = CType(.Item("SOUKO_CD"), String)
            PO_Struct.HIN_CD = CType(.Item("HIN_CD"), String)
            PO_Struct.SOUKO_NM = CType(.Item("SOUKO_NM"), String)
            PO_Struct.SOUKO_RM = CType(.Item("SOUKO_RM"), String)
            PO_Struct.HIN_NM = CType(.Item("HIN_NM"), String)
            PO_Struct.HIN_RM = CType(.Item("HIN_RM"), String)
            PO_Struct.HIN_NM2 = CType(.Item("HIN_NM2"), String)
            PO_Struct.SAITEI_ZAI = CType(.Item("SAITEI_ZAI"), Decimal)
            PO_Struct.TEKISEI_ZAI = CType(.Item("TEKISEI_ZAI"), Decimal)
            PO_Struct.SAIDAI_ZAI = CType(.Item("SAIDAI_ZAI"), Decimal)
            ' ST_KAZN_YMD is read back through Com06_99toDD. The write paths pass the same field
            ' through Com06_DDto99.
            PO_Struct.ST_KAZN_YMD = Com06.Com06_99toDD(CType(.Item("ST_KAZN_YMD"), String))
            PO_Struct.ST_KAZN_SUR = CType(.Item("ST_KAZN_SUR"), Decimal)
            PO_Struct.ST_KAZN_JUR = CType(.Item("ST_KAZN_JUR"), Decimal)
            PO_Struct.ST_KAZN_KIN_NUKI = CType(.Item("ST_KAZN_KIN_NUKI"), Decimal)
            PO_Struct.CNTER = CType(.Item("CNTER"), Integer)
        End With
    End Sub
#End Region

#Region "倉庫別商品在庫マスタ更新系処理"
    ''' <summary>
    ''' 倉庫別商品在庫マスタ　更新処理
    ''' </summary>
    ''' <param name="PI_UpdStruct">更新データ</param>
    ''' <param name="PI_CanCommit">True ： 関数内でトランザクション開始、コミットを行う</param>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Public Function FncUpdateSoukoHin(ByRef PI_UpdStruct As gtypSoukoHin,
                                      ByRef PI_CanCommit As Boolean,
                                      ByRef PO_ErrMsg As String,
                                      Optional ByVal PI_UpdRyo As Boolean = True,
                                      Optional ByVal PI_UpdKaisi As Boolean = True) As Integer
        ' Updates one M53_SOUKO_HIN row under optimistic locking. It locks and checks CNTER
        ' through FncLockSoukoHinMyRec, then writes the selected column groups. MNT_YMD, INPMAN
        ' and the counter are always refreshed, and exactly one row must change. No history row is
        ' written for this table.
        Dim CLASS_NAME As String = "FncUpdateSoukoHin"
        Dim result As Com01Def.Com01Err
        Dim InTrans As Boolean = False
        Dim strSQL As String
        Dim FncVal As Integer = Com01Def.FNC_NG
        Dim UpdCnt As Integer
        Dim rtn As Integer

        Try
            PO_ErrMsg = ""

            If PI_CanCommit Then
                '処理開始
                result = m_Com01.BeginTrans()
                If result <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                InTrans = True
            End If

            ' レコードロック
            rtn = FncLockSoukoHinMyRec(PI_UpdStruct.SOUKO_CD, PI_UpdStruct.HIN_CD,
                                       PO_ErrMsg,
                                       PI_UpdStruct.CNTER)
            ' The lock result code is passed through unchanged, as in FncUpdate.
            If rtn <> Com01Def.FNC_OK Then
                FncVal = rtn
                Exit Try
            End If

            ' 更新処理
            strSQL = "UPDATE M53_SOUKO_HIN SET "
            ' The two flags select column groups. For example, PI_UpdRyo False with PI_UpdKaisi
            ' True writes only the start values; both False still updates MNT_YMD, INPMAN and
            ' CNTER, so the SET list is never empty.
            If PI_UpdRyo Then
                strSQL = strSQL & " SAITEI_ZAI = " & PI_UpdStruct.SAITEI_ZAI & ", "
                strSQL = strSQL & " TEKISEI_ZAI = " & PI_UpdStruct.TEKISEI_ZAI & ", "
                strSQL = strSQL & " SAIDAI_ZAI = " & PI_UpdStruct.SAIDAI_ZAI & ", "
            End If
            If PI_UpdKaisi Then
                strSQL = strSQL & " ST_KAZN_YMD = '" & Com06.Com06_ForSql(Com06.Com06_DDto99(PI_UpdStruct.ST_KAZN_YMD), False) & "', "
                strSQL = strSQL & " ST_KAZN_SUR = " & PI_UpdStruct.ST_KAZN_SUR & ", "
                strSQL = strSQL & " ST_KAZN_JUR = " & PI_UpdStruct.ST_KAZN_JUR & ", "
                strSQL = strSQL & " ST_KAZN_KIN_NUKI = " & PI_UpdStruct.ST_KAZN_KIN_NUKI & ", "
            End If
            ' The maintenance time always comes from the server, and the operator from
            ' FK01.gstrInpMan. Values in the struct are ignored for these fields.
            strSQL = strSQL & " MNT_YMD = '" & FK01.gcnnMain.GetSvrTime(False) & "',"
            strSQL = strSQL & " INPMAN = '" & FK01.gstrInpMan & "', "
            strSQL = strSQL & " CNTER = (CNTER + 1) "
            strSQL = strSQL & "WHERE "
            strSQL = strSQL & " SOUKO_CD = '" & Com06.Com06_ForSql(PI_UpdStruct.SOUKO_CD, False) & "' AND "
            strSQL = strSQL & " HIN_CD = '" & Com06.Com06_ForSql(PI_UpdStruct.HIN_CD, False) & "' AND "
            strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            ' RunSql reports the number of changed rows in UpdCnt, which is checked below.
            result = m_Com01.RunSql(strSQL, UpdCnt)
            If result = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、更新処理ができませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(得意先事業所別残高マスタ　倉庫コード[" & PI_UpdStruct.SOUKO_CD & "]、商品コード[" & PI_UpdStruct.HIN_CD & "])"
                FncVal = Com01Def.FNC_NG_LOCK
                Exit Try
            ElseIf result <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "得意先事業所別残高マスタの更新に失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(得意先事業所別残高マスタ　倉庫コード[" & PI_UpdStruct.SOUKO_CD & "]、商品コード[" & PI_UpdStruct.HIN_CD & "])"
                Exit Try
            End If

            ' Zero rows means the warehouse/product pair was not found. The method fails, and the
            ' transaction is rolled back when this method owns it.
            If UpdCnt <> 1 Then
                PO_ErrMsg = "更新データがありませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(得意先事業所別残高マスタ　倉庫コード[" & PI_UpdStruct.SOUKO_CD & "]、商品コード[" & PI_UpdStruct.HIN_CD & "])"
                Exit Try
            End If

            If PI_CanCommit Then
                m_Com01.Commit()
                InTrans = False
            End If

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            If FncVal <> Com01Def.FNC_OK And PI_CanCommit And InTrans = True Then
                m_Com01.RollBack()
                InTrans = False
            End If
        End Try

        Return FncVal
    End Function
#End Region

#Region "倉庫別商品在庫マスタロック系処理"
    ''' <summary>
    ''' 倉庫別商品在庫マスタのロックをする
    ''' </summary>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Public Function FncLockSoukoHinMyRec(ByVal PI_SoukoCd As String,
                                         ByVal PI_HinCd As String,
                                         ByRef PO_ErrMsg As String,
                                         Optional ByVal PI_OldCnter As Integer = -1) As Integer
        ' Locks one M53_SOUKO_HIN row, keyed by warehouse, product and company, and compares its
        ' CNTER with PI_OldCnter. It returns the same codes as FncLockMyRec: FNC_NG_PRCNT,
        ' FNC_NG_DELETE or FNC_NG.
        Dim CLASS_NAME As String = "FncLockSoukoHinMyRec"
        Dim result As Com01Def.Com01Err
        Dim strSQL As String
        Dim ds As DataSet = Nothing
        Dim FncVal As Integer = Com01Def.FNC_NG


        Try
            PO_ErrMsg = ""
            strSQL = "SELECT CNTER FROM M53_SOUKO_HIN WITH (UPDLOCK) "
            strSQL = strSQL & "WHERE "
            strSQL = strSQL & " SOUKO_CD = '" & Com06.Com06_ForSql(PI_SoukoCd, False) & "' AND "
            strSQL = strSQL & " HIN_CD = '" & Com06.Com06_ForSql(PI_HinCd, False) & "' AND "
            strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            ds = New DataSet
            result = m_Com01.ExecuteAdapter(strSQL, ds, "")
            If result = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。"
                PO_ErrMsg = PO_ErrMsg & "(倉庫別商品在庫マスタ　倉庫コード[" & PI_SoukoCd & "]、商品コード[" & PI_HinCd & "])"
                Exit Try
            ElseIf result = Com01Def.Com01Err.Ok Then
                ' -1 skips the counter comparison. Otherwise a stored counter different from the
                ' caller's value returns FNC_NG_PRCNT.
                If PI_OldCnter <> -1 Then
                    If CInt(ds.Tables(0).Rows(0).Item("CNTER")) <> PI_OldCnter Then
                        PO_ErrMsg = "他の端末または他の処理から更新処理が行われています。"
                        PO_ErrMsg = PO_ErrMsg & "(倉庫別商品在庫マスタ　倉庫コード[" & PI_SoukoCd & "]、商品コード[" & PI_HinCd & "])"
                        FncVal = Com01Def.FNC_NG_PRCNT
                        Exit Try
                    End If
                End If
            ElseIf result = Com01Def.Com01Err.Inv Then
                PO_ErrMsg = "他の端末または他の処理により削除されています。"
                PO_ErrMsg = PO_ErrMsg & "(倉庫別商品在庫マスタ　倉庫コード[" & PI_SoukoCd & "]、商品コード[" & PI_HinCd & "])"
                FncVal = Com01Def.FNC_NG_DELETE
                Exit Try
            Else
                PO_ErrMsg = "得意先事業所別残高マスタのロックに失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(倉庫別商品在庫マスタ　倉庫コード[" & PI_SoukoCd & "]、商品コード[" & PI_HinCd & "])"
                Exit Try
            End If

            ds.Dispose()
            ds = Nothing
            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch exp As Exception
            End Try
        End Try
        Return FncVal
    End Function
#End Region

    ''' <summary>
    ''' 読込処理
    ''' </summary>
    ''' <param name="PI_SoukoCd">倉庫コード</param>
    ''' <param name="PO_HinCd">商品コード</param>
    ''' <param name="PO_HinRm_Nm2">商品略名</param>
    ''' <param name="PO_ErrMsg">エラー時メッセージ</param>
    Public Function GetHin_NotSoukoRegist(ByVal PI_SoukoCd As String,
                                          ByVal PI_HinCdFr As String,
                                          ByVal PI_HInCdTo As String,
                                          ByRef PO_HinCd As List(Of String),
                                          ByRef PO_HinRm_Nm2 As List(Of String),
                                          ByRef PO_ErrMsg As String) As Integer
        ' Lists the in-use products (SIYO_KBN = 1) of the company that have no M53_SOUKO_HIN row
        ' yet for warehouse PI_SoukoCd, optionally limited to a code range. The results are two
        ' lists filled in parallel. No ORDER BY is added, so the row order is whatever the server
        ' returns.
        Dim CLASS_NAME As String = "GetHin_NotSoukoRegist"
        Dim strSQL As String
        Dim result As Com01Def.Com01Err
        Dim ds As DataSet = Nothing
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""
            If PO_HinCd Is Nothing Then
                PO_ErrMsg = "商品コードを設定するリストがNothingです"
                Exit Try
            End If
            If PO_HinRm_Nm2 Is Nothing Then
                PO_ErrMsg = "商品略名を設定するリストがNothingです"
                Exit Try
            End If
            PO_HinCd.Clear()
            PO_HinRm_Nm2.Clear()

            strSQL = "SELECT HIN_CD, HIN_RM, HIN_NM2 FROM M52_HIN "
            strSQL = strSQL & "WHERE "

            ' The range bounds are checked after Trim, so an all-blank bound adds no condition. A
            ' bound that is not blank is used untrimmed.
            If PI_HinCdFr.Trim <> "" Then
                strSQL = strSQL & " HIN_CD >='" & Com06.Com06_ForSql(PI_HinCdFr, False) & "' AND "
            End If

            If PI_HInCdTo.Trim <> "" Then
                strSQL = strSQL & " HIN_CD <='" & Com06.Com06_ForSql(PI_HInCdTo, False) & "' AND "
            End If

            strSQL = strSQL & " KAISYA_CD = '" & FK01.gstrKaiCd & "' AND "
            strSQL = strSQL & " SIYO_KBN = 1 AND "
            ' NOT IN removes every product that already has a row for this warehouse in the
            ' current company.
            strSQL = strSQL & " HIN_CD NOT IN ("
            strSQL = strSQL & "  SELECT HIN_CD FROM M53_SOUKO_HIN WHERE "
            strSQL = strSQL & "  SOUKO_CD = '" & Com06.Com06_ForSql(PI_SoukoCd, False) & "' AND "
            strSQL = strSQL & "  KAISYA_CD = '" & FK01.gstrKaiCd & "') "

            ds = New DataSet
            result = m_Com01.ExecuteAdapter(strSQL, ds, "")
            If result < 0 Then
                PO_ErrMsg = "商品マスタ、倉庫別商品在庫マスタの読み込みに失敗しました。"
                Exit Try
            End If

            If result = Com01Def.Com01Err.Inv Then
                FncVal = Com01Def.FNC_INV
                ds.Dispose()
                ds = Nothing
                Exit Try
            End If

            With ds.Tables(0)
                For i As Integer = 0 To .Rows.Count - 1
                    PO_HinCd.Add(CType(.Rows(i).Item("HIN_CD"), String))
                    ' The display text joins the short name and the second name with one space.
                    ' For example, HIN_RM "Bolt" and HIN_NM2 "M6" give "Bolt M6", at the same
                    ' index as the code in PO_HinCd.
                    PO_HinRm_Nm2.Add(CType(.Rows(i).Item("HIN_RM"), String) & " " & CType(.Rows(i).Item("HIN_NM2"), String))
                Next
            End With


            ds.Dispose()
            ds = Nothing

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            Try
                If ds IsNot Nothing Then
                    ds.Dispose()
                End If
            Catch exp As Exception
            End Try
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' 倉庫別商品在庫マスタ　追加処理
    ''' </summary>
    ''' <param name="PI_AddStruct">追加データ</param>
    ''' <param name="PI_CanCommit">True ： 関数内でトランザクション開始、コミットを行う</param>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Public Function FncInsertSoukoHin(ByRef PI_AddStruct As gtypSoukoHin,
                                      ByRef PI_CanCommit As Boolean,
                                      ByRef PO_ErrMsg As String) As Integer
        ' Inserts one M53_SOUKO_HIN row from the struct, stamped with server times, the current
        ' operator and CNTER 0. The transaction handling and the result codes follow FncInsert.
        Dim CLASS_NAME As String = "FncInsertSoukoHin"
        Dim result As Com01Def.Com01Err
        Dim InTrans As Boolean = False
        Dim strSQL As String
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""
            If PI_CanCommit Then
                '処理開始
                result = m_Com01.BeginTrans()
                If result <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                InTrans = True
            End If

            strSQL = ""
            strSQL = "INSERT INTO M53_SOUKO_HIN ("
            strSQL = strSQL & " KAISYA_CD, "
            strSQL = strSQL & " SOUKO_CD, "
            strSQL = strSQL & " HIN_CD, "
            strSQL = strSQL & " SAITEI_ZAI, "
            strSQL = strSQL & " TEKISEI_ZAI, "
            strSQL = strSQL & " SAIDAI_ZAI, "
            strSQL = strSQL & " ST_KAZN_YMD, "
            strSQL = strSQL & " ST_KAZN_SUR, "
            strSQL = strSQL & " ST_KAZN_JUR, "
            strSQL = strSQL & " ST_KAZN_KIN_NUKI, "
            strSQL = strSQL & " TRK_YMD, "
            strSQL = strSQL & " MNT_YMD, "
            strSQL = strSQL & " INPMAN, "
            strSQL = strSQL & " CNTER "
            strSQL = strSQL & ") VALUES ("
            strSQL = strSQL & "'" & FK01.gstrKaiCd & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.SOUKO_CD, False) & "', "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(PI_AddStruct.HIN_CD, False) & "', "
            strSQL = strSQL & PI_AddStruct.SAITEI_ZAI & ", "
            strSQL = strSQL & PI_AddStruct.TEKISEI_ZAI & ", "
            strSQL = strSQL & PI_AddStruct.SAIDAI_ZAI & ", "
            strSQL = strSQL & "'" & Com06.Com06_ForSql(Com06.Com06_DDto99(PI_AddStruct.ST_KAZN_YMD), False) & "', "
            strSQL = strSQL & PI_AddStruct.ST_KAZN_SUR & ", "
            strSQL = strSQL & PI_AddStruct.ST_KAZN_JUR & ", "
            strSQL = strSQL & PI_AddStruct.ST_KAZN_KIN_NUKI & ", "
            ' TRK_YMD and MNT_YMD both take the server time; struct values are not used for these
            ' columns.
            strSQL = strSQL & " '" & FK01.gcnnMain.GetSvrTime(False) & "',"
            strSQL = strSQL & " '" & FK01.gcnnMain.GetSvrTime(False) & "',"
            strSQL = strSQL & "'" & FK01.gstrInpMan & "', "
            ' A new row starts at counter 0, the value FncLockSoukoHinMyRec expects on the first
            ' update.
            strSQL = strSQL & "0 "
            strSQL = strSQL & ") "

            result = m_Com01.RunSql(strSQL)
            If result = Com01Def.Com01Err.PrKeyErr Then
                PO_ErrMsg = "他の端末または他の処理で同じ主キーをもつデータが登録されたため登録できませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(倉庫別商品在庫マスタ　倉庫コード[" & PI_AddStruct.SOUKO_CD & "]、商品コード[" & PI_AddStruct.HIN_CD & "])"
                FncVal = Com01Def.FNC_NG_PRKEY
                Exit Try
            ElseIf result = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、追加処理ができませんでした。"
                PO_ErrMsg = PO_ErrMsg & "(倉庫別商品在庫マスタ　倉庫コード[" & PI_AddStruct.SOUKO_CD & "]、商品コード[" & PI_AddStruct.HIN_CD & "])"
                FncVal = Com01Def.FNC_NG_LOCK
                Exit Try
            ElseIf result <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "商品マスタの追加に失敗しました。"
                PO_ErrMsg = PO_ErrMsg & "(倉庫別商品在庫マスタ　倉庫コード[" & PI_AddStruct.SOUKO_CD & "]、商品コード[" & PI_AddStruct.HIN_CD & "])"
                Exit Try
            End If

            If PI_CanCommit Then
                m_Com01.Commit()
                InTrans = False
            End If

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            If FncVal <> Com01Def.FNC_OK And PI_CanCommit And InTrans = True Then
                m_Com01.RollBack()
                InTrans = False
            End If
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' 倉庫別商品在庫マスタ　追加処理
    ''' </summary>
    ''' <param name="PI_HinCd">商品コード</param>
    ''' <param name="PI_SoukoCd">倉庫コード</param>
    ''' <param name="PI_CanCommit">True ： 関数内でトランザクション開始、コミットを行う</param>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Public Function FncInsertSoukoHin(ByRef PI_HinCd As String,
                                      ByRef PI_SoukoCd As String,
                                      ByRef PI_CanCommit As Boolean,
                                      ByRef PO_ErrMsg As String) As Integer
        ' Convenience overload used by FncInsert. It builds an Initialize-d gtypSoukoHin holding
        ' only the product and warehouse codes, so stock levels and start values are all zero, and
        ' passes PI_CanCommit through unchanged.
        Dim CLASS_NAME As String = "FncInsertSoukoHin"
        Dim ZAI As gtypSoukoHin
        ZAI = New gtypSoukoHin
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""
            ZAI.Initialize()

            ZAI.HIN_CD = PI_HinCd
            ZAI.SOUKO_CD = PI_SoukoCd

            ' Any negative result from the struct overload returns FNC_NG. The message that
            ' overload set in PO_ErrMsg is kept.
            If FncInsertSoukoHin(ZAI, PI_CanCommit, PO_ErrMsg) < 0 Then
                Exit Try
            End If

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' 大文字・小文字違いのコードの登録チェック
    ''' </summary>
    ''' <param name="PI_Cd">登録しようとする商品コード</param>
    ''' <returns>0:なし  -100:大文字・小文字だけが違うコードが登録済み  それ以外:異常</returns>
    Public Function CheckCd_Lower(ByVal PI_Cd As String,
                                  ByRef PO_ErrMsg As String) As Integer
        ' Returns FNC_OK when no stored code, or only the exact same code, matches PI_Cd ignoring
        ' case. It returns -100 at the first code that differs only in case. For example, a stored
        ' "AB1" against PI_Cd "ab1" gives -100.
        Dim ds As DataSet = Nothing
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""
            ' The server may compare codes without regard to case, so the codes that match in
            ' upper case are read and compared here exactly.
            ds = New DataSet
            Dim result As Com01Def.Com01Err = m_Com01.ExecuteAdapter(
                "SELECT HIN_CD FROM M52_HIN WHERE UPPER(HIN_CD) = UPPER(@HIN_CD) AND KAISYA_CD = @KAISYA_CD", ds, "",
                New SqlParameter("@HIN_CD", PI_Cd), New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd))
            If result < 0 Then
                PO_ErrMsg = "商品マスタの読み込みに失敗しました。"
                Exit Try
            End If
            ' FNC_OK is set before the loop, so an empty result, or one holding only exact
            ' matches, counts as "no conflict".
            FncVal = Com01Def.FNC_OK
            For Each row As DataRow In ds.Tables(0).Rows
                ' An ordinal comparison separates "AB1" from "ab1", which the UPPER comparison in
                ' the SQL treated as equal.
                If Not String.Equals(CStr(row("HIN_CD")), PI_Cd, StringComparison.Ordinal) Then
                    PO_ErrMsg = "大文字・小文字違いの同じコードが登録済みです。(商品コード[" & CStr(row("HIN_CD")) & "])"
                    FncVal = -100
                    Exit For
                End If
            Next

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        Finally
            If ds IsNot Nothing Then
                ds.Dispose()
            End If
        End Try
        Return FncVal
    End Function

    ''' <summary>
    ''' 備考2、備考3（追加・更新の @BIKOU2、@BIKOU3）
    ''' </summary>
    Private Function BikouParams(ByRef PI_Struct As gtypHin) As SqlParameter()
        ' If(x, "") turns a Nothing remark into an empty string, so the @BIKOU2 and @BIKOU3
        ' placeholders in FncInsert and FncUpdate always have a value.
        Return New SqlParameter() {New SqlParameter("@BIKOU2", If(PI_Struct.BIKOU2, "")),
                                   New SqlParameter("@BIKOU3", If(PI_Struct.BIKOU3, ""))}
    End Function

    ''' <summary>
    ''' 項目チェック
    ''' 主に各区分フラグに伴う必須項目を整理する
    ''' </summary>
    ''' <param name="PI_Struct">チェック対象データ</param>
    ''' <returns>0:正常  0:正常 以外:異常</returns>
    Public Function StructCheck(ByRef PI_Struct As gtypHin,
                                ByRef PO_ErrMsg As String) As Integer
        ' Normalizes rather than rejects. It changes the ByRef struct in place and returns FNC_OK
        ' unless an exception occurs. FncInsert and FncUpdate call it first, so its changes reach
        ' both the SQL and the caller's variable.
        Dim CLASS_NAME As String = "StructCheck"
        Dim FncVal As Integer = Com01Def.FNC_NG

        Try
            PO_ErrMsg = ""

            ' 通貨コード未入力の場合は標準通貨円に
            If PI_Struct.TUKA_CD = "" Then
                PI_Struct.TUKA_CD = "JPY"
            End If

            ' 消耗品なら在庫管理なし、倉庫コードもなし
            ' そうでなければ部門経費関連はすべてなし
            If PI_Struct.SYOKEIHI_FL = 1 Then
                ' Example: SYOKEIHI_FL 1 with SOUKO_CD "W01" becomes NotNeed with an empty
                ' warehouse. FncInsert then skips creating the M53_SOUKO_HIN row, because its
                ' condition needs both Need and a warehouse code.
                PI_Struct.ZAIKO_YOUHI = genmZaikoYouhi.NotNeed
                PI_Struct.SOUKO_CD = ""
            Else
                ' For any SYOKEIHI_FL other than 1, all three account-code groups are cleared,
                ' including the sub-account flags.
                PI_Struct.BUGYO_KARI_KMK = ""
                PI_Struct.BUGYO_KARI_HJO_FL = 0
                PI_Struct.BUGYO_KARI_HJO = ""
                PI_Struct.YAYOI_KARI_KMK = ""
                PI_Struct.YAYOI_KARI_HJO_FL = 0
                PI_Struct.YAYOI_KARI_HJO = ""
                PI_Struct.DAIJIN_KARI_KMK = ""
                PI_Struct.DAIJIN_KARI_HJO_FL = 0
                PI_Struct.DAIJIN_KARI_HJO = ""
            End If

            FncVal = Com01Def.FNC_OK

        Catch exp As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = exp.Message + vbCrLf + vbCrLf + st.GetMethod().ReflectedType.ToString + vbCrLf + st.GetMethod().Name
        End Try
        Return FncVal
    End Function

#Region "列挙体"
    ''' <summary>
    ''' In these search enums, All = -1 means "no condition" in FncMakeSqlRead. Every other member
    ''' is written into the SQL as its integer value.
    ''' </summary>
    Public Enum enmFindLotFl
        All = -1
        Normal = 0
        Lot = 1

    End Enum
    Public Enum enmFindSyokeihiKbn
        All = -1
        Normal = 0
        Syokeihi = 1

    End Enum
    Public Enum enmFindJurHissuFl
        All = -1
        NotNeed = 0
        Need = 1

    End Enum
    Public Enum enmFindZaikoYouhi
        All = -1
        NotNeed = 0
        Need = 1

    End Enum
    Public Enum enmFindKakerituYouhi
        All = -1
        NotNeed = 0
        Need = 1

    End Enum
    ''' <summary>
    ''' The values are not consecutive. FncMakeSqlRead uses CInt, so each member is compared as the
    ''' number assigned here.
    ''' </summary>
    Public Enum enmFindTanaHou
        All = -1
        StandardCost = 0
        LastSir = 1
        MovingAvg = 2
        SoukoMovingAvg = 12
        ZaikoTnk = 3
    End Enum
    Public Enum enmFindGenkaHou
        All = -1
        StandardCost = 0
        LastSir = 1
        MovingAvg = 2
        SoukoMovingAvg = 12
    End Enum
    Public Enum enmFindYoteiSurYouhi
        All = -1
        NotNeed = 0
        Need = 1

    End Enum
    ''' <summary>
    ''' Bit flags combined in gtypSearch.KouseiFl. FncMakeSqlRead tests each bit and turns it into
    ''' one KOUSEI_FL value (1 to 0, 2 to 1, 4 to 2), and a KouseiFl of 0 applies no filter.
    ''' </summary>
    Public Enum enmFindKouseiFl

        Nasi = 1
        KanseiHin = 2
        SetHin = 4

    End Enum
    Public Enum enmFindTankaFl
        All = -1
        parSur = 0
        parCase = 1

    End Enum

#End Region

#Region "構造体"
    ''' <summary>
    ''' One product as read by SetToStruct or written by FncInsert and FncUpdate. Fields ending in
    ''' _RM or _NM that come from joined masters are read-only display values, since no write
    ''' statement here uses them.
    ''' </summary>
    Public Structure gtypHin
        Public CD As String
        Public KM As String
        Public NM1 As String
        Public NM2 As String
        Public RM As String
        Public JIGYOU_CD As String
        Public JIGYOU_RM As String
        Public SOUKO_CD As String
        Public SOUKO_RM As String
        Public LOT_FL As genmLotFl
        Public HIN_BNR_CD1 As String
        Public HIN_BNR_NM1 As String
        Public HIN_BNR_CD2 As String
        Public HIN_BNR_NM2 As String
        Public HIN_BNR_CD3 As String
        Public HIN_BNR_NM3 As String
        Public HIN_BNR_CD4 As String
        Public HIN_BNR_NM4 As String
        Public HIN_BNR_CD5 As String
        Public HIN_BNR_NM5 As String
        Public HIN_BNR_CD6 As String
        Public HIN_BNR_NM6 As String
        Public TUKA_CD As String
        Public SYOKEIHI_FL As Integer
        Public BUGYO_KARI_KMK As String
        Public BUGYO_KARI_HJO_FL As Integer
        Public BUGYO_KARI_HJO As String
        Public YAYOI_KARI_KMK As String
        Public YAYOI_KARI_HJO_FL As Integer
        Public YAYOI_KARI_HJO As String
        Public DAIJIN_KARI_KMK As String
        Public DAIJIN_KARI_HJO_FL As Integer
        Public DAIJIN_KARI_HJO As String
        Public JUR_HISSU_FL As genmJurHissuFl
        Public ZAIKO_YOUHI As genmZaikoYouhi
        Public KAKERITU_YOUHI As genmKakerituYouhi
        Public HIN_SYU_CD_HTU As String
        Public HIN_SYU_RM_HTU As String
        Public HIN_SYU_CD_SIR As String
        Public HIN_SYU_RM_SIR As String
        Public HIN_SYU_CD_JYU As String
        Public HIN_SYU_RM_JYU As String
        Public HIN_SYU_CD_URI As String
        Public HIN_SYU_RM_URI As String
        Public HIN_SYU_CD_NSK As String
        Public HIN_SYU_RM_NSK As String
        Public HIN_SYU_CD_PRD As String
        Public HIN_SYU_RM_PRD As String
        Public KOUSEI_FL As genmKouseiFl
        Public HIN_KBN1 As String
        Public HIN_KBN2 As String
        Public HIN_KBN3 As String
        Public HIN_KBN4 As String
        Public HIN_KBN5 As String
        Public KAZEI_URICD As String
        Public KAZEI_URIRM As String
        Public KAZEI_SIRCD As String
        Public KAZEI_SIRRM As String
        Public TANA_HOU As genmTanaHou
        Public GENKA_HOU As genmGenkaHou
        Public YOTEI_SUR_YOUHI As genmYoteiSurYouhi
        Public YOTEI_SUR As Decimal
        Public HGEN_TNK_NUKI As Decimal
        Public HGEN_TNK_KOMI As Decimal
        Public HGEN_CASE_TNK_NUKI As Decimal
        Public HGEN_CASE_TNK_KOMI As Decimal
        Public HGEN_JUR_TNK_NUKI As Decimal
        Public HGEN_JUR_TNK_KOMI As Decimal
        Public HSIR_TNK_NUKI As Decimal
        Public HSIR_TNK_KOMI As Decimal
        Public ZAIKO_TNK_NUKI As Decimal
        Public ZAIKO_TNK_KOMI As Decimal
        Public HURI_TNK_NUKI As Decimal
        Public HURI_TNK_KOMI As Decimal
        Public HURI_CASE_TNK_NUKI As Decimal
        Public HURI_CASE_TNK_KOMI As Decimal
        Public HURI_JUR_TNK_NUKI As Decimal
        Public HURI_JUR_TNK_KOMI As Decimal
        Public URI_TNK1_NUKI As Decimal
        Public URI_TNK1_KOMI As Decimal
        Public URI_TNK2_NUKI As Decimal
        Public URI_TNK2_KOMI As Decimal
        Public URI_TNK3_NUKI As Decimal
        Public URI_TNK3_KOMI As Decimal
        Public URI_TNK4_NUKI As Decimal
        Public URI_TNK4_KOMI As Decimal
        Public URI_JUR_TNK1_NUKI As Decimal
        Public URI_JUR_TNK1_KOMI As Decimal
        Public URI_JUR_TNK2_NUKI As Decimal
        Public URI_JUR_TNK2_KOMI As Decimal
        Public URI_JUR_TNK3_NUKI As Decimal
        Public URI_JUR_TNK3_KOMI As Decimal
        Public URI_JUR_TNK4_NUKI As Decimal
        Public URI_JUR_TNK4_KOMI As Decimal
        Public TANI_NM As String
        Public TOKSK_CD As String
        Public TOKSK_RM As String
        Public SIRSK_CD As String
        Public SIRSK_RM As String
        Public HATU_LOTTO As Decimal
        Public LEAD_TIME As Integer
        Public TANKA_FL As genmTankaFl
        Public HIRI_SUR As Decimal
        Public TANI_JUR As Decimal
        Public JUR_TANI_NM As String
        Public CASE_TANI_NM As String
        Public KNG_HSU_FL As genmKngHsuFl
        Public BIKOU As String
        Public BIKOU2 As String
        Public BIKOU3 As String
        Public SIYO_KBN As genmSiyoKbn
        Public HINDO As String
        ''' <summary>
        ''' Filled only by GetHinWithSouko, which adds one warehouse code and name per row; indexes
        ''' in the two lists correspond. As reference-type fields, they are shared between copies of
        ''' the struct.
        ''' </summary>
        Public TrkSoukoCd As List(Of String)
        Public TrkSoukoRm As List(Of String)
        Public TRK_YMD As String
        Public MNT_YMD As String
        Public INPMAN As String
        Public INPMAN_RM As String
        ''' <summary>
        ''' Version counter used for optimistic locking. Initialize sets -1, so a struct that was
        ''' never read skips the counter check in FncLockMyRec.
        ''' </summary>
        Public CNTER As Integer
        Public denCount As Integer
        Public KousinSiji As defKousin

        ''' <summary>
        ''' Sets the defaults for a new product: currency JPY, stock managed, standard cost, usage
        ''' on, CNTER -1. It also creates new empty warehouse lists, so an Initialize-d copy never
        ''' shares lists with an earlier one.
        ''' </summary>
        Public Sub Initialize()
            CD = ""
            KM = ""
            NM1 = ""
            NM2 = ""
            RM = ""
            JIGYOU_CD = ""
            JIGYOU_RM = ""
            SOUKO_CD = ""
            SOUKO_RM = ""
            LOT_FL = genmLotFl.Normal
            HIN_BNR_CD1 = ""
            HIN_BNR_NM1 = ""
            HIN_BNR_CD2 = ""
            HIN_BNR_NM2 = ""
            HIN_BNR_CD3 = ""
            HIN_BNR_NM3 = ""
            HIN_BNR_CD4 = ""
            HIN_BNR_NM4 = ""
            HIN_BNR_CD5 = ""
            HIN_BNR_NM5 = ""
            HIN_BNR_CD6 = ""
            HIN_BNR_NM6 = ""
            TUKA_CD = "JPY"
            SYOKEIHI_FL = 0
            BUGYO_KARI_KMK = ""
            BUGYO_KARI_HJO_FL = 0
            BUGYO_KARI_HJO = ""
            YAYOI_KARI_KMK = ""
            YAYOI_KARI_HJO_FL = 0
            YAYOI_KARI_HJO = ""
            DAIJIN_KARI_KMK = ""
            DAIJIN_KARI_HJO_FL = 0
            DAIJIN_KARI_HJO = ""
            JUR_HISSU_FL = genmJurHissuFl.NotNeed
            ZAIKO_YOUHI = genmZaikoYouhi.Need
            KAKERITU_YOUHI = genmKakerituYouhi.Need
            HIN_SYU_CD_HTU = ""
            HIN_SYU_RM_HTU = ""
            HIN_SYU_CD_SIR = ""
            HIN_SYU_RM_SIR = ""
            HIN_SYU_CD_JYU = ""
            HIN_SYU_RM_JYU = ""
            HIN_SYU_CD_URI = ""
            HIN_SYU_RM_URI = ""
            HIN_SYU_CD_NSK = ""
            HIN_SYU_RM_NSK = ""
            HIN_SYU_CD_PRD = ""
            HIN_SYU_RM_PRD = ""
            KOUSEI_FL = genmKouseiFl.Nasi
            HIN_KBN1 = ""
            HIN_KBN2 = ""
            HIN_KBN3 = ""
            HIN_KBN4 = ""
            HIN_KBN5 = ""
            KAZEI_URICD = ""
            KAZEI_URIRM = ""
            KAZEI_SIRCD = ""
            KAZEI_SIRRM = ""
            TANA_HOU = genmTanaHou.StandardCost
            GENKA_HOU = genmGenkaHou.StandardCost
            YOTEI_SUR_YOUHI = genmYoteiSurYouhi.NotNeed
            YOTEI_SUR = 0
            HGEN_TNK_NUKI = 0
            HGEN_TNK_KOMI = 0
            HGEN_CASE_TNK_NUKI = 0
            HGEN_CASE_TNK_KOMI = 0
            HGEN_JUR_TNK_NUKI = 0
            HGEN_JUR_TNK_KOMI = 0
            HSIR_TNK_NUKI = 0
            HSIR_TNK_KOMI = 0
            ZAIKO_TNK_NUKI = 0
            ZAIKO_TNK_KOMI = 0
            HURI_TNK_NUKI = 0
            HURI_TNK_KOMI = 0
            HURI_CASE_TNK_NUKI = 0
            HURI_CASE_TNK_KOMI = 0
            HURI_JUR_TNK_NUKI = 0
            HURI_JUR_TNK_KOMI = 0
            URI_TNK1_NUKI = 0
            URI_TNK1_KOMI = 0
            URI_TNK2_NUKI = 0
            URI_TNK2_KOMI = 0
            URI_TNK3_NUKI = 0
            URI_TNK3_KOMI = 0
            URI_TNK4_NUKI = 0
            URI_TNK4_KOMI = 0
            URI_JUR_TNK1_NUKI = 0
            URI_JUR_TNK1_KOMI = 0
            URI_JUR_TNK2_NUKI = 0
            URI_JUR_TNK2_KOMI = 0
            URI_JUR_TNK3_NUKI = 0
            URI_JUR_TNK3_KOMI = 0
            URI_JUR_TNK4_NUKI = 0
            URI_JUR_TNK4_KOMI = 0
            TANI_NM = ""
            TOKSK_CD = ""
            TOKSK_RM = ""
            SIRSK_CD = ""
            SIRSK_RM = ""
            HATU_LOTTO = 0
            LEAD_TIME = 0
            TANKA_FL = genmTankaFl.parSur
            HIRI_SUR = 0
            TANI_JUR = 0
            JUR_TANI_NM = ""
            CASE_TANI_NM = ""
            KNG_HSU_FL = genmKngHsuFl.Down
            BIKOU = ""
            BIKOU2 = ""
            BIKOU3 = ""
            SIYO_KBN = genmSiyoKbn.SiyoOn
            HINDO = ""
            TrkSoukoCd = New List(Of String)
            TrkSoukoRm = New List(Of String)
            TRK_YMD = ""
            MNT_YMD = ""
            INPMAN = ""
            INPMAN_RM = ""
            CNTER = -1
            denCount = 0
            KousinSiji = defKousin.Skip
        End Sub
    End Structure

    ''' <summary>
    ''' Search conditions for FncMakeSqlRead, held in m_Joken. Empty strings, All = -1, KouseiFl 0
    ''' and Cnter -1 each mean "no condition", which is what Initialize sets.
    ''' </summary>
    Public Structure gtypSearch
        Public Cd1 As String
        Public Cd2 As String
        Public Cd_Not As String
        Public Cd_Like As String
        Public Km_Like As String
        Public Nm_Like As String
        Public Rm_Like As String
        Public JigyouCd As String
        Public SoukoCd As String
        Public LotFl As enmFindLotFl
        Public HinBnrCd1 As String
        Public HinBnrCd2 As String
        Public HinBnrCd3 As String
        Public HinBnrCd4 As String
        Public HinBnrCd5 As String
        Public HinBnrCd6 As String
        Public TukaCd As String
        Public SyokeihiFl As enmFindSyokeihiKbn
        Public BugyoKariKmk As String
        Public BugyoKariHjo As String
        Public YayoiKariKmk As String
        Public YayoiKariHjo As String
        Public DaijinKariKmk As String
        Public DaijinKariHjo As String
        Public JurHissuFl As enmFindJurHissuFl
        Public ZaikoYouhi As enmFindZaikoYouhi
        Public KakerituYouhi As enmFindKakerituYouhi
        Public HinSyuCdHtu As String
        Public HinSyuCdSir As String
        Public HinSyuCdJyu As String
        Public HinSyuCdUri As String
        Public HinSyuCdNsk As String
        Public HinSyuCdPrd As String
        ''' <summary>
        ''' Bit set of enmFindKouseiFl values, stored as Integer so several flags can be combined.
        ''' </summary>
        Public KouseiFl As Integer
        Public HinKbn1 As String
        Public HinKbn2 As String
        Public HinKbn3 As String
        Public HinKbn4 As String
        Public HinKbn5 As String
        Public TanaHou As enmFindTanaHou
        Public GenkaHou As enmFindGenkaHou
        Public YoteiSurYouhi As enmFindYoteiSurYouhi
        Public TokskCd As String
        Public SirskCd As String
        Public TankaFl As enmFindTankaFl
        Public SiyoKbn As defFindSiyoKbn
        Public Hindo As String
        Public TrkSouko As String
        Public TrkDate1 As String
        Public TrkDate2 As String
        Public MntDate1 As String
        Public MntDate2 As String
        Public Inpman As String
        ''' <summary>
        ''' -1 means any counter value; any other value must match CNTER exactly.
        ''' </summary>
        Public Cnter As Integer
        ''' <summary>
        ''' 0 gives ascending product codes; any other value gives descending codes.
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
            JigyouCd = ""
            SoukoCd = ""
            LotFl = enmFindLotFl.All
            HinBnrCd1 = ""
            HinBnrCd2 = ""
            HinBnrCd3 = ""
            HinBnrCd4 = ""
            HinBnrCd5 = ""
            HinBnrCd6 = ""
            TukaCd = ""
            SyokeihiFl = enmFindSyokeihiKbn.All
            BugyoKariKmk = ""
            BugyoKariHjo = ""
            YayoiKariKmk = ""
            YayoiKariHjo = ""
            DaijinKariKmk = ""
            DaijinKariHjo = ""
            JurHissuFl = enmFindJurHissuFl.All
            ZaikoYouhi = enmFindZaikoYouhi.All
            KakerituYouhi = enmFindKakerituYouhi.All
            HinSyuCdHtu = ""
            HinSyuCdSir = ""
            HinSyuCdJyu = ""
            HinSyuCdUri = ""
            HinSyuCdNsk = ""
            HinSyuCdPrd = ""
            KouseiFl = 0
            HinKbn1 = ""
            HinKbn2 = ""
            HinKbn3 = ""
            HinKbn4 = ""
            HinKbn5 = ""
            TanaHou = enmFindTanaHou.All
            GenkaHou = enmFindGenkaHou.All
            YoteiSurYouhi = enmFindYoteiSurYouhi.All
            TokskCd = ""
            SirskCd = ""
            TankaFl = enmFindTankaFl.All
            SiyoKbn = defFindSiyoKbn.All
            Hindo = ""
            TrkSouko = ""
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
    ''' One warehouse stock row as read by SetToStructSoukoHin and written by FncInsertSoukoHin and
    ''' FncUpdateSoukoHin. SOUKO_CD and HIN_CD together with the company code identify the row.
    ''' </summary>
    Public Structure gtypSoukoHin
        Public SOUKO_CD As String
        Public HIN_CD As String
        Public SOUKO_NM As String
        Public SOUKO_RM As String
        Public HIN_NM As String
        Public HIN_RM As String
        Public HIN_NM2 As String
        Public SAITEI_ZAI As Decimal
        Public TEKISEI_ZAI As Decimal
        Public SAIDAI_ZAI As Decimal
        Public ST_KAZN_YMD As String
        Public ST_KAZN_SUR As Decimal
        Public ST_KAZN_JUR As Decimal
        Public ST_KAZN_KIN_NUKI As Decimal
        Public CNTER As Integer

        Public Sub Initialize()
            SOUKO_CD = ""
            HIN_CD = ""
            SOUKO_NM = ""
            SOUKO_RM = ""
            HIN_NM = ""
            HIN_RM = ""
            HIN_NM2 = ""
            SAITEI_ZAI = 0
            TEKISEI_ZAI = 0
            SAIDAI_ZAI = 0
            ST_KAZN_YMD = ""
            ST_KAZN_SUR = 0
            ST_KAZN_JUR = 0
            ST_KAZN_KIN_NUKI = 0
            ' -1 marks a struct that was not read from the table, so FncLockSoukoHinMyRec skips
            ' its counter check.
            CNTER = -1
        End Sub
    End Structure

#End Region

End Class

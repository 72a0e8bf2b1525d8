' Reads and maintains a supplier-specific product unit price table (M55_SIRSK_HIN_TNK), joined
' with the product, supplier, product-class and tax-class masters. Callers set the search
' conditions in m_Joken and the rate, price-type and rounding fields before reading, because
' FncMakeSqlRead and SetToStruct read that shared state instead of parameters. Reads either fill a
' list of gtypSirskTnk with scaled and rounded prices, or fill a caller's DataSet with the raw
' columns. FncInsert, FncUpdate and FncDelete send SQL through m_Com01 and, when asked, open,
' commit and roll back their own transaction. FncUpdate calls FncLockMyRec first, which row-locks
' the record and compares its CNTER counter before the update increments it.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Globalization
Imports FK_KrHBKZ

Public Class CLS_M55_SirskTnk
#Region "仕入先別商品単価クラス"
    Private Const C_CLASS_NAME As String = "CLS_M55_001" '自身のクラス名（メッセージボックス用）

#Region "外部インスタンス"
    ''' <summary>共通クラスインスタンス</summary>
    Public m_Com01 As Com01
#End Region

#Region "シート操作情報"
    ''' <summary>
    ''' Search conditions read by FncMakeSqlRead and SetToStruct; Initialize must run before use,
    ''' because a default structure holds Nothing strings, which the "&lt;&gt; """ tests in
    ''' FncMakeSqlRead do not treat as empty.
    ''' </summary>
    Public Structure gtypSearch
        Dim SirskCd As String           '仕入先コード
        Dim HinCd1 As String            '開始商品コード
        Dim HinCd2 As String            '終了商品コード
        Dim TankaFl As FKDef.genmTankaFl            '変更単価区分
        ''' <summary>
        ''' When True, FncMakeSqlRead unions products with no price row for this supplier into the
        ''' result, so SirskCd is then always used as a filter and as the literal supplier code of
        ''' those rows.
        ''' </summary>
        Dim AllHin As Boolean
        ''' <summary>
        ''' When False, SetToStruct uses a rate of 100, so the standard prices are copied unscaled.
        ''' </summary>
        Dim UseKakeRate As Boolean      '掛率を使用する
        Dim HinSiyoKbn As MstDef.defFindSiyoKbn            '使用区分（0:すべて、1:使用、2:未使用）
        ''' <summary>
        ''' Values 0 to 3 choose the sort key that follows the supplier code in both query forms.
        ''' </summary>
        Dim Junjo As Integer            '0:商品コード昇順,1:商品カナ昇順,2:登録日昇順,3:商品分類・商品コード昇順
        ''' <summary>
        ''' Defaults: no supplier or product range, all products not added, rate used, sort by
        ''' product code.
        ''' </summary>
        Public Sub Initialize()
            SirskCd = ""
            Me.HinCd1 = ""
            Me.HinCd2 = ""
            TankaFl = FKDef.genmTankaFl.parSur
            Me.AllHin = False
            UseKakeRate = True
            HinSiyoKbn = MstDef.defFindSiyoKbn.All
            Junjo = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Shared search state; GetOneSirskTnk overwrites it, so a caller's earlier conditions are lost
    ''' after that call.
    ''' </summary>
    Public m_Joken As gtypSearch
#End Region

#Region "仕入先別商品単価データクラス"
    ''' <summary>仕入先別商品単価データクラス</summary>
    Public Structure gtypSirskTnk
        Dim SIRSK_CD As String              '仕入先コード
        Dim HIN_CD As String                '商品コード
        Dim TANKA_FL As FKDef.genmTankaFl                 '単価区分
        ''' <summary>
        ''' Unlike the standard and selling prices, SetToStruct copies the stored purchase prices as
        ''' read, without rate scaling or rounding.
        ''' </summary>
        Dim SIR_TNK_NUKI As Decimal         '仕入単価（税抜）
        Dim SIR_TNK_KOMI As Decimal         '仕入単価（税込）

        Dim SIRSK_RM As String              '仕入先名略称
        Dim HIN_RM As String                '商品名略称
        Dim HIN_NM2 As String               '商品名2
        Dim TANI_NM As String               '単位名
        ''' <summary>
        ''' Filled from the product master's standard purchase price, multiplied by the rate
        ''' percentage and then rounded.
        ''' </summary>
        Dim HSIR_TNK_NUKI As Decimal        '標準仕入単価（税抜）
        Dim HSIR_TNK_KOMI As Decimal        '標準仕入単価（税込）
        ''' <summary>
        ''' Which product price lands here depends on m_sirTKA_SYURUI; see SetToStruct.
        ''' </summary>
        Dim HANB_TNK_NUKI As Decimal        '販売単価（税抜）
        Dim HANB_TNK_KOMI As Decimal        '販売単価（税込）
        Dim KAZEI_URICD As String           '売上課税区分コード
        Dim KAZEI_SIRCD As String           '仕入課税区分コード
        Dim HIN_BNR_NM1 As String           '商品分類名称
        Dim KAZEI_URIRM As String           '売上課税区分略称
        Dim KAZEI_SIRRM As String           '仕入課税区分略称
        Dim TRK_YMD As String               '登録日
        Dim MNT_YMD As String               '最終更新日
        Dim INPMAN As String                '入力者

        ''' <summary>
        ''' Optimistic-concurrency counter: FncLockMyRec compares it with the stored value and
        ''' FncUpdate increments the stored value, so a record must be re-read after each update
        ''' before it can be updated again.
        ''' </summary>
        Dim CNTER As Integer            'カウンター（追加時は-1）

        Dim KousinSiji As MstDef.defKousin              '0:更新しない、1:更新する

        ''' <summary>
        ''' Clears every field; CNTER becomes -1, the value the all-products query also gives to
        ''' products with no price row yet.
        ''' </summary>
        Public Sub Initialize()
            SIRSK_CD = ""
            HIN_CD = ""
            TANKA_FL = FKDef.genmTankaFl.parSur
            SIR_TNK_NUKI = 0
            SIR_TNK_KOMI = 0

            SIRSK_RM = ""
            HIN_RM = ""
            HIN_NM2 = ""
            TANI_NM = ""
            HSIR_TNK_NUKI = 0
            HSIR_TNK_KOMI = 0
            HANB_TNK_NUKI = 0
            HANB_TNK_KOMI = 0
            KAZEI_URICD = ""
            KAZEI_SIRCD = ""
            HIN_BNR_NM1 = ""
            KAZEI_URIRM = ""
            KAZEI_SIRRM = ""
            TRK_YMD = ""
            MNT_YMD = ""
            INPMAN = ""

            CNTER = -1
            KousinSiji = MstDef.defKousin.Skip
        End Sub
    End Structure

    ''' <summary>
    ''' Percentage applied to product master prices in SetToStruct when UseKakeRate is True; its
    ''' Integer default is 0, so a caller that leaves it unset gets zero standard and selling
    ''' prices.
    ''' </summary>
    Public m_sirTKA_KAKE_RATE As Integer
    ''' <summary>
    ''' Selects which product master price (selling, standard purchase or standard cost) SetToStruct
    ''' copies into HANB_TNK_NUKI and HANB_TNK_KOMI.
    ''' </summary>
    Public m_sirTKA_SYURUI As FKDef.genmSirskTkaSyurui
    ''' <summary>
    ''' Passed to FK01.FK01_RoundDecimal as the rounding mode for every derived price.
    ''' </summary>
    Public m_sirKNG_HSU_FL As FKDef.genmKngHsuFl
#End Region

#Region "New"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="PI_Com01">共通クラスインスタンス</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef PI_Com01 As Com01)
        MyBase.New()

        ' Every later method calls through m_Com01, so a missing instance is rejected here rather
        ' than at first use.
        If PI_Com01 Is Nothing Then
            Throw New System.Exception("CLS_M55_001初期化エラー  PI_Com01がNothingです")
        Else
            m_Com01 = PI_Com01
        End If
    End Sub
#End Region

#Region "選択"
    ''' <summary>
    ''' Returns 0 with PO_DataList holding one converted entry per row, 15 when ExecuteAdapter
    ''' reports Inv, or -255 with PO_ErrMsg set on any other failure.
    ''' </summary>
    Public Function GetSirskTnk(ByRef PO_DataList As List(Of gtypSirskTnk), ByRef PO_ErrMsg As String) As Integer
        Dim WW_Sql As String = ""
        Dim WW_DATASET As DataSet = Nothing
        Dim WW_SirskTnk As New gtypSirskTnk
        Dim WW_RET As Integer = -255 'ファンクションリターン

        Try
            PO_ErrMsg = ""
            ' The list is cleared only when it exists, so after a failed read it holds no stale
            ' rows from a previous call.
            If PO_DataList Is Nothing Then
                PO_ErrMsg = "仕入先別商品単価データを設定するリストがNothingです"
                Exit Try
            Else
                PO_DataList.Clear()
            End If

            WW_Sql = ""
            WW_Sql = FncMakeSqlRead()

            WW_DATASET = New DataSet
            ' An empty table name is passed; the rows are then read from Tables(0).
            Dim WW_Com01Err As Com01Def.Com01Err = m_Com01.ExecuteAdapter(WW_Sql, WW_DATASET, "")
            If WW_Com01Err < 0 Then
                PO_ErrMsg = "仕入先別商品単価マスタの読み込みに失敗しました。"
                Exit Try
            ElseIf WW_Com01Err = Com01Def.Com01Err.Inv Then
                WW_RET = 15
                WW_DATASET.Dispose()
                WW_DATASET = Nothing
                Exit Try
            Else
                For I_Row As Integer = 0 To WW_DATASET.Tables(0).Rows.Count - 1
                    Dim WW_DRow As DataRow = WW_DATASET.Tables(0).Rows(I_Row)
                    ' SetToStruct calls Initialize first, so reusing one local structure for every
                    ' row carries no field over from the previous row.
                    Call SetToStruct(WW_DRow, WW_SirskTnk)

                    ' gtypSirskTnk is a Structure, so Add stores a copy and later rows do not
                    ' overwrite earlier entries.
                    PO_DataList.Add(WW_SirskTnk)
                Next

                WW_DATASET.Dispose()
                WW_DATASET = Nothing

                WW_RET = 0
            End If
        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message ends with this class and
            ' method name.
            Dim loStF As StackFrame = (New StackTrace()).GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + loStF.GetMethod.ReflectedType.ToString + vbCrLf + loStF.GetMethod.Name
        Finally
            ' Reached with a live DataSet only when an exception skipped the normal Dispose; the
            ' success and Inv paths set it to Nothing first so it is not disposed twice.
            Try
                If WW_DATASET IsNot Nothing Then WW_DATASET.Dispose()
            Catch ex As System.Exception
                ' 無視
            End Try
        End Try

        Return WW_RET
    End Function

    ''' <summary>
    ''' DataRowの内容を構造体に設定する
    ''' </summary>
    ''' <param name="PI_DataRow">読み込んだ行</param>
    ''' <param name="PO_Struct">設定先の構造体</param>
    Private Sub SetToStruct(ByRef PI_DataRow As DataRow, ByRef PO_Struct As gtypSirskTnk)
        ' Reads columns by the alias names both query forms of FncMakeSqlRead produce, such as
        ' SIR_TNK_NUKI_Sir and CNTER_Sir, so any alias change there must be repeated here.
        PO_Struct.Initialize()

        With PI_DataRow
            PO_Struct.SIRSK_CD = .Item("SIRSK_CD")
            PO_Struct.TANKA_FL = .Item("TANKA_FL")
            PO_Struct.HIN_CD = .Item("HIN_CD")
            PO_Struct.SIR_TNK_NUKI = .Item("SIR_TNK_NUKI_Sir")
            PO_Struct.SIR_TNK_KOMI = .Item("SIR_TNK_KOMI_Sir")
            PO_Struct.SIRSK_RM = .Item("SIRSK_RM")
            PO_Struct.HIN_RM = .Item("HIN_RM")
            PO_Struct.HIN_NM2 = .Item("HIN_NM2")
            PO_Struct.TANI_NM = .Item("TANI_NM")
            PO_Struct.KAZEI_URICD = .Item("KAZEI_URICD")
            PO_Struct.KAZEI_SIRCD = .Item("KAZEI_SIRCD")

            Dim WW_TKA_KAKE_RATE As Integer
            ' Example: a standard price of 1200 with m_sirTKA_KAKE_RATE 80 gives 1200 * 80 / 100 =
            ' 960; with UseKakeRate False the rate is 100 and 1200 stays 1200.
            If m_Joken.UseKakeRate Then
                WW_TKA_KAKE_RATE = m_sirTKA_KAKE_RATE
            Else
                WW_TKA_KAKE_RATE = 100
            End If

            ' Multiplication happens before the division in Decimal, so a rate such as 85 on 99
            ' keeps the fraction 84.15 for the rounding step below.
            PO_Struct.HSIR_TNK_NUKI = (CDec(.Item("HSIR_TNK_NUKI")) * WW_TKA_KAKE_RATE) / 100
            PO_Struct.HSIR_TNK_KOMI = (CDec(.Item("HSIR_TNK_KOMI")) * WW_TKA_KAKE_RATE) / 100


            ' Only the three listed price types fill the selling price; any other value leaves
            ' both selling prices 0.
            Select Case m_sirTKA_SYURUI
                Case FKDef.genmSirskTkaSyurui.HyojunUri
                    PO_Struct.HANB_TNK_NUKI = (CDec(.Item("HURI_TNK_NUKI")) * WW_TKA_KAKE_RATE) / 100
                    PO_Struct.HANB_TNK_KOMI = (CDec(.Item("HURI_TNK_KOMI")) * WW_TKA_KAKE_RATE) / 100
                Case FKDef.genmSirskTkaSyurui.HyojunSir
                    PO_Struct.HANB_TNK_NUKI = (CDec(.Item("HSIR_TNK_NUKI")) * WW_TKA_KAKE_RATE) / 100
                    PO_Struct.HANB_TNK_KOMI = (CDec(.Item("HSIR_TNK_KOMI")) * WW_TKA_KAKE_RATE) / 100
                ' Only a tax-excluded standard cost column is selected by the query, so the
                ' tax-included selling price is set to 0 in this case.
                Case FKDef.genmSirskTkaSyurui.HyojunGenka
                    PO_Struct.HANB_TNK_NUKI = (CDec(.Item("HGEN_TNK_NUKI")) * WW_TKA_KAKE_RATE) / 100
                    PO_Struct.HANB_TNK_KOMI = 0
                Case Else
                    PO_Struct.HANB_TNK_NUKI = 0
                    PO_Struct.HANB_TNK_KOMI = 0
            End Select

            PO_Struct.HIN_BNR_NM1 = .Item("HIN_BNR_NM1")
            PO_Struct.KAZEI_URIRM = .Item("KAZEI_URIRM")
            PO_Struct.KAZEI_SIRRM = .Item("KAZEI_SIRRM")
            ' Formatted with the invariant culture so the text is the same whatever the user's
            ' regional settings.
            PO_Struct.TRK_YMD = CType(.Item("TRK_YMD_Sir"), Date).ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
            PO_Struct.MNT_YMD = CType(.Item("MNT_YMD_Sir"), Date).ToString("yyyy/MM/dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo)
            PO_Struct.INPMAN = .Item("INPMAN_Sir")
            PO_Struct.CNTER = .Item("CNTER_Sir")
        End With

        ' The display decimal digit count is read once here and used for all four derived prices.
        Dim WW_KetaSyosuDisp As Integer = FK01.gKetaTANKA_SYOSU_DISP '共通ルーチンへ引き渡し用	2015/01/08	追加

        '単価の処理	2015/01/08	追加
        PO_Struct.HSIR_TNK_NUKI = FK01.FK01_RoundDecimal(PO_Struct.HSIR_TNK_NUKI, WW_KetaSyosuDisp, m_sirKNG_HSU_FL)
        PO_Struct.HSIR_TNK_KOMI = FK01.FK01_RoundDecimal(PO_Struct.HSIR_TNK_KOMI, WW_KetaSyosuDisp, m_sirKNG_HSU_FL)
        PO_Struct.HANB_TNK_NUKI = FK01.FK01_RoundDecimal(PO_Struct.HANB_TNK_NUKI, WW_KetaSyosuDisp, m_sirKNG_HSU_FL)
        PO_Struct.HANB_TNK_KOMI = FK01.FK01_RoundDecimal(PO_Struct.HANB_TNK_KOMI, WW_KetaSyosuDisp, m_sirKNG_HSU_FL)
    End Sub

    ''' <summary>
    ''' Returns the raw query columns in the caller's DataSet under PI_TableNm; unlike the list
    ''' overload, no rate scaling, price-type choice or rounding is applied.
    ''' </summary>
    Public Function GetSirskTnk(ByRef PO_Ds As DataSet, ByRef PI_TableNm As String, ByRef PO_ErrMsg As String) As Integer
        Dim WW_Sql As String = ""
        Dim WW_RET As Integer = -255 'ファンクションリターン

        Try
            PO_ErrMsg = ""
            If PO_Ds Is Nothing Then
                PO_ErrMsg = "仕入先別商品単価データを設定するDataSetがNothingです"
                Exit Try
            End If

            WW_Sql = ""
            WW_Sql = FncMakeSqlRead()

            ' The caller owns PO_Ds, so it is not disposed here on any path.
            Dim WW_Com01Err As Com01Def.Com01Err = m_Com01.ExecuteAdapter(WW_Sql, PO_Ds, PI_TableNm)
            If WW_Com01Err < 0 Then
                PO_ErrMsg = "仕入先別商品単価マスタの読み込みに失敗しました。"
                Exit Try
            ElseIf WW_Com01Err = Com01Def.Com01Err.Inv Then
                WW_RET = 15
                Exit Try
            Else
                WW_RET = 0
            End If
        Catch ex As Exception
            Dim loStF As StackFrame = (New StackTrace()).GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + loStF.GetMethod.ReflectedType.ToString + vbCrLf + loStF.GetMethod.Name
        End Try

        Return WW_RET
    End Function


    ''' <summary>
    ''' Builds the SELECT from m_Joken: with AllHin False only existing price rows are returned;
    ''' with AllHin True the result also contains every product that has no price row for this
    ''' supplier and unit type.
    ''' </summary>
    Private Function FncMakeSqlRead() As String
        Dim WW_Sql As String = ""

        WW_Sql = ""
        ' Existing rows only: the INNER JOIN drops price rows whose product is not in the product
        ' master for the same company.
        If m_Joken.AllHin = False Then
            WW_Sql = "SELECT "                      'SELECT
            WW_Sql += " M.SIRSK_CD,  "              '仕入先コード      
            WW_Sql += " M.TANKA_FL,  "              '単価区分
            WW_Sql += " M.SIR_TNK_NUKI AS SIR_TNK_NUKI_Sir,"              '前回仕入単価（税抜）
            WW_Sql += " M.SIR_TNK_KOMI AS SIR_TNK_KOMI_Sir,"              '前回仕入単価（税込）
            WW_Sql += " M.TRK_YMD AS TRK_YMD_Sir,"              '登録日時
            WW_Sql += " M.MNT_YMD AS MNT_YMD_Sir,"              '最終更新日
            WW_Sql += " M.INPMAN AS INPMAN_Sir,"              '入力者
            WW_Sql += " M.CNTER AS CNTER_Sir,"                  'カウンター
            WW_Sql += " IsNull(SK.SIRSK_RM, '') AS SIRSK_RM,  "              '仕入先名
            WW_Sql += " HN.HIN_CD, HN.HIN_RM, HN.HIN_NM2, HN.HIN_KM, HN.HIN_BNR_CD1, HN.TANI_NM, "            '商品マスタ
            WW_Sql += " HN.KAZEI_URICD, HN.KAZEI_SIRCD, "            '商品マスタ
            ' When TankaFl is 0 the plain unit price columns are read; any other value reads the
            ' CASE_ columns under the same aliases, so SetToStruct needs no branch.
            If m_Joken.TankaFl = 0 Then
                WW_Sql += " HN.HURI_TNK_NUKI, "            '販売単価（税抜）
                WW_Sql += " HN.HURI_TNK_KOMI, "            '販売単価（税込）
                WW_Sql += " HN.HGEN_TNK_NUKI, "            '原価単価（税抜）
                WW_Sql += " HN.HSIR_TNK_NUKI, "            '前回仕入単価（税抜）
                WW_Sql += " HN.HSIR_TNK_KOMI, "            '前回仕入単価（税込）
            Else
                WW_Sql += " HN.HURI_CASE_TNK_NUKI AS HURI_TNK_NUKI, "            '販売単価（税抜）
                WW_Sql += " HN.HURI_CASE_TNK_KOMI AS HURI_TNK_KOMI, "            '販売単価（税込）
                WW_Sql += " HN.HGEN_CASE_TNK_NUKI AS HGEN_TNK_NUKI, "            '原価単価（税抜）
                WW_Sql += " HN.HSIR_CASE_TNK_NUKI AS HSIR_TNK_NUKI, "            '前回仕入単価（税抜）
                WW_Sql += " HN.HSIR_CASE_TNK_KOMI AS HSIR_TNK_KOMI, "            '前回仕入単価（税込）
            End If
            WW_Sql += " IsNull(HNB.HIN_BNR_NM,'') AS HIN_BNR_NM1, "              '商品分類名称
            WW_Sql += " IsNull(KZ_URI.KAZEI_RM,'') AS KAZEI_URIRM, "              '売上課税区分略称
            WW_Sql += " IsNull(KZ_SIR.KAZEI_RM,'') AS KAZEI_SIRRM "              '仕入課税区分略称
            WW_Sql += "FROM "                       'FROM
            WW_Sql += " M55_SIRSK_HIN_TNK AS M "              '仕入先別商品単価マスタ
            WW_Sql += " INNER JOIN M52_HIN AS HN ON "              '商品マスタ
            WW_Sql += " HN.HIN_CD = M.HIN_CD AND "
            WW_Sql += " HN.KAISYA_CD = M.KAISYA_CD "
            WW_Sql += " LEFT JOIN M42_SIRSK AS SK ON "              '仕入先マスタ
            WW_Sql += " SK.SIRSK_CD = M.SIRSK_CD AND "
            WW_Sql += " SK.KAISYA_CD = M.KAISYA_CD "
            WW_Sql += " LEFT JOIN M51_HIN_BNR AS HNB ON "              '商品分類マスタ
            WW_Sql += " HNB.HIN_BNR_KBN = '1' AND "
            WW_Sql += " HNB.HIN_BNR_CD = HN.HIN_BNR_CD1 AND "
            WW_Sql += " HNB.KAISYA_CD = HN.KAISYA_CD "
            WW_Sql += " LEFT JOIN M01_KAZEI_HD AS KZ_URI ON "              '課税区分マスタ
            WW_Sql += " KZ_URI.KAZEI = HN.KAZEI_URICD "
            WW_Sql += " LEFT JOIN M01_KAZEI_HD AS KZ_SIR ON "              '課税区分マスタ
            WW_Sql += " KZ_SIR.KAZEI = HN.KAZEI_SIRCD "

            With m_Joken
                ' Each optional condition ends with AND, and the company condition, always added
                ' last, completes the clause, so the WHERE is valid whether or not any optional
                ' filter was added.
                WW_Sql += "WHERE "                  'WHERE
                ' An empty supplier code adds no filter, so rows of every supplier are returned.
                If .SirskCd <> "" Then
                    WW_Sql += " M.SIRSK_CD = '" & FncSqlStr(.SirskCd) & "' AND "
                End If

                If .HinCd1 <> "" Then
                    WW_Sql += " M.HIN_CD >= '" & FncSqlStr(.HinCd1) & "' AND "
                End If

                If .HinCd2 <> "" Then
                    WW_Sql += " M.HIN_CD <= '" & FncSqlStr(.HinCd2) & "' AND "
                End If

                ' The unit type is always filtered; the same supplier and product can have
                ' separate rows per unit type.
                WW_Sql += " M.TANKA_FL = " & .TankaFl & " AND "

                WW_Sql += " M.KAISYA_CD = '" & FK01.gstrKaiCd & "' "

                ' Supplier code always comes first, so with no supplier filter each supplier's
                ' products stay grouped.
                WW_Sql += "ORDER BY M.SIRSK_CD ASC, "       'ORDER BY
                Select Case .Junjo
                    Case 0
                        WW_Sql += "HN.HIN_CD ASC "
                    Case 1
                        WW_Sql += "HN.HIN_KM ASC "
                    Case 2
                        WW_Sql += "TRK_YMD_Sir ASC "
                    Case 3
                        WW_Sql += "HN.HIN_BNR_CD1 ASC, HN.HIN_CD ASC "
                    Case Else
                End Select
            End With
            Return WW_Sql
        End If

        ' All-products form: two SELECTs with identical column lists joined by UNION and wrapped
        ' in a derived table AHN, so ORDER BY can use the unqualified alias names.
        WW_Sql = ""
        WW_Sql += "SELECT * "                      'SELECT
        WW_Sql += "FROM ("                          'FROM
        WW_Sql += "("
        ' First branch: products with no price row; the supplier code and unit type come from
        ' m_Joken as literals and both purchase prices are 0.
        WW_Sql += "SELECT"              'SELECT（未登録の商品）
        WW_Sql += " '" & FncSqlStr(m_Joken.SirskCd) & "' AS SIRSK_CD,  "              '仕入先コード
        WW_Sql += " " & m_Joken.TankaFl & " AS TANKA_FL,  "              '単価区分
        WW_Sql += " 0 AS SIR_TNK_NUKI_Sir,"              '前回仕入単価（税抜）
        WW_Sql += " 0 AS SIR_TNK_KOMI_Sir,"              '前回仕入単価（税込）
        ' With Junjo 2 (order by registration date) this date places these rows after rows
        ' registered before it.
        WW_Sql += " '2999/12/31' AS TRK_YMD_Sir,"              '登録日時
        WW_Sql += " '' AS MNT_YMD_Sir,"              '最終更新日
        WW_Sql += " '' AS INPMAN_Sir,"              '入力者
        ' -1 is the value Initialize uses for a record being added, so callers can tell these rows
        ' need FncInsert rather than FncUpdate.
        WW_Sql += " -1 AS CNTER_Sir,"                  'カウンター
        WW_Sql += " IsNull(SK.SIRSK_RM, '') AS SIRSK_RM,  "              '仕入先名
        WW_Sql += " HN.HIN_CD, HN.HIN_RM, HN.HIN_NM2, HN.HIN_KM, HN.HIN_BNR_CD1, HN.TANI_NM, "            '商品マスタ
        WW_Sql += " HN.KAZEI_URICD, HN.KAZEI_SIRCD, "            '商品マスタ
        If m_Joken.TankaFl = 0 Then
            WW_Sql += " HN.HURI_TNK_NUKI, "            '販売単価（税抜）
            WW_Sql += " HN.HURI_TNK_KOMI, "            '販売単価（税込）
            WW_Sql += " HN.HGEN_TNK_NUKI, "            '原価単価（税抜）
            WW_Sql += " HN.HSIR_TNK_NUKI, "            '前回仕入単価（税抜）
            WW_Sql += " HN.HSIR_TNK_KOMI, "            '前回仕入単価（税込）
        Else
            WW_Sql += " HN.HURI_CASE_TNK_NUKI AS HURI_TNK_NUKI, "            '販売単価（税抜）
            WW_Sql += " HN.HURI_CASE_TNK_KOMI AS HURI_TNK_KOMI, "            '販売単価（税込）
            WW_Sql += " HN.HGEN_CASE_TNK_NUKI AS HGEN_TNK_NUKI, "            '原価単価（税抜）
            WW_Sql += " HN.HSIR_CASE_TNK_NUKI AS HSIR_TNK_NUKI, "            '前回仕入単価（税抜）
            WW_Sql += " HN.HSIR_CASE_TNK_KOMI AS HSIR_TNK_KOMI, "            '前回仕入単価（税込）
        End If
        WW_Sql += " IsNull(HNB.HIN_BNR_NM,'') AS HIN_BNR_NM1, "              '商品分類名称
        WW_Sql += " IsNull(KZ_URI.KAZEI_RM,'') AS KAZEI_URIRM, "              '売上課税区分略称
        WW_Sql += " IsNull(KZ_SIR.KAZEI_RM,'') AS KAZEI_SIRRM "              '仕入課税区分略称
        WW_Sql += "FROM"                        'FROM
        WW_Sql += " M52_HIN AS HN "              '商品マスタ
        WW_Sql += " LEFT JOIN M42_SIRSK AS SK ON "              '仕入先マスタ
        ' The supplier master is joined on the literal code, not on a price row, so the supplier's
        ' short name is filled even though no price row exists.
        WW_Sql += " SK.SIRSK_CD = '" & FncSqlStr(m_Joken.SirskCd) & "' AND "
        WW_Sql += " SK.KAISYA_CD = '" & FK01.gstrKaiCd & "'"
        WW_Sql += " LEFT JOIN M51_HIN_BNR AS HNB ON "              '商品分類マスタ
        WW_Sql += " HNB.HIN_BNR_KBN = '1' AND "
        WW_Sql += " HNB.HIN_BNR_CD = HN.HIN_BNR_CD1 AND "
        WW_Sql += " HNB.KAISYA_CD = HN.KAISYA_CD "
        WW_Sql += " LEFT JOIN M01_KAZEI_HD AS KZ_URI ON "              '課税区分マスタ
        WW_Sql += " KZ_URI.KAZEI = HN.KAZEI_URICD "
        WW_Sql += " LEFT JOIN M01_KAZEI_HD AS KZ_SIR ON "              '課税区分マスタ
        WW_Sql += " KZ_SIR.KAZEI = HN.KAZEI_SIRCD "
        WW_Sql += "WHERE"                       'WHERE
        ' Excludes products already registered for this supplier, unit type and company, so the
        ' two UNION branches cannot return the same product.
        WW_Sql += " HN.HIN_CD NOT IN ("              'WHERE 商品マスタから取得(未登録を除く)
        WW_Sql += "SELECT"
        WW_Sql += " THM.HIN_CD "
        WW_Sql += "FROM"
        WW_Sql += " M55_SIRSK_HIN_TNK AS THM "
        WW_Sql += "WHERE"
        WW_Sql += " THM.SIRSK_CD = '" & FncSqlStr(m_Joken.SirskCd) & "' AND "
        WW_Sql += " THM.TANKA_FL = " & m_Joken.TankaFl & " AND "
        WW_Sql += " THM.KAISYA_CD = '" & FK01.gstrKaiCd & "' "
        WW_Sql += " ) AND "
        With m_Joken
            ' The product code range applies to the product master in this branch and to the price
            ' table in the second branch, so both halves cover the same range.
            If .HinCd1 <> "" Then
                WW_Sql += " HN.HIN_CD >= '" & FncSqlStr(.HinCd1) & "' AND "
            End If

            If .HinCd2 <> "" Then
                WW_Sql += " HN.HIN_CD <= '" & FncSqlStr(.HinCd2) & "' AND "
            End If

            WW_Sql += " HN.KAISYA_CD = '" & FK01.gstrKaiCd & "' "
        End With
        WW_Sql += ")"                           'UNION
        WW_Sql += " UNION "
        WW_Sql += "("
        ' Second branch: the same query as the existing-rows form, except the supplier filter is
        ' mandatory.
        WW_Sql += "SELECT "              'SELECT(仕入先別商品単価マスタ)
        WW_Sql += " '" & FncSqlStr(m_Joken.SirskCd) & "' AS SIRSK_CD,  "              '仕入先コード
        WW_Sql += " " & m_Joken.TankaFl & " AS TANKA_FL,  "              '単価区分
        WW_Sql += " M.SIR_TNK_NUKI AS SIR_TNK_NUKI_Sir,"            '前回仕入単価（税抜）
        WW_Sql += " M.SIR_TNK_KOMI AS SIR_TNK_KOMI_Sir,"              '前回仕入単価（税込）
        WW_Sql += " M.TRK_YMD AS TRK_YMD_Sir,"              '登録日時
        WW_Sql += " M.MNT_YMD AS MNT_YMD_Sir,"              '最終更新日
        WW_Sql += " M.INPMAN AS INPMAN_Sir,"              '入力者
        WW_Sql += " M.CNTER AS CNTER_Sir,"                  'カウンター
        WW_Sql += " IsNull(SK.SIRSK_RM, '') AS SIRSK_RM,  "              '仕入先名
        WW_Sql += " HN.HIN_CD, HN.HIN_RM, HN.HIN_NM2, HN.HIN_KM, HN.HIN_BNR_CD1, HN.TANI_NM, "            '商品マスタ
        WW_Sql += " HN.KAZEI_URICD, HN.KAZEI_SIRCD, "            '商品マスタ
        If m_Joken.TankaFl = 0 Then
            WW_Sql += " HN.HURI_TNK_NUKI, "            '販売単価（税抜）
            WW_Sql += " HN.HURI_TNK_KOMI, "            '販売単価（税込）
            WW_Sql += " HN.HGEN_TNK_NUKI, "            '原価単価（税抜）
            WW_Sql += " HN.HSIR_TNK_NUKI, "            '前回仕入単価（税抜）
            WW_Sql += " HN.HSIR_TNK_KOMI, "            '前回仕入単価（税込）
        Else
            WW_Sql += " HN.HURI_CASE_TNK_NUKI AS HURI_TNK_NUKI, "            '販売単価（税抜）
            WW_Sql += " HN.HURI_CASE_TNK_KOMI AS HURI_TNK_KOMI, "            '販売単価（税込）
            WW_Sql += " HN.HGEN_CASE_TNK_NUKI AS HGEN_TNK_NUKI, "            '原価単価（税抜）
            WW_Sql += " HN.HSIR_CASE_TNK_NUKI AS HSIR_TNK_NUKI, "            '前回仕入単価（税抜）
            WW_Sql += " HN.HSIR_CASE_TNK_KOMI AS HSIR_TNK_KOMI, "            '前回仕入単価（税込）
        End If
        WW_Sql += " IsNull(HNB.HIN_BNR_NM,'') AS HIN_BNR_NM1, "              '商品分類名称
        WW_Sql += " IsNull(KZ_URI.KAZEI_RM,'') AS KAZEI_URIRM, "              '売上課税区分略称
        WW_Sql += " IsNull(KZ_SIR.KAZEI_RM,'') AS KAZEI_SIRRM "              '仕入課税区分略称
        WW_Sql += "FROM "                       'FROM
        WW_Sql += " M55_SIRSK_HIN_TNK AS M "              '仕入先別商品単価マスタ
        WW_Sql += " INNER JOIN M52_HIN AS HN ON "              '商品マスタ
        WW_Sql += " HN.HIN_CD = M.HIN_CD AND "
        WW_Sql += " HN.KAISYA_CD = M.KAISYA_CD "
        WW_Sql += " LEFT JOIN M42_SIRSK AS SK ON "              '仕入先マスタ
        WW_Sql += " SK.SIRSK_CD = M.SIRSK_CD AND "
        WW_Sql += " SK.KAISYA_CD = M.KAISYA_CD "
        WW_Sql += " LEFT JOIN M51_HIN_BNR AS HNB ON "              '商品分類マスタ
        WW_Sql += " HNB.HIN_BNR_KBN = '1' AND "
        WW_Sql += " HNB.HIN_BNR_CD = HN.HIN_BNR_CD1 AND "
        WW_Sql += " HNB.KAISYA_CD = HN.KAISYA_CD "
        WW_Sql += " LEFT JOIN M01_KAZEI_HD AS KZ_URI ON "              '課税区分マスタ
        WW_Sql += " KZ_URI.KAZEI = HN.KAZEI_URICD "
        WW_Sql += " LEFT JOIN M01_KAZEI_HD AS KZ_SIR ON "              '課税区分マスタ
        WW_Sql += " KZ_SIR.KAZEI = HN.KAZEI_SIRCD "
        With m_Joken
            WW_Sql += "WHERE "                  'WHERE
            ' Unlike the existing-rows form, this condition is added even when SirskCd is empty.
            WW_Sql += " M.SIRSK_CD = '" & FncSqlStr(.SirskCd) & "' AND "

            If .HinCd1 <> "" Then
                WW_Sql += " M.HIN_CD >= '" & FncSqlStr(.HinCd1) & "' AND "
            End If

            If .HinCd2 <> "" Then
                WW_Sql += " M.HIN_CD <= '" & FncSqlStr(.HinCd2) & "' AND "
            End If

            WW_Sql += " M.TANKA_FL = " & .TankaFl & " AND "

            WW_Sql += " M.KAISYA_CD = '" & FK01.gstrKaiCd & "' "
        End With

        WW_Sql += ")"
        WW_Sql += ") AS AHN "
        ' The sort keys here are unqualified because they refer to columns of the derived table
        ' AHN.
        WW_Sql += "ORDER BY SIRSK_CD ASC, "       'ORDER BY
        Select Case m_Joken.Junjo
            Case 0
                WW_Sql += "HIN_CD ASC "
            Case 1
                WW_Sql += "HIN_KM ASC "
            Case 2
                WW_Sql += "TRK_YMD_Sir ASC "
            Case 3
                WW_Sql += "HIN_BNR_CD1 ASC, HIN_CD ASC "
            Case Else
        End Select

        Return WW_Sql
    End Function

    ''' <summary>
    ''' SQLの文字列リテラルに埋め込む値の引用符をエスケープする
    ''' </summary>
    ''' <param name="PI_Value">埋め込む値</param>
    ''' <returns>エスケープした値</returns>
    Private Function FncSqlStr(ByVal PI_Value As String) As String
        ' Doubles each single quote so the value stays inside one SQL string literal, e.g. O'K
        ' becomes O''K; Nothing becomes an empty string.
        If PI_Value Is Nothing Then Return ""
        Return PI_Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' 仕入先コード・商品コードを指定して1件取得する
    ''' </summary>
    ''' <param name="PI_SirskCd">仕入先コード</param>
    ''' <param name="PI_HinCd">商品コード</param>
    ''' <param name="PO_Data">取得したデータ</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常終了、15:データなし</returns>
    Public Function GetOneSirskTnk(ByVal PI_SirskCd As String, ByVal PI_HinCd As String, ByRef PO_Data As gtypSirskTnk, ByRef PO_ErrMsg As String) As Integer
        ' Returns 0 with PO_Data filled from the first row, 15 when ExecuteAdapter reports Inv, or
        ' -255 on other failures.
        Dim WW_Sql As String = ""
        Dim WW_DATASET As DataSet = Nothing
        Dim WW_RET As Integer = -255 'ファンクションリターン

        Try
            PO_ErrMsg = ""

            ' Resetting m_Joken sets the unit type to its default and turns off AllHin, so this
            ' method only looks up existing rows of the default unit type, with the rate applied.
            m_Joken.Initialize()
            m_Joken.SirskCd = PI_SirskCd
            ' Setting both ends of the range to one code restricts the read to that product.
            m_Joken.HinCd1 = PI_HinCd
            m_Joken.HinCd2 = PI_HinCd

            ' Cleared before the query so that on any failure the caller receives an initialized
            ' structure rather than an earlier value.
            PO_Data.Initialize()

            WW_Sql = ""
            WW_Sql = FncMakeSqlRead()

            WW_DATASET = New DataSet
            Dim WW_Com01Err As Com01Def.Com01Err = m_Com01.ExecuteAdapter(WW_Sql, WW_DATASET, "")
            If WW_Com01Err < 0 Then
                PO_ErrMsg = "仕入先別商品単価マスタの読み込みに失敗しました。"
                Exit Try
            ElseIf WW_Com01Err = Com01Def.Com01Err.Inv Then
                WW_RET = 15
                WW_DATASET.Dispose()
                WW_DATASET = Nothing
                Exit Try
            Else
                ' Only the first row is used; with an empty supplier code the first one in
                ' supplier order is returned.
                Dim WW_DRow As DataRow = WW_DATASET.Tables(0).Rows(0)
                Call SetToStruct(WW_DRow, PO_Data)

                WW_DATASET.Dispose()
                WW_DATASET = Nothing

                WW_RET = 0
            End If
        Catch ex As Exception
            Dim loStF As StackFrame = (New StackTrace()).GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + loStF.GetMethod.ReflectedType.ToString + vbCrLf + loStF.GetMethod.Name
        Finally
            Try
                If WW_DATASET IsNot Nothing Then WW_DATASET.Dispose()
            Catch ex As System.Exception
                ' 無視
            End Try
        End Try

        Return WW_RET
    End Function

#End Region

#Region "追加"
    ''' <summary>
    ''' 追加処理
    ''' </summary>
    ''' <param name="PI_AddStruct">追加する仕入先別商品単価情報</param>
    ''' <param name="PI_CanCommit">Commit・RollBackを実行する場合はTrue</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常終了、-100:主キー重複、-115:ロックエラー、-255:その他のエラー</returns>
    ''' <remarks></remarks>
    Public Function FncInsert(ByRef PI_AddStruct As gtypSirskTnk, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' Returns 0 on success, -100 on a duplicate primary key, -115 on a lock error, otherwise
        ' -255 with PO_ErrMsg set.
        Dim WW_Tx As Boolean = False 'True:トランザクション開始
        Dim WW_Sql As String = ""
        Dim WW_Com01Err As Com01Def.Com01Err
        Dim WW_RET As Integer = -255 'ファンクションリターン
        Dim WW_ResultCnt As Integer

        Try
            PO_ErrMsg = ""

            WW_Sql = ""

            ' CNTER is not in the column list, so the inserted counter is whatever the table
            ' supplies.
            WW_Sql = "INSERT INTO M55_SIRSK_HIN_TNK ("        'INSERT
            WW_Sql += " KAISYA_CD, "              '会社コード
            WW_Sql += " SIRSK_CD, "              '仕入先コード
            WW_Sql += " HIN_CD, "              '商品コード
            WW_Sql += " TANKA_FL, "              '単価区分
            WW_Sql += " SIR_TNK_NUKI, "              '仕入単価（税抜）
            WW_Sql += " SIR_TNK_KOMI, "              '仕入単価（税込）
            WW_Sql += " TRK_YMD,"
            WW_Sql += " MNT_YMD,"
            WW_Sql += " INPMAN "              '入力者
            WW_Sql += ") VALUES ("                  'VALUES
            WW_Sql += "'" & FK01.gstrKaiCd & "', "              '会社コード
            WW_Sql += "'" & FncSqlStr(PI_AddStruct.SIRSK_CD) & "', "              '仕入先コード
            WW_Sql += "'" & FncSqlStr(PI_AddStruct.HIN_CD) & "', "              '商品コード
            ' The unit type is written as a number, without quotes.
            WW_Sql += "" & PI_AddStruct.TANKA_FL & ", "              '単価区分
            WW_Sql += "" & PI_AddStruct.SIR_TNK_NUKI & ", "              '仕入単価（税抜）
            WW_Sql += "" & PI_AddStruct.SIR_TNK_KOMI & ", "              '仕入単価（税込）
            ' Registration and update times are taken from the server clock, not from the client,
            ' and are requested separately for each column.
            WW_Sql += "'" & FK01.gcnnMain.GetSvrTime(False) & "',"              '登録日時
            WW_Sql += "'" & FK01.gcnnMain.GetSvrTime(False) & "',"              '最終更新日
            WW_Sql += "'" & FncSqlStr(PI_AddStruct.INPMAN) & "' "              '入力者
            WW_Sql += ") "

            ' When PI_CanCommit is False no transaction is opened here, so the caller's own
            ' transaction, if any, decides commit and rollback.
            If PI_CanCommit Then
                'トランザクションの開始
                WW_Com01Err = m_Com01.BeginTrans()
                If WW_Com01Err <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                WW_Tx = True
            End If

            WW_ResultCnt = 0
            WW_Com01Err = m_Com01.RunSql(WW_Sql, WW_ResultCnt)

            ' Checked before the general failure so a key conflict from another session gets its
            ' own code and message.
            If WW_Com01Err = Com01Def.Com01Err.PrKeyErr Then
                PO_ErrMsg = "他の端末または他の処理で同じ主キーをもつデータが登録されたため登録できませんでした。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_AddStruct.SIRSK_CD & "]、商品コード[" & PI_AddStruct.HIN_CD & "]、単価区分[" & PI_AddStruct.TANKA_FL & "])"
                WW_RET = -100
                Exit Try
            ElseIf WW_Com01Err = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、追加処理ができませんでした。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_AddStruct.SIRSK_CD & "]、商品コード[" & PI_AddStruct.HIN_CD & "]、単価区分[" & PI_AddStruct.TANKA_FL & "])"
                WW_RET = -115
                Exit Try
            ElseIf WW_Com01Err <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "仕入先商品単価マスタの追加に失敗しました。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_AddStruct.SIRSK_CD & "]、商品コード[" & PI_AddStruct.HIN_CD & "]、単価区分[" & PI_AddStruct.TANKA_FL & "])"
                Exit Try
            Else
                If PI_CanCommit Then
                    'トランザクションのコミット
                    Call m_Com01.Commit()
                    WW_Tx = False
                End If
                WW_RET = 0
            End If
        Catch ex As Exception
            Dim loStF As StackFrame = (New StackTrace()).GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + loStF.GetMethod.ReflectedType.ToString + vbCrLf + loStF.GetMethod.Name
        Finally
            ' Rolls back only a transaction this method opened (WW_Tx True) and only when the
            ' result is not 0, which includes exceptions because WW_RET is still -255.
            If (WW_RET <> 0) And PI_CanCommit And WW_Tx Then
                Call m_Com01.RollBack()
                WW_Tx = False
            End If
        End Try
        Return WW_RET
    End Function
#End Region

#Region "更新"
    ''' <summary>
    ''' 更新処理
    ''' </summary>
    ''' <param name="PI_UpdStruct">更新内容</param>
    ''' <param name="PI_CanCommit">Commit・RollBackを実行する場合はTrue</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常終了、-115:ロックエラー、その他:ロック処理の戻り値またはエラー</returns>
    ''' <remarks></remarks>
    Public Function FncUpdate(ByRef PI_UpdStruct As gtypSirskTnk, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' Returns 0 on success, -115 on a lock error during the update, the non-zero code of
        ' FncLockMyRec (-100, -150, -255), or -255 when the update fails or does not change
        ' exactly one row.
        Dim WW_Tx As Boolean = False 'True:トランザクション開始
        Dim WW_Sql As String = ""
        Dim WW_RET As Integer = -255 'ファンクションリターン
        Dim WW_Com01Err As Com01Def.Com01Err

        Try
            PO_ErrMsg = ""
            ' The transaction starts before locking so the update lock taken by FncLockMyRec is
            ' held until the update is committed or rolled back.
            If PI_CanCommit Then
                'トランザクションの開始
                WW_Com01Err = m_Com01.BeginTrans()
                If WW_Com01Err <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                WW_Tx = True
            End If

            '===ロック処理 START
            Dim WW_RetLock As Integer = FncLockMyRec(PI_UpdStruct, PO_ErrMsg, PI_UpdStruct.CNTER)
            If WW_RetLock <> 0 Then
                WW_RET = WW_RetLock
                Exit Try
            End If
            '===ロック処理 END

            Dim WW_ResultCnt As Integer
            WW_Sql = ""
            WW_Sql += "UPDATE M55_SIRSK_HIN_TNK SET "              'UPDATE
            WW_Sql += " SIR_TNK_NUKI = " & PI_UpdStruct.SIR_TNK_NUKI & ", "
            WW_Sql += " SIR_TNK_KOMI = " & PI_UpdStruct.SIR_TNK_KOMI & ", "
            WW_Sql += " MNT_YMD = '" & FK01.gcnnMain.GetSvrTime(False) & "',"              '最終更新日
            WW_Sql += " INPMAN = '" & FncSqlStr(PI_UpdStruct.INPMAN) & "', "              '入力者
            ' Incrementing here is what lets FncLockMyRec detect later updates: a row read with
            ' CNTER 3 is stored as 4, so another update still holding 3 gets -100.
            WW_Sql += " CNTER = (CNTER + 1) "
            WW_Sql += "WHERE "              'WHERE
            WW_Sql += " SIRSK_CD = '" & FncSqlStr(PI_UpdStruct.SIRSK_CD) & "' AND "
            WW_Sql += " HIN_CD = '" & FncSqlStr(PI_UpdStruct.HIN_CD) & "' AND "
            WW_Sql += " TANKA_FL = " & PI_UpdStruct.TANKA_FL & " AND "
            WW_Sql += " KAISYA_CD = '" & FK01.gstrKaiCd & "' "              '会社コード

            WW_Com01Err = m_Com01.RunSql(WW_Sql, WW_ResultCnt)

            If WW_Com01Err = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、更新処理ができませんでした。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_UpdStruct.SIRSK_CD & "]、商品コード[" & PI_UpdStruct.HIN_CD & "]、単価区分[" & PI_UpdStruct.TANKA_FL & "])"
                WW_RET = -115
                Exit Try
            ElseIf WW_Com01Err <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "仕入先商品単価マスタの更新に失敗しました。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_UpdStruct.SIRSK_CD & "]、商品コード[" & PI_UpdStruct.HIN_CD & "]、単価区分[" & PI_UpdStruct.TANKA_FL & "])"
                Exit Try
            ElseIf WW_ResultCnt <> 1 Then
                PO_ErrMsg = "更新データがありませんでした。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_UpdStruct.SIRSK_CD & "]、商品コード[" & PI_UpdStruct.HIN_CD & "]、単価区分[" & PI_UpdStruct.TANKA_FL & "])"
                Exit Try
            Else
                If PI_CanCommit Then
                    'トランザクションのコミット
                    Call m_Com01.Commit()
                    WW_Tx = False
                End If
                WW_RET = 0
            End If
        Catch ex As Exception
            Dim loStF As StackFrame = (New StackTrace()).GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + loStF.GetMethod.ReflectedType.ToString + vbCrLf + loStF.GetMethod.Name
        Finally
            ' Same rule as in FncInsert: only a transaction opened here is rolled back, and only
            ' when the result is not 0.
            If (WW_RET <> 0) And PI_CanCommit And WW_Tx Then
                Call m_Com01.RollBack()
                WW_Tx = False
            End If
        End Try

        Return WW_RET
    End Function

#End Region

#Region "削除"
    ''' <summary>
    ''' 削除処理
    ''' </summary>
    ''' <param name="PI_DelStruct">削除内容</param>
    ''' <param name="PI_CanCommit">Commit・RollBackを実行する場合はTrue</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常終了、-115:ロックエラー、-255:その他のエラー</returns>
    ''' <remarks></remarks>
    Public Function FncDelete(ByRef PI_DelStruct As gtypSirskTnk, ByRef PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
        ' Deletes one row by supplier, product, unit type and company without locking or comparing
        ' CNTER; returns 0, -115 on a lock error, or -255.
        Dim WW_Tx As Boolean = False 'True:トランザクション開始
        Dim WW_Sql As String = ""
        Dim WW_Com01Err As Com01Def.Com01Err
        Dim WW_RET As Integer = -255 'ファンクションリターン

        Try
            PO_ErrMsg = ""

            If PI_CanCommit Then
                'トランザクションの開始
                WW_Com01Err = m_Com01.BeginTrans()
                If WW_Com01Err <> Com01Def.Com01Err.Ok Then
                    PO_ErrMsg = "トランザクションの開始に失敗しました。"
                    Exit Try
                End If
                WW_Tx = True
            End If

            WW_Sql = ""

            WW_Sql += "DELETE FROM M55_SIRSK_HIN_TNK "              'DELETE
            WW_Sql += "WHERE "              'WHERE
            WW_Sql += " SIRSK_CD = '" & FncSqlStr(PI_DelStruct.SIRSK_CD) & "' AND "
            WW_Sql += " HIN_CD = '" & FncSqlStr(PI_DelStruct.HIN_CD) & "' AND "
            WW_Sql += " TANKA_FL = " & PI_DelStruct.TANKA_FL & " AND "
            WW_Sql += " KAISYA_CD = '" & FK01.gstrKaiCd & "' "              '会社コード

            Dim WW_ResultCnt As Integer = 0
            ' The affected row count is not checked, so a key that matches no row still returns 0.
            WW_Com01Err = m_Com01.RunSql(WW_Sql, WW_ResultCnt)
            If WW_Com01Err = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため、更新処理ができませんでした。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_DelStruct.SIRSK_CD & "]、商品コード[" & PI_DelStruct.HIN_CD & "]、単価区分[" & PI_DelStruct.TANKA_FL & "])"
                WW_RET = -115
                Exit Try
            ElseIf WW_Com01Err <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "仕入先商品単価マスタの更新に失敗しました。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_DelStruct.SIRSK_CD & "]、商品コード[" & PI_DelStruct.HIN_CD & "]、単価区分[" & PI_DelStruct.TANKA_FL & "])"
                Exit Try
            Else
                If PI_CanCommit Then
                    'トランザクションのコミット
                    Call m_Com01.Commit()
                    WW_Tx = False
                End If
                WW_RET = 0
            End If
        Catch ex As Exception
            Dim loStF As StackFrame = (New StackTrace()).GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + loStF.GetMethod.ReflectedType.ToString + vbCrLf + loStF.GetMethod.Name
        Finally
            ' Only a transaction opened here is rolled back, and only when the result is not 0.
            If (WW_RET <> 0) And PI_CanCommit And WW_Tx Then
                Call m_Com01.RollBack()
                WW_Tx = False
            End If
        End Try

        Return WW_RET
    End Function

#End Region

#Region "データロック"

    ''' <summary>
    ''' 自レコードのみをロックする
    ''' </summary>
    ''' <returns>0:正常終了、-100:カウンター不一致、-150:削除済み、-255:その他のエラー</returns>
    Public Function FncLockMyRec(PI_Tnk As gtypSirskTnk, ByRef PO_ErrMsg As String, Optional ByVal PI_OldCnter As Integer = -1) As Integer
        ' Returns 0 when the row exists (and its counter matches when one is given), -100 on a
        ' counter mismatch, -150 when the row is gone, and -255 on a lock error or other failure.
        Dim WW_Sql As String = ""
        Dim WW_DATASET As DataSet = Nothing
        Dim WW_Com01Err As Com01Def.Com01Err
        Dim WW_RET As Integer = -255 'ファンクションリターン

        Try
            PO_ErrMsg = ""

            WW_Sql = ""

            ' The UPDLOCK hint keeps the row locked against other updaters until the current
            ' transaction ends; without an open transaction the lock is released when this SELECT
            ' finishes.
            WW_Sql = "SELECT CNTER FROM M55_SIRSK_HIN_TNK WITH (UPDLOCK) "
            WW_Sql += "WHERE "
            WW_Sql += " SIRSK_CD = '" & FncSqlStr(PI_Tnk.SIRSK_CD) & "' AND "
            WW_Sql += " HIN_CD = '" & FncSqlStr(PI_Tnk.HIN_CD) & "' AND "
            WW_Sql += " TANKA_FL = '" & PI_Tnk.TANKA_FL & "' AND "
            WW_Sql += " KAISYA_CD = '" & FK01.gstrKaiCd & "' "

            WW_DATASET = New DataSet
            WW_Com01Err = m_Com01.ExecuteAdapter(WW_Sql, WW_DATASET, "")
            ' A lock error leaves WW_RET at -255, so callers get -255 with this message rather
            ' than a separate code.
            If WW_Com01Err = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_Tnk.SIRSK_CD & "]、商品コード[" & PI_Tnk.HIN_CD & "]、単価区分[" & PI_Tnk.TANKA_FL & "])"
                Exit Try
            ElseIf WW_Com01Err = Com01Def.Com01Err.Inv Then
                PO_ErrMsg = "他の端末または他の処理により削除されています。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_Tnk.SIRSK_CD & "]、商品コード[" & PI_Tnk.HIN_CD & "]、単価区分[" & PI_Tnk.TANKA_FL & "])"
                WW_RET = -150
                Exit Try
            ElseIf WW_Com01Err = Com01Def.Com01Err.Ok Then
                ' The default -1 skips the comparison, so a caller can lock without knowing the
                ' counter.
                If PI_OldCnter <> -1 Then
                    If CInt(WW_DATASET.Tables(0).Rows(0).Item("CNTER")) <> PI_OldCnter Then
                        PO_ErrMsg = "他の端末または他の処理から更新処理が行われています。"
                        PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_Tnk.SIRSK_CD & "]、商品コード[" & PI_Tnk.HIN_CD & "]、単価区分[" & PI_Tnk.TANKA_FL & "])"
                        WW_RET = -100
                        Exit Try
                    End If
                End If
            Else
                PO_ErrMsg = "ロックに失敗しました。"
                PO_ErrMsg += "(仕入先商品単価マスタ　仕入先コード[" & PI_Tnk.SIRSK_CD & "]、商品コード[" & PI_Tnk.HIN_CD & "]、単価区分[" & PI_Tnk.TANKA_FL & "])"
                Exit Try
            End If

            ' Disposed and cleared here on success so the Finally block does not dispose it again.
            WW_DATASET.Dispose()
            WW_DATASET = Nothing
            WW_RET = 0
        Catch ex As Exception
            Dim loStF As StackFrame = (New StackTrace()).GetFrame(0)
            PO_ErrMsg = ex.Message + vbCrLf + vbCrLf + loStF.GetMethod.ReflectedType.ToString + vbCrLf + loStF.GetMethod.Name
        Finally
            Try
                If WW_DATASET IsNot Nothing Then WW_DATASET.Dispose()
            Catch ex As System.Exception
                ' 無視
            End Try
        End Try

        Return WW_RET
    End Function

#End Region

#End Region


End Class

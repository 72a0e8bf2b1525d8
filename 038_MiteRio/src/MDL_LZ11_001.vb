Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.SqlTypes
Imports System.Text

Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase


Module MDL_LZ11_001
    ''' <summary>
    ''' Selection criteria kept in m_Joken and read by every SQL builder in the module. A text field
    ''' left as an empty string applies no filter, because each builder appends its condition only
    ''' when the field is non-empty.
    ''' </summary>
    Public Structure Joken

        ''' <summary>
        ''' Chooses the report layout. SubMakeSql_ReadWk1, EditData_Tanka and
        ''' FncCopyWkTbl_To1_From2Lot all branch on this value, and the GetData_* function the
        ''' caller picks must match it.
        ''' </summary>
        Dim Tyohyo As TyohyoSyu    '帳票集計単位
        ''' <summary>
        ''' With Cd, products sort by HIN_CD; with Km, they sort by HIN_KM. In both cases HIN_NM
        ''' follows as the next sort key, as written in the ORDER BY of SubMakeSql_ReadWk1.
        ''' </summary>
        Dim HinJun As HinNarabi    '商品コード/分類X順
        ''' <summary>
        ''' SellByYmd adds SELL_BY_YMD ahead of LOT_RENBAN and LOT_NO in the sort. It has an effect
        ''' only in the warehouse/product/lot layout, where that ORDER BY branch reads it.
        ''' </summary>
        Dim HinJun2 As HinNarabi2
        ''' <summary>
        ''' Period bounds are embedded as quoted text and compared with the date columns. KikanFr is
        ''' exclusive in the opening-balance steps and inclusive in the in-period steps, so a record
        ''' dated on KikanFr is counted once, inside the period. KikanTo is inclusive everywhere,
        ''' including the last-date lookups.
        ''' </summary>
        Dim KikanFr As String
        Dim KikanTo As String
        ''' <summary>
        ''' Sell-by range with both ends inclusive. It is applied only to lot records in
        ''' FncMakeWk2_All; products without lots ignore it.
        ''' </summary>
        Dim SellFr As String
        Dim SellTo As String

        ''' <summary>
        ''' Single-warehouse filter. Both work-table fills apply it, so the lot and non-lot rows
        ''' cover the same warehouse.
        ''' </summary>
        Dim SoukoCd As String
        ''' <summary>
        ''' Inclusive product code range. Either end may stay empty, which leaves that side of the
        ''' range open.
        ''' </summary>
        Dim HinCdFr As String
        Dim HinCdTo As String
        ''' <summary>
        ''' Exact lot number filter. Only FncMakeWk2_All applies it, on the history records before
        ''' they are grouped per lot serial.
        ''' </summary>
        Dim LotNo As String

        ''' <summary>
        ''' Matched against JIGYOU_CD of the warehouse master through the M50_SOUKO join, in both
        ''' work-table fills.
        ''' </summary>
        Dim SokJigyouCd As String

        ''' <summary>
        ''' When non-empty, each of these five must equal the product master column with the same
        ''' number (HIN_KBN1 to HIN_KBN5). All the given values must match at once.
        ''' </summary>
        Dim HinKbn1 As String
        Dim HinKbn2 As String
        Dim HinKbn3 As String
        Dim HinKbn4 As String
        Dim HinKbn5 As String

        ''' <summary>
        ''' Prefix length used by FncMakeWk1_ChangeHinCdNm. It is held as text and handed to Left,
        ''' which converts it to a count because Option Strict is Off.
        ''' </summary>
        Dim Keta As String
        ''' <summary>
        ''' Indices 1 to 6 line up with the classification numbers HIN_BNR_CD1 to HIN_BNR_CD6, and
        ''' index 0 is never read. Only Initialize allocates the array, so the loops in
        ''' FncMakeWk1_All and FncMakeWk2_All need it to have run first.
        ''' </summary>
        Dim BnrCd() As String

        ''' <summary>
        ''' WareOnly keeps work rows whose closing quantity is below SAITEI_ZAI, and KoeOnly keeps
        ''' rows above SAIDAI_ZAI. NoCheck adds no stock-level condition at all.
        ''' </summary>
        Dim Zaiko As ZaikoJotai

        ''' <summary>
        ''' These four switches become NOT(...) conditions in SubMakeSql_ReadWk1. They are tested on
        ''' each work row before the SUMs, not on the summed lines shown on the report.
        ''' </summary>
        Dim Jogai_Hassei0 As Boolean
        Dim Jogai_StartZan0 As Boolean
        Dim Jogai_EndZan0 As Boolean
        Dim Jogai_All0 As Boolean


        '*******************************************************************************
        '処　理　名 : 初期化
        '*******************************************************************************
        Public Sub Initialize()
            ' Defaults: product layout sorted by code, no sell-by key, every text filter empty, no
            ' stock-level check and no exclusion switch set.
            Tyohyo = TyohyoSyu.Hin
            HinJun = HinNarabi.Cd
            HinJun2 = HinNarabi2.blank
            KikanFr = ""
            KikanTo = ""
            SellFr = ""
            SellTo = ""
            SoukoCd = ""
            HinCdFr = ""
            HinCdTo = ""
            LotNo = ""
            SokJigyouCd = ""
            HinKbn1 = ""
            HinKbn2 = ""
            HinKbn3 = ""
            HinKbn4 = ""
            HinKbn5 = ""
            Keta = ""

            ' ReDim allocates indices 0 to 6. The loop clears only 1 to 6 because those are the
            ' positions the filter loops read.
            ReDim BnrCd(6)
            Dim i As Integer
            For i = 1 To 6
                BnrCd(i) = ""
            Next
            Zaiko = ZaikoJotai.NoCheck

            Jogai_Hassei0 = False
            Jogai_StartZan0 = False
            Jogai_EndZan0 = False
            Jogai_All0 = False

        End Sub

    End Structure

    ''' <summary>
    ''' The members take consecutive values from 0: Hin 0, SoukoHin 1, SoukoHinLot 2, Bnr1Hin 3 to
    ''' Bnr6Hin 8, Bnr1 9 to Bnr6 14. The Case ranges and the subtraction that yields the
    ''' classification number in SubMakeSql_ReadWk1 depend on this order, so new members must not be
    ''' placed inside either run.
    ''' </summary>
    Public Enum TyohyoSyu
        Hin = 0     '商品順
        SoukoHin   '倉庫別商品順
        SoukoHinLot '倉庫別商品・ロット順
        Bnr1Hin     '商品分類１別商品コード順
        Bnr2Hin     '商品分類２別商品コード順
        Bnr3Hin     '商品分類３別商品コード順
        Bnr4Hin     '商品分類４別商品コード順
        Bnr5Hin     '商品分類５別商品コード順
        Bnr6Hin     '商品分類６別商品コード順
        Bnr1        '商品分類１順
        Bnr2        '商品分類２順
        Bnr3        '商品分類３順
        Bnr4        '商品分類４順
        Bnr5        '商品分類５順
        Bnr6        '商品分類６順
    End Enum


    Public Enum HinNarabi
        Cd = 0      '商品コード
        Km = 1      '商品KM
    End Enum
    Public Enum HinNarabi2
        blank = 0       '空白
        SellByYmd = 1   '賞味期限日
    End Enum

    '月初　一覧表
    Public Enum HidukeSentaku
        DenYmd = 0    '伝票日
        HaitYme = 1     '配達日
    End Enum

    ''' <summary>
    ''' Drives the stock-level condition in SubMakeSql_ReadWk1. Only WareOnly and KoeOnly add SQL;
    ''' NoCheck, the default from Joken.Initialize, matches neither Case.
    ''' </summary>
    Public Enum ZaikoJotai
        WareOnly = 0    '割れのみ
        KoeOnly = 1     '超えのみ
        NoCheck = 2     'ﾁｪｯｸなし
    End Enum

    ''' <summary>
    ''' Running totals for one level of the report: a product, a group or the company. Initialize
    ''' clears it and sets the label, Kasan adds one data row, GokeiKasan folds in a lower-level
    ''' total, and MakeGokeiRow writes the result out as a DataRow.
    ''' </summary>
    Private Structure gokei

        '****************************************************************************
        '* 機能：項目        * 内容                                             
        '****************************************************************************
        '　　：項目名称　　* nm                                               
        '　　：前残数量　　* surKurikosi                                             
        '　　：前残重量　　* jurKurikosi                                             
        '　　：仕入数量　　* surSir                                             
        '　　：仕入重量　　* jurSir                                             
        '　　：売上数量　　* surUri                                             
        '　　：売上重量　　* jurUri                                              
        '　　：入庫数量　　* surNyu                                            
        '　　：入庫重量　　* jurNyu                                            
        '　　：出庫数量　　* surSyu                                          
        '　　：出庫重量　　* jurSyu                                            
        '　　：在庫数量　　* surZan                                            
        '　　：在庫重量　　* jurZan                                              
        '　　：在庫金額　　* zanKin                                             
        '****************************************************************************

        Public nm As String
        Public surKurikosi As Decimal
        Public jurKurikosi As Decimal
        Public surSir As Decimal
        Public jurSir As Decimal
        Public surUri As Decimal
        Public jurUri As Decimal
        Public surNyu As Decimal
        Public jurNyu As Decimal
        Public surSyu As Decimal
        Public jurSyu As Decimal
        Public surZan As Decimal
        Public jurZan As Decimal
        Public zanKin As Decimal

        ''' <summary>
        ''' Seeds the totals from a row, or sets every amount to zero when PI_dr is Nothing. Every
        ''' caller in this module passes Nothing and then adds rows with Kasan, so the first row is
        ''' never counted twice. The label is set on both paths.
        ''' </summary>
        Public Sub Initialize(ByRef PI_dr As DataRow, ByVal PI_nm As String)
            If PI_dr IsNot Nothing Then
                Me.nm = PI_nm
                Me.surKurikosi = PI_dr("ZEN_ZAN_SUR")
                Me.jurKurikosi = PI_dr("ZEN_ZAN_JUR")
                Me.surSir = PI_dr("SIR_SUR")
                Me.jurSir = PI_dr("SIR_JUR")
                Me.surUri = PI_dr("URI_SUR")
                Me.jurUri = PI_dr("URI_JUR")
                Me.surNyu = PI_dr("NYU_SUR")
                Me.jurNyu = PI_dr("NYU_SUR")
                Me.surSyu = PI_dr("SYU_SUR")
                Me.jurSyu = PI_dr("SYU_SUR")
                Me.surZan = PI_dr("KON_ZAN_SUR")
                Me.jurZan = PI_dr("KON_ZAN_SUR")
                Me.zanKin = PI_dr("KON_ZAN_KIN")
            Else
                Me.nm = PI_nm
                Me.surKurikosi = 0
                Me.jurKurikosi = 0
                Me.surSir = 0
                Me.jurSir = 0
                Me.surUri = 0
                Me.jurUri = 0
                Me.surNyu = 0
                Me.jurNyu = 0
                Me.surSyu = 0
                Me.jurSyu = 0
                Me.surZan = 0
                Me.jurZan = 0
                Me.zanKin = 0
            End If
        End Sub

        ''' <summary>
        ''' Adds one data row's thirteen figures onto the totals and leaves nm unchanged. A Nothing
        ''' row adds nothing, so the caller may pass a missing row without a check.
        ''' </summary>
        Public Sub Kasan(ByRef PI_dr As DataRow)
            If PI_dr IsNot Nothing Then
                Me.surKurikosi += PI_dr("ZEN_ZAN_SUR")
                Me.jurKurikosi += PI_dr("ZEN_ZAN_JUR")
                Me.surSir += PI_dr("SIR_SUR")
                Me.jurSir += PI_dr("SIR_JUR")
                Me.surUri += PI_dr("URI_SUR")
                Me.jurUri += PI_dr("URI_JUR")
                Me.surNyu += PI_dr("NYU_SUR")
                Me.jurNyu += PI_dr("NYU_JUR")
                Me.surSyu += PI_dr("SYU_SUR")
                Me.jurSyu += PI_dr("SYU_JUR")
                Me.surZan += PI_dr("KON_ZAN_SUR")
                Me.jurZan += PI_dr("KON_ZAN_JUR")
                Me.zanKin += PI_dr("KON_ZAN_KIN")
            End If
        End Sub
        ''' <summary>
        ''' Adds another total onto this one. It rolls a product total into its warehouse and a
        ''' group total into the company; the receiving label stays as it was.
        ''' </summary>
        Public Sub GokeiKasan(ByRef PI_gokei As gokei)
            Me.surKurikosi += PI_gokei.surKurikosi
            Me.jurKurikosi += PI_gokei.jurKurikosi
            Me.surSir += PI_gokei.surSir
            Me.jurSir += PI_gokei.jurSir
            Me.surUri += PI_gokei.surUri
            Me.jurUri += PI_gokei.jurUri
            Me.surNyu += PI_gokei.surNyu
            Me.jurNyu += PI_gokei.jurNyu
            Me.surSyu += PI_gokei.surSyu
            Me.jurSyu += PI_gokei.jurSyu
            Me.surZan += PI_gokei.surZan
            Me.jurZan += PI_gokei.jurZan
            Me.zanKin += PI_gokei.zanKin
        End Sub
    End Structure

    ''' <summary>
    ''' Value stored in the GOKEI_ROW column. SubMakeSql_ReadWk1 selects 0 (None) for every data
    ''' row, and GetData_SoukoHinLot relies on that 0 to tell data rows from the total rows it has
    ''' already inserted.
    ''' </summary>
    Public Enum GokeiRowFl As Integer
        None = 0   '合計行でない
        Meisai = 1  'WK1の項目計単位
        Gropu = 2   '指定グループ単位
        Kaisya = 3  '会社単位
    End Enum


    Public m_JokenSql As New System.Text.StringBuilder

    '******************************************************************************
    '処理名　:帳票出力データの取得（倉庫別商品順）
    '返り値　：０＝正常、-1＝警告、＜-1＝エラー
    '引数　　：PO_ds=印刷用データセット
    '　　　　：PO_ErrMsg=エラーの時のエラーメッセージ
    '機能　　：
    '備考　　：
    '******************************************************************************
    Public Function GetData_SoukoHin(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        ' Lists the warehouse codes present in the work table and fills one DataTable per
        ' warehouse, named after its code. A warehouse total goes at the end of each table, and
        ' one company total goes at the end of the last table. Empty tables are removed before any
        ' total is taken, so every table that stays has at least one data row.
        Dim strSql As New System.Text.StringBuilder

        Dim ds1 As DataSet = Nothing
        ' goke_group is set up again for every warehouse table. goke_kaisya lives across the whole
        ' loop and receives each warehouse total; it is labelled from FK01.gstrKaiRyk below.
        Dim goke_group As gokei = Nothing
        Dim goke_kaisya As gokei = Nothing

        ' The result stays -255 on every early exit: a failed query, cancellation and the
        ' exception path. Only the normal end of the Try block sets 0.
        GetData_SoukoHin = -255

        Try
            PO_ErrMsg = ""

            '会社計クリア
            goke_kaisya.Initialize(Nothing, FK01.gstrKaiRyk)

            ' Reads the DISTINCT warehouse codes of the current TANID in code order. That order
            ' becomes the order of the tables in PO_ds and therefore of the report sections.
            strSql.Length = 0
            strSql.AppendLine("SELECT DISTINCT SOUKO_CD FROM WLZ11_ZAIKO_1 WHERE ")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' ")
            strSql.AppendLine("ORDER BY SOUKO_CD ")
            ds1 = New DataSet
            'ワーク１より倉庫コード取得
            If gcnnMain.ExecuteAdapter(strSql.ToString, ds1, "") < 0 Then
                PO_ErrMsg = "グループコードの読み込みに失敗しました（倉庫別商品・ﾛｯﾄ順）"
                Exit Function
            End If

            'バー初期化
            m_frmSyori.SetBarValue(ds1.Tables(0).Rows.Count, 0, 0)

            ' The progress bar was sized to the number of warehouse codes, and the loop advances
            ' it by one per code, whether or not that code's table survives.
            Dim i As Integer
            For i = 0 To ds1.Tables(0).Rows.Count - 1

                ' The trimmed code goes into SubMakeSql_ReadWk1 before the substitution below. The
                ' WHERE clause therefore compares with the code as it was read, not with the
                ' full-width replacement.
                Dim code As String = ds1.Tables(0).Rows(i).Item("SOUKO_CD").ToString.Trim

                'ワーク１より残高のある商品を取得
                strSql.Length = 0
                strSql.Append(SubMakeSql_ReadWk1(code))

                ' A blank code becomes a full-width space only for the DataTable name. The table
                ' filled next and then looked up or removed by name then never has an empty name.
                If code = "" Then
                    code = "　"
                End If
                ' Fills a table named after the code into PO_ds. A result below zero from
                ' ExecuteAdapter is treated as failure and ends the function with -255.
                If gcnnMain.ExecuteAdapter(strSql.ToString, PO_ds, code) < 0 Then
                    PO_ErrMsg = "商品在庫一覧データの読み込みに失敗しました（倉庫別商品順）"
                    Exit Function
                End If

                ' When every row of the warehouse was filtered out the table is empty. Removing it
                ' means no warehouse total is built and nothing from it reaches the company total.
                If PO_ds.Tables(code).Rows.Count = 0 Then
                    PO_ds.Tables.Remove(code)
                Else

                    ' The table filled in this pass is addressed as the last one in the
                    ' collection, since it was just added.
                    With PO_ds.Tables(PO_ds.Tables.Count - 1)

                        Dim dr As DataRow = Nothing

                        '反復前処理-----------------------------
                        Dim iRowCnt As Integer = .Rows.Count
                        Dim z As Integer
                        ' EditData_Tanka recomputes the displayed TANKA of every data row before
                        ' any totals are taken. The totals themselves never use TANKA;
                        ' MakeGokeiRow derives its own.
                        For z = 0 To .Rows.Count - 1
                            dr = .Rows(z)
                            Call EditData_Tanka(dr)
                        Next
                        '==============================================

                        Call goke_group.Initialize(Nothing, .Rows(0).Item("GROUP_NM"))


                        ' Row 0 is added before the loop, which starts at 1. After the loop, z
                        ' equals the row count: with 3 rows the loop ends at z = 3, and with 1 row
                        ' the body never runs and z stays 1. InsertAt(dr, z) therefore appends the
                        ' warehouse total after the last data row.
                        dr = .Rows(0)
                        Call goke_group.Kasan(dr)
                        For z = 1 To iRowCnt - 1
                            dr = .Rows(z)
                            Call goke_group.Kasan(dr)
                        Next

                        dr = .NewRow
                        ' MakeGokeiRow fills the new row from goke_group and marks it with
                        ' GOKEI_ROW = Gropu (2). Its label is built from the GROUP_NM of the
                        ' table's first row.
                        Call MakeGokeiRow(dr, goke_group, GokeiRowFl.Gropu)
                        .Rows.InsertAt(dr, z)

                        ' The warehouse total is added to the company total only after its own row
                        ' exists, so the company figure is the sum of the printed warehouse
                        ' totals.
                        Call goke_kaisya.GokeiKasan(goke_group)
                        iRowCnt += 1
                        z += 1
                    End With

                End If

                'プログレスバー更新 
                m_frmSyori.CountUp(1)
                ' DoEvents lets the progress form repaint and handle a click on its cancel button
                ' before CancelClicked is read on the next line.
                Application.DoEvents()

                '中止ボタンが押されていたら中止 
                If m_frmSyori.CancelClicked = True Then
                    PO_ErrMsg = "処理を中止しました。"
                    ' Cancelling returns -255 with a message. Tables already filled remain in
                    ' PO_ds without a company total, so the caller has to check the result before
                    ' printing.
                    Exit Function
                End If

            Next i

            ' Released here on the normal path. The Finally block repeats the release for the
            ' early exits and the exception path, and it tests for Nothing so it does nothing
            ' after this line.
            ds1.Dispose()
            ds1 = Nothing


            '会社計行の追加
            If PO_ds.Tables.Count > 0 Then
                ' Runs only when PO_ds holds at least one table. The company total goes after the
                ' last warehouse's total, at the very end of the last table.
                With PO_ds.Tables(PO_ds.Tables.Count - 1)
                    Dim dr As DataRow = .NewRow
                    Call MakeGokeiRow(dr, goke_kaisya, GokeiRowFl.Kaisya)
                    .Rows.Add(dr)
                End With
            End If

            GetData_SoukoHin = 0
            Exit Function

        Catch ex As Exception
            ' On an exception the result stays -255, and PO_ErrMsg gets the exception text plus
            ' the declaring type and name of this method.
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function
        Finally
            '解放
            If ds1 IsNot Nothing Then
                ' Finally runs on every exit, including the Exit Function statements inside Try
                ' and Catch, so the code-list DataSet is released however the function ends. An
                ' error from Dispose is swallowed so it cannot replace the result.
                Try
                    ds1.Dispose()
                    ds1 = Nothing
                Catch ex As Exception
                End Try
            End If

        End Try

    End Function

    '******************************************************************************
    '処理名　:帳票出力データの取得（商品順）
    '返り値　：０＝正常、-1＝警告、＜-1＝エラー
    '引数　　：PO_ds=印刷用データセット
    '　　　　：PO_ErrMsg=エラーの時のエラーメッセージ
    '機能　　：
    '備考　　：
    '******************************************************************************
    Public Function GetData_Hin(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        ' Reads the whole selection into one table named 商品順 and recomputes each row's displayed
        ' price. It then appends one company total. There is no group level in this layout, so no
        ' intermediate totals are inserted.
        Dim strSql As New System.Text.StringBuilder

        Dim goke_kaisya As gokei = Nothing

        GetData_Hin = -255

        Try
            PO_ErrMsg = ""

            '会社計クリア
            goke_kaisya.Initialize(Nothing, FK01.gstrKaiRyk)


            ' One fixed table name is enough because there is only one table. SubMakeSql_ReadWk1
            ' adds no group filter for the product layout, so the empty argument is not used.
            Dim idx1 As String = "商品順"
            strSql.Length = 0
            strSql.Append(SubMakeSql_ReadWk1(""))
            If gcnnMain.ExecuteAdapter(strSql.ToString, PO_ds, idx1) < 0 Then

                PO_ErrMsg = "商品在庫一覧データの読み込みに失敗しました（商品順）"
                Exit Function
            End If

            ' An empty result drops the table instead of keeping a table that would hold only a
            ' total row.
            If PO_ds.Tables(idx1).Rows.Count = 0 Then
                PO_ds.Tables.Remove(idx1)
            Else

                With PO_ds.Tables(PO_ds.Tables.Count - 1)
                    Dim dr As DataRow = Nothing

                    '反復前処理-----------------------------
                    Dim iRowCnt As Integer = .Rows.Count
                    Dim z As Integer
                    For z = 0 To .Rows.Count - 1
                        dr = .Rows(z)
                        Call EditData_Tanka(dr)
                    Next
                    '==============================================
                    dr = .Rows(0)
                    ' With no group level, the company total is built by adding each data row
                    ' directly, starting with row 0 and then rows 1 to the end.
                    Call goke_kaisya.Kasan(dr)
                    For z = 1 To iRowCnt - 1
                        dr = .Rows(z)
                        Call goke_kaisya.Kasan(dr)
                    Next

                End With

            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            ' The bar advances once, after the single read; cancellation is only checked at this
            ' point, after all the data has been fetched.
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            '会社計行の追加
            If PO_ds.Tables.Count > 0 Then
                With PO_ds.Tables(PO_ds.Tables.Count - 1)
                    Dim dr As DataRow = .NewRow
                    Call MakeGokeiRow(dr, goke_kaisya, GokeiRowFl.Kaisya)
                    .Rows.Add(dr)
                End With
            End If

            ' This function creates no DataSet of its own, so unlike the grouped variants it needs
            ' no Finally block.
            GetData_Hin = 0

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
        End Try


    End Function
    '******************************************************************************
    '処理名　:帳票出力データの取得（商品分類（１～６）このコード順）
    '返り値　：０＝正常、-1＝警告、＜-1＝エラー
    '引数　　：PO_ds=印刷用データセット
    '　　　　：PO_ErrMsg=エラーの時のエラーメッセージ
    '機能　　：
    '備考　　：
    '******************************************************************************
    Public Function GetData_BnrHin(ByVal PI_HinBnrNo As Integer, ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        ' Same flow as GetData_SoukoHin, with classification code HIN_BNR_CDn as the group.
        ' PI_HinBnrNo (1 to 6) picks the column for the DISTINCT list. SubMakeSql_ReadWk1 picks
        ' its column from m_Joken.Tyohyo instead, so the two must agree: for Bnr2Hin, PI_HinBnrNo
        ' must be 2.
        Dim strSql As New System.Text.StringBuilder

        Dim ds1 As DataSet = Nothing
        Dim goke_group As gokei = Nothing
        Dim goke_kaisya As gokei = Nothing

        GetData_BnrHin = -255

        Try
            PO_ErrMsg = ""

            '会社計クリア
            goke_kaisya.Initialize(Nothing, FK01.gstrKaiRyk)

            strSql.Length = 0
            ' The number is concatenated into the column name. For example, PI_HinBnrNo = 4 reads
            ' DISTINCT HIN_BNR_CD4 ordered by HIN_BNR_CD4, and the loop then reads the value under
            ' the same column name.
            strSql.AppendLine("SELECT DISTINCT HIN_BNR_CD" & PI_HinBnrNo & " FROM WLZ11_ZAIKO_1 WHERE ")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' ")
            strSql.AppendLine("ORDER BY HIN_BNR_CD" & PI_HinBnrNo & " ")
            ds1 = New DataSet
            'ワーク１より商品分類コード取得
            If gcnnMain.ExecuteAdapter(strSql.ToString, ds1, "") < 0 Then
                PO_ErrMsg = "グループコードの読み込みに失敗しました（商品分類" & PI_HinBnrNo & "別商品ｺｰﾄﾞ順）"
                Exit Function
            End If

            'バー初期化
            m_frmSyori.SetBarValue(ds1.Tables(0).Rows.Count, 0, 0)

            Dim i As Integer
            For i = 0 To ds1.Tables(0).Rows.Count - 1

                ' Products without a classification were stored as a single space by
                ' FncMakeWk1_All's IsNull. Trim turns that into an empty string here, which the
                ' check below maps to a full-width table name.
                Dim code As String = ds1.Tables(0).Rows(i).Item("HIN_BNR_CD" & PI_HinBnrNo).ToString.Trim

                'ワーク１より残高のある商品を取得
                strSql.Length = 0
                strSql.Append(SubMakeSql_ReadWk1(code))

                ' As in GetData_SoukoHin, the query text was built from the empty code before this
                ' line, so it still selects the rows stored with a blank classification.
                If code = "" Then
                    code = "　"
                End If
                If gcnnMain.ExecuteAdapter(strSql.ToString, PO_ds, code) < 0 Then
                    PO_ErrMsg = "商品在庫一覧データの読み込みに失敗しました（商品分類" & PI_HinBnrNo & "別商品ｺｰﾄﾞ順）"
                    Exit Function
                End If

                If PO_ds.Tables(code).Rows.Count = 0 Then
                    PO_ds.Tables.Remove(code)
                Else

                    With PO_ds.Tables(PO_ds.Tables.Count - 1)

                        Dim dr As DataRow = Nothing

                        '反復前処理-----------------------------
                        Dim iRowCnt As Integer = .Rows.Count
                        Dim z As Integer
                        For z = 0 To .Rows.Count - 1
                            dr = .Rows(z)
                            Call EditData_Tanka(dr)
                        Next
                        '==============================================

                        Call goke_group.Initialize(Nothing, .Rows(0).Item("GROUP_NM"))

                        dr = .Rows(0)
                        Call goke_group.Kasan(dr)
                        For z = 1 To iRowCnt - 1
                            dr = .Rows(z)
                            Call goke_group.Kasan(dr)
                        Next

                        dr = .NewRow
                        Call MakeGokeiRow(dr, goke_group, GokeiRowFl.Gropu)
                        ' For n data rows the loop leaves z at n (at 1 when there is a single
                        ' row), so the classification total lands after the last product row.
                        .Rows.InsertAt(dr, z)

                        ' The classification total feeds the company total, which is written once
                        ' after every classification has been processed.
                        Call goke_kaisya.GokeiKasan(goke_group)
                        iRowCnt += 1
                        z += 1
                    End With

                End If

                'プログレスバー更新 
                m_frmSyori.CountUp(1)
                Application.DoEvents()

                '中止ボタンが押されていたら中止 
                If m_frmSyori.CancelClicked = True Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If

            Next i

            ds1.Dispose()
            ds1 = Nothing


            '会社計行の追加
            If PO_ds.Tables.Count > 0 Then
                With PO_ds.Tables(PO_ds.Tables.Count - 1)
                    Dim dr As DataRow = .NewRow
                    Call MakeGokeiRow(dr, goke_kaisya, GokeiRowFl.Kaisya)
                    .Rows.Add(dr)
                End With
            End If

            GetData_BnrHin = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function
        Finally
            '解放
            If ds1 IsNot Nothing Then
                Try
                    ds1.Dispose()
                    ds1 = Nothing
                Catch ex As Exception
                End Try
            End If

        End Try

    End Function

    '******************************************************************************
    '処理名　:帳票出力データの取得（商品分類（１～６）順）
    '返り値　：０＝正常、-1＝警告、＜-1＝エラー
    '引数　　：PO_ds=印刷用データセット
    '　　　　：PO_ErrMsg=エラーの時のエラーメッセージ
    '機能　　：
    '備考　　：
    '******************************************************************************
    Public Function GetData_Bnr(ByVal PI_HinBnrNo As Integer, ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        ' Lists one line per classification value in a single table, then appends a company total.
        ' SubMakeSql_ReadWk1 groups by HIN_BNR_CDn and HIN_BNR_NMn for the Bnr1 to Bnr6 layouts,
        ' taking n from m_Joken.Tyohyo. PI_HinBnrNo appears only in the error messages.
        Dim strSql As New System.Text.StringBuilder

        Dim goke_kaisya As gokei = Nothing

        GetData_Bnr = -255

        Try
            PO_ErrMsg = ""

            '会社計クリア
            goke_kaisya.Initialize(Nothing, FK01.gstrKaiRyk)

            ' Fixed table name. The query covers every classification value at once, so no
            ' per-group loop or group totals are needed.
            Dim idx1 As String = "商品分類Ｘ順"
            strSql.Length = 0
            strSql.Append(SubMakeSql_ReadWk1(""))
            If gcnnMain.ExecuteAdapter(strSql.ToString, PO_ds, idx1) < 0 Then

                PO_ErrMsg = "商品在庫一覧データの読み込みに失敗しました（商品分類" & PI_HinBnrNo & "順）"
                Exit Function
            End If

            If PO_ds.Tables(idx1).Rows.Count = 0 Then
                PO_ds.Tables.Remove(idx1)
            Else

                With PO_ds.Tables(PO_ds.Tables.Count - 1)
                    Dim dr As DataRow = Nothing

                    '反復前処理-----------------------------
                    Dim iRowCnt As Integer = .Rows.Count
                    Dim z As Integer
                    ' The query selects '' as TANA_HOU_NM for this layout, so EditData_Tanka
                    ' matches neither price label and leaves the 0.00 TANKA in place.
                    For z = 0 To .Rows.Count - 1
                        dr = .Rows(z)
                        Call EditData_Tanka(dr)
                    Next
                    '==============================================

                    dr = .Rows(0)
                    ' Every line is added straight into the company total, in the same way as the
                    ' product layout.
                    Call goke_kaisya.Kasan(dr)
                    For z = 1 To iRowCnt - 1
                        dr = .Rows(z)
                        Call goke_kaisya.Kasan(dr)
                    Next

                End With

            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            '会社計行の追加
            If PO_ds.Tables.Count > 0 Then
                With PO_ds.Tables(PO_ds.Tables.Count - 1)
                    Dim dr As DataRow = .NewRow
                    Call MakeGokeiRow(dr, goke_kaisya, GokeiRowFl.Kaisya)
                    .Rows.Add(dr)
                End With
            End If

            GetData_Bnr = 0

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
        End Try


    End Function

    '******************************************************************************
    '処理名　:帳票出力データの取得（倉庫別商品ロット順）
    '返り値　：０＝正常、-1＝警告、＜-1＝エラー
    '引数　　：PO_ds=印刷用データセット
    '　　　　：PO_ErrMsg=エラーの時のエラーメッセージ
    '機能　　：
    '備考　　：
    '******************************************************************************
    Public Function GetData_SoukoHinLot(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        ' Groups by warehouse like GetData_SoukoHin, but adds a product level inside each
        ' warehouse table. A product total is inserted whenever MEISAI_CD changes, then the last
        ' product's total and the warehouse total are appended. Each warehouse total feeds the
        ' company total.
        Dim strSql As New System.Text.StringBuilder

        Dim ds1 As DataSet = Nothing
        ' goke_meisai holds the running total of the current product, goke_group that of the
        ' current warehouse, and goke_kaisya that of the whole run.
        Dim goke_meisai As gokei = Nothing
        Dim goke_group As gokei = Nothing
        Dim goke_kaisya As gokei = Nothing

        GetData_SoukoHinLot = -255

        Try
            PO_ErrMsg = ""

            '会社計クリア
            goke_kaisya.Initialize(Nothing, FK01.gstrKaiRyk)

            strSql.Length = 0
            strSql.AppendLine("SELECT DISTINCT SOUKO_CD FROM WLZ11_ZAIKO_1 WHERE ")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' ")
            strSql.AppendLine("ORDER BY SOUKO_CD ")
            ds1 = New DataSet
            'ワーク１より倉庫コード取得
            If gcnnMain.ExecuteAdapter(strSql.ToString, ds1, "") < 0 Then
                PO_ErrMsg = "グループコードの読み込みに失敗しました（倉庫別商品・ﾛｯﾄ順）"
                Exit Function
            End If

            'バー初期化
            m_frmSyori.SetBarValue(ds1.Tables(0).Rows.Count, 0, 0)

            Dim i As Integer
            For i = 0 To ds1.Tables(0).Rows.Count - 1

                Dim code As String = ds1.Tables(0).Rows(i).Item("SOUKO_CD").ToString.Trim

                'ワーク１より残高のある商品を取得
                strSql.Length = 0
                strSql.Append(SubMakeSql_ReadWk1(code))

                If code = "" Then
                    code = "　"
                End If
                If gcnnMain.ExecuteAdapter(strSql.ToString, PO_ds, code) < 0 Then
                    PO_ErrMsg = "商品在庫一覧データの読み込みに失敗しました（倉庫別商品・ﾛｯﾄ順）"
                    Exit Function
                End If

                If PO_ds.Tables(code).Rows.Count = 0 Then
                    PO_ds.Tables.Remove(code)
                Else

                    With PO_ds.Tables(PO_ds.Tables.Count - 1)

                        Dim dr As DataRow = Nothing
                        ' iRowCnt grows with each inserted total, so the loop bound keeps covering
                        ' the data rows that the insertions push further down.
                        Dim iRowCnt As Integer = .Rows.Count

                        dr = Nothing
                        ' Both levels start at zero and take their labels from the first row:
                        ' GROUP_NM for the warehouse and MEISAI_NM for the first product.
                        goke_group.Initialize(dr, .Rows(0).Item("GROUP_NM"))

                        dr = Nothing
                        goke_meisai.Initialize(dr, .Rows(0).Item("MEISAI_NM"))

                        ' Set after a product total has been inserted. The next pass then restarts
                        ' goke_meisai with the name of the row that now follows that total.
                        Dim bWriteZan As Boolean = False    '出力済み

                        Dim z As Integer = 0
                        ' Example with rows A, A, B. At z = 0 and z = 1 the A rows are added. At z
                        ' = 2 the codes differ, so an A total T is inserted at 2, giving A, A, T,
                        ' B and a count of 4. At z = 3 goke_meisai restarts with B's name, and
                        ' because T has GOKEI_ROW 1, B is added. The loop ends at z = 4, and the B
                        ' total and the warehouse total follow: A, A, T(A), B, T(B), T(warehouse).
                        Do While z < iRowCnt

                            If bWriteZan = True Then
                                dr = Nothing
                                goke_meisai.Initialize(dr, .Rows(z).Item("MEISAI_NM"))
                                bWriteZan = False
                            End If

                            ' A break needs the previous row to be a data row (GOKEI_ROW 0) and a
                            ' different trimmed MEISAI_CD. AndAlso stops before the code
                            ' comparison when z is 0 or the previous row is a total, so an
                            ' inserted total never triggers another break.
                            If z <> 0 AndAlso CInt(.Rows(z - 1).Item("GOKEI_ROW")) = 0 _
                                    AndAlso CStr(.Rows(z).Item("MEISAI_CD")).Trim <> CStr(.Rows(z - 1).Item("MEISAI_CD")).Trim Then
                                dr = .NewRow
                                Call MakeGokeiRow(dr, goke_meisai, GokeiRowFl.Meisai)
                                ' Inserting at z places the total before the current row, which
                                ' moves to z + 1. The z += 1 below lands on that same row, which
                                ' is then summed on the next pass.
                                .Rows.InsertAt(dr, z)
                                '上の明細計はグループにも足されます
                                Call goke_group.GokeiKasan(goke_meisai)
                                iRowCnt += 1
                                bWriteZan = True
                            Else
                                dr = .Rows(z)
                                ' Rows of the same product are added into goke_meisai, and nothing
                                ' is added to goke_group until that product's total row is
                                ' written.
                                Call goke_meisai.Kasan(dr)
                            End If
                            z += 1
                        Loop

                        ' After the loop z equals the grown row count, so the last product's total
                        ' and then the warehouse total are both appended at the end of the table.
                        dr = .NewRow
                        Call MakeGokeiRow(dr, goke_meisai, GokeiRowFl.Meisai)
                        .Rows.InsertAt(dr, z)
                        '上の明細計はグループにも足されます
                        Call goke_group.GokeiKasan(goke_meisai)
                        iRowCnt += 1
                        z += 1

                        dr = .NewRow
                        Call MakeGokeiRow(dr, goke_group, GokeiRowFl.Gropu)
                        .Rows.InsertAt(dr, z)

                        ' As with the product totals, the warehouse total reaches the company
                        ' total only through GokeiKasan, after its own row has been inserted.
                        Call goke_kaisya.GokeiKasan(goke_group)
                        iRowCnt += 1
                        z += 1
                    End With

                End If

                'プログレスバー更新 
                m_frmSyori.CountUp(1)
                Application.DoEvents()

                '中止ボタンが押されていたら中止 
                If m_frmSyori.CancelClicked = True Then
                    PO_ErrMsg = "処理を中止しました。"
                    Exit Function
                End If

            Next i

            ds1.Dispose()
            ds1 = Nothing


            '会社計行の追加
            If PO_ds.Tables.Count > 0 Then
                With PO_ds.Tables(PO_ds.Tables.Count - 1)
                    Dim dr As DataRow = .NewRow
                    Call MakeGokeiRow(dr, goke_kaisya, GokeiRowFl.Kaisya)
                    .Rows.Add(dr)
                End With
            End If

            GetData_SoukoHinLot = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function
        Finally
            '解放
            If ds1 IsNot Nothing Then
                Try
                    ds1.Dispose()
                    ds1 = Nothing
                Catch ex As Exception
                End Try
            End If

        End Try

    End Function

    ''' <summary>
    ''' Turns a total into a DataRow of the caller's table. The label is the total's name wrapped as
    ''' ＊name計 ＊, GOKEI_ROW records the level, all thirteen figures are copied, and the product and
    ''' lot text columns are blanked so the row carries no product data.
    ''' </summary>
    Private Sub MakeGokeiRow(ByRef PO_dr As DataRow, ByRef PI_gokei As gokei, ByVal PI_GokeiFl As GokeiRowFl)
        PO_dr("MEISAI_NM") = "＊" & PI_gokei.nm & "計 ＊"
        PO_dr("GOKEI_ROW") = PI_GokeiFl
        PO_dr("ZEN_ZAN_SUR") = PI_gokei.surKurikosi
        PO_dr("ZEN_ZAN_JUR") = PI_gokei.jurKurikosi
        PO_dr("SIR_SUR") = PI_gokei.surSir
        PO_dr("SIR_JUR") = PI_gokei.jurSir
        PO_dr("URI_SUR") = PI_gokei.surUri
        PO_dr("URI_JUR") = PI_gokei.jurUri
        PO_dr("NYU_SUR") = PI_gokei.surNyu
        PO_dr("NYU_JUR") = PI_gokei.jurNyu
        PO_dr("SYU_SUR") = PI_gokei.surSyu
        PO_dr("SYU_JUR") = PI_gokei.jurSyu
        PO_dr("KON_ZAN_SUR") = PI_gokei.surZan
        PO_dr("KON_ZAN_JUR") = PI_gokei.jurZan
        PO_dr("KON_ZAN_KIN") = PI_gokei.zanKin

        PO_dr("HIN_CD_HIHYOJI") = ""
        PO_dr("GROUP_CD") = ""
        PO_dr("GROUP_NM") = ""
        PO_dr("MEISAI_CD") = ""
        PO_dr("KIKAKU") = ""
        PO_dr("LOT_NO") = ""
        PO_dr("LOT_RENBAN") = 0
        PO_dr("LOT_IN_YMD") = ""
        PO_dr("TANA_HOU_NM") = ""
        PO_dr("TANKA") = 0
        ' TANKA becomes the closing amount divided by the closing quantity, passed to
        ' Com07.COM07_RoundDecimal with gKetaTANKA_SYOSU_DISP and the Down rounding kind. For
        ' example, KON_ZAN_KIN 1500 over KON_ZAN_SUR 15 gives 100. A zero quantity keeps the 0 set
        ' just above, avoiding a division by zero.
        If CDec(PO_dr("KON_ZAN_SUR")) <> 0 Then
            PO_dr("TANKA") = Com07.COM07_RoundDecimal(CDec(PO_dr("KON_ZAN_KIN")) / CDec(PO_dr("KON_ZAN_SUR")), gKetaTANKA_SYOSU_DISP, Com07.Com07_RoundKbn.Down, False)
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the displayed TANKA of a data row as closing amount over closing quantity, but
    ''' only for rows labelled 倉庫移動平均 or ﾛｯﾄ原価. Every other row keeps the TANKA it had in the work
    ''' table.
    ''' </summary>
    Private Sub EditData_Tanka(ByRef PI_dr As DataRow)
        '単価再計算（見た目用）-------------------------------------------------------
        Select Case m_Joken.Tyohyo
            Case TyohyoSyu.Hin  '商品順
                If CStr(PI_dr("TANA_HOU_NM")) = "倉庫移動平均" Or
                    CStr(PI_dr("TANA_HOU_NM")) = "ﾛｯﾄ原価" Then
                End If
            Case TyohyoSyu.SoukoHin '倉庫別商品順
                If CStr(PI_dr("TANA_HOU_NM")) = "ﾛｯﾄ原価" Then
                End If
            Case TyohyoSyu.Bnr1Hin To TyohyoSyu.Bnr6Hin '商品分類別商品順
                If CStr(PI_dr("TANA_HOU_NM")) = "倉庫移動平均" Or
                    CStr(PI_dr("TANA_HOU_NM")) = "ﾛｯﾄ原価" Then
                End If
            Case TyohyoSyu.Bnr1 To TyohyoSyu.Bnr6 '商品分類順
                If CStr(PI_dr("TANA_HOU_NM")) = "倉庫移動平均" Or
                    CStr(PI_dr("TANA_HOU_NM")) = "ﾛｯﾄ原価" Then
                End If
            Case Else

        End Select

        ' A DBNull closing quantity leaves the row untouched, which also keeps the CDec below from
        ' failing on it.
        If IsDBNull(PI_dr("KON_ZAN_SUR")) Then
            Exit Sub
        End If

        ' With a zero closing quantity the work-table price stays, since there is nothing to
        ' divide by.
        If CDec(PI_dr("KON_ZAN_SUR")) <> 0 Then
            If CStr(PI_dr("TANA_HOU_NM")) = "倉庫移動平均" Or
                CStr(PI_dr("TANA_HOU_NM")) = "ﾛｯﾄ原価" Then

                ' The product's KNG_HSU_FL chooses the rounding kind passed to COM07_RoundDecimal:
                ' Up, UpDown, or Down for any other value. Both sides are compared as text after
                ' the enum is converted to its number. For example, amount 1000 over quantity 3 is
                ' about 333.33 before rounding.
                If PI_dr("KNG_HSU_FL").ToString = CInt(FKDef.genmKngHsuFl.Up).ToString Then
                    PI_dr("TANKA") = Com07.COM07_RoundDecimal(CDec(PI_dr("KON_ZAN_KIN")) / CDec(PI_dr("KON_ZAN_SUR")), gKetaTANKA_SYOSU_DISP, Com07.Com07_RoundKbn.Up, False)
                ElseIf PI_dr("KNG_HSU_FL").ToString = CInt(FKDef.genmKngHsuFl.UpDown).ToString Then
                    PI_dr("TANKA") = Com07.COM07_RoundDecimal(CDec(PI_dr("KON_ZAN_KIN")) / CDec(PI_dr("KON_ZAN_SUR")), gKetaTANKA_SYOSU_DISP, Com07.Com07_RoundKbn.UpDown, False)
                Else
                    PI_dr("TANKA") = Com07.COM07_RoundDecimal(CDec(PI_dr("KON_ZAN_KIN")) / CDec(PI_dr("KON_ZAN_SUR")), gKetaTANKA_SYOSU_DISP, Com07.Com07_RoundKbn.Down, False)
                End If

            End If
        End If
    End Sub

    '******************************************************************************
    '処理名　:ワークテーブルからデータ取得用SQL生成
    '機能　　：
    '引数　　：PI_GroupCd=グループコード
    '備考　　：
    '******************************************************************************
    Public Function SubMakeSql_ReadWk1(ByVal PI_GroupCd As String) As String
        ' Builds the SELECT that reads the work rows of the current TANID and company back for the
        ' current layout. Every layout returns the same column names: GROUP_CD/GROUP_NM,
        ' MEISAI_CD/MEISAI_NM, the lot columns, the price columns and the SUMs. Unused columns are
        ' filled with constants, so the GetData_* functions, EditData_Tanka and MakeGokeiRow can
        ' rely on fixed names.
        Dim strSql As New System.Text.StringBuilder
        Dim lIndex As Integer = 0

        ' lIndex is the classification number 1 to 6, taken from the layout's position within its
        ' range. For example, Bnr3Hin (5) gives 5 - 3 + 1 = 3, and Bnr3 (11) gives 11 - 9 + 1 = 3.
        ' Other layouts leave it at 0 and never use it.
        Select Case m_Joken.Tyohyo
            Case TyohyoSyu.Bnr1Hin To TyohyoSyu.Bnr6Hin '商品分類別商品順
                lIndex = m_Joken.Tyohyo - TyohyoSyu.Bnr1Hin + 1
            Case TyohyoSyu.Bnr1 To TyohyoSyu.Bnr6 '商品分類順
                lIndex = m_Joken.Tyohyo - TyohyoSyu.Bnr1 + 1
            Case Else
        End Select

        strSql.Length = 0
        'ワーク１より残高のある商品を取得
        strSql.AppendLine("SELECT ")
        ' Every data row carries GOKEI_ROW 0, which is the marker GetData_SoukoHinLot uses to tell
        ' data rows from the totals it inserts.
        strSql.AppendLine(" 0 AS GOKEI_ROW, ")
        Select Case m_Joken.Tyohyo
            ' Product layout: no group columns, and the product code and name are the detail
            ' columns.
            Case TyohyoSyu.Hin  '商品順

                strSql.AppendLine(" '' AS GROUP_CD, '' AS GROUP_NM,")
                strSql.AppendLine(" HIN_CD AS MEISAI_CD, HIN_NM AS MEISAI_NM, ")
                strSql.AppendLine(" KIKAKU, ")
                strSql.AppendLine(" 0 AS LOT_RENBAN, '' AS LOT_NO, ")
                strSql.AppendLine(" '' AS LOT_IN_YMD, ")
                strSql.AppendLine(" '' AS SELL_BY_YMD, ")
                strSql.AppendLine(" HIN_KM,")
                strSql.AppendLine(" TANA_HOU_NM,")
                strSql.AppendLine(" KNG_HSU_FL, ")
                strSql.AppendLine(" TANKA,")
                strSql.AppendLine(" HIN_CD_HIHYOJI, ")

            ' Warehouse layouts use SOUKO_CD as the group and label it with SOUKO_RM, which gives
            ' the warehouse total its name in MakeGokeiRow.
            Case TyohyoSyu.SoukoHin '倉庫別商品順

                strSql.AppendLine(" SOUKO_CD AS GROUP_CD, SOUKO_RM AS GROUP_NM,")
                strSql.AppendLine(" HIN_CD AS MEISAI_CD, HIN_NM AS MEISAI_NM, ")
                strSql.AppendLine(" KIKAKU, ")
                strSql.AppendLine(" 0 AS LOT_RENBAN, '' AS LOT_NO, ")
                strSql.AppendLine(" '' AS LOT_IN_YMD, ")
                strSql.AppendLine(" '' AS SELL_BY_YMD, ")
                strSql.AppendLine(" HIN_KM,")
                strSql.AppendLine(" TANA_HOU_NM,")
                strSql.AppendLine(" KNG_HSU_FL, ")
                strSql.AppendLine(" TANKA,")
                strSql.AppendLine(" HIN_CD_HIHYOJI, ")

            ' Only this layout selects the real lot columns. The others return 0 or '' for them so
            ' the table keeps the same shape across layouts.
            Case TyohyoSyu.SoukoHinLot  '倉庫別商品ロット順

                strSql.AppendLine(" SOUKO_CD AS GROUP_CD, SOUKO_RM AS GROUP_NM,")
                strSql.AppendLine(" HIN_CD AS MEISAI_CD, HIN_NM AS MEISAI_NM, ")
                strSql.AppendLine(" KIKAKU, ")
                strSql.AppendLine(" LOT_RENBAN, LOT_NO, ")
                strSql.AppendLine(" LOT_IN_YMD, ")
                strSql.AppendLine(" SELL_BY_YMD, ")
                strSql.AppendLine(" HIN_KM AS HIN_KM,")
                strSql.AppendLine(" TANA_HOU_NM,")
                strSql.AppendLine(" KNG_HSU_FL, ")
                strSql.AppendLine(" TANKA,")
                strSql.AppendLine(" HIN_CD_HIHYOJI, ")

            ' The classification code and name of number lIndex become the group, and the product
            ' the detail. For Bnr2Hin this reads HIN_BNR_CD2 and HIN_BNR_NM2.
            Case TyohyoSyu.Bnr1Hin To TyohyoSyu.Bnr6Hin '商品分類別商品順

                strSql.AppendLine(" HIN_BNR_CD" & lIndex & " AS GROUP_CD, HIN_BNR_NM" & lIndex & " AS GROUP_NM,")
                strSql.AppendLine(" HIN_CD AS MEISAI_CD, HIN_NM AS MEISAI_NM, ")
                strSql.AppendLine(" KIKAKU, ")
                strSql.AppendLine(" 0 AS LOT_RENBAN, '' AS LOT_NO, ")
                strSql.AppendLine(" '' AS LOT_IN_YMD, ")
                strSql.AppendLine(" '' AS SELL_BY_YMD, ")
                strSql.AppendLine(" HIN_KM,")
                strSql.AppendLine(" TANA_HOU_NM,")
                strSql.AppendLine(" KNG_HSU_FL, ")
                strSql.AppendLine(" TANKA,")
                strSql.AppendLine(" HIN_CD_HIHYOJI, ")

            ' Classification layout: the classification itself is the detail, and the
            ' product-level columns are constants. KNG_HSU_FL is the UpDown value and TANKA is
            ' 0.00, so every column the callers touch still exists.
            Case TyohyoSyu.Bnr1 To TyohyoSyu.Bnr6 '商品分類順

                strSql.AppendLine(" '' AS GROUP_CD, '' AS GROUP_NM,")
                strSql.AppendLine(" HIN_BNR_CD" & lIndex & " AS MEISAI_CD, HIN_BNR_NM" & lIndex & " AS MEISAI_NM, ")
                strSql.AppendLine(" '' AS KIKAKU, ")
                strSql.AppendLine(" 0 AS LOT_RENBAN, '' AS LOT_NO, ")
                strSql.AppendLine(" '' AS LOT_IN_YMD, ")
                strSql.AppendLine(" '' AS SELL_BY_YMD, ")
                strSql.AppendLine(" '' AS HIN_KM,")
                strSql.AppendLine(" '' AS TANA_HOU_NM,")
                strSql.AppendLine(FKDef.genmKngHsuFl.UpDown & " AS KNG_HSU_FL, ")
                strSql.AppendLine(" 0.00 AS TANKA,")
                strSql.AppendLine(" '' AS HIN_CD_HIHYOJI, ")

            Case Else
        End Select
        ' The quantities, weights, closing amount and stock limits are summed over all work rows
        ' sharing one GROUP BY key. Because TANKA, TANA_HOU_NM and KNG_HSU_FL are part of that
        ' key, rows of one product with different unit prices stay on separate lines in the
        ' product layout.
        strSql.AppendLine(" SUM(ZEN_ZAN_SUR) AS ZEN_ZAN_SUR,")
        strSql.AppendLine(" SUM(ZEN_ZAN_JUR) AS ZEN_ZAN_JUR,")
        strSql.AppendLine(" SUM(SIR_SUR) AS SIR_SUR,")
        strSql.AppendLine(" SUM(SIR_JUR) AS SIR_JUR,")
        strSql.AppendLine(" SUM(URI_SUR) AS URI_SUR,")
        strSql.AppendLine(" SUM(URI_JUR) AS URI_JUR,")
        strSql.AppendLine(" SUM(NYU_SUR) AS NYU_SUR,")
        strSql.AppendLine(" SUM(NYU_JUR) AS NYU_JUR,")
        strSql.AppendLine(" SUM(SYU_SUR) AS SYU_SUR,")
        strSql.AppendLine(" SUM(SYU_JUR) AS SYU_JUR,")
        strSql.AppendLine(" SUM(KON_ZAN_SUR) AS KON_ZAN_SUR,")
        strSql.AppendLine(" SUM(KON_ZAN_JUR) AS KON_ZAN_JUR,")
        strSql.AppendLine(" SUM(KON_ZAN_KIN) AS KON_ZAN_KIN,")
        strSql.AppendLine(" SUM(SAITEI_ZAI) AS SAITEI_ZAI,")
        strSql.AppendLine(" SUM(SAIDAI_ZAI) AS SAIDAI_ZAI ")

        strSql.AppendLine("FROM ")
        strSql.AppendLine(" WLZ11_ZAIKO_1 ")
        strSql.AppendLine("WHERE ")

        ' The group filter is added only for the grouped layouts. For Hin and Bnr1 to Bnr6,
        ' PI_GroupCd is ignored and one query returns every line.
        Select Case m_Joken.Tyohyo
            Case TyohyoSyu.Hin  '商品順
            Case TyohyoSyu.SoukoHin '倉庫別商品順

                ' PI_GroupCd passes through Com06.Com06_ForSql before it is placed inside the
                ' quoted literal, as every user-supplied value in this module does.
                strSql.AppendLine(" SOUKO_CD = '" & Com06.Com06_ForSql(PI_GroupCd, False) & "' AND ")
            Case TyohyoSyu.SoukoHinLot  '倉庫別商品ロット順

                strSql.AppendLine(" SOUKO_CD = '" & Com06.Com06_ForSql(PI_GroupCd, False) & "' AND ")
            Case TyohyoSyu.Bnr1Hin To TyohyoSyu.Bnr6Hin '商品分類別商品順

                strSql.AppendLine(" HIN_BNR_CD" & lIndex & " = '" & Com06.Com06_ForSql(PI_GroupCd, False) & "' AND ")

            Case TyohyoSyu.Bnr1 To TyohyoSyu.Bnr6 '商品分類順

            Case Else
        End Select

        '商品在庫状態
        Select Case m_Joken.Zaiko
            ' Compares the closing quantity of each work row with that row's own minimum or
            ' maximum stock, before any aggregation.
            Case ZaikoJotai.WareOnly    '割れのみ
                strSql.AppendLine(" KON_ZAN_SUR < SAITEI_ZAI AND")
            Case ZaikoJotai.KoeOnly       '超えのみ
                strSql.AppendLine(" KON_ZAN_SUR > SAIDAI_ZAI AND")
        End Select

        ' Excludes rows with no purchase, sale, receipt or issue in the period, whatever their
        ' balances. Each optional condition ends with AND, and the fixed TANID and KAISYA_CD test
        ' at the end closes the chain, so any mix of switches produces a complete WHERE.
        If m_Joken.Jogai_Hassei0 = True Then
            strSql.AppendLine(" NOT(")
            strSql.AppendLine(" SIR_SUR = 0 AND")
            strSql.AppendLine(" SIR_JUR = 0 AND")
            strSql.AppendLine(" URI_SUR = 0 AND")
            strSql.AppendLine(" URI_JUR = 0 AND")
            strSql.AppendLine(" NYU_SUR = 0 AND")
            strSql.AppendLine(" NYU_JUR = 0 AND")
            strSql.AppendLine(" SYU_SUR = 0 AND ")
            strSql.AppendLine(" SYU_JUR = 0 ")
            strSql.AppendLine(" ) AND")
        End If

        ' Excludes rows whose opening quantity and opening weight are both zero.
        If m_Joken.Jogai_StartZan0 = True Then
            strSql.AppendLine(" NOT(")
            strSql.AppendLine(" ZEN_ZAN_SUR = 0 AND")
            strSql.AppendLine(" ZEN_ZAN_JUR = 0")
            strSql.AppendLine(" ) AND")
        End If

        ' Excludes rows whose closing quantity and closing amount are both zero; the closing
        ' weight is not tested.
        If m_Joken.Jogai_EndZan0 = True Then
            strSql.AppendLine(" NOT(")
            strSql.AppendLine(" KON_ZAN_SUR = 0 AND")
            strSql.AppendLine(" KON_ZAN_KIN = 0")
            strSql.AppendLine(" ) AND")
        End If

        ' Excludes rows where all thirteen figures are zero: the eight movement columns, both
        ' opening columns and the three closing columns.
        If m_Joken.Jogai_All0 = True Then
            strSql.AppendLine(" NOT(")
            strSql.AppendLine(" SIR_SUR = 0 AND")
            strSql.AppendLine(" SIR_JUR = 0 AND")
            strSql.AppendLine(" URI_SUR = 0 AND")
            strSql.AppendLine(" URI_JUR = 0 AND")
            strSql.AppendLine(" NYU_SUR = 0 AND")
            strSql.AppendLine(" NYU_JUR = 0 AND")
            strSql.AppendLine(" SYU_SUR = 0 AND")
            strSql.AppendLine(" SYU_JUR = 0 AND")
            strSql.AppendLine(" ZEN_ZAN_SUR = 0 AND ")
            strSql.AppendLine(" ZEN_ZAN_JUR = 0 AND ")
            strSql.AppendLine(" KON_ZAN_SUR = 0 AND")
            strSql.AppendLine(" KON_ZAN_JUR = 0 AND")
            strSql.AppendLine(" KON_ZAN_KIN = 0")
            strSql.AppendLine(" ) AND")
        End If

        ' Always applied. A row is dropped only when all thirteen figures are zero and
        ' HIN_SIYO_KBN is 0, so a row with a non-zero HIN_SIYO_KBN stays even when every figure is
        ' zero.
        strSql.AppendLine(" NOT(")
        strSql.AppendLine(" ZEN_ZAN_SUR = 0 AND")
        strSql.AppendLine(" ZEN_ZAN_JUR = 0 AND")
        strSql.AppendLine(" SIR_SUR = 0 AND")
        strSql.AppendLine(" SIR_JUR = 0 AND")
        strSql.AppendLine(" URI_SUR = 0 AND")
        strSql.AppendLine(" URI_JUR = 0 AND")
        strSql.AppendLine(" NYU_SUR = 0 AND")
        strSql.AppendLine(" NYU_JUR = 0 AND")
        strSql.AppendLine(" SYU_SUR = 0 AND")
        strSql.AppendLine(" SYU_JUR = 0 AND")
        strSql.AppendLine(" KON_ZAN_SUR = 0 AND")
        strSql.AppendLine(" KON_ZAN_JUR = 0 AND")
        strSql.AppendLine(" KON_ZAN_KIN = 0 AND")
        strSql.AppendLine(" HIN_SIYO_KBN = 0")
        strSql.AppendLine(" ) AND")

        ' TANID is compared with gstrTanmatu and KAISYA_CD with gstrKaiCd, the same pair every
        ' work-table statement writes and filters on.
        strSql.AppendLine(" TANID = '" & gstrTanmatu & "' AND KAISYA_CD = '" & gstrKaiCd & "'")

        'ワークからデータ取得
        strSql.AppendLine("GROUP BY ")
        ' The GROUP BY repeats every non-aggregated SELECT column of the layout. A column added to
        ' one of the SELECT branches above needs the same column here, or SQL Server rejects the
        ' statement.
        Select Case m_Joken.Tyohyo
            Case TyohyoSyu.Hin  '商品順
                strSql.AppendLine(" HIN_CD, HIN_NM, KIKAKU, ")
                strSql.AppendLine(" HIN_KM,")
                strSql.AppendLine(" TANA_HOU_NM,")
                strSql.AppendLine(" KNG_HSU_FL, ")
                strSql.AppendLine(" TANKA, ")
                strSql.AppendLine(" HIN_CD_HIHYOJI ")

            Case TyohyoSyu.SoukoHin '倉庫別商品順
                strSql.AppendLine(" SOUKO_CD , SOUKO_RM ,")
                strSql.AppendLine(" HIN_CD, HIN_NM, KIKAKU, ")
                strSql.AppendLine(" HIN_KM,")
                strSql.AppendLine(" TANA_HOU_NM,")
                strSql.AppendLine(" KNG_HSU_FL, ")
                strSql.AppendLine(" TANKA, ")
                strSql.AppendLine(" HIN_CD_HIHYOJI ")

            Case TyohyoSyu.SoukoHinLot  '倉庫別商品ロット順
                strSql.AppendLine(" SOUKO_CD , SOUKO_RM ,")
                strSql.AppendLine(" HIN_CD, HIN_NM, KIKAKU, ")
                strSql.AppendLine(" LOT_RENBAN, LOT_NO, ")
                strSql.AppendLine(" LOT_IN_YMD, ")
                strSql.AppendLine(" SELL_BY_YMD, ")
                strSql.AppendLine(" HIN_KM,")
                strSql.AppendLine(" TANA_HOU_NM,")
                strSql.AppendLine(" KNG_HSU_FL, ")
                strSql.AppendLine(" TANKA, ")
                strSql.AppendLine(" HIN_CD_HIHYOJI ")

            Case TyohyoSyu.Bnr1Hin To TyohyoSyu.Bnr6Hin '商品分類別商品順
                strSql.AppendLine(" HIN_BNR_CD" & lIndex & " , HIN_BNR_NM" & lIndex & " ,")
                strSql.AppendLine(" HIN_CD, HIN_NM, KIKAKU, ")
                strSql.AppendLine(" HIN_KM,")
                strSql.AppendLine(" TANA_HOU_NM,")
                strSql.AppendLine(" KNG_HSU_FL, ")
                strSql.AppendLine(" TANKA, ")
                strSql.AppendLine(" HIN_CD_HIHYOJI ")

            Case TyohyoSyu.Bnr1 To TyohyoSyu.Bnr6 '商品分類順
                ' The classification layout groups on code and name only, so every product sharing
                ' one classification value collapses into a single line.
                strSql.AppendLine(" HIN_BNR_CD" & lIndex & ", HIN_BNR_NM" & lIndex)

            Case Else
        End Select

        'ソート 
        strSql.AppendLine("ORDER BY ")
        ' The sort decides the row order within each table. For the lot layout it places the
        ' product columns ahead of the lot columns, and the MEISAI_CD break test in
        ' GetData_SoukoHinLot depends on a product's rows being adjacent.
        Select Case m_Joken.Tyohyo
            Case TyohyoSyu.Hin '商品順
                If m_Joken.HinJun = HinNarabi.Cd Then
                    strSql.AppendLine(" HIN_CD, HIN_NM ")
                Else
                    strSql.AppendLine(" HIN_KM, HIN_NM ")
                End If
            Case TyohyoSyu.SoukoHin '倉庫別商品順
                strSql.AppendLine(" SOUKO_CD , SOUKO_RM ,")
                If m_Joken.HinJun = HinNarabi.Cd Then
                    strSql.AppendLine(" HIN_CD, HIN_NM ")
                Else
                    strSql.AppendLine(" HIN_KM, HIN_NM ")
                End If
            Case TyohyoSyu.SoukoHinLot  '倉庫別商品ロット順
                strSql.AppendLine(" SOUKO_CD , SOUKO_RM ,")
                If m_Joken.HinJun = HinNarabi.Cd Then
                    strSql.AppendLine(" HIN_CD, HIN_NM, ")
                Else
                    strSql.AppendLine(" HIN_KM, HIN_NM, ")
                End If
                ' With SellByYmd, the lots of one product sort by sell-by date before LOT_RENBAN
                ' and LOT_NO.
                If m_Joken.HinJun2 = HinNarabi2.SellByYmd Then
                    strSql.AppendLine(" SELL_BY_YMD, ")
                End If
                strSql.AppendLine(" LOT_RENBAN, LOT_NO ")
            Case TyohyoSyu.Bnr1Hin To TyohyoSyu.Bnr6Hin '商品分類別商品順
                strSql.AppendLine(" HIN_BNR_CD" & lIndex & " , HIN_BNR_NM" & lIndex & " ,")
                If m_Joken.HinJun = HinNarabi.Cd Then
                    strSql.AppendLine(" HIN_CD, HIN_NM ")
                Else
                    strSql.AppendLine(" HIN_KM, HIN_NM ")
                End If
            Case TyohyoSyu.Bnr1 To TyohyoSyu.Bnr6 '商品分類順
                strSql.AppendLine(" HIN_BNR_CD" & lIndex & ", HIN_BNR_NM" & lIndex)
            Case Else
        End Select

        Return strSql.ToString()
    End Function
    '******************************************************************************
    '処理名　:在庫入出庫月計表ワークデータ作成
    '機能　　：在庫入出庫月計表のワークデータを作る
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：０＝正常、-1＝警告、＜-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Public Function FncMakeWkTbl_1(ByRef PO_ErrMsg As String) As Integer
        ' Rebuilds the WLZ11_ZAIKO_1 rows of the current TANID for products without lots by
        ' running eighteen SQL steps in a fixed order, matching the 18 given to SetBarValue. Later
        ' steps read columns that earlier ones wrote, so the order cannot be changed freely.
        ' Cancelling between steps leaves the table half built; the DELETE at the start of the
        ' next run clears it.
        Dim strSql As New System.Text.StringBuilder
        FncMakeWkTbl_1 = -255

        Try
            PO_ErrMsg = ""

            'プログレスバー設定 
            m_frmSyori.SetBarValue(18, 0, 0)

            ' Deletes only the rows of the current TANID, so rows stored under other TANID values
            ' are left alone.
            strSql.Length = 0
            strSql.AppendLine("DELETE FROM WLZ11_ZAIKO_1 WHERE TANID = '" & gstrTanmatu & "' ")

            ' A negative RunSql result counts as failure here, while most of the called steps
            ' treat any non-zero result as failure.
            If gcnnMain.RunSql(strSql.ToString, 0) < 0 Then
                PO_ErrMsg = "ワークテーブルのクリアに失敗しました"
                Exit Function
            End If

            ' Inserts one row per warehouse and product, with the opening balance seeded from the
            ' master's starting balance.
            If FncMakeWk1_All(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' The next four steps work only on last-purchase products. They find the latest
            ' purchase date, then the slip number on that date, then the line number on that slip,
            ' then that line's price. Each step reads the column the one before it wrote.
            If FncMakeWk1_LsrSirYmd(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk1_LsrDataNo(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk1_LsrLineNo(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk1_LsrTanka(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' The last purchase and last sales dates fill the LAST_SIR_YMD and LAST_URI_YMD
            ' columns. None of the price or balance statements below reads them.
            If FncMakeWk1_LastSirYmd(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk1_LastUriYmd(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' Moving-average inputs: first the totals accumulated since the starting balance date,
            ' then the average price computed from those totals.
            If FncMakeWk1_AvgRuikei(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk1_AvgTanka(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' Chooses TANKA per valuation method. It needs LSR_TANKA and AVG_TANKA from the steps
            ' above, and FncMakeWk1_KonZan later multiplies by it.
            If FncMakeWk1_ZaikoTanka(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' Adds the movements between the starting balance date and the period start onto the
            ' opening balance seeded by FncMakeWk1_All.
            If FncMakeWk1_ZenZanSur(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' The six in-period movement steps. PRD_SEIHIN and PRD_BUZAI assign NYU and SYU, and
            ' NYUUKO and SYUKKO add onto them. The assigning steps must come first, or they would
            ' overwrite the additions.
            If FncMakeWk1_KonSur("SIR", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk1_KonSur("URI", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk1_KonSur("PRD_SEIHIN", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk1_KonSur("PRD_BUZAI", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' NYUUKO adds to the receipt columns that PRD_SEIHIN set, so receipts hold production
            ' output plus stock receipts for rows that have both.
            If FncMakeWk1_KonSur("NYUUKO", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk1_KonSur("SYUKKO", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' The closing balance uses every figure written above, so it runs last.
            If FncMakeWk1_KonZan(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(0)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' 0 is set only after the last step and its cancel check have passed.
            FncMakeWkTbl_1 = 0
        Catch ex As Exception
            ' An exception in any step ends the chain with -255, and the rows written so far stay
            ' in the table until the next run deletes them.
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function
    '******************************************************************************
    '処理名　:ワークデータ作成（全商品分）
    '機能　　：
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_All(ByRef PO_ErrMsg As String) As Integer
        ' Inserts one work row per warehouse and product from M53_SOUKO_HIN for products that need
        ' stock management and have no lots. Each row is joined to the warehouse and product
        ' masters and to six classification lookups.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk1_All = -255

        Try
            PO_ErrMsg = ""

            '倉庫品（ロット無商品）商品マスタから
            strSql.Length = 0
            strSql.AppendLine("INSERT INTO WLZ11_ZAIKO_1")
            strSql.AppendLine(" (")
            strSql.AppendLine("TANID, ")
            strSql.AppendLine("KAISYA_CD, ")
            strSql.AppendLine("SOUKO_CD, ")
            strSql.AppendLine("HIN_CD, ")
            strSql.AppendLine("SOUKO_RM, ")
            strSql.AppendLine("HIN_NM, ")
            strSql.AppendLine("HIN_CD_HIHYOJI, ")
            strSql.AppendLine("HIN_KM, ")
            For id As Integer = 1 To 6
                strSql.AppendLine("HIN_BNR_CD" & id & ", ")
                strSql.AppendLine("HIN_BNR_NM" & id & ", ")
            Next
            strSql.AppendLine("HIN_SIYO_KBN, ")
            strSql.AppendLine("TANA_HOU_NM, ")
            strSql.AppendLine("ZEN_ZAN_SUR, ")
            strSql.AppendLine("ZEN_ZAN_JUR, ")
            strSql.AppendLine("SAITEI_ZAI, ")
            strSql.AppendLine("SAIDAI_ZAI, ")
            strSql.AppendLine("ST_KAZN_YMD, ")
            strSql.AppendLine("ST_KAZN_SUR, ")
            strSql.AppendLine("ST_KAZN_JUR, ")
            strSql.AppendLine("ST_KAZN_KIN_NUKI, ")
            strSql.AppendLine("TANA_HOU, ")
            strSql.AppendLine("KNG_HSU_FL, ")
            strSql.AppendLine("HGEN_TNK_NUKI, ")
            strSql.AppendLine("ZAIKO_TNK_NUKI, ")
            strSql.AppendLine("TRK_YMD, ")
            strSql.AppendLine("MNT_YMD, ")
            strSql.AppendLine("INPMAN")
            strSql.AppendLine(") ")
            strSql.AppendLine("SELECT")
            ' TANID and KAISYA_CD are written on every row, and every later statement filters on
            ' both.
            strSql.AppendLine(" '" & gstrTanmatu & "' AS TANID,")
            strSql.AppendLine(" '" & gstrKaiCd & "' AS KAISYA_CD,")
            strSql.AppendLine(" SHM.SOUKO_CD,")
            strSql.AppendLine(" SHM.HIN_CD,")
            strSql.AppendLine(" SO.SOUKO_RM, ")
            strSql.AppendLine(" HN.HIN_NM,")
            ' HIN_CD_HIHYOJI receives the product code itself.
            strSql.AppendLine(" SHM.HIN_CD,")
            ' A missing product KM, classification code or classification name becomes a single
            ' space instead of NULL.
            strSql.AppendLine(" IsNull(HN.HIN_KM, ' '),")
            For id As Integer = 1 To 6
                strSql.AppendLine(" IsNull(HN.HIN_BNR_CD" & id & ", ' '),")
                strSql.AppendLine(" IsNull(HNB" & id & ".HIN_BNR_NM, ' '),")
            Next
            strSql.AppendLine(" HN.SIYO_KBN, ")
            ' TANA_HOU is stored both as a number and as a text label. EditData_Tanka later tests
            ' the label text 倉庫移動平均, so the wording here and there must stay identical.
            strSql.AppendLine(" (CASE HN.TANA_HOU WHEN " & FKDef.genmTanaHou.StandardCost & " THEN '標準原価' WHEN " & FKDef.genmTanaHou.LastSir & " THEN '最終仕入' WHEN " & FKDef.genmTanaHou.SoukoMovingAvg & " THEN '倉庫移動平均' WHEN " & FKDef.genmTanaHou.ZaikoTnk & " THEN '在庫単価' ELSE 'なし' END) AS TANA_HOU_NM,")

            ' ZEN_ZAN_SUR and ZEN_ZAN_JUR start as the master's starting balance;
            ' FncMakeWk1_ZenZanSur later adds the movements up to the period start. The same
            ' values are also kept in ST_KAZN_SUR and ST_KAZN_JUR.
            strSql.AppendLine(" SHM.ST_KAZN_SUR, ")
            strSql.AppendLine(" SHM.ST_KAZN_JUR, ")
            strSql.AppendLine(" SHM.SAITEI_ZAI,")
            strSql.AppendLine(" SHM.SAIDAI_ZAI,")
            strSql.AppendLine(" SHM.ST_KAZN_YMD,")
            strSql.AppendLine(" SHM.ST_KAZN_SUR,")
            strSql.AppendLine(" SHM.ST_KAZN_JUR,")
            strSql.AppendLine(" SHM.ST_KAZN_KIN_NUKI, ")
            strSql.AppendLine(" HN.TANA_HOU,")
            strSql.AppendLine(" HN.KNG_HSU_FL,")
            strSql.AppendLine(" HN.HGEN_TNK_NUKI,")
            strSql.AppendLine(" HN.ZAIKO_TNK_NUKI,")
            strSql.AppendLine("'" & gcnnMain.GetSvrTime(False) & "',")
            strSql.AppendLine("'" & gcnnMain.GetSvrTime(False) & "',")
            strSql.AppendLine(" '" & gstrInpMan & "' AS INPMAN ")
            strSql.AppendLine("FROM")
            ' The INNER JOINs leave out warehouse-product rows whose warehouse or product is
            ' missing from the masters. The classification joins are LEFT, so a product without a
            ' classification still gets a row.
            strSql.AppendLine(" M53_SOUKO_HIN AS SHM ")
            strSql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON  SO.SOUKO_CD = SHM.SOUKO_CD AND SO.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine(" INNER JOIN M52_HIN AS HN ON HN.HIN_CD = SHM.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")
            Dim tbl_Name As String

            For id As Integer = 1 To 6
                tbl_Name = "HNB" & id
                ' Each join is restricted to one HIN_BNR_KBN, so the aliases HNB1 to HNB6 resolve
                ' six different classification numbers against the same master table.
                strSql.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS " & tbl_Name & " ON " & tbl_Name & ".HIN_BNR_KBN = '" & id & "' AND " &
                                tbl_Name & ".HIN_BNR_CD = HN.HIN_BNR_CD" & id & " AND " &
                                tbl_Name & ".KAISYA_CD = '" & gstrKaiCd & "' ")

            Next

            strSql.AppendLine("WHERE ")
            ' Only products whose ZAIKO_YOUHI is Need and whose LOT_FL is Normal. Lot products
            ' come from FncMakeWk2_All instead.
            strSql.AppendLine(" HN.ZAIKO_YOUHI = " & FKDef.genmZaikoYouhi.Need & " AND")
            strSql.AppendLine(" HN.LOT_FL = " & FKDef.genmLotFl.Normal & " AND")

            ' Each optional filter is added only when its field is non-empty and ends with AND.
            ' The company condition at the end completes the WHERE.
            If m_Joken.HinCdFr <> "" Then
                strSql.AppendLine(" SHM.HIN_CD >= '" & Com06.Com06_ForSql(m_Joken.HinCdFr, False) & "' AND")
            End If

            If m_Joken.HinCdTo <> "" Then
                strSql.AppendLine(" SHM.HIN_CD <= '" & Com06.Com06_ForSql(m_Joken.HinCdTo, False) & "' AND")
            End If

            ' BnrCd(1) to BnrCd(6) filter HIN_BNR_CD1 to HIN_BNR_CD6. When several are given, a
            ' product must match all of them.
            For i As Integer = 1 To 6
                If m_Joken.BnrCd(i) <> "" Then
                    strSql.AppendLine(" HN.HIN_BNR_CD" & i & " = '" & Com06.Com06_ForSql(m_Joken.BnrCd(i), False) & "' AND ")
                End If
            Next

            If m_Joken.SokJigyouCd <> "" Then
                strSql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            End If

            If m_Joken.SoukoCd <> "" Then
                strSql.AppendLine(" SHM.SOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            End If

            If m_Joken.HinKbn1 <> "" Then
                strSql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            End If

            If m_Joken.HinKbn2 <> "" Then
                strSql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            End If

            If m_Joken.HinKbn3 <> "" Then
                strSql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            End If

            If m_Joken.HinKbn4 <> "" Then
                strSql.AppendLine(" HN.HIN_KBN4 = '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            End If

            If m_Joken.HinKbn5 <> "" Then
                strSql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            End If

            strSql.AppendLine(" SHM.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' Any non-zero RunSql result counts as failure for the insert.
            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの更新に失敗しました。(残高データ)"
                Exit Function
            End If
            FncMakeWk1_All = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（最終仕入日）
    '機能　　：入庫分のみ
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_LsrSirYmd(ByRef PO_ErrMsg As String) As Integer
        ' Writes the latest purchase slip date up to KikanTo into LSR_SIR_YMD for products valued
        ' by last purchase. Only purchase lines with TANKA_FL parSur and a slip category whose
        ' TANKA_UPD_FL is Upd count; this date is the anchor for the next three steps.
        Dim strSql As New System.Text.StringBuilder
        Dim lCnt As Integer = 0

        FncMakeWk1_LsrSirYmd = -255

        Try
            PO_ErrMsg = ""
            Do While True

                If lCnt = 1 Then
                    Exit Do
                End If

                strSql.Length = 0
                strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
                If lCnt = 0 Then
                    strSql.AppendLine(" LSR_SIR_YMD = S1.MAX_SIR_YMD ")
                Else
                    strSql.AppendLine(" LSR_SIR_YMD_CASE = S1.MAX_SIR_YMD ")
                End If
                strSql.AppendLine("FROM")
                strSql.AppendLine(" WLZ11_ZAIKO_1 AS WK1 ")
                strSql.AppendLine(" INNER JOIN (")
                strSql.AppendLine("SELECT")
                strSql.AppendLine(" WK.HIN_CD,")
                ' The maximum is taken per product over the work rows matching a purchase line's
                ' warehouse. The outer UPDATE joins on HIN_CD only, so every warehouse row of the
                ' product gets the same date.
                strSql.AppendLine(" MAX(SH.DEN_YMD) AS MAX_SIR_YMD ")
                strSql.AppendLine("FROM")
                strSql.AppendLine(" D31_SIR_HD AS SH ")
                strSql.AppendLine(" INNER JOIN D32_SIR_BD AS SB ON ")
                If lCnt = 0 Then
                    strSql.AppendLine(" SB.TANKA_FL = " & FKDef.genmTankaFl.parSur & " AND")
                Else
                    strSql.AppendLine(" SB.TANKA_FL = " & FKDef.genmTankaFl.parCase & " AND")
                End If

                strSql.AppendLine(" SH.DATA_NO = SB.DATA_NO AND ")
                strSql.AppendLine(" SH.KAISYA_CD = '" & gstrKaiCd & "' ")
                strSql.AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
                strSql.AppendLine(" DN.TANKA_UPD_FL = " & FKDef.genmTankaUpdFl.Upd & " AND")
                strSql.AppendLine(" DN.DENKU_CD = SB.DENKU_CD AND ")
                strSql.AppendLine(" DN.KAISYA_CD = '" & gstrKaiCd & "' ")

                strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_1 AS WK ON ")
                ' Only work rows with TANA_HOU = LastSir take part. TANA_HOU comes from the
                ' product master, so all warehouse rows of such a product get the date.
                strSql.AppendLine(" WK.TANA_HOU = " & FKDef.genmTanaHou.LastSir & " AND")
                strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND ")
                strSql.AppendLine(" WK.HIN_CD = SB.HIN_CD AND ")
                strSql.AppendLine(" WK.SOUKO_CD = SB.SOUKO_CD AND  ")
                strSql.AppendLine(" WK.KAISYA_CD = '" & gstrKaiCd & "' ")

                strSql.AppendLine("WHERE")
                ' KikanTo bounds the search from above only, so a purchase made before the period
                ' can still be the last one.
                strSql.AppendLine(" SH.DEN_YMD <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND")
                strSql.AppendLine(" SH.KAISYA_CD = '" & gstrKaiCd & "' ")
                strSql.AppendLine("  ")
                strSql.AppendLine("GROUP BY WK.HIN_CD ")
                strSql.AppendLine("  ) AS S1 ON ")
                strSql.AppendLine(" S1.HIN_CD = WK1.HIN_CD ")
                strSql.AppendLine("WHERE ")
                strSql.AppendLine(" WK1.TANID = '" & gstrTanmatu & "' AND WK1.KAISYA_CD = '" & gstrKaiCd & "' ")

                ' Failure of this pass stops the whole chain, because FncMakeWkTbl_1 checks the
                ' result before the next step.
                If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                    If lCnt = 0 Then
                        PO_ErrMsg = "在庫1次ワークの最終仕入日更新に失敗しました。（数量）"
                    Else
                        PO_ErrMsg = "在庫1次ワークの最終仕入日更新に失敗しました。（ｹｰｽ）"
                    End If
                    Exit Function
                End If

                lCnt = lCnt + 1
            Loop

            FncMakeWk1_LsrSirYmd = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function
    '******************************************************************************
    '処理名　:ワークデータ作成（最終仕入データNo）
    '機能　　：入庫分のみ
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_LsrDataNo(ByRef PO_ErrMsg As String) As Integer
        ' Finds the slip number of the last purchase. Subquery S2 takes, per product, the latest
        ' CHG_YMD among qualifying lines dated on LSR_SIR_YMD. S1 then takes the highest DATA_NO
        ' among that product's lines with that CHG_YMD, so ties on date are broken first by
        ' CHG_YMD and then by DATA_NO.
        Dim strSql As New System.Text.StringBuilder
        Dim lCnt As Integer = 0

        FncMakeWk1_LsrDataNo = -255

        Try
            PO_ErrMsg = ""
            Do While True
                If lCnt = 1 Then
                    Exit Do
                End If

                strSql.Length = 0
                strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
                If lCnt = 0 Then
                    strSql.AppendLine(" LSR_DATA_NO = S1.MAX_DATA_NO ")
                Else
                    strSql.AppendLine(" LSR_DATA_NO_CASE = S1.MAX_DATA_NO ")
                End If
                strSql.AppendLine("FROM")
                strSql.AppendLine(" WLZ11_ZAIKO_1 AS WK1 ")
                strSql.AppendLine(" INNER JOIN (")
                strSql.AppendLine("SELECT")
                strSql.AppendLine(" S2.HIN_CD,")
                strSql.AppendLine(" MAX(SH.DATA_NO) AS MAX_DATA_NO ")
                strSql.AppendLine("FROM")
                strSql.AppendLine(" D31_SIR_HD AS SH ")
                strSql.AppendLine(" INNER JOIN D32_SIR_BD AS SB ON ")
                If lCnt = 0 Then
                    strSql.AppendLine(" SB.TANKA_FL = " & FKDef.genmTankaFl.parSur & " AND")
                Else
                    strSql.AppendLine(" SB.TANKA_FL = " & FKDef.genmTankaFl.parCase & " AND")
                End If
                strSql.AppendLine(" SH.DATA_NO = SB.DATA_NO AND SH.KAISYA_CD = SB.KAISYA_CD ")


                strSql.AppendLine(" INNER JOIN (")
                strSql.AppendLine("SELECT")
                strSql.AppendLine(" WK.HIN_CD,")
                strSql.AppendLine(" MAX(SH.CHG_YMD) AS MAX_CHG_YMD ")
                strSql.AppendLine("FROM")
                strSql.AppendLine(" D31_SIR_HD AS SH ")
                strSql.AppendLine(" INNER JOIN D32_SIR_BD AS SB ON ")
                If lCnt = 0 Then
                    strSql.AppendLine(" SB.TANKA_FL = " & FKDef.genmTankaFl.parSur & " AND")
                Else
                    strSql.AppendLine(" SB.TANKA_FL = " & FKDef.genmTankaFl.parCase & " AND")
                End If

                strSql.AppendLine(" SH.DATA_NO = SB.DATA_NO AND SB.KAISYA_CD = '" & gstrKaiCd & "' ")

                strSql.AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
                strSql.AppendLine(" DN.TANKA_UPD_FL = " & FKDef.genmTankaUpdFl.Upd & " AND")
                strSql.AppendLine(" DN.DENKU_CD = SB.DENKU_CD AND DN.KAISYA_CD = '" & gstrKaiCd & "' ")

                strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_1 AS WK ON ")
                strSql.AppendLine(" WK.TANA_HOU = " & FKDef.genmTanaHou.LastSir & " AND")
                If lCnt = 0 Then
                    ' Only rows that received a date in FncMakeWk1_LsrSirYmd take part, because a
                    ' NULL or blank date fails this test.
                    strSql.AppendLine(" RTRIM(WK.LSR_SIR_YMD) <> '' AND")
                Else
                    strSql.AppendLine(" RTRIM(WK.LSR_SIR_YMD_CASE) <> '' AND")
                End If

                strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND ")
                strSql.AppendLine(" WK.HIN_CD = SB.HIN_CD AND WK.KAISYA_CD = '" & gstrKaiCd & "' ")
                strSql.AppendLine("WHERE")

                If lCnt = 0 Then
                    ' Slips must carry exactly the last purchase date found by the previous step.
                    strSql.AppendLine(" SH.DEN_YMD = WK.LSR_SIR_YMD AND ")
                Else
                    strSql.AppendLine(" SH.SIR_YMD = WK.LSR_SIR_YMD_CASE AND ")
                End If
                strSql.AppendLine(" SH.KAISYA_CD = '" & gstrKaiCd & "' ")
                strSql.AppendLine("  ")
                strSql.AppendLine("GROUP BY WK.HIN_CD ")
                strSql.AppendLine("  ) AS S2 ON ")
                ' Joining on both product and CHG_YMD narrows S1 to the lines changed at the
                ' latest time. MAX(DATA_NO) then yields one slip per product.
                strSql.AppendLine(" S2.HIN_CD = SB.HIN_CD AND ")
                strSql.AppendLine(" S2.MAX_CHG_YMD = SH.CHG_YMD ")
                strSql.AppendLine("WHERE ")
                strSql.AppendLine(" SH.KAISYA_CD = '" & gstrKaiCd & "' ")
                strSql.AppendLine("GROUP BY S2.HIN_CD ")
                strSql.AppendLine("  ) AS S1 ON ")
                strSql.AppendLine(" S1.HIN_CD = WK1.HIN_CD ")
                strSql.AppendLine("WHERE ")
                strSql.AppendLine(" WK1.TANID = '" & gstrTanmatu & "' AND WK1.KAISYA_CD = '" & gstrKaiCd & "' ")

                If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                    If lCnt = 0 Then
                        PO_ErrMsg = "在庫1次ワークの最終仕入ﾃﾞｰﾀNo更新に失敗しました。（数量）"
                    Else
                        PO_ErrMsg = "在庫1次ワークの最終仕入ﾃﾞｰﾀNo更新に失敗しました。（ｹｰｽ）"
                    End If
                    Exit Function
                End If

                lCnt = lCnt + 1
            Loop

            FncMakeWk1_LsrDataNo = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（最終仕入行No）
    '機能　　：入庫分のみ
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_LsrLineNo(ByRef PO_ErrMsg As String) As Integer
        ' Takes the highest LINE_NO of the product on the slip stored in LSR_DATA_NO, so a slip
        ' that lists the product on several lines uses its last line.
        Dim strSql As New System.Text.StringBuilder
        Dim lCnt As Integer = 0

        FncMakeWk1_LsrLineNo = -255

        Try
            PO_ErrMsg = ""
            Do While True
                If lCnt = 1 Then
                    Exit Do
                End If

                strSql.Length = 0
                strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
                If lCnt = 0 Then
                    strSql.AppendLine(" LSR_LINE_NO = S1.MAX_LINE_NO ")
                Else
                    strSql.AppendLine(" LSR_LINE_NO_CASE = S1.MAX_LINE_NO ")
                End If
                strSql.AppendLine("FROM")
                strSql.AppendLine(" WLZ11_ZAIKO_1 AS WK1 ")
                strSql.AppendLine(" INNER JOIN (")
                strSql.AppendLine("SELECT")
                strSql.AppendLine(" WK.HIN_CD,")
                strSql.AppendLine(" MAX(SB.LINE_NO) AS MAX_LINE_NO ")
                strSql.AppendLine("FROM")
                strSql.AppendLine(" D31_SIR_HD AS SH ")
                strSql.AppendLine(" INNER JOIN D32_SIR_BD AS SB ON ")
                If lCnt = 0 Then
                    strSql.AppendLine(" SB.TANKA_FL = " & FKDef.genmTankaFl.parSur & " AND")
                Else
                    strSql.AppendLine(" SB.TANKA_FL = " & FKDef.genmTankaFl.parCase & " AND")
                End If

                strSql.AppendLine(" SH.DATA_NO = SB.DATA_NO AND SB.KAISYA_CD = '" & gstrKaiCd & "' ")

                strSql.AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
                strSql.AppendLine(" DN.TANKA_UPD_FL = " & FKDef.genmTankaUpdFl.Upd & " AND")
                strSql.AppendLine(" DN.DENKU_CD = SB.DENKU_CD AND DN.KAISYA_CD = '" & gstrKaiCd & "' ")

                strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_1 AS WK ON ")
                strSql.AppendLine(" WK.TANA_HOU = " & FKDef.genmTanaHou.LastSir & " AND")

                If lCnt = 0 Then
                    ' Rows whose LSR_DATA_NO is 0 are skipped, and the join then limits the search
                    ' to that very slip.
                    strSql.AppendLine(" RTRIM(WK.LSR_DATA_NO) <> 0 AND")
                    strSql.AppendLine(" WK.LSR_DATA_NO = SB.DATA_NO AND")
                Else
                    strSql.AppendLine(" RTRIM(WK.LSR_DATA_NO_CASE) <> 0 AND")
                    strSql.AppendLine(" WK.LSR_DATA_NO_CASE = SB.DATA_NO AND")
                End If


                strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND ")
                strSql.AppendLine(" WK.HIN_CD = SB.HIN_CD AND WK.KAISYA_CD = '" & gstrKaiCd & "' ")
                strSql.AppendLine("WHERE")
                strSql.AppendLine(" SH.KAISYA_CD = '" & gstrKaiCd & "' ")
                strSql.AppendLine("GROUP BY WK.HIN_CD ")
                strSql.AppendLine("  ) AS S1 ON ")
                strSql.AppendLine(" S1.HIN_CD = WK1.HIN_CD ")
                strSql.AppendLine("WHERE ")
                strSql.AppendLine(" WK1.TANID = '" & gstrTanmatu & "' AND WK1.KAISYA_CD = '" & gstrKaiCd & "' ")

                If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                    If lCnt = 0 Then
                        PO_ErrMsg = "在庫1次ワークの最終仕入行No更新に失敗しました。（数量）"
                    Else
                        PO_ErrMsg = "在庫1次ワークの最終仕入行No更新に失敗しました。（ｹｰｽ）"
                    End If
                    Exit Function
                End If

                lCnt = lCnt + 1
            Loop

            FncMakeWk1_LsrLineNo = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（最終仕入単価）
    '機能　　：入庫分のみ
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_LsrTanka(ByRef PO_ErrMsg As String) As Integer
        ' Copies HAIFU_TANKA of the purchase line addressed by LSR_DATA_NO and LSR_LINE_NO into
        ' LSR_TANKA for last-purchase rows. Rows whose line is not found are not updated by the
        ' INNER JOIN.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk1_LsrTanka = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            strSql.AppendLine(" LSR_TANKA = ")
            strSql.AppendLine(" SB.HAIFU_TANKA  ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" WLZ11_ZAIKO_1 AS WK1 ")
            strSql.AppendLine("  INNER JOIN D32_SIR_BD AS SB ON ")
            ' The line is found by the slip and line numbers the two previous steps wrote, within
            ' the same KAISYA_CD.
            strSql.AppendLine(" SB.LINE_NO = WK1.LSR_LINE_NO AND ")
            strSql.AppendLine(" SB.DATA_NO = WK1.LSR_DATA_NO AND ")
            strSql.AppendLine(" SB.KAISYA_CD = WK1.KAISYA_CD ")
            strSql.AppendLine("  INNER JOIN D31_SIR_HD AS SH ON ")
            strSql.AppendLine("  SH.DATA_NO = SB.DATA_NO AND ")
            strSql.AppendLine("  SH.KAISYA_CD = SB.KAISYA_CD ")
            strSql.AppendLine("WHERE")
            ' Restricting to LastSir rows keeps other valuation methods from picking up a purchase
            ' price.
            strSql.AppendLine(" WK1.TANA_HOU = " & FKDef.genmTanaHou.LastSir & " AND")
            strSql.AppendLine(" WK1.TANID = '" & gstrTanmatu & "' AND WK1.KAISYA_CD = '" & gstrKaiCd & "' ")
            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの最終仕入単価更新に失敗しました。（数量）"
                Exit Function
            End If


            FncMakeWk1_LsrTanka = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（最終仕入日）
    '機能　　：入庫分のみ
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_LastSirYmd(ByRef PO_ErrMsg As String) As Integer
        ' Writes the latest purchase slip date up to KikanTo into LAST_SIR_YMD for every product,
        ' regardless of valuation method or price flag. Only slip categories with TANKA_UPD_FL =
        ' Upd count.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk1_LastSirYmd = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            strSql.AppendLine(" LAST_SIR_YMD = S1.MAX_SIR_YMD ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" WLZ11_ZAIKO_1 AS WK1 ")
            strSql.AppendLine(" INNER JOIN (")
            strSql.AppendLine("SELECT")
            strSql.AppendLine(" WK.HIN_CD,")
            strSql.AppendLine(" WK.SOUKO_CD,")
            strSql.AppendLine(" MAX(SH.DEN_YMD) AS MAX_SIR_YMD ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" D31_SIR_HD AS SH ")
            strSql.AppendLine(" INNER JOIN D32_SIR_BD AS SB ON ")
            strSql.AppendLine(" SH.DATA_NO = SB.DATA_NO AND ")
            strSql.AppendLine(" SB.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
            strSql.AppendLine(" DN.TANKA_UPD_FL = " & FKDef.genmTankaUpdFl.Upd & " AND")
            strSql.AppendLine(" DN.DENKU_CD = SB.DENKU_CD AND ")
            strSql.AppendLine(" DN.KAISYA_CD = '" & gstrKaiCd & "' ")

            strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_1 AS WK ON ")
            ' Purchase lines are matched to work rows by product only and grouped by the work
            ' row's warehouse. Each warehouse row of a product therefore receives the latest date
            ' found in any warehouse.
            strSql.AppendLine(" WK.HIN_CD = SB.HIN_CD AND ")
            strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND ")
            strSql.AppendLine(" WK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("WHERE")
            strSql.AppendLine(" SH.DEN_YMD <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND")
            strSql.AppendLine(" SH.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("  ")
            strSql.AppendLine("GROUP BY WK.HIN_CD,WK.SOUKO_CD ")
            strSql.AppendLine("  ) AS S1 ON ")
            strSql.AppendLine(" S1.HIN_CD = WK1.HIN_CD AND ")
            strSql.AppendLine(" S1.SOUKO_CD = WK1.SOUKO_CD ")
            strSql.AppendLine("WHERE ")
            strSql.AppendLine(" WK1.TANID = '" & gstrTanmatu & "' AND ")
            strSql.AppendLine(" WK1.KAISYA_CD = '" & gstrKaiCd & "' ")


            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの最終仕入日更新に失敗しました"
                Exit Function
            End If

            FncMakeWk1_LastSirYmd = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（最終売上日）
    '機能　　：売上以外
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_LastUriYmd(ByRef PO_ErrMsg As String) As Integer
        ' Same as FncMakeWk1_LastSirYmd, but for sales slips, writing into LAST_URI_YMD.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk1_LastUriYmd = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            strSql.AppendLine(" LAST_URI_YMD = S1.MAX_URI_YMD ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" WLZ11_ZAIKO_1 AS WK1 ")
            strSql.AppendLine(" INNER JOIN (")
            strSql.AppendLine("SELECT")
            strSql.AppendLine(" WK.HIN_CD,")
            strSql.AppendLine(" WK.SOUKO_CD,")
            strSql.AppendLine(" MAX(UH.DEN_YMD) AS MAX_URI_YMD ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" D11_URI_HD AS UH ")
            strSql.AppendLine(" INNER JOIN D12_URI_BD AS UB ON ")
            strSql.AppendLine(" UH.DATA_NO = UB.DATA_NO AND ")
            strSql.AppendLine(" UB.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
            strSql.AppendLine(" DN.TANKA_UPD_FL = " & FKDef.genmTankaUpdFl.Upd & " AND")
            strSql.AppendLine(" DN.DENKU_CD = UB.DENKU_CD AND ")
            strSql.AppendLine(" DN.KAISYA_CD = '" & gstrKaiCd & "' ")

            strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_1 AS WK ON ")
            strSql.AppendLine(" WK.HIN_CD = UB.HIN_CD AND ")
            ' Here lines are also matched by warehouse, so the date is per warehouse and product.
            strSql.AppendLine(" WK.SOUKO_CD = UB.SOUKO_CD AND ")
            strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND ")
            strSql.AppendLine(" WK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("WHERE")
            strSql.AppendLine(" UH.DEN_YMD <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND")
            strSql.AppendLine(" UH.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("  ")
            strSql.AppendLine("GROUP BY WK.HIN_CD,WK.SOUKO_CD ")
            strSql.AppendLine("  ) AS S1 ON ")
            strSql.AppendLine(" S1.HIN_CD = WK1.HIN_CD AND ")
            strSql.AppendLine(" S1.SOUKO_CD = WK1.SOUKO_CD ")
            strSql.AppendLine("WHERE ")
            strSql.AppendLine(" WK1.TANID = '" & gstrTanmatu & "' AND ")
            strSql.AppendLine(" WK1.KAISYA_CD = '" & gstrKaiCd & "' ")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの最終売上日更新に失敗しました"
                Exit Function
            End If


            FncMakeWk1_LastUriYmd = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（累計）
    '機能　　：FROM→TO間の売上原価以外のデータを合算
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_AvgRuikei(ByRef PO_ErrMsg As String) As Integer
        ' For moving-average products, sums quantity, weight and ZEIOFF of every R31_SOUKO_HIN
        ' record after the starting balance date up to KikanTo, per warehouse and product, into
        ' the AVG_RUI columns. No movement-kind filter is applied, so every record type within the
        ' dates counts.
        Dim strSql As New System.Text.StringBuilder


        FncMakeWk1_AvgRuikei = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            strSql.AppendLine(" AVG_RUI_SUR = R1.SUM_SUR,")
            strSql.AppendLine(" AVG_RUI_JUR = R1.SUM_JUR,")
            strSql.AppendLine(" AVG_RUI_ZEIOFF = R1.SUM_ZEIOFF ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" WLZ11_ZAIKO_1 AS WK1 ")
            strSql.AppendLine("  INNER JOIN (")
            strSql.AppendLine("SELECT")
            strSql.AppendLine(" WK.SOUKO_CD, WK.HIN_CD,")
            strSql.AppendLine(" SUM(SHR.SUR) AS SUM_SUR,")
            strSql.AppendLine(" SUM(SHR.JUR) AS SUM_JUR,")
            strSql.AppendLine(" SUM(SHR.ZEIOFF) AS SUM_ZEIOFF ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" R31_SOUKO_HIN AS SHR ")
            strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_1 AS WK ON ")
            strSql.AppendLine(" WK.TANA_HOU = " & FKDef.genmTanaHou.SoukoMovingAvg & " AND")
            strSql.AppendLine(" WK.SOUKO_CD = SHR.SOUKO_CD AND ")
            strSql.AppendLine(" WK.HIN_CD = SHR.HIN_CD AND ")
            strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND WK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("WHERE")
            ' gunyZAIKO_KJN decides which date counts: INOUT_YMD when it equals HaitYmd, and the
            ' slip date DEN_YMD otherwise. The opening and in-period steps make the same choice,
            ' so all figures use one date basis.
            If gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then  '在庫基準日付＝配達日
                ' The lower bound is each row's own ST_KAZN_YMD and is exclusive, so records dated
                ' on the starting balance date itself are not added.
                strSql.AppendLine(" SHR.INOUT_YMD > WK.ST_KAZN_YMD AND")
                strSql.AppendLine(" SHR.INOUT_YMD <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND")
            Else
                strSql.AppendLine(" SHR.DEN_YMD > WK.ST_KAZN_YMD AND")
                strSql.AppendLine(" SHR.DEN_YMD <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND")
            End If
            strSql.AppendLine(" SHR.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("GROUP BY WK.SOUKO_CD, WK.HIN_CD ")
            strSql.AppendLine("  ) AS R1 ON ")
            strSql.AppendLine(" WK1.SOUKO_CD = R1.SOUKO_CD AND ")
            strSql.AppendLine(" WK1.HIN_CD = R1.HIN_CD AND ")
            ' Rows with no qualifying records are not matched by this INNER JOIN and keep their
            ' previous AVG_RUI values.
            strSql.AppendLine(" WK1.TANID = '" & gstrTanmatu & "' AND WK1.KAISYA_CD = '" & gstrKaiCd & "' ")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの累計更新に失敗しました。"
                Exit Function
            End If

            FncMakeWk1_AvgRuikei = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（移動平均単価）
    '機能　　：全商品
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_AvgTanka(ByRef PO_ErrMsg As String) As Integer
        ' Computes the moving-average price as (starting amount + accumulated amount) / (starting
        ' quantity + accumulated quantity) for moving-average rows, rounded to
        ' gKetaTANKA_SYOSU_CALC decimals according to KNG_HSU_FL. For example, 1000 + 500 over 10
        ' + 5 gives 100.
        Dim strSql As New System.Text.StringBuilder
        Dim strTanka As String
        FncMakeWk1_AvgTanka = -255

        Try
            PO_ErrMsg = ""

            ' The same expression text is placed into every rounding branch below, so a change
            ' here changes all three.
            strTanka = "(ST_KAZN_KIN_NUKI + AVG_RUI_ZEIOFF) / (ST_KAZN_SUR + AVG_RUI_SUR)"

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            strSql.AppendLine(" AVG_TANKA = (")
            ' A zero total quantity gives 0 instead of a division by zero. FncMakeWk1_ZaikoTanka
            ' then falls back to HGEN_TNK_NUKI for that row.
            strSql.AppendLine("CASE (ST_KAZN_SUR + AVG_RUI_SUR) WHEN 0 THEN 0 ELSE (")
            strSql.AppendLine("CASE KNG_HSU_FL")
            strSql.AppendLine(" WHEN " & FKDef.genmKngHsuFl.Up & " THEN")
            ' Up rounds away from zero: the absolute value is scaled, raised with CEILING, scaled
            ' back, and the sign is restored. With 2 decimals, 10.123 becomes CEILING(1012.3) =
            ' 1013, i.e. 10.13, and -10.123 becomes -10.13.
            strSql.AppendLine(" (CEILING(ABS(" & strTanka & ") * POWER(10, " & gKetaTANKA_SYOSU_CALC & ")) / POWER(10, " & gKetaTANKA_SYOSU_CALC & ") * SIGN(" & strTanka & "))")
            strSql.AppendLine(" WHEN " & FKDef.genmKngHsuFl.UpDown & " THEN")
            ' UpDown uses ROUND with 0 as the third argument, which rounds half away from zero:
            ' 10.125 becomes 10.13 at 2 decimals.
            strSql.AppendLine(" ROUND((" & strTanka & "), " & gKetaTANKA_SYOSU_CALC & ", 0)")
            strSql.AppendLine(" ELSE")
            ' Any other flag uses ROUND with a non-zero third argument, which truncates: 10.129
            ' becomes 10.12 at 2 decimals.
            strSql.AppendLine(" ROUND((" & strTanka & "), " & gKetaTANKA_SYOSU_CALC & ", 1) ")
            strSql.AppendLine("END")
            strSql.AppendLine(" ) ")
            strSql.AppendLine("END")
            strSql.AppendLine(") ")
            strSql.AppendLine("WHERE")
            strSql.AppendLine(" TANA_HOU = " & FKDef.genmTanaHou.SoukoMovingAvg & " AND")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' AND KAISYA_CD = '" & gstrKaiCd & "' ")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの移動平均単価更新に失敗しました。"
                Exit Function
            End If

            FncMakeWk1_AvgTanka = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（在庫単価算出）
    '機能　　：全商品
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_ZaikoTanka(ByRef PO_ErrMsg As String) As Integer
        ' Sets the valuation TANKA per TANA_HOU: standard cost takes HGEN_TNK_NUKI and stock price
        ' takes ZAIKO_TNK_NUKI. Last purchase takes LSR_TANKA and moving average takes AVG_TANKA,
        ' each falling back to HGEN_TNK_NUKI when it is 0. Any other method gets 0.
        Dim strSql As New System.Text.StringBuilder
        FncMakeWk1_ZaikoTanka = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            strSql.AppendLine(" TANKA = (")
            strSql.AppendLine("CASE TANA_HOU")
            strSql.AppendLine(" WHEN " & FKDef.genmTanaHou.StandardCost & " THEN HGEN_TNK_NUKI")
            strSql.AppendLine(" WHEN " & FKDef.genmTanaHou.ZaikoTnk & " THEN ZAIKO_TNK_NUKI")
            strSql.AppendLine(" WHEN " & FKDef.genmTanaHou.LastSir & " THEN (")
            ' A last-purchase product whose purchase price was found as 0 is valued at
            ' HGEN_TNK_NUKI instead.
            strSql.AppendLine("CASE LSR_TANKA")
            strSql.AppendLine(" WHEN 0 THEN HGEN_TNK_NUKI")
            strSql.AppendLine(" ELSE LSR_TANKA ")
            strSql.AppendLine("END")
            strSql.AppendLine(" )")
            strSql.AppendLine(" WHEN " & FKDef.genmTanaHou.SoukoMovingAvg & " THEN (")
            strSql.AppendLine("CASE AVG_TANKA")
            strSql.AppendLine(" WHEN 0 THEN HGEN_TNK_NUKI")
            strSql.AppendLine(" ELSE AVG_TANKA ")
            strSql.AppendLine("END")
            strSql.AppendLine(" )")
            strSql.AppendLine(" ELSE (")
            strSql.AppendLine("0")
            strSql.AppendLine(" ) ")
            strSql.AppendLine("END")
            strSql.AppendLine(") ")
            strSql.AppendLine("WHERE")
            ' Applies to every row of the current TANID and company and overwrites any TANKA
            ' written before.
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' AND KAISYA_CD = '" & gstrKaiCd & "' ")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの更新に失敗しました。（在庫単価算出）"
                Exit Function
            End If

            FncMakeWk1_ZaikoTanka = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（前残数量）
    '機能　　：印刷開始日付以外の発生数量を加算
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_ZenZanSur(ByRef PO_ErrMsg As String) As Integer
        ' Adds to the seeded opening balance the movements recorded after each row's ST_KAZN_YMD
        ' and before KikanFr, per warehouse and product. For example, a starting balance of 100
        ' with records of +20 and -5 in that window gives ZEN_ZAN_SUR 115.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk1_ZenZanSur = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            ' Adding rather than assigning keeps the starting balance written by FncMakeWk1_All.
            ' Rows with no record in the window are not joined and keep that balance unchanged.
            strSql.AppendLine(" ZEN_ZAN_SUR = ZEN_ZAN_SUR + R1.SUM_SUR, ")
            strSql.AppendLine(" ZEN_ZAN_JUR = ZEN_ZAN_JUR + R1.SUM_JUR ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" WLZ11_ZAIKO_1 AS WK1 ")
            strSql.AppendLine(" INNER JOIN (")
            strSql.AppendLine("SELECT")
            strSql.AppendLine(" WK.SOUKO_CD, WK.HIN_CD,")
            strSql.AppendLine(" SUM(SHR.SUR) AS SUM_SUR,")
            strSql.AppendLine(" SUM(SHR.JUR) AS SUM_JUR ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" R31_SOUKO_HIN AS SHR ")
            strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_1 AS WK ON ")
            strSql.AppendLine(" WK.SOUKO_CD = SHR.SOUKO_CD AND")
            strSql.AppendLine(" WK.HIN_CD = SHR.HIN_CD AND ")
            strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND WK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("WHERE")
            If gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then  '在庫基準日付＝配達日
                strSql.AppendLine(" SHR.INOUT_YMD > WK.ST_KAZN_YMD AND")
                ' KikanFr is exclusive here and inclusive in FncMakeWk1_KonSur, so a record dated
                ' on the period start falls in the period and not in the opening balance.
                strSql.AppendLine(" SHR.INOUT_YMD < '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND")
            Else
                strSql.AppendLine(" SHR.DEN_YMD > WK.ST_KAZN_YMD AND")
                strSql.AppendLine(" SHR.DEN_YMD < '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND")
            End If

            strSql.AppendLine(" SHR.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("GROUP BY WK.SOUKO_CD, WK.HIN_CD ")
            strSql.AppendLine("  ) AS R1 ON ")
            strSql.AppendLine(" WK1.SOUKO_CD = R1.SOUKO_CD AND")
            strSql.AppendLine(" WK1.HIN_CD = R1.HIN_CD AND ")
            strSql.AppendLine(" WK1.TANID = '" & gstrTanmatu & "' AND WK1.KAISYA_CD = '" & gstrKaiCd & "'")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの更新に失敗しました。（期間FROMまでの発生数量加算）"
                Exit Function
            End If

            FncMakeWk1_ZenZanSur = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（今回発生数量）
    '機能　　：期間内の発生数量を集計
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_KonSur(ByVal PI_Kbn As String, ByRef PO_ErrMsg As String) As Integer
        ' Sums the R31_SOUKO_HIN records of one kind within the period, per warehouse and product,
        ' and writes them to the matching movement columns. PI_Kbn selects both the target columns
        ' and the record filter, so both Select Case blocks must list the same kinds.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk1_KonSur = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            Select Case PI_Kbn
                Case "SIR"
                    strSql.AppendLine(" SIR_SUR = R1.SUM_SUR, ")
                    strSql.AppendLine(" SIR_JUR = R1.SUM_JUR ")
                Case "URI"
                    ' Sales and issue sums are negated before storage, and FncMakeWk1_KonZan
                    ' subtracts them again, which restores the signed total. For example, a sales
                    ' sum of -30 is stored as URI_SUR 30 and then subtracted as 30.
                    strSql.AppendLine(" URI_SUR = (R1.SUM_SUR * -1), ")
                    strSql.AppendLine(" URI_JUR = (R1.SUM_JUR * -1)")
                Case "PRD_SEIHIN"
                    strSql.AppendLine(" NYU_SUR = R1.SUM_SUR, ")
                    strSql.AppendLine(" NYU_JUR = R1.SUM_JUR ")
                Case "PRD_BUZAI"
                    strSql.AppendLine(" SYU_SUR = (R1.SUM_SUR * -1), ")
                    strSql.AppendLine(" SYU_JUR = (R1.SUM_JUR * -1) ")
                Case "NYUUKO"
                    ' NYUUKO and SYUKKO add onto the values PRD_SEIHIN and PRD_BUZAI wrote.
                    ' Receipts thus combine production output with stock receipts, and issues
                    ' combine material use with stock issues.
                    strSql.AppendLine(" NYU_SUR += R1.SUM_SUR, ")
                    strSql.AppendLine(" NYU_JUR += R1.SUM_JUR ")
                Case "SYUKKO"
                    strSql.AppendLine(" SYU_SUR += (R1.SUM_SUR * -1), ")
                    strSql.AppendLine(" SYU_JUR += (R1.SUM_JUR * -1) ")
            End Select

            strSql.AppendLine("FROM")
            strSql.AppendLine(" WLZ11_ZAIKO_1 AS WK1 ")
            strSql.AppendLine("  INNER JOIN (")
            strSql.AppendLine("SELECT")
            strSql.AppendLine(" WK.SOUKO_CD, WK.HIN_CD,")
            strSql.AppendLine(" SUM(SHR.SUR) AS SUM_SUR,")
            strSql.AppendLine(" SUM(SHR.JUR) AS SUM_JUR ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" R31_SOUKO_HIN AS SHR ")
            strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_1 AS WK ON ")
            strSql.AppendLine(" WK.SOUKO_CD = SHR.SOUKO_CD AND")
            strSql.AppendLine(" WK.HIN_CD = SHR.HIN_CD AND ")
            strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND WK.KAISYA_CD = '" & gstrKaiCd & "'")

            strSql.AppendLine("WHERE")
            If gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then  '在庫基準日付＝配達日
                ' Records must lie after the row's starting balance date as well as inside the
                ' period. A period that starts before that date therefore does not count movements
                ' already contained in the starting balance.
                strSql.AppendLine(" SHR.INOUT_YMD > WK.ST_KAZN_YMD AND")

                strSql.AppendLine(" SHR.INOUT_YMD >= '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND")
                strSql.AppendLine(" SHR.INOUT_YMD <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND")
            Else
                strSql.AppendLine(" SHR.DEN_YMD  > WK.ST_KAZN_YMD AND")

                strSql.AppendLine(" SHR.DEN_YMD  >= '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND")
                strSql.AppendLine(" SHR.DEN_YMD  <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND")
            End If
            Select Case PI_Kbn
                Case "SIR"
                    ' SIR and URI select records by slip classification DEN_BNR_CD; the other
                    ' kinds select by slip category DENKU_CD. SYUKKO accepts two categories.
                    strSql.AppendLine(" (SHR.DEN_BNR_CD = '" & FKDef.genmDenBnrCd.Sir & "') AND")
                Case "URI"
                    strSql.AppendLine(" (SHR.DEN_BNR_CD = '" & FKDef.genmDenBnrCd.Uri & "') AND")
                Case "PRD_SEIHIN"
                    strSql.AppendLine(" (SHR.DENKU_CD = '" & FKDef.genmDenKu.PRD_SEIHIN & "') AND")
                Case "PRD_BUZAI"
                    strSql.AppendLine(" (SHR.DENKU_CD = '" & FKDef.genmDenKu.PRD_BUZAI & "') AND")
                Case "NYUUKO"
                    strSql.AppendLine(" (SHR.DENKU_CD = '" & FKDef.genmDenKu.ZAI_NYUUKO & "') AND")
                Case "SYUKKO"
                    strSql.AppendLine(" (SHR.DENKU_CD = '" & FKDef.genmDenKu.ZAI_SYUKKO & "' OR")
                    strSql.AppendLine("  SHR.DENKU_CD = '" & FKDef.genmDenKu.ZAI_SYUKKO2 & "') AND")
            End Select
            strSql.AppendLine(" SHR.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("GROUP BY WK.SOUKO_CD, WK.HIN_CD ")
            strSql.AppendLine("  ) AS R1 ON ")
            ' Rows with no record of this kind are not joined and keep their earlier values.
            strSql.AppendLine(" WK1.SOUKO_CD = R1.SOUKO_CD AND")
            strSql.AppendLine(" WK1.HIN_CD = R1.HIN_CD AND ")
            strSql.AppendLine(" WK1.TANID = '" & gstrTanmatu & "' AND WK1.KAISYA_CD = '" & gstrKaiCd & "'")


            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの更新に失敗しました。（今回発生数量）"
                Exit Function
            End If

            FncMakeWk1_KonSur = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（今回残高）
    '機能　　：今回残高数量と金額を算出
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_KonZan(ByRef PO_ErrMsg As String) As Integer
        ' Computes closing quantity and weight as opening + purchases - sales + receipts - issues,
        ' then the closing amount. That amount is quantity times TANKA for most methods, and
        ' starting amount plus accumulated amount for moving average.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk1_KonZan = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            ' For example, opening 10, purchases 5, sales 3, receipts 2 and issues 1 give 10 + 5 -
            ' 3 + 2 - 1 = 13.
            strSql.AppendLine(" KON_ZAN_SUR = (ZEN_ZAN_SUR + SIR_SUR - URI_SUR + NYU_SUR - SYU_SUR), ")
            strSql.AppendLine(" KON_ZAN_JUR = (ZEN_ZAN_JUR + SIR_JUR - URI_JUR + NYU_JUR - SYU_JUR) ")
            strSql.AppendLine("WHERE")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' AND KAISYA_CD = '" & gstrKaiCd & "'")


            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの更新に失敗しました。（今回残高数量）"
                Exit Function
            End If

            '=====================================================
            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            ' Uses the TANKA set by FncMakeWk1_ZaikoTanka; for example, 13 units at 100 give 1300.
            strSql.AppendLine(" KON_ZAN_KIN = (KON_ZAN_SUR * TANKA) ")
            strSql.AppendLine("WHERE")
            ' Moving-average rows are left to the next statement, which values them differently.
            strSql.AppendLine(" TANA_HOU <> " & FKDef.genmTanaHou.SoukoMovingAvg & " AND")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' AND KAISYA_CD = '" & gstrKaiCd & "'")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの更新に失敗しました。（今回残高金額）"
                Exit Function
            End If
            '=====================================================
            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            ' For moving-average rows the amount is the same numerator that produced AVG_TANKA, so
            ' it carries no rounding of the price. A zero closing quantity forces the amount to 0.
            strSql.AppendLine(" KON_ZAN_KIN = (CASE WHEN KON_ZAN_SUR = 0 THEN 0 ELSE (ST_KAZN_KIN_NUKI + AVG_RUI_ZEIOFF) END) ")

            strSql.AppendLine("WHERE")
            strSql.AppendLine(" TANA_HOU = " & FKDef.genmTanaHou.SoukoMovingAvg & " AND")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' AND KAISYA_CD = '" & gstrKaiCd & "'")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの更新に失敗しました。（今回残高金額　倉庫移動平均）"
                Exit Function
            End If

            FncMakeWk1_KonZan = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function
    '******************************************************************************
    '処理名　:ワークデータ作成（商品コードと商品名作成）
    '機能　　：マスタにかかわらず任意の商品コードと商品名にする
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk1_ChangeHinCdNm(ByVal PI_HinCd As String, ByVal PI_HinNm As String, ByRef PO_ErrMsg As String) As Integer
        ' Overwrites HIN_CD and HIN_NM on work rows of the current TANID whose code begins with
        ' the first m_Joken.Keta characters of PI_HinCd, so those rows share one code and name.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk1_ChangeHinCdNm = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            strSql.AppendLine(" HIN_CD = '" & Com06.Com06_ForSql(PI_HinCd, False) & "', ")
            strSql.AppendLine(" HIN_NM = '" & Com06.Com06_ForSql(PI_HinNm, False) & "' ")
            strSql.AppendLine("WHERE")
            ' LIKE with the prefix followed by % matches every code that starts with that prefix.
            strSql.AppendLine(" A.HIN_CD LIKE '" & Com06.Com06_ForSql(Left(PI_HinCd, m_Joken.Keta), False) & "%' AND ")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' AND KAISYA_CD = '" & gstrKaiCd & "'")


            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫1次ワークの更新に失敗しました。（商品コード頭X桁）"
                Exit Function
            End If
            FncMakeWk1_ChangeHinCdNm = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:在庫ワークデータ作成（ロット有商品）
    '返り値　：０＝正常、-1＝警告、＜-1＝エラー
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '機能　　：在庫一覧表のワークデータを作る
    '******************************************************************************
    Public Function FncMakeWkTbl_2_Lot(ByRef PO_ErrMsg As String) As Integer
        ' Rebuilds the WLZ11_ZAIKO_2_LOT rows of the current TANID for lot products. The steps are
        ' a base row per warehouse, product and lot serial, the last sales date, the opening
        ' balance, six in-period movement steps and the closing balance; each reads what the
        ' earlier ones wrote.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWkTbl_2_Lot = -255

        Try
            PO_ErrMsg = ""
            'プログレスバー設定 
            m_frmSyori.SetBarValue(11, 0, 0)


            strSql.Length = 0
            ' Clears only the rows of the current TANID, as FncMakeWkTbl_1 does for the other
            ' table.
            strSql.AppendLine("DELETE FROM WLZ11_ZAIKO_2_LOT WHERE TANID = '" & gstrTanmatu & "' ")

            If gcnnMain.RunSql(strSql.ToString, 0) < 0 Then
                PO_ErrMsg = "ワークテーブルのクリアに失敗しました（ﾛｯﾄ商品）"
                Exit Function
            End If

            ' FncMakeWk2_All creates the rows every later UPDATE joins to, so nothing after it
            ' runs if it fails.
            If FncMakeWk2_All(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk2_LastUriYmd(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()


            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If


            If FncMakeWk2_ZenZanSur(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' As in FncMakeWkTbl_1, PRD_SEIHIN and PRD_BUZAI assign before NYUUKO and SYUKKO add
            ' onto the same columns.
            If FncMakeWk2_KonSur("SIR", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk2_KonSur("URI", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk2_KonSur("PRD_SEIHIN", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk2_KonSur("PRD_BUZAI", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' NYUUKO adds onto the receipts PRD_SEIHIN assigned two steps earlier.
            If FncMakeWk2_KonSur("NYUUKO", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            If FncMakeWk2_KonSur("SYUKKO", PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If

            ' The closing step reads every movement column, so it comes after all six movement
            ' steps.
            If FncMakeWk2_KonZan(PO_ErrMsg) < 0 Then
                Exit Function
            End If

            'プログレスバー更新 
            m_frmSyori.CountUp(1)
            Application.DoEvents()

            '中止ボタンが押されていたら中止 
            If m_frmSyori.CancelClicked = True Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Function
            End If


            FncMakeWkTbl_2_Lot = 0
        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function
    '******************************************************************************
    '処理名　:ワークデータ作成（ロット有商品分）
    '機能　　：
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk2_All(ByRef PO_ErrMsg As String) As Integer
        ' Inserts one work row per warehouse, product and lot serial found in R31_SOUKO_HIN. Lot
        ' number, cost price, receipt date and sell-by date come from the MAX over that lot's
        ' records, and the cost price becomes the row's TANKA.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk2_All = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0

            'ロット商品の場合
            strSql.AppendLine("INSERT INTO WLZ11_ZAIKO_2_LOT ")
            strSql.AppendLine(" (")
            strSql.AppendLine("TANID, ")
            strSql.AppendLine("KAISYA_CD, ")
            strSql.AppendLine("SOUKO_CD, ")
            strSql.AppendLine("HIN_CD, ")
            strSql.AppendLine("LOT_RENBAN, ")
            strSql.AppendLine("LOT_NO, ")
            strSql.AppendLine("TANKA, ")
            strSql.AppendLine("LOT_IN_YMD, ")
            strSql.AppendLine("SELL_BY_YMD, ")
            strSql.AppendLine("TRK_YMD, ")
            strSql.AppendLine("MNT_YMD ")
            strSql.AppendLine(") ")
            strSql.AppendLine("SELECT ")
            strSql.AppendLine(" '" & gstrTanmatu & "' AS TANID,")
            strSql.AppendLine(" '" & gstrKaiCd & "' AS KAISYA_CD,")
            strSql.AppendLine(" A.SOUKO_CD,")
            strSql.AppendLine(" A.HIN_CD,")
            strSql.AppendLine(" A.LOT_RENBAN,")
            strSql.AppendLine(" A.LOT_NO, ")
            strSql.AppendLine(" A.LOT_GENTANKA, ")
            strSql.AppendLine(" A.LOT_IN_YMD, ")
            strSql.AppendLine(" A.SELL_BY_YMD, ")
            strSql.AppendLine("'" & gcnnMain.GetSvrTime(False) & "',")
            strSql.AppendLine("'" & gcnnMain.GetSvrTime(False) & "'")
            strSql.AppendLine(" FROM")
            strSql.AppendLine(" ")
            strSql.AppendLine("(SELECT ")
            strSql.AppendLine(" '" & gstrKaiCd & "' AS KAISYA_CD,")
            strSql.AppendLine(" R31.SOUKO_CD,")
            strSql.AppendLine(" R31.HIN_CD,")
            strSql.AppendLine(" R31.LOT_RENBAN,")
            ' A lot serial has many records. MAX picks one value per attribute, which is the
            ' shared value whenever all records of the lot agree.
            strSql.AppendLine(" MAX(R31.LOT_NO) AS LOT_NO, ")
            strSql.AppendLine(" MAX(R31.LOT_GENTANKA) AS LOT_GENTANKA, ")
            strSql.AppendLine(" MAX(R31.LOT_IN_YMD) AS LOT_IN_YMD, ")
            strSql.AppendLine(" MAX(R31.SELL_BY_YMD) AS SELL_BY_YMD ")


            strSql.AppendLine("FROM")
            ' No date condition is applied, so a lot with any record at all is listed. The balance
            ' filters in SubMakeSql_ReadWk1 later decide whether it is shown.
            strSql.AppendLine(" R31_SOUKO_HIN AS R31 ")

            strSql.AppendLine("WHERE ")
            strSql.AppendLine(" R31.LOT_RENBAN <> 0 AND ")

            ' These filters act on the records before grouping, so MAX only considers records that
            ' pass them.
            If m_Joken.HinCdFr <> "" Then
                strSql.AppendLine(" R31.HIN_CD >= '" & Com06.Com06_ForSql(m_Joken.HinCdFr, False) & "' AND")
            End If

            If m_Joken.HinCdTo <> "" Then
                strSql.AppendLine(" R31.HIN_CD <= '" & Com06.Com06_ForSql(m_Joken.HinCdTo, False) & "' AND")
            End If

            If m_Joken.SoukoCd <> "" Then
                strSql.AppendLine(" R31.SOUKO_CD = '" & Com06.Com06_ForSql(m_Joken.SoukoCd, False) & "' AND")
            End If

            If m_Joken.LotNo <> "" Then
                strSql.AppendLine(" R31.LOT_NO = '" & Com06.Com06_ForSql(m_Joken.LotNo, False) & "' AND")
            End If

            ' The sell-by bounds are inclusive and compared as quoted text.
            If m_Joken.SellFr <> "" Then
                strSql.AppendLine(" R31.SELL_BY_YMD >= '" & Com06.Com06_ForSql(m_Joken.SellFr, False) & "' AND")
            End If

            If m_Joken.SellTo <> "" Then
                strSql.AppendLine(" R31.SELL_BY_YMD <= '" & Com06.Com06_ForSql(m_Joken.SellTo, False) & "' AND")
            End If

            strSql.AppendLine(" R31.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("GROUP BY R31.SOUKO_CD, R31.HIN_CD, R31.LOT_RENBAN ")
            strSql.AppendLine(") AS A ")

            ' The masters are LEFT JOINed, but the WHERE below tests HN columns. Lots whose
            ' product is missing from M52_HIN get NULLs there, fail the test and are not inserted.
            strSql.AppendLine(" LEFT JOIN M50_SOUKO AS SO ON  SO.SOUKO_CD = A.SOUKO_CD AND SO.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine(" LEFT JOIN M52_HIN AS HN ON HN.HIN_CD = A.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "' ")

            strSql.AppendLine("WHERE ")
            ' Only products that need stock management and carry the Lot flag, the counterpart of
            ' the Normal test in FncMakeWk1_All.
            strSql.AppendLine(" HN.ZAIKO_YOUHI = " & FKDef.genmZaikoYouhi.Need & " AND")
            strSql.AppendLine(" HN.LOT_FL = " & FKDef.genmLotFl.Lot & " AND")

            For i As Integer = 1 To 6
                If m_Joken.BnrCd(i) <> "" Then
                    strSql.AppendLine(" HN.HIN_BNR_CD" & i & " = '" & Com06.Com06_ForSql(m_Joken.BnrCd(i), False) & "' AND ")
                End If
            Next

            If m_Joken.SokJigyouCd <> "" Then
                strSql.AppendLine(" SO.JIGYOU_CD = '" & Com06.Com06_ForSql(m_Joken.SokJigyouCd, False) & "' AND")
            End If


            If m_Joken.HinKbn1 <> "" Then
                strSql.AppendLine(" HN.HIN_KBN1 = '" & Com06.Com06_ForSql(m_Joken.HinKbn1, False) & "' AND")
            End If

            If m_Joken.HinKbn2 <> "" Then
                strSql.AppendLine(" HN.HIN_KBN2 = '" & Com06.Com06_ForSql(m_Joken.HinKbn2, False) & "' AND")
            End If

            If m_Joken.HinKbn3 <> "" Then
                strSql.AppendLine(" HN.HIN_KBN3 = '" & Com06.Com06_ForSql(m_Joken.HinKbn3, False) & "' AND")
            End If

            If m_Joken.HinKbn4 <> "" Then
                strSql.AppendLine(" HN.HIN_KBN4 = '" & Com06.Com06_ForSql(m_Joken.HinKbn4, False) & "' AND")
            End If

            If m_Joken.HinKbn5 <> "" Then
                strSql.AppendLine(" HN.HIN_KBN5 = '" & Com06.Com06_ForSql(m_Joken.HinKbn5, False) & "' AND")
            End If

            ' The inner query already fixed KAISYA_CD to gstrKaiCd, and this condition closes the
            ' AND chain of the optional filters.
            strSql.AppendLine(" A.KAISYA_CD = '" & gstrKaiCd & "' ")


            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫2ワーク（ﾛｯﾄ商品分）の更新に失敗しました。(残高データ)"
                Exit Function
            End If
            FncMakeWk2_All = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function
    '******************************************************************************
    '処理名　:ワークデータ作成（最終売上日）
    '機能　　：売上以外
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk2_LastUriYmd(ByRef PO_ErrMsg As String) As Integer
        ' Writes into LAST_URI_YMD the latest sales date up to KikanTo for each lot serial.
        ' Records are grouped by LOT_RENBAN alone and the UPDATE joins on it alone, so every
        ' warehouse row of a lot gets the lot's latest sales date from any warehouse.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk2_LastUriYmd = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_2_LOT SET")
            strSql.AppendLine(" LAST_URI_YMD = S1.MAX_URI_YMD ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" WLZ11_ZAIKO_2_LOT AS WK2 ")
            strSql.AppendLine(" INNER JOIN (")
            strSql.AppendLine("SELECT")
            ' Grouping by lot serial only means duplicates produced by several warehouse rows in
            ' the join cannot change the MAX.
            strSql.AppendLine(" R31.LOT_RENBAN,")
            strSql.AppendLine(" MAX(R31.DEN_YMD) AS MAX_URI_YMD ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" R31_SOUKO_HIN AS R31 ")
            ' Joining the work table limits the search to lot serials that have a row for the
            ' current TANID.
            strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_2_LOT AS WK ON ")
            strSql.AppendLine(" WK.LOT_RENBAN = R31.LOT_RENBAN AND ")
            strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND ")
            strSql.AppendLine(" WK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("WHERE")
            strSql.AppendLine(" R31.DEN_BNR_CD ='" & FKDef.genmDenBnrCd.Uri & "' AND")
            strSql.AppendLine(" R31.DEN_YMD <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND")
            strSql.AppendLine(" R31.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("GROUP BY R31.LOT_RENBAN ")
            strSql.AppendLine("  ) AS S1 ON ")
            strSql.AppendLine("S1.LOT_RENBAN = WK2.LOT_RENBAN ")
            strSql.AppendLine("WHERE ")
            strSql.AppendLine(" WK2.TANID = '" & gstrTanmatu & "' AND ")
            strSql.AppendLine(" WK2.KAISYA_CD = '" & gstrKaiCd & "' ")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫2次ワーク(ﾛｯﾄ商品)の最終売上日更新に失敗しました"
                Exit Function
            End If

            FncMakeWk2_LastUriYmd = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function
    '******************************************************************************
    '処理名　:ワークデータ作成（前残数量）
    '機能　　：印刷開始日付以外の発生数量を加算
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk2_ZenZanSur(ByRef PO_ErrMsg As String) As Integer
        ' Adds every movement before KikanFr onto the opening balance, per warehouse and lot
        ' serial. Unlike the version without lots there is no starting balance date, so the
        ' opening balance comes from the lot's full history.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk2_ZenZanSur = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_2_LOT SET")
            strSql.AppendLine(" ZEN_ZAN_SUR = ZEN_ZAN_SUR + R1.SUM_SUR, ")
            strSql.AppendLine(" ZEN_ZAN_JUR = ZEN_ZAN_JUR + R1.SUM_JUR  ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" WLZ11_ZAIKO_2_LOT AS WK2 ")
            strSql.AppendLine(" INNER JOIN (")
            strSql.AppendLine("SELECT")
            strSql.AppendLine(" WK.SOUKO_CD, WK.LOT_RENBAN,")
            strSql.AppendLine(" SUM(SHR.SUR) AS SUM_SUR,")
            strSql.AppendLine(" SUM(SHR.JUR) AS SUM_JUR ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" R31_SOUKO_HIN AS SHR ")
            strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_2_LOT AS WK ON ")
            strSql.AppendLine(" WK.SOUKO_CD = SHR.SOUKO_CD AND")
            strSql.AppendLine(" WK.LOT_RENBAN = SHR.LOT_RENBAN AND ")
            strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND WK.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("WHERE")
            ' The date basis follows gunyZAIKO_KJN, the same as in the non-lot steps, so lot and
            ' non-lot rows agree on which date counts.
            If gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then  '在庫基準日付＝配達日
                strSql.AppendLine(" SHR.INOUT_YMD < '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND")
            Else
                strSql.AppendLine(" SHR.DEN_YMD < '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND")
            End If
            strSql.AppendLine(" SHR.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("GROUP BY WK.SOUKO_CD, WK.LOT_RENBAN ")
            strSql.AppendLine("  ) AS R1 ON ")
            strSql.AppendLine(" WK2.SOUKO_CD = R1.SOUKO_CD AND")
            strSql.AppendLine(" WK2.LOT_RENBAN = R1.LOT_RENBAN AND ")
            strSql.AppendLine(" WK2.TANID = '" & gstrTanmatu & "' AND WK2.KAISYA_CD = '" & gstrKaiCd & "'")


            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫2次ワークの更新に失敗しました。（期間FROMまでの発生数量加算）"
                Exit Function
            End If

            FncMakeWk2_ZenZanSur = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータ作成（今回発生数量）
    '機能　　：期間内の発生数量を集計
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk2_KonSur(ByVal PI_Kbn As String, ByRef PO_ErrMsg As String) As Integer
        ' Lot counterpart of FncMakeWk1_KonSur, keyed by warehouse and lot serial and without the
        ' starting-balance-date bound. Signs, record filters and the assign-then-add order of the
        ' receipt and issue columns are the same.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk2_KonSur = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_2_LOT SET")
            Select Case PI_Kbn
                Case "SIR"
                    strSql.AppendLine(" SIR_SUR = R1.SUM_SUR, ")
                    strSql.AppendLine(" SIR_JUR = R1.SUM_JUR ")
                Case "URI"
                    strSql.AppendLine(" URI_SUR = (R1.SUM_SUR * -1), ")
                    strSql.AppendLine(" URI_JUR = (R1.SUM_JUR * -1) ")
                Case "PRD_SEIHIN"
                    strSql.AppendLine(" NYU_SUR = R1.SUM_SUR, ")
                    strSql.AppendLine(" NYU_JUR = R1.SUM_JUR  ")
                Case "PRD_BUZAI"
                    strSql.AppendLine(" SYU_SUR = (R1.SUM_SUR * -1), ")
                    strSql.AppendLine(" SYU_JUR = (R1.SUM_JUR * -1)  ")
                Case "NYUUKO"
                    strSql.AppendLine(" NYU_SUR += R1.SUM_SUR, ")
                    strSql.AppendLine(" NYU_JUR += R1.SUM_JUR ")
                Case "SYUKKO"
                    strSql.AppendLine(" SYU_SUR += (R1.SUM_SUR * -1), ")
                    strSql.AppendLine(" SYU_JUR += (R1.SUM_JUR * -1) ")

            End Select
            strSql.AppendLine("FROM")
            strSql.AppendLine(" WLZ11_ZAIKO_2_LOT AS WK2 ")
            strSql.AppendLine("  INNER JOIN (")
            strSql.AppendLine("SELECT")
            strSql.AppendLine(" WK.SOUKO_CD, WK.LOT_RENBAN,")
            strSql.AppendLine(" SUM(SHR.SUR) AS SUM_SUR,")
            strSql.AppendLine(" SUM(SHR.JUR) AS SUM_JUR ")
            strSql.AppendLine("FROM")
            strSql.AppendLine(" R31_SOUKO_HIN AS SHR ")
            strSql.AppendLine(" INNER JOIN WLZ11_ZAIKO_2_LOT AS WK ON ")
            strSql.AppendLine(" WK.SOUKO_CD = SHR.SOUKO_CD AND")
            strSql.AppendLine(" WK.LOT_RENBAN = SHR.LOT_RENBAN AND ")
            strSql.AppendLine(" WK.TANID = '" & gstrTanmatu & "' AND WK.KAISYA_CD = '" & gstrKaiCd & "'")

            strSql.AppendLine("WHERE")
            If gunyZAIKO_KJN = FKDef.genmZaikoKjn.HaitYmd Then  '在庫基準日付＝配達日
                ' Both bounds are inclusive, and FncMakeWk2_ZenZanSur uses KikanFr exclusively, so
                ' each record falls on exactly one side of the period start.
                strSql.AppendLine(" SHR.INOUT_YMD >= '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND")
                strSql.AppendLine(" SHR.INOUT_YMD <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND")
            Else
                strSql.AppendLine(" SHR.DEN_YMD  >= '" & Com06.Com06_ForSql(m_Joken.KikanFr, False) & "' AND")
                strSql.AppendLine(" SHR.DEN_YMD  <= '" & Com06.Com06_ForSql(m_Joken.KikanTo, False) & "' AND")
            End If
            Select Case PI_Kbn
                Case "SIR"
                    strSql.AppendLine(" (SHR.DEN_BNR_CD = '" & FKDef.genmDenBnrCd.Sir & "') AND")
                Case "URI"
                    strSql.AppendLine(" (SHR.DEN_BNR_CD = '" & FKDef.genmDenBnrCd.Uri & "') AND")
                Case "PRD_SEIHIN"
                    strSql.AppendLine(" (SHR.DENKU_CD = '" & FKDef.genmDenKu.PRD_SEIHIN & "') AND")
                Case "PRD_BUZAI"
                    strSql.AppendLine(" (SHR.DENKU_CD = '" & FKDef.genmDenKu.PRD_BUZAI & "') AND")
                Case "NYUUKO"
                    strSql.AppendLine(" (SHR.DENKU_CD = '" & FKDef.genmDenKu.ZAI_NYUUKO & "') AND")
                Case "SYUKKO"
                    strSql.AppendLine(" (SHR.DENKU_CD = '" & FKDef.genmDenKu.ZAI_SYUKKO & "' OR")
                    strSql.AppendLine("  SHR.DENKU_CD = '" & FKDef.genmDenKu.ZAI_SYUKKO2 & "') AND")

            End Select
            strSql.AppendLine(" SHR.KAISYA_CD = '" & gstrKaiCd & "' ")
            strSql.AppendLine("GROUP BY WK.SOUKO_CD, WK.LOT_RENBAN ")
            strSql.AppendLine("  ) AS R1 ON ")
            strSql.AppendLine(" WK2.SOUKO_CD = R1.SOUKO_CD AND")
            strSql.AppendLine(" WK2.LOT_RENBAN = R1.LOT_RENBAN AND ")
            strSql.AppendLine(" WK2.TANID = '" & gstrTanmatu & "' AND WK2.KAISYA_CD = '" & gstrKaiCd & "'")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫2次ワークの更新に失敗しました。（今回発生数量）"
                Exit Function
            End If

            FncMakeWk2_KonSur = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function
    '******************************************************************************
    '処理名　:ワークデータ作成（今回残高）
    '機能　　：今回残高数量と金額を算出
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Private Function FncMakeWk2_KonZan(ByRef PO_ErrMsg As String) As Integer
        ' Same closing formula as for the non-lot table, except that the amount is always quantity
        ' times the lot's cost price.
        Dim strSql As New System.Text.StringBuilder

        FncMakeWk2_KonZan = -255

        Try
            PO_ErrMsg = ""

            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_2_LOT SET")
            strSql.AppendLine(" KON_ZAN_SUR = (ZEN_ZAN_SUR + SIR_SUR - URI_SUR + NYU_SUR - SYU_SUR), ")
            strSql.AppendLine(" KON_ZAN_JUR = (ZEN_ZAN_JUR + SIR_JUR - URI_JUR + NYU_JUR - SYU_JUR) ")
            strSql.AppendLine("WHERE")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' AND KAISYA_CD = '" & gstrKaiCd & "'")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫2次ワークの更新に失敗しました。（今回残高数量）"
                Exit Function
            End If

            '=====================================================
            strSql.Length = 0
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_2_LOT SET")
            ' For example, 13 units left at a lot cost of 80 give 1040.
            strSql.AppendLine(" KON_ZAN_KIN = (KON_ZAN_SUR * TANKA) ")
            strSql.AppendLine("WHERE")
            strSql.AppendLine(" TANID = '" & gstrTanmatu & "' AND KAISYA_CD = '" & gstrKaiCd & "'")

            If gcnnMain.RunSql(strSql.ToString, 0) <> 0 Then
                PO_ErrMsg = "在庫2次ワークの更新に失敗しました。（今回残高金額）"
                Exit Function
            End If


            FncMakeWk2_KonZan = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

    '******************************************************************************
    '処理名　:ワークデータコピー（ワーク１とワーク２マージテーブルの作成︓ロットのみ 在庫数量初期値）
    '機能　　：
    '引数　　：POerrmsg=エラーの時のエラーメッセージ
    '返り値　：0=正常、-1＝エラー
    '機能説明：
    '備考　　：帳票のレイアウトが変わった場合変更が必要
    '******************************************************************************
    Public Function FncCopyWkTbl_To1_From2Lot(ByRef PO_ErrMsg As String) As Integer
        ' Merges the lot rows into WLZ11_ZAIKO_1 so the GetData_* functions read both kinds of
        ' product from one table. It then refreshes names and classifications from the masters for
        ' all rows of the current TANID and company.
        Dim strSql As New System.Text.StringBuilder

        FncCopyWkTbl_To1_From2Lot = -255

        Try
            PO_ErrMsg = ""

            'プログレスバー設定 
            m_frmSyori.SetBarValue(18, 0, 0)

            '倉庫品ロット順はMakeWkTbl_1は使わない
            If m_Joken.Tyohyo = TyohyoSyu.SoukoHinLot Then
                '既に１に作成されているので初期化処理をする
                strSql.Length = 0
                ' For the warehouse/product/lot layout the rows left by FncMakeWkTbl_1 are deleted
                ' first, so that layout lists lot products only. Other layouts append the lot rows
                ' to what FncMakeWkTbl_1 built.
                strSql.AppendLine("DELETE FROM WLZ11_ZAIKO_1 WHERE TANID = '" & gstrTanmatu & "' ")

                If gcnnMain.RunSql(strSql.ToString, 0) < 0 Then
                    PO_ErrMsg = "ワークテーブルのクリアに失敗しました（1次ﾜｰｸ）"
                    Exit Function
                End If
            End If

            ' Any non-negative RunSql result is accepted for this insert and for the update below.
            strSql.Length = 0
            strSql.AppendLine("INSERT INTO WLZ11_ZAIKO_1")
            strSql.AppendLine(" (")
            strSql.AppendLine("TANID, ")
            strSql.AppendLine("KAISYA_CD, ")
            strSql.AppendLine("SOUKO_CD, ")
            strSql.AppendLine("HIN_CD, ")
            strSql.AppendLine("LOT_RENBAN, ")
            strSql.AppendLine("LOT_NO, ")
            strSql.AppendLine("LOT_IN_YMD, ")
            strSql.AppendLine("SELL_BY_YMD, ")
            strSql.AppendLine("TANKA, ")
            strSql.AppendLine("HIN_CD_HIHYOJI, ")
            strSql.AppendLine("TANA_HOU_NM, ")
            strSql.AppendLine("ZEN_ZAN_SUR, ")
            strSql.AppendLine("ZEN_ZAN_JUR, ")
            strSql.AppendLine("SIR_SUR, ")
            strSql.AppendLine("SIR_JUR, ")
            strSql.AppendLine("URI_SUR, ")
            strSql.AppendLine("URI_JUR, ")
            strSql.AppendLine("NYU_SUR, ")
            strSql.AppendLine("NYU_JUR, ")
            strSql.AppendLine("SYU_SUR, ")
            strSql.AppendLine("SYU_JUR, ")
            strSql.AppendLine("KON_ZAN_SUR, ")
            strSql.AppendLine("KON_ZAN_JUR, ")
            strSql.AppendLine("KON_ZAN_KIN, ")
            strSql.AppendLine("LAST_SIR_YMD, ")
            strSql.AppendLine("LAST_URI_YMD, ")
            strSql.AppendLine("TRK_YMD, ")
            strSql.AppendLine("MNT_YMD, ")
            strSql.AppendLine("INPMAN ")
            strSql.AppendLine(") ")
            strSql.AppendLine("SELECT")
            strSql.AppendLine(" '" & gstrTanmatu & "' AS TANID,")
            strSql.AppendLine(" '" & gstrKaiCd & "' AS KAISYA_CD,")
            strSql.AppendLine("WK2.SOUKO_CD, ")
            strSql.AppendLine("WK2.HIN_CD, ")
            ' The lot layout keeps one row per lot with its own lot columns. The other layouts
            ' collapse all lots of a product in one warehouse into a single row.
            If m_Joken.Tyohyo = TyohyoSyu.SoukoHinLot Then
                strSql.AppendLine("WK2.LOT_RENBAN, ")
                strSql.AppendLine("WK2.LOT_NO, ")
                strSql.AppendLine("WK2.LOT_IN_YMD, ")
                strSql.AppendLine("WK2.SELL_BY_YMD, ")
                ' With the rows as FncMakeWk2_All writes them, each group holds a single row per
                ' warehouse, product and lot serial, so the SUM returns that lot's cost price.
                strSql.AppendLine("SUM(WK2.TANKA) AS TANKA, ")
            Else
                ' Collapsed rows carry TANKA 0 and blank lot columns, because one price cannot
                ' describe several lots.
                strSql.AppendLine("0 AS LOT_RENBAN, ")
                strSql.AppendLine("'' AS LOT_NO, ")
                strSql.AppendLine("'' AS LOT_IN_YMD, ")
                strSql.AppendLine("'' AS SELL_BY_YMD, ")
                strSql.AppendLine("0 AS TANKA, ")
            End If
            ' HIN_CD_HIHYOJI receives the product code, as in FncMakeWk1_All.
            strSql.AppendLine("WK2.HIN_CD, ")
            ' EditData_Tanka looks for the label ﾛｯﾄ原価 and recomputes the displayed price as
            ' closing amount over closing quantity, which gives collapsed rows a price. For
            ' example, lots of 10 at 80 and 5 at 110 give (800 + 550) / 15 = 90.
            strSql.AppendLine("'ﾛｯﾄ原価',")
            strSql.AppendLine("SUM(WK2.ZEN_ZAN_SUR), ")
            strSql.AppendLine("SUM(WK2.ZEN_ZAN_JUR), ")
            strSql.AppendLine("SUM(WK2.SIR_SUR), ")
            strSql.AppendLine("SUM(WK2.SIR_JUR), ")
            strSql.AppendLine("SUM(WK2.URI_SUR), ")
            strSql.AppendLine("SUM(WK2.URI_JUR), ")
            strSql.AppendLine("SUM(WK2.NYU_SUR), ")
            strSql.AppendLine("SUM(WK2.NYU_JUR), ")
            strSql.AppendLine("SUM(WK2.SYU_SUR), ")
            strSql.AppendLine("SUM(WK2.SYU_JUR), ")
            strSql.AppendLine("SUM(WK2.KON_ZAN_SUR), ")
            strSql.AppendLine("SUM(WK2.KON_ZAN_JUR), ")
            strSql.AppendLine("SUM(WK2.KON_ZAN_KIN), ")
            strSql.AppendLine("MAX(LAST_SIR_YMD), ")
            strSql.AppendLine("MAX(LAST_URI_YMD), ")
            strSql.AppendLine("'" & gcnnMain.GetSvrTime(False) & "',")
            strSql.AppendLine("'" & gcnnMain.GetSvrTime(False) & "',")
            strSql.AppendLine("'" & gstrInpMan & "'")
            strSql.AppendLine("FROM ")
            strSql.AppendLine(" WLZ11_ZAIKO_2_LOT AS WK2  ")

            strSql.AppendLine("WHERE ")
            strSql.AppendLine(" WK2.TANID ='" & gstrTanmatu & "' AND ")
            strSql.AppendLine(" WK2.KAISYA_CD = '" & gstrKaiCd & "' ")
            If m_Joken.Tyohyo = TyohyoSyu.SoukoHinLot Then
                ' LOT_NO, SELL_BY_YMD and LOT_IN_YMD are in the key only because they are selected
                ' without aggregation; each lot serial has one value for them.
                strSql.AppendLine("GROUP BY WK2.SOUKO_CD, WK2.HIN_CD, WK2.LOT_RENBAN, WK2.LOT_NO, WK2.SELL_BY_YMD ")
                strSql.AppendLine(", WK2.LOT_IN_YMD ")
            Else
                ' Summing per warehouse and product adds the balances and amounts of all lots, so
                ' the collapsed row's amount equals the sum of the lot amounts.
                strSql.AppendLine("GROUP BY WK2.SOUKO_CD, WK2.HIN_CD ")
            End If
            ' Only a negative result counts as failure here.
            If gcnnMain.RunSql(strSql.ToString, 0) < 0 Then
                PO_ErrMsg = "ワークデータのコピーに失敗しました（ワーク２→ワーク１）"
                Exit Function
            End If

            '商品マスタから帳票の追加項目を抽出
            strSql.Length = 0
            ' Updates every row of the current TANID and company, the non-lot rows from
            ' FncMakeWkTbl_1 included. For lot rows it supplies the names, KNG_HSU_FL,
            ' classifications and HIN_SIYO_KBN that FncMakeWk2_All never wrote.
            strSql.AppendLine("UPDATE WLZ11_ZAIKO_1 SET")
            strSql.AppendLine("SOUKO_RM = SO.SOUKO_RM, ")
            strSql.AppendLine("HIN_NM = HN.HIN_NM, ")
            ' Within this module, this is the only statement that fills KIKAKU, taking it from
            ' HIN_NM2.
            strSql.AppendLine("KIKAKU = HN.HIN_NM2, ")
            strSql.AppendLine("HIN_KM = HN.HIN_KM, ")
            strSql.AppendLine("KNG_HSU_FL = HN.KNG_HSU_FL, ")
            For id As Integer = 1 To 6
                strSql.AppendLine("HIN_BNR_CD" & id & " = IsNull(HN.HIN_BNR_CD" & id & ", ' '), ")
                ' Missing classification names become '' here, while FncMakeWk1_All uses ' '.
                ' Missing codes become ' ', as in FncMakeWk1_All.
                strSql.AppendLine("HIN_BNR_NM" & id & " = IsNull(HNB" & id & ".HIN_BNR_NM, ''), ")
            Next
            ' HIN_SIYO_KBN feeds the always-applied exclusion in SubMakeSql_ReadWk1, so lot rows
            ' need it before they are read.
            strSql.AppendLine("HIN_SIYO_KBN = HN.SIYO_KBN ")

            strSql.AppendLine("FROM")
            strSql.AppendLine(" WLZ11_ZAIKO_1 AS WK ")
            ' Because these are INNER JOINs, rows whose warehouse or product is missing from the
            ' masters are not updated and keep their current values.
            strSql.AppendLine(" INNER JOIN M50_SOUKO AS SO ON SO.SOUKO_CD = WK.SOUKO_CD AND SO.KAISYA_CD = '" & gstrKaiCd & "'")
            strSql.AppendLine(" INNER JOIN M52_HIN AS HN ON HN.HIN_CD = WK.HIN_CD AND HN.KAISYA_CD = '" & gstrKaiCd & "'")
            Dim tbl_Name As String

            For id As Integer = 1 To 6
                tbl_Name = "HNB" & id
                ' The classification lookups are LEFT JOINs keyed on HIN_BNR_KBN, so a missing
                ' classification yields the IsNull default instead of skipping the row.
                strSql.AppendLine(" LEFT JOIN M51_HIN_BNR AS " & tbl_Name & " ON " &
                    tbl_Name & ".HIN_BNR_KBN = '" & id & "' AND " &
                    tbl_Name & ".HIN_BNR_CD = HN.HIN_BNR_CD" & id & " AND " &
                    tbl_Name & ".KAISYA_CD = HN.KAISYA_CD ")

            Next
            strSql.AppendLine("WHERE ")
            strSql.AppendLine(" WK.TANID ='" & gstrTanmatu & "' AND ")
            strSql.AppendLine(" WK.KAISYA_CD = '" & gstrKaiCd & "' ")

            If gcnnMain.RunSql(strSql.ToString, 0) < 0 Then
                PO_ErrMsg = "ワークデータの更新に失敗しました（ﾛｯﾄ商品名など）"
                Exit Function
            End If

            FncCopyWkTbl_To1_From2Lot = 0
            Exit Function

        Catch ex As Exception
            Dim stack As StackFrame = New StackTrace().GetFrame(0) '自分自身のメソッドが格納された StackFrame
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & stack.GetMethod.ReflectedType.ToString() & vbCrLf & stack.GetMethod.Name
            Exit Function

        End Try
    End Function

End Module

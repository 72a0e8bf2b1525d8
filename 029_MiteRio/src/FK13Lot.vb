' Loads per-lot stock figures for one warehouse and product from the stock ledger and the order
' tables, and shows them in a lot-selection dialog. GetAllLotZaiko builds the on-hand list,
' GetAllLotZaiko_JYU the unshipped order quantities per lot, and GetAllLotZaiko_JyuZan the
' remaining balance per order line. Each of the three builds SQL text, runs it through
' gcnnMain.ExecuteAdapter and copies rows into value-type structures, returning 0, 15 for no data,
' or -255 with a message. ShowSansyo copies its argument into the module-level m_SansyoInfo, opens
' FRM_FK13_LOT modally, and afterwards reads the selection back from that same field, so the field
' is the channel between caller and dialog.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Imports System.Text
Imports Common.CommonDefine
''' <summary>
''' Every member of a Module is shared, so m_SansyoInfo is one process-wide instance and each
''' ShowSansyo call reinitializes it, discarding whatever an earlier call left there.
''' </summary>
Public Module FK13Lot
#Region "定数"
    ''' <summary>
    ''' Used as the message-box caption when ShowSansyo reports an exception.
    ''' </summary>
    Private Const C_MODULE_NAME As String = "FK13Lot"
    ''' <summary>
    ''' Window titles chosen by ShowSansyo from PI_GamenTitle; the trailing comments match the
    ''' genmGamenTitle values 0, 1 and 2. The text is for display only; none of the queries in this
    ''' module filter by date.
    ''' </summary>
    Private Const C_GAMEN_NAME_NORMAL As String = "ロット別在庫一覧"              '0:通常
    Private Const C_GAMEN_NAME_URIHEN As String = "ロット別在庫一覧(売上返却用 伝票日付から180日以内のﾛｯﾄ在庫を表示しています。)"                 '1:売上返却用
    Private Const C_GAMEN_NAME_KAKO As String = "ロット別在庫一覧(過去参照用 伝票日付から180日以内のﾛｯﾄ在庫を表示しています。)"                   '2:過去参照用
#End Region


    '過去参照用ロット別在庫一覧から戻ってくるときの情報変数
    Public m_SansyoInfo As gtypFK13LotInfo


#Region "ロット別在庫一覧データ取得"
    ''' <summary>
    ''' ロット別在庫一覧データ取得
    ''' </summary>
    ''' <param name="PI_SoukoCd">[IN]倉庫コード</param>
    ''' <param name="PI_HinCd">[IN]商品コード</param>
    ''' <param name="PO_LotLst">[OUT]ロット明細一覧</param>
    ''' <param name="PO_ErrMsg">[OUT]エラー発生時のエラーメッセージ</param>
    ''' <returns>C_OK:取得成功
    '''          C_ERR_NOTEXIST:該当データ無し
    '''          C_ERROR:取得失敗
    ''' </returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Function GetAllLotZaiko(ByVal PI_SoukoCd As String, ByVal PI_HinCd As String, _
                            ByRef PO_LotLst As List(Of gtypFK13LotMeisai), ByRef PO_ErrMsg As String) As Integer

        ' Returns -255 unless a stage succeeds: 15 when ExecuteAdapter reports Com01Err.Inv, with
        ' PO_ErrMsg left empty; 0 after every row is copied; and -255 with PO_ErrMsg set for any
        ' other non-zero result or an exception.
        Dim iRet As Integer = -255                                  '関数戻り値
        Dim sSqlstr As New StringBuilder
        Dim dsList As DataSet = Nothing
        ' drLot is a Structure, so each Add stores a copy and reusing one variable across rows is
        ' fine, because the loop reassigns the same fields on every pass.
        Dim drLot As gtypFK13LotMeisai = Nothing
        Dim rowDt As DataRow
        Dim intCnt As Integer

        Try
            PO_ErrMsg = ""
            ' Clearing first means the list holds only this call's lots; a Nothing list throws
            ' here and ends in the Catch with -255.
            PO_LotLst.Clear()

            '********** SELECT文の生成 Start **********
            sSqlstr.Length = 0
            sSqlstr.AppendLine("SELECT ")
            sSqlstr.AppendLine(" R31.LOT_RENBAN, ")
            ' Non-key columns use MAX only to satisfy GROUP BY. If the ledger rows of one lot
            ' serial differ in these columns, the largest value wins.
            sSqlstr.AppendLine(" MAX(R31.LOT_NO) AS LOT_NO, ")                          'LOT_NO
            sSqlstr.AppendLine(" MAX(R31.SELL_BY_YMD) AS SELL_BY_YMD,")      '賞味期限
            sSqlstr.AppendLine(" MAX(R31.KIKAKU) AS KIKAKU, ")                              '規格
            sSqlstr.AppendLine(" MAX(R31.BIKOU) AS BIKOU, ")                                '備考
            sSqlstr.AppendLine(" MAX(R31.BIKOU2) AS BIKOU2, ")                            '備考
            sSqlstr.AppendLine(" MAX(R31.TANI_NM) AS TANI_NM, ")                            '単位
            sSqlstr.AppendLine(" MAX(R31.JUR_TANI_NM) AS JUR_TANI_NM, ")       '重量単位
            '取得金額は商品マスタ登録時に選択された端数区分最小単位に合わせる
            sSqlstr.AppendLine(" ISNULL(MAX(R31_SYOKAI.LOT_IN_YMD),'') AS LOT_IN_YMD, ")           'カラは保存しない
            sSqlstr.AppendLine(" ISNULL(MAX(R31_SYOKAI.LOT_GENTANKA),0) AS LOT_GENTANKA, ")           'カラは保存しない
            sSqlstr.AppendLine(" ISNULL(MAX(R31_SYOKAI.LOT_GENTANKA_JUR),0) AS LOT_GENTANKA_JUR, ")   'カラは保存しない
            ' Plain SUMs over every ledger row of the lot give its net quantity and weight; these
            ' feed both the effective and the actual figures in the row loop.
            sSqlstr.AppendLine(" SUM(R31.SUR) AS SUR, ")                                                'バラ数
            sSqlstr.AppendLine(" SUM(R31.JUR) AS JUR, ")                                                'バラ重量
            ' Each movement-type total sums the matching self-join below; ISNULL turns a lot with
            ' no rows of that type into 0 instead of NULL.
            sSqlstr.AppendLine(" ISNULL(SUM(SIR_R31.SUR),0) AS SIR_SUR, ")                              '仕入数
            sSqlstr.AppendLine(" ISNULL(SUM(SIR_R31.JUR),0) AS SIR_JUR, ")                              '仕入重量
            sSqlstr.AppendLine(" ISNULL(SUM(URI_R31.SUR),0) AS URI_SUR, ")                              '売上数
            sSqlstr.AppendLine(" ISNULL(SUM(URI_R31.JUR),0) AS URI_JUR, ")                              '売上重量
            sSqlstr.AppendLine(" ISNULL(SUM(NSK_R31.SUR),0) AS NSK_SUR, ")                              '内作数
            sSqlstr.AppendLine(" ISNULL(SUM(NSK_R31.JUR),0) AS NSK_JUR, ")                              '内作重量
            sSqlstr.AppendLine(" ISNULL(SUM(FRI_R31.SUR),0) AS FRI_SUR, ")                              '振替数
            sSqlstr.AppendLine(" ISNULL(SUM(FRI_R31.JUR),0) AS FRI_JUR, ")                              '振替重量
            sSqlstr.AppendLine(" ISNULL(HIN.KNG_HSU_FL,0) AS KNG_HSU_FL, ")                             '金額端数区分
            sSqlstr.AppendLine(" ISNULL(HIN.JUR_HISSU_FL,0) AS JUR_HISSU_FL, ")                         '重量必須区分
            sSqlstr.AppendLine(" SUM(R31.ZEIOFF) AS ZEIOFF ")                                           '税抜額
            sSqlstr.AppendLine("FROM ")
            sSqlstr.AppendLine(" R31_SOUKO_HIN AS R31 ")
            '最初の仕入で役務費,消耗品,印刷費などの伝票で計上されたnull値と判別するため
            sSqlstr.AppendLine("LEFT JOIN ")
            ' The subquery is joined on lot serial and company only, not on warehouse or product,
            ' so a lot's in-date and costs are taken from any of its rows that carry an in-date.
            sSqlstr.AppendLine(" (SELECT LOT_RENBAN, LOT_IN_YMD, LOT_GENTANKA, LOT_GENTANKA_JUR, KAISYA_CD ")
            sSqlstr.AppendLine("  FROM R31_SOUKO_HIN ")
            sSqlstr.AppendLine("  WHERE LOT_IN_YMD <>'') AS R31_SYOKAI ON ")
            sSqlstr.AppendLine(" R31_SYOKAI.LOT_RENBAN = R31.LOT_RENBAN AND ")
            sSqlstr.AppendLine(" R31_SYOKAI.KAISYA_CD = '" & gstrKaiCd & "' ")
            '仕入1
            sSqlstr.AppendLine("LEFT JOIN R31_SOUKO_HIN AS SIR_R31 ON ")
            sSqlstr.AppendLine(" SIR_R31.KAISYA_CD = R31.KAISYA_CD AND ")
            sSqlstr.AppendLine(" SIR_R31.SOUKO_CD = R31.SOUKO_CD AND ")
            sSqlstr.AppendLine(" SIR_R31.HIN_CD = R31.HIN_CD AND ")
            sSqlstr.AppendLine(" SIR_R31.LOT_RENBAN = R31.LOT_RENBAN AND ")
            sSqlstr.AppendLine(" SIR_R31.DATA_NO = R31.DATA_NO AND ")
            sSqlstr.AppendLine(" SIR_R31.DENKU_CD = R31.DENKU_CD AND ")
            sSqlstr.AppendLine(" SIR_R31.DEN_BNR_CD = '1' ")
            '売上
            sSqlstr.AppendLine("LEFT JOIN R31_SOUKO_HIN AS URI_R31 ON ")
            sSqlstr.AppendLine(" URI_R31.KAISYA_CD = R31.KAISYA_CD AND ")
            sSqlstr.AppendLine(" URI_R31.SOUKO_CD = R31.SOUKO_CD AND ")
            sSqlstr.AppendLine(" URI_R31.HIN_CD = R31.HIN_CD AND ")
            sSqlstr.AppendLine(" URI_R31.LOT_RENBAN = R31.LOT_RENBAN AND ")
            sSqlstr.AppendLine(" URI_R31.DATA_NO = R31.DATA_NO AND ")
            sSqlstr.AppendLine(" URI_R31.DENKU_CD = R31.DENKU_CD AND ")
            sSqlstr.AppendLine(" URI_R31.DEN_BNR_CD = '5' ")
            '内作
            sSqlstr.AppendLine("LEFT JOIN R31_SOUKO_HIN AS NSK_R31 ON ")
            sSqlstr.AppendLine(" NSK_R31.KAISYA_CD = R31.KAISYA_CD AND ")
            sSqlstr.AppendLine(" NSK_R31.SOUKO_CD = R31.SOUKO_CD AND ")
            sSqlstr.AppendLine(" NSK_R31.HIN_CD = R31.HIN_CD AND ")
            sSqlstr.AppendLine(" NSK_R31.LOT_RENBAN = R31.LOT_RENBAN AND ")
            sSqlstr.AppendLine(" NSK_R31.DATA_NO = R31.DATA_NO AND ")
            sSqlstr.AppendLine(" NSK_R31.DENKU_CD = R31.DENKU_CD AND ")
            ' This join also pins DENKU_CD, so a row counts toward the NSK totals only when both
            ' its DEN_BNR_CD and its DENKU_CD match.
            sSqlstr.AppendLine(" NSK_R31.DEN_BNR_CD = '7' AND ")
            sSqlstr.AppendLine(" NSK_R31.DENKU_CD = '711' ")
            '振替
            sSqlstr.AppendLine("LEFT JOIN R31_SOUKO_HIN AS FRI_R31 ON ")
            sSqlstr.AppendLine(" FRI_R31.KAISYA_CD = R31.KAISYA_CD AND ")
            sSqlstr.AppendLine(" FRI_R31.SOUKO_CD = R31.SOUKO_CD AND ")
            sSqlstr.AppendLine(" FRI_R31.HIN_CD = R31.HIN_CD AND ")
            sSqlstr.AppendLine(" FRI_R31.LOT_RENBAN = R31.LOT_RENBAN AND ")
            sSqlstr.AppendLine(" FRI_R31.DATA_NO = R31.DATA_NO AND ")
            sSqlstr.AppendLine(" FRI_R31.DENKU_CD = R31.DENKU_CD AND ")
            ' As with the NSK join, both DEN_BNR_CD and DENKU_CD must match for a row to count
            ' toward the FRI totals.
            sSqlstr.AppendLine(" FRI_R31.DEN_BNR_CD = 'A' AND ")
            sSqlstr.AppendLine(" FRI_R31.DENKU_CD = 'A10' ")
            ' The product master supplies the rounding and weight-required flags. With a LEFT
            ' JOIN, a product missing from the master still returns its lots, with both flags 0.
            sSqlstr.AppendLine("LEFT JOIN M52_HIN AS HIN ON ")
            sSqlstr.AppendLine(" HIN.KAISYA_CD = R31.KAISYA_CD AND ")
            sSqlstr.AppendLine(" HIN.HIN_CD = R31.HIN_CD ")
            sSqlstr.AppendLine("WHERE ")
            ' Warehouse and product codes are trimmed and single quotes doubled before being
            ' placed inside the literal; the company code comes from gstrKaiCd.
            sSqlstr.AppendLine(" R31.SOUKO_CD = '" & PI_SoukoCd.Trim.Replace("'", "''") & "' AND ")
            sSqlstr.AppendLine(" R31.HIN_CD = '" & PI_HinCd.Trim.Replace("'", "''") & "' AND ")
            sSqlstr.AppendLine(" R31.KAISYA_CD = '" & gstrKaiCd & "' ")
            sSqlstr.AppendLine("GROUP BY ")
            ' The flags are grouped along with the lot serial because they are selected without an
            ' aggregate. They do not split lots as long as the product has one master row.
            sSqlstr.AppendLine(" R31.LOT_RENBAN, HIN.KNG_HSU_FL, HIN.JUR_HISSU_FL ")
            sSqlstr.AppendLine("ORDER BY ")
            ' Lots without an in-date ('' from ISNULL) sort first, then the rest in string order
            ' of the date; ties are broken by lot serial.
            sSqlstr.AppendLine(" LOT_IN_YMD, R31.LOT_RENBAN ")
            '********** SELECT文の生成 End ***********

            '********* SELECT文実行処理 Start **********
            dsList = New DataSet
            ' Com01Err.Inv maps to return 15 with no message. Any other non-zero result leaves
            ' iRet at -255 and sets a read-error message.
            Select Case gcnnMain.ExecuteAdapter(sSqlstr.ToString, dsList, "")
                Case Com01Def.Com01Err.Inv
                    iRet = 15                   '該当データがありません。
                    Exit Try
                Case Is <> 0
                    PO_ErrMsg = "倉庫商品累計の読み込みに失敗しました。"
                    Exit Try
            End Select
            '*********** SELECT文実行処理 End ***********

            '各行ループ
            For intCnt = 0 To dsList.Tables(0).Rows.Count - 1

                rowDt = dsList.Tables(0).Rows(intCnt)

                ' CType throws on a DBNull value, which would end the loop in the Catch. The
                ' ISNULL columns cannot be NULL; the MAX columns are NULL only if the ledger
                ' itself holds NULLs there.
                drLot.LOT_NO = CType(rowDt("LOT_NO"), String).Trim
                drLot.LOT_RENBAN = CType(rowDt.Item("LOT_RENBAN"), Integer)
                drLot.SELL_BY_YMD = CType(rowDt("SELL_BY_YMD"), String).Trim
                drLot.KIKAKU = CType(rowDt("KIKAKU"), String).Trim
                drLot.BIKOU = CType(rowDt.Item("BIKOU"), String).Trim
                drLot.BIKOU2 = CType(rowDt.Item("BIKOU2"), String).Trim
                drLot.TANI_NM = CType(rowDt.Item("TANI_NM"), String).Trim
                drLot.Jur_TANI_NM = CType(rowDt.Item("JUR_TANI_NM"), String).Trim
                drLot.LOT_IN_YMD = CType(rowDt("LOT_IN_YMD"), String).Trim
                ' LOT_GENTANKA is copied unrounded; only the per-weight cost below is rounded.
                drLot.LOT_GENTANKA = CType(rowDt("LOT_GENTANKA"), Decimal)

                '原価単価
                '0の場合、端数処理時にエラーが発生するのを防ぐ
                If CType(rowDt("LOT_GENTANKA_JUR"), Decimal) = 0 Then
                    drLot.LOT_GENTANKA_JYU = 0
                Else
                    ' COM07_RoundDecimal receives gKetaTANKA_SYOSU_CALC and the product's
                    ' KNG_HSU_FL; that flag is 0 when the product master row is missing.
                    drLot.LOT_GENTANKA_JYU = Com07.COM07_RoundDecimal(CType(rowDt("LOT_GENTANKA_JUR"), Decimal), gKetaTANKA_SYOSU_CALC, rowDt("KNG_HSU_FL"), True)
                End If
                drLot.JUR_HISSU_FL = CType(rowDt.Item("JUR_HISSU_FL"), Integer)

                ' Here the effective and actual pairs both start from the same net ledger totals.
                ' GetAllLotZaiko_JYU fills only the effective pair, so the two lists differ in
                ' which fields carry quantities.
                drLot.YukoSur = CType(rowDt("SUR"), Decimal)
                drLot.YukoJur = CType(rowDt("JUR"), Decimal)
                drLot.JituSur = CType(rowDt("SUR"), Decimal)
                drLot.JituJur = CType(rowDt("JUR"), Decimal)
                drLot.SirSur = CType(rowDt("SIR_SUR"), Decimal)
                drLot.SirJur = CType(rowDt("SIR_JUR"), Decimal)

                PO_LotLst.Add(drLot)

            Next intCnt
            ' Reached only when every row converted. If ExecuteAdapter returns 0 with no rows, the
            ' result is 0 and an empty list.
            iRet = 0

        Catch ex As Exception
            ' Frame 0 of a new StackTrace is this method, so the message appends the module type
            ' and method name to the exception text.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                      & sf.GetMethod().ReflectedType.ToString & vbCrLf _
                      & sf.GetMethod().Name
        Finally

            Try
                ' Disposal runs on every path, including Exit Try. Its own Try keeps a disposal
                ' error from replacing the return value or the message.
                If dsList IsNot Nothing Then
                    dsList.Dispose()
                    dsList = Nothing
                End If
            Catch ex As Exception

            End Try


        End Try

        Return iRet

    End Function
#End Region

#Region "ロット別在庫一覧表示(参照用)処理"
    ''' <summary>
    ''' ロット別在庫一覧表示(参照用)処理
    ''' </summary>
    ''' <param name="PI_OwnerForm">[IN]オーナーフォーム</param>
    ''' <param name="PI_LotZaikoArg">[IN]ロット別在庫一覧表示引数</param>
    ''' <param name="PO_SelLot">[Out]オーナー側に返す選択ロット情報</param>
    ''' <returns>C_OK:選択成功
    '''          C_CANCEL:キャンセル
    '''          C_RETRY:選択失敗
    ''' </returns>
    ''' <remarks>商品名0なら一覧は表示されない。</remarks>
    Function ShowSansyo(ByRef PI_OwnerForm As Form, _
                        ByVal PI_LotZaikoArg As gtypFK13LotZaikoArg,
                        ByRef PO_SelLot As gtypFK13SelLot,
                        Optional ByVal PI_GamenTitle As Integer = genmGamenTitle.Normal) As Integer

        ' Returns 0 and fills PO_SelLot when a lot was chosen, and 100 when the dialog closed
        ' without a selection. It returns -255 when the form reports Abort before display or an
        ' exception occurs; an exception is shown in a message box rather than passed back.
        Dim iRet As Integer = -255                                  '関数戻り値
        Dim strGMN_NM As String = ""
        Dim f13 As FRM_FK13_LOT = Nothing

        Try
            'クリア
            PO_SelLot.Initialize()

            '取得していた値をクリア
            With m_SansyoInfo
                ' Initialize replaces LotLst with a fresh list and sets IsSelected to False, so no
                ' selection from an earlier call survives; this method never sets IsSelected to
                ' True itself.
                .Initialize()

                '商品コード
                .HIN_CD = PI_LotZaikoArg.HIN_CD
                '商品名1
                .HIN_NM1 = PI_LotZaikoArg.HIN_NM1
                '商品名2
                .HIN_NM2 = PI_LotZaikoArg.HIN_NM2
                '倉庫コード
                .SOUKO_CD = PI_LotZaikoArg.SOUKO_CD
                '倉庫名
                .SOUKO_RM = PI_LotZaikoArg.SOUKO_RM
                '商品名0なら一覧は表示されない
                For i As Integer = 0 To PI_LotZaikoArg.LotLst.Count - 1
                    ' Items are copied into the new list instead of assigning the reference, so
                    ' m_SansyoInfo.LotLst is a separate list from the caller's. A Nothing LotLst
                    ' throws here and is reported through the Catch.
                    .LotLst.Add(PI_LotZaikoArg.LotLst(i))
                Next i
                '一覧合計
                .Total = PI_LotZaikoArg.Total
                'ロット選択可否
                .CanSelect = PI_LotZaikoArg.CanSelect
                '選択ロット初期値
                .InitSel_LOT_RENBAN = PI_LotZaikoArg.InitSel_LOT_RENBAN

            End With

            ' The form is created only after m_SansyoInfo is filled, so anything the form reads
            ' from that field while it is being constructed sees this call's data.
            f13 = New FRM_FK13_LOT
            '画面表示中に中断を判定する
            If f13.DialogResult = DialogResult.Abort Then
                ' When the freshly constructed form already reports Abort, the dialog is never
                ' shown and the method returns -255 without a message.
                Exit Try
            End If

            '画面タイトル(規格)
            If PI_GamenTitle = genmGamenTitle.Normal Then
                ' Normal and UriHen get their own titles; Kako and any other integer fall through
                ' to the past-reference title.
                f13.Text = C_GAMEN_NAME_NORMAL
            ElseIf PI_GamenTitle = genmGamenTitle.UriHen Then
                f13.Text = C_GAMEN_NAME_URIHEN
            Else
                f13.Text = C_GAMEN_NAME_KAKO
            End If

            ' The dialog is modal, so control returns here only after it closes.
            f13.ShowDialog(PI_OwnerForm)

            '破棄
            f13.Dispose()
            ' Setting f13 to Nothing after disposal keeps the Finally block from disposing it a
            ' second time.
            f13 = Nothing

            'オーナー側に戻す必須項目セット
            If m_SansyoInfo.IsSelected Then
                ' The selection is read from the shared field after the dialog closes. Because
                ' this method left IsSelected False, a True value here comes from code the form
                ' ran.
                PO_SelLot = m_SansyoInfo.SelLot
                iRet = 0
            Else
                ' 100 covers any close where IsSelected stayed False.
                iRet = 100
            End If

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            ' The error text is stored rather than shown here, so the form is disposed in Finally
            ' before the message box appears; iRet stays -255.
            strGMN_NM = ex.Message & vbCrLf & vbCrLf _
                     & sf.GetMethod().ReflectedType.ToString & vbCrLf _
                     & sf.GetMethod().Name

        Finally
            If f13 IsNot Nothing Then
                Try
                    f13.Dispose()
                    f13 = Nothing
                Catch ex2 As Exception

                End Try
            End If
            '失敗している場合エラーメッセージを表示
            If strGMN_NM <> "" Then
                ' strGMN_NM is non-empty only after the Catch ran, so the box appears only after
                ' an exception.
                MessageBox.Show(strGMN_NM, C_MODULE_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        ' Assigning to the function name returns iRet after Finally has run.
        ShowSansyo = iRet

    End Function
#End Region

#Region "ロット別在庫一覧データ取得(受注データからの未出荷累積)"
    ''' <summary>
    ''' ロット別在庫一覧データ取得(受注データからの未出荷累積)
    ''' </summary>
    ''' <param name="PI_SoukoCd">[IN]倉庫コード</param>
    ''' <param name="PI_HinCd">[IN]商品コード</param>
    ''' <param name="PO_LotLst_Jyu">[OUT]受注ロット明細一覧</param>
    ''' <param name="PO_ErrMsg">[OUT]エラー発生時のエラーメッセージ</param>
    ''' <param name="PI_JDataNo_relay">[IN]表示中の受注データNO(省略可能)　商品の未出荷数累計は受注データNoで絞込。</param>
    ''' <returns>C_OK:取得成功
    '''          C_ERR_NOTEXIST:該当データ無し
    '''          C_ERROR:取得失敗
    ''' </returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Function GetAllLotZaiko_JYU(ByVal PI_SoukoCd As String, ByVal PI_HinCd As String, _
                                ByRef PO_LotLst_Jyu As List(Of gtypFK13LotMeisai), ByRef PO_ErrMsg As String, _
                                Optional PI_JDataNo_relay As String = "") As Integer

        ' Sums, per lot serial, the quantity and weight not yet shipped on order lines for this
        ' warehouse and product, optionally leaving out the orders listed in PI_JDataNo_relay.
        ' Return codes follow GetAllLotZaiko.
        Dim iRet As Integer = -255                                  '関数戻り値
        Dim sSqlstr As New StringBuilder
        Dim dsList As DataSet = Nothing
        Dim drLot As gtypFK13LotMeisai = Nothing
        Dim rowDt As DataRow
        Dim intCnt As Integer

        Try
            ' Unlike GetAllLotZaiko, this method does not clear the output list, so its rows are
            ' appended to whatever the caller passes in.
            PO_ErrMsg = ""

            '********** SELECT文の生成 Start **********
            sSqlstr.Length = 0
            '###1     ロット指定の受注

            sSqlstr.AppendLine("SELECT ")
            sSqlstr.AppendLine(" JB.LOT_RENBAN, ")
            sSqlstr.AppendLine(" IsNull(SUM(JB.SUR_MISYUKKA), 0) AS SUR, ")
            sSqlstr.AppendLine(" IsNull(SUM(JB.JUR_MISYUKKA), 0) AS JUR ")
            sSqlstr.AppendLine("FROM")
            sSqlstr.AppendLine("(SELECT ")
            sSqlstr.AppendLine(" D07.LOT_RENBAN, ")
            ' For each order line, SYUKKA_FL selects the unshipped amount. With 10 ordered and 4
            ' shipped, flag 1 gives 0, flag 2 gives 10 − 4 = 6, and any other value, including
            ' NULL, gives the full 10.
            sSqlstr.AppendLine(" (CASE D07.SYUKKA_FL ")
            sSqlstr.AppendLine("       WHEN " & 1 & " THEN 0 ")
            sSqlstr.AppendLine("       WHEN " & 2 & " THEN IsNull(D07.SUR, 0) - IsNull(D08.URI_SUR, 0) ")  '一部出荷の場合はまだ出荷してない分をカウント
            sSqlstr.AppendLine("       ELSE IsNull(D07.SUR, 0) ")
            sSqlstr.AppendLine("  END) AS SUR_MISYUKKA, ")

            sSqlstr.AppendLine(" (CASE D07.SYUKKA_FL ")
            sSqlstr.AppendLine("       WHEN " & 1 & " THEN 0 ")                                        '全て出荷している場合は０
            sSqlstr.AppendLine("       WHEN " & 2 & " THEN IsNull(D07.JUR, 0) - IsNull(D08.URI_JUR, 0) ")  '一部出荷の場合はまだ出荷してない分をカウント
            sSqlstr.AppendLine("       ELSE IsNull(D07.JUR, 0) ")                                                                          '出荷数の指定が無い場合はそのまま
            sSqlstr.AppendLine("  END) AS JUR_MISYUKKA ")

            sSqlstr.AppendLine(" FROM ")
            sSqlstr.AppendLine("  D07_JYU_BD AS D07 ")
            sSqlstr.AppendLine(" LEFT JOIN ")
            ' Shipments are pre-summed per company, order and line, so each order line joins to at
            ' most one row and is not multiplied by its number of shipments.
            sSqlstr.AppendLine("  (SELECT ")
            sSqlstr.AppendLine("    JDATA_NO, ")
            sSqlstr.AppendLine("    JMEI_SEQ, ")
            sSqlstr.AppendLine("    KAISYA_CD, ")
            sSqlstr.AppendLine("    SUM(URI_SUR) AS URI_SUR, ")
            sSqlstr.AppendLine("    SUM(URI_JUR) AS URI_JUR ")
            sSqlstr.AppendLine("   FROM D08_JYU_SYUKKA ")
            sSqlstr.AppendLine("   GROUP BY KAISYA_CD, JDATA_NO, JMEI_SEQ ")
            sSqlstr.AppendLine("  ) AS D08 ON ")
            sSqlstr.AppendLine("  D08.JDATA_NO = D07.JDATA_NO AND ")
            sSqlstr.AppendLine("  D08.JMEI_SEQ = D07.JMEI_SEQ AND ")
            ' The company filter compares the subquery's company with gstrKaiCd rather than with
            ' D07's column; D07 is limited to the same company in WHERE.
            sSqlstr.AppendLine("  D08.KAISYA_CD = '" & gstrKaiCd & "' ")
            sSqlstr.AppendLine(" WHERE ")
            sSqlstr.AppendLine("  D07.SOUKO_CD = '" & PI_SoukoCd.Trim.Replace("'", "''") & "' AND ")
            sSqlstr.AppendLine("  D07.HIN_CD = '" & PI_HinCd.Trim.Replace("'", "''") & "' AND ")

            '表示中の受注NOを除外
            If PI_JDataNo_relay <> "" Then
                ' ToJDataNoList rebuilds the comma list as integers, so ' 12, 15' becomes 12,15
                ' inside NOT IN. A non-numeric piece throws, and the method returns -255 with the
                ' exception text.
                sSqlstr.AppendLine("  D07.JDATA_NO NOT IN (" & ToJDataNoList(PI_JDataNo_relay) & ") AND ")
            End If

            ' Lines whose lot serial is 0 are excluded, so only lot-assigned orders count.
            sSqlstr.AppendLine("  D07.LOT_RENBAN <> 0 AND ")
            sSqlstr.AppendLine("  D07.KAISYA_CD = '" & gstrKaiCd & "' ")

            sSqlstr.AppendLine(") AS JB ")

            ' Grouping by serial alone totals every unshipped line of a lot across orders; IsNull
            ' keeps each sum at 0 instead of NULL.
            sSqlstr.AppendLine("GROUP BY ")
            sSqlstr.AppendLine(" JB.LOT_RENBAN ")
            sSqlstr.AppendLine("ORDER BY ")
            sSqlstr.AppendLine(" JB.LOT_RENBAN ")
            '********** SELECT文の生成 End ***********

            '********* SELECT文実行処理 Start **********
            dsList = New DataSet
            Select Case gcnnMain.ExecuteAdapter(sSqlstr.ToString, dsList, "")
                Case Com01Def.Com01Err.Inv
                    iRet = 15                   '該当データがありません。
                    Exit Try
                Case Is <> 0
                    PO_ErrMsg = "受注データの読み込みに失敗しました。"
                    Exit Try
            End Select
            '*********** SELECT文実行処理 End ***********

            '各行ループ
            For intCnt = 0 To dsList.Tables(0).Rows.Count - 1

                rowDt = dsList.Tables(0).Rows(intCnt)

                ' Only the serial and the effective pair carry data. Every descriptive and actual
                ' field is blanked, so no value from an earlier row carries into the copy.
                drLot.LOT_NO = ""
                drLot.LOT_RENBAN = CType(rowDt.Item("LOT_RENBAN"), Integer)
                drLot.SELL_BY_YMD = ""
                drLot.KIKAKU = ""
                drLot.BIKOU = ""
                drLot.BIKOU2 = ""
                drLot.TANI_NM = ""
                drLot.Jur_TANI_NM = ""
                drLot.LOT_IN_YMD = ""
                drLot.LOT_GENTANKA = 0
                drLot.LOT_GENTANKA_JYU = 0
                drLot.JUR_HISSU_FL = 0
                drLot.YukoSur = CType(rowDt("SUR"), Decimal)
                drLot.YukoJur = CType(rowDt("JUR"), Decimal)
                drLot.JituSur = 0
                drLot.JituJur = 0
                drLot.SirSur = 0
                drLot.SirJur = 0
                'リストに追加
                PO_LotLst_Jyu.Add(drLot)

            Next intCnt
            iRet = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                      & sf.GetMethod().ReflectedType.ToString & vbCrLf _
                      & sf.GetMethod().Name
        Finally
            Try
                If dsList IsNot Nothing Then
                    dsList.Dispose()
                    dsList = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try
        Return iRet
    End Function
#End Region

#Region "ロット別在庫一覧データ取得(受注残)"
    ''' <summary>
    ''' ロット別在庫一覧データ取得(受注残)
    ''' </summary>
    ''' <param name="PI_UriDataNo">[IN]指定売上データNo(売上入力時の過数チェック時以外0)</param>
    ''' <param name="PI_JDataNo_relay">[IN]表示中の受注データ(受注残の有無を見る)</param>
    ''' <param name="PO_LotLst_JyuZan">[OUT]受注残ロット情報</param>
    ''' <param name="PO_ErrMsg">[OUT]エラー発生時のエラーメッセージ</param>
    ''' <returns>C_OK:取得成功
    '''          C_ERR_NOTEXIST:該当データ無し
    '''          C_ERROR:取得失敗
    ''' </returns>
    ''' <history>
    ''' </history>
    Function GetAllLotZaiko_JyuZan(ByVal PI_UriDataNo As Integer, ByVal PI_JDataNo_relay As String, _
                                   ByRef PO_LotLst_JyuZan As List(Of gtypFK13LotJuyZan), _
                                   ByRef PO_ErrMsg As String) As Integer

        ' Lists the remaining balance of each lot-assigned order line as ordered minus shipped,
        ' one row per order, line, lot serial and lot number. Unlike GetAllLotZaiko_JYU, it
        ' ignores SYUKKA_FL, warehouse and product and filters only by the orders given. A
        ' non-zero PI_UriDataNo leaves that sale's shipments out of the shipped total.
        Dim iRet As Integer = -255                                  '関数戻り値
        Dim sSqlstr As New StringBuilder
        Dim dsList As DataSet = Nothing
        Dim drLotJyuZan As gtypFK13LotJuyZan = Nothing
        Dim rowDt As DataRow
        Dim intCnt As Integer

        Try
            PO_ErrMsg = ""

            '********** SELECT文の生成 Start **********
            sSqlstr.Length = 0

            '合計で登録された分とそれぞれの売上に分かれて計上されている場合、両方あるので合計してから、売上済の分を差引く


            sSqlstr.AppendLine("SELECT ")
            sSqlstr.AppendLine(" JB.JDATA_NO, ")
            sSqlstr.AppendLine(" JB.JMEI_SEQ, ")
            sSqlstr.AppendLine(" JB.LOT_NO, ")
            sSqlstr.AppendLine(" JB.LOT_RENBAN, ")
            sSqlstr.AppendLine(" SUM(JB.SUR_MISYUKKA) AS SUR, ")
            sSqlstr.AppendLine(" SUM(JB.JUR_MISYUKKA) AS JUR ")
            sSqlstr.AppendLine("FROM")
            sSqlstr.AppendLine("(SELECT ")
            sSqlstr.AppendLine(" D07.*, ")
            ' NULLs count as 0 on both sides. With 10 ordered, 4 shipped by another sale and 3 by
            ' sale PI_UriDataNo, the remainder is 10 − 4 = 6 when that sale is excluded and 10 − 7
            ' = 3 when PI_UriDataNo is 0. A result can be negative if more was shipped than
            ' ordered.
            sSqlstr.AppendLine("  (IsNull(D07.SUR, 0) - IsNull(D08.URI_SUR, 0)) AS SUR_MISYUKKA, ")
            sSqlstr.AppendLine("  (IsNull(D07.JUR, 0) - IsNull(D08.URI_JUR, 0)) AS JUR_MISYUKKA ")
            sSqlstr.AppendLine(" FROM ")
            sSqlstr.AppendLine("  D07_JYU_BD AS D07 ")
            sSqlstr.AppendLine(" LEFT JOIN  ")
            '売上の過数
            sSqlstr.AppendLine("   (SELECT ")
            sSqlstr.AppendLine("     KAISYA_CD, ")
            sSqlstr.AppendLine("     JDATA_NO, ")
            sSqlstr.AppendLine("     JMEI_SEQ, ")
            sSqlstr.AppendLine("     SUM(URI_SUR) AS URI_SUR, ")
            sSqlstr.AppendLine("     SUM(URI_JUR) AS URI_JUR ")
            sSqlstr.AppendLine("    FROM D08_JYU_SYUKKA ")

            ' PI_UriDataNo is an Integer, so concatenating it yields only digits and an optional
            ' minus sign.
            If PI_UriDataNo <> 0 Then
                sSqlstr.AppendLine(" WHERE URI_DATA_NO <> " & PI_UriDataNo & " ")
            End If

            sSqlstr.AppendLine("    GROUP BY ")
            sSqlstr.AppendLine("     KAISYA_CD, JDATA_NO, JMEI_SEQ ")

            sSqlstr.AppendLine("   ) AS D08 ON ")
            sSqlstr.AppendLine("  D08.JDATA_NO = D07.JDATA_NO AND ")
            sSqlstr.AppendLine("  D08.JMEI_SEQ = D07.JMEI_SEQ AND ")
            sSqlstr.AppendLine("  D08.KAISYA_CD = '" & gstrKaiCd & "' ")
            sSqlstr.AppendLine(" WHERE ")

            ' With an empty PI_JDataNo_relay no order filter is added, and every lot-assigned
            ' order line of the company is returned.
            If PI_JDataNo_relay <> "" Then
                sSqlstr.AppendLine("  D07.JDATA_NO IN (" & ToJDataNoList(PI_JDataNo_relay) & ") AND ")
            End If

            sSqlstr.AppendLine("  D07.LOT_RENBAN <> 0 AND ")
            sSqlstr.AppendLine("  D07.KAISYA_CD = '" & gstrKaiCd & "' ")

            sSqlstr.AppendLine(") AS JB ")

            sSqlstr.AppendLine("GROUP BY ")
            ' LOT_NO is grouped too because it is selected unaggregated; ordering by order and
            ' line keeps each order's lines together.
            sSqlstr.AppendLine(" JB.JDATA_NO, JB.JMEI_SEQ ,JB.LOT_RENBAN ,JB.LOT_NO ")
            sSqlstr.AppendLine("ORDER BY ")
            sSqlstr.AppendLine(" JB.JDATA_NO, JB.JMEI_SEQ ")
            '********** SELECT文の生成 End ***********

            '********* SELECT文実行処理 Start **********
            dsList = New DataSet
            Select Case gcnnMain.ExecuteAdapter(sSqlstr.ToString, dsList, "")
                Case Com01Def.Com01Err.Inv
                    iRet = 15                   '該当データがありません。
                    Exit Try
                Case Is <> 0
                    PO_ErrMsg = "受注残算出用データの読み込みに失敗しました。"
                    Exit Try
            End Select
            '*********** SELECT文実行処理 End ***********

            '各行ループ
            For intCnt = 0 To dsList.Tables(0).Rows.Count - 1

                rowDt = dsList.Tables(0).Rows(intCnt)

                drLotJyuZan.JDataNo = CType(rowDt("JDATA_NO"), Integer)
                drLotJyuZan.JMeiSeq = CType(rowDt("JMEI_SEQ"), Integer)
                ' The lot number comes from the order line through CType, so a NULL there throws
                ' into the Catch and the call returns -255.
                drLotJyuZan.LotNo = CType(rowDt("LOT_NO"), String).Trim
                drLotJyuZan.Lot_Renban = CType(rowDt.Item("LOT_RENBAN"), Integer)
                drLotJyuZan.Sur = CType(rowDt.Item("SUR"), Decimal)
                drLotJyuZan.Jur = CType(rowDt.Item("JUR"), Decimal)
                'リストに追加
                PO_LotLst_JyuZan.Add(drLotJyuZan)

            Next intCnt
            iRet = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
                      & sf.GetMethod().ReflectedType.ToString & vbCrLf _
                      & sf.GetMethod().Name
        Finally
            Try
                If dsList IsNot Nothing Then
                    dsList.Dispose()
                    dsList = Nothing
                End If
            Catch ex As Exception
            End Try
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' カンマ区切りの受注データNOを数値として組み立て直す
    ''' </summary>
    Private Function ToJDataNoList(ByVal PI_List As String) As String
        ' Each comma-separated piece is trimmed, parsed with the invariant culture and printed
        ' back as a plain integer, so only digits and signs reach the SQL; ' 007,12' becomes
        ' '7,12'. An empty piece, as after a trailing comma, or any other non-integer throws
        ' FormatException, and a value outside Integer range throws OverflowException. Both
        ' callers catch these.
        Dim nums As New List(Of String)
        For Each s As String In PI_List.Split(","c)
            nums.Add(Integer.Parse(s.Trim(), System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture))
        Next
        Return String.Join(",", nums)
    End Function
#End Region

#Region "ロット別在庫一覧情報"
    ''' <summary>
    ''' ロット別在庫一覧情報
    ''' </summary>
    ''' <remarks></remarks>
    Structure gtypFK13LotMeisai
        ''' <summary>LOT_NO</summary>
        Dim LOT_NO As String
        ''' <summary>ロット連番</summary>
        Dim LOT_RENBAN As Integer
        ''' <summary>賞味期限</summary>
        Dim SELL_BY_YMD As String
        ''' <summary>規格</summary>
        Dim KIKAKU As String
        ''' <summary>備考</summary>
        Dim BIKOU As String
        ''' <summary>備考</summary>
        Dim BIKOU2 As String
        ''' <summary>単位</summary>
        Dim TANI_NM As String
        ''' <summary>重量単位</summary>
        Dim Jur_TANI_NM As String
        ''' <summary>ケース単位</summary>
        Dim CASE_TANI_NM As String
        ''' <summary>最終仕入日(欄に表示するだけ)</summary>
        Dim LOT_IN_YMD As String
        ''' <summary>最終仕入単価(欄に表示するだけ)</summary>
        Dim LOT_GENTANKA As Decimal
        ''' <summary>原価単価/重量(「原価単価/重量」単価計算に使用)</summary>
        Dim LOT_GENTANKA_JYU As Decimal
        ''' <summary>重量必須区分(「原価単価/重量」単価計算に使用)</summary>
        Dim JUR_HISSU_FL As Integer
        ''' <summary>有効数(２段目一覧の有効数)</summary>
        Dim YukoSur As Decimal
        ''' <summary>有効重量(２段目一覧の有効重量)</summary>
        Dim YukoJur As Decimal
        ''' <summary>実在数(１段目一覧の実在数)</summary>
        Dim JituSur As Decimal
        ''' <summary>実在重量(１段目一覧の実在重量)</summary>
        Dim JituJur As Decimal
        ''' <summary>仕入数(１段目一覧の仕入数)</summary>
        Dim SirSur As Decimal
        ''' <summary>仕入重量(１段目一覧の仕入重量)</summary>
        Dim SirJur As Decimal

        ''' <summary>
        ''' クリア
        ''' </summary>
        Public Sub Initialize()
            LOT_NO = ""
            LOT_RENBAN = 0
            SELL_BY_YMD = ""
            KIKAKU = ""
            BIKOU = ""
            BIKOU2 = ""
            TANI_NM = ""
            Jur_TANI_NM = ""
            LOT_IN_YMD = ""
            LOT_GENTANKA = 0
            LOT_GENTANKA_JYU = 0
            JUR_HISSU_FL = 0
            YukoSur = 0
            YukoJur = 0
            JituSur = 0
            JituJur = 0
            SirSur = 0
            SirJur = 0
        End Sub
    End Structure
#End Region

#Region "受注残ロットデータ取得"
    ''' <summary>
    ''' 受注残ロットデータ取得
    ''' </summary>
    ''' <remarks></remarks>
    Structure gtypFK13LotJuyZan
        ''' <summary>
        ''' Filled only by GetAllLotZaiko_JyuZan; Sur and Jur hold the ordered-minus-shipped balance
        ''' for one order line and lot.
        ''' </summary>
        Dim JDataNo As Integer
        Dim JMeiSeq As Integer
        Dim LotNo As String
        Dim Lot_Renban As Integer
        Dim Sur As Decimal
        Dim Jur As Decimal

        Sub initialize()
            JDataNo = 0
            JMeiSeq = 0
            LotNo = ""
            Lot_Renban = 0
            Sur = 0
            Jur = 0
        End Sub
    End Structure
#End Region

#Region "ロット別在庫一覧 一覧合計"
    ''' <summary>
    ''' ロット別在庫一覧 一覧合計
    ''' </summary>
    ''' <remarks></remarks>
    Structure gtypFK13LotTotal
        ''' <summary>有効数量</summary>
        Dim YukoSur As Decimal
        ''' <summary>有効重量</summary>
        Dim YukoJur As Decimal
        ''' <summary>実在数量</summary>
        Dim JituSur As Decimal
        ''' <summary>実在重量</summary>
        Dim JituJur As Decimal

        ''' <summary>
        ''' クリア
        ''' </summary>
        Public Sub Initialize()
            ' The totals reach this module already computed, through gtypFK13LotZaikoArg.Total;
            ' nothing here sums them.
            YukoSur = 0
            YukoJur = 0
            JituSur = 0
            JituJur = 0
        End Sub
    End Structure
#End Region

#Region "ロット別在庫一覧表示引数"
    ''' <summary>
    ''' ロット別在庫一覧表示引数
    ''' </summary>
    ''' <remarks></remarks>
    Structure gtypFK13LotZaikoArg
        ''' <summary>商品コード</summary>
        Dim HIN_CD As String
        ''' <summary>商品名1</summary>
        Dim HIN_NM1 As String
        ''' <summary>商品名2</summary>
        Dim HIN_NM2 As String
        ''' <summary>倉庫コード</summary>
        Dim SOUKO_CD As String
        ''' <summary>倉庫名</summary>
        Dim SOUKO_RM As String
        ''' <summary>商品名0なら一覧は表示されない</summary>
        Dim LotLst As List(Of gtypFK13LotMeisai)
        ''' <summary>一覧合計</summary>
        Dim Total As gtypFK13LotTotal
        ''' <summary>ロット選択可否</summary>
        Dim CanSelect As Boolean
        ''' <summary>選択ロット初期値</summary>
        Dim InitSel_LOT_RENBAN As Integer

        ''' <summary>
        ''' クリア
        ''' </summary>
        Public Sub Initialize()
            ' A List field in a Structure starts as Nothing, so Initialize must run before a
            ' caller adds lots to LotLst. It assigns a new list rather than clearing the old one,
            ' so anyone else holding the previous list keeps its contents.
            HIN_CD = ""
            HIN_NM1 = ""
            HIN_NM2 = ""
            SOUKO_CD = ""
            SOUKO_RM = ""
            '商品名0なら一覧は表示されない
            LotLst = New List(Of gtypFK13LotMeisai)
            LotLst.Clear()
            '一覧合計
            Total.Initialize()
            CanSelect = False
            InitSel_LOT_RENBAN = 0
        End Sub
    End Structure
#End Region

#Region "ロット別在庫一覧Return値(ロット別在庫一覧の選択ロットの内容をそのまま返します。)"
    ''' <summary>
    ''' ロット別在庫一覧Return値(ロット別在庫一覧の選択ロットの内容をそのまま返します。)
    ''' </summary>
    ''' <remarks></remarks>
    Structure gtypFK13SelLot
        ''' <summary>LOT_NO</summary>
        Dim LOT_NO As String
        ''' <summary>ロット連番</summary>
        Dim LOT_RENBAN As Integer
        ''' <summary>賞味期限</summary>
        Dim SELL_BY_YMD As String
        ''' <summary>規格</summary>
        Dim KIKAKU As String
        ''' <summary>備考</summary>
        Dim BIKOU As String
        ''' <summary>備考</summary>
        Dim BIKOU2 As String
        ''' <summary>単位</summary>
        Dim TANI_NM As String
        ''' <summary>重量単位</summary>
        Dim Jur_TANI_NM As String
        ''' <summary>最終仕入日(欄に表示するだけ)</summary>
        Dim LOT_IN_YMD As String
        ''' <summary>最終仕入単価(欄に表示するだけ)</summary>
        Dim LOT_GENTANKA As Decimal
        ''' <summary>原価単価/重量(「原価単価/重量」単価計算に使用)</summary>
        Dim LOT_GENTANKA_JYU As Decimal
        ''' <summary>重量必須区分(「原価単価/重量」単価計算に使用)</summary>
        Dim JUR_HISSU_FL As Integer
        ''' <summary>仕入数</summary>
        Dim LOT_SIR_JUR As Decimal
        ''' <summary>数量</summary>
        Dim LOT_SIR_SUR As Decimal
        ''' <summary>仕入単価</summary>
        Dim LOT_SIR_AvJUR As Decimal

        ''' <summary>
        ''' クリア
        ''' </summary>
        Public Sub Initialize()
            ' ShowSansyo hands SelLot back as a whole, so every field here reaches the caller
            ' exactly as the dialog left it.
            LOT_NO = ""
            LOT_RENBAN = 0
            SELL_BY_YMD = ""
            KIKAKU = ""
            BIKOU = ""
            BIKOU2 = ""
            TANI_NM = ""
            Jur_TANI_NM = ""
            LOT_IN_YMD = ""
            LOT_GENTANKA = 0
            LOT_GENTANKA_JYU = 0
            JUR_HISSU_FL = 0
            LOT_SIR_JUR = 0
            LOT_SIR_SUR = 0
            LOT_SIR_AvJUR = 0
        End Sub
    End Structure
#End Region

    '過去参照からの戻りのために必要なすべての情報
    Structure gtypFK13LotInfo
        '商品コード
        Dim HIN_CD As String
        '商品名1
        Dim HIN_NM1 As String
        '商品名2
        Dim HIN_NM2 As String
        '倉庫コード
        Dim SOUKO_CD As String
        '倉庫名
        Dim SOUKO_RM As String
        '商品名0なら一覧は表示されない
        Dim LotLst As List(Of gtypFK13LotMeisai)
        '一覧合計
        Dim Total As gtypFK13LotTotal
        'ロット選択可否
        Dim CanSelect As Boolean
        '選択ロット初期値
        Dim InitSel_LOT_RENBAN As Integer


        '選択したロットがあるか
        Dim IsSelected As Boolean
        '選択した内容
        Dim SelLot As gtypFK13SelLot


        ''' <summary>
        ''' クリア
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Initialize()

            ' Runs at the start of every ShowSansyo call, so a fresh list and a cleared selection
            ' are in place before the dialog opens.
            HIN_CD = ""
            HIN_NM1 = ""
            HIN_NM2 = ""
            SOUKO_CD = ""
            SOUKO_RM = ""
            '商品名0なら一覧は表示されない
            LotLst = New List(Of gtypFK13LotMeisai)
            LotLst.Clear()
            '一覧合計
            Total.Initialize()
            CanSelect = False
            InitSel_LOT_RENBAN = 0


            ' IsSelected False together with a blank SelLot is the state that ShowSansyo treats as
            ' no selection, returning 100.
            IsSelected = False
            SelLot.Initialize()

        End Sub


    End Structure

    ''' <summary>
    ''' Passed as PI_GamenTitle to choose the window title. Since that parameter is an Integer,
    ''' values outside the enum are accepted and get the Kako title.
    ''' </summary>
    Enum genmGamenTitle

        '通常
        Normal = 0
        '売上返却用
        UriHen = 1
        '過去参照用
        Kako = 2

    End Enum

End Module

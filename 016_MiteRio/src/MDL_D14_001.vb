' Recalculates stored cost figures in bulk for a date range. RecalcUriageGenka rewrites the cost
' unit price and cost amounts on sales detail lines, and RecalcNskKin rewrites unit prices and
' amounts on stock in/out detail lines; each picks a lot price or a latest-purchase price
' according to the product's method. Each routine builds one joined SELECT from gtypSijiJoken and
' walks the rows ordered by slip. It collects only the lines whose values change into a per-slip
' structure, and flushes that slip whenever DATA_NO changes and once more after the loop. A flush
' re-reads the slip through g_clsUri or g_clsNsk, overlays the new values by MEI_SEQ, writes the
' slip back and appends before/after lines to a text log. A progress form with a cancel button is
' polled after every row.
Imports MiteRio.Com01Def
Imports MiteRio.FKDef

Module MDL_D14_001

    '------------------------------------------------------------------------------------
    ' フォルダ/モジュール名      : 20_CmnMD/MDL_D14_001.vb
    ' ファイル名                 : MDL_D14_001.vb
    ' 処理概要                   : 出入庫データ（D41_NYUSYU_***）を操作する処理
    ' 作成日                     : 2013.07.04
    ' 更新履歴                   :                                  最終更新日 2013.07.04
    '------------------------------------------------------------------------------------

    '------------------------------------------------------------------------------------
    ' ========  逐次処理用 変数定義  ========
    '------------------------------------------------------------------------------------
    Public g_clsUri As CLS_D11_Uri
    ''' <summary>
    ''' g_clsUri and g_clsNsk are read by UpdateUriData and UpdateNskData but are not assigned
    ''' anywhere in this module. The caller must set them before RecalcUriageGenka or RecalcNskKin
    ''' reaches its first flush, otherwise the GetOneDenpyo call fails and the run ends with -255.
    ''' </summary>
    Public g_clsNsk As CLS_D41_Nsk

    '------------------------------------------------------------------------------------
    ' ========  逐次処理用 定数定義   ========
    '------------------------------------------------------------------------------------
    ' ＜ 共通 ＞
    Private Const C_NOTICE_RECALC_GENKA As String = "売上原価の再計算"
    ''' <summary>
    ''' Each of these texts is passed to FRM_COM09_001 as the only element of its step-name array:
    ''' the cost text by RecalcUriageGenka and this one by RecalcNskKin.
    ''' </summary>
    Private Const C_NOTICE_RECALC_NSK_TANKA As String = "出庫金額の再計算"


    '------------------------------------------------------------------------------------
    ' ========  処理用 構造体定義  ========
    '------------------------------------------------------------------------------------
    ' --------------------------------------------
    '   画面指示条件
    ' --------------------------------------------
    Public Structure gtypSijiJoken
        ''' <summary>
        ''' JIGYOSYO_CD is optional. When it trims to blank, both query builders leave out the
        ''' JIGYOU_CD condition, so every business unit of the company is read. It must not be
        ''' Nothing, because the builders call Trim on it after escaping.
        ''' </summary>
        Public JIGYOSYO_CD As String            ' 事業所ｺｰﾄﾞ
        Public HIN_CD As String                 ' 商品ｺｰﾄﾞ
        ''' <summary>
        ''' The two dates are pasted into the SQL and compared as text with &gt;= and &lt;= against
        ''' DEN_YMD. Both bounds are therefore inclusive, and they only select correctly when
        ''' written in the same layout as the stored column.
        ''' </summary>
        Public DEN_YMD_Fr As String             ' 伝票日付（From）
        Public DEN_YMD_To As String             ' 伝票日付（To）

        ' 初期化
        Public Sub Initialize()
            ' Resetting to empty strings rather than leaving Nothing lets the query builders call
            ' Trim safely on JIGYOSYO_CD; with a blank code no business-unit filter is added.
            Me.JIGYOSYO_CD = ""
            Me.HIN_CD = ""
            Me.DEN_YMD_Fr = ""
            Me.DEN_YMD_To = ""
        End Sub
    End Structure


#Region "売上原価の再計算（元_F_CostKousin.vb を改造）"

    ''' <summary>
    ''' Working copy of one sales detail row joined with the product master, the warehouse-item lot
    ''' row and the latest purchase line. RecalcUriageGenka edits GENTANKA, GEN_ZEIOFF_MOTO and
    ''' GEN_ZEIOFF in place and keeps every other field as read.
    ''' </summary>
    Private Structure typUriBd
        '--------------------------------------------------- DB項目(D12_URI_BD)
        Dim MEI_SEQ As Integer                  ' 明細SEQ
        Dim LINE_NO As Integer                  ' 行No
        Dim DENKU_CD As String                  ' 伝区
        Dim SOUKO_CD As String                  ' 倉庫ｺｰﾄﾞ
        Dim HIN_CD As String                    ' 商品ｺｰﾄﾞ
        Dim ZEIRIT As Integer                   ' 税率
        Dim G_TANKA_FL As String                ' 原単価ﾌﾗｸﾞ
        Dim TANKA_FL As String                  ' 単価ﾌﾗｸﾞ
        Dim IRI_SUR As Decimal                  ' 入数
        Dim SUR As Decimal                      ' 数量
        Dim JUR As Decimal                      ' 重量
        Dim GENTANKA As Decimal                 ' 原単価
        Dim GEN_ZEIOFF_MOTO As Decimal          ' 原税抜き（元値）
        Dim GEN_ZEIOFF As Decimal               ' 原税抜き
        Dim HAIFU_KIN As Decimal                ' 配賦金額
        ''' <summary>
        ''' RecalcUriageGenka recalculates a line only when this is 0. Lines with any other value
        ''' are read but never added to the slip's Bd list, so they are neither updated nor logged.
        ''' </summary>
        Dim UGSF_FL As Integer                  ' 売上原価作成不要フラグ (0:要 1:不要)
        ''' <summary>
        ''' GENTANKA_Old and GEN_ZEIOFF_MOTO_Old are filled from the same columns as GENTANKA and
        ''' GEN_ZEIOFF_MOTO and are never changed afterwards. The log can therefore print the value
        ''' before and after recalculation side by side.
        ''' </summary>
        Dim GENTANKA_Old As Decimal
        Dim GEN_ZEIOFF_MOTO_Old As Decimal
        ' --------------------------------------------------- DB項目(M52_HIN)
        Dim M52_GENKA_HOU As genmGenkaHou       ' 商品マスタ.原価計算方法F （1:数量 総平均単価/重量 総平均単価）
        ' --------------------------------------------------- DB項目(R31_SOUKO_HIN)
        Dim ST_ST_KAZN_YMD As String            ' 倉庫品.ST_計算日 繰越行からの計算
        ''' <summary>
        ''' The ST_ST_KAZN_* values come from the warehouse-item carry-forward row (DATA_NO 0). In
        ''' this module they are used only by CalcSoukoAvgTnk, as the starting quantity, weight and
        ''' amount of the running average.
        ''' </summary>
        Dim ST_ST_KAZN_SUR As Decimal           ' 倉庫品.ST_計算数量 繰越行からの計算
        Dim ST_ST_KAZN_JUR As Decimal           ' 倉庫品.ST_計算重量 繰越行からの計算
        Dim ST_ST_KAZN_KIN_NUKI As Decimal      ' 倉庫品.ST_計算金額 繰越行からの計算
        ''' <summary>
        ''' Both lot prices come through ISNULL(...,0). A line with no matching lot row therefore
        ''' carries 0 here, and the recalculation treats 0 as "no price" and leaves the line alone.
        ''' </summary>
        Dim R31_LOT_GENTANKA As Decimal         ' 倉庫品.LOT_原単価
        Dim R31_LOT_GENTANKA_JUR As Decimal     ' 倉庫品.LOT_原単価 重量単価計算
        ' --------------------------------------------------- DB項目(D32_SIR_BD)
        Dim SIR_TANKA As Decimal                ' 仕入配賦単価
        Dim SIR_TANKA_JUR As Decimal            ' 仕入配賦単価（重量単価計算）
        Dim SIR_JUR As Decimal                  ' 仕入重量
        Dim SIR_ZEIOFF As Decimal               ' 仕入金額（売上単価で抽出）


        ''' <summary>
        ''' Resets every field before a row is loaded so nothing leaks between rows. Both price
        ''' flags default to "P", so any line not explicitly flagged "K" is costed by quantity
        ''' rather than weight.
        ''' </summary>
        Sub Initialize()
            ' --------------------------------------------------- DB項目(D12_URI_BD)
            Me.MEI_SEQ = 0
            Me.LINE_NO = 0
            Me.DENKU_CD = ""
            Me.SOUKO_CD = ""
            Me.HIN_CD = ""
            Me.ZEIRIT = 0
            Me.G_TANKA_FL = "P"
            Me.TANKA_FL = "P"
            Me.IRI_SUR = 0
            Me.SUR = 0
            Me.JUR = 0
            Me.GENTANKA = 0
            Me.GEN_ZEIOFF_MOTO = 0
            Me.GEN_ZEIOFF = 0
            Me.HAIFU_KIN = 0
            Me.UGSF_FL = 0
            Me.GENTANKA_Old = 0
            Me.GEN_ZEIOFF_MOTO_Old = 0
            ' --------------------------------------------------- DB項目(M52_HIN)
            Me.M52_GENKA_HOU = FKDef.genmGenkaHou.StandardCost
            ' --------------------------------------------------- DB項目(R31_SOUKO_HIN)
            Me.ST_ST_KAZN_YMD = ""
            Me.ST_ST_KAZN_SUR = 0
            Me.ST_ST_KAZN_JUR = 0
            Me.ST_ST_KAZN_KIN_NUKI = 0
            Me.R31_LOT_GENTANKA = 0
            Me.R31_LOT_GENTANKA_JUR = 0
            ' --------------------------------------------------- DB項目(D32_SIR_BD)
            Me.SIR_TANKA = 0
            Me.SIR_TANKA_JUR = 0
            Me.SIR_JUR = 0
            Me.SIR_ZEIOFF = 0
        End Sub
    End Structure

    ''' <summary>
    ''' One sales slip being collected. Bd holds only the lines whose cost actually changed, and
    ''' that list is what UpdateUriData writes and WriteJikkouLog_Data prints.
    ''' </summary>
    Private Structure typUriHd
        Dim DATA_NO As Integer                      ' データNo
        Dim DEN_YMD As String                       ' 伝票日付
        Dim DEN_NO As Integer                       ' 伝票No
        Dim TOKSK_CD As String                      ' 得意先コード
        ''' <summary>
        ''' KNG_HSU_FL is not read from the slip header. SetHdStruct takes it from the row that
        ''' opens the slip, and that value comes from the product master of that first line. Every
        ''' changed line of the slip is then rounded with this one mode.
        ''' </summary>
        Dim KNG_HSU_FL As genmKngHsuFl              ' 金額端数処理方法F
        Dim TAX_HSU_FL As genmTaxHsuFl              ' 得意先.消費税計算区分F （0:切り捨て、 1:四捨五入 、2:四捨五入無し 明細毎 、3:四捨五入無し 伝票計 ）
        Dim Bd As List(Of typUriBd)

        Sub Initialize()
            Me.DATA_NO = 0
            Me.DEN_YMD = ""
            Me.DEN_NO = 0
            Me.TOKSK_CD = ""
            Me.KNG_HSU_FL = genmKngHsuFl.UpDown
            Me.TAX_HSU_FL = genmTaxHsuFl.Down
            ' Initialize gives Bd a fresh list. Calling it from SetHdStruct therefore drops the
            ' lines of the slip that was just flushed before the next slip's lines are added.
            Me.Bd = New List(Of typUriBd)
            Me.Bd.Clear()
        End Sub
    End Structure

#End Region

#Region "売上原価の再計算（元_PRG01_KURI.vb を改造）"
    ''' <summary>
    ''' 売上原価の再計算処理（関数化）
    ''' </summary>
    ''' <param name="PI_OwnerForm">   (INP)親フォーム.必須 </param>
    ''' <param name="PI_SijiJoken">   (INP)指示条件 </param>
    ''' <param name="PI_JikkouLogFullPath">   (INP)実行ログフルパス </param>
    ''' <param name="PO_ExistUriDataFl">   (OUT)指示条件に該当する売上データあり（True/False） </param>
    ''' <param name="PO_BdUpdCnt">    (OUT)更新件数（明細数） </param>
    ''' <param name="PO_HdUpdCnt">    (OUT)更新件数（伝票数） </param>
    ''' <param name="PO_ErrMsg">      (OUT)エラーメッセージ </param>
    ''' <returns>結果 = 0:正常、-100:処理なし、-150:排他エラー、-255:予期せぬｴﾗｰ、100:中止</returns>
    ''' <remarks></remarks>
    Public Function RecalcUriageGenka(ByVal PI_OwnerForm As Form,
                                      ByVal PI_SijiJoken As gtypSijiJoken,
                                      ByVal PI_JikkouLogFullPath As String,
                                      ByRef PO_ExistUriDataFl As Boolean,
                                      ByRef PO_BdUpdCnt As Integer,
                                      ByRef PO_HdUpdCnt As Integer,
                                      ByRef PO_ErrMsg As String) As Integer
        ' Starts as -255 so that any Exit Try taken before the final assignment returns the
        ' unexpected-error code. The specific paths overwrite it with -150, -100 or 100.
        Dim WW_Ret As Integer = -255                                    ' 予期せぬｴﾗｰ
        Dim WW_RetUpd As Integer
        Dim WW_SQLtxt As String                                         ' SQL作成（読込）用
        Dim WW_DS As DataSet = Nothing                                  ' 売上データ（読込）用
        Dim WW_frm As FRM_COM09_001 = Nothing                           ' 進捗状況表示用
        Dim WW_LogFile As System.IO.StreamWriter = Nothing              ' ログファイル
        Dim WW_uriHdData As typUriHd                                    ' 更新用売上伝票データ
        Dim WW_uriBdData As typUriBd                                    ' 売上伝票明細データ

        Try

            ' 引数初期化
            PO_ExistUriDataFl = False
            PO_BdUpdCnt = 0
            PO_HdUpdCnt = 0
            PO_ErrMsg = ""

            '=== 実行ログ出力 ===
            WW_LogFile = My.Computer.FileSystem.OpenTextFileWriter(PI_JikkouLogFullPath, False, System.Text.Encoding.Default)
            ' ヘッダセット
            Call WriteJikkouLog_Header(WW_LogFile)

            '=== 進捗管理フォーム表示 ===
            WW_frm = New FRM_COM09_001(PI_OwnerForm, True, {C_NOTICE_RECALC_GENKA})

            '=== SELECT文生成 ===
            WW_SQLtxt = MakeSqlRead_Uri(PI_SijiJoken)

            '=== 売上データ取得 ===
            WW_DS = New DataSet
            ' SQL文の実行 〜 データ取得
            Select Case gcnnMain.ExecuteAdapter(WW_SQLtxt, WW_DS, "")
                Case Com01Err.Ok
                    ' データ有り
                    PO_ExistUriDataFl = True
                Case Com01Err.Inv
                    ' データ無し
                    PO_ExistUriDataFl = False
                Case Else
                    PO_ErrMsg = "売上データ、得意先マスタ、商品マスタの読み込みに失敗しました。"
                    Exit Try
            End Select

            ' With no matching rows the loop is skipped and the routine returns 0 with
            ' PO_ExistUriDataFl False and zero counts, which lets the caller tell "nothing to do"
            ' from a failure.
            If PO_ExistUriDataFl = True Then

                '=== 売上伝票単位で、売上伝票明細を更新する ===
                WW_uriHdData.Initialize()
                ' Grouping by change of DATA_NO works only because MakeSqlRead_Uri orders by
                ' DEN_YMD, DEN_NO, DATA_NO, so all lines of one slip arrive consecutively. If that
                ' ORDER BY changes, a slip could be flushed twice in pieces.
                For i As Integer = 0 To WW_DS.Tables(0).Rows.Count - 1
                    '=== 指定した売上伝票データ内容を明細構造体にセット ===
                    With WW_DS.Tables(0).Rows(i)
                        ' 売上伝票データが変わった場合
                        If CInt(.Item("DATA_NO")) <> WW_uriHdData.DATA_NO Then

                            '=== 売上伝票データ更新処理 ===
                            If WW_uriHdData.Bd.Count > 0 Then

                                ' -150 and -100 are passed straight back to the caller; any other
                                ' non-zero result leaves -255. Slips flushed earlier in the loop
                                ' are already written and stay written.
                                WW_RetUpd = UpdateUriData(WW_uriHdData, PO_ErrMsg)
                                Select Case WW_RetUpd
                                    Case -150, -100
                                        WW_Ret = WW_RetUpd
                                        Exit Try
                                    Case 0
                                    Case Else
                                        Exit Try
                                End Select

                                ' 実行ログに書きこみ
                                Call WriteJikkouLog_Data(WW_LogFile, WW_uriHdData)

                                ' 件数カウントアップ
                                PO_BdUpdCnt += WW_uriHdData.Bd.Count
                                PO_HdUpdCnt += 1

                            End If

                            ' 明細構造体にセット
                            Call SetHdStruct(WW_DS.Tables(0).Rows(i), WW_uriHdData)
                        End If

                        ' 売上伝票明細データ構造体セット
                        Call SetBdStruct(WW_DS.Tables(0).Rows(i), WW_uriBdData)

                        ' 売上原価作成不要フラグが0のデータを処理対象とする
                        If CInt(WW_uriBdData.UGSF_FL) = 0 Then
                            '-------------------------------------------------------------
                            ' 商品マスタの原価計算方法により処理を変える
                            '-------------------------------------------------------------
                            If WW_uriBdData.M52_GENKA_HOU = FKDef.genmGenkaHou.Lot Then
                                '=== LOT単価の場合 ===

                                ' LOT単価の再計算を行う (売上単価で抽出)
                                Dim ndTanka As Decimal = 0
                                Dim ndGenshukoKin As Decimal = 0
                                ' "K" lines are costed by weight (JUR times a weight price); every
                                ' other flag value is costed by quantity (SUR times a quantity
                                ' price).
                                If WW_uriBdData.G_TANKA_FL = "K" Then
                                    '-------------------
                                    '　重量単価の場合
                                    '-------------------
                                    ' 単価算出
                                    ndTanka = CDec(COM07_RoundDecimal(WW_uriBdData.R31_LOT_GENTANKA_JUR, gKetaTANKA_SYOSU_CALC, CType(WW_uriHdData.KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                    ' 金額算出
                                    ndGenshukoKin = CDec(COM07_RoundDecimal(WW_uriBdData.JUR * ndTanka, 0, CType(WW_uriHdData.KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                    ' A line with a nonzero lot price is rewritten when either the
                                    ' unit price or the amount differs from the stored value. A
                                    ' line whose stored values already match is skipped, so a
                                    ' second run over the same range changes nothing.
                                    If ndTanka <> 0 AndAlso
                                       (ndTanka <> WW_uriBdData.GENTANKA Or
                                        ndGenshukoKin <> WW_uriBdData.GEN_ZEIOFF_MOTO) Then
                                        ' 単価、原税抜き（売上）を更新
                                        WW_uriBdData.GEN_ZEIOFF_MOTO = CDec(COM07_RoundDecimal(WW_uriBdData.JUR * ndTanka, 0, CType(WW_uriHdData.KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                        WW_uriBdData.GENTANKA = ndTanka
                                        WW_uriBdData.GEN_ZEIOFF = WW_uriBdData.GEN_ZEIOFF_MOTO + WW_uriBdData.HAIFU_KIN
                                        ' workテーブルを更新
                                        Call WW_uriHdData.Bd.Add(WW_uriBdData)
                                    End If
                                Else
                                    '-------------------
                                    '　数量単価の場合
                                    '-------------------
                                    If WW_uriBdData.R31_LOT_GENTANKA <> 0 AndAlso
                                       (WW_uriBdData.R31_LOT_GENTANKA <> WW_uriBdData.GENTANKA Or
                                        CDec(COM07_RoundDecimal(WW_uriBdData.SUR * WW_uriBdData.R31_LOT_GENTANKA, 0, CType(WW_uriHdData.KNG_HSU_FL, Com07.Com07_RoundKbn), False)) <> WW_uriBdData.GEN_ZEIOFF_MOTO) Then
                                        ' 単価、原税抜き（売上）を更新
                                        WW_uriBdData.GEN_ZEIOFF_MOTO = CDec(COM07_RoundDecimal(WW_uriBdData.SUR * WW_uriBdData.R31_LOT_GENTANKA, 0, CType(WW_uriHdData.KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                        ' GENTANKA takes the lot price unrounded, whereas the
                                        ' weight case above rounds its price to
                                        ' gKetaTANKA_SYOSU_CALC places first.
                                        WW_uriBdData.GENTANKA = WW_uriBdData.R31_LOT_GENTANKA
                                        WW_uriBdData.GEN_ZEIOFF = WW_uriBdData.GEN_ZEIOFF_MOTO + WW_uriBdData.HAIFU_KIN
                                        ' workテーブルを更新
                                        Call WW_uriHdData.Bd.Add(WW_uriBdData)
                                    End If
                                End If

                            ElseIf WW_uriBdData.M52_GENKA_HOU = FKDef.genmGenkaHou.LastSir Then
                                ' 最終仕入単価の請求済み数量の場合、最終仕入の配賦単価
                                '=== 最終仕入単価の場合 ===
                                Dim ndTnk As Decimal = 0
                                If WW_uriBdData.G_TANKA_FL = "K" Then
                                    '------------
                                    '　重量単価
                                    '------------
                                    ' 単価の再計算を行う (売上単価で抽出)
                                    ndTnk = WW_uriBdData.SIR_TANKA_JUR
                                    If ndTnk <> 0 AndAlso
                                       (ndTnk <> WW_uriBdData.GENTANKA Or
                                        CDec(COM07_RoundDecimal(WW_uriBdData.JUR * ndTnk, 0, CType(WW_uriHdData.KNG_HSU_FL, Com07.Com07_RoundKbn), False)) <> WW_uriBdData.GEN_ZEIOFF_MOTO) Then

                                        ' 単価、原税抜き（売上）を更新
                                        WW_uriBdData.GEN_ZEIOFF_MOTO = CDec(COM07_RoundDecimal(WW_uriBdData.JUR * ndTnk, 0, CType(WW_uriHdData.KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                        ' Only GENTANKA, GEN_ZEIOFF_MOTO and GEN_ZEIOFF are
                                        ' changed. UpdateUriData copies exactly these three fields
                                        ' onto the re-read slip.
                                        WW_uriBdData.GENTANKA = ndTnk
                                        WW_uriBdData.GEN_ZEIOFF = WW_uriBdData.GEN_ZEIOFF_MOTO + WW_uriBdData.HAIFU_KIN
                                        ' workテーブルを更新
                                        Call WW_uriHdData.Bd.Add(WW_uriBdData)

                                    End If

                                Else
                                    '------------
                                    '　数量単価
                                    '------------
                                    ' 単価の再計算を行う (売上単価で抽出)
                                    ndTnk = WW_uriBdData.SIR_TANKA
                                    If ndTnk <> 0 AndAlso
                                       (ndTnk <> WW_uriBdData.GENTANKA Or
                                        CDec(COM07_RoundDecimal(WW_uriBdData.SUR * ndTnk, 0, CType(WW_uriHdData.KNG_HSU_FL, Com07.Com07_RoundKbn), False)) <> WW_uriBdData.GEN_ZEIOFF_MOTO) Then

                                        ' 単価、原税抜き（売上）を更新
                                        WW_uriBdData.GEN_ZEIOFF_MOTO = CDec(COM07_RoundDecimal(WW_uriBdData.SUR * ndTnk, 0, CType(WW_uriHdData.KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                        WW_uriBdData.GENTANKA = ndTnk
                                        WW_uriBdData.GEN_ZEIOFF = WW_uriBdData.GEN_ZEIOFF_MOTO + WW_uriBdData.HAIFU_KIN
                                        ' workテーブルを更新
                                        Call WW_uriHdData.Bd.Add(WW_uriBdData)

                                    End If

                                End If
                            End If
                        End If
                    End With

                    '=== 進捗状況表示 ===
                    Call WW_frm.ShowProgress(0, i + 1, WW_DS.Tables(0).Rows.Count)
                    ' DoEvents lets the progress form process the cancel button click between
                    ' rows. Without it CancelClicked could not become True while this loop runs on
                    ' the UI thread.
                    Application.DoEvents()                          ' アプリが他の処理をできるようにする
                    If WW_frm.CancelClicked = True Then             ' 中止ボタン押下判定
                        ' Cancelling returns 100. Slips flushed before the click stay updated, but
                        ' the slip being collected at that moment is dropped, because the final
                        ' flush below is skipped by Exit Try.
                        WW_Ret = 100
                        PO_ErrMsg = "処理を中止しました。" & vbNewLine & "（キャンセル押下までの更新のみ完了しています）"
                        Exit Try
                    End If

                Next i

                ' --
                ' 最後の売上伝票データ更新処理(ループを抜けると更新できないため)
                ' --
                If WW_uriHdData.Bd.Count > 0 Then

                    WW_RetUpd = UpdateUriData(WW_uriHdData, PO_ErrMsg)
                    Select Case WW_RetUpd
                        Case -150, -100
                            WW_Ret = WW_RetUpd
                            Exit Try
                        Case 0
                        Case Else
                            Exit Try
                    End Select

                    ' 実行ログに書きこみ
                    Call WriteJikkouLog_Data(WW_LogFile, WW_uriHdData)

                    ' 件数カウントアップ
                    PO_BdUpdCnt += WW_uriHdData.Bd.Count
                    PO_HdUpdCnt += 1

                End If

            End If

            ' Reached only after the loop and the final flush succeeded; returns 0 even when no
            ' row needed changing.
            WW_Ret = 0
            Exit Try

        Catch ex As Exception
            ' The message gets the exception text followed by the declaring type and name taken
            ' from frame 0 of a new StackTrace, which is this method itself, not the frame that
            ' threw.
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame
            sf = st.GetFrame(0)
            PO_ErrMsg = PO_ErrMsg & sf.GetMethod().ReflectedType.ToString() & vbCrLf
            PO_ErrMsg = PO_ErrMsg & sf.GetMethod().Name
            Exit Try
        Finally
            ' データセットオブジェクト開放
            Try
                ' Each release sits in its own Try with an empty Catch, so a failure while
                ' disposing the DataSet cannot prevent the form from closing or the log from being
                ' closed.
                If WW_DS IsNot Nothing Then
                    WW_DS.Dispose()
                    WW_DS = Nothing
                End If
            Catch ex As Exception
            End Try

            ' フォームオブジェクト開放
            Try
                If WW_frm IsNot Nothing Then
                    WW_frm.Close()
                    WW_frm = Nothing
                End If
            Catch ex As Exception
            End Try

            ' 実行ログクローズ
            Try
                If WW_LogFile IsNot Nothing Then
                    WW_LogFile.Close()
                    WW_LogFile = Nothing
                End If
            Catch ex As Exception
            End Try

        End Try

        ' 処理結果 返却
        Return WW_Ret

    End Function

    ''' <summary>
    ''' SQL文字列リテラル用にシングルクォートをエスケープする
    ''' </summary>
    ''' <param name="PI_Value">     (INP)対象文字列 </param>
    ''' <returns>エスケープ後の文字列</returns>
    ''' <remarks></remarks>
    Private Function EscapeSqlStr(ByVal PI_Value As String) As String
        ' Doubles every single quote so the value can sit inside a quoted SQL literal; for
        ' example, ab'c becomes ab''c. Nothing is returned as Nothing.
        If PI_Value Is Nothing Then
            Return Nothing
        End If
        Return PI_Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Selectクエリー作成
    ''' </summary>
    ''' <param name="PI_SijiJoken">     (INP)指示条件 </param>
    ''' <returns>SELECT句</returns>
    ''' <remarks></remarks>
    Private Function MakeSqlRead_Uri(ByVal PI_SijiJoken As gtypSijiJoken) As String
        ' Builds the single SELECT that feeds RecalcUriageGenka. It joins each sales line to its
        ' customer, product, warehouse carry-forward row, lot row and newest qualifying purchase
        ' line, filtered by company, date range and optional business unit, and ordered so lines
        ' of a slip are consecutive.
        Dim SbSQL As New System.Text.StringBuilder()

        ' 指示条件の文字列をSQL用にエスケープ
        PI_SijiJoken.JIGYOSYO_CD = EscapeSqlStr(PI_SijiJoken.JIGYOSYO_CD)
        PI_SijiJoken.DEN_YMD_Fr = EscapeSqlStr(PI_SijiJoken.DEN_YMD_Fr)
        PI_SijiJoken.DEN_YMD_To = EscapeSqlStr(PI_SijiJoken.DEN_YMD_To)

        SbSQL.Length = 0

        '----------------SELECT----------------
        SbSQL.AppendLine("SELECT ")
        SbSQL.AppendLine(" UH.DATA_NO, ")                                                               ' データNo
        SbSQL.AppendLine(" UH.DEN_YMD, ")                                                               ' 伝票日付
        SbSQL.AppendLine(" UH.DEN_NO, ")                                                                ' 伝票No
        SbSQL.AppendLine(" UH.TOKSK_CD, ")                                                              ' 得意先コード
        ' TAX_HSU_FL comes from the customer master through an inner join, so a sales slip whose
        ' customer row is missing for this company is not returned at all.
        SbSQL.AppendLine(" TK.TAX_HSU_FL, ")                                                            ' 四捨五入計算方法
        SbSQL.AppendLine(" UB.MEI_SEQ, ")                                                               ' 明細シーケンス
        SbSQL.AppendLine(" UB.LINE_NO, ")                                                               ' 行№            
        SbSQL.AppendLine(" UB.DENKU_CD, ")                                                              ' 伝区
        SbSQL.AppendLine(" UB.SOUKO_CD, ")                                                              ' 倉庫ｺｰﾄﾞ
        SbSQL.AppendLine(" UB.HIN_CD, ")                                                                ' 商品ｺｰﾄﾞ
        SbSQL.AppendLine(" UB.ZEIRIT, ")                                                                ' 税率
        SbSQL.AppendLine(" UB.G_TANKA_FL,")                                                             ' 原単価ﾌﾗｸﾞ
        SbSQL.AppendLine(" UB.TANKA_FL, ")                                                              ' 単価ﾌﾗｸﾞ
        SbSQL.AppendLine(" UB.IRI_SUR, ")                                                               ' 入数
        SbSQL.AppendLine(" UB.SUR, ")                                                                   ' 数量
        SbSQL.AppendLine(" UB.JUR, ")                                                                   ' 重量
        SbSQL.AppendLine(" UB.GENTANKA, ")                                                              ' 原単価
        SbSQL.AppendLine(" UB.GEN_ZEIOFF_MOTO, ")                                                       ' 原税抜き（元値）
        SbSQL.AppendLine(" UB.GEN_ZEIOFF, ")                                                            ' 原税抜き
        SbSQL.AppendLine(" UB.HAIFU_KIN, ")                                                             ' 配賦金額
        SbSQL.AppendLine(" UB.UGSF_FL, ")                                                               ' 売上原価作成不要フラグ
        ' --------------------------------------------------- DB項目(M52_HIN)
        SbSQL.AppendLine(" ISNULL(HN.GENKA_HOU,0) AS Hin_GENKA_HOU, ")                                  ' 357:商品マスタ.原価計算方法F （1:数量 総平均単価/重量 総平均単価 、21:数量 移動平均）
        ' This product-level rounding flag is returned on every row. SetHdStruct reads it only
        ' from the first row of each slip and uses it for the whole slip.
        SbSQL.AppendLine(" ISNULL(HN.KNG_HSU_FL,0) AS KNG_HSU_FL, ")                                    ' 321:金額端数処理方法F
        ' --------------------------------------------------- DB項目(R31_SOUKO_HIN)
        SbSQL.AppendLine(" ISNULL(ST.ST_KAZN_YMD,0) AS ST_ST_KAZN_YMD, ")                               ' 倉庫品.ST_計算日 繰越行からの計算
        SbSQL.AppendLine(" ISNULL(ST.ST_KAZN_SUR,0) AS ST_ST_KAZN_SUR, ")                               ' 倉庫品.ST_計算数量 繰越行からの計算
        SbSQL.AppendLine(" ISNULL(ST.ST_KAZN_JUR,0) AS ST_ST_KAZN_JUR, ")                               ' 倉庫品.ST_計算重量 繰越行からの計算
        SbSQL.AppendLine(" ISNULL(ST.ST_KAZN_KIN_NUKI,0) AS ST_ST_KAZN_KIN_NUKI, ")                     ' 倉庫品.ST_計算金額 繰越行からの計算
        ' The lot row is matched by product, LOT_NO and LOT_RENBAN. It is drawn only from
        ' warehouse-item rows with the listed DENKU_CD values whose product has GENKA_HOU 21, so
        ' lines of method-1 products get lot prices of 0.
        SbSQL.AppendLine(" ISNULL(R31.LOT_GENTANKA,0) AS R31_LOT_GENTANKA, ")                           ' 倉庫品.LOT_原単価
        SbSQL.AppendLine(" ISNULL(R31.LOT_GENTANKA_JUR,0) AS R31_LOT_GENTANKA_JUR, ")                   ' 倉庫品.LOT_原単価 重量単価計算
        ' --------------------------------------------------- DB項目(D32_SIR_BD)
        SbSQL.AppendLine(" ISNULL(SIR.HAIFU_TANKA,0) AS SIR_TANKA, ")                                   ' 仕入配賦単価
        SbSQL.AppendLine(" ISNULL(SIR.JUR_HAIFU_TANKA,0) AS SIR_TANKA_JUR, ")                           ' 仕入配賦単価（重量単価計算）
        SbSQL.AppendLine(" ISNULL(SIR.JUR,0) AS SIR_JUR, ")                                             ' 仕入重量
        SbSQL.AppendLine(" ISNULL(SIR.ZEIOFF,0) AS SIR_ZEIOFF ")                                        ' 仕入金額（売上単価で抽出）

        '----------------FROM----------------
        SbSQL.AppendLine("FROM ")
        '--------------------------------------------------------------------------------------------------
        ' 売上データ関連
        '--------------------------------------------------------------------------------------------------
        SbSQL.AppendLine(" D11_URI_HD AS UH ")                                                          ' 売上データヘッダー
        '
        SbSQL.AppendLine(" INNER JOIN M32_TOKSK AS TK ON ")                                             ' 得意先マスタ
        SbSQL.AppendLine("   TK.TOKSK_CD =  UH.TOKSK_CD AND ")
        SbSQL.AppendLine("   TK.KAISYA_CD = '" & gstrKaiCd & "' ")
        '
        SbSQL.AppendLine(" INNER JOIN D12_URI_BD AS UB ON ")                                            ' 売上データボディ
        SbSQL.AppendLine("   UB.DATA_NO = UH.DATA_NO AND ")
        SbSQL.AppendLine("   UB.KAISYA_CD = '" & gstrKaiCd & "' ")
        '
        SbSQL.AppendLine(" LEFT JOIN M52_HIN AS HN ON ")                                                ' 商品マスタ
        SbSQL.AppendLine("   HN.HIN_CD = UB.HIN_CD AND ")
        SbSQL.AppendLine("   HN.KAISYA_CD = '" & gstrKaiCd & "' ")
        '
        SbSQL.AppendLine(" LEFT JOIN( ")                                                                ' 倉庫品（繰越行）
        SbSQL.AppendLine("  SELECT  ")
        SbSQL.AppendLine("  KAISYA_CD, ")                                                               ' 会社コード
        SbSQL.AppendLine("  SOUKO_CD, ")                                                                ' 倉庫
        SbSQL.AppendLine("  HIN_CD, ")                                                                  ' 商品コード
        SbSQL.AppendLine("  '" & gunyZAIKO_KAISI_YMD & "' AS ST_KAZN_YMD, ")                            ' 計算日
        SbSQL.AppendLine("  SUR AS ST_KAZN_SUR, ")                                                      ' 計算数量
        SbSQL.AppendLine("  JUR AS ST_KAZN_JUR, ")                                                      ' 計算重量
        SbSQL.AppendLine("  ZEIOFF AS ST_KAZN_KIN_NUKI ")                                               ' 計算金額（税抜本体）
        SbSQL.AppendLine("  FROM R31_SOUKO_HIN   ")
        SbSQL.AppendLine("  WHERE  ")
        SbSQL.AppendLine("  DEN_BNR_CD ='' AND DATA_NO = 0 AND KAISYA_CD ='" & gstrKaiCd & "' ")        ' 繰越行
        SbSQL.AppendLine("  ) AS ST ON  ")
        SbSQL.AppendLine("  ST.SOUKO_CD = UB.SOUKO_CD AND  ")
        SbSQL.AppendLine("  ST.HIN_CD = UB.HIN_CD AND  ")
        SbSQL.AppendLine("  ST.KAISYA_CD = UB.KAISYA_CD ")
        '
        SbSQL.AppendLine(" LEFT JOIN ( ")                                                               ' 倉庫品
        SbSQL.AppendLine("  SELECT ")
        SbSQL.AppendLine("   SH.*  ")
        SbSQL.AppendLine("  FROM R31_SOUKO_HIN AS SH ")
        SbSQL.AppendLine("  LEFT JOIN M52_HIN AS HN ON ")                                               ' 商品マスタ
        SbSQL.AppendLine("   HN.HIN_CD = SH.HIN_CD AND ")
        SbSQL.AppendLine("   HN.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine("  WHERE  ")
        SbSQL.AppendLine("  HN.GENKA_HOU = 21 AND ")                                                    ' 原価計算方法:数量 移動平均(21)
        SbSQL.AppendLine("  SH.KAISYA_CD = '" & gstrKaiCd & "' AND ")
        SbSQL.AppendLine("  SH.DENKU_CD IN('110','120','130','711','A10') ")
        SbSQL.AppendLine("  ) AS R31 ")
        SbSQL.AppendLine("  ON UB.HIN_CD = R31.HIN_CD")
        SbSQL.AppendLine("  AND UB.LOT_NO = R31.LOT_NO ")
        SbSQL.AppendLine("  AND UB.LOT_RENBAN = R31.LOT_RENBAN")
        '
        SbSQL.AppendLine(" LEFT JOIN (  ")                                                              ' 仕入データ
        SbSQL.AppendLine("  SELECT ")
        ' ROW_NUMBER restarts for each product and sales slip and orders the candidate purchase
        ' lines newest first by date, then DATA_NO, LINE_NO and MEI_SEQ. The outer join keeps ROW
        ' 1, so each slip and product pair gets a single purchase line.
        SbSQL.AppendLine("   ROW_NUMBER() OVER ( ")
        SbSQL.AppendLine("   PARTITION BY D32.HIN_CD,D11.DATA_NO ")
        SbSQL.AppendLine("   ORDER BY D31.DEN_YMD DESC, D31.DATA_NO DESC, D32.LINE_NO DESC, D32.MEI_SEQ DESC) AS ROW ")
        SbSQL.AppendLine("   ,D32.HIN_CD ")                                                             ' 商品コード
        SbSQL.AppendLine("   ,D32.KAISYA_CD ")                                                          ' 会社コード
        SbSQL.AppendLine("   ,D31.DEN_YMD  ")                                                           ' 伝票日付
        SbSQL.AppendLine("   ,D32.HAIFU_TANKA ")
        SbSQL.AppendLine("   ,D32.JUR_HAIFU_TANKA ")                                                    ' 仕入配賦単価/重量計算（１行単位）商品マスタの原価計算方法='数量 総平均単価/重量 総平均単価(1)'の時のみ
        SbSQL.AppendLine("   ,D32.JUR ")                                                                ' 重量
        SbSQL.AppendLine("   ,D32.SUR ")                                                                ' 数量
        SbSQL.AppendLine("   ,D32.ZEIOFF ")                                                             ' 金額
        SbSQL.AppendLine("   ,D32.CHG_YMD ")
        SbSQL.AppendLine("   ,D11.DATA_NO ")
        SbSQL.AppendLine(" FROM ")
        SbSQL.AppendLine("  D32_SIR_BD D32 ")
        SbSQL.AppendLine("  INNER JOIN M52_HIN AS HN ON ")
        SbSQL.AppendLine("   HN.HIN_CD = D32.HIN_CD AND ")
        ' Only purchase lines of GENKA_HOU 1 products, whose DENKU_CD has TANKA_UPD_FL 1 in
        ' C06_DENKU, are candidates. Lines of method-21 products therefore get SIR prices of 0.
        SbSQL.AppendLine("   HN.GENKA_HOU = 1  AND ")
        SbSQL.AppendLine("   HN.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine("  INNER JOIN C06_DENKU AS C06 ON ")
        SbSQL.AppendLine("   C06.TANKA_UPD_FL = 1 AND ")
        SbSQL.AppendLine("   C06.DENKU_CD = D32.DENKU_CD AND ")
        SbSQL.AppendLine("   C06.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine("  INNER JOIN D31_SIR_HD AS D31 ON ")
        SbSQL.AppendLine("   D31.DATA_NO = D32.DATA_NO AND ")
        SbSQL.AppendLine("   D31.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine("  INNER JOIN D12_URI_BD AS D12 ON ")
        SbSQL.AppendLine("   D12.HIN_CD = D32.HIN_CD AND ")
        SbSQL.AppendLine("   D12.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine("  INNER JOIN D11_URI_HD AS D11 ON ")
        SbSQL.AppendLine("   D12.DATA_NO = D11.DATA_NO AND ")
        ' A purchase qualifies only if its slip date is on or before the sales slip date. With
        ' purchases on day 5 and day 20 and a sale on day 12, the day-5 purchase is chosen.
        SbSQL.AppendLine("   D31.DEN_YMD <= D11.DEN_YMD AND ")
        SbSQL.AppendLine("   D11.DEN_YMD >= '" & PI_SijiJoken.DEN_YMD_Fr & "' AND ")
        SbSQL.AppendLine("   D11.DEN_YMD <= '" & PI_SijiJoken.DEN_YMD_To & "' AND ")
        ' The optional business-unit filter is repeated inside the subquery so that the ranking is
        ' built only for the same sales slips the outer WHERE selects.
        If PI_SijiJoken.JIGYOSYO_CD.Trim <> "" Then
            SbSQL.AppendLine("   D11.JIGYOU_CD = '" & PI_SijiJoken.JIGYOSYO_CD.Trim & "' AND ")
        End If
        SbSQL.AppendLine("   D11.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine(" ) AS SIR  ")
        SbSQL.AppendLine("  ON SIR.HIN_CD = UB.HIN_CD ")
        SbSQL.AppendLine("  AND SIR.KAISYA_CD = UB.KAISYA_CD ")
        SbSQL.AppendLine("  AND SIR.DATA_NO = UH.DATA_NO ")
        SbSQL.AppendLine("  AND SIR.ROW = 1 ")

        '----------------WHERE----------------
        SbSQL.AppendLine("WHERE ")
        ' RTRIM guards against codes made only of spaces, so lines without a product code are
        ' never read.
        SbSQL.AppendLine(" RTRIM(UB.HIN_CD) <> '' AND ")                                                ' 商品コードが入力されている
        SbSQL.AppendLine(" UB.DENKU_CD IN ('510', '520', '530') AND ")                                  ' 伝区 （売上は510、売上値引は520、リベートその他（非課税）は530）
        SbSQL.AppendLine(" (HN.GENKA_HOU = 1 OR HN.GENKA_HOU = 21 ) AND ")
                                                                                                        ' 商品マスタ原価計算方法= "数量 総平均2重量"（1）、数量 移動平均(21)
        SbSQL.AppendLine(" UH.DEN_YMD >= '" & PI_SijiJoken.DEN_YMD_Fr & "' AND ")                       ' 伝票日付FROM（指示条件）
        SbSQL.AppendLine(" UH.DEN_YMD <= '" & PI_SijiJoken.DEN_YMD_To & "' AND ")                       ' 伝票日付TO（指示条件）
        ' JIGYOU_CD is added only when a code was given; the trailing AND of each fragment relies
        ' on the company condition always being the last one.
        If PI_SijiJoken.JIGYOSYO_CD.Trim <> "" Then
            SbSQL.AppendLine(" UH.JIGYOU_CD = '" & PI_SijiJoken.JIGYOSYO_CD.Trim & "' AND ")
        End If
        SbSQL.AppendLine(" UH.KAISYA_CD = '" & gstrKaiCd & "' ")                                        ' 会社
        '----------------ORDER BY----------------
        SbSQL.AppendLine("ORDER BY ")
        ' This ordering is required by the grouping in RecalcUriageGenka: DATA_NO right after
        ' DEN_YMD and DEN_NO keeps each slip's lines together, and LINE_NO, MEI_SEQ fix their
        ' order in Bd and the log.
        SbSQL.AppendLine(" UH.DEN_YMD, UH.DEN_NO, UH.DATA_NO, UB.LINE_NO, UB.MEI_SEQ ")

        Return SbSQL.ToString

    End Function

    ''' <summary>
    ''' 指定した売上伝票データ内容を明細構造体にセット
    ''' </summary>
    ''' <param name="PI_dr">     (INP)処理対象データのデータロウ </param>
    ''' <param name="PO_HdStruct">     (OUT)売上伝票ヘッダ構造体 </param>
    ''' <remarks></remarks>
    Private Sub SetHdStruct(ByRef PI_dr As DataRow, ByRef PO_HdStruct As typUriHd)
        ' Initialize runs first, which also replaces Bd with an empty list, so the previous slip's
        ' collected lines are discarded once it has been flushed.
        PO_HdStruct.Initialize()
        With PI_dr
            PO_HdStruct.DATA_NO = CInt(.Item("DATA_NO"))
            PO_HdStruct.DEN_YMD = CStr(.Item("DEN_YMD")).Trim
            PO_HdStruct.DEN_NO = CInt(.Item("DEN_NO"))
            PO_HdStruct.TOKSK_CD = CStr(.Item("TOKSK_CD")).Trim
            PO_HdStruct.KNG_HSU_FL = CType(.Item("KNG_HSU_FL"), FKDef.genmKngHsuFl)
            PO_HdStruct.TAX_HSU_FL = CType(.Item("TAX_HSU_FL"), FKDef.genmTaxHsuFl)
        End With
    End Sub

    ''' <summary>
    ''' 指定した売上伝票データ内容を明細構造体にセット
    ''' </summary>
    ''' <param name="PI_dr">     (INP)処理対象データのデータロウ </param>
    ''' <param name="PO_BdStruct">     (OUT)売上伝票ボディ構造体 </param>
    ''' <remarks></remarks>
    Private Sub SetBdStruct(ByVal PI_dr As DataRow, ByRef PO_BdStruct As typUriBd)
        ' G_TANKA_FL and TANKA_FL are taken untrimmed, so they compare equal to "K" only when the
        ' column holds exactly that one character. The Old fields are read from the same columns
        ' as the current ones, which makes them the pre-update values shown in the log.
        PO_BdStruct.Initialize()
        With PI_dr
            PO_BdStruct.MEI_SEQ = CInt(.Item("MEI_SEQ"))
            PO_BdStruct.LINE_NO = CInt(.Item("LINE_NO"))
            PO_BdStruct.DENKU_CD = CStr(.Item("DENKU_CD")).Trim
            PO_BdStruct.SOUKO_CD = CStr(.Item("SOUKO_CD")).Trim
            PO_BdStruct.HIN_CD = CStr(.Item("HIN_CD")).Trim
            PO_BdStruct.ZEIRIT = CInt(.Item("ZEIRIT"))
            PO_BdStruct.G_TANKA_FL = CStr(.Item("G_TANKA_FL"))
            PO_BdStruct.TANKA_FL = CStr(.Item("TANKA_FL"))
            PO_BdStruct.IRI_SUR = CDec(.Item("IRI_SUR"))
            PO_BdStruct.SUR = CDec(.Item("SUR"))
            PO_BdStruct.JUR = CDec(.Item("JUR"))
            PO_BdStruct.GENTANKA = CDec(.Item("GENTANKA"))
            PO_BdStruct.GEN_ZEIOFF_MOTO = CDec(.Item("GEN_ZEIOFF_MOTO"))
            PO_BdStruct.GEN_ZEIOFF = CDec(.Item("GEN_ZEIOFF"))
            PO_BdStruct.HAIFU_KIN = CDec(.Item("HAIFU_KIN"))

            PO_BdStruct.GENTANKA_Old = CDec(.Item("GENTANKA"))                          'Old
            PO_BdStruct.GEN_ZEIOFF_MOTO_Old = CDec(.Item("GEN_ZEIOFF_MOTO"))            'Old

            PO_BdStruct.M52_GENKA_HOU = CType(.Item("Hin_GENKA_HOU"), FKDef.genmGenkaHou)
            PO_BdStruct.ST_ST_KAZN_YMD = CStr(.Item("ST_ST_KAZN_YMD")).Trim
            PO_BdStruct.ST_ST_KAZN_SUR = CDec(.Item("ST_ST_KAZN_SUR"))
            PO_BdStruct.ST_ST_KAZN_JUR = CDec(.Item("ST_ST_KAZN_JUR"))
            PO_BdStruct.ST_ST_KAZN_KIN_NUKI = CDec(.Item("ST_ST_KAZN_KIN_NUKI"))
            PO_BdStruct.R31_LOT_GENTANKA = CDec(.Item("R31_LOT_GENTANKA"))
            PO_BdStruct.R31_LOT_GENTANKA_JUR = CDec(.Item("R31_LOT_GENTANKA_JUR"))
            PO_BdStruct.SIR_TANKA = CDec(.Item("SIR_TANKA"))
            PO_BdStruct.SIR_TANKA_JUR = CDec(.Item("SIR_TANKA_JUR"))
            PO_BdStruct.SIR_JUR = CDec(.Item("SIR_JUR"))
            PO_BdStruct.SIR_ZEIOFF = CDec(.Item("SIR_ZEIOFF"))
        End With
    End Sub

    ''' <summary>
    ''' 倉庫品マスタ単価再計算（平均単価/重量 総平均単価）処理（単価のみ )
    ''' </summary>
    ''' <param name="PI_UriHd">       (INOUT)売上伝票データ </param>
    ''' <param name="P_UriBd">       (INOUT)売上伝票データ </param>
    ''' <returns>結果</returns>
    ''' <remarks>売上単価によって行う　処理しなければならないデータの一括取得方法 テストの方は一件ずつ</remarks>
    Private Function CalcSoukoAvgTnk(ByVal PI_UriHd As typUriHd,
                                     ByRef P_UriBd As typUriBd,
                                     ByRef PO_ErrMsg As String) As Integer
        ' Computes a running average unit price for a sales line and writes it to GENTANKA only.
        ' The formula is (carry-forward amount plus cumulative amount) divided by (carry-forward
        ' quantity or weight plus cumulative quantity or weight), with the cumulative part summed
        ' by GetRuikeiSum from ST_ST_KAZN_YMD to the slip date.
        Dim WW_Ret As Integer = -255                                    ' 予期せぬｴﾗｰ
        Dim WW_RuikeiSumData As gtypFK11RuikeiSum                       ' 更新用（出庫累計）抽出データ
        Dim WW_TANKA_FL As String
        Dim wndGenTanka As Decimal

        Try

            PO_ErrMsg = ""

            '-----------------------------------------------------------------
            ' ＜＜出庫累計を算出＞＞（計算日）～（伝票日付)
            '-----------------------------------------------------------------
            If GetRuikeiSum(P_UriBd.SOUKO_CD, P_UriBd.HIN_CD,
                            P_UriBd.ST_ST_KAZN_YMD, PI_UriHd.DEN_YMD, WW_RuikeiSumData, PO_ErrMsg,
                            "5", PI_UriHd.DATA_NO, False, "", 0) < 0 Then   ' 出庫累計取得 OKの時は更新回数が返ってくる
                Exit Try
            End If

            '------------------------------------------------------------------------
            '　売上単価にて再計算
            '------------------------------------------------------------------------
            WW_TANKA_FL = P_UriBd.TANKA_FL
            Select Case WW_TANKA_FL
                ' The divisor follows TANKA_FL, not G_TANKA_FL: "K" divides by weight, any other
                ' value by quantity.
                Case "K"
                    ' 重量単価の場合 （繰越行  + 前伝票更新分+ 前伝票(自分自身) - 前伝票（最終）)
                    If P_UriBd.ST_ST_KAZN_JUR + WW_RuikeiSumData.JUR = 0 Then
                        wndGenTanka = 0
                    Else
                        ' Example: carry-forward amount 10000 and cumulative amount 5000 over
                        ' weights 40 and 60 give 15000 / 100 = 150.
                        wndGenTanka = (P_UriBd.ST_ST_KAZN_KIN_NUKI + WW_RuikeiSumData.ZEIOFF) / (P_UriBd.ST_ST_KAZN_JUR + WW_RuikeiSumData.JUR)
                    End If
                Case Else
                    ' それ以外
                    If P_UriBd.ST_ST_KAZN_SUR + WW_RuikeiSumData.SUR = 0 Then
                        wndGenTanka = 0
                    Else
                        wndGenTanka = (P_UriBd.ST_ST_KAZN_KIN_NUKI + WW_RuikeiSumData.ZEIOFF) / (P_UriBd.ST_ST_KAZN_SUR + WW_RuikeiSumData.SUR)
                    End If
            End Select

            ' The average is rounded to gKetaTANKA_SYOSU_CALC places with the fixed UpDown mode,
            ' not with the slip's KNG_HSU_FL.
            wndGenTanka = CDec(COM07_RoundDecimal(wndGenTanka, gKetaTANKA_SYOSU_CALC, Com07.Com07_RoundKbn.UpDown, False))

            ' 更新値をセット
            P_UriBd.GENTANKA = wndGenTanka

            '------------------------------------------------------------------------
            '　売上単価にて再計算(終了)
            '------------------------------------------------------------------------
            WW_Ret = 0

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame
            sf = st.GetFrame(0)
            PO_ErrMsg = PO_ErrMsg & sf.GetMethod().ReflectedType.ToString() & vbCrLf
            PO_ErrMsg = PO_ErrMsg & sf.GetMethod().Name
            Exit Try
        End Try

        ' 処理結果 返却
        Return WW_Ret
    End Function

    ''' <summary>
    ''' 売上データの内容を更新する
    ''' </summary>
    ''' <param name="PI_UriHd">       (INP)売上データ（UPDATE処理用） </param>
    ''' <param name="PO_ErrMsg">      (OUT)エラーメッセージ </param>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Private Function UpdateUriData(ByVal PI_UriHd As typUriHd, ByRef PO_ErrMsg As String) As Integer
        ' Writes one collected slip back. It reloads the full slip through g_clsUri.GetOneDenpyo,
        ' copies the three cost fields onto each detail whose MEI_SEQ matches a collected line,
        ' flags those details and the header as updates, and saves with UpdateOneDenpyo. The
        ' result is 0 on success, -150 or -100 passed through, or -255.
        Dim WW_Ret As Integer = -255                                                ' 予期せぬｴﾗｰ
        Dim WW_RetUpd As Integer
        Dim WW_SvrTime As String
        Dim WW_UriHdData As CLS_D11_Uri.gtypUriHd = New CLS_D11_Uri.gtypUriHd       ' 更新用売上伝票クラス

        Try

            PO_ErrMsg = ""
            ' The server time is taken once, before the reload, and the same value is handed to
            ' UpdateOneDenpyo for the whole slip.
            WW_SvrTime = gcnnMain.GetSvrTime(False)                                 ' サーバー時刻取得

            ' -------------------------------
            ' 売上データ更新用にデータ取得
            ' -------------------------------
            WW_RetUpd = g_clsUri.GetOneDenpyo(PI_UriHd.DATA_NO, WW_UriHdData, PO_ErrMsg, False)
            ' 0 continues. 15 is treated as "no such slip" and gets its own message with the
            ' DATA_NO. Any other code ends with -255 and keeps the message GetOneDenpyo left.
            Select Case WW_RetUpd
                Case 0
                Case 15
                    ' データ無し→エラー
                    PO_ErrMsg = "更新対象の売上データを取得できませんでした。(データNo＝" & PI_UriHd.DATA_NO & ")"
                    Exit Try
                Case Else
                    ' エラー
                    Exit Try
            End Select

            ' -------------------------------
            ' 売上データ更新
            ' -------------------------------
            For i As Integer = 0 To PI_UriHd.Bd.Count - 1
                ' 更新対象明細データの処理
                For j As Integer = 0 To WW_UriHdData.Bd.Count - 1
                    Dim WW_Key = New CLS_D11_Uri.gtypUriBd
                    ' The detail is copied into WW_Key, changed, and assigned back at index j. The
                    ' stored detail only carries the new values because of that write-back.
                    WW_Key = CType(WW_UriHdData.Bd(j), CLS_D11_Uri.gtypUriBd)
                    If PI_UriHd.Bd(i).MEI_SEQ = WW_Key.MEI_SEQ Then         ' 明細SEQが等しい場合

                        '--　値をセット　－
                        WW_Key.GEN_ZEIOFF_MOTO = PI_UriHd.Bd(i).GEN_ZEIOFF_MOTO     ' 原税抜き（売上）
                        WW_Key.GENTANKA = PI_UriHd.Bd(i).GENTANKA                   ' 原単価
                        WW_Key.GEN_ZEIOFF = PI_UriHd.Bd(i).GEN_ZEIOFF               ' 原税抜き
                        ' Marking the detail Upd lets UpdateOneDenpyo tell changed details from
                        ' the untouched ones it reloaded.
                        WW_Key.KousinSiji = CLS_D11_Uri.enmKouSiji.Upd              ' UPDATE処理
                        WW_UriHdData.Bd(j) = WW_Key
                        Exit For
                    End If
                Next j
            Next i
            ' 売上伝票明細更新
            WW_UriHdData.KousinSiji = CLS_D11_Uri.enmKouSiji.Upd
            ' Only a 0 result counts as success. -150 and -100 are passed back to
            ' RecalcUriageGenka, which stops the run with that code, and any other value gives
            ' -255.
            WW_RetUpd = g_clsUri.UpdateOneDenpyo(WW_UriHdData, WW_SvrTime, True, PO_ErrMsg, False, True)
            Select Case WW_RetUpd
                Case 0
                    ' 処理なし
                Case -150, -100
                    WW_Ret = WW_RetUpd
                    Exit Try
                Case Else
                    Exit Try
            End Select

            WW_Ret = 0
            Exit Try

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame
            sf = st.GetFrame(0)
            PO_ErrMsg = PO_ErrMsg & sf.GetMethod().ReflectedType.ToString() & vbCrLf
            PO_ErrMsg = PO_ErrMsg & sf.GetMethod().Name
            Exit Try
        End Try

        ' 処理結果 返却
        Return WW_Ret
    End Function

    ''' <summary>
    ''' 実行ログヘッダに書き込みを行う
    ''' </summary>
    ''' <param name="PI_logfile">   (INOUT)実行ログオブジェクト </param>
    ''' <remarks></remarks>
    Private Sub WriteJikkouLog_Header(ByRef PI_logfile As System.IO.StreamWriter)
        ' Writes the fixed title and column captions once per run. The caption widths match the
        ' PadLeft and PadRight widths used by WriteJikkouLog_Data.
        PI_logfile.WriteLine("")
        PI_logfile.WriteLine("======================================================================================================================================================")
        PI_logfile.WriteLine(" 更新前後の売上明細の内容")
        PI_logfile.WriteLine("======================================================================================================================================================")
        PI_logfile.WriteLine("")
        PI_logfile.WriteLine(" <--------------- ヘッダ --------------------->  <------------------------- ボディ ----------------------------------------------------------------------------------> ")
        PI_logfile.WriteLine("  <ﾃﾞｰﾀNo>   <伝票No>  <得意先CD>      <売上日>  <行No>  <明細SEQ>  <伝区>  <倉庫CD>        <商品CD>         <原単価_Old>     <原価_Old>   <原単価_New>     <原価_New> ")
    End Sub

    ''' <summary>
    ''' 実行ログ書き込み（明細行）
    ''' </summary>
    ''' <param name="PI_logfile">      (INOUT)実行ログオブジェクト </param>
    ''' <param name="PI_UriHd">        (INP)明細行データ </param>
    ''' <remarks></remarks>
    Private Sub WriteJikkouLog_Data(ByRef PI_logfile As System.IO.StreamWriter, ByVal PI_UriHd As typUriHd)
        ' The first changed line of a slip prints the slip's DATA_NO, DEN_NO, customer and date;
        ' later lines blank those columns with Space(9), Space(9), Space(14) and Space(8). The
        ' date is printed raw, so columns stay aligned only when DEN_YMD is 8 characters.
        For i As Integer = 0 To PI_UriHd.Bd.Count - 1
            If i = 0 Then
                ' Unit prices use "#,##0.0000" and amounts "#,##0", each padded to 13; 1234.5
                ' prints as "1,234.5000". The new amount column shows GEN_ZEIOFF, which includes
                ' HAIFU_KIN, while the old column shows GEN_ZEIOFF_MOTO_Old.
                PI_logfile.WriteLine(" " & CStr(PI_UriHd.DATA_NO).PadLeft(9) & _
                                     "  " & CStr(PI_UriHd.DEN_NO).PadLeft(9) & _
                                     "  " & PI_UriHd.TOKSK_CD.PadRight(14) & _
                                     "  " & PI_UriHd.DEN_YMD & _
                                     "  " & CStr(PI_UriHd.Bd(i).LINE_NO).PadLeft(6) & _
                                     "  " & CStr(PI_UriHd.Bd(i).MEI_SEQ).PadLeft(9) & _
                                     "  " & PI_UriHd.Bd(i).DENKU_CD.Trim.PadRight(6) & _
                                     "  " & PI_UriHd.Bd(i).SOUKO_CD.Trim.PadRight(14) & _
                                     "  " & PI_UriHd.Bd(i).HIN_CD.Trim.PadRight(14) & _
                                     "  " & Format(PI_UriHd.Bd(i).GENTANKA_Old, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_UriHd.Bd(i).GEN_ZEIOFF_MOTO_Old, "#,##0").PadLeft(13) & _
                                     "  " & Format(PI_UriHd.Bd(i).GENTANKA, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_UriHd.Bd(i).GEN_ZEIOFF, "#,##0").PadLeft(13) & _
                                     " ")
            Else
                PI_logfile.WriteLine(" " & Space(9) & _
                                     "  " & Space(9) & _
                                     "  " & Space(14) & _
                                     "  " & Space(8) & _
                                     "  " & CStr(PI_UriHd.Bd(i).LINE_NO).PadLeft(6) & _
                                     "  " & CStr(PI_UriHd.Bd(i).MEI_SEQ).PadLeft(9) & _
                                     "  " & PI_UriHd.Bd(i).DENKU_CD.Trim.PadRight(6) & _
                                     "  " & PI_UriHd.Bd(i).SOUKO_CD.Trim.PadRight(14) & _
                                     "  " & PI_UriHd.Bd(i).HIN_CD.Trim.PadRight(14) & _
                                     "  " & Format(PI_UriHd.Bd(i).GENTANKA_Old, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_UriHd.Bd(i).GEN_ZEIOFF_MOTO_Old, "#,##0").PadLeft(13) & _
                                     "  " & Format(PI_UriHd.Bd(i).GENTANKA, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_UriHd.Bd(i).GEN_ZEIOFF, "#,##0").PadLeft(13) & _
                                     " ")
            End If
        Next i
    End Sub

#End Region

#Region "入出庫金額の再計算"

    ''' <summary>
    ''' Working copy of one stock in/out detail row with its product rounding mode and counting
    ''' method, lot prices and newest purchase prices. TANKA, TANKA_JUR, KIN and ZEIOFF are edited
    ''' in place; RecalcNskKin sets KIN and ZEIOFF to the same value.
    ''' </summary>
    Private Structure typNskBd
        '--------------------------------------------------- DB項目(D42_NYUSYU_BD)
        Dim MEI_SEQ As Integer                  ' 明細SEQ
        Dim LINE_NO As Integer                  ' 行No
        Dim HIN_CD As String                    ' 商品ｺｰﾄﾞ
        Dim G_TANKA_FL As String                ' 原単価ﾌﾗｸﾞ
        Dim SUR As Decimal                      ' 数量 
        Dim JUR As Decimal                      ' 重量
        Dim TANKA As Decimal                    ' 倉庫品.単価（数値化）
        Dim TANKA_JUR As Decimal                ' 倉庫品.重量単価（数値化）
        Dim KIN As Decimal                      ' 金額
        Dim ZEIOFF As Decimal                   ' 金額（本体価格）
        '--------------------------------------------------- この処理用に持つ
        Dim TANKA_Old As Decimal                ' 倉庫品.単価（数値化）
        Dim TANKA_JUR_Old As Decimal            ' 倉庫品.重量単価（数値化）
        Dim KIN_Old As Decimal                  ' 入出庫金額
        '--------------------------------------------------- DB項目(M52_HIN)
        Dim M52_KNG_HSU_FL As FKDef.genmKngHsuFl      ' 金額単価計算区分
        ''' <summary>
        ''' M52_TANA_HOU chooses the recalculation branch in RecalcNskKin. Values other than Lot and
        ''' LastSir leave the line unchanged.
        ''' </summary>
        Dim M52_TANA_HOU As FKDef.genmTanaHou    ' 商品マスタ.棚卸方法F （1:数量 総平均単価/重量 総平均単価、30:数量 総平均単価、50:数量 重量計算）
        '--------------------------------------------------- DB項目(R31_SOUKO_HIN)
        Dim R31_LOT_GENTANKA As Decimal         ' 倉庫品.LOT_原単価
        Dim R31_LOT_GENTANKA_JUR As Decimal     ' 倉庫品.LOT_原単価 重量単価計算
        ' --------------------------------------------------- DB項目(D32_SIR_BD)
        Dim SIR_TANKA As Decimal                ' 仕入配賦単価
        Dim SIR_TANKA_JUR As Decimal            ' 仕入配賦単価（重量単価計算）


        ''' <summary>
        ''' Resets every field before a row is loaded. G_TANKA_FL defaults to "P" and the rounding
        ''' flag to Down, and SetNskBdStruct then overwrites them from the row.
        ''' </summary>
        Sub Initialize()
            ' --------------------------------------------------- DB項目(D42_NYUSYU_BD)
            Me.MEI_SEQ = 0
            Me.LINE_NO = 0
            Me.HIN_CD = ""
            Me.G_TANKA_FL = "P"
            Me.SUR = 0
            Me.JUR = 0
            Me.TANKA = 0
            Me.TANKA_JUR = 0
            Me.KIN = 0
            Me.ZEIOFF = 0
            ' --------------------------------------------------- この処理用に持つ
            Me.TANKA_Old = 0
            Me.TANKA_JUR_Old = 0
            Me.KIN_Old = 0
            ' --------------------------------------------------- DB項目(M52_HIN)
            Me.M52_KNG_HSU_FL = genmKngHsuFl.Down           ' 金額単価計算区分
            Me.M52_TANA_HOU = genmTanaHou.StandardCost
            ' --------------------------------------------------- DB項目(R31_SOUKO_HIN)
            Me.R31_LOT_GENTANKA = 0
            Me.R31_LOT_GENTANKA_JUR = 0
            ' --------------------------------------------------- DB項目(D32_SIR_BD)
            Me.SIR_TANKA = 0
            Me.SIR_TANKA_JUR = 0
        End Sub
    End Structure

    ''' <summary>
    ''' One stock in/out slip being collected. Bd holds only the lines whose price or amount
    ''' changed, and that list is what UpdateNskData writes and WriteJikkouLog_Data_Nsk prints.
    ''' </summary>
    Private Structure typNskHd
        Dim DATA_NO As Integer                      ' データNo
        Dim DEN_YMD As String                       ' 伝票日付
        Dim DEN_NO As Integer                       ' 伝票No
        Dim SYUSOUKO_CD As String                   ' 出庫倉庫CD
        Dim Bd As List(Of typNskBd)

        Sub Initialize()
            Me.DATA_NO = 0
            Me.DEN_NO = 0
            Me.DEN_YMD = ""
            Me.SYUSOUKO_CD = ""
            Me.Bd = New List(Of typNskBd)
            Me.Bd.Clear()
        End Sub
    End Structure

    ''' <summary>
    ''' The step number passed to ShowProgress. RecalcNskKin passes RecalcNskTanka, while
    ''' RecalcUriageGenka passes the literal 0, which equals RecalcGenka.
    ''' </summary>
    Private Enum enmStepNo
        RecalcGenka = 0             ' 売上原価の再計算
        RecalcNskTanka = 1          ' 出庫金額の再計算
    End Enum

    ''' <summary>
    ''' 出庫金額の再計算処理（関数化）
    ''' </summary>
    ''' <param name="PI_OwnerForm">   (INP)親フォーム.必須 </param>
    ''' <param name="PI_SijiJoken">   (INP)指示条件 </param>
    ''' <param name="PI_JikkouLogFullPath">   (INP)実行ログフルパス </param>
    ''' <param name="PO_ExistNskDataFl">   (OUT)指示条件に該当する出庫データあり（True/False） </param>
    ''' <param name="PO_NskBdUpdCnt">    (OUT)更新件数（明細数） </param>
    ''' <param name="PO_NskHdUpdCnt">    (OUT)更新件数（伝票数） </param>
    ''' <param name="PO_ErrMsg">      (OUT)エラーメッセージ </param>
    ''' <returns>結果 = 0:正常、-100:処理なし、-150:排他エラー、-255:予期せぬｴﾗｰ、100:中止</returns>
    ''' <remarks></remarks>
    Public Function RecalcNskKin(ByVal PI_OwnerForm As Form,
                                 ByVal PI_SijiJoken As gtypSijiJoken,
                                 ByVal PI_JikkouLogFullPath As String,
                                 ByRef PO_ExistNskDataFl As Boolean,
                                 ByRef PO_NskBdUpdCnt As Integer,
                                 ByRef PO_NskHdUpdCnt As Integer,
                                 ByRef PO_ErrMsg As String) As Integer
        ' Follows the same read, group, flush, log and cancel cycle as RecalcUriageGenka, over
        ' stock in/out slips. It differs in three ways: there is no per-line exclusion flag,
        ' rounding uses each line's own product mode, and lot lines go through a two-stage
        ' quantity-then-weight check.
        Dim WW_Ret As Integer = -255                                    ' 予期せぬｴﾗｰ
        Dim WW_RetUpd As Integer
        Dim WW_SQLtxt As String                                         ' SQL作成（読込）用
        Dim WW_DS As DataSet = Nothing                                  ' 入出庫データ（読込）用
        Dim WW_frm As FRM_COM09_001 = Nothing                           ' 進捗状況表示用
        Dim WW_LogFile As System.IO.StreamWriter = Nothing              ' ログファイル
        Dim WW_NskHdData As typNskHd                                    ' 更新用入出庫伝票データ
        Dim WW_NskBdData As typNskBd                                    ' 入出庫伝票明細データ

        Try

            ' 引数初期化
            PO_ExistNskDataFl = False
            PO_NskBdUpdCnt = 0
            PO_NskHdUpdCnt = 0
            PO_ErrMsg = ""

            '=== 実行ログ出力 ===
            WW_LogFile = My.Computer.FileSystem.OpenTextFileWriter(PI_JikkouLogFullPath, False, System.Text.Encoding.Default)
            ' ヘッダセット
            Call WriteJikkouLog_Header_Nsk(WW_LogFile)

            '=== 進捗管理フォーム表示 ===
            WW_frm = New FRM_COM09_001(PI_OwnerForm, True, {C_NOTICE_RECALC_NSK_TANKA})

            '=== SELECT文生成 ===
            WW_SQLtxt = MakeSqlRead_Nsk(PI_SijiJoken)

            '=== 入出庫データ取得 ===
            WW_DS = New DataSet
            ' SQL文の実行 〜 データ取得
            Select Case gcnnMain.ExecuteAdapter(WW_SQLtxt, WW_DS, "")
                Case Com01Err.Ok
                    ' データ有り
                    PO_ExistNskDataFl = True
                Case Com01Err.Inv
                    ' データ無し
                    PO_ExistNskDataFl = False
                Case Else
                    PO_ErrMsg = "入出庫データ、商品マスタの読み込みに失敗しました。"
                    Exit Try
            End Select

            If PO_ExistNskDataFl = True Then

                '=== 入出庫伝票単位で、入出庫伝票明細を更新する ===
                WW_NskHdData.Initialize()
                For i As Integer = 0 To WW_DS.Tables(0).Rows.Count - 1
                    '=== 指定した入出庫伝票データ内容を明細構造体にセット ===
                    With WW_DS.Tables(0).Rows(i)
                        ' 入出庫伝票データが変わった場合
                        If CInt(.Item("DATA_NO")) <> WW_NskHdData.DATA_NO Then

                            '=== 入出庫伝票データ更新処理 ===
                            If WW_NskHdData.Bd.Count > 0 Then

                                ' Slips with no changed line are neither written nor logged. -150
                                ' and -100 are passed back, and any other failure gives -255,
                                ' while slips already written stay written.
                                WW_RetUpd = UpdateNskData(WW_NskHdData, PO_ErrMsg)
                                Select Case WW_RetUpd
                                    Case -150, -100
                                        WW_Ret = WW_RetUpd
                                        Exit Try
                                    Case 0
                                    Case Else
                                        Exit Try
                                End Select

                                ' 実行ログに書きこみ
                                Call WriteJikkouLog_Data_Nsk(WW_LogFile, WW_NskHdData)

                                ' 件数カウントアップ
                                PO_NskBdUpdCnt += WW_NskHdData.Bd.Count
                                PO_NskHdUpdCnt += 1

                            End If

                            ' 明細構造体にセット
                            Call SetNskHdStruct(WW_DS.Tables(0).Rows(i), WW_NskHdData)
                        End If

                        ' 入出庫伝票明細データ構造体セット
                        Call SetNskBdStruct(WW_DS.Tables(0).Rows(i), WW_NskBdData)

                        '-------------------------------------------------------------
                        ' 商品マスタの棚卸方法により処理を変える
                        '-------------------------------------------------------------
                        If WW_NskBdData.M52_TANA_HOU = FKDef.genmTanaHou.Lot Then       ' LOT単価
                            '------------------------------------------------------------------------
                            '　LOT単価にて再計算
                            '------------------------------------------------------------------------
                            If WW_NskBdData.R31_LOT_GENTANKA <> 0 Then
                                ' The first stage fires when the lot quantity price differs from
                                ' TANKA, or when a "P" line's amount SUR times the price differs
                                ' from KIN. For example, TANKA 200, lot price 200, SUR 5 and KIN
                                ' 1000 does not fire.
                                If WW_NskBdData.R31_LOT_GENTANKA <> WW_NskBdData.TANKA Or _
                                   (WW_NskBdData.G_TANKA_FL = "P" AndAlso CDec(COM07_RoundDecimal(WW_NskBdData.SUR * WW_NskBdData.R31_LOT_GENTANKA, 0, CType(WW_NskBdData.M52_KNG_HSU_FL, Com07.Com07_RoundKbn), False)) <> WW_NskBdData.KIN) Then
                                    ' 単価を更新
                                    WW_NskBdData.TANKA = WW_NskBdData.R31_LOT_GENTANKA
                                    ' A "K" line gets the new TANKA, and its TANKA_JUR and KIN are
                                    ' rebuilt from JUR only when the lot weight price is non-zero;
                                    ' otherwise KIN and ZEIOFF keep their stored values.
                                    If WW_NskBdData.G_TANKA_FL = "K" Then
                                        If WW_NskBdData.R31_LOT_GENTANKA_JUR <> 0 Then
                                            WW_NskBdData.TANKA_JUR = WW_NskBdData.R31_LOT_GENTANKA_JUR
                                            WW_NskBdData.KIN = CDec(COM07_RoundDecimal(WW_NskBdData.JUR * WW_NskBdData.R31_LOT_GENTANKA_JUR, 0, CType(WW_NskBdData.M52_KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                            WW_NskBdData.ZEIOFF = WW_NskBdData.KIN
                                        End If
                                    Else
                                        WW_NskBdData.KIN = CDec(COM07_RoundDecimal(WW_NskBdData.SUR * WW_NskBdData.R31_LOT_GENTANKA, 0, CType(WW_NskBdData.M52_KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                        WW_NskBdData.ZEIOFF = WW_NskBdData.KIN
                                    End If
                                    ' workテーブルを更新
                                    Call WW_NskHdData.Bd.Add(WW_NskBdData)
                                    ' Jumps to Next_i so the weight stage below cannot add the
                                    ' same line a second time.
                                    GoTo Next_i
                                End If
                            End If

                            ' Reached when the lot quantity price is 0 or the first stage found
                            ' nothing to change. When the stored weight price differs, KIN is
                            ' rebuilt from JUR times the lot weight price whatever G_TANKA_FL
                            ' holds. The amount comparison applies only to "K" lines.
                            If WW_NskBdData.R31_LOT_GENTANKA_JUR <> 0 Then
                                If WW_NskBdData.R31_LOT_GENTANKA_JUR <> WW_NskBdData.TANKA_JUR Or _
                                    (WW_NskBdData.G_TANKA_FL = "K" AndAlso CDec(COM07_RoundDecimal(WW_NskBdData.JUR * WW_NskBdData.R31_LOT_GENTANKA_JUR, 0, CType(WW_NskBdData.M52_KNG_HSU_FL, Com07.Com07_RoundKbn), False)) <> WW_NskBdData.KIN) Then
                                    ' 単価を更新
                                    WW_NskBdData.TANKA_JUR = WW_NskBdData.R31_LOT_GENTANKA_JUR
                                    WW_NskBdData.KIN = CDec(COM07_RoundDecimal(WW_NskBdData.JUR * WW_NskBdData.R31_LOT_GENTANKA_JUR, 0, CType(WW_NskBdData.M52_KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                    WW_NskBdData.ZEIOFF = WW_NskBdData.KIN
                                    ' workテーブルを更新
                                    Call WW_NskHdData.Bd.Add(WW_NskBdData)
                                End If
                            End If

                        ElseIf WW_NskBdData.M52_TANA_HOU = FKDef.genmTanaHou.LastSir Then           ' 最終仕入単価
                            '------------------------------------------------------------------------
                            '　最終仕入単価にて再計算(仕入のGetDataForUpdateSir()をコピー)
                            '------------------------------------------------------------------------
                            Dim ndTnk As Decimal = 0
                            If WW_NskBdData.G_TANKA_FL = "K" Then
                                '------------------------
                                '　原単価計算区分=重量
                                '------------------------
                                ' 単価の再計算を行う 
                                ndTnk = WW_NskBdData.SIR_TANKA_JUR
                                ' Weight case: the line is collected when the purchase weight
                                ' price differs from TANKA_JUR or JUR times it, rounded with the
                                ' product's mode to 0 places, differs from KIN. TANKA itself is
                                ' left as stored.
                                If ndTnk <> 0 AndAlso
                                   (ndTnk <> WW_NskBdData.TANKA_JUR Or
                                    CDec(COM07_RoundDecimal(WW_NskBdData.JUR * ndTnk, 0, CType(WW_NskBdData.M52_KNG_HSU_FL, Com07.Com07_RoundKbn), False)) <> WW_NskBdData.KIN) Then
                                    ' 単価を更新
                                    WW_NskBdData.TANKA_JUR = ndTnk
                                    WW_NskBdData.KIN = CDec(COM07_RoundDecimal(WW_NskBdData.JUR * ndTnk, 0, CType(WW_NskBdData.M52_KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                    WW_NskBdData.ZEIOFF = WW_NskBdData.KIN
                                    ' workテーブルを更新
                                    Call WW_NskHdData.Bd.Add(WW_NskBdData)
                                End If
                            Else
                                '------------
                                '　数量単価
                                '------------
                                ' 単価の再計算を行う 
                                ndTnk = WW_NskBdData.SIR_TANKA
                                ' Quantity case: for example, SUR 3 with purchase price 150 gives
                                ' a product of 450. If TANKA is 150 and KIN already 450 the line
                                ' is skipped; otherwise TANKA, KIN and ZEIOFF are rewritten and
                                ' TANKA_JUR is left as stored.
                                If ndTnk <> 0 AndAlso
                                   (ndTnk <> WW_NskBdData.TANKA Or
                                    CDec(COM07_RoundDecimal(WW_NskBdData.SUR * ndTnk, 0, CType(WW_NskBdData.M52_KNG_HSU_FL, Com07.Com07_RoundKbn), False)) <> WW_NskBdData.KIN) Then
                                    ' 単価を更新
                                    WW_NskBdData.TANKA = ndTnk
                                    WW_NskBdData.KIN = CDec(COM07_RoundDecimal(WW_NskBdData.SUR * ndTnk, 0, CType(WW_NskBdData.M52_KNG_HSU_FL, Com07.Com07_RoundKbn), False))
                                    WW_NskBdData.ZEIOFF = WW_NskBdData.KIN
                                    ' workテーブルを更新
                                    Call WW_NskHdData.Bd.Add(WW_NskBdData)
                                End If
                            End If

                        End If
' Target of the GoTo from the first lot stage; every row, changed or not, continues to the
' progress update from here.
Next_i:

                    End With

                    '=== 進捗状況表示 ===
                    Call WW_frm.ShowProgress(enmStepNo.RecalcNskTanka, i + 1, WW_DS.Tables(0).Rows.Count)
                    ' DoEvents lets the progress form handle the cancel click between rows; the
                    ' flag is checked right after.
                    Application.DoEvents()                          ' アプリが他の処理をできるようにする
                    If WW_frm.CancelClicked = True Then             ' 中止ボタン押下判定
                        ' Cancel returns 100. Earlier flushed slips stay updated, but the slip
                        ' still being collected is dropped because Exit Try skips the final flush.
                        WW_Ret = 100
                        PO_ErrMsg = "処理を中止しました。" & vbNewLine & "（キャンセル押下までの更新のみ完了しています）"
                        Exit Try
                    End If

                Next i

                ' --
                ' 最後の入出庫伝票データ更新処理(ループを抜けると更新できないため)
                ' --
                If WW_NskHdData.Bd.Count > 0 Then

                    WW_RetUpd = UpdateNskData(WW_NskHdData, PO_ErrMsg)
                    Select Case WW_RetUpd
                        Case -150, -100
                            WW_Ret = WW_RetUpd
                            Exit Try
                        Case 0
                        Case Else
                            Exit Try
                    End Select

                    ' 実行ログに書きこみ
                    Call WriteJikkouLog_Data_Nsk(WW_LogFile, WW_NskHdData)

                    ' 件数カウントアップ
                    PO_NskBdUpdCnt += WW_NskHdData.Bd.Count
                    PO_NskHdUpdCnt += 1

                End If
            End If

            ' Success, including the case where rows were read but none needed changing.
            WW_Ret = 0
            Exit Try

        Catch ex As Exception
            ' The message combines the exception text with the type and name from frame 0 of a new
            ' StackTrace, which is RecalcNskKin itself.
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame
            sf = st.GetFrame(0)
            PO_ErrMsg = PO_ErrMsg & sf.GetMethod().ReflectedType.ToString() & vbCrLf
            PO_ErrMsg = PO_ErrMsg & sf.GetMethod().Name
            Exit Try
        Finally
            ' データセットオブジェクト開放
            Try
                ' Each release runs in its own Try, so a failure in one does not stop the form
                ' from closing or the log from being closed.
                If WW_DS IsNot Nothing Then
                    WW_DS.Dispose()
                    WW_DS = Nothing
                End If
            Catch ex As Exception
            End Try

            ' フォームオブジェクト開放
            Try
                If WW_frm IsNot Nothing Then
                    WW_frm.Close()
                    WW_frm = Nothing
                End If
            Catch ex As Exception
            End Try

            ' 実行ログクローズ
            Try
                If WW_LogFile IsNot Nothing Then
                    WW_LogFile.Close()
                    WW_LogFile = Nothing
                End If
            Catch ex As Exception
            End Try

        End Try

        ' 処理結果 返却
        Return WW_Ret

    End Function

    ''' <summary>
    ''' Selectクエリー作成
    ''' </summary>
    ''' <param name="PI_SijiJoken">     (INP)指示条件 </param>
    ''' <returns>SELECT句</returns>
    ''' <remarks></remarks>
    Private Function MakeSqlRead_Nsk(ByVal PI_SijiJoken As gtypSijiJoken) As String
        ' Builds the single SELECT for RecalcNskKin. It reads in/out lines of DENKU_CD '712' on
        ' '712' slips, joined to the product, lot row and newest qualifying purchase, filtered by
        ' company, date range and optional business unit, and ordered so each slip's lines are
        ' consecutive.
        Dim SbSQL As New System.Text.StringBuilder()

        ' 指示条件の文字列をSQL用にエスケープ
        PI_SijiJoken.JIGYOSYO_CD = EscapeSqlStr(PI_SijiJoken.JIGYOSYO_CD)
        PI_SijiJoken.DEN_YMD_Fr = EscapeSqlStr(PI_SijiJoken.DEN_YMD_Fr)
        PI_SijiJoken.DEN_YMD_To = EscapeSqlStr(PI_SijiJoken.DEN_YMD_To)

        SbSQL.Length = 0

        '----------------SELECT----------------
        SbSQL.AppendLine("SELECT ")
        SbSQL.AppendLine(" NSH.DATA_NO, ")                                                              ' データNo
        SbSQL.AppendLine(" NSH.DEN_YMD, ")                                                              ' 伝票日付
        SbSQL.AppendLine(" NSH.DEN_NO, ")                                                               ' 伝票No
        SbSQL.AppendLine(" NSH.SYUSOUKO_CD, ")                                                          ' 出庫倉庫CD
        SbSQL.AppendLine(" NSB.MEI_SEQ, ")                                                              ' 明細シーケンス
        SbSQL.AppendLine(" NSB.LINE_NO, ")                                                              ' 行№            
        SbSQL.AppendLine(" NSB.HIN_CD, ")                                                               ' 商品ｺｰﾄﾞ
        SbSQL.AppendLine(" NSB.G_TANKA_FL, ")                                                           ' 原単価ﾌﾗｸﾞ
        SbSQL.AppendLine(" NSB.JUR, ")                                                                  ' 重量
        SbSQL.AppendLine(" NSB.SUR, ")                                                                  ' 数量
        SbSQL.AppendLine(" NSB.TANKA, ")                                                                ' 単価
        SbSQL.AppendLine(" NSB.TANKA_JUR, ")                                                            ' 重量単価
        SbSQL.AppendLine(" NSB.KIN, ")                                                                  ' 金額
        SbSQL.AppendLine(" NSB.ZEIOFF, ")                                                               ' 金額（本体価格）
        ' --------------------------------------------------- DB項目(M52_HIN)
        SbSQL.AppendLine(" ISNULL(HN.TANA_HOU,0) AS Hin_TANA_HOU, ")                                    ' 357:商品マスタ.棚卸方法F　（1:数量 総平均単価/重量 総平均単価、30:数量 総平均単価、50:数量 重量計算）
        ' The rounding flag is read per line from that line's product and used for every amount
        ' computed on that line.
        SbSQL.AppendLine(" ISNULL(HN.KNG_HSU_FL,0) AS Hin_KNG_HSU_FL, ")                                ' 321:金額単価計算区分
        ' --------------------------------------------------- DB項目(R31_SOUKO_HIN)
        SbSQL.AppendLine(" ISNULL(R31.LOT_GENTANKA,0) AS R31_LOT_GENTANKA, ")                           ' 倉庫品.Lot原単価
        SbSQL.AppendLine(" ISNULL(R31.LOT_GENTANKA_JUR,0) AS R31_LOT_GENTANKA_JUR, ")                   ' 倉庫品.Lot原単価_重量
        ' --------------------------------------------------- DB項目(D32_SIR_BD)
        SbSQL.AppendLine(" ISNULL(SIR.HAIFU_TANKA,0) AS SIR_TANKA ")                                    ' 仕入配賦単価
        SbSQL.AppendLine(" , ISNULL(SIR.JUR_HAIFU_TANKA,0) AS SIR_TANKA_JUR ")                          ' 仕入配賦単価（重量単価計算）
        '----------------FROM----------------
        SbSQL.AppendLine("FROM ")
        '--------------------------------------------------------------------------------------------------
        ' 入出庫データ関連
        '--------------------------------------------------------------------------------------------------
        SbSQL.AppendLine(" D41_NYUSYU_HD AS NSH ")                                                      ' 入出庫データヘッダー
        '
        SbSQL.AppendLine(" INNER JOIN D42_NYUSYU_BD AS NSB ON ")                                        ' 入出庫データボディ
        SbSQL.AppendLine("   NSB.DATA_NO = NSH.DATA_NO AND ")
        SbSQL.AppendLine("   NSB.KAISYA_CD = '" & gstrKaiCd & "' ")
        '
        SbSQL.AppendLine(" INNER JOIN M52_HIN AS HN ON ")                                               ' 商品マスタ
        SbSQL.AppendLine("   HN.HIN_CD = NSB.HIN_CD AND ")
        SbSQL.AppendLine("   HN.KAISYA_CD = '" & gstrKaiCd & "' ")
        '
        SbSQL.AppendLine(" LEFT JOIN ( ")                                                               ' 倉庫品
        SbSQL.AppendLine("  SELECT ")
        SbSQL.AppendLine("   SH.*  ")
        SbSQL.AppendLine("  FROM R31_SOUKO_HIN AS SH ")

        SbSQL.AppendLine("  INNER JOIN M52_HIN AS HN ON ")                                               ' 商品マスタ

        SbSQL.AppendLine("   SH.HIN_CD = HN.HIN_CD AND ")
        ' The lot row is taken only for products with TANA_HOU 21 and the listed DENKU_CD values,
        ' and matched by product, LOT_NO and LOT_RENBAN. Method-1 products therefore get lot
        ' prices of 0.
        SbSQL.AppendLine("   HN.TANA_HOU = 21  AND ")                                                   ' 棚卸方法:数量 移動平均法 
        SbSQL.AppendLine("   HN.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine("  WHERE  ")
        SbSQL.AppendLine("  SH.KAISYA_CD = '" & gstrKaiCd & "' AND ")
        SbSQL.AppendLine("  SH.DENKU_CD IN('110','120','130','711','A10') ")
        SbSQL.AppendLine("  ) AS R31 ")
        SbSQL.AppendLine("  ON NSB.HIN_CD = R31.HIN_CD")
        SbSQL.AppendLine("  AND NSB.LOT_NO = R31.LOT_NO ")
        SbSQL.AppendLine("  AND NSB.LOT_RENBAN = R31.LOT_RENBAN")
        '
        SbSQL.AppendLine(" LEFT JOIN (  ")                                                              ' 仕入データ
        SbSQL.AppendLine("  SELECT ")
        ' Ranking restarts for each product and in/out slip, newest purchase first by date,
        ' DATA_NO, LINE_NO and MEI_SEQ; the outer join keeps ROW 1 only.
        SbSQL.AppendLine("   ROW_NUMBER() OVER ( ")
        SbSQL.AppendLine("   PARTITION BY D32.HIN_CD,D41.DATA_NO ")
        SbSQL.AppendLine("   ORDER BY D31.DEN_YMD DESC, D31.DATA_NO DESC, D32.LINE_NO DESC, D32.MEI_SEQ DESC) AS ROW ")
        SbSQL.AppendLine("   ,D32.HIN_CD ")                                                             ' 商品コード
        SbSQL.AppendLine("   ,D32.KAISYA_CD ")                                                          ' 会社コード
        SbSQL.AppendLine("   ,D31.DEN_YMD  ")                                                           ' 伝票日付
        SbSQL.AppendLine("   ,D32.HAIFU_TANKA ")
        SbSQL.AppendLine("   ,D32.JUR_HAIFU_TANKA ")                                                    ' 仕入配賦単価/重量計算（１行単位）商品マスタの原価計算方法='数量 総平均単価/重量 総平均単価(1)'の時のみ
        SbSQL.AppendLine("   ,D32.JUR ")                                                                ' 重量
        SbSQL.AppendLine("   ,D32.SUR ")                                                                ' 数量
        SbSQL.AppendLine("   ,D32.ZEIOFF ")                                                             ' 金額
        SbSQL.AppendLine("   ,D32.CHG_YMD ")
        SbSQL.AppendLine("   ,D41.DATA_NO ")
        SbSQL.AppendLine(" FROM ")
        SbSQL.AppendLine("  D32_SIR_BD D32 ")
        SbSQL.AppendLine("  INNER JOIN M52_HIN AS HN ON ")
        SbSQL.AppendLine("   D32.HIN_CD = HN.HIN_CD AND ")
        ' Only purchase lines of TANA_HOU 1 products whose DENKU_CD has TANKA_UPD_FL 1 are
        ' candidates, so TANA_HOU 21 products get SIR prices of 0.
        SbSQL.AppendLine("   HN.TANA_HOU = 1  AND ")
        SbSQL.AppendLine("   HN.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine("  INNER JOIN C06_DENKU AS C06 ON ")
        SbSQL.AppendLine("   D32.DENKU_CD = C06.DENKU_CD AND ")
        SbSQL.AppendLine("   C06.TANKA_UPD_FL = 1 AND ")
        SbSQL.AppendLine("   C06.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine("  INNER JOIN D31_SIR_HD AS D31 ON ")
        SbSQL.AppendLine("   D32.DATA_NO = D31.DATA_NO AND ")
        SbSQL.AppendLine("   D31.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine("  INNER JOIN D42_NYUSYU_BD AS D42 ON ")
        SbSQL.AppendLine("   D42.HIN_CD = D32.HIN_CD AND ")
        ' The subquery is limited to '712' in/out lines, matching the outer WHERE, so rankings are
        ' built only for slips that can be returned.
        SbSQL.AppendLine("   D42.DENKU_CD = '712' AND ")
        SbSQL.AppendLine("   D42.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine("  INNER JOIN D41_NYUSYU_HD AS D41 ON ")
        SbSQL.AppendLine("   D42.DATA_NO = D41.DATA_NO AND ")
        ' A purchase qualifies only when its slip date is on or before the in/out slip date, so
        ' later purchases never price an earlier movement.
        SbSQL.AppendLine("   D31.DEN_YMD <= D41.DEN_YMD AND ")
        SbSQL.AppendLine("   D41.DEN_YMD >= '" & PI_SijiJoken.DEN_YMD_Fr & "' AND ")
        SbSQL.AppendLine("   D41.DEN_YMD <= '" & PI_SijiJoken.DEN_YMD_To & "' AND ")
        ' The optional business-unit condition is repeated here so the ranking covers the same
        ' slips as the outer query.
        If PI_SijiJoken.JIGYOSYO_CD.Trim <> "" Then
            SbSQL.AppendLine("   D41.JIGYOU_CD = '" & PI_SijiJoken.JIGYOSYO_CD.Trim & "' AND ")
        End If
        SbSQL.AppendLine("   D41.KAISYA_CD = '" & gstrKaiCd & "' ")
        SbSQL.AppendLine(" ) AS SIR  ")
        SbSQL.AppendLine("  ON SIR.HIN_CD = NSB.HIN_CD ")
        SbSQL.AppendLine("  AND SIR.KAISYA_CD = NSB.KAISYA_CD ")
        SbSQL.AppendLine("  AND SIR.DATA_NO = NSH.DATA_NO ")
        SbSQL.AppendLine("  AND SIR.ROW = 1 ")

        '----------------WHERE----------------
        SbSQL.AppendLine("WHERE ")
        SbSQL.AppendLine(" RTRIM(NSB.HIN_CD) <> '' AND ")                                               ' 商品コードが入力されている
        ' Both the slip header and the detail must carry DENKU_CD '712'; other in/out slips are
        ' not recalculated by this routine.
        SbSQL.AppendLine(" NSH.DENKU_CD = '712' AND ")                                                  ' 伝区
        SbSQL.AppendLine(" NSB.DENKU_CD = '712' AND ")
        SbSQL.AppendLine(" (HN.TANA_HOU = 1 OR HN.TANA_HOU = 21 ) AND ")
                                                                                                        ' 商品マスタ棚卸方法= "数量 総平均2重量"（1）、数量 移動平均(21)
        SbSQL.AppendLine(" NSH.DEN_YMD >= '" & PI_SijiJoken.DEN_YMD_Fr & "' AND ")                       ' 伝票日付FROM（指示条件）
        SbSQL.AppendLine(" NSH.DEN_YMD <= '" & PI_SijiJoken.DEN_YMD_To & "' AND ")                       ' 伝票日付TO（指示条件）
        ' JIGYOU_CD is inserted only when given; the company condition stays last so the trailing
        ' AND of each fragment is always followed by a term.
        If PI_SijiJoken.JIGYOSYO_CD.Trim <> "" Then
            SbSQL.AppendLine(" NSH.JIGYOU_CD = '" & PI_SijiJoken.JIGYOSYO_CD.Trim & "' AND ")
        End If
        SbSQL.AppendLine(" NSH.KAISYA_CD = '" & gstrKaiCd & "' ")                                        ' 会社
        '----------------ORDER BY----------------
        SbSQL.AppendLine("ORDER BY ")
        ' RecalcNskKin depends on this order: DATA_NO after DEN_YMD and DEN_NO keeps a slip's
        ' lines together, and LINE_NO, MEI_SEQ fix their order in Bd and the log.
        SbSQL.AppendLine(" NSH.DEN_YMD, NSH.DEN_NO, NSH.DATA_NO, NSB.LINE_NO, NSB.MEI_SEQ ")

        Return SbSQL.ToString

    End Function

    ''' <summary>
    ''' 指定した入出庫伝票データ内容を明細構造体にセット
    ''' </summary>
    ''' <param name="PI_dr">     (INP)処理対象データのデータロウ </param>
    ''' <param name="PO_HdStruct">     (OUT)入出庫伝票ヘッダ構造体 </param>
    ''' <remarks></remarks>
    Private Sub SetNskHdStruct(ByRef PI_dr As DataRow, ByRef PO_HdStruct As typNskHd)
        ' Initialize also replaces Bd with an empty list, so loading a new header discards the
        ' previous slip's collected lines after they were flushed.
        PO_HdStruct.Initialize()
        With PI_dr
            PO_HdStruct.DATA_NO = CInt(.Item("DATA_NO"))
            PO_HdStruct.DEN_YMD = CStr(.Item("DEN_YMD")).Trim
            PO_HdStruct.DEN_NO = CInt(.Item("DEN_NO"))
            PO_HdStruct.SYUSOUKO_CD = CStr(.Item("SYUSOUKO_CD")).Trim
        End With
    End Sub

    ''' <summary>
    ''' 指定した入出庫伝票データ内容を明細構造体にセット
    ''' </summary>
    ''' <param name="PI_dr">     (INP)処理対象データのデータロウ </param>
    ''' <param name="PO_BdStruct">     (OUT)入出庫伝票ボディ構造体 </param>
    ''' <remarks></remarks>
    Private Sub SetNskBdStruct(ByVal PI_dr As DataRow, ByRef PO_BdStruct As typNskBd)
        ' G_TANKA_FL is taken untrimmed, so it matches "K" or "P" only when the column holds
        ' exactly that character. The Old fields read the same columns as TANKA, TANKA_JUR and
        ' KIN, so they record the pre-update values.
        PO_BdStruct.Initialize()
        With PI_dr
            PO_BdStruct.MEI_SEQ = CInt(.Item("MEI_SEQ"))
            PO_BdStruct.LINE_NO = CInt(.Item("LINE_NO"))
            PO_BdStruct.HIN_CD = CStr(.Item("HIN_CD")).Trim
            PO_BdStruct.G_TANKA_FL = CStr(.Item("G_TANKA_FL"))
            PO_BdStruct.JUR = CDec(.Item("JUR"))
            PO_BdStruct.SUR = CDec(.Item("SUR"))
            PO_BdStruct.TANKA = CDec(.Item("TANKA"))
            PO_BdStruct.TANKA_JUR = CDec(.Item("TANKA_JUR"))
            PO_BdStruct.KIN = CDec(.Item("KIN"))
            PO_BdStruct.ZEIOFF = CDec(.Item("ZEIOFF"))

            PO_BdStruct.TANKA_Old = CDec(.Item("TANKA"))
            PO_BdStruct.TANKA_JUR_Old = CDec(.Item("TANKA_JUR"))
            PO_BdStruct.KIN_Old = CDec(.Item("KIN"))

            PO_BdStruct.M52_KNG_HSU_FL = CType(.Item("Hin_KNG_HSU_FL"), FKDef.genmKngHsuFl)
            PO_BdStruct.M52_TANA_HOU = CType(.Item("Hin_TANA_HOU"), FKDef.genmTanaHou)      ' 商品マスタ.棚卸方法F　（1:数量 総平均単価/重量 総平均単価、30:数量 総平均単価、50:数量 重量計算）
            PO_BdStruct.R31_LOT_GENTANKA = CDec(.Item("R31_LOT_GENTANKA"))
            PO_BdStruct.R31_LOT_GENTANKA_JUR = CDec(.Item("R31_LOT_GENTANKA_JUR"))
            PO_BdStruct.SIR_TANKA = CDec(.Item("SIR_TANKA"))
            PO_BdStruct.SIR_TANKA_JUR = CDec(.Item("SIR_TANKA_JUR"))
        End With
    End Sub

    ''' <summary>
    ''' 出庫伝票データの内容を更新する
    ''' </summary>
    ''' <param name="PI_NskHd">       (INP)入出庫データ（UPDATE処理用） </param>
    ''' <param name="PO_ErrMsg">      (OUT)エラーメッセージ </param>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Private Function UpdateNskData(ByVal PI_NskHd As typNskHd, ByRef PO_ErrMsg As String) As Integer
        ' Writes one collected in/out slip back. It reloads the slip through
        ' g_clsNsk.GetOneDenpyo, copies TANKA, TANKA_JUR, KIN and ZEIOFF onto each detail whose
        ' MEI_SEQ matches, flags those details and the header for update, and saves with
        ' UpdateOneDenpyo. The result is 0, -150, -100 or -255.
        Dim WW_Ret As Integer = -255                                                ' 予期せぬｴﾗｰ
        Dim WW_RetUpd As Integer

        Dim WW_SvrTime As String
        Dim WW_NskHdData As CLS_D41_Nsk.gtypNskHd = New CLS_D41_Nsk.gtypNskHd       ' 更新用入出庫伝票クラス

        Try

            PO_ErrMsg = ""
            ' One server time is taken before the reload and passed to UpdateOneDenpyo for the
            ' whole slip.
            WW_SvrTime = gcnnMain.GetSvrTime(False)                                 ' サーバー時刻取得

            ' -------------------------------
            ' 入出庫データ更新用にデータ取得
            ' -------------------------------
            WW_RetUpd = g_clsNsk.GetOneDenpyo(PI_NskHd.DATA_NO, WW_NskHdData, PO_ErrMsg, False)
            ' 0 continues. 15 is treated as "slip not found" and gets a message with the DATA_NO.
            ' Any other code returns -255 with the message GetOneDenpyo left.
            Select Case WW_RetUpd
                Case 0
                Case 15
                    ' データ無し→エラー
                    PO_ErrMsg = "更新対象の入出庫データを取得できませんでした。(データNo＝" & PI_NskHd.DATA_NO & ")"
                    Exit Try
                Case Else
                    ' エラー
                    Exit Try
            End Select

            ' -------------------------------
            ' 入出庫データ更新
            ' -------------------------------
            For i As Integer = 0 To PI_NskHd.Bd.Count - 1
                ' 更新対象明細データの処理
                For j As Integer = 0 To WW_NskHdData.Bd.Count - 1
                    Dim WW_Key = New CLS_D41_Nsk.gtypNskBd
                    ' The detail is copied into WW_Key, changed and written back at index j; only
                    ' that write-back puts the new values into the slip being saved.
                    WW_Key = CType(WW_NskHdData.Bd(j), CLS_D41_Nsk.gtypNskBd)
                    If PI_NskHd.Bd(i).MEI_SEQ = WW_Key.MEI_SEQ Then         ' 明細SEQが等しい場合

                        '--　値をセット　－
                        WW_Key.TANKA = PI_NskHd.Bd(i).TANKA                         ' 単価
                        WW_Key.TANKA_JUR = PI_NskHd.Bd(i).TANKA_JUR                 ' 重量単価
                        WW_Key.KIN = PI_NskHd.Bd(i).KIN                             ' 金額
                        WW_Key.ZEIOFF = PI_NskHd.Bd(i).ZEIOFF                       ' 金額（本体価格）
                        WW_Key.KousinSiji = CLS_D41_Nsk.enmKouSiji.Upd              ' UPDATE処理
                        WW_NskHdData.Bd(j) = WW_Key
                        Exit For
                    End If
                Next j
            Next i
            ' 入出庫伝票明細更新
            WW_NskHdData.KousinSiji = CLS_D41_Nsk.enmKouSiji.Upd
            ' Only 0 counts as success. -150 and -100 are returned so RecalcNskKin stops with that
            ' code, and anything else gives -255.
            WW_RetUpd = g_clsNsk.UpdateOneDenpyo(WW_NskHdData, WW_SvrTime, True, PO_ErrMsg)
            Select Case WW_RetUpd
                Case 0
                    ' 処理なし
                Case -150, -100
                    WW_Ret = WW_RetUpd
                    Exit Try
                Case Else
                    Exit Try
            End Select

            WW_Ret = 0
            Exit Try

        Catch ex As Exception
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf
            Dim st As New System.Diagnostics.StackTrace()
            Dim sf As System.Diagnostics.StackFrame
            sf = st.GetFrame(0)
            PO_ErrMsg = PO_ErrMsg & sf.GetMethod().ReflectedType.ToString() & vbCrLf
            PO_ErrMsg = PO_ErrMsg & sf.GetMethod().Name
            Exit Try
        End Try

        ' 処理結果 返却
        Return WW_Ret
    End Function

    ''' <summary>
    ''' 実行ログヘッダに書き込みを行う
    ''' </summary>
    ''' <param name="PI_logfile">   (INOUT)実行ログオブジェクト </param>
    ''' <remarks></remarks>
    Private Sub WriteJikkouLog_Header_Nsk(ByRef PI_logfile As System.IO.StreamWriter)
        ' Writes the title and column captions once per run; caption widths match the paddings
        ' used in WriteJikkouLog_Data_Nsk.
        PI_logfile.WriteLine("")
        PI_logfile.WriteLine("==============================================================================================================================================================================")
        PI_logfile.WriteLine(" 更新前後の入出庫明細の内容")
        PI_logfile.WriteLine("==============================================================================================================================================================================")
        PI_logfile.WriteLine("")
        PI_logfile.WriteLine(" <--------------- ヘッダ ----------------------> <------------------------- ボディ -----------------------------------------------------------------------------------------> ")
        PI_logfile.WriteLine("  <ﾃﾞｰﾀNo>   <伝票No>  <出庫倉庫CD>   <伝票日付> <行No>  <明細SEQ>  <商品CD>           <単価_Old>  <重量単価_Old>    <金額_Old>     <単価_New>  <重量単価_New>    <金額_New> ")
    End Sub

    ''' <summary>
    ''' 実行ログ書き込み（明細行）
    ''' </summary>
    ''' <param name="PI_logfile">      (INOUT)実行ログオブジェクト </param>
    ''' <param name="PI_NskHd">        (INP)明細行データ </param>
    ''' <remarks></remarks>
    Private Sub WriteJikkouLog_Data_Nsk(ByRef PI_logfile As System.IO.StreamWriter, ByVal PI_NskHd As typNskHd)
        ' The first changed line of a slip prints DATA_NO, DEN_NO, the out-warehouse code and the
        ' date; later lines blank those columns with Space(9), Space(9), Space(14) and Space(8).
        ' Alignment therefore holds only when DEN_YMD is 8 characters.
        For i As Integer = 0 To PI_NskHd.Bd.Count - 1
            If i = 0 Then
                ' Both unit prices print with "#,##0.0000" and the amount with "#,##0", each
                ' padded to 13. TANKA_JUR 2.5 prints as "2.5000" and KIN 12345 as "12,345".
                PI_logfile.WriteLine(" " & CStr(PI_NskHd.DATA_NO).PadLeft(9) & _
                                     "  " & CStr(PI_NskHd.DEN_NO).PadLeft(9) & _
                                     "  " & PI_NskHd.SYUSOUKO_CD.PadRight(14) & _
                                     "  " & PI_NskHd.DEN_YMD & _
                                     "  " & CStr(PI_NskHd.Bd(i).LINE_NO).PadLeft(6) & _
                                     "  " & CStr(PI_NskHd.Bd(i).MEI_SEQ).PadLeft(9) & _
                                     "  " & PI_NskHd.Bd(i).HIN_CD.Trim.PadRight(14) & _
                                     "  " & Format(PI_NskHd.Bd(i).TANKA_Old, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_NskHd.Bd(i).TANKA_JUR_Old, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_NskHd.Bd(i).KIN_Old, "#,##0").PadLeft(13) & _
                                     "  " & Format(PI_NskHd.Bd(i).TANKA, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_NskHd.Bd(i).TANKA_JUR, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_NskHd.Bd(i).KIN, "#,##0").PadLeft(13) & _
                                     " ")
            Else
                PI_logfile.WriteLine(" " & Space(9) & _
                                     "  " & Space(9) & _
                                     "  " & Space(14) & _
                                     "  " & Space(8) & _
                                     "  " & CStr(PI_NskHd.Bd(i).LINE_NO).PadLeft(6) & _
                                     "  " & CStr(PI_NskHd.Bd(i).MEI_SEQ).PadLeft(9) & _
                                     "  " & PI_NskHd.Bd(i).HIN_CD.Trim.PadRight(14) & _
                                     "  " & Format(PI_NskHd.Bd(i).TANKA_Old, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_NskHd.Bd(i).TANKA_JUR_Old, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_NskHd.Bd(i).KIN_Old, "#,##0").PadLeft(13) & _
                                     "  " & Format(PI_NskHd.Bd(i).TANKA, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_NskHd.Bd(i).TANKA_JUR, "#,##0.0000").PadLeft(13) & _
                                     "  " & Format(PI_NskHd.Bd(i).KIN, "#,##0").PadLeft(13) & _
                                     " ")
            End If
        Next i
    End Sub


#End Region

End Module

' Defines the print-condition structure and enums for the product profit list, plus private
' functions that each build and run one UPDATE on the work table WLZ21_SONEKI. Every UPDATE is
' limited to rows for the current terminal (FK01.gstrTanmatu) and company (FK01.gstrKaiCd). Each
' function returns 0 on success or -255 with a message in PO_ErrMsg, and none starts a
' transaction, so the caller must provide one. Order matters because the statements read each
' other's output. LSR_LINE_NO_TO must be set before LSR_TANKA_TO is looked up. The unit prices and
' LSR_TANKA_FROM/TO must be filled before the two amount updates multiply quantities by them.
Option Explicit On
Imports System.Text

Partial Module BalanceUpdateQueries
    ''' <summary>
    ''' Joken is a structure, so assignment copies it, and Initialize must be called on the instance
    ''' that is actually kept.
    ''' </summary>
    Public Structure Joken
        Public Tyohyo As PrintTargetKind     '○帳票種別用  
        Public KikanFrZen As String   '期間Fr(前期)
        Public KikanFr As String      '期間Fr    /YYYYMM
        Public KikanTo As String      '期間To    /YYYYMM
        Public HinCdFr As String      '品番Fr
        Public HinCdTo As String      '品番To
        Public HinKbn1 As String      '品種区分1
        Public HinKbn2 As String      '品種区分2
        Public HinKbn3 As String      '品種区分3
        Public HinKbn4 As String      '品種区分4
        Public HinKbn5 As String      '品種区分5
        Public Ritubasui As Boolean   '利益率対象外
        Public Ritu As Integer        '利益率
        Public RituSwitch As RituSwitch   '利益率Switch
        Public JogaiZero As Boolean   '前残金額0は帳票対象外  
        Public Sort As Sort           'ソート順 
        Public Reyout As Reyout       'レイアウト
        Public NyuSyu As Boolean      '入出荷区分(False入荷扱い / True出荷扱い)
        Public HinBnrNo As Integer

        ''' <summary>
        ''' Without this, a new Joken has Nothing in its strings and Tyohyo = Bnr1 (0); this sets
        ''' empty strings, Tyohyo = Hin, Over, ByCode, Keiri, NyuSyu = True and HinBnrNo = 1.
        ''' </summary>
        Public Sub Initialize()
            Tyohyo = PrintTargetKind.Hin
            KikanFrZen = ""
            KikanFr = ""
            KikanTo = ""
            HinCdFr = ""
            HinCdTo = ""
            HinKbn1 = ""
            HinKbn2 = ""
            HinKbn3 = ""
            HinKbn4 = ""
            HinKbn5 = ""
            Ritubasui = False
            Ritu = 0
            ' The fields RituSwitch, Sort and Reyout have the same names as their enums, so an
            ' unqualified name would mean the field; the enum has to be reached through the module
            ' name.
            Me.RituSwitch = BalanceUpdateQueries.RituSwitch.Over  '指定％以上
            JogaiZero = False
            Me.Sort = BalanceUpdateQueries.Sort.ByCode       '商品ｺｰﾄﾞ順
            Me.Reyout = BalanceUpdateQueries.Reyout.Keiri
            NyuSyu = True
            HinBnrNo = 1
        End Sub
    End Structure

    ''' <summary>
    ''' Keiri is 0, so an uninitialised Joken already holds the same layout that Initialize sets.
    ''' </summary>
    Public Enum Reyout
        Keiri = 0
        Sales = 1
    End Enum

    ''' <summary>
    ''' Over is 0, which matches the Initialize default, so only Ritu decides the threshold until
    ''' this is changed.
    ''' </summary>
    Public Enum RituSwitch
        Over = 0
        Under = 1
    End Enum

    ''' <summary>
    ''' ByCode is 0 and is also the Initialize default.
    ''' </summary>
    Public Enum Sort
        ByCode = 0
        SonekiKin = 1
        SonekiRitu = 2
    End Enum

    ''' <summary>
    ''' Without explicit values these run from Bnr1 = 0 to Hin = 6, so a zero-valued field means
    ''' Bnr1, not the Hin default from Initialize.
    ''' </summary>
    Public Enum PrintTargetKind
        Bnr1
        Bnr2
        Bnr3
        Bnr4
        Bnr5
        Bnr6
        Hin
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so a ZaiChoku left at zero matches no member.
    ''' </summary>
    Public Enum ZaiChoku
        Zaiko = 1
        Choku = 2
    End Enum

    ''' <summary>商品損益ワークから最終仕入行No(TO)を更新</summary>
    ''' <remarks>トランザクションは親で行うため、この中ではトランザクションを行わない。</remarks>
    Private Function FncUpdate_WLZ21_SONEKI_LsrLineNo_To(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL1 As StringBuilder = New StringBuilder()
        ' Stays -255 on every failure path; it becomes 0 only after RunSql reports success.
        Dim returnVal As Integer = -255
        Dim intRecordCount As Integer

        Try
            PO_ErrMsg = ""
            strSQL1.Length = 0

            'SQL作成
            strSQL1.AppendLine("UPDATE WLZ21_SONEKI SET")
            ' Each product's work row takes the highest qualifying line number found in its
            ' recorded last-purchase slip.
            strSQL1.AppendLine(" LSR_LINE_NO_TO = S1.MAX_LINE_NO ")
            strSQL1.AppendLine("FROM")
            strSQL1.AppendLine(" WLZ21_SONEKI AS WK1 ")
            ' For each HIN_CD, this collects purchase body lines with TANKA_FL = 0 whose slip
            ' category has TANKA_UPD_FL = 1, in the slip stored in LSR_DATA_NO_TO on that
            ' product's '最終仕入' work row.
            strSQL1.AppendLine(" INNER JOIN (")
            strSQL1.AppendLine("SELECT")
            strSQL1.AppendLine(" WK.HIN_CD,")
            strSQL1.AppendLine(" MAX(SB.LINE_NO) AS MAX_LINE_NO ")
            strSQL1.AppendLine("FROM")
            strSQL1.AppendLine(" D31_SIR_HD AS SH ")
            strSQL1.AppendLine(" INNER JOIN D32_SIR_BD AS SB ON ")
            strSQL1.AppendLine(" SB.TANKA_FL = " & 0 & " AND")
            strSQL1.AppendLine(" SH.DATA_NO = SB.DATA_NO AND SH.KAISYA_CD = SB.KAISYA_CD ")
            strSQL1.AppendLine(" INNER JOIN C06_DENKU AS DN ON ")
            strSQL1.AppendLine(" DN.TANKA_UPD_FL = " & 1 & " AND")
            strSQL1.AppendLine(" DN.DENKU_CD = SB.DENKU_CD AND DN.KAISYA_CD = SB.KAISYA_CD ")
            strSQL1.AppendLine(" INNER JOIN WLZ21_SONEKI AS WK ON ")
            strSQL1.AppendLine(" WK.TANA_HOU_NM = '最終仕入' AND")
            ' Skips work rows whose LSR_DATA_NO_TO is zero, so products with no recorded slip
            ' contribute no line.
            strSQL1.AppendLine(" RTRIM(WK.LSR_DATA_NO_TO) <> 0 AND")
            strSQL1.AppendLine(" WK.LSR_DATA_NO_TO = SB.DATA_NO AND")
            strSQL1.AppendLine(" WK.TANID = '" & FK01.gstrTanmatu & "' AND ")
            strSQL1.AppendLine(" WK.HIN_CD = SB.HIN_CD AND WK.KAISYA_CD = SB.KAISYA_CD ")
            strSQL1.AppendLine("WHERE")
            strSQL1.AppendLine(" SH.KAISYA_CD = SB.KAISYA_CD ")
            strSQL1.AppendLine("GROUP BY WK.HIN_CD ")
            strSQL1.AppendLine("  ) AS S1 ON ")
            ' The inner join means products with no qualifying line are not updated and keep their
            ' previous LSR_LINE_NO_TO.
            strSQL1.AppendLine(" S1.HIN_CD = WK1.HIN_CD ")
            strSQL1.AppendLine("WHERE ")
            strSQL1.AppendLine(" WK1.TANID = '" & FK01.gstrTanmatu & "' AND WK1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '追加・修正（2009/02/12）ここから
            ''DBに接続します
            If FK01.gcnnMain.RunSql(strSQL1.ToString, intRecordCount) <> 0 Then
                'NOT OK処理
                PO_ErrMsg = "商品損益ワークの最終仕入行No更新に失敗しました。（TO）"
                ' Leaving the Try skips returnVal = 0, so the function returns -255 with this
                ' message.
                Exit Try
            End If
            ''追加・修正（2009/02/12）ここまで

            returnVal = 0

        Catch ex As Exception
            ' Frame 0 of a new stack trace is this method, so the message ends with its declaring
            ' type and method name.
            Dim objStackFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try
        Return returnVal
    End Function

    ''' <summary>商品損益ワークから最終仕入単価(TO)を更新</summary>
    ''' <remarks>トランザクションは親で行うため、この中ではトランザクションを行わない。</remarks>
    Private Function FncUpdate_WLZ21_SONEKI_LsrTanka_To(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL1 As StringBuilder = New StringBuilder()
        Dim returnVal As Integer = -255
        Dim intRecordCount As Integer

        Try
            PO_ErrMsg = ""
            strSQL1.Length = 0

            'SQL作成
            strSQL1.AppendLine("UPDATE WLZ21_SONEKI SET")
            ' Reads the slip line that the previous function identified through LSR_DATA_NO_TO and
            ' LSR_LINE_NO_TO, so that function must run first.
            strSQL1.AppendLine(" LSR_TANKA_TO = ")
            strSQL1.AppendLine(" SB.HAIFU_TANKA  ")
            strSQL1.AppendLine("FROM")
            strSQL1.AppendLine(" WLZ21_SONEKI AS WK1 ")
            strSQL1.AppendLine("  INNER JOIN D32_SIR_BD AS SB ON ")
            ' Rows with no matching slip line or slip header drop out of the join and keep their
            ' old LSR_TANKA_TO.
            strSQL1.AppendLine(" SB.LINE_NO = WK1.LSR_LINE_NO_TO AND ")
            strSQL1.AppendLine(" SB.DATA_NO = WK1.LSR_DATA_NO_TO AND ")
            strSQL1.AppendLine(" SB.KAISYA_CD = WK1.KAISYA_CD ")
            strSQL1.AppendLine("  INNER JOIN D31_SIR_HD AS SH ON ")
            strSQL1.AppendLine("  SH.DATA_NO = SB.DATA_NO AND ")
            strSQL1.AppendLine("  SH.KAISYA_CD = SB.KAISYA_CD ")
            strSQL1.AppendLine("WHERE")
            ' Only work rows valued by last purchase price are touched.
            strSQL1.AppendLine(" WK1.TANA_HOU_NM = '最終仕入' AND")
            strSQL1.AppendLine(" WK1.TANID = '" & FK01.gstrTanmatu & "' AND WK1.KAISYA_CD = '" & FK01.gstrKaiCd & "' ")

            '追加・修正（2009/02/12）ここから
            ''DBに接続します
            If FK01.gcnnMain.RunSql(strSQL1.ToString, intRecordCount) <> 0 Then
                'NOT OK処理
                PO_ErrMsg = "商品損益ワークの最終仕入単価更新に失敗しました。（TO）"
                Exit Try
            End If
            ''追加・修正（2009/02/12）ここまで

            returnVal = 0

        Catch ex As Exception
            Dim objStackFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try
        Return returnVal
    End Function


    ''' <summary>商品損益ワークの標準原価単価を更新</summary>
    ''' <remarks>トランザクションは親で行うため、この中ではトランザクションを行わない。</remarks>
    Private Function FncUpdate_WLZ21_SONEKI_Hgen_Tan_Nuki(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL1 As StringBuilder = New StringBuilder()
        Dim returnVal As Integer = -255
        Dim intRecordCount As Integer

        Try
            PO_ErrMsg = ""
            strSQL1.Length = 0

            '標準原価単価を商品マスタから取得する  
            'SQL作成
            strSQL1.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL1.AppendLine(" SET")
            ' The correlated subquery takes the product master's value for the same company and
            ' product. If no master row exists, the result is NULL; if more than one matched, the
            ' statement would raise an error.
            strSQL1.AppendLine(" HGEN_TNK_NUKI")
            strSQL1.AppendLine(" =(")
            strSQL1.AppendLine(" SELECT")
            strSQL1.AppendLine(" M52.HGEN_TNK_NUKI")
            strSQL1.AppendLine(" FROM M52_HIN AS M52")
            strSQL1.AppendLine(" WHERE")
            strSQL1.AppendLine(" M52.KAISYA_CD = WLZ21_SONEKI.KAISYA_CD AND")
            strSQL1.AppendLine(" M52.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            ' The company filter inside the subquery repeats the outer WHERE, so it does not
            ' change which rows are updated.
            strSQL1.AppendLine(" WLZ21_SONEKI.KAISYA_CD = '" & FK01.gstrKaiCd & "')")
            strSQL1.AppendLine(" WHERE")
            strSQL1.AppendLine(" WLZ21_SONEKI.TANID = '" & FK01.gstrTanmatu & "' AND WLZ21_SONEKI.KAISYA_CD ='" & FK01.gstrKaiCd & "' ")

            '追加・修正（2009/02/12）ここから
            ''DBに接続します
            If FK01.gcnnMain.RunSql(strSQL1.ToString, intRecordCount) <> 0 Then
                'NOT OK処理
                PO_ErrMsg = "商品損益ワーク標準原価単価の更新に失敗しました。"
                Exit Try
            End If
            ''追加・修正（2009/02/12）ここまで

            returnVal = 0

        Catch ex As Exception
            Dim objStackFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try
        Return returnVal
    End Function

    ''' <summary>商品損益ワークの在庫単価を更新</summary>
    ''' <remarks>トランザクションは親で行うため、この中ではトランザクションを行わない。</remarks>
    Private Function FncUpdate_WLZ21_SONEKI_Zaiko_Tan_Nuki(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL1 As StringBuilder = New StringBuilder()
        Dim returnVal As Integer = -255
        Dim intRecordCount As Integer
        Try
            PO_ErrMsg = ""
            strSQL1.Length = 0

            '在庫単価を商品マスタから取得する
            'SQL作成
            strSQL1.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL1.AppendLine(" SET")
            ' Same pattern as the standard cost update, but it fills ZAIKO_TNK_NUKI, which the
            ' '在庫単価' branch of the amount updates reads.
            strSQL1.AppendLine(" ZAIKO_TNK_NUKI")
            strSQL1.AppendLine(" =(")
            strSQL1.AppendLine(" SELECT")
            strSQL1.AppendLine(" M52.ZAIKO_TNK_NUKI")
            strSQL1.AppendLine(" FROM M52_HIN AS M52")
            strSQL1.AppendLine(" WHERE")
            strSQL1.AppendLine(" M52.KAISYA_CD = WLZ21_SONEKI.KAISYA_CD AND")
            strSQL1.AppendLine(" M52.HIN_CD = WLZ21_SONEKI.HIN_CD AND")
            strSQL1.AppendLine(" WLZ21_SONEKI.KAISYA_CD = '" & FK01.gstrKaiCd & "')")
            strSQL1.AppendLine(" WHERE")
            strSQL1.AppendLine(" WLZ21_SONEKI.TANID = '" & FK01.gstrTanmatu & "' AND WLZ21_SONEKI.KAISYA_CD ='" & FK01.gstrKaiCd & "'  ")


            '追加・修正（2009/02/12）ここから
            ''DBに接続します
            If FK01.gcnnMain.RunSql(strSQL1.ToString, intRecordCount) <> 0 Then
                'NOT OK処理
                PO_ErrMsg = "商品損益ワーク在庫単価の更新に失敗しました。"
                Exit Try
            End If
            ''追加・修正（2009/02/12）ここまで

            returnVal = 0

        Catch ex As Exception
            Dim objStackFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try
        Return returnVal
    End Function

    ''' <summary>商品損益ワークの計算用金額(FROM)を更新</summary>
    ''' <remarks>トランザクションは親で行うため、この中ではトランザクションを行わない。</remarks>
    Private Function FncUpdate_WLZ21_SONEKI_Zen_Zan_Kin_Kei_From(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL1 As StringBuilder = New StringBuilder()
        Dim returnVal As Integer = -255
        Dim intRecordCount As Integer

        Try
            PO_ErrMsg = ""
            strSQL1.Length = 0

            'SQL作成
            strSQL1.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL1.AppendLine(" SET")
            ' Opening balance amount, chosen by valuation method. Quantity-based methods multiply
            ' ZEN_ZAN_SUR by a unit price, while moving-average and lot methods copy an amount
            ' that is already stored.
            strSQL1.AppendLine(" ZEN_ZAN_KIN_KEI =")
            strSQL1.AppendLine(" CASE WHEN TANA_HOU_NM = '標準原価' THEN  ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.ZEN_ZAN_SUR * WLZ21_SONEKI.HGEN_TNK_NUKI)")
            ' Last purchase price falls back to standard cost when no price was found. With
            ' ZEN_ZAN_SUR 10, HGEN_TNK_NUKI 120 and LSR_TANKA_FROM 0, the result is 1200; with
            ' LSR_TANKA_FROM 150, it is 1500.
            strSQL1.AppendLine(" WHEN TANA_HOU_NM = '最終仕入' THEN")
            strSQL1.AppendLine(" CASE WHEN ")
            ' A NULL LSR_TANKA_FROM does not equal 0, so it takes the ELSE branch and the
            ' product's amount becomes NULL.
            strSQL1.AppendLine(" WLZ21_SONEKI.LSR_TANKA_FROM = 0 THEN ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.ZEN_ZAN_SUR * WLZ21_SONEKI.HGEN_TNK_NUKI)")
            strSQL1.AppendLine(" ELSE ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.ZEN_ZAN_SUR * WLZ21_SONEKI.LSR_TANKA_FROM)")
            strSQL1.AppendLine(" END")
            strSQL1.AppendLine(" WHEN TANA_HOU_NM = '倉庫移動平均' THEN  ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.ZEN_ZAN_KIN_IDOU)")
            strSQL1.AppendLine(" WHEN TANA_HOU_NM = 'ﾛｯﾄ原価' THEN  ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.ZEN_ZAN_KIN_LOT)")
            strSQL1.AppendLine(" WHEN TANA_HOU_NM = '在庫単価' THEN  ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.ZEN_ZAN_SUR * WLZ21_SONEKI.ZAIKO_TNK_NUKI)")
            ' Any valuation name not listed here is costed at standard cost.
            strSQL1.AppendLine(" ELSE ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.ZEN_ZAN_SUR * WLZ21_SONEKI.HGEN_TNK_NUKI)")
            strSQL1.AppendLine(" END")
            strSQL1.AppendLine(" FROM M52_HIN AS M52")
            strSQL1.AppendLine(" WHERE")
            strSQL1.AppendLine(" WLZ21_SONEKI.TANID = '" & FK01.gstrTanmatu & "' AND")
            strSQL1.AppendLine(" WLZ21_SONEKI.KAISYA_CD = '" & FK01.gstrKaiCd & "'")
            '追加・修正（2009/02/12）ここから
            ''DBに接続します
            If FK01.gcnnMain.RunSql(strSQL1.ToString, intRecordCount) <> 0 Then
                'NOT OK処理
                PO_ErrMsg = "商品損益ワーク計算用金額（FROM）の更新に失敗しました。"
                Exit Try
            End If
            ''追加・修正（2009/02/12）ここまで

            returnVal = 0

        Catch ex As Exception
            Dim objStackFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try
        Return returnVal
    End Function

    ''' <summary>商品損益ワークの計算用金額(TO)を更新</summary>
    ''' <remarks>トランザクションは親で行うため、この中ではトランザクションを行わない。</remarks>
    Private Function FncUpdate_WLZ21_SONEKI_Zen_Zan_Kin_Kei_To(ByRef PO_ErrMsg As String) As Integer

        Dim strSQL1 As StringBuilder = New StringBuilder()
        Dim returnVal As Integer = -255
        Dim intRecordCount As Integer

        Try
            PO_ErrMsg = ""
            strSQL1.Length = 0

            'SQL作成
            strSQL1.AppendLine(" UPDATE WLZ21_SONEKI")
            strSQL1.AppendLine(" SET")
            ' Mirrors the FROM version for the closing balance, using KON_ZAN_SUR, LSR_TANKA_TO
            ' and the KON_ZAN_KIN_* amounts.
            strSQL1.AppendLine(" KON_ZAN_KIN_KEI =")
            strSQL1.AppendLine(" CASE WHEN TANA_HOU_NM = '標準原価' THEN  ")
            strSQL1.AppendLine("(WLZ21_SONEKI.KON_ZAN_SUR * WLZ21_SONEKI.HGEN_TNK_NUKI)")
            strSQL1.AppendLine("")
            strSQL1.AppendLine(" WHEN TANA_HOU_NM = '最終仕入' THEN")
            ' As in the FROM version, a zero last purchase price falls back to standard cost, and
            ' a NULL one yields NULL.
            strSQL1.AppendLine(" CASE WHEN WLZ21_SONEKI.LSR_TANKA_TO =  0 THEN ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.KON_ZAN_SUR * WLZ21_SONEKI.HGEN_TNK_NUKI)")
            strSQL1.AppendLine(" ELSE (WLZ21_SONEKI.KON_ZAN_SUR * WLZ21_SONEKI.LSR_TANKA_TO)")
            strSQL1.AppendLine(" END")
            strSQL1.AppendLine(" WHEN TANA_HOU_NM = '倉庫移動平均' THEN  ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.KON_ZAN_KIN_IDOU)")
            strSQL1.AppendLine(" WHEN TANA_HOU_NM = 'ﾛｯﾄ原価' THEN  ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.KON_ZAN_KIN_LOT)")
            strSQL1.AppendLine(" WHEN TANA_HOU_NM = '在庫単価' THEN  ")
            strSQL1.AppendLine("(WLZ21_SONEKI.KON_ZAN_SUR * WLZ21_SONEKI.ZAIKO_TNK_NUKI)")
            strSQL1.AppendLine(" ELSE ")
            strSQL1.AppendLine(" (WLZ21_SONEKI.KON_ZAN_SUR * WLZ21_SONEKI.HGEN_TNK_NUKI)")
            strSQL1.AppendLine(" END")
            strSQL1.AppendLine(" FROM M52_HIN AS M52")
            strSQL1.AppendLine(" WHERE")
            strSQL1.AppendLine(" WLZ21_SONEKI.TANID = '" & FK01.gstrTanmatu & "' AND")
            strSQL1.AppendLine(" WLZ21_SONEKI.KAISYA_CD = '" & FK01.gstrKaiCd & "'")

            '追加・修正（2009/02/12）ここから
            ''DBに接続します
            If FK01.gcnnMain.RunSql(strSQL1.ToString, intRecordCount) <> 0 Then
                'NOT OK処理
                PO_ErrMsg = "商品損益ワーク計算用金額（TO）の更新に失敗しました。"
                Exit Try
            End If
            ''追加・修正（2009/02/12）ここまで

            returnVal = 0

        Catch ex As Exception
            Dim objStackFrame As System.Diagnostics.StackFrame = New System.Diagnostics.StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try
        Return returnVal
    End Function
End Module

' Renames business codes throughout the database of the company in gstrKaiCd. Old/new code pairs
' are read from a tab-separated file into the shared m_ChgList and checked for format. For each
' pair, one Change* function per code kind confirms that the old code exists and the new one does
' not. It then calls LockRec and ChangeRec for every table and column that holds that kind of
' code, and writes a history row under program id F70. ReadRireki reads those history rows back
' for display. Each function returns 0 on success or -255 on failure, with the reason left in
' PO_ErrMsg.
Option Strict Off
Option Explicit On

Module MDL_F70_001

    '------------------------------------------------------------------------------------------------------------------------------
    '　コード変更処理用構造体
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' コード変更処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure ChgInfo
        ''' <summary>
        ''' One requested rename. ReadFile stores both codes trimmed. Every Change* function puts
        ''' OldCd into WHERE clauses and NewCd into SET clauses, so this pair is the only per-row
        ''' input the rename uses.
        ''' </summary>
        Public OldCd As String
        Public NewCd As String

        ''' <summary>
        ''' 初期化
        ''' </summary>
        ''' <param name="PI_OldCd">旧コード</param>
        ''' <param name="PI_NewCd">新コード</param>
        ''' <remarks></remarks>
        Public Sub Initialize(ByVal PI_OldCd As String, ByVal PI_NewCd As String)
            ' Plain copies with no trimming or validation. ReadFile trims before calling, and
            ' ChangeErrCheck and the Change* lookups do the validation. ReadFile creates the
            ' structure as Nothing and fills it through this call.
            OldCd = PI_OldCd       '旧コード
            NewCd = PI_NewCd       '新コード
        End Sub
    End Structure

    '------------------------------------------------------------------------------------------------------------------------------
    '　コード変更対象情報用enum enmTaisyo
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' コード変更。対象情報用enum
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum enmTaisyo
        ''' <summary>1:得意先マスタ</summary>
        TokskCd = 0
        ''' <summary>2:仕入先マスタ</summary>
        SirskCd
        ''' <summary>3:商品マスタ</summary>
        HinCd
        ''' <summary>4:納入先マスタ</summary>
        NounyuCd
        ''' <summary>5:直送先マスタ</summary>
        ChokusoCd
        ''' <summary>6:倉庫マスタ</summary>
        SoukoCd
        ''' <summary>7:事業所マスタ</summary>
        JigyouCd
        ''' <summary>8:部課マスタ</summary>
        BukaCd
        ''' <summary>9:担当者マスタ</summary>
        TanCd
        ''' <summary>10:口座マスタ</summary>
        KozaCd
        ''' <summary>11:得意先分類1マスタ</summary>
        TokskBnrCd1
        ''' <summary>12:得意先分類2マスタ</summary>
        TokskBnrCd2
        ''' <summary>13:得意先分類3マスタ</summary>
        TokskBnrCd3
        ''' <summary>14:得意先分類4マスタ</summary>
        TokskBnrCd4
        ''' <summary>15:得意先分類5マスタ</summary>
        TokskBnrCd5
        ''' <summary>16:仕入先分類1マスタ</summary>
        SirskBnrCd1
        ''' <summary>17:仕入先分類2マスタ</summary>
        SirskBnrCd2
        ''' <summary>18:仕入先分類3マスタ</summary>
        SirskBnrCd3
        ''' <summary>19:仕入先分類4マスタ</summary>
        SirskBnrCd4
        ''' <summary>20:仕入先分類5マスタ</summary>
        SirskBnrCd5
        ''' <summary>21:商品分類1マスタ</summary>
        HinBnrCd1
        ''' <summary>22:商品分類2マスタ</summary>
        HinBnrCd2
        ''' <summary>23:商品分類3マスタ</summary>
        HinBnrCd3
        ''' <summary>24:商品分類4マスタ</summary>
        HinBnrCd4
        ''' <summary>25:商品分類5マスタ</summary>
        HinBnrCd5
        ''' <summary>26:商品分類6マスタ</summary>
        HinBnrCd6
        ''' <summary>27:地区マスタ</summary>
        TikuCd
    End Enum

    ''' <summary>
    ''' Operator name. It is joined with a space after m_chgTime into the date/operator text of
    ''' every history row written through FK01_WriteUnyoInfo. Nothing in this module assigns it, so
    ''' it has to be set before a Change* call; otherwise the history carries whatever value it last
    ''' held.
    ''' </summary>
    Public m_inpmanNm As String

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－１．得意先コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 得意先コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeTokskCd(ByRef PO_ErrMsg As String) As Int32

        ' Starts at -255 and becomes 0 only after every pair has finished. Each early Return hands
        ' back -255, so this method returns only 0 or -255, and the reason is in PO_ErrMsg.
        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Each pair is carried through completely before the next one starts: lookups,
            ' case-variant check, all table rewrites, history row and progress step. If pair N
            ' fails, the pairs before it are already rewritten, and this method issues no rollback
            ' of its own. An empty m_ChgList skips the loop and returns 0.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Toksk(m_ChgList(i).OldCd, False, FK02.FK02Siyokbn.SiyoAll, "", 0, 0)

                ' Meaning of FK02_Search_Toksk's result for the old code: 0 is a hit, 15 is
                ' treated as "not registered", and every other value, including other positive
                ' ones, counts as a failed check and stops the run.
                Select Case chgret
                    ' The old record's two name fields are trimmed and joined with one space; for
                    ' example "ABC" and "Shop" give "ABC Shop". This text is stored with the
                    ' history row. It must be captured now, while the master still holds the old
                    ' code.
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Toksk.TOKSK_NM1.Trim & " " & gusrFK02_Toksk.TOKSK_NM2.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Toksk(m_ChgList(i).NewCd, False, FK02.FK02Siyokbn.SiyoAll, "", 0, 0)

                ' The test is reversed for the new code. 0 (already registered) and any negative
                ' value stop the run. 15 or any other positive value lets the pair go ahead as a
                ' free code.
                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '大文字小文字違いの重複チェック
                If m_ChgList(i).NewCd.ToLower <> m_ChgList(i).OldCd.ToLower Then
                    Dim TblToksk As New Com.CLS_M32_Toksk(gcnnMain)
                    ' CheckCd_Lower runs on the shared gcnnMain connection and may write its own
                    ' text into PO_ErrMsg. A zero or positive result lets the pair continue.
                    chgret = TblToksk.CheckCd_Lower(m_ChgList(i).NewCd, PO_ErrMsg)
                    If chgret < 0 Then
                        ' -100 is the only result whose message is replaced with the
                        ' case-duplicate text. Any other negative result keeps the message the
                        ' class set.
                        If chgret = -100 Then
                            PO_ErrMsg = "[" & m_ChgList(i).NewCd & "]は大文字・小文字違いの同じコードで登録済みのため、このコードは登録できません"
                        End If
                        Return ret
                    End If
                End If

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 33

                    ' Each cnt value selects one table/column target. The customer master comes
                    ' first, followed by every table that stores the code. Slots 0 to 21 use
                    ' TOKSK_CD or SOUSAI_TOKSK_CD, and slots 22 to 33 use the billing column
                    ' SEQSK_CD. A row holding the old code in both columns is therefore rewritten
                    ' in two passes. A new Case and the loop's upper bound have to be changed
                    ' together; otherwise the new slot is skipped or a table is revisited.
                    Select Case cnt
                        Case 0
                            ' The master row is locked and renamed before any table that
                            ' references it.
                            tbnm = "M32_TOKSK" : tbnmjpn = "得意先マスタ" : col = "TOKSK_CD"
                        Case 1
                            tbnm = "D06_JYU_HD" : tbnmjpn = "受注ヘッダ" : col = "TOKSK_CD"
                        Case 2
                            tbnm = "D11_URI_HD" : tbnmjpn = "売上ヘッダ" : col = "TOKSK_CD"
                        Case 3
                            tbnm = "D71_NYUKN_HD" : tbnmjpn = "入金ヘッダ" : col = "TOKSK_CD"
                        Case 4
                            tbnm = "D82_SHA_BD" : tbnmjpn = "支払ボディ" : col = "TOKSK_CD"
                        Case 5
                            tbnm = "DR06_JYU_HD_LOG" : tbnmjpn = "受注履歴ヘッダ" : col = "TOKSK_CD"
                        Case 6
                            tbnm = "DR11_URI_HD_LOG" : tbnmjpn = "売上履歴ヘッダ" : col = "TOKSK_CD"
                        Case 7
                            tbnm = "DR71_NYUKN_HD_LOG" : tbnmjpn = "入金履歴ヘッダ" : col = "TOKSK_CD"
                        Case 8
                            tbnm = "DR82_SHA_BD_LOG" : tbnmjpn = "支払履歴ボディ" : col = "TOKSK_CD"
                        Case 9
                            tbnm = "M09_TOKSK_HIN_INSATU" : tbnmjpn = "得意先別印刷用商品コードマスタ" : col = "TOKSK_CD"
                        Case 10
                            tbnm = "M33_NOUNYUSAKI" : tbnmjpn = "納入先マスタ" : col = "TOKSK_CD"
                        Case 11
                            ' The supplier master holds a customer code in SOUSAI_TOKSK_CD, so
                            ' supplier rows linked to this customer follow the rename, and so do
                            ' their history copies in MR42_SIRSK_LOG.
                            tbnm = "M42_SIRSK" : tbnmjpn = "仕入先マスタ" : col = "SOUSAI_TOKSK_CD"
                        Case 12
                            tbnm = "M52_HIN" : tbnmjpn = "商品マスタ" : col = "TOKSK_CD"
                        Case 13
                            tbnm = "M54_TOKSK_HIN_TNK" : tbnmjpn = "得意先別商品単価マスタ" : col = "TOKSK_CD"
                        Case 14
                            tbnm = "M56_T_N_HIN_SUR_TNK" : tbnmjpn = "得意先納入先商品数量別単価マスタ" : col = "TOKSK_CD"
                        Case 15
                            tbnm = "M91_TOKSK_YOSAN" : tbnmjpn = "得意先予算マスタ" : col = "TOKSK_CD"
                        Case 16
                            tbnm = "MR32_TOKSK_LOG" : tbnmjpn = "得意先履歴" : col = "TOKSK_CD"
                        Case 17
                            tbnm = "MR42_SIRSK_LOG" : tbnmjpn = "仕入先履歴" : col = "SOUSAI_TOKSK_CD"
                        Case 18
                            tbnm = "MR52_HIN_LOG" : tbnmjpn = "商品履歴" : col = "TOKSK_CD"
                        Case 19
                            tbnm = "R11_URINYUKN" : tbnmjpn = "得意先売上入金累計" : col = "TOKSK_CD"
                        Case 20
                            tbnm = "R12_SEIQ" : tbnmjpn = "得意先請求累計" : col = "TOKSK_CD"
                        Case 21
                            tbnm = "R14_URINYUKNMAE" : tbnmjpn = "得意先売上入金前受累計" : col = "TOKSK_CD"

                        ' From here on, the billing-party column SEQSK_CD is rewritten, since it
                        ' also holds customer codes. Slot 27 renames it inside the customer master
                        ' itself, which covers customers whose billing party is the renamed
                        ' customer, including the customer itself.
                        Case 22
                            tbnm = "D11_URI_HD" : tbnmjpn = "売上ヘッダ" : col = "SEQSK_CD"
                        Case 23
                            tbnm = "D71_NYUKN_HD" : tbnmjpn = "入金ヘッダ" : col = "SEQSK_CD"
                        Case 24
                            tbnm = "DR11_URI_HD_LOG" : tbnmjpn = "売上履歴ヘッダ" : col = "SEQSK_CD"
                        Case 25
                            tbnm = "DR71_NYUKN_HD_LOG" : tbnmjpn = "入金履歴ヘッダ" : col = "SEQSK_CD"
                        Case 26
                            tbnm = "LU10_SEIQ" : tbnmjpn = "請求締切データ" : col = "SEQSK_CD"
                        Case 27
                            tbnm = "M32_TOKSK" : tbnmjpn = "得意先マスタ" : col = "SEQSK_CD"
                        Case 28
                            tbnm = "M63_SEQSK_ZAN" : tbnmjpn = "請求先残高マスタ" : col = "SEQSK_CD"
                        Case 29
                            tbnm = "MR32_TOKSK_LOG" : tbnmjpn = "得意先履歴" : col = "SEQSK_CD"
                        Case 30
                            tbnm = "R11_URINYUKN" : tbnmjpn = "得意先売上入金累計" : col = "SEQSK_CD"
                        Case 31
                            tbnm = "R12_SEIQ" : tbnmjpn = "得意先請求累計" : col = "SEQSK_CD"
                        Case 32
                            tbnm = "R13_KAISYU_YOTEI" : tbnmjpn = "回収予定データ" : col = "SEQSK_CD"
                        Case 33
                            tbnm = "R14_URINYUKNMAE" : tbnmjpn = "得意先売上入金前受累計" : col = "SEQSK_CD"
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    ' LockRec takes update locks on the rows that hold the old code before the
                    ' UPDATE runs. If another session holds any of them, it returns a negative
                    ' value and the pair stops before any data in this slot changes, with
                    ' PO_ErrMsg naming the table.
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    ' ChangeRec rewrites every row of the company that still holds the old code in
                    ' this column; a table with no such rows still counts as success. On a
                    ' failure, the slots already done for this pair remain updated.
                    If chgret < 0 Then Return ret
                Next

                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                ' Every history row this module writes passes an empty key code.
                Dim Key_Cd As String = ""
                ' The label carries the current time to the millisecond. It is formatted with the
                ' invariant culture, so the separators do not depend on the machine's regional
                ' settings. Each pair receives its own timestamp, taken once its tables are done.
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                ' Readable summary; for example, old "A001" and new "B001" give
                ' 得意先コードを[A001]から[B001]に変更. ReadRireki matches history rows by a prefix of this
                ' text, so its opening words decide which search term finds the row.
                Dim UNYO_VAL As String = "得意先コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                ' The history write receives m_chgTime and m_inpmanNm joined by a space, plus the
                ' name captured from the old-code lookup. ReadRireki reads a date/operator field
                ' and a name field back from each F70 row. On failure, the writer's own message is
                ' kept, with the history-write text put in front of it.
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If


                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                ' CountUp advances the progress form once per completed pair. DoEvents then
                ' processes pending window messages, so a click on the form's cancel button is
                ' registered before CancelClicked is read.
                System.Windows.Forms.Application.DoEvents()
                ' A cancel takes effect only between pairs, after the current pair's tables and
                ' history row are written. A cancelled run therefore returns -255 with every
                ' earlier pair fully renamed.
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ' Reached only when every pair has passed, and it is the only place the result becomes
            ' 0.
            ret = 0
        Catch ex As Exception
            ' GetFrame(0) of a new StackTrace is the current method. The message therefore ends
            ' with this module's type name and the method name, which tells a reader where the
            ' exception came from. ret is still -255 here.
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－２．仕入先コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 仕入先コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeSirskCd(ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Same per-pair sequence as ChangeTokskCd. Lookups go through FK02_Search_Sirsk, and
            ' the saved name comes from the two supplier name fields in gusrFK02_Sirsk.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Sirsk(m_ChgList(i).OldCd, False, FK02.FK02Siyokbn.SiyoAll, "", 0, 0)

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Sirsk.SIRSK_NM1.Trim & " " & gusrFK02_Sirsk.SIRSK_NM2.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Sirsk(m_ChgList(i).NewCd, False, FK02.FK02Siyokbn.SiyoAll, "", 0, 0)

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '大文字小文字違いの重複チェック
                If m_ChgList(i).NewCd.ToLower <> m_ChgList(i).OldCd.ToLower Then
                    ' Case-variant check against the supplier master through CLS_M42_Sirsk on
                    ' gcnnMain. As in the customer version, it runs only when the codes differ
                    ' beyond letter case, and only -100 gets the case-duplicate message.
                    Dim TblSirsk As New Com.CLS_M42_Sirsk(gcnnMain)
                    chgret = TblSirsk.CheckCd_Lower(m_ChgList(i).NewCd, PO_ErrMsg)
                    If chgret < 0 Then
                        If chgret = -100 Then
                            PO_ErrMsg = "[" & m_ChgList(i).NewCd & "]は大文字・小文字違いの同じコードで登録済みのため、このコードは登録できません"
                        End If
                        Return ret
                    End If
                End If

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 31

                    ' 32 slots. Slots 0 to 19 handle SIRSK_CD, plus the customer tables'
                    ' SOUSAI_SIRSK_CD, and slots 20 to 31 handle the payee column SIHSK_CD. The
                    ' supplier master is slot 0 and appears again as slot 25 for its payee column,
                    ' so a supplier that pays itself is renamed in both columns.
                    Select Case cnt
                        Case 0
                            tbnm = "M42_SIRSK" : tbnmjpn = "仕入先マスタ" : col = "SIRSK_CD"
                        Case 1
                            tbnm = "D21_HTU_HD" : tbnmjpn = "発注ヘッダ" : col = "SIRSK_CD"
                        Case 2
                            tbnm = "D31_SIR_HD" : tbnmjpn = "仕入ヘッダ" : col = "SIRSK_CD"
                        Case 3
                            ' A receipt body. LockRec does not lock its own rows; it joins the
                            ' body to D71_NYUKN_HD on DATA_NO and locks those header rows.
                            tbnm = "D72_NYUKN_BD" : tbnmjpn = "入金ボディ" : col = "SIRSK_CD"
                        Case 4
                            tbnm = "D81_SHA_HD" : tbnmjpn = "支払ヘッダ" : col = "SIRSK_CD"
                        Case 5
                            tbnm = "DR21_HTU_HD_LOG" : tbnmjpn = "発注履歴ヘッダ" : col = "SIRSK_CD"
                        Case 6
                            tbnm = "DR31_SIR_HD_LOG" : tbnmjpn = "仕入履歴ヘッダ" : col = "SIRSK_CD"
                        Case 7
                            tbnm = "DR72_NYUKN_BD_LOG" : tbnmjpn = "入金履歴ボディ" : col = "SIRSK_CD"
                        Case 8
                            tbnm = "DR81_SHA_HD_LOG" : tbnmjpn = "支払履歴ヘッダ" : col = "SIRSK_CD"
                        Case 9
                            tbnm = "M10_SIRSK_HIN_INSATU" : tbnmjpn = "仕入先別印刷用商品ｺｰﾄﾞマスタ" : col = "SIRSK_CD"
                        Case 10
                            ' The customer master keeps a supplier code in SOUSAI_SIRSK_CD, so
                            ' customers linked to this supplier are updated too, and slot 14
                            ' updates their history copies.
                            tbnm = "M32_TOKSK" : tbnmjpn = "得意先マスタ" : col = "SOUSAI_SIRSK_CD"
                        Case 11
                            tbnm = "M34_CHOKUSOSAKI" : tbnmjpn = "直送先マスタ" : col = "SIRSK_CD"
                        Case 12
                            tbnm = "M52_HIN" : tbnmjpn = "商品マスタ" : col = "SIRSK_CD"
                        Case 13
                            tbnm = "M55_SIRSK_HIN_TNK" : tbnmjpn = "仕入先別商品単価マスタ" : col = "SIRSK_CD"
                        Case 14
                            tbnm = "MR32_TOKSK_LOG" : tbnmjpn = "得意先履歴" : col = "SOUSAI_SIRSK_CD"
                        Case 15
                            tbnm = "MR42_SIRSK_LOG" : tbnmjpn = "仕入先履歴" : col = "SIRSK_CD"
                        Case 16
                            tbnm = "MR52_HIN_LOG" : tbnmjpn = "商品履歴" : col = "SIRSK_CD"
                        Case 17
                            tbnm = "R21_SIRSHA" : tbnmjpn = "仕入先仕入支払累計" : col = "SIRSK_CD"
                        Case 18
                            tbnm = "R22_SIHA" : tbnmjpn = "仕入先支払累計" : col = "SIRSK_CD"
                        Case 19
                            tbnm = "R24_SIRSHAMAE" : tbnmjpn = "仕入先前払累計" : col = "SIRSK_CD"

                        Case 20
                            tbnm = "D31_SIR_HD" : tbnmjpn = "仕入ヘッダ" : col = "SIHSK_CD"
                        Case 21
                            tbnm = "D81_SHA_HD" : tbnmjpn = "支払ヘッダ" : col = "SIHSK_CD"
                        Case 22
                            tbnm = "DR31_SIR_HD_LOG" : tbnmjpn = "仕入履歴ヘッダ" : col = "SIHSK_CD"
                        Case 23
                            tbnm = "DR81_SHA_HD_LOG" : tbnmjpn = "支払履歴ヘッダ" : col = "SIHSK_CD"
                        Case 24
                            tbnm = "LS10_SIHA" : tbnmjpn = "支払締切データ" : col = "SIHSK_CD"
                        Case 25
                            tbnm = "M42_SIRSK" : tbnmjpn = "仕入先マスタ" : col = "SIHSK_CD"
                        Case 26
                            tbnm = "M64_SIHSK_ZAN" : tbnmjpn = "支払先残高マスタ" : col = "SIHSK_CD"
                        Case 27
                            tbnm = "MR42_SIRSK_LOG" : tbnmjpn = "仕入先履歴" : col = "SIHSK_CD"
                        Case 28
                            tbnm = "R21_SIRSHA" : tbnmjpn = "仕入先仕入支払累計" : col = "SIHSK_CD"
                        Case 29
                            tbnm = "R22_SIHA" : tbnmjpn = "仕入先支払累計" : col = "SIHSK_CD"
                        Case 30
                            tbnm = "R23_KESAI_YOTEI" : tbnmjpn = "決済予定データ" : col = "SIHSK_CD"
                        Case 31
                            tbnm = "R24_SIRSHAMAE" : tbnmjpn = "仕入先前払累計" : col = "SIHSK_CD"
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                ' Same history layout as the customer version, with the supplier label in front of
                ' the two codes so a prefix search on that label finds it.
                Dim UNYO_VAL As String = "仕入先コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－３．商品コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 商品コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeHinCd(ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Product codes follow the same per-pair sequence. FK02_Search_Hin takes many further
            ' arguments, which are passed identically for the old and new code, so both lookups
            ' use the same filter.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Hin(m_ChgList(i).OldCd, False, FK02.FK02Siyokbn.SiyoAll, "", "", "", 0, 0, 0, "", 0, 0, 0, 0)

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Hin.HIN_NM.Trim & " " & gusrFK02_Hin.HIN_NM2.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Hin(m_ChgList(i).NewCd, False, FK02.FK02Siyokbn.SiyoAll, "", "", "", 0, 0, 0, "", 0, 0, 0, 0)

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '大文字小文字違いの重複チェック
                If m_ChgList(i).NewCd.ToLower <> m_ChgList(i).OldCd.ToLower Then
                    ' The product master is the third and last kind in this module with a
                    ' case-variant check, done through CLS_M52_Hin with the same -100 handling.
                    Dim TblHin As New Com.CLS_M52_Hin(gcnnMain)
                    chgret = TblHin.CheckCd_Lower(m_ChgList(i).NewCd, PO_ErrMsg)
                    If chgret < 0 Then
                        If chgret = -100 Then
                            PO_ErrMsg = "[" & m_ChgList(i).NewCd & "]は大文字・小文字違いの同じコードで登録済みのため、このコードは登録できません"
                        End If
                        Return ret
                    End If
                End If

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 26
                    ' 27 slots. Production headers and the component master store the
                    ' finished-product code in KANSEIHIN_CD. M59_KOUSEI_BD is visited twice, for
                    ' KANSEIHIN_CD and for HIN_CD, so a component row is renamed whichever side of
                    ' the structure the product is on.
                    Select Case cnt
                        Case 0
                            tbnm = "M52_HIN" : tbnmjpn = "商品マスタ" : col = "HIN_CD"
                        Case 1
                            ' D07_JYU_BD, D12_URI_BD, D22_HTU_BD, D32_SIR_BD and D42_NYUSYU_BD are
                            ' bodies that LockRec locks through their headers. Locking slots for
                            ' these tables therefore takes update locks on header rows, not body
                            ' rows.
                            tbnm = "D07_JYU_BD" : tbnmjpn = "受注ボディ" : col = "HIN_CD"
                        Case 2
                            tbnm = "D12_URI_BD" : tbnmjpn = "売上ボディ" : col = "HIN_CD"
                        Case 3
                            tbnm = "D22_HTU_BD" : tbnmjpn = "発注ボディ" : col = "HIN_CD"
                        Case 4
                            tbnm = "D32_SIR_BD" : tbnmjpn = "仕入ボディ" : col = "HIN_CD"
                        Case 5
                            tbnm = "D42_NYUSYU_BD" : tbnmjpn = "入出庫ボディ" : col = "HIN_CD"
                        Case 6
                            tbnm = "D61_PRD_HD" : tbnmjpn = "生産ヘッダ" : col = "KANSEIHIN_CD"
                        Case 7
                            ' D62_PRD_BD is not in LockRec's list of joined bodies, so its own
                            ' rows are locked through the generic branch. That branch needs CNTER
                            ' and KAISYA_CD columns on this table.
                            tbnm = "D62_PRD_BD" : tbnmjpn = "生産ボディ" : col = "HIN_CD"
                        Case 8
                            tbnm = "DR07_JYU_BD_LOG" : tbnmjpn = "受注履歴ボディ" : col = "HIN_CD"
                        Case 9
                            tbnm = "DR12_URI_BD_LOG" : tbnmjpn = "売上履歴ボディ" : col = "HIN_CD"
                        Case 10
                            tbnm = "DR22_HTU_BD_LOG" : tbnmjpn = "発注履歴ボディ" : col = "HIN_CD"
                        Case 11
                            tbnm = "DR32_SIR_BD_LOG" : tbnmjpn = "仕入履歴ボディ" : col = "HIN_CD"
                        Case 12
                            tbnm = "DR42_NYUSYU_BD_LOG" : tbnmjpn = "入出庫履歴ボディ" : col = "HIN_CD"
                        Case 13
                            tbnm = "DR61_PRD_HD_LOG" : tbnmjpn = "生産履歴ボディ" : col = "KANSEIHIN_CD"
                        Case 14
                            tbnm = "DR62_PRD_BD_LOG" : tbnmjpn = "生産履歴ボディ" : col = "HIN_CD"
                        Case 15
                            tbnm = "M09_TOKSK_HIN_INSATU" : tbnmjpn = "得意先別印刷用商品コードマスタ" : col = "HIN_CD"
                        Case 16
                            tbnm = "M10_SIRSK_HIN_INSATU" : tbnmjpn = "仕入先別印刷用商品コードマスタ" : col = "HIN_CD"
                        Case 17
                            tbnm = "M53_SOUKO_HIN" : tbnmjpn = "倉庫別商品マスタ" : col = "HIN_CD"
                        Case 18
                            tbnm = "M54_TOKSK_HIN_TNK" : tbnmjpn = "得意先別商品単価マスタ" : col = "HIN_CD"
                        Case 19
                            tbnm = "M55_SIRSK_HIN_TNK" : tbnmjpn = "仕入先別商品単価マスタ" : col = "HIN_CD"
                        Case 20
                            tbnm = "M56_T_N_HIN_SUR_TNK" : tbnmjpn = "得意先別納入先別数量商品単価マスタ" : col = "HIN_CD"
                        Case 21
                            tbnm = "M59_KOUSEI_HD" : tbnmjpn = "構成商品マスタヘッダ" : col = "KANSEIHIN_CD"
                        Case 22
                            tbnm = "M59_KOUSEI_BD" : tbnmjpn = "構成商品マスタボディ" : col = "KANSEIHIN_CD"
                        Case 23
                            tbnm = "M59_KOUSEI_BD" : tbnmjpn = "構成商品マスタボディ" : col = "HIN_CD"
                        Case 24
                            tbnm = "M95_HIN_YOSAN" : tbnmjpn = "商品予算マスタ" : col = "HIN_CD"
                        Case 25
                            tbnm = "MR52_HIN_LOG" : tbnmjpn = "商品履歴" : col = "HIN_CD"
                        Case 26
                            tbnm = "R31_SOUKO_HIN" : tbnmjpn = "倉庫別商品累計" : col = "HIN_CD"
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim UNYO_VAL As String = "商品コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－４．納入先コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 納入先コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeNounyuCd(ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Delivery-destination codes get only the two exact-match lookups; there is no
            ' case-variant check for this kind. The lookup's first argument is passed as an empty
            ' string for both codes.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Nounyusaki("", m_ChgList(i).OldCd, False, FK02.FK02Siyokbn.SiyoAll, "")

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Nounyu.NOUNYU_NM1.Trim & " " & gusrFK02_Nounyu.NOUNYU_NM2.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Nounyusaki("", m_ChgList(i).NewCd, False, FK02.FK02Siyokbn.SiyoAll, "")

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 5

                    ' Six slots: the delivery master, the order and sales headers and their
                    ' history copies, and the quantity-price master keyed partly by delivery
                    ' destination.
                    Select Case cnt
                        Case 0
                            tbnm = "M33_NOUNYUSAKI" : tbnmjpn = "納入先マスタ" : col = "NOUNYU_CD"
                        Case 1
                            tbnm = "D06_JYU_HD" : tbnmjpn = "受注ヘッダ" : col = "NOUNYU_CD"
                        Case 2
                            tbnm = "D11_URI_HD" : tbnmjpn = "売上ヘッダ" : col = "NOUNYU_CD"
                        Case 3
                            tbnm = "DR06_JYU_HD_LOG" : tbnmjpn = "受注履歴ヘッダ" : col = "NOUNYU_CD"
                        Case 4
                            tbnm = "DR11_URI_HD_LOG" : tbnmjpn = "売上履歴ヘッダ" : col = "NOUNYU_CD"
                        Case 5
                            tbnm = "M56_T_N_HIN_SUR_TNK" : tbnmjpn = "得意先別納入先別数量商品単価マスタ" : col = "NOUNYU_CD"
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim UNYO_VAL As String = "納入先コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－５．直送先コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 直送先コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeChokusoCd(ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Direct-ship destinations follow the same path as delivery destinations: exact-match
            ' lookups only, with an empty first argument.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Chokuso("", m_ChgList(i).OldCd, False, FK02.FK02Siyokbn.SiyoAll, "")

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Chokuso.CHOKUSO_NM1.Trim & " " & gusrFK02_Chokuso.CHOKUSO_NM1.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Chokuso("", m_ChgList(i).NewCd, False, FK02.FK02Siyokbn.SiyoAll, "")

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 4
                    ' Five slots: the direct-ship master, plus the purchase-order and purchase
                    ' headers and their history copies, which are the only tables that store this
                    ' code here.
                    Select Case cnt
                        Case 0
                            tbnm = "M34_CHOKUSOSAKI" : tbnmjpn = "直送先マスタ" : col = "CHOKUSO_CD"
                        Case 1
                            tbnm = "D21_HTU_HD" : tbnmjpn = "発注ヘッダ" : col = "CHOKUSO_CD"
                        Case 2
                            tbnm = "D31_SIR_HD" : tbnmjpn = "仕入ヘッダ" : col = "CHOKUSO_CD"
                        Case 3
                            tbnm = "DR21_HTU_HD_LOG" : tbnmjpn = "発注履歴ヘッダ" : col = "CHOKUSO_CD"
                        Case 4
                            tbnm = "DR31_SIR_HD_LOG" : tbnmjpn = "仕入履歴ヘッダ" : col = "CHOKUSO_CD"
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim UNYO_VAL As String = "直送先コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－６．倉庫コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 倉庫コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeSoukoCd(ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Warehouse lookups pass -1 as the final argument for both the old and the new code,
            ' so both checks use the same filter.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Souko(m_ChgList(i).OldCd, False, FK02.FK02Siyokbn.SiyoAll, "", -1)

                Select Case chgret
                    ' The warehouse record has a single name field, so the history name is
                    ' SOUKO_NM trimmed, with no joining space.
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Souko.SOUKO_NM.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Souko(m_ChgList(i).NewCd, False, FK02.FK02Siyokbn.SiyoAll, "", -1)

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 20

                    ' 21 slots. Stock-movement headers and their history copies hold two warehouse
                    ' columns, NYUSOUKO_CD and SYUSOUKO_CD, and each is a separate slot. A
                    ' movement whose source and destination are both the old warehouse is
                    ' rewritten in both columns.
                    Select Case cnt
                        Case 0
                            tbnm = "M50_SOUKO" : tbnmjpn = "倉庫マスタ" : col = "SOUKO_CD"
                        Case 1
                            tbnm = "D07_JYU_BD" : tbnmjpn = "受注ボディ" : col = "SOUKO_CD"
                        Case 2
                            tbnm = "D12_URI_BD" : tbnmjpn = "売上ボディ" : col = "SOUKO_CD"
                        Case 3
                            tbnm = "D22_HTU_BD" : tbnmjpn = "発注ボディ" : col = "SOUKO_CD"
                        Case 4
                            tbnm = "D32_SIR_BD" : tbnmjpn = "仕入ボディ" : col = "SOUKO_CD"
                        Case 5
                            ' The first of the two movement columns. LockRec's generic branch
                            ' locks D41_NYUSYU_HD rows by this column, while the next slot locks
                            ' by the other column.
                            tbnm = "D41_NYUSYU_HD" : tbnmjpn = "入出庫ヘッダ" : col = "NYUSOUKO_CD"
                        Case 6
                            tbnm = "D41_NYUSYU_HD" : tbnmjpn = "入出庫ヘッダ" : col = "SYUSOUKO_CD"
                        Case 7
                            tbnm = "D61_PRD_HD" : tbnmjpn = "生産ヘッダ" : col = "SOUKO_CD"
                        Case 8
                            tbnm = "D62_PRD_BD" : tbnmjpn = "生産ボディ" : col = "SOUKO_CD"
                        Case 9
                            tbnm = "DR07_JYU_BD_LOG" : tbnmjpn = "受注履歴ボディ" : col = "SOUKO_CD"
                        Case 10
                            tbnm = "DR12_URI_BD_LOG" : tbnmjpn = "売上履歴ボディ" : col = "SOUKO_CD"
                        Case 11
                            tbnm = "DR22_HTU_BD_LOG" : tbnmjpn = "発注履歴ボディ" : col = "SOUKO_CD"
                        Case 12
                            tbnm = "DR32_SIR_BD_LOG" : tbnmjpn = "仕入履歴ボディ" : col = "SOUKO_CD"
                        Case 13
                            tbnm = "DR41_NYUSYU_HD_LOG" : tbnmjpn = "入出庫履歴ヘッダ" : col = "NYUSOUKO_CD"
                        Case 14
                            tbnm = "DR41_NYUSYU_HD_LOG" : tbnmjpn = "入出庫履歴ヘッダ" : col = "SYUSOUKO_CD"
                        Case 15
                            tbnm = "DR61_PRD_HD_LOG" : tbnmjpn = "生産履歴ヘッダ" : col = "SOUKO_CD"
                        Case 16
                            tbnm = "DR62_PRD_BD_LOG" : tbnmjpn = "生産履歴ボディ" : col = "SOUKO_CD"
                        Case 17
                            tbnm = "M52_HIN" : tbnmjpn = "商品マスタ" : col = "SOUKO_CD"
                        Case 18
                            tbnm = "M53_SOUKO_HIN" : tbnmjpn = "倉庫別商品マスタ" : col = "SOUKO_CD"
                        Case 19
                            tbnm = "MR52_HIN_LOG" : tbnmjpn = "商品履歴" : col = "SOUKO_CD"
                        Case 20
                            tbnm = "R31_SOUKO_HIN" : tbnmjpn = "倉庫別商品累計" : col = "SOUKO_CD"

                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim UNYO_VAL As String = "倉庫コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－７．事業所コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 事業所コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeJigyouCd(ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Office codes are looked up by code and a flag only, with no usage filter, and get no
            ' case-variant check.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Jigyou(m_ChgList(i).OldCd, False)

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Jigyou.JIGYOU_NM.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Jigyou(m_ChgList(i).NewCd, False)

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 32

                    ' 33 slots. They cover the office master, every transaction header and its
                    ' history copy, the masters that carry an office code (department, customer,
                    ' delivery and direct-ship destinations, supplier, warehouse, product) and the
                    ' customer and supplier running totals.
                    Select Case cnt
                        Case 0
                            tbnm = "M20_JIGYOUSYO" : tbnmjpn = "事業所マスタ" : col = "JIGYOU_CD"
                        Case 1
                            tbnm = "D06_JYU_HD" : tbnmjpn = "受注ヘッダ" : col = "JIGYOU_CD"
                        Case 2
                            tbnm = "D11_URI_HD" : tbnmjpn = "売上ヘッダ" : col = "JIGYOU_CD"
                        Case 3
                            tbnm = "D21_HTU_HD" : tbnmjpn = "発注ヘッダ" : col = "JIGYOU_CD"
                        Case 4
                            tbnm = "D31_SIR_HD" : tbnmjpn = "仕入ヘッダ" : col = "JIGYOU_CD"
                        Case 5
                            tbnm = "D41_NYUSYU_HD" : tbnmjpn = "入出庫ヘッダ" : col = "JIGYOU_CD"
                        Case 6
                            tbnm = "D61_PRD_HD" : tbnmjpn = "生産ヘッダ" : col = "JIGYOU_CD"
                        Case 7
                            tbnm = "D71_NYUKN_HD" : tbnmjpn = "入金ヘッダ" : col = "JIGYOU_CD"
                        Case 8
                            tbnm = "D81_SHA_HD" : tbnmjpn = "支払ヘッダ" : col = "JIGYOU_CD"
                        Case 9
                            tbnm = "DR06_JYU_HD_LOG" : tbnmjpn = "受注履歴ヘッダ" : col = "JIGYOU_CD"
                        Case 10
                            tbnm = "DR11_URI_HD_LOG" : tbnmjpn = "売上履歴ヘッダ" : col = "JIGYOU_CD"
                        Case 11
                            tbnm = "DR21_HTU_HD_LOG" : tbnmjpn = "発注履歴ボディ" : col = "JIGYOU_CD"
                        Case 12
                            tbnm = "DR31_SIR_HD_LOG" : tbnmjpn = "仕入履歴ヘッダ" : col = "JIGYOU_CD"
                        Case 13
                            tbnm = "DR41_NYUSYU_HD_LOG" : tbnmjpn = "入出庫履歴ヘッダ" : col = "JIGYOU_CD"
                        Case 14
                            tbnm = "DR61_PRD_HD_LOG" : tbnmjpn = "生産履歴ヘッダ" : col = "JIGYOU_CD"
                        Case 15
                            tbnm = "DR71_NYUKN_HD_LOG" : tbnmjpn = "入金履歴ヘッダ" : col = "JIGYOU_CD"
                        Case 16
                            tbnm = "DR81_SHA_HD_LOG" : tbnmjpn = "支払履歴ヘッダ" : col = "JIGYOU_CD"
                        Case 17
                            tbnm = "M28_BUKA" : tbnmjpn = "部課マスタ" : col = "JIGYOU_CD"
                        Case 18
                            tbnm = "M32_TOKSK" : tbnmjpn = "得意先マスタ" : col = "JIGYOU_CD"
                        Case 19
                            tbnm = "M33_NOUNYUSAKI" : tbnmjpn = "納入先マスタ" : col = "JIGYOU_CD"
                        Case 20
                            tbnm = "M34_CHOKUSOSAKI" : tbnmjpn = "直送先マスタ" : col = "JIGYOU_CD"
                        Case 21
                            tbnm = "M42_SIRSK" : tbnmjpn = "仕入先マスタ" : col = "JIGYOU_CD"
                        Case 22
                            tbnm = "M50_SOUKO" : tbnmjpn = "倉庫マスタ" : col = "JIGYOU_CD"
                        Case 23
                            tbnm = "M52_HIN" : tbnmjpn = "商品マスタ" : col = "JIGYOU_CD"
                        Case 24
                            tbnm = "MR32_TOKSK_LOG" : tbnmjpn = "得意先履歴" : col = "JIGYOU_CD"
                        Case 25
                            tbnm = "MR42_SIRSK_LOG" : tbnmjpn = "仕入先履歴" : col = "JIGYOU_CD"
                        Case 26
                            tbnm = "MR52_HIN_LOG" : tbnmjpn = "商品履歴" : col = "JIGYOU_CD"
                        Case 27
                            tbnm = "R11_URINYUKN" : tbnmjpn = "得意先売上入金累計" : col = "JIGYOU_CD"
                        Case 28
                            tbnm = "R12_SEIQ" : tbnmjpn = "得意先請求累計" : col = "JIGYOU_CD"
                        Case 29
                            tbnm = "R14_URINYUKNMAE" : tbnmjpn = "得意先売上入金前受累計" : col = "JIGYOU_CD"
                        Case 30
                            tbnm = "R21_SIRSHA" : tbnmjpn = "仕入先仕入支払累計" : col = "JIGYOU_CD"
                        Case 31
                            tbnm = "R22_SIHA" : tbnmjpn = "仕入先支払累計" : col = "JIGYOU_CD"
                        Case 32
                            tbnm = "R24_SIRSHAMAE" : tbnmjpn = "仕入先前払累計" : col = "JIGYOU_CD"
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim UNYO_VAL As String = "事業所コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－８．部課コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 部課コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeBukaCd(ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Department codes use FK02_Search_Buka with the same result rules as the other kinds:
            ' 0 found, 15 not registered, anything else a failure for the old code.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Buka(m_ChgList(i).OldCd, False, "")

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Buka.BUKA_NM.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Buka(m_ChgList(i).NewCd, False, "")

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 17

                    ' 18 slots. The list ends with the staff master M29_TANTO, whose BUKA_CD links
                    ' staff to departments; those links are renamed last for each pair.
                    Select Case cnt
                        Case 0
                            tbnm = "M28_BUKA" : tbnmjpn = "部課マスタ" : col = "BUKA_CD"
                        Case 1
                            tbnm = "D06_JYU_HD" : tbnmjpn = "受注ヘッダ" : col = "BUKA_CD"
                        Case 2
                            tbnm = "D11_URI_HD" : tbnmjpn = "売上ヘッダ" : col = "BUKA_CD"
                        Case 3
                            tbnm = "D21_HTU_HD" : tbnmjpn = "発注ヘッダ" : col = "BUKA_CD"
                        Case 4
                            tbnm = "D31_SIR_HD" : tbnmjpn = "仕入ヘッダ" : col = "BUKA_CD"
                        Case 5
                            tbnm = "D41_NYUSYU_HD" : tbnmjpn = "入出庫ヘッダ" : col = "BUKA_CD"
                        Case 6
                            tbnm = "D61_PRD_HD" : tbnmjpn = "生産ヘッダ" : col = "BUKA_CD"
                        Case 7
                            tbnm = "D71_NYUKN_HD" : tbnmjpn = "入金ヘッダ" : col = "BUKA_CD"
                        Case 8
                            tbnm = "D81_SHA_HD" : tbnmjpn = "支払ヘッダ" : col = "BUKA_CD"
                        Case 9
                            tbnm = "DR06_JYU_HD_LOG" : tbnmjpn = "受注履歴ヘッダ" : col = "BUKA_CD"
                        Case 10
                            tbnm = "DR11_URI_HD_LOG" : tbnmjpn = "売上履歴ヘッダ" : col = "BUKA_CD"
                        Case 11
                            tbnm = "DR21_HTU_HD_LOG" : tbnmjpn = "発注履歴ヘッダ" : col = "BUKA_CD"
                        Case 12
                            tbnm = "DR31_SIR_HD_LOG" : tbnmjpn = "仕入履歴ヘッダ" : col = "BUKA_CD"
                        Case 13
                            tbnm = "DR41_NYUSYU_HD_LOG" : tbnmjpn = "入出庫履歴ヘッダ" : col = "BUKA_CD"
                        Case 14
                            tbnm = "DR61_PRD_HD_LOG" : tbnmjpn = "生産履歴ヘッダ" : col = "BUKA_CD"
                        Case 15
                            tbnm = "DR71_NYUKN_HD_LOG" : tbnmjpn = "入金履歴ヘッダ" : col = "BUKA_CD"
                        Case 16
                            tbnm = "DR81_SHA_HD_LOG" : tbnmjpn = "支払履歴ヘッダ" : col = "BUKA_CD"
                        Case 17
                            tbnm = "M29_TANTO" : tbnmjpn = "担当者マスタ" : col = "BUKA_CD"
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim UNYO_VAL As String = "部課コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－９．担当者コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 担当者コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeTanCd(ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Staff codes need one more step than the other kinds. After the fixed table list,
            ' every INPMAN column in the database is rewritten through ChangeInpman before the
            ' history row is written.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Tanto(m_ChgList(i).OldCd, False, FK02.FK02Siyokbn.SiyoAll, "", "")

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Tanto.TAN_NM.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Tanto(m_ChgList(i).NewCd, False, FK02.FK02Siyokbn.SiyoAll, "", "")

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 26

                    ' 27 slots. Some tables hold staff codes under EIG_TNT_CD instead of TAN_CD.
                    ' The list includes the operations settings table C15_UNYO (where the F70
                    ' history rows also live) and the authority master M30_KENGEN.
                    Select Case cnt
                        Case 0
                            tbnm = "M29_TANTO" : tbnmjpn = "担当者マスタ" : col = "TAN_CD"
                        Case 1
                            tbnm = "C15_UNYO" : tbnmjpn = "運用設定マスタ" : col = "TAN_CD"
                        Case 2
                            tbnm = "D06_JYU_HD" : tbnmjpn = "受注ヘッダ" : col = "TAN_CD"
                        Case 3
                            tbnm = "D11_URI_HD" : tbnmjpn = "売上ヘッダ" : col = "TAN_CD"
                        Case 4
                            tbnm = "D21_HTU_HD" : tbnmjpn = "発注ヘッダ" : col = "TAN_CD"
                        Case 5
                            tbnm = "D31_SIR_HD" : tbnmjpn = "仕入ヘッダ" : col = "TAN_CD"
                        Case 6
                            tbnm = "D41_NYUSYU_HD" : tbnmjpn = "入出庫ヘッダ" : col = "TAN_CD"
                        Case 7
                            tbnm = "D61_PRD_HD" : tbnmjpn = "生産ヘッダ" : col = "TAN_CD"
                        Case 8
                            tbnm = "D71_NYUKN_HD" : tbnmjpn = "入金ヘッダ" : col = "TAN_CD"
                        Case 9
                            tbnm = "D81_SHA_HD" : tbnmjpn = "支払ヘッダ" : col = "TAN_CD"
                        Case 10
                            tbnm = "DR06_JYU_HD_LOG" : tbnmjpn = "受注履歴ヘッダ" : col = "TAN_CD"
                        Case 11
                            tbnm = "DR11_URI_HD_LOG" : tbnmjpn = "売上履歴ヘッダ" : col = "TAN_CD"
                        Case 12
                            tbnm = "DR21_HTU_HD_LOG" : tbnmjpn = "発注履歴ヘッダ" : col = "TAN_CD"
                        Case 13
                            tbnm = "DR31_SIR_HD_LOG" : tbnmjpn = "仕入履歴ヘッダ" : col = "TAN_CD"
                        Case 14
                            tbnm = "DR41_NYUSYU_HD_LOG" : tbnmjpn = "入出庫履歴ヘッダ" : col = "TAN_CD"
                        Case 15
                            tbnm = "DR61_PRD_HD_LOG" : tbnmjpn = "生産履歴ヘッダ" : col = "TAN_CD"
                        Case 16
                            tbnm = "DR71_NYUKN_HD_LOG" : tbnmjpn = "入金履歴ヘッダ" : col = "TAN_CD"
                        Case 17
                            tbnm = "DR81_SHA_HD_LOG" : tbnmjpn = "支払履歴ヘッダ" : col = "TAN_CD"
                        Case 18
                            tbnm = "LS10_SIHA" : tbnmjpn = "支払締切ヘッダ" : col = "EIG_TNT_CD"
                        Case 19
                            tbnm = "LU10_SEIQ" : tbnmjpn = "請求締切ヘッダ" : col = "EIG_TNT_CD"
                        Case 20
                            tbnm = "M30_KENGEN" : tbnmjpn = "担当者権限マスタ" : col = "TAN_CD"
                        Case 21
                            tbnm = "M32_TOKSK" : tbnmjpn = "得意先マスタ" : col = "EIG_TNT_CD"
                        Case 22
                            tbnm = "M42_SIRSK" : tbnmjpn = "仕入先マスタ" : col = "EIG_TNT_CD"
                        Case 23
                            tbnm = "M50_SOUKO" : tbnmjpn = "倉庫マスタ" : col = "EIG_TNT_CD"
                        Case 24
                            tbnm = "M93_TANTO_YOSAN" : tbnmjpn = "担当者予算マスタ" : col = "TAN_CD"
                        Case 25
                            tbnm = "MR32_TOKSK_LOG" : tbnmjpn = "得意先履歴" : col = "EIG_TNT_CD"
                        Case 26
                            tbnm = "MR42_SIRSK_LOG" : tbnmjpn = "仕入先履歴" : col = "EIG_TNT_CD"
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                Next
                '入力担当者コードを変更
                chgret = ChangeInpman(m_ChgList(i).OldCd, m_ChgList(i).NewCd, PO_ErrMsg)
                ' ChangeInpman runs after the fixed list and before the history row. If it fails,
                ' the pair returns -255 with the fixed tables already rewritten and no history row
                ' written for the pair.
                If chgret < 0 Then Return ret

                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim UNYO_VAL As String = "担当者コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－10．口座コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 口座コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeKozaCd(ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Account codes are looked up with a usage filter only and get no case-variant check.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Koza(m_ChgList(i).OldCd, False, FK02.FK02Siyokbn.SiyoAll)

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Koza.KOZA_NM.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Koza(m_ChgList(i).NewCd, False, FK02.FK02Siyokbn.SiyoAll)

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 8

                    ' Nine slots. The receipt and payment bodies D72_NYUKN_BD and D82_SHA_BD are
                    ' locked through their headers by LockRec; the rest are locked on their own
                    ' rows.
                    Select Case cnt
                        Case 0
                            tbnm = "M24_KOZA" : tbnmjpn = "口座マスタ" : col = "KOZA_CD"
                        Case 1
                            tbnm = "D72_NYUKN_BD" : tbnmjpn = "入金ボディ" : col = "KOZA_CD"
                        Case 2
                            tbnm = "D82_SHA_BD" : tbnmjpn = "支払ボディ" : col = "KOZA_CD"
                        Case 3
                            tbnm = "DR72_NYUKN_BD_LOG" : tbnmjpn = "入金履歴ボディ" : col = "KOZA_CD"
                        Case 4
                            tbnm = "DR82_SHA_BD_LOG" : tbnmjpn = "支払履歴ボディ" : col = "KOZA_CD"
                        Case 5
                            tbnm = "M32_TOKSK" : tbnmjpn = "得意先マスタ" : col = "KOZA_CD"
                        Case 6
                            tbnm = "M42_SIRSK" : tbnmjpn = "仕入先マスタ" : col = "KOZA_CD"
                        Case 7
                            tbnm = "MR32_TOKSK_LOG" : tbnmjpn = "得意先履歴" : col = "KOZA_CD"
                        Case 8
                            tbnm = "MR42_SIRSK_LOG" : tbnmjpn = "仕入先履歴" : col = "KOZA_CD"
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim UNYO_VAL As String = "口座コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　１－11.得意先分類コード変更(1～5)
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 得意先分類コードを変更する
    ''' </summary>
    ''' <param name="PI_Kbn">分類区分 1～5</param>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeTokskBnrCd(ByVal PI_Kbn As String, ByRef PO_ErrMsg As String) As Int32

        ' Customer classifications come in divisions. PI_Kbn picks the division and is passed to
        ' the lookup, the master filter and the column name, so the whole run stays inside one
        ' division.
        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim cond As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_TokskBnr(PI_Kbn, m_ChgList(i).OldCd, False)

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_TokskBnr.BNR_NM.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_TokskBnr(PI_Kbn, m_ChgList(i).NewCd, False)

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 2
                    ' cond is reset for every slot, so the division filter set for the master slot
                    ' does not carry over into the WHERE clauses of the customer tables.
                    cond = ""
                    Select Case cnt
                        Case 0
                            tbnm = "M31_TOKSK_BNR" : tbnmjpn = "得意先分類マスタ" : col = "TOKSK_BNR_CD"
                            ' The classification master holds codes for every division in one
                            ' table, so its slot adds a TOKSK_BNR_KBN filter. The condition ends
                            ' with AND because LockRec and ChangeRec append the KAISYA_CD test
                            ' right after it.
                            cond = " TOKSK_BNR_KBN = '" & PI_Kbn & "' AND "
                        Case 1
                            ' Customer tables keep one column per division, named by appending
                            ' PI_Kbn; for example, PI_Kbn "3" gives TOKSK_BNR_CD3. Only that
                            ' column is rewritten, so the same code used in other divisions stays
                            ' unchanged.
                            tbnm = "M32_TOKSK" : tbnmjpn = "得意先マスタ" : col = "TOKSK_BNR_CD" & PI_Kbn
                        Case 2
                            tbnm = "MR32_TOKSK_LOG" : tbnmjpn = "得意先履歴" : col = "TOKSK_BNR_CD" & PI_Kbn
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg, cond)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg, cond)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                ' The history text labels the change as a customer-classification code and does
                ' not include the division number.
                Dim UNYO_VAL As String = "得意先分類コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function
    '------------------------------------------------------------------------------------------------------------------------------
    '　１－12.仕入先分類コード変更(1～5)
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 仕入先分類コードを変更する(1～5)
    ''' </summary>
    ''' <param name="PI_Kbn">分類区分 1～5</param>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeSirskBnrCd(ByVal PI_Kbn As String, ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim cond As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Same division-scoped sequence as the customer-classification version, applied to the
            ' supplier classification master and supplier tables.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_SirskBnr(PI_Kbn, m_ChgList(i).OldCd, False)

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_SirskBnr.BNR_NM.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_SirskBnr(PI_Kbn, m_ChgList(i).NewCd, False)

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 2
                    cond = ""
                    Select Case cnt
                        Case 0
                            tbnm = "M41_SIRSK_BNR" : tbnmjpn = "仕入先分類マスタ" : col = "SIRSK_BNR_CD"
                            ' Limits the master update to this division, for example SIRSK_BNR_KBN
                            ' = '2', with the trailing AND needed before the company test.
                            cond = " SIRSK_BNR_KBN = '" & PI_Kbn & "' AND "
                        Case 1
                            ' The supplier tables' division column is chosen by name, for example
                            ' SIRSK_BNR_CD2 when PI_Kbn is "2".
                            tbnm = "M42_SIRSK" : tbnmjpn = "仕入先マスタ" : col = "SIRSK_BNR_CD" & PI_Kbn
                        Case 2
                            tbnm = "MR42_SIRSK_LOG" : tbnmjpn = "仕入先履歴" : col = "SIRSK_BNR_CD" & PI_Kbn
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg, cond)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg, cond)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim UNYO_VAL As String = "仕入先分類コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function
    '------------------------------------------------------------------------------------------------------------------------------
    '　１－13.商品分類コード変更(1～6)
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 商品分類コードを変更する
    ''' </summary>
    ''' <param name="PI_Kbn">分類区分 1～6</param>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeHinBnrCd(ByVal PI_Kbn As String, ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim cond As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' Product classifications have six divisions. PI_Kbn is used in the lookup, the master
            ' filter and the column name, as in the other classification functions.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_HinBnr(PI_Kbn, m_ChgList(i).OldCd, False)

                Select Case chgret
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_HinBnr.BNR_NM.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_HinBnr(PI_Kbn, m_ChgList(i).NewCd, False)

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 2
                    cond = ""
                    Select Case cnt
                        Case 0
                            tbnm = "M51_HIN_BNR" : tbnmjpn = "商品分類マスタ" : col = "HIN_BNR_CD"
                            ' Restricts the master rows to HIN_BNR_KBN equal to PI_Kbn, so the
                            ' same code in other product-classification divisions is left alone.
                            cond = " HIN_BNR_KBN = '" & PI_Kbn & "' AND "
                        Case 1
                            ' The product master and its history copy hold one column per
                            ' division, for example HIN_BNR_CD6 when PI_Kbn is "6".
                            tbnm = "M52_HIN" : tbnmjpn = "商品マスタ" : col = "HIN_BNR_CD" & PI_Kbn
                        Case 2
                            tbnm = "MR52_HIN_LOG" : tbnmjpn = "商品履歴" : col = "HIN_BNR_CD" & PI_Kbn
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg, cond)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg, cond)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                ' This history text includes the division number; for example, PI_Kbn "2", old
                ' "K1" and new "K2" give 商品分類コード2を[K1]から[K2]に変更.
                Dim UNYO_VAL As String = "商品分類コード" & PI_Kbn & "を[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function
    '------------------------------------------------------------------------------------------------------------------------------
    '　１－14.地区コード変更
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 地区コードを変更する
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeTikuCd(ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim chgret As Int32
        Dim tbnm As String
        Dim tbnmjpn As String
        Dim col As String
        Dim strNewNm As String
        Try
            PO_ErrMsg = ""

            ' District codes follow the plain sequence: two exact-match lookups and no
            ' case-variant check.
            For i As Int32 = 0 To m_ChgList.Count - 1
                '新旧コードのチェックをする
                '旧コード「取得」(参照)
                chgret = FK02.FK02_Search_Tiku(m_ChgList(i).OldCd, False)

                Select Case chgret
                    ' The district lookup record exposes its name as BNR_NM, which becomes the
                    ' history name text.
                    Case 0
                        '０以外なら登録されていないので次へ
                        strNewNm = gusrFK02_Tiku.BNR_NM.Trim
                    Case 15
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] は登録されていません"
                        Return ret
                    Case Else
                        PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] のチェックに失敗しました"
                        Return ret
                End Select
                '
                '新コード「取得」(参照)
                chgret = FK02.FK02_Search_Tiku(m_ChgList(i).NewCd, False)

                Select Case chgret
                    Case 0
                        'あったらエラー
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] は既に登録されているため指定できません"
                        Return ret
                    Case Is < 0
                        PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] のチェックに失敗しました"
                        Return ret
                End Select

                '各テーブルのコードを置き換える
                For cnt As Integer = 0 To 12

                    ' 13 slots: the district master, transaction headers and their history copies,
                    ' the payment and billing closing data, and the customer and supplier masters.
                    Select Case cnt
                        Case 0
                            tbnm = "M27_TIKU" : tbnmjpn = "地区マスタ" : col = "TIKU_CD"
                        Case 1
                            tbnm = "D06_JYU_HD" : tbnmjpn = "受注ヘッダ" : col = "TIKU_CD"
                        Case 2
                            tbnm = "D11_URI_HD" : tbnmjpn = "売上ヘッダ" : col = "TIKU_CD"
                        Case 3
                            tbnm = "D21_HTU_HD" : tbnmjpn = "発注ヘッダ" : col = "TIKU_CD"
                        Case 4
                            tbnm = "D31_SIR_HD" : tbnmjpn = "仕入ヘッダ" : col = "TIKU_CD"
                        Case 5
                            tbnm = "DR06_JYU_HD_LOG" : tbnmjpn = "受注履歴ヘッダ" : col = "TIKU_CD"
                        Case 6
                            tbnm = "DR11_URI_HD_LOG" : tbnmjpn = "売上履歴ヘッダ" : col = "TIKU_CD"
                        Case 7
                            tbnm = "DR21_HTU_HD_LOG" : tbnmjpn = "発注履歴ヘッダ" : col = "TIKU_CD"
                        Case 8
                            tbnm = "DR31_SIR_HD_LOG" : tbnmjpn = "仕入履歴ヘッダ" : col = "TIKU_CD"
                        Case 9
                            tbnm = "LS10_SIHA" : tbnmjpn = "支払締切データ" : col = "TIKU_CD"
                        Case 10
                            tbnm = "LU10_SEIQ" : tbnmjpn = "請求締切データ" : col = "TIKU_CD"
                        Case 11
                            tbnm = "M32_TOKSK" : tbnmjpn = "得意先マスタ" : col = "TIKU_CD"
                        Case 12
                            tbnm = "M42_SIRSK" : tbnmjpn = "仕入先マスタ" : col = "TIKU_CD"
                    End Select

                    'ロック
                    chgret = LockRec(tbnm, tbnmjpn, col, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                    '更新
                    chgret = ChangeRec(tbnm, tbnmjpn, col, m_ChgList(i).NewCd, m_ChgList(i).OldCd, PO_ErrMsg)
                    If chgret < 0 Then Return ret
                Next
                '運用設定マスタに履歴を書き込み
                Const PG_ID As String = "F70"
                Dim Key_Cd As String = ""
                Dim UNYO_SBT As String = "コード変更履歴(" & Now.ToString("yyyy/MM/dd HH:mm:ss:fff", System.Globalization.DateTimeFormatInfo.InvariantInfo) & ")"
                Dim UNYO_VAL As String = "地区コードを[" & m_ChgList(i).OldCd & "]から[" & m_ChgList(i).NewCd & "]に変更"
                ' 処理日時　入力担当者
                chgret = FK01_WriteUnyoInfo(PG_ID, Key_Cd, UNYO_SBT, UNYO_VAL, PO_ErrMsg, False, False, m_chgTime & " " & m_inpmanNm, strNewNm, "")
                If chgret < 0 Then
                    PO_ErrMsg = "運用設定マスタへの履歴の書き込みに失敗" & PO_ErrMsg
                    Return ret
                End If

                'プログレスバーカウントアップ
                m_frmSyori.CountUp(0)
                System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    PO_ErrMsg = "処理を中止しました。"
                    Return ret
                End If
            Next
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　入力担当者コードを変更する
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 入力担当者コードを変更する
    ''' </summary>
    ''' <param name="PI_OldCd">旧コード</param>
    ''' <param name="PI_NewCd">新コード</param>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:変更処理エラー　-255以外：それぞれクラス処理中に発生したエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeInpman(ByVal PI_OldCd As String, ByVal PI_NewCd As String, ByRef PO_ErrMsg As String) As Int32
        ' The tables are not listed in code. They are found at run time, so any user table that
        ' has an INPMAN column is covered without changes here.
        Dim ret As Int32 = -255
        Dim SqlTxt As String
        Dim ds As DataSet = Nothing

        Try
            PO_ErrMsg = ""
            'テーブル取得用SQL文字列
            SqlTxt = ""
            ' Joins the catalog views sysobjects and syscolumns on the object id to list user
            ' tables (xtype 'U') that have a column named INPMAN, leaving out names that start
            ' with W. Sorting by name fixes the order of tables, so runs take their locks in the
            ' same alphabetical order.
            SqlTxt = "SELECT "
            SqlTxt = SqlTxt & " SYSOBJ.name AS TABLE_NAME "            'テーブル名
            SqlTxt = SqlTxt & "FROM "
            SqlTxt = SqlTxt & " syscolumns AS SYSCOL, "         'システムテーブル：列情報
            SqlTxt = SqlTxt & " sysobjects AS SYSOBJ "          'システムテーブル：テーブル名格納
            SqlTxt = SqlTxt & "WHERE "
            SqlTxt = SqlTxt & " SYSOBJ.xtype = 'U' AND "
            SqlTxt = SqlTxt & " SYSCOL.id = SYSOBJ.id AND "
            SqlTxt = SqlTxt & " SYSCOL.name = 'INPMAN' AND "
            SqlTxt = SqlTxt & " SYSOBJ.name NOT LIKE 'W%' "            'テストテーブルは無視する為
            SqlTxt = SqlTxt & "ORDER BY SYSOBJ.name"
            'データアダプタ
            ds = New DataSet
            Dim SqlErr As Com.Com01Def.Com01Err = gcnnMain.ExecuteAdapter(SqlTxt, ds, "")
            Dim tbl As DataTable

            Select Case SqlErr
                ' Ok and Inv are both accepted from the catalog query. Any other result stops with
                ' a fixed message, before any table is touched.
                Case Com01Def.Com01Err.Ok, Com01Def.Com01Err.Inv
                    tbl = ds.Tables(0)
                    '取得されたテーブルに更新をかける
                    For i As Integer = 0 To tbl.Rows.Count - 1
                        ' Three tables are excluded by exact name, so their INPMAN values keep the
                        ' old code even if they match.
                        If Not (tbl.Rows(i)("TABLE_NAME").ToString() = "C21_NENGOU" Or _
                            tbl.Rows(i)("TABLE_NAME").ToString() = "M01_KAZEI_HD" Or _
                            tbl.Rows(i)("TABLE_NAME").ToString() = "M01_KAZEI_BD") Then
                            ' An empty display name makes LockRec and ChangeRec use the physical
                            ' table name in messages. No extra condition is passed, so every row
                            ' of the company whose INPMAN equals the old code is locked and
                            ' rewritten. A table whose name matches one of LockRec's body cases is
                            ' locked through its header join.
                            If LockRec(tbl.Rows(i)("TABLE_NAME").ToString(), "", "INPMAN", PI_OldCd, PO_ErrMsg) < 0 Then
                                Return ret
                            End If
                            If ChangeRec(tbl.Rows(i)("TABLE_NAME").ToString(), "", "INPMAN", PI_NewCd, PI_OldCd, PO_ErrMsg) < 0 Then
                                Return ret
                            End If
                        End If
                    Next
                    ' The normal path disposes the DataSet and sets it to Nothing, so the Finally
                    ' block skips it.
                    ds.Dispose()                                     'データセットオブジェクト廃棄
                    ds = Nothing
                    ret = 0
                Case Else
                    PO_ErrMsg = "入力担当者列があるテーブル名の取得に失敗しました"
                    Return ret
            End Select
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Try
                ' Runs on every exit. It disposes a DataSet left over from an early return or
                ' exception. Errors during disposal are swallowed so they cannot replace ret or
                ' PO_ErrMsg.
                If Not ds Is Nothing Then
                    ds.Dispose()                                     'データセットオブジェクト廃棄
                End If
            Catch ex As Exception
            End Try
        End Try

        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　レコードをロック
    '------------------------------------------------------------------------------------------------------------------------------
    '  共通クラスを使用しない直接的な更新処理のため
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' レコードをロック
    ''' </summary>
    ''' <param name="PI_Table">テーブル名</param>
    ''' <param name="PI_TableJpn">テーブル名(日本語)</param>
    ''' <param name="PI_Col">項目名</param>
    ''' <param name="PI_OldCd">旧コード</param>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <param name="PI_OtherCond">その他条件</param>
    ''' <returns>0:正常　-255:ロック処理エラー</returns>
    ''' <remarks></remarks>
    Public Function LockRec(ByVal PI_Table As String, ByVal PI_TableJpn As String, _
                            ByVal PI_Col As String, _
                            ByVal PI_OldCd As String, ByRef PO_ErrMsg As String, _
                            Optional ByVal PI_OtherCond As String = "") As Int32
        Dim ret As Int32 = -255
        Dim SqlTxt As String
        Dim ds As DataSet = Nothing
        Try
            PO_ErrMsg = ""
            ' An empty display name falls back to the physical table name; ChangeInpman relies on
            ' this.
            If PI_TableJpn = "" Then
                PI_TableJpn = PI_Table
            End If
            ' Single quotes in the code are doubled so the code fits inside the quoted SQL
            ' literal; for example, A'1 becomes 'A''1'. Table name, column and PI_OtherCond are
            ' concatenated exactly as passed.
            PI_OldCd = Replace(PI_OldCd, "'", "''")
            SqlTxt = ""

            ' Bodies listed here are locked through their headers. The query takes UPDLOCK on the
            ' header rows joined to body rows that hold the old code, and reads the header's
            ' CNTER. Every other table is locked on its own rows. PI_OtherCond is used only in the
            ' generic branch.
            Select Case PI_Table
                Case "D07_JYU_BD"
                    ' Order bodies join their header on JDATA_NO and company. A body row with the
                    ' old code locks the D06_JYU_HD row that has the same JDATA_NO.
                    SqlTxt = "SELECT H.CNTER FROM D06_JYU_HD AS H WITH (UPDLOCK) "
                    SqlTxt = SqlTxt & "INNER JOIN " & PI_Table & " AS B ON "
                    SqlTxt = SqlTxt & " B." & PI_Col & "  = '" & PI_OldCd & "' AND "
                    SqlTxt = SqlTxt & " B.JDATA_NO = H.JDATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' "
                    SqlTxt = SqlTxt & "WHERE H.KAISYA_CD = '" & gstrKaiCd & "' "
                Case "D22_HTU_BD"
                    ' Purchase-order bodies join D21_HTU_HD on HDATA_NO instead of JDATA_NO.
                    SqlTxt = "SELECT H.CNTER FROM D21_HTU_HD AS H WITH (UPDLOCK) "
                    SqlTxt = SqlTxt & "INNER JOIN " & PI_Table & " AS B ON "
                    SqlTxt = SqlTxt & " B." & PI_Col & "  = '" & PI_OldCd & "' AND "
                    SqlTxt = SqlTxt & " B.HDATA_NO = H.HDATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' "
                    SqlTxt = SqlTxt & "WHERE "
                    SqlTxt = SqlTxt & " H.KAISYA_CD = '" & gstrKaiCd & "' "
                ' These five bodies share a DATA_NO join. The inner Select maps each body to its
                ' header, and Case Else stands for D82_SHA_BD.
                Case "D12_URI_BD", "D32_SIR_BD", "D42_NYUSYU_BD", "D72_NYUKN_BD", "D82_SHA_BD"
                    Dim Tbl As String
                    Select Case PI_Table
                        Case "D12_URI_BD"
                            Tbl = "D11_URI_HD"
                        Case "D32_SIR_BD"
                            Tbl = "D31_SIR_HD"
                        Case "D42_NYUSYU_BD"
                            Tbl = "D41_NYUSYU_HD"
                        Case "D72_NYUKN_BD"
                            Tbl = "D71_NYUKN_HD"
                        Case Else
                            Tbl = "D81_SHA_HD"
                    End Select
                    SqlTxt = "SELECT H.CNTER FROM " & Tbl & " AS H WITH (UPDLOCK) "
                    SqlTxt = SqlTxt & "INNER JOIN " & PI_Table & " AS B ON "
                    SqlTxt = SqlTxt & " B." & PI_Col & "  = '" & PI_OldCd & "' AND "
                    SqlTxt = SqlTxt & " B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' "
                    SqlTxt = SqlTxt & "WHERE"
                    SqlTxt = SqlTxt & " H.KAISYA_CD = '" & gstrKaiCd & "' "
                Case Else
                    ' Generic branch: the table must have CNTER and KAISYA_CD columns.
                    ' PI_OtherCond sits between the code test and the company test, so it must be
                    ' empty or end with AND. For example, " TOKSK_BNR_KBN = '1' AND " produces
                    ' WHERE TOKSK_BNR_CD = 'A' AND TOKSK_BNR_KBN = '1' AND KAISYA_CD = ….
                    SqlTxt = "SELECT CNTER FROM " & PI_Table & " WITH (UPDLOCK) WHERE "
                    SqlTxt = SqlTxt & PI_Col & "  = '" & PI_OldCd & "' AND "
                    SqlTxt = SqlTxt & PI_OtherCond
                    SqlTxt = SqlTxt & " KAISYA_CD = '" & gstrKaiCd & "' "
            End Select
            'データアダプタ
            ds = New DataSet
            ' The rows are fetched only to take the locks; their contents are never read. UPDLOCK
            ' holds the locks until the surrounding transaction on gcnnMain ends, so the later
            ' UPDATE on the same rows cannot be pre-empted inside that transaction.
            Dim SqlErr As Com.Com01Def.Com01Err = gcnnMain.ExecuteAdapter(SqlTxt, ds, "")

            ' LockErr gets the "busy elsewhere" message. Ok and Inv both count as success, so a
            ' table that holds no rows with the old code is no obstacle. Any other result gives a
            ' generic lock-failure message naming the table.
            Select Case SqlErr
                Case Com.Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他の端末または他の処理で処理中のためロックできません。(" & PI_TableJpn & ")"
                    Return ret
                Case Com.Com01Def.Com01Err.Ok, Com.Com01Def.Com01Err.Inv
                Case Else
                    PO_ErrMsg = "ロックに失敗しました。(" & PI_TableJpn & ")"
                    Return ret
            End Select

            ds.Dispose()                                     'データセットオブジェクト廃棄
            ds = Nothing
            ret = 0

        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Try
                If Not ds Is Nothing Then
                    ds.Dispose()                                     'データセットオブジェクト廃棄
                End If
            Catch ex As Exception
            End Try
        End Try

        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　レコードを更新する
    '------------------------------------------------------------------------------------------------------------------------------
    '  共通クラスは使用していない
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' レコードを更新する
    ''' </summary>
    ''' <param name="PI_Table">テーブル名</param>
    ''' <param name="PI_TableJpn">テーブル名(日本語)</param>
    ''' <param name="PI_Col">項目名</param>
    ''' <param name="PI_NewCd">新コード</param>
    ''' <param name="PI_OldCd">旧コード</param>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <param name="PI_OtherCond">その他条件</param>
    ''' <returns>0:正常　-255:ロック処理エラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeRec(ByVal PI_Table As String, ByVal PI_TableJpn As String, _
                                ByVal PI_Col As String, _
                                ByVal PI_NewCd As String, ByVal PI_OldCd As String, ByRef PO_ErrMsg As String, _
                                Optional ByVal PI_OtherCond As String = "") As Int32
        Dim ret As Int32 = -255
        Try
            PO_ErrMsg = ""
            If PI_TableJpn = "" Then
                PI_TableJpn = PI_Table
            End If
            ' Both codes get their quotes doubled so they fit inside the quoted literals of the
            ' UPDATE.
            PI_NewCd = Replace(PI_NewCd, "'", "''")
            PI_OldCd = Replace(PI_OldCd, "'", "''")

            Dim SqlTxt As String = ""

            ' Builds one UPDATE per call that rewrites every matching row of the company. For
            ' example, M28_BUKA, column BUKA_CD, old 10 and new 20 give UPDATE M28_BUKA SET
            ' BUKA_CD = '20' WHERE BUKA_CD = '10' AND KAISYA_CD = …. PI_OtherCond follows the same
            ' trailing-AND rule as in LockRec.
            SqlTxt = "UPDATE " & PI_Table & " SET " & PI_Col & " = '" & PI_NewCd & "' "
            SqlTxt = SqlTxt & "WHERE "
            SqlTxt = SqlTxt & PI_Col & " = '" & PI_OldCd & "' AND "
            SqlTxt = SqlTxt & PI_OtherCond
            SqlTxt = SqlTxt & " KAISYA_CD = '" & gstrKaiCd & "' "
            ' LockErr means another session blocks the update. Ok and Inv are both accepted as
            ' success. Any other result gives a generic update-failure message naming the table.
            Select Case gcnnMain.RunSql(SqlTxt, 0)
                Case Com.Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません。(" & PI_TableJpn & ")"
                    Return ret
                Case Com.Com01Def.Com01Err.Ok, Com.Com01Def.Com01Err.Inv
                    '正常
                Case Else
                    PO_ErrMsg = "更新に失敗しました。（" & PI_TableJpn & ")"
                    Return ret
            End Select
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　CSVファイルを読み込む
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CSVファイルを読み込む
    ''' </summary>
    ''' <param name="PI_FilePath">ファイルパス</param>
    ''' <param name="PI_Skip1Line">1行目無視</param>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:CSVファイル読み込みエラー</returns>
    ''' <remarks></remarks>
    Public Function ReadFile(ByVal PI_FilePath As String, ByVal PI_Skip1Line As Boolean, ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim fs As System.IO.StreamReader = Nothing
        Try
            PO_ErrMsg = ""

            Dim buff As String
            Dim ary() As String
            ' Opening is wrapped on its own, so a missing or unreadable file gives a fixed message
            ' instead of the exception text.
            Try
                ' The file is decoded as Shift-JIS, so codes containing Japanese text are read
                ' correctly.
                fs = New System.IO.StreamReader(PI_FilePath, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Catch ex As Exception
                PO_ErrMsg = "ファイルのオープンに失敗しました"
                Return ret
            End Try

            Dim rowCnt As Int32
            rowCnt = 1

            While Not fs.EndOfStream
                buff = fs.ReadLine
                If Not (PI_Skip1Line And rowCnt = 1) Then
                    ' Fields are split on tab characters, not commas. Exactly two fields are
                    ' required, so a blank line (one empty field) or a trailing tab (three fields)
                    ' stops the read.
                    ary = Split(buff, vbTab)

                    If ary.Length <> 2 Then
                        PO_ErrMsg = rowCnt & "行目の項目が２つではありません。１行に旧コードと新コードの２つを指定してください"
                        Return ret
                    End If
                    ' Whitespace-only fields count as missing, because the test uses the trimmed
                    ' text.
                    If ary(0).Trim = "" Then
                        PO_ErrMsg = rowCnt & "行目の旧コードがありません。"
                        Return ret
                    End If

                    If ary(1).Trim = "" Then
                        PO_ErrMsg = rowCnt & "行目の新コードがありません。"
                        Return ret
                    End If

                    ' The comparison uses trimmed, case-sensitive text, so "a1" to "A1" passes
                    ' here and is handled later by the case-variant rules.
                    If ary(0).Trim = ary(1).Trim Then
                        PO_ErrMsg = rowCnt & "行目の旧コードと新コードが同じです。"
                        Return ret
                    End If

                    Dim info As ChgInfo = Nothing
                    info.Initialize(ary(0).Trim, ary(1).Trim)

                    ' Pairs are appended to the shared m_ChgList, which is not cleared first.
                    ' Lines read before a failing line stay in the list, and calling ReadFile
                    ' twice accumulates both files. Duplicate or chained pairs in one file are not
                    ' detected here.
                    m_ChgList.Add(info)
                End If
                rowCnt += 1
            End While
            fs.Close()
            fs.Dispose()
            fs = Nothing

            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Try
                If Not fs Is Nothing Then
                    fs.Close()
                    fs.Dispose()
                End If
            Catch ex As Exception
            End Try
        End Try
        Return ret
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    '　履歴を検索・一覧に表示する
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 履歴を検索・一覧に表示する
    ''' </summary>
    ''' <param name="PI_TaisyoNm">対象名</param>
    ''' <param name="PO_Date_Inpman">登録日時・登録担当</param>
    ''' <param name="PO_Info">情報</param>
    ''' <param name="PO_Nm">氏名</param>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:履歴取得エラー</returns>
    ''' <remarks></remarks>
    Public Function ReadRireki(ByVal PI_TaisyoNm As String, _
                               ByRef PO_Date_Inpman As List(Of String), _
                               ByRef PO_Info As List(Of String), _
                               ByRef PO_Nm As List(Of String), ByRef PO_ErrMsg As String) As Int32

        Dim ret As Int32 = -255
        Dim SqlTxt As String

        Dim ds As DataSet = Nothing
        Try
            PO_ErrMsg = ""
            ' The three output lists are cleared first, so they never carry rows from an earlier
            ' call.
            PO_Date_Inpman.Clear()
            PO_Info.Clear()
            PO_Nm.Clear()

            SqlTxt = ""
            SqlTxt = "SELECT UNYO_VAL, BIKOU_1, BIKOU_2 FROM C15_UNYO "
            SqlTxt = SqlTxt & "WHERE "
            ' A blank target name lists every F70 history row. Otherwise the name must match the
            ' start of UNYO_VAL; for example, 得意先 finds both 得意先コードを… and 得意先分類コードを… rows. Quotes
            ' are doubled, while % and _ keep their LIKE wildcard meaning.
            If PI_TaisyoNm.Trim <> "" Then
                SqlTxt = SqlTxt & " UNYO_VAL LIKE '" & Replace(PI_TaisyoNm.Trim, "'", "''") & "%' AND "
            End If
            ' Rows are limited to program F70 and the current company. BIKOU_1 DESC is a text
            ' sort, so newest-first order holds only as long as the stored date text sorts
            ' chronologically.
            SqlTxt = SqlTxt & " PG_ID = 'F70' AND KAISYA_CD = '" & gstrKaiCd & "' "
            SqlTxt = SqlTxt & "ORDER BY BIKOU_1 DESC "
            ds = New DataSet
            Dim SqlErr As Com.Com01Def.Com01Err = gcnnMain.ExecuteAdapter(SqlTxt, ds, "")

            Select Case SqlErr
                Case Com.Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他の端末または他の処理で処理中のため履歴の取得に失敗しました。"
                    Return ret
                ' No matching rows is a normal result: 0 is returned with the three lists empty.
                Case Com.Com01Def.Com01Err.Inv
                    'データがないことは正常
                    ret = 0
                    Return ret
                Case Com.Com01Def.Com01Err.Ok
                    ' The three lists grow together, one entry per row, so index i in each list
                    ' refers to the same history record.
                    For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                        PO_Date_Inpman.Add(ds.Tables(0).Rows(i)("BIKOU_1").ToString.Trim)
                        PO_Info.Add(ds.Tables(0).Rows(i)("UNYO_VAL").ToString.Trim)
                        PO_Nm.Add(ds.Tables(0).Rows(i)("BIKOU_2").ToString.Trim)
                    Next
                    '正常
                Case Else
                    PO_ErrMsg = "履歴の取得に失敗しました。"
                    Return ret
            End Select
            ds.Dispose()
            ds = Nothing
            ret = 0

        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        Finally
            Try
                If Not ds Is Nothing Then
                    ds.Dispose()                                     'データセットオブジェクト廃棄
                End If
            Catch ex As Exception
            End Try
        End Try
        Return ret
    End Function


    '------------------------------------------------------------------------------------------------------------------------------
    '　表示されているコード変更情報をチェックする
    '------------------------------------------------------------------------------------------------------------------------------
    '  メイン処理で使用している.
    '------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 表示されているコード変更情報をチェックする
    ''' </summary>
    ''' <param name="PI_Taisyo">対象</param>
    ''' <param name="PO_ErrMsg">エラー発生時の共通エラーメッセージ</param>
    ''' <returns>0:正常　-255:チェックエラー</returns>
    ''' <remarks></remarks>
    Public Function ChangeErrCheck(ByVal PI_Taisyo As enmTaisyo, ByRef PO_ErrMsg As String) As Int32
        Dim ret As Int32 = -255

        ' Shift_JIS uses one byte for half-width characters and two for full-width ones. A byte
        ' count above the character count therefore reveals full-width input; for example, "A１" is
        ' 2 characters but 3 bytes. Half-width katakana take one byte and pass.
        Dim sjisEnc As System.Text.Encoding = _
                System.Text.Encoding.GetEncoding("Shift_JIS")

        Try
            PO_ErrMsg = ""
            ' Only new codes are checked for format. The method stops at the first failing pair,
            ' and an empty list returns 0. The Change* functions do not repeat these checks, so
            ' the caller runs this one before them.
            For i As Int32 = 0 To m_ChgList.Count - 1
                If sjisEnc.GetByteCount(m_ChgList(i).NewCd) <> m_ChgList(i).NewCd.Length Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] に全角文字が入っています"
                    Return ret
                End If
                ' An apostrophe in a new code is rejected outright, even though LockRec and
                ' ChangeRec double quotes.
                If m_ChgList(i).NewCd.IndexOf("'") >= 0 Then
                    PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています"
                    Return ret
                End If

                ' Length limits by target: 14 characters for customer, supplier, product, delivery
                ' and direct-ship codes, 2 for office codes, and 4 for all others. Full-width
                ' input was already rejected, so Length equals the byte width here. Old codes are
                ' never length-checked.
                Select Case PI_Taisyo
                    Case enmTaisyo.TokskCd
                        ' For customer codes, one fixed value is refused both as the old code and
                        ' as the new code.
                        If m_ChgList(i).OldCd = "99999999999999" Then
                            PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] はシステムで使用するため変更できません"
                            Return ret
                        End If
                        If m_ChgList(i).NewCd = "99999999999999" Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] はシステムで使用するため登録できません"
                            Return ret
                        End If
                        If m_ChgList(i).NewCd.Length > 14 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 14 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.SirskCd
                        ' Suppliers refuse the same fixed value as customers, on both sides of the
                        ' pair.
                        If m_ChgList(i).OldCd = "99999999999999" Then
                            PO_ErrMsg = "旧コード [ " & m_ChgList(i).OldCd & "] はシステムで使用するため変更できません"
                            Return ret
                        End If
                        If m_ChgList(i).NewCd = "99999999999999" Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & "] はシステムで使用するため登録できません"
                            Return ret
                        End If
                        If m_ChgList(i).NewCd.Length > 14 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 14 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.HinCd
                        If m_ChgList(i).NewCd.Length > 14 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 14 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.NounyuCd
                        If m_ChgList(i).NewCd.Length > 14 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 14 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.ChokusoCd
                        If m_ChgList(i).NewCd.Length > 14 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 14 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.SoukoCd
                        If m_ChgList(i).NewCd.Length > 4 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 4 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.JigyouCd
                        If m_ChgList(i).NewCd.Length > 2 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 2 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.BukaCd
                        If m_ChgList(i).NewCd.Length > 4 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 4 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.TanCd
                        ' For staff codes, one fixed value is refused on both sides of the pair.
                        If m_ChgList(i).OldCd = "9999" Then
                            PO_ErrMsg = "旧コードに管理者の担当者コード [ " & m_ChgList(i).OldCd & "] は指定できません"
                            Return ret
                        End If
                        If m_ChgList(i).NewCd = "9999" Then
                            PO_ErrMsg = "新コードに管理者の担当者コード [ " & m_ChgList(i).NewCd & "] は指定できません"
                            Return ret
                        End If
                        ' The logged-in user's own code (gstrInpMan) cannot be renamed, so that
                        ' user has to log in as someone else to change it.
                        If m_ChgList(i).OldCd = gstrInpMan Then
                            PO_ErrMsg = "ログイン担当者のコードを変更することはできません" & vbCrLf & "別の担当者でログインして担当者コードを変更してください"
                            Return ret
                        End If
                        If m_ChgList(i).NewCd.Length > 4 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 4 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.KozaCd
                        If m_ChgList(i).NewCd.Length > 4 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 4 & "桁を超えています"
                            Return ret
                        End If
                    ' The numbered classification members of each family share the 4-character
                    ' limit. Which division is actually changed depends on the PI_Kbn the caller
                    ' passes to the matching classification function.
                    Case enmTaisyo.TokskBnrCd1, enmTaisyo.TokskBnrCd2, enmTaisyo.TokskBnrCd3, enmTaisyo.TokskBnrCd4, enmTaisyo.TokskBnrCd5
                        If m_ChgList(i).NewCd.Length > 4 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 4 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.SirskBnrCd1, enmTaisyo.SirskBnrCd2, enmTaisyo.SirskBnrCd3, enmTaisyo.SirskBnrCd4, enmTaisyo.SirskBnrCd5
                        If m_ChgList(i).NewCd.Length > 4 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 4 & "桁を超えています"
                            Return ret
                        End If
                    Case enmTaisyo.HinBnrCd1, enmTaisyo.HinBnrCd2, enmTaisyo.HinBnrCd3, enmTaisyo.HinBnrCd4, enmTaisyo.HinBnrCd5, enmTaisyo.HinBnrCd6
                        If m_ChgList(i).NewCd.Length > 4 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 4 & "桁を超えています"
                            Return ret
                        End If

                    Case enmTaisyo.TikuCd
                        If m_ChgList(i).NewCd.Length > 4 Then
                            PO_ErrMsg = "新コード [ " & m_ChgList(i).NewCd & " ] の桁数が" & 4 & "桁を超えています"
                            Return ret
                        End If
                End Select
            Next

            ' Reached only when every pair passed every rule that applies to its target.
            ret = 0
        Catch ex As Exception
            Dim sf As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try
        Return ret
    End Function
    
End Module

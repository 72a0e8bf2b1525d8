Partial Module BalanceUpdateQueries

    ''' <summary>
    ''' ワークテーブル作成
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常終了, 0以外:エラー</returns>
    Public Function BuildWorkTables(ByRef PO_ErrMsg As String) As Integer

        ' The builder is reused for both DELETE statements. RtnCD starts at -255 and becomes 0
        ' only after every step below has finished, so any Exit Try, cancel or caught exception
        ' returns -255.
        Dim wSQL As New System.Text.StringBuilder
        Dim RtnCD As Integer = -255

        Try
            ' Cleared first so a successful run hands back an empty message; each step method
            ' clears it again on entry and fills it on failure.
            PO_ErrMsg = ""
            '***** プログレスバーの追加 *****
            m_frmSyori.SetBarValue(28, 0, 0)

            '前処理 (ワークテーブルデータを削除)
            wSQL.Length = 0
            ' Removes this terminal's and company's rows left from earlier runs.
            ' FncInsert_WLZ21_SONEKI_All adds rows without checking for existing ones, and
            ' FncInsert_WLZ21_SONEKI_2 sums every WLZ21_SONEKI row with the same TANID and
            ' KAISYA_CD, so leftover rows would be counted twice. Rows of other terminals or
            ' companies are left untouched.
            wSQL.Append("DELETE FROM WLZ21_SONEKI " & _
                        "WHERE TANID = '" & gstrTanmatu & "' AND " & _
                        "KAISYA_CD = '" & gstrKaiCd & "'")
            ' Only a negative RunSql result counts as failure here, while the insert methods in
            ' this module reject any nonzero result.
            If gcnnMain.RunSql(wSQL.ToString, 0) < 0 Then
                PO_ErrMsg = "ワークテーブルのクリアに失敗しました"
                Exit Try
            End If

            wSQL.Length = 0
            ' FncInsert_WLZ21_SONEKI_2 appends rows keyed by this TANID and KAISYA_CD without
            ' removing existing ones, so the second work table must be emptied before the chain
            ' starts.
            wSQL.Append("DELETE FROM WLZ21_SONEKI_2 " & _
                        "WHERE TANID = '" & gstrTanmatu & "' AND " & _
                        "KAISYA_CD = '" & gstrKaiCd & "'")
            If gcnnMain.RunSql(wSQL.ToString, 0) < 0 Then
                PO_ErrMsg = "ワークテーブルのクリアに失敗しました"
                Exit Try
            End If

            '商品損益ワークの作成
            If FncInsert_WLZ21_SONEKI_All(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            ' The first step has run. A failing step has already written its own message into
            ' PO_ErrMsg through the shared ByRef argument, so this method only exits. DoEvents
            ' processes queued window messages, so the progress form can repaint and a click on
            ' its cancel button can set CancelClicked before the next step starts.
            Application.DoEvents()
            ' Cancellation is checked only between steps: a step already running completes, and
            ' rows written so far are not removed by this method. The same check follows each of
            ' the 40 steps, including the last, so cancelling after the final step still returns
            ' -255.
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_ZenRui_Sur(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_ZenRui_Kin(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_ZenRui_Sur_Lot(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_ZenRui_Kin_Lot(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_KonRui_Sur(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_KonRui_Kin(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_KonRui_Sur_Lot(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_KonRui_Kin_Lot(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_ZonZanKinZero(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_KonZanKinZero(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_Tana_Hou(1, PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            ' FncUpdate_WLZ21_SONEKI_Tana_Hou has now run with 1, while only WLZ21_SONEKI is
            ' filled. It is called again with 2 further down, after the inserts into
            ' WLZ21_SONEKI_2.
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_LsrSirYmd_From(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_LsrDataNo_From(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_LsrLineNo_From(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_LsrTanka_From(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_LsrSirYmd_To(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_LsrDataNo_To(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_LsrLineNo_To(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_LsrTanka_To(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_Hgen_Tan_Nuki(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_Zaiko_Tan_Nuki(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_Zaiko_Sur(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_Zen_Zan_Kin_Kei_From(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_Zen_Zan_Kin_Kei_To(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワークの更新
            If FncUpdate_WLZ21_SONEKI_Zaiko_Kin(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            ' All updates of WLZ21_SONEKI are done at this point. The next step,
            ' FncInsert_WLZ21_SONEKI_2, reads ZEN_ZAN_SUR, ZEN_ZAN_KIN, KON_ZAN_SUR, KON_ZAN_KIN
            ' and TANA_HOU_NM from WLZ21_SONEKI, so any step that fills those columns has to stay
            ' above it.
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２へ項目の追加
            If FncInsert_WLZ21_SONEKI_2(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            ' The per-item summary rows with DATA_FL '0' are now in WLZ21_SONEKI_2, and the next
            ' three insert steps add to the same table.
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２へ項目の追加
            If FncInsert_WLZ21_SONEKI_2_Sir(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２へ項目の追加
            If FncInsert_WLZ21_SONEKI_2_Uri(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２へ項目の追加
            If FncInsert_WLZ21_SONEKI_2_Prd(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            ' All four inserts into WLZ21_SONEKI_2 are complete, so the name update and the
            ' WLZ21_SONEKI_2 updates that follow run against a table holding the rows of all four.
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            If FncUpdate_WLZ21_SONEKI_2_Hin_Bnr_Nm(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２の更新
            If FncUpdate_WLZ21_SONEKI_Tana_Hou(2, PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２の更新
            If FncUpdate_WLZ21_SONEKI_2_Uri_Sur(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２の更新
            If FncUpdate_WLZ21_SONEKI_2_Uri_Kin(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２の更新
            If FncUpdate_WLZ21_SONEKI_2_Sir_Sur(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２の更新
            If FncUpdate_WLZ21_SONEKI_2_Sir_Kin(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２の更新
            If FncUpdate_WLZ21_SONEKI_2_NyuSyu_Sur(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２の更新
            If FncUpdate_WLZ21_SONEKI_2_NyuSyu_Kin(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２の更新
            If FncUpdate_WLZ21_SONEKI_2_PrdBuzai_SurKin(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            '商品損益ワーク２の更新
            If FncUpdate_WLZ21_SONEKI_2_PrdKansei_SurKin(PO_ErrMsg) < 0 Then Exit Try

            '***** 進捗メーター -> アップ *****
            m_frmSyori.CountUp(0)
            Application.DoEvents()
            If (m_frmSyori.CancelClicked = True) Then
                PO_ErrMsg = "処理を中止しました。"
                Exit Try
            End If

            ' Reached only when all 40 steps returned a non-negative code and CancelClicked stayed
            ' False at every check.
            RtnCD = 0

        Catch ex As Exception
            ' Frame 0 of a StackTrace created here is this method itself, not the throw site, so
            ' the message adds this module's type and method name after the exception text.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try

        ' -255 on failure or cancel, with PO_ErrMsg giving the reason; 0 on success with an empty
        ' message.
        Return (RtnCD)
    End Function

    ''' <summary>
    ''' 商品損益ワークの作成
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常終了, 0以外:エラー</returns>
    Private Function FncInsert_WLZ21_SONEKI_All(ByRef PO_ErrMsg As String) As Integer

        Dim wSQL As New System.Text.StringBuilder
        ' Stays -255 unless the INSERT runs and RunSql returns exactly 0.
        Dim RtnCD As Integer = -255

        Try
            PO_ErrMsg = ""

            wSQL.Length = 0
            ' Copies one row per company, warehouse, item and ST_KAZN_YMD from M53_SOUKO_HIN into
            ' WLZ21_SONEKI, stamped with this terminal, company and user, with quantities and
            ' amounts summed per group.
            wSQL.AppendLine("INSERT INTO WLZ21_SONEKI")
            wSQL.AppendLine(" (")
            wSQL.AppendLine("TANID, ")
            wSQL.AppendLine("KAISYA_CD, ")
            wSQL.AppendLine("ZAICHOKU_FL, ")
            wSQL.AppendLine("SOUKO_CD, ")
            wSQL.AppendLine("HIN_CD, ")
            wSQL.AppendLine("KAISYA_RYK, ")
            wSQL.AppendLine("HIN_RM, ")
            ' The category columns appear only when the report kind is not PrintTargetKind.Hin.
            ' The same test guards the select list, the join and the GROUP BY, so all four places
            ' must change together or the column lists and the grouping stop matching.
            If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                wSQL.AppendLine("HIN_BNR_CD, ")
                wSQL.AppendLine("HIN_BNR_NM, ")
            End If
            wSQL.AppendLine("ST_KAZN_YMD, ")
            wSQL.AppendLine("ST_KAZN_SUR, ")
            wSQL.AppendLine("ST_KAZN_KIN_NUKI, ")
            wSQL.AppendLine("TRK_YMD,")
            wSQL.AppendLine("MNT_YMD,")
            wSQL.AppendLine("INPMAN")
            wSQL.AppendLine(") ")

            ' GROUP BY already yields one row per key, and SUM merges the rows behind it: two
            ' M53_SOUKO_HIN rows for the same warehouse, item and ST_KAZN_YMD with ST_KAZN_SUR 10
            ' and 5 become one row with 15.
            wSQL.AppendLine("SELECT DISTINCT ")
            wSQL.AppendLine(" '" & gstrTanmatu & "' AS TANID,")
            wSQL.AppendLine(" '" & gstrKaiCd & "' AS KAISYA_CD,")
            ' Every row from this insert gets ZAICHOKU_FL '1'; FncInsert_WLZ21_SONEKI_2 copies the
            ' flag and groups on it.
            wSQL.AppendLine(" '1' AS ZAICHOKU_FL,")
            wSQL.AppendLine(" SHM.SOUKO_CD AS SOUKO_CD,")
            wSQL.AppendLine(" SHM.HIN_CD,")
            wSQL.AppendLine(" '" & gstrKaiRyk & "' AS KAISYA_RYK,")
            ' HN comes from an inner join, so items without an M52_HIN row are dropped, and a NULL
            ' item name becomes a single space. The GROUP BY uses the raw HIN_RM, where NULLs fall
            ' into one group.
            wSQL.AppendLine(" IsNull(HN.HIN_RM, ' '),")
            If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                ' HNB is outer-joined, so an item with no matching category row is still inserted,
                ' with a space as category code and name.
                wSQL.AppendLine(" IsNull(HNB.HIN_BNR_CD, ' '),")
                wSQL.AppendLine(" IsNull(HNB.HIN_BNR_NM, ' '),")
            End If
            wSQL.AppendLine(" SHM.ST_KAZN_YMD,")
            wSQL.AppendLine(" SUM(SHM.ST_KAZN_SUR),")
            wSQL.AppendLine(" SUM(SHM.ST_KAZN_KIN_NUKI), ")
            ' The server time is fetched while the statement is built and embedded as a literal,
            ' so all inserted rows share one TRK_YMD value and one MNT_YMD value.
            wSQL.AppendLine("'" & gcnnMain.GetSvrTime(False) & "',")
            wSQL.AppendLine("'" & gcnnMain.GetSvrTime(False) & "',")
            wSQL.AppendLine(" '" & gstrInpMan & "' AS INPMAN ")
            wSQL.AppendLine("FROM")
            wSQL.AppendLine(" M53_SOUKO_HIN AS SHM ")
            wSQL.AppendLine(" INNER JOIN M52_HIN AS HN ON")
            wSQL.AppendLine(" HN.HIN_CD = SHM.HIN_CD AND")
            wSQL.AppendLine(" HN.KAISYA_CD = SHM.KAISYA_CD")
            If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                wSQL.AppendLine(" LEFT OUTER JOIN M51_HIN_BNR AS HNB ON")
                ' HinBnrNo picks the category scheme twice: as the HIN_BNR_KBN literal and as the
                ' suffix of the item's column name. With HinBnrNo "2" the join reads
                ' HNB.HIN_BNR_KBN = '2' AND HNB.HIN_BNR_CD = HN.HIN_BNR_CD2, so the value must
                ' name an existing HIN_BNR_CD column.
                wSQL.AppendLine(" HNB.HIN_BNR_KBN = '" & m_Joken.HinBnrNo & "' AND")
                wSQL.AppendLine(" HNB.HIN_BNR_CD = HN.HIN_BNR_CD" & m_Joken.HinBnrNo & " AND")
                wSQL.AppendLine(" HNB.KAISYA_CD = HN.KAISYA_CD")
            End If

            wSQL.AppendLine("WHERE ")
            ' Only items whose ZAIKO_YOUHI is 1 are taken; CStr(1) writes the number unquoted.
            wSQL.AppendLine(" HN.ZAIKO_YOUHI = " & CStr(1) & " AND")

            ' Each optional filter is skipped when its value is empty and ends with AND, so the
            ' company condition below must stay last to complete the WHERE clause. Single quotes
            ' in the value are doubled so it stays one SQL string literal.
            If m_Joken.HinCdFr <> "" Then
                ' Both bounds are inclusive string comparisons: with HinCdFr "A100" and HinCdTo
                ' "A199", codes A100 through A199 are kept, and so is "A1000", since it sorts
                ' before "A199".
                wSQL.AppendLine(" SHM.HIN_CD >= '" & m_Joken.HinCdFr.Replace("'", "''") & "' AND")
            End If
            If m_Joken.HinCdTo <> "" Then
                wSQL.AppendLine(" SHM.HIN_CD <= '" & m_Joken.HinCdTo.Replace("'", "''") & "' AND")
            End If
            If m_Joken.HinKbn1 <> "" Then
                wSQL.AppendLine(" HN.HIN_KBN1 = '" & m_Joken.HinKbn1.Replace("'", "''") & "' AND")
            End If
            If m_Joken.HinKbn2 <> "" Then
                wSQL.AppendLine(" HN.HIN_KBN2 = '" & m_Joken.HinKbn2.Replace("'", "''") & "' AND")
            End If
            If m_Joken.HinKbn3 <> "" Then
                wSQL.AppendLine(" HN.HIN_KBN3 = '" & m_Joken.HinKbn3.Replace("'", "''") & "' AND")
            End If
            If m_Joken.HinKbn4 <> "" Then
                wSQL.AppendLine(" HN.HIN_KBN4 = '" & m_Joken.HinKbn4.Replace("'", "''") & "' AND")
            End If
            If m_Joken.HinKbn5 <> "" Then
                wSQL.AppendLine(" HN.HIN_KBN5 = '" & m_Joken.HinKbn5.Replace("'", "''") & "' AND")
            End If

            ' Ends the WHERE clause without a trailing AND and limits the source to the current
            ' company, matching the KAISYA_CD stamped in the select list.
            wSQL.AppendLine(" SHM.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' Every non-aggregated select column must appear here, including the optional category
            ' pair; HIN_RM is grouped raw while the select wraps it in IsNull.
            wSQL.AppendLine(" GROUP BY")
            wSQL.AppendLine(" SHM.KAISYA_CD,")
            wSQL.AppendLine(" SHM.SOUKO_CD,")
            wSQL.AppendLine(" SHM.HIN_CD,")
            wSQL.AppendLine(" HN.HIN_RM,")
            If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                wSQL.AppendLine(" HNB.HIN_BNR_CD,")
                wSQL.AppendLine(" HNB.HIN_BNR_NM,")
            End If
            wSQL.AppendLine(" SHM.ST_KAZN_YMD")

            ' Any nonzero RunSql result counts as failure and leaves RtnCD at -255.
            If gcnnMain.RunSql(wSQL.ToString, 0) <> 0 Then
                PO_ErrMsg = "商品損益ワーク残高データの更新に失敗しました。"
                Exit Try
            End If

            RtnCD = 0

        Catch ex As Exception
            ' As in BuildWorkTables, the message names this method, not the place where the
            ' exception was raised.
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try

        Return (RtnCD)

    End Function

    ''' <summary>
    ''' 商品損益２ワークの作成
    ''' </summary>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常終了, 0以外:エラー</returns>
    Private Function FncInsert_WLZ21_SONEKI_2(ByRef PO_ErrMsg As String) As Integer

        Dim wSQL As New System.Text.StringBuilder
        Dim RtnCD As Integer = -255

        Try
            PO_ErrMsg = ""

            wSQL.Length = 0
            ' Collapses WLZ21_SONEKI to one row per item for this terminal and company. SOUKO_CD
            ' and ST_KAZN_YMD are neither selected nor grouped, so an item held in two warehouses
            ' with KON_ZAN_SUR 10 and 4 yields one row with 14.
            wSQL.AppendLine(" INSERT INTO WLZ21_SONEKI_2")
            wSQL.AppendLine(" (")
            wSQL.AppendLine(" TANID,")
            wSQL.AppendLine(" KAISYA_CD,")
            wSQL.AppendLine(" KAISYA_RYK,")
            wSQL.AppendLine(" ZAICHOKU_FL,")
            wSQL.AppendLine(" DATA_FL,")
            wSQL.AppendLine(" HIN_CD,")
            wSQL.AppendLine(" HIN_RM,")
            If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                wSQL.AppendLine("HIN_BNR_CD, ")
                wSQL.AppendLine("HIN_BNR_NM, ")
            End If
            wSQL.AppendLine(" TANA_HOU_NM,")
            wSQL.AppendLine(" ZEN_ZAN_SUR,")
            wSQL.AppendLine(" ZEN_ZAN_KIN,")
            wSQL.AppendLine(" KON_ZAN_SUR,")
            wSQL.AppendLine(" KON_ZAN_KIN,")
            wSQL.AppendLine("TRK_YMD,")
            wSQL.AppendLine("MNT_YMD")
            wSQL.AppendLine(" )")

            wSQL.AppendLine(" ")
            wSQL.AppendLine(" SELECT ")
            wSQL.AppendLine(" TANID,")
            wSQL.AppendLine(" KAISYA_CD,")
            wSQL.AppendLine(" KAISYA_RYK,")
            wSQL.AppendLine(" ZAICHOKU_FL,")
            ' Every row from this insert is marked DATA_FL '0'.
            wSQL.AppendLine(" '0' AS DATA_FL,")
            wSQL.AppendLine(" HIN_CD,")
            wSQL.AppendLine(" HIN_RM,")
            If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                wSQL.AppendLine(" HIN_BNR_CD,")
                wSQL.AppendLine(" HIN_BNR_NM,")
            End If
            ' When an item's warehouse rows carry different TANA_HOU_NM values, MIN keeps the
            ' lowest by sort order and ignores NULLs.
            wSQL.AppendLine(" MIN(TANA_HOU_NM) AS TANA_HOU_NM,")
            wSQL.AppendLine(" SUM(ZEN_ZAN_SUR) AS ZEN_ZAN_SUR,")
            wSQL.AppendLine(" SUM(ZEN_ZAN_KIN) AS ZEN_ZAN_KIN,")
            wSQL.AppendLine(" SUM(KON_ZAN_SUR) AS KON_ZAN_SUR,")
            wSQL.AppendLine(" SUM(KON_ZAN_KIN) AS KON_ZAN_KIN,")
            ' Fresh server timestamps are written, not the ones stored in WLZ21_SONEKI.
            wSQL.AppendLine("'" & gcnnMain.GetSvrTime(False) & "',")
            wSQL.AppendLine("'" & gcnnMain.GetSvrTime(False) & "'")
            wSQL.AppendLine(" FROM WLZ21_SONEKI")
            wSQL.AppendLine(" WHERE")
            ' Reads only this terminal's and company's rows, which BuildWorkTables cleared and
            ' rebuilt before calling this method.
            wSQL.AppendLine(" KAISYA_CD = '" & gstrKaiCd & "' AND")
            wSQL.AppendLine(" TANID = '" & gstrTanmatu & "'")
            wSQL.AppendLine(" GROUP BY ")

            If m_Joken.Tyohyo <> PrintTargetKind.Hin Then
                ' TRK_YMD and MNT_YMD of the source rows are part of the key, so rows with
                ' different stamps end up in separate output rows; rows inserted together by
                ' FncInsert_WLZ21_SONEKI_All share one stamp pair. The category columns join the
                ' key only when they were selected.
                wSQL.AppendLine(" TANID,KAISYA_CD,KAISYA_RYK,ZAICHOKU_FL,HIN_CD,HIN_RM,HIN_BNR_CD,HIN_BNR_NM,TRK_YMD,MNT_YMD")
            Else
                wSQL.AppendLine(" TANID,KAISYA_CD,KAISYA_RYK,ZAICHOKU_FL,HIN_CD,HIN_RM,TRK_YMD,MNT_YMD")
            End If

            ' A nonzero RunSql result is a failure and RtnCD stays -255.
            If gcnnMain.RunSql(wSQL.ToString, 0) <> 0 Then
                PO_ErrMsg = "商品損益２ワークの作成に失敗しました。"
                Exit Try
            End If

            RtnCD = 0

        Catch ex As Exception
            Dim sf As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod.ReflectedType.ToString & vbCrLf & sf.GetMethod.Name
        End Try

        ' Returns 0 on success, or -255 with PO_ErrMsg set.
        Return (RtnCD)
    End Function

End Module

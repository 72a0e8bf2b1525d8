' Saves one slip (a header with its body rows) as a single unit and returns 0 on success or -255
' on any failure, with the reason in PO_ErrMsg. It first checks the link fields of every Add row
' and only then opens a transaction, when the caller allows it. It then takes numbers from FK01,
' inserts the header and each Add body row, and registers the item for each warehouse code on the
' header. Next it posts warehouse records chosen by DENKU_CD and writes log rows when logging is
' on. Finally it commits and warns when the numbering range is nearly used up.
Option Strict Off
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports CASTCommon

Partial Public Class CLS_D41_Nsk

	'追加 2020.01.30 製品IR346

	Public Function InsertOneDenpyo(ByRef PI_HdStruct As CLS_D41_Nsk.gtypNskHd, ByVal PI_MntYmd As String,
																	ByVal PI_CanCommit As Boolean,
																	ByRef PO_ErrMsg As String, ByRef PO_DenNoMsg As String, ByRef PO_SaiWrnMsg As String) As Integer

		Dim saiStruct As FK01.typSaiban

		' Every Exit Function before the final assignment leaves this default, so any early exit
		' returns -255.
		InsertOneDenpyo = -255
		Dim rtn As Integer

		' True only between a successful BeginTrans and Commit; the Finally block relies on it to
		' know whether to roll back.
		Dim IsTransStart As Boolean = False

		Dim BodyData As New gtypNskBd

		Try

			PO_ErrMsg = ""
			PO_DenNoMsg = ""
			PO_SaiWrnMsg = ""

			' This check pass runs before any database work and looks only at Add rows. JDATA_NO
			' and JYU_NO must both be set or both be empty, and when both are empty JMEI_SEQ must
			' be 0. For example, JDATA_NO=5 with JYU_NO="" fails, and JDATA_NO=0, JYU_NO="",
			' JMEI_SEQ=3 also fails.
			For irow As Integer = 0 To PI_HdStruct.Bd.Count - 1
				Dim ChkData As gtypNskBd = PI_HdStruct.Bd(irow)
				Select Case (ChkData.KousinSiji)
					Case enmKouSiji.Add
						Dim LotCodeErr As Boolean = False
						If ChkData.JDATA_NO <> 0 And Not (ChkData.JYU_NO.Trim = "") Then
							'どちらも連携済みの場合は処理なし
						ElseIf ChkData.JDATA_NO = 0 And ChkData.JYU_NO.Trim = "" Then
							'どちらも未連携の場合は処理なし
							If ChkData.JMEI_SEQ <> 0 Then
								'受付行の連携に矛盾がある場合
								LotCodeErr = True
							End If
						Else
							'受付ボディ・ヘッダーの連携に矛盾がある場合
							LotCodeErr = True
						End If

						If LotCodeErr = True Then
							'エラー
							PO_ErrMsg = "入出庫ボディ更新用構造体の設定に矛盾があります。" _
													& vbCrLf & "（PI_HdStruct.Bd(" & CStr(irow) & ").JDATA_NO = " & CStr(ChkData.JDATA_NO) _
													& "、PI_HdStruct.Bd(" & CStr(irow) & ").JYU_NO = '" & ChkData.JYU_NO & "'" _
													& vbCrLf & "　PI_HdStruct.Bd(" & CStr(irow) & ").JMEI_SEQ = " & CStr(ChkData.JMEI_SEQ) & "）" _
													& vbCrLf _
													& vbCrLf & "<CLS_D41_Nsk.InsertOneDenpyo関数>"

							' No transaction is open yet, so leaving here needs no rollback.
							Exit Function
						End If
				End Select
				ChkData = New gtypNskBd
			Next

			'TRANS-START
			If PI_CanCommit Then
				' When PI_CanCommit is False, the caller owns the transaction and this function
				' neither commits nor rolls back.
				If Not (m_Com01.BeginTrans() = 0) Then
					PO_ErrMsg = "トランザクションの開始に失敗しました。"
					Exit Function
				Else
					IsTransStart = True
				End If
			End If

			'伝票日付、ヘッダーの各項目（PI_HdStruct）はセット済み

			rtn = FK01.FK01_GetSaiban(True, "7", PI_HdStruct.DEN_YMD, saiStruct.SAIBANHOU, saiStruct.DATA_NO, saiStruct.DEN_NO, PO_ErrMsg, saiStruct.MIN_NO, saiStruct.MAX_NO)
			' Numbering kind "7" with the slip date fills saiStruct with the method, DATA_NO,
			' DEN_NO and the MIN_NO/MAX_NO range. A nonzero return keeps the error text the callee
			' put in PO_ErrMsg.
			If Not (rtn = 0) Then Exit Function

			PI_HdStruct.DATA_NO = saiStruct.DATA_NO

			' Under the Nyuryoku method the caller's DEN_NO is kept; otherwise the assigned number
			' replaces it.
			If Not (saiStruct.SAIBANHOU = FKDef.genmSaibanHou.Nyuryoku) Then
				PI_HdStruct.DEN_NO = saiStruct.DEN_NO

			End If

			' The header must exist first because every body insert and R31 posting uses the
			' DATA_NO assigned above.
			rtn = Insert_D41_NYUSYU_HD(PI_HdStruct, PI_MntYmd, PO_DenNoMsg, PO_ErrMsg)
			If Not (rtn = 0) Then Exit Function

			' Only Add rows are written; rows with other KousinSiji values are copied back
			' unchanged.
			For irow As Integer = 0 To PI_HdStruct.Bd.Count - 1

				BodyData = PI_HdStruct.Bd(irow)

				'採番１（自動）-----------------------------------------------------------------------------
				Select Case (BodyData.KousinSiji)
					Case enmKouSiji.Add

						' A lot serial is assigned only when a lot number is entered and the
						' serial is still 0, so a row that already has a serial keeps it.
						If Not BodyData.LOT_NO.Trim = "" AndAlso BodyData.LOT_RENBAN = 0 Then
							'ロットNoが入力されていてロット連番が未採番の場合は親採番を行う
							rtn = FK01.FK01_GetSaiban_Oya(True, "B", 0, BodyData.LOT_RENBAN, PO_ErrMsg, 0, 0)
							If Not (rtn = 0) Then Exit Function
						End If

						rtn = Insert_D42_NYUSYU_BD(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, BodyData, PI_MntYmd, PO_ErrMsg)
						If Not (rtn = 0) Then Exit Function

						' The same check runs for the 入庫元, 出庫先 and 移動倉庫 codes. A Seek result of 0
						' means the pair is registered, 15 means it must be inserted, and any
						' other code aborts. An empty warehouse code or item code skips the check.
						If Not PI_HdStruct.NYUSOUKO_CD.Trim = "" Then
							If Not BodyData.HIN_CD.Trim = "" Then
								rtn = Seek_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.NYUSOUKO_CD, BodyData.HIN_CD, PO_ErrMsg)
								Select Case rtn
									Case 0
										'登録済み
									Case 15
										rtn = Insert_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.NYUSOUKO_CD, BodyData.HIN_CD, PI_MntYmd, BodyData.INPMAN, PO_ErrMsg)
										If Not rtn = 0 Then Exit Function
									Case Else
										Exit Function
								End Select
							End If
						End If

						If Not PI_HdStruct.SYUSOUKO_CD.Trim = "" Then
							If Not BodyData.HIN_CD.Trim = "" Then
								rtn = Seek_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.SYUSOUKO_CD, BodyData.HIN_CD, PO_ErrMsg)
								Select Case rtn
									Case 0
										'登録済み
									Case 15
										rtn = Insert_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.SYUSOUKO_CD, BodyData.HIN_CD, PI_MntYmd, BodyData.INPMAN, PO_ErrMsg)
										If Not rtn = 0 Then Exit Function
									Case Else
										Exit Function
								End Select
							End If
						End If

						If Not PI_HdStruct.IDOSOUKO_CD.Trim = "" Then
							If Not BodyData.HIN_CD.Trim = "" Then
								rtn = Seek_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.IDOSOUKO_CD, BodyData.HIN_CD, PO_ErrMsg)
								Select Case rtn
									Case 0
										'登録済み
									Case 15
										rtn = Insert_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.IDOSOUKO_CD, BodyData.HIN_CD, PI_MntYmd, BodyData.INPMAN, PO_ErrMsg)
										If Not rtn = 0 Then Exit Function
									Case Else
										Exit Function
								End Select
							End If
						End If

				End Select

				' Writing the row back lets an assigned LOT_RENBAN reach the caller through ByRef
				' PI_HdStruct.
				PI_HdStruct.Bd(irow) = BodyData
			Next


			'取引コードでの処理
			Select Case Trim(PI_HdStruct.DENKU_CD)
				' DENKU_CD decides which warehouse records are posted, and any code not listed
				' posts none. Code 711 posts only the 入庫元 side and uses the LotNyuuko variant
				' instead of the plain Lot insert.
				Case "711"
					'入庫元
					rtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.NYUSOUKO_CD, PI_HdStruct.IN_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If Not rtn = 0 Then Exit Function
					rtn = Insert_R31_SOUKO_HIN_LotNyuuko(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.NYUSOUKO_CD, PI_HdStruct.IN_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If Not rtn = 0 Then Exit Function
				Case "712"
					'出庫先
					rtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "712", m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If Not rtn = 0 Then Exit Function
					rtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "712", m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If Not rtn = 0 Then Exit Function

				Case "710"
					'出庫先
					rtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "712", m_NyuukoFugo.Sur * m_SyukkoFugo.Sur * m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If Not rtn = 0 Then Exit Function
					rtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "712", m_NyuukoFugo.Sur * m_SyukkoFugo.Sur * m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If Not rtn = 0 Then Exit Function

					'入庫元
					rtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.NYUSOUKO_CD, PI_HdStruct.IN_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If Not rtn = 0 Then Exit Function
					rtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.NYUSOUKO_CD, PI_HdStruct.IN_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If Not rtn = 0 Then Exit Function

					'移動倉庫
					If PI_HdStruct.IDOSOUKO_CD.Trim = "" Then
						'移動倉庫なし
					Else
						'出庫
						rtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.IDOSOUKO_CD, PI_HdStruct.OUT_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
						If Not rtn = 0 Then Exit Function
						rtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.IDOSOUKO_CD, PI_HdStruct.OUT_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
						If Not rtn = 0 Then Exit Function

						'入庫
						rtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.IDOSOUKO_CD, PI_HdStruct.IN_YMD, "712", m_NyuukoFugo.Sur * m_SyukkoFugo.Sur * m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
						If Not rtn = 0 Then Exit Function
						rtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.IDOSOUKO_CD, PI_HdStruct.IN_YMD, "712", m_NyuukoFugo.Sur * m_SyukkoFugo.Sur * m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
						If Not rtn = 0 Then Exit Function

					End If
				Case "713"
					'出庫先
					rtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "713", m_TanaFugo.Sur, m_TanaFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If Not rtn = 0 Then Exit Function
					rtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "713", m_TanaFugo.Sur, m_TanaFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If Not rtn = 0 Then Exit Function

			End Select

			'履歴出力
			If FK01.gunyRIREKI_KBN = FKDef.genmRirekiKbn.Yes Then
				' The header log and the log rows for all bodies are written under DATA_NO inside
				' the same transaction, so a later rollback discards them too.
				rtn = Insert_DR41_NYUSYU_HD_LOG(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, FKDef.genmLogKbn.Insert, PI_MntYmd, PO_ErrMsg)
				If Not rtn = 0 Then Exit Function
				rtn = Insert_DR42_NYUSYU_BD_LOG_All(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, FKDef.genmLogKbn.Insert, PI_MntYmd, PO_ErrMsg)
				If Not rtn = 0 Then Exit Function
			End If

			If PI_CanCommit Then
				' Clearing the flag right after Commit keeps the Finally block from rolling back
				' saved data.
				m_Com01.Commit()
				IsTransStart = False
			End If

			' A MAX_NO of 0 skips the check. For example, MAX_NO=999999 and DATA_NO=960000 leave
			' 39,999 numbers, which is below 50000, so the warning reports "39,999". The warning
			' never changes the return value.
			If Not (saiStruct.MAX_NO = 0) Then
				If saiStruct.MAX_NO - saiStruct.DATA_NO < 50000 Then
					PO_SaiWrnMsg = "*** 警告 ***" & vbCrLf & vbCrLf _
														& "伝票分類＝入出庫のデータNoが、" & vbCrLf _
														& "あと " & Format((saiStruct.MAX_NO - saiStruct.DATA_NO), "#,##0") & " 件で採番範囲の上限に達します。" & vbCrLf & vbCrLf _
														& "システム担当者に連絡して下さい。"
				End If
			End If

			InsertOneDenpyo = 0

		Catch ex As Exception
			' Frame 0 is this method, so the message shows the exception text, then the declaring
			' type and method name; the return stays -255.
			Dim stacktrace As New System.Diagnostics.StackTrace '第一引数にスタックを遡る段数を指定して下さい
			Dim stackFrame As System.Diagnostics.StackFrame = stacktrace.GetFrame(0)
			PO_ErrMsg = ex.Message & vbCrLf & vbCrLf _
									& stackFrame.GetMethod().ReflectedType.ToString() & vbCrLf _
									& stackFrame.GetMethod().Name
		Finally
			' This runs on every exit path. It rolls back only a transaction this function opened
			' and did not commit, and it clears PO_DenNoMsg because that slip was not saved.
			If PI_CanCommit Then
				If IsTransStart Then
					m_Com01.RollBack()
					IsTransStart = False
					PO_DenNoMsg = ""
				End If
			End If
		End Try

	End Function


End Class

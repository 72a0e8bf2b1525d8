' Updates or deletes one inbound/outbound slip, made of a D41_NYUSYU_HD header and its
' D42_NYUSYU_BD rows, inside an optional transaction on the shared m_Com01 connection. Before
' writing, both public operations lock the header and compare its CNTER with the value the caller
' read. UpdateOneDenpyo runs in this order: check the row flags, lock, rewrite the header, clear
' the R31 warehouse-item rows for the data number, apply each row's instruction, make sure M53
' warehouse-item entries exist, then rebuild R31 according to DENKU_CD. DeleteOneDenpyo locks,
' writes history, then deletes the header, rows and R31 rows. Both return 0, -100, -150 or -255,
' with PO_ErrMsg describing any failure.
Option Strict On
Option Explicit On

Imports Common
Imports Microsoft.VisualBasic
Imports GrapeCity.Win.Editors
Imports GrapeCity.Win.Input

Partial Public Class CLS_D41_Nsk
	'========================================================
	' CLASS    : CLS_D41_Nsk
	' Date     : 2018/08/15
	'========================================================

	' 入庫伝区の符号
	' 出庫伝区の符号
	' 棚伝区の符号

#Region "入出庫データヘッダー・ボディの更新"

	''' <summary>
	''' Returns -255 on every failure path except the two lock outcomes -100 and -150, which are
	''' passed through unchanged. PI_HdStruct is ByRef so that row values changed during processing
	''' go back to the caller. When PI_CanCommit is False, no transaction is begun, committed or
	''' rolled back here, so the caller must own the transaction.
	''' </summary>
	Public Function UpdateOneDenpyo(ByRef PI_HdStruct As gtypNskHd, ByVal PI_MntYmd As String _
								, ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
		'========================================================
		' 機能      : 入出庫データヘッダーと関連する明細を更新する
		' 返り値    :  0 = 正常終了
		'           ：-255 = エラー
		'           ：-100 = 他処理で更新済み
		'           ：-150 = 他処理で対象データは削除された
		'========================================================
		Dim sRtn As Integer = -255
		Dim iRtn As Integer

		' True only while a transaction begun here is still open; the Finally block rolls back
		' whenever it is still True, so every Exit Try after BeginTrans undoes the work.
		Dim CmTr As Boolean = False

		Dim uBd As New gtypNskBd

		Try
			PO_ErrMsg = ""

			' Checks all rows before any database work, so a bad row stops the call before a
			' transaction or lock is taken. Rows marked Del are not checked.
			For ii As Integer = 0 To PI_HdStruct.Bd.Count - 1
				uBd = PI_HdStruct.Bd(ii)

				Select Case uBd.KousinSiji
					Case enmKouSiji.Add, enmKouSiji.Upd
						' Accepts a row only when JDATA_NO and JYU_NO are both set, or when
						' JDATA_NO, JYU_NO and JMEI_SEQ are all empty or zero. For example,
						' JDATA_NO = 5 with a blank JYU_NO is rejected and the call returns -255.
						If (uBd.JDATA_NO <> 0 And uBd.JYU_NO.Trim <> "") Or (uBd.JDATA_NO = 0 And uBd.JYU_NO.Trim = "" And uBd.JMEI_SEQ = 0) Then
							'OK
						Else
							PO_ErrMsg = "入出庫ボディ更新用構造体の設定に矛盾があります。" & vbNewLine & _
										"（PI_HdStruct.Bd(" & ii & ").JDATA_NO = " & uBd.JDATA_NO & "、" & _
										"PI_HdStruct.Bd(" & ii & ").JYU_NO = '" & uBd.JYU_NO & "'" & vbNewLine & _
										"　PI_HdStruct.Bd(" & ii & ").JMEI_SEQ = " & uBd.JMEI_SEQ & "）" & vbNewLine
							PO_ErrMsg &= vbNewLine & "<CLS_D41_Nsk.UpdateOneDenpyo関数>"
							Exit Try
						End If
				End Select

			Next

			'トランザクション開始
			If PI_CanCommit = True Then
				If m_Com01.BeginTrans() <> Com01Def.Com01Err.Ok Then
					PO_ErrMsg = "トランザクションの開始に失敗しました。"
					Exit Try
				End If
				CmTr = True
			End If

			'入出庫ヘッダー・ロック
			iRtn = Lock_D41_NYUSYU_HD(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PO_ErrMsg, PI_HdStruct.CNTER)
			' Only -100 (CNTER changed) and -150 (header gone) are passed to the caller; any other
			' nonzero result, such as a lock timeout, falls through and returns -255.
			Select Case iRtn
				Case -150, -100
					sRtn = iRtn
					Exit Try
				Case 0
					'OK
				Case Else
					Exit Try
			End Select

			'入出庫データヘッダー更新
			iRtn = Update_D41_NYUSYU_HD(PI_HdStruct, PI_MntYmd, PO_ErrMsg)
			If iRtn <> 0 Then
				Exit Try
			End If

			' Clears every R31 row for this data number first; the DENKU_CD block after the row
			' loop rebuilds them from the saved rows, so both steps must stay in this order.
			iRtn = Delete_R31_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PO_ErrMsg)
			If iRtn <> 0 Then
				Exit Try
			End If

			'入出庫データBODY処理
			For ii As Integer = 0 To PI_HdStruct.Bd.Count - 1
				uBd = PI_HdStruct.Bd(ii)

				Select Case uBd.KousinSiji
					Case enmKouSiji.Add
						'採番
						If uBd.LOT_NO.Trim <> "" Then
							' A lot row gets a new LOT_RENBAN from the numbering routine only when
							' none is set yet, so rows already numbered keep their value on repeat
							' saves.
							If uBd.LOT_RENBAN = 0 Then
								iRtn = FK01_GetSaiban_Oya(True, "B", 0, uBd.LOT_RENBAN, PO_ErrMsg, 0, 0)
								If iRtn <> 0 Then
									Exit Try
								End If

							End If
						End If

						'入出庫データBODY Insert
						iRtn = Insert_D42_NYUSYU_BD(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, uBd, PI_MntYmd, PO_ErrMsg)
						If iRtn <> 0 Then
							Exit Try
						End If

						'倉庫商品マスター 
						If PI_HdStruct.NYUSOUKO_CD.Trim <> "" AndAlso uBd.HIN_CD.Trim <> "" Then
							' Return 0 means the warehouse-item entry exists and 15 means it was
							' not found and must be inserted; any other code aborts the whole
							' slip. The same check follows for the outbound warehouse when it is
							' set.
							iRtn = Seek_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.NYUSOUKO_CD, uBd.HIN_CD, PO_ErrMsg)

							Select Case iRtn
								Case 0
									'作成済みにつき、処理を抜ける
								Case 15
									'Insert
									iRtn = Insert_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.NYUSOUKO_CD, uBd.HIN_CD, PI_MntYmd, uBd.INPMAN, PO_ErrMsg)
									Select Case iRtn
										Case 0
											'何もしない
										Case Else
											Exit Try
									End Select
								Case Else
									Exit Try
							End Select
						End If

						If PI_HdStruct.SYUSOUKO_CD.Trim <> "" AndAlso uBd.HIN_CD.Trim <> "" Then

							'倉庫商品マスター 
							iRtn = Seek_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.SYUSOUKO_CD, uBd.HIN_CD, PO_ErrMsg)

							Select Case iRtn
								Case 0
									'作成済みにつき、処理を抜ける
								Case 15
									'Insert
									iRtn = Insert_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.SYUSOUKO_CD, uBd.HIN_CD, PI_MntYmd, uBd.INPMAN, PO_ErrMsg)
									Select Case iRtn
										Case 0
											'何もしない
										Case Else
											Exit Try
									End Select
								Case Else
									Exit Try
							End Select
						End If

					' Same steps as Add, except the row is updated instead of inserted. An update
					' can supply a lot number or a product that has no numbering or M53 entry yet,
					' so those steps are repeated here.
					Case enmKouSiji.Upd
						'採番
						If uBd.LOT_NO.Trim <> "" Then
							If uBd.LOT_RENBAN = 0 Then
								iRtn = FK01_GetSaiban_Oya(True, "B", 0, uBd.LOT_RENBAN, PO_ErrMsg, 0, 0)
								If iRtn <> 0 Then
									Exit Try
								End If
							End If
						End If

						'入出庫データBODY Update
						iRtn = Update_D42_NYUSYU_BD(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, uBd, PI_MntYmd, PO_ErrMsg)
						If iRtn <> 0 Then
							Exit Try
						End If

						'倉庫商品マスター 
						If PI_HdStruct.NYUSOUKO_CD.Trim <> "" AndAlso uBd.HIN_CD.Trim <> "" Then
							iRtn = Seek_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.NYUSOUKO_CD, uBd.HIN_CD, PO_ErrMsg)

							Select Case iRtn
								Case 0
									'作成済みにつき、処理を抜ける
								Case 15
									'Insert
									iRtn = Insert_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.NYUSOUKO_CD, uBd.HIN_CD, PI_MntYmd, uBd.INPMAN, PO_ErrMsg)
									Select Case iRtn
										Case 0
											'何もしない
										Case Else
											Exit Try
									End Select
								Case Else
									Exit Try
							End Select
						End If

						If PI_HdStruct.SYUSOUKO_CD.Trim <> "" AndAlso uBd.HIN_CD.Trim <> "" Then

							'倉庫商品マスター 
							iRtn = Seek_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.SYUSOUKO_CD, uBd.HIN_CD, PO_ErrMsg)

							Select Case iRtn
								Case 0
									'作成済みにつき、処理を抜ける
								Case 15
									'Insert
									iRtn = Insert_M53_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.SYUSOUKO_CD, uBd.HIN_CD, PI_MntYmd, uBd.INPMAN, PO_ErrMsg)
									Select Case iRtn
										Case 0
											'何もしない
										Case Else
											Exit Try
									End Select
								Case Else
									Exit Try
							End Select
						End If

					Case enmKouSiji.Del
						' Removes only this row, identified by MEI_SEQ; the Del branch touches
						' neither the numbering nor M53.
						iRtn = Delete_D42_NYUSYU_BD(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PO_ErrMsg, uBd.MEI_SEQ)
						If iRtn <> 0 Then
							Exit Try
						End If
				End Select

				' Stores the working copy back into the ByRef structure so values set during this
				' pass, such as a new LOT_RENBAN, reach the caller.
				PI_HdStruct.Bd(ii) = uBd
			Next

			'総量（棚数）
			Select Case Trim(PI_HdStruct.DENKU_CD)
				' Each slip type posts to R31 with its own sign values: 711 uses the inbound
				' warehouse and IN_YMD, 712 the outbound warehouse and OUT_YMD, 713 the
				' stocktaking signs. 710 posts both an outbound leg and an inbound leg.
				Case "711"

					iRtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.NYUSOUKO_CD, PI_HdStruct.IN_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If iRtn <> 0 Then
						Exit Try
					End If

					' For 711 the lot rows go through the LotNyuuko variant, while 712, 710 and
					' 713 use Insert_R31_SOUKO_HIN_Lot.
					iRtn = Insert_R31_SOUKO_HIN_LotNyuuko(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.NYUSOUKO_CD, PI_HdStruct.IN_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If iRtn <> 0 Then
						Exit Try
					End If
				Case "712"
					iRtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "712", m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If iRtn <> 0 Then
						Exit Try
					End If

					'ロット商品
					iRtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "712", m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If iRtn <> 0 Then
						Exit Try
					End If

				Case "710"
					'出庫倉庫　商品在庫
					iRtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "712", m_NyuukoFugo.Sur * m_SyukkoFugo.Sur * m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If iRtn <> 0 Then
						Exit Try
					End If

					'ロット商品
					iRtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "712", m_NyuukoFugo.Sur * m_SyukkoFugo.Sur * m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If iRtn <> 0 Then
						Exit Try
					End If

					'入庫倉庫　商品在庫
					iRtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.NYUSOUKO_CD, PI_HdStruct.IN_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If iRtn <> 0 Then
						Exit Try
					End If

					'ロット商品
					iRtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.NYUSOUKO_CD, PI_HdStruct.IN_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If iRtn <> 0 Then
						Exit Try
					End If

					' When an intermediate warehouse is set, it gets an extra inbound leg and an
					' extra outbound leg with the same codes and signs as the two legs above.
					If PI_HdStruct.IDOSOUKO_CD.Trim <> "" Then
						'入庫倉庫　商品在庫
						iRtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.IDOSOUKO_CD, PI_HdStruct.OUT_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
						If iRtn <> 0 Then
							Exit Try
						End If

						'ロット商品
						iRtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.IDOSOUKO_CD, PI_HdStruct.OUT_YMD, "711", m_NyuukoFugo.Sur, m_NyuukoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
						If iRtn <> 0 Then
							Exit Try
						End If

						'出庫倉庫　商品在庫
						iRtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.IDOSOUKO_CD, PI_HdStruct.IN_YMD, "712", m_NyuukoFugo.Sur * m_SyukkoFugo.Sur * m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
						If iRtn <> 0 Then
							Exit Try
						End If

						'ロット商品
						iRtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.IDOSOUKO_CD, PI_HdStruct.IN_YMD, "712", m_NyuukoFugo.Sur * m_SyukkoFugo.Sur * m_SyukkoFugo.Sur, m_SyukkoFugo.Zaik, PI_MntYmd, PO_ErrMsg)
						If iRtn <> 0 Then
							Exit Try
						End If
					End If

				Case "713"
					'出庫倉庫　商品在庫
					iRtn = Insert_R31_SOUKO_HIN_Normal(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "713", m_TanaFugo.Sur, m_TanaFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If iRtn <> 0 Then
						Exit Try
					End If

					'ロット商品
					iRtn = Insert_R31_SOUKO_HIN_Lot(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PI_HdStruct.SYUSOUKO_CD, PI_HdStruct.OUT_YMD, "713", m_TanaFugo.Sur, m_TanaFugo.Zaik, PI_MntYmd, PO_ErrMsg)
					If iRtn <> 0 Then
						Exit Try
					End If
				' Any other DENKU_CD writes no R31 rows, so the clear above leaves this data
				' number without R31 entries.
				Case Else
					'処理なし
			End Select

			'DR～処理
			If gunyRIREKI_KBN = genmRirekiKbn.Yes Then
				'入出庫ヘッダーLOG
				iRtn = Insert_DR41_NYUSYU_HD_LOG(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, genmLogKbn.Update, PI_MntYmd, PO_ErrMsg)
				' History is written after all updates, so the log call receives the updated
				' header and rows, logged with genmLogKbn.Update.
				If iRtn <> 0 Then
					Exit Try
				End If

				iRtn = Insert_DR42_NYUSYU_BD_LOG_All(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, genmLogKbn.Update, PI_MntYmd, PO_ErrMsg)
				If iRtn <> 0 Then
					Exit Try
				End If
			End If

			If PI_CanCommit = True Then
				m_Com01.Commit()
				' Clearing the flag after Commit stops the Finally block from rolling back work
				' that is already committed.
				CmTr = False
			End If

			sRtn = 0

		Catch ex As Exception
			' Frame 0 of a new stack trace is this method, so the message ends with the class and
			' method name where the exception was caught.
			Dim sf As StackFrame = (New StackTrace).GetFrame(0)
			PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
		Finally
			If PI_CanCommit = True Then
				If CmTr Then
					m_Com01.RollBack()
					CmTr = False
				End If
			End If
		End Try

		Return sRtn
	End Function

	''' <summary>
	''' Uses the same return codes and the same PI_CanCommit rule as UpdateOneDenpyo. Nothing in
	''' PI_HdStruct is changed here; only KAISYA_CD, DATA_NO and CNTER are read from it.
	''' </summary>
	Public Function DeleteOneDenpyo(ByRef PI_HdStruct As gtypNskHd, ByVal PI_MntYmd As String _
									, ByVal PI_CanCommit As Boolean, ByRef PO_ErrMsg As String) As Integer
		'========================================================
		' 機能      : 入出庫データヘッダーと関連する明細を削除する
		' 返り値    :  0 = 正常終了
		'           ：-255 = エラー
		'           ：-100 = 他処理で更新済み
		'           ：-150 = 他処理で対象データは削除された
		'========================================================
		Dim sRtn As Integer = -255
		Dim iRtn As Integer

		Dim CmTr As Boolean = False

		Try
			PO_ErrMsg = ""

			'トランザクション開始
			If PI_CanCommit = True Then
				If m_Com01.BeginTrans() <> Com01Def.Com01Err.Ok Then
					PO_ErrMsg = "トランザクションの開始に失敗しました。"
					Exit Try
				End If
				CmTr = True
			End If

			'入出庫ヘッダー・ロック
			iRtn = Lock_D41_NYUSYU_HD(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PO_ErrMsg, PI_HdStruct.CNTER)
			' The CNTER check protects deletes too: a slip changed by another process since it was
			' read returns -100 and nothing is deleted.
			Select Case iRtn
				Case -150, -100
					sRtn = iRtn
					Exit Try
				Case 0
					'OK
				Case Else
					Exit Try
			End Select

			'DR～処理
			If gunyRIREKI_KBN = genmRirekiKbn.Yes Then
				'入出庫ヘッダーLOG
				iRtn = Insert_DR41_NYUSYU_HD_LOG(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, genmLogKbn.Delete, PI_MntYmd, PO_ErrMsg)
				' The history inserts run before the deletes, while the header and rows still
				' exist, and are tagged with genmLogKbn.Delete.
				If iRtn <> 0 Then
					Exit Try
				End If

				iRtn = Insert_DR42_NYUSYU_BD_LOG_All(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, genmLogKbn.Delete, PI_MntYmd, PO_ErrMsg)
				If iRtn <> 0 Then
					Exit Try
				End If
			End If

			'D01～処理
			'入出庫データヘッダー Delete
			iRtn = Delete_D41_NYUSYU_HD(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PO_ErrMsg)
			If iRtn <> 0 Then
				Exit Try
			End If

			'入出庫データBODY Delete
			iRtn = Delete_D42_NYUSYU_BD(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PO_ErrMsg, -1)
			' Here -1 is passed where the update path passes a single row's MEI_SEQ.
			If iRtn <> 0 Then
				Exit Try
			End If

			' Removes the R31 postings for this data number, the same clear that UpdateOneDenpyo
			' runs before rebuilding them.
			iRtn = Delete_R31_SOUKO_HIN(PI_HdStruct.KAISYA_CD, PI_HdStruct.DATA_NO, PO_ErrMsg)
			If iRtn <> 0 Then
				Exit Try
			End If

			If PI_CanCommit = True Then
				m_Com01.Commit()
				CmTr = False
			End If

			sRtn = 0

		Catch ex As Exception
			Dim sf As StackFrame = (New StackTrace).GetFrame(0)
			PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
		Finally
			If PI_CanCommit = True Then
				If CmTr Then
					m_Com01.RollBack()
					CmTr = False
				End If
			End If
		End Try

		Return sRtn
	End Function

	''' <summary>
	''' PI_OldCnter defaults to -1, which takes the lock without checking CNTER. Any other value
	''' must match the stored CNTER or the call returns -100.
	''' </summary>
	Public Function Lock_D41_NYUSYU_HD(ByVal PI_KaisyaCd As String, ByVal PI_DataNo As Integer, ByRef PO_ErrMsg As String, Optional ByVal PI_OldCnter As Integer = -1 _
									) As Integer
		'========================================================
		' 機能      : 入出庫データヘッダーをロックする
		' 返り値    :  0 = 正常終了
		'           ：-255 = エラー
		'           ：-100 = 他処理で更新済み
		'           ：-150 = 他処理で対象データは削除された
		'========================================================
		Dim sRtn As Integer = -255
		Dim iRtn As Com01Def.Com01Err

		Dim strSQL As String
		Dim ds As DataSet = Nothing

		Try
			PO_ErrMsg = ""

			strSQL = ""

			' UPDLOCK holds an update lock on the row until the surrounding transaction ends, so
			' other writers wait. Without an open transaction, the lock lasts only for this
			' statement.
			strSQL &= "SELECT CNTER FROM D41_NYUSYU_HD WITH (UPDLOCK) "
			strSQL &= "WHERE "
			strSQL &= " DATA_NO = " & PI_DataNo & " AND "
			' Single quotes in the company code are doubled before being placed in the SQL
			' literal; the data number is an Integer and is added directly.
			strSQL &= " KAISYA_CD = '" & Replace(PI_KaisyaCd, "'", "''") & "' "

			ds = New DataSet

			' The result code decides the outcome: LockErr keeps -255, Inv (no row) becomes -150,
			' and Ok goes on to the CNTER check.
			iRtn = m_Com01.ExecuteAdapter(strSQL, ds, "")
			Select Case iRtn
				Case Com01Def.Com01Err.LockErr
					PO_ErrMsg = "他端末もしくは自端末で処理中のため更新できません。" & vbNewLine & _
								"(入出庫データヘッダ　データNo[" & PI_DataNo & "])"
					Exit Try

				Case Com01Def.Com01Err.Ok
					If PI_OldCnter <> -1 Then
						' Assumes Ok means exactly one row came back. For example, if the caller
						' read CNTER 3 and the stored value is now 4, the result is -100.
						If CInt(ds.Tables(0).Rows(0)("CNTER")) <> PI_OldCnter Then
							sRtn = -100
							PO_ErrMsg = "対象の入出庫データに対して他端末もしくは自端末から更新処理が行われています。" & vbNewLine & _
										"(入出庫データヘッダ　データNo[" & PI_DataNo & "])"
							Exit Try
						End If
					End If

				Case Com01Def.Com01Err.Inv
					sRtn = -150
					PO_ErrMsg = "対象の入出庫データは他端末もしくは自端末により削除されています。" & vbNewLine & _
								"(入出庫データヘッダ　データNo[" & PI_DataNo & "])"
					Exit Try
				' Any other result code, including a general failure, keeps -255 with a
				' lock-failure message.
				Case Else
					PO_ErrMsg = "対象の入出庫データのロックに失敗しました。" & vbNewLine & _
								"(入出庫データヘッダ　データNo[" & PI_DataNo & "])"
					Exit Try
			End Select

			sRtn = 0

		Catch ex As Exception
			Dim sf As StackFrame = (New StackTrace).GetFrame(0)
			PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & sf.GetMethod.ReflectedType.ToString & vbNewLine & sf.GetMethod.Name
		Finally
			' The DataSet is disposed on every path. Any error during disposal is swallowed, so it
			' cannot replace the result or the message already set.
			Try
				If Not ds Is Nothing Then
					ds.Dispose()
					ds = Nothing
				End If
			Catch ex As Exception

			End Try
		End Try

		Return sRtn
	End Function

#End Region

End Class

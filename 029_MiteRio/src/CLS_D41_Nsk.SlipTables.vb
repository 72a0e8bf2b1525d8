Option Strict On
Option Explicit On

Imports System.Text

Partial Public Class CLS_D41_Nsk

    '================================================================================
    Public Function Insert_D41_NYUSYU_HD(ByRef PI_HdStruct As gtypNskHd, ByVal PI_MntYmd As String, ByRef PO_DenNoMsg As String,
                                         ByRef PO_ErrMsg As String) As Integer
        ' The result starts at -255 and only the RESULT label sets 0. Any non-Ok status or
        ' exception returns -255 with PO_ErrMsg filled.
        Dim iRtn As Integer = -255

        Dim com01Ret As Com01Def.Com01Err
        Dim strSQL As New StringBuilder

        Try
            PO_ErrMsg = ""
            ' This is cleared up front so that only a successful insert leaves a slip-number
            ' message.
            PO_DenNoMsg = ""

            'SQL文がclearされていない為、初期化
            strSQL.Length = 0

            '挿入するSQL文を作成
            strSQL.AppendLine("INSERT INTO D41_NYUSYU_HD (")
            ' The column list and the VALUES list match by position. A column added or moved here
            ' must be added or moved at the same place below.
            strSQL.AppendLine(" KAISYA_CD, ")
            strSQL.AppendLine(" DATA_NO, ")
            strSQL.AppendLine(" SETL_YMD, ")
            strSQL.AppendLine(" MON_SIMYMD, ")
            strSQL.AppendLine(" DEN_YMD, ")
            strSQL.AppendLine(" OUT_YMD, ")
            strSQL.AppendLine(" IN_YMD, ")
            strSQL.AppendLine(" DEN_NO, ")
            strSQL.AppendLine(" DENKU_CD, ")
            strSQL.AppendLine(" NYUSOUKO_CD, ")
            strSQL.AppendLine(" SYUSOUKO_CD, ")
            strSQL.AppendLine(" IDOSOUKO_CD, ")
            strSQL.AppendLine(" TAN_CD, ")
            strSQL.AppendLine(" BUKA_CD, ")
            strSQL.AppendLine(" JIGYOU_CD, ")
            strSQL.AppendLine(" TEKI_CD, ")
            strSQL.AppendLine(" TEKI_NM1, ")
            strSQL.AppendLine(" TEKI_NM2, ")
            strSQL.AppendLine(" SYOUNIN, ")
            strSQL.AppendLine(" CHECK_FL, ")
            strSQL.AppendLine(" DENH_FL, ")
            strSQL.AppendLine(" IMPORT_FL, ")
            strSQL.AppendLine(" TOTAL_KIN, ")
            strSQL.AppendLine(" LINE_CNT, ")
            strSQL.AppendLine(" MNT_PG_ID, ")
            strSQL.AppendLine(" MNT_PC_NM, ")
            strSQL.AppendLine(" TRK_YMD, ")
            strSQL.AppendLine(" MNT_YMD, ")
            strSQL.AppendLine(" CHG_YMD, ")
            strSQL.AppendLine(" INPMAN, ")
            strSQL.AppendLine(" CNTER ")
            strSQL.AppendLine(") VALUES (")
            ' Text codes and names go through Com06_ForSql before quoting. Date fields are quoted
            ' as they stand, and numeric fields go in unquoted.
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.KAISYA_CD, False) & "', ")
            ' DATA_NO and DEN_NO are taken from the structure as given; this method assigns
            ' neither.
            strSQL.AppendLine(" " & PI_HdStruct.DATA_NO & ", ")
            strSQL.AppendLine(" '" & PI_HdStruct.SETL_YMD & "', ")
            strSQL.AppendLine(" '" & PI_HdStruct.MON_SIMYMD & "', ")
            strSQL.AppendLine(" '" & PI_HdStruct.DEN_YMD & "', ")
            strSQL.AppendLine(" '" & PI_HdStruct.OUT_YMD & "', ")
            strSQL.AppendLine(" '" & PI_HdStruct.IN_YMD & "', ")
            strSQL.AppendLine(" " & PI_HdStruct.DEN_NO & ", ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.DENKU_CD, False) & "', ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.NYUSOUKO_CD, False) & "', ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.SYUSOUKO_CD, False) & "', ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.IDOSOUKO_CD, False) & "', ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.TAN_CD, False) & "', ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.BUKA_CD, False) & "', ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.JIGYOU_CD, False) & "', ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.TEKI_CD, False) & "', ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.TEKI_NM1, False) & "', ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.TEKI_NM2, False) & "', ")
            strSQL.AppendLine(" " & PI_HdStruct.SYOUNIN & ", ")
            strSQL.AppendLine(" " & PI_HdStruct.CHECK_FL & ", ")
            strSQL.AppendLine(" " & PI_HdStruct.DENH_FL & ", ")
            strSQL.AppendLine(" " & PI_HdStruct.IMPORT_FL & ", ")

            ' TOTAL_KIN and LINE_CNT are derived from body lines whose DelChk is False. Example:
            ' ZEIOFF 100, 200 and 50 with the second line marked DelChk give TOTAL_KIN 150 and
            ' LINE_CNT 2. An empty Bd gives 0 and 0.
            Dim iC As Integer = 0
            Dim curZei As Decimal = 0
            For i As Integer = 0 To PI_HdStruct.Bd.Count - 1
                If PI_HdStruct.Bd.Item(i).DelChk = False Then
                    curZei += PI_HdStruct.Bd.Item(i).ZEIOFF
                End If
                If PI_HdStruct.Bd.Item(i).DelChk = False Then
                    iC += 1
                End If
            Next
            strSQL.AppendLine(" " & curZei & ", ")
            strSQL.AppendLine(" " & iC & ", ")

            ' The program id is fixed to D41 and the terminal name comes from FK01, whoever calls
            ' this.
            strSQL.AppendLine(" 'D41', ")
            strSQL.AppendLine(" '" & FK01.gstrTanmatuName & "', ")
            ' On a new row the registration, maintenance and change dates all take PI_MntYmd.
            strSQL.AppendLine(" '" & PI_MntYmd & "', ")
            strSQL.AppendLine(" '" & PI_MntYmd & "', ")
            strSQL.AppendLine(" '" & PI_MntYmd & "', ")
            strSQL.AppendLine(" '" & Com06_ForSql(PI_HdStruct.INPMAN, False) & "', ")
            ' CNTER starts at 0 here; Update_D41_NYUSYU_HD raises it by one on each update.
            strSQL.AppendLine(" " & 0 & " ")
            strSQL.AppendLine(") ")

            '挿入実行
            com01Ret = m_Com01.RunSql(strSQL.ToString, 0)

            ' A duplicate key and a lock each get their own message. Ok jumps to RESULT, and any
            ' other status gets the generic failure text; all messages carry the data No.
            Select Case com01Ret
                Case Com01Def.Com01Err.PrKeyErr
                    PO_ErrMsg = "他端末もしくは自端末で同じ主キーをもつデータが登録されたため登録できませんでした。" &
                                vbCrLf & "(入出庫データヘッダ　データNo[" & PI_HdStruct.DATA_NO & "])"
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、追加処理ができませんでした。" &
                                vbCrLf & "(入出庫データヘッダ　データNo[" & PI_HdStruct.DATA_NO & "])"
                Case Com01Def.Com01Err.Ok
                    ' The slip number message is filled only on success, for the caller to show.
                    PO_DenNoMsg = "登録した伝票Noは" & vbCrLf & "[" & PI_HdStruct.DEN_NO & "]です。"
                    GoTo RESULT
                Case Else
                    PO_ErrMsg = "入出庫データヘッダの追加に失敗しました。" &
                                vbCrLf & "(入出庫データヘッダ　データNo[" & PI_HdStruct.DATA_NO & "])"
            End Select
            ' Every non-Ok status reaches this jump, so RESULT is skipped and -255 is returned.
            GoTo ErrTrap

RESULT:
            iRtn = 0

        Catch ex As Exception
            ' Frame 0 is this method, so the message ends with this class and method name.
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & st.GetFrame(0).GetMethod.Name
        End Try

' This label lies outside the Try, and both the success and the failure paths end here.
ErrTrap:
        Return iRtn

    End Function
    '================================================================================
    Public Function Update_D41_NYUSYU_HD(ByRef PI_HdStruct As gtypNskHd, ByVal PI_MntYmd As String,
                                         ByRef PO_ErrMsg As String) As Integer
        ' Same return convention as the insert: -255 unless the RESULT label is reached.
        Dim iRtn As Integer = -255

        Dim iCnt As Integer
        Dim com01Ret As Com01Def.Com01Err
        Dim strSQL As New StringBuilder

        Try
            PO_ErrMsg = ""

            'SQL文がclearされていない為、初期化
            strSQL.Length = 0

            ' KAISYA_CD and DATA_NO are not in the SET list because they select the row. TRK_YMD
            ' is not touched, so the original registration date is kept.
            strSQL.AppendLine("UPDATE D41_NYUSYU_HD SET ")
            strSQL.AppendLine(" SETL_YMD = '" & PI_HdStruct.SETL_YMD & "', ")
            strSQL.AppendLine(" MON_SIMYMD = '" & PI_HdStruct.MON_SIMYMD & "', ")
            strSQL.AppendLine(" DEN_YMD = '" & PI_HdStruct.DEN_YMD & "', ")
            strSQL.AppendLine(" OUT_YMD = '" & PI_HdStruct.OUT_YMD & "', ")
            strSQL.AppendLine(" IN_YMD = '" & PI_HdStruct.IN_YMD & "', ")
            strSQL.AppendLine(" DEN_NO = " & PI_HdStruct.DEN_NO & ", ")
            strSQL.AppendLine(" DENKU_CD = '" & Com06_ForSql(PI_HdStruct.DENKU_CD, False) & "', ")
            strSQL.AppendLine(" NYUSOUKO_CD = '" & Com06_ForSql(PI_HdStruct.NYUSOUKO_CD, False) & "', ")
            strSQL.AppendLine(" SYUSOUKO_CD = '" & Com06_ForSql(PI_HdStruct.SYUSOUKO_CD, False) & "', ")
            strSQL.AppendLine(" IDOSOUKO_CD = '" & Com06_ForSql(PI_HdStruct.IDOSOUKO_CD, False) & "', ")
            strSQL.AppendLine(" TAN_CD = '" & Com06_ForSql(PI_HdStruct.TAN_CD, False) & "', ")
            strSQL.AppendLine(" BUKA_CD = '" & Com06_ForSql(PI_HdStruct.BUKA_CD, False) & "', ")
            strSQL.AppendLine(" JIGYOU_CD = '" & Com06_ForSql(PI_HdStruct.JIGYOU_CD, False) & "', ")
            strSQL.AppendLine(" TEKI_CD = '" & Com06_ForSql(PI_HdStruct.TEKI_CD, False) & "', ")
            strSQL.AppendLine(" TEKI_NM1 = '" & Com06_ForSql(PI_HdStruct.TEKI_NM1, False) & "', ")
            strSQL.AppendLine(" TEKI_NM2 = '" & Com06_ForSql(PI_HdStruct.TEKI_NM2, False) & "', ")
            strSQL.AppendLine(" SYOUNIN = " & PI_HdStruct.SYOUNIN & ", ")
            strSQL.AppendLine(" CHECK_FL = " & PI_HdStruct.CHECK_FL & ", ")
            strSQL.AppendLine(" DENH_FL = " & PI_HdStruct.DENH_FL & ", ")
            strSQL.AppendLine(" IMPORT_FL = " & PI_HdStruct.IMPORT_FL & ", ")

            ' Same totals rule as the insert: only lines with DelChk False count toward TOTAL_KIN
            ' and LINE_CNT.
            Dim iC As Integer = 0
            Dim curZei As Decimal = 0
            For i As Integer = 0 To PI_HdStruct.Bd.Count - 1
                If PI_HdStruct.Bd.Item(i).DelChk = False Then
                    curZei += PI_HdStruct.Bd.Item(i).ZEIOFF
                End If
                If PI_HdStruct.Bd.Item(i).DelChk = False Then
                    iC += 1
                End If
            Next
            strSQL.AppendLine(" TOTAL_KIN = " & curZei & ", ")
            strSQL.AppendLine(" LINE_CNT = " & iC & ", ")

            strSQL.AppendLine(" MNT_PG_ID = 'D41', ")
            strSQL.AppendLine(" MNT_PC_NM = '" & FK01.gstrTanmatuName & "', ")
            strSQL.AppendLine(" MNT_YMD = '" & PI_MntYmd & "', ")
            strSQL.AppendLine(" CHG_YMD = '" & PI_MntYmd & "', ")
            strSQL.AppendLine(" INPMAN = '" & Com06_ForSql(PI_HdStruct.INPMAN, False) & "', ")
            ' The counter is raised inside the SQL from its stored value, so each successful
            ' update adds exactly one.
            strSQL.AppendLine(" CNTER = (CNTER + 1) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine(" DATA_NO = " & PI_HdStruct.DATA_NO & " AND ")
            strSQL.AppendLine(" KAISYA_CD = '" & Com06_ForSql(PI_HdStruct.KAISYA_CD, False) & "' ")

            '更新実行
            com01Ret = m_Com01.RunSql(strSQL.ToString, iCnt)

            ' There is no duplicate-key branch here. Any status other than LockErr or Ok gets the
            ' generic failure message.
            Select Case com01Ret
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、更新処理ができませんでした。" &
                                vbCrLf & "(入出庫データヘッダ　データNo[" & PI_HdStruct.DATA_NO & "])"
                Case Com01Def.Com01Err.Ok
                    ' An Ok status that changed no rows still counts as failure. This happens when
                    ' no header matches DATA_NO and KAISYA_CD.
                    If iCnt = 0 Then
                        PO_ErrMsg = "更新データがありませんでした。" &
                                    vbCrLf & "(入出庫データヘッダ　データNo[" & PI_HdStruct.DATA_NO & "])"
                    Else
                        GoTo RESULT
                    End If
                Case Else
                    PO_ErrMsg = "入出庫データヘッダの更新に失敗しました。" &
                                vbCrLf & "(入出庫データヘッダ　データNo[" & PI_HdStruct.DATA_NO & "])"
            End Select
            GoTo ErrTrap

RESULT:
            iRtn = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & st.GetFrame(0).GetMethod.Name
        End Try

ErrTrap:
        Return iRtn

    End Function
    '================================================================================
    Public Function Delete_D41_NYUSYU_HD(ByVal PI_KaisyaCd As String, ByVal PI_DataNo As Integer,
                                         ByRef PO_ErrMsg As String) As Integer
        ' Same return convention: 0 only through RESULT, otherwise -255 with PO_ErrMsg.
        Dim iRtn As Integer = -255

        Dim com01Ret As Com01Def.Com01Err
        Dim strSQL As String = ""

        Try
            PO_ErrMsg = ""

            strSQL += "DELETE FROM D41_NYUSYU_HD "
            strSQL += "WHERE "
            strSQL += " DATA_NO = " & PI_DataNo & " AND "
            ' Only the header row is deleted here. Body rows are removed separately through
            ' Delete_D42_NYUSYU_BD.
            strSQL += " KAISYA_CD = '" & Com06_ForSql(PI_KaisyaCd, False) & "' "

            '削除実行
            com01Ret = m_Com01.RunSql(strSQL, 0)

            ' The row count is not checked, so deleting a slip that has no header still counts as
            ' success.
            Select Case com01Ret
                Case Com01Def.Com01Err.Ok
                    GoTo RESULT
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、更新処理ができませんでした。" &
                                vbCrLf & "(入出庫データヘッダ　データNo[" & PI_DataNo & "])"
                Case Else
                    PO_ErrMsg = "入出庫データヘッダの更新に失敗しました。" &
                                vbCrLf & "(入出庫データヘッダ　データNo[" & PI_DataNo & "])"
            End Select
            GoTo ErrTrap

RESULT:
            iRtn = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & st.GetFrame(0).GetMethod.Name
        End Try

ErrTrap:
        Return iRtn

    End Function
    '================================================================================
    Public Function Insert_D42_NYUSYU_BD(ByVal PI_KaisyaCd As String, ByVal PI_DataNo As Integer, ByRef PI_BdStruct As gtypNskBd,
                                         ByVal PI_MntYmd As String, ByRef PO_ErrMsg As String) As Integer
        ' Same return convention as the header methods: 0 only through RESULT.
        Dim iRtn As Integer = -255

        Dim com01Ret As Com01Def.Com01Err
        Dim strSQL As String = ""

        Try
            PO_ErrMsg = ""

            ' The column list and the VALUES list match by position and must be kept in step.
            strSQL += "INSERT INTO D42_NYUSYU_BD ("
            strSQL += " KAISYA_CD, "
            strSQL += " DATA_NO, "
            strSQL += " MEI_SEQ, "
            strSQL += " LINE_NO, "
            strSQL += " DENKU_CD, "
            strSQL += " JDATA_NO, "
            strSQL += " JYU_NO, "
            strSQL += " JMEI_SEQ, "
            strSQL += " HIN_CD, "
            strSQL += " LOT_RENBAN, "
            strSQL += " LOT_NO, "
            strSQL += " SELL_BY_YMD, "
            strSQL += " HIN_NM1, "
            strSQL += " KIKAKU, "
            strSQL += " HIN_SYU_CD, "
            strSQL += " BIKOU, "
            strSQL += " BIKOU2, "
            strSQL += " KAZEI_CD, "
            strSQL += " TANKA_FL, "
            strSQL += " IRI_SUR, "
            strSQL += " CASE_SUR, "
            strSQL += " TANI_JUR, "
            strSQL += " SUR, "
            strSQL += " TANI_NM, "
            strSQL += " JUR, "
            strSQL += " TANKA, "
            strSQL += " TANKA_JUR, "
            strSQL += " KIN, "
            strSQL += " ZEIOFF, "
            strSQL += " ZEI, "
            strSQL += " CHECK_MK, "
            strSQL += " TRK_YMD, "
            strSQL += " MNT_YMD, "
            strSQL += " CHG_YMD, "
            strSQL += " INPMAN, "
            strSQL += " CNTER "
            strSQL += ") VALUES ("
            ' The company code and data No come from the arguments rather than the line structure,
            ' so each line is keyed to the slip the caller names.
            strSQL += " '" & Com06_ForSql(PI_KaisyaCd, False) & "', "
            strSQL += " " & PI_DataNo & ", "
            strSQL += " " & PI_BdStruct.MEI_SEQ & ", "
            strSQL += " " & PI_BdStruct.LINE_NO & ", "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.DENKU_CD, False) & "', "
            strSQL += " " & PI_BdStruct.JDATA_NO & ", "
            ' JYU_NO is trimmed and then left-padded with spaces to 9 characters. Example: "123 "
            ' becomes six spaces followed by 123. A value longer than 9 characters is not
            ' shortened.
            strSQL += " '" & Com06_ForSql(PI_BdStruct.JYU_NO.Trim.PadLeft(9), False) & "', "
            strSQL += " " & PI_BdStruct.JMEI_SEQ & ", "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.HIN_CD, False) & "', "
            strSQL += " " & PI_BdStruct.LOT_RENBAN & ", "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.LOT_NO, False) & "', "
            strSQL += " '" & PI_BdStruct.SELL_BY_YMD & "', "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.HIN_NM1, False) & "', "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.KIKAKU, False) & "', "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.HIN_SYU_CD, False) & "', "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.BIKOU, False) & "', "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.BIKOU2, False) & "', "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.KAZEI_CD, False) & "', "
            strSQL += " " & PI_BdStruct.TANKA_FL & ", "
            strSQL += " " & PI_BdStruct.IRI_SUR & ", "
            strSQL += " " & PI_BdStruct.CASE_SUR & ", "
            strSQL += " " & PI_BdStruct.TANI_JUR & ", "
            strSQL += " " & PI_BdStruct.SUR & ", "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.TANI_NM, False) & "', "
            ' A weight above 9999999 is stored as 0 instead. Example: 12345678 goes in as 0, while
            ' 9999999 and any negative value go in unchanged. Update_D42_NYUSYU_BD applies the
            ' same limit.
            If PI_BdStruct.JUR <= 9999999 Then
                strSQL += " " & PI_BdStruct.JUR & ", "
            Else
                strSQL += " 0, "
            End If
            strSQL += " " & PI_BdStruct.TANKA & ", "
            strSQL += " " & PI_BdStruct.TANKA_JUR & ", "
            strSQL += " " & PI_BdStruct.KIN & ", "
            strSQL += " " & PI_BdStruct.ZEIOFF & ", "
            strSQL += " " & PI_BdStruct.ZEI & ", "
            strSQL += " " & PI_BdStruct.CHECK_MK & ", "
            ' On a new line the registration, maintenance and change dates all take PI_MntYmd.
            strSQL += " '" & PI_MntYmd & "', "
            strSQL += " '" & PI_MntYmd & "', "
            strSQL += " '" & PI_MntYmd & "', "
            strSQL += " '" & Com06_ForSql(PI_BdStruct.INPMAN, False) & "', "
            ' CNTER starts at 0 on a new line and is raised by one on each update.
            strSQL += " " & 0 & " "
            strSQL += ") "

            '挿入実行
            com01Ret = m_Com01.RunSql(strSQL, 0)

            ' Each message names both the data No and the line's MEI_SEQ. Ok jumps to RESULT and
            ' every other case falls through to ErrTrap.
            Select Case com01Ret
                Case Com01Def.Com01Err.PrKeyErr
                    PO_ErrMsg = "他端末もしくは自端末で同じ主キーをもつデータが登録されたため登録できませんでした。" &
                                vbCrLf & "(入出庫データボディ　データNo[" & PI_DataNo & "]　明細SEQ[" & PI_BdStruct.MEI_SEQ & "])"
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、追加処理ができませんでした。" &
                                vbCrLf & "(入出庫データボディ　データNo[" & PI_DataNo & "]　明細SEQ[" & PI_BdStruct.MEI_SEQ & "])"
                Case Com01Def.Com01Err.Ok
                    GoTo RESULT
                Case Else
                    PO_ErrMsg = "入出庫データボディの追加に失敗しました。" &
                                vbCrLf & "(入出庫データボディ　データNo[" & PI_DataNo & "]　明細SEQ[" & PI_BdStruct.MEI_SEQ & "])"
            End Select
            GoTo ErrTrap

RESULT:
            iRtn = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & st.GetFrame(0).GetMethod.Name
        End Try

ErrTrap:
        Return iRtn

    End Function
    '================================================================================
    Public Function Update_D42_NYUSYU_BD(ByVal PI_KaisyaCd As String, ByVal PI_DataNo As Integer, ByRef PI_BdStruct As gtypNskBd,
                                         ByVal PI_MntYmd As String, ByRef PO_ErrMsg As String) As Integer
        ' Same return convention: -255 unless the RESULT label is reached.
        Dim iRtn As Integer = -255

        Dim iCnt As Integer
        Dim com01Ret As Com01Def.Com01Err
        Dim strSQL As String = ""

        Try
            PO_ErrMsg = ""

            ' KAISYA_CD, DATA_NO and MEI_SEQ select the line and are not set. TRK_YMD is left as
            ' stored.
            strSQL += "UPDATE D42_NYUSYU_BD SET "
            strSQL += " LINE_NO = " & PI_BdStruct.LINE_NO & ", "
            strSQL += " DENKU_CD = '" & Com06_ForSql(PI_BdStruct.DENKU_CD, False) & "', "
            strSQL += " JDATA_NO = " & PI_BdStruct.JDATA_NO & ", "
            ' This pads the same way as the insert, so a value saved by either method has the same
            ' 9-character form.
            strSQL += " JYU_NO = '" & Com06_ForSql(PI_BdStruct.JYU_NO.Trim.PadLeft(9), False) & "', "
            strSQL += " JMEI_SEQ = " & PI_BdStruct.JMEI_SEQ & ", "
            strSQL += " HIN_CD = '" & Com06_ForSql(PI_BdStruct.HIN_CD, False) & "', "
            strSQL += " LOT_RENBAN = " & PI_BdStruct.LOT_RENBAN & ", "
            strSQL += " LOT_NO = '" & Com06_ForSql(PI_BdStruct.LOT_NO, False) & "', "
            strSQL += " SELL_BY_YMD = '" & PI_BdStruct.SELL_BY_YMD & "', "
            strSQL += " HIN_NM1 = '" & Com06_ForSql(PI_BdStruct.HIN_NM1, False) & "', "
            strSQL += " KIKAKU = '" & Com06_ForSql(PI_BdStruct.KIKAKU, False) & "', "
            strSQL += " HIN_SYU_CD = '" & Com06_ForSql(PI_BdStruct.HIN_SYU_CD, False) & "', "
            strSQL += " BIKOU = '" & Com06_ForSql(PI_BdStruct.BIKOU, False) & "', "
            strSQL += " BIKOU2 = '" & Com06_ForSql(PI_BdStruct.BIKOU2, False) & "', "
            strSQL += " KAZEI_CD = '" & Com06_ForSql(PI_BdStruct.KAZEI_CD, False) & "', "
            strSQL += " TANKA_FL = " & PI_BdStruct.TANKA_FL & ", "
            strSQL += " IRI_SUR = " & PI_BdStruct.IRI_SUR & ", "
            strSQL += " CASE_SUR = " & PI_BdStruct.CASE_SUR & ", "
            strSQL += " TANI_JUR = " & PI_BdStruct.TANI_JUR & ", "
            strSQL += " SUR = " & PI_BdStruct.SUR & ", "
            strSQL += " TANI_NM = '" & Com06_ForSql(PI_BdStruct.TANI_NM, False) & "', "
            ' This is the same weight limit as the insert: a value above 9999999 is written as 0.
            If PI_BdStruct.JUR <= 9999999 Then
                strSQL += " JUR = " & PI_BdStruct.JUR & ", "
            Else
                strSQL += " JUR = 0, "
            End If
            strSQL += " TANKA = " & PI_BdStruct.TANKA & ", "
            strSQL += " TANKA_JUR = " & PI_BdStruct.TANKA_JUR & ", "
            strSQL += " KIN = " & PI_BdStruct.KIN & ", "
            strSQL += " ZEIOFF = " & PI_BdStruct.ZEIOFF & ", "
            strSQL += " ZEI = " & PI_BdStruct.ZEI & ", "
            strSQL += " CHECK_MK = " & PI_BdStruct.CHECK_MK & ", "
            strSQL += " MNT_YMD = '" & PI_MntYmd & "', "
            strSQL += " CHG_YMD = '" & PI_MntYmd & "', "
            strSQL += " INPMAN = '" & Com06_ForSql(PI_BdStruct.INPMAN, False) & "', "
            ' The counter is raised from its stored value inside the SQL, so each successful
            ' update adds one.
            strSQL += " CNTER = (CNTER + 1) "
            strSQL += "WHERE "
            strSQL += " DATA_NO = " & PI_DataNo & " AND "
            strSQL += " MEI_SEQ = " & PI_BdStruct.MEI_SEQ & " AND "
            strSQL += " KAISYA_CD = '" & Com06_ForSql(PI_KaisyaCd, False) & "' "

            '更新実行
            com01Ret = m_Com01.RunSql(strSQL, iCnt)

            ' A lock gets its own message. Ok succeeds only when a row changed, and any other
            ' status, duplicate key included, gets the generic failure message.
            Select Case com01Ret
                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、更新処理ができませんでした。" &
                                vbCrLf & "(入出庫データボディ　データNo[" & PI_DataNo & "]　明細SEQ[" & PI_BdStruct.MEI_SEQ & "])"
                Case Com01Def.Com01Err.Ok
                    ' A zero row count means no line matched this data No, MEI_SEQ and company
                    ' code, and it is reported as failure.
                    If iCnt = 0 Then
                        PO_ErrMsg = "更新データがありませんでした。" &
                                    vbCrLf & "(入出庫データボディ　データNo[" & PI_DataNo & "]　明細SEQ[" & PI_BdStruct.MEI_SEQ & "])"
                    Else
                        GoTo RESULT
                    End If
                Case Else
                    PO_ErrMsg = "入出庫データボディの更新に失敗しました。" &
                                vbCrLf & "(入出庫データボディ　データNo[" & PI_DataNo & "]　明細SEQ[" & PI_BdStruct.MEI_SEQ & "])"
            End Select
            ' Every failure path reaches this jump, so RESULT is skipped and -255 is returned with
            ' PO_ErrMsg set.
            GoTo ErrTrap

RESULT:
            iRtn = 0

        Catch ex As Exception
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbCrLf & st.GetFrame(0).GetMethod.Name
        End Try

ErrTrap:
        Return iRtn

    End Function

End Class

' Runs data-changing SQL for one in/out data number of one company through m_Com01.RunSql: it
' deletes body rows, copies the header row and all body rows into the log tables, and writes
' stock-ledger rows summed from the non-lot body rows. Every function starts at -255, sets
' PO_ErrMsg to "" and returns 0 only when RunSql reports Ok; otherwise it keeps -255 and puts a
' message in PO_ErrMsg. The log inserts are INSERT ... SELECT from the live D41_NYUSYU_HD and
' D42_NYUSYU_BD rows, so they capture those rows only while they still exist. In particular, body
' logging must run before Delete_D42_NYUSYU_BD removes the same rows.
Option Strict On
Option Explicit On

Imports System.Text

Partial Public Class CLS_D41_Nsk

#Region "努  処理"

    '----------------------------------------------------------------------
    ' 機能      : 入出庫データボディの削除
    '
    ' 返り値    : 0      ： 正常終了
    '           : 0以外  ： 異常終了
    '
    ' 機能説明  : 指定された入出庫データボディを削除する。
    '             
    ' 備考      : なし
    '----------------------------------------------------------------------
    Public Function Delete_D42_NYUSYU_BD(ByVal PI_KaisyaCd As String,
                          ByVal PI_DataNo As Integer,
                          ByRef PO_ErrMsg As String,
                          Optional ByVal PI_MeiSeq As Integer = -1) As Integer

        ' The result starts at -255 and is set to 0 only after a clean RunSql, so any Exit
        ' Function or caught exception returns this non-zero value.
        Delete_D42_NYUSYU_BD = -255
        Dim l_sSqlstr As String
        Dim emErr As Com01Def.Com01Err

        Try
            PO_ErrMsg = ""

            l_sSqlstr = ""

            l_sSqlstr = l_sSqlstr & "DELETE FROM D42_NYUSYU_BD "
            l_sSqlstr = l_sSqlstr & "WHERE "
            l_sSqlstr = l_sSqlstr & " DATA_NO = " & CStr(PI_DataNo) & " AND "
            ' -1 is the default for PI_MeiSeq and means no detail filter, so every body row of the
            ' data number is deleted. For example, DataNo 12 and MeiSeq 3 give "WHERE DATA_NO = 12
            ' AND MEI_SEQ = 3 AND KAISYA_CD = '...'".
            If PI_MeiSeq <> -1 Then
                l_sSqlstr = l_sSqlstr & " MEI_SEQ = " & CStr(PI_MeiSeq) & " AND "
            End If
            ' KAISYA_CD must stay the last condition because each earlier condition ends with "
            ' AND ". Single quotes in the company code are doubled so the value stays inside the
            ' SQL string literal.
            l_sSqlstr = l_sSqlstr & " KAISYA_CD = " & "'" & Replace(PI_KaisyaCd, "'", "''") & "' "


            ' The lock, Ok and other outcomes below are read from the Com01Err value that RunSql
            ' returns.
            emErr = m_Com01.RunSql(l_sSqlstr, 0)
            ' On a lock the message names the data number and the detail SEQ, or 全て when the whole
            ' data number was targeted, matching the -1 sentinel.
            If emErr = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他端末もしくは自端末で処理中のため、更新処理ができませんでした。"
                If PI_MeiSeq <> -1 Then
                    PO_ErrMsg = PO_ErrMsg + vbCrLf + "(入出庫データボディ　データNo[" & CStr(PI_DataNo) & "]　明細SEQ[" & CStr(PI_MeiSeq) & "])"
                Else
                    PO_ErrMsg = PO_ErrMsg + vbCrLf + "(入出庫データボディ　データNo[" & CStr(PI_DataNo) & "]　明細SEQ[全て])"
                End If
                Exit Function
            ElseIf emErr <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "入出庫データボディの更新に失敗しました。"
                If PI_MeiSeq <> -1 Then
                    PO_ErrMsg = PO_ErrMsg + vbCrLf + "(入出庫データボディ　データNo[" & CStr(PI_DataNo) & "]　明細SEQ[" & CStr(PI_MeiSeq) & "])"
                Else
                    PO_ErrMsg = PO_ErrMsg + vbCrLf + "(入出庫データボディ　データNo[" & CStr(PI_DataNo) & "]　明細SEQ[全て])"
                End If
                Exit Function
            End If

            Delete_D42_NYUSYU_BD = 0
        Catch Ex As Exception
            ' GetFrame(0) is this method's own frame, so the message carries the exception text
            ' plus the declaring type and method name. The return value stays -255.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = Ex.Message & ControlChars.CrLf & ControlChars.CrLf & st.GetMethod().ReflectedType.ToString & ControlChars.CrLf & st.GetMethod().Name

        End Try

    End Function

    '----------------------------------------------------------------------
    ' 機能      : 入出庫データヘッダログファイルの追加
    '
    ' 返り値    : 0      ： 正常終了
    '           : 0以外  ： 異常終了
    '
    ' 機能説明  : 指定された入出庫データヘッダログファイルを追加する。
    '
    ' 備考      : 
    '----------------------------------------------------------------------
    Public Function Insert_DR41_NYUSYU_HD_LOG(ByVal PI_KaisyaCd As String,
                           ByVal PI_DataNo As Integer,
                           ByVal PI_LogKbn As FKDef.genmLogKbn,
                           ByVal PI_MntYmd As String,
                           ByRef PO_ErrMsg As String) As Integer

        ' Same contract as the delete: -255 until RunSql returns Ok.
        Insert_DR41_NYUSYU_HD_LOG = -255
        Dim l_sbSqlstr As New StringBuilder
        Dim emErr As Com01Def.Com01Err

        Try
            PO_ErrMsg = ""

            l_sbSqlstr.Length = 0
            ' The INSERT column list and the SELECT list below are matched by position, so a
            ' column added or moved in one list must be added or moved at the same place in the
            ' other.
            l_sbSqlstr.AppendLine("INSERT INTO DR41_NYUSYU_HD_LOG (")
            l_sbSqlstr.AppendLine(" KAISYA_CD, ")
            l_sbSqlstr.AppendLine(" DATA_NO, ")
            l_sbSqlstr.AppendLine(" SETL_YMD, ")
            l_sbSqlstr.AppendLine(" MON_SIMYMD, ")
            l_sbSqlstr.AppendLine(" DEN_YMD, ")
            l_sbSqlstr.AppendLine(" OUT_YMD, ")
            l_sbSqlstr.AppendLine(" IN_YMD, ")
            l_sbSqlstr.AppendLine(" DEN_NO, ")
            l_sbSqlstr.AppendLine(" DENKU_CD, ")
            l_sbSqlstr.AppendLine(" NYUSOUKO_CD, ")
            l_sbSqlstr.AppendLine(" SYUSOUKO_CD, ")
            l_sbSqlstr.AppendLine(" IDOSOUKO_CD, ")
            l_sbSqlstr.AppendLine(" TAN_CD, ")
            l_sbSqlstr.AppendLine(" BUKA_CD, ")
            l_sbSqlstr.AppendLine(" JIGYOU_CD, ")
            l_sbSqlstr.AppendLine(" TEKI_CD, ")
            l_sbSqlstr.AppendLine(" TEKI_NM1, ")
            l_sbSqlstr.AppendLine(" TEKI_NM2, ")
            l_sbSqlstr.AppendLine(" SYOUNIN, ")
            l_sbSqlstr.AppendLine(" CHECK_FL, ")
            l_sbSqlstr.AppendLine(" DENH_FL, ")
            l_sbSqlstr.AppendLine(" IMPORT_FL, ")
            l_sbSqlstr.AppendLine(" LOG_FL, ")
            l_sbSqlstr.AppendLine(" TOTAL_KIN, ")
            l_sbSqlstr.AppendLine(" LINE_CNT, ")
            l_sbSqlstr.AppendLine(" MNT_PG_ID, ")
            l_sbSqlstr.AppendLine(" MNT_PC_NM, ")
            l_sbSqlstr.AppendLine(" TRK_YMD, ")
            l_sbSqlstr.AppendLine(" MNT_YMD, ")
            l_sbSqlstr.AppendLine(" CHG_YMD, ")
            l_sbSqlstr.AppendLine(" INPMAN, ")
            l_sbSqlstr.AppendLine(" CNTER ")
            l_sbSqlstr.AppendLine(") ")
            l_sbSqlstr.AppendLine("SELECT ")
            l_sbSqlstr.AppendLine(" NSH.KAISYA_CD, ")
            l_sbSqlstr.AppendLine(" NSH.DATA_NO, ")
            l_sbSqlstr.AppendLine(" NSH.SETL_YMD, ")
            l_sbSqlstr.AppendLine(" NSH.MON_SIMYMD, ")
            l_sbSqlstr.AppendLine(" NSH.DEN_YMD, ")
            l_sbSqlstr.AppendLine(" NSH.OUT_YMD, ")
            l_sbSqlstr.AppendLine(" NSH.IN_YMD, ")
            l_sbSqlstr.AppendLine(" NSH.DEN_NO, ")
            l_sbSqlstr.AppendLine(" NSH.DENKU_CD, ")
            l_sbSqlstr.AppendLine(" NSH.NYUSOUKO_CD, ")
            l_sbSqlstr.AppendLine(" NSH.SYUSOUKO_CD, ")
            l_sbSqlstr.AppendLine(" NSH.IDOSOUKO_CD, ")
            l_sbSqlstr.AppendLine(" NSH.TAN_CD, ")
            l_sbSqlstr.AppendLine(" NSH.BUKA_CD, ")
            l_sbSqlstr.AppendLine(" NSH.JIGYOU_CD, ")
            l_sbSqlstr.AppendLine(" NSH.TEKI_CD, ")
            l_sbSqlstr.AppendLine(" NSH.TEKI_NM1, ")
            l_sbSqlstr.AppendLine(" NSH.TEKI_NM2, ")
            l_sbSqlstr.AppendLine(" NSH.SYOUNIN, ")
            l_sbSqlstr.AppendLine(" NSH.CHECK_FL, ")
            l_sbSqlstr.AppendLine(" NSH.DENH_FL, ")
            l_sbSqlstr.AppendLine(" NSH.IMPORT_FL, ")
            ' LOG_FL receives the log kind as its enum value written inside a quoted literal,
            ' taken from the caller rather than from the header row.
            l_sbSqlstr.AppendLine(" '" & PI_LogKbn & "', ")
            l_sbSqlstr.AppendLine(" NSH.TOTAL_KIN, ")
            l_sbSqlstr.AppendLine(" NSH.LINE_CNT, ")
            ' MNT_PG_ID is fixed to 'D41' for every header log row written here.
            l_sbSqlstr.AppendLine(" 'D41', ")
            ' MNT_PC_NM comes from the global FK01.gstrTanmatuName at call time, not from the
            ' copied row.
            l_sbSqlstr.AppendLine(" '" & Replace(FK01.gstrTanmatuName, "'", "''") & "', ")
            l_sbSqlstr.AppendLine(" NSH.TRK_YMD, ")
            ' MNT_YMD and CHG_YMD in the log row both take the caller's PI_MntYmd. The copied
            ' TRK_YMD keeps the header's own value.
            l_sbSqlstr.AppendLine(" '" & Replace(PI_MntYmd, "'", "''") & "', ")
            l_sbSqlstr.AppendLine(" '" & Replace(PI_MntYmd, "'", "''") & "', ")
            ' Only for a Delete log is INPMAN replaced by the current FK01.gstrInpMan. Other kinds
            ' keep the INPMAN stored on the header.
            If PI_LogKbn = FKDef.genmLogKbn.Delete Then
                l_sbSqlstr.AppendLine(" '" & Replace(FK01.gstrInpMan, "'", "''") & "', ")
            Else
                l_sbSqlstr.AppendLine(" NSH.INPMAN, ")
            End If
            l_sbSqlstr.AppendLine(" NSH.CNTER ")
            l_sbSqlstr.AppendLine("FROM ")
            ' If no header row matches the company and data number, the SELECT yields nothing and
            ' the statement adds no log row.
            l_sbSqlstr.AppendLine(" D41_NYUSYU_HD AS NSH ")
            l_sbSqlstr.AppendLine("WHERE ")
            l_sbSqlstr.AppendLine(" NSH.DATA_NO = " & CStr(PI_DataNo) & " AND ")
            l_sbSqlstr.AppendLine(" NSH.KAISYA_CD = " & "'" & Replace(PI_KaisyaCd, "'", "''") & "' ")


            emErr = m_Com01.RunSql(l_sbSqlstr.ToString(), 0)
            ' The message for a primary-key clash includes the data number and PI_MntYmd so the
            ' conflicting log row can be identified.
            If emErr = Com01Def.Com01Err.PrKeyErr Then
                PO_ErrMsg = "他端末もしくは自端末で同じ主キーをもつデータが登録されたため登録できませんでした。" + vbCrLf +
                        "(入出庫履歴データヘッダ　データNo[" & CStr(PI_DataNo) & "]　更新日時[" & CStr(PI_MntYmd) & "])"
                Exit Function
            ElseIf emErr = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他端末もしくは自端末で処理中のため、追加処理ができませんでした。" + vbCrLf +
                        "(入出庫履歴データヘッダ　データNo[" & CStr(PI_DataNo) & "]　更新日時[" & CStr(PI_MntYmd) & "])"
                Exit Function
            ElseIf emErr <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "入出庫履歴データヘッダの追加に失敗しました。" + vbCrLf +
                        "(入出庫履歴データヘッダ　データNo[" & CStr(PI_DataNo) & "]　更新日時[" & CStr(PI_MntYmd) & "])"
                Exit Function
            End If


            ' 0 is reached only after RunSql returned Ok.
            Insert_DR41_NYUSYU_HD_LOG = 0
        Catch Ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = Ex.Message & ControlChars.CrLf & ControlChars.CrLf & st.GetMethod().ReflectedType.ToString & ControlChars.CrLf & st.GetMethod().Name
        End Try

    End Function

    '----------------------------------------------------------------------
    ' 機能      : 入出庫データボディログファイルの追加（全件）
    '
    ' 返り値    : 0      ： 正常終了
    '           : 0以外  ： 異常終了
    '
    ' 機能説明  : 指定された入出庫データボディログファイルを全件追加する。
    '
    ' 備考      : 
    '----------------------------------------------------------------------
    Public Function Insert_DR42_NYUSYU_BD_LOG_All(ByVal PI_KaisyaCd As String,
                           ByVal PI_DataNo As Integer,
                           ByVal PI_LogKbn As FKDef.genmLogKbn,
                           ByVal PI_MntYmd As String,
                           ByRef PO_ErrMsg As String) As Integer

        ' Same -255 / 0 contract as the other functions in this file.
        Insert_DR42_NYUSYU_BD_LOG_All = -255
        Dim l_sSqlstr As String
        Dim emErr As Com01Def.Com01Err

        Try
            PO_ErrMsg = ""

            ' Unlike the header log, this SQL has no MNT_PG_ID, MNT_PC_NM or LOG_FL columns, so
            ' PI_LogKbn only decides how INPMAN is filled.
            l_sSqlstr = ""
            l_sSqlstr = l_sSqlstr & "INSERT INTO DR42_NYUSYU_BD_LOG ("
            l_sSqlstr = l_sSqlstr & " KAISYA_CD, "
            l_sSqlstr = l_sSqlstr & " DATA_NO, "
            l_sSqlstr = l_sSqlstr & " MEI_SEQ, "
            l_sSqlstr = l_sSqlstr & " LINE_NO, "
            l_sSqlstr = l_sSqlstr & " DENKU_CD, "
            l_sSqlstr = l_sSqlstr & " JDATA_NO, "
            l_sSqlstr = l_sSqlstr & " JYU_NO, "
            l_sSqlstr = l_sSqlstr & " JMEI_SEQ, "
            l_sSqlstr = l_sSqlstr & " HIN_CD, "
            l_sSqlstr = l_sSqlstr & " LOT_RENBAN, "
            l_sSqlstr = l_sSqlstr & " LOT_NO, "
            l_sSqlstr = l_sSqlstr & " SELL_BY_YMD, "
            l_sSqlstr = l_sSqlstr & " HIN_NM1, "
            l_sSqlstr = l_sSqlstr & " KIKAKU, "
            l_sSqlstr = l_sSqlstr & " HIN_SYU_CD, "
            l_sSqlstr = l_sSqlstr & " BIKOU, "
            l_sSqlstr = l_sSqlstr & " BIKOU2, "
            l_sSqlstr = l_sSqlstr & " KAZEI_CD, "
            l_sSqlstr = l_sSqlstr & " TANKA_FL, "
            l_sSqlstr = l_sSqlstr & " IRI_SUR, "
            l_sSqlstr = l_sSqlstr & " CASE_SUR, "
            l_sSqlstr = l_sSqlstr & " TANI_JUR, "
            l_sSqlstr = l_sSqlstr & " SUR, "
            l_sSqlstr = l_sSqlstr & " TANI_NM, "
            l_sSqlstr = l_sSqlstr & " JUR, "
            l_sSqlstr = l_sSqlstr & " TANKA, "
            l_sSqlstr = l_sSqlstr & " TANKA_JUR, "
            l_sSqlstr = l_sSqlstr & " KIN, "
            l_sSqlstr = l_sSqlstr & " ZEIOFF, "
            l_sSqlstr = l_sSqlstr & " ZEI, "
            l_sSqlstr = l_sSqlstr & " CHECK_MK, "
            l_sSqlstr = l_sSqlstr & " TRK_YMD, "
            l_sSqlstr = l_sSqlstr & " MNT_YMD, "
            l_sSqlstr = l_sSqlstr & " CHG_YMD, "
            l_sSqlstr = l_sSqlstr & " INPMAN, "
            l_sSqlstr = l_sSqlstr & " CNTER "
            l_sSqlstr = l_sSqlstr & ") "
            ' The SELECT list must stay in the same order as the column list above. The copied
            ' columns run from KAISYA_CD through TRK_YMD, followed by the values added below.
            l_sSqlstr = l_sSqlstr & "SELECT "
            l_sSqlstr = l_sSqlstr & " NSB.KAISYA_CD, "
            l_sSqlstr = l_sSqlstr & " NSB.DATA_NO, "
            l_sSqlstr = l_sSqlstr & " NSB.MEI_SEQ, "
            l_sSqlstr = l_sSqlstr & " NSB.LINE_NO, "
            l_sSqlstr = l_sSqlstr & " NSB.DENKU_CD, "
            l_sSqlstr = l_sSqlstr & " NSB.JDATA_NO, "
            l_sSqlstr = l_sSqlstr & " NSB.JYU_NO, "
            l_sSqlstr = l_sSqlstr & " NSB.JMEI_SEQ, "
            l_sSqlstr = l_sSqlstr & " NSB.HIN_CD, "
            l_sSqlstr = l_sSqlstr & " NSB.LOT_RENBAN, "
            l_sSqlstr = l_sSqlstr & " NSB.LOT_NO, "
            l_sSqlstr = l_sSqlstr & " NSB.SELL_BY_YMD, "
            l_sSqlstr = l_sSqlstr & " NSB.HIN_NM1, "
            l_sSqlstr = l_sSqlstr & " NSB.KIKAKU, "
            l_sSqlstr = l_sSqlstr & " NSB.HIN_SYU_CD, "
            l_sSqlstr = l_sSqlstr & " NSB.BIKOU, "
            l_sSqlstr = l_sSqlstr & " NSB.BIKOU2, "
            l_sSqlstr = l_sSqlstr & " NSB.KAZEI_CD, "
            l_sSqlstr = l_sSqlstr & " NSB.TANKA_FL, "
            l_sSqlstr = l_sSqlstr & " NSB.IRI_SUR, "
            l_sSqlstr = l_sSqlstr & " NSB.CASE_SUR, "
            l_sSqlstr = l_sSqlstr & " NSB.TANI_JUR, "
            l_sSqlstr = l_sSqlstr & " NSB.SUR, "
            l_sSqlstr = l_sSqlstr & " NSB.TANI_NM, "
            l_sSqlstr = l_sSqlstr & " NSB.JUR, "
            l_sSqlstr = l_sSqlstr & " NSB.TANKA, "
            l_sSqlstr = l_sSqlstr & " NSB.TANKA_JUR, "
            l_sSqlstr = l_sSqlstr & " NSB.KIN, "
            l_sSqlstr = l_sSqlstr & " NSB.ZEIOFF, "
            l_sSqlstr = l_sSqlstr & " NSB.ZEI, "
            l_sSqlstr = l_sSqlstr & " NSB.CHECK_MK, "
            l_sSqlstr = l_sSqlstr & " NSB.TRK_YMD, "

            ' MNT_YMD and CHG_YMD both get PI_MntYmd, so every body row logged in one call shares
            ' the same timestamp.
            l_sSqlstr = l_sSqlstr & " '" & Replace(PI_MntYmd, "'", "''") & "', "
            l_sSqlstr = l_sSqlstr & " '" & Replace(PI_MntYmd, "'", "''") & "', "
            ' For a Delete log INPMAN is the current FK01.gstrInpMan. Otherwise each row keeps its
            ' own NSB.INPMAN.
            If PI_LogKbn = FKDef.genmLogKbn.Delete Then
                l_sSqlstr = l_sSqlstr & " '" & Replace(FK01.gstrInpMan, "'", "''") & "', "
            Else
                l_sSqlstr = l_sSqlstr & " NSB.INPMAN, "
            End If

            l_sSqlstr = l_sSqlstr & " NSB.CNTER "
            l_sSqlstr = l_sSqlstr & "FROM "
            l_sSqlstr = l_sSqlstr & " D42_NYUSYU_BD AS NSB "
            l_sSqlstr = l_sSqlstr & "WHERE "
            ' There is no MEI_SEQ condition, so every body row of the data number is copied in one
            ' statement. That is why the messages below report 明細SEQ[全て].
            l_sSqlstr = l_sSqlstr & " NSB.DATA_NO = " & CStr(PI_DataNo) & " AND "
            l_sSqlstr = l_sSqlstr & " NSB.KAISYA_CD = " & "'" & Replace(PI_KaisyaCd, "'", "''") & "' "

            emErr = m_Com01.RunSql(l_sSqlstr, 0)
            ' A key clash on any one copied row fails the whole statement and sets this message.
            ' Whether rows were partly written depends on RunSql, which is not shown here.
            If emErr = Com01Def.Com01Err.PrKeyErr Then
                PO_ErrMsg = "他端末もしくは自端末で同じ主キーをもつデータが登録されたため登録できませんでした。" + vbCrLf +
                            "(入出庫履歴データボディ　データNo[" & CStr(PI_DataNo) & "]　明細SEQ[全て]　更新日時[" & PI_MntYmd & "])"
                Exit Function
            ElseIf emErr = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他端末もしくは自端末で処理中のため、追加処理ができませんでした。" + vbCrLf +
                            "(入出庫履歴データボディ　データNo[" & CStr(PI_DataNo) & "]　明細SEQ[全て]　更新日時[" & PI_MntYmd & "])"
                Exit Function
            ElseIf emErr <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "入出庫履歴データボディの追加に失敗しました。" + vbCrLf +
                            "(入出庫履歴データボディ　データNo[" & CStr(PI_DataNo) & "]　明細SEQ[全て]　更新日時[" & PI_MntYmd & "])"
                Exit Function
            End If

            ' 0 is returned only when RunSql returned Ok.
            Insert_DR42_NYUSYU_BD_LOG_All = 0
        Catch Ex As Exception
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = Ex.Message & ControlChars.CrLf & ControlChars.CrLf & st.GetMethod().ReflectedType.ToString & ControlChars.CrLf & st.GetMethod().Name
        End Try

    End Function

    ''' <summary>
    ''' Writes stock-ledger rows into R31_SOUKO_HIN for one data number, one row per product group
    ''' of body rows that have no lot number (LOT_RENBAN = 0). The warehouse, dates, slip code and
    ''' both sign multipliers come from the caller rather than from the rows.
    ''' </summary>
    Private Function Insert_R31_SOUKO_HIN_Normal(ByVal PI_KaisyaCd As String,
                                 ByVal PI_DataNo As Integer,
                                 ByVal PI_SoukoCd As String,
                                 ByVal PI_InOutYmd As String,
                                 ByVal PI_DenkuCd As String,
                                 ByVal PI_SurFugo As Integer,
                                 ByVal PI_ZaikFugo As Integer,
                                 ByVal PI_MntYmd As String,
                                 ByRef PO_ErrMsg As String) As Integer

        ' Starts at -255 so early exits and exceptions report failure.
        Insert_R31_SOUKO_HIN_Normal = -255
        Dim l_sbSqlstr As New StringBuilder
        Dim emErr As Com01Def.Com01Err

        Try
            PO_ErrMsg = ""

            l_sbSqlstr.Length = 0
            l_sbSqlstr.AppendLine("INSERT INTO R31_SOUKO_HIN (")
            l_sbSqlstr.AppendLine(" KAISYA_CD, ")
            l_sbSqlstr.AppendLine(" SOUKO_CD, ")
            l_sbSqlstr.AppendLine(" HIN_CD, ")
            l_sbSqlstr.AppendLine(" LOT_RENBAN, ")
            l_sbSqlstr.AppendLine(" LOT_NO, ")
            l_sbSqlstr.AppendLine(" DEN_YMD, ")
            l_sbSqlstr.AppendLine(" INOUT_YMD, ")
            l_sbSqlstr.AppendLine(" DEN_BNR_CD, ")
            l_sbSqlstr.AppendLine(" DATA_NO, ")
            l_sbSqlstr.AppendLine(" DENKU_CD, ")
            l_sbSqlstr.AppendLine(" SUR, ")
            l_sbSqlstr.AppendLine(" JUR, ")
            l_sbSqlstr.AppendLine(" ZEIOFF, ")
            l_sbSqlstr.AppendLine(" LOT_IN_YMD, ")
            l_sbSqlstr.AppendLine(" BIKOU, ")
            l_sbSqlstr.AppendLine(" BIKOU2, ")
            l_sbSqlstr.AppendLine(" LOT_GENTANKA, ")
            l_sbSqlstr.AppendLine(" LOT_GENTANKA_JUR, ")
            l_sbSqlstr.AppendLine(" SELL_BY_YMD, ")
            l_sbSqlstr.AppendLine(" TRK_YMD, ")
            l_sbSqlstr.AppendLine(" MNT_YMD, ")
            l_sbSqlstr.AppendLine(" INPMAN ")
            l_sbSqlstr.AppendLine(") ")
            l_sbSqlstr.AppendLine("SELECT ")
            l_sbSqlstr.AppendLine(" D41.KAISYA_CD, ")
            ' SOUKO_CD is the caller's warehouse code for every generated row, whatever warehouse
            ' columns the header holds.
            l_sbSqlstr.AppendLine(" '" & Replace(PI_SoukoCd, "'", "''") & "' AS SOUKO_CD, ")
            l_sbSqlstr.AppendLine(" D42.HIN_CD, ")
            ' LOT_RENBAN is 0 and LOT_NO is empty, which matches the LOT_RENBAN = 0 filter on the
            ' body rows summed below.
            l_sbSqlstr.AppendLine(" 0 AS LOT_RENBAN, ")
            l_sbSqlstr.AppendLine(" '' AS LOT_NO, ")
            ' DEN_YMD and INOUT_YMD both take PI_InOutYmd.
            l_sbSqlstr.AppendLine(" '" & Replace(PI_InOutYmd, "'", "''") & "' AS DEN_YMD, ")
            l_sbSqlstr.AppendLine(" '" & Replace(PI_InOutYmd, "'", "''") & "' AS INOUT_YMD, ")
            ' DEN_BNR_CD is the first character of PI_DenkuCd. For example "12" gives '1', and an
            ' empty code gives ''.
            l_sbSqlstr.AppendLine(" '" & Replace(CStr(Left(PI_DenkuCd, 1)), "'", "''") & "' AS DEN_BNR_CD, ")
            l_sbSqlstr.AppendLine(" D41.DATA_NO, ")
            l_sbSqlstr.AppendLine(" '" & Replace(PI_DenkuCd, "'", "''") & "' AS DENKU_CD, ")
            ' Each sum is multiplied by both caller signs. For example, SUM(SUR) = 10 with
            ' PI_SurFugo = -1 and PI_ZaikFugo = 1 gives -10, and a 0 in either sign gives 0.
            l_sbSqlstr.AppendLine(" (SUM(D42.SUR) * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS SUR, ")
            l_sbSqlstr.AppendLine(" (SUM(D42.JUR) * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS JUR, ")
            ' ZEIOFF is summed from the recalculated per-row amount RECALC_ZEIOFF, not from the
            ' stored D42.ZEIOFF.
            l_sbSqlstr.AppendLine(" (SUM(D42.RECALC_ZEIOFF) * " & PI_SurFugo & " * " & PI_ZaikFugo & ") AS ZEIOFF, ")
            l_sbSqlstr.AppendLine(" '' AS LOT_IN_YMD, ")
            l_sbSqlstr.AppendLine(" '' AS BIKOU, ")
            l_sbSqlstr.AppendLine(" '' AS BIKOU2, ")
            l_sbSqlstr.AppendLine(" 0 AS LOT_GENTANKA, ")
            l_sbSqlstr.AppendLine(" 0 AS LOT_GENTANKA_JUR, ")
            l_sbSqlstr.AppendLine(" '' AS SELL_BY_YMD, ")
            ' TRK_YMD and MNT_YMD both take PI_MntYmd. INPMAN always takes the current
            ' FK01.gstrInpMan.
            l_sbSqlstr.AppendLine(" '" & Replace(PI_MntYmd, "'", "''") & "' AS TRK_YMD, ")
            l_sbSqlstr.AppendLine(" '" & Replace(PI_MntYmd, "'", "''") & "' AS MNT_YMD, ")
            l_sbSqlstr.AppendLine(" '" & Replace(FK01.gstrInpMan, "'", "''") & "' AS INPMAN ")
            l_sbSqlstr.AppendLine("FROM ")
            l_sbSqlstr.AppendLine(" D41_NYUSYU_HD AS D41 ")
            l_sbSqlstr.AppendLine(" INNER JOIN ( ")
            l_sbSqlstr.AppendLine("")
            ' This derived table prepares the body rows of this data number so the outer query can
            ' sum them per product.
            l_sbSqlstr.AppendLine("/* ↓ 端数処理前の税抜金額を再計算した入出庫ボディの結果セット ↓ */ ")
            l_sbSqlstr.AppendLine("SELECT")
            l_sbSqlstr.AppendLine(" D42.KAISYA_CD, D42.DATA_NO, D42.HIN_CD, D42.DENKU_CD, ")
            l_sbSqlstr.AppendLine(" D42.SUR, D42.JUR,  ")
            l_sbSqlstr.AppendLine(" (CASE ")
            ' When quantity or unit price is zero the stored ZEIOFF is kept. Otherwise the amount
            ' is SUR * TANKA. For example, SUR 3 and TANKA 33.5 give 100.5, whatever ZEIOFF holds.
            l_sbSqlstr.AppendLine("   WHEN ((D42.SUR = 0) OR (D42.TANKA = 0)) THEN D42.ZEIOFF ")
            l_sbSqlstr.AppendLine("   ELSE (D42.SUR * D42.TANKA) ")
            l_sbSqlstr.AppendLine("  END) AS RECALC_ZEIOFF ")
            l_sbSqlstr.AppendLine("FROM ")
            l_sbSqlstr.AppendLine(" D42_NYUSYU_BD AS D42 ")
            l_sbSqlstr.AppendLine("WHERE ")
            ' Rows with a blank or all-space HIN_CD are dropped, and lot-numbered rows (LOT_RENBAN
            ' other than 0) are excluded here as well.
            l_sbSqlstr.AppendLine(" RTRIM(D42.HIN_CD) <> '' AND ")
            l_sbSqlstr.AppendLine(" D42.LOT_RENBAN = 0 AND ")
            l_sbSqlstr.AppendLine(" D42.DATA_NO = " & PI_DataNo & " AND ")
            ' The same company and data-number filter is repeated in the outer WHERE. Filtering
            ' here keeps the derived table limited to the rows of one slip.
            l_sbSqlstr.AppendLine(" D42.KAISYA_CD = " & "'" & Replace(PI_KaisyaCd, "'", "''") & "' ")
            l_sbSqlstr.AppendLine("/* ↑ 端数処理前の税抜金額を再計算した入出庫ボディの結果セット ↑ */ ")
            l_sbSqlstr.AppendLine("")
            l_sbSqlstr.AppendLine(" ) AS D42 ON ")
            l_sbSqlstr.AppendLine("  (D41.KAISYA_CD = D42.KAISYA_CD AND ")
            l_sbSqlstr.AppendLine("   D41.DATA_NO = D42.DATA_NO) ")
            ' Body rows whose DENKU_CD has no C06_DENKU row, or whose HIN_CD has no M52_HIN row,
            ' drop out through these inner joins.
            l_sbSqlstr.AppendLine(" INNER JOIN C06_DENKU AS C06 ON ")
            l_sbSqlstr.AppendLine("  (D42.KAISYA_CD = C06.KAISYA_CD AND ")
            l_sbSqlstr.AppendLine("   D42.DENKU_CD = C06.DENKU_CD) ")
            l_sbSqlstr.AppendLine(" INNER JOIN M52_HIN AS M52 ON ")
            l_sbSqlstr.AppendLine("  (D42.KAISYA_CD = M52.KAISYA_CD AND ")
            l_sbSqlstr.AppendLine("   D42.HIN_CD = M52.HIN_CD) ")
            l_sbSqlstr.AppendLine("WHERE ")
            l_sbSqlstr.AppendLine(" D41.DATA_NO = " & PI_DataNo & " AND ")
            ' Rows whose slip code has a zero quantity sign or zero stock sign are skipped. The
            ' multipliers applied above still come from the parameters, not from these columns.
            l_sbSqlstr.AppendLine(" C06.SUR_FUGO <> 0 AND ")
            l_sbSqlstr.AppendLine(" C06.ZAIK_FUGO <> 0 AND ")
            ' Only products with ZAIKO_YOUHI = 1 in M52_HIN produce ledger rows.
            l_sbSqlstr.AppendLine(" M52.ZAIKO_YOUHI = " & 1 & " AND ")
            l_sbSqlstr.AppendLine(" D41.KAISYA_CD = " & "'" & Replace(PI_KaisyaCd, "'", "''") & "' ")
            ' Grouping also uses C06.SUR_FUGO and ZAIK_FUGO, so body rows of one product under
            ' slip codes with different signs form separate groups. Each such group yields its own
            ' row with the same HIN_CD.
            l_sbSqlstr.AppendLine("GROUP BY ")
            l_sbSqlstr.AppendLine(" D41.KAISYA_CD, ")
            l_sbSqlstr.AppendLine(" D42.HIN_CD, ")
            l_sbSqlstr.AppendLine(" D41.DATA_NO, ")
            l_sbSqlstr.AppendLine(" C06.SUR_FUGO, C06.ZAIK_FUGO ")

            ' If no body row passes the filters, the SELECT yields nothing and no ledger row is
            ' added.
            emErr = m_Com01.RunSql(l_sbSqlstr.ToString(), 0)
            ' The messages below name this part as 通常商品分, the non-lot rows, and include the data
            ' number.
            If emErr = Com01Def.Com01Err.PrKeyErr Then
                PO_ErrMsg = "他端末もしくは自端末で同じ主キーをもつデータが登録されたため登録できませんでした。" + vbCrLf +
                            "(倉庫商品累計(通常商品分)　入出庫データNo[" & CStr(PI_DataNo) & "])"
                Exit Function
            ElseIf emErr = Com01Def.Com01Err.LockErr Then
                PO_ErrMsg = "他端末もしくは自端末で処理中のため、追加処理ができませんでした。" + vbCrLf +
                            "(倉庫商品累計(通常商品分)　入出庫データNo[" & CStr(PI_DataNo) & "])"
                Exit Function
            ElseIf emErr <> Com01Def.Com01Err.Ok Then
                PO_ErrMsg = "倉庫商品累計の追加に失敗しました。" + vbCrLf +
                            "(倉庫商品累計(通常商品分)　入出庫データNo[" & CStr(PI_DataNo) & "])"
                Exit Function
            End If

            ' 0 is returned only after RunSql returned Ok.
            Insert_R31_SOUKO_HIN_Normal = 0
        Catch Ex As Exception
            ' Same exception path as the other functions: the message gets the exception text,
            ' type and method name, and the result stays -255.
            Dim st As StackFrame = New StackTrace().GetFrame(0)
            PO_ErrMsg = Ex.Message & ControlChars.CrLf & ControlChars.CrLf & st.GetMethod().ReflectedType.ToString & ControlChars.CrLf & st.GetMethod().Name
        End Try

    End Function

#End Region

End Class

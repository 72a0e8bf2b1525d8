' Holds the data types and table helpers for one kind of in/out slip: search conditions, a header
' with its list of detail rows, and the update kind that marks each row. The header owns its
' detail list, and Clone gives the copy a list of its own. Three helpers read or rewrite
' R31_SOUKO_HIN rows limited to DEN_BNR_CD '7' and DENKU_CD '711'. Each helper builds SQL text
' with single quotes doubled in string values and runs it through m_Com01. Each returns 0 on
' success, or -255 with PO_ErrMsg filled.
Option Strict Off
Option Explicit On

Imports System.Data.SqlTypes
Imports System.Text
Imports FarPoint.CalcEngine
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class CLS_D41_Nsk

#Region "クラス定数定義"

    '------------------------------------------------------------------------
    '   内部変数
    '------------------------------------------------------------------------
    Private Structure typDenkuFugo
        Dim Sur As Integer
        Dim Zaik As Integer
    End Structure

    ' 品名マスタ未登録時の区分の既定値(MakeSqlReadのISNULL)
    Private Const C_DEFAULT_DAMY_0 As Integer = 0

#End Region

#Region "VRID定数定義"

#End Region

    '////////////////////////////////////////////////////////////////////////////////////////
    '
    '   定義(enum,const)
    '
    '////////////////////////////////////////////////////////////////////////////////////////

#Region "enum定義"

    '更新種別
    Public Enum enmKouSiji
        ''' <summary>
        ''' Update kind for a header or detail row. Both Initialize methods set Skip (0), so a fresh
        ''' row stays unchanged until a caller marks it Add, Upd or Del.
        ''' </summary>
        Del = -1
        Skip = 0    '無変更
        Add = 1
        Upd = 2
    End Enum

#End Region

#Region "structure 内の定数定義"

#End Region

#Region "戻り構造体定義"

#End Region

#Region "検索条件構造体定義"

    '検索条件構造体
    Public Structure gtypSearch
        ''' <summary>
        ''' The _Fr/_To pairs give lower and upper bounds. Initialize resets the numeric bounds to 0
        ''' and every string to empty.
        ''' </summary>
        Dim DataNo_Fr As Integer
        Dim DataNo_To As Integer
        Dim DenNo_Fr As String
        Dim DenNo_To As String
        Dim DenkuCd As String
        Dim NyuSoukoCd As String
        Dim SyuSoukoCd As String
        Dim TanCd As String
        Dim DenYmd_Fr As String
        Dim DenYmd_To As String
        Dim Inpman As String
        Dim OrderBy As String
        ''' <summary>
        ''' String fields of a newly declared structure are Nothing, so call Initialize first if
        ''' later code compares or joins them as empty strings.
        ''' </summary>
        Sub Initialize()
            DataNo_Fr = 0
            DataNo_To = 0
            DenNo_Fr = ""
            DenNo_To = ""
            DenkuCd = ""
            NyuSoukoCd = ""
            SyuSoukoCd = ""
            TanCd = ""
            DenYmd_Fr = ""
            DenYmd_To = ""
            Inpman = ""
            OrderBy = ""
        End Sub
    End Structure

#End Region

#Region "シートアイテム構造体定義"

    '単位
    Public Structure gtypNskHd
        '-------------------------------
        '　ヘッダー
        '-------------------------------
        Dim KAISYA_CD As String
        Dim DATA_NO As Integer
        Dim SETL_YMD As String
        Dim MON_SIMYMD As String
        Dim DEN_YMD As String
        Dim OUT_YMD As String
        Dim IN_YMD As String
        Dim DEN_NO As Integer
        Dim DENKU_CD As String
        Dim NYUSOUKO_CD As String
        Dim SYUSOUKO_CD As String
        Dim IDOSOUKO_CD As String
        Dim TAN_CD As String
        Dim BUKA_CD As String
        Dim JIGYOU_CD As String
        Dim TEKI_CD As String
        Dim TEKI_NM1 As String
        Dim TEKI_NM2 As String
        Dim SYOUNIN As Integer
        Dim CHECK_FL As Integer
        Dim DENH_FL As Integer
        Dim IMPORT_FL As Integer
        Dim TRK_YMD As String
        Dim MNT_YMD As String
        Dim CHG_YMD As String
        Dim INPMAN As String
        ''' <summary>
        ''' Initialize sets this to -1, unlike the other integer header fields, which start at 0.
        ''' </summary>
        Dim CNTER As Integer

        '明細構造体
        Dim Bd As List(Of CLS_D41_Nsk.gtypNskBd)

        '-------------------------------
        '　システム内制御データ
        '-------------------------------
        '更新種別
        Dim KousinSiji As enmKouSiji

        '-------------------------------
        '　マスター名称
        '-------------------------------
        Dim DENKU_RM As String          '伝区名称"
        Dim NYUSOUKO_RM As String
        ''' <summary>
        ''' Sits beside NYUSOUKO_RM and NYUSOUKO_MAIL and is kept apart from the header's own
        ''' JIGYOU_CD. SYUSOUKO_JIGYOU_CD does the same for the outgoing warehouse.
        ''' </summary>
        Dim NYUSOUKO_JIGYOU_CD As String    '入庫倉庫事業コード
        Dim NYUSOUKO_MAIL As String
        Dim SYUSOUKO_RM As String
        Dim SYUSOUKO_JIGYOU_CD As String    '出庫倉庫事業コード
        Dim SYUSOUKO_MAIL As String
        Dim IDOSOUKO_RM As String
        Dim TAN_RM As String
        Dim JIGYOU_RM As String
        Dim INPMAN_RM As String

        '-------------------------------
        '　その他
        '-------------------------------
        '画面表示時の明細の最大行番号
        Dim Max_MEI_SEQ As Integer

        ''' <summary>
        ''' Call this before Bd is used. On a newly declared structure Bd is Nothing, and Clone
        ''' reads Bd.Count, which would throw on Nothing.
        ''' </summary>
        Sub Initialize()
            '-------------------------------
            '　ヘッダー
            '-------------------------------
            KAISYA_CD = ""
            DATA_NO = 0
            SETL_YMD = ""
            MON_SIMYMD = ""
            DEN_YMD = ""
            OUT_YMD = ""
            IN_YMD = ""
            DEN_NO = 0
            DENKU_CD = ""
            NYUSOUKO_CD = ""
            SYUSOUKO_CD = ""
            IDOSOUKO_CD = ""
            TAN_CD = ""
            BUKA_CD = ""
            JIGYOU_CD = ""
            TEKI_CD = ""
            TEKI_NM1 = ""
            TEKI_NM2 = ""
            SYOUNIN = 0
            CHECK_FL = 0
            DENH_FL = 0
            IMPORT_FL = 0
            TRK_YMD = ""
            MNT_YMD = ""
            CHG_YMD = ""
            INPMAN = ""
            ' The counter starts at -1, as it does in the detail structure's Initialize.
            CNTER = -1

            '明細初期化
            Bd = New List(Of CLS_D41_Nsk.gtypNskBd)
            Bd.Clear()

            '-------------------------------
            '　システム内制御データ
            '-------------------------------
            '更新種別
            KousinSiji = CLS_D41_Nsk.enmKouSiji.Skip

            '-------------------------------
            '　マスター名称
            '-------------------------------
            DENKU_RM = ""
            NYUSOUKO_RM = ""
            NYUSOUKO_JIGYOU_CD = ""
            NYUSOUKO_MAIL = ""
            SYUSOUKO_RM = ""
            SYUSOUKO_JIGYOU_CD = ""
            SYUSOUKO_MAIL = ""
            IDOSOUKO_RM = ""
            TAN_RM = ""
            JIGYOU_RM = ""
            INPMAN_RM = ""

            '-------------------------------
            '　その他
            '-------------------------------
            '明細の最大行番号
            Max_MEI_SEQ = 0
        End Sub

        ''' <summary>
        ''' Returns a copy whose detail list is separate from this one. MemberwiseClone copies the
        ''' value fields and string references, but it would leave both copies pointing at the same
        ''' List.
        ''' </summary>
        Public Function Clone() As CLS_D41_Nsk.gtypNskHd

            'ＭｅｍｂｅｒｗｉｓｅＣｌｏｎｅはオブジェクト型のフィールドは元オブジェクトとClone先でメモリー共有する為
            '完全なクローンにするには、オブジェクト型（とくに入れ子になっていれば全ての入れ子内の）フィールドは、
            'Ｃｌｏｎｅメソッドにて複製する必要がある。
            Dim w_Clone As gtypNskHd = Me.MemberwiseClone

            ' Two new lists are filled, each with its own clone of every detail. One list stays
            ' with this instance and the other goes to the copy, so neither shares a List object
            ' with the other.
            Dim w_DtlN As New List(Of CLS_D41_Nsk.gtypNskBd)
            Dim w_DtlO As New List(Of CLS_D41_Nsk.gtypNskBd)
            For ii As Integer = 0 To Bd.Count - 1
                w_DtlN.Add(Bd.Item(ii).Clone)
                w_DtlO.Add(Bd.Item(ii).Clone)
            Next
            ' The source's own Bd is swapped for a new list too, so any other holder of the old
            ' list no longer shares it with this instance. If Clone is called on an item read
            ' through a List indexer, the swap only affects that temporary copy.
            Bd = w_DtlN
            ' After this line, adding or removing a detail on either header leaves the other
            ' header's details unchanged.
            w_Clone.Bd = w_DtlO

            Return w_Clone

        End Function

    End Structure

    '単位
    Public Structure gtypNskBd
        Dim DelChk As Boolean
        Dim MEI_SEQ As Integer
        ''' <summary>
        ''' Per the comment, the line number counted within one item.
        ''' </summary>
        Dim LINE_NO As Integer  '品目単位行番号
        Dim DENKU_CD As String  '伝区コード
        Dim JDATA_NO As Integer
        Dim JYU_NO As String
        Dim JMEI_SEQ As Integer
        Dim JLINE_NO As Integer
        Dim HIN_CD As String
        Dim LOT_RENBAN As Integer
        Dim LOT_NO As String
        Dim SELL_BY_YMD As String
        Dim HIN_NM1 As String
        Dim KIKAKU As String
        Dim HIN_SYU_CD As String
        Dim BIKOU As String
        Dim BIKOU2 As String
        Dim KAZEI_CD As String
        ''' <summary>
        ''' Initialize sets parSur as the default price basis.
        ''' </summary>
        Dim TANKA_FL As FKDef.genmTankaFl
        Dim IRI_SUR As Decimal
        Dim CASE_SUR As Decimal
        Dim TANI_JUR As Decimal
        Dim SUR As Decimal
        Dim TANI_NM As String
        Dim JUR As Decimal
        Dim TANKA As Decimal
        Dim TANKA_JUR As Decimal
        Dim KIN As Decimal
        Dim ZEIOFF As Decimal
        Dim ZEI As Decimal
        Dim CHECK_MK As Integer
        Dim TRK_YMD As String
        Dim MNT_YMD As String
        Dim CHG_YMD As String
        Dim INPMAN As String
        Dim CNTER As Integer

        ''' <summary>
        ''' These three counts of linked sales, in/out and production records start at 0 in
        ''' Initialize.
        ''' </summary>
        Dim LotUriCnt As Integer '紐付き売上明細データ数
        Dim LotNskCnt As Integer '紐付き入出庫商品明細データ数
        Dim LotPrdCnt As Integer '紐付き生産データ数

        Dim LOT_IN_YMD As String

        Dim KousinSiji As CLS_D41_Nsk.enmKouSiji '更新種別
        '値セットor初期値セット項目（HIN_SYU_CDマスター検索による名称とか）
        Dim DENKU_RM As String          '伝区名称"
        Dim HIN_SYU_RM As String
        ''' <summary>
        ''' Initialize assigns the literal 0 here instead of a named member. Option Strict Off lets
        ''' the integer convert implicitly to the enum.
        ''' </summary>
        Dim HIN_SYU_BNR As FKDef.genmHinSyuBnr
        Dim Hin_JIGYOU_CD As String    '事業コード
        Dim Hin_LOT_FL As FKDef.genmLotFl
        Dim Hin_HGEN_TNK_NUKI As Decimal
        Dim Hin_ZAIKO_TNK_NUKI As Decimal
        Dim Hin_TANI_JUR As Decimal
        Dim Hin_JUR_TANI_NM As String
        Dim Hin_HIRI_SUR As Decimal

        Dim Hin_ZAIKO_YOUHI As FKDef.genmZaikoYouhi
        Dim Hin_GENKA_HOU As FKDef.genmGenkaHou
        Dim Hin_TANA_HOU As FKDef.genmTanaHou
        Dim Hin_KNG_HSU_FL As FKDef.genmKngHsuFl

        ''' <summary>
        ''' Four cost unit prices held side by side, all reset to 0 by Initialize.
        ''' </summary>
        Dim GenTnk_Standard As Decimal
        Dim GenTnk_LastSir As Decimal
        Dim GenTnk_SoukoAvg As Decimal
        Dim GenTnk_Zaiko As Decimal

        ''' <summary>
        ''' Resets every field. Strings become empty and numbers 0, CNTER becomes -1, KousinSiji
        ''' becomes Skip, and each FKDef enum gets the fixed member listed below.
        ''' </summary>
        Sub Initialize()
            DelChk = False
            MEI_SEQ = 0
            LINE_NO = 0
            DENKU_CD = ""
            JDATA_NO = 0
            JYU_NO = ""
            JMEI_SEQ = 0
            JLINE_NO = 0
            HIN_CD = ""
            LOT_RENBAN = 0
            LOT_NO = ""
            SELL_BY_YMD = ""
            HIN_NM1 = ""
            KIKAKU = ""
            HIN_SYU_CD = ""
            BIKOU = ""
            BIKOU2 = ""
            KAZEI_CD = ""
            TANKA_FL = FKDef.genmTankaFl.parSur
            IRI_SUR = 0
            CASE_SUR = 0
            TANI_JUR = 0
            SUR = 0
            TANI_NM = ""
            JUR = 0
            TANKA = 0
            TANKA_JUR = 0
            KIN = 0
            ZEIOFF = 0
            ZEI = 0
            CHECK_MK = 0
            TRK_YMD = ""
            MNT_YMD = ""
            CHG_YMD = ""
            INPMAN = ""
            CNTER = -1
            LotUriCnt = 0
            LotNskCnt = 0
            LotPrdCnt = 0
            LOT_IN_YMD = ""
            KousinSiji = CLS_D41_Nsk.enmKouSiji.Skip
            DENKU_RM = ""
            HIN_SYU_RM = ""
            HIN_SYU_BNR = 0
            Hin_JIGYOU_CD = ""
            Hin_LOT_FL = FKDef.genmLotFl.Normal
            Hin_HGEN_TNK_NUKI = 0
            Hin_ZAIKO_TNK_NUKI = 0
            Hin_TANI_JUR = 0
            Hin_JUR_TANI_NM = ""
            Hin_HIRI_SUR = 0
            Hin_ZAIKO_YOUHI = FKDef.genmZaikoYouhi.NotNeed
            Hin_GENKA_HOU = FKDef.genmGenkaHou.StandardCost
            Hin_TANA_HOU = FKDef.genmTanaHou.StandardCost
            Hin_KNG_HSU_FL = FKDef.genmKngHsuFl.Down
            GenTnk_Standard = 0
            GenTnk_LastSir = 0
            GenTnk_SoukoAvg = 0
            GenTnk_Zaiko = 0
        End Sub

        ''' <summary>
        ''' A plain MemberwiseClone is enough here. Every field is a value type, an enum or a
        ''' string, so the copy holds no List or other mutable object shared with the source.
        ''' </summary>
        Public Function Clone() As CLS_D41_Nsk.gtypNskBd
            Return Me.MemberwiseClone()
        End Function

    End Structure

#End Region

    '========================================================================================
    ' 機　能: ロット連番を求める
    ' 引　数: 
    ' 　　　: 
    ' 戻り値: なし
    ' 機　能: 
    ' 備　考: 
    '========================================================================================
    Public Function Get_R31_SOUKO_HIN_JurGentanka(ByVal PI_KaisyaCd As String, ByVal PI_SoukoCd As String, ByVal PI_HinCd As String, ByVal PI_LotNo As String, ByVal PI_DenkuCd As String,
                                                  ByRef PO_LotRenban As Integer, ByRef PO_ErrMsg As String) As Integer

        ' The return value stays -255 unless the end of the Try block is reached. A 0 means the
        ' query ran, whether or not a row matched.
        Get_R31_SOUKO_HIN_JurGentanka = -255

        Dim w_sql As New StringBuilder
        Dim w_ds As DataSet = Nothing

        Try
            '初期化
            PO_ErrMsg = ""
            w_sql.Length = 0

            ' Reads the '711' rows for this warehouse, item and lot number, sorted by LOT_RENBAN
            ' ascending, so the first row holds the smallest serial.
            w_sql.AppendLine("SELECT ")
            w_sql.AppendLine(" LOT_RENBAN , ")
            w_sql.AppendLine(" LOT_GENTANKA_JUR ")
            w_sql.AppendLine("FROM ")
            w_sql.AppendLine(" R31_SOUKO_HIN ")
            w_sql.AppendLine("WHERE ")
            ' Each single quote is doubled so the value stays inside its SQL literal. For example,
            ' A'B is written as 'A''B'.
            w_sql.AppendLine(" SOUKO_CD = '" & Replace(PI_SoukoCd, "'", "''") & "' AND ")
            w_sql.AppendLine(" HIN_CD = '" & Replace(PI_HinCd, "'", "''") & "' AND ")
            w_sql.AppendLine(" LOT_NO = '" & Replace(PI_LotNo, "'", "''") & "' AND ")
            w_sql.AppendLine(" DEN_BNR_CD = '7' AND ")
            w_sql.AppendLine(" DENKU_CD = '711' AND ")  '流用在庫
            w_sql.AppendLine(" KAISYA_CD = '" & Replace(PI_KaisyaCd, "'", "''") & "' ")
            w_sql.AppendLine("ORDER BY ")
            w_sql.AppendLine(" LOT_RENBAN ASC")

            w_ds = New DataSet
            ' ExecuteAdapter fills w_ds, and the result code picks the branch. On Ok the first
            ' row's LOT_RENBAN is taken, so rows with serials 3 and 5 give 3.
            Select Case m_Com01.ExecuteAdapter(w_sql.ToString, w_ds, "")
                Case Com01Def.Com01Err.Ok
                    PO_LotRenban = CInt(w_ds.Tables(0).Rows(0)("LOT_RENBAN"))
                ' Inv means nothing matched. The serial becomes 0 and the call still returns 0.
                Case Com01Def.Com01Err.Inv
                    '対象なし
                    PO_LotRenban = 0
                ' Any other result leaves the return value at -255 and PO_LotRenban as the caller
                ' passed it.
                Case Else
                    PO_ErrMsg = "倉庫商品累計データの読み込みに失敗しました。"
                    Exit Function
            End Select

            Get_R31_SOUKO_HIN_JurGentanka = 0

        Catch ex As Exception
            ' GetFrame(0) of a new StackTrace is this method, so the message adds its declaring
            ' type and name after the exception text. The return value stays -255.
            Dim w_frame As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                        w_frame.GetMethod.ReflectedType.ToString & vbCrLf &
                        w_frame.GetMethod.Name
        End Try

    End Function

    '========================================================================================
    ' 機　能: 倉庫商品累計データ更新（ロット入庫商品）
    ' 引　数: 
    ' 　　　: 
    ' 戻り値: なし
    ' 機　能: 
    ' 備　考: 
    '========================================================================================
    Private Function Update_R31_SOUKO_HIN_LotNyuuko(ByVal PI_KaisyaCd As String, ByVal PI_DataNo As Integer, ByVal PI_SoukoCd As String, ByVal PI_HinCd As String, ByVal PI_LotRenban As Integer,
                                                     ByVal PI_JurLotRenban As Integer, ByVal PI_InYmd As String, ByVal PI_DenkuCd As String,
                                                     ByVal PI_MntYmd As String, ByVal PI_InpMan As String, ByRef PO_ErrMsg As String) As Integer

        ' Sets LOT_GENTANKA_JUR on one R31 row, the row picked by data number, warehouse, item,
        ' LOT_RENBAN and DEN_YMD. It also stamps MNT_YMD and INPMAN and increments CNTER.
        Update_R31_SOUKO_HIN_LotNyuuko = -255

        Dim w_rtn As Com01Def.Com01Err
        Dim w_sql As New StringBuilder

        Try
            PO_ErrMsg = ""
            w_sql.Length = 0

            w_sql.AppendLine("UPDATE R31_SOUKO_HIN SET")
            ' The subquery reads the value from the '711' row whose serial is PI_JurLotRenban. TOP
            ' 1 keeps a single value when several rows share that serial. If no row matches, the
            ' subquery yields NULL and the column is set to NULL.
            w_sql.AppendLine(" LOT_GENTANKA_JUR = ( ")
            w_sql.AppendLine("  SELECT TOP 1 ")
            w_sql.AppendLine("   LOT_GENTANKA_JUR ")
            w_sql.AppendLine("  FROM R31_SOUKO_HIN ")
            w_sql.AppendLine("  WHERE ")
            w_sql.AppendLine("   SOUKO_CD = '" & Replace(PI_SoukoCd, "'", "''") & "' AND ")
            w_sql.AppendLine("   HIN_CD = '" & Replace(PI_HinCd, "'", "''") & "' AND ")
            ' Integer arguments go into the SQL as bare digits, with no quotes.
            w_sql.AppendLine("   LOT_RENBAN = " & PI_JurLotRenban & " AND ")
            w_sql.AppendLine("   DEN_BNR_CD = '7' AND ")
            w_sql.AppendLine("   DENKU_CD = '711' AND ")  '流用在庫
            w_sql.AppendLine("   KAISYA_CD = '" & Replace(PI_KaisyaCd, "'", "''") & "' ")
            w_sql.AppendLine("  ORDER BY LOT_RENBAN ) , ")
            w_sql.AppendLine(" MNT_YMD = '" & Replace(PI_MntYmd, "'", "''") & "' , ")
            w_sql.AppendLine(" INPMAN = '" & Replace(PI_InpMan, "'", "''") & "' , ")
            ' Each run adds one to the row counter, so a CNTER of 4 becomes 5.
            w_sql.AppendLine(" CNTER = (CNTER + 1)  ")

            w_sql.AppendLine("WHERE ")
            w_sql.AppendLine(" DATA_NO = " & PI_DataNo & " AND ")
            w_sql.AppendLine(" SOUKO_CD = '" & Replace(PI_SoukoCd, "'", "''") & "' AND ")
            w_sql.AppendLine(" HIN_CD = '" & Replace(PI_HinCd, "'", "''") & "' AND ")
            w_sql.AppendLine(" LOT_RENBAN = " & PI_LotRenban & " AND ")
            ' The row's slip date must equal PI_InYmd exactly as text, or the WHERE clause matches
            ' nothing.
            w_sql.AppendLine(" DEN_YMD = '" & Replace(PI_InYmd, "'", "''") & "' AND ")
            w_sql.AppendLine(" DEN_BNR_CD = '7' AND ")
            w_sql.AppendLine(" DENKU_CD = '711' AND ")  '流用在庫
            w_sql.AppendLine(" KAISYA_CD = '" & Replace(PI_KaisyaCd, "'", "''") & "' ")

            ' RunSql's result code alone decides the outcome. Each error branch leaves the return
            ' value at -255 and puts the data number in the message.
            w_rtn = m_Com01.RunSql(w_sql.ToString, 0)
            Select Case w_rtn
                Case Com01Def.Com01Err.Ok
                    'スルー

                Case Com01Def.Com01Err.PrKeyErr
                    ' The key-error message quotes PI_DataNo so the caller can see which slip
                    ' failed.
                    PO_ErrMsg = "他端末もしくは自端末で同じ主キーをもつデータが登録されたため更新できませんでした。" & vbCrLf &
                                "(倉庫商品累計更新(ロット入庫商品分)　入出庫データNo[" & PI_DataNo & "])"
                    Exit Function

                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、更新処理ができませんでした。" & vbCrLf &
                                "(倉庫商品累計更新(ロット入庫商品分)　入出庫データNo[" & PI_DataNo & "])"
                    Exit Function

                Case Else
                    PO_ErrMsg = "倉庫商品累計の更新に失敗しました。" & vbCrLf &
                                "(倉庫商品累計更新(ロット入庫商品分)　入出庫データNo[" & PI_DataNo & "])"
                    Exit Function

            End Select

            ' Reached only after an Ok result from RunSql.
            Update_R31_SOUKO_HIN_LotNyuuko = 0

        Catch ex As Exception
            Dim w_frame As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                        w_frame.GetMethod.ReflectedType.ToString & vbCrLf &
                        w_frame.GetMethod.Name
        End Try

    End Function

    '========================================================================================
    ' 機能: 倉庫商品累計更新(ロット入庫商品分): ロット情報一括更新
    ' 
    ' 引数: 
    ' 　　　: 
    ' 戻値: なし
    ' 機能: 
    ' 備考: 
    '========================================================================================
    Private Function Update_R31_SOUKO_HIN_LotNyuuko_Ikkatu(ByVal PI_KaisyaCd As String, ByVal PI_SoukoCd As String, ByVal PI_HinCd As String, ByVal PI_LotNo As String, ByVal PI_LotRenban As Integer,
                                                     ByVal PI_DenkuCd As String, ByVal PI_MntYmd As String, ByVal PI_InpMan As String, ByRef PO_ErrMsg As String) As Integer

        ' Bulk variant. It copies LOT_GENTANKA_JUR from the '711' row with serial PI_LotRenban to
        ' every other '711' row with the same warehouse, item and lot number. For a lot with
        ' serials 1, 2 and 3 and PI_LotRenban 1, rows 2 and 3 take row 1's value.
        Update_R31_SOUKO_HIN_LotNyuuko_Ikkatu = -255

        Dim w_rtn As Com01Def.Com01Err
        Dim w_sql As New StringBuilder

        Try
            PO_ErrMsg = ""
            w_sql.Length = 0

            w_sql.AppendLine("UPDATE R31_SOUKO_HIN SET")
            w_sql.AppendLine(" LOT_GENTANKA_JUR = ( ")
            w_sql.AppendLine("  SELECT TOP 1 ")
            w_sql.AppendLine("   LOT_GENTANKA_JUR ")
            w_sql.AppendLine("  FROM R31_SOUKO_HIN ")
            w_sql.AppendLine("  WHERE ")
            w_sql.AppendLine("   SOUKO_CD = '" & Replace(PI_SoukoCd, "'", "''") & "' AND ")
            w_sql.AppendLine("   HIN_CD = '" & Replace(PI_HinCd, "'", "''") & "' AND ")
            ' Unlike the single-row version, the source row is also matched on LOT_NO.
            w_sql.AppendLine("   LOT_NO = '" & Replace(PI_LotNo, "'", "''") & "' AND ")
            w_sql.AppendLine("   LOT_RENBAN = " & PI_LotRenban & " AND ")
            w_sql.AppendLine("   DEN_BNR_CD = '7' AND ")
            w_sql.AppendLine("   DENKU_CD = '711' AND ")  '流用在庫
            w_sql.AppendLine("   KAISYA_CD = '" & Replace(PI_KaisyaCd, "'", "''") & "' ")
            w_sql.AppendLine("  ORDER BY LOT_RENBAN ) , ")
            w_sql.AppendLine(" MNT_YMD = '" & Replace(PI_MntYmd, "'", "''") & "' , ")
            w_sql.AppendLine(" INPMAN = '" & Replace(PI_InpMan, "'", "''") & "' , ")
            w_sql.AppendLine(" CNTER = (CNTER + 1)  ")

            w_sql.AppendLine("WHERE ")
            w_sql.AppendLine(" SOUKO_CD = '" & Replace(PI_SoukoCd, "'", "''") & "' AND ")
            w_sql.AppendLine(" HIN_CD = '" & Replace(PI_HinCd, "'", "''") & "' AND ")
            w_sql.AppendLine(" LOT_NO = '" & Replace(PI_LotNo, "'", "''") & "' AND ")
            ' The <> keeps the source row out of the update, so its value is not rewritten and its
            ' CNTER does not change.
            w_sql.AppendLine(" LOT_RENBAN <> " & PI_LotRenban & " AND ")
            w_sql.AppendLine(" DEN_BNR_CD = '7' AND ")
            w_sql.AppendLine(" DENKU_CD = '711' AND ")  '流用在庫
            w_sql.AppendLine(" KAISYA_CD = '" & Replace(PI_KaisyaCd, "'", "''") & "' ")

            w_rtn = m_Com01.RunSql(w_sql.ToString, 0)
            Select Case w_rtn
                Case Com01Def.Com01Err.Ok
                    'スルー

                Case Com01Def.Com01Err.PrKeyErr
                    ' These messages quote the lot number rather than a data number, because this
                    ' update spans every row of the lot.
                    PO_ErrMsg = "他端末もしくは自端末で同じ主キーをもつデータが登録されたため更新できませんでした。" & vbCrLf &
                                "(倉庫商品累計更新_初回入庫伝票修正(ロット入庫商品分)　ﾛｯﾄNo[" & PI_LotNo & "])"
                    Exit Function

                Case Com01Def.Com01Err.LockErr
                    PO_ErrMsg = "他端末もしくは自端末で処理中のため、更新処理ができませんでした。" & vbCrLf &
                                "(倉庫商品累計更新_初回入庫伝票修正時(ロット入庫商品分)　ﾛｯﾄNo[" & PI_LotNo & "])"
                    Exit Function

                Case Else
                    PO_ErrMsg = "倉庫商品累計の更新に失敗しました。" & vbCrLf &
                                "(倉庫商品累計更新_初回入庫伝票修正時(ロット入庫商品分)　ﾛｯﾄNo[" & PI_LotNo & "])"
                    Exit Function

            End Select

            ' Reached only after an Ok result from RunSql.
            Update_R31_SOUKO_HIN_LotNyuuko_Ikkatu = 0

        Catch ex As Exception
            Dim w_frame As StackFrame = (New StackTrace).GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                        w_frame.GetMethod.ReflectedType.ToString & vbCrLf &
                        w_frame.GetMethod.Name
        End Try

    End Function

End Class

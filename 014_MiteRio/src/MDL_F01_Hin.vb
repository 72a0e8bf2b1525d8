Imports System.IO

''' <summary>
''' Lists, flags and counters are module-level and shared by every call, so two imports must not run
''' at the same time.
''' </summary>
Module MDL_F01_Hin

  ''' <summary>
  ''' Member order is relied on. CheckDataLine and SetListHinItem use the ranges HIN_BNR_CD1 To
  ''' HIN_BNR_CD6, HIN_KBN1 To HIN_KBN5 and HGEN_TNK_NUKI To URI_JUR_TNK4_KOMI. A member added
  ''' inside one of these ranges is handled as part of that range, and the numeric range's Case Else
  ''' labels its last slot as URI_JUR_TNK4_KOMI.
  ''' </summary>
  Private Enum MyId
    ''' <summary>
    ''' Members take the values 0, 1, 2 and so on in declaration order, so HIN_CD is 0 and SIYO_KBN
    ''' is 76. These numbers are what m_arrID holds for each file column and what SetListHinItem
    ''' stores in each list item's Tag, so renumbering changes what a stored id means.
    ''' </summary>
    HIN_CD
    HIN_KM
    HIN_NM
    HIN_NM2
    HIN_RM
    JIGYOU_CD
    SOUKO_CD
    LOT_FL
    JUR_HISSU_FL
    ''' <summary>
    ''' HIN_BNR_CD1 is 9 and HIN_BNR_CD6 is 14. Column n of this block is checked only against the
    ''' list that GetMasterList_NeedAlways loaded with level "n", and SetListHinItem takes the label
    ''' digit from the offset from HIN_BNR_CD1.
    ''' </summary>
    HIN_BNR_CD1
    HIN_BNR_CD2
    HIN_BNR_CD3
    HIN_BNR_CD4
    HIN_BNR_CD5
    HIN_BNR_CD6
    ''' <summary>
    ''' SYOKEIHI_FL feeds the debit-account block after CheckDataLine's loop. With value 0, or when
    ''' the accrual option is not Ari, the nine BUGYO, YAYOI and DAIJIN fields that follow are
    ''' blanked, whatever the file held.
    ''' </summary>
    SYOKEIHI_FL
    BUGYO_KARI_KMK
    BUGYO_KARI_HJO_FL
    BUGYO_KARI_HJO
    YAYOI_KARI_KMK
    YAYOI_KARI_HJO_FL
    YAYOI_KARI_HJO
    DAIJIN_KARI_KMK
    DAIJIN_KARI_HJO_FL
    DAIJIN_KARI_HJO
    ZAIKO_YOUHI
    KAKERITU_YOUHI
    ''' <summary>
    ''' HIN_KBN1 is 27 and HIN_KBN5 is 31. SetListHinItem numbers their labels 1 to 5 from this
    ''' offset.
    ''' </summary>
    HIN_KBN1
    HIN_KBN2
    HIN_KBN3
    HIN_KBN4
    HIN_KBN5
    KAZEI_URICD
    KAZEI_SIRCD
    TANA_HOU
    GENKA_HOU
    ''' <summary>
    ''' HGEN_TNK_NUKI is 36 and URI_JUR_TNK4_KOMI is 63, so the price range covers 28 members. Each
    ''' is parsed as a Decimal between 0 and 999999999.
    ''' </summary>
    HGEN_TNK_NUKI
    HSIR_TNK_NUKI
    HSIR_TNK_KOMI
    HURI_TNK_NUKI
    HURI_TNK_KOMI
    URI_TNK1_NUKI
    URI_TNK1_KOMI
    URI_TNK2_NUKI
    URI_TNK2_KOMI
    URI_TNK3_NUKI
    URI_TNK3_KOMI
    URI_TNK4_NUKI
    URI_TNK4_KOMI
    ZAIKO_TNK_NUKI
    HGEN_CASE_TNK_NUKI
    HURI_CASE_TNK_NUKI
    HURI_CASE_TNK_KOMI
    HGEN_JUR_TNK_NUKI
    HURI_JUR_TNK_NUKI
    HURI_JUR_TNK_KOMI
    URI_JUR_TNK1_NUKI
    URI_JUR_TNK1_KOMI
    URI_JUR_TNK2_NUKI
    URI_JUR_TNK2_KOMI
    URI_JUR_TNK3_NUKI
    URI_JUR_TNK3_KOMI
    URI_JUR_TNK4_NUKI
    URI_JUR_TNK4_KOMI
    ''' <summary>
    ''' TANI_NM and the members after it each have their own Case, outside the price range. A new
    ''' member here needs its own Case in CheckDataLine; without one, choosing it stops the import
    ''' with the unknown-id message.
    ''' </summary>
    TANI_NM
    TOKSK_CD
    SIRSK_CD
    HIRI_SUR
    TANI_JUR
    JUR_TANI_NM
    CASE_TANI_NM
    TANKAFL
    KNG_HSU_FL
    BIKOU
    BIKOU2
    BIKOU3
    ''' <summary>
    ''' SIYO_KBN is the last importable member, at 76; only "0" or "1" is accepted for it.
    ''' </summary>
    SIYO_KBN
    ''' <summary>
    ''' ListEnd must stay last, because SetListHinItem loops from 0 to ListEnd - 1 to list every
    ''' importable column.
    ''' </summary>
    ListEnd
  End Enum


  'DB用クラス
  Private m_clsHin As CLS_M52_Hin = Nothing
  ''' <summary>
  ''' Created only by GetOtherMaster, and only when JIGYOU_CD is one of the import columns; in other
  ''' runs it is not touched.
  ''' </summary>
  Private m_clsJigyou As CLS_M20_Jigyou = Nothing
  ''' <summary>
  ''' Created anew on the shared connection gcnnMain by every GetMasterList_NeedAlways call, and
  ''' used there once to fill m_lstSouko.
  ''' </summary>
  Private m_clsSouko As CLS_M50_Souko = Nothing     '倉庫マスタ
  ''' <summary>
  ''' One instance serves all six GetHinBnr calls. The first argument, "1" to "6", selects which
  ''' classification level fills which list.
  ''' </summary>
  Private m_clsHinBnr As CLS_M51_HinBnr = Nothing '商品分類マスタ
  ''' <summary>
  ''' Used once per run to fill m_lstKazei, which the A2/Q2 existence check and the KAZEI_URICD and
  ''' KAZEI_SIRCD lookups all read.
  ''' </summary>
  Private m_clsKazei As CLS_M01_Kazei = Nothing   '課税区分マスタ
  ''' <summary>
  ''' Like m_clsJigyou, created only when TOKSK_CD is an import column.
  ''' </summary>
  Private m_clsToksk As CLS_M32_Toksk = Nothing   '得意先マスタ
  ''' <summary>
  ''' Created only when SIRSK_CD is an import column.
  ''' </summary>
  Private m_clsSirsk As CLS_M42_Sirsk = Nothing   '仕入先マスタ

  ''' <summary>
  ''' CheckDataLine searches it with a linear scan that trims each stored CD before comparing it
  ''' with the cleaned cell text, so a stored "A01  " matches the cell A01.
  ''' </summary>
  Private m_lstJigyou As New List(Of CLS_M20_Jigyou.gtypJigyou)   '事業所マスタ
  ''' <summary>
  ''' Uses the same trimmed linear lookup for SOUKO_CD. An empty cell skips the lookup.
  ''' </summary>
  Private m_lstSouko As New List(Of CLS_M50_Souko.gtypSouko)     '倉庫マスタ
  ''' <summary>
  ''' Levels 1 to 6 each have their own list, so a code registered only at level 2 is rejected in
  ''' the level-1 column.
  ''' </summary>
  Private m_lstHinBnr1 As New List(Of MstDef.gtypBnr)         '商品分類マスタ
  Private m_lstHinBnr2 As New List(Of MstDef.gtypBnr)         '商品分類マスタ
  Private m_lstHinBnr3 As New List(Of MstDef.gtypBnr)         '商品分類マスタ
  Private m_lstHinBnr4 As New List(Of MstDef.gtypBnr)         '商品分類マスタ
  Private m_lstHinBnr5 As New List(Of MstDef.gtypBnr)         '商品分類マスタ
  Private m_lstHinBnr6 As New List(Of MstDef.gtypBnr)         '商品分類マスタ
  Private m_lstHinSyu As New List(Of CLS_M62_HinSyu.gtypHinSyu) '品種マスタ
  ''' <summary>
  ''' Holds tax codes for both sides. Lookups pick sales codes with ZEIBUN = 1 and purchase codes
  ''' with ZEIBUN = 2, so the same code text on the wrong side does not match.
  ''' </summary>
  Private m_lstKazei As New List(Of CLS_M01_Kazei.gtypKazeiHd)  '課税区分マスタ
  ''' <summary>
  ''' Filled only when TOKSK_CD is imported. Otherwise it is never read, since only the TOKSK_CD
  ''' Case scans it.
  ''' </summary>
  Private m_lstToksk As New List(Of CLS_M32_Toksk.gtypToksk)    '得意先マスタ
  ''' <summary>
  ''' Filled only when SIRSK_CD is imported, and read only by the SIRSK_CD Case.
  ''' </summary>
  Private m_lstSirsk As New List(Of CLS_M42_Sirsk.gtypSirsk) '仕入先マスタ
  ''' <summary>
  ''' Each GetMasterList_NeedAlways run overwrites the initial values with the same codes.
  ''' CheckDataLine copies them into each row before the file columns are applied.
  ''' </summary>
  Private m_defaultKazeiUriCd As String = "A2"
  Private m_defaultKazeiSirCd As String = "Q2"
  ''' <summary>
  ''' This is per-row state: CheckDataLine sets it and Kousin reads it for the same row.
  ''' </summary>
  Private m_existMyRec As Boolean
  ''' <summary>
  ''' GetOtherMaster computes it once per run, before any row is read, and every row's HIN_NM Case
  ''' reads it. It describes the column layout, not a row.
  ''' </summary>
  Private m_existIdRm As Boolean

  '商品マスタインポート処理
  Public Function Import_Hin(ByVal PI_FilePath As String, ByVal PI_IdLineNo As Integer, ByRef PO_ErrMsg As String) As Integer

    Dim FncNm As String = "Import_Hin"
    ' Stays -255 on every failure, cancel or exception path. The caller sees 0 only after the row
    ' loop and Commit have both been reached; for any other result the reason is in PO_ErrMsg.
    Dim RtnVal As Integer = -255
    Dim TranStart As Boolean = False

    Try

      PO_ErrMsg = ""
      ' Kousin counts m_insCnt and m_updCnt per row before the commit. After a rollback they hold
      ' the rows processed up to the failure, not the rows saved.
      m_insCnt = 0
      m_updCnt = 0
      ' In Visual Basic a Nothing string also compares equal to "", so a missing path and an empty
      ' one both stop here, before any progress or database work.
      If PI_FilePath = "" Then
        PO_ErrMsg = "商品マスタインポートのファイルパスが指定されていません"
        Exit Try
      End If

      m_frmSyori.SetBarValue(1, 0, 0)

      Dim allRows() As String
      ' Code page 932 is Shift_JIS. The whole file is loaded at once, and a trailing line break
      ' does not produce an extra empty row.
      allRows = File.ReadAllLines(PI_FilePath, System.Text.Encoding.GetEncoding(932))
      m_frmSyori.CountUp(0)
      ' DoEvents lets queued window messages be processed, including a click on the progress
      ' form's cancel button, before CancelClicked is read.
      Application.DoEvents()
      ' The cancel flag is polled only at these points, after DoEvents has let the progress form
      ' process the click.
      If m_frmSyori.CancelClicked Then
        PO_ErrMsg = "処理を中止しました。"
        Exit Try
      End If

      'マスタ・テーブル情報取得・前準備
      If GetMasterList_NeedAlways(PO_ErrMsg) <> 0 Then Exit Try
      ' Both loaders must finish before the row loop, because CheckDataLine looks codes up only in
      ' these in-memory lists and reads m_existIdRm.
      If GetOtherMaster(PO_ErrMsg) <> 0 Then Exit Try

      ' The bar is sized to allRows.Length, which also counts the lines before PI_IdLineNo that
      ' the loop skips.
      m_frmSyori.SetBarValue(allRows.Length, 0, 0)
      'トランザクション開始
      If gcnnMain.BeginTrans <> 0 Then
        PO_ErrMsg = "トランザクションの開始に失敗しました。"
        Exit Try
      End If
      TranStart = True

      Dim oneRow As String
      ' PI_IdLineNo is a zero-based index into allRows, so the lines before it are skipped.
      ' Example: with PI_IdLineNo = 1 and 4 lines, indexes 1 to 3 are imported, and an error at
      ' index 2 is reported as 3行目, the line number as counted in the file. If PI_IdLineNo is not
      ' below allRows.Length, the loop does nothing and an empty transaction is committed.
      For i As Integer = PI_IdLineNo To allRows.Length - 1
        ' Declared inside the loop, so each row starts from a new record. CheckDataLine also calls
        ' Initialize on it before applying defaults.
        Dim hinPos As New CLS_M52_Hin.gtypHin

        '1行分チェック
        oneRow = allRows(i)
        ' A blank line in the middle of the file becomes a single empty field. It fails the
        ' field-count check whenever m_arrID holds more than one id, and the whole import stops.
        If CheckDataLine(oneRow, hinPos, PO_ErrMsg) <> 0 Then
          ' The row number is put in front of whatever CheckDataLine left in PO_ErrMsg, giving for
          ' example "3行目" followed by the column message.
          PO_ErrMsg = CStr(i + 1) & "行目" & vbCrLf & PO_ErrMsg
          Exit Try
        End If

        '1行分更新
        If Kousin(hinPos, PO_ErrMsg) <> 0 Then
          PO_ErrMsg = CStr(i + 1) & "行目" & vbCrLf & PO_ErrMsg
          Exit Try
        End If
        m_frmSyori.CountUp(3)
        Application.DoEvents()
        ' A cancel here, after some rows are written, still ends with Exit Try before Commit, so
        ' Finally rolls back every row of this run.
        If m_frmSyori.CancelClicked Then
          PO_ErrMsg = "処理を中止しました。"
          Exit Try
        End If

      Next i
      ' All rows are written inside one transaction and committed only here. A failure on the last
      ' row therefore also discards the inserts and updates of the rows before it.
      gcnnMain.Commit()
      TranStart = False

      '正常終了
      RtnVal = 0
      Exit Try

    Catch ex As Exception
      ' GetFrame(0) is the frame of this method, so the message names this module and function
      ' after the exception text.
      Dim oTrace As New StackTrace
      Dim oFrame As StackFrame = oTrace.GetFrame(0)
      PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                  oFrame.GetMethod.ReflectedType.ToString & vbCrLf &
                  oFrame.GetMethod.Name
    Finally
      ' RtnVal becomes 0 only after Commit, so any Exit Try or exception after BeginTrans ends
      ' here and rolls back.
      If RtnVal <> 0 And TranStart = True Then
        gcnnMain.RollBack()
        TranStart = False
      End If
    End Try

    Return RtnVal

  End Function

  '使用するマスタテーブルのデータ範囲を取得する
  '必ず必要なマスタ
  Private Function GetMasterList_NeedAlways(ByRef PO_ErrMsg As String) As Integer
    Dim FncNm As String = "GetMasterList_NeedAlways"
    ' Stays -255 on any early exit; Import_Hin only checks for a nonzero result.
    Dim RtnVal As Integer = -255
    Dim sqlRtn As Integer

    Try

      PO_ErrMsg = ""

      m_frmSyori.SetBarValue(6, 0, 0)

      ' This instance is shared by the per-row lock, read, insert and update calls.
      m_clsHin = New CLS_M52_Hin(gcnnMain)
      m_frmSyori.CountUp(1)
      Application.DoEvents()
      ' Cancelling here returns -255 with the cancel message. No transaction is open yet, so
      ' nothing needs undoing.
      If m_frmSyori.CancelClicked Then
        PO_ErrMsg = "処理を中止しました。"
        Exit Try
      End If

      '----------------------
      '倉庫マスタ
      m_clsSouko = New CLS_M50_Souko(gcnnMain)
      ' Only a negative return ends this step. A non-negative return that leaves the list empty
      ' lets the import continue, and each non-empty SOUKO_CD cell then fails its lookup.
      sqlRtn = m_clsSouko.GetSouko(m_lstSouko, PO_ErrMsg)
      If sqlRtn < 0 Then Exit Try
      m_frmSyori.CountUp(1)
      Application.DoEvents()
      If m_frmSyori.CancelClicked Then
        PO_ErrMsg = "処理を中止しました。"
        Exit Try
      End If

      '-------------------------------- 商品分類マスタ 1
      m_clsHinBnr = New CLS_M51_HinBnr(gcnnMain)
      ' The level string decides the target list. CheckDataLine's HIN_BNR_CD1 Case searches
      ' m_lstHinBnr1 only, and so on up to level 6.
      sqlRtn = m_clsHinBnr.GetHinBnr("1", m_lstHinBnr1, PO_ErrMsg)
      If sqlRtn < 0 Then Exit Try
      m_frmSyori.CountUp(1)
      Application.DoEvents()
      If m_frmSyori.CancelClicked Then
        PO_ErrMsg = "処理を中止しました。"
        Exit Try
      End If
      '商品分類マスタ 2
      sqlRtn = m_clsHinBnr.GetHinBnr("2", m_lstHinBnr2, PO_ErrMsg)
      If sqlRtn < 0 Then Exit Try
      m_frmSyori.CountUp(1)
      Application.DoEvents()
      If m_frmSyori.CancelClicked Then
        PO_ErrMsg = "処理を中止しました。"
        Exit Try
      End If
      '商品分類マスタ 3
      sqlRtn = m_clsHinBnr.GetHinBnr("3", m_lstHinBnr3, PO_ErrMsg)
      If sqlRtn < 0 Then Exit Try
      m_frmSyori.CountUp(1)
      Application.DoEvents()
      If m_frmSyori.CancelClicked Then
        PO_ErrMsg = "処理を中止しました。"
        Exit Try
      End If
      '商品分類マスタ 4
      sqlRtn = m_clsHinBnr.GetHinBnr("4", m_lstHinBnr4, PO_ErrMsg)
      If sqlRtn < 0 Then Exit Try
      m_frmSyori.CountUp(1)
      Application.DoEvents()
      If m_frmSyori.CancelClicked Then
        PO_ErrMsg = "処理を中止しました。"
        Exit Try
      End If
      '商品分類マスタ 5
      sqlRtn = m_clsHinBnr.GetHinBnr("5", m_lstHinBnr5, PO_ErrMsg)
      If sqlRtn < 0 Then Exit Try
      m_frmSyori.CountUp(1)
      Application.DoEvents()
      If m_frmSyori.CancelClicked Then
        PO_ErrMsg = "処理を中止しました。"
        Exit Try
      End If
      '商品分類マスタ 6
      sqlRtn = m_clsHinBnr.GetHinBnr("6", m_lstHinBnr6, PO_ErrMsg)
      ' The sixth level is the last classification list loaded. Each level repeats the same
      ' negative-result and cancel checks as the warehouse master.
      If sqlRtn < 0 Then Exit Try
      m_frmSyori.CountUp(1)
      Application.DoEvents()
      If m_frmSyori.CancelClicked Then
        PO_ErrMsg = "処理を中止しました。"
        Exit Try
      End If

      '課税区分
      m_clsKazei = New CLS_M01_Kazei(gcnnMain)
      ' Negative results stop here as they do for the other masters; 15 gets its own check just
      ' below.
      sqlRtn = m_clsKazei.GetMstLst(m_lstKazei, False, PO_ErrMsg, True)
      If sqlRtn < 0 Then Exit Try
      ' A return of 15 from GetMstLst is treated as an empty tax master, and the import stops
      ' before any row is read.
      If sqlRtn = 15 Then
        PO_ErrMsg = "課税区分が１つも登録されていないので商品登録はできません"
        Exit Try
      End If
      m_frmSyori.CountUp(1)
      Application.DoEvents()
      If m_frmSyori.CancelClicked Then
        PO_ErrMsg = "処理を中止しました。"
        Exit Try
      End If

      '課税区分コードA2(売上）の存在チェック
      Dim existA2 As Boolean = False
      Dim existQ2 As Boolean = False
      ' The defaults are reset on every run and must both exist. Every imported row starts with A2
      ' as its sales code (ZEIBUN = 1) and Q2 as its purchase code (ZEIBUN = 2), even when the
      ' file has no tax columns.
      m_defaultKazeiUriCd = "A2"
      m_defaultKazeiSirCd = "Q2"
      ' Codes are compared trimmed, so a stored "A2 " still counts.
      For idx As Integer = 0 To m_lstKazei.Count - 1
        If m_lstKazei(idx).ZEIBUN = 1 And _
           m_lstKazei(idx).KAZEI.Trim = m_defaultKazeiUriCd Then existA2 = True
        If m_lstKazei(idx).ZEIBUN = 2 And _
           m_lstKazei(idx).KAZEI.Trim = m_defaultKazeiSirCd Then existQ2 = True
        If existA2 And existQ2 Then Exit For
      Next idx
      ' A2 is checked first, so when both codes are missing only the A2 message is reported.
      If existA2 = False Then
        PO_ErrMsg = "課税マスタにA2が登録されていません"
        Exit Try
      End If
      If existQ2 = False Then
        PO_ErrMsg = "課税マスタにQ2が登録されていません"
        Exit Try
      End If

      ' Reached only when every master loaded, no cancel was seen and both default codes exist.
      RtnVal = 0
      Exit Try

    Catch ex As Exception
      Dim oTrace As New StackTrace
      Dim oFrame As StackFrame = oTrace.GetFrame(0)
      PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                  oFrame.GetMethod.ReflectedType.ToString & vbCrLf &
                  oFrame.GetMethod.Name
    Finally
    End Try
    Return RtnVal

  End Function

  ''' <summary>
  ''' Scans the column ids in m_arrID, which must already describe the file when Import_Hin calls
  ''' this, after GetMasterList_NeedAlways and before the transaction is opened. It records whether
  ''' HIN_RM is imported and loads the office, customer and supplier lists only for the columns
  ''' present. It returns 0 on success and -255 otherwise.
  ''' </summary>
  Private Function GetOtherMaster(ByRef PO_ErrMsg As String) As Integer

    Dim FncNm As String = "GetOtherMaster"
    Dim RtnVal As Integer = -255
    Dim sqlRtn As Integer

    Try

      PO_ErrMsg = ""
      ' m_existIdRm tells CheckDataLine whether the short name comes from the file. When it does
      ' not, the short name is derived from the product name.
      m_existIdRm = False
      ' An empty m_arrID loads nothing and still returns 0.
      For idx As Integer = 0 To m_arrID.Count - 1
        '商品略名の存在確認
        If m_arrID(idx) = MyId.HIN_RM Then
          m_existIdRm = True
        End If
        ' Office, customer and supplier lists are loaded only when their column is imported.
        ' Otherwise they stay empty, which does no harm because only the matching Case in
        ' CheckDataLine reads them.
        Select Case m_arrID(idx)
          Case MyId.JIGYOU_CD
            '事業所
            m_clsJigyou = New CLS_M20_Jigyou(gcnnMain)
            sqlRtn = m_clsJigyou.GetJigyou(m_lstJigyou, PO_ErrMsg)
            ' A negative loader result leaves RtnVal at -255, and Import_Hin then stops before
            ' BeginTrans.
            If sqlRtn < 0 Then Exit Try
          Case MyId.TOKSK_CD
            '得意先
            m_clsToksk = New CLS_M32_Toksk(gcnnMain)
            sqlRtn = m_clsToksk.GetToksk(m_lstToksk, PO_ErrMsg)
            If sqlRtn < 0 Then Exit Try
          Case MyId.SIRSK_CD
            '仕入先
            m_clsSirsk = New CLS_M42_Sirsk(gcnnMain)
            sqlRtn = m_clsSirsk.GetSirsk(m_lstSirsk, PO_ErrMsg)
            If sqlRtn < 0 Then Exit Try
        End Select
      Next idx

      RtnVal = 0
      Exit Try
    Catch ex As Exception
      Dim oTrace As New StackTrace
      Dim oFrame As StackFrame = oTrace.GetFrame(0)
      PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                oFrame.GetMethod.ReflectedType.ToString & vbCrLf &
                oFrame.GetMethod.Name
    Finally
    End Try
    Return RtnVal

  End Function
  '1行分のデータをチェック
  Private Function CheckDataLine(ByVal PI_Line As String,
                                 ByRef PO_Struct As CLS_M52_Hin.gtypHin,
                                 ByRef PO_ErrMsg As String) As Integer
    ' Parses one tab-separated line into PO_Struct in three stages. It applies defaults, then
    ' handles each column in m_arrID order, loading the stored record when HIN_CD is reached, then
    ' applies the cross-field rules and audit fields. It returns 0 only when every stage passes,
    ' otherwise -255 with the reason in PO_ErrMsg, which Import_Hin prefixes with the line number.
    ' It also sets m_existMyRec, which Kousin reads next.
    Dim FncNm As String = "CheckDataLine"
    Dim RtnVal As Integer = -255
    ' Holds the FncLockMyRec and GetOneHin results for the HIN_CD column.
    Dim sqlRtn As Integer
    ' This encoding is used only to count bytes per character for the half-width checks.
    Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    Try

      PO_ErrMsg = ""
      ' These are the defaults for a new record; for an existing code they are replaced by the
      ' stored record when the HIN_CD column is reached.
      PO_Struct.Initialize()
      ' The placeholder lets the HIN_NM case recognise a short name that was never set.
      PO_Struct.NM1 = "(名称なし)"
      PO_Struct.RM = "(名称なし)"
      ' Both defaults come from GetMasterList_NeedAlways, which has confirmed they exist in the
      ' tax master, so a row without tax columns still gets registered codes.
      PO_Struct.KAZEI_URICD = m_defaultKazeiUriCd
      PO_Struct.KAZEI_SIRCD = m_defaultKazeiSirCd
      ' These come from FK01 and may themselves be lot costing. The lot rule after the loop
      ' reconciles them with LOT_FL.
      PO_Struct.TANA_HOU = FK01.gunyTANA_HOU
      PO_Struct.GENKA_HOU = FK01.gunyGENKA_HOU
      ' Starting at NotNeed means the warehouse cross-check after the loop does not fire for a new
      ' record unless the file sets 在庫管理要否 to 必要.
      PO_Struct.ZAIKO_YOUHI = FKDef.genmZaikoYouhi.NotNeed
      ' A found-flag shared by every master lookup; each Case resets it to False before scanning.
      Dim flgRec As Boolean

      Dim arrDataLine() As String = Nothing
      Dim msgI As String

      '項目分割
      arrDataLine = PI_Line.Split(vbTab)

      '項目数チェック
      If arrDataLine.Length < m_arrID.Count Then
        PO_ErrMsg = "ファイルの項目数が足りません"
        Exit Try
      End If

      'データチェック
      For idx As Integer = 0 To m_arrID.Count - 1
        ' Fields are matched by position: field idx belongs to the column id m_arrID(idx).
        arrDataLine(idx) = arrDataLine(idx).Trim
        Dim dataStr As String = arrDataLine(idx).Trim

        ' The empty check keeps Substring from failing on an empty cell. The second check on the
        ' next line covers a cell holding a single double quote, which the first strip empties.
        If dataStr <> "" Then
          ' One enclosing double quote is removed from each end, so a quoted ABC becomes ABC;
          ' inner quotes are kept.
          If dataStr.Substring(0, 1) = """" Then dataStr = dataStr.Substring(1)
          If dataStr <> "" AndAlso dataStr.Substring(dataStr.Length - 1, 1) = """" Then dataStr = dataStr.Substring(0, dataStr.Length - 1)
        End If

        Select Case m_arrID(idx)

            '商品コード
          Case MyId.HIN_CD
            ' Column numbers in messages are one-based, so idx 0 is reported as 1列目.
            msgI = "商品コード  (" & CStr(idx + 1) & "列目)  "
            ' An empty code is refused, since the code is the key for the lock, the read and the
            ' insert or update.
            If dataStr = "" Then
              PO_ErrMsg = msgI & "が指定されていません"
              Exit Try
            End If
            ' In Shift_JIS every full-width character takes two bytes, so equal byte and character
            ' counts mean only single-byte characters. Example: "AB12" is 4 bytes for 4 characters
            ' and passes; "AＢ" is 3 bytes for 2 characters and is rejected. Because of this check,
            ' the 14-character limit below is also a 14-byte limit.
            If enc.GetByteCount(dataStr) <> dataStr.Length Then
              PO_ErrMsg = msgI & "に全角文字が入っています"
              Exit Try
            End If
            ' A half-width single quote is refused with its own message before the symbol list is
            ' checked.
            If dataStr.IndexOf("'") >= 0 Then
              PO_ErrMsg = msgI & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            ' Any one of the listed characters rejects the row.
            If dataStr.IndexOf("*") >= 0 Or
               dataStr.IndexOf("/") >= 0 Or
               dataStr.IndexOf("!") >= 0 Or
               dataStr.IndexOf("#") >= 0 Or
               dataStr.IndexOf("&") >= 0 Or
               dataStr.IndexOf("?") >= 0 Or
               dataStr.IndexOf("@") >= 0 Or
               dataStr.IndexOf("(") >= 0 Or
               dataStr.IndexOf(")") >= 0 Or
               dataStr.IndexOf("<") >= 0 Or
               dataStr.IndexOf(">") >= 0 Or
               dataStr.IndexOf("[") >= 0 Or
               dataStr.IndexOf("]") >= 0 Or
               dataStr.IndexOf("「") >= 0 Or
               dataStr.IndexOf("」") >= 0 Or
               dataStr.IndexOf("{") >= 0 Or
               dataStr.IndexOf("}") >= 0 Or
               dataStr.IndexOf("【") >= 0 Or
               dataStr.IndexOf("】") >= 0 Or
               dataStr.IndexOf("|") >= 0 Or
               dataStr.IndexOf("~") >= 0 Or
               dataStr.IndexOf("`") >= 0 Or
               dataStr.IndexOf("^") >= 0 Or
               dataStr.IndexOf("_") >= 0 Or
               dataStr.IndexOf("=") >= 0 Or
               dataStr.IndexOf(":") >= 0 Or
               dataStr.IndexOf(";") >= 0 Then
              PO_ErrMsg = msgI & "に下記いずれかの使用禁止記号が入っています" & vbCrLf &
                          "* / ! # & ? @  () <> [] 「」{} 【】| ~ ` ^ _ = : ; " & vbCrLf &
                          "値 = " & dataStr
              Exit Try
            End If
            ' Example: "ABCDEFGHIJKLMNO" has 15 characters and is rejected.
            If dataStr.Length > 14 Then
              PO_ErrMsg = msgI & "が" & CStr(14) & "ﾊﾞｲﾄを超えています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            ' The cleaned code is stored before the lock, so FncLockMyRec and GetOneHin both use
            ' it.
            PO_Struct.CD = dataStr

            '商品マスタ存在チェック
            m_existMyRec = False
            ' FncLockMyRec returns 0 when the code exists and -150 when it does not; any other
            ' value ends the row as an error. For an existing code, GetOneHin reloads the whole
            ' stored record into PO_Struct. Columns absent from the file therefore keep their
            ' stored values, but any column handled earlier in m_arrID is overwritten here, so
            ' HIN_CD has to come before every other column.
            sqlRtn = m_clsHin.FncLockMyRec(PO_Struct.CD, PO_ErrMsg, -1)
            If sqlRtn = 0 Then
              'レコード存在(更新モード)
              m_existMyRec = True
              sqlRtn = m_clsHin.GetOneHin(PO_Struct.CD, PO_Struct, PO_ErrMsg, MstDef.defFindSiyoKbn.All)
              ' A failed read ends the row with m_existMyRec already True, and Import_Hin then
              ' rolls back the whole run.
              If sqlRtn < 0 Then Exit Try
            ElseIf sqlRtn = -150 Then
              'レコードなし(新規モード)
              m_existMyRec = False
            Else
              ' Any result other than 0 or -150 ends the row, with whatever message FncLockMyRec
              ' left in PO_ErrMsg.
              Exit Try
            End If

            ' 商品品名
          Case MyId.HIN_KM
            ' An empty or long cell raises no error here. The text goes through Com06_StrCut with
            ' 40, the figure the tooltip shows, and the result is stored.
            dataStr = Com06.Com06_StrCut(dataStr, 40, "L", False)
            PO_Struct.KM = dataStr

            '商品名
          Case MyId.HIN_NM
            msgI = "品名  (" & CStr(idx + 1) & "列目) "
            ' Unlike HIN_KM, an included name column may not be empty. Leaving the column out
            ' keeps the placeholder for a new record or the stored name for an existing one.
            If dataStr = "" Then
              PO_ErrMsg = "インポート項目に指定する場合、" & msgI & "は必ず値を指定してください"
              Exit Try
            End If

            dataStr = Com06.Com06_StrCut(dataStr, 40, "L", False)
            ' Example: with no HIN_RM column, a new row whose name is 30 characters long also gets
            ' RM from it through Com06_StrCut with 20. An existing record with a stored short name
            ' keeps that name.
            PO_Struct.NM1 = dataStr
            ' The short name is taken from the name only when HIN_RM is not an import column and
            ' no real short name is set yet, so an existing record keeps its stored short name.
            If m_existIdRm = False And
              (PO_Struct.RM.Trim = "(名称なし)" Or PO_Struct.RM.Trim = "") Then
              PO_Struct.RM = Com06.Com06_StrCut(dataStr, 20, "L", False)
            End If

            '商品名2
          Case MyId.HIN_NM2
            ' Passed through Com06_StrCut with 20 and stored. An empty cell clears the stored
            ' value of an existing record.
            dataStr = Com06.Com06_StrCut(dataStr, 20, "L", False)
            PO_Struct.NM2 = dataStr

            '商品略名
          Case MyId.HIN_RM
            msgI = "商品略名  (" & CStr(idx + 1) & "列目) "
            ' Because HIN_RM is imported, m_existIdRm is True, so the HIN_NM Case never overwrites
            ' this value, whichever of the two columns comes first.
            If dataStr = "" Then
              PO_ErrMsg = "インポート項目に指定する場合、" & msgI & "は必ず値を指定してください"
              Exit Try
            End If
            dataStr = Com06.Com06_StrCut(dataStr, 20, "L", False)
            PO_Struct.RM = dataStr

            '事業所コード
          Case MyId.JIGYOU_CD
            ' An empty office code is allowed and stored as empty. A non-empty one must match a
            ' loaded code, with the stored code trimmed before comparing.
            If dataStr <> "" Then
              flgRec = False
              For idxRec As Integer = 0 To m_lstJigyou.Count - 1
                If m_lstJigyou(idxRec).CD.Trim = dataStr Then
                  flgRec = True
                  Exit For
                End If
              Next idxRec
              If flgRec = False Then
                PO_ErrMsg = "事業所コード  (" & CStr(idx + 1) & "列目)  に未登録のコードが指定されています" _
                        & "     値 = " & dataStr
                Exit Try
              End If
            End If
            ' The trimmed, unquoted cell is stored, so an empty cell clears the office code of an
            ' existing record.
            PO_Struct.JIGYOU_CD = dataStr
            '倉庫コード
          Case MyId.SOUKO_CD
            ' An empty warehouse code is accepted here. If the row ends with stock control set to
            ' Need, the cross-check after the loop rejects it.
            If dataStr <> "" Then
              flgRec = False
              For idxRec As Integer = 0 To m_lstSouko.Count - 1
                If m_lstSouko(idxRec).CD.Trim = dataStr Then
                  flgRec = True
                  Exit For
                End If
              Next idxRec
              If flgRec = False Then
                PO_ErrMsg = "倉庫コード  (" & CStr(idx + 1) & "列目)  に未登録のコードが指定されています" _
                       & "     値 = " & dataStr
                Exit Try
              End If
            End If
            PO_Struct.SOUKO_CD = dataStr
            'ロット区分
          Case MyId.LOT_FL
            ' The text must be exactly "0" or "1" after trimming and quote removal, so the CInt
            ' below cannot fail.
            If dataStr <> CStr(0) And
                dataStr <> CStr(1) Then
              PO_ErrMsg = "ロット区分  (" & CStr(idx + 1) & "列目)  に " & CStr(0) & ", " & CStr(1) & " 以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            ' The value affects TANA_HOU and GENKA_HOU only if this column comes before them. The
            ' lot rule after the loop uses the final value.
            PO_Struct.LOT_FL = CInt(dataStr)
            'ロット受払必須区分
          Case MyId.JUR_HISSU_FL
            ' Same exact "0"/"1" rule as LOT_FL, so an empty cell is rejected.
            If dataStr <> CStr(0) And
                dataStr <> CStr(1) Then
              PO_ErrMsg = "ロット商品の売上原単価  (" & CStr(idx + 1) & "列目)  に " & CStr(0) & ", " & CStr(1) & " 以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.JUR_HISSU_FL = CInt(dataStr)
            '商品分類コード1
          Case MyId.HIN_BNR_CD1
            msgI = "商品分類コード１ (" & CStr(idx + 1) & "列目)  "
            ' An empty cell skips the lookup and is stored, so for an existing product an empty
            ' column clears its level-1 classification.
            If dataStr <> "" Then
              flgRec = False
              For idxRec As Integer = 0 To m_lstHinBnr1.Count - 1
                If m_lstHinBnr1(idxRec).CD.Trim = dataStr Then
                  flgRec = True
                  Exit For
                End If
              Next idxRec
              If flgRec = False Then
                PO_ErrMsg = msgI & "に未登録のコードが指定されています" _
                        & "     値 = " & dataStr
                Exit Try
              End If
            End If
            PO_Struct.HIN_BNR_CD1 = dataStr
            '商品分類コード2
          Case MyId.HIN_BNR_CD2
            msgI = "商品分類コード２ (" & CStr(idx + 1) & "列目)  "
            If dataStr <> "" Then
              flgRec = False
              For idxRec As Integer = 0 To m_lstHinBnr2.Count - 1
                If m_lstHinBnr2(idxRec).CD.Trim = dataStr Then
                  flgRec = True
                  Exit For
                End If
              Next idxRec
              If flgRec = False Then
                PO_ErrMsg = msgI & "に未登録のコードが指定されています" _
                        & "     値 = " & dataStr
                Exit Try
              End If
            End If
            PO_Struct.HIN_BNR_CD2 = dataStr
            '商品分類コード3
          Case MyId.HIN_BNR_CD3
            msgI = "商品分類コード３ (" & CStr(idx + 1) & "列目)  "
            If dataStr <> "" Then
              flgRec = False
              For idxRec As Integer = 0 To m_lstHinBnr3.Count - 1
                If m_lstHinBnr3(idxRec).CD.Trim = dataStr Then
                  flgRec = True
                  Exit For
                End If
              Next idxRec
              If flgRec = False Then
                PO_ErrMsg = msgI & "に未登録のコードが指定されています" _
                        & "     値 = " & dataStr
                Exit Try
              End If
            End If
            PO_Struct.HIN_BNR_CD3 = dataStr
            '商品分類コード4
          Case MyId.HIN_BNR_CD4
            msgI = "商品分類コード４ (" & CStr(idx + 1) & "列目)  "
            If dataStr <> "" Then
              flgRec = False
              For idxRec As Integer = 0 To m_lstHinBnr4.Count - 1
                If m_lstHinBnr4(idxRec).CD.Trim = dataStr Then
                  flgRec = True
                  Exit For
                End If
              Next idxRec
              If flgRec = False Then
                PO_ErrMsg = msgI & "に未登録のコードが指定されています" _
                        & "     値 = " & dataStr
                Exit Try
              End If
            End If
            PO_Struct.HIN_BNR_CD4 = dataStr
            '商品分類コード5
          Case MyId.HIN_BNR_CD5
            msgI = "商品分類コード５ (" & CStr(idx + 1) & "列目)  "
            If dataStr <> "" Then
              flgRec = False
              For idxRec As Integer = 0 To m_lstHinBnr5.Count - 1
                If m_lstHinBnr5(idxRec).CD.Trim = dataStr Then
                  flgRec = True
                  Exit For
                End If
              Next idxRec
              If flgRec = False Then
                PO_ErrMsg = msgI & "に未登録のコードが指定されています" _
                        & "     値 = " & dataStr
                Exit Try
              End If
            End If
            PO_Struct.HIN_BNR_CD5 = dataStr
            '商品分類コード6
          Case MyId.HIN_BNR_CD6
            msgI = "商品分類コード６ (" & CStr(idx + 1) & "列目)  "
            ' Same pattern as level 1, checked against m_lstHinBnr6.
            If dataStr <> "" Then
              flgRec = False
              For idxRec As Integer = 0 To m_lstHinBnr6.Count - 1
                If m_lstHinBnr6(idxRec).CD.Trim = dataStr Then
                  flgRec = True
                  Exit For
                End If
              Next idxRec
              If flgRec = False Then
                PO_ErrMsg = msgI & "に未登録のコードが指定されています" _
                        & "     値 = " & dataStr
                Exit Try
              End If
            End If
            PO_Struct.HIN_BNR_CD6 = dataStr
            '諸経費区分
          Case MyId.SYOKEIHI_FL
            ' Only "1" or "0" is accepted. The value later decides whether the debit fields are
            ' kept or blanked.
            If dataStr <> "1" And dataStr <> "0" Then
              PO_ErrMsg = "諸経費区分  (" & CStr(idx + 1) & "列目)  に「1」「0」以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.SYOKEIHI_FL = CInt(dataStr)

            '借方科目
          Case MyId.BUGYO_KARI_KMK
            msgI = "奉行_借方科目 (" & CStr(idx + 1) & "列目)  "
            ' Because of the half-width check before it, the 4 limit counts both characters and
            ' bytes. The value may still be blanked after the loop.
            If enc.GetByteCount(dataStr) <> dataStr.Length Then
              PO_ErrMsg = msgI & "に全角文字が入っています"
              Exit Try
            End If
            If dataStr.Length > 4 Then
              PO_ErrMsg = msgI & "が" & CStr(4) & "ﾊﾞｲﾄを超えています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.BUGYO_KARI_KMK = dataStr
            '借方補助フラグ
          Case MyId.BUGYO_KARI_HJO_FL
            ' Stored as 0 or 1. After the loop, when the accrual option is Ari, the flag of the
            ' configured software overwrites the other two.
            If dataStr <> "1" And dataStr <> "0" Then
              PO_ErrMsg = "奉行_借方補助使用ﾌﾗｸﾞ  (" & CStr(idx + 1) & "列目)  に「1」「0」以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.BUGYO_KARI_HJO_FL = CInt(dataStr)
          Case MyId.BUGYO_KARI_HJO
            msgI = "奉行_補助科目 (" & CStr(idx + 1) & "列目)  "
            If enc.GetByteCount(dataStr) <> dataStr.Length Then
              PO_ErrMsg = msgI & "に全角文字が入っています"
              Exit Try
            End If
            If dataStr.Length > 4 Then
              PO_ErrMsg = msgI & "が" & CStr(4) & "ﾊﾞｲﾄを超えています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.BUGYO_KARI_HJO = dataStr
          Case MyId.YAYOI_KARI_KMK
            msgI = "弥生_借方科目 (" & CStr(idx + 1) & "列目)  "
            ' There is no half-width check here, so the limit of 24 counts characters: 24
            ' full-width characters pass, and 25 half-width ones fail.
            If dataStr.Length > 24 Then
              PO_ErrMsg = msgI & "が" & CStr(24) & "ﾊﾞｲﾄを超えています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.YAYOI_KARI_KMK = dataStr
          Case MyId.YAYOI_KARI_HJO_FL
            If dataStr <> "1" And dataStr <> "0" Then
              PO_ErrMsg = "弥生_借方補助使用ﾌﾗｸﾞ  (" & CStr(idx + 1) & "列目)  に「1」「0」以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.YAYOI_KARI_HJO_FL = CInt(dataStr)
          Case MyId.YAYOI_KARI_HJO
            msgI = "弥生_補助科目 (" & CStr(idx + 1) & "列目)  "
            If dataStr.Length > 24 Then
              PO_ErrMsg = msgI & "が" & CStr(24) & "ﾊﾞｲﾄを超えています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.YAYOI_KARI_HJO = dataStr
          Case MyId.DAIJIN_KARI_KMK
            msgI = "大臣_借方科目 (" & CStr(idx + 1) & "列目)  "
            If enc.GetByteCount(dataStr) <> dataStr.Length Then
              PO_ErrMsg = msgI & "に全角文字が入っています"
              Exit Try
            End If
            If dataStr.Length > 4 Then
              PO_ErrMsg = msgI & "が" & CStr(4) & "ﾊﾞｲﾄを超えています" _
                 & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.DAIJIN_KARI_KMK = dataStr
          Case MyId.DAIJIN_KARI_HJO_FL
            If dataStr <> "1" And dataStr <> "0" Then
              PO_ErrMsg = "大臣_借方補助使用ﾌﾗｸﾞ  (" & CStr(idx + 1) & "列目)  に「1」「0」以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.DAIJIN_KARI_HJO_FL = CInt(dataStr)
          Case MyId.DAIJIN_KARI_HJO
            msgI = "大臣_補助科目 (" & CStr(idx + 1) & "列目)  "
            If enc.GetByteCount(dataStr) <> dataStr.Length Then
              PO_ErrMsg = msgI & "に全角文字が入っています"
              Exit Try
            End If
            If dataStr.Length > 4 Then
              PO_ErrMsg = msgI & "が" & CStr(4) & "ﾊﾞｲﾄを超えています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.DAIJIN_KARI_HJO = dataStr

            '在庫管理要否
          Case MyId.ZAIKO_YOUHI
            ' Only the exact strings 不要 and 必要 are accepted; anything else, including an empty
            ' cell, is an error.
            If dataStr <> "不要" And dataStr <> "必要" Then
              PO_ErrMsg = "在庫管理要否  (" & CStr(idx + 1) & "列目)  に「不要」「必要」以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            ' Example: 必要 gives Need and 不要 gives NotNeed. Surrounding spaces were already
            ' trimmed, but 必要です fails.
            If dataStr = "必要" Then
              PO_Struct.ZAIKO_YOUHI = FKDef.genmZaikoYouhi.Need
            Else
              PO_Struct.ZAIKO_YOUHI = FKDef.genmZaikoYouhi.NotNeed
            End If
            '掛率使用要否
          Case MyId.KAKERITU_YOUHI
            ' Same exact-text rule as ZAIKO_YOUHI, setting genmKakerituYouhi instead.
            If dataStr <> "不要" And dataStr <> "必要" Then
              PO_ErrMsg = "掛率使用要否  (" & CStr(idx + 1) & "列目)  に「不要」「必要」以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            If dataStr = "必要" Then
              PO_Struct.KAKERITU_YOUHI = FKDef.genmKakerituYouhi.Need
            Else
              PO_Struct.KAKERITU_YOUHI = FKDef.genmKakerituYouhi.NotNeed
            End If

            '商品区分1
          Case MyId.HIN_KBN1
            msgI = "商品区分１  (" & CStr(idx + 1) & "列目)  "
            ' These checks do not reject a half-width value longer than one character.
            If enc.GetByteCount(dataStr) <> dataStr.Length Then
              PO_ErrMsg = msgI & "に全角文字が入っています"
              Exit Try
            End If
            If dataStr.IndexOf("'") >= 0 Then
              PO_ErrMsg = msgI & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            ' After the half-width and quote checks, the value goes through Com06_StrCut with
            ' length 1, matching the one-character tooltip.
            dataStr = Com06.Com06_StrCut(dataStr, 1, "L", False)
            PO_Struct.HIN_KBN1 = dataStr
            '商品区分2
          Case MyId.HIN_KBN2
            msgI = "商品区分２  (" & CStr(idx + 1) & "列目)  "
            If enc.GetByteCount(dataStr) <> dataStr.Length Then
              PO_ErrMsg = msgI & "に全角文字が入っています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            If dataStr.IndexOf("'") >= 0 Then
              PO_ErrMsg = msgI & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            dataStr = Com06.Com06_StrCut(dataStr, 1, "L", False)
            PO_Struct.HIN_KBN2 = dataStr
            '商品区分3
          Case MyId.HIN_KBN3
            msgI = "商品区分３  (" & CStr(idx + 1) & "列目)  "
            If enc.GetByteCount(dataStr) <> dataStr.Length Then
              PO_ErrMsg = msgI & "に全角文字が入っています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            If dataStr.IndexOf("'") >= 0 Then
              PO_ErrMsg = msgI & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            dataStr = Com06.Com06_StrCut(dataStr, 1, "L", False)
            PO_Struct.HIN_KBN3 = dataStr
            '商品区分4
          Case MyId.HIN_KBN4
            msgI = "商品区分４  (" & CStr(idx + 1) & "列目)  "
            If enc.GetByteCount(dataStr) <> dataStr.Length Then
              PO_ErrMsg = msgI & "に全角文字が入っています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            If dataStr.IndexOf("'") >= 0 Then
              PO_ErrMsg = msgI & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            dataStr = Com06.Com06_StrCut(dataStr, 1, "L", False)
            PO_Struct.HIN_KBN4 = dataStr
            '商品区分5
          Case MyId.HIN_KBN5
            msgI = "商品区分５  (" & CStr(idx + 1) & "列目)  "
            If enc.GetByteCount(dataStr) <> dataStr.Length Then
              PO_ErrMsg = msgI & "に全角文字が入っています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            If dataStr.IndexOf("'") >= 0 Then
              PO_ErrMsg = msgI & "に半角の「'(ｼﾝｸﾞﾙｸｫｰﾃｰｼｮﾝ）」が入っています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            dataStr = Com06.Com06_StrCut(dataStr, 1, "L", False)
            PO_Struct.HIN_KBN5 = dataStr

            '課税区分売上コード
          Case MyId.KAZEI_URICD
            msgI = "課税区分売上ｺｰﾄﾞ  (" & CStr(idx + 1) & "列目)  "
            ' An included tax column cannot be blank. Leaving the column out keeps the A2/Q2
            ' default, or the stored code for an existing record.
            If dataStr = "" Then
              PO_ErrMsg = "インポート項目に指定する場合、" & msgI & "は必ず値を指定してください"
              Exit Try
            End If
            flgRec = False
            ' Only sales-side rows match. Example: Q2 in this column is rejected even though Q2
            ' exists, because its ZEIBUN is 2.
            For idxRec As Integer = 0 To m_lstKazei.Count - 1
              If m_lstKazei(idxRec).ZEIBUN = 1 And
                   m_lstKazei(idxRec).KAZEI.Trim = dataStr Then
                flgRec = True
                Exit For
              End If
            Next idxRec
            If flgRec = False Then
              PO_ErrMsg = msgI & "に未登録のコードが指定されています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            ' The cleaned cell text is stored, not the trimmed master text it matched.
            PO_Struct.KAZEI_URICD = dataStr

            '課税区分仕入コード
          Case MyId.KAZEI_SIRCD
            msgI = "課税区分仕入ｺｰﾄﾞ  (" & CStr(idx + 1) & "列目)  "
            If dataStr = "" Then
              PO_ErrMsg = "インポート項目に指定する場合、" & msgI & "は必ず値を指定してください"
              Exit Try
            End If
            flgRec = False
            For idxRec As Integer = 0 To m_lstKazei.Count - 1
              ' Only purchase-side codes (ZEIBUN = 2) are accepted here.
              If m_lstKazei(idxRec).ZEIBUN = 2 And
                  m_lstKazei(idxRec).KAZEI.Trim = dataStr Then
                flgRec = True
                Exit For
              End If
            Next idxRec
            If flgRec = False Then
              PO_ErrMsg = msgI & "に未登録のコードが指定されています" _
                        & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.KAZEI_SIRCD = dataStr

            '棚卸評価法
          Case MyId.TANA_HOU
            ' Accepted values are 0, 1, 12, 3 and 21; GENKA_HOU below accepts the same set without
            ' 3.
            If dataStr <> CStr(0) And
               dataStr <> CStr(1) And
               dataStr <> CStr(12) And
               dataStr <> CStr(3) And
               dataStr <> CStr(21) Then
              PO_ErrMsg = "棚卸評価法  (" & CStr(idx + 1) & "列目)  に " & CStr(0) & ", " & CStr(1) & ", " & CStr(12) & ", " & CStr(3) & ", " & CStr(21) & " 以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            ' LOT_FL here is whatever has been set so far: the file value only if the LOT_FL
            ' column comes earlier in m_arrID, otherwise the default or the stored value. For lot
            ' items the file value is ignored and lot costing is forced. 21 (ロット原価 in the tooltip)
            ' is refused for normal items. The block after the loop applies the lot rule again
            ' with the final LOT_FL.
            If PO_Struct.LOT_FL = FKDef.genmLotFl.Lot Then
              PO_Struct.TANA_HOU = FKDef.genmTanaHou.Lot
            Else
              If dataStr = CStr(21) Then
                PO_ErrMsg = "ロット区分が「通常商品」の場合、棚卸評価法  (" & CStr(idx + 1) & "列目)  にロット原価は指定できません"
                Exit Try
              End If
              ' For a normal item the stored value is 0, 1, 12 or 3 from the file.
              PO_Struct.TANA_HOU = CInt(dataStr)
            End If

            '売上原価計算法
          Case MyId.GENKA_HOU
            If dataStr <> CStr(0) And
               dataStr <> CStr(1) And
               dataStr <> CStr(12) And
               dataStr <> CStr(21) Then
              PO_ErrMsg = "売上原価計算法  (" & CStr(idx + 1) & "列目)  に " & CStr(0) & ", " & CStr(1) & ", " & CStr(12) & ", " & CStr(21) & " 以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            ' Depends on column order in the same way as TANA_HOU: LOT_FL must come earlier for
            ' the file's lot flag to count here. Example: a lot item given 0 is stored with Lot.
            If PO_Struct.LOT_FL = FKDef.genmLotFl.Lot Then
              PO_Struct.GENKA_HOU = FKDef.genmGenkaHou.Lot
            Else
              If dataStr = CStr(21) Then
                PO_ErrMsg = "ロット区分が「通常商品」の場合、売上原価計算法  (" & CStr(idx + 1) & "列目)  にロット原価は指定できません"
                Exit Try
              End If
              PO_Struct.GENKA_HOU = CInt(dataStr)
            End If
            '□数値
          Case MyId.HGEN_TNK_NUKI To MyId.URI_JUR_TNK4_KOMI
            ' This first inner Select only builds the message label; the second one below stores
            ' the value. Both list the same 28 members.
            Select Case m_arrID(idx)
              Case MyId.HGEN_TNK_NUKI
                msgI = "標準原価単価(税抜)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.HSIR_TNK_NUKI
                msgI = "標準仕入単価(税抜)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.HSIR_TNK_KOMI
                msgI = "標準仕入単価(税込)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.HURI_TNK_NUKI
                msgI = "標準売上単価(税抜)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.HURI_TNK_KOMI
                msgI = "標準売上単価(税込)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_TNK1_NUKI
                msgI = "売上単価１(税抜)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_TNK1_KOMI
                msgI = "売上単価１(税込)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_TNK2_NUKI
                msgI = "売上単価２(税抜)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_TNK2_KOMI
                msgI = "売上単価２(税込)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_TNK3_NUKI
                msgI = "売上単価３(税抜)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_TNK3_KOMI
                msgI = "売上単価３(税込)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_TNK4_NUKI
                msgI = "売上単価４(税抜)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_TNK4_KOMI
                msgI = "売上単価４(税込)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.ZAIKO_TNK_NUKI
                msgI = "在庫単価(税抜)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.HGEN_CASE_TNK_NUKI
                msgI = "標準原価単価(税抜)(ケース)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.HURI_CASE_TNK_NUKI
                msgI = "標準売上単価(税抜)(ケース)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.HURI_CASE_TNK_KOMI
                msgI = "標準売上単価(税込)(ケース)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.HGEN_JUR_TNK_NUKI
                msgI = "標準原価単価(税抜)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.HURI_JUR_TNK_NUKI
                msgI = "標準売上単価(税抜)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.HURI_JUR_TNK_KOMI
                msgI = "標準売上単価(税込)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_JUR_TNK1_NUKI
                msgI = "売上単価１(税抜)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_JUR_TNK1_KOMI
                msgI = "売上単価１(税込)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_JUR_TNK2_NUKI
                msgI = "売上単価２(税抜)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_JUR_TNK2_KOMI
                msgI = "売上単価２(税込)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_JUR_TNK3_NUKI
                msgI = "売上単価３(税抜)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_JUR_TNK3_KOMI
                msgI = "売上単価３(税込)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
              Case MyId.URI_JUR_TNK4_NUKI
                msgI = "売上単価４(税抜)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
              Case Else
                msgI = "売上単価４(税込)(重量)  " & "(" & CStr(idx + 1) & "列目)  "
            End Select
            ' An empty cell fails IsNumeric, so an included price column cannot be left blank to
            ' mean zero. Decimals pass, for example 120.5; negatives and values above 999999999
            ' are rejected.
            If Not IsNumeric(dataStr) Then
              PO_ErrMsg = msgI & "が数値ではありません" _
                          & "     値 = " & dataStr
              Exit Try
            End If
            ' Runs only on text that already passed IsNumeric. 0 and 999999999 themselves are
            ' accepted; 999999999.5 is not.
            If CDec(dataStr) < 0 Or CDec(dataStr) > 999999999 Then
              PO_ErrMsg = msgI & "が範囲外(0～" & CStr(999999999) & ")です" _
                 & "     値 = " & dataStr
              Exit Try
            End If

            ' There is no Case Else, because the outer range means one of these 28 members always
            ' matches.
            Select Case m_arrID(idx)
              Case MyId.HGEN_TNK_NUKI
                PO_Struct.HGEN_TNK_NUKI = CDec(dataStr)
              Case MyId.HSIR_TNK_NUKI
                PO_Struct.HSIR_TNK_NUKI = CDec(dataStr)
              Case MyId.HSIR_TNK_KOMI
                PO_Struct.HSIR_TNK_KOMI = CDec(dataStr)
              Case MyId.HURI_TNK_NUKI
                PO_Struct.HURI_TNK_NUKI = CDec(dataStr)
              Case MyId.HURI_TNK_KOMI
                PO_Struct.HURI_TNK_KOMI = CDec(dataStr)
              Case MyId.URI_TNK1_NUKI
                PO_Struct.URI_TNK1_NUKI = CDec(dataStr)
              Case MyId.URI_TNK1_KOMI
                PO_Struct.URI_TNK1_KOMI = CDec(dataStr)
              Case MyId.URI_TNK2_NUKI
                PO_Struct.URI_TNK2_NUKI = CDec(dataStr)
              Case MyId.URI_TNK2_KOMI
                PO_Struct.URI_TNK2_KOMI = CDec(dataStr)
              Case MyId.URI_TNK3_NUKI
                PO_Struct.URI_TNK3_NUKI = CDec(dataStr)
              Case MyId.URI_TNK3_KOMI
                PO_Struct.URI_TNK3_KOMI = CDec(dataStr)
              Case MyId.URI_TNK4_NUKI
                PO_Struct.URI_TNK4_NUKI = CDec(dataStr)
              Case MyId.URI_TNK4_KOMI
                PO_Struct.URI_TNK4_KOMI = CDec(dataStr)
              Case MyId.ZAIKO_TNK_NUKI
                PO_Struct.ZAIKO_TNK_NUKI = CDec(dataStr)
              Case MyId.HGEN_CASE_TNK_NUKI
                PO_Struct.HGEN_CASE_TNK_NUKI = CDec(dataStr)
              Case MyId.HURI_CASE_TNK_NUKI
                PO_Struct.HURI_CASE_TNK_NUKI = CDec(dataStr)
              Case MyId.HURI_CASE_TNK_KOMI
                PO_Struct.HURI_CASE_TNK_KOMI = CDec(dataStr)
              Case MyId.HGEN_JUR_TNK_NUKI
                PO_Struct.HGEN_JUR_TNK_NUKI = CDec(dataStr)
              Case MyId.HURI_JUR_TNK_NUKI
                PO_Struct.HURI_JUR_TNK_NUKI = CDec(dataStr)
              Case MyId.HURI_JUR_TNK_KOMI
                PO_Struct.HURI_JUR_TNK_KOMI = CDec(dataStr)
              Case MyId.URI_JUR_TNK1_NUKI
                PO_Struct.URI_JUR_TNK1_NUKI = CDec(dataStr)
              Case MyId.URI_JUR_TNK1_KOMI
                PO_Struct.URI_JUR_TNK1_KOMI = CDec(dataStr)
              Case MyId.URI_JUR_TNK2_NUKI
                PO_Struct.URI_JUR_TNK2_NUKI = CDec(dataStr)
              Case MyId.URI_JUR_TNK2_KOMI
                PO_Struct.URI_JUR_TNK2_KOMI = CDec(dataStr)
              Case MyId.URI_JUR_TNK3_NUKI
                PO_Struct.URI_JUR_TNK3_NUKI = CDec(dataStr)
              Case MyId.URI_JUR_TNK3_KOMI
                PO_Struct.URI_JUR_TNK3_KOMI = CDec(dataStr)
              Case MyId.URI_JUR_TNK4_NUKI
                PO_Struct.URI_JUR_TNK4_NUKI = CDec(dataStr)
              Case MyId.URI_JUR_TNK4_KOMI
                PO_Struct.URI_JUR_TNK4_KOMI = CDec(dataStr)
            End Select


            '単位
          Case MyId.TANI_NM
            ' Passed through Com06_StrCut with 4 and stored. An empty cell is allowed.
            dataStr = Com06.Com06_StrCut(dataStr, 4, "L", False)
            PO_Struct.TANI_NM = dataStr
            'ケース単位
          Case MyId.CASE_TANI_NM
            dataStr = Com06.Com06_StrCut(dataStr, 4, "L", False)
            PO_Struct.CASE_TANI_NM = dataStr

            '単価区分
          Case MyId.TANKAFL
            ' Only the exact texts "0", "1" or "2" are accepted, and the value is stored in
            ' TANKA_FL.
            If dataStr <> CStr(0) And
               dataStr <> CStr(1) And
               dataStr <> CStr(2) Then
              PO_ErrMsg = "単価区分  (" & CStr(idx + 1) & "列目)  に " & CStr(0) & ", " & CStr(1) & ", " & CStr(2) & " 以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.TANKA_FL = CInt(dataStr)
            '得意先コード
          Case MyId.TOKSK_CD
            ' The lookup runs only for a non-empty cell. GetOtherMaster loaded m_lstToksk because
            ' this column is present.
            If dataStr <> "" Then
              flgRec = False
              For idxRec As Integer = 0 To m_lstToksk.Count - 1
                If m_lstToksk(idxRec).CD.Trim = dataStr Then
                  flgRec = True
                  Exit For
                End If
              Next idxRec
              If flgRec = False Then
                PO_ErrMsg = "得意先ｺｰﾄﾞ  (" & CStr(idx + 1) & "列目)  に未登録のコードが指定されています" _
                          & "     値 = " & dataStr
                Exit Try
              End If
            End If
            PO_Struct.TOKSK_CD = dataStr

          Case MyId.SIRSK_CD
            ' Same rule as TOKSK_CD, using m_lstSirsk.
            If dataStr <> "" Then
              flgRec = False
              For idxRec As Integer = 0 To m_lstSirsk.Count - 1
                If m_lstSirsk(idxRec).CD.Trim = dataStr Then
                  flgRec = True
                  Exit For
                End If
              Next idxRec
              If flgRec = False Then
                PO_ErrMsg = "仕入先ｺｰﾄﾞ  (" & CStr(idx + 1) & "列目)  に未登録のコードが指定されています" _
                     & "     値 = " & dataStr
                Exit Try
              End If
            End If
            PO_Struct.SIRSK_CD = dataStr
          Case MyId.HIRI_SUR
            msgI = "標準入数  (" & CStr(idx + 1) & "列目)  "

            ' An empty cell fails IsNumeric, so a count column included in the file cannot be
            ' blank.
            If IsNumeric(dataStr) = False Then
              PO_ErrMsg = msgI & "が数値ではありません" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            ' The range is checked on CInt, which rounds, while CDec keeps the fraction, so 2.4 is
            ' checked as 2 and stored as 2.4. A value beyond the Integer range throws in CInt and
            ' is reported through the Catch with the exception text.
            If CInt(dataStr) < 0 Or CInt(dataStr) > 999999 Then
              PO_ErrMsg = msgI & "が範囲外です(指定可能範囲　0～" & CStr(999999) & ")" _
                  & "     値 = " & dataStr
              Exit Try
            End If

            ' Stored as Decimal, so a fraction survives even though the range check used a rounded
            ' Integer.
            PO_Struct.HIRI_SUR = CDec(dataStr)
          Case MyId.TANI_JUR
            msgI = "単位重量  (" & CStr(idx + 1) & "列目)  "
            If IsNumeric(dataStr) = False Then
              PO_ErrMsg = msgI & "が数値ではありません" _
                      & "     値 = " & dataStr
              Exit Try
            End If
            ' Same pattern as HIRI_SUR: the range is checked on the rounded Integer, the value is
            ' stored as Decimal, and the limit is 9999999.
            If CInt(dataStr) < 0 Or CInt(dataStr) > 9999999D Then
              PO_ErrMsg = msgI & "が範囲外です(指定可能範囲　0～" & CStr(9999999D) & ")" _
                      & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.TANI_JUR = CDec(dataStr)

            '重量単位
          Case MyId.JUR_TANI_NM
            ' Passed through Com06_StrCut with 4 and stored; no master lookup is made for this
            ' column.
            dataStr = Com06.Com06_StrCut(dataStr, 4, "L", False)
            PO_Struct.JUR_TANI_NM = dataStr

            '金額端数区分
          Case MyId.KNG_HSU_FL
            ' Only the exact texts "0", "1" or "2" are accepted.
            If dataStr <> CStr(0) And
               dataStr <> CStr(1) And
               dataStr <> CStr(2) Then
              PO_ErrMsg = "金額端数区分  (" & CStr(idx + 1) & "列目)  に " & CStr(0) & ", " & CStr(1) & ", " & CStr(2) & " 以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.KNG_HSU_FL = CInt(dataStr)
            '備考
          Case MyId.BIKOU
            ' Passed through Com06_StrCut with 100. An empty cell is allowed and clears the stored
            ' note of an existing record.
            dataStr = Com06.Com06_StrCut(dataStr, 100, "L", False)
            PO_Struct.BIKOU = dataStr
            '備考2
          Case MyId.BIKOU2
            dataStr = Com06.Com06_StrCut(dataStr, 100, "L", False)
            PO_Struct.BIKOU2 = dataStr
            '備考3
          Case MyId.BIKOU3
            dataStr = Com06.Com06_StrCut(dataStr, 100, "L", False)
            PO_Struct.BIKOU3 = dataStr
            '使用区分
          Case MyId.SIYO_KBN
            ' Only the exact texts "0" or "1" are accepted.
            If dataStr <> CStr(0) And
               dataStr <> CStr(1) Then
              PO_ErrMsg = "使用区分  (" & CStr(idx + 1) & "列目)  に " & CStr(0) & ", " & CStr(1) & " 以外の値が指定されています" _
                  & "     値 = " & dataStr
              Exit Try
            End If
            PO_Struct.SIYO_KBN = CInt(dataStr)

          ' An id in m_arrID with no Case here stops the whole import.
          Case Else
            PO_ErrMsg = "指定された項目IDが見つかりません ID=" & CStr(m_arrID(idx))
            Exit Try
        End Select
      Next idx

      '項目相関チェック
      If PO_Struct.ZAIKO_YOUHI = FKDef.genmZaikoYouhi.Need And
         PO_Struct.SOUKO_CD.Trim = "" Then
        ' This runs after the loop, so it also covers values kept from an existing record. Stock
        ' control set to Need without a warehouse code is refused.
        PO_ErrMsg = "在庫管理が必要な場合は倉庫コードを必ず指定してください"
        Exit Try
      End If
      ' Final lot rule. A lot item always uses lot costing for both methods. A normal item that
      ' still carries lot costing, for example from a stored record whose LOT_FL is now 0, falls
      ' back to ZaikoTnk and StandardCost.
      If PO_Struct.LOT_FL = FKDef.genmLotFl.Lot Then
        ' Example: a lot item (LOT_FL equal to genmLotFl.Lot) given TANA_HOU 0 in the file ends
        ' with both methods set to Lot.
        PO_Struct.TANA_HOU = FKDef.genmTanaHou.Lot
        PO_Struct.GENKA_HOU = FKDef.genmGenkaHou.Lot
      Else
        If PO_Struct.TANA_HOU = FKDef.genmTanaHou.Lot Then
          PO_Struct.TANA_HOU = FKDef.genmTanaHou.ZaikoTnk
        End If
        If PO_Struct.GENKA_HOU = FKDef.genmGenkaHou.Lot Then
          PO_Struct.GENKA_HOU = FKDef.genmGenkaHou.StandardCost
        End If
      End If
      ' Debit account fields only matter when the accrual option is Ari and the item is an expense
      ' item (SYOKEIHI_FL = 1). In every other case all nine fields are blanked, whatever the file
      ' held.
      If FK01.gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari OrElse
         PO_Struct.SYOKEIHI_FL = 0 Then

        '未払計上機能：なし　又は 諸経費区分=0（通常商品）

        '借方科目、借方補助科目、借方補助使用フラグを必ず空白セット
        PO_Struct.BUGYO_KARI_KMK = ""
        ' The flags are reset to 0 together with the account texts.
        PO_Struct.BUGYO_KARI_HJO_FL = 0
        PO_Struct.BUGYO_KARI_HJO = ""
        PO_Struct.YAYOI_KARI_KMK = ""
        PO_Struct.YAYOI_KARI_HJO_FL = 0
        PO_Struct.YAYOI_KARI_HJO = ""
        PO_Struct.DAIJIN_KARI_KMK = ""
        PO_Struct.DAIJIN_KARI_HJO_FL = 0
        PO_Struct.DAIJIN_KARI_HJO = ""

      ElseIf FK01.gunyMIHARAI_OPTION = FKDef.genmMiharaiOption.Ari Then
        '未払計上機能：あり、諸経費区分=1（諸経費商品）
        If PO_Struct.SYOKEIHI_FL = 1 Then
          '自社が奉行以外の場合、借方科目が指定されているかチェック
          '自社が弥生以外の場合、借方科目が指定されているかチェック
          '自社が大臣以外の場合、借方科目が指定されているかチェック
          If (FK01.gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Bugyo_i OrElse PO_Struct.BUGYO_KARI_KMK.Trim <> "") AndAlso
             (FK01.gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Yayoi OrElse PO_Struct.YAYOI_KARI_KMK.Trim <> "") AndAlso
             (FK01.gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Daijin OrElse PO_Struct.DAIJIN_KARI_KMK.Trim <> "") Then
          Else
            ' The empty Then branch means all is well. Only the debit account of the software in
            ' FK01.gunyKAIKEI_SOFT must be non-blank; the other two are not checked.
            PO_ErrMsg = "諸経費商品（諸経費区分＝１）の場合、借方科目を必ず指定してください"
            ' Example: with Yayoi configured, a blank YAYOI_KARI_KMK makes the second condition
            ' False, and the row ends here even when the other two accounts are filled.
            Exit Try
          End If
        Else
          '諸経費区分=0(通常商品）
          '借方科目を必ず空白セット
          PO_Struct.BUGYO_KARI_KMK = ""
          ' This branch clears only the account texts. The flag alignment and sub-account checks
          ' below still run.
          PO_Struct.YAYOI_KARI_KMK = ""
          PO_Struct.DAIJIN_KARI_KMK = ""
        End If
        '補助使用フラグセット
        '全てのKBを奉行にそろえる
        Select Case FK01.gunyKAIKEI_SOFT
          ' The sub-account flag of the configured software is copied to the other two, so all
          ' three flags end up equal.
          Case FKDef.genmKaikeiSoft.Bugyo_i
            ' Example: with Bugyo_i configured and BUGYO_KARI_HJO_FL set to 1, the Yayoi and
            ' Daijin flags become 1 too, whatever their columns held.
            PO_Struct.YAYOI_KARI_HJO_FL = PO_Struct.BUGYO_KARI_HJO_FL
            PO_Struct.DAIJIN_KARI_HJO_FL = PO_Struct.BUGYO_KARI_HJO_FL
          Case FKDef.genmKaikeiSoft.Yayoi
            PO_Struct.BUGYO_KARI_HJO_FL = PO_Struct.YAYOI_KARI_HJO_FL
            PO_Struct.DAIJIN_KARI_HJO_FL = PO_Struct.YAYOI_KARI_HJO_FL
          Case FKDef.genmKaikeiSoft.Daijin
            PO_Struct.BUGYO_KARI_HJO_FL = PO_Struct.DAIJIN_KARI_HJO_FL
            PO_Struct.YAYOI_KARI_HJO_FL = PO_Struct.DAIJIN_KARI_HJO_FL
        End Select
        '補助フラグ = 1の場合の補助科目存在チェック
        If (FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Bugyo_i AndAlso
            PO_Struct.BUGYO_KARI_HJO_FL = 1 AndAlso
            PO_Struct.BUGYO_KARI_HJO.Trim = "") OrElse
           (FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi AndAlso
            PO_Struct.YAYOI_KARI_HJO_FL = 1 AndAlso
            PO_Struct.YAYOI_KARI_HJO.Trim = "") OrElse
           (FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Daijin AndAlso
            PO_Struct.DAIJIN_KARI_HJO_FL = 1 AndAlso
            PO_Struct.DAIJIN_KARI_HJO.Trim = "") Then
          ' With flag 1 the configured software's sub-account must be given.
          PO_ErrMsg = "補助使用ﾌﾗｸﾞ=1の場合、補助科目を必ず指定してください"
          ' The flags have just been aligned, so only the configured software's flag and
          ' sub-account text decide this check.
          Exit Try
        End If
        If (FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Bugyo_i AndAlso
            PO_Struct.BUGYO_KARI_HJO_FL = 0) OrElse
           (FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Yayoi AndAlso
            PO_Struct.YAYOI_KARI_HJO_FL = 0) OrElse
           (FK01.gunyKAIKEI_SOFT = FKDef.genmKaikeiSoft.Daijin AndAlso
            PO_Struct.DAIJIN_KARI_HJO_FL = 0) Then
          ' With flag 0 all three sub-accounts are cleared, not only the configured one.
          PO_Struct.BUGYO_KARI_HJO = ""
          PO_Struct.YAYOI_KARI_HJO = ""
          PO_Struct.DAIJIN_KARI_HJO = ""
        End If
      End If
      ' Cleared so that a row that passes returns an empty message.
      PO_ErrMsg = ""
      ' For an existing record, TRK_YMD is left as loaded, and only MNT_YMD and INPMAN are set
      ' here.
      If m_existMyRec Then
        '既存データの場合、以下の項目はDBの値をセット
        ' TRK_YMD     : 初期入力年月日
        PO_Struct.MNT_YMD = gcnnMain.GetSvrTime(False)            '更新年月日
        ' INPMAN comes from the global gstrInpMan for new and existing records alike.
        PO_Struct.INPMAN = gstrInpMan              '入力者
      Else
        PO_Struct.MNT_YMD = gcnnMain.GetSvrTime(False)           '更新年月日
        ' For a new record, MNT_YMD and TRK_YMD come from two separate GetSvrTime calls.
        PO_Struct.TRK_YMD = gcnnMain.GetSvrTime(False)           '初期登録年月日
        PO_Struct.INPMAN = gstrInpMan           '入力者

      End If

      ' Reached only after every column and cross-field rule has passed.
      RtnVal = 0
      Exit Try

    Catch ex As Exception
      Dim oTrace As New StackTrace
      Dim oFrame As StackFrame = oTrace.GetFrame(0)
      PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                  oFrame.GetMethod.ReflectedType.ToString & vbCrLf &
                  oFrame.GetMethod.Name
    Finally
    End Try

    Return RtnVal

  End Function

  '行単位で1行のデータをDBに反映する
  Private Function Kousin(ByRef PI_Struct As CLS_M52_Hin.gtypHin, ByRef PO_ErrMsg As String) As Integer

    Dim FncNm As String = "Kousin"
    ' Writes the record that CheckDataLine prepared: it inserts when m_existMyRec is False,
    ' updates otherwise, and counts the row in m_insCnt or m_updCnt. It returns 0 on success and
    ' -255 when the write gives a negative result or throws. It leaves the caller's transaction
    ' alone.
    Dim RtnVal As Integer = -255
    Dim sqlRtn As Integer
    Try

      PO_ErrMsg = ""

      ' m_existMyRec was set by CheckDataLine for this same row, so Kousin must be called right
      ' after CheckDataLine for the row it checked.
      If m_existMyRec = False Then
        '-------------------------------------------------------------------------
        '   入力チェックＯＫ時の本登録処理
        '-------------------------------------------------------------------------
        sqlRtn = m_clsHin.FncInsert(PI_Struct, False, PO_ErrMsg)
        If sqlRtn < 0 Then
          Exit Try
        End If
        '処理件数加算
        m_insCnt += 1
      Else
        'レコード存在（更新モード）
        '-------------------------------------------------------------------------
        '　入力データをマスタに書き込む
        '-------------------------------------------------------------------------
        sqlRtn = m_clsHin.FncUpdate(PI_Struct, False, PO_ErrMsg)
        If sqlRtn < 0 Then
          Exit Try
        End If
        '処理件数加算
        m_updCnt += 1
      End If

      RtnVal = 0
      Exit Try
    Catch ex As Exception
      Dim oTrace As New StackTrace
      Dim oFrame As StackFrame = oTrace.GetFrame(0)
      PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                  oFrame.GetMethod.ReflectedType.ToString & vbCrLf &
                  oFrame.GetMethod.Name
    Finally
    End Try
    Return RtnVal

  End Function

  '商品マスタインポート項目一覧をListView風にセットする
  Public Function SetListHinItem(ByRef PO_ListView As ListView, ByRef PO_ErrMsg As String) As Integer
    ' Fills PO_ListView with one item per importable column, in MyId order, each with a label and
    ' a tooltip of accepted values. Which accounting columns appear depends on
    ' FK01.gunyMIHARAI_OPTION and FK01.gunyKAIKEI_SOFT at call time, so a list built earlier does
    ' not follow later changes to them.
    Dim FncNm As String = "SetListHinItem"
    Dim RtnVal As Integer = -255

    Try

      PO_ErrMsg = ""
      ' A Nothing list view returns -255 with a system-error message before any item is touched.
      If PO_ListView Is Nothing Then
        PO_ErrMsg = "システムエラーです。インポート項目の設定先がNothingです"
        Exit Try
      End If

      ' Existing items are removed first, so calling this again rebuilds the list instead of
      ' appending to it.
      PO_ListView.Items.Clear()
      Dim lstvitm As ListViewItem
      ' Every MyId except HIN_CD is listed. Columns for the expense option, and accounting columns
      ' for software other than the configured one, are skipped with Continue For.
      For idx As Integer = 0 To MyId.ListEnd - 1
        ' A new item is created for every idx. Items skipped by Continue For are simply never
        ' added.
        lstvitm = New ListViewItem
        Select Case idx
          Case MyId.HIN_CD
            Continue For
          Case MyId.HIN_KM
            lstvitm.Text = "商品カナ名"
            ' These tooltips begin with a line break, so the first visible tooltip line is the
            ' size note.
            lstvitm.ToolTipText = vbCrLf & CStr(40) & " ﾊﾞｲﾄまで"
          Case MyId.HIN_NM
            lstvitm.Text = "品名"
            lstvitm.ToolTipText = vbCrLf & CStr(40) & " ﾊﾞｲﾄまで"
          Case MyId.HIN_NM2
            ' The label for HIN_NM2 is read from gstrKIKAKU_TITLE rather than a fixed text.
            lstvitm.Text = gstrKIKAKU_TITLE
            lstvitm.ToolTipText = vbCrLf & CStr(20) & " ﾊﾞｲﾄまで"
          Case MyId.HIN_RM
            lstvitm.Text = "商品略名"
            lstvitm.ToolTipText = vbCrLf & CStr(20) & " ﾊﾞｲﾄまで"
          Case MyId.JIGYOU_CD
            lstvitm.Text = "事業所コード"
            lstvitm.ToolTipText += vbCrLf & "事業所マスタに登録済みのコードを指定"
          Case MyId.SOUKO_CD
            lstvitm.Text = "倉庫コード"
            lstvitm.ToolTipText += vbCrLf & "倉庫マスタに登録済みのコードを指定"
          Case MyId.LOT_FL
            lstvitm.Text = "ロット区分"
            lstvitm.ToolTipText += vbCrLf & "数字を指定"
            lstvitm.ToolTipText += vbCrLf & "0:通常商品　1:ロット商品"
          Case MyId.JUR_HISSU_FL
            lstvitm.Text = "ロット商品の売上原単価"
            lstvitm.ToolTipText += vbCrLf & "数字を指定"
            lstvitm.ToolTipText += vbCrLf & "0:数量単価　1:重量単価"
          Case MyId.HIN_BNR_CD1 To MyId.HIN_BNR_CD6
            ' The label number comes from the enum offset, so HIN_BNR_CD3 gives 3.
            lstvitm.Text = "商品分類コード" & CStr(idx - MyId.HIN_BNR_CD1 + 1)
            lstvitm.ToolTipText += vbCrLf & "商品分類マスタ" & CStr(idx - MyId.HIN_BNR_CD1 + 1) & "に登録済みのコードを指定"
          Case MyId.SYOKEIHI_FL
            ' Hidden unless the accrual option is Ari, matching CheckDataLine, which blanks all
            ' debit fields when the option is not Ari.
            If FK01.gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari Then Continue For

            lstvitm.Text = "諸経費区分"
            lstvitm.ToolTipText += vbCrLf & "数字を指定"
            lstvitm.ToolTipText += vbCrLf & "　0:通常商品　1:諸経費商品"
          Case MyId.BUGYO_KARI_KMK, MyId.BUGYO_KARI_HJO_FL, MyId.BUGYO_KARI_HJO
            ' Shown only when the accrual option is Ari and Bugyo_i is configured. With Yayoi
            ' configured, for example, these three items are left out.
            If FK01.gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari OrElse
              FK01.gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Bugyo_i Then Continue For

            Select Case idx
              Case MyId.BUGYO_KARI_KMK
                lstvitm.Text = "奉行_借方科目"
                lstvitm.ToolTipText += vbCrLf & "半角文字のみ。" & CStr(4) & "ﾊﾞｲﾄまで"
                lstvitm.ToolTipText += vbCrLf & "諸経費商品（諸経費区分＝１）のみ指定有効"
                lstvitm.ToolTipText += vbCrLf & "諸経費商品（諸経費区分＝１）の場合指定必須"
              Case MyId.BUGYO_KARI_HJO_FL
                lstvitm.Text = "奉行_借方補助使用ﾌﾗｸﾞ"
                lstvitm.ToolTipText += vbCrLf & "数字を指定"
                lstvitm.ToolTipText += vbCrLf & "　0:使用しない　1:使用する"
              Case MyId.BUGYO_KARI_HJO
                lstvitm.Text = "奉行_借方補助"
                lstvitm.ToolTipText += vbCrLf & "半角文字のみ。" & CStr(4) & "ﾊﾞｲﾄまで"
                lstvitm.ToolTipText += vbCrLf & "奉行_借方補助使用ﾌﾗｸﾞを使用する（＝１）場合のみ有効"
                lstvitm.ToolTipText += vbCrLf & "奉行_借方補助使用ﾌﾗｸﾞを使用する（＝１）場合は指定必須"
            End Select
          Case MyId.YAYOI_KARI_KMK, MyId.YAYOI_KARI_HJO_FL, MyId.YAYOI_KARI_HJO
            If FK01.gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari OrElse
              FK01.gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Yayoi Then Continue For

            Select Case idx
              Case MyId.YAYOI_KARI_KMK
                lstvitm.Text = "弥生_借方科目"
                lstvitm.ToolTipText += vbCrLf & CStr(24) & "ﾊﾞｲﾄまで"
                lstvitm.ToolTipText += vbCrLf & "諸経費商品（諸経費区分＝１）のみ指定有効"
                lstvitm.ToolTipText += vbCrLf & "諸経費商品（諸経費区分＝１）の場合指定必須"
              Case MyId.YAYOI_KARI_HJO_FL
                lstvitm.Text = "弥生_借方補助使用ﾌﾗｸﾞ"
                lstvitm.ToolTipText += vbCrLf & "数字を指定"
                lstvitm.ToolTipText += vbCrLf & "　0:使用しない　1:使用する"
              Case MyId.YAYOI_KARI_HJO
                lstvitm.Text = "弥生_借方補助"
                lstvitm.ToolTipText += vbCrLf & CStr(24) & "ﾊﾞｲﾄまで"
                lstvitm.ToolTipText += vbCrLf & "弥生_借方補助使用ﾌﾗｸﾞを使用する（＝１）場合のみ有効"
                lstvitm.ToolTipText += vbCrLf & "弥生_借方補助使用ﾌﾗｸﾞを使用する（＝１）場合は指定必須"
            End Select
          Case MyId.DAIJIN_KARI_KMK, MyId.DAIJIN_KARI_HJO_FL, MyId.DAIJIN_KARI_HJO
            If FK01.gunyMIHARAI_OPTION <> FKDef.genmMiharaiOption.Ari OrElse
               FK01.gunyKAIKEI_SOFT <> FKDef.genmKaikeiSoft.Daijin Then Continue For

            Select Case idx
              Case MyId.DAIJIN_KARI_KMK
                lstvitm.Text = "大臣_借方科目"
                lstvitm.ToolTipText += vbCrLf & "半角文字のみ。" & CStr(4) & "ﾊﾞｲﾄまで"
                lstvitm.ToolTipText += vbCrLf & "諸経費商品（諸経費区分＝１）のみ指定有効"
                lstvitm.ToolTipText += vbCrLf & "諸経費商品（諸経費区分＝１）の場合指定必須"
              Case MyId.DAIJIN_KARI_HJO_FL
                lstvitm.Text = "大臣_借方補助使用ﾌﾗｸﾞ"
                lstvitm.ToolTipText += vbCrLf & "数字を指定"
                lstvitm.ToolTipText += vbCrLf & "　0:使用しない　1:使用する"
              Case MyId.DAIJIN_KARI_HJO
                lstvitm.Text = "大臣_借方補助"
                lstvitm.ToolTipText += vbCrLf & "半角文字のみ。" & CStr(4) & "ﾊﾞｲﾄまで"
                lstvitm.ToolTipText += vbCrLf & "大臣_借方補助使用ﾌﾗｸﾞを使用する（＝１）場合のみ有効"
                lstvitm.ToolTipText += vbCrLf & "大臣_借方補助使用ﾌﾗｸﾞを使用する（＝１）場合は指定必須"
            End Select
          Case MyId.ZAIKO_YOUHI
            lstvitm.Text = "在庫管理要否"
            lstvitm.ToolTipText += vbCrLf & "「不要」か「必要」のいずれかを指定"
          Case MyId.KAKERITU_YOUHI
            lstvitm.Text = "掛率使用要否"
            lstvitm.ToolTipText += vbCrLf & "「不要」か「必要」のいずれかを指定"
          Case MyId.HIN_KBN1 To MyId.HIN_KBN5
            ' Example: HIN_KBN4 is 30 and HIN_KBN1 is 27, giving 商品区分4.
            lstvitm.Text = "商品区分" & CStr(idx - MyId.HIN_KBN1 + 1)
            lstvitm.ToolTipText += vbCrLf & "半角1文字のみ"
          Case MyId.KAZEI_URICD
            lstvitm.Text = "課税区分売上コード"
            lstvitm.ToolTipText += vbCrLf & "登録済みの課税区分コードを指定"
            lstvitm.ToolTipText += vbCrLf & "A2:課税売上　A9:非課税売上"
          Case MyId.KAZEI_SIRCD
            lstvitm.Text = "課税区分仕入コード"
            lstvitm.ToolTipText += vbCrLf & "登録済みの課税区分コードを指定"
            lstvitm.ToolTipText += vbCrLf & "Q2:課税仕入　Q9:非課税仕入"
          Case MyId.TANA_HOU
            lstvitm.Text = "棚卸評価法"
            lstvitm.ToolTipText += vbCrLf & "数字を指定"
            ' The TANA_HOU tooltip lists 3, as in CheckDataLine's accepted set; the GENKA_HOU
            ' tooltip below omits it, matching its own check.
            lstvitm.ToolTipText += vbCrLf & "0:標準原価　1:最終仕入　12:倉庫別移動平均  21:ロット原価  3:在庫単価"
            lstvitm.ToolTipText += vbCrLf
            lstvitm.ToolTipText += vbCrLf & "ロット区分＝ロットの場合、ロット原価固定"
            lstvitm.ToolTipText += vbCrLf & "ロット区分＝通常商品の場合、ロット原価は指定不可"
          Case MyId.GENKA_HOU
            lstvitm.Text = "売上原価計算法"
            lstvitm.ToolTipText += vbCrLf & "数字を指定"
            lstvitm.ToolTipText += vbCrLf & "0:標準原価　1:最終仕入　12:倉庫別移動平均  21:ロット原価"
            lstvitm.ToolTipText += vbCrLf
            lstvitm.ToolTipText += vbCrLf & "ロット区分＝ロットの場合、ロット原価固定"
            lstvitm.ToolTipText += vbCrLf & "ロット区分＝通常商品の場合、ロット原価は指定不可"
          Case MyId.HGEN_TNK_NUKI To MyId.URI_JUR_TNK4_KOMI

            ' These are the same 28 labels as CheckDataLine's messages, with Case Else covering
            ' URI_JUR_TNK4_KOMI.
            Select Case idx
              Case MyId.HGEN_TNK_NUKI
                lstvitm.Text = "標準原価単価(税抜)"
              Case MyId.HSIR_TNK_NUKI
                lstvitm.Text = "標準仕入単価(税抜)"
              Case MyId.HSIR_TNK_KOMI
                lstvitm.Text = "標準仕入単価(税込)"
              Case MyId.HURI_TNK_NUKI
                lstvitm.Text = "標準売上単価(税抜)"
              Case MyId.HURI_TNK_KOMI
                lstvitm.Text = "標準売上単価(税込)"
              Case MyId.URI_TNK1_NUKI
                lstvitm.Text = "売上単価１(税抜)"
              Case MyId.URI_TNK1_KOMI
                lstvitm.Text = "売上単価１(税込)"
              Case MyId.URI_TNK2_NUKI
                lstvitm.Text = "売上単価２(税抜)"
              Case MyId.URI_TNK2_KOMI
                lstvitm.Text = "売上単価２(税込)"
              Case MyId.URI_TNK3_NUKI
                lstvitm.Text = "売上単価３(税抜)"
              Case MyId.URI_TNK3_KOMI
                lstvitm.Text = "売上単価３(税込)"
              Case MyId.URI_TNK4_NUKI
                lstvitm.Text = "売上単価４(税抜)"
              Case MyId.URI_TNK4_KOMI
                lstvitm.Text = "売上単価４(税込)"
              Case MyId.ZAIKO_TNK_NUKI
                lstvitm.Text = "在庫単価(税抜)"
              Case MyId.HGEN_CASE_TNK_NUKI
                lstvitm.Text = "標準原価単価(税抜)(ケース)"
              Case MyId.HURI_CASE_TNK_NUKI
                lstvitm.Text = "標準売上単価(税抜)(ケース)"
              Case MyId.HURI_CASE_TNK_KOMI
                lstvitm.Text = "標準売上単価(税込)(ケース)"
              Case MyId.HGEN_JUR_TNK_NUKI
                lstvitm.Text = "標準原価単価(税抜)(重量)"
              Case MyId.HURI_JUR_TNK_NUKI
                lstvitm.Text = "標準売上単価(税抜)(重量)"
              Case MyId.HURI_JUR_TNK_KOMI
                lstvitm.Text = "標準売上単価(税込)(重量)"
              Case MyId.URI_JUR_TNK1_NUKI
                lstvitm.Text = "売上単価１(税抜)(重量)"
              Case MyId.URI_JUR_TNK1_KOMI
                lstvitm.Text = "売上単価１(税込)(重量)"
              Case MyId.URI_JUR_TNK2_NUKI
                lstvitm.Text = "売上単価２(税抜)(重量)"
              Case MyId.URI_JUR_TNK2_KOMI
                lstvitm.Text = "売上単価２(税込)(重量)"
              Case MyId.URI_JUR_TNK3_NUKI
                lstvitm.Text = "売上単価３(税抜(重量))"
              Case MyId.URI_JUR_TNK3_KOMI
                lstvitm.Text = "売上単価３(税込)(重量)"
              Case MyId.URI_JUR_TNK4_NUKI
                lstvitm.Text = "売上単価４(税抜)(重量)"
              Case Else
                lstvitm.Text = "売上単価４(税込)(重量)"
            End Select
            lstvitm.ToolTipText += vbCrLf & "数値を指定"
            ' Matches the 0 to 999999999 range that CheckDataLine enforces for each price column.
            lstvitm.ToolTipText += vbCrLf & "0～" & CStr(999999999D)

          Case MyId.TANI_NM
            lstvitm.Text = "単位"
            lstvitm.ToolTipText = vbCrLf & CStr(4) & " ﾊﾞｲﾄまで"
          Case MyId.TOKSK_CD
            lstvitm.Text = "得意先コード"
            lstvitm.ToolTipText += vbCrLf & "得意先マスタに登録済みのコードを指定"
          Case MyId.SIRSK_CD
            lstvitm.Text = "仕入先コード"
            lstvitm.ToolTipText += vbCrLf & "仕入先マスタに登録済みのコードを指定"
          Case MyId.HIRI_SUR
            lstvitm.Text = "標準入数"
            lstvitm.ToolTipText += vbCrLf & "数値を指定"
            ' Matches the HIRI_SUR range check in CheckDataLine.
            lstvitm.ToolTipText += vbCrLf & "0～" & CStr(999999)
          Case MyId.TANI_JUR
            lstvitm.Text = "単位重量"
            lstvitm.ToolTipText += vbCrLf & "数値を指定"
            lstvitm.ToolTipText += vbCrLf & "0～" & CStr(9999999D)
          Case MyId.JUR_TANI_NM
            lstvitm.Text = "重量単位"
            lstvitm.ToolTipText += vbCrLf & "単位マスタに登録済みのコードを指定"
          Case MyId.CASE_TANI_NM
            lstvitm.Text = "ケース単位"
            lstvitm.ToolTipText = vbCrLf & CStr(4) & " ﾊﾞｲﾄまで"
          Case MyId.TANKAFL
            lstvitm.Text = "単価区分"
            lstvitm.ToolTipText += vbCrLf & "数字を指定"
            lstvitm.ToolTipText += vbCrLf & "0:数量　1:ケース　2:重量"
          Case MyId.KNG_HSU_FL
            lstvitm.Text = "金額端数区分"
            lstvitm.ToolTipText += vbCrLf & "数字を指定"
            lstvitm.ToolTipText += vbCrLf & "0:切捨 1:切上 2:四捨五入"
          Case MyId.BIKOU
            lstvitm.Text = "備考"
            lstvitm.ToolTipText += vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"
          Case MyId.BIKOU2
            lstvitm.Text = "備考2"
            lstvitm.ToolTipText += vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"
          Case MyId.BIKOU3
            lstvitm.Text = "備考3"
            lstvitm.ToolTipText += vbCrLf & CStr(100) & " ﾊﾞｲﾄまで"
          Case MyId.SIYO_KBN
            lstvitm.Text = "使用区分"
            lstvitm.ToolTipText += vbCrLf & "数字を指定"
            lstvitm.ToolTipText += vbCrLf & "0:使用しない　1:使用する"
        End Select

        ' Tag holds the MyId value of this row.
        lstvitm.Tag = idx
        ' Items are added in MyId order, so the list order follows the enum.
        PO_ListView.Items.Add(lstvitm)
      Next idx

      ' Success is returned only after the loop has finished for all ids.
      RtnVal = 0
      Exit Try
    Catch ex As Exception
      Dim oTrace As New StackTrace
      Dim oFrame As StackFrame = oTrace.GetFrame(0)
      PO_ErrMsg = ex.Message & vbCrLf & vbCrLf &
                  oFrame.GetMethod.ReflectedType.ToString & vbCrLf &
                  oFrame.GetMethod.Name
    Finally
    End Try
    Return RtnVal

  End Function


End Module

Imports FarPoint.Win.Spread

''' <summary>
''' 売上明細表 メイン画面。帳票（標準の条件・保存した条件）を選び、売上日・並べ替え・抽出条件を
''' 指定して検索（F1）し、明細（帳票の表示項目）または合計（計・会社計の行つき）を一覧に出す。
''' 条件の保存・削除、データ出力（F9、項目は FK12 で選ぶ）、印刷（F10）、エクセル（F11）。
''' 画面と処理の共通部分は FRM_COM_Meisai。ここにはこの帳票の抽出条件の行、データ出力の項目、標準の条件と、
''' 条件（m_Joken）・データモジュール（MDL_LU01_001）の呼び出しを置く。
''' </summary>
Public Class FRM_LU01_001

    ''' <summary>抽出条件の行：見出し、条件（From）の項目、範囲の終わり（To）の項目（Joken の名前）</summary>
    Private Shared ReadOnly C_JOKEN_ITEMS As String(,) = {
        {"伝票No", "DenNoFr", "DenNoTo"}, {"売上計上済", "KeijoOn", ""}, {"売上未計上", "KeijoOff", ""}, {"事業所", "JigyouCd", ""}, {"部課", "BukaCd", ""},
        {"担当者", "TanCd", ""}, {"得意先", "TokskCd", ""}, {"納入先", "NounyuCd", ""}, {"請求締日", "SimeYmd", ""}, {"ご担当者", "Gotantou_Like", ""},
        {"先方注文No", "TokskTno_Like", ""}, {"地区", "TikuCd", ""}, {"件名", "Kenmei_Like", ""}, {"摘要", "Tekiyou_Like", ""}, {"メモ", "Memo_Like", ""},
        {"入力者", "InpmanCd", ""}, {"更新日", "ChgYmdFr", "ChgYmdTo"}, {"伝区", "DenkuCd", ""}, {"倉庫", "SoukoCd", ""}, {"受注No", "JyuNoFr", "JyuNoTo"},
        {"商品", "HinCdFr", "HinCdTo"}, {"品名", "Hinmei_Like", ""}, {"規格・型番", "HinNm2_Like", ""}, {"賞味期限", "SellByYmdFr", "SellByYmdTo"},
        {"入数", "IriSurFr", "IriSurTo"}, {"ケース数", "CaseSurFr", "CaseSurTo"}, {"課税区分", "KazeiCd", ""}, {"重量", "JurFr", "JurTo"},
        {"数量", "SurFr", "SurTo"}, {"単価", "TankaFr", "TankaTo"}, {"金額", "KinFr", "KinTo"}, {"LotNo", "LotNoFr", "LotNoTo"},
        {"Lot連番", "LotRenbanFr", "LotRenbanTo"}, {"備考", "Bikou_Like", ""}, {"マーク（1:あり 0:なし）", "Mark", ""},
        {"得意先区分１", "TokskKbn1", ""}, {"得意先区分２", "TokskKbn2", ""}, {"得意先区分３", "TokskKbn3", ""}, {"得意先区分４", "TokskKbn4", ""}, {"得意先区分５", "TokskKbn5", ""},
        {"得意先分類１", "TokskBnrCd1", ""}, {"得意先分類２", "TokskBnrCd2", ""}, {"得意先分類３", "TokskBnrCd3", ""}, {"得意先分類４", "TokskBnrCd4", ""}, {"得意先分類５", "TokskBnrCd5", ""},
        {"得意先締日", "TokskSime", ""}, {"入金グループ", "NyukinGrpKbn", ""}, {"得意先事業所", "TokJigyouCd", ""}, {"得意先部課", "TokBukaCd", ""}, {"得意先担当者", "TokTanCd", ""},
        {"ﾛｯﾄ区分（通常商品）", "LotFl_Normal", ""}, {"ﾛｯﾄ区分（ﾛｯﾄ商品）", "LotFl_Lot", ""},
        {"商品区分１", "HinKbn1", ""}, {"商品区分２", "HinKbn2", ""}, {"商品区分３", "HinKbn3", ""}, {"商品区分４", "HinKbn4", ""}, {"商品区分５", "HinKbn5", ""},
        {"商品分類１", "HinBnrCd1", ""}, {"商品分類２", "HinBnrCd2", ""}, {"商品分類３", "HinBnrCd3", ""},
        {"商品分類４", "HinBnrCd4", ""}, {"商品分類５", "HinBnrCd5", ""}, {"商品分類６", "HinBnrCd6", ""},
        {"消込　全額消込済", "KesiAll", ""}, {"消込　未消込", "KesiZan", ""}, {"税込み", "ZeiKomi", ""},
        {"請求時一括税出力法（0:伝票 1:行）", "ZeiSyutuHou", ""}, {"メモ行表示", "MeisaiMemo", ""}, {"並べ替え1改ページ", "KaiPage", ""}}

    ''' <summary>データ出力の項目：見出し、SQL の列（GetExportData の表の別名で）</summary>
    Private Shared ReadOnly C_EXPORT_COLS As String(,) = {
        {"伝票No", "H.DEN_NO"}, {"売上日", "H.DEN_YMD"}, {"請求締日", "H.SIME_YMD"}, {"得意先ｺｰﾄﾞ", "H.TOKSK_CD"}, {"得意先名１", "H.TOKSK_NM1"},
        {"得意先略名", "TK.TOKSK_RM"}, {"請求先ｺｰﾄﾞ", "H.SEQSK_CD"}, {"請求先略名", "SEQ.TOKSK_RM"}, {"事業所", "JG.JIGYOU_RM"}, {"部課", "BK.BUKA_NM"},
        {"担当者ｺｰﾄﾞ", "H.TAN_CD"}, {"担当者名", "TN.TAN_RM"}, {"納入先名１", "H.NOUNYU_NM1"}, {"地区名", "TI.TIKU_NM"}, {"件名", "H.KENMEI"},
        {"メモ", "H.MEMO"}, {"行No", "B.LINE_NO"}, {"伝区", "DN.DENKU_RM"}, {"商品ｺｰﾄﾞ", "B.HIN_CD"}, {"品名", "B.HIN_NM1"}, {"型番・規格", "B.KIKAKU"},
        {"倉庫", "SO.SOUKO_RM"}, {"LotNo", "B.LOT_NO"}, {"数量", "B.SUR"}, {"重量", "B.JUR"}, {"単位", "B.TANI_NM"}, {"単価", "B.TANKA"},
        {"税抜金額", "B.ZEIOFF"}, {"金額", "B.KIN"}, {"原価", "B.GEN_ZEIOFF"}, {"粗利", "(B.ZEIOFF - B.GEN_ZEIOFF) AS ARARI"},
        {"未消込額", "ISNULL(KESI.MIKESI_KIN, 0) AS MIKESI_KIN"}, {"受注No", "B.JYU_NO"}, {"備考１", "B.BIKOU"}, {"備考２", "B.BIKOU2"},
        {"商品分類１", "HNB1.HIN_BNR_NM"}, {"得意先分類１", "TKB1.TOKSK_BNR_NM"}}

    ''' <summary>
    ''' InitializeComponent runs first, so the designer's controls exist before InitMeisai hands the
    ''' shared base this report's title, the limit on saved conditions, the conversion macro book
    ''' and macro, the condition rows, the export columns and the standard report names.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The standard names go in this order: the three two-line reports, then the three one-line
        ' reports, then the two totals reports. All eight are constants in MDL_LU01_Main.
        InitMeisai(C_MSGBOX_TITLE, C_USER_JOKEN_MAX, C_XLS_CONVERT_FILENM, C_XLS_CONVERT_MACRONM, C_JOKEN_ITEMS, C_EXPORT_COLS,
                   {C_DEFAULT_JOKEN_TOK_2, C_DEFAULT_JOKEN_HIN_2, C_DEFAULT_JOKEN_TAN_2, C_DEFAULT_JOKEN_TOK_1,
                    C_DEFAULT_JOKEN_HIN_1, C_DEFAULT_JOKEN_TAN_1, C_DEFAULT_JOKEN_GOKEI, C_DEFAULT_JOKEN_GOKEI_ZEI})
    End Sub

#Region "条件・データモジュール（MDL_LU01_001）"
    ''' <summary>
    ''' Joken is a structure, so Get returns a boxed copy of the module-wide m_Joken. The base
    ''' class's changes reach m_Joken only after it assigns the value back through Set.
    ''' </summary>
    Protected Overrides Property JokenData As ValueType
        Get
            Return m_Joken
        End Get
        Set(ByVal Value As ValueType)
            ' CType unboxes here, so a value of any type other than MDL_LU01_001.Joken throws
            ' InvalidCastException and m_Joken keeps its old value.
            m_Joken = CType(Value, MDL_LU01_001.Joken)
        End Set
    End Property

    ''' <summary>
    ''' Returns the module's own list, not a copy, so names the base adds or removes are what
    ''' MDL_LU01_Main holds.
    ''' </summary>
    Protected Overrides ReadOnly Property DefaultJoken As List(Of String)
        Get
            Return m_defaultJoken
        End Get
    End Property

    ''' <summary>
    ''' How many entries at the head of DefaultJoken are standard reports; the entries after them
    ''' are saved conditions.
    ''' </summary>
    Protected Overrides Property DefaultJokenCount As Integer
        Get
            Return m_DefaultJokenCount
        End Get
        Set(ByVal Value As Integer)
            m_DefaultJokenCount = Value
        End Set
    End Property

    ''' <summary>
    ''' This property and FrmSyori only forward to fields of MDL_LU01_Main, so the value lives as
    ''' long as the program and is shared with the data module.
    ''' </summary>
    Protected Overrides Property ExcelTemplateNm As String
        Get
            Return m_ExcelTemplateNm
        End Get
        Set(ByVal Value As String)
            m_ExcelTemplateNm = Value
        End Set
    End Property

    ''' <summary>
    ''' The processing screen is kept in a public module field, where MDL_LU01_001 can reach it
    ''' while it gathers data.
    ''' </summary>
    Protected Overrides Property FrmSyori As FRM_COM09_001
        Get
            Return m_frmSyori
        End Get
        Set(ByVal Value As FRM_COM09_001)
            m_frmSyori = Value
        End Set
    End Property

    ''' <summary>
    ''' This form has three sort keys, and the data module fills all three combos.
    ''' </summary>
    Protected Overrides Sub SetSortCombo()
        MDL_LU01_001.SetSortCombo(cboKey1, cboKey2, cboKey3)
    End Sub

    ''' <summary>
    ''' Saved conditions and standard ones are loaded by separate routines, both keyed by name; the
    ''' standard names are the C_DEFAULT_JOKEN_ constants.
    ''' </summary>
    Protected Overrides Function SetUserJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LU01_001.SetUserJoken(PI_JokenNm, PO_ErrMsg)
    End Function

    Protected Overrides Function SetDefaultJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LU01_001.SetDefaultJoken(PI_JokenNm, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' Saves the module-wide m_Joken, the same structure JokenData hands to the base, under the
    ''' given name.
    ''' </summary>
    Protected Overrides Function SaveUserJoken(ByRef PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LU01_001.SaveUserJoken(PI_JokenNm, m_Joken, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' GetData returns the detail rows and GetGokeiData the totals. Each fills PO_ds and returns
    ''' the data module's code, with its message in PO_ErrMsg.
    ''' </summary>
    Protected Overrides Function GetData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LU01_001.GetData(PO_ds, PO_ErrMsg)
    End Function

    Protected Overrides Function GetGokeiData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LU01_001.GetGokeiData(PO_ds, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' Export rows use the columns of C_EXPORT_COLS, whose table aliases must match this query.
    ''' </summary>
    Protected Overrides Function GetExportData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LU01_001.GetExportData(PO_ds, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' Any setting other than meisai counts as totals. For example, SyukeiGokei = meisai gives
    ''' False, and every other enmSyukei value gives True.
    ''' </summary>
    Protected Overrides Function IsGokei() As Boolean
        Return m_Joken.SyukeiGokei <> MDL_LU01_001.enmSyukei.meisai
    End Function
#End Region

    ''' <summary>明細の１行目の列の幅を帳票ごとに ini に残す</summary>
    Private Sub spdMain_ColumnWidthChanged(ByVal sender As Object, ByVal e As ColumnWidthChangedEventArgs) Handles spdMain.ColumnWidthChanged
        ' The whole event argument is passed on, so the base decides which column changed.
        SaveColumnWidth(e)
    End Sub

End Class

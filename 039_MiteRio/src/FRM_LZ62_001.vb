''' <summary>
''' 商品振替明細表 メイン画面。帳票（標準の条件・保存した条件）を選び、伝票日付・並べ替え・抽出条件を
''' 指定して検索（F1）し、明細（帳票の表示項目）または合計（計・会社計の行つき）を一覧に出す。
''' 条件の保存・削除、データ出力（F9、項目は FK12 で選ぶ）、印刷（F10）、エクセル（F11）。
''' 画面と処理の共通部分は FRM_COM_Meisai。ここにはこの帳票の抽出条件の行、データ出力の項目、標準の条件と、
''' 条件（m_Joken）・データモジュール（TransferReport）の呼び出しを置く。
''' </summary>
Public Class FRM_LZ62_001

    ''' <summary>抽出条件の行：見出し、条件（From）の項目、範囲の終わり（To）の項目（Joken の名前）</summary>
    Private Shared ReadOnly C_JOKEN_ITEMS As String(,) = {
        {"出庫日", "StartYmdFr", "StartYmdTo"}, {"入庫日", "EndYmdFr", "EndYmdTo"},
        {"伝票No", "DenNoFr", "DenNoTo"}, {"事業所", "JigyouCd", ""}, {"部課", "BukaCd", ""}, {"担当者", "TanCd", ""},
        {"入力者", "InpmanCd", ""}, {"更新日", "ChgYmdFr", "ChgYmdTo"}, {"メモ", "Memo_Like", ""},
        {"振替先コード", "KanseiHinCd", ""}, {"振替先品名", "KanseiHinmei_Like", ""}, {"振替先規格・型番", "KanseiHinNm2_Like", ""},
        {"振替先LotNo", "LotNo", ""}, {"振替先Lot連番", "LotRenbanFr", "LotRenbanTo"}, {"振替先賞味期限", "SellByYmdFr", "SellByYmdTo"},
        {"振替先倉庫", "KanseiSoukoCd", ""}, {"数量", "KanseiSurFr", "KanseiSurTo"},
        {"受入単価", "UkeTankaFr", "UkeTankaTo"}, {"受入金額", "UkeKinFr", "UkeKinTo"},
        {"伝区", "DenkuCd", ""}, {"振替元倉庫", "SoukoCd", ""}, {"振替元コード", "HinCd", ""}, {"振替元品名", "Hinmei_Like", ""},
        {"振替元規格・型番", "HinNm2_Like", ""}, {"振替元LotNo", "LotNo_FM", ""}, {"振替元Lot連番", "LotRenbanFr_FM", "LotRenbanTo_FM"},
        {"振替元賞味期限", "SellByYmdFr_FM", "SellByYmdTo_FM"}, {"商品種別", "HinSyuCd", ""}, {"構成数量", "KouseiSurFr", "KouseiSurTo"},
        {"所要数量", "SurFr", "SurTo"}, {"払出単価", "TankaFr", "TankaTo"}, {"払出金額", "KinFr", "KinTo"},
        {"備考", "Bikou_Like", ""}, {"マーク（1:あり 0:なし）", "Mark", ""},
        {"商品区分１", "HinKbn1", ""}, {"商品区分２", "HinKbn2", ""}, {"商品区分３", "HinKbn3", ""}, {"商品区分４", "HinKbn4", ""}, {"商品区分５", "HinKbn5", ""},
        {"商品分類１", "HinBnrCd1", ""}, {"商品分類２", "HinBnrCd2", ""}, {"商品分類３", "HinBnrCd3", ""},
        {"商品分類４", "HinBnrCd4", ""}, {"商品分類５", "HinBnrCd5", ""}, {"商品分類６", "HinBnrCd6", ""},
        {"メモ行表示", "MeisaiMemo", ""}, {"並べ替え1改ページ", "KaiPage", ""}}

    ''' <summary>データ出力の項目：見出し、SQL の列（GetExportData の表の別名で）</summary>
    Private Shared ReadOnly C_EXPORT_COLS As String(,) = {
        {"伝票No", "H.DEN_NO"}, {"伝票日付", "H.DEN_YMD"}, {"出庫日", "H.START_YMD"}, {"入庫日", "H.END_YMD"}, {"受注No", "H.JYU_NO"},
        {"事業所", "JG.JIGYOU_RM"}, {"部課", "BK.BUKA_NM"}, {"担当者ｺｰﾄﾞ", "H.TAN_CD"}, {"担当者名", "TN.TAN_RM"},
        {"振替先ｺｰﾄﾞ", "H.KANSEIHIN_CD"}, {"振替先品名", "KanHN.HIN_NM"}, {"振替先LotNo", "H.LOT_NO"}, {"数量", "H.SUR"},
        {"受入単価", "H.TANKA"}, {"受入金額", "H.KIN"}, {"メモ", "H.MEMO"}, {"行No", "B.LINE_NO"}, {"伝区", "DN.DENKU_RM"},
        {"振替元ｺｰﾄﾞ", "B.HIN_CD"}, {"振替元品名", "B.HIN_NM1"}, {"振替元規格", "B.KIKAKU"}, {"振替元LotNo", "B.LOT_NO"},
        {"振替元倉庫", "SO.SOUKO_RM"}, {"構成数量", "B.KOUSEI_SUR"}, {"所要数量", "B.SUR"}, {"単位", "B.TANI_NM"},
        {"払出単価", "B.TANKA"}, {"払出金額", "B.KIN"}, {"種別", "HNS.HIN_SYU_RM"}, {"備考１", "B.BIKOU"}, {"備考２", "B.BIKOU2"},
        {"商品分類１", "KanHNB1.HIN_BNR_NM"}, {"商品分類２", "KanHNB2.HIN_BNR_NM"}, {"商品分類３", "KanHNB3.HIN_BNR_NM"}}

    ''' <summary>
    ''' InitializeComponent runs first, so the form's controls already exist when InitMeisai is
    ''' called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Hands the shared base this report's title, user-condition limit, Excel conversion file
        ' and macro, condition rows, export columns, and the six built-in conditions in the order
        ' listed.
        InitMeisai(C_MSGBOX_TITLE, C_USER_JOKEN_MAX, C_XLS_CONVERT_FILENM, C_XLS_CONVERT_MACRONM, C_JOKEN_ITEMS, C_EXPORT_COLS,
                   {C_DEFAULT_JOKEN_KAN_2, C_DEFAULT_JOKEN_BHN_2, C_DEFAULT_JOKEN_KAN_1,
                    C_DEFAULT_JOKEN_BHN_1, C_DEFAULT_JOKEN_GOKEI_KAN, C_DEFAULT_JOKEN_GOKEI_BHN})
    End Sub

#Region "条件・データモジュール（TransferReport）"
    ''' <summary>
    ''' Gives the shared base access to m_Joken as a plain ValueType, so the base code needs no
    ''' knowledge of TransferReport.Joken.
    ''' </summary>
    Protected Overrides Property JokenData As ValueType
        Get
            ' The structure is boxed on return, so the caller gets a copy, and its edits reach
            ' m_Joken only when written back through the setter.
            Return m_Joken
        End Get
        Set(ByVal Value As ValueType)
            ' CType unboxes the value: a boxed value of any other type throws
            ' InvalidCastException, and Nothing resets m_Joken to the type's default.
            m_Joken = CType(Value, TransferReport.Joken)
        End Set
    End Property

    ''' <summary>
    ''' There is only a getter, so the base can change the list's contents but cannot replace the
    ''' list itself.
    ''' </summary>
    Protected Overrides ReadOnly Property DefaultJoken As List(Of String)
        Get
            Return m_defaultJoken
        End Get
    End Property

    Protected Overrides Property DefaultJokenCount As Integer
        Get
            Return m_DefaultJokenCount
        End Get
        Set(ByVal Value As Integer)
            m_DefaultJokenCount = Value
        End Set
    End Property

    Protected Overrides Property ExcelTemplateNm As String
        Get
            Return m_ExcelTemplateNm
        End Get
        Set(ByVal Value As String)
            m_ExcelTemplateNm = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter writes straight into m_frmSyori, so the base and every other user of that field
    ''' see the same processing form.
    ''' </summary>
    Protected Overrides Property FrmSyori As FRM_COM09_001
        Get
            Return m_frmSyori
        End Get
        Set(ByVal Value As FRM_COM09_001)
            m_frmSyori = Value
        End Set
    End Property

    Protected Overrides Sub SetSortCombo()
        ' The three sort combo boxes are passed in so that TransferReport fills their items.
        TransferReport.SetSortCombo(cboKey1, cboKey2, cboKey3)
    End Sub

    Protected Overrides Function SetUserJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        ' TransferReport's status code and message come back unchanged, and this form adds no
        ' handling of its own.
        Return TransferReport.SetUserJoken(PI_JokenNm, PO_ErrMsg)
    End Function

    Protected Overrides Function SetDefaultJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        Return TransferReport.SetDefaultJoken(PI_JokenNm, PO_ErrMsg)
    End Function

    Protected Overrides Function SaveUserJoken(ByRef PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        ' This is the only call here that passes m_Joken explicitly, so the condition saved is
        ' exactly what the screen holds at the moment of saving.
        Return TransferReport.SaveUserJoken(PI_JokenNm, m_Joken, PO_ErrMsg)
    End Function

    Protected Overrides Function GetData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        ' Only the output DataSet and message are passed; no condition argument is given, unlike
        ' SaveUserJoken.
        Return TransferReport.GetData(PO_ds, PO_ErrMsg)
    End Function

    Protected Overrides Function GetGokeiData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Return TransferReport.GetGokeiData(PO_ds, PO_ErrMsg)
    End Function

    Protected Overrides Function GetExportData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        ' A column added to C_EXPORT_COLS must use a table alias that this query defines, or the
        ' generated SQL cannot resolve it.
        Return TransferReport.GetExportData(PO_ds, PO_ErrMsg)
    End Function

    Protected Overrides Function IsGokei() As Boolean
        ' The result follows m_Joken.SyukeiGokei directly, so it changes whenever a loaded, reset
        ' or edited condition changes that flag.
        Return m_Joken.SyukeiGokei
    End Function
#End Region

End Class

Imports FarPoint.Win.Spread

''' <summary>
''' 発注明細表 メイン画面。帳票（標準の条件・保存した条件）を選び、発注日・並べ替え・抽出条件を
''' 指定して検索（F1）し、明細（帳票の表示項目）または合計（計・会社計の行つき）を一覧に出す。
''' 条件の保存・削除、データ出力（F9、項目は FK12 で選ぶ）、印刷（F10）、エクセル（F11）。
''' 画面と処理の共通部分は FRM_COM_Meisai。ここにはこの帳票の抽出条件の行、データ出力の項目、標準の条件と、
''' 条件（m_Joken）・データモジュール（MDL_LS01_001）の呼び出しを置く。
''' </summary>
Public Class FRM_LS01_001

    ''' <summary>抽出条件の行：見出し、条件（From）の項目、範囲の終わり（To）の項目（Joken の名前）</summary>
    Private Shared ReadOnly C_JOKEN_ITEMS As String(,) = {
        {"納期", "NoukiYmdFr", "NoukiYmdTo"}, {"明細納期", "MeiNoukiYmdFr", "MeiNoukiYmdTo"}, {"発注No", "HtuNoFr", "HtuNoTo"},
        {"納入状況（0:全て 1:発注残 2:入荷済）", "NouhinState", ""}, {"事業所", "JigyouCd", ""}, {"部課", "BukaCd", ""}, {"担当者", "TanCd", ""},
        {"仕入先", "SirskCd", ""}, {"直送先", "ChokusoCd", ""}, {"ご担当者", "Gotantou_Like", ""}, {"地区", "TikuCd", ""},
        {"件名", "Kenmei_Like", ""}, {"摘要", "Tekiyou_Like", ""}, {"メモ", "Memo_Like", ""},
        {"取引対象　掛", "Torihiki_Kake", ""}, {"取引対象　未払", "Torihiki_Miha", ""}, {"取引対象　現金", "Torihiki_Gen", ""}, {"取引対象　前払", "Torihiki_Mae", ""},
        {"入力者", "InpmanCd", ""}, {"更新日", "ChgYmdFr", "ChgYmdTo"}, {"伝区", "DenkuCd", ""}, {"倉庫", "SoukoCd", ""},
        {"受注No", "JyuNoFr", "JyuNoTo"}, {"生産No", "PrdNoFr", "PrdNoTo"}, {"商品", "HinCdFr", "HinCdTo"}, {"品名", "Hinmei_Like", ""},
        {"規格・型番", "HinNm2_Like", ""}, {"入数", "IriSurFr", "IriSurTo"}, {"ケース数", "CaseSurFr", "CaseSurTo"}, {"商品種別", "HinSyuCd", ""},
        {"課税区分", "KazeiCd", ""}, {"数量", "SurFr", "SurTo"}, {"重量", "JurFr", "JurTo"}, {"単価", "TankaFr", "TankaTo"}, {"金額", "KinFr", "KinTo"},
        {"備考", "Bikou_Like", ""}, {"マーク（1:あり 0:なし）", "Mark", ""},
        {"仕入先区分１", "SirskKbn1", ""}, {"仕入先区分２", "SirskKbn2", ""}, {"仕入先区分３", "SirskKbn3", ""}, {"仕入先区分４", "SirskKbn4", ""}, {"仕入先区分５", "SirskKbn5", ""},
        {"仕入先分類１", "SirskBnrCd1", ""}, {"仕入先分類２", "SirskBnrCd2", ""}, {"仕入先分類３", "SirskBnrCd3", ""}, {"仕入先分類４", "SirskBnrCd4", ""}, {"仕入先分類５", "SirskBnrCd5", ""},
        {"仕入先締日", "SirskSime", ""}, {"仕入先事業所", "SirJigyouCd", ""}, {"仕入先部課", "SirBukaCd", ""}, {"仕入先担当者", "SirTanCd", ""},
        {"商品区分１", "HinKbn1", ""}, {"商品区分２", "HinKbn2", ""}, {"商品区分３", "HinKbn3", ""}, {"商品区分４", "HinKbn4", ""}, {"商品区分５", "HinKbn5", ""},
        {"商品分類１", "HinBnrCd1", ""}, {"商品分類２", "HinBnrCd2", ""}, {"商品分類３", "HinBnrCd3", ""},
        {"商品分類４", "HinBnrCd4", ""}, {"商品分類５", "HinBnrCd5", ""}, {"商品分類６", "HinBnrCd6", ""},
        {"税込み", "ZeiKomi", ""}, {"メモ行表示", "MeisaiMemo", ""}, {"並べ替え1改ページ", "KaiPage", ""}}

    ''' <summary>データ出力の項目：見出し、SQL の列（GetExportData の表の別名で）</summary>
    Private Shared ReadOnly C_EXPORT_COLS As String(,) = {
        {"発注No", "H.HTU_NO"}, {"発注日", "H.DEN_YMD"}, {"納期", "H.NOUKI_YMD"}, {"仕入先ｺｰﾄﾞ", "H.SIRSK_CD"}, {"仕入先名１", "H.SIRSK_NM1"},
        {"仕入先略名", "SK.SIRSK_RM"}, {"支払先ｺｰﾄﾞ", "SK.SIHSK_CD"}, {"支払先略名", "SEQ.SIRSK_RM"}, {"事業所", "JG.JIGYOU_RM"}, {"部課", "BK.BUKA_NM"},
        {"担当者ｺｰﾄﾞ", "H.TAN_CD"}, {"担当者名", "TN.TAN_RM"}, {"直送先名１", "H.CHOKUSO_NM1"}, {"地区名", "TI.TIKU_NM"}, {"件名", "H.KENMEI"},
        {"メモ", "H.MEMO"}, {"行No", "B.LINE_NO"}, {"伝区", "DN.DENKU_RM"}, {"商品ｺｰﾄﾞ", "B.HIN_CD"}, {"品名", "B.HIN_NM1"}, {"型番・規格", "B.KIKAKU"},
        {"明細納期", "B.NOUKI_YMD"}, {"倉庫", "SO.SOUKO_RM"}, {"数量", "B.SUR"}, {"重量", "B.JUR"}, {"単位", "B.TANI_NM"}, {"単価", "B.TANKA"},
        {"税抜金額", "B.ZEIOFF"}, {"金額", "B.KIN"}, {"発注残", "(B.SUR - ISNULL(NYUUKA.SIR_SUR, 0)) AS ZAN_SUR"}, {"受注No", "B.JYU_NO"},
        {"備考１", "B.BIKOU"}, {"備考２", "B.BIKOU2"}, {"商品分類１", "HNB1.HIN_BNR_NM"}, {"仕入先分類１", "SKB1.SIRSK_BNR_NM"}}

    ''' <summary>
    ''' Builds the designer controls first, then hands this report's condition rows, export columns
    ''' and eight standard condition names to the shared setup.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The standard names are passed in a fixed order: the three two-line layouts, then the
        ' three one-line layouts, then the outstanding-order and total reports. C_USER_JOKEN_MAX
        ' (20) is the number of conditions that can be saved.
        InitMeisai(C_MSGBOX_TITLE, C_USER_JOKEN_MAX, C_XLS_CONVERT_FILENM, C_XLS_CONVERT_MACRONM, C_JOKEN_ITEMS, C_EXPORT_COLS,
                   {C_DEFAULT_JOKEN_SIR_2, C_DEFAULT_JOKEN_HIN_2, C_DEFAULT_JOKEN_TAN_2, C_DEFAULT_JOKEN_SIR_1,
                    C_DEFAULT_JOKEN_HIN_1, C_DEFAULT_JOKEN_TAN_1, C_DEFAULT_JOKEN_ZAN, C_DEFAULT_JOKEN_GOKEI})
    End Sub

#Region "条件・データモジュール（MDL_LS01_001）"
    ''' <summary>
    ''' Every property in this region reads and writes public fields of MDL_LS01_Main, so the values
    ''' belong to the module and are shared by every instance of this form.
    ''' </summary>
    Protected Overrides Property JokenData As ValueType
        Get
            ' Returning the structure as ValueType boxes a copy. Changing the returned object
            ' leaves m_Joken as it was, so a change only reaches m_Joken through the setter.
            Return m_Joken
        End Get
        Set(ByVal Value As ValueType)
            ' Unboxes into MDL_LS01_001.Joken. A boxed value of any other type makes CType throw
            ' InvalidCastException.
            m_Joken = CType(Value, MDL_LS01_001.Joken)
        End Set
    End Property

    ''' <summary>
    ''' Standard condition names come first in this list, followed by the names of saved conditions.
    ''' </summary>
    Protected Overrides ReadOnly Property DefaultJoken As List(Of String)
        Get
            Return m_defaultJoken
        End Get
    End Property

    ''' <summary>
    ''' Marks where the standard names at the head of DefaultJoken end and the saved names begin.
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
    ''' The name of this report's design file.
    ''' </summary>
    Protected Overrides Property ExcelTemplateNm As String
        Get
            Return m_ExcelTemplateNm
        End Get
        Set(ByVal Value As String)
            m_ExcelTemplateNm = Value
        End Set
    End Property

    Protected Overrides Property FrmSyori As FRM_COM09_001
        Get
            Return m_frmSyori
        End Get
        Set(ByVal Value As FRM_COM09_001)
            m_frmSyori = Value
        End Set
    End Property

    ''' <summary>
    ''' The data module fills the three sort-key combo boxes for this report.
    ''' </summary>
    Protected Overrides Sub SetSortCombo()
        MDL_LS01_001.SetSortCombo(cboKey1, cboKey2, cboKey3)
    End Sub

    ''' <summary>
    ''' Loads a saved condition by name. The integer result and the message come straight from the
    ''' module.
    ''' </summary>
    Protected Overrides Function SetUserJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LS01_001.SetUserJoken(PI_JokenNm, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' Loads one of the standard conditions named by the C_DEFAULT_JOKEN constants.
    ''' </summary>
    Protected Overrides Function SetDefaultJoken(ByVal PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LS01_001.SetDefaultJoken(PI_JokenNm, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' Saves the current m_Joken under the given name. The name is passed ByRef, so the module can
    ''' change it.
    ''' </summary>
    Protected Overrides Function SaveUserJoken(ByRef PI_JokenNm As String, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LS01_001.SaveUserJoken(PI_JokenNm, m_Joken, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' None of the three fetch methods is given the condition. Each passes only the data set for
    ''' the module to fill and the message slot.
    ''' </summary>
    Protected Overrides Function GetData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LS01_001.GetData(PO_ds, PO_ErrMsg)
    End Function

    Protected Overrides Function GetGokeiData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LS01_001.GetGokeiData(PO_ds, PO_ErrMsg)
    End Function

    Protected Overrides Function GetExportData(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer
        Return MDL_LS01_001.GetExportData(PO_ds, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' SyukeiGokei in the current condition decides whether the total layout is used instead of the
    ''' detail layout.
    ''' </summary>
    Protected Overrides Function IsGokei() As Boolean
        Return m_Joken.SyukeiGokei
    End Function
#End Region

    ''' <summary>明細の１行目の列の幅を帳票ごとに ini に残す</summary>
    Private Sub spdMain_ColumnWidthChanged(ByVal sender As Object, ByVal e As ColumnWidthChangedEventArgs) Handles spdMain.ColumnWidthChanged
        ' Passes the resize event straight to SaveColumnWidth.
        SaveColumnWidth(e)
    End Sub

End Class

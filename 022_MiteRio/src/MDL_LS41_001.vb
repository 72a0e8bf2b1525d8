Option Explicit On

''' <summary>
''' 仕入分析表の条件。順位表・推移表のどちらでも使う項目と、それぞれの帳票だけの項目（SubJokenJuni・
''' SubJokenSuii）。画面（FRM_LS41_001）と詳細設定（FRM_LS41_002）が書き、データ取得（MDL_LS41_002・003）が読む。
''' </summary>
Public Module MDL_LS41_001

    ''' <summary>帳票種別（cboTyohyo の並び）</summary>
    Public Enum TyohyoSyu
        ''' <summary>
        ''' The values follow the order of the items in cboTyohyo, so a combo index can be cast
        ''' straight to this enum.
        ''' </summary>
        Juni = 0                '順位表
        Suii = 1                '推移表
    End Enum

    ''' <summary>集計対象（cboSyukei の並び）</summary>
    Public Enum SyukeiTaisyo
        Sirsk = 0               '仕入先
        Hin = 1                 '商品
    End Enum

    ''' <summary>順位表の項目</summary>
    Public Enum JuniKoumoku
        Kin = 0                 '仕入金額
        Sur = 1                 '仕入数量
    End Enum

    ''' <summary>推移表の並び順（cboSort の Tag）。分類・担当者順は分類・担当者ごとに表（シート）を分ける。</summary>
    Public Enum SuiiSortType
        CdJun = 0               'コード順
        SirBnr = 1              '仕入先分類１・仕入先コード順
        SirTan = 2              '仕入先担当者・仕入先コード順
        HinBnr = 3              '商品分類１・商品コード順
    End Enum

    ''' <summary>順位表の条件</summary>
    Public Structure typJokenJuni
        Public Koumoku As JuniKoumoku
        Public KikanFr_Zen As String            '前年の期間（yyyyMMdd）
        Public KikanTo_Zen As String
        Public DenJigyouCd As String            '伝票の事業所（"" は全事業所）
        Public TopKensu As Integer              '上位件数（0 は全件）
        Public Jogai_0 As Boolean               '今期の項目が 0 の行を除く
    End Structure

    ''' <summary>推移表の条件</summary>
    Public Structure typJokenSuii
        Public SortType As SuiiSortType
        ''' <summary>
        ''' The lists are parallel: index i is the same month in monSimYmd, setlYmd, zenSimYmd and
        ''' keikaTukisu. MDL_LS41_003 takes the month count from monSimYmd and reads zenSimYmd at
        ''' the same indexes.
        ''' </summary>
        Public monSimYmd As List(Of String)     '月度ごとの月次締日
        Public setlYmd As List(Of String)       '月度ごとの決算年月日
        Public zenSimYmd As List(Of String)     '月度ごとの前年の月次締日
        Public siteiTukisu As Integer           '指定月数 - 1
        Public keikaTukisu As List(Of Integer)  '月度ごとの期首からの月数（1～12）
        Public Jogai_All0 As Boolean            '全月度が今年・前年とも 0 のコードを除く
    End Structure

    ''' <summary>
    ''' As a structure, Joken is copied on assignment, so the shared m_Joken must be changed in
    ''' place (With m_Joken) for the change to last.
    ''' </summary>
    Public Structure Joken
        Public Tyohyo As TyohyoSyu
        Public Syukei As SyukeiTaisyo
        ''' <summary>
        ''' Dates are yyyyMMdd strings, whose text order matches date order. The SQL BETWEEN and the
        ''' month lookups rely on this.
        ''' </summary>
        Public KikanFr As String                'yyyyMMdd（推移表は yyyyMM01）
        Public KikanTo As String
        Public SirskBnrCd1 As String            '抜粋：仕入先分類１
        Public HinBnrCd1 As String              '抜粋：商品分類１
        Public SubJokenJuni As typJokenJuni
        Public SubJokenSuii As typJokenSuii

        ''' <summary>
        ''' Resets every field to the first report, first target and default options. The three List
        ''' fields are Nothing until this runs, and each call replaces them with new empty lists.
        ''' </summary>
        Public Sub Initialize()
            Tyohyo = TyohyoSyu.Juni
            Syukei = SyukeiTaisyo.Sirsk
            KikanFr = ""
            KikanTo = ""
            SirskBnrCd1 = ""
            HinBnrCd1 = ""
            With SubJokenJuni
                .Koumoku = JuniKoumoku.Kin
                .KikanFr_Zen = ""
                .KikanTo_Zen = ""
                .DenJigyouCd = ""
                .TopKensu = 0
                ' Zero rows are excluded by default for the ranking report.
                .Jogai_0 = True
            End With
            With SubJokenSuii
                .SortType = SuiiSortType.CdJun
                .monSimYmd = New List(Of String)
                .setlYmd = New List(Of String)
                .zenSimYmd = New List(Of String)
                .siteiTukisu = 0
                .keikaTukisu = New List(Of Integer)
                ' Codes that are zero in every month are also excluded by default for the trend
                ' report.
                .Jogai_All0 = True
            End With
        End Sub
    End Structure

End Module

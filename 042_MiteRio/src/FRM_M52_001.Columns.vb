' Declares two Integer enumerations inside the partial form class. The first gives each list
' column a consecutive number, so the order of its members alone sets each value. The second gives
' two choices explicitly written numbers.
Imports GrapeCity.Win.Editors
Imports FarPoint.Win.Spread
Imports System.Windows.Forms

Partial Public Class FRM_M52_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' 一覧列挙体
    ''' </summary>
    Enum enmCol
        ''' <summary>
        ''' No member here sets a value, so numbering starts at 0 with HenkoFlg and rises by one on
        ''' each line, making DelBtn 2 and Cd 3. Inserting or removing a member renumbers every
        ''' member after it.
        ''' </summary>
        HenkoFlg
        denCount
        DelBtn
        Cd
        Nm1
        Nm2
        Km
        Rm
        TaniNm
        JigyouCd
        JigyouRm
        ZaikoYouhi
        ZaikoYouhiNm
        SoukoCd
        SoukoRm
        LotFl
        LotFlNm
        JurHissuFl
        JurHissuFlNm
        HinBnrCd1
        HinBnrNm1
        HinBnrCd2
        HinBnrNm2
        HinBnrCd3
        HinBnrNm3
        HinBnrCd4
        HinBnrNm4
        HinBnrCd5
        HinBnrNm5
        HinBnrCd6
        HinBnrNm6
        SyokeihiFl
        BugyoKariKmk
        YayoiKariKmk
        DaijinKariKmk
        KariHjoFl
        BugyoKariHjo
        YayoiKariHjo
        DaijinKariHjo
        KazeiUriCd
        KazeiUriRm
        KazeiSirCd
        KazeiSirRm
        HinKbn1
        HinKbn2
        HinKbn3
        HinKbn4
        HinKbn5
        KngHsuFl
        KngHsuFlNm
        KakerituYouhi
        KakerituYouhiNm
        TanaHou
        TanaHouNm
        GenkaHou
        GenkaHouNm
        TankaFl
        TankaFlNm
        TokskCd
        TokskRm
        SirskCd
        SirskRm
        TaniJur
        JurTaniNm
        HiriSur
        CaseTaniNm
        HgenTnkNuki
        HgenCaseTnkNuki
        HgenJurTnkNuki
        HuriTnkNuki
        HuriTnkKomi
        HuriCaseTnkNuki
        HuriCaseTnkKomi
        HuriJurTnkNuki
        HuriJurTnkKomi
        UriTnk1_Nuki
        UriTnk1_Komi
        UriTnk2_Nuki
        UriTnk2_Komi
        UriTnk3_Nuki
        UriTnk3_Komi
        UriTnk4_Nuki
        UriTnk4_Komi
        UriJurTnk1_Nuki
        UriJurTnk1_Komi
        UriJurTnk2_Nuki
        UriJurTnk2_Komi
        UriJurTnk3_Nuki
        UriJurTnk3_Komi
        UriJurTnk4_Nuki
        UriJurTnk4_Komi
        HsirTnkNuki
        HsirTnkKomi
        ZaikoTnkNuki
        Bikou
        Bikou2
        Bikou3
        SiyoKbn
        SiyoKbnNm
        KouseiFlNm
        TrkYmd
        MntYmd
        Inpman
        ''' <summary>
        ''' As the last of 104 members, Cnter takes the value 103.
        ''' </summary>
        Cnter
    End Enum

    ''' <summary>
    ''' 対象確認
    ''' </summary>
    Enum enmTaisyo
        ''' <summary>
        ''' The values are written out, so reordering these two members still leaves Itiran at 0 and
        ''' Kobetu at 1.
        ''' </summary>
        Itiran = 0
        Kobetu = 1
    End Enum

End Class

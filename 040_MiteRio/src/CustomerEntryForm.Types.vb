' Declares the nested types this part of the form relies on: a structure pairing an account code
' with a row index, a private mode enumeration, an enumeration of numbered column positions and a
' two-value enumeration. Only the structure carries behaviour, through its Initialize method,
' which puts it into a defined empty state.
Partial Class CustomerEntryForm
    Inherits FRM_COM01_001

    ''' <summary>
    ''' A newly declared instance starts with AccountCode as Nothing and rowIdx as 0, so Initialize
    ''' must be called to get the "" and -1 empty state instead.
    ''' </summary>
    Public Structure hjoCheck
        Public AccountCode As String
        Public rowIdx As Integer

        Public Sub Initialize()
            AccountCode = ""
            ' -1 lies outside any zero-based index range, unlike the default 0, so it cannot be
            ' mistaken for a real first row.
            rowIdx = -1
        End Sub
    End Structure

    ''' <summary>
    ''' Values are fixed at 0 to 6, and InitErr is 0, so a MyMode variable that has never been
    ''' assigned reads as InitErr.
    ''' </summary>
    Private Enum MyMode As Integer
        InitErr = 0
        ItiranInit = 1
        ItiranChanged = 2
        KobetuInit = 3
        KobetuAdd = 4
        KobetuEdit = 5
        KobetuEditChanged = 6
    End Enum

    ''' <summary>
    ''' Members run from 0 to 118 without gaps, 119 in all, so each value equals its position in the
    ''' list; inserting or removing a member shifts every later value, and any code that uses these
    ''' values as positions must change with it.
    ''' </summary>
    Public Enum enmCol As Integer
        HenkoFlg = 0
        DelBtn = 1
        Cd = 2
        Nm1 = 3
        Nm2 = 4
        KeisyoNm = 5
        Rm = 6
        Km = 7
        PostNo = 8
        Adr1 = 9
        Adr2 = 10
        Telno = 11
        Faxno = 12
        Mail = 13
        Url = 14
        Bikou = 15
        Bikou2 = 16
        Bikou3 = 17
        EigTntCd = 18
        EigTntRm = 19
        JigyouCd = 20
        JigyouRm = 21
        OyaFl = 22
        OyaFlNm = 23
        SeqskCd = 24
        NyukinGrpKbn = 25
        SimeType = 26
        SimeTypeNm = 27
        KaisyuCdTudo = 28
        KaisyuNmTudo = 29
        SimeYmd1 = 30
        KaisyuCd1 = 31
        KaisyuNm1 = 32
        SimeYmd2 = 33
        KaisyuCd2 = 34
        KaisyuNm2 = 35
        SimeYmd3 = 36
        KaisyuCd3 = 37
        KaisyuNm3 = 38
        ChuketMd = 39
        ChuketKaisyuCd = 40
        ChuketKaisyuNm = 41
        HonketMd = 42
        HonketKaisyuCd = 43
        HonketKaisyuNm = 44
        Ysn_t_day = 45
        Ysn_t_gak = 46
        Ysn_r_day = 47
        Ysn_r_gak = 48
        SekPrnFl = 49
        SekPrnFlNm = 50
        TokskSyubetu = 51
        TokskSyubetuNm = 52
        TesuuryoFl = 53
        TesuuryoFlNm = 54
        TegataSite = 55
        KozaCd = 56
        KozaNm = 57
        SousaiSirskCd = 58
        SousaiSirskRm = 59
        IraininNm = 60
        JidoHikiYouhi = 61
        JidoHikiKozaFl = 62
        JidoHikiKozaFlNm = 63
        JidoBankCd = 64
        JidoBankNm = 65
        JidoSitenCd = 66
        JidoSitenNm = 67
        JidoKozaSyu = 68
        JidoKozaSyuNm = 69
        JidoKozaNo = 70
        JidoMeigi = 71
        TaxProcFl = 72
        TaxProcFlNm = 73
        TaxHsuFl = 74
        TaxHsuFlNm = 75
        KngHsuFl = 76
        KngHsuFlNm = 77
        TkaSyurui = 78
        TkaSyuruiNm = 79
        TkaKakeRate = 80
        Gotantou = 81
        NhnPrnFl = 82
        NhnPrnFlNm = 83
        SokudenFl = 84
        SokudenFlNm = 85
        TokskKbn1 = 86
        TokskKbn2 = 87
        TokskKbn3 = 88
        TokskKbn4 = 89
        TokskKbn5 = 90
        TokskBnrCd1 = 91
        TokskBnrNm1 = 92
        TokskBnrCd2 = 93
        TokskBnrNm2 = 94
        TokskBnrCd3 = 95
        TokskBnrNm3 = 96
        TokskBnrCd4 = 97
        TokskBnrNm4 = 98
        TokskBnrCd5 = 99
        TokskBnrNm5 = 100
        TikuCd = 101
        TikuNm = 102
        UnsouCd = 103
        UnsouNm = 104
        SoufuCd = 105
        SoufuRm = 106
        YayoiHjo = 107
        BugyoTorisk = 108
        DaijinHjo = 109
        SiyoKbn = 110
        SiyoKbnNm = 111
        SeiqSimYmd = 112
        SeiqKakuteiYmd = 113
        Hindo = 114
        TrkYmd = 115
        MntYmd = 116
        Inpman = 117
        Cnter = 118
    End Enum

    ''' <summary>
    ''' Itiran is 0, so it is the value an unassigned variable of this type holds.
    ''' </summary>
    Public Enum enmTaisyo As Integer
        Itiran = 0
        Detail = 1
    End Enum
End Class

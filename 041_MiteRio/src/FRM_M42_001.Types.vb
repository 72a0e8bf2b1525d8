' Holds the nested types of the partial class FRM_M42_001, which inherits FRM_COM01_001. A value
' structure pairs a code string with a row index, and enumerations give named integer values for
' modes, column positions and the two enmTaisyo choices.
Partial Class FRM_M42_001
    Inherits FRM_COM01_001

    ''' <summary>
    ''' As a value type, a hjoCheck declared without calling Initialize has hjoCd as Nothing and
    ''' rowIdx as 0, not the empty string and -1.
    ''' </summary>
    Public Structure hjoCheck
        Public hjoCd As String
        Public rowIdx As Integer
        Public Sub Initialize()
            hjoCd = ""
            ' -1 lies below any zero-based index, so after Initialize the structure refers to no
            ' row.
            rowIdx = -1
        End Sub
    End Structure

    ''' <summary>
    ''' Private, so only code inside FRM_M42_001 can use these seven values, numbered 0 to 6.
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
    ''' The 103 members run from 0 to 102 with no gaps, so inserting or removing one shifts the
    ''' value of every member after it.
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
        SirskKbn1 = 18
        SirskKbn2 = 19
        SirskKbn3 = 20
        SirskKbn4 = 21
        SirskKbn5 = 22
        JigyouCd = 23
        JigyouRm = 24
        SirskBnrCd1 = 25
        SirskBnrNm1 = 26
        SirskBnrCd2 = 27
        SirskBnrNm2 = 28
        SirskBnrCd3 = 29
        SirskBnrNm3 = 30
        SirskBnrCd4 = 31
        SirskBnrNm4 = 32
        SirskBnrCd5 = 33
        SirskBnrNm5 = 34
        EigTntCd = 35
        EigTntRm = 36
        SirskSyubetu = 37
        SirskSyubetuNm = 38
        TikuCd = 39
        TikuNm = 40
        OyaFl = 41
        OyaFlNm = 42
        SihskCd = 43
        SimeType = 44
        SimeTypeNm = 45
        KaisyuCdTudo = 46
        KaisyuNmTudo = 47
        SimeYmd1 = 48
        KaisyuCd1 = 49
        KaisyuNm1 = 50
        SimeYmd2 = 51
        KaisyuCd2 = 52
        KaisyuNm2 = 53
        SimeYmd3 = 54
        KaisyuCd3 = 55
        KaisyuNm3 = 56
        TaxProcFl = 57
        TaxProcFlNm = 58
        TaxHsuFl = 59
        TaxHsuFlNm = 60
        KngHsuFl = 61
        KngHsuFlNm = 62
        TkaSyurui = 63
        TkaSyuruiNm = 64
        TkaKakeRate = 65
        Gotantou = 66
        TesuuryoFl = 67
        TesuuryoFlNm = 68
        TegataSite = 69
        KozaCd = 70
        KozaNm = 71
        SousaiTokskCd = 72
        SousaiTokskRm = 73
        YayoiHjo = 74
        BugyoTorisk = 75
        DaijinHjo = 76
        SiyoKbn = 77
        SiyoKbnNm = 78
        FbFl = 79
        FbFlNm = 80
        FbBankCd = 81
        FbBankNm = 82
        FbBankKn = 83
        FbSitenCd = 84
        FbSitenNm = 85
        FbSitenKn = 86
        FbKozaNo = 87
        FbKozaSyu = 88
        FbKozaSyuNm = 89
        FbKozaKn = 90
        FbTakoFl = 91
        FbTakoFlNm = 92
        FbTesuryoFl = 93
        FbTesuryoFlNm = 94
        FbTesuryo = 95
        FbFuriHouFl = 96
        FbFuriHouFlNm = 97
        ShaSimYmd = 98
        TrkYmd = 99
        MntYmd = 100
        Inpman = 101
        ''' <summary>
        ''' Cnter is the last member, so its value 102 is one less than the member count.
        ''' </summary>
        Cnter = 102
    End Enum

    ''' <summary>
    ''' Holds just two values, 0 and 1.
    ''' </summary>
    Public Enum enmTaisyo As Integer
        Itiran = 0
        Kobetu = 1
    End Enum
End Class

using System;

namespace MiteRio
{
	/// <summary>
	/// Code values shared by all programs. Each enum's numbers are the values stored in the
	/// database columns and operation settings of the same name (M52_HIN.TANA_HOU, C15_UNYO
	/// ZAIKO_KJN, ...), so SQL built with them compares with the stored codes.
	/// </summary>
	public static class FKDef
	{
		/// <summary>Yes/no of an operation setting (許可区分).</summary>
		public enum genmKyokaKbn { Ari = 1 }

		public enum gcstrNashiAri { Nashi = 0, Ari = 1 }

		public enum genmAkakuroTenkiKbn { Ari = 1 }

		public enum genmMiharaiOption { Ari = 1 }

		public enum genmUnyFbHikiNyuOption { TegataSousa_Off = 0 }

		public enum genmKnskInitJigyou { LoginJigyou = 1 }

		public enum genmInpTanKbn { Login = 0 }

		public enum genmRirekiKbn { Yes = 1 }

		/// <summary>Date that decides the stock day: the slip date (0) or the delivery date.</summary>
		public enum genmZaikoKjn { HaitYmd = 1 }

		public enum genmTanaSurKbn { Jur = 1, Nagasa = 2 }

		public enum genmKaikeiSoft { Nasi = 0, Yayoi = 1, Bugyo_i = 2, Daijin = 3 }

		public enum genmTokhinTankaKbn { TokHin = 1, TokHinTnk = 2 }

		public enum genmSirhinTankaKbn { SirHin = 1 }

		public enum genmZeiSansyutu { Denpyo = 0, Gyou = 1 }

		/// <summary>Default tax processing of the settings; the numbers are genmTaxProcFl's.</summary>
		public enum genmZeiKeisan { DenpyoSoto = 1, DenpyoUti = 2, DenMeisaiSoto = 3, Nasi = 9 }

		/// <summary>0 支払時外税, 1 伝票毎外税, 2 伝票毎内税, 3 伝票明細毎外税, 9 税計算なし.</summary>
		public enum genmTaxProcFl { SeiqSoto = 0, DenSoto = 1, DenUti = 2, DenMeisaiSoto = 3, Nasi = 9 }

		/// <summary>0 切捨, 1 切上, 2 四捨五入; the same numbers as Com07_RoundKbn.</summary>
		public enum genmKngHsuFl { Down = 0, Up = 1, UpDown = 2 }

		public enum genmTaxHsuFl { Down = 0 }

		public enum genmZeiRitKbn { Common = 0 }

		/// <summary>0 月締め, 1 週締め, 2 都度.</summary>
		public enum genmSimeType { Tuki = 0, Syu = 1, Tudo = 2 }

		/// <summary>1 掛, 2 現金, 3 前払/前受; 0 on a slip type that serves all of them.</summary>
		public enum genmGenKakeFl { Vacant = 0, Kake = 1, Cash = 2, Mae = 3 }

		/// <summary>Cost method of a product (売上原価計算法).</summary>
		public enum genmGenkaHou { StandardCost = 0, LastSir = 1, SoukoMovingAvg = 12, Lot = 21 }

		/// <summary>Stock valuation method of a product (棚卸評価法).</summary>
		public enum genmTanaHou { StandardCost = 0, LastSir = 1, ZaikoTnk = 3, SoukoMovingAvg = 12, Lot = 21 }

		/// <summary>Price basis: quantity, cases or weight times the unit price.</summary>
		public enum genmTankaFl { parSur = 0, parCase = 1, parJur = 2 }

		public enum genmTankaUpdFl { Upd = 1 }

		public enum genmTokskTkaSyurui { HyojunUri = 0, UriTka1 = 1, UriTka2 = 2, UriTka3 = 3, UriTka4 = 4 }

		public enum genmSirskTkaSyurui { HyojunUri = 0, HyojunSir = 1, HyojunGenka = 2 }

		public enum genmKakerituYouhi { NotNeed = 0, Need = 1 }

		public enum genmLotFl { Normal = 0, Lot = 1 }

		public enum genmJurHissuFl { NotNeed = 0, Need = 1 }

		public enum genmZaikoYouhi { NotNeed = 0, Need = 1 }

		public enum genmYoteiSurYouhi { NotNeed = 0 }

		public enum genmKouseiFl { Nasi = 0, KanseiHin = 1, SetHin = 2 }

		public enum genmSyokeihiFl { Syokeihi = 1 }

		public enum genmKariHjoFl { Need = 1 }

		public enum genmHinSyuBnr { }

		/// <summary>0 使用しない, 1 使用する.</summary>
		public enum genmSiyoKbn { SiyoOff = 0, SiyoOn = 1 }

		public enum genmOyaFl { Ko = 0, Oya = 1 }

		public enum genmSaibanHou { Nyuryoku = 1 }

		public enum genmKeijoFl { Mi = 0, Sumi = 1 }

		public enum genmTensoFl { Mi = 0, Sumi = 1, Henko = 2 }

		public enum genmSyukkaFl { Mi = 0, Itibu = 1, All = 2 }

		public enum genmSirDenTypeFl { Normal = 0, ImportCost = 1 }

		public enum genmPrdState { Finish = 1 }

		/// <summary>LOG_FL of the slip history tables; the current rows read as 0.</summary>
		public enum genmLogKbn { Insert = 1, Update = 2, Delete = 4 }

		/// <summary>Off value of a 0/1 flag column (the lookups' ISNULL default of LOT_FL, KNG_HSU_FL).</summary>
		public enum emOnOff { Off = 0 }

		public enum genmNhnPrnFl { Common = 1, WithSeq = 2 }

		public enum genmSekPrnFl { Hituyou = 1 }

		/// <summary>Account type as the import lists it: 1 普通, 2 当座.</summary>
		public enum genmKozaSyu { Futu = 1, Toza = 2 }

		public enum genmKaisyuSyuFl { Koufuri = 1 }

		public enum genmHikiYouhi { Yuu = 1 }

		/// <summary>JIDO_HIKI_KOZA_FL: 0 the business account (取引口座), 1 the customer's own account (040 writes 0 for the 取引口座 button).</summary>
		public enum genmHikiKoza { Torihiki = 0 }

		public enum genmFbFl { Sinai = 0, Suru = 1 }

		public enum genmFbFuriHouFl { }

		public enum genmFbTakoFl { }

		public enum genmFbTesuryoFl { }

		public enum genmTesuuryoFl { }

		public enum genmSokudenFl { }

		public enum genmTokskSyubetu { }

		public enum genmSirskSyubetu { }

		/// <summary>Slip class: the first character of a slip type code (DEN_BNR_CD).</summary>
		public enum genmDenBnrCd { Sir = 1, Uri = 5 }

		/// <summary>Slip type codes (C06_DENKU.DENKU_CD) that the stock programs pick by name.</summary>
		public static class genmDenKu
		{
			public const string ZAI_NYUUKO = "711";
			public const string ZAI_SYUKKO = "712";
			public const string ZAI_SYUKKO2 = "713";
			public const string PRD_SEIHIN = "A10";
			public const string PRD_BUZAI = "A11";
		}
	}
}

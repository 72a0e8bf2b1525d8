using System;
using System.Data;
using System.Globalization;

namespace MiteRio
{
	/// <summary>
	/// Closing dates of business partners and the company's fiscal periods. A partner closes
	/// monthly on up to three days (1-27, 99 = month end), weekly on weekdays (91 = Monday ...
	/// 97 = Sunday) or with every slip, and also on its settlement days (KET_MD, MMDD). The
	/// company's fiscal year ends on the operation setting KESSAN_MD (MMDD, day 99 = month end),
	/// its months close on the same day, and the first fiscal year is the one holding KAISI_YMD.
	/// Dates are yyyyMMdd strings.
	/// </summary>
	public sealed partial class FK01
	{
		/// <summary>
		/// Computes the first closing date on or after PI_Ymd. Returns 0 with PO_SimeYmd, or -255
		/// (PO_SimeYmd "") when the date is invalid or no closing day is set.
		/// </summary>
		public static int FK01_CalcSimeYmd(string PI_Ymd, ref FKDef.genmSimeType PI_SimeType, ref string[] PI_SimeYmd, ref string[] PI_KetMd, ref string PO_SimeYmd)
		{
			PO_SimeYmd = "";
			DateTime ymd;
			if (!TryYmd(PI_Ymd, out ymd))
			{
				return -255;
			}
			DateTime sime = DateTime.MaxValue;
			if (PI_SimeType == FKDef.genmSimeType.Tudo)
			{
				sime = ymd;
			}
			for (int i = 0; PI_SimeType != FKDef.genmSimeType.Tudo && PI_SimeYmd != null && i < PI_SimeYmd.Length; i++)
			{
				int day = ToInt(PI_SimeYmd[i]);
				for (DateTime d = ymd; day > 0 && d < ymd.AddDays(62) && d < sime; d = d.AddDays(1))
				{
					if (IsSimeDay(d, PI_SimeType, day))
					{
						sime = d;
					}
				}
			}
			for (int i = 0; PI_KetMd != null && i < PI_KetMd.Length; i++)
			{
				DateTime ket;
				if (TryMd(ymd.Year, PI_KetMd[i], out ket) && (ket >= ymd || TryMd(ymd.Year + 1, PI_KetMd[i], out ket)) && ket < sime)
				{
					sime = ket;
				}
			}
			if (sime == DateTime.MaxValue)
			{
				return -255;
			}
			PO_SimeYmd = Ymd(sime);
			return 0;
		}

		/// <summary>
		/// Checks that PI_SimeYmd is one of the partner's closing dates and gives the collection
		/// (payment) code of that closing. PI_SimeKbn ("売", "買") names the kind in the message.
		/// Returns 0, or -255 with PO_ErrMsg.
		/// </summary>
		public static int FK01_CheckSimeYmd(string PI_SimeYmd, gtypSimeYmdChkArgs PI_Args, ref string PO_KaisyuCd, ref string PI_SimeKbn, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			DateTime sime;
			if (!TryYmd(PI_SimeYmd, out sime))
			{
				PO_ErrMsg = PI_SimeKbn + "掛締日が正しい日付ではありません。";
				return -255;
			}
			if (PI_Args.SIME_TYPE == FKDef.genmSimeType.Tudo)
			{
				PO_KaisyuCd = PI_Args.KAISYU_CD[0];
				return 0;
			}
			for (int i = 0; i < PI_Args.SIME_YMD.Length; i++)
			{
				if (IsSimeDay(sime, PI_Args.SIME_TYPE, ToInt(PI_Args.SIME_YMD[i])))
				{
					PO_KaisyuCd = PI_Args.KAISYU_CD[i];
					return 0;
				}
			}
			for (int i = 0; i < PI_Args.KET_MD.Length; i++)
			{
				DateTime ket;
				if (TryMd(sime.Year, PI_Args.KET_MD[i], out ket) && ket == sime)
				{
					PO_KaisyuCd = PI_Args.KET_KAISYU_CD[i];
					return 0;
				}
			}
			PO_ErrMsg = PI_SimeKbn + "掛締日が締日の設定と一致しません。";
			return -255;
		}

		/// <summary>
		/// Gives the settlement date of the fiscal year holding PI_Ymd. Returns 0, -100 when the
		/// date lies before the first fiscal year, -255 when the date or KESSAN_MD is invalid.
		/// </summary>
		public static int FK01_CalcKessanYmd(string PI_Ymd, ref string PO_KessanYmd)
		{
			DateTime ymd, setl;
			if (!TryYmd(PI_Ymd, out ymd) || !Kessan(ymd, out setl))
			{
				return -255;
			}
			DateTime first;
			if (TryYmd(m_strKaisiYmd, out first) && Kessan(first, out first) && setl < first)
			{
				return -100;
			}
			PO_KessanYmd = Ymd(setl);
			return 0;
		}

		/// <summary>Gives the monthly closing date of the month holding PI_Ymd. Returns 0, or -255.</summary>
		public static int FK01_CalcMonSimYmd(string PI_Ymd, ref string PO_SimYmd)
		{
			DateTime ymd, setl;
			if (!TryYmd(PI_Ymd, out ymd) || !Kessan(ymd, out setl))
			{
				return -255;
			}
			DateTime sim = MonthDay(ymd.Year, ymd.Month, setl);
			PO_SimYmd = Ymd(sim >= ymd ? sim : MonthDay(ymd.AddMonths(1).Year, ymd.AddMonths(1).Month, setl));
			return 0;
		}

		/// <summary>Gives the fiscal year that ends on PI_KessanYmd. Returns 0, or -255 with PO_ErrMsg.</summary>
		public static int FK01_GetHanbInfo(string PI_KessanYmd, ref gtypHanbInfo PO_HanbInfo, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			DataTable dt = HanbTable();
			DateTime ymd, setl;
			if (!TryYmd(PI_KessanYmd, out ymd) || !Kessan(ymd, out setl) || setl != ymd)
			{
				PO_ErrMsg = "決算年月日（" + PI_KessanYmd + "）が正しくありません。";
				return -255;
			}
			AddHanbRow(dt, setl);
			DataRow row = dt.Rows[0];
			PO_HanbInfo.Initialize();
			PO_HanbInfo.SETL_YMD = (string)row["SETL_YMD"];
			PO_HanbInfo.KISU = (int)row["KISU"];
			PO_HanbInfo.FROM_YMD = (string)row["FROM_YMD"];
			PO_HanbInfo.TO_YMD = (string)row["TO_YMD"];
			string[] mon = new string[12];
			for (int i = 0; i < 12; i++)
			{
				mon[i] = (string)row["MON_SIMYMD_" + (i + 1)];
			}
			PO_HanbInfo.MON_SIMYMD_1 = mon[0];
			PO_HanbInfo.MON_SIMYMD_2 = mon[1];
			PO_HanbInfo.MON_SIMYMD_3 = mon[2];
			PO_HanbInfo.MON_SIMYMD_4 = mon[3];
			PO_HanbInfo.MON_SIMYMD_5 = mon[4];
			PO_HanbInfo.MON_SIMYMD_6 = mon[5];
			PO_HanbInfo.MON_SIMYMD_7 = mon[6];
			PO_HanbInfo.MON_SIMYMD_8 = mon[7];
			PO_HanbInfo.MON_SIMYMD_9 = mon[8];
			PO_HanbInfo.MON_SIMYMD_10 = mon[9];
			PO_HanbInfo.MON_SIMYMD_11 = mon[10];
			PO_HanbInfo.MON_SIMYMD_12 = mon[11];
			return 0;
		}

		/// <summary>
		/// Adds a table of every fiscal year from the current one back to the first (KAISI_YMD),
		/// newest first, with the columns of gtypHanbInfo. Returns 0, or -255 with PO_ErrMsg.
		/// </summary>
		public static int FK01_GetHanbInfoAll(ref DataSet PO_Ds, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			DateTime setl, first;
			if (!Kessan(DateTime.Today, out setl))
			{
				PO_ErrMsg = "決算月日（KESSAN_MD）が設定されていません。";
				return -255;
			}
			if (!TryYmd(m_strKaisiYmd, out first) || !Kessan(first, out first))
			{
				first = setl;
			}
			DataTable dt = HanbTable();
			for (DateTime d = setl; d >= first; Kessan(d.AddYears(-1), out d))
			{
				AddHanbRow(dt, d);
			}
			if (PO_Ds == null)
			{
				PO_Ds = new DataSet();
			}
			PO_Ds.Tables.Add(dt);
			return 0;
		}

		private static DataTable HanbTable()
		{
			DataTable dt = new DataTable("HANB_INFO");
			dt.Columns.Add("SETL_YMD", typeof(string));
			dt.Columns.Add("KISU", typeof(int));
			dt.Columns.Add("FROM_YMD", typeof(string));
			dt.Columns.Add("TO_YMD", typeof(string));
			for (int i = 1; i <= 12; i++)
			{
				dt.Columns.Add("MON_SIMYMD_" + i, typeof(string));
			}
			return dt;
		}

		/// <summary>Adds the fiscal year that ends on PI_Setl.</summary>
		private static void AddHanbRow(DataTable PO_Dt, DateTime PI_Setl)
		{
			DateTime prev, first;
			Kessan(PI_Setl.AddYears(-1), out prev);
			if (!TryYmd(m_strKaisiYmd, out first) || !Kessan(first, out first))
			{
				first = PI_Setl;
			}
			DataRow row = PO_Dt.NewRow();
			row["SETL_YMD"] = Ymd(PI_Setl);
			row["KISU"] = PI_Setl.Year - first.Year + 1;
			row["FROM_YMD"] = Ymd(prev.AddDays(1));
			row["TO_YMD"] = Ymd(PI_Setl);
			for (int i = 1; i <= 12; i++)
			{
				DateTime month = PI_Setl.AddMonths(i - 12);
				row["MON_SIMYMD_" + i] = Ymd(MonthDay(month.Year, month.Month, PI_Setl));
			}
			PO_Dt.Rows.Add(row);
		}

		/// <summary>The settlement date (KESSAN_MD) on or after PI_Ymd; false when KESSAN_MD is not set.</summary>
		private static bool Kessan(DateTime PI_Ymd, out DateTime PO_Setl)
		{
			PO_Setl = DateTime.MinValue;
			if (!TryMd(PI_Ymd.Year, m_strKessanMd, out PO_Setl))
			{
				return false;
			}
			if (PO_Setl < PI_Ymd)
			{
				TryMd(PI_Ymd.Year + 1, m_strKessanMd, out PO_Setl);
			}
			return true;
		}

		/// <summary>The day of PI_Setl in another month; a settlement on a month end closes at each month end.</summary>
		private static DateTime MonthDay(int PI_Year, int PI_Month, DateTime PI_Setl)
		{
			int last = DateTime.DaysInMonth(PI_Year, PI_Month);
			bool monthEnd = PI_Setl.Day == DateTime.DaysInMonth(PI_Setl.Year, PI_Setl.Month);
			return new DateTime(PI_Year, PI_Month, monthEnd ? last : Math.Min(PI_Setl.Day, last));
		}

		/// <summary>Whether a date is a closing date of the type for the day code (1-27, 99, 91-97).</summary>
		private static bool IsSimeDay(DateTime PI_Date, FKDef.genmSimeType PI_SimeType, int PI_Day)
		{
			if (PI_Day <= 0)
			{
				return false;
			}
			if (PI_SimeType == FKDef.genmSimeType.Syu)
			{
				return PI_Day >= 91 && PI_Day <= 97 && ((int)PI_Date.DayOfWeek + 6) % 7 == PI_Day - 91;
			}
			int last = DateTime.DaysInMonth(PI_Date.Year, PI_Date.Month);
			return PI_Date.Day == Math.Min(PI_Day, last);
		}

		private static bool TryYmd(string PI_Ymd, out DateTime PO_Date)
		{
			return DateTime.TryParseExact((PI_Ymd ?? "").Trim(), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out PO_Date);
		}

		/// <summary>A month and day "MMDD" (day 99 = month end) in a year.</summary>
		private static bool TryMd(int PI_Year, string PI_Md, out DateTime PO_Date)
		{
			PO_Date = DateTime.MinValue;
			string md = (PI_Md ?? "").Trim();
			int month, day;
			if (md.Length != 4 || !int.TryParse(md.Substring(0, 2), out month) || !int.TryParse(md.Substring(2), out day) || month < 1 || month > 12 || day < 1)
			{
				return false;
			}
			PO_Date = new DateTime(PI_Year, month, Math.Min(day, DateTime.DaysInMonth(PI_Year, month)));
			return true;
		}

		private static string Ymd(DateTime PI_Date)
		{
			return PI_Date.ToString("yyyyMMdd", CultureInfo.InvariantCulture);
		}
	}
}

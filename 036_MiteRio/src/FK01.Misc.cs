using System;
using System.Globalization;
using System.IO;

namespace MiteRio
{
	/// <summary>Default printer, logs and rounding.</summary>
	public sealed partial class FK01
	{
		/// <summary>
		/// Makes a printer the default one of the machine: the key Default of [Printer] in the
		/// settings file, which the printing reads. Returns 0, or -255.
		/// </summary>
		public static int FK01_SetDefaultPrinter(string PI_PrinterNm)
		{
			return Com05.Com05_IniSet(SettingsIniPath, "Printer", "Default", PI_PrinterNm);
		}

		/// <summary>Writes a line to the execution log of the day.</summary>
		public static void FK01_WriteJikkoLog(string PI_Msg)
		{
			WriteLog("Jikko", PI_Msg);
		}

		/// <summary>Writes an operation (実行, 終了, ...) and its details to the operation log of the day.</summary>
		public static void FK01_WriteOpeLog(string PI_Syori, string PI_Naiyou)
		{
			WriteLog("Ope", PI_Syori + PI_Naiyou);
		}

		/// <summary>
		/// Rounds to PI_Keta decimal places: Down cuts off, Up rounds away from zero, UpDown
		/// rounds half away from zero.
		/// </summary>
		public static decimal FK01_RoundDecimal(decimal PI_Value, int PI_Keta, FKDef.genmKngHsuFl PI_HsuFl)
		{
			decimal scale = 1m;
			for (int i = 0; i < PI_Keta; i++)
			{
				scale *= 10m;
			}
			switch (PI_HsuFl)
			{
				case FKDef.genmKngHsuFl.Down:
					return decimal.Truncate(PI_Value * scale) / scale;
				case FKDef.genmKngHsuFl.Up:
					return (PI_Value < 0 ? decimal.Floor(PI_Value * scale) : decimal.Ceiling(PI_Value * scale)) / scale;
				default:
					return Math.Round(PI_Value, PI_Keta, MidpointRounding.AwayFromZero);
			}
		}

		/// <summary>Appends "time, terminal, user, program, text" to log\FkHb_{kind}_{yyyyMMdd}.log; a failure is ignored.</summary>
		private static void WriteLog(string PI_Kind, string PI_Msg)
		{
			try
			{
				DateTime now = DateTime.Now;
				string path = Path.Combine(gstrMyLogDirNm, "FkHb_" + PI_Kind + "_" + now.ToString("yyyyMMdd", CultureInfo.InvariantCulture) + ".log");
				File.AppendAllText(path, string.Join("\t", now.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture), gstrTanmatu, gstrInpMan, gstrPgID, PI_Msg) + "\r\n");
			}
			catch (Exception)
			{
			}
		}
	}
}

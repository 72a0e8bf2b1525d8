using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Reflection;

namespace MiteRio
{
	/// <summary>
	/// The session of a program: start arguments, folders, the database connection, and the
	/// company, user, program and operation settings that every screen reads.
	/// </summary>
	public sealed partial class FK01
	{
		// Start arguments and session
		public static string gstrPgID = "";
		public static string gstrPgNm = "";
		public static string gstrKaiCd = "";
		public static string gstrKaiRyk = "";
		public static string gstrInpMan = "";
		public static string gstrInpJigyou = "";
		public static string gstrTanmatu = "";
		public static string gstrTanmatuName = "";
		/// <summary>The start arguments from the third on: Tanmatu, TanmatuName, then what a caller adds.</summary>
		public static string[] gstrAddParam = new string[0];
		public static string gstrFormCaption = "";

		// Folders and files (no trailing separator)
		public static string gstrExeDirNm = "";
		public static string gstrDirNm = "";
		public static string gstrMyPgIniFullPath = "";
		public static string gstrXlsDirNm = "";
		public static string gstrMyTmpDirNm = "";
		public static string gstrMyLogDirNm = "";
		public static string gstrDefaultPrinterNm = "";

		public static Com01 gcnnMain;

		/// <summary>The program master: PG_ID (primary key), PG_NM.</summary>
		public static DataTable m_dtC12 = new DataTable();

		// Labels of the classifications
		public static string gstrKIKAKU_TITLE = "";
		public static string gstrHIN_BNR1 = "", gstrHIN_BNR2 = "", gstrHIN_BNR3 = "", gstrHIN_BNR4 = "", gstrHIN_BNR5 = "", gstrHIN_BNR6 = "";
		public static string gstrHIN_KBN1 = "", gstrHIN_KBN2 = "", gstrHIN_KBN3 = "", gstrHIN_KBN4 = "", gstrHIN_KBN5 = "";
		public static string gstrTOKSK_KBN1 = "", gstrTOKSK_KBN2 = "", gstrTOKSK_KBN3 = "", gstrTOKSK_KBN4 = "", gstrTOKSK_KBN5 = "";
		public static string gstrSIRSK_KBN1 = "", gstrSIRSK_KBN2 = "", gstrSIRSK_KBN3 = "", gstrSIRSK_KBN4 = "", gstrSIRSK_KBN5 = "";

		// Decimal places (operation settings of the same name) and the display formats built from them
		public static int gKetaTANKA_SYOSU_DISP;
		public static int gKetaSUR_SYOSU_DISP;
		public static int gKetaJUR_SYOSU_DISP;
		public static int gKetaTANKA_SYOSU_CALC;
		public static int gKetaSUR_SYOSU_CALC;
		public static string gstrFmtTankaSyosuDisp = "#,##0";
		public static string gstrFmtSurSyosuDisp = "#,##0";
		public static string gstrFmtJurSyosuDisp = "#,##0";
		public static string gstrFmtNagasaSyosuDisp = "#,##0";

		public static gtypCdTxtEditorCharSetting gusrEditerCharSet_DenNo = new gtypCdTxtEditorCharSetting(false, false);
		public static gtypCdTxtEditorCharSetting gusrEditerCharSet_MstCd = new gtypCdTxtEditorCharSetting(false, false);

		public static Color gcolorGokeiBack = Color.FromArgb(255, 255, 192);
		public static Color gcolorGokeiFore = Color.Black;
		public static Color gcolorLightBlue = Color.FromArgb(204, 236, 255);
		public static Color gcolorChangeRow = Color.FromArgb(255, 224, 192);
		public static Color gcolorModeNew = Color.FromArgb(192, 255, 192);
		public static Color gcolorModeEdt = Color.FromArgb(255, 255, 160);

		// Operation settings: each is the C15_UNYO row whose UNYO_KEY is the name without "guny"
		public static FKDef.genmZaikoKjn gunyZAIKO_KJN;
		public static string gunyZAIKO_KAISI_YMD = "";
		public static string gunyINP_MIN_YMD = "";
		public static string gunyINP_MAX_YMD = "";
		public static int gunyTAX_LAST_LINE_NO;
		public static int gunyNEBIKI_LAST_LINE_NO;
		public static FKDef.genmKyokaKbn gunyUSE_SOUKO;
		public static FKDef.genmKyokaKbn gunyUSE_IRISU_CASE;
		public static FKDef.genmKyokaKbn gunyUSE_KENMEI;
		public static FKDef.genmKyokaKbn gunyDENPYO_KENSAKU_INIT_ON;
		public static FKDef.genmInpTanKbn gunyINP_TAN_KBN;
		public static FKDef.genmTokhinTankaKbn gunyTOKHIN_TANKA_KBN;
		public static FKDef.genmAkakuroTenkiKbn gunyAKAKUROTENKI_KBN;
		public static string gunyHIN_CD_KANZEI = "";
		public static string gunyHIN_CD_SYOKEIHI = "";
		public static string gunyZEI_CD = "";
		public static string gunyNEBIKI_CD = "";
		public static string gunyKAZEI_URI_CD = "";
		public static string gunyKAZEI_SIR_CD = "";
		public static FKDef.genmTanaHou gunyTANA_HOU;
		public static FKDef.genmGenkaHou gunyGENKA_HOU;
		public static FKDef.genmTanaSurKbn gunyTANA_SUR_KBN;
		public static FKDef.genmKaikeiSoft gunyKAIKEI_SOFT;
		public static FKDef.genmMiharaiOption gunyMIHARAI_OPTION;
		public static FKDef.genmUnyFbHikiNyuOption gunyFB_HIKI_NYUKIN_OPTION;
		public static FKDef.genmKnskInitJigyou gunyKNSK_INIT_JIGYOU;
		public static int gunyDEN_SEARCH_TOP;
		public static FKDef.genmZeiKeisan gunyZEI_KEISAN;
		public static FKDef.genmZeiSansyutu gunyZEI_SANSYUTU;
		public static FKDef.genmRirekiKbn gunyRIREKI_KBN;

		// Feature switches: the C15_UNYO row named without "gkino", on when its value is 1
		public static bool gkinoJYU_USE_NOUKIMEISAI;
		public static bool gkinoSIR_USE_MEMO;
		public static bool gkinoSIR_USE_TEKIYOU;
		public static bool gkinoURI_USE_GOTANTOU;
		public static bool gkinoURI_USE_JYUGENKA;
		public static bool gkinoURI_USE_JYUNO;
		public static bool gkinoURI_USE_JYUNOMEISAI;
		public static bool gkinoURI_USE_MEMO;
		public static bool gkinoURI_USE_NOUNYUSAKI;
		public static bool gkinoURI_USE_NOUNYUSAKIADR;
		public static bool gkinoURI_USE_TEKIYOU;
		public static bool gkinoURI_USE_TIKU;
		public static bool gkinoURI_USE_TOKSKTNO;
		public static bool gkinoURI_AUTO_SYUKKAKBN;
		public static bool gkinoHTU_USE_NOUKIMEISAI;
		public static bool gkinoHTU_USE_CHOKUSOSAKI;

		/// <summary>PG_ID and TAN_CD of the C15_UNYO rows that hold the settings common to all programs.</summary>
		private const string C_UNYO_COMM_PGID = "C15";

		/// <summary>Fiscal settlement month and day (MMDD, day 99 = month end) and the system's start date.</summary>
		private static string m_strKessanMd = "";
		private static string m_strKaisiYmd = "";

		/// <summary>The settings file beside the exes.</summary>
		public static string SettingsIniPath
		{
			get { return Path.Combine(gstrExeDirNm, "FkHb.ini"); }
		}

		/// <summary>
		/// Starts the session: takes company, user and terminal from the start arguments
		/// (KaiCd InpMan Tanmatu TanmatuName ...) or, without them, from [Start] of FkHb.ini, sets
		/// the folders, and with PI_UseDb connects to the database and reads the company, the user,
		/// the program master and the operation settings. Returns 0, or -255 with PO_ErrMsg.
		/// </summary>
		public static int FK01_Initialize(bool PI_UseDb, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			try
			{
				gstrExeDirNm = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('\\', '/');
				gstrDirNm = gstrExeDirNm;
				string ini = SettingsIniPath;

				string[] args = StartArguments();
				if (args.Length < 4)
				{
					args = new string[] { IniValue(ini, "Start", "KaiCd", ""), IniValue(ini, "Start", "InpMan", ""), IniValue(ini, "Start", "Tanmatu", ""), IniValue(ini, "Start", "TanmatuName", "") };
				}
				gstrKaiCd = args[0];
				gstrInpMan = args[1];
				gstrTanmatu = args[2];
				gstrTanmatuName = args[3];
				gstrAddParam = new string[args.Length - 2];
				Array.Copy(args, 2, gstrAddParam, 0, gstrAddParam.Length);

				gstrMyPgIniFullPath = Path.Combine(gstrExeDirNm, "FkHb_" + gstrPgID + ".ini");
				gstrXlsDirNm = ExeSubDir(IniValue(ini, "Path", "XlsDir", @"..\xls"));
				gstrMyTmpDirNm = ExeSubDir(IniValue(ini, "Path", "TmpDir", "tmp"));
				gstrMyLogDirNm = ExeSubDir(IniValue(ini, "Path", "LogDir", "log"));
				Directory.CreateDirectory(gstrMyTmpDirNm);
				Directory.CreateDirectory(gstrMyLogDirNm);
				gstrDefaultPrinterNm = IniValue(ini, "Printer", "Default", IniValue(ini, "Printer", "Printers", "").Split(',')[0].Trim());

				if (!PI_UseDb)
				{
					return 0;
				}

				SqlConnectionStringBuilder csb = new SqlConnectionStringBuilder();
				csb.DataSource = IniValue(ini, "DB", "Server", "127.0.0.1") + "," + IniValue(ini, "DB", "Port", "1433");
				csb.InitialCatalog = IniValue(ini, "DB", "Database", "");
				csb.UserID = IniValue(ini, "DB", "User", "");
				csb.Password = IniValue(ini, "DB", "Password", "");
				gcnnMain = new Com01(csb.ConnectionString);
				if (gcnnMain.Open() != Com01Def.Com01Err.Ok)
				{
					PO_ErrMsg = "データベースに接続できませんでした。\r\n" + gcnnMain.ErrMsg;
					return -255;
				}

				DataSet ds = new DataSet();
				if (gcnnMain.ExecuteAdapter("SELECT KAISYA_RYK FROM C01_KAISYA WHERE KAISYA_CD = @KAISYA_CD", ref ds, "", Prm("@KAISYA_CD", gstrKaiCd)) != Com01Def.Com01Err.Ok)
				{
					PO_ErrMsg = "会社（コード：" + gstrKaiCd + "）の情報が読み込めませんでした。\r\n" + gcnnMain.ErrMsg;
					return -255;
				}
				gstrKaiRyk = Convert.ToString(ds.Tables[0].Rows[0]["KAISYA_RYK"]).Trim();

				ds = new DataSet();
				if (gcnnMain.ExecuteAdapter("SELECT TAN_NM, JIGYOU_CD FROM M29_TANTO WHERE TAN_CD = @TAN_CD AND KAISYA_CD = @KAISYA_CD", ref ds, "", Prm("@TAN_CD", gstrInpMan), Prm("@KAISYA_CD", gstrKaiCd)) != Com01Def.Com01Err.Ok)
				{
					PO_ErrMsg = "担当者（コード：" + gstrInpMan + "）の情報が読み込めませんでした。\r\n" + gcnnMain.ErrMsg;
					return -255;
				}
				gstrInpJigyou = Convert.ToString(ds.Tables[0].Rows[0]["JIGYOU_CD"]).Trim();
				gstrFormCaption = gstrKaiRyk + "  " + Convert.ToString(ds.Tables[0].Rows[0]["TAN_NM"]).Trim();

				ds = new DataSet();
				if (gcnnMain.ExecuteAdapter("SELECT PG_ID, PG_NM FROM C12_PROGRAM", ref ds, "") < 0)
				{
					PO_ErrMsg = "プログラムマスタが読み込めませんでした。\r\n" + gcnnMain.ErrMsg;
					return -255;
				}
				m_dtC12 = ds.Tables[0];
				m_dtC12.PrimaryKey = new DataColumn[] { m_dtC12.Columns["PG_ID"] };
				DataRow pg = m_dtC12.Rows.Find(gstrPgID);
				gstrPgNm = pg == null ? "" : Convert.ToString(pg["PG_NM"]).Trim();

				return FK01_GetUnyoInfoComm(ref PO_ErrMsg) < 0 ? -255 : 0;
			}
			catch (Exception ex)
			{
				PO_ErrMsg = ErrText(ex);
				return -255;
			}
		}

		/// <summary>Ends the session: takes this program out of the running-program table and closes the connection.</summary>
		public static void FK01_Finalize()
		{
			if (gcnnMain == null)
			{
				return;
			}
			string msg = "";
			FK01_FncClear_PGID(gstrPgID, ref msg);
			gcnnMain.Close();
			gcnnMain = null;
		}

		/// <summary>
		/// Reads the operation settings common to all programs (C15_UNYO, PG_ID "C15", TAN_CD "")
		/// into the guny/gkino globals, the decimal places and formats and the labels. A setting
		/// without a row keeps its value. Returns 0, or -255 with PO_ErrMsg.
		/// </summary>
		public static int FK01_GetUnyoInfoComm(ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			try
			{
				DataSet ds = new DataSet();
				if (gcnnMain.ExecuteAdapter("SELECT UNYO_KEY, UNYO_VAL FROM C15_UNYO WHERE PG_ID = @PG_ID AND TAN_CD = '' AND KAISYA_CD = @KAISYA_CD", ref ds, "", Prm("@PG_ID", C_UNYO_COMM_PGID), Prm("@KAISYA_CD", gstrKaiCd)) < 0)
				{
					PO_ErrMsg = "運用設定が読み込めませんでした。\r\n" + gcnnMain.ErrMsg;
					return -255;
				}
				Dictionary<string, string> vals = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
				foreach (DataRow row in ds.Tables[0].Rows)
				{
					vals[Convert.ToString(row["UNYO_KEY"]).Trim()] = Convert.ToString(row["UNYO_VAL"]).Trim();
				}

				foreach (FieldInfo fld in typeof(FK01).GetFields(BindingFlags.Public | BindingFlags.Static))
				{
					string key = fld.Name.StartsWith("guny") ? fld.Name.Substring(4)
						: fld.Name.StartsWith("gkino") || fld.Name.StartsWith("gKeta") ? fld.Name.Substring(5)
						: IsLabel(fld.Name) ? fld.Name.Substring(4) : null;
					string val;
					if (key == null || !vals.TryGetValue(key, out val))
					{
						continue;
					}
					if (fld.FieldType == typeof(string))
					{
						fld.SetValue(null, val);
					}
					else if (fld.FieldType == typeof(bool))
					{
						fld.SetValue(null, val == "1");
					}
					else if (fld.FieldType.IsEnum)
					{
						fld.SetValue(null, Enum.ToObject(fld.FieldType, ToInt(val)));
					}
					else
					{
						fld.SetValue(null, ToInt(val));
					}
				}
				vals.TryGetValue("KESSAN_MD", out m_strKessanMd);
				vals.TryGetValue("KAISI_YMD", out m_strKaisiYmd);
				m_strKessanMd = m_strKessanMd ?? "";
				m_strKaisiYmd = m_strKaisiYmd ?? "";

				gstrFmtTankaSyosuDisp = NumberFormat(gKetaTANKA_SYOSU_DISP);
				gstrFmtSurSyosuDisp = NumberFormat(gKetaSUR_SYOSU_DISP);
				gstrFmtJurSyosuDisp = NumberFormat(gKetaJUR_SYOSU_DISP);
				string nagasa;
				gstrFmtNagasaSyosuDisp = NumberFormat(vals.TryGetValue("NAGASA_SYOSU_DISP", out nagasa) ? ToInt(nagasa) : 0);
				return 0;
			}
			catch (Exception ex)
			{
				PO_ErrMsg = ErrText(ex);
				return -255;
			}
		}

		/// <summary>
		/// Reads one operation setting of a program and user. Returns 0 with the value and its three
		/// notes, 15 when there is no such row, -255 with PO_ErrMsg.
		/// </summary>
		public static int FK01_GetUnyoInfoOne(string PI_PgId, string PI_TanCd, string PI_Key, ref string PO_Value, ref string PO_ErrMsg, ref string PO_Bikou1, ref string PO_Bikou2, ref string PO_Bikou3)
		{
			PO_ErrMsg = "";
			DataSet ds = new DataSet();
			Com01Def.Com01Err ret = gcnnMain.ExecuteAdapter("SELECT UNYO_VAL, BIKOU_1, BIKOU_2, BIKOU_3 FROM C15_UNYO WHERE PG_ID = @PG_ID AND TAN_CD = @TAN_CD AND UNYO_KEY = @UNYO_KEY AND KAISYA_CD = @KAISYA_CD", ref ds, "",
				Prm("@PG_ID", PI_PgId), Prm("@TAN_CD", PI_TanCd), Prm("@UNYO_KEY", PI_Key), Prm("@KAISYA_CD", gstrKaiCd));
			if (ret < 0)
			{
				PO_ErrMsg = "運用設定が読み込めませんでした。\r\n" + gcnnMain.ErrMsg;
				return -255;
			}
			if (ret == Com01Def.Com01Err.Inv)
			{
				return 15;
			}
			DataRow row = ds.Tables[0].Rows[0];
			PO_Value = Convert.ToString(row["UNYO_VAL"]);
			PO_Bikou1 = Convert.ToString(row["BIKOU_1"]);
			PO_Bikou2 = Convert.ToString(row["BIKOU_2"]);
			PO_Bikou3 = Convert.ToString(row["BIKOU_3"]);
			return 0;
		}

		/// <summary>
		/// Writes one operation setting of a program and user (the row is added when missing), in
		/// the caller's transaction if there is one. Returns 0, or -255 with PO_ErrMsg.
		/// </summary>
		public static int FK01_WriteUnyoInfo(string PI_PgId, string PI_TanCd, string PI_Key, string PI_Value, ref string PO_ErrMsg, bool PI_HenkoOk, bool PI_HyojiOk, string PI_Bikou1, string PI_Bikou2, string PI_Bikou3)
		{
			PO_ErrMsg = "";
			Func<SqlParameter[]> prms = () => new SqlParameter[] {
				Prm("@PG_ID", PI_PgId), Prm("@TAN_CD", PI_TanCd), Prm("@UNYO_KEY", PI_Key), Prm("@UNYO_VAL", PI_Value),
				Prm("@HENKO_OK", PI_HenkoOk ? 1 : 0), Prm("@HYOJI_OK", PI_HyojiOk ? 1 : 0),
				Prm("@BIKOU_1", PI_Bikou1), Prm("@BIKOU_2", PI_Bikou2), Prm("@BIKOU_3", PI_Bikou3),
				Prm("@INPMAN", gstrInpMan), Prm("@KAISYA_CD", gstrKaiCd) };
			int cnt = 0;
			Com01Def.Com01Err ret = gcnnMain.RunSql("UPDATE C15_UNYO SET UNYO_VAL = @UNYO_VAL, HENKO_OK = @HENKO_OK, HYOJI_OK = @HYOJI_OK, BIKOU_1 = @BIKOU_1, BIKOU_2 = @BIKOU_2, BIKOU_3 = @BIKOU_3, MNT_YMD = GETDATE(), INPMAN = @INPMAN, CNTER = CNTER + 1 " +
				"WHERE PG_ID = @PG_ID AND TAN_CD = @TAN_CD AND UNYO_KEY = @UNYO_KEY AND KAISYA_CD = @KAISYA_CD", ref cnt, prms());
			if (ret == Com01Def.Com01Err.Ok && cnt == 0)
			{
				ret = gcnnMain.RunSql("INSERT INTO C15_UNYO (KAISYA_CD, PG_ID, TAN_CD, UNYO_KEY, UNYO_VAL, HENKO_OK, HYOJI_OK, BIKOU_1, BIKOU_2, BIKOU_3, TRK_YMD, MNT_YMD, INPMAN, CNTER) " +
					"VALUES (@KAISYA_CD, @PG_ID, @TAN_CD, @UNYO_KEY, @UNYO_VAL, @HENKO_OK, @HYOJI_OK, @BIKOU_1, @BIKOU_2, @BIKOU_3, GETDATE(), GETDATE(), @INPMAN, 0)", ref cnt, prms());
			}
			if (ret != Com01Def.Com01Err.Ok)
			{
				PO_ErrMsg = "運用設定の書き込みに失敗しました。\r\n" + gcnnMain.ErrMsg;
				return -255;
			}
			return 0;
		}

		/// <summary>The start arguments, when this process is one of the system's programs (FkHb*.exe).</summary>
		private static string[] StartArguments()
		{
			Assembly entry = Assembly.GetEntryAssembly();
			string[] all = Environment.GetCommandLineArgs();
			if (entry == null || !entry.GetName().Name.StartsWith("FkHb", StringComparison.OrdinalIgnoreCase) || all.Length < 1)
			{
				return new string[0];
			}
			string[] args = new string[all.Length - 1];
			Array.Copy(all, 1, args, 0, args.Length);
			return args;
		}

		private static bool IsLabel(string PI_Name)
		{
			foreach (string head in new string[] { "gstrHIN_BNR", "gstrHIN_KBN", "gstrTOKSK_KBN", "gstrSIRSK_KBN", "gstrKIKAKU_TITLE" })
			{
				if (PI_Name.StartsWith(head))
				{
					return true;
				}
			}
			return false;
		}

		private static string IniValue(string PI_Path, string PI_Section, string PI_Key, string PI_Default)
		{
			string value = "";
			return Com05.Com05_IniGet(PI_Path, PI_Section, PI_Key, ref value) == 0 && value != "" ? value : PI_Default;
		}

		/// <summary>A folder given relative to the exe folder, as a full path without a trailing separator.</summary>
		private static string ExeSubDir(string PI_Dir)
		{
			return Path.GetFullPath(Path.Combine(gstrExeDirNm, Com05.LocalPath(PI_Dir))).TrimEnd('\\', '/');
		}

		private static string NumberFormat(int PI_Keta)
		{
			return PI_Keta > 0 ? "#,##0." + new string('0', PI_Keta) : "#,##0";
		}

		private static int ToInt(string PI_Value)
		{
			int n;
			return int.TryParse(PI_Value, out n) ? n : 0;
		}

		/// <summary>A parameter of new SQL.</summary>
		internal static SqlParameter Prm(string PI_Name, object PI_Value)
		{
			return new SqlParameter(PI_Name, PI_Value ?? "");
		}

		/// <summary>The message of an exception with the class and method that caught it.</summary>
		internal static string ErrText(Exception PI_Ex)
		{
			StackFrame frame = new StackTrace().GetFrame(1);
			return PI_Ex.Message + "\r\n\r\n" + frame.GetMethod().ReflectedType.ToString() + "\r\n" + frame.GetMethod().Name;
		}
	}
}

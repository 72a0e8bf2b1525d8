using System;
using System.Data;

namespace MiteRio
{
	/// <summary>
	/// Permissions of the staff per program, from M30_KENGEN.KYOKA_KBN: a sum of 1 照会 (view),
	/// 2 追加 (add), 4 修正 (edit), 8 削除 (delete) and 16 実行 (run a batch); 0 or no row means
	/// the program can't be used. The Can* checks take that value, or -1 for the current program
	/// and user.
	/// </summary>
	public sealed partial class FK01
	{
		private const int C_KENGEN_SYOKAI = 1;
		private const int C_KENGEN_ADD = 2;
		private const int C_KENGEN_EDIT = 4;
		private const int C_KENGEN_DELETE = 8;
		private const int C_KENGEN_EXECUTE = 16;

		/// <summary>Reads the permission of a staff member for a program. Returns 0, or -255 with PO_ErrMsg.</summary>
		public static int FK01_GetKengen(string PI_PgId, string PI_TanCd, ref int PO_Kengen, ref string PO_ErrMsg)
		{
			PO_ErrMsg = "";
			PO_Kengen = 0;
			DataSet ds = new DataSet();
			Com01Def.Com01Err ret = gcnnMain.ExecuteAdapter("SELECT KYOKA_KBN FROM M30_KENGEN WHERE PG_ID = @PG_ID AND TAN_CD = @TAN_CD AND KAISYA_CD = @KAISYA_CD", ref ds, "",
				Prm("@PG_ID", PI_PgId), Prm("@TAN_CD", PI_TanCd), Prm("@KAISYA_CD", gstrKaiCd));
			if (ret < 0)
			{
				PO_ErrMsg = "権限情報の読み込みに失敗しました。\r\n" + gcnnMain.ErrMsg;
				return -255;
			}
			if (ret == Com01Def.Com01Err.Ok)
			{
				PO_Kengen = Convert.ToInt32(ds.Tables[0].Rows[0]["KYOKA_KBN"]);
			}
			return 0;
		}

		public static bool FK01_Kengen_CanUse(int PI_Kengen)
		{
			return Kengen(PI_Kengen) > 0;
		}

		public static bool FK01_Kengen_CanSyokai(int PI_Kengen)
		{
			return (Kengen(PI_Kengen) & C_KENGEN_SYOKAI) != 0;
		}

		public static bool FK01_Kengen_CanAdd(int PI_Kengen)
		{
			return (Kengen(PI_Kengen) & C_KENGEN_ADD) != 0;
		}

		public static bool FK01_Kengen_CanEdit(int PI_Kengen)
		{
			return (Kengen(PI_Kengen) & C_KENGEN_EDIT) != 0;
		}

		public static bool FK01_Kengen_CanDelete(int PI_Kengen)
		{
			return (Kengen(PI_Kengen) & C_KENGEN_DELETE) != 0;
		}

		public static bool FK01_Kengen_CanExecute(int PI_Kengen)
		{
			return (Kengen(PI_Kengen) & C_KENGEN_EXECUTE) != 0;
		}

		/// <summary>The permission value, read for the current program and user when it is -1 (0 when that read fails).</summary>
		private static int Kengen(int PI_Kengen)
		{
			if (PI_Kengen != -1)
			{
				return PI_Kengen;
			}
			int kengen = 0;
			string msg = "";
			FK01_GetKengen(gstrPgID, gstrInpMan, ref kengen, ref msg);
			return kengen;
		}
	}
}

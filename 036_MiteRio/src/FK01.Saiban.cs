using System;
using System.Data;

namespace MiteRio
{
	/// <summary>
	/// Numbering of data numbers and slip numbers from the numbering table C10_SAIBAN, one row per
	/// company and numbering kind (the slip class: "1" purchases, "5" sales, "7" stock in/out,
	/// "B" lot serials, ...). DATA_NO and DEN_NO hold the last numbers issued.
	/// </summary>
	public sealed partial class FK01
	{
		public struct typSaiban
		{
			public FKDef.genmSaibanHou SAIBANHOU;

			public int DATA_NO;

			public int DEN_NO;

			public int MIN_NO;

			public int MAX_NO;
		}

		/// <summary>
		/// Gives the next data number and slip number of a kind. With PI_Kousin the numbers are
		/// taken: the row is read WITH (UPDLOCK) and advanced in the caller's transaction;
		/// without it they are only shown. With the method Nyuryoku the slip number is typed in
		/// and only the data number advances. The numbers don't depend on the date. Returns 0, or
		/// -255 with PO_ErrMsg (no row, the range is used up, a database error).
		/// </summary>
		public static int FK01_GetSaiban(bool PI_Kousin, string PI_SaibanKbn, string PI_Ymd, ref FKDef.genmSaibanHou PO_SaibanHou, ref int PO_DataNo, ref int PO_DenNo, ref string PO_ErrMsg, ref int PO_MinNo, ref int PO_MaxNo)
		{
			return Saiban(PI_Kousin, PI_SaibanKbn, true, ref PO_SaibanHou, ref PO_DataNo, ref PO_DenNo, ref PO_ErrMsg, ref PO_MinNo, ref PO_MaxNo);
		}

		/// <summary>
		/// Gives the next number of a kind that has one counter only (lot serials "B"); otherwise
		/// as FK01_GetSaiban.
		/// </summary>
		public static int FK01_GetSaiban_Oya(bool PI_Kousin, string PI_SaibanKbn, int PI_Ymd, ref int PO_No, ref string PO_ErrMsg, ref int PO_MinNo, ref int PO_MaxNo)
		{
			FKDef.genmSaibanHou hou = 0;
			int denNo = 0;
			return Saiban(PI_Kousin, PI_SaibanKbn, false, ref hou, ref PO_No, ref denNo, ref PO_ErrMsg, ref PO_MinNo, ref PO_MaxNo);
		}

		private static int Saiban(bool PI_Kousin, string PI_SaibanKbn, bool PI_WithDenNo, ref FKDef.genmSaibanHou PO_SaibanHou, ref int PO_DataNo, ref int PO_DenNo, ref string PO_ErrMsg, ref int PO_MinNo, ref int PO_MaxNo)
		{
			PO_ErrMsg = "";
			try
			{
				DataSet ds = new DataSet();
				Com01Def.Com01Err ret = gcnnMain.ExecuteAdapter("SELECT SAIBANHOU, DATA_NO, DEN_NO, MIN_NO, MAX_NO FROM C10_SAIBAN" + (PI_Kousin ? " WITH (UPDLOCK)" : "") +
					" WHERE SAIBAN_KBN = @SAIBAN_KBN AND KAISYA_CD = @KAISYA_CD", ref ds, "", Prm("@SAIBAN_KBN", PI_SaibanKbn), Prm("@KAISYA_CD", gstrKaiCd));
				if (ret == Com01Def.Com01Err.Inv)
				{
					PO_ErrMsg = "採番情報が登録されていません。（採番区分：" + PI_SaibanKbn + "）";
					return -255;
				}
				if (ret != Com01Def.Com01Err.Ok)
				{
					PO_ErrMsg = (ret == Com01Def.Com01Err.LockErr ? "他の端末で採番中のため、採番できませんでした。" : "採番情報の読み込みに失敗しました。") + "\r\n" + gcnnMain.ErrMsg;
					return -255;
				}
				DataRow row = ds.Tables[0].Rows[0];
				PO_SaibanHou = (FKDef.genmSaibanHou)Convert.ToInt32(row["SAIBANHOU"]);
				PO_MinNo = Convert.ToInt32(row["MIN_NO"]);
				PO_MaxNo = Convert.ToInt32(row["MAX_NO"]);
				PO_DataNo = Math.Max(Convert.ToInt32(row["DATA_NO"]) + 1, PO_MinNo);
				PO_DenNo = PI_WithDenNo && PO_SaibanHou != FKDef.genmSaibanHou.Nyuryoku ? Convert.ToInt32(row["DEN_NO"]) + 1 : 0;
				if (PO_MaxNo != 0 && PO_DataNo > PO_MaxNo)
				{
					PO_ErrMsg = "採番範囲の上限に達しました。（採番区分：" + PI_SaibanKbn + "）\r\nシステム担当者に連絡して下さい。";
					return -255;
				}
				if (!PI_Kousin)
				{
					return 0;
				}
				int cnt = 0;
				if (gcnnMain.RunSql("UPDATE C10_SAIBAN SET DATA_NO = @DATA_NO" + (PO_DenNo != 0 ? ", DEN_NO = @DEN_NO" : "") +
					" WHERE SAIBAN_KBN = @SAIBAN_KBN AND KAISYA_CD = @KAISYA_CD", ref cnt,
					Prm("@DATA_NO", PO_DataNo), Prm("@DEN_NO", PO_DenNo), Prm("@SAIBAN_KBN", PI_SaibanKbn), Prm("@KAISYA_CD", gstrKaiCd)) != Com01Def.Com01Err.Ok)
				{
					PO_ErrMsg = "採番情報の更新に失敗しました。\r\n" + gcnnMain.ErrMsg;
					return -255;
				}
				return 0;
			}
			catch (Exception ex)
			{
				PO_ErrMsg = ErrText(ex);
				return -255;
			}
		}
	}
}

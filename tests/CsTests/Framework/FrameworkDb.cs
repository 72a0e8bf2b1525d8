using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace MiteRio.Tests.Framework
{
	/// <summary>
	/// The database side of the framework tests: one session started by FK01_Initialize on the
	/// stand-in, and rows put in and read back with parameters (@p0, @p1, ... and @KAISYA_CD).
	/// </summary>
	internal static class FrameworkDb
	{
		public const string C_TANMATU = "TTEST";

		public static void StartSession()
		{
			if (FK01.gcnnMain != null)
			{
				return;
			}
			string msg = "";
			if (FK01.FK01_Initialize(true, ref msg) != 0)
			{
				throw new InvalidOperationException(msg);
			}
			// The screens the tests open register on a terminal of their own, not on the users' one.
			FK01.gstrTanmatu = C_TANMATU;
		}

		private static SqlParameter[] Prms(object[] PI_Values)
		{
			List<SqlParameter> lst = new List<SqlParameter>();
			for (int i = 0; i < PI_Values.Length; i++)
			{
				lst.Add(new SqlParameter("@p" + i, PI_Values[i] ?? DBNull.Value));
			}
			lst.Add(new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd));
			return lst.ToArray();
		}

		public static void Exec(string PI_Sql, params object[] PI_Values)
		{
			int cnt = 0;
			if (FK01.gcnnMain.RunSql(PI_Sql, ref cnt, Prms(PI_Values)) < 0)
			{
				throw new InvalidOperationException(FK01.gcnnMain.ErrMsg + "\r\n" + PI_Sql);
			}
		}

		public static DataTable Rows(string PI_Sql, params object[] PI_Values)
		{
			DataSet ds = new DataSet();
			if (FK01.gcnnMain.ExecuteAdapter(PI_Sql, ref ds, "", Prms(PI_Values)) < 0)
			{
				throw new InvalidOperationException(FK01.gcnnMain.ErrMsg + "\r\n" + PI_Sql);
			}
			return ds.Tables[0];
		}

		/// <summary>Sets common operation settings (C15_UNYO, PG_ID "C15") and gives back a way to restore the earlier rows.</summary>
		public static Action SetCommonUnyo(params string[] PI_KeyValues)
		{
			List<Action> undo = new List<Action>();
			for (int i = 0; i < PI_KeyValues.Length; i += 2)
			{
				string key = PI_KeyValues[i];
				DataTable old = Rows("SELECT UNYO_VAL, BIKOU_1, BIKOU_2, BIKOU_3 FROM C15_UNYO WHERE PG_ID = 'C15' AND TAN_CD = '' AND UNYO_KEY = @p0 AND KAISYA_CD = @KAISYA_CD", key);
				string oldVal = old.Rows.Count > 0 ? Convert.ToString(old.Rows[0][0]) : null;
				// The setting's choices (BIKOU_1..3) stay as they are
				string[] bikou = old.Rows.Count > 0 ? new[] { Convert.ToString(old.Rows[0][1]), Convert.ToString(old.Rows[0][2]), Convert.ToString(old.Rows[0][3]) } : new[] { "", "", "" };
				string msg = "";
				FK01.FK01_WriteUnyoInfo("C15", "", key, PI_KeyValues[i + 1], ref msg, true, true, bikou[0], bikou[1], bikou[2]);
				undo.Add(oldVal != null
					? (Action)(() => FK01.FK01_WriteUnyoInfo("C15", "", key, oldVal, ref msg, true, true, bikou[0], bikou[1], bikou[2]))
					: () => Exec("DELETE FROM C15_UNYO WHERE PG_ID = 'C15' AND TAN_CD = '' AND UNYO_KEY = @p0 AND KAISYA_CD = @KAISYA_CD", key));
			}
			return () =>
			{
				undo.ForEach(a => a());
				string msg = "";
				FK01.FK01_GetUnyoInfoComm(ref msg);
			};
		}
	}
}

using System;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;

namespace MiteRio
{
	/// <summary>
	/// The connection to the system's SQL Server database. Every query and statement of the
	/// programs goes through one instance (FK01.gcnnMain, or one handed to a data class), inside
	/// the transaction started by BeginTrans when there is one. Results come back as
	/// Com01Def.Com01Err; the message of the last failure is kept in ErrMsg.
	/// </summary>
	public class Com01
	{
		private readonly SqlConnection m_Cnn;
		private SqlTransaction m_Tran;

		/// <summary>Where the server runs; the settings know only local servers.</summary>
		public Com01Def.genmDBServerFl m_DBServerFl = Com01Def.genmDBServerFl.Lan;

		/// <summary>The name of the database connected to.</summary>
		public string DatabaseNm { get; private set; }

		/// <summary>The message of the last failed call, "" after a successful one.</summary>
		public string ErrMsg { get; private set; } = "";

		public Com01(string PI_ConnectionString)
		{
			m_Cnn = new SqlConnection(PI_ConnectionString);
			DatabaseNm = new SqlConnectionStringBuilder(PI_ConnectionString).InitialCatalog;
		}

		public Com01Def.Com01Err Open()
		{
			return Run(() =>
			{
				m_Cnn.Open();
				return Com01Def.Com01Err.Ok;
			});
		}

		public void Close()
		{
			m_Tran = null;
			m_Cnn.Close();
		}

		/// <summary>
		/// Runs a query and fills its rows into PO_Ds. The rows go into the table named
		/// PI_TableNm, or into the DataSet's default table "Table" when the name is blank; a table
		/// that is not there yet is added, one that is there gets the rows appended. Returns Inv
		/// when the query gave no rows (the table is added all the same).
		/// </summary>
		public Com01Def.Com01Err ExecuteAdapter(string PI_Sql, ref DataSet PO_Ds, string PI_TableNm = "", params SqlParameter[] PI_Params)
		{
			if (PO_Ds == null)
			{
				PO_Ds = new DataSet();
			}
			DataSet ds = PO_Ds;
			return Run(() =>
			{
				using (SqlCommand cmd = NewCommand(PI_Sql, PI_Params))
				using (SqlDataAdapter da = new SqlDataAdapter(cmd))
				{
					try
					{
						int rows = string.IsNullOrEmpty(PI_TableNm) ? da.Fill(ds) : da.Fill(ds, PI_TableNm);
						return rows == 0 ? Com01Def.Com01Err.Inv : Com01Def.Com01Err.Ok;
					}
					finally
					{
						cmd.Parameters.Clear();
					}
				}
			});
		}

		/// <summary>Runs a statement; see RunSql(string, ref int, ...).</summary>
		public Com01Def.Com01Err RunSql(string PI_Sql)
		{
			int cnt = 0;
			return RunSql(PI_Sql, ref cnt);
		}

		/// <summary>
		/// Runs a statement and puts the number of rows it changed into PO_RecCnt (callers that need a
		/// row read the count: a statement that changes no row is no failure). Returns PrKeyErr on a
		/// duplicate key, LockErr when another session holds the rows.
		/// </summary>
		public Com01Def.Com01Err RunSql(string PI_Sql, ref int PO_RecCnt, params SqlParameter[] PI_Params)
		{
			int cnt = 0;
			Com01Def.Com01Err ret = Run(() =>
			{
				using (SqlCommand cmd = NewCommand(PI_Sql, PI_Params))
				{
					try
					{
						cnt = cmd.ExecuteNonQuery();
					}
					finally
					{
						cmd.Parameters.Clear();
					}
				}
				return Com01Def.Com01Err.Ok;
			});
			PO_RecCnt = Math.Max(cnt, 0);
			return ret;
		}

		public Com01Def.Com01Err BeginTrans()
		{
			return Run(() =>
			{
				m_Tran = m_Cnn.BeginTransaction();
				return Com01Def.Com01Err.Ok;
			});
		}

		public Com01Def.Com01Err Commit()
		{
			return EndTrans(true);
		}

		public Com01Def.Com01Err RollBack()
		{
			return EndTrans(false);
		}

		/// <summary>
		/// The server's clock as "yyyy/MM/dd HH:mm:ss", or "yyyy/MM/dd" with PI_DateOnly; "" when
		/// it can't be read.
		/// </summary>
		public string GetSvrTime(bool PI_DateOnly)
		{
			object value = null;
			Run(() =>
			{
				using (SqlCommand cmd = NewCommand("SELECT GETDATE()", null))
				{
					value = cmd.ExecuteScalar();
				}
				return Com01Def.Com01Err.Ok;
			});
			if (!(value is DateTime))
			{
				return "";
			}
			return ((DateTime)value).ToString(PI_DateOnly ? "yyyy/MM/dd" : "yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture);
		}

		private Com01Def.Com01Err EndTrans(bool PI_Commit)
		{
			if (m_Tran == null)
			{
				ErrMsg = "トランザクションが開始されていません。";
				return Com01Def.Com01Err.Err;
			}
			SqlTransaction tran = m_Tran;
			m_Tran = null;
			return Run(() =>
			{
				if (PI_Commit)
				{
					tran.Commit();
				}
				else
				{
					tran.Rollback();
				}
				return Com01Def.Com01Err.Ok;
			});
		}

		private SqlCommand NewCommand(string PI_Sql, SqlParameter[] PI_Params)
		{
			SqlCommand cmd = new SqlCommand(PI_Sql, m_Cnn, m_Tran);
			if (PI_Params != null)
			{
				cmd.Parameters.AddRange(PI_Params);
			}
			return cmd;
		}

		/// <summary>Runs one database call and turns a failure into its Com01Err with ErrMsg.</summary>
		private Com01Def.Com01Err Run(Func<Com01Def.Com01Err> PI_Call)
		{
			try
			{
				Com01Def.Com01Err ret = PI_Call();
				ErrMsg = "";
				return ret;
			}
			catch (SqlException ex)
			{
				ErrMsg = ex.Errors.Count > 0 ? ex.Errors[0].Message : ex.Message;
				switch (ex.Number)
				{
					case 2627:
					case 2601:
						return Com01Def.Com01Err.PrKeyErr;
					case 1222:
					case 1205:
					case -2:
						return Com01Def.Com01Err.LockErr;
					default:
						return Com01Def.Com01Err.Err;
				}
			}
			catch (Exception ex)
			{
				ErrMsg = ex.Message;
				return Com01Def.Com01Err.Err;
			}
		}
	}
}

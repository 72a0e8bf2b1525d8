using System;

namespace MiteRio
{
	/// <summary>
	/// Results of the database class Com01 and the return codes of the data classes built on it.
	/// 0 is success, 15 means no rows, negative values are failures.
	/// </summary>
	public static class Com01Def
	{
		public enum Com01Err
		{
			Ok = 0,
			/// <summary>The query returned no rows, or the statement changed none.</summary>
			Inv = 15,
			/// <summary>A row with the same unique key exists already.</summary>
			PrKeyErr = -110,
			/// <summary>Another session holds the rows (lock timeout or deadlock).</summary>
			LockErr = -115,
			Err = -255
		}

		/// <summary>Where the database runs: on the local network, in the cloud, or a self-hosted cloud.</summary>
		public enum genmDBServerFl
		{
			Lan = 0,
			Cloud = 1,
			Self = 2
		}

		public const int FNC_OK = 0;
		public const int FNC_INV = 15;
		public const int FNC_NG = -255;
		/// <summary>The row was changed by another process (CNTER differs).</summary>
		public const int FNC_NG_PRCNT = -100;
		/// <summary>The code is still used by other data.</summary>
		public const int FNC_NG_USE = -105;
		public const int FNC_NG_PRKEY = -110;
		public const int FNC_NG_LOCK = -115;
		/// <summary>The row was deleted by another process.</summary>
		public const int FNC_NG_DELETE = -150;
	}
}

using System;
using System.Data;

namespace MiteRio
{
    /// <summary>伝票のデータクラスが読んだ行の値（NULL は ""・0 として読む、文字は前後の空白を除く）</summary>
    internal static class DenRow
    {
        internal static string Str(DataRow PI_Row, string PI_Col)
        {
            object v = PI_Row[PI_Col];
            return v == null || v is DBNull ? "" : Convert.ToString(v).Trim();
        }

        internal static decimal Dec(DataRow PI_Row, string PI_Col)
        {
            object v = PI_Row[PI_Col];
            return v == null || v is DBNull ? 0m : Convert.ToDecimal(v);
        }

        internal static int Int(DataRow PI_Row, string PI_Col)
        {
            return (int)Dec(PI_Row, PI_Col);
        }
    }
}

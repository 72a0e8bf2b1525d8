/*
 * Gives the slip classes one shared way to read and write through Com01. Read maps the adapter
 * result to 0, 15 or -255 with a message. The callers then turn rows into structs with Fill and
 * the Str, Dec and Int readers, which read DBNull as "" or 0. Writes are built as text from
 * parameter lists: Values names one parameter after each column, InsertSql and UpdateSql derive
 * the column lists from those names, and LockHd checks and raises a header's CNTER before the
 * write. Key and ReadList add @KAISYA_CD from FK01.gstrKaiCd themselves, so SQL passed with them
 * must use that name.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Globalization;
using System.Reflection;

namespace MiteRio
{
    /// <summary>
    /// 伝票のデータクラスが共に使う読み書き：読んだ行の値（NULL は ""・0 として読む、文字は前後の空白を除く）、
    /// 読み込みと書き込みの SQL、更新カウンタの確認、エラーの文。
    /// </summary>
    internal static class DenRow
    {
        /// <summary>伝票のボディを PO_Hd に読む処理（0 正常、それ以外はエラー）</summary>
        internal delegate int ReadBody<T>(ref T PO_Hd, ref string PO_ErrMsg);

        /// <summary>
        /// A missing column makes the DataRow indexer throw ArgumentException. Trim removes the
        /// padding of fixed-width columns, e.g. "A01   " gives "A01".
        /// </summary>
        internal static string Str(DataRow PI_Row, string PI_Col)
        {
            object v = PI_Row[PI_Col];
            return v == null || v is DBNull ? "" : Convert.ToString(v).Trim();
        }

        internal static decimal Dec(DataRow PI_Row, string PI_Col)
        {
            object v = PI_Row[PI_Col];
            // A value that is not a number makes Convert.ToDecimal throw.
            return v == null || v is DBNull ? 0m : Convert.ToDecimal(v);
        }

        internal static int Int(DataRow PI_Row, string PI_Col)
        {
            // The cast drops the fraction toward zero (2.7 gives 2, -2.7 gives -2) and throws
            // OverflowException outside the int range.
            return (int)Dec(PI_Row, PI_Col);
        }

        /// <summary>
        /// PO_Struct の公開フィールドのうち、行に同じ名前（大文字小文字は問わない）の列があるものに、フィールドの型
        /// （文字・金額・整数・区分）で読んだその列の値を入れる。名前の違う列や別の読み方のフィールドは、この後で入れる。
        /// </summary>
        internal static void Fill<T>(DataRow PI_Row, ref T PO_Struct)
        {
            // For a struct T this boxes a copy. SetValue changes the box, and only the assignment
            // back to PO_Struct at the end carries the values to the caller.
            object o = PO_Struct;
            foreach (FieldInfo f in typeof(T).GetFields(BindingFlags.Public | BindingFlags.Instance))
            {
                // DataColumnCollection looks names up regardless of case and gives null when none
                // matches, so a field without a column keeps its value.
                DataColumn c = PI_Row.Table.Columns[f.Name];
                if (c == null)
                {
                    continue;
                }
                // Fields of any other type, such as the Bd list, are left as they are.
                Type t = f.FieldType;
                if (t == typeof(string)) f.SetValue(o, Str(PI_Row, c.ColumnName));
                else if (t == typeof(decimal)) f.SetValue(o, Dec(PI_Row, c.ColumnName));
                else if (t == typeof(int)) f.SetValue(o, Int(PI_Row, c.ColumnName));
                else if (t.IsEnum) f.SetValue(o, Enum.ToObject(t, Int(PI_Row, c.ColumnName)));
            }
            PO_Struct = (T)o;
        }

        /// <summary>日時の列を yyyy/MM/dd HH:mm:ss の文字で（NULL は ""）</summary>
        internal static string Ymd(DataRow PI_Row, string PI_Col)
        {
            object v = PI_Row[PI_Col];
            // Unlike Str, only DBNull gives "". The '/' and ':' in the pattern are replaced by the
            // current culture's separators.
            return v is DBNull ? "" : Convert.ToDateTime(v).ToString("yyyy/MM/dd HH:mm:ss");
        }

        /// <summary>データアクセスクラスが渡されていなければ ArgumentNullException</summary>
        internal static Com01 CheckCom01(Com01 PI_Com01)
        {
            if (PI_Com01 == null)
            {
                throw new ArgumentNullException("PI_Com01");
            }
            return PI_Com01;
        }

        /// <summary>
        /// PI_Sql を PO_Ds に読む。0：正常、15：該当なし、-255：エラー（PO_ErrMsg に「PI_Name の読み込みに失敗しました。」）
        /// </summary>
        internal static int Read(Com01 PI_Com01, string PI_Sql, out DataSet PO_Ds, string PI_Name, ref string PO_ErrMsg, params SqlParameter[] PI_Params)
        {
            // PO_Ds is always a new DataSet, even when the read fails.
            PO_Ds = new DataSet();
            Com01Def.Com01Err ret = PI_Com01.ExecuteAdapter(PI_Sql, ref PO_Ds, "", PI_Params);
            if (ret == Com01Def.Com01Err.Inv)
            {
                // "Not found" sets no message, so PO_ErrMsg keeps whatever the caller passed in.
                return 15;
            }
            if (ret != Com01Def.Com01Err.Ok)
            {
                PO_ErrMsg = PI_Name + "の読み込みに失敗しました。" + "\r\n" + PI_Com01.ErrMsg;
                return -255;
            }
            return 0;
        }

        /// <summary>
        /// PI_Sql（会社コードを足して）で読んだヘッダを PI_ToHd で PO_List に足し、PI_ReadBd があればボディも読む。
        /// 0、15、-255（PO_ErrMsg）。
        /// </summary>
        internal static int ReadList<T>(Com01 PI_Com01, string PI_Sql, List<SqlParameter> PI_Prms, string PI_Name, Func<DataRow, T> PI_ToHd,
                                        ReadBody<T> PI_ReadBd, List<T> PO_List, ref string PO_ErrMsg)
        {
            // The parameter is added to the caller's own list, so the SQL must use @KAISYA_CD, and
            // the caller's list is changed.
            PI_Prms.Add(new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd));
            DataSet ds;
            int ret = Read(PI_Com01, PI_Sql, out ds, PI_Name, ref PO_ErrMsg, PI_Prms.ToArray());
            if (ret != 0)
            {
                return ret;
            }
            foreach (DataRow r in ds.Tables[0].Rows)
            {
                T hd = PI_ToHd(r);
                // Any nonzero result from the body read gives -255 at once. Headers already added
                // stay in PO_List, and the failing header is not added.
                if (PI_ReadBd != null && PI_ReadBd(ref hd, ref PO_ErrMsg) != 0)
                {
                    return -255;
                }
                PO_List.Add(hd);
            }
            return 0;
        }

        /// <summary>
        /// ヘッダ PI_Table を WITH (UPDLOCK) で読み、更新カウンタを確かめて 1 進める。0、-100、-150、-255。
        /// 他で削除・変更のメッセージには PI_Note を付ける。
        /// </summary>
        internal static int LockHd(Com01 PI_Com01, string PI_Table, int PI_DataNo, int PI_OldCnter, string PI_Name, string PI_Note, ref string PO_ErrMsg)
        {
            DataSet ds;
            // WITH (UPDLOCK) holds the row against other updaters until the surrounding
            // transaction ends, so no other writer can change CNTER between this check and the
            // increment below.
            int ret = Read(PI_Com01, "SELECT CNTER FROM " + PI_Table + " WITH (UPDLOCK) WHERE DATA_NO = @DATA_NO AND KAISYA_CD = @KAISYA_CD", out ds, PI_Name,
                           ref PO_ErrMsg, Key(PI_DataNo).ToArray());
            // 15 here means the header row no longer exists.
            if (ret == 15)
            {
                PO_ErrMsg = PI_Name + "が他で削除されています。" + PI_Note;
                return -150;
            }
            if (ret != 0)
            {
                return ret;
            }
            // Optimistic check: for example, a slip read with CNTER 3 that another save has since
            // raised to 4 gives -100, and no update is made.
            if (Convert.ToInt32(ds.Tables[0].Rows[0]["CNTER"]) != PI_OldCnter)
            {
                PO_ErrMsg = PI_Name + "が他で変更されています。" + PI_Note;
                return -100;
            }
            // The increment makes any other holder of the old count fail the check above.
            return Exec(PI_Com01, "UPDATE " + PI_Table + " SET CNTER = CNTER + 1 WHERE DATA_NO = @DATA_NO AND KAISYA_CD = @KAISYA_CD", PI_Name, ref PO_ErrMsg, Key(PI_DataNo));
        }

        /// <summary>PI_Sql を実行する。0、-255（PO_ErrMsg に「PI_Name の書き込みに失敗しました。」）</summary>
        internal static int Exec(Com01 PI_Com01, string PI_Sql, string PI_Name, ref string PO_ErrMsg, List<SqlParameter> PI_Params)
        {
            int cnt = 0;
            // Only a negative RunSql result counts as a failure. The affected-row count in cnt is
            // not checked, so an UPDATE that matched no row still gives 0.
            if (PI_Com01.RunSql(PI_Sql, ref cnt, PI_Params.ToArray()) < 0)
            {
                PO_ErrMsg = PI_Name + "の書き込みに失敗しました。" + "\r\n" + PI_Com01.ErrMsg;
                return -255;
            }
            return 0;
        }

        /// <summary>列名（カンマ区切り）と同じ並びの値から、列名の SQL パラメータ（null は NULL）</summary>
        internal static List<SqlParameter> Values(string PI_Cols, object[] PI_Values)
        {
            // Names are trimmed, so "A, B" with {1, null} gives @A = 1 and @B = DBNull. PI_Values
            // needs at least as many entries as there are names.
            string[] cols = PI_Cols.Split(',');
            List<SqlParameter> lst = new List<SqlParameter>();
            for (int i = 0; i < cols.Length; i++)
            {
                lst.Add(new SqlParameter("@" + cols[i].Trim(), PI_Values[i] ?? (object)DBNull.Value));
            }
            return lst;
        }

        internal static string InsertSql(string PI_Table, List<SqlParameter> PI_Values)
        {
            List<string> cols = new List<string>();
            // Substring(1) drops the leading '@', so @A and @B give "INSERT INTO T (A, B) VALUES
            // (@A, @B)".
            foreach (SqlParameter p in PI_Values) cols.Add(p.ParameterName.Substring(1));
            return "INSERT INTO " + PI_Table + " (" + string.Join(", ", cols) + ") VALUES (@" + string.Join(", @", cols) + ")";
        }

        /// <summary>
        /// キー（会社・データNo・明細Seq）、更新カウンタ、PI_Keep の列は変えない UPDATE（PI_CntUp なら更新カウンタを 1 進める）
        /// </summary>
        internal static string UpdateSql(string PI_Table, List<SqlParameter> PI_Values, string PI_Where, string PI_Keep, bool PI_CntUp)
        {
            List<string> sets = new List<string>();
            foreach (SqlParameter p in PI_Values)
            {
                string c = p.ParameterName.Substring(1);
                // PI_Keep names one column and is compared case-sensitively. That column is left
                // out of SET along with the key and counter columns.
                if (c != "KAISYA_CD" && c != "DATA_NO" && c != "MEI_SEQ" && c != "CNTER" && c != PI_Keep) sets.Add(c + " = @" + c);
            }
            // For example, @KAISYA_CD, @DATA_NO and @NM with PI_CntUp true give "UPDATE T SET NM =
            // @NM, CNTER = CNTER + 1 WHERE " followed by PI_Where, which must use the same
            // parameter names.
            return "UPDATE " + PI_Table + " SET " + string.Join(", ", sets) + (PI_CntUp ? ", CNTER = CNTER + 1" : "") + " WHERE " + PI_Where;
        }

        /// <summary>キー（データNo・会社）のパラメータ</summary>
        internal static List<SqlParameter> Key(int PI_DataNo)
        {
            return new List<SqlParameter> { new SqlParameter("@DATA_NO", PI_DataNo), new SqlParameter("@KAISYA_CD", FK01.gstrKaiCd) };
        }

        /// <summary>日時の文字を日時の値に（読めなければ NULL）</summary>
        internal static object ToDate(string s)
        {
            DateTime d;
            // Parsed with the invariant culture. Null, "" or unreadable text gives DBNull, so the
            // column is written as NULL.
            return DateTime.TryParse(s ?? "", CultureInfo.InvariantCulture, DateTimeStyles.None, out d) ? (object)d : DBNull.Value;
        }

        /// <summary>例外のメッセージと、これを呼んだメソッドのクラス名・名前</summary>
        internal static string ErrText(Exception ex)
        {
            // Frame 1 is the method that called ErrText, which is the method with the catch block,
            // not necessarily where the exception was thrown.
            StackFrame sf = new StackTrace().GetFrame(1);
            return ex.Message + "\r\n\r\n" + sf.GetMethod().ReflectedType.ToString() + "\r\n" + sf.GetMethod().Name;
        }
    }
}

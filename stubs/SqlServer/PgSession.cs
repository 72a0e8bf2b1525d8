// Part of the SQL Server stand-in: one PostgreSQL connection per client session. It runs the
// translated statements (each inside a savepoint while a transaction is open, so that a failing
// statement leaves the transaction usable, as in SQL Server), reads their rows into result sets
// typed the way SQL Server would type them, and installs Compat.sql into each database it opens.
using System.Security.Cryptography;
using System.Text;
using Npgsql;
using NpgsqlTypes;

namespace SqlServerStandIn;

enum ColType { SmallInt, Int, BigInt, Decimal, Real, Float, Bit, DateTime, NVarChar }

sealed class Column
{
    public string Name;
    public ColType Type;
    public int Scale;
    public bool Long;
}

sealed class ResultSet
{
    public List<Column> Columns = new();
    public List<object[]> Rows = new();
}

sealed class PgSettings
{
    public string Host = "127.0.0.1";
    public int Port = 5433;
    public string User = "postgres";

    public string ConnectionString(string database) => new NpgsqlConnectionStringBuilder
    {
        Host = Host, Port = Port, Username = User, Database = database, Pooling = false,
        SearchPath = "public,tsql", CommandTimeout = 0, IncludeErrorDetail = true,
        // GETDATE() gives this machine's local time, as the programs' DateTime.Now does.
        Timezone = TimeZoneInfo.Local.Id.Contains('/') || TimeZoneInfo.Local.Id == "UTC" ? TimeZoneInfo.Local.Id : null,
    }.ConnectionString;
}

sealed class PgSession : IDisposable
{
    static readonly string CompatSql = new StreamReader(typeof(PgSession).Assembly.GetManifestResourceStream("Compat.sql")!).ReadToEnd();
    static readonly string CompatHash = System.Convert.ToHexString(SHA256.HashData(Encoding.UTF8.GetBytes(CompatSql)));
    static readonly HashSet<string> Ready = new();

    readonly PgSettings settings;
    NpgsqlConnection conn;
    NpgsqlTransaction tx;
    volatile NpgsqlCommand current;
    public string Database { get; private set; }
    /// <summary>Set when the last statement ended the transaction (a deadlock or serialization failure).</summary>
    public bool TransactionLost { get; private set; }

    public PgSession(PgSettings settings, string database)
    {
        this.settings = settings;
        Open(database);
    }

    public void Open(string database)
    {
        Database = database.ToLowerInvariant();
        conn?.Dispose();
        tx = null;
        conn = new NpgsqlConnection(settings.ConnectionString(Database));
        conn.Open();
        EnsureCompat();
    }

    void EnsureCompat()
    {
        lock (Ready)
        {
            if (Ready.Contains(Database)) return;
            Exec("SELECT pg_advisory_lock(1433)");
            try
            {
                using var cmd = new NpgsqlCommand("SELECT d.description FROM pg_namespace n LEFT JOIN pg_description d ON d.objoid = n.oid WHERE n.nspname = 'tsql'", conn);
                if (cmd.ExecuteScalar() as string != CompatHash)
                {
                    Exec(CompatSql);
                    Exec($"COMMENT ON SCHEMA tsql IS '{CompatHash}'");
                }
            }
            finally { Exec("SELECT pg_advisory_unlock(1433)"); }
            Ready.Add(Database);
        }
    }

    public void Exec(string sql)
    {
        using var cmd = new NpgsqlCommand(sql, conn);
        cmd.ExecuteNonQuery();
    }

    /// <summary>Reopens a connection that broke (its server session ended); an open transaction is lost.</summary>
    public void CheckOpen()
    {
        if (conn.State != System.Data.ConnectionState.Open) Open(Database);
    }

    public void Begin(System.Data.IsolationLevel level)
    {
        if (tx != null) throw new StandInError(3902, "A transaction is already open on this connection.");
        tx = conn.BeginTransaction(level);
    }

    public void Commit()
    {
        if (tx == null) throw new StandInError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
        var t = tx; tx = null;
        t.Commit();
    }

    public void Rollback(string savepoint = null)
    {
        if (tx == null) throw new StandInError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
        if (!string.IsNullOrEmpty(savepoint)) { tx.Rollback(savepoint); return; }
        var t = tx; tx = null;
        t.Rollback();
    }

    public void Save(string savepoint)
    {
        if (tx == null) throw new StandInError(628, "Cannot issue SAVE TRANSACTION when there is no active transaction.");
        tx.Save(savepoint);
    }

    /// <summary>Ends what a pooled connection left behind (SQL Server's connection reset).</summary>
    public void Reset(bool keepTransaction)
    {
        CheckOpen();
        if (keepTransaction && tx != null) return;
        if (tx != null) { try { tx.Rollback(); } catch (NpgsqlException) { } tx = null; }
        Exec("RESET ALL");
    }

    public void Cancel()
    {
        try { current?.Cancel(); } catch (Exception) { }
    }

    /// <summary>Runs one statement; returns its rows, or null with <paramref name="count"/> set (-1 when the statement counts nothing).</summary>
    public ResultSet Run(string sql, IList<Param> prms, Dictionary<string, string> spellings, out long count)
    {
        TransactionLost = false;
        if (tx != null) tx.Save("tsql_stmt");
        try
        {
            if (sql.Contains("@tsql_blank")) sql = Blanks(sql, prms);
            ResultSet rs;
            try { rs = RunOnce(sql, prms, spellings, false, out count); }
            catch (PostgresException e) when (e.SqlState is "42P08" or "42P18" && prms.Count > 0)
            {
                // A string parameter whose type PostgreSQL could not infer: send it as text.
                if (tx != null) tx.Rollback("tsql_stmt");
                rs = RunOnce(sql, prms, spellings, true, out count);
            }
            if (tx != null) tx.Release("tsql_stmt");
            return rs;
        }
        catch (Exception e) when (e is PostgresException or OperationCanceledException && tx != null && conn.State == System.Data.ConnectionState.Open)
        {
            if (e is PostgresException { SqlState: "40P01" or "40001" })
            {
                var t = tx; tx = null;
                t.Rollback();
                TransactionLost = true;
            }
            else tx.Rollback("tsql_stmt");
            throw;
        }
    }

    static readonly System.Text.RegularExpressions.Regex BlankMarker = new(@"@(tsql_blank\d+)_(\d+)");

    /// <summary>Puts back the translator's blank strings (@tsql_blankN_L): as T-SQL converts '' to the
    /// type that PostgreSQL infers in their place, 1900-01-01 for a date, 0 for a number, else the string.</summary>
    string Blanks(string sql, IList<Param> prms)
    {
        var types = new Dictionary<string, NpgsqlDbType>();
        try
        {
            using var cmd = new NpgsqlCommand(sql, conn);
            foreach (var p in prms) cmd.Parameters.Add(new NpgsqlParameter(p.Name, p.Type));
            foreach (System.Text.RegularExpressions.Match m in BlankMarker.Matches(sql))
                cmd.Parameters.Add(new NpgsqlParameter(m.Value[1..], NpgsqlDbType.Unknown));
            NpgsqlCommandBuilder.DeriveParameters(cmd);
            foreach (NpgsqlParameter p in cmd.Parameters) types[p.ParameterName] = p.NpgsqlDbType;
        }
        catch (Exception e) when (e is NpgsqlException or InvalidOperationException or NotSupportedException or ArgumentException)
        {
            // The statement itself fails: it runs with the strings as they were and reports why.
            if (tx != null) tx.Rollback("tsql_stmt");
        }
        return BlankMarker.Replace(sql, m => (types.TryGetValue(m.Value[1..], out var type) ? type : NpgsqlDbType.Unknown) switch
        {
            NpgsqlDbType.Timestamp or NpgsqlDbType.TimestampTz or NpgsqlDbType.Date => "'1900-01-01'",
            NpgsqlDbType.Smallint or NpgsqlDbType.Integer or NpgsqlDbType.Bigint or NpgsqlDbType.Numeric
                or NpgsqlDbType.Real or NpgsqlDbType.Double => "0",
            _ => "'" + new string(' ', int.Parse(m.Groups[2].Value)) + "'",
        });
    }

    ResultSet RunOnce(string sql, IList<Param> prms, Dictionary<string, string> spellings, bool textParams, out long count)
    {
        using var cmd = new NpgsqlCommand(sql, conn);
        foreach (var p in prms)
            cmd.Parameters.Add(new NpgsqlParameter(p.Name, p.Value ?? DBNull.Value) { NpgsqlDbType = textParams && p.Type == NpgsqlDbType.Unknown ? NpgsqlDbType.Text : p.Type });
        current = cmd;
        try
        {
            using var r = cmd.ExecuteReader();
            count = -1;
            if (r.FieldCount == 0) { count = r.RecordsAffected; return null; }
            var rs = new ResultSet();
            for (int i = 0; i < r.FieldCount; i++) rs.Columns.Add(Describe(r, i, spellings));
            while (r.Read())
            {
                var row = new object[r.FieldCount];
                for (int i = 0; i < row.Length; i++) row[i] = r.IsDBNull(i) ? null : Value(r, i, rs.Columns[i]);
                rs.Rows.Add(row);
            }
            Settle(rs);
            count = rs.Rows.Count;
            return rs;
        }
        finally { current = null; }
    }

    static Column Describe(NpgsqlDataReader r, int i, Dictionary<string, string> spellings)
    {
        var name = r.GetName(i);
        if (name == "?column?") name = "";
        else if (spellings.TryGetValue(name, out var s)) name = s;
        else if (name == name.ToLowerInvariant()) name = name.ToUpperInvariant();
        var c = new Column { Name = name };
        var t = r.GetFieldType(i);
        c.Type = t == typeof(short) ? ColType.SmallInt : t == typeof(int) ? ColType.Int : t == typeof(long) ? ColType.BigInt
            : t == typeof(decimal) ? ColType.Decimal : t == typeof(float) ? ColType.Real : t == typeof(double) ? ColType.Float
            : t == typeof(bool) ? ColType.Bit : t == typeof(DateTime) ? ColType.DateTime : ColType.NVarChar;
        if (c.Type == ColType.Decimal)
        {
            var dn = r.GetDataTypeName(i);
            int comma = dn.IndexOf(',');
            c.Scale = comma > 0 && int.TryParse(dn[(comma + 1)..].TrimEnd(')'), out var sc) ? sc : -1;
        }
        return c;
    }

    static object Value(NpgsqlDataReader r, int i, Column c)
    {
        switch (c.Type)
        {
            case ColType.Decimal:
                try { return r.GetDecimal(i); }
                catch (Exception e) when (e is OverflowException or InvalidCastException) { return (decimal)r.GetDouble(i); }
            case ColType.DateTime:
                var d = r.GetDateTime(i);
                return d.Kind == DateTimeKind.Utc ? d.ToLocalTime() : d;
            case ColType.NVarChar:
                var v = r.GetValue(i);
                return v as string ?? System.Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture);
            default:
                return r.GetValue(i);
        }
    }

    /// <summary>Fixes what the rows decide: a decimal's scale, long strings, and counts and sums
    /// (bigint in PostgreSQL, int in SQL Server) that fit an int.</summary>
    static void Settle(ResultSet rs)
    {
        for (int i = 0; i < rs.Columns.Count; i++)
        {
            var c = rs.Columns[i];
            if (c.Type == ColType.Decimal)
            {
                // SqlClient reads at most 28 digits into a decimal: integer digits go first.
                int scale = c.Scale >= 0 ? c.Scale : rs.Rows.Select(x => x[i] is decimal m ? (int)m.Scale : 0).DefaultIfEmpty(0).Max();
                int digits = rs.Rows.Select(x => x[i] is decimal m ? decimal.Truncate(Math.Abs(m)).ToString(System.Globalization.CultureInfo.InvariantCulture).Length : 1).DefaultIfEmpty(1).Max();
                c.Scale = Math.Clamp(Math.Min(scale, 28 - digits), 0, 28);
            }
            if (c.Type == ColType.NVarChar)
                c.Long = rs.Rows.Any(x => x[i] is string s && s.Length > 4000);
            if (c.Type == ColType.BigInt && rs.Rows.All(x => x[i] is not long l || (l >= int.MinValue && l <= int.MaxValue)))
            {
                c.Type = ColType.Int;
                foreach (var row in rs.Rows) if (row[i] is long l) row[i] = (int)l;
            }
        }
    }

    public void Dispose()
    {
        try { conn?.Dispose(); } catch (Exception) { }
    }
}

/// <summary>A parameter of a call: strings go as PostgreSQL's unknown type, so that they convert like T-SQL's.</summary>
sealed record Param(string Name, object Value, NpgsqlDbType Type);

/// <summary>An error the stand-in itself reports, with SQL Server's number for it.</summary>
sealed class StandInError : Exception
{
    public int Number;
    public StandInError(int number, string message) : base(message) { Number = number; }
}

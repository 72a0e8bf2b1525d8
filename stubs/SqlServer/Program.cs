// The SQL Server stand-in's entry point. Serves TDS on the given address (default 127.0.0.1:1433)
// for System.Data.SqlClient, running each request on the local PostgreSQL; or, with --create,
// creates a database and runs T-SQL script files into it through the same translation (again
// when the scripts changed since, or with --reset).
//   dotnet SqlServer.dll [--host A] [--port N] [--pg-host A] [--pg-port N] [--pg-user U]
//   dotnet SqlServer.dll [...] --create NAME [--reset] script.sql...
//   dotnet SqlServer.dll --translate script.sql      prints what PostgreSQL is given
// MITERIO_SQL_PORT and MITERIO_PG_PORT set the ports when no argument does.
using System.Net;
using System.Net.Sockets;
using System.Text;
using Npgsql;
using SqlServerStandIn;

Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
var pgs = new PgSettings();
string host = "127.0.0.1", create = null;
int port = int.TryParse(Environment.GetEnvironmentVariable("MITERIO_SQL_PORT"), out var ep) ? ep : 1433;
if (int.TryParse(Environment.GetEnvironmentVariable("MITERIO_PG_PORT"), out var pp)) pgs.Port = pp;
bool reset = false;
var files = new List<string>();
for (int i = 0; i < args.Length; i++)
{
    switch (args[i])
    {
        case "--host": host = args[++i]; break;
        case "--port": port = int.Parse(args[++i]); break;
        case "--pg-host": pgs.Host = args[++i]; break;
        case "--pg-port": pgs.Port = int.Parse(args[++i]); break;
        case "--pg-user": pgs.User = args[++i]; break;
        case "--create": create = args[++i]; break;
        case "--reset": reset = true; break;
        case "--translate":
            foreach (var st in TSqlTranslator.Translate(File.ReadAllText(args[++i])))
                Console.WriteLine(st.Kind == StmtKind.Sql ? st.Sql.Trim() + ";" : "-- " + st.Kind);
            return 0;
        default: files.Add(args[i]); break;
    }
}
if (create != null) return ScriptLoader.Create(pgs, create, reset, files);

var listener = new TcpListener(IPAddress.Parse(host), port);
listener.Start();
Console.WriteLine($"{DateTime.Now:yyyy-MM-dd HH:mm:ss} SQL Server stand-in listening on {host}:{port}, PostgreSQL {pgs.Host}:{pgs.Port}");
while (true)
{
    var socket = listener.AcceptSocket();
    socket.NoDelay = true;
    new Thread(() => new TdsSession(socket, pgs).Run()) { IsBackground = true }.Start();
}

static class ScriptLoader
{
    /// <summary>Creates the database when it is missing (or anew with reset) and runs the scripts into it.</summary>
    public static int Create(PgSettings pgs, string name, bool reset, List<string> files)
    {
        name = name.ToLowerInvariant();
        var quoted = "\"" + name.Replace("\"", "\"\"") + "\"";
        var hash = "scripts " + System.Convert.ToHexString(System.Security.Cryptography.SHA256.HashData(
            Encoding.UTF8.GetBytes(string.Concat(files.Select(f => Path.GetFileName(f) + "\n" + File.ReadAllText(f))))))[..16];
        using (var admin = new NpgsqlConnection(pgs.ConnectionString("postgres")))
        {
            admin.Open();
            using var q = new NpgsqlCommand("SELECT shobj_description(oid, 'pg_database') FROM pg_database WHERE datname = @n", admin);
            q.Parameters.AddWithValue("n", name);
            var loaded = q.ExecuteScalar();
            bool exists = loaded != null;
            if (exists && !reset && loaded as string == hash) return 0;
            if (exists && !reset) Console.WriteLine($"The scripts changed since database {name} was loaded: loading them anew.");
            if (exists) new NpgsqlCommand($"DROP DATABASE {quoted} WITH (FORCE)", admin).ExecuteNonQuery();
            new NpgsqlCommand($"CREATE DATABASE {quoted} TEMPLATE template0 ENCODING 'UTF8'", admin).ExecuteNonQuery();
            Console.WriteLine($"Created database {name}.");
        }
        string failed = null;
        using (var pg = new PgSession(pgs, name))
        {
            foreach (var file in files)
            {
                int n = 0;
                foreach (var batch in TSqlTranslator.SplitGo(File.ReadAllText(file)))
                {
                    foreach (var st in TSqlTranslator.Translate(batch))
                    {
                        if (st.Kind != StmtKind.Sql) continue;
                        try { pg.Run(st.Sql, new List<Param>(), new(), out _); n++; }
                        catch (NpgsqlException e)
                        {
                            failed = $"{file}: {(e as PostgresException)?.MessageText ?? e.Message}\n  in: {(st.Sql.Length > 400 ? st.Sql[..400] + " ..." : st.Sql)}";
                            break;
                        }
                    }
                    if (failed != null) break;
                }
                if (failed != null) break;
                Console.WriteLine($"Loaded {file} ({n} statements).");
            }
        }
        if (failed == null)
        {
            using var admin = new NpgsqlConnection(pgs.ConnectionString("postgres"));
            admin.Open();
            new NpgsqlCommand($"COMMENT ON DATABASE {quoted} IS '{hash}'", admin).ExecuteNonQuery();
            return 0;
        }
        Console.Error.WriteLine(failed);
        using (var admin = new NpgsqlConnection(pgs.ConnectionString("postgres")))
        {
            admin.Open();
            new NpgsqlCommand($"DROP DATABASE {quoted} WITH (FORCE)", admin).ExecuteNonQuery();
        }
        Console.Error.WriteLine($"Database {name} was dropped again; mend the script and run the start command once more.");
        return 1;
    }
}

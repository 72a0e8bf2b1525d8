// Stand-in for SQL Server's T-SQL dialect: rewrites the T-SQL that MiteRio's programs and db/*.sql
// send into PostgreSQL SQL, statement by statement. What PostgreSQL can do with a function or an
// operator of its own is left to Compat.sql (GETDATE, LEN, 3-argument ROUND, CONVERT styles,
// string `+`, text compared with numbers, sysobjects/syscolumns); this file rewrites the syntax:
// N'..', [names], dbo., ISNULL, CONVERT, type names, LIKE (case-insensitive as under a CI
// collation), TOP n, table hints (UPDLOCK becomes FOR UPDATE), UPDATE/DELETE ... FROM, `+=`,
// INSERT without INTO, the storage clauses of CREATE TABLE, the place of NULL in ORDER BY, marks
// the blank strings that T-SQL converts to the type beside them (PgSession puts them back), and
// splits a batch into statements.
using System.Text;

namespace SqlServerStandIn;

enum TK { Word, Quoted, Str, Num, Op }

sealed class Tok
{
    public TK Kind;
    public string Text;
    public string Pre;
    public Tok(TK kind, string text, string pre = " ") { Kind = kind; Text = text; Pre = pre; }
    public bool Is(string w) => Kind == TK.Word && string.Equals(Text, w, StringComparison.OrdinalIgnoreCase);
    public bool IsAny(params string[] ws) => Kind == TK.Word && ws.Any(w => string.Equals(Text, w, StringComparison.OrdinalIgnoreCase));
    public bool IsOp(string o) => Kind == TK.Op && Text == o;
    /// <summary>The name as PostgreSQL folds it (unquoted names fold to lower case).</summary>
    public string Name => Kind == TK.Quoted ? Text[1..^1].Replace("\"\"", "\"") : Text.ToLowerInvariant();
    public bool IsName => Kind == TK.Word || Kind == TK.Quoted;
}

enum StmtKind { Sql, Begin, Commit, Rollback, Use, Noop }

sealed class Stmt
{
    public StmtKind Kind;
    public string Sql;
    /// <summary>First word of the T-SQL statement (SELECT, INSERT, ...), upper case.</summary>
    public string Verb;
}

static class TSqlTranslator
{
    /// <summary>
    /// bit and tinyint become smallint, so a bit column takes 2 or -1 and a tinyint takes
    /// negatives. SQL Server turns any nonzero bit into 1 and keeps tinyint to 0..255. datetime
    /// becomes timestamp(3), which keeps exact milliseconds, whereas SQL Server rounds datetime to
    /// steps of .000, .003 and .007 seconds.
    /// </summary>
    static readonly Dictionary<string, string> TypeMap = new(StringComparer.OrdinalIgnoreCase)
    {
        ["nvarchar"] = "varchar", ["nchar"] = "char", ["ntext"] = "text", ["datetime"] = "timestamp(3)",
        ["smalldatetime"] = "timestamp(0)", ["datetime2"] = "timestamp", ["tinyint"] = "smallint",
        ["bit"] = "smallint", ["money"] = "numeric(19,4)", ["smallmoney"] = "numeric(10,4)",
    };
    static readonly HashSet<string> TypeNames = new() { "int", "bigint", "smallint", "tinyint", "bit", "decimal", "numeric", "float", "real",
        "char", "varchar", "nchar", "nvarchar", "text", "ntext", "date", "time", "datetime", "smalldatetime", "datetime2", "money", "smallmoney" };
    static readonly string[] CharTypes = { "varchar", "nvarchar", "char", "nchar", "text", "ntext" };
    static readonly string[] SetOps = { "UNION", "EXCEPT", "INTERSECT" };
    static readonly string[] Aggregates = { "SUM", "COUNT", "MAX", "MIN", "AVG" };
    static readonly string[] FromEnd = { "WHERE", "GROUP", "ORDER", "HAVING", "OPTION", "UNION", "EXCEPT", "INTERSECT" };

    // ---------------------------------------------------------------- tokens

    public static List<Tok> Tokenize(string s)
    {
        var list = new List<Tok>();
        var pre = new StringBuilder();
        int i = 0, n = s.Length;
        while (i < n)
        {
            char c = s[i];
            // T-SQL also separates words by a full-width space (U+3000), which PostgreSQL does not: it goes on as a space.
            if (char.IsWhiteSpace(c)) { pre.Append(c < 128 ? c : ' '); i++; continue; }
            if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; pre.Append(' '); continue; }
            if (c == '/' && i + 1 < n && s[i + 1] == '*')
            {
                int e = s.IndexOf("*/", i + 2, StringComparison.Ordinal);
                i = e < 0 ? n : e + 2; pre.Append(' '); continue;
            }
            int st = i;
            TK kind;
            string text;
            if ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\'') { i++; st = i; c = '\''; }
            if (c == '\'')
            {
                i++;
                while (i < n) { if (s[i] == '\'') { if (i + 1 < n && s[i + 1] == '\'') i += 2; else { i++; break; } } else i++; }
                kind = TK.Str; text = s[st..i];
            }
            else if (c == '[' || c == '"')
            {
                char close = c == '[' ? ']' : '"';
                var sb = new StringBuilder();
                i++;
                while (i < n)
                {
                    if (s[i] == close) { if (i + 1 < n && s[i + 1] == close) { sb.Append(close); i += 2; } else { i++; break; } }
                    else sb.Append(s[i++]);
                }
                kind = TK.Quoted; text = "\"" + sb.ToString().ToLowerInvariant().Replace("\"", "\"\"") + "\"";
            }
            else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
            {
                while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                if (i < n && (s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || ((s[i + 1] == '+' || s[i + 1] == '-') && i + 2 < n && char.IsDigit(s[i + 2]))))
                { i += 2; while (i < n && char.IsDigit(s[i])) i++; }
                // A binary constant such as 0x1F splits into the number 0 and the word x1F,
                // whereas SQL Server reads it as one varbinary constant.
                kind = TK.Num; text = s[st..i];
            }
            else if (char.IsLetter(c) || c == '_' || c == '@' || c == '#')
            {
                while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                kind = TK.Word; text = s[st..i];
            }
            else
            {
                string two = i + 1 < n ? s.Substring(i, 2) : "";
                i += two is "<>" or "!=" or "<=" or ">=" or "+=" or "-=" or "*=" or "/=" or "%=" or "||" or "::" ? 2 : 1;
                kind = TK.Op; text = s[st..i];
            }
            list.Add(new Tok(kind, text, pre.ToString()));
            pre.Clear();
        }
        return list;
    }

    static string Render(IEnumerable<Tok> toks)
    {
        var sb = new StringBuilder();
        foreach (var t in toks) { sb.Append(sb.Length == 0 ? "" : t.Pre.Length == 0 && NeedsSpace(sb, t) ? " " : t.Pre); sb.Append(t.Text); }
        return sb.ToString();
    }

    static bool NeedsSpace(StringBuilder sb, Tok t)
    {
        char a = sb[^1], b = t.Text[0];
        return (char.IsLetterOrDigit(a) || a == '_' || a == '"') && (char.IsLetterOrDigit(b) || b == '_' || b == '"');
    }

    /// <summary>Index of the ')' that closes the '(' at <paramref name="open"/>, or the count.</summary>
    static int Close(List<Tok> t, int open)
    {
        int d = 0;
        for (int i = open; i < t.Count; i++)
        {
            if (t[i].IsOp("(")) d++;
            else if (t[i].IsOp(")") && --d == 0) return i;
        }
        return t.Count;
    }

    /// <summary>Index of the first word among <paramref name="words"/> at the depth of <paramref name="from"/>, before <paramref name="end"/>; -1 if none.</summary>
    static int FindTop(List<Tok> t, int from, int end, params string[] words)
    {
        int d = 0;
        for (int i = from; i < end && i < t.Count; i++)
        {
            if (t[i].IsOp("(")) d++;
            else if (t[i].IsOp(")")) { if (--d < 0) return -1; }
            else if (d == 0 && t[i].IsAny(words)) return i;
        }
        return -1;
    }

    static List<List<Tok>> SplitTop(List<Tok> t, int from, int end, string op = ",")
    {
        var parts = new List<List<Tok>> { new() };
        int d = 0;
        for (int i = from; i < end; i++)
        {
            if (t[i].IsOp("(")) d++;
            else if (t[i].IsOp(")")) d--;
            if (d == 0 && t[i].IsOp(op)) { parts.Add(new()); continue; }
            parts[^1].Add(t[i]);
        }
        return parts;
    }

    static Tok W(string text, string pre = " ") => new(TK.Word, text, pre);
    static Tok O(string text, string pre = "") => new(TK.Op, text, pre);

    // ---------------------------------------------------------------- batches and statements

    /// <summary>Splits a script into the batches between its GO lines.</summary>
    public static IEnumerable<string> SplitGo(string script)
    {
        var sb = new StringBuilder();
        foreach (var line in script.Replace("\r\n", "\n").Split('\n'))
        {
            // A line such as GO 5, with a count, is not a separator and stays in the batch. SQL
            // Server's client tools run the batch that many times.
            if (line.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase)) { yield return sb.ToString(); sb.Clear(); }
            else sb.Append(line).Append('\n');
        }
        yield return sb.ToString();
    }

    /// <summary>Translates a T-SQL batch into PostgreSQL statements (and the transaction requests it holds).</summary>
    public static List<Stmt> Translate(string batch)
    {
        var res = new List<Stmt>();
        foreach (var st in SplitStatements(Tokenize(batch)))
            res.Add(TranslateOne(st));
        return res;
    }

    /// <summary>Maps PostgreSQL's folded names back to the spelling the batch used.</summary>
    public static Dictionary<string, string> NameSpellings(string batch)
    {
        var map = new Dictionary<string, string>();
        foreach (var t in Tokenize(batch))
        {
            if (t.Kind == TK.Word) map.TryAdd(t.Text.ToLowerInvariant(), t.Text);
        }
        return map;
    }

    static List<List<Tok>> SplitStatements(List<Tok> toks)
    {
        var res = new List<List<Tok>>();
        var cur = new List<Tok>();
        int depth = 0;
        bool body = false, sawSet = false;
        foreach (var t in toks)
        {
            if (depth == 0 && t.IsOp(";")) { if (cur.Count > 0) res.Add(cur); cur = new(); continue; }
            if (depth == 0 && cur.Count > 0 && t.Kind == TK.Word && StartsStatement(t, cur, body, sawSet))
            {
                res.Add(cur); cur = new();
            }
            if (cur.Count == 0) { body = false; sawSet = false; }
            if (depth == 0 && t.IsAny("SELECT", "VALUES")) body = true;
            if (depth == 0 && t.Is("SET")) sawSet = true;
            if (t.IsOp("(")) depth++;
            else if (t.IsOp(")") && depth > 0) depth--;
            cur.Add(t);
        }
        if (cur.Count > 0) res.Add(cur);
        return res;
    }

    static bool StartsStatement(Tok t, List<Tok> cur, bool body, bool sawSet)
    {
        var prev = cur[^1];
        var kind = cur[0].Text.ToUpperInvariant();
        if (prev.IsAny("ON", "FOR")) return false;
        switch (t.Text.ToUpperInvariant())
        {
            case "SELECT":
                if (prev.IsAny("UNION", "ALL", "EXCEPT", "INTERSECT") || prev.IsOp("(")) return false;
                if (kind == "INSERT") return body;
                return kind is "SELECT" or "UPDATE" or "DELETE" or "SET" or "TRUNCATE" or "DROP" or "USE";
            case "SET":
                if (kind == "UPDATE") return sawSet && !prev.IsOp(",");
                return kind != "ALTER" && !prev.IsAny("DELETE", "UPDATE");
            case "IF":
                return !prev.IsAny("TABLE", "VIEW", "INDEX", "EXISTS");
            case "INSERT": case "UPDATE": case "DELETE": case "TRUNCATE": case "CREATE": case "DROP": case "ALTER":
            case "DECLARE": case "BEGIN": case "COMMIT": case "ROLLBACK": case "USE": case "EXEC": case "EXECUTE":
            case "PRINT": case "MERGE": case "GRANT":
                return true;
            default:
                return false;
        }
    }

    static Stmt TranslateOne(List<Tok> t)
    {
        var verb = t[0].Text.ToUpperInvariant();
        bool tranWord = t.Count == 1 || t[1].IsAny("TRAN", "TRANSACTION", "WORK");
        if (verb == "BEGIN" && t.Count > 1 && t[1].IsAny("TRAN", "TRANSACTION")) return new Stmt { Kind = StmtKind.Begin, Verb = verb };
        if (verb == "COMMIT" && tranWord) return new Stmt { Kind = StmtKind.Commit, Verb = verb };
        // ROLLBACK TRAN followed by a savepoint name ends the whole transaction, whereas SQL
        // Server rolls back only to that savepoint and keeps the transaction open.
        if (verb == "ROLLBACK" && tranWord && t.Count <= 3) return new Stmt { Kind = StmtKind.Rollback, Verb = verb };
        if (verb == "USE" && t.Count == 2) return new Stmt { Kind = StmtKind.Use, Sql = t[1].Name, Verb = verb };
        if (verb == "SET" && t.Count > 1 && t[1].Kind == TK.Word && !t[1].Text.StartsWith('@'))
        {
            if (t[1].Is("LOCK_TIMEOUT") && t.Count > 2)
            {
                var ms = Render(t.Skip(2)).Replace(" ", "");
                // SET LOCK_TIMEOUT 0 passes 0 to PostgreSQL, where a lock_timeout of 0 waits
                // without limit. In SQL Server, 0 means not waiting at all, failing at once on a
                // held lock.
                return new Stmt { Kind = StmtKind.Sql, Verb = verb, Sql = "SET lock_timeout = " + (ms.StartsWith('-') ? "0" : ms) };
            }
            // Every other SET option (NOCOUNT, DATEFORMAT, IDENTITY_INSERT, ANSI_NULLS ...) does
            // nothing, whereas SQL Server applies it to the session.
            if (!t[1].Is("TRANSACTION")) return new Stmt { Kind = StmtKind.Noop, Verb = verb };
        }
        t = Names(t);
        if (verb is "CREATE" or "ALTER") t = Ddl(t);
        t = TopAndHints(t);
        t = NullOrder(t);
        t = Blanks(t);
        if (verb == "UPDATE") t = Update(t);
        else if (verb == "DELETE") t = Delete(t);
        else if (verb == "INSERT" && t.Count > 1 && !t[1].Is("INTO")) t.Insert(1, W("INTO"));
        return new Stmt { Kind = StmtKind.Sql, Sql = Render(t), Verb = verb };
    }

    // ---------------------------------------------------------------- names, types, functions

    static List<Tok> Names(List<Tok> src)
    {
        var t = new List<Tok>(src);
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i];
            if (k.Kind == TK.Quoted && TypeNames.Contains(k.Name)) t[i] = k = new Tok(TK.Word, k.Name, k.Pre);
            bool prevDot = i > 0 && t[i - 1].IsOp("."), nextDot = i + 1 < t.Count && t[i + 1].IsOp(".");
            bool call = i + 1 < t.Count && t[i + 1].IsOp("(");
            if (k.IsName && k.Name == "dbo" && nextDot && !prevDot)
            {
                var pre = k.Pre;
                t.RemoveRange(i, 2);
                if (i < t.Count) t[i].Pre = pre;
                i--;
                continue;
            }
            if (k.Kind != TK.Word || prevDot || nextDot) continue;
            if (k.Text.StartsWith('@')) k.Text = k.Text.ToLowerInvariant();
            // ILIKE ignores case under every collation and knows only % and _ as wildcards,
            // whereas SQL Server's LIKE follows the collation and also reads [abc] and [^abc] as
            // character sets. COLLATE and its name are dropped, so that collation's rules are not
            // applied.
            if (k.Is("ISNULL") && call) IsNull(t, i);
            else if (k.Is("LIKE")) k.Text = "ILIKE";
            else if (k.Is("COLLATE") && i + 1 < t.Count) { t.RemoveRange(i, 2); i--; }
            else if (k.Is("CONVERT") && call) Convert(t, i);
            else if (k.Is("CAST") && call) CharLength(t, i);
            else if (TypeMap.TryGetValue(k.Text, out var pg) && !(i > 0 && t[i - 1].Is("AS") && !InCast(t, i)))
            {
                MaxLength(t, i);
                k.Text = pg;
            }
            else if (k.IsAny("varchar", "varbinary")) MaxLength(t, i);
        }
        return t;
    }

    /// <summary>ISNULL(x, y) becomes COALESCE; a string or number y is first converted to x's type the
    /// way T-SQL converts it (tsql.dflt: '' is 1900-01-01 for a datetime, 0 for a number; 0 is '0' for
    /// a string). A number beside a subquery x stays as it is, so that the subquery runs once.</summary>
    static void IsNull(List<Tok> t, int i)
    {
        t[i].Text = "COALESCE";
        int close = Close(t, i + 1);
        if (close >= t.Count) return;
        var args = SplitTop(t, i + 2, close);
        if (args.Count != 2 || args[0].Count == 0 || (args[0].Count == 1 && args[0][0].Is("NULL"))) return;
        var y = args[1];
        string lit = y.Count == 1 && y[0].Kind == TK.Str ? y[0].Text
            : !args[0].Any(x => x.Is("SELECT")) && y[^1].Kind == TK.Num && (y.Count == 1 || (y.Count == 2 && (y[0].IsOp("-") || y[0].IsOp("+"))))
                ? "'" + string.Concat(y.Select(x => x.Text)) + "'" : null;
        if (lit == null) return;
        var repl = new List<Tok> { W("tsql", " "), O("."), W("dflt", ""), O("(") };
        repl.AddRange(args[0].Select(x => new Tok(x.Kind, x.Text, x.Pre)));
        repl.Add(O(","));
        repl.Add(new Tok(TK.Str, lit, " "));
        repl.Add(O(")"));
        t.RemoveRange(close - y.Count, y.Count);
        t.InsertRange(close - y.Count, repl);
    }

    static bool InCast(List<Tok> t, int i)
    {
        int d = 0;
        for (int j = i - 1; j >= 0; j--)
        {
            if (t[j].IsOp(")")) d++;
            else if (t[j].IsOp("(")) { if (d-- == 0) return j > 0 && t[j - 1].Is("CAST"); }
        }
        return false;
    }

    /// <summary>varchar(max) and the like become unbounded.</summary>
    static void MaxLength(List<Tok> t, int i)
    {
        if (i + 3 < t.Count && t[i + 1].IsOp("(") && t[i + 2].Is("MAX") && t[i + 3].IsOp(")")) t.RemoveRange(i + 1, 3);
    }

    /// <summary>CAST(x AS char) is char(30) in T-SQL but char(1) in PostgreSQL.</summary>
    static void CharLength(List<Tok> t, int i)
    {
        // Only char and nchar get SQL Server's default length of 30 in CAST. CAST(x AS varchar) or
        // nvarchar stays unbounded here, whereas SQL Server cuts the result to 30 characters.
        int close = Close(t, i + 1);
        if (close < t.Count && close >= 2 && t[close - 1].IsAny("char", "nchar") && t[close - 2].Is("AS"))
            t.InsertRange(close, new[] { O("("), new Tok(TK.Num, "30", ""), O(")") });
    }

    /// <summary>CONVERT(type, x[, style]) becomes CAST; to a string type through tsql.conv, which applies the style.</summary>
    static void Convert(List<Tok> t, int i)
    {
        int close = Close(t, i + 1);
        if (close >= t.Count) return;
        var args = SplitTop(t, i + 2, close);
        if (args.Count < 2 || args[0].Count == 0) return;
        var type = args[0];
        var repl = new List<Tok> { W("CAST", t[i].Pre), O("(") };
        if (type[0].IsAny(CharTypes))
        {
            // A varchar or nvarchar target without a length keeps no length of 30 here, unlike
            // CONVERT in SQL Server, which cuts to 30 characters.
            if (type.Count == 1 && type[0].IsAny("char", "nchar")) type.AddRange(new[] { O("("), new Tok(TK.Num, "30", ""), O(")") });
            repl.Add(W("tsql", "")); repl.Add(O(".")); repl.Add(W("conv", "")); repl.Add(O("("));
            repl.AddRange(args[1]);
            repl.Add(O(","));
            if (args.Count > 2) repl.AddRange(args[2]); else repl.Add(new Tok(TK.Num, "0"));
            repl.Add(O(")"));
        }
        else repl.AddRange(args[1]);
        repl.Add(W("AS"));
        type[0].Pre = " ";
        repl.AddRange(type);
        repl.Add(O(")"));
        t.RemoveRange(i, close - i + 1);
        t.InsertRange(i, repl);
    }

    // ---------------------------------------------------------------- DDL

    static List<Tok> Ddl(List<Tok> src)
    {
        var t = src.Where(k => !k.IsAny("CLUSTERED", "NONCLUSTERED")).ToList();
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i];
            if (k.IsAny("ON", "TEXTIMAGE_ON") && i + 1 < t.Count && t[i + 1].IsName && t[i + 1].Name == "primary")
            { t.RemoveRange(i--, 2); continue; }
            // The index options are dropped, so under IGNORE_DUP_KEY = ON a duplicate key still
            // fails the statement. SQL Server instead skips the duplicate rows with a warning.
            if (k.Is("WITH") && i + 2 < t.Count && t[i + 1].IsOp("(") && t[i + 2].IsAny("PAD_INDEX", "STATISTICS_NORECOMPUTE",
                    "IGNORE_DUP_KEY", "ALLOW_ROW_LOCKS", "ALLOW_PAGE_LOCKS", "FILLFACTOR", "OPTIMIZE_FOR_SEQUENTIAL_KEY", "DATA_COMPRESSION"))
            { t.RemoveRange(i, Close(t, i + 1) - i + 1); i--; continue; }
            if (k.IsAny("KEY", "UNIQUE") && i + 1 < t.Count && t[i + 1].IsOp("("))
            {
                int close = Close(t, i + 1);
                for (int j = close - 1; j > i + 1; j--)
                    if (t[j].IsAny("ASC", "DESC")) { t.RemoveAt(j); close--; }
            }
        }
        return t;
    }

    // ---------------------------------------------------------------- TOP and table hints

    static List<Tok> TopAndHints(List<Tok> src)
    {
        var t = new List<Tok>(src);
        var lockOf = new Dictionary<Tok, string>();
        // Table hints: WITH (NOLOCK), WITH (UPDLOCK, ROWLOCK), ... are dropped; an update lock on a
        // table of a SELECT becomes FOR UPDATE OF that table at the end of the SELECT.
        for (int i = 1; i + 2 < t.Count; i++)
        {
            if (!(t[i].Is("WITH") && t[i + 1].IsOp("(") && t[i + 2].Kind == TK.Word && t[i - 1].IsName)) continue;
            int close = Close(t, i + 1);
            var hints = t.Skip(i + 2).Take(close - i - 2).Where(x => x.Kind == TK.Word).ToList();
            // NOLOCK, READUNCOMMITTED, HOLDLOCK, SERIALIZABLE, REPEATABLEREAD, READPAST and NOWAIT
            // are dropped with nothing in their place. Reads see only committed rows and take no
            // range locks. READPAST does not skip locked rows, and NOWAIT does not fail at once,
            // unlike under these hints in SQL Server.
            if (!hints.All(h => h.IsAny("NOLOCK", "UPDLOCK", "ROWLOCK", "HOLDLOCK", "XLOCK", "PAGLOCK", "TABLOCK", "TABLOCKX",
                    "READPAST", "READUNCOMMITTED", "READCOMMITTED", "REPEATABLEREAD", "SERIALIZABLE", "NOWAIT", "INDEX"))) continue;
            if (hints.Any(h => h.IsAny("UPDLOCK", "XLOCK", "TABLOCKX")))
            {
                var sel = EnclosingSelect(t, i);
                if (sel != null) lockOf[sel] = t[i - 1].Text;
            }
            t.RemoveRange(i, close - i + 1);
            i--;
        }
        var selects = t.Where(x => x.Is("SELECT")).ToList();
        for (int s = selects.Count - 1; s >= 0; s--)
        {
            var selTok = selects[s];
            int i = t.IndexOf(selTok);
            int end = ScopeEnd(t, i);
            string limit = null;
            int j = i + 1;
            if (j < t.Count && t[j].IsAny("ALL", "DISTINCT")) j++;
            if (j + 1 < t.Count && t[j].Is("TOP"))
            {
                int k = t[j + 1].IsOp("(") ? Close(t, j + 1) + 1 : j + 2;
                limit = Render(t.Skip(j + 1).Take(k - j - 1).Select(x => new Tok(x.Kind, x.Text, x.Pre)));
                bool percent = k < t.Count && t[k].Is("PERCENT");
                // TOP n PERCENT drops the limit, so every row comes back, whereas SQL Server
                // returns that share of the rows.
                if (percent) { k++; limit = null; }
                // WITH TIES is dropped, so LIMIT stops at exactly n rows, whereas SQL Server also
                // returns the rows that tie with the last one on the ORDER BY values.
                if (k + 1 < t.Count && t[k].Is("WITH") && t[k + 1].Is("TIES")) k += 2;
                t.RemoveRange(j, k - j);
                end -= k - j;
            }
            var tail = new List<Tok>();
            if (limit != null) { tail.Add(W("LIMIT")); tail.Add(W(limit.Trim())); }
            // A SELECT with DISTINCT, GROUP BY, HAVING, a set operation or an aggregate call gets
            // no FOR UPDATE, so it locks no row, whereas SQL Server still takes the UPDLOCK. XLOCK
            // and TABLOCKX also lock only the rows read, not the whole table.
            if (lockOf.TryGetValue(selTok, out var table) && FindTop(t, i + 1, end, "DISTINCT", "GROUP", "HAVING", "UNION", "EXCEPT", "INTERSECT") < 0
                && !t.Skip(i).Take(end - i).Where((x, n) => x.IsAny(Aggregates) && i + n + 1 < t.Count && t[i + n + 1].IsOp("(")).Any())
            {
                tail.Add(W("FOR")); tail.Add(W("UPDATE")); tail.Add(W("OF")); tail.Add(W(table));
            }
            if (tail.Count == 0) continue;
            int prevSet = LastTop(t, ScopeStart(t, i), i, SetOps);
            int nextSet = FindTop(t, i + 1, end, SetOps);
            if (prevSet < 0 && nextSet < 0) { t.InsertRange(end, tail); continue; }
            // One branch of a UNION: the limit applies to that branch only.
            int bEnd = nextSet >= 0 ? nextSet : FindTop(t, i + 1, end, "ORDER") is var o && o >= 0 ? o : end;
            tail.Add(O(")"));
            t.InsertRange(bEnd, tail);
            t.Insert(i, O("(", selTok.Pre));
        }
        return t;
    }

    /// <summary>SQL Server sorts NULL lowest (first ascending, last descending), PostgreSQL highest:
    /// each ORDER BY item gets the NULLS FIRST / NULLS LAST of SQL Server.</summary>
    static List<Tok> NullOrder(List<Tok> t)
    {
        for (int i = t.Count - 2; i >= 0; i--)
        {
            if (!(t[i].Is("ORDER") && t[i + 1].Is("BY"))) continue;
            int end = ScopeEnd(t, i);
            int stop = FindTop(t, i + 2, end, "LIMIT", "OFFSET", "FETCH", "FOR", "OPTION", "UNION", "EXCEPT", "INTERSECT");
            var items = SplitTop(t, i + 2, stop >= 0 ? stop : end);
            for (int n = items.Count - 1; n >= 0; n--)
            {
                var item = items[n];
                if (item.Count == 0 || item.Any(x => x.Is("NULLS"))) continue;
                var last = item[^1];
                t.InsertRange(t.IndexOf(last) + 1, new[] { W("NULLS"), W(last.Is("DESC") ? "LAST" : "FIRST") });
            }
        }
        return t;
    }

    static Tok EnclosingSelect(List<Tok> t, int i)
    {
        int d = 0;
        for (int j = i - 1; j >= 0; j--)
        {
            if (t[j].IsOp(")")) d++;
            else if (t[j].IsOp("(")) { if (d-- == 0) return null; }
            else if (d == 0 && t[j].Is("SELECT")) return t[j];
        }
        return null;
    }

    static int ScopeEnd(List<Tok> t, int i)
    {
        int d = 0;
        for (int j = i; j < t.Count; j++)
        {
            if (t[j].IsOp("(")) d++;
            else if (t[j].IsOp(")") && --d < 0) return j;
        }
        return t.Count;
    }

    static int ScopeStart(List<Tok> t, int i)
    {
        int d = 0;
        for (int j = i - 1; j >= 0; j--)
        {
            if (t[j].IsOp(")")) d++;
            else if (t[j].IsOp("(") && --d < 0) return j + 1;
        }
        return 0;
    }

    static int LastTop(List<Tok> t, int from, int end, params string[] words)
    {
        int found = -1, d = 0;
        for (int j = from; j < end; j++)
        {
            if (t[j].IsOp("(")) d++;
            else if (t[j].IsOp(")")) d--;
            else if (d == 0 && t[j].IsAny(words)) found = j;
        }
        return found;
    }

    // ---------------------------------------------------------------- blank strings beside other types

    /// <summary>A blank string ('' or spaces) takes the type of the values beside it in T-SQL: a
    /// select item of one branch of a UNION, or a result of a CASE whose other results are not all
    /// strings. T-SQL converts it (1900-01-01 beside a datetime, 0 beside a number), PostgreSQL
    /// refuses it. It becomes the marker @tsql_blankN_L (L its length), which PgSession replaces once
    /// PostgreSQL has said the type it takes there.</summary>
    static List<Tok> Blanks(List<Tok> t)
    {
        int n = 0;
        void Mark(List<Tok> item)
        {
            if (item.Count > 0 && item[0].Kind == TK.Str && item[0].Text.Length >= 2 && item[0].Text[1..^1].Trim(' ').Length == 0)
            {
                item[0].Kind = TK.Word;
                item[0].Text = $"@tsql_blank{n++}_{item[0].Text.Length - 2}";
            }
        }
        for (int i = 0; i < t.Count; i++)
        {
            if (t[i].Is("CASE"))
            {
                var results = CaseResults(t, i);
                if (results.Any(r => !(r.Count == 1 && (r[0].Kind == TK.Str || r[0].Is("NULL")))))
                    foreach (var r in results.Where(r => r.Count == 1)) Mark(r);
            }
            else if (t[i].Is("SELECT") && IsBranch(t, i))
            {
                int e = ScopeEnd(t, i);
                int end = FindTop(t, i + 1, e, "FROM", "INTO", "WHERE", "GROUP", "HAVING", "ORDER", "LIMIT", "FOR", "UNION", "EXCEPT", "INTERSECT");
                foreach (var item in SplitTop(t, i + 1, end < 0 ? e : end))
                {
                    if (item.Count > 0 && item[0].IsAny("ALL", "DISTINCT")) item.RemoveAt(0);
                    if (item.Count == 1 || (item.Count == 2 && item[1].IsName) || (item.Count == 3 && item[1].Is("AS") && item[2].IsName)) Mark(item);
                }
            }
        }
        return t;
    }

    /// <summary>The result expressions (after THEN and ELSE) of the CASE at <paramref name="i"/>.</summary>
    static List<List<Tok>> CaseResults(List<Tok> t, int i)
    {
        var res = new List<List<Tok>>();
        List<Tok> cur = null;
        int d = 0, cases = 0;
        for (int j = i + 1; j < t.Count; j++)
        {
            var k = t[j];
            if (k.IsOp("(")) d++;
            else if (k.IsOp(")")) { if (--d < 0) break; }
            else if (k.Is("CASE")) cases++;
            else if (k.Is("END") && cases > 0) cases--;
            else if (d == 0 && cases == 0 && k.IsAny("WHEN", "THEN", "ELSE", "END"))
            {
                if (cur != null) res.Add(cur);
                cur = k.IsAny("THEN", "ELSE") ? new List<Tok>() : null;
                if (k.Is("END")) break;
                continue;
            }
            cur?.Add(k);
        }
        return res;
    }

    /// <summary>Whether the SELECT at <paramref name="sel"/> is one branch of a UNION, EXCEPT or
    /// INTERSECT, also when the branch stands in its own parentheses.</summary>
    static bool IsBranch(List<Tok> t, int sel)
    {
        int s = ScopeStart(t, sel), e = ScopeEnd(t, sel), at = sel;
        while (true)
        {
            if (LastTop(t, s, at, SetOps) >= 0 || FindTop(t, at == sel ? sel + 1 : ScopeEnd(t, at + 1) + 1, e, SetOps) >= 0) return true;
            if (s == 0 || e >= t.Count || !t[s - 1].IsOp("(") || !t[e].IsOp(")")) return false;
            bool before = s - 1 == 0 || t[s - 2].IsOp("(") || t[s - 2].IsAny("UNION", "EXCEPT", "INTERSECT", "ALL", "DISTINCT");
            bool after = e + 1 >= t.Count || t[e + 1].IsOp(")") || t[e + 1].IsAny("UNION", "EXCEPT", "INTERSECT", "ORDER");
            if (!before || !after) return false;
            at = s - 1;
            s = ScopeStart(t, at);
            e = ScopeEnd(t, at);
        }
    }

    // ---------------------------------------------------------------- UPDATE ... FROM, DELETE ... FROM

    sealed class FromItem
    {
        public List<Tok> Source = new();   // table name or (subquery), with its alias
        public string Table, Alias;        // folded names
        public List<Tok> On;               // join condition, null for the first item and comma items
        public bool Outer;
    }

    /// <summary>Splits a FROM clause into its items; null when it holds something not handled here.</summary>
    static List<FromItem> ParseFrom(List<Tok> t, int from, int end)
    {
        var items = new List<FromItem>();
        FromItem cur = new();
        bool inOn = false;
        int d = 0;
        for (int i = from; i < end; i++)
        {
            var k = t[i];
            if (d == 0)
            {
                bool comma = k.IsOp(",");
                int join = 0;
                if (k.Is("JOIN")) join = 1;
                else if (k.IsAny("INNER", "CROSS") && i + 1 < end && t[i + 1].Is("JOIN")) join = 2;
                else if (k.IsAny("LEFT", "RIGHT", "FULL") && i + 1 < end && t[i + 1].IsAny("JOIN", "OUTER")) join = t[i + 1].Is("OUTER") ? 3 : 2;
                else if (k.Is("APPLY") || k.Is("PIVOT")) return null;
                if (comma || join > 0)
                {
                    items.Add(cur);
                    cur = new FromItem { Outer = join > 0 && k.IsAny("LEFT", "RIGHT", "FULL") };
                    inOn = false;
                    i += Math.Max(join, 1) - 1;
                    continue;
                }
                if (k.Is("ON") && !inOn) { inOn = true; cur.On = new(); continue; }
            }
            if (k.IsOp("(")) d++;
            else if (k.IsOp(")")) d--;
            if (inOn) cur.On.Add(k); else cur.Source.Add(k);
        }
        items.Add(cur);
        foreach (var it in items)
        {
            var s = it.Source;
            if (s.Count == 0) return null;
            int n = s.Count;
            if (s[0].IsName)
            {
                int k = 0;
                while (k + 2 < n && s[k + 1].IsOp(".")) k += 2;
                it.Table = s[k].Name;
                if (k + 1 < n) it.Alias = s[n - 1].Name;
            }
            else if (n > 1 && s[n - 1].IsName) it.Alias = s[n - 1].Name;
        }
        return items;
    }

    /// <summary>The FROM item that T-SQL updates or deletes through: by alias, else the one instance of the table.</summary>
    static FromItem Target(List<FromItem> items, Tok target)
    {
        var name = target.Name;
        var byAlias = items.FirstOrDefault(x => x.Alias == name);
        if (byAlias != null) return byAlias;
        var byTable = items.Where(x => x.Table == name).ToList();
        return byTable.Count == 1 ? byTable[0] : null;
    }

    static List<Tok> Paren(IEnumerable<Tok> inner)
    {
        var l = new List<Tok> { O("(", " ") };
        l.AddRange(inner);
        l.Add(O(")"));
        return l;
    }

    /// <summary>The target's FROM and WHERE in PostgreSQL's form: the other items, their join
    /// conditions moved to WHERE (all joins inner), or a ctid match with the whole T-SQL FROM.</summary>
    static (List<Tok> from, List<Tok> where) Rejoin(List<FromItem> items, FromItem target, string refName, List<Tok> where, List<Tok> tsqlFrom, bool ctid)
    {
        var conds = new List<List<Tok>>();
        var from = new List<Tok>();
        if (!ctid)
        {
            foreach (var it in items)
            {
                if (it.On != null) conds.Add(Paren(it.On));
                if (it == target) continue;
                if (from.Count > 0) from.Add(O(","));
                from.AddRange(it.Source);
            }
        }
        else
        {
            from.AddRange(Paren(new[] { W("SELECT", ""), W(refName), O("."), W("ctid", ""), W("AS"), W("tsql_ctid"), W("FROM") }.Concat(tsqlFrom)
                .Concat(where != null ? new[] { W("WHERE") }.Concat(where) : Array.Empty<Tok>())));
            from.Add(W("AS")); from.Add(W("tsql_s"));
            conds.Add(new List<Tok> { W("tsql_t"), O("."), W("ctid", ""), O("="), W("tsql_s"), O("."), W("tsql_ctid", "") });
            where = null;
        }
        if (where != null) conds.Add(Paren(where));
        var w = new List<Tok>();
        foreach (var c in conds) { if (w.Count > 0) w.Add(W("AND")); w.AddRange(c); }
        return (from, w);
    }

    static List<Tok> Update(List<Tok> t)
    {
        int set = FindTop(t, 1, t.Count, "SET");
        if (set < 2) return t;
        int from = FindTop(t, set + 1, t.Count, "FROM");
        int where = FindTop(t, from >= 0 ? from + 1 : set + 1, t.Count, "WHERE");
        int option = FindTop(t, set + 1, t.Count, "OPTION");
        int end = option >= 0 ? option : t.Count;
        int setEnd = from >= 0 ? from : where >= 0 ? where : end;
        var assigns = new List<Tok>();
        foreach (var a in SplitTop(t, set + 1, setEnd))
        {
            int eq = a.FindIndex(x => x.Kind == TK.Op && x.Text is "=" or "+=" or "-=" or "*=" or "/=" or "%=");
            if (eq < 1) return t;
            var col = a[eq - 1];
            if (assigns.Count > 0) assigns.Add(O(","));
            assigns.Add(new Tok(col.Kind, col.Text, " "));
            assigns.Add(O("=", " "));
            var rhs = a.Skip(eq + 1).ToList();
            if (a[eq].Text != "=")
            {
                assigns.Add(new Tok(col.Kind, col.Text, " "));
                assigns.Add(O(a[eq].Text[..1], " "));
                rhs = Paren(rhs);
            }
            assigns.AddRange(rhs);
        }
        var whereToks = where >= 0 ? t.GetRange(where + 1, end - where - 1) : null;
        var head = new List<Tok> { t[0] };
        if (from < 0)
        {
            head.AddRange(t.GetRange(1, set - 1));
            head.Add(t[set]);
            head.AddRange(assigns);
            if (where >= 0) head.AddRange(t.GetRange(where, end - where));
            return head;
        }
        var tsqlFrom = t.GetRange(from + 1, (where >= 0 ? where : end) - from - 1);
        var items = ParseFrom(t, from + 1, where >= 0 ? where : end);
        var target = items == null ? null : Target(items, t[1]);
        if (target == null)
        {
            // The target is not in FROM: PostgreSQL's UPDATE ... FROM means the same.
            head.AddRange(t.GetRange(1, set - 1));
            head.Add(t[set]);
            head.AddRange(assigns);
            head.AddRange(t.GetRange(from, end - from));
            return head;
        }
        bool ctid = items.Any(x => x.Outer) || target.Table == null;
        string refName = target.Alias ?? target.Table;
        var (f, w) = Rejoin(items, target, refName, whereToks, tsqlFrom, ctid);
        head.Add(W(target.Table ?? refName));
        head.Add(W("AS"));
        head.Add(W(ctid ? "tsql_t" : refName));
        head.Add(W("SET"));
        if (ctid)
        {
            // Through a ctid match the right-hand sides are computed in the subquery.
            var sel = new List<Tok>();
            int n = 0;
            var outAssign = new List<Tok>();
            foreach (var a in SplitTop(assigns, 0, assigns.Count))
            {
                int eq = a.FindIndex(x => x.IsOp("="));
                sel.Add(O(",")); sel.AddRange(Paren(a.Skip(eq + 1))); sel.Add(W("AS")); sel.Add(W("tsql_v" + n));
                if (outAssign.Count > 0) outAssign.Add(O(","));
                outAssign.Add(a[0]); outAssign.Add(O("=", " ")); outAssign.Add(W("tsql_s")); outAssign.Add(O(".")); outAssign.Add(W("tsql_v" + n++, ""));
            }
            int asCtid = f.FindIndex(x => x.Is("tsql_ctid"));
            f.InsertRange(asCtid + 1, sel);
            head.AddRange(outAssign);
        }
        else head.AddRange(assigns);
        if (f.Count > 0) { head.Add(W("FROM")); head.AddRange(f); }
        if (w.Count > 0) { head.Add(W("WHERE")); head.AddRange(w); }
        return head;
    }

    static List<Tok> Delete(List<Tok> t)
    {
        int i = 1;
        if (i < t.Count && t[i].Is("FROM")) i++;
        if (i >= t.Count) return t;
        var targetTok = t[i];
        int from = FindTop(t, i + 1, t.Count, "FROM");
        int where = FindTop(t, i + 1, t.Count, "WHERE");
        var head = new List<Tok> { t[0], W("FROM") };
        if (from < 0)
        {
            head.AddRange(t.GetRange(i, t.Count - i));
            return head;
        }
        int end = t.Count;
        var whereToks = where >= 0 ? t.GetRange(where + 1, end - where - 1) : null;
        var tsqlFrom = t.GetRange(from + 1, (where >= 0 ? where : end) - from - 1);
        var items = ParseFrom(t, from + 1, where >= 0 ? where : end);
        var target = items == null ? null : Target(items, targetTok);
        if (target == null)
        {
            head.AddRange(t.GetRange(i, from - i));
            head.Add(W("USING"));
            head.AddRange(t.GetRange(from + 1, end - from - 1));
            return head;
        }
        bool ctid = items.Any(x => x.Outer) || target.Table == null;
        string refName = target.Alias ?? target.Table;
        var (f, w) = Rejoin(items, target, refName, whereToks, tsqlFrom, ctid);
        head.Add(W(target.Table ?? refName));
        head.Add(W("AS"));
        head.Add(W(ctid ? "tsql_t" : refName));
        if (f.Count > 0) { head.Add(W("USING")); head.AddRange(f); }
        if (w.Count > 0) { head.Add(W("WHERE")); head.AddRange(w); }
        return head;
    }
}

// Part of the SQL Server stand-in: the server side of SQL Server's TDS protocol (version 7.4) for
// one client connection, as far as System.Data.SqlClient uses it: pre-login without encryption,
// login (any user; the login's database names the PostgreSQL database), SQL batches, RPC calls of
// sp_executesql with typed parameters and sp_reset_connection, the reset flag of pooled
// connections, transaction manager requests, attention (cancel), and the result tokens.
using System.Buffers.Binary;
using System.Collections.Concurrent;
using System.Data;
using System.Net.Sockets;
using System.Numerics;
using System.Text;
using Npgsql;
using NpgsqlTypes;

namespace SqlServerStandIn;

sealed class TdsSession
{
    const byte PktBatch = 1, PktRpc = 3, PktReply = 4, PktAttention = 6, PktTm = 14, PktLogin = 16, PktPrelogin = 18;
    const ushort DoneMore = 1, DoneError = 2, DoneCount = 0x10, DoneAttn = 0x20;
    public static readonly byte[] Collation = { 0x11, 0x04, 0xD0, 0x00, 0x00 };   // Japanese, case-insensitive
    static int nextSpid = 51;

    readonly Socket socket;
    readonly NetworkStream stream;
    readonly PgSettings settings;
    readonly BlockingCollection<(byte type, byte status, byte[] data)> inbox = new();
    /// <summary>
    /// Session ids count up from 52 for the life of the process and are never handed out again,
    /// unlike SQL Server, which reuses the id of a closed session.
    /// </summary>
    readonly int spid = Interlocked.Increment(ref nextSpid);
    int packetSize = 4096;
    byte packetId;
    long txDescriptor;
    volatile bool attention;
    PgSession pg;

    public TdsSession(Socket socket, PgSettings settings)
    {
        this.socket = socket;
        this.settings = settings;
        stream = new NetworkStream(socket, true);
    }

    public void Run()
    {
        var reader = new Thread(ReadLoop) { IsBackground = true };
        reader.Start();
        try
        {
            foreach (var (type, status, data) in inbox.GetConsumingEnumerable())
            {
                if (type == PktAttention)
                {
                    attention = false;
                    Send(Token.Only(DoneAttn, 0, 0, Token.Done0));
                    continue;
                }
                if (type == PktPrelogin) { Send(Prelogin()); continue; }
                if (type == PktLogin) { if (!Login(data)) break; continue; }
                if (pg == null) break;
                var w = new Token();
                try
                {
                    pg.CheckOpen();
                    if ((status & 0x08) != 0)
                    {
                        pg.Reset((status & 0x10) != 0);
                        w.EnvChange(18, Array.Empty<byte>(), Array.Empty<byte>());
                    }
                    switch (type)
                    {
                        case PktBatch: Batch(w, data); break;
                        case PktRpc: Rpc(w, data); break;
                        case PktTm: Transaction(w, data); break;
                        default: throw new StandInError(50000, $"TDS message type {type} is not supported by the stand-in.");
                    }
                }
                catch (Exception e)
                {
                    Error(w, e);
                    w.Done(DoneError, 0, 0);
                }
                Send(w);
            }
        }
        catch (Exception e) when (e is IOException or SocketException or ObjectDisposedException) { }
        catch (Exception e) { Console.Error.WriteLine($"[{spid}] {e}"); }
        finally
        {
            pg?.Dispose();
            try { socket.Close(); } catch (Exception) { }
        }
    }

    void ReadLoop()
    {
        try
        {
            var header = new byte[8];
            while (true)
            {
                var body = new MemoryStream();
                byte type, status, first = 0;
                do
                {
                    stream.ReadExactly(header);
                    type = header[0];
                    status = header[1];
                    if (body.Length == 0) first = status;
                    int len = BinaryPrimitives.ReadUInt16BigEndian(header.AsSpan(2)) - 8;
                    var buf = new byte[len];
                    stream.ReadExactly(buf);
                    body.Write(buf);
                } while ((status & 1) == 0);
                if (type == PktAttention) { attention = true; pg?.Cancel(); }
                inbox.Add((type, first, body.ToArray()));
            }
        }
        catch (Exception) { }
        finally
        {
            // The client is gone: stop what it left running (a lock wait, say).
            pg?.Cancel();
            inbox.CompleteAdding();
        }
    }

    void Send(Token t)
    {
        var data = t.ToArray();
        int max = packetSize - 8, pos = 0;
        do
        {
            int n = Math.Min(max, data.Length - pos);
            var pkt = new byte[n + 8];
            pkt[0] = PktReply;
            pkt[1] = (byte)(pos + n >= data.Length ? 1 : 0);
            BinaryPrimitives.WriteUInt16BigEndian(pkt.AsSpan(2), (ushort)(n + 8));
            BinaryPrimitives.WriteUInt16BigEndian(pkt.AsSpan(4), (ushort)spid);
            pkt[6] = ++packetId;
            Array.Copy(data, pos, pkt, 8, n);
            stream.Write(pkt);
            pos += n;
        } while (pos < data.Length);
    }

    // ------------------------------------------------------------------ pre-login and login

    static Token Prelogin()
    {
        // VERSION 16.0, ENCRYPTION not supported, INSTOPT ok, THREADID, MARS off.
        var opts = new (byte id, byte[] val)[] { (0, new byte[] { 16, 0, 0, 0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (3, new byte[4]), (4, new byte[] { 0 }) };
        var t = new Token();
        int offset = opts.Length * 5 + 1;
        foreach (var (id, val) in opts) { t.Byte(id); t.UShortBE(offset); t.UShortBE(val.Length); offset += val.Length; }
        t.Byte(0xFF);
        foreach (var (_, val) in opts) t.Bytes(val);
        return t;
    }

    bool Login(byte[] d)
    {
        packetSize = Math.Clamp((int)BinaryPrimitives.ReadUInt32LittleEndian(d.AsSpan(8)), 512, 32767);
        string Field(int at) => Encoding.Unicode.GetString(d, BinaryPrimitives.ReadUInt16LittleEndian(d.AsSpan(at)), BinaryPrimitives.ReadUInt16LittleEndian(d.AsSpan(at + 2)) * 2);
        var database = Field(68);
        if (database.Length == 0) database = "master";
        var t = new Token();
        try
        {
            pg = new PgSession(settings, database);
        }
        catch (Exception e)
        {
            Error(t, e is PostgresException { SqlState: "3D000" } ? new StandInError(4060, $"Cannot open database \"{database}\" requested by the login. The login failed.") : e);
            t.Done(DoneError, 0, 0);
            Send(t);
            return false;
        }
        t.EnvChange(1, Token.BVarChar(database), Token.BVarChar("master"));
        t.EnvChange(7, Collation, Array.Empty<byte>());
        t.EnvChange(2, Token.BVarChar("us_english"), Array.Empty<byte>());
        // LOGINACK: SQL interface, TDS 7.4, program name, version 16.0.
        var name = Token.BVarChar("Microsoft SQL Server");
        t.Byte(0xAD); t.UShort(1 + 4 + name.Length + 4); t.Byte(1);
        t.Bytes(new byte[] { 0x74, 0, 0, 4 }); t.Bytes(name); t.Bytes(new byte[] { 16, 0, 0, 0 });
        t.EnvChange(4, Token.BVarChar(packetSize.ToString()), Token.BVarChar("4096"));
        t.Done(0, 0, 0);
        Send(t);
        return true;
    }

    // ------------------------------------------------------------------ requests

    static int SkipHeaders(byte[] d) => (int)BinaryPrimitives.ReadUInt32LittleEndian(d);

    void Batch(Token w, byte[] d)
    {
        int start = SkipHeaders(d);
        var sql = Encoding.Unicode.GetString(d, start, d.Length - start);
        Execute(w, sql, new List<Param>(), Token.Done0);
        w.Finish();
    }

    void Rpc(Token w, byte[] d)
    {
        int p = SkipHeaders(d);
        while (p < d.Length)
        {
            int nameLen = BitConverter.ToUInt16(d, p); p += 2;
            string proc;
            if (nameLen == 0xFFFF) { proc = BitConverter.ToUInt16(d, p) switch { 10 => "sp_executesql", var id => "procedure " + id }; p += 2; }
            else { proc = Encoding.Unicode.GetString(d, p, nameLen * 2); p += nameLen * 2; }
            p += 2;   // option flags
            var args = new List<(string name, object value, NpgsqlDbType type)>();
            while (p < d.Length && d[p] != 0xFF && d[p] != 0x80)
            {
                int n = d[p++];
                var pname = Encoding.Unicode.GetString(d, p, n * 2); p += n * 2;
                p++;   // status flags
                var (val, type) = Param(d, ref p);
                args.Add((pname, val, type));
            }
            bool more = p < d.Length;
            if (more) p++;
            switch (proc.ToLowerInvariant())
            {
                case "sp_executesql":
                    var prms = args.Skip(2).Select(a => new Param(a.name.TrimStart('@').ToLowerInvariant(), a.value, a.type)).ToList();
                    if (!Execute(w, args[0].value as string ?? "", prms, Token.DoneInProc)) more = false;
                    break;
                case "sp_reset_connection":
                    pg.Reset(false);
                    break;
                default:
                    throw new StandInError(2812, $"Could not find stored procedure '{proc}'.");
            }
            w.Byte(0x79); w.Int(0);   // RETURNSTATUS
            w.Done(more ? DoneMore : (ushort)0, 0, 0, Token.DoneProc);
            if (!more) break;
        }
    }

    void Transaction(Token w, byte[] d)
    {
        int p = SkipHeaders(d);
        int kind = BitConverter.ToUInt16(d, p); p += 2;
        var desc = new byte[8];
        BinaryPrimitives.WriteInt64LittleEndian(desc, txDescriptor);
        switch (kind)
        {
            case 5:   // begin
                Begin(w, d[p]);
                break;
            case 7:   // commit
            case 8:   // rollback
                var name = Encoding.Unicode.GetString(d, p + 1, d[p]);   // the length counts bytes here
                p += 1 + d[p];
                if (kind == 8 && name.Length > 0) { pg.Rollback(name); break; }
                if (kind == 7) pg.Commit(); else pg.Rollback();
                w.EnvChange(kind == 7 ? (byte)9 : (byte)10, Array.Empty<byte>(), desc);
                if (p < d.Length && (d[p] & 1) != 0) Begin(w, d[p + 1]);
                break;
            case 9:   // save
                pg.Save(Encoding.Unicode.GetString(d, p + 1, d[p]));
                break;
            default:
                throw new StandInError(50000, $"Transaction request {kind} is not supported by the stand-in.");
        }
        w.Done(0, 0, 0);
    }

    void Begin(Token w, byte isolation)
    {
        pg.Begin(isolation switch { 3 => IsolationLevel.RepeatableRead, 4 => IsolationLevel.Serializable, 5 => IsolationLevel.RepeatableRead, _ => IsolationLevel.ReadCommitted });
        var desc = new byte[8];
        BinaryPrimitives.WriteInt64LittleEndian(desc, ++txDescriptor);
        w.EnvChange(8, desc, Array.Empty<byte>());
    }

    /// <summary>Runs a T-SQL batch; returns false when it stopped at an error (already reported).</summary>
    bool Execute(Token w, string sql, List<Param> prms, byte doneToken)
    {
        var spellings = TSqlTranslator.NameSpellings(sql);
        foreach (var st in TSqlTranslator.Translate(sql))
        {
            if (attention) return false;
            try
            {
                switch (st.Kind)
                {
                    case StmtKind.Begin: Begin(w, 0); w.Done(DoneMore, 0, 0, doneToken); continue;
                    case StmtKind.Commit:
                    case StmtKind.Rollback:
                        var desc = new byte[8];
                        BinaryPrimitives.WriteInt64LittleEndian(desc, txDescriptor);
                        if (st.Kind == StmtKind.Commit) pg.Commit(); else pg.Rollback();
                        w.EnvChange(st.Kind == StmtKind.Commit ? (byte)9 : (byte)10, Array.Empty<byte>(), desc);
                        w.Done(DoneMore, 0, 0, doneToken);
                        continue;
                    case StmtKind.Use:
                        var old = pg.Database;
                        pg.Open(st.Sql);
                        w.EnvChange(1, Token.BVarChar(pg.Database), Token.BVarChar(old));
                        w.Done(DoneMore, 0, 0, doneToken);
                        continue;
                    case StmtKind.Noop:
                        w.Done(DoneMore, 0, 0, doneToken);
                        continue;
                }
                var rs = pg.Run(st.Sql, prms, spellings, out long count);
                ushort cmd = st.Verb switch { "SELECT" => 0xC1, "INSERT" => 0xC3, "DELETE" => 0xC4, "UPDATE" => 0xC5, _ => 0 };
                if (rs != null) w.Result(rs);
                w.Done((ushort)(DoneMore | (count >= 0 ? DoneCount : 0)), cmd, Math.Max(count, 0), doneToken);
            }
            catch (Exception e) when (e is NpgsqlException or StandInError or InvalidOperationException or OperationCanceledException)
            {
                // A statement cancelled by an attention ends the request without an error.
                if (!(attention && e is OperationCanceledException))
                {
                    Error(w, e);
                    if (st.Sql != null) Console.WriteLine($"{DateTime.Now:HH:mm:ss} [{spid}] {(e as PostgresException)?.MessageText ?? e.Message}\n    in: {(st.Sql.Length > 2000 ? st.Sql[..2000] + " ..." : st.Sql.Trim())}");
                }
                if (pg.TransactionLost)
                {
                    // SQL Server ends the transaction of a deadlock victim; the client learns it here.
                    var desc = new byte[8];
                    BinaryPrimitives.WriteInt64LittleEndian(desc, txDescriptor);
                    w.EnvChange(10, Array.Empty<byte>(), desc);
                }
                w.Done(DoneError | DoneMore, 0, 0, doneToken);
                // The request stops at the first failing statement and the remaining statements of
                // the batch never run, unlike SQL Server, which by default goes on after
                // statement-level errors such as a key or constraint violation and stops only on
                // batch-aborting errors or when XACT_ABORT is on.
                return false;
            }
        }
        return true;
    }

    void Error(Token w, Exception e)
    {
        int number = 50000;
        string msg = e.Message;
        if (e is StandInError s) number = s.Number;
        else if (e is PostgresException pe)
        {
            msg = pe.MessageText + (string.IsNullOrEmpty(pe.Detail) ? "" : " " + pe.Detail);
            number = pe.SqlState switch
            {
                "23505" => 2627, "23503" => 547, "23502" => 515, "23514" => 547, "40P01" => 1205, "40001" => 1205,
                "55P03" => 1222, "57014" => 3617, "22001" => 8152, "22003" => 8115, "22012" => 8134, "22P02" => 245,
                "22007" or "22008" => 241, "42P01" => 208, "42703" => 207, "42601" => 102, "42883" => 4121, "3D000" => 911,
                _ => 50000,
            };
        }
        else Console.Error.WriteLine($"[{spid}] {e}");
        w.Message(0xAA, number, 16, msg);
    }

    // ------------------------------------------------------------------ RPC parameter values

    static (object, NpgsqlDbType) Param(byte[] d, ref int p)
    {
        byte type = d[p++];
        switch (type)
        {
            case 0x30: return (d[p++], NpgsqlDbType.Smallint);
            case 0x32: return ((short)d[p++], NpgsqlDbType.Smallint);
            case 0x34: p += 2; return (BitConverter.ToInt16(d, p - 2), NpgsqlDbType.Smallint);
            case 0x38: p += 4; return (BitConverter.ToInt32(d, p - 4), NpgsqlDbType.Integer);
            case 0x7F: p += 8; return (BitConverter.ToInt64(d, p - 8), NpgsqlDbType.Bigint);
            case 0x3B: p += 4; return (BitConverter.ToSingle(d, p - 4), NpgsqlDbType.Real);
            case 0x3E: p += 8; return (BitConverter.ToDouble(d, p - 8), NpgsqlDbType.Double);
            case 0x3D: p += 8; return (DateTimeOf(d, p - 8, 8), NpgsqlDbType.Timestamp);
            case 0x3A: p += 4; return (DateTimeOf(d, p - 4, 4), NpgsqlDbType.Timestamp);
            case 0x3C: p += 8; return (MoneyOf(d, p - 8, 8), NpgsqlDbType.Numeric);
            case 0x7A: p += 4; return (MoneyOf(d, p - 4, 4), NpgsqlDbType.Numeric);
            case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x6E: case 0x24:
            {
                p++;   // maximum length
                int len = d[p++];
                var kind = type switch
                {
                    0x26 => len == 8 ? NpgsqlDbType.Bigint : len == 4 ? NpgsqlDbType.Integer : NpgsqlDbType.Smallint,
                    0x68 => NpgsqlDbType.Smallint, 0x6D => len == 4 ? NpgsqlDbType.Real : NpgsqlDbType.Double,
                    0x6F => NpgsqlDbType.Timestamp, 0x6E => NpgsqlDbType.Numeric, _ => NpgsqlDbType.Uuid,
                };
                if (len == 0) return (null, type == 0x26 ? NpgsqlDbType.Integer : type == 0x6D ? NpgsqlDbType.Double : kind);
                p += len;
                int at = p - len;
                object v = type switch
                {
                    0x26 => len switch { 1 => (short)d[at], 2 => BitConverter.ToInt16(d, at), 4 => BitConverter.ToInt32(d, at), _ => BitConverter.ToInt64(d, at) },
                    0x68 => (short)(d[at] != 0 ? 1 : 0),
                    0x6D => len == 4 ? BitConverter.ToSingle(d, at) : BitConverter.ToDouble(d, at),
                    0x6F => DateTimeOf(d, at, len),
                    0x6E => MoneyOf(d, at, len),
                    _ => new Guid(d.AsSpan(at, 16)),
                };
                return (v, kind);
            }
            case 0x6A: case 0x6C: case 0x37: case 0x3F:
            {
                p++;
                p++;   // precision
                int scale = d[p++];
                int len = d[p++];
                if (len == 0) return (null, NpgsqlDbType.Numeric);
                var mag = new BigInteger(d.AsSpan(p + 1, len - 1), isUnsigned: true);
                bool positive = d[p] == 1;
                p += len;
                if (!positive) mag = -mag;
                object v;
                try { v = (decimal)mag / (decimal)BigInteger.Pow(10, scale); }
                catch (OverflowException) { v = (double)mag / Math.Pow(10, scale); return (v, NpgsqlDbType.Double); }
                return (v, NpgsqlDbType.Numeric);
            }
            case 0x28:
            {
                int len = d[p++];
                if (len == 0) return (null, NpgsqlDbType.Date);
                p += 3;
                return (DateTime.MinValue.AddDays(d[p - 3] | d[p - 2] << 8 | d[p - 1] << 16), NpgsqlDbType.Date);
            }
            case 0x29: case 0x2A: case 0x2B:
            {
                int scale = d[p++];
                int len = d[p++];
                var kind = type == 0x29 ? NpgsqlDbType.Time : NpgsqlDbType.Timestamp;
                if (len == 0) return (null, kind);
                int tlen = scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                long units = 0;
                for (int i = tlen - 1; i >= 0; i--) units = units << 8 | d[p + i];
                var time = TimeSpan.FromTicks(units * (long)Math.Pow(10, 7 - scale));
                object v = time;
                if (type != 0x29)
                {
                    int days = d[p + tlen] | d[p + tlen + 1] << 8 | d[p + tlen + 2] << 16;
                    var dt = DateTime.MinValue.AddDays(days) + time;
                    // A datetimeoffset parameter is shifted to this machine's local time and its
                    // offset is dropped, whereas SQL Server stores the value together with its
                    // offset.
                    if (type == 0x2B) dt = DateTime.SpecifyKind(dt, DateTimeKind.Utc).ToLocalTime();
                    v = DateTime.SpecifyKind(dt, DateTimeKind.Unspecified);
                }
                p += len;
                return (v, kind);
            }
            case 0xA7: case 0xAF: case 0xE7: case 0xEF: case 0xA5: case 0xAD:
            {
                int max = BitConverter.ToUInt16(d, p); p += 2;
                bool chars = type is 0xA7 or 0xAF or 0xE7 or 0xEF;
                bool unicode = type is 0xE7 or 0xEF;
                Encoding enc = unicode ? Encoding.Unicode : Encoding.GetEncoding(CodePage(d, p));
                if (chars) p += 5;
                byte[] bytes;
                if (max == 0xFFFF) bytes = Plp(d, ref p);
                else
                {
                    int len = BitConverter.ToUInt16(d, p); p += 2;
                    if (len == 0xFFFF) bytes = null;
                    else { bytes = d[p..(p + len)]; p += len; }
                }
                if (!chars) return (bytes, NpgsqlDbType.Bytea);
                return (bytes == null ? null : enc.GetString(bytes), NpgsqlDbType.Unknown);
            }
            case 0x23: case 0x63: case 0x22:
            {
                p += 4;
                Encoding enc = type == 0x63 ? Encoding.Unicode : type == 0x23 ? Encoding.GetEncoding(CodePage(d, p)) : null;
                if (type != 0x22) p += 5;
                int len = BitConverter.ToInt32(d, p); p += 4;
                if (len < 0) return (null, type == 0x22 ? NpgsqlDbType.Bytea : NpgsqlDbType.Unknown);
                var bytes = d[p..(p + len)];
                p += len;
                return enc == null ? (bytes, NpgsqlDbType.Bytea) : (enc.GetString(bytes), NpgsqlDbType.Unknown);
            }
            default:
                throw new StandInError(50000, $"Parameter type 0x{type:X2} is not supported by the stand-in.");
        }
    }

    static int CodePage(byte[] d, int p) => (BitConverter.ToInt32(d, p) & 0xFFFFF) == 0x411 ? 932 : 1252;

    static byte[] Plp(byte[] d, ref int p)
    {
        ulong total = BitConverter.ToUInt64(d, p); p += 8;
        if (total == ulong.MaxValue) return null;
        var ms = new MemoryStream();
        while (true)
        {
            int len = BitConverter.ToInt32(d, p); p += 4;
            if (len == 0) break;
            ms.Write(d, p, len);
            p += len;
        }
        return ms.ToArray();
    }

    static DateTime DateTimeOf(byte[] d, int at, int len)
    {
        var epoch = new DateTime(1900, 1, 1);
        if (len == 4) return epoch.AddDays(BitConverter.ToUInt16(d, at)).AddMinutes(BitConverter.ToUInt16(d, at + 2));
        return epoch.AddDays(BitConverter.ToInt32(d, at)).AddTicks((long)Math.Round(BitConverter.ToUInt32(d, at + 4) * (TimeSpan.TicksPerSecond / 300.0)));
    }

    static decimal MoneyOf(byte[] d, int at, int len)
    {
        long v = len == 4 ? BitConverter.ToInt32(d, at) : (long)BitConverter.ToUInt32(d, at) << 32 | BitConverter.ToUInt32(d, at + 4);
        return v / 10000m;
    }
}

/// <summary>A TDS reply being built: the tokens of one response message.</summary>
sealed class Token
{
    public const byte Done0 = 0xFD, DoneProc = 0xFE, DoneInProc = 0xFF;
    readonly MemoryStream ms = new();
    int lastDone = -1;

    public byte[] ToArray() => ms.ToArray();
    public void Byte(int b) => ms.WriteByte((byte)b);
    public void Bytes(byte[] b) => ms.Write(b);
    public void UShort(int v) { Span<byte> b = stackalloc byte[2]; BinaryPrimitives.WriteUInt16LittleEndian(b, (ushort)v); ms.Write(b); }
    public void UShortBE(int v) { Span<byte> b = stackalloc byte[2]; BinaryPrimitives.WriteUInt16BigEndian(b, (ushort)v); ms.Write(b); }
    public void Int(int v) { Span<byte> b = stackalloc byte[4]; BinaryPrimitives.WriteInt32LittleEndian(b, v); ms.Write(b); }
    public void Long(long v) { Span<byte> b = stackalloc byte[8]; BinaryPrimitives.WriteInt64LittleEndian(b, v); ms.Write(b); }

    public static byte[] BVarChar(string s)
    {
        var b = Encoding.Unicode.GetBytes(s);
        return new[] { (byte)s.Length }.Concat(b).ToArray();
    }

    public void EnvChange(byte type, byte[] newValue, byte[] oldValue)
    {
        // B_VARCHAR values carry their own length; binary ones (collation, transaction) get one here.
        bool text = type is 1 or 2 or 4;
        var nv = text ? newValue : new[] { (byte)newValue.Length }.Concat(newValue).ToArray();
        var ov = text && oldValue.Length > 0 ? oldValue : new[] { (byte)oldValue.Length }.Concat(oldValue).ToArray();
        if (text && oldValue.Length == 0) ov = new byte[] { 0 };
        Byte(0xE3); UShort(1 + nv.Length + ov.Length); Byte(type); Bytes(nv); Bytes(ov);
    }

    public static Token Only(ushort status, ushort cmd, long count, byte token)
    {
        var t = new Token();
        t.Done(status, cmd, count, token);
        return t;
    }

    public void Done(ushort status, ushort cmd, long count, byte token = Done0)
    {
        lastDone = (int)ms.Length;
        Byte(token); UShort(status); UShort(cmd); Long(count);
    }

    /// <summary>Clears DONE_MORE on the last DONE of the reply.</summary>
    public void Finish()
    {
        if (lastDone < 0) { Done(0, 0, 0); return; }
        var buf = ms.GetBuffer();
        buf[lastDone + 1] &= unchecked((byte)~1);
    }

    public void Message(byte token, int number, byte severity, string text)
    {
        var server = BVarChar("MITERIO");
        int len = 4 + 1 + 1 + 2 + text.Length * 2 + server.Length + 1 + 4;
        Byte(token); UShort(len); Int(number); Byte(1); Byte(severity);
        UShort(text.Length); Bytes(Encoding.Unicode.GetBytes(text)); Bytes(server); Byte(0); Int(1);
    }

    public void Result(ResultSet rs)
    {
        Byte(0x81); UShort(rs.Columns.Count);
        foreach (var c in rs.Columns)
        {
            Int(0); UShort(0x0009);
            switch (c.Type)
            {
                case ColType.SmallInt: Byte(0x26); Byte(2); break;
                case ColType.Int: Byte(0x26); Byte(4); break;
                case ColType.BigInt: Byte(0x26); Byte(8); break;
                case ColType.Real: Byte(0x6D); Byte(4); break;
                case ColType.Float: Byte(0x6D); Byte(8); break;
                case ColType.Bit: Byte(0x68); Byte(1); break;
                case ColType.DateTime: Byte(0x6F); Byte(8); break;
                // Decimal columns are always described with precision 38 and only their scale
                // carried over, whereas SQL Server sends each column's declared precision.
                case ColType.Decimal: Byte(0x6A); Byte(17); Byte(38); Byte(Math.Min(c.Scale, 38)); break;
                default: Byte(0xE7); UShort(c.Long ? 0xFFFF : 8000); Bytes(TdsSession.Collation); break;
            }
            Bytes(BVarChar(c.Name.Length > 128 ? c.Name[..128] : c.Name));
        }
        foreach (var row in rs.Rows)
        {
            Byte(0xD1);
            for (int i = 0; i < row.Length; i++) Value(rs.Columns[i], row[i]);
        }
    }

    void Value(Column c, object v)
    {
        switch (c.Type)
        {
            case ColType.NVarChar:
                var s = (string)v;
                if (!c.Long) { if (s == null) UShort(0xFFFF); else { var b = Encoding.Unicode.GetBytes(s); UShort(b.Length); Bytes(b); } return; }
                if (s == null) { Long(-1); return; }
                var lb = Encoding.Unicode.GetBytes(s);
                Long(lb.Length);
                if (lb.Length > 0) { Int(lb.Length); Bytes(lb); }
                Int(0);
                return;
        }
        if (v == null) { Byte(0); return; }
        switch (c.Type)
        {
            case ColType.SmallInt: Byte(2); UShort(System.Convert.ToInt16(v)); break;
            case ColType.Int: Byte(4); Int(System.Convert.ToInt32(v)); break;
            case ColType.BigInt: Byte(8); Long(System.Convert.ToInt64(v)); break;
            case ColType.Real: Byte(4); Bytes(BitConverter.GetBytes(System.Convert.ToSingle(v))); break;
            case ColType.Float: Byte(8); Bytes(BitConverter.GetBytes(System.Convert.ToDouble(v))); break;
            case ColType.Bit: Byte(1); Byte((bool)v ? 1 : 0); break;
            case ColType.DateTime:
                var dt = (DateTime)v;
                int days = (dt.Date - new DateTime(1900, 1, 1)).Days;
                long ticks = (long)Math.Round(dt.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond);
                if (ticks >= 25920000) { days++; ticks -= 25920000; }
                Byte(8); Int(days); Int((int)ticks);
                break;
            case ColType.Decimal:
                var m = (decimal)v;
                var bits = decimal.GetBits(m);
                var mag = new BigInteger((uint)bits[0]) | new BigInteger((uint)bits[1]) << 32 | new BigInteger((uint)bits[2]) << 64;
                int diff = c.Scale - m.Scale;
                mag = diff >= 0 ? mag * BigInteger.Pow(10, diff) : BigInteger.Divide(mag + BigInteger.Pow(10, -diff) / 2, BigInteger.Pow(10, -diff));
                var bytes = new byte[16];
                mag.TryWriteBytes(bytes, out _, isUnsigned: true);
                Byte(17); Byte(m < 0 ? 0 : 1); Bytes(bytes);
                break;
        }
    }
}

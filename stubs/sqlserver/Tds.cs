// Part of the SQL Server stand-in (see Program.cs). Stands in for SQL Server's network side: one
// client connection speaking TDS 7.4 without encryption - PRELOGIN, LOGIN7 (SQL login checked
// against the stand-in's own user and password), SQL batches, RPC sp_executesql with typed
// parameters, attention, and the connection-pool reset flag.
using System.Net.Sockets;
using System.Numerics;
using System.Text;

sealed class Session
{
    public string Db, LoginDb;
    readonly TcpClient client;
    readonly NetworkStream ns;
    readonly MemoryStream o = new();
    readonly ushort spid;
    int packetSize = 4096;
    byte packetId;
    static int nextSpid = 51;
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // SQL_Latin1_General_CP1_CI_AS

    public Session(TcpClient c) { client = c; c.NoDelay = true; ns = c.GetStream(); spid = (ushort)Interlocked.Increment(ref nextSpid); }

    public void Abort() { try { client.Close(); } catch { } }

    public void Run()
    {
        try
        {
            while (Read() is (byte type, byte status, byte[] d))
            {
                if ((status & 0x18) != 0 && LoginDb != null)
                {
                    Db = LoginDb; // sp_reset_connection: back to the login's database
                    o.WriteByte(0xE3); U16(3); B(18); B(0); B(0);
                }
                switch (type)
                {
                    case 0x12: Prelogin(); break;
                    case 0x10: if (!Login(d)) return; break;
                    case 0x01 when LoginDb != null:
                        int h = BitConverter.ToInt32(d, 0);
                        Reply(Engine.Run(this, Encoding.Unicode.GetString(d, h, d.Length - h), new(StringComparer.OrdinalIgnoreCase), null), false);
                        break;
                    case 0x03 when LoginDb != null: Rpc(d); break;
                    case 0x06: Done(0xFD, 0x20, 0, 0); Flush(); break;
                    default: Reply(new Outcome { Error = new SqlError(50000, $"TDS request type {type} is not supported by this stand-in.") }, false); break;
                }
            }
        }
        catch (Exception e) when (e is IOException or SocketException or ObjectDisposedException) { }
        catch (Exception e) { Console.Error.WriteLine($"session {spid}: {e}"); }
        finally
        {
            lock (Engine.Gate) Engine.Sessions.Remove(this);
            Abort();
        }
    }

    // ---------------------------------------------------------------- packets
    (byte, byte, byte[])? Read()
    {
        var ms = new MemoryStream(); var h = new byte[8]; byte type = 0, status = 0; bool first = true;
        while (true)
        {
            if (!Fill(h)) return null;
            var p = new byte[(h[2] << 8 | h[3]) - 8];
            if (!Fill(p)) return null;
            if (first) { type = h[0]; status = h[1]; first = false; }
            ms.Write(p);
            if ((h[1] & 1) != 0) return (type, status, ms.ToArray());
        }
    }

    bool Fill(byte[] b)
    {
        for (int n = 0, r; n < b.Length; n += r)
            if ((r = ns.Read(b, n, b.Length - n)) <= 0) return false;
        return true;
    }

    void Flush()
    {
        var data = o.ToArray(); o.SetLength(0);
        int off = 0;
        do
        {
            int n = Math.Min(packetSize - 8, data.Length - off);
            bool last = off + n >= data.Length;
            ns.Write(new byte[] { 4, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), (byte)(spid >> 8), (byte)spid, packetId++, 0 });
            ns.Write(data, off, n);
            off += n;
        } while (off < data.Length);
    }

    void B(int v) => o.WriteByte((byte)v);
    void U16(int v) { B(v); B(v >> 8); }
    void U32(long v) { U16((int)v); U16((int)(v >> 16)); }
    void U64(long v) { U32(v); U32(v >> 32); }
    void Bytes(byte[] b) => o.Write(b);
    void BStr(string s) { B(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    void UsStr(string s) { U16(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

    void Token(int id, Action body)
    {
        B(id); long p = o.Position; U16(0); body();
        long e = o.Position; o.Position = p; U16((int)(e - p - 2)); o.Position = e;
    }

    void Env(int type, string now, string old) => Token(0xE3, () => { B(type); BStr(now); BStr(old); });
    void Done(int token, int status, int cmd, long count) { B(token); U16(status); U16(cmd); U64(count); }
    void Message(int token, int number, byte cls, string text) =>
        Token(token, () => { U32(number); B(1); B(cls); UsStr(text); BStr(Engine.Instance); BStr(""); U32(1); });

    // ---------------------------------------------------------------- login
    void Prelogin()
    {
        // VERSION 11.0.2100, ENCRYPTION = not supported, INSTOPT = ok, THREADID, MARS = off
        byte[][] v = { new byte[] { 11, 0, 0x08, 0x34, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, Array.Empty<byte>(), new byte[] { 0 } };
        int off = v.Length * 5 + 1;
        for (int i = 0; i < v.Length; i++) { B(i); B(off >> 8); B(off); B(v[i].Length >> 8); B(v[i].Length); off += v[i].Length; }
        B(0xFF);
        foreach (var x in v) Bytes(x);
        Flush();
    }

    bool Login(byte[] d)
    {
        int At(int p) => d[p] | d[p + 1] << 8;
        string Str(int p) => Encoding.Unicode.GetString(d, At(p), At(p + 2) * 2);
        int size = BitConverter.ToInt32(d, 8);
        string user = Str(40), db = Str(68);
        var pw = new byte[At(46) * 2];
        for (int i = 0; i < pw.Length; i++) { int b = d[At(44) + i] ^ 0xA5; pw[i] = (byte)(b << 4 | b >> 4); }
        string pass = Encoding.Unicode.GetString(pw);
        if (db == "") db = "master";
        SqlError err = null;
        if ((d[25] & 0x80) != 0 || !user.Equals(Engine.User, StringComparison.OrdinalIgnoreCase) || pass != Engine.Password)
            err = new SqlError(18456, $"Login failed for user '{user}'.", 14);
        else
            lock (Engine.Gate)
                try { db = Engine.Get(db, 4060).Name; }
                catch (Exception e) { err = e is SqlError { Number: 4060 } ? (SqlError)e : new SqlError(4060, $"Cannot open database \"{db}\" requested by the login. The login failed.", 11); }
        if (err != null)
        {
            Message(0xAA, err.Number, err.Class, err.Message);
            Done(0xFD, 2, 0, 0); Flush();
            return false;
        }
        Db = LoginDb = db;
        lock (Engine.Gate) Engine.Sessions.Add(this);
        Env(1, db, "master");
        Message(0xAB, 5701, 0, $"Changed database context to '{db}'.");
        Token(0xE3, () => { B(7); B(5); Bytes(Collation); B(0); });
        Token(0xAD, () => { B(1); Bytes(new byte[] { 0x74, 0, 0, 4 }); BStr("SQL Server stand-in"); Bytes(new byte[] { 11, 0, 0x08, 0x34 }); });
        int old = packetSize;
        packetSize = size is >= 512 and <= 32767 ? size : 4096;
        Env(4, packetSize.ToString(), old.ToString());
        Done(0xFD, 0, 0, 0);
        Flush();
        return true;
    }

    // ---------------------------------------------------------------- requests
    void Rpc(byte[] d)
    {
        int p = BitConverter.ToInt32(d, 0), nl = BitConverter.ToUInt16(d, p); p += 2;
        string proc;
        if (nl == 0xFFFF) { int id = BitConverter.ToUInt16(d, p); p += 2; proc = id == 10 ? "sp_executesql" : $"procedure #{id}"; }
        else { proc = Encoding.Unicode.GetString(d, p, nl * 2); p += nl * 2; }
        p += 2;
        var vals = new List<object>();
        var pars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        var dflt = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        try
        {
            while (p < d.Length && d[p] != 0x80 && d[p] != 0xFF)
            {
                int n = d[p++];
                string name = Encoding.Unicode.GetString(d, p, n * 2); p += n * 2;
                byte status = d[p++];
                object v = Value(d, ref p);
                vals.Add(v);
                if (vals.Count == 2 && v is string decl)
                    foreach (System.Text.RegularExpressions.Match m in System.Text.RegularExpressions.Regex.Matches(decl, @"@\w+")) dflt.Add(m.Value);
                if (vals.Count <= 2) continue;
                if ((status & 2) == 0) pars[name] = v;
            }
        }
        catch (SqlError e) { Reply(new Outcome { Error = e }, true); return; }
        if (!proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) || vals.Count == 0 || vals[0] is not string sql)
            Reply(new Outcome { Error = new SqlError(2812, $"Could not find stored procedure '{proc}'.") }, true);
        else
            Reply(Engine.Run(this, sql, pars, dflt), true);
    }

    static object Value(byte[] d, ref int p)
    {
        byte t = d[p++];
        switch (t)
        {
            case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x6E: case 0x24:
                {
                    p++; int len = d[p++]; int at = p; p += len;
                    if (len == 0) return null;
                    object v = t switch
                    {
                        0x26 => len switch { 1 => d[at], 2 => BitConverter.ToInt16(d, at), 4 => BitConverter.ToInt32(d, at), _ => BitConverter.ToInt64(d, at) },
                        0x68 => (long)(d[at] != 0 ? 1 : 0),
                        0x6D => len == 4 ? BitConverter.ToSingle(d, at) : BitConverter.ToDouble(d, at),
                        0x6F => len == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, at)).AddMinutes(BitConverter.ToUInt16(d, at + 2))
                            : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, at)).AddTicks((long)Math.Round(BitConverter.ToUInt32(d, at + 4) * 100000L / 3.0)),
                        0x6E => (len == 4 ? BitConverter.ToInt32(d, at) : (long)BitConverter.ToInt32(d, at) << 32 | BitConverter.ToUInt32(d, at + 4)) / 10000m,
                        _ => new Guid(d.AsSpan(at, 16)).ToString()
                    };
                    return v;
                }
            case 0x6A: case 0x6C:
                {
                    p++; int scale = d[p + 1]; p += 2; int len = d[p++]; int at = p; p += len;
                    if (len == 0) return null;
                    var m = (decimal)new BigInteger(d.AsSpan(at + 1, len - 1), true) / (decimal)BigInteger.Pow(10, scale);
                    return d[at] == 0 ? -m : m;
                }
            case 0x28:
                {
                    int len = d[p++]; int at = p; p += len;
                    return len == 0 ? null : new DateTime(1, 1, 1).AddDays(d[at] | d[at + 1] << 8 | d[at + 2] << 16);
                }
            case 0x2A:
                {
                    int scale = d[p++], len = d[p++], at = p; p += len;
                    if (len == 0) return null;
                    long time = 0;
                    for (int i = len - 4; i >= 0; i--) time = time << 8 | d[at + i];
                    for (int i = scale; i < 7; i++) time *= 10;
                    int days = d[at + len - 3] | d[at + len - 2] << 8 | d[at + len - 1] << 16;
                    return new DateTime(1, 1, 1).AddDays(days).AddTicks(time);
                }
            case 0xE7: case 0xEF: case 0xA7: case 0xAF: case 0xA5: case 0xAD:
                {
                    int max = BitConverter.ToUInt16(d, p); p += 2;
                    bool chars = t is not (0xA5 or 0xAD);
                    if (chars) p += 5;
                    byte[] b;
                    if (max == 0xFFFF)
                    {
                        ulong total = BitConverter.ToUInt64(d, p); p += 8;
                        if (total == ulong.MaxValue) return null;
                        var ms = new MemoryStream();
                        for (int n; (n = BitConverter.ToInt32(d, p)) != 0; p += n) { p += 4; ms.Write(d, p, n); }
                        p += 4; b = ms.ToArray();
                    }
                    else
                    {
                        int len = BitConverter.ToUInt16(d, p); p += 2;
                        if (len == 0xFFFF) return null;
                        b = d[p..(p + len)]; p += len;
                    }
                    return !chars ? b : t is 0xE7 or 0xEF ? Encoding.Unicode.GetString(b) : Encoding.Latin1.GetString(b);
                }
            case 0x63: case 0x23: case 0x22:
                {
                    p += t == 0x22 ? 4 : 9;
                    int len = BitConverter.ToInt32(d, p); p += 4;
                    if (len < 0) return null;
                    var b = d[p..(p + len)]; p += len;
                    return t == 0x22 ? b : t == 0x63 ? Encoding.Unicode.GetString(b) : Encoding.Latin1.GetString(b);
                }
        }
        throw new SqlError(8016, $"Parameter type 0x{t:X2} is not supported by this stand-in.");
    }

    // ---------------------------------------------------------------- results
    void Reply(Outcome r, bool rpc)
    {
        for (int i = 0; i < r.Results.Count; i++)
        {
            var x = r.Results[i];
            if (x.NewDb != null) Env(1, x.NewDb, x.OldDb);
            foreach (var (n, m) in x.Infos) Message(0xAB, n, 0, m);
            if (x.Cols != null)
            {
                Meta(x.Cols);
                foreach (var row in x.Rows) Row(x.Cols, row);
            }
            bool last = i == r.Results.Count - 1 && r.Error == null && !rpc;
            Done(rpc ? 0xFF : 0xFD, (last ? 0 : 1) | (x.Count >= 0 ? 0x10 : 0), x.CurCmd, Math.Max(0, x.Count));
        }
        if (r.Error != null) Message(0xAA, r.Error.Number, r.Error.Class, r.Error.Message);
        if (rpc)
        {
            if (r.Error == null) { B(0x79); U32(0); }
            Done(0xFE, r.Error == null ? 0 : 2, 0xE0, 0);
        }
        else if (r.Error != null || r.Results.Count == 0) Done(0xFD, r.Error == null ? 0 : 2, 0, 0);
        Flush();
    }

    static int DecLen(int prec) => prec <= 9 ? 5 : prec <= 19 ? 9 : prec <= 28 ? 13 : 17;
    static int IntLen(T t) => t switch { T.TinyInt => 1, T.SmallInt => 2, T.Int => 4, _ => 8 };

    void Meta(List<Col> cols)
    {
        B(0x81); U16(cols.Count);
        foreach (var c in cols)
        {
            U32(0); U16(1); // user type, flags: nullable
            switch (c.Type)
            {
                case T.Bit: B(0x68); B(1); break;
                case T.Real: B(0x6D); B(4); break;
                case T.Float: B(0x6D); B(8); break;
                case T.DateTime: B(0x6F); B(8); break;
                case T.Decimal: B(0x6A); B(DecLen(c.Prec)); B(c.Prec); B(c.Scale); break;
                case T.NVarChar: B(0xE7); U16(c.Max ? 0xFFFF : 8000); Bytes(Collation); break;
                case T.VarBinary: B(0xA5); U16(c.Max ? 0xFFFF : 8000); break;
                default: B(0x26); B(IntLen(c.Type)); break;
            }
            BStr(c.Name);
        }
    }

    void Row(List<Col> cols, object[] row)
    {
        B(0xD1);
        for (int i = 0; i < cols.Count; i++)
        {
            var c = cols[i]; var v = row[i];
            if (v == null && c.Type is not (T.NVarChar or T.VarBinary)) { B(0); continue; }
            switch (c.Type)
            {
                case T.Bit: B(1); B((bool)v ? 1 : 0); break;
                case T.Real: B(4); Bytes(BitConverter.GetBytes((float)v)); break;
                case T.Float: B(8); Bytes(BitConverter.GetBytes((double)v)); break;
                case T.DateTime:
                    var t = (DateTime)v;
                    long days = (t.Date - new DateTime(1900, 1, 1)).Days, ticks = (long)Math.Round(t.TimeOfDay.Ticks * 3 / 100000.0);
                    if (ticks >= 25920000) { days++; ticks = 0; }
                    B(8); U32(days); U32(ticks);
                    break;
                case T.Decimal:
                    var m = (decimal)v; int len = DecLen(c.Prec);
                    var mag = new BigInteger(Math.Round(Math.Abs(m) * (decimal)BigInteger.Pow(10, c.Scale))).ToByteArray(true);
                    B(len); B(m < 0 ? 0 : 1); Bytes(mag); for (int k = mag.Length; k < len - 1; k++) B(0);
                    break;
                case T.NVarChar: Var(v == null ? null : Encoding.Unicode.GetBytes((string)v), c.Max); break;
                case T.VarBinary: Var((byte[])v, c.Max); break;
                default:
                    long l = Convert.ToInt64(v); int n = IntLen(c.Type);
                    B(n); for (int k = 0; k < n; k++) B((int)(l >> (8 * k)));
                    break;
            }
        }
    }

    void Var(byte[] b, bool max)
    {
        if (!max) { if (b == null) U16(0xFFFF); else { U16(b.Length); Bytes(b); } return; }
        if (b == null) { U64(-1); return; }
        U64(b.Length);
        if (b.Length > 0) { U32(b.Length); Bytes(b); }
        U32(0);
    }
}

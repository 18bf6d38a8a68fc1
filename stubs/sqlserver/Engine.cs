// Part of the SQL Server stand-in (see Program.cs). Stands in for the SQL Server database engine:
// each database is one SQLite file; the T-SQL forms that the program sends are rewritten for SQLite,
// result columns get SQL Server types from the declared column types, and BACKUP, RESTORE,
// ALTER DATABASE and DBCC SHRINKFILE do their work on the real files.
using System.Diagnostics;
using System.Globalization;
using System.Numerics;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using SQLitePCL;

sealed class SqlError : Exception
{
    public readonly int Number; public readonly byte Class;
    public SqlError(int number, string message, byte cls = 16) : base(message) { Number = number; Class = cls; }
}

enum T { TinyInt, SmallInt, Int, BigInt, Bit, Real, Float, DateTime, Decimal, NVarChar, VarBinary }

sealed class Col { public string Name; public T Type; public byte Prec = 18, Scale; public bool Max; }

sealed class Result
{
    public List<Col> Cols; public List<object[]> Rows;
    public long Count = -1; public int CurCmd;
    public string NewDb, OldDb;
    public List<(int, string)> Infos = new();
}

sealed class Outcome { public List<Result> Results = new(); public SqlError Error; }

sealed class Db { public string Name, File; public SqliteConnection Conn; public bool Offline; }

sealed class Tok
{
    public char K; public string S; public bool Str; // K: w word, q quoted name, s string, n number, p @param, v @@var, o operator
    public Tok(char k, string s) { K = k; S = s; }
    public bool Is(string w) => K is 'w' or 'o' && string.Equals(S, w, StringComparison.OrdinalIgnoreCase);
}

static class Engine
{
    public static string DataDir, SchemaDir, Instance = "SQLEXPRESS", User, Password;
    public static bool Log;
    public static readonly object Gate = new();
    public static readonly HashSet<Session> Sessions = new();
    static readonly Dictionary<string, Db> Dbs = new(StringComparer.OrdinalIgnoreCase);
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    const StringComparison IC = StringComparison.OrdinalIgnoreCase;
    public const string ProductVersion = "11.0.2100.60";
    // Shape of SQL Server's @@VERSION: "<product> - <version> ...", the product text holding no '-'.
    public static readonly string Version = $"Substitute for Microsoft SQL Server 2012 Express on SQLite {raw.sqlite3_libversion().utf8_to_string()} - {ProductVersion} (X64) \n\tTDS stand-in (stubs/sqlserver), {Environment.OSVersion}\n";

    // ---------------------------------------------------------------- batches
    public static Outcome Run(Session s, string sql, Dictionary<string, object> pars, HashSet<string> declared)
    {
        var r = new Outcome();
        if (Log) Console.Error.WriteLine($"[{s.Db}] {sql.Trim()}");
        lock (Gate)
        {
            try
            {
                // sp_executesql: every declared parameter must be supplied.
                if (declared?.FirstOrDefault(x => !pars.ContainsKey(x)) is string miss)
                    throw new SqlError(8178, $"The parameterized query expects the parameter '{miss}', which was not supplied.");
                foreach (var st in Split(Lex(sql))) r.Results.Add(One(s, st, pars));
            }
            catch (SqlError e) { r.Error = e; }
            catch (Exception e) { r.Error = new SqlError(50000, e.Message); }
        }
        if (Log && r.Error != null) Console.Error.WriteLine($"  error {r.Error.Number}: {r.Error.Message}");
        return r;
    }

    static Result One(Session s, List<Tok> st, Dictionary<string, object> pars)
    {
        string w = st[0].K == 'w' ? st[0].S.ToUpperInvariant() : "";
        switch (w)
        {
            case "USE":
                var u = Get(Name(st, 1, pars));
                var res = new Result { OldDb = s.Db, NewDb = u.Name };
                s.Db = u.Name;
                res.Infos.Add((5701, $"Changed database context to '{u.Name}'."));
                return res;
            case "BACKUP": return Backup(st, pars);
            case "RESTORE": return Restore(st, pars);
            case "ALTER" when st.Count > 2 && st[1].Is("DATABASE"): return Alter(st, pars);
            case "DBCC": return Dbcc(s, st, pars);
            case "SET": return new Result();
        }
        var d = Get(s.Db);
        if (st.Exists(t => t.Is("database_files"))) Files(d);
        var r = Exec(d, Translate(st), pars);
        r.CurCmd = r.Cols != null ? 0xC1 : w switch { "INSERT" => 0xC3, "DELETE" => 0xC4, "UPDATE" => 0xC5, _ => 0 };
        if (r.CurCmd == 0) r.Count = -1;
        return r;
    }

    // ---------------------------------------------------------------- databases
    static Db Find(string name, bool create = false)
    {
        if (Dbs.TryGetValue(name, out var d)) return d;
        if (!Regex.IsMatch(name, @"^\w+$")) return null;
        string canon = Canon(DataDir, ".sqlite", name) ?? Canon(SchemaDir, ".sql", name)
            ?? (name.Equals("master", IC) ? "master" : create ? name : null);
        if (canon == null) return null;
        return Dbs[canon] = new Db { Name = canon, File = Path.Combine(DataDir, canon + ".sqlite") };
    }

    static string Canon(string dir, string ext, string name) => !Directory.Exists(dir) ? null :
        Directory.GetFiles(dir).Where(f => Path.GetExtension(f) == ext).Select(Path.GetFileNameWithoutExtension)
            .FirstOrDefault(f => f.Equals(name, IC));

    public static Db Get(string name, int offlineError = 942)
    {
        var d = Find(name) ?? throw new SqlError(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.");
        if (d.Offline) throw new SqlError(offlineError, offlineError == 942 ? $"Database '{d.Name}' cannot be opened because it is offline." : $"Cannot open database \"{name}\" requested by the login. The login failed.", 14);
        if (d.Conn == null) Open(d);
        return d;
    }

    static void Open(Db d)
    {
        Directory.CreateDirectory(DataDir);
        bool fresh = !File.Exists(d.File);
        d.Conn = new SqliteConnection($"Data Source={d.File};Pooling=False");
        d.Conn.Open();
        Functions(d.Conn);
        Pragma(d, "PRAGMA journal_mode=WAL");
        string schema = Path.Combine(SchemaDir, d.Name + ".sql");
        if (fresh && File.Exists(schema))
            try
            {
                Pragma(d, "BEGIN");
                foreach (var st in Split(Lex(File.ReadAllText(schema)))) Exec(d, Translate(st), new());
                Pragma(d, "COMMIT");
            }
            catch (Exception e)
            {
                Console.Error.WriteLine($"sqlserver: {schema}: {e.Message}");
                Close(d);
                foreach (var f in new[] { "", "-wal", "-shm" }) File.Delete(d.File + f);
                throw;
            }
        Pragma(d, $"PRAGMA wal_autocheckpoint={(Scalar(d, "PRAGMA user_version") == 0 ? 1000 : 0)}");
    }

    static void Close(Db d) { d.Conn?.Dispose(); d.Conn = null; }

    public static void Shutdown()
    {
        lock (Gate)
        {
            foreach (var s in Sessions.ToList()) s.Abort();
            foreach (var d in Dbs.Values) Close(d);
        }
    }

    static void Pragma(Db d, string sql) => Exec(d, sql, new());
    static long Scalar(Db d, string sql) => Convert.ToInt64(Exec(d, sql, new()).Rows[0][0]);
    static long Pages(string f) => File.Exists(f) ? (new FileInfo(f).Length + 8191) / 8192 : 0;

    // The files of a database in the shape of sys.database_files: the data file and its log (the WAL).
    static void Files(Db d)
    {
        Pragma(d, "CREATE TEMP TABLE IF NOT EXISTS sys_database_files (file_id int, type tinyint, type_desc nvarchar(60), name nvarchar(128), physical_name nvarchar(260), state_desc nvarchar(60), size int, max_size int)");
        Pragma(d, "DELETE FROM temp.sys_database_files");
        Exec(d, "INSERT INTO temp.sys_database_files VALUES (1,0,'ROWS',@n,@f,'ONLINE',@s,-1),(2,1,'LOG',@n||'_Log',@f||'-wal','ONLINE',@l,268435456)",
            new() { ["@n"] = d.Name, ["@f"] = d.File, ["@s"] = Pages(d.File), ["@l"] = Pages(d.File + "-wal") });
    }

    // ---------------------------------------------------------------- maintenance statements
    static string HostPath(string p) => p.Replace('\\', '/');

    static Result Backup(List<Tok> st, Dictionary<string, object> pars)
    {
        if (!st[1].Is("DATABASE")) throw new SqlError(3024, "Only BACKUP DATABASE (a full backup) is supported by this stand-in.");
        var d = Get(Name(st, 2, pars));
        string file = Disk(st, pars), path = HostPath(file), dir = Path.GetDirectoryName(Path.GetFullPath(path));
        if (!Directory.Exists(dir)) throw new SqlError(3201, $"Cannot open backup device '{file}'. Operating system error 3(The system cannot find the path specified.).");
        var r = new Result(); var sw = Stopwatch.StartNew();
        File.Delete(path + ".tmp");
        using (var dst = new SqliteConnection($"Data Source={path}.tmp;Pooling=False"))
        {
            dst.Open();
            var b = raw.sqlite3_backup_init(dst.Handle, "main", d.Conn.Handle, "main");
            int rc, done = 0, stats = Stats(st);
            do
            {
                rc = raw.sqlite3_backup_step(b, 256);
                int total = raw.sqlite3_backup_pagecount(b), pct = total == 0 ? 100 : (total - raw.sqlite3_backup_remaining(b)) * 100 / total;
                for (; stats > 0 && done + stats <= pct; done += stats) r.Infos.Add((3211, $"{done + stats} percent processed."));
            } while (rc is raw.SQLITE_OK or raw.SQLITE_BUSY or raw.SQLITE_LOCKED);
            raw.sqlite3_backup_finish(b);
            if (rc != raw.SQLITE_DONE) throw Fail(dst.Handle);
        }
        File.Move(path + ".tmp", path, true);
        Done(r, "BACKUP", d.Name, Pages(path), sw);
        return r;
    }

    static Result Restore(List<Tok> st, Dictionary<string, object> pars)
    {
        if (!st[1].Is("DATABASE")) throw new SqlError(3024, "Only RESTORE DATABASE is supported by this stand-in.");
        string name = Name(st, 2, pars), file = Disk(st, pars), path = HostPath(file);
        if (!File.Exists(path)) throw new SqlError(3201, $"Cannot open backup device '{file}'. Operating system error 2(The system cannot find the file specified.).");
        var head = new byte[16];
        using (var f = File.OpenRead(path)) f.ReadExactly(head);
        if (Encoding.ASCII.GetString(head) != "SQLite format 3\0")
            throw new SqlError(3241, $"The media family on device '{file}' is incorrectly formed. SQL Server cannot process this media family.");
        var d = Find(name, true) ?? throw new SqlError(102, $"Incorrect syntax near '{name}'.", 15);
        if (!d.Offline && Sessions.Any(x => string.Equals(x.Db, d.Name, IC)))
            throw new SqlError(3101, "Exclusive access could not be obtained because the database is in use.");
        var r = new Result(); var sw = Stopwatch.StartNew();
        Close(d);
        Directory.CreateDirectory(DataDir);
        foreach (var x in new[] { "-wal", "-shm" }) File.Delete(d.File + x);
        using (var src = File.OpenRead(path))
        using (var dst = File.Create(d.File))
        {
            var buf = new byte[1 << 20]; int n, done = 0, stats = Stats(st);
            while ((n = src.Read(buf)) > 0)
            {
                dst.Write(buf, 0, n);
                int pct = (int)(dst.Length * 100 / Math.Max(1, src.Length));
                for (; stats > 0 && done + stats <= pct; done += stats) r.Infos.Add((3211, $"{done + stats} percent processed."));
            }
        }
        d.Offline = Has(st, "NORECOVERY");
        if (!d.Offline) Open(d);
        Done(r, "RESTORE", d.Name, Pages(d.File), sw);
        return r;
    }

    static void Done(Result r, string what, string db, long pages, Stopwatch sw)
    {
        double s = Math.Max(sw.Elapsed.TotalSeconds, 0.001);
        r.Infos.Add((4035, $"Processed {pages} pages for database '{db}', file '{db}' on file 1."));
        r.Infos.Add((3014, $"{what} DATABASE successfully processed {pages} pages in {s.ToString("0.000", Inv)} seconds ({(pages * 8192 / 1048576.0 / s).ToString("0.000", Inv)} MB/sec)."));
    }

    static Result Alter(List<Tok> st, Dictionary<string, object> pars)
    {
        string name = Name(st, 2, pars);
        var d = Find(name) ?? throw new SqlError(5011, $"User does not have permission to alter database '{name}', the database does not exist, or the database is not in a state that allows access checks.", 14);
        if (st.Count < 5 || !st[3].Is("SET")) throw new SqlError(102, $"Incorrect syntax near '{(st.Count > 3 ? st[3].S : name)}'.", 15);
        if (st[4].Is("OFFLINE")) { Close(d); d.Offline = true; }
        else if (st[4].Is("ONLINE")) { d.Offline = false; Get(d.Name); }
        else if (st[4].Is("RECOVERY") && st.Count > 5)
        {
            // The recovery model is kept in the file's user_version: SIMPLE checkpoints the log (WAL)
            // by itself; FULL and BULK_LOGGED let it grow until DBCC SHRINKFILE truncates it.
            int m = Array.FindIndex(new[] { "SIMPLE", "FULL", "BULK_LOGGED" }, x => st[5].Is(x));
            if (m < 0) throw new SqlError(102, $"Incorrect syntax near '{st[5].S}'.", 15);
            Get(d.Name);
            Pragma(d, $"PRAGMA user_version={m}");
            Pragma(d, $"PRAGMA wal_autocheckpoint={(m == 0 ? 1000 : 0)}");
        }
        else throw new SqlError(5058, $"Option '{st[4].S}' cannot be set by this stand-in.");
        return new Result();
    }

    static Result Dbcc(Session s, List<Tok> st, Dictionary<string, object> pars)
    {
        if (!st[1].Is("SHRINKFILE") || st.Count < 4) throw new SqlError(2526, "Incorrect DBCC statement. Check the documentation for the correct DBCC syntax and options.");
        var d = Get(s.Db);
        string f = Name(st, 3, pars);
        bool data = f.Equals(d.Name, IC) || f == "1", log = f.Equals(d.Name + "_Log", IC) || f == "2";
        if (!data && !log) throw new SqlError(8985, $"Could not locate file '{f}' for database '{d.Name}' in sys.database_files. The file either does not exist, or was dropped.");
        if (data) Pragma(d, "VACUUM");
        Pragma(d, "PRAGMA wal_checkpoint(TRUNCATE)");
        var r = new Result();
        r.Infos.Add((2528, "DBCC execution completed. If DBCC printed error messages, contact your system administrator."));
        return r;
    }

    static string Disk(List<Tok> st, Dictionary<string, object> pars)
    {
        int i = st.FindIndex(t => t.Is("DISK"));
        if (i < 0 || i + 2 >= st.Count || st[i + 1].S != "=") throw new SqlError(102, "Incorrect syntax near 'DISK'.", 15);
        return Name(st, i + 2, pars);
    }

    static bool Has(List<Tok> st, string w) => st.Exists(t => t.Is(w));
    static int Stats(List<Tok> st)
    {
        int i = st.FindIndex(t => t.Is("STATS"));
        return i < 0 ? 0 : i + 2 < st.Count && st[i + 1].S == "=" ? int.Parse(st[i + 2].S) : 10;
    }

    static string Name(List<Tok> st, int i, Dictionary<string, object> pars)
    {
        if (i >= st.Count) throw new SqlError(102, $"Incorrect syntax near '{st[^1].S}'.", 15);
        var t = st[i];
        if (t.K != 'p') return t.S;
        return pars.TryGetValue(t.S, out var v) && v != null ? Convert.ToString(v, Inv) : throw new SqlError(137, $"Must declare the scalar variable \"{t.S}\".", 15);
    }

    // ---------------------------------------------------------------- statements on SQLite
    static Result Exec(Db d, string sql, Dictionary<string, object> pars)
    {
        var h = d.Conn.Handle;
        if (raw.sqlite3_prepare_v2(h, sql, out sqlite3_stmt stmt) != 0) throw Fail(h);
        try
        {
            for (int i = 1, n = raw.sqlite3_bind_parameter_count(stmt); i <= n; i++)
            {
                string p = raw.sqlite3_bind_parameter_name(stmt, i).utf8_to_string();
                if (!pars.TryGetValue(p, out var v)) throw new SqlError(137, $"Must declare the scalar variable \"{p}\".", 15);
                Bind(stmt, i, v);
            }
            int nc = raw.sqlite3_column_count(stmt), rc;
            var rows = new List<object[]>();
            while ((rc = raw.sqlite3_step(stmt)) == raw.SQLITE_ROW)
            {
                var row = new object[nc];
                for (int c = 0; c < nc; c++)
                    row[c] = raw.sqlite3_column_type(stmt, c) switch
                    {
                        raw.SQLITE_INTEGER => raw.sqlite3_column_int64(stmt, c),
                        raw.SQLITE_FLOAT => raw.sqlite3_column_double(stmt, c),
                        raw.SQLITE_TEXT => raw.sqlite3_column_text(stmt, c).utf8_to_string(),
                        raw.SQLITE_BLOB => raw.sqlite3_column_blob(stmt, c).ToArray(),
                        _ => null
                    };
                rows.Add(row);
            }
            if (rc != raw.SQLITE_DONE) throw Fail(h);
            var r = new Result();
            if (nc == 0) { r.Count = raw.sqlite3_changes(h); return r; }
            r.Cols = new(); r.Rows = rows; r.Count = rows.Count;
            for (int c = 0; c < nc; c++)
            {
                string name = raw.sqlite3_column_name(stmt, c).utf8_to_string();
                // An expression without an alias has no name in SQL Server.
                if (raw.sqlite3_column_table_name(stmt, c).utf8_to_string() == null && !Regex.IsMatch(name, @"^[A-Za-z_]\w*$")) name = "";
                var col = new Col { Name = name };
                if (!Declared(raw.sqlite3_column_decltype(stmt, c).utf8_to_string(), col)) Infer(col, rows, c);
                foreach (var row in rows) row[c] = Conv(row[c], col);
                col.Max = col.Type == T.NVarChar ? rows.Exists(x => x[c] is string s && s.Length > 4000)
                    : col.Type == T.VarBinary && rows.Exists(x => x[c] is byte[] b && b.Length > 8000);
                r.Cols.Add(col);
            }
            return r;
        }
        finally { raw.sqlite3_finalize(stmt); }
    }

    static void Bind(sqlite3_stmt s, int i, object v)
    {
        switch (v)
        {
            case null: raw.sqlite3_bind_null(s, i); break;
            case long l: raw.sqlite3_bind_int64(s, i, l); break;
            case double f: raw.sqlite3_bind_double(s, i, f); break;
            case byte[] b: raw.sqlite3_bind_blob(s, i, b); break;
            case DateTime t: raw.sqlite3_bind_text(s, i, t.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)); break;
            // A text that is a plain integer is bound as a number, so that it still compares as
            // SQL Server's implicit conversion does (DATEDIFF(...) > @days with @days = N'30'); a
            // text column turns it back into the same text.
            case string str when Regex.IsMatch(str, @"^(0|-?[1-9][0-9]{0,17})$"): raw.sqlite3_bind_int64(s, i, long.Parse(str, Inv)); break;
            default: raw.sqlite3_bind_text(s, i, Convert.ToString(v, Inv)); break;
        }
    }

    static bool Declared(string decl, Col c)
    {
        if (decl == null) return false;
        var m = Regex.Match(decl.ToLowerInvariant(), @"^\s*(\w+)\s*(?:\(\s*(\d+)\s*(?:,\s*(\d+)\s*)?\))?");
        switch (m.Groups[1].Value)
        {
            case "int": case "integer": c.Type = T.Int; break;
            case "bigint": c.Type = T.BigInt; break;
            case "smallint": c.Type = T.SmallInt; break;
            case "tinyint": c.Type = T.TinyInt; break;
            case "bit": c.Type = T.Bit; break;
            case "float": case "double": c.Type = T.Float; break;
            case "real": c.Type = T.Real; break;
            case "datetime": case "smalldatetime": case "date": case "datetime2": c.Type = T.DateTime; break;
            case "money": c.Type = T.Decimal; c.Prec = 19; c.Scale = 4; break;
            case "decimal": case "numeric":
                c.Type = T.Decimal;
                c.Prec = m.Groups[2].Success ? byte.Parse(m.Groups[2].Value) : (byte)18;
                c.Scale = m.Groups[3].Success ? byte.Parse(m.Groups[3].Value) : (byte)0;
                break;
            case "binary": case "varbinary": case "image": case "blob": c.Type = T.VarBinary; break;
            case "char": case "nchar": case "varchar": case "nvarchar": case "text": case "ntext": case "sysname": case "uniqueidentifier": c.Type = T.NVarChar; break;
            default: return false;
        }
        return true;
    }

    static void Infer(Col c, List<object[]> rows, int i)
    {
        bool text = false, real = false, blob = false, big = false;
        foreach (var r in rows)
            switch (r[i])
            {
                case long l: big |= l is < int.MinValue or > int.MaxValue; break;
                case double: real = true; break;
                case string: text = true; break;
                case byte[]: blob = true; break;
            }
        c.Type = blob ? T.VarBinary : text ? T.NVarChar : real ? T.Float : big ? T.BigInt : T.Int;
        // An expression's text in the form GETDATE() and datetime parameters take is a datetime.
        if (text && rows.All(r => r[i] == null || r[i] is string s && Regex.IsMatch(s, @"^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$"))) c.Type = T.DateTime;
    }

    static object Conv(object v, Col c)
    {
        if (v == null) return null;
        try
        {
            switch (c.Type)
            {
                case T.TinyInt: return checked((byte)Whole(v));
                case T.SmallInt: return checked((short)Whole(v));
                case T.Int: return checked((int)Whole(v));
                case T.BigInt: return Whole(v);
                case T.Bit: return v is string b ? b.Equals("true", IC) || (b != "0" && !b.Equals("false", IC) && Whole(v) != 0) : Convert.ToDouble(v, Inv) != 0;
                case T.Real: return Convert.ToSingle(v, Inv);
                case T.Float: return Convert.ToDouble(v, Inv);
                case T.DateTime: return v is string s ? ParseDate(s) : new DateTime(1900, 1, 1).AddDays(Convert.ToDouble(v, Inv));
                case T.Decimal: return Math.Round(Convert.ToDecimal(v, Inv), c.Scale);
                case T.NVarChar: return v is double f ? f.ToString("R", Inv) : v is byte[] x ? "0x" + Convert.ToHexString(x) : Convert.ToString(v, Inv);
                default: return v as byte[] ?? Encoding.UTF8.GetBytes(Convert.ToString(v, Inv));
            }
        }
        catch (Exception e) when (e is FormatException or OverflowException or InvalidCastException)
        {
            throw new SqlError(245, $"Conversion failed when converting the value '{v}' to data type {c.Type.ToString().ToLowerInvariant()}.");
        }
    }

    static long Whole(object v) => v switch { long l => l, double d => (long)d, _ => long.Parse(Convert.ToString(v, Inv).Trim(), Inv) };

    static readonly string[] DateFormats = { "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy/MM/dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd", "yyyy/MM/dd", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "HH:mm:ss", "HH:mm" };

    // Date text as SQL Server reads it with the us_english language (month/day/year).
    public static DateTime ParseDate(string s)
    {
        if (DateTime.TryParseExact(s.Trim(), DateFormats, Inv, DateTimeStyles.NoCurrentDateDefault, out var d)
            || DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces | DateTimeStyles.NoCurrentDateDefault, out d))
            return d.Year == 1 ? new DateTime(1900, 1, 1).Add(d.TimeOfDay) : d;
        throw new SqlError(241, "Conversion failed when converting date and/or time from character string.");
    }

    static SqlError Fail(sqlite3 h)
    {
        string m = raw.sqlite3_errmsg(h).utf8_to_string(); Match x;
        if ((x = Regex.Match(m, @"no such table: (?:\w+\.)?(.+)")).Success) return new SqlError(208, $"Invalid object name '{x.Groups[1].Value}'.");
        if ((x = Regex.Match(m, @"no such column: (.+)")).Success) return new SqlError(207, $"Invalid column name '{x.Groups[1].Value}'.");
        if ((x = Regex.Match(m, "near \"(.*)\": syntax error")).Success) return new SqlError(102, $"Incorrect syntax near '{x.Groups[1].Value}'.", 15);
        if ((x = Regex.Match(m, @"NOT NULL constraint failed: (\w+)\.(\w+)")).Success) return new SqlError(515, $"Cannot insert the value NULL into column '{x.Groups[2].Value}', table '{x.Groups[1].Value}'; column does not allow nulls.");
        if (m.Contains("UNIQUE constraint failed")) return new SqlError(2627, $"Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key ({m}).", 14);
        if (m.Contains("values were supplied") || m.Contains("values for")) return new SqlError(213, "Column name or number of supplied values does not match table definition.");
        if (m.StartsWith("Conversion failed") || m.StartsWith("Invalid length")) return new SqlError(m.StartsWith("C") ? 241 : 537, m);
        return new SqlError(50000, m);
    }

    // ---------------------------------------------------------------- T-SQL functions
    static void Functions(SqliteConnection c)
    {
        c.CreateFunction("tsql_isdate", (object v) => v is string s ? ParseDate(s) != default : true, true);
        c.CreateFunction("getdate", () => DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv));
        c.CreateFunction("datediff", (object u, object a, object b) => DateDiff(Convert.ToString(u, Inv), a, b));
        c.CreateFunction("charindex", (object[] a) =>
        {
            if (a.Length < 2 || Null(a[0]) || Null(a[1])) return null;
            string f = Convert.ToString(a[0], Inv), s = Convert.ToString(a[1], Inv);
            int start = a.Length > 2 && !Null(a[2]) ? Math.Max(1, Convert.ToInt32(a[2], Inv)) : 1;
            return f.Length == 0 || start > s.Length ? 0L : (object)(long)(s.IndexOf(f, start - 1, IC) + 1);
        });
        c.CreateFunction("substring", (object v, object st, object len) =>
        {
            if (Null(v) || Null(st) || Null(len)) return null;
            long a = Convert.ToInt64(st, Inv), n = Convert.ToInt64(len, Inv);
            if (n < 0) throw new SqlError(537, "Invalid length parameter passed to the LEFT or SUBSTRING function.");
            string s = Convert.ToString(v, Inv);
            long from = Math.Max(a, 1), to = Math.Min(a + n, s.Length + 1);
            return to <= from ? "" : (object)s.Substring((int)from - 1, (int)(to - from));
        });
        c.CreateFunction("serverproperty", (object p) => Convert.ToString(p, Inv)?.ToLowerInvariant() switch
        {
            "engineedition" => 4L,
            "edition" => "Express Edition (SQLite stand-in)",
            "servername" => $"{Environment.MachineName}\\{Instance}",
            "machinename" => Environment.MachineName,
            "instancename" => Instance,
            "productversion" => ProductVersion,
            "productlevel" => "RTM",
            _ => (object)null
        });
    }

    static bool Null(object v) => v == null || v is DBNull;

    static object DateDiff(string unit, object a, object b)
    {
        if (Null(a) || Null(b)) return null;
        DateTime x = ToDate(a), y = ToDate(b);
        switch (unit.ToLowerInvariant())
        {
            case "year": case "yy": case "yyyy": return (long)(y.Year - x.Year);
            case "month": case "mm": case "m": return (long)((y.Year - x.Year) * 12 + y.Month - x.Month);
        }
        long t = unit.ToLowerInvariant() switch
        {
            "day" or "dd" or "d" or "dayofyear" or "dy" or "y" => TimeSpan.TicksPerDay,
            "hour" or "hh" => TimeSpan.TicksPerHour,
            "minute" or "mi" or "n" => TimeSpan.TicksPerMinute,
            "second" or "ss" or "s" => TimeSpan.TicksPerSecond,
            "millisecond" or "ms" => TimeSpan.TicksPerMillisecond,
            _ => throw new SqlError(155, $"'{unit}' is not a recognized datediff option.", 15)
        };
        return y.Ticks / t - x.Ticks / t;
    }

    static DateTime ToDate(object v) => v is string s ? ParseDate(s) : new DateTime(1900, 1, 1).AddDays(Convert.ToDouble(v, Inv));

    // ---------------------------------------------------------------- T-SQL text
    public static List<Tok> Lex(string q)
    {
        var t = new List<Tok>(); int i = 0, n = q.Length;
        while (i < n)
        {
            char c = q[i];
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && i + 1 < n && q[i + 1] == '-') { while (i < n && q[i] != '\n') i++; continue; }
            if (c == '/' && i + 1 < n && q[i + 1] == '*') { int e = q.IndexOf("*/", i + 2, StringComparison.Ordinal); i = e < 0 ? n : e + 2; continue; }
            if (c is 'N' or 'n' && i + 1 < n && q[i + 1] == '\'') { i++; c = '\''; }
            if (c is '\'' or '[' or '"')
            {
                char end = c == '[' ? ']' : c; var sb = new StringBuilder(); i++;
                while (true)
                {
                    if (i >= n) throw new SqlError(105, $"Unclosed quotation mark after the character string '{sb}'.", 15);
                    if (q[i] == end) { if (i + 1 < n && q[i + 1] == end) { sb.Append(end); i += 2; continue; } i++; break; }
                    sb.Append(q[i++]);
                }
                t.Add(new Tok(c == '\'' ? 's' : 'q', sb.ToString()));
                continue;
            }
            if (char.IsLetter(c) || c is '_' or '#' or '@')
            {
                int s = i++;
                if (c == '@' && i < n && q[i] == '@') i++;
                while (i < n && (char.IsLetterOrDigit(q[i]) || q[i] is '_' or '$' or '#')) i++;
                string w = q[s..i];
                t.Add(new Tok(w.StartsWith("@@") ? 'v' : c == '@' ? 'p' : 'w', w));
                continue;
            }
            if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(q[i + 1])))
            {
                int s = i;
                while (i < n && (char.IsDigit(q[i]) || q[i] == '.')) i++;
                t.Add(new Tok('n', q[s..i]));
                continue;
            }
            string two = i + 1 < n ? q.Substring(i, 2) : "";
            if (two is "<=" or ">=" or "<>" or "!=" or "||") { t.Add(new Tok('o', two)); i += 2; continue; }
            t.Add(new Tok('o', c.ToString())); i++;
        }
        return t;
    }

    static readonly HashSet<string> Starters = new(StringComparer.OrdinalIgnoreCase)
        { "SELECT", "INSERT", "UPDATE", "DELETE", "ALTER", "BACKUP", "RESTORE", "DBCC", "USE", "CREATE", "DROP", "TRUNCATE", "SET" };

    // Statements of a batch: split at ';', GO, and at a statement keyword that starts a new one.
    public static List<List<Tok>> Split(List<Tok> t)
    {
        var all = new List<List<Tok>>(); var cur = new List<Tok>(); int depth = 0;
        void Flush() { if (cur.Count > 0) all.Add(cur); cur = new(); }
        foreach (var k in t)
        {
            if (depth == 0 && (k.Is(";") || k.Is("GO"))) { Flush(); continue; }
            if (k.Is("(")) depth++;
            else if (k.Is(")")) depth--;
            else if (depth == 0 && k.K == 'w' && Starters.Contains(k.S) && cur.Count > 0)
            {
                string first = cur[0].S.ToUpperInvariant(), prev = cur[^1].S.ToUpperInvariant();
                bool cont = k.Is("SELECT") ? first == "CREATE" || first == "INSERT" && !cur.Exists(x => x.Is("VALUES")) || prev is "UNION" or "ALL" or "EXCEPT" or "INTERSECT"
                    : k.Is("SET") ? first is "UPDATE" or "ALTER" : prev == "ON";
                if (!cont) Flush();
            }
            cur.Add(k);
        }
        Flush();
        return all;
    }

    static readonly HashSet<string> StrFuncs = new(StringComparer.OrdinalIgnoreCase) { "SUBSTRING", "LEFT", "RIGHT", "LTRIM", "RTRIM", "UPPER", "LOWER", "REPLACE" };
    static readonly HashSet<string> ListEnd = new(StringComparer.OrdinalIgnoreCase) { "FROM", "INTO", "WHERE", "GROUP", "ORDER", "UNION", "HAVING", "LIMIT", "EXCEPT", "INTERSECT" };
    static readonly HashSet<string> TextTypes = new(StringComparer.OrdinalIgnoreCase) { "char", "nchar", "varchar", "nvarchar", "text", "ntext", "sysname" };

    static Tok W(string s) => new('w', s);
    static bool At(List<Tok> t, int i, string s) => i < t.Count && t[i].K == 'o' && t[i].S == s;
    static int Close(List<Tok> t, int open)
    {
        for (int i = open, d = 0; i < t.Count; i++)
            if (At(t, i, "(")) d++;
            else if (At(t, i, ")") && --d == 0) return i;
        throw new SqlError(102, "Incorrect syntax near '('.", 15);
    }
    static int Comma(List<Tok> t, int from, int end)
    {
        for (int i = from, d = 0; i < end; i++)
            if (At(t, i, "(")) d++;
            else if (At(t, i, ")")) d--;
            else if (d == 0 && At(t, i, ",")) return i;
        return end;
    }

    // One T-SQL statement as SQLite text.
    public static string Translate(List<Tok> src)
    {
        var t = new List<Tok>(src);
        for (int i = t.Count - 1; i >= 0; i--)
        {
            var k = t[i];
            if (k.Is("dbo") && At(t, i + 1, ".")) { t.RemoveRange(i, 2); continue; }
            if (k.K == 'v' && k.S.Equals("@@VERSION", IC)) { t[i] = new Tok('s', Version); continue; }
            if (k.Is("sys") && At(t, i + 1, ".") && i + 2 < t.Count && t[i + 2].Is("database_files")) { t.RemoveRange(i, 3); t.Insert(i, W("temp.sys_database_files")); continue; }
            if (k.K != 'w' || !At(t, i + 1, "(")) continue;
            if (k.Is("CONVERT"))
            {
                // CONVERT(type, expr [, style]) -> CAST(expr AS type)
                int j = Close(t, i + 1), c1 = Comma(t, i + 2, j), c2 = Comma(t, c1 + 1, j);
                string ty = t[i + 2].S.ToUpperInvariant();
                bool str = ty.Contains("CHAR") || ty.Contains("TEXT");
                var rep = new List<Tok>();
                if (ty.StartsWith("DATE") || ty == "SMALLDATETIME") rep.Add(new Tok('o', "("));
                else rep.AddRange(new[] { new Tok('w', "CAST") { Str = str }, new Tok('o', "(") });
                rep.AddRange(t.GetRange(c1 + 1, c2 - c1 - 1));
                if (!ty.StartsWith("DATE") && ty != "SMALLDATETIME")
                    rep.AddRange(new[] { W("AS"), W(str ? "TEXT" : ty is "INT" or "BIGINT" or "SMALLINT" or "TINYINT" or "BIT" ? "INTEGER" : ty is "FLOAT" or "REAL" ? "REAL" : "NUMERIC") });
                rep.Add(new Tok('o', ")"));
                t.RemoveRange(i, j - i + 1); t.InsertRange(i, rep);
            }
            else if (k.S.ToUpperInvariant() is "DATEDIFF" or "DATEADD" or "DATEPART" && i + 2 < t.Count && t[i + 2].K == 'w') t[i + 2] = new Tok('s', t[i + 2].S);
            else if (StrFuncs.Contains(k.S)) k.Str = true;
        }
        for (int i = t.Count - 1; i >= 0; i--) if (t[i].Is("SELECT")) { Top(t, i); Alias(t, i); }
        // '+' joins strings when one side is a string: a literal, CONVERT(VARCHAR ...) or a string function.
        for (int i = 1; i < t.Count - 1; i++)
            if (At(t, i, "+") && (t[i - 1].K == 's' || t[i + 1].K == 's' || t[i + 1].Str || (At(t, i - 1, ")") && Opener(t, i - 1) is Tok o && o.Str)))
                t[i] = new Tok('o', "||");
        if (t.Count > 1 && t[0].Is("CREATE") && t[1].Is("TABLE")) Table(t);
        var sb = new StringBuilder();
        foreach (var k in t)
            sb.Append(k.K switch { 's' => "'" + k.S.Replace("'", "''") + "'", 'q' => "\"" + k.S.Replace("\"", "\"\"") + "\"", _ => k.S }).Append(' ');
        return sb.ToString();
    }

    static Tok Opener(List<Tok> t, int close)
    {
        for (int i = close, d = 0; i >= 0; i--)
            if (At(t, i, ")")) d++;
            else if (At(t, i, "(") && --d == 0) return i > 0 ? t[i - 1] : null;
        return null;
    }

    static int ScopeEnd(List<Tok> t, int i)
    {
        for (int d = 0; i < t.Count; i++)
            if (At(t, i, "(")) d++;
            else if (At(t, i, ")") && --d < 0) return i;
        return t.Count;
    }

    // SELECT [DISTINCT] TOP n ... -> SELECT [DISTINCT] ... LIMIT n
    static void Top(List<Tok> t, int i)
    {
        int k = i + 1;
        if (k < t.Count && (t[k].Is("DISTINCT") || t[k].Is("ALL"))) k++;
        if (k + 1 >= t.Count || !t[k].Is("TOP")) return;
        int end = At(t, k + 1, "(") ? Close(t, k + 1) : k + 1;
        var n = t.GetRange(k + 1, end - k);
        t.RemoveRange(k, end - k + 1);
        int e = ScopeEnd(t, i);
        t.InsertRange(e, n); t.Insert(e, W("LIMIT"));
    }

    // Select items written "alias = expr" -> "expr AS alias".
    static void Alias(List<Tok> t, int i)
    {
        int s = i + 1;
        if (s < t.Count && (t[s].Is("DISTINCT") || t[s].Is("ALL"))) s++;
        int e = s, d = 0;
        for (; e < t.Count; e++)
            if (At(t, e, "(")) d++;
            else if (At(t, e, ")")) { if (--d < 0) break; }
            else if (d == 0 && t[e].K == 'w' && ListEnd.Contains(t[e].S)) break;
        var starts = new List<int> { s };
        for (int j = s; j < e; j++)
            if (At(t, j, "(")) d++;
            else if (At(t, j, ")")) d--;
            else if (d == 0 && At(t, j, ",")) starts.Add(j + 1);
        for (int x = starts.Count - 1; x >= 0; x--)
        {
            int p = starts[x], end = x + 1 < starts.Count ? starts[x + 1] - 1 : e;
            if (p + 1 < end && t[p].K is 'w' or 'q' && At(t, p + 1, "="))
            {
                t.Insert(end, t[p]); t.Insert(end, W("AS")); t.RemoveRange(p, 2);
            }
        }
    }

    // CREATE TABLE: IDENTITY columns become SQLite's autoincrement key; text columns compare
    // case-insensitively, as under SQL Server's default collation; datetime columns refuse text
    // that is no date, as SQL Server's conversion does.
    static void Table(List<Tok> t)
    {
        for (int i = 2; i < t.Count; i++)
        {
            if (At(t, i, "(") && i + 2 < t.Count && t[i + 1].Is("MAX") && At(t, i + 2, ")")) { t.RemoveRange(i, 3); i--; continue; }
            if (t[i].Is("IDENTITY"))
            {
                int j = At(t, i + 1, "(") ? Close(t, i + 1) + 1 : i + 1;
                t.RemoveRange(i, j - i);
                t[i - 1] = W("integer");
                t.InsertRange(i, new[] { W("PRIMARY"), W("KEY"), W("AUTOINCREMENT") });
                for (int m = i + 3; m < t.Count && !At(t, m, ",") && !At(t, m, ")");)
                    if (t[m].Is("PRIMARY") || t[m].Is("KEY") || t[m].Is("CLUSTERED") || t[m].Is("NONCLUSTERED")) t.RemoveAt(m); else m++;
            }
            else if (t[i].K == 'w' && t[i].S.ToLowerInvariant() is "datetime" or "smalldatetime" or "date" && (At(t, i - 2, "(") || At(t, i - 2, ",")))
                t.InsertRange(i + 1, new[] { W("CHECK"), new Tok('o', "("), W("tsql_isdate"), new Tok('o', "("), t[i - 1], new Tok('o', ")"), new Tok('o', ")") });
            else if (t[i].K == 'w' && TextTypes.Contains(t[i].S) && (At(t, i - 2, "(") || At(t, i - 2, ",")))
            {
                int j = i + 1;
                if (At(t, j, "(") && !(j + 1 < t.Count && t[j + 1].Is("MAX"))) j = Close(t, j) + 1;
                else if (At(t, j, "(")) t.RemoveRange(j, 3);
                if (j < t.Count && t[j].Is("COLLATE")) t.RemoveRange(j, 2);
                t.InsertRange(j, new[] { W("COLLATE"), W("NOCASE") });
            }
        }
    }
}

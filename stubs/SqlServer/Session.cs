// Stands in for one SQL Server session: login, SQL batches and RPC from SqlClient, carried out on a MariaDB connection.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using MySqlConnector;

namespace SqlServerStandIn
{
    /// <summary>
    /// Runs one TDS client connection against its own MariaDB connection: each request is
    /// translated and run there, and results, messages and return values are sent back in SQL
    /// Server's form. Unlike SQL Server, the first error ends the whole request, and the logins,
    /// databases and procedures are those of MariaDB.
    /// </summary>
    class AttentionException : Exception { }

    class Arg
    {
        public string Name;      // with or without @; null = by position
        public object Value;     // RPC value
        public string Expr;      // EXEC in a batch: the SQL expression
        public bool IsOut;
        public TdsType Type;     // RPC type (RETURNVALUE is sent back in it)
        public int Ordinal;
        public string OutVar;    // EXEC in a batch: the @variable that receives an OUTPUT value
    }

    class Session
    {
        readonly TcpClient _client;
        readonly TdsConnection _tds;
        MySqlConnection _db;
        MySqlCommand _running;
        string _loginDb, _user;
        bool _noCount, _fmtOnly, _inProc;
        volatile bool _attn;
        readonly Dictionary<int, (string stmt, string decl)> _prepared = new Dictionary<int, (string, string)>();

        public Session(TcpClient c) { _client = c; _tds = new TdsConnection(c.GetStream()); }

        public void Run()
        {
            try
            {
                while (true)
                {
                    var msg = _tds.ReadMessage(out byte type, out byte status);
                    if ((status & 0x08) != 0 && _db != null) ResetSession();
                    switch (type)
                    {
                        case 0x12: PreLogin(); break;
                        case 0x10: if (!Login(msg)) return; break;
                        case 0x01: Request(() => Batch(Encoding.Unicode.GetString(msg, HeadersLength(msg), msg.Length - HeadersLength(msg)), null)); break;
                        case 0x03: Request(() => Rpc(msg)); break;
                        case 0x06: _tds.Done(0xFD, TdsConnection.DoneAttn, 0); _tds.Flush(true); break;
                        case 0x0E: Request(() => Transaction(msg)); break;
                        // Any other packet type, such as bulk-load data, ends the session, whereas
                        // SQL Server accepts bulk load.
                        default: throw new InvalidDataException("packet type " + type);
                    }
                }
            }
            catch (EndOfStreamException) { }
            catch (IOException) { }
            catch (Exception e) { Console.Error.WriteLine("session: " + e); }
            finally { _db?.Dispose(); _client.Dispose(); }
        }

        static int HeadersLength(byte[] m) => m.Length >= 4 ? BitConverter.ToInt32(m, 0) : 0;

        void ResetSession()
        {
            _db.ResetConnectionAsync().GetAwaiter().GetResult();
            if (!string.IsNullOrEmpty(_loginDb) && !string.Equals(_db.Database, _loginDb, StringComparison.OrdinalIgnoreCase)) _db.ChangeDatabase(_loginDb);
            _noCount = _fmtOnly = false;
            _prepared.Clear();
        }

        // ---------- login ----------
        void PreLogin()
        {
            // VERSION, ENCRYPTION = ENCRYPT_NOT_SUP, INSTOPT, THREADID, MARS off
            var opts = new (byte tok, byte[] data)[] { (0, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (3, new byte[0]), (4, new byte[] { 0 }) };
            // No TLS is ever negotiated, whereas SQL Server offers encryption and can require it.
            int off = opts.Length * 5 + 1;
            var w = _tds.W;
            foreach (var o in opts) { w.Write(o.tok); w.Write((byte)(off >> 8)); w.Write((byte)off); w.Write((byte)(o.data.Length >> 8)); w.Write((byte)o.data.Length); off += o.data.Length; }
            w.Write((byte)0xFF);
            foreach (var o in opts) w.Write(o.data);
            _tds.Flush(true);
        }

        static string Field(byte[] m, int at, bool password = false)
        {
            int off = BitConverter.ToUInt16(m, at), len = BitConverter.ToUInt16(m, at + 2) * 2;
            var b = new byte[len];
            Array.Copy(m, off, b, 0, len);
            if (password) for (int i = 0; i < len; i++) { int x = b[i] ^ 0xA5; b[i] = (byte)(((x & 0x0F) << 4) | (x >> 4)); }
            return Encoding.Unicode.GetString(b);
        }

        bool Login(byte[] m)
        {
            int packetSize = BitConverter.ToInt32(m, 8);
            _user = Field(m, 40);
            string password = Field(m, 44, true), app = Field(m, 48);
            _loginDb = Field(m, 68);
            // An empty database name means master here, whereas SQL Server would use the login's
            // default database.
            if (_loginDb == "") _loginDb = "master";
            var cs = new MySqlConnectionStringBuilder(Program.Backend)
            {
                UserID = _user, Password = password, Database = _loginDb, AllowUserVariables = true, Pooling = true, ConnectionReset = true,
                TreatTinyAsBoolean = true, GuidFormat = MySqlGuidFormat.Char36, ConvertZeroDateTime = true, DefaultCommandTimeout = 0,
                CharacterSet = "utf8mb4", ApplicationName = app, AllowLoadLocalInfile = false
            };
            try
            {
                // The login name and password go to MariaDB, which decides the login, so only
                // MariaDB accounts can sign in.
                _db = new MySqlConnection(cs.ConnectionString);
                _db.Open();
            }
            catch (MySqlException e)
            {
                Console.Error.WriteLine($"login {_user} to {_loginDb}: {e.Message}");
                if (e.Number == 1049) _tds.Message(4060, 11, $"Cannot open database \"{_loginDb}\" requested by the login. The login failed.");
                _tds.Message(18456, 14, $"Login failed for user '{_user}'.");
                _tds.Done(0xFD, TdsConnection.DoneError, 0, 0);
                _tds.Flush(true);
                return false;
            }
            string db = _loginDb;
            _tds.EnvChange(1, db, "master");
            _tds.Message(5701, 0, $"Changed database context to '{db}'.");
            // The collation and language are fixed values sent whatever the client or database
            // asks for, whereas SQL Server reports the database's collation and the login's
            // language.
            _tds.EnvChangeBytes(7, new byte[] { 0x09, 0x04, 0xD0, 0x00, 0x34 }, new byte[0]);
            _tds.EnvChange(2, "us_english", "");
            _tds.Message(5703, 0, "Changed language setting to us_english.");
            _tds.LoginAck();
            _tds.EnvChange(4, packetSize.ToString(), _tds.PacketSize.ToString());
            _tds.Done(0xFD, 0, 0, 0);
            _tds.Flush(true);
            _tds.PacketSize = packetSize;
            return true;
        }

        // ---------- requests ----------
        void Request(Action a)
        {
            try { a(); }
            catch (AttentionException) { _tds.Done(0xFD, TdsConnection.DoneAttn, 0); }
            catch (Exception e) when (e is not IOException)
            {
                SendError(e);
                _tds.Done(_inProc ? (byte)0xFE : (byte)0xFD, TdsConnection.DoneError, 0);
                _fmtOnly = false; // the error ended the batch before its SET FMTONLY OFF
            }
            _inProc = false;
            _tds.Flush(true);
        }

        void SendError(Exception e)
        {
            // Only the error number is mapped (a MariaDB duplicate key, 1062, becomes 2627); the
            // text keeps MariaDB's wording, every error has severity 16, and unmapped numbers
            // become 50000, unlike SQL Server's own messages.
            if (e is SqlError se) { _tds.Message(se.Number, 16, se.Message); return; }
            if (e is MySqlException me)
            {
                int n = me.Number switch
                {
                    1062 => 2627, 1451 or 1452 => 547, 1146 => 208, 1054 => 207, 1305 => 2812, 1644 => 50000, 1048 => 515,
                    1406 => 8152, 1064 => 102, 1049 => 911, 1050 => 2714, 1213 => 1205, _ => 50000
                };
                _tds.Message(n, 16, me.Message);
                return;
            }
            _tds.Message(50000, 16, e.Message);
        }

        class SqlError : Exception { public int Number; public SqlError(int n, string m) : base(m) { Number = n; } }

        byte DoneTok => _inProc ? (byte)0xFF : (byte)0xFD;
        ushort CountFlag => _noCount ? (ushort)0 : TdsConnection.DoneCount;

        void Transaction(byte[] m)
        {
            int p = HeadersLength(m);
            int kind = BitConverter.ToUInt16(m, p);
            var desc = new byte[] { 1, 0, 0, 0, 0, 0, 0, 0 };
            // Only begin, commit and rollback requests take effect, and every transaction gets the
            // same descriptor; other transaction-manager requests, such as a savepoint, get a bare
            // DONE, whereas SQL Server carries them out and gives each transaction its own
            // descriptor.
            if (kind == 5) { Exec("START TRANSACTION", null); _tds.EnvChangeBytes(8, desc, new byte[0]); }
            else if (kind == 7) { Exec("COMMIT", null); _tds.EnvChangeBytes(9, new byte[0], desc); }
            else if (kind == 8) { Exec("ROLLBACK", null); _tds.EnvChangeBytes(10, new byte[0], desc); }
            _tds.Done(0xFD, 0, 0);
        }

        // ---------- batches ----------
        void Batch(string sql, List<Arg> parms)
        {
            var groups = TSql.Split(TSql.Parse(sql));
            // A batch that starts with a bare procedure name runs it, as EXEC does.
            if (groups.Count > 0 && groups[0][0].Kind == K.Word && !TSql.IsStatementStart(groups[0][0].Text)) groups[0].Insert(0, new Node(K.Word, "EXEC"));
            int i = 0;
            while (i < groups.Count) RunOne(groups, ref i, parms);
            if (!_inProc) _tds.Done(0xFD, 0, 0);
        }

        void RunOne(List<List<Node>> gs, ref int i, List<Arg> parms)
        {
            var g = gs[i++];
            string w = g[0].Kind == K.Word ? g[0].U : "";
            if (w == "BEGIN" && g.Count == 1)
            {
                while (i < gs.Count && !(gs[i][0].Is("END") && gs[i].Count == 1)) RunOne(gs, ref i, parms);
                i++;
                return;
            }
            if ((w == "END" || w == "ELSE") && g.Count == 1) return;
            if ((w == "BEGIN" || w == "END") && g.Count == 2 && g[1].Is("TRY")) return; // errors end the batch anyway
            // A CATCH block never runs: its statements are skipped and the first error ends the
            // batch, whereas SQL Server jumps into CATCH on an error inside TRY.
            if (w == "BEGIN" && g.Count == 2 && g[1].Is("CATCH"))
            {
                while (i < gs.Count && !(gs[i][0].Is("END") && gs[i].Count == 2 && gs[i][1].Is("CATCH"))) i++;
                i++;
                return;
            }
            if (w == "IF" || w == "WHILE")
            {
                i--;
                int start = i;
                string body = Compound(gs, ref i);
                var then = gs.Count > start + 1 ? gs[start + 1] : null;
                // "if exists (... sysobjects / object_id ...) drop table x" → DROP TABLE IF EXISTS x
                if (w == "IF" && i == start + 2 && then != null && then[0].Is("DROP") && then.Count >= 3 && TSql.Mentions(g, "OBJECT_ID", "SYSOBJECTS", "OBJECTPROPERTY", "TABLES", "ROUTINES"))
                {
                    string t = TSql.Emit(TSql.Tr(then.Skip(2).ToList()));
                    Exec($"DROP {(then[1].U == "PROC" ? "PROCEDURE" : then[1].U)} IF EXISTS {t}", parms);
                    return;
                }
                Exec("BEGIN NOT ATOMIC " + body + " END", parms);
                return;
            }
            if (w == "SET" && g.Count >= 3 && g[1].Kind == K.Word)
            {
                // Only NOCOUNT and FMTONLY take effect; other options such as XACT_ABORT or a
                // transaction isolation level are accepted and ignored, while SQL Server applies
                // them.
                bool on = !g[2].Is("OFF");
                if (g[1].Is("NOCOUNT")) _noCount = on;
                if (g[1].Is("FMTONLY")) _fmtOnly = on;
                return;
            }
            if (w == "PRINT")
            {
                using var cmd = Command("SELECT " + TSql.Emit(TSql.Tr(g.Skip(1).ToList())), parms);
                _tds.Message(0, 0, Convert.ToString(cmd.ExecuteScalar(), System.Globalization.CultureInfo.InvariantCulture) ?? "");
                return;
            }
            if (w == "USE" && g.Count == 2)
            {
                string old = _db.Database;
                _db.ChangeDatabase(g[1].Text);
                _tds.EnvChange(1, _db.Database, old);
                _tds.Message(5701, 0, $"Changed database context to '{_db.Database}'.");
                return;
            }
            if (w == "EXEC" || w == "EXECUTE") { ExecStatement(g, parms); return; }
            if (_fmtOnly && w != "SELECT") return;
            string sql = TSql.Translate(g);
            if (sql != null) Exec(sql, parms);
        }

        /// <summary>One statement (with IF/WHILE/BEGIN..END nesting) as MariaDB compound-statement text.</summary>
        string Compound(List<List<Node>> gs, ref int i)
        {
            var g = gs[i++];
            if (g[0].Is("IF") || g[0].Is("WHILE"))
            {
                bool isIf = g[0].Is("IF");
                string cond = TSql.Emit(TSql.Tr(g.Skip(1).ToList()));
                string body = i < gs.Count ? Compound(gs, ref i) : "DO 0;";
                if (!isIf) return $"WHILE {cond} DO {body} END WHILE;";
                string els = "";
                if (i < gs.Count && gs[i][0].Is("ELSE") && gs[i].Count == 1) { i++; els = " ELSE " + (i < gs.Count ? Compound(gs, ref i) : "DO 0;"); }
                return $"IF {cond} THEN {body}{els} END IF;";
            }
            if (g[0].Is("BEGIN") && g.Count == 1)
            {
                var sb = new StringBuilder();
                while (i < gs.Count && !(gs[i][0].Is("END") && gs[i].Count == 1)) sb.Append(Compound(gs, ref i)).Append(' ');
                i++;
                return sb.Length == 0 ? "DO 0;" : sb.ToString();
            }
            // PRINT under IF or WHILE produces no message here, unlike SQL Server.
            if (g[0].Is("PRINT")) return "DO 0;";
            if (g[0].Is("EXEC") || g[0].Is("EXECUTE"))
            {
                var (sets, call, copies) = CallText(g);
                return string.Join(" ", new[] { sets, call, copies }.Where(x => x != null).Select(x => x + ";"));
            }
            string s = TSql.Translate(g);
            return s == null ? "DO 0;" : s + ";";
        }

        MySqlCommand Command(string sql, List<Arg> parms)
        {
            var cmd = new MySqlCommand(sql, _db);
            if (parms != null)
                foreach (var a in parms.Where(a => a.Name != null && a.Expr == null))
                    cmd.Parameters.AddWithValue(a.Name.StartsWith("@") ? a.Name : "@" + a.Name, a.Value ?? DBNull.Value);
            return cmd;
        }

        /// <summary>Runs MariaDB SQL and streams its result sets (COLMETADATA, ROW, DONE) to the client.</summary>
        long Exec(string sql, List<Arg> parms)
        {
            if (Program.Trace) Console.Error.WriteLine("sql: " + sql);
            using var cmd = Command(sql, parms);
            long last = 0;
            _running = cmd;
            _attn = false;
            var watch = new Timer(_ => Watch(), null, 100, 100);
            try
            {
                using var r = cmd.ExecuteReader();
                bool any = false;
                do
                {
                    if (r.FieldCount == 0) continue;
                    any = true;
                    last = SendResult(r, sql.StartsWith("CALL ") ? null : sql);
                } while (!_attn && r.NextResult());
                if (!any && !_attn)
                {
                    // only data changes report a row count (DDL and SET give DONE without one, as SQL Server does)
                    bool dml = Regex.IsMatch(sql, @"^\s*(INSERT|UPDATE|DELETE|REPLACE|BEGIN|CALL)\b", RegexOptions.IgnoreCase);
                    last = Math.Max(0, r.RecordsAffected);
                    _tds.Done(DoneTok, (ushort)(TdsConnection.DoneMore | (dml ? CountFlag : 0)), last, 0xC5);
                }
            }
            catch (Exception) when (_attn) { }
            finally { watch.Dispose(); _running = null; }
            if (_attn)
            {
                _tds.ReadMessage(out _, out _);
                throw new AttentionException();
            }
            return last;
        }

        /// <summary>An attention packet from the client cancels the running MariaDB query.</summary>
        void Watch()
        {
            try
            {
                if (_attn || _running == null) return;
                // the client went away (Mono's SqlClient drops the connection on a command timeout): stop the query
                if (_client.Client.Poll(0, SelectMode.SelectRead) && _client.Available == 0) { _running?.Cancel(); return; }
                if (_client.Available < 8) return;
                var b = new byte[1];
                if (_client.Client.Receive(b, 0, 1, SocketFlags.Peek) == 1 && b[0] == 6) { _attn = true; _running?.Cancel(); }
            }
            catch (Exception) { }
        }

        long SendResult(MySqlDataReader r, string sql)
        {
            var schema = r.GetColumnSchema();
            var types = new TdsType[r.FieldCount];
            var names = new string[r.FieldCount];
            for (int c = 0; c < types.Length; c++)
            {
                var col = schema[c];
                types[c] = TdsType.For(r.GetFieldType(c), col.DataTypeName, col.ColumnSize ?? 0, col.NumericPrecision ?? 0, col.NumericScale ?? 0);
                // an expression without an alias has no name in SQL Server (MariaDB names it by its text)
                bool unnamed = sql != null && string.IsNullOrEmpty(col.BaseColumnName)
                    && !Regex.IsMatch(sql, @"\bAS\s+(`" + Regex.Escape(col.ColumnName.Replace("`", "``")) + "`|" + Regex.Escape(col.ColumnName) + @"\b)", RegexOptions.IgnoreCase);
                names[c] = unnamed ? "" : col.ColumnName;
            }
            _tds.ColMetadata(types, names);
            long n = 0;
            // With FMTONLY ON the query still runs on MariaDB and only its rows are withheld,
            // whereas SQL Server returns the column metadata without running it.
            if (!_fmtOnly)
            {
                var vals = new object[types.Length];
                while (r.Read())
                {
                    for (int c = 0; c < vals.Length; c++)
                    {
                        try { vals[c] = r.IsDBNull(c) ? null : r.GetValue(c); }
                        catch (Exception) { vals[c] = null; } // zero dates, values beyond .NET's range
                    }
                    _tds.Row(types, vals);
                    n++;
                    if ((n & 63) == 0) _tds.Flush(false);
                    if (_attn) break;
                }
            }
            _tds.Done(DoneTok, (ushort)(TdsConnection.DoneMore | CountFlag), n);
            return n;
        }

        // ---------- procedures ----------
        class ProcParam { public string Name, Mode, DataType, Dtd; public long? CharMax; public int? Prec, Scale; }

        List<ProcParam> ProcParams(string db, string name)
        {
            using (var c = new MySqlCommand("SELECT COUNT(*) FROM information_schema.ROUTINES WHERE ROUTINE_SCHEMA = @db AND ROUTINE_NAME = @n AND ROUTINE_TYPE = 'PROCEDURE'", _db))
            {
                c.Parameters.AddWithValue("@db", db); c.Parameters.AddWithValue("@n", name);
                if (Convert.ToInt32(c.ExecuteScalar()) == 0) return null;
            }
            var list = new List<ProcParam>();
            using (var c = new MySqlCommand("SELECT PARAMETER_NAME, PARAMETER_MODE, DATA_TYPE, DTD_IDENTIFIER, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE " +
                "FROM information_schema.PARAMETERS WHERE SPECIFIC_SCHEMA = @db AND SPECIFIC_NAME = @n AND ROUTINE_TYPE = 'PROCEDURE' ORDER BY ORDINAL_POSITION", _db))
            {
                c.Parameters.AddWithValue("@db", db); c.Parameters.AddWithValue("@n", name);
                using var r = c.ExecuteReader();
                while (r.Read())
                    list.Add(new ProcParam
                    {
                        Name = r.GetString(0), Mode = r.GetString(1), DataType = r.GetString(2).ToLowerInvariant(), Dtd = r.GetString(3).ToLowerInvariant(),
                        CharMax = r.IsDBNull(4) ? null : Convert.ToInt64(r.GetValue(4)), Prec = r.IsDBNull(5) ? null : Convert.ToInt32(r.GetValue(5)), Scale = r.IsDBNull(6) ? null : Convert.ToInt32(r.GetValue(6))
                    });
            }
            return list;
        }

        /// <summary>Splits "[db].[schema].[name]" into the database (or the current one) and the plain name.</summary>
        (string db, string name) ProcName(string full)
        {
            var parts = TSql.Parse(full).Where(n => n.Kind != K.Dot).Select(n => n.Text).ToList();
            if (parts.Count == 0) return (_db.Database, full);
            // The schema part is dropped, so dbo.p and x.p both name the procedure p of the
            // database, while SQL Server tells schemas apart.
            string db = parts.Count >= 3 && !string.IsNullOrEmpty(parts[^3]) ? parts[^3] : _db.Database;
            return (db, parts[^1]);
        }

        static bool IsReturnValue(string n) => n.TrimStart('@').Equals("RETURN_VALUE", StringComparison.OrdinalIgnoreCase);

        /// <summary>Builds SET + CALL for a procedure with its arguments matched by name (or position); returns the out variables.</summary>
        (string sets, string call, List<(Arg arg, string var)> outs, bool hasRv) BuildCall(string db, string name, List<Arg> args, List<ProcParam> decl)
        {
            var sets = new List<string>();
            var callArgs = new List<string>();
            var outs = new List<(Arg, string)>();
            bool hasRv = false;
            var positional = args.Where(a => string.IsNullOrEmpty(a.Name)).ToList();
            foreach (var a in args.Where(a => !string.IsNullOrEmpty(a.Name) && !IsReturnValue(a.Name)))
                if (!decl.Any(p => p.Name.Equals(a.Name.TrimStart('@'), StringComparison.OrdinalIgnoreCase)))
                    throw new SqlError(8145, $"{a.Name} is not a parameter for procedure {name}.");
            for (int k = 0; k < decl.Count; k++)
            {
                var p = decl[k];
                if (IsReturnValue(p.Name)) { hasRv = true; sets.Add("@__rv = NULL"); callArgs.Add("@__rv"); continue; }
                var a = args.FirstOrDefault(x => !string.IsNullOrEmpty(x.Name) && x.Name.TrimStart('@').Equals(p.Name, StringComparison.OrdinalIgnoreCase))
                        ?? (k < positional.Count ? positional[k] : null);
                // A parameter given no argument gets NULL, whereas SQL Server uses the parameter's
                // declared default or fails with error 201.
                string val = a == null ? "NULL" : a.Expr ?? ("@" + a.Name.TrimStart('@'));
                if (p.Mode == "IN") { callArgs.Add(val); continue; }
                string v = "@__o" + k;
                sets.Add($"{v} = {val}");
                callArgs.Add(v);
                if (a != null && a.IsOut) outs.Add((a, v));
            }
            string dbq = db.Equals(_db.Database, StringComparison.OrdinalIgnoreCase) ? "" : "`" + db.Replace("`", "``") + "`.";
            return (sets.Count > 0 ? "SET " + string.Join(", ", sets) : null, $"CALL {dbq}`{name.Replace("`", "``")}`({string.Join(", ", callArgs)})", outs, hasRv);
        }

        void Rpc(byte[] m)
        {
            var r = new BinaryReader(new MemoryStream(m));
            r.ReadBytes(HeadersLength(m));
            int nameLen = r.ReadUInt16();
            string name = null; int procId = 0;
            if (nameLen == 0xFFFF) procId = r.ReadUInt16(); else name = Encoding.Unicode.GetString(r.ReadBytes(nameLen * 2));
            r.ReadUInt16();
            var args = new List<Arg>();
            while (r.BaseStream.Position < m.Length)
            {
                byte b = m[r.BaseStream.Position];
                if (b == 0x80 || b == 0xFF) break;
                string pn = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2));
                byte st = r.ReadByte();
                var t = TdsType.ReadInfo(r);
                args.Add(new Arg { Name = pn == "" ? null : pn, IsOut = (st & 1) != 0, Type = t, Value = t.ReadValue(r), Ordinal = args.Count });
            }
            if (Program.Trace) Console.Error.WriteLine($"rpc: {name ?? "#" + procId} " + string.Join(", ", args.Select(a => a.Name + "=" + a.Value)));
            _inProc = true;
            string lname = name == null ? "" : ProcName(name).name.ToLowerInvariant();
            if (procId == 10 || lname == "sp_executesql") { ExecuteSql((string)args[0].Value, args.Skip(2).ToList()); return; }
            if (procId == 13 || lname == "sp_prepexec")
            {
                int h = _prepared.Count + 1;
                _prepared[h] = ((string)args[2].Value, (string)args[1].Value);
                ExecuteSql((string)args[2].Value, args.Skip(3).ToList(), () => _tds.ReturnValue(0, "", TdsType.Int(4), h));
                return;
            }
            if (procId == 12 || lname == "sp_execute")
            {
                var (stmt, _) = _prepared[Convert.ToInt32(args[0].Value)];
                ExecuteSql(stmt, args.Skip(1).ToList());
                return;
            }
            // Procedure id 11 (sp_prepare) only gets return status 0, with no handle in its output
            // parameter, and sp_unprepare leaves the handle in _prepared; SQL Server prepares and
            // releases statements.
            if (procId == 15 || procId == 11 || lname == "sp_unprepare") { _tds.ReturnStatus(0); _tds.Done(0xFE, 0, 0); return; }
            if (lname == "sp_procedure_params_100_managed" || lname == "sp_procedure_params_managed") { DeriveParameters(ProcName(name).db, args); return; }
            // Other procedure ids, among them the cursor procedures and sp_prepexecrpc, fail with
            // error 2812, though SQL Server runs them.
            if (procId != 0) throw new SqlError(2812, $"Could not find stored procedure 'procid {procId}'.");

            if (NoOpProcs.Contains(lname)) { _tds.ReturnStatus(0); _tds.Done(0xFE, 0, 0); return; }
            var (db, pname) = ProcName(name);
            var decl = ProcParams(db, pname) ?? throw new SqlError(2812, $"Could not find stored procedure '{name}'.");
            var (sets, call, outs, hasRv) = BuildCall(db, pname, args, decl);
            if (sets != null) { using var c = Command(sets, args); c.ExecuteNonQuery(); }
            long last = Exec(call, args);
            object rv = 0;
            var outVals = new object[outs.Count];
            if (outs.Count > 0 || hasRv)
            {
                // MariaDB procedures have no RETURN value, so the return status is read from a
                // parameter named RETURN_VALUE, through @__rv, and is 0 for a procedure without
                // one.
                using var c = new MySqlCommand("SELECT " + string.Join(", ", outs.Select(o => o.var).Prepend(hasRv ? "@__rv" : "0")), _db);
                using var rr = c.ExecuteReader();
                rr.Read();
                rv = rr.IsDBNull(0) ? 0 : rr.GetValue(0);
                for (int k = 0; k < outs.Count; k++) outVals[k] = rr.IsDBNull(k + 1) ? null : rr.GetValue(k + 1);
            }
            _tds.ReturnStatus(Convert.ToInt32(rv));
            for (int k = 0; k < outs.Count; k++) _tds.ReturnValue((ushort)outs[k].arg.Ordinal, outs[k].arg.Name, outs[k].arg.Type, outVals[k]);
            _tds.Done(0xFE, 0, 0); // the statements' counts went in DONEINPROC
        }

        void ExecuteSql(string stmt, List<Arg> args, Action beforeDone = null)
        {
            // output parameters of parameterised text are MariaDB user variables, set before and read after the batch
            var outs = args.Where(a => a.IsOut && a.Name != null).ToList();
            // Being user variables, they stay set in the MariaDB session after the call, whereas
            // SQL Server's parameters exist only for the batch.
            foreach (var a in outs)
            {
                using var c = new MySqlCommand($"SET {a.Name} = @__v", _db);
                c.Parameters.AddWithValue("@__v", a.Value ?? DBNull.Value);
                c.ExecuteNonQuery();
            }
            Batch(stmt, args.Where(a => !a.IsOut).ToList());
            var vals = new object[outs.Count];
            if (outs.Count > 0)
            {
                using var c = new MySqlCommand("SELECT " + string.Join(", ", outs.Select(a => a.Name)), _db);
                using var rr = c.ExecuteReader();
                rr.Read();
                for (int k = 0; k < outs.Count; k++) vals[k] = rr.IsDBNull(k) ? null : rr.GetValue(k);
            }
            _tds.ReturnStatus(0);
            for (int k = 0; k < outs.Count; k++) _tds.ReturnValue((ushort)outs[k].Ordinal, outs[k].Name, outs[k].Type, vals[k]);
            beforeDone?.Invoke();
            _tds.Done(0xFE, 0, 0);
        }

        /// <summary>EXEC proc @a = 1, @b OUTPUT ... inside a batch: SET of the in/out variables, the CALL, and the copies into the OUTPUT @variables.</summary>
        (string sets, string call, string copies) CallText(List<Node> g)
        {
            int p = 1;
            if (p + 1 < g.Count && g[p].Kind == K.Var && g[p + 1].IsOp("=")) p += 2; // EXEC @rc = proc
            int nameEnd = p;
            while (nameEnd < g.Count && (g[nameEnd].IsName || g[nameEnd].Kind == K.Dot)) nameEnd++;
            var (db, name) = ProcName(TSql.Emit(g.Skip(p).Take(nameEnd - p)).Replace("`", ""));
            if (NoOpProcs.Contains(name)) return (null, "DO 0", null);
            var args = new List<Arg>();
            foreach (var a in TSql.Args(g.Skip(nameEnd).ToList()))
            {
                var x = a.ToList();
                bool isOut = x.Count > 1 && (x[^1].Is("OUTPUT") || x[^1].Is("OUT"));
                if (isOut) x.RemoveAt(x.Count - 1);
                string pn = null;
                if (x.Count > 2 && x[0].Kind == K.Var && x[1].IsOp("=")) { pn = x[0].Text; x = x.Skip(2).ToList(); }
                args.Add(new Arg { Name = pn, Expr = TSql.Emit(TSql.Tr(x)), IsOut = isOut, OutVar = isOut && x.Count == 1 && x[0].Kind == K.Var ? x[0].Text : null });
            }
            var decl = ProcParams(db, name) ?? throw new SqlError(2812, $"Could not find stored procedure '{name}'.");
            var (sets, call, outs, _) = BuildCall(db, name, args, decl);
            var copies = outs.Where(o => o.arg.OutVar != null).Select(o => $"{o.arg.OutVar} = {o.var}").ToList();
            return (sets, call, copies.Count > 0 ? "SET " + string.Join(", ", copies) : null);
        }

        /// <summary>
        /// These procedures succeed without doing anything, while SQL Server changes logins, roles,
        /// ownership or configuration with them.
        /// </summary>
        static readonly HashSet<string> NoOpProcs = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "sp_addrolemember", "sp_addsrvrolemember", "sp_defaultdb", "sp_grantdbaccess", "sp_dboption", "sp_changedbowner", "sp_configure" };

        void ExecStatement(List<Node> g, List<Arg> parms)
        {
            var (sets, call, copies) = CallText(g);
            if (sets != null) { using var c = Command(sets, parms); c.ExecuteNonQuery(); }
            Exec(call, parms);
            if (copies != null) { using var c = Command(copies, parms); c.ExecuteNonQuery(); }
        }

        // ---------- DeriveParameters ----------
        static readonly Dictionary<string, SqlDbType> Managed = new Dictionary<string, SqlDbType>
        {
            ["int"] = SqlDbType.Int, ["integer"] = SqlDbType.Int, ["mediumint"] = SqlDbType.Int, ["bigint"] = SqlDbType.BigInt, ["smallint"] = SqlDbType.SmallInt,
            ["tinyint"] = SqlDbType.TinyInt, ["bit"] = SqlDbType.Bit, ["boolean"] = SqlDbType.Bit, ["decimal"] = SqlDbType.Decimal, ["numeric"] = SqlDbType.Decimal,
            ["double"] = SqlDbType.Float, ["float"] = SqlDbType.Real, ["varchar"] = SqlDbType.NVarChar, ["char"] = SqlDbType.NChar,
            ["text"] = SqlDbType.NVarChar, ["mediumtext"] = SqlDbType.NVarChar, ["longtext"] = SqlDbType.NVarChar, ["tinytext"] = SqlDbType.NVarChar,
            ["datetime"] = SqlDbType.DateTime, ["timestamp"] = SqlDbType.DateTime, ["date"] = SqlDbType.Date, ["time"] = SqlDbType.Time,
            ["blob"] = SqlDbType.VarBinary, ["longblob"] = SqlDbType.VarBinary, ["mediumblob"] = SqlDbType.VarBinary, ["varbinary"] = SqlDbType.VarBinary,
            ["binary"] = SqlDbType.Binary, ["year"] = SqlDbType.Int, ["json"] = SqlDbType.NVarChar, ["enum"] = SqlDbType.NVarChar
        };

        void DeriveParameters(string db, List<Arg> args)
        {
            string name = args.FirstOrDefault(a => a.Name?.Equals("@procedure_name", StringComparison.OrdinalIgnoreCase) == true)?.Value as string;
            var decl = ProcParams(db, TSql.Parse(name ?? "").LastOrDefault()?.Text ?? "") ?? new List<ProcParam>();
            string[] cols = { "PARAMETER_NAME", "PARAMETER_TYPE", "MANAGED_DATA_TYPE", "CHARACTER_MAXIMUM_LENGTH", "NUMERIC_PRECISION", "NUMERIC_SCALE",
                "TYPE_CATALOG_NAME", "TYPE_SCHEMA_NAME", "TYPE_NAME", "XML_CATALOGNAME", "XML_SCHEMANAME", "XML_SCHEMACOLLECTIONNAME", "SS_DATETIME_PRECISION" };
            var s = TdsType.NVarChar(128); var sm = TdsType.Int(2);
            var types = new[] { s, sm, sm, TdsType.Int(4), sm, sm, s, s, s, s, s, s, sm };
            var rows = new List<object[]> { new object[] { "@RETURN_VALUE", (short)4, (short)SqlDbType.Int, null, (short)10, (short)0, null, null, "int", null, null, null, null } };
            foreach (var p in decl.Where(p => !IsReturnValue(p.Name)))
            {
                var t = p.Dtd == "tinyint(1)" || p.Dtd == "bit(1)" ? SqlDbType.Bit : p.Dtd == "char(36)" ? SqlDbType.UniqueIdentifier
                    : Managed.TryGetValue(p.DataType, out var mt) ? mt : SqlDbType.NVarChar;
                short dir = p.Mode == "IN" ? (short)1 : p.Mode == "OUT" ? (short)3 : (short)2;
                int? len = t is SqlDbType.NVarChar or SqlDbType.NChar or SqlDbType.VarBinary or SqlDbType.Binary
                    ? (p.CharMax == null || p.CharMax > 4000 ? -1 : (int)p.CharMax) : null;
                rows.Add(new object[] { "@" + p.Name, dir, (short)t, len, (short?)p.Prec, (short?)p.Scale, null, null, p.DataType, null, null, null,
                    t is SqlDbType.Time or SqlDbType.DateTime2 ? (short)7 : null });
            }
            _tds.ColMetadata(types, cols);
            foreach (var row in rows) _tds.Row(types, row);
            _tds.Done(0xFF, (ushort)(TdsConnection.DoneMore | TdsConnection.DoneCount), rows.Count);
            _tds.ReturnStatus(0);
            _tds.Done(0xFE, 0, 0);
        }
    }
}

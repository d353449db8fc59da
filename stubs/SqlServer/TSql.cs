// Stands in for SQL Server's T-SQL dialect: a tokenizer that turns the suite's inline T-SQL into MariaDB SQL.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>
    /// Turns T-SQL text into MariaDB SQL in three passes. Parse tokenizes the text and nests each
    /// parenthesised run into a group node, named after the word before it unless that word is in
    /// NoCall. Split cuts the node list into statements at GO, semicolons and statement-start
    /// words, keeping a view, procedure, function or trigger body whole to the end of its batch.
    /// Translate rewrites one statement, running Tr on each scope for function calls, TOP and
    /// string concatenation, and Emit prints the nodes back as text. A null from Translate means
    /// the statement produces no MariaDB SQL.
    /// </summary>
    enum K { Word, Ident, Str, Num, Var, SysVar, Op, Comma, Dot, Semi, Group, Raw }

    /// <summary>A token, or a parenthesised group (Text = the function name before it, or null).</summary>
    class Node
    {
        public K Kind;
        public string Text;
        public List<Node> Kids;
        public bool S; // yields a string (for the string + rewrite)
        public Node(K k, string t, bool s = false) { Kind = k; Text = t; S = s; }
        public string U => Text?.ToUpperInvariant();
        public bool Is(string word) => (Kind == K.Word) && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
        public bool IsOp(string op) => Kind == K.Op && Text == op;
        public bool IsName => Kind == K.Word || Kind == K.Ident;
    }

    static class TSql
    {
        static readonly HashSet<string> NoCall = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "IF", "AND", "OR", "NOT", "IN", "ON", "FROM", "JOIN", "WHERE", "AS", "THEN", "ELSE", "WHEN", "SELECT", "CASE", "RETURN",
          "BY", "UNION", "ALL", "LIKE", "IS", "BETWEEN", "SET", "WHILE", "EXISTS", "VALUES", "DISTINCT", "HAVING", "INTO", "TABLE", "PRINT", "EXEC", "EXECUTE", "OUTPUT", "OUT" };
        static readonly HashSet<string> Keywords = new HashSet<string>(NoCall, StringComparer.OrdinalIgnoreCase)
        { "ORDER", "GROUP", "INNER", "LEFT", "RIGHT", "OUTER", "FULL", "CROSS", "TOP", "END", "UPDATE", "DELETE", "INSERT", "DESC", "ASC", "NULL", "LIMIT", "WITH", "OVER" };
        static readonly HashSet<string> StmtStart = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "TRUNCATE", "IF", "ELSE", "BEGIN", "END", "EXEC", "EXECUTE",
          "DECLARE", "SET", "PRINT", "USE", "RETURN", "WHILE", "COMMIT", "ROLLBACK", "RAISERROR", "GRANT", "GO" };

        public static bool IsStatementStart(string w) => StmtStart.Contains(w) || w.Equals("WITH", StringComparison.OrdinalIgnoreCase);

        // ---------- tokenizer ----------
        public static List<Node> Parse(string sql)
        {
            var toks = new List<Node>();
            int i = 0, n = sql.Length;
            while (i < n)
            {
                char c = sql[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && i + 1 < n && sql[i + 1] == '-') { while (i < n && sql[i] != '\n') i++; continue; }
                if (c == '/' && i + 1 < n && sql[i + 1] == '*') { int e = sql.IndexOf("*/", i + 2, StringComparison.Ordinal); i = e < 0 ? n : e + 2; continue; }
                if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && sql[i + 1] == '\''))
                {
                    if (c != '\'') i++;
                    var sb = new StringBuilder(); i++;
                    while (i < n) { if (sql[i] == '\'') { if (i + 1 < n && sql[i + 1] == '\'') { sb.Append('\''); i += 2; continue; } i++; break; } sb.Append(sql[i++]); }
                    toks.Add(new Node(K.Str, sb.ToString(), true)); continue;
                }
                if (c == '[' || c == '"' || c == '`')
                {
                    char close = c == '[' ? ']' : c; var sb = new StringBuilder(); i++;
                    while (i < n) { if (sql[i] == close) { if (i + 1 < n && sql[i + 1] == close) { sb.Append(close); i += 2; continue; } i++; break; } sb.Append(sql[i++]); }
                    toks.Add(new Node(K.Ident, sb.ToString())); continue;
                }
                if (c == '@' || c == '#' || char.IsLetter(c) || c == '_')
                {
                    int s = i; i++;
                    if (c == '@' && i < n && sql[i] == '@') i++;
                    if (c == '#' && i < n && sql[i] == '#') i++;
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '$' || sql[i] == '#' || sql[i] == '@')) i++;
                    string w = sql.Substring(s, i - s);
                    toks.Add(c == '@' ? new Node(w.StartsWith("@@") ? K.SysVar : K.Var, w) : c == '#' ? new Node(K.Ident, w) : new Node(K.Word, w));
                    continue;
                }
                if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(sql[i + 1])))
                {
                    int s = i;
                    if (c == '0' && i + 1 < n && (sql[i + 1] == 'x' || sql[i + 1] == 'X')) { i += 2; while (i < n && Uri.IsHexDigit(sql[i])) i++; }
                    else
                    {
                        while (i < n && (char.IsDigit(sql[i]) || sql[i] == '.')) i++;
                        if (i < n && (sql[i] == 'e' || sql[i] == 'E') && i + 1 < n && (char.IsDigit(sql[i + 1]) || sql[i + 1] == '-' || sql[i + 1] == '+')) { i += 2; while (i < n && char.IsDigit(sql[i])) i++; }
                    }
                    toks.Add(new Node(K.Num, sql.Substring(s, i - s))); continue;
                }
                if (c == ',') { toks.Add(new Node(K.Comma, ",")); i++; continue; }
                if (c == '.') { toks.Add(new Node(K.Dot, ".")); i++; continue; }
                if (c == ';') { toks.Add(new Node(K.Semi, ";")); i++; continue; }
                if (i + 1 < n && (sql.Substring(i, 2) is "<=" or ">=" or "<>" or "!=" or "!<" or "!>" or "+=" or "-=")) { toks.Add(new Node(K.Op, sql.Substring(i, 2))); i += 2; continue; }
                toks.Add(new Node(K.Op, c.ToString())); i++;
            }
            int p = 0;
            return Build(toks, ref p);
        }

        static List<Node> Build(List<Node> toks, ref int p)
        {
            var o = new List<Node>();
            while (p < toks.Count)
            {
                var t = toks[p++];
                if (t.IsOp(")")) break;
                if (t.IsOp("("))
                {
                    string name = null;
                    if (o.Count > 0 && o[^1].Kind == K.Word && !NoCall.Contains(o[^1].Text)) { name = o[^1].Text; o.RemoveAt(o.Count - 1); }
                    var g = new Node(K.Group, name) { Kids = Build(toks, ref p) };
                    o.Add(g); continue;
                }
                o.Add(t);
            }
            return o;
        }

        // ---------- statement split ----------
        public static List<List<Node>> Split(List<Node> xs)
        {
            var res = new List<List<Node>>();
            var cur = new List<Node>();
            int caseDepth = 0;
            void Flush() { if (cur.Count > 0) res.Add(cur); cur = new List<Node>(); }
            for (int i = 0; i < xs.Count; i++)
            {
                var x = xs[i];
                if (x.Is("GO")) { Flush(); continue; }
                if (cur.Count > 0 && IsBody(cur)) { cur.Add(x); continue; } // a view/procedure body runs to the end of the batch
                if (x.Kind == K.Semi) { Flush(); continue; }
                if (x.Is("CASE")) caseDepth++;
                if (x.Kind == K.Word && StmtStart.Contains(x.Text) && !(x.Is("END") || x.Is("ELSE")) || (x.Is("END") || x.Is("ELSE")) && caseDepth == 0)
                {
                    if (!Continues(cur, x, i > 0 ? xs[i - 1] : null)) Flush();
                    if (x.Is("BEGIN") || x.Is("END") || x.Is("ELSE"))
                    {
                        cur.Add(x);
                        if (i + 1 < xs.Count && (xs[i + 1].Is("TRAN") || xs[i + 1].Is("TRANSACTION") || xs[i + 1].Is("TRY") || xs[i + 1].Is("CATCH")))
                        { cur.Add(xs[++i]); if (cur[0].Is("BEGIN") && cur[1].U.StartsWith("TRAN") && i + 1 < xs.Count && xs[i + 1].Kind == K.Word && !StmtStart.Contains(xs[i + 1].Text)) cur.Add(xs[++i]); }
                        Flush(); continue;
                    }
                }
                else if (x.Is("END") && caseDepth > 0) caseDepth--;
                cur.Add(x);
            }
            Flush();
            return res;
        }

        static bool IsBody(List<Node> cur) =>
            (cur[0].Is("CREATE") || cur[0].Is("ALTER")) && cur.Count > 1 && (cur[1].U is "VIEW" or "PROC" or "PROCEDURE" or "FUNCTION" or "TRIGGER");

        /// <summary>True when a statement-start word belongs to the statement being collected.</summary>
        static bool Continues(List<Node> cur, Node x, Node prev)
        {
            if (cur.Count == 0) return false;
            string first = cur[0].U, w = x.U, pw = prev?.Kind == K.Word ? prev.U : "";
            if (first == "IF" || first == "WHILE") return false;
            if (first == "WITH") return w is "SELECT" or "INSERT" or "UPDATE" or "DELETE"; // a CTE's statement
            switch (w)
            {
                case "SELECT":
                    if (pw is "UNION" or "ALL" or "EXCEPT" or "INTERSECT" or "AS") return true;
                    return first == "INSERT" && !cur.Any(n => n.Is("SELECT") || n.Is("VALUES"));
                case "SET": return first == "UPDATE" && !cur.Any(n => n.Is("SET")) || pw is "DELETE" or "UPDATE";
                case "INSERT": case "UPDATE": case "DELETE": return pw is "ON" or "FOR" or "AFTER" or "OF";
                case "DROP": return first == "ALTER";
                case "EXEC": case "EXECUTE": return first == "INSERT" && cur.Count > 1;
            }
            return false;
        }

        // ---------- emitting ----------
        public static string Emit(IEnumerable<Node> xs)
        {
            var sb = new StringBuilder();
            Node prev = null;
            foreach (var x in xs)
            {
                if (prev != null && prev.Kind != K.Dot && x.Kind != K.Comma && x.Kind != K.Dot && x.Kind != K.Semi) sb.Append(' ');
                sb.Append(Emit(x));
                prev = x;
            }
            return sb.ToString();
        }

        public static string Emit(Node x) => x.Kind switch
        {
            K.Ident => "`" + x.Text.Replace("`", "``") + "`",
            K.Str => "'" + x.Text.Replace("\\", "\\\\").Replace("'", "''") + "'",
            K.Group => (x.Text ?? "") + "(" + Emit(x.Kids) + ")",
            _ => x.Text
        };

        static Node Raw(string s, bool str = false) => new Node(K.Raw, s, str);
        static Node Call(string name, List<Node> kids, bool str = false) => new Node(K.Group, name, str) { Kids = kids };

        public static List<List<Node>> Args(List<Node> kids)
        {
            var r = new List<List<Node>> { new List<Node>() };
            foreach (var k in kids) { if (k.Kind == K.Comma) r.Add(new List<Node>()); else r[^1].Add(k); }
            if (r.Count == 1 && r[0].Count == 0) r.Clear();
            return r;
        }

        static List<Node> Join(IEnumerable<List<Node>> args)
        {
            var o = new List<Node>();
            foreach (var a in args) { if (o.Count > 0) o.Add(new Node(K.Comma, ",")); o.AddRange(a); }
            return o;
        }

        // ---------- expression translation ----------
        static readonly Dictionary<string, string> Units = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            ["year"] = "YEAR", ["yy"] = "YEAR", ["yyyy"] = "YEAR", ["quarter"] = "QUARTER", ["qq"] = "QUARTER", ["q"] = "QUARTER",
            ["month"] = "MONTH", ["mm"] = "MONTH", ["m"] = "MONTH", ["dayofyear"] = "DAYOFYEAR", ["dy"] = "DAYOFYEAR", ["y"] = "DAYOFYEAR",
            ["day"] = "DAY", ["dd"] = "DAY", ["d"] = "DAY", ["week"] = "WEEK", ["wk"] = "WEEK", ["ww"] = "WEEK",
            ["weekday"] = "WEEKDAY", ["dw"] = "WEEKDAY", ["w"] = "WEEKDAY", ["hour"] = "HOUR", ["hh"] = "HOUR",
            ["minute"] = "MINUTE", ["mi"] = "MINUTE", ["n"] = "MINUTE", ["second"] = "SECOND", ["ss"] = "SECOND", ["s"] = "SECOND",
            ["millisecond"] = "MS", ["ms"] = "MS"
        };

        static readonly Dictionary<int, string> Styles = new Dictionary<int, string>
        {
            [1] = "%m/%d/%y", [101] = "%m/%d/%Y", [3] = "%d/%m/%y", [103] = "%d/%m/%Y", [4] = "%d.%m.%y", [104] = "%d.%m.%Y",
            [5] = "%d-%m-%y", [105] = "%d-%m-%Y", [6] = "%d %b %y", [106] = "%d %b %Y", [8] = "%H:%i:%s", [108] = "%H:%i:%s",
            [10] = "%m-%d-%y", [110] = "%m-%d-%Y", [11] = "%y/%m/%d", [111] = "%Y/%m/%d", [12] = "%y%m%d", [112] = "%Y%m%d",
            [20] = "%Y-%m-%d %H:%i:%s", [120] = "%Y-%m-%d %H:%i:%s", [21] = "%Y-%m-%d %H:%i:%s.%f", [121] = "%Y-%m-%d %H:%i:%s.%f",
            [23] = "%Y-%m-%d", [126] = "%Y-%m-%dT%H:%i:%s", [127] = "%Y-%m-%dT%H:%i:%s", [0] = "%b %e %Y %l:%i%p", [100] = "%b %e %Y %l:%i%p"
        };

        static readonly HashSet<string> StringFns = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "CONCAT", "LEFT", "RIGHT", "SUBSTRING", "LTRIM", "RTRIM", "TRIM", "UPPER", "LOWER", "REPLACE", "DATE_FORMAT", "MONTHNAME", "DAYNAME",
          "REPEAT", "SPACE", "REVERSE", "FORMAT", "UUID", "STUFF", "QUOTENAME" };

        static bool IsCharType(string t) => t is "CHAR" or "NCHAR" or "VARCHAR" or "NVARCHAR" or "TEXT" or "NTEXT" or "SYSNAME";

        /// <summary>Translates a list of nodes (one scope: a statement or the inside of a parenthesis).</summary>
        public static List<Node> Tr(List<Node> xs)
        {
            var o = new List<Node>();
            for (int i = 0; i < xs.Count; i++)
            {
                var x = xs[i];
                if (x.IsName && x.Text.Equals("dbo", StringComparison.OrdinalIgnoreCase) && i + 1 < xs.Count && xs[i + 1].Kind == K.Dot) { i++; continue; }
                if (x.Kind == K.Dot && o.Count > 0 && o[^1].Kind == K.Dot) continue;
                if (x.Is("tempdb") && i + 2 < xs.Count && xs[i + 1].Kind == K.Dot) { i++; while (i + 1 < xs.Count && xs[i + 1].Kind == K.Dot) i++; continue; }
                // Table hints such as NOLOCK are dropped, so reads keep MariaDB's normal
                // isolation. In SQL Server, NOLOCK reads uncommitted rows.
                if (x.Kind == K.Group && x.U == "WITH" && x.Kids.All(k => k.Kind == K.Comma || k.Kind == K.Word && k.U is "NOLOCK" or "READUNCOMMITTED" or "ROWLOCK" or "UPDLOCK" or "HOLDLOCK" or "READPAST" or "TABLOCK" or "TABLOCKX" or "PAGLOCK" or "NOWAIT"))
                    continue;
                // a table-valued function in FROM/JOIN is a view of that name here: FROM fn(args) -> FROM fn
                if (x.Kind == K.Group && x.Text != null && o.Count > 0 && (o[^1].Is("FROM") || o[^1].Is("JOIN"))) { o.Add(new Node(K.Word, x.Text)); continue; }
                if (x.Kind == K.Group) { o.AddRange(TrCall(x)); continue; }
                // a column named as a word MariaDB reserves and T-SQL does not
                if (x.Kind == K.Word && x.Is("SHOW")) { o.Add(new Node(K.Ident, x.Text)); continue; }
                if (x.Kind == K.SysVar)
                {
                    // @@ERROR and @@TRANCOUNT become the constant 0 here. SQL Server reports the
                    // last statement's error number and the number of open transactions.
                    string v = x.U switch
                    {
                        "@@IDENTITY" => "LAST_INSERT_ID()", "@@ROWCOUNT" => "ROW_COUNT()", "@@ERROR" => "0", "@@TRANCOUNT" => "0",
                        "@@SPID" => "CONNECTION_ID()", "@@SERVERNAME" => "@@hostname", _ => x.Text
                    };
                    o.Add(Raw(v)); continue;
                }
                if (x.Kind == K.Word && x.U is "NOLOCK") continue;
                if (x.Is("CURRENT_TIMESTAMP")) { o.Add(Raw("NOW(3)")); continue; }
                // an alias may be a word MariaDB reserves (dec, key, rows...): quote it
                if (x.Kind == K.Word && o.Count > 0 && o[^1].Is("AS") && !StmtStart.Contains(x.Text) && !x.Is("WITH")) { o.Add(new Node(K.Ident, x.Text)); continue; }
                o.Add(x);
            }
            Top(o);
            Concat(o);
            return o;
        }

        static List<Node> TrCall(Node g)
        {
            string u = g.U;
            if (u == "CONVERT" || u == "TRY_CONVERT")
            {
                var a = Args(g.Kids);
                var expr = Tr(a[1]);
                var (tn, targs) = TypeOf(a[0]);
                int style = a.Count > 2 && a[2].Count == 1 && a[2][0].Kind == K.Num ? int.Parse(a[2][0].Text) : -1;
                if (IsCharType(tn) && Styles.TryGetValue(style, out var f1) && !expr.Any(n => n.Kind == K.Str))
                    return new List<Node> { Call("DATE_FORMAT", Join(new[] { expr, new List<Node> { new Node(K.Str, f1, true) } }), true) };
                if (tn is "DATETIME" or "SMALLDATETIME" or "DATE" or "DATETIME2" && Styles.TryGetValue(style, out var f2) && !f2.StartsWith("%Y") && !f2.StartsWith("%b"))
                    return new List<Node> { Call("STR_TO_DATE", Join(new[] { expr, new List<Node> { new Node(K.Str, f2, true) } })) };
                return new List<Node> { CastTo(expr, tn, targs) };
            }
            if (u == "CAST" || u == "TRY_CAST")
            {
                int asAt = g.Kids.FindLastIndex(k => k.Is("AS"));
                var (tn, targs) = TypeOf(g.Kids.Skip(asAt + 1).ToList());
                return new List<Node> { CastTo(Tr(g.Kids.Take(asAt).ToList()), tn, targs) };
            }
            var args = Args(g.Kids);
            if (u is "DATEADD" or "DATEDIFF" or "DATEPART" or "DATENAME" && args.Count >= 2 && args[0].Count == 1 && args[0][0].Text != null && Units.TryGetValue(args[0][0].Text, out var unit))
            {
                var e = args.Skip(1).Select(a => Emit(Tr(a))).ToList();
                if (u == "DATEADD")
                    return new List<Node> { Raw(unit == "MS" ? $"DATE_ADD({e[1]}, INTERVAL ({e[0]})*1000 MICROSECOND)"
                        : $"DATE_ADD({e[1]}, INTERVAL ({e[0]}) {(unit is "DAYOFYEAR" or "WEEKDAY" ? "DAY" : unit)})") };
                if (u == "DATEDIFF")
                {
                    string a0 = e[0], b = e[1];
                    string r = unit switch
                    {
                        "YEAR" => $"(YEAR({b}) - YEAR({a0}))",
                        "QUARTER" => $"((YEAR({b})*4+QUARTER({b})) - (YEAR({a0})*4+QUARTER({a0})))",
                        "MONTH" => $"PERIOD_DIFF(DATE_FORMAT({b},'%Y%m'), DATE_FORMAT({a0},'%Y%m'))",
                        "WEEK" => $"(((TO_DAYS({b}) - DAYOFWEEK({b})) - (TO_DAYS({a0}) - DAYOFWEEK({a0}))) DIV 7)",
                        "HOUR" => $"TIMESTAMPDIFF(HOUR, DATE_FORMAT({a0},'%Y-%m-%d %H:00:00'), DATE_FORMAT({b},'%Y-%m-%d %H:00:00'))",
                        "MINUTE" => $"TIMESTAMPDIFF(MINUTE, DATE_FORMAT({a0},'%Y-%m-%d %H:%i:00'), DATE_FORMAT({b},'%Y-%m-%d %H:%i:00'))",
                        "SECOND" => $"TIMESTAMPDIFF(SECOND, DATE_FORMAT({a0},'%Y-%m-%d %H:%i:%s'), DATE_FORMAT({b},'%Y-%m-%d %H:%i:%s'))",
                        "MS" => $"(TIMESTAMPDIFF(MICROSECOND, {a0}, {b}) DIV 1000)",
                        _ => $"DATEDIFF({b}, {a0})"
                    };
                    return new List<Node> { Raw(r) };
                }
                string d = e[0];
                if (u == "DATENAME" && unit is "MONTH" or "WEEKDAY")
                    return new List<Node> { Raw(unit == "MONTH" ? $"MONTHNAME({d})" : $"DAYNAME({d})", true) };
                string p = unit switch
                {
                    "WEEK" => $"(FLOOR((DAYOFYEAR({d}) + DAYOFWEEK(MAKEDATE(YEAR({d}),1)) - 2) / 7) + 1)",
                    "WEEKDAY" => $"DAYOFWEEK({d})",
                    "MS" => $"FLOOR(MICROSECOND({d})/1000)",
                    _ => $"{unit}({d})"
                };
                return new List<Node> { u == "DATENAME" ? Raw($"CAST({p} AS CHAR)", true) : Raw(p) };
            }
            var kids = Join(args.Select(Tr));
            switch (u)
            {
                case "ISNULL": return new List<Node> { Call("IFNULL", kids, args.Any(a => a.Any(n => n.S))) };
                case "GETDATE": return new List<Node> { Raw("NOW(3)") };
                case "DB_NAME": return new List<Node> { Raw("DATABASE()", true) };
                case "SUSER_SNAME": case "SUSER_NAME": case "USER_NAME": return new List<Node> { Raw("SUBSTRING_INDEX(USER(), '@', 1)", true) };
                case "GETUTCDATE": return new List<Node> { Raw("UTC_TIMESTAMP(3)") };
                case "SYSDATETIME": return new List<Node> { Raw("NOW(6)") };
                case "NEWID": return new List<Node> { Raw("UUID()", true) };
                // IDENT_CURRENT's table argument is ignored here: it gives this connection's last
                // insert id. SQL Server returns the last identity generated for the named table in
                // any session.
                case "SCOPE_IDENTITY": case "IDENT_CURRENT": return new List<Node> { Raw("LAST_INSERT_ID()") };
                case "LEN": return new List<Node> { Call("CHAR_LENGTH", new List<Node> { Call("RTRIM", kids) }) };
                case "DATALENGTH": return new List<Node> { Call("OCTET_LENGTH", kids) };
                case "CHARINDEX": return new List<Node> { Call("LOCATE", kids) };
                case "REPLICATE": return new List<Node> { Call("REPEAT", kids, true) };
                case "IIF": return new List<Node> { Call("IF", kids) };
                case "COUNT_BIG": return new List<Node> { Call("COUNT", kids) };
                case "CHAR": case "NCHAR": return new List<Node> { Call("CHAR", kids.Append(Raw("USING utf8mb4")).ToList(), true) };
                case "TOP": return new List<Node> { Call("TOP", kids) };
            }
            bool s = g.Text != null && StringFns.Contains(g.Text) || (u is "COALESCE" or "IFNULL" or null) && kids.Any(n => n.S) && (g.Text != null || kids.Count == 1);
            return new List<Node> { Call(g.Text, kids, s) };
        }

        static (string, List<Node>) TypeOf(List<Node> t)
        {
            if (t.Count == 0) return ("", new List<Node>());
            var n = t[0];
            return n.Kind == K.Group ? (n.U, n.Kids) : (n.U, t.Count > 1 && t[1].Kind == K.Group ? t[1].Kids : new List<Node>());
        }

        static Node CastTo(List<Node> expr, string t, List<Node> targs)
        {
            string len = targs.Count == 1 && targs[0].Kind == K.Num ? targs[0].Text : null;
            string m = t switch
            {
                "INT" or "INTEGER" or "BIGINT" or "SMALLINT" or "TINYINT" or "BIT" => "SIGNED",
                "DECIMAL" or "NUMERIC" => targs.Count > 0 ? "DECIMAL(" + Emit(targs) + ")" : "DECIMAL(18,0)",
                "MONEY" or "SMALLMONEY" => "DECIMAL(19,4)",
                "FLOAT" or "REAL" => "DOUBLE",
                "DATETIME" or "SMALLDATETIME" or "DATETIME2" or "DATETIMEOFFSET" => "DATETIME(3)",
                "DATE" => "DATE",
                "TIME" => "TIME",
                "UNIQUEIDENTIFIER" => "CHAR(36)",
                "VARBINARY" or "BINARY" or "IMAGE" => "BINARY",
                _ when IsCharType(t) => len != null ? $"CHAR({len})" : "CHAR",
                _ => t
            };
            return Raw($"CAST({Emit(expr)} AS {m})", IsCharType(t));
        }

        /// <summary>SELECT TOP n / UPDATE TOP (n) / DELETE TOP (n) → LIMIT n at the end of the scope.</summary>
        static void Top(List<Node> o)
        {
            for (int i = 0; i < o.Count; i++)
            {
                if (!(o[i].Is("SELECT") || o[i].Is("UPDATE") || o[i].Is("DELETE"))) continue;
                int j = i + 1;
                if (j < o.Count && (o[j].Is("DISTINCT") || o[j].Is("ALL"))) j++;
                if (j >= o.Count) return;
                string lim = null;
                if (o[j].Is("TOP") && j + 1 < o.Count && (o[j + 1].Kind == K.Num || o[j + 1].Kind == K.Var || o[j + 1].Kind == K.Group)) { lim = Emit(o[j + 1]); o.RemoveRange(j, 2); }
                else if (o[j].Kind == K.Group && o[j].U == "TOP") { lim = Emit(o[j].Kids); o.RemoveAt(j); }
                if (lim == null) return;
                // TOP n PERCENT becomes LIMIT n rows, and WITH TIES is dropped. SQL Server returns
                // n percent of the rows and keeps the rows tied with the last one.
                if (j < o.Count && o[j].Is("PERCENT")) o.RemoveAt(j);
                if (j + 1 < o.Count && o[j].Is("WITH") && o[j + 1].Is("TIES")) o.RemoveRange(j, 2);
                o.Add(Raw("LIMIT " + lim));
                return;
            }
        }

        // ---------- string + → CONCAT ----------
        static int Primary(List<Node> o, int i)
        {
            if (i >= o.Count) return -1;
            var x = o[i];
            if (x.Kind == K.Word && x.Is("CASE"))
            {
                int d = 0;
                for (int j = i; j < o.Count; j++) { if (o[j].Is("CASE")) d++; else if (o[j].Is("END") && --d == 0) return j + 1; }
                return -1;
            }
            if (x.Kind == K.Word && Keywords.Contains(x.Text) && !x.Is("NULL")) return -1;
            if (x.Kind is K.Word or K.Ident)
            {
                int j = i + 1;
                while (j + 1 < o.Count && o[j].Kind == K.Dot && o[j + 1].Kind is K.Word or K.Ident) j += 2;
                return j;
            }
            if (x.Kind is K.Str or K.Num or K.Var or K.SysVar or K.Group or K.Raw) return i + 1;
            return -1;
        }

        static int Operand(List<Node> o, int i)
        {
            int e = Primary(o, i);
            while (e > 0 && e + 1 < o.Count && o[e].Kind == K.Op && o[e].Text is "*" or "/" or "%" && Primary(o, e + 1) > 0) e = Primary(o, e + 1);
            return e;
        }

        static void Concat(List<Node> o)
        {
            for (int i = 0; i < o.Count; i++)
            {
                if (i > 0 && o[i - 1].Kind == K.Op && o[i - 1].Text is "-" or "*" or "/" or "%") continue;
                var ends = new List<int>();
                int s = i, e = Operand(o, i);
                while (e > 0 && e < o.Count && o[e].IsOp("+"))
                {
                    ends.Add(e);
                    int e2 = Operand(o, e + 1);
                    if (e2 < 0) break;
                    e = e2;
                }
                if (ends.Count == 0 || Operand(o, ends[^1] + 1) < 0) continue;
                var parts = new List<List<Node>>();
                int st = s;
                foreach (var pe in ends) { parts.Add(o.GetRange(st, pe - st)); st = pe + 1; }
                parts.Add(o.GetRange(st, e - st));
                foreach (var part in parts) Concat(part);
                if (!parts.Any(p => p.Any(n => n.S))) { i = e - 1; continue; }
                var c = Call("CONCAT", Join(parts), true);
                o.RemoveRange(s, e - s);
                o.Insert(s, c);
            }
        }

        // ---------- statements ----------
        static string DdlType(List<Node> t)
        {
            var (tn, targs) = TypeOf(t);
            string a = Emit(targs), len = targs.Count == 1 && targs[0].Kind == K.Num ? targs[0].Text : null;
            bool max = targs.Count == 1 && targs[0].Is("MAX");
            // ROWVERSION and TIMESTAMP map to a plain BINARY(8). Unlike in SQL Server, the server
            // does not fill in or change that column on insert or update.
            return tn switch
            {
                "NVARCHAR" or "VARCHAR" => max ? "LONGTEXT" : len != null && int.Parse(len) > 2000 ? "TEXT" : $"VARCHAR({len ?? "1"})",
                "NCHAR" or "CHAR" => $"CHAR({len ?? "1"})",
                "NTEXT" or "TEXT" or "XML" or "SQL_VARIANT" => "LONGTEXT",
                "SYSNAME" => "VARCHAR(128)",
                "TINYINT" => "TINYINT UNSIGNED",
                "BIT" => "TINYINT(1)",
                "DECIMAL" or "NUMERIC" => targs.Count > 0 ? $"DECIMAL({a})" : "DECIMAL(18,0)",
                "MONEY" => "DECIMAL(19,4)", "SMALLMONEY" => "DECIMAL(10,4)",
                "FLOAT" => "DOUBLE", "REAL" => "FLOAT",
                "DATETIME" => "DATETIME(3)", "SMALLDATETIME" => "DATETIME", "DATETIME2" or "DATETIMEOFFSET" => "DATETIME(6)", "TIME" => "TIME(6)",
                "UNIQUEIDENTIFIER" => "CHAR(36)",
                "IMAGE" => "LONGBLOB",
                "VARBINARY" => max ? "LONGBLOB" : $"VARBINARY({len ?? "1"})",
                "BINARY" => $"BINARY({len ?? "1"})",
                "TIMESTAMP" or "ROWVERSION" => "BINARY(8)",
                _ => tn + (targs.Count > 0 ? "(" + a + ")" : "")
            };
        }

        static string ColumnDefs(List<Node> kids)
        {
            var items = new List<string>();
            foreach (var it in Args(kids))
            {
                if (it.Count == 0) continue;
                var rest = it.Where(n => !(n.Kind == K.Word && n.U is "CLUSTERED" or "NONCLUSTERED" or "ROWGUIDCOL")).ToList();
                if (it[0].Kind == K.Word && it[0].U is "CONSTRAINT" or "PRIMARY" or "UNIQUE" or "FOREIGN" or "CHECK" or "INDEX")
                { items.Add(Emit(Tr(rest))); continue; }
                int tlen = it.Count > 2 && it[2].Kind == K.Group && it[2].Text == null && it[1].Kind != K.Group ? 2 : 1;
                var tail = rest.Skip(1 + tlen).ToList();
                for (int j = 0; j < tail.Count; j++)
                {
                    // IDENTITY(seed, increment) loses its arguments here, so numbering follows
                    // MariaDB's auto-increment settings instead of the given seed and step.
                    if (tail[j].Kind == K.Group && tail[j].U == "IDENTITY" || tail[j].Is("IDENTITY")) tail[j] = Raw("AUTO_INCREMENT UNIQUE");
                    if (tail[j].Is("COLLATE") && j + 1 < tail.Count) { tail.RemoveRange(j, 2); j--; continue; }
                    // a bit column's Default 'True' / 'False' is 1 / 0
                    if (tail[j].Is("DEFAULT") && j + 1 < tail.Count && tail[j + 1].Kind == K.Str && tail[j + 1].Text.ToUpperInvariant() is "TRUE" or "FALSE")
                        tail[j + 1] = Raw(tail[j + 1].Text.ToUpperInvariant() == "TRUE" ? "1" : "0");
                }
                items.Add(Emit(new[] { it[0] }) + " " + DdlType(it.Skip(1).Take(tlen).ToList()) + " " + Emit(Tr(tail)));
            }
            return "(" + string.Join(", ", items) + ")";
        }

        /// <summary>One plain statement in MariaDB SQL, or null when it has nothing to do there (session SET options).</summary>
        public static string Translate(List<Node> st)
        {
            var f = st[0];
            string w = f.Kind == K.Word ? f.U : "";
            if (w == "SET" && st.Count > 1 && st[1].Kind != K.Var) return null;
            if (w == "DECLARE")
            {
                var sets = new List<string>();
                foreach (var a in Args(st.Skip(1).ToList()))
                {
                    if (a.Count == 0 || a[0].Kind != K.Var || a.Any(n => n.Is("TABLE") || n.Is("CURSOR"))) continue;
                    int eq = a.FindIndex(n => n.IsOp("="));
                    sets.Add(a[0].Text + " = " + (eq > 0 ? Emit(Tr(a.Skip(eq + 1).ToList())) : "NULL"));
                }
                return sets.Count == 0 ? null : "SET " + string.Join(", ", sets);
            }
            // BEGIN TRY, BEGIN CATCH and their END produce no statement, so no error handling is
            // set up. In SQL Server, the statements after BEGIN CATCH run only when the TRY block
            // fails.
            if (w == "BEGIN" && st.Count > 1) return st[1].U.StartsWith("TRAN") ? "START TRANSACTION" : null; // BEGIN TRY / CATCH
            if (w == "END" && st.Count > 1) return null;
            if (w is "COMMIT" or "ROLLBACK") return w;
            // RETURN produces no statement here. In SQL Server, it ends the batch or procedure at
            // that point.
            if (w == "RETURN") return null;
            // server administration from installer scripts: logins are MariaDB users; database options have no counterpart
            if (w == "ALTER" && st.Count > 1 && st[1].Is("DATABASE")) return null;
            if (w == "CREATE" && st.Count > 3 && st[1].Is("USER") && st.Any(n => n.Is("LOGIN"))) return null;
            if (w == "CREATE" && st.Count > 2 && st[1].Is("LOGIN"))
            {
                int pw = st.FindIndex(n => n.Is("PASSWORD"));
                string user = st[2].Text.Replace("'", "''"), pass = pw > 0 && pw + 2 < st.Count ? st[pw + 2].Text.Replace("\\", "\\\\").Replace("'", "''") : "";
                // Each login becomes a localhost user granted all privileges on every database,
                // and its options other than the password are ignored. SQL Server's CREATE LOGIN
                // grants no database access by itself.
                return $"BEGIN NOT ATOMIC CREATE USER IF NOT EXISTS '{user}'@'localhost' IDENTIFIED BY '{pass}'; GRANT ALL PRIVILEGES ON *.* TO '{user}'@'localhost'; END";
            }
            if (w == "RAISERROR")
            {
                // Severity, state and substitution arguments are ignored, so every RAISERROR
                // signals an error with its first argument as the literal message. In SQL Server,
                // severity 10 or less only returns a message, and %s or %d placeholders are filled
                // in.
                var a = st.Count > 1 && st[1].Kind == K.Group ? Args(st[1].Kids) : Args(st.Skip(1).ToList());
                return "SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = " + (a.Count > 0 ? Emit(Tr(a[0])) : "'error'");
            }
            if (w == "CREATE" && st.Count > 2 && st[1].Is("TABLE"))
            {
                int g = st.FindIndex(n => n.Kind == K.Group);
                var nameNodes = st.Skip(2).Take(g - 2).ToList();
                var grp = st[g];
                if (grp.Text != null) nameNodes.Add(new Node(K.Word, grp.Text));
                var name = Emit(Tr(nameNodes));
                bool temp = name.StartsWith("`#");
                return (temp ? "CREATE TEMPORARY TABLE " : "CREATE TABLE ") + name + " " + ColumnDefs(grp.Kids);
            }
            if (w == "ALTER" && st.Count > 3 && st[1].Is("TABLE"))
            {
                int add = st.FindIndex(n => n.Is("ADD"));
                if (add > 0 && add + 2 < st.Count && st[add + 1].IsName && !(st[add + 1].Kind == K.Word && st[add + 1].U is "CONSTRAINT" or "PRIMARY" or "FOREIGN" or "UNIQUE" or "INDEX"))
                    return Emit(Tr(st.Take(add + 1).ToList())) + " " + ColumnDefs(st.Skip(add + 1).ToList()).Trim('(', ')');
            }
            if (w == "SELECT")
            {
                int into = st.FindIndex(n => n.Is("INTO"));
                if (into > 0 && into + 1 < st.Count)
                {
                    var target = Emit(Tr(new List<Node> { st[into + 1] }));
                    var rest = st.Take(into).Concat(st.Skip(into + 2)).ToList();
                    return (target.StartsWith("`#") ? "CREATE TEMPORARY TABLE " : "CREATE TABLE ") + target + " AS " + Emit(Tr(rest));
                }
            }
            // INSERT ... OUTPUT INSERTED.col VALUES (...): MariaDB hands the inserted row's column back with RETURNING
            int output = w == "INSERT" ? st.FindIndex(n => n.Is("OUTPUT")) : -1;
            if (output > 0 && output + 3 < st.Count && st[output + 1].Is("INSERTED") && st[output + 2].Kind == K.Dot)
                return Emit(Tr(st.Take(output).Concat(st.Skip(output + 4)).ToList())) + " RETURNING " + Emit(Tr(new List<Node> { st[output + 3] }));
            // T-SQL CTEs may recurse without saying so
            if (w == "WITH" && st.Count > 1 && !st[1].Is("RECURSIVE")) st = st.Take(1).Append(new Node(K.Word, "RECURSIVE")).Concat(st.Skip(1)).ToList();
            var o = Tr(st);
            // the "ON [PRIMARY]" filegroup clause of table DDL has no meaning here
            if (o.Count >= 2 && o[^1].Kind == K.Ident && o[^1].Text.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase) && o[^2].Is("ON")) o.RemoveRange(o.Count - 2, 2);
            return Emit(o);
        }

        public static bool Mentions(List<Node> xs, params string[] words) =>
            xs.Any(n => n.Kind == K.Group ? (n.Text != null && words.Contains(n.U)) || Mentions(n.Kids, words) : n.Kind is K.Word or K.Ident && words.Contains(n.U));
    }
}

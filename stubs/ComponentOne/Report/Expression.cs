// Stand-in for ComponentOne C1Report (C1.C1Report): evaluates a calculated field's VBScript-style expression
// ("text" & [Column], IIf, IsNull, Format, Sum/Count/Avg/Min/Max, Page/Pages, Date/Now) against a record.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using Microsoft.VisualBasic;

namespace C1.C1Report
{
    /// <summary>What an expression can see: the current record, the rows of its group, the page numbers and the report's fields.</summary>
    internal class EvalContext
    {
        public DataRow Row;
        public IList<DataRow> ScopeRows;
        public int Page, Pages;
        public C1Report Report;
        public int Depth;
    }

    internal class Expression
    {
        readonly string src; int pos; readonly EvalContext ctx;
        Expression(string text, EvalContext c) { src = text ?? ""; ctx = c; }

        public static object Evaluate(string text, EvalContext c)
        {
            var e = new Expression(text, c);
            var v = e.ParseOr();
            e.SkipWs();
            if (e.pos < e.src.Length) throw new FormatException("Unexpected '" + e.src.Substring(e.pos) + "' in expression: " + text);
            return v;
        }

        void SkipWs() { while (pos < src.Length && (char.IsWhiteSpace(src[pos]) || src[pos] == '_' && pos + 1 < src.Length && char.IsWhiteSpace(src[pos + 1]))) pos++; }
        bool Peek(string s)
        {
            SkipWs();
            if (string.Compare(src, pos, s, 0, s.Length, StringComparison.OrdinalIgnoreCase) != 0) return false;
            if (char.IsLetter(s[0]) && pos + s.Length < src.Length && (char.IsLetterOrDigit(src[pos + s.Length]) || src[pos + s.Length] == '_')) return false;
            return true;
        }
        bool Accept(string s) { if (!Peek(s)) return false; pos += s.Length; return true; }
        void Expect(string s) { if (!Accept(s)) throw new FormatException("'" + s + "' expected in expression: " + src); }

        object ParseOr()
        {
            var a = ParseAnd();
            while (Accept("Or")) { var b = ParseAnd(); a = Truth(a) || Truth(b); }
            return a;
        }
        object ParseAnd()
        {
            var a = ParseNot();
            while (Accept("And")) { var b = ParseNot(); a = Truth(a) && Truth(b); }
            return a;
        }
        object ParseNot() { if (Accept("Not")) return !Truth(ParseNot()); return ParseCompare(); }
        object ParseCompare()
        {
            var a = ParseConcat();
            foreach (var op in new[] { "<>", "<=", ">=", "=", "<", ">" })
            {
                if (!Accept(op)) continue;
                var b = ParseConcat();
                if (IsNull(a) || IsNull(b)) return false;
                int k = Compare(a, b);
                switch (op)
                {
                    case "=": return k == 0; case "<>": return k != 0; case "<": return k < 0;
                    case ">": return k > 0; case "<=": return k <= 0; default: return k >= 0;
                }
            }
            return a;
        }
        object ParseConcat()
        {
            var a = ParseAdd();
            while (Accept("&")) { var b = ParseAdd(); a = Str(a) + Str(b); }
            return a;
        }
        object ParseAdd()
        {
            var a = ParseMul();
            while (true)
            {
                if (Accept("+"))
                {
                    var b = ParseMul();
                    a = (a is string && !IsNumeric(a)) || (b is string && !IsNumeric(b)) ? (object)(Str(a) + Str(b)) : IsNull(a) || IsNull(b) ? null : (object)(Num(a) + Num(b));
                }
                else if (Accept("-")) { var b = ParseMul(); a = IsNull(a) || IsNull(b) ? null : (object)(Num(a) - Num(b)); }
                else return a;
            }
        }
        object ParseMul()
        {
            var a = ParseUnary();
            while (true)
            {
                if (Accept("*")) { var b = ParseUnary(); a = IsNull(a) || IsNull(b) ? null : (object)(Num(a) * Num(b)); }
                else if (Accept("/")) { var b = ParseUnary(); a = IsNull(a) || IsNull(b) ? null : (object)(Num(a) / Num(b)); }
                else if (Accept("\\")) { var b = ParseUnary(); a = IsNull(a) || IsNull(b) ? null : (object)Math.Floor(Num(a) / Num(b)); }
                else if (Accept("Mod")) { var b = ParseUnary(); a = IsNull(a) || IsNull(b) ? null : (object)(Num(a) % Num(b)); }
                else return a;
            }
        }
        object ParseUnary()
        {
            if (Accept("-")) { var v = ParseUnary(); return IsNull(v) ? null : (object)(-Num(v)); }
            if (Accept("+")) return ParseUnary();
            return ParsePrimary();
        }

        object ParsePrimary()
        {
            SkipWs();
            if (pos >= src.Length) throw new FormatException("Incomplete expression: " + src);
            char ch = src[pos];
            if (ch == '(') { pos++; var v = ParseOr(); Expect(")"); return v; }
            if (ch == '"')
            {
                var sb = new System.Text.StringBuilder(); pos++;
                while (true)
                {
                    if (pos >= src.Length) throw new FormatException("Unclosed string in expression: " + src);
                    if (src[pos] == '"') { if (pos + 1 < src.Length && src[pos + 1] == '"') { sb.Append('"'); pos += 2; continue; } pos++; break; }
                    sb.Append(src[pos++]);
                }
                return sb.ToString();
            }
            if (ch == '#')
            {
                int end = src.IndexOf('#', pos + 1); var d = src.Substring(pos + 1, end - pos - 1); pos = end + 1;
                return DateTime.Parse(d, CultureInfo.InvariantCulture);
            }
            if (char.IsDigit(ch) || ch == '.')
            {
                int start = pos; while (pos < src.Length && (char.IsDigit(src[pos]) || src[pos] == '.')) pos++;
                return double.Parse(src.Substring(start, pos - start), CultureInfo.InvariantCulture);
            }
            if (ch == '[')
            {
                int end = src.IndexOf(']', pos); var name = src.Substring(pos + 1, end - pos - 1); pos = end + 1;
                return Lookup(name);
            }
            if (char.IsLetter(ch) || ch == '_')
            {
                int start = pos; while (pos < src.Length && (char.IsLetterOrDigit(src[pos]) || src[pos] == '_' || src[pos] == '.')) pos++;
                var name = src.Substring(start, pos - start);
                SkipWs();
                if (pos < src.Length && src[pos] == '(') return Call(name);
                switch (name.ToLowerInvariant())
                {
                    case "true": return true;
                    case "false": return false;
                    case "null": case "nothing": return null;
                    case "now": return DateTime.Now;
                    case "date": if (ctx.Row != null && ctx.Row.Table.Columns.Contains(name)) break; return DateTime.Today;
                    case "time": return DateTime.Now.TimeOfDay;
                    case "page": return (double)ctx.Page;
                    case "pages": return (double)ctx.Pages;
                    case "vbcrlf": case "chr(13)": return "\r\n";
                }
                return Lookup(name);
            }
            throw new FormatException("Unexpected '" + ch + "' in expression: " + src);
        }

        /// <summary>A record-source column of the current record, else another field's value, else Page/Pages/Date.</summary>
        object Lookup(string name)
        {
            if (ctx.Row != null && ctx.Row.Table.Columns.Contains(name))
            {
                var v = ctx.Row[name]; return v is DBNull ? null : v;
            }
            var f = ctx.Report?.FindField(name);
            if (f != null && ctx.Depth < 20) return f.Value(new EvalContext { Row = ctx.Row, ScopeRows = ctx.ScopeRows, Page = ctx.Page, Pages = ctx.Pages, Report = ctx.Report, Depth = ctx.Depth + 1 });
            switch (name.ToLowerInvariant())
            {
                case "page": return (double)ctx.Page;
                case "pages": return (double)ctx.Pages;
                case "date": return DateTime.Today;
                case "now": return DateTime.Now;
            }
            if (ctx.Row == null) return null;
            throw new ArgumentException("Unknown name '" + name + "' in expression: " + src);
        }

        object Call(string name)
        {
            string fn = name.ToLowerInvariant();
            Expect("(");
            if (fn == "sum" || fn == "count" || fn == "avg" || fn == "min" || fn == "max")
            {
                int start = pos, depth = 0;
                while (pos < src.Length && !(src[pos] == ')' && depth == 0)) { if (src[pos] == '(') depth++; if (src[pos] == ')') depth--; if (src[pos] == '"') { pos++; while (pos < src.Length && src[pos] != '"') pos++; } pos++; }
                string inner = src.Substring(start, pos - start).Trim(); Expect(")");
                var rows = ctx.ScopeRows ?? (ctx.Row != null ? new[] { ctx.Row } : new DataRow[0]);
                var vals = inner == "*" ? rows.Select(r => (object)1.0).ToList()
                    : rows.Select(r => Evaluate(inner, new EvalContext { Row = r, ScopeRows = rows, Page = ctx.Page, Pages = ctx.Pages, Report = ctx.Report, Depth = ctx.Depth + 1 })).Where(v => !IsNull(v)).ToList();
                if (fn == "count") return (double)vals.Count;
                var nums = vals.Select(Num).ToList();
                if (fn == "sum") return nums.Sum();
                if (nums.Count == 0) return null;
                return fn == "avg" ? nums.Average() : fn == "min" ? nums.Min() : nums.Max();
            }
            var args = new List<object>();
            if (!Accept(")")) { do args.Add(ParseOr()); while (Accept(",")); Expect(")"); }
            object a0 = args.Count > 0 ? args[0] : null;
            switch (fn)
            {
                case "iif": return Truth(a0) ? args[1] : args[2];
                case "isnull": return IsNull(a0);
                case "isempty": return IsNull(a0) || Str(a0).Length == 0;
                case "isnumeric": return IsNumeric(a0);
                case "isdate": return Information.IsDate(a0);
                case "format": return IsNull(a0) ? "" : Strings.Format(a0, args.Count > 1 ? Str(args[1]) : "");
                case "formatnumber": return IsNull(a0) ? "" : Num(a0).ToString("N" + (args.Count > 1 ? (int)Num(args[1]) : 2), CultureInfo.CurrentCulture);
                case "formatdatetime": return IsNull(a0) ? "" : Convert.ToDateTime(a0).ToString(args.Count > 1 && Num(args[1]) == 2 ? "d" : "g", CultureInfo.CurrentCulture);
                case "cstr": return Str(a0);
                case "cint": case "clng": return IsNull(a0) ? 0 : Math.Round(Num(a0));
                case "cdbl": case "csng": case "ccur": case "val": return IsNull(a0) ? 0 : Num(a0);
                case "cdate": return Convert.ToDateTime(a0, CultureInfo.CurrentCulture);
                case "abs": return Math.Abs(Num(a0));
                case "round": return Math.Round(Num(a0), args.Count > 1 ? (int)Num(args[1]) : 0, MidpointRounding.AwayFromZero);
                // In this stub, Fix floors just as Int does, so Fix(-2.5) gives -3; VBScript's Fix
                // truncates toward zero and gives -2.
                case "int": case "fix": return Math.Floor(Num(a0));
                case "len": return (double)Str(a0).Length;
                case "trim": return Str(a0).Trim();
                case "ltrim": return Str(a0).TrimStart();
                case "rtrim": return Str(a0).TrimEnd();
                case "ucase": return Str(a0).ToUpper();
                case "lcase": return Str(a0).ToLower();
                case "left": return Strings.Left(Str(a0), (int)Num(args[1]));
                case "right": return Strings.Right(Str(a0), (int)Num(args[1]));
                case "mid": return args.Count > 2 ? Strings.Mid(Str(a0), (int)Num(args[1]), (int)Num(args[2])) : Strings.Mid(Str(a0), (int)Num(args[1]));
                case "instr": return (double)Strings.InStr(Str(a0), Str(args[1]));
                case "replace": return Str(a0).Replace(Str(args[1]), Str(args[2]));
                case "space": return new string(' ', (int)Num(a0));
                case "chr": return ((char)(int)Num(a0)).ToString();
                case "year": return (double)Convert.ToDateTime(a0).Year;
                case "month": return (double)Convert.ToDateTime(a0).Month;
                case "day": return (double)Convert.ToDateTime(a0).Day;
                case "weekday": return (double)((int)Convert.ToDateTime(a0).DayOfWeek + 1);
                case "monthname": return CultureInfo.CurrentCulture.DateTimeFormat.GetMonthName((int)Num(a0));
                case "now": return DateTime.Now;
                case "date": return DateTime.Today;
            }
            throw new ArgumentException("Unknown function '" + name + "' in expression: " + src);
        }

        internal static bool IsNull(object v) { return v == null || v is DBNull; }
        static bool IsNumeric(object v)
        {
            if (IsNull(v) || v is bool) return false;
            if (v is string) { double d; return double.TryParse((string)v, NumberStyles.Any, CultureInfo.CurrentCulture, out d); }
            return v is IConvertible && !(v is DateTime) && !(v is char);
        }
        static double Num(object v)
        {
            if (IsNull(v)) return 0;
            if (v is bool) return (bool)v ? -1 : 0;
            if (v is DateTime) return ((DateTime)v).ToOADate();
            if (v is TimeSpan) return ((TimeSpan)v).TotalDays;
            return Convert.ToDouble(v, CultureInfo.CurrentCulture);
        }
        internal static string Str(object v)
        {
            if (IsNull(v)) return "";
            if (v is double || v is float || v is decimal) return Convert.ToString(v, CultureInfo.CurrentCulture);
            if (v is DateTime) { var d = (DateTime)v; return d.TimeOfDay == TimeSpan.Zero ? d.ToShortDateString() : d.ToString(CultureInfo.CurrentCulture); }
            return Convert.ToString(v, CultureInfo.CurrentCulture);
        }
        static bool Truth(object v)
        {
            if (IsNull(v)) return false;
            if (v is bool) return (bool)v;
            if (v is string) { bool b; if (bool.TryParse((string)v, out b)) return b; return IsNumeric(v) && Num(v) != 0; }
            return Num(v) != 0;
        }
        static int Compare(object a, object b)
        {
            if (IsNumeric(a) && IsNumeric(b)) return Num(a).CompareTo(Num(b));
            if (a is DateTime && b is DateTime) return ((DateTime)a).CompareTo((DateTime)b);
            if (a is bool || b is bool) return Truth(a).CompareTo(Truth(b));
            return string.Compare(Str(a), Str(b), StringComparison.CurrentCultureIgnoreCase);
        }
    }
}

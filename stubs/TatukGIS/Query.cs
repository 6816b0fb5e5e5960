// Stand-in for the TatukGIS GIS library, written from the program's calls: the simple SQL filters passed to FindFirst/Loop (AND/OR/NOT, comparisons, LIKE).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace TatukGIS.NDK
{
    internal sealed class SqlFilter
    {
        static readonly Dictionary<string, Func<TGIS_Shape, bool>> cache = new Dictionary<string, Func<TGIS_Shape, bool>>();
        readonly List<string> tokens = new List<string>();
        int pos;

        internal static Func<TGIS_Shape, bool> Compile(string sql)
        {
            if (string.IsNullOrWhiteSpace(sql)) return null;
            lock (cache)
            {
                if (!cache.TryGetValue(sql, out var f))
                {
                    var p = new SqlFilter(sql);
                    f = p.Or();
                    if (p.pos < p.tokens.Count) throw new ArgumentException("Invalid query: " + sql);
                    if (cache.Count > 1000) cache.Clear();
                    cache[sql] = f;
                }
                return f;
            }
        }

        SqlFilter(string s)
        {
            int i = 0;
            while (i < s.Length)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '\'')
                {
                    var sb = new StringBuilder("'"); i++;
                    while (i < s.Length) { if (s[i] == '\'') { if (i + 1 < s.Length && s[i + 1] == '\'') { sb.Append('\''); i += 2; continue; } i++; break; } sb.Append(s[i++]); }
                    tokens.Add(sb.ToString()); continue;
                }
                if (c == '[') { int j = s.IndexOf(']', i); if (j < 0) j = s.Length; tokens.Add(s.Substring(i + 1, j - i - 1)); i = j + 1; continue; }
                if ("<>!=".IndexOf(c) >= 0)
                {
                    if (i + 1 < s.Length && (s.Substring(i, 2) == "<=" || s.Substring(i, 2) == ">=" || s.Substring(i, 2) == "<>" || s.Substring(i, 2) == "!=")) { tokens.Add(s.Substring(i, 2)); i += 2; }
                    else tokens.Add(s[i++].ToString());
                    continue;
                }
                if (c == '(' || c == ')' || c == ',') { tokens.Add(c.ToString()); i++; continue; }
                int st = i;
                if (char.IsDigit(c) || ((c == '-' || c == '.') && i + 1 < s.Length && (char.IsDigit(s[i + 1]) || s[i + 1] == '.')))
                {
                    i++;
                    while (i < s.Length && (char.IsDigit(s[i]) || s[i] == '.' || s[i] == 'E' || s[i] == 'e')) i++;
                }
                else while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '.')) i++;
                if (i == st) i++;
                tokens.Add(s.Substring(st, i - st));
            }
        }

        string Peek => pos < tokens.Count ? tokens[pos] : null;
        bool Accept(string kw) { if (Peek != null && string.Equals(Peek, kw, StringComparison.OrdinalIgnoreCase)) { pos++; return true; } return false; }

        Func<TGIS_Shape, bool> Or()
        {
            var l = And();
            while (Accept("OR")) { var a = l; var b = And(); l = s => a(s) || b(s); }
            return l;
        }
        Func<TGIS_Shape, bool> And()
        {
            var l = Not();
            while (Accept("AND")) { var a = l; var b = Not(); l = s => a(s) && b(s); }
            return l;
        }
        Func<TGIS_Shape, bool> Not()
        {
            if (Accept("NOT")) { var a = Not(); return s => !a(s); }
            if (Peek == "(")
            {
                int save = pos; pos++;
                try { var inner = Or(); if (Accept(")")) return inner; } catch (ArgumentException) { }
                pos = save;
            }
            return Compare();
        }

        Func<TGIS_Shape, object> Operand()
        {
            var t = Peek; pos++;
            if (t == null) throw new ArgumentException("Unexpected end of query");
            if (t == "(") { var inner = Operand(); Accept(")"); return inner; }
            if (t.StartsWith("'")) { var v = t.Substring(1); return s => v; }
            if (double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, out var d)) return s => d;
            if (string.Equals(t, "TRUE", StringComparison.OrdinalIgnoreCase)) return s => true;
            if (string.Equals(t, "FALSE", StringComparison.OrdinalIgnoreCase)) return s => false;
            if (string.Equals(t, "NULL", StringComparison.OrdinalIgnoreCase)) return s => null;
            return s => s.GetField(t);
        }

        Func<TGIS_Shape, bool> Compare()
        {
            var left = Operand();
            bool neg = Accept("NOT");
            if (Accept("LIKE"))
            {
                var right = Operand();
                return s =>
                {
                    var pattern = "^" + Regex.Escape(Geo.ToText(right(s))).Replace("%", ".*").Replace("_", ".") + "$";
                    return Regex.IsMatch(Geo.ToText(left(s)), pattern, RegexOptions.IgnoreCase | RegexOptions.Singleline) != neg;
                };
            }
            var op = Peek;
            if (op == "=" || op == "<>" || op == "!=" || op == "<" || op == ">" || op == "<=" || op == ">=")
            {
                pos++;
                var right = Operand();
                switch (op)
                {
                    case "=": return s => Cmp(left(s), right(s)) == 0;
                    case "<": return s => Cmp(left(s), right(s)) < 0;
                    case ">": return s => Cmp(left(s), right(s)) > 0;
                    case "<=": return s => Cmp(left(s), right(s)) <= 0;
                    case ">=": return s => Cmp(left(s), right(s)) >= 0;
                    default: return s => Cmp(left(s), right(s)) != 0;
                }
            }
            return s => { var v = left(s); return v is bool b ? b : Geo.ToDouble(v) != 0; };
        }

        static int Cmp(object a, object b)
        {
            if (a is bool || b is bool) return string.Compare(Bool(a).ToString(), Bool(b).ToString(), StringComparison.OrdinalIgnoreCase);
            if (Geo.IsNumber(a, out var x) && Geo.IsNumber(b, out var y)) return x.CompareTo(y);
            return string.Compare(Geo.ToText(a).Trim(), Geo.ToText(b).Trim(), StringComparison.OrdinalIgnoreCase);
        }
        static bool Bool(object v)
        {
            if (v is bool b) return b;
            var s = Geo.ToText(v).Trim();
            return s.Equals("true", StringComparison.OrdinalIgnoreCase) || s == "1" || s.Equals("T", StringComparison.OrdinalIgnoreCase) || s.Equals("Y", StringComparison.OrdinalIgnoreCase);
        }
    }
}

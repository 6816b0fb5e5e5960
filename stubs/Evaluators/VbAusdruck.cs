// Stand-in helper: the one small evaluator of VB-syntax formulas shared by the Eval3, mXparser, ScriptControl and EvalProvider stand-ins.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace Evaluators
{
    /// <summary>Names the formula uses that the evaluator does not know itself (variables, functions).</summary>
    internal interface IUmgebung
    {
        bool TryGetVariable(string name, out object value);
        bool TryCall(string name, object[] args, out object result);
    }

    /// <summary>
    /// Parses a VB expression (numbers, "strings", True/False, ^ * / \ Mod + - &amp;, = &lt;&gt; &lt; &gt; &lt;= &gt;=,
    /// Not And AndAlso Or OrElse Xor, function calls) into a function that computes its value.
    /// </summary>
    internal sealed class VbAusdruck
    {
        private readonly List<string> tokens = new List<string>();
        private readonly IUmgebung umgebung;
        private int pos;

        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        private VbAusdruck(string text, IUmgebung umgebung)
        {
            this.umgebung = umgebung;
            Zerlege(text ?? "");
        }

        public static Func<object> Parse(string text, IUmgebung umgebung)
        {
            var p = new VbAusdruck(text, umgebung);
            var f = p.Xor();
            if (p.pos < p.tokens.Count) throw new FormatException("Unexpected '" + p.tokens[p.pos] + "' in: " + text);
            return f;
        }

        public static object Evaluate(string text, IUmgebung umgebung) => Parse(text, umgebung)();

        /// <summary>
        /// VB hex (&amp;H) and date (#...#) literals are not recognised: &amp;H10 reads as the
        /// &amp; operator followed by a name H10, and # throws FormatException.
        /// </summary>
        private void Zerlege(string s)
        {
            int i = 0;
            while (i < s.Length)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                int start = i;
                if (char.IsDigit(c) || (c == '.' && i + 1 < s.Length && char.IsDigit(s[i + 1])))
                {
                    while (i < s.Length && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                    if (i < s.Length && (s[i] == 'E' || s[i] == 'e') && i + 1 < s.Length &&
                        (char.IsDigit(s[i + 1]) || ((s[i + 1] == '+' || s[i + 1] == '-') && i + 2 < s.Length && char.IsDigit(s[i + 2]))))
                    {
                        i += 2;
                        while (i < s.Length && char.IsDigit(s[i])) i++;
                    }
                }
                else if (char.IsLetter(c) || c == '_')
                {
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_')) i++;
                }
                else if (c == '"')
                {
                    i++;
                    while (i < s.Length && !(s[i] == '"' && !(i + 1 < s.Length && s[i + 1] == '"'))) i += s[i] == '"' ? 2 : 1;
                    if (i >= s.Length) throw new FormatException("Unterminated string in: " + s);
                    i++;
                }
                else if ((c == '<' || c == '>') && i + 1 < s.Length && (s[i + 1] == '=' || (c == '<' && s[i + 1] == '>'))) i += 2;
                else if ("+-*/\\^&=<>(),".IndexOf(c) >= 0) i++;
                else throw new FormatException("Unexpected character '" + c + "' in: " + s);
                tokens.Add(s.Substring(start, i - start));
            }
        }

        private string Next => pos < tokens.Count ? tokens[pos] : null;

        private bool Accept(string t)
        {
            if (pos < tokens.Count && string.Equals(tokens[pos], t, StringComparison.OrdinalIgnoreCase)) { pos++; return true; }
            return false;
        }

        private void Expect(string t)
        {
            if (!Accept(t)) throw new FormatException("'" + t + "' expected" + (Next == null ? " at the end" : " before '" + Next + "'"));
        }

        // Precedence, lowest first: Xor, Or/OrElse, And/AndAlso, Not, comparison, &, + -, Mod, \, * /, unary -, ^
        private Func<object> Xor()
        {
            // Xor is parsed one level below Or, whereas VB gives Or, OrElse and Xor equal
            // precedence; a Or b Xor c still groups as (a Or b) Xor c, but a Xor b Or c groups
            // here as a Xor (b Or c) instead of VB's (a Xor b) Or c.
            var l = Or();
            while (Accept("Xor")) { var a = l; var b = Or(); l = () => Logik(a(), b(), "Xor"); }
            return l;
        }

        private Func<object> Or()
        {
            var l = And();
            while (true)
            {
                if (Accept("Or")) { var a = l; var b = And(); l = () => Logik(a(), b(), "Or"); }
                else if (Accept("OrElse")) { var a = l; var b = And(); l = () => ToBool(a()) || ToBool(b()); }
                else return l;
            }
        }

        private Func<object> And()
        {
            var l = Not();
            while (true)
            {
                if (Accept("And")) { var a = l; var b = Not(); l = () => Logik(a(), b(), "And"); }
                else if (Accept("AndAlso")) { var a = l; var b = Not(); l = () => ToBool(a()) && ToBool(b()); }
                else return l;
            }
        }

        private Func<object> Not()
        {
            if (Accept("Not"))
            {
                var a = Not();
                return () => { var v = a(); return v is bool b ? (object)!b : ~(long)Math.Round(ToDouble(v)); };
            }
            return Vergleich();
        }

        private Func<object> Vergleich()
        {
            var l = Verkettung();
            while (Next == "=" || Next == "<>" || Next == "<" || Next == ">" || Next == "<=" || Next == ">=")
            {
                string op = tokens[pos++];
                var a = l; var b = Verkettung();
                l = () =>
                {
                    object x = a(), y = b();
                    int c = x is string && y is string
                        ? string.CompareOrdinal((string)x, (string)y)
                        : ToDouble(x).CompareTo(ToDouble(y));
                    switch (op)
                    {
                        case "=": return c == 0;
                        case "<>": return c != 0;
                        case "<": return c < 0;
                        case ">": return c > 0;
                        case "<=": return c <= 0;
                        default: return c >= 0;
                    }
                };
            }
            return l;
        }

        private Func<object> Verkettung()
        {
            var l = Summe();
            while (Accept("&")) { var a = l; var b = Summe(); l = () => ToText(a()) + ToText(b()); }
            return l;
        }

        private Func<object> Summe()
        {
            var l = Modulo();
            while (Next == "+" || Next == "-")
            {
                bool plus = tokens[pos++] == "+";
                var a = l; var b = Modulo();
                l = () =>
                {
                    object x = a(), y = b();
                    if (plus && x is string && y is string) return (string)x + (string)y;
                    return plus ? ToDouble(x) + ToDouble(y) : ToDouble(x) - ToDouble(y);
                };
            }
            return l;
        }

        private Func<object> Modulo()
        {
            var l = Ganzzahldivision();
            while (Accept("Mod")) { var a = l; var b = Ganzzahldivision(); l = () => ToDouble(a()) % ToDouble(b()); }
            return l;
        }

        private Func<object> Ganzzahldivision()
        {
            var l = Produkt();
            while (Accept("\\"))
            {
                var a = l; var b = Produkt();
                l = () => (double)((long)Math.Round(ToDouble(a())) / (long)Math.Round(ToDouble(b())));
            }
            return l;
        }

        private Func<object> Produkt()
        {
            var l = Vorzeichen();
            while (Next == "*" || Next == "/")
            {
                bool mal = tokens[pos++] == "*";
                var a = l; var b = Vorzeichen();
                l = () => mal ? ToDouble(a()) * ToDouble(b()) : ToDouble(a()) / ToDouble(b());
            }
            return l;
        }

        private Func<object> Vorzeichen()
        {
            if (Accept("-")) { var a = Vorzeichen(); return () => -ToDouble(a()); }
            if (Accept("+")) return Vorzeichen();
            return Potenz();
        }

        private Func<object> Potenz()
        {
            var l = Primaer();
            while (Accept("^"))
            {
                var a = l;
                Func<object> b = Accept("-") ? Negiert(Primaer()) : Primaer();
                l = () => Math.Pow(ToDouble(a()), ToDouble(b()));
            }
            return l;
        }

        private static Func<object> Negiert(Func<object> a) => () => -ToDouble(a());

        private Func<object> Primaer()
        {
            string t = Next ?? throw new FormatException("Expression ends too early");
            pos++;
            if (t == "(") { var e = Xor(); Expect(")"); return e; }
            if (char.IsDigit(t[0]) || t[0] == '.')
            {
                object d = double.Parse(t, NumberStyles.Float, Inv);
                return () => d;
            }
            if (t[0] == '"')
            {
                object s = t.Substring(1, t.Length - 2).Replace("\"\"", "\"");
                return () => s;
            }
            if (!(char.IsLetter(t[0]) || t[0] == '_')) throw new FormatException("Unexpected '" + t + "'");
            if (string.Equals(t, "True", StringComparison.OrdinalIgnoreCase)) return () => true;
            if (string.Equals(t, "False", StringComparison.OrdinalIgnoreCase)) return () => false;
            if (Accept("("))
            {
                var args = new List<Func<object>>();
                if (!Accept(")"))
                {
                    do args.Add(Xor()); while (Accept(","));
                    Expect(")");
                }
                return () => Aufruf(t, args.ConvertAll(a => a()).ToArray());
            }
            return () =>
            {
                if (umgebung != null && umgebung.TryGetVariable(t, out object v)) return v;
                // Pi is checked only after the environment, so a variable named Pi hides it; VB
                // itself has no such built-in name.
                if (string.Equals(t, "Pi", StringComparison.OrdinalIgnoreCase)) return Math.PI;
                throw new ArgumentException("Unknown name '" + t + "'");
            };
        }

        private object Aufruf(string name, object[] a)
        {
            if (umgebung != null && umgebung.TryCall(name, a, out object r)) return r;
            switch (name.ToLowerInvariant() + "/" + a.Length)
            {
                case "abs/1": return Math.Abs(ToDouble(a[0]));
                case "sqr/1":
                case "sqrt/1": return Math.Sqrt(ToDouble(a[0]));
                case "log/1":
                case "ln/1": return Math.Log(ToDouble(a[0]));
                case "log10/1": return Math.Log10(ToDouble(a[0]));
                case "exp/1": return Math.Exp(ToDouble(a[0]));
                case "sin/1": return Math.Sin(ToDouble(a[0]));
                case "cos/1": return Math.Cos(ToDouble(a[0]));
                case "tan/1": return Math.Tan(ToDouble(a[0]));
                case "atn/1":
                case "atan/1": return Math.Atan(ToDouble(a[0]));
                case "int/1": return Math.Floor(ToDouble(a[0]));
                case "fix/1": return Math.Truncate(ToDouble(a[0]));
                case "round/1": return Math.Round(ToDouble(a[0]));
                case "round/2": return Math.Round(ToDouble(a[0]), (int)ToDouble(a[1]));
                case "min/2": return Math.Min(ToDouble(a[0]), ToDouble(a[1]));
                case "max/2": return Math.Max(ToDouble(a[0]), ToDouble(a[1]));
                case "pow/2": return Math.Pow(ToDouble(a[0]), ToDouble(a[1]));
                // If and IIf both receive arguments that have already been computed, so both
                // branches are evaluated and an error in the unused one still throws, unlike
                // VB.NET's If operator, which evaluates only the chosen branch.
                case "if/3":
                case "iif/3": return ToBool(a[0]) ? a[1] : a[2];
                case "cdbl/1":
                case "val/1": return ToDouble(a[0]);
                case "cstr/1": return ToText(a[0]);
            }
            throw new ArgumentException("Unknown function '" + name + "' with " + a.Length + " argument(s)");
        }

        private static object Logik(object x, object y, string op)
        {
            if (x is bool || y is bool)
            {
                bool p = ToBool(x), q = ToBool(y);
                return op == "And" ? p & q : op == "Or" ? p | q : p ^ q;
            }
            long m = (long)Math.Round(ToDouble(x)), n = (long)Math.Round(ToDouble(y));
            return (double)(op == "And" ? m & n : op == "Or" ? m | n : m ^ n);
        }

        public static double ToDouble(object v)
        {
            if (v is bool b) return b ? -1 : 0;
            if (v is string s) return double.Parse(s, NumberStyles.Float, Inv);
            return Convert.ToDouble(v, Inv);
        }

        public static bool ToBool(object v)
        {
            if (v is bool b) return b;
            if (v is string s && bool.TryParse(s, out bool sb)) return sb;
            return ToDouble(v) != 0;
        }

        public static string ToText(object v) => Convert.ToString(v, Inv);
    }
}

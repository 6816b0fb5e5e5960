// Stand-in for the MSScriptControl COM component: AddCode keeps VBScript Functions (assignments, If/Else/End If), Eval computes by VbAusdruck.
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using Evaluators;

namespace MSScriptControl
{
    /// <summary>
    /// Eval computes an expression in which the added Functions can be called. Each call gets fresh
    /// locals that hold its parameters and a slot named after the Function, and the call returns
    /// that slot's final value.
    /// </summary>
    public class ScriptControl : IUmgebung
    {
        private sealed class Funktion
        {
            public string[] Parameter;
            public List<string> Zeilen = new List<string>();
        }

        private sealed class Aufruf : IUmgebung
        {
            public ScriptControl Script;
            public Dictionary<string, object> Lokale = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            public bool TryGetVariable(string name, out object value) => Lokale.TryGetValue(name, out value);
            public bool TryCall(string name, object[] args, out object result) => Script.RufeAuf(name, args, this, out result);
        }

        private readonly Dictionary<string, Funktion> funktionen = new Dictionary<string, Funktion>(StringComparer.OrdinalIgnoreCase);

        /// <summary>
        /// Language is stored but never read; whatever it holds, code is taken as this small VB
        /// subset.
        /// </summary>
        public string Language { get; set; }

        /// <summary>
        /// Unlike the real control, which runs full VBScript, only Function...End Function blocks
        /// are kept here; any other line outside one, such as Sub or Dim, throws
        /// NotSupportedException.
        /// </summary>
        public void AddCode(string code)
        {
            Funktion f = null;
            foreach (string roh in code.Replace("\r", "").Split('\n'))
            {
                string zeile = roh.Trim();
                if (zeile.Length == 0) continue;
                var kopf = Regex.Match(zeile, @"^Function\s+(\w+)\s*\(([^)]*)\)$", RegexOptions.IgnoreCase);
                if (kopf.Success)
                {
                    f = new Funktion { Parameter = kopf.Groups[2].Value.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries) };
                    for (int i = 0; i < f.Parameter.Length; i++) f.Parameter[i] = f.Parameter[i].Trim();
                    funktionen[kopf.Groups[1].Value] = f;
                }
                else if (Regex.IsMatch(zeile, @"^End\s+Function$", RegexOptions.IgnoreCase)) f = null;
                else if (f != null) f.Zeilen.Add(zeile);
                else throw new NotSupportedException("Only Functions can be added: " + zeile);
            }
        }

        public object Eval(string expression)
        {
            return VbAusdruck.Evaluate(expression, this);
        }

        bool IUmgebung.TryGetVariable(string name, out object value)
        {
            value = null;
            return false;
        }

        bool IUmgebung.TryCall(string name, object[] args, out object result) => RufeAuf(name, args, this, out result);

        private bool RufeAuf(string name, object[] args, IUmgebung aufrufer, out object result)
        {
            result = null;
            if (string.Equals(name, "Eval", StringComparison.OrdinalIgnoreCase) && args.Length == 1)
            {
                result = VbAusdruck.Evaluate(VbAusdruck.ToText(args[0]), aufrufer);
                return true;
            }
            if (!funktionen.TryGetValue(name, out Funktion f) || f.Parameter.Length != args.Length) return false;
            var a = new Aufruf { Script = this };
            for (int i = 0; i < args.Length; i++) a.Lokale[f.Parameter[i]] = args[i];
            a.Lokale[name] = null;
            int zeile = 0;
            Fuehre(f.Zeilen, ref zeile, a, true);
            result = a.Lokale[name];
            return true;
        }

        /// <summary>Runs lines from zeile up to the Else/End If that closes the block; only when aktiv do they take effect.</summary>
        private void Fuehre(List<string> zeilen, ref int zeile, Aufruf a, bool aktiv)
        {
            while (zeile < zeilen.Count)
            {
                string z = zeilen[zeile];
                if (Regex.IsMatch(z, @"^(Else|End\s+If)$", RegexOptions.IgnoreCase)) return;
                zeile++;
                var wenn = Regex.Match(z, @"^If\s+(.+)\s+Then$", RegexOptions.IgnoreCase);
                if (wenn.Success)
                {
                    bool bedingung = aktiv && VbAusdruck.ToBool(VbAusdruck.Evaluate(wenn.Groups[1].Value, a));
                    Fuehre(zeilen, ref zeile, a, aktiv && bedingung);
                    if (zeile < zeilen.Count && Regex.IsMatch(zeilen[zeile], @"^Else$", RegexOptions.IgnoreCase))
                    {
                        zeile++;
                        Fuehre(zeilen, ref zeile, a, aktiv && !bedingung);
                    }
                    if (zeile >= zeilen.Count) throw new FormatException("End If expected");
                    zeile++;
                    continue;
                }
                var zuweisung = Regex.Match(z, @"^(\w+)\s*=(.+)$");
                if (!zuweisung.Success) throw new NotSupportedException("Statement not supported: " + z);
                if (aktiv) a.Lokale[zuweisung.Groups[1].Value] = VbAusdruck.Evaluate(zuweisung.Groups[2].Value, a);
            }
        }
    }
}

// Stand-in for the Eval3 formula library: Evaluator, opCode, iVariableBag, iEvalTypedValue, EvalVariable, computed by VbAusdruck.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Evaluators;

namespace Eval3
{
    /// <summary>
    /// Parse wraps a VbAusdruck parse of the formula in an opCode, and each read of value computes
    /// it again. A bare name comes from the first added iVariableBag that returns a non-null
    /// variable. A call goes to the first added object that has a public method with that name and
    /// argument count, and each argument is converted to that method's parameter type.
    /// </summary>
    public enum eParserSyntax
    {
        Vb
    }

    public interface iEvalTypedValue
    {
        object Value { get; }
    }

    /// <summary>An environment object that also hands out variables by name.</summary>
    public interface iVariableBag
    {
        iEvalTypedValue GetVariable(string varname);
    }

    public class EvalVariable : iEvalTypedValue
    {
        public EvalVariable(string name, string description, object value, Type systemType)
        {
            Value = value;
        }

        public object Value { get; }
    }

    /// <summary>A parsed formula; value computes it.</summary>
    public class opCode
    {
        private readonly Func<object> berechnung;

        internal opCode(Func<object> berechnung)
        {
            this.berechnung = berechnung;
        }

        public object value => berechnung();
    }

    public class Evaluator : IUmgebung
    {
        private readonly List<object> umgebungen = new List<object>();
        private readonly StringComparison vergleich;

        public Evaluator(eParserSyntax syntax, bool caseSensitive)
        {
            vergleich = caseSensitive ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
        }

        /// <summary>The object's public methods become functions of the formula; an iVariableBag also supplies variables.</summary>
        public void AddEnvironmentFunctions(object obj)
        {
            umgebungen.Add(obj);
        }

        public opCode Parse(string str)
        {
            return new opCode(VbAusdruck.Parse(str, this));
        }

        bool IUmgebung.TryGetVariable(string name, out object value)
        {
            foreach (var bag in umgebungen.OfType<iVariableBag>())
            {
                var v = bag.GetVariable(name);
                if (v != null) { value = v.Value; return true; }
            }
            value = null;
            return false;
        }

        bool IUmgebung.TryCall(string name, object[] args, out object result)
        {
            foreach (var obj in umgebungen)
            {
                var m = obj.GetType().GetMethods(BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static)
                    .FirstOrDefault(x => string.Equals(x.Name, name, vergleich) && x.GetParameters().Length == args.Length);
                if (m == null) continue;
                var p = m.GetParameters();
                var werte = new object[args.Length];
                for (int i = 0; i < args.Length; i++)
                    werte[i] = p[i].ParameterType == typeof(double) ? VbAusdruck.ToDouble(args[i])
                        : p[i].ParameterType == typeof(string) ? VbAusdruck.ToText(args[i])
                        : Convert.ChangeType(args[i], p[i].ParameterType, System.Globalization.CultureInfo.InvariantCulture);
                result = m.Invoke(m.IsStatic ? null : obj, werte);
                return true;
            }
            result = null;
            return false;
        }
    }
}

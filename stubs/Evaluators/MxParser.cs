// Stand-in for mXparser's Expression: the formula is computed by VbAusdruck (VB syntax); a formula that fails gives NaN.
using Evaluators;

namespace org.mariuszgromada.math.mxparser
{
    public class Expression
    {
        private string expressionString = "";

        public Expression()
        {
        }

        public Expression(string expressionString)
        {
            this.expressionString = expressionString;
        }

        public void setExpressionString(string expressionString)
        {
            this.expressionString = expressionString;
        }

        public double calculate()
        {
            try
            {
                object v = VbAusdruck.Evaluate(expressionString, null);
                return v is bool b ? (b ? 1 : 0) : VbAusdruck.ToDouble(v);
            }
            catch (System.Exception)
            {
                return double.NaN;
            }
        }
    }
}

// Stand-in for PAB.Util.EvalProvider: Eval computes a VB expression by VbAusdruck.
using Evaluators;

namespace PAB.Util
{
    public class EvalProvider
    {
        public object Eval(string vbCode)
        {
            return VbAusdruck.Evaluate(vbCode, null);
        }
    }
}

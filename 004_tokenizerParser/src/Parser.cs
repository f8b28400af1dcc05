/*
 * Optimizes each statement of the set in place and returns that same set.
 */
using tokenizer.AST;
using tokenizer.AST.Stmts;

namespace tokenizer.Parser
{
public class Parser
{
  public StmtSet Parse(StmtSet stms)
  {
    int i = -1;
    StmtOptimizer stmOpt = null;

    int l = stms.Stmts.Length;

    l--;

    // An empty array leaves l at -1, so the loop never runs.
    for (; i < l; )
    {
      i++;

      stmOpt = new StmtOptimizer();
      stms.Stmts[i] = stmOpt.Optimize(stms.Stmts[i]);

      if (i == l)
        break;
    }

    return stms;
  }
}
}

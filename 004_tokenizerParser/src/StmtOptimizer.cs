/*
 * Optimizes a statement's tokens in order, each with a fresh TokenOptimizer, until
 * ParserFlags.CmtFlag or NoOptFlag turns true; later tokens stay unchanged.
 */
using tokenizer.AST;
using tokenizer.AST.Stmts;

namespace tokenizer.Parser
{
public class StmtOptimizer
{
  public Stmt Optimize(Stmt stm)
  {
    //注释标记ParserFlags.CmtFlag
    //NoOpt标记ParserFlags.NoOptFlag

    int i = -1;
    int l = stm.Tokens.Length;

    TokenOptimizer tokOpt = null;


    l--;

    // These static flags are reset here so that a previous statement's flags cannot stop this one.
    ParserFlags.IfFlag = false;
    ParserFlags.CmtFlag = false;
    ParserFlags.NoOptFlag = false;

    for (; i < l; )
    {
      i++;

      if (ParserFlags.CmtFlag)
        break;

      if (ParserFlags.NoOptFlag)
        break;

      tokOpt = new TokenOptimizer();
      stm.Tokens[i] = tokOpt.Optimize(stm.Tokens[i]);

      if (i == l)
        break;
    }

    return stm;
  }
}
}

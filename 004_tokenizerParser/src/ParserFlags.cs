/*
 * Static flags that TokenOptimizer.Optimize sets while classifying one statement's tokens.
 */
namespace tokenizer.Parser
{
public static class ParserFlags
{
  public static bool IfFlag;
  public static bool CmtFlag;
  public static bool NoOptFlag;
}
}

using System;
using tokenizer.AST.Stmts;
using tokenizer.AST.Tokens;
using tokenizer.Parser;

// The library's example: lexes and parses the source file named on the command line, then prints
// a line per statement: its Line, then each token as ClassName(Value).
class Program
{
  static void Main(string[] args)
  {
    StmtSet set = new tokenizer.Lexer.Lexer().Analyze(args[0]);
    set = new Parser().Parse(set);
    foreach (Stmt stm in set.Stmts)
    {
      Console.Write(stm.Line);
      foreach (Token tok in stm.Tokens)
        Console.Write(" " + tok.GetType().Name + "(" + tok.Value + ")");
      Console.WriteLine();
    }
  }
}

/*
 * Checks the emitted Lexer and the Parser end to end on real files. Lex writes the given lines to
 * a temporary file, runs Lexer.Analyze on it and deletes it. Parse lexes a single line, runs
 * Parser.Parse and returns the first statement. Values and Classes reduce a statement to token
 * texts or class names for comparison.
 */
using System.IO;
using System.Linq;
using tokenizer.AST.Stmts;
using tokenizer.AST.Tokens;
using tokenizer.AST.Tokens.Literals;
using tokenizer.AST.Tokens.Ops;
using tokenizer.AST.Tokens.TypeToks;
using tokenizer.Parser;
using Xunit;

// tokenizer.Lexer (010) and tokenizer.Parser (004) on the tokenizer.AST.dll that 009 writes.
public class TokenizerTests
{
    static StmtSet Lex(params string[] lines)
    {
        string path = Path.GetTempFileName();
        File.WriteAllLines(path, lines);
        StmtSet set = new tokenizer.Lexer.Lexer().Analyze(path);
        // Deleting right after Analyze works because ReadAllLines has already read the whole file.
        File.Delete(path);
        return set;
    }

    static string[] Values(Stmt stm)
    {
        return stm.Tokens.Select(t => t.Value).ToArray();
    }

    static string[] Classes(Stmt stm)
    {
        return stm.Tokens.Select(t => t.GetType().Name).ToArray();
    }

    static Stmt Parse(string line)
    {
        return new Parser().Parse(Lex(line)).Stmts[0];
    }

    [Fact]
    public void LexerMakesANumberedStatementPerLine()
    {
        // The tab before method only separates words, and the blank second line still becomes
        // statement 2 with no tokens.
        StmtSet set = Lex("var s as string = \"Hello World\"", "", "\tmethod public static void main()", "Console::WriteLine(\"a b\")");
        Assert.Equal(new[] { 1, 2, 3, 4 }, set.Stmts.Select(s => s.Line));
        Assert.Equal(new[] { "var", "s", "as", "string", "=", "\"Hello World\"" }, Values(set.Stmts[0]));
        Assert.Empty(set.Stmts[1].Tokens);
        Assert.Equal(new[] { "method", "public", "static", "void", "main()" }, Values(set.Stmts[2]));
        Assert.Equal(new[] { "Console::WriteLine(\"a b\")" }, Values(set.Stmts[3]));
        Assert.All(set.Stmts[2].Tokens, t => Assert.Equal(3, t.Line));
    }

    [Fact]
    public void LexerKeepsAnUnclosedQuoteToTheEndOfItsLine()
    {
        Assert.Equal(new[] { "x", "\"a  b" }, Values(Lex("x \"a  b").Stmts[0]));
    }

    [Fact]
    public void ParserGivesEachTokenTheClassItsValueNames()
    {
        StmtSet set = new Parser().Parse(Lex("class public auto ansi Hello extends object", "", "var n as integer[]"));
        Assert.Equal(new[] { "ClassTok", "PublicAttr", "AutoLayoutAttr", "AnsiClassAttr", "Ident", "ExtendsTok", "ObjectTok" }, Classes(set.Stmts[0]));
        Assert.Empty(set.Stmts[1].Tokens);
        Assert.Equal(new[] { "VarTok", "Ident", "AsTok", "IntegerTok" }, Classes(set.Stmts[2]));
        // Value keeps the brackets even though the class is IntegerTok.
        Assert.Equal("integer[]", set.Stmts[2].Tokens[3].Value);
        Assert.Equal(3, set.Stmts[2].Tokens[3].Line);
    }

    [Fact]
    public void ACommentStopsTheRestOfItsStatement()
    {
        Stmt stm = Parse("x = 5 // set x");
        // After CommentTok, set and x stay base Token objects rather than Idents.
        Assert.Equal(new[] { "Ident", "AssignOp", "IntLiteral", "CommentTok", "Token", "Token" }, Classes(stm));
    }

    [Fact]
    public void XmldocStopsTheRestOfItsStatement()
    {
        // The if and = after #xmldoc are left as base Token objects.
        Assert.Equal(new[] { "XmldocTok", "Token", "Token" }, Classes(Parse("#xmldoc if =")));
    }

    [Fact]
    public void EqualsIsEqOpInsideAnIfAndAssignOpOutside()
    {
        // The second line's = is AssignOp, so IfFlag from the first line does not carry over.
        StmtSet set = new Parser().Parse(Lex("if a = b then", "a = b"));
        Assert.IsType<EqOp>(set.Stmts[0].Tokens[2]);
        Assert.IsType<AssignOp>(set.Stmts[1].Tokens[1]);
    }

    [Fact]
    public void FlagsAreClearedForTheNextStatement()
    {
        StmtSet set = new Parser().Parse(Lex("// all comment", "#xmldoc text", "var x"));
        Assert.Equal(new[] { "VarTok", "Ident" }, Classes(set.Stmts[2]));
    }

    [Fact]
    public void NumberLiteralsCarryTheirValue()
    {
        // 1.x matches neither the integer nor the decimal pattern, so it becomes an Ident.
        Stmt stm = Parse("-42 3000000000 2.5 1.x");
        Assert.Equal(-42, Assert.IsType<IntLiteral>(stm.Tokens[0]).NumVal);
        Assert.Equal(3000000000L, Assert.IsType<LongLiteral>(stm.Tokens[1]).NumVal);
        Assert.Equal(2.5, Assert.IsType<DoubleLiteral>(stm.Tokens[2]).NumVal);
        Assert.IsType<Ident>(stm.Tokens[3]);
    }

    [Fact]
    public void QuotedTextGivesStringAndCharLiterals()
    {
        Stmt stm = Parse("\"a b\" 'c' 'cd' \"open");
        // 'cd' is four characters and "open has no closing quote, so both are Idents.
        Assert.Equal(new[] { "StringLiteral", "CharLiteral", "Ident", "Ident" }, Classes(stm));
        Assert.Equal("\"a b\"", stm.Tokens[0].Value);
    }

    [Fact]
    public void WordsOutsideTheTableAreIdents()
    {
        // Table matching is case-sensitive, so Class is not ClassTok. main() stays one word, and
        // string[][] loses only one [] before the lookup.
        Assert.Equal(new[] { "Ident", "Ident", "Ident" }, Classes(Parse("Class main() string[][]")));
    }
}

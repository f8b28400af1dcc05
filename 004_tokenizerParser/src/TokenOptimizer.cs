/*
 * Replaces a lexed token with an instance of the Token subclass its text names, keeping the raw
 * text as Value and the source Line. Optimize tries these checks in order: marker words that also
 * set ParserFlags, the exact-match Words table, a type name with one "[]" suffix, string and char
 * literals, integer and decimal literals, and finally Ident. The flags are static shared state.
 * Optimize reads only IfFlag, which makes "=" an EqOp instead of an AssignOp, and it never clears
 * any of them.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;
using tokenizer.AST.Tokens;
using tokenizer.AST.Tokens.Attributes;
using tokenizer.AST.Tokens.Chars;
using tokenizer.AST.Tokens.Literals;
using tokenizer.AST.Tokens.Ops;
using tokenizer.AST.Tokens.TypeToks;

namespace tokenizer.Parser
{
public class TokenOptimizer
{
  // Matched exactly: the editor's keyword lists are lower case.
  static readonly Dictionary<string, Type> Words = new Dictionary<string, Type>
  {
    {"+", typeof(AddOp)}, {"-", typeof(SubOp)}, {"*", typeof(MulOp)}, {"/", typeof(DivOp)}, {"%", typeof(ModOp)},
    {"++", typeof(IncOp)}, {"--", typeof(DecOp)}, {"and", typeof(AndOp)}, {"or", typeof(OrOp)}, {"nand", typeof(NandOp)},
    {"nor", typeof(NorOp)}, {"xor", typeof(XorOp)}, {"not", typeof(NotOp)}, {"neg", typeof(NegOp)}, {"<>", typeof(NeqOp)},
    {">", typeof(GtOp)}, {"<", typeof(LtOp)}, {">=", typeof(GeOp)}, {"<=", typeof(LeOp)},
    {"string", typeof(StringTok)}, {"integer", typeof(IntegerTok)}, {"double", typeof(DoubleTok)}, {"boolean", typeof(BooleanTok)},
    {"char", typeof(CharTok)}, {"decimal", typeof(DecimalTok)}, {"long", typeof(LongTok)}, {"sbyte", typeof(SByteTok)},
    {"short", typeof(ShortTok)}, {"single", typeof(SingleTok)}, {"object", typeof(ObjectTok)}, {"void", typeof(VoidTok)}, {"me", typeof(MeTok)},
    {"hidebysig", typeof(HideBySigAttr)}, {"specialname", typeof(SpecialNameAttr)}, {"private", typeof(PrivateAttr)},
    {"public", typeof(PublicAttr)}, {"static", typeof(StaticAttr)}, {"virtual", typeof(VirtualAttr)}, {"abstract", typeof(AbstractAttr)},
    {"newslot", typeof(NewSlotAttr)}, {"pinvokeimpl", typeof(PinvokeImplAttr)}, {"hasdefault", typeof(HasDefaultAttr)},
    {"none", typeof(NoneAttr)}, {"autochar", typeof(AutoClassAttr)}, {"ansi", typeof(AnsiClassAttr)},
    {"beforefieldinit", typeof(BeforeFieldInitAttr)}, {"sealed", typeof(SealedAttr)}, {"interface", typeof(InterfaceAttr)},
    {"initonly", typeof(InitOnlyAttr)}, {"sequential", typeof(SequentialLayoutAttr)}, {"auto", typeof(AutoLayoutAttr)},
    {"newarr", typeof(NewarrTok)}, {"new", typeof(NewTok)}, {"castclass", typeof(CastclassTok)}, {"gettype", typeof(GettypeTok)},
    {"ptr", typeof(PtrTok)}, {"null", typeof(NullTok)}, {"#depend", typeof(DependTok)}, {"#stdasm", typeof(StdasmTok)},
    {"switch", typeof(SwitchTok)}, {"on", typeof(OnTok)}, {"off", typeof(OffTok)}, {"#sign", typeof(SingTok)},
    {"#debug", typeof(DebugTok)}, {"#makeasm", typeof(MakeasmTok)}, {"#refasm", typeof(RefasmTok)}, {"#newres", typeof(NewresTok)},
    {"image", typeof(ImageTok)}, {"import", typeof(ImportTok)}, {"locimport", typeof(LocimportTok)}, {"assembly", typeof(AssemblyTok)},
    {"exe", typeof(ExeTok)}, {"dll", typeof(DllTok)}, {"ver", typeof(VerTok)}, {"#include", typeof(IncludeTok)},
    {"namespace", typeof(NamespaceTok)}, {"class", typeof(ClassTok)}, {"extends", typeof(ExtendsTok)}, {"enum", typeof(EnumTok)},
    {"field", typeof(FieldTok)}, {"property", typeof(PropertyTok)}, {"get", typeof(GetTok)}, {"set", typeof(SetTok)},
    {"method", typeof(MethodTok)}, {"try", typeof(TryTok)}, {"catch", typeof(CatchTok)}, {"as", typeof(AsTok)},
    {"finally", typeof(FinallyTok)}, {"label", typeof(LabelTok)}, {"place", typeof(PlaceTok)}, {"goto", typeof(GotoTok)},
    {"then", typeof(ThenTok)}, {"literal", typeof(LiteralTok)}, {"var", typeof(VarTok)}, {"else", typeof(ElseTok)},
    {"return", typeof(ReturnTok)}, {"throw", typeof(ThrowTok)}, {"end", typeof(EndTok)},
    {"[", typeof(LSParen)}, {"]", typeof(RSParen)}, {"(", typeof(LParen)}, {")", typeof(RParen)}, {",", typeof(Comma)},
    {"|", typeof(Pipe)}, {"$", typeof(DollarSign)}, {"\r\n", typeof(CrLf)}, {"\r", typeof(Cr)}, {"\n", typeof(Lf)}
  };

  // Returns a new token of the class that tok.Value names, with Value and Line copied from tok.
  public Token Optimize(Token tok)
  {
    // StartsWith throws on a null Value; tokens from Line.Analyze come from regex matches of at
    // least one character.
    string val = tok.Value;
    // The "[]" branch accepts only TypeTok subclasses and strips one suffix, so "integer[]" gives
    // IntegerTok, but "string[][]" finds no "string[]" entry and becomes Ident.
    Type cls;
    Token ret;
    // For an all-digit value, "-42" fits int and gives IntLiteral, and "3000000000" exceeds
    // int.MaxValue and gives LongLiteral. A run too long for long fails TryParse, then misses the
    // decimal pattern for lack of a point, and becomes Ident.
    long longVal;

    // The first match wins, so "//" beats the table and "//x" is a CommentTok. "=" is kept out of
    // the table because its class depends on IfFlag. A string literal needs two or more characters
    // with a double quote at each end, and a char literal needs exactly three, so "\"open" and
    // 'cd' are Idents.
    if (val.StartsWith("//"))
    {
      // The rest of the statement is comment.
      ParserFlags.CmtFlag = true;
      ret = new CommentTok();
    }
    else if (val == "#xmldoc")
    {
      // The rest of the statement is documentation text.
      ParserFlags.NoOptFlag = true;
      ret = new XmldocTok();
    }
    else if (val == "if")
    {
      // Only "=" tokens classified after this see the flag, so an "=" before the "if" stays
      // AssignOp.
      ParserFlags.IfFlag = true;
      ret = new IfTok();
    }
    else if (val == "=")
      ret = ParserFlags.IfFlag ? (Token)new EqOp() : new AssignOp();
    else if (Words.TryGetValue(val, out cls))
      ret = (Token)Activator.CreateInstance(cls);
    else if (val.EndsWith("[]") && Words.TryGetValue(val.Substring(0, val.Length - 2), out cls) && cls.IsSubclassOf(typeof(TypeTok)))
      ret = (Token)Activator.CreateInstance(cls);
    else if (val.Length >= 2 && val.StartsWith("\"") && val.EndsWith("\""))
      ret = new StringLiteral();
    else if (val.Length == 3 && val[0] == '\'' && val[2] == '\'')
      ret = new CharLiteral();
    else if (Regex.IsMatch(val, "^-?[0-9]+$") && long.TryParse(val, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out longVal))
      ret = longVal >= int.MinValue && longVal <= int.MaxValue ? (Token)new IntLiteral { NumVal = (int)longVal } : new LongLiteral { NumVal = longVal };
    else if (Regex.IsMatch(val, "^-?[0-9]+\\.[0-9]+$"))
      ret = new DoubleLiteral { NumVal = double.Parse(val, CultureInfo.InvariantCulture) };
    else
      ret = new Ident();

    // Value stays the raw text in every branch, so a StringLiteral keeps its quotes; the parsed
    // number goes to NumVal.
    ret.Value = val;
    ret.Line = tok.Line;
    return ret;
  }
}
}

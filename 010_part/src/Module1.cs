/*
 * Builds two lexer types at run time with Reflection.Emit in the shared module mdl: Line splits
 * one source line into Token objects, and Lexer reads a file and runs a Line over each of its
 * lines. Line() must run first, because Lexer() fetches the finished Line type by name through asm
 * and emits calls to its constructor and Analyze. Sequence points tie the emitted IL to lines of
 * doc2 for Line and doc3 for Lexer. addstr and addasm append to the shared impstr and impasm
 * arrays.
 */
using tokenizer.AST.Stmts;
using tokenizer.AST.Tokens;
using System;
using System.Reflection;
using System.Reflection.Emit;
using System.Resources;
using System.Diagnostics.SymbolStore;
using System.Text.RegularExpressions;

internal sealed partial class Module1
{
	public static AssemblyName asmName;
	/// <summary>
	/// Must own mdl, since Lexer() finds the finished Line type through it.
	/// </summary>
	public static AssemblyBuilder asm;
	public static ModuleBuilder mdl;
	public static IResourceWriter resw;
	private static ISymbolDocumentWriter doc;
	private static ISymbolDocumentWriter doc2;
	private static ISymbolDocumentWriter doc3;
	/// <summary>
	/// Starts empty rather than null, so the first addstr resizes it from 0 to 1 slot.
	/// </summary>
	public static string[] impstr = new string[0];
	public static Assembly[] impasm = new Assembly[0];

	/// <summary>
	/// Grows the array by one slot per call, copying all earlier entries.
	/// </summary>
	public static void addstr(string str)
	{
		Array.Resize(ref impstr, impstr.Length + 1);
		impstr[impstr.Length - 1] = str;
	}

	public static void addasm(Assembly asm)
	{
		Array.Resize(ref impasm, impasm.Length + 1);
		impasm[impasm.Length - 1] = asm;
	}

	/// <summary>
	/// Defines Line, whose Analyze splits a source line into tokens at spaces and tabs. A run
	/// between double quotes stays inside its word, quotes and spaces included, and an unclosed
	/// quote runs to the end of the line; empty words are dropped, so a blank line gives no tokens.
	/// </summary>
	public static void Line()
	{
		TypeBuilder NewT = mdl.DefineType("tokenizer.Lexer.Line", TypeAttributes.Public, typeof(object));
		NewT.DefineDefaultConstructor(MethodAttributes.Public);
		// Instance method Stmt Analyze(Stmt stm, string str). IL argument 0 is this, so stm is
		// Ldarg_1 and str is Ldarg_2; parameter position 0 is the return value.
		MethodBuilder Analyze = NewT.DefineMethod("Analyze", MethodAttributes.Public, typeof(Stmt), new Type[] {typeof(Stmt), typeof(string)});
		Analyze.DefineParameter(0, ParameterAttributes.Retval, "");
		Analyze.DefineParameter(1, ParameterAttributes.None, "stm");
		Analyze.DefineParameter(2, ParameterAttributes.None, "str");
		ILGenerator il = Analyze.GetILGenerator();
		// Locals: matches 0, toks 1, i 2, tok 3.
		LocalBuilder matches = il.DeclareLocal(typeof(MatchCollection));
		matches.SetLocalSymInfo("matches");
		LocalBuilder toks = il.DeclareLocal(typeof(Token[]));
		toks.SetLocalSymInfo("toks");
		LocalBuilder i = il.DeclareLocal(typeof(int));
		i.SetLocalSymInfo("i");
		LocalBuilder tok = il.DeclareLocal(typeof(Token));
		tok.SetLocalSymInfo("tok");
		il.MarkSequencePoint(doc2, 5, 1, 5, 100);
		il.Emit(OpCodes.Ldarg_2);
		// Each token is a maximal run of non-space, non-tab, non-quote characters and quoted
		// sections, so say "hi there"! gives the two tokens say and "hi there"!.
		il.Emit(OpCodes.Ldstr, "(?:\"[^\"]*\"?|[^ \\t\"])+");
		il.Emit(OpCodes.Call, typeof(Regex).GetMethod("Matches", new Type[] {typeof(string), typeof(string)}));
		il.Emit(OpCodes.Stloc, 0);
		il.MarkSequencePoint(doc2, 6, 1, 6, 100);
		il.Emit(OpCodes.Ldloc, 0);
		il.Emit(OpCodes.Callvirt, typeof(MatchCollection).GetProperty("Count").GetGetMethod());
		// Sized to the match count, so a blank line gives an empty array and the loop body never
		// runs.
		il.Emit(OpCodes.Newarr, typeof(Token));
		il.Emit(OpCodes.Stloc, 1);
		il.MarkSequencePoint(doc2, 7, 1, 7, 100);
		il.Emit(OpCodes.Ldc_I4, 0);
		il.Emit(OpCodes.Stloc, 2);
		Label loop = il.DefineLabel();
		Label test = il.DefineLabel();
		il.Emit(OpCodes.Br, test);
		il.MarkLabel(loop);
		il.MarkSequencePoint(doc2, 9, 1, 9, 100);
		il.Emit(OpCodes.Ldloc, 0);
		il.Emit(OpCodes.Ldloc, 2);
		il.Emit(OpCodes.Callvirt, typeof(MatchCollection).GetProperty("Item", new Type[] {typeof(int)}).GetGetMethod());
		il.Emit(OpCodes.Callvirt, typeof(Capture).GetProperty("Value").GetGetMethod());
		// Each token starts as the base Token class holding the match text;
		// TokenOptimizer.Optimize is what builds typed tokens from this Value and Line.
		il.Emit(OpCodes.Newobj, typeof(Token).GetConstructor(new Type[] {typeof(string)}));
		il.Emit(OpCodes.Stloc, 3);
		il.MarkSequencePoint(doc2, 10, 1, 10, 100);
		il.Emit(OpCodes.Ldloc, 3);
		il.Emit(OpCodes.Ldarg_1);
		il.Emit(OpCodes.Ldfld, typeof(Stmt).GetField("Line"));
		// stm.Line must be set before Analyze is called; Lexer.Analyze sets it just before its
		// call.
		il.Emit(OpCodes.Stfld, typeof(Token).GetField("Line"));
		il.MarkSequencePoint(doc2, 11, 1, 11, 100);
		il.Emit(OpCodes.Ldloc, 1);
		il.Emit(OpCodes.Ldloc, 2);
		il.Emit(OpCodes.Ldloc, 3);
		il.Emit(OpCodes.Stelem_Ref);
		il.MarkSequencePoint(doc2, 12, 1, 12, 100);
		il.Emit(OpCodes.Ldloc, 2);
		il.Emit(OpCodes.Ldc_I4, 1);
		il.Emit(OpCodes.Add);
		il.Emit(OpCodes.Stloc, 2);
		il.MarkLabel(test);
		il.MarkSequencePoint(doc2, 8, 1, 8, 100);
		il.Emit(OpCodes.Ldloc, 2);
		il.Emit(OpCodes.Ldloc, 1);
		il.Emit(OpCodes.Ldlen);
		// Ldlen yields a native unsigned length; Conv_I4 makes it int32 for the signed Blt against
		// i.
		il.Emit(OpCodes.Conv_I4);
		il.Emit(OpCodes.Blt, loop);
		il.MarkSequencePoint(doc2, 14, 1, 14, 100);
		il.Emit(OpCodes.Ldarg_1);
		il.Emit(OpCodes.Ldloc, 1);
		// Replaces any earlier stm.Tokens; Analyze changes stm and returns that same object.
		il.Emit(OpCodes.Stfld, typeof(Stmt).GetField("Tokens"));
		il.MarkSequencePoint(doc2, 15, 1, 15, 100);
		il.Emit(OpCodes.Ldarg_1);
		il.Emit(OpCodes.Ret);
		// Lexer() can fetch Line from asm only after this.
		NewT.CreateType();
	}

	/// <summary>
	/// Defines Lexer, whose Analyze reads a file and makes one statement per line, numbered from 1,
	/// blank lines included. Line() must have run first.
	/// </summary>
	public static void Lexer()
	{
		Type LineT = asm.GetType("tokenizer.Lexer.Line");
		TypeBuilder NewT = mdl.DefineType("tokenizer.Lexer.Lexer", TypeAttributes.Public, typeof(object));
		NewT.DefineDefaultConstructor(MethodAttributes.Public);
		MethodBuilder Analyze = NewT.DefineMethod("Analyze", MethodAttributes.Public, typeof(StmtSet), new Type[] {typeof(string)});
		Analyze.DefineParameter(0, ParameterAttributes.Retval, "");
		Analyze.DefineParameter(1, ParameterAttributes.None, "path");
		ILGenerator il = Analyze.GetILGenerator();
		// Locals: lines 0, stmts 1, ln 2, i 3, stm 4, set 5.
		LocalBuilder lines = il.DeclareLocal(typeof(string[]));
		lines.SetLocalSymInfo("lines");
		LocalBuilder stmts = il.DeclareLocal(typeof(Stmt[]));
		stmts.SetLocalSymInfo("stmts");
		LocalBuilder ln = il.DeclareLocal(LineT);
		ln.SetLocalSymInfo("ln");
		LocalBuilder i = il.DeclareLocal(typeof(int));
		i.SetLocalSymInfo("i");
		LocalBuilder stm = il.DeclareLocal(typeof(Stmt));
		stm.SetLocalSymInfo("stm");
		LocalBuilder set = il.DeclareLocal(typeof(StmtSet));
		set.SetLocalSymInfo("set");
		il.MarkSequencePoint(doc3, 5, 1, 5, 100);
		il.Emit(OpCodes.Ldarg_1);
		// A missing file throws when Analyze runs, not when the type is built; ReadAllLines
		// removes the line breaks.
		il.Emit(OpCodes.Call, typeof(System.IO.File).GetMethod("ReadAllLines", new Type[] {typeof(string)}));
		il.Emit(OpCodes.Stloc, 0);
		il.MarkSequencePoint(doc3, 6, 1, 6, 100);
		il.Emit(OpCodes.Ldloc, 0);
		il.Emit(OpCodes.Ldlen);
		il.Emit(OpCodes.Conv_I4);
		il.Emit(OpCodes.Newarr, typeof(Stmt));
		il.Emit(OpCodes.Stloc, 1);
		il.MarkSequencePoint(doc3, 7, 1, 7, 100);
		il.Emit(OpCodes.Newobj, LineT.GetConstructor(Type.EmptyTypes));
		il.Emit(OpCodes.Stloc, 2);
		il.MarkSequencePoint(doc3, 8, 1, 8, 100);
		il.Emit(OpCodes.Ldc_I4, 0);
		il.Emit(OpCodes.Stloc, 3);
		Label loop = il.DefineLabel();
		Label test = il.DefineLabel();
		il.Emit(OpCodes.Br, test);
		il.MarkLabel(loop);
		il.MarkSequencePoint(doc3, 10, 1, 10, 100);
		il.Emit(OpCodes.Newobj, typeof(Stmt).GetConstructor(Type.EmptyTypes));
		il.Emit(OpCodes.Stloc, 4);
		il.MarkSequencePoint(doc3, 11, 1, 11, 100);
		// Line is i + 1, so a four-line file gives statements 1 to 4.
		il.Emit(OpCodes.Ldloc, 4);
		il.Emit(OpCodes.Ldloc, 3);
		il.Emit(OpCodes.Ldc_I4, 1);
		il.Emit(OpCodes.Add);
		il.Emit(OpCodes.Stfld, typeof(Stmt).GetField("Line"));
		il.MarkSequencePoint(doc3, 12, 1, 12, 100);
		// The array and index are pushed before ln, stm and lines[i], so Stelem_Ref stores the
		// Stmt that Analyze returns at stmts[i].
		il.Emit(OpCodes.Ldloc, 1);
		il.Emit(OpCodes.Ldloc, 3);
		il.Emit(OpCodes.Ldloc, 2);
		il.Emit(OpCodes.Ldloc, 4);
		il.Emit(OpCodes.Ldloc, 0);
		il.Emit(OpCodes.Ldloc, 3);
		il.Emit(OpCodes.Ldelem_Ref);
		il.Emit(OpCodes.Callvirt, LineT.GetMethod("Analyze"));
		il.Emit(OpCodes.Stelem_Ref);
		il.MarkSequencePoint(doc3, 13, 1, 13, 100);
		il.Emit(OpCodes.Ldloc, 3);
		il.Emit(OpCodes.Ldc_I4, 1);
		il.Emit(OpCodes.Add);
		il.Emit(OpCodes.Stloc, 3);
		il.MarkLabel(test);
		il.MarkSequencePoint(doc3, 9, 1, 9, 100);
		il.Emit(OpCodes.Ldloc, 3);
		il.Emit(OpCodes.Ldloc, 1);
		il.Emit(OpCodes.Ldlen);
		il.Emit(OpCodes.Conv_I4);
		il.Emit(OpCodes.Blt, loop);
		il.MarkSequencePoint(doc3, 15, 1, 15, 100);
		il.Emit(OpCodes.Newobj, typeof(StmtSet).GetConstructor(Type.EmptyTypes));
		il.Emit(OpCodes.Stloc, 5);
		il.MarkSequencePoint(doc3, 16, 1, 16, 100);
		il.Emit(OpCodes.Ldloc, 5);
		il.Emit(OpCodes.Ldloc, 1);
		// There is one Stmt per file line, blank ones included, so an empty file gives an empty
		// Stmts array.
		il.Emit(OpCodes.Stfld, typeof(StmtSet).GetField("Stmts"));
		il.MarkSequencePoint(doc3, 17, 1, 17, 100);
		il.Emit(OpCodes.Ldloc, 5);
		il.Emit(OpCodes.Ret);
		NewT.CreateType();
	}
}

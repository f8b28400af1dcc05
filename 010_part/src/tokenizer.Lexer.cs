/*
 * Emits a debuggable library assembly with Reflection.Emit and saves it to disk. Main creates the
 * assembly, a module with symbol output, a resource writer and three symbol documents, keeping
 * them in class-level fields. It then runs addstr, addasm, Line and Lexer, and only afterwards
 * adds the version attributes and saves.
 */
using tokenizer.AST;
using System;
using System.Diagnostics;
using System.Reflection;
using System.Reflection.Emit;
using System.Resources;
using System.Diagnostics.SymbolStore;

internal sealed partial class Module1
{ 
	[STAThread()]
	public static void Main()
	{
		asmName = new AssemblyName("tokenizer.Lexer");
		asmName.Version = new Version(11, 1, 2, 0);
		// Save-only access lets the assembly be written to disk but not run in this process.
		asm = AppDomain.CurrentDomain.DefineDynamicAssembly(asmName, AssemblyBuilderAccess.Save, @"E:\Code\lordeto\compiler\");
        // The final true argument turns on symbol output, which the DefineDocument calls below
        // need.
        mdl = asm.DefineDynamicModule(asmName.Name + ".dll", asmName.Name + ".dll", true);
		resw = mdl.DefineResource("tokenizer.Lexer.resources", "Description");
		doc = mdl.DefineDocument(@"E:\Code\lordeto\compiler\tokenizer.Lexer.txt", Guid.Empty, Guid.Empty, Guid.Empty);
		doc2 = mdl.DefineDocument(@"E:\Code\lordeto\compiler\line.txt", Guid.Empty, Guid.Empty, Guid.Empty);
		doc3 = mdl.DefineDocument(@"E:\Code\lordeto\compiler\lexer.txt", Guid.Empty, Guid.Empty, Guid.Empty);
		addstr("tokenizer.Lexer");
		addasm(asm); 
		// Combining Default with DisableOptimizations marks the output for debugging with JIT
		// optimization turned off.
		asm.SetCustomAttribute(new CustomAttributeBuilder(typeof(DebuggableAttribute).GetConstructor(new Type[] {typeof(DebuggableAttribute.DebuggingModes)}), new object[] {DebuggableAttribute.DebuggingModes.Default | DebuggableAttribute.DebuggingModes.DisableOptimizations})); 
		Line();
		Lexer();
		asm.SetCustomAttribute(new CustomAttributeBuilder(typeof(AssemblyFileVersionAttribute).GetConstructor(new Type[] {typeof(string)}), new object[] {"11.1.2.0"}));
		asm.SetCustomAttribute(new CustomAttributeBuilder(typeof(AssemblyProductAttribute).GetConstructor(new Type[] {typeof(string)}), new object[] {"tokenizer.Lexer"}));
		asm.SetCustomAttribute(new CustomAttributeBuilder(typeof(AssemblyTitleAttribute).GetConstructor(new Type[] {typeof(string)}), new object[] {"tokenizer.Lexer"}));
		asm.SetCustomAttribute(new CustomAttributeBuilder(typeof(AssemblyDescriptionAttribute).GetConstructor(new Type[] {typeof(string)}), new object[] {"tokenizer.Lexer"})); 
		// This comes after the attribute calls because the unmanaged version resource is built
		// from the assembly's attributes.
		asm.DefineVersionInfoResource();
		// Writes the module file named above, so every type defined on it should be finished
		// before this point.
		asm.Save(asmName.Name + ".dll");
	}
}

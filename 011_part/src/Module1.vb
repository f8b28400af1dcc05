' Builds a console executable at runtime with Reflection.Emit and saves it to disk instead of
' running it. Main defines one type with a static method and emits IL for it. That IL fills a
' RichTextBox, echoes its text to the console, writes the text to a desktop file and waits for a
' key. Main then completes the type, marks the method as the entry point and saves the file.
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Reflection.Emit

Module Module1

    <STAThread>
    Sub Main()

        Dim an As New AssemblyName()
        an.Name = "virtrtb"

        ' Save access lets the assembly be written to the given directory, but it cannot be
        ' executed in this process.
        Dim assemblyBuilder As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(an, AssemblyBuilderAccess.Save, "D:\Code\iconnet\")

        Dim moduleBuilder As ModuleBuilder = assemblyBuilder.DefineDynamicModule(an.Name, an.Name & ".exe")

        Dim typeBuilder As TypeBuilder = moduleBuilder.DefineType("Module1", TypeAttributes.Public Or TypeAttributes.AutoClass)

        ' FamANDAssem (2) Or Family (4) gives 6, which is the Public access value.
        Dim methodBuilder As MethodBuilder = typeBuilder.DefineMethod("main", MethodAttributes.FamANDAssem Or MethodAttributes.Family Or MethodAttributes.Static, GetType(Void), Type.EmptyTypes)

        Dim ilGenerator As ILGenerator = methodBuilder.GetILGenerator()

        ilGenerator.DeclareLocal(GetType(System.Windows.Forms.RichTextBox))
        ilGenerator.Emit(OpCodes.Newobj, GetType(System.Windows.Forms.RichTextBox).GetConstructor(Type.EmptyTypes))
        ilGenerator.Emit(OpCodes.Stloc, 0)
        ilGenerator.Emit(OpCodes.Ldloc, 0)
        ilGenerator.Emit(OpCodes.Ldstr, "Hello World of Winforms")
        ilGenerator.Emit(OpCodes.Callvirt, GetType(System.Windows.Forms.RichTextBox).GetMethod("set_Text", New Type() {GetType(String)}))
        ' Local indices follow declaration order, so this string becomes local 1.
        ilGenerator.DeclareLocal(GetType(String))
        ilGenerator.Emit(OpCodes.Ldloc, 0)
        ilGenerator.Emit(OpCodes.Callvirt, GetType(System.Windows.Forms.RichTextBox).GetMethod("get_Text", Type.EmptyTypes))
        ilGenerator.Emit(OpCodes.Stloc, 1)
        ilGenerator.Emit(OpCodes.Ldloc, 1)
        ilGenerator.Emit(OpCodes.Call, GetType(System.Console).GetMethod("WriteLine", New Type() {GetType(String)}))
        ' Pushes the enum's integer value; GetFolderPath then leaves the path string for
        ' Path.Combine.
        ilGenerator.Emit(OpCodes.Ldc_I4, CInt(Environment.SpecialFolder.Desktop))
        ilGenerator.Emit(OpCodes.Call, GetType(Environment).GetMethod("GetFolderPath", New Type() {GetType(Environment.SpecialFolder)}))
        ilGenerator.Emit(OpCodes.Ldstr, "test.txt")
        ilGenerator.Emit(OpCodes.Call, GetType(System.IO.Path).GetMethod("Combine", New Type() {GetType(String), GetType(String)}))
        ilGenerator.Emit(OpCodes.Ldloc, 1)
        ilGenerator.Emit(OpCodes.Call, GetType(System.IO.File).GetMethod("WriteAllText", New Type() {GetType(String), GetType(String)}))
        ilGenerator.Emit(OpCodes.Call, GetType(System.Console).GetMethod("ReadKey", Type.EmptyTypes))
        ' ReadKey's returned value is dropped so the stack is empty at Ret.
        ilGenerator.Emit(OpCodes.Pop)
        ilGenerator.Emit(OpCodes.Ret)
        ' The type must be completed here, before Save writes the assembly.
        typeBuilder.CreateType()
        assemblyBuilder.SetEntryPoint(methodBuilder)
        assemblyBuilder.Save(an.Name & ".exe")
    End Sub

End Module

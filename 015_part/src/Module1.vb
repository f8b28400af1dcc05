' Builds, at run time, a console executable whose only method constructs an XML tree with LINQ to
' XML, prints it and waits for a key, then saves that executable to disk. Main creates a save-only
' dynamic assembly, a module and a public type, then emits IL into a static method one instruction
' at a time, keeping every intermediate value in a numbered local. The type is created before the
' entry point is set and the assembly saved. The generated program prints Root holding
' Record/Value (attribute id 1, text "A Value") and Counter/Count (text 1).
Imports System.Reflection
Imports System.Reflection.Emit

Module Module1

    Public Sub Main()

        ' Create a dynamic assembly in the current application domain,
        ' and allow it to be saved to disk.
        Dim newName As AssemblyName = New AssemblyName("XMLProg")

        ' AssemblyBuilderAccess.Save lets the assembly be written out but not run in this process;
        ' the third argument is the directory that Save writes into.
        Dim newAssembly As AssemblyBuilder = _
            AppDomain.CurrentDomain.DefineDynamicAssembly(newName, AssemblyBuilderAccess.Save, _
                "D:\Code\iconnet\")

        ' Define a dynamic module in the assembly.
        Dim newModule As ModuleBuilder = newAssembly.DefineDynamicModule(newName.Name, newName.Name & ".exe")

        ' Define a type in the module.
        Dim Module1Builder As TypeBuilder = newModule.DefineType("Module1", TypeAttributes.Public Or TypeAttributes.AutoClass)

        Dim mbMain As MethodBuilder
        ' OR-ing FamANDAssem (2) and Family (4) gives 6, the value of MethodAttributes.Public, so
        ' main is emitted as a public static method with no parameters that returns nothing, the
        ' shape an entry point takes.
        mbMain = Module1Builder.DefineMethod("main", MethodAttributes.FamANDAssem Or MethodAttributes.Family Or MethodAttributes.Static, _
            GetType(Void), Type.EmptyTypes)

        ' All IL below goes into main's body through this generator; each value pushed is stored,
        ' consumed by a call or popped, so the stack is empty when Ret is reached.
        Dim ILout As ILGenerator = mbMain.GetILGenerator()

        ' Locals are numbered in the order DeclareLocal is called, so every later Stloc and Ldloc
        ' index assumes this exact sequence. Inserting a local earlier shifts all the indices that
        ' follow it. Each index is passed as a Short, the two-byte operand that Stloc and Ldloc take.
        ilout.DeclareLocal(GetType(XName))
        ' XName.Get is static, so Call is used; its two string arguments are pushed in parameter
        ' order, and the returned name goes into local 0.
        ilout.Emit(OpCodes.Ldstr, "Root")
        ilout.Emit(OpCodes.Ldstr, "")
        ilout.Emit(OpCodes.Call, (GetType(XName).GetMethod("Get", New Type() {GetType(String), GetType(String)})))
        ilout.Emit(OpCodes.Stloc, CShort(0))
        ilout.DeclareLocal(GetType(XElement))
        ilout.Emit(OpCodes.Ldloc, CShort(0))
        ' Newobj consumes the XName on the stack and leaves the new element on it; this Root
        ' element stays in local 1 until it is printed.
        ilout.Emit(OpCodes.Newobj, GetType(XElement).GetConstructor(New Type() {GetType(XName)}))
        ilout.Emit(OpCodes.Stloc, CShort(1))
        ilout.DeclareLocal(GetType(XName))
        ilout.Emit(OpCodes.Ldstr, "Record")
        ilout.Emit(OpCodes.Ldstr, "")
        ilout.Emit(OpCodes.Call, GetType(XName).GetMethod("Get", New Type() {GetType(String), GetType(String)}))
        ilout.Emit(OpCodes.Stloc, CShort(2))
        ilout.DeclareLocal(GetType(XElement))
        ilout.Emit(OpCodes.Ldloc, CShort(2))
        ilout.Emit(OpCodes.Newobj, GetType(XElement).GetConstructor(New Type() {GetType(XName)}))
        ilout.Emit(OpCodes.Stloc, CShort(3))

        ilout.DeclareLocal(GetType(XName))
        ilout.Emit(OpCodes.Ldstr, "Value")
        ilout.Emit(OpCodes.Ldstr, "")
        ilout.Emit(OpCodes.Call, GetType(XName).GetMethod("Get", New Type() {GetType(String), GetType(String)}))
        ilout.Emit(OpCodes.Stloc, CShort(4))
        ilout.DeclareLocal(GetType(XElement))
        ilout.Emit(OpCodes.Ldloc, CShort(4))
        ilout.Emit(OpCodes.Newobj, GetType(XElement).GetConstructor(New Type() {GetType(XName)}))
        ilout.Emit(OpCodes.Stloc, CShort(5))
        ilout.DeclareLocal(GetType(XName))
        ilout.Emit(OpCodes.Ldstr, "id")
        ilout.Emit(OpCodes.Ldstr, "")
        ilout.Emit(OpCodes.Call, GetType(XName).GetMethod("Get", New Type() {GetType(String), GetType(String)}))
        ilout.Emit(OpCodes.Stloc, CShort(6))

        ilout.DeclareLocal(GetType(Integer))
        ' Locals 7 and 8 turn the integer 1 into an Object to match the XAttribute(XName, Object)
        ' constructor, so the attribute's text becomes "1".
        ilout.Emit(OpCodes.Ldc_I4, 1)
        ilout.Emit(OpCodes.Stloc, CShort(7))
        ilout.DeclareLocal(GetType(Object))
        ilout.Emit(OpCodes.Ldloc, CShort(7))
        ilout.Emit(OpCodes.Box, GetType(Integer))
        ilout.Emit(OpCodes.Stloc, CShort(8))
        ilout.DeclareLocal(GetType(XAttribute))
        ilout.Emit(OpCodes.Ldloc, CShort(6))
        ilout.Emit(OpCodes.Ldloc, CShort(8))
        ilout.Emit(OpCodes.Newobj, GetType(XAttribute).GetConstructor(New Type() {GetType(XName), GetType(Object)}))
        ilout.Emit(OpCodes.Stloc, CShort(9))

        ilout.DeclareLocal(GetType(Object))
        ilout.Emit(OpCodes.Ldloc, CShort(9))
        ' Box on a reference type leaves the reference unchanged, so local 10 holds the same
        ' attribute typed as Object, ready for Add(Object).
        ilout.Emit(OpCodes.Box, GetType(XAttribute))
        ilout.Emit(OpCodes.Stloc, CShort(10))
        ilout.Emit(OpCodes.Ldloc, CShort(5))
        ilout.Emit(OpCodes.Ldloc, CShort(10))
        ' Callvirt pops the target element (local 5, Value) and the argument; Add returns nothing,
        ' so the stack is empty again afterwards.
        ilout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("Add", New Type() {GetType(Object)}))
        ilout.Emit(OpCodes.Ldloc, CShort(5))
        ilout.Emit(OpCodes.Ldstr, "A Value")
        ' Setting Value replaces the element's child nodes with this text but keeps the id
        ' attribute added just before.
        ilout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("set_Value", New Type() {GetType(String)}))
        ilout.DeclareLocal(GetType(Object))
        ilout.Emit(OpCodes.Ldloc, CShort(5))
        ilout.Emit(OpCodes.Box, GetType(XElement))
        ilout.Emit(OpCodes.Stloc, CShort(11))
        ilout.Emit(OpCodes.Ldloc, CShort(3))
        ilout.Emit(OpCodes.Ldloc, CShort(11))
        ' Value goes under Record here, and Record goes under Root below, giving the path
        ' Root/Record/Value.
        ilout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("Add", New Type() {GetType(Object)}))

        ilout.DeclareLocal(GetType(Object))
        ilout.Emit(OpCodes.Ldloc, CShort(3))
        ilout.Emit(OpCodes.Box, GetType(XElement))
        ilout.Emit(OpCodes.Stloc, CShort(12))
        ilout.Emit(OpCodes.Ldloc, CShort(1))
        ilout.Emit(OpCodes.Ldloc, CShort(12))
        ilout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("Add", New Type() {GetType(Object)}))

        ilout.DeclareLocal(GetType(XName))
        ' The second branch, Counter/Count, follows the same pattern using locals 13 to 18.
        ilout.Emit(OpCodes.Ldstr, "Counter")
        ilout.Emit(OpCodes.Ldstr, "")
        ilout.Emit(OpCodes.Call, GetType(XName).GetMethod("Get", New Type() {GetType(String), GetType(String)}))
        ilout.Emit(OpCodes.Stloc, CShort(13))
        ilout.DeclareLocal(GetType(XElement))
        ilout.Emit(OpCodes.Ldloc, CShort(13))
        ilout.Emit(OpCodes.Newobj, GetType(XElement).GetConstructor(New Type() {GetType(XName)}))
        ilout.Emit(OpCodes.Stloc, CShort(14))
        ilout.DeclareLocal(GetType(XName))
        ilout.Emit(OpCodes.Ldstr, "Count")
        ilout.Emit(OpCodes.Ldstr, "")
        ilout.Emit(OpCodes.Call, GetType(XName).GetMethod("Get", New Type() {GetType(String), GetType(String)}))
        ilout.Emit(OpCodes.Stloc, CShort(15))
        ilout.DeclareLocal(GetType(XElement))
        ilout.Emit(OpCodes.Ldloc, CShort(15))
        ilout.Emit(OpCodes.Newobj, GetType(XElement).GetConstructor(New Type() {GetType(XName)}))
        ilout.Emit(OpCodes.Stloc, CShort(16))

        ilout.Emit(OpCodes.Ldloc, CShort(16))
        ilout.Emit(OpCodes.Ldstr, "1")
        ilout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("set_Value", New Type() {GetType(String)}))

        ilout.DeclareLocal(GetType(Object))
        ilout.Emit(OpCodes.Ldloc, CShort(16))
        ilout.Emit(OpCodes.Box, GetType(XElement))
        ilout.Emit(OpCodes.Stloc, CShort(17))
        ilout.Emit(OpCodes.Ldloc, CShort(14))
        ilout.Emit(OpCodes.Ldloc, CShort(17))
        ilout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("Add", New Type() {GetType(Object)}))

        ilout.DeclareLocal(GetType(Object))
        ilout.Emit(OpCodes.Ldloc, CShort(14))
        ilout.Emit(OpCodes.Box, GetType(XElement))
        ilout.Emit(OpCodes.Stloc, CShort(18))
        ilout.Emit(OpCodes.Ldloc, CShort(1))
        ilout.Emit(OpCodes.Ldloc, CShort(18))
        ' Counter is attached to Root after Record, so it follows Record in the printed output.
        ilout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("Add", New Type() {GetType(Object)}))

        ilout.DeclareLocal(GetType(String))
        ilout.Emit(OpCodes.Ldloc, CShort(1))
        ' ToString on the root yields the whole tree as indented XML text, which is stored in
        ' local 19.
        ilout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("ToString", Type.EmptyTypes))
        ilout.Emit(OpCodes.Stloc, CShort(19))

        ilout.Emit(OpCodes.Ldloc, CShort(19))
        ilout.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))
        ' ReadKey keeps the console window open; the ConsoleKeyInfo it returns is discarded by Pop
        ' so the stack is empty at Ret.
        ilout.Emit(OpCodes.Call, GetType(Console).GetMethod("ReadKey", Type.EmptyTypes))
        ilout.Emit(OpCodes.Pop)
        ilout.Emit(OpCodes.Ret)

        ' CreateType completes the type and its method body before the entry point is set and the
        ' assembly saved.
        Module1Builder.CreateType()

        ' Marking main as the entry point makes the saved file start there; the name passed to
        ' Save matches the file name given to DefineDynamicModule, so the module is written as
        ' XMLProg.exe into the directory chosen at creation.
        newAssembly.SetEntryPoint(mbMain)
        ' Save the assembly to disk.
        newAssembly.Save(newName.Name & ".exe")

    End Sub

End Module

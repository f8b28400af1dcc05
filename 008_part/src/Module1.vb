' Builds a console program with Reflection.Emit and saves it as an executable on disk. The program
' asks for a, b and c, solves a x squared plus b x plus c equals zero with the quadratic formula,
' prints both roots and waits for a key. Main defines the dynamic assembly, its module, a type and
' a static parameterless method. It emits that method's IL step by step, bakes the type, marks the
' method as entry point and saves. The generated code keeps every value in numbered locals, so
' each Ldloc and Stloc index must match the order of the DeclareLocal calls.
Imports System.Reflection
Imports System.AppDomain
Imports System.Reflection.Emit

Module Module1

    Sub Main()
        Dim demoAssemblyName As New AssemblyName("quadsolver")
        ' With AssemblyBuilderAccess.Save the assembly can only be written to the given directory,
        ' not run in this process.
        Dim demoAssembly = CurrentDomain.DefineDynamicAssembly(demoAssemblyName, AssemblyBuilderAccess.Save, "D:\Code\misanix\")
        ' The module's file name matches the file later passed to Save, so the module and manifest
        ' end up in that one executable.
        Dim demoModule = demoAssembly.DefineDynamicModule(demoAssemblyName.Name, demoAssemblyName.Name & ".exe")
        Dim demoType = demoModule.DefineType("Module1", TypeAttributes.Public Or TypeAttributes.AutoClass)

        Dim demoMethod = demoType.DefineMethod("main", MethodAttributes.Public Or MethodAttributes.Static, GetType(Void), Type.EmptyTypes)
        Dim demoMethodIL = demoMethod.GetILGenerator

        ' Locals get indices in declaration order: 0 is a string scratch slot, 1 a working double,
        ' 2 to 4 hold a, b and c, and 5 and 6 the two roots.
        demoMethodIL.DeclareLocal(GetType(String))
        demoMethodIL.DeclareLocal(GetType(Double))
        demoMethodIL.DeclareLocal(GetType(Double))
        demoMethodIL.DeclareLocal(GetType(Double))
        demoMethodIL.DeclareLocal(GetType(Double))
        demoMethodIL.DeclareLocal(GetType(Double))
        demoMethodIL.DeclareLocal(GetType(Double))

        demoMethodIL.Emit(OpCodes.Ldstr, "Enter a")
        demoMethodIL.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))
        demoMethodIL.Emit(OpCodes.Call, GetType(Console).GetMethod("ReadLine", Type.EmptyTypes))
        demoMethodIL.Emit(OpCodes.Stloc, 0)
        demoMethodIL.Emit(OpCodes.Ldloc, 0)
        demoMethodIL.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToDouble", New Type() {GetType(String)}))
        demoMethodIL.Emit(OpCodes.Stloc, 2)

        demoMethodIL.Emit(OpCodes.Ldstr, "Enter b")
        demoMethodIL.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))
        demoMethodIL.Emit(OpCodes.Call, GetType(Console).GetMethod("ReadLine", Type.EmptyTypes))
        demoMethodIL.Emit(OpCodes.Stloc, 0)
        demoMethodIL.Emit(OpCodes.Ldloc, 0)
        demoMethodIL.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToDouble", New Type() {GetType(String)}))
        demoMethodIL.Emit(OpCodes.Stloc, 3)

        demoMethodIL.Emit(OpCodes.Ldstr, "Enter c")
        demoMethodIL.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))
        demoMethodIL.Emit(OpCodes.Call, GetType(Console).GetMethod("ReadLine", Type.EmptyTypes))
        demoMethodIL.Emit(OpCodes.Stloc, 0)
        demoMethodIL.Emit(OpCodes.Ldloc, 0)
        demoMethodIL.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToDouble", New Type() {GetType(String)}))
        demoMethodIL.Emit(OpCodes.Stloc, 4)

        ' Declared after the input code, this is still the eighth local, index 7, and holds 2a.
        demoMethodIL.DeclareLocal(GetType(Double))

        demoMethodIL.Emit(OpCodes.Ldc_R8, CDbl(2))
        demoMethodIL.Emit(OpCodes.Ldloc, 2)
        demoMethodIL.Emit(OpCodes.Mul)
        demoMethodIL.Emit(OpCodes.Stloc, 7)

        demoMethodIL.DeclareLocal(GetType(Double))

        ' Local 8 becomes 4a, then 4ac; for a=1, b=-3, c=2 it is 8.
        demoMethodIL.Emit(OpCodes.Ldc_R8, CDbl(4))
        demoMethodIL.Emit(OpCodes.Ldloc, 2)
        demoMethodIL.Emit(OpCodes.Mul)
        demoMethodIL.Emit(OpCodes.Stloc, 8)
        demoMethodIL.Emit(OpCodes.Ldloc, 8)
        demoMethodIL.Emit(OpCodes.Ldloc, 4)
        demoMethodIL.Emit(OpCodes.Mul)
        demoMethodIL.Emit(OpCodes.Stloc, 8)

        demoMethodIL.DeclareLocal(GetType(Double))

        ' Local 9 holds b squared, 9 in the example.
        demoMethodIL.Emit(OpCodes.Ldloc, 3)
        demoMethodIL.Emit(OpCodes.Ldloc, 3)
        demoMethodIL.Emit(OpCodes.Mul)
        demoMethodIL.Emit(OpCodes.Stloc, 9)

        demoMethodIL.DeclareLocal(GetType(Double))

        ' Local 10 holds -b, 3 in the example.
        demoMethodIL.Emit(OpCodes.Ldc_R8, CDbl(-1))
        demoMethodIL.Emit(OpCodes.Ldloc, 3)
        demoMethodIL.Emit(OpCodes.Mul)
        demoMethodIL.Emit(OpCodes.Stloc, 10)

        ' First root is (-b + sqrt(b*b - 4ac)) / 2a, built up in local 1: sqrt(9 - 8) = 1, so (3 +
        ' 1) / 2 = 2. A negative discriminant makes Math.Sqrt return NaN, and a = 0 divides by
        ' zero, giving Infinity or NaN rather than an exception.
        demoMethodIL.Emit(OpCodes.Ldloc, 9)
        demoMethodIL.Emit(OpCodes.Ldloc, 8)
        demoMethodIL.Emit(OpCodes.Sub)
        demoMethodIL.Emit(OpCodes.Stloc, 1)
        demoMethodIL.Emit(OpCodes.Ldloc, 1)
        demoMethodIL.Emit(OpCodes.Call, GetType(Math).GetMethod("Sqrt", New Type() {GetType(Double)}))
        demoMethodIL.Emit(OpCodes.Stloc, 1)
        demoMethodIL.Emit(OpCodes.Ldloc, 10)
        demoMethodIL.Emit(OpCodes.Ldloc, 1)
        demoMethodIL.Emit(OpCodes.Add)
        demoMethodIL.Emit(OpCodes.Stloc, 1)
        demoMethodIL.Emit(OpCodes.Ldloc, 1)
        demoMethodIL.Emit(OpCodes.Ldloc, 7)
        demoMethodIL.Emit(OpCodes.Div)
        demoMethodIL.Emit(OpCodes.Stloc, 1)
        demoMethodIL.Emit(OpCodes.Ldloc, 1)
        demoMethodIL.Emit(OpCodes.Stloc, 5)

        ' The discriminant is recomputed rather than reused. The sign is flipped for the second
        ' root, (3 - 1) / 2 = 1 in the example.
        demoMethodIL.Emit(OpCodes.Ldloc, 9)
        demoMethodIL.Emit(OpCodes.Ldloc, 8)
        demoMethodIL.Emit(OpCodes.Sub)
        demoMethodIL.Emit(OpCodes.Stloc, 1)
        demoMethodIL.Emit(OpCodes.Ldloc, 1)
        demoMethodIL.Emit(OpCodes.Call, GetType(Math).GetMethod("Sqrt", New Type() {GetType(Double)}))
        demoMethodIL.Emit(OpCodes.Stloc, 1)
        demoMethodIL.Emit(OpCodes.Ldloc, 10)
        demoMethodIL.Emit(OpCodes.Ldloc, 1)
        demoMethodIL.Emit(OpCodes.Sub)
        demoMethodIL.Emit(OpCodes.Stloc, 1)
        demoMethodIL.Emit(OpCodes.Ldloc, 1)
        demoMethodIL.Emit(OpCodes.Ldloc, 7)
        demoMethodIL.Emit(OpCodes.Div)
        demoMethodIL.Emit(OpCodes.Stloc, 1)
        demoMethodIL.Emit(OpCodes.Ldloc, 1)
        demoMethodIL.Emit(OpCodes.Stloc, 6)

        demoMethodIL.DeclareLocal(GetType(String))
        ' The message grows in local 11 through two-argument String.Concat calls, with each root
        ' formatted into local 0 first; the example prints "The answers to x are 2 and 1".
        demoMethodIL.Emit(OpCodes.Ldstr, "The answers to x are ")
        demoMethodIL.Emit(OpCodes.Stloc, 11)
        demoMethodIL.Emit(OpCodes.Ldloc, 5)
        demoMethodIL.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToString", New Type() {GetType(Double)}))
        demoMethodIL.Emit(OpCodes.Stloc, 0)
        demoMethodIL.Emit(OpCodes.Ldloc, 11)
        demoMethodIL.Emit(OpCodes.Ldloc, 0)
        demoMethodIL.Emit(OpCodes.Call, GetType(String).GetMethod("Concat", New Type() {GetType(String), GetType(String)}))
        demoMethodIL.Emit(OpCodes.Stloc, 11)
        demoMethodIL.Emit(OpCodes.Ldloc, 11)
        demoMethodIL.Emit(OpCodes.Ldstr, " and ")
        demoMethodIL.Emit(OpCodes.Call, GetType(String).GetMethod("Concat", New Type() {GetType(String), GetType(String)}))
        demoMethodIL.Emit(OpCodes.Stloc, 11)
        demoMethodIL.Emit(OpCodes.Ldloc, 6)
        demoMethodIL.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToString", New Type() {GetType(Double)}))
        demoMethodIL.Emit(OpCodes.Stloc, 0)
        demoMethodIL.Emit(OpCodes.Ldloc, 11)
        demoMethodIL.Emit(OpCodes.Ldloc, 0)
        demoMethodIL.Emit(OpCodes.Call, GetType(String).GetMethod("Concat", New Type() {GetType(String), GetType(String)}))
        demoMethodIL.Emit(OpCodes.Stloc, 11)

        demoMethodIL.Emit(OpCodes.Ldloc, 11)

        demoMethodIL.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))
        ' ReadKey pushes a ConsoleKeyInfo, which Pop discards so the stack is empty at Ret, as a
        ' void method requires.
        demoMethodIL.Emit(OpCodes.Call, GetType(Console).GetMethod("ReadKey", Type.EmptyTypes))
        demoMethodIL.Emit(OpCodes.Pop)
        demoMethodIL.Emit(OpCodes.Ret)

        ' CreateType completes the type, so it is finished before the assembly is saved.
        demoType.CreateType()

        ' Setting the entry point explicitly lets the lowercase "main" start the saved executable.
        demoAssembly.SetEntryPoint(demoMethod)
        demoAssembly.Save(demoAssemblyName.Name & ".exe")

    End Sub
End Module

''' <summary>
''' Builds a small console program at run time with Reflection.Emit and writes it to disk as an
''' executable instead of running it. Main creates a saveable dynamic assembly, one module and one
''' public type, then emits the IL of a single static void method one instruction at a time,
''' declaring locals as it goes. The emitted program prints a greeting and the sum, difference,
''' product and quotient of two integers. It then prints facts about a fixed string and a double
''' sum, reads a number, prints its square root and waits for a key. After the IL is complete the
''' type is baked, the emitted method becomes the entry point, and the assembly is saved under the
''' module's file name.
''' </summary>
Module Module1

    ''' <summary>
    ''' Locals in the emitted method are numbered by the order of the DeclareLocal calls, so every
    ''' Stloc and Ldloc index below depends on that order, and inserting a new DeclareLocal anywhere
    ''' shifts every later index. CreateType runs only after the final Ret is emitted, and the
    ''' assembly is saved last.
    ''' </summary>
    Sub Main()
        'Create assembly
        Dim domain As AppDomain = AppDomain.CurrentDomain
        Dim assemblyName As System.Reflection.AssemblyName = New System.Reflection.AssemblyName("asm")
        ' With Save access the assembly can be written to disk but not executed in this process,
        ' so the generated code only runs from the saved exe. The third argument is the directory
        ' the file is written to.
        Dim assembly As System.Reflection.Emit.AssemblyBuilder = domain.DefineDynamicAssembly(assemblyName, System.Reflection.Emit.AssemblyBuilderAccess.Save, "D:\Code\iconnet\")

        'Create DynamicAssembly
        ' Define a dynamic module in "assembly".
        Dim mod1 As System.Reflection.Emit.ModuleBuilder = assembly.DefineDynamicModule(assemblyName.Name, assemblyName.Name & ".exe")

        ' Define a runtime class with specified name and attributes.             
        Dim newType As System.Reflection.Emit.TypeBuilder = mod1.DefineType("Module1", System.Reflection.TypeAttributes.Public Or System.Reflection.TypeAttributes.AutoClass)

        ' Define the "Main" method.             
        Dim mainMethod As System.Reflection.Emit.MethodBuilder = newType.DefineMethod("main", System.Reflection.MethodAttributes.FamANDAssem Or System.Reflection.MethodAttributes.[Static] Or System.Reflection.MethodAttributes.Family, GetType(System.Void), System.Type.EmptyTypes)

        ' All IL below goes through this one generator, and instructions run in the order they are
        ' emitted; the evaluation stack has to be empty when Ret is reached.
        Dim generato As System.Reflection.Emit.ILGenerator = mainMethod.GetILGenerator()

        'Start of method code
        generato.Emit(System.Reflection.Emit.OpCodes.Ldstr, "Hello World")
        ' WriteLine(String) pops the string pushed just above, leaving the stack empty again.
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.String")}))

        'Variable Declaration and value
        generato.DeclareLocal(System.Type.GetType("System.Int32"))
        generato.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 3)                                                                                            'Load integer (32bit) value 3 onto the stack
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 0)                                                                                          'Store value from the stack into local variable at position 0

        ' The second declared local is index 1 and holds 2, so locals 0 and 1 are the operands a=3
        ' and b=2 for all the arithmetic below.
        generato.DeclareLocal(System.Type.GetType("System.Int32"))
        generato.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 2)
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 1)

        'Variable Addition
        generato.DeclareLocal(System.Type.GetType("System.Int32"))
        ' Local 2 is a shared scratch slot: each of the four operations stores its result there
        ' and reloads it for printing, so each block overwrites the previous result. Here 3 + 2
        ' gives 5.
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 0)                                                                                             'Load value of variable a
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 1)                                                                                             'Load value of variable b
        generato.Emit(System.Reflection.Emit.OpCodes.Add)                                                                                                  'Add values 
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 2)                                                                                             'Store value into local variable
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 2)
        ' Picks the WriteLine(Int32) overload so the int32 on the stack is printed directly as a
        ' number.
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.Int32")}))

        'Variable Subtraction
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 0)                                                                                             'Load value of variable a
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 1)                                                                                             'Load value of variable b
        ' 3 - 2 prints 1.
        generato.Emit(System.Reflection.Emit.OpCodes.Sub)                                                                                                  'Subtract values 
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 2)                                                                                             'Store value into local variable
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 2)
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.Int32")}))

        'Variable Multiplication
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 0)                                                                                             'Load value of variable a
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 1)                                                                                             'Load value of variable b
        ' 3 * 2 prints 6.
        generato.Emit(System.Reflection.Emit.OpCodes.Mul)                                                                                                  'Multiply values 
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 2)                                                                                             'Store value into local variable
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 2)
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.Int32")}))

        'Variable Division
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 0)                                                                                             'Load value of variable a
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 1)                                                                                             'Load value of variable b
        ' Div on two int32 values is signed integer division truncating toward zero, so 3 / 2
        ' prints 1, not 1.5; a zero divisor would throw DivideByZeroException.
        generato.Emit(System.Reflection.Emit.OpCodes.Div)                                                                                                  'Divide values 
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 2)                                                                                             'Store value into local variable
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 2)
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.Int32")}))

        'String Handling
        generato.DeclareLocal(System.Type.GetType("System.String"))
        ' This string becomes local 3 because it is the fourth local declared.
        generato.Emit(System.Reflection.Emit.OpCodes.Ldstr, "I am Alex Sample")                                                                            'Load string onto the stack
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 3)                                                                                             'Store value from the stack into local variable at position 3

        'Store length of string in variable
        generato.DeclareLocal(System.Type.GetType("System.Int32"))
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 3)
        ' get_Length is the compiled getter of String.Length; it takes only the instance from the
        ' stack and pushes the count as int32, which lands in local 4. For this constant text the
        ' count is 16.
        generato.Emit(System.Reflection.Emit.OpCodes.Callvirt, System.Type.GetType("System.String").GetMethod("get_Length", System.Type.EmptyTypes))           'Return length of string
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 4)

        generato.DeclareLocal(System.Type.GetType("System.String"))
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 4)
        ' Convert.ToString(Int32) turns 16 into "16" so it can be joined with other strings.
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Convert").GetMethod("ToString", New System.Type() {System.Type.GetType("System.Int32")}))                                                                                            'Convert Int to string
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 5)

        generato.Emit(System.Reflection.Emit.OpCodes.Ldstr, "The length of the previous string is ")
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 5)
        generato.Emit(System.Reflection.Emit.OpCodes.Ldstr, " chars long")
        ' The three arguments are pushed in parameter order, left, middle, right, giving "The
        ' length of the previous string is 16 chars long".
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.String").GetMethod("Concat", New System.Type() {System.Type.GetType("System.String"), System.Type.GetType("System.String"), System.Type.GetType("System.String")}))          'Concatenate strings
        ' Local 5 is reused: the bare number string is replaced by the full sentence, which is
        ' what gets printed later.
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 5)

        'Handling Chars
        generato.DeclareLocal(System.Type.GetType("System.Int32"))                                                                                         'Declare local var index
        ' The last valid index is Length - 1, so for 16 chars it is 15. An empty string would give
        ' -1, and get_Chars would throw.
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 4)                                                                                             'Load Length onto stack
        generato.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 1)                                                                                            'Load 1 onto stack
        generato.Emit(System.Reflection.Emit.OpCodes.Sub)                                                                                                  'Subtract 1 from Length
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 6)                                                                                             'Store result into index

        generato.DeclareLocal(System.Type.GetType("System.Char"))                                                                                          'Declare local var for char
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 3)                                                                                             'Load String onto stack
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 6)                                                                                             'Load index onto stack
        generato.Emit(System.Reflection.Emit.OpCodes.Callvirt, System.Type.GetType("System.String").GetMethod("get_Chars", New System.Type() {System.Type.GetType("System.Int32")}))                                                    'Return character at 'index' in string
        ' The char is stored in local 7, declared just before as the eighth local.
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 7)

        generato.DeclareLocal(System.Type.GetType("System.String"))
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 7)
        ' Convert.ToString(Char) yields a one-character string so it fits the two-string Concat
        ' below.
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Convert").GetMethod("ToString", New System.Type() {System.Type.GetType("System.Char")}))                                                                                            'Convert Char to string
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 8)

        generato.DeclareLocal(System.Type.GetType("System.String"))                                                                                       'Declaring variable
        generato.Emit(System.Reflection.Emit.OpCodes.Ldstr, "The last char of the string is ")
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 8)
        ' Uses the two-string Concat overload; the result goes to local 9, the tenth declared,
        ' while local 8 keeps the lone character.
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.String").GetMethod("Concat", New System.Type() {System.Type.GetType("System.String"), System.Type.GetType("System.String")}))          'Concatenate strings
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 9)


        'Printing
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 3)
        ' Output order is the raw string, then the length sentence in local 5, then the last-char
        ' sentence in local 9.
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.String")}))

        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 5)
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.String")}))

        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 9)
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.String")}))

        'Copying int variable
        generato.DeclareLocal(System.Type.GetType("System.Int32"))
        ' Copies a by value into local 10, which then prints 3; later stores to either slot would
        ' not affect the other.
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 0)
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 10)

        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 10)
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.Int32")}))

        'Doubles
        generato.DeclareLocal(System.Type.GetType("System.Double"))
        ' Ldc_R8 pushes 64-bit floating constants, so Add works on doubles here and the result,
        ' about 3.68, is stored in local 11.
        generato.Emit(System.Reflection.Emit.OpCodes.Ldc_R8, 1.23)
        generato.Emit(System.Reflection.Emit.OpCodes.Ldc_R8, 2.45)
        generato.Emit(System.Reflection.Emit.OpCodes.Add)
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 11)

        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 11)
        ' WriteLine(Double) formats the value using the current culture.
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.Double")}))

        'Reading input
        generato.Emit(System.Reflection.Emit.OpCodes.Ldstr, "Enter a number")
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.String")}))
        generato.DeclareLocal(System.Type.GetType("System.String"))
        ' ReadLine pushes the typed line, or Nothing at end of input, and it is stored in local
        ' 12.
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("ReadLine", System.Type.EmptyTypes))
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 12)

        generato.DeclareLocal(System.Type.GetType("System.Double"))
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 12)                 'Load String
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Double").GetMethod("Parse", New System.Type() {System.Type.GetType("System.String")}))                             'Parse to convert to a double
        ' Double.Parse follows the current culture's number format; non-numeric text or Nothing
        ' throws when the saved program runs and ends it, since no exception block is emitted.
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 13)

        generato.DeclareLocal(System.Type.GetType("System.Double"))
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 13)
        ' Sqrt of an input of 16 gives 4; a negative input gives NaN rather than an exception.
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Math").GetMethod("Sqrt", New System.Type() {System.Type.GetType("System.Double")}))
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 14)

        generato.DeclareLocal(System.Type.GetType("System.String"))
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 14)
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Convert").GetMethod("ToString", New System.Type() {System.Type.GetType("System.Double")}))                                                                                            'Convert Double to string
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 15)

        generato.DeclareLocal(System.Type.GetType("System.String"))
        generato.Emit(System.Reflection.Emit.OpCodes.Ldstr, "The answer is ")
        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 15)
        ' With an input of 16 this yields "The answer is 4".
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.String").GetMethod("Concat", New System.Type() {System.Type.GetType("System.String"), System.Type.GetType("System.String")}))          'Concatenate strings
        generato.Emit(System.Reflection.Emit.OpCodes.Stloc, 16)

        generato.Emit(System.Reflection.Emit.OpCodes.Ldloc, 16)
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("WriteLine", New System.Type() {System.Type.GetType("System.String")}))
        ' ReadKey keeps the console open until a key is pressed and pushes a ConsoleKeyInfo the
        ' program does not use.
        generato.Emit(System.Reflection.Emit.OpCodes.Call, System.Type.GetType("System.Console").GetMethod("ReadKey", System.Type.EmptyTypes))
        ' Pop discards that value so the stack is empty at Ret, as a void method requires.
        generato.Emit(System.Reflection.Emit.OpCodes.Pop)

        ' Ret ends the emitted method, so it has to remain the last instruction before CreateType
        ' bakes the type.
        generato.Emit(System.Reflection.Emit.OpCodes.Ret)

        'Create type
        newType.CreateType()

        'Set entry point
        assembly.SetEntryPoint(mainMethod)

        'Save assembly
        assembly.Save(assemblyName.Name & ".exe")
    End Sub
End Module

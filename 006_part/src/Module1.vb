Imports System.Reflection
Imports System.Reflection.Emit

''' <summary>
''' Builds a dynamic assembly holding a type with four static arithmetic helpers and an entry point,
''' then writes it to disk as an executable.
''' </summary>
Module Module1

    ''' <summary>
    ''' The steps here run only at build time; the saved program runs the emitted IL later, in the
    ''' order it was emitted.
    ''' </summary>
    Sub Main()
        'SECTION 1: DECLARATION OF CLASSES AND METHODS.
        'Here we declare the elements our program will generate.
        Dim name As New AssemblyName("arit")
        Dim ab As AssemblyBuilder

        'We create a new assembly.
        ab = System.AppDomain.CurrentDomain.DefineDynamicAssembly(name, _
                                              AssemblyBuilderAccess.Save, "D:\Code\misanix\")

        'These hold the main method and its IL generator, which are defined later.
        Dim mbmain As MethodBuilder
        Dim ilg As ILGenerator

        Dim mbadd As MethodBuilder
        Dim ilgadd As ILGenerator
        ' The module's file name must match the name passed to Save, so that the module is written
        ' into the saved executable.
        Dim modb As ModuleBuilder = ab.DefineDynamicModule(name.Name, name.Name + ".exe")

        ' This type belongs to the generated assembly, not to this tool, even though it has the
        ' same name.
        Dim tb As TypeBuilder = modb.DefineType("Module1", TypeAttributes.Public Or TypeAttributes.AutoClass)

        'We define the method.
        mbadd = tb.DefineMethod("add", MethodAttributes.FamANDAssem Or MethodAttributes.Family Or MethodAttributes.Static, GetType(Double), New Type() {GetType(Double), GetType(Double)})

        'We get the ILgenerator for the method.
        ilgadd = mbadd.GetILGenerator()

        'Here we declare a local variable in the method.
        ilgadd.DeclareLocal(GetType(Double))
        'We are putting stuff on the stack,using ldarg.x. We are loading the argument of the method.
        ilgadd.Emit(OpCodes.Ldarg, 0)

        ' Argument 0 is the value pushed first by the caller, so subtract and divide compute first
        ' minus second and first over second.
        ilgadd.Emit(OpCodes.Ldarg, 1)
        'We are adding them together.
        ilgadd.Emit(OpCodes.Add)

        'We are storing the result on the stack in the local variable.
        ilgadd.Emit(OpCodes.Stloc, 0)
        'We load the local variable "Result" into the stack.
        ilgadd.Emit(OpCodes.Ldloc, 0)
        'And we return it.The function ends.
        ilgadd.Emit(OpCodes.Ret)

        'The following logic is exactly the same as adding.Only we are subtracting instead.
        Dim mbsub As MethodBuilder
        Dim ilgsub As ILGenerator
        ' FamANDAssem (2) Or Family (4) gives 6, the same value as MethodAttributes.Public.
        mbsub = tb.DefineMethod("subtract", MethodAttributes.FamANDAssem Or MethodAttributes.Family Or MethodAttributes.Static, GetType(Double), New Type() {GetType(Double), GetType(Double)})
        ilgsub = mbsub.GetILGenerator()
        ilgsub.DeclareLocal(GetType(Double))
        ilgsub.Emit(OpCodes.Ldarg, 0)
        ilgsub.Emit(OpCodes.Ldarg, 1)
        ilgsub.Emit(OpCodes.Sub)
        ilgsub.Emit(OpCodes.Stloc, 0)
        ilgsub.Emit(OpCodes.Ldloc, 0)
        ilgsub.Emit(OpCodes.Ret)

        'The following logic is exactly the same as adding.Only we are multiplying instead.
        Dim mbmult As MethodBuilder
        Dim ilgmult As ILGenerator
        mbmult = tb.DefineMethod("multiply", MethodAttributes.FamANDAssem Or MethodAttributes.Family Or MethodAttributes.Static, GetType(Double), New Type() {GetType(Double), GetType(Double)})
        ilgmult = mbmult.GetILGenerator()
        ilgmult.DeclareLocal(GetType(Double))
        ilgmult.Emit(OpCodes.Ldarg, 0)
        ilgmult.Emit(OpCodes.Ldarg, 1)
        ilgmult.Emit(OpCodes.Mul)
        ilgmult.Emit(OpCodes.Stloc, 0)
        ilgmult.Emit(OpCodes.Ldloc, 0)
        ilgmult.Emit(OpCodes.Ret)

        'The following logic is exactly the same as adding.Only we are dividing instead.
        Dim mbdiv As MethodBuilder
        Dim ilgdiv As ILGenerator
        mbdiv = tb.DefineMethod("divide", MethodAttributes.FamANDAssem Or MethodAttributes.Family Or MethodAttributes.Static, GetType(Double), New Type() {GetType(Double), GetType(Double)})
        ilgdiv = mbdiv.GetILGenerator()
        ilgdiv.DeclareLocal(GetType(Double))
        ilgdiv.Emit(OpCodes.Ldarg, 0)
        ilgdiv.Emit(OpCodes.Ldarg, 1)
        ' Double division does not throw on a zero divisor: 5 / 0 gives Infinity and 0 / 0 gives
        ' NaN.
        ilgdiv.Emit(OpCodes.Div)
        ilgdiv.Emit(OpCodes.Stloc, 0)
        ilgdiv.Emit(OpCodes.Ldloc, 0)
        ilgdiv.Emit(OpCodes.Ret)

        'Now we define the main function.
        mbmain = tb.DefineMethod("main", MethodAttributes.FamANDAssem Or MethodAttributes.Family Or MethodAttributes.Static, GetType(Void), Type.EmptyTypes)

        ' Local slots are numbered in DeclareLocal order: 0 is the input string, 1 is the result,
        ' 2 is num1, 3 is num2 and 4 is the output string. Moving a declaration shifts every index
        ' used below.
        ilg = mbmain.GetILGenerator()
        ilg.DeclareLocal(GetType(String))
        ilg.DeclareLocal(GetType(Double))

        'SECTION 2: LOADING CONSTANTS.
        'Here we simply load strings and numbers to the stack,to be used later(In other operations)
        'First we load a string:"Enter num1" in the stack.
        ilg.Emit(OpCodes.Ldstr, "Enter num1")


        'We call "Console.WriteLine()".We load the string(Parameter) into the stack.
        ilg.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))

        'We call "Console.ReadLine()".
        ilg.Emit(OpCodes.Call, GetType(Console).GetMethod("ReadLine", Type.EmptyTypes))

        'The "ReadLine()" method returns the number entered by the user.This return value is stored in the stack,so we take it out of the stack and store it in our local variable called "num1".
        'Note that this number that was entered is a string because it can also contain letters and symbols,so we must convert it to a double.
        ilg.Emit(OpCodes.Stloc, 0)

        'We declare another local variable called "num1int".We use this to store"num1" as a double after conversion.
        ilg.DeclareLocal(GetType(Double))

        'Next we load the local variable containing the string "num1",into the stack.
        ilg.Emit(OpCodes.Ldloc, 0)

        'We call "Convert.ToDouble()",and convert our string into a double.The double is returned to the stack,so we can process it.
        ilg.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToDouble", New Type() {GetType(String)}))

        'We store the double in our local variable called "num1int".
        ilg.Emit(OpCodes.Stloc, 2)

        'SECTION 3:"num2".
        'Doing the same for "num2".
        ilg.Emit(OpCodes.Ldstr, "Enter num2")
        ilg.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))
        ilg.Emit(OpCodes.Call, GetType(Console).GetMethod("ReadLine", Type.EmptyTypes))

        ' Reusing slot 0 is fine here, because the first input has already been converted into
        ' slot 2.
        ilg.Emit(OpCodes.Stloc, 0)
        ilg.DeclareLocal(GetType(Double))
        ilg.Emit(OpCodes.Ldloc, 0)
        ilg.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToDouble", New Type() {GetType(String)}))
        ilg.Emit(OpCodes.Stloc, 3)

        ilg.DeclareLocal(GetType(String))

        'SECTION 4:PERFORMING OPERATIONS.
        'Now we load the two numbers for the add operation.
        ilg.Emit(OpCodes.Ldloc, 2)
        ' With inputs 7 and 2, the four lines printed are 9, 5, 14 and 3.5.
        ilg.Emit(OpCodes.Ldloc, 3)

        'We call our previously created method called "add".
        'The result of the method is returned to the stack.
        ilg.Emit(OpCodes.Call, mbadd)

        'We store the answer to the add operation in our local variable called "temp".
        ilg.Emit(OpCodes.Stloc, 1)

        'We convert it to a string to be used to print in the next stage.
        ilg.Emit(OpCodes.Ldloc, 1)
        ilg.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToString", New Type() {GetType(Double)}))
        ' Slots 1 and 4 are overwritten for each operation, so each result must be printed before
        ' the next call.
        ilg.Emit(OpCodes.Stloc, 4)

        'SECTION 5:PRINTING OUT THE ANSWER.
        ilg.Emit(OpCodes.Ldloc, 4)

        'We output the addition,using Console.WriteLine.
        ilg.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))
        ' These two loads are the arguments for the subtract call below.
        ilg.Emit(OpCodes.Ldloc, 2)
        ilg.Emit(OpCodes.Ldloc, 3)

        'The rest of the methods follow the pattern defined above.

        'First we call the methods to perform the operations,then we convert the answer to a string,store it,then print it out.

        ilg.Emit(OpCodes.Call, mbsub)
        ilg.Emit(OpCodes.Stloc, 1)
        ilg.Emit(OpCodes.Ldloc, 1)
        ilg.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToString", New Type() {GetType(Double)}))
        ilg.Emit(OpCodes.Stloc, 4)
        ilg.Emit(OpCodes.Ldloc, 4)
        ilg.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))
        ilg.Emit(OpCodes.Ldloc, 2)
        ilg.Emit(OpCodes.Ldloc, 3)
        ilg.Emit(OpCodes.Call, mbmult)
        ilg.Emit(OpCodes.Stloc, 1)
        ilg.Emit(OpCodes.Ldloc, 1)
        ilg.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToString", New Type() {GetType(Double)}))
        ilg.Emit(OpCodes.Stloc, 4)
        ilg.Emit(OpCodes.Ldloc, 4)
        ilg.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))
        ilg.Emit(OpCodes.Ldloc, 2)
        ilg.Emit(OpCodes.Ldloc, 3)
        ilg.Emit(OpCodes.Call, mbdiv)
        ilg.Emit(OpCodes.Stloc, 1)
        ilg.Emit(OpCodes.Ldloc, 1)
        ilg.Emit(OpCodes.Call, GetType(Convert).GetMethod("ToString", New Type() {GetType(Double)}))
        ilg.Emit(OpCodes.Stloc, 4)
        ilg.Emit(OpCodes.Ldloc, 4)
        ilg.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", New Type() {GetType(String)}))

        'We add the last line that reads key,and pop the stack afterward.
        ilg.Emit(OpCodes.Call, GetType(Console).GetMethod("ReadKey", Type.EmptyTypes))
        ' ReadKey returns a ConsoleKeyInfo, so it is popped to leave the stack empty before a void
        ' return.
        ilg.Emit(OpCodes.Pop)
        ilg.Emit(OpCodes.Ret)
        ' The type must be created before the assembly is saved.
        tb.CreateType()
        ab.SetEntryPoint(mbmain)

        ' The file is written to the directory given to DefineDynamicAssembly.
        ab.Save(name.Name + ".exe")

    End Sub

End Module

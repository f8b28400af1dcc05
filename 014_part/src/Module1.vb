Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports System.Reflection
Imports System.Reflection.Emit


''' <summary>
''' This tool writes a separate executable with its own type, also named Module1, and does not run
''' it. Nothing it generates is loaded or executed in this process.
''' </summary>
Module Module1

    ''' <summary>
    ''' The emitted IL gets its local slots from the order of the DeclareLocal calls. The order here
    ''' is 0 XElement root, 1 string, 2 XElement Type, 3 string, 4 XElement Title, 5 string, 6
    ''' XElement URL, 7 string. Every Ldloc and Stloc index below is hard-coded to that order, so
    ''' inserting, removing or moving a DeclareLocal call means renumbering every later index. When
    ''' the generated program runs, XElement.Load throws if the file is missing or is not
    ''' well-formed XML. XPathSelectElement returns Nothing when no element matches, and the
    ''' callvirt to get_Value then fails with a NullReferenceException. So the file must have a Type
    ''' child under its root, and Page children holding Title and URL elements whose id attribute is
    ''' 2.
    ''' </summary>
    Sub Main()

        '********************************************************
        '* Create a DynamicAssembly and DynamicModule to define *
        '* the class and Main method in.                        *
        '********************************************************
        Dim assembName As New AssemblyName("XMLOread")
        ' AssemblyBuilderAccess.Save lets the assembly be written to disk but not executed here.
        ' The directory argument is where Save later writes the file. That directory is separate
        ' from the path the generated program loads its XML from.
        Dim assembB As AssemblyBuilder = _
        System.AppDomain.CurrentDomain.DefineDynamicAssembly(assembName, _
                                            AssemblyBuilderAccess.Save, _
                                            "D:\Code\lordeto\")

        ' The module file name is the same name that is later passed to Save. That way the
        ' manifest is written into this module and the result is a single .exe. If the two names
        ' differed, Save would write the manifest to its own file next to the module.
        Dim modB As ModuleBuilder = assembB.DefineDynamicModule( _
        assembName.Name, assembName.Name & ".exe")

        '**************************************************************
        '* Define a public class named "Module1" in the assembly.     *
        '**************************************************************
        Dim typeB As TypeBuilder = modB.DefineType("Module1", _
        TypeAttributes.Class Or TypeAttributes.Public Or TypeAttributes.AutoClass)

        '**************************************************************
        '* Define a Shared method named "main" in the class.          *
        '**************************************************************
        Dim methodMainB As MethodBuilder = typeB.DefineMethod("main", _
        MethodAttributes.Public Or MethodAttributes.Static, GetType(Void), Type.EmptyTypes)

        '**************************************************************
        '* Retrieve an ILGenerator instance specific to this method. *
        '**************************************************************
        Dim ILout As ILGenerator = methodMainB.GetILGenerator()

        '******************************************************************
        '* Emit the IL that populates an XElement named 'element'         *
        '******************************************************************

        'Declare a local XElement called 'element' and store a reference
        ILout.DeclareLocal(GetType(XElement))

        'Load the string address onto the evaluation stack 
        ILout.Emit(OpCodes.Ldstr, "D:\Code\lordeto\programming-xml.xml")

        'Call the static Load method in the XElement class. The string is popped off the stack and
        'passed to the function, the return value is put on the stack,
        'ready to be stored in a local variable
        ILout.Emit(OpCodes.Call, GetType(XElement).GetMethod("Load", {GetType(String)}))
        'Store the return value in the local XElement named
        'element. Figuring out which local variable is
        'which is done with a simple number, 0 for first local, 1 for the second etc...
        ILout.Emit(OpCodes.Stloc, 0)
        '******************************************************************

        '******************************************************************
        '* Emit the IL to create and populate a string variable called X  *
        '******************************************************************

        ' Create a local (string).
        ILout.DeclareLocal(GetType(String))

        ' Récupération de la valeur de la XElement
        ILout.Emit(OpCodes.Ldloc, 0)

        'Call the ToString method 
        ILout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("ToString", Type.EmptyTypes))
        ' Initialise X locale avec la valeur retournée.
        ILout.Emit(OpCodes.Stloc, 1)

        '******************************************************************
        '* Emit the IL that prints a string to the console                *
        '******************************************************************

        'First push the thing to write, onto the stack
        ILout.Emit(OpCodes.Ldloc, 1)
        'Then call the Write Line Method, printing out the string
        ILout.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", {GetType(String)}))
        '******************************************************************

        '******************************************************************
        '* Emit IL that declares and populates an XElement holding the    *
        '* Type element                                                   *
        '******************************************************************
        'Declare a local of type XElement
        ILout.DeclareLocal(GetType(XElement))

        'Load the first argument, the XElement named 'element'
        ILout.Emit(OpCodes.Ldloc, 0)

        'Load the second argument, the string "Type"
        ILout.Emit(OpCodes.Ldstr, "Type")

        'Call the XPathSelectElement Method. The two arguments are popped off the stack and passed to the method
        'the return value is put on the stack. 
        ILout.Emit(OpCodes.Call, GetType(System.Xml.XPath.Extensions).GetMethod("XPathSelectElement", {GetType(XElement), GetType(String)}))

        'Now, we have the return value, an XElement, on the stack, so we store it in the locally defined variable containing the same type
        ILout.Emit(OpCodes.Stloc, 2)
        '******************************************************************

        '******************************************************************
        '* Read out a value from the XElement you ended up with above     *
        '******************************************************************

        'First create a string local variable
        ILout.DeclareLocal(GetType(String))

        'Push the object referred to by the local variable holding
        'the Type XElement, onto the evaluation stack
        ILout.Emit(OpCodes.Ldloc, 2)

        ' Call the Value getter and store the value on the stack
        ILout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("get_Value", Type.EmptyTypes))

        'Pop the value of the stack and store it in our local string variable
        ILout.Emit(OpCodes.Stloc, 3)
        '******************************************************************
        '* Prefix that value with a label                                 *
        '******************************************************************

        'Push the first string to the stack
        ILout.Emit(OpCodes.Ldstr, "File Type: ")
        'Push the second string to the stack
        ILout.Emit(OpCodes.Ldloc, 3)
        'Call the static concat method which joins two strings
        'Storing the returned new string on the evaluation stack
        ILout.Emit(OpCodes.Call, GetType(String).GetMethod("Concat", {GetType(String), GetType(String)}))
        'Pop that string off the stack, storing it in our local string variable
        ILout.Emit(OpCodes.Stloc, 3)
        '******************************************************************

        '******************************************************************
        '* Print that new string to the console                           *
        '******************************************************************

        ILout.Emit(OpCodes.Ldloc, 3)
        'Then call the Write Line Method, printing out the string
        ILout.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", {GetType(String)}))

        '******************************************************************
        '******************************************************************
        '* Emit IL that declares and populates an XElement holding the    *
        '* Title element of page 2                                        *
        '******************************************************************
        'Declare a local of type XElement
        ILout.DeclareLocal(GetType(XElement))

        'Load the first argument, the XElement named 'element'
        ILout.Emit(OpCodes.Ldloc, 0)

        'Load the second argument, the XPath of the title
        ILout.Emit(OpCodes.Ldstr, "Page/Title[@id=2]")

        'Call the XPathSelectElement Method. The two arguments are popped off the stack and passed to the method
        'the return value is put on the stack. 
        ILout.Emit(OpCodes.Call, GetType(System.Xml.XPath.Extensions).GetMethod("XPathSelectElement", {GetType(XElement), GetType(String)}))

        'Now, we have the return value, an XElement, on the stack, so we store it in the locally defined variable containing the same type
        ILout.Emit(OpCodes.Stloc, 4)
        '******************************************************************

        '******************************************************************
        '* Read out a value from the XElement you ended up with above     *
        '******************************************************************

        'First create a string local variable
        ILout.DeclareLocal(GetType(String))

        'Push the object referred to by the local variable holding
        'the Title XElement, onto the evaluation stack
        ILout.Emit(OpCodes.Ldloc, 4)

        ' Call the Value getter and store the value on the stack
        ILout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("get_Value", Type.EmptyTypes))

        'Pop the value of the stack and store it in our local string variable
        ILout.Emit(OpCodes.Stloc, 5)
        '******************************************************************
        '* Prefix that value with a label                                 *
        '******************************************************************

        'Push the first string to the stack
        ILout.Emit(OpCodes.Ldstr, "Title: ")
        'Push the second string to the stack
        ILout.Emit(OpCodes.Ldloc, 5)
        'Call the static concat method which joins two strings
        'Storing the returned new string on the evaluation stack
        ILout.Emit(OpCodes.Call, GetType(String).GetMethod("Concat", {GetType(String), GetType(String)}))
        'Pop that string off the stack, storing it in our local string variable
        ILout.Emit(OpCodes.Stloc, 5)
        '******************************************************************

        '******************************************************************
        '* Print that new string to the console                           *
        '******************************************************************

        ILout.Emit(OpCodes.Ldloc, 5)
        'Then call the Write Line Method, printing out the string
        ILout.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", {GetType(String)}))


        '******************************************************************
        '* Emit IL that declares and populates an XElement holding the    *
        '* URL element of page 2                                          *
        '******************************************************************
        'Declare a local of type XElement
        ILout.DeclareLocal(GetType(XElement))

        'Load the first argument, the XElement named 'element'
        ILout.Emit(OpCodes.Ldloc, 0)

        'Load the second argument, the XPath of the URL
        ILout.Emit(OpCodes.Ldstr, "Page/URL[@id=2]")

        'Call the XPathSelectElement Method. The two arguments are popped off the stack and passed to the method
        'the return value is put on the stack. 
        ILout.Emit(OpCodes.Call, GetType(System.Xml.XPath.Extensions).GetMethod("XPathSelectElement", {GetType(XElement), GetType(String)}))

        'Now, we have the return value, an XElement, on the stack, so we store it in the locally defined variable containing the same type
        ILout.Emit(OpCodes.Stloc, 6)
        '******************************************************************

        '******************************************************************
        '* Read out a value from the XElement you ended up with above     *
        '******************************************************************

        'First create a string local variable
        ILout.DeclareLocal(GetType(String))

        'Push the object referred to by the local variable holding
        'the URL XElement, onto the evaluation stack
        ILout.Emit(OpCodes.Ldloc, 6)

        ' Call the Value getter and store the value on the stack
        ILout.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("get_Value", Type.EmptyTypes))

        'Pop the value of the stack and store it in our local string variable
        ILout.Emit(OpCodes.Stloc, 7)
        '******************************************************************
        '* Prefix that value with a label                                 *
        '******************************************************************

        'Push the first string to the stack
        ILout.Emit(OpCodes.Ldstr, "URL: ")
        'Push the second string to the stack
        ILout.Emit(OpCodes.Ldloc, 7)
        'Call the static concat method which joins two strings
        'Storing the returned new string on the evaluation stack
        ILout.Emit(OpCodes.Call, GetType(String).GetMethod("Concat", {GetType(String), GetType(String)}))
        'Pop that string off the stack, storing it in our local string variable
        ILout.Emit(OpCodes.Stloc, 7)
        '******************************************************************

        '******************************************************************
        '* Print that new string to the console                           *
        '******************************************************************

        ILout.Emit(OpCodes.Ldloc, 7)
        'Then call the Write Line Method, printing out the string
        ILout.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", {GetType(String)}))

        'Wait for a key press, then return
        ILout.Emit(OpCodes.Call, GetType(Console).GetMethod("ReadKey", Type.EmptyTypes))
        ' ReadKey returns a ConsoleKeyInfo value. A void method must return with an empty
        ' evaluation stack, so that value is discarded first. Without this Pop, the generated
        ' program fails with an invalid program error when main is compiled.
        ILout.Emit(OpCodes.Pop)
        ' This Ret must be the last instruction emitted into main, because everything after it
        ' would be unreachable. Each block above leaves the stack empty after its Stloc or
        ' WriteLine call, so at this point the stack holds nothing.
        ILout.Emit(OpCodes.Ret)


        '**************************************************************
        '* Bake the type.                                             *
        '**************************************************************
        typeB.CreateType()

        '**************************************************************
        '* Set the entry point for the application and save it.       *
        '**************************************************************
        assembB.SetEntryPoint(methodMainB)
        ' The type is baked by CreateType before the entry point is set and the assembly is saved.
        ' SetEntryPoint with only a method marks the file as a console application. It also makes
        ' the lower-case "main" the entry point, so that name does not need to be Main. The file
        ' name here must match the module file name given to DefineDynamicModule. It is written
        ' into the directory passed to DefineDynamicAssembly, and a file already there with that
        ' name is replaced.
        assembB.Save(assembName.Name & ".exe")
    End Sub

End Module

' Builds a small executable at run time with Reflection.Emit and writes it to disk instead of
' running it. A single dynamic type receives five static helper methods. Their IL wraps LINQ to
' XML calls to create an element, create an attribute, attach an attribute, attach a child element
' and set element text. A generated main chains those helpers to assemble an XML tree, prints it
' and waits for a key. The helpers are defined before main because main's IL calls them through
' their MethodBuilder objects. The type is created before the entry point is set and the file is
' saved.
Imports System.Reflection
Imports System.Reflection.Emit

Module Module1
    Sub Main()
        Dim assemblyname As New AssemblyName("xmllibrary")
        ' Save access lets the assembly be written to disk but not executed in this process.
        Dim assembly = AppDomain.CurrentDomain.DefineDynamicAssembly(assemblyname, AssemblyBuilderAccess.Save, "D:\Code\dylannet\")
        ' The module's file name matches the name later passed to Save, so the code ends up in the
        ' one saved executable.
        Dim modulebuilder = assembly.DefineDynamicModule(assemblyname.Name, assemblyname.Name & ".exe")
        Dim typebuilder = modulebuilder.DefineType("Module1", TypeAttributes.AutoClass Or TypeAttributes.Public)

        ' makenode takes an element name and returns a new empty element. Local indices follow
        ' DeclareLocal order, so local 0 is the XName and local 1 the element.
        Dim makenodebuilder = typebuilder.DefineMethod("makenode", MethodAttributes.FamORAssem Or MethodAttributes.Static, GetType(XElement), {GetType(String)})
        Dim makenodegen = makenodebuilder.GetILGenerator()

        makenodegen.DeclareLocal(GetType(XName))
        makenodegen.Emit(OpCodes.Ldarg, 0)
        makenodegen.Emit(OpCodes.Ldstr, "")
        ' XName.Get with two strings treats the argument as the local name and the pushed string
        ' as the namespace part.
        makenodegen.Emit(OpCodes.Call, GetType(XName).GetMethod("Get", {GetType(String), GetType(String)}))
        makenodegen.Emit(OpCodes.Stloc, 0)

        makenodegen.DeclareLocal(GetType(XElement))
        makenodegen.Emit(OpCodes.Ldloc, 0)
        makenodegen.Emit(OpCodes.Newobj, GetType(XElement).GetConstructor({GetType(XName)}))
        makenodegen.Emit(OpCodes.Stloc, 1)

        makenodegen.Emit(OpCodes.Ldloc, 1)
        makenodegen.Emit(OpCodes.Ret)

        ' makeattr turns a name and a string value into an attribute, using the XAttribute
        ' constructor that takes Object for the value.
        Dim makeattrbuilder = typebuilder.DefineMethod("makeattr", MethodAttributes.FamORAssem Or MethodAttributes.Static, GetType(XAttribute), {GetType(String), GetType(String)})
        Dim makeattrgen = makeattrbuilder.GetILGenerator()

        makeattrgen.DeclareLocal(GetType(XName))
        makeattrgen.Emit(OpCodes.Ldarg, 0)
        makeattrgen.Emit(OpCodes.Ldstr, "")
        makeattrgen.Emit(OpCodes.Call, GetType(XName).GetMethod("Get", {GetType(String), GetType(String)}))
        makeattrgen.Emit(OpCodes.Stloc, 0)

        makeattrgen.DeclareLocal(GetType(Object))
        makeattrgen.Emit(OpCodes.Ldarg, 1)
        ' Boxing a reference type leaves the reference unchanged, so local 1 holds the same string
        ' typed as Object to match the constructor.
        makeattrgen.Emit(OpCodes.Box, GetType(String))
        makeattrgen.Emit(OpCodes.Stloc, 1)

        makeattrgen.DeclareLocal(GetType(XAttribute))
        makeattrgen.Emit(OpCodes.Ldloc, 0)
        makeattrgen.Emit(OpCodes.Ldloc, 1)
        makeattrgen.Emit(OpCodes.Newobj, GetType(XAttribute).GetConstructor({GetType(XName), GetType(Object)}))
        makeattrgen.Emit(OpCodes.Stloc, 2)

        makeattrgen.Emit(OpCodes.Ldloc, 2)
        makeattrgen.Emit(OpCodes.Ret)

        ' addattr appends the attribute through XElement.Add(Object) and returns the element
        ' itself. This lets main store the result back into the same local and keep chaining.
        Dim addattrbuilder = typebuilder.DefineMethod("addattr", MethodAttributes.FamORAssem Or MethodAttributes.Static, GetType(XElement), {GetType(XElement), GetType(XAttribute)})
        Dim addattrgen = addattrbuilder.GetILGenerator()

        addattrgen.DeclareLocal(GetType(Object))
        addattrgen.Emit(OpCodes.Ldarg, 1)
        addattrgen.Emit(OpCodes.Box, GetType(XAttribute))
        addattrgen.Emit(OpCodes.Stloc, 0)

        addattrgen.Emit(OpCodes.Ldarg, 0)
        addattrgen.Emit(OpCodes.Ldloc, 0)
        ' Add consumes both stack values and returns nothing, so the element is pushed again for
        ' the return.
        addattrgen.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("Add", {GetType(Object)}))

        addattrgen.Emit(OpCodes.Ldarg, 0)
        addattrgen.Emit(OpCodes.Ret)

        ' addnode mirrors addattr for a child element: the second argument goes under the first,
        ' and the parent is returned.
        Dim addnodebuilder = typebuilder.DefineMethod("addnode", MethodAttributes.FamORAssem Or MethodAttributes.Static, GetType(XElement), {GetType(XElement), GetType(XElement)})
        Dim addnodegen = addnodebuilder.GetILGenerator()

        addnodegen.DeclareLocal(GetType(Object))
        addnodegen.Emit(OpCodes.Ldarg, 1)
        addnodegen.Emit(OpCodes.Box, GetType(XElement))
        addnodegen.Emit(OpCodes.Stloc, 0)

        addnodegen.Emit(OpCodes.Ldarg, 0)
        addnodegen.Emit(OpCodes.Ldloc, 0)
        addnodegen.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("Add", {GetType(Object)}))

        addnodegen.Emit(OpCodes.Ldarg, 0)
        addnodegen.Emit(OpCodes.Ret)

        Dim setvalbuilder = typebuilder.DefineMethod("setval", MethodAttributes.FamORAssem Or MethodAttributes.Static, GetType(XElement), {GetType(XElement), GetType(String)})
        Dim setvalgen = setvalbuilder.GetILGenerator()

        setvalgen.Emit(OpCodes.Ldarg, 0)
        setvalgen.Emit(OpCodes.Ldarg, 1)
        ' The Value property is set by calling its setter accessor by name.
        setvalgen.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("set_Value", {GetType(String)}))

        setvalgen.Emit(OpCodes.Ldarg, 0)
        setvalgen.Emit(OpCodes.Ret)

        ' main declares eight locals, indexed 0 to 7 in this order: Names, outer Name, the shared
        ' attribute, inner Name, Surname, Counter, Count and the printed string. Every Ldloc and
        ' Stloc index below depends on that order.
        Dim mainbuilder = typebuilder.DefineMethod("main", MethodAttributes.Static Or MethodAttributes.FamORAssem, GetType(Void), {})
        Dim maingen = mainbuilder.GetILGenerator()

        maingen.DeclareLocal(GetType(XElement))
        maingen.Emit(OpCodes.Ldstr, "Names")
        maingen.Emit(OpCodes.Call, makenodebuilder)
        maingen.Emit(OpCodes.Stloc, 0)

        maingen.DeclareLocal(GetType(XElement))
        maingen.Emit(OpCodes.Ldstr, "Name")
        maingen.Emit(OpCodes.Call, makenodebuilder)
        maingen.Emit(OpCodes.Stloc, 1)

        maingen.DeclareLocal(GetType(XAttribute))
        maingen.Emit(OpCodes.Ldstr, "id")
        maingen.Emit(OpCodes.Ldstr, "1")
        maingen.Emit(OpCodes.Call, makeattrbuilder)
        maingen.Emit(OpCodes.Stloc, 2)

        maingen.DeclareLocal(GetType(XElement))
        maingen.Emit(OpCodes.Ldstr, "Name")
        maingen.Emit(OpCodes.Call, makenodebuilder)
        maingen.Emit(OpCodes.Stloc, 3)

        maingen.Emit(OpCodes.Ldloc, 3)
        maingen.Emit(OpCodes.Ldloc, 2)
        maingen.Emit(OpCodes.Call, addattrbuilder)
        maingen.Emit(OpCodes.Stloc, 3)

        maingen.Emit(OpCodes.Ldloc, 3)
        maingen.Emit(OpCodes.Ldstr, "Welvera")
        maingen.Emit(OpCodes.Call, setvalbuilder)
        maingen.Emit(OpCodes.Stloc, 3)

        maingen.DeclareLocal(GetType(XElement))
        maingen.Emit(OpCodes.Ldstr, "Surname")
        maingen.Emit(OpCodes.Call, makenodebuilder)
        maingen.Emit(OpCodes.Stloc, 4)

        maingen.Emit(OpCodes.Ldloc, 4)
        ' The attribute object from local 2 is the same one passed for the inner Name, so both
        ' elements get their id from one makeattr call.
        maingen.Emit(OpCodes.Ldloc, 2)
        maingen.Emit(OpCodes.Call, addattrbuilder)
        maingen.Emit(OpCodes.Stloc, 4)

        maingen.Emit(OpCodes.Ldloc, 4)
        maingen.Emit(OpCodes.Ldstr, "Almeto")
        maingen.Emit(OpCodes.Call, setvalbuilder)
        maingen.Emit(OpCodes.Stloc, 4)

        ' The finished tree is Names holding Name, which wraps Name id 1 "Welvera" and Surname id
        ' 1 "Almeto", followed by Counter holding Count "1".
        maingen.Emit(OpCodes.Ldloc, 1)
        maingen.Emit(OpCodes.Ldloc, 3)
        maingen.Emit(OpCodes.Call, addnodebuilder)
        maingen.Emit(OpCodes.Stloc, 1)

        maingen.Emit(OpCodes.Ldloc, 1)
        maingen.Emit(OpCodes.Ldloc, 4)
        maingen.Emit(OpCodes.Call, addnodebuilder)
        maingen.Emit(OpCodes.Stloc, 1)

        maingen.Emit(OpCodes.Ldloc, 0)
        maingen.Emit(OpCodes.Ldloc, 1)
        maingen.Emit(OpCodes.Call, addnodebuilder)
        maingen.Emit(OpCodes.Stloc, 0)

        ' The Counter branch is built fully before being appended, so it lands after the outer
        ' Name as the second child of Names.
        maingen.DeclareLocal(GetType(XElement))
        maingen.Emit(OpCodes.Ldstr, "Counter")
        maingen.Emit(OpCodes.Call, makenodebuilder)
        maingen.Emit(OpCodes.Stloc, 5)

        maingen.DeclareLocal(GetType(XElement))
        maingen.Emit(OpCodes.Ldstr, "Count")
        maingen.Emit(OpCodes.Call, makenodebuilder)
        maingen.Emit(OpCodes.Stloc, 6)

        maingen.Emit(OpCodes.Ldloc, 6)
        maingen.Emit(OpCodes.Ldstr, "1")
        maingen.Emit(OpCodes.Call, setvalbuilder)
        maingen.Emit(OpCodes.Stloc, 6)

        maingen.Emit(OpCodes.Ldloc, 5)
        maingen.Emit(OpCodes.Ldloc, 6)
        maingen.Emit(OpCodes.Call, addnodebuilder)
        maingen.Emit(OpCodes.Stloc, 5)

        maingen.Emit(OpCodes.Ldloc, 0)
        maingen.Emit(OpCodes.Ldloc, 5)
        maingen.Emit(OpCodes.Call, addnodebuilder)
        maingen.Emit(OpCodes.Stloc, 0)

        maingen.DeclareLocal(GetType(String))
        maingen.Emit(OpCodes.Ldloc, 0)
        maingen.Emit(OpCodes.Callvirt, GetType(XElement).GetMethod("ToString", {}))
        maingen.Emit(OpCodes.Stloc, 7)
        maingen.Emit(OpCodes.Ldloc, 7)
        maingen.Emit(OpCodes.Call, GetType(Console).GetMethod("WriteLine", {GetType(String)}))

        ' ReadKey returns a ConsoleKeyInfo, and Pop drops it so the stack is empty when the void
        ' main returns.
        maingen.Emit(OpCodes.Call, GetType(Console).GetMethod("ReadKey", {}))
        maingen.Emit(OpCodes.Pop)
        maingen.Emit(OpCodes.Ret)

        ' CreateType completes the type and its method bodies before the entry point is set and
        ' the executable is written.
        typebuilder.CreateType()
        assembly.SetEntryPoint(mainbuilder)
        assembly.Save(assemblyname.Name & ".exe")
    End Sub
End Module

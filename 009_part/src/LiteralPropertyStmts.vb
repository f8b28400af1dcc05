' Emits, through Reflection.Emit on the shared module builder mdl, four statement node classes
' that derive from the Stmt type resolved from asm: LiteralStmt, PropertyStmt, PropertySetStmt and
' PropertyGetStmt. Each Sub defines public fields and a parameterless constructor, then calls
' CreateType to finish the type. Each constructor runs the Stmt constructor, gives the inherited
' Tokens field an empty Token array and Line zero, and fills the new fields with fresh default
' instances. PropertyStmt also gets AddAttr, which replaces its Attrs array with a copy one
' element longer. Sequence points tie the emitted IL to lines of the source documents doc38 and
' doc39, and the shared Typ and Typ02 variables record the type of the value last pushed.
Imports System.Reflection
Imports System.Reflection.Emit

Partial Module Module1

    ''' <summary>
    ''' Builds LiteralStmt with an expression field RExp and an identifier field LitName. Stmt,
    ''' Expr, Ident and Token are found by name through asm.GetType, so they must already be
    ''' resolvable when this runs; a missing one yields Nothing, and the following GetConstructor or
    ''' GetField call on it fails.
    ''' </summary>
    Public Sub LiteralStmt()
        Dim tpb As TypeBuilder = mdl.DefineType("tokenizer.AST.Stmts.LiteralStmt", TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        Dim fgo, m_name As FieldBuilder
        fgo = tpb.DefineField("RExp", asm.GetType("tokenizer.AST.Exprs.Expr"), FieldAttributes.Public)
        m_name = tpb.DefineField("LitName", asm.GetType("tokenizer.AST.Tokens.Ident"), FieldAttributes.Public)
        Dim mtb As ConstructorBuilder = tpb.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, Type.EmptyTypes)
        Dim ilgen As ILGenerator = mtb.GetILGenerator
        ' Position 0 addresses the return value, not an argument; the constructor takes no
        ' parameters.
        Dim param As ParameterBuilder = mtb.DefineParameter(0, ParameterAttributes.Retval, "")


        ' Each sequence point maps the IL emitted after it to one line of doc38, columns 1 to 100,
        ' until the next sequence point is marked.
        ilgen.MarkSequencePoint(doc38, 65, 1, 65, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ' The base Stmt constructor runs on the new instance (argument 0) before any field of it
        ' is set.
        ilgen.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(Type.EmptyTypes))
        ilgen.MarkSequencePoint(doc38, 66, 1, 66, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ' Pushing 0 and converting it to native unsigned int gives Newarr its length, so Tokens
        ' starts as an empty, non-null Token array rather than Nothing.
        ilgen.Emit(OpCodes.Ldc_I4, 0)
        ' Typ records the type of the value just pushed; it is not passed to Emit here.
        Typ = GetType(Integer)
        ilgen.Emit(OpCodes.Conv_U)
        ilgen.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        ilgen.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        ilgen.MarkSequencePoint(doc38, 67, 1, 67, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ' Tokens and Line are inherited fields looked up by name on Stmt, so renaming them there
        ' makes GetField return Nothing and this emission fail.
        ilgen.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        ilgen.MarkSequencePoint(doc38, 68, 1, 68, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ' RExp and LitName each receive a new default object, so a fresh LiteralStmt never holds
        ' Nothing in these fields.
        ilgen.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Exprs.Expr").GetConstructor(Type.EmptyTypes))
        ilgen.Emit(OpCodes.Stfld, fgo)
        ilgen.MarkSequencePoint(doc38, 69, 1, 69, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.Ident").GetConstructor(Type.EmptyTypes))
        ilgen.Emit(OpCodes.Stfld, m_name)

        ilgen.MarkSequencePoint(doc38, 70, 1, 70, 100)
        ilgen.Emit(OpCodes.Ret)

        tpb.CreateType()

    End Sub
    ''' <summary>
    ''' Builds PropertyStmt with an Attrs array of Attribute, a PropertyName identifier and the
    ''' AddAttr method; both method bodies are emitted before CreateType is called.
    ''' </summary>
    Public Sub PropertyStmt()
        Dim tpb As TypeBuilder = mdl.DefineType("tokenizer.AST.Stmts.PropertyStmt", TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        Dim fgo As FieldBuilder = tpb.DefineField("Attrs", asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType(), FieldAttributes.Public)
        Dim fgo2 As FieldBuilder = tpb.DefineField("PropertyName", asm.GetType("tokenizer.AST.Tokens.Ident"), FieldAttributes.Public)
        Dim mtb As ConstructorBuilder = tpb.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, Type.EmptyTypes)
        Dim ilgen As ILGenerator = mtb.GetILGenerator
        Dim param As ParameterBuilder = mtb.DefineParameter(0, ParameterAttributes.Retval, "")


        ilgen.MarkSequencePoint(doc39, 7, 1, 7, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(Type.EmptyTypes))
        ilgen.MarkSequencePoint(doc39, 8, 1, 8, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ilgen.Emit(OpCodes.Conv_U)
        ilgen.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        ilgen.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        ilgen.MarkSequencePoint(doc39, 9, 1, 9, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ilgen.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        ilgen.MarkSequencePoint(doc39, 10, 1, 10, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ' Attrs starts as an empty Attribute array, which AddAttr relies on, because it reads
        ' Attrs.Length without a null check.
        ilgen.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ilgen.Emit(OpCodes.Conv_U)
        ilgen.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute"))
        ilgen.Emit(OpCodes.Stfld, fgo)
        ilgen.MarkSequencePoint(doc39, 11, 1, 11, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.Ident").GetConstructor(Type.EmptyTypes))
        ilgen.Emit(OpCodes.Stfld, fgo2)

        ilgen.MarkSequencePoint(doc39, 12, 1, 12, 100)
        ilgen.Emit(OpCodes.Ret)

        ' argass starts empty (upper bound -1) and is grown to one slot, giving AddAttr a single
        ' Attribute parameter.
        Dim argass(-1) As Type
        ReDim Preserve argass(UBound(argass) + 1)
        argass(UBound(argass)) = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute")
        Dim mtb2 As MethodBuilder = tpb.DefineMethod("AddAttr", MethodAttributes.Public, GetType(Void), argass)
        Dim ilgen2 As ILGenerator = mtb2.GetILGenerator
        Dim param01 As ParameterBuilder = mtb2.DefineParameter(0, ParameterAttributes.Retval, "")
        ' Parameter 1 is the first real argument; it is loaded later with Ldarg 1 because argument
        ' 0 is the instance.
        Dim param02 As ParameterBuilder = mtb2.DefineParameter(1, ParameterAttributes.None, "attrtoadd")
        ilgen2.MarkSequencePoint(doc39, 16, 1, 16, 100)
        ' Locals are read and written by index (0 len, 1 destl, 2 stopel, 3 i, 4 destarr),
        ' matching the order of the DeclareLocal calls; reordering or inserting a declaration
        ' shifts every index.
        Dim lb02 As LocalBuilder = ilgen2.DeclareLocal(GetType(Integer))
        lb02.SetLocalSymInfo("len")
        ilgen2.Emit(OpCodes.Ldarg_0)
        ilgen2.Emit(OpCodes.Ldfld, fgo)
        Typ = fgo.FieldType
        ' len = Attrs.Length; Ldlen yields a native unsigned int, so Conv_I4 turns it back into a
        ' 32-bit int for the local.
        ilgen2.Emit(OpCodes.Ldlen)
        ilgen2.Emit(OpCodes.Conv_I4)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Stloc, 0)
        ilgen2.MarkSequencePoint(doc39, 17, 1, 17, 100)
        ' destl = len + 1, the size of the new array with room for the added attribute.
        Dim lb03 As LocalBuilder = ilgen2.DeclareLocal(GetType(Integer))
        lb03.SetLocalSymInfo("destl")
        ilgen2.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Add)
        ilgen2.Emit(OpCodes.Stloc, 1)
        ilgen2.MarkSequencePoint(doc39, 18, 1, 18, 100)
        ' stopel = len - 1 is the last index to copy; for an empty Attrs it is -1, which the loop
        ' uses to stop without copying.
        Dim lb04 As LocalBuilder = ilgen2.DeclareLocal(GetType(Integer))
        lb04.SetLocalSymInfo("stopel")
        ilgen2.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Sub)
        ilgen2.Emit(OpCodes.Stloc, 2)
        ilgen2.MarkSequencePoint(doc39, 19, 1, 19, 100)
        ' i starts at -1 because the loop increments before use, so the first copied index is 0.
        Dim lb05 As LocalBuilder = ilgen2.DeclareLocal(GetType(Integer))
        lb05.SetLocalSymInfo("i")
        ilgen2.Emit(OpCodes.Ldc_I4, -1)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Stloc, 3)
        ilgen2.MarkSequencePoint(doc39, 21, 1, 21, 100)
        Dim lb06 As LocalBuilder = ilgen2.DeclareLocal(asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType())
        lb06.SetLocalSymInfo("destarr")
        ilgen2.Emit(OpCodes.Ldloc, 1)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Conv_U)
        ' destarr = new Attribute(destl); Conv_U converts the int length to native unsigned int
        ' for Newarr.
        ilgen2.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute"))
        ilgen2.Emit(OpCodes.Stloc, 4)
        ilgen2.MarkSequencePoint(doc39, 23, 1, 23, 100)
        ' lbl02 marks the top of the copy loop and lbl06 the final append step; both are defined
        ' here so that later branches can target them.
        Dim lbl02 As Label = ilgen2.DefineLabel
        ilgen2.MarkSequencePoint(doc39, 24, 1, 24, 100)
        Dim lbl06 As Label = ilgen2.DefineLabel
        ilgen2.MarkSequencePoint(doc39, 26, 1, 26, 100)
        ilgen2.MarkLabel(lbl02)
        ilgen2.MarkSequencePoint(doc39, 28, 1, 28, 100)
        ilgen2.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Add)
        ilgen2.Emit(OpCodes.Stloc, 3)
        ilgen2.MarkSequencePoint(doc39, 30, 1, 30, 100)
        ' The copy runs only when len > 0 (signed Bgt); with an empty Attrs control goes through
        ' lbl03 straight to the exit test.
        ilgen2.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        Dim lbl03 As Label = ilgen2.DefineLabel
        Dim lbl07 As Label = ilgen2.DefineLabel
        Dim lbl01 As Label = ilgen2.DefineLabel
        ilgen2.Emit(OpCodes.Bgt, lbl07)
        ilgen2.Emit(OpCodes.Br, lbl03)
        ilgen2.MarkLabel(lbl07)
        ilgen2.MarkSequencePoint(doc39, 32, 1, 32, 100)
        ' destarr(i) = Attrs(i): array, index and value are pushed in that order for Stelem.
        ilgen2.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType()
        Typ02 = Typ
        ilgen2.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Conv_U)
        Typ = Typ02
        ilgen2.Emit(OpCodes.Ldarg_0)
        ilgen2.Emit(OpCodes.Ldfld, fgo)
        Typ = fgo.FieldType
        ' Typ02 holds the Attrs array type across the index push; restoring it lets Ldelem take
        ' Typ.GetElementType, which is Attribute.
        Typ02 = Typ
        ilgen2.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Conv_U)
        Typ = Typ02
        ilgen2.Emit(OpCodes.Ldelem, Typ.GetElementType)
        Typ = Typ.GetElementType
        ilgen2.Emit(OpCodes.Stelem, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType().GetElementType)
        ilgen2.MarkSequencePoint(doc39, 34, 1, 34, 100)
        ilgen2.Emit(OpCodes.Br, lbl01)
        ilgen2.MarkLabel(lbl03)
        ilgen2.Emit(OpCodes.Br, lbl01)
        ilgen2.MarkLabel(lbl01)
        ilgen2.MarkSequencePoint(doc39, 36, 1, 36, 100)
        ' Exit test: when i equals stopel, every old element has been copied and control jumps to
        ' lbl06.
        ilgen2.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Ldloc, 2)
        Typ = GetType(Integer)
        Dim lbl04 As Label = ilgen2.DefineLabel
        Dim lbl08 As Label = ilgen2.DefineLabel
        Dim lbl05 As Label = ilgen2.DefineLabel
        ilgen2.Emit(OpCodes.Beq, lbl08)
        ilgen2.Emit(OpCodes.Br, lbl04)
        ilgen2.MarkLabel(lbl08)
        ilgen2.MarkSequencePoint(doc39, 37, 1, 37, 100)
        ilgen2.Emit(OpCodes.Br, lbl06)
        ilgen2.MarkSequencePoint(doc39, 38, 1, 38, 100)
        ilgen2.Emit(OpCodes.Br, lbl05)
        ilgen2.MarkLabel(lbl04)
        ilgen2.MarkSequencePoint(doc39, 39, 1, 39, 100)
        ' Otherwise the loop also ends if stopel is -1 (Attrs was empty), since i is already 0 and
        ' can never equal -1; any other case branches back to lbl02 for the next index.
        ilgen2.Emit(OpCodes.Ldloc, 2)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Ldc_I4, -1)
        Typ = GetType(Integer)
        Dim lbl10 As Label = ilgen2.DefineLabel
        Dim lbl09 As Label = ilgen2.DefineLabel
        Dim lbl11 As Label = ilgen2.DefineLabel
        ilgen2.Emit(OpCodes.Beq, lbl10)
        ilgen2.Emit(OpCodes.Br, lbl09)
        ilgen2.MarkLabel(lbl09)
        ilgen2.MarkSequencePoint(doc39, 40, 1, 40, 100)
        ilgen2.Emit(OpCodes.Br, lbl02)
        ilgen2.MarkSequencePoint(doc39, 41, 1, 41, 100)
        ilgen2.Emit(OpCodes.Br, lbl11)
        ilgen2.MarkLabel(lbl10)
        ilgen2.MarkSequencePoint(doc39, 42, 1, 42, 100)
        ilgen2.Emit(OpCodes.Br, lbl06)
        ilgen2.MarkSequencePoint(doc39, 43, 1, 43, 100)
        ilgen2.Emit(OpCodes.Br, lbl11)
        ilgen2.MarkLabel(lbl11)
        ilgen2.MarkSequencePoint(doc39, 44, 1, 44, 100)
        ilgen2.Emit(OpCodes.Br, lbl05)
        ilgen2.MarkLabel(lbl05)
        ilgen2.MarkSequencePoint(doc39, 46, 1, 46, 100)
        ilgen2.MarkLabel(lbl06)
        ilgen2.MarkSequencePoint(doc39, 48, 1, 48, 100)
        ' destarr(len) = attrtoadd puts the new attribute in the last slot. With two attributes,
        ' destl is 3 and stopel 1, so the loop copies indexes 0 and 1, exits when i reaches 1, and
        ' the argument lands at index 2. With none, i becomes 0, nothing is copied, stopel -1 ends
        ' the loop, and the argument goes to index 0.
        ilgen2.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType()
        Typ02 = Typ
        ilgen2.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        ilgen2.Emit(OpCodes.Conv_U)
        Typ = Typ02
        ilgen2.Emit(OpCodes.Ldarg, 1)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute")
        ilgen2.Emit(OpCodes.Stelem, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType().GetElementType)
        ilgen2.MarkSequencePoint(doc39, 50, 1, 50, 100)
        ' Attrs is replaced by destarr, so anyone holding the previous array still sees the old
        ' length; AddAttr never changes an existing array in place.
        ilgen2.Emit(OpCodes.Ldarg_0)
        ilgen2.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType()
        ilgen2.Emit(OpCodes.Stfld, fgo)
        ilgen2.MarkSequencePoint(doc39, 52, 1, 52, 100)
        ilgen2.Emit(OpCodes.Ret)
        tpb.CreateType()
    End Sub
    ''' <summary>
    ''' Builds PropertySetStmt, whose one added field Setter is a MethodNameTok set by the
    ''' constructor after the inherited Tokens and Line; its sequence points refer to doc39, as in
    ''' PropertyStmt.
    ''' </summary>
    Public Sub PropertySetStmt()
        Dim tpb As TypeBuilder = mdl.DefineType("tokenizer.AST.Stmts.PropertySetStmt", TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        Dim fgo2 As FieldBuilder = tpb.DefineField("Setter", asm.GetType("tokenizer.AST.Tokens.MethodNameTok"), FieldAttributes.Public)
        Dim mtb As ConstructorBuilder = tpb.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, Type.EmptyTypes)
        Dim ilgen As ILGenerator = mtb.GetILGenerator
        Dim param As ParameterBuilder = mtb.DefineParameter(0, ParameterAttributes.Retval, "")


        ilgen.MarkSequencePoint(doc39, 61, 1, 61, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(Type.EmptyTypes))
        ilgen.MarkSequencePoint(doc39, 62, 1, 62, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ilgen.Emit(OpCodes.Conv_U)
        ilgen.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        ilgen.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        ilgen.MarkSequencePoint(doc39, 63, 1, 63, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ilgen.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        ilgen.MarkSequencePoint(doc39, 64, 1, 64, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ' MethodNameTok needs a public parameterless constructor; otherwise
        ' GetConstructor(Type.EmptyTypes) returns Nothing and this Emit call fails.
        ilgen.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.MethodNameTok").GetConstructor(Type.EmptyTypes))
        ilgen.Emit(OpCodes.Stfld, fgo2)

        ilgen.MarkSequencePoint(doc39, 65, 1, 65, 100)
        ilgen.Emit(OpCodes.Ret)

        tpb.CreateType()

    End Sub
    ''' <summary>
    ''' Builds PropertyGetStmt the same way, with a Getter field of type MethodNameTok created fresh
    ''' in the constructor.
    ''' </summary>
    Public Sub PropertyGetStmt()
        Dim tpb As TypeBuilder = mdl.DefineType("tokenizer.AST.Stmts.PropertyGetStmt", TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        Dim fgo As FieldBuilder = tpb.DefineField("Getter", asm.GetType("tokenizer.AST.Tokens.MethodNameTok"), FieldAttributes.Public)
        Dim mtb As ConstructorBuilder = tpb.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, Type.EmptyTypes)
        Dim ilgen As ILGenerator = mtb.GetILGenerator
        Dim param As ParameterBuilder = mtb.DefineParameter(0, ParameterAttributes.Retval, "")


        ilgen.MarkSequencePoint(doc39, 74, 1, 74, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(Type.EmptyTypes))
        ilgen.MarkSequencePoint(doc39, 75, 1, 75, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ilgen.Emit(OpCodes.Conv_U)
        ilgen.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        ilgen.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        ilgen.MarkSequencePoint(doc39, 76, 1, 76, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ilgen.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        ilgen.MarkSequencePoint(doc39, 77, 1, 77, 100)
        ilgen.Emit(OpCodes.Ldarg_0)
        ilgen.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.MethodNameTok").GetConstructor(Type.EmptyTypes))
        ilgen.Emit(OpCodes.Stfld, fgo)

        ilgen.MarkSequencePoint(doc39, 78, 1, 78, 100)
        ilgen.Emit(OpCodes.Ret)

        ' CreateType comes only after the constructor's Ret has been emitted, because the type's
        ' method bodies are completed when it is created.
        tpb.CreateType()

    End Sub
End Module

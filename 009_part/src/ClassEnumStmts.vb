' Builds two statement node types at run time with Reflection.Emit: ClassStmt and EnumStmt, each
' defined in module mdl and deriving from the Stmt type found through asm. Each sub declares
' public fields and a parameterless constructor. The constructor's IL runs the Stmt constructor,
' then gives every field a starting value: an empty array, zero or a fresh object. Each sub also
' emits an AddAttr method that appends one Attribute by copying Attrs into an array one slot
' longer. Sequence points tie the emitted IL to source lines in doc37 and doc38, and each sub ends
' with CreateType, so every member has to be defined before that call.
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Diagnostics.SymbolStore

Partial Module Module1

    ''' <summary>
    ''' Emits ClassStmt. Stmt, Token, Ident, TypeTok and Attribute must already resolve through
    ''' asm.GetType when this runs; otherwise the GetConstructor, GetField and MakeArrayType calls
    ''' below are made on Nothing and fail.
    ''' </summary>
    Sub ClassStmt()

        ' Stmt is the parent type, so the constructor below must call Stmt's parameterless
        ' constructor, and it can store into Stmt's Tokens and Line fields.
        Dim clss As TypeBuilder = mdl.DefineType("tokenizer.AST.Stmts.ClassStmt", TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))

        ' Attrs starts as an empty array from the constructor and is only ever replaced, never
        ' resized in place, by AddAttr.
        Dim att0 = clss.DefineField("Attrs", asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType, FieldAttributes.Public)

        Dim ident = clss.DefineField("ClassName", asm.GetType("tokenizer.AST.Tokens.Ident"), FieldAttributes.Public)


        Dim inhcls = clss.DefineField("InhClass", asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok"), FieldAttributes.Public)

        ' The parameterless constructor emits one store per field, in declaration order, after the
        ' base call.
        Dim clssctr0 = clss.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, Type.EmptyTypes)
        Dim clssctr0Il As ILGenerator = clssctr0.GetILGenerator()
        ' Parameter position 0 describes the return value rather than an argument.
        Dim clssctr0Retval As ParameterBuilder = clssctr0.DefineParameter(0, ParameterAttributes.Retval, "")
        ' Each sequence point marks the IL that follows as belonging to the given line of doc37,
        ' which is what a debugger steps through.
        clssctr0Il.MarkSequencePoint(doc37, 9, 1, 9, 100)
        clssctr0Il.Emit(OpCodes.Ldarg_0)
        ' The Stmt constructor runs before any field store, so the values set here overwrite
        ' anything Stmt's own constructor put in Tokens or Line.
        clssctr0Il.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(Type.EmptyTypes))
        clssctr0Il.MarkSequencePoint(doc37, 10, 1, 10, 100)
        clssctr0Il.Emit(OpCodes.Ldarg_0)
        ' Pushes length 0 and widens it to a native unsigned integer for newarr, so Tokens becomes
        ' an empty Token array rather than Nothing.
        clssctr0Il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        clssctr0Il.Emit(OpCodes.Conv_U)
        clssctr0Il.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        ' Tokens and Line are looked up by name on Stmt. If either name does not exist there,
        ' GetField returns Nothing and this Emit call fails.
        clssctr0Il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        clssctr0Il.MarkSequencePoint(doc37, 11, 1, 11, 100)
        clssctr0Il.Emit(OpCodes.Ldarg_0)
        clssctr0Il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ' Line starts at 0; nothing in this type changes it afterwards.
        clssctr0Il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        clssctr0Il.MarkSequencePoint(doc37, 12, 1, 12, 100)
        clssctr0Il.Emit(OpCodes.Ldarg_0)
        clssctr0Il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        clssctr0Il.Emit(OpCodes.Conv_U)
        clssctr0Il.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute"))
        clssctr0Il.Emit(OpCodes.Stfld, att0)
        clssctr0Il.MarkSequencePoint(doc37, 13, 1, 13, 100)
        clssctr0Il.Emit(OpCodes.Ldarg_0)
        ' ClassName and InhClass get new objects built by the parameterless constructors of Ident
        ' and TypeTok, so both types must have one.
        clssctr0Il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.Ident").GetConstructor(Type.EmptyTypes))
        clssctr0Il.Emit(OpCodes.Stfld, ident)
        clssctr0Il.MarkSequencePoint(doc37, 14, 1, 14, 100)
        clssctr0Il.Emit(OpCodes.Ldarg_0)
        clssctr0Il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
        clssctr0Il.Emit(OpCodes.Stfld, inhcls)
        clssctr0Il.MarkSequencePoint(doc37, 15, 1, 15, 100)
        clssctr0Il.Emit(OpCodes.Ret)


        ' Grows an empty Type array by one: UBound of the empty array is -1, so ReDim gives it one
        ' slot, and AddAttr's signature becomes a single Attribute parameter.
        Dim Types As Type() = New Type() {}
        ReDim Preserve Types(UBound(Types) + 1)
        Types(UBound(Types)) = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute")
        Dim clssaddattr = clss.DefineMethod("AddAttr", MethodAttributes.Public, GetType(Void), Types)
        Dim clssaddattrIl As ILGenerator = clssaddattr.GetILGenerator()
        Dim clssaddattrRetval As ParameterBuilder = clssaddattr.DefineParameter(0, ParameterAttributes.Retval, "")
        ' Names argument 1 "attrtoadd"; argument 0 in the IL is the instance itself.
        Dim clssaddattrv0 = clssaddattr.DefineParameter(1, ParameterAttributes.None, "attrtoadd")
        clssaddattrIl.MarkSequencePoint(doc37, 19, 1, 19, 100)
        ' Locals get indices in declaration order: len 0, destl 1, stopel 2, i 3, destarr 4. The
        ' numeric Ldloc and Stloc operands below depend on that order, so reordering the
        ' DeclareLocal calls breaks the method.
        Dim clssaddattrv1 = clssaddattrIl.DeclareLocal(GetType(Integer))
        clssaddattrv1.SetLocalSymInfo("len")
        clssaddattrIl.Emit(OpCodes.Ldarg_0)
        clssaddattrIl.Emit(OpCodes.Ldfld, att0)
        Typ = att0.FieldType
        ' ldlen yields a native unsigned length; conv.i4 turns it into the Integer that local 0
        ' holds.
        clssaddattrIl.Emit(OpCodes.Ldlen)
        clssaddattrIl.Emit(OpCodes.Conv_I4)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Stloc, 0)
        clssaddattrIl.MarkSequencePoint(doc37, 20, 1, 20, 100)
        Dim clssaddattrv2 = clssaddattrIl.DeclareLocal(GetType(Integer))
        clssaddattrv2.SetLocalSymInfo("destl")
        clssaddattrIl.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        ' destl = len + 1, the size of the new array, which leaves one spare slot at index len for
        ' the added attribute.
        clssaddattrIl.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Add)
        clssaddattrIl.Emit(OpCodes.Stloc, 1)
        clssaddattrIl.MarkSequencePoint(doc37, 21, 1, 21, 100)
        Dim clssaddattrv3 = clssaddattrIl.DeclareLocal(GetType(Integer))
        clssaddattrv3.SetLocalSymInfo("stopel")
        ' stopel = len - 1, the last index to copy. For an empty Attrs it is -1, which the loop
        ' later uses as its signal to copy nothing.
        clssaddattrIl.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Sub)
        clssaddattrIl.Emit(OpCodes.Stloc, 2)
        clssaddattrIl.MarkSequencePoint(doc37, 22, 1, 22, 100)
        Dim clssaddattrv4 = clssaddattrIl.DeclareLocal(GetType(Integer))
        clssaddattrv4.SetLocalSymInfo("i")
        ' i starts at -1 because the loop increments before using it, so the first copy reads
        ' index 0.
        clssaddattrIl.Emit(OpCodes.Ldc_I4, -1)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Stloc, 3)
        clssaddattrIl.MarkSequencePoint(doc37, 24, 1, 24, 100)
        Dim clssaddattrv5 = clssaddattrIl.DeclareLocal(asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType)
        clssaddattrv5.SetLocalSymInfo("destarr")
        clssaddattrIl.Emit(OpCodes.Ldloc, 1)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Conv_U)
        ' Allocates destarr with destl slots. Its element type matches Attrs, so the Attrs field
        ' can take this array later.
        clssaddattrIl.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute"))
        clssaddattrIl.Emit(OpCodes.Stloc, 4)
        clssaddattrIl.MarkSequencePoint(doc37, 26, 1, 26, 100)
        ' Defines the labels for the loop's head and exit now; the exit is marked only after the
        ' loop body is emitted.
        Dim While1cnt0 As Label = clssaddattrIl.DefineLabel
        clssaddattrIl.MarkSequencePoint(doc37, 27, 1, 27, 100)
        Dim While1exit0 As Label = clssaddattrIl.DefineLabel
        clssaddattrIl.MarkSequencePoint(doc37, 29, 1, 29, 100)
        ' Loop head: every pass, including the first, starts by incrementing i.
        clssaddattrIl.MarkLabel(While1cnt0)
        clssaddattrIl.MarkSequencePoint(doc37, 31, 1, 31, 100)
        clssaddattrIl.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Add)
        clssaddattrIl.Emit(OpCodes.Stloc, 3)
        clssaddattrIl.MarkSequencePoint(doc37, 33, 1, 33, 100)
        ' The copy runs only when len > 0 (signed compare). With len 0, Attrs has no element 0 and
        ' ldelem would throw.
        clssaddattrIl.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        Dim lbl0false As Label = clssaddattrIl.DefineLabel
        Dim lbl0true As Label = clssaddattrIl.DefineLabel
        Dim lbl0exit As Label = clssaddattrIl.DefineLabel
        clssaddattrIl.Emit(OpCodes.Bgt, lbl0true)
        clssaddattrIl.Emit(OpCodes.Br, lbl0false)
        clssaddattrIl.MarkLabel(lbl0true)
        clssaddattrIl.MarkSequencePoint(doc37, 35, 1, 35, 100)
        ' stelem needs array, index and value on the stack in that order. Pushing destarr and i
        ' first, then loading Attrs(i), produces destarr(i) = Attrs(i).
        clssaddattrIl.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType
        ' Typ02 keeps the array type while Typ is overwritten by the index type, then Typ is
        ' restored so the next instruction sees the array.
        Typ02 = Typ
        clssaddattrIl.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Conv_U)
        Typ = Typ02
        clssaddattrIl.Emit(OpCodes.Ldarg_0)
        clssaddattrIl.Emit(OpCodes.Ldfld, att0)
        Typ = att0.FieldType
        Typ02 = Typ
        clssaddattrIl.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Conv_U)
        Typ = Typ02
        ' Typ holds the Attrs array type here, so GetElementType gives Attribute as the ldelem
        ' element type.
        clssaddattrIl.Emit(OpCodes.Ldelem, Typ.GetElementType())
        Typ = Typ.GetElementType()
        clssaddattrIl.Emit(OpCodes.Stelem, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType.GetElementType)
        clssaddattrIl.MarkSequencePoint(doc37, 37, 1, 37, 100)
        clssaddattrIl.Emit(OpCodes.Br, lbl0exit)
        ' Both the copy and skip paths meet at lbl0exit before the end-of-loop test.
        clssaddattrIl.MarkLabel(lbl0false)
        clssaddattrIl.Emit(OpCodes.Br, lbl0exit)
        clssaddattrIl.MarkLabel(lbl0exit)
        clssaddattrIl.MarkSequencePoint(doc37, 39, 1, 39, 100)
        ' Leaves the loop once i equals stopel, the last index just copied. Example: len 2 gives
        ' stopel 1, so the loop copies indexes 0 and 1, then exits.
        clssaddattrIl.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Ldloc, 2)
        Typ = GetType(Integer)
        Dim lbl1false As Label = clssaddattrIl.DefineLabel
        Dim lbl1true As Label = clssaddattrIl.DefineLabel
        Dim lbl1exit As Label = clssaddattrIl.DefineLabel
        clssaddattrIl.Emit(OpCodes.Beq, lbl1true)
        clssaddattrIl.Emit(OpCodes.Br, lbl1false)
        clssaddattrIl.MarkLabel(lbl1true)
        clssaddattrIl.MarkSequencePoint(doc37, 40, 1, 40, 100)
        clssaddattrIl.Emit(OpCodes.Br, While1exit0)
        clssaddattrIl.MarkSequencePoint(doc37, 41, 1, 41, 100)
        clssaddattrIl.Emit(OpCodes.Br, lbl1exit)
        clssaddattrIl.MarkLabel(lbl1false)
        clssaddattrIl.MarkSequencePoint(doc37, 42, 1, 42, 100)
        ' If i has not reached stopel, the loop exits when stopel is -1 and repeats otherwise.
        ' Example: len 0 gives i 0 and stopel -1, so the first pass copies nothing and leaves.
        clssaddattrIl.Emit(OpCodes.Ldloc, 2)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Ldc_I4, -1)
        Typ = GetType(Integer)
        Dim lbl2false As Label = clssaddattrIl.DefineLabel
        Dim lbl2true As Label = clssaddattrIl.DefineLabel
        Dim lbl2exit As Label = clssaddattrIl.DefineLabel
        clssaddattrIl.Emit(OpCodes.Beq, lbl2false)
        clssaddattrIl.Emit(OpCodes.Br, lbl2true)
        clssaddattrIl.MarkLabel(lbl2true)
        clssaddattrIl.MarkSequencePoint(doc37, 43, 1, 43, 100)
        ' Jumps back to the loop head, where i is incremented before the next copy.
        clssaddattrIl.Emit(OpCodes.Br, While1cnt0)
        clssaddattrIl.MarkSequencePoint(doc37, 44, 1, 44, 100)
        clssaddattrIl.Emit(OpCodes.Br, lbl2exit)
        clssaddattrIl.MarkLabel(lbl2false)
        clssaddattrIl.MarkSequencePoint(doc37, 45, 1, 45, 100)
        clssaddattrIl.Emit(OpCodes.Br, While1exit0)
        clssaddattrIl.MarkSequencePoint(doc37, 46, 1, 46, 100)
        clssaddattrIl.Emit(OpCodes.Br, lbl2exit)
        clssaddattrIl.MarkLabel(lbl2exit)
        clssaddattrIl.MarkSequencePoint(doc37, 47, 1, 47, 100)
        clssaddattrIl.Emit(OpCodes.Br, lbl1exit)
        clssaddattrIl.MarkLabel(lbl1exit)
        clssaddattrIl.MarkSequencePoint(doc37, 49, 1, 49, 100)
        clssaddattrIl.MarkLabel(While1exit0)
        clssaddattrIl.MarkSequencePoint(doc37, 51, 1, 51, 100)
        ' Stores attrtoadd at index len, the slot the copy loop never touches. Example: len 2 puts
        ' it at destarr(2) in a 3-slot array.
        clssaddattrIl.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType
        Typ02 = Typ
        clssaddattrIl.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        clssaddattrIl.Emit(OpCodes.Conv_U)
        Typ = Typ02
        clssaddattrIl.Emit(OpCodes.Ldarg, 1)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute")
        clssaddattrIl.Emit(OpCodes.Stelem, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType.GetElementType)
        clssaddattrIl.MarkSequencePoint(doc37, 53, 1, 53, 100)
        ' Replaces Attrs with destarr only after the new attribute is in place; the old array is
        ' left unchanged.
        clssaddattrIl.Emit(OpCodes.Ldarg_0)
        clssaddattrIl.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType
        clssaddattrIl.Emit(OpCodes.Stfld, att0)
        clssaddattrIl.MarkSequencePoint(doc37, 55, 1, 55, 100)
        clssaddattrIl.Emit(OpCodes.Ret)


        ' Finishes the type. After this, no field or method can be added to ClassStmt.
        clss.CreateType()

    End Sub

    ''' <summary>
    ''' Emits EnumStmt with the same shape as ClassStmt. It has EnumName and EnumTyp where ClassStmt
    ''' has ClassName and InhClass, and its IL is mapped to doc38 instead of doc37.
    ''' </summary>
    Sub EnumStmt()

        Dim enump = mdl.DefineType("tokenizer.AST.Stmts.EnumStmt", TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))

        Dim att0 = enump.DefineField("Attrs", asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType, FieldAttributes.Public)

        Dim ident = enump.DefineField("EnumName", asm.GetType("tokenizer.AST.Tokens.Ident"), FieldAttributes.Public)
        ' EnumTyp holds a TypeTok, the same token type ClassStmt uses for InhClass.
        Dim enumtyp = enump.DefineField("EnumTyp", asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok"), FieldAttributes.Public)
        ' Same order as ClassStmt's constructor: the Stmt constructor first, then Tokens, Line,
        ' Attrs, EnumName and EnumTyp.
        Dim enumpctr0 = enump.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, Type.EmptyTypes)
        Dim enumpctr0Il As ILGenerator = enumpctr0.GetILGenerator()
        Dim enumpctr0Retval As ParameterBuilder = enumpctr0.DefineParameter(0, ParameterAttributes.Retval, "")
        enumpctr0Il.MarkSequencePoint(doc38, 8, 1, 8, 100)
        enumpctr0Il.Emit(OpCodes.Ldarg_0)
        enumpctr0Il.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(Type.EmptyTypes))
        enumpctr0Il.MarkSequencePoint(doc38, 9, 1, 9, 100)
        enumpctr0Il.Emit(OpCodes.Ldarg_0)
        enumpctr0Il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        enumpctr0Il.Emit(OpCodes.Conv_U)
        enumpctr0Il.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        ' Tokens is again an empty Token array, so code reading a fresh EnumStmt's Tokens gets
        ' length 0 rather than Nothing.
        enumpctr0Il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        enumpctr0Il.MarkSequencePoint(doc38, 10, 1, 10, 100)
        enumpctr0Il.Emit(OpCodes.Ldarg_0)
        enumpctr0Il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        enumpctr0Il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        enumpctr0Il.MarkSequencePoint(doc38, 11, 1, 11, 100)
        enumpctr0Il.Emit(OpCodes.Ldarg_0)
        enumpctr0Il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        enumpctr0Il.Emit(OpCodes.Conv_U)
        enumpctr0Il.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute"))
        enumpctr0Il.Emit(OpCodes.Stfld, att0)
        enumpctr0Il.MarkSequencePoint(doc38, 12, 1, 12, 100)
        enumpctr0Il.Emit(OpCodes.Ldarg_0)
        enumpctr0Il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.Ident").GetConstructor(Type.EmptyTypes))
        enumpctr0Il.Emit(OpCodes.Stfld, ident)
        enumpctr0Il.MarkSequencePoint(doc38, 13, 1, 13, 100)
        enumpctr0Il.Emit(OpCodes.Ldarg_0)
        enumpctr0Il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
        enumpctr0Il.Emit(OpCodes.Stfld, enumtyp)
        enumpctr0Il.MarkSequencePoint(doc38, 14, 1, 14, 100)
        enumpctr0Il.Emit(OpCodes.Ret)


        ' One-slot parameter type array, giving AddAttr(Attribute) the same signature as
        ' ClassStmt's.
        Dim Types As Type() = New Type() {}
        ReDim Preserve Types(UBound(Types) + 1)
        Types(UBound(Types)) = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute")
        Dim enumpaddattr = enump.DefineMethod("AddAttr", MethodAttributes.Public, GetType(Void), Types)
        Dim enumpaddattrIl As ILGenerator = enumpaddattr.GetILGenerator()
        Dim enumpaddattrRetval As ParameterBuilder = enumpaddattr.DefineParameter(0, ParameterAttributes.Retval, "")
        Dim enumpaddattrv0 = enumpaddattr.DefineParameter(1, ParameterAttributes.None, "attrtoadd")
        enumpaddattrIl.MarkSequencePoint(doc38, 18, 1, 18, 100)
        ' Local indices again follow declaration order: len, destl, stopel, i, destarr, numbered 0
        ' to 4.
        Dim enumpaddattrv1 = enumpaddattrIl.DeclareLocal(GetType(Integer))
        enumpaddattrv1.SetLocalSymInfo("len")
        enumpaddattrIl.Emit(OpCodes.Ldarg_0)
        enumpaddattrIl.Emit(OpCodes.Ldfld, att0)
        Typ = att0.FieldType
        enumpaddattrIl.Emit(OpCodes.Ldlen)
        enumpaddattrIl.Emit(OpCodes.Conv_I4)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Stloc, 0)
        enumpaddattrIl.MarkSequencePoint(doc38, 19, 1, 19, 100)
        Dim enumpaddattrv2 = enumpaddattrIl.DeclareLocal(GetType(Integer))
        enumpaddattrv2.SetLocalSymInfo("destl")
        enumpaddattrIl.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Add)
        enumpaddattrIl.Emit(OpCodes.Stloc, 1)
        enumpaddattrIl.MarkSequencePoint(doc38, 20, 1, 20, 100)
        Dim enumpaddattrv3 = enumpaddattrIl.DeclareLocal(GetType(Integer))
        enumpaddattrv3.SetLocalSymInfo("stopel")
        enumpaddattrIl.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Sub)
        enumpaddattrIl.Emit(OpCodes.Stloc, 2)
        enumpaddattrIl.MarkSequencePoint(doc38, 21, 1, 21, 100)
        Dim enumpaddattrv4 = enumpaddattrIl.DeclareLocal(GetType(Integer))
        enumpaddattrv4.SetLocalSymInfo("i")
        ' As in ClassStmt, i starts at -1 so the increment at the loop head makes the first index
        ' 0.
        enumpaddattrIl.Emit(OpCodes.Ldc_I4, -1)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Stloc, 3)
        enumpaddattrIl.MarkSequencePoint(doc38, 23, 1, 23, 100)
        Dim enumpaddattrv5 = enumpaddattrIl.DeclareLocal(asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType)
        enumpaddattrv5.SetLocalSymInfo("destarr")
        enumpaddattrIl.Emit(OpCodes.Ldloc, 1)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Conv_U)
        enumpaddattrIl.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute"))
        enumpaddattrIl.Emit(OpCodes.Stloc, 4)
        enumpaddattrIl.MarkSequencePoint(doc38, 25, 1, 25, 100)
        Dim While2cnt0 As Label = enumpaddattrIl.DefineLabel
        enumpaddattrIl.MarkSequencePoint(doc38, 26, 1, 26, 100)
        Dim While2exit0 As Label = enumpaddattrIl.DefineLabel
        enumpaddattrIl.MarkSequencePoint(doc38, 28, 1, 28, 100)
        enumpaddattrIl.MarkLabel(While2cnt0)
        enumpaddattrIl.MarkSequencePoint(doc38, 30, 1, 30, 100)
        ' Loop head: i goes up by one before the guarded copy of Attrs(i) into destarr(i).
        enumpaddattrIl.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Add)
        enumpaddattrIl.Emit(OpCodes.Stloc, 3)
        enumpaddattrIl.MarkSequencePoint(doc38, 32, 1, 32, 100)
        ' The copy is skipped when Attrs is empty, because there is no element to read.
        enumpaddattrIl.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        Dim lbl0false As Label = enumpaddattrIl.DefineLabel
        Dim lbl0true As Label = enumpaddattrIl.DefineLabel
        Dim lbl0exit As Label = enumpaddattrIl.DefineLabel
        enumpaddattrIl.Emit(OpCodes.Bgt, lbl0true)
        enumpaddattrIl.Emit(OpCodes.Br, lbl0false)
        enumpaddattrIl.MarkLabel(lbl0true)
        enumpaddattrIl.MarkSequencePoint(doc38, 34, 1, 34, 100)
        enumpaddattrIl.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType
        Typ02 = Typ
        enumpaddattrIl.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Conv_U)
        Typ = Typ02
        enumpaddattrIl.Emit(OpCodes.Ldarg_0)
        enumpaddattrIl.Emit(OpCodes.Ldfld, att0)
        Typ = att0.FieldType
        Typ02 = Typ
        enumpaddattrIl.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Conv_U)
        Typ = Typ02
        enumpaddattrIl.Emit(OpCodes.Ldelem, Typ.GetElementType())
        Typ = Typ.GetElementType()
        enumpaddattrIl.Emit(OpCodes.Stelem, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType.GetElementType)
        enumpaddattrIl.MarkSequencePoint(doc38, 36, 1, 36, 100)
        enumpaddattrIl.Emit(OpCodes.Br, lbl0exit)
        enumpaddattrIl.MarkLabel(lbl0false)
        enumpaddattrIl.Emit(OpCodes.Br, lbl0exit)
        enumpaddattrIl.MarkLabel(lbl0exit)
        enumpaddattrIl.MarkSequencePoint(doc38, 38, 1, 38, 100)
        ' Exits after copying index stopel. Example: len 1 gives stopel 0, so one pass copies
        ' Attrs(0) and leaves.
        enumpaddattrIl.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Ldloc, 2)
        Typ = GetType(Integer)
        Dim lbl1false As Label = enumpaddattrIl.DefineLabel
        Dim lbl1true As Label = enumpaddattrIl.DefineLabel
        Dim lbl1exit As Label = enumpaddattrIl.DefineLabel
        enumpaddattrIl.Emit(OpCodes.Beq, lbl1true)
        enumpaddattrIl.Emit(OpCodes.Br, lbl1false)
        enumpaddattrIl.MarkLabel(lbl1true)
        enumpaddattrIl.MarkSequencePoint(doc38, 39, 1, 39, 100)
        enumpaddattrIl.Emit(OpCodes.Br, While2exit0)
        enumpaddattrIl.MarkSequencePoint(doc38, 40, 1, 40, 100)
        enumpaddattrIl.Emit(OpCodes.Br, lbl1exit)
        enumpaddattrIl.MarkLabel(lbl1false)
        enumpaddattrIl.MarkSequencePoint(doc38, 41, 1, 41, 100)
        ' Exits at once when stopel is -1, meaning Attrs was empty; otherwise it jumps back to the
        ' loop head.
        enumpaddattrIl.Emit(OpCodes.Ldloc, 2)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Ldc_I4, -1)
        Typ = GetType(Integer)
        Dim lbl2false As Label = enumpaddattrIl.DefineLabel
        Dim lbl2true As Label = enumpaddattrIl.DefineLabel
        Dim lbl2exit As Label = enumpaddattrIl.DefineLabel
        enumpaddattrIl.Emit(OpCodes.Beq, lbl2false)
        enumpaddattrIl.Emit(OpCodes.Br, lbl2true)
        enumpaddattrIl.MarkLabel(lbl2true)
        enumpaddattrIl.MarkSequencePoint(doc38, 42, 1, 42, 100)
        enumpaddattrIl.Emit(OpCodes.Br, While2cnt0)
        enumpaddattrIl.MarkSequencePoint(doc38, 43, 1, 43, 100)
        enumpaddattrIl.Emit(OpCodes.Br, lbl2exit)
        enumpaddattrIl.MarkLabel(lbl2false)
        enumpaddattrIl.MarkSequencePoint(doc38, 44, 1, 44, 100)
        enumpaddattrIl.Emit(OpCodes.Br, While2exit0)
        enumpaddattrIl.MarkSequencePoint(doc38, 45, 1, 45, 100)
        enumpaddattrIl.Emit(OpCodes.Br, lbl2exit)
        enumpaddattrIl.MarkLabel(lbl2exit)
        enumpaddattrIl.MarkSequencePoint(doc38, 46, 1, 46, 100)
        enumpaddattrIl.Emit(OpCodes.Br, lbl1exit)
        enumpaddattrIl.MarkLabel(lbl1exit)
        enumpaddattrIl.MarkSequencePoint(doc38, 48, 1, 48, 100)
        enumpaddattrIl.MarkLabel(While2exit0)
        enumpaddattrIl.MarkSequencePoint(doc38, 50, 1, 50, 100)
        ' Puts attrtoadd in the last slot, index len. Example: len 0 gives a one-slot array
        ' holding only the new attribute.
        enumpaddattrIl.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType
        Typ02 = Typ
        enumpaddattrIl.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        enumpaddattrIl.Emit(OpCodes.Conv_U)
        Typ = Typ02
        enumpaddattrIl.Emit(OpCodes.Ldarg, 1)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute")
        enumpaddattrIl.Emit(OpCodes.Stelem, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType.GetElementType)
        enumpaddattrIl.MarkSequencePoint(doc38, 52, 1, 52, 100)
        ' Assigns the grown array to Attrs, so each call lengthens Attrs by exactly one.
        enumpaddattrIl.Emit(OpCodes.Ldarg_0)
        enumpaddattrIl.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType
        enumpaddattrIl.Emit(OpCodes.Stfld, att0)
        enumpaddattrIl.MarkSequencePoint(doc38, 54, 1, 54, 100)
        enumpaddattrIl.Emit(OpCodes.Ret)


        ' Finishes EnumStmt; its members are fixed from here on.
        enump.CreateType()

    End Sub

End Module

' Builds a set of public AST statement classes in the dynamic module mdl through Reflection.Emit,
' each deriving from tokenizer.AST.Stmts.Stmt and finished with CreateType. Each Sub defines one
' type: it declares public fields whose types are looked up by full name with asm.GetType. It then
' emits a parameterless constructor that calls the Stmt constructor, sets the inherited Tokens to
' an empty Token array and Line to 0, and fills each of its own fields with a new object or an
' empty array. Sequence points tie the emitted IL to lines of doc41, doc42 or doc43 for debugging.
' The base and field types must already resolve through asm.GetType when each Sub runs, and the
' module-level Typ and Typ02 track the type of the value last pushed.
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Diagnostics.SymbolStore

Partial Friend Module Module1

    ''' <summary>
    ''' Defines FieldStmt, which holds attributes, a name and a type token, with a constructor that
    ''' leaves none of them null and an AddAttr method that grows Attrs by one element per call.
    ''' </summary>
    Public Sub FieldStmt()
        ' DefineType is called on mdl, so the class lives in that dynamic module, and Stmt,
        ' fetched by full name, becomes its parent.
        Dim tb = mdl.DefineType("tokenizer.AST.Stmts.FieldStmt", System.Reflection.TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        ' Attrs is a plain array, so AddAttr has to replace it with a longer copy each time an
        ' attribute is added.
        Dim ff = tb.DefineField("Attrs", asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType, System.Reflection.FieldAttributes.Public)
        Dim ff2 = tb.DefineField("FieldName", asm.GetType("tokenizer.AST.Tokens.Ident"), System.Reflection.FieldAttributes.Public)
        Dim ff3 = tb.DefineField("FieldTyp", asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok"), System.Reflection.FieldAttributes.Public)

        ' The constructor is public, uses the standard calling convention and takes no parameters,
        ' so constructing a FieldStmt with no arguments runs this emitted body.
        Dim cstmeth = tb.DefineConstructor(System.Reflection.MethodAttributes.Public, System.Reflection.CallingConventions.Standard, System.Type.EmptyTypes)
        Dim cstil = cstmeth.GetILGenerator
        ' Position 0 of DefineParameter refers to the return value rather than to an argument, and
        ' it is given no name here.
        Dim cstpar1 = cstmeth.DefineParameter(0, ParameterAttributes.Retval, "")
        ' Each MarkSequencePoint ties the IL that follows to one line of doc41, spanning columns 1
        ' to 100, so a debugger can step through the emitted body line by line.
        cstil.MarkSequencePoint(doc41, 8, 1, 8, 100)
        ' The base Stmt constructor runs first, before any field of this instance is written.
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(System.Type.EmptyTypes))
        cstil.MarkSequencePoint(doc41, 9, 1, 9, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        ' Pushes the length 0 and converts it to a native unsigned int, the form Newarr takes, so
        ' Tokens starts as an empty Token array rather than null.
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Conv_U)
        cstil.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        ' Tokens and Line are inherited fields found by name on Stmt, so renaming them there
        ' breaks these lookups.
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        cstil.MarkSequencePoint(doc41, 10, 1, 10, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        cstil.MarkSequencePoint(doc41, 11, 1, 11, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Conv_U)
        ' Attrs also starts empty, which AddAttr depends on: a length of 0 sends the first call
        ' straight to storing the new attribute at index 0.
        cstil.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute"))
        cstil.Emit(OpCodes.Stfld, ff)
        cstil.MarkSequencePoint(doc41, 12, 1, 12, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        ' FieldName and FieldTyp each receive a new object from their parameterless constructors,
        ' so reading them right after construction never yields null.
        cstil.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.Ident").GetConstructor(System.Type.EmptyTypes))
        cstil.Emit(OpCodes.Stfld, ff2)
        cstil.MarkSequencePoint(doc41, 13, 1, 13, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(System.Type.EmptyTypes))
        cstil.Emit(OpCodes.Stfld, ff3)
        cstil.MarkSequencePoint(doc41, 14, 1, 14, 100)
        cstil.Emit(OpCodes.Ret)

        ' AddAttr(attrtoadd) returns nothing. It allocates an array one longer than Attrs, copies
        ' Attrs element by element, puts attrtoadd in the last slot and assigns the new array back
        ' to Attrs. Example: with two attributes, len is 2, destl is 3 and stopel is 1. The loop
        ' copies indices 0 and 1, stops when i equals 1, then stores attrtoadd at index 2.
        Dim addmeth = tb.DefineMethod("AddAttr", System.Reflection.MethodAttributes.Public, GetType(Void), New Type() {asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute")})
        Dim addil = addmeth.GetILGenerator
        Dim addpar1 = addmeth.DefineParameter(0, ParameterAttributes.Retval, "")
        ' Position 1 names the single argument, which is loaded later with Ldarg 1 because
        ' argument 0 is the instance.
        Dim addpar2 = addmeth.DefineParameter(1, ParameterAttributes.None, "attrtoadd")
        addil.MarkSequencePoint(doc41, 18, 1, 18, 100)
        ' Locals get indices in declaration order: len 0, destl 1, stopel 2, i 3 and destarr 4.
        ' The numeric Stloc and Ldloc operands below depend on that order, so the declarations
        ' must not be reordered and no other local may be inserted between them.
        Dim lenLocal = addil.DeclareLocal(GetType(Integer))
        lenLocal.SetLocalSymInfo("len")
        addil.Emit(OpCodes.Ldarg_0)
        addil.Emit(OpCodes.Ldfld, ff)
        ' Typ records the array now on the stack; Ldlen then replaces it with its length, which
        ' Conv_I4 narrows to Int32.
        Typ = ff.FieldType
        addil.Emit(OpCodes.Ldlen)
        addil.Emit(OpCodes.Conv_I4)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Stloc, 0)
        addil.MarkSequencePoint(doc41, 19, 1, 19, 100)
        ' destl is the size of the new array, one more than the current length.
        Dim destlLocal = addil.DeclareLocal(GetType(Integer))
        destlLocal.SetLocalSymInfo("destl")
        addil.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Add)
        addil.Emit(OpCodes.Stloc, 1)
        addil.MarkSequencePoint(doc41, 20, 1, 20, 100)
        ' stopel is the last index to copy. It is -1 when Attrs is empty, and the loop uses that
        ' value as its exit signal for that case.
        Dim stopelLocal = addil.DeclareLocal(GetType(Integer))
        stopelLocal.SetLocalSymInfo("stopel")
        addil.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Sub)
        addil.Emit(OpCodes.Stloc, 2)
        addil.MarkSequencePoint(doc41, 21, 1, 21, 100)
        ' i starts at -1 because the loop increments it before use, so the first index copied is
        ' 0.
        Dim indexLocal = addil.DeclareLocal(GetType(Integer))
        indexLocal.SetLocalSymInfo("i")
        addil.Emit(OpCodes.Ldc_I4, -1)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Stloc, 3)
        addil.MarkSequencePoint(doc41, 23, 1, 23, 100)
        Dim destarrLocal = addil.DeclareLocal(asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType)
        destarrLocal.SetLocalSymInfo("destarr")
        addil.Emit(OpCodes.Ldloc, 1)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Conv_U)
        addil.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute"))
        addil.Emit(OpCodes.Stloc, 4)
        addil.MarkSequencePoint(doc41, 25, 1, 25, 100)
        ' Label1 is the top of the copy loop, and Label25 is its exit, defined early so that
        ' branches inside the loop can jump forward to it.
        Dim Label1 = addil.DefineLabel
        addil.MarkSequencePoint(doc41, 26, 1, 26, 100)
        Dim Label25 = addil.DefineLabel
        addil.MarkSequencePoint(doc41, 28, 1, 28, 100)
        addil.MarkLabel(Label1)
        addil.MarkSequencePoint(doc41, 30, 1, 30, 100)
        ' At the loop head i is incremented first, so the body always runs at least once, even
        ' when Attrs is empty.
        addil.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Ldc_I4, 1)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Add)
        addil.Emit(OpCodes.Stloc, 3)
        addil.MarkSequencePoint(doc41, 32, 1, 32, 100)
        ' Compares len with 0 as signed integers. Bgt jumps to the copy only when Attrs has
        ' elements, which keeps Ldelem from reading index 0 of an empty array.
        addil.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)

        ' Label3 marks the copy, Label2 marks the path that skips it, and Label4 is where the two
        ' paths join.
        Dim Label2 = addil.DefineLabel
        Dim Label3 = addil.DefineLabel
        Dim Label4 = addil.DefineLabel
        addil.Emit(OpCodes.Bgt, Label3)

        addil.Emit(OpCodes.Br, Label2)
        addil.MarkLabel(Label3)
        addil.MarkSequencePoint(doc41, 34, 1, 34, 100)
        ' Pushes destarr and i, then the old array and i, so Stelem finds array, index and value
        ' in that order and performs destarr(i) = Attrs(i). Typ02 saves each array type while the
        ' index is pushed, and Typ is restored from it afterwards.
        addil.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType
        Typ02 = Typ
        addil.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Conv_U)
        Typ = Typ02
        addil.Emit(OpCodes.Ldarg_0)
        addil.Emit(OpCodes.Ldfld, ff)
        Typ = ff.FieldType
        Typ02 = Typ
        addil.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Conv_U)
        Typ = Typ02
        ' The element type for Ldelem is taken from Typ, which at this point holds the restored
        ' Attrs field type, so it resolves to Attribute.
        addil.Emit(OpCodes.Ldelem, Typ.GetElementType)
        Typ = Typ.GetElementType
        addil.Emit(OpCodes.Stelem, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType.GetElementType)
        addil.MarkSequencePoint(doc41, 36, 1, 36, 100)

        addil.Emit(OpCodes.Br, Label4)
        ' On the empty-array path, control reaches Label4 without copying anything.
        addil.MarkLabel(Label2)
        addil.Emit(OpCodes.Br, Label4)
        addil.MarkLabel(Label4)
        addil.MarkSequencePoint(doc41, 38, 1, 38, 100)
        ' First exit test: when i has reached stopel, the last element has been copied and control
        ' leaves for Label25. Example: len 1 gives stopel 0, so the first pass copies index 0 and
        ' exits.
        addil.Emit(OpCodes.Ldloc, 3)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Ldloc, 2)
        Typ = GetType(Int32)

        Dim Label5 = addil.DefineLabel
        Dim Label6 = addil.DefineLabel
        Dim Label7 = addil.DefineLabel

        addil.Emit(OpCodes.Beq, Label6)

        addil.Emit(OpCodes.Br, Label5)
        addil.MarkLabel(Label6)
        addil.MarkSequencePoint(doc41, 39, 1, 39, 100)
        addil.Emit(OpCodes.Br, Label25)
        addil.MarkSequencePoint(doc41, 40, 1, 40, 100)
        addil.Emit(OpCodes.Br, Label7)
        addil.MarkLabel(Label5)
        addil.MarkSequencePoint(doc41, 41, 1, 41, 100)
        ' Second exit test: stopel is -1 only when Attrs was empty. After the first increment i is
        ' already 0, past -1, so the first test cannot stop the loop in that case, and this check
        ' does.
        addil.Emit(OpCodes.Ldloc, 2)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Ldc_I4, -1)
        Typ = GetType(Int32)

        Dim Label8 = addil.DefineLabel
        Dim Label9 = addil.DefineLabel
        Dim Label10 = addil.DefineLabel

        addil.Emit(OpCodes.Beq, Label8)

        addil.Emit(OpCodes.Br, Label9)
        addil.MarkLabel(Label9)
        addil.MarkSequencePoint(doc41, 42, 1, 42, 100)
        ' When neither exit matches, control jumps back to Label1 for the next index.
        addil.Emit(OpCodes.Br, Label1)
        addil.MarkSequencePoint(doc41, 43, 1, 43, 100)
        addil.Emit(OpCodes.Br, Label10)
        addil.MarkLabel(Label8)
        addil.MarkSequencePoint(doc41, 44, 1, 44, 100)
        addil.Emit(OpCodes.Br, Label25)
        addil.MarkSequencePoint(doc41, 45, 1, 45, 100)
        addil.Emit(OpCodes.Br, Label10)
        addil.MarkLabel(Label10)
        addil.MarkSequencePoint(doc41, 46, 1, 46, 100)
        addil.Emit(OpCodes.Br, Label7)
        addil.MarkLabel(Label7)
        addil.MarkSequencePoint(doc41, 48, 1, 48, 100)
        ' At the exit point the code stores destarr(len) = attrtoadd; because destarr has len + 1
        ' slots, index len is always its last slot.
        addil.MarkLabel(Label25)
        addil.MarkSequencePoint(doc41, 50, 1, 50, 100)
        addil.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType
        Typ02 = Typ
        addil.Emit(OpCodes.Ldloc, 0)
        Typ = GetType(Int32)
        addil.Emit(OpCodes.Conv_U)
        Typ = Typ02
        addil.Emit(OpCodes.Ldarg, 1)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute")
        addil.Emit(OpCodes.Stelem, asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType.GetElementType)
        addil.MarkSequencePoint(doc41, 52, 1, 52, 100)
        ' Replaces Attrs with the new array; the old array is left unchanged, so anything still
        ' holding it does not see the addition.
        addil.Emit(OpCodes.Ldarg_0)
        addil.Emit(OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Attributes.Attribute").MakeArrayType
        addil.Emit(OpCodes.Stfld, ff)
        addil.MarkSequencePoint(doc41, 54, 1, 54, 100)
        addil.Emit(OpCodes.Ret)

        ' CreateType completes FieldStmt. Members cannot be added to the TypeBuilder afterwards,
        ' so every DefineField and DefineMethod call must come before it.
        tb.CreateType()
    End Sub

    ''' <summary>
    ''' TryStmt declares no fields and no constructor, so CreateType supplies a default public
    ''' constructor that calls the parameterless Stmt constructor. None of the field setup the other
    ''' constructors emit takes place for this type.
    ''' </summary>
    Public Sub TryStmt()
        Dim tb = mdl.DefineType("tokenizer.AST.Stmts.TryStmt", System.Reflection.TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))

        tb.CreateType()
    End Sub

    ''' <summary>
    ''' CatchStmt holds an Ident in ExName and a TypeTok in ExTyp. Its constructor follows the same
    ''' steps as FieldStmt's, without the Attrs array, and cites lines of doc42.
    ''' </summary>
    Public Sub CatchStmt()
        Dim tb = mdl.DefineType("tokenizer.AST.Stmts.CatchStmt", System.Reflection.TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        Dim ff = tb.DefineField("ExName", asm.GetType("tokenizer.AST.Tokens.Ident"), System.Reflection.FieldAttributes.Public)
        Dim ff2 = tb.DefineField("ExTyp", asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok"), System.Reflection.FieldAttributes.Public)
        Dim cstmeth = tb.DefineConstructor(System.Reflection.MethodAttributes.Public, System.Reflection.CallingConventions.Standard, System.Type.EmptyTypes)
        Dim cstil = cstmeth.GetILGenerator
        Dim cstpar1 = cstmeth.DefineParameter(0, ParameterAttributes.Retval, "")
        cstil.MarkSequencePoint(doc42, 11, 1, 11, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(System.Type.EmptyTypes))
        cstil.MarkSequencePoint(doc42, 12, 1, 12, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Conv_U)
        cstil.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        cstil.MarkSequencePoint(doc42, 13, 1, 13, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        cstil.MarkSequencePoint(doc42, 14, 1, 14, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.Ident").GetConstructor(System.Type.EmptyTypes))
        cstil.Emit(OpCodes.Stfld, ff)
        cstil.MarkSequencePoint(doc42, 15, 1, 15, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(System.Type.EmptyTypes))
        cstil.Emit(OpCodes.Stfld, ff2)
        cstil.MarkSequencePoint(doc42, 16, 1, 16, 100)
        cstil.Emit(OpCodes.Ret)

        tb.CreateType()
    End Sub

    ''' <summary>
    ''' Like TryStmt, FinallyStmt adds nothing to Stmt beyond its own type name and the default
    ''' constructor.
    ''' </summary>
    Public Sub FinallyStmt()
        Dim tb = mdl.DefineType("tokenizer.AST.Stmts.FinallyStmt", System.Reflection.TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))

        tb.CreateType()
    End Sub

    ''' <summary>
    ''' ThrowStmt carries one Expr in RExp, which its constructor sets to a new Expr object.
    ''' </summary>
    Public Sub ThrowStmt()
        Dim tb = mdl.DefineType("tokenizer.AST.Stmts.ThrowStmt", System.Reflection.TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        Dim ff = tb.DefineField("RExp", asm.GetType("tokenizer.AST.Exprs.Expr"), System.Reflection.FieldAttributes.Public)
        Dim cstmeth = tb.DefineConstructor(System.Reflection.MethodAttributes.Public, System.Reflection.CallingConventions.Standard, System.Type.EmptyTypes)
        Dim cstil = cstmeth.GetILGenerator
        Dim cstpar1 = cstmeth.DefineParameter(0, ParameterAttributes.Retval, "")
        cstil.MarkSequencePoint(doc42, 29, 1, 29, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(System.Type.EmptyTypes))
        cstil.MarkSequencePoint(doc42, 30, 1, 30, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Conv_U)
        cstil.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        cstil.MarkSequencePoint(doc42, 31, 1, 31, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        cstil.MarkSequencePoint(doc42, 32, 1, 32, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        ' GetConstructor(EmptyTypes) finds only a public parameterless constructor of Expr; if
        ' Expr has none, it returns Nothing.
        cstil.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Exprs.Expr").GetConstructor(System.Type.EmptyTypes))
        cstil.Emit(OpCodes.Stfld, ff)
        cstil.MarkSequencePoint(doc42, 33, 1, 33, 100)
        cstil.Emit(OpCodes.Ret)
        tb.CreateType()
    End Sub

    ''' <summary>
    ''' LabelStmt, PlaceStmt and GotoStmt share one layout: a single LabelName Ident set to a new
    ''' Ident. They differ only in type name and in the doc43 lines their sequence points cite.
    ''' </summary>
    Public Sub LabelStmt()
        Dim tb = mdl.DefineType("tokenizer.AST.Stmts.LabelStmt", System.Reflection.TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        Dim ff = tb.DefineField("LabelName", asm.GetType("tokenizer.AST.Tokens.Ident"), System.Reflection.FieldAttributes.Public)

        Dim cstmeth = tb.DefineConstructor(System.Reflection.MethodAttributes.Public, System.Reflection.CallingConventions.Standard, System.Type.EmptyTypes)
        Dim cstil = cstmeth.GetILGenerator
        Dim cstpar1 = cstmeth.DefineParameter(0, ParameterAttributes.Retval, "")
        cstil.MarkSequencePoint(doc43, 6, 1, 6, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(System.Type.EmptyTypes))
        cstil.MarkSequencePoint(doc43, 7, 1, 7, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Conv_U)
        cstil.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        cstil.MarkSequencePoint(doc43, 8, 1, 8, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        cstil.MarkSequencePoint(doc43, 9, 1, 9, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.Ident").GetConstructor(System.Type.EmptyTypes))
        cstil.Emit(OpCodes.Stfld, ff)
        cstil.MarkSequencePoint(doc43, 10, 1, 10, 100)
        cstil.Emit(OpCodes.Ret)

        tb.CreateType()
    End Sub

    ''' <summary>
    ''' PlaceStmt is built the same way as LabelStmt, mapped to a later range of doc43.
    ''' </summary>
    Public Sub PlaceStmt()
        Dim tb = mdl.DefineType("tokenizer.AST.Stmts.PlaceStmt", System.Reflection.TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        Dim ff = tb.DefineField("LabelName", asm.GetType("tokenizer.AST.Tokens.Ident"), System.Reflection.FieldAttributes.Public)

        Dim cstmeth = tb.DefineConstructor(System.Reflection.MethodAttributes.Public, System.Reflection.CallingConventions.Standard, System.Type.EmptyTypes)
        Dim cstil = cstmeth.GetILGenerator
        Dim cstpar1 = cstmeth.DefineParameter(0, ParameterAttributes.Retval, "")
        cstil.MarkSequencePoint(doc43, 19, 1, 19, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(System.Type.EmptyTypes))
        cstil.MarkSequencePoint(doc43, 20, 1, 20, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Conv_U)
        cstil.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        cstil.MarkSequencePoint(doc43, 21, 1, 21, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        cstil.MarkSequencePoint(doc43, 22, 1, 22, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.Ident").GetConstructor(System.Type.EmptyTypes))
        cstil.Emit(OpCodes.Stfld, ff)
        cstil.MarkSequencePoint(doc43, 23, 1, 23, 100)
        cstil.Emit(OpCodes.Ret)

        tb.CreateType()
    End Sub

    ''' <summary>
    ''' GotoStmt repeats that shape, with its sequence points in the highest doc43 range used here.
    ''' </summary>
    Public Sub GotoStmt()
        Dim tb = mdl.DefineType("tokenizer.AST.Stmts.GotoStmt", System.Reflection.TypeAttributes.Public, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        Dim ff = tb.DefineField("LabelName", asm.GetType("tokenizer.AST.Tokens.Ident"), System.Reflection.FieldAttributes.Public)

        Dim cstmeth = tb.DefineConstructor(System.Reflection.MethodAttributes.Public, System.Reflection.CallingConventions.Standard, System.Type.EmptyTypes)
        Dim cstil = cstmeth.GetILGenerator
        Dim cstpar1 = cstmeth.DefineParameter(0, ParameterAttributes.Retval, "")
        cstil.MarkSequencePoint(doc43, 32, 1, 32, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Stmts.Stmt").GetConstructor(System.Type.EmptyTypes))
        cstil.MarkSequencePoint(doc43, 33, 1, 33, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Conv_U)
        cstil.Emit(OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Tokens"))
        cstil.MarkSequencePoint(doc43, 34, 1, 34, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Int32)
        cstil.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Stmts.Stmt").GetField("Line"))
        cstil.MarkSequencePoint(doc43, 35, 1, 35, 100)
        cstil.Emit(OpCodes.Ldarg_0)
        cstil.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.Ident").GetConstructor(System.Type.EmptyTypes))
        cstil.Emit(OpCodes.Stfld, ff)
        cstil.MarkSequencePoint(doc43, 36, 1, 36, 100)
        cstil.Emit(OpCodes.Ret)
        tb.CreateType()
    End Sub

End Module

' Builds a small set of public AST classes into a dynamic assembly with Reflection.Emit. Each
' generator method defines one type in mdl, emits its constructor and method IL with sequence
' points into symbol documents, and then bakes it with CreateType. Later generators look up
' earlier types by full name through asm, so Token must be built before Expr and Stmt, and Stmt
' before StmtSet. asm, mdl and the document writers must be set before any generator runs.
' Separately, MakeGetType resolves type names using paired arrays of name prefixes and assemblies,
' which addstr and addasm fill.
Partial Module Module1
    Public asmName As System.Reflection.AssemblyName
    ''' <summary>
    ''' The generators read this through GetType to find types that earlier generators already
    ''' defined.
    ''' </summary>
    Public asm As System.Reflection.Emit.AssemblyBuilder
    ''' <summary>
    ''' Scratch record of the static type of the value the emitted IL last pushed. In AddToken it
    ''' picks the element type for Ldelem; in the other generators here its assignments do not
    ''' change the IL.
    ''' </summary>
    Public Typ As Type
    ''' <summary>
    ''' Holds an array's type while its index is pushed, so that Typ can be set back to the array
    ''' type before the element access.
    ''' </summary>
    Public Typ02 As Type
    Public Typ03 As Type
    Public Typ04 As Type
    Public interfacebool As Boolean
    ''' <summary>
    ''' The module in which every generator here defines its type.
    ''' </summary>
    Public mdl As System.Reflection.Emit.ModuleBuilder
    Public resw As System.Resources.IResourceWriter
    Public resobj As Object
    ''' <summary>
    ''' These are symbol documents that sequence points refer to. Token marks doc2, Expr marks doc3,
    ''' and Stmt and StmtSet share doc4, so each must be assigned before its generator runs.
    ''' </summary>
    Private doc As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc2 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc3 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc4 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc5 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc6 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc7 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc8 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc9 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc10 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc11 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc12 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc13 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc14 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc15 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc16 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc17 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc18 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc19 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc20 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc21 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc22 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc23 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc24 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc25 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc26 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc27 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc28 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc29 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc30 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc31 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc32 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc33 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc34 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc35 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc36 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc37 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc38 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc39 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc40 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc41 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc42 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc43 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc44 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc45 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    Private doc46 As System.Diagnostics.SymbolStore.ISymbolDocumentWriter
    ''' <summary>
    ''' Parallel to impasm: entry k is a name prefix that MakeGetType matches, and impasm(k) is the
    ''' assembly searched for names with that prefix. Both arrays start empty, with upper bound -1.
    ''' </summary>
    Public impstr(-1) As String
    Public impasm(-1) As System.Reflection.Assembly
    ''' <summary>
    ''' Grows impstr by one and appends. Each call must be paired with an addasm call in the same
    ''' order, or the indices drift apart and MakeGetType picks the wrong assembly or reads past the
    ''' end of impasm.
    ''' </summary>
    Public Sub addstr(ByVal str As String)
        ' UBound of the empty array is -1, so the first call makes a one-element array with bound
        ' 0. ReDim Preserve copies the whole array on each call.
        ReDim Preserve impstr(UBound(impstr) + 1)
        impstr(UBound(impstr)) = str
    End Sub
    ''' <summary>
    ''' Counterpart of addstr; the pairing rule there applies to this too.
    ''' </summary>
    Public Sub addasm(ByVal asm As System.Reflection.Assembly)
        ReDim Preserve impasm(UBound(impasm) + 1)
        impasm(UBound(impasm)) = asm
    End Sub
    ''' <summary>
    ''' Resolves a type name to a Type. The last prefix in impstr that the name matches picks the
    ''' assembly from impasm; if none matches, Type.GetType is used. A name ending in brackets is
    ''' looked up as a one-dimensional array of its base type, and Nothing is returned when the
    ''' chosen lookup finds no type.
    ''' </summary>
    Public Function MakeGetType(ByVal TypeName As String) As Type
        Dim isArray As Boolean = False
        Dim it, index, lim As Integer
        ' The Like pattern [[] matches a literal '[', so this accepts any name ending in a
        ' bracketed part, such as Foo[] or Foo[3]. The text inside the brackets is dropped, so
        ' Foo[3] is looked up as Foo[].
        If TypeName Like "*[[]*]" Then
            Dim st() As String = TypeName.Split(New Char() {"["c, "]"c})
            ' st(0) is everything before the first '['; for tokenizer.AST.Tokens.Token[] it is
            ' tokenizer.AST.Tokens.Token.
            TypeName = st(0)
            isArray = True
        End If
        index = -1
        it = -1
        lim = impstr.Length - 1
        ' Scans every prefix without stopping, so the last match wins. With impstr = {tokenizer.,
        ' tokenizer.AST.} and the name tokenizer.AST.Exprs.Expr, both match and index ends at 1.
        ' An empty impstr gives lim = -1, so the body never runs.
        While Not it = lim
            it = it + 1
            ' The prefix is used as a Like pattern, so characters such as *, ?, # or [ in it act
            ' as wildcards, not literals.
            If TypeName Like impstr(it) & "*" Then index = it
        End While
        Dim ret As Type
        If index <> -1 Then
            Dim importAsm As System.Reflection.Assembly = impasm(index)
            If isArray Then
                ' The array suffix is added back only after matching, so prefixes are compared
                ' against the element type's name.
                TypeName = TypeName & "[]"
            End If
            ' Assembly.GetType returns Nothing when the assembly has no type with this name.
            ret = importAsm.GetType(TypeName)
        Else
            If isArray Then
                TypeName = TypeName & "[]"
            End If
            ' Without an assembly-qualified name, Type.GetType searches only the calling assembly
            ' and the core library. Names from other assemblies therefore need a registered
            ' prefix.
            ret = Type.GetType(TypeName)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Defines and bakes Token, a public class with public fields Value (String) and Line
    ''' (Integer). Both constructors first call Object's constructor and set Line to 0. The
    ''' parameterless one sets Value to an empty string; the other stores its String argument in
    ''' Value.
    ''' </summary>
    Public Sub Token()
        Dim NewT As System.Reflection.Emit.TypeBuilder = mdl.DefineType("tokenizer.AST.Tokens.Token", Reflection.TypeAttributes.Public, GetType(Object))
        Dim Value As System.Reflection.Emit.FieldBuilder = NewT.DefineField("Value", GetType(String), Reflection.FieldAttributes.Public)
        Dim Line As System.Reflection.Emit.FieldBuilder = NewT.DefineField("Line", GetType(Integer), Reflection.FieldAttributes.Public)
        Dim NewTCnstr0I As System.Reflection.Emit.ConstructorBuilder = NewT.DefineConstructor(Reflection.MethodAttributes.Public, Reflection.CallingConventions.Standard, Type.EmptyTypes)
        Dim NewTCnstr0ILGen As System.Reflection.Emit.ILGenerator = NewTCnstr0I.GetILGenerator()
        ' Position 0 with Retval describes the return slot, not an argument; real parameters are
        ' numbered from 1.
        Dim NewTCnstr0IPar0 As System.Reflection.Emit.ParameterBuilder = NewTCnstr0I.DefineParameter(0, System.Reflection.ParameterAttributes.Retval, "")
        ' Sequence points tie the IL that follows to lines of doc2 for debugging and do not change
        ' behaviour.
        NewTCnstr0ILGen.MarkSequencePoint(doc2, 7, 1, 7, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Call, GetType(Object).GetConstructor(Type.EmptyTypes))
        NewTCnstr0ILGen.MarkSequencePoint(doc2, 8, 1, 8, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldstr, "")
        ' These Typ assignments only keep the stack-type tracker current; the IL emitted in Token
        ' does not depend on them.
        Typ = GetType(String)
        NewTCnstr0ILGen.Emit(Reflection.Emit.OpCodes.Stfld, Value)
        NewTCnstr0ILGen.MarkSequencePoint(doc2, 9, 1, 9, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        NewTCnstr0ILGen.Emit(Reflection.Emit.OpCodes.Stfld, Line)
        NewTCnstr0ILGen.MarkSequencePoint(doc2, 10, 1, 10, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ret)
        ' The parameter type list grows from empty to one String entry, giving the signature
        ' Token(String).
        Dim NewTCnstrTyp1(-1) As Type
        ReDim Preserve NewTCnstrTyp1(UBound(NewTCnstrTyp1) + 1)
        NewTCnstrTyp1(UBound(NewTCnstrTyp1)) = GetType(String)
        Dim NewTCnstr1I As System.Reflection.Emit.ConstructorBuilder = NewT.DefineConstructor(Reflection.MethodAttributes.Public, Reflection.CallingConventions.Standard, NewTCnstrTyp1)
        Dim NewTCnstr1ILGen As System.Reflection.Emit.ILGenerator = NewTCnstr1I.GetILGenerator()
        Dim NewTCnstr1IPar0 As System.Reflection.Emit.ParameterBuilder = NewTCnstr1I.DefineParameter(0, System.Reflection.ParameterAttributes.Retval, "")
        Dim NewTCnstr1IPar1 As System.Reflection.Emit.ParameterBuilder = NewTCnstr1I.DefineParameter(1, System.Reflection.ParameterAttributes.None, "value")
        NewTCnstr1ILGen.MarkSequencePoint(doc2, 13, 1, 13, 100)
        NewTCnstr1ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr1ILGen.Emit(System.Reflection.Emit.OpCodes.Call, GetType(Object).GetConstructor(Type.EmptyTypes))
        NewTCnstr1ILGen.MarkSequencePoint(doc2, 14, 1, 14, 100)
        NewTCnstr1ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        ' Argument 1 is the String parameter; argument 0 is the instance being built.
        NewTCnstr1ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg, 1)
        Typ = GetType(String)
        NewTCnstr1ILGen.Emit(Reflection.Emit.OpCodes.Stfld, Value)
        NewTCnstr1ILGen.MarkSequencePoint(doc2, 15, 1, 15, 100)
        NewTCnstr1ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr1ILGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        NewTCnstr1ILGen.Emit(Reflection.Emit.OpCodes.Stfld, Line)
        NewTCnstr1ILGen.MarkSequencePoint(doc2, 16, 1, 16, 100)
        NewTCnstr1ILGen.Emit(System.Reflection.Emit.OpCodes.Ret)
        ' Baking ends the type's definition; no members can be added to NewT after this.
        NewT.CreateType()
    End Sub
    ''' <summary>
    ''' Defines and bakes Expr, a public class with a Token array and a Line, plus AddToken, which
    ''' appends one token by copying into a new array one element longer. Token must already exist,
    ''' because it is looked up by name through asm.
    ''' </summary>
    Public Sub Expr()
        Dim NewT As System.Reflection.Emit.TypeBuilder = mdl.DefineType("tokenizer.AST.Exprs.Expr", Reflection.TypeAttributes.Public, GetType(Object))
        Dim Tokens As System.Reflection.Emit.FieldBuilder = NewT.DefineField("Tokens", asm.GetType("tokenizer.AST.Tokens.Token").MakeArrayType(), Reflection.FieldAttributes.Public)
        Dim Line As System.Reflection.Emit.FieldBuilder = NewT.DefineField("Line", GetType(Integer), Reflection.FieldAttributes.Public)
        Dim NewTCnstr0I As System.Reflection.Emit.ConstructorBuilder = NewT.DefineConstructor(Reflection.MethodAttributes.Public, Reflection.CallingConventions.Standard, Type.EmptyTypes)
        Dim NewTCnstr0ILGen As System.Reflection.Emit.ILGenerator = NewTCnstr0I.GetILGenerator()
        Dim NewTCnstr0IPar0 As System.Reflection.Emit.ParameterBuilder = NewTCnstr0I.DefineParameter(0, System.Reflection.ParameterAttributes.Retval, "")
        NewTCnstr0ILGen.MarkSequencePoint(doc3, 7, 1, 7, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Call, GetType(Object).GetConstructor(Type.EmptyTypes))
        NewTCnstr0ILGen.MarkSequencePoint(doc3, 8, 1, 8, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ' Newarr takes its length as a native integer, so the Int32 0 is converted first. The
        ' result is an empty array, so Tokens is not Nothing after construction.
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Conv_U)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        NewTCnstr0ILGen.Emit(Reflection.Emit.OpCodes.Stfld, Tokens)
        NewTCnstr0ILGen.MarkSequencePoint(doc3, 9, 1, 9, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        NewTCnstr0ILGen.Emit(Reflection.Emit.OpCodes.Stfld, Line)
        NewTCnstr0ILGen.MarkSequencePoint(doc3, 10, 1, 10, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ret)
        ' AddToken(toktoadd) sets len = Tokens.Length, destl = len + 1, stopel = len - 1, i = -1
        ' and destarr = a new Token array of length destl. It then loops, incrementing i and
        ' copying Tokens(i) to destarr(i) when len > 0. Finally it sets destarr(len) = toktoadd
        ' and Tokens = destarr.
        Dim AddToken As System.Reflection.Emit.MethodBuilder
        Dim AddTokenTyp1(-1) As Type
        ReDim Preserve AddTokenTyp1(UBound(AddTokenTyp1) + 1)
        AddTokenTyp1(UBound(AddTokenTyp1)) = asm.GetType("tokenizer.AST.Tokens.Token")
        AddToken = NewT.DefineMethod("AddToken", Reflection.MethodAttributes.Public, GetType(Void), AddTokenTyp1)
        Dim AddTokenIlGen As System.Reflection.Emit.ILGenerator = AddToken.GetILGenerator()
        Dim ParAddToken1 As System.Reflection.Emit.ParameterBuilder = AddToken.DefineParameter(0, System.Reflection.ParameterAttributes.Retval, "")
        Dim ParAddToken2 As System.Reflection.Emit.ParameterBuilder = AddToken.DefineParameter(1, System.Reflection.ParameterAttributes.None, "toktoadd")
        AddTokenIlGen.MarkSequencePoint(doc3, 14, 1, 14, 100)
        ' Locals are addressed below by index, which follows declaration order: 0 len, 1 destl, 2
        ' stopel, 3 i, 4 destarr. Declaring another local before these would shift every Stloc and
        ' Ldloc index.
        Dim len As System.Reflection.Emit.LocalBuilder = AddTokenIlGen.DeclareLocal(GetType(Int32))
        len.SetLocalSymInfo("len")
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldfld, Tokens)
        Typ = Tokens.FieldType
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldlen)
        ' Ldlen yields a native unsigned integer; Conv_I4 narrows it to the Int32 stored in len.
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Conv_I4)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(Reflection.Emit.OpCodes.Stloc, 0)
        AddTokenIlGen.MarkSequencePoint(doc3, 15, 1, 15, 100)
        Dim destl As System.Reflection.Emit.LocalBuilder = AddTokenIlGen.DeclareLocal(GetType(Int32))
        destl.SetLocalSymInfo("destl")
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Add)
        AddTokenIlGen.Emit(Reflection.Emit.OpCodes.Stloc, 1)
        AddTokenIlGen.MarkSequencePoint(doc3, 16, 1, 16, 100)
        Dim stopel As System.Reflection.Emit.LocalBuilder = AddTokenIlGen.DeclareLocal(GetType(Int32))
        stopel.SetLocalSymInfo("stopel")
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Sub)
        AddTokenIlGen.Emit(Reflection.Emit.OpCodes.Stloc, 2)
        AddTokenIlGen.MarkSequencePoint(doc3, 17, 1, 17, 100)
        Dim i As System.Reflection.Emit.LocalBuilder = AddTokenIlGen.DeclareLocal(GetType(Int32))
        i.SetLocalSymInfo("i")
        ' Starts at -1 because the loop increments before use, so the first index copied is 0.
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, -1)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(Reflection.Emit.OpCodes.Stloc, 3)
        AddTokenIlGen.MarkSequencePoint(doc3, 19, 1, 19, 100)
        Dim destarr As System.Reflection.Emit.LocalBuilder = AddTokenIlGen.DeclareLocal(asm.GetType("tokenizer.AST.Tokens.Token").MakeArrayType())
        destarr.SetLocalSymInfo("destarr")
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 1)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Conv_U)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        AddTokenIlGen.Emit(Reflection.Emit.OpCodes.Stloc, 4)
        AddTokenIlGen.MarkSequencePoint(doc3, 21, 1, 21, 100)
        ' GoTo_0 is the loop head and GoTo_2 is the exit where the new token is stored. Both are
        ' defined here and marked later.
        Dim GoTo_0 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        AddTokenIlGen.MarkSequencePoint(doc3, 22, 1, 22, 100)
        Dim GoTo_2 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        AddTokenIlGen.MarkSequencePoint(doc3, 24, 1, 24, 100)
        AddTokenIlGen.MarkLabel(GoTo_0)
        AddTokenIlGen.MarkSequencePoint(doc3, 26, 1, 26, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 1)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Add)
        AddTokenIlGen.Emit(Reflection.Emit.OpCodes.Stloc, 3)
        AddTokenIlGen.MarkSequencePoint(doc3, 28, 1, 28, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        Dim tmpLbl0 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        Dim tmpLbl1 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        Dim BooleanIfEndForElseLabel_1 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        ' Bgt branches when len > 0. For an empty Tokens array the copy is skipped, because
        ' reading index 0 would be out of range.
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Bgt, tmpLbl1)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, tmpLbl0)
        AddTokenIlGen.MarkLabel(tmpLbl1)
        AddTokenIlGen.MarkSequencePoint(doc3, 30, 1, 30, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Token").MakeArrayType()
        Typ02 = Typ
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Conv_U)
        Typ = Typ02
        ' Builds the Stelem stack: destarr, then i, then the value loaded from Tokens(i).
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldfld, Tokens)
        Typ = Tokens.FieldType
        Typ02 = Typ
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Conv_U)
        ' Sets Typ back to the array type saved in Typ02, so GetElementType gives Token for the
        ' typed Ldelem. Here Typ does determine the emitted IL.
        Typ = Typ02
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldelem, Typ.GetElementType())
        Typ = Typ.GetElementType()
        AddTokenIlGen.Emit(Reflection.Emit.OpCodes.Stelem, asm.GetType("tokenizer.AST.Tokens.Token").MakeArrayType().GetElementType())
        AddTokenIlGen.MarkSequencePoint(doc3, 32, 1, 32, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, BooleanIfEndForElseLabel_1)
        AddTokenIlGen.MarkLabel(tmpLbl0)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, BooleanIfEndForElseLabel_1)
        AddTokenIlGen.MarkLabel(BooleanIfEndForElseLabel_1)
        AddTokenIlGen.MarkSequencePoint(doc3, 34, 1, 34, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 3)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 2)
        Typ = GetType(Integer)
        Dim tmpLbl2 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        Dim tmpLbl3 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        Dim BooleanIfEndForElseLabel_4 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        ' Leaves the loop once i equals stopel, which means the last existing element, at index
        ' len - 1, has been copied.
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Beq, tmpLbl3)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, tmpLbl2)
        AddTokenIlGen.MarkLabel(tmpLbl3)
        AddTokenIlGen.MarkSequencePoint(doc3, 35, 1, 35, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, GoTo_2)
        AddTokenIlGen.MarkSequencePoint(doc3, 36, 1, 36, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, BooleanIfEndForElseLabel_4)
        AddTokenIlGen.MarkLabel(tmpLbl2)
        AddTokenIlGen.MarkSequencePoint(doc3, 37, 1, 37, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 2)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, -1)
        Typ = GetType(Integer)
        Dim tmpLbl4 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        Dim tmpLbl5 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        Dim BooleanIfEndForElseLabel_6 As System.Reflection.Emit.Label = AddTokenIlGen.DefineLabel()
        ' stopel is -1 only when len is 0. Trace for len = 0: i becomes 0, the copy is skipped, 0
        ' <> -1, stopel = -1, so control goes to GoTo_2 and destarr(0) = toktoadd.
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Beq, tmpLbl4)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, tmpLbl5)
        AddTokenIlGen.MarkLabel(tmpLbl5)
        AddTokenIlGen.MarkSequencePoint(doc3, 38, 1, 38, 100)
        ' Trace for len = 2: stopel = 1. The first pass sets i = 0 and copies; since 0 <> 1 and 1
        ' <> -1, control returns here. The second pass sets i = 1, copies, and exits because i =
        ' stopel.
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, GoTo_0)
        AddTokenIlGen.MarkSequencePoint(doc3, 39, 1, 39, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, BooleanIfEndForElseLabel_6)
        AddTokenIlGen.MarkLabel(tmpLbl4)
        AddTokenIlGen.MarkSequencePoint(doc3, 40, 1, 40, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, GoTo_2)
        AddTokenIlGen.MarkSequencePoint(doc3, 41, 1, 41, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, BooleanIfEndForElseLabel_6)
        AddTokenIlGen.MarkLabel(BooleanIfEndForElseLabel_6)
        AddTokenIlGen.MarkSequencePoint(doc3, 42, 1, 42, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Br, BooleanIfEndForElseLabel_4)
        AddTokenIlGen.MarkLabel(BooleanIfEndForElseLabel_4)
        AddTokenIlGen.MarkSequencePoint(doc3, 44, 1, 44, 100)
        AddTokenIlGen.MarkLabel(GoTo_2)
        AddTokenIlGen.MarkSequencePoint(doc3, 46, 1, 46, 100)
        ' Stores the new token at index len, the one slot the copy loop never writes. Tokens is
        ' then replaced by the larger array, and the old array is left as it was.
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Token").MakeArrayType()
        Typ02 = Typ
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 0)
        Typ = GetType(Integer)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Conv_U)
        Typ = Typ02
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldarg, 1)
        Typ = asm.GetType("tokenizer.AST.Tokens.Token")
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Stelem, asm.GetType("tokenizer.AST.Tokens.Token").MakeArrayType().GetElementType())
        AddTokenIlGen.MarkSequencePoint(doc3, 48, 1, 48, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ldloc, 4)
        Typ = asm.GetType("tokenizer.AST.Tokens.Token").MakeArrayType()
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Stfld, Tokens)
        AddTokenIlGen.MarkSequencePoint(doc3, 50, 1, 50, 100)
        AddTokenIlGen.Emit(System.Reflection.Emit.OpCodes.Ret)
        NewT.CreateType()
    End Sub
    ''' <summary>
    ''' Defines Stmt with a public Token array and a Line, both set by the parameterless constructor
    ''' to an empty array and 0, as Expr's constructor sets them.
    ''' </summary>
    Public Sub Stmt()
        Dim NewT As System.Reflection.Emit.TypeBuilder = mdl.DefineType("tokenizer.AST.Stmts.Stmt", Reflection.TypeAttributes.Public, GetType(Object))
        ' Looks up Token by name through asm, so Token() must have run first.
        Dim Tokens As System.Reflection.Emit.FieldBuilder = NewT.DefineField("Tokens", asm.GetType("tokenizer.AST.Tokens.Token").MakeArrayType(), Reflection.FieldAttributes.Public)
        Dim Line As System.Reflection.Emit.FieldBuilder = NewT.DefineField("Line", GetType(Integer), Reflection.FieldAttributes.Public)
        Dim NewTCnstr0I As System.Reflection.Emit.ConstructorBuilder = NewT.DefineConstructor(Reflection.MethodAttributes.Public, Reflection.CallingConventions.Standard, Type.EmptyTypes)
        Dim NewTCnstr0ILGen As System.Reflection.Emit.ILGenerator = NewTCnstr0I.GetILGenerator()
        Dim NewTCnstr0IPar0 As System.Reflection.Emit.ParameterBuilder = NewTCnstr0I.DefineParameter(0, System.Reflection.ParameterAttributes.Retval, "")
        ' Stmt and StmtSet both place their sequence points in doc4, at separate ranges.
        NewTCnstr0ILGen.MarkSequencePoint(doc4, 7, 1, 7, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Call, GetType(Object).GetConstructor(Type.EmptyTypes))
        NewTCnstr0ILGen.MarkSequencePoint(doc4, 8, 1, 8, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Conv_U)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Newarr, asm.GetType("tokenizer.AST.Tokens.Token"))
        NewTCnstr0ILGen.Emit(Reflection.Emit.OpCodes.Stfld, Tokens)
        NewTCnstr0ILGen.MarkSequencePoint(doc4, 9, 1, 9, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        NewTCnstr0ILGen.Emit(Reflection.Emit.OpCodes.Stfld, Line)
        NewTCnstr0ILGen.MarkSequencePoint(doc4, 10, 1, 10, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ret)
        NewT.CreateType()
    End Sub
    ''' <summary>
    ''' Defines StmtSet with a public Stmt array, which the parameterless constructor sets to an
    ''' empty array. Stmt() must have run first.
    ''' </summary>
    Public Sub StmtSet()
        Dim NewT As System.Reflection.Emit.TypeBuilder = mdl.DefineType("tokenizer.AST.Stmts.StmtSet", Reflection.TypeAttributes.Public, GetType(Object))
        Dim Stmts As System.Reflection.Emit.FieldBuilder = NewT.DefineField("Stmts", asm.GetType("tokenizer.AST.Stmts.Stmt").MakeArrayType(), Reflection.FieldAttributes.Public)
        Dim NewTCnstr0I As System.Reflection.Emit.ConstructorBuilder = NewT.DefineConstructor(Reflection.MethodAttributes.Public, Reflection.CallingConventions.Standard, Type.EmptyTypes)
        Dim NewTCnstr0ILGen As System.Reflection.Emit.ILGenerator = NewTCnstr0I.GetILGenerator()
        Dim NewTCnstr0IPar0 As System.Reflection.Emit.ParameterBuilder = NewTCnstr0I.DefineParameter(0, System.Reflection.ParameterAttributes.Retval, "")
        NewTCnstr0ILGen.MarkSequencePoint(doc4, 14, 1, 14, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Call, GetType(Object).GetConstructor(Type.EmptyTypes))
        NewTCnstr0ILGen.MarkSequencePoint(doc4, 15, 1, 15, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Conv_U)
        ' The element type is looked up by name through asm. Stmts holds an empty array, not
        ' Nothing, after construction.
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Newarr, asm.GetType("tokenizer.AST.Stmts.Stmt"))
        NewTCnstr0ILGen.Emit(Reflection.Emit.OpCodes.Stfld, Stmts)
        NewTCnstr0ILGen.MarkSequencePoint(doc4, 16, 1, 16, 100)
        NewTCnstr0ILGen.Emit(System.Reflection.Emit.OpCodes.Ret)
        NewT.CreateType()
    End Sub
    ''' <summary>
    ''' Defines a public type with no members of its own, in the TryStmt form: the TypeBuilder
    ''' supplies a default constructor that chains to the parameterless one of the base, which
    ''' must already be in asm.
    ''' </summary>
    Public Sub EmptyType(ByVal name As String, ByVal baseName As String)
        ' baseName must be the full name, with namespace, exactly as passed to DefineType, for
        ' example tokenizer.AST.Stmts.Stmt.
        Dim tb = mdl.DefineType(name, System.Reflection.TypeAttributes.Public, asm.GetType(baseName))
        tb.CreateType()
    End Sub

End Module

Imports System.Diagnostics.SymbolStore
Imports System.Reflection
Imports System.Reflection.Emit

Partial Module Module1

    ''' <summary>
    ''' Builds NumberLiteral as a public subclass of Literal, gives it two constructors, and
    ''' finishes it with CreateType. Literal and TypeTok are fetched from asm by name, so both must
    ''' already be resolvable there. If either is missing, the lookup gives Nothing and the Emit or
    ''' DefineField call that receives it throws. IntLiteral, DoubleLiteral and SByteLiteral look
    ''' this type up by name, so this sub has to run before theirs.
    ''' </summary>
    Public Sub NumberLiteral()
        'tokenizer.AST.Tokens.Literals.NumberLiteral
        Dim NumberLiteral_t As TypeBuilder = mdl.DefineType("tokenizer.AST.Tokens.Literals.NumberLiteral", TypeAttributes.Public, asm.GetType("tokenizer.AST.Tokens.Literals.Literal"))
        ' Public Boolean field declared on the type being built. Both constructors below store
        ' False into it. The subclasses can only reach it by name, after CreateType has finished
        ' this type.
        Dim NumberLiteral_Conv As FieldBuilder = NumberLiteral_t.DefineField("Conv", GetType(Boolean), FieldAttributes.Public)
        ' The field's type comes from asm, so TypeTok has to be defined there before this line
        ' runs. A Nothing type here makes DefineField throw.
        Dim NumberLiteral_TTok As FieldBuilder = NumberLiteral_t.DefineField("TTok", asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok"), FieldAttributes.Public)
        ' EmptyTypes gives the empty signature. The subclasses later ask for exactly that
        ' signature with GetConstructor(Type.EmptyTypes).
        Dim NumberLiteral_ctor As ConstructorBuilder = NumberLiteral_t.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, System.Type.EmptyTypes)
        ' All IL for this constructor goes through this generator. The body has to end in ret
        ' before CreateType bakes the type.
        Dim NumberLiteral_ctor_il As ILGenerator = NumberLiteral_ctor.GetILGenerator()
        ' Position 0 addresses the return value rather than a parameter.
        Dim NumberLiteral_ctor_retval As ParameterBuilder = NumberLiteral_ctor.DefineParameter(0, ParameterAttributes.Retval, "")
        NumberLiteral_ctor_il.MarkSequencePoint(doc9, 59, 1, 59, 100)
        ' The base constructor must run on this instance before any field of it is stored. Hence
        ' ldarg.0 followed by a non-virtual call.
        NumberLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' GetConstructor with Type.EmptyTypes returns only a public parameterless instance
        ' constructor of Literal. Using call rather than callvirt runs exactly that constructor on
        ' this object.
        NumberLiteral_ctor_il.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.Literal").GetConstructor(Type.EmptyTypes))
        NumberLiteral_ctor_il.MarkSequencePoint(doc9, 60, 1, 60, 100)
        ' stfld needs the instance pushed first and the value second. Each field store below
        ' repeats this pair.
        NumberLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Value starts as an empty string rather than Nothing.
        NumberLiteral_ctor_il.Emit(OpCodes.Ldstr, "")
        ' Typ is set to the type of the value now on the stack. Every assignment to it in these
        ' subs sits between a load and the stfld that consumes that load.
        Typ = GetType(String)
        ' Value is not declared on NumberLiteral, so it is found by name on Literal. The stack
        ' before stfld holds this, then the empty string. stfld pops both and leaves the stack
        ' empty.
        NumberLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.Literal").GetField("Value"))
        NumberLiteral_ctor_il.MarkSequencePoint(doc9, 61, 1, 61, 100)
        ' Same pattern for Line: the instance first, then the constant.
        NumberLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Integer 0 selects the 4-byte operand that ldc.i4 expects.
        NumberLiteral_ctor_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ' Line ends as 0 in this constructor, whatever Literal's own constructor stored there.
        NumberLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.Literal").GetField("Line"))
        NumberLiteral_ctor_il.MarkSequencePoint(doc9, 62, 1, 62, 100)
        NumberLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Booleans live on the evaluation stack as int32, so 0 stores False into Conv.
        NumberLiteral_ctor_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Boolean)
        ' The FieldBuilder from this same sub is at hand, so no lookup by name is needed while
        ' NumberLiteral is still being built.
        NumberLiteral_ctor_il.Emit(OpCodes.Stfld, NumberLiteral_Conv)
        NumberLiteral_ctor_il.MarkSequencePoint(doc9, 63, 1, 63, 100)
        NumberLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' newobj runs the parameterless TypeTok constructor, so each instance gets its own TypeTok
        ' rather than a shared one. TypeTok must already exist in asm.
        NumberLiteral_ctor_il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
        ' stfld pops the new TypeTok reference and this, and stores the reference.
        NumberLiteral_ctor_il.Emit(OpCodes.Stfld, NumberLiteral_TTok)
        ' This mark maps the ret to its own closing line, so a debugger can stop there after all
        ' fields are set.
        NumberLiteral_ctor_il.MarkSequencePoint(doc9, 64, 1, 64, 100)
        ' Every instance and value pair above was consumed by its stfld. The stack is therefore
        ' empty at ret, as a constructor returning nothing requires.
        NumberLiteral_ctor_il.Emit(OpCodes.Ret)

        ' Starts as an empty array (upper bound -1). The ReDim below grows it to one element
        ' (upper bound 0), giving a single String parameter.
        Dim NumberLiteral_ctor_params(-1) As Type
        ' UBound of the empty array is -1, so the new upper bound is -1 + 1 = 0 and the array now
        ' has one slot.
        ReDim Preserve NumberLiteral_ctor_params(UBound(NumberLiteral_ctor_params) + 1)
        ' Slot 0 receives String, which makes the constructor signature (String).
        NumberLiteral_ctor_params(UBound(NumberLiteral_ctor_params)) = GetType(String)
        ' This constructor differs from the first only by its String parameter, so both overloads
        ' coexist on the type.
        Dim NumberLiteral_ctor2 As ConstructorBuilder = NumberLiteral_t.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, NumberLiteral_ctor_params)
        Dim NumberLiteral_ctor2_il As ILGenerator = NumberLiteral_ctor2.GetILGenerator()
        Dim NumberLiteral_ctor2_retval As ParameterBuilder = NumberLiteral_ctor2.DefineParameter(0, ParameterAttributes.Retval, "")
        ' Position 1 is the first declared parameter, since 0 is the return value. This names the
        ' String argument "value".
        Dim NumberLiteral_ctor2_value As ParameterBuilder = NumberLiteral_ctor2.DefineParameter(1, ParameterAttributes.None, "value")
        NumberLiteral_ctor2_il.MarkSequencePoint(doc9, 67, 1, 67, 100)
        NumberLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        ' Like the first constructor, this one chains to Literal's parameterless constructor. The
        ' argument therefore reaches Value only through the store below.
        NumberLiteral_ctor2_il.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.Literal").GetConstructor(Type.EmptyTypes))
        NumberLiteral_ctor2_il.MarkSequencePoint(doc9, 68, 1, 68, 100)
        NumberLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        ' Argument 0 is the instance, so argument 1 is the String passed in, stored unchanged into
        ' Value.
        NumberLiteral_ctor2_il.Emit(OpCodes.Ldarg, 1)
        Typ = GetType(String)
        ' No check is emitted before the store, so a Nothing argument is stored into Value as
        ' Nothing.
        NumberLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.Literal").GetField("Value"))
        NumberLiteral_ctor2_il.MarkSequencePoint(doc9, 69, 1, 69, 100)
        NumberLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        ' Line is set to 0 in both constructors.
        NumberLiteral_ctor2_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        NumberLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.Literal").GetField("Line"))
        NumberLiteral_ctor2_il.MarkSequencePoint(doc9, 70, 1, 70, 100)
        NumberLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        NumberLiteral_ctor2_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Boolean)
        ' Both constructors of this sub share the same Conv FieldBuilder. It is set to False again
        ' here.
        NumberLiteral_ctor2_il.Emit(OpCodes.Stfld, NumberLiteral_Conv)
        NumberLiteral_ctor2_il.MarkSequencePoint(doc9, 71, 1, 71, 100)
        NumberLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        NumberLiteral_ctor2_il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
        ' Each object built through this overload also receives its own new TypeTok.
        NumberLiteral_ctor2_il.Emit(OpCodes.Stfld, NumberLiteral_TTok)
        NumberLiteral_ctor2_il.MarkSequencePoint(doc9, 72, 1, 72, 100)
        ' Ends the second constructor with an empty stack, the same as the first.
        NumberLiteral_ctor2_il.Emit(OpCodes.Ret)


        ' CreateType finishes the type, and no member can be added after it. It has to run before
        ' any subclass is built on this type.
        NumberLiteral_t.CreateType()

    End Sub

    ''' <summary>
    ''' Builds IntLiteral on top of NumberLiteral and adds an Integer NumVal. asm.GetType must find
    ''' NumberLiteral, so NumberLiteral() has to have run first. Both constructors chain to
    ''' NumberLiteral's parameterless constructor, then set every field again in the order Value,
    ''' Line, NumVal, Conv, TTok.
    ''' </summary>
    Public Sub IntLiteral()
        'tokenizer.AST.Tokens.Literals.IntLiteral
        Dim IntLiteral_t As TypeBuilder = mdl.DefineType("tokenizer.AST.Tokens.Literals.IntLiteral", TypeAttributes.Public, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral"))
        ' NumVal is declared on IntLiteral itself, so the FieldBuilder can be used directly in
        ' both constructors. Each literal class declares its own NumVal with its own CLR type.
        Dim IntLiteral_NumVal As FieldBuilder = IntLiteral_t.DefineField("NumVal", GetType(Integer), FieldAttributes.Public)
        ' Public parameterless constructor. Its signature matches the one that
        ' GetConstructor(Type.EmptyTypes) returns for the base.
        Dim IntLiteral_ctor As ConstructorBuilder = IntLiteral_t.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, System.Type.EmptyTypes)
        Dim IntLiteral_ctor_il As ILGenerator = IntLiteral_ctor.GetILGenerator()
        Dim IntLiteral_ctor_retval As ParameterBuilder = IntLiteral_ctor.DefineParameter(0, ParameterAttributes.Retval, "")
        IntLiteral_ctor_il.MarkSequencePoint(doc9, 81, 1, 81, 100)
        IntLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Chains to NumberLiteral's parameterless constructor, which has already set Value, Line,
        ' Conv and TTok. The stores that follow overwrite those fields.
        IntLiteral_ctor_il.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
        IntLiteral_ctor_il.MarkSequencePoint(doc9, 82, 1, 82, 100)
        IntLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' This empty string replaces the one NumberLiteral's constructor already stored.
        IntLiteral_ctor_il.Emit(OpCodes.Ldstr, "")
        Typ = GetType(String)
        ' Value and Line are not declared on NumberLiteral. GetField on it finds them because it
        ' also returns public instance fields inherited from base classes.
        IntLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
        IntLiteral_ctor_il.MarkSequencePoint(doc9, 83, 1, 83, 100)
        IntLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' The Integer operand writes the 4-byte immediate that ldc.i4 reads.
        IntLiteral_ctor_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        IntLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
        IntLiteral_ctor_il.MarkSequencePoint(doc9, 84, 1, 84, 100)
        IntLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        IntLiteral_ctor_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ' NumVal is an Integer field, so the int32 on the stack is stored unchanged as 0.
        IntLiteral_ctor_il.Emit(OpCodes.Stfld, IntLiteral_NumVal)
        IntLiteral_ctor_il.MarkSequencePoint(doc9, 85, 1, 85, 100)
        IntLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        IntLiteral_ctor_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Boolean)
        ' The FieldBuilder for Conv was local to NumberLiteral(), so it is looked up by name on
        ' the finished base type. The same holds for TTok below.
        IntLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
        IntLiteral_ctor_il.MarkSequencePoint(doc9, 86, 1, 86, 100)
        IntLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' This new TypeTok replaces the one NumberLiteral's constructor already made. Each new
        ' IntLiteral therefore creates two TypeTok objects and keeps the second.
        IntLiteral_ctor_il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
        IntLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
        IntLiteral_ctor_il.MarkSequencePoint(doc9, 87, 1, 87, 100)
        ' Each stfld consumed its pair, so ret leaves with an empty stack.
        IntLiteral_ctor_il.Emit(OpCodes.Ret)

        ' Same one-element String parameter list as NumberLiteral's second constructor.
        Dim IntLiteral_ctor_params(-1) As Type
        ' As in NumberLiteral, -1 + 1 = 0, which gives one slot for the String parameter.
        ReDim Preserve IntLiteral_ctor_params(UBound(IntLiteral_ctor_params) + 1)
        IntLiteral_ctor_params(UBound(IntLiteral_ctor_params)) = GetType(String)
        ' The (String) overload has the same shape as NumberLiteral's second constructor, but it
        ' does not call that constructor.
        Dim IntLiteral_ctor2 As ConstructorBuilder = IntLiteral_t.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, IntLiteral_ctor_params)
        Dim IntLiteral_ctor2_il As ILGenerator = IntLiteral_ctor2.GetILGenerator()
        Dim IntLiteral_ctor2_retval As ParameterBuilder = IntLiteral_ctor2.DefineParameter(0, ParameterAttributes.Retval, "")
        Dim IntLiteral_ctor2_value As ParameterBuilder = IntLiteral_ctor2.DefineParameter(1, ParameterAttributes.None, "value")
        IntLiteral_ctor2_il.MarkSequencePoint(doc9, 90, 1, 90, 100)
        IntLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        IntLiteral_ctor2_il.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
        IntLiteral_ctor2_il.MarkSequencePoint(doc9, 91, 1, 91, 100)
        IntLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        ' Only Value takes the argument. NumVal is set to 0 below whatever text is passed.
        IntLiteral_ctor2_il.Emit(OpCodes.Ldarg, 1)
        Typ = GetType(String)
        IntLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
        IntLiteral_ctor2_il.MarkSequencePoint(doc9, 92, 1, 92, 100)
        IntLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        IntLiteral_ctor2_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ' Line is 0 in this overload as well. Neither constructor takes a line number.
        IntLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
        IntLiteral_ctor2_il.MarkSequencePoint(doc9, 93, 1, 93, 100)
        IntLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        IntLiteral_ctor2_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ' The FieldBuilder is used directly again, because NumVal belongs to IntLiteral itself.
        IntLiteral_ctor2_il.Emit(OpCodes.Stfld, IntLiteral_NumVal)
        IntLiteral_ctor2_il.MarkSequencePoint(doc9, 94, 1, 94, 100)
        IntLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        IntLiteral_ctor2_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Boolean)
        ' Conv is looked up on the finished NumberLiteral, as in the parameterless constructor.
        IntLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
        IntLiteral_ctor2_il.MarkSequencePoint(doc9, 95, 1, 95, 100)
        IntLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        IntLiteral_ctor2_il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
        ' A second TypeTok for this object, replacing the one the base constructor stored.
        IntLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
        IntLiteral_ctor2_il.MarkSequencePoint(doc9, 96, 1, 96, 100)
        ' The stack is empty here, so ret is valid.
        IntLiteral_ctor2_il.Emit(OpCodes.Ret)


        ' Finishes IntLiteral. Nothing further can be defined on it after this call.
        IntLiteral_t.CreateType()

    End Sub

    ''' <summary>
    ''' Builds DoubleLiteral on NumberLiteral and adds a Double NumVal. Its constructors have the
    ''' same shape and store order as IntLiteral's. Only the NumVal load differs, using ldc.r8 with
    ''' an 8-byte operand. NumberLiteral must already be resolvable in asm.
    ''' </summary>
    Public Sub DoubleLiteral()
        'tokenizer.AST.Tokens.Literals.DoubleLiteral
        Dim DoubleLiteral_t As TypeBuilder = mdl.DefineType("tokenizer.AST.Tokens.Literals.DoubleLiteral", TypeAttributes.Public, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral"))
        ' Same field name as IntLiteral.NumVal, but typed Double. The two are separate fields on
        ' sibling classes.
        Dim DoubleLiteral_NumVal As FieldBuilder = DoubleLiteral_t.DefineField("NumVal", GetType(Double), FieldAttributes.Public)
        Dim DoubleLiteral_ctor As ConstructorBuilder = DoubleLiteral_t.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, System.Type.EmptyTypes)
        Dim DoubleLiteral_ctor_il As ILGenerator = DoubleLiteral_ctor.GetILGenerator()
        Dim DoubleLiteral_ctor_retval As ParameterBuilder = DoubleLiteral_ctor.DefineParameter(0, ParameterAttributes.Retval, "")
        DoubleLiteral_ctor_il.MarkSequencePoint(doc9, 105, 1, 105, 100)
        DoubleLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Runs NumberLiteral's parameterless constructor first. Value, Line, Conv and TTok are
        ' therefore each stored twice.
        DoubleLiteral_ctor_il.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
        DoubleLiteral_ctor_il.MarkSequencePoint(doc9, 106, 1, 106, 100)
        DoubleLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Value is reset to an empty string after the base constructor has run.
        DoubleLiteral_ctor_il.Emit(OpCodes.Ldstr, "")
        Typ = GetType(String)
        DoubleLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
        DoubleLiteral_ctor_il.MarkSequencePoint(doc9, 107, 1, 107, 100)
        DoubleLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        DoubleLiteral_ctor_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ' Looking up Line on NumberLiteral finds Literal's field through inheritance.
        DoubleLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
        DoubleLiteral_ctor_il.MarkSequencePoint(doc9, 108, 1, 108, 100)
        DoubleLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' The operand must be a Double so the 8-byte Emit overload is chosen, matching ldc.r8. A
        ' plain 0 would pick the Integer overload and write only 4 operand bytes, leaving the IL
        ' stream misaligned.
        DoubleLiteral_ctor_il.Emit(OpCodes.Ldc_R8, CDbl(0))
        Typ = GetType(Double)
        ' ldc.r8 pushes a 64-bit float, which matches the Double field, so no conversion is needed
        ' before stfld.
        DoubleLiteral_ctor_il.Emit(OpCodes.Stfld, DoubleLiteral_NumVal)
        DoubleLiteral_ctor_il.MarkSequencePoint(doc9, 109, 1, 109, 100)
        DoubleLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Conv still takes an int32 0. Boolean fields are stored from int32 values.
        DoubleLiteral_ctor_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Boolean)
        DoubleLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
        DoubleLiteral_ctor_il.MarkSequencePoint(doc9, 110, 1, 110, 100)
        DoubleLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' A new TypeTok replaces the one the base constructor created.
        DoubleLiteral_ctor_il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
        DoubleLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
        DoubleLiteral_ctor_il.MarkSequencePoint(doc9, 111, 1, 111, 100)
        ' Each pair was consumed, so the stack is empty at ret.
        DoubleLiteral_ctor_il.Emit(OpCodes.Ret)

        ' The array starts empty with upper bound -1, and the next line grows it to one slot.
        Dim DoubleLiteral_ctor_params(-1) As Type
        ReDim Preserve DoubleLiteral_ctor_params(UBound(DoubleLiteral_ctor_params) + 1)
        ' The single slot holds String, so the signature is (String).
        DoubleLiteral_ctor_params(UBound(DoubleLiteral_ctor_params)) = GetType(String)
        ' Second public constructor, an overload beside the parameterless one.
        Dim DoubleLiteral_ctor2 As ConstructorBuilder = DoubleLiteral_t.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, DoubleLiteral_ctor_params)
        Dim DoubleLiteral_ctor2_il As ILGenerator = DoubleLiteral_ctor2.GetILGenerator()
        Dim DoubleLiteral_ctor2_retval As ParameterBuilder = DoubleLiteral_ctor2.DefineParameter(0, ParameterAttributes.Retval, "")
        ' Names parameter position 1 "value" in the metadata.
        Dim DoubleLiteral_ctor2_value As ParameterBuilder = DoubleLiteral_ctor2.DefineParameter(1, ParameterAttributes.None, "value")
        DoubleLiteral_ctor2_il.MarkSequencePoint(doc9, 114, 1, 114, 100)
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        ' The base call again uses the parameterless constructor, not a String overload.
        DoubleLiteral_ctor2_il.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
        DoubleLiteral_ctor2_il.MarkSequencePoint(doc9, 115, 1, 115, 100)
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        ' The argument goes only into Value. NumVal does not depend on it.
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ldarg, 1)
        Typ = GetType(String)
        DoubleLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
        DoubleLiteral_ctor2_il.MarkSequencePoint(doc9, 116, 1, 116, 100)
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ' Line is stored as 0, as in every constructor in these subs.
        DoubleLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
        DoubleLiteral_ctor2_il.MarkSequencePoint(doc9, 117, 1, 117, 100)
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        ' Same Double operand rule as the parameterless constructor.
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ldc_R8, CDbl(0))
        Typ = GetType(Double)
        ' NumVal ends as 0.0 whatever text was passed.
        DoubleLiteral_ctor2_il.Emit(OpCodes.Stfld, DoubleLiteral_NumVal)
        DoubleLiteral_ctor2_il.MarkSequencePoint(doc9, 118, 1, 118, 100)
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Boolean)
        ' Conv is looked up on NumberLiteral and set to False.
        DoubleLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
        DoubleLiteral_ctor2_il.MarkSequencePoint(doc9, 119, 1, 119, 100)
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        DoubleLiteral_ctor2_il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
        ' Replaces the base's TypeTok with a new one.
        DoubleLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
        DoubleLiteral_ctor2_il.MarkSequencePoint(doc9, 120, 1, 120, 100)
        ' Ends with an empty stack.
        DoubleLiteral_ctor2_il.Emit(OpCodes.Ret)


        ' Finishes DoubleLiteral. No members can be added after this call.
        DoubleLiteral_t.CreateType()

    End Sub

    ''' <summary>
    ''' Builds SByteLiteral on NumberLiteral and adds an SByte NumVal. Its layout matches the other
    ''' literal subs. Only the NumVal load differs, using the short ldc.i4.s form with a one-byte
    ''' operand. NumberLiteral must already be resolvable in asm.
    ''' </summary>
    Public Sub SByteLiteral()
        'tokenizer.AST.Tokens.Literals.SByteLiteral
        Dim SByteLiteral_t As TypeBuilder = mdl.DefineType("tokenizer.AST.Tokens.Literals.SByteLiteral", TypeAttributes.Public, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral"))
        ' SByte holds -128 to 127.
        Dim SByteLiteral_NumVal As FieldBuilder = SByteLiteral_t.DefineField("NumVal", GetType(System.SByte), FieldAttributes.Public)
        Dim SByteLiteral_ctor As ConstructorBuilder = SByteLiteral_t.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, System.Type.EmptyTypes)
        Dim SByteLiteral_ctor_il As ILGenerator = SByteLiteral_ctor.GetILGenerator()
        Dim SByteLiteral_ctor_retval As ParameterBuilder = SByteLiteral_ctor.DefineParameter(0, ParameterAttributes.Retval, "")
        SByteLiteral_ctor_il.MarkSequencePoint(doc9, 129, 1, 129, 100)
        SByteLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Chains to NumberLiteral's parameterless constructor before any field of this object is
        ' stored.
        SByteLiteral_ctor_il.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
        SByteLiteral_ctor_il.MarkSequencePoint(doc9, 130, 1, 130, 100)
        SByteLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Value is reset to an empty string.
        SByteLiteral_ctor_il.Emit(OpCodes.Ldstr, "")
        Typ = GetType(String)
        SByteLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
        SByteLiteral_ctor_il.MarkSequencePoint(doc9, 131, 1, 131, 100)
        SByteLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Line is stored as 0 through the field found on NumberLiteral.
        SByteLiteral_ctor_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        SByteLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
        SByteLiteral_ctor_il.MarkSequencePoint(doc9, 132, 1, 132, 100)
        SByteLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' ldc.i4.s takes a one-byte operand, so CSByte selects the SByte Emit overload. An Integer
        ' argument would write 4 bytes after a short opcode. The stack still holds an int32, which
        ' stfld narrows into the SByte field.
        SByteLiteral_ctor_il.Emit(OpCodes.Ldc_I4_S, CSByte(0))
        Typ = GetType(SByte)
        ' stfld into an SByte field keeps only the low 8 bits of the int32, so 0 is stored as 0.
        SByteLiteral_ctor_il.Emit(OpCodes.Stfld, SByteLiteral_NumVal)
        SByteLiteral_ctor_il.MarkSequencePoint(doc9, 133, 1, 133, 100)
        SByteLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' Conv uses the full ldc.i4 form with an Integer operand. Both the short and full forms
        ' push an int32.
        SByteLiteral_ctor_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Boolean)
        SByteLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
        SByteLiteral_ctor_il.MarkSequencePoint(doc9, 134, 1, 134, 100)
        SByteLiteral_ctor_il.Emit(OpCodes.Ldarg_0)
        ' A new TypeTok replaces the one from the base constructor.
        SByteLiteral_ctor_il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
        SByteLiteral_ctor_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
        SByteLiteral_ctor_il.MarkSequencePoint(doc9, 135, 1, 135, 100)
        ' ret with an empty stack.
        SByteLiteral_ctor_il.Emit(OpCodes.Ret)

        ' The array starts empty with upper bound -1, and ReDim grows it to one slot.
        Dim SByteLiteral_ctor_params(-1) As Type
        ReDim Preserve SByteLiteral_ctor_params(UBound(SByteLiteral_ctor_params) + 1)
        SByteLiteral_ctor_params(UBound(SByteLiteral_ctor_params)) = GetType(String)
        ' The (String) overload of SByteLiteral.
        Dim SByteLiteral_ctor2 As ConstructorBuilder = SByteLiteral_t.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, SByteLiteral_ctor_params)
        Dim SByteLiteral_ctor2_il As ILGenerator = SByteLiteral_ctor2.GetILGenerator()
        Dim SByteLiteral_ctor2_retval As ParameterBuilder = SByteLiteral_ctor2.DefineParameter(0, ParameterAttributes.Retval, "")
        ' Position 1 is named "value".
        Dim SByteLiteral_ctor2_value As ParameterBuilder = SByteLiteral_ctor2.DefineParameter(1, ParameterAttributes.None, "value")
        SByteLiteral_ctor2_il.MarkSequencePoint(doc9, 138, 1, 138, 100)
        SByteLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        SByteLiteral_ctor2_il.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
        SByteLiteral_ctor2_il.MarkSequencePoint(doc9, 139, 1, 139, 100)
        SByteLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        ' Argument 1, the String passed in, is stored into Value unchanged.
        SByteLiteral_ctor2_il.Emit(OpCodes.Ldarg, 1)
        Typ = GetType(String)
        SByteLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
        SByteLiteral_ctor2_il.MarkSequencePoint(doc9, 140, 1, 140, 100)
        SByteLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        SByteLiteral_ctor2_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Integer)
        ' Line is 0 again.
        SByteLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
        SByteLiteral_ctor2_il.MarkSequencePoint(doc9, 141, 1, 141, 100)
        SByteLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        ' Same one-byte operand rule as the parameterless constructor.
        SByteLiteral_ctor2_il.Emit(OpCodes.Ldc_I4_S, CSByte(0))
        Typ = GetType(SByte)
        ' NumVal is stored as 0 whatever text was passed.
        SByteLiteral_ctor2_il.Emit(OpCodes.Stfld, SByteLiteral_NumVal)
        SByteLiteral_ctor2_il.MarkSequencePoint(doc9, 142, 1, 142, 100)
        SByteLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        SByteLiteral_ctor2_il.Emit(OpCodes.Ldc_I4, 0)
        Typ = GetType(Boolean)
        ' Conv is set to False.
        SByteLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
        SByteLiteral_ctor2_il.MarkSequencePoint(doc9, 143, 1, 143, 100)
        SByteLiteral_ctor2_il.Emit(OpCodes.Ldarg_0)
        SByteLiteral_ctor2_il.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
        ' Each construction keeps the second TypeTok it creates.
        SByteLiteral_ctor2_il.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
        SByteLiteral_ctor2_il.MarkSequencePoint(doc9, 144, 1, 144, 100)
        ' Ends the second constructor.
        SByteLiteral_ctor2_il.Emit(OpCodes.Ret)


        ' Finishes SByteLiteral. Each of these subs defines its type name once in mdl, so running
        ' a sub a second time would try to define the same full name again, which ModuleBuilder
        ' rejects.
        SByteLiteral_t.CreateType()

    End Sub

End Module

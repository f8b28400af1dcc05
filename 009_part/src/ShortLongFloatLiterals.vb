' Uses Reflection.Emit to generate three public literal token classes, ShortLiteral, LongLiteral
' and FloatLiteral, in the module builder mdl, each derived from the NumberLiteral type that asm
' must already resolve. Each sub defines a public NumVal field of its own numeric width, a
' parameterless constructor and a constructor taking one String, then finishes the type with
' CreateType. Both constructors call the NumberLiteral parameterless constructor first, then set
' Value, Line, NumVal, Conv and TTok; the string constructor stores its argument in Value where
' the other stores an empty string. Sequence points tie each emitted statement to a line of doc9
' for debugging. The subs share mdl, asm, doc9 and Typ from the module, and running one twice on
' the same mdl would define a duplicate type name.
Option Explicit On
Option Strict On
Imports System.Reflection.Emit
Imports System.Reflection
Imports System.Runtime.InteropServices
Partial Module Module1
  ''' <summary>
  ''' Builds ShortLiteral, whose NumVal is an Int16.
  ''' </summary>
  Public Sub ShortLiteral()
    Dim Con_, con As ConstructorBuilder
    Dim conIL_, coni As ILGenerator
    Dim mdret, Condefarg, Condefargi As ParameterBuilder
    Dim ShortLit As TypeBuilder
    Dim NumVal As FieldBuilder
    ' The base type is looked up by full name in asm, which returns Nothing for an unknown name;
    ' NumberLiteral and TypeTok must therefore be resolvable before this runs, or the
    ' GetConstructor and GetField calls below fail.
    ShortLit = mdl.DefineType("tokenizer.AST.Tokens.Literals.ShortLiteral", TypeAttributes.Public, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral"))
    NumVal = ShortLit.DefineField("NumVal", GetType(Int16), FieldAttributes.Public)
    Con_ = ShortLit.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, Type.EmptyTypes)
    conIL_ = Con_.GetILGenerator
    ' Position 0 of DefineParameter refers to the return value, not an argument, so it gets no
    ' name.
    mdret = Con_.DefineParameter(0, ParameterAttributes.Retval, "")
    ' Each sequence point maps the IL that follows to one line, columns 1 to 100, of doc9, giving
    ' the debugger one stepping line per assignment.
    conIL_.MarkSequencePoint(doc9, 153, 1, 153, 100)
    ' The base constructor is called first, so the field stores that follow overwrite whatever
    ' NumberLiteral's own constructor assigned.
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
    conIL_.MarkSequencePoint(doc9, 154, 1, 154, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Ldstr, "")
    ' Typ records the CLR type of the value just pushed; it is module-level and the emitted IL
    ' does not depend on it.
    Typ = GetType(String)
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
    conIL_.MarkSequencePoint(doc9, 155, 1, 155, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Int32)
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
    conIL_.MarkSequencePoint(doc9, 156, 1, 156, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    ' Int16 has no load-constant opcode of its own, so an Int32 0 is pushed and stfld narrows it
    ' into the 16-bit field.
    conIL_.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Int16)
    conIL_.Emit(OpCodes.Stfld, NumVal)
    conIL_.MarkSequencePoint(doc9, 157, 1, 157, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    ' A Boolean field is stored from an Int32, so pushing 0 leaves Conv False.
    conIL_.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Boolean)
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
    conIL_.MarkSequencePoint(doc9, 158, 1, 158, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    ' Newobj runs inside the constructor body, so each ShortLiteral gets its own TypeTok rather
    ' than one shared instance.
    conIL_.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
    conIL_.MarkSequencePoint(doc9, 159, 1, 159, 100)
    ' The last sequence point gives the return its own stepping line.
    conIL_.Emit(OpCodes.Ret)

    ' The array starts empty and ReDim Preserve grows it by one, UBound going from -1 to 0,
    ' leaving exactly {String} as the signature.
    Dim conargtyps() As Type = {}
    ReDim Preserve conargtyps(0 To UBound(conargtyps) + 1)
    conargtyps(UBound(conargtyps)) = GetType(System.String)

    con = ShortLit.DefineConstructor(MethodAttributes.Public, _
        CallingConventions.Standard, conargtyps)
    coni = con.GetILGenerator
    Condefarg = con.DefineParameter(0, ParameterAttributes.Retval, "")
    ' Argument 0 of an instance constructor is the object itself, so the String parameter is
    ' position 1 and is read with Ldarg 1 below.
    Condefargi = con.DefineParameter(1, ParameterAttributes.None, "value")
    coni.MarkSequencePoint(doc9, 162, 1, 162, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Call, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
    coni.MarkSequencePoint(doc9, 163, 1, 163, 100)
    coni.Emit(OpCodes.Ldarg_0)
    ' Value receives the caller's string unchanged, Nothing included; the text is never parsed, so
    ' NumVal stays 0 whatever it holds.
    coni.Emit(OpCodes.Ldarg, 1)
    Typ = GetType(String)
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
    coni.MarkSequencePoint(doc9, 164, 1, 164, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Int32)
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
    coni.MarkSequencePoint(doc9, 165, 1, 165, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Int16)
    coni.Emit(OpCodes.Stfld, NumVal)
    coni.MarkSequencePoint(doc9, 166, 1, 166, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Boolean)
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
    coni.MarkSequencePoint(doc9, 167, 1, 167, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Newobj, _
    asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
    coni.MarkSequencePoint(doc9, 168, 1, 168, 100)
    coni.Emit(OpCodes.Ret)
    ' CreateType must follow both constructor bodies; after it runs no more members can be added
    ' to ShortLit.
    ShortLit.CreateType()
  End Sub
  ''' <summary>
  ''' Builds LongLiteral with the same constructors as ShortLiteral, differing only in the 64-bit
  ''' NumVal.
  ''' </summary>
  Public Sub LongLiteral()
    Dim Con_, con As ConstructorBuilder
    Dim conIL_, coni As ILGenerator
    Dim mdret, Condefarg, Condefargi As ParameterBuilder
    Dim LongLit As TypeBuilder
    Dim NumVal As FieldBuilder
    LongLit = mdl.DefineType("tokenizer.AST.Tokens.Literals.LongLiteral", TypeAttributes.Public, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral"))
    ' NumVal here is Int64, which changes how its zero must be pushed below.
    NumVal = LongLit.DefineField("NumVal", GetType(Int64), FieldAttributes.Public)
    Con_ = LongLit.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, Type.EmptyTypes)
    conIL_ = Con_.GetILGenerator
    mdret = Con_.DefineParameter(0, ParameterAttributes.Retval, "")
    ' These sequence points use their own doc9 lines, so stepping through LongLiteral shows a
    ' different source range from ShortLiteral.
    conIL_.MarkSequencePoint(doc9, 177, 1, 177, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
    conIL_.MarkSequencePoint(doc9, 178, 1, 178, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Ldstr, "")
    Typ = GetType(String)
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
    conIL_.MarkSequencePoint(doc9, 179, 1, 179, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Int32)
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
    conIL_.MarkSequencePoint(doc9, 180, 1, 180, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    ' Ldc_I8 is needed because stfld into an Int64 field expects a 64-bit value; CType(0, Int64)
    ' selects the Emit overload writing an 8-byte operand, whereas an Integer argument would write
    ' only 4 bytes and the following opcodes would be read from the wrong offset.
    conIL_.Emit(OpCodes.Ldc_I8, CType(0, Int64))
    Typ = GetType(Int64)
    conIL_.Emit(OpCodes.Stfld, NumVal)
    conIL_.MarkSequencePoint(doc9, 181, 1, 181, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Boolean)
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
    conIL_.MarkSequencePoint(doc9, 182, 1, 182, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
    conIL_.MarkSequencePoint(doc9, 183, 1, 183, 100)
    conIL_.Emit(OpCodes.Ret)

    Dim conargtyps() As Type = {}
    ReDim Preserve conargtyps(0 To UBound(conargtyps) + 1)
    conargtyps(UBound(conargtyps)) = GetType(System.String)

    con = LongLit.DefineConstructor(MethodAttributes.Public, _
        CallingConventions.Standard, conargtyps)
    coni = con.GetILGenerator
    Condefarg = con.DefineParameter(0, ParameterAttributes.Retval, "")
    Condefargi = con.DefineParameter(1, ParameterAttributes.None, "value")
    coni.MarkSequencePoint(doc9, 186, 1, 186, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Call, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
    coni.MarkSequencePoint(doc9, 187, 1, 187, 100)
    coni.Emit(OpCodes.Ldarg_0)
    ' As in ShortLiteral, the string argument goes to Value and nothing derives NumVal from it.
    coni.Emit(OpCodes.Ldarg, 1)
    Typ = GetType(String)
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
    coni.MarkSequencePoint(doc9, 188, 1, 188, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Int32)
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
    coni.MarkSequencePoint(doc9, 189, 1, 189, 100)
    coni.Emit(OpCodes.Ldarg_0)
    ' Same 8-byte constant as the parameterless constructor, so both constructors leave NumVal at
    ' 0.
    coni.Emit(OpCodes.Ldc_I8, CType(0, Int64))
    Typ = GetType(Int64)
    coni.Emit(OpCodes.Stfld, NumVal)
    coni.MarkSequencePoint(doc9, 190, 1, 190, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Boolean)
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
    coni.MarkSequencePoint(doc9, 191, 1, 191, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Newobj, _
    asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
    coni.MarkSequencePoint(doc9, 192, 1, 192, 100)
    coni.Emit(OpCodes.Ret)
    ' Finishing LongLit last, after both constructors have their full IL.
    LongLit.CreateType()
  End Sub
  ''' <summary>
  ''' Builds FloatLiteral, the same shape again with a Single NumVal.
  ''' </summary>
  Public Sub FloatLiteral()
    Dim Con_, con As ConstructorBuilder
    Dim conIL_, coni As ILGenerator
    Dim mdret, Condefarg, Condefargi As ParameterBuilder
    Dim FloatLit As TypeBuilder
    Dim NumVal As FieldBuilder
    FloatLit = mdl.DefineType("tokenizer.AST.Tokens.Literals.FloatLiteral", TypeAttributes.Public, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral"))
    ' NumVal is a 32-bit Single, so its initial value needs a float constant rather than an
    ' integer one.
    NumVal = FloatLit.DefineField("NumVal", GetType(Single), FieldAttributes.Public)
    Con_ = FloatLit.DefineConstructor(MethodAttributes.Public, CallingConventions.Standard, Type.EmptyTypes)
    conIL_ = Con_.GetILGenerator
    mdret = Con_.DefineParameter(0, ParameterAttributes.Retval, "")
    conIL_.MarkSequencePoint(doc9, 201, 1, 201, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Call, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
    conIL_.MarkSequencePoint(doc9, 202, 1, 202, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Ldstr, "")
    Typ = GetType(String)
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
    conIL_.MarkSequencePoint(doc9, 203, 1, 203, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Int32)
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
    conIL_.MarkSequencePoint(doc9, 204, 1, 204, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    ' Ldc_R4 pushes a float, and CType(0, Single) selects the Emit overload taking a Single so the
    ' 4-byte operand is encoded as a float; with an Integer overload a value such as 1 would be
    ' written as integer bits and read back as a tiny float.
    conIL_.Emit(OpCodes.Ldc_R4, CType(0, Single))
    Typ = GetType(Single)
    conIL_.Emit(OpCodes.Stfld, NumVal)
    conIL_.MarkSequencePoint(doc9, 205, 1, 205, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Boolean)
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
    conIL_.MarkSequencePoint(doc9, 206, 1, 206, 100)
    conIL_.Emit(OpCodes.Ldarg_0)
    conIL_.Emit(OpCodes.Newobj, asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
    conIL_.Emit(OpCodes.Stfld, asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
    conIL_.MarkSequencePoint(doc9, 207, 1, 207, 100)
    conIL_.Emit(OpCodes.Ret)

    Dim conargtyps() As Type = {}
    ReDim Preserve conargtyps(0 To UBound(conargtyps) + 1)
    conargtyps(UBound(conargtyps)) = GetType(System.String)

    con = FloatLit.DefineConstructor(MethodAttributes.Public, _
        CallingConventions.Standard, conargtyps)
    coni = con.GetILGenerator
    Condefarg = con.DefineParameter(0, ParameterAttributes.Retval, "")
    Condefargi = con.DefineParameter(1, ParameterAttributes.None, "value")
    coni.MarkSequencePoint(doc9, 210, 1, 210, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Call, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetConstructor(Type.EmptyTypes))
    coni.MarkSequencePoint(doc9, 211, 1, 211, 100)
    coni.Emit(OpCodes.Ldarg_0)
    ' The string is stored as given, so a FloatLiteral built from text still has NumVal 0.0 until
    ' other code sets it.
    coni.Emit(OpCodes.Ldarg, 1)
    Typ = GetType(String)
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Value"))
    coni.MarkSequencePoint(doc9, 212, 1, 212, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Int32)
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Line"))
    coni.MarkSequencePoint(doc9, 213, 1, 213, 100)
    coni.Emit(OpCodes.Ldarg_0)
    ' Same float constant as the parameterless constructor, so both FloatLiteral constructors
    ' agree on the starting NumVal.
    coni.Emit(OpCodes.Ldc_R4, CType(0, Single))
    Typ = GetType(Single)
    coni.Emit(OpCodes.Stfld, NumVal)
    coni.MarkSequencePoint(doc9, 214, 1, 214, 100)
    coni.Emit(OpCodes.Ldarg_0)
    coni.Emit(OpCodes.Ldc_I4, 0)
    Typ = GetType(Boolean)
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("Conv"))
    coni.MarkSequencePoint(doc9, 215, 1, 215, 100)
    coni.Emit(OpCodes.Ldarg_0)
    ' A new TypeTok per instance, matching the other two literal types.
    coni.Emit(OpCodes.Newobj, _
    asm.GetType("tokenizer.AST.Tokens.TypeToks.TypeTok").GetConstructor(Type.EmptyTypes))
    coni.Emit(OpCodes.Stfld, _
    asm.GetType("tokenizer.AST.Tokens.Literals.NumberLiteral").GetField("TTok"))
    coni.MarkSequencePoint(doc9, 216, 1, 216, 100)
    coni.Emit(OpCodes.Ret)
    ' After CreateType the FloatLiteral type can no longer be changed.
    FloatLit.CreateType()
  End Sub
End Module

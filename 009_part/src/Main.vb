' Builds a dynamic assembly named tokenizer.AST with Reflection.Emit and writes it to disk, along
' with debug symbol documents, a managed resource and assembly-level metadata. Main first creates
' the assembly builder, its one module, a resource writer and forty-six symbol documents. It then
' calls a long fixed sequence of builder routines in this partial module, which work against those
' objects. After they all return, it attaches version, product, title and description attributes,
' asks for a Win32 version resource and saves everything as tokenizer.AST.dll.
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Resources
Imports System.Diagnostics.SymbolStore

Partial Module Module1

  ''' <summary>
  ''' Main runs on a single-threaded apartment thread, and no other threads are started here.
  ''' </summary>
  <STAThread()> _
  Sub Main()

    ' This simple name is reused for the module name, the module file name and the saved file, so
    ' with this value everything lands in tokenizer.AST.dll.
    asmName = New AssemblyName("tokenizer.AST")
    ' This sets the assembly version, 11.1.2.0. The file version attribute set near the end is a
    ' separate string and is not derived from this value, so changing the version means editing
    ' both.
    asmName.Version = New System.Version(11, 1, 2, 0)

    ' With save-only access the assembly can be written to disk but not executed in this process,
    ' so the emitted types are usable only after the saved file is loaded elsewhere. The third
    ' argument is the directory that Save writes into.
    asm = AppDomain.CurrentDomain.DefineDynamicAssembly(asmName, AssemblyBuilderAccess.Save, "E:\Code\dylannet\compiler\")
    ' The final True turns on symbol emission for this module, and the DefineDocument calls below
    ' depend on it. Because this module's file name matches the name passed to Save, it becomes
    ' the manifest module rather than a separate file.
    mdl = asm.DefineDynamicModule(asmName.Name + ".dll", asmName.Name + ".dll", True)

    ' The returned resource writer stays open, and the resource it names is embedded when the
    ' assembly is saved, so anything added to it must happen before Save.
    resw = mdl.DefineResource("tokenizer.AST.resources", "Description")

    ' Each DefineDocument registers a source file for debug symbols, and the empty GUIDs leave
    ' language, vendor and document type unspecified. All forty-six documents are created before
    ' any builder routine runs, so any routine that reads one of these fields finds it already
    ' set.
    doc = mdl.DefineDocument("E:\Code\dylannet\compiler\tokenizer.AST.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc2 = mdl.DefineDocument("E:\Code\dylannet\compiler\token.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc3 = mdl.DefineDocument("E:\Code\dylannet\compiler\expr.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc4 = mdl.DefineDocument("E:\Code\dylannet\compiler\stmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)

    doc5 = mdl.DefineDocument("E:\Code\dylannet\compiler\op.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)

    doc6 = mdl.DefineDocument("E:\Code\dylannet\compiler\aritops.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc7 = mdl.DefineDocument("E:\Code\dylannet\compiler\logicalops.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)

    doc8 = mdl.DefineDocument("E:\Code\dylannet\compiler\typetoks.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)

    doc9 = mdl.DefineDocument("E:\Code\dylannet\compiler\literals.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)

    doc10 = mdl.DefineDocument("E:\Code\dylannet\compiler\ident.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc11 = mdl.DefineDocument("E:\Code\dylannet\compiler\attributes.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)

    doc12 = mdl.DefineDocument("E:\Code\dylannet\compiler\conditionalops.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)

    doc13 = mdl.DefineDocument("E:\Code\dylannet\compiler\otherkeywords.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc14 = mdl.DefineDocument("E:\Code\dylannet\compiler\comment.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc15 = mdl.DefineDocument("E:\Code\dylannet\compiler\methods.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc16 = mdl.DefineDocument("E:\Code\dylannet\compiler\chars.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)

    doc17 = mdl.DefineDocument("E:\Code\dylannet\compiler\newarrexpr.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc18 = mdl.DefineDocument("E:\Code\dylannet\compiler\newexpr.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc19 = mdl.DefineDocument("E:\Code\dylannet\compiler\castclassexpr.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc20 = mdl.DefineDocument("E:\Code\dylannet\compiler\gettypeexpr.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc21 = mdl.DefineDocument("E:\Code\dylannet\compiler\ptrexpr.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc22 = mdl.DefineDocument("E:\Code\dylannet\compiler\otherexpr.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc23 = mdl.DefineDocument("E:\Code\dylannet\compiler\conditionalexpr.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)

    doc24 = mdl.DefineDocument("E:\Code\dylannet\compiler\dependstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc25 = mdl.DefineDocument("E:\Code\dylannet\compiler\stdasmstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc26 = mdl.DefineDocument("E:\Code\dylannet\compiler\singstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc27 = mdl.DefineDocument("E:\Code\dylannet\compiler\debugstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc28 = mdl.DefineDocument("E:\Code\dylannet\compiler\makeasmstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc29 = mdl.DefineDocument("E:\Code\dylannet\compiler\refasmstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc30 = mdl.DefineDocument("E:\Code\dylannet\compiler\newresstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc31 = mdl.DefineDocument("E:\Code\dylannet\compiler\importstmts.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc32 = mdl.DefineDocument("E:\Code\dylannet\compiler\asmstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc33 = mdl.DefineDocument("E:\Code\dylannet\compiler\verstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc34 = mdl.DefineDocument("E:\Code\dylannet\compiler\includestmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc35 = mdl.DefineDocument("E:\Code\dylannet\compiler\xmldocstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc36 = mdl.DefineDocument("E:\Code\dylannet\compiler\nsstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc37 = mdl.DefineDocument("E:\Code\dylannet\compiler\classstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc38 = mdl.DefineDocument("E:\Code\dylannet\compiler\enumstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc39 = mdl.DefineDocument("E:\Code\dylannet\compiler\propstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc40 = mdl.DefineDocument("E:\Code\dylannet\compiler\metstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc41 = mdl.DefineDocument("E:\Code\dylannet\compiler\fieldstmt.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc42 = mdl.DefineDocument("E:\Code\dylannet\compiler\exceptionstmts.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc43 = mdl.DefineDocument("E:\Code\dylannet\compiler\labelstmts.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc44 = mdl.DefineDocument("E:\Code\dylannet\compiler\ifstmts.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc45 = mdl.DefineDocument("E:\Code\dylannet\compiler\varstmts.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)
    doc46 = mdl.DefineDocument("E:\Code\dylannet\compiler\otherstmts.txt", System.Guid.Empty, System.Guid.Empty, System.Guid.Empty)

    ' The name string and the assembly builder go to addstr and addasm right after creation,
    ' before the builder sequence starts.
    addstr("tokenizer.AST")
    addasm(asm)

    ' This marks the assembly debuggable with JIT optimizations disabled. Stepping through code
    ' emitted against the symbol documents above then follows source lines instead of optimized,
    ' reordered code.
    Dim debugAttr As New CustomAttributeBuilder(GetType( _
      System.Diagnostics.DebuggableAttribute).GetConstructor( _
      New Type() {GetType( _
        System.Diagnostics.DebuggableAttribute.DebuggingModes)}), _
      New Object() {System.Diagnostics.DebuggableAttribute.DebuggingModes.Default Or _
      System.Diagnostics.DebuggableAttribute.DebuggingModes.DisableOptimizations})

    asm.SetCustomAttribute(debugAttr)


    ' These routines run strictly in this order against the shared assembly, module and documents.
    ' If any of them throws, Main leaves before Save and no file is produced.
    Token()
    Expr()
    Stmt()
    StmtSet()

    Op()
    AssignOp()
    AritOp()
    AddOp()
    MulOp()
    SubOp()
    DivOp()
    ModOp()
    IncOp()
    DecOp()

    LogicalOp()
    AndOp()
    OrOp()
    NandOp()
    NorOp()
    XorOp()
    NotOp()
    NegOp()

    TypeTok()
    StringTok()
    IntegerTok()
    DoubleTok()
    BooleanTok()
    CharTok()
    DecimalTok()
    LongTok()
    SByteTok()
    ShortTok()
    SingleTok()
    ObjectTok()
    VoidTok()
    MeTok()

    Literal()

    StringLiteral()
    CharLiteral()
    NumberLiteral()
    IntLiteral()
    DoubleLiteral()
    SByteLiteral()
    ShortLiteral()
    LongLiteral()
    FloatLiteral()

    Ident()
    Attribute()

    HideBySigAttr()
    SpecialNameAttr()
    PrivateAttr()
    PublicAttr()
    StaticAttr()
    VirtualAttr()
    AbstractAttr()
    NewSlotAttr()
    PinvokeImplAttr()
    HasDefaultAttr()

    NoneAttr()
    AutoClassAttr()
    AnsiClassAttr()

    BeforeFieldInitAttr()
    SealedAttr()
    InterfaceAttr()
    InitOnlyAttr()
    LiteralAttr()
    AssemblyAttr()

    SequentialLayoutAttr()
    AutoLayoutAttr()

    ConditionalOp()
    EqOp()
    NeqOp()
    GtOp()
    LtOp()
    GeOp()
    LeOp()

    NewarrTok()
    NewTok()
    CastclassTok()
    GettypeTok()
    PtrTok()
    NullTok()

    DependTok()

    StdasmTok()

    SwitchTok()

    OnTok()
    OffTok()

    SingTok()
    DebugTok()

    MakeasmTok()

    RefasmTok()

    NewresTok()

    ImageTok()

    ImportTok()
    LocimportTok()

    AssemblyTok()

    ExeTok()
    DllTok()

    VerTok()

    IncludeTok()

    XmldocTok()

    NamespaceTok()

    ClassTok()
    ExtendsTok()

    EnumTok()

    FieldTok()

    PropertyTok()
    GetTok()
    SetTok()

    MethodTok()

    TryTok()

    CatchTok()

    AsTok()

    FinallyTok()

    LabelTok()

    PlaceTok()

    GotoTok()

    IfTok()
    ThenTok()

    LiteralTok()

    VarTok()

    ElseTok()

    ReturnTok()

    ThrowTok()

    EndTok()

    CommentTok()

    MethodNameTok()
    MethodCallTok()

    Character()

    RSParen()
    LSParen()
    RAParen()
    LAParen()
    RParen()
    LParen()
    Comma()
    CrLf()
    Cr()
    Lf()
    Pipe()
    DollarSign()

    NewarrExpr()

    NewExpr()

    CastclassExpr()

    GettypeExpr()

    PtrExpr()

    AritExpr()

    LogicExpr()
    ConditionalExpr()

    DependStmt()

    StdasmStmt()

    SingStmt()

    DebugStmt()

    MakeasmStmt()

    RefasmStmt()

    NewresStmt()

    ImportStmt()
    LocimportStmt()

    AssemblyStmt()

    VerStmt()

    IncludeStmt()

    XmlDocStmt()

    NSStmt()

    ClassStmt()
    EnumStmt()

    LiteralStmt()

    PropertyStmt()
    PropertySetStmt()
    PropertyGetStmt()

    MethodStmt()

    FieldStmt()

    TryStmt()
    CatchStmt()
    FinallyStmt()
    ThrowStmt()

    LabelStmt()
    PlaceStmt()
    GotoStmt()

    IfStmt()

    ElseStmt()

    VarStmt()
    VarAsgnStmt()
    AssignStmt()

    IncStmt()
    DecStmt()

    ReturnStmt()

    EndMethodStmt()
    EndIfStmt()
    EndEnumStmt()
    EndClassStmt()
    EndNSStmt()
    EndXmlDocStmt()
    EndTryStmt()
    EndPropStmt()

    ' The version resource requested below is built from assembly attributes such as file version,
    ' product, title and description, so these four are attached before it. This string is the
    ' only place the file version is given.
    Dim fileVerAttr As New CustomAttributeBuilder(GetType( _
    System.Reflection.AssemblyFileVersionAttribute).GetConstructor( _
    New Type() {GetType(String)}), _
    New Object() {"11.1.2.0"})
    asm.SetCustomAttribute(fileVerAttr)

    ' Product, title and description all carry the same text as the assembly's simple name, so
    ' renaming the assembly means updating these three strings as well.
    Dim productAttr As New CustomAttributeBuilder(GetType( _
    System.Reflection.AssemblyProductAttribute).GetConstructor( _
    New Type() {GetType(String)}), _
    New Object() {"tokenizer.AST"})
    asm.SetCustomAttribute(productAttr)

    Dim titleAttr As New CustomAttributeBuilder(GetType( _
    System.Reflection.AssemblyTitleAttribute).GetConstructor( _
    New Type() {GetType(String)}), _
    New Object() {"tokenizer.AST"})
    asm.SetCustomAttribute(titleAttr)

    Dim descAttr As New CustomAttributeBuilder(GetType( _
    System.Reflection.AssemblyDescriptionAttribute).GetConstructor( _
    New Type() {GetType(String)}), _
    New Object() {"tokenizer.AST"})
    asm.SetCustomAttribute(descAttr)

    ' This asks for an unmanaged version resource filled from the attributes above, so the
    ' operating system's file properties show the version and names. It has to come before Save,
    ' because Save is what writes the file.
    asm.DefineVersionInfoResource()

    ' Saving under the module's file name makes tokenizer.AST.dll the single output file, holding
    ' the manifest, the module's code, the embedded resource and the attributes. Symbol
    ' information is written as well, because the module was created with symbols enabled.
    asm.Save(asmName.Name + ".dll")

  End Sub

End Module

Imports tokenizer.AST.Stmts
Imports tokenizer.AST.Tokens
Imports tokenizer.AST.Tokens.Literals
Imports tokenizer.AST.Tokens.Ops

''' <summary>
''' tokenizer.AST.dll as 009 writes it (build.sh runs 009 and copies the dll to lib/).
''' </summary>
Public Class AstTests
    ' The types of Main's list that 009 defines through EmptyType and Stmt/StmtSet: namespace, base,
    ' then the type names.
    Private Shared ReadOnly Added As String(,) = {
        {"tokenizer.AST.Stmts", "System.Object",
            "Stmt StmtSet"},
        {"tokenizer.AST.Tokens.Ops", "tokenizer.AST.Tokens.Token",
            "Op"},
        {"tokenizer.AST.Tokens.Ops", "tokenizer.AST.Tokens.Ops.Op",
            "AssignOp AritOp LogicalOp ConditionalOp"},
        {"tokenizer.AST.Tokens.Ops", "tokenizer.AST.Tokens.Ops.AritOp",
            "AddOp MulOp SubOp DivOp ModOp IncOp DecOp"},
        {"tokenizer.AST.Tokens.Ops", "tokenizer.AST.Tokens.Ops.LogicalOp",
            "AndOp OrOp NandOp NorOp XorOp NotOp NegOp"},
        {"tokenizer.AST.Tokens.TypeToks", "tokenizer.AST.Tokens.Token",
            "TypeTok"},
        {"tokenizer.AST.Tokens.TypeToks", "tokenizer.AST.Tokens.TypeToks.TypeTok",
            "StringTok IntegerTok DoubleTok BooleanTok CharTok DecimalTok LongTok SByteTok " &
            "ShortTok SingleTok ObjectTok VoidTok MeTok"},
        {"tokenizer.AST.Tokens.Literals", "tokenizer.AST.Tokens.Token",
            "Literal"},
        {"tokenizer.AST.Tokens.Literals", "tokenizer.AST.Tokens.Literals.Literal",
            "StringLiteral CharLiteral"},
        {"tokenizer.AST.Tokens", "tokenizer.AST.Tokens.Token",
            "Ident NewarrTok NewTok CastclassTok GettypeTok PtrTok NullTok DependTok StdasmTok " &
            "SwitchTok OnTok OffTok SingTok DebugTok MakeasmTok RefasmTok NewresTok ImageTok " &
            "ImportTok LocimportTok AssemblyTok ExeTok DllTok VerTok IncludeTok XmldocTok " &
            "NamespaceTok ClassTok ExtendsTok EnumTok FieldTok PropertyTok GetTok SetTok " &
            "MethodTok TryTok CatchTok AsTok FinallyTok LabelTok PlaceTok GotoTok IfTok ThenTok " &
            "LiteralTok VarTok ElseTok ReturnTok ThrowTok EndTok CommentTok MethodNameTok " &
            "MethodCallTok"},
        {"tokenizer.AST.Tokens.Attributes", "tokenizer.AST.Tokens.Token",
            "Attribute"},
        {"tokenizer.AST.Tokens.Attributes", "tokenizer.AST.Tokens.Attributes.Attribute",
            "HideBySigAttr SpecialNameAttr PrivateAttr PublicAttr StaticAttr VirtualAttr " &
            "AbstractAttr NewSlotAttr PinvokeImplAttr HasDefaultAttr NoneAttr AutoClassAttr " &
            "AnsiClassAttr BeforeFieldInitAttr SealedAttr InterfaceAttr InitOnlyAttr LiteralAttr " &
            "AssemblyAttr SequentialLayoutAttr AutoLayoutAttr"},
        {"tokenizer.AST.Tokens.Ops", "tokenizer.AST.Tokens.Ops.ConditionalOp",
            "EqOp NeqOp GtOp LtOp GeOp LeOp"},
        {"tokenizer.AST.Tokens.Chars", "tokenizer.AST.Tokens.Token",
            "Character"},
        {"tokenizer.AST.Tokens.Chars", "tokenizer.AST.Tokens.Chars.Character",
            "RSParen LSParen RAParen LAParen RParen LParen Comma CrLf Cr Lf Pipe DollarSign"},
        {"tokenizer.AST.Exprs", "tokenizer.AST.Exprs.Expr",
            "NewarrExpr NewExpr CastclassExpr GettypeExpr PtrExpr AritExpr LogicExpr " &
            "ConditionalExpr"},
        {"tokenizer.AST.Stmts", "tokenizer.AST.Stmts.Stmt",
            "DependStmt StdasmStmt SingStmt DebugStmt MakeasmStmt RefasmStmt NewresStmt " &
            "ImportStmt LocimportStmt AssemblyStmt VerStmt IncludeStmt XmlDocStmt NSStmt " &
            "MethodStmt IfStmt ElseStmt VarStmt VarAsgnStmt AssignStmt IncStmt DecStmt " &
            "ReturnStmt EndMethodStmt EndIfStmt EndEnumStmt EndClassStmt EndNSStmt EndXmlDocStmt " &
            "EndTryStmt EndPropStmt"}
    }

    ''' <summary>
    ''' Checks that each row's types exist with the listed base, then counts them. 171 is the number
    ''' of names in the table and 194 the number of all types in the dll.
    ''' </summary>
    <Fact>
    Public Sub DllHoldsEveryTypeOfMainsListWithItsBase()
        ' Token's assembly is the dll under test, so every lookup below runs against the built
        ' types.
        Dim asm = GetType(Token).Assembly
        Dim count As Integer = 0
        For row As Integer = 0 To Added.GetUpperBound(0)
            ' Names are split on single spaces; a doubled space would yield an empty name and make
            ' its lookup fail.
            For Each name In Added(row, 2).Split(" "c)
                ' The full name is namespace, dot, then name: tokenizer.AST.Tokens.Ops with AddOp
                ' gives tokenizer.AST.Tokens.Ops.AddOp.
                Dim t As Type = asm.GetType(Added(row, 0) & "." & name)
                ' This assertion comes first and carries the name as its message. It reports which
                ' type is absent instead of failing on t.BaseType with a null reference.
                Assert.True(t IsNot Nothing, name)
                ' Only the direct base is compared, so AddOp must report AritOp, not Op.
                Assert.Equal(Added(row, 1), t.BaseType.FullName)
                count += 1
            Next
        Next
        ' The rows hold 2, 1, 4, 7, 7, 1, 13, 1, 2, 53, 1, 21, 6, 1, 12, 8 and 31 names, which sum
        ' to 171. Editing the table means updating this total.
        Assert.Equal(171, count)
        ' The dll holds 23 types beyond the table, among them Token, IntLiteral, ShortLiteral and
        ' ClassStmt. Any added type changes this total.
        Assert.Equal(194, asm.GetTypes().Length)
    End Sub

    <Fact>
    Public Sub NewIntLiteralIsALiteralTokenWithEmptyValueAndLine0()
        ' Declaring lit As Token means Value and Line are read through Token's members. IntLiteral
        ' must still be assignable to Literal.
        Dim lit As Token = New IntLiteral()
        Assert.IsAssignableFrom(Of Literal)(lit)
        Assert.Equal("", lit.Value)
        Assert.Equal(0, lit.Line)
    End Sub

    <Fact>
    Public Sub NewStmtAndStmtSetHoldEmptyArrays()
        Dim stm As New Stmt()
        ' Assert.Empty needs a real collection, so Tokens must start as an empty array rather than
        ' Nothing; the same holds for StmtSet's Stmts.
        Assert.Empty(stm.Tokens)
        Assert.Equal(0, stm.Line)
        Assert.Empty(New StmtSet().Stmts)
    End Sub

    <Fact>
    Public Sub NewClassStmtRunsItsConstructorOnStmt()
        Dim cls As New ClassStmt()
        Assert.IsAssignableFrom(Of Stmt)(cls)
        Assert.Empty(cls.Tokens)
        ' A new ClassStmt has a non-null ClassName alongside the empty Tokens it inherits from
        ' Stmt.
        Assert.NotNull(cls.ClassName)
    End Sub

    <Fact>
    Public Sub AddOpIsAnAritOpAndAnOp()
        ' AddOp reaches Op only through AritOp, so the second check confirms the whole chain, not
        ' just the direct base.
        Assert.IsAssignableFrom(Of AritOp)(New AddOp())
        Assert.IsAssignableFrom(Of Op)(New AddOp())
    End Sub
End Class

Partial Module Module1

    ''' <summary>
    ''' Every method in this file gives tokenizer.AST.Tokens.Token as its second name, and Ident is
    ''' the only one whose first name does not end in Tok.
    ''' </summary>
    Public Sub Ident()
        ' LiteralStmt and PropertyStmt fetch this name with asm.GetType and call its public
        ' parameterless constructor through Newobj for LitName and PropertyName, so a type with
        ' this name must be in asm before either of them runs.
        EmptyType("tokenizer.AST.Tokens.Ident", "tokenizer.AST.Tokens.Token")
    End Sub

    ''' <summary>
    ''' NewarrTok, NewTok, CastclassTok, GettypeTok and PtrTok share their stems with five Expr
    ''' names passed elsewhere in this module.
    ''' </summary>
    Public Sub NewarrTok()
        EmptyType("tokenizer.AST.Tokens.NewarrTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub NewTok()
        EmptyType("tokenizer.AST.Tokens.NewTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub CastclassTok()
        EmptyType("tokenizer.AST.Tokens.CastclassTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub GettypeTok()
        EmptyType("tokenizer.AST.Tokens.GettypeTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub PtrTok()
        EmptyType("tokenizer.AST.Tokens.PtrTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub NullTok()
        EmptyType("tokenizer.AST.Tokens.NullTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub DependTok()
        EmptyType("tokenizer.AST.Tokens.DependTok", "tokenizer.AST.Tokens.Token")
    End Sub

    ''' <summary>
    ''' Each name is a literal string, so renaming a method leaves the name it passes to EmptyType
    ''' unchanged, and the reverse.
    ''' </summary>
    Public Sub StdasmTok()
        EmptyType("tokenizer.AST.Tokens.StdasmTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub SwitchTok()
        EmptyType("tokenizer.AST.Tokens.SwitchTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub OnTok()
        EmptyType("tokenizer.AST.Tokens.OnTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub OffTok()
        EmptyType("tokenizer.AST.Tokens.OffTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub SingTok()
        EmptyType("tokenizer.AST.Tokens.SingTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub DebugTok()
        EmptyType("tokenizer.AST.Tokens.DebugTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub MakeasmTok()
        EmptyType("tokenizer.AST.Tokens.MakeasmTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub RefasmTok()
        EmptyType("tokenizer.AST.Tokens.RefasmTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub NewresTok()
        EmptyType("tokenizer.AST.Tokens.NewresTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub ImageTok()
        EmptyType("tokenizer.AST.Tokens.ImageTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub ImportTok()
        EmptyType("tokenizer.AST.Tokens.ImportTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub LocimportTok()
        EmptyType("tokenizer.AST.Tokens.LocimportTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub AssemblyTok()
        EmptyType("tokenizer.AST.Tokens.AssemblyTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub ExeTok()
        EmptyType("tokenizer.AST.Tokens.ExeTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub DllTok()
        EmptyType("tokenizer.AST.Tokens.DllTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub VerTok()
        EmptyType("tokenizer.AST.Tokens.VerTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub IncludeTok()
        EmptyType("tokenizer.AST.Tokens.IncludeTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub XmldocTok()
        EmptyType("tokenizer.AST.Tokens.XmldocTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub NamespaceTok()
        EmptyType("tokenizer.AST.Tokens.NamespaceTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub ClassTok()
        EmptyType("tokenizer.AST.Tokens.ClassTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub ExtendsTok()
        EmptyType("tokenizer.AST.Tokens.ExtendsTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub EnumTok()
        EmptyType("tokenizer.AST.Tokens.EnumTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub FieldTok()
        EmptyType("tokenizer.AST.Tokens.FieldTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub PropertyTok()
        EmptyType("tokenizer.AST.Tokens.PropertyTok", "tokenizer.AST.Tokens.Token")
    End Sub

    ''' <summary>
    ''' GetTok and SetTok are only names passed here; PropertyGetStmt and PropertySetStmt do not
    ''' look them up and use MethodNameTok instead.
    ''' </summary>
    Public Sub GetTok()
        EmptyType("tokenizer.AST.Tokens.GetTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub SetTok()
        EmptyType("tokenizer.AST.Tokens.SetTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub MethodTok()
        EmptyType("tokenizer.AST.Tokens.MethodTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub TryTok()
        EmptyType("tokenizer.AST.Tokens.TryTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub CatchTok()
        EmptyType("tokenizer.AST.Tokens.CatchTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub AsTok()
        EmptyType("tokenizer.AST.Tokens.AsTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub FinallyTok()
        EmptyType("tokenizer.AST.Tokens.FinallyTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub LabelTok()
        EmptyType("tokenizer.AST.Tokens.LabelTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub PlaceTok()
        EmptyType("tokenizer.AST.Tokens.PlaceTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub GotoTok()
        EmptyType("tokenizer.AST.Tokens.GotoTok", "tokenizer.AST.Tokens.Token")
    End Sub

    ''' <summary>
    ''' IfTok, ThenTok and ElseTok are separate names, and ElseTok comes after LiteralTok and VarTok
    ''' here rather than next to ThenTok.
    ''' </summary>
    Public Sub IfTok()
        EmptyType("tokenizer.AST.Tokens.IfTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub ThenTok()
        EmptyType("tokenizer.AST.Tokens.ThenTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub LiteralTok()
        ' LiteralTok is a different name from LiteralAttr and from LiteralStmt, whose LitName
        ' field is typed as Ident, not LiteralTok.
        EmptyType("tokenizer.AST.Tokens.LiteralTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub VarTok()
        EmptyType("tokenizer.AST.Tokens.VarTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub ElseTok()
        EmptyType("tokenizer.AST.Tokens.ElseTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub ReturnTok()
        EmptyType("tokenizer.AST.Tokens.ReturnTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub ThrowTok()
        EmptyType("tokenizer.AST.Tokens.ThrowTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub EndTok()
        EmptyType("tokenizer.AST.Tokens.EndTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub CommentTok()
        EmptyType("tokenizer.AST.Tokens.CommentTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub MethodNameTok()
        ' PropertySetStmt and PropertyGetStmt look this name up with asm.GetType for their Setter
        ' and Getter fields and create one with Newobj in each constructor. It must therefore be
        ' in asm, with a public parameterless constructor, before either of them runs.
        EmptyType("tokenizer.AST.Tokens.MethodNameTok", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub MethodCallTok()
        ' Like every method here, it takes no arguments, so the caller alone decides the order in
        ' which these names reach EmptyType.
        EmptyType("tokenizer.AST.Tokens.MethodCallTok", "tokenizer.AST.Tokens.Token")
    End Sub

End Module

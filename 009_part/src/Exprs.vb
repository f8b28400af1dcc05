Partial Module Module1

    ''' <summary>
    ''' Each method in this file gives tokenizer.AST.Exprs.Expr as its second name, and no method
    ''' here passes Expr itself as a first name.
    ''' </summary>
    Public Sub NewarrExpr()
        ' LiteralStmt fetches that Expr name with asm.GetType and calls its public parameterless
        ' constructor through Newobj, so a type with that name must be in asm before LiteralStmt
        ' runs.
        EmptyType("tokenizer.AST.Exprs.NewarrExpr", "tokenizer.AST.Exprs.Expr")
    End Sub

    Public Sub NewExpr()
        EmptyType("tokenizer.AST.Exprs.NewExpr", "tokenizer.AST.Exprs.Expr")
    End Sub

    Public Sub CastclassExpr()
        EmptyType("tokenizer.AST.Exprs.CastclassExpr", "tokenizer.AST.Exprs.Expr")
    End Sub

    Public Sub GettypeExpr()
        EmptyType("tokenizer.AST.Exprs.GettypeExpr", "tokenizer.AST.Exprs.Expr")
    End Sub

    Public Sub PtrExpr()
        EmptyType("tokenizer.AST.Exprs.PtrExpr", "tokenizer.AST.Exprs.Expr")
    End Sub

    Public Sub AritExpr()
        EmptyType("tokenizer.AST.Exprs.AritExpr", "tokenizer.AST.Exprs.Expr")
    End Sub

    Public Sub LogicExpr()
        EmptyType("tokenizer.AST.Exprs.LogicExpr", "tokenizer.AST.Exprs.Expr")
    End Sub

    Public Sub ConditionalExpr()
        EmptyType("tokenizer.AST.Exprs.ConditionalExpr", "tokenizer.AST.Exprs.Expr")
    End Sub

End Module

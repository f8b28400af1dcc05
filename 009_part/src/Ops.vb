Partial Module Module1

    ''' <summary>
    ''' Op derives directly from Token and is the root of the operator tree. AssignOp, AritOp,
    ''' LogicalOp and ConditionalOp all name it as their base.
    ''' </summary>
    Public Sub Op()
        EmptyType("tokenizer.AST.Tokens.Ops.Op", "tokenizer.AST.Tokens.Token")
    End Sub

    ''' <summary>
    ''' AssignOp is a leaf: nothing here takes it as a base, unlike the other three children of Op.
    ''' </summary>
    Public Sub AssignOp()
        EmptyType("tokenizer.AST.Tokens.Ops.AssignOp", "tokenizer.AST.Tokens.Ops.Op")
    End Sub

    ''' <summary>
    ''' AritOp is the shared base of AddOp, MulOp, SubOp, DivOp, ModOp, IncOp and DecOp. A type test
    ''' against AritOp matches all seven, as AstTests checks for AddOp.
    ''' </summary>
    Public Sub AritOp()
        EmptyType("tokenizer.AST.Tokens.Ops.AritOp", "tokenizer.AST.Tokens.Ops.Op")
    End Sub

    ''' <summary>
    ''' Each leaf repeats this one-line pattern, with the new full name first and the base's full
    ''' name second.
    ''' </summary>
    Public Sub AddOp()
        EmptyType("tokenizer.AST.Tokens.Ops.AddOp", "tokenizer.AST.Tokens.Ops.AritOp")
    End Sub

    Public Sub MulOp()
        EmptyType("tokenizer.AST.Tokens.Ops.MulOp", "tokenizer.AST.Tokens.Ops.AritOp")
    End Sub

    Public Sub SubOp()
        EmptyType("tokenizer.AST.Tokens.Ops.SubOp", "tokenizer.AST.Tokens.Ops.AritOp")
    End Sub

    Public Sub DivOp()
        EmptyType("tokenizer.AST.Tokens.Ops.DivOp", "tokenizer.AST.Tokens.Ops.AritOp")
    End Sub

    Public Sub ModOp()
        EmptyType("tokenizer.AST.Tokens.Ops.ModOp", "tokenizer.AST.Tokens.Ops.AritOp")
    End Sub

    Public Sub IncOp()
        EmptyType("tokenizer.AST.Tokens.Ops.IncOp", "tokenizer.AST.Tokens.Ops.AritOp")
    End Sub

    Public Sub DecOp()
        EmptyType("tokenizer.AST.Tokens.Ops.DecOp", "tokenizer.AST.Tokens.Ops.AritOp")
    End Sub

    ''' <summary>
    ''' LogicalOp is the base of seven types, AndOp through NegOp. NegOp sits here rather than under
    ''' AritOp.
    ''' </summary>
    Public Sub LogicalOp()
        EmptyType("tokenizer.AST.Tokens.Ops.LogicalOp", "tokenizer.AST.Tokens.Ops.Op")
    End Sub

    Public Sub AndOp()
        EmptyType("tokenizer.AST.Tokens.Ops.AndOp", "tokenizer.AST.Tokens.Ops.LogicalOp")
    End Sub

    Public Sub OrOp()
        EmptyType("tokenizer.AST.Tokens.Ops.OrOp", "tokenizer.AST.Tokens.Ops.LogicalOp")
    End Sub

    Public Sub NandOp()
        EmptyType("tokenizer.AST.Tokens.Ops.NandOp", "tokenizer.AST.Tokens.Ops.LogicalOp")
    End Sub

    Public Sub NorOp()
        EmptyType("tokenizer.AST.Tokens.Ops.NorOp", "tokenizer.AST.Tokens.Ops.LogicalOp")
    End Sub

    Public Sub XorOp()
        EmptyType("tokenizer.AST.Tokens.Ops.XorOp", "tokenizer.AST.Tokens.Ops.LogicalOp")
    End Sub

    Public Sub NotOp()
        EmptyType("tokenizer.AST.Tokens.Ops.NotOp", "tokenizer.AST.Tokens.Ops.LogicalOp")
    End Sub

    Public Sub NegOp()
        EmptyType("tokenizer.AST.Tokens.Ops.NegOp", "tokenizer.AST.Tokens.Ops.LogicalOp")
    End Sub

    ''' <summary>
    ''' ConditionalOp is the direct base of EqOp, NeqOp, GtOp, LtOp, GeOp and LeOp.
    ''' </summary>
    Public Sub ConditionalOp()
        EmptyType("tokenizer.AST.Tokens.Ops.ConditionalOp", "tokenizer.AST.Tokens.Ops.Op")
    End Sub

    Public Sub EqOp()
        EmptyType("tokenizer.AST.Tokens.Ops.EqOp", "tokenizer.AST.Tokens.Ops.ConditionalOp")
    End Sub

    Public Sub NeqOp()
        EmptyType("tokenizer.AST.Tokens.Ops.NeqOp", "tokenizer.AST.Tokens.Ops.ConditionalOp")
    End Sub

    Public Sub GtOp()
        EmptyType("tokenizer.AST.Tokens.Ops.GtOp", "tokenizer.AST.Tokens.Ops.ConditionalOp")
    End Sub

    Public Sub LtOp()
        EmptyType("tokenizer.AST.Tokens.Ops.LtOp", "tokenizer.AST.Tokens.Ops.ConditionalOp")
    End Sub

    Public Sub GeOp()
        EmptyType("tokenizer.AST.Tokens.Ops.GeOp", "tokenizer.AST.Tokens.Ops.ConditionalOp")
    End Sub

    ''' <summary>
    ''' A new leaf needs its own Sub here and its name in the matching row of the AstTests table.
    ''' The counts 171 and 194 there change with it.
    ''' </summary>
    Public Sub LeOp()
        EmptyType("tokenizer.AST.Tokens.Ops.LeOp", "tokenizer.AST.Tokens.Ops.ConditionalOp")
    End Sub

End Module

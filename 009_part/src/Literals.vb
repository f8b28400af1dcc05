Partial Module Module1

    ''' <summary>
    ''' EmptyType takes the new type's full name first and its base's full name second. AstTests
    ''' checks this pairing through BaseType.FullName, so StringLiteral and CharLiteral below must
    ''' report Literal as their base.
    ''' </summary>
    Public Sub Literal()
        EmptyType("tokenizer.AST.Tokens.Literals.Literal", "tokenizer.AST.Tokens.Token")
    End Sub

    Public Sub StringLiteral()
        EmptyType("tokenizer.AST.Tokens.Literals.StringLiteral", "tokenizer.AST.Tokens.Literals.Literal")
    End Sub

    Public Sub CharLiteral()
        EmptyType("tokenizer.AST.Tokens.Literals.CharLiteral", "tokenizer.AST.Tokens.Literals.Literal")
    End Sub

End Module

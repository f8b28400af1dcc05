Partial Module Module1

    ''' <summary>
    ''' Only this method gives Token as the second name; each of the other methods in this file
    ''' gives, as its second name, the name passed first here.
    ''' </summary>
    Public Sub Attribute()
        ' PropertyStmt fetches this exact name with asm.GetType and uses the result for the Attrs
        ' field, the AddAttr parameter and the destarr local, so a type with this name must
        ' already be in asm when PropertyStmt runs; otherwise GetType returns Nothing and the
        ' MakeArrayType call on it throws NullReferenceException.
        EmptyType("tokenizer.AST.Tokens.Attributes.Attribute", "tokenizer.AST.Tokens.Token")
    End Sub

    ''' <summary>
    ''' From here to the end of the file, each method differs only in its first name and passes the
    ''' Attribute name as its second.
    ''' </summary>
    Public Sub HideBySigAttr()
        ' The names are string literals, so a misspelling here is not caught when this module
        ' compiles.
        EmptyType("tokenizer.AST.Tokens.Attributes.HideBySigAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub SpecialNameAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.SpecialNameAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub PrivateAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.PrivateAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub PublicAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.PublicAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub StaticAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.StaticAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub VirtualAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.VirtualAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub AbstractAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.AbstractAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub NewSlotAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.NewSlotAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub PinvokeImplAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.PinvokeImplAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub HasDefaultAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.HasDefaultAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub NoneAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.NoneAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub AutoClassAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.AutoClassAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub AnsiClassAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.AnsiClassAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub BeforeFieldInitAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.BeforeFieldInitAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub SealedAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.SealedAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub InterfaceAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.InterfaceAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub InitOnlyAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.InitOnlyAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub LiteralAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.LiteralAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub AssemblyAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.AssemblyAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    Public Sub SequentialLayoutAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.SequentialLayoutAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

    ''' <summary>
    ''' Each method takes no arguments and returns nothing, so no value passes between these calls,
    ''' and their order is set by whoever calls them.
    ''' </summary>
    Public Sub AutoLayoutAttr()
        EmptyType("tokenizer.AST.Tokens.Attributes.AutoLayoutAttr", "tokenizer.AST.Tokens.Attributes.Attribute")
    End Sub

End Module

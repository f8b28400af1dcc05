Partial Module Module1

    ''' <summary>
    ''' TypeTok derives from Token and is the base of every other type here. ShortLiteral,
    ''' LongLiteral and FloatLiteral look it up by this exact full name and call its parameterless
    ''' constructor, so renaming it breaks them.
    ''' </summary>
    Public Sub TypeTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.TypeTok", "tokenizer.AST.Tokens.Token")
    End Sub

    ''' <summary>
    ''' The thirteen types from StringTok to MeTok all take TypeTok as their direct base, matching
    ''' the second TypeToks row of the AstTests table.
    ''' </summary>
    Public Sub StringTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.StringTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    Public Sub IntegerTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.IntegerTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    Public Sub DoubleTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.DoubleTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    Public Sub BooleanTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.BooleanTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    Public Sub CharTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.CharTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    Public Sub DecimalTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.DecimalTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    ''' <summary>
    ''' LongTok and ShortTok are distinct from LongLiteral and ShortLiteral. Those two derive from
    ''' NumberLiteral and only hold a TypeTok in their TTok field.
    ''' </summary>
    Public Sub LongTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.LongTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    Public Sub SByteTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.SByteTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    Public Sub ShortTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.ShortTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    Public Sub SingleTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.SingleTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    Public Sub ObjectTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.ObjectTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    Public Sub VoidTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.VoidTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

    ''' <summary>
    ''' MeTok has the same base as the others, so a TypeTok type test matches it too.
    ''' </summary>
    Public Sub MeTok()
        EmptyType("tokenizer.AST.Tokens.TypeToks.MeTok", "tokenizer.AST.Tokens.TypeToks.TypeTok")
    End Sub

End Module

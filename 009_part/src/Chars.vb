Partial Module Module1

    ''' <summary>
    ''' Only this method in the file gives Token as its second name; every method after it gives, as
    ''' its second name, the name passed first here.
    ''' </summary>
    Public Sub Character()
        ' Each call is just a pair of strings, and nothing in this file checks that the names
        ' exist or that each is given only once.
        EmptyType("tokenizer.AST.Tokens.Chars.Character", "tokenizer.AST.Tokens.Token")
    End Sub

    ''' <summary>
    ''' The S, A and bare pairs below each come as an R method and an L method, six calls in all.
    ''' </summary>
    Public Sub RSParen()
        EmptyType("tokenizer.AST.Tokens.Chars.RSParen", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    Public Sub LSParen()
        EmptyType("tokenizer.AST.Tokens.Chars.LSParen", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    Public Sub RAParen()
        EmptyType("tokenizer.AST.Tokens.Chars.RAParen", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    Public Sub LAParen()
        EmptyType("tokenizer.AST.Tokens.Chars.LAParen", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    Public Sub RParen()
        EmptyType("tokenizer.AST.Tokens.Chars.RParen", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    Public Sub LParen()
        EmptyType("tokenizer.AST.Tokens.Chars.LParen", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    Public Sub Comma()
        EmptyType("tokenizer.AST.Tokens.Chars.Comma", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    ''' <summary>
    ''' CrLf, Cr and Lf are three separate names, each given Character as its second name rather
    ''' than one of the others.
    ''' </summary>
    Public Sub CrLf()
        EmptyType("tokenizer.AST.Tokens.Chars.CrLf", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    Public Sub Cr()
        EmptyType("tokenizer.AST.Tokens.Chars.Cr", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    Public Sub Lf()
        EmptyType("tokenizer.AST.Tokens.Chars.Lf", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    Public Sub Pipe()
        EmptyType("tokenizer.AST.Tokens.Chars.Pipe", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

    Public Sub DollarSign()
        EmptyType("tokenizer.AST.Tokens.Chars.DollarSign", "tokenizer.AST.Tokens.Chars.Character")
    End Sub

End Module

Partial Module Module1

    ''' <summary>
    ''' Every type in this file derives straight from Stmt, with no intermediate base like AritOp
    ''' among the operators. Code can therefore tell these types apart only by exact type, not by a
    ''' shared subgroup.
    ''' </summary>
    Public Sub DependStmt()
        EmptyType("tokenizer.AST.Stmts.DependStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    ''' <summary>
    ''' Stmt itself has System.Object as its base. Each type here inherits Stmt's Tokens and Line,
    ''' which a new Stmt holds as an empty array and 0.
    ''' </summary>
    Public Sub StdasmStmt()
        EmptyType("tokenizer.AST.Stmts.StdasmStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub SingStmt()
        EmptyType("tokenizer.AST.Stmts.SingStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub DebugStmt()
        EmptyType("tokenizer.AST.Stmts.DebugStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub MakeasmStmt()
        EmptyType("tokenizer.AST.Stmts.MakeasmStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub RefasmStmt()
        EmptyType("tokenizer.AST.Stmts.RefasmStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub NewresStmt()
        EmptyType("tokenizer.AST.Stmts.NewresStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub ImportStmt()
        EmptyType("tokenizer.AST.Stmts.ImportStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub LocimportStmt()
        EmptyType("tokenizer.AST.Stmts.LocimportStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub AssemblyStmt()
        EmptyType("tokenizer.AST.Stmts.AssemblyStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub VerStmt()
        EmptyType("tokenizer.AST.Stmts.VerStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub IncludeStmt()
        EmptyType("tokenizer.AST.Stmts.IncludeStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub XmlDocStmt()
        EmptyType("tokenizer.AST.Stmts.XmlDocStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub NSStmt()
        EmptyType("tokenizer.AST.Stmts.NSStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    ''' <summary>
    ''' MethodStmt and IfStmt have End counterparts further down, but nothing in the type tree links
    ''' a pair: both sides only share Stmt.
    ''' </summary>
    Public Sub MethodStmt()
        EmptyType("tokenizer.AST.Stmts.MethodStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub IfStmt()
        EmptyType("tokenizer.AST.Stmts.IfStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    ''' <summary>
    ''' ElseStmt shares Stmt as its base with IfStmt and EndIfStmt; it derives from neither of them.
    ''' </summary>
    Public Sub ElseStmt()
        EmptyType("tokenizer.AST.Stmts.ElseStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub VarStmt()
        EmptyType("tokenizer.AST.Stmts.VarStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    ''' <summary>
    ''' VarStmt and VarAsgnStmt are separate types with the same base. Neither derives from the
    ''' other, so a test for VarStmt does not match VarAsgnStmt.
    ''' </summary>
    Public Sub VarAsgnStmt()
        EmptyType("tokenizer.AST.Stmts.VarAsgnStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub AssignStmt()
        EmptyType("tokenizer.AST.Stmts.AssignStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub IncStmt()
        EmptyType("tokenizer.AST.Stmts.IncStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub DecStmt()
        EmptyType("tokenizer.AST.Stmts.DecStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub ReturnStmt()
        EmptyType("tokenizer.AST.Stmts.ReturnStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    ''' <summary>
    ''' From here to the end come eight End types, each with Stmt as its direct base like every
    ''' other type in this file.
    ''' </summary>
    Public Sub EndMethodStmt()
        EmptyType("tokenizer.AST.Stmts.EndMethodStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub EndIfStmt()
        EmptyType("tokenizer.AST.Stmts.EndIfStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub EndEnumStmt()
        EmptyType("tokenizer.AST.Stmts.EndEnumStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub EndClassStmt()
        EmptyType("tokenizer.AST.Stmts.EndClassStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub EndNSStmt()
        EmptyType("tokenizer.AST.Stmts.EndNSStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub EndXmlDocStmt()
        EmptyType("tokenizer.AST.Stmts.EndXmlDocStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub EndTryStmt()
        EmptyType("tokenizer.AST.Stmts.EndTryStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

    Public Sub EndPropStmt()
        ' A new statement type needs a Sub here and its name in the Stmts row of the AstTests
        ' table, where the counts 171 and 194 each rise by one.
        EmptyType("tokenizer.AST.Stmts.EndPropStmt", "tokenizer.AST.Stmts.Stmt")
    End Sub

End Module

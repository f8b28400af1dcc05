' A text editor form that loads a file into the rich text box `code`, colours its tokens, saves
' it, starts an external compiler on it and launches the built program. Opening or Refresh clears
' the box and rebuilds it line by line through ParseAll. While that runs, `doparse` is False, so
' the TextChanged handler does not call ParseLine on each insertion. After that, every edit calls
' ParseLine, which recolours only the line holding the caret. Run reads the saved file's first
' "assembly" line to find the output name and kind, and `high` switches per-edit colouring on or
' off.
Imports System.Text.RegularExpressions

Public Class Form1
    ''' <summary>
    ''' When False, ParseLine only sets black at the caret and colours no tokens. The On and Off
    ''' menu items switch it, and neither recolours text that is already there.
    ''' </summary>
    Public high As Boolean = True

    ''' <summary>
    ''' Matched by exact, case-sensitive equality against whole pieces of the split line, and shown
    ''' blue bold. Entries such as "#include" can match because "#" is not a split character.
    ''' </summary>
    Public keywords As String() = {"public", "using", "static", "class", "namespace", "method", "field", "end", "new", "auto", "ansi", "beforefieldinit", "assembly", "var", "as", "private", "virtual", "specialname", "hidebysig", "hasdefault", "none", "abstract", "sealed", "import", "extends", "if", "then", "else", "return", "label", "place", "goto", "null", "#include", "#xmldoc", "newarr", "ver", "and", "or", "xor", "throw", "try", "catch", "finally", "me", "property", "get", "set", "enum", "literal", "initonly", "#refasm"}
    ''' <summary>
    ''' Shown deep sky blue and bold. The array forms can match because "[" and "]" are not split
    ''' characters, so "string[]" stays one piece.
    ''' </summary>
    Public keywords2 As String() = {"void", "integer", "string", "double", "boolean", "char", "decimal", "long", "sbyte", "short", "single", "object", "integer[]", "string[]", "double[]", "boolean[]", "char[]", "decimal[]", "long[]", "sbyte[]", "short[]", "single[]", "object[]"}
    ''' <summary>
    ''' Guards ParseLine. Code that changes the box itself sets this False first, so the TextChanged
    ''' handler skips recolouring in the middle of that change.
    ''' </summary>
    Public doparse As Boolean = True

    Private Sub address_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles address.TextChanged
        ' Checked on every change to the path box, so Open can only run while the typed path names
        ' an existing file.
        If My.Computer.FileSystem.FileExists(address.Text) = True Then
            OpenToolStripMenuItem.Enabled = True
        Else
            OpenToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the file as plain text, then clears the box and reinserts each line through ParseAll.
    ''' This keeps the text but rebuilds it with colours.
    ''' </summary>
    Private Sub OpenCode()
        Try
            doparse = False
            code.LoadFile(address.Text, RichTextBoxStreamType.PlainText)
            If Not code.Text = "" Then
                Dim lines As String() = code.Text.Split(vbLf)
                code.Clear()
                Dim ending As Integer = lines.Length - 1
                For i As Integer = 0 To ending
                    Dim line As String = lines(i)
                    ' Only the last piece is passed True, so it gets no line break. For "a\nb" the
                    ' split gives two pieces, "a" is inserted with vbLf and "b" without, and the
                    ' text comes back as "a\nb".
                    If i = ending Then
                        ParseAll(line, True)
                    Else
                        ParseAll(line, False)
                    End If
                Next
            End If
            ' Reset on both the success and the failure path. If it stayed False, later edits
            ' would never be highlighted again.
            doparse = True
        Catch ex As Exception
            MsgBox(ex.Message)
            doparse = True
        End Try
        ' Takes the last backslash-separated piece for the title. StringParserArrDs drops empty
        ' pieces, so "C:\src\a.il" gives {"C:", "src", "a.il"} and the title ends in "a.il". This
        ' runs even when loading failed.
        Dim pathParts = StringParserArrDs(address.Text, {"\"})
        Me.Text = "welvera.NET Editor - " + pathParts(UBound(pathParts))
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Creates the parent folder when the file does not exist yet, then writes plain text. Any
    ''' failure shows one generic message and returns False.
    ''' </summary>
    Private Function SaveCode() As Boolean
        Dim address1 As String = address.Text
        Try
            ' The folder is only worked out when the file is missing, because an existing file
            ' already has its folder.
            If My.Computer.FileSystem.FileExists(address1) = False Then
                Dim path As String
                Dim i, last, ending As Integer
                ' Finds the index of the last backslash. For "C:\src\a.il" this is 6, so the path
                ' below becomes "C:\src\", backslash included. A bare name has no folder to make.
                last = address1.Length - 1
                i = -1
                While i <> last
                    i += 1
                    If address1(i) = "\" Then
                        ending = i
                    End If
                End While
                path = ""
                i = -1
                While (True)
                    i += 1
                    path = path + address1(i)
                    If i = ending Then
                        Exit While
                    End If
                End While
                ' Without a backslash, `ending` stays 0 and `path` is just the first character.
                ' The Contains test keeps that character from being created as a folder.
                If address1.Contains("\") And My.Computer.FileSystem.DirectoryExists(path) = False Then
                    My.Computer.FileSystem.CreateDirectory(path)
                End If
            End If
            ' Writes the box's text only, since plain text keeps no colours or fonts.
            code.SaveFile(address.Text, RichTextBoxStreamType.PlainText)
            Return True
        Catch ex As Exception
            MsgBox("Error Saving File")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves first so the compiler reads the text as shown; nothing is compiled when the save
    ''' fails. The path is quoted so spaces survive as one argument.
    ''' </summary>
    Public Sub Compile()
        If Not SaveCode() Then Exit Sub
        ' Process.Start returns without waiting for the compiler to finish. The executable name
        ' has no folder, so it is looked up like any bare program name.
        System.Diagnostics.Process.Start("welvera.NET_Compiler.exe", """" + address.Text + """")
    End Sub

    ''' <summary>
    ''' Appends one line at the caret of the cleared box, then selects each piece of it in turn:
    ''' the colour and font set while a piece is selected apply to it.
    ''' </summary>
    Public Sub ParseAll(ByVal line As String, ByVal endingb As Boolean)
        ' Because the separators are inside a capture group, they stay in the result as pieces of
        ' their own, with empty pieces between adjacent separators. "if (a)" gives "if", " ", "",
        ' "(", "a", ")", "". The pieces joined back together equal the line, which is what keeps
        ' `at` aligned with the inserted text.
        Dim exp As New Regex("([ \t{}()<>:;$,])")
        Dim substrings() As String = exp.Split(line)
        ' Tracks whether the current piece lies inside a quoted string. Words between the quotes
        ' then stay red and are never matched as keywords.
        Dim cont As Boolean = False
        ' Mono's RichTextBox keeps no colour or font set at an empty caret, so the line is inserted
        ' first and each piece is selected in turn: what is set below applies to it. The line break
        ' goes in with the line, as one added after the colouring would leave empty runs behind it
        ' (see ParseLine). No line break goes after the last line, so reloading does not add a
        ' trailing newline.
        Dim lineStart As Integer = code.SelectionStart
        Dim at As Integer = lineStart
        Dim inserted As String = If(endingb, line, line & vbLf)
        code.SelectedText = inserted
        For i As Integer = 0 To substrings.Length - 1
            Dim substring As String = substrings(i)
            code.Select(at, substring.Length)
            code.SelectionColor = Color.Black
            code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Regular)
            ' Colours everything from this "//" token to the end of the line green and stops. The
            ' tokens after it are not coloured one by one.
            If substring = "//" OrElse substring.StartsWith("//") Then
                ' The length runs from this piece to the end of the line. For "a //x" inserted at
                ' 10, the piece "//x" has `at` 12, so `start` is 2 and 3 characters turn green.
                Dim start As Integer = at - lineStart
                code.Select(at, line.Length - start)
                code.SelectionColor = Color.Green
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Regular)
                Exit For
            End If
            ' A piece starting with a double quote flips the string state, and one that also ends
            ' with one closes itself. In x "a b" y the piece "a sets `cont`, the space stays red
            ' through `cont`, and b" matches the ends-with pattern, is coloured red and clears
            ' `cont`.
            If substring Like """*" Then
                If cont = True Then
                    cont = False
                Else
                    cont = True
                End If
                If substring Like """*""" Then
                    cont = False
                End If
                code.SelectionColor = Color.IndianRed
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
            ElseIf substring Like "*""" Then
                code.SelectionColor = Color.IndianRed
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                cont = False
            End If
            ' The same handling for single-quoted text, tracked in the same `cont` flag.
            If substring Like "'*" Then
                If cont = True Then
                    cont = False
                Else
                    cont = True
                End If
                If substring Like "'*'" Then
                    cont = False
                End If
                code.SelectionColor = Color.IndianRed
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
            ElseIf substring Like "*'" Then
                code.SelectionColor = Color.IndianRed
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                cont = False
            End If
            If cont = True Then
                code.SelectionColor = Color.IndianRed
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
            End If
            ' Keywords are only checked outside strings. A match replaces the black set at the top
            ' of the loop.
            If cont = False Then
                For l As Integer = 0 To keywords.Length - 1
                    If keywords(l) = substring Then
                        code.SelectionColor = Color.Blue
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                        Exit For
                    End If
                Next
                For l As Integer = 0 To keywords2.Length - 1
                    If keywords2(l) = substring Then
                        code.SelectionColor = Color.DeepSkyBlue
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                        Exit For
                    End If
                Next
            End If
            ' Moves past this piece, separators included, so the next selection starts where it
            ' begins in the box.
            at += substring.Length
        Next
        ' Leaves the caret after the inserted text, so the next call appends the following line
        ' there.
        code.Select(lineStart + inserted.Length, 0)
    End Sub

    ''' <summary>
    ''' Splits the text on single-character delimiters, leaving delimiters inside double quotes in
    ''' place and dropping empty pieces; the quote marks stay in the pieces. For a "b c" d split on
    ''' {" "}, the result is {"a", "\"b c\"", "d"}. An empty string skips the loop and returns an
    ''' empty array.
    ''' </summary>
    Function StringParserArrDs(ByVal StringToParse As String, ByVal DelimeterChars As String()) As String()
        ' The array grows by one with ReDim Preserve for each piece found.
        Dim TempArray() As String = {}
        Dim CurrentChar As String
        Dim Temp As String
        Dim ListLoc As Integer
        Dim cont As Boolean = False
        CurrentChar = ""
        Temp = ""
        ListLoc = -1
        Dim LastLoc As Integer = StringToParse.Length - 1
        While ListLoc <> LastLoc
            ListLoc = ListLoc + 1
            CurrentChar = StringToParse(ListLoc)
            If CurrentChar = """" Then
                If cont = False Then
                    cont = True
                ElseIf cont = True Then
                    cont = False
                End If
            End If
            Dim isDelimiter As Boolean = False
            For Each x In DelimeterChars 'Compare with each item in the array of delemeters
                ' Each character is compared with each delimiter as a string, so a delimiter
                ' longer than one character never matches.
                If CurrentChar = x Then
                    isDelimiter = True
                End If
            Next
            If isDelimiter = True Then
                If cont = False Then
                    If Not Temp = "" Then
                        ReDim Preserve TempArray(UBound(TempArray) + 1)
                        TempArray((UBound(TempArray))) = Temp 'Fill the array with the temp strings
                    End If
                    Temp = ""
                ElseIf cont = True Then
                    Temp = Temp + CurrentChar
                End If
            Else
                Temp = Temp + CurrentChar
            End If
            ' At the last character, the piece still being built is stored, because no delimiter
            ' follows it to flush it.
            If ListLoc = LastLoc Then
                If Not Temp = "" Then
                    ReDim Preserve TempArray(UBound(TempArray) + 1)
                    TempArray((UBound(TempArray))) = Temp 'Fill the array with the temp strings
                End If
                Temp = ""
            End If
        End While
        Return TempArray 'Spit the array back out
    End Function

    Public Sub ParseLine()
        ' Under Mono, a colour set up to the end of the last line, or at the caret there, leaves
        ' empty runs at that end, and Return moves them behind the new line break. A click past the
        ' end of that line then puts the caret behind the break, and what is typed lands on the
        ' next line. So right after a line break, the break is selected and put back, which drops
        ' those runs.
        If doparse = True And code.SelectionStart > 0 AndAlso code.Text(code.SelectionStart - 1) = vbLf Then
            Dim at As Integer = code.SelectionStart
            doparse = False
            code.Select(at - 1, 1)
            code.SelectedText = vbLf
            doparse = True
            code.Select(at, 0)
        End If
        If high = False Then
            code.SelectionColor = Color.Black
        End If
        ' Finds the caret's line, recolours its pieces the same way ParseAll does, then restores
        ' the caret.
        If doparse = True And high = True Then
            Dim n As Integer = 0
            Dim nn As Integer = 0
            n = code.SelectionStart - 1
            ' Walks back to the character after the previous line break, and ends at 0 when there
            ' is none. In "ab\ncd" with the caret at 4, index 3 is "c" and index 2 is the break,
            ' so `n` becomes 3.
            While n >= 1
                If code.Text(n) = vbLf Then
                    n = n + 1
                    Exit While
                End If
                n = n - 1
            End While
            nn = code.SelectionStart
            ' Walks forward to the next line break or the end of the text, which makes `nn` the
            ' exclusive end. In the same example `nn` becomes 5, so the line is "cd".
            While nn <= code.Text.Length - 1
                If code.Text(nn) = vbLf Then
                    Exit While
                End If
                nn = nn + 1
            End While
            Dim line As String = ""
            ' This amounts to n >= 0. With the caret at the start of the text, `n` is -1, the line
            ' stays empty and the colouring below is skipped.
            If n = 0 Or n > 0 Then
                line = code.Text.Substring(n, nn - n)
            End If
            ' The caret and selection are saved because each piece is selected in turn. Without
            ' restoring them, typing would continue at the last piece's selection.
            Dim s1 As Integer = code.SelectionStart
            Dim s2 As Integer = code.SelectionLength
            Dim exp As New Regex("([ \t{}()<>:;$,])")
            Dim substrings() As String = exp.Split(line)
            Dim k As Integer = n
            If k = 0 Or k > 0 Then
                Dim cont As Boolean = False
                For Each substring In substrings
                    code.SelectionStart = k
                    code.SelectionLength = substring.Length
                    code.SelectionColor = Color.Black
                    code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Regular)
                    If substring = "//" OrElse substring.StartsWith("//") Then
                        ' Everything from this piece to the end of the line is coloured green. `k
                        ' - n` is the piece's offset within the line.
                        Dim len As Integer = line.Length - (k - n)
                        code.SelectionStart = k
                        code.SelectionLength = len
                        code.SelectionColor = Color.Green
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Regular)
                        Exit For
                    End If
                    If substring Like """*" Then
                        If cont = True Then
                            cont = False
                        Else
                            cont = True
                        End If
                        If substring Like """*""" Then
                            cont = False
                        End If
                        code.SelectionColor = Color.IndianRed
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                    ElseIf substring Like "*""" Then
                        code.SelectionColor = Color.IndianRed
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                        cont = False
                    End If
                    If substring Like "'*" Then
                        If cont = True Then
                            cont = False
                        Else
                            cont = True
                        End If
                        If substring Like "'*'" Then
                            cont = False
                        End If
                        code.SelectionColor = Color.IndianRed
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                    ElseIf substring Like "*'" Then
                        code.SelectionColor = Color.IndianRed
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                        cont = False
                    End If
                    If cont = True Then
                        code.SelectionColor = Color.IndianRed
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                    End If
                    If cont = False Then
                        For l As Integer = 0 To keywords.Length - 1
                            If keywords(l) = substring Then
                                code.SelectionColor = Color.Blue
                                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                                Exit For
                            End If
                        Next
                        For l As Integer = 0 To keywords2.Length - 1
                            If keywords2(l) = substring Then
                                code.SelectionColor = Color.DeepSkyBlue
                                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                                Exit For
                            End If
                        Next
                    End If
                    k += substring.Length
                Next
            End If
            ' Puts the user's caret and selection back after the per-piece selections.
            code.SelectionStart = s1
            code.SelectionLength = s2
        End If
    End Sub
    Private Sub code_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles code.TextChanged
        ' Every change, each keystroke included, recolours the current line. An empty box is
        ' skipped.
        If Not code.Text = "" Then
            ParseLine()
        End If
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveCode()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenCode()
    End Sub

    Private Sub BuildToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildToolStripMenuItem.Click
        Compile()
    End Sub

    Private Sub RunToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunToolStripMenuItem.Click
        ' Reads the file as saved on disk, not the box's current text, through a temporary box
        ' that is disposed on both paths.
        Dim rich As New RichTextBox
        Try
            rich.LoadFile(address.Text, RichTextBoxStreamType.PlainText)
        Catch ex As Exception
            rich.Dispose()
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Dim lines As String() = rich.Text.Split(vbLf)
        rich.Dispose()
        Dim asmName As String = ""
        Dim type As String = ""
        For Each line In lines
            ' Only the first line starting with "assembly " is used, and the loop leaves after it
            ' whatever it held.
            If line Like "assembly *" Then
                Dim args As String() = StringParserArrDs(line, {" "})
                ' "assembly Foo" gives two pieces and the kind "exe". "assembly Foo dll" gives
                ' three and the kind "dll". Any other count leaves the kind empty, which ends at
                ' the class-library message.
                If args.Length = 2 Then
                    asmName = args(1)
                    type = "exe"
                    Exit For
                ElseIf args.Length = 3 = True Then
                    asmName = args(1)
                    type = args(2)
                End If
                Exit For
            End If
        Next
        ' Only the kind "exe" is launched, whether it was implied by two pieces or written as
        ' "assembly Foo exe".
        If type = "exe" Then
            Dim s As String = address.Text
            Dim i, last, ending As Integer
            Dim path As String
            ' The same last-backslash search as SaveCode, so `path` keeps the folder with its
            ' trailing backslash.
            last = s.Length - 1
            i = -1
            While i <> last
                i += 1
                If s(i) = "\" Then
                    ending = i
                End If
            End While
            path = ""
            i = -1
            While (True)
                i += 1
                path = path + s(i)
                If i = ending Then
                    Exit While
                End If
            End While
            ' The output is expected in the folder of the source file, the current folder for a
            ' bare name.
            If Not s.Contains("\") Then path = "."
            Try
                ' The output name and kind form the file name in the source's folder. For
                ' "C:\src\a.il" and "assembly Foo", Foo.exe is started from C:\src.
                System.Diagnostics.Process.Start(path + "\" + asmName + "." + type)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Else
            MsgBox("The output is a class library which cannot be executed separately!!")
        End If
    End Sub

    Private Sub OnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnToolStripMenuItem.Click
        high = True
    End Sub

    Private Sub OffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffToolStripMenuItem.Click
        ' Existing colours stay as they are, and later edits only get black at the caret.
        high = False
    End Sub

    ''' <summary>
    ''' Rebuilds the box's current text with colours, without reading the file again. ParseAll does
    ''' not check `high`, so this colours everything even while highlighting is off.
    ''' </summary>
    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click
        doparse = False
        If Not code.Text = "" Then
            Dim lines As String() = code.Text.Split(vbLf)
            code.Clear()
            Dim ending As Integer = lines.Length - 1
            For i As Integer = 0 To ending
                Dim line As String = lines(i)
                If i = ending Then
                    ParseAll(line, True)
                Else
                    ParseAll(line, False)
                End If
            Next
        End If
        doparse = True
    End Sub

    Private Sub VBEditorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VBEditorToolStripMenuItem.Click
        Form2.Show()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub NETToolsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NETToolsToolStripMenuItem.Click
        Form3.Show()
    End Sub
End Class
